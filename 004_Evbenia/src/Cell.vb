' A diagram rectangle standing for one table cell that spans a range of columns and rows, and
' turns changes to its bounds into events. When its bounds are about to change after setup,
' OnBoundsChanging hides the cell and asks WidthHeightUpdate listeners for two values. It then
' reduces the size change to -1, 0 or +1 per axis and raises CellChanging. OnBoundsChanged shows
' the cell again if it is alive. Cells subscribes to all three events and forwards them.
Imports Nevron.Diagram

<Serializable()>
Friend Class Cell
    Inherits TableElement

    ''' <summary>
    ''' Carries a per-axis direction: -1 for shrinking, 0 for unchanged and +1 for growing, as
    ''' worked out in OnBoundsChanging.
    ''' </summary>
    Public Event CellChanging(ByVal sender As Cell, ByVal difx As Single, ByVal dify As Single)
    Public Event Selectcell(ByRef c As Cell, ByVal e As System.Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' tw and th are ByRef, so a handler can write values back, and OnBoundsChanging reads them to
    ''' decide whether a shrink counts.
    ''' </summary>
    Public Event WidthHeightUpdate(ByVal c As Cell, ByRef tw As Single, ByRef th As Single)

    Public Overrides Sub OnMouseDown(ByVal e As Nevron.Diagram.NMouseEventArgs)
        MyBase.OnMouseDown(e)
        RaiseEvent Selectcell(Me, e)
    End Sub

    Public Sub RefreshLable()
        Me.TextLabel.Rect = Me.Bounds
    End Sub

#Region "Accesors"
    Private _Colour As Color
    Private _StartX As Integer
    Private _StartY As Integer
    Private _EndX As Integer
    Private _EndY As Integer
    Private _Alive As Boolean = True
    Private _Index As Integer
    ''' <summary>
    ''' Stays False until the table has been built; while it is False, OnBoundsChanging answers True
    ''' and raises no events.
    ''' </summary>
    Private _doneSetup As Boolean = False
    ''' <summary>
    ''' When this is True together with doneSetup, OnBoundsChanged raises CellChanging with zero
    ''' differences after each change.
    ''' </summary>
    Private _boundsCheck As Boolean = False


    Public Property boundsCheck() As Boolean
        Get
            Return Me._boundsCheck
        End Get
        Set(ByVal Value As Boolean)
            Me._boundsCheck = Value
        End Set
    End Property

    Public Property doneSetup() As Boolean
        Get
            Return Me._doneSetup
        End Get
        Set(ByVal Value As Boolean)
            Me._doneSetup = Value
        End Set
    End Property

    Public Property Index() As Integer
        Get
            Return Me._Index
        End Get
        Set(ByVal Value As Integer)
            Me._Index = Value
        End Set
    End Property

    ''' <summary>
    ''' Gives the column and row ranges. A cell covering one column and one row has End = Start + 1,
    ''' so Cells.Add(2, 3) gives StartX 2, EndX 3, StartY 3, EndY 4.
    ''' </summary>
    Public Sub New(ByVal startCol As Integer, ByVal endCol As Integer, ByVal startRow As Integer, ByVal endRow As Integer)
        MyBase.New()
        StartX = startCol
        StartY = startRow
        EndX = endCol
        EndY = endRow

    End Sub

    Public Property Alive() As Boolean
        Get
            Return Me._Alive
        End Get
        Set(ByVal Value As Boolean)
            Me._Alive = Value
        End Set
    End Property

    Public Property colour() As Color
        Get
            Return Me._Colour
        End Get
        Set(ByVal Value As Color)
            Me._Colour = Value
        End Set
    End Property

    Public Property StartX() As Integer
        Get
            Return Me._StartX
        End Get
        Set(ByVal Value As Integer)
            Me._StartX = Value
        End Set
    End Property

    Public Property StartY() As Integer
        Get
            Return Me._StartY
        End Get
        Set(ByVal Value As Integer)
            Me._StartY = Value
        End Set
    End Property

    Public Property EndX() As Integer
        Get
            Return Me._EndX
        End Get
        Set(ByVal Value As Integer)
            Me._EndX = Value
        End Set
    End Property

    Public Property EndY() As Integer
        Get
            Return Me._EndY
        End Get
        Set(ByVal Value As Integer)
            Me._EndY = Value
        End Set
    End Property
#End Region

    Protected Overrides Function OnBoundsChanging(ByVal newBounds As System.Drawing.RectangleF) As Boolean
        mainFrm.pnlView.DrawingView.InteractiveAppearance.HighlightedAppearanceChangeMode = Nevron.Diagram.AppearanceChangeMode.None
        mainFrm.pnlView.DrawingView.InteractiveAppearance.SelectedAppearanceChangeMode = Nevron.Diagram.AppearanceChangeMode.None
        ' The label follows the proposed bounds at once, whether or not setup is done.
        Me.TextLabel.Rect = newBounds
        If doneSetup = True Then

            ' Both start at 0 and are filled through ByRef by WidthHeightUpdate handlers;
            ' widthValue receives tw and heightbit receives th.
            Dim heightbit, widthValue As Single
            ' A rounded difference above 0 gives +1 and anything else gives -1, so an unchanged
            ' size is first marked -1 and is only reset to 0 by the checks below. For example, a
            ' height going from 20 to 25.4 rounds to +5 and gives +1, while 20 to 20.3 rounds to
            ' 0, gives -1 and then becomes 0.
            Dim widthbit As Single = IIf((Math.Round(newBounds.Width, 0) - Math.Round(Me.Width, 0)) > 0, 1, -1)
            Dim heightbitbit As Single = IIf((Math.Round(newBounds.Height, 0) - Math.Round(Me.Height, 0)) > 0, 1, -1)
            ' Hidden while the change is handled; OnBoundsChanged makes it visible again when
            ' Alive is True.
            Me.Visible = False
            RaiseEvent WidthHeightUpdate(Me, widthValue, heightbit)

            ' And binds tighter than Or, so a shrink is ignored when the handler's value is below
            ' 2, and any rounded change under 1 counts as none.
            If heightbit < 2 And heightbitbit = -1 Or Math.Abs(Math.Round(newBounds.Height, 0) - Math.Round(Me.Height, 0)) < 1 Then
                heightbitbit = 0
            End If

            If widthValue < 2 And widthbit = -1 Or Math.Abs(Math.Round(newBounds.Width, 0) - Math.Round(Me.Width, 0)) < 1 Then
                widthbit = 0
            End If

            If newBounds.Width - Me.Width = 0 Then
                widthbit = 0
            End If

            If newBounds.Height - Me.Height = 0 Then
                heightbitbit = 0
            End If

            ' Reports the per-axis direction, not the new size.
            RaiseEvent CellChanging(Me, widthbit, heightbitbit)

            ' After setup the proposed bounds are answered with False.
            Return False

        Else
            Return True
        End If
    End Function

    Protected Overrides Sub OnBoundsChanged()
        ' Both locals are 0, so listeners receive no direction, only notice that this cell's
        ' bounds changed.
        If Me._boundsCheck = True AndAlso Me._doneSetup = True Then
            Dim heightbit, widthValue As Single
            RaiseEvent CellChanging(Me, widthValue, heightbit)
        End If

        ' Undoes the hiding done in OnBoundsChanging; a cell whose Alive is False stays hidden.
        If Me.Alive = True Then
            Me.Visible = True
        End If
        MyBase.OnBoundsChanged()
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' The base size and position members are blocked for cells: the getters return the type's
    ''' default value and the setters discard the value.
    ''' </summary>
    Public Overrides Property myWidth() As String
        Get
        End Get
        Set(ByVal Value As String)
            ' Cell Width not settable
        End Set
    End Property

    Public Overrides Property myHeight() As String
        Get
        End Get
        Set(ByVal Value As String)
            ' Cell Height not settable
        End Set
    End Property

    Public Overrides Property myLeft() As Single
        Get
        End Get
        Set(ByVal Value As Single)
            ' Cell position not settable
        End Set
    End Property

    Public Overrides Property myTop() As Single
        Get
        End Get
        Set(ByVal Value As Single)
            ' Cell position not settable
        End Set
    End Property

    Public Overrides Property Weight() As Integer

        Get
            ' Reading Weight creates a 1-pixel stroke in the border colour from mainFrm.pnlColour
            ' when the style has none.
            If Me.Style.StrokeStyle Is Nothing Then
                Me.Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
                Me.Style.StrokeStyle.Width = New Nevron.GraphicsCore.NLength(1, Nevron.GraphicsCore.NGraphicsUnit.Pixel)
            End If
            ' CType rounds the stroke width to the nearest Integer.
            Return CType(Me.Style.StrokeStyle.Width.Value, Integer)
        End Get

        Set(ByVal Value As Integer)
            ' A missing stroke is created with the requested width, and in both cases the width is
            ' then set in pixels.
            If Me.Style.StrokeStyle Is Nothing Then
                Me.Style.StrokeStyle = New Nevron.GraphicsCore.NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            End If
            Me.Style.StrokeStyle.Width = New Nevron.GraphicsCore.NLength(Value, Nevron.GraphicsCore.NGraphicsUnit.Pixel)
        End Set

    End Property

    ''' <summary>
    ''' Works on the existing stroke style; Weight is the member that creates one when it is
    ''' missing.
    ''' </summary>
    Public Overrides Property LType() As Nevron.GraphicsCore.LinePattern
        Get
            Return Me.Style.StrokeStyle.Pattern
        End Get
        Set(ByVal Value As Nevron.GraphicsCore.LinePattern)
            Me.Style.StrokeStyle.Pattern = Value
        End Set
    End Property

End Class
