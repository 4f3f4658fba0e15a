<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportPageSetupUS
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmboRatio As System.Windows.Forms.ComboBox
    Friend WithEvents tboxWidth As System.Windows.Forms.TextBox
    Friend WithEvents tboxHeight As System.Windows.Forms.TextBox
    Friend WithEvents radImperial As System.Windows.Forms.RadioButton
    Friend WithEvents radMetric As System.Windows.Forms.RadioButton
    Friend WithEvents cmboUnits As System.Windows.Forms.ComboBox
    Friend WithEvents cmboResolution As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmboUnits = New System.Windows.Forms.ComboBox
        Me.cmboRatio = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tboxWidth = New System.Windows.Forms.TextBox
        Me.tboxHeight = New System.Windows.Forms.TextBox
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
        Me.Label1.Location = New System.Drawing.Point(9, 40)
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
        Me.Label2.Location = New System.Drawing.Point(73, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 23)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Scale:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmboUnits
        '
        Me.cmboUnits.Location = New System.Drawing.Point(137, 40)
        Me.cmboUnits.Name = "cmboUnits"
        Me.cmboUnits.Size = New System.Drawing.Size(128, 21)
        Me.cmboUnits.TabIndex = 20
        '
        'cmboRatio
        '
        Me.cmboRatio.Location = New System.Drawing.Point(137, 64)
        Me.cmboRatio.Name = "cmboRatio"
        Me.cmboRatio.Size = New System.Drawing.Size(128, 21)
        Me.cmboRatio.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(280, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 23)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Width:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(280, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 23)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Height:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Visible = False
        '
        'tboxWidth
        '
        Me.tboxWidth.Enabled = False
        Me.tboxWidth.Location = New System.Drawing.Point(344, 64)
        Me.tboxWidth.Name = "tboxWidth"
        Me.tboxWidth.Size = New System.Drawing.Size(40, 20)
        Me.tboxWidth.TabIndex = 27
        Me.tboxWidth.Text = "210"
        Me.tboxWidth.Visible = False
        '
        'tboxHeight
        '
        Me.tboxHeight.Enabled = False
        Me.tboxHeight.Location = New System.Drawing.Point(344, 40)
        Me.tboxHeight.Name = "tboxHeight"
        Me.tboxHeight.Size = New System.Drawing.Size(40, 20)
        Me.tboxHeight.TabIndex = 26
        Me.tboxHeight.Text = "295"
        Me.tboxHeight.Visible = False
        '
        'radImperial
        '
        Me.radImperial.BackColor = System.Drawing.Color.Transparent
        Me.radImperial.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radImperial.Location = New System.Drawing.Point(83, 16)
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
        Me.radMetric.Location = New System.Drawing.Point(187, 16)
        Me.radMetric.Name = "radMetric"
        Me.radMetric.Size = New System.Drawing.Size(104, 16)
        Me.radMetric.TabIndex = 35
        Me.radMetric.TabStop = True
        Me.radMetric.Text = "Metric"
        '
        'cmboResolution
        '
        Me.cmboResolution.Location = New System.Drawing.Point(137, 88)
        Me.cmboResolution.Name = "cmboResolution"
        Me.cmboResolution.Size = New System.Drawing.Size(128, 21)
        Me.cmboResolution.TabIndex = 36
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.CausesValidation = False
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(49, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 23)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "Resolution:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImportPageSetupUS
        '
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmboResolution)
        Me.Controls.Add(Me.radMetric)
        Me.Controls.Add(Me.tboxWidth)
        Me.Controls.Add(Me.tboxHeight)
        Me.Controls.Add(Me.radImperial)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmboRatio)
        Me.Controls.Add(Me.cmboUnits)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ImportPageSetupUS"
        Me.Size = New System.Drawing.Size(458, 120)
        Me.ResumeLayout(False)

    End Sub

End Class
