// Stand-in for the appearance object and shared enums of the outside Infragistics.Win and
// Infragistics.Win.UltraWinTabs namespaces, written from the callers. It keeps what it is given.
using System.Drawing;

namespace Infragistics.Win
{
	#region DefaultableBoolean
	/// <summary>
	/// A Boolean setting that may also be left at its default.
	/// </summary>
	public enum DefaultableBoolean
	{
		Default,
		True,
		False
	}
	#endregion

	#region GradientStyle
	/// <summary>
	/// Direction of a background gradient.
	/// </summary>
	public enum GradientStyle
	{
		Vertical = 1
	}
	#endregion

	#region UIElementBorderStyle
	/// <summary>
	/// Border style of an element; the designer passes numeric values.
	/// </summary>
	public enum UIElementBorderStyle
	{
	}
	#endregion

	#region FontData
	/// <summary>
	/// Font settings of an appearance.
	/// </summary>
	public class FontData
	{
		/// <summary>
		/// Gets or sets the font face name.
		/// </summary>
		public string Name
		{
			get { return m_Name; }
			set { m_Name = value; }
		}

		private string m_Name;
	}
	#endregion

	#region Appearance
	/// <summary>
	/// Colours, font and image of an element.
	/// </summary>
	public class Appearance
	{
		/// <summary>
		/// Gets or sets the background colour.
		/// </summary>
		public Color BackColor
		{
			get { return m_BackColor; }
			set { m_BackColor = value; }
		}
		/// <summary>
		/// Gets or sets the second gradient colour.
		/// </summary>
		public Color BackColor2
		{
			get { return m_BackColor2; }
			set { m_BackColor2 = value; }
		}
		/// <summary>
		/// Gets or sets the text colour.
		/// </summary>
		public Color ForeColor
		{
			get { return m_ForeColor; }
			set { m_ForeColor = value; }
		}
		/// <summary>
		/// Gets or sets the gradient direction.
		/// </summary>
		public GradientStyle BackGradientStyle
		{
			get { return m_BackGradientStyle; }
			set { m_BackGradientStyle = value; }
		}
		/// <summary>
		/// Gets the font settings.
		/// </summary>
		public FontData FontData
		{
			get { return m_FontData; }
		}
		/// <summary>
		/// Gets or sets the image (an Image, or whatever the resources hold).
		/// </summary>
		public object Image
		{
			get { return m_Image; }
			set { m_Image = value; }
		}

		private Color m_BackColor;
		private Color m_BackColor2;
		private Color m_ForeColor;
		private GradientStyle m_BackGradientStyle;
		private FontData m_FontData = new FontData();
		private object m_Image;
	}
	#endregion
}

namespace Infragistics.Win.UltraWinTabs
{
	#region TabStyle
	/// <summary>
	/// Style of tabs; the designer passes numeric values.
	/// </summary>
	public enum TabStyle
	{
	}
	#endregion
}
