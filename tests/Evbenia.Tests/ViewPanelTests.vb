Imports Xunit
Imports Evbenia
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' The View, Window and Help menus, the toolbar-only tools, the colour, zoom and properties
''' palettes and the status bar, each through the program's own handlers on the main window.
''' </summary>
<Collection("Main window")>
Partial Public Class ViewPanelTests

#Region "View menu"

    ''' <summary>
    ''' Each menu item is clicked twice: the first click must hide its strip and uncheck the item,
    ''' the second must show and check both again. The test therefore expects all four toolbars to
    ''' start visible, and it leaves them visible for the other tests on the shared main window.
    ''' </summary>
    <Fact>
    Public Sub ToolBarsMenuHidesAndShowsEachToolbar()
        Dim f As frmMain = TestApp.MainForm()
        ' Keys are the View menu items; values are control keys of the strips in the top dock
        ' area, as Strip looks them up. A key with no matching strip gives Nothing, and the
        ' Visible check then throws.
        Dim cases As New Dictionary(Of MenuItem, String) From {
            {f.mnOperationTB, "MainToolBar"}, {f.mnArrangeTB, "Arrange Toolbar"},
            {f.mnTextTB, "Text Toolbar"}, {f.mnViewTB, "View Toolbar"}}
        For Each c As KeyValuePair(Of MenuItem, String) In cases
            c.Key.PerformClick()
            ' The toolbar key is the failure message, so a failing case names its toolbar.
            Assert.False(Strip(f, c.Value).Visible, c.Value)
            Assert.False(c.Key.Checked)
            c.Key.PerformClick()
            Assert.True(Strip(f, c.Value).Visible, c.Value)
            Assert.True(c.Key.Checked)
        Next
    End Sub

    ''' <summary>
    ''' Each palette is hidden and shown once through its menu item and once more for the zoom
    ''' palette through the View toolbar, so every palette ends visible as it started.
    ''' </summary>
    <Fact>
    Public Sub PalettesMenuHidesAndShowsEachPaletteAndItsCheckFollows()
        Dim f As frmMain = TestApp.MainForm()
        Dim cases As New Dictionary(Of MenuItem, Control) From {
            {f.mnZoomPalette, f.pnlZoom}, {f.mnColourPalette, f.pnlColour},
            {f.mnToolboxPalette, f.pnlToolBox}, {f.mnPropertiesPalette, f.pnlProperties}}
        For Each c As KeyValuePair(Of MenuItem, Control) In cases
            c.Key.PerformClick()
            ' The Palette menu's popup handler is raised after each click, as when the user opens
            ' the menu, and the Checked asserts are made only after it has run.
            TestApp.CallMember(f.mnPalette, "OnPopup", EventArgs.Empty)
            Assert.False(c.Value.Visible, c.Key.Text)
            Assert.False(c.Key.Checked, c.Key.Text)
            c.Key.PerformClick()
            TestApp.CallMember(f.mnPalette, "OnPopup", EventArgs.Empty)
            Assert.True(c.Value.Visible, c.Key.Text)
            Assert.True(c.Key.Checked, c.Key.Text)
        Next
        ' The View toolbar's Zoom Panel button toggles the same palette.
        Tool(f, "Zoom Panel").PerformClick()
        ' After the loop the zoom palette is visible, so the first toolbar click must hide it and
        ' the second bring it back.
        Assert.False(f.pnlZoom.Visible)
        Tool(f, "Zoom Panel").PerformClick()
        Assert.True(f.pnlZoom.Visible)
    End Sub

    ''' <summary>
    ''' One menu item governs both rulers; the second click restores the starting state.
    ''' </summary>
    <Fact>
    Public Sub ShowRulersHidesAndShowsBothRulers()
        Dim f As frmMain = TestApp.MainForm()
        f.mnShowRulers.PerformClick()
        Assert.False(f.pnlView.DrawingView.HorizontalRuler.Visible)
        Assert.False(f.pnlView.DrawingView.VerticalRuler.Visible)
        f.mnShowRulers.PerformClick()
        Assert.True(f.pnlView.DrawingView.HorizontalRuler.Visible)
        Assert.True(f.pnlView.DrawingView.VerticalRuler.Visible)
    End Sub

    <Fact>
    Public Sub RotatePageSwapsTheSidesOfAnEmptyPage()
        Dim f As frmMain = NewDrawing()
        ' The sides are read before turning; afterwards width and height must have exchanged
        ' values.
        Dim w As Single = f.pnlView.drawDocument.Width, h As Single = f.pnlView.drawDocument.Height
        Tool(f, "Rotate Page").PerformClick()
        Assert.Equal(h, f.pnlView.drawDocument.Width)
        Assert.Equal(w, f.pnlView.drawDocument.Height)
        ' With no shapes and no background the page is only turned and no flattened picture is
        ' made.
        Assert.Null(f.FillBitmap)
    End Sub

    <Fact>
    Public Sub RotatePageFlattensAndTurnsAPageWithShapesAndBackground()
        Dim f As frmMain = NewDrawing()
        Dim doc As Nevron.Diagram.NDrawingDocument = f.pnlView.drawDocument
        ' At 72 dpi a shape of 40 x 30 mm spans about 113 x 85 pixels (40 x 72 / 25.4), which puts
        ' the 20-pixel probe points below well inside it.
        doc.Resolution = 72
        ' Both a background and a filled shape are present, so Rotate Page has something to
        ' flatten and asks first.
        f.SetBackGround(New Bitmap(50, 50), 1)
        Dim r As NovoRectangle = AddRectangle(f, 0, 0)
        r.FillColour = Color.Red
        Dim w As Single = doc.Width, h As Single = doc.Height

        ' No leaves the drawing as it is.
        Answer("No")
        ' The answer is queued before the click because the handler shows a modal question; the
        ' timer clicks No while PerformClick waits in the dialog.
        f.mnRotatePage.PerformClick()
        ' ChildrenCount(Nothing) counts every child of the active layer; the one rectangle is
        ' still there.
        Assert.Equal(1, doc.ActiveLayer.ChildrenCount(Nothing))
        Assert.Equal(w, doc.Width)

        Answer("Yes")
        ' Yes flattens the shapes into the background picture and turns the page.
        f.mnRotatePage.PerformClick()
        Assert.Equal(0, doc.ActiveLayer.ChildrenCount(Nothing))
        Assert.Equal(h, doc.Width)
        Assert.Equal(w, doc.Height)
        Dim bg As Bitmap = f.FillBitmap
        ' The picture's orientation follows the new page: it is wider than tall exactly when the
        ' new width h exceeds w.
        Assert.Equal(h > w, bg.Width > bg.Height)
        ' The red shape at the page's top-left corner now lies at the top-right.
        Assert.Equal(Color.Red.ToArgb(), bg.GetPixel(bg.Width - 20, 20).ToArgb())
        ' The old corner must no longer be red, so a picture drawn without turning would fail
        ' here.
        Assert.NotEqual(Color.Red.ToArgb(), bg.GetPixel(20, 20).ToArgb())
        ' Flattening leaves nothing to undo, and the Undo menu item follows that.
        Assert.Equal(0, doc.HistoryService.UndoStack.Count)
        Assert.False(f.mnUndo.Enabled)
    End Sub

    <Fact>
    Public Sub SnapShotMakesTheMarkedAreaTheBackgroundOfTheSmallestFittingPaper()
        Dim f As frmMain = NewDrawing()
        Dim doc As Nevron.Diagram.NDrawingDocument = f.pnlView.drawDocument
        ' Resolution 72 sets di = 72 / 25.4 pixels per millimetre, used for the probe point at the
        ' end.
        doc.Resolution = 72
        AddRectangle(f, 10, 10).FillColour = Color.Blue
        Dim w As Single = doc.Width
        ' Without a marked area Snap Shot leaves the drawing as it is.
        f.mnSnapShot.PerformClick()
        ' No marquee means no shape was removed and the paper size is unchanged.
        Assert.Equal(1, doc.ActiveLayer.ChildrenCount(Nothing))
        Assert.Equal(w, doc.Width)
        ' The background marquee tool leaves its marquee on the active marquee layer.
        f.pnlView.SetMarqueeLayer().AddChild(New NovoMarquee(New RectangleF(0, 0, 100, 100)))
        ' The program offers Save As at the end; the user cancels it.
        Dim offered As Boolean
        ' The look callback runs when the Save As dialog is found and before Cancel is clicked, so
        ' offered records whether the background was already an image fill at that moment.
        Answer("Cancel", Sub(dlg) offered = doc.BackgroundStyle.FillStyle.FillStyleType = Nevron.GraphicsCore.FillStyleType.Image)
        Tool(f, "Snapshot").PerformClick()
        Assert.True(offered)
        ' Of the papers that hold 100 x 100 mm the smallest is ANSI A (279.4 x 215.9).
        Assert.Equal(279.4F, doc.Width)
        Assert.Equal(215.9F, doc.Height)
        ' The marquee is removed once the snapshot is taken.
        Assert.Equal(0, f.pnlView.SetMarqueeLayer().ChildrenCount(Nothing))
        ' SetMarkupLayer makes the markup layer active again after SetMarqueeLayer, so the count
        ' below is of the markup layer, which the snapshot has emptied.
        f.pnlView.SetMarkupLayer()
        Assert.Equal(0, doc.ActiveLayer.ChildrenCount(Nothing))
        ' The blue shape, 10 mm into the marked area, lies centred on the new page.
        Dim di As Single = 72 / 25.4F
        ' The margins are (279.4 - 100) / 2 = 89.7 and (215.9 - 100) / 2 = 57.95. The shape's
        ' centre lies at 30, 25 in the marked area, so the probe is at (119.7 x 2.835, 82.95 x
        ' 2.835), about pixel 339, 235.
        Assert.Equal(Color.Blue.ToArgb(), f.FillBitmap.GetPixel(CInt((89.7F + 30) * di), CInt((57.95F + 25) * di)).ToArgb())
        Assert.False(f.pnlView.DrawingView.Grid.Visible)
    End Sub

    <Fact>
    Public Sub FitToPageFitsThePageWidthAndSetsTheSlider()
        Dim f As frmMain = NewDrawing()
        Dim v As NovoView = f.pnlView.DrawingView
        ' Zooming to 3 first means the fit must change the scale, and the toolbar check below
        ' starts from the same point.
        v.Zoom(3)
        f.mnFitToPage.PerformClick()
        Dim fitted As Single = v.ScaleX
        Assert.NotEqual(3.0F, fitted)
        ' The slider holds the scale in sixteenths: a fitted scale of 0.5 gives 8.
        Assert.Equal(CInt(fitted * 16), f.pnlZoom.tbarZoom.Value)
        v.Zoom(3)
        Tool(f, "Fit").PerformClick()
        ' The Fit toolbar item and the menu item reach the same scale from the same starting zoom.
        Assert.Equal(fitted, v.ScaleX)
    End Sub

