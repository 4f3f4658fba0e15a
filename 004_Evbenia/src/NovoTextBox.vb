' Implements a rectangular diagram vertex, built on the Nevron diagram library, that serves as an
' editable text box. A custom expanding label replaces the vertex's default label, and
' OnBoundsChanging copies each proposed bounds into that label, so box and text area move
' together. The box is created by dragging: the caller passes a queue whose head is the start
' point, and DrawObject turns each pointer position into bounds, with CanDrawObject and CheckPoint
' handling zero-size drags and Shift squares. Text editing runs SetLabelToEdit and then the
' label's DoneEditing event, which refits the box to the text. Several members read shared state
' from mainFrm and pause the document's history service around their changes.
#Region "Imports"

Imports Nevron.GraphicsCore
Imports Nevron.Diagram
Imports Nevron.Dom
Imports System.Drawing
#End Region


''' <summary>
''' Its IEvbeniaObj members cover drawing by drag, cloning, adding to a layer, font access and the
''' transparency flag.
''' </summary>
<Serializable()> Friend Class NovoTextBox
    Inherits NGraphVertex
    Implements IEvbeniaObj

    Private LastDrawn As Nevron.Diagram.NGraphVertex
    ''' <summary>
    ''' Only the myText setter writes this, so text changed by the label editor or by the
    ''' constructor's Text assignment is not copied here; after construction it stays Nothing until
    ''' myText is set.
    ''' </summary>
    Private _Text As String
    Private _LineEndSize As Integer
    Private _width As Single
    Private _height As Single
    Private SupportsTrans As Boolean = True
    ''' <summary>
    ''' Set True by AddToDocument; apart from the IsInDocument setter, nothing in this class sets it
    ''' back.
    ''' </summary>
    Private _AddedToDoc As Boolean = False
    ''' <summary>
    ''' Holds the box text; it replaces the vertex's default label in the constructor, and its Rect
    ''' follows the box bounds.
    ''' </summary>
    Private _textLabel As NovoExpandingLabel
    Private _Units As String

    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone

        ' Diagram services stay off while the clone is built, and come back on below. An
        ' exception in between leaves them off.
        mainFrm.pnlView.drawDocument.EnableServices = False

        ' The clone starts from the constructor's defaults, including its own new label, and then
        ' takes cloned rather than shared styles, so later style edits on one box do not reach the
        ' other.
        Dim ReturnBox As New NovoTextBox()

        ReturnBox.Style.FillStyle = DirectCast(Me.Style.FillStyle.Clone, NFillStyle)
        ReturnBox.Style.StrokeStyle = DirectCast(Me.Style.StrokeStyle.Clone, Nevron.GraphicsCore.NStrokeStyle)
        ' Going through myText sets both Text and the saved copy, so saveText also works on the
        ' clone.
        ReturnBox.myText = Me._textLabel.Text
        ReturnBox._textLabel.TextStyle = DirectCast(Me.TextLabel.TextStyle().Clone, NTextStyle)
        ReturnBox._textLabel.Rect = Me._textLabel.Rect()
        ReturnBox.Bounds = Me.Bounds()

        mainFrm.pnlView.drawDocument.EnableServices = True

        Return ReturnBox

    End Function


    Property Units() As String
        Get
            ' A missing value reads as "mm"; the default is stored on first read, and setting
            ' Nothing brings it back on the next read.
            If _Units Is Nothing Then _Units = "mm"
            Return _Units
        End Get
        Set(ByVal Value As String)
            _Units = Value
        End Set
    End Property

    <[Property]("Border Weight", "1,2,3,4,5,6,7,8,9")> _
         <System.ComponentModel.Category("Style")> _
         <System.ComponentModel.Description("Set the stroke weight for this Border")> _
        Public Overridable Property Weight() As Integer
        Get
            ' The stroke style is created on demand at 1 pixel in the panel's border colour, so
            ' reading Weight does not fail on a missing stroke.
            If MyBase.Style.StrokeStyle Is Nothing Then
                MyBase.Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
                MyBase.Style.StrokeStyle.Width = New NLength(1, NGraphicsUnit.Pixel)
            End If
            ' Convert.ToInt32 rounds to the nearest whole number with ties to even: a width of 1.5
            ' reads as 2, and 2.5 also reads as 2.
            Return System.Convert.ToInt32(MyBase.Style.StrokeStyle.Width.Value)
        End Get
        Set(ByVal Value As Integer)
            If MyBase.Style.StrokeStyle Is Nothing Then _
                MyBase.Style.StrokeStyle = New NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            ' The width is stored in pixels, so Weight = 3 gives a 3-pixel border whatever unit
            ' the document uses.
            MyBase.Style.StrokeStyle.Width = New NLength(Value, NGraphicsUnit.Pixel)
        End Set
    End Property

    <[Property]("Border Colour", "Red,Green,White,Black")> _
         <System.ComponentModel.Description("Set the colour for this Border")> _
         <System.ComponentModel.Category("Style")> _
        Public Overridable Property StrokeColour() As System.Drawing.Color
        Get
            If MyBase.Style.StrokeStyle Is Nothing Then _
                MyBase.Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            Return MyBase.Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If MyBase.Style.StrokeStyle Is Nothing Then _
                MyBase.Style.StrokeStyle = New NStrokeStyle(1, Value)
            MyBase.Style.StrokeStyle.Color = Value
        End Set
    End Property

    <System.ComponentModel.Description("Set the line type for this Border")> _
         <[Property]("Border Type", "Solid,Dash,Dot,DashDot")> _
         <System.ComponentModel.Category("Style")> _
        Public Overridable Property LType() As LinePattern
        Get
            Return MyBase.Style.StrokeStyle.Pattern
        End Get
        Set(ByVal Value As Nevron.GraphicsCore.LinePattern)
            MyBase.Style.StrokeStyle.Pattern = Value
        End Set
    End Property

    <[Property]("Fill Colour", "Red,Green,White,Black")> _
         <System.ComponentModel.Description("Set the fill colour for this Shape")> _
         <System.ComponentModel.Category("Style")> _
        Public Overridable Property FillColour() As System.Drawing.Color
        Get
            If MyBase.Style.StrokeStyle Is Nothing Then _
                MyBase.Style.FillStyle = New NColorFillStyle(Color.Black)
            Return MyBase.Style.FillStyle.GetPrimaryColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Any existing fill, such as the transparent fill from the constructor, is replaced by
            ' a solid colour fill.
            MyBase.Style.FillStyle = New NColorFillStyle(Value)
        End Set
    End Property

    <System.ComponentModel.Description("Set the Text colour for this Shape")> _
         <[Property]("Text Colour", "Red,Green,White,Black")> _
         <System.ComponentModel.Category("Style")> _
        Public Overridable Property TextColour() As System.Drawing.Color
        Get
            If MyBase.Style.TextStyle Is Nothing Then _
               _textLabel.Style.TextStyle = New NTextStyle(Me.myFont, Color.Black)

            Return _textLabel.Style.TextStyle.FillStyle.GetPrimaryColor()

        End Get
        Set(ByVal Value As System.Drawing.Color)

            ' The colour goes to the label's Colour rather than to the vertex style; the getter
            ' reads it back from the label's text style fill.
            _textLabel.Colour = Value

        End Set
    End Property

    Public Overridable ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpTEXTBOX
        End Get
    End Property

    <System.ComponentModel.Description("Set the top point of this Object")> _
       <System.ComponentModel.Category("Location")> _
       <[Property]("Top", "T")> Overridable Shadows Property myTop() As Single
        Get
            ' Location is reported rounded to two decimals, so 12.3456 reads as 12.35.
            Return Math.Round(Location.Y, 2)
        End Get
        Set(ByVal Value As Single)
            Location = New PointF(Location.X, Value)
        End Set
    End Property

    <System.ComponentModel.Category("Location")> _
         <System.ComponentModel.Description("Set the left point of this Object")> _
         <[Property]("Left", "T")> Overridable Shadows Property myLeft() As Single
        Get
            Return Math.Round(Location.X, 2)
        End Get
        Set(ByVal Value As Single)
            ' Only X changes; Y is carried over from the current Location, as myTop does for X.
            Location = New PointF(Value, Location.Y)
        End Set
    End Property

    <System.ComponentModel.Description("Set the Rotation of this Object")> _
         <[Property]("Rotation", "T")> _
         <System.ComponentModel.Category("Location")> _
    Overridable Shadows Property Rotation() As Single
        Get
            ' The factor 57.2957795 is 180/π, so the stored radians become degrees, rounded to two
            ' decimals: 1.5708 reads as 90.
            Dim ReturnA As Single = Math.Round(Transform.Rotation * 57.2957795, 2)
            Return ReturnA
        End Get
        Set(ByVal Value As Single)
            If IsNumeric(Value) Then
                ' The rotation is applied as the difference from the current value, so the
                ' property sets an absolute angle: going from 30 to 90 rotates by 60 about Center.
                Transform.Rotate(Value - Rotation, Center)
                StencilTransform(Transform)
                If Not Me.Document Is Nothing Then Me.Document.SmartRefreshAllViews()
            End If
        End Set
    End Property

    Friend ReadOnly Property saveText() As String
        Get
            ' Returns the saved copy, not the live Text, so it can differ after label editing.
            Return _Text
        End Get
    End Property

    <[Property]("Text", "T")> _
         <System.ComponentModel.Description("Set the text of this Object")> _
         <System.ComponentModel.Category("Text")> _
    Overridable Shadows Property myText() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            ' Value must not be Nothing, because ToString is called on it; the vertex Text and the
            ' saved copy receive the same string.
            Me.Text = Value.ToString
            _Text = Value.ToString
        End Set
    End Property

    <System.ComponentModel.Description("Set the font style of the text")> _
         <[Property]("Font", "F")> _
         <System.ComponentModel.Category("Text")> _
        Property myFont() As Font Implements IEvbeniaObj.myFont
        Get

            ' Reading the font rewrites the label's text style, so history recording is paused
            ' around it; Document must be set or this line throws.
            Document.HistoryService.Pause()

            If _textLabel.TextStyle Is Nothing Then

                _textLabel.TextStyle = New Nevron.GraphicsCore.NTextStyle(New Font("Verdana", 12, FontStyle.Regular, _
                GraphicsUnit.Point), TextColour)

            End If

            ' The font is rebuilt in Point units from name, em size and style, and the label gets
            ' a fresh text style holding only this font and the current text colour.
            Dim BasicFont As New Font(_textLabel.TextStyle.FontStyle.Name, _
                _textLabel.TextStyle.FontStyle.EmSize.Value, _
                _textLabel.TextStyle.FontStyle.Style, GraphicsUnit.Point)

            _textLabel.TextStyle = New Nevron.GraphicsCore.NTextStyle(BasicFont, TextColour)

            Document.HistoryService.Resume()

            Return BasicFont

        End Get
        Set(ByVal Value As Font)

            Document.HistoryService.Pause()

            _textLabel.TextStyle = New Nevron.GraphicsCore.NTextStyle(Value)

            Dim paintInfo As Nevron.Diagram.NTextPaintInfo
            ' GetTextPaintInfo fills paintInfo with the size of Text drawn in the new style, and
            ' the bounds below are sized from it.
            _textLabel.GetTextPaintInfo(Text, paintInfo)

            ' The box is resized around its current Center so it fits the text at the new
            ' font. For example, a paint size of 40 x 10 gives a 60 x 15 box whose centre
            ' does not move.
            Bounds = New RectangleF(Center.X - (paintInfo.Size.Width * 1.5) / 2, _
                 Center.Y - (paintInfo.Size.Height * 1.5) / 2, _
                  paintInfo.Size.Width * 1.5, _
                  paintInfo.Size.Height * 1.5)

            Document.HistoryService.Resume()

        End Set
    End Property

    Public ReadOnly Property GetDocument() As NDrawingDocument
        Get
            Dim Count As Integer
            Dim TestObj As Object

            TestObj = RootNode

            ' Walks up RootNode links at most five times and stops at the first NDrawingDocument;
            ' the links are followed by late binding, so each object reached must expose rootnode.
            While Not TypeOf TestObj Is NDrawingDocument And Count < 5

                TestObj = TestObj.rootnode

                Count += 1

            End While

            Return TestObj


        End Get
    End Property

    Public Property TextLabel() As NovoExpandingLabel
        Get
            Return _textLabel
        End Get
        Set(ByVal Value As NovoExpandingLabel)
            _textLabel = Value
        End Set
    End Property

    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property

    Public ReadOnly Property getHeight() As Single
        Get
            Return _height
        End Get
    End Property

    Public ReadOnly Property getWidth() As Single
        Get
            Return _width
        End Get
    End Property

    Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal Value As Boolean)
            _AddedToDoc = Value
        End Set
    End Property

    Public Overridable Function AddToDocument(ByRef aDoc As NLayer) As Boolean Implements IEvbeniaObj.AddToDocument

        ' The flag is set before AddChild, so IsInDocument already reads True during the add; the
        ' method returns True in every case.
        _AddedToDoc = True

        aDoc.AddChild(Me)

        Return True

    End Function

    Public Sub New()
        MyBase.New(Nevron.Diagram.PredefinedShape2D.Rectangle)

        MyBase.TranslateDestinationVertices = False

        ' The label at index 0 is removed and replaced by a NovoExpandingLabel anchored to this
        ' vertex by UniqueId, which is then made the default label; _textLabel must exist before
        ' any bounds change, since OnBoundsChanging uses it.
        Labels.RemoveChildAt(0)
        _textLabel = New NovoExpandingLabel
        _textLabel.AnchorUniqueId = MyBase.UniqueId
        _textLabel.UseLineOrientation = True
        _textLabel.AllowDownwardOrientation = True
        _textLabel.Rect = Me.Bounds
        _textLabel.TextStyle = _
            New NTextStyle(mainFrm.Dfont, Color.Black)
        ' Through this handler, each finished edit of the label calls DoneEditing, which refits
        ' the box.
        AddHandler _textLabel.DoneEditing, AddressOf Me.DoneEditing
        Labels.AddChild(_textLabel)

        Labels.DefaultLabelUniqueId = _textLabel.UniqueId

        MyBase.InteractionStyle.EditRotatedBounds = False
        MyBase.InteractionStyle.EditBounds = False

        MyBase.AutoUpdateModelBounds = True

        MyBase.Style.StrokeStyle = New NStrokeStyle(1, Color.Black)

        ' Weight = 0 replaces the 1-pixel stroke width set above with a width of 0 pixels.
        Weight = 0

        ' Alpha 0 makes the fill fully transparent; the RGB values are taken from the view panel's
        ' background colour.
        Me.Style.FillStyle = New NColorFillStyle(Color.FromArgb(0, mainFrm.pnlView.BackColor.R, _
            mainFrm.pnlView.BackColor.G, mainFrm.pnlView.BackColor.B))

        Me.Style.TextStyle = New NTextStyle(New System.Drawing.Font( _
                                    New System.Drawing.FontFamily("Verdana"), _
                                    12, System.Drawing.FontStyle.Regular), Color.Black)

        TextLabel.Colour = Color.Black

        Me.Text = "Text"

    End Sub

    Public Function CanDrawObject(ByVal ClickPoint As Drawing.PointF, ByVal PointsQueue As Queue, _
        ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject

        ' Peek reads the start point without removing it; an empty queue makes Peek throw
        ' InvalidOperationException.
        Dim StartPoint As Object = PointsQueue.Peek

        ' Returns False when either axis has zero extent; for example, start (10,10) and click
        ' (10,40) share X.
        Return Not (ClickPoint.X - StartPoint.X = 0 Or ClickPoint.Y - StartPoint.Y = 0)

    End Function

    Public Function CheckPoint(ByVal StartPoint As System.Drawing.PointF, ByVal objSize As SizeF, ByVal ClickPoint As System.Drawing.PointF) As System.Drawing.PointF

        Dim returnPoint As System.Drawing.PointF

        ' The top-left corner moves back by the size on any axis where the start point is not
        ' less than the pointer.
        returnPoint.X = IIf(StartPoint.X < ClickPoint.X, StartPoint.X, StartPoint.X - objSize.Width)
        returnPoint.Y = IIf(StartPoint.Y < ClickPoint.Y, StartPoint.Y, StartPoint.Y - objSize.Height)

        ' For example, start (100,100), size 50 x 50 and click (70,130) give (50,100): X moves
        ' back and Y does not.
        Return returnPoint

    End Function

    Public Overridable Function DrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As Queue, _
        Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object Implements IEvbeniaObj.DrawObject

        Dim SizeToDraw As SizeF, DrawTopPoint As System.Drawing.PointF

        If Not CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
            Dim StartPoint As System.Drawing.PointF = PointsQueue.Peek

            ' A zero-width or zero-height drag still yields a 1 x 1 box at the start point, and
            ' the method returns without a repaint request.
            Bounds = New System.Drawing.RectangleF(StartPoint, New Size(1, 1))
            Return Me
        End If

        Dim StartPoint2 As System.Drawing.PointF = PointsQueue.Peek, _
            OldBounds As System.Drawing.RectangleF = Bounds

        If shiftKey Then
            ' With Shift held, a square is drawn. Its side comes from the X delta when the
            ' absolute X delta is larger than the absolute Y delta, and from the Y delta
            ' otherwise. For example, a drag from (0,0) to (30,-50) gives a side of 50.
            Dim NewSize As New SizeF(IIf(Math.Abs(ClickPoint.X - StartPoint2.X) > Math.Abs(ClickPoint.Y - StartPoint2.Y), _
                           Math.Abs(ClickPoint.X - StartPoint2.X), Math.Abs(ClickPoint.Y - StartPoint2.Y)), _
                           IIf(Math.Abs(ClickPoint.X - StartPoint2.X) > Math.Abs(ClickPoint.Y - StartPoint2.Y), _
                           Math.Abs(ClickPoint.X - StartPoint2.X), Math.Abs(ClickPoint.Y - StartPoint2.Y)))
            SizeToDraw = NewSize

            ' CheckPoint places the square on the pointer's side, so the drag from (0,0) to
            ' (30,-50) puts its corner at (0,-50).
            DrawTopPoint = CheckPoint(PointsQueue.Peek, SizeToDraw, ClickPoint)

        Else

            ' Without Shift the size is the raw difference and may be negative: a drag from
            ' (40,30) to (10,10) keeps corner (40,30) with size -30 x -20.
            Dim NewSize As New SizeF(ClickPoint.X - StartPoint2.X, ClickPoint.Y - StartPoint2.Y)
            SizeToDraw = NewSize

            DrawTopPoint = StartPoint2

        End If

        Bounds = New System.Drawing.RectangleF(DrawTopPoint, SizeToDraw)

        If Not Layer Is Nothing Then

            ' The old bounds plus a 10 x 10 margin are invalidated so the area the previous drag
            ' frame covered gets repainted; a box not yet in a layer skips this.
            Me.Document.SmartPaintService.InvalidateSceneRect(OldBounds, New SizeF(10, 10))

        End If

        Return Me

    End Function

    ''' <summary>
    ''' This override and the On...Changing overrides below pass straight to the base class and
    ''' return its result.
    ''' </summary>
    Public Overrides Sub Invalidate()

        MyBase.Invalidate()

    End Sub

    Protected Overrides Function OnPropertyChanging( _
        ByVal propertyName As String, _
        ByVal newValue As Object) As Boolean

        ' Return value indicating whether to allow the property change
        Return MyBase.OnPropertyChanging(propertyName, newValue)

    End Function

    Protected Overrides Function OnTransformChanging( _
        ByVal newTransform As NTransform) As Boolean

        ' Return value indicating whether to allow the transformation
        Return MyBase.OnTransformChanging(newTransform)

    End Function

    Protected Overrides Function OnTransformInContainerChanging( _
        ByVal newTransformInContainer As TransformInContainer) As Boolean

        Dim ReturnResult As Boolean = MyBase.OnTransformInContainerChanging(newTransformInContainer)

        ' Return value indicating whether to allow the transformation
        Return ReturnResult
    End Function

    Protected Overrides Function OnTransformChildrenChanging( _
        ByVal newTransformChildren As TransformChildren) As Boolean

        Return MyBase.OnTransformChildrenChanging(newTransformChildren)

    End Function

    Protected Overrides Function OnBoundsChanging( _
        ByVal newBounds As System.Drawing.RectangleF) As Boolean

        ' The label receives the proposed bounds before the change takes effect, which keeps its
        ' Rect equal to the box on each move, resize or refit.
        _textLabel.Rect = newBounds

        If Not Layer Is Nothing Then

            ' Bounds still holds the old rectangle here, so this repaints where the box was;
            ' OnBoundsChanged repaints the new area afterwards.
            Me.Document.SmartPaintService.InvalidateSceneRect(Me.Bounds, New SizeF(10, 10))

        End If

        _textLabel.Invalidate()

        ' Return value indicating whether to allow the change
        Return True
    End Function

    Public Sub SetLabelToEdit()

        ' Both the vertex Document and the RootNode walk must yield a document; the label's
        ' resolution comes from the one GetDocument finds.
        If Not Document Is Nothing AndAlso Not GetDocument Is Nothing Then
            Document.HistoryService.Pause()
            _textLabel.Resolution = GetDocument.Resolution
        Else
            ' History is not paused yet on this early exit, so there is nothing to resume.
            Exit Sub
        End If

        ' SetEditFont switches the label to its editing font; DoneEditing later calls
        ' SetDisplayFont to switch it back.
        _textLabel.SetEditFont()

        Me.Document.RefreshAllViews()
        Document.HistoryService.Resume()

    End Sub

    ''' <summary>
    ''' Runs when the label raises DoneEditing, after SetLabelToEdit has started the edit; Document
    ''' must be set or the Pause call throws.
    ''' </summary>
    Sub DoneEditing(ByVal sender As Object)


        Dim PaintInfo As NTextPaintInfo
        Dim W As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim H As Integer = Screen.PrimaryScreen.Bounds.Height
        Dim multi As Single

        Document.HistoryService.Pause()

        If Not GetDocument Is Nothing Then

            multi = W / H

            ' The view's edit state is reset and the label returns to its display font before the
            ' text is measured below.
            mainFrm.pnlView.DrawingView.ResetEdit()

            _textLabel.SetDisplayFont()

            If Me._textLabel.Rect.Width > 0 And Me._textLabel.Rect.Height > 0 Then
                Dim di As Single = getDi(mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit)
            End If

        End If

        ' Measuring runs even when GetDocument finds nothing, using the label's current style.
        _textLabel.GetTextPaintInfo(Text, PaintInfo)

        TextColour = TextLabel.Colour

        ' The box is re-fitted to the edited text around the unchanged Center, with the same
        ' scale of 1.5 that the myFont setter uses. For example, a paint size of 20 x 8 gives a
        ' 30 x 12 box.
        Bounds = New RectangleF(Center.X - (PaintInfo.Size.Width * 1.5) / 2, _
          Center.Y - (PaintInfo.Size.Height * 1.5) / 2, _
           PaintInfo.Size.Width * 1.5, _
           PaintInfo.Size.Height * 1.5)

        ' Pairs with the Pause at the start of the method on both branches.
        Document.HistoryService.Resume()

    End Sub

    ''' <summary>
    ''' Runs after the change: the new bounds plus the 10 x 10 margin are repainted, then base
    ''' handling follows.
    ''' </summary>
    Protected Overrides Sub OnBoundsChanged()

        If Not Layer Is Nothing Then

            Me.Document.SmartPaintService.InvalidateSceneRect(Me.Bounds, New SizeF(10, 10))

        End If

        MyBase.OnBoundsChanged()

    End Sub


End Class
