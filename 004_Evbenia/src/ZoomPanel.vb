''' <summary>
''' Drives the drawing view's zoom from buttons and a trackbar whose value is the view scale times
''' 16, so one trackbar step is one sixteenth of scale. Fit buttons let the view compute its scale
''' and copy it back into the trackbar; the trackbar and the plus and minus buttons push value
''' divided by 16 into the view.
''' </summary>
Public Class ZoomPanel
    Inherits NovoPanel

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnFitWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFitWidth.Click
        Me.ZoomFTW()
    End Sub

    Public Sub ZoomFTW()
        mainFrm.pnlView.DrawingView.StretchToWidth()
        ' A fitted ScaleX of 2.5 gives 40, which is then held inside the trackbar's range.
        Me.tbarZoom.Value = Math.Min(Me.tbarZoom.Maximum, Math.Max(Me.tbarZoom.Minimum, CInt(mainFrm.pnlView.DrawingView.ScaleX * 16)))
        mainFrm.pnlView.DrawingView.Refresh()
        Me.Refresh()
        mainFrm.StartZoomPanelThumbnail()

    End Sub

    Private Sub btnFitHeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFitHeight.Click
        mainFrm.pnlView.DrawingView.StretchToHeight()
        Me.tbarZoom.Value = Math.Min(Me.tbarZoom.Maximum, Math.Max(Me.tbarZoom.Minimum, CInt(mainFrm.pnlView.DrawingView.ScaleY * 16)))
        mainFrm.pnlView.DrawingView.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub btnFit100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFit100.Click
        mainFrm.pnlView.DrawingView.Zoom(1.0F)
        Me.tbarZoom.Value = CInt(mainFrm.pnlView.DrawingView.ScaleX * 16)
    End Sub

    Private Sub tbarZoom_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarZoom.Scroll
        ' VB's / divides as floating point, so a value of 24 zooms to 1.5.
        mainFrm.pnlView.DrawingView.Zoom(tbarZoom.Value / 16)
    End Sub
    Private Sub btnMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMinus.Click
        zoomOut()
    End Sub

    Private Sub btnPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlus.Click
        zoomIn()
    End Sub
    Friend Sub zoomOut()
        If (Me.tbarZoom.Value - 1 >= Me.tbarZoom.Minimum) Then
            Me.tbarZoom.Value -= 1
            ' Setting Value in code does not raise Scroll, so the handler is called directly to
            ' apply the new zoom.
            Me.tbarZoom_Scroll(Me, Nothing)
        End If
    End Sub
    Friend Sub zoomIn()
        If (Me.tbarZoom.Value + 1 <= Me.tbarZoom.Maximum) Then
            Me.tbarZoom.Value += 1
            Me.tbarZoom_Scroll(Me, Nothing)
        End If
    End Sub

End Class
