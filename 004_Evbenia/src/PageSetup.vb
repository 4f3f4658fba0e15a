Imports Nevron.GraphicsCore
Imports Nevron.Dom
Imports Nevron.Diagram

Public Class PageSetup
    Inherits Form

    Dim _selectedRatio As NovoDrawingRatio
    Dim _selectedPaper As NovoPaperSize
    Dim _selectedUnits As NMeasurementUnit
    Dim _selectedResolution As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        SetupPageSizes()
        loadUnits(True)
        SetupRatios()
        SetupResolution()

        ' These indexes depend on the lists filled above: 5 is the 1:1 entry and 2 is "300".
        ' Setting them raises SelectedIndexChanged, which sets PageUnits and PageResolution. No
        ' ratio handler exists, so the ratio field stays unset.
        cmboUnits.SelectedIndex = 1
        cmboRatio.SelectedIndex = 5
        cmboResolution.SelectedIndex = 2
    End Sub

    ''' <summary>
    ''' Gets or sets page resolution
    ''' </summary>
    ''' <value>An integer value representing the resolution of the page.</value>
    ''' <returns>An integer value representing the resolution of the page.</returns>
    Public Property PageResolution() As Integer
        Get
            ' Nothing for an Integer is 0, so this test reads as "the resolution is non-zero".
            If (_selectedResolution = Nothing = False) Then
                Return _selectedResolution
            End If
            _selectedResolution = 300
            Return Nothing
        End Get
        Set(ByVal Value As Integer)
            _selectedResolution = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets page units
    ''' </summary>
    ''' <value>A NMeasurementUnit value representing the units of the page.</value>
    ''' <returns>A NMeasurementUnit value representing the units of the page.</returns>
    ''' <seealso cref="Nevron.GraphicsCore.NMeasurementUnit">Measurement Units</seealso>
    Public Property PageUnits() As NMeasurementUnit
        Get
            If (Not _selectedUnits Is Nothing) Then
                Return _selectedUnits
            End If
            _selectedUnits = NMetricUnit.Millimeter
            Return Nothing
        End Get
        Set(ByVal Value As NMeasurementUnit)
            _selectedUnits = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets page ratio
    ''' </summary>
    ''' <value>A float value representing the ratio of the page.</value>
    ''' <returns>A float value representing the ratio of the page.</returns>
    Public Property PageRatio() As Single
        Get
            If (Not _selectedRatio Is Nothing) Then
                Return _selectedRatio.Ratio
            End If
            _selectedRatio = New NovoDrawingRatio("1:1", 1)
            Return _selectedRatio.Ratio
        End Get
        Set(ByVal Value As Single)
            Dim found As Boolean = False

            ' If this runs before InitializeComponent creates the combo box, there is nothing to
            ' select and the value is dropped.
            If Not cmboRatio Is Nothing Then
                Dim item As Integer
                Dim f As Single

                For item = 0 To cmboRatio.Items.Count - 1
                    f = CType(cmboRatio.Items(item), NovoDrawingRatio).Ratio
                    ' This is an exact Single comparison, and the loop does not stop at a match,
                    ' so a later duplicate would win.
                    If f.Equals(Value) = True Then
                        cmboRatio.SelectedIndex = item
                        _selectedRatio = CType(cmboRatio.Items(item), NovoDrawingRatio)
                        found = True

                    End If
                Next

                If found = False Then
                    ' This recursion ends only because the list holds a 1:1 entry with ratio 1.
                    ' Without that entry the setter would call itself until the stack overflows.
                    PageRatio = 1
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets page paperType
    ''' </summary>
    ''' <value>An NovoPaperSize value representing the type of the paper.</value>
    ''' <returns>An NovoPaperSize value representing the type of the paper.</returns>
    Public ReadOnly Property PaperType() As NovoPaperSize
        Get
            Return _selectedPaper
        End Get
    End Property


    ''' <summary>
    ''' Predefined list of paper sizes.
    ''' </summary>
    ''' <value>An array of predefined NovoPaperSize</value>
    ''' <returns>A list of predefined paper sizes.</returns>
    ''' <seealso cref="NovoPaperSize">Paper Size</seealso>
    Public Shared Function PaperSizes() As NovoPaperSize()
        ' VB array bounds are inclusive, so sizes(22) holds 23 entries. Raise the bound when
        ' adding a size.
        Dim sizes(22) As NovoPaperSize
        sizes(0) = New NovoPaperSize("AO", 841, 1189)
        sizes(1) = New NovoPaperSize("A1", 594, 841)
        sizes(2) = New NovoPaperSize("A2", 420, 594)
        sizes(3) = New NovoPaperSize("A3", 297, 420)
        sizes(4) = New NovoPaperSize("A4", 210, 297)
        sizes(5) = New NovoPaperSize("BO", 1000, 1414)
        sizes(6) = New NovoPaperSize("B1", 707, 1000)
        sizes(7) = New NovoPaperSize("B2", 500, 707)
        sizes(8) = New NovoPaperSize("B3", 353, 500)
        ' Sizes are in millimetres. The ANSI and Arch pairs give the long side first, e.g. 279.4 =
        ' 11 in × 25.4, while the ISO and JIS pairs give the short side first.
        sizes(9) = New NovoPaperSize("ANSI A", 279.4, 215.9)
        sizes(10) = New NovoPaperSize("ANSI B", 431.8, 279.4)
        sizes(11) = New NovoPaperSize("ANSI C", 558.8, 431.8)
        sizes(12) = New NovoPaperSize("ANSI D", 863.6, 558.8)
        sizes(13) = New NovoPaperSize("ANSI E", 1117.6, 863.6)
        sizes(14) = New NovoPaperSize("Arch A", 304.8, 228.6)
        sizes(15) = New NovoPaperSize("Arch B", 457.2, 304.8)
        sizes(16) = New NovoPaperSize("Arch C", 609.6, 457.2)
        sizes(17) = New NovoPaperSize("Arch D", 914.4, 609.6)
        sizes(18) = New NovoPaperSize("Arch E", 1219.2, 914.4)
        sizes(19) = New NovoPaperSize("JIS B0", 1030, 1456)
        sizes(20) = New NovoPaperSize("JIS B1", 728, 1030)
        sizes(21) = New NovoPaperSize("JIS B2", 515, 728)
        sizes(22) = New NovoPaperSize("JIS B3", 364, 515)

        Return sizes
    End Function

    ''' <summary>
    ''' Fill combobox with predefined paper sizes.
    ''' </summary>
    ''' <remarks>
    ''' Does not exist in this release.
    ''' </remarks>
    Private Sub SetupPageSizes()
    End Sub

    ''' <summary>
    ''' Fill combobox with predefined ratio values
    ''' </summary>
    Private Sub SetupRatios()
        ' ratio(10) holds 11 entries. Ratio is the second number over the first: "1:50" gives 50
        ' and "50:1" gives 0.02.
        Dim ratio(10) As NovoDrawingRatio
        ratio(0) = New NovoDrawingRatio("1000:1", 0.001)
        ratio(1) = New NovoDrawingRatio("100:1", 0.01)
        ratio(2) = New NovoDrawingRatio("50:1", 0.02)
        ratio(3) = New NovoDrawingRatio("25:1", 0.04)
        ratio(4) = New NovoDrawingRatio("10:1", 0.1)
        ratio(5) = New NovoDrawingRatio("1:1", 1)
        ratio(6) = New NovoDrawingRatio("1:10", 10)
        ratio(7) = New NovoDrawingRatio("1:25", 25)
        ratio(8) = New NovoDrawingRatio("1:50", 50)
        ratio(9) = New NovoDrawingRatio("1:100", 100)
        ratio(10) = New NovoDrawingRatio("1:1000", 1000)
        cmboRatio.Items.AddRange(ratio)
    End Sub

    Private Sub SetupResolution()
        Dim res As String() = New String(2) {"72", "150", "300"}
        cmboResolution.Items.AddRange(res)
    End Sub

    Public Sub loadUnits(ByVal metric As Boolean)
        ' The list is refilled on every radio change and in the constructor, so clearing first
        ' keeps units from being added twice.
        cmboUnits.Items.Clear()
        If (metric = True) Then
            For Each measurementUnit As NMeasurementUnit In NDrawingScaleSystemPreset.MetricUnits()
                cmboUnits.Items.Add(New NovoMeasurementUnit(measurementUnit))
            Next
        Else
            For Each measurementUnit As NMeasurementUnit In NDrawingScaleSystemPreset.ImperialUnits()
                cmboUnits.Items.Add(New NovoMeasurementUnit(measurementUnit))
            Next
        End If
        If cmboUnits.Items.Count > 0 Then cmboUnits.SelectedIndex = 0
    End Sub

    Private Sub radImperial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radImperial.CheckedChanged
        loadUnits(False)
    End Sub

    Private Sub radMetric_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMetric.CheckedChanged
        loadUnits(True)
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        DialogResult = DialogResult.OK
        ' The ratio is stored here, on OK, and when PageRatio is set. Otherwise PageRatio falls
        ' back to 1:1 instead of reading the combo box.
        _selectedRatio = CType(cmboRatio.SelectedItem, NovoDrawingRatio)
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub cmboUnits_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmboUnits.SelectedIndexChanged
        If Not cmboUnits.SelectedItem Is Nothing Then
            PageUnits = CType(cmboUnits.SelectedItem, NovoMeasurementUnit).Unit
        End If
    End Sub

    Private Sub cmboResolution_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmboResolution.SelectedIndexChanged
        ' The items are the strings "72", "150" and "300", so CInt converts them directly.
        PageResolution = CInt(cmboResolution.SelectedItem)
    End Sub

    Private Sub PageSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
