Imports System.Drawing.Printing

Partial Public Class PanelDocumentView

#Region "Events"

    ''' <summary>
    ''' Raised only through PopulatePro, which LoadView subscribes to the drawing manager's
    ''' PopulateProp event, so the manager's notice reaches this view's own listeners.
    ''' </summary>
    Friend Event PopulateProp()

    Public Sub PopulatePro()
        RaiseEvent PopulateProp()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The three layer fields are created in LoadView, so these Uid properties can only be read
    ''' after LoadView has run.
    ''' </summary>
    Public ReadOnly Property MarqueeLayerUid() As Object
        Get
            Return MarqueeLayer.UniqueId

        End Get

    End Property

    Public ReadOnly Property MarkupLayerUid() As Object
        Get
            Return MarkupLayer.UniqueId
        End Get

    End Property

    Public ReadOnly Property BackGroundEditUid() As Object
        Get
            Return BackGroundEditLayer.UniqueId
        End Get
    End Property
#End Region
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Raised on mouse-up while the select tool is current, carrying the view's selected nodes as a
    ''' plain Object array.
    ''' </summary>
    Friend Event ItemsSelected(ByVal sender As Object, ByVal SelectedObjects() As Object)
    ''' <summary>
    ''' Raised on every mouse move with the scene position; the Single coordinates are converted to
    ''' Long, so any fraction is rounded away.
    ''' </summary>
    Friend Event MouseOnView(ByVal x As Long, ByVal y As Long)

    Private ZoomForm As ZoomPanel
    Private DrawingShape As ToolboxPanel.Shapes
    Private NoMouseClicks As Integer
    ''' <summary>
    ''' Set from e.Shift on KeyDown and cleared on any KeyUp, including keys other than Shift; it is
    ''' passed to the manager on each mouse move.
    ''' </summary>
    Public keyShift As Boolean
    Friend Newobject As Object
    Private DrawObject As Object

    ''' <summary>
    ''' Three layers are built together in LoadView and switched between by assigning their UniqueId
    ''' to ActiveLayerUniqueId; whichever is active receives shape adds, removes and lookups.
    ''' </summary>
    Private BackGroundEditLayer As Nevron.Diagram.NLayer
    Private MarkupLayer As Nevron.Diagram.NLayer
    Private MarqueeLayer As Nevron.Diagram.NLayer
    Private _DirtyDrawing As Boolean = False
    ''' <summary>
    ''' Assigned by SetDrawingManager, which has to run before LoadView, because LoadView subscribes
    ''' to this manager's events and the mouse handlers call into it.
    ''' </summary>
    Private DManager As NovoDrawingManager
    Private LastEdited As Object
    ''' <summary>
    ''' Holds the node found by DrawingView_StartEdit, either a direct child of the active layer or
    ''' a cell found inside a NovoTable.
    ''' </summary>
    Dim nm As Object

    ''' <summary>
    ''' Used only inside GetDocAsImageZoom, which sets it back to Nothing once the thumbnail source
    ''' has been rendered.
    ''' </summary>
    Dim imageExporter As Nevron.Diagram.NImageExporter
    Private Testp As Atalasoft.Imaging.Codec.Pdf.Page
    Dim printManager As Nevron.Diagram.NPrintManager
    Public ReadOnly Property DrawingManager() As NovoDrawingManager
        Get
            Return DManager
        End Get
    End Property

    ''' <summary>
    ''' Besides storing the manager, this routes its status notices to ChangingObject, which has an
    ''' empty body, so those notices are accepted and then ignored.
    ''' </summary>
    Friend Sub SetDrawingManager(ByRef aManager As NovoDrawingManager)
        DManager = aManager
        DManager.StatusEventHandler = New mdGlobals.ChangedObject(AddressOf ChangingObject)
    End Sub

    ''' <summary>
    ''' Binary-formats the object graph and returns it as Base64. The text is plain ASCII, so
    ''' SaveDrawing can write it with ASCII encoding without loss, and copy and paste can carry it
    ''' as a string; DeSerialize reverses it.
    ''' </summary>
    Private Function Serialize(ByVal anObject As Object) As String
        Dim fmt As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim str As New System.IO.MemoryStream
        Dim byteData() As Byte
        fmt.Serialize(str, anObject)
        byteData = str.ToArray
        str.Close()
        Return Convert.ToBase64String(byteData)
    End Function

    ''' <summary>
    ''' Trial licences print through a bare PrintDocument, others through the print manager from
    ''' GetPrintDoc. In both cases PrintDoc is attached as the PrintPage handler, so the page
    ''' content comes from that bitmap route.
    ''' </summary>
    Public Function Print(ByVal _selectedPaper As NovoPaperSize)
        Dim prtdoc As PrintDocument
        If CType(mainFrm._license, Xheo.Licensing.ExtendedLicense).IsTrial Then
            prtdoc = New PrintDocument
        Else
            prtdoc = GetPrintDoc()
        End If

        ' Landscape is chosen only when the document is strictly wider than tall; for example 297
        ' wide by 210 high gives landscape, and a square document prints portrait.
        prtdoc.DefaultPageSettings.Landscape = (drawDocument.Height < drawDocument.Width)
        AddHandler prtdoc.PrintPage, AddressOf PrintDoc
        prtdoc.Print()

    End Function


    ''' <summary>
    ''' Renders the whole document through GetDocAsImage, so a print carries the same trial text and
    ''' white frame as that bitmap. The image is drawn at the page origin at its physical size: 2480
    ''' px at 300 dpi gives 2480 × 100 / 300 ≈ 827 hundredths of an inch, about 8.27 in.
    ''' </summary>
    Friend Sub PrintDoc(ByVal send As Object, ByVal pe As System.Drawing.Printing.PrintPageEventArgs)
        Dim _Passbitmap As Bitmap, scaleOptimiser As Single

        _Passbitmap = Me.GetDocAsImage
        With _Passbitmap

            ' For Mono: DrawImage at a point ignores the bitmap's dpi, so the drawing is given the
            ' rectangle (in 1/100 inch) that its pixel size and dpi make.
            pe.Graphics.DrawImage(_Passbitmap, New RectangleF(0, 0, .Width * 100 / .HorizontalResolution, .Height * 100 / .VerticalResolution))
            ' The transform is reset after the image is drawn, so this reset and the translations
            ' below have no effect on what has already been drawn on this page.
            pe.Graphics.ResetTransform()
            pe.Graphics.TranslateTransform(0, 0)

            If pe.PageSettings.Landscape Then
                scaleOptimiser = pe.PageBounds.Height / (.Height / (.HorizontalResolution / 103.9))
                scaleOptimiser = pe.PageBounds.Width / (.Width / (.VerticalResolution / 102.5))

            Else
                scaleOptimiser = pe.PageBounds.Height / (.Height / (.HorizontalResolution / 102.5))
                scaleOptimiser = pe.PageBounds.Width / (.Width / (.VerticalResolution / 103.9))

            End If
            pe.PageSettings.Margins.Top = 0
            pe.PageSettings.Margins.Left = 0

            pe.Graphics.TranslateTransform(0, 0, System.Drawing.Drawing2D.MatrixOrder.Prepend)

        End With

    End Sub

    ''' <summary>
    ''' Builds a document through the diagram library's print manager, with a new PageSettings and
    ''' PrintOnSinglePage set so the whole drawing is fitted to one sheet. Orientation follows the
    ''' same width-greater-than-height test as Print.
    ''' </summary>
    Public Function GetPrintDoc() As PrintDocument
        printManager = New Nevron.Diagram.NPrintManager(NDrawingDocument1)
        Dim setupDlg As New System.Windows.Forms.PageSetupDialog
        Dim _pagesettings As New Printing.PageSettings

        printManager.PageSettings = _pagesettings
        printManager.PageSettings.Landscape = (NDrawingDocument1.Width > NDrawingDocument1.Height)
        printManager.PrintOnSinglePage = True
        Return printManager.CreatePrintDocument

    End Function


    ''' <summary>
    ''' Inverse of Serialize: the text must be Base64 produced by it. Convert.FromBase64String
    ''' throws a FormatException on any other text, and the formatter throws on bytes that are not a
    ''' serialized graph.
    ''' </summary>
    Private Function DeSerialize(ByVal aStr As String) As Object
        Dim fmt As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim str As New System.IO.MemoryStream(Convert.FromBase64String(aStr))

        Dim anObject As Object = fmt.Deserialize(str)
        str.Close()
        Return anObject
    End Function


    ''' <summary>
    ''' Packs the background bitmap, scale factor, page size, custom unit and resolution into
    ''' NovoDocumentProps. Each markup shape goes in as its own NovoSerializer string, and the whole
    ''' NovoDocument is written as Base64 ASCII text that OpenDrawing reads back.
    ''' </summary>
    Public Function SaveDrawing(ByVal aFileName As String) As Boolean
        Dim aFile As System.IO.FileStream
        Dim ListData As ArrayList
        Dim ObjectList As New NovoDocument
        ListData = New ArrayList
        Dim newPDoc As NovoDocumentProps = New NovoDocumentProps(mainFrm.GetBackGroundAsBitmap(), _CurrentScaleFactor, New Size(drawDocument.Width, drawDocument.Height), drawDocument.CustomWorldMeasurementUnit)
        newPDoc.DocRes = drawDocument.Resolution
        ObjectList.doc = newPDoc
        ' The loop below reads ActiveLayer, so the markup layer is made active first; shapes on
        ' the background and marquee layers are not saved as objects.
        SetMarkupLayer()
        For Each anObject As Object In NDrawingDocument1.ActiveLayer.Children
            Dim serializeobject As NovoSerializer = New NovoSerializer
            ListData.Add(serializeobject.Serialize(anObject))
        Next
        ObjectList.objects = ListData

        ' FileMode.Create replaces any existing file of that name, truncating it first.
        aFile = New IO.FileStream(aFileName, IO.FileMode.Create)
        Dim stuff As Byte() = System.Text.Encoding.ASCII.GetBytes(Serialize(ObjectList))
        aFile.Write(stuff, 0, stuff.Length)
        aFile.Close()
        ' The view is marked clean only after the bytes have been written and the file closed.
        DrawingView.Dirty = False
    End Function
    ''' <summary>
    ''' Wrapping the removal in a history transaction makes the whole cut a single undo step. The
    ''' returned string is the same Base64 list that CopySelectedObjects produces.
    ''' </summary>
    Friend Function CutSelectedObjects() As String
        drawDocument.HistoryService.StartTransaction("Cutting Objects")
        CutSelectedObjects = CopyObjects(DrawingView.Selection.Nodes.ToArray(GetType(Object)), True)
        drawDocument.HistoryService.Commit()
    End Function

    Friend Function CopySelectedObjects() As String
        Return CopyObjects(DrawingView.Selection.Nodes.ToArray(GetType(Object)), False)
    End Function

    ''' <summary>
    ''' Each object becomes a NovoSerializer string, and the ArrayList of strings is then
    ''' Base64-serialized; an empty selection yields a serialized empty list. When isCut is set,
    ''' each object is removed from the active layer right after its string is made, so its text is
    ''' captured before removal.
    ''' </summary>
    Friend Function CopyObjects(ByVal SelectedObjects As Object(), ByVal isCut As Boolean) As String
        Dim ListData As New ArrayList
        For Each anObject As Object In SelectedObjects
            Dim serializeobject As NovoSerializer = New NovoSerializer
            ListData.Add(serializeobject.Serialize(anObject))
            If isCut Then
                drawDocument.ActiveLayer.RemoveChild(anObject)

            End If
        Next
        Return Serialize(ListData)
    End Function


    ''' <summary>
    ''' Takes text from CopyObjects; each element must be a String or the For Each conversion fails.
    ''' Each string is handed, with the document, to NovoSerializer.DeSerialize.
    ''' </summary>
    Friend Sub PasteObjects(ByVal dStr As String)
        Dim list As ArrayList = DeSerialize(dStr)
        Dim untlist As New ArrayList
        For Each unit As String In list
            NovoSerializer.DeSerialize(drawDocument, unit)
        Next
    End Sub

    ''' <summary>
    ''' Renders the whole document at its own resolution with smoothing off. Under a trial licence
    ''' it stamps three translucent red captions, then traces white lines along all four edges;
    ''' PrintDoc prints this result.
    ''' </summary>
    Friend Function GetDocAsImage() As Bitmap
        Dim bmpExport As New Nevron.Diagram.NImageExporter(drawDocument)
        bmpExport.Resolution = drawDocument.Resolution
        bmpExport.GraphicsSettings.SmoothingMode = Drawing2D.SmoothingMode.None
        bmpExport.GraphicsSettings.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        Dim bmp As Bitmap = bmpExport.RenderToBitmap
        Dim i As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)

        If CType(mainFrm._license, Xheo.Licensing.ExtendedLicense).IsTrial Then
            ' Colour alpha 70 of 255 makes the text translucent. x is the document width times
            ' mdGlobals.getDi for the custom unit, divided by 5. The three copies sit at y = 0, at
            ' half the height so scaled, and at the full scaled height less 110 pixels.
            i.DrawString("EVBENIA TRIAL VERSION", New Font("Verdana", 24, FontStyle.Bold), New SolidBrush(Color.FromArgb((70), 255, 0, 0)), drawDocument.Width * mdGlobals.getDi(drawDocument.CustomWorldMeasurementUnit) / 5, 0)
            i.DrawString("EVBENIA TRIAL VERSION", New Font("Verdana", 24, FontStyle.Bold), New SolidBrush(Color.FromArgb((70), 255, 0, 0)), drawDocument.Width * mdGlobals.getDi(drawDocument.CustomWorldMeasurementUnit) / 5, drawDocument.Height * mdGlobals.getDi(drawDocument.CustomWorldMeasurementUnit) / 2)
            i.DrawString("EVBENIA TRIAL VERSION", New Font("Verdana", 24, FontStyle.Bold), New SolidBrush(Color.FromArgb((70), 255, 0, 0)), drawDocument.Width * mdGlobals.getDi(drawDocument.CustomWorldMeasurementUnit) / 5, drawDocument.Height * mdGlobals.getDi(drawDocument.CustomWorldMeasurementUnit) - 110)

        End If

        ' The edges come from VisibleClipBounds, which for an image Graphics spans the whole
        ' bitmap; the top line uses a 2-pixel pen and the other three use the default width.
        i.DrawLine(New Pen(Color.White, 2), 0, 0, i.VisibleClipBounds.Width, 0)
        i.DrawLine(New Pen(Color.White), 0, 0, 0, i.VisibleClipBounds.Height)
        i.DrawLine(New Pen(Color.White), 0, i.VisibleClipBounds.Height, i.VisibleClipBounds.Width, i.VisibleClipBounds.Height)
        i.DrawLine(New Pen(Color.White), i.VisibleClipBounds.Width, 0, i.VisibleClipBounds.Width, i.VisibleClipBounds.Height)
        ' Released before the bitmap is handed on: under Mono a Graphics finalized after its disposed bitmap crashes.
        i.Dispose()

        Return bmp
    End Function

    ''' <summary>
    ''' Same render as GetDocAsImage without the caption or frame, forced to 24 bpp so the bitmap
    ''' has no alpha channel.
    ''' </summary>
    Friend Function GetDocAsImageForRotate() As Bitmap
        Dim bmpExport As New Nevron.Diagram.NImageExporter(drawDocument)
        bmpExport.Resolution = drawDocument.Resolution
        bmpExport.GraphicsSettings.SmoothingMode = Drawing2D.SmoothingMode.None
        bmpExport.GraphicsSettings.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        bmpExport.PixelFormat = Imaging.PixelFormat.Format24bppRgb

        Dim bmp As Bitmap = bmpExport.RenderToBitmap
        Return bmp

    End Function

    ''' <summary>
    ''' Renders at resolution 8 for speed, then scales to fit 112 × 80. A 66 × 94 render gives
    ''' factor 94/80 = 1.175, width 56.2 ≤ 112, so 56 × 80. For 70 × 50 the factor stays 0, 70/0 is
    ''' +Infinity, so the factor becomes 70/112 = 0.625 and the result is enlarged to 112 × 80. A
    ''' Nothing render returns Nothing.
    ''' </summary>
    Friend Function GetDocAsImageZoom() As Bitmap
        imageExporter = New Nevron.Diagram.NImageExporter(drawDocument)
        imageExporter.Resolution = 8
        imageExporter.GraphicsSettings.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        imageExporter.GraphicsSettings.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
        imageExporter.PixelFormat = Imaging.PixelFormat.Format24bppRgb
        Dim bmp As Bitmap = imageExporter.RenderToBitmap
        imageExporter = Nothing
        Dim factor As Single


        If Not bmp Is Nothing Then
            If bmp.Height > 80 Then
                factor = bmp.Height / 80
            End If
            If (bmp.Width / factor) > 112 Then
                factor = bmp.Width / 112
            End If
            Return bmp.GetThumbnailImage(bmp.Width / factor, bmp.Height / factor, Nothing, Nothing)
        End If
    End Function


    ''' <summary>
    ''' Exports only the given bounds with the exporter's default settings and no caption or frame.
    ''' </summary>
    Friend Function GetDocAsImage(ByVal rec As RectangleF) As Bitmap
        Dim bmpExport As New Nevron.Diagram.NImageExporter(drawDocument)
        bmpExport.ExportBounds = rec

        Return bmpExport.RenderToBitmap
    End Function

    ''' <summary>
    ''' cRect is in the document's measurement unit and is multiplied by mdGlobals.getDi to give
    ''' pixels in mainFrm.FillBitmap; for example X = 10 becomes 10 × di. The copy keeps the source
    ''' dpi, and the method returns Nothing when no fill bitmap exists.
    ''' </summary>
    Friend Function CopyBackground(ByVal cRect As RectangleF, ByVal isCut As Boolean) As Bitmap
        Dim backGroundBit As Bitmap = mainFrm.FillBitmap
        If backGroundBit Is Nothing Then
            Return Nothing
        End If

        Dim di As Single = mdGlobals.getDi(drawDocument.MeasurementUnit)
        Dim nRect As New RectangleF

        nRect.X = cRect.X * di
        nRect.Y = cRect.Y * di
        nRect.Height = cRect.Height * di
        nRect.Width = cRect.Width * di

        ' CInt rounds the scaled size to the nearest integer; a marquee that rounds to zero width
        ' or height makes the Bitmap constructor throw.
        Dim backGR As New Bitmap(CInt(nRect.Width), CInt(nRect.Height))
        backGR.SetResolution(backGroundBit.HorizontalResolution, backGroundBit.VerticalResolution)

        Dim g As Graphics = Graphics.FromImage(backGR)
        ' This DrawImage overload copies the nRect region of the source, in pixels, to the
        ' top-left of the new bitmap.
        g.DrawImage(backGroundBit, 0, 0, nRect, GraphicsUnit.Pixel)
        g.Dispose()
        Return backGR
    End Function

    ''' <summary>
    ''' Paints cRect straight into the background picture box's fill bitmap in place, so cRect is
    ''' taken as pixels here, not scaled as in CopyBackground. A new fill style wrapping the same
    ''' bitmap is then assigned so the shape takes the change. SetBackGroundLayer leaves the
    ''' background layer active, and a missing "BackGround" child makes PicBox Nothing.
    ''' </summary>
    Friend Function FillBackground(ByVal cRect As RectangleF, ByVal aColor As Color) As Bitmap
        Dim PicBox As NovoPictureBox = SetBackGroundLayer.GetChildByName("BackGround")
        Dim aFillStyle As Nevron.GraphicsCore.NImageFillStyle = PicBox.Style.FillStyle
        Dim g As Graphics = System.Drawing.Graphics.FromImage(aFillStyle.Bitmap)
        g.FillRectangle(New SolidBrush(aColor), cRect)
        g.Dispose()
        PicBox.Style.FillStyle = New Nevron.GraphicsCore.NImageFillStyle(aFillStyle.Bitmap)
        Return aFillStyle.Bitmap

    End Function


    ''' <summary>
    ''' Convenience overload that owns its brush, disposing it once the shared overload has drawn
    ''' with it.
    ''' </summary>
    Friend Function EraserBackground(ByVal ePoint As Point, ByVal eWidth As Integer, ByVal aColor As Color) As Bitmap
        Dim eBrush As New SolidBrush(aColor)
        EraserBackground = EraserBackground(ePoint, eBrush, eWidth)
        eBrush.Dispose()
    End Function

    ''' <summary>
    ''' Fills an eWidth × eWidth pixel square whose top-left corner is ePoint, editing the
    ''' background bitmap in place as FillBackground does, and leaves the background layer active.
    ''' </summary>
    Friend Function EraserBackground(ByVal ePoint As Point, ByVal eBrush As SolidBrush, ByVal eWidth As Integer) As Bitmap
        Dim PicBox As NovoPictureBox = SetBackGroundLayer.GetChildByName("BackGround")
        Dim aFillStyle As Nevron.GraphicsCore.NImageFillStyle = PicBox.Style.FillStyle
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(aFillStyle.Bitmap)
        g.FillRectangle(eBrush, New Rectangle(ePoint.X, ePoint.Y, eWidth, eWidth))
        g.Dispose()
        PicBox.Style.FillStyle = New Nevron.GraphicsCore.NImageFillStyle(aFillStyle.Bitmap)
        Return aFillStyle.Bitmap
    End Function
    ''' <summary>
    ''' Draws aBitMap at its own pixel size into mainFrm.FillBitmap at cRect's rounded X and Y,
    ''' ignoring cRect's size. The picture box is then given a fill built from
    ''' mainFrm.GetBackGround, which is also the bitmap returned.
    ''' </summary>
    Friend Function PasteBackground(ByVal aBitMap As Bitmap, ByVal cRect As RectangleF) As Bitmap
        Dim PicBox As NovoPictureBox = SetBackGroundLayer.GetChildByName("BackGround")

        Dim backGroundBit As Bitmap = mainFrm.GetBackGround
        Dim g As Graphics = Graphics.FromImage(mainFrm.FillBitmap)
        g.DrawImage(aBitMap, CInt(cRect.X), CInt(cRect.Y), New Rectangle(0, 0, aBitMap.Width, aBitMap.Height), GraphicsUnit.Pixel)
        g.Dispose()

        PicBox.Style.FillStyle = New Nevron.GraphicsCore.NImageFillStyle(backGroundBit)
        Return backGroundBit

    End Function


    ''' <summary>
    ''' The first RemoveAllChildren empties whichever layer is active on entry; the second empties
    ''' the background layer. The method ends with the markup layer active and the fill bitmap
    ''' cleared, and the undo and redo stacks emptied so nothing can restore the removed shapes.
    ''' </summary>
    Friend Sub clearDocument()
        drawDocument.HistoryService.UndoStack.Clear()
        drawDocument.HistoryService.RedoStack.Clear()
        drawDocument.ActiveLayer.RemoveAllChildren()
        SetBackGroundLayer()
        drawDocument.ActiveLayer.RemoveAllChildren()
        drawDocument.BackgroundStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(Color.White)
        SetMarkupLayer()
        mainFrm.FillBitmap = Nothing
    End Sub

    ''' <summary>
    ''' Searches only the layer active at call time, so it finds the marquee only while the marquee
    ''' layer is active; with none found it returns an all-zero rectangle.
    ''' </summary>
    Friend Function GetMarquee() As RectangleF
        Dim aMarquee As NovoMarquee = drawDocument.ActiveLayer.GetChildByName("BackGroundMarquee")
        If aMarquee Is Nothing Then Return New RectangleF(0, 0, 0, 0) Else Return aMarquee.Bounds

    End Function

    ''' <summary>
    ''' Switches to the marquee layer for the lookup and removal, then hands the markup layer back
    ''' as the active one.
    ''' </summary>
    Friend Sub RemoveMarquee()
        SetMarqueeLayer()
        Dim aMarquee As NovoMarquee = drawDocument.ActiveLayer.GetChildByName("BackGroundMarquee")
        drawDocument.ActiveLayer.RemoveChild(aMarquee)
        DrawingView.Refresh()
        SetMarkupLayer()

    End Sub

    ''' <summary>
    ''' Reverse of SaveDrawing: the file's ASCII text is Base64-decoded into a NovoDocument. A saved
    ''' background restores the page size and resolution and hides the grid; otherwise the grid is
    ''' shown. The scale is then applied, and the markup layer is refilled from the saved strings.
    ''' </summary>
    Public Function OpenDrawing(ByVal aFileName As String) As Boolean
        Dim anObject As NovoSerializer

        Dim aFile As New System.IO.FileStream(aFileName, IO.FileMode.Open)
        ' An upper bound of Length − 1 sizes the array to exactly Length bytes.
        Dim stuff(aFile.Length - 1) As Byte
        clearDocument()
        aFile.Read(stuff, 0, aFile.Length)
        Dim objectList As String = System.Text.Encoding.ASCII.GetString(stuff)
        aFile.Close()
        SetMarkupLayer()
        Dim aDoc As NovoDocument = DeSerialize(objectList)
        Dim dProp As NovoDocumentProps = aDoc.doc

        If (Not dProp.BackGround Is Nothing) Then
            mainFrm.SetBackGround(dProp.BackGround, dProp.Scale)
            drawDocument.Width = dProp.DSize.Width
            drawDocument.Height = dProp.DSize.Height
            drawDocument.Resolution = dProp.DocRes
            DrawingView.Grid.Visible = False
        Else
            DrawingView.Grid.Visible = True
        End If

        ' The drawing's scale and units come back with it.
        If dProp.Units IsNot Nothing Then
            ' The world unit is always millimetres; only the display unit and scale factor come
            ' from the file, and the scale is also kept in _CurrentScaleFactor.
            SetEvbeniaScale(Nevron.GraphicsCore.NMetricUnit.Millimeter, dProp.Units, dProp.Scale)
            _CurrentScaleFactor = dProp.Scale
        End If
        Dim ListDoc As ArrayList = aDoc.objects
        ' Clears the active layer again just before rebuilding, so the only shapes left there are
        ' the ones read from the file.
        NDrawingDocument1.ActiveLayer.RemoveAllChildren()
        For Each obj As String In ListDoc
            anObject = NovoSerializer.DeSerialize(NDrawingDocument1, obj)

        Next
        NDrawingDocument1.RefreshAllViews()

    End Function


    Public ReadOnly Property drawDocument() As Nevron.Diagram.NDrawingDocument
        Get
            Return NDrawingDocument1

        End Get
    End Property

