Imports System.Reflection
Imports System.Runtime.Serialization
Imports Evbenia

''' <summary>
''' What a user does around the File and Edit jobs: answers each modal window the job opens (a
''' program dialog, a message box, a file dialog) in turn, from a timer that runs in that window's
''' message loop; a window nobody expected is cancelled and reported.
''' </summary>
Friend Module FileEditHelpers

    Private ReadOnly mSteps As New Queue(Of Action(Of Form))
    Private mLast As Form
    Private mWaited As Integer
    Private ReadOnly mFaults As New List(Of String)

    ''' <summary>
    ''' Runs a job with one step for each modal window it opens, in order; fails when a window is
    ''' left unanswered, one more opens, or a step fails.
    ''' </summary>
    Public Sub WithDialogs(ByVal job As Action, ByVal ParamArray steps() As Action(Of Form))
        mSteps.Clear() : mFaults.Clear() : mLast = Nothing
        For Each s As Action(Of Form) In steps
            mSteps.Enqueue(s)
        Next
        Dim tm As New Timer With {.Interval = 60}
        AddHandler tm.Tick, AddressOf OnTick
        tm.Start()
        Try
            job()
            Application.DoEvents()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Xunit.Assert.Empty(mFaults)
        Xunit.Assert.Equal(0, mSteps.Count)
    End Sub

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs)
        Dim top As Form = Nothing
        For Each f As Form In New ArrayList(Application.OpenForms)
            If f.Modal AndAlso f.Visible Then top = f
        Next
        If top Is Nothing Then Return
        ' The window answered last waits until its answer takes effect (or another window opens on it).
        If top Is mLast Then
            mWaited += 1
            If mWaited < 100 Then Return
            mFaults.Add("window left open: " & top.Text)
            top.DialogResult = DialogResult.Cancel
        End If
        mLast = top
        mWaited = 0
        If mSteps.Count = 0 Then
            mFaults.Add("unexpected window: " & top.Text)
            top.DialogResult = DialogResult.Cancel
            Return
        End If
        ' The step runs after this tick, so a window it opens in turn is answered by the next ticks.
        Dim stepToRun As Action(Of Form) = mSteps.Dequeue()
        top.BeginInvoke(New MethodInvoker(Sub()
                                              Try
                                                  stepToRun(top)
                                              Catch ex As Exception
                                                  mFaults.Add(top.Text & ": " & ex.Message)
                                                  top.DialogResult = DialogResult.Cancel
                                              End Try
                                          End Sub))
    End Sub

    ''' <summary>Clicks the window's button that reads text (access keys ignored).</summary>
    Public Function Press(ByVal text As String) As Action(Of Form)
        Return Sub(f As Form) FindControl(Of Button)(f, Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Function

    ''' <summary>Sets up a program dialog of type T, then clicks its button that reads text.</summary>
    Public Function Fill(Of T As Form)(ByVal setup As Action(Of T), Optional ByVal text As String = "Ok") As Action(Of Form)
        Return Sub(f As Form)
                   setup(CType(f, T))
                   Press(text)(f)
               End Sub
    End Function

    ''' <summary>Types a path in a file dialog's "File name" box and clicks Open or Save.</summary>
    Public Function PickFile(ByVal path As String) As Action(Of Form)
        Return Sub(f As Form)
                   ' Mono's dialog opens in the last folder it used (kept in ~/.mono/mwf_config) and refuses
                   ' every file while that folder no longer exists, so the file's folder is opened first.
                   Dim view As Object = GetType(FileDialog).GetField("mwfFileView", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(TestApp.Member(f, "owner"))
                   view.ChangeDirectory(Nothing, IO.Path.GetDirectoryName(path))
                   Dim lbl As Label = FindControl(Of Label)(f, Function(l) l.Text.Replace("&", "") = "File name:")
                   FindControl(Of ComboBox)(f, Function(c) Math.Abs(c.Top - lbl.Top) < 12).Text = path
                   FindControl(Of Button)(f, Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save").PerformClick()
               End Sub
    End Function

    Private Function FindControl(Of T As Control)(ByVal parent As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso match(CType(c, T)) Then Return CType(c, T)
            Dim inner As T = FindControl(Of T)(c, match)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Clicks a menu item of the main window, as a user does.</summary>
    Public Sub Choose(ByVal item As MenuItem)
        item.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A fresh drawing through File ▸ New, its page setup answered with the given paper, scale,
    ''' units and resolution (the dialog's defaults are A4, 1:1, mm, 300 dpi).
    ''' </summary>
    Public Sub FreshDrawing(Optional ByVal paper As String = "A4", Optional ByVal ratio As String = "1:1", Optional ByVal units As String = "mm", Optional ByVal dpi As String = "300")
        Dim f As frmMain = TestApp.MainForm()
        WithDialogs(Sub() Choose(f.mnNew), Fill(Of NewPageSetup)(Sub(d)
                                                                   d.cmboPaper.SelectedIndex = ItemIndex(d.cmboPaper, paper)
                                                                   d.cmboRatio.SelectedIndex = ItemIndex(d.cmboRatio, ratio)
                                                                   d.cmboUnits.SelectedIndex = ItemIndex(d.cmboUnits, units)
                                                                   d.cmboResolution.SelectedIndex = ItemIndex(d.cmboResolution, dpi)
                                                               End Sub))
    End Sub

    ''' <summary>The index of the list item whose name (Name, abbreviation or text) is text.</summary>
    Public Function ItemIndex(ByVal list As ComboBox, ByVal text As String) As Integer
        For i As Integer = 0 To list.Items.Count - 1
            Dim it As Object = list.Items(i)
            Dim name As String = If(TypeOf it Is String, CStr(it), If(TypeOf it Is NovoMeasurementUnit, CType(it, NovoMeasurementUnit).Unit.Abbreviation, CallByName(it, "Name", CallType.Get).ToString()))
            If name = text Then Return i
        Next
        Throw New ArgumentException("no item " & text)
    End Function

    ''' <summary>A rectangle of the program, drawn from corner to corner as its tool draws it, added to the active layer (of the shared main window unless another is given).</summary>
    Public Function AddRectangle(ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, Optional ByVal onto As frmMain = Nothing) As NovoRectangle
        Dim r As New NovoRectangle
        Dim clicks As New Queue
        clicks.Enqueue(New PointF(x, y))
        r.DrawObject(New PointF(x + w, y + h), clicks)
        Dim target As frmMain = If(onto, TestApp.MainForm())
        target.pnlView.drawDocument.ActiveLayer.AddChild(r)
        Return r
    End Function

    ''' <summary>A new temporary file name with the extension given (the file does not exist).</summary>
    Public Function TempName(ByVal extension As String) As String
        Dim p As String = IO.Path.Combine(IO.Path.GetTempPath(), "evbenia-" & Guid.NewGuid().ToString("N") & extension)
        Return p
    End Function

    ''' <summary>
    ''' A second main window built behind the licence check as TestApp builds the first, started with
    ''' a drawing named on the command line; it becomes mainFrm until it is closed.
    ''' </summary>
    Public Function StartWith(ByVal argFileName As String) As frmMain
        Dim f As frmMain = CType(FormatterServices.GetUninitializedObject(GetType(frmMain)), frmMain)
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(f, Nothing)
        GetType(frmMain).GetProperty("DManager", flags).SetValue(f, New NovoDrawingManager, Nothing)
        GetType(frmMain).GetMethod("InitializeComponent", flags).Invoke(f, Nothing)
        AddHandler f.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), f, "frmMain_Load"), EventHandler)
        mdGlobals.mainFrm = f
        f.argFileName = argFileName
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Makes the shared main window mainFrm again, after a second one was closed.</summary>
    Public Sub BackToMainWindow()
        mdGlobals.mainFrm = TestApp.MainForm()
    End Sub

End Module
