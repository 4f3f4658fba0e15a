/*
 * AddVertex and Connect put 40 by 30 rectangle vertices and polyline edges on the active layer;
 * Main wires them into a tree, prints positions before and after the tree layout, and returns 0,
 * or 1 when a LicenseException is thrown.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using Nevron.Diagram;
using Nevron.Diagram.Layout;
using Nevron.Dom;

namespace LayoutExample
{
	/// <summary>
	/// Builds a small tree of shapes in a drawing document, lays it out with a tree layout and prints
	/// the shapes' positions.
	/// </summary>
	class Program
	{
		static NGraphVertex AddVertex(NDrawingDocument document, string name)
		{
			NGraphVertex vertex = new NGraphVertex(PredefinedShape2D.Rectangle);
			document.ActiveLayer.AddChild(vertex);
			vertex.Name = name;
			// Every vertex starts at the origin, so the first print shows all four at 0, 0.
			vertex.Bounds = new RectangleF(0, 0, 40, 30);
			return vertex;
		}

		static void Connect(NDrawingDocument document, NGraphVertex from, NGraphVertex to)
		{
			NRoutableGraphEdge edge = new NRoutableGraphEdge(RoutableEdgeType.Polyline, RerouteMode.Never);
			document.ActiveLayer.AddChild(edge);
			edge.FromVertex = from;
			edge.ToVertex = to;
		}

		static void Print(string title, NGraphVertex[] vertices)
		{
			Console.WriteLine(title);
			foreach (NGraphVertex vertex in vertices)
				Console.WriteLine("  {0}: {1}, {2}", vertex.Name, vertex.Bounds.X, vertex.Bounds.Y);
		}

		static int Main()
		{
			NDrawingDocument document = new NDrawingDocument();
			NGraphVertex root = AddVertex(document, "root");
			NGraphVertex left = AddVertex(document, "left");
			NGraphVertex right = AddVertex(document, "right");
			NGraphVertex leaf = AddVertex(document, "leaf");
			Connect(document, root, left);
			Connect(document, root, right);
			Connect(document, left, leaf);
			// The array order fixes the print order and is also the node list handed to the
			// layout.
			NGraphVertex[] vertices = { root, left, right, leaf };
			Print("Before the layout:", vertices);

			try
			{
				NTreeLayout layout = new NTreeLayout(document);
				layout.Layout(new NNodeList(vertices));
				Print("After the tree layout:", vertices);
				return 0;
			}
			catch (LicenseException ex)
			{
				// Exit code 1 lets a caller tell the refused layout from a run that printed the
				// laid-out positions.
				Console.WriteLine("The tree layout is refused by the licence check: " + ex.Message);
				return 1;
			}
		}
	}
}
