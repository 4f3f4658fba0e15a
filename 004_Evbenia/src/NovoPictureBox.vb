' Implements a rectangular diagram vertex that shows a picture, plus a dashed marquee rectangle
' whose style properties are blanked out. The picture box keeps the unrotated bitmap in _OrigBmp
' and, whenever the bitmap, the rotation or the bounds change, SetImageRotation renders it to the
' current side lengths, counter-rotates it and installs the result as a centred image fill.
' Interactive drawing needs AddToDocument first, because DrawObject only acts once _AddedToDoc is
' set; each later call sizes the bounds from the queued first point to the pointer. Size, position
' and rotation properties convert between shape coordinates and displayed values through
' _CurrentScaleFactor, degrees and two-decimal rounding.
#Region "Imports"

Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

#End Region

#Region "NovoPictureBox Class"
<Serializable()> _
Class NovoPictureBox
    Inherits NGraphVertex
    Implements IEvbeniaObj

    Private LastDrawn As Nevron.Diagram.NGraphVertex
    Private _Text As String
    Private _FileName As String
    ''' <summary>
    ''' Assigned nowhere in this class.
    ''' </summary>
    Private _LineEndSize As Integer
    ''' <summary>
    ''' Caches for the last displayed width and height, refreshed only when myWidth or myHeight is
    ''' read; getWidth and getHeight return these cached values.
    ''' </summary>
    Private _width As Single
    Private _height As Single
    ''' <summary>
    ''' Stays True, so SupportsTransparency always reports True.
    ''' </summary>
    Private SupportsTrans As Boolean = True
    ''' <summary>
    ''' Gate for DrawObject: it is set by AddToDocument or IsInDocument, and until then DrawObject
    ''' does nothing and returns Nothing.
    ''' </summary>
    Private _AddedToDoc As Boolean = False
    Private _textLabel As NovoLabel
    ''' <summary>
    ''' Unrotated source image; SetImageRotation always renders from this, never from the current
    ''' fill, so repeated rotations start from the original image.
    ''' </summary>
    Private _OrigBmp As Bitmap
    Private _Units As String

