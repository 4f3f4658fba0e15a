// Stand-in for outside code: the parts of the diagram view in the outside Nevron.Diagram.WinForm and
// Nevron.Diagram namespaces (selection, controller and tools, grid, rulers, the holders the designer
// sets, document event arguments), written from what the project's code calls.
using System;
using System.ComponentModel;
using System.Drawing;
using Nevron.Dom;
using Nevron.GraphicsCore;

namespace Nevron.Diagram.WinForm
{
	#region NSelection

	/// <summary>
	/// The selected nodes of a view, in selection order.
	/// </summary>
	public partial class NSelection
	{
		internal NSelection(NView view)
		{
			m_View = view;
			m_Nodes = new NNodeList();
		}

		/// <summary>
		/// Gets a new list of the selected nodes still in the view's document, in selection order.
		/// </summary>
		public NNodeList Nodes
		{
			get
			{
				NNodeList nodes = new NNodeList();
				NDrawingDocument document = m_View == null ? null : m_View.DisplayedDocument;
				foreach (object node in m_Nodes)
				{
					NDiagramElement element = node as NDiagramElement;
					if (element == null || element.Document == document)
						nodes.Add((INNode)node);
				}
				return nodes;
			}
		}
		/// <summary>
		/// Gets the number of selected nodes.
		/// </summary>
		public int NodesCount
		{
			get
			{
				return Nodes.Count;
			}
		}
		/// <summary>
		/// Selects only the node.
		/// </summary>
		public void SingleSelect(INNode node)
		{
			m_Nodes.Clear();
			if (node != null)
				m_Nodes.Add(node);
			Changed();
		}
		/// <summary>
		/// Selects only the nodes of the list.
		/// </summary>
		public void MultiSelect(NNodeList nodes)
		{
			m_Nodes.Clear();
			if (nodes != null)
			{
				foreach (object node in nodes)
				{
					if (node != null && !m_Nodes.Contains((INNode)node))
						m_Nodes.Add((INNode)node);
				}
			}
			Changed();
		}
		/// <summary>
		/// Clears the selection.
		/// </summary>
		public void DeselectAll()
		{
			m_Nodes.Clear();
			Changed();
		}
		/// <summary>
		/// Adds the node, or removes it when selected.
		/// </summary>
		internal void Toggle(INNode node)
		{
			if (m_Nodes.Contains(node))
				m_Nodes.Remove(node);
			else
				m_Nodes.Add(node);
			Changed();
		}

		internal NView View
		{
			set
			{
				m_View = value;
			}
		}

		private void Changed()
		{
			if (m_View != null)
				m_View.Invalidate();
		}

		private NNodeList m_Nodes;
		private NView m_View;
	}

	#endregion

	#region NController, NToolCollection, NTool

	/// <summary>
	/// Holds the tools of a view.
	/// </summary>
	public partial class NController
	{
		/// <summary>
		/// A controller with the 24 tools in their fixed order (3 select, 4 move, 23 pan; pan off).
		/// </summary>
		public NController()
		{
			m_Tools = new NToolCollection();
			for (int i = 0; i < 24; i++)
				m_Tools.Add(new NTool(i == 3 ? "Select" : i == 4 ? "Move" : i == 23 ? "Pan" : "Tool " + i, i != 23));
		}

		/// <summary>
		/// Gets the tools.
		/// </summary>
		public NToolCollection Tools
		{
			get
			{
				return m_Tools;
			}
		}

		private NToolCollection m_Tools;
	}

	/// <summary>
	/// The tools of a controller, by index.
	/// </summary>
	public partial class NToolCollection : System.Collections.CollectionBase
	{
		/// <summary>
		/// Gets the tool at an index.
		/// </summary>
		public NTool this[int index]
		{
			get
			{
				return (NTool)List[index];
			}
		}
		internal void Add(NTool tool)
		{
			List.Add(tool);
		}
	}

	/// <summary>
	/// A tool of the view, on or off.
	/// </summary>
	public partial class NTool
	{
		internal NTool(string name, bool enabled)
		{
			m_Name = name;
			m_bEnabled = enabled;
		}