#End Region

#Region "Window and Help menus"

    <Fact>
    Public Sub WindowMenuShowsTheDocumentName()
        Dim f As frmMain = NewDrawing()
        ' The Window menu's popup handler fills mnDovument with the document's name; a new drawing
        ' is named "New Document".
        TestApp.CallMember(f.Window, "OnPopup", EventArgs.Empty)
        Assert.Equal("New Document", f.mnDovument.Text)
    End Sub

    <Fact>
    Public Sub AboutShowsTheBuyButtonForATrialLicence()
        Dim f As frmMain = TestApp.MainForm()
        ' This licence object stands for the trial case. The Finally resets the field, so later
        ' tests on the same window see no licence even if the click throws.
        f._license = New Xheo.Licensing.ExtendedLicense()
        Dim buy As Boolean = False
        ' With a Nothing caption the About form is closed, but only after look has read whether
        ' the Buy button was shown.
        Answer(Nothing, Sub(dlg) buy = CType(dlg, frmAbout).btnBuy.Visible)
        Try
            f.mnAboutEvbenia.PerformClick()
        Finally
            f._license = Nothing
        End Try
        Assert.True(buy)
    End Sub

#End Region

#Region "Toolbar-only tools"

    <Fact>
    Public Sub ArrangeToolsMoveTheSelectionInTheStackingOrder()
        Dim f As frmMain = NewDrawing()
        ' Added in order, a, b and c hold indices 0, 1 and 2. Then Bring to Front gives b c a,
        ' Send Back gives b a c, Send to Back gives a b c, and Bring Forward gives b a c again.
        Dim a As NovoRectangle = AddRectangle(f, 0, 0), b As NovoRectangle = AddRectangle(f, 10, 10), c As NovoRectangle = AddRectangle(f, 20, 20)
        Dim layer As Nevron.Diagram.NLayer = f.pnlView.drawDocument.ActiveLayer
        f.pnlView.DrawingView.Selection.SingleSelect(a)
        Tool(f, "Bring to Front").PerformClick()
        Assert.Equal(2, layer.IndexOfChild(a))
        Tool(f, "Send Back").PerformClick()
        Assert.Equal(1, layer.IndexOfChild(a))
        Tool(f, "Send to Back").PerformClick()
        Assert.Equal(0, layer.IndexOfChild(a))
        Tool(f, "Bring Forward").PerformClick()
        Assert.Equal(1, layer.IndexOfChild(a))
        Assert.Equal(0, layer.IndexOfChild(b))
        Assert.Equal(2, layer.IndexOfChild(c))
    End Sub

    <Fact>
    Public Sub TextToolsSetTypefaceBoldAndItalicOnTheSelection()
        Dim f As frmMain = NewDrawing()
        Dim a As NovoRectangle = AddRectangle(f, 0, 0), b As NovoRectangle = AddRectangle(f, 50, 50)
        f.pnlView.DrawingView.Selection.SingleSelect(a)
        Dim face As ToolStripComboBox = CType(Tool(f, "Typeface"), ToolStripComboBox)
        ' Any listed face would do; the last one is taken and later compared by name.
        Dim name As String = CStr(face.Items(face.Items.Count - 1))
        ' Setting SelectedItem raises the combo's selection change, as a user's pick does.
        face.SelectedItem = name
        Tool(f, "Bold").PerformClick()
        Tool(f, "Italic").PerformClick()
        Assert.Equal(name, a.myFont.Name)
        Assert.True(a.myFont.Bold)
        Assert.True(a.myFont.Italic)
        ' The unselected shape keeps its own font style.
        Assert.False(b.myFont.Bold)
        ' Unchecking Bold keeps the face and italic; the default font follows the tools too.
        Tool(f, "Bold").PerformClick()
        Assert.False(a.myFont.Bold)
        Assert.True(a.myFont.Italic)
        ' Dfont, the font for new text, carries Italic alone once Bold is unchecked.
        Assert.Equal(FontStyle.Italic, f.Dfont.Style)
        Tool(f, "Italic").PerformClick()
        ' With both tools unchecked the shape's style is back to Regular.
        Assert.Equal(FontStyle.Regular, a.myFont.Style)
    End Sub

    <Fact>
    Public Sub ZoomInAndOutStepTheViewBySixteenthsWithinTheSlider()
        Dim f As frmMain = NewDrawing()
        Dim bar As TrackBar = f.pnlZoom.tbarZoom
        ' A slider value of 16 means scale 1. One Zoom In gives 17, or 1.0625; two Zoom Out steps
        ' give 15, or 0.9375, checked to four decimal places.
        bar.Value = 16
        Tool(f, "Zoom In").PerformClick()
        Assert.Equal(17, bar.Value)
        Assert.Equal(17 / 16, f.pnlView.DrawingView.ScaleX, 4)
        Tool(f, "Zoom Out").PerformClick()
        Tool(f, "Zoom Out").PerformClick()
        Assert.Equal(15 / 16, f.pnlView.DrawingView.ScaleX, 4)
        ' At either end of the slider the zoom stays.
        bar.Value = bar.Maximum
        ' At the maximum, Zoom In leaves the slider where it is.
        Tool(f, "Zoom In").PerformClick()
        Assert.Equal(bar.Maximum, bar.Value)
        bar.Value = bar.Minimum
        ' The scale is set to 1 directly, so the check below shows that Zoom Out at the minimum
        ' changed nothing.
        f.pnlView.DrawingView.Zoom(1)
        Tool(f, "Zoom Out").PerformClick()
        Assert.Equal(bar.Minimum, bar.Value)
        Assert.Equal(1.0F, f.pnlView.DrawingView.ScaleX)
    End Sub

    <Fact>
    Public Sub UnitsListSetsBothRulersByAbbreviationElsePixels()
        Dim f As frmMain = TestApp.MainForm()
        Dim list As ListTool = CType(f.infToolbarManager.Tools("UnitsList"), ListTool)
        Dim pick As Func(Of String, String) = Function(key)
                                                  Dim item As ListToolItem = list.ListToolItems.Find(Function(i) i.Key = key)
                                                  ' The form's own ToolClick handler is raised with
                                                  ' the list tool and the chosen item, as the toolbar
                                                  ' manager raises it on a user pick.
                                                  TestApp.CallMember(f, "infToolbarManager_ToolClick", f.infToolbarManager, New ToolClickEventArgs(list, item))
                                                  ' Both rulers must hold the very same unit object,
                                                  ' not merely equal ones.
                                                  Assert.Same(f.pnlView.DrawingView.HorizontalRuler.MeasurementUnit, f.pnlView.DrawingView.VerticalRuler.MeasurementUnit)
                                                  Return f.pnlView.DrawingView.HorizontalRuler.MeasurementUnit.Abbreviation
                                              End Function
        Assert.Equal("cm", pick("cm"))
        Assert.Equal("mm", pick("mm"))
        Assert.Equal(Nevron.GraphicsCore.NGraphicsUnit.Pixel.Abbreviation, pick("px"))
        ' The test ends on millimetres, so the shared window's rulers are left in that unit.
        pick("mm")
    End Sub

