''' <summary>
''' Keeps the table's column widths and heights in list order and works out each column's horizontal
''' position from them. ColLeft sums the widths before a column, and ColRight includes the column
''' itself. MoveColumns uses ColLeft to lay each column's diagram element side by side from a start
''' point, then refreshes the document's views. Each Column holds its sizes plus its diagram
''' element, which must be assigned before MoveColumns runs.
''' </summary>
<Serializable()> _
Friend Class Columns
    Inherits CollectionBase
    Implements ICloneable

    Public Sub New()
        InnerList.Clear()
    End Sub

    Public Sub Add(ByVal i As Integer, ByVal w As Integer, ByVal h As Integer)
        ' Creates the new Column object 
        Dim myCol As New Column(i, w, h)

        ' Add to the list 
        MyBase.InnerList.Add(myCol)
    End Sub 'Add 

    ''' <summary>
    ''' i is both the column's index field and its position in the list, so it must be from 0 to
    ''' Count.
    ''' </summary>
    Public Sub Insert(ByVal i As Integer, ByVal w As Integer, ByVal h As Integer)
        ' Creates the new Column object 
        Dim newCol As New Column(i, w, h)

        ' Insert into the list 
        MyBase.InnerList.Insert(i, newCol)
    End Sub

    Public Sub Delete(ByVal i As Integer)
        ' Remove from the list 
        MyBase.InnerList.RemoveAt(i)
    End Sub

    Public Function getColumn(ByVal i As Integer) As Column
        ' Out-of-range indices, whether negative or past the end, give Nothing instead of an
        ' error.
        If i < 0 Or i > Me.InnerList.Count - 1 Then
            Return Nothing
        Else
            Return CType(InnerList(i), Column)
        End If
    End Function

    Public Sub AddColumns(ByVal startPoint As PointF, ByVal tb As Nevron.Diagram.NGeometryComposite)
        Dim sx As Integer = CType(startPoint.X, Integer)
        Dim sy As Integer = CType(startPoint.Y, Integer)
    End Sub

    Public Sub MoveColumns(ByVal startPoint As PointF, ByVal tb As Nevron.Diagram.NGeometryComposite)
        Dim sx As Integer = CType(startPoint.X, Integer)
        Dim sy As Integer = CType(startPoint.Y, Integer)
        Dim myTBELE As TableElement

        For t As Integer = 0 To Me.InnerList.Count - 1
            myTBELE = getColumn(t).TE
            ' For example, with widths 50, 30 and 40 from start (10, 5), the columns go to x 10,
            ' 60 and 90, all at y 5.
            myTBELE.Bounds = New RectangleF(CType(sx + Me.ColLeft(t), Integer), CType(sy, Integer), Me.getColumn(t).Width, Me.getColumn(t).Height)
        Next

        tb.Document.RefreshAllViews()
    End Sub

    ''' <summary>
    ''' Returns the width of all columns before i, so widths 50, 30 and 40 give ColLeft(2) = 80.
    ''' Missing columns add nothing, so ColLeft(Count) is the total width.
    ''' </summary>
    Public Function ColLeft(ByVal i As Integer) As Integer
        Dim l As Integer = 0
        If i > 0 Then
            While i > 0
                i = i - 1
                If Not getColumn(i) Is Nothing Then
                    l = l + Me.getColumn(i).Width
                End If
            End While
        End If
        Return l
    End Function

    ''' <summary>
    ''' Sums the widths of columns 0 to i inclusive, so ColRight(i) equals ColLeft(i + 1). i must be
    ''' in range, since each getColumn result is used directly.
    ''' </summary>
    Public Function ColRight(ByVal i As Integer) As Integer
        Dim l As Integer = 0
        While i >= 0


            l = l + Me.getColumn(i).Width
            i = i - 1

        End While
        Return l
    End Function

    ''' <summary>
    ''' Gives every column the same height.
    ''' </summary>
    Public Sub setHeight(ByVal h As Integer)
        For t As Integer = 0 To Me.Count - 1
            getColumn(t).Height = h
        Next
    End Sub


#Region "ICloneable Members"

    Function Clone() As Object Implements ICloneable.Clone

    End Function

#End Region

End Class

''' <summary>
''' Width and Height take Integers, so the Single fields only ever hold whole numbers and the
''' Integer getters return them unchanged.
''' </summary>
<Serializable()> _
Friend Class Column
#Region "Accessors"
    Private _index As Integer
    Private _Width As Single
    Private _Height As Single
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
