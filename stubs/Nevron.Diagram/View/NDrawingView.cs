// Stand-in for outside code: the drawing view of the outside Nevron.Diagram.WinForm namespace, written
// from what the project's code calls: the shown drawing document, the view's default style and the
// holders the designer sets.
using System;
using System.ComponentModel;
using System.Drawing;
using Nevron.GraphicsCore;

namespace Nevron.Diagram.WinForm
{
	#region NDrawingView

	/// <summary>
	/// A view of a drawing document.
	/// </summary>
	public partial class NDrawingView : NView
	{
		/// <summary>
		/// A view without a document; its style has a black stroke and a white fill.
		/// </summary>
		public NDrawingView()
		{
			m_Style = new NStyle();
			m_Style.StrokeStyle = new NStrokeStyle(1, Color.Black);
			m_Style.FillStyle = new NColorFillStyle(Color.White);
			m_DocumentPadding = new NMargins();
			m_DocumentShadow = new NShadowStyle();
			m_GlobalVisibility = new NGlobalVisibility();
			m_InteractiveAppearance = new NInteractiveAppearance();
			m_NodeFactory = new NNodeFactory();
			m_PreviewManager = new NDrawingPreviewManager();
			m_SnapManager = new NSnapManager();
			m_TrackersAppearance = new NTrackersAppearance();
			m_TrackersManager = new NTrackersManager();
		}

		/// <summary>
		/// Gets or sets the shown document.
		/// </summary>
		public NDrawingDocument Document
		{
			get
			{
				return m_Document;
			}
			set
			{
				SetDocument(value);
			}
		}
		/// <summary>
		/// Gets or sets the style of the view (null keeps the current one).
		/// </summary>
		public NStyle Style
		{
			get
			{
				return m_Style;
			}
			set
			{
				if (value != null)
					m_Style = value;
			}
		}
		/// <summary>
		/// Gets or sets the padding around the page (null keeps the current one).
		/// </summary>
		public NMargins DocumentPadding
		{
			get
			{
				return m_DocumentPadding;
			}
			set
			{
				if (value != null)
					m_DocumentPadding = value;
			}
		}
		/// <summary>
		/// Gets or sets the page shadow (null keeps the current one).
		/// </summary>
		public NShadowStyle DocumentShadow
		{
			get
			{
				return m_DocumentShadow;
			}
			set
			{
				if (value != null)
					m_DocumentShadow = value;
			}
		}
		/// <summary>
		/// Gets or sets what is shown globally (null keeps the current one).
		/// </summary>
		public NGlobalVisibility GlobalVisibility
		{
			get
			{
				return m_GlobalVisibility;
			}
			set
			{
				if (value != null)
					m_GlobalVisibility = value;
			}
		}
		/// <summary>
		/// Gets or sets the look of highlighted and selected shapes (null keeps the current one).
		/// </summary>
		public NInteractiveAppearance InteractiveAppearance
		{
			get
			{
				return m_InteractiveAppearance;
			}
			set
			{
				if (value != null)
					m_InteractiveAppearance = value;
			}
		}
		/// <summary>
		/// Gets or sets the node factory (null keeps the current one).
		/// </summary>
		[Browsable(false)]
		public NNodeFactory NodeFactory
		{
			get
			{
				return m_NodeFactory;
			}
			set
			{
				if (value != null)
					m_NodeFactory = value;
			}
		}
		/// <summary>
		/// Gets or sets the preview manager (null keeps the current one).
		/// </summary>
		[Browsable(false)]
		public NDrawingPreviewManager PreviewManager
		{
			get
			{
				return m_PreviewManager;
			}
			set
			{
				if (value != null)
					m_PreviewManager = value;
			}
		}
		/// <summary>
		/// Gets or sets the snap manager (null keeps the current one).
		/// </summary>
		[Browsable(false)]
		public NSnapManager SnapManager
		{
			get
			{
				return m_SnapManager;
			}
			set
			{
				if (value != null)
					m_SnapManager = value;
			}
		}
		/// <summary>
		/// Gets or sets the look of the trackers (null keeps the current one).
		/// </summary>
		[Browsable(false)]
		public NTrackersAppearance TrackersAppearance
		{
			get
			{
				return m_TrackersAppearance;
			}
			set
			{
				if (value != null)
					m_TrackersAppearance = value;
			}
		}
		/// <summary>
		/// Gets or sets the trackers manager (null keeps the current one).
		/// </summary>
		[Browsable(false)]
		public NTrackersManager TrackersManager
		{
			get
			{
				return m_TrackersManager;
			}
			set
			{
				if (value != null)
					m_TrackersManager = value;
			}
		}

		private NStyle m_Style;
		private NMargins m_DocumentPadding;
		private NShadowStyle m_DocumentShadow;
		private NGlobalVisibility m_GlobalVisibility;
		private NInteractiveAppearance m_InteractiveAppearance;
		private NNodeFactory m_NodeFactory;
		private NDrawingPreviewManager m_PreviewManager;
		private NSnapManager m_SnapManager;
		private NTrackersAppearance m_TrackersAppearance;
		private NTrackersManager m_TrackersManager;
	}

	#endregion
}
