' A user control where the user picks units, a drawing ratio and a page resolution for a new page,
' and whose properties expose those choices. The constructor fills the three combo boxes and
' preselects an entry in each. Each selection change copies the chosen item into a backing field,
' and the property getters read those fields. When a field is still unset, the getter stores and
' returns a default: 300, millimeter or 1:1. The metric and imperial radio buttons rebuild the
' unit list.
Imports Nevron.GraphicsCore

Partial Class ImportPageSetupUS
    Inherits System.Windows.Forms.UserControl


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        loadUnits(True)
        SetupRatios()
        SetupResolution()

        ' Setting SelectedIndex raises each combo's SelectedIndexChanged handler, so the backing
        ' fields are filled here. Index 5 is the "1:1" ratio and index 2 is "300"; index 1 picks
        ' the second metric unit.
        cmboUnits.SelectedIndex = 1
        cmboRatio.SelectedIndex = 5
        cmboResolution.SelectedIndex = 2
    End Sub

#End Region


#Region " Properties "

    Dim _selectedRatio As NovoDrawingRatio
    Dim _selectedPaper As NovoPaperSize
    Dim _selectedUnits As NMeasurementUnit
    Dim _selectedResolution As Integer

    ' Get the new page's resolution
    Public Property PageResolution() As Integer
        Get
            ' For an Integer, Nothing compares as 0, so a stored resolution of zero is treated as
            ' unset and replaced by 300.
            If _selectedResolution <> Nothing Then
                Return _selectedResolution
            Else
                _selectedResolution = 300
                Return _selectedResolution
            End If
        End Get
        Set(ByVal Value As Integer)
            _selectedResolution = Value
        End Set
    End Property

    ' Get the new page's units
    Public Property PageUnits() As NMeasurementUnit
        Get
            If Not _selectedUnits Is Nothing Then
                Return _selectedUnits
            Else
                ' The default is stored, not just returned, so later reads give the same unit
                ' until a selection replaces it.
                _selectedUnits = NMetricUnit.Millimeter
                Return _selectedUnits
            End If
        End Get
        Set(ByVal Value As NMeasurementUnit)
            _selectedUnits = Value
        End Set
    End Property

    ' Get the new page's ratio
    Public Property PageRatio() As Single
        Get
            If Not _selectedRatio Is Nothing Then
                Return _selectedRatio.Ratio
            Else
                _selectedRatio = New NovoDrawingRatio("1:1", 1)
                Return _selectedRatio.Ratio
            End If
        End Get
        Set(ByVal Value As Single)
            ' The value is matched against the ratios already in the combo, and selecting the
            ' match lets the ratio handler update the field. For example, 25 selects index 7. A
            ' value with no match, such as 3, recursively sets 1, which selects index 5 ("1:1").
            ' If the combo doesn't exist yet, the value is ignored.
            Dim setRatioByValue As Boolean = False
            Dim indexItemCounter As Integer

            If Not cmboRatio Is Nothing Then
                ' If there is a match with the selected ratio then
                ' select the ratio by value in the combo.
                For indexItemCounter = 0 To cmboRatio.Items.Count - 1
                    Dim tmpRatio As Single = CType(cmboRatio.Items.Item(indexItemCounter), NovoDrawingRatio).Ratio
                    If tmpRatio.Equals(Value) Then
                        cmboRatio.SelectedIndex = indexItemCounter
                        setRatioByValue = True
                    End If
                Next

                ' If there no ration by value set the ratio to 1:1
                If setRatioByValue = False Then
                    PageRatio = 1
                End If
            End If
        End Set
    End Property

    'Get the new page's paper type
    Public ReadOnly Property PaperType() As NovoPaperSize
        Get
            Return _selectedPaper
        End Get
    End Property

#End Region


#Region " Functions "

    ' Set up the drawing ratios for the combo
    Private Sub SetupRatios()
        ' An upper bound of 10 gives eleven slots, indices 0 to 10. A label "a:b" carries the
        ' value b/a, so "1:10" is 10 and "10:1" is 0.1.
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

    ' Setup the drawing resolutions for the combo
    Private Sub SetupResolution()
        ' Setup paper resolution sizes for combo
        Dim Resolutions(2) As String
        Resolutions(0) = "72"
        Resolutions(1) = "150"
        Resolutions(2) = "300"

        cmboResolution.Items.AddRange(Resolutions)
    End Sub

    ' Populate the drop down unit combo
    Public Sub loadUnits(ByVal metric As Boolean)
        ' Clearing first keeps metric and imperial units from mixing in one list. Each unit is
        ' wrapped in NovoMeasurementUnit before it is added, and the units handler later unwraps
        ' it through .Unit.
        cmboUnits.Items.Clear()

        Dim mUnit As NMeasurementUnit
        Dim iUnit As NMeasurementUnit

        If metric = True Then
            For Each mUnit In NDrawingScaleSystemPreset.MetricUnits
                cmboUnits.Items.Add(New NovoMeasurementUnit(mUnit))
            Next
        Else
            For Each iUnit In NDrawingScaleSystemPreset.ImperialUnits
                cmboUnits.Items.Add(New NovoMeasurementUnit(iUnit))
            Next
        End If
    End Sub

#End Region


#Region " Event Handlers "

    ''' <summary>
    ''' CheckedChanged fires when a button is checked and also when it is unchecked, so this list is
    ''' rebuilt on either change.
    ''' </summary>
    Private Sub radImperial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radImperial.CheckedChanged
        loadUnits(False)
    End Sub

    Private Sub radMetric_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMetric.CheckedChanged
        loadUnits(True)
    End Sub

    Private Sub cmboUnits_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmboUnits.SelectedIndexChanged
        PageUnits = CType(cmboUnits.SelectedItem, NovoMeasurementUnit).Unit
    End Sub

    Private Sub cmboResolution_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmboResolution.SelectedIndexChanged
        PageResolution = cmboResolution.SelectedItem
    End Sub

    Private Sub cmboRatio_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmboRatio.SelectedIndexChanged
        ' The whole ratio object is kept, and the PageRatio getter returns its Ratio value.
        _selectedRatio = CType(cmboRatio.SelectedItem, NovoDrawingRatio)
    End Sub

#End Region

    Private Sub ImportPageSetupUS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
