Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

''' <summary>
''' Owner-drawn button with a rounded, gradient face: BackColor1/2 normally, BackColorHover1/2
''' under the mouse and BackColorDown1/2 while pressed.
''' </summary>
Public Class PumpButton
    Inherits Control

    ''' <summary>The corners drawn rounded; all four make 15.</summary>
    <Flags()> Public Enum Corners
        ''' <summary>
        ''' The flags combine: TopLeft Or TopRight = 3 rounds only the top corners. The sum reaches
        ''' the path builder as an integer through DrawCorners.
        ''' </summary>
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
    End Enum

    ''' <summary>
    ''' Each colour pair is the top and bottom of the vertical gradient on the face.
    ''' </summary>
    Private _antiAlias As Boolean
    Private _back1 As Color = Color.White
    Private _back2 As Color = SystemColors.ControlDark
    Private _down1 As Color = SystemColors.ControlDark
    Private _down2 As Color = SystemColors.ControlDark
    Private _hover1 As Color = SystemColors.Control
    Private _hover2 As Color = Color.White
    Private _borderColour As Color = Color.Gray
    Private _textColour As Color = Color.DimGray
    Private _borderWidth As Integer = 1
    Private _cnrDiameter As Integer = 6
    ''' <summary>
    ''' Because the value is an alpha out of 255, 80 leaves the face, image and text at about 31%
    ''' opacity.
    ''' </summary>
    Private _disabledAlpha As Integer = 80
    Private _drawCorners As Integer = 15
    Private _fontBold As Boolean
    ''' <summary>
    ''' Zero makes OnPaint use the size of the control's Font.
    ''' </summary>
    Private _fontSize As Single
    Private _image As Image
    Private _imageAlign As ContentAlignment = ContentAlignment.MiddleCenter
    Private _imageIndex As Integer
    Private _imagePosition As Point
    Private _imageSize As Size
    Private _invertDownImage As Boolean
    Private _textAlign As ContentAlignment = ContentAlignment.MiddleCenter
    Private _textPosition As Point
    Private _textRotation As Single
    ''' <summary>
    ''' The mouse overrides set _hover and _down, and OnPaint reads them to pick the face colours.
    ''' </summary>
    Private _hover As Boolean
    Private _down As Boolean

    Public Sub New()
        ' UserPaint with AllPaintingInWmPaint leaves all drawing to OnPaint. Double buffering
        ' keeps the frequent Invalidate calls from flickering, and SupportsTransparentBackColor
        ' lets BackColor be transparent.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
          ControlStyles.SupportsTransparentBackColor Or _
          ControlStyles.UserPaint Or _
          ControlStyles.DoubleBuffer, True)
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Every appearance setter calls Invalidate, so a change shows on the next paint.
    ''' </summary>
    Public Property AntiAlias() As Boolean
        Get
            Return _antiAlias
        End Get
        Set(ByVal Value As Boolean)
            _antiAlias = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property BackColor1() As Color
        Get
            Return _back1
        End Get
        Set(ByVal Value As Color)
            _back1 = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property BackColor2() As Color
        Get
            Return _back2
        End Get
        Set(ByVal Value As Color)
            _back2 = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property BackColorDown1() As Color
        Get
            Return _down1
        End Get
        Set(ByVal Value As Color)
            _down1 = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property BackColorDown2() As Color
        Get
            Return _down2
        End Get
        Set(ByVal Value As Color)
            _down2 = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property BackColorHover1() As Color
        Get
            Return _hover1
        End Get
        Set(ByVal Value As Color)
            _hover1 = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property BackColorHover2() As Color
        Get
            Return _hover2
        End Get
        Set(ByVal Value As Color)
            _hover2 = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Transparent draws no border.</summary>
    Public Property BorderColour() As Color
        Get
            Return _borderColour
        End Get
        Set(ByVal Value As Color)
            _borderColour = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property TextColour() As Color
        Get
            Return _textColour
        End Get
        Set(ByVal Value As Color)
            _textColour = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property BorderWidth() As Integer
        Get
            Return _borderWidth
        End Get
        Set(ByVal Value As Integer)
            _borderWidth = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property CornerDiameter() As Integer
        Get
            Return _cnrDiameter
        End Get
        Set(ByVal Value As Integer)
            _cnrDiameter = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Alpha (0-255) of the face, image and text while disabled.</summary>
    Public Property DisabledAlpha() As Integer
        Get
            Return _disabledAlpha
        End Get
        Set(ByVal Value As Integer)
            _disabledAlpha = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>The rounded corners as Corners flags (15 = all, 0 = none).</summary>
    Public Property DrawCorners() As Integer
        Get
            Return _drawCorners
        End Get
        Set(ByVal Value As Integer)
            _drawCorners = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property FontBold() As Boolean
        Get
            Return _fontBold
        End Get
        Set(ByVal Value As Boolean)
            _fontBold = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Size of the text in points; 0 uses the control's font size.</summary>
    Public Property FontSize() As Single
        Get
            Return _fontSize
        End Get
        Set(ByVal Value As Single)
            _fontSize = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(ByVal Value As Image)
            _image = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Where the image sits when ImagePosition is 0,0.</summary>
    Public Property ImageAlign() As ContentAlignment
        Get
            Return _imageAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            _imageAlign = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get
        Set(ByVal Value As Integer)
            _imageIndex = Value
        End Set
    End Property

    ''' <summary>Top-left of the image; 0,0 aligns it by ImageAlign.</summary>
    Public Property ImagePosition() As Point
        Get
            Return _imagePosition
        End Get
        Set(ByVal Value As Point)
            _imagePosition = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Drawn size of the image; 0,0 keeps its own size.</summary>
    Public Property ImageSize() As Size
        Get
            Return _imageSize
        End Get
        Set(ByVal Value As Size)
            _imageSize = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Draws the image with inverted colours while the button is pressed.</summary>
    Public Property InvertDownImage() As Boolean
        Get
            Return _invertDownImage
        End Get
        Set(ByVal Value As Boolean)
            ' This setter does not repaint. The inversion shows only while the button is pressed,
            ' and the press itself invalidates.
            _invertDownImage = Value
        End Set
    End Property

    ''' <summary>Where the text sits when TextPosition is 0,0.</summary>
    Public Property TextAlign() As ContentAlignment
        Get
            Return _textAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            _textAlign = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Top-left of the text; 0,0 aligns it by TextAlign.</summary>
    Public Property TextPosition() As Point
        Get
            Return _textPosition
        End Get
        Set(ByVal Value As Point)
            _textPosition = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Rotation of the text in degrees about its centre.</summary>
    Public Property TextRotation() As Single
        Get
            Return _textRotation
        End Get
        Set(ByVal Value As Single)
            _textRotation = Value
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region "Mouse state"
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        _hover = True
        Me.Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        ' Leaving also clears _down, so a press dragged off the button stops drawing the pressed
        ' colours.
        _hover = False
        _down = False
        Me.Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only the left button sets the pressed state. Any button still repaints and passes the
        ' event to the base class.
        If e.Button = MouseButtons.Left Then _down = True
        Me.Invalidate()
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A release of any button clears the pressed state.
        _down = False
        Me.Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

    ''' <summary>
    ''' The text is drawn in OnPaint, so a text change needs a repaint to show.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        Me.Invalidate()
        MyBase.OnTextChanged(e)
    End Sub
#End Region

#Region "Painting"
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' This guard skips painting a control under 2 pixels wide or high, where the inset path
        ' and the gradient rectangle would be empty or degenerate.
        If Me.Width < 2 OrElse Me.Height < 2 Then Exit Sub

        Dim g As Graphics = e.Graphics
        g.SmoothingMode = If(_antiAlias, SmoothingMode.AntiAlias, SmoothingMode.Default)
        ' An enabled button is fully opaque. A disabled one clamps DisabledAlpha to 0..255, so 300
        ' gives 255 and -5 gives 0.
        Dim alpha As Integer = If(Me.Enabled, 255, Math.Max(0, Math.Min(255, _disabledAlpha)))

        ' face
        Dim c1 As Color = _back1, c2 As Color = _back2
        ' Pressed takes priority over hover, because the mouse is normally over the button while
        ' it is pressed.
        If _down Then
            c1 = _down1 : c2 = _down2
        ElseIf _hover Then
            c1 = _hover1 : c2 = _hover2
        End If
        ' The path is inset by one pixel so that the right and bottom border lines fall inside the
        ' control. The same path serves the fill and the border, and it is disposed at the end of
        ' OnPaint.
        Dim path As GraphicsPath = RoundedUI.DrawRoundedRectangle(0, 0, Me.Width - 1, Me.Height - 1, _cnrDiameter, _drawCorners)
        ' The gradient spans the whole control, with c1 at the top and c2 at the bottom, both
        ' faded by alpha.
        Using br As New LinearGradientBrush(New Rectangle(0, 0, Me.Width, Me.Height), Fade(c1, alpha), Fade(c2, alpha), LinearGradientMode.Vertical)
            g.FillPath(br, path)
        End Using

        ' image
        If _image IsNot Nothing Then
            ' An empty Size or Point means 0,0. A zero ImageSize keeps the image's own size, and a
            ' position of exactly 0,0 counts as unset and is aligned instead.
            Dim sz As Size = If(_imageSize.IsEmpty, _image.Size, _imageSize)
            Dim pt As Point = If(_imagePosition.IsEmpty, Align(_imageAlign, sz), _imagePosition)
            Dim matrix As New ColorMatrix
            If _down AndAlso _invertDownImage Then
                ' Scaling by -1 and adding 1 makes each of red, green and blue 1 minus its value,
                ' so 0.8 becomes 0.2.
                matrix.Matrix00 = -1 : matrix.Matrix11 = -1 : matrix.Matrix22 = -1
                matrix.Matrix40 = 1 : matrix.Matrix41 = 1 : matrix.Matrix42 = 1
            End If
            ' The image's own alpha is multiplied by alpha/255; when disabled at 80 this is about
            ' 0.31.
            matrix.Matrix33 = alpha / 255.0F
            Using attr As New ImageAttributes
                attr.SetColorMatrix(matrix)
                ' The source is the whole image in pixels, stretched to fit sz at pt.
                g.DrawImage(_image, New Rectangle(pt, sz), 0, 0, _image.Width, _image.Height, GraphicsUnit.Pixel, attr)
            End Using
        End If

        ' text
        If Me.Text <> "" Then
            ' The font is created on each paint and disposed by Using. The bold flag replaces the
            ' style of the control's font rather than adding to it.
            Dim emSize As Single = If(_fontSize > 0, _fontSize, Me.Font.Size)
            Using f As New Font(Me.Font.FontFamily, emSize, If(_fontBold, FontStyle.Bold, FontStyle.Regular)), _
                  br As New SolidBrush(Fade(_textColour, alpha))
                ' The size is rounded up to whole pixels before alignment and centring.
                Dim sz As Size = Size.Ceiling(g.MeasureString(Me.Text, f))
                Dim pt As Point = If(_textPosition.IsEmpty, Align(_textAlign, sz), _textPosition)
                Dim state As GraphicsState = g.Save()
                ' Moving the origin to the text's centre before rotating makes the text turn about
                ' its own centre. Drawing at minus half the size puts it back: pt 10,5 with size
                ' 40x14 puts the centre at 30,12.
                g.TranslateTransform(pt.X + sz.Width / 2.0F, pt.Y + sz.Height / 2.0F)
                g.RotateTransform(_textRotation)
                g.DrawString(Me.Text, f, br, -sz.Width / 2.0F, -sz.Height / 2.0F)
                ' Restoring the graphics state keeps the rotation from reaching the border drawn
                ' next.
                g.Restore(state)
            End Using
        End If

        ' border
        If _borderColour <> Color.Transparent AndAlso _borderWidth > 0 Then
            ' The border is drawn last so it lies over the face, image and text.
            Using pn As New Pen(Fade(_borderColour, alpha), _borderWidth)
                g.DrawPath(pn, path)
            End Using
        End If
        path.Dispose()
    End Sub

    Private Shared Function Fade(ByVal c As Color, ByVal alpha As Integer) As Color
        ' Fade scales the colour's own alpha with integer division, so 255 at alpha 80 gives 80
        ' and 128 gives 128*80\255 = 40.
        Return Color.FromArgb(c.A * alpha \ 255, c)
    End Function

    ''' <summary>Top-left that places an item of the given size in the button by the alignment.</summary>
    Private Function Align(ByVal where As ContentAlignment, ByVal sz As Size) As Point
        ' The item is centred by default: a width of 100 and an item 40 wide give x = 30.
        Dim x As Integer = (Me.Width - sz.Width) \ 2
        Dim y As Integer = (Me.Height - sz.Height) \ 2
        Select Case where
            Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                x = 2
            Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                ' Left and right placements keep a 2-pixel inset, so the same 100 and 40 give x =
                ' 58 for a right alignment.
                x = Me.Width - sz.Width - 2
        End Select
        ' The vertical placement is chosen separately, so the two Select Case blocks together
        ' cover all nine alignments.
        Select Case where
            Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                y = 2
            Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                y = Me.Height - sz.Height - 2
        End Select
        Return New Point(x, y)
    End Function
#End Region

End Class
