' Three WinForms control subclasses adjust appearance and event timing. ZoomPanelControl turns on
' the zoom navigator and hides both the band and the band tracker of its viewport preview.
' PropertyTextBox holds back its TextChanged notification until edits pause for Delay
' milliseconds, using a single restartable timer whose callback is sent back to the UI thread.
' NovoToolButton chooses its border colour from whether it is the current tool and from the mouse
' state.
Option Strict Off

Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Public Class ZoomPanelControl
    Inherits Nevron.Diagram.WinForm.NPanAndZoomControl

    Public Sub New()
        MyBase.New()
        Me.ShowZoomNavigator = True
        Me.ViewportPreview.Band.Visible = False

        ' Set this so we don't see the little box on the preview  [note:   Band really means "band tracker"]
        CType(Me.ViewportPreview.BandTracker, Nevron.Diagram.WinForm.NTracker).Visible = False
    End Sub

    ''' <summary>
    ''' The empty body means the base class's handling of this event is not run.
    ''' </summary>
    Protected Overrides Sub OnMasterViewDisplayedDocumentChanged(ByVal args As Nevron.Diagram.NDocumentEventArgs)
    End Sub

    Protected Overrides Sub OnMasterViewDisplayedDocumentChanging(ByVal args As Nevron.Diagram.NDocumentCancelEventArgs)
        Console.WriteLine("Updating zoom")
    End Sub
End Class

Public Class PropertyTextBox
    Inherits TextBox

    ''' <summary>
    ''' Milliseconds between the last edit and the deferred TextChanged. A changed Delay applies
    ''' from the next edit onward.
    ''' </summary>
    Private _delayTicks As Integer = 750
    Private upTimer As System.Threading.Timer

    Public Property Delay() As Integer
        Get
            Return _delayTicks
        End Get
        Set(ByVal value As Integer)
            _delayTicks = value
        End Set
    End Property

    ''' <summary>
    ''' Each edit restarts the same one-shot timer, since a period of -1 disables repeats. For
    ''' example, three keystrokes 200 ms apart give one TextChanged, 750 ms after the third.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        If upTimer IsNot Nothing Then
            upTimer.Change(_delayTicks, -1)
        Else
            upTimer = New System.Threading.Timer(AddressOf ForceTextChanged, e, _delayTicks, -1)
        End If
    End Sub
    ''' <summary>
    ''' Timer callbacks run on a pool thread, so BeginInvoke re-enters this method on the UI thread
    ''' before the base event is raised. s is the EventArgs captured when the timer was created.
    ''' </summary>
    Private Sub ForceTextChanged(ByVal s As Object)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New System.Threading.TimerCallback(AddressOf ForceTextChanged), s)
            Return
        End If
        MyBase.OnTextChanged(s)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposing the timer here stops further deferred callbacks against this control.
        If upTimer IsNot Nothing Then upTimer.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class

Public Class NovoToolButton
    Inherits PumpButton

    Private _ToolType As ToolboxPanel.Shapes
    Private _IsCurrentTool As Boolean = False
    Private bdrSelectedColor As Color = Color.Black
    Private bdrHoverColor As Color = Color.White
    Private bdrNormalColor As Color = Color.Transparent

    Public Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return _ToolType
        End Get
        Set(ByVal value As ToolboxPanel.Shapes)
            _ToolType = value
        End Set
    End Property

    Public Property IsCurrent() As Boolean
        Get
            Return _IsCurrentTool
        End Get
        Set(ByVal value As Boolean)
            _IsCurrentTool = value
            ' Clearing the flag reuses OnMouseLeave, which resets the border to transparent and
            ' raises MouseLeave.
            If _IsCurrentTool = False Then
                OnMouseLeave(New EventArgs)
            Else
                Me.BorderColour = bdrSelectedColor
            End If
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        ' While this is the current tool, the border stays black and the base MouseEnter,
        ' MouseLeave and MouseDown are not raised. MouseUp always reaches the base class.
        If _IsCurrentTool = False Then
            Me.BorderColour = bdrHoverColor

            MyBase.OnMouseEnter(e)
        Else
            Me.BorderColour = bdrSelectedColor
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        If _IsCurrentTool = False Then
            Me.BorderColour = bdrNormalColor

            MyBase.OnMouseLeave(e)
        Else
            Me.BorderColour = bdrSelectedColor
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If _IsCurrentTool = False Then
            Me.BorderColour = bdrHoverColor

            MyBase.OnMouseDown(e)
        Else
            Me.BorderColour = bdrSelectedColor
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If _IsCurrentTool = False Then
            Me.BorderColour = bdrHoverColor
        Else
            Me.BorderColour = bdrSelectedColor
        End If

        MyBase.OnMouseUp(e)
    End Sub
End Class
