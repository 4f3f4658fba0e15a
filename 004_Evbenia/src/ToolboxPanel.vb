' Provides the tool palette for a drawing view, where each NovoToolButton carries a Shapes value
' that is handed to the drawing manager. A click first adjusts the document's active layer, then
' marks that button as the only current one, and updates the menus and the status bar. When the
' manager reports a finished drawing, the panel switches back to the select tool by replaying a
' click. SetDrawingManager must run before any tool click, because ToolClick calls
' DManager.SetNextShape.
Imports Nevron.Graphics
Imports Nevron.Dom
Imports Nevron.Diagram
Public Class ToolboxPanel
    Public Enum Shapes
        shpNONE
        shpSELECT
        shpLINE
        shpRECTANGLE
        shpELLIPSE
        shpCLOUD
        shpRPOLYGON
        shpARROW
        shpARC
        shpBEZIER
        shpPOLYLINE
        shpIPOLYGON
        shpPICTUREBOX
        shpPAN
        shpSCALE
        shpDISTANCE
        shpANGLE
        shpTEXTBOX
        shpTABLE
        shpPIPE
        shpPCURVE
        shpSEGCLOUD
        shpBACKGROUNDMARQUEE
        shpCROP
        shpERASER
    End Enum
    ''' <summary>
    ''' Declared WithEvents so that DrawingComplete below handles the manager's event.
    ''' </summary>
    Private WithEvents DManager As NovoDrawingManager
    Private ViewForm As PanelDocumentView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public ReadOnly Property DrawingManager() As NovoDrawingManager
        Get
            DrawingManager = DManager

        End Get
    End Property
    ''' <summary>
    ''' Returning to select goes through the full ToolClick path, so it also runs the layer checks.
    ''' </summary>
    Private Sub DrawingComplete(ByVal sender As Object, ByVal shape As Shapes, ByRef ActiveObject As Object) Handles DManager.DrawingComplete
        SelectTool(Evbenia.ToolboxPanel.Shapes.shpSELECT)
    End Sub

    Friend Sub SetDrawingManager(ByRef aManager As NovoDrawingManager)

        Me.DManager = aManager
    End Sub

    Private Sub ToolClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLineTool.Click, btnArrowTool.Click, btnArcTool.Click, btnRegularPolyTool.Click, btnCloudTool.Click, btnRectTool.Click, btnSelectTool.Click, btnEllipseTool.Click, btnPolylineTool.Click, btnBezierTool.Click, btnIPolygonTool.Click, btnPictureboxTool.Click, btnPanTool.Click, btnScaleTool.Click, btnDistanceTool.Click, btnAngleTool.Click, btnTextBox.Click, btnTable.Click, btnPipe.Click, btnPCurve.Click, btnEraser.Click, btnCrop.Click, btnBGMarquee.Click, btnSegCloud.Click

        ' Leaving background-edit mode comes first, so the marquee lookup below searches the
        ' markup layer.
        If mainFrm.pnlView.drawDocument.ActiveLayerUniqueId.Equals(mainFrm.pnlView.BackGroundEditUid) Then
            mainFrm.pnlView.SetMarkupLayer()
        End If
        Dim aMarquee As NovoMarquee = mainFrm.pnlView.drawDocument.ActiveLayer.GetChildByName("BackGroundMarquee", 0)

        ' Any tool except select discards an existing background marquee and restores the markup
        ' layer.
        If Not CType(sender, NovoToolButton).ShapeType = ToolboxPanel.Shapes.shpSELECT Then
            If Not (aMarquee Is Nothing) Then
                mainFrm.pnlView.drawDocument.ActiveLayer.RemoveChild(aMarquee)
                mainFrm.pnlView.SetMarkupLayer()
            End If

        End If
        If CType(sender, NovoToolButton).ShapeType = ToolboxPanel.Shapes.shpCROP Then
            mainFrm.pnlColour.FillColour = Color.White
        End If

        If CType(sender, NovoToolButton).ShapeType = ToolboxPanel.Shapes.shpBACKGROUNDMARQUEE Then
            mainFrm.pnlView.SetMarqueeLayer()
        End If

        If CType(sender, NovoToolButton).ShapeType = ToolboxPanel.Shapes.shpERASER Then
            mainFrm.pnlView.SetBackGroundLayer()
        End If
        ' All buttons are cleared before the sender is set, so only one button shows as current.
        Dim aCtl As Control
        For Each aCtl In pnlBackgrd.Controls
            If TypeOf aCtl Is NovoToolButton Then
                CType(aCtl, NovoToolButton).IsCurrent = False
            End If
        Next
        DirectCast(sender, NovoToolButton).IsCurrent = True

        DManager.SetNextShape(CType(sender, NovoToolButton).ShapeType)

        ' Every tool change disables the background copy and paste menus and shows the button's
        ' tooltip as status text.
        mainFrm.mnCopyBackground.Enabled = False
        mainFrm.mnPasteBackground.Enabled = False
        mainFrm.statInfo.Text = ToolTip1.GetToolTip(sender)


    End Sub
    ''' <summary>
    ''' Simulates a click on each button whose ShapeType matches. If none matches, nothing changes.
    ''' If several match, the last one clicked stays current.
    ''' </summary>
    Friend Sub SelectTool(ByVal aTool As Shapes)
        Dim aCtl As Control
        For Each aCtl In pnlBackgrd.Controls
            If TypeOf aCtl Is NovoToolButton Then
                If CType(aCtl, NovoToolButton).ShapeType = aTool Then
                    Call ToolClick(CType(aCtl, NovoToolButton), New EventArgs)
                End If
            End If
        Next
    End Sub

    Private Sub pnlBackgrd_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlBackgrd.Paint

    End Sub
End Class
