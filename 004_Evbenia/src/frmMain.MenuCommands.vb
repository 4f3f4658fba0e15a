Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports Nevron.Dom
Imports Nevron.Diagram.WinForm
Imports Nevron.Diagram.Layout
Imports Nevron.UI.WinForm.Controls

Imports System.IO

Imports Atalasoft.Imaging
Imports Atalasoft.Imaging.ImageProcessing
Imports Atalasoft.Imaging.Codec.Pdf

Imports Xheo.Licensing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'THe following are details for the printing I think

    ' This renders the object in new printer
    Private Delegate Sub SetZoomThumbDelegate(ByVal bm As System.Drawing.Bitmap)

    Public Enum Arrange
        Forward = 0
        Front = 1
        Back = 2
        Backward = 3
    End Enum

#Region "new page setup shows with existing numbers"
    ''' <summary>
    ''' Returns True when the dialog is confirmed and False when it is cancelled; showWarnings False
    ''' skips the scale prompt.
    ''' </summary>
    Private Function doNewPageSetup(Optional ByVal showWarnings As Boolean = True) As Boolean
        'setups a page- returns true if page created
        'and false if the user cancelled
        'also allows the user to warn that they want to loose other properties (WARNINGS)

        Dim aNewPageSetup As New NewPageSetup
        aNewPageSetup.PageSize = New SizeF(Me.pnlView.drawDocument.Width, Me.pnlView.drawDocument.Height)

        'get what the user wants to do
        Dim result As DialogResult = aNewPageSetup.ShowDialog(Me)
        If result = System.Windows.Forms.DialogResult.OK Then
            'user clicked ok so we can create the page
            'first clear the drawing document so that we can use it again

            Dim keepResolution As Integer = pnlView.drawDocument.Resolution
            Dim keepSize As New SizeF(Me.pnlView.drawDocument.Width, Me.pnlView.drawDocument.Height)

            ' Resolution and size take the dialog values first; keepResolution holds the old
            ' resolution so a No reply can restore it.
            Me.pnlView.drawDocument.Resolution = aNewPageSetup.PageResolution
            Me.pnlView.drawDocument.Width = aNewPageSetup.PageSize.Width
            Me.pnlView.drawDocument.Height = aNewPageSetup.PageSize.Height


            If showWarnings Then
                'not forcing user to change the size so ask if we need to
                If keepSize.Width <> aNewPageSetup.PageSize.Width Or _
                 keepSize.Height <> aNewPageSetup.PageSize.Height Then
                    'there's been a change so lets ask the question
                    Dim reply As Integer = MsgBox("Cannot Change Page Size Do you wish to Scale and Page Resolution?", MsgBoxStyle.YesNo)
                    Select Case reply
                        Case MsgBoxResult.Yes
                            'user wants to do a pixel by pixel conversion maintaining the same number of 
                            'pixels on their screen
                            Me.pnlView.SetEvbeniaScale(NMetricUnit.Millimeter, aNewPageSetup.PageUnits, aNewPageSetup.PageRatio)
                            ' The global factor feeds the status bar scale text and must stay in
                            ' step with SetEvbeniaScale.
                            mdGlobals._CurrentScaleFactor = aNewPageSetup.PageRatio

                        Case Else
                            'user wants to keep same scale on screen so changing the resolution
                            Me.pnlView.drawDocument.Resolution = keepResolution

                    End Select
                    ' This path returns early, so paper type, bounds mode, zoom and status bar are
                    ' left as they were.
                    Return True
                End If
            Else
                'just forcing button status

                Me.pnlView.SetEvbeniaScale(NMetricUnit.Millimeter, aNewPageSetup.PageUnits, aNewPageSetup.PageRatio)
                mdGlobals._CurrentScaleFactor = aNewPageSetup.PageRatio


            End If
            _SelectedPaper = aNewPageSetup.PaperType

            ' Reached when no prompt was answered; applies the dialog's scale, resolution and size
            ' together.
            Me.pnlView.SetEvbeniaScale(NMetricUnit.Millimeter, aNewPageSetup.PageUnits, aNewPageSetup.PageRatio)
            Me.pnlView.drawDocument.Resolution = aNewPageSetup.PageResolution

            Me.pnlView.drawDocument.Width = aNewPageSetup.PageSize.Width
            Me.pnlView.drawDocument.Height = aNewPageSetup.PageSize.Height


            ' With no automatic bounds the document keeps the chosen width and height instead of
            ' following its content.
            Me.pnlView.drawDocument.AutoBoundsMode = AutoBoundsMode.None

            mdGlobals._CurrentScaleFactor = aNewPageSetup.PageRatio
            pnlZoom.ZoomFTW()
            Me.statUnits.Text = aNewPageSetup.PageUnits.Abbreviation
            ' A page ratio of 50 shows as "1:50".
            Me.statScale.Text = "1:" & mdGlobals._CurrentScaleFactor.ToString

            Return True
        Else
            ' Cancel still refreshes the status bar from the dialog units and the current global
            ' scale.
            Me.statUnits.Text = aNewPageSetup.PageUnits.Abbreviation
            Me.statScale.Text = "1:" & mdGlobals._CurrentScaleFactor.ToString
            Me.pnlView.Visible = True   'for some reason the pageview goes invisible
            Return False
        End If
    End Function

