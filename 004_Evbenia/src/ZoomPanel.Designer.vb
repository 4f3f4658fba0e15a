Partial Class ZoomPanel
    Inherits Evbenia.NovoPanel

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents NPanAndZoomControl1 As Evbenia.ZoomPanelControl
    Friend WithEvents pnlBackGrd As Evbenia.PumpPanel
    Friend WithEvents btnFit100 As Evbenia.PumpButton
    Friend WithEvents btnFitHeight As Evbenia.PumpButton
    Friend WithEvents btnFitWidth As Evbenia.PumpButton
    Friend WithEvents tbarZoom As System.Windows.Forms.TrackBar
    Friend WithEvents btnPlus As Evbenia.PumpButton
    Friend WithEvents btnMinus As Evbenia.PumpButton
    Friend WithEvents pbZoom As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ZoomPanel))
        Me.NPanAndZoomControl1 = New Evbenia.ZoomPanelControl
        Me.pnlBackGrd = New Evbenia.PumpPanel
        Me.pbZoom = New System.Windows.Forms.PictureBox
        Me.btnPlus = New Evbenia.PumpButton
        Me.btnMinus = New Evbenia.PumpButton
        Me.tbarZoom = New System.Windows.Forms.TrackBar
        Me.btnFit100 = New Evbenia.PumpButton
        Me.btnFitHeight = New Evbenia.PumpButton
        Me.btnFitWidth = New Evbenia.PumpButton
        Me.pnlBackGrd.SuspendLayout()
        CType(Me.tbarZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NPanAndZoomControl1
        '
        Me.NPanAndZoomControl1.AccessibleDescription = resources.GetString("NPanAndZoomControl1.AccessibleDescription")
        Me.NPanAndZoomControl1.AccessibleName = resources.GetString("NPanAndZoomControl1.AccessibleName")
        Me.NPanAndZoomControl1.Anchor = CType(resources.GetObject("NPanAndZoomControl1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.NPanAndZoomControl1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.NPanAndZoomControl1.BackgroundImage = CType(resources.GetObject("NPanAndZoomControl1.BackgroundImage"), System.Drawing.Image)
        Me.NPanAndZoomControl1.CausesValidation = False
        Me.NPanAndZoomControl1.Dock = CType(resources.GetObject("NPanAndZoomControl1.Dock"), System.Windows.Forms.DockStyle)
        Me.NPanAndZoomControl1.Enabled = CType(resources.GetObject("NPanAndZoomControl1.Enabled"), Boolean)
        Me.NPanAndZoomControl1.Font = CType(resources.GetObject("NPanAndZoomControl1.Font"), System.Drawing.Font)
        Me.NPanAndZoomControl1.ImeMode = CType(resources.GetObject("NPanAndZoomControl1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.NPanAndZoomControl1.Location = CType(resources.GetObject("NPanAndZoomControl1.Location"), System.Drawing.Point)
        Me.NPanAndZoomControl1.MasterView = Nothing
        Me.NPanAndZoomControl1.Name = "NPanAndZoomControl1"
        Me.NPanAndZoomControl1.RightToLeft = CType(resources.GetObject("NPanAndZoomControl1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.NPanAndZoomControl1.ShowZoomNavigator = False
        Me.NPanAndZoomControl1.Size = CType(resources.GetObject("NPanAndZoomControl1.Size"), System.Drawing.Size)
        Me.NPanAndZoomControl1.TabIndex = CType(resources.GetObject("NPanAndZoomControl1.TabIndex"), Integer)
        Me.NPanAndZoomControl1.Text = resources.GetString("NPanAndZoomControl1.Text")
        Me.NPanAndZoomControl1.Visible = CType(resources.GetObject("NPanAndZoomControl1.Visible"), Boolean)
        '
        'pnlBackGrd
        '
        Me.pnlBackGrd.AccessibleDescription = resources.GetString("pnlBackGrd.AccessibleDescription")
        Me.pnlBackGrd.AccessibleName = resources.GetString("pnlBackGrd.AccessibleName")
        Me.pnlBackGrd.AllowPaint = True
        Me.pnlBackGrd.Anchor = CType(resources.GetObject("pnlBackGrd.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlBackGrd.AutoScroll = CType(resources.GetObject("pnlBackGrd.AutoScroll"), Boolean)
        Me.pnlBackGrd.AutoScrollMargin = CType(resources.GetObject("pnlBackGrd.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlBackGrd.AutoScrollMinSize = CType(resources.GetObject("pnlBackGrd.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlBackGrd.BackColor = System.Drawing.Color.Transparent
        Me.pnlBackGrd.BackgroundImage = CType(resources.GetObject("pnlBackGrd.BackgroundImage"), System.Drawing.Image)
        Me.pnlBackGrd.BorderColor = System.Drawing.Color.Transparent
        Me.pnlBackGrd.Controls.Add(Me.pbZoom)
        Me.pnlBackGrd.Controls.Add(Me.btnPlus)
        Me.pnlBackGrd.Controls.Add(Me.btnMinus)
        Me.pnlBackGrd.Controls.Add(Me.tbarZoom)
        Me.pnlBackGrd.Controls.Add(Me.btnFit100)
        Me.pnlBackGrd.Controls.Add(Me.btnFitHeight)
        Me.pnlBackGrd.Controls.Add(Me.btnFitWidth)
        Me.pnlBackGrd.Controls.Add(Me.NPanAndZoomControl1)
        Me.pnlBackGrd.CornerDiameter = 1
        Me.pnlBackGrd.Dock = CType(resources.GetObject("pnlBackGrd.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlBackGrd.DrawCorners = CType(0, Evbenia.PumpPanel.Corners)
        Me.pnlBackGrd.Enabled = CType(resources.GetObject("pnlBackGrd.Enabled"), Boolean)
        Me.pnlBackGrd.Font = CType(resources.GetObject("pnlBackGrd.Font"), System.Drawing.Font)
        Me.pnlBackGrd.ImeMode = CType(resources.GetObject("pnlBackGrd.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlBackGrd.Location = CType(resources.GetObject("pnlBackGrd.Location"), System.Drawing.Point)
        Me.pnlBackGrd.Name = "pnlBackGrd"
        Me.pnlBackGrd.PanelColor = System.Drawing.Color.WhiteSmoke
        Me.pnlBackGrd.RightToLeft = CType(resources.GetObject("pnlBackGrd.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlBackGrd.Size = CType(resources.GetObject("pnlBackGrd.Size"), System.Drawing.Size)
        Me.pnlBackGrd.TabIndex = CType(resources.GetObject("pnlBackGrd.TabIndex"), Integer)
        Me.pnlBackGrd.Text = resources.GetString("pnlBackGrd.Text")
        Me.pnlBackGrd.Visible = CType(resources.GetObject("pnlBackGrd.Visible"), Boolean)
        '
        'pbZoom
        '
        Me.pbZoom.AccessibleDescription = resources.GetString("pbZoom.AccessibleDescription")
        Me.pbZoom.AccessibleName = resources.GetString("pbZoom.AccessibleName")
        Me.pbZoom.Anchor = CType(resources.GetObject("pbZoom.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pbZoom.BackColor = System.Drawing.Color.Transparent
        Me.pbZoom.BackgroundImage = CType(resources.GetObject("pbZoom.BackgroundImage"), System.Drawing.Image)
        Me.pbZoom.Dock = CType(resources.GetObject("pbZoom.Dock"), System.Windows.Forms.DockStyle)
        Me.pbZoom.Enabled = CType(resources.GetObject("pbZoom.Enabled"), Boolean)
        Me.pbZoom.Font = CType(resources.GetObject("pbZoom.Font"), System.Drawing.Font)
        Me.pbZoom.Image = CType(resources.GetObject("pbZoom.Image"), System.Drawing.Image)
        Me.pbZoom.ImeMode = CType(resources.GetObject("pbZoom.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pbZoom.Location = CType(resources.GetObject("pbZoom.Location"), System.Drawing.Point)
        Me.pbZoom.Name = "pbZoom"
        Me.pbZoom.RightToLeft = CType(resources.GetObject("pbZoom.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pbZoom.Size = CType(resources.GetObject("pbZoom.Size"), System.Drawing.Size)
        Me.pbZoom.SizeMode = CType(resources.GetObject("pbZoom.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
        Me.pbZoom.TabIndex = CType(resources.GetObject("pbZoom.TabIndex"), Integer)
        Me.pbZoom.TabStop = False
        Me.pbZoom.Text = resources.GetString("pbZoom.Text")
        Me.pbZoom.Visible = CType(resources.GetObject("pbZoom.Visible"), Boolean)
        '
        'btnPlus
        '
        Me.btnPlus.AccessibleDescription = resources.GetString("btnPlus.AccessibleDescription")
        Me.btnPlus.AccessibleName = resources.GetString("btnPlus.AccessibleName")
        Me.btnPlus.Anchor = CType(resources.GetObject("btnPlus.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnPlus.AntiAlias = False
        Me.btnPlus.AutoSize = CType(resources.GetObject("btnPlus.AutoSize"), Boolean)
        Me.btnPlus.BackColor = System.Drawing.SystemColors.Control
        Me.btnPlus.BackColor1 = System.Drawing.Color.White
        Me.btnPlus.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnPlus.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnPlus.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnPlus.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnPlus.BackColorHover2 = System.Drawing.Color.White
        Me.btnPlus.BorderColour = System.Drawing.Color.Gray
        Me.btnPlus.BorderWidth = 1
        Me.btnPlus.CornerDiameter = 6
        Me.btnPlus.DisabledAlpha = 80
        Me.btnPlus.Dock = CType(resources.GetObject("btnPlus.Dock"), System.Windows.Forms.DockStyle)
        Me.btnPlus.DrawCorners = CType(Evbenia.PumpButton.Corners.TopLeft Or Evbenia.PumpButton.Corners.TopRight Or Evbenia.PumpButton.Corners.BottomRight Or Evbenia.PumpButton.Corners.BottomLeft, Evbenia.PumpButton.Corners)
        Me.btnPlus.Enabled = CType(resources.GetObject("btnPlus.Enabled"), Boolean)
        Me.btnPlus.Font = CType(resources.GetObject("btnPlus.Font"), System.Drawing.Font)
        Me.btnPlus.FontBold = False
        Me.btnPlus.FontSize = 6.75!
        Me.btnPlus.Image = CType(resources.GetObject("btnPlus.Image"), System.Drawing.Image)
        Me.btnPlus.ImageAlign = CType(resources.GetObject("btnPlus.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnPlus.ImageIndex = CType(resources.GetObject("btnPlus.ImageIndex"), Integer)
        Me.btnPlus.ImagePosition = New System.Drawing.Point(0, 0)
        Me.btnPlus.ImageSize = New System.Drawing.Size(0, 0)
        Me.btnPlus.ImeMode = CType(resources.GetObject("btnPlus.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnPlus.InvertDownImage = True
        Me.btnPlus.Location = CType(resources.GetObject("btnPlus.Location"), System.Drawing.Point)
        Me.btnPlus.Name = "btnPlus"
        Me.btnPlus.RightToLeft = CType(resources.GetObject("btnPlus.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnPlus.Size = CType(resources.GetObject("btnPlus.Size"), System.Drawing.Size)
        Me.btnPlus.TabIndex = CType(resources.GetObject("btnPlus.TabIndex"), Integer)
        Me.btnPlus.Text = resources.GetString("btnPlus.Text")
        Me.btnPlus.TextAlign = CType(resources.GetObject("btnPlus.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnPlus.TextColour = System.Drawing.Color.DimGray
        Me.btnPlus.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnPlus.TextRotation = 0
        Me.btnPlus.Visible = CType(resources.GetObject("btnPlus.Visible"), Boolean)
        '
        'btnMinus
        '
        Me.btnMinus.AccessibleDescription = resources.GetString("btnMinus.AccessibleDescription")
        Me.btnMinus.AccessibleName = resources.GetString("btnMinus.AccessibleName")
        Me.btnMinus.Anchor = CType(resources.GetObject("btnMinus.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnMinus.AntiAlias = False
        Me.btnMinus.AutoSize = CType(resources.GetObject("btnMinus.AutoSize"), Boolean)
        Me.btnMinus.BackColor = System.Drawing.SystemColors.Control
        Me.btnMinus.BackColor1 = System.Drawing.Color.White
        Me.btnMinus.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnMinus.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnMinus.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnMinus.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnMinus.BackColorHover2 = System.Drawing.Color.White
        Me.btnMinus.BorderColour = System.Drawing.Color.Gray
        Me.btnMinus.BorderWidth = 1
        Me.btnMinus.CornerDiameter = 6
        Me.btnMinus.DisabledAlpha = 80
        Me.btnMinus.Dock = CType(resources.GetObject("btnMinus.Dock"), System.Windows.Forms.DockStyle)
        Me.btnMinus.DrawCorners = CType(Evbenia.PumpButton.Corners.TopLeft Or Evbenia.PumpButton.Corners.TopRight Or Evbenia.PumpButton.Corners.BottomRight Or Evbenia.PumpButton.Corners.BottomLeft, Evbenia.PumpButton.Corners)
        Me.btnMinus.Enabled = CType(resources.GetObject("btnMinus.Enabled"), Boolean)
        Me.btnMinus.Font = CType(resources.GetObject("btnMinus.Font"), System.Drawing.Font)
        Me.btnMinus.FontBold = False
        Me.btnMinus.FontSize = 6.75!
        Me.btnMinus.Image = CType(resources.GetObject("btnMinus.Image"), System.Drawing.Image)
        Me.btnMinus.ImageAlign = CType(resources.GetObject("btnMinus.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnMinus.ImageIndex = CType(resources.GetObject("btnMinus.ImageIndex"), Integer)
        Me.btnMinus.ImagePosition = New System.Drawing.Point(0, 0)
        Me.btnMinus.ImageSize = New System.Drawing.Size(0, 0)
        Me.btnMinus.ImeMode = CType(resources.GetObject("btnMinus.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnMinus.InvertDownImage = True
        Me.btnMinus.Location = CType(resources.GetObject("btnMinus.Location"), System.Drawing.Point)
        Me.btnMinus.Name = "btnMinus"
        Me.btnMinus.RightToLeft = CType(resources.GetObject("btnMinus.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnMinus.Size = CType(resources.GetObject("btnMinus.Size"), System.Drawing.Size)
        Me.btnMinus.TabIndex = CType(resources.GetObject("btnMinus.TabIndex"), Integer)
        Me.btnMinus.Text = resources.GetString("btnMinus.Text")
        Me.btnMinus.TextAlign = CType(resources.GetObject("btnMinus.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnMinus.TextColour = System.Drawing.Color.DimGray
        Me.btnMinus.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnMinus.TextRotation = 0
        Me.btnMinus.Visible = CType(resources.GetObject("btnMinus.Visible"), Boolean)
        '
        'tbarZoom
        '
        Me.tbarZoom.AccessibleDescription = resources.GetString("tbarZoom.AccessibleDescription")
        Me.tbarZoom.AccessibleName = resources.GetString("tbarZoom.AccessibleName")
        Me.tbarZoom.Anchor = CType(resources.GetObject("tbarZoom.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.tbarZoom.AutoSize = False
        Me.tbarZoom.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbarZoom.BackgroundImage = CType(resources.GetObject("tbarZoom.BackgroundImage"), System.Drawing.Image)
        Me.tbarZoom.Dock = CType(resources.GetObject("tbarZoom.Dock"), System.Windows.Forms.DockStyle)
        Me.tbarZoom.Enabled = CType(resources.GetObject("tbarZoom.Enabled"), Boolean)
        Me.tbarZoom.Font = CType(resources.GetObject("tbarZoom.Font"), System.Drawing.Font)
        Me.tbarZoom.ImeMode = CType(resources.GetObject("tbarZoom.ImeMode"), System.Windows.Forms.ImeMode)
        Me.tbarZoom.Location = CType(resources.GetObject("tbarZoom.Location"), System.Drawing.Point)
        Me.tbarZoom.Maximum = 160
        Me.tbarZoom.Minimum = 1
        Me.tbarZoom.Name = "tbarZoom"
        Me.tbarZoom.Orientation = CType(resources.GetObject("tbarZoom.Orientation"), System.Windows.Forms.Orientation)
        Me.tbarZoom.RightToLeft = CType(resources.GetObject("tbarZoom.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.tbarZoom.Size = CType(resources.GetObject("tbarZoom.Size"), System.Drawing.Size)
        Me.tbarZoom.TabIndex = CType(resources.GetObject("tbarZoom.TabIndex"), Integer)
        Me.tbarZoom.Text = resources.GetString("tbarZoom.Text")
        Me.tbarZoom.TickStyle = System.Windows.Forms.TickStyle.None
        Me.tbarZoom.Value = 1
        Me.tbarZoom.Visible = CType(resources.GetObject("tbarZoom.Visible"), Boolean)
        '
        'btnFit100
        '
        Me.btnFit100.AccessibleDescription = resources.GetString("btnFit100.AccessibleDescription")
        Me.btnFit100.AccessibleName = resources.GetString("btnFit100.AccessibleName")
        Me.btnFit100.Anchor = CType(resources.GetObject("btnFit100.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnFit100.AntiAlias = False
        Me.btnFit100.AutoSize = CType(resources.GetObject("btnFit100.AutoSize"), Boolean)
        Me.btnFit100.BackColor = System.Drawing.SystemColors.Control
        Me.btnFit100.BackColor1 = System.Drawing.Color.White
        Me.btnFit100.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnFit100.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnFit100.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnFit100.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnFit100.BackColorHover2 = System.Drawing.Color.White
        Me.btnFit100.BorderColour = System.Drawing.Color.Gray
        Me.btnFit100.BorderWidth = 1
        Me.btnFit100.CornerDiameter = 6
        Me.btnFit100.DisabledAlpha = 80
        Me.btnFit100.Dock = CType(resources.GetObject("btnFit100.Dock"), System.Windows.Forms.DockStyle)
        Me.btnFit100.DrawCorners = CType(Evbenia.PumpButton.Corners.TopLeft Or Evbenia.PumpButton.Corners.TopRight Or Evbenia.PumpButton.Corners.BottomRight Or Evbenia.PumpButton.Corners.BottomLeft, Evbenia.PumpButton.Corners)
        Me.btnFit100.Enabled = CType(resources.GetObject("btnFit100.Enabled"), Boolean)
        Me.btnFit100.Font = CType(resources.GetObject("btnFit100.Font"), System.Drawing.Font)
        Me.btnFit100.FontBold = False
        Me.btnFit100.FontSize = 6.75!
        Me.btnFit100.Image = CType(resources.GetObject("btnFit100.Image"), System.Drawing.Image)
        Me.btnFit100.ImageAlign = CType(resources.GetObject("btnFit100.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnFit100.ImageIndex = CType(resources.GetObject("btnFit100.ImageIndex"), Integer)
        Me.btnFit100.ImagePosition = New System.Drawing.Point(0, 0)
        Me.btnFit100.ImageSize = New System.Drawing.Size(0, 0)
        Me.btnFit100.ImeMode = CType(resources.GetObject("btnFit100.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnFit100.InvertDownImage = True
        Me.btnFit100.Location = CType(resources.GetObject("btnFit100.Location"), System.Drawing.Point)
        Me.btnFit100.Name = "btnFit100"
        Me.btnFit100.RightToLeft = CType(resources.GetObject("btnFit100.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnFit100.Size = CType(resources.GetObject("btnFit100.Size"), System.Drawing.Size)
        Me.btnFit100.TabIndex = CType(resources.GetObject("btnFit100.TabIndex"), Integer)
        Me.btnFit100.Text = resources.GetString("btnFit100.Text")
        Me.btnFit100.TextAlign = CType(resources.GetObject("btnFit100.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnFit100.TextColour = System.Drawing.Color.DimGray
        Me.btnFit100.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnFit100.TextRotation = 0
        Me.btnFit100.Visible = CType(resources.GetObject("btnFit100.Visible"), Boolean)
        '
        'btnFitHeight
        '
        Me.btnFitHeight.AccessibleDescription = resources.GetString("btnFitHeight.AccessibleDescription")
        Me.btnFitHeight.AccessibleName = resources.GetString("btnFitHeight.AccessibleName")
        Me.btnFitHeight.Anchor = CType(resources.GetObject("btnFitHeight.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnFitHeight.AntiAlias = False
        Me.btnFitHeight.AutoSize = CType(resources.GetObject("btnFitHeight.AutoSize"), Boolean)
        Me.btnFitHeight.BackColor = System.Drawing.SystemColors.Control
        Me.btnFitHeight.BackColor1 = System.Drawing.Color.White
        Me.btnFitHeight.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnFitHeight.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnFitHeight.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnFitHeight.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnFitHeight.BackColorHover2 = System.Drawing.Color.White
        Me.btnFitHeight.BorderColour = System.Drawing.Color.Gray
        Me.btnFitHeight.BorderWidth = 1
        Me.btnFitHeight.CornerDiameter = 6
        Me.btnFitHeight.DisabledAlpha = 80
        Me.btnFitHeight.Dock = CType(resources.GetObject("btnFitHeight.Dock"), System.Windows.Forms.DockStyle)
        Me.btnFitHeight.DrawCorners = CType(Evbenia.PumpButton.Corners.TopLeft Or Evbenia.PumpButton.Corners.TopRight Or Evbenia.PumpButton.Corners.BottomRight Or Evbenia.PumpButton.Corners.BottomLeft, Evbenia.PumpButton.Corners)
        Me.btnFitHeight.Enabled = CType(resources.GetObject("btnFitHeight.Enabled"), Boolean)
        Me.btnFitHeight.Font = CType(resources.GetObject("btnFitHeight.Font"), System.Drawing.Font)
        Me.btnFitHeight.FontBold = False
        Me.btnFitHeight.FontSize = 6.75!
        Me.btnFitHeight.Image = CType(resources.GetObject("btnFitHeight.Image"), System.Drawing.Image)
        Me.btnFitHeight.ImageAlign = CType(resources.GetObject("btnFitHeight.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnFitHeight.ImageIndex = CType(resources.GetObject("btnFitHeight.ImageIndex"), Integer)
        Me.btnFitHeight.ImagePosition = New System.Drawing.Point(0, 0)
        Me.btnFitHeight.ImageSize = New System.Drawing.Size(0, 0)
        Me.btnFitHeight.ImeMode = CType(resources.GetObject("btnFitHeight.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnFitHeight.InvertDownImage = True
        Me.btnFitHeight.Location = CType(resources.GetObject("btnFitHeight.Location"), System.Drawing.Point)
        Me.btnFitHeight.Name = "btnFitHeight"
        Me.btnFitHeight.RightToLeft = CType(resources.GetObject("btnFitHeight.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnFitHeight.Size = CType(resources.GetObject("btnFitHeight.Size"), System.Drawing.Size)
        Me.btnFitHeight.TabIndex = CType(resources.GetObject("btnFitHeight.TabIndex"), Integer)
        Me.btnFitHeight.Text = resources.GetString("btnFitHeight.Text")
        Me.btnFitHeight.TextAlign = CType(resources.GetObject("btnFitHeight.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnFitHeight.TextColour = System.Drawing.Color.DimGray
        Me.btnFitHeight.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnFitHeight.TextRotation = 0
        Me.btnFitHeight.Visible = CType(resources.GetObject("btnFitHeight.Visible"), Boolean)
        '
        'btnFitWidth
        '
        Me.btnFitWidth.AccessibleDescription = resources.GetString("btnFitWidth.AccessibleDescription")
        Me.btnFitWidth.AccessibleName = resources.GetString("btnFitWidth.AccessibleName")
        Me.btnFitWidth.Anchor = CType(resources.GetObject("btnFitWidth.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnFitWidth.AntiAlias = False
        Me.btnFitWidth.AutoSize = CType(resources.GetObject("btnFitWidth.AutoSize"), Boolean)
        Me.btnFitWidth.BackColor = System.Drawing.SystemColors.Control
        Me.btnFitWidth.BackColor1 = System.Drawing.Color.White
        Me.btnFitWidth.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnFitWidth.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnFitWidth.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnFitWidth.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnFitWidth.BackColorHover2 = System.Drawing.Color.White
        Me.btnFitWidth.BorderColour = System.Drawing.Color.Gray
        Me.btnFitWidth.BorderWidth = 1
        Me.btnFitWidth.CornerDiameter = 6
        Me.btnFitWidth.DisabledAlpha = 80
        Me.btnFitWidth.Dock = CType(resources.GetObject("btnFitWidth.Dock"), System.Windows.Forms.DockStyle)
        Me.btnFitWidth.DrawCorners = CType(Evbenia.PumpButton.Corners.TopLeft Or Evbenia.PumpButton.Corners.TopRight Or Evbenia.PumpButton.Corners.BottomRight Or Evbenia.PumpButton.Corners.BottomLeft, Evbenia.PumpButton.Corners)
        Me.btnFitWidth.Enabled = CType(resources.GetObject("btnFitWidth.Enabled"), Boolean)
        Me.btnFitWidth.Font = CType(resources.GetObject("btnFitWidth.Font"), System.Drawing.Font)
        Me.btnFitWidth.FontBold = False
        Me.btnFitWidth.FontSize = 6.75!
        Me.btnFitWidth.Image = CType(resources.GetObject("btnFitWidth.Image"), System.Drawing.Image)
        Me.btnFitWidth.ImageAlign = CType(resources.GetObject("btnFitWidth.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnFitWidth.ImageIndex = CType(resources.GetObject("btnFitWidth.ImageIndex"), Integer)
        Me.btnFitWidth.ImagePosition = New System.Drawing.Point(0, 0)
        Me.btnFitWidth.ImageSize = New System.Drawing.Size(0, 0)
        Me.btnFitWidth.ImeMode = CType(resources.GetObject("btnFitWidth.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnFitWidth.InvertDownImage = True
        Me.btnFitWidth.Location = CType(resources.GetObject("btnFitWidth.Location"), System.Drawing.Point)
        Me.btnFitWidth.Name = "btnFitWidth"
        Me.btnFitWidth.RightToLeft = CType(resources.GetObject("btnFitWidth.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnFitWidth.Size = CType(resources.GetObject("btnFitWidth.Size"), System.Drawing.Size)
        Me.btnFitWidth.TabIndex = CType(resources.GetObject("btnFitWidth.TabIndex"), Integer)
        Me.btnFitWidth.Text = resources.GetString("btnFitWidth.Text")
        Me.btnFitWidth.TextAlign = CType(resources.GetObject("btnFitWidth.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnFitWidth.TextColour = System.Drawing.Color.DimGray
        Me.btnFitWidth.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnFitWidth.TextRotation = 0
        Me.btnFitWidth.Visible = CType(resources.GetObject("btnFitWidth.Visible"), Boolean)
        '
        'ZoomPanel
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.Controls.Add(Me.pnlBackGrd)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.Name = "ZoomPanel"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Size = CType(resources.GetObject("$this.Size"), System.Drawing.Size)
        Me.pnlBackGrd.ResumeLayout(False)
        CType(Me.tbarZoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
