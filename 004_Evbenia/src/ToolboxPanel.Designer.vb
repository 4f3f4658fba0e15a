Partial Class ToolboxPanel
    Inherits NovoPanel

    'ToolboxPanel overrides dispose to clean up the component list.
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
    Friend WithEvents btnRegularPolyTool As NovoToolButton
    Friend WithEvents btnCloudTool As NovoToolButton
    Friend WithEvents btnArcTool As NovoToolButton
    Friend WithEvents btnEllipseTool As NovoToolButton
    Friend WithEvents btnSelectTool As NovoToolButton
    Friend WithEvents btnRectTool As NovoToolButton
    Friend WithEvents btnLineTool As NovoToolButton
    Friend WithEvents btnBezierTool As NovoToolButton
    Friend WithEvents btnPolylineTool As NovoToolButton
    Friend WithEvents pnlBackgrd As PumpPanel
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents btnIPolygonTool As NovoToolButton
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents btnEraser As NovoToolButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnCrop As NovoToolButton
    Friend WithEvents btnBGMarquee As NovoToolButton
    Friend WithEvents btnSegCloud As NovoToolButton
    Friend WithEvents btnPictureboxTool As NovoToolButton
    Friend WithEvents btnAngleTool As NovoToolButton
    Friend WithEvents btnDistanceTool As NovoToolButton
    Friend WithEvents btnScaleTool As NovoToolButton
    Friend WithEvents btnArrowTool As NovoToolButton
    Friend WithEvents btnPCurve As NovoToolButton
    Friend WithEvents btnPanTool As NovoToolButton
    Friend WithEvents btnTextBox As NovoToolButton
    Friend WithEvents btnTable As NovoToolButton
    Friend WithEvents btnPipe As NovoToolButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ToolboxPanel))
        Me.btnLineTool = New Evbenia.NovoToolButton
        Me.btnRectTool = New Evbenia.NovoToolButton
        Me.btnSelectTool = New Evbenia.NovoToolButton
        Me.btnEllipseTool = New Evbenia.NovoToolButton
        Me.btnCloudTool = New Evbenia.NovoToolButton
        Me.btnRegularPolyTool = New Evbenia.NovoToolButton
        Me.btnArrowTool = New Evbenia.NovoToolButton
        Me.btnArcTool = New Evbenia.NovoToolButton
        Me.btnBezierTool = New Evbenia.NovoToolButton
        Me.btnPolylineTool = New Evbenia.NovoToolButton
        Me.btnIPolygonTool = New Evbenia.NovoToolButton
        Me.btnPictureboxTool = New Evbenia.NovoToolButton
        Me.btnPCurve = New Evbenia.NovoToolButton
        Me.btnPipe = New Evbenia.NovoToolButton
        Me.btnTable = New Evbenia.NovoToolButton
        Me.btnTextBox = New Evbenia.NovoToolButton
        Me.btnAngleTool = New Evbenia.NovoToolButton
        Me.btnDistanceTool = New Evbenia.NovoToolButton
        Me.btnScaleTool = New Evbenia.NovoToolButton
        Me.btnPanTool = New Evbenia.NovoToolButton
        Me.btnSegCloud = New Evbenia.NovoToolButton
        Me.btnBGMarquee = New Evbenia.NovoToolButton
        Me.pnlBackgrd = New Evbenia.PumpPanel
        Me.btnCrop = New Evbenia.NovoToolButton
        Me.btnEraser = New Evbenia.NovoToolButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.pnlBackgrd.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnLineTool
        '
        Me.btnLineTool.AntiAlias = False
        Me.btnLineTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnLineTool.BackColor1 = System.Drawing.Color.White
        Me.btnLineTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnLineTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnLineTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnLineTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnLineTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnLineTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnLineTool.BorderWidth = 1
        Me.btnLineTool.CornerDiameter = 0
        Me.btnLineTool.DisabledAlpha = 80
        Me.btnLineTool.DrawCorners = 0
        Me.btnLineTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnLineTool.FontBold = False
        Me.btnLineTool.FontSize = 6.75!
        Me.btnLineTool.Image = CType(resources.GetObject("btnLineTool.Image"), System.Drawing.Image)
        Me.btnLineTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnLineTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnLineTool.InvertDownImage = False
        Me.btnLineTool.IsCurrent = False
        Me.btnLineTool.Location = New System.Drawing.Point(3, 37)
        Me.btnLineTool.Name = "btnLineTool"
        Me.btnLineTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpLINE
        Me.btnLineTool.Size = New System.Drawing.Size(32, 32)
        Me.btnLineTool.TabIndex = 0
        Me.btnLineTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLineTool.TextColour = System.Drawing.Color.DimGray
        Me.btnLineTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnLineTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnLineTool, "Line Tool")
        '
        'btnRectTool
        '
        Me.btnRectTool.AntiAlias = False
        Me.btnRectTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnRectTool.BackColor1 = System.Drawing.Color.White
        Me.btnRectTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnRectTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnRectTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnRectTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnRectTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnRectTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnRectTool.BorderWidth = 1
        Me.btnRectTool.CornerDiameter = 0
        Me.btnRectTool.DisabledAlpha = 80
        Me.btnRectTool.DrawCorners = 0
        Me.btnRectTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnRectTool.FontBold = False
        Me.btnRectTool.FontSize = 6.75!
        Me.btnRectTool.Image = CType(resources.GetObject("btnRectTool.Image"), System.Drawing.Image)
        Me.btnRectTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnRectTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnRectTool.InvertDownImage = False
        Me.btnRectTool.IsCurrent = False
        Me.btnRectTool.Location = New System.Drawing.Point(35, 4)
        Me.btnRectTool.Name = "btnRectTool"
        Me.btnRectTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpRECTANGLE
        Me.btnRectTool.Size = New System.Drawing.Size(32, 32)
        Me.btnRectTool.TabIndex = 1
        Me.btnRectTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRectTool.TextColour = System.Drawing.Color.DimGray
        Me.btnRectTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnRectTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnRectTool, "Rectangle Tool")
        '
        'btnSelectTool
        '
        Me.btnSelectTool.AntiAlias = False
        Me.btnSelectTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelectTool.BackColor1 = System.Drawing.Color.White
        Me.btnSelectTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnSelectTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnSelectTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnSelectTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnSelectTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnSelectTool.BorderColour = System.Drawing.Color.Black
        Me.btnSelectTool.BorderWidth = 1
        Me.btnSelectTool.CornerDiameter = 0
        Me.btnSelectTool.DisabledAlpha = 80
        Me.btnSelectTool.DrawCorners = 0
        Me.btnSelectTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnSelectTool.FontBold = False
        Me.btnSelectTool.FontSize = 6.75!
        Me.btnSelectTool.Image = CType(resources.GetObject("btnSelectTool.Image"), System.Drawing.Image)
        Me.btnSelectTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnSelectTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnSelectTool.InvertDownImage = False
        Me.btnSelectTool.IsCurrent = True
        Me.btnSelectTool.Location = New System.Drawing.Point(3, 4)
        Me.btnSelectTool.Name = "btnSelectTool"
        Me.btnSelectTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpSELECT
        Me.btnSelectTool.Size = New System.Drawing.Size(32, 32)
        Me.btnSelectTool.TabIndex = 2
        Me.btnSelectTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSelectTool.TextColour = System.Drawing.Color.DimGray
        Me.btnSelectTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnSelectTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnSelectTool, "Select Tool")
        '
        'btnEllipseTool
        '
        Me.btnEllipseTool.AntiAlias = False
        Me.btnEllipseTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnEllipseTool.BackColor1 = System.Drawing.Color.White
        Me.btnEllipseTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnEllipseTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnEllipseTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnEllipseTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnEllipseTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnEllipseTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnEllipseTool.BorderWidth = 1
        Me.btnEllipseTool.CornerDiameter = 0
        Me.btnEllipseTool.DisabledAlpha = 80
        Me.btnEllipseTool.DrawCorners = 0
        Me.btnEllipseTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnEllipseTool.FontBold = False
        Me.btnEllipseTool.FontSize = 6.75!
        Me.btnEllipseTool.Image = CType(resources.GetObject("btnEllipseTool.Image"), System.Drawing.Image)
        Me.btnEllipseTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnEllipseTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnEllipseTool.InvertDownImage = False
        Me.btnEllipseTool.IsCurrent = False
        Me.btnEllipseTool.Location = New System.Drawing.Point(35, 37)
        Me.btnEllipseTool.Name = "btnEllipseTool"
        Me.btnEllipseTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpELLIPSE
        Me.btnEllipseTool.Size = New System.Drawing.Size(32, 32)
        Me.btnEllipseTool.TabIndex = 3
        Me.btnEllipseTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnEllipseTool.TextColour = System.Drawing.Color.DimGray
        Me.btnEllipseTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnEllipseTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnEllipseTool, "Ellipse Tool")
        '
        'btnCloudTool
        '
        Me.btnCloudTool.AntiAlias = False
        Me.btnCloudTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnCloudTool.BackColor1 = System.Drawing.Color.White
        Me.btnCloudTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnCloudTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnCloudTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnCloudTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnCloudTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnCloudTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnCloudTool.BorderWidth = 1
        Me.btnCloudTool.CornerDiameter = 0
        Me.btnCloudTool.DisabledAlpha = 80
        Me.btnCloudTool.DrawCorners = 0
        Me.btnCloudTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnCloudTool.FontBold = False
        Me.btnCloudTool.FontSize = 6.75!
        Me.btnCloudTool.Image = CType(resources.GetObject("btnCloudTool.Image"), System.Drawing.Image)
        Me.btnCloudTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnCloudTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnCloudTool.InvertDownImage = False
        Me.btnCloudTool.IsCurrent = False
        Me.btnCloudTool.Location = New System.Drawing.Point(3, 70)
        Me.btnCloudTool.Name = "btnCloudTool"
        Me.btnCloudTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpCLOUD
        Me.btnCloudTool.Size = New System.Drawing.Size(32, 32)
        Me.btnCloudTool.TabIndex = 4
        Me.btnCloudTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCloudTool.TextColour = System.Drawing.Color.DimGray
        Me.btnCloudTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnCloudTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnCloudTool, "Cloud Tool")
        '
        'btnRegularPolyTool
        '
        Me.btnRegularPolyTool.AntiAlias = False
        Me.btnRegularPolyTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnRegularPolyTool.BackColor1 = System.Drawing.Color.White
        Me.btnRegularPolyTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnRegularPolyTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnRegularPolyTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnRegularPolyTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnRegularPolyTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnRegularPolyTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnRegularPolyTool.BorderWidth = 1
        Me.btnRegularPolyTool.CornerDiameter = 0
        Me.btnRegularPolyTool.DisabledAlpha = 80
        Me.btnRegularPolyTool.DrawCorners = 0
        Me.btnRegularPolyTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnRegularPolyTool.FontBold = False
        Me.btnRegularPolyTool.FontSize = 6.75!
        Me.btnRegularPolyTool.Image = CType(resources.GetObject("btnRegularPolyTool.Image"), System.Drawing.Image)
        Me.btnRegularPolyTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnRegularPolyTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnRegularPolyTool.InvertDownImage = False
        Me.btnRegularPolyTool.IsCurrent = False
        Me.btnRegularPolyTool.Location = New System.Drawing.Point(35, 70)
        Me.btnRegularPolyTool.Name = "btnRegularPolyTool"
        Me.btnRegularPolyTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpRPOLYGON
        Me.btnRegularPolyTool.Size = New System.Drawing.Size(32, 32)
        Me.btnRegularPolyTool.TabIndex = 5
        Me.btnRegularPolyTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRegularPolyTool.TextColour = System.Drawing.Color.DimGray
        Me.btnRegularPolyTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnRegularPolyTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnRegularPolyTool, "Polygon Tool")
        '
        'btnArrowTool
        '
        Me.btnArrowTool.AntiAlias = False
        Me.btnArrowTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnArrowTool.BackColor1 = System.Drawing.Color.White
        Me.btnArrowTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnArrowTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnArrowTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnArrowTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnArrowTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnArrowTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnArrowTool.BorderWidth = 1
        Me.btnArrowTool.CornerDiameter = 0
        Me.btnArrowTool.DisabledAlpha = 80
        Me.btnArrowTool.DrawCorners = 0
        Me.btnArrowTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnArrowTool.FontBold = False
        Me.btnArrowTool.FontSize = 6.75!
        Me.btnArrowTool.Image = CType(resources.GetObject("btnArrowTool.Image"), System.Drawing.Image)
        Me.btnArrowTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnArrowTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnArrowTool.InvertDownImage = False
        Me.btnArrowTool.IsCurrent = False
        Me.btnArrowTool.Location = New System.Drawing.Point(3, 103)
        Me.btnArrowTool.Name = "btnArrowTool"
        Me.btnArrowTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpARROW
        Me.btnArrowTool.Size = New System.Drawing.Size(32, 32)
        Me.btnArrowTool.TabIndex = 6
        Me.btnArrowTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnArrowTool.TextColour = System.Drawing.Color.DimGray
        Me.btnArrowTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnArrowTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnArrowTool, "Arrowhead Tool")
        '
        'btnArcTool
        '
        Me.btnArcTool.AntiAlias = False
        Me.btnArcTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnArcTool.BackColor1 = System.Drawing.Color.White
        Me.btnArcTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnArcTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnArcTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnArcTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnArcTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnArcTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnArcTool.BorderWidth = 1
        Me.btnArcTool.CornerDiameter = 0
        Me.btnArcTool.DisabledAlpha = 80
        Me.btnArcTool.DrawCorners = 0
        Me.btnArcTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnArcTool.FontBold = False
        Me.btnArcTool.FontSize = 6.75!
        Me.btnArcTool.Image = CType(resources.GetObject("btnArcTool.Image"), System.Drawing.Image)
        Me.btnArcTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnArcTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnArcTool.InvertDownImage = False
        Me.btnArcTool.IsCurrent = False
        Me.btnArcTool.Location = New System.Drawing.Point(35, 103)
        Me.btnArcTool.Name = "btnArcTool"
        Me.btnArcTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpARC
        Me.btnArcTool.Size = New System.Drawing.Size(32, 32)
        Me.btnArcTool.TabIndex = 7
        Me.btnArcTool.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnArcTool.TextColour = System.Drawing.Color.DimGray
        Me.btnArcTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnArcTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnArcTool, "Arc Tool")
        '
        'btnBezierTool
        '
        Me.btnBezierTool.AntiAlias = False
        Me.btnBezierTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnBezierTool.BackColor1 = System.Drawing.Color.White
        Me.btnBezierTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnBezierTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnBezierTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnBezierTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnBezierTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnBezierTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnBezierTool.BorderWidth = 1
        Me.btnBezierTool.CornerDiameter = 0
        Me.btnBezierTool.DisabledAlpha = 80
        Me.btnBezierTool.DrawCorners = 0
        Me.btnBezierTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnBezierTool.FontBold = False
        Me.btnBezierTool.FontSize = 6.75!
        Me.btnBezierTool.Image = CType(resources.GetObject("btnBezierTool.Image"), System.Drawing.Image)
        Me.btnBezierTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnBezierTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnBezierTool.InvertDownImage = False
        Me.btnBezierTool.IsCurrent = False
        Me.btnBezierTool.Location = New System.Drawing.Point(3, 136)
        Me.btnBezierTool.Name = "btnBezierTool"
        Me.btnBezierTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpBEZIER
        Me.btnBezierTool.Size = New System.Drawing.Size(32, 32)
        Me.btnBezierTool.TabIndex = 8
        Me.btnBezierTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBezierTool.TextColour = System.Drawing.Color.DimGray
        Me.btnBezierTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnBezierTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnBezierTool, "Bezier Tool")
        '
        'btnPolylineTool
        '
        Me.btnPolylineTool.AntiAlias = False
        Me.btnPolylineTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnPolylineTool.BackColor1 = System.Drawing.Color.White
        Me.btnPolylineTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnPolylineTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnPolylineTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnPolylineTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnPolylineTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnPolylineTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnPolylineTool.BorderWidth = 1
        Me.btnPolylineTool.CornerDiameter = 0
        Me.btnPolylineTool.DisabledAlpha = 80
        Me.btnPolylineTool.DrawCorners = 0
        Me.btnPolylineTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnPolylineTool.FontBold = False
        Me.btnPolylineTool.FontSize = 6.75!
        Me.btnPolylineTool.Image = CType(resources.GetObject("btnPolylineTool.Image"), System.Drawing.Image)
        Me.btnPolylineTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnPolylineTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnPolylineTool.InvertDownImage = False
        Me.btnPolylineTool.IsCurrent = False
        Me.btnPolylineTool.Location = New System.Drawing.Point(35, 136)
        Me.btnPolylineTool.Name = "btnPolylineTool"
        Me.btnPolylineTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpPOLYLINE
        Me.btnPolylineTool.Size = New System.Drawing.Size(32, 32)
        Me.btnPolylineTool.TabIndex = 9
        Me.btnPolylineTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPolylineTool.TextColour = System.Drawing.Color.DimGray
        Me.btnPolylineTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnPolylineTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnPolylineTool, "Polyline Tool")
        '
        'btnIPolygonTool
        '
        Me.btnIPolygonTool.AntiAlias = False
        Me.btnIPolygonTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnIPolygonTool.BackColor1 = System.Drawing.Color.White
        Me.btnIPolygonTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnIPolygonTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnIPolygonTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnIPolygonTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnIPolygonTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnIPolygonTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnIPolygonTool.BorderWidth = 1
        Me.btnIPolygonTool.CornerDiameter = 0
        Me.btnIPolygonTool.DisabledAlpha = 80
        Me.btnIPolygonTool.DrawCorners = 0
        Me.btnIPolygonTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnIPolygonTool.FontBold = False
        Me.btnIPolygonTool.FontSize = 6.75!
        Me.btnIPolygonTool.Image = CType(resources.GetObject("btnIPolygonTool.Image"), System.Drawing.Image)
        Me.btnIPolygonTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnIPolygonTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnIPolygonTool.InvertDownImage = False
        Me.btnIPolygonTool.IsCurrent = False
        Me.btnIPolygonTool.Location = New System.Drawing.Point(3, 169)
        Me.btnIPolygonTool.Name = "btnIPolygonTool"
        Me.btnIPolygonTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpIPOLYGON
        Me.btnIPolygonTool.Size = New System.Drawing.Size(32, 32)
        Me.btnIPolygonTool.TabIndex = 10
        Me.btnIPolygonTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnIPolygonTool.TextColour = System.Drawing.Color.DimGray
        Me.btnIPolygonTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnIPolygonTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnIPolygonTool, "Irregular Polygon Tool")
        '
        'btnPictureboxTool
        '
        Me.btnPictureboxTool.AntiAlias = False
        Me.btnPictureboxTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnPictureboxTool.BackColor1 = System.Drawing.Color.White
        Me.btnPictureboxTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnPictureboxTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnPictureboxTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnPictureboxTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnPictureboxTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnPictureboxTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnPictureboxTool.BorderWidth = 1
        Me.btnPictureboxTool.CornerDiameter = 0
        Me.btnPictureboxTool.DisabledAlpha = 80
        Me.btnPictureboxTool.DrawCorners = 0
        Me.btnPictureboxTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnPictureboxTool.FontBold = False
        Me.btnPictureboxTool.FontSize = 6.75!
        Me.btnPictureboxTool.Image = CType(resources.GetObject("btnPictureboxTool.Image"), System.Drawing.Image)
        Me.btnPictureboxTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnPictureboxTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnPictureboxTool.InvertDownImage = False
        Me.btnPictureboxTool.IsCurrent = False
        Me.btnPictureboxTool.Location = New System.Drawing.Point(35, 169)
        Me.btnPictureboxTool.Name = "btnPictureboxTool"
        Me.btnPictureboxTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpPICTUREBOX
        Me.btnPictureboxTool.Size = New System.Drawing.Size(32, 32)
        Me.btnPictureboxTool.TabIndex = 11
        Me.btnPictureboxTool.Tag = "Picture Box"
        Me.btnPictureboxTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPictureboxTool.TextColour = System.Drawing.Color.DimGray
        Me.btnPictureboxTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnPictureboxTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnPictureboxTool, "Picturebox Tool")
        '
        'btnPCurve
        '
        Me.btnPCurve.AntiAlias = False
        Me.btnPCurve.BackColor = System.Drawing.SystemColors.Control
        Me.btnPCurve.BackColor1 = System.Drawing.Color.White
        Me.btnPCurve.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnPCurve.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnPCurve.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnPCurve.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnPCurve.BackColorHover2 = System.Drawing.Color.White
        Me.btnPCurve.BorderColour = System.Drawing.Color.Transparent
        Me.btnPCurve.BorderWidth = 1
        Me.btnPCurve.CornerDiameter = 0
        Me.btnPCurve.DisabledAlpha = 80
        Me.btnPCurve.DrawCorners = 0
        Me.btnPCurve.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnPCurve.FontBold = False
        Me.btnPCurve.FontSize = 6.75!
        Me.btnPCurve.Image = CType(resources.GetObject("btnPCurve.Image"), System.Drawing.Image)
        Me.btnPCurve.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnPCurve.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnPCurve.InvertDownImage = False
        Me.btnPCurve.IsCurrent = False
        Me.btnPCurve.Location = New System.Drawing.Point(35, 301)
        Me.btnPCurve.Name = "btnPCurve"
        Me.btnPCurve.ShapeType = Evbenia.ToolboxPanel.Shapes.shpPCURVE
        Me.btnPCurve.Size = New System.Drawing.Size(32, 32)
        Me.btnPCurve.TabIndex = 19
        Me.btnPCurve.Tag = "PolyCurve"
        Me.btnPCurve.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPCurve.TextColour = System.Drawing.Color.DimGray
        Me.btnPCurve.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnPCurve.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnPCurve, "Polycurve Tool")
        '
        'btnPipe
        '
        Me.btnPipe.AntiAlias = False
        Me.btnPipe.BackColor = System.Drawing.SystemColors.Control
        Me.btnPipe.BackColor1 = System.Drawing.Color.White
        Me.btnPipe.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnPipe.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnPipe.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnPipe.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnPipe.BackColorHover2 = System.Drawing.Color.White
        Me.btnPipe.BorderColour = System.Drawing.Color.Transparent
        Me.btnPipe.BorderWidth = 1
        Me.btnPipe.CornerDiameter = 0
        Me.btnPipe.DisabledAlpha = 80
        Me.btnPipe.DrawCorners = 0
        Me.btnPipe.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnPipe.FontBold = False
        Me.btnPipe.FontSize = 6.75!
        Me.btnPipe.Image = CType(resources.GetObject("btnPipe.Image"), System.Drawing.Image)
        Me.btnPipe.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnPipe.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnPipe.InvertDownImage = False
        Me.btnPipe.IsCurrent = False
        Me.btnPipe.Location = New System.Drawing.Point(3, 301)
        Me.btnPipe.Name = "btnPipe"
        Me.btnPipe.ShapeType = Evbenia.ToolboxPanel.Shapes.shpPIPE
        Me.btnPipe.Size = New System.Drawing.Size(32, 32)
        Me.btnPipe.TabIndex = 18
        Me.btnPipe.Tag = "Pipe Tool"
        Me.btnPipe.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPipe.TextColour = System.Drawing.Color.DimGray
        Me.btnPipe.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnPipe.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnPipe, "Pipe Tool")
        '
        'btnTable
        '
        Me.btnTable.AntiAlias = False
        Me.btnTable.BackColor = System.Drawing.SystemColors.Control
        Me.btnTable.BackColor1 = System.Drawing.Color.White
        Me.btnTable.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnTable.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnTable.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnTable.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnTable.BackColorHover2 = System.Drawing.Color.White
        Me.btnTable.BorderColour = System.Drawing.Color.Transparent
        Me.btnTable.BorderWidth = 1
        Me.btnTable.CornerDiameter = 0
        Me.btnTable.DisabledAlpha = 80
        Me.btnTable.DrawCorners = 0
        Me.btnTable.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnTable.FontBold = False
        Me.btnTable.FontSize = 6.75!
        Me.btnTable.Image = CType(resources.GetObject("btnTable.Image"), System.Drawing.Image)
        Me.btnTable.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnTable.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnTable.InvertDownImage = False
        Me.btnTable.IsCurrent = False
        Me.btnTable.Location = New System.Drawing.Point(35, 268)
        Me.btnTable.Name = "btnTable"
        Me.btnTable.ShapeType = Evbenia.ToolboxPanel.Shapes.shpTABLE
        Me.btnTable.Size = New System.Drawing.Size(32, 32)
        Me.btnTable.TabIndex = 17
        Me.btnTable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTable.TextColour = System.Drawing.Color.DimGray
        Me.btnTable.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnTable.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnTable, "Table Tool")
        '
        'btnTextBox
        '
        Me.btnTextBox.AntiAlias = False
        Me.btnTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.btnTextBox.BackColor1 = System.Drawing.Color.White
        Me.btnTextBox.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnTextBox.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnTextBox.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnTextBox.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnTextBox.BackColorHover2 = System.Drawing.Color.White
        Me.btnTextBox.BorderColour = System.Drawing.Color.Transparent
        Me.btnTextBox.BorderWidth = 1
        Me.btnTextBox.CornerDiameter = 0
        Me.btnTextBox.DisabledAlpha = 80
        Me.btnTextBox.DrawCorners = 0
        Me.btnTextBox.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnTextBox.FontBold = False
        Me.btnTextBox.FontSize = 6.75!
        Me.btnTextBox.Image = CType(resources.GetObject("btnTextBox.Image"), System.Drawing.Image)
        Me.btnTextBox.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnTextBox.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnTextBox.InvertDownImage = False
        Me.btnTextBox.IsCurrent = False
        Me.btnTextBox.Location = New System.Drawing.Point(3, 268)
        Me.btnTextBox.Name = "btnTextBox"
        Me.btnTextBox.ShapeType = Evbenia.ToolboxPanel.Shapes.shpTEXTBOX
        Me.btnTextBox.Size = New System.Drawing.Size(32, 32)
        Me.btnTextBox.TabIndex = 16
        Me.btnTextBox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTextBox.TextColour = System.Drawing.Color.DimGray
        Me.btnTextBox.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnTextBox.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnTextBox, "Textbox Tool")
        '
        'btnAngleTool
        '
        Me.btnAngleTool.AntiAlias = False
        Me.btnAngleTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnAngleTool.BackColor1 = System.Drawing.Color.White
        Me.btnAngleTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnAngleTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnAngleTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnAngleTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnAngleTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnAngleTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnAngleTool.BorderWidth = 1
        Me.btnAngleTool.CornerDiameter = 0
        Me.btnAngleTool.DisabledAlpha = 80
        Me.btnAngleTool.DrawCorners = 0
        Me.btnAngleTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnAngleTool.FontBold = False
        Me.btnAngleTool.FontSize = 6.75!
        Me.btnAngleTool.Image = CType(resources.GetObject("btnAngleTool.Image"), System.Drawing.Image)
        Me.btnAngleTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnAngleTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnAngleTool.InvertDownImage = False
        Me.btnAngleTool.IsCurrent = False
        Me.btnAngleTool.Location = New System.Drawing.Point(35, 235)
        Me.btnAngleTool.Name = "btnAngleTool"
        Me.btnAngleTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpANGLE
        Me.btnAngleTool.Size = New System.Drawing.Size(32, 32)
        Me.btnAngleTool.TabIndex = 15
        Me.btnAngleTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAngleTool.TextColour = System.Drawing.Color.DimGray
        Me.btnAngleTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnAngleTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnAngleTool, "Angle Tool")
        '
        'btnDistanceTool
        '
        Me.btnDistanceTool.AntiAlias = False
        Me.btnDistanceTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnDistanceTool.BackColor1 = System.Drawing.Color.White
        Me.btnDistanceTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnDistanceTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnDistanceTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnDistanceTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnDistanceTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnDistanceTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnDistanceTool.BorderWidth = 1
        Me.btnDistanceTool.CornerDiameter = 0
        Me.btnDistanceTool.DisabledAlpha = 80
        Me.btnDistanceTool.DrawCorners = 0
        Me.btnDistanceTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnDistanceTool.FontBold = False
        Me.btnDistanceTool.FontSize = 6.75!
        Me.btnDistanceTool.Image = CType(resources.GetObject("btnDistanceTool.Image"), System.Drawing.Image)
        Me.btnDistanceTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnDistanceTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnDistanceTool.InvertDownImage = False
        Me.btnDistanceTool.IsCurrent = False
        Me.btnDistanceTool.Location = New System.Drawing.Point(3, 235)
        Me.btnDistanceTool.Name = "btnDistanceTool"
        Me.btnDistanceTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpDISTANCE
        Me.btnDistanceTool.Size = New System.Drawing.Size(32, 32)
        Me.btnDistanceTool.TabIndex = 14
        Me.btnDistanceTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDistanceTool.TextColour = System.Drawing.Color.DimGray
        Me.btnDistanceTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnDistanceTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnDistanceTool, "Distance Tool ")
        '
        'btnScaleTool
        '
        Me.btnScaleTool.AntiAlias = False
        Me.btnScaleTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnScaleTool.BackColor1 = System.Drawing.Color.White
        Me.btnScaleTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnScaleTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnScaleTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnScaleTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnScaleTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnScaleTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnScaleTool.BorderWidth = 1
        Me.btnScaleTool.CornerDiameter = 0
        Me.btnScaleTool.DisabledAlpha = 80
        Me.btnScaleTool.DrawCorners = 0
        Me.btnScaleTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnScaleTool.FontBold = False
        Me.btnScaleTool.FontSize = 6.75!
        Me.btnScaleTool.Image = CType(resources.GetObject("btnScaleTool.Image"), System.Drawing.Image)
        Me.btnScaleTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnScaleTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnScaleTool.InvertDownImage = False
        Me.btnScaleTool.IsCurrent = False
        Me.btnScaleTool.Location = New System.Drawing.Point(35, 202)
        Me.btnScaleTool.Name = "btnScaleTool"
        Me.btnScaleTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpSCALE
        Me.btnScaleTool.Size = New System.Drawing.Size(32, 32)
        Me.btnScaleTool.TabIndex = 13
        Me.btnScaleTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnScaleTool.TextColour = System.Drawing.Color.DimGray
        Me.btnScaleTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnScaleTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnScaleTool, "Scale Tool")
        '
        'btnPanTool
        '
        Me.btnPanTool.AntiAlias = False
        Me.btnPanTool.BackColor = System.Drawing.SystemColors.Control
        Me.btnPanTool.BackColor1 = System.Drawing.Color.White
        Me.btnPanTool.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnPanTool.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnPanTool.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnPanTool.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnPanTool.BackColorHover2 = System.Drawing.Color.White
        Me.btnPanTool.BorderColour = System.Drawing.Color.Transparent
        Me.btnPanTool.BorderWidth = 1
        Me.btnPanTool.CornerDiameter = 0
        Me.btnPanTool.DisabledAlpha = 80
        Me.btnPanTool.DrawCorners = 0
        Me.btnPanTool.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnPanTool.FontBold = False
        Me.btnPanTool.FontSize = 6.75!
        Me.btnPanTool.Image = CType(resources.GetObject("btnPanTool.Image"), System.Drawing.Image)
        Me.btnPanTool.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnPanTool.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnPanTool.InvertDownImage = False
        Me.btnPanTool.IsCurrent = False
        Me.btnPanTool.Location = New System.Drawing.Point(3, 202)
        Me.btnPanTool.Name = "btnPanTool"
        Me.btnPanTool.ShapeType = Evbenia.ToolboxPanel.Shapes.shpPAN
        Me.btnPanTool.Size = New System.Drawing.Size(32, 32)
        Me.btnPanTool.TabIndex = 12
        Me.btnPanTool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPanTool.TextColour = System.Drawing.Color.DimGray
        Me.btnPanTool.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnPanTool.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnPanTool, "Pan Tool")
        '
        'btnSegCloud
        '
        Me.btnSegCloud.AntiAlias = False
        Me.btnSegCloud.BackColor = System.Drawing.SystemColors.Control
        Me.btnSegCloud.BackColor1 = System.Drawing.Color.White
        Me.btnSegCloud.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnSegCloud.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnSegCloud.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnSegCloud.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnSegCloud.BackColorHover2 = System.Drawing.Color.White
        Me.btnSegCloud.BorderColour = System.Drawing.Color.Transparent
        Me.btnSegCloud.BorderWidth = 1
        Me.btnSegCloud.CornerDiameter = 0
        Me.btnSegCloud.DisabledAlpha = 80
        Me.btnSegCloud.DrawCorners = 0
        Me.btnSegCloud.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnSegCloud.FontBold = False
        Me.btnSegCloud.FontSize = 6.75!
        Me.btnSegCloud.Image = CType(resources.GetObject("btnSegCloud.Image"), System.Drawing.Image)
        Me.btnSegCloud.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnSegCloud.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnSegCloud.InvertDownImage = False
        Me.btnSegCloud.IsCurrent = False
        Me.btnSegCloud.Location = New System.Drawing.Point(3, 334)
        Me.btnSegCloud.Name = "btnSegCloud"
        Me.btnSegCloud.ShapeType = Evbenia.ToolboxPanel.Shapes.shpSEGCLOUD
        Me.btnSegCloud.Size = New System.Drawing.Size(32, 32)
        Me.btnSegCloud.TabIndex = 20
        Me.btnSegCloud.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSegCloud.TextColour = System.Drawing.Color.DimGray
        Me.btnSegCloud.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnSegCloud.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnSegCloud, "Segmented Cloud Tool")
        '
        'btnBGMarquee
        '
        Me.btnBGMarquee.AntiAlias = False
        Me.btnBGMarquee.BackColor = System.Drawing.SystemColors.Control
        Me.btnBGMarquee.BackColor1 = System.Drawing.Color.White
        Me.btnBGMarquee.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnBGMarquee.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnBGMarquee.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnBGMarquee.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnBGMarquee.BackColorHover2 = System.Drawing.Color.White
        Me.btnBGMarquee.BorderColour = System.Drawing.Color.Transparent
        Me.btnBGMarquee.BorderWidth = 1
        Me.btnBGMarquee.CornerDiameter = 0
        Me.btnBGMarquee.DisabledAlpha = 80
        Me.btnBGMarquee.DrawCorners = 0
        Me.btnBGMarquee.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnBGMarquee.FontBold = False
        Me.btnBGMarquee.FontSize = 6.75!
        Me.btnBGMarquee.Image = CType(resources.GetObject("btnBGMarquee.Image"), System.Drawing.Image)
        Me.btnBGMarquee.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnBGMarquee.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnBGMarquee.InvertDownImage = False
        Me.btnBGMarquee.IsCurrent = False
        Me.btnBGMarquee.Location = New System.Drawing.Point(35, 334)
        Me.btnBGMarquee.Name = "btnBGMarquee"
        Me.btnBGMarquee.ShapeType = Evbenia.ToolboxPanel.Shapes.shpBACKGROUNDMARQUEE
        Me.btnBGMarquee.Size = New System.Drawing.Size(32, 32)
        Me.btnBGMarquee.TabIndex = 21
        Me.btnBGMarquee.Tag = "Background Marquee"
        Me.btnBGMarquee.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBGMarquee.TextColour = System.Drawing.Color.DimGray
        Me.btnBGMarquee.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnBGMarquee.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnBGMarquee, "Background Marquee")
        '
        'pnlBackgrd
        '
        Me.pnlBackgrd.AllowPaint = True
        Me.pnlBackgrd.BackColor = System.Drawing.Color.Transparent
        Me.pnlBackgrd.BorderColor = System.Drawing.Color.DarkGray
        Me.pnlBackgrd.Controls.Add(Me.btnCrop)
        Me.pnlBackgrd.Controls.Add(Me.btnEraser)
        Me.pnlBackgrd.Controls.Add(Me.btnPolylineTool)
        Me.pnlBackgrd.Controls.Add(Me.btnTextBox)
        Me.pnlBackgrd.Controls.Add(Me.btnTable)
        Me.pnlBackgrd.Controls.Add(Me.btnLineTool)
        Me.pnlBackgrd.Controls.Add(Me.btnRectTool)
        Me.pnlBackgrd.Controls.Add(Me.btnSelectTool)
        Me.pnlBackgrd.Controls.Add(Me.btnEllipseTool)
        Me.pnlBackgrd.Controls.Add(Me.btnCloudTool)
        Me.pnlBackgrd.Controls.Add(Me.btnRegularPolyTool)
        Me.pnlBackgrd.Controls.Add(Me.btnArrowTool)
        Me.pnlBackgrd.Controls.Add(Me.btnArcTool)
        Me.pnlBackgrd.Controls.Add(Me.btnBezierTool)
        Me.pnlBackgrd.Controls.Add(Me.btnIPolygonTool)
        Me.pnlBackgrd.Controls.Add(Me.btnPictureboxTool)
        Me.pnlBackgrd.Controls.Add(Me.btnPCurve)
        Me.pnlBackgrd.Controls.Add(Me.btnPipe)
        Me.pnlBackgrd.Controls.Add(Me.btnAngleTool)
        Me.pnlBackgrd.Controls.Add(Me.btnDistanceTool)
        Me.pnlBackgrd.Controls.Add(Me.btnScaleTool)
        Me.pnlBackgrd.Controls.Add(Me.btnPanTool)
        Me.pnlBackgrd.Controls.Add(Me.btnSegCloud)
        Me.pnlBackgrd.Controls.Add(Me.btnBGMarquee)
        Me.pnlBackgrd.CornerDiameter = 1
        Me.pnlBackgrd.DrawCorners = 0
        Me.pnlBackgrd.Location = New System.Drawing.Point(1, 1)
        Me.pnlBackgrd.Name = "pnlBackgrd"
        Me.pnlBackgrd.PanelColor = System.Drawing.Color.Transparent
        Me.pnlBackgrd.Size = New System.Drawing.Size(71, 402)
        Me.pnlBackgrd.TabIndex = 22
        '
        'btnCrop
        '
        Me.btnCrop.AntiAlias = False
        Me.btnCrop.BackColor = System.Drawing.SystemColors.Control
        Me.btnCrop.BackColor1 = System.Drawing.Color.White
        Me.btnCrop.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnCrop.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnCrop.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnCrop.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnCrop.BackColorHover2 = System.Drawing.Color.White
        Me.btnCrop.BorderColour = System.Drawing.Color.Transparent
        Me.btnCrop.BorderWidth = 1
        Me.btnCrop.CornerDiameter = 0
        Me.btnCrop.DisabledAlpha = 80
        Me.btnCrop.DrawCorners = 0
        Me.btnCrop.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnCrop.FontBold = False
        Me.btnCrop.FontSize = 6.75!
        Me.btnCrop.Image = CType(resources.GetObject("btnCrop.Image"), System.Drawing.Image)
        Me.btnCrop.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnCrop.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnCrop.InvertDownImage = False
        Me.btnCrop.IsCurrent = False
        Me.btnCrop.Location = New System.Drawing.Point(3, 367)
        Me.btnCrop.Name = "btnCrop"
        Me.btnCrop.ShapeType = Evbenia.ToolboxPanel.Shapes.shpCROP
        Me.btnCrop.Size = New System.Drawing.Size(32, 32)
        Me.btnCrop.TabIndex = 22
        Me.btnCrop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCrop.TextColour = System.Drawing.Color.DimGray
        Me.btnCrop.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnCrop.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnCrop, "Marquee Erase Tool")
        '
        'btnEraser
        '
        Me.btnEraser.AntiAlias = False
        Me.btnEraser.BackColor = System.Drawing.SystemColors.Control
        Me.btnEraser.BackColor1 = System.Drawing.Color.White
        Me.btnEraser.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.btnEraser.BackColorDown1 = System.Drawing.SystemColors.ControlDark
        Me.btnEraser.BackColorDown2 = System.Drawing.SystemColors.ControlDark
        Me.btnEraser.BackColorHover1 = System.Drawing.SystemColors.Control
        Me.btnEraser.BackColorHover2 = System.Drawing.Color.White
        Me.btnEraser.BorderColour = System.Drawing.Color.Transparent
        Me.btnEraser.BorderWidth = 1
        Me.btnEraser.CornerDiameter = 0
        Me.btnEraser.DisabledAlpha = 80
        Me.btnEraser.DrawCorners = 0
        Me.btnEraser.Font = New System.Drawing.Font("Verdana", 6.75!)
        Me.btnEraser.FontBold = False
        Me.btnEraser.FontSize = 6.75!
        Me.btnEraser.Image = CType(resources.GetObject("btnEraser.Image"), System.Drawing.Image)
        Me.btnEraser.ImagePosition = New System.Drawing.Point(8, 8)
        Me.btnEraser.ImageSize = New System.Drawing.Size(16, 16)
        Me.btnEraser.InvertDownImage = False
        Me.btnEraser.IsCurrent = False
        Me.btnEraser.Location = New System.Drawing.Point(35, 367)
        Me.btnEraser.Name = "btnEraser"
        Me.btnEraser.ShapeType = Evbenia.ToolboxPanel.Shapes.shpERASER
        Me.btnEraser.Size = New System.Drawing.Size(32, 32)
        Me.btnEraser.TabIndex = 23
        Me.btnEraser.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnEraser.TextColour = System.Drawing.Color.DimGray
        Me.btnEraser.TextPosition = New System.Drawing.Point(0, 0)
        Me.btnEraser.TextRotation = 0
        Me.ToolTip1.SetToolTip(Me.btnEraser, "Eraser Tool")
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(0, 416)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(120, 95)
        Me.ListBox1.TabIndex = 23
        Me.ListBox1.Visible = False
        '
        'ListBox2
        '
        Me.ListBox2.Location = New System.Drawing.Point(0, 520)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(120, 95)
        Me.ListBox2.TabIndex = 24
        Me.ListBox2.Visible = False
        '
        'ToolboxPanel
        '
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.pnlBackgrd)
        Me.Name = "ToolboxPanel"
        Me.Size = New System.Drawing.Size(72, 408)
        Me.pnlBackgrd.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
