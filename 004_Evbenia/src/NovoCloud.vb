Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports System.Collections.Generic
Imports System.ComponentModel


''' <summary>
''' Cloud vertex with its own caption label and four ports (top, bottom, left, right); sizes are
''' shown multiplied by the drawing scale factor.
''' </summary>
<Serializable()> _
Friend Class NovoCloud
 Inherits NGraphVertex
 Implements IEvbeniaObj

#Region "Private Vars"

 Private _AddedToDoc As Boolean = False
 Private LastDrawn As NGraphVertex
 Private _LineEndSize As Integer
 Private SupportsTrans As Boolean = True
#End Region

 Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone
  Dim retval As New NovoCloud()
  retval.Rotation = Rotation
  retval.Style.FillStyle = CType(CType(style.FillStyle, Nevron.[Dom].NAttribute).Clone(), NFillStyle)
  retval.Style.StrokeStyle = CType(CType(style.StrokeStyle, Nevron.[Dom].NAttribute).Clone(), NStrokeStyle)

  ' Going through myText also fills _Text, so saveText on the copy returns the caption.
  retval.myText = _textLabel.Text
  retval._textLabel.TextStyle = CType(CType(_textLabel.TextStyle, Nevron.[Dom].NAttribute).Clone(), NTextStyle)
  retval._textLabel.rect = _textLabel.rect

  retval.Bounds = Me.bounds


  Return retval

 End Function

 Public Sub New()
  MyBase.New(New myCloud(New CloudGeometry()))
  Me.TranslateDestinationVertices = False
  ' remove the default label of the
  ' base vertex so we can add our own
  ' - Caption Label
  Labels.RemoveChildAt(0)

  ' create a caption label for the vertex shape
  _textLabel = New NovoLabel()

  ' set the vertex bounds
  _textLabel.Rect = bounds

  ' use the default text font in black
  _textLabel.TextStyle = New NTextStyle(mdGlobals.mainFrm.Dfont, Color.Black)

  ' add the caption label to the vertex
  AddHandler _textLabel.DoneEditing, New NovoLabel.DoneEditingEventHandler(AddressOf DoneEditing)
  Labels.AddChild(_textLabel)

  ' set the default label unique id
  ' this will make this label the default one
  Labels.DefaultLabelUniqueId = _textLabel.UniqueId

  ' initialize the ports
  Me.setports()

  Me.AutoUpdateModelBounds = True

  ' set the shape style
  style.StrokeStyle = New NStrokeStyle(2, mdGlobals.mainFrm.pnlColour.FillColour)
  style.FillStyle = New NColorFillStyle(mdGlobals.mainFrm.pnlColour.FillColour)
 End Sub

 Public Overrides Function Clone() As Object
  Dim ss As New Nevron.Diagram.NTextPaintInfo()

  ' The base copy keeps the caption, so it is blanked here; a copy starts with no text.
  Dim clonedVertex As NovoCloud = DirectCast(MyBase.Clone(), NovoCloud)

  'clear the text of the cloned vertex
  clonedVertex.Text = ""

  Return clonedVertex
 End Function

 Protected Overrides Sub OnBoundsChanged()
  MyBase.OnBoundsChanged()

  'if our label is not initialized then we leave
  If TextLabel Is Nothing Then
   ' The base constructor can raise this before _textLabel is assigned in New.
   Return
  End If

  ' we must adjust the label bounds here
  TextLabel.Rotation = Rotation
 End Sub

#Region "Private Member"

 Private _Text As String

