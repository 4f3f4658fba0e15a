' Defines a diagram polyline that the drawing surface builds from queued click points, with its
' stroke and arrowhead styling exposed as attributed properties for a property editor. Each
' constructor gives the instance a numbered name from a shared counter and creates a stroke style
' and two arrowhead styles coloured from the main form's colour panel. DrawObject asks
' CanDrawObject whether the current click is acceptable, then copies the queued points plus the
' click into Points; AddToDocument then adds the line to a layer and marks it as placed. Weight,
' StrokeColour and FillColour create a default stroke style when none exists, so they can be read
' before one is assigned.
Imports Nevron.GraphicsCore
Imports System.ComponentModel
Imports Nevron.Diagram
Imports Nevron.Dom
<Serializable()> _
Friend Class NovoPolyLine : Inherits NPolyline : Implements IEvbeniaObj
    Private LastDrawn As NPolyline

    ''' <summary>
    ''' Shared by every instance and incremented once by each constructor; it only feeds the
    ''' generated names and is never reset here, so numbering continues across all polylines created
    ''' in the process.
    ''' </summary>
    Private Shared LineNumber As Int32

    <Description("Set the size of the line ending shape."), [Property]("End Cap Size", "1,2,3,4,5,6,7,8,9"), CategoryAttribute("End Caps")> _
    Public Property LineEndSize() As Int32
        Get
            Return _LineEndSize
        End Get
        Set(ByVal Value As Int32)
            _LineEndSize = Value
            ' Both arrowheads get a square size of Value by Value, so 4 gives 4x4 caps at each
            ' end; the getter returns only the stored field, which the constructors set to 5
            ' directly without going through this setter.
            Me.Style.StartArrowheadStyle.Size = New NSize(_LineEndSize, _LineEndSize)
            Me.Style.EndArrowheadStyle.Size = New NSize(_LineEndSize, _LineEndSize)
        End Set
    End Property
    <Description("Set the stroke weight for this line"), [Property]("Line Weight", "1,2,3,4,5,6,7,8,9"), CategoryAttribute("Size")> _
    Public Property Weight() As Int32
        Get
            ' Reading the weight can change the style: with no stroke present, a width-1 stroke in
            ' the panel's border colour is created first.
            If Me.Style.StrokeStyle Is Nothing Then

                Me.Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return Me.Style.StrokeStyle.Width.Value
        End Get
        Set(ByVal Value As Int32)
            ' A missing stroke is created at the requested width, and the assignment below then
            ' sets that width in both cases.
            If Me.Style.StrokeStyle Is Nothing Then

                Me.Style.StrokeStyle = New NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            End If
            Me.Style.StrokeStyle.Width = New NLength(Value)
        End Set
    End Property
    <[Property]("Line Type", "Solid,Dash,Dot,DashDot")> _
    Public Property LType() As LinePattern
        Get
            ' Unlike Weight, no stroke is created here; this relies on the stroke style that both
            ' constructors assign.
            Return Me.Style.StrokeStyle.Pattern
        End Get
        Set(ByVal Value As LinePattern)
            Me.Style.StrokeStyle.Pattern = Value
        End Set
    End Property
    <Description("Set the line ending shape."), [Property]("Line Head", "Closed Arrow,Open Arrow,Circle,Square,None"), CategoryAttribute("End Caps")> _
    Public Property Head() As Nevron.Diagram.ArrowheadShape
        Get
            ' Head maps to the start arrowhead and Tail to the end arrowhead.
            Return Me.Style.StartArrowheadStyle.Shape
        End Get
        Set(ByVal Value As Nevron.Diagram.ArrowheadShape)
            Me.Style.StartArrowheadStyle.Shape = Value
        End Set
    End Property
    <Description("Set the shape of the line's end."), [Property]("Line Tail", "Closed Arrow,Open Arrow,Circle,Square,None"), CategoryAttribute("End Caps")> _
    Public Property Tail() As Nevron.Diagram.ArrowheadShape
        Get

            Return Me.Style.EndArrowheadStyle.Shape
        End Get
        Set(ByVal Value As Nevron.Diagram.ArrowheadShape)
            Me.Style.EndArrowheadStyle.Shape = Value
        End Set
    End Property
    Public Property StrokeColour() As System.Drawing.Color
        Get
            If Me.Style.StrokeStyle Is Nothing Then
                Me.Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return Me.Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Me.Style.StrokeStyle Is Nothing Then

                Me.Style.StrokeStyle = New NStrokeStyle(1, Value)
            End If
            ' Setting the stroke colour also fills both arrowheads with it, so FillEnds reads True
            ' afterwards even if it had been switched off.
            Me.Style.StrokeStyle.Color = Value
            Me.Style.StartArrowheadStyle.FillStyle = New NColorFillStyle(Value)
            Me.Style.EndArrowheadStyle.FillStyle = New NColorFillStyle(Value)
        End Set
    End Property
    Public Property FillColour() As System.Drawing.Color
        Get
            If Me.Style.StrokeStyle Is Nothing Then

                Me.Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return Me.Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.Style.StrokeStyle.Color = Me.Style.StrokeStyle.Color
        End Set
    End Property
    <Description("Fill the line's end shapes."), [Property]("Fill Line Ends", "Yes,No"), CategoryAttribute("End Caps")> _
    Public Property FillEnds() As Boolean
        Get
            ' Only the start arrowhead's fill decides the result; the setter and StrokeColour
            ' always change both ends together.
            If Me.Style.StartArrowheadStyle.FillStyle Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                ' Turning fill on uses the current stroke colour, so a stroke style must already
                ' exist.
                Me.Style.StartArrowheadStyle.FillStyle = New NColorFillStyle(Me.Style.StrokeStyle.Color)
                Me.Style.EndArrowheadStyle.FillStyle = New NColorFillStyle(Me.Style.StrokeStyle.Color)
            Else
                Me.Style.StartArrowheadStyle.FillStyle = Nothing
                Me.Style.EndArrowheadStyle.FillStyle = Nothing
            End If
        End Set
    End Property

    Public ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpPOLYLINE
        End Get
    End Property

    <[Property]("Line Length", "")> _
    Public ReadOnly Property LLength() As Double
        Get
            ' The geometric length is multiplied by the current scale factor and rounded to two
            ' decimals, e.g. a length of 153.456 at a factor of 0.1 reads 15.35.
            Return Math.Round((Me.Length * _CurrentScaleFactor), 2)
        End Get
    End Property

    Public Overrides Property Style() As NStyle
        Get
            Return MyBase.Style
        End Get
        Set(ByVal Value As NStyle)
            MyBase.Style = Value
        End Set
    End Property

    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone
        ' DirectCast throws InvalidCastException if the base clone is not a NovoPolyLine.
        Dim d As NovoPolyLine = DirectCast(MyBase.Clone(), NovoPolyLine)

        Return d
    End Function

    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property

    Private SupportsTrans As Boolean = True

    Private _AddedToDoc As Boolean = False

    Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal Value As Boolean)
            _AddedToDoc = Value
        End Set
    End Property

    Public Function AddToDocument(ByRef aDoc As Nevron.Diagram.NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        ' The flag is set before AddChild runs, and the method returns True whenever AddChild does
        ' not throw.
        _AddedToDoc = True

        aDoc.AddChild(Me)
        Return True
    End Function
    Private _LineEndSize As Int32
    ''' <summary>
    ''' Used when a line is built without points; its stroke is width 2, while the point-array
    ''' constructor uses width 1.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' The third polyline created is named EvbeNiaPolyLine3.
        LineNumber += 1
        Me.Name = "EvbeNiaPolyLine" + LineNumber.ToString
        _LineEndSize = 5
        Me.Style.StrokeStyle = New NStrokeStyle(2, mainFrm.pnlColour.BorderColour)
        With Me.Style
            ' Both arrowheads start with no shape, a 5x5 size and a fill in the panel's border
            ' colour.
            .StartArrowheadStyle = New NArrowheadStyle(Nevron.Diagram.ArrowheadShape.None, "", New NSize(_LineEndSize, _LineEndSize), New NColorFillStyle(mainFrm.pnlColour.BorderColour), Me.Style.StrokeStyle)
            .EndArrowheadStyle = New NArrowheadStyle(Nevron.Diagram.ArrowheadShape.None, "", New NSize(_LineEndSize, _LineEndSize), New NColorFillStyle(mainFrm.pnlColour.BorderColour), Me.Style.StrokeStyle)
        End With
        ' The arrowheads are given the line's own stroke style rather than one of their own.
        Me.Style.StartArrowheadStyle.StrokeStyle = Me.Style.StrokeStyle
        Me.Style.EndArrowheadStyle.StrokeStyle = Me.Style.StrokeStyle
    End Sub

    Public Sub New(ByVal pointsf() As System.Drawing.PointF)
        ' The base constructor takes the points, so only naming and styling happen here.
        MyBase.New(pointsf)
        LineNumber += 1
        Me.Name = "EvbeNiaPolyLine" + LineNumber.ToString
        _LineEndSize = 5

        With Me.Style
            Me.Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)

            .StartArrowheadStyle = New NArrowheadStyle(Nevron.Diagram.ArrowheadShape.None, "", New NSize(_LineEndSize, _LineEndSize), New NColorFillStyle(mainFrm.pnlColour.BorderColour), Me.Style.StrokeStyle)
            .EndArrowheadStyle = New NArrowheadStyle(Nevron.Diagram.ArrowheadShape.None, "", New NSize(_LineEndSize, _LineEndSize), New NColorFillStyle(mainFrm.pnlColour.BorderColour), Me.Style.StrokeStyle)
        End With
        Me.Style.StartArrowheadStyle.StrokeStyle = Me.Style.StrokeStyle
        Me.Style.EndArrowheadStyle.StrokeStyle = Me.Style.StrokeStyle
    End Sub

    Public Function CanDrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As System.Collections.Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject

        ' Peek reads the first queued point without removing it; an empty queue makes Queue.Peek
        ' throw InvalidOperationException, and X and Y are then read through late binding on
        ' Object.
        Dim FirstPoint As Object = PointsQueue.Peek
        ' False when the click shares the X or the Y coordinate with the first queued point: with
        ' a first point at (10,20), clicks at (10,50) or (40,20) are refused and (40,50) is
        ' accepted.
        Return Not ((ClickPoint.X - FirstPoint.X = 0) Or (ClickPoint.Y - FirstPoint.Y = 0))
    End Function

    Public Function DrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As System.Collections.Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object Implements IEvbeniaObj.DrawObject
        Me.FillColour = mainFrm.pnlColour.FillColour
        ' Stroke and arrowhead fills take the panel's current border colour on every draw call,
        ' including previews.
        Me.StrokeColour = mainFrm.pnlColour.BorderColour
        Dim i As Int32
        Dim parray() As Object = PointsQueue.ToArray
        ' VB sizes this array by its upper bound, so it has one slot more than the queue: three
        ' queued points give four slots, and after the loop i equals 3, the index the click point
        ' goes into.
        Dim pointsf(parray.Length) As System.Drawing.PointF
        For i = 0 To parray.Length - 1
            pointsf(i) = parray(i)
        Next

        ' When the click is refused, Nothing is returned and Points keeps its previous value.
        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
            pointsf(i) = ClickPoint
            Me.Points = pointsf
            Return Me
        Else : Return Nothing
        End If
    End Function

    Public ReadOnly Property GetDocument() As Nevron.Diagram.NDrawingDocument
        Get
            Dim x As Int32, Obj As Object
            Obj = Me.RootNode
            ' Climbs RootNode links until a drawing document is found; the test runs for x from 0
            ' to 5, so at most six extra steps are taken.
            Do While Not TypeOf Obj Is Nevron.Diagram.NDrawingDocument And x <= 5
                Obj = Obj.rootnode
                x += 1
            Loop
            ' TryCast yields Nothing if no drawing document was reached within those steps.
            Return TryCast(Obj, Nevron.Diagram.NDrawingDocument)
        End Get
    End Property

    Public Sub DoneEditing(ByVal sender As Object)


    End Sub

    Public Sub SetLabelToEdit()

    End Sub

    Public Property myFont() As Drawing.Font Implements IEvbeniaObj.myFont
        Get

        End Get
        Set(ByVal value As Drawing.Font)

        End Set
    End Property
End Class
