Imports Nevron.GraphicsCore
Imports Nevron.Diagram

<Serializable()> Friend Class NovoBezier
    Inherits NBezierCurve
    Implements Evbenia.IEvbeniaObj

    ''' <summary>
    ''' Holds the curve last drawn during an interactive drag; nothing in this class reads or writes
    ''' it.
    ''' </summary>
    Dim LastDrawn As NBezierCurve

    ''' <summary>
    ''' The setter keeps both arrowheads the same square size, so start and end caps never differ in
    ''' size through this property; values outside the listed 1–9 choices are not rejected.
    ''' </summary>
    <[Property]("End Cap Size", "1,2,3,4,5,6,7,8,9"), _
                       System.ComponentModel.Category("End Caps"), _
                       System.ComponentModel.Description("Set the size of the line ending shape.")> _
                       Public Property LineEndSize() As Integer

        Get
            Return _LineEndSize
        End Get

        Set(ByVal Value As Integer)
            _LineEndSize = Value
            Style.StartArrowheadStyle.Size = New NSize(_LineEndSize, _LineEndSize)
            Style.EndArrowheadStyle.Size = New NSize(_LineEndSize, _LineEndSize)
        End Set

    End Property

    ''' <summary>
    ''' Field initialisers run before the constructor body, so the default constructor reads 5 here
    ''' and both arrowheads start at 5 by 5.
    ''' </summary>
    Dim _LineEndSize As Integer = 5


    <[Property]("Line Weight", "1,2,3,4,5,6,7,8,9"), _
                  System.ComponentModel.Category("Size"), _
                  System.ComponentModel.Description("Set the stroke weight for this line")> _
                  Public Property Weight() As Integer
        Get
            ' Reading the weight may change the style: if no stroke exists, one of width 1 in the
            ' colour panel's current border colour is created first, so the getter never
            ' dereferences a missing stroke.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = _
                       New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If


            Return Style.StrokeStyle.Width.Value
        End Get

        Set(ByVal Value As Integer)
            ' A missing stroke is created at the requested width; the width assignment below then
            ' applies to either the new or the existing stroke.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = _
                       New NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            End If
            Style.StrokeStyle.Width = New NLength(Value)
        End Set

    End Property


    ''' <summary>
    ''' Unlike Weight, neither accessor creates a stroke, so both rely on a stroke already being
    ''' set, as the default constructor does.
    ''' </summary>
    <[Property]("Line Type", "Solid,Dash,Dot,DashDot")> _
    Public Property LType() As LinePattern
        Get
            Return Style.StrokeStyle.Pattern

        End Get

        Set(ByVal Value As LinePattern)
            Style.StrokeStyle.Pattern = Value
        End Set

    End Property


    ''' <summary>
    ''' Head maps to the start arrowhead and Tail to the end arrowhead; both accept any
    ''' ArrowheadShape, not only the listed five.
    ''' </summary>
    <System.ComponentModel.Description("Set the line ending shape.")> _
    <System.ComponentModel.Category("End Caps")> <[Property]("Line Head", "Closed Arrow,Open Arrow,Circle,Square,None")> _
        Public Property Head() As ArrowheadShape
        Get
            Return Style.StartArrowheadStyle.Shape
        End Get

        Set(ByVal Value As ArrowheadShape)
            Style.StartArrowheadStyle.Shape = Value
        End Set

    End Property

    <System.ComponentModel.Description("Set the shape of the line's end.")> _
    <System.ComponentModel.Category("End Caps")> <[Property]("Line Tail", "Closed Arrow,Open Arrow,Circle,Square,None")> _
        Public Property Tail() As ArrowheadShape

        Get
            Return Style.EndArrowheadStyle.Shape
        End Get

        Set(ByVal Value As ArrowheadShape)
            Style.EndArrowheadStyle.Shape = Value

        End Set

    End Property

    ''' <summary>
    ''' The setter also gives both arrowheads a new fill in the same colour, so filled caps follow
    ''' the line colour, and FillEnds reads True afterwards even if it was False before.
    ''' </summary>
    Public Property StrokeColour() As Color

        Get
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)

            Return Style.StrokeStyle.Color

        End Get

        Set(ByVal Value As Color)

            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New NStrokeStyle(1, Value)

            Style.StrokeStyle.Color = Value
            Style.StartArrowheadStyle.FillStyle = New NColorFillStyle(Value)
            Style.EndArrowheadStyle.FillStyle = New NColorFillStyle(Value)

        End Set

    End Property

    ''' <summary>
    ''' The getter returns the stroke colour, creating a default stroke first if none exists, just
    ''' as StrokeColour does.
    ''' </summary>
    Public Property FillColour() As Color

        Get
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)

            Return Style.StrokeStyle.Color

        End Get

        Set(ByVal Value As Color)
            Style.StrokeStyle.Color = Style.StrokeStyle.Color
        End Set

    End Property

    ''' <summary>
    ''' Only the start arrowhead's fill is checked when reading; the setter fills both ends with the
    ''' current stroke colour or clears both, so the two ends stay in step through this property.
    ''' </summary>
    <System.ComponentModel.Description("Fill the line's end shapes.")> _
    <[Property]("Fill Line Ends", "Yes,No")> _
    <System.ComponentModel.Category("End Caps")> _
    Public Property FillEnds() As Boolean
        Get

            Return Not Style.StartArrowheadStyle.FillStyle Is Nothing

        End Get

        Set(ByVal Value As Boolean)

            If Value Then

                Style.StartArrowheadStyle.FillStyle = New NColorFillStyle(Style.StrokeStyle.Color)
                Style.EndArrowheadStyle.FillStyle = New NColorFillStyle(Style.StrokeStyle.Color)

            Else
                Style.StartArrowheadStyle.FillStyle = Nothing
                Style.EndArrowheadStyle.FillStyle = Nothing

            End If

        End Set
    End Property

    ''' <summary>
    ''' Fixed tag identifying this object to the toolbox as the Bezier tool.
    ''' </summary>
    Public ReadOnly Property ShapeType() As Evbenia.ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpBEZIER

        End Get
    End Property

    ''' <summary>
    ''' Delegates the copy to the base Clone and casts the result back to this type.
    ''' </summary>
    Public Function NovoClone() As Object Implements Evbenia.IEvbeniaObj.NovoClone
        Dim n2 As NovoBezier

        n2 = CType(Clone(), NovoBezier)

        Return n2

    End Function

    Public ReadOnly Property SupportsTransparency() As Boolean Implements Evbenia.IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property
    ''' <summary>
    ''' Starts True and is never reassigned in this class, so SupportsTransparency always reports
    ''' True.
    ''' </summary>
    Private SupportsTrans As Boolean = True

    Private _AddedToDoc As Boolean = False
    Public Property IsInDocument() As Boolean Implements Evbenia.IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal Value As Boolean)
            _AddedToDoc = Value
        End Set
    End Property
    ''' <summary>
    ''' Sets the in-document flag before adding the curve as a child of the given layer; the
    ''' function returns Nothing, which as a Boolean reads as False.
    ''' </summary>
    Public Function AddToDocument(ByRef aDoc As Nevron.Diagram.NLayer) As Boolean Implements Evbenia.IEvbeniaObj.AddToDocument
        _AddedToDoc = True
        aDoc.AddChild(Me)
        Return Nothing
    End Function

    ''' <summary>
    ''' Forwards straight to the base style; every property above reads and writes through this.
    ''' </summary>
    Public Overloads Overrides Property Style() As Nevron.Diagram.NStyle
        Get
            Return MyBase.Style
        End Get
        Set(ByVal value As Nevron.Diagram.NStyle)
            MyBase.Style = value
        End Set

    End Property

    Public Property myFont() As System.Drawing.Font Implements Evbenia.IEvbeniaObj.myFont
        Get

        End Get
        Set(ByVal value As System.Drawing.Font)

        End Set
    End Property

    ''' <summary>
    ''' Scales the curve's length by _CurrentScaleFactor, rounds to two places, and appends the
    ''' document's unit abbreviation; for example, a length of 120 at a factor of 0.5 gives "60"
    ''' followed by the abbreviation.
    ''' </summary>
    <[Property]("Line Length", "")> Public ReadOnly Property LLength() As String
        Get
            Return (Math.Round((Length * _CurrentScaleFactor), 2)).ToString & _
                          mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation

        End Get

    End Property


    ''' <summary>
    ''' Runs the default constructor first so the styles exist before the model is defined; PointF
    ''' is a structure passed ByVal, so the nudge below never reaches the caller's point.
    ''' </summary>
    Public Sub New(ByVal sPoint As PointF, ByVal ePoint As PointF)
        MyClass.New()

        ' Identical start and end points are pushed apart by 5 on each axis, so (10,10) to (10,10)
        ' becomes (10,10) to (15,15) and the curve is never zero length.
        If sPoint.X = ePoint.X And sPoint.Y = ePoint.Y Then
            ePoint.X = ePoint.X + 5
            ePoint.Y = ePoint.Y + 5
        End If

        DefineModel(sPoint, ePoint)
    End Sub

    Public Sub New()

        'Default Constructor

        Style.StrokeStyle = New NStrokeStyle(2, mainFrm.pnlColour.BorderColour)

        Style.StartArrowheadStyle = New NArrowheadStyle
        Style.EndArrowheadStyle = New NArrowheadStyle
        Style.StartArrowheadStyle.Shape = ArrowheadShape.ClosedArrow
        Style.EndArrowheadStyle.Shape = ArrowheadShape.ClosedArrow
        Style.StartArrowheadStyle.StrokeStyle = Style.StrokeStyle
        Style.EndArrowheadStyle.StrokeStyle = Style.StrokeStyle
        Style.StartArrowheadStyle.StrokeStyle = Style.StrokeStyle
        Style.EndArrowheadStyle.StrokeStyle = Style.StrokeStyle

        ' The initial arrowhead fill uses the panel's fill colour, whereas later StrokeColour and
        ' FillEnds calls fill the ends with the stroke colour.
        Style.StartArrowheadStyle.FillStyle = _
                         New NColorFillStyle(mainFrm.pnlColour.FillColour)
        Style.EndArrowheadStyle.FillStyle = _
                         New NColorFillStyle(mainFrm.pnlColour.FillColour)

        Style.StartArrowheadStyle.Size = _
             New NSize(_LineEndSize, _LineEndSize)

        Style.EndArrowheadStyle.Size = _
                             New NSize(_LineEndSize, _LineEndSize)

    End Sub

    ''' <summary>
    ''' The start point is peeked, not dequeued, from PointsQueue, so repeated calls during a drag
    ''' keep the same anchor; the result is Me when the check passes and Nothing otherwise.
    ''' </summary>
    Public Function DrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object Implements Evbenia.IEvbeniaObj.DrawObject

        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
            DefineModel(CType(PointsQueue.Peek, PointF), ClickPoint)
            Return Me
        Else
            Return Nothing
        End If


    End Function

    Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, ByVal shiftKey As Boolean) As Boolean Implements Evbenia.IEvbeniaObj.CanDrawObject
        ' Every call copies the panel's colours into the curve, even when the check then fails.
        FillColour = mainFrm.pnlColour.FillColour
        StrokeColour = mainFrm.pnlColour.BorderColour

        ' Peek throws InvalidOperationException on an empty Queue, so callers must queue the start
        ' point first.
        Dim sp As PointF = CType(PointsQueue.Peek, PointF)
        Dim r As Object = True

        ' A move of under one unit on either axis refuses the draw; for example, start (10,10) and
        ' click (30,10.5) differ by 0.5 in Y and give False.
        If Math.Abs(ClickPoint.X - sp.X) < 1 Then r = False
        If Math.Abs(ClickPoint.Y - sp.Y) < 1 Then r = False
        ' The click must also lie strictly inside the drawing document, between 0 and its width
        ' and height.
        If ClickPoint.X <= 0 Then Return False
        If ClickPoint.Y <= 0 Then Return False
        If mainFrm.pnlView.drawDocument.Width <= ClickPoint.X Then Return False
        If mainFrm.pnlView.drawDocument.Height <= ClickPoint.Y Then Return False


        Return CBool(r)
    End Function

    ''' <summary>
    ''' BinaryFormatter writes the whole object graph reachable from this curve, so every type it
    ''' reaches must be serializable for the call to succeed.
    ''' </summary>
    Public Function Serialize() As String
        'Returns this object serialized as a Base64 string.
        Dim b_formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim serializedData() As Byte
        Dim ms As New System.IO.MemoryStream
        b_formatter.Serialize(ms, Me)
        serializedData = ms.ToArray()
        ms.Close()
        Return System.Convert.ToBase64String(serializedData)
    End Function
    ''' <summary>
    ''' Returns a plain Object that the caller must cast; malformed Base64 makes FromBase64String
    ''' throw FormatException before any deserialization runs.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal aStr As String) As Object
        'Rebuilds an object from a Base64 string.

        Dim b_formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim serializedData() As Byte
        Dim ms As System.IO.MemoryStream
        Dim Obj As Object

        serializedData = System.Convert.FromBase64String(aStr)
        ms = New System.IO.MemoryStream(serializedData)
        Obj = b_formatter.Deserialize(ms)
        ms.Close()

        Return Obj
    End Function

    Public Sub DoneEditing(ByVal sender As Object)

    End Sub

    Public Sub SetLabelToEdit()

    End Sub

End Class
