using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Nevron.Diagram;
using Nevron.Diagram.Layout;
using Nevron.Dom;
using Nevron.GraphicsCore;
using Xunit;

namespace LayoutTests
{
	/// <summary>
	/// A drawing document with vertices and edges, and layouts built past the licence check.
	/// </summary>
	public class Scene
	{
		public readonly NDrawingDocument Document = new NDrawingDocument();

		public NGraphVertex Vertex(float x, float y, float width = 40, float height = 40)
		{
			NGraphVertex vertex = new NGraphVertex(PredefinedShape2D.Rectangle);
			Document.ActiveLayer.AddChild(vertex);
			vertex.Bounds = new RectangleF(x, y, width, height);
			return vertex;
		}

		public NRoutableGraphEdge Edge(NGraphVertex from, NGraphVertex to)
		{
			NRoutableGraphEdge edge = new NRoutableGraphEdge(RoutableEdgeType.Polyline, RerouteMode.Never);
			Document.ActiveLayer.AddChild(edge);
			edge.FromVertex = from;
			edge.ToVertex = to;
			return edge;
		}

		public static NNodeList List(params INNode[] nodes)
		{
			return new NNodeList(nodes);
		}

		/// <summary>
		/// An uninitialised layout, NLayout's Initialize run up to its refusing licence check, then
		/// the subclass constructor's defaults set through public properties.
		/// </summary>
		public T Layout<T>() where T : NLayout
		{
			T layout = (T)FormatterServices.GetUninitializedObject(typeof(T));
			try
			{
				typeof(NLayout).GetMethod("Initialize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(layout, null);
			}
			catch (TargetInvocationException ex) when (ex.InnerException is LicenseException)
			{
			}
			layout.Document = Document;

			if (layout is NTreeLayout tree)
			{
				tree.Name = "Tree layout";
				tree.Target = TreeLayoutTarget.EntireTree;
				tree.LevelAlignment = TreeLayoutAlign.Center;
				tree.SpanSpacing = 20f;
				tree.ExpandSpacing = 30f;
				tree.LoadScheme(TreeLayoutScheme.NormalCompressed);
			}
			else if (layout is NTableLayout table)
			{
				table.Name = "Table layout";
				table.ApplyToStrokes = false;
				table.ApplyToShapes2DOnly = false;
				table.PreserveNodesCenter = false;
			}
			else if (layout is NForceDirectedLayout force)
			{
				force.Name = "Force directed layout";
				force.SpringLength = 100f;
				force.SpringStiffness = 1f;
				force.ElectricalRepulsion = 100000f;
				force.ForceMagnitudeFactor = 0.05f;
				force.MaxForce = new PointF(50f, 50f);
				force.StopForce = new PointF(1f, 1f);
				force.MaxIterations = 500;
				force.MinDelta = 10f;
				force.EdgeModifyMode = EdgeModifyMode.DoNotModify;
				force.RerouteReflexiveEdges = true;
			}
			return layout;
		}

		/// <summary>
		/// Runs a modal dialog and clicks the named buttons of the modal form in turn.
		/// </summary>
		public static T Click<T>(Func<T> showDialog, params string[] buttons)
		{
			int step = 0;
			using (Timer timer = new Timer())
			{
				timer.Interval = 100;
				timer.Tick += delegate
				{
					Form form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible);
					if (form == null || step >= buttons.Length)
						return;
					((IButtonControl)form.Controls.Find(buttons[step++], true)[0]).PerformClick();
				};
				timer.Start();
				return showDialog();
			}
		}
	}

	public class LayoutTests
	{
		static PointF Center(RectangleF r)
		{
			return new PointF(r.X + r.Width / 2, r.Y + r.Height / 2);
		}

		static void Near(float expected, float actual)
		{
			Assert.InRange(actual, expected - 0.01f, expected + 0.01f);
		}

		static float Distance(NGraphVertex a, NGraphVertex b)
		{
			PointF p = Center(a.Bounds), q = Center(b.Bounds);
			return (float)Math.Sqrt((p.X - q.X) * (p.X - q.X) + (p.Y - q.Y) * (p.Y - q.Y));
		}

		#region Licence

