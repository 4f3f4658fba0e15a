' Wires the main form's panels to the drawing manager and turns the first page of a PDF into the
' drawing's background bitmap. Selection, drawing and colour events copy state between the drawing
' view, the property grid and the colour panel, and colour edits are grouped into one history
' transaction. For a PDF, SetBackGround(String) calls PDFTOBMP, which checks free memory, either
' renders the page or extracts its single scanned image, and converts the result to a 32bpp BGRA
' Bitmap. SetBackGround(Bitmap) then sets that bitmap as the document's background fill. The
' shared _pdf decoder is created and registered in frmMain_Load, so every PDF path depends on the
' form having loaded first.
Imports Atalasoft.Imaging
Imports Atalasoft.Imaging.Codec
Imports Atalasoft.Imaging.Codec.Pdf
Imports Atalasoft.Imaging.ColorProfiles
Imports Atalasoft.Imaging.ImageProcessing
Imports Atalasoft.Imaging.WinControls

Imports Nevron.Diagram
Imports Nevron.Dom
Imports Nevron.Diagram.Layout
Imports Nevron.Diagram.WinForm
Imports Nevron.GraphicsCore
Imports Nevron.UI.WinForm.Controls
Imports Infragistics.Win.UltraWinToolbars

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Events"
    ''' <summary>
    ''' Raised by the drawing manager. Shows its active shape in the property grid without changing
    ''' whether the grid is enabled.
    ''' </summary>
    Private Sub updateProp() Handles DManager.PopulateProp
        pnlProperties.SetObjectProperties(DManager.ActiveShapeObject)
    End Sub

    Private Sub GlobalRefresh() Handles DManager.GlobalRefresh
        Refresh()
    End Sub

    ''' <summary>
    ''' Runs after a shape is drawn. When no object was produced, nothing is refreshed or committed.
    ''' Otherwise the toolbox goes back to the select tool, and the property grid is refreshed only
    ''' while it is visible.
    ''' </summary>
    Private Sub DrawingComplete(ByVal sender As Object, ByVal shape As ToolboxPanel.Shapes, ByRef ActiveObject As Object) Handles DManager.DrawingComplete
        If Not ActiveObject Is Nothing Then
            pnlToolBox.SelectTool(ToolboxPanel.Shapes.shpSELECT)
            pnlView.NDrawingDocument1.SmartRefreshAllViews()
            If pnlProperties.Visible Then
                pnlProperties.SetObjectProperties(ActiveObject)
            End If

            ' Commit runs before CanUndo and CanRedo are read, so the menu items reflect the step
            ' just added.
            pnlView.drawDocument.HistoryService.Commit()
            '  Set Toolbar item
            mnUndo.Enabled = pnlView.drawDocument.HistoryService.CanUndo()
            mnRedo.Enabled = pnlView.drawDocument.HistoryService.CanRedo()
        End If
    End Sub



#End Region

#Region "Zoom Palette"
    Public Sub StartZoomPanelThumbnail()
        ' For Mono: libgdiplus is not safe to render on a second thread while the window paints, so
        ' the thumbnail is rendered on this one.
        SetZoomPanelThumbnail()
    End Sub

    ''' <summary>
    ''' If GetDocAsImageZoom returns Nothing, the thumbnail keeps its previous image. Invoke runs
    ''' the setter on the form's UI thread and waits for it to finish.
    ''' </summary>
    Private Sub SetZoomPanelThumbnail()
        ' The document is rendered, then assigned to the PictureBox through the UI thread.
        Dim abmp As Bitmap = pnlView.GetDocAsImageZoom()

        If Not abmp Is Nothing Then
            Dim setZoomThumb As New SetZoomThumbDelegate(AddressOf DelegateSetZoomThumb)
            ' A one-element argument array that matches the delegate's single Bitmap parameter.
            Dim setParams(0) As Object
            setParams(0) = abmp
            Invoke(setZoomThumb, setParams)
        End If
    End Sub

    Private Sub DelegateSetZoomThumb(ByVal aBm As Bitmap)
        pnlZoom.pbZoom.Image = aBm
    End Sub
#End Region


    ''' <summary>
    ''' Returns the path stored by SetBackGround(String) or OpenPDF. It renders the document first.
    ''' </summary>
    Public ReadOnly Property GetPdfFileName() As String
        Get
            Dim g As Bitmap = GetBackGroundAsBitmap
            Return _BG_PDF_FileName
        End Get
    End Property

    ''' <summary>
    ''' Renders the whole document to a bitmap with high-quality compositing, leaving out the layer
    ''' at index 2.
    ''' </summary>
    Public ReadOnly Property GetBackGroundAsBitmap() As Bitmap
        Get
            ' The layer is hidden only for the export and made visible again before the bitmap is
            ' returned.
            Dim bgl As NLayer = pnlView.drawDocument.Layers.GetChildAt(2)
            bgl.Visible = False

            Dim imgExp As NImageExporter = New NImageExporter(pnlView.drawDocument)
            imgExp.GraphicsSettings.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

            Dim aBMP As Bitmap = imgExp.RenderToBitmap()
            bgl.Visible = True
            Return aBMP
        End Get
    End Property

    ''' <summary>
    ''' Any pending _selectthread is aborted and cleared before the panels are updated for the new
    ''' selection.
    ''' </summary>
    Private Sub ItemsSelected(ByVal sender As Object, ByVal SelectedObjects() As Object) Handles pnlView.ItemsSelected
        If Not _selectthread Is Nothing Then
            _selectthread.Abort()
            _selectthread = Nothing
        End If

        mnCopy.Enabled = True
        mnCut.Enabled = True

        ' For Mono: the panels' controls and libgdiplus are not safe from a second thread, so they
        ' are updated on this one.
        SetPropertyUI()

        ' The panels are updated even for an empty selection. SetPropertyDelegateUI returns at once
        ' in that case.
        If SelectedObjects.Length = 0 Then
            mnCopy.Enabled = False
            mnCut.Enabled = False
        End If
    End Sub


    Private Sub SetPropertyUI()
        SetPropertyDelegateUI()
    End Sub

    ''' <summary>
    ''' Reads the selection from the drawing view itself, not from the event's array. With one node
    ''' it may update the grid, table and colours. With several it shows the last node read-only.
    ''' </summary>
    Private Sub SetPropertyDelegateUI()
        Dim model() As Object = pnlView.DrawingView.Selection.Nodes.ToArray(GetType(Object))

        If model.Length = 0 Then
            Exit Sub
        End If

        ' A single selection is shown only if it implements IEvbeniaObj. Its fill and stroke
        ' colours are also copied to the colour panel, so new edits start from the object's own
        ' colours.
        If model.Length = 1 Then
            Dim props As Boolean = False
            Try
                ' CType throws for objects that do not implement IEvbeniaObj. The catch turns that
                ' into "no properties".
                props = (Not CType(model(0), IEvbeniaObj) Is Nothing)
            Catch ex As Exception
                props = False
            End Try

            ' An exact type comparison, so a subclass of NovoTable does not become currentTable. A
            ' NovoTable instance is built only to obtain its type.
            If model(0).GetType() Is (New NovoTable).GetType Then
                DManager.currentTable = model(0)
            End If

            If props Then
                pnlProperties.grdProperties.Enabled = True
                pnlProperties.SetObjectProperties(model(0))
                ' The stroke colour is copied only when a fill style exists. A shape with no fill
                ' leaves both panel colours unchanged.
                If Not CType(model(0), NModel).Style.FillStyle Is Nothing Then
                    pnlColour.FillColour = CType(model(0), NModel).Style.FillStyle.GetPrimaryColor()
                    pnlColour.BorderColour = CType(model(0), NModel).Style.StrokeStyle.Color
                End If
            End If
        ElseIf model.Length > 1 Then
            ' The last selected node fills the grid, but the grid is disabled so an edit cannot be
            ' applied to just one member of a multiple selection.
            pnlProperties.SetObjectProperties(model(model.Length - 1))
            pnlProperties.grdProperties.Enabled = False
        Else
            pnlProperties.grdProperties.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs SetPropertyActiveDelegateUI synchronously on the form's UI thread.
    ''' </summary>
    Private Sub SetPropertyActiveUI()
        Me.Invoke(New MethodInvoker(AddressOf SetPropertyActiveDelegateUI))
    End Sub

    ''' <summary>
    ''' Like updateProp, but it also re-enables the grid, and only when the drawing manager has an
    ''' active shape.
    ''' </summary>
    Private Sub SetPropertyActiveDelegateUI()
        Dim props As Boolean = False
        Try
            props = (Not DManager.ActiveShapeObject Is Nothing)
        Catch ex As Exception
            props = False
        End Try

        If props Then
            pnlProperties.grdProperties.Enabled = True
            pnlProperties.SetObjectProperties(DManager.ActiveShapeObject)
        End If
    End Sub


    ''' <summary>
    ''' Palettes and drawing-manager wiring come first, then the PDF decoder, then the optional file
    ''' from the command line.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.loadPalettes()

        _pdf = New Atalasoft.Imaging.Codec.Pdf.PdfDecoder
        _pdf.Resolution = 300
        _pdf.SmoothingMode = Drawing2D.SmoothingMode.None
        ' Inserting at index 0 puts this decoder ahead of the other registered decoders, so
        ' Workspace.Open in PDFTOBMP and OpenPDF uses its resolution and smoothing settings.
        RegisteredDecoders.Decoders.Insert(0, _pdf)

        Dfont = New Font("Verdana", 12, FontStyle.Regular, GraphicsUnit.Point)
        If argFileName <> "" Then
            pnlView.Visible = True
            pnlView.OpenDrawing(mainFrm.argFileName)
        End If
    End Sub

    ''' <summary>
    ''' Reapplies the bitmap currently held by the "BackGround" node through the Bitmap overload.
    ''' </summary>
    Friend Sub SetBackGround(ByVal newScale As Single)
        SetBackGround(GetBackGround, newScale)
    End Sub

    ''' <summary>
    ''' Switches to the background layer and returns the bitmap of the image fill on its
    ''' "BackGround" node. If that node is missing, the function ends without a Return, so VB yields
    ''' Nothing.
    ''' </summary>
    Friend Function GetBackGround() As Bitmap
        pnlView.SetBackGroundLayer()
        Dim node As NGraphVertex = mainFrm.pnlView.NDrawingDocument1.ActiveLayer.GetChildByName("BackGround", 0)

        If Not node Is Nothing Then
            ' The node's fill must be an NImageFillStyle, because the assignment converts it at
            ' run time.
            Dim imgfill As NImageFillStyle = node.Style.FillStyle
            Dim img As Bitmap = imgfill.Bitmap
            Return img
        End If
    End Function
    ''' <summary>
    ''' Empties the background layer, zooms the view, stores the bitmap in _bmp and uses a copy of
    ''' it as the document's background fill.
    ''' </summary>
    Friend Sub SetBackGround(ByVal bmp As Bitmap, Optional ByVal scale As Single = 1)
        Dim ur As PointF = New PointF(0, 0)
        Dim r As RectangleF = pnlView.drawDocument.Bounds
        Dim WH As SizeF

        WH = r.Size
        pnlView.SetBackGroundLayer()
        ' SetBackGroundLayer runs first, so the layer cleared here is the background layer rather
        ' than the one holding the user's shapes.
        pnlView.NDrawingDocument1.ActiveLayer.RemoveAllChildren()

        pnlZoom.ZoomFTW()

        Dim iFill As NImageFillStyle

        _bmp = bmp
        ' The fill owns a full-size clone in the source's pixel format, so later changes to or
        ' disposal of the bitmap kept in _bmp do not reach the fill.
        iFill = New NImageFillStyle(bmp.Clone(New Rectangle(0, 0, bmp.Width, bmp.Height), System.Drawing.Imaging.PixelFormat.DontCare)) 'change to clone to prevent trouble with fixed back ground item
        pnlView.drawDocument.BackgroundStyle.FillStyle = iFill

        pnlView.NDrawingDocument1.SmartRefreshAllViews()
    End Sub

    ''' <summary>
    ''' Converts the PDF's first page to a bitmap, clears the drawing, sizes the document to the
    ''' bitmap in millimetres, then installs it as the background. If the conversion fails, the
    ''' document is left unchanged.
    ''' </summary>
    Friend Sub SetBackGround(ByVal aFile As String, Optional ByVal scale As Single = 1)
        _BG_PDF_FileName = aFile

        ' The file is opened read-only with FileShare.Read, so other readers can open it at the
        ' same time.
        Dim fs As System.IO.FileStream = System.IO.File.Open(aFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        fs.Seek(0, IO.SeekOrigin.Begin)

        ' Repaints the view before the conversion, which can be slow and can show dialogs.
        pnlView.Refresh()

        Dim abmp As Bitmap = PDFTOBMP(fs)
        If abmp Is Nothing Then
            Exit Sub
        End If
        pnlView.clearDocument()


        ' Each dimension is the pixel count divided by getDi's millimetre value, rounded to two
        ' decimals.
        pnlView.drawDocument.Width = Math.Round(abmp.Width / getDi(NMetricUnit.Millimeter), 2)
        pnlView.drawDocument.Height = Math.Round(abmp.Height / getDi(NMetricUnit.Millimeter), 2)
        ' With AutoBoundsMode.None the document keeps the size set above instead of resizing to
        ' fit its content.
        pnlView.drawDocument.AutoBoundsMode = AutoBoundsMode.None
        SetBackGround(abmp, scale)
        pnlZoom.ZoomFTW()
    End Sub

    ''' <summary>
    ''' Returns the first image embedded in page 1, resampled by NewResolution / pdfResolution. With
    ''' 150 and 300 the factor is 0.5, so a 2480x3508 image becomes 1240x1754 by bicubic resampling.
    ''' A factor of 1 returns the image unchanged. The stream is rewound before and after so callers
    ''' can read it again.
    ''' </summary>
    Private Function GetBitmapFromPDFPage(ByVal fs As System.IO.FileStream, ByVal NewResolution As Integer, ByVal pdfResolution As Integer) As Atalasoft.Imaging.AtalaImage

        Dim scalingFactor As Single = NewResolution / pdfResolution
        Dim img As Atalasoft.Imaging.AtalaImage = Nothing
        fs.Seek(0, IO.SeekOrigin.Begin)
        Dim doc As Atalasoft.Imaging.Codec.Pdf.Document = New Document(fs)
        If (doc.Pages.Count > 0) Then

            Dim page As Atalasoft.Imaging.Codec.Pdf.Page = doc.Pages(0)
            ' Starts as an empty array, so an exception from ExtractImages, which the catch
            ' ignores, ends in the Length test and returns Nothing.
            Dim imgInfo() As ExtractedImageInfo = New ExtractedImageInfo() {}
            Try
                imgInfo = page.ExtractImages()
            Catch

            End Try

            If imgInfo.Length = 0 Then
                fs.Seek(0, IO.SeekOrigin.Begin)
                Return Nothing
            End If

            If Not scalingFactor = 1 Then
                Dim img1 As AtalaImage = imgInfo(0).Image
                img1.Resolution = New Dpi(NewResolution, NewResolution, ResolutionUnit.DotsPerInch)
                Dim Rect As Rectangle = Rectangle.FromLTRB(0, 0, imgInfo(0).Image.Width, imgInfo(0).Image.Height)
                ' Size takes Integers, so VB rounds each product half to even: a width of 2481 at
                ' 0.5 gives 1240.5, which becomes 1240.
                Dim rSize As New Size(imgInfo(0).Image.Width * scalingFactor, imgInfo(0).Image.Height * scalingFactor)
                Dim rs As New ResampleCommand(Rect, rSize, ResampleMethod.Bicubic)

                img = rs.ApplyToImage(imgInfo(0).Image)
                ' Only the resampled copy is returned, so the extracted source image is disposed
                ' here.
                imgInfo(0).Image.Dispose()
            Else
                img = imgInfo(0).Image
            End If

        End If


        fs.Seek(0, IO.SeekOrigin.Begin)

        Return img
    End Function

    ''' <summary>
    ''' True only when the first page consists of a single image. A document with no pages gives
    ''' False. The stream is rewound on both sides so the caller's position is not disturbed.
    ''' </summary>
    Private Function PDFIsScanned(ByVal fs As System.IO.FileStream) As Boolean

        Dim bRC As Boolean = False
        fs.Seek(0, IO.SeekOrigin.Begin)
        Dim doc As Atalasoft.Imaging.Codec.Pdf.Document = New Document(fs)
        If (doc.Pages.Count > 0) Then
            Dim page As Atalasoft.Imaging.Codec.Pdf.Page = doc.Pages(0)
            bRC = page.SingleImageOnly
        End If

        fs.Seek(0, IO.SeekOrigin.Begin)
        Return bRC
    End Function

    ''' <summary>
    ''' Uses the DPI reported for the file. It first tries the image embedded in page 1 and, if that
    ''' yields nothing, renders the file through a Workspace at 300 DPI.
    ''' </summary>
    Private Function OpenPDF(ByVal aPDF As String) As Bitmap
        Dim bmp As Bitmap
        _BG_PDF_FileName = aPDF

        Dim fs As System.IO.FileStream = System.IO.File.Open(aPDF, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        fs.Seek(0, IO.SeekOrigin.Begin)

        Dim imgInfo As ImageInfo = _pdf.GetImageInfo(fs)
        fs.Seek(0, IO.SeekOrigin.Begin)
        Dim doc As Atalasoft.Imaging.Codec.Pdf.Document = New Document(fs)
        _pdf.Resolution = imgInfo.Resolution.X


        If doc.Pages.Count > 0 Then
            Dim page As Atalasoft.Imaging.Codec.Pdf.Page = doc.Pages(0)
            bmp = GetBitmapFromPDFPage(page)

            If bmp Is Nothing Then
                Dim ws As Workspace = New Workspace()
                Dim res As Boolean = False
                _pdf.Resolution = 300
                ' Repeats until Open succeeds or the user declines. Each Yes sets both the decoder
                ' and the document to 96 DPI before the next attempt.
                While Not res
                    Try
                        ws.Open(fs, 0)
                        res = True
                    Catch ex As Exception
                        Dim m As MsgBoxResult = MsgBox(("Cannot open PDF." & vbCrLf & "There is not enough free memory to open the selected PDF at the requested resolution." & vbCrLf & "Would you like to try opening the selected PDF at " & (_pdf.Resolution / 2).ToString() & " DPI?"), vbYesNo)
                        If m = vbYes Then
                            _pdf.Resolution = 96
                            pnlView.drawDocument.Resolution = _pdf.Resolution
                            res = False
                        Else
                            Return Nothing
                        End If
                    End Try
                End While


                ' Only the first image of the workspace is taken. If there is none, bmp stays
                ' Nothing.
                If ws.Images.Count > 0 Then
                    bmp = ws.Images(0).GetBitmap()
                    ws.Dispose()
                End If
            End If

        End If
        fs.Close()
        Return bmp
    End Function

    ''' <summary>
    ''' Sets the document's resolution from the decoder, then returns the page's first embedded
    ''' image. If the page has no images, it returns Nothing.
    ''' </summary>
    Private Function GetBitmapFromPDFPage(ByVal aPage As Atalasoft.Imaging.Codec.Pdf.Page) As Drawing.Bitmap

        If aPage Is Nothing Then
            Return Nothing
        End If

        pnlView.drawDocument.Resolution = _pdf.Resolution
        Dim imgInfo() As ExtractedImageInfo = aPage.ExtractImages()

        If imgInfo.Length = 0 Then
            Return Nothing
        End If

        ' True whenever the page height exceeds 1180, because the 1680 test implies the 1180 one.
        ' On Yes the image is halved, for example from 2480x3508 to 1240x1754, and the document's
        ' resolution is halved with it, for example from 300 to 150.
        If (aPage.Height > 1680) Or (aPage.Height > 1180) Then
            Dim m As MsgBoxResult = MsgBox(("Cannot open PDF." & vbCrLf & "There is not enough free memory to open the selected PDF at the requested resolution." & vbCrLf & "Would you like to try opening the selected PDF at 150 DPI?"), vbYesNo)
            If m = vbYes Then
                Dim Rect As Rectangle = Rectangle.FromLTRB(0, 0, imgInfo(0).Image.Width, imgInfo(0).Image.Height)
                Dim rSize As New Size(imgInfo(0).Image.Width / 2, imgInfo(0).Image.Height / 2)
                Dim rs As New ResampleCommand(Rect, rSize, ResampleMethod.Bicubic)
                pnlView.drawDocument.Resolution = pnlView.drawDocument.Resolution / 2
                Return rs.ApplyToImage(imgInfo(0).Image).GetBitmap()
            Else
                Return Nothing
            End If
        Else
            Return imgInfo(0).Image.GetBitmap()
        End If
    End Function

    ''' <summary>
    ''' Converts page 1 of the PDF stream into a GDI+ Bitmap at the document's resolution, lowering
    ''' it to 150 or 72 DPI if the user agrees when memory is short. On any failure it returns
    ''' Nothing. The stream is closed only when the conversion succeeds.
    ''' </summary>
    Friend Function PDFTOBMP(ByVal fs As System.IO.FileStream) As Bitmap
        Dim pgNum As Integer = 0
        Dim outbmp As Bitmap = Nothing
        ' A placeholder image so the workspace holds an image before Open. It is replaced by the
        ' rendered or extracted image.
        Dim img As AtalaImage = New AtalaImage(100, 100, Atalasoft.Imaging.PixelFormat.Pixel16bppGrayscale)
        _pdf.Resolution = pnlView.drawDocument.Resolution
        'Get the resolution that the PDF is

        'Create a workspace
        Dim ws As Workspace = New Workspace()
        ws.Image = img


        'check to see if it is scanned
        Dim bIsScanned As Boolean = PDFIsScanned(fs)
        ' Starts at the document's resolution and changes only when the user accepts 150 or 72 DPI
        ' below.
        Dim newRest As Integer = _pdf.Resolution
        Try
            'Get Image Info 
            Dim imgInfo As ImageInfo = _pdf.GetImageInfo(fs)
            'Check for best resolution
            Dim x As Object = MemoryBlock.GetFreePhysical / 1024 / 1024
            'test for enough free memory for 300 dpi if scanned otherwise above 150
            'got to see which size paper was scanned
            'we will change the setting now to store the best useage of resolution
            'tu is useage per dpi

            Dim tu As Single = imgInfo.Size.Height * imgInfo.Size.Width * (imgInfo.ColorDepth / 8) / 1024 / 1024 * (pnlView.drawDocument.Resolution / 15)
            ' Compares free physical memory in MB with the page's raw size in MB times
            ' resolution/15. For 2480x3508 at 24 bits, about 24.89 MB, and 300 DPI, that is about
            ' 497.8 MB. Below that, about 124.5 MB free (factor 5) leads to the 150 DPI offer.
            ' Less than that but at least 24.89 MB leads to the 72 DPI offer. Anything lower
            ' refuses to open.
            If x < tu Then
                tu = imgInfo.Size.Height * imgInfo.Size.Width * (imgInfo.ColorDepth / 8) / 1024 / 1024 * 5
                If x < tu Then
                    tu = imgInfo.Size.Height * imgInfo.Size.Width * (imgInfo.ColorDepth / 8) / 1024 / 1024
                    If x < tu Then
                        MsgBox("Cannot open PDF." & vbCrLf & " Not enough memory to open a PDF")
                        Return Nothing
                    Else
                        Dim m As MsgBoxResult = MsgBox("Cannot open PDF." & vbCrLf & " There is not enough free memory to open the selected PDF at the requested resolution." & vbCrLf & "would you like to try opening the selected PDF at 72 DPI?", vbYesNo)
                        If m = vbYes Then
                            newRest = 72
                            pnlView.drawDocument.Resolution = 72
                        Else
                            Return Nothing
                        End If
                    End If
                Else
                    Dim m As MsgBoxResult = MsgBox("Cannot open PDF." & vbCrLf & " There is not enough free memory to open the selected PDF at the requested resolution." & vbCrLf & "would you like to try opening the selected PDF at 150 DPI?", vbYesNo)
                    If m = vbYes Then
                        newRest = 150
                        pnlView.drawDocument.Resolution = 150
                    Else
                        Return Nothing
                    End If
                End If
            End If
            ' Only a non-scanned PDF is rendered as a whole page, through the registered decoder
            ' set to newRest.
            If Not bIsScanned Then
                'This is not a scan do a uaual
                'Open the file
                _pdf.Resolution = newRest
                ws.Open(fs, pgNum)
                Try
                    img = ws.Image

                Catch ex As Exception
                    Console.WriteLine(ex.Message)


                End Try
            End If
            Console.WriteLine("")
        Catch ex As Exception
            ' An allocation failure is recognised only by this message prefix. Other errors show
            ' their own message.
            If ex.Message.ToString().StartsWith("Could not allocate a continous") Then
                MsgBox("Cannot open PDF." & vbCrLf & " Not enough memory to open PDF at current resolution")
                Return Nothing
            Else
                MsgBox("Cannot open PDF. " & ex.Message)

            End If
            ' Exit Function returns the default value, Nothing, for every other error.
            Exit Function
        End Try

        'if it is scanned use the special method to get the scan
        If bIsScanned Then
            ' _pdf.Resolution still holds the document's original resolution here, so the scale
            ' factor is newRest divided by it: 1 unless the user accepted a lower DPI.
            img = GetBitmapFromPDFPage(fs, newRest, _pdf.Resolution)

        Else
            Try
                img = ws.Image

            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try

        End If

        'test for failure
        If img Is Nothing Then
            Return Nothing
        End If

        'Change the pixelformat if needed
        Try
            ' Every image reaching the BMP encoder is 32bpp BGRA, whatever pixel format it was
            ' decoded or extracted in.
            If img.PixelFormat <> Atalasoft.Imaging.PixelFormat.Pixel32bppBgra Then
                Dim Cpf As New ChangePixelFormatCommand(Atalasoft.Imaging.PixelFormat.Pixel32bppBgra)
                img = Cpf.ApplyToImage(img)
            End If

        Catch ex As Exception

            Return Nothing
        End Try

        Dim ms As New System.IO.MemoryStream
        ' An uncompressed BMP in memory serves as the hand-off format between the imaging
        ' library's image and a GDI+ Bitmap.
        Dim bmp As New BmpEncoder(BmpCompression.None)
        Dim dec As New Pdf.PdfDecoder

        Try
            img.Save(ms, bmp, Nothing)
        Catch ex As Exception
            Return Nothing
        End Try
        ms.Seek(0, IO.SeekOrigin.Begin)

        ' The bitmap is copied so it does not rest on the stream closed below.
        Dim iBMP As Bitmap
        Using streamBmp As New Bitmap(ms)
            iBMP = New Bitmap(streamBmp)
        End Using
        ' For Mono: libgdiplus reads the BMP back with no resolution, so the bitmap gets the one it
        ' was rendered at.
        iBMP.SetResolution(newRest, newRest)

        ' The imaging objects, the memory stream and the PDF stream are released only on this
        ' success path.
        img.Dispose()
        ws.Dispose()
        ms.Close()

        fs.Close()
        ms = Nothing
        Return iBMP
    End Function
    ''' <summary>
    ''' Shows progress as a percentage in the title bar; 3 of 12 shows "Opening PDF 25". DoEvents
    ''' lets the title repaint during a long load.
    ''' </summary>
    Public Sub ProgressEventHandler(ByVal sender As Object, ByVal e As ProgressEventArgs)
        Me.Text = "Opening PDF " + ((e.Current / e.Total) * 100).ToString()
        Application.DoEvents()
    End Sub

    Public Function getViewForm() As PanelDocumentView
        Return pnlView
    End Function

