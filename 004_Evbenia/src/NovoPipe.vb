' Defines a pipe shape for a Nevron diagram, drawn as a vertex whose geometry is a myPipe built
' from a queue of clicked points and a thickness. DrawObject takes the points gathered so far plus
' the latest click, keeps a private copy and rebuilds the geometry. Setting myWidth later rebuilds
' it from that stored copy. Style properties create missing stroke, fill and text styles on first
' use, taking defaults from the main form's colour panel. Size and location are edited through
' string and number properties rather than drag handles, which the constructor turns off.
Imports Nevron.Diagram
Imports Nevron.Diagram.Shapes
Imports Nevron.GraphicsCore
Imports Nevron.UI.WinForm.Controls
Imports Nevron.Dom
Imports Nevron.UI.WinForm.Docking
Imports Nevron.UI.WinForm.Controls.NEditor
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Nevron.Diagram.Layout

<Serializable()> Class NovoPipe
    Inherits NGraphVertex
    Implements IEvbeniaObj
    Private LastDrawn As NGraphVertex
    ''' <summary>
    ''' Pipe thickness in model units; myWidth scales it for display and passes it to each rebuilt
    ''' PipeGeometry.
    ''' </summary>
    Private _width As Integer = 5
    Private SupportsTrans As Boolean = True
    ''' <summary>
    ''' Set by AddToDocument and reported through IsInDocument.
    ''' </summary>
    Private _AddedToDoc As Boolean = False
    ''' <summary>
    ''' Copy of the points from the last DrawObject call, kept so a width change can rebuild the
    ''' same path; it stays Nothing until DrawObject has run.
    ''' </summary>
    Private _PipePoints As Queue
#Region "PROPERTIES"
    Private _Text As String
    Public Function NovoClone() As Object Implements IEvbeniaObj.NovoClone
        ' Clones through the base node and casts the result back to NovoPipe.
        Return CType(CType(Me.Clone, NDiagramNode), NovoPipe)
    End Function

    Public Property Weight() As Integer
        Get
            ' Reading the weight creates a missing stroke style with width 1 and the panel's
            ' border colour, so the getter never meets a null style.
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            Return Style.StrokeStyle.Width.Value
        End Get
        Set(ByVal Value As Integer)
            ' If there is no stroke style yet, one is created with the requested width; the next
            ' line then sets that width again.
            If Me.Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New NStrokeStyle(Value, mainFrm.pnlColour.BorderColour)
            Style.StrokeStyle.Width = New NLength(Value)
        End Set
    End Property

    Public Property StrokeColour() As System.Drawing.Color
        Get
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.BorderColour)
            Return Style.StrokeStyle.Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Style.StrokeStyle Is Nothing Then Style.StrokeStyle = New NStrokeStyle(1, Value)
            Style.StrokeStyle.Color = Value
        End Set
    End Property

    Public Property LType() As Nevron.GraphicsCore.LinePattern
        Get
            ' Assumes a stroke style exists; the constructor always creates one.
            Return Style.StrokeStyle.Pattern
        End Get
        Set(ByVal Value As Nevron.GraphicsCore.LinePattern)
            Style.StrokeStyle.Pattern = Value
        End Set
    End Property

    Public Property FillColour() As System.Drawing.Color
        Get
            ' A missing fill becomes solid black before its colour is read.
            If Style.FillStyle Is Nothing Then Style.FillStyle = New NColorFillStyle(Color.Black)
            Return Style.FillStyle.GetPrimaryColor()
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Style.FillStyle = New NColorFillStyle(Value)
        End Set
    End Property

    Public ReadOnly Property ShapeType() As Evbenia.ToolboxPanel.Shapes
        Get
            Return ToolboxPanel.Shapes.shpPIPE
        End Get
    End Property

    <Category("Location"), [Property]("Top", "T"), Description("Set the top point of this Object")> Public Property myTop() As Single
        Get
            ' Position values are rounded to two decimals for display only; the setters write the
            ' exact value given.
            Return Math.Round(Me.Location.Y, 2)
        End Get
        Set(ByVal Value As Single)
            Me.Location = New PointF(Me.Location.X, Value)
        End Set
    End Property

    <Category("Location"), [Property]("Left", "T"), Description("Set the left point of this Object")> Public Property myLeft() As Single
        Get
            Return Math.Round(Me.Location.X, 2)
        End Get
        Set(ByVal Value As Single)
            Me.Location = New PointF(Value, Me.Location.Y)
        End Set
    End Property

    <Category("Location"), _
    [Property]("Rotation", "T"), _
    Description("Set the Rotation of this Object")> Public Property Rotation() As Single
        Get
            Return Math.Round(Me.Transform.Rotation * 57.2957795, 2)
        End Get
        Set(ByVal Value As Single)
            If IsNumeric(Value) = True Then
                ' Rotate takes a relative angle, so passing the difference from the current
                ' reading makes the new value absolute. For example, going from 30 to 45 rotates
                ' by 15 about the centre.
                Me.Transform.Rotate(Value - Rotation, Me.Center)
                StencilTransform(Transform)
                Me.Document.SmartRefreshAllViews()
            End If
        End Set
    End Property
    Public Property myHeight() As String
        Get
            ' Height is shown in document units, with the unit abbreviation appended, by
            ' multiplying the model height by _CurrentScaleFactor.
            Return Math.Round(Me.Height * _CurrentScaleFactor, 2).ToString & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation
        End Get
        Set(ByVal Value As String)
            Dim sz As Integer = Value.Length
            Dim newValue As String = Value
            ' Drops trailing characters until the rest is numeric, so a unit suffix is ignored:
            ' "12.5mm" becomes "12.5". Input with no numeric leading part is ignored.
            If Not IsNumeric(Value) Then
                While sz > 0
                    newValue = newValue.Remove(newValue.Length - 1, 1)
                    If IsNumeric(newValue) Then
                        Exit While
                    End If
                    sz -= 1
                End While
            End If
            If Not IsNumeric(newValue) Then Exit Property
            ' Converts back to model units. With a scale factor of 10, an input of "25" gives a
            ' height of 2.5.
            Me.Height = Math.Round(CDbl(newValue), 2) / _CurrentScaleFactor
            ' Width follows height, so the shape stays square.
            Me.Width = Me.Height
            Me.Invalidate()
        End Set
    End Property

    <Category("Size"), [Property]("Width", "T"), Description("Set the Width of this Object")> Public Property myWidth() As String
        Get
            Return Math.Round(_width * _CurrentScaleFactor, 2).ToString & mainFrm.pnlView.NDrawingDocument1.CustomWorldMeasurementUnit.Abbreviation.ToString
        End Get
        Set(ByVal Value As String)
            Dim newValue As String = Value
            ' Strips trailing characters until the rest is numeric or empty. "8cm" becomes "8",
            ' while "cm" becomes empty and is ignored.
            While Not IsNumeric(newValue) AndAlso newValue.Length > 0
                newValue = newValue.Remove(newValue.Length - 1, 1)
            End While
            If Not IsNumeric(newValue) Then Exit Property
            ' CInt rounds to a whole number, so small widths lose precision. With a scale factor
            ' of 10, "12" gives 1.2 and is stored as 1.
            _width = CInt(CDbl(newValue) / _CurrentScaleFactor)
            ' Uses a clone of the stored points so the new geometry does not share the queue with
            ' _PipePoints. This needs DrawObject to have run first.
            ReplaceGeometry(New myPipe(New PipeGeometry(_PipePoints.Clone, _width)))
            Invalidate()
        End Set
    End Property
#End Region
#Region "NON PROPERTY FUNCTIONS"
    Friend ReadOnly Property saveText() As String
        Get
            Return _Text
        End Get
    End Property

    Public Property myText() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)

            Me.Text = Value.ToString
            ' Keeps a copy in _Text so saveText returns what was last set through myText.
            _Text = Value.ToString
        End Set
    End Property

    Public Property myFont() As Font Implements IEvbeniaObj.myFont
        Get
            If Me.Style.TextStyle Is Nothing Then
                ' A missing text style defaults to 10 point Verdana.
                Me.Style.TextStyle = New NTextStyle(New Font("Verdana", 10, FontStyle.Regular, GraphicsUnit.Point))
            End If
            ' Builds a new Font from the text style on each read, so changing the returned font
            ' does not change the shape.
            Return New Font(Me.Style.TextStyle.FontStyle.Name, Me.Style.TextStyle.FontStyle.EmSize.Value, Me.Style.TextStyle.FontStyle.Style, GraphicsUnit.Point)
        End Get
        Set(ByVal Value As Font)
            Me.Style.TextStyle = New NTextStyle(New Font(Value.FontFamily.Name, Value.Size, Value.Style, GraphicsUnit.Point))

        End Set
    End Property

    Public ReadOnly Property GetDocument() As NDrawingDocument
        Get
            Dim tmp As Object = RootNode
            Dim i As Integer
            ' Walks up RootNode at most five levels looking for a drawing document. If none is
            ' found, it returns whatever node it reached at that point.
            While (Not (TypeOf (tmp) Is NDrawingDocument)) And i < 5
                tmp = tmp.rootnode
                i += 1
            End While
            Return tmp
        End Get
    End Property

    Public ReadOnly Property SupportsTransparency() As Boolean Implements IEvbeniaObj.SupportsTransparency
        Get
            Return SupportsTrans
        End Get
    End Property

    Public Property IsInDocument() As Boolean Implements IEvbeniaObj.IsInDocument
        Get
            Return _AddedToDoc
        End Get
        Set(ByVal Value As Boolean)
            _AddedToDoc = Value
        End Set
    End Property

    Public Function AddToDocument(ByRef aDoc As Nevron.Diagram.NLayer) As Boolean Implements IEvbeniaObj.AddToDocument
        _AddedToDoc = True
        ' Marks the shape as added before attaching it to the layer; the result is always True.
        aDoc.AddChild(Me)
        Return True
    End Function

    Public Function setports()
        Dim i As Integer
        i = Ports.ChildrenCount(Nothing)
        ' Removes ports from the last index down so the remaining indices stay valid while the
        ' collection shrinks.
        While i > 0
            Ports.RemoveChildAt(i - 1)
            i -= 1
        End While
        ' The four new ports sit at the midpoints of the bounds' edges, added in the order top,
        ' bottom, left, right.
        Dim pt1 As New NPort(New PointF(Me.Center.X, Me.ModelBounds.Top)) 'Top
        Dim pt3 As New NPort(New PointF(Me.Center.X, Me.ModelBounds.Bottom)) 'Bottom
        Dim pt2 As New NPort(New PointF(Me.ModelBounds.Left, Me.Center.Y)) 'Left
        Dim pt4 As New NPort(New PointF(Me.ModelBounds.Right, Me.Center.Y)) ' Right


        Ports.AddChild(pt1)
        Ports.AddChild(pt3)
        Ports.AddChild(pt2)
        Ports.AddChild(pt4)
    End Function
#End Region
    Public Sub New()
        MyBase.New(New myPipe(New PipeGeometry()))
        AutoUpdateModelBounds = True
        ' The first stroke colour comes from the panel's fill colour; DrawObject later replaces it
        ' with the border colour.
        Style.StrokeStyle = New NStrokeStyle(1, mainFrm.pnlColour.FillColour)
        ' Resizing and all handle editing are switched off, leaving rotation as the only direct
        ' interaction; size changes go through myHeight and myWidth.
        Permissions.AllowXResize = False
        Permissions.AllowYResize = False
        Me.InteractionStyle.EditMidPoints = False
        Me.InteractionStyle.EditBasePoints = False
        Me.InteractionStyle.EditBounds = False
        Me.InteractionStyle.EditControlPoints = False
        Me.InteractionStyle.EditPinPosition = False
        Me.InteractionStyle.EditPlugs = False
        Me.InteractionStyle.EditPorts = False
        Me.InteractionStyle.EditStartEndPoints = False
        Me.InteractionStyle.EditRotatedBounds = False
        Permissions.AllowRotate = True
        Permissions.AllowInplaceEdit = False
        _width = 5
    End Sub

    Public Function CanDrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, ByVal shiftKey As Boolean) As Boolean Implements IEvbeniaObj.CanDrawObject
        Return True
    End Function

    Function DrawObject(ByVal ClickPoint As PointF, ByVal PointsQueue As Queue, Optional ByVal shiftKey As Boolean = False, Optional ByVal FinalDraw As Boolean = True) Implements IEvbeniaObj.DrawObject
        Dim newqueue As Queue

        ' Every draw call re-applies the panel's current fill and border colours.
        Me.FillColour = mainFrm.pnlColour.FillColour
        Me.StrokeColour = mainFrm.pnlColour.BorderColour
        shiftKey = True
        If CanDrawObject(ClickPoint, PointsQueue, shiftKey) = True Then
            ' Clones the caller's queue before adding the click, so the caller's collected points
            ' are left unchanged.
            newqueue = PointsQueue.Clone
            newqueue.Enqueue(ClickPoint)
            ' A second, separate copy is kept for later width changes, since the queue passed to
            ' PipeGeometry is not reused.
            _PipePoints = newqueue.Clone
            ReplaceGeometry(New myPipe(New PipeGeometry(newqueue, _width)))
            ' Both branches return the same instance; since CanDrawObject always returns True,
            ' only this branch runs.
            Return Me
        Else
            Return Me
        End If
    End Function

    Public Sub DoneEditing(ByVal sender As Object)
    End Sub

    Public Sub SetLabelToEdit()
    End Sub
End Class
