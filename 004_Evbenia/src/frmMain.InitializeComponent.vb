Option Strict Off
Option Explicit On 
Imports Infragistics.Shared
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinToolbars
Imports System.Windows.Forms
Imports Nevron.UI.WinForm.Controls
Imports Nevron.UI.WinForm.Docking
Imports System.Resources
Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Binary
Imports Atalasoft.Imaging.ImageOutput
Imports Atalasoft.Imaging
Imports Atalasoft.Imaging.Codec

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim DockAreaPane2 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft, New System.Guid("9d1d6f12-ab5b-4306-8bb7-8d144f07accf"))
		Dim DockableControlPane5 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("22056eee-3591-465a-973e-d4adc4770c01"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("9d1d6f12-ab5b-4306-8bb7-8d144f07accf"), -1)
		Dim DockAreaPane1 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedRight, New System.Guid("3889984b-3cd0-4a6c-bf1a-2d5696fbba55"))
		Dim DockableControlPane1 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("67752062-d930-4426-9a4c-95623c198a78"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("3889984b-3cd0-4a6c-bf1a-2d5696fbba55"), -1)
		Dim DockableControlPane2 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("cce0340e-a2dd-4edf-a692-a0ab82e71924"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("3889984b-3cd0-4a6c-bf1a-2d5696fbba55"), -1)
		Dim DockableControlPane3 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("9eaa70ef-b933-4db7-b0d7-d02dd82aa658"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("3889984b-3cd0-4a6c-bf1a-2d5696fbba55"), -1)
		Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("MainToolBar")
		Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyNewDrawing")
		Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyOpenDrawing")
		Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keySaveDrawing")
		Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyImportBG")
		Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyToPDF")
		Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyCut")
		Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyCopy")
		Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyPaste")
		Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyUndo")
		Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyRedo")
		Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Page Setup")
		Dim ButtonTool12 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Rotate Page")
		Dim UltraToolbar2 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("Arrange Toolbar")
		Dim ButtonTool13 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Bring to Front")
		Dim ButtonTool14 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Bring Forward")
		Dim ButtonTool15 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send Back")
		Dim ButtonTool16 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send to Back")
		Dim UltraToolbar3 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("Text Toolbar")
		Dim FontListTool1 As Infragistics.Win.UltraWinToolbars.FontListTool = New Infragistics.Win.UltraWinToolbars.FontListTool("Typeface")
		Dim StateButtonTool1 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Bold", "")
		Dim StateButtonTool2 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Italic", "")
		Dim UltraToolbar4 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("View Toolbar")
		Dim ButtonTool17 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Zoom In")
		Dim ButtonTool18 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Zoom Out")
		Dim ButtonTool19 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Fit")
		Dim StateButtonTool3 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Zoom Panel", "")
		Dim UltraToolbar5 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("Print ToolBar")
		Dim ButtonTool20 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Copy Background")
		Dim ButtonTool21 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Paste Background")
		Dim ButtonTool22 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Snapshot")
		Dim UltraToolbar6 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("Contact ToolBar")
		Dim ButtonTool23 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Evbenia Online")
		Dim ButtonTool24 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Evbenia Contact")
		Dim ButtonTool25 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyNewDrawing")
		Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
		Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool26 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyOpenDrawing")
		Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool27 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keySaveDrawing")
		Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool28 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyImportBG")
		Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool29 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyToPDF")
		Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool30 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyPrint")
		Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool31 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyPrintPreview")
		Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool32 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyCut")
		Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool33 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyCopy")
		Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool34 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyPaste")
		Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool35 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyUndo")
		Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool36 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("keyRedo")
		Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool37 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Page Setup")
		Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool38 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Fit")
		Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool39 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Evbenia Online")
		Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool40 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Bring to Front")
		Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool41 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Bring Forward")
		Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool42 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send Back")
		Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool43 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send to Back")
		Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim FontListTool2 As Infragistics.Win.UltraWinToolbars.FontListTool = New Infragistics.Win.UltraWinToolbars.FontListTool("Typeface")
		Dim PopupMenuTool1 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Font Size")
		Dim StateButtonTool4 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Bold", "")
		Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim StateButtonTool5 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Italic", "")
		Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim StateButtonTool6 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Zoom Panel", "")
		Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool44 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Zoom In")
		Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool45 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Zoom Out")
		Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ListTool1 As Infragistics.Win.UltraWinToolbars.ListTool = New Infragistics.Win.UltraWinToolbars.ListTool("UnitsList")
		Dim ListToolItem1 As Infragistics.Win.UltraWinToolbars.ListToolItem = New Infragistics.Win.UltraWinToolbars.ListToolItem("cm")
		Dim ListToolItem2 As Infragistics.Win.UltraWinToolbars.ListToolItem = New Infragistics.Win.UltraWinToolbars.ListToolItem("mm")
		Dim ListToolItem3 As Infragistics.Win.UltraWinToolbars.ListToolItem = New Infragistics.Win.UltraWinToolbars.ListToolItem("foots")
		Dim ListToolItem4 As Infragistics.Win.UltraWinToolbars.ListToolItem = New Infragistics.Win.UltraWinToolbars.ListToolItem("inches")
		Dim ListToolItem5 As Infragistics.Win.UltraWinToolbars.ListToolItem = New Infragistics.Win.UltraWinToolbars.ListToolItem("px")
		Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool46 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Copy Background")
		Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool47 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Paste Background")
		Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool48 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Snapshot")
		Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool49 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Evbenia Contact")
		Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim ButtonTool50 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Rotate Page")
		Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Me.pnlToolBox = New Evbenia.ToolboxPanel()
		Me.pnlProperties = New Evbenia.PropertiesPanel()
		Me.pnlZoom = New Evbenia.ZoomPanel()
		Me.pnlColour = New Evbenia.ColourPanel()
		Me.MainMenu1 = New System.Windows.Forms.MainMenu()
		Me.muFile = New System.Windows.Forms.MenuItem()
		Me.mnNew = New System.Windows.Forms.MenuItem()
		Me.mnOpen = New System.Windows.Forms.MenuItem()
		Me.mnSave = New System.Windows.Forms.MenuItem()
		Me.mnSaveAs = New System.Windows.Forms.MenuItem()
		Me.mnImportBackground = New System.Windows.Forms.MenuItem()
		Me.mnOutputSetup = New System.Windows.Forms.MenuItem()
		Me.mnExportToPDF = New System.Windows.Forms.MenuItem()
		Me.mnPageSetup = New System.Windows.Forms.MenuItem()
		Me.mnPrintPreview = New System.Windows.Forms.MenuItem()
		Me.mnPrint = New System.Windows.Forms.MenuItem()
		Me.mnExit = New System.Windows.Forms.MenuItem()
		Me.mnEdit = New System.Windows.Forms.MenuItem()
		Me.mnCut = New System.Windows.Forms.MenuItem()
		Me.mnCopy = New System.Windows.Forms.MenuItem()
		Me.mnPaste = New System.Windows.Forms.MenuItem()
		Me.mnCopyBackground = New System.Windows.Forms.MenuItem()
		Me.mnPasteBackground = New System.Windows.Forms.MenuItem()
		Me.mnUndo = New System.Windows.Forms.MenuItem()
		Me.mnRedo = New System.Windows.Forms.MenuItem()
		Me.mnSelectAll = New System.Windows.Forms.MenuItem()
		Me.mnView = New System.Windows.Forms.MenuItem()
		Me.mnToolbars = New System.Windows.Forms.MenuItem()
		Me.mnOperationTB = New System.Windows.Forms.MenuItem()
		Me.mnTextTB = New System.Windows.Forms.MenuItem()
		Me.mnViewTB = New System.Windows.Forms.MenuItem()
		Me.mnArrangeTB = New System.Windows.Forms.MenuItem()
		Me.mnPalette = New System.Windows.Forms.MenuItem()
		Me.mnZoomPalette = New System.Windows.Forms.MenuItem()
		Me.mnColourPalette = New System.Windows.Forms.MenuItem()
		Me.mnToolboxPalette = New System.Windows.Forms.MenuItem()
		Me.mnPropertiesPalette = New System.Windows.Forms.MenuItem()
		Me.mnShowRulers = New System.Windows.Forms.MenuItem()
		Me.mnRotatePage = New System.Windows.Forms.MenuItem()
		Me.mnSnapShot = New System.Windows.Forms.MenuItem()
		Me.mnFitToPage = New System.Windows.Forms.MenuItem()
		Me.Window = New System.Windows.Forms.MenuItem()
		Me.mnDovument = New System.Windows.Forms.MenuItem()
		Me.mnHelp = New System.Windows.Forms.MenuItem()
		Me.mnEvbeniaOnline = New System.Windows.Forms.MenuItem()
		Me.mnContactUs = New System.Windows.Forms.MenuItem()
		Me.mnAboutEvbenia = New System.Windows.Forms.MenuItem()
		Me.UltraDockManager1 = New Infragistics.Win.UltraWinDock.UltraDockManager(Me.components)
		Me._frmMainUnpinnedTabAreaLeft = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
		Me._frmMainUnpinnedTabAreaRight = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
		Me._frmMainUnpinnedTabAreaTop = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
		Me._frmMainUnpinnedTabAreaBottom = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
		Me._frmMainAutoHideControl = New Infragistics.Win.UltraWinDock.AutoHideControl()
		Me.StatusBar1 = New System.Windows.Forms.StatusBar()
		Me.statFileName = New System.Windows.Forms.StatusBarPanel()
		Me.statScale = New System.Windows.Forms.StatusBarPanel()
		Me.statUnits = New System.Windows.Forms.StatusBarPanel()
		Me.statPDF = New System.Windows.Forms.StatusBarPanel()
		Me.statX = New System.Windows.Forms.StatusBarPanel()
		Me.statY = New System.Windows.Forms.StatusBarPanel()
		Me.statInfo = New System.Windows.Forms.StatusBarPanel()
		Me.DockableWindow1 = New Infragistics.Win.UltraWinDock.DockableWindow()
		Me.WindowDockingArea2 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
		Me.WindowDockingArea1 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
		Me.DockableWindow2 = New Infragistics.Win.UltraWinDock.DockableWindow()
		Me.DockableWindow3 = New Infragistics.Win.UltraWinDock.DockableWindow()
		Me.DockableWindow4 = New Infragistics.Win.UltraWinDock.DockableWindow()
		Me._frmMain_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
		Me.infToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
		Me._frmMain_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
		Me._frmMain_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
		Me._frmMain_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
		Me.pnlView = New Evbenia.PanelDocumentView()
		CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.statFileName, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.statScale, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.statUnits, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.statPDF, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.statX, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.statY, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.statInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.DockableWindow1.SuspendLayout()
		Me.WindowDockingArea2.SuspendLayout()
		Me.WindowDockingArea1.SuspendLayout()
		Me.DockableWindow2.SuspendLayout()
		Me.DockableWindow3.SuspendLayout()
		Me.DockableWindow4.SuspendLayout()
		CType(Me.infToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'pnlToolBox
		'
		Me.pnlToolBox.BackColor = System.Drawing.Color.Transparent
		Me.pnlToolBox.Location = New System.Drawing.Point(0, 21)
		Me.pnlToolBox.Name = "pnlToolBox"
		Me.pnlToolBox.Size = New System.Drawing.Size(73, 593)
		Me.pnlToolBox.TabIndex = 8
		'
		'pnlProperties
		'
		Me.pnlProperties.BackColor = System.Drawing.Color.WhiteSmoke
		Me.pnlProperties.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.pnlProperties.Location = New System.Drawing.Point(0, 21)
		Me.pnlProperties.Name = "pnlProperties"
		Me.pnlProperties.Size = New System.Drawing.Size(239, 224)
		Me.pnlProperties.TabIndex = 6
		'
		'pnlZoom
		'
		Me.pnlZoom.BackColor = System.Drawing.Color.WhiteSmoke
		Me.pnlZoom.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.pnlZoom.Location = New System.Drawing.Point(0, 21)
		Me.pnlZoom.Name = "pnlZoom"
		Me.pnlZoom.Size = New System.Drawing.Size(239, 99)
		Me.pnlZoom.TabIndex = 11
		'
		'pnlColour
		'
		Me.pnlColour.BackColor = System.Drawing.Color.WhiteSmoke
		Me.pnlColour.BorderColour = System.Drawing.SystemColors.ControlText
		Me.pnlColour.FillColour = System.Drawing.Color.White
		Me.pnlColour.Location = New System.Drawing.Point(0, 21)
		Me.pnlColour.Name = "pnlColour"
		Me.pnlColour.Size = New System.Drawing.Size(239, 222)
		Me.pnlColour.TabIndex = 12
		'
		'MainMenu1
		'
		Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.muFile, Me.mnEdit, Me.mnView, Me.Window, Me.mnHelp})
		'
		'muFile
		'
		Me.muFile.Index = 0
		Me.muFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnNew, Me.mnOpen, Me.mnSave, Me.mnSaveAs, Me.mnImportBackground, Me.mnOutputSetup, Me.mnExportToPDF, Me.mnPageSetup, Me.mnPrintPreview, Me.mnPrint, Me.mnExit})
		Me.muFile.Text = "&File"
		'
		'mnNew
		'
		Me.mnNew.Index = 0
		Me.mnNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
		Me.mnNew.Text = "&New"
		'
		'mnOpen
		'
		Me.mnOpen.Index = 1
		Me.mnOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
		Me.mnOpen.Text = "&Open"
		'
		'mnSave
		'
		Me.mnSave.Index = 2
		Me.mnSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
		Me.mnSave.Text = "&Save"
		'
		'mnSaveAs
		'
		Me.mnSaveAs.Index = 3
		Me.mnSaveAs.Text = "Save &As"
		'
		'mnImportBackground
		'
		Me.mnImportBackground.Index = 4
		Me.mnImportBackground.Text = "&Import Background"
		'
		'mnOutputSetup
		'
		Me.mnOutputSetup.Index = 5
		Me.mnOutputSetup.Text = "Output Setup"
		'
		'mnExportToPDF
		'
		Me.mnExportToPDF.Index = 6
		Me.mnExportToPDF.Shortcut = System.Windows.Forms.Shortcut.CtrlE
		Me.mnExportToPDF.Text = "&Export to PDF"
		'
		'mnPageSetup
		'
		Me.mnPageSetup.Index = 7
		Me.mnPageSetup.Text = "Document Properties"
		'
		'mnPrintPreview
		'
		Me.mnPrintPreview.Index = 8
		Me.mnPrintPreview.Text = "Print Pre&view"
		Me.mnPrintPreview.Visible = False
		'
		'mnPrint
		'
		Me.mnPrint.Index = 9
		Me.mnPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
		Me.mnPrint.Text = "&Print"
		Me.mnPrint.Visible = False
		'
		'mnExit
		'
		Me.mnExit.Index = 10
		Me.mnExit.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
		Me.mnExit.Text = "E&xit"
		'
		'mnEdit
		'
		Me.mnEdit.Index = 1
		Me.mnEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnCut, Me.mnCopy, Me.mnPaste, Me.mnCopyBackground, Me.mnPasteBackground, Me.mnUndo, Me.mnRedo, Me.mnSelectAll})
		Me.mnEdit.Text = "&Edit"
		'
		'mnCut
		'
		Me.mnCut.Enabled = False
		Me.mnCut.Index = 0
		Me.mnCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
		Me.mnCut.Text = "Cut"
		'
		'mnCopy
		'
		Me.mnCopy.Enabled = False
		Me.mnCopy.Index = 1
		Me.mnCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
		Me.mnCopy.Text = "Copy"
		'
		'mnPaste
		'
		Me.mnPaste.Enabled = False
		Me.mnPaste.Index = 2
		Me.mnPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
		Me.mnPaste.Text = "Paste"
		'
		'mnCopyBackground
		'
		Me.mnCopyBackground.Enabled = False
		Me.mnCopyBackground.Index = 3
		Me.mnCopyBackground.Text = "Copy Background"
		'
		'mnPasteBackground
		'
		Me.mnPasteBackground.Enabled = False
		Me.mnPasteBackground.Index = 4
		Me.mnPasteBackground.Text = "Paste Background"
		'
		'mnUndo
		'
		Me.mnUndo.Index = 5
		Me.mnUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
		Me.mnUndo.Text = "Undo"
		'
		'mnRedo
		'
		Me.mnRedo.Enabled = False
		Me.mnRedo.Index = 6
		Me.mnRedo.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftZ
		Me.mnRedo.Text = "Redo"
		'
		'mnSelectAll
		'
		Me.mnSelectAll.Index = 7
		Me.mnSelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
		Me.mnSelectAll.Text = "Select All"
		'
		'mnView
		'
		Me.mnView.Index = 2
		Me.mnView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnToolbars, Me.mnPalette, Me.mnShowRulers, Me.mnRotatePage, Me.mnSnapShot, Me.mnFitToPage})
		Me.mnView.Text = "&View"
		'
		'mnToolbars
		'
		Me.mnToolbars.Index = 0
		Me.mnToolbars.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnOperationTB, Me.mnTextTB, Me.mnViewTB, Me.mnArrangeTB})
		Me.mnToolbars.Text = "Tool Bars"
		'
		'mnOperationTB
		'
		Me.mnOperationTB.Checked = True
		Me.mnOperationTB.Index = 0
		Me.mnOperationTB.Text = "Operation Toolbar"
		'
		'mnTextTB
		'
		Me.mnTextTB.Checked = True
		Me.mnTextTB.Index = 1
		Me.mnTextTB.Text = "Text Toolbar"
		'
		'mnViewTB
		'
		Me.mnViewTB.Checked = True
		Me.mnViewTB.Index = 2
		Me.mnViewTB.Text = "View Toolbar"
		'
		'mnArrangeTB
		'
		Me.mnArrangeTB.Checked = True
		Me.mnArrangeTB.Index = 3
		Me.mnArrangeTB.Text = "Arrange Toolbar"
		'
		'mnPalette
		'
		Me.mnPalette.Index = 1
		Me.mnPalette.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnZoomPalette, Me.mnColourPalette, Me.mnToolboxPalette, Me.mnPropertiesPalette})
		Me.mnPalette.Text = "Pallettes"
		'
		'mnZoomPalette
		'
		Me.mnZoomPalette.Checked = True
		Me.mnZoomPalette.Index = 0
		Me.mnZoomPalette.Text = "Zoom Palette"
		'
		'mnColourPalette
		'
		Me.mnColourPalette.Checked = True
		Me.mnColourPalette.Index = 1
		Me.mnColourPalette.Text = "Colour Palette"
		'
		'mnToolboxPalette
		'
		Me.mnToolboxPalette.Checked = True
		Me.mnToolboxPalette.Index = 2
		Me.mnToolboxPalette.Text = "Toolbox Palette"
		'
		'mnPropertiesPalette
		'
		Me.mnPropertiesPalette.Checked = True
		Me.mnPropertiesPalette.Index = 3
		Me.mnPropertiesPalette.Text = "Properties Palette"
		'
		'mnShowRulers
		'
		Me.mnShowRulers.Checked = True
		Me.mnShowRulers.Index = 2
		Me.mnShowRulers.Text = "Show Rulers"
		'
		'mnRotatePage
		'
		Me.mnRotatePage.Index = 3
		Me.mnRotatePage.Text = "Rotate Page"
		'
		'mnSnapShot
		'
		Me.mnSnapShot.Index = 4
		Me.mnSnapShot.Text = "Snap Shot"
		'
		'mnFitToPage
		'
		Me.mnFitToPage.Index = 5
		Me.mnFitToPage.Shortcut = System.Windows.Forms.Shortcut.CtrlW
		Me.mnFitToPage.Text = "Fit To Page"
		'
		'Window
		'
		Me.Window.Index = 3
		Me.Window.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnDovument})
		Me.Window.Text = "&Window"
		'
		'mnDovument
		'
		Me.mnDovument.Enabled = False
		Me.mnDovument.Index = 0
		Me.mnDovument.Text = "Document"
		'
		'mnHelp
		'
		Me.mnHelp.Index = 4
		Me.mnHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnEvbeniaOnline, Me.mnContactUs, Me.mnAboutEvbenia})
		Me.mnHelp.Text = "&Help"
		'
		'mnEvbeniaOnline
		'
		Me.mnEvbeniaOnline.Index = 0
		Me.mnEvbeniaOnline.Text = "Evbenia Online"
		'
		'mnContactUs
		'
		Me.mnContactUs.Index = 1
		Me.mnContactUs.Text = "Contact Us"
		'
		'mnAboutEvbenia
		'
		Me.mnAboutEvbenia.Index = 2
		Me.mnAboutEvbenia.Text = "About Evbenia"
		'
		'UltraDockManager1
		'
		Me.UltraDockManager1.AnimationEnabled = False
		Me.UltraDockManager1.BorderStyleSplitterBars = CType(4, Infragistics.Win.UIElementBorderStyle)
		Me.UltraDockManager1.BorderStyleUnpinnedTabArea = CType(4, Infragistics.Win.UIElementBorderStyle)
		Me.UltraDockManager1.CaptionStyle = CType(5, Infragistics.Win.UltraWinDock.CaptionStyle)
		Me.UltraDockManager1.DefaultGroupSettings.SlidingGroupOrientation = CType(1, Infragistics.Win.UltraWinDock.DefaultableOrientation)
		Me.UltraDockManager1.DefaultGroupSettings.TabStyle = CType(9, Infragistics.Win.UltraWinTabs.TabStyle)
		Appearance1.BackColor = System.Drawing.Color.CornflowerBlue
		Appearance1.BackColor2 = System.Drawing.Color.WhiteSmoke
		Me.UltraDockManager1.DefaultPaneSettings.ActiveCaptionAppearance = Appearance1
		Appearance2.FontData.Name = "Verdana"
		Appearance2.ForeColor = System.Drawing.Color.MidnightBlue
		Me.UltraDockManager1.DefaultPaneSettings.Appearance = Appearance2
		Me.UltraDockManager1.DefaultPaneSettings.CanDisplayAsMdiChild = Infragistics.Win.DefaultableBoolean.True
		Appearance3.BackColor = System.Drawing.Color.LightSteelBlue
		Appearance3.BackColor2 = System.Drawing.Color.WhiteSmoke
		Me.UltraDockManager1.DefaultPaneSettings.CaptionAppearance = Appearance3
		Appearance4.BackColor = System.Drawing.Color.Gainsboro
		Appearance4.BackColor2 = System.Drawing.Color.WhiteSmoke
		Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
		Me.UltraDockManager1.DefaultPaneSettings.PaneAppearance = Appearance4
		DockAreaPane2.DockedBefore = New System.Guid("3889984b-3cd0-4a6c-bf1a-2d5696fbba55")
		DockAreaPane2.Maximized = True
		DockableControlPane5.Control = Me.pnlToolBox
		DockableControlPane5.FlyoutSize = New System.Drawing.Size(107, -1)
		DockableControlPane5.Maximized = True
		DockableControlPane5.OriginalControlBounds = New System.Drawing.Rectangle(8, 24, 68, 354)
		DockableControlPane5.Settings.AllowDockAsTab = Infragistics.Win.DefaultableBoolean.[False]
		DockableControlPane5.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.[False]
		DockableControlPane5.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.True
		DockableControlPane5.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.[False]
		DockableControlPane5.Settings.AllowMaximize = Infragistics.Win.DefaultableBoolean.[False]
		DockableControlPane5.Settings.AllowMinimize = Infragistics.Win.DefaultableBoolean.[False]
		DockableControlPane5.Settings.AllowPin = Infragistics.Win.DefaultableBoolean.[False]
		DockableControlPane5.Settings.AllowResize = Infragistics.Win.DefaultableBoolean.[False]
		DockableControlPane5.Size = New System.Drawing.Size(100, 100)
		DockableControlPane5.Text = "Tools"
		DockAreaPane2.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane5})
		DockAreaPane2.Size = New System.Drawing.Size(73, 614)
		DockableControlPane1.Control = Me.pnlProperties
		DockableControlPane1.OriginalControlBounds = New System.Drawing.Rectangle(760, 8, 240, 264)
		DockableControlPane1.Size = New System.Drawing.Size(239, 282)
		DockableControlPane1.Text = "Properties"
		DockableControlPane2.Control = Me.pnlZoom
		DockableControlPane2.MaximumSize = New System.Drawing.Size(240, 120)
		DockableControlPane2.MinimumSize = New System.Drawing.Size(240, 120)
		DockableControlPane2.OriginalControlBounds = New System.Drawing.Rectangle(488, 456, 240, 100)
		DockableControlPane2.Size = New System.Drawing.Size(239, 91)
		DockableControlPane2.Text = "Zoom"
		DockableControlPane3.Control = Me.pnlColour
		DockableControlPane3.MaximumSize = New System.Drawing.Size(240, 218)
		DockableControlPane3.MinimumSize = New System.Drawing.Size(240, 218)
		DockableControlPane3.OriginalControlBounds = New System.Drawing.Rectangle(760, 288, 240, 200)
		DockableControlPane3.Size = New System.Drawing.Size(239, 209)
		DockableControlPane3.Text = "Colour"
		DockAreaPane1.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane1, DockableControlPane2, DockableControlPane3})
		DockAreaPane1.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.True
		DockAreaPane1.Settings.AllowDockAsTab = Infragistics.Win.DefaultableBoolean.True
		DockAreaPane1.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.[False]
		DockAreaPane1.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.True
		DockAreaPane1.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.[False]
		DockAreaPane1.Settings.AllowDragging = Infragistics.Win.DefaultableBoolean.True
		DockAreaPane1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.True
		DockAreaPane1.Settings.AllowMaximize = Infragistics.Win.DefaultableBoolean.[False]
		DockAreaPane1.Settings.AllowMinimize = Infragistics.Win.DefaultableBoolean.[False]
		DockAreaPane1.Size = New System.Drawing.Size(239, 589)
		Me.UltraDockManager1.DockAreas.AddRange(New Infragistics.Win.UltraWinDock.DockAreaPane() {DockAreaPane2, DockAreaPane1})
		Me.UltraDockManager1.DragWindowStyle = CType(1, Infragistics.Win.UltraWinDock.DragWindowStyle)
		Me.UltraDockManager1.FlatMode = True
		Me.UltraDockManager1.HostControl = Me
		Me.UltraDockManager1.LayoutStyle = CType(1, Infragistics.Win.UltraWinDock.DockAreaLayoutStyle)
		Me.UltraDockManager1.ShowDisabledButtons = False
		Me.UltraDockManager1.ShowMenuButton = Infragistics.Win.DefaultableBoolean.[False]
		Me.UltraDockManager1.ShowPinButton = False
		Me.UltraDockManager1.ShowUnpinnedTabAreas = Infragistics.Win.DefaultableBoolean.[False]
		Me.UltraDockManager1.SplitterBarWidth = 3
		Me.UltraDockManager1.SupportThemes = False
		Me.UltraDockManager1.WindowStyle = CType(4, Infragistics.Win.UltraWinDock.WindowStyle)
		'
		'_frmMainUnpinnedTabAreaLeft
		'
		Me._frmMainUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left
		Me._frmMainUnpinnedTabAreaLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._frmMainUnpinnedTabAreaLeft.Location = New System.Drawing.Point(0, 27)
		Me._frmMainUnpinnedTabAreaLeft.Name = "_frmMainUnpinnedTabAreaLeft"
		Me._frmMainUnpinnedTabAreaLeft.Owner = Me.UltraDockManager1
		Me._frmMainUnpinnedTabAreaLeft.Size = New System.Drawing.Size(0, 614)
		Me._frmMainUnpinnedTabAreaLeft.TabIndex = 1
		'
		'_frmMainUnpinnedTabAreaRight
		'
		Me._frmMainUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right
		Me._frmMainUnpinnedTabAreaRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._frmMainUnpinnedTabAreaRight.Location = New System.Drawing.Point(1016, 27)
		Me._frmMainUnpinnedTabAreaRight.Name = "_frmMainUnpinnedTabAreaRight"
		Me._frmMainUnpinnedTabAreaRight.Owner = Me.UltraDockManager1
		Me._frmMainUnpinnedTabAreaRight.Size = New System.Drawing.Size(0, 614)
		Me._frmMainUnpinnedTabAreaRight.TabIndex = 2
		'
		'_frmMainUnpinnedTabAreaTop
		'
		Me._frmMainUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top
		Me._frmMainUnpinnedTabAreaTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._frmMainUnpinnedTabAreaTop.Location = New System.Drawing.Point(0, 27)
		Me._frmMainUnpinnedTabAreaTop.Name = "_frmMainUnpinnedTabAreaTop"
		Me._frmMainUnpinnedTabAreaTop.Owner = Me.UltraDockManager1
		Me._frmMainUnpinnedTabAreaTop.Size = New System.Drawing.Size(1016, 0)
		Me._frmMainUnpinnedTabAreaTop.TabIndex = 3
		'
		'_frmMainUnpinnedTabAreaBottom
		'
		Me._frmMainUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom
		Me._frmMainUnpinnedTabAreaBottom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._frmMainUnpinnedTabAreaBottom.Location = New System.Drawing.Point(0, 641)
		Me._frmMainUnpinnedTabAreaBottom.Name = "_frmMainUnpinnedTabAreaBottom"
		Me._frmMainUnpinnedTabAreaBottom.Owner = Me.UltraDockManager1
		Me._frmMainUnpinnedTabAreaBottom.Size = New System.Drawing.Size(1016, 0)
		Me._frmMainUnpinnedTabAreaBottom.TabIndex = 4
		'
		'_frmMainAutoHideControl
		'
		Me._frmMainAutoHideControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._frmMainAutoHideControl.Location = New System.Drawing.Point(0, 27)
		Me._frmMainAutoHideControl.Name = "_frmMainAutoHideControl"
		Me._frmMainAutoHideControl.Owner = Me.UltraDockManager1
		Me._frmMainAutoHideControl.Size = New System.Drawing.Size(112, 570)
		Me._frmMainAutoHideControl.TabIndex = 5
		'
		'StatusBar1
		'
		Me.StatusBar1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.StatusBar1.Location = New System.Drawing.Point(0, 641)
		Me.StatusBar1.Name = "StatusBar1"
		Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.statFileName, Me.statScale, Me.statUnits, Me.statPDF, Me.statX, Me.statY, Me.statInfo})
		Me.StatusBar1.ShowPanels = True
		Me.StatusBar1.Size = New System.Drawing.Size(1016, 24)
		Me.StatusBar1.TabIndex = 28
		'
		'statFileName
		'
		Me.statFileName.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.statFileName.MinWidth = 120
		Me.statFileName.Text = "New Document"
		Me.statFileName.Width = 120
		'
		'statScale
		'
		Me.statScale.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.statScale.Text = "1"
		Me.statScale.Width = 21
		'
		'statUnits
		'
		Me.statUnits.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.statUnits.Text = "mm"
		Me.statUnits.Width = 36
		'
		'statPDF
		'
		Me.statPDF.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.statPDF.Text = "PDF: None"
		Me.statPDF.Width = 75
		'
		'statX
		'
		Me.statX.Alignment = System.Windows.Forms.HorizontalAlignment.Center
		Me.statX.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.statX.Text = "X: 0 "
		Me.statX.Width = 38
		'
		'statY
		'
		Me.statY.Alignment = System.Windows.Forms.HorizontalAlignment.Center
		Me.statY.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.statY.Text = "Y: 0"
		Me.statY.Width = 37
		'
		'statInfo
		'
		Me.statInfo.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.statInfo.Text = "Select Tool"
		Me.statInfo.Width = 77
		'
		'DockableWindow1
		'
		Me.DockableWindow1.Controls.Add(Me.pnlToolBox)
		Me.DockableWindow1.Location = New System.Drawing.Point(0, 0)
		Me.DockableWindow1.Name = "DockableWindow1"
		Me.DockableWindow1.Owner = Me.UltraDockManager1
		Me.DockableWindow1.Size = New System.Drawing.Size(73, 614)
		Me.DockableWindow1.TabIndex = 0
		'
		'WindowDockingArea2
		'
		Me.WindowDockingArea2.Controls.Add(Me.DockableWindow1)
		Me.WindowDockingArea2.Dock = System.Windows.Forms.DockStyle.Left
		Me.WindowDockingArea2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WindowDockingArea2.Location = New System.Drawing.Point(0, 27)
		Me.WindowDockingArea2.Name = "WindowDockingArea2"
		Me.WindowDockingArea2.Owner = Me.UltraDockManager1
		Me.WindowDockingArea2.Size = New System.Drawing.Size(76, 614)
		Me.WindowDockingArea2.TabIndex = 34
		'
		'WindowDockingArea1
		'
		Me.WindowDockingArea1.Controls.Add(Me.DockableWindow2)
		Me.WindowDockingArea1.Controls.Add(Me.DockableWindow3)
		Me.WindowDockingArea1.Controls.Add(Me.DockableWindow4)
		Me.WindowDockingArea1.Dock = System.Windows.Forms.DockStyle.Right
		Me.WindowDockingArea1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.WindowDockingArea1.Location = New System.Drawing.Point(774, 27)
		Me.WindowDockingArea1.Name = "WindowDockingArea1"
		Me.WindowDockingArea1.Owner = Me.UltraDockManager1
		Me.WindowDockingArea1.Size = New System.Drawing.Size(242, 614)
		Me.WindowDockingArea1.TabIndex = 40
		'
		'DockableWindow2
		'
		Me.DockableWindow2.Controls.Add(Me.pnlProperties)
		Me.DockableWindow2.Location = New System.Drawing.Point(3, 0)
		Me.DockableWindow2.Name = "DockableWindow2"
		Me.DockableWindow2.Owner = Me.UltraDockManager1
		Me.DockableWindow2.Size = New System.Drawing.Size(239, 245)
		Me.DockableWindow2.TabIndex = 0
		'
		'DockableWindow3
		'
		Me.DockableWindow3.Controls.Add(Me.pnlZoom)
		Me.DockableWindow3.Location = New System.Drawing.Point(3, 248)
		Me.DockableWindow3.Name = "DockableWindow3"
		Me.DockableWindow3.Owner = Me.UltraDockManager1
		Me.DockableWindow3.Size = New System.Drawing.Size(239, 120)
		Me.DockableWindow3.TabIndex = 1
		'
		'DockableWindow4
		'
		Me.DockableWindow4.Controls.Add(Me.pnlColour)
		Me.DockableWindow4.Location = New System.Drawing.Point(3, 371)
		Me.DockableWindow4.Name = "DockableWindow4"
		Me.DockableWindow4.Owner = Me.UltraDockManager1
		Me.DockableWindow4.Size = New System.Drawing.Size(239, 243)
		Me.DockableWindow4.TabIndex = 2
		'
		'_frmMain_Toolbars_Dock_Area_Top
		'
		Me._frmMain_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
		Me._frmMain_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(215, Byte), Integer))
		Me._frmMain_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
		Me._frmMain_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
		Me._frmMain_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
		Me._frmMain_Toolbars_Dock_Area_Top.Name = "_frmMain_Toolbars_Dock_Area_Top"
		Me._frmMain_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(1016, 27)
		Me._frmMain_Toolbars_Dock_Area_Top.ToolbarsManager = Me.infToolbarManager
		'
		'infToolbarManager
		'
		Me.infToolbarManager.DesignerFlags = 1
		Me.infToolbarManager.DockWithinContainer = Me
		Me.infToolbarManager.ShowFullMenusDelay = 500
		Me.infToolbarManager.ShowQuickCustomizeButton = False
		Me.infToolbarManager.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.Office2003
		UltraToolbar1.DockedColumn = 0
		UltraToolbar1.DockedRow = 0
		UltraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
		UltraToolbar1.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.[False]
		UltraToolbar1.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.[False]
		UltraToolbar1.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.True
		UltraToolbar1.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.True
		UltraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.True
		UltraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.True
		UltraToolbar1.Settings.GrabHandleStyle = CType(2, Infragistics.Win.UltraWinToolbars.GrabHandleStyle)
		UltraToolbar1.Settings.ToolDisplayStyle = CType(5, Infragistics.Win.UltraWinToolbars.ToolDisplayStyle)
		UltraToolbar1.Text = "MainToolBar"
		UltraToolbar1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4, ButtonTool5, ButtonTool6, ButtonTool7, ButtonTool8, ButtonTool9, ButtonTool10, ButtonTool11, ButtonTool12})
		UltraToolbar2.DockedColumn = 1
		UltraToolbar2.DockedRow = 0
		UltraToolbar2.Text = "Arrange Toolbar"
		UltraToolbar2.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool13, ButtonTool14, ButtonTool15, ButtonTool16})
		UltraToolbar3.DockedColumn = 2
		UltraToolbar3.DockedRow = 0
		UltraToolbar3.Text = "Text Toolbar"
		FontListTool1.InstanceProps.Width = 132
		UltraToolbar3.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {FontListTool1, StateButtonTool1, StateButtonTool2})
		UltraToolbar4.DockedColumn = 3
		UltraToolbar4.DockedRow = 0
		UltraToolbar4.FloatingLocation = New System.Drawing.Point(494, 422)
		UltraToolbar4.FloatingSize = New System.Drawing.Size(102, 104)
		UltraToolbar4.Text = "View Toolbar"
		StateButtonTool3.Checked = True
		UltraToolbar4.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool17, ButtonTool18, ButtonTool19, StateButtonTool3})
		UltraToolbar5.DockedColumn = 4
		UltraToolbar5.DockedRow = 0
		UltraToolbar5.FloatingSize = New System.Drawing.Size(88, 24)
		UltraToolbar5.Text = "DocumentEdit ToolBar"
		UltraToolbar5.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool20, ButtonTool21, ButtonTool22})
		UltraToolbar6.DockedColumn = 5
		UltraToolbar6.DockedRow = 0
		UltraToolbar6.FloatingSize = New System.Drawing.Size(66, 24)
		UltraToolbar6.Text = "Contact ToolBar"
		UltraToolbar6.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool23, ButtonTool24})
		Me.infToolbarManager.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1, UltraToolbar2, UltraToolbar3, UltraToolbar4, UltraToolbar5, UltraToolbar6})
		Me.infToolbarManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
		Me.infToolbarManager.ToolbarSettings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.[False]
		Me.infToolbarManager.ToolbarSettings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.[False]
		Me.infToolbarManager.ToolbarSettings.AllowDockRight = Infragistics.Win.DefaultableBoolean.True
		Me.infToolbarManager.ToolbarSettings.AllowDockTop = Infragistics.Win.DefaultableBoolean.True
		Me.infToolbarManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.True
		Me.infToolbarManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.True
		Me.infToolbarManager.ToolbarSettings.ToolDisplayStyle = CType(5, Infragistics.Win.UltraWinToolbars.ToolDisplayStyle)
		Appearance5.Image = CType(resources.GetObject("Appearance5.Image"), Object)
		ButtonTool25.SharedProps.AppearancesLarge.Appearance = Appearance5
		Appearance6.Image = CType(resources.GetObject("Appearance6.Image"), Object)
		ButtonTool25.SharedProps.AppearancesSmall.Appearance = Appearance6
		ButtonTool25.SharedProps.Caption = "New"
		Appearance7.Image = CType(resources.GetObject("Appearance7.Image"), Object)
		ButtonTool26.SharedProps.AppearancesLarge.Appearance = Appearance7
		Appearance8.Image = CType(resources.GetObject("Appearance8.Image"), Object)
		ButtonTool26.SharedProps.AppearancesSmall.Appearance = Appearance8
		ButtonTool26.SharedProps.Caption = "Open"
		Appearance9.Image = CType(resources.GetObject("Appearance9.Image"), Object)
		ButtonTool27.SharedProps.AppearancesLarge.Appearance = Appearance9
		Appearance10.Image = CType(resources.GetObject("Appearance10.Image"), Object)
		ButtonTool27.SharedProps.AppearancesSmall.Appearance = Appearance10
		ButtonTool27.SharedProps.Caption = "Save"
		Appearance11.Image = CType(resources.GetObject("Appearance11.Image"), Object)
		ButtonTool28.SharedProps.AppearancesLarge.Appearance = Appearance11
		Appearance12.Image = CType(resources.GetObject("Appearance12.Image"), Object)
		ButtonTool28.SharedProps.AppearancesSmall.Appearance = Appearance12
		ButtonTool28.SharedProps.Caption = "Import Background"
		Appearance13.Image = CType(resources.GetObject("Appearance13.Image"), Object)
		ButtonTool29.SharedProps.AppearancesLarge.Appearance = Appearance13
		Appearance14.Image = CType(resources.GetObject("Appearance14.Image"), Object)
		ButtonTool29.SharedProps.AppearancesSmall.Appearance = Appearance14
		ButtonTool29.SharedProps.Caption = "Convert to PDF"
		Appearance15.Image = CType(resources.GetObject("Appearance15.Image"), Object)
		ButtonTool30.SharedProps.AppearancesLarge.Appearance = Appearance15
		Appearance16.Image = CType(resources.GetObject("Appearance16.Image"), Object)
		ButtonTool30.SharedProps.AppearancesSmall.Appearance = Appearance16
		ButtonTool30.SharedProps.Caption = "Print"
		Appearance17.Image = CType(resources.GetObject("Appearance17.Image"), Object)
		ButtonTool31.SharedProps.AppearancesSmall.Appearance = Appearance17
		ButtonTool31.SharedProps.Caption = "Print Preview"
		Appearance18.Image = CType(resources.GetObject("Appearance18.Image"), Object)
		ButtonTool32.SharedProps.AppearancesSmall.Appearance = Appearance18
		ButtonTool32.SharedProps.Caption = "Cut"
		Appearance19.Image = CType(resources.GetObject("Appearance19.Image"), Object)
		ButtonTool33.SharedProps.AppearancesSmall.Appearance = Appearance19
		ButtonTool33.SharedProps.Caption = "Copy"
		Appearance20.Image = CType(resources.GetObject("Appearance20.Image"), Object)
		ButtonTool34.SharedProps.AppearancesSmall.Appearance = Appearance20
		ButtonTool34.SharedProps.Caption = "Paste"
		Appearance21.Image = CType(resources.GetObject("Appearance21.Image"), Object)
		ButtonTool35.SharedProps.AppearancesSmall.Appearance = Appearance21
		ButtonTool35.SharedProps.Caption = "Undo"
		Appearance22.Image = CType(resources.GetObject("Appearance22.Image"), Object)
		ButtonTool36.SharedProps.AppearancesSmall.Appearance = Appearance22
		ButtonTool36.SharedProps.Caption = "Redo"
		Appearance23.Image = CType(resources.GetObject("Appearance23.Image"), Object)
		ButtonTool37.SharedProps.AppearancesSmall.Appearance = Appearance23
		ButtonTool37.SharedProps.Caption = "Document Properties"
		Appearance24.Image = CType(resources.GetObject("Appearance24.Image"), Object)
		ButtonTool38.SharedProps.AppearancesSmall.Appearance = Appearance24
		ButtonTool38.SharedProps.Caption = "Fit to Width"
		Appearance25.Image = CType(resources.GetObject("Appearance25.Image"), Object)
		ButtonTool39.SharedProps.AppearancesSmall.Appearance = Appearance25
		ButtonTool39.SharedProps.Caption = "Evbenia Online"
		ButtonTool39.SharedProps.DisplayStyle = CType(1, Infragistics.Win.UltraWinToolbars.ToolDisplayStyle)
		Appearance26.Image = CType(resources.GetObject("Appearance26.Image"), Object)
		ButtonTool40.SharedProps.AppearancesSmall.Appearance = Appearance26
		ButtonTool40.SharedProps.Caption = "Bring to Front"
		Appearance27.Image = CType(resources.GetObject("Appearance27.Image"), Object)
		ButtonTool41.SharedProps.AppearancesSmall.Appearance = Appearance27
		ButtonTool41.SharedProps.Caption = "Bring Forward"
		Appearance28.Image = CType(resources.GetObject("Appearance28.Image"), Object)
		ButtonTool42.SharedProps.AppearancesSmall.Appearance = Appearance28
		ButtonTool42.SharedProps.Caption = "Send Back"
		Appearance29.Image = CType(resources.GetObject("Appearance29.Image"), Object)
		ButtonTool43.SharedProps.AppearancesSmall.Appearance = Appearance29
		ButtonTool43.SharedProps.Caption = "Send to Back"
		FontListTool2.SharedProps.Caption = "Typeface"
		FontListTool2.SharedProps.Category = "Text"
		FontListTool2.Text = "Verdana"
		PopupMenuTool1.SharedProps.Caption = "Font Size"
		PopupMenuTool1.SharedProps.Category = "Text"
		Appearance30.Image = CType(resources.GetObject("Appearance30.Image"), Object)
		StateButtonTool4.SharedProps.AppearancesSmall.Appearance = Appearance30
		StateButtonTool4.SharedProps.Caption = "Bold"
		StateButtonTool4.SharedProps.Category = "text"
		Appearance31.Image = CType(resources.GetObject("Appearance31.Image"), Object)
		StateButtonTool5.SharedProps.AppearancesSmall.Appearance = Appearance31
		StateButtonTool5.SharedProps.Caption = "Italic"
		StateButtonTool5.SharedProps.Category = "text"
		StateButtonTool6.Checked = True
		Appearance32.Image = CType(resources.GetObject("Appearance32.Image"), Object)
		StateButtonTool6.SharedProps.AppearancesSmall.Appearance = Appearance32
		StateButtonTool6.SharedProps.Caption = "Zoom Panel"
		Appearance33.Image = CType(resources.GetObject("Appearance33.Image"), Object)
		ButtonTool44.SharedProps.AppearancesSmall.Appearance = Appearance33
		ButtonTool44.SharedProps.Caption = "Zoom In"
		Appearance34.Image = CType(resources.GetObject("Appearance34.Image"), Object)
		ButtonTool45.SharedProps.AppearancesSmall.Appearance = Appearance34
		ButtonTool45.SharedProps.Caption = "Zoom Out"
		ListToolItem1.Key = "cm"
		ListToolItem1.Text = "Centimetres"
		ListToolItem2.Key = "mm"
		ListToolItem2.Text = "Millimetres"
		ListToolItem3.Key = "foots"
		ListToolItem3.Text = "Feet"
		ListToolItem4.Key = "inches"
		ListToolItem4.Text = "Inches"
		ListToolItem5.Key = "px"
		ListToolItem5.Text = "Pixels"
		ListTool1.ListToolItems.Add(ListToolItem1)
		ListTool1.ListToolItems.Add(ListToolItem2)
		ListTool1.ListToolItems.Add(ListToolItem3)
		ListTool1.ListToolItems.Add(ListToolItem4)
		ListTool1.ListToolItems.Add(ListToolItem5)
		Appearance35.Image = CType(resources.GetObject("Appearance35.Image"), Object)
		ListTool1.SharedProps.AppearancesSmall.Appearance = Appearance35
		ListTool1.SharedProps.Caption = "UnitsList"
		Appearance36.Image = CType(resources.GetObject("Appearance36.Image"), Object)
		ButtonTool46.SharedProps.AppearancesSmall.Appearance = Appearance36
		ButtonTool46.SharedProps.Caption = "Copy Background"
		Appearance37.Image = CType(resources.GetObject("Appearance37.Image"), Object)
		ButtonTool47.SharedProps.AppearancesSmall.Appearance = Appearance37
		ButtonTool47.SharedProps.Caption = "Paste Background"
		Appearance38.Image = CType(resources.GetObject("Appearance38.Image"), Object)
		ButtonTool48.SharedProps.AppearancesSmall.Appearance = Appearance38
		ButtonTool48.SharedProps.Caption = "Snapshot"
		Appearance39.Image = CType(resources.GetObject("Appearance39.Image"), Object)
		ButtonTool49.SharedProps.AppearancesSmall.Appearance = Appearance39
		ButtonTool49.SharedProps.Caption = "Evbenia Contact"
		Appearance40.Image = CType(resources.GetObject("Appearance40.Image"), Object)
		ButtonTool50.SharedProps.AppearancesSmall.Appearance = Appearance40
		ButtonTool50.SharedProps.Caption = "Rotate Page"
		Me.infToolbarManager.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool25, ButtonTool26, ButtonTool27, ButtonTool28, ButtonTool29, ButtonTool30, ButtonTool31, ButtonTool32, ButtonTool33, ButtonTool34, ButtonTool35, ButtonTool36, ButtonTool37, ButtonTool38, ButtonTool39, ButtonTool40, ButtonTool41, ButtonTool42, ButtonTool43, FontListTool2, PopupMenuTool1, StateButtonTool4, StateButtonTool5, StateButtonTool6, ButtonTool44, ButtonTool45, ListTool1, ButtonTool46, ButtonTool47, ButtonTool48, ButtonTool49, ButtonTool50})
		'
		'_frmMain_Toolbars_Dock_Area_Bottom
		'
		Me._frmMain_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
		Me._frmMain_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(215, Byte), Integer))
		Me._frmMain_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
		Me._frmMain_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
		Me._frmMain_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 641)
		Me._frmMain_Toolbars_Dock_Area_Bottom.Name = "_frmMain_Toolbars_Dock_Area_Bottom"
		Me._frmMain_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(1016, 0)
		Me._frmMain_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.infToolbarManager
		'
		'_frmMain_Toolbars_Dock_Area_Left
		'
		Me._frmMain_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
		Me._frmMain_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(215, Byte), Integer))
		Me._frmMain_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
		Me._frmMain_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
		Me._frmMain_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 27)
		Me._frmMain_Toolbars_Dock_Area_Left.Name = "_frmMain_Toolbars_Dock_Area_Left"
		Me._frmMain_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 614)
		Me._frmMain_Toolbars_Dock_Area_Left.ToolbarsManager = Me.infToolbarManager
		'
		'_frmMain_Toolbars_Dock_Area_Right
		'
		Me._frmMain_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
		Me._frmMain_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(215, Byte), Integer))
		Me._frmMain_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
		Me._frmMain_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
		Me._frmMain_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(1016, 27)
		Me._frmMain_Toolbars_Dock_Area_Right.Name = "_frmMain_Toolbars_Dock_Area_Right"
		Me._frmMain_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 614)
		Me._frmMain_Toolbars_Dock_Area_Right.ToolbarsManager = Me.infToolbarManager
		'
		'pnlView
		'
		Me.pnlView.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlView.Location = New System.Drawing.Point(76, 27)
		Me.pnlView.Name = "pnlView"
		Me.pnlView.Size = New System.Drawing.Size(698, 614)
		Me.pnlView.TabIndex = 45
		'
		'frmMain
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1016, 665)
		Me.Controls.Add(Me.pnlView)
		Me.Controls.Add(Me._frmMainAutoHideControl)
		Me.Controls.Add(Me.WindowDockingArea1)
		Me.Controls.Add(Me.WindowDockingArea2)
		Me.Controls.Add(Me._frmMain_Toolbars_Dock_Area_Left)
		Me.Controls.Add(Me._frmMain_Toolbars_Dock_Area_Right)
		Me.Controls.Add(Me._frmMain_Toolbars_Dock_Area_Top)
		Me.Controls.Add(Me._frmMain_Toolbars_Dock_Area_Bottom)
		Me.Controls.Add(Me.StatusBar1)
		Me.Controls.Add(Me._frmMainUnpinnedTabAreaTop)
		Me.Controls.Add(Me._frmMainUnpinnedTabAreaBottom)
		Me.Controls.Add(Me._frmMainUnpinnedTabAreaLeft)
		Me.Controls.Add(Me._frmMainUnpinnedTabAreaRight)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.IsMdiContainer = True
		Me.Menu = Me.MainMenu1
		Me.Name = "frmMain"
		Me.Text = "Evbenia Professional 2007"
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.statFileName, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.statScale, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.statUnits, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.statPDF, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.statX, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.statY, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.statInfo, System.ComponentModel.ISupportInitialize).EndInit()
		Me.DockableWindow1.ResumeLayout(False)
		Me.WindowDockingArea2.ResumeLayout(False)
		Me.WindowDockingArea1.ResumeLayout(False)
		Me.DockableWindow2.ResumeLayout(False)
		Me.DockableWindow3.ResumeLayout(False)
		Me.DockableWindow4.ResumeLayout(False)
		CType(Me.infToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
