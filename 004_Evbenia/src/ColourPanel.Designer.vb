<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ColourPanel
    Inherits Evbenia.NovoPanel

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnBorder = New System.Windows.Forms.Panel
        Me.btnFill = New System.Windows.Forms.Panel
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.nmrRed = New System.Windows.Forms.NumericUpDown
        Me.nmrGreen = New System.Windows.Forms.NumericUpDown
        Me.nmrBlue = New System.Windows.Forms.NumericUpDown
        Me.nmrAlpha = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.clrPicker = New Evbenia.ColorPalette
        Me.btn50Fill = New PumpButton
        Me.btnNoFill = New PumpButton
        Me.btnNoBorder = New PumpButton
        Me.Button1 = New PumpButton
        CType(Me.nmrRed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmrGreen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmrBlue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmrAlpha, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.clrPicker.SuspendLayout()
        Me.SuspendLayout()
        'btnBorder
        Me.btnBorder.BackColor = System.Drawing.SystemColors.ControlText
        Me.btnBorder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnBorder.Location = New System.Drawing.Point(156, 40)
        Me.btnBorder.Name = "btnBorder"
        Me.btnBorder.Size = New System.Drawing.Size(72, 54)
        Me.btnBorder.TabIndex = 0
        'btnFill
        Me.btnFill.BackColor = System.Drawing.Color.White
        Me.btnFill.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnFill.Location = New System.Drawing.Point(168, 49)
        Me.btnFill.Name = "btnFill"
        Me.btnFill.Size = New System.Drawing.Size(48, 36)
        Me.btnFill.TabIndex = 1
        'nmrRed
        Me.nmrRed.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nmrRed.Location = New System.Drawing.Point(59, 5)
        Me.nmrRed.Name = "nmrRed"
        Me.nmrRed.Size = New System.Drawing.Size(64, 21)
        Me.nmrRed.TabIndex = 3
        'nmrGreen
        Me.nmrGreen.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nmrGreen.Location = New System.Drawing.Point(59, 28)
        Me.nmrGreen.Name = "nmrGreen"
        Me.nmrGreen.Size = New System.Drawing.Size(64, 21)
        Me.nmrGreen.TabIndex = 4
        'nmrBlue
        Me.nmrBlue.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nmrBlue.Location = New System.Drawing.Point(59, 51)
        Me.nmrBlue.Name = "nmrBlue"
        Me.nmrBlue.Size = New System.Drawing.Size(64, 21)
        Me.nmrBlue.TabIndex = 5
        'nmrAlpha
        Me.nmrAlpha.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nmrAlpha.Location = New System.Drawing.Point(59, 74)
        Me.nmrAlpha.Name = "nmrAlpha"
        Me.nmrAlpha.Size = New System.Drawing.Size(64, 21)
        Me.nmrAlpha.TabIndex = 6
        'Label1
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Red"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label2
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Green"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label3
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Blue"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label4
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 74)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Alpha"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Panel1
        Me.Panel1.Controls.Add(Me.nmrRed)
        Me.Panel1.Controls.Add(Me.nmrAlpha)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.nmrBlue)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.nmrGreen)
        Me.Panel1.Location = New System.Drawing.Point(8, 97)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(128, 100)
        Me.Panel1.TabIndex = 11
        'clrPicker
        Me.clrPicker.AllowPaint = True
        Me.clrPicker.BackColor = System.Drawing.Color.Transparent
        Me.clrPicker.BorderColor = System.Drawing.Color.Transparent
        Me.clrPicker.Controls.Add(Me.btn50Fill)
        Me.clrPicker.Controls.Add(Me.btnNoFill)
        Me.clrPicker.Controls.Add(Me.btnNoBorder)
        Me.clrPicker.Controls.Add(Me.Button1)
        Me.clrPicker.Controls.Add(Me.Panel1)
        Me.clrPicker.Controls.Add(Me.btnFill)
        Me.clrPicker.Controls.Add(Me.btnBorder)
        Me.clrPicker.CornerDiameter = 1
        Me.clrPicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clrPicker.DrawCorners = 0
        Me.clrPicker.Location = New System.Drawing.Point(0, 0)
        Me.clrPicker.Name = "clrPicker"
        Me.clrPicker.PanelColor = System.Drawing.Color.Transparent
        Me.clrPicker.Size = New System.Drawing.Size(240, 208)
        Me.clrPicker.TabIndex = 12
        'btn50Fill
        Me.btn50Fill.AntiAlias = False
        Me.btn50Fill.BackColor = System.Drawing.SystemColors.Control
        Me.btn50Fill.BackColor1 = System.Drawing.Color.White
        Me.btn50Fill.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btn50Fill.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btn50Fill.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btn50Fill.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btn50Fill.BackColorHover2 = System.Drawing.Color.White
        Me.btn50Fill.BorderColour = System.Drawing.Color.Gray
        Me.btn50Fill.BorderWidth = 1
        Me.btn50Fill.CornerDiameter = 6
        Me.btn50Fill.DisabledAlpha = 80
        Me.btn50Fill.DrawCorners = 15
        Me.btn50Fill.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btn50Fill.FontBold = False
        Me.btn50Fill.FontSize = 6.75!
        Me.btn50Fill.Image = Nothing
        Me.btn50Fill.ImagePosition = New System.Drawing.Point(0, 0)
        Me.btn50Fill.ImageSize = New System.Drawing.Size(0, 0)
        Me.btn50Fill.InvertDownImage = True
        Me.btn50Fill.Location = New System.Drawing.Point(152, 162)
        Me.btn50Fill.Name = "btn50Fill"
        Me.btn50Fill.Size = New System.Drawing.Size(80, 24)
        Me.btn50Fill.TabIndex = 43
        Me.btn50Fill.Text = "50% Fill"
        Me.btn50Fill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn50Fill.TextColour = System.Drawing.Color.DimGray
        Me.btn50Fill.TextPosition = New System.Drawing.Point(0, 0)
        Me.btn50Fill.TextRotation = 0
        'btnNoFill
        Me.btnNoFill.AntiAlias = False
        Me.btnNoFill.BackColor = System.Drawing.SystemColors.Control
        Me.btnNoFill.BackColor1 = System.Drawing.Color.White
        Me.btnNoFill.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnNoFill.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnNoFill.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnNoFill.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnNoFill.BackColorHover2 = System.Drawing.Color.White
        Me.btnNoFill.BorderColour = System.Drawing.Color.Gray
        Me.btnNoFill.BorderWidth = 1
        Me.btnNoFill.CornerDiameter = 6
        Me.btnNoFill.DisabledAlpha = 80
        Me.btnNoFill.DrawCorners = 15
        Me.btnNoFill.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnNoFill.FontBold = False
        Me.btnNoFill.FontSize = 6.75!
        Me.btnNoFill.Image = Nothing
        Me.btnNoFill.ImagePosition = New System.Drawing.Point(0, 0)
        Me.btnNoFill.ImageSize = New System.Drawing.Size(0, 0)
        Me.btnNoFill.InvertDownImage = True
        Me.btnNoFill.Location = New System.Drawing.Point(152, 130)
        Me.btnNoFill.Name = "btnNoFill"
        Me.btnNoFill.Size = New System.Drawing.Size(80, 24)
        Me.btnNoFill.TabIndex = 42
        Me.btnNoFill.Text = "No Fill"
        Me.btnNoFill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNoFill.TextColour = System.Drawing.Color.DimGray
        Me.btnNoFill.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnNoFill.TextRotation = 0
        'btnNoBorder
        Me.btnNoBorder.AntiAlias = False
        Me.btnNoBorder.BackColor = System.Drawing.SystemColors.Control
        Me.btnNoBorder.BackColor1 = System.Drawing.Color.White
        Me.btnNoBorder.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnNoBorder.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnNoBorder.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnNoBorder.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnNoBorder.BackColorHover2 = System.Drawing.Color.White
        Me.btnNoBorder.BorderColour = System.Drawing.Color.Gray
        Me.btnNoBorder.BorderWidth = 1
        Me.btnNoBorder.CornerDiameter = 6
        Me.btnNoBorder.DisabledAlpha = 80
        Me.btnNoBorder.DrawCorners = 15
        Me.btnNoBorder.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnNoBorder.FontBold = False
        Me.btnNoBorder.FontSize = 6.75!
        Me.btnNoBorder.Image = Nothing
        Me.btnNoBorder.ImagePosition = New System.Drawing.Point(0, 0)
        Me.btnNoBorder.ImageSize = New System.Drawing.Size(0, 0)
        Me.btnNoBorder.InvertDownImage = True
        Me.btnNoBorder.Location = New System.Drawing.Point(152, 98)
        Me.btnNoBorder.Name = "btnNoBorder"
        Me.btnNoBorder.Size = New System.Drawing.Size(80, 24)
        Me.btnNoBorder.TabIndex = 41
        Me.btnNoBorder.Text = "No Border"
        Me.btnNoBorder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNoBorder.TextColour = System.Drawing.Color.DimGray
        Me.btnNoBorder.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnNoBorder.TextRotation = 0
        'Button1
        Me.Button1.AntiAlias = False
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.BackColor1 = System.Drawing.Color.White
        Me.Button1.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.Button1.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.Button1.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.Button1.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.Button1.BackColorHover2 = System.Drawing.Color.White
        Me.Button1.BorderColour = System.Drawing.Color.Gray
        Me.Button1.BorderWidth = 1
        Me.Button1.CornerDiameter = 6
        Me.Button1.DisabledAlpha = 80
        Me.Button1.DrawCorners = 15
        Me.Button1.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.Button1.FontBold = False
        Me.Button1.FontSize = 6.75!
        Me.Button1.Image = Nothing
        Me.Button1.ImagePosition = New System.Drawing.Point(0, 0)
        Me.Button1.ImageSize = New System.Drawing.Size(0, 0)
        Me.Button1.InvertDownImage = True
        Me.Button1.Location = New System.Drawing.Point(152, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 40
        Me.Button1.Text = "More ..."
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button1.TextColour = System.Drawing.Color.DimGray
        Me.Button1.TextPosition = New System.Drawing.Point(0, 0)
        Me.Button1.TextRotation = 0
        'ColourPanel
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Controls.Add(Me.clrPicker)
        Me.Name = "ColourPanel"
        Me.Size = New System.Drawing.Size(240, 208)
        CType(Me.nmrRed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmrGreen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmrBlue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmrAlpha, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.clrPicker.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents btnBorder As System.Windows.Forms.Panel
    Friend WithEvents btnFill As System.Windows.Forms.Panel
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents nmrRed As System.Windows.Forms.NumericUpDown
    Friend WithEvents nmrGreen As System.Windows.Forms.NumericUpDown
    Friend WithEvents nmrBlue As System.Windows.Forms.NumericUpDown
    Friend WithEvents nmrAlpha As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents clrPicker As Evbenia.ColorPalette
    Friend WithEvents btn50Fill As PumpButton
    Friend WithEvents btnNoFill As PumpButton
    Friend WithEvents btnNoBorder As PumpButton
    Friend WithEvents Button1 As PumpButton
End Class
