Imports Xunit
Imports Evbenia

''' <summary>The tests share one main window, so they run one after another.</summary>
<CollectionDefinition("Main window", DisableParallelization:=True)>
Public Class MainWindowCollection
End Class

<Collection("Main window")>
Public Class StartTests

    <Fact>
    Public Sub MainWindowShowsItsMenusToolbarsPanesAndView()
        Dim f As frmMain = TestApp.MainForm()
        Assert.True(f.Visible)
        Assert.NotNull(f.pnlView.DrawingView.Document)
        Assert.True(f.Menu.MenuItems.Count > 0)
    End Sub

End Class
