''' <summary>
''' A user control that accepts transparent back colors and paints double-buffered.
''' </summary>
Public Class NovoPanel
    Inherits System.Windows.Forms.UserControl


    'Constructor
    Sub New()
        MyBase.New()
        ' Without this style, setting a transparent BackColor throws an ArgumentException.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
    End Sub


End Class