		[Fact]
		public void EveryLayoutConstructorIsRefusedByTheLicenceCheck()
		{
			Assert.Throws<LicenseException>(() => new NTreeLayout());
			Assert.Throws<LicenseException>(() => new NTableLayout(new NDrawingDocument()));
			Assert.Throws<LicenseException>(() => new NForceDirectedLayout());
		}

		#endregion

		#region Tree layout

		[Theory]
		[InlineData(TreeLayoutExpand.TopToBottom)]
		[InlineData(TreeLayoutExpand.BottomToTop)]
		[InlineData(TreeLayoutExpand.LeftToRight)]
		[InlineData(TreeLayoutExpand.RightToLeft)]
		public void TreeLayoutPlacesChildrenOneLevelFromTheirParent(TreeLayoutExpand expand)
		{
			Scene s = new Scene();
			NGraphVertex a = s.Vertex(300, 300, 60, 20), b = s.Vertex(10, 400), c = s.Vertex(500, 20, 20, 30);
			s.Edge(a, b);
			s.Edge(a, c);
			NTreeLayout layout = s.Layout<NTreeLayout>();
			layout.Expand = expand;

			Assert.True(layout.Layout(Scene.List(a, b, c)));

			RectangleF ra = a.Bounds, rb = b.Bounds, rc = c.Bounds;
			bool vertical = expand == TreeLayoutExpand.TopToBottom || expand == TreeLayoutExpand.BottomToTop;
			float levelGap = expand == TreeLayoutExpand.TopToBottom ? rb.Top - ra.Bottom
				: expand == TreeLayoutExpand.BottomToTop ? ra.Top - rb.Bottom
				: expand == TreeLayoutExpand.LeftToRight ? rb.Left - ra.Right : ra.Left - rb.Right;
			Near(30, levelGap);
			// children centred in their level band, side by side, the parent centred over them
			Near(vertical ? Center(rb).Y : Center(rb).X, vertical ? Center(rc).Y : Center(rc).X);
			Near(20, vertical ? rc.Left - rb.Right : rc.Top - rb.Bottom);
			Near(vertical ? (rb.Left + rc.Right) / 2 : (rb.Top + rc.Bottom) / 2, vertical ? Center(ra).X : Center(ra).Y);
			// the cluster layout puts the tree at its origin
			Assert.Equal(PointF.Empty, RectangleF.Union(ra, RectangleF.Union(rb, rc)).Location);
		}

		[Theory]
		[InlineData(TreeLayoutScheme.Normal)]
		[InlineData(TreeLayoutScheme.NormalCompressed)]
		[InlineData(TreeLayoutScheme.Explorer)]
		[InlineData(TreeLayoutScheme.Containment)]
		public void TreeLayoutSchemesArrangeSubtrees(TreeLayoutScheme scheme)
		{
			Scene s = new Scene();
			NGraphVertex a = s.Vertex(0, 0), b = s.Vertex(100, 0), c = s.Vertex(200, 0), d = s.Vertex(300, 0), e = s.Vertex(400, 0);
			s.Edge(a, b);
			s.Edge(a, c);
			s.Edge(b, d);
			s.Edge(b, e);
			NTreeLayout layout = s.Layout<NTreeLayout>();
			layout.LoadScheme(scheme);

			Assert.True(layout.Layout(Scene.List(a, b, c, d, e)));

			switch (scheme)
			{
				case TreeLayoutScheme.Normal:
					// C clears B's whole subtree
					Near(20, c.Bounds.Left - e.Bounds.Right);
					break;
				case TreeLayoutScheme.NormalCompressed:
					// C clears B on its own level only
					Near(20, c.Bounds.Left - b.Bounds.Right);
					Near(Center(b.Bounds).X, (d.Bounds.Left + e.Bounds.Right) / 2);
					break;
				case TreeLayoutScheme.Explorer:
					// children start where their parent ends
					Near(a.Bounds.Right, b.Bounds.Left);
					Near(b.Bounds.Right, d.Bounds.Left);
					break;
				case TreeLayoutScheme.Containment:
					// a parent spans its children
					Near(b.Bounds.Left, a.Bounds.Left);
					Near(c.Bounds.Right - b.Bounds.Left, a.Bounds.Width);
					Near(e.Bounds.Right - d.Bounds.Left, b.Bounds.Width);
					break;
			}
		}

