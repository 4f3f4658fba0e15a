using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A control whose border an NControlBorder manages.
	/// </summary>
	public interface INControlBorderProvider
	{
		/// <summary>Gets the border style used when the border's style is UseDefault.</summary>
		BorderStyle3D DefaultBorderStyle { get; }
		/// <summary>Gets the colour the border is shaded from.</summary>
		Color DefaultBaseBorderColor { get; }
		/// <summary>Gets whether the border is drawn hot.</summary>
		bool IsBorderHot { get; }
		/// <summary>Gets the width of the border.</summary>
		int BorderWidth { get; }
		/// <summary>Repaints the border.</summary>
		void UpdateBorder();
	}

	/// <summary>
	/// The border around a control: its style, and the width it takes.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NControlBorder
	{
		#region Constructors
		/// <summary>
		/// Creates the border of the control, in the control's default style.
		/// </summary>
		public NControlBorder(Control owner)
		{
			m_Owner = owner;
			m_BorderStyle3D = BorderStyle3D.UseDefault;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Repaints the control with its border.
		/// </summary>
		public void Update()
		{
			if (m_Owner != null)
				m_Owner.Invalidate();
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the style of the border; UseDefault takes the control's default style.
		/// </summary>
		[DefaultValue(BorderStyle3D.UseDefault)]
		public BorderStyle3D Style
		{
			get { return m_BorderStyle3D; }
			set
			{
				m_BorderStyle3D = value;
				Update();
			}
		}
		/// <summary>
		/// Gets the width the border takes: 0 without a border, 1 for single edges, 2 for double
		/// edges.
		/// </summary>
		[Browsable(false)]
		public int BorderWidth
		{
			get
			{
				BorderStyle3D style = m_BorderStyle3D;
				INControlBorderProvider provider = m_Owner as INControlBorderProvider;
				if (style == BorderStyle3D.UseDefault)
					style = provider != null ? provider.DefaultBorderStyle : BorderStyle3D.Flat;

				switch (style)
				{
					case BorderStyle3D.None:
						return 0;
					case BorderStyle3D.Raised:
					case BorderStyle3D.Sunken:
					case BorderStyle3D.Etched:
					case BorderStyle3D.Bump:
					case BorderStyle3D.RaisedFrame:
						return 2;
					default:
						return 1;
				}
			}
		}
		#endregion

		#region Fields
		[NonSerialized]
		internal Control m_Owner;
		internal BorderStyle3D m_BorderStyle3D;
		#endregion
	}
}
