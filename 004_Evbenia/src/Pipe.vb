' Provides a line object for a Nevron diagram and a pipe geometry built from clicked points.
' NovoPCurve exposes its stroke and arrowhead settings through attributed properties and rebuilds
' its model in DrawObject from the queued points plus the latest click. PipeGeometry copies the
' point queue and consumes it in order: AddLine takes the first two points and records the first
' segment's direction in the quad field, then AddBend takes points one to three and adds a
' circular bend from the second point to the third. The resulting path is stroked three times into
' one composite, and myPipe wraps that composite as a shape with a single port.
Imports Nevron.Diagram.Layout
Imports Nevron.GraphicsCore
Imports Nevron.Editors
Imports Nevron.Dom
Imports Nevron.Diagram
Imports Nevron.Diagram.WinForm
Imports Nevron.UI.WinForm.Controls
Imports Nevron.GraphicsCore.NGraphicsUtilities
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' Holds its look in the inherited Style; most properties below read or write the stroke and the
''' two arrowhead styles that the constructor creates.
''' </summary>
<Serializable()> Friend Class NovoPCurve

    Inherits NCustomStrokePath
    Implements IEvbeniaObj

    Private LastDrawn As NGraphVertex

    ''' <summary>
    ''' Relies on implicit conversion of the base clone, so a clone that is not a NovoPCurve raises
    ''' InvalidCastException here.
    ''' </summary>
    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone
        Dim bTmp As NovoPCurve = MyBase.Clone
        Return bTmp
    End Function

#Region "Properties"

    Dim _Sides As Integer = 5