		/// <summary>
		/// Gets the name.
		/// </summary>
		public string Name
		{
			get
			{
				return m_Name;
			}
		}
		/// <summary>
		/// Gets or sets whether the tool acts on mouse input.
		/// </summary>
		public bool Enabled
		{
			get
			{
				return m_bEnabled;
			}
			set
			{
				m_bEnabled = value;
			}
		}

		private string m_Name;
		private bool m_bEnabled;
	}

	#endregion

	#region NGrid

	/// <summary>
	/// A plain grid over the page.
	/// </summary>
	public partial class NGrid
	{
		internal NGrid(NView view)
		{
			m_View = view;
			m_bVisible = true;
		}

		/// <summary>
		/// Gets or sets whether the grid is drawn.
		/// </summary>
		public bool Visible
		{
			get
			{
				return m_bVisible;
			}
			set
			{
				m_bVisible = value;
				if (m_View != null)
					m_View.Invalidate();
			}
		}

		internal NView View
		{
			set
			{
				m_View = value;
			}
		}

		/// <summary>
		/// Draws lines over the page, at least 10 pixels apart (graphics in scene coordinates).
		/// </summary>
		internal void Paint(Graphics graphics, RectangleF page, float scale)
		{
			float step = NRuler.NiceStep(10 / scale);
			using (Pen pen = new Pen(Color.Gainsboro, 1 / scale))
			{
				for (float x = page.Left + step; x < page.Right; x += step)
					graphics.DrawLine(pen, x, page.Top, x, page.Bottom);
				for (float y = page.Top + step; y < page.Bottom; y += step)
					graphics.DrawLine(pen, page.Left, y, page.Right, y);
			}
		}

		private NView m_View;
		private bool m_bVisible;
	}

	#endregion

	#region NRuler, NHorizontalRuler, NVerticalRuler

	/// <summary>
	/// A ruler band of the view, with ticks in its measurement unit.
	/// </summary>
	public abstract partial class NRuler
	{
		internal NRuler(NView view, bool horizontal)
		{
			m_View = view;
			m_bHorizontal = horizontal;
			m_bVisible = true;
		}

		/// <summary>
		/// Gets or sets whether the ruler is shown.
		/// </summary>
		public bool Visible
		{
			get
			{
				return m_bVisible;
			}
			set
			{
				m_bVisible = value;
				if (m_View != null)
					m_View.Invalidate();
			}
		}
		/// <summary>
		/// Gets or sets the unit of the ticks (default: the document's custom world unit).
		/// </summary>
		public NMeasurementUnit MeasurementUnit
		{
			get
			{
				if (m_MeasurementUnit != null)
					return m_MeasurementUnit;
				NDrawingDocument document = m_View == null ? null : m_View.DisplayedDocument;
				return document == null ? null : document.CustomWorldMeasurementUnit;
			}
			set
			{
				m_MeasurementUnit = value;
				if (m_View != null)
					m_View.Invalidate();
			}
		}
		/// <summary>
		/// Takes the document's custom world unit as the unit of the ticks.
		/// </summary>
		public void SynchronizeMeasurmentUnit()
		{
			m_MeasurementUnit = null;
			if (m_View != null)
				m_View.Invalidate();
		}
		/// <summary>
		/// Whether a client coordinate along the ruler lies over the drawing area (past the other
		/// ruler's band and inside the view).
		/// </summary>
		public bool IsInRulerPaintArea(int coordinate)
		{
			if (m_View == null)
				return false;
			Rectangle area = m_View.DrawingArea;
			return m_bHorizontal ? coordinate >= area.Left && coordinate < area.Right : coordinate >= area.Top && coordinate < area.Bottom;
		}

		internal NView View
		{
			set
			{
				m_View = value;
			}
		}

		/// <summary>
		/// The smallest of 1, 2, 5 times a power of ten that is at least the value.
		/// </summary>
		internal static float NiceStep(float least)
		{
			if (!(least > 0) || float.IsInfinity(least))
				return 1;
			float power = (float)Math.Pow(10, Math.Floor(Math.Log10(least)));
			foreach (float factor in new float[] { 1, 2, 5, 10 })
			{
				if (power * factor >= least)
					return power * factor;
			}
			return power * 10;
		}

