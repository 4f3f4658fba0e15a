Partial Class frmDistanceScale

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents lbLength As System.Windows.Forms.Label
    Friend WithEvents tbDistance As System.Windows.Forms.TextBox
    Friend WithEvents cmboUnits As System.Windows.Forms.ComboBox
    Friend WithEvents radImperial As System.Windows.Forms.RadioButton
    Friend WithEvents radMetric As System.Windows.Forms.RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDistanceScale))
        Me.lbLength = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tbDistance = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmboUnits = New System.Windows.Forms.ComboBox
        Me.radImperial = New System.Windows.Forms.RadioButton
        Me.radMetric = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'lbLength
        '
        Me.lbLength.BackColor = System.Drawing.Color.Transparent
        Me.lbLength.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbLength.Location = New System.Drawing.Point(152, 40)
        Me.lbLength.Name = "lbLength"
        Me.lbLength.TabIndex = 0
        Me.lbLength.Text = "0.0"
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(153, 117)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'tbDistance
        '
        Me.tbDistance.Location = New System.Drawing.Point(88, 68)
        Me.tbDistance.Name = "tbDistance"
        Me.tbDistance.Size = New System.Drawing.Size(72, 20)
        Me.tbDistance.TabIndex = 2
        Me.tbDistance.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(25, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(127, 17)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Line Length On Page:"
        '
        'btnOk
        '
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.Location = New System.Drawing.Point(47, 116)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "Ok"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(25, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 17)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Distance:"
        '
        'cmboUnits
        '
        Me.cmboUnits.Location = New System.Drawing.Point(168, 68)
        Me.cmboUnits.Name = "cmboUnits"
        Me.cmboUnits.Size = New System.Drawing.Size(88, 21)
        Me.cmboUnits.TabIndex = 7
        '
        'radImperial
        '
        Me.radImperial.BackColor = System.Drawing.Color.Transparent
        Me.radImperial.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radImperial.Location = New System.Drawing.Point(25, 13)
        Me.radImperial.Name = "radImperial"
        Me.radImperial.Size = New System.Drawing.Size(104, 16)
        Me.radImperial.TabIndex = 12
        Me.radImperial.Text = "Imperial"
        '
        'radMetric
        '
        Me.radMetric.BackColor = System.Drawing.Color.Transparent
        Me.radMetric.Checked = True
        Me.radMetric.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radMetric.Location = New System.Drawing.Point(112, 13)
        Me.radMetric.Name = "radMetric"
        Me.radMetric.Size = New System.Drawing.Size(104, 16)
        Me.radMetric.TabIndex = 13
        Me.radMetric.TabStop = True
        Me.radMetric.Text = "Metric"
        '
        'frmDistanceScale
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(272, 152)
        Me.Controls.Add(Me.radMetric)
        Me.Controls.Add(Me.radImperial)
        Me.Controls.Add(Me.cmboUnits)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbDistance)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lbLength)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDistanceScale"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
