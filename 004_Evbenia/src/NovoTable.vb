' Draws a table as a composite shape whose children are cell shapes laid out on a grid of rows and
' columns. TRows and TCols hold row heights and column widths. TCells holds the cells by column
' and row; each cell covers StartX..EndX and StartY..EndY with exclusive ends, so a merged cell
' spans several slots and the slots it covers are marked not Alive. Changes to the structure
' rebuild the children with RemoveAllChildren and then ReDrawTable, which adds the alive, visible
' cells and calls ReFormatTable to place them by column and row position. Cell events come back
' through cellSizeChange, SelectCell and whValues, and the boundsCheck and DoneSetup flags are
' cleared on every child during layout and set again afterwards.
Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports Nevron.Utility

<Serializable()> Friend Class NovoTable
    Inherits NGeometryComposite
    Implements IEvbeniaObj, IShape

    ''' <summary>
    ''' Merge log with one string per merge that took effect: "r,x,y" for a right merge and "d,x,y"
    ''' for a down merge. The Rows and Columns setters clear it, and NovoClone replays it in order,
    ''' because later merges build on earlier ones.
    ''' </summary>
    Private Marray As New ArrayList
    Private TRows As Rows
    Private TCols As Columns
    Private TCells As Cells
    Private _Location As PointF
    Private _Height As Integer
    Private _Width As Integer
    Private _AddedToDoc As Boolean = False
    Private _SelectedCell As Cell
    ''' <summary>
    ''' Config stores the requested count here, but ReDrawTable then overwrites it with TRows.Count
    ''' - 1, so after construction it holds the last row index; 3 rows gives 2. _colCount works the
    ''' same way.
    ''' </summary>
    Private _rowCount As Integer
    Private _colCount As Integer
    ''' <summary>
    ''' Shared by every table. SelectCell enables items 2 and 4 and shows the menu, so it must be
    ''' assigned with at least five items before a right click reaches a table.
    ''' </summary>
    Friend Shared _ctxtMenu As ContextMenu
    ''' <summary>
    ''' Set by OnBoundsChanging to True when the new bounds keep the current location.
    ''' </summary>
    Private _FixLables As Boolean = False

    ''' <summary>
    ''' Builds a fresh grid of the same size, replays the logged merges so the spans match, copies
    ''' the bounds, and then copies text, colours and font cell by cell.
    ''' </summary>
    Public Function NovoClone() Implements IEvbeniaObj.NovoClone
        ' RowsCount and ColumnCount hold last indices, so adding 1 gives the real counts.
        Dim aTmp As New NovoTable(Me.RowsCount + 1, Me.ColumnCount + 1)
        If Marray.Count > 0 Then
            Dim iEnum As System.Collections.IEnumerator = Marray.GetEnumerator
            While iEnum.MoveNext()
                Dim dir As String = CStr(iEnum.Current)
                Dim values() As String = dir.Split(","c)
                If values(0) = "r" Then
                    aTmp.mergeCellRight(CInt(values(1)), CInt(values(2)))
                End If
                If values(0) = "d" Then
                    aTmp.mergeCellDown(CInt(values(1)), CInt(values(2)))
                End If
            End While
        End If
        aTmp.Bounds = Bounds
        Dim Cenum As System.Collections.IEnumerator = TCells.GetEnumerator
        Dim tmpCell As Cell
        While Cenum.MoveNext
            tmpCell = Cenum.Current
            ' Only cells whose label text is set are copied; the clone's other cells keep the
            ' defaults AddCell gives them.
            If Not tmpCell.TextLabel.Text Is Nothing Then
                ' The target is looked up by the source cell's start slot, which matches because
                ' the merges were replayed first.
                aTmp.TCells.getCell(tmpCell.StartX, tmpCell.StartY).Text = tmpCell.TextLabel.Text
                aTmp.TCells.getCell(tmpCell.StartX, tmpCell.StartY).TextColour = tmpCell.TextColour
                aTmp.TCells.getCell(tmpCell.StartX, tmpCell.StartY).FillColour = tmpCell.FillColour
                aTmp.TCells.getCell(tmpCell.StartX, tmpCell.StartY).myFont = tmpCell.myFont
            End If
        End While
        aTmp.sycLables()
        Return aTmp
    End Function
    Public Sub sycLables()
        If Not TCells Is Nothing Then
            TCells.SyncLables()
        End If
    End Sub

    Public ReadOnly Property SelectedCell() As Cell
        Get
            Return _SelectedCell
        End Get
    End Property

    ''' <summary>
    ''' Detaches this table from its cell collection's events. ReHookEvents undoes it and also sets
    ''' the child flags back to True.
    ''' </summary>
    Sub UnHookEvents()
        RemoveHandler TCells.CellChanging, AddressOf cellSizeChange
        RemoveHandler TCells.SelectedCell, AddressOf SelectCell
        RemoveHandler TCells.WidthHeightUpdate, AddressOf whValues
        TCells.UnHookEvents()
    End Sub

    Sub ReadyToGo()
        boundsCheck = True
        DoneSetup = True
    End Sub

    Sub ReHookEvents()
        boundsCheck = True
        DoneSetup = True
        AddHandler TCells.CellChanging, AddressOf cellSizeChange
        AddHandler TCells.SelectedCell, AddressOf SelectCell
        AddHandler TCells.WidthHeightUpdate, AddressOf whValues
        TCells.ReHookEvents()
    End Sub

    <System.ComponentModel.DescriptionAttribute("Number of Columns"), _
            System.ComponentModel.CategoryAttribute("Style"), _
            [Property]("Columns", "1,2,3,4,5,6,7,8,9")> _
    Public Property Columns() As Integer
        Get
            Return TCols.Count
        End Get
        Set(ByVal Value As Integer)
            ' Rebuilds the grid with the new column count, keeping the row count and size. Config
            ' creates a new cell collection, so merges and cell contents are dropped, and the
            ' merge log is cleared to match.
            Dim aBounds As RectangleF = Bounds
            RemoveAllChildren()
            Marray.Clear()
            Config(TRows.Count, Value, 0, 0, CInt(aBounds.Height), CInt(aBounds.Width))
            ' Config leaves the bounds at a small fixed rectangle, so the saved bounds are put
            ' back.
            Bounds = aBounds
            ' Gives every cell its column width and row height before the flags are raised.
            setObjectsToMatchCells()
            DoneSetup = True
            boundsCheck = True
        End Set
    End Property

    <[Property]("Rows", "1,2,3,4,5,6,7,8,9")> _
    <System.ComponentModel.DescriptionAttribute("Number of Rows"), _
    System.ComponentModel.CategoryAttribute("Style")> _
    Public Property Rows() As Integer
        Get
            Return TRows.Count
        End Get
        Set(ByVal Value As Integer)
            Dim aBounds As RectangleF = Bounds
            RemoveAllChildren()
            Marray.Clear()
            Config(Value, TCols.Count, 0, 0, CInt(aBounds.Height), CInt(aBounds.Width))
            Bounds = aBounds
            setObjectsToMatchCells()
            DoneSetup = True
            boundsCheck = True
        End Set
    End Property

    ''' <summary>
    ''' Last row index, not the count; see _rowCount.
    ''' </summary>
    Public ReadOnly Property RowsCount() As Integer
        Get
            Return _rowCount
        End Get
    End Property
    Public ReadOnly Property ColumnCount() As Integer
        Get
            Return _colCount
        End Get
    End Property

    Public Property myLocation() As PointF
        Get
            Return _Location
        End Get
        Set(ByVal Value As PointF)
            _Location = Value
        End Set
    End Property
    Public Property myHeight() As Integer Implements IShape.myHeight
        Get
            Return _Height
        End Get
        Set(ByVal Value As Integer)
            _Height = Value
        End Set
    End Property
    Public Property myWidth() As Integer Implements IShape.myWidth
        Get
            Return _Width
        End Get
        Set(ByVal Value As Integer)
            _Width = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter reports cell (0,0) as the table's colour. The setter changes only the current
    ''' children, which are the alive, visible cells.
    ''' </summary>
    Public Property FillColour() As Color Implements IShape.FillColour
        Get
            If Style.StrokeStyle Is Nothing Then
                Style.FillStyle = New NColorFillStyle(Color.White)
            End If
            Return TCells.getCell(0, 0).FillColour
        End Get
        Set(ByVal Value As Color)
            Dim iEnum As System.Collections.IEnumerator
            iEnum = CType(Children(Nothing), NList).GetEnumerator
            Dim aCell As Cell
            While iEnum.MoveNext
                aCell = iEnum.Current
                aCell.Style.FillStyle = New NColorFillStyle(Value)
            End While
        End Set
    End Property
    Public Property StrokeColour() As Color Implements IShape.StrokeColour
        Get
            ' Cell (0,0) stands for the whole table; the setter below recolours each child cell's
            ' stroke.
            Return TCells.getCell(0, 0).StrokeColour
        End Get
        Set(ByVal Value As Color)
            Dim iEnum As System.Collections.IEnumerator
            iEnum = CType(Children(Nothing), NList).GetEnumerator
            Dim aCell As Cell
            While iEnum.MoveNext
                aCell = iEnum.Current
                aCell.Style.StrokeStyle.Color = Value
            End While
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute("Set the stroke weight for this Border"), _
    System.ComponentModel.CategoryAttribute("Style"), _
    [Property]("Border Weight", "1,2,3,4,5,6,7,8,9")> _
    Public Overridable Property Weight() As Integer Implements IShape.Weight
        Get
            ' The getter reads cell (0,0); the setter applies the weight to every child cell.
            Return TCells.getCell(0, 0).Weight
        End Get
        Set(ByVal Value As Integer)
            Dim iEnum As System.Collections.IEnumerator
            iEnum = CType(Children(Nothing), NList).GetEnumerator
            Dim aCell As Cell
            While iEnum.MoveNext
                aCell = iEnum.Current
                aCell.Weight = Value
            End While
        End Set
    End Property

    ''' <summary>
    ''' Sets one column width, then sums all widths into the rows' width and the table Width. With
    ''' widths 30, 40 and 50 after the change, both become 120.
    ''' </summary>
    Sub setColWidth(ByVal index As Integer, ByVal width As Integer)
        TCols.getColumn(index).Width = width
        Dim i As Integer
        Dim created As Integer
        For i = 0 To TCols.Count - 1
            created += TCols.getColumn(i).Width
        Next
        TRows.setWidth(created)
        Me.Width = created
    End Sub
    ''' <summary>
    ''' Each column width comes from its lowest live single-column cell and each row height from
    ''' its right-most live single-row cell, since later loop passes overwrite earlier ones.
    ''' </summary>
    Sub setCellsToMatchObjects()
        Dim ic As Integer
        Dim ir As Integer

        For ic = 0 To TCols.Count - 1
            Dim tmpCell As TableElement
            For ir = 0 To TRows.Count - 1
                tmpCell = TCells.getCell(ic, ir)
                Dim aCell As Cell = TCells.getCell(ic, ir)
                ' EndX = StartX + 1 means the cell spans exactly one column, so its width is a
                ' column width. Merged cells are skipped because their width covers several
                ' columns.
                If aCell.Alive And aCell.EndX = aCell.StartX + 1 Then
                    TCols.getColumn(ic).Width = CInt(tmpCell.Bounds.Width)
                End If
                If aCell.Alive And aCell.EndY = aCell.StartY + 1 Then
                    TRows.getRow(ir).Height = CInt(tmpCell.Bounds.Height)
                End If
            Next ir
        Next ic
    End Sub
    ''' <summary>
    ''' Keeps each cell's position and sets its size to its slot's column width and row height. This
    ''' runs for every slot, merged or not, so a merged cell has single-slot size until FormatCell
    ''' lays out its span.
    ''' </summary>
    Sub setObjectsToMatchCells()
        Dim ic As Integer
        Dim ir As Integer

        For ic = 0 To TCols.Count - 1
            Dim tmpCell As TableElement
            For ir = 0 To TRows.Count - 1
                tmpCell = TCells.getCell(ic, ir)
                Dim newBounds As New RectangleF(tmpCell.Bounds.X, tmpCell.Bounds.Y, TCols.getColumn(ic).Width, TRows.getRow(ir).Height)
                tmpCell.Bounds = newBounds
            Next ir
        Next ic
    End Sub



    ''' <summary>
    ''' Row counterpart of setColWidth: the summed heights go to the columns' height and the table
    ''' Height.
    ''' </summary>
    Public Sub setRowHeight(ByVal index As Integer, ByVal height As Integer)
        TRows.getRow(index).Height = height
        Dim i As Integer
        Dim created As Integer
        For i = 0 To TRows.Count - 1
            created += TRows.getRow(i).Height
        Next
        TCols.setHeight(created)
        Me.Height = created
    End Sub
    ''' <summary>
    ''' Opens a new row at index i by shifting cell spans, inserting a row the size of the old row
    ''' i, adding a cell per column, and rebuilding the children.
    ''' </summary>
    Public Sub InsertRow(ByVal i As Integer)
        ' Read before anything shifts, so the new row copies the size of the row that was at i.
        Dim aa As Row = TRows.getRow(i)
        DoneSetup = False
        boundsCheck = False
        Dim j As Integer
        Dim aTmp As Cell
        Dim nums As System.Collections.IEnumerator
        nums = TCells.GetEnumerator
        While nums.MoveNext
            aTmp = nums.Current
            ' Cells at or below the insert move down, and spans ending after row i grow. A cell
            ' with StartY 0 and EndY 2, inserting at 1, keeps StartY 0 and gets EndY 3, so it
            ' still spans across the new row.
            If aTmp.StartY >= i Then
                aTmp.StartY = aTmp.StartY + 1
            End If
            If aTmp.EndY >= i + 1 Then
                aTmp.EndY = aTmp.EndY + 1
            End If
        End While
        printAllCells()
        TRows.Insert(i, aa.Width, aa.Height)
        For j = 0 To TCols.Count - 1
            TCells.Add(j, i)
            ' The new cell takes Alive from the cell looked up at (j, i + 1), the slot just below
            ' it, so a row inserted inside a merged area stays covered.
            TCells.getCell(j, i).Alive = TCells.getCell(j, i + 1).Alive
        Next
        printAllCells()
        ' The old children are dropped so ReDrawTable can add the current alive cells again.
        RemoveAllChildren()
        ReDrawTable()
        DoneSetup = True
        boundsCheck = True
    End Sub
    Sub printAllCells()
        Console.WriteLine("++++++++++++++++++++++++++++++++++++++++++++++++++++++++++")
        Dim nums As System.Collections.IEnumerator
        nums = TCells.GetEnumerator
        Dim aTmp As Cell
        While nums.MoveNext
            aTmp = CType(nums.Current, Cell)
            Console.WriteLine("Cell(" + CStr(aTmp.StartX) + "," + CStr(aTmp.StartY) + "),(" + CStr(aTmp.EndX) + "," + CStr(aTmp.EndY) + ")")
        End While
        Console.WriteLine("++++++++++++++++++++++++++++++++++++++++++++++++++++++++++")

    End Sub
    ''' <summary>
    ''' Removes row i: deletes its cells, shrinks spans that cross it, shifts later cells up, then
    ''' deletes the row and redraws.
    ''' </summary>
    Public Sub DeleteRow(ByVal i As Integer)
        Dim aa As Row = TRows.getRow(i)
        ' Sizes are pushed to the cells while the flags still allow it, before they are cleared
        ' below.
        setObjectsToMatchCells()
        DoneSetup = False
        boundsCheck = False
        Dim j As Integer
        For j = 0 To TCols.Count - 1
            TCells.Delete(j, i)
        Next
        Dim aTmp As Cell
        ' Cells above that reach past row i shrink by one. StartY 0 and EndY 3, deleting row 1,
        ' gives EndY 2.
        For j = 0 To TCols.Count - 1
            For k As Integer = 0 To i - 1
                aTmp = TCells.getCell(j, k)
                If Not aTmp Is Nothing AndAlso aTmp.EndY > i Then
                    aTmp.EndY = aTmp.EndY - 1
                End If
            Next k
        Next
        ' Cells below move up one. A cell at StartY 3 and EndY 4, deleting row 1, becomes 2 and 3.
        For j = 0 To TCols.Count - 1
            For k As Integer = i + 1 To TRows.Count - 1
                aTmp = TCells.getCell(j, k)
                If aTmp Is Nothing Then
                    Exit Sub
                End If
                If aTmp.StartY >= i Then
                    aTmp.StartY = aTmp.StartY - 1
                End If
                If aTmp.EndY >= i Then
                    aTmp.EndY = aTmp.EndY - 1
                End If
            Next k
        Next
        TRows.Delete(i)
        RemoveAllChildren()
        ReDrawTable()
        DoneSetup = True
        boundsCheck = True
    End Sub

    ''' <summary>
    ''' Column counterpart of InsertRow, shifting StartX and EndX instead of StartY and EndY.
    ''' </summary>
    Public Sub InsertCol(ByVal i As Integer)
        Dim cc As Column = TCols.getColumn(i)
        DoneSetup = False
        boundsCheck = False
        Dim j As Integer
        Dim aTmp As Cell
        Dim nums As System.Collections.IEnumerator
        nums = TCells.GetEnumerator
        While nums.MoveNext
            aTmp = nums.Current
            If aTmp.StartX >= i Then
                aTmp.StartX = aTmp.StartX + 1
            End If
            If aTmp.EndX >= i + 1 Then
                aTmp.EndX = aTmp.EndX + 1
            End If
        End While

        printAllCells()
        TCols.Insert(i, cc.Width, cc.Height)
        For j = 0 To TRows.Count - 1
            TCells.Add(i, j)
            TCells.getCell(i, j).Alive = TCells.getCell(i + 1, j).Alive
        Next
        printAllCells()
        RemoveAllChildren()
        ReDrawTable()
        DoneSetup = True
        boundsCheck = True
    End Sub

    ''' <summary>
    ''' Column counterpart of DeleteRow.
    ''' </summary>
    Public Sub DeleteCol(ByVal i As Integer)
        Dim cc As Column = TCols.getColumn(i)
        setObjectsToMatchCells()
        DoneSetup = False
        boundsCheck = False
        Dim j As Integer
        For j = 0 To TRows.Count - 1
            TCells.Delete(i, j)
        Next
        Dim aTmp As Cell
        For j = 0 To i - 1
            For k As Integer = 0 To TRows.Count - 1
                aTmp = TCells.getCell(j, k)
                If Not aTmp Is Nothing AndAlso aTmp.EndX > i Then
                    aTmp.EndX = aTmp.EndX - 1
                End If
            Next k
        Next
        For j = i + 1 To TCols.Count - 1
            For k As Integer = 0 To TRows.Count - 1
                aTmp = TCells.getCell(j, k)
                If aTmp Is Nothing Then
                    Exit Sub
                End If
                If aTmp.StartX >= i Then
                    aTmp.StartX = aTmp.StartX - 1
                End If
                If aTmp.EndX >= i Then
                    aTmp.EndX = aTmp.EndX - 1
                End If
            Next k
        Next
        TCols.Delete(i)
        RemoveAllChildren()
        ReDrawTable()
        DoneSetup = True
        boundsCheck = True
    End Sub

    ''' <summary>
    ''' Widens the cell at (x, y) to absorb its right-hand neighbour in the same row, hides the
    ''' covered slots, and logs the merge.
    ''' </summary>
    Public Sub mergeCellRight(ByVal x As Integer, ByVal y As Integer)
        ' A cell that already spans several rows cannot merge sideways.
        If TCells.getCell(x, y).EndY > TCells.getCell(x, y).StartY + 1 Then
            Exit Sub
        End If

        Dim resize As Single = 0
        ' EndX is exclusive, so this holds only while a column exists right of the cell; at the
        ' last column nothing happens.
        If TCells.getCell(x, y).EndX + 1 <= TCols.Count Then
            Dim t1 As Cell = TCells.getCell(TCells.getCell(x, y).EndX, y)
            If t1.StartY + 1 < t1.EndY Then
                Exit Sub
            End If
            ' Takes the neighbour's EndX, so a neighbour that is already merged is absorbed whole.
            TCells.getCell(x, y).EndX = TCells.getCell(TCells.getCell(x, y).EndX, y).EndX
            Dim i As Integer = 1
            ' Slots from StartX + 1 up to EndX - 1 become dead and hidden. Cell 0 with a neighbour
            ' ending at 3 hides slots 1 and 2.
            While (i < TCells.getCell(x, y).EndX - TCells.getCell(x, y).StartX)
                TCells.getCell(TCells.getCell(x, y).StartX + i, y).Alive = False
                TCells.getCell(TCells.getCell(x, y).StartX + i, y).Visible = False
                i += 1
            End While
            ' The width grows by the width of the single cell found at EndX - 1.
            resize += TCells.getCell(TCells.getCell(x, y).EndX - 1, y).Width
            TCells.getCell(x, y).Width += resize
            DoneSetup = True
            boundsCheck = True
            If Not Document Is Nothing Then
                Document.RefreshAllViews()
            End If
            ' Logged only after a merge has taken effect, so NovoClone replays only real merges.
            Marray.Add("r" + "," + CStr(x) + "," + CStr(y))
        End If

    End Sub
    ''' <summary>
    ''' Vertical counterpart of mergeCellRight: it refuses cells that span several columns and
    ''' extends EndY instead.
    ''' </summary>
    Public Sub mergeCellDown(ByVal x As Integer, ByVal y As Integer)
        If TCells.getCell(x, y).EndX > TCells.getCell(x, y).StartX + 1 Then
            Exit Sub
        End If
        Dim resize As Single = 0
        If TCells.getCell(x, y).EndY + 1 <= TRows.Count Then
            Dim t1 As Cell = TCells.getCell(x, TCells.getCell(x, y).EndY)
            If t1.StartX + 1 < t1.EndX Then
                Exit Sub
            End If
            TCells.getCell(x, y).EndY = TCells.getCell(x, TCells.getCell(x, y).EndY).EndY
            Dim i As Integer = 1
            While (i < TCells.getCell(x, y).EndY - TCells.getCell(x, y).StartY)
                TCells.getCell(x, TCells.getCell(x, y).StartY + i).Alive = False
                TCells.getCell(x, TCells.getCell(x, y).StartY + i).Visible = False
                i += 1
            End While
            resize += TCells.getCell(x, TCells.getCell(x, y).EndY - 1).Height
            TCells.getCell(x, y).Height += resize
            DoneSetup = True
            boundsCheck = True
            If Not Document Is Nothing Then
                Document.RefreshAllViews()
            End If
            Marray.Add("d" + "," + CStr(x) + "," + CStr(y))
        End If

    End Sub

    ''' <summary>
    ''' Builds a rows x columns grid on a 100 by 100 area and turns off rotation editing.
    ''' </summary>
    Public Sub New(ByVal rows As Integer, ByVal columns As Integer)
        Config(rows, columns, 0, 0, 100, 100)
        Me.InteractionStyle.EditRotation = False
    End Sub
    ''' <summary>
    ''' Replaces the row, column and cell collections and hooks their events. It then divides the
    ''' size evenly and draws the table.
    ''' </summary>
    Public Sub Config(ByVal rows As Integer, ByVal columns As Integer, ByVal locX As Integer, ByVal LocY As Integer, ByVal iHeight As Integer, ByVal iWidth As Integer)
        _rowCount = rows
        _colCount = columns
        TRows = New Rows
        TCols = New Columns
        TCells = New Cells

        AddHandler TCells.CellChanging, AddressOf cellSizeChange
        AddHandler TCells.SelectedCell, AddressOf SelectCell
        AddHandler TCells.WidthHeightUpdate, AddressOf whValues
        myHeight = iHeight
        myWidth = iWidth
        Dim localloc As PointF = New PointF(locX, LocY)
        Dim i As Integer
        Dim j As Integer
        For i = 0 To rows - 1
            ' CInt rounds the share, so heights need not add up to the total: 100 / 3 gives 33,
            ' and 3 x 33 = 99.
            TRows.Add(i, myWidth, CInt(myHeight / rows))
        Next
        For j = 0 To columns - 1
            TCols.Add(j, CInt(myWidth / columns), myHeight)
            For i = 0 To rows - 1
                If TCells.getCell(j, i) Is Nothing Then
                    TCells.Add(j, i)
                End If
            Next
        Next

        ReDrawTable()
        ' Leaves a small placeholder rectangle. The Rows and Columns setters put their saved
        ' bounds back, and DrawObject sets real bounds.
        Me.Bounds = New RectangleF(1, 1, 5, 5)
        Me.Permissions.AllowRotate = False
    End Sub

    ''' <summary>
    ''' Adds a child for each alive, visible cell, creating any missing grid cell first. It then
    ''' updates the last-index counts and calls ReFormatTable for layout.
    ''' </summary>
    Public Sub ReDrawTable()
        DoneSetup = False
        boundsCheck = False
        Dim initRect As RectangleF = Me.Bounds
        TCols.AddColumns(Me.Location, Me)
        TRows.AddRows(Me.Location, Me)

        Dim i As Integer
        Dim j As Integer
        For i = 0 To TCols.Count - 1
            For j = 0 To TRows.Count - 1
                Dim atmp As Cell = TCells.getCell(i, j)
                If atmp Is Nothing Then
                    TCells.Add(i, j)
                    atmp = TCells.getCell(i, j)
                End If
                If i = 3 And j = 1 Then
                    Console.WriteLine("f")
                End If
                If atmp.Alive Then
                    If atmp.Visible() = True Then
                        AddCell(i, j)
                    End If
                End If
            Next j
        Next i


        _colCount = TCols.Count - 1
        _rowCount = TRows.Count - 1
        ' The saved bounds are restored unless both the current height and width are zero.
        If Not (Me.Bounds.Height = 0 And Me.Bounds.Width = 0) Then
            Me.Bounds = initRect
        End If

        ReFormatTable()
    End Sub
    ''' <summary>
    ''' Places every cell whose boundsCheck is False, syncs the labels, raises the flags, and resets
    ''' the FormatCell budget.
    ''' </summary>
    Public Sub ReFormatTable()
        DoneSetup = False
        boundsCheck = False
        Me.Location = Me.Bounds.Location
        Dim i As Integer
        Dim j As Integer
        Dim initRect As RectangleF = Me.Bounds
        For i = 0 To TCols.Count - 1
            For j = 0 To TRows.Count - 1
                Dim atmp As Cell = TCells.getCell(i, j)
                ' The children's boundsCheck was cleared just above, so each child is laid out.
                ' Cells that are not children keep their own flag.
                If Not atmp.boundsCheck Then
                    FormatCell(i, j)
                End If
            Next
        Next


        _colCount = TCols.Count - 1
        _rowCount = TRows.Count - 1
        If Not Me.Bounds.Height = 0 And Me.Bounds.Width = 0 Then
            Me.Bounds = initRect
        End If

        If Not TCells Is Nothing Then
            TCells.SyncLables()
        End If
        DoneSetup = True
        boundsCheck = True
        counter = 0
    End Sub


    ''' <summary>
    ''' Makes the cell at (x, y) a child if it exists and is alive, giving a new cell default
    ''' colours and bounds first.
    ''' </summary>
    Public Sub AddCell(ByVal x As Integer, ByVal y As Integer)

        Dim ttt As TableElement
        Dim aCell As Cell = TCells.getCell(x, y)
        If aCell Is Nothing Then
            Exit Sub
        End If
        If Not aCell.Alive Then 'Allows cells to merge and not have leftover edges
            Exit Sub
        End If

        ' EndX is exclusive, so a cell starting at column 1 with EndX 3 gets ColLeft(3) -
        ' ColLeft(1), the span of columns 1 and 2.
        Dim w As Integer = TCols.ColLeft(aCell.EndX) - TCols.ColLeft(x)
        Dim h As Integer = TRows.RowTop(aCell.EndY) - TRows.RowTop(y)

        ' Only cells with no bounds yet get defaults, so colours and positions survive redraws.
        If aCell.Bounds.IsEmpty Then
            aCell.FillColour = Color.White
            aCell.StrokeColour = Color.Black
            aCell.Bounds = New RectangleF(TCols.ColLeft(x) + _Location.X, TRows.RowTop(y) + _Location.Y, w, h)
            aCell.TextLabel.Rect = aCell.Bounds
        End If
        AddChild(aCell)
        aCell = ttt
    End Sub

    ''' <summary>
    ''' Sets a cell's bounds and label rectangle from its column and row span, offset by the table's
    ''' bounds location, and hides dead cells.
    ''' </summary>
    Sub FormatCell(ByVal x As Integer, ByVal y As Integer)

        Dim aCell As Cell = TCells.getCell(x, y)
        ' Limits the calls between resets in ReFormatTable. On a 2 x 2 grid, calls run while
        ' counter is 0 through 4, so five are allowed. cellSizeChange also calls ReFormatTable,
        ' and nested calls share the count.
        If counter > TCols.Count * TRows.Count Then
            Exit Sub
        End If
        counter += 1
        Dim w As Integer = TCols.ColLeft(aCell.EndX) - TCols.ColLeft(x)
        Dim h As Integer = TRows.RowTop(aCell.EndY) - TRows.RowTop(y)

        ' Both flags are cleared together only when both were set.
        If aCell.boundsCheck And aCell.doneSetup Then
            aCell.boundsCheck = False
            aCell.doneSetup = False
        End If


        aCell.Bounds = New RectangleF(TCols.ColLeft(x) + Bounds.Location.X, TRows.RowTop(y) + Bounds.Location.Y, w, h)
        aCell.TextLabel.Rect = aCell.Bounds


        If Not aCell.Alive Then
            aCell.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Fills the cell's span, inset by one pixel from its top-left edge, to show the selection.
    ''' Dead cells draw nothing.
    ''' </summary>
    Public Sub drawSelectCell(ByVal x As Integer, ByVal y As Integer, ByVal g As Graphics)
        Dim aCell As Cell = TCells.getCell(x, y)
        If Not aCell.Alive Then
            Exit Sub
        End If
        Dim w As Integer = TCols.ColLeft(aCell.EndX) - TCols.ColLeft(x)
        Dim h As Integer = TRows.RowTop(aCell.EndY) - TRows.RowTop(y)
        g.FillRectangle(Brushes.Orchid, New Rectangle(CInt(TCols.ColLeft(x) + _Location.X + 1), CInt(TRows.RowTop(y) + _Location.Y + 1), w - 1, h - 1))
    End Sub
    Public Function getColWidth(ByVal i As Integer) As Integer
        Return TCols.getColumn(i).Width
    End Function
    Public Function getRowHeight(ByVal i As Integer) As Integer
        Return TRows.getRow(i).Height
    End Function
    Private Sub SelectCell(ByRef c As Cell, ByVal e As MouseEventArgs)
        ' The menu's commands act on the selected cell, so it is selected before the menu shows.
        _SelectedCell = c
        If e.Button = MouseButtons.Right Then

            ' RowsCount is the last row index. With 3 rows it is 2, so a cell with EndY 3 gives 2
            ' < 2, and item 2 is off when nothing lies below the cell. Item 4 checks columns the
            ' same way.
            _ctxtMenu.MenuItems(2).Enabled = ((c.EndY - 1) < RowsCount)
            _ctxtMenu.MenuItems(4).Enabled = ((c.EndX - 1) < ColumnCount)
            _ctxtMenu.Show(mainFrm.pnlView, New Point(e.X, e.Y))

        End If
        Console.WriteLine("start x:" + _SelectedCell.StartX.ToString() + ", start y:" + _SelectedCell.StartY.ToString())

    End Sub

    ''' <summary>
    ''' Applies a cell's size change to its start column and start row only, rounding with CInt, and
    ''' then lays the table out again.
    ''' </summary>
    Private Sub cellSizeChange(ByVal sender As Cell, ByVal difx As Single, ByVal dify As Single)


        Dim aColumn As Column = TCols.getColumn(sender.StartX)
        Dim aRow As Row = TRows.getRow(sender.StartY)
        aColumn.Width = CInt(aColumn.Width + difx)
        aRow.Height = CInt(aRow.Height + dify)

        ReFormatTable()

    End Sub
    ''' <summary>
    ''' Answers the cells' size query through ByRef arguments with the width of the cell's start
    ''' column and the height of its start row.
    ''' </summary>
    Private Sub whValues(ByVal c As Cell, ByRef tw As Single, ByRef th As Single)

        tw = TCols.getColumn(c.StartX).Width
        th = TRows.getRow(c.StartY).Height

    End Sub



    'Because we're using children accessing the bounds of the class will set the bounds of the children
    Private WriteOnly Property boundsCheck() As Boolean
        Set(ByVal Value As Boolean)
            ' Each child's label rectangle is reset to the cell's bounds at the same time.
            Dim nums As System.Collections.IEnumerator
            nums = CType(Children(Nothing), NList).GetEnumerator
            Dim acell As Cell
            While nums.MoveNext
                acell = nums.Current
                acell.boundsCheck = Value
                acell.TextLabel.Rect = acell.Bounds
            End While
        End Set
    End Property
    ''' <summary>
    ''' Pushes the flag to every child cell, the same way boundsCheck does.
    ''' </summary>
    Private WriteOnly Property DoneSetup() As Boolean
        Set(ByVal Value As Boolean)
            Dim nums As System.Collections.IEnumerator
            nums = CType(Children(Nothing), NList).GetEnumerator
            Dim acell As Cell
            While nums.MoveNext
                acell = nums.Current
                acell.doneSetup = Value
            End While
        End Set
    End Property
    ''' <summary>
    ''' Child flags are lowered while the table joins the layer and raised again after. It always
    ''' returns True.
    ''' </summary>
    Public Function AddToDocument(ByRef aDoc As NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        _AddedToDoc = True
        DoneSetup = False
        aDoc.AddChild(Me)
        DoneSetup = True
        Return True
    End Function
    ''' <summary>
    ''' Sets only style and permissions. The row, column and cell collections stay unset, so members
    ''' that use them need Config to have run.
    ''' </summary>
    Public Sub New()
        Style.FillStyle = New NColorFillStyle(Color.White)
        Permissions.AllowRotate = False
        Permissions.AllowYResize = False
        Permissions.AllowXResize = False
    End Sub

    Public Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As System.Collections.Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
        Dim anchorPoint As Object = PointsQueue.Peek
        ' Drawing needs movement from the first queued point on both axes. With an anchor of
        ' (10,10), a click at (10,50) gives False.
        Return Not ((ClickPoint.X - anchorPoint.X = 0) Or (ClickPoint.Y - anchorPoint.Y = 0))

    End Function
    ''' <summary>
    ''' Sizes the table from the anchor to the click point; the size is negative when the drag goes
    ''' up or left. Without movement on both axes it uses a 1 by 1 box. When the table is not yet in
    ''' a document, nothing is set and Nothing is returned.
    ''' </summary>
    Public Function DrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As System.Collections.Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) Implements IEvbeniaObj.DrawObject
        If _AddedToDoc Then
            If Me.CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
                Dim TempPoint As PointF = PointsQueue.Peek
                Dim tmpSize As SizeF = New SizeF(ClickPoint.X - TempPoint.X, ClickPoint.Y - TempPoint.Y)
                Dim tPoint As PointF = TempPoint
                Bounds = New RectangleF(tPoint, tmpSize)

                Return Me

            Else
                Dim TempPoint As PointF = PointsQueue.Peek
                Dim tmpSize As SizeF = New SizeF(1, 1)
                Dim tPoint As PointF = TempPoint
                Bounds = New RectangleF(tPoint, tmpSize)
                Return Me
            End If
        End If
    End Function
    Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal Value As Boolean)
            _AddedToDoc = Value
        End Set
    End Property

    Public ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpTABLE
        End Get
    End Property

    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency

        Get
            Return True
        End Get

    End Property
    Public Overrides Sub OnMouseDown(ByVal e As NMouseEventArgs)
        ' Column widths and row heights are read back from the cells' current bounds before the
        ' base class handles the click.
        setCellsToMatchObjects()
        MyBase.OnMouseDown(e)
    End Sub
    Protected Overrides Function OnBoundsChanging(ByVal newBounds As RectangleF) As Boolean
        ' Children are told their bounds are being changed by the table. True is returned whatever
        ' the base call decides.
        boundsCheck = False
        _FixLables = Me.Location.Equals(newBounds.Location)
        MyBase.OnBoundsChanging(newBounds)

        Return True
    End Function


    ''' <summary>
    ''' Ends label editing in the view and restores the display font, so _SelectedCell must be set
    ''' first.
    ''' </summary>
    Sub DoneEditing(ByVal sender As Object)
        If Not GetDocument Is Nothing Then
            mainFrm.pnlView.DrawingView.ResetEdit()
            _SelectedCell.TextLabel.SetDisplayFont()
        End If
    End Sub
    ''' <summary>
    ''' Puts the selected cell's label into edit mode at the document's resolution and refreshes the
    ''' views.
    ''' </summary>
    Sub SetLabelToEdit()
        If Not GetDocument Is Nothing Then
            _SelectedCell.TextLabel.Resolution = GetDocument.Resolution
            _SelectedCell.TextLabel.SetEditFont()
            Document.RefreshAllViews()

        End If
    End Sub
    ''' <summary>
    ''' Climbs RootNode links until it finds an NDrawingDocument, giving up after five steps.
    ''' </summary>
    ReadOnly Property GetDocument() As NDrawingDocument
        Get
            Dim obj As Object = RootNode
            Dim i As Integer = 0
            While Not TypeOf obj Is NDrawingDocument And i < 5
                obj = obj.rootnode
                i += 1
            End While
            Return obj
        End Get
    End Property
    ''' <summary>
    ''' The table has no font of its own; reads give Nothing and writes are ignored, and fonts live
    ''' on the cells.
    ''' </summary>
    Public Property myFont() As Font Implements IShape.myFont, IEvbeniaObj.myFont

        Get
            Return Nothing
        End Get
        Set(ByVal value As Font)

        End Set
    End Property
    Protected Overrides Sub OnBoundsChanged()
        ' Labels are resynced after every bounds change, since the children move with the table.
        MyBase.OnBoundsChanged()
        If Not TCells Is Nothing Then
            TCells.SyncLables()
        End If
    End Sub
    ''' <summary>
    ''' FormatCell call budget, reset to 0 at the end of ReFormatTable.
    ''' </summary>
    Private counter As Integer

End Class