#Region "Mouse Actions"
    Public WriteOnly Property DocumentZoomPanel() As ZoomPanel
        Set(ByVal Value As ZoomPanel)
            ' The view is given to the panel's pan-and-zoom control as its master, so any later
            ' DrawingView changes reach that palette.
            ZoomForm = Value
            ' The palette's pan-and-zoom control follows this view.
            ZoomForm.NPanAndZoomControl1.MasterView = DrawingView
        End Set
    End Property

    ''' <summary>
    ''' Goes on only when both IsInRulerPaintArea calls return True and the tool is neither select
    ''' nor pan; the view handles those two tools itself.
    ''' </summary>
    Private Sub DrawingView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles DrawingView.MouseDown
        If (DrawingView.HorizontalRuler.IsInRulerPaintArea(e.X) = False Or DrawingView.VerticalRuler.IsInRulerPaintArea(e.Y) = False) _
         OrElse (DManager.CurrentShape = ToolboxPanel.Shapes.shpSELECT Or DManager.CurrentShape = ToolboxPanel.Shapes.shpPAN) Then Return
        If DManager.CurrentShape <> ToolboxPanel.Shapes.shpPAN Then
            DManager.ProcessMouseDown(e.Button, DrawingView.GetMousePositionInScene())
        End If
    End Sub


    ''' <summary>
    ''' With the select tool it repaints and reports the selection. For any other tool except pan,
    ''' the release reaches the manager only while it has an active shape, so stray releases with
    ''' nothing in progress are dropped.
    ''' </summary>
    Private Sub frmView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
         Handles DrawingView.MouseUp
        If DrawingView.HorizontalRuler.IsInRulerPaintArea(e.X) = False Or DrawingView.VerticalRuler.IsInRulerPaintArea(e.Y) = False Then Return

        If DManager.CurrentShape = ToolboxPanel.Shapes.shpSELECT Then
            DrawingView.Invalidate()
            RaiseEvent ItemsSelected(Me, DrawingView.Selection.Nodes.ToArray(GetType(Object)))

        Else

            If Not (DManager.CurrentShape = ToolboxPanel.Shapes.shpPAN) Then
                If DManager.ActiveShapeObject Is Nothing Then
                    Return
                End If
                DManager.ProcessMouseUp(e.Button, DrawingView.GetMousePositionInScene())

            End If

        End If
    End Sub
    ''' <summary>
    ''' MouseOnView fires before the ruler check, so coordinates are reported even where drawing
    ''' input is ignored; any exception from a listener is caught so it cannot stop the move from
    ''' being processed.
    ''' </summary>
    Private Sub DrawingView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DrawingView.MouseMove
        Dim mousePoint As PointF = DrawingView.GetMousePositionInScene()

        Try
            RaiseEvent MouseOnView(mousePoint.X, mousePoint.Y)
        Catch ex As Exception
            Console.WriteLine("")
        End Try
        If DrawingView.HorizontalRuler.IsInRulerPaintArea(e.X) = False Or DrawingView.VerticalRuler.IsInRulerPaintArea(e.Y) = False Then Return

        If DManager.CurrentShape = ToolboxPanel.Shapes.shpSELECT And DManager.CurrentShape = ToolboxPanel.Shapes.shpPAN Then Return

        ' The manager receives the button state, the scene position and the Shift flag kept by the
        ' key handlers.
        DManager.ProcessMouseMove(e.Button, DrawingView.GetMousePositionInScene(), keyShift)

    End Sub

