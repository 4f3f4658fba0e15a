Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Public Class PumpPanel
    Inherits Panel

    Private _borderColour As Color
    Private _backcolor As Color
    Private _cnrDiameter As Integer
    Private _DoPaint As Boolean = True
    Private _DrawCnrs As Integer = 15

    ''' <summary>The rounded corners, as in PumpButton.Corners.</summary>
    <Flags()> Public Enum Corners
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
    End Enum

    Public Property DrawCorners() As Integer
        Get
            Return _DrawCnrs
        End Get
        Set(ByVal Value As Integer)
            _DrawCnrs = Value
            Me.Invalidate()
        End Set
    End Property

    ' Add a constructor to change the default background color. _
    '   Note: This assumes that the Style property for the control instance (Panel) is transparent.
    Public Sub New()
        ' UserPaint with AllPaintingInWmPaint sends all drawing through OnPaint, and DoubleBuffer
        ' avoids flicker. SupportsTransparentBackColor must be on before BackColor is set to
        ' Transparent.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
          ControlStyles.SupportsTransparentBackColor Or _
          ControlStyles.UserPaint Or _
          ControlStyles.DoubleBuffer, True)
        ' The parent shows through outside the rounded corners.
        MyBase.BackColor = System.Drawing.Color.Transparent
        ' PanelColor starts out transparent, so only the border is visible until it is set.
        _backcolor = MyBase.BackColor
        _borderColour = Color.DarkGray
        _cnrDiameter = 18
    End Sub


    ' Declare a new property
    Public Property BorderColor() As Color
        Get
            Return _borderColour
        End Get
        Set(ByVal Value As Color)
            _borderColour = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property PanelColor() As Color
        Get
            Return _backcolor
        End Get
        Set(ByVal Value As Color)
            _backcolor = Value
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

    Public Property AllowPaint() As Boolean
        Get
            Return _DoPaint
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike the other setters, this does not invalidate, so the change shows on the next
            ' repaint.
            _DoPaint = Value
        End Set
    End Property

    ''' <summary>
    ''' When AllowPaint is False, the base OnPaint is skipped too, so Paint handlers do not run.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        'check if we should paint the control
        If (_DoPaint = False) Then Exit Sub


        'Call the base OnPaint so we are sure that also other handlers tot he OnPaint event are called. ie: groupboxes etc
        MyBase.OnPaint(e)

        'Then we proceed and paint the Container with our custom border
        Dim br As New Pen(_borderColour)
        Dim back As SolidBrush
        Dim _Path As GraphicsPath
        br.Width = 1
        back = New SolidBrush(_backcolor)

        ' check if we have a value set for the corner radius
        If _cnrDiameter = 0 Then _cnrDiameter = 18
        ' A zero diameter was just written back as 18, so CornerDiameter reads 18 afterwards.
        ' Width - 1 keeps the border inside the panel: a 200x100 panel gives a path ending at
        ' 199,99.
        _Path = RoundedUI.DrawRoundedRectangle(0, 0, Me.Width - 1, Me.Height - 1, Me._cnrDiameter, _DrawCnrs)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        e.Graphics.FillPath(back, _Path)
        e.Graphics.DrawPath(br, _Path)

        ' The pen, brush and path are created on every paint, so they are released here.
        br.Dispose()
        back.Dispose()
        _Path.Dispose()
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaintBackground(e)

    End Sub

End Class
''' <summary>
''' Pairs a display label with an em size, and ToString returns the label for list controls.
''' </summary>
Public Class NovoFontSize
    Private _emSize As Single
    Private _Size As String

    Public Sub New(ByVal str As String, ByVal em As Single)
        _emSize = em
        _Size = str
    End Sub

    Public Property Size() As String
        Get
            Return _Size
        End Get
        Set(ByVal Value As String)
            _Size = Value
        End Set
    End Property

    Public Property EmSize() As Single
        Get
            Return _emSize
        End Get
        Set(ByVal Value As Single)
            _emSize = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return _Size
    End Function
End Class

''' <summary>
''' Pairs a display label with a FontStyle, and ToString returns the label for list controls.
''' </summary>
Public Class NovoFontStyle

    Public _styleVal As FontStyle
    Public _styleName As String

    Public Sub New(ByVal str As String, ByVal em As FontStyle)
        _styleVal = em
        _styleName = str
    End Sub

    Public Property Name() As String
        Get
            Return _styleName
        End Get
        Set(ByVal Value As String)
            _styleName = Value
        End Set
    End Property

    Public Property Style() As FontStyle
        Get
            Return _styleVal
        End Get
        Set(ByVal Value As FontStyle)
            _styleVal = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return _styleName
    End Function
End Class
