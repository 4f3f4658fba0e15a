' Shows an output settings form where the user picks a paper size, orientation and resolution, and
' exposes the choices through properties that are read after the form closes. The constructor
' fills the paper and resolution dropdowns. Each dropdown's change handler copies the selection
' into the private fields that the properties return. When nothing has been chosen, the getters
' fall back to A4, millimetres and 300. The landscape checkbox swaps width and height on the
' listed paper objects themselves, so PageSize and PaperType report the rotated values.
Imports Nevron.GraphicsCore

Public Class OutputSetup

#Region " Declarations "
    Private _selectedRatio As NovoDrawingRatio
    Private _selectedPaper As NovoPaperSize
    Private _selectedUnits As NMeasurementUnit
    Private _selectedResolution As Integer
#End Region

#Region " Constructors "
    Public Sub New()
        InitializeComponent()

        ' Both lists must be filled before SelectedIndex is set. Index 2 is "300", and selecting
        ' it raises the resolution handler, which stores 300.
        SetupPageSizes()
        SetupResolution()

        cmboResolution.SelectedIndex = 2

    End Sub
#End Region

    Public Property PageResolution() As Integer
        Get
            ' Zero means no resolution has been stored yet, so the getter caches 300, the same
            ' value the constructor's default selection produces.
            If _selectedResolution = 0 Then
                _selectedResolution = 300
                Return _selectedResolution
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
            ' Lazily defaults to millimetres, which matches the values in the built-in paper
            ' table, e.g. A4 at 210 by 297.
            If _selectedUnits Is Nothing Then
                _selectedUnits = NMetricUnit.Millimeter
                Return _selectedUnits
            Else
                Return _selectedUnits
            End If
        End Get
        Set(ByVal Value As NMeasurementUnit)
            _selectedUnits = Value
        End Set
    End Property

    Public ReadOnly Property PageRatio() As Single
        Get
            Return 2
        End Get
    End Property

    Public Property PageSize() As SizeF
        Get
            ' With no selection, a fresh A4 object is created and cached. It is not one of the
            ' dropdown's items.
            If _selectedPaper IsNot Nothing Then
                Return _selectedPaper.Size
            Else
                _selectedPaper = New NovoPaperSize("A4", 210, 297)
                Return _selectedPaper.Size
            End If
        End Get
        Set(ByVal Value As SizeF)
            ' The setter never writes _selectedPaper itself. It moves the dropdown selection, and
            ' the SelectedIndexChanged handler then stores the item. Sizes are compared exactly
            ' and the loop does not stop early, so the last matching item wins.
            Dim matchFound As Boolean = False

            If cmboPaper IsNot Nothing Then
                For i As Integer = 0 To cmboPaper.Items.Count - 1
                    Dim itemSize As SizeF = CType(cmboPaper.Items.Item(i), NovoPaperSize).Size

                    If itemSize.Equals(Value) Then
                        'if there's a match, check it in the dropdown
                        cmboPaper.SelectedIndex = i
                        matchFound = True
                    End If
                Next

                ' Selects the entry named A4 so that the dropdown ends on an A4 entry.
                If matchFound = False Then
                    For i As Integer = 0 To cmboPaper.Items.Count - 1
                        If CType(cmboPaper.Items.Item(i), NovoPaperSize).Name = "A4" Then cmboPaper.SelectedIndex = i
                    Next
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the field directly, so it is Nothing until the form loads, a paper is selected or
    ''' PageSize is read.
    ''' </summary>
    Public ReadOnly Property PaperType() As NovoPaperSize
        Get
            Return _selectedPaper
        End Get
    End Property

    ''' <summary>
    ''' Builds new objects on every call, so each form gets its own items and a landscape swap in
    ''' one form leaves later calls unaffected. ISO, B and JIS entries give the smaller value first,
    ''' while ANSI and Arch entries give the larger. OnLoad relies on A4 being at index 4.
    ''' </summary>
    Public Shared Function PaperSizes() As NovoPaperSize()
        Dim papers(22) As NovoPaperSize
        papers(0) = New NovoPaperSize("AO", 841, 1189)
        papers(1) = New NovoPaperSize("A1", 594, 841)
        papers(2) = New NovoPaperSize("A2", 420, 594)
        papers(3) = New NovoPaperSize("A3", 297, 420)
        papers(4) = New NovoPaperSize("A4", 210, 297)

        papers(5) = New NovoPaperSize("BO", 1000, 1414)
        papers(6) = New NovoPaperSize("B1", 707, 1000)
        papers(7) = New NovoPaperSize("B2", 500, 707)
        papers(8) = New NovoPaperSize("B3", 353, 500)

        papers(9) = New NovoPaperSize("ANSI A", 279.4, 215.9)
        papers(10) = New NovoPaperSize("ANSI B", 431.8, 279.4)
        papers(11) = New NovoPaperSize("ANSI C", 558.8, 431.8)
        papers(12) = New NovoPaperSize("ANSI D", 863.6, 558.8)
        papers(13) = New NovoPaperSize("ANSI E", 1117.6, 863.6)

        papers(14) = New NovoPaperSize("Arch A", 304.8, 228.6)
        papers(15) = New NovoPaperSize("Arch B", 457.2, 304.8)
        papers(16) = New NovoPaperSize("Arch C", 609.6, 457.2)
        papers(17) = New NovoPaperSize("Arch D", 914.4, 609.6)
        papers(18) = New NovoPaperSize("Arch E", 1219.2, 914.4)

        papers(19) = New NovoPaperSize("JIS B0", 1030, 1456)
        papers(20) = New NovoPaperSize("JIS B1", 728, 1030)
        papers(21) = New NovoPaperSize("JIS B2", 515, 728)
        papers(22) = New NovoPaperSize("JIS B3", 364, 515)

        Return papers
    End Function

    Private Sub SetupPageSizes()
        Me.cmboPaper.Items.AddRange(PaperSizes())
    End Sub

    ''' <summary>
    ''' The factor is the right-hand number divided by the left, e.g. "1:25" gives 25 and "25:1"
    ''' gives 1/25 = 0.04.
    ''' </summary>
    Public Shared Function OutputRatios() As NovoDrawingRatio()
        Dim ratios(10) As NovoDrawingRatio
        ratios(0) = New NovoDrawingRatio("1000:1", 0.001F)
        ratios(1) = New NovoDrawingRatio("100:1", 0.01F)
        ratios(2) = New NovoDrawingRatio("50:1", 0.02F)
        ratios(3) = New NovoDrawingRatio("25:1", 0.04F)
        ratios(4) = New NovoDrawingRatio("10:1", 0.1F)
        ratios(5) = New NovoDrawingRatio("1:1", 1.0F)
        ratios(6) = New NovoDrawingRatio("1:10", 10.0F)
        ratios(7) = New NovoDrawingRatio("1:25", 25.0F)
        ratios(8) = New NovoDrawingRatio("1:50", 50.0F)
        ratios(9) = New NovoDrawingRatio("1:100", 100.0F)
        ratios(10) = New NovoDrawingRatio("1:1000", 1000.0F)

        Return ratios
    End Function

    Private Sub SetupResolution()
        ' The choices are stored as strings, and the resolution handler converts the selected one
        ' with CInt.
        Dim resChoices() As String = {"72", "150", "300"}
        Me.cmboResolution.Items.AddRange(resChoices)
    End Sub

    ''' <summary>
    ''' Fires both for user choices and when code sets SelectedIndex (PageSize, OnLoad). A preset
    ''' paper locks the size boxes and shows its dimensions; only an entry named Custom leaves them
    ''' editable.
    ''' </summary>
    Private Sub cmboPaper_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmboPaper.SelectedIndexChanged
        If cmboPaper.SelectedItem IsNot Nothing Then
            _selectedPaper = CType(Me.cmboPaper.SelectedItem, NovoPaperSize)
        End If

        If (CType(Me.cmboPaper.SelectedItem, NovoPaperSize).Name = "Custom") Then
            Me.tboxHeight.Enabled = True
            Me.tboxWidth.Enabled = True
        Else
            Me.tboxHeight.Enabled = False
            Me.tboxWidth.Enabled = False

            Me.tboxHeight.Text = CStr(_selectedPaper.Height)
            Me.tboxWidth.Text = CStr(_selectedPaper.Width)
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Sets DialogResult before closing so the code that showed the form can tell OK from
        ' Cancel.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmboResolution_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmboResolution.SelectedIndexChanged
        Me.PageResolution = CInt(Me.cmboResolution.SelectedItem)
    End Sub

    Private Sub chkLandscapeMode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLandscapeMode.CheckedChanged
        'switch all the paper boxes' height and width values
        For Each paper As NovoPaperSize In cmboPaper.Items
            ' The swap changes the item objects in place, so checking and then unchecking restores
            ' the original sizes. The selected item, being one of these objects, is rotated too.
            Dim hVal, wVal As Single
            hVal = paper.Height
            wVal = paper.Width

            paper.Height = wVal
            paper.Width = hVal
        Next

        'change the entry boxes
        If cmboPaper.SelectedItem IsNot Nothing Then
            ' Re-read from the dropdown so the text boxes show the rotated item.
            _selectedPaper = CType(Me.cmboPaper.SelectedItem, NovoPaperSize)
        End If

        Me.tboxHeight.Text = CStr(_selectedPaper.Height)
        Me.tboxWidth.Text = CStr(_selectedPaper.Width)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Index 4 is A4 in PaperSizes order. The field is also set directly because setting
        ' SelectedIndex raises no change event when the index is already 4. Both steps run before
        ' MyBase.OnLoad so Load handlers see A4.
        _selectedPaper = CType(Me.cmboPaper.Items(4), NovoPaperSize)
        Me.cmboPaper.SelectedIndex = 4
        MyBase.OnLoad(e)
    End Sub

End Class