#Region "Properties"

    <Category("Image"), _
    [Property]("Picture", "1,2,3,4,5,6,7,8,9"), _
    Description("Picture")> _
    Public Property OrigBmp() As Bitmap
        Get
            Return _OrigBmp
        End Get
        Set(ByVal Value As Bitmap)
            ' Setting a new bitmap regenerates the rotated fill at once, but only if the fill is
            ' already an image fill.
            _OrigBmp = Value
            SetImageRotation()
        End Set
    End Property

    Public Property Units() As String
        Get
            ' Defaults to "mm" the first time it is read without a value.
            If _Units Is Nothing Then _Units = "mm"
            Return _Units
        End Get
        Set(ByVal value As String)
            _Units = value
        End Set
    End Property

    'Used to define shape property window settings
    <[Property]("Border Weight", "1,2,3,4,5,6,7,8,9"), _
   Description("Set the stroke weight for this Border"), _
   Category("Style")> Public Shadows Property Weight() As Integer
        Get
            ' A missing stroke style is created lazily, 1 pixel wide in the current border colour,
            ' so the getter never reads through Nothing.
            If (Style.StrokeStyle Is Nothing) Then
                Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
                Style.StrokeStyle.Width = New NLength(1, Nevron.GraphicsCore.NGraphicsUnit.Pixel)
            End If
            Dim noLength As Nevron.GraphicsCore.NLength = Style.StrokeStyle.Width
            ' CInt rounds the stored width, so 1.6 pixels reads as 2.
            Return CInt(noLength.Value)
        End Get
        Set(ByVal Value As Integer)
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            End If
            ' Width is always reset in pixels, whether or not the stroke was just created.
            Style.StrokeStyle.Width = New NLength(CSng(Value), Nevron.GraphicsCore.NGraphicsUnit.Pixel)
        End Set
    End Property

    Public Property StrokeColour() As System.Drawing.Color
        Get
            ' Lazily creates the stroke, as Weight does, so the colour can be read before any
            ' stroke exists.
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            Return Style.StrokeStyle.Color
        End Get

        Set(ByVal Value As System.Drawing.Color)
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New NStrokeStyle(1, Value)
            Style.StrokeStyle.Color = Value
        End Set
    End Property

    'Used to define shape property window settings
    <[Property]("Border Type", "Solid,Dash,Dot,DashDot"), _
   Description("Set the line type for this Border"), _
   Category("Style")> Public Shadows Property LType() As Nevron.GraphicsCore.LinePattern
        Get
            Return Style.StrokeStyle.Pattern
        End Get
        Set(ByVal value As Nevron.GraphicsCore.LinePattern)
            Style.StrokeStyle.Pattern = value
        End Set
    End Property

    Public Shadows Property FillColour() As System.Drawing.Color
        Get
            Return Color.White
        End Get
        Set(ByVal value As System.Drawing.Color)

        End Set
    End Property

    Public ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpRECTANGLE
        End Get
    End Property

    <[Property]("Top", "T"), Category("Location"), _
    Description("Set the top point of this Object")> _
    Public Property myTop() As Single
        Get
            ' Returned to two decimals; the setter keeps the current X and changes only Y.
            Return Math.Round(Me.Location.Y, 2)
        End Get
        Set(ByVal Value As Single)
            Me.Location = New System.Drawing.PointF(Me.Location.X, Value)

        End Set
    End Property

    <Category("Location"), _
    [Property]("Left", "T"), _
    Description("Set the left point of this Object")> _
    Public Property myLeft() As Single
        Get
            Return Math.Round(Me.Location.X, 2)
        End Get
        Set(ByVal Value As Single)
            ' Keeps the current Y and changes only X.
            Me.Location = New System.Drawing.PointF(Value, Me.Location.Y)
        End Set
    End Property

    <Category("Location"), [Property]("Rotation", "T"), _
    Description("Set the Rotation of this Object")> _
    Public Property Rotation() As Single
        Get
            Dim Rot As Single
            ' Transform.Rotation is in radians; multiplying by 180/π gives degrees, so 0.5236 rad
            ' reads as 30.
            Rot = Math.Round((MyBase.Transform.Rotation * 57.2957795), 2)
            Return Rot
        End Get
        Set(ByVal Value As Single)
            If IsNumeric(Value) Then
                ' Rotates by the difference from the current angle about the centre: going from 30
                ' to 45 applies a 15-degree turn, which makes the set value absolute.
                Transform.Rotate(Value - Rotation, Me.Center)
                SetImageRotation()
                StencilTransform(Transform)
                Invalidate()
            End If
        End Set
    End Property

    Private Sub SetImageRotation()
        ' Only image fills are regenerated; colour fills are left untouched.
        If Me.Style.FillStyle.FillStyleType <> Nevron.GraphicsCore.FillStyleType.Image Then Exit Sub
        ' The centres of ports 3 and 1 span the shape's height, and those of ports 4 and 2 span
        ' its width; the same pairs are used in myHeight and myWidth, so the texture tracks the
        ' rotated side lengths.
        Dim DiagramLine As New Nevron.Diagram.NLine(DirectCast(Me.Ports.Nodes(3), Nevron.Diagram.NRotatedBoundsPort).Center, DirectCast(Me.Ports.Nodes(1), Nevron.Diagram.NRotatedBoundsPort).Center)
        Dim DiagramLine2 As New Nevron.Diagram.NLine(DirectCast(Me.Ports.Nodes(4), Nevron.Diagram.NRotatedBoundsPort).Center, DirectCast(Me.Ports.Nodes(2), Nevron.Diagram.NRotatedBoundsPort).Center)
        ' Side lengths are multiplied by getDi for the document's custom unit, and CInt rounds
        ' them to whole pixels for the render size.
        Dim ImageSize As New System.Drawing.Size(CInt(DiagramLine2.Length * getDi(mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit)), CInt(DiagramLine.Length * getDi(mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit)))
        Dim backSize As System.Drawing.Size = ImageSize
        ' The original bitmap is first applied rubber-sheeted so that GetBitmap below renders it
        ' stretched to the shape's width and height.
        Dim fillStyle As New Nevron.GraphicsCore.NImageFillStyle(Me.OrigBmp)
        fillStyle.TextureMappingStyle.MapLayout = Nevron.GraphicsCore.MapLayout.Original
        fillStyle.TextureMappingStyle.MapMode = Nevron.GraphicsCore.MapMode.RubberSheet
        Me.Style.FillStyle = fillStyle
        Dim OldBmp As System.Drawing.Bitmap = Me.Style.FillStyle.GetBitmap(backSize, PixelFormat.Format32bppPArgb)
        ' The rendered bitmap is passed to RotateBmp.b with the negated rotation before it becomes
        ' the fill.
        OldBmp = RotateBmp.b(OldBmp, -Me.Rotation)
        fillStyle = New NImageFillStyle(OldBmp)
        ' The final fill is centred rather than stretched, so it is not distorted again by the
        ' shape's own mapping.
        fillStyle.TextureMappingStyle.MapLayout = MapLayout.Centered
        Me.Style.FillStyle = fillStyle
    End Sub

    <Category("Size"), _
    [Property]("Height", "T"), _
    Description("Set the Height of this Object")> _
    Public Overridable Property myHeight() As String
        Get
            Dim lineRF As New Nevron.Diagram.NLine(DirectCast(Me.Ports.Nodes(3), Nevron.Diagram.NRotatedBoundsPort).Center, DirectCast(Me.Ports.Nodes(1), Nevron.Diagram.NRotatedBoundsPort).Center)

            ' The length is in shape coordinates; multiplying by _CurrentScaleFactor gives display
            ' units, e.g. 50 × 0.5 = 25, returned with the unit abbreviation appended, and the
            ' result is also cached in _height.
            _height = (Math.Round(lineRF.Length * _CurrentScaleFactor, 2))
            Return _height.ToString & CStr(mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation)
        End Get
        Set(ByVal value As String)
            Dim LenB As Integer = value.Length
            Dim Temp As String = value
            Dim TempRotation As Single = Rotation
            Dim TempCenter As System.Drawing.PointF = Me.Center

            ' Trailing characters are stripped one at a time until the rest parses, so "25mm"
            ' becomes "25m" and then "25". LenB stops the loop once the text is empty, which
            ' leaves Temp empty and makes the check below exit.
            If Not IsNumeric(value) Then
                Do Until LenB <= 0
                    Temp = Temp.Remove(Temp.Length - 1, 1)
                    If IsNumeric(Temp) Then Exit Do
                    LenB -= 1
                Loop
            End If

            If Not IsNumeric(Temp) Then Exit Property
            ' The shape is turned back to zero rotation about its saved centre so the new height
            ' applies along its own axis, then the original rotation is restored about the same
            ' centre.
            Transform.Rotate(-TempRotation, TempCenter)
            StencilTransform(Transform)
            ' The display value is divided by the scale factor to get shape coordinates; with a
            ' factor of 0.5, entering 25 sets a height of 50.
            Height = Math.Round(CDbl(Temp), 2) / _CurrentScaleFactor
            Transform.Rotate(TempRotation, TempCenter)
            StencilTransform(Transform)
            ' Reading the getter refreshes the _height cache after the change.
            Dim x As Object = myHeight

        End Set
    End Property

    <[Property]("Width", "T"), _
    Description("Set the Width of this Object"), _
    Category("Size")> Public Overridable Property myWidth() As String
        Get
            Dim lineRF As New Nevron.Diagram.NLine(DirectCast(Me.Ports.Nodes(4), Nevron.Diagram.NRotatedBoundsPort).Center, DirectCast(Me.Ports.Nodes(2), Nevron.Diagram.NRotatedBoundsPort).Center)

            _width = Math.Round(lineRF.Length * _CurrentScaleFactor, 2)
            Return _width.ToString & CStr(mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation)
        End Get
        Set(ByVal value As String)
            Dim LenB As Integer = value.Length
            Dim Temp As String = value
            Dim TempRotation As Single = Rotation
            Dim TempCenter As System.Drawing.PointF = Me.Center

            ' Same suffix stripping and unrotate/resize/rerotate steps as myHeight, applied to the
            ' width.
            If Not IsNumeric(value) Then
                Do Until LenB <= 0
                    Temp = Temp.Remove(Temp.Length - 1, 1)
                    If IsNumeric(Temp) Then Exit Do
                    LenB -= 1
                Loop
            End If

            If Not IsNumeric(Temp) Then Exit Property
            Transform.Rotate(-TempRotation, TempCenter)
            StencilTransform(Transform)
            Width = Math.Round(CDbl(Temp), 2) / _CurrentScaleFactor
            Transform.Rotate(TempRotation, TempCenter)
            StencilTransform(Transform)
            ' Refreshes the _width cache.
            Dim x As Object = myWidth
        End Set
    End Property

    Public ReadOnly Property Area() As Double
        Get
            Area = Math.Round(Me.Width * Me.Height * _CurrentScaleFactor, 2)
        End Get
    End Property

    Friend ReadOnly Property saveText() As String
        Get
            Return _Text
        End Get
    End Property

    Public Shadows Property myText() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value.ToString
            _Text = value.ToString
        End Set
    End Property

    Public Property myFont() As Font Implements IEvbeniaObj.myFont
        Get
            If Style.TextStyle Is Nothing Then Style.TextStyle = New NTextStyle(New Font("Verdana", 10, FontStyle.Regular, System.Drawing.GraphicsUnit.Point))
            ' Returns a new Font built from the text style's name, em size and style in points, so
            ' changes made to the returned object do not reach the shape.
            Return New Font(Style.TextStyle.FontStyle.Name, Convert.ToSingle(DirectCast(Style.TextStyle.FontStyle.EmSize, Nevron.GraphicsCore.NLength).Value), Style.TextStyle.FontStyle.Style, System.Drawing.GraphicsUnit.Point)
        End Get
        Set(ByVal value As Font)
            ' Only the family name, size and style are kept, always in points.
            Style.TextStyle = New NTextStyle(New Font(value.FontFamily.Name, value.Size, value.Style, System.Drawing.GraphicsUnit.Point))
        End Set
    End Property

