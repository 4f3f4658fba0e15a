' A diagram label switches between an edit-size and a display-size text style whose em sizes
' differ by the factor 300/72. SetEditFont and SetDisplayFont both go through SetFont, which sets
' the edit flag, reassigns TextStyle and registers or unregisters a key-down listener. The
' TextStyle setter derives the opposite style and pushes the current one to the base style. While
' editing, key presses and the end of in-place editing copy the edit window's size into the
' label's rectangle. A white eraser shape is rebuilt from a point queue plus the click point, one
' square per point.
Imports Nevron
Imports Nevron.Diagram
Imports Nevron.GraphicsCore
Imports System.Drawing
Imports System
Imports Nevron.Dom
Imports System.Windows.Forms

<Serializable()> _
Public Class NovoExpandingLabel
    Inherits NLogicalLineLabel


    ''' <summary>
    ''' Raised from OnEndInplaceEdit after the rectangle is captured and before the base class
    ''' finishes the edit.
    ''' </summary>
    Event DoneEditing(ByVal sender As Object)
    Private _Text As String
    Private _rect As RectangleF
    Private _CurrentTextStyle As NTextStyle
    Private _EditTextStyle As New NTextStyle
    Private _DisplayTextStyle As New NTextStyle
    Private _editFont As System.Drawing.Font
    Private _displayFont As System.Drawing.Font
    ''' <summary>
    ''' The edit and display em sizes are kept in step, with display = edit × 300/72; for example,
    ''' an edit size of 12 gives a display size of 50.
    ''' </summary>
    Private _emEditValue As Single
    Private _emDisplayValue As Single
    Private _colour As Color
    Private _docResolution As Single
    ''' <summary>
    ''' Decides which style the TextStyle setter rebuilds, so SetFont must set it before assigning
    ''' TextStyle.
    ''' </summary>
    Private _IsInEditMode As Boolean = False
    Private _isTextbox As Boolean = False
    Dim _handle As IntPtr

    Public Property Colour() As Color
        Get
            ' Reads the colour back from the current style's fill, not from _colour; the stored
            ' _colour is used only when SetEditStyle or SetDisplayStyle builds a new style.
            Colour = Me.TextStyle.FillStyle.GetPrimaryColor()
        End Get
        Set(ByVal value As Color)
            _colour = value
            Me.TextStyle.FillStyle = New NColorFillStyle(value)
        End Set
    End Property

    Property isTextbox() As Boolean
        Get
            Return _isTextbox
        End Get
        Set(ByVal value As Boolean)
            _isTextbox = value
        End Set
    End Property


    ''' <summary>
    ''' Only listened to while the label is in edit mode, so the rectangle follows the edit window
    ''' as the user types.
    ''' </summary>
    Private Sub KeyDown(ByVal args As NNodeKeyEventArgs)
        Dim Rec As RectangleF
        Dim myRec As Win32.RECT
        ' Cleared first so that an earlier key press's handle is never reused when no edit window
        ' is found.
        Me._handle = IntPtr.Zero

        ' The edit box is found among the direct children of the drawing view; its rectangle is in screen coordinates.
        _handle = Win32.FindWindowEx(mdGlobals.mainFrm.pnlView.DrawingView.Handle, IntPtr.Zero, "WindowsForms10.EDIT.app3", Nothing)


        ' If no edit window is found, Rect keeps its previous value.
        If Not _handle.Equals(IntPtr.Zero) Then
            Dim windowRect As New Win32.RECT
            Win32.GetWindowRect(_handle, myRec)
            ' Only the width and height of the screen rectangle are kept; the origin is set to
            ' 0,0.
            Rec = New RectangleF(0, 0, myRec.Width, myRec.Height)
            Me.Rect = Rec
        End If


    End Sub

    Property Rect() As RectangleF
        Get
            Return _rect
        End Get
        Set(ByVal value As RectangleF)
            _rect = value
            ' Invalidating here makes the label redraw at its new size.
            Me.Invalidate()
        End Set
    End Property

    Public Property Resolution() As Single
        Get
            Return _docResolution
        End Get
        Set(ByVal value As Single)
            _docResolution = value
        End Set
    End Property

    Public Property TextStyle() As NTextStyle
        Get
            Return _CurrentTextStyle
        End Get
        Set(ByVal value As NTextStyle)
            If (value Is Nothing) Then Return
            ' The incoming style replaces the saved display style when its em size, font name or
            ' font style differs. Later checks compare against whatever the earlier checks left in
            ' place.
            If (value.FontStyle.EmSize.Value <> _emDisplayValue) Then
                _DisplayTextStyle = CType(value.Clone(), NTextStyle)
            End If
            If (value.FontStyle.Name <> _DisplayTextStyle.FontStyle.Name) Then
                _DisplayTextStyle = CType(value.Clone(), NTextStyle)
            End If
            If value.FontStyle.Style <> _DisplayTextStyle.FontStyle.Style Then
                _DisplayTextStyle = CType(value.Clone(), NTextStyle)
            End If

            _CurrentTextStyle = value
            ' The style to derive is the opposite of the current mode. Entering edit mode derives
            ' the display style from the edit style, and leaving it derives the edit style from
            ' the display style.
            If Not _IsInEditMode Then
                SetEditStyle()
            Else
                SetDisplayStyle()
            End If
            ' The base class draws from Style.TextStyle, so the current style is written there
            ' too.
            SetBaseTextStyle(_CurrentTextStyle)
        End Set
    End Property

    Private Sub SetBaseTextStyle(ByRef aStyle As NTextStyle)
        'Need to fake out the base since we are messing with the style
        Me.Style.TextStyle = aStyle
    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property

    Public Sub SetEditFont()
        SetFont(True)
    End Sub
    Public Sub SetDisplayFont()
        SetFont(False)
    End Sub


    Private Sub SetEditStyle()
        ' An unset Single reads as zero, so the resolution then falls back to 300. The conversion
        ' itself always uses the fixed 300/72 factor.
        If (_docResolution = Nothing) Then
            _docResolution = 300
        End If
        _emDisplayValue = _DisplayTextStyle.FontStyle.EmSize.Value
        ' Display-to-edit conversion: a display size of 50 gives 50 / (300/72) = 12.
        _emEditValue = _emDisplayValue / (300 / 72)
        _editFont = New Font(New FontFamily(_CurrentTextStyle.FontStyle.Name), _emEditValue, _CurrentTextStyle.FontStyle.Style)
        _EditTextStyle = New NTextStyle(_editFont, _colour)
    End Sub

    Private Sub SetDisplayStyle()
        If (_docResolution = Nothing) Then
            _docResolution = 300
        End If
        _emEditValue = _EditTextStyle.FontStyle.EmSize.Value
        ' Edit-to-display conversion: an edit size of 12 gives 12 × 300/72 = 50.
        _emDisplayValue = (300 / 72) * _emEditValue
        _displayFont = New Font(New FontFamily(_CurrentTextStyle.FontStyle.Name), _emDisplayValue, _CurrentTextStyle.FontStyle.Style)
        _DisplayTextStyle = New NTextStyle(_displayFont, _colour)  'must set colour before font
    End Sub

    Private Sub SetFont(ByVal isEdit As Boolean)
        If (_docResolution = Nothing) Then
            _docResolution = 300
        End If

        ' A new delegate for KeyDown is built on each call and passed to either the add or the
        ' remove call below.
        Dim KeyDownHandler As NodeKeyEventHandler = New NodeKeyEventHandler(AddressOf KeyDown)

        If (isEdit) Then
            Me._IsInEditMode = True
            TextStyle = _EditTextStyle
            CType(Me.EventSinkService, NNodeEventSinkService).AddNodeEventListener("NodeKeyDown", Me, KeyDownHandler)

        Else
            Me._IsInEditMode = False
            TextStyle = _DisplayTextStyle
            CType(Me.EventSinkService, NNodeEventSinkService).RemoveNodeEventListener("NodeKeyDown", Me, KeyDownHandler)
            ' Clears the drawing view's edit-window flag once the label returns to display mode.
            mdGlobals.mainFrm.pnlView.DrawingView.isEditWindow = False
        End If

        Me.Invalidate()
    End Sub

    Public Overrides Sub OnEndInplaceEdit()
        Dim handle3 As System.IntPtr = New System.IntPtr(0)
        Dim TextboxHnd As System.IntPtr = handle3
        handle3 = IntPtr.Zero
        ' The edit box is searched for only among the drawing view's direct children, and only the
        ' first match is used.
        TextboxHnd = mdGlobals.mainFrm.pnlView.DrawingView.Handle

        TextboxHnd = Win32.FindWindowEx(TextboxHnd, handle3, "WindowsForms10.EDIT.app3", Nothing)

        If (Not TextboxHnd.Equals(IntPtr.Zero)) Then


            '--Get the window rect of the edit box so that we can get the width and height
            Dim windowRect As New Win32.RECT
            Win32.GetWindowRect(TextboxHnd, windowRect)
            ' The field is set directly, so unlike the Rect setter this does not invalidate.
            Me._rect = New RectangleF(0, 0, windowRect.Width, windowRect.Height)

        End If


        RaiseEvent DoneEditing(Me)

        MyBase.OnEndInplaceEdit()
    End Sub