		/// <summary>
		/// Paints the band with ticks every step (at least 50 pixels) and tenth of a step.
		/// </summary>
		internal void Paint(Graphics graphics)
		{
			NDrawingDocument document = m_View.DisplayedDocument;
			if (!m_bVisible || document == null || MeasurementUnit == null)
				return;
			Rectangle client = m_View.ClientRectangle;
			Rectangle area = m_View.DrawingArea;
			Rectangle band = m_bHorizontal ? new Rectangle(area.Left, 0, area.Width, NView.RulerSize) : new Rectangle(0, area.Top, NView.RulerSize, area.Height);
			graphics.FillRectangle(SystemBrushes.Control, band);
			if (m_bHorizontal && m_View.VerticalRuler.Visible)
				graphics.FillRectangle(SystemBrushes.Control, 0, 0, NView.RulerSize, NView.RulerSize);

			// ruler units per scene unit, and device pixels per ruler unit
			float perScene = new NMeasurementUnitConverter(document.Resolution, document.Resolution).ConvertX(document.MeasurementUnit, MeasurementUnit, 1);
			PointF zero = m_View.SceneToDevice(PointF.Empty);
			PointF one = m_View.SceneToDevice(new PointF(1, 1));
			float pixels = (m_bHorizontal ? one.X - zero.X : one.Y - zero.Y) / perScene;
			if (!(pixels > 0))
				return;
			float step = NiceStep(50 / pixels);
			float start = (m_bHorizontal ? band.Left - zero.X : band.Top - zero.Y) / pixels;
			float end = (m_bHorizontal ? band.Right - zero.X : band.Bottom - zero.Y) / pixels;
			using (Font font = new Font("Arial", 7))
			{
				for (float value = (float)Math.Floor(start / step) * step; value <= end; value += step / 10)
				{
					float position = (m_bHorizontal ? zero.X : zero.Y) + value * pixels;
					bool major = Math.Abs(Math.IEEERemainder(value, step)) < step / 100;
					int length = major ? NView.RulerSize - 2 : NView.RulerSize / 4;
					if (m_bHorizontal)
					{
						if (position < band.Left)
							continue;
						graphics.DrawLine(SystemPens.ControlDarkDark, position, NView.RulerSize - length, position, NView.RulerSize);
						if (major)
							graphics.DrawString(Math.Round(value, 3).ToString(), font, SystemBrushes.ControlText, position + 1, 0);
					}
					else
					{
						if (position < band.Top)
							continue;
						graphics.DrawLine(SystemPens.ControlDarkDark, NView.RulerSize - length, position, NView.RulerSize, position);
						if (major)
							graphics.DrawString(Math.Round(value, 3).ToString(), font, SystemBrushes.ControlText, 0, position + 1);
					}
				}
			}
		}

		private NView m_View;
		private bool m_bHorizontal;
		private bool m_bVisible;
		private NMeasurementUnit m_MeasurementUnit;
	}

	/// <summary>
	/// The ruler along the top of the view.
	/// </summary>
	public partial class NHorizontalRuler : NRuler
	{
		internal NHorizontalRuler(NView view)
			: base(view, true)
		{
		}
	}

	/// <summary>
	/// The ruler along the left side of the view.
	/// </summary>
	public partial class NVerticalRuler : NRuler
	{
		internal NVerticalRuler(NView view)
			: base(view, false)
		{
		}
	}

	#endregion

	#region Holders

	/// <summary>
	/// Shows the document preview while dragging.
	/// </summary>
	public partial class NDrawingPreviewManager
	{
		/// <summary>
		/// Gets or sets whether previews keep the original style (kept).
		/// </summary>
		public bool PreviewWithOriginalStyle
		{
			get
			{
				return m_bPreviewWithOriginalStyle;
			}
			set
			{
				m_bPreviewWithOriginalStyle = value;
			}
		}

		private bool m_bPreviewWithOriginalStyle;
	}

