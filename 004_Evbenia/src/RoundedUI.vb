Imports System.Drawing.Drawing2D

''' <summary>
''' Paths for the rounded controls (PumpPanel, PumpButton, ColorPalette).
''' </summary>
Public Class RoundedUI

    ''' <summary>
    ''' A closed rectangle path; each corner whose flag (PumpButton.Corners) is set in corners is
    ''' an arc of the given diameter, the others are square.
    ''' </summary>
    Public Shared Function DrawRoundedRectangle(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal diameter As Integer, ByVal corners As Integer) As GraphicsPath
        Dim path As New GraphicsPath
        Dim d As Integer = Math.Min(diameter, Math.Min(width, height))
        If d < 1 Then corners = 0

        If (corners And PumpButton.Corners.TopLeft) <> 0 Then
            path.AddArc(x, y, d, d, 180, 90)
        Else
            path.AddLine(x, y, x, y)
        End If
        If (corners And PumpButton.Corners.TopRight) <> 0 Then
            path.AddArc(x + width - d, y, d, d, 270, 90)
        Else
            path.AddLine(x + width, y, x + width, y)
        End If
        If (corners And PumpButton.Corners.BottomRight) <> 0 Then
            path.AddArc(x + width - d, y + height - d, d, d, 0, 90)
        Else
            path.AddLine(x + width, y + height, x + width, y + height)
        End If
        If (corners And PumpButton.Corners.BottomLeft) <> 0 Then
            path.AddArc(x, y + height - d, d, d, 90, 90)
        Else
            path.AddLine(x, y + height, x, y + height)
        End If
        path.CloseFigure()
        Return path
    End Function

End Class