End Class


<Serializable()> _
Public Class EraserGeometry
    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used.
    ''' </summary>
    Private _Eraser As NGeometryComposite
    Public ReadOnly Property Gemoetery() As NGeometryComposite
        Get
            Gemoetery = _Eraser
        End Get
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Every item in PointList must be a PointF.
    ''' </summary>
    Public Sub New(ByVal PointList As ArrayList, ByVal Width As Integer)

        _Eraser = New NGeometryComposite

        For Each pt As PointF In PointList
            ' The square is centred on the point. With Width 5 and point (10,10), VB's "/" gives
            ' 2.5, so the square spans (7.5,7.5) to (12.5,12.5).
            Dim aBox As New NRectangle(pt.X - (Width / 2), pt.Y - (Width / 2), Width, Width)
            aBox.Style.FillStyle = New NColorFillStyle(Color.White)
            aBox.Style.StrokeStyle = New NStrokeStyle(Color.White)
            _Eraser.AddChild(aBox)
        Next pt
    End Sub

End Class


<Serializable()> _
Class NovoEraser
    Inherits NShape2D
    Implements IEvbeniaObj

    Private _Rects As ArrayList
    ''' <summary>
    ''' Exposed in the property window with the choices 1 to 9. The default is 5 and is applied by
    ''' every later DrawObject.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("End Caps"), [Property]("Eraser Size", "1,2,3,4,5,6,7,8,9"), System.ComponentModel.DescriptionAttribute("Set the size of the Eraser.")> _
    Public Property MyWidth() As Integer
        '--Provide Properties to be exposed in properties window
        Get
            MyWidth = _Width
        End Get
        Set(ByVal Value As Integer)
            _Width = Value
        End Set

    End Property

    Private _Width As Integer = 5
    Private _AddedToDoc As Boolean = False

    Public Function NovoClone() Implements IEvbeniaObj.NovoClone
        Dim aPoly As NovoEraser = CType(Me.Clone(), NovoEraser)
        NovoClone = aPoly
    End Function

    ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            SupportsTransparency = False
        End Get
    End Property
    Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            IsInDocument = _AddedToDoc
        End Get
        Set(ByVal Value As Boolean)
            _AddedToDoc = Value
        End Set
    End Property

    Public Function AddToDocument(ByRef aDoc As NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        ' The flag is set before the shape is added to the layer, and the method always reports
        ' success.
        _AddedToDoc = True
        aDoc.AddChild(Me)
        AddToDocument = True

    End Function
    Public Sub New()

        _Rects = New ArrayList

        Me.Style.StrokeStyle = New NStrokeStyle(1, Color.White)
        Me.Style.FillStyle = New NColorFillStyle(Color.White)
    End Sub

    Public Sub New(ByVal Pq As Queue, ByVal width As Integer)

        _Rects = New ArrayList

        _Width = width
        Me.Style.StrokeStyle = New NStrokeStyle(1, Color.White)
        Me.Style.FillStyle = New NColorFillStyle(Color.White)
    End Sub
    Public Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject

        ' Peek throws on an empty queue, so at least one point must be queued. The coordinates are
        ' read late-bound from an Object.
        Dim pt As Object = PointsQueue.Peek
        ' Returns False when the click shares an X or a Y with the first queued point. For
        ' example, first point (10,20) and click (10,35) gives False.
        CanDrawObject = Not (ClickPoint.X - pt.X = 0 Or ClickPoint.Y - pt.Y = 0)

    End Function
    Public Function DrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) As Object Implements IEvbeniaObj.DrawObject
        Dim i As Integer
        '--Convert the Queue to an array
        Dim myQ As Object() = PointsQueue.ToArray()
        Dim PointArr(myQ.Length) As PointF


        ' The geometry is rebuilt from scratch on each call. The list is cleared so that earlier
        ' points are not doubled.
        _Rects.Clear()

        Do While (i <= myQ.Length - 1)

            PointArr(i) = CType(myQ(i), PointF)


            _Rects.Add(CType(myQ(i), PointF))
            i = i + 1
        Loop
        ' The click point is added last. A queue of three points therefore produces four squares.
        _Rects.Add(ClickPoint)


        Dim aEraser As New EraserGeometry(_Rects, _Width)
        ' Replaces the previous geometry with the new composite of white squares.
        Me.ReplaceGeometry(aEraser.Gemoetery)


        Return Me

    End Function

    Public ReadOnly Property GetDocument() As NDrawingDocument
        Get

            Dim NodeCount As Integer

            Dim aNode As Object = Me.RootNode
            ' Climbs RootNode links until it reaches a NDrawingDocument. It gives up after six
            ' further steps and then returns whatever node it reached.
            Do Until TypeOf aNode Is NDrawingDocument Or NodeCount > 5
                NodeCount = NodeCount + 1
                aNode = aNode.rootnode

            Loop
            GetDocument = aNode
        End Get
    End Property

    Public Sub DoneEditing(ByVal sender As Object)
    End Sub
    Public Sub SetLabelToEdit()
    End Sub

    ReadOnly Property ShapeType() As ToolboxPanel.Shapes
        Get

        End Get
    End Property

    Public Property myFont() As System.Drawing.Font Implements IEvbeniaObj.myFont
        Get

        End Get
        Set(ByVal Value As System.Drawing.Font)

        End Set
    End Property

End Class
