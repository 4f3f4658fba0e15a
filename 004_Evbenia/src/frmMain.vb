' Part of the main window: its constructors check the license before the controls are built,
' optionally take a file name from the command-line arguments, and Dispose releases the designer's
' component container. The remaining fields hold the drawing manager, the background PDF decoder
' and its file name, a fill bitmap, the chosen paper size, a thread reference and the menu items.
' The argument constructor chains to the parameterless one, so license validation always runs
' first, and InitializeComponent runs only after validation succeeds.
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Shared
Imports Microsoft.VisualBasic
Imports Microsoft.Win32

Imports Nevron.Dom
Imports Nevron.GraphicsCore
Imports Nevron.Diagram
Imports Nevron.UI.WinForm.Controls
imports Nevron.Diagram.WinForm

Imports System.Threading

Imports System.ComponentModel

Imports Atalasoft.Imaging.Codec.Pdf

<LicenseProvider(GetType(Xheo.Licensing.ExtendedLicenseProvider))> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private _BG_PDF_FileName As String
    Private _pdf As PdfDecoder

    Private NovoClipboard As Clipboard
    ''' <summary>
    ''' WithEvents lets handlers on this form bind to the drawing manager's events through Handles
    ''' clauses; the instance is created when the form is constructed, before the constructor's Try
    ''' block runs.
    ''' </summary>
    Private WithEvents DManager As New NovoDrawingManager

    Private _bmp As Bitmap

    Private _SelectedPaper As NovoPaperSize

    Private _selectthread As Thread

    ''' <summary>
    ''' The setter stores the given reference as is; the previous bitmap is neither copied nor
    ''' disposed here.
    ''' </summary>
    Public Property FillBitmap() As Bitmap
        Get
            Return _bmp
        End Get
        Set(ByVal Value As Bitmap)
            _bmp = Value
        End Set
    End Property

    Public Dfont As System.Drawing.Font
    Public OutputDetails As NovoOutputDetails
    Public argFileName As String

    Public _license As License = Nothing

    Public Sub New()
        Try
            ' LicenseManager.Validate throws when no valid license is granted for frmMain; on
            ' success the returned license is kept in _license.
            _license = LicenseManager.Validate(GetType(frmMain), Me)
        Catch lice As Exception
            ' On failure the message goes to the console and End stops the whole process at once,
            ' so InitializeComponent is never reached.
            Console.WriteLine(lice.Message)
            Me.Close()
            End
        End Try

        InitializeComponent()
    End Sub 'New

    Public Sub New(ByVal args() As String)
        Me.New()
        ' Only the first argument is used; with no arguments argFileName becomes the empty string
        ' rather than Nothing.
        If args.Length > 0 Then
            argFileName = args(0)
        Else
            argFileName = ""
        End If

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer's components are released only when disposing is True, while the base
        ' Dispose runs in both cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Menu items are declared WithEvents so click handlers can attach to them with Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents muFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnImportBackground As System.Windows.Forms.MenuItem
    Friend WithEvents mnExportToPDF As System.Windows.Forms.MenuItem
    Friend WithEvents mnPageSetup As System.Windows.Forms.MenuItem
    Friend WithEvents mnPrintPreview As System.Windows.Forms.MenuItem
    Friend WithEvents mnPrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnCopyBackground As System.Windows.Forms.MenuItem
    Friend WithEvents mnPasteBackground As System.Windows.Forms.MenuItem
    Friend WithEvents mnUndo As System.Windows.Forms.MenuItem
    Friend WithEvents mnRedo As System.Windows.Forms.MenuItem
    Friend WithEvents mnSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnView As System.Windows.Forms.MenuItem
    Friend WithEvents mnToolbars As System.Windows.Forms.MenuItem
    Friend WithEvents mnRotatePage As System.Windows.Forms.MenuItem
    Friend WithEvents mnOperationTB As System.Windows.Forms.MenuItem
    Friend WithEvents mnTextTB As System.Windows.Forms.MenuItem
    Friend WithEvents mnViewTB As System.Windows.Forms.MenuItem
    Friend WithEvents mnArrangeTB As System.Windows.Forms.MenuItem
    Friend WithEvents mnShowRulers As System.Windows.Forms.MenuItem
    Friend WithEvents mnSnapShot As System.Windows.Forms.MenuItem

End Class