#End Region
    Private Sub ChangingObject(ByVal s As Object, ByVal d As String)
    End Sub

    ''' <summary>
    ''' Setup runs with history paused so none of it lands on the undo stack. It adds three layers
    ''' in the order background-edit, markup, marquee, with markup active. The page is portrait, 210
    ''' wide by 297 high in millimetres at resolution 300 and scale 1. Each call adds a further set
    ''' of layers and event subscriptions.
    ''' </summary>
    Friend Sub LoadView(ByVal e As System.EventArgs)

        ' pause history so shapes being created dont enter history
        drawDocument.HistoryService.Pause()
        'Set a scroll bar on the view to centrally locate the initial view when being laid up on main form.
        DrawingView.ScrollBars = ScrollBars.Both
        DrawingView.Focus()
        NDrawingDocument1.Style.TextStyle = New Nevron.GraphicsCore.NTextStyle(New Font("Verdana", 3, FontStyle.Regular, GraphicsUnit.Point))

        BackGroundEditLayer = New Nevron.Diagram.NLayer
        MarkupLayer = New Nevron.Diagram.NLayer
        MarqueeLayer = New Nevron.Diagram.NLayer
        MarkupLayer.Name = "MarkupLayer"
        BackGroundEditLayer.Name = "BackGroundEditLayer"
        MarqueeLayer.Name = "MarqueeLayer"
        ' Only the five most recent actions can be undone.
        drawDocument.HistoryService.MaxUndoLevels = 5 'Set History Stacks
        NDrawingDocument1.Layers.AddChild(BackGroundEditLayer)
        NDrawingDocument1.Layers.AddChild(MarkupLayer)
        NDrawingDocument1.Layers.AddChild(MarqueeLayer)
        NDrawingDocument1.ActiveLayerUniqueId = MarkupLayer.UniqueId
        mainFrm.pnlView.NDrawingDocument1.DrawingScaleMode = Nevron.Diagram.DrawingScaleMode.NoScale
        NDrawingDocument1.Resolution = 300
        DrawingView.ViewportOrigin = New PointF(0, 0)
        _CurrentScaleFactor = 1
        SetEvbeniaScale(Nevron.GraphicsCore.NMetricUnit.Millimeter, Nevron.GraphicsCore.NMetricUnit.Millimeter, 1)
        NDrawingDocument1.Height = 297
        NDrawingDocument1.Width = 210
        drawDocument.Location = New PointF(0, 0)
        DrawingView.GlobalVisibility.ShowConnectionPoints = False
        DrawingView.PreviewManager.PreviewWithOriginalStyle = True

        drawDocument.AutoBoundsMode = Nevron.Diagram.AutoBoundsMode.None
        ' Make sure highligted and selected entities appearance do not contain modifications 
        'of the base appearance not related with the fill and text style
        'This means - no font changed please
        DrawingView.InteractiveAppearance.HighlightedAppearanceChangeMode = Nevron.Diagram.AppearanceChangeMode.PreserveAllModifications
        DrawingView.InteractiveAppearance.SelectedAppearanceChangeMode = Nevron.Diagram.AppearanceChangeMode.PreserveAllModifications
        DrawingView.InteractiveAppearance.ChangeSelectedText = False
        DrawingView.InteractiveAppearance.ChangeHighlightedText = False
        ' Registers the "Distance" arrowhead before any shape can refer to it.
        CreateDistanceLineEnds()

        DrawingView.StretchToWidth()
        'this gives us a base unit scale to use from and calibrate against

        mainFrm.pnlView.drawDocument.MeasurementSystemManager.DefaultMeasurementUnit = Nevron.GraphicsCore.NMetricUnit.Millimeter


        drawDocument.HistoryService.Resume()
        ' Hides whichever layer is first in the Layers collection.
        NDrawingDocument1.Layers.GetChildAt(0).Visible = False
        ' These handlers let the manager switch the active layer and ask for properties to be
        ' filled in; DManager must already be set here.
        AddHandler DManager.SetMarkup, New NovoDrawingManager.SetMarkupEventHandler(AddressOf SetMu)
        AddHandler DManager.SetBackGround, New NovoDrawingManager.SetBackGroundEventHandler(AddressOf SetBg)
        AddHandler DManager.setMarquee, New NovoDrawingManager.setMarqueeEventHandler(AddressOf SetMa)
        AddHandler DManager.PopulateProp, New NovoDrawingManager.PopulatePropEventHandler(AddressOf PopulatePro)
        GC.Collect()

    End Sub

    Friend Sub SetMarkup() Handles DrawingView.SetToMarkup
        Me.SetMarkupLayer()
    End Sub

    ''' <summary>
    ''' Each Set…Layer function makes its layer active by UniqueId and returns it, so callers can
    ''' act on it at once.
    ''' </summary>
    Public Function SetBackGroundLayer() As Nevron.Diagram.NLayer
        NDrawingDocument1.ActiveLayerUniqueId = BackGroundEditLayer.UniqueId
        Return NDrawingDocument1.ActiveLayer
    End Function

    Public Function SetMarkupLayer() As Nevron.Diagram.NLayer

        NDrawingDocument1.ActiveLayerUniqueId = MarkupLayer.UniqueId
        Return NDrawingDocument1.ActiveLayer

    End Function
    Public Function SetMarqueeLayer() As Nevron.Diagram.NLayer
        NDrawingDocument1.ActiveLayerUniqueId = MarqueeLayer.UniqueId
        Return NDrawingDocument1.ActiveLayer


    End Function
    ''' <summary>
    ''' Builds a composite named "Distance": a vertical line running 2000 above and below the origin
    ''' plus a one-unit horizontal line, drawn with a transparent stroke inside 900 × 2000 bounds.
    ''' It is added to the document's arrowhead stencil.
    ''' </summary>
    Friend Sub CreateDistanceLineEnds()
        Dim aGeom As New Nevron.Diagram.NGeometryComposite
        aGeom.Name = "Distance"
        aGeom.AddChild(New Nevron.Diagram.NLine(0, -2000, 0, 2000))
        aGeom.Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(1, Color.Transparent)
        aGeom.AddChild(New Nevron.Diagram.NLine(New PointF(0, 0), New PointF(1, 0)))
        aGeom.Bounds = New RectangleF(0, 0, 900, 2000)
        NDrawingDocument1.ArrowheadShapeStencil.AddChild(aGeom)
    End Sub

    Private Sub ItemDragging(ByVal dArea As System.Drawing.RectangleF) Handles DrawingView.ItemDragging
        If DManager.ActiveShapeObject Is Nothing Then
            Return
        End If
    End Sub

#Region "Events"

    ''' <summary>
    ''' Any key release clears the flag, even when Shift is still held.
    ''' </summary>
    Private Sub DrawingView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawingView.KeyUp
        keyShift = False
    End Sub

    Private Sub DrawingView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrawingView.KeyDown
        keyShift = e.Shift

    End Sub

    ''' <summary>
    ''' Looks for the edited node among the active layer's direct children, then inside each
    ''' NovoTable child. When no table holds it, nm is left pointing to the last child visited, not
    ''' Nothing.
    ''' </summary>
    Private Sub DrawingView_StartEdit(ByVal aNode As Nevron.Dom.INNode) Handles DrawingView.StartEdit
        nm = NDrawingDocument1.ActiveLayer.GetChildFromUniqueId(CObj(aNode).UniqueId)
        If nm Is Nothing Then
            For i As Integer = 0 To NDrawingDocument1.ActiveLayer.ChildrenCount - 1
                nm = NDrawingDocument1.ActiveLayer.GetChildAt(i)
                If TypeOf nm Is NovoTable Then
                    If (CType(nm, NovoTable).GetChildFromUniqueId(CObj(aNode).UniqueId)) IsNot Nothing Then
                        nm = CType(nm, NovoTable).GetChildFromUniqueId(CObj(aNode).UniqueId)
                        Exit For
                    End If
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Refresh is locked while unit, display unit and scale change, so the view is not redrawn in a
    ''' half-updated state. The markup layer is left active afterwards.
    ''' </summary>
    Public Function SetEvbeniaScale(ByVal WorldUnit As Nevron.GraphicsCore.NMeasurementUnit, ByVal DisplayUnits As Nevron.GraphicsCore.NMeasurementUnit, ByVal ScaleFactor As Single)
        DrawingView.LockRefresh = True

        drawDocument.MeasurementUnit = WorldUnit
        drawDocument.CustomWorldMeasurementUnit = DisplayUnits
        drawDocument.CustomScale = ScaleFactor

        DrawingView.LockRefresh = False
        SetMarkupLayer()

    End Function


    ''' <summary>
    ''' SetBg, SetMu and SetMa are the manager's event targets; each only changes the active layer.
    ''' </summary>
    Public Sub SetBg()
        NDrawingDocument1.ActiveLayerUniqueId = BackGroundEditLayer.UniqueId

    End Sub


    Public Sub SetMu()
        NDrawingDocument1.ActiveLayerUniqueId = MarkupLayer.UniqueId

    End Sub

    Public Sub SetMa()
        NDrawingDocument1.ActiveLayerUniqueId = MarqueeLayer.UniqueId

    End Sub
    ''' <summary>
    ''' The metafile frame is the page's size taken as points, with this control's device context as
    ''' the reference. The page is then drawn into it with antialiasing.
    ''' </summary>
    Friend Function createMetafile(ByVal page As Atalasoft.Imaging.Codec.Pdf.Page) As System.Drawing.Imaging.Metafile
        ' use this control's GDI to create metafile:
        Dim g As Graphics = Me.CreateGraphics()
        Dim h As IntPtr = g.GetHdc()

        ' create metafile from ref device context:
        Dim mf As New System.Drawing.Imaging.Metafile(h, New Rectangle(0, 0, _
        CInt(page.Width), CInt(page.Height)), _
        Drawing.Imaging.MetafileFrameUnit.Point)

        ' release the ref DC:
        g.ReleaseHdc(h)
        g.Dispose()

        ' draw the page:
        Dim mg As Graphics = Graphics.FromImage(mf)
        mg.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        page.Draw(mg)
        mg.Dispose()

        Return mf
    End Function


    Private Sub DrawingView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawingView.Click

    End Sub

#End Region

End Class
