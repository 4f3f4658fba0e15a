Partial Public Class SplashScreen

    Private WithEvents t As New System.Timers.Timer(5000)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub SplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        t.Start()
    End Sub

    Public Sub TimerFired(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles t.Elapsed
        ' Elapsed runs on a thread-pool thread, so Close is passed to the form's own thread when
        ' that is required.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        Else
            Me.Close()
        End If
    End Sub
End Class