#End Region

 ''' <summary>
 ''' PointsQueue must not be empty, since Peek on an empty Queue throws; its head is the drag start
 ''' point.
 ''' </summary>
 Public Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
  'start by looking at the first point in our points list
  Dim StartPoint As Object = PointsQueue.Peek

  ' The click must fall strictly inside the drawing page; the edges themselves are rejected.
  If ClickPoint.X <= 0 Then
   Return False
  ElseIf ClickPoint.Y <= 0 Then
   Return False
  ElseIf mdGlobals.mainFrm.pnlView.drawDocument.Width <= ClickPoint.X Then
   Return False
  ElseIf mdGlobals.mainFrm.pnlView.drawDocument.Height <= ClickPoint.Y Then
   Return False
  Else
   ' A drag with zero width or zero height cannot make a shape.
   Return Not (ClickPoint.X - StartPoint.X = 0 Or ClickPoint.Y - StartPoint.Y = 0)
  End If
 End Function

 ''' <summary>
 ''' Returns the top-left corner of the box spanned by the two points, e.g. (10,40) and (30,20) give
 ''' (10,20).
 ''' </summary>
 Public Function CheckPoint(ByVal StartPoint As PointF, ByVal Endpoint As PointF) As PointF
  'start by initializing the return value
  Dim retval As PointF

  'compute the retval with some crafty use of the IIf function
  retval.X = CType(IIf(StartPoint.X < Endpoint.X, StartPoint.X, Endpoint.X), Single)
  retval.Y = CType(IIf(StartPoint.Y < Endpoint.Y, StartPoint.Y, Endpoint.Y), Single)

  Return retval
 End Function

 ''' <summary>
 ''' Sets the label to edit
 ''' </summary>
 Public Sub SetLabelToEdit()
  ' first enter edit mode
  ' -----------
  ' we must set the label resolution in order to convert
  ' the label font to be ready to edit in its current view
  ' resolution
  If Me.GetDocument IsNot Nothing Then
   _textLabel.Resolution = Me.GetDocument.Resolution

   ' next set the label edit font
   _textLabel.SetEditFont()

   ' last we must refresh all views so the updated font can be seen
   Document.SmartRefreshAllViews()
  End If
 End Sub
 Public Sub DoneEditing(ByVal sender As Object)
  ' first leave edit mode
  ' ----------
  If Me.GetDocument IsNot Nothing Then
   ' end the edit mode on the drawing view
   mdGlobals.mainFrm.pnlView.DrawingView.ResetEdit()

   ' next set the label display font
   _textLabel.SetDisplayFont()
  End If
 End Sub

#Region "Text"
 Friend ReadOnly Property saveText() As String
  Get
   Return _Text
  End Get
 End Property
#End Region

 Protected Overrides Function OnBoundsChanging(ByVal newBounds As System.Drawing.RectangleF) As Boolean
  ' Adjust the bounds of the label to match fit to the
  ' bounds of the cloud shape
  _textLabel.Rect = newBounds

  ' invalidate the label so they get repainted
  ' this will make sure the label caption is redrawn properly

  _textLabel.Invalidate()

  ' let the base handle the rest
  Return MyBase.OnBoundsChanging(newBounds)
 End Function

 'draw a cloud shape
 Public Function DrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) Implements IEvbeniaObj.DrawObject
  ' Each draw takes the current palette colours.
  FillColour = mdGlobals.mainFrm.pnlColour.FillColour
  StrokeColour = mdGlobals.mainFrm.pnlColour.BorderColour

  If Me.CanDrawObject(ClickPoint, PointsQueue, shiftKey) = True Then
   Dim newSize As SizeF
   'if we are here then we can go ahead and draw the shape

   Dim retval As NovoCloud = Me
   ' Using the top-left corner as origin keeps the size positive when dragging up or left.
   Dim newStartPoint As PointF = retval.CheckPoint(DirectCast(PointsQueue.Peek, PointF), ClickPoint)

   Dim firstPoint As PointF = PointsQueue.Peek

   ' we must check to see if we have an even square box
   If shiftKey = True Then
    ' With shift held both sides get the same length, e.g. a drag of 30 across and 10 down gives a
    ' 30 by 30 square.
    newSize = New SizeF(CSng(IIf(Math.Abs(ClickPoint.X - firstPoint.X) > Math.Abs(ClickPoint.Y - firstPoint.Y), Math.Abs(ClickPoint.X - firstPoint.X), Math.Abs(ClickPoint.Y - firstPoint.Y))), CSng(IIf(Math.Abs(ClickPoint.X - firstPoint.X) > Math.Abs(ClickPoint.Y - firstPoint.Y), Math.Abs(ClickPoint.X - firstPoint.X), Math.Abs(ClickPoint.Y - firstPoint.Y))))
   Else
    newSize = New SizeF(Math.Abs(ClickPoint.X - firstPoint.X), Math.Abs(ClickPoint.Y - firstPoint.Y))
   End If

   Dim newBounds As New RectangleF(newStartPoint, newSize)

   ' need to set the new bounds to give us something to redraw
   Me.bounds = newBounds
   Return Me
  Else
   Dim firstPoint As PointF = PointsQueue.Peek
   ' A rejected drag still sets a 1 by 1 box, so the bounds are never empty.
   Dim newSize As New SizeF(1, 1)
   Dim newBounds As New RectangleF(Me.StartPoint, newSize)

   ' need to set the new bounds to give us something to redraw
   Me.bounds = newBounds
   Return Me

  End If

 End Function

#Region "Appearance"
 Private _textLabel As NovoLabel

#End Region

#Region "Style Properties"
 <Category("Style")> _
 <[Property]("Border Weight", "1,2,3,4,5,6,7,8,9")> _
 <Description("Set the stroke weight for this Border")> _
 Public Property Weight() As Integer
  Get
   If style.StrokeStyle Is Nothing Then
    style.StrokeStyle = New NStrokeStyle(1, mdGlobals.mainFrm.pnlColour.BorderColour)
   End If
   ' CInt rounds to the nearest whole number with halves going to even, so a width of 2.5 reads as
   ' 2.
   Return CInt(style.StrokeStyle.Width.Value)
  End Get
  Set(ByVal Value As Integer)
   If style.StrokeStyle Is Nothing Then
    style.StrokeStyle = New NStrokeStyle(Value, mdGlobals.mainFrm.pnlColour.BorderColour)
   End If

   ' A missing stroke style is created first, so this line never works on Nothing.
   style.StrokeStyle.Width = New NLength(Value)
  End Set
 End Property
 Public Property StrokeColour() As Color
  Get
   If style.StrokeStyle Is Nothing Then
    style.StrokeStyle = New NStrokeStyle(1, mdGlobals.mainFrm.pnlColour.BorderColour)
   End If
   Return style.StrokeStyle.Color
  End Get
  Set(ByVal Value As Color)
   If style.StrokeStyle Is Nothing Then
    style.StrokeStyle = New NStrokeStyle(1, Value)
   End If
   style.StrokeStyle.Color = Value
  End Set
 End Property
 <Category("Style")> _
 <[Property]("Border Type", "Solid,Dash,Dot,DashDot")> _
 <Description("Set the line type for this Border")> _
 Public Property LType() As LinePattern
  Get
   Return style.StrokeStyle.Pattern
  End Get
  Set(ByVal Value As LinePattern)

   style.StrokeStyle.Pattern = Value
  End Set
 End Property
 Public Property FillColour() As Color
  Get
   If style.StrokeStyle Is Nothing Then
    style.FillStyle = New NColorFillStyle(Color.Black)
   End If

   Return style.FillStyle.GetPrimaryColor()
  End Get
  Set(ByVal Value As Color)
   ' Any fill, gradient or not, is replaced by a solid colour.
   style.FillStyle = New NColorFillStyle(Value)
  End Set
 End Property
 <Category("Style")> _
 <[Property]("Text Colour", "Red,Green,White,Black")> _
 <Description("Set the Text colour for this Shape")> _
 Public Overridable Property TextColour() As Color
  Get
   If _textLabel.TextStyle.FillStyle Is Nothing Then
    _textLabel.TextStyle = New NTextStyle(myFont, Color.Black)
   End If
   Return _textLabel.Colour
  End Get
  Set(ByVal Value As Color)
   _textLabel.Colour = Value
  End Set
 End Property
#End Region

 ''' <summary>
 ''' Get the vertex shape type
 ''' </summary>
 Public ReadOnly Property ShapeType() As ToolboxPanel.Shapes
  Get
   Return ToolboxPanel.Shapes.shpCLOUD
  End Get
 End Property

