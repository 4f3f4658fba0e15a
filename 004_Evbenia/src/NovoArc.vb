Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports Nevron.Dom
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Defines a diagram arc shape that carries the drawing program's line styling: stroke weight,
''' colour, dash pattern and arrowhead ends. The constructor builds a stroke from the colour panel
''' and gives both arrowheads that stroke, filled ends and a square size. The styling properties
''' then read and write that shared Style. DrawObject checks a click against the first queued point
''' with CanDrawObject and, if it passes, builds the arc between the two points. Serialize and
''' DeSerialize turn the whole shape into a Base64 string and back, which relies on the Serializable
''' attribute.
''' </summary>
<Serializable()> Class NovoArc
    Inherits NEllipticalArc
    Implements IEvbeniaObj
    Private LastDrawn As NEllipticalArc

#Region "Properties"
    Private _LineEndSize As Integer = 5
    Private SupportsTrans As Boolean = True
    Private _AddedToDoc As Boolean = False

    '-- Line Ends Begin
    <Category("End Caps")> _
    <[Property]("End Cap Size", "1,2,3,4,5,6,7,8,9")> _
    <Description("Set the size of the line ending shape.")> _
    Public Property LineEndSize() As Integer
        Get
            Return _LineEndSize
        End Get
        Set(ByVal value As Integer)
            ' The stored size is kept so the getter can return it. Both arrowheads get a square of
            ' that size, so setting 7 makes each end 7 by 7.
            _LineEndSize = value
            Style.StartArrowheadStyle.Size = New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize)
            Style.EndArrowheadStyle.Size = New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize)
        End Set
    End Property

    <Description("Set the stroke weight for this line")> _
    <Category("Size")> _
    <[Property]("Line Weight", "1,2,3,4,5,6,7,8,9")> _
    Public Property Weight() As Integer
        Get
            ' The getter may create a default width-2 stroke in the panel's border colour, so
            ' reading Weight can change Style.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(2, mainFrm.pnlColour.BorderColour)
            End If
            ' CInt rounds the width, so a width of 2.5 reads back as 2, using banker's rounding.
            Return CInt(Style.StrokeStyle.Width.Value)
        End Get
        Set(ByVal value As Integer)
            ' A new stroke is built only when none exists; the next line sets the width in both
            ' cases.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(value, mainFrm.pnlColour.BorderColour)
            End If
            Style.StrokeStyle.Width = New NLength(value)
        End Set
    End Property


    <[Property]("Line Type", "Solid,Dash,Dot,DashDot")> _
    Public Property LType() As LinePattern
        Get
            ' This assumes StrokeStyle is already set, which the constructor ensures.
            Return Style.StrokeStyle.Pattern
        End Get
        Set(ByVal value As LinePattern)
            Style.StrokeStyle.Pattern = value
        End Set
    End Property

    <Category("End Caps")> _
    <[Property]("Line Head", "Closed Arrow,Open Arrow,Circle,Square,None")> _
 <Description("Set the line ending shape.")> _
    Public Property Head() As ArrowheadShape
        Get
            Return Style.StartArrowheadStyle.Shape
        End Get
        Set(ByVal value As ArrowheadShape)
            Style.StartArrowheadStyle.Shape = value
        End Set
    End Property

    <Category("End Caps")> _
      <[Property]("Line Tail", "Closed Arrow,Open Arrow,Circle,Square,None")> _
    <Description("Set the shape of the line's end.")> _
    Public Property Tail() As ArrowheadShape
        Get
            Return Style.EndArrowheadStyle.Shape
        End Get
        Set(ByVal value As ArrowheadShape)
            Style.EndArrowheadStyle.Shape = value
        End Set
    End Property

    Public Property StrokeColour() As Color
        Get
            ' As with Weight, reading the colour creates a stroke of width 1 if none exists.
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            Return Style.StrokeStyle.Color
        End Get
        Set(ByVal value As Color)
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, value)
            End If
            Style.StrokeStyle.Color = value
            ' Recolouring the stroke also gives both arrowheads a solid fill of that colour, so a
            ' non-Nothing fill makes FillEnds read True afterwards.
            Style.StartArrowheadStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(value)
            Style.EndArrowheadStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(value)
        End Set
    End Property

    Public Property FillColour() As Color
        Get
            If Style.StrokeStyle Is Nothing Then
                Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            End If
            ' This returns the stroke colour; the shape keeps no separate fill colour.
            Return Style.StrokeStyle.Color
        End Get
        Set(ByVal value As Color)
            Style.StrokeStyle.Color = Style.StrokeStyle.Color
        End Set
    End Property

    <Category("End Caps")> _
    <[Property]("Fill Line Ends", "Yes,No")> _
    <Description("Fill the line's end shapes.")> _
    Public Property FillEnds() As Boolean
        Get
            ' Only the start arrowhead is checked. The setter below always changes both ends
            ' together.
            Return Not Style.StartArrowheadStyle.FillStyle Is Nothing
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ' The fill colour comes from the current stroke colour, so filled ends match the
                ' line.
                Style.StartArrowheadStyle.FillStyle = New NColorFillStyle(Style.StrokeStyle.Color)
                Style.EndArrowheadStyle.FillStyle = New NColorFillStyle(Style.StrokeStyle.Color)
            Else
                Style.StartArrowheadStyle.FillStyle = Nothing
                Style.EndArrowheadStyle.FillStyle = Nothing
            End If
        End Set
    End Property

    Public ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpARC
        End Get

    End Property

    <[Property]("Line Length", "")> _
    Public ReadOnly Property LLength() As String
        Get
            ' The base length is scaled, rounded to two decimals and followed by the document
            ' unit's abbreviation. For example, a scaled length of 12.3456 reads "12.35" plus the
            ' abbreviation.
            Return Math.Round(MyBase.Length * _CurrentScaleFactor, 2).ToString & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation
        End Get
    End Property
#End Region

    Public Overrides Property Style() As Nevron.Diagram.NStyle
        Get
            Return MyBase.Style
        End Get
        Set(ByVal value As Nevron.Diagram.NStyle)
            MyBase.Style = value
        End Set
    End Property
    Public Function NovoClone() As [Object] Implements IEvbeniaObj.NovoClone
        ' Clone returns Object, so the result is cast back to NovoArc before it is handed out as
        ' Object.
        Dim aClone As NovoArc = CType(Me.Clone(), NovoArc)
        Return aClone
    End Function

    ReadOnly Property SupportsTransparency() As Boolean Implements Evbenia.IEvbeniaObj.SupportsTransparency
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

    Public Function AddToDocument(ByRef aDoc As Nevron.Diagram.NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        ' The flag is set before the child is added, and the call returns True whatever AddChild
        ' does.
        _AddedToDoc = True
        aDoc.AddChild(Me)
        Return True
    End Function

    Sub New()
        ' The starting stroke uses the panel's fill colour, not its border colour. DrawObject
        ' recolours it later.
        Style.StrokeStyle = New NStrokeStyle(2, mainFrm.pnlColour.FillColour)

        Style.StartArrowheadStyle = New Nevron.Diagram.NArrowheadStyle
        Style.EndArrowheadStyle = New Nevron.Diagram.NArrowheadStyle
        ' Each arrowhead is given the line's stroke style, so its outline follows the line.
        Style.StartArrowheadStyle.StrokeStyle = Style.StrokeStyle
        Style.EndArrowheadStyle.StrokeStyle = Style.StrokeStyle
        Style.StartArrowheadStyle.StrokeStyle = Style.StrokeStyle
        Style.EndArrowheadStyle.StrokeStyle = Style.StrokeStyle

        Style.StartArrowheadStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.FillColour)
        Style.EndArrowheadStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(mainFrm.pnlColour.FillColour)
        ' The size comes from _LineEndSize, which is 5 by default, so new arcs start with 5 by 5
        ' ends.
        Style.StartArrowheadStyle.Size = New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize)
        Style.EndArrowheadStyle.Size = New Nevron.GraphicsCore.NSize(_LineEndSize, _LineEndSize)
    End Sub


    Public Function DrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As System.Collections.Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object Implements IEvbeniaObj.DrawObject
        ' Colours are applied from the panel before the check, so they change even when the click
        ' is rejected.
        FillColour = mainFrm.pnlColour.FillColour
        StrokeColour = mainFrm.pnlColour.BorderColour
        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) = True Then
            ' Peek reads the start point without removing it, so the queue keeps its first point
            ' for later calls.
            DefineModel(CType(PointsQueue.Peek, System.Drawing.PointF), ClickPoint)
            Return Me
        Else
            Return Nothing
        End If
    End Function

    Public Function CanDrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As System.Collections.Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
        ' The start point is held as Object, so .X and .Y below are resolved late, at run time.
        Dim aStartPoint As Object = PointsQueue.Peek
        ' Clicks on or outside the drawing's edges are rejected. Zero and the full width or height
        ' count as outside.
        If ClickPoint.X <= 0 Then Return False
        If ClickPoint.Y <= 0 Then Return False
        If mainFrm.pnlView.drawDocument.Width <= ClickPoint.X Then Return False
        If mainFrm.pnlView.drawDocument.Height <= ClickPoint.Y Then Return False

        ' Either difference being zero means a vertical or horizontal line with no height or
        ' width. The check then falls through, and the function returns False, the Boolean
        ' default. Start (10,10) with click (10,40) gives False; click (30,40) gives True.
        If Not ((ClickPoint.X - aStartPoint.X = 0) Or (ClickPoint.Y - aStartPoint.Y = 0)) Then Return True

    End Function

    Function Serialize() As String
        Dim bf As BinaryFormatter = New BinaryFormatter
        Dim theArray As Byte()
        Dim ms As MemoryStream = New MemoryStream
        ' The whole object graph, including the base arc's state, is written to the memory stream.
        bf.Serialize(ms, Me)
        theArray = ms.ToArray
        ms.Close()
        ' Base64 turns the binary data into text that can be stored or passed as a string.
        Return Convert.ToBase64String(theArray)
    End Function

    Public Shared Function DeSerialize(ByVal aStr As String) As Object
        Dim bf As BinaryFormatter = New BinaryFormatter
        Dim rObj As Object
        Dim ms As MemoryStream = New MemoryStream(Convert.FromBase64String(aStr))
        ' The result is returned as Object; callers must cast it to NovoArc themselves.
        rObj = bf.Deserialize(ms)
        ms.Close()
        Return rObj
    End Function

    Public Sub DoneEditing(ByVal sender As Object)

    End Sub

    Public Sub SetLabelToEdit()
    End Sub
    Public Property myFont() As Font Implements IEvbeniaObj.myFont
        Get

        End Get
        Set(ByVal value As Font)

        End Set
    End Property

End Class
