' Handles the main form's menu and toolbar commands for the drawing: showing and hiding panes and
' toolbars, new, open and save, PDF background import, page setup and rotation, printing, z-order,
' undo and redo, and the clipboard. Most commands act on pnlView's document, view and history
' service, then re-fit the zoom through pnlZoom. The toolbar's ToolClick handler dispatches each
' tool key to the matching menu handler, so menu and toolbar share one code path. The status label
' statFileName holds the current path, or "New Document", which decides whether saving asks for a
' name. Copy and paste of objects and of background regions switch each other's menu items off, so
' only one kind of paste is offered at a time.
Imports Nevron.Diagram
Imports Nevron.Diagram.WinForm
Imports Nevron.GraphicsCore

Imports Nevron.Utility
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win
Imports System.IO


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "Delete objects, and reorder z planes"

    ''' <summary>
    ''' Toggles the docked pane at index 1 of the dock manager. The Checked state read here is the
    ''' state before the click, so a checked item closes the pane and is then cleared.
    ''' </summary>
    Private Sub mnPropertiesPalette_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnPropertiesPalette.Click
        Dim c As Infragistics.Win.UltraWinDock.DockableControlPane
        c = UltraDockManager1.ControlPanes(1)

        If mnPropertiesPalette.Checked Then
            c.Close()
        Else
            c.Show()
        End If

        mnPropertiesPalette.Checked = Not mnPropertiesPalette.Checked
    End Sub

    Private Sub mnOperationTB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnOperationTB.Click
        ' The toolbar's new visibility is the inverse of the old check state, and the check is
        ' then flipped, so the item and the toolbar stay in step. The three handlers below follow
        ' the same pattern for their toolbars.
        infToolbarManager.Toolbars("MainToolBar").Visible = Not mnOperationTB.Checked
        mnOperationTB.Checked = Not mnOperationTB.Checked
    End Sub

    Private Sub mnArrangeTB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnArrangeTB.Click
        infToolbarManager.Toolbars("Arrange ToolBar").Visible = Not mnArrangeTB.Checked
        mnArrangeTB.Checked = Not mnArrangeTB.Checked
    End Sub
    Private Sub mnTextTB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnTextTB.Click
        infToolbarManager.Toolbars("Text Toolbar").Visible = Not mnTextTB.Checked
        mnTextTB.Checked = Not mnTextTB.Checked
    End Sub
    Private Sub mnViewTB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnViewTB.Click
        infToolbarManager.Toolbars("View Toolbar").Visible = Not mnViewTB.Checked
        mnViewTB.Checked = Not mnViewTB.Checked

    End Sub

#End Region

