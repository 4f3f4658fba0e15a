''' <summary>
''' Keeps the table's row heights and widths in list order and lays the rows out vertically, as
''' Columns does for the other axis. AddRows creates one diagram element per row, stacked from a
''' start point. MoveRows puts the existing elements back at positions taken from RowTop. UpdateRows
''' copies element heights back into the rows. AddRows must run before MoveRows or UpdateRows,
''' because both use each row's element.
''' </summary>
<Serializable()> _
Friend Class Rows
    Inherits CollectionBase
    Implements ICloneable

    Public Sub New()
        InnerList.Clear()
    End Sub

    Public Sub Add(ByVal i As Integer, ByVal w As Integer, ByVal h As Integer)
        ' Creates the new Row object 
        Dim myRow As New Row(i, w, h)

        ' Add to the list 
        MyBase.InnerList.Add(myRow)
    End Sub 'Add 

    Public Sub Insert(ByVal i As Integer, ByVal w As Integer, ByVal h As Integer)
        ' Creates the new Row object 
        Dim myRow As New Row(i, w, h)

        ' Insert into the list 
        MyBase.InnerList.Insert(i, myRow)
    End Sub

    Public Sub Delete(ByVal i As Integer)
        ' Remove from the list 
        MyBase.InnerList.RemoveAt(i)
    End Sub

    ''' <summary>
    ''' Only indices past the end give Nothing, so i must not be negative.
    ''' </summary>
    Public Function getRow(ByVal i As Integer) As Row
        If i > InnerList.Count - 1 Then
            Return Nothing
        Else
            Return CType(InnerList(i), Row)
        End If
    End Function

    Public Sub AddRows(ByVal startPoint As PointF, ByVal tb As Nevron.Diagram.NGeometryComposite)
        Dim sx As Integer = CType(startPoint.X, Integer)
        Dim sy As Integer = CType(startPoint.Y, Integer)

        Dim myTBELE As TableElement
        For t As Integer = 0 To Me.InnerList.Count - 1
            myTBELE = New TableElement
            ' Each element is one unit narrower than its row, with a black border and a fully
            ' transparent fill.
            myTBELE.Bounds = New RectangleF(CType(sx, Integer), CType(sy, Integer), Me.getRow(t).Width - 1, Me.getRow(t).Height)
            myTBELE.StrokeColour = Color.Black
            myTBELE.FillColour = Color.FromArgb(0, 0, 0, 0)
            getRow(t).TE = myTBELE
            ' Keeps a running total of heights, so from start (10, 20) with heights 15 and 25, the
            ' rows go to y 20 and 35.
            sy = sy + Me.getRow(t).Height
        Next

    End Sub

    Public Sub MoveRows(ByVal startPoint As PointF, ByVal tb As Nevron.Diagram.NGeometryComposite)
        Dim sx As Integer = CType(startPoint.X, Integer)
        Dim sy As Integer = CType(startPoint.Y, Integer)

        For t As Integer = 0 To Me.InnerList.Count - 1
            Dim myTBELE As TableElement
            myTBELE = getRow(t).TE
            ' RowTop gives the same offsets that AddRows accumulated, so in the example rows 0 and
            ' 1 again sit 0 and 15 below the start; the width is again one less than the row's.
            myTBELE.Bounds = New RectangleF(CType(sx, Integer), CType(sy + Me.RowTop(t), Integer), Me.getRow(t).Width - 1, Me.getRow(t).Height)
        Next

    End Sub

    Public Sub UpdateRows(ByVal startPoint As PointF, ByVal tb As Nevron.Diagram.NGeometryComposite)
        Dim sx As Integer = CType(startPoint.X, Integer)
        Dim sy As Integer = CType(startPoint.Y, Integer)

        For t As Integer = 0 To Me.InnerList.Count - 1
            ' Works in the reverse direction: the element's Single height is rounded to the
            ' nearest Integer and stored in the row.
            getRow(t).Height = CType(getRow(t).TE.Height, Integer)
        Next

    End Sub

    ''' <summary>
    ''' Sums the heights of the rows above i. Missing rows add nothing, so RowTop(Count) is the
    ''' total height.
    ''' </summary>
    Public Function RowTop(ByVal i As Integer) As Integer
        Dim l As Integer = 0
        If i > 0 Then
            While i > 0
                i = i - 1
                If Not getRow(i) Is Nothing Then
                    l = l + Me.getRow(i).Height
                End If
            End While
        End If
        Return l
    End Function

    ''' <summary>
    ''' Sums the heights of rows 0 to i inclusive, which equals RowTop(i + 1). i must be in range,
    ''' since each getRow result is used directly.
    ''' </summary>
    Public Function RowBottom(ByVal i As Integer) As Integer
        Dim l As Integer = 0
        While i >= 0


            l = l + Me.getRow(i).Height
            i = i - 1

        End While
        Return l
    End Function

    ''' <summary>
    ''' Gives every row the same width.
    ''' </summary>
    Public Sub setWidth(ByVal w As Integer)
        For t As Integer = 0 To Me.Count - 1
            getRow(t).Width = w
        Next
    End Sub


#Region "ICloneable Members"

    Function Clone() As Object Implements ICloneable.Clone

    End Function

#End Region

End Class

''' <summary>
''' Width and Height take Integers, so the Single fields only ever hold whole numbers.
''' </summary>
<Serializable()> _
Friend Class Row
#Region "Accesors"
    Private _index As Integer
    Private _Width As Single
    Private _Height As Single
    Private _cells As ArrayList
    Private _TBEle As TableElement

    Public Property TE() As TableElement
        Get
            Return Me._TBEle
        End Get
        Set(ByVal Value As TableElement)
            Me._TBEle = Value
        End Set
    End Property


    Public Property Height() As Integer
        Get
            Return CType(Me._Height, Integer)
        End Get
        Set(ByVal Value As Integer)
            Me._Height = Value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return CType(Me._Width, Integer)
        End Get
        Set(ByVal Value As Integer)
            Me._Width = Value
        End Set
    End Property

    Public Property index() As Integer
        Get
            Return Me._index
        End Get
        Set(ByVal Value As Integer)
            Me._index = Value
        End Set
    End Property
#End Region

    Public Sub New(ByVal i As Integer, ByVal w As Integer, ByVal h As Integer)
        Me.index = i
        Me.Width = w
        Me.Height = h
    End Sub

End Class