#End Region

#Region "Colour palette"

    <Fact>
    Public Sub ColourPaletteColoursTheSelection()
        Dim f As frmMain = NewDrawing()
        Dim p As ColourPanel = f.pnlColour
        Dim a As NovoRectangle = AddRectangle(f, 0, 0), b As NovoRectangle = AddRectangle(f, 50, 50)
        f.pnlView.DrawingView.Selection.SingleSelect(a)
        ' The Fill button makes fill the target of the swatch and spinners.
        Press(p.btnFill)
        ' The second swatch of the first row is dim grey.
        TestApp.CallMember(p.clrPicker, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 4 + 18 + 8, 4 + 8, 0))
        ' The pick goes both to the selected shape and to the palette's own FillColour; the
        ' unselected shape keeps its colour.
        Assert.Equal(Color.DimGray.ToArgb(), a.FillColour.ToArgb())
        Assert.Equal(Color.DimGray.ToArgb(), p.FillColour.ToArgb())
        Assert.NotEqual(Color.DimGray.ToArgb(), b.FillColour.ToArgb())
        ' A border colour set from code leaves the spinners on the chosen fill swatch.
        p.BorderColour = Color.Red
        p.nmrAlpha.Value = 50
        ' Only the alpha changed; the red channel is still DimGray's.
        Assert.Equal(Color.DimGray.R, a.FillColour.R)

        ' Border swatch, then the red spinner at 100 %.
        Press(p.btnBorder)
        p.nmrRed.Value = 100
        ' The spinner works in percent, so 100 maps to the full channel value 255.
        Assert.Equal(255, a.StrokeColour.R)
        Assert.Equal(255, p.BorderColour.R)

        Press(p.btnNoBorder)
        Assert.Equal(0, a.StrokeColour.A)
        Press(p.btn50Fill)
        ' Half fill is alpha 128 of 255; the colour channels are kept.
        Assert.Equal(128, a.FillColour.A)
        Assert.Equal(Color.DimGray.R, a.FillColour.R)
        Press(p.btnNoFill)
        Assert.Equal(0, a.FillColour.A)
        ' The view style takes the palette colours for the next shapes.
        Assert.Equal(0, f.pnlView.DrawingView.Style.FillStyle.GetPrimaryColor().A)
    End Sub

    <Fact>
    Public Sub MoreOpensTheColourDialogAndOnlyOkTakesItsColour()
        Dim f As frmMain = NewDrawing()
        Dim p As ColourPanel = f.pnlColour
        Dim a As NovoRectangle = AddRectangle(f, 0, 0)
        f.pnlView.DrawingView.Selection.SingleSelect(a)
        Press(p.btnFill)
        p.nmrRed.Value = 100
        Dim before As Integer = a.FillColour.ToArgb()
        Answer("Cancel")
        ' Button1 opens the colour dialog; cancelling it must leave the fill as it was.
        Press(p.Button1)
        Assert.Equal(before, a.FillColour.ToArgb())
        Answer("OK")
        Press(p.Button1)
        ' OK with no colour picked returns the dialog's default colour, which a fresh ColorDialog
        ' also reports.
        Assert.Equal(New ColorDialog().Color.ToArgb(), p.FillColour.ToArgb())
        Assert.Equal(p.FillColour.ToArgb(), a.FillColour.ToArgb())
    End Sub

