Option Strict Off
Option Explicit On
Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports Nevron.Dom
<Serializable()> Friend Class NovoAngle
    Inherits NRoutableGraphEdge
    Implements IEvbeniaObj

    Const RadToDeg# = 57.2957795
    Dim LastDrawn As NPolyline
    ''' <summary>
    ''' Label on this edge that shows the computed angle; both constructors add a label to Labels
    ''' and make it the default label.
    ''' </summary>
    Private _lineLabel As NLogicalLineLabel
    ''' <summary>
    ''' Width and height of both square arrowheads, used when the parameterless constructor builds
    ''' the arrowhead styles.
    ''' </summary>
    Dim _LineEndSize As Integer = 5

    ''' <summary>
    ''' The getter first creates a Verdana 10 regular text style if none exists, then builds and
    ''' returns a new Font from that style's name, size and style. The setter replaces the text
    ''' style and lifts the label by the font size, so a 12 point font gives an offset of (0, -12).
    ''' </summary>
    <[Property]("Font", "F")> <System.ComponentModel.DescriptionAttribute("Set the font style of the text"), _
           System.ComponentModel.CategoryAttribute("Text")> _
    Public Property myFont() As Font Implements IEvbeniaObj.myFont
        Get
            If Me._lineLabel.Style.TextStyle Is Nothing Then
                Me._lineLabel.Style.TextStyle = New NTextStyle(New Font("Verdana", 10, Drawing.FontStyle.Regular, GraphicsUnit.Point))
            End If
            Dim aFont As New Font(Me._lineLabel.Style.TextStyle.FontStyle.Name, Me._lineLabel.Style.TextStyle.FontStyle.EmSize.Value, Me._lineLabel.Style.TextStyle.FontStyle.Style, GraphicsUnit.Point)
            Return aFont
        End Get
        Set(ByVal theFont As Font)
            Me._lineLabel.Style.TextStyle = New NTextStyle(New Font(theFont.FontFamily.Name, theFont.Size, theFont.Style, GraphicsUnit.Point))
            Me._lineLabel.Style.TextStyle.Offset = New NPoint(0, -theFont.Size)
        End Set
    End Property

    Property LineEndSize() As Integer
        Get
            Return Me._LineEndSize
        End Get
        Set(ByVal value As Integer)
            Me._LineEndSize = value
            ' The same value goes into both dimensions of both arrowheads, so 7 gives NSize(7, 7)
            ' at each end.
            MyBase.Style.StartArrowheadStyle.Size = New Nevron.GraphicsCore.NSize(Me._LineEndSize, Me._LineEndSize)
            MyBase.Style.EndArrowheadStyle.Size = New Nevron.GraphicsCore.NSize(Me._LineEndSize, Me._LineEndSize)
        End Set
    End Property

    ''' <summary>
    ''' The getter creates a width-1 stroke in the panel border colour if none exists and returns
    ''' the width through CInt. The setter sets the width whether or not it first had to create the
    ''' stroke.
    ''' </summary>
    <[Property]("Line Weight", "1,2,3,4,5,6,7,8,9"), _
        System.ComponentModel.CategoryAttribute("Size"), _
        System.ComponentModel.DescriptionAttribute("Set the stroke weight for this line")> _
    Property LineWeight() As Integer
        Get
            If MyBase.Style.StrokeStyle Is Nothing Then
                MyBase.Style.StrokeStyle = ( _
                    New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour))
            End If
            Return CInt(MyBase.Style.StrokeStyle.Width.Value)
        End Get
        Set(ByVal value As Integer)
            If MyBase.Style.StrokeStyle Is Nothing Then
                MyBase.Style.StrokeStyle = ( _
                    New NStrokeStyle(value, mainFrm.pnlColour.BorderColour))
            End If
            MyBase.Style.StrokeStyle.Width = New NLength(value)
        End Set
    End Property

    ''' <summary>
    ''' Relies on the stroke style that the parameterless constructor always assigns.
    ''' </summary>
    <[Property]("Line Type", "Solid,Dash,Dot,DashDot")> _
    Property LType() As Nevron.GraphicsCore.LinePattern
        Get
            LType = MyBase.Style.StrokeStyle.Pattern
        End Get
        Set(ByVal value As Nevron.GraphicsCore.LinePattern)
            MyBase.Style.StrokeStyle.Pattern = value
        End Set
    End Property

    ''' <summary>
    ''' Head maps to the start arrowhead and Tail to the end arrowhead.
    ''' </summary>
    Property Head() As ArrowheadShape
        Get
            Head = MyBase.Style.StartArrowheadStyle.Shape
        End Get
        Set(ByVal value As ArrowheadShape)
            MyBase.Style.StartArrowheadStyle.Shape = value
        End Set
    End Property

    Property Tail() As ArrowheadShape
        Get
            Tail = MyBase.Style.EndArrowheadStyle.Shape
        End Get
        Set(ByVal value As ArrowheadShape)
            MyBase.Style.EndArrowheadStyle.Shape = value
        End Set
    End Property

    Property StrokeColour() As System.Drawing.Color
        Get
            If MyBase.Style.StrokeStyle Is Nothing Then
                MyBase.Style.StrokeStyle = ( _
                    New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour))
            End If
            Return MyBase.Style.StrokeStyle.Color
        End Get
        Set(ByVal value As System.Drawing.Color)
            If MyBase.Style.StrokeStyle Is Nothing Then
                MyBase.Style.StrokeStyle = ( _
                    New Nevron.GraphicsCore.NStrokeStyle(1, value))
            End If
            ' Setting the stroke colour also fills both arrowheads with that colour, so afterwards
            ' FillEnds reads True.
            MyBase.Style.StrokeStyle.Color = value
            MyBase.Style.StartArrowheadStyle.FillStyle = ( _
                New Nevron.GraphicsCore.NColorFillStyle(value))
            MyBase.Style.EndArrowheadStyle.FillStyle = ( _
                New Nevron.GraphicsCore.NColorFillStyle(value))
        End Set
    End Property

    ''' <summary>
    ''' The getter reports the stroke colour. It creates a default width-1 stroke in the border
    ''' colour if none exists.
    ''' </summary>
    Property FillColour() As System.Drawing.Color
        Get
            If MyBase.Style.StrokeStyle Is Nothing Then
                MyBase.Style.StrokeStyle = ( _
                    New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour))
            End If
            Return MyBase.Style.StrokeStyle.Color
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.Style.StrokeStyle.Color = MyBase.Style.StrokeStyle.Color
        End Set
    End Property

    Property FillEnds() As Boolean
        Get
            ' Checks only the start arrowhead. The setter keeps both ends in step: True fills them
            ' with the current stroke colour and False removes both fills.
            Return Not MyBase.Style.StartArrowheadStyle.FillStyle Is Nothing
        End Get
        Set(ByVal value As Boolean)
            If value Then
                MyBase.Style.StartArrowheadStyle.FillStyle = ( _
                    New Nevron.GraphicsCore.NColorFillStyle(MyBase.Style.StrokeStyle.Color))
                MyBase.Style.EndArrowheadStyle.FillStyle = ( _
                    New Nevron.GraphicsCore.NColorFillStyle(MyBase.Style.StrokeStyle.Color))
            Else
                MyBase.Style.StartArrowheadStyle.FillStyle = Nothing
                MyBase.Style.EndArrowheadStyle.FillStyle = Nothing
            End If
        End Set
    End Property
    
    ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpANGLE
        End Get
    End Property
    
    <[Property]("Angle Acute", "")> _
    ReadOnly Property aAngle() As Double
        Get
            ' Needs exactly three points; otherwise the result is 0. Reading this property also
            ' writes the rounded angle into the label text.
            Dim acuteAngle As Double = If(Me.Points.Length = 3, System.Math.Round(Me.CalcAngle(Me.Points(0), Me.Points(1), Me.Points(2)), 0), 0)
            Me._lineLabel.Text = acuteAngle
            Return acuteAngle
        End Get
    End Property

    <[Property]("Angle Supplementary", "") _
    > _
