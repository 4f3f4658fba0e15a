''' <summary>
''' Diagram label that keeps two text styles, one for in-place editing and one for display, whose
''' font sizes are tied by a fixed ratio. It paints its text fitted into its own rectangle at its
''' own rotation. SetEditFont and SetDisplayFont first switch the mode flag, then assign the
''' matching style through TextStyle. That setter forces the fill to Colour, rebuilds the style not
''' being shown from the one being shown, and pushes the result to the base style. Document history
''' is paused around each style change, and ending an in-place edit raises DoneEditing before the
''' base handler runs.
''' </summary>
<System.Serializable()> _
    Public Class NovoLabel
    Inherits Nevron.Diagram.NLabel

    Public Event DoneEditing(ByVal sender As Object)
    Private _Text As String
    Private _rect As RectangleF
    ''' <summary>
    ''' The style most recently assigned through TextStyle; the edit and display styles below are
    ''' the two forms that SetFont switches between.
    ''' </summary>
    Private _CurrentTextStyle As Nevron.GraphicsCore.NTextStyle
    Private _EditTextStyle As New Nevron.GraphicsCore.NTextStyle
    Private _DisplayTextStyle As New Nevron.GraphicsCore.NTextStyle
    Private _editFont As Drawing.Font
    Private _displayFont As Drawing.Font
    ''' <summary>
    ''' Em sizes of the edit and display fonts. Each is derived from the other by the factor
    ''' 4.166666666666667.
    ''' </summary>
    Private _emEditValue As Single
    Private _emDisplayValue As Single
    ''' <summary>
    ''' Filled from the document's resolution the first time a style is built while it is still
    ''' zero.
    ''' </summary>
    Private _docResolution As Single

    Private _IsInEditMode As Boolean = False
    Private _isTextbox As Boolean = False
    Private _rotation As Single
    Private _colour As Drawing.Color

    Public Property Colour() As Drawing.Color
        Get
            Return _colour
        End Get
        Set(ByVal value As Drawing.Color)
            _colour = value
        End Set
    End Property

    Public Property Rotation() As Single
        Get
            Return _rotation
        End Get
        Set(ByVal value As Single)
            _rotation = value
        End Set
    End Property

    Public Property isTextbox() As Boolean
        Get
            Return _isTextbox
        End Get
        Set(ByVal value As Boolean)
            _isTextbox = value
        End Set
    End Property


    Sub New()
        ' Black is the starting colour, which TextStyle copies into the fill of each style
        ' assigned to it.
        Colour = Drawing.Color.Black
    End Sub

    Public Property Rect() As RectangleF
        Get
            Return _rect
        End Get
        Set(ByVal value As RectangleF)
            _rect = value
        End Set
    End Property

    Public Property Resolution() As Single
        Get
            Return _docResolution
        End Get
        Set(ByVal Value As Single)
            _docResolution = Value
        End Set
    End Property

    Public Overloads Property TextStyle() As Nevron.GraphicsCore.NTextStyle
        Get
            Return (_CurrentTextStyle)
        End Get
        Set(ByVal value As Nevron.GraphicsCore.NTextStyle)
            ' Nothing is ignored, and all three styles are left unchanged.
            If value Is Nothing Then Exit Property

            ' The display style is replaced by a copy of the incoming style when the em size, font
            ' name or font style differs from what the display style holds.
            If value.FontStyle.EmSize.Value <> _emDisplayValue Then
                _DisplayTextStyle = value.Clone
            End If
            If value.FontStyle.Name <> _DisplayTextStyle.FontStyle.Name Then
                _DisplayTextStyle = value.Clone
            End If
            If value.FontStyle.Style <> _DisplayTextStyle.FontStyle.Style Then
                _DisplayTextStyle = value.Clone
            End If
            ' The incoming object itself becomes current, so the caller's style gets its fill
            ' overwritten with Colour.
            _CurrentTextStyle = value
            _CurrentTextStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(Colour)
            ' Rebuilds the style that is not being shown from the one that is. Outside edit mode
            ' the edit style is derived from the display style; in edit mode the display style is
            ' derived from the edit style.
            If Not _IsInEditMode Then SetEditStyle() Else SetDisplayStyle()
            SetBaseTextStyle(_CurrentTextStyle)
        End Set
    End Property

    ''' <summary>
    ''' Assigns the style to the base with the history service paused around the assignment, which
    ''' keeps the change out of the document's history.
    ''' </summary>
    Private Sub SetBaseTextStyle(ByRef aStyle As Nevron.GraphicsCore.NTextStyle)
        mainFrm.pnlView.drawDocument.HistoryService.Pause()
        MyBase.Style.TextStyle = aStyle
        mainFrm.pnlView.drawDocument.HistoryService.Resume()

    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Every reference property is filtered to NLabel objects, whatever its name.
    ''' </summary>
    Public Overrides Function GetFilterForReferenceProperty(ByVal [property] As String) As Nevron.Utility.NFilter
        Return Nevron.Diagram.NFilters.TypeNLabel
    End Function

    ''' <summary>
    ''' Ignores the text argument and the base layout: the text is fitted to _rect, centred on it
    ''' and turned by Rotation. For a rect at (10,20) sized 100×40, the origin is (60,40) and the
    ''' size is 100×40. zoomfactor stays 1, so the size is passed through unscaled.
    ''' </summary>
    Public Overrides Function GetTextPaintInfo(ByVal text As String, ByRef info As Nevron.Diagram.NTextPaintInfo) As Boolean
        Dim zoomfactor As Single = 1
        info.Mode = Nevron.Diagram.PaintTextMode.Fit
        info.Origin = New Drawing.PointF(_rect.Right - _rect.Width / 2, _rect.Bottom - _rect.Height / 2)
        info.Size = New Drawing.SizeF(_rect.Width * zoomfactor, _rect.Height * zoomfactor)
        info.Orientation = Rotation

        Return True
    End Function

    Public Sub SetEditFont()
        SetFont(True)
    End Sub

    Public Sub SetDisplayFont()
        SetFont(False)
    End Sub

    ''' <summary>
    ''' The edit em size is the display em size divided by 4.166666666666667, so 25 becomes 6. The
    ''' font keeps the current style's family and style and is coloured with Colour.
    ''' </summary>
    Private Sub SetEditStyle()
        mainFrm.pnlView.drawDocument.HistoryService.Pause()
        If _docResolution = 0 Then _docResolution = mainFrm.pnlView.drawDocument.Resolution
        _emDisplayValue = _DisplayTextStyle.FontStyle.EmSize.Value
        _emEditValue = (_emDisplayValue / 4.166666666666667)
        _editFont = New Drawing.Font(New Drawing.FontFamily(_CurrentTextStyle.FontStyle.Name), _emEditValue, _CurrentTextStyle.FontStyle.Style)
        _EditTextStyle = New Nevron.GraphicsCore.NTextStyle(_editFont, Colour)

        mainFrm.pnlView.drawDocument.HistoryService.Resume()

    End Sub

    ''' <summary>
    ''' Inverse of SetEditStyle: an edit size of 6 becomes 25 again.
    ''' </summary>
    Private Sub SetDisplayStyle()
        mainFrm.pnlView.drawDocument.HistoryService.Pause()
        If _docResolution = 0 Then _docResolution = mainFrm.pnlView.drawDocument.Resolution
        _emEditValue = _EditTextStyle.FontStyle.EmSize.Value
        _emDisplayValue = (_emEditValue * 4.166666666666667)
        _displayFont = New Drawing.Font(New Drawing.FontFamily(_CurrentTextStyle.FontStyle.Name), _emDisplayValue, _CurrentTextStyle.FontStyle.Style)
        _DisplayTextStyle = New Nevron.GraphicsCore.NTextStyle(_displayFont, Colour)
        mainFrm.pnlView.drawDocument.HistoryService.Resume()

    End Sub

    ''' <summary>
    ''' The mode flag is set before TextStyle is assigned, because the setter uses it to choose
    ''' which style to rebuild. Leaving edit mode also clears the view's edit-window flag, and
    ''' Invalidate then repaints with the new style.
    ''' </summary>
    Private Sub SetFont(ByVal isEdit As Boolean)
        mainFrm.pnlView.drawDocument.HistoryService.Pause()
        If _docResolution = 0 Then _docResolution = mainFrm.pnlView.drawDocument.Resolution
        If isEdit Then
            _IsInEditMode = True
            TextStyle = _EditTextStyle
        Else
            _IsInEditMode = False
            TextStyle = _DisplayTextStyle
            mainFrm.pnlView.DrawingView.isEditWindow = False
        End If
        Invalidate()
        mainFrm.pnlView.drawDocument.HistoryService.Resume()
    End Sub

    Public Overrides Sub OnEndInplaceEdit()
        ' Listeners are notified before a textbox label measures its text and before the base
        ' finishes the edit.
        RaiseEvent DoneEditing(Me)
        If isTextbox Then SpaceRequired()
        MyBase.OnEndInplaceEdit()
    End Sub

    Public Sub SpaceRequired()
        Dim NeedSpace As SizeF = Rect.Size
        MeasureStringInWorld(Text, TextStyle, NeedSpace)

    End Sub

End Class