#End Region

#Region "Zoom palette"

    <Fact>
    Public Sub ZoomPaletteFitsZoomsAndFollowsTheView()
        Dim f As frmMain = NewDrawing()
        Dim z As ZoomPanel = f.pnlZoom
        Dim v As NovoView = f.pnlView.DrawingView
        Press(z.btnFit100)
        Assert.Equal(1.0F, v.ScaleX)
        Assert.Equal(16, z.tbarZoom.Value)
        Press(z.btnPlus)
        Assert.Equal(17 / 16, v.ScaleX, 4)
        Press(z.btnMinus)
        Press(z.btnMinus)
        Assert.Equal(15 / 16, v.ScaleX, 4)
        z.tbarZoom.Value = 32
        ' Setting Value from code does not raise the TrackBar's Scroll event, so OnScroll is
        ' called by hand; 32 sixteenths gives scale 2.
        TestApp.CallMember(z.tbarZoom, "OnScroll", EventArgs.Empty)
        Assert.Equal(2.0F, v.ScaleX)
        Press(z.btnFitHeight)
        Dim h As Single = v.ScaleY
        Press(z.btnFitWidth)
        ' The page and the view differ in shape, so fitting to width and to height give different
        ' scales.
        Assert.NotEqual(h, v.ScaleX)
        Assert.Equal(CInt(v.ScaleX * 16), z.tbarZoom.Value)
        ' A page far taller than the view leaves the slider at its lowest step.
        f.pnlView.drawDocument.Height *= 1000
        Press(z.btnFitHeight)
        Assert.Equal(z.tbarZoom.Minimum, z.tbarZoom.Value)
        f.pnlView.drawDocument.Height /= 1000

        ' The thumbnail and the pan-and-zoom control show the page with its shapes.
        Dim r As NovoRectangle = AddRectangle(f, 0, 0)
        ' The shape is enlarged so its red covers enough of the small thumbnail to be found.
        r.Bounds = New RectangleF(0, 0, 200, 280)
        r.FillColour = Color.Red
        ' The image is cleared so the wait loop below sees only a thumbnail made after the fit.
        z.pbZoom.Image = Nothing
        Press(z.btnFitWidth)
        ' Messages are pumped for up to five seconds, since the thumbnail can arrive after the
        ' click returns.
        Dim until As Date = Now.AddSeconds(5)
        While z.pbZoom.Image Is Nothing AndAlso Now < until
            Application.DoEvents()
        End While
        Assert.True(HasRed(CType(z.pbZoom.Image, Bitmap)))
        Assert.Same(v, z.NPanAndZoomControl1.MasterView)
        Dim shot As New Bitmap(z.NPanAndZoomControl1.Width, z.NPanAndZoomControl1.Height)
        ' DrawToBitmap captures the pan-and-zoom control as it is drawn on screen.
        z.NPanAndZoomControl1.DrawToBitmap(shot, New Rectangle(Point.Empty, shot.Size))
        Assert.True(HasRed(shot))
    End Sub

