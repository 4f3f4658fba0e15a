' Builds a regular polygon geometry wrapped in a composite model, plus a 2D shape that renders
' that model and carries one closed-figure port. PGonGeometry must be built with a vertex count
' first; myPGon then passes its composite to the base shape and keeps its polygon for the Polygon
' property. The parameterless constructors leave every field Nothing.
Imports Nevron.Diagram
Imports Nevron.GraphicsCore
<Serializable()> _
Public Class PGonGeometry

    Public Sub New()

    End Sub

    Public Sub New(ByVal vert As Integer)
        j = New Nevron.Diagram.NGeometryComposite
        ' The polygon's vertices come from RPolyPoints and it is the only child of the composite.
        PGon = New NPolygon(RPolyPoints(vert))
        j.AddChild(PGon)
    End Sub

    Dim j As Nevron.Diagram.NGeometryComposite

    Dim PGon As Nevron.Diagram.NPolygon

    ''' <summary>
    ''' Places Vert points evenly on a circle of radius 1000 about the origin, starting at angle 0;
    ''' with Vert 4 the points are (1000,0), (0,1000), (-1000,0) and (0,-1000), since CInt rounds
    ''' the tiny cosine and sine remainders to 0.
    ''' </summary>
    Function RPolyPoints(ByVal Vert As Integer) As PointF()
        ' Create the array of bounding points.
        Dim points(Vert - 1) As System.Drawing.PointF

        ' Radius of the polygon.
        Dim Xmax As Integer = 1000
        Dim Ymax As Integer = 1000

        ' Start at angle 0.
        Dim theta As Double = 0
        ' With Vert 0 the array is empty and the loop never runs, so the infinite step is never
        ' used.
        Dim dtheta As Double = 2 * Math.PI / Vert
        Dim i As Integer
        For i = 0 To points.Length - 1
            points(i).X = CInt(Xmax * Math.Cos(theta))
            points(i).Y = CInt(Ymax * Math.Sin(theta))
            theta += dtheta
        Next
        Return points
    End Function

    Public ReadOnly Property Polygon() As NPolygon

        Get
            Return PGon
        End Get

    End Property

    Public ReadOnly Property mGeometry() As Nevron.Diagram.NModel
        Get
            Return j
        End Get
    End Property

End Class

<Serializable()> _
Public Class myPGon : Inherits Nevron.Diagram.NShape2D

    Public Sub New()

    End Sub

    Public Sub New(ByVal geometry As PGonGeometry)
        MyBase.New(geometry.mGeometry)
        pGon = geometry.Polygon
        ' The port refers to the composite geometry by its UniqueId and sits at (0,0); it is also
        ' kept in _Last.
        Dim p As NClosedFigurePort = New NClosedFigurePort(geometry.mGeometry.UniqueId, True, True, New System.Drawing.PointF(0.0F, 0.0F))
        Me.Ports.AddChild(p)
        _Last = p
    End Sub

    Dim _Last As Object

    Private pGon As NPolygon

    Public ReadOnly Property Polygon() As NPolygon
        Get
            Return pGon
        End Get
    End Property

End Class
