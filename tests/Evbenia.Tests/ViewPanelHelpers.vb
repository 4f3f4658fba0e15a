Imports Evbenia

' What the view and palette tests do as a user would: answer a modal dialog, click a toolbar
' tool by its key, start a new drawing, put shapes on the markup layer, select.
Partial Public Class ViewPanelTests

    ''' <summary>
    ''' Answers the next modal dialog: a timer finds the open modal form and clicks the button with
    ''' the given caption, or closes the form when the caption is Nothing. The form found is given
    ''' to look (if set) first.
    ''' </summary>
    Private Shared Sub Answer(ByVal caption As String, Optional ByVal look As Action(Of Form) = Nothing)
        Dim t As New Timer()
        t.Interval = 50
        AddHandler t.Tick, Sub()
                               For Each dlg As Form In Application.OpenForms
                                   If Not dlg.Modal OrElse Not dlg.Visible Then Continue For
                                   t.Stop()
                                   If look IsNot Nothing Then look(dlg)
                                   Dim b As Button = FindButton(dlg, caption)
                                   If b Is Nothing Then dlg.Close() Else b.PerformClick()
                                   Return
                               Next
                           End Sub
        t.Start()
    End Sub

    Private Shared Function FindButton(ByVal parent As Control, ByVal caption As String) As Button
        If caption Is Nothing Then Return Nothing
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = caption Then Return CType(c, Button)
            Dim inner As Button = FindButton(c, caption)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>The toolbar item showing the tool with the key, as the user sees it.</summary>
    Private Shared Function Tool(ByVal parent As Control, ByVal key As String) As ToolStripItem
        For Each c As Control In parent.Controls
            If TypeOf c Is ToolStrip Then
                For Each item As ToolStripItem In CType(c, ToolStrip).Items
                    If item.Name = key Then Return item
                Next
            End If
            Dim inner As ToolStripItem = Tool(c, key)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>The toolbar strip of the toolbar with the key.</summary>
    Private Shared Function Strip(ByVal f As frmMain, ByVal key As String) As ToolStrip
        Return CType(f._frmMain_Toolbars_Dock_Area_Top.Controls(key), ToolStrip)
    End Function

    ''' <summary>File > New answered with the page setup's own defaults; gives an empty page.</summary>
    Private Shared Function NewDrawing() As frmMain
        Dim f As frmMain = TestApp.MainForm()
        Answer("Ok")
        f.mnNew.PerformClick()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>A rectangle on the markup layer, as one drawn with the rectangle tool.</summary>
    Private Shared Function AddRectangle(ByVal f As frmMain, ByVal x As Single, ByVal y As Single) As NovoRectangle
        Dim r As New NovoRectangle()
        r.Bounds = New RectangleF(x, y, 40, 30)
        r.AddToDocument(f.pnlView.SetMarkupLayer())
        Return r
    End Function

    ''' <summary>Clicks a button-like control of a palette (raises its Click).</summary>
    Private Shared Sub Press(ByVal c As Control)
        TestApp.CallMember(c, "OnClick", EventArgs.Empty)
        Application.DoEvents()
    End Sub

    ''' <summary>The select tool's mouse-up: the view reports the selection and the panels follow it.</summary>
    Private Shared Sub Selected(ByVal f As frmMain)
        TestApp.CallMember(f, "ItemsSelected", f.pnlView, f.pnlView.DrawingView.Selection.Nodes.ToArray(GetType(Object)))
        Application.DoEvents()
    End Sub

    ''' <summary>Whether the picture shows some red.</summary>
    Private Shared Function HasRed(ByVal b As Bitmap) As Boolean
        For x As Integer = 0 To b.Width - 1
            For y As Integer = 0 To b.Height - 1
                Dim c As Color = b.GetPixel(x, y)
                If c.R > 200 AndAlso c.G < 60 AndAlso c.B < 60 Then Return True
            Next
        Next
        Return False
    End Function

End Class
