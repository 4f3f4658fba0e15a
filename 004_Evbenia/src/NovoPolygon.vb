' Regular-polygon diagram shape for the editor: a vertex whose geometry comes from PGonGeometry
' with a chosen side count, with a single NovoLabel for its text and four connection ports. Its
' property-grid properties read and write the Nevron style, position, rotation and size, and
' create a default stroke, fill or text style on first read where none exists. The size setters
' take text with a unit suffix, divide it by the shared scale factor and keep width equal to
' height, since the constructor blocks free resizing. While the user drags, DrawObject sets the
' bounds from the first queued point to the click, and OnBoundsChanging keeps the label rectangle
' on those bounds.
Option Explicit On
Imports System.ComponentModel
Imports Nevron.Diagram
Imports Nevron.GraphicsCore

<Serializable()> _
Friend Class NovoPolygon
	Inherits NGraphVertex
	Implements IEvbeniaObj

    Private LastDrawn As NGraphVertex
    ''' <summary>
    ''' Side count last given to NoSides; NovoClone reads it to rebuild the geometry. The default of
    ''' 5 matches the geometry built in the constructor.
    ''' </summary>
    Private _Sides As Integer = 5
    Private SupportsTrans As Boolean = True, _AddedToDoc As Boolean = False
    ''' <summary>
    ''' Copy of the text set through myText, exposed through saveText.
    ''' </summary>
    Private _Text As String
    Private _textLabel As NovoLabel

    <Description("Set the stroke weight for this Border"), [Property]("Border Weight", "1,2,3,4,5,6,7,8,9"), Category("Style")> _
    Public Property Weight() As Integer
        Get
            ' Reading the weight when no stroke exists creates a width-1 stroke in the panel's
            ' border colour, so the getter always returns a value.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Weight = CInt(Style.StrokeStyle.Width.Value)
        End Get
        Set(ByVal Value As Integer)
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            End If
            Style.StrokeStyle.Width = New NLength(Value)
        End Set
    End Property
    <Category("Style"), Description("Set the Text colour for this Shape"), [Property]("Text Colour", "Red,Green,White,Black")> _
    Public Overridable Property TextColour() As System.Drawing.Color
        Get
            ' If the label has no fill style, its whole text style is rebuilt from the current
            ' font in black before the colour is read.
            If _textLabel.TextStyle.FillStyle Is Nothing Then
                _textLabel.TextStyle = New NTextStyle(myFont, Color.Black)
            End If
            TextColour = _textLabel.Colour
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _textLabel.Colour = Value
        End Set
    End Property
    Public Property StrokeColour() As Color
        Get
            If Me.Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            StrokeColour = Me.Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As Color)
            ' A newly created stroke gets width 1 and the requested colour. The next line then
            ' sets the colour on either the new stroke or the existing one.
            If Me.Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, Value)
            End If
            Me.Style.StrokeStyle.Color = Value
        End Set
    End Property
    <Description("Set the line type for this Border"), Category("Style"), [Property]("Border Type", "Solid,Dash,Dot,DashDot")> _
    Public Property LType() As LinePattern
        Get
            ' Has no null guard, so it relies on a stroke style already being present, as the
            ' constructor sets one.
            LType = Me.Style.StrokeStyle.Pattern
        End Get
        Set(ByVal Value As LinePattern)
            Me.Style.StrokeStyle.Pattern = Value
        End Set
    End Property
    Public Property FillColour() As System.Drawing.Color
        Get

            If Me.Style.FillStyle Is Nothing Then
                Style.FillStyle = New NColorFillStyle(Color.Black)
            End If
            FillColour = Me.Style.FillStyle.GetPrimaryColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The setter replaces any existing fill style with a solid colour fill, unlike the
            ' getter, which only fills in a black default when there is none.
            Style.FillStyle = New NColorFillStyle(Value)
        End Set
    End Property
    Public ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            ShapeType = ToolboxPanel.Shapes.shpRPOLYGON
        End Get
    End Property

    <Category("Location"), [Property]("Top", "T"), Description("Set the top point of this Object")> _
    Public Property myTop() As Single
        Get
            ' Only the getters round to two decimals. The setters move just one coordinate and
            ' keep the other.
            myTop = CSng(System.Math.Round(Me.Location.Y, 2))
        End Get
        Set(ByVal value As Single)
            Me.Location = New PointF(Me.Location.X, value)
        End Set
    End Property
    <Description("Set the left point of this Object"), Category("Location"), [Property]("Left", "T")> _
    Public Property myLeft() As Single
        Get
            myLeft = CSng(System.Math.Round(Me.Location.X, 2))

        End Get
        Set(ByVal value As Single)
            Me.Location = New PointF(value, Me.Location.Y)
        End Set
    End Property

    <[Property]("Rotation", "T"), Description("Set the Rotation of this Object"), Category("Location")> _
    Public Property Rotation() As Single
        Get
            ' The transform holds radians; multiplying by 57.2957795 (180/π) gives degrees. For
            ' example, 0.5236 rad gives 30.
            Dim tmpVal As Single = CSng(System.Math.Round(DirectCast(Me, NTransformable).Transform.Rotation * 57.2957795, 2))
            Return tmpVal
        End Get
        Set(ByVal value As Single)

            If IsNumeric(value) Then

                ' Rotates only by the difference from the current angle, around the centre. Going
                ' from 30 to 45 rotates by 15, so the result is absolute rather than cumulative.
                DirectCast(Me, NTransformable).Transform.Rotate(value - Rotation, Me.Center)

                DirectCast(Me, NTransformable).StencilTransform(DirectCast(Me, NTransformable).Transform)
            End If
        End Set
    End Property

    <Category("Size"), [Property]("Sides", "T"), Description("Set the Number of Sides of this Object")> _
    Public Property NoSides() As Integer
        Get
            ' Returns the current geometry's point count, not the stored _Sides.
            Return Points.Length

        End Get
        Set(ByVal value As Integer)

            ' Values above 300 or below 2 throw before anything changes.
            If value > 300 Or value < 2 Then Throw New System.Exception("Invalid Value number must be between 0 an 300")

            Me.ReplaceGeometry(New myPGon(New PGonGeometry(value)))
            ' The geometry is replaced, so the old ports no longer sit on the shape's edges and
            ' are rebuilt.
            setports()

            _Sides = value

        End Set
    End Property
    <[Property]("Height", "T"), Category("Size"), Description("Set the Height of this Object")> _
    Public Property myHeight() As String
        Get
            ' Logical height times the scale factor, plus the document's unit abbreviation. With
            ' scale 2, height 6.25 and unit "cm", this gives "12.5cm".
            Return (System.Math.Round(Me.Height * _CurrentScaleFactor, 2)).ToString & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation
        End Get
        Set(ByVal value As String)
            Dim lenght As Integer = value.Length
            Dim trimmed As String = value
            ' Non-numeric text loses one trailing character per pass until what remains parses.
            ' "12.5cm" becomes "12.5c" and then "12.5". Text with no numeric prefix ends empty and
            ' the property is left unchanged.
            If Not IsNumeric(value) Then
                While lenght > 0

                    trimmed = trimmed.Remove(trimmed.Length - 1, 1)
                    If IsNumeric(trimmed) Then
                        Exit While
                    End If
                    lenght -= 1
                End While
            End If
            If Not IsNumeric(trimmed) Then Exit Property
            ' removes the scaleFactor from the lenght to store the real but logical size
            Dim tmpval As Double = System.Math.Round(CType(trimmed, Double), 2)
            Me.Height = CSng(tmpval / _CurrentScaleFactor)
            ' Width is forced to match, so the polygon stays regular and its bounds stay square.
            Me.Width = Me.Height
		Invalidate()
        End Set
    End Property
    <[Property]("Width", "T"), Description("Set the Width of this Object"), Category("Size")> _
    Public Property myWidth() As String
        Get
            ' Same format as myHeight: the scaled width, rounded to two decimals, followed by the
            ' unit abbreviation.
            Return (System.Math.Round(Me.Width * _CurrentScaleFactor, 2)).ToString & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation
        End Get
        Set(ByVal value As String)
            Dim lenght As Integer = value.Length
            Dim trimmed As String = value
            If Not IsNumeric(value) Then
                While lenght > 0

                    trimmed = trimmed.Remove(trimmed.Length - 1, 1)
                    If IsNumeric(trimmed) Then
                        Exit While
                    End If
                    lenght -= 1
                End While
            End If
            If Not IsNumeric(trimmed) Then Exit Property
            ' removes the scaleFactor from the lenght to store the real but logical size
            Dim tmpval As Double = System.Math.Round(CType(trimmed, Double), 2)
            Me.Width = CSng(tmpval / _CurrentScaleFactor)
            ' Height follows width for the same reason as in myHeight.
            Me.Height = Me.Width
		Invalidate()
        End Set
    End Property

    <Category("Size"), [Property]("Area", ""), Description("Area of this Object (read/only)")> _
    Public ReadOnly Property Area() As Double
        Get
            Dim mySide As Single = Me.Width / 1000, BasePoly As New NLine(Me.Points(0), Me.Points(1))
            Dim RadiusCircumscribed As Object = (Me.Width / 2) ^ 2, RadiusInscribed As Object = (BasePoly.Length / 2) ^ 2, r As Double = Math.Sqrt(RadiusCircumscribed - RadiusInscribed)
            ' The area of the drawn outline (its points as the shape stretches them to its bounds,
            ' by the shoelace sum) times the squared scale factor.
            Dim pts() As PointF = Me.Points, sum As Double = 0
            ' Worked example: points (0,0), (2,0), (2,2), (0,2) give terms 0, 4, 4 and 0. The sum
            ' is 8, so the area is 4 at scale factor 1 and 16 at scale factor 2.
            For i As Integer = 0 To pts.Length - 1
                sum += pts(i).X * pts((i + 1) Mod pts.Length).Y - pts((i + 1) Mod pts.Length).X * pts(i).Y
            Next
            Return System.Math.Round(Math.Abs(sum) / 2 * _CurrentScaleFactor ^ 2, 2)

        End Get
    End Property

    Friend ReadOnly Property saveText() As String
        Get
            Return _Text
        End Get
    End Property

    <Category("Text"), [Property]("Text", "T"), Description("Set the text of this Object")> _
    Public Property myText() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value.ToString
            _Text = Value.ToString
        End Set
    End Property
    <[Property]("Font", "F"), Category("Text"), Description("Set the font style of the text")> _
    Public Property myFont() As System.Drawing.Font Implements IEvbeniaObj.myFont
        Get
            If _textLabel.TextStyle Is Nothing Then
                ' When no text style exists, a 12-point Verdana regular font is used.
                _textLabel.TextStyle = New NTextStyle(New System.Drawing.Font("Verdana", 12, FontStyle.Regular, GraphicsUnit.Point))
            End If
            ' Reading the font rebuilds it in points and replaces the label's font with it, keeping
            ' the rest of the text style.
            Dim tmpFont As New System.Drawing.Font(_textLabel.TextStyle.FontStyle.Name, CSng(_textLabel.TextStyle.FontStyle.EmSize.Value), _textLabel.TextStyle.FontStyle.Style, GraphicsUnit.Point)
            _textLabel.TextStyle.FontStyle = New NFontStyle(tmpFont.Name, tmpFont.SizeInPoints, tmpFont.Style)
            Return tmpFont

        End Get
        Set(ByVal Value As System.Drawing.Font)
            _textLabel.TextStyle = New NTextStyle(Value)
        End Set
    End Property
    Public ReadOnly Property GetDocument() As NDrawingDocument
        Get
            Dim tmpRootnode As Object = Me.RootNode, I As Integer
            ' Climbs the late-bound RootNode chain for at most five levels looking for the drawing
            ' document. Callers such as SetLabelToEdit test the result against Nothing.
            While Not (TypeOf tmpRootnode Is NDrawingDocument) And I < 5
                tmpRootnode = tmpRootnode.rootnode
                I += 1
            End While
            Return CType(tmpRootnode, NDrawingDocument)
        End Get
    End Property


    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone
        Dim shp As New NovoPolygon
        ' Rotation is copied before NoSides and Bounds are set. NoSides replaces the geometry, and
        ' the source bounds are applied to the new geometry afterwards.
        shp.Rotation = Rotation
        shp.Style.FillStyle = DirectCast(Me.Style.FillStyle.Clone, NFillStyle)
        shp.Style.StrokeStyle = DirectCast(Me.Style.StrokeStyle.Clone, NStrokeStyle)
        shp.myText = Me._textLabel.Text

        shp._textLabel.TextStyle = Me._textLabel.TextStyle
        shp._textLabel.Rect = Me._textLabel.Rect
        shp.NoSides = Me._Sides
        shp.Bounds = Me.Bounds
        Return shp
    End Function


    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            SupportsTransparency = SupportsTrans
        End Get
    End Property

    Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal Value As Boolean)
            _AddedToDoc = Value
        End Set
    End Property

    Public Function AddToDocument(ByRef aDoc As Nevron.Diagram.NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        ' The flag is set before the shape is added to the layer, and the function returns True on
        ' every path.
        _AddedToDoc = True
        aDoc.AddChild(Me)
        Return True
    End Function

    Public Function setports()
        Dim myPort As NPort, I As Integer
        ' Ports are removed from the last index down, so removing one never shifts the index of a
        ' port still to be removed.
        For I = Ports.ChildrenCount(Nothing) To 1 Step -1
            Ports.RemoveChildAt(I - 1)
        Next

        ' The four ports sit at top-centre, bottom-centre, left-middle and right-middle of the
        ' model bounds.
        Dim port1 As New NPort(New PointF(Center.X, ModelBounds.Top)), port2 As New NPort(New PointF(Center.X, ModelBounds.Bottom))
        Dim port3 As New NPort(New PointF(ModelBounds.Left, Center.Y)), port4 As New NPort(New PointF(ModelBounds.Right, Center.Y))
        Ports.AddChild(port1)
        Ports.AddChild(port2)
        Ports.AddChild(port3)
        Ports.AddChild(port4)

        Return myPort
    End Function
    Public Sub New()
        ' Starts as a pentagon. The label created by the base class at index 0 is then swapped for
        ' a NovoLabel registered as the default label, so text edits go to it.
        MyBase.New(New myPGon(New PGonGeometry(5)))
        setports()
        Labels.RemoveChildAt(0)
        _textLabel = New NovoLabel
        _textLabel.Rect = Me.Bounds
        _textLabel.TextStyle = New NTextStyle(mainFrm.Dfont, Color.Black)
        ' When editing ends, DoneEditing restores the display font.
        AddHandler _textLabel.DoneEditing, AddressOf DoneEditing
        Labels.AddChild(_textLabel)
        Labels.DefaultLabelUniqueId = _textLabel.UniqueId
        Style.TextStyle = _textLabel.TextStyle
        AutoUpdateModelBounds = True
        Me.Style.StrokeStyle = New NStrokeStyle(2, mainFrm.pnlColour.FillColour)
        ' With both axes locked, size changes go through myWidth and myHeight, which keep the
        ' shape square.
        Permissions.AllowXResize = False
        Permissions.AllowYResize = False
    End Sub


    Function CanDrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
        Dim StartPoint As Object = PointsQueue.Peek
        ' Clicks on or beyond any edge of the drawing document are rejected.
        If ClickPoint.X <= 0 Then Return False
        If ClickPoint.Y <= 0 Then Return False
        If mainFrm.pnlView.drawDocument.Width <= ClickPoint.X Then Return False
        If mainFrm.pnlView.drawDocument.Height <= ClickPoint.Y Then Return False
        ' Also rejected when the click lines up with the first queued point on either axis, which
        ' would give zero width or height. For example, start (10,10) and click (10,50) returns
        ' False.
        Return Not ((ClickPoint.X - StartPoint.X = 0) Or (ClickPoint.Y - StartPoint.Y = 0))
    End Function
    Function CheckPoint(ByVal StartPoint As System.Drawing.PointF, ByVal objSize As System.Drawing.SizeF, ByVal ClickPoint As System.Drawing.PointF) As System.Drawing.PointF
        Dim resultPoint As System.Drawing.PointF
        ' Chooses the top-left corner whichever way the drag went. Start (100,100), size 40×40 and
        ' click (60,130) give X = 100 − 40 = 60 and Y = 100.
        resultPoint.X = CType(IIf(StartPoint.X < ClickPoint.X, StartPoint.X, StartPoint.X - objSize.Width), Single)
        resultPoint.Y = CType(IIf(StartPoint.Y < ClickPoint.Y, StartPoint.Y, StartPoint.Y - objSize.Height), Single)
        Return resultPoint
    End Function

    Function DrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) Implements IEvbeniaObj.DrawObject
        FillColour = mainFrm.pnlColour.FillColour
        StrokeColour = mainFrm.pnlColour.BorderColour
        ' shiftKey is overwritten to True, so whenever the shape can be drawn, its bounds are a
        ' square.
        shiftKey = True
        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
            Dim firstPoint As System.Drawing.PointF = PointsQueue.Peek
            If shiftKey Then
                ' The square's side is the larger of |dx| and |dy|. Start (10,10) with click
                ' (40,25) gives side 30 and bounds (10,10,30,30).
                Dim objSize As New System.Drawing.SizeF(CType(IIf(Math.Abs(ClickPoint.X - firstPoint.X) > Math.Abs(ClickPoint.Y - firstPoint.Y), Math.Abs(ClickPoint.X - firstPoint.X), Math.Abs(ClickPoint.Y - firstPoint.Y)), Single), CType(IIf(Math.Abs(ClickPoint.X - firstPoint.X) > Math.Abs(ClickPoint.Y - firstPoint.Y), Math.Abs(ClickPoint.X - firstPoint.X), Math.Abs(ClickPoint.Y - firstPoint.Y)), Single))
                Dim resultPoint As System.Drawing.PointF = CheckPoint(PointsQueue.Peek, objSize, ClickPoint), newBounds As New System.Drawing.RectangleF(resultPoint, objSize)

                MyBase.Bounds = newBounds
            Else
                Dim objSize As New System.Drawing.SizeF(Math.Abs(ClickPoint.X - firstPoint.X), Math.Abs(ClickPoint.Y - firstPoint.Y))
                Dim resultPoint As System.Drawing.PointF = CheckPoint(PointsQueue.Peek, objSize, ClickPoint), newBounds As New System.Drawing.RectangleF(resultPoint, objSize)

                MyBase.Bounds = newBounds
            End If
            Return Me
        Else
            ' When the click can't be drawn, the bounds become 1×1 at the shape's StartPoint and
            ' the shape is still returned.
            Dim resultPoint As System.Drawing.PointF = PointsQueue.Peek, objSize As New System.Drawing.SizeF(1, 1), newBounds As New System.Drawing.RectangleF(Me.StartPoint, objSize)
            MyBase.Bounds = newBounds
            Return Me
        End If
    End Function

    Public Sub SetLabelToEdit()
        ' Does nothing when the shape is not inside a drawing document. Otherwise the label gets
        ' the document's resolution before it switches to its edit font.
        If GetDocument Is Nothing Then
            Exit Sub
        End If
        _textLabel.Resolution = GetDocument.Resolution
        _textLabel.SetEditFont()
    End Sub

    Public Sub DoneEditing(ByVal sender As Object)
        If GetDocument Is Nothing Then
            Exit Sub
        End If
        ' Clears the view's edit state, then restores the label's display font.
        mainFrm.pnlView.DrawingView.ResetEdit()
        _textLabel.SetDisplayFont()
    End Sub

    Protected Overrides Function OnBoundsChanging(ByVal newBounds As System.Drawing.RectangleF) As Boolean
        ' The label rectangle follows the new bounds before the change is accepted. Returning True
        ' lets the change go ahead.
        _textLabel.Rect = newBounds
        _textLabel.Invalidate()
        Return True
    End Function
    Public Overrides Function Clone() As Object
        Dim pg As NovoPolygon
        Dim paintInfo As NTextPaintInfo
        pg = DirectCast(MyBase.Clone(), NovoPolygon)
        ' The base clone is kept, but its text is cleared, so the copy starts without text.
        pg.Text = ""
        Return pg
    End Function

    Protected Overrides Sub OnBoundsChanged()
        MyBase.OnBoundsChanged()
        ' _textLabel stays Nothing until the constructor assigns it, so this covers bounds changes
        ' raised before then.
        If _textLabel Is Nothing Then Return
        _textLabel.Rotation = Rotation
    End Sub
End Class