#Region "Location"
 <Category("Location")> _
 <[Property]("Top", "T")> _
 <Description("Set the top point of this Object")> _
 Public Property myTop() As Single
  Get

   ' Rounded to two places for display, e.g. 12.3456 reads as 12.35.
   Return CType(System.Math.Round(CType(Me.Location.Y, Double), 2), Single)
  End Get
  Set(ByVal Value As Single)
   Me.Location = New PointF(Me.Location.X, Value)
  End Set
 End Property
 <Category("Location")> _
 <[Property]("Left", "T")> _
 <Description("Set the left point of this Object")> _
 Public Property myLeft() As Single
  Get
   Return CType(System.Math.Round(CType(Me.Location.X, Double), 2), Single)
  End Get
  Set(ByVal Value As Single)
   Me.Location = New PointF(Value, Me.Location.Y)
  End Set
 End Property
 <Category("Location")> _
 <[Property]("Rotation", "T")> _
 <Description("Set the Rotation of this Object")> _
 Public Property Rotation() As Single
  Get
   ' Transform rotation is in radians; 57.2957795 is 180/pi, so 1.5708 reads as 90.
   Dim ret As Single = CType(System.Math.Round(Me.Transform.Rotation * 57.2957795, 2), Single)
   Return ret
  End Get
  Set(ByVal Value As Single)
   If IsNumeric(Value) Then
    ' Rotates by the difference from the current angle, so Value is the absolute angle: from 30 to
    ' 45 turns by 15.
    Me.Transform.Rotate(Value - Rotation, Center)
    MyBase.StencilTransform(Me.Transform)
   End If
  End Set
 End Property