#Region "Loading Tools"
    ''' <summary>
    ''' Colours that are still empty default to black. The view, the toolbox and the drawing manager
    ''' are linked to each other before LoadView runs.
    ''' </summary>
    Private Sub loadPalettes()
        If mainFrm.pnlColour.FillColour.IsEmpty Then
            mainFrm.pnlColour.FillColour = Color.Black
        End If

        If mainFrm.pnlColour.BorderColour.IsEmpty Then
            mainFrm.pnlColour.BorderColour = Color.Black
        End If

        LayoutMdi(MdiLayout.Cascade)
        DManager.NovoView = Me.pnlView.DrawingView
        pnlView.SetDrawingManager(DManager)
        pnlToolBox.SetDrawingManager(DManager)
        pnlView.DocumentZoomPanel = pnlZoom
        pnlView.LoadView(New EventArgs)
    End Sub


#End Region

    ''' <summary>
    ''' Updates only the fill or only the border colour, depending on the flag. It then sets the
    ''' view's default style, which applies to shapes drawn later, and recolours every selected
    ''' node.
    ''' </summary>
    Private Sub ColoursChanges(ByVal s As Object, ByVal fill As Color, ByVal stroke As Color, ByVal isFillColour As Boolean) Handles pnlColour.ColourChanged
        If isFillColour Then
            mainFrm.pnlColour.FillColour = fill
        Else
            mainFrm.pnlColour.BorderColour = stroke
        End If

        'Setting the style color and trigger the event
        pnlView.DrawingView.Style.StrokeStyle.Color = mainFrm.pnlColour.BorderColour
        pnlView.DrawingView.Style.FillStyle = New NColorFillStyle(mainFrm.pnlColour.FillColour)

        ' All colour changes to the selection go into one transaction, so a single undo reverts
        ' them together.
        pnlView.drawDocument.HistoryService.StartTransaction("Colour Change objects")
        Dim x As Integer
        ' x starts at 0, so every selected node is visited. Each one must implement IEvbeniaObj,
        ' or the cast below throws.
        While pnlView.DrawingView.Selection.NodesCount > x
            Dim r As Object = pnlView.DrawingView.Selection.Nodes(x)
            If CType(r, IEvbeniaObj).SupportsTransparency Then
                r.StrokeColour = mainFrm.pnlColour.BorderColour
                r.FillColour = mainFrm.pnlColour.FillColour

            Else
                r.StrokeColour = mainFrm.pnlColour.BorderColour
                ' Objects without transparency support get the colour at full alpha: a fill of
                ' (128, 255, 0, 0) becomes (255, 255, 0, 0).
                r.FillColour = Color.FromArgb(mainFrm.pnlColour.FillColour.R, mainFrm.pnlColour.FillColour.G, mainFrm.pnlColour.FillColour.B)

            End If

            x += 1
        End While
        pnlView.drawDocument.HistoryService.Commit()
    End Sub
    ''' <summary>
    ''' Shows the scale rounded to two decimals (1.23456 becomes "1.23") and the unit abbreviation,
    ''' and sets the document's custom scale.
    ''' </summary>
    Private Sub ScaleChanges(ByVal s As Object) Handles DManager.ScaleChanged

        statScale.Text = CStr(Math.Round(_CurrentScaleFactor, 2))
        pnlView.drawDocument.CustomScale = _CurrentScaleFactor
        statUnits.Text = pnlView.drawDocument.CustomWorldMeasurementUnit.Abbreviation.ToString()

        Dim model As NModel
        For Each model In pnlView.drawDocument.ActiveLayer.Children(Nothing)
            ' Distance labels are refreshed so their text follows the new scale. Only objects
            ' whose full type name is exactly "Evbenia.NovoDistance" match.
            If model.GetType.ToString = "Evbenia.NovoDistance" Then
                CType(model, NovoDistance).RefreshLable()
            End If
        Next

    End Sub

    ''' <summary>
    ''' An unchanged drawing closes without a prompt. If the drawing has changed, Yes saves before
    ''' the final Close.
    ''' </summary>
    Private Sub mnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnExit.Click
        'Could use this as policy enforcement point, rather than allow
        'normal behaviour. 

        If pnlView.DrawingView.Dirty Then
            If MsgBox("The image has been changed would you like to save", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                'Save the file
                mnSave_Click(Nothing, Nothing)
            Else
                Me.Close()
            End If
        End If
        Me.Close()
    End Sub

    Private Sub mnZoomPalette_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnZoomPalette.Click

        ' The zoom palette is dock pane 2. Its checked state is read back from pnlZoom.Visible
        ' rather than toggled.
        Dim ccpanel As Infragistics.Win.UltraWinDock.DockableControlPane = UltraDockManager1.ControlPanes(2)
        If mnZoomPalette.Checked Then
            ccpanel.Close()
        Else
            ccpanel.Show()
        End If
        mnZoomPalette.Checked = Me.pnlZoom.Visible

    End Sub

    Private Sub mnColourPalette_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnColourPalette.Click
        ' The colour palette is dock pane 3, and its menu check is simply inverted.
        Dim ccPanel As Infragistics.Win.UltraWinDock.DockableControlPane = UltraDockManager1.ControlPanes(3)
        If mnColourPalette.Checked Then
            ccPanel.Close()
        Else
            ccPanel.Show()
        End If
        mnColourPalette.Checked = Not mnColourPalette.Checked
    End Sub
    Private Sub mnToolboxPalette_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnToolboxPalette.Click
        ' The toolbox is dock pane 0, and its menu check is simply inverted.
        Dim ccPanel As Infragistics.Win.UltraWinDock.DockableControlPane = UltraDockManager1.ControlPanes(0)
        If mnToolboxPalette.Checked Then
            ccPanel.Close()
        Else
            ccPanel.Show()
        End If
        mnToolboxPalette.Checked = Not mnToolboxPalette.Checked
    End Sub

End Class
