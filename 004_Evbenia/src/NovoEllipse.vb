' An ellipse vertex for the drawing surface that carries one editable text label and exposes its
' stroke, fill, text, position, size and rotation as property-grid entries. CanDrawObject and
' DrawObject create the shape: they take the start point from the head of a points queue, use the
' pointer position as the opposite corner to set the bounds, and square the result when Shift is
' held. The size setters accept text with a trailing unit and keep only its numeric prefix. They
' undo the rotation, resize through _CurrentScaleFactor, then rotate back. The private label
' _textLabel is shared by the text, colour and font properties, and the bounds overrides keep it
' aligned with the shape.
Imports Nevron
Imports Nevron.Dom
Imports Nevron.Data
Imports Nevron.Diagram
Imports Nevron.Drawing
Imports Nevron.Graphics
Imports Nevron.GraphicsCore
Imports Nevron.Symbology.GraphicsEx
Imports Nevron.Symbology
Imports Evbenia.mdGlobals

''' <summary>
''' Derives from NGraphVertex, built with the predefined ellipse shape by the parameterless
''' constructor; members marked Implements below satisfy IEvbeniaObj.
''' </summary>
<Serializable()> Friend Class NovoEllipse
    Inherits NGraphVertex
    Implements IEvbeniaObj
    Private LastDrawn As NGraphVertex
    ''' <summary>
    ''' Read only as the arrowhead size in the parameterless constructor; nothing in this class
    ''' assigns it, so that size is 0 by 0.
    ''' </summary>
    Private _LineEndSize As Integer
    ''' <summary>
    ''' Returned by SupportsTransparency and not changed anywhere in this class.
    ''' </summary>
    Private SupportsTrans As Boolean = True
    ''' <summary>
    ''' Set by AddToDocument and through IsInDocument; it only records the call and is not checked
    ''' against the layer.
    ''' </summary>
    Private _AddedToDoc As Boolean = False

    Private _Text As String
    ''' <summary>
    ''' Unscaled lengths cached by the myHeight and myWidth getters; they stay 0 until a getter
    ''' runs, and NovoClone passes them to the copy's size setters.
    ''' </summary>
    Private _Height As Single
    Private _Width As Single
    ''' <summary>
    ''' The single label the constructors put in Labels and mark as the default label, after
    ''' removing the base shape's first label.
    ''' </summary>
    Dim _textLabel As NovoLabel
    <[Property]("Border Weight", "1,2,3,4,5,6,7,8,9"), System.ComponentModel.Category("Style"), System.ComponentModel.Description("Set the stroke weight for this Border")> _
    Public Property Weight() As Integer
        Get
            ' Creates a 1-wide stroke in the panel's border colour on first read, so a shape
            ' without a stroke style still reports a weight.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return Style.StrokeStyle.Width.Value
        End Get
        Set(ByVal Value As Integer)
            If Style.StrokeStyle Is Nothing Then
                ' When no stroke exists it is created with the new width; the width is then
                ' assigned again in either case.
                Style.StrokeStyle = New NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            End If
            Style.StrokeStyle.Width = New NLength(Value)
        End Set
    End Property
    Public Property StrokeColour() As Drawing.Color
        Get
            If Style.StrokeStyle Is Nothing Then
                ' Same on-demand stroke creation as Weight, so reading the colour can add a stroke
                ' style.
                Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As Drawing.Color)
            If Style.StrokeStyle Is Nothing Then
                ' A missing stroke is created width 1 in the requested colour before the colour is
                ' assigned.
                Style.StrokeStyle = New NStrokeStyle(1, Value)
            End If
            Style.StrokeStyle.Color = Value
        End Set
    End Property
    <System.ComponentModel.Category("Style"), System.ComponentModel.Description("Set the line type for this Border"), [Property]("Border Type", "Solid,Dash,Dot,DashDot")> _
    Public Property LType() As LinePattern
        Get
            Return Me.Style.StrokeStyle.Pattern
        End Get
        Set(ByVal Value As LinePattern)
            Me.Style.StrokeStyle.Pattern = Value
        End Set
    End Property
    ''' <summary>
    ''' Colour of the Fill for this Shape
    ''' </summary>
    Public Property FillColour() As Drawing.Color
        Get
            If Style.FillStyle Is Nothing Then
                Style.FillStyle = New NColorFillStyle(Drawing.Color.Black)
            End If
            Return Style.FillStyle.GetPrimaryColor
        End Get
        Set(ByVal Value As Drawing.Color)
            ' Replaces the whole fill style with a solid fill, so any other kind of fill is
            ' dropped.
            Style.FillStyle = New NColorFillStyle(Value)
        End Set
    End Property
    <System.ComponentModel.Description("Set the Text colour for this Shape"), System.ComponentModel.Category("Style"), _
    [Property]("Text Colour", "Red,Green,White,Black")> _
    Public Overridable Property TextColour() As Drawing.Color
        Get
            ' Rebuilds the label's text style in black with the current font when it has no fill;
            ' myFont reads the old style before the assignment replaces it.
            If _textLabel.TextStyle.FillStyle Is Nothing Then
                _textLabel.TextStyle = New NTextStyle(myFont, Drawing.Color.Black)
            End If
            Return _textLabel.Colour
        End Get
        Set(ByVal Value As Drawing.Color)
            _textLabel.Colour = Value
        End Set
    End Property
    ''' <summary>
    '''  Return the Shape I am representing
    '''  Part of IEvbeNiaObj 
    ''' </summary>
    ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpELLIPSE
        End Get
    End Property
    ''' <summary>
    ''' Set the top point of this Object (Proxy for Location)
    ''' </summary>
    <System.ComponentModel.Description("Set the top point of this Object"), [Property]("Top", "T"), System.ComponentModel.Category("Location")> _
    Public Property myTop() As Single
        Get
            ' Rounded to two decimals for display; the setter keeps X and changes only Y.
            Return System.Math.Round(Me.Location.Y, 2)
        End Get
        Set(ByVal Value As Single)
            Me.Location = New PointF(Me.Location.X, Value)
        End Set
    End Property
    ''' <summary>
    ''' Set the left point of this Object (Proxy for Location)
    ''' </summary>
    <System.ComponentModel.Description("Set the left point of this Object"), System.ComponentModel.Category("Location"), _
    [Property]("Left", "T")> _
    Public Property myLeft() As Single
        Get
            Return System.Math.Round(Me.Location.X, 2)
        End Get
        Set(ByVal Value As Single)
            Me.Location = New PointF(Value, Me.Location.Y)
        End Set
    End Property
    ''' <summary>
    ''' Set the Rotation of this Object
    ''' </summary>
    <System.ComponentModel.Description("Set the Rotation of this Object"), [Property]("Rotation", "T"), System.ComponentModel.Category("Location")> _
    Public Property Rotation() As Single
        Get
            ' Transform.Rotation is in radians and 57.2957795 is 180/π, so 1.5708 radians reads as
            ' 90 degrees.
            Dim degrees As Single = System.Math.Round(Transform.Rotation * 57.2957795, 2)
            Return degrees
        End Get
        Set(ByVal Value As Single)
            If (IsNumeric(Value) = True) Then
                ' Rotates by the difference from the current angle about the centre, so asking for
                ' 90 while at 30 rotates by 60, then passes the updated transform to
                ' StencilTransform.
                Transform.Rotate(Value - Rotation, Me.Center)
                StencilTransform(Transform)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set the Height of this Object
    ''' </summary>
    <System.ComponentModel.Description("Set the Height of this Object"), [Property]("Height", "T"), System.ComponentModel.Category("Size")> _
    Public Property myHeight() As String
        Get
            ' Height is the distance between the centres of port nodes 3 and 1, so it follows the
            ' shape's own axis when rotated; a length of 40 at scale factor 0.5 returns "20" plus
            ' the unit abbreviation.
            Dim l1 As NLine = New NLine(CType(Ports.Nodes(3), NRotatedBoundsPort).Center, CType(Ports.Nodes(1), NRotatedBoundsPort).Center)
            _Height = Math.Round(l1.Length, 2)
            Return System.Math.Round(l1.Length * _CurrentScaleFactor, 2).ToString & mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit.Abbreviation
        End Get
        Set(ByVal Value As String)
            Dim l As Integer = Value.Length
            Dim trimmed As String = Value
            ' Angle and centre are captured before any change, so the rotation can be undone and
            ' redone about the same point.
            Dim rot As Single = Rotation
            Dim centre As PointF = Center
            ' Strips trailing characters one at a time until the rest parses, so "12.5cm" becomes
            ' "12.5". An empty or wholly non-numeric value ends as "" and is ignored.
            If Not IsNumeric(Value) Then
                While (l > 0)
                    trimmed = trimmed.Remove(trimmed.Length - 1, 1)
                    If IsNumeric(trimmed) Then
                        Exit While
                    End If
                    l = l - 1
                End While
            End If
            If Not IsNumeric(trimmed) Then Exit Property
            ' The shape is turned back to zero rotation before Height is set, so the new height
            ' lies along its own axis, and is then rotated back.
            Transform.Rotate(-rot, centre)
            StencilTransform(Transform)
            ' Input is in display units: "12.5cm" at scale factor 0.5 sets Height to 25.
            Me.Height = (Math.Round(CDbl(trimmed), 2) / _CurrentScaleFactor)
            Transform.Rotate(rot, centre)
            StencilTransform(Transform)
            ' Reading the getter refreshes the cached _Height after the resize.
            Dim x As Object = myHeight
        End Set
    End Property
    ''' <summary>
    ''' Set the Width of this Object
    ''' </summary>
    <System.ComponentModel.Description("Set the Width of this Object"), [Property]("Width", "T"), System.ComponentModel.Category("Size")> _
    Public Property myWidth() As String
        Get
            ' Width is measured the same way between the centres of port nodes 4 and 2.
            Dim l2 As NLine = New NLine(CType(Ports.Nodes(4), NRotatedBoundsPort).Center, CType(Ports.Nodes(2), NRotatedBoundsPort).Center)
            _Width = Math.Round(l2.Length, 2)
            Return System.Math.Round(l2.Length * _CurrentScaleFactor, 2).ToString & mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit.Abbreviation
        End Get
        Set(ByVal Value As String)
            Dim l As Integer = Value.Length
            Dim trimmed As String = Value
            Dim rot As Single = Rotation
            Dim centre As PointF = Center
            ' Same trimming as the height setter: "30mm" loses one "m" per pass and stops at "30".
            If Not IsNumeric(Value) Then
                While (l > 0)
                    trimmed = trimmed.Remove(trimmed.Length - 1, 1)
                    If IsNumeric(trimmed) Then
                        Exit While
                    End If
                    l = l - 1
                End While
            End If
            If Not IsNumeric(trimmed) Then Exit Property
            ' Unrotate, resize and rotate back in the same order as the height setter, for the
            ' same reason.
            Transform.Rotate(-rot, centre)
            StencilTransform(Transform)
            Me.Width = (Math.Round(CDbl(trimmed), 2) / _CurrentScaleFactor)
            Transform.Rotate(rot, centre)
            StencilTransform(Transform)
            ' Reading the getter refreshes the cached _Width.
            Dim x As Object = myWidth
        End Set
    End Property
    ''' <summary>
    ''' Area of this Object
    ''' </summary>
    <System.ComponentModel.Description("Area of this Object (read/only)"), [Property]("Area", ""), System.ComponentModel.Category("Size")> _
    Public ReadOnly Property Area() As String
        Get
            ' Ellipse area π·(W/2)·(H/2) times the squared scale factor: W 20 and H 10 at scale
            ' factor 1 give 157.08 plus the squared unit.
            Return CStr(System.Math.Round(3.14159 * (Width / 2 * (Height / 2)) * _CurrentScaleFactor ^ 2, 2)) & mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit.Abbreviation & "²"
        End Get
    End Property
    ''' <summary>
    ''' Circumference of this Object
    ''' </summary>
    <System.ComponentModel.Description("Circumference of this Object (read/only)"), [Property]("Circumference", ""), System.ComponentModel.Category("Size")> _
    Public ReadOnly Property Circumference() As Double
        Get
            ' 2π·√((a² + b²) / 2) over the half axes: a 10 x 10 circle at scale factor 1 gives 31.42.
            Return System.Math.Round(6.28318 * System.Math.Sqrt((Math.Pow(Width / 2, 2) + Math.Pow(Height / 2, 2)) / 2) * _CurrentScaleFactor, 2)
        End Get
    End Property

    ''' <summary>
    ''' Returns _Text as last set through myText; text changed by other means does not reach this
    ''' value.
    ''' </summary>
    Friend ReadOnly Property saveText() As String
        Get
            Return _Text
        End Get
    End Property
    ''' <summary>
    ''' Set the text of this Object
    ''' </summary>
    <[Property]("Text", "T"), System.ComponentModel.Category("Text"), System.ComponentModel.Description("Set the text of this Object")> _
     Public Property myText() As String
        Get
            Return Text
        End Get
        Set(ByVal Value As String)
            ' The value is written to both Text, which the base shape shows, and _Text, which
            ' saveText returns.
            Text = Value.ToString
            _Text = Value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Font for the Text of this Object
    ''' </summary>
    <System.ComponentModel.Category("Text"), System.ComponentModel.Description("Set the font style of the text"), [Property]("Font", "F")> _
    Public Property myFont() As Font Implements IEvbeniaObj.myFont
        Get

            If _textLabel.TextStyle Is Nothing Then
                ' Falls back to Verdana 12 point when the label has no text style.
                _textLabel.TextStyle = New NTextStyle(New Font("Verdana", 12, FontStyle.Regular, GraphicsUnit.Point))
            End If
            ' Every read rebuilds the font in points and replaces the label's font with it, keeping
            ' the rest of the text style.
            Dim mFont As New Font(_textLabel.TextStyle.FontStyle.Name, _textLabel.TextStyle.FontStyle.EmSize.Value, _
                                  _textLabel.TextStyle.FontStyle.Style, GraphicsUnit.Point)
            _textLabel.TextStyle.FontStyle = New NFontStyle(mFont.Name, mFont.SizeInPoints, mFont.Style)
            Return mFont
        End Get
        Set(ByVal Value As Font)
            ' Replaces the label's entire text style, not just its font.
            _textLabel.TextStyle = New NTextStyle(Value)
        End Set
    End Property

    ReadOnly Property GetDocument() As NDrawingDocument
        Get
            ' Climbs RootNode links up to five more times until it reaches an NDrawingDocument;
            ' the callers here test the result against Nothing.
            Dim o As Object = RootNode
            Dim i As Integer = 0
            While Not (TypeOf o Is NDrawingDocument) And (i < 5)
                o = o.rootnode
                i = i + 1
            End While
            Return o
        End Get
    End Property
    ''' <summary>
    ''' Return a clone of the object (copy)
    ''' Part of IEvbeNiaObj 
    ''' </summary>
    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone
        ' Builds a fresh ellipse through the parameterless constructor, then copies size,
        ' rotation, bounds, styles and label state onto it.
        Dim R As New NovoEllipse
        R.myHeight = _Height
        R.myWidth = _Width
        R.Rotation = Rotation
        ' Bounds are assigned after the size and rotation setters, so the copy ends with the
        ' source's bounds rectangle.
        R.Bounds = Me.Bounds
        R.Style.FillStyle = Me.Style.FillStyle.Clone
        R.Style.StrokeStyle = Me.Style.StrokeStyle.Clone
        R.myText = _textLabel.Text
        R._textLabel.TextStyle = _textLabel.TextStyle.Clone
        R._textLabel.Rect = _textLabel.Rect
        Return R
    End Function
    ''' <summary>
    ''' Does the Objet allow transparency
    ''' Part of IEvbeNiaObj 
    ''' </summary>
    ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            Return Me.SupportsTrans
        End Get
    End Property

    ''' <summary>
    ''' Is this object in the drawing document
    ''' Part of IEvbeNiaObj 
    ''' </summary>
    Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal newval As Boolean)
            _AddedToDoc = newval
        End Set
    End Property

    ''' <summary>
    ''' Add the Shape to the Document
    ''' Part of IEvbeNiaObj 
    ''' </summary>
    Public Function AddToDocument(ByRef aDoc As NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        ' The flag is set before the child is added, and the function returns True in every case.
        _AddedToDoc = True
        aDoc.AddChild(Me)
        Return True

    End Function
    ''' <summary>
    ''' Create a New Ellipse
    ''' </summary>
    Public Sub New(ByVal rec As RectangleF)
        ' The chained constructor has already installed a label; the first label is removed here
        ' and a new one built for these bounds takes its place.
        Me.New()
        Labels.RemoveChildAt(0)
        ' A zero side becomes 1, so a 0 by 40 rectangle is stored as 1 by 40.
        If rec.Height = 0 Then rec.Height = 1
        If rec.Width = 0 Then rec.Width = 1
        Me.Bounds = rec
        _textLabel = New NovoLabel
        _textLabel.Rect = Bounds
        ' The label shares the shape's text style, which the parameterless constructor set to a
        ' style in the default font.
        _textLabel.TextStyle = Style.TextStyle
        AddHandler _textLabel.DoneEditing, AddressOf DoneEditing
        Labels.AddChild(_textLabel)
        ' Marks the new label as the shape's default label.
        Labels.DefaultLabelUniqueId = _textLabel.UniqueId
    End Sub
    Public Sub New()
        MyBase.New(PredefinedShape2D.Ellipse)
        ' Removes the label the base ellipse comes with, so _textLabel is the only label added
        ' here.
        Labels.RemoveChildAt(0)
        _textLabel = New NovoLabel
        _textLabel.Rect = Bounds
        _textLabel.TextStyle = New NTextStyle(mainFrm.Dfont, Drawing.Color.Black)
        AddHandler _textLabel.DoneEditing, AddressOf DoneEditing
        Labels.AddChild(_textLabel)
        Labels.DefaultLabelUniqueId = _textLabel.UniqueId
        _textLabel.TextStyle = New NTextStyle(mainFrm.Dfont, Drawing.Color.Black)
        ' Shape and label refer to the same text style object.
        Style.TextStyle = _textLabel.TextStyle
        AutoUpdateModelBounds = True
        ' New ellipses start with a width-2 stroke in the panel's border colour.
        Style.StrokeStyle = New NStrokeStyle(2, mainFrm.pnlColour.BorderColour)
        ' Both arrowheads are given shape None, so nothing is drawn at the ends; they share the
        ' shape's stroke style object.
        Style.StartArrowheadStyle = New NArrowheadStyle()
        Style.EndArrowheadStyle = New NArrowheadStyle()
        Style.StartArrowheadStyle.Shape = ArrowheadShape.None
        Style.EndArrowheadStyle.Shape = ArrowheadShape.None
        Style.StartArrowheadStyle.StrokeStyle = Style.StrokeStyle
        Style.EndArrowheadStyle.StrokeStyle = Style.StrokeStyle
        Style.StartArrowheadStyle.StrokeStyle = Style.StrokeStyle
        Style.EndArrowheadStyle.StrokeStyle = Style.StrokeStyle
        Style.StartArrowheadStyle.FillStyle = New NColorFillStyle(mainFrm.pnlColour.FillColour)
        Style.EndArrowheadStyle.FillStyle = New NColorFillStyle(mainFrm.pnlColour.FillColour)
        Style.StartArrowheadStyle.Size = New NSize(_LineEndSize, _LineEndSize)
        Style.EndArrowheadStyle.Size = New NSize(_LineEndSize, _LineEndSize)
    End Sub
    ''' <summary>
    ''' Can the object be drawn at this point of the document
    ''' Part of IEvbeNiaObj 
    ''' </summary>
    Public Function CanDrawObject(ByVal ClickPoint As Drawing.PointF, ByVal PointsQueue As Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
        ' Peek reads the start point without removing it, so the queue must hold at least one
        ' point; Queue.Peek throws on an empty queue.
        Dim StartingPoint As Object = PointsQueue.Peek
        ' Clicks on or beyond any document edge are refused, for example X equal to 0 or to the
        ' document width.
        If ClickPoint.X <= 0 Then Return False
        If ClickPoint.Y <= 0 Then Return False
        If mainFrm.pnlView.drawDocument.Width <= ClickPoint.X Then Return False
        If mainFrm.pnlView.drawDocument.Height <= ClickPoint.Y Then Return False

        ' A drag with no horizontal or no vertical extent is refused, so a point with the same X
        ' as the start returns False.
        Return Not (ClickPoint.X - StartingPoint.X = 0 Or ClickPoint.Y - StartingPoint.Y = 0)

    End Function
    ''' <summary>
    ''' Noting so we can stop it for being left as the ToolbarOjbect Selected
    ''' </summary>
    Public Function DrawObject(ByVal ClickPoint As Drawing.PointF, ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object Implements IEvbeniaObj.DrawObject
        ' Panel colours are applied before either branch, so even a refused draw takes the current
        ' colours.
        FillColour = mainFrm.pnlColour.FillColour
        StrokeColour = mainFrm.pnlColour.BorderColour
        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
            Dim StartPoint As PointF = PointsQueue.Peek

            Dim SizeObj As SizeF
            Dim newSize As SizeF
            Dim ChangedStartPoint As PointF
            If shiftKey = True Then
                ' With Shift held the ellipse is a circle: the side is the absolute value of
                ' whichever delta is larger in size. Dragging dx 30, dy -50 gives a side of 50.
                SizeObj = New SizeF(IIf(Math.Abs(ClickPoint.X - StartPoint.X) > Math.Abs(ClickPoint.Y - StartPoint.Y), Math.Abs(ClickPoint.X - StartPoint.X), Math.Abs(ClickPoint.Y - StartPoint.Y)), _
                    IIf(Math.Abs(ClickPoint.X - StartPoint.X) > Math.Abs(ClickPoint.Y - StartPoint.Y), Math.Abs(ClickPoint.X - StartPoint.X), Math.Abs(ClickPoint.Y - StartPoint.Y)))
                newSize = SizeObj
                ' CheckPoint moves the origin so the square grows toward the pointer in any drag
                ' direction.
                ChangedStartPoint = CheckPoint(PointsQueue.Peek, newSize, ClickPoint)
            Else
                ' Without Shift the size is the raw delta and the origin stays at the start point;
                ' a start of (50,50) and a click at (20,80) gives a width of -30.
                SizeObj = New SizeF(ClickPoint.X - StartPoint.X, ClickPoint.Y - StartPoint.Y)
                newSize = SizeObj
                ChangedStartPoint = StartPoint
            End If

            Dim rect As RectangleF = New RectangleF(ChangedStartPoint, newSize)

            MyBase.Bounds = rect
            Return Me
        Else
            ' ChangedStartPoint is never assigned in this branch, so the placeholder bounds are a
            ' 1 by 1 box at (0,0).
            Dim StartPoint As PointF = PointsQueue.Peek
            Dim ChangedStartPoint As PointF

            Dim SizeObj As New SizeF(1, 1)
            Dim newSize As SizeF = SizeObj
            Dim rect As RectangleF = New RectangleF(ChangedStartPoint, newSize)

            MyBase.Bounds = rect

            Return Me
        End If
    End Function
    ''' <summary>
    ''' Make BB follow ClickPoint
    ''' </summary>
    Function CheckPoint(ByVal StartPoint As PointF, ByVal objSize As SizeF, ByVal ClickPoint As PointF) As PointF
        Dim chPoint As PointF
        ' When the start point is not left of the pointer, the origin moves left by the width. The
        ' same rule applies on Y.
        chPoint.X = CType(IIf((StartPoint.X < ClickPoint.X), StartPoint.X, StartPoint.X - objSize.Width), Single)
        ' Worked case: start (100,100), click (70,130), size 30 gives an origin of (70,100).
        chPoint.Y = CType(IIf((StartPoint.Y < ClickPoint.Y), StartPoint.Y, StartPoint.Y - objSize.Height), Single)

        Return chPoint
    End Function

    ''' <summary>
    ''' Copies the document's resolution to the label before switching it to its edit font, then
    ''' refreshes every view of Document.
    ''' </summary>
    Public Sub SetLabelToEdit()
        If GetDocument IsNot Nothing Then
            _textLabel.Resolution = GetDocument.Resolution
            _textLabel.SetEditFont()
            Document.RefreshAllViews()
        End If
    End Sub

    ''' <summary>
    ''' Handler attached to the label's DoneEditing event in both constructors; it clears the view's
    ''' edit state and restores the display font.
    ''' </summary>
    Sub DoneEditing(ByVal sender As Object)
        If GetDocument IsNot Nothing Then
            mainFrm.pnlView.DrawingView.ResetEdit()
            _textLabel.SetDisplayFont()
        End If
    End Sub

    Protected Overrides Function OnBoundsChanging(ByVal newBounds As System.Drawing.RectangleF) As Boolean
        ' The label's rectangle follows the proposed bounds before the base decides, and the
        ' base's answer is returned unchanged.
        _textLabel.Rect = newBounds
        _textLabel.Invalidate()

        Return MyBase.OnBoundsChanging(newBounds)
    End Function

    Public Overrides Function Clone() As Object
        ' Unlike NovoClone, this copy has its Text cleared.
        Dim shape As NovoEllipse = CType(MyBase.Clone, NovoEllipse)
        shape.Text = ""
        Return shape
    End Function
    Protected Overrides Sub OnBoundsChanged()
        MyBase.OnBoundsChanged()
        ' Guards calls that arrive before a constructor has assigned _textLabel.
        If _textLabel Is Nothing Then Exit Sub
        ' Keeps the label's rotation equal to the shape's rotation in degrees after each bounds
        ' change.
        _textLabel.Rotation = Rotation
    End Sub
End Class