Public ReadOnly Property oAngle() As Double
        Get
            ' Supplementary angle: a rounded angle of 60 gives 120, and fewer or more than three
            ' points give 180.
            Dim acuteAngle As Double = If(Me.Points.Length = 3, System.Math.Round(Me.CalcAngle(Me.Points(0), Me.Points(1), Me.Points(2)), 0), 0)
            Return 180 - acuteAngle
        End Get
    End Property

    Public Overrides Property Style() As Nevron.Diagram.NStyle
        Get
            Return MyBase.Style
        End Get
        Set(ByVal value As Nevron.Diagram.NStyle)
            MyBase.Style = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the angle from its three AnglePoints through the point-array constructor, which
    ''' makes new styles and labels rather than copying this instance's.
    ''' </summary>
    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone
        Dim newAngle As New NovoAngle(Me.AnglePoints)
        Return newAngle
    End Function

    Friend Property angleLable() As NLogicalLineLabel
        Get
            Return _lineLabel
        End Get
        Set(ByVal value As NLogicalLineLabel)
            _lineLabel = value
        End Set
    End Property

    ''' <summary>
    ''' Set to True by AddToDocument before the edge is added to the layer; IsInDocument can also
    ''' change it directly.
    ''' </summary>
    Private _AddedToDoc As Boolean = False

    Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal value As Boolean)
            _AddedToDoc = value
        End Set
    End Property

    ''' <summary>
    ''' Always returns True. aDoc is passed ByRef, but this method never reassigns it.
    ''' </summary>
    Public Function AddToDocument(ByRef aDoc As Nevron.Diagram.NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        _AddedToDoc = True
        aDoc.AddChild(CType(Me, Nevron.Dom.INNode))
        Return True
    End Function

    ''' <summary>
    ''' Chains to the parameterless constructor for styles and a first label. pts is used only when
    ''' it holds exactly three points; with any other length AnglePoints stays empty and the
    ''' indexing below fails.
    ''' </summary>
    Public Sub New(ByVal pts() As System.Drawing.PointF)
        Me.New()
        If pts.Length = 3 Then tempPoints = pts
        ' The first two points go into the queue and the third is the click, so DrawObject builds
        ' a three-element point array. If CanDrawObject rejects the third point, base Points is
        ' not assigned here.
        Dim aQueue As New Queue()
        aQueue.Enqueue(Me.AnglePoints(0))
        aQueue.Enqueue(Me.AnglePoints(1))
        Me.DrawObject(Me.AnglePoints(2), aQueue, False, True)
        Dim aLabel As NLogicalLineLabel
        ' A second label replaces the one the parameterless constructor created. The earlier label
        ' stays in Labels, but _lineLabel no longer refers to it.
        aLabel = New NLogicalLineLabel("adsf", Me.UniqueId, 95, False, True)

        aLabel.Style.TextStyle = New NTextStyle(mainFrm.Dfont)
        aLabel.Style.TextStyle.Offset = New NPoint(0, -10)

        Me.Labels.AddChild(aLabel)
        _lineLabel = aLabel
        'handy for you and for evbenia the defaultlabelid  is 
        'where the new labels typed from the dockpanel.txttrace
        'is being added too. 
        Me.Labels.DefaultLabelUniqueId = _lineLabel.UniqueId
        ' With three points the label shows the angle rounded to whole degrees, for example 45;
        ' otherwise it is set to an empty string.
        _lineLabel.Text = IIf(Me.Points.Length = 3, System.Math.Round(Me.CalcAngle(Me.Points(0), Me.Points(1), Me.Points(2)), 0), "")
    End Sub

    Public Sub New()
        ' A polyline edge that is never rerouted automatically, so its corner points stay where
        ' they were drawn.
        MyBase.New(Nevron.Diagram.RoutableEdgeType.Polyline, Nevron.Diagram.RerouteMode.Never)
        ' Default stroke is width 1 in the colour panel's border colour.
        MyBase.Style.StrokeStyle = (New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour))

        ' Both ends start with no arrowhead shape, a square of _LineEndSize and a fill in the
        ' border colour.
        MyBase.Style.StartArrowheadStyle = ( _
            New Nevron.Diagram.NArrowheadStyle( _
                Nevron.Diagram.ArrowheadShape.None, _
                "", _
                New Nevron.GraphicsCore.NSize(Me._LineEndSize, Me._LineEndSize), _
                New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.BorderColour), _
                MyBase.Style.StrokeStyle))

        MyBase.Style.EndArrowheadStyle = ( _
                New Nevron.Diagram.NArrowheadStyle( _
                    Nevron.Diagram.ArrowheadShape.None, _
                    "", _
                    New Nevron.GraphicsCore.NSize(Me._LineEndSize, Me._LineEndSize), _
                    New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.BorderColour), _
                    MyBase.Style.StrokeStyle))

        ' Both arrowheads hold the same stroke style object as the edge, so changing its colour or
        ' width in place also shows on the ends.
        MyBase.Style.StartArrowheadStyle.StrokeStyle = MyBase.Style.StrokeStyle
        MyBase.Style.EndArrowheadStyle.StrokeStyle = MyBase.Style.StrokeStyle

        '** Set the text style *****************************************************
        MyBase.Style.TextStyle = New Nevron.GraphicsCore.NTextStyle(New Font("Verdana", 10, FontStyle.Bold, GraphicsUnit.Point), Drawing.Color.Black)
        MyBase.Style.TextStyle.Offset = New NPoint(0, 4)
        MyBase.BridgeTargets = BridgeTargets.None
        MyBase.InteractionStyle.EditPlugs = False
        ' The first label instance is replaced at once; only the second one is added to Labels.
        _lineLabel = New NLogicalLineLabel()
        _lineLabel = New NLogicalLineLabel("", Me.UniqueId, 95, False, True)
        _lineLabel.Style.TextStyle = New NTextStyle(New Font("Verdana", 10, FontStyle.Regular, GraphicsUnit.Point), mainFrm.pnlColour.BorderColour)
        _lineLabel.Style.TextStyle.Offset = New NPoint(0, -10)
        Me.Labels.AddChild(_lineLabel)
        Me.Labels.DefaultLabelUniqueId = _lineLabel.UniqueId

    End Sub

    Public Overloads Function CanDrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As System.Collections.Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
        ' Peek needs a non-empty queue; on an empty queue it throws InvalidOperationException.
        Dim FirstPoint = PointsQueue.Peek
        ' Rejects clicks on or beyond any edge of the drawing document.
        If ClickPoint.X <= 0 Then Return False
        If ClickPoint.Y <= 0 Then Return False
        If ClickPoint.X >= mainFrm.pnlView.drawDocument.Width Then Return False
        If ClickPoint.Y >= mainFrm.pnlView.drawDocument.Height Then Return False
        ' Also rejects a click that shares X or Y with the first point. With a first point of
        ' (10,20), a click at (10,50) returns False.
        Return Not (ClickPoint.X - FirstPoint.X = 0 Or ClickPoint.Y - FirstPoint.Y = 0)
    End Function

    Public Function DrawObject(ByVal ClickPoint As System.Drawing.PointF, _
                              ByVal PointsQueue As System.Collections.Queue, _
                              Optional ByVal shiftKey As Boolean = False, _
                              Optional ByVal FinalDraw As Boolean = True) As Object Implements IEvbeniaObj.DrawObject

        ' Current panel colours are applied first. Through the StrokeColour setter this also
        ' refills both arrowheads.
        Me.FillColour = mainFrm.pnlColour.FillColour
        Me.StrokeColour = mainFrm.pnlColour.BorderColour
        Dim arr = PointsQueue.ToArray
        ' Acts only when the queue does not hold three points. When it holds exactly three, the
        ' function falls through and returns Nothing.
        If arr.Length <> 3 Then
            ' ReDim gives arr.Length + 1 slots, so two queued points produce a three-element array
            ' with room for the click.
            ReDim tempPoints(arr.Length)
            Dim n As Integer
            For n = 0 To arr.Length - 1
                tempPoints(n) = arr(n)
            Next

            If Me.CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
                ' After the loop n equals arr.Length, so the click fills the last slot. shiftKey
                ' and FinalDraw do not change the result.
                tempPoints(n) = ClickPoint
                MyBase.Points = tempPoints
                Return Me
            End If
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Backing array for AnglePoints. It starts empty, is replaced by DrawObject's ReDim, and is
    ''' overwritten in place by CalcAngle.
    ''' </summary>
    Private tempPoints() As PointF = New PointF() {}
    Private _tempPts(2) As PointF
    Friend Readonly Property AnglePoints() As PointF()
        Get
            Return tempPoints
        End Get
    End Property

    Public ReadOnly Property GetDocument() As NDrawingDocument
        Get
            ' Climbs through RootNode with late binding for up to six steps and returns Nothing if
            ' no NDrawingDocument is reached.
            Dim temp As Object = Me.RootNode
            Dim i As Integer = 0
            While Not TypeOf temp Is NDrawingDocument
                temp = temp.rootnode
                i += 1
                If i > 5 Then Exit While
            End While
            Return TryCast(temp, NDrawingDocument)
        End Get
    End Property

    ''' <summary>
    ''' Returns the angle at Mid between the rays to First and Sec, in degrees from 0 to 180. It
    ''' needs tempPoints to have at least three slots, because it first stores the three points
    ''' there.
    ''' </summary>
    Public Function CalcAngle(ByVal First As PointF, ByVal Mid As PointF, ByVal Sec As PointF) As Double

        tempPoints(0) = First : tempPoints(1) = Mid : tempPoints(2) = Sec
        Dim L As Double
        Dim mY, mX, cY, cX, sY, sX As Long
        Dim L1 As Double
        Dim L2 As Double

        ' Coordinates are rounded to one decimal and then stored in Long variables, so the case
        ' tests below compare whole numbers.
        mX = Math.Round(Mid.X, 1)
        mY = Math.Round(Mid.Y, 1)
        cX = Math.Round(First.X, 1)
        cY = Math.Round(First.Y, 1)
        sX = Math.Round(Sec.X, 1)
        sY = Math.Round(Sec.Y, 1)

        ' These four cases cover both rays lying along the same vertical or horizontal line on the
        ' same side of Mid, which gives 0.
        If cX - mX = 0 And sX - mX = 0 And sY - mY >= 0 And cY - mY >= 0 Then
            L = 0

        ElseIf cX - mX = 0 And sX - mX = 0 And sY - mY <= 0 And cY - mY <= 0 Then
            L = 0

        ElseIf cY - mY = 0 And sY - mY = 0 And sX - mX >= 0 And cX - mX >= 0 Then
            L = 0

        ElseIf cY - mY = 0 And sY - mY = 0 And sX - mX <= 0 And cX - mX <= 0 Then
            L = 0


        ElseIf mX - cX = 0 And mX - sX = 0 Or mY - cY = 0 And mY - sY = 0 Then
            L = 180

        ElseIf mX - cX = 0 And mY - sY = 0 Or mX - sX = 0 And mY - cY = 0 Then
            L = 90

        Else

            ' L1 is the slope angle of the ray to First. A vertical ray has no finite slope, so
            ' plus or minus 90 is substituted depending on where Sec lies; otherwise Atan of the
            ' slope is used.
            If mX - cX = 0 And mX - sX > 0 And mY - sY > 0 And cY - mY < 0 Then
                L1 = 90
            ElseIf mX - cX = 0 And mX - sX > 0 And mY - sY > 0 And cY - mY > 0 Then
                L1 = -90
            ElseIf mX - cX = 0 And mX - sX < 0 Then
                L1 = -90
            ElseIf mX - cX = 0 And mX - sX > 0 And mY - sY < 0 And cY - mY < 0 Then
                L1 = 90
            ElseIf mX - cX = 0 And mX - sX > 0 And mY - sY < 0 And cY - mY > 0 Then
                L1 = -90
            Else
                ' The arctangent is converted to degrees with 180/3.14159, so results are slightly
                ' off whole numbers, for example 45.00003; the callers round them.
                L1 = Math.Atan((cY - mY) / (cX - mX)) * (180 / 3.14159)
            End If


            ' L2 is the slope angle of the ray to Sec, with the same substitution of plus or minus
            ' 90 for a vertical ray.
            If mX - sX = 0 And mX - cX > 0 And mY - cY > 0 And cY - mY < 0 Then
                L2 = -90
            ElseIf mX - sX = 0 And mX - cX > 0 And mY - cY > 0 And cY - mY > 0 Then
                L2 = -90
            ElseIf mX - sX = 0 And mX - cX < 0 Then
                L2 = -90
            ElseIf mX - sX = 0 And mX - cX > 0 And mY - cY < 0 And cY - mY < 0 Then
                L2 = 90
            ElseIf mX - sX = 0 And mX - cX > 0 And mY - cY < 0 And cY - mY > 0 Then
                L2 = -90
            Else
                L2 = Math.Atan((mY - sY) / (mX - sX)) * (180 / 3.14159)
            End If


            ' L1 and L2 are combined by which side of Mid each point lies on. For example, Mid
            ' (10,10), First (20,10) and Sec (20,20) give L1 = 0 and L2 = 45, and the branch at
            ' 461 returns 0 + 45 = 45.
            If cX - mX <= 0 And sX - mX < 0 Then
                L = Math.Abs(L1 - L2)

            ElseIf cX - mX <= 0 And sX - mX = 0 And mY - sY > 0 Then
                L = Math.Abs(L1 + L2)

            ElseIf cX - mX <= 0 And sX - mX = 0 And mY - sY < 0 Then
                L = Math.Abs(L1 - L2)

            ElseIf cX - mX >= 0 And sX - mX >= 0 And (cY - mY >= 0 And sY - mY <= 0 Or sY - mY >= 0 And cY - mY <= 0) Then
                L = Math.Abs(L1) + Math.Abs(L2)

            ElseIf cX - mX >= 0 And sX - mX >= 0 And cY - mY < 0 And sY - mY < 0 Then
                L = Math.Abs(L1 - L2)

            ElseIf (cX - mX <= 0 And sX - mX >= 0 Or cX - mX >= 0 And sX - mX <= 0) And cY - mY <= 0 And sY - mY < 0 Then
                If cX - mX <= 0 Then
                    L = Math.Abs(180 - L1 + L2)
                ElseIf cX - mX > 0 Then
                    L = Math.Abs(180 + L1 - L2)
                End If

            ElseIf (cX - mX <= 0 And sX - mX >= 0 Or cX - mX >= 0 And sX - mX <= 0) And cY - mY > 0 And sY - mY > 0 Then
                If cX - mX <= 0 Then
                    L = Math.Abs(180 + L1 - L2)
                ElseIf cX - mX > 0 Then
                    L = Math.Abs(180 - L1 + L2)
                End If

            ElseIf cX - mX < 0 And sX - mX > 0 Then
                ' When the points lie on opposite sides, the sum can exceed 180; the reflex angle
                ' is folded back, so 200 becomes 160.
                L = Math.Abs(180 - L1 + L2)
                If L > 180 Then L = 360 - L
            ElseIf cX - mX > 0 And sX - mX < 0 Then
                L = Math.Abs(180 - L1 + L2)
                If L > 180 Then L = 360 - L
            ElseIf mX - cX < 0 And mX - sX < 0 And mY - cY < 0 And mY - sY < 0 Then
                L = Math.Abs(L1 - L2)
            End If
        End If
        Return L
    End Function

    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            ' Always True, because the field is initialised to True and never changed.
            Return SupportsTrans
        End Get
    End Property

    Private SupportsTrans As Boolean = True

    Public Sub DoneEditing(ByVal sender As Object)

    End Sub

    Public Sub SetLabelToEdit()

    End Sub
End Class