		[Fact]
		public void SubTreeTargetLaysOutEachSubtreeOnceWhateverTheListOrder()
		{
			Scene s = new Scene();
			NGraphVertex a = s.Vertex(0, 0), b = s.Vertex(200, 200), c = s.Vertex(400, 0), e = s.Vertex(10, 500), f = s.Vertex(600, 300);
			s.Edge(a, b);
			s.Edge(a, c);
			s.Edge(b, e);
			s.Edge(b, f);
			NTreeLayout layout = s.Layout<NTreeLayout>();
			layout.Target = TreeLayoutTarget.SubTree;
			layout.PreserveRootsPosition = true;

			// a grandchild listed before the root and one after it
			Assert.True(layout.Layout(Scene.List(e, a, f)));

			Assert.Equal(new PointF(20, 20), Center(a.Bounds));
			Near(30, b.Bounds.Top - a.Bounds.Bottom);
			Near(30, e.Bounds.Top - b.Bounds.Bottom);
			Near(30, f.Bounds.Top - b.Bounds.Bottom);
			Near(20, f.Bounds.Left - e.Bounds.Right);
		}

		[Fact]
		public void EntireTreeTargetLaysOutTheWholeTreeOfAListedVertex()
		{
			Scene s = new Scene();
			NGraphVertex a = s.Vertex(100, 100), b = s.Vertex(300, 20), c = s.Vertex(0, 300);
			s.Edge(a, b);
			s.Edge(a, c);
			NTreeLayout layout = s.Layout<NTreeLayout>();
			layout.PreserveRootsPosition = true;

			Assert.True(layout.Layout(Scene.List(c)));

			Assert.Equal(new PointF(120, 120), Center(a.Bounds));
			Near(30, b.Bounds.Top - a.Bounds.Bottom);
			Near(20, c.Bounds.Left - b.Bounds.Right);
		}

		#endregion

		#region Force directed layout

		[Fact]
		public void ForceDirectedLayoutSpreadsEachGraphAndReroutesSelfLoops()
		{
			Scene s = new Scene();
			NGraphVertex p = s.Vertex(0, 0), q = s.Vertex(10, 300), r = s.Vertex(400, 20), t = s.Vertex(50, 50), u = s.Vertex(60, 60);
			s.Edge(p, q);
			s.Edge(q, r);
			s.Edge(t, u);
			NRoutableGraphEdge loop = s.Edge(t, t);
			NForceDirectedLayout layout = s.Layout<NForceDirectedLayout>();

			Assert.True(layout.Layout(Scene.List(p, q, r, t, u)));

			Assert.InRange(Distance(p, q), 80, 160);
			Assert.InRange(Distance(q, r), 80, 160);
			Assert.InRange(Distance(t, u), 80, 160);
			Assert.True(Distance(p, r) > Distance(p, q));
			// the two graphs are packed apart
			RectangleF first = RectangleF.Union(p.Bounds, RectangleF.Union(q.Bounds, r.Bounds));
			Assert.False(first.IntersectsWith(RectangleF.Union(t.Bounds, u.Bounds)));
			Assert.Equal(new PointF(t.Bounds.X + 30, t.Bounds.Top), loop.Points[0]);
		}

		[Fact]
		public void ForceDirectedLayoutPullsAVertexTowardItsPinnedNeighbourFromAnySide()
		{
			Scene s = new Scene();
			NGraphVertex pinned = s.Vertex(500, 500), free = s.Vertex(900, 900);
			s.Edge(pinned, free);
			NForceDirectedLayout layout = s.Layout<NForceDirectedLayout>();
			layout.PreserveNodesPositions = true;

			Assert.True(layout.Layout(Scene.List(pinned)));

			Assert.Equal(new RectangleF(500, 500, 40, 40), pinned.Bounds);
			Assert.InRange(Distance(pinned, free), 80, 160);
		}

		[Fact]
		public void ForceDirectedLayoutSeparatesCoincidentVertices()
		{
			Scene s = new Scene();
			NGraphVertex a = s.Vertex(100, 100), b = s.Vertex(100, 100);
			s.Edge(a, b);

			Assert.True(s.Layout<NForceDirectedLayout>().Layout(Scene.List(a, b)));

			Assert.InRange(Distance(a, b), 80, 160);
		}

