' Base shape for table rows, columns and cells, kept in place and unrotated.
Imports Nevron.Diagram

<Serializable()>
Class TableElement
    Inherits NovoRectangle

    Public ReadOnly Property CellIndex() As Integer
        Get
            Return cellRef
        End Get
    End Property

    Dim cellRef As Integer

    ''' <summary>
    ''' Switches off moving and rotating and removes all ports from the shape.
    ''' </summary>
    Sub New()
        MyBase.New()
        Me.Permissions.AllowYMove = False
        Me.Permissions.AllowXMove = False
        Me.Permissions.AllowRotate = False
        Me.InteractionStyle.EditRotation = False
        Me.Ports.RemoveAllChildren()
    End Sub

    Public Overrides ReadOnly Property Area() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Always reports 0 and discards any assigned value.
    ''' </summary>
    Public Overrides Property Rotation() As Single
        Get
            Return 0
        End Get
        Set(ByVal Value As Single)
            ' Table  rotation not settable
        End Set
    End Property

    ''' <summary>
    ''' Overridden with an empty body, so invalidation requests do nothing here.
    ''' </summary>
    Public Overrides Sub Invalidate()

    End Sub
End Class
