Imports Nevron.Diagram
Imports Nevron.GraphicsCore

#Region "Old Arrow Heads"
''' <summary>
''' Builds a composite shape from a triangle with corners (75,0), (0,50) and (150,50), giving a
''' 150-wide, 50-high head with its apex centred at x 75, plus a box starting at (50,50) just below
''' the triangle's base.
''' </summary>
<Serializable> Friend Class NovoArrowHeadGeometry

    Dim ArrowHeadGeometry As NGeometryComposite
    Dim ArrowPoint As Nevron.Diagram.NPolygon
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds three points, one per triangle corner.
    ''' </summary>
    Dim Arrowfpoint(2) As PointF
    Dim bodyBox As Nevron.Diagram.NRectangle
    Dim fancy As Nevron.Diagram.NClosedCurve
    Private cloudColor As Color = Color.Black
    Private LastDrawn As Object
    Private _AddedToDoc As Boolean = False

    ''' <summary>
    ''' Exposes the composite as an NModel so aArrowHead can pass it to the NShape2D base
    ''' constructor.
    ''' </summary>
    Public ReadOnly Property Geometry() As NModel
        Get
            Return ArrowHeadGeometry
        End Get
    End Property

    Public Sub New()

        'Default Constructor
        ArrowHeadGeometry = New NGeometryComposite

        Arrowfpoint(0).X = 75
        Arrowfpoint(0).Y = 0

        Arrowfpoint(1).X = 0
        Arrowfpoint(1).Y = 50

        Arrowfpoint(2).X = 150
        Arrowfpoint(2).Y = 50

        ArrowPoint = New NPolygon(Arrowfpoint)

        ArrowHeadGeometry.AddChild(ArrowPoint)

        bodyBox = New NRectangle(50, 50, 50, 80)
        ArrowHeadGeometry.AddChild(bodyBox)

    End Sub


End Class