	/// <summary>
	/// Scrolls the view near its edges (kept).
	/// </summary>
	public partial class NAutoScroller
	{
	}

	/// <summary>
	/// The interactivity manager of a view (kept).
	/// </summary>
	public partial class NInteractivityManager
	{
	}

	/// <summary>
	/// The node factory of a view (kept).
	/// </summary>
	public partial class NNodeFactory
	{
	}

	/// <summary>
	/// The snap manager of a view (kept).
	/// </summary>
	public partial class NSnapManager
	{
	}

	/// <summary>
	/// The look of the trackers (kept).
	/// </summary>
	public partial class NTrackersAppearance
	{
	}

	/// <summary>
	/// The trackers manager of a view (kept).
	/// </summary>
	public partial class NTrackersManager
	{
	}

	#endregion
}

namespace Nevron.Diagram
{
	#region NGlobalVisibility

	/// <summary>
	/// What a view shows globally (kept).
	/// </summary>
	public partial class NGlobalVisibility
	{
		/// <summary>
		/// Gets or sets whether connection points are shown (kept).
		/// </summary>
		public bool ShowConnectionPoints
		{
			get
			{
				return m_bShowConnectionPoints;
			}
			set
			{
				m_bShowConnectionPoints = value;
			}
		}

		private bool m_bShowConnectionPoints;
	}

	#endregion

	#region NInteractiveAppearance

	/// <summary>
	/// How highlighted and selected shapes look (kept).
	/// </summary>
	public partial class NInteractiveAppearance
	{
		/// <summary>
		/// Gets or sets how highlighting changes the look (kept).
		/// </summary>
		public AppearanceChangeMode HighlightedAppearanceChangeMode
		{
			get
			{
				return m_HighlightedAppearanceChangeMode;
			}
			set
			{
				m_HighlightedAppearanceChangeMode = value;
			}
		}
		/// <summary>
		/// Gets or sets how selecting changes the look (kept).
		/// </summary>
		public AppearanceChangeMode SelectedAppearanceChangeMode
		{
			get
			{
				return m_SelectedAppearanceChangeMode;
			}
			set
			{
				m_SelectedAppearanceChangeMode = value;
			}
		}
		/// <summary>
		/// Gets or sets whether selecting changes the text (kept).
		/// </summary>
		public bool ChangeSelectedText
		{
			get
			{
				return m_bChangeSelectedText;
			}
			set
			{
				m_bChangeSelectedText = value;
			}
		}
		/// <summary>
		/// Gets or sets whether highlighting changes the text (kept).
		/// </summary>
		public bool ChangeHighlightedText
		{
			get
			{
				return m_bChangeHighlightedText;
			}
			set
			{
				m_bChangeHighlightedText = value;
			}
		}

		private AppearanceChangeMode m_HighlightedAppearanceChangeMode;
		private AppearanceChangeMode m_SelectedAppearanceChangeMode;
		private bool m_bChangeSelectedText;
		private bool m_bChangeHighlightedText;
	}

	#endregion

	#region NDocumentEventArgs, NDocumentCancelEventArgs

	/// <summary>
	/// Names a document (the one a view now shows).
	/// </summary>
	public partial class NDocumentEventArgs : EventArgs
	{
		/// <summary>
		/// Arguments for the document.
		/// </summary>
		public NDocumentEventArgs(NDocument document)
		{
			m_Document = document;
		}

		/// <summary>
		/// Gets the document.
		/// </summary>
		public NDocument Document
		{
			get
			{
				return m_Document;
			}
		}

		private NDocument m_Document;
	}

	/// <summary>
	/// Names a document (the one a view is about to show); setting Cancel keeps the current one.
	/// </summary>
	public partial class NDocumentCancelEventArgs : CancelEventArgs
	{
		/// <summary>
		/// Arguments for the document.
		/// </summary>
		public NDocumentCancelEventArgs(NDocument document)
		{
			m_Document = document;
		}

		/// <summary>
		/// Gets the document.
		/// </summary>
		public NDocument Document
		{
			get
			{
				return m_Document;
			}
		}

		private NDocument m_Document;
	}

	#endregion
}