#End Region


    <CategoryAttribute("End Caps"),
      DescriptionAttribute("Set the size of the line ending shape."),
      [Property]("End Cap Size", "1,2,3,4,5,6,7,8,9")> _
    Public Property LineEndSize() As Integer
        Get
            Return _LineEndSize
        End Get
        Set(ByVal value As Integer)
            ' Both arrowheads become a square of the given size, so 3 gives NSize(3, 3) at the
            ' start and at the end.
            _LineEndSize = value
            Me.Style.StartArrowheadStyle.Size = New NSize(_LineEndSize, _LineEndSize)
            Me.Style.EndArrowheadStyle.Size = New NSize(_LineEndSize, _LineEndSize)
        End Set
    End Property
    ''' <summary>
    ''' VB runs field initializers before the constructor body, so the constructor sizes the
    ''' arrowheads with this 5.
    ''' </summary>
    Private _LineEndSize As Integer = 5

    <CategoryAttribute("Size"),
    DescriptionAttribute("Set the stroke weight for this line"),
    [Property]("Line Weight", "1,2,3,4,5,6,7,8,9")> _
    Public Shadows Property Weight() As Integer
        Get
            ' Creates a 1-wide stroke in the panel's border colour when none exists, so reading
            ' the weight never meets a null stroke.
            If Me.Style.StrokeStyle Is Nothing Then
                Me.Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            ' CInt rounds halves to even, so a width of 2.5 reads as 2 and a width of 3.5 reads as
            ' 4.
            Return CInt(Me.Style.StrokeStyle.Width.Value)
        End Get
        Set(ByVal value As Integer)
            ' A missing stroke is created at the requested width, and the next line sets that
            ' width again in either case.
            If Me.Style.StrokeStyle Is Nothing Then
                Me.Style.StrokeStyle = New NStrokeStyle(value, mainFrm.pnlColour.BorderColour)
            End If
            Me.Style.StrokeStyle.Width = New NLength(value)
        End Set
    End Property

    <[Property]("Line Type", "Solid,Dash,Dot,DashDot")> _
    Public Shadows Property LType() As LinePattern
        Get
            ' Unlike Weight, this property has no null check and needs a stroke style to exist.
            Return Me.Style.StrokeStyle.Pattern
        End Get
        Set(ByVal value As LinePattern)
            Me.Style.StrokeStyle.Pattern = value
        End Set
    End Property

    <CategoryAttribute("End Caps"), _
    DescriptionAttribute("Set the line ending shape."), _
    [Property]("Line Head", "Closed Arrow,Open Arrow,Circle,Square,None")> _
    Public Shadows Property Head() As ArrowheadShape
        Get
            ' Head maps to the start arrowhead and Tail maps to the end arrowhead.
            Return Me.Style.StartArrowheadStyle.Shape
        End Get
        Set(ByVal value As ArrowheadShape)
            Me.Style.StartArrowheadStyle.Shape = value
        End Set
    End Property

    <CategoryAttribute("End Caps"),
    DescriptionAttribute("Set the shape of the line's end."),
    [Property]("Line Tail", "Closed Arrow,Open Arrow,Circle,Square,None")> _
    Public Shadows Property Tail() As ArrowheadShape
        Get
            Return Me.Style.EndArrowheadStyle.Shape
        End Get
        Set(ByVal value As ArrowheadShape)
            Me.Style.EndArrowheadStyle.Shape = value
        End Set
    End Property

    Public Shadows Property StrokeColour() As Color
        Get
            If Me.Style.StrokeStyle Is Nothing Then
                Me.Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return Me.Style.StrokeStyle.Color
        End Get
        Set(ByVal value As Color)
            ' A missing stroke is created in the new colour with width 1.
            If Me.Style.StrokeStyle Is Nothing Then
                Me.Style.StrokeStyle = New NStrokeStyle(1, value)
            End If
            Me.Style.StrokeStyle.Color = value
            ' Replaces both arrowhead fills with a solid fill in the new colour, so setting the
            ' colour also makes FillEnds read True.
            Me.Style.StartArrowheadStyle.FillStyle = New NColorFillStyle(value)
            Me.Style.EndArrowheadStyle.FillStyle = New NColorFillStyle(value)
        End Set
    End Property

    Public Shadows Property FillColour() As Color
        Get

            If Me.Style.StrokeStyle Is Nothing Then
                Me.Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return Me.Style.StrokeStyle.Color
        End Get
        Set(ByVal value As Color)
            Me.Style.StrokeStyle.Color = Me.Style.StrokeStyle.Color
        End Set
    End Property

    <[Property]("Fill Line Ends", "Yes,No"), _
    DescriptionAttribute("Fill the line's end shapes."), CategoryAttribute("End Caps")>
    Public Shadows Property FillEnds() As Boolean

        Get
            ' Only the start arrowhead is checked, on the assumption that the setter below always
            ' changes both ends together.
            Return Not Me.Style.StartArrowheadStyle.FillStyle Is Nothing
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                ' Filled ends take the stroke colour as it is now; a later StrokeColour change
                ' refills them.
                Me.Style.StartArrowheadStyle.FillStyle = New NColorFillStyle(Me.Style.StrokeStyle.Color)
                Me.Style.EndArrowheadStyle.FillStyle = New NColorFillStyle(Me.Style.StrokeStyle.Color)

            Else
                Me.Style.StartArrowheadStyle.FillStyle = Nothing
                Me.Style.EndArrowheadStyle.FillStyle = Nothing

            End If
        End Set
    End Property

    'Shape Type Definition
    Public ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            ShapeType = ToolboxPanel.Shapes.shpLINE
        End Get
    End Property

    <[Property]("Line Length", "")> _
    Public ReadOnly Property LLength() As String
        Get
            ' Rounds the scaled length to two decimals, with midpoint values going to even, and
            ' appends the document's unit abbreviation; a scaled length of 123.456 gives "123.46"
            ' followed by the abbreviation.
            Return Math.Round(Me.Length * _CurrentScaleFactor, 2).ToString & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation
        End Get
    End Property