		#endregion

		#region Table and cluster layout

		[Fact]
		public void TableLayoutPutsShapesInRowsWithinTheMaximumWidthAndLeavesStrokes()
		{
			Scene s = new Scene();
			NGraphVertex[] v = Enumerable.Range(0, 5).Select(i => s.Vertex(i * 97, 300 - i * 50)).ToArray();
			NRoutableGraphEdge stroke = s.Edge(null, null);
			stroke.Points = new[] { new PointF(5, 5), new PointF(50, 80) };
			NTableLayout layout = s.Layout<NTableLayout>();
			layout.ClusterLayout.MaxWidth = 130;

			Assert.True(layout.Layout(Scene.List(v[0], v[1], v[2], v[3], v[4], stroke)));

			Assert.Equal(new[] { new PointF(0, 0), new PointF(60, 0), new PointF(0, 60), new PointF(60, 60), new PointF(0, 120) },
				v.Select(x => x.Bounds.Location).ToArray());
			Assert.Equal(new PointF(5, 5), stroke.Points[0]);
		}

		[Theory]
		[InlineData(ClusterLayoutSizeMode.MinimalTable, new float[] { 0, 20, 60, 10, 100, 0 })]
		[InlineData(ClusterLayoutSizeMode.EqualToMaxCluster, new float[] { 10, 20, 100, 10, 160, 0 })]
		[InlineData(ClusterLayoutSizeMode.Minimal, new float[] { 0, 0, 60, 0, 100, 0 })]
		public void ClusterLayoutSizeModesGiveEachClusterItsCell(ClusterLayoutSizeMode mode, float[] expected)
		{
			Scene s = new Scene();
			NGraphVertex[] v = { s.Vertex(300, 0, 40, 20), s.Vertex(0, 300, 20, 40), s.Vertex(200, 200, 60, 60) };
			NTableLayout layout = s.Layout<NTableLayout>();
			layout.ClusterLayout.SizeMode = mode;

			Assert.True(layout.Layout(Scene.List(v)));

			Assert.Equal(expected, v.SelectMany(x => new[] { x.Bounds.X, x.Bounds.Y }).ToArray());
		}

		[Fact]
		public void ClusterLayoutFillsColumnsOfTheGivenRowCountWhenVertical()
		{
			Scene s = new Scene();
			NGraphVertex[] v = { s.Vertex(300, 0), s.Vertex(0, 300), s.Vertex(200, 200) };
			NTableLayout layout = s.Layout<NTableLayout>();
			layout.ClusterLayout.ExpandMode = ClusterLayoutExpandMode.Vertical;
			layout.ClusterLayout.ConstrainMode = ClusterLayoutConstrainMode.Dimension;
			layout.ClusterLayout.MaxRowCount = 2;
			layout.ClusterLayout.SizeMode = ClusterLayoutSizeMode.Minimal;

			Assert.True(layout.Layout(Scene.List(v)));

			Assert.Equal(new[] { new PointF(0, 0), new PointF(0, 60), new PointF(60, 0) }, v.Select(x => x.Bounds.Location).ToArray());
		}

		[Fact]
		public void MinimalTableEndsWithOneRowWhenTheLimitIsWideAndSpacingZero()
		{
			Scene s = new Scene();
			NGraphVertex[] v = { s.Vertex(0, 100), s.Vertex(0, 200), s.Vertex(0, 300) };
			NTableLayout layout = s.Layout<NTableLayout>();
			layout.ClusterLayout.HorizontalSpacing = 0;
			layout.ClusterLayout.MaxWidth = 100000;

			Assert.True(layout.Layout(Scene.List(v)));

			Assert.Equal(new[] { 0f, 40f, 80f }, v.Select(x => x.Bounds.X).ToArray());
			Assert.All(v, x => Assert.Equal(0f, x.Bounds.Y));
		}

		#endregion

		#region Settings dialog

