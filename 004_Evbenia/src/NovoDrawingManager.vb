' Drives interactive drawing on a Nevron diagram view: the form passes mouse events to
' ProcessMouseDown, ProcessMouseMove and ProcessMouseUp, which turn clicked points into shape
' objects of the class chosen by SetNextShape. Clicked points collect in a queue, and each mouse
' move lets the object in progress redraw from them; the first time it draws, the object is added
' to the active layer inside a history transaction. Mouse-up finishes or cancels the shape
' according to the tool and raises DrawingComplete and other events for the form.
' ClearExistingItems then commits the transaction and readies the next object. The view, tool and
' current object are shared by all instances, so a view must be set before SetNextShape runs and
' before drawing starts.
Option Strict Off
Option Explicit On
Imports Evbenia.ToolboxPanel

Public Class NovoDrawingManager

   Friend Event setMarquee()
   Friend Event DrawingComplete(ByVal sender As Object, ByVal shape As Shapes, ByRef ActiveObject As Object)
   Friend Event PopulateProp()
   Friend Event ScaleChanged(ByVal sender As Object)

   Friend Event SetMarkup()
   Friend Event GlobalRefresh()
   Friend Event SetBackGround()

   ''' <summary>
   ''' cntxtTable and its six items form the table context menu; InitMenu builds them, and the Click
   ''' handlers at the end of the class act on the table held in _currentTable.
   ''' </summary>
   Friend WithEvents cntxtTable As System.Windows.Forms.ContextMenu
   Friend WithEvents mnuContextMergeDown As System.Windows.Forms.MenuItem
   Friend WithEvents mnuContextInsertRow As System.Windows.Forms.MenuItem
   Friend WithEvents mnuContextDeleteRow As System.Windows.Forms.MenuItem
   Friend WithEvents mnuContextInsertcolunm As System.Windows.Forms.MenuItem
   Friend WithEvents mnuContextDeletecolunm As System.Windows.Forms.MenuItem
   Friend WithEvents mnuContextMergeRight As System.Windows.Forms.MenuItem


   ''' <summary>
   ''' Leaves the shared view as it is, so a view set earlier through another instance or the
   ''' NovoView property is still used; SetNextShape throws if none has been set.
   ''' </summary>
   Public Sub New()


      InitMenu()

   End Sub

   ''' <summary>
   ''' Because docView is Shared, passing a view here replaces it for every instance of the manager.
   ''' </summary>
   Public Sub New(ByRef aView As NovoView)

      docView = aView

      InitMenu()
   End Sub

   ''' <summary>
   ''' Both constructors call this, so each instance owns its own menu and items; the Handles
   ''' clauses on the Click subs bind to whatever objects these WithEvents fields hold.
   ''' </summary>
   Friend Sub InitMenu()
      cntxtTable = New System.Windows.Forms.ContextMenu
      mnuContextMergeRight = New System.Windows.Forms.MenuItem
      mnuContextMergeDown = New System.Windows.Forms.MenuItem
      mnuContextInsertRow = New System.Windows.Forms.MenuItem
      mnuContextDeleteRow = New System.Windows.Forms.MenuItem
      mnuContextInsertcolunm = New System.Windows.Forms.MenuItem
      mnuContextDeletecolunm = New System.Windows.Forms.MenuItem

      ' The order in AddRange matches the Index values set below, 0 to 5.
      cntxtTable.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {mnuContextMergeRight, mnuContextMergeDown, mnuContextInsertRow, mnuContextDeleteRow, mnuContextInsertcolunm, mnuContextDeletecolunm})

      mnuContextMergeRight.Index = 0
      mnuContextMergeRight.Text = "Merge Right"

      mnuContextMergeDown.Index = 1
      mnuContextMergeDown.Text = "Merge Down"

      mnuContextInsertRow.Index = 2
      mnuContextInsertRow.Text = "Insert Row"

      mnuContextDeleteRow.Index = 3
      mnuContextDeleteRow.Text = "Delete Row"

      mnuContextInsertcolunm.Index = 4
      mnuContextInsertcolunm.Text = "Insert Column"

      mnuContextDeletecolunm.Index = 5
      mnuContextDeletecolunm.Text = "Delete Column"
   End Sub

   ''' <summary>
   ''' These fields are Shared, so the view, the tool state and the object being drawn are one set
   ''' for the whole program, while qPoints, lastAddedObj and _DrawingDone below belong to each
   ''' instance.
   ''' </summary>
   Private Shared docView As NovoView
   Private Shared _currentTable As NovoTable
   Public Ewidth As Integer = 5
   ''' <summary>
   ''' _NextShapeType is the selected tool, _NextShape is the class built for it (Nothing in select
   ''' mode), and _CurrentActiveObj is the instance being drawn; _LastShapeType keeps the last
   ''' drawing tool and is never set to select or pan.
   ''' </summary>
   Private Shared _LastShapeType As ToolboxPanel.Shapes
   Private Shared _NextShapeType As ToolboxPanel.Shapes
   Private Shared _NextShape As Type
   Private Shared _CurrentActiveObj As IEvbeniaObj
   Private Shared _ChangeObjectDelegate As ChangedObject
#Region "set properties"
   ''' <summary>
   ''' The setter starts a fresh point queue and turns off automatic bounds on the document, so the
   ''' Width and Height used to clamp mouse points are left as set rather than recalculated by the
   ''' library.
   ''' </summary>
   Public Property NovoView() As NovoView
      Set(ByVal Value As NovoView)
         qPoints = New Queue
         docView = Value
         docView.Document.AutoBoundsMode = Nevron.Diagram.AutoBoundsMode.None
      End Set
      Get
         Return docView
      End Get
   End Property
#End Region
   ''' <summary>
   ''' Set False the first time a shape is added to the document during mouse moves, and set True
   ''' again when a mouse-up path reaches its end; paths that leave ProcessMouseUp early leave it
   ''' unchanged.
   ''' </summary>
   Public ReadOnly Property DrawingDone() As Boolean
      Get
         Return _DrawingDone
      End Get
   End Property
   ''' <summary>
   ''' UniqueId of the last object added, used by ProcessMouseUp to find and remove the polyline
   ''' preview when an irregular polygon or segment cloud replaces it.
   ''' </summary>
   Private lastAddedObj As Guid
   Private _DrawingDone As Boolean = True
   ''' <summary>
   ''' Clicked points in click order; ProcessMouseDown adds them, the shape objects read them while
   ''' drawing, and the eraser also adds points while the mouse moves with the left button down.
   ''' </summary>
   Private qPoints As Queue = New Queue()

   ''' <summary>
   ''' Ends one drawing operation. With resetTool True the tool goes back to select; with False a
   ''' fresh, empty object of the same class is made so the next drag starts a new shape of the same
   ''' kind.
   ''' </summary>
   Private Sub ClearExistingItems(ByVal resetTool As Boolean, Optional ByVal doEvent As Boolean = True)
      qPoints.Clear()
      ' In select mode there is nothing to reset, and no transaction is committed here.
      If _NextShapeType = Shapes.shpSELECT Then Exit Sub
      If resetTool Then
         _NextShapeType = Shapes.shpSELECT ' Added for select rect issue
         Me.NovoView.Controller.Tools(3).Enabled = True ' Added for select rect issue
         Me.NovoView.Controller.Tools(4).Enabled = True ' Added for select rect issue
         _NextShape = Nothing
      Else
         ' SetNextShape clears _CurrentActiveObj and the queue again and disables the tools at
         ' index 3, 4 and 23; the object is then rebuilt at once instead of on the next mouse
         ' move.
         SetNextShape(_NextShapeType)
         If _NextShape.Equals(GetType(NovoTable)) Then
            ' NovoTable is the only class built with arguments, here the integers 4 and 3; the
            ' table also gets this manager's context menu through NovoTable's shared field.
            _CurrentActiveObj = Activator.CreateInstance(_NextShape, New Object() {4, 3})
            _currentTable = CType(_CurrentActiveObj, NovoTable)
            NovoTable._ctxtMenu = cntxtTable
         Else
            _CurrentActiveObj = Activator.CreateInstance(_NextShape)
         End If

      End If

      ' Commits the transaction that ProcessMouseMove opened when the shape was added, so the
      ' whole shape becomes one history step; with no open transaction nothing is committed.
      If docView.Document.HistoryService.TransactionStack.Count > 0 Then
         docView.Document.HistoryService.Commit()
      End If
   End Sub


   Friend Property currentTable() As NovoTable
      Get
         Return _currentTable
      End Get
      Set(ByVal Value As NovoTable)
         _currentTable = Value
      End Set
   End Property

   ''' <summary>
   ''' Switches tools. Throws when no view is set, drops the queue and the object in progress, and
   ''' disables the controller tools at index 3, 4 and 23. It then enables only those the mode needs
   ''' before CreateNextShape picks the class to build.
   ''' </summary>
   Friend Sub SetNextShape(ByVal aShapeType As ToolboxPanel.Shapes)
      If docView Is Nothing Then Throw New Exception("View Object not set!")

      qPoints.Clear()
      _CurrentActiveObj = Nothing
      Me.NovoView.Controller.Tools(4).Enabled = False

      Me.NovoView.Controller.Tools(3).Enabled = False
      Me.NovoView.Controller.Tools(23).Enabled = False



      ' Each listed value is stored as it is; a value not listed keeps the previous tool in
      ' _NextShapeType.
      Select Case (aShapeType)
         Case Shapes.shpSELECT
            Me.NovoView.Controller.Tools(3).Enabled = True
            Me.NovoView.Controller.Tools(4).Enabled = True
            _NextShapeType = Shapes.shpSELECT

         Case Shapes.shpLINE
            _NextShapeType = Shapes.shpLINE
         Case Shapes.shpELLIPSE
            _NextShapeType = Shapes.shpELLIPSE
         Case Shapes.shpRECTANGLE
            _NextShapeType = Shapes.shpRECTANGLE
         Case Shapes.shpCLOUD
            _NextShapeType = Shapes.shpCLOUD
         Case Shapes.shpRPOLYGON
            _NextShapeType = Shapes.shpRPOLYGON
         Case Shapes.shpARROW
            _NextShapeType = Shapes.shpARROW

         Case Shapes.shpARC
            _NextShapeType = Shapes.shpARC
         Case Shapes.shpBEZIER
            _NextShapeType = Shapes.shpBEZIER
         Case Shapes.shpPOLYLINE
            _NextShapeType = Shapes.shpPOLYLINE
         Case Shapes.shpIPOLYGON
            _NextShapeType = Shapes.shpIPOLYGON
         Case Shapes.shpPICTUREBOX
            _NextShapeType = Shapes.shpPICTUREBOX
         ' Pan enables only tool 23 and records select, so no shape class is chosen and
         ' ProcessMouseMove draws nothing.
         Case Shapes.shpPAN
            Me.NovoView.Controller.Tools(3).Enabled = False
            Me.NovoView.Controller.Tools(4).Enabled = False
            Me.NovoView.Controller.Tools(23).Enabled = True
            _NextShapeType = Shapes.shpSELECT
         Case Shapes.shpSCALE
            _NextShapeType = Shapes.shpSCALE
         Case Shapes.shpDISTANCE
            _NextShapeType = Shapes.shpDISTANCE
         Case Shapes.shpANGLE
            _NextShapeType = Shapes.shpANGLE
         Case Shapes.shpTEXTBOX
            _NextShapeType = Shapes.shpTEXTBOX
         Case Shapes.shpTABLE
            _NextShapeType = Shapes.shpTABLE
         Case Shapes.shpPIPE
            _NextShapeType = Shapes.shpPIPE
         Case Shapes.shpPCURVE
            _NextShapeType = Shapes.shpPCURVE
         Case Shapes.shpSEGCLOUD
            _NextShapeType = Shapes.shpSEGCLOUD
         Case Shapes.shpBACKGROUNDMARQUEE
            _NextShapeType = Shapes.shpBACKGROUNDMARQUEE
         Case Shapes.shpCROP
            _NextShapeType = Shapes.shpCROP
         Case Shapes.shpERASER
            _NextShapeType = Shapes.shpERASER
      End Select

      _NextShape = CreateNextShape()
   End Sub

   ''' <summary>
   ''' Deselects everything and returns the class to instantiate for the current tool, or Nothing in
   ''' select mode; SetNextShape stores the result in _NextShape.
   ''' </summary>
   Friend Function CreateNextShape() As Type
      If docView Is Nothing Then Throw New Exception("View Object not set!")

      docView.Selection.DeselectAll()

      If Not (_NextShapeType = Shapes.shpPAN Or _NextShapeType = Shapes.shpSELECT) Then
         _LastShapeType = _NextShapeType

         ' Several tools share a class: polyline, irregular polygon and segment cloud all draw a
         ' NovoPolyLine preview, scale draws a NovoLine, and background marquee and crop both draw
         ' a NovoMarquee. ProcessMouseUp tells them apart by _NextShapeType.
         Select Case (_NextShapeType)
            Case Shapes.shpLINE : _NextShape = GetType(NovoLine)
            Case Shapes.shpELLIPSE : _NextShape = GetType(NovoEllipse)
            Case Shapes.shpRECTANGLE : _NextShape = GetType(NovoRectangle)
            Case Shapes.shpCLOUD : _NextShape = GetType(NovoCloud)
            Case Shapes.shpRPOLYGON : _NextShape = GetType(NovoPolygon)
            Case Shapes.shpARROW : _NextShape = GetType(NovoArrowHead)

            Case Shapes.shpARC : _NextShape = GetType(NovoArc)
            Case Shapes.shpBEZIER : _NextShape = GetType(NovoBezier)
            Case Shapes.shpPOLYLINE : _NextShape = GetType(NovoPolyLine)
            Case Shapes.shpIPOLYGON : _NextShape = GetType(NovoPolyLine)
            Case Shapes.shpPICTUREBOX : _NextShape = GetType(NovoPictureBox)
            Case Shapes.shpSCALE : _NextShape = GetType(NovoLine)
            Case Shapes.shpDISTANCE : _NextShape = GetType(NovoDistance)
            Case Shapes.shpANGLE : _NextShape = GetType(NovoAngle)
            Case Shapes.shpTEXTBOX : _NextShape = GetType(NovoTextBox)
            Case Shapes.shpTABLE : _NextShape = GetType(NovoTable)
            Case Shapes.shpPIPE : _NextShape = GetType(NovoPipe)
            Case Shapes.shpPCURVE : _NextShape = GetType(NovoPCurve)
            Case Shapes.shpSEGCLOUD : _NextShape = GetType(NovoPolyLine)
            Case Shapes.shpBACKGROUNDMARQUEE : _NextShape = GetType(NovoMarquee)
            Case Shapes.shpCROP : _NextShape = GetType(NovoMarquee)
            Case Shapes.shpERASER : _NextShape = GetType(NovoEraser)

         End Select

         Return _NextShape

      Else
         ' A Nothing class makes ProcessMouseMove return at once, so no shape is built in select
         ' mode.
         Return Nothing
      End If
   End Function

#Region "Public Properties"
   ''' <summary>
   ''' The setter ignores Nothing; otherwise it stores the object and raises DrawingComplete with
   ''' the current tool, passing the object ByRef to the handlers.
   ''' </summary>
   Friend Property ActiveShapeObject() As IEvbeniaObj
      Get
         Return _CurrentActiveObj
      End Get
      Set(ByVal Value As IEvbeniaObj)
         If Not Value Is Nothing Then
            _CurrentActiveObj = Value
            RaiseEvent DrawingComplete(Me, _NextShapeType, _CurrentActiveObj)
         End If
      End Set
   End Property
   Friend ReadOnly Property CurrentShape() As ToolboxPanel.Shapes
      Get
         Return _NextShapeType
      End Get
   End Property
   Friend ReadOnly Property CurrentShapeObject() As IEvbeniaObj
      Get
         Return _CurrentActiveObj
      End Get
   End Property
   ''' <summary>
   ''' Holds a mdGlobals.ChangedObject delegate; in this class it is only stored and returned.
   ''' </summary>
   Friend Property StatusEventHandler() As mdGlobals.ChangedObject
      Get
         Return _ChangeObjectDelegate
      End Get
      Set(ByVal Value As mdGlobals.ChangedObject)
         _ChangeObjectDelegate = Value
      End Set
   End Property
#End Region
   ''' <summary>
   ''' Left clicks record a point, and a right click with no points queued cancels the tool back to
   ''' select. A right click with points queued does nothing here, leaving ProcessMouseUp to finish
   ''' the shape. The function sets no return value, so it returns False.
   ''' </summary>
   Friend Function ProcessMouseDown(ByVal Buttons As System.Windows.Forms.MouseButtons, ByVal MousePoint As PointF) As Boolean

      If Buttons = System.Windows.Forms.MouseButtons.Left Then
         ' Clamps to the document: with a 100 by 80 document, a click at (-5, 120) is stored as
         ' (0, 80).
         If MousePoint.X < 0 Then MousePoint.X = 0
         If MousePoint.Y < 0 Then MousePoint.Y = 0
         If MousePoint.X > docView.Document.Width Then MousePoint.X = docView.Document.Width
         If MousePoint.Y > docView.Document.Height Then MousePoint.Y = docView.Document.Height

         qPoints.Enqueue(MousePoint)
      ElseIf Buttons = System.Windows.Forms.MouseButtons.Right And qPoints.Count = 0 Then

         ClearExistingItems(True)

      End If

   End Function

   ''' <summary>
   ''' Updates the shape under construction on every move. Returns True straight away when no shape
   ''' class is set (select or pan); otherwise it falls through and returns False.
   ''' </summary>
   Friend Function ProcessMouseMove(ByVal Buttons As System.Windows.Forms.MouseButtons, ByVal MousePoint As PointF, ByVal KeyShift As Boolean) As Boolean

      If _NextShape Is Nothing Then Return True

      If MousePoint.X < 0 Then MousePoint.X = 0
      If MousePoint.Y < 0 Then MousePoint.Y = 0

      ' Same clamp as in ProcessMouseDown; using >= gives the same point as >.
      If MousePoint.X >= docView.Document.Width Then MousePoint.X = docView.Document.Width
      If MousePoint.Y >= docView.Document.Height Then MousePoint.Y = docView.Document.Height

      If Not _NextShape Is Nothing Then
         ' The object is made lazily on the first move after a tool change or reset; a table also
         ' becomes _currentTable, and any other class clears it.
         If _CurrentActiveObj Is Nothing Then
            If Not _NextShape.Equals(GetType(NovoTable)) Then
               _CurrentActiveObj = Activator.CreateInstance(_NextShape)
               _currentTable = Nothing
            Else
               _CurrentActiveObj = Activator.CreateInstance(_NextShape, New Object() {4, 3})
               _currentTable = CType(_CurrentActiveObj, NovoTable)
               NovoTable._ctxtMenu = cntxtTable
            End If
         End If

         ' Rebuilds the object whenever its class no longer matches _NextShape, so a leftover
         ' object of another class is never drawn with the current tool.
         If Not _NextShape.Equals(_CurrentActiveObj.GetType()) Then
            If Not _NextShape.Equals(GetType(NovoTable)) Then
               _CurrentActiveObj = Activator.CreateInstance(_NextShape)
            Else
               _CurrentActiveObj = Activator.CreateInstance(_NextShape, New Object() {4, 3})
            End If
         End If

         ' Nothing is drawn until at least one point has been clicked; the object decides through
         ' CanDrawObject whether the mouse point and the queued points are enough.
         If qPoints.Count > 0 Then
            If _CurrentActiveObj.CanDrawObject(MousePoint, qPoints, KeyShift) Then
               _CurrentActiveObj.DrawObject(MousePoint, qPoints, KeyShift, False)
               ' The first successful draw adds the object to the active layer inside a new
               ' history transaction, which ClearExistingItems later commits, and marks drawing as
               ' not done.
               If Not _CurrentActiveObj.IsInDocument Then
                  docView.Document.HistoryService.StartTransaction("Adding Object")
                  _CurrentActiveObj.AddToDocument(docView.Document.ActiveLayer)
                  lastAddedObj = CType(_CurrentActiveObj, Nevron.Diagram.NModel).UniqueId
                  _DrawingDone = False
                  If _NextShapeType = Shapes.shpERASER Then
                     RaiseEvent PopulateProp()
                  End If
               End If

            End If
         End If
         ' While the left button is held, the eraser queues every move point, so its path follows
         ' the drag rather than separate clicks.
         If _NextShapeType = Shapes.shpERASER And Control.MouseButtons = MouseButtons.Left Then
            qPoints.Enqueue(MousePoint)
         End If
      End If

   End Function


   ''' <summary>
   ''' Finishes or cancels the shape for the current tool. Most branches set ActiveShapeObject,
   ''' which raises DrawingComplete, and then call ClearExistingItems. Branches that use Exit
   ''' Function skip the final line that marks drawing done.
   ''' </summary>
   Friend Function ProcessMouseUp(ByVal Buttons As System.Windows.Forms.MouseButtons, ByVal MousePoint As PointF) As Boolean
      Dim IPoly As NovoIrregularPolygon
      Dim nvSegCloud As NovoSegCloud

      Select Case _NextShapeType
         ' A right click closes the outline: the polyline preview is removed by lastAddedObj and
         ' replaced by a polygon, or by a segment cloud built from a copy of the queue plus the
         ' release point. With fewer than 3 points nothing is closed and the function leaves.
         Case Shapes.shpIPOLYGON, Shapes.shpSEGCLOUD
            If Buttons = Windows.Forms.MouseButtons.Right Then
               If CType(_CurrentActiveObj, NovoPolyLine).Points.Length >= 3 Then
                  IPoly = New NovoIrregularPolygon(CType(_CurrentActiveObj, NovoPolyLine).Points)
                  ' Fill and border colours come from the colour panel on the main form.
                  IPoly.FillColour = mainFrm.pnlColour.FillColour
                  IPoly.StrokeColour = mainFrm.pnlColour.BorderColour
                  docView.Document.ActiveLayer.RemoveChild(CType(docView.Document.ActiveLayer.GetChildFromUniqueId(lastAddedObj), Nevron.Dom.INNode))

                  If _NextShapeType = Shapes.shpIPOLYGON Then
                     _NextShapeType = Shapes.shpIPOLYGON
                     _CurrentActiveObj = IPoly
                  Else
                     ' Cloning keeps qPoints intact until ClearExistingItems clears it; with three
                     ' clicks and the release point, the segment cloud gets four points.
                     Dim newQueue As Queue = qPoints.Clone
                     newQueue.Enqueue(MousePoint)
                     nvSegCloud = New NovoSegCloud(newQueue)

                     _NextShapeType = Shapes.shpSEGCLOUD
                     _CurrentActiveObj = nvSegCloud
                  End If
                  _CurrentActiveObj.AddToDocument(docView.Document.ActiveLayer)
                  lastAddedObj = CType(_CurrentActiveObj, Nevron.Diagram.NModel).UniqueId
                  If _CurrentActiveObj.IsInDocument AndAlso Not _CurrentActiveObj Is Nothing Then
                     Me.ActiveShapeObject = _CurrentActiveObj
                  End If
                  ClearExistingItems(False)
               Else
                  Exit Function
               End If

            End If

         ' Crop finishes on any button release and returns before DrawingDone is set.
         Case Shapes.shpCROP
            CropRec()
            Exit Function
         ' Polylines and curves keep taking points on left clicks and finish only on a
         ' right-button release.
         Case Shapes.shpPOLYLINE, Shapes.shpPCURVE
            If Buttons = Windows.Forms.MouseButtons.Right Then
               If _CurrentActiveObj.IsInDocument AndAlso Not _CurrentActiveObj Is Nothing Then
                  Me.ActiveShapeObject = _CurrentActiveObj
               End If
               ClearExistingItems(False)

            End If
         ' The eraser finishes on a right-button release, raising SetMarkup first.
         Case Shapes.shpERASER
            If Buttons = Windows.Forms.MouseButtons.Right Then
               RaiseEvent SetMarkup()

               If _CurrentActiveObj.IsInDocument AndAlso Not _CurrentActiveObj Is Nothing Then
                  Me.ActiveShapeObject = _CurrentActiveObj
               End If
               ClearExistingItems(False)
            End If
         ' Completes after the third click: the preview is removed and a NovoAngle is built from
         ' the three points in click order, since the queue is first-in first-out.
         Case Shapes.shpANGLE
            If qPoints.Count = 3 Then
               docView.Document.ActiveLayer.RemoveChild(CType(_CurrentActiveObj, Nevron.Dom.INNode))
               Dim ptAr(2) As PointF
               ptAr(0) = qPoints.Dequeue
               ptAr(1) = qPoints.Dequeue
               ptAr(2) = qPoints.Dequeue
               _CurrentActiveObj = New NovoAngle(ptAr)
               _CurrentActiveObj.AddToDocument(docView.Document.ActiveLayer)
               If _CurrentActiveObj.IsInDocument AndAlso Not _CurrentActiveObj Is Nothing Then
                  Me.ActiveShapeObject = _CurrentActiveObj
               End If
               ClearExistingItems(False)
            End If
         ' A pipe finishes once three points have been clicked, and its preview object is kept as
         ' the result.
         Case Shapes.shpPIPE
            If qPoints.Count = 3 Then
               If _CurrentActiveObj.IsInDocument AndAlso Not _CurrentActiveObj Is Nothing Then
                  Me.ActiveShapeObject = _CurrentActiveObj
               End If
               ClearExistingItems(False)
            End If

         ' A right click abandons the scale line and keeps the scale tool.
         Case Shapes.shpSCALE
            If Buttons = Windows.Forms.MouseButtons.Right Then
               If _CurrentActiveObj.IsInDocument Then docView.Document.ActiveLayer.RemoveChild(CType(_CurrentActiveObj, Nevron.Dom.INNode))
               If _CurrentActiveObj.IsInDocument AndAlso Not _CurrentActiveObj Is Nothing Then
                  Me.ActiveShapeObject = _CurrentActiveObj
               End If
               ClearExistingItems(False)
               Exit Function
            End If

            ' The measured line's length is rounded to two places (12.3456 shows as 12.35) and
            ' offered as the default distance; on OK, the dialog's SetScale applies the value and
            ' ScaleChanged is raised.
            If _CurrentActiveObj.IsInDocument AndAlso TypeOf _CurrentActiveObj Is NovoLine Then
               Dim frmDistance As New frmDistanceScale
               frmDistance.lbLength.Text = (Math.Round(CType(_CurrentActiveObj, Nevron.Diagram.NLine).Length, 2)).ToString
               frmDistance.tbDistance.Text = frmDistance.lbLength.Text
               frmDistance.cUnits = docView.Document.CustomWorldMeasurementUnit
               Dim dRes As DialogResult = frmDistance.ShowDialog(docView)
               If dRes = Windows.Forms.DialogResult.OK Then
                  frmDistance.SetScale()
                  RaiseEvent ScaleChanged(Me)
               End If
               frmDistance.Dispose()


               ' The measuring line is removed from the layer after the dialog closes, and the
               ' tool then returns to select.
               If docView.Document.ActiveLayer.GetChildFromUniqueId(CType(_CurrentActiveObj, Nevron.Diagram.NModel).UniqueId) IsNot Nothing Then docView.Document.ActiveLayer.RemoveChild(CType(_CurrentActiveObj, Nevron.Dom.INNode))
               If _CurrentActiveObj.IsInDocument AndAlso Not _CurrentActiveObj Is Nothing Then
                  Me.ActiveShapeObject = _CurrentActiveObj
               End If

               ClearExistingItems(True)
               SetNextShape(Shapes.shpSELECT)
            End If
         ' Runs once the picture box is in the document; JPEG or bitmap files may be chosen.
         Case Shapes.shpPICTUREBOX
            If _CurrentActiveObj.IsInDocument Then
               Dim fDlg As New System.Windows.Forms.OpenFileDialog
               fDlg.Filter = "Jpeg Files|*.jpg|Bitmap Files|*.Bmp"

               Dim dRes = fDlg.ShowDialog(docView)

               If dRes = Windows.Forms.DialogResult.OK Then
                  If System.IO.File.Exists(fDlg.FileName) Then
                     Dim ifFill As New Nevron.GraphicsCore.NImageFillStyle(fDlg.FileName)
                     Dim pbName As String = CType(_CurrentActiveObj, NovoPictureBox).Name

                     ' The box is looked up in the active layer by its Name and given the file
                     ' path.
                     Dim selectedShape As NovoPictureBox = docView.Document.ActiveLayer.GetChildByName(pbName)

                     selectedShape.setPicturePath(fDlg.FileName)
                  End If
               Else
                  ' Cancelling the dialog removes the empty box.
                  docView.Document.ActiveLayer.RemoveChild(CType(_CurrentActiveObj, Nevron.Dom.INNode))
               End If
               If _CurrentActiveObj.IsInDocument AndAlso Not _CurrentActiveObj Is Nothing Then
                  Me.ActiveShapeObject = _CurrentActiveObj
               End If
               ClearExistingItems(False)
            End If
         ' Background marquee: a right click discards the marquee and raises SetMarkup. Any
         ' release then raises DrawingComplete, enables the main form's copy-background menu item
         ' and resets for another marquee.
         Case Shapes.shpBACKGROUNDMARQUEE

            If Buttons = Windows.Forms.MouseButtons.Right Then
               If Not _CurrentActiveObj Is Nothing AndAlso _CurrentActiveObj.IsInDocument Then
                  docView.Document.ActiveLayer.RemoveChild(CType(_CurrentActiveObj, Nevron.Dom.INNode))
                  RaiseEvent SetMarkup()
               End If
            End If
            RaiseEvent DrawingComplete(Me, _NextShapeType, _CurrentActiveObj)
            mainFrm.mnCopyBackground.Enabled = True
            ClearExistingItems(False)

         ' Other tools: a right-button release removes the shape in progress and keeps the tool.
         ' Any other release finishes the shape and, if it reached the document, resets for the
         ' next one.
         Case Else
            If Buttons = Windows.Forms.MouseButtons.Right Then
               If _CurrentActiveObj IsNot Nothing AndAlso _CurrentActiveObj.IsInDocument Then
                  docView.Document.ActiveLayer.RemoveChild(CType(_CurrentActiveObj, Nevron.Dom.INNode))
               End If
               If _CurrentActiveObj.IsInDocument AndAlso Not _CurrentActiveObj Is Nothing Then
                  Me.ActiveShapeObject = _CurrentActiveObj
               End If
               ClearExistingItems(False)
               Exit Function
            Else
               If _CurrentActiveObj.IsInDocument AndAlso Not _CurrentActiveObj Is Nothing Then
                  Me.ActiveShapeObject = _CurrentActiveObj
               End If
               ' The second argument is True only for a left-button release.
               If _CurrentActiveObj.IsInDocument Then ClearExistingItems(False, (Buttons = MouseButtons.Left))
            End If
      End Select

      _DrawingDone = True

   End Function

   ''' <summary>
   ''' With an empty active layer, only the events are raised. Otherwise the last child of the layer
   ''' is removed (with three children, the one at index 2) and SetBackGround is raised. An opaque
   ''' rectangle with Weight 0, filled with the panel's fill colour, is then added over the
   ''' marquee's bounds.
   ''' </summary>
   Private Sub CropRec()

      If docView.Document.ActiveLayer.ChildrenCount(Nothing) = 0 Then  ' If no background image, nothing would be cropped
         RaiseEvent SetMarkup()
         RaiseEvent DrawingComplete(Me, _NextShapeType, _CurrentActiveObj)
         ClearExistingItems(False)

      Else

         docView.Document.ActiveLayer.RemoveChildAt(docView.Document.ActiveLayer.ChildrenCount(Nothing) - 1) ' Remove old background image
         RaiseEvent SetBackGround() ' ReDraw the background using cropped image
         Dim newR As New NovoRectangle
         newR.Bounds = CType(_CurrentActiveObj, Nevron.Diagram.NModel).Bounds

         newR.Weight = 0
         newR.Style.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(Color.FromArgb(255, mainFrm.pnlColour.FillColour.R, mainFrm.pnlColour.FillColour.G, mainFrm.pnlColour.FillColour.B))
         docView.Document.ActiveLayer.AddChild(newR)

         RaiseEvent SetMarkup()
         RaiseEvent DrawingComplete(Me, _NextShapeType, _CurrentActiveObj)
         ClearExistingItems(False)
      End If


   End Sub
   ''' <summary>
   ''' Each menu handler does nothing without a current table or a selected cell; merges start from
   ''' the selected cell's StartX and StartY.
   ''' </summary>
   Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuContextMergeRight.Click

      If Me._currentTable Is Nothing Then Exit Sub
      If _currentTable.SelectedCell Is Nothing Then Exit Sub

      _currentTable.mergeCellRight(_currentTable.SelectedCell.StartX, _currentTable.SelectedCell.StartY)
   End Sub


   Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuContextMergeDown.Click

      If Me._currentTable Is Nothing Then Exit Sub
      If _currentTable.SelectedCell Is Nothing Then Exit Sub

      _currentTable.mergeCellDown(_currentTable.SelectedCell.StartX, _currentTable.SelectedCell.StartY)
   End Sub

   ''' <summary>
   ''' Row insertion and deletion pass the selected cell's StartY.
   ''' </summary>
   Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuContextInsertRow.Click

      If Me._currentTable Is Nothing Then Exit Sub
      If _currentTable.SelectedCell Is Nothing Then Exit Sub
      _currentTable.InsertRow(_currentTable.SelectedCell.StartY)
   End Sub

   Private Sub MenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuContextDeleteRow.Click

      If Me._currentTable Is Nothing Then Exit Sub
      If _currentTable.SelectedCell Is Nothing Then Exit Sub

      _currentTable.DeleteRow(_currentTable.SelectedCell.StartY)
   End Sub

   ''' <summary>
   ''' Column insertion and deletion pass the selected cell's StartX.
   ''' </summary>
   Private Sub MenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuContextInsertcolunm.Click


      If Me._currentTable Is Nothing Then Exit Sub
      If _currentTable.SelectedCell Is Nothing Then Exit Sub

      _currentTable.InsertCol(_currentTable.SelectedCell.StartX)
   End Sub

   Private Sub MenuItem6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuContextDeletecolunm.Click

      If Me._currentTable Is Nothing Then Exit Sub
      If _currentTable.SelectedCell Is Nothing Then Exit Sub

      _currentTable.DeleteCol(_currentTable.SelectedCell.StartX)
   End Sub
End Class