#End Region

#Region "Size"

 Friend _Height As Single
 <Category("Size")> _
 <[Property]("Height", "T")> _
 <Description("Set the Height of this Object")> _
 Public Property myHeight() As String
  Get
   ' Height is the distance between ports 0 and 1, which depends on setports adding top then
   ' bottom first.
   Dim Hline As NLine = New NLine(DirectCast(Me.Ports.GetChildAt(0), NPort).Center, DirectCast(Me.Ports.GetChildAt(1), NPort).Center)
   ' Model length times the scale factor gives document units, e.g. 25 at factor 2 shows as 50.
   _Height = CType(System.Math.Round(CType(Hline.Length * mdGlobals._CurrentScaleFactor, Double), 2), Single)
   Return _Height.ToString() & mdGlobals.mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation.ToString()
  End Get
  Set(ByVal Value As String)
   Dim tmpcount As Integer = Value.Length
   Dim tmpValue As String = Value
   Dim tmpRot As Single
   Dim tmpCenter As PointF
   tmpRot = Rotation
   tmpCenter = Center
   ' Trailing characters are dropped one at a time until the rest is numeric, so "25.5mm" becomes
   ' "25.5".
   If Not IsNumeric(Value) Then
    Do While tmpcount > 0
     tmpValue = tmpValue.Remove(tmpValue.Length - 1, 1)
     If IsNumeric(tmpValue) Then
      Exit Do
     End If
     tmpcount -= 1
    Loop
   End If
   If Not IsNumeric(tmpValue) Then Exit Property

   ' The shape is turned back to zero about the saved centre, resized, then turned back again, so
   ' the new height applies along the shape's own axis.
   MyBase.Transform.Rotate(-tmpRot, tmpCenter)
   MyBase.StencilTransform(MyBase.Transform)

   ' The entered value is divided by the scale factor to get model units, e.g. 50 at factor 2 sets
   ' 25.
   Height = CType(System.Math.Round(CType(tmpValue, Double), 2) / mdGlobals._CurrentScaleFactor, Single)
   MyBase.Transform.Rotate(tmpRot, tmpCenter)
   MyBase.StencilTransform(MyBase.Transform)

   ' Reading myHeight recomputes _Height from the new port positions.
   Dim gval As Object = Me.myHeight
  End Set
 End Property

 Friend _Width As Single
 <Category("Size")> _
 <[Property]("Width", "T")> _
 <Description("Set the Width of this Object")> _
 Public Property myWidth() As String
  Get
   ' Width is the distance between ports 2 and 3, the left and right ports from setports.
   Dim line As New NLine(DirectCast(Me.Ports.GetChildAt(2), NPort).Center, DirectCast(Me.Ports.GetChildAt(3), NPort).Center)
   Return System.Math.Round(CType(line.Length * mdGlobals._CurrentScaleFactor, Double), 2).ToString & mdGlobals.mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit.Abbreviation
  End Get
  Set(ByVal Value As String)
   Dim tmpcount As Integer = Value.Length
   Dim tmpValue As String = Value
   Dim tmpRot As Single
   Dim tmpCenter As PointF
   tmpRot = Rotation
   tmpCenter = Center
   If Not IsNumeric(Value) Then
    Do While tmpcount > 0
     tmpValue = tmpValue.Remove(tmpValue.Length - 1, 1)
     If IsNumeric(tmpValue) Then
      Exit Do
     End If
     tmpcount -= 1
    Loop
   End If
   If Not IsNumeric(tmpValue) Then Exit Property

   MyBase.Transform.Rotate(-tmpRot, tmpCenter)
   MyBase.StencilTransform(MyBase.Transform)

   Width = CType(System.Math.Round(CType(tmpValue, Double), 2) / mdGlobals._CurrentScaleFactor, Single)
   MyBase.Transform.Rotate(tmpRot, tmpCenter)
   MyBase.StencilTransform(MyBase.Transform)
  End Set
 End Property
 Public ReadOnly Property Area() As Double
  Get

   ' Model width times model height, with no scale factor applied, rounded to two places.
   Return System.Math.Round(CType(Me.Width * Me.Height, Double), 2)
  End Get
 End Property