		[Theory]
		[InlineData(true, "OKBtn")]
		[InlineData(false, "CancelBtn")]
		[InlineData(false, "ApplyButton", "CancelBtn")]
		public void SettingsDialogLaysOutOnOkOrApplyOnly(bool result, params string[] buttons)
		{
			Scene s = new Scene();
			NGraphVertex a = s.Vertex(100, 100), b = s.Vertex(300, 300);
			NTableLayout layout = s.Layout<NTableLayout>();

			Assert.Equal(result, Scene.Click(() => layout.ShowLayoutDialog(Scene.List(a, b)), buttons));

			bool laidOut = buttons[0] != "CancelBtn";
			Assert.Equal(laidOut ? new PointF(0, 0) : new PointF(100, 100), a.Bounds.Location);
		}

		[Theory]
		[InlineData("OKBtn")]
		[InlineData("CancelBtn")]
		public void ClusterLayoutEditorReturnsAnEditedCopyOrTheOriginal(string button)
		{
			NClusterLayout original = new NClusterLayout();
			UITypeEditor editor = (UITypeEditor)TypeDescriptor.GetEditor(original, typeof(UITypeEditor));

			object result = Scene.Click(() => editor.EditValue(null, null, original), button);

			Assert.Equal(button == "CancelBtn", ReferenceEquals(original, result));
			Assert.Equal(original.MaxWidth, ((NClusterLayout)result).MaxWidth);
		}

		#endregion

		#region Eligibility, transactions, settings

		[Fact]
		public void LayoutFilterTakesMoveableVerticesAndStrokesOnlyWhenAsked()
		{
			Scene s = new Scene();
			NGraphVertex moveable = s.Vertex(0, 0), fixedX = s.Vertex(100, 0);
			fixedX.Permissions.AllowXMove = false;
			NRoutableGraphEdge edge = s.Edge(moveable, moveable);
			NTreeLayout tree = s.Layout<NTreeLayout>();
			NTableLayout table = s.Layout<NTableLayout>();

			Assert.True(tree.CanLayout(Scene.List(moveable)));
			Assert.False(tree.CanLayout(Scene.List(fixedX, edge)));
			Assert.False(table.CanLayout(Scene.List(edge)));
			table.ApplyToStrokes = true;
			Assert.True(table.CanLayout(Scene.List(edge)));
			table.ApplyToShapes2DOnly = true;
			Assert.Equal(1, Scene.List(moveable, edge).FilterCount(table.GetLayoutFilter()));
		}

		[Fact]
		public void AnimatedLayoutIsOneUndoableTransaction()
		{
			Scene s = new Scene();
			NGraphVertex a = s.Vertex(100, 100), b = s.Vertex(300, 300), c = s.Vertex(0, 200);
			s.Edge(a, b);
			s.Edge(a, c);
			NTreeLayout layout = s.Layout<NTreeLayout>();
			layout.Animate = true;
			layout.AnimationFrames = 4;

			Assert.True(layout.Layout(Scene.List(a, b, c)));
			Assert.NotEqual(new PointF(100, 100), a.Bounds.Location);

			Assert.True(s.Document.HistoryService.Undo());
			Assert.Equal(new PointF(100, 100), a.Bounds.Location);
			Assert.Equal(new PointF(300, 300), b.Bounds.Location);
			Assert.Equal(new PointF(0, 200), c.Bounds.Location);
		}

		[Fact]
		public void CloneIsDeepAndUnitChangesConvertLengthSettings()
		{
			Scene s = new Scene();
			NTreeLayout layout = s.Layout<NTreeLayout>();
			NTreeLayout clone = (NTreeLayout)layout.Clone();

			Assert.NotSame(layout.ClusterLayout, clone.ClusterLayout);
			Assert.Same(s.Document, clone.Document);
			Assert.Equal(TreeLayoutTarget.EntireTree, clone.Target);

			layout.MeasurementUnit = NMetricUnit.Millimeter;

			Near(20 * 25.4f / 96, layout.SpanSpacing);
			Near(30 * 25.4f / 96, layout.ExpandSpacing);
			Near(20 * 25.4f / 96, layout.ClusterLayout.HorizontalSpacing);
			Assert.Equal(20f, clone.SpanSpacing);
			Assert.Equal(20f, clone.ClusterLayout.HorizontalSpacing);
		}

		#endregion
	}
}