#End Region

#Region "Functions/Events"

    Public ReadOnly Property GetDocument() As Nevron.Diagram.NDrawingDocument
        Get
            Dim x As Integer
            Dim y As Object

            ' Walks up through RootNode for at most five further steps looking for the drawing
            ' document. It stops early when one is found; otherwise the node reached after five
            ' steps is returned. The calls are late-bound through Object.
            y = Me.RootNode
            x = 0

            While (TypeOf y Is Nevron.Diagram.NDrawingDocument) = False And x < 5
                y = y.rootnode

                x += 1

            End While

            Return y

        End Get
    End Property

    ''' <summary>
    ''' Builds a separate copy carrying the cached sizes, the same source bitmap reference, cloned
    ''' fill and stroke styles and the rotation. Non-empty bounds are copied last.
    ''' </summary>
    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone

        Dim graph As New NovoPictureBox

        graph.myHeight = _height
        graph.myWidth = _width
        graph._OrigBmp = _OrigBmp

        graph.Style.FillStyle = Me.Style.FillStyle.Clone
        graph.Style.StrokeStyle = Me.Style.StrokeStyle.Clone
        graph.Rotation = Rotation

        If Not Me.Bounds.IsEmpty Then
            graph.Bounds = Me.Bounds
        End If

        NovoClone = graph


    End Function

    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property

    Public ReadOnly Property getHeight() As Single
        Get
            Return _height
        End Get
    End Property

    Public ReadOnly Property getWidth() As Single
        Get
            Return _width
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

    ''' <summary>
    ''' The flag is set before the shape joins the layer, so DrawObject works on it straight away;
    ''' the return value is always True.
    ''' </summary>
    Public Function AddToDocument(ByRef aDoc As Nevron.Diagram.NLayer) As Boolean Implements IEvbeniaObj.AddToDocument

        _AddedToDoc = True
        aDoc.AddChild(Me)
        Return True

    End Function

    Public Sub New()
        ' Built on the predefined rectangle; the single label starts at the shape's bounds, shares
        ' its text style and becomes the default label.
        MyBase.New(PredefinedShape2D.Rectangle)
        TranslateDestinationVertices = False
        _textLabel = New NovoLabel
        _textLabel.Rect = Me.Bounds
        _textLabel.TextStyle = Me.Style.TextStyle
        AddHandler _textLabel.DoneEditing, AddressOf DoneEditing
        Labels.AddChild(_textLabel)
        Labels.DefaultLabelUniqueId = _textLabel.UniqueId
        Me.AutoUpdateModelBounds = True
        ' The stroke is created from the fill-colour panel, and its width is then overridden to 1
        ' pixel.
        MyBase.Style.StrokeStyle = New NStrokeStyle(2, MDGlobals.mainFrm.pnlColour.FillColour)
        MyBase.Style.StrokeStyle.Width = New NLength(1, Nevron.GraphicsCore.NGraphicsUnit.Pixel)
        MyBase.Style.FillStyle = New NColorFillStyle(Color.White)
    End Sub

    Public Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject

        ' Queue.Peek throws when the queue is empty, so callers must have queued the first drag
        ' point. The point is read late-bound through Object.
        Dim FirstPoint As Object = PointsQueue.Peek()

        ' The pointer must lie strictly inside the document, between 0 and its width and height,
        ' and the drag must have a nonzero change in both X and Y.
        If ClickPoint.X <= 0 Then Return False
        If ClickPoint.Y <= 0 Then Return False
        If mainFrm.pnlView.drawDocument.Width <= ClickPoint.X Then Return False
        If mainFrm.pnlView.drawDocument.Height <= ClickPoint.Y Then Return False

        Return Not (ClickPoint.X - FirstPoint.X = 0 Or ClickPoint.Y - FirstPoint.Y = 0)

    End Function

    Public Function CheckPoint(ByVal StartPoint As PointF, ByVal objSize As SizeF, ByVal ClickPoint As PointF) As PointF
        Dim newPoint As PointF

        ' Each axis keeps the start coordinate when the pointer is beyond it, otherwise moves back
        ' by the size: start (40,25), pointer (10,10), size 30 gives origin (10,-5).
        newPoint.X = IIf(StartPoint.X < ClickPoint.X, StartPoint.X, StartPoint.X - objSize.Width)
        newPoint.Y = IIf(StartPoint.Y < ClickPoint.Y, StartPoint.Y, StartPoint.Y - objSize.Height)

        Return newPoint

    End Function

    Public Function DrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object Implements IEvbeniaObj.DrawObject

        Dim SizeOfObj As SizeF
        Dim StatPoint As PointF

        If _AddedToDoc Then
            ' The current panel colours are reapplied on every call while drawing.
            FillColour = mainFrm.pnlColour.FillColour
            StrokeColour = mainFrm.pnlColour.BorderColour
            Dim FirstPoint As PointF
            Dim objRectangle As RectangleF
            If CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
                FirstPoint = PointsQueue.Peek

                If shiftKey Then
                    ' Shift forces a square whose side comes from the larger absolute difference.
                    ' Dragging from (10,10) to (40,25) gives a side of 30.
                    SizeOfObj = New SizeF(IIf(Math.Abs(ClickPoint.X - FirstPoint.X) > Math.Abs(ClickPoint.Y - FirstPoint.Y), Math.Abs(ClickPoint.X - FirstPoint.X), Math.Abs(ClickPoint.Y - FirstPoint.Y)), IIf(Math.Abs(ClickPoint.X - FirstPoint.X) > Math.Abs(ClickPoint.Y - FirstPoint.Y), Math.Abs(ClickPoint.X - FirstPoint.X), Math.Abs(ClickPoint.Y - FirstPoint.Y)))
                    ' CheckPoint moves the origin back by the size when the start lies right of or
                    ' below the pointer.
                    StatPoint = CheckPoint(PointsQueue.Peek, SizeOfObj, ClickPoint)
                Else
                    ' Without shift the size is the signed difference, so dragging up or left
                    ' gives a negative width or height.
                    SizeOfObj = New SizeF(ClickPoint.X - FirstPoint.X, ClickPoint.Y - FirstPoint.Y)
                    StatPoint = FirstPoint
                End If
                objRectangle = New RectangleF(StatPoint, SizeOfObj)
                Me.Bounds = objRectangle

                Return Me
            Else
                ' A rejected point still leaves a 1-by-1 rectangle at the first point, so the
                ' shape always has bounds while drawing.
                FirstPoint = PointsQueue.Peek
                StatPoint = FirstPoint
                SizeOfObj = New SizeF(1, 1)
                objRectangle = New RectangleF(StatPoint, SizeOfObj)
                Me.Bounds = objRectangle

                Return Me
            End If
        End If

    End Function

    Friend Sub setPicturePath(ByVal strPath As String)

        Dim ImageProperty As NImageFillStyle

        _FileName = strPath
        ImageProperty = New NImageFillStyle(strPath)
        ' OrigBmp is set before the image fill is installed, so its call to SetImageRotation only
        ' acts if the shape already had an image fill; later bounds changes regenerate the rotated
        ' texture.
        OrigBmp = System.Drawing.Bitmap.FromFile(strPath)
        ' The file's image is stretched across the shape until the next regeneration replaces it
        ' with a centred, rotated copy.
        ImageProperty.TextureMappingStyle.MapLayout = Nevron.GraphicsCore.MapLayout.Original
        ImageProperty.TextureMappingStyle.MapMode = Nevron.GraphicsCore.MapMode.RubberSheet
        MyBase.Style.FillStyle = ImageProperty

    End Sub

    Public Sub SetLabelToEdit()
        ' The edit font uses the owning document's resolution, so nothing happens while no
        ' document is found.
        If Not (Me.GetDocument Is Nothing) Then
            _textLabel.Resolution = GetDocument.Resolution
            _textLabel.SetEditFont()
        End If
    End Sub

    ''' <summary>
    ''' Handler for the label's DoneEditing event, attached in the constructor; it ends the view's
    ''' edit state and restores the display font.
    ''' </summary>
    Public Sub DoneEditing(ByVal sender As Object)
        If Not (Me.GetDocument Is Nothing) Then
            mainFrm.pnlView.DrawingView.ResetEdit()
            _textLabel.SetDisplayFont()
        End If
    End Sub

    Public Overrides Function Clone() As Object

        ' Unlike NovoClone, this copy gets an empty image fill instead of the current picture.
        Dim picBox As NovoPictureBox = DirectCast(MyBase.Clone, NovoPictureBox)

        picBox.Style.FillStyle = New NImageFillStyle

        Return picBox

    End Function

    Protected Overrides Function OnTransformChanging(ByVal newTransform As NTransform) As Boolean
        Return MyBase.OnTransformChanging(newTransform)
    End Function

    Protected Overrides Function OnBoundsChanging(ByVal newBounds As RectangleF) As Boolean
        Return MyBase.OnBoundsChanging(newBounds)
    End Function

    Protected Overrides Sub OnBoundsChanged()
        MyBase.OnBoundsChanged()
        ' The fill style is checked for Nothing first, then only image fills are regenerated after
        ' a move or resize.
        If Me.Style.FillStyle Is Nothing Then Exit Sub
        If Me.Style.FillStyle.FillStyleType <> Nevron.GraphicsCore.FillStyleType.Image Then Exit Sub

        Me.SetImageRotation()
    End Sub


