Imports Nevron.Diagram.WinForm

''' <summary>
''' The program's drawing view: the diagram view with the program's edit and deselect state.
''' </summary>
Public Class NovoView
    Inherits NDrawingView

    Private _isEditWindow As Boolean
    Private _waitForDeselect As Boolean

    ''' <summary>Raised when the deselect waited for (WaitForDeselect) happens: back to the markup layer.</summary>
    Public Event SetToMarkup()
    ''' <summary>Raised when an in-place edit starts, with the edited node.</summary>
    Public Event StartEdit(ByVal aNode As Nevron.Dom.INNode)
    ''' <summary>Raised while selected items are dragged, with the area they cover.</summary>
    Public Event ItemDragging(ByVal dArea As RectangleF)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>True while an in-place text edit is open.</summary>
    Public Property isEditWindow() As Boolean
        Get
            Return _isEditWindow
        End Get
        Set(ByVal Value As Boolean)
            _isEditWindow = Value
        End Set
    End Property

    ''' <summary>True keeps the current layer until the selection is cleared, then SetToMarkup is raised.</summary>
    Public Property WaitForDeselect() As Boolean
        Get
            Return _waitForDeselect
        End Get
        Set(ByVal Value As Boolean)
            _waitForDeselect = Value
        End Set
    End Property

    ''' <summary>Ends the view's in-place edit state.</summary>
    Public Sub ResetEdit()
        _isEditWindow = False
    End Sub

    ''' <summary>
    ''' A double click on the one selected node starts its edit. isEditWindow tells whether the
    ''' diagram view opened its edit window (a child text box) over the node.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnDoubleClick(e)
        If Me.Selection.NodesCount = 1 Then
            _isEditWindow = Me.Controls.Count > 0
            RaiseEvent StartEdit(CType(Me.Selection.Nodes(0), Nevron.Dom.INNode))
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If e.Button = MouseButtons.Left AndAlso Me.Selection.NodesCount > 0 Then
            Dim area As RectangleF = RectangleF.Empty
            For Each node As Object In Me.Selection.Nodes
                area = If(area.IsEmpty, CType(node.Bounds, RectangleF), RectangleF.Union(area, node.Bounds))
            Next
            RaiseEvent ItemDragging(area)
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        If _waitForDeselect AndAlso Me.Selection.NodesCount = 0 Then
            _waitForDeselect = False
            RaiseEvent SetToMarkup()
        End If
    End Sub

End Class