#Region " file shell operations "


    Private Sub mnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnSave.Click

        ' Until a drawing has been saved or opened, the status label still reads "New Document",
        ' so saving goes through Save As to get a file name. Otherwise the drawing is written back
        ' to the path shown in the label.
        If statFileName.Text = "New Document" Or statFileName.Text Is Nothing Then
            mnSaveAs_Click(sender, e)
        Else
            mainFrm.pnlView.SaveDrawing(statFileName.Text)

        End If

    End Sub
    ''' <summary>
    ''' Opens a .nvo drawing, marks it clean, records its path for later saves and fits it to the
    ''' window. If the drawing has objects, it also switches to the select tool and loads the first
    ''' object of the active layer into the properties panel.
    ''' </summary>
    Private Sub mnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnOpen.Click

        Dim dlg As New OpenFileDialog()
        dlg.Filter = "Evbenia Files|*.nvo"
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            pnlView.Visible = True
            mainFrm.pnlView.OpenDrawing(dlg.FileName)
            GC.Collect()
            Application.DoEvents()
            ' Dirty is cleared after loading, so a freshly opened file does not count as modified
            ' when a later command checks Dirty before clearing.
            pnlView.DrawingView.Dirty = False
            statFileName.Text = dlg.FileName
            pnlZoom.ZoomFTW()

            ' On an empty active layer there is no object to show in the properties panel, so the
            ' handler stops before Children(...)(0) is indexed.
            If pnlView.drawDocument.ActiveLayer.ChildrenCount = 0 Then
                Exit Sub
            End If
            pnlToolBox.SelectTool(ToolboxPanel.Shapes.shpSELECT)
            pnlProperties.SetObjectProperties(pnlView.drawDocument.ActiveLayer.Children(Nothing)(0))
            DrawingComplete(Nothing, ToolboxPanel.Shapes.shpSELECT, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Imports a PDF page as the drawing background. The custom open dialog carries an extra
    ''' page-setup control that supplies the scale ratio, unit and resolution used below.
    ''' </summary>
    Private Sub mnImportBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnImportBackground.Click

        Dim pdfNames() As String
        Dim dlg As New CustomFileOpen()
        dlg.Filter = "PDF Files|*.pdf"

        dlg.ExtendedControl = New ImportPageSetupUS
        dlg.Filter = "PDF Files|*.pdf"

        ' The warning is shown only when the drawing has unsaved changes; a clean drawing is
        ' replaced without asking.
        If pnlView.DrawingView.Dirty = True Then
            If MsgBox("This process will clear the current drawing do you wish to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If


        If dlg.ShowDialog() = DialogResult.OK Then

            Application.DoEvents()
            ' Scale, resolution, the background and the grid change happen inside one history
            ' transaction, which the Commit below closes.
            pnlView.drawDocument.HistoryService.StartTransaction("ImportBg Object")

            _CurrentScaleFactor = dlg.Ratio
            pnlView.SetEvbeniaScale(NMetricUnit.Millimeter, dlg.MeasurementUnit.Unit, dlg.Ratio)

            pnlView.drawDocument.Resolution = CSng(dlg.Resolution)


            Application.DoEvents()
            ' The wait cursor is shown only around SetBackGround, which loads the chosen file into
            ' the background.
            Me.Cursor = Cursors.WaitCursor
            SetBackGround(dlg.FileName, 1)
            Me.Cursor = Cursors.Default
            ' The path is split on both slash kinds to get the file name for the status bar, for
            ' example "C:\plans/site.pdf" gives "site.pdf", which shows as "PDF: site".
            pdfNames = dlg.FileName.Split("\"c, "/"c)
            statPDF.Text = "PDF: " & pdfNames(pdfNames.Length - 1).Replace(".pdf", "")
            pnlView.DrawingView.Grid.Visible = False
            pnlView.drawDocument.HistoryService.Commit()
            mainFrm.pnlView.Visible = True
            mainFrm.pnlZoom.ZoomFTW()

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Routes a toolbar click by its tool key to the same handler the matching menu item uses. Some
    ''' handlers are passed Me and Nothing, so the handlers reached that way do not use their
    ''' arguments. Undo and Redo are handled inline and refresh the enabled state of the menu items.
    ''' </summary>
    Private Sub infToolbarManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles infToolbarManager.ToolClick

        Dim data As String = (CType(e, Infragistics.Win.UltraWinToolbars.ToolEventArgs).Tool.Key)
        Dim f As Nevron.GraphicsCore.NMeasurementUnit
        Select Case data

            Case "keyNewDrawing"
                mnNew_Click(sender, e)
            Case "keyOpenDrawing"
                mnOpen_Click(Me, Nothing)
            Case "keySaveDrawing"
                mnSave_Click(Me, Nothing)

            Case "keyImportBG"
                mnImportBackground_Click(sender, e)
            Case "keyToPDF"
                mnExportToPDF_Click(Me, Nothing)
            Case "keyPrint"
                mnPrint_Click(Me, Nothing)

            Case "keyCut"
                mnCut_Click(Me, Nothing)

            Case "keyCopy"
                mnCopy_Click(Me, Nothing)

            Case "keyPaste"
                mnPaste_Click(Me, Nothing)

            Case "keyUndo"
                pnlView.drawDocument.HistoryService.Undo()
                ' After each undo or redo the menu items follow the history service's CanUndo and
                ' CanRedo, so an exhausted stack disables its item.
                mnUndo.Enabled = pnlView.drawDocument.HistoryService.CanUndo
                mnRedo.Enabled = pnlView.drawDocument.HistoryService.CanRedo

            Case "keyRedo"
                pnlView.drawDocument.HistoryService.Redo()
                mnUndo.Enabled = pnlView.drawDocument.HistoryService.CanUndo
                mnRedo.Enabled = pnlView.drawDocument.HistoryService.CanRedo


                '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
                ' this handles the page setup dlg and fit to page..
            Case "Page Setup"
                dopagesetup()
            Case "Fit"
                mnFitToPage_Click(Me, Nothing)
            Case "Evbenia Online"
                mnEvbeniaOnline_Click(sender, New EventArgs)
            Case "Bring to Front"
                arange(Arrange.Front)

            Case "Bring Forward"
                arange(Arrange.Forward)

            Case "Send Back"
                arange(Arrange.Backward)

            Case "Send to Back"
                arange(Arrange.Back)
            Case "Typeface"
                SetTypeFace()
            Case "Font Size"

            Case "Bold"
                SetTypeFace()
            Case "Italic"
                SetTypeFace()
            Case "Zoom Panel"
                mnZoomPalette_Click(Nothing, New EventArgs)
            Case "Zoom In"
                pnlZoom.zoomIn()
            Case "Zoom Out"
                pnlZoom.zoomOut()
            ' The list item's key is matched against the metric preset abbreviations first, then
            ' the imperial ones. The first match sets both rulers and returns. If nothing matches,
            ' the rulers fall back to pixels.
            Case "UnitsList"


                'look for something that has a key that is text
                'set it on the ruler here!
                For Each f In NDrawingScaleSystemPreset.MetricUnits
                    If f.Abbreviation = e.ListToolItem.Key Then
                        ' LockRefresh wraps the two ruler changes so the view is not redrawn
                        ' between setting the horizontal and the vertical ruler.
                        pnlView.DrawingView.LockRefresh = True
                        pnlView.DrawingView.HorizontalRuler.MeasurementUnit = f
                        pnlView.DrawingView.VerticalRuler.MeasurementUnit = f
                        pnlView.DrawingView.LockRefresh = False
                        Exit Sub
                    End If
                Next

                For Each f In NDrawingScaleSystemPreset.ImperialUnits
                    If f.Abbreviation = e.ListToolItem.Key Then
                        pnlView.DrawingView.LockRefresh = True
                        pnlView.DrawingView.HorizontalRuler.MeasurementUnit = f
                        pnlView.DrawingView.VerticalRuler.MeasurementUnit = f
                        pnlView.DrawingView.LockRefresh = False
                        Exit Sub
                    End If
                Next
                pnlView.DrawingView.HorizontalRuler.MeasurementUnit = NGraphicsUnit.Pixel
                pnlView.DrawingView.VerticalRuler.MeasurementUnit = NGraphicsUnit.Pixel
                pnlView.Refresh()

            Case "keyPrintPreview"
                mnPrintPreview_Click(sender, New EventArgs)
            Case "Copy Background"
                mnCopyBackground_Click(sender, New EventArgs)
            Case "Paste Background"
                mnPasteBackground_Click(sender, New EventArgs)
            Case "Snapshot"
                mnSnapShot_Click(sender, New EventArgs)
            Case "Evbenia Contact"
                mnContactUs_Click(sender, New EventArgs)
            Case "Rotate Page"
                mnRotatePage_Click(sender, New EventArgs)
        End Select
    End Sub

    ''' <summary>
    ''' Moves every selected node one step or all the way in z-order, then redraws all views once.
    ''' The nodes are reached by index through an Object variable, so the z-order methods are
    ''' late-bound calls. With nothing selected, nothing happens.
    ''' </summary>
    Private Sub arange(ByVal a As Arrange)

        Dim selectedtag As Object
        Dim i As Integer
        If Me.pnlView.DrawingView.Selection.NodesCount > 0 Then

            ' i starts at 0 (the default for Integer) and walks the selection by index, calling
            ' the same arrange method on each node in selection order.
            While Me.pnlView.DrawingView.Selection.NodesCount > i
                selectedtag = Me.pnlView.DrawingView.Selection.Nodes.Item(i)
                Select Case a
                    Case Arrange.Forward
                        selectedtag.BringForward()

                    Case Arrange.Front
                        selectedtag.BringToFront()


                    Case Arrange.Back
                        selectedtag.SendToBack()

                    Case Arrange.Backward
                        selectedtag.SendBackward()

                End Select

                i += 1
            End While
            pnlView.drawDocument.SmartRefreshAllViews()
            Application.DoEvents()

        End If

    End Sub

    ''' <summary>
    ''' A new drawing is set up only when the new-page dialog returns True. Afterwards the document
    ''' is cleared, marked clean, the grid is shown and both history stacks are emptied, so undo
    ''' cannot reach the previous drawing.
    ''' </summary>
    Private Sub mnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnNew.Click

        If doNewPageSetup(False) Then
            pnlView.clearDocument()
            ' This exact text is what Save tests to decide whether to ask for a file name.
            statFileName.Text = "New Document"
            pnlView.DrawingView.Dirty = False
            pnlView.DrawingView.Grid.Visible = True
            pnlView.NDrawingDocument1.SmartRefreshAllViews()
            pnlView.drawDocument.HistoryService.RedoStack.Clear()
            pnlView.drawDocument.HistoryService.UndoStack.Clear()
            pnlView.Visible = True
            pnlZoom.ZoomFTW()

        End If
        Application.DoEvents()
    End Sub

    Private Sub mnFitToPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnFitToPage.Click

        pnlZoom.ZoomFTW()

    End Sub

    ''' <summary>
    ''' Turns the page a quarter turn by swapping the document's width and height. When the page has
    ''' objects or an image background, the content is first flattened to one bitmap, the document
    ''' is cleared, and the bitmap is rotated 90 degrees and set back as the background.
    ''' </summary>
    Private Sub mnRotatePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnRotatePage.Click
        Dim temp As String = System.IO.Path.GetTempFileName
        Dim pw As Single
        Dim ph As Single


        ' Either condition is enough to need flattening; an empty page with a plain background
        ' only swaps its dimensions, as in the Else branch.
        If pnlView.drawDocument.ActiveLayer.ChildrenCount(Nothing) > 0 Or pnlView.drawDocument.BackgroundStyle.FillStyle.FillStyleType = FillStyleType.Image Then
            Dim res As MsgBoxResult = MsgBox("Rotating the page will result in the document flattened" & vbCrLf & "Do you wish to continue?", MsgBoxStyle.YesNo)
            If res = MsgBoxResult.No Then
                Exit Sub
            End If

            ' The page is captured as a bitmap before clearDocument runs, because clearing removes
            ' the objects being captured. A Nothing result stops the rotation before anything is
            ' changed.
            Dim bi As Bitmap = mainFrm.pnlView.GetDocAsImageForRotate()
            If bi Is Nothing Then
                Exit Sub
            End If
            pnlView.SetMarkupLayer()
            mainFrm.pnlView.clearDocument()


            pw = CSng(pnlView.drawDocument.Width)
            ph = CSng(pnlView.drawDocument.Height)

            ' Width and height are swapped, for example a 210 by 297 page becomes 297 by 210.
            pnlView.drawDocument.Width = ph
            pnlView.drawDocument.Height = pw
            ' The previous background bitmap reference is dropped and collection runs before the
            ' new bitmaps are created.
            FillBitmap = Nothing
            GC.Collect()
            Application.DoEvents()
            GC.Collect()
            Application.DoEvents()
            Dim stream As New System.IO.MemoryStream
            bi.Save(stream, System.Drawing.Imaging.ImageFormat.Bmp)

            ' The captured bitmap is passed to the imaging library as an in-memory BMP, and the
            ' document resolution is stamped on it in dots per inch.
            Dim im As New Atalasoft.Imaging.AtalaImage(stream)

            im.Resolution = New Atalasoft.Imaging.Dpi(CInt(pnlView.drawDocument.Resolution), CInt(pnlView.drawDocument.Resolution), Atalasoft.Imaging.ResolutionUnit.PixelsPerInch)

            ' Rotates by 90 degrees with bilinear interpolation; any area the rotation leaves
            ' uncovered is filled with white.
            Dim rc As New Atalasoft.Imaging.ImageProcessing.Transforms.RotateCommand(90, Atalasoft.Imaging.ImageProcessing.InterpolationMode.Bilinear, Color.White)
            Dim im2 As Atalasoft.Imaging.AtalaImage = rc.ApplyToImage(im)
            ' The rotated image gets the document resolution again before it is encoded as an
            ' uncompressed BMP.
            im2.Resolution = New Atalasoft.Imaging.Dpi(CInt(pnlView.drawDocument.Resolution), CInt(pnlView.drawDocument.Resolution), Atalasoft.Imaging.ResolutionUnit.PixelsPerInch)
            stream.Close()
            Dim encoder As New Atalasoft.Imaging.Codec.BmpEncoder(Atalasoft.Imaging.Codec.BmpCompression.None)
            Dim send_stream As New System.IO.MemoryStream
            im2.Save(send_stream, encoder, Nothing)
            ' The stream is rewound to the start, because Save left its position at the end and
            ' the Bitmap constructor reads from the current position.
            send_stream.Seek(0, IO.SeekOrigin.Begin)

            ' send_stream stays open, since a GDI+ Bitmap built from a stream needs that stream
            ' for as long as the bitmap lives.
            Dim im1 As New Bitmap(send_stream)
            SetBackGround(im1, 1)
            FillBitmap = im1
            ' Both history stacks are emptied and both menu items disabled, so undo cannot step
            ' back past the flatten.
            mnUndo.Enabled = False
            pnlView.drawDocument.HistoryService.UndoStack.Clear()
            pnlView.drawDocument.HistoryService.RedoStack.Clear()
            mnRedo.Enabled = False

        Else
            pw = CSng(pnlView.drawDocument.Width)
            ph = CSng(pnlView.drawDocument.Height)

            pnlView.drawDocument.Width = ph
            pnlView.drawDocument.Height = pw
        End If

        pnlZoom.ZoomFTW()
    End Sub
    ''' <summary>
    ''' Undo and redo from the menu behave like the toolbar keys: one history step, then both items
    ''' follow CanUndo and CanRedo.
    ''' </summary>
    Private Sub mnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnUndo.Click

        pnlView.drawDocument.HistoryService.Undo()
        mnUndo.Enabled = pnlView.drawDocument.HistoryService.CanUndo()
        mnRedo.Enabled = pnlView.drawDocument.HistoryService.CanRedo()
    End Sub

    Private Sub mnRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnRedo.Click

        pnlView.drawDocument.HistoryService.Redo()
        mnUndo.Enabled = pnlView.drawDocument.HistoryService.CanUndo()
        mnRedo.Enabled = pnlView.drawDocument.HistoryService.CanRedo()
    End Sub
    Private Sub mnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnSelectAll.Click

        ' Selects every child of the active layer only; objects on other layers are not selected.
        pnlView.DrawingView.Selection.MultiSelect(pnlView.drawDocument.ActiveLayer.Children(Nothing))
        pnlView.DrawingView.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub mnShowRulers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnShowRulers.Click

        ' The check mark is flipped first and then copied to both rulers, so they always share its
        ' state.
        mnShowRulers.Checked = Not mnShowRulers.Checked
        pnlView.DrawingView.VerticalRuler.Visible = mnShowRulers.Checked
        pnlView.DrawingView.HorizontalRuler.Visible = mnShowRulers.Checked

    End Sub
    ''' <summary>
    ''' Receives the pointer position raised by the view's MouseOnView event and shows it in the X
    ''' and Y status panes.
    ''' </summary>
    Private Sub setXYonStat(ByVal x As Long, ByVal y As Long) Handles pnlView.MouseOnView

        statX.Text = "X: " & x
        statY.Text = "Y: " & y

    End Sub

    ''' <summary>
    ''' Prints the view's print document after the standard print dialog, with landscape set when
    ''' the page is wider than tall; a square page stays portrait. Printing itself is passed the
    ''' stored _SelectedPaper value.
    ''' </summary>
    Private Sub mnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnPrint.Click

        Dim p As New PrintDialog()

        p.AllowSomePages = False
        p.ShowHelp = False
        p.Document = pnlView.GetPrintDoc
        If pnlView.drawDocument.Width > pnlView.drawDocument.Height Then
            p.Document.DefaultPageSettings.Landscape = True
        End If


        p.AllowSomePages = False

        If p.ShowDialog() = DialogResult.OK Then
            mainFrm.pnlView.Print(_SelectedPaper)
        End If

    End Sub

    ''' <summary>
    ''' Shows a print preview of the drawing's print document, landscape when the page is wider
    ''' than tall (as Print).
    ''' </summary>
    Private Sub mnPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnPrintPreview.Click
        Dim p As New PrintPreviewDialog()

        p.Document = pnlView.GetPrintDoc
        If pnlView.drawDocument.Width > pnlView.drawDocument.Height Then
            p.Document.DefaultPageSettings.Landscape = True
        End If
        p.ShowDialog()
    End Sub
    ''' <summary>
    ''' Copies the background under the current marquee to the clipboard as a bitmap. A zero-width
    ''' marquee does nothing, and a failed copy just removes the marquee.
    ''' </summary>
    Private Sub mnCopyBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnCopyBackground.Click

        If pnlView.GetMarquee.Width = 0 Then
            Exit Sub
        End If
        Dim image As Bitmap = pnlView.CopyBackground(pnlView.GetMarquee, False)
        If image Is Nothing Then
            pnlView.RemoveMarquee()
            Exit Sub
        End If
        ' True keeps the image on the clipboard after the program exits. The DataObject wrapper lets
        ' Mono's clipboard hold the bitmap too.
        Clipboard.SetDataObject(New DataObject(image), True)
        pnlView.RemoveMarquee()
        ' After a background copy only Paste Background stays available: Copy Background and
        ' ordinary Paste are disabled.
        mainFrm.mnCopyBackground.Enabled = False
        mainFrm.mnPasteBackground.Enabled = True
        mnPaste.Enabled = False
    End Sub
    ''' <summary>
    ''' Pastes the clipboard bitmap as a NovoBGpaste object on the background layer and selects it.
    ''' A clipboard without a bitmap leaves the drawing unchanged.
    ''' </summary>
    Private Sub mnPasteBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnPasteBackground.Click


        Dim image As Bitmap = CType(Clipboard.GetDataObject().GetData(GetType(Bitmap)), Bitmap)
        Dim fakeBG As New NovoBGpaste
        If image Is Nothing Then
            Exit Sub
        End If
        ' The fill uses a 32-bit ARGB clone of the whole image rather than the clipboard bitmap
        ' itself.
        fakeBG.Style.FillStyle = New NImageFillStyle(image.Clone(New Rectangle(0, 0, image.Width, image.Height), System.Drawing.Imaging.PixelFormat.Format32bppArgb))
        ' Pixel size is divided by getDi's value for the document unit; for example, 800 pixels
        ' with a getDi value of 4 gives a width of 200.
        fakeBG.Width = image.Width / mdGlobals.getDi(pnlView.drawDocument.MeasurementUnit)
        fakeBG.Height = image.Height / mdGlobals.getDi(pnlView.drawDocument.MeasurementUnit)
        ' The marquee layer is emptied and the background layer made active, so AddChild places
        ' the pasted object on the background layer.
        pnlView.SetMarqueeLayer.RemoveAllChildren()
        pnlView.SetBackGroundLayer()
        pnlView.drawDocument.ActiveLayer.AddChild(fakeBG)
        pnlView.DrawingView.WaitForDeselect = True
        pnlView.DrawingView.Selection.SingleSelect(fakeBG)
        mainFrm.mnCopyBackground.Enabled = False
        mainFrm.mnPasteBackground.Enabled = False
    End Sub
    ''' <summary>
    ''' Stores the selected objects on the clipboard as the string returned by CopySelectedObjects
    ''' and enables Paste, which reads that string back; Paste Background is disabled at the same
    ''' time.
    ''' </summary>
    Private Sub mnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnCopy.Click

        Dim copied As String = pnlView.CopySelectedObjects
        Clipboard.SetDataObject(copied, True)
        mnPaste.Enabled = True
        mnPasteBackground.Enabled = False
    End Sub

    ''' <summary>
    ''' Passes the clipboard text to PasteObjects, unless the view reports an edit window open.
    ''' </summary>
    Private Sub mnPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnPaste.Click

        Dim id As String = CStr(Clipboard.GetDataObject().GetData(GetType(String)))
        If pnlView.DrawingView.isEditWindow = True Then
            Exit Sub
        End If

        pnlView.PasteObjects(id)
        pnlView.DrawingView.Refresh()
        Application.DoEvents()

    End Sub

    Private Sub mnPageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnPageSetup.Click
        dopagesetup()

    End Sub

    ''' <summary>
    ''' Shows the page setup dialog and, on OK, applies its resolution, unit and ratio to the
    ''' document and view, turns off automatic bounds, fits the zoom and updates the status bar. It
    ''' returns True on OK. On Cancel it only makes the view visible and exits, returning False, the
    ''' default Boolean value.
    ''' </summary>
    Private Function dopagesetup(Optional ByVal showWarnings As Boolean = True) As Boolean

        Dim ps As New PageSetup

        If ps.ShowDialog(Me) = DialogResult.OK Then
            Dim prevres As Integer = CInt(pnlView.drawDocument.Resolution)

            pnlView.drawDocument.Resolution = CSng(ps.PageResolution)

            'SETS THE VIEW SCALE
            pnlView.SetEvbeniaScale(NMetricUnit.Millimeter, ps.PageUnits, ps.PageRatio)
            ' _CurrentScaleFactor holds the page ratio shown in the status bar, for example a
            ' ratio of 100 shows as "1:100".
            _CurrentScaleFactor = ps.PageRatio
            pnlView.SetEvbeniaScale(NMetricUnit.Millimeter, ps.PageUnits, ps.PageRatio)
            pnlView.drawDocument.Resolution = CSng(ps.PageResolution)
            ' AutoBoundsMode.None stops the document from resizing its bounds on its own, so the
            ' page size set up here stays as it is.
            pnlView.drawDocument.AutoBoundsMode = AutoBoundsMode.None
            _CurrentScaleFactor = ps.PageRatio
            pnlZoom.ZoomFTW()

            statUnits.Text = ps.PageUnits.Abbreviation
            statScale.Text = "1:" & _CurrentScaleFactor.ToString
            ' The view is pointed back at its own drawing document after the scale change.
            pnlView.DrawingView.Document = pnlView.NDrawingDocument1

            Return True
        Else
            pnlView.Visible = True
            Exit Function
        End If


    End Function
End Class