#End Region

End Class

#End Region

''' <summary>
''' Dashed red, fully transparent and not editable; each property override returns an empty value
''' and ignores assignments.
''' </summary>
<Serializable()> _
Class NovoMarquee
    Inherits NovoRectangle

    Public Sub New()


        Style.StrokeStyle.Pattern = LinePattern.Dash
        Style.StrokeStyle.Color = System.Drawing.Color.Red
        MyBase.FillColour = System.Drawing.Color.FromArgb(0, 0, 0, 0)

        MyBase.InteractionStyle.EditControlPoints = False
        MyBase.InteractionStyle.EditBounds = False
        ' EditControlPoints and EditBounds are turned off and EditNothing is set, so users cannot
        ' reshape the marquee.
        MyBase.InteractionStyle.EditNothing = True


        MyBase.Name = "BackGroundMarquee"

    End Sub

    Public Sub New(ByVal rec As RectangleF)

        ' Runs the parameterless setup first, then applies the bounds and sets the transparent
        ' fill again.
        Me.New()
        Bounds = rec
        FillColour = System.Drawing.Color.FromArgb(0, 0, 0, 0)

    End Sub

    Public Overrides Property myHeight() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Overrides Property myText() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    'Width of this object
    Public Overrides Property myWidth() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    'Rotation amount of this object
    Public Overrides Property Rotation() As Single
        Get
            Return 0
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    Public Overrides Property Weight() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    Public Overrides Property LType() As Nevron.GraphicsCore.LinePattern
        Get
            Return 0
        End Get
        Set(ByVal value As Nevron.GraphicsCore.LinePattern)

        End Set
    End Property

    'Font chosen for text editing
    Public Overrides Property myFont() As Font
        Get
            Return Nothing
        End Get
        Set(ByVal value As Font)

        End Set
    End Property

    Public Overrides Property FillColour() As System.Drawing.Color
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Color)

        End Set
    End Property

    'Color for Border
    Public Overrides Property StrokeColour() As System.Drawing.Color
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Color)

        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing as a String.
    ''' </summary>
    Public Overrides ReadOnly Property Area() As String
        Get
            Return Nothing
        End Get
    End Property

End Class