#End Region

#Region "MENU FILE >> CUT"
    Private Sub mnCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnCut.Click
        Dim myData As String = Me.pnlView.CutSelectedObjects


        ' Passing True keeps the cut data on the clipboard after the application exits.
        Clipboard.SetDataObject(myData, True)
        'While I cannot work out how to get to the underlying view
        Me.pnlView.DrawingView.Refresh()
        ' Lets the refresh paint before the menu states change.
        System.Windows.Forms.Application.DoEvents()


        ' After a cut nothing is selected, so cut, copy and paste to background are disabled until
        ' a new selection.
        Me.mnPaste.Enabled = True   'given as some objects has been copied
        mnCut.Enabled = False
        mnCopy.Enabled = False
        mnPasteBackground.Enabled = False   'given as nothing cannot be pasted to a background

    End Sub
#End Region

#Region "MENU FILE >> EXPORT TO PDF"

    ''' <summary>
    ''' Renders the document to a bitmap in a temporary file, loads it as an AtalaImage and encodes
    ''' it as a PDF.
    ''' </summary>
    Private Sub mnExportToPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnExportToPDF.Click
        Dim sAve As New SaveFileDialog
        sAve.AddExtension = True
        sAve.Filter = "PDF File|*.pdf"
        Dim result As DialogResult = sAve.ShowDialog
        If result = System.Windows.Forms.DialogResult.OK Then
            'Create a new temporary FILENAME SO that we can sue the atalasoft library
            'Need to close the image first to make certain that
            'we can use the name - named files cannot be used
            Dim TEMPFILENAME As String = System.IO.Path.GetTempFileName
            Dim TIF_FILE As Atalasoft.Imaging.AtalaImage

            '4. Open an AtlaImage Object with the Bitmap file
            'Open a memory stream for speed
            Dim ms As New System.IO.MemoryStream

            Dim bmp As Bitmap
            bmp = mdGlobals.mainFrm.pnlView.GetDocAsImage
            _bmp = Nothing
            bmp.Save(TEMPFILENAME)
            ms = Nothing

            bmp.Dispose()
            GC.Collect()
            Windows.Forms.Application.DoEvents()

            ' The image is loaded only after the bitmap is saved and disposed, so the temporary
            ' file is complete and not held by it.
            TIF_FILE = New Atalasoft.Imaging.AtalaImage(TEMPFILENAME)

            'Create a ne PDF object and maintain the resolution of the original
            'ensures that editing new stuff will have the same scale factor
            Dim pdf_file As Atalasoft.Imaging.Codec.Pdf.PdfEncoder
            Try

            ' Without an output setup the page takes the document bounds; otherwise it takes the
            ' paper size in pixels from the output setup.
            If OutputDetails Is Nothing Then
                Dim defaultRes As New Atalasoft.Imaging.Dpi(300, 300, ResolutionUnit.DotsPerInch)
                pdf_file = New Atalasoft.Imaging.Codec.Pdf.PdfEncoder(Atalasoft.Imaging.Codec.Pdf.PdfPageSizeMode.Exact, _
                                                                                   Me.pnlView.drawDocument.Bounds.Size.ToSize, 0, Nothing)

            Else
                Dim originalResolution As New Atalasoft.Imaging.Dpi(OutputDetails.Resolution, OutputDetails.Resolution, ResolutionUnit.DotsPerInch)
                pdf_file = New Atalasoft.Imaging.Codec.Pdf.PdfEncoder(Atalasoft.Imaging.Codec.Pdf.PdfPageSizeMode.Exact, _
                                                                             OutputDetails.PaperSizeinPixels, 0, Nothing)
            End If

            '6. Write the file to disk with the codec
            TIF_FILE.Save(sAve.FileName.ToString, pdf_file, Nothing)
            Finally


            ' _bmp is cleared before the export and set again to the background bitmap afterwards.
            _bmp = mdGlobals.mainFrm.GetBackGroundAsBitmap

            TIF_FILE.Dispose()
            pdf_file = Nothing


            ' CHECK IS THERE ALREADY FILENAME - IF THERE IS THEN THE FILE IS SAVED
            If System.IO.File.Exists(TEMPFILENAME) Then
                System.IO.File.Delete(TEMPFILENAME)
            End If
            End Try
            GC.Collect()
            Windows.Forms.Application.DoEvents()

        End If
    End Sub
