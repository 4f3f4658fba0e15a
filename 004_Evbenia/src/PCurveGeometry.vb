' Builds a winding-fill GraphicsPath with one NovoBezier segment between each consecutive pair of
' queued points. A stroke-path shape then wraps that path, with rotate interaction and a 1-wide
' black stroke.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports Nevron.Diagram
Imports Nevron.GraphicsCore

<Serializable()> Public Class PCurveGeometry

    Private PCurve As GraphicsPath
    Sub New()
        PCurve = New GraphicsPath(FillMode.Winding)
    End Sub
    Sub New(ByVal Points As Queue)
        Dim myPoints() As System.Drawing.PointF = New PointF(-1) {}, myQue As New Queue, myObj() As Object, I As Integer, bez As NovoBezier
        myObj = Points.ToArray
        PCurve = New GraphicsPath(FillMode.Winding)
        For I = 1 To myObj.Length - 1
            bez = New NovoBezier(CType(myObj(I - 1), PointF), CType(myObj(I), PointF))
            PCurve.AddBezier(bez.Path.PathPoints(0), bez.Path.PathPoints(1), bez.Path.PathPoints(2), bez.Path.PathPoints(3))
        Next
    End Sub

    Public ReadOnly Property mGeometry() As GraphicsPath
        Get
            Return PCurve
        End Get
    End Property
End Class

<Serializable()> Public Class myPCurve

    Inherits NCustomStrokePath
    Private _Last As Object
    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal geometry As PCurveGeometry)
        MyBase.New(geometry.mGeometry)
        InteractionStyle = New NInteractionStyle(InteractionStyleScheme.Rotate)
        Me.Style.StrokeStyle = New NStrokeStyle(1, Color.Black)

    End Sub
End Class
