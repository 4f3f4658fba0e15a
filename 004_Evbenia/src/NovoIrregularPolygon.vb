' Wraps a diagram polygon as a drawable Evbenia object. It reports its shape type, computes the
' area enclosed by its points and shows that area scaled to world units, and exposes stroke
' colour, line pattern and fill colour as editable properties. Stroke and fill styles are created
' on first read when they are missing, using the colour panel's border colour or black. The
' drawing tool calls CanDrawObject with the click and the queue of points already placed.
' AddToDocument marks the polygon as in the document before adding it to the layer.
Imports System.ComponentModel
Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports Nevron.UI.WinForm.Docking
Imports Nevron.Dom

<System.Serializable()> _
    Friend Class NovoIrregularPolygon
    Inherits Nevron.Diagram.NPolygon
    Implements IEvbeniaObj

    ''' <summary>
    ''' Set only by AddToDocument or the IsInDocument setter, and read back through IsInDocument.
    ''' </summary>
    Private _AddedToDoc As Boolean = False
    ''' <summary>
    ''' Stays True, because the class has no member that assigns it.
    ''' </summary>
    Private SupportsTrans As Boolean = True
    Private _Text As String

    ''' <summary>
    ''' Narrows the base Clone result to this class and hands it back through the interface as
    ''' Object.
    ''' </summary>
    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone
        Dim aPoly As NovoIrregularPolygon = Clone()
        Return aPoly
    End Function

    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property

    <Category("Size"), Description("Area of this Object (read/only)"), [Property]("Area", "")> _
    Public ReadOnly Property Area() As String
        Get
            ' Area grows with the square of the linear scale, so the unscaled area is multiplied
            ' by the scale factor squared. An area of 4 with a scale factor of 10 shows as 400.00,
            ' followed by the unit abbreviation and ².
            Return Math.Round(calculateArea() * Math.Pow(mdGlobals._CurrentScaleFactor, 2), 2).ToString("0.00") _
                & mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit.Abbreviation & "²"

        End Get
    End Property

    Private Function calculateArea1() As Single
        Dim k As Integer
        Dim tempa, tempb As Single
        For k = 0 To Me.Points.Length - 2
            tempa += Me.Points(k).X * Me.Points(k + 1).Y
            tempb += Me.Points(k + 1).Y * Me.Points(k).Y
        Next

        Return (tempa - tempb) / 2

    End Function

    ''' <summary>
    ''' Shoelace formula: it sums each edge's cross term x·dy − y·dx, adds the closing edge from the
    ''' last point back to the first, halves the total and takes the absolute value, so clockwise or
    ''' anticlockwise order gives the same area. For the square (0,0),(2,0),(2,2),(0,2) the terms
    ''' are 0, 4 and 4, the closing term is 0, and 8/2 gives 4. The result is rounded to two
    ''' decimals. At least one point is needed, since pts(0) is indexed.
    ''' </summary>
    Public Function calculateArea() As Single
        Dim dx, dy As Single
        Dim k, n As Integer
        Dim pts() As PointF = Me.Points
        n = pts.Length
        Dim total As Single
        For k = 0 To n - 2
            dx = pts(k + 1).X - pts(k).X
            dy = pts(k + 1).Y - pts(k).Y
            total += pts(k).X * dy - pts(k).Y * dx
        Next
        dx = pts(0).X - pts(n - 1).X
        dy = pts(0).Y - pts(n - 1).Y
        total += pts(n - 1).X * dy - pts(n - 1).Y * dx
        Return Math.Round(Math.Abs(total / 2.0), 2)
    End Function


    Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal value As Boolean)
            _AddedToDoc = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the flag before attaching itself to the layer, and returns True in every case.
    ''' </summary>
    Function AddToDocument(ByRef aDoc As NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        _AddedToDoc = True
        aDoc.AddChild(Me)
        Return True
    End Function

    Public Sub New(ByVal Points() As PointF)
        MyBase.New(Points)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpIPOLYGON
        End Get
    End Property

    ''' <summary>
    ''' Allows the shape to be finished only when at least two points are queued and the click is at
    ''' least one unit from the first queued point on both axes. Peek returns the oldest point
    ''' without removing it. With the first point at (10,10), a click at (10.5,30) is refused
    ''' because X differs by only 0.5.
    ''' </summary>
    Public Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As System.Collections.Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject

        If PointsQueue.Count < 2 Then Return False
        Dim StartingPoint As PointF = PointsQueue.Peek
        Dim notequal
        notequal = True
        If Math.Abs(ClickPoint.X - StartingPoint.X) < 1 Then notequal = False ' must differ by at least 1 in both directions
        If Math.Abs(ClickPoint.Y - StartingPoint.Y) < 1 Then notequal = False
        Return (notequal)
    End Function
    Public Function DrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As System.Collections.Queue, _
                        Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) Implements IEvbeniaObj.DrawObject

        ' this always returns nothing
    End Function

    ''' <summary>
    ''' A missing stroke is created 2 wide. The getter seeds it with the colour panel's border
    ''' colour, and the setter seeds it with the new colour before assigning that colour.
    ''' </summary>
    Public Property StrokeColour() As Color
        Get
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(2, mainFrm.pnlColour.BorderColour)
            Return Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As Color)
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(2, Value)
            Style.StrokeStyle.Color = Value
        End Set
    End Property

    <[Property]("Border Type", "Solid,Dash,Dot,DashDot"), Description("Set the line type for this Border"), _
       Category("Style")> _
    Public Property LType() As LinePattern
        Get
            ' As in StrokeColour, a missing stroke is created first so the pattern has a style to
            ' be stored on.
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(2, mainFrm.pnlColour.BorderColour)
            Return Style.StrokeStyle.Pattern
        End Get
        Set(ByVal Value As LinePattern)
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(2, mainFrm.pnlColour.BorderColour)
            Style.StrokeStyle.Pattern = Value
        End Set
    End Property


    Public Property FillColour() As Color
        Get
            ' Reading with no fill style installs a solid black fill. Setting replaces the whole
            ' fill style with a new solid colour fill, so any other kind of fill is discarded.
            If Style.FillStyle Is Nothing Then Style.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(Color.Black)
            Return Style.FillStyle.GetPrimaryColor

        End Get
        Set(ByVal Value As Color)
            Style.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(Value)
        End Set
    End Property


    Public Sub SetLabelToEdit()

    End Sub

    Public Sub DoneEditing(ByVal sender As Object)

    End Sub


    ''' <summary>
    ''' Climbs through RootNode at most five times and stops at the first drawing document it
    ''' reaches. Each step is late bound, so rootnode is resolved at run time on whatever object was
    ''' reached, and the last object reached is the one that gets cast.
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

    ''' <summary>
    ''' This shape carries no font: the getter returns Nothing and the setter discards the value.
    ''' </summary>
    Public Property myFont() As System.Drawing.Font Implements IEvbeniaObj.myFont
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Font)
        End Set
    End Property

End Class
