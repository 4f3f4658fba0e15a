// Stand-in for outside code: the settings holders of documents and views in the outside Nevron.Diagram
// namespace, written from what the project's code calls. They keep what is set; only the graphics
// settings are used when drawing.
using System;
using System.Drawing.Drawing2D;

namespace Nevron.Diagram
{
	#region NGraphicsSettings

	/// <summary>
	/// The quality settings applied to a Graphics before drawing.
	/// </summary>
	[Serializable]
	public partial class NGraphicsSettings
	{
		/// <summary>
		/// Gets or sets the smoothing mode.
		/// </summary>
		public SmoothingMode SmoothingMode
		{
			get
			{
				return m_SmoothingMode;
			}
			set
			{
				m_SmoothingMode = value;
			}
		}
		/// <summary>
		/// Gets or sets the compositing quality.
		/// </summary>
		public CompositingQuality CompositingQuality
		{
			get
			{
				return m_CompositingQuality;
			}
			set
			{
				m_CompositingQuality = value;
			}
		}

		private SmoothingMode m_SmoothingMode = SmoothingMode.AntiAlias;
		private CompositingQuality m_CompositingQuality = CompositingQuality.Default;
	}

	#endregion

	#region NMargins

	/// <summary>
	/// Margins around the page (kept).
	/// </summary>
	[Serializable]
	public partial class NMargins
	{
	}

	#endregion

	#region Holders

	/// <summary>
	/// Information about a document (kept).
	/// </summary>
	[Serializable]
	public partial class NDocumentInfo
	{
	}

	/// <summary>
	/// Hit test settings of a document (kept).
	/// </summary>
	[Serializable]
	public partial class NHitTestSettings
	{
	}

	/// <summary>
	/// The connection container of a document (kept).
	/// </summary>
	[Serializable]
	public partial class NConnectionContainer
	{
	}

	/// <summary>
	/// The routing manager of a document (kept).
	/// </summary>
	[Serializable]
	public partial class NRoutingManager
	{
	}

	/// <summary>
	/// The drawing settings of a document (kept).
	/// </summary>
	[Serializable]
	public partial class NDrawingSettings
	{
	}

	#endregion
}
