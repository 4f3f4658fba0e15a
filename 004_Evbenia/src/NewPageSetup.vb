' A modal page-setup dialog that offers paper sizes, drawing ratios, measurement units and print
' resolutions in combo boxes and exposes the choices through properties. The constructor fills
' each list and picks defaults. The change handlers copy paper, unit and resolution choices into
' private fields as they happen, while the ratio is taken from its combo only when OK is clicked.
' Callers can preselect a size or ratio through the property setters, which look the value up in
' the list and fall back to A4 or 1:1. Landscape mode swaps width and height of the listed paper
' items in place, so size matching follows the current orientation.
Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports System.Drawing.Printing
Public Class NewPageSetup

    ''' <summary>
    ''' The lists must be filled before the SelectedIndex assignments below, because each assignment
    ''' raises the matching change handler, and that is what first stores the units and the
    ''' resolution.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'SetupPageSizes
        SetupPageSizes()
        'Setup units
        Me.loadUnits(True)
        'Setup Ratio
        SetupRatios()
        'setup resolution
        SetupResolution()
        'set default values
        cmboUnits.SelectedIndex = 1
        ' Index 5 is the 1:1 entry. No handler watches this combo, so _selectedRatio stays unset
        ' here.
        cmboRatio.SelectedIndex = 5
        ' Index 2 is "300", which the resolution handler converts to the integer 300.
        cmboResolution.SelectedIndex = 2
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private _selectedRatio As NovoDrawingRatio
    ''' <summary>
    ''' Holds one of the cmboPaper items, so the landscape swap also changes it.
    ''' </summary>
    Private _selectedPaper As NovoPaperSize
    Private _selectedUnits As NMeasurementUnit
    Private _selectedResolution As Integer

    Public Property PageResolution() As Integer
        Get
            ' A zero value counts as unset: this read returns 0 but stores 300, so later reads
            ' return 300 until the setter changes it.
            If _selectedResolution = Nothing Then
                _selectedResolution = 300
                Return Nothing
            Else
                Return _selectedResolution
            End If
        End Get
        Set(ByVal Value As Integer)
            _selectedResolution = Value
        End Set
    End Property

    Public Property PageUnits() As NMeasurementUnit
        Get
            ' With no stored unit, this read returns Nothing and stores millimeters for later
            ' reads.
            If _selectedUnits Is Nothing Then
                _selectedUnits = NMetricUnit.Millimeter
                Return Nothing
            Else
                Return _selectedUnits
            End If
        End Get
        Set(ByVal Value As NMeasurementUnit)
            _selectedUnits = Value
        End Set
    End Property

    Public Property PageRatio() As Single
        Get
            ' _selectedRatio is only assigned here, in the setter and in btnOk_Click, so until one
            ' of those runs this reads 1 whatever the combo shows.
            If _selectedRatio Is Nothing Then
                _selectedRatio = New NovoDrawingRatio("1:1", 1)
                Return _selectedRatio.Ratio
            Else
                Return _selectedRatio.Ratio
            End If
        End Get
        Set(ByVal Value As Single)
            Dim found As Boolean = False

            If Not cmboRatio Is Nothing Then
                ' Compares exact Single values, and when several items match, the last one wins.
                ' The field is assigned directly because selecting an index raises no ratio
                ' handler. Example: 0.02 selects index 2, "50:1"; 2 matches nothing and falls back
                ' to 1, the "1:1" entry.
                For i As Integer = 0 To cmboRatio.Items.Count - 1
                    Dim tempRatio As Single = CType(cmboRatio.Items.Item(i), NovoDrawingRatio).Ratio
                    If tempRatio.Equals(Value) Then
                        cmboRatio.SelectedIndex = i
                        _selectedRatio = CType(cmboRatio.Items.Item(i), NovoDrawingRatio)
                        found = True
                    End If
                Next
                If Not found Then PageRatio = 1
            End If
        End Set
    End Property

    Public Property PageSize() As SizeF
        Get
            ' This fallback A4 object is not a combo item, so the landscape handler swaps it only
            ' once an item has been selected in its place.
            If _selectedPaper Is Nothing Then
                _selectedPaper = New NovoPaperSize("A4", 210, 297)
                Return _selectedPaper.Size
            Else
                Return _selectedPaper.Size
            End If
        End Get
        Set(ByVal Value As SizeF)
            Dim found As Boolean = False

            If Not cmboPaper Is Nothing Then
                ' Selecting an index raises cmboPaper_SelectedIndexChanged, which stores the item
                ' in _selectedPaper and refreshes the size boxes.
                For i As Integer = 0 To cmboPaper.Items.Count - 1
                    Dim tempPaper As SizeF = CType(cmboPaper.Items.Item(i), NovoPaperSize).Size
                    If tempPaper.Equals(Value) Then
                        cmboPaper.SelectedIndex = i
                        found = True
                    End If
                Next
                If Not found Then
                    ' Calls this setter again once with A4 in the current orientation; it does not
                    ' call again when that size is not listed either.
                    Dim a4 As SizeF = New NovoPaperSize("A4", 210, 297).Size
                    If chkLandscapeMode.Checked Then a4 = New SizeF(a4.Height, a4.Width)
                    If Not a4.Equals(Value) Then PageSize = a4
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing until a paper item is selected or the PageSize getter supplies its A4 default.
    ''' </summary>
    Public ReadOnly Property PaperType() As NovoPaperSize
        Get
            Return _selectedPaper
        End Get
    End Property

    ''' <summary>
    ''' Builds new items on each call, so the in-place swaps made by landscape mode stay within one
    ''' dialog's list. ISO and JIS entries give the smaller dimension first, ANSI and Arch the
    ''' larger, and the exact matching in PageSize depends on that order.
    ''' </summary>
    Public Shared Function PaperSizes() As NovoPaperSize()

        Dim retval(22) As NovoPaperSize

        'paper sizes in millimeters
        'ISO-A series
        retval(0) = New NovoPaperSize("AO", 841, 1189)
        retval(1) = New NovoPaperSize("A1", 594, 841)
        retval(2) = New NovoPaperSize("A2", 420, 594)
        retval(3) = New NovoPaperSize("A3", 297, 420)
        retval(4) = New NovoPaperSize("A4", 210, 297)

        'ISO-B series
        retval(5) = New NovoPaperSize("BO", 1000, 1414)
        retval(6) = New NovoPaperSize("B1", 707, 1000)
        retval(7) = New NovoPaperSize("B2", 500, 707)
        retval(8) = New NovoPaperSize("B3", 353, 500)

        'ANSI
        retval(9) = New NovoPaperSize("ANSI A", 279.4, 215.9)
        retval(10) = New NovoPaperSize("ANSI B", 431.8, 279.4)
        retval(11) = New NovoPaperSize("ANSI C", 558.8, 431.8)
        retval(12) = New NovoPaperSize("ANSI D", 863.6, 558.8)
        retval(13) = New NovoPaperSize("ANSI E", 1117.6, 863.6)

        'ARCH
        retval(14) = New NovoPaperSize("Arch A", 304.8, 228.6)
        retval(15) = New NovoPaperSize("Arch B", 457.2, 304.8)
        retval(16) = New NovoPaperSize("Arch C", 609.6, 457.2)
        retval(17) = New NovoPaperSize("Arch D", 914.4, 609.6)
        retval(18) = New NovoPaperSize("Arch E", 1219.2, 914.4)

        'JIS B series
        retval(19) = New NovoPaperSize("JIS B0", 1030, 1456)
        retval(20) = New NovoPaperSize("JIS B1", 728, 1030)
        retval(21) = New NovoPaperSize("JIS B2", 515, 728)
        retval(22) = New NovoPaperSize("JIS B3", 364, 515)

        Return retval
    End Function

    Private Sub SetupPageSizes()
        cmboPaper.Items.AddRange(PaperSizes)
    End Sub

    Private Sub SetupRatios()

        ' The second argument is the ratio value: "n:1" labels carry 1/n and "1:n" labels carry n,
        ' so "25:1" is 0.04. Index 5, 1:1, is the constructor's default and the PageRatio
        ' fallback.
        Dim ratios(10) As NovoDrawingRatio

        ratios(0) = New NovoDrawingRatio("1000:1", 0.001)
        ratios(1) = New NovoDrawingRatio("100:1", 0.01)
        ratios(2) = New NovoDrawingRatio("50:1", 0.02)
        ratios(3) = New NovoDrawingRatio("25:1", 0.04)
        ratios(4) = New NovoDrawingRatio("10:1", 0.1)
        ratios(5) = New NovoDrawingRatio("1:1", 1)
        ratios(6) = New NovoDrawingRatio("1:10", 10)
        ratios(7) = New NovoDrawingRatio("1:25", 25)
        ratios(8) = New NovoDrawingRatio("1:50", 50)
        ratios(9) = New NovoDrawingRatio("1:100", 100)
        ratios(10) = New NovoDrawingRatio("1:1000", 1000)

        cmboRatio.Items.AddRange(ratios)
    End Sub

    Private Sub SetupResolution()
        ' Kept as strings. The resolution handler converts the selected one to Integer, so any new
        ' entry must be a whole number.
        Dim arrResolution(2) As String
        arrResolution(0) = "72"
        arrResolution(1) = "150"
        arrResolution(2) = "300"
        cmboResolution.Items.AddRange(arrResolution)
    End Sub

    Public Sub loadUnits(ByVal metric As Boolean)
        ' The list is rebuilt, so any earlier unit selection is replaced by the first unit.
        Me.cmboUnits.Items.Clear()
        If metric Then
            Dim myUnit As NMeasurementUnit
            For Each myUnit In NDrawingScaleSystemPreset.MetricUnits()
                Me.cmboUnits.Items.Add(New NovoMeasurementUnit(myUnit))
            Next
        Else
            Dim myUnit As NMeasurementUnit
            For Each myUnit In NDrawingScaleSystemPreset.ImperialUnits()
                Me.cmboUnits.Items.Add(New NovoMeasurementUnit(myUnit))
            Next
        End If
        ' Selecting the first unit raises cmboUnits_SelectedIndexChanged, which stores it in
        ' PageUnits. An empty preset list leaves the previously stored unit in place.
        If Me.cmboUnits.Items.Count > 0 Then Me.cmboUnits.SelectedIndex = 0
    End Sub

#Region "Form Actions"

    Private Sub cmboPaper_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmboPaper.SelectedIndexChanged
        If Not Me.cmboPaper.SelectedItem Is Nothing Then
            Me._selectedPaper = CType(Me.cmboPaper.SelectedItem, NovoPaperSize)
        End If
        ' Only an item named "Custom" unlocks the size boxes; any other item locks them and shows
        ' its own height and width.
        If CType(Me.cmboPaper.SelectedItem, NovoPaperSize).Name = "Custom" Then
            Me.tboxHeight.Enabled = True
            Me.tboxWidth.Enabled = True
        Else
            Me.tboxHeight.Enabled = False
            Me.tboxWidth.Enabled = False
            Me.tboxHeight.Text = CStr(Me._selectedPaper.Height)
            Me.tboxWidth.Text = CStr(Me._selectedPaper.Width)
        End If
    End Sub

    Private Sub radImperial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radImperial.CheckedChanged
        ' Switching the radio pair raises both handlers, and both pass the same flag, so the unit
        ' list is rebuilt twice with the same result.
        Me.loadUnits(Not Me.radImperial.Checked)
    End Sub

    Private Sub radMetric_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMetric.CheckedChanged
        Me.loadUnits(Me.radMetric.Checked)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' The ratio is read from the combo only here. A null selection makes PageRatio fall back
        ' to 1:1.
        _selectedRatio = CType(Me.cmboRatio.SelectedItem, NovoDrawingRatio)
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel leaves _selectedRatio unchanged, but paper, units and resolution were already
        ' stored by their change handlers and are not rolled back.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmboUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmboUnits.SelectedIndexChanged
        If Not Me.cmboUnits.SelectedItem Is Nothing Then
            Me.PageUnits = CType(Me.cmboUnits.SelectedItem, NovoMeasurementUnit).Unit
        End If
    End Sub


    Private Sub cmboResolution_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmboResolution.SelectedIndexChanged
        ' The items are strings such as "150", and CType converts them to their integer value.
        Me.PageResolution = CType(Me.cmboResolution.SelectedItem, Integer)
    End Sub

    Private Sub chkLandscapeMode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLandscapeMode.CheckedChanged
        Dim tempheight, tempwidth As Single
        Dim sizeitem As NovoPaperSize
        'set paper size for all in the list
        Dim myEnum As System.Collections.IEnumerator = Me.cmboPaper.Items.GetEnumerator
        ' Swapping each item in place means that checking and then unchecking restores the
        ' original dimensions.
        While myEnum.MoveNext
            sizeitem = CType(myEnum.Current, NovoPaperSize)
            tempheight = sizeitem.Height
            tempwidth = sizeitem.Width
            sizeitem.Height = tempwidth
            sizeitem.Width = tempheight
        End While

        'load height and width of current paper size
        If Not Me.cmboPaper.SelectedItem Is Nothing Then
            Me._selectedPaper = CType(Me.cmboPaper.SelectedItem, NovoPaperSize)
        End If
        If Not Me._selectedPaper Is Nothing Then
            Me.tboxHeight.Text = CStr(Me._selectedPaper.Height)
            Me.tboxWidth.Text = CStr(Me._selectedPaper.Width)
        End If
    End Sub

#End Region

    Private Sub PageSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