''' <summary>
''' A 2D shape whose model is the composite arrow geometry.
''' </summary>
<Serializable()> Friend Class aArrowHead
    Inherits NShape2D

    Public Sub New()

    End Sub

    Public Sub New(ByVal geometry As NovoArrowHeadGeometry)
        MyBase.New(geometry.Geometry)

        ' Adds a closed-figure port tied to the composite by its UniqueId, with offset (0,0).
        Ports.AddChild(New NClosedFigurePort(geometry.Geometry.UniqueId, True, True, New PointF(0, 0)))

    End Sub
End Class
#End Region

''' <summary>
''' A graph vertex whose shape is an aArrowHead; the size, position and rotation properties below
''' work through the vertex's own Transform and the five ports added by AddPorts.
''' </summary>
<Serializable()> Class NovoArrowHead
    Inherits NGraphVertex
    Implements Evbenia.IEvbeniaObj

    Dim LastDrawn As NGraphVertex
    Dim _LineEndSize As Integer

    Public Overloads Property Weight() As Integer
        Get
            ' As in the other stroke accessors, a missing stroke is created lazily from the
            ' panel's border colour before it is read or written.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = _
                       New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)

            End If

            Return Style.StrokeStyle.Width.Value

        End Get

        Set(ByVal Value As Integer)
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = _
                       New NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)

            End If

            Style.StrokeStyle.Width = New NLength(Value)

        End Set

    End Property


    Public Overloads Property StrokeColour() As Color

        Get
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = _
                       New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)

            End If
            Return Style.StrokeStyle.Color

        End Get

        Set(ByVal Value As Color)

            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = _
                       New NStrokeStyle(1, Value)

            End If
            Style.StrokeStyle.Color = Value

        End Set

    End Property

    ''' <summary>
    ''' Neither accessor guards against a missing stroke; the constructor sets one, which both rely
    ''' on.
    ''' </summary>
    Public Overloads Property LType() As LinePattern
        Get
            Return Style.StrokeStyle.Pattern


        End Get

        Set(ByVal Value As LinePattern)
            Style.StrokeStyle.Pattern = Value
        End Set

    End Property

    Public Overloads Property FillColour() As Color

        Get
            ' A missing fill is replaced by a black colour fill before its primary colour is read,
            ' so the getter can change the style.
            If Style.FillStyle Is Nothing Then
                Style.FillStyle = _
                       New NColorFillStyle(Color.Black)
            End If
            Return Style.FillStyle.GetPrimaryColor()
        End Get

        Set(ByVal Value As Color)
            Style.FillStyle = _
                New NColorFillStyle(Value)
        End Set

    End Property

    Public ReadOnly Property ShapeType() As Evbenia.ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpARROW

        End Get
    End Property

    ''' <summary>
    ''' The getter rounds to two places; the setter moves only Y and keeps the current X, and myLeft
    ''' below does the reverse.
    ''' </summary>
    <[Property]("Top", "T"), System.ComponentModel.Category("Location"), _
    System.ComponentModel.Description("Set the top point of this Object")> Public Overloads Property myTop() As Single
        Get
            Return Math.Round(Location.Y, 2)

        End Get

        Set(ByVal value As Single)

            Location = New PointF(Location.X, value)

        End Set

    End Property

    <[Property]("Left", "T"), System.ComponentModel.Category("Location"), _
    System.ComponentModel.Description("Set the left point of this Object")> Public Overloads Property myLeft() As Single

        Get
            Return Math.Round(Location.X, 2)

        End Get

        Set(ByVal value As Single)

            Location = New PointF(value, Location.Y)
        End Set

    End Property

    <[Property]("Rotation", "T"), System.ComponentModel.Category("Location"), _
    System.ComponentModel.Description("Set the Rotation of this Object")> Public Overloads Property Rotation() As Single
        Get

            ' The stored angle is multiplied by 180/π and rounded to two places; for example, 0.5
            ' becomes 28.65.
            Dim RtnVal As Single = Math.Round(Transform.Rotation * 57.2957795, 2)

            Return RtnVal
        End Get
        Set(ByVal value As Single)
            If IsNumeric(value) Then
                ' Rotating by the difference between the requested and current angle, about the
                ' centre, makes the setter absolute: from 30 to 45 the shape turns by 15, and the
                ' views are refreshed afterwards.
                Transform.Rotate(value - Me.Rotation(), Me.Center)
                StencilTransform(Transform)

                Document.SmartRefreshAllViews()
            End If
        End Set
    End Property


    <[Property]("Height", "T"), System.ComponentModel.Category("Size"), _
    System.ComponentModel.Description("Set the Height of this Object")> Public Overloads Property myHeight() As String
        Get
            ' Measures between port 3 (bottom-left at construction) and port 1 (top-left), so the
            ' height follows the rotated shape rather than its axis-aligned bounds; the unscaled
            ' length is kept in _Height.
            Dim l As New NLine(CType(Ports.Nodes(3), NPort).Center, CType(Ports.Nodes(1), NPort).Center)
            _Height = Math.Round(l.Length, 2)

            Return (Math.Round(l.Length * _CurrentScaleFactor, 2)).ToString & _
                                         mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit.Abbreviation

        End Get

        Set(ByVal value As String)
            Dim vLen As Integer = value.Length
            Dim vRot As Single
            Dim vVal As String = value
            vRot = Rotation()
            Dim vCenter As PointF = Center
            'If it's not a number then get rid of the rest of the
            'string.
            If Not IsNumeric(value) Then
                ' Trailing characters are dropped until the rest parses, so "12.5cm" becomes
                ' "12.5c" and then "12.5"; the loop runs at most once per character, and text that
                ' never parses, including an empty string, exits without change.
                While (vLen > 0)
                    vVal = vVal.Remove(vVal.Length - 1, 1)
                    If IsNumeric(vVal) Then Exit While

                    vLen -= 1
                End While
            End If
            If Not IsNumeric(vVal) Then Exit Property

            ' The shape is unrotated, resized in world units, and then rotated back, so the new
            ' height lies along the shape's own axis; for example, "12.5" at a scale factor of 0.5
            ' sets a height of 25.
            Transform.Rotate(-vRot, vCenter)
            Me.StencilTransform(Me.Transform)
            Height = Math.Round(CDbl((vVal)), 2) / _CurrentScaleFactor
            Transform.Rotate(vRot, vCenter)
            Me.StencilTransform(Me.Transform)

            ' Reading myHeight again recomputes the cached _Height from the ports.
            Dim objEvent As Object = myHeight

        End Set

    End Property

    Dim _Width As Single
    Dim _Height As Single

    <[Property]("Width", "T"), System.ComponentModel.Category("Size"), _
    System.ComponentModel.Description("Set the Width of this Object")> Public Overloads Property myWidth() As String
        Get
            ' Measures between port 4 (bottom-right) and port 3 (bottom-left), using the port
            ' order set in AddPorts.
            Dim l As NLine = New NLine(CType(Ports.Nodes(4), NPort).Center, CType(Ports.Nodes(3), NPort).Center)
            _Width = Math.Round(l.Length, 2)

            Return (Math.Round(l.Length * _CurrentScaleFactor, 2)).ToString & _
                          mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit.Abbreviation

        End Get


        Set(ByVal value As String)

            ' Uses the same trimming and unrotate–resize–rotate steps as myHeight, applied to the
            ' width.
            Dim vLen As Integer = value.Length
            Dim vRot As Single
            Dim vVal As String = value
            vRot = Rotation()
            Dim vCenter As PointF = Center
            'If it's not a number then get rid of the rest of the
            'string.
            If Not IsNumeric(value) Then
                While (vLen > 0)
                    vVal = vVal.Remove(vVal.Length - 1, 1)
                    If IsNumeric(vVal) Then Exit While

                    vLen -= 1
                End While
            End If
            If Not IsNumeric(vVal) Then Exit Property

            Transform.Rotate(-vRot, vCenter)
            Me.StencilTransform(Me.Transform)
            Width = Math.Round(CDbl((vVal)), 2) / _CurrentScaleFactor
            Transform.Rotate(vRot, vCenter)
            Me.StencilTransform(Me.Transform)

            Dim objEvent As Object = myWidth

        End Set

    End Property

    ''' <summary>
    ''' Uses the base Width and Height unscaled, so the area is in world units, unlike the scaled
    ''' strings that myWidth and myHeight return.
    ''' </summary>
    Public ReadOnly Overloads Property Area() As Double
        Get
            Return Math.Round(Width * Height, 2)

        End Get

    End Property

    Public Overloads Property myText() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value.ToString
        End Set
    End Property


    ''' <summary>
    ''' The getter creates Verdana 10 point text lazily and builds a new Font on each read; the
    ''' setter keeps only the family name, size and style, always in points.
    ''' </summary>
    Public Overloads Property myFont() As System.Drawing.Font _
                            Implements Evbenia.IEvbeniaObj.myFont

        Get

            If Style.TextStyle Is Nothing Then
                Style.TextStyle = New NTextStyle(New Font("Verdana", _
             10, FontStyle.Regular, GraphicsUnit.Point))

            End If

            Return New Font(Style.TextStyle.FontStyle.Name, _
             Style.TextStyle.FontStyle.EmSize.Value, _
             Style.TextStyle.FontStyle.Style, GraphicsUnit.Point)

        End Get

        Set(ByVal RTB_Font As Font)

            Style.TextStyle = New NTextStyle(New Font(RTB_Font.FontFamily.Name, _
                RTB_Font.Size, RTB_Font.Style, GraphicsUnit.Point))

        End Set

    End Property

    ''' <summary>
    ''' Climbs RootNode through late binding for at most five steps; if no NDrawingDocument is
    ''' reached by then, the final CType fails with InvalidCastException.
    ''' </summary>
    Public ReadOnly Property GetDocument() As NDrawingDocument

        Get
            Dim i As Integer
            Dim o As Object = Me.RootNode
            i = 0
            While Not TypeOf o Is NDrawingDocument And i < 5
                o = o.rootnode
                i += 1
            End While

            Return CType(o, NDrawingDocument)
        End Get

    End Property

    Public Function NovoClone() As Object Implements Evbenia.IEvbeniaObj.NovoClone
        Dim n2 As NovoArrowHead

        n2 = CType(Clone(), NovoArrowHead)

        Return n2

    End Function

    Public ReadOnly Property SupportsTransparency() As Boolean Implements Evbenia.IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property
    Private SupportsTrans As Boolean = True

    Private _AddedToDoc As Boolean = False
    Public Property IsInDocument() As Boolean Implements Evbenia.IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal Value As Boolean)
            _AddedToDoc = Value
        End Set
    End Property
    ''' <summary>
    ''' Marks the arrow as in the document, adds it to the layer, and reports True.
    ''' </summary>
    Public Function AddToDocument(ByRef aDoc As Nevron.Diagram.NLayer) As Boolean Implements Evbenia.IEvbeniaObj.AddToDocument
        _AddedToDoc = True
        aDoc.AddChild(Me)
        Return True
    End Function

    Sub New()
        ' The geometry, wrapper shape and vertex are built in one chain, so each arrow gets its
        ' own composite.
        MyBase.New(New aArrowHead(New NovoArrowHeadGeometry))
        'This shape has the arrow geometry created with the
        'NovoArrowHeadGeometry

        AutoUpdateModelBounds = True
        'Adds ports to the arrow shape

        AddPorts()

        'Sets the arrow colour

        Style.StrokeStyle = _
           New NStrokeStyle(1, mainFrm.pnlColour.FillColour)

        'This toolbox gallery object should not be editable.
        Permissions.AllowInplaceEdit = False


    End Sub

    ''' <summary>
    ''' The order fixes the port indexes used by myHeight and myWidth: 0 is the centre, 1 top-left,
    ''' 2 top-right, 3 bottom-left and 4 bottom-right, taken from Bounds at the time of the call.
    ''' </summary>
    Private Sub AddPorts()
        Ports.AddChild(New NPort(Center))
        Ports.AddChild(New NPort(Bounds.Location))
        Ports.AddChild(New NPort(New PointF(Bounds.Right, Bounds.Top)))
        Ports.AddChild(New NPort(New PointF(Bounds.Left, Bounds.Bottom)))
        Ports.AddChild(New NPort(New PointF(Bounds.Right, Bounds.Bottom)))

    End Sub


    ''' <summary>
    ''' The start point is read late-bound from an Object, and only an exact match with the click on
    ''' X or on Y refuses the draw; an empty queue makes Peek throw.
    ''' </summary>
    Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, ByVal shiftKey As Boolean) As Boolean Implements Evbenia.IEvbeniaObj.CanDrawObject
        Dim sp As Object = PointsQueue.Peek
        Return Not (ClickPoint.X - sp.X = 0 Or ClickPoint.Y - sp.Y = 0)

    End Function

    ''' <summary>
    ''' Returns the component-wise minimum, which is the rectangle's top-left corner whatever the
    ''' drag direction; for example, (50,20) and (10,40) give (10,20).
    ''' </summary>
    Function CheckPoint(ByVal StartPoint As System.Drawing.PointF, _
                           ByVal Endpoint As System.Drawing.PointF) As System.Drawing.PointF

        Dim newpoint As PointF

        newpoint.X = CType(IIf(StartPoint.X < Endpoint.X, StartPoint.X, Endpoint.X), Single)
        newpoint.Y = CType(IIf(StartPoint.Y < Endpoint.Y, StartPoint.Y, Endpoint.Y), Single)

        Return newpoint

    End Function


    Public Function DrawObject(ByVal ClickPoint As System.Drawing.PointF, _
           ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, _
                                      Optional ByVal FinalDraw As Boolean = True) As Object Implements Evbenia.IEvbeniaObj.DrawObject
        Me.FillColour = mainFrm.pnlColour.FillColour
        Me.StrokeColour = mainFrm.pnlColour.BorderColour


        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
            Dim NewStartPoint As PointF = CheckPoint(CType(PointsQueue.Peek, PointF), ClickPoint)
            Dim StartPoint As PointF
            Dim new_size As SizeF


            StartPoint = CType(PointsQueue.Peek, PointF)

            'With shift held the arrow is drawn with equal sides.
            If shiftKey Then
                ' With Shift held, both sides take the larger of the X and Y distances; for
                ' example, start (50,20) and click (20,30) give corner (20,20) and size 30 by 30.
                new_size = New SizeF( _
                    CType(IIf(Math.Abs(ClickPoint.X - StartPoint.X) > Math.Abs(ClickPoint.Y - StartPoint.Y), Math.Abs(ClickPoint.X - StartPoint.X), Math.Abs(ClickPoint.Y - StartPoint.Y)), Single), _
                    CType(IIf(Math.Abs(ClickPoint.X - StartPoint.X) > Math.Abs(ClickPoint.Y - StartPoint.Y), Math.Abs(ClickPoint.X - StartPoint.X), Math.Abs(ClickPoint.Y - StartPoint.Y)), Single))
            Else
                new_size = New SizeF(Math.Abs(ClickPoint.X - StartPoint.X), Math.Abs(ClickPoint.Y - StartPoint.Y))
            End If

            'creating new rectangle
            Dim newRect As RectangleF = New RectangleF(NewStartPoint, _
                new_size)

            ' The rectangle grows from the corner that CheckPoint returns, so dragging up or left
            ' still gives a positive size.
            Bounds = newRect

            Return Me
        Else
            Dim endPnt As PointF = CType(PointsQueue.Peek, PointF)

            ' When the check fails, the bounds collapse to 1 by 1 at StartPoint, and the arrow is
            ' still returned, so this DrawObject never returns Nothing.
            Dim arrowSz As SizeF = New SizeF(1, 1)
            Dim newRect As RectangleF = New RectangleF(Me.StartPoint, arrowSz)

            Bounds = newRect

            Return Me
        End If

    End Function


    Public Sub DoneEditing(ByVal sender As Object)

    End Sub

    Public Sub SetLabelToEdit()

    End Sub

End Class
