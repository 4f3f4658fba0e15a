' Defines a cloud shape for a Nevron diagram: a graph vertex whose geometry is built by mySegCloud
' and SegCloudGeometry from a queue of drawn points. The vertex carries four ports, one editable
' NovoLabel and property-grid attributes for stroke, fill, position, size, rotation and text.
' Interactive drawing calls CanDrawObject and DrawObject, and the shape joins a layer through
' AddToDocument only when its geometry reported itself valid. The label is kept in step with the
' shape through the bounds overrides, and the size properties read ports 0 to 3 in the order
' setports adds them. CloudPoint pairs a point with an index, and the two comparers order
' CloudPoints by a distance value or by angle around a centre.
Imports Nevron.Diagram
Imports Nevron.Dom
Imports Nevron.GraphicsCore
Imports System.ComponentModel

''' <summary>
''' Vertex for the cloud tool; its state is split between the base vertex (geometry, style, ports,
''' labels) and the private label and flags below.
''' </summary>
<Serializable()> Friend Class NovoSegCloud
    Inherits NGraphVertex
    Implements IEvbeniaObj

#Region " Fields "

    ''' <summary>
    ''' Set by AddToDocument and readable or writable through IsInDocument.
    ''' </summary>
    Private _AddedToDoc As Boolean = False
    Private LastDrawn As NGraphVertex
    Private _LineEndSize As Integer
    ''' <summary>
    ''' Reported unchanged through SupportsTransparency.
    ''' </summary>
    Private SupportsTrans As Boolean = True
    ''' <summary>
    ''' Set only by the points constructor, from the geometry's IsValid; the default constructor
    ''' leaves it False, so AddToDocument adds nothing for such an instance.
    ''' </summary>
    Private _isValidCloud As Boolean = False
    Private _Text As String

#End Region
    ''' <summary>
    ''' MyBase.Clone runs the inherited Clone, not the override below that blanks the text. The
    ''' fill, stroke and text styles are then cloned so the copy does not share those attribute
    ''' objects with this shape.
    ''' </summary>
    Public Overloads Function NovoClone() Implements IEvbeniaObj.NovoClone
        Dim novoPoly As NovoSegCloud = MyBase.Clone
        ' Goes through the Rotation setter on the copy, which rotates it by the difference between
        ' this shape's angle and the copy's current one.
        novopoly.Rotation = Me.Rotation
        novopoly.Style.FillStyle = CType(CType(Style.FillStyle, NAttribute).Clone, NFillStyle)
        novopoly.Style.StrokeStyle = CType(CType(Style.StrokeStyle, NAttribute).Clone, NStrokeStyle)
        novopoly.myText = _textLabel.Text
        novopoly._textLabel.TextStyle = CType(CType(_textLabel.TextStyle, NAttribute).Clone, NTextStyle)
        ' The label rectangle and bounds are copied last so the copy's label sits over the same
        ' area as the original.
        novopoly._textLabel.Rect = _textLabel.Rect
        novopoly.Bounds = Bounds
        Return novopoly
    End Function
#Region " Properties "

    <[Property]("Border Weight", "1,2,3,4,5,6,7,8,9"), _
    CategoryAttribute("Style"), _
    Description("Set the stroke weight for this Border")> _
    Public Property Weight() As Integer
        Get
            ' A missing stroke style is created on first read with width 1 and the panel's border
            ' colour, so the getter never reads a null style.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            ' Convert.ToInt32 rounds the stored width to the nearest whole number, halves going to
            ' the even neighbour, so 2.5 reads as 2.
            Return Convert.ToInt32(Style.StrokeStyle.Width.Value)
        End Get
        Set(ByVal Value As Integer)
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            End If
            ' Runs even when the style was just created, so the width is always the requested
            ' value.
            Style.StrokeStyle.Width = New NLength(Value)
        End Set
    End Property
    Public Property StrokeColour() As Color
        Get
            ' Same lazy creation as Weight: width 1 and the panel's border colour.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As Color)
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, Value)
            End If
            Style.StrokeStyle.Color = Value
        End Set
    End Property
    <[Property]("Border Type", "Solid,Dash,Dot,DashDot"), _
    Description("Set the line type for this Border"), _
    CategoryAttribute("Style")> Public Property LType() As LinePattern
        Get
            ' Unlike Weight and StrokeColour, this property does not create a missing stroke
            ' style, so one must already exist before LType is read or set.
            Return Style.StrokeStyle.Pattern
        End Get
        Set(ByVal Value As LinePattern)
            Style.StrokeStyle.Pattern = Value
        End Set
    End Property
    Public Property FillColour() As Color
        Get
            ' A missing fill reads as black after creating a black solid fill.
            If Style.FillStyle Is Nothing Then
                Style.FillStyle = New NColorFillStyle(Color.Black)
            End If
            Return Style.FillStyle.GetPrimaryColor
        End Get
        Set(ByVal Value As Color)
            ' Each set replaces the whole fill style with a solid colour, so any other fill kind
            ' is lost.
            Style.FillStyle = New NColorFillStyle(Value)
        End Set
    End Property
    ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpCLOUD
        End Get
    End Property
    <Description("Set the top point of this Object"), CategoryAttribute("Location"), [Property]("Top", "T")> Public Property myTop() As Single
        Get
            ' Rounded to two decimals only when read; the setter stores the value unrounded and
            ' keeps X unchanged.
            Return Math.Round(Location.Y, 2)
        End Get
        Set(ByVal Value As Single)
            Location = New PointF(Location.X, Value)
        End Set
    End Property
    <[Property]("Left", "T"), Description("Set the left point of this Object"), CategoryAttribute("Location")> Public Property myLeft() As Single
        Get
            Return Math.Round(Location.X, 2)
        End Get
        Set(ByVal Value As Single)
            ' Moves the shape horizontally and keeps its Y.
            Location = New PointF(Value, Location.Y)
        End Set
    End Property
    <Description("Set the Rotation of this Object"), [Property]("Rotation", "T"), CategoryAttribute("Location")> Public Overloads Property Rotation() As Single
        Get
            ' Transform.Rotation is converted from radians to degrees and rounded, so 0.5 radians
            ' reads as 28.65.
            Dim RotationD As Single = Math.Round(Transform.Rotation * 57.2957795, 2)
            Return RotationD
        End Get
        Set(ByVal Value As Single)
            If IsNumeric(Value) Then
                ' Rotates by the difference between the requested and current angle about the
                ' centre, so asking for 30 while at 10 rotates by 20. StencilTransform then
                ' applies the updated transform.
                Transform.Rotate(Value - Rotation, Center)
                StencilTransform(Transform)
            End If
        End Set
    End Property
    Property myHeight() As String
        Get
            ' The height is the distance between the centres of ports 0 and 1 (north and south), with
            ' the document's unit abbreviation appended. Port indexes come from the order in setports.
            Dim VertexLine As New NLine(CType(Ports.Nodes(0), NPort).Center, CType(Ports.Nodes(1), NPort).Center)
            Return Math.Round(VertexLine.Length, 2).ToString + mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit.Abbreviation
        End Get
        Set(ByVal Value As String)
            Dim vLength As Integer = Value.Length
            Dim vValue As String = Value
            Dim dAngle As Single = Me.Rotation
            Dim CurCenter As PointF = Me.Center

            ' Strips trailing characters until the rest parses, so "12.5cm" becomes "12.5". If no
            ' numeric prefix remains, vValue ends up empty and the value is ignored.
            If Not (IsNumeric(Value)) Then
                While vLength > 0
                    vValue = vValue.Remove(vValue.Length - 1, 1)
                    If IsNumeric(vValue) Then
                        Exit While
                    End If
                    vLength -= 1
                End While
            End If
            If Not IsNumeric(vValue) Then Exit Property
            ' The shape is first rotated back to zero about its saved centre so the new height
            ' runs along its own axis. It is then rotated back by the same angle about the same
            ' point.
            Transform.Rotate(-dAngle, CurCenter)
            StencilTransform(Transform)
            ' The typed value is in displayed units and is divided by the scale factor: "12.5cm"
            ' with a factor of 2 gives a model height of 6.25.
            Me.Height = Math.Round(CDbl(vValue), 2) / _CurrentScaleFactor
            Transform.Rotate(dAngle, CurCenter)
            StencilTransform(Transform)
        End Set
    End Property
    Property myWidth() As String
        Get
            ' Width is measured the same way, between ports 2 and 3 (west and east).
            Dim VertexLine As New NLine(CType(Ports.Nodes(2), NPort).Center, CType(Ports.Nodes(3), NPort).Center)
            Return Math.Round(VertexLine.Length, 2).ToString + mainFrm.pnlView.drawDocument.CustomWorldMeasurementUnit.Abbreviation
        End Get
        Set(ByVal Value As String)
            Dim vLength As Integer = Value.Length
            Dim vValue As String = Value
            Dim dAngle As Single = Me.Rotation
            Dim CurCenter As PointF = Me.Center

            ' Same trimming as in myHeight, for example "30mm" becomes "30"; a value with no
            ' numeric prefix leaves the width unchanged.
            If Not (IsNumeric(Value)) Then
                While vLength > 0
                    vValue = vValue.Remove(vValue.Length - 1, 1)
                    If IsNumeric(vValue) Then
                        Exit While
                    End If
                    vLength -= 1
                End While
            End If
            If Not IsNumeric(vValue) Then Exit Property
            ' Same unrotate, resize, re-rotate order as myHeight, so the width follows the shape's
            ' own axis and the centre stays fixed.
            Transform.Rotate(-dAngle, CurCenter)
            StencilTransform(Transform)
            Me.Width = Math.Round(CDbl(vValue), 2) / _CurrentScaleFactor
            Transform.Rotate(dAngle, CurCenter)
            StencilTransform(Transform)
        End Set
    End Property
    ReadOnly Property Area() As Double
        Get
            ' Uses model Width and Height directly, without the scale factor that myHeight and
            ' myWidth divide by, so a 10 by 4 shape reads 40.
            Return Math.Round(Me.Width * Me.Height, 2)
        End Get
    End Property
    Friend ReadOnly Property saveText() As String
        Get
            ' Holds the last value passed through myText; text changed any other way is not
            ' reflected here.
            Return _Text
        End Get
    End Property
    <Description("Set the text of this Object"), CategoryAttribute("Text"), [Property]("Text", "T")> Public Overloads Property myText() As String
        Get
            Return Text
        End Get
        Set(ByVal Value As String)
            Text = Value.ToString
            _Text = Value.ToString
        End Set
    End Property
    <Description("Set the font style of the text"), CategoryAttribute("Text"), [Property]("Font", "F")> Public Property myFont() As Font Implements IEvbeniaObj.myFont
        Get
            ' A label without a text style is given 12-point Verdana before the font is read.
            If _textLabel.TextStyle Is Nothing Then
                _textLabel.TextStyle = New NTextStyle(New Font("Verdana", 12, FontStyle.Regular, GraphicsUnit.Point))
            End If
            ' Reading the font replaces the label's font with one built from the font alone, in
            ' points, and keeps the rest of the text style.
            Dim NewFont As New Font(_textLabel.TextStyle.FontStyle.Name, Convert.ToSingle(_textLabel.TextStyle.FontStyle.EmSize.Value), _
               _textLabel.TextStyle.FontStyle.Style, GraphicsUnit.Point)
            _textLabel.TextStyle.FontStyle = New NFontStyle(NewFont.Name, NewFont.SizeInPoints, NewFont.Style)
            Return NewFont
        End Get
        Set(ByVal Value As Font)
            _textLabel.TextStyle = New NTextStyle(Value)
        End Set
    End Property
    Public ReadOnly Property GetDocument() As NDrawingDocument
        Get
            Dim j As Integer = 0
            Dim docObj As Object = Me.RootNode
            ' Walks up through RootNode at most five more times; if no NDrawingDocument is
            ' reached, TryCast returns Nothing. Callers such as SetLabelToEdit test for that.
            Do Until (TypeOf (docObj) Is NDrawingDocument) Or j >= 5   'timeout
                docObj = docObj.rootnode
                j = j + 1
            Loop
            Return TryCast(docObj, NDrawingDocument)
        End Get
    End Property
    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property
#End Region

    Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal Value As Boolean)
            _AddedToDoc = Value
        End Set
    End Property

    Public Function AddToDocument(ByRef aDoc As NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        ' A shape whose geometry was not valid is not added, and the function then returns False,
        ' the default for a Boolean function.
        If _isValidCloud Then
            _AddedToDoc = True
            aDoc.AddChild(Me)
            Return True
        End If
    End Function
    Function setports()
        ' Removes existing ports from the last index down, so removing one does not shift the
        ' indexes still to be visited.
        For i As Integer = Ports.ChildrenCount(Nothing) - 1 To 0 Step -1
            Ports.RemoveChildAt(i)
        Next
        ' add 4 ports
        Dim nPort, sPort, wPort, ePort As NPort
        ' Ports sit at the midpoints of the model bounds' top, bottom, left and right edges as
        ' they are at call time. They are added as north, south, west, east, which gives the
        ' indexes 0 to 3 that myHeight and myWidth read.
        nPort = New NPort(New PointF(Me.Center.X, Me.ModelBounds.Top))
        sPort = New NPort(New PointF(Me.Center.X, Me.ModelBounds.Bottom))
        wPort = New NPort(New PointF(Me.ModelBounds.Left, Me.Center.Y))
        ePort = New NPort(New PointF(Me.ModelBounds.Right, Me.Center.Y))

        Ports.AddChild(nPort)
        Ports.AddChild(sPort)
        Ports.AddChild(wPort)
        Ports.AddChild(ePort)
    End Function
#Region " Methods "

    'example of how a drawn cloud can be instantiated on (re)load
    Public Sub New(ByVal points As Queue)
        ' Geometry is built from the queued points, and its IsValid result decides whether ports
        ' and the default stroke and fill are applied.
        MyBase.New(New mySegCloud(New SegCloudGeometry(points)))
        _isValidCloud = CType(Geometry, mySegCloud).CloudGeometry.IsValid
        ' Drops the label at index 0 so the custom NovoLabel added below can become the default
        ' label.
        Labels.RemoveChildAt(0)

        _textLabel = New NovoLabel
        _textLabel.Rect = Bounds
        _textLabel.TextStyle = New NTextStyle(mainFrm.Dfont, Color.Black)
        ' DoneEditing is wired so the view leaves edit mode when label editing ends.
        AddHandler _textLabel.DoneEditing, New NovoLabel.DoneEditingEventHandler(AddressOf DoneEditing)
        Labels.AddChild(_textLabel)
        Labels.DefaultLabelUniqueId = _textLabel.UniqueId

        If _isValidCloud Then
            setports()
            'remember to set the autoupdate property
            Me.AutoUpdateModelBounds = True

            ' create a specific style 
            Style.StrokeStyle = New NStrokeStyle(2, mainFrm.pnlColour.BorderColour)
            Style.FillStyle = New NColorFillStyle(mainFrm.pnlColour.FillColour)

        End If

        ' The label just created is detached and removed as the last child, then replaced by one
        ' that shares Style.TextStyle. The font set a few lines above is therefore not kept.
        RemoveHandler _textLabel.DoneEditing, New NovoLabel.DoneEditingEventHandler(AddressOf DoneEditing)
        Labels.RemoveChildAt(Labels.ChildrenCount(Nothing) - 1)
        _textLabel = New NovoLabel
        _textLabel.Rect = Bounds
        _textLabel.TextStyle = Style.TextStyle
        AddHandler _textLabel.DoneEditing, New NovoLabel.DoneEditingEventHandler(AddressOf DoneEditing)
        Labels.AddChild(_textLabel)
        Labels.DefaultLabelUniqueId = _textLabel.UniqueId
    End Sub
    'define an empty default constructor which is mandatory for NBPF files to work correctly
    Public Sub New()
        ' Parameterless path: the geometry starts empty and ports are set at once, without the
        ' validity check the points constructor makes.
        MyBase.New(New mySegCloud(New SegCloudGeometry))
        setports()
        Labels.RemoveChildAt(0)
        _textLabel = New NovoLabel

        _textLabel.TextStyle = New NTextStyle(mainFrm.Dfont, Color.Black)
        _textLabel.Rect = Bounds
        _textLabel.TextStyle = Style.TextStyle
        AddHandler _textLabel.DoneEditing, New NovoLabel.DoneEditingEventHandler(AddressOf Me.DoneEditing)
        Labels.AddChild(_textLabel)
        Labels.DefaultLabelUniqueId = _textLabel.UniqueId
        Style.TextStyle = _textLabel.TextStyle

        'remember to set the autoupdate property
        Me.AutoUpdateModelBounds = True

        ' create a specific style 
        Style.StrokeStyle = New NStrokeStyle(2, mainFrm.pnlColour.FillColour)

        ' Goes through the FillColour setter, which installs a fresh solid fill.
        FillColour = mainFrm.pnlColour.FillColour
    End Sub
#End Region
#Region " NEW Drawing Methods "
    Public Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
        ' Only the first queued point is read, through a late-bound Peek result.
        Dim StartPoint As Object = PointsQueue.Peek
        ' Refuses a click that shares either coordinate with the start point, which would give
        ' zero width or height: start (10,10) and click (10,40) returns False.
        Return Not (ClickPoint.X - StartPoint.X = 0 Or ClickPoint.Y - StartPoint.Y = 0)
    End Function
    Function CheckPoint(ByVal StartPoint As PointF, ByVal Endpoint As PointF) As PointF
        Dim newPoint As PointF
        ' Takes the smaller X and the smaller Y, giving the top-left corner of the rectangle the
        ' two points span: (50,20) and (10,40) give (10,20).
        newPoint.X = IIf(StartPoint.X < Endpoint.X, StartPoint.X, Endpoint.X)
        newPoint.Y = IIf(StartPoint.Y < Endpoint.Y, StartPoint.Y, Endpoint.Y)
        Return newPoint
    End Function
    Public Function DrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) Implements IEvbeniaObj.DrawObject
        ' The border colour is refreshed from the colour panel on every call, whether or not the
        ' click is accepted.
        StrokeColour = mainFrm.pnlColour.BorderColour
        Dim AboutPoint, StartPoint, EndPoint As PointF
        Dim shapeSize As SizeF
        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
            StartPoint = CheckPoint(PointsQueue.Peek, ClickPoint)
            AboutPoint = PointsQueue.Peek
            If shiftKey Then
                ' With shift held, both sides take the same length, chosen by comparing the sizes of
                ' the X and Y offsets: an offset of (40,25) gives 40 by 40.
                shapeSize = New SizeF(IIf(Math.Abs(ClickPoint.X - AboutPoint.X) > Math.Abs(ClickPoint.Y - AboutPoint.Y), Math.Abs(ClickPoint.X - AboutPoint.X), _
                               Math.Abs(ClickPoint.Y - AboutPoint.Y)), IIf(Math.Abs(ClickPoint.X - AboutPoint.X) > Math.Abs(ClickPoint.Y - AboutPoint.Y), _
                               Math.Abs(ClickPoint.X - AboutPoint.X), Math.Abs(ClickPoint.Y - AboutPoint.Y)))
            Else
                ' Without shift, each side is the absolute offset from the first queued point, so
                ' the rectangle can be dragged in any direction.
                shapeSize = New SizeF(Math.Abs(ClickPoint.X - AboutPoint.X), _
                                      Math.Abs(ClickPoint.Y - AboutPoint.Y))
            End If

            Return Me
        Else
            ' A rejected click falls back to a 1 by 1 size at the start point; Me is still
            ' returned in both branches.
            EndPoint = PointsQueue.Peek
            shapeSize = New SizeF(1, 1)

            Return Me
        End If
    End Function
#End Region

#Region " Label Editing and Cloning "
    Public Sub SetLabelToEdit()
        ' Only acts when the shape is attached to a document, whose resolution the label needs for
        ' its editing font.
        If GetDocument IsNot Nothing Then
            _textLabel.Resolution = GetDocument.Resolution
            _textLabel.SetEditFont()
        End If
    End Sub
    ''' <summary>
    ''' Handler for the label's DoneEditing event; it resets editing on the main view and restores
    ''' the display font, only when attached to a document.
    ''' </summary>
    Public Sub DoneEditing(ByVal sender As Object)
        If GetDocument IsNot Nothing Then
            mainFrm.pnlView.DrawingView.ResetEdit()
            _textLabel.SetDisplayFont()
        End If
    End Sub
    Public Overrides Function Clone() As Object
        Dim TextBlank As NTextPaintInfo = New NTextPaintInfo
        ' Copies through the base clone and then clears the text, so a plain Clone yields an
        ' unlabelled cloud; NovoClone bypasses this and keeps the text.
        Dim PolyClone As NovoSegCloud = MyBase.Clone
        PolyClone.Text = ""
        Return PolyClone
    End Function
#End Region

#Region " Cloud Label Control "
    ''' <summary>
    ''' The single editable label; its rectangle follows the bounds and its rotation follows the
    ''' shape.
    ''' </summary>
    Dim _textLabel As NovoLabel
    Protected Overrides Function OnBoundsChanging(ByVal newBounds As System.Drawing.RectangleF) As Boolean
        ' Runs before the bounds change and moves the label to the new rectangle. It returns True
        ' in every case.
        _textLabel.Rect = newBounds
        _textLabel.Invalidate()
        Return True
    End Function
    Protected Overrides Sub OnBoundsChanged()
        MyBase.OnBoundsChanged()
        ' Guards calls made before a constructor has assigned the label.
        If _textLabel Is Nothing Then Exit Sub
        _textLabel.Rotation = Rotation
    End Sub
#End Region

End Class

''' <summary>
''' Plain mutable holder for one arc: a bounding rectangle, a start angle and a sweep, stored as
''' given.
''' </summary>
<Serializable()> Friend Class ArcDescriptor
    Private _rect As RectangleF
    Private _angle, _sweep As Single
    Public Sub New(ByVal rect As RectangleF, ByVal ang As Single, ByVal swp As Single)
        _rect = rect
        _angle = ang
        _sweep = swp
    End Sub
    Public Property ArcRect() As RectangleF
        Get
            Return _rect
        End Get
        Set(ByVal Value As RectangleF)
            _rect = Value
        End Set
    End Property
    Public Property ArcAngle() As Single
        Get
            Return _angle
        End Get
        Set(ByVal Value As Single)
            _angle = Value
        End Set
    End Property
    Public Property ArcSweep() As Single
        Get
            Return _sweep
        End Get
        Set(ByVal Value As Single)
            _sweep = Value
        End Set
    End Property
End Class

''' <summary>
''' An ArrayList that also records the start and end points of one segment; its items are added by
''' code outside this class.
''' </summary>
<Serializable()> Friend Class SegmentArcs
    Inherits ArrayList
    Private _startPt, _endPt As PointF
    Public Sub New(ByVal sPt As PointF, ByVal ePt As PointF)
        _startPt = sPt
        _endPt = ePt
    End Sub

    Public Property StartPoint() As PointF
        Get
            Return _startPt
        End Get
        Set(ByVal Value As PointF)
            _startPt = Value
        End Set
    End Property

    Public Property EndPoint() As PointF
        Get
            Return _endPt
        End Get
        Set(ByVal Value As PointF)
            _endPt = Value
        End Set
    End Property

End Class
Public Class HypotonuseComparer
    Implements IComparer

    ''' <summary>
    ''' Orders by the value SegCloudGeometry.Hypot returns for each point's X and Y, largest first.
    ''' Values 3 and 5 put the point with 5 ahead. Each comparison casts both arguments to
    ''' CloudPoint.
    ''' </summary>
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
       Implements IComparer.Compare
        Dim cloudX, cloudY As Single
        cloudX = SegCloudGeometry.Hypot(CType(x, CloudPoint).Point.X, (CType(x, CloudPoint).Point.Y))
        cloudY = SegCloudGeometry.Hypot(CType(y, CloudPoint).Point.X, CType(y, CloudPoint).Point.Y)
        If cloudX < cloudY Then Return 1
        If cloudX > cloudY Then Return -1
        If cloudX = cloudY Then Return 0
    End Function
End Class
''' <summary>
''' The centre and starting angle are Shared, so constructing a new comparer replaces them for every
''' existing instance as well. Sorts with different centres must not overlap.
''' </summary>
Public Class AngleToCentreComparer
    Implements IComparer

    Const RadToDeg As Double = 57.2957795
    Private Shared CentrePoint As PointF
    Private Shared Init As Single
    Sub New(ByVal cp As PointF, ByVal initAng As Single)
        CentrePoint = cp
        Init = initAng
    End Sub
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim angleX, angleY As Single
        ' Line angles are multiplied by RadToDeg, so they are treated as radians.
        angleX = SegCloudGeometry.GetLineAngle(CentrePoint, CType(x, CloudPoint).Point) * RadToDeg
        'straights out the angle range from initial angle for point A to 360 deg 
        angleY = SegCloudGeometry.GetLineAngle(CentrePoint, CType(y, CloudPoint).Point) * RadToDeg
        ' Negative angles are moved into 0 to 360 before the starting angle is subtracted. With
        ' Init 90, a point at -45 degrees becomes 315 and then 225, and a point at 100 becomes 10.
        ' A point at 30 becomes -60 and sorts ahead of both.
        angleX = IIf(angleX < 0, angleX + 360, angleX) - Init
        angleY = IIf(angleY < 0, angleY + 360, angleY) - Init
        ' Ascending order, so the point closest after the starting angle comes first.
        If angleX < angleY Then Return -1
        If angleX > angleY Then Return 1
        If angleX = angleY Then Return 0
    End Function
End Class
''' <summary>
''' Pairs a point with an integer index; sorting with the comparers above reorders CloudPoints but
''' leaves each one's Index unchanged.
''' </summary>
<Serializable()> Public Class CloudPoint
    Private _index As Integer
    Private _point As PointF
    Public Sub New(ByVal sPt As PointF, ByVal ind As Integer)
        _index = ind
        _point = sPt
    End Sub

    Public Property Point() As PointF
        Get
            Return _point
        End Get
        Set(ByVal Value As PointF)
            _point = Value
        End Set
    End Property

    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal Value As Integer)
            _index = Value
        End Set
    End Property
End Class
