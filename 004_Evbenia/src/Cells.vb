''' <summary>
''' Holds the table's Cell objects in one list and re-raises each cell's CellChanging, Selectcell
''' and WidthHeightUpdate events as its own, so a consumer subscribes once to the collection. Cells
''' are found by the column and row where they start. Handlers are attached when a cell is added.
''' UnHookEvents and ReHookEvents detach and reattach them for all cells, and must be called in
''' pairs, because each ReHookEvents call adds another handler and every event would then be
''' forwarded again.
''' </summary>
<Serializable()> _
Friend Class Cells
    Inherits CollectionBase
    Implements ICloneable

    Public Event CellChanging(ByVal sender As Cell, ByVal difx As Single, ByVal dify As Single)
    Public Event SelectedCell(ByRef c As Cell, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event WidthHeightUpdate(ByVal c As Cell, ByRef tw As Single, ByRef th As Single)

    Public Sub New()
        InnerList.Clear()
    End Sub

    ''' <summary>
    ''' The Object arguments are added late-bound, so Add(2, 3) makes a cell from column 2 to 3 and
    ''' from row 3 to 4.
    ''' </summary>
    Public Sub Add(ByVal Col As Object, ByVal Row As Object)
        ' Creates a cell spanning one column and one row 
        Add(Col, Col + 1, Row, Row + 1)
    End Sub

    Public Sub Delete(ByVal Col As Object, ByVal Row As Object)
        ' Removes the cell that starts at Col, Row; when no cell starts there, Remove receives
        ' Nothing and the list is unchanged.
        InnerList.Remove(getCell(Col, Row))
    End Sub

    Public Sub SyncLables()
        For Each c As Cell In InnerList
            c.RefreshLable()
        Next

    End Sub

    ''' <summary>
    ''' Matches only a cell's start corner, so a position inside a multi-cell span finds nothing;
    ''' without a match the result is Nothing.
    ''' </summary>
    Public Function getCell(ByVal x As Integer, ByVal y As Integer) As Cell
        For i As Integer = 0 To Me.InnerList.Count - 1
            If CType(InnerList(i), Cell).StartX = x And CType(InnerList(i), Cell).StartY = y Then
                Return CType(InnerList(i), Cell)
            End If
        Next
    End Function

    Public Sub Add(ByVal startCol As Integer, ByVal endCol As Integer, ByVal startRow As Integer, ByVal endRow As Integer)
        Dim myCell As New Cell(startCol, endCol, startRow, endRow)
        AddHandler myCell.CellChanging, AddressOf CellIsChanging
        AddHandler myCell.WidthHeightUpdate, AddressOf WHUpdate
        AddHandler myCell.Selectcell, AddressOf SelectCell
        MyBase.InnerList.Add(myCell)
    End Sub 'Add 

    Public Sub UnHookEvents()
        For Each c As Cell In Me.InnerList
            RemoveHandler c.CellChanging, AddressOf CellIsChanging
            RemoveHandler c.WidthHeightUpdate, AddressOf WHUpdate
            RemoveHandler c.Selectcell, AddressOf SelectCell
        Next
    End Sub


    Public Sub ReHookEvents()
        For Each c As Cell In Me.InnerList
            AddHandler c.CellChanging, AddressOf CellIsChanging
            AddHandler c.WidthHeightUpdate, AddressOf WHUpdate
            AddHandler c.Selectcell, AddressOf SelectCell
        Next
    End Sub

    Public Sub SelectCell(ByRef c As Cell, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent SelectedCell(c, e)
    End Sub

    ''' <summary>
    ''' tw and th stay ByRef through the forwarding, so values written by the collection's handlers
    ''' reach the cell that raised the event.
    ''' </summary>
    Public Sub WHUpdate(ByVal c As Cell, ByRef tw As Single, ByRef th As Single)
        RaiseEvent WidthHeightUpdate(c, tw, th)
    End Sub

    ''' <summary>
    ''' Returns the list position of the cell starting at x, y; with no match the result is the
    ''' Integer default, 0.
    ''' </summary>
    Public Function GetIndexOf(ByVal x As Integer, ByVal y As Integer) As Integer

        For i As Integer = 0 To Me.InnerList.Count - 1
            If CType(InnerList(i), Cell).StartX = x And CType(InnerList(i), Cell).StartY = y Then
                Return i
            End If
        Next
    End Function

    Public Sub CellIsChanging(ByVal sender As Cell, ByVal difx As Single, ByVal dify As Single)
        RaiseEvent CellChanging(sender, difx, dify)

    End Sub


#Region "ICloneable Members"

    Function Clone() As Object Implements ICloneable.Clone

    End Function

#End Region

    Private Sub removeCell(ByVal x As Integer, ByVal y As Integer)
        Dim myCell As Cell = getCell(x, y)
        RemoveHandler myCell.CellChanging, AddressOf CellIsChanging
    End Sub


End Class