#End Region

#Region "update dictionary and picturebox when the combo or other controls change"

    ''' <summary>
    ''' Every tool value change resets the typeface and reapplies the font to the selection.
    ''' </summary>
    Private Sub infToolbarManager_TooValueChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolEventArgs) Handles infToolbarManager.ToolValueChanged
        'if we are here then this is the font ome as the type face is the only one which uses the drop down
        SetTypeFace()
    End Sub

    ''' <summary>
    ''' Builds Dfont from the Typeface, Bold and Italic tools, keeping the current size; Dfont must
    ''' already be set because its Size is read.
    ''' </summary>
    Private Sub SetTypeFace()
        Dim FaceName As String = CStr(CType(infToolbarManager.Toolbars("Text Toolbar").Tools("Typeface"), Infragistics.Win.UltraWinToolbars.FontListTool).Value)
        ' An empty typeface value falls back to Verdana.
        If FaceName Is Nothing Then FaceName = "Verdana"

        Dim currentFontIsBold As Boolean = CType(Me.infToolbarManager.Toolbars("Text Toolbar").Tools("Bold"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked
        Dim currentfontIsItalic As Boolean = CType(Me.infToolbarManager.Toolbars("Text Toolbar").Tools("Italic"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked

        If currentFontIsBold And currentfontIsItalic Then
            Dfont = New Font(FaceName, Dfont.Size, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point)
        ElseIf currentFontIsBold Then
            Dfont = New Font(FaceName, Dfont.Size, FontStyle.Bold, GraphicsUnit.Point)
        ElseIf currentfontIsItalic Then
            Dfont = New Font(FaceName, Dfont.Size, FontStyle.Italic, GraphicsUnit.Point)
        Else
            Dfont = New Font(FaceName, Dfont.Size, FontStyle.Regular, GraphicsUnit.Point)

        End If

        'Find in the selected objects those which 
        'have fonts and set the font to that

        'Create a transaction for undo
        Me.pnlView.drawDocument.HistoryService.StartTransaction("Font change Objects")

        For i As Integer = 0 To Me.pnlView.DrawingView.Selection.NodesCount - 1
            ' Every selected node must implement IEvbeniaObj, otherwise the conversion throws.
            Dim obj As IEvbeniaObj = Me.pnlView.DrawingView.Selection.Nodes(i)
            obj.myFont = Me.Dfont
        Next

        Me.pnlView.drawDocument.HistoryService.Commit()

    End Sub
#End Region

    ''' <summary>
    ''' The check marks are rebuilt from panel visibility each time the menu opens, so they never go
    ''' stale.
    ''' </summary>
    Private Sub mnPalette_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnPalette.Popup
        'Checks the Main Menu and checks which windows are visible
        Me.mnToolboxPalette.Checked = Me.pnlToolBox.Visible
        Me.mnPropertiesPalette.Checked = Me.pnlProperties.Visible
        Me.mnColourPalette.Checked = Me.pnlColour.Visible
        Me.mnZoomPalette.Checked = Me.pnlZoom.Visible

    End Sub

#Region "clears up the filename for the dialog"
    ''' <summary>
    ''' The drawing is saved only on OK; the status bar name it sets is also used as the Window menu
    ''' text.
    ''' </summary>
    Private Sub mnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnSaveAs.Click
        Dim myFSD As New SaveFileDialog
        myFSD.Filter = "Evbenia Files|*.nvo"

        Dim result As DialogResult = myFSD.ShowDialog(Me)
        If result = Windows.Forms.DialogResult.OK Then
            mdGlobals.mainFrm.pnlView.SaveDrawing(myFSD.FileName)
            Me.statFileName.Text = myFSD.FileName
        End If

    End Sub
#End Region

#Region "Updates the window menu"
    Private Sub Window_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Window.Popup
        Me.mnDovument.Text = Me.statFileName.Text
    End Sub

#End Region

#Region "take a snapshot"

    ''' <summary>
    ''' Captures the marked area, clears the document, fits the capture onto the smallest matching
    ''' paper and makes it the new background.
    ''' </summary>
    Private Sub mnSnapShot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnSnapShot.Click 'takes a snapshot of the picture.
        Dim myRect As Drawing.RectangleF
        Dim newbmp As Bitmap
        ' The marquee bounds must be read before the marquee is removed.
        myRect = pnlView.GetMarquee
        ' A zero-width marquee means no area is marked, as for Copy Background.
        If myRect.Width = 0 Then Exit Sub

        ' A 10000 by 10000 starting size means any listed paper that fits will replace it.
        Dim myPageSize As New NovoPaperSize("junk", CStr(10000), CStr(10000)) 'its must be pretty big if 100 microns in size

        pnlView.RemoveMarquee()
        ' The capture is taken before the document is cleared.
        newbmp = pnlView.GetDocAsImage(myRect)

        Me.pnlView.clearDocument()

        'get the smallest paper size which will fit the screen size
        Dim myHeight, myWidth As Single
        ' Pixel size is divided by getDi for millimetres; 1000 pixels with getDi returning 4 gives
        ' 250.
        myHeight = newbmp.Height / mdGlobals.getDi(NMetricUnit.Millimeter)
        myWidth = newbmp.Width / mdGlobals.getDi(NMetricUnit.Millimeter)
        Dim myPaperSizes As NovoPaperSize()
        myPaperSizes = PageSetup.PaperSizes
        For i As Integer = 0 To myPaperSizes.Length - 1
            ' Only papers at least as wide and as tall as the capture qualify.
            If myPaperSizes(i).Width >= myWidth And myPaperSizes(i).Height >= myHeight Then
                ' A fitting paper replaces the pick when its area is no larger.
                If myPaperSizes(i).Width * myPaperSizes(i).Height <= myPageSize.Width * myPageSize.Height Then
                    myPageSize = myPaperSizes(i)
                End If
            End If
        Next

        Dim TempPrologVector As NovoRectangle
        TempPrologVector = New NovoRectangle
        ' Centres the capture on the paper; a 210 wide paper with a 150 wide capture puts its left
        ' edge at 30.
        TempPrologVector.Bounds = New RectangleF(myPageSize.Width / 2 - myWidth / 2, myPageSize.Height / 2 - _
            myHeight / 2, myWidth, myHeight)

        TempPrologVector.Style.FillStyle = New NImageFillStyle(newbmp)
        pnlView.SetBackGroundLayer.AddChild(TempPrologVector)

        ' The page is resized after the rectangle is added so the background render below uses the
        ' chosen paper size.
        Me.pnlView.drawDocument.Width = myPageSize.Width
        Me.pnlView.drawDocument.Height = myPageSize.Height

        ' The rendered background is flattened into one bitmap before the document is cleared and
        ' rebuilt from it.
        newbmp = Me.GetBackGroundAsBitmap
        Me.pnlView.clearDocument()
        Me.SetBackGround(newbmp, 1)
        Me.pnlView.SetMarkupLayer()
        ' keep with the new bitmap
        Me.FillBitmap = newbmp
        Me.pnlView.DrawingView.Grid.Visible = False
        ' Cleanup bitmap memory.
        GC.Collect()
        ' Redraw.  
        Me.pnlView.DrawingView.Refresh()
        ' The Save As prompt follows the snapshot; cancelling it keeps the snapshot unsaved.
        Me.mnSaveAs_Click(Nothing, Nothing)

    End Sub

#End Region

#Region "here is the code which closes when you want"
    ''' <summary>
    ''' Prompts only when the view is dirty; Yes saves, No discards and Cancel keeps the form open.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Me.pnlView.DrawingView.Dirty Then

            Dim response As MsgBoxResult = MsgBox("The image has been changed would you like to save", _
                                                  MsgBoxStyle.YesNoCancel)
            Select Case response
                Case MsgBoxResult.Yes
                    'need to save the file - two options here as we can save an existing file without choosing a new name
                    Me.mnSave_Click(Nothing, Nothing)
                Case MsgBoxResult.No
                    'just continue with getting rid of changes
                Case MsgBoxResult.Cancel
                    e.Cancel = True

            End Select


        End If

    End Sub

#End Region

#Region "OUTPUT SETUP"
    ''' <summary>
    ''' OutputDetails is replaced only on OK and then sets the page size and resolution used by the
    ''' PDF export.
    ''' </summary>
    Private Sub mnOutputSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnOutputSetup.Click
        Dim myFrm As New OutputSetup
        myFrm.tbCPHeight.Text = Math.Round(Me.pnlView.drawDocument.Height, 0)
        myFrm.tbCPWidth.Text = Math.Round(Me.pnlView.drawDocument.Width, 0)

        If myFrm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The resolution text must be numeric, or CInt throws.
            OutputDetails = New NovoOutputDetails(New SizeF(Me.pnlView.drawDocument.Width, Me.pnlView.drawDocument.Height), _
                                                  myFrm.cmboPaper.SelectedItem, CInt(myFrm.cmboResolution.Text), _
                                                  myFrm.chkLandscapeMode.Checked)

        End If
    End Sub
#End Region
    Private Sub mnContactUs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnContactUs.Click
        System.Diagnostics.Process.Start("http://www.vendor.example/contact.php")
    End Sub

    Private Sub mnEvbeniaOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnEvbeniaOnline.Click
        System.Diagnostics.Process.Start("http:\\www.vendor.example")
    End Sub

    Private Sub mnAboutEvbenia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAboutEvbenia.Click
        Dim myFrm As New Evbenia.frmAbout
        ' _license must be an ExtendedLicense; the buy button stays visible only for trial
        ' licenses.
        If Not (CType(_license, ExtendedLicense).IsTrial) Then myFrm.btnBuy.Visible = False

        myFrm.ShowDialog()
    End Sub

End Class
