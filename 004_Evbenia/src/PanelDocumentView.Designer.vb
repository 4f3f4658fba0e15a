Partial Public Class PanelDocumentView
    Inherits NovoPanel

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()

            End If

        End If

        MyBase.Dispose(Disposing)

    End Sub

    Friend WithEvents pnlBackGrnd As System.Windows.Forms.Panel
    Friend WithEvents NDrawingDocument1 As Nevron.Diagram.NDrawingDocument
    Friend WithEvents DrawingView As Evbenia.NovoView
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PanelDocumentView))
        Me.pnlBackGrnd = New System.Windows.Forms.Panel()
        Me.DrawingView = New Evbenia.NovoView()
        Me.NDrawingDocument1 = New Nevron.Diagram.NDrawingDocument()
        Me.pnlBackGrnd.SuspendLayout()
        CType(Me.DrawingView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NDrawingDocument1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBackGrnd
        '
        Me.pnlBackGrnd.Controls.Add(Me.DrawingView)
        Me.pnlBackGrnd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBackGrnd.Location = New System.Drawing.Point(0, 0)
        Me.pnlBackGrnd.Name = "pnlBackGrnd"
        Me.pnlBackGrnd.Size = New System.Drawing.Size(608, 472)
        Me.pnlBackGrnd.TabIndex = 1
        '
        'DrawingView
        '
        Me.DrawingView.AllowDrop = True
        CType(Me.DrawingView, Nevron.Diagram.WinForm.NView).AutoScroller = CType(resources.GetObject("DrawingView.AutoScroller"), Nevron.Diagram.WinForm.NAutoScroller)
        CType(Me.DrawingView, Nevron.Diagram.WinForm.NView).Controller = CType(resources.GetObject("DrawingView.Controller"), Nevron.Diagram.WinForm.NController)
        Me.DrawingView.Cursor = System.Windows.Forms.Cursors.Default
        Me.DrawingView.Dirty = False
        Me.DrawingView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrawingView.Document = Me.NDrawingDocument1
        Me.DrawingView.DocumentPadding = CType(resources.GetObject("DrawingView.DocumentPadding"), Nevron.Diagram.NMargins)
        Me.DrawingView.DocumentShadow = CType(resources.GetObject("DrawingView.DocumentShadow"), Nevron.GraphicsCore.NShadowStyle)
        Me.DrawingView.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DrawingView.GlobalVisibility = CType(resources.GetObject("DrawingView.GlobalVisibility"), Nevron.Diagram.NGlobalVisibility)
        CType(Me.DrawingView, Nevron.Diagram.WinForm.NView).GraphicsSettings = CType(resources.GetObject("DrawingView.GraphicsSettings"), Nevron.Diagram.NGraphicsSettings)
        Me.DrawingView.Grid = CType(resources.GetObject("DrawingView.Grid"), Nevron.Diagram.WinForm.NGrid)
        Me.DrawingView.HorizontalRuler = CType(resources.GetObject("DrawingView.HorizontalRuler"), Nevron.Diagram.WinForm.NHorizontalRuler)
        Me.DrawingView.InteractiveAppearance = CType(resources.GetObject("DrawingView.InteractiveAppearance"), Nevron.Diagram.NInteractiveAppearance)
        CType(Me.DrawingView, Nevron.Diagram.WinForm.NView).InteractivityManager = CType(resources.GetObject("DrawingView.InteractivityManager"), Nevron.Diagram.WinForm.NInteractivityManager)
        Me.DrawingView.isEditWindow = False
        Me.DrawingView.Location = New System.Drawing.Point(0, 0)
        Me.DrawingView.Name = "DrawingView"
        Me.DrawingView.NodeFactory = CType(resources.GetObject("DrawingView.NodeFactory"), Nevron.Diagram.WinForm.NNodeFactory)
        CType(Me.DrawingView, Nevron.Diagram.WinForm.NView).NonScrollableSceneAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.DrawingView.PreviewManager = CType(resources.GetObject("DrawingView.PreviewManager"), Nevron.Diagram.WinForm.NDrawingPreviewManager)
        Me.DrawingView.ScaleX = 1.0!
        Me.DrawingView.ScaleY = 1.0!
        CType(Me.DrawingView, Nevron.Diagram.WinForm.NView).ScrollBars = System.Windows.Forms.ScrollBars.Both
        CType(Me.DrawingView, Nevron.Diagram.WinForm.NView).Selection = CType(resources.GetObject("DrawingView.Selection"), Nevron.Diagram.WinForm.NSelection)
        CType(Me.DrawingView, Nevron.Diagram.WinForm.NView).ShowMessages = True
        Me.DrawingView.Size = New System.Drawing.Size(608, 472)
        CType(Me.DrawingView, Nevron.Diagram.WinForm.NView).SmallScrollChange = New System.Drawing.Size(10, 10)
        Me.DrawingView.SnapManager = CType(resources.GetObject("DrawingView.SnapManager"), Nevron.Diagram.WinForm.NSnapManager)
        Me.DrawingView.Style = CType(resources.GetObject("DrawingView.Style"), Nevron.Diagram.NStyle)
        Me.DrawingView.TabIndex = 0
        Me.DrawingView.Text = "NDrawingView1"
        Me.DrawingView.TrackersAppearance = CType(resources.GetObject("DrawingView.TrackersAppearance"), Nevron.Diagram.WinForm.NTrackersAppearance)
        Me.DrawingView.TrackersManager = CType(resources.GetObject("DrawingView.TrackersManager"), Nevron.Diagram.WinForm.NTrackersManager)
        Me.DrawingView.VerticalRuler = CType(resources.GetObject("DrawingView.VerticalRuler"), Nevron.Diagram.WinForm.NVerticalRuler)
        CType(Me.DrawingView, Nevron.Diagram.WinForm.NView).ViewportOrigin = CType(resources.GetObject("DrawingView.ViewportOrigin"), System.Drawing.PointF)
        Me.DrawingView.WindowBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(174, Byte), Integer))
        '
        'NDrawingDocument1
        '
        Me.NDrawingDocument1.AutoBoundsMinSize = CType(resources.GetObject("NDrawingDocument1.AutoBoundsMinSize"), System.Drawing.SizeF)
        Me.NDrawingDocument1.AutoBoundsPadding = CType(resources.GetObject("NDrawingDocument1.AutoBoundsPadding"), Nevron.Diagram.NMargins)
        CType(Me.NDrawingDocument1, Nevron.Diagram.NDocument).BackgroundStyle = CType(resources.GetObject("NDrawingDocument1.BackgroundStyle"), Nevron.GraphicsCore.NBackgroundStyle)
        Me.NDrawingDocument1.Bounds = CType(resources.GetObject("NDrawingDocument1.Bounds"), System.Drawing.RectangleF)
        Me.NDrawingDocument1.ConnectionContainer = CType(resources.GetObject("NDrawingDocument1.ConnectionContainer"), Nevron.Diagram.NConnectionContainer)
        Me.NDrawingDocument1.CustomWorldMeasurementUnit = CType(resources.GetObject("NDrawingDocument1.CustomWorldMeasurementUnit"), Nevron.GraphicsCore.NMeasurementUnit)
        Me.NDrawingDocument1.GraphicsSettings = CType(resources.GetObject("NDrawingDocument1.GraphicsSettings"), Nevron.Diagram.NGraphicsSettings)
        Me.NDrawingDocument1.HitTestSettings = CType(resources.GetObject("NDrawingDocument1.HitTestSettings"), Nevron.Diagram.NHitTestSettings)
        CType(Me.NDrawingDocument1, Nevron.Diagram.NDocument).Info = CType(resources.GetObject("NDrawingDocument1.Info"), Nevron.Diagram.NDocumentInfo)
        Me.NDrawingDocument1.MeasurementUnit = CType(resources.GetObject("NDrawingDocument1.MeasurementUnit"), Nevron.GraphicsCore.NMeasurementUnit)
        CType(Me.NDrawingDocument1, Nevron.Diagram.NDocument).Permissions = CType(resources.GetObject("NDrawingDocument1.Permissions"), Nevron.Diagram.NPermissions)
        Me.NDrawingDocument1.Resolution = 300.0!
        Me.NDrawingDocument1.RoutingManager = CType(resources.GetObject("NDrawingDocument1.RoutingManager"), Nevron.Diagram.NRoutingManager)
        Me.NDrawingDocument1.Settings = CType(resources.GetObject("NDrawingDocument1.Settings"), Nevron.Diagram.NDrawingSettings)
        Me.NDrawingDocument1.Style = CType(resources.GetObject("NDrawingDocument1.Style"), Nevron.Diagram.NStyle)
        CType(Me.NDrawingDocument1, Nevron.Diagram.NDocument).Tag = Nothing
        '
        'PanelDocumentView
        '
        Me.Controls.Add(Me.pnlBackGrnd)
        Me.Name = "PanelDocumentView"
        Me.Size = New System.Drawing.Size(608, 472)
        Me.pnlBackGrnd.ResumeLayout(False)
        CType(Me.DrawingView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NDrawingDocument1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
