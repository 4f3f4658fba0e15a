''' <summary>
''' Lets a drag lay out a rectangle even though the class itself is an NLine. DrawObject creates one
''' NGraphVertex rectangle on its first accepted call and then resizes that same vertex on each
''' later call, from the first queued point to the click. CanDrawObject refuses a click that shares
''' an x or y with the start. AddToDocument adds this line object, not the rectangle, to the layer
''' and sets the in-document flag.
''' </summary>
<Serializable()> Friend Class NovoCrop
    Inherits Nevron.Diagram.NLine
    Implements IEvbeniaObj
    ''' <summary>
    ''' Holds the rectangle from the previous accepted call; reusing it makes a whole drag resize
    ''' one vertex.
    ''' </summary>
    Dim LastDrawn As Nevron.Diagram.NGraphVertex
    Private _AddedToDoc As Boolean = False
    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone

    End Function
    Public Function AddToDocument(ByRef aDoc As Nevron.Diagram.NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        _AddedToDoc = True

        aDoc.AddChild(Me)
        Return True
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
            Return ToolboxPanel.Shapes.shpRECTANGLE
        End Get
    End Property
    ''' <summary>
    ''' Sizes one rectangle from the drag origin to the current click. With Shift held, the side is
    ''' the delta larger in size, with its sign: start (10,10) and click (50,30) give side 40, so bounds
    ''' are 10,10,40,40.
    ''' </summary>
    Public Function DrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As System.Collections.Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object Implements IEvbeniaObj.DrawObject
        ' Peek leaves the start in the queue, so every call in a drag measures from the same
        ' point.
        Dim startPoint = PointsQueue.Peek
        Dim drawn As Object
        If Me.LastDrawn Is Nothing Then
            drawn = New Nevron.Diagram.NGraphVertex(Nevron.Diagram.PredefinedShape2D.Rectangle)
        Else
            drawn = Me.LastDrawn
        End If
        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) Then
            If shiftKey = True Then
                ' Declared as Integer, so the Single delta is rounded to a whole number when it is
                ' assigned.
                Dim size As Integer
                If Math.Abs(ClickPoint.X - startPoint.X) > Math.Abs(ClickPoint.Y - startPoint.Y) Then
                    size = ClickPoint.X - startPoint.X
                Else
                    size = ClickPoint.Y - startPoint.Y
                End If
                ' A negative size flips the square back from the start: start (50,50) and click
                ' (20,40) give size -30 and bounds 20,20,30,30.
                drawn.Bounds = New System.Drawing.RectangleF(Math.Min(startPoint.X, startPoint.X + size), Math.Min(startPoint.Y, startPoint.Y + size), Math.Abs(size), Math.Abs(size))
            Else
                ' For example, start (10,10) and click (4,25) give bounds 4,10,6,15.
                drawn.Bounds = New System.Drawing.RectangleF(Math.Min(startPoint.X, ClickPoint.X), Math.Min(startPoint.Y, ClickPoint.Y), Math.Abs(ClickPoint.X - startPoint.X), Math.Abs(ClickPoint.Y - startPoint.Y))
            End If
            Me.LastDrawn = drawn
            Return drawn

        Else
            ' LastDrawn is kept, so the next accepted call resizes the same vertex.
            Return Nothing
        End If

    End Function
    Public Function CanDrawObject(ByVal ClickPoint As System.Drawing.PointF, ByVal PointsQueue As System.Collections.Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
        Dim startPoint = PointsQueue.Peek
        ' An equal x or y would give a rectangle with zero width or height.
        Return Not (ClickPoint.X - startPoint.X = 0 Or ClickPoint.Y - startPoint.Y = 0)
    End Function
    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get

        End Get
    End Property

    Public Sub DoneEditing(ByVal sender As Object)

    End Sub
    Public Sub SetLabelToEdit()
    End Sub
    Public Property myFont() As System.Drawing.Font Implements IEvbeniaObj.myFont
        Get

        End Get
        Set(ByVal Value As System.Drawing.Font)

        End Set
    End Property

End Class
