''' <summary>
''' Traces a cloud outline as fourteen arcs in a GDI+ path and wraps it in a Nevron filled path,
''' which Geometry returns. myCloud hands that model to its NShape2D base, so a vertex built from
''' myCloud draws the cloud.
''' </summary>
<Serializable()> Friend Class CloudGeometry
Private geometryComposite As Nevron.Diagram.NGeometryComposite
Private cloud As Nevron.Diagram.NPath
Private cloudBox As Nevron.Diagram.NRectangle
Private handle As Nevron.Diagram.NClosedCurve
    Private cloudColor As Color = Color.Beige
    Private cloudStyle = New Nevron.GraphicsCore.NStrokeStyle(0, cloudColor)
    Private _Text$

   Private shape As Nevron.Diagram.NCustomFilledPath
    Sub New()
        Dim g As New System.Drawing.Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
        geometryComposite = New Nevron.Diagram.NGeometryComposite
        ' The arcs run clockwise: the top row left to right, down the right side, the bottom row
        ' right to left, then up the left side. AddArc joins each arc to the previous one with a
        ' straight segment, and the outline stays within about x 0–56, y 7–36.
        g.AddArc(11, 7, 12, 12, 200, 115)
        g.AddArc(19, 8, 10, 10, 230, 90)
        g.AddArc(27, 7, 12, 12, 205, 115)
        g.AddArc(36, 8, 10, 10, 215, 107)
        g.AddArc(44, 8, 10, 10, 200, 205)
        g.AddArc(44, 16, 12, 12, 290, 125)
        g.AddArc(44, 24, 10, 10, 330, 173)
        g.AddArc(36, 24, 10, 10, 30, 100)
        g.AddArc(27, 23, 12, 12, 33, 115)
        g.AddArc(19, 24, 10, 10, 33, 82)
        g.AddArc(11, 24, 12, 12, 30, 125)
        g.AddArc(3, 24, 10, 10, 40, 160)
        g.AddArc(0, 16, 12, 12, 110, 143)
        g.AddArc(3, 8, 10, 10, 132, 190)
        g.CloseAllFigures()
        shape = New Nevron.Diagram.NCustomFilledPath(g)
    End Sub
    Public ReadOnly Property Geometry As Nevron.Diagram.NModel
        Get
            Return shape
        End Get
    End Property
End Class
<Serializable()> Friend Class myCloud : Inherits Nevron.Diagram.NShape2D
    Sub New()
    End Sub
    Sub New(ByVal geometry As CloudGeometry)
        MyBase.New(geometry.Geometry)
    End Sub

End Class