#Region "Evbenia object interface properties and methods"
    Public Overloads Overrides Property Style() As Nevron.Diagram.NStyle
        Get
            Style = MyBase.Style
        End Get
        Set(ByVal value As Nevron.Diagram.NStyle)
            MyBase.Style = value
        End Set
    End Property

    ''' <summary>
    ''' Stays True, so the interface always reports that transparency is supported.
    ''' </summary>
    Private SupportsTrans As Boolean = True
    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property

    Private _AddedToDoc As Boolean = False
    Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal value As Boolean)
            _AddedToDoc = value
        End Set
    End Property

    Public Function AddToDocument(ByRef aDoc As Nevron.Diagram.NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        ' The flag is set before the layer accepts the child, and the method returns True on every
        ' path.
        _AddedToDoc = True
        aDoc.AddChild(Me)
        Return True
    End Function

    Public Function setports() As Object
        Dim topPort As New NPort(New PointF(Me.Center.X, Me.ModelBounds.Top))
        Dim bottomPort As New NPort(New PointF(Me.Center.X, Me.ModelBounds.Bottom))
        Dim leftPort As New NPort(New PointF(Me.ModelBounds.Left, Me.Center.Y))
        Dim rightPort As New NPort(New PointF(Me.ModelBounds.Right, Me.Center.Y))


    End Function

#End Region

    Sub New()

        ' Starts with a 2-wide stroke in the current border colour, and both arrowheads are filled
        ' with that same colour.
        MyBase.Style.StrokeStyle = New NStrokeStyle(2, mainFrm.pnlColour.BorderColour)
        MyBase.Style.StartArrowheadStyle = New NArrowheadStyle(0, "", New NSize(_LineEndSize, _LineEndSize), _
             New NColorFillStyle(mainFrm.pnlColour.BorderColour), MyBase.Style.StrokeStyle)
        MyBase.Style.EndArrowheadStyle = New NArrowheadStyle(0, "", New NSize(_LineEndSize, _LineEndSize), _
             New NColorFillStyle(mainFrm.pnlColour.BorderColour), MyBase.Style.StrokeStyle)
        ' Assigns the line's stroke style as the outline of both arrowheads after they are
        ' constructed.
        MyBase.Style.StartArrowheadStyle.StrokeStyle = MyBase.Style.StrokeStyle
        MyBase.Style.EndArrowheadStyle.StrokeStyle = MyBase.Style.StrokeStyle

    End Sub

    Public Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
        Return True
    End Function

    Public Function DrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object Implements IEvbeniaObj.DrawObject


        ' Colours are taken again from the colour panel on every draw, so a redraw picks up the
        ' current panel choices.
        FillColour = mainFrm.pnlColour.FillColour
        StrokeColour = mainFrm.pnlColour.BorderColour
        shiftKey = True
        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) = True Then
            ' Queue.Clone is a shallow copy, so enqueuing the click point leaves the caller's
            ' queue unchanged while the model is built from all queued points plus the click.
            Dim Tmp As Queue = PointsQueue.Clone
            Tmp.Enqueue(ClickPoint)
            Dim geometry As New PCurveGeometry(Tmp)
            ' The object's model is replaced on each call; both branches return Nothing.
            MyBase.DefineModel(geometry.mGeometry)
            InteractionStyle = New NInteractionStyle(CType(4, InteractionStyleScheme))
            Exit Function
        Else
            Exit Function
        End If

    End Function

    Public Sub DoneEditing(sender As Object)

    End Sub

    Public Sub SetLabelToEdit()

    End Sub

    Dim _Text As String
    Public Property myFont As Font Implements IEvbeniaObj.myFont
        Get

        End Get
        Set(value As Font)

        End Set
    End Property



End Class


''' <summary>
''' Builds a pipe outline as a composite of three strokes over one path made of a straight run and
''' an optional bend.
''' </summary>
<Serializable()> _
Public Class PipeGeometry

    Const RadToDeg As Double = 57.2957795

    ''' <summary>
    ''' Direction codes for the first segment, set by AddLine.
    ''' </summary>
    Enum quadant
        q1 = 0
        q2 = 1
        q3 = 2
        q4 = 3
    End Enum
    Dim quad As quadant
    Private PipePath As NCustomStrokePath
    Private Pipe As NGeometryComposite

    Public ReadOnly Property mGeometry As NModel
        Get
            ' With the parameterless constructor this is an empty composite.
            mGeometry = Pipe
        End Get
    End Property

    Sub New()

        Dim path As New GraphicsPath(FillMode.Alternate)
        path.AddLine(0, 0, 1, 1)
        Pipe = New NGeometryComposite

    End Sub

    Sub New(ByVal PointsQ As Queue, Distance As Integer)

        Dim path As New GraphicsPath(FillMode.Alternate)
        Dim Dark, White As New NCustomStrokePath
        Dim TmPointsQ As Queue

        Pipe = New NGeometryComposite

        ' AddLine and AddBend dequeue points, so they work on clones and the caller's queue keeps
        ' its points.
        TmPointsQ = PointsQ.Clone

        ' An empty queue leaves Pipe with no children and PipePath unset; a single point still
        ' produces three strokes over an empty path.
        If TmPointsQ.Count > 0 Then
            ' With exactly two points the pipe is a straight run. With three or more, the queue
            ' is re-cloned so AddBend starts again from the first point. Any points after the
            ' third are ignored. With a single point the path stays empty.
            If PointsQ.Count = 2 Then
                TmPointsQ = PointsQ.Clone
                path.AddPath(AddLine(TmPointsQ), True)
            ElseIf PointsQ.Count >= 3 Then
                ' AddLine removes the first two points, so the fresh clone lets AddBend start from
                ' the first point and begin its arc at the second point, where the line ended.
                path.AddPath(AddLine(TmPointsQ), True)
                TmPointsQ = PointsQ.Clone
                path.AddPath(AddBend(TmPointsQ), True)
            End If


            PipePath = New NCustomStrokePath(path)
            PipePath.Style = New NStyle
            PipePath.Style.StrokeStyle = New NStrokeStyle

            'Dark
            Dark = PipePath.Clone
            ' Distance is in millimetres; with Distance 5 this stroke is 5 mm wide and the white
            ' one is 4 mm, 0.5 mm narrower on each side.
            PipePath.Style.StrokeStyle.Width = New NLength(Distance, NMetricUnit.Millimeter)
            Pipe.AddChild(PipePath)

            'white
            White = PipePath.Clone
            White.Style.StrokeStyle.Width = New NLength(Distance - 1, NMetricUnit.Millimeter)
            White.Style.StrokeStyle.Color = Color.White
            Pipe.AddChild(White)

            'pipe
            Dark.Style.StrokeStyle.Pattern = CType(65280, Nevron.GraphicsCore.LinePattern)
            Pipe.AddChild(Dark)

        End If

    End Sub

    Private Function AddLine(ByVal PointsQ As Queue) As System.Drawing.Drawing2D.GraphicsPath

        Dim path As New GraphicsPath(FillMode.Alternate)
        Dim np, sp As PointF
        ' Needs at least two points; Dequeue on an empty queue throws InvalidOperationException.
        sp = PointsQ.Dequeue
        np = PointsQ.Dequeue

        path.AddLine(sp, np)

        ' Stores the direction of the first segment in the shared quad field. Screen Y grows
        ' downward, so q1 means the end point lies left of and above the start.
        If sp.X >= np.X And sp.Y >= np.Y Then
            quad = quadant.q1
        ElseIf sp.X < np.X And sp.Y >= np.Y Then
            quad = quadant.q2
        ElseIf sp.X >= np.X And sp.Y < np.Y Then
            quad = quadant.q3
        ElseIf sp.X < np.X And sp.Y < np.Y Then
            quad = quadant.q4
        End If

        Return path

    End Function

    Private Function AddBend(ByVal pointsQ As Queue) As System.Drawing.Drawing2D.GraphicsPath

        Dim path As New GraphicsPath
        Dim sp, mp, midP, fp As PointF

        sp = pointsQ.Dequeue
        mp = pointsQ.Dequeue
        fp = pointsQ.Dequeue

        ' The bend leaves mp along the first segment and ends at fp: its centre lies on the
        ' perpendicular to that segment at mp, on fp's side, and it sweeps twice the turn from
        ' the segment to the chord mp-fp. For example, sp(0,0), mp(10,0) and fp(20,10) give
        ' centre (10,10), radius 10 and a sweep of 90.
        Dim ux As Single = mp.X - sp.X
        Dim uy As Single = mp.Y - sp.Y
        Dim dx As Single = fp.X - mp.X
        Dim dy As Single = fp.Y - mp.Y
        Dim cross As Single = ux * dy - uy * dx

        ' A turn of almost nothing (or straight back) would need a huge circle: the run goes
        ' straight on to fp instead.
        If Math.Abs(cross) <= 0.01 * Math.Sqrt((ux ^ 2 + uy ^ 2) * (dx ^ 2 + dy ^ 2)) Then
            path.AddLine(mp, fp)
            Return path
        End If

        ' The centre mp + k·(−uy, ux) must be as far from fp as from mp, which solves to k =
        ' |d|²/(2·cross); the sign of cross puts the centre on fp's side.
        Dim k As Single = CType((dx ^ 2 + dy ^ 2) / (2 * cross), Single)
        midP = New PointF(mp.X - k * uy, mp.Y + k * ux)
        ' By construction the centre is the same distance from fp, so the arc passes through both
        ' mp and fp.
        Dim Radius As Single = Me.Hypot(mp, midP)

        ' GDI+ measures arc angles in degrees clockwise from the x axis (screen Y grows
        ' downward). A negative sweep runs counter-clockwise.
        Dim SweepAngle As Single = CType(2 * Math.Atan2(cross, ux * dx + uy * dy) * RadToDeg, Single)
        ' The start angle points from the centre to mp. In the example, atan2(−10, 0) gives −90,
        ' and a sweep of +90 runs clockwise on screen to 0 degrees, which is fp at (20,10).
        path.AddArc(New RectangleF(midP.X - Radius, midP.Y - Radius, Radius * 2, Radius * 2), _
                    CType(Math.Atan2(mp.Y - midP.Y, mp.X - midP.X) * RadToDeg, Single), SweepAngle)

        Return path

    End Function

    Private Function SweepArc(ByVal sp As PointF, ByVal ep As PointF) As Single

        ' As Object, the division below is late bound on Single values; x = 0 gives infinity and
        ' 90 degrees, and both zero give NaN.
        Dim x, y As Object
        x = Math.Abs(sp.X - ep.X)
        y = Math.Abs(ep.Y - sp.Y)

        ' Returns the slope of sp→ep as 0 to 90 degrees from horizontal, whatever the direction,
        ' so (0,0) to (10,10) gives 45.
        Return CType((Math.Atan(y / x) * RadToDeg), Single)

    End Function

    Private Function Hypot(ByVal p1 As Single, ByVal p2 As Single) As Single

        Return CType(Math.Sqrt((p1 ^ 2) + (p1 ^ 2)), Single)

    End Function

    Private Function Hypot(ByVal p1 As PointF, ByVal p2 As PointF) As Single

        ' Euclidean distance between the points, so (0,0) and (3,4) give 5.
        Return CType(Math.Sqrt((Math.Abs(p1.X - p2.X) ^ 2) + (Math.Abs(p1.Y - p2.Y) ^ 2)), Single)

    End Function

    Private Function Opposite(ByVal adj As Single, ByVal hypot As Single) As Single

        ' The other leg of a right triangle, so adj 3 and hypot 5 give 4; when hypot is less than
        ' adj the root of a negative number gives NaN.
        Return CType(Math.Sqrt((hypot ^ 2) - (adj ^ 2)), Single)

    End Function

End Class


''' <summary>
''' Shows a PipeGeometry composite as a 2D shape.
''' </summary>
<Serializable()> Public Class myPipe

    Inherits NShape2D

    Public Sub New()

    End Sub

    Dim _Last As Object

    Public Sub New(ByVal geometry As PipeGeometry)
        ' The base shape takes the composite model itself, and the port below refers to that model
        ' by its UniqueId.
        MyBase.New(geometry.mGeometry)
        Dim id As Guid = geometry.mGeometry.UniqueId
        Dim isAbsolute As Boolean = True
        Dim isInbound As Boolean = True
        Dim portPosition As New PointF(0, 0)
        ' Adds one absolute, inbound port at (0,0) on the geometry, and _Last keeps a reference to
        ' it.
        Dim p1 As NClosedFigurePort = New NClosedFigurePort(id, isAbsolute, isInbound, portPosition)
        Me.Ports.AddChild(p1)
        _Last = p1

    End Sub

End Class
