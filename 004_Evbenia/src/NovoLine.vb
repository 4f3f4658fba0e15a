' Wraps a diagram line as a drawable Evbenia object with editable weight, pattern and colour,
' arrowhead shape, size and fill at both ends, and a length shown in world units. Each new line
' takes the next name from a counter shared by all lines. It starts with a border-coloured stroke
' and two border-filled arrowheads of shape None and size 5. While drawing, the tool asks
' CanDrawObject whether the click is far enough from the first queued point, then DrawObject sets
' the end points and applies the colour panel's colours. Several properties read the stroke and
' arrowhead styles without checking for Nothing and rely on a constructor having created them.
Imports System.ComponentModel
Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports Nevron.UI.WinForm.Docking
Imports Nevron.Dom

<System.Serializable(), EvbeniaObject("Evbenia Line", "")> _
    Friend Class NovoLine
    Inherits Nevron.Diagram.NLine
    Implements IEvbeniaObj

    Private SupportsTrans As Boolean = True
    ''' <summary>
    ''' Shared by all lines and never reset, so names keep counting up across documents:
    ''' EvbeNiaLine1, EvbeNiaLine2, and so on.
    ''' </summary>
    Private Shared LineNumber As Integer

    ''' <summary>
    ''' Arrowhead size in both dimensions. The constructors set it to 5 directly and do not go
    ''' through LineEndSize.
    ''' </summary>
    Private _LineEndSize As Integer

    Private LastDrawn As Nevron.Diagram.NLine
    Private _AddedToDoc As Boolean = False


    <[Property]("End Cap Size", "1,2,3,4,5,6,7,8,9")> _
        <Category("End Caps"), Description("Set the size of the line ending shape.")> _
    Public Property LineEndSize() As Integer
        Get
            Return _LineEndSize
        End Get
        Set(ByVal Value As Integer)
            ' Both arrowheads get a square size of the new value, so 3 gives 3×3 at each end.
            _LineEndSize = Value
            Style.StartArrowheadStyle.Size = New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize)
            Style.EndArrowheadStyle.Size = New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize)
        End Set
    End Property


    <[Property]("Line Weight", "1,2,3,4,5,6,7,8,9"), Description("Set the stroke weight for this line")> _
    <Category("Size")> _
        Public Property Weight() As Integer
        Get
            ' A missing stroke is created 1 wide with the panel's border colour, and the stroke
            ' width's value is returned as an integer.
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            Return Style.StrokeStyle.Width.Value
        End Get
        Set(ByVal Value As Integer)
            ' When no stroke exists, one is created at the new width; the width is then set in
            ' either case.
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            Style.StrokeStyle.Width = New Nevron.GraphicsCore.NLength(Value)
        End Set
    End Property

    <[Property]("Line Type", "Solid,Dash,Dot,DashDot")> _
    Public Property LType() As LinePattern
        Get
            ' Reads the stroke directly and relies on a constructor having created it.
            Return Style.StrokeStyle.Pattern
        End Get
        Set(ByVal Value As LinePattern)
            Style.StrokeStyle.Pattern = Value
        End Set
    End Property


    <Description("Set the line ending shape."), Category("End Caps"), _
         [Property]("Line Head", "Closed Arrow,Open Arrow,Circle,Square,None")> _
    Public Property Head() As ArrowheadShape
        Get
            ' Head maps to the start arrowhead, and Tail maps to the end arrowhead.
            Return Style.StartArrowheadStyle.Shape
        End Get
        Set(ByVal Value As ArrowheadShape)
            Style.StartArrowheadStyle.Shape = Value
        End Set
    End Property

    <Description("Set the shape of the line's end."), Category("End Caps"), _
     [Property]("Line Tail", "Closed Arrow,Open Arrow,Circle,Square,None")> _
    Public Property Tail() As ArrowheadShape
        Get
            Return Style.EndArrowheadStyle.Shape
        End Get
        Set(ByVal Value As ArrowheadShape)
            Style.EndArrowheadStyle.Shape = Value
        End Set
    End Property

    Public Property StrokeColour() As Color
        Get
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            Return Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As Color)
            ' Besides the stroke, both arrowheads get a solid fill of the new colour, so setting
            ' the colour also makes FillEnds read True.
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(1, Value)
            Style.StrokeStyle.Color = Value
            Style.StartArrowheadStyle.FillStyle = New NColorFillStyle(Value)
            Style.EndArrowheadStyle.FillStyle = New NColorFillStyle(Value)
        End Set
    End Property

    Public Property FillColour() As Color
        Get
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            Return Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As Color)
            Style.StrokeStyle.Color = Style.StrokeStyle.Color
        End Set
    End Property


    <Description("Fill the line's end shapes."), Category("End Caps"), _
         [Property]("Fill Line Ends", "Yes,No")> _
    Public Property FillEnds() As Boolean
        Get
            ' Only the start arrowhead is checked. The setter changes both arrowheads together.
            Return Not (Style.StartArrowheadStyle.FillStyle Is Nothing)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                ' Filled ends take the current stroke colour, and turning fill off clears both
                ' fills.
                Style.StartArrowheadStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(Style.StrokeStyle.Color)
                Style.EndArrowheadStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(Style.StrokeStyle.Color)
            Else
                Style.StartArrowheadStyle.FillStyle = Nothing
                Style.EndArrowheadStyle.FillStyle = Nothing
            End If
        End Set
    End Property

    Public ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpLINE
        End Get
    End Property

    <[Property]("Line Length", "")> _
    Public ReadOnly Property LLength() As String
        Get
            ' Length is linear, so it is scaled by the factor once. A length of 12.345 with a
            ' factor of 2 shows as 24.69, followed by the unit abbreviation.
            Return Math.Round(Length * mdGlobals._CurrentScaleFactor, 2).ToString _
            & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation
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

    ''' <summary>
    ''' Narrows the base Clone result to this class and returns it through the interface as Object.
    ''' </summary>
    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone
        Dim aLine As NovoLine = Clone()
        Return aLine
    End Function

    ''' <summary>
    ''' Stays True, because nothing in the class assigns the field after it is initialised.
    ''' </summary>
    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property

    Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal value As Boolean)
            _AddedToDoc = value
        End Set
    End Property

    ''' <summary>
    ''' Marks the line as added before attaching it to the layer, and returns True in every case.
    ''' </summary>
    Function AddToDocument(ByRef aDoc As NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        _AddedToDoc = True
        aDoc.AddChild(Me)
        Return True

    End Function

    ''' <summary>
    ''' Starts the stroke 2 wide. Both arrowheads start with shape None, size 5, a solid fill in the
    ''' border colour and the line's stroke style as their outline.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        LineNumber = LineNumber + 1
        Name = "EvbeNiaLine" & LineNumber.ToString
        _LineEndSize = 5
        Me.Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(2, mainFrm.pnlColour.BorderColour)
        Me.Style.StartArrowheadStyle = New Nevron.Diagram.NArrowheadStyle(Nevron.Diagram.ArrowheadShape.None, "", New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize), New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.BorderColour), Me.Style.StrokeStyle)
        Me.Style.EndArrowheadStyle = New Nevron.Diagram.NArrowheadStyle(Nevron.Diagram.ArrowheadShape.None, "", New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize), New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.BorderColour), Me.Style.StrokeStyle)
        ' The arrowhead outlines are assigned the line's stroke style once more after the
        ' arrowheads are built.
        Me.Style.StartArrowheadStyle.StrokeStyle = Me.Style.StrokeStyle
        Me.Style.EndArrowheadStyle.StrokeStyle = Me.Style.StrokeStyle

    End Sub

    ''' <summary>
    ''' Same setup as the parameterless constructor, but with the given end points and a stroke 1
    ''' wide.
    ''' </summary>
    Public Sub New(ByVal sPoint As PointF, ByVal ePoint As PointF)
        MyBase.New()
        StartPoint = sPoint
        EndPoint = ePoint
        LineNumber = LineNumber + 1
        Name = "EvbeNiaLine" & LineNumber.ToString
        _LineEndSize = 5
        Me.Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
        Me.Style.StartArrowheadStyle = New Nevron.Diagram.NArrowheadStyle(Nevron.Diagram.ArrowheadShape.None, "", New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize), New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.BorderColour), Me.Style.StrokeStyle)
        Me.Style.EndArrowheadStyle = New Nevron.Diagram.NArrowheadStyle(Nevron.Diagram.ArrowheadShape.None, "", New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize), New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.BorderColour), Me.Style.StrokeStyle)
        Me.Style.StartArrowheadStyle.StrokeStyle = Me.Style.StrokeStyle
        Me.Style.EndArrowheadStyle.StrokeStyle = Me.Style.StrokeStyle

    End Sub

    ''' <summary>
    ''' Refuses the click when it lines up exactly with the first queued point on either axis. From
    ''' (5,5), a click at (5,20) or (30,5) is refused and a click at (30,20) is allowed. Peek needs
    ''' at least one queued point and leaves that point in the queue.
    ''' </summary>
    Public Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As System.Collections.Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject

        Dim StartingPoint = PointsQueue.Peek

        Return Not (ClickPoint.X - StartingPoint.X = 0 Or ClickPoint.Y - StartingPoint.Y = 0)

    End Function
    ''' <summary>
    ''' Returns the line itself to the caller; once a start point is set, later calls only move
    ''' EndPoint.
    ''' </summary>
    Public Function DrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As System.Collections.Queue, _
                        Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) Implements IEvbeniaObj.DrawObject


        FillColour = mainFrm.pnlColour.FillColour
        ' StrokeColour also refills both arrowheads with the border colour.
        StrokeColour = mainFrm.pnlColour.BorderColour
        ' A start point exactly at the origin counts as not yet set, so the first queued point
        ' becomes the start.
        If StartPoint.Equals(New PointF(0, 0)) Then
            StartPoint = PointsQueue.Peek
            EndPoint = ClickPoint
            Return Me
        Else
            EndPoint = ClickPoint
            Return Me

        End If
    End Function

    ''' <summary>
    ''' Walks up RootNode at most five times with late-bound calls and stops at the first drawing
    ''' document reached. The last object reached is the one that gets cast.
    ''' </summary>
    Public ReadOnly Property GetDocument() As Nevron.Diagram.NDrawingDocument
        Get
            Dim rtn As Object = RootNode
            Dim cntr As Integer
            While Not (TypeOf rtn Is NDrawingDocument) And cntr < 5
                rtn = rtn.rootnode
                cntr = cntr + 1
            End While
            Return CType(rtn, Nevron.Diagram.NDrawingDocument)
        End Get
    End Property

    Public Sub DoneEditing(ByVal sender As Object)

    End Sub

    Public Sub SetLabelToEdit()
    End Sub

    ''' <summary>
    ''' Lines carry no font: the getter returns Nothing and any assigned font is dropped.
    ''' </summary>
    Public Property myFont() As System.Drawing.Font Implements IEvbeniaObj.myFont
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Font)
        End Set
    End Property
End Class
