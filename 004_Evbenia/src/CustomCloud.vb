' Turns a queue of PointF vertices into a scalloped cloud outline and exposes it as a Nevron
' filled-path model. SegCloudGeometry's constructor orders the vertices by angle around the
' polygon centre, closes the loop, and asks celcCloud for a run of semicircular arcs along each
' edge, with the arc count a share of a fixed budget in proportion to edge length. Cloudseg places
' each arc along its edge and picks its start angle from the edge's quadrant, its side of the
' centre and a flip flag that GetFlip sets from the first edge alone. At each corner the last
' arc's sweep is recomputed from the corner angle given by CalcAngle, and all arcs are joined into
' one closed GraphicsPath. mySegCloud wraps the finished model as an NShape2D and keeps a
' reference to the geometry.
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports Nevron
Imports Nevron.Dom
Imports Nevron.Diagram
Imports Nevron.Editors
Imports Nevron.GraphicsCore
Imports Nevron.GraphicsCore.Imaging
Imports Nevron.Graphics2D
Imports Nevron.IO
Imports Nevron.UI.WinForm.Controls
Imports Nevron.UI.WinForm.Docking
Imports Nevron.UI.WinForm.Editors
Imports Nevron.UI.WinForm.Shell
Imports Nevron.Utility
Imports System.Collections
Imports System.ComponentModel

