Imports System.Windows.Forms

Partial Public Class PageSetup
    Inherits System.Windows.Forms.Form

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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PageSetup))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmboUnits = New System.Windows.Forms.ComboBox
        Me.cmboRatio = New System.Windows.Forms.ComboBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.radImperial = New System.Windows.Forms.RadioButton
        Me.radMetric = New System.Windows.Forms.RadioButton
        Me.cmboResolution = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 23)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Measurement Units:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(71, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 23)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Scale:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmboUnits
        '
        Me.cmboUnits.Location = New System.Drawing.Point(137, 33)
        Me.cmboUnits.Name = "cmboUnits"
        Me.cmboUnits.Size = New System.Drawing.Size(128, 21)
        Me.cmboUnits.TabIndex = 20
        '
        'cmboRatio
        '
        Me.cmboRatio.Location = New System.Drawing.Point(137, 61)
        Me.cmboRatio.Name = "cmboRatio"
        Me.cmboRatio.Size = New System.Drawing.Size(128, 21)
        Me.cmboRatio.TabIndex = 21
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(55, 132)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 32
        Me.btnOk.Text = "Ok"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(155, 132)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 33
        Me.btnCancel.Text = "Cancel"
        '
        'radImperial
        '
        Me.radImperial.BackColor = System.Drawing.Color.Transparent
        Me.radImperial.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radImperial.Location = New System.Drawing.Point(24, 8)
        Me.radImperial.Name = "radImperial"
        Me.radImperial.Size = New System.Drawing.Size(104, 16)
        Me.radImperial.TabIndex = 34
        Me.radImperial.Text = "Imperial"
        '
        'radMetric
        '
        Me.radMetric.BackColor = System.Drawing.Color.Transparent
        Me.radMetric.Checked = True
        Me.radMetric.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radMetric.Location = New System.Drawing.Point(128, 8)
        Me.radMetric.Name = "radMetric"
        Me.radMetric.Size = New System.Drawing.Size(104, 16)
        Me.radMetric.TabIndex = 35
        Me.radMetric.TabStop = True
        Me.radMetric.Text = "Metric"
        '
        'cmboResolution
        '
        Me.cmboResolution.Location = New System.Drawing.Point(137, 90)
        Me.cmboResolution.Name = "cmboResolution"
        Me.cmboResolution.Size = New System.Drawing.Size(128, 21)
        Me.cmboResolution.TabIndex = 36
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.CausesValidation = False
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(47, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 23)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "Resolution:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PageSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(290, 168)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmboResolution)
        Me.Controls.Add(Me.radMetric)
        Me.Controls.Add(Me.radImperial)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.cmboRatio)
        Me.Controls.Add(Me.cmboUnits)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PageSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Document Properties"
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmboRatio As System.Windows.Forms.ComboBox
    Friend WithEvents radImperial As System.Windows.Forms.RadioButton
    Friend WithEvents radMetric As System.Windows.Forms.RadioButton
    Friend WithEvents cmboUnits As System.Windows.Forms.ComboBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cmboResolution As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
