using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Nevron.UI.WinForm.Controls
{
	// ------------------------------------------------------------------------------------------
	/// <summary>
	/// Represents a single tab in a tab strip
	/// </summary>
	[Serializable]
	public class NTab : IDisposable, System.Runtime.Serialization.ISerializable
	{
		// ------------------------------------------------------------------------------------------
		#region Internal members

		[NonSerialized]
		internal	NTabInfo	m_Info;
		/// <summary>
		/// Runtime state is not serialized; only text and image index go through GetObjectData.
		/// </summary>
		[NonSerialized]
		internal	bool		m_bSelected;		
		[NonSerialized]
		internal	bool		m_lMouseDown;
		[NonSerialized]
		internal	bool		m_bHovered;
		[NonSerialized]
		internal	bool		m_bCloseHovered;
		[NonSerialized]
		internal	bool		m_bClosePressed;
		[NonSerialized]
		internal	bool		m_bShowCross;
		[NonSerialized]
		internal	bool		m_bUpdate;
		[NonSerialized]
		internal	bool		m_bUpdateHotSpot;
		[NonSerialized]
		internal	int			m_TabIndex;
		[NonSerialized]
		internal	int			m_CrossPosition;
        /// <summary>
        /// Serialized as "imageIndex"; -1 means no image.
        /// </summary>
        internal int m_nImageIndex;

        internal string m_sText;
		internal string m_sTooltip;

		[NonSerialized]
		internal Size			m_TextSize;
		[NonSerialized]
		internal Rectangle		m_Bounds;
        [NonSerialized]
        internal Rectangle m_RootRect;
        [NonSerialized]
        internal Rectangle m_ImageRect;
        [NonSerialized]
        internal Rectangle m_TextRect;
        [NonSerialized]
        internal GraphicsPath m_Path;        		
        [NonSerialized]
		internal bool						m_bDisposed				= false;
		[NonSerialized]
		internal object						m_Param;
		/// <summary>Whether this is the first tab of the strip (set on every layout).</summary>
		[NonSerialized]
		internal bool m_bFirst;
		/// <summary>Whether this is the last tab of the strip (set on every layout).</summary>
		[NonSerialized]
		internal bool m_bLast;
		/// <summary>The measured bounds, before any shrinking.</summary>
		[NonSerialized]
		internal Rectangle m_PreferredBounds;
		/// <summary>Whether the tab paints itself through OnPaint instead of the renderer.</summary>
		[NonSerialized]
		internal bool m_bOwnPaint;
		/// <summary>Whether the tab measures itself through OnMeasure instead of the layout.</summary>
		[NonSerialized]
		internal bool m_bOwnMetrics;
		/// <summary>Whether the mouse can select and hover the tab.</summary>
		[NonSerialized]
		internal bool m_bCanSelect = true;

		#endregion

		// ------------------------------------------------------------------------------------------
		#region Initialization
		/// <summary>
		/// Creates a new tab object
		/// </summary>
		public NTab() 
		{
			// Every construction path, including deserialization, goes through InitDefault so the
			// path and info are never null.
			InitDefault();
		}
		/// <summary>
		/// Creates a new tab object with the specified param
		/// </summary>
		/// <param name="param">Tab param object</param>
		public NTab(object param) : this()
		{
			m_Param = param;
		}
		/// <summary>
		/// Destroys this object instance
		/// </summary>
		~NTab()
		{
			Dispose(false);
		}
		/// <summary>
		/// Disposes this object instance
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		/// <summary>
		/// Frees resources
		/// </summary>
		/// <param name="disposing">Whether this method is called from the Dispose method</param>
		protected virtual void Dispose(bool disposing)
		{
			// A second Dispose call does nothing.
			if (m_bDisposed) return;

			if (disposing)
			{
                // The path is disposed only on an explicit Dispose; the finalizer path skips
                // managed objects.
                m_Path.Dispose();
                m_Param = null;
            }

			m_bDisposed = true;
		}
		#endregion

		// ------------------------------------------------------------------------------------------
		#region ISerializable Members
		public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			// Only text and image index are stored; layout, selection and param are rebuilt after
			// load.
			info.AddValue("text", m_sText);
			info.AddValue("imageIndex", m_nImageIndex);
		}
		protected NTab(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) 
		{
			InitDefault();

			// InitDefault runs before these reads so every field not stored still has its default.
			m_sText					= info.GetString("text");
			m_nImageIndex			= info.GetInt32("imageIndex");
		}
		#endregion

		// ------------------------------------------------------------------------------------------
		#region Overrides
		public override string ToString()
		{
			// m_TabIndex is -1 until set, which gives "NTab -1".
			return "NTab " + this.m_TabIndex;
		}
		#endregion

		// ------------------------------------------------------------------------------------------
		#region Methods
		/// <summary>
		/// Paints the tab base (background only).
		/// </summary>
		/// <param name="g">The Graphics object to use for painting</param>
		protected internal virtual void OnPaint(Graphics g)
		{

		}
		/// <summary>
		/// Measures the size of the indicated string
		/// </summary>
		/// <param name="info">MeasureStringInfo structure</param>
		protected internal virtual void OnMeasure(NMeasureStringInfo info)
		{
		}
        /// <summary>
        /// Retrieves the associated image
        /// </summary>
        /// <returns></returns>
        internal Image GetImage()
		{
			if (m_Info.ImageList == null) return null;

            // An index outside the image list gives no image rather than an exception.
            if (m_nImageIndex < 0 || m_nImageIndex > m_Info.ImageList.Images.Count - 1) return null;
            return m_Info.ImageList.Images[m_nImageIndex];
		}
		/// <summary>
		/// Changes the internal tab setup
		/// </summary>
		internal void Update()
		{
			Update(m_Info);
		}
		/// <summary>
		/// Changes the internal tab setup
		/// </summary>
		/// <param name="info">Tab info object containing layout details</param>
		internal void Update(NTabInfo info)
		{
			// The path is rebuilt from the stored bounds before the layout reads image and text
			// rectangles.
			m_Info = info;
			UpdatePath();
            // Without a parent strip there is no layout, so image and text rectangles keep their
            // last values.
            if (m_Info.Parent == null) return;

            m_ImageRect = m_Info.Parent.m_Layout.GetTabImageRect(this);
            m_TextRect = m_Info.Parent.m_Layout.GetTabTextRect(this);
        }
		/// <summary>
		/// Initializes the structures with default values
		/// </summary>
		protected virtual void InitDefault()
		{
			m_bShowCross			= true;
			m_CrossPosition		= 0;
			m_Bounds				= Rectangle.Empty;
			m_RootRect				= Rectangle.Empty;
			m_TextSize				= Size.Empty;
			m_Path					= new GraphicsPath();
			m_bSelected				= false; 
			m_bHovered				= false;			
			m_lMouseDown			= false;
			m_bUpdate				= false;
			m_bUpdateHotSpot		= false;
			m_TabIndex				= -1;
			m_nImageIndex			= -1;
			m_Info					= NTabInfo.Default;
			m_Param					= null;
			// Default caption; the collection replaces it only when it is null on insert.
			m_sText					= "NTab";
			m_sTooltip				= null;
		}
		/// <summary>
		/// Builds the outline from m_Bounds. A selected tab grows by SelectedTabOffset and one
		/// extra pixel toward the strip body, so it overlaps the edge beside it. The side facing
		/// the body is left flat.
		/// </summary>
		internal void UpdatePath()
		{
			Rectangle r = m_Bounds;
			// The offset applies only to the selected tab.
			int offset = m_Info.SelectedTabOffset;

			int curveWidth			= m_Info.CurveWidth;

			m_Path.Reset();

			switch (m_Info.Align)
			{
				case TabAlign.Top:
					
					if (m_bSelected)
					{
						r.Inflate(offset, offset);
						r.Height += 1;
					}

					// A curve width of 0 gives a plain rectangle; otherwise each outer corner is
					// an arc of radius curveWidth.
					if (curveWidth == 0)
						m_Path.AddRectangle(r);
					else 
					{
						m_Path.AddArc  (r.Left, r.Top, 2 * curveWidth, 2 * curveWidth, 180, 90);
						m_Path.AddLine (r.Left + curveWidth, r.Top, r.Right - curveWidth, r.Top);
						m_Path.AddArc  (r.Right - 2 * curveWidth, r.Top, 2 * curveWidth, 2 * curveWidth, -90, 90);
						m_Path.AddLine (r.Right, r.Top + curveWidth, r.Right, r.Bottom);
						m_Path.AddLine (r.Right, r.Bottom, r.Left, r.Bottom);
					}
					
					
					break;
				case TabAlign.Bottom:
				
					if (m_bSelected)
					{
						// For Bottom the selected tab grows sideways and downward, then up one
						// pixel to cover the seam.
						r.Inflate(offset, 0);
						r.Height += offset;

						r.Y -= 1;
						r.Height += 1;
					}

					if (curveWidth == 0)
						m_Path.AddRectangle(r);
					else 
					{
						m_Path.AddArc  (r.Left, r.Bottom - 2 * curveWidth, 2 * curveWidth, 2 * curveWidth, 180, -90);
						m_Path.AddLine (r.Left + curveWidth, r.Bottom, r.Right - curveWidth, r.Bottom);
						m_Path.AddArc  (r.Right - 2 * curveWidth, r.Bottom - 2 * curveWidth, 2 * curveWidth, 2 * curveWidth, 90, -90);
						m_Path.AddLine (r.Right, r.Bottom - curveWidth, r.Right, r.Top);
						m_Path.AddLine (r.Right, r.Top, r.Left, r.Top);
					}

					break;
				case TabAlign.Left:

					if (m_bSelected)
					{
						r.Inflate(offset, offset);
						r.Width += 1;
					}

					if (curveWidth == 0)
						m_Path.AddRectangle(r);
					else 
					{
						m_Path.AddArc  (r.Left, r.Top, 2 * curveWidth, 2 * curveWidth, 270, -90);
						m_Path.AddLine (r.Left, r.Top + curveWidth, r.Left, r.Bottom - curveWidth);
						m_Path.AddArc  (r.Left, r.Bottom - 2 * curveWidth, 2 * curveWidth, 2 * curveWidth, 180, -90);
						m_Path.AddLine (r.Left + curveWidth, r.Bottom, r.Right, r.Bottom);
						m_Path.AddLine (r.Right, r.Bottom, r.Right, r.Top);
						m_Path.AddLine (r.Right, r.Top, r.Left + curveWidth, r.Top);
					}

					break;
				case TabAlign.Right:

					if (m_bSelected)
					{
						// For Right the selected tab grows vertically and to the right, then left
						// one pixel to cover the seam.
						r.Inflate(0, offset);
						r.Width += offset;

						r.X -= 1;
						r.Width += 1;
					}

					if (curveWidth == 0)
						m_Path.AddRectangle(r);
					else 
					{
						m_Path.AddArc  (r.Right - 2 * curveWidth, r.Top, 2 * curveWidth, 2 * curveWidth, -90, 90);
						m_Path.AddLine (r.Right, r.Top + curveWidth, r.Right, r.Bottom - curveWidth);
						m_Path.AddArc  (r.Right - 2 * curveWidth, r.Bottom - 2 * curveWidth, 2 * curveWidth, 2 * curveWidth, 0, 90);
						m_Path.AddLine (r.Right - curveWidth, r.Bottom, r.Left, r.Bottom);
						m_Path.AddLine (r.Left, r.Bottom, r.Left, r.Top);
						m_Path.AddLine (r.Left, r.Top, r.Right - curveWidth, r.Top);
					}

					break;
			}

			// Closes the open outlines so the path can be filled and hit-tested.
			m_Path.CloseAllFigures();
		}
		/// <summary>
		/// Gets whether the mouse can select and hover the tab.
		/// </summary>
		internal bool Visible { get { return m_bCanSelect; } }
		/// <summary>
		/// Gets whether the tab paints itself through OnPaint.
		/// </summary>
		internal bool IsAnimating { get { return m_bOwnPaint; } }
		/// <summary>
		/// Gets the text shift of the tab: 1 for the pushed (selected) tab of the Buttons style.
		/// </summary>
		internal int TextShift { get { return (m_bSelected && m_Info.Style == TabStyle.Buttons) ? 1 : 0; } }
		#endregion

		// ------------------------------------------------------------------------------------------
		#region Public Properties
		/// <summary>
		/// Gets whether this tab is selected
		/// </summary>
		[Browsable(false)]
		public bool Selected { get { return m_bSelected; } }
		/// <summary>
		/// Gets whether the mouse is over this tab
		/// </summary>
		[Browsable(false)]
		public bool Hovered { get { return m_bHovered && m_Info.HotTrack; } }
		/// <summary>
		/// Gets the tab outline path
		/// </summary>
		[Browsable(false)]
		public GraphicsPath Path { get { return m_Path; } }
		/// <summary>
		/// Gets the bounds rectangle of the tab's left part
		/// </summary>
		[Browsable(false)]
		public Rectangle Bounds { get { return m_Bounds; } }
		/// <summary>
		/// Gets the width and height of the text string
		/// </summary>
		[Browsable(false)]
		public Size TextSize { get { return m_TextSize; } }
		/// <summary>
		/// Gets the image bounding rectangle
		/// </summary>
		[Browsable(false)]
		public Rectangle ImageBounds { get { return m_ImageRect; } }
		/// <summary>
		/// Gets the text bounding rectangle
		/// </summary>
		[Browsable(false)]
		public Rectangle TextBounds { get { return m_TextRect; } }
		/// <summary>
		/// Gets or sets a the param that is associated with this tab.
		/// </summary>
		[Browsable(false)]
		public object Param { get { return m_Param; } set { m_Param = value; } }
		/// <summary>
		/// Gets or sets the tab caption
		/// </summary>
		public string Text { get { return m_sText; } set { m_sText = value; } }
		/// <summary>
		/// Gets or sets an index of the associated image in the specified image list
		/// </summary>
		public int ImageIndex { get { return m_nImageIndex; } set { m_nImageIndex = value; } }
		#endregion
	}
}