''' <summary>
''' Builds and holds the cloud path. IsValid turns True only when the Queue constructor finishes its
''' arc loop without an exception.
''' </summary>
<Serializable()> _
Class SegCloudGeometry
    Implements ICloneable

    ''' <summary>
    ''' Degrees per radian (180 / pi), used to turn Atan2 results into GDI+ arc angles.
    ''' </summary>
    Const RadToDeg As Double = 57.2957795
    ''' <summary>
    ''' Total arc budget shared out among edges by length, so an edge that is a quarter of
    ''' totalLength gets about 4 arcs.
    ''' </summary>
    Const Fluffyness As Integer = 16
    ''' <summary>
    ''' Polygon centre; the reference point for sorting vertices, for the inside test, and for
    ''' GetArcOrinetation and GetFlip.
    ''' </summary>
    Dim cp As PointF
    Dim shape As NCustomFilledPath
    Dim SegCloud As NGeometryComposite
    ''' <summary>
    ''' Polygon of the raw input points; its Path backs the PointInside test.
    ''' </summary>
    Dim t As NovoIrregularPolygon
    ''' <summary>
    ''' Length of the open input polyline in input order, without the closing edge, so the per-edge
    ''' shares in celcCloud need not add up to exactly 1.
    ''' </summary>
    Dim totalLength As Single
    Dim _isValidCloud As Boolean
    ''' <summary>
    ''' Flip flag set by celcCloud for edge 0 only and reused by every later edge, so celcCloud must
    ''' be called for edge 0 first.
    ''' </summary>
    Dim f As Boolean


    ''' <summary>
    ''' Where an edge lies relative to cp: wholly left, wholly right, or crossing the centre above
    ''' (TOP) or elsewhere (BOTTOM).
    ''' </summary>
    Enum arc_orient As Integer
        LEFT = 0
        TOP = 1
        RIGHT = 2
        BOTTOM = 3
    End Enum
    ''' <summary>
    ''' Direction class of an edge from start to end; q1 means the end has smaller or equal X and Y,
    ''' q4 larger Y with larger or equal X.
    ''' </summary>
    Enum quadant As Integer
        q1 = 0
        q2 = 1
        q3 = 2
        q4 = 3
    End Enum

    Public ReadOnly Property IsValid As Boolean
        Get
            Return _isValidCloud
        End Get
    End Property

    ''' <summary>
    ''' Leaves an invalid, empty cloud; cp stays at its default and no arcs are built.
    ''' </summary>
    Public Sub New()
        t = New NovoIrregularPolygon
        _isValidCloud = False
        SegCloud = New NGeometryComposite
        shape = New NCustomFilledPath
    End Sub

    ''' <summary>
    ''' Points must hold boxed PointF values; the array conversion throws otherwise, and the Catch
    ''' then leaves the cloud invalid.
    ''' </summary>
    Public Sub New(ByVal Points As Queue)
        t = New NovoIrregularPolygon
        _isValidCloud = False
        Dim CloudPath As GraphicsPath = Nothing
        Try
            shape = New NCustomFilledPath
            CloudPath = New GraphicsPath(FillMode.Alternate)
            SegCloud = New NGeometryComposite
            Dim pts() As PointF
            ReDim pts(0 To Points.Count - 1)

            Dim ptslist As New ArrayList
            ptslist.AddRange(Points.ToArray)

            pts = ptslist.ToArray(GetType(PointF))
            Me.t = New NovoIrregularPolygon(pts)
            Me.cp = Me.t.Center

            ' check if point inside
            If PointInside(cp) = False Then
                _isValidCloud = False
                CloudPath.Dispose()
                Exit Sub
            End If
            totalLength = GetLength(pts)

            Dim sortedpoints As New ArrayList
            sortedpoints.AddRange(pts)

            Dim sortedPts(0 To pts.Length - 1) As PointF
            Dim lbp As Integer = Me.GetLeftBottomPoint(sortedpoints.ToArray(GetType(PointF)))

            sortedpoints.Clear()
            Dim i As Integer = 0

            For Each pt As PointF In pts
                sortedpoints.Add(New CloudPoint(pt, i))
                i = i + 1
            Next

            ' Angle in degrees of the vector from the first input point to cp, folded into 0 to
            ' 360; for cp (10,10) and a point (20,10) Atan2(0,-10) gives 180.
            Dim angle As Single = GetLineAngle(cp, DirectCast(sortedpoints(0), CloudPoint).Point) * RadToDeg
            angle = IIf((angle < 0), angle + 360, angle)

            ' AngleToCentreComparer sorts the wrapped points about cp, using the first point's
            ' angle as its reference.
            Dim sorter As New AngleToCentreComparer(Me.cp, angle)
            sortedpoints.Sort(sorter)

            ReDim sortedPts(0 To sortedpoints.Count - 1)

            For i = 0 To sortedpoints.Count - 1
                sortedPts(i) = (CType(sortedpoints(i), CloudPoint).Point)
            Next
            ' Repeats the first sorted point at the end so the edge loop below also builds the
            ' closing edge; n points give n edges.
            ReDim Preserve sortedPts(sortedPts.Length)
            sortedPts(sortedPts.Length - 1) = sortedPts(0)

            Dim arcs As New ArrayList
            For i = 1 To sortedPts.Length - 1
                ' Each edge's arc list starts with an arc centred on its start vertex and ends
                ' with one centred on its end vertex.
                Dim seg As SegmentArcs = celcCloud(sortedPts(i - 1), sortedPts(i), i - 1)
                arcs.Add(seg)
            Next
            If arcs.Count = 0 Then
                CloudPath.Dispose()
                Exit Sub
            End If
            CloudPath.Reset()
            CloudPath.StartFigure()

            Dim flip1 As Boolean = False
            Dim flip2 As Boolean = False
            Dim j As Integer
            Dim lineNo As Integer
            Dim conCntr As Integer
            ' Per edge, arc 0 is skipped because the previous edge's last arc already covers that
            ' vertex, middle arcs go in unchanged, and the last arc is swapped for a corner arc.
            For j = 0 To arcs.Count - 1
                Dim ln As SegmentArcs = CType(arcs.Item(j), SegmentArcs)

                For i = 0 To ln.Count - 1
                    Dim ad As ArcDescriptor = CType(ln(i), ArcDescriptor)
                    If i = ln.Count - 1 Then
                        ' The last edge pairs with edge 0 so the corner at the first vertex is
                        ' also fitted.
                        If j = arcs.Count - 1 Then
                            lineNo = 0
                        Else
                            lineNo = j + 1
                        End If

                        ' Annotation ellipse, 15 units smaller than the arc box, that collects
                        ' corner text; it is only handed to getEndArc and never added to the path.
                        Dim tRect As RectangleF = ad.ArcRect
                        tRect.Height = tRect.Height - 15
                        tRect.Width = tRect.Width - 15
                        Dim dbg As New NovoEllipse(tRect)
                        dbg.Text = "lines " & j & " & " & lineNo & vbCrLf

                        Dim nAd As ArcDescriptor = getEndArc(ad, CType(arcs.Item(j), SegmentArcs), CType(arcs.Item(lineNo), SegmentArcs), dbg)

                        CloudPath.AddArc(nAd.ArcRect, nAd.ArcAngle, nAd.ArcSweep)
                        conCntr += 1
                    ElseIf i <> 0 Then
                        CloudPath.AddArc(ad.ArcRect, ad.ArcAngle, ad.ArcSweep)
                    End If
                Next


            Next
            ' Joins the last arc's end back to the first arc's start, closing the figure.
            CloudPath.CloseAllFigures()
            ' The path is handed to NCustomFilledPath here and is not disposed by this class
            ' afterward.
            shape = New NCustomFilledPath(CloudPath)
            _isValidCloud = True
        Catch ex As Exception
            _isValidCloud = False
            If CloudPath IsNot Nothing Then CloudPath.Dispose()
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the edge's last arc and resets its sweep to 360 minus the corner angle at
    ''' L1.EndPoint, measured between L1.StartPoint and L2.EndPoint. A straight-through corner gives
    ''' 180, so the sweep stays 180; a right angle gives 90 and a sweep of 270.
    ''' </summary>
    Private Function getEndArc(ByVal Ad As ArcDescriptor, ByVal L1 As SegmentArcs, ByVal L2 As SegmentArcs, ByVal ne As NovoEllipse) As ArcDescriptor
        Dim line2Angle As Single
        Dim calArc As New ArcDescriptor(Ad.ArcRect, Ad.ArcAngle, Ad.ArcSweep)
        Dim lineSweep As Single
        Dim arcSweep As Single
        arcSweep = Me.CalcAngle(L1.StartPoint, L1.EndPoint, L2.EndPoint)
        ne.Text = ne.Text & "line1 Angle " & CInt(lineSweep) & vbCrLf
        ne.Text = ne.Text & "line2 Angle " & CInt(line2Angle) & vbCrLf
        ne.Text = ne.Text & "Angle " & CInt(360 - arcSweep)
        ' Brings a negative angle into 0 to 360 before it is subtracted from 360.
        If arcSweep < 0 Then
            arcSweep = arcSweep + 360
        End If
        calArc.ArcSweep = 360 - arcSweep
        Return calArc
    End Function

    ''' <summary>
    ''' Radians in -pi to pi of the vector from ep to sp; for sp (0,0) and ep (10,0) it gives
    ''' Atan2(0,-10), which is pi.
    ''' </summary>
    Public Shared Function GetLineAngle(ByVal sp As PointF, ByVal ep As PointF) As Single
        Dim dX As Single = sp.X - ep.X
        Dim dY As Single = sp.Y - ep.Y
        Dim angle As Single = Math.Atan2(dY, dX)
        Return angle
    End Function
    ''' <summary>
    ''' With both differences made positive the result always lies between 0 and pi/2, so only the
    ''' slope's steepness remains.
    ''' </summary>
    Public Shared Function GetLineAngleAbs(ByVal sp As PointF, ByVal ep As PointF) As Single
        Dim dX As Single = Math.Abs(sp.X - ep.X)
        Dim dY As Single = Math.Abs(sp.Y - ep.Y)
        Dim angle As Single = Math.Atan2(dY, dX)
        Return angle
    End Function
    ''' <summary>
    ''' Returns the index of the point farthest from the origin (0,0); ties keep the earlier index,
    ''' and an empty array or all points at the origin give -1.
    ''' </summary>
    Private Function GetLeftBottomPoint(ByVal Pts() As PointF) As Integer
        Dim ret As Integer = -1
        Dim cpt As Integer = 0
        Dim dist As Single = 0
        Dim rPt As New PointF(0, 0)
        For Each p As PointF In Pts
            Dim newDist As Single = Hypot(p.X, p.Y)
            If newDist > dist Then
                dist = newDist
                Dim np As New PointF(p.X, p.Y)
                rPt = np
                ret = cpt
            End If
            cpt += 1
        Next
        Return ret
    End Function
    ''' <summary>
    ''' After sorting by HypotonuseComparer, the first loop keeps overwriting ret, so it ends with
    ''' the last sorted point whose Y is greater than blPt.Y.
    ''' </summary>
    Private Function GetNextMostLeftBottomPoint(ByVal Pts() As PointF, ByVal blPt As PointF) As Integer
        Dim ret As Integer = -1
        Dim cpt As Integer
        Dim sortedpoints As New ArrayList
        For Each pt As PointF In Pts
            sortedpoints.Add(New CloudPoint(pt, cpt))
            cpt += 1
        Next
        Dim sorter As New HypotonuseComparer
        sortedpoints.Sort(sorter)

        For Each pt As CloudPoint In sortedpoints
            If pt.Point.Y > blPt.Y Then
                ret = pt.Index
            End If
        Next
        If ret > -1 Then
            Return ret
        End If
        ' Fallback: among points left of blPt, takes the one with the largest Y; the sentinel
        ' starts at Y 0 with index -1, so only points with Y above 0 can win, else -1 is returned.
        Dim rPt As New PointF(0, 0)
        Dim np As CloudPoint = New CloudPoint(rPt, -1)
        For Each pt As CloudPoint In sortedpoints
            If pt.Point.X < blPt.X Then
                If pt.Point.Y > np.Point.Y Then
                    np = pt
                End If
            End If
        Next
        ret = np.Index
        If ret > -1 Then
            Return ret
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Tests the point against a Region built from the polygon path, disposing the Region after the
    ''' test.
    ''' </summary>
    Private Function PointInside(ByVal pt As PointF) As Boolean
        Dim regn As New Region(Me.t.Path)
        PointInside = regn.IsVisible(pt)
        regn.Dispose()
    End Function
    ''' <summary>
    ''' Works on a copy and reverses it when the first edge is q1 or q3. A vertical first edge
    ''' toward larger Y makes getQuadOfLine return Nothing, which turns into q1 (value 0) and is
    ''' reversed too. The first element is then appended to close the loop; at least two points are
    ''' needed.
    ''' </summary>
    Function checkPointDirection(ByVal pts() As PointF) As PointF()
        Dim r(0 To pts.Length - 1) As PointF
        Array.Copy(pts, r, pts.Length)

        Dim sp, ep As PointF
        Dim tmpq As quadant
        sp = pts(0)
        ep = pts(1)
        tmpq = getQuadOfLine(sp, ep)
        If tmpq = quadant.q1 Or tmpq = quadant.q3 Then
            Array.Reverse(r)
        End If
        ReDim Preserve r(pts.Length)
        r(r.Length - 1) = r(0)
        Return r
    End Function
    ''' <summary>
    ''' Builds the arc list for one edge: n circles of diameter LineLength / n laid end to end, with
    ''' n + 1 arcs whose centres run from sPoint to ePoint.
    ''' </summary>
    Function celcCloud(ByVal sPoint As PointF, ByVal ePoint As PointF, ByVal segNo As Integer) As SegmentArcs
        Dim sn As New SegmentArcs(sPoint, ePoint)
        Dim LineLength As Single
        LineLength = Hypot(sPoint, ePoint)
        Dim segmentHeight As Single
        Dim segmentLen As Single
        Dim segmentWidth As Single
        Dim noOfSegments As Integer
        If LineLength > 0 Then
            ' For totalLength 400 and an edge of 100, 16 * 0.25 gives 4 arcs; very short edges
            ' still get 1, and a zero-length edge leaves the count at 0.
            noOfSegments = Math.Max(1, CInt(Fluffyness * (LineLength / totalLength)))
        End If
        Dim SegmentRadius As Single
        Dim angle As Single
        Dim segNoRelative As Integer
        Dim LnQuad As SegCloudGeometry.quadant
        segNoRelative = segNo
        ' The branches cover every direction: equal X with Y not increasing falls in q1, and equal
        ' X with Y increasing is put in q4 by the last branch.
        If sPoint.X >= ePoint.X And sPoint.Y >= ePoint.Y Then
            LnQuad = quadant.q1
            segmentWidth = Math.Abs(sPoint.X - ePoint.X)
            segmentLen = Math.Abs(sPoint.Y - ePoint.Y)
        ElseIf sPoint.X < ePoint.X And sPoint.Y >= ePoint.Y Then
            LnQuad = quadant.q2
            segmentLen = Math.Abs(ePoint.Y - sPoint.Y)
            segmentWidth = Math.Abs(ePoint.X - sPoint.X)
        ElseIf sPoint.X > ePoint.X And sPoint.Y < ePoint.Y Then
            LnQuad = quadant.q3
            segmentLen = Math.Abs(ePoint.Y - sPoint.Y)
            segmentWidth = Math.Abs(sPoint.X - ePoint.X)
        ElseIf sPoint.X < ePoint.X And sPoint.Y < ePoint.Y Then
            LnQuad = quadant.q4
            segmentLen = Math.Abs(ePoint.Y - sPoint.Y)
            segmentWidth = Math.Abs(ePoint.X - sPoint.X)
        ElseIf sPoint.X = ePoint.X And sPoint.Y < ePoint.Y Then
            LnQuad = quadant.q4
            segmentLen = Math.Abs(ePoint.Y - sPoint.Y)
            segmentWidth = Math.Abs(ePoint.X - sPoint.X)
        End If
        If segNoRelative = 0 Then
            Me.f = GetFlip(sPoint, ePoint, LnQuad)
        End If
        Dim LineSlopeRatio As Single
        If segmentWidth > segmentLen Then
            LineSlopeRatio = Math.Round((segmentLen) / (segmentWidth), 3)
        Else
            LineSlopeRatio = Math.Round((segmentWidth) / (segmentLen), 3)
        End If
        ' Radius is half the step between centres; for length 100 and 4 arcs it is 12.5, so
        ' centres sit at 0, 25, 50, 75 and 100 along the edge.
        SegmentRadius = LineLength / (noOfSegments * 2.0)
        segmentHeight = SegmentRadius
        ' Edge slope as an angle between 0 and pi/2 from the absolute differences; Cloudseg
        ' restores the direction from the quadrant.
        angle = Math.Atan2(segmentLen, segmentWidth)
        Dim sAngle As Single
        ' Top-left corner of the square bounding a circle centred on sPoint, the base that
        ' Cloudseg offsets.
        Dim tmpLoc As New PointF((sPoint.X - SegmentRadius), (sPoint.Y - SegmentRadius))
        Dim locPoint As PointF = tmpLoc
        Dim tmp As Single = 0
        ' Runs noOfSegments + 1 times, giving the extra arc centred on ePoint that the constructor
        ' replaces with the corner arc.
        For i As Integer = 0 To noOfSegments
            sAngle = 180
            Dim arc As ArcDescriptor = Cloudseg(LnQuad, segmentHeight, locPoint, angle, i, sPoint, ePoint, Me.f, sAngle)
            tmp = tmp + segmentHeight
            If i = noOfSegments Then
                segmentHeight = LineLength - tmp
            End If
            sn.Add(arc)
        Next
        Return sn
    End Function
    ''' <summary>
    ''' Decides, from the first edge's position relative to cp and its quadrant, whether every arc
    ''' should start 180 degrees earlier, showing its other half. BOTTOM and RIGHT also depend on
    ''' whether the start point is above or below cp.
    ''' </summary>
    Function GetFlip(ByVal s As PointF, ByVal e As PointF, ByVal quad As quadant) As Boolean
        Select Case GetArcOrinetation(s, e)
            Case arc_orient.BOTTOM
                If (quad = quadant.q3 Or quad = quadant.q1) And s.Y > cp.Y Then
                    Return True
                ElseIf quad = quadant.q4 And s.Y < cp.Y Then
                    Return True
                Else
                    Return False
                End If
            Case arc_orient.LEFT
                If quad = quadant.q4 Or quad = quadant.q3 Then
                    Return False
                Else
                    Return True
                End If
            Case arc_orient.RIGHT
                If quad = quadant.q4 Or (quad = quadant.q3 And s.Y < cp.Y) Then
                    Return True
                Else
                    Return False
                End If
            Case arc_orient.TOP
                If quad = quadant.q4 Or quad = quadant.q2 Then
                    Return True
                Else
                    Return False
                End If
        End Select
    End Function
    ''' <summary>
    ''' Mirrors a quadrant top to bottom: q1 and q4 swap, and so do q2 and q3.
    ''' </summary>
    Function flipQuad(ByVal q As quadant) As quadant
        Select Case q
            Case quadant.q1
                Return quadant.q4
            Case quadant.q2
                Return quadant.q3
            Case quadant.q3
                Return quadant.q2
            Case quadant.q4
                Return quadant.q1
        End Select
    End Function
    ''' <summary>
    ''' Same classification as in celcCloud, except that a vertical edge toward larger Y matches no
    ''' branch and yields Nothing; callers must allow for that.
    ''' </summary>
    Function getQuadOfLine(ByVal sp As PointF, ByVal ep As PointF) As Object
        If sp.X >= ep.X And sp.Y >= ep.Y Then
            Return quadant.q1
        ElseIf sp.X < ep.X And sp.Y >= ep.Y Then
            Return quadant.q2
        ElseIf sp.X > ep.X And sp.Y < ep.Y Then
            Return quadant.q3
        ElseIf sp.X < ep.X And sp.Y < ep.Y Then
            Return quadant.q4
        End If
    End Function
    ''' <summary>
    ''' Points whose X equals cp.X match no branch and fall through to BOTTOM. Y below cp.Y counts
    ''' as top, as in GDI+ screen space.
    ''' </summary>
    Private Function GetArcOrinetation(ByVal sPt As PointF, ByVal ePt As PointF) As arc_orient
        If sPt.X < cp.X And ePt.X < cp.X Then
            Return arc_orient.LEFT
        ElseIf sPt.X > cp.X And ePt.X > cp.X Then
            Return arc_orient.RIGHT
        ElseIf sPt.X > cp.X And ePt.X < cp.X Then
            If sPt.Y < cp.Y And ePt.Y < cp.Y Then
                Return arc_orient.TOP
            Else
                Return arc_orient.BOTTOM
            End If
        ElseIf sPt.X < cp.X And ePt.X > cp.X Then
            If sPt.Y < cp.Y And ePt.Y < cp.Y Then
                Return arc_orient.TOP
            Else
                Return arc_orient.BOTTOM
            End If
        End If
        Return arc_orient.BOTTOM
    End Function

    ''' <summary>
    ''' Places arc SegNo by moving the base square 2h * SegNo along the edge, with the signs set by
    ''' the quadrant, and computes the start angle. The fixed 180 in sAngle becomes the sweep, so
    ''' every arc is a semicircle.
    ''' </summary>
    Function Cloudseg(ByVal quad As quadant, ByVal h As Single, ByVal s As PointF, ByVal angle As Single, ByVal SegNo As Integer, ByVal sPoint As PointF, ByVal ePoint As PointF, ByVal flip As Boolean, ByVal sAngle As Single) As ArcDescriptor
        Dim sweepAngle As Single
        Dim cxw, cyw As Single
        If quad = quadant.q1 Then
            cxw = s.X - h * (SegNo * 2) * Math.Cos(angle)
            cyw = s.Y - h * (SegNo * 2) * Math.Sin(angle)
            sweepAngle = Math.Abs(angle * RadToDeg)
        ElseIf quad = quadant.q2 Then
            cxw = s.X + h * (SegNo * 2) * Math.Cos(angle)
            cyw = s.Y - h * (SegNo * 2) * Math.Sin(angle)
            sweepAngle = Math.Abs(angle * RadToDeg - 180)
        ElseIf quad = quadant.q3 Then
            cxw = s.X - h * (SegNo * 2) * Math.Cos(angle)
            cyw = s.Y + h * (SegNo * 2) * Math.Sin(angle)
            sweepAngle = Math.Abs(angle * SegCloudGeometry.RadToDeg - 180)
        ElseIf quad = quadant.q4 Then
            cxw = s.X + h * (SegNo * 2) * Math.Cos(angle)
            cyw = s.Y + h * (SegNo * 2) * Math.Sin(angle)
            sweepAngle = Math.Abs(angle * SegCloudGeometry.RadToDeg)
        End If
        ' Edges heading toward smaller Y (q1, q2) turn half a circle. For a left-to-right
        ' horizontal edge, q2 gives 180, plus 180 gives 360, so the arc runs clockwise through the
        ' larger-Y side; a flip turns it to start at 180 instead.
        If getQuadOfLine(sPoint, ePoint) IsNot Nothing AndAlso (getQuadOfLine(sPoint, ePoint) = quadant.q1 Or getQuadOfLine(sPoint, ePoint) = quadant.q2) Then
            sweepAngle = sweepAngle + 180
        End If
        ' Vertical edges right of the centre turn back by half a circle.
        If sPoint.X = ePoint.X And GetArcOrinetation(sPoint, ePoint) = arc_orient.RIGHT Then
            sweepAngle = sweepAngle - 180
        End If
        If flip Then
            sweepAngle = sweepAngle - 180
        End If
        ' Side 2h, so the ellipse is a circle of radius h inside this square.
        Dim rectf As RectangleF = New RectangleF(cxw, cyw, h * 2, h * 2)
        Dim arc As New ArcDescriptor(rectf, sweepAngle, sAngle)
        Return arc
    End Function
    ''' <summary>
    ''' Length of the open polyline through the queued PointF values in queue order; fewer than two
    ''' points give 0.
    ''' </summary>
    Private Function GetLength(ByVal pq As Queue) As Single
        Dim ret As Single = 0
        Dim objPts() As Object
        ReDim objPts(0 To pq.Count)
        objPts = pq.ToArray
        If pq.Count < 2 Then
            Return 0
        End If
        For i As Integer = 1 To objPts.Length - 1
            ret = ret + Hypot(CType(objPts(i - 1), PointF), CType(objPts(i), PointF))
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Open polyline length in array order; the closing edge from last to first is not included.
    ''' </summary>
    Private Function GetLength(ByVal pq() As PointF) As Single
        Dim ret As Single = 0
        If pq.Length < 2 Then
            Return 0
        End If
        For i As Integer = 1 To pq.Length - 1
            ret = ret + Hypot(pq(i - 1), pq(i))
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Slope angle in degrees from 0 to 90; a vertical line divides by zero to infinity, and its
    ''' arctangent is 90.
    ''' </summary>
    Private Function SweepArc(ByVal sp As PointF, ByVal ep As PointF) As Single
        Dim v1 As Object = Math.Abs(sp.X - ep.X)
        Dim v2 As Object = Math.Abs(ep.Y - sp.Y)
        Return Math.Atan(v2 / v1) * SegCloudGeometry.RadToDeg
    End Function
    ''' <summary>
    ''' Distance of (p1, p2) from the origin; GetLeftBottomPoint uses it this way.
    ''' </summary>
    Public Shared Function Hypot(ByVal p1 As Single, ByVal p2 As Single) As Single
        Return Math.Sqrt(p1 ^ 2 + p2 ^ 2)
    End Function

    Public Shared Function Hypot(ByVal p1 As PointF, ByVal p2 As PointF) As Single
        Return Math.Sqrt(Math.Abs(p1.X - p2.X) ^ 2 + Math.Abs(p1.Y - p2.Y) ^ 2)
    End Function
    ''' <summary>
    ''' Other leg of a right triangle; an adj larger than hypot makes the root negative, and
    ''' Math.Sqrt gives NaN.
    ''' </summary>
    Private Function Opposite(ByVal adj As Single, ByVal hypot As Single) As Single
        Return Math.Sqrt(hypot ^ 2 - adj ^ 2)
    End Function
    ''' <summary>
    ''' Holds the filled-path model; when the build stops at the centre test or finds no arcs, this
    ''' is still the empty path made at the start of the constructor.
    ''' </summary>
    Public ReadOnly Property mGeometry() As NModel
        Get
            Return shape
        End Get
    End Property

    ''' <summary>
    ''' The local g is never assigned, so callers receive Nothing.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim g As Object
        Return g
    End Function
    ''' <summary>
    ''' Angle in degrees at Mid between the rays to First and Sec. For First (0,10), Mid (10,0), Sec
    ''' (20,10): a1 = atan(10/-10) = -45, a2 = atan(-10/-10) = 45, and the both-below branch gives
    ''' |180 + a1 - a2| = 90.
    ''' </summary>
    Public Function CalcAngle(ByVal First As PointF, ByVal Mid As PointF, ByVal Sec As PointF) As Double
        Dim a1 As Double
        Dim a2 As Double
        Dim ans As Double
        ' Rounding to one decimal and then CLng makes every coordinate a whole number, so
        ' near-equal points compare as equal.
        Dim Mx As Long = CLng(Math.Round(Mid.X, 1))
        Dim My As Long = CLng(Math.Round(Mid.Y, 1))
        Dim Fx As Long = CLng(Math.Round(First.X, 1))
        Dim Fy As Long = CLng(Math.Round(First.Y, 1))
        Dim Sx As Long = CLng(Math.Round(Sec.X, 1))
        Dim Sy As Long = CLng(Math.Round(Sec.Y, 1))

        ' Axis-aligned cases are decided directly: both points on the same side of a shared line
        ' give 0, opposite sides give 180, and one on each axis gives 90.
        If Fx - Mx = 0 And Sx - Mx = 0 And Sy - My >= 0 And Fy - My >= 0 Then
            ans = 0
        ElseIf Fx - Mx = 0 And Sx - Mx = 0 And Sy - My <= 0 And Fy - My <= 0 Then
            ans = 0
        ElseIf Fy - My = 0 And Sy - My = 0 And Sx - Mx >= 0 And Fx - Mx >= 0 Then
            ans = 0
        ElseIf Fy - My = 0 And Sy - My = 0 And Sx - Mx <= 0 And Fx - Mx <= 0 Then
            ans = 0
        ElseIf Mx - Fx = 0 And Mx - Sx = 0 Or My - Fy = 0 And My - Sy = 0 Then
            ans = 180
        ElseIf Mx - Fx = 0 And My - Sy = 0 Or Mx - Sx = 0 And My - Fy = 0 Then
            ans = 90
        Else


            ' a1 is the slope angle of Mid to First, with vertical rays set to plus or minus 90 to
            ' avoid dividing by zero.
            If Mx - Fx = 0 And Mx - Sx > 0 And My - Sy > 0 And Fy - My < 0 Then
                a1 = 90
            ElseIf Mx - Fx = 0 And Mx - Sx > 0 And My - Sy > 0 And Fy - My > 0 Then
                a1 = -90
            ElseIf Mx - Fx = 0 And Mx - Sx < 0 Then
                a1 = -90
            ElseIf Mx - Fx = 0 And Mx - Sx > 0 And My - Sy < 0 And Fy - My < 0 Then
                a1 = 90
            ElseIf Mx - Fx = 0 And Mx - Sx > 0 And My - Sy < 0 And Fy - My > 0 Then
                a1 = -90
            Else
                If (Fy - My) < 0 Then
                    a1 = Math.Atan((Fy - My) / (Fx - Mx)) * (180 / 3.14159)
                Else
                    a1 = Math.Atan((Fy - My) / (Fx - Mx)) * (180 / 3.14159)
                End If

            End If

            ' a2 is the slope angle of Mid to Sec, with the same vertical special cases.
            If Mx - Sx = 0 And Mx - Fx > 0 And My - Fy > 0 And Fy - My < 0 Then
                a2 = -90
            ElseIf Mx - Sx = 0 And Mx - Fx > 0 And My - Fy > 0 And Fy - My > 0 Then
                a2 = -90
            ElseIf Mx - Sx = 0 And Mx - Fx < 0 Then
                a2 = -90
            ElseIf Mx - Sx = 0 And Mx - Fx > 0 And My - Fy < 0 And Fy - My < 0 Then
                a2 = 90
            ElseIf Mx - Sx = 0 And Mx - Fx > 0 And My - Fy < 0 And Fy - My > 0 Then
                a2 = -90
            Else
                a2 = Math.Atan((My - Sy) / (Mx - Sx)) * (180 / 3.14159)
            End If

            ' Combines a1 and a2 according to the sides of Mid on which First and Sec lie, since
            ' each atan only gives an angle within -90 to 90.
            If Fx - Mx <= 0 And Sx - Mx < 0 Then
                ans = Math.Abs(a1 - a2)
            ElseIf Fx - Mx <= 0 And Sx - Mx = 0 And My - Sy > 0 Then
                ans = Math.Abs(a1 + a2)
            ElseIf Fx - Mx <= 0 And Sx - Mx = 0 And My - Sy < 0 Then
                ans = Math.Abs(a1 - a2)
            ElseIf Fx - Mx >= 0 And Sx - Mx >= 0 And (Fy - My >= 0 And Sy - My <= 0 Or Sy - My >= 0 And Fy - My <= 0) Then
                ans = Math.Abs(a1) + Math.Abs(a2)
            ElseIf Fx - Mx >= 0 And Sx - Mx >= 0 And Fy - My < 0 And Sy - My < 0 Then
                ans = Math.Abs(a1 - a2)
            ElseIf (Fx - Mx <= 0 And Sx - Mx >= 0 Or Fx - Mx >= 0 And Sx - Mx <= 0) And Fy - My <= 0 And Sy - My < 0 Then
                If Fx - Mx <= 0 Then
                    ans = Math.Abs(180 - a1 + a2)
                ElseIf Fx - Mx > 0 Then
                    ans = Math.Abs(180 + a1 - a2)
                End If
            ElseIf (Fx - Mx <= 0 And Sx - Mx >= 0 Or Fx - Mx >= 0 And Sx - Mx <= 0) And Fy - My > 0 And Sy - My > 0 Then
                If Fx - Mx <= 0 Then
                    ans = Math.Abs(180 + a1 - a2)
                ElseIf Fx - Mx > 0 Then
                    ans = Math.Abs(180 - a1 + a2)
                End If
            ElseIf Fx - Mx < 0 And Sx - Mx > 0 Then
                ' Points on opposite sides of Mid in X are folded back into 0 to 180.
                ans = Math.Abs(180 - a1 + a2)
                If ans > 180 Then
                    ans = 360 - ans
                End If
            ElseIf Fx - Mx > 0 And Sx - Mx < 0 Then
                ans = Math.Abs(180 - a1 + a2)
                If ans > 180 Then
                    ans = 360 - ans
                End If
            ElseIf Mx - Fx < 0 And Mx - Sx < 0 And My - Fy < 0 And My - Sy < 0 Then
                ans = Math.Abs(a1 - a2)
            End If
        End If

        Return ans
    End Function

End Class


''' <summary>
''' Nevron 2D shape whose geometry is a cloud's filled-path model, keeping the geometry object for
''' later access.
''' </summary>
<Serializable()> _
Class mySegCloud
    Inherits NShape2D
    Dim CldGeometry As SegCloudGeometry

    ''' <summary>
    ''' Leaves CldGeometry as Nothing, so CloudGeometry returns Nothing for shapes made this way.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Passes the geometry's model to NShape2D, so the geometry must have been built before the
    ''' shape; an invalid cloud gives its empty path.
    ''' </summary>
    Public Sub New(ByVal geometry As SegCloudGeometry)
        MyBase.New(geometry.mGeometry)
        CldGeometry = geometry
    End Sub


    Public ReadOnly Property CloudGeometry As SegCloudGeometry
        Get
            Return Me.CldGeometry
        End Get
    End Property

End Class