#End Region

#Region "Properties palette and status bar"

    <Fact>
    Public Sub PropertiesPaletteEditsTheSelectedShape()
        Dim f As frmMain = NewDrawing()
        Dim a As NovoRectangle = AddRectangle(f, 0, 0)
        f.pnlView.DrawingView.Selection.SingleSelect(a)
        ' Raising ItemsSelected as the select tool's mouse-up does makes the properties palette
        ' load the shape.
        Selected(f)
        Dim grid As PropertyGrid = f.pnlProperties.grdProperties
        Assert.True(grid.Enabled)
        ' The grid lists the shape's [Property] members by their names; the user types 4 as the
        ' Border Weight.
        Dim root As GridItem = grid.SelectedGridItem
        ' Walk up to the grid's root so every category is reached.
        While root.Parent IsNot Nothing : root = root.Parent : End While
        Dim rows As New Dictionary(Of String, GridItem)
        ' Rows are collected from two levels, categories and their entries; a repeated label keeps
        ' the last row found.
        For Each row As GridItem In root.GridItems
            rows(row.Label) = row
            For Each inner As GridItem In row.GridItems
                rows(inner.Label) = inner
            Next
        Next
        Assert.Contains("Text Colour", rows.Keys)
        Assert.DoesNotContain("Units", rows.Keys)
        Dim weight As GridItem = rows("Border Weight")
        Dim args() As Object = {4, Nothing}
        ' SetValue is found by reflection on the item's runtime type and given 4 plus Nothing; it
        ' returns True when the value was set.
        Assert.True(CBool(weight.GetType().GetMethod("SetValue").Invoke(weight, args)))
        Assert.Equal(4, a.Weight)
        Assert.Equal(4, weight.Value)
        ' With two shapes selected the grid shows the last one and is locked.
        AddRectangle(f, 50, 50)
        f.mnSelectAll.PerformClick()
        Selected(f)
        ' Select All takes both shapes, and with more than one selected the grid is disabled.
        Assert.False(grid.Enabled)
    End Sub

    <Fact>
    Public Sub StatusBarShowsFileScaleUnitsPdfPositionAndTool()
        Dim f As frmMain = NewDrawing()
        Assert.Equal("New Document", f.statFileName.Text)
        Assert.Equal("1:1", f.statScale.Text)
        Assert.Equal(f.pnlView.drawDocument.CustomWorldMeasurementUnit.Abbreviation, f.statUnits.Text)
        Assert.StartsWith("PDF:", f.statPDF.Text)
        Dim v As NovoView = f.pnlView.DrawingView
        ' The real cursor and the mouse-move event are both put at the view's centre, so the
        ' status text and GetMousePositionInScene refer to the same point.
        Cursor.Position = v.PointToScreen(New Point(v.Width \ 2, v.Height \ 2))
        TestApp.CallMember(v, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, v.Width \ 2, v.Height \ 2, 0))
        Dim scene As PointF = v.GetMousePositionInScene()
        ' The status bar shows scene coordinates as whole numbers, matched here through CLng.
        Assert.Equal("X: " & CLng(scene.X), f.statX.Text)
        Assert.Equal("Y: " & CLng(scene.Y), f.statY.Text)
        f.pnlToolBox.SelectTool(ToolboxPanel.Shapes.shpRECTANGLE)
        Dim rectTool As String = f.statInfo.Text
        f.pnlToolBox.SelectTool(ToolboxPanel.Shapes.shpSELECT)
        ' Choosing another tool must change the hint text and never leave it empty.
        Assert.NotEqual(rectTool, f.statInfo.Text)
        Assert.False(String.IsNullOrEmpty(f.statInfo.Text))
    End Sub

#End Region

End Class
