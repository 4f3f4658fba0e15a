Imports System.Reflection
Imports Evbenia

''' <summary>
''' The steps of the toolbox tests (members of their base class, so they clash with no other test
''' file's helpers): a new drawing through File ▸ New, a click on a tool button, and mouse presses,
''' moves and releases at page points (millimetres), given to the view with the pointer placed
''' where the view reads it.
''' </summary>
Public MustInherit Class ToolboxSteps

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>The drawing view of the main window.</summary>
    Protected Shared Function View() As NovoView
        Return TestApp.MainForm().pnlView.DrawingView
    End Function

    ''' <summary>The document of the main window.</summary>
    Protected Shared Function Doc() As Nevron.Diagram.NDrawingDocument
        Return TestApp.MainForm().pnlView.drawDocument
    End Function

    ''' <summary>
    ''' Answers the next modal dialog of type T: when it is open, fills it in (setup) and clicks its
    ''' button named buttonName.
    ''' </summary>
    Protected Shared Sub Answer(Of T As Form)(ByVal buttonName As String, Optional ByVal setup As Action(Of T) = Nothing)
        Dim tm As New Timer With {.Interval = 50}
        Dim tries As Integer = 0
        AddHandler tm.Tick, Sub()
                                tries += 1
                                For Each f As Form In Application.OpenForms
                                    If TypeOf f Is T AndAlso f.Visible Then
                                        tm.Stop()
                                        tm.Dispose()
                                        If setup IsNot Nothing Then setup(CType(f, T))
                                        CType(TestApp.Member(f, buttonName), Button).PerformClick()
                                        Return
                                    End If
                                Next
                                If tries > 100 Then tm.Stop() : tm.Dispose()
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>
    ''' Answers the next open-file dialog: types the path into its file name box and clicks Open.
    ''' </summary>
    Protected Shared Sub AnswerOpenFile(ByVal path As String)
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If f.Modal AndAlso f.GetType().GetField("owner", Flags) IsNot Nothing Then
                                        tm.Stop()
                                        tm.Dispose()
                                        PickFile(path)(f)
                                        Return
                                    End If
                                Next
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>File ▸ New with the page setup's own defaults confirmed.</summary>
    Protected Shared Sub NewDrawing()
        Dim f As frmMain = TestApp.MainForm()
        Answer(Of NewPageSetup)("btnOk")
        TestApp.CallMember(f, "mnNew_Click", f, EventArgs.Empty)
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks a tool button of the toolbox panel (e.g. "btnLineTool").</summary>
    Protected Shared Sub PickTool(ByVal button As String)
        Dim b As Control = CType(TestApp.Member(TestApp.MainForm().pnlToolBox, button), Control)
        GetType(Control).GetMethod("OnClick", Flags).Invoke(b, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>The view pixel that shows a page point; the pointer is placed on it.</summary>
    Private Shared Function Place(ByVal p As PointF) As Point
        Dim m As MethodInfo = GetType(Nevron.Diagram.WinForm.NView).GetMethod("SceneToDevice", Flags, Nothing, New Type() {GetType(PointF)}, Nothing)
        Dim d As Point = Point.Round(CType(m.Invoke(View(), New Object() {p}), PointF))
        Cursor.Position = View().PointToScreen(d)
        Return d
    End Function

    Private Shared Sub Send(ByVal handler As String, ByVal p As PointF, ByVal button As MouseButtons)
        Dim d As Point = Place(p)
        GetType(Control).GetMethod(handler, Flags).Invoke(View(), New Object() {New MouseEventArgs(button, If(handler = "OnMouseMove", 0, 1), d.X, d.Y, 0)})
        Application.DoEvents()
    End Sub

    ''' <summary>Presses a button at a page point.</summary>
    Protected Shared Sub Down(ByVal x As Single, ByVal y As Single, Optional ByVal button As MouseButtons = MouseButtons.Left)
        Send("OnMouseDown", New PointF(x, y), button)
    End Sub

    ''' <summary>Moves the pointer to a page point, with a button held or none.</summary>
    Protected Shared Sub MoveTo(ByVal x As Single, ByVal y As Single, Optional ByVal button As MouseButtons = MouseButtons.None)
        Send("OnMouseMove", New PointF(x, y), button)
    End Sub

    ''' <summary>Releases a button at a page point.</summary>
    Protected Shared Sub Up(ByVal x As Single, ByVal y As Single, Optional ByVal button As MouseButtons = MouseButtons.Left)
        Send("OnMouseUp", New PointF(x, y), button)
    End Sub

    ''' <summary>Presses at one page point, drags to another through its midpoint and releases there.</summary>
    Protected Shared Sub Drag(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        Down(x1, y1)
        MoveTo((x1 + x2) / 2, (y1 + y2) / 2, MouseButtons.Left)
        MoveTo(x2, y2, MouseButtons.Left)
        Up(x2, y2)
    End Sub

    ''' <summary>A click (press, move onto the point, release) as a multi-point tool takes each point.</summary>
    Protected Shared Sub ClickAt(ByVal x As Single, ByVal y As Single, Optional ByVal button As MouseButtons = MouseButtons.Left)
        Down(x, y, button)
        MoveTo(x, y)
        Up(x, y, button)
    End Sub

    ''' <summary>The page point the view reads for a page point (the pixel it falls on).</summary>
    Protected Shared Function Seen(ByVal x As Single, ByVal y As Single) As PointF
        Place(New PointF(x, y))
        Return View().GetMousePositionInScene()
    End Function

    ''' <summary>The children of the markup layer (where drawing tools draw).</summary>
    Protected Shared Function Markup() As Nevron.Dom.NNodeList
        Return CType(Doc().Layers.GetChildByName("MarkupLayer", 0), Nevron.Diagram.NLayer).Children(Nothing)
    End Function

    ''' <summary>Sets a property by the name the properties palette shows, as the palette writes it.</summary>
    Protected Shared Sub SetProp(ByVal obj As Object, ByVal name As String, ByVal value As Object)
        Dim pm As New PropManager(obj)
        For Each d As System.ComponentModel.PropertyDescriptor In System.ComponentModel.TypeDescriptor.GetProperties(pm)
            If d.DisplayName = name Then d.SetValue(pm, value) : Return
        Next
        Throw New ArgumentException(name)
    End Sub

    ''' <summary>Reads a property by the name the properties palette shows.</summary>
    Protected Shared Function GetProp(ByVal obj As Object, ByVal name As String) As Object
        Dim pm As New PropManager(obj)
        For Each d As System.ComponentModel.PropertyDescriptor In System.ComponentModel.TypeDescriptor.GetProperties(pm)
            If d.DisplayName = name Then Return d.GetValue(pm)
        Next
        Throw New ArgumentException(name)
    End Function

    ''' <summary>Holds or releases Shift on the view.</summary>
    Protected Shared Sub Shift(ByVal held As Boolean)
        Dim m As String = If(held, "OnKeyDown", "OnKeyUp")
        GetType(Control).GetMethod(m, Flags).Invoke(View(), New Object() {New KeyEventArgs(If(held, Keys.ShiftKey Or Keys.Shift, Keys.ShiftKey))})
    End Sub

End Class
