''' <summary>
''' The colour panel's palette: a grid of colour swatches in its top-left area; a click on a
''' swatch raises ColourChanged with its colour.
''' </summary>
Public Class ColorPalette
    Inherits PumpPanel

    ''' <summary>Raised when a swatch is clicked.</summary>
    Public Event ColourChanged(ByVal sender As Object, ByVal newColor As Color)

    ''' <summary>
    ''' Swatches are 16 pixels square and placed every 18 pixels, which leaves a 2-pixel gap between
    ''' neighbours.
    ''' </summary>
    Private Const SwatchSize As Integer = 16
    Private Const SwatchStep As Integer = 18
    Private Const SwatchColumns As Integer = 8
    Private Const Margin0 As Integer = 4

    ''' <summary>
    ''' With 40 colours in rows of eight there are five rows, and the index runs left to right, then
    ''' down to the next row.
    ''' </summary>
    Private Shared ReadOnly _colours() As Color = { _
        Color.Black, Color.DimGray, Color.Gray, Color.DarkGray, Color.Silver, Color.LightGray, Color.Gainsboro, Color.White, _
        Color.DarkRed, Color.Red, Color.OrangeRed, Color.Orange, Color.Gold, Color.Yellow, Color.YellowGreen, Color.Lime, _
        Color.DarkGreen, Color.Green, Color.SeaGreen, Color.Teal, Color.DarkCyan, Color.Cyan, Color.DeepSkyBlue, Color.DodgerBlue, _
        Color.Navy, Color.Blue, Color.RoyalBlue, Color.SlateBlue, Color.Indigo, Color.Purple, Color.DarkMagenta, Color.Magenta, _
        Color.Maroon, Color.Brown, Color.Sienna, Color.Chocolate, Color.Peru, Color.Tan, Color.Pink, Color.HotPink}

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>Bounds of the swatch at the index.</summary>
    Private Function SwatchBounds(ByVal index As Integer) As Rectangle
        ' For example, index 10 is column 10 Mod 8 = 2 and row 10 \ 8 = 1, so its square starts at
        ' x 4+2*18 = 40 and y 4+1*18 = 22.
        Return New Rectangle(Margin0 + (index Mod SwatchColumns) * SwatchStep, Margin0 + (index \ SwatchColumns) * SwatchStep, SwatchSize, SwatchSize)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        For i As Integer = 0 To _colours.Length - 1
            Dim r As Rectangle = SwatchBounds(i)
            Using br As New SolidBrush(_colours(i))
                e.Graphics.FillRectangle(br, r)
            End Using
            ' The outline is drawn after the fill so that the fill does not cover it.
            e.Graphics.DrawRectangle(Pens.Gray, r)
        Next
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' The hit test uses the same SwatchBounds as painting, so a click counts only on a drawn
        ' square. A click in a gap or in the margin raises nothing.
        For i As Integer = 0 To _colours.Length - 1
            If SwatchBounds(i).Contains(e.Location) Then
                RaiseEvent ColourChanged(Me, _colours(i))
                Exit For
            End If
        Next
    End Sub

End Class
