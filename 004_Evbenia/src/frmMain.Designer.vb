Option Strict Off
Option Explicit On
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
	Friend WithEvents pnlProperties As PropertiesPanel
	Friend WithEvents pnlColour As ColourPanel
	Friend WithEvents statScale As System.Windows.Forms.StatusBarPanel
	Friend WithEvents pnlZoom As ZoomPanel
	Friend WithEvents pnlView As PanelDocumentView
	Friend WithEvents statUnits As System.Windows.Forms.StatusBarPanel
	Friend WithEvents pnlToolBox As ToolboxPanel
	Friend WithEvents statPDF As System.Windows.Forms.StatusBarPanel
	Friend WithEvents _frmMainAutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
	Friend WithEvents DockableWindow1 As Infragistics.Win.UltraWinDock.DockableWindow
	Friend WithEvents WindowDockingArea2 As Infragistics.Win.UltraWinDock.WindowDockingArea
	Friend WithEvents statX As System.Windows.Forms.StatusBarPanel
	Friend WithEvents _frmMainUnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
	Friend WithEvents statY As System.Windows.Forms.StatusBarPanel
	Friend WithEvents _frmMainUnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
	Friend WithEvents WindowDockingArea1 As Infragistics.Win.UltraWinDock.WindowDockingArea
	Friend WithEvents _frmMainUnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
	Friend WithEvents _frmMainUnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
	Friend WithEvents UltraDockManager1 As Infragistics.Win.UltraWinDock.UltraDockManager
	Friend WithEvents mnAboutEvbenia As System.Windows.Forms.MenuItem
	Friend WithEvents mnContactUs As System.Windows.Forms.MenuItem
	Friend WithEvents mnEvbeniaOnline As System.Windows.Forms.MenuItem
	Friend WithEvents DockableWindow2 As Infragistics.Win.UltraWinDock.DockableWindow
	Friend WithEvents DockableWindow3 As Infragistics.Win.UltraWinDock.DockableWindow
	Friend WithEvents mnHelp As System.Windows.Forms.MenuItem
	Friend WithEvents DockableWindow4 As Infragistics.Win.UltraWinDock.DockableWindow
	Friend WithEvents _frmMain_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
	Friend WithEvents infToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
	Friend WithEvents mnDovument As System.Windows.Forms.MenuItem
	Friend WithEvents _frmMain_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
	Friend WithEvents mnPropertiesPalette As System.Windows.Forms.MenuItem
	Friend WithEvents _frmMain_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
	Friend WithEvents _frmMain_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
	Friend WithEvents statInfo As System.Windows.Forms.StatusBarPanel
	Friend WithEvents mnOutputSetup As System.Windows.Forms.MenuItem
	Friend WithEvents mnToolboxPalette As System.Windows.Forms.MenuItem
	Friend WithEvents mnColourPalette As System.Windows.Forms.MenuItem
	Friend WithEvents mnZoomPalette As System.Windows.Forms.MenuItem
	Friend WithEvents mnPalette As System.Windows.Forms.MenuItem
	Friend WithEvents Window As System.Windows.Forms.MenuItem
	Friend WithEvents mnFitToPage As System.Windows.Forms.MenuItem
	Friend WithEvents statFileName As System.Windows.Forms.StatusBarPanel
#End Region
End Class
