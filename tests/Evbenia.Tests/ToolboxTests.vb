Imports Xunit
Imports Evbenia
Imports Nevron.Diagram

''' <summary>
''' The toolbox tools as a user works them: a click on the tool, then presses, drags and clicks on
''' the page of a new drawing; each test checks the shape the program puts in the document.
''' </summary>
<Collection("Main window")>
Public Class ToolboxTests
    Inherits ToolboxSteps

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so every test starts here: the
    ''' shared main window is built on first use, and File ▸ New gives an empty drawing with an
    ''' empty markup layer.
    ''' </summary>
    Public Sub New()
        TestApp.MainForm()
        NewDrawing()
    End Sub

    ''' <summary>The one shape on the markup layer, of the given kind.</summary>
    Private Function Only(Of T)() As T
        ' The count is checked first, so a tool that drew nothing or more than one shape fails
        ' here with a clear count rather than at the index. Assert.IsType then requires the exact
        ' type T and returns the shape typed as T.
        Assert.Equal(1, Markup().Count)
        Return Assert.IsType(Of T)(Markup()(0))
    End Function

    ''' <summary>The abbreviation of the drawing's world unit (the new drawing's default unit).</summary>
    Private Shared Function U() As String
        ' Every measured string in these tests is the rounded number followed by this
        ' abbreviation; area strings add "²" after it.
        Return Doc().CustomWorldMeasurementUnit.Abbreviation
    End Function

    ''' <summary>Equal within 0.1 % (the program rounds π, its polygon points and its results).</summary>
    Private Shared Sub Near(ByVal expected As Double, ByVal actual As Double)
        ' The tolerance is relative to the expected value. For 2000 the range is 1998 to 2002; for
        ' 0 it is exactly 0. Math.Abs keeps the lower bound below the upper one when the expected
        ' value is negative.
        Assert.InRange(actual, expected - Math.Abs(expected) / 1000, expected + Math.Abs(expected) / 1000)
    End Sub

    ''' <summary>Equal points within 0.001 mm (the view's float arithmetic).</summary>
    Private Shared Sub Same(ByVal expected As PointF, ByVal actual As PointF)
        ' Points are compared by Euclidean distance. An error of 0.0008 in both X and Y (about
        ' 0.00113 apart) fails, even though each coordinate alone is within 0.001. The message
        ' shows both points.
        Assert.True(Dist(expected, actual) < 0.001, expected.ToString & " <> " & actual.ToString)
    End Sub

    ''' <summary>
    ''' The lengths are checked before indexing, so a missing or extra point fails cleanly. The
    ''' points are then compared pairwise in order, so the same points in another order fail.
    ''' </summary>
    Private Shared Sub Same(ByVal expected() As PointF, ByVal actual() As PointF)
        Assert.Equal(expected.Length, actual.Length)
        For i = 0 To expected.Length - 1
            Same(expected(i), actual(i))
        Next
    End Sub

    ''' <summary>
    ''' Rectangles are compared by their top-left and bottom-right corners. Width and height are
    ''' therefore checked through the far corner, with the same 0.001 tolerance.
    ''' </summary>
    Private Shared Sub SameRect(ByVal expected As RectangleF, ByVal actual As RectangleF)
        Same(expected.Location, actual.Location)
        Same(New PointF(expected.Right, expected.Bottom), New PointF(actual.Right, actual.Bottom))
    End Sub

    ''' <summary>Holds Shift while a tool drags from (100, 100) to (140, 120); the shape it draws.</summary>
    Private Function ShiftDrawn(ByVal tool As String) As NShape
        ' Shift is held only for the drag and released before the result is read. Index 1 holds
        ' because every caller has already drawn one shape in the same test, so the shift-drawn
        ' shape is the second child.
        PickTool(tool)
        Shift(True)
        Drag(100, 100, 140, 120)
        Shift(False)
        Return CType(Markup()(1), NShape)
    End Function

    ''' <summary>
    ''' This is the Pythagorean distance. For example, from (20, 30) to (80, 110) it is sqrt(60² +
    ''' 80²) = 100.
    ''' </summary>
    Private Shared Function Dist(ByVal a As PointF, ByVal b As PointF) As Double
        Return Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2)
    End Function

    <Fact>
    Public Sub LineToolDrawsALineWithEndsWeightAndDash()
        ' Expected points come from Seen rather than the raw millimetres. A press lands on a whole
        ' view pixel, and the view reads back that pixel's page point, which can differ slightly
        ' from the point asked for.
        PickTool("btnLineTool")
        Drag(20, 30, 80, 110)
        Dim l = Only(Of NovoLine)()
        Same(Seen(20, 30), l.StartPoint)
        Same(Seen(80, 110), l.EndPoint)
        ' The palette's "Line Length" is the end-to-end distance rounded to two places with the
        ' unit appended. A length of exactly 100 reads "100", because Math.Round(100.0,
        ' 2).ToString drops the decimals.
        Assert.Equal(Math.Round(Dist(l.StartPoint, l.EndPoint), 2).ToString & U(), GetProp(l, "Line Length"))
        ' Each value is written through the palette's property descriptor and then read back from
        ' the line's style. This checks that "Line Head" maps to the start arrowhead, "Line Tail"
        ' to the end arrowhead, and so on.
        SetProp(l, "Line Head", ArrowheadShape.ClosedArrow)
        SetProp(l, "Line Tail", ArrowheadShape.Circle)
        SetProp(l, "End Cap Size", 8)
        SetProp(l, "Line Weight", 3)
        SetProp(l, "Line Type", Nevron.GraphicsCore.LinePattern.Dash)
        Assert.Equal(ArrowheadShape.ClosedArrow, l.Style.StartArrowheadStyle.Shape)
        Assert.Equal(ArrowheadShape.Circle, l.Style.EndArrowheadStyle.Shape)
        Assert.Equal(8.0F, l.Style.EndArrowheadStyle.Size.Width)
        Assert.Equal(3.0F, l.Style.StrokeStyle.Width.Value)
        Assert.Equal(Nevron.GraphicsCore.LinePattern.Dash, l.Style.StrokeStyle.Pattern)
    End Sub

    <Fact>
    Public Sub RectangleToolDrawsARectangleOrWithShiftASquareWithALabel()
        PickTool("btnRectTool")
        Drag(20, 30, 80, 60)
        Dim r = Only(Of NovoRectangle)()
        Dim a = Seen(20, 30), b = Seen(80, 60)
        ' The drag ran from top-left to bottom-right, so the two seen points are the expected
        ' corners.
        SameRect(New RectangleF(a.X, a.Y, b.X - a.X, b.Y - a.Y), r.Bounds)
        Assert.Equal(Math.Round(b.X - a.X, 2).ToString & U(), r.myWidth)
        Assert.Equal(Math.Round(b.Y - a.Y, 2).ToString & U(), r.myHeight)
        ' The expected area is the product of the already-rounded width and height, rounded again.
        ' For example, 60.01 × 30.02 = 1801.5002, which reads "1801.5" followed by the unit and
        ' "²".
        Assert.Equal(Math.Round(Math.Round(b.X - a.X, 2) * Math.Round(b.Y - a.Y, 2), 2).ToString & U() & "²", r.Area)
        SetProp(r, "Text", "Kitchen")
        Assert.Equal("Kitchen", r.TextLabel.Text)
        Assert.Equal(r.Bounds, r.TextLabel.Rect)

        ' Shift turns the 40 × 20 drag into a square. Its side must equal the horizontal seen span
        ' to three places, and the square stays anchored at the press point.
        Dim sq = ShiftDrawn("btnRectTool")
        Assert.Equal(sq.Bounds.Width, sq.Bounds.Height)
        Assert.Equal(Seen(140, 120).X - Seen(100, 100).X, sq.Bounds.Width, 3)
        Same(Seen(100, 100), sq.Bounds.Location)
        ' Dragged up and left, the side is still the larger distance.
        PickTool("btnRectTool")
        Shift(True)
        Drag(90, 90, 60, 50)
        Shift(False)
        ' This drag is 30 wide and 40 high, so the larger distance makes the side the vertical
        ' span between y 90 and y 50. This square is the third shape on the layer, after r and the
        ' first square.
        Assert.Equal(Seen(0, 90).Y - Seen(0, 50).Y, CType(Markup()(2), NShape).Bounds.Width, 3)
        ' A height with no number in it changes nothing, not even the rotation.
        r.Rotation = 30
        ' "abc" holds no number. The assertion checks that the 30° rotation set just before
        ' survives this assignment.
        r.myHeight = "abc"
        Assert.Equal(30.0F, r.Rotation, 3)
    End Sub

    <Fact>
    Public Sub EllipseToolDrawsAnEllipseWithItsAreaAndCircumference()
        PickTool("btnEllipseTool")
        Drag(20, 30, 60, 50)
        Dim e = Only(Of NovoEllipse)()
        Dim a = Seen(20, 30), b = Seen(60, 50)
        Dim w As Double = b.X - a.X, h As Double = b.Y - a.Y
        SameRect(New RectangleF(a.X, a.Y, CSng(w), CSng(h)), e.Bounds)
        ' This is an exact string comparison, so the expected area uses 3.14159 rather than
        ' Math.PI. For w 40 and h 20 it is 3.14159 × 20 × 10 = 628.318, which reads "628.32".
        Assert.Equal(Math.Round(3.14159 * w / 2 * h / 2, 2).ToString & U() & "²", e.Area)
        ' The expected circumference is 2π·sqrt((a² + b²)/2), with half axes a = w/2 and b = h/2.
        ' For w 40 and h 20 that is 2π·sqrt(250) ≈ 99.35, and the value must be within 0.1 %.
        Near(2 * Math.PI * Math.Sqrt((w * w / 4 + h * h / 4) / 2), e.Circumference)
        ' With Shift a circle grows from the press point towards the pointer.
        Same(Seen(100, 100), ShiftDrawn("btnEllipseTool").Bounds.Location)
    End Sub

    <Fact>
    Public Sub CloudToolDrawsACloudInTheDraggedBox()
        PickTool("btnCloudTool")
        ' The drag runs from bottom-right up to top-left. The expected box still has the smaller
        ' corner as its location and a positive width and height.
        Drag(80, 60, 20, 30)
        Dim c = Only(Of NovoCloud)()
        Dim a = Seen(20, 30), b = Seen(80, 60)
        SameRect(New RectangleF(a.X, a.Y, b.X - a.X, b.Y - a.Y), c.Bounds)
        SetProp(c, "Text", "Tree")
        Assert.Equal("Tree", c.TextLabel.Text)
    End Sub

    <Fact>
    Public Sub RegularPolygonToolDrawsAPentagonWithItsArea()
        PickTool("btnRegularPolyTool")
        Drag(20, 30, 80, 50)
        Dim p = Only(Of NovoPolygon)()
        Dim a = Seen(20, 30), b = Seen(80, 50)
        Dim w As Double = b.X - a.X
        ' The bounds are a square whose side is the 60 mm horizontal drag; the 20 mm vertical drag
        ' is ignored.
        SameRect(New RectangleF(a.X, a.Y, CSng(w), CSng(w)), p.Bounds)
        ' A regular pentagon (5/2 · R² · sin 72°) stretched from its own bounds (R (1 + cos 36°) wide,
        ' 2R sin 72° high) to the w × w square.
        Near(2.5 * Math.Sin(72 * Math.PI / 180) * w * w / ((1 + Math.Cos(Math.PI / 5)) * 2 * Math.Sin(72 * Math.PI / 180)), p.Area)
        ' Dragged up and left, the square ends at the press point.
        PickTool("btnRegularPolyTool")
        ' This drag goes up and left, from (100, 100) to (60, 80). The square's bottom-right
        ' corner must sit on the press point.
        Drag(100, 100, 60, 80)
        Dim q As NovoPolygon = Markup()(1)
        Same(Seen(100, 100), New PointF(q.Bounds.Right, q.Bounds.Bottom))
        ' Reading the font keeps the text's colour.
        CType(q.Labels.DefaultLabel, NovoLabel).TextStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(Color.Red)
        ' Reading myFont is the step under test. The local only forces the getter to run, and the
        ' next assertion checks that the label's red text fill survived the read.
        Dim fnt As Font = q.myFont
        ' The colours are compared by ARGB value, so a named colour and an equal colour built from
        ' components still match.
        Assert.Equal(Color.Red.ToArgb, CType(q.Labels.DefaultLabel, NovoLabel).TextStyle.FillStyle.GetPrimaryColor.ToArgb)
    End Sub

    <Fact>
    Public Sub ArrowheadToolDrawsAnArrowWithPortsOnItsCorners()
        PickTool("btnArrowTool")
        Drag(20, 30, 80, 110)
        Dim ar = Only(Of NovoArrowHead)()
        Dim a = Seen(20, 30), b = Seen(80, 110)
        SameRect(New RectangleF(a.X, a.Y, b.X - a.X, b.Y - a.Y), ar.Bounds)
        Dim ports As New List(Of PointF)
        ' Port centres are collected in scene coordinates. Each expected point (the centre and the
        ' four corners) must lie within 0.01 of some port; the order of the ports and any extra
        ' ports are not checked.
        For Each port As NPort In ar.Ports.Children(Nothing)
            ports.Add(port.Center)
        Next
        Dim r = ar.Bounds
        For Each expected In {New PointF(r.X + r.Width / 2, r.Y + r.Height / 2), r.Location, New PointF(r.Right, r.Top), New PointF(r.Left, r.Bottom), New PointF(r.Right, r.Bottom)}
            Assert.Contains(ports, Function(q) Dist(q, expected) < 0.01)
        Next
        ' The Width and Height shown in the palette are the bounds' sizes, rounded to two places
        ' with the unit.
        Assert.Equal(Math.Round(r.Width, 2).ToString & U(), GetProp(ar, "Width"))
        Assert.Equal(Math.Round(r.Height, 2).ToString & U(), GetProp(ar, "Height"))
        ' FillColour is written and read back, and the two are compared by ARGB value.
        ar.FillColour = Color.Lime
        Assert.Equal(Color.Lime.ToArgb, ar.FillColour.ToArgb)
    End Sub


    <Fact>
    Public Sub ArcToolDrawsAQuarterEllipseFromPressToRelease()
        PickTool("btnArcTool")
        Drag(20, 30, 80, 110)
        Dim arc = Only(Of NovoArc)()
        Dim a = Seen(20, 30), b = Seen(80, 110)
        ' Unlike the other tests, the ends are compared for exact PointF equality, so the arc must
        ' store exactly the points the view read.
        Assert.Equal(a, arc.StartPoint)
        Assert.Equal(b, arc.EndPoint)
        ' A quarter of the ellipse with half axes |dx| and |dy| (Ramanujan's perimeter / 4).
        Dim rx As Double = b.X - a.X, ry As Double = b.Y - a.Y
        ' This is Ramanujan's first perimeter approximation divided by four. With half axes 60 and
        ' 80 it gives π(420 − sqrt(78000))/4 ≈ 110.5, and the arc's length must be within 1 % of
        ' that.
        Dim quarter As Double = Math.PI * (3 * (rx + ry) - Math.Sqrt((3 * rx + ry) * (rx + 3 * ry))) / 4
        Assert.InRange(CDbl(arc.Length), quarter * 0.99, quarter * 1.01)
    End Sub

    <Fact>
    Public Sub BezierToolDrawsACurveFromPressToRelease()
        PickTool("btnBezierTool")
        Drag(20, 30, 80, 110)
        Dim bz = Only(Of NovoBezier)()
        Same(Seen(20, 30), bz.StartPoint)
        Same(Seen(80, 110), bz.EndPoint)
        ' The curve bows away from its chord, so its length must exceed the straight distance
        ' between its ends. The palette shows that curve length rounded to two places.
        Assert.True(bz.Length > Dist(bz.StartPoint, bz.EndPoint))
        Assert.Equal(Math.Round(bz.Length, 2).ToString & U(), GetProp(bz, "Line Length"))
    End Sub

    <Fact>
    Public Sub PolylineToolTakesClickedPointsUntilARightClick()
        PickTool("btnPolylineTool")
        ' Each left click adds a vertex. The move to (120, 95) and the right click there supply
        ' the fourth point and end the polyline.
        ClickAt(20, 30)
        ClickAt(60, 35)
        ClickAt(70, 90)
        MoveTo(120, 95)
        ClickAt(120, 95, MouseButtons.Right)
        Dim pl = Only(Of NovoPolyLine)()
        Dim pts = {Seen(20, 30), Seen(60, 35), Seen(70, 90), Seen(120, 95)}
        Same(pts, pl.Points)
        ' LLength is compared, to one decimal place, with the sum of the three seen segment
        ' lengths rounded to two places.
        Assert.Equal(Math.Round(Dist(pts(0), pts(1)) + Dist(pts(1), pts(2)) + Dist(pts(2), pts(3)), 2), pl.LLength, 1)
        ' The tool is done: a further move draws nothing.
        MoveTo(150, 150)
        ' No shape appears after the move, so the tool stopped drawing at the right click.
        Assert.Equal(1, Markup().Count)
    End Sub

    <Fact>
    Public Sub IrregularPolygonToolClosesTheClickedPointsWithItsArea()
        PickTool("btnIPolygonTool")
        ' One click plus the move and right click at (100, 22) give only two points. The result
        ' must stay a polyline rather than become a polygon.
        ClickAt(20, 20)
        MoveTo(100, 22)
        ' Two points are too few: a right-click leaves the outline open.
        ClickAt(100, 22, MouseButtons.Right)
        Assert.IsType(Of NovoPolyLine)(Markup()(0))
        ' Two more left clicks, then a move and right click at (21, 79), must leave exactly one
        ' irregular polygon. Its four points include (100, 22) only once.
        ClickAt(100, 22)
        ClickAt(100, 80)
        MoveTo(21, 79)
        ClickAt(21, 79, MouseButtons.Right)
        Dim ip = Only(Of NovoIrregularPolygon)()
        Dim p = {Seen(20, 20), Seen(100, 22), Seen(100, 80), Seen(21, 79)}
        Same(p, ip.Points)
        Dim sum As Double = 0
        ' This is the shoelace formula, wrapping from the fourth point back to the first with Mod
        ' 4. For an 80 × 60 rectangle, |sum|/2 = 4800, which the "0.00" format shows as "4800.00".
        For i = 0 To 3
            sum += p(i).X * p((i + 1) Mod 4).Y - p((i + 1) Mod 4).X * p(i).Y
        Next
        Assert.Equal(Math.Round(Math.Abs(sum) / 2, 2).ToString("0.00") & U() & "²", ip.Area)
    End Sub

    <Fact>
    Public Sub PipeToolBendsThroughThreeClicks()
        PickTool("btnPipe")
        ' Three left clicks end the pipe; no right click is needed.
        ClickAt(20, 30)
        ClickAt(80, 30)
        ClickAt(80, 100)
        Dim pipe = Only(Of NovoPipe)()
        Dim b = pipe.Bounds
        ' After inflating the bounds by 10 on each side, each clicked point must lie inside them.
        b.Inflate(10, 10)
        For Each p In {Seen(20, 30), Seen(80, 30), Seen(80, 100)}
            Assert.True(b.Contains(p))
        Next
        ' The clicks span 60 × 70, and the bounds must exceed 40 × 50.
        Assert.True(pipe.Bounds.Width > 40 AndAlso pipe.Bounds.Height > 50)
        ' Three points end the pipe: the tool is back to select.
        Assert.Equal(ToolboxPanel.Shapes.shpSELECT, TestApp.MainForm().pnlToolBox.DrawingManager.CurrentShape)
        RunsThrough(pipe, Seen(20, 30), Seen(80, 30), Seen(80, 100))
        ' On A4 at 1:50: a U-bend, and a nearly straight run.
        For Each c In {New Single() {150, 60, 170, 90, 200, 70}, New Single() {150, 95, 175, 97, 200, 99}}
            ' Each array holds three click points as x1, y1, x2, y2, x3, y3. Each run starts a new
            ' A4 drawing at 1:50, so Only finds just that run's pipe.
            FreshDrawing("A4", "1:50")
            PickTool("btnPipe")
            ClickAt(c(0), c(1)) : ClickAt(c(2), c(3)) : ClickAt(c(4), c(5))
            RunsThrough(Only(Of NovoPipe)(), Seen(c(0), c(1)), Seen(c(2), c(3)), Seen(c(4), c(5)))
        Next
    End Sub

    ''' <summary>The pipe's centre line (flattened) passes within 0.05 mm of each point.</summary>
    Private Shared Sub RunsThrough(ByVal pipe As NovoPipe, ByVal ParamArray points() As PointF)
        ' The scene path is disposed when the check ends.
        Using path = pipe.GetScenePath()
            ' Flattening with tolerance 0.001 replaces curves by short straight segments, so
            ' distance can be measured segment by segment.
            path.Flatten(Nothing, 0.001F)
            Dim q = path.PathPoints
            For Each p In points
                Dim near As Double = Double.MaxValue
                ' For each segment, t is the projection of p onto it, clamped to [0, 1], so the
                ' nearest point lies on the segment rather than on its extended line. A
                ' zero-length segment uses t = 0, which avoids a division by zero. For example,
                ' with segment (0, 0)–(10, 0) and p at (12, 3), t is 1.2 clamped to 1, giving a
                ' distance of sqrt(13) ≈ 3.61.
                For i = 1 To q.Length - 1
                    Dim dx = q(i).X - q(i - 1).X, dy = q(i).Y - q(i - 1).Y
                    Dim t = If(dx = 0 AndAlso dy = 0, 0, Math.Max(0, Math.Min(1, ((p.X - q(i - 1).X) * dx + (p.Y - q(i - 1).Y) * dy) / (dx * dx + dy * dy))))
                    near = Math.Min(near, Dist(p, New PointF(CSng(q(i - 1).X + t * dx), CSng(q(i - 1).Y + t * dy))))
                Next
                ' near starts at Double.MaxValue, so a path with fewer than two points leaves it
                ' there and the assertion fails.
                Assert.True(near < 0.05, p.ToString & " is " & near & " off the pipe")
            Next
        End Using
    End Sub

    <Fact>
    Public Sub PolycurveToolCurvesThroughClickedPointsUntilARightClick()
        PickTool("btnPCurve")
        ClickAt(20, 30)
        ClickAt(60, 80)
        MoveTo(110, 40)
        ClickAt(110, 40, MouseButtons.Right)
        Dim pc = Only(Of NovoPCurve)()
        ' Three clicks give seven path points: a start point plus two cubic Bézier segments of
        ' three points each. The clicked points therefore fall at indices 0, 3 and 6.
        Dim pts = pc.Path.PathPoints
        Assert.Equal(7, pts.Length)
        Assert.True(Dist(pts(0), Seen(20, 30)) < 0.01)
        Assert.True(Dist(pts(3), Seen(60, 80)) < 0.01)
        Assert.True(Dist(pts(6), Seen(110, 40)) < 0.01)
    End Sub

    <Fact>
    Public Sub SegmentedCloudToolArcsAroundTheClickedOutline()
        PickTool("btnSegCloud")
        ClickAt(20, 20)
        ClickAt(100, 25)
        ClickAt(90, 90)
        MoveTo(25, 80)
        ClickAt(25, 80, MouseButtons.Right)
        Dim sc = Only(Of NovoSegCloud)()
        ' The bounds are inflated by 1 and checked against the first three clicked points only.
        Dim b = sc.Bounds
        b.Inflate(1, 1)
        For Each p In {Seen(20, 20), Seen(100, 25), Seen(90, 90)}
            Assert.True(b.Contains(p))
        Next
        ' myHeight and myWidth are the bounds' sizes, rounded to two places with the unit.
        Assert.Equal(Math.Round(sc.Bounds.Height, 2).ToString & U(), sc.myHeight)
        Assert.Equal(Math.Round(sc.Bounds.Width, 2).ToString & U(), sc.myWidth)
    End Sub

    <Fact>
    Public Sub DistanceToolLabelsTheMeasuredLength()
        PickTool("btnDistanceTool")
        Drag(20, 30, 80, 110)
        Dim d = Only(Of NovoDistance)()
        Same(Seen(20, 30), d.StartPoint)
        Same(Seen(80, 110), d.EndPoint)
        ' The distance label rounds to whole units and puts a space before the unit, so 100.4
        ' reads "100" then a space then the unit.
        Assert.Equal(Math.Round(Dist(d.StartPoint, d.EndPoint), 0).ToString & " " & U(), d.DText)
    End Sub

    <Fact>
    Public Sub AngleToolMeasuresTheAngleOfThreeClicks()
        PickTool("btnAngleTool")
        ClickAt(100, 30)
        ClickAt(50, 80)
        ClickAt(150, 120)
        Dim an = Only(Of NovoAngle)()
        Dim f = Seen(100, 30), m = Seen(50, 80), s = Seen(150, 120)
        Same({f, m, s}, an.Points)
        ' The expected angle is the absolute difference between the two ray directions from the
        ' middle click, in degrees, and aAngle must be within one degree of it. Here the rays
        ' point at about −45° and 21.8°, so the angle is about 66.8°.
        Dim exact = Math.Abs(Math.Atan2(f.Y - m.Y, f.X - m.X) - Math.Atan2(s.Y - m.Y, s.X - m.X)) * 180 / Math.PI
        Assert.InRange(an.aAngle, exact - 1, exact + 1)
        ' oAngle must be exactly 180 minus aAngle, and the label shows aAngle's ToString.
        Assert.Equal(180 - an.aAngle, an.oAngle)
        Assert.Equal(an.aAngle.ToString, an.angleLable.Text)
    End Sub


    <Fact>
    Public Sub TextBoxToolDrawsATextBoxThatFitsItsTextWhenAnEditEnds()
        PickTool("btnTextBox")
        Drag(20, 30, 80, 60)
        Dim tb = Only(Of NovoTextBox)()
        Dim a = Seen(20, 30), b = Seen(80, 60)
        SameRect(New RectangleF(a.X, a.Y, b.X - a.X, b.Y - a.Y), tb.Bounds)
        ' A new text box starts with the text "Text".
        Assert.Equal("Text", tb.Text)
        ' An in-place edit: a double click with the select tool opens the edit window over the box,
        ' the typed text replaces the selected one and Enter ends the edit.
        Dim centre = tb.Center
        PickTool("btnSelectTool")
        ClickAt(50, 45)
        ' The click at (50, 45), the box's middle, selects it. OnDoubleClick is then invoked on
        ' the view directly.
        TestApp.CallMember(View(), "OnDoubleClick", EventArgs.Empty)
        Assert.True(View().isEditWindow)
        ' The edit window must be the view's only control, a TextBox, with the current text
        ' selected so that typing replaces it.
        Dim ed = Assert.IsAssignableFrom(Of TextBox)(Assert.Single(View().Controls))
        Assert.Equal("Text", ed.SelectedText)
        ed.SelectedText = "A longer line of typed text"
        ' Enter sent to the edit box ends the edit. The control is removed, the flag is cleared,
        ' and the label takes the typed text.
        TestApp.CallMember(ed, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Empty(View().Controls)
        Assert.False(View().isEditWindow)
        Assert.Equal("A longer line of typed text", tb.TextLabel.Text)
        ' The box refits about its centre, which must move less than 0.01. The one long line makes
        ' the box wider than it is tall.
        Assert.True(Dist(centre, tb.Center) < 0.01)
        Assert.True(tb.Bounds.Width > tb.Bounds.Height)
        ' The box is a little larger than its text, after the edit and after a change of font.
        Dim fits = Sub()
                       Dim info As New NTextPaintInfo
                       tb.TextLabel.GetTextPaintInfo(tb.TextLabel.Text, info)
                       ' On each axis the box must be at least the text's painted size and at most
                       ' twice that. For example, text 30 wide allows a width from 30 to 60.
                       Assert.InRange(tb.Bounds.Width, info.Size.Width, 2 * info.Size.Width)
                       Assert.InRange(tb.Bounds.Height, info.Size.Height, 2 * info.Size.Height)
                   End Sub
        fits()
        ' Assigning a larger bold font must refit the box within the same ranges.
        tb.myFont = New Font("Arial", 20, FontStyle.Bold)
        fits()
        ' With Shift a square grows from the press point.
        Same(Seen(100, 100), ShiftDrawn("btnTextBox").Bounds.Location)
    End Sub

    <Fact>
    Public Sub TableToolDrawsATableWhoseCellsMergeAndWhoseRowsAndColumnsChange()
        PickTool("btnTable")
        Drag(20, 30, 110, 90)
        Dim tb = Only(Of NovoTable)()
        Dim a = Seen(20, 30), b = Seen(110, 90)
        SameRect(New RectangleF(a.X, a.Y, b.X - a.X, b.Y - a.Y), tb.Bounds)
        Dim rows = tb.RowsCount, cols = tb.ColumnCount
        Dim dm = TestApp.MainForm().pnlToolBox.DrawingManager
        ' A click on the top-left cell selects it; the table's context menu acts on it.
        ClickAt(tb.Bounds.X + 2, tb.Bounds.Y + 2)
        Assert.Equal(0, tb.SelectedCell.StartX)
        Assert.Equal(0, tb.SelectedCell.StartY)
        ' The context menu items act on the selected cell. The merges must set EndX to 2 and EndY
        ' to 1; each insert and delete must change the row or column count by one and back.
        dm.mnuContextMergeRight.PerformClick()
        Assert.Equal(2, tb.SelectedCell.EndX)
        dm.mnuContextMergeDown.PerformClick()
        Assert.Equal(1, tb.SelectedCell.EndY)
        dm.mnuContextInsertRow.PerformClick()
        Assert.Equal(rows + 1, tb.RowsCount)
        dm.mnuContextDeleteRow.PerformClick()
        Assert.Equal(rows, tb.RowsCount)
        dm.mnuContextInsertcolunm.PerformClick()
        Assert.Equal(cols + 1, tb.ColumnCount)
        dm.mnuContextDeletecolunm.PerformClick()
        Assert.Equal(cols, tb.ColumnCount)
        ' A row inserted inside the merged span, or deleted from it, widens or narrows the span;
        ' a coloured cell keeps its colour.
        tb.mergeCellDown(2, 0)
        ' The merged cell object is read through the table's TCells member, so its span and colour
        ' can be watched while rows change.
        Dim merged = TestApp.Member(tb, "TCells").getCell(2, 0)
        merged.FillColour = Color.Red
        ' Inserting row 1, inside the span that ends at row 2, must push EndY to 3. Deleting row 1
        ' must bring it back to 2.
        tb.InsertRow(1)
        Assert.Equal(3, merged.EndY)
        Assert.Equal(Color.Red.ToArgb(), merged.FillColour.ToArgb())
        tb.DeleteRow(1)
        Assert.Equal(2, merged.EndY)
        ' A right click on the bottom-left cell opens the menu there; its Merge Right, chosen in the
        ' menu's own loop as a user's click is, acts on that cell.
        Dim choose As EventHandler = Sub() TestApp.MainForm().BeginInvoke(New MethodInvoker(Sub()
                                                                                            TestApp.CallMember(dm.cntxtTable, "Hide")
                                                                                            dm.mnuContextMergeRight.PerformClick()
                                                                                        End Sub))
        ' The handler is attached only around this right click and removed straight after, so
        ' later popups are not answered.
        AddHandler dm.cntxtTable.Popup, choose
        ClickAt(a.X + 2, b.Y - 2, MouseButtons.Right)
        RemoveHandler dm.cntxtTable.Popup, choose
        Assert.Equal(rows, tb.SelectedCell.StartY)
        Assert.Equal(2, tb.SelectedCell.EndX)
        ' The merge must leave the table's top-left corner where it was.
        Same(a, tb.Bounds.Location)
        ' The select tool moves the whole table.
        PickTool("btnSelectTool")
        ' The table is grabbed 5 mm inside its corner. It must move by the difference between the
        ' seen points, with its size unchanged.
        Dim before = tb.Bounds, c = Seen(a.X + 5, a.Y + 5), d = Seen(a.X + 25, a.Y + 45)
        Drag(a.X + 5, a.Y + 5, a.X + 25, a.Y + 45)
        SameRect(New RectangleF(before.X + d.X - c.X, before.Y + d.Y - c.Y, before.Width, before.Height), tb.Bounds)
    End Sub


    ''' <summary>The layer a shape was drawn on, by name.</summary>
    Private Shared Function LayerOf(ByVal shape As Object) As String
        ' The shape is cast to NModel to reach its layer's name.
        Return CType(shape, NModel).Layer.Name
    End Function

    <Fact>
    Public Sub ScaleToolSetsTheScaleThatMeasurementsUse()
        PickTool("btnScaleTool")
        ' Answer is armed before the drag and polls every 50 ms for the dialog. It types 500 and
        ' clicks OK, and gives up after 100 ticks.
        Answer(Of frmDistanceScale)("btnOk", Sub(dlg) dlg.tbDistance.Text = "500")
        Drag(20, 30, 80, 110)
        Dim len = Math.Round(Dist(Seen(20, 30), Seen(80, 110)), 2)
        ' The measuring line is gone; the factor is the distance given over the line's length.
        Assert.Equal(0, Markup().Count)
        ' The factor is 500 over the line's rounded length. A seen length of 100 gives a factor of
        ' 5, which the status bar shows as "5".
        Dim f = 500 / len
        Assert.Equal(f, mdGlobals._CurrentScaleFactor, 6)
        Assert.Equal(Math.Round(f, 2).ToString, TestApp.MainForm().statScale.Text)
        ' Distances, lengths and areas drawn after it are scaled (areas by the factor squared).
        PickTool("btnDistanceTool")
        Drag(30, 40, 60, 90)
        Dim d = Assert.IsType(Of NovoDistance)(Markup()(0))
        ' A later distance is scaled by the factor. A 58.31 line at factor 5 reads "292" then a
        ' space then the unit.
        Assert.Equal(Math.Round(d.Length * f, 0).ToString & " " & U(), d.DText)
        PickTool("btnEllipseTool")
        Drag(100, 30, 140, 50)
        Dim e = Assert.IsType(Of NovoEllipse)(Markup()(1))
        ' Areas scale by the factor squared. For example, a 40 × 20 ellipse at factor 5 gives
        ' 628.318 × 25 = 15707.95.
        Assert.Equal(Math.Round(3.14159 * e.Width / 2 * e.Height / 2 * f * f, 2).ToString & U() & "²", e.Area)
        Near(2 * Math.PI * Math.Sqrt((e.Width ^ 2 / 4 + e.Height ^ 2 / 4) / 2) * f, e.Circumference)
        PickTool("btnRegularPolyTool")
        Drag(100, 60, 140, 80)
        Dim p = Assert.IsType(Of NovoPolygon)(Markup()(2))
        ' This is the pentagon formula from the polygon test with sin 72° cancelled, 1.25·w²/(1 +
        ' cos 36°), scaled by f².
        Near(1.25 * p.Width * p.Width / (1 + Math.Cos(Math.PI / 5)) * f * f, p.Area)
        PickTool("btnCloudTool")
        Drag(20, 100, 60, 120)
        Dim c = Assert.IsType(Of NovoCloud)(Markup()(3))
        ' The cloud's width and height scale by f once.
        Assert.Equal(Math.Round(c.Width * f, 2).ToString & U(), c.myWidth)
        Assert.Equal(Math.Round(c.Height * f, 2).ToString & U(), c.myHeight)
    End Sub

    <Fact>
    Public Sub BackgroundMarqueeToolMarksAnAreaToCopy()
        PickTool("btnBGMarquee")
        Drag(20, 30, 80, 60)
        ' The marquee is found by name on the active layer, and its layer must be MarqueeLayer.
        Dim m = Assert.IsType(Of NovoMarquee)(Doc().ActiveLayer.GetChildByName("BackGroundMarquee"))
        Assert.Equal("MarqueeLayer", LayerOf(m))
        Dim a = Seen(20, 30), b = Seen(80, 60)
        SameRect(New RectangleF(a.X, a.Y, b.X - a.X, b.Y - a.Y), TestApp.MainForm().pnlView.GetMarquee())
        ' Marking an area must enable Copy Background.
        Assert.True(TestApp.MainForm().mnCopyBackground.Enabled)
    End Sub

    <Fact>
    Public Sub MarqueeEraseToolCoversTheMarkedAreaInWhite()
        PickTool("btnRectTool")
        Drag(20, 30, 80, 60)
        PickTool("btnCrop")
        ' The crop area overlaps the rectangle. The rectangle must remain the only shape on the
        ' markup layer.
        Drag(40, 40, 100, 90)
        ' The marquee goes; the drawing stays; the white cover lies on the background layer.
        Assert.IsType(Of NovoRectangle)(Only(Of NovoRectangle)())
        ' The white cover is the first child of BackGroundEditLayer: the crop area's bounds,
        ' opaque white fill, weight 0.
        Dim w = Assert.IsType(Of NovoRectangle)(CType(Doc().Layers.GetChildByName("BackGroundEditLayer", 0), NLayer).Children(Nothing)(0))
        Dim a = Seen(40, 40), b = Seen(100, 90)
        SameRect(New RectangleF(a.X, a.Y, b.X - a.X, b.Y - a.Y), w.Bounds)
        Assert.Equal(Color.FromArgb(255, 255, 255, 255), w.FillColour)
        Assert.Equal(0, w.Weight)
    End Sub

    <Fact>
    Public Sub EraserToolPaintsWhiteOnTheBackgroundLayerAlongTheDrag()
        PickTool("btnEraser")
        ' Picking the eraser must make the background edit layer active; after the right click,
        ' the markup layer must be active again.
        Assert.Equal(TestApp.MainForm().pnlView.BackGroundEditUid, Doc().ActiveLayerUniqueId)
        ' The left button held during the drag, as the X server reports it to the view.
        Dim state = Type.GetType("System.Windows.Forms.XplatUIX11, System.Windows.Forms").GetField("MouseState", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        ' MouseState is set to Left only between the press and the release and reset to None
        ' before Up, so later events see no button held.
        Down(20, 30)
        state.SetValue(Nothing, MouseButtons.Left)
        MoveTo(30, 40, MouseButtons.Left)
        MoveTo(40, 45, MouseButtons.Left)
        state.SetValue(Nothing, MouseButtons.None)
        Up(40, 45)
        ' The right click ends the eraser stroke.
        ClickAt(40, 45, MouseButtons.Right)
        Dim er = Assert.IsType(Of NovoEraser)(CType(Doc().Layers.GetChildByName("BackGroundEditLayer", 0), NLayer).Children(Nothing)(0))
        Assert.Equal(TestApp.MainForm().pnlView.MarkupLayerUid, Doc().ActiveLayerUniqueId)
        ' The eraser's geometry is a composite, and a press with two moves must leave at least
        ' three children in it.
        Dim boxes = CType(er.Geometry, NGeometryComposite).Children(Nothing)
        Assert.True(boxes.Count >= 3)
        Assert.Equal(0, Markup().Count)
    End Sub

    <Fact>
    Public Sub SelectToolSelectsByClickAndRubberBandAndMovesByDragging()
        PickTool("btnRectTool")
        Drag(20, 30, 50, 50)
        PickTool("btnEllipseTool")
        Drag(80, 30, 110, 50)
        Dim r As NModel = Markup()(0), e As NModel = Markup()(1)
        PickTool("btnSelectTool")
        ' (35, 40) lies inside the rectangle and (150, 110) on empty page. The rubber band from
        ' (10, 20) to (130, 70) encloses both shapes.
        ClickAt(35, 40)
        Assert.Equal(1, View().Selection.NodesCount)
        Assert.Same(r, View().Selection.Nodes(0))
        ClickAt(150, 110)
        Assert.Equal(0, View().Selection.NodesCount)
        Drag(10, 20, 130, 70)
        Assert.Equal(2, View().Selection.NodesCount)
        ' The selection is cleared first. Dragging from inside the rectangle must then move it by
        ' the seen offset, with its width unchanged.
        ClickAt(150, 110)
        Dim before = r.Bounds
        Drag(35, 40, 55, 70)
        Dim moved = New SizeF(Seen(55, 70).X - Seen(35, 40).X, Seen(55, 70).Y - Seen(35, 40).Y)
        Assert.Equal(before.X + moved.Width, r.Bounds.X, 3)
        Assert.Equal(before.Y + moved.Height, r.Bounds.Y, 3)
        Assert.Equal(before.Width, r.Bounds.Width, 3)
    End Sub

    <Fact>
    Public Sub PanToolMovesTheViewNotTheShapes()
        PickTool("btnRectTool")
        Drag(20, 30, 50, 50)
        Dim bounds = CType(Markup()(0), NModel).Bounds
        PickTool("btnPanTool")
        ' The viewport origin must shift by the drag reversed: dragging from (60, 60) to (40, 50)
        ' adds about (20, 10). The shape's bounds and the shape count must not change.
        Dim origin = View().ViewportOrigin
        Dim a = Seen(60, 60), b = Seen(40, 50)
        Down(60, 60)
        MoveTo(40, 50, MouseButtons.Left)
        Up(40, 50)
        Assert.Equal(origin.X + a.X - b.X, View().ViewportOrigin.X, 2)
        Assert.Equal(origin.Y + a.Y - b.Y, View().ViewportOrigin.Y, 2)
        Assert.Equal(bounds, CType(Markup()(0), NModel).Bounds)
        Assert.Equal(1, Markup().Count)
    End Sub

    <Fact>
    Public Sub ADragTooSmallOrARightClickDrawsNothingAndUndoRemovesADrawnShape()
        ' A press and release on one point: nothing is added and the tool stays.
        PickTool("btnRectTool")
        ' A press and release on one point must add no shape and must leave the rectangle tool
        ' current.
        ClickAt(40, 40)
        Assert.Equal(0, Markup().Count)
        Assert.Equal(ToolboxPanel.Shapes.shpRECTANGLE, TestApp.MainForm().pnlToolBox.DrawingManager.CurrentShape)
        ' A drag ended with the right button removes the unfinished line.
        PickTool("btnLineTool")
        Down(20, 30)
        MoveTo(60, 70, MouseButtons.Left)
        ' The unfinished line exists during the drag, and releasing with the right button must
        ' remove it.
        Assert.Equal(1, Markup().Count)
        Up(60, 70, MouseButtons.Right)
        Assert.Equal(0, Markup().Count)
        ' A drawn shape is one undo step; redo brings it back.
        PickTool("btnEllipseTool")
        Drag(20, 30, 60, 50)
        Assert.Equal(1, Markup().Count)
        Dim f = TestApp.MainForm()
        Assert.True(f.mnUndo.Enabled)
        ' The undo and redo handlers are called by name with the form as sender. One drawn ellipse
        ' must be exactly one undo step.
        TestApp.CallMember(f, "mnUndo_Click", f, EventArgs.Empty)
        Assert.Equal(0, Markup().Count)
        TestApp.CallMember(f, "mnRedo_Click", f, EventArgs.Empty)
        Assert.IsType(Of NovoEllipse)(Markup()(0))
    End Sub


    <Fact>
    Public Sub PictureBoxToolShowsAPictureFileThatTurnsAndResizesWithItsFrame()
        ' A 40 × 20 red bitmap is saved to the temp folder as the picture file, replacing any left
        ' by an earlier run.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "evbenia-picture.bmp")
        Using bmp As New Bitmap(40, 20)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.Red)
            End Using
            bmp.Save(path, Imaging.ImageFormat.Bmp)
        End Using
        PickTool("btnPictureboxTool")
        ' The timer is armed before the drag and types the path into the open-file dialog when it
        ' appears.
        AnswerOpenFile(path)
        Drag(20, 30, 80, 60)
        Dim pb = Only(Of NovoPictureBox)()
        Dim a = Seen(20, 30), b = Seen(80, 60)
        SameRect(New RectangleF(a.X, a.Y, b.X - a.X, b.Y - a.Y), pb.Bounds)
        ' OrigBmp must keep the file's 40 × 20 pixel size, whatever the frame's size.
        Assert.Equal(New Size(40, 20), pb.OrigBmp.Size)
        ' In these checks, 40 × di is taken as the pixel width of a 40-unit frame, allowing 2
        ' pixels either way.
        Dim di = getDi(Doc().CustomWorldMeasurementUnit)
        Dim fill As Bitmap
        ' Resizing re-renders the picture at the frame's size in pixels.
        pb.Bounds = New RectangleF(a.X, a.Y, 40, 30)
        fill = CType(pb.Style.FillStyle, Nevron.GraphicsCore.NImageFillStyle).Bitmap
        Assert.InRange(fill.Width, CInt(40 * di) - 2, CInt(40 * di) + 2)
        Assert.InRange(fill.Height, CInt(30 * di) - 2, CInt(30 * di) + 2)
        ' Turning it by 90° turns the picture: the rendered fill is as wide as the frame is high.
        pb.Rotation = 90
        ' After the 90° turn, the fill's width must match the frame's 30-unit height and its
        ' height the 40-unit width.
        fill = CType(pb.Style.FillStyle, Nevron.GraphicsCore.NImageFillStyle).Bitmap
        Assert.InRange(fill.Width, CInt(30 * di) - 2, CInt(30 * di) + 2)
        Assert.InRange(fill.Height, CInt(40 * di) - 2, CInt(40 * di) + 2)
        ' With Shift a square grows from the press point.
        AnswerOpenFile(path)
        ' The Shift-drawn picture box opens the dialog again, so a fresh answer is armed first.
        Same(Seen(100, 100), ShiftDrawn("btnPictureboxTool").Bounds.Location)
    End Sub

End Class
