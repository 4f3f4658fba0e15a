''' <summary>
''' Draws a measuring line: an orthogonally routed edge with triangle heads at both ends, whose text
''' is its length times the global scale factor, rounded to Round digits and followed by the
''' document unit's abbreviation. On later calls DrawObject moves the ends to the first queued point
''' and the click, and then RefreshLable rewrites the text and the old area is repainted. LLength
''' formats the same value and, as a side effect, stores the current ends in DistancePoints, which
''' NovoClone copies. Head, Tail, LineEndSize, StrokeColour and FillEnds all dereference both
''' arrowhead styles, which the constructor creates.
''' </summary>
<Serializable(), EvbeniaObject("Evbenia Line", "")> Friend Class NovoDistance
    Inherits Nevron.Diagram.NRoutableGraphEdge

    Implements IEvbeniaObj
    Private _Text As Nevron.Diagram.NLogicalLineLabel
    ''' <summary>
    ''' Returns the base edge text, which RefreshLable keeps set to the formatted length.
    ''' </summary>
    Friend Shadows ReadOnly Property DText() As String
        Get
            Return MyBase.Text
        End Get
    End Property
    ''' <summary>
    ''' Holds the start at index 0 and the end at index 1; it is filled whenever LLength is read.
    ''' </summary>
    Private DistancePoints(1) As System.Drawing.PointF
    Friend ReadOnly Property DPoints() As System.Drawing.PointF()
        Get
            Return DistancePoints
        End Get
    End Property
    Private _preview As NovoDistance
    ''' <summary>
    ''' Shared by all instances; each constructor call increments it to name the new line.
    ''' </summary>
    Private Shared LineNumber As Integer
    Private _LineEndSize As Integer
    Private LastDrawn As Nevron.Diagram.NLine

    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone
        Dim newObj As NovoDistance
        newObj = New NovoDistance()
        ' Points come from the last LLength read on this line. The clone gets its own copy of the
        ' two-element array.
        newObj.Points = CType(Me.DistancePoints.Clone(), System.Drawing.PointF())
        newObj.DistancePoints = CType(Me.DistancePoints.Clone(), System.Drawing.PointF())
        newObj.Style.StrokeStyle = Me.Style.StrokeStyle
        ' Read only for its side effect: it stores the clone's ends in DistancePoints and rewrites
        ' the clone's label text.
        Dim length As Object = newObj.LLength
        newObj._LineEndSize = Me._LineEndSize
        ' The heads are rebuilt from the current border colour rather than copied, so a recoloured
        ' head on the original is not carried over.
        newObj.Style.StartArrowheadStyle = New Nevron.Diagram.NArrowheadStyle(Nevron.Diagram.ArrowheadShape.Triangle, "Distance", New Nevron.GraphicsCore.NSize(Me._LineEndSize, Me._LineEndSize), New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.BorderColour), MyBase.Style.StrokeStyle)
        newObj.Style.EndArrowheadStyle = New Nevron.Diagram.NArrowheadStyle(Nevron.Diagram.ArrowheadShape.Triangle, "Distance", New Nevron.GraphicsCore.NSize(Me._LineEndSize, Me._LineEndSize), New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.BorderColour), MyBase.Style.StrokeStyle)
        Return newObj
    End Function

    Private _AddedToDoc As Boolean = False
    Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal Value As Boolean)
            _AddedToDoc = Value
        End Set
    End Property
    Private _Round As Integer = 0
    <System.ComponentModel.CategoryAttribute("Length"), [Property]("Round by", "I"), System.ComponentModel.DescriptionAttribute("Rounding on the Length of Line")> Public Property Round() As Integer
        Get
            Return _Round
        End Get
        Set(ByVal Value As Integer)
            _Round = Value
            ' The label is reformatted first so the new rounding gets drawn. The repaint rectangle
            ' adds 5 on each side, so bounds 100,100,50,20 become 95,95,60,30.
            RefreshLable()
            Me.Layer.SmartPaintService.InvalidateSceneRect(New System.Drawing.RectangleF(Me.Bounds.X - 5, Me.Bounds.Y - 5, Me.Bounds.Width + 10, Me.Bounds.Height + 10), New System.Drawing.SizeF(10, 10))
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Text"), [Property]("Font", "F"), System.ComponentModel.DescriptionAttribute("Set the font style of the text")> Public Property myFont() As System.Drawing.Font Implements IEvbeniaObj.myFont
        Get
            If Style.TextStyle Is Nothing Then
                Style.TextStyle = New Nevron.GraphicsCore.NTextStyle(New System.Drawing.Font("Verdana", 10, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point))
            End If
            ' Each read builds a new Font in points from the style's name, em size and style.
            Return New System.Drawing.Font(Style.TextStyle.FontStyle.Name, Style.TextStyle.FontStyle.EmSize.Value, Style.TextStyle.FontStyle.Style, Drawing.GraphicsUnit.Point)
        End Get
        Set(ByVal Value As System.Drawing.Font)

            ' Only the family, the size number and the style are kept, and the unit is forced to
            ' points, so a 12-pixel font becomes 12 points.
            MyBase.Style.TextStyle = New Nevron.GraphicsCore.NTextStyle(New System.Drawing.Font(Value.FontFamily.Name, Value.Size, Value.Style, Drawing.GraphicsUnit.Point))


            ' The text is pushed down by the size minus 3; a size of 11 gives an offset of 8.
            MyBase.Style.TextStyle.Offset = New Nevron.GraphicsCore.NPoint(0, Value.Size - 3)
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("End Caps"), [Property]("End Cap Size", "1,2,3,4,5,6,7,8,9"), System.ComponentModel.DescriptionAttribute("Set the size of the line ending shape.")> Public Property LineEndSize() As Integer
        Get
            Return _LineEndSize
        End Get
        Set(ByVal Value As Integer)
            _LineEndSize = Value
            ' Both heads are made square at the same size, and both arrowhead styles must already
            ' exist.
            MyBase.Style.StartArrowheadStyle.Size = New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize)
            MyBase.Style.EndArrowheadStyle.Size = New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize)
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Size"), [Property]("Line Weight", "1,2,3,4,5,6,7,8,9"), System.ComponentModel.DescriptionAttribute("Set the stroke weight for this line")> Public Property LineWeight() As Integer
        Get
            If Style.StrokeStyle Is Nothing Then
                ' Creates a 1-wide stroke in the panel's border colour when none exists yet.
                MyBase.Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return CInt(MyBase.Style.StrokeStyle.Width.Value)
        End Get
        Set(ByVal Value As Integer)
            If Style.StrokeStyle Is Nothing Then
                MyBase.Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            End If
            ' The width is set after any creation, so it applies whether or not the style already
            ' existed.
            MyBase.Style.StrokeStyle.Width = New Nevron.GraphicsCore.NLength(Value)
        End Set
    End Property
    <[Property]("Line Type", "Solid,Dash,Dot,DashDot")> Public Property LType() As Nevron.GraphicsCore.LinePattern
        Get
            Return MyBase.Style.StrokeStyle.Pattern
        End Get
        Set(ByVal Value As Nevron.GraphicsCore.LinePattern)
            MyBase.Style.StrokeStyle.Pattern = Value
        End Set
    End Property

    ''' <summary>
    ''' Head is the start arrowhead and Tail is the end one.
    ''' </summary>
    Public Property Head() As Nevron.Diagram.ArrowheadShape
        Get
            Return MyBase.Style.StartArrowheadStyle.Shape
        End Get
        Set(ByVal Value As Nevron.Diagram.ArrowheadShape)
            MyBase.Style.StartArrowheadStyle.Shape = Value
        End Set
    End Property
    Public Property Tail() As Nevron.Diagram.ArrowheadShape
        Get
            Return MyBase.Style.EndArrowheadStyle.Shape
        End Get
        Set(ByVal Value As Nevron.Diagram.ArrowheadShape)
            MyBase.Style.EndArrowheadStyle.Shape = Value
        End Set
    End Property
    Public Property StrokeColour() As Color
        Get
            If Style.StrokeStyle Is Nothing Then
                MyBase.Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return MyBase.Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As Color)
            If Style.StrokeStyle Is Nothing Then
                MyBase.Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(1, Value)
            End If
            MyBase.Style.StrokeStyle.Color = Value
            ' The heads are refilled in the new colour, which also makes FillEnds read True even
            ' if it had been turned off.
            MyBase.Style.StartArrowheadStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(Value)
            MyBase.Style.EndArrowheadStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(Value)
        End Set
    End Property
    Public Property FillColour() As Color
        Get
            ' The getter reports the stroke colour, creating a default stroke first if none
            ' exists.
            If Style.StrokeStyle Is Nothing Then
                MyBase.Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return MyBase.Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As Color)
            MyBase.Style.StrokeStyle.Color = MyBase.Style.StrokeStyle.Color
        End Set
    End Property
    Public Property FillEnds() As Boolean
        Get
            ' Only the start head is checked, while the setter always changes both heads.
            Return Not Style.StartArrowheadStyle.FillStyle Is Nothing
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                ' Filled heads take the line's current stroke colour.
                MyBase.Style.StartArrowheadStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(MyBase.Style.StrokeStyle.Color)
                MyBase.Style.EndArrowheadStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(MyBase.Style.StrokeStyle.Color)
            Else
                MyBase.Style.StartArrowheadStyle.FillStyle = Nothing
                MyBase.Style.EndArrowheadStyle.FillStyle = Nothing
            End If
        End Set
    End Property

    Public ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpDISTANCE
        End Get
    End Property

    <[Property]("Line Length", "")> Public ReadOnly Property LLength() As String
        Get
            ' Each read also records the ends in DistancePoints for NovoClone and refreshes the
            ' label.
            DistancePoints(0).X = Me.StartPoint.X
            DistancePoints(0).Y = Me.StartPoint.Y

            DistancePoints(1).X = Me.EndPoint.X
            DistancePoints(1).Y = Me.EndPoint.Y
            RefreshLable()
            ' Unlike RefreshLable, this puts no space before the unit: length 25.4, factor 2 and
            ' Round 1 give 50.8 followed by the abbreviation. Math.Round throws when Round is
            ' outside 0 to 15.
            Return (Math.Round(Me.Length * _CurrentScaleFactor, _Round).ToString() & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation)

        End Get

    End Property
    Public Overrides Property Style() As Nevron.Diagram.NStyle
        Get
            Return MyBase.Style
        End Get
        Set(ByVal Value As Nevron.Diagram.NStyle)
            MyBase.Style = Value
        End Set
    End Property
    Private SupportsTrans As Boolean = True
    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property

    Public Sub New()
        ' The edge is routed as an orthogonal polyline and rerouted under document control.
        MyBase.New(Nevron.Diagram.RoutableEdgeType.PolylineManhattan, Nevron.Diagram.RerouteMode.ByDocument)

        ' No bridges are drawn where other lines cross this one.
        Me.BridgeTargets = Nevron.Diagram.BridgeTargets.None

        ' For example, the third instance constructed, clones included, is named EvbeNiaLine3.
        LineNumber += 1
        MyBase.Name = "EvbeNiaLine" & LineNumber.ToString
        _LineEndSize = 5
        Me.Style.TextStyle = New Nevron.GraphicsCore.NTextStyle(mainFrm.Dfont, mainFrm.pnlColour.BorderColour)
        ' The text is offset 8 down from its anchor, which matches what myFont sets for an 11-size
        ' font.
        Me.Style.TextStyle.Offset = New Nevron.GraphicsCore.NPoint(0, 8)
        ' The stroke must exist before the heads are built, because both heads take it as their
        ' outline. It starts in the panel's fill colour, and DrawObject later switches it to the
        ' border colour.
        MyBase.Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(2, mainFrm.pnlColour.FillColour)
        MyBase.Style.StartArrowheadStyle = New Nevron.Diagram.NArrowheadStyle(Nevron.Diagram.ArrowheadShape.Triangle, "Distance", New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize), New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.BorderColour), MyBase.Style.StrokeStyle)
        MyBase.Style.EndArrowheadStyle = New Nevron.Diagram.NArrowheadStyle(Nevron.Diagram.ArrowheadShape.Triangle, "Distance", New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize), New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.BorderColour), MyBase.Style.StrokeStyle)
        MyBase.Style.StartArrowheadStyle.StrokeStyle = MyBase.Style.StrokeStyle
        MyBase.Style.EndArrowheadStyle.StrokeStyle = MyBase.Style.StrokeStyle
        ' Turns off plug editing in the interaction style.
        Me.InteractionStyle.EditPlugs = False
    End Sub


    Public Function AddToDocument(ByRef aDoc As Nevron.Diagram.NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        aDoc.AddChild(Me)
        _AddedToDoc = True
        Return True
    End Function

    Public Function AddMe(ByVal aDoc As Nevron.Diagram.NLayer, ByVal ChangeHandler As EventHandler) As Boolean
        aDoc.AddChild(Me)
    End Function

    Public Function CanDrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As System.Collections.Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
        Dim startPoint = PointsQueue.Peek
        ' The click must lie strictly inside the page, with 0 < x < Width and 0 < y < Height; on
        ' an 800-wide page, x = 800 is refused.
        If ClickPoint.X <= 0 Then
            Return False
        End If
        If ClickPoint.Y <= 0 Then
            Return False
        End If
        If ClickPoint.X >= mainFrm.pnlView.drawDocument.Width Then
            Return False
        End If
        If ClickPoint.Y >= mainFrm.pnlView.drawDocument.Height Then
            Return False
        End If
        ' A click level with the start on either axis is refused, so an exactly horizontal or
        ' vertical line cannot be drawn by dragging.
        Return Not (ClickPoint.X - startPoint.X = 0 Or ClickPoint.Y - startPoint.Y = 0)
    End Function
    Public Function DrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As System.Collections.Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object Implements IEvbeniaObj.DrawObject
        FillColour = mainFrm.pnlColour.FillColour
        ' Setting this also refills both heads with the border colour.
        StrokeColour = mainFrm.pnlColour.BorderColour

        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
            ' Ends still at the origin mark a line not yet placed, so the first accepted call only
            ' sets the ends and skips relabelling and repainting.
            If Me.StartPoint.Equals(New System.Drawing.PointF(0, 0)) Then
                ' If() takes the queued start unless it is Nothing, and otherwise the origin.
                Me.StartPoint = If(PointsQueue.Peek, New System.Drawing.PointF())
                Me.EndPoint = ClickPoint
                Return Me
            End If

            ' Captured before the ends move and grown by 5 on each side, so the area under the old
            ' line and label gets repainted.
            Dim oldBounds As New System.Drawing.RectangleF(Me.Bounds.X - 5, Me.Bounds.Y - 5, Me.Bounds.Width + 10, Me.Bounds.Height + 10)

            Me.StartPoint = If(PointsQueue.Peek, New System.Drawing.PointF())
            Me.EndPoint = ClickPoint
            RefreshLable()
            If Not Me.Labels Is Nothing Then
                If Not Me.Labels.DefaultLabel Is Nothing Then
                    Me.Labels.DefaultLabel.Invalidate()
                End If
            End If
            If Not Me.Layer Is Nothing Then
                ' Layer is Nothing until the line has been added to a layer, hence this check.
                Me.Layer.SmartPaintService.InvalidateSceneRect(oldBounds, New System.Drawing.SizeF(5, 5))
            End If

            Return Me

        Else
            ' A refused click leaves the line where it was.
            Return Nothing
        End If

    End Function
    Public Sub RefreshLable()
        ' For example, length 100, factor 0.5 and Round 0 give 50 and a space, followed by the
        ' abbreviation.
        Me.Text = CStr(Math.Round(Me.Length * _CurrentScaleFactor, _Round)) & " " & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation.ToString
    End Sub

    Public ReadOnly Property GetDocument() As Nevron.Diagram.NDrawingDocument
        Get
            Dim Found As Nevron.Diagram.NDrawingDocument
            Dim RootObj As Object = Me.RootNode
            Dim Track = 0

            ' Climbs RootNode late-bound for at most six more steps; if no document is reached,
            ' TryCast yields Nothing.
            Do Until TypeOf (RootObj) Is Nevron.Diagram.NDrawingDocument Or Track > 5
                RootObj = RootObj.rootnode
                Track += 1
            Loop
            Found = TryCast(RootObj, Nevron.Diagram.NDrawingDocument)
            Return Found
        End Get
    End Property

    Protected Overrides Function OnBoundsChanging(ByVal newBounds As System.Drawing.RectangleF) As Boolean
        ' Passes straight to the base, so bounds changes are accepted or refused exactly as the
        ' base edge decides.
        Return MyBase.OnBoundsChanging(newBounds)
    End Function

    Public Sub DoneEditing(ByVal sender As Object)

    End Sub
    Public Sub SetLabelToEdit()

    End Sub

    Protected Overrides Function OnPinAlignmentChanging(ByVal newAlign As Nevron.Diagram.NContentAlignment) As Boolean
        Return MyBase.OnPinAlignmentChanging(newAlign)
    End Function

    Protected Overrides Function OnTransformInContainerChanging(ByVal newTransformInContainer As Nevron.Diagram.TransformInContainer) As Boolean
        Return MyBase.OnTransformInContainerChanging(newTransformInContainer)
    End Function
End Class