#End Region

#Region "Text"

 <Category("Text")> _
 <[Property]("Text", "T")> _
 <Description("Set the text of this Object")> _
 Public Property myText() As String
  Get
   Return Me.Text
  End Get
  Set(ByVal Value As String)
   Me.Text = Value.ToString
   _Text = Value.ToString
  End Set
 End Property

 <Category("Text")> _
 <[Property]("Font", "F")> _
 <Description("Set the font style of the text")> _
 Public Overridable Property myFont() As Font Implements IEvbeniaObj.myFont
  Get
   If _textLabel.TextStyle Is Nothing Then
    _textLabel.TextStyle = New NTextStyle(New Font("Verdana", 12, FontStyle.Regular, GraphicsUnit.Point))
   End If

   ' Every read rebuilds the font in points and replaces the label's font with it, keeping the
   ' rest of the text style.
   Dim fnt As New Font(_textLabel.TextStyle.FontStyle.Name, CType(_textLabel.TextStyle.FontStyle.EmSize.Value, Single), _textLabel.TextStyle.FontStyle.Style, GraphicsUnit.Point)
   _textLabel.TextStyle.FontStyle = New NFontStyle(fnt.Name, fnt.SizeInPoints, fnt.Style)
   Return fnt
  End Get
  Set(ByVal Value As Font)
   _textLabel.TextStyle = New NTextStyle(Value)
  End Set
 End Property

#End Region

 Public ReadOnly Property GetDocument() As NDrawingDocument
  Get
   Dim i As Integer
   Dim root As Object = Me.RootNode ''We are going up the tree to find the Document Think of the document as the root of everything
   ' Climbs at most five RootNode steps; if no document is reached, the last node reached is
   ' returned.
   While Not TypeOf root Is NDrawingDocument And i < 5
    root = root.rootnode
    i += 1
   End While
   Return root
  End Get
 End Property

 ''' <summary>
 ''' Handles wrapped Nevron NovoLabels
 ''' </summary>
 Public Property TextLabel() As NovoLabel

  Get
   Return _textLabel
  End Get
  Set(ByVal value As NovoLabel)
   _textLabel = value
  End Set
 End Property

 Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
  Get
   Return SupportsTrans
  End Get
 End Property
 Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
  Get
   Return _AddedToDoc
  End Get
  Set(ByVal value As Boolean)
   _AddedToDoc = value
  End Set
 End Property
 Public Function AddToDocument(ByRef aDoc As NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
  _AddedToDoc = True
  aDoc.AddChild(Me)
   Return True
 End Function
 Private _Units As String
 Public Property Units() As String
  Get
   ' With no units set, "mm" is stored and returned.
   If _Units Is Nothing Then
    _Units = "mm"
   End If
   Return _Units
  End Get
  Set(ByVal value As String)
   _Units = value
  End Set
 End Property



 Public Function setports()
  ' Removing from the last index down keeps the remaining indexes valid.
  For i As Integer = ports.ChildrenCount(Nothing) - 1 To 0 Step -1
   ports.RemoveChildAt(i)
  Next

  ' add all vertex ports based on
  ' the vertex bounds
  ' top port
  Dim port3 As New NPort(New PointF(Center.X, ModelBounds.Top))
  ' bottom port
  Dim port3b As New NPort(New PointF(Center.X, ModelBounds.Bottom))
  ' left port
  Dim port4 As NPort = Nothing
  port4 = New NPort(New PointF(ModelBounds.Left, Center.Y))
  ' right port
  Dim port5 As New NPort(New PointF(ModelBounds.Right, Center.Y))
  Ports.AddChild(port3)
  Ports.AddChild(port3b)
  Ports.AddChild(port4)
  Ports.AddChild(port5)
 End Function
End Class
