''' <summary>
''' Open dialog with an extension control below the file name (the import page setup): a path
''' box, Browse (a file dialog with Filter), the extension, OK and Cancel. OK needs an existing
''' file.
''' </summary>
Public Class CustomFileOpen
    Inherits Form

    ''' <summary>
    ''' The filter is empty until Filter is set, and it is passed as it stands to the Browse dialog.
    ''' </summary>
    Private _filter As String = ""
    Private _extension As Control
    Private WithEvents txtFile As New TextBox
    Private WithEvents btnBrowse As New Button
    Private WithEvents btnOK As New Button
    Private btnCancel As New Button

    Public Sub New()
        MyBase.New()
        Me.Text = "Open"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(470, 80)

        txtFile.SetBounds(8, 12, 370, 21)
        btnBrowse.SetBounds(386, 11, 76, 23)
        btnBrowse.Text = "Browse..."
        btnOK.SetBounds(306, 48, 76, 23)
        btnOK.Text = "OK"
        btnCancel.SetBounds(386, 48, 76, 23)
        btnCancel.Text = "Cancel"
        ' Cancel closes the form with no check. OK has no DialogResult of its own, so the form
        ' stays open until btnOK_Click sets one.
        btnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {txtFile, btnBrowse, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>Filter of the Browse dialog, e.g. "PDF Files|*.pdf".</summary>
    Public Property Filter() As String
        Get
            Return _filter
        End Get
        Set(ByVal Value As String)
            _filter = Value
        End Set
    End Property

    ''' <summary>The control shown under the file name (ImportPageSetupUS).</summary>
    Public Property ExtendedControl() As Control
        Get
            Return _extension
        End Get
        Set(ByVal Value As Control)
            ' The old extension is taken off the form before the new one is stored, so only one
            ' extension is on the form at a time.
            If _extension IsNot Nothing Then Me.Controls.Remove(_extension)
            _extension = Value
            If _extension IsNot Nothing Then
                ' The extension sits below the path row. The form grows by the extension's height
                ' and widens only beyond 470: a 500x120 extension gives a client area of 500x200,
                ' with the buttons at 168.
                _extension.Location = New Point(0, 40)
                Me.Controls.Add(_extension)
                Me.ClientSize = New Size(Math.Max(470, _extension.Width), 80 + _extension.Height)
            Else
                Me.ClientSize = New Size(470, 80)
            End If
            ' The buttons stay 32 pixels above the bottom, below any extension. Without an
            ' extension this gives 48, the same as in the constructor.
            btnOK.Top = Me.ClientSize.Height - 32
            btnCancel.Top = btnOK.Top
        End Set
    End Property

    ''' <summary>The chosen file.</summary>
    Public Property FileName() As String
        Get
            Return txtFile.Text
        End Get
        Set(ByVal Value As String)
            txtFile.Text = Value
        End Set
    End Property

    ''' <summary>The extension's drawing ratio.</summary>
    Public ReadOnly Property Ratio() As Single
        Get
            ' The member is reached late bound through CObj, so PageRatio is looked up on the
            ' extension at run time.
            Return CObj(_extension).PageRatio
        End Get
    End Property

    ''' <summary>The extension's units.</summary>
    Public ReadOnly Property MeasurementUnit() As NovoMeasurementUnit
        Get
            Return New NovoMeasurementUnit(CObj(_extension).PageUnits)
        End Get
    End Property

    ''' <summary>The extension's resolution in dpi.</summary>
    Public ReadOnly Property Resolution() As Integer
        Get
            Return CObj(_extension).PageResolution
        End Get
    End Property

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Using dlg As New OpenFileDialog
            dlg.Filter = _filter
            dlg.FileName = txtFile.Text
            ' The dialog opens on the typed path, and the text box changes only when the dialog
            ' returns OK.
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = dlg.FileName
        End Using
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Setting DialogResult closes the modal form. When the file is missing the form stays open
        ' so another path can be entered.
        If System.IO.File.Exists(txtFile.Text) Then
            Me.DialogResult = DialogResult.OK
        Else
            MessageBox.Show(Me, "Please choose an existing file.", Me.Text)
        End If
    End Sub

End Class
