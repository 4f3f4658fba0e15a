' Defines a rectangle diagram vertex with one editable text label, style properties and sizes
' measured in display units. The constructor replaces the vertex's default label with a NovoLabel
' whose text style is shared with the shape's style. While the user drags, DrawObject is called
' with the current click and a queue whose head is the start point, and it sets Bounds from them;
' OnBoundsChanging then keeps the label's rectangle on the new bounds. The myHeight and myWidth
' getters scale port-to-port distances by _CurrentScaleFactor and cache them in _Height and
' _Width. Area, getHeight and getWidth read those cached values, so they change only after one of
' those getters or setters has run.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports Nevron.Dom
Imports Nevron.Diagram
Imports Nevron.GraphicsCore

<Serializable()> _
Friend Class NovoRectangle
    Inherits NGraphVertex
    Implements IEvbeniaObj
    Dim LastDrawn As NGraphVertex
    ''' <summary>
    ''' Holds the last text given through myText. saveText returns it, and assigning Text directly,
    ''' as Clone does, leaves it unchanged.
    ''' </summary>
    Dim _Text As String
    Dim _LineEndSize As Integer
    ''' <summary>
    ''' Cached display-unit width. It is written only by the myWidth getter and starts at zero.
    ''' </summary>
    Dim _Width As Single
    ''' <summary>
    ''' Cached display-unit height. It is written only by the myHeight getter and starts at zero.
    ''' </summary>
    Dim _Height As Single
    Dim SupportsTrans As Boolean = True
    Dim _AddedToDoc As Boolean = False
    ''' <summary>
    ''' The shape's single label, created in the constructor and registered as the default label.
    ''' </summary>
    Dim _textLabel As NovoLabel
    Dim _Units As String

    ''' <summary>
    ''' Builds a new rectangle, then copies this one's cached sizes through the string size setters.
    ''' It applies the rotation next and restores the exact bounds last. The fill, stroke and text
    ''' styles are cloned so the copy does not share attribute objects with this shape. The label
    ''' rectangle is copied after Bounds because changing Bounds moves the label onto the new
    ''' bounds.
    ''' </summary>
    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone
        Dim pNode As New NovoRectangle()

        pNode.myHeight = Me._Height
        pNode.myWidth = Me._Width
        pNode.Rotation = Me.Rotation
        If Not Me.Bounds.IsEmpty Then
            pNode.Bounds = Me.Bounds
        End If

        pNode.Style.FillStyle = CType(CType(Me.Style.FillStyle, NAttribute).Clone(), NFillStyle)
        pNode.Style.StrokeStyle = CType(CType(Me.Style.StrokeStyle, NAttribute).Clone(), NStrokeStyle)
        pNode.myText = Me._textLabel.Text
        pNode._textLabel.TextStyle = CType(CType(Me.TextLabel.TextStyle, NAttribute).Clone(), NTextStyle)
        pNode._textLabel.Rect = Me._textLabel.Rect
        Return pNode
    End Function
    Public Property Units As String
        Get
            ' A missing unit is set to "mm" on first read and then kept.
            If _Units Is Nothing Then
                _Units = "mm"
            End If
            Return _Units
        End Get
        Set(value As String)
            _Units = value
        End Set
    End Property
    <[Property]("Border Weight", "1,2,3,4,5,6,7,8,9")> _
    <Category("Style"), Description("Set the stroke weight for this Border")> _
    Public Overridable Property Weight() As Integer
        Get
            ' Reading the weight creates a 1-pixel stroke in the colour panel's border colour when
            ' none exists. The value is returned via Convert.ToInt32, which rounds half to even.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
                Style.StrokeStyle.Width = New NLength(1.0F, NGraphicsUnit.Pixel)
            End If

            Return Convert.ToInt32(Style.StrokeStyle.Width.Value)
        End Get
        Set(ByVal Value As Integer)
            ' The stroke width is always replaced with a pixel length, so any width the new stroke
            ' was built with is overwritten.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            End If
            Style.StrokeStyle.Width = New NLength(CSng(Value), NGraphicsUnit.Pixel)
        End Set
    End Property

    Public Overridable Property StrokeColour() As Color
        Get
            ' Both accessors lazily create a 1-pixel stroke, so reading or writing the colour
            ' never meets a missing stroke.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As Color)
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, Value)
            End If

            Style.StrokeStyle.Color = Value

        End Set
    End Property

    <Category("Style"), Description("Set the line type for this Border")> _
    <[Property]("Border Type", "Solid,Dash,Dot,DashDot")> _
    Public Overridable Property LType() As LinePattern
        Get
            ' No null check here, so this relies on a stroke already existing; the constructor
            ' creates one.
            Return Style.StrokeStyle.Pattern
        End Get
        Set(ByVal Value As LinePattern)
            Style.StrokeStyle.Pattern = Value
        End Set
    End Property

    Public Overridable Property FillColour() As Color
        Get
            ' A missing fill is created as solid black before its primary colour is read.
            If Style.FillStyle Is Nothing Then
                Style.FillStyle = New NColorFillStyle(Color.Black)
            End If
            Return Style.FillStyle.GetPrimaryColor()
        End Get
        Set(ByVal Value As Color)
            ' Setting the colour replaces the whole fill style with a solid fill, dropping any
            ' other fill settings.
            Style.FillStyle = New NColorFillStyle(Value)
        End Set
    End Property

    <Category("Style"), Description("Set the Text colour for this Shape")> _
    <[Property]("Text Colour", "Red,Green,White,Black")> _
    Public Overridable Property TextColour() As Color
        Get
            ' When the label's text style has no fill, the style is rebuilt from myFont in black
            ' before the colour is read.
            If TextLabel.TextStyle.FillStyle Is Nothing Then
                TextLabel.TextStyle = New NTextStyle(myFont, Color.Black)
            End If
            Return TextLabel.Colour
        End Get
        Set(ByVal Value As Color)
            TextLabel.Colour = Value
        End Set
    End Property

    Public Overridable ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpRECTANGLE
        End Get
    End Property

    <Category("Location"), Description("Set the top point of this Object"), [Property]("Top", "T")> _
    Public Overridable Property myTop() As Single
        Get
            ' Location is rounded to two decimals for display, and the setter changes only its own
            ' axis.
            Return Math.Round(Location.Y, 2)
        End Get
        Set(ByVal Value As Single)
            Location = New PointF(Location.X, Value)
        End Set
    End Property

    <Category("Location"), Description("Set the left point of this Object"), [Property]("Left", "T")> _
    Public Overridable Property myLeft() As Single
        Get
            Return Math.Round(Location.X, 2)
        End Get
        Set(ByVal Value As Single)
            Location = New PointF(Value, Location.Y)
        End Set
    End Property

    <Category("Location"), Description("Set the Rotation of this Object"), [Property]("Rotation", "T")> _
    Public Overridable Property Rotation() As Single
        Get
            ' Converts the transform's radians to degrees and rounds to two places; for example,
            ' 0.5236 radians reads as 30.
            Rotation = Math.Round(Transform.Rotation * 57.2957795, 2)
        End Get
        Set(ByVal Value As Single)
            If IsNumeric(Value) Then
                ' Rotates by the difference from the current angle about the centre, so the value
                ' is absolute: going from 30 to 45 rotates by 15.
                Transform.Rotate(Value - Rotation, Center)
                StencilTransform(Transform)

                ' Views are refreshed only when the shape belongs to a document.
                If Not Document Is Nothing Then
                    Document.SmartRefreshAllViews()
                End If
            End If
        End Set
    End Property

    <Category("Size"), Description("Set the Height of this Object"), [Property]("Height", "T")> _
    Public Overridable Property myHeight() As String
        Get
            ' Measures between the centres of bounds ports 3 and 1, which follow the rotated
            ' shape, so the height is unaffected by rotation. For example, a length of 50 with a
            ' scale factor of 2 caches 100 and returns "100" followed by the document's unit
            ' abbreviation.
            Dim pLine As New NLine(CType(Ports.Nodes.Item(3), NRotatedBoundsPort).Center, CType(Ports.Nodes.Item(1), NRotatedBoundsPort).Center)
            _Height = Math.Round(pLine.Length * _CurrentScaleFactor, 2)
            Return _Height.ToString & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation.ToString
        End Get
        Set(ByVal Value As String)
            Dim len As Integer = Value.Length
            Dim text As String = Value
            Dim rot As Single = Me.Rotation
            Dim _center As PointF = Me.Center
            ' Trailing characters are cut one at a time until the rest is numeric, so "120mm"
            ' becomes "120". If no leading number exists, the text ends empty and the value is
            ' ignored.
            If Not IsNumeric(Value) Then
                While len > 0
                    text = text.Remove(text.Length() - 1, 1)
                    If IsNumeric(text) Then
                        Exit While
                    End If
                    len -= 1
                End While
            End If
            If Not IsNumeric(text) Then
                Exit Property
            End If
            ' The rotation is undone about the saved centre so Height sets the unrotated size,
            ' then it is reapplied so the angle and centre are kept.
            Transform.Rotate(-rot, _center)
            StencilTransform(Transform)
            ' Converts display units back to world units; with a scale factor of 2, "120mm" gives
            ' a Height of 60.
            Height = Math.Round(CDbl(text), 2) / _CurrentScaleFactor

            Transform.Rotate(rot, _center)
            StencilTransform(Transform)

            ' Reading the property refreshes the cached _Height, which Area and getHeight return.
            Dim X As Object = myHeight

        End Set
    End Property

    <Category("Size"), Description("Set the Width of this Object"), [Property]("Width", "T")> _
    Public Overridable Property myWidth() As String
        Get
            ' Same as the height, but measured between ports 4 and 2.
            Dim pLine As New NLine(CType(Ports.Nodes.Item(4), NRotatedBoundsPort).Center, CType(Ports.Nodes.Item(2), NRotatedBoundsPort).Center)
            _Width = Math.Round(pLine.Length * _CurrentScaleFactor, 2)
            Return _Width.ToString & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation.ToString
        End Get
        Set(ByVal Value As String)
            Dim len As Integer = Value.Length
            Dim text As String = Value
            Dim rot As Single = Me.Rotation
            Dim _center As PointF = Me.Center
            ' Strips trailing characters one at a time until the rest parses as a number, the same
            ' way the height setter does.
            If Not IsNumeric(Value) Then
                While len > 0
                    text = text.Remove(text.Length() - 1, 1)
                    If IsNumeric(text) Then
                        Exit While
                    End If
                    len -= 1
                End While
            End If
            If Not IsNumeric(text) Then Exit Property
            ' The rotation is undone and reapplied around the width change, as for the height.
            Transform.Rotate(-rot, _center)
            StencilTransform(Transform)
            Width = Math.Round(CDbl(text), 2) / _CurrentScaleFactor

            Transform.Rotate(rot, _center)
            StencilTransform(Transform)

            ' Refreshes the cached _Width after the resize.
            Dim X As Object = myWidth
        End Set
    End Property

    <Category("Size"), Description("Area of this Object (read/only)"), [Property]("Area", "")> _
    Public Overridable ReadOnly Property Area() As String
        Get
            ' Multiplies the cached sizes, for example 100 by 60 gives "6000" with the unit
            ' abbreviation and a squared sign. It can lag behind the shape until myWidth and
            ' myHeight have been read.
            Return (Math.Round((_Width * _Height), 2)).ToString & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation.ToString & "²"
        End Get
    End Property


    Friend ReadOnly Property saveText() As String
        Get
            Return _Text
        End Get
    End Property

    <Category("Text"), Description("Set the text of this Object"), [Property]("Text", "T")> _
    Public Overridable Property myText() As String
        Get
            Return Text
        End Get
        Set(ByVal Value As String)
            ' Sets both the vertex text and _Text, so saveText stays in step only through this
            ' setter.
            Text = Value.ToString()
            _Text = Value.ToString()
        End Set
    End Property

    <Category("Text"), Description("Set the font style of the text"), [Property]("Font", "F")> _
    Public Overridable Property myFont() As Font Implements IEvbeniaObj.myFont
        Get
            ' With no text style, a 12-point regular Verdana style is created first.
            If _textLabel.TextStyle Is Nothing Then
                _textLabel.TextStyle = New NTextStyle(New Font("Verdana", 12, FontStyle.Regular, GraphicsUnit.Point))
            End If
            ' Reading the font replaces the label's font with one built from it in points, and keeps
            ' the rest of the text style.
            Dim retFont As Font = New Font(_textLabel.TextStyle.FontStyle.Name, Convert.ToSingle(_textLabel.TextStyle.FontStyle.EmSize.Value), _textLabel.TextStyle.FontStyle.Style, GraphicsUnit.Point)
            ' The label is rewritten in points so its stored size matches the returned font.
            _textLabel.TextStyle.FontStyle = New NFontStyle(retFont.Name, retFont.SizeInPoints, retFont.Style)
            Return retFont
        End Get
        Set(ByVal Value As Font)
            ' Replaces the entire text style, not only its font.
            _textLabel.TextStyle = New NTextStyle(Value)
        End Set
    End Property

    ReadOnly Property GetDocument As NDrawingDocument

        Get
            ' Climbs through root nodes until it reaches an NDrawingDocument, for at most five
            ' more steps, and returns the node where it stopped.
            Dim ctr As Integer = 0
            Dim objJunk As Object = Me.RootNode()

            While Not (TypeOf objJunk Is NDrawingDocument) And ctr < 5
                objJunk = objJunk.rootnode
                ctr = ctr + 1
            End While

            Return objJunk
        End Get
    End Property
    Public Property TextLabel() As NovoLabel
        Get
            Return _textLabel
        End Get
        Set(value As NovoLabel)
            _textLabel = value
        End Set
    End Property

    ''' <summary>
    ''' Always True, because SupportsTrans is never changed here.
    ''' </summary>
    ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property
    ReadOnly Property getHeight As Single
        Get
            Return _Height
        End Get
    End Property
    ReadOnly Property getWidth As Single
        Get
            Return _Width
        End Get
    End Property
    Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal value As Boolean)
            _AddedToDoc = value
        End Set
    End Property
    ''' <summary>
    ''' Marks the shape as added before adding it as a child of the layer, and always reports
    ''' success.
    ''' </summary>
    Public Overridable Function AddToDocument(ByRef aDoc As NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        _AddedToDoc = True
        aDoc.AddChild(Me)
        Return True
    End Function

    Sub New()
        ' Starts from the predefined 2D rectangle shape.
        MyBase.New(PredefinedShape2D.Rectangle2D)

        TranslateDestinationVertices = False
        ' Removes the default label at index 0 so the NovoLabel added below is the only label and
        ' the default one.
        Labels.RemoveChildAt(0)

        _textLabel = New NovoLabel()
        _textLabel.Rect = Me.Bounds
        _textLabel.TextStyle = New NTextStyle(mainFrm.Dfont, Color.Black)
        ' When the label finishes editing, DoneEditing restores its display font.
        AddHandler _textLabel.DoneEditing, AddressOf Me.DoneEditing
        Labels.AddChild(_textLabel)
        Labels.DefaultLabelUniqueId = _textLabel.UniqueId
        ' The shape's text style and the label's text style are the same object.
        Style.TextStyle = _textLabel.TextStyle
        ' The stroke is created with width 2, then its width is set to 1 pixel.
        Style.StrokeStyle = New NStrokeStyle(2, mainFrm.pnlColour.BorderColour)
        Style.StrokeStyle.Width = New NLength(1.0F, NGraphicsUnit.Pixel)
        _textLabel.AnchorUniqueId = Me.UniqueId
        Labels.DefaultLabelUniqueId = _textLabel.UniqueId

    End Sub

    ''' <summary>
    ''' The start point is peeked, not dequeued. The result is False when the click shares an X or Y
    ''' with it, such as a start of (10,10) and a click of (10,40), which would make a rectangle
    ''' with no width or height.
    ''' </summary>
    Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As System.Collections.Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
        Dim sPoint As Object = PointsQueue.Peek 'StartPoint
        Return Not ((ClickPoint.X - sPoint.X = 0) Or (ClickPoint.Y - sPoint.Y = 0))
    End Function
    ''' <summary>
    ''' Finds the top-left corner for a square of the given size. Each coordinate moves back by the
    ''' size when the click lies before the start on that axis. For example, a start of (50,50), a
    ''' click of (20,70) and a size of 30 give (20,50).
    ''' </summary>
    Function CheckPoint(ByVal StartPoint As PointF, ByVal objSize As SizeF, ByVal ClickPoint As PointF) As PointF
        Dim newPoint As PointF
        newPoint.X = IIf(StartPoint.X < ClickPoint.X, StartPoint.X, StartPoint.X - objSize.Width)
        newPoint.Y = IIf(StartPoint.Y < ClickPoint.Y, StartPoint.Y, StartPoint.Y - objSize.Height)
        Return newPoint
    End Function

    Overridable Function DrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object Implements IEvbeniaObj.DrawObject

        ' The colour panel's fill and border colours are applied again on every call during the
        ' drag.
        FillColour = mainFrm.pnlColour.FillColour
        StrokeColour = mainFrm.pnlColour.BorderColour

        Dim objSize As SizeF
        Dim objPoint As PointF
        Dim bounds As RectangleF

        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
            Dim StartPoint As PointF

            StartPoint = PointsQueue.Peek()

            If shiftKey Then
                ' With Shift held, the side is the larger absolute drag distance. A start of (0,0)
                ' and a click of (30,-10) give a 30 by 30 square whose corner CheckPoint places at
                ' (0,-30).
                Dim templateSize As New SizeF(IIf(Math.Abs(ClickPoint.X - StartPoint.X) > Math.Abs(ClickPoint.Y - StartPoint.Y), Math.Abs(ClickPoint.X - StartPoint.X), Math.Abs(ClickPoint.Y - StartPoint.Y)), IIf(Math.Abs(ClickPoint.X - StartPoint.X) > Math.Abs(ClickPoint.Y - StartPoint.Y), Math.Abs(ClickPoint.X - StartPoint.X), Math.Abs(ClickPoint.Y - StartPoint.Y)))
                objSize = templateSize
                objPoint = CheckPoint(PointsQueue.Peek(), objSize, ClickPoint)
            Else

                ' Without Shift, the size is the signed difference from the start, with the origin
                ' left at the start point.
                Dim templateSize As New SizeF(ClickPoint.X - StartPoint.X, ClickPoint.Y - StartPoint.Y)
                objSize = templateSize
                objPoint = StartPoint
            End If

            bounds = New RectangleF(objPoint, objSize)
            ' Setting Bounds goes through OnBoundsChanging, so the label follows the shape.
            MyBase.Bounds = bounds
            Return Me
        Else
            Dim EndPoint As PointF
            EndPoint = PointsQueue.Peek()
            objPoint = EndPoint
            ' A drag too thin to draw gives a 1 × 1 rectangle at the start point.
            Dim templateSize As SizeF = New SizeF(1, 1)
            objSize = templateSize
            bounds = New RectangleF(objPoint, objSize)
            MyBase.Bounds = bounds
            Return Me
        End If

    End Function

    Public Overrides Sub Invalidate()
        MyBase.Invalidate()
    End Sub

    ''' <summary>
    ''' These overrides only pass through to the base behaviour.
    ''' </summary>
    Protected Overrides Function OnPropertyChanging(ByVal propertyName As String, ByVal newValue As Object) As Boolean
        Return MyBase.OnPropertyChanging(propertyName, newValue)
    End Function

    Protected Overrides Function OnTransformChanging(ByVal newTransform As NTransform) As Boolean
        Return MyBase.OnTransformChanging(newTransform)
    End Function


    Protected Overrides Function OnTransformInContainerChanging(ByVal newTransformInContainer As TransformInContainer) As Boolean
        Return MyBase.OnTransformInContainerChanging(newTransformInContainer)
    End Function

    Protected Overrides Function OnTransformChildrenChanging( _
    ByVal newTransformChildren As TransformChildren) As Boolean
        Return MyBase.OnTransformChildrenChanging(newTransformChildren)
    End Function
    Protected Overrides Function OnBoundsChanging(ByVal newBounds As RectangleF) As Boolean
        ' Moves and repaints the label to the proposed bounds before the base decides on the
        ' change.
        _textLabel.Rect = newBounds
        _textLabel.Invalidate()
        Return MyBase.OnBoundsChanging(newBounds)
    End Function

    Sub SetLabelToEdit()
        ' Does nothing unless a drawing document is found. Otherwise it copies the document's
        ' resolution to the label and switches to the edit font.
        If GetDocument Is Nothing = False Then
            _textLabel.Resolution = GetDocument.Resolution
            _textLabel.SetEditFont()
        End If

    End Sub
    Sub DoneEditing(ByVal sender As Object)
        ' Resets editing in the main view and switches the label back to its display font, only
        ' when the shape is in a document.
        If Not GetDocument Is Nothing Then
            mainFrm.pnlView.DrawingView.ResetEdit()
            _textLabel.SetDisplayFont()

        End If

    End Sub

    Public Overrides Function Clone() As Object

        Dim textPi As NTextPaintInfo
        textPi = New NTextPaintInfo
        ' We set the text to empty, so that we get the clone with no text
        Dim pClone As NovoRectangle
        ' The base clone must return a NovoRectangle, otherwise DirectCast throws.
        pClone = DirectCast(MyBase.Clone(), NovoRectangle)
        pClone.Text = ""

        Return pClone

    End Function

    Protected Overrides Sub OnBoundsChanged()
        MyBase.OnBoundsChanged()
        ' After a bounds change, the label takes the shape's rotation. The check skips this when
        ' no label is assigned.
        If TextLabel Is Nothing Then Exit Sub
        TextLabel.Rotation = Rotation

    End Sub

End Class
