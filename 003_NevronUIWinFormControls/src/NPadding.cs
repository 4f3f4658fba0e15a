using System;
using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// An object whose content is kept inside an NPadding.
	/// </summary>
	public interface INPaddable
	{
		/// <summary>
		/// Gets or sets the padding of the object.
		/// </summary>
		NPadding Padding { get; set; }
		/// <summary>
		/// Invoked when a value of the padding has changed.
		/// </summary>
		void OnPaddingChanged();
	}

	/// <summary>
	/// Space, in pixels, kept free on each side of the content of an INPaddable object.
	/// </summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NPadding
	{
		#region Constructors
		/// <summary>
		/// Creates an empty padding for the object.
		/// </summary>
		/// <param name="parent">The object the padding belongs to.</param>
		public NPadding(INPaddable parent)
		{
			m_Parent = parent;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the space on the left.
		/// </summary>
		[DefaultValue(0), Description("Gets or sets the space on the left.")]
		public int Left
		{
			get { return m_nLeft; }
			set { SetValue(ref m_nLeft, value); }
		}
		/// <summary>
		/// Gets or sets the space on the right.
		/// </summary>
		[DefaultValue(0), Description("Gets or sets the space on the right.")]
		public int Right
		{
			get { return m_nRight; }
			set { SetValue(ref m_nRight, value); }
		}
		/// <summary>
		/// Gets or sets the space at the top.
		/// </summary>
		[DefaultValue(0), Description("Gets or sets the space at the top.")]
		public int Top
		{
			get { return m_nTop; }
			set { SetValue(ref m_nTop, value); }
		}
		/// <summary>
		/// Gets or sets the space at the bottom.
		/// </summary>
		[DefaultValue(0), Description("Gets or sets the space at the bottom.")]
		public int Bottom
		{
			get { return m_nBottom; }
			set { SetValue(ref m_nBottom, value); }
		}
		#endregion

		#region Implementation
		private void SetValue(ref int field, int value)
		{
			if (field == value)
				return;
			field = value;
			if (m_Parent != null)
				m_Parent.OnPaddingChanged();
		}

		[NonSerialized]
		internal INPaddable m_Parent;
		internal int m_nLeft;
		internal int m_nRight;
		internal int m_nTop;
		internal int m_nBottom;
		#endregion
	}
}
