Imports Xunit
Imports Evbenia
Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports System.Drawing.Printing

''' <summary>
''' The start-up, File and Edit jobs, each through the program's own menu items and handlers, with
''' its dialogs answered as a user answers them; then the rules and error paths they rest on.
''' </summary>
<Collection("Main window")>
Public Class FileEditTests

    ''' <summary>
    ''' The one main window shared by every test in the "Main window" collection. xUnit runs the
    ''' tests of one collection one at a time, so each test first resets the drawing through
    ''' FreshDrawing or works in a second window.
    ''' </summary>
    Private ReadOnly f As frmMain = TestApp.MainForm()

    Private ReadOnly Property Doc() As NDrawingDocument
        Get
            ' Read on each use, not cached, because File New and Open can put a different drawing
            ' document behind the view.
            Return f.pnlView.drawDocument
        End Get
    End Property

    Private ReadOnly Property Shapes() As Integer
        Get
            ' The shape count of the active layer. The asserts use it to see what New, Open, Cut,
            ' Paste and Undo left behind.
            Return Doc.ActiveLayer.ChildrenCount(Nothing)
        End Get
    End Property

#Region "Start-up and File"

    <Fact>
    Public Sub NewTakesPaperScaleUnitsAndResolutionFromItsPageSetup()
        ' A drawing with a shape and a hidden grid comes first, so the asserts after the second
        ' New show that New cleared all three.
        FreshDrawing()
        AddRectangle(10, 10, 20, 20)
        f.pnlView.DrawingView.Grid.Visible = False
        ' A3 portrait is 297 by 420 mm, which is what the width and height asserts expect; the
        ' scale, units and resolution go to the status bar and the document.
        FreshDrawing("A3", "1:50", "cm", "150")
        Assert.Equal(New SizeF(297, 420), New SizeF(Doc.Width, Doc.Height))
        Assert.Equal(150.0F, Doc.Resolution)
        Assert.Equal("1:50", f.statScale.Text)
        Assert.Equal("cm", f.statUnits.Text)
        Assert.Equal("New Document", f.statFileName.Text)
        Assert.Equal(0, Shapes)
        Assert.True(f.pnlView.DrawingView.Grid.Visible)
        Assert.False(f.pnlView.DrawingView.Dirty)
        Assert.False(Doc.HistoryService.CanUndo)
    End Sub

    <Fact>
    Public Sub NewPageSetupSwapsThePaperSidesInLandscapeAndCancelKeepsTheDrawing()
        FreshDrawing()
        AddRectangle(10, 10, 20, 20)
        ' Landscape turns A4's 210 by 297 into 297 by 210. This New also clears the first
        ' rectangle.
        WithDialogs(Sub() Choose(f.mnNew), Fill(Of NewPageSetup)(Sub(d) d.chkLandscapeMode.Checked = True))
        Assert.Equal(New SizeF(297, 210), New SizeF(Doc.Width, Doc.Height))
        AddRectangle(10, 10, 20, 20)
        ' The rectangle added after the landscape New is the one shape left, which shows that
        ' Cancel neither clears nor replaces the drawing.
        WithDialogs(Sub() Choose(f.mnNew), Press("Cancel"))
        Assert.Equal(1, Shapes)
        ' Imperial units give the first imperial unit.
        WithDialogs(Sub() Choose(f.mnNew), Fill(Of NewPageSetup)(Sub(d) d.radImperial.Checked = True))
        Assert.Equal(NDrawingScaleSystemPreset.ImperialUnits()(0).Abbreviation, f.statUnits.Text)
    End Sub

    <Fact>
    Public Sub SaveAsAndOpenBringBackShapesSizesUnitsScaleAndBackground()
        FreshDrawing("A4", "1:50", "cm", "150")
        Dim bg As New Bitmap(40, 30)
        Using g As Graphics = Graphics.FromImage(bg)
            g.Clear(Color.Blue)
        End Using
        ' A solid blue 40 by 30 picture, so the centre pixel after reopening must be blue,
        ' whatever scaling the background gets.
        f.SetBackGround(bg)
        ' Called after the background is set and before the shapes are added, the same order the
        ' Copy Background test ends with.
        f.pnlView.SetMarkupLayer()
        ' No paper preset gives 150 by 100, so the size asserts after Open can only pass if the
        ' size came from the file.
        Doc.Width = 150 : Doc.Height = 100
        AddRectangle(10, 20, 30, 40)
        AddRectangle(50, 60, 5, 6)
        Dim path As String = TempName(".nvo")
        ' Save As opens one file dialog. PickFile types the temporary path, and the status bar
        ' must then show that path.
        WithDialogs(Sub() Choose(f.mnSaveAs), PickFile(path))
        Assert.Equal(path, f.statFileName.Text)
        Assert.False(f.pnlView.DrawingView.Dirty)

        ' A fresh A4 drawing replaces the saved one before Open, so every later assert reads what
        ' the file brought back.
        FreshDrawing()
        WithDialogs(Sub() Choose(f.mnOpen), PickFile(path))
        Assert.Equal(path, f.statFileName.Text)
        Assert.False(f.pnlView.DrawingView.Dirty)
        Assert.Equal(New SizeF(150, 100), New SizeF(Doc.Width, Doc.Height))
        Assert.Equal(150.0F, Doc.Resolution)
        Assert.Equal("cm", Doc.CustomWorldMeasurementUnit.Abbreviation)
        ' 1:50 gives a scale factor of 50, restored from the file into the program-wide value.
        Assert.Equal(50.0, mdGlobals._CurrentScaleFactor)
        Dim shown As Bitmap = CType(Doc.BackgroundStyle.FillStyle, NImageFillStyle).Bitmap
        Assert.Equal(Color.Blue.ToArgb(), shown.GetPixel(shown.Width \ 2, shown.Height \ 2).ToArgb())
        Assert.Equal(2, Shapes)
        Dim bounds As New List(Of RectangleF)
        For Each n As NModel In Doc.ActiveLayer.Children(Nothing)
            bounds.Add(n.Bounds)
        Next
        ' Contains, not order, because the asserts do not depend on the order the children come
        ' back in.
        Assert.Contains(New RectangleF(10, 20, 30, 40), bounds)
        Assert.Contains(New RectangleF(50, 60, 5, 6), bounds)
    End Sub

    <Fact>
    Public Sub SaveWritesANamedDrawingInPlaceAndANewOneThroughSaveAs()
        FreshDrawing()
        AddRectangle(10, 10, 20, 20)
        Dim path As String = TempName(".nvo")
        ' Save on a drawing with no file name asks for one, as Save As does.
        WithDialogs(Sub() Choose(f.mnSave), PickFile(path))
        Assert.True(IO.File.Exists(path))
        AddRectangle(40, 40, 20, 20)
        Assert.True(f.pnlView.DrawingView.Dirty)
        ' No steps are given, so WithDialogs fails if any window opens. Save must therefore write
        ' to the file it already has.
        WithDialogs(Sub() Choose(f.mnSave))
        Assert.False(f.pnlView.DrawingView.Dirty)
        ' Two shapes after reopening prove the second Save wrote the added rectangle into the same
        ' file.
        WithDialogs(Sub() Choose(f.mnOpen), PickFile(path))
        Assert.Equal(2, Shapes)
    End Sub

    <Fact>
    Public Sub ADrawingGivenOnTheCommandLineOpensAtStart()
        FreshDrawing()
        AddRectangle(10, 10, 20, 20)
        Dim path As String = TempName(".nvo")
        ' Written directly through the view, with no dialog, because only the start-up path is
        ' under test.
        f.pnlView.SaveDrawing(path)
        ' The second window becomes mainFrm until BackToMainWindow runs, so the Finally block must
        ' always restore it.
        Dim second As frmMain = StartWith(path)
        Try
            Assert.Equal(1, second.pnlView.drawDocument.ActiveLayer.ChildrenCount(Nothing))
        Finally
            ' Cleared so that Close does not ask to save. No WithDialogs is running here to answer
            ' such a window.
            second.pnlView.DrawingView.Dirty = False
            second.Close()
            BackToMainWindow()
        End Try
    End Sub

    <Fact>
    Public Sub OpenOfADrawingWithNoShapesGivesAnEmptyPage()
        ' An empty A3 drawing is saved; the A4 drawing with one shape that follows must be fully
        ' replaced by Open.
        FreshDrawing("A3")
        Dim path As String = TempName(".nvo")
        f.pnlView.SaveDrawing(path)
        FreshDrawing()
        AddRectangle(10, 10, 20, 20)
        WithDialogs(Sub() Choose(f.mnOpen), PickFile(path))
        Assert.Equal(0, Shapes)
        Assert.Equal(New SizeF(297, 420), New SizeF(Doc.Width, Doc.Height))
    End Sub

    ''' <summary>A one-page PDF of widthMm x heightMm, through the imaging stand-in's encoder, its picture 300 dpi.</summary>
    Private Shared Function MakePdf(ByVal widthMm As Single, ByVal heightMm As Single) As String
        ' Pixel size at 300 dpi: 100 mm gives 100 / 25.4 × 300 ≈ 1181 px, and 50 mm gives about
        ' 591 px.
        Dim px As New Size(CInt(widthMm / 25.4F * 300), CInt(heightMm / 25.4F * 300))
        Dim pic As New Bitmap(px.Width, px.Height)
        Using g As Graphics = Graphics.FromImage(pic)
            g.Clear(Color.White)
            ' The left half is black and the right half white, which the import test samples at a
            ' quarter and at three quarters of the width.
            g.FillRectangle(Brushes.Black, 0, 0, px.Width \ 2, px.Height)
        End Using
        Dim ms As New IO.MemoryStream
        pic.Save(ms, Imaging.ImageFormat.Bmp)
        ' Rewound so the image reads the bitmap from its start.
        ms.Position = 0
        Dim path As String = TempName(".pdf")
        ' The page size in points at 72 per inch: 100 mm gives about 283 and 50 mm about 142.
        Dim points As New Size(CInt(widthMm / 25.4F * 72), CInt(heightMm / 25.4F * 72))
        Dim img As New Atalasoft.Imaging.AtalaImage(ms)
        img.Save(path, New Atalasoft.Imaging.Codec.Pdf.PdfEncoder(Atalasoft.Imaging.Codec.Pdf.PdfPageSizeMode.Exact, points, 0, Nothing), Nothing)
        Return path
    End Function

    ''' <summary>The first page of a PDF file as the imaging stand-in reads it.</summary>
    Private Shared Function FirstPage(ByVal path As String, ByRef pages As Integer) As Atalasoft.Imaging.Codec.Pdf.Page
        Using fs As IO.FileStream = IO.File.OpenRead(path)
            Dim d As New Atalasoft.Imaging.Codec.Pdf.Document(fs)
            ' The page count goes out through pages, so callers can check there is exactly one
            ' page.
            pages = d.Pages.Count
            Return d.Pages(0)
        End Using
    End Function

    ''' <summary>Whether a printed sheet holds any dark pixel (the drawing's black shape).</summary>
    Private Shared Function Inked(ByVal sheet As Bitmap) As Boolean
        ' Every fourth pixel both ways is enough to find a filled shape; brightness under 0.2
        ' counts as dark.
        For x As Integer = 0 To sheet.Width - 1 Step 4
            For y As Integer = 0 To sheet.Height - 1 Step 4
                If sheet.GetPixel(x, y).GetBrightness() < 0.2 Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>The state a granted trial licence leaves (the licence stand-in grants no other).</summary>
    Private Sub TrialLicence()
        ' Set only when no licence object is held yet, so repeated calls keep the first one.
        If f._license Is Nothing Then f._license = New Xheo.Licensing.ExtendedLicense()
    End Sub

    <Fact>
    Public Sub ImportBackgroundMakesThePdfPageTheBackgroundAtTheChosenScale()
        FreshDrawing()
        Dim pdf As String = MakePdf(100, 50)
        ' The file-open dialog carries a page setup panel as its extended control. Units, ratio
        ' and resolution are chosen there before its button is pressed.
        WithDialogs(Sub() Choose(f.mnImportBackground), Fill(Of CustomFileOpen)(Sub(d)
                                                                                     d.FileName = pdf
                                                                                     Dim ext As ImportPageSetupUS = CType(d.ExtendedControl, ImportPageSetupUS)
                                                                                     ext.cmboUnits.SelectedIndex = ItemIndex(ext.cmboUnits, "m")
                                                                                     ext.cmboRatio.SelectedIndex = ItemIndex(ext.cmboRatio, "1:100")
                                                                                     ext.cmboResolution.SelectedIndex = ItemIndex(ext.cmboResolution, "300")
                                                                                 End Sub, "OK"))
        ' The page's 100 by 50 mm carries over as the document's width and height, checked to
        ' whole units.
        Assert.Equal(100, Doc.Width, 0)
        Assert.Equal(50, Doc.Height, 0)
        Dim bg As Bitmap = CType(Doc.BackgroundStyle.FillStyle, NImageFillStyle).Bitmap
        ' The left quarter must be black and the right three quarters white, as MakePdf painted
        ' them.
        Assert.Equal(Color.Black.ToArgb(), bg.GetPixel(bg.Width \ 4, bg.Height \ 2).ToArgb())
        Assert.Equal(Color.White.ToArgb(), bg.GetPixel(bg.Width * 3 \ 4, bg.Height \ 2).ToArgb())
        Assert.Equal("PDF: " & IO.Path.GetFileNameWithoutExtension(pdf), f.statPDF.Text)
        ' 1:100 gives a scale factor of 100.
        Assert.Equal(100.0, mdGlobals._CurrentScaleFactor)
        Assert.Equal("m", Doc.CustomWorldMeasurementUnit.Abbreviation)
        Assert.False(f.pnlView.DrawingView.Grid.Visible)
        Assert.NotNull(f.FillBitmap)
        ' Copy Background takes the marked pixels of the imported page.
        f.pnlView.SetMarqueeLayer().AddChild(New NovoMarquee(New RectangleF(0, 0, 10, 5)))
        ' Enabled here by hand, because AddChild alone does not run the marquee tool.
        f.mnCopyBackground.Enabled = True
        Choose(f.mnCopyBackground)
        Assert.True(f.mnPasteBackground.Enabled)
    End Sub

    <Fact>
    Public Sub ImportBackgroundAsksBeforeClearingAChangedDrawingAndRefusesAMissingFile()
        FreshDrawing()
        AddRectangle(10, 10, 20, 20)
        ' Answering No to the question about the changed drawing ends the import at once, with
        ' nothing else opening.
        WithDialogs(Sub() Choose(f.mnImportBackground), Press("No"))
        ' The steps in order: Yes, the file-open dialog given a temporary name that has no file,
        ' OK on the window reporting that, then Cancel on the next window. The asserts show the
        ' shape and the plain colour background were kept.
        WithDialogs(Sub() Choose(f.mnImportBackground), Press("Yes"), Fill(Of CustomFileOpen)(Sub(d) d.FileName = TempName(".pdf"), "OK"), Press("OK"), Press("Cancel"))
        Assert.Equal(1, Shapes)
        Assert.IsType(Of NColorFillStyle)(Doc.BackgroundStyle.FillStyle)
    End Sub

    <Fact>
    Public Sub ExportToPdfWritesTheDrawingAsOnePageOfItsShape()
        TrialLicence()
        ' Cleared so that no output setup left by another test applies, and the export takes the
        ' drawing's own A4 page.
        f.OutputDetails = Nothing
        ' At 72 dpi one picture pixel is one PDF point, which the pixel-size asserts below rely
        ' on.
        FreshDrawing(dpi:="72")
        AddRectangle(100, 200, 50, 50).FillColour = Color.Lime
        Dim pdf As String = TempName(".pdf")
        WithDialogs(Sub() Choose(f.mnExportToPDF), PickFile(pdf))
        Dim pages As Integer
        Dim page As Atalasoft.Imaging.Codec.Pdf.Page = FirstPage(pdf, pages)
        Assert.Equal(1, pages)
        ' Only the page's shape is compared: 210 / 297 ≈ 0.71, to two places.
        Assert.Equal(210 / 297, page.Width / page.Height, 2)
        Dim pic As Bitmap = page.ExtractImages()(0).Image.GetBitmap()
        ' 210 mm at 72 per inch is about 595.3 and 297 mm about 841.9, so each ranges allows for
        ' rounding either way.
        Assert.InRange(pic.Width, 595, 596)
        Assert.InRange(pic.Height, 842, 843)
        ' The centre of the lime square, 125 and 225 mm in, lands near pixel (354, 638).
        Assert.Equal(Color.Lime.ToArgb(), pic.GetPixel(CInt(125 / 25.4 * 72), CInt(225 / 25.4 * 72)).ToArgb())
    End Sub

    <Fact>
    Public Sub OutputSetupGivesTheExportedPdfThePaperSizeInPoints()
        TrialLicence()
        FreshDrawing(dpi:="72")
        WithDialogs(Sub() Choose(f.mnOutputSetup), Fill(Of OutputSetup)(Sub(d)
                                                                            d.cmboPaper.SelectedIndex = ItemIndex(d.cmboPaper, "A3")
                                                                            d.cmboResolution.SelectedIndex = ItemIndex(d.cmboResolution, "150")
                                                                        End Sub))
        Assert.Equal("A3", f.OutputDetails.PaperSize.Name)
        Assert.Equal(150, f.OutputDetails.Resolution)
        ' A4 onto A3 scales each side by 297 / 210 ≈ 1.414, which is √2 to two places.
        Assert.Equal(Math.Sqrt(2), f.OutputDetails.Scale, 2)
        Dim pdf As String = TempName(".pdf")
        WithDialogs(Sub() Choose(f.mnExportToPDF), PickFile(pdf))
        ' Reset at once, so later tests export at the drawing's own size.
        f.OutputDetails = Nothing
        Dim pages As Integer
        Dim page As Atalasoft.Imaging.Codec.Pdf.Page = FirstPage(pdf, pages)
        ' A3 in points: 297 / 25.4 × 72 ≈ 841.9, so 842; and 420 mm gives ≈ 1190.6, so 1191.
        Assert.Equal(842, page.Width, 0)
        Assert.Equal(1191, page.Height, 0)
    End Sub

    <Fact>
    Public Sub DocumentPropertiesSetTheScaleUnitsAndResolution()
        FreshDrawing()
        WithDialogs(Sub() Choose(f.mnPageSetup), Fill(Of PageSetup)(Sub(d)
                                                                        d.cmboUnits.SelectedIndex = ItemIndex(d.cmboUnits, "m")
                                                                        d.cmboRatio.SelectedIndex = ItemIndex(d.cmboRatio, "1:100")
                                                                        d.cmboResolution.SelectedIndex = ItemIndex(d.cmboResolution, "150")
                                                                    End Sub))
        Assert.Equal(150.0F, Doc.Resolution)
        Assert.Equal("1:100", f.statScale.Text)
        Assert.Equal("m", f.statUnits.Text)
        Assert.Equal("m", Doc.CustomWorldMeasurementUnit.Abbreviation)
        Assert.Equal(100.0, mdGlobals._CurrentScaleFactor)
        WithDialogs(Sub() Choose(f.mnPageSetup), Press("Cancel"))
        Assert.Equal("1:100", f.statScale.Text)
        ' Imperial units give the first imperial unit.
        WithDialogs(Sub() Choose(f.mnPageSetup), Fill(Of PageSetup)(Sub(d) d.radImperial.Checked = True))
        Assert.Equal(NDrawingScaleSystemPreset.ImperialUnits()(0).Abbreviation, f.statUnits.Text)
    End Sub

    <Fact>
    Public Sub PrintSendsTheDrawingToThePrinterLandscapeForAWidePage()
        TrialLicence()
        FreshDrawing()
        WithDialogs(Sub() Choose(f.mnNew), Fill(Of NewPageSetup)(Sub(d) d.chkLandscapeMode.Checked = True))
        AddRectangle(0, 0, 297, 105).FillColour = Color.Black
        Dim outDir As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        ' Files last written before the job started are skipped. The second taken off allows for
        ' clock rounding of the write time.
        Dim since As Date = Date.Now.AddSeconds(-1)
        WithDialogs(Sub() Choose(f.mnPrint), Press("OK"))
        ' The print system's PDF printer (cups-pdf) writes the printed job to ~/PDF.
        Dim pages As Integer, page As Atalasoft.Imaging.Codec.Pdf.Page = Nothing
        ' Polls up to 150 times, 200 ms apart, so about 30 seconds for the printed job to appear.
        For i As Integer = 1 To 150
            Threading.Thread.Sleep(200)
            For Each p As String In If(IO.Directory.Exists(outDir), IO.Directory.GetFiles(outDir, "*.pdf"), New String() {})
                If IO.File.GetLastWriteTime(p) < since Then Continue For
                ' A file still being written may not parse yet. Its error is swallowed and the
                ' file is read again on the next pass.
                Try
                    page = FirstPage(p, pages)
                Catch ex As Exception
                End Try
            Next
            If page IsNot Nothing Then Exit For
        Next
        Assert.Equal(1, pages)
        ' A width greater than the height is the landscape sheet the wide page asks for.
        Assert.True(page.Width > page.Height)
        Assert.Single(page.ExtractImages())
    End Sub

    <Fact>
    Public Sub PrintDrawsTheDrawingAtItsPhysicalSize()
        TrialLicence()
        FreshDrawing(dpi:="150")
        AddRectangle(20, 20, 40, 40).FillColour = Color.Black
        ' The page handler that Print joins to its print document, printed on the preview controller
        ' (one sheet pixel for each 1/100 inch).
        Dim doc As New PrintDocument With {.PrintController = New PreviewPrintController()}
        ' Binds the view's page handler by name, so this print runs exactly the drawing code that
        ' Print uses.
        AddHandler doc.PrintPage, CType([Delegate].CreateDelegate(GetType(PrintPageEventHandler), f.pnlView, "PrintDoc"), PrintPageEventHandler)
        doc.Print()
        ' Copied into a Bitmap so its pixels can be read with GetPixel.
        Dim sheet As New Bitmap(CType(doc.PrintController, PreviewPrintController).GetPreviewPageInfo()(0).Image)
        ' The shape's left edge, 20 mm (78.7 hundredths of an inch) in, on its middle row.
        Dim x As Integer = 0
        ' The scan goes right along row 157, the square's middle (40 mm ≈ 157.5 hundredths of an
        ' inch), until it meets a dark pixel.
        While sheet.GetPixel(x, 157).GetBrightness() >= 0.2
            x += 1
        End While
        ' 76 to 82 allows a few hundredths either side of the 78.7 expected for 20 mm.
        Assert.InRange(x, 76, 82)
    End Sub

    <Fact>
    Public Sub PrintPreviewShowsTheDrawingsPrintDocumentLandscapeForAWidePage()
        FreshDrawing()
        WithDialogs(Sub() Choose(f.mnNew), Fill(Of NewPageSetup)(Sub(d) d.chkLandscapeMode.Checked = True))
        AddRectangle(0, 0, 297, 105).FillColour = Color.Black
        Dim printed As PrintDocument = Nothing
        ' The step takes the preview's print document, then closes the dialog itself, so
        ' WithDialogs sees it go.
        WithDialogs(Sub() Choose(f.mnPrintPreview), Sub(d)
                                                        printed = CType(d, PrintPreviewDialog).Document
                                                        d.Close()
                                                    End Sub)
        Assert.True(printed.DefaultPageSettings.Landscape)
        ' Printed again on the preview controller, so the sheet can be inspected without a
        ' printer.
        printed.PrintController = New PreviewPrintController()
        printed.Print()
        Dim pages() As PreviewPageInfo = CType(printed.PrintController, PreviewPrintController).GetPreviewPageInfo()
        Assert.Single(pages)
        Assert.True(Inked(New Bitmap(pages(0).Image)))
    End Sub

#End Region

#Region "Exit"

    <Fact>
    Public Sub ExitClosesAnUnchangedDrawingWithoutAsking()
        ' A second window whose drawing has not been changed, so Exit must close it without
        ' opening any window.
        Dim second As frmMain = StartWith("")
        Try
            ' The font list is found before Exit through the top dock area's text toolbar, so it
            ' can still be checked once the window has closed.
            Dim strip As ToolStrip = CType(second._frmMain_Toolbars_Dock_Area_Top.Controls("Text Toolbar"), ToolStrip)
            Dim fonts As ComboBox = CType(strip.Items("Typeface"), ToolStripComboBox).ComboBox
            ' No steps are given, so any window opening on Exit fails the test.
            WithDialogs(Sub() Choose(second.mnExit))
            Assert.True(second.IsDisposed)
            ' The toolbar's font list goes with the window, not later through its finalizer.
            Assert.True(fonts.IsDisposed)
        Finally
            ' Disposed here only if Exit left the window open, so a failed test does not leave it
            ' behind.
            If Not second.IsDisposed Then second.Dispose()
            BackToMainWindow()
        End Try
    End Sub

    <Fact>
    Public Sub ExitOffersToSaveAChangedDrawingOnceAndSavesItOnYes()
        Dim second As frmMain = StartWith("")
        Dim path As String = TempName(".nvo")
        Try
            AddRectangle(10, 10, 20, 20, second)
            Assert.True(second.pnlView.DrawingView.Dirty)
            ' In order: Yes to saving, then the file dialog for the new drawing's name. The file
            ' must exist once the window is gone.
            WithDialogs(Sub() Choose(second.mnExit), Press("Yes"), PickFile(path))
            Assert.True(second.IsDisposed)
            Assert.True(IO.File.Exists(path))
        Finally
            If Not second.IsDisposed Then second.Dispose()
            BackToMainWindow()
        End Try
    End Sub

    <Fact>
    Public Sub ExitDiscardsAChangedDrawingOnNoAndClosingCanBeCancelled()
        Dim second As frmMain = StartWith("")
        Try
            AddRectangle(10, 10, 20, 20, second)
            ' Closing the window itself raises the same question. Cancel keeps the window and its
            ' drawing.
            WithDialogs(Sub() second.Close(), Press("Cancel"))
            Assert.False(second.IsDisposed)
            ' Exit here opens two windows in turn, and each is answered No. WithDialogs fails if a
            ' third opens.
            WithDialogs(Sub() Choose(second.mnExit), Press("No"), Press("No"))
            Assert.True(second.IsDisposed)
        Finally
            If Not second.IsDisposed Then second.Dispose()
            BackToMainWindow()
        End Try
    End Sub

#End Region

#Region "Edit"

    <Fact>
    Public Sub CutRemovesTheSelectionAndPasteBringsItBack()
        FreshDrawing()
        Dim r As NovoRectangle = AddRectangle(10, 20, 30, 40)
        ' Cut works on the selection, so the rectangle is selected first.
        f.pnlView.DrawingView.Selection.SingleSelect(r)
        Choose(f.mnCut)
        Assert.Equal(0, Shapes)
        ' Cut must enable Paste, because it left something to paste.
        Assert.True(f.mnPaste.Enabled)
        Choose(f.mnPaste)
        Assert.Equal(1, Shapes)
        ' Paste must bring the shape back at its first place and size, 10, 20, 30 by 40.
        Assert.Equal(New RectangleF(10, 20, 30, 40), CType(Doc.ActiveLayer.GetChildAt(0), NModel).Bounds)
    End Sub

    <Fact>
    Public Sub CutIsOneUndoStep()
        FreshDrawing()
        Dim r As NovoRectangle = AddRectangle(10, 20, 30, 40)
        f.pnlView.DrawingView.Selection.SingleSelect(r)
        Choose(f.mnCut)
        ' One Undo bringing the shape back shows that Cut is recorded as a single history step.
        Choose(f.mnUndo)
        Assert.Equal(1, Shapes)
    End Sub

    <Fact>
    Public Sub CopyAndPasteAddACopyButPasteWaitsWhileATextIsEdited()
        FreshDrawing()
        Dim r As NovoRectangle = AddRectangle(10, 20, 30, 40)
        f.pnlView.DrawingView.Selection.SingleSelect(r)
        Choose(f.mnCopy)
        Assert.Equal(1, Shapes)
        ' Set while a text is being edited; Paste must then add nothing.
        f.pnlView.DrawingView.isEditWindow = True
        Choose(f.mnPaste)
        Assert.Equal(1, Shapes)
        f.pnlView.DrawingView.isEditWindow = False
        Choose(f.mnPaste)
        Assert.Equal(2, Shapes)
        ' The pasted copy follows the original at index 1. It must be a new object with equal
        ' bounds.
        Dim copy As NovoRectangle = CType(Doc.ActiveLayer.GetChildAt(1), NovoRectangle)
        Assert.NotSame(r, copy)
        Assert.Equal(r.Bounds, copy.Bounds)
        ' A text box's copy is added once too.
        Dim box As New NovoTextBox()
        box.Bounds = New RectangleF(60, 70, 30, 20)
        Doc.ActiveLayer.AddChild(box)
        f.pnlView.DrawingView.Selection.SingleSelect(box)
        Choose(f.mnCopy)
        Choose(f.mnPaste)
        ' Four shapes: the rectangle, its copy, the text box and the text box's copy, so the box
        ' was pasted once.
        Assert.Equal(4, Shapes)
        Assert.Equal(box.Bounds, CType(Doc.ActiveLayer.GetChildAt(3), NovoTextBox).Bounds)
    End Sub

    <Fact>
    Public Sub CopyBackgroundTakesTheMarkedPixelsAndPasteBackgroundPlacesThemOnTheBackgroundLayer()
        FreshDrawing()
        Dim bg As New Bitmap(600, 300)
        ' At 300 dpi the red left half is 300 px, one inch or 25.4 mm wide, so the 10 by 5 marquee
        ' at the origin lies wholly on red.
        bg.SetResolution(300, 300)
        Using g As Graphics = Graphics.FromImage(bg)
            g.Clear(Color.Green)
            g.FillRectangle(Brushes.Red, 0, 0, 300, 300)
        End Using
        f.SetBackGround(bg)
        ' A background marquee, as its tool leaves it, enables Copy Background.
        f.pnlView.SetMarqueeLayer().RemoveAllChildren()
        f.pnlView.SetMarqueeLayer().AddChild(New NovoMarquee(New RectangleF(0, 0, 10, 5)))
        f.mnCopyBackground.Enabled = True
        ' Copy Background must enable Paste Background and empty the marquee layer, which the next
        ' assert checks.
        Choose(f.mnCopyBackground)
        Assert.True(f.mnPasteBackground.Enabled)
        Assert.Equal(0, f.pnlView.SetMarqueeLayer().ChildrenCount(Nothing))
        f.pnlView.SetMarkupLayer()
        Choose(f.mnPasteBackground)
        ' The pasted piece is the first child of the background layer, 10 by 5 to one place,
        ' filled from the red pixels.
        Dim pasted As NovoBGpaste = CType(f.pnlView.SetBackGroundLayer().GetChildAt(0), NovoBGpaste)
        Assert.Equal(10, pasted.Width, 1)
        Assert.Equal(5, pasted.Height, 1)
        Assert.Equal(Color.Red.ToArgb(), CType(pasted.Style.FillStyle, NImageFillStyle).Bitmap.GetPixel(5, 5).ToArgb())
        ' Paste Background leaves the pasted piece as the selection.
        Assert.Same(pasted, f.pnlView.DrawingView.Selection.Nodes(0))
        ' The markup layer is set again so later tests do not work on the background layer.
        f.pnlView.SetMarkupLayer()
    End Sub

    <Fact>
    Public Sub UndoTakesBackTheLastDrawnShapeAndRedoRestoresIt()
        FreshDrawing()
        ' The addition is wrapped in one transaction, so a single Undo takes it back and Redo then
        ' has something to restore.
        Doc.HistoryService.StartTransaction("Draw")
        AddRectangle(10, 20, 30, 40)
        Doc.HistoryService.Commit()
        Choose(f.mnUndo)
        Assert.Equal(0, Shapes)
        Assert.True(f.mnRedo.Enabled)
        Choose(f.mnRedo)
        Assert.Equal(1, Shapes)
        Assert.True(f.mnUndo.Enabled)
        ' After Redo there is nothing left to redo, and Undo is available again.
        Assert.False(f.mnRedo.Enabled)
    End Sub

    <Fact>
    Public Sub SelectAllSelectsEveryShapeOfTheActiveLayer()
        FreshDrawing()
        AddRectangle(10, 20, 30, 40)
        AddRectangle(50, 20, 30, 40)
        AddRectangle(90, 20, 30, 40)
        Choose(f.mnSelectAll)
        ' All three rectangles of the active layer must be in the selection.
        Assert.Equal(3, f.pnlView.DrawingView.Selection.NodesCount)
    End Sub

#End Region

End Class
