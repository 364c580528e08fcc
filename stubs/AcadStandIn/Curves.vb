' Plain stand-in for the AutoCAD host (Autodesk.AutoCAD.DatabaseServices curves and other entities): not
' Autodesk's code. A curve is a chain of vertices; the segment after vertex i is straight or, with a bulge, a
' circular arc in a horizontal plane (bulge = tan(sweep / 4), positive = counter-clockwise). Vertex i lies at
' parameter i; a Line runs from parameter 0 to its length. Offsets, intersections and areas are computed in
' plan (XY); a positive offset lies to the right of the direction of travel.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
    End Enum

    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    Public Structure Extents3d
        Private pMin, pMax As Point3d
        Public Sub New(min As Point3d, max As Point3d)
            pMin = min
            pMax = max
        End Sub
        Public ReadOnly Property MinPoint As Point3d
            Get
                Return pMin
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Point3d
            Get
                Return pMax
            End Get
        End Property
        Public Sub AddPoint(p As Point3d)
            pMin = New Point3d(Math.Min(pMin.X, p.X), Math.Min(pMin.Y, p.Y), Math.Min(pMin.Z, p.Z))
            pMax = New Point3d(Math.Max(pMax.X, p.X), Math.Max(pMax.Y, p.Y), Math.Max(pMax.Z, p.Z))
        End Sub
        Public Sub AddExtents(e As Extents3d)
            AddPoint(e.MinPoint)
            AddPoint(e.MaxPoint)
        End Sub
        Friend Shared Function FromPoints(points As IEnumerable(Of Point3d)) As Extents3d
            If Not points.Any() Then Throw New Runtime.Exception("eInvalidExtents")
            Dim e As New Extents3d(points.First(), points.First())
            For Each p As Point3d In points
                e.AddPoint(p)
            Next
            Return e
        End Function
    End Structure

    ''' <summary>One segment of a curve: straight from A to B, or an arc when Bulge is not 0.</summary>
    Friend Class CurveSeg
        Friend Const Eps As Double = 0.000000001
        Friend ReadOnly A, B, Center As Point3d
        Friend ReadOnly Bulge, Radius, StartAngle, Sweep As Double

        Friend Sub New(a As Point3d, b As Point3d, bulge As Double)
            Me.A = a
            Me.B = b
            Dim c As Double = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
            If Math.Abs(bulge) < 0.000000000001 OrElse c < 0.000000000001 Then Return
            Me.Bulge = bulge
            Sweep = 4 * Math.Atan(bulge)
            Radius = c / (2 * Math.Abs(Math.Sin(Sweep / 2)))
            Dim h As Double = c / 2 / Math.Tan(Sweep / 2)
            Dim ux As Double = (b.X - a.X) / c, uy As Double = (b.Y - a.Y) / c
            Center = New Point3d((a.X + b.X) / 2 - uy * h, (a.Y + b.Y) / 2 + ux * h, a.Z)
            StartAngle = Math.Atan2(a.Y - Center.Y, a.X - Center.X)
        End Sub

        Friend ReadOnly Property IsArc As Boolean
            Get
                Return Bulge <> 0
            End Get
        End Property
        Friend ReadOnly Property Length As Double
            Get
                Return If(IsArc, Radius * Math.Abs(Sweep), A.DistanceTo(B))
            End Get
        End Property
        ''' <summary>The point at fraction t (0 = A, 1 = B); outside 0..1 it lies on the extension.</summary>
        Friend Function PointAt(t As Double) As Point3d
            If Not IsArc Then Return A + (B - A) * t
            If t = 0 Then Return A
            If t = 1 Then Return B
            Dim ang As Double = StartAngle + Sweep * t
            Return New Point3d(Center.X + Radius * Math.Cos(ang), Center.Y + Radius * Math.Sin(ang), A.Z)
        End Function
        ''' <summary>The fraction of an arc at a plan angle, in [0, 2pi/|sweep|).</summary>
        Friend Function AngleT(angle As Double) As Double
            Dim d As Double = (angle - StartAngle) * Math.Sign(Sweep)
            d -= 2 * Math.PI * Math.Floor(d / (2 * Math.PI))
            If d > 2 * Math.PI - Eps Then d -= 2 * Math.PI
            Return d / Math.Abs(Sweep)
        End Function
        Friend Function AngleTOf(p As Point3d) As Double
            Return AngleT(Math.Atan2(p.Y - Center.Y, p.X - Center.X))
        End Function
        ''' <summary>ext: 1 = extended before A, 2 = beyond B; an extended arc is its whole circle.</summary>
        Friend Function InRange(t As Double, ext As Integer) As Boolean
            If IsArc AndAlso ext <> 0 Then Return True
            Return (t >= -Eps OrElse (ext And 1) <> 0) AndAlso (t <= 1 + Eps OrElse (ext And 2) <> 0)
        End Function

        Friend Shared Function Flatten(v As Vector3d, direction As Vector3d) As Vector3d
            If direction.IsZeroLength() Then Return v
            Dim u As Vector3d = direction.GetNormal()
            Return v - u * v.DotProduct(u)
        End Function

        ''' <summary>Fraction of the point nearest to p, distances measured across direction (zero vector: in 3D).</summary>
        Friend Function ClosestT(p As Point3d, direction As Vector3d, ext As Integer) As Double
            Dim t As Double
            If Not IsArc Then
                Dim d As Vector3d = Flatten(B - A, direction)
                Dim l2 As Double = d.DotProduct(d)
                t = If(l2 < 0.000000000000000001, 0, Flatten(p - A, direction).DotProduct(d) / l2)
            ElseIf direction.IsZeroLength() OrElse (Math.Abs(direction.X) < Eps AndAlso Math.Abs(direction.Y) < Eps) Then
                If Math.Abs(p.X - Center.X) < Eps AndAlso Math.Abs(p.Y - Center.Y) < Eps Then Return 0
                t = AngleTOf(p)
                If ext <> 0 Then Return t
                If t > 1 Then t = If(Flatten(PointAt(0) - p, direction).Length < Flatten(PointAt(1) - p, direction).Length, 0, 1)
                Return t
            Else
                Dim f As Func(Of Double, Double) = Function(x) Flatten(PointAt(x) - p, direction).Length
                Dim best As Integer = 0
                For k As Integer = 1 To 64
                    If f(k / 64) < f(best / 64) Then best = k
                Next
                Dim lo As Double = Math.Max(0, (best - 1) / 64), hi As Double = Math.Min(1, (best + 1) / 64)
                For k As Integer = 1 To 80
                    Dim m1 As Double = lo + (hi - lo) / 3, m2 As Double = hi - (hi - lo) / 3
                    If f(m1) < f(m2) Then hi = m2 Else lo = m1
                Next
                Return (lo + hi) / 2
            End If
            If t < 0 AndAlso (ext And 1) = 0 Then t = 0
            If t > 1 AndAlso (ext And 2) = 0 Then t = 1
            Return t
        End Function

        ''' <summary>Plan intersections with another segment, as fractions on this one.</summary>
        Friend Function IntersectXY(o As CurveSeg, ext As Integer, oExt As Integer) As List(Of Double)
            Dim pairs As New List(Of Double())
            If Not IsArc AndAlso Not o.IsArc Then
                Dim dx1 As Double = B.X - A.X, dy1 As Double = B.Y - A.Y, dx2 As Double = o.B.X - o.A.X, dy2 As Double = o.B.Y - o.A.Y
                Dim den As Double = dx1 * dy2 - dy1 * dx2
                If Math.Abs(den) > 0.000000000001 * Math.Sqrt((dx1 * dx1 + dy1 * dy1) * (dx2 * dx2 + dy2 * dy2)) Then
                    Dim wx As Double = o.A.X - A.X, wy As Double = o.A.Y - A.Y
                    pairs.Add({(wx * dy2 - wy * dx2) / den, (wx * dy1 - wy * dx1) / den})
                End If
            ElseIf IsArc AndAlso o.IsArc Then
                Dim dx As Double = o.Center.X - Center.X, dy As Double = o.Center.Y - Center.Y
                Dim d As Double = Math.Sqrt(dx * dx + dy * dy)
                If d > Eps AndAlso d <= Radius + o.Radius + Eps AndAlso d >= Math.Abs(Radius - o.Radius) - Eps Then
                    Dim m As Double = (Radius * Radius - o.Radius * o.Radius + d * d) / (2 * d)
                    Dim h As Double = Math.Sqrt(Math.Max(0, Radius * Radius - m * m))
                    For Each s As Integer In If(h < Eps, {1}, {1, -1})
                        Dim p As New Point3d(Center.X + (m * dx - s * h * dy) / d, Center.Y + (m * dy + s * h * dx) / d, 0)
                        pairs.Add({AngleTOf(p), o.AngleTOf(p)})
                    Next
                End If
            Else
                Dim ln As CurveSeg = If(IsArc, o, Me), arc As CurveSeg = If(IsArc, Me, o)
                Dim dx As Double = ln.B.X - ln.A.X, dy As Double = ln.B.Y - ln.A.Y
                Dim fx As Double = ln.A.X - arc.Center.X, fy As Double = ln.A.Y - arc.Center.Y
                Dim qa As Double = dx * dx + dy * dy, qb As Double = 2 * (fx * dx + fy * dy), qc As Double = fx * fx + fy * fy - arc.Radius ^ 2
                Dim disc As Double = qb * qb - 4 * qa * qc
                If qa > 0 AndAlso disc >= -Eps * qa Then
                    Dim r As Double = Math.Sqrt(Math.Max(0, disc))
                    For Each s As Double In If(r < Eps, {-qb / (2 * qa)}, {(-qb - r) / (2 * qa), (-qb + r) / (2 * qa)})
                        Dim tArc As Double = arc.AngleTOf(ln.PointAt(s))
                        pairs.Add(If(IsArc, {tArc, s}, {s, tArc}))
                    Next
                End If
            End If
            Return pairs.Where(Function(q) InRange(q(0), ext) AndAlso o.InRange(q(1), oExt)).Select(Function(q) q(0)).ToList()
        End Function

        ''' <summary>Extreme points of an arc (plan quadrants inside its sweep) plus its ends.</summary>
        Friend Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim pts As New List(Of Point3d) From {A, B}
            If IsArc Then
                For q As Integer = 0 To 3
                    Dim t As Double = AngleT(q * Math.PI / 2)
                    If t <= 1 Then pts.Add(PointAt(t))
                Next
            End If
            Return pts
        End Function
    End Class

    ''' <summary>A curve as vertices and bulges; the derived classes keep their own data.</summary>
    Public MustInherit Class Curve
        Inherits Entity

        Friend MustOverride Function Vertices() As List(Of Point3d)
        Friend Overridable Function BulgeAt(index As Integer) As Double
            Return 0
        End Function
        Friend Overridable ReadOnly Property IsClosedShape As Boolean
            Get
                Return False
            End Get
        End Property
        Friend Overridable ReadOnly Property ParamIsLength As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>A new curve of the same kind through the given vertices.</summary>
        Friend MustOverride Function Create(pts As List(Of Point3d), bulges As List(Of Double), closed As Boolean) As Curve

        Friend Function Segs() As List(Of CurveSeg)
            Dim v As List(Of Point3d) = Vertices()
            Dim n As Integer = If(IsClosedShape AndAlso v.Count > 1, v.Count, v.Count - 1)
            Dim res As New List(Of CurveSeg)
            For i As Integer = 0 To n - 1
                res.Add(New CurveSeg(v(i), v((i + 1) Mod v.Count), BulgeAt(i)))
            Next
            Return res
        End Function
        Friend ReadOnly Property TotalLength As Double
            Get
                Return Segs().Sum(Function(s) s.Length)
            End Get
        End Property

        Public ReadOnly Property Closed As Boolean
            Get
                Return IsClosedShape
            End Get
        End Property
        Public ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property EndParam As Double
            Get
                Return If(ParamIsLength, TotalLength, Segs().Count)
            End Get
        End Property
        Public Overridable Property StartPoint As Point3d
            Get
                Dim v As List(Of Point3d) = Vertices()
                If v.Count = 0 Then Throw New Runtime.Exception("eDegenerateGeometry")
                Return v(0)
            End Get
            Set(value As Point3d)
                Throw New Runtime.Exception("eNotApplicable")
            End Set
        End Property
        Public Overridable Property EndPoint As Point3d
            Get
                Dim v As List(Of Point3d) = Vertices()
                If v.Count = 0 Then Throw New Runtime.Exception("eDegenerateGeometry")
                Return If(IsClosedShape, v(0), v(v.Count - 1))
            End Get
            Set(value As Point3d)
                Throw New Runtime.Exception("eNotApplicable")
            End Set
        End Property

        ''' <summary>Plan area enclosed by the curve (an open curve is closed by a chord); always positive.</summary>
        Public Overridable ReadOnly Property Area As Double
            Get
                Dim s As List(Of CurveSeg) = Segs()
                If s.Count = 0 Then Return 0
                Dim a As Double = 0
                For Each g As CurveSeg In s
                    a += (g.A.X * g.B.Y - g.B.X * g.A.Y) / 2
                    If g.IsArc Then a += Math.Sign(g.Sweep) * g.Radius ^ 2 / 2 * (Math.Abs(g.Sweep) - Math.Sin(Math.Abs(g.Sweep)))
                Next
                If Not IsClosedShape Then a += (s.Last().B.X * s(0).A.Y - s(0).A.X * s.Last().B.Y) / 2
                Return Math.Abs(a)
            End Get
        End Property

        ''' <summary>Segment index and fraction of a parameter.</summary>
        Private Function Locate(s As List(Of CurveSeg), param As Double, ByRef t As Double) As Integer
            If s.Count = 0 Then Throw New Runtime.Exception("eDegenerateGeometry")
            If ParamIsLength Then
                Dim l As Double = s(0).Length
                If param < -CurveSeg.Eps OrElse param > l + CurveSeg.Eps Then Throw New Runtime.Exception("eInvalidInput")
                t = If(l = 0, 0, Math.Min(1, Math.Max(0, param / l)))
                Return 0
            End If
            If param < -CurveSeg.Eps OrElse param > s.Count + CurveSeg.Eps Then Throw New Runtime.Exception("eInvalidInput")
            Dim i As Integer = Math.Max(0, Math.Min(CInt(Math.Floor(param)), s.Count - 1))
            t = Math.Min(1, Math.Max(0, param - i))
            Return i
        End Function
        Private Function ParamOf(s As List(Of CurveSeg), i As Integer, t As Double) As Double
            Return If(ParamIsLength, t * s(0).Length, i + t)
        End Function
        Private Function DistOf(s As List(Of CurveSeg), i As Integer, t As Double) As Double
            Return s.Take(i).Sum(Function(g) g.Length) + s(i).Length * t
        End Function

        ''' <summary>The nearest point (distances across direction); extend lengthens the ends of an open curve.</summary>
        Private Function Nearest(p As Point3d, direction As Vector3d, extend As Boolean, ByRef index As Integer, ByRef t As Double) As Point3d
            Dim s As List(Of CurveSeg) = Segs()
            If s.Count = 0 Then
                Dim v As List(Of Point3d) = Vertices()
                If v.Count = 0 Then Throw New Runtime.Exception("eDegenerateGeometry")
                Return v(0)
            End If
            Dim best As Double = Double.MaxValue, res As Point3d
            For i As Integer = 0 To s.Count - 1
                Dim ext As Integer = 0
                If extend AndAlso Not IsClosedShape Then
                    If i = 0 Then ext = ext Or 1
                    If i = s.Count - 1 Then ext = ext Or 2
                End If
                Dim ti As Double = s(i).ClosestT(p, direction, ext)
                Dim q As Point3d = s(i).PointAt(ti)
                Dim d As Double = CurveSeg.Flatten(q - p, direction).Length
                If d < best - CurveSeg.Eps Then
                    best = d
                    res = q
                    index = i
                    t = ti
                End If
            Next
            Return res
        End Function

        Public Function GetPointAtParameter(value As Double) As Point3d
            Dim s As List(Of CurveSeg) = Segs()
            Dim t As Double
            Dim i As Integer = Locate(s, value, t)
            Return s(i).PointAt(t)
        End Function
        Public Function GetParameterAtPoint(point As Point3d) As Double
            Dim i As Integer, t As Double
            If Nearest(point, New Vector3d(), False, i, t).DistanceTo(point) > 0.000001 Then Throw New Runtime.Exception("eInvalidInput")
            Return ParamOf(Segs(), i, t)
        End Function
        Public Function GetDistanceAtParameter(value As Double) As Double
            Dim s As List(Of CurveSeg) = Segs()
            Dim t As Double
            Dim i As Integer = Locate(s, value, t)
            Return DistOf(s, i, t)
        End Function
        Public Function GetParameterAtDistance(dist As Double) As Double
            Dim s As List(Of CurveSeg) = Segs()
            If s.Count = 0 OrElse dist < -CurveSeg.Eps OrElse dist > s.Sum(Function(g) g.Length) + CurveSeg.Eps Then Throw New Runtime.Exception("eInvalidInput")
            For i As Integer = 0 To s.Count - 1
                If dist <= s(i).Length OrElse i = s.Count - 1 Then Return ParamOf(s, i, If(s(i).Length = 0, 0, Math.Min(1, Math.Max(0, dist / s(i).Length))))
                dist -= s(i).Length
            Next
            Return 0
        End Function
        Public Function GetDistAtPoint(point As Point3d) As Double
            Return GetDistanceAtParameter(GetParameterAtPoint(point))
        End Function
        Public Function GetPointAtDist(value As Double) As Point3d
            Return GetPointAtParameter(GetParameterAtDistance(value))
        End Function
        Public Function GetClosestPointTo(givenPoint As Point3d, extend As Boolean) As Point3d
            Return Nearest(givenPoint, New Vector3d(), extend, 0, 0)
        End Function
        ''' <summary>The curve point whose projection along direction is nearest to the given point's.</summary>
        Public Function GetClosestPointTo(givenPoint As Point3d, direction As Vector3d, extend As Boolean) As Point3d
            If direction.IsZeroLength() Then Throw New Runtime.Exception("eInvalidInput")
            Return Nearest(givenPoint, direction, extend, 0, 0)
        End Function

        ''' <summary>Appends the part of the curve from parameter pa to pb (pa &lt;= pb) as vertices and bulges.</summary>
        Private Sub AppendRange(s As List(Of CurveSeg), pa As Double, pb As Double, pts As List(Of Point3d), bulges As List(Of Double))
            Dim ta, tb As Double
            Dim ia As Integer = Locate(s, pa, ta), ib As Integer = Locate(s, pb, tb)
            If tb = 0 AndAlso ib > ia Then
                ib -= 1
                tb = 1
            End If
            If pts.Count = 0 Then pts.Add(s(ia).PointAt(ta))
            For i As Integer = ia To ib
                Dim t0 As Double = If(i = ia, ta, 0), t1 As Double = If(i = ib, tb, 1)
                If t1 - t0 > 0.000000000001 Then
                    bulges.Add(If(s(i).IsArc, Math.Tan(s(i).Sweep * (t1 - t0) / 4), 0))
                    pts.Add(s(i).PointAt(t1))
                End If
            Next
        End Sub

        ''' <summary>Pieces between the given points (taken at their nearest curve position), in curve order.</summary>
        Public Function GetSplitCurves(points As Point3dCollection) As DBObjectCollection
            Dim s As List(Of CurveSeg) = Segs()
            Dim ps As New List(Of Double)
            For Each p As Point3d In points
                Dim i As Integer, t As Double
                Nearest(p, New Vector3d(), False, i, t)
                ps.Add(ParamOf(s, i, t))
            Next
            Dim e As Double = EndParam
            ps = ps.OrderBy(Function(x) x).ToList()
            Dim cuts As New List(Of Double)
            For Each p As Double In ps
                If (cuts.Count = 0 OrElse p - cuts.Last() > CurveSeg.Eps) AndAlso (IsClosedShape OrElse (p > CurveSeg.Eps AndAlso p < e - CurveSeg.Eps)) Then cuts.Add(p)
            Next
            If IsClosedShape AndAlso cuts.Count > 1 AndAlso e - cuts.Last() + cuts(0) < CurveSeg.Eps Then cuts.RemoveAt(cuts.Count - 1)
            Dim res As New DBObjectCollection()
            If Not IsClosedShape Then
                cuts.Insert(0, 0)
                cuts.Add(e)
            End If
            For k As Integer = 0 To cuts.Count - If(IsClosedShape, 1, 2)
                Dim pts As New List(Of Point3d), bulges As New List(Of Double)
                If k + 1 < cuts.Count Then
                    AppendRange(s, cuts(k), cuts(k + 1), pts, bulges)
                Else
                    AppendRange(s, cuts(k), e, pts, bulges)
                    AppendRange(s, 0, cuts(0), pts, bulges)
                End If
                res.Add(Create(pts, bulges, False).WithPropertiesOf(Me))
            Next
            Return res
        End Function

        ''' <summary>
        ''' The offset curve at plan distance offsetDist (positive: to the right of the direction), corners mitred. A
        ''' closed curve of straight segments offset so far that a side turns back gives none.
        ''' </summary>
        Public Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim v As List(Of Point3d) = Vertices()
            If v.Any(Function(p) Math.Abs(p.Z - v(0).Z) > 0.000001) Then Throw New Runtime.Exception("eNotApplicable")
            Dim res As New DBObjectCollection()
            Dim s As List(Of CurveSeg) = Segs().Where(Function(g) g.Length > CurveSeg.Eps).ToList()
            Dim off As New List(Of CurveSeg)
            For Each g As CurveSeg In s
                If g.IsArc Then
                    Dim r As Double = g.Radius + If(g.Sweep > 0, offsetDist, -offsetDist)
                    If r <= CurveSeg.Eps Then Continue For
                    Dim f As Double = r / g.Radius
                    off.Add(New CurveSeg(g.Center + (g.A - g.Center) * f, g.Center + (g.B - g.Center) * f, g.Bulge))
                Else
                    Dim u As Vector3d = (g.B - g.A).GetNormal()
                    Dim n As New Vector3d(u.Y * offsetDist, -u.X * offsetDist, 0)
                    off.Add(New CurveSeg(g.A + n, g.B + n, 0))
                End If
            Next
            If off.Count = 0 Then Return res
            Dim closed As Boolean = IsClosedShape AndAlso off.Count > 1
            Dim pts As New List(Of Point3d), bulges As New List(Of Double)
            Dim first As List(Of Point3d) = If(closed, Corner(off.Last(), off(0)), New List(Of Point3d) From {off(0).A})
            pts.Add(first.Last())
            For k As Integer = 0 To off.Count - 1
                bulges.Add(off(k).Bulge)
                If k < off.Count - 1 Then
                    Dim j As List(Of Point3d) = Corner(off(k), off(k + 1))
                    pts.Add(j(0))
                    If j.Count > 1 Then
                        bulges.Add(0)
                        pts.Add(j(1))
                    End If
                ElseIf Not closed Then
                    pts.Add(off(k).B)
                ElseIf first.Count > 1 Then
                    pts.Add(first(0))
                    bulges.Add(0)
                End If
            Next
            Dim m As Integer = pts.Count
            If closed AndAlso m = s.Count AndAlso s.All(Function(g) Not g.IsArc) AndAlso
               Enumerable.Range(0, m).Any(Function(k) (pts((k + 1) Mod m) - pts(k)).DotProduct(s(k).B - s(k).A) <= 0) Then Return res
            res.Add(Create(pts, bulges, closed).WithPropertiesOf(Me))
            Return res
        End Function
        ''' <summary>The corner between two offset segments: the mitre point of two lines, else their ends.</summary>
        Private Shared Function Corner(a As CurveSeg, b As CurveSeg) As List(Of Point3d)
            If a.B.IsEqualTo(b.A, New Tolerance(CurveSeg.Eps, 0.0000001)) Then Return New List(Of Point3d) From {a.B}
            If Not a.IsArc AndAlso Not b.IsArc Then
                Dim ts As List(Of Double) = a.IntersectXY(b, 3, 3)
                If ts.Count = 1 Then Return New List(Of Point3d) From {a.PointAt(ts(0))}
            End If
            Return New List(Of Point3d) From {a.B, b.A}
        End Function

        ''' <summary>The curve projected along direction onto the plane.</summary>
        Public Function GetProjectedCurve(plane As Plane, direction As Vector3d) As Curve
            Dim v As List(Of Point3d) = Vertices()
            Dim n As Integer = If(IsClosedShape, v.Count, v.Count - 1)
            Dim bulges As New List(Of Double)
            For i As Integer = 0 To n - 1
                bulges.Add(BulgeAt(i))
            Next
            If bulges.Any(Function(b) b <> 0) AndAlso Not plane.Normal.IsParallelTo(Vector3d.ZAxis) Then Throw New Runtime.Exception("eNotApplicable")
            Return Create(v.Select(Function(p) plane.ProjectAlong(p, direction)).ToList(), bulges, IsClosedShape).WithPropertiesOf(Me)
        End Function

        ''' <summary>Plan intersections with another curve, as points on this curve.</summary>
        Friend Function IntersectPoints(other As Curve, mode As Intersect) As List(Of Point3d)
            Dim res As New List(Of Point3d)
            Dim s As List(Of CurveSeg) = Segs(), o As List(Of CurveSeg) = other.Segs()
            For i As Integer = 0 To s.Count - 1
                Dim ext As Integer = ExtFlags(i, s.Count, (mode And Intersect.ExtendThis) <> 0)
                For j As Integer = 0 To o.Count - 1
                    For Each t As Double In s(i).IntersectXY(o(j), ext, other.ExtFlags(j, o.Count, (mode And Intersect.ExtendArgument) <> 0))
                        Dim p As Point3d = s(i).PointAt(t)
                        If Not res.Any(Function(q) q.IsEqualTo(p, New Tolerance(CurveSeg.Eps, 0.0000001))) Then res.Add(p)
                    Next
                Next
            Next
            Return res
        End Function
        Private Function ExtFlags(i As Integer, count As Integer, extend As Boolean) As Integer
            If Not extend OrElse IsClosedShape Then Return 0
            Return If(i = 0, 1, 0) Or If(i = count - 1, 2, 0)
        End Function

        Friend Function WithPropertiesOf(source As Entity) As Curve
            Layer = source.Layer
            ColorIndex = source.ColorIndex
            Return Me
        End Function

        Public Overrides Sub GetStretchPoints(points As Point3dCollection)
            For Each p As Point3d In Vertices()
                points.Add(p)
            Next
        End Sub
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim s As List(Of CurveSeg) = Segs()
                If s.Count = 0 Then Return Extents3d.FromPoints(Vertices())
                Return Extents3d.FromPoints(s.SelectMany(Function(g) g.ExtentPoints()))
            End Get
        End Property
    End Class

    <RXClassName("AcDbLine", "LINE")>
    Public Class Line
        Inherits Curve
        Private pStart, pEnd As Point3d
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            pStart = pointer1
            pEnd = pointer2
        End Sub
        Public Overrides Property StartPoint As Point3d
            Get
                Return pStart
            End Get
            Set(value As Point3d)
                pStart = value
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return pEnd
            End Get
            Set(value As Point3d)
                pEnd = value
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return pStart.DistanceTo(pEnd)
            End Get
        End Property
        Public ReadOnly Property Delta As Vector3d
            Get
                Return pEnd - pStart
            End Get
        End Property
        Public ReadOnly Property Angle As Double
            Get
                Dim a As Double = Math.Atan2(pEnd.Y - pStart.Y, pEnd.X - pStart.X)
                Return If(a < 0, a + 2 * Math.PI, a)
            End Get
        End Property
        Friend Overrides Function Vertices() As List(Of Point3d)
            Return New List(Of Point3d) From {pStart, pEnd}
        End Function
        Friend Overrides ReadOnly Property ParamIsLength As Boolean
            Get
                Return True
            End Get
        End Property
        Friend Overrides Function Create(pts As List(Of Point3d), bulges As List(Of Double), closed As Boolean) As Curve
            Return New Line(pts(0), pts(pts.Count - 1))
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            pStart = pStart.TransformBy(m)
            pEnd = pEnd.TransformBy(m)
        End Sub
    End Class

    ''' <summary>A lightweight polyline (LWPOLYLINE): 2D vertices with bulges at one elevation.</summary>
    <RXClassName("AcDbPolyline", "LWPOLYLINE")>
    Public Class Polyline
        Inherits Curve
        Private Class Vertex
            Friend Pt As Point2d
            Friend Bulge, StartWidth, EndWidth As Double
        End Class
        Private ReadOnly pVertices As New List(Of Vertex)
        Private pClosed As Boolean
        Public Property Elevation As Double
        Public Sub New()
        End Sub
        Public Sub New(vertices As Integer)
        End Sub
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return pVertices.Count
            End Get
        End Property
        Public Shadows Property Closed As Boolean
            Get
                Return pClosed
            End Get
            Set(value As Boolean)
                pClosed = value
            End Set
        End Property
        ''' <summary>
        ''' This stub always gives the Z axis, and the property cannot be set, unlike AutoCAD, where
        ''' a polyline can lie in any plane and its Normal is settable.
        ''' </summary>
        Public ReadOnly Property Normal As Vector3d
            Get
                Return Vector3d.ZAxis
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return TotalLength
            End Get
        End Property
        Private Function At(index As Integer) As Vertex
            If index < 0 OrElse index >= pVertices.Count Then Throw New Runtime.Exception("eInvalidIndex")
            Return pVertices(index)
        End Function
        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            If index < 0 OrElse index > pVertices.Count Then Throw New Runtime.Exception("eInvalidIndex")
            pVertices.Insert(index, New Vertex With {.Pt = pt, .Bulge = bulge, .StartWidth = startWidth, .EndWidth = endWidth})
        End Sub
        Public Sub RemoveVertexAt(index As Integer)
            pVertices.Remove(At(index))
        End Sub
        Public Function GetPoint2dAt(index As Integer) As Point2d
            Return At(index).Pt
        End Function
        Public Function GetPoint3dAt(index As Integer) As Point3d
            Dim p As Point2d = At(index).Pt
            Return New Point3d(p.X, p.Y, Elevation)
        End Function
        Public Sub SetPointAt(index As Integer, pt As Point2d)
            At(index).Pt = pt
        End Sub
        Public Function GetBulgeAt(index As Integer) As Double
            Return At(index).Bulge
        End Function
        Public Sub SetBulgeAt(index As Integer, bulge As Double)
            At(index).Bulge = bulge
        End Sub
        Public Function GetStartWidthAt(index As Integer) As Double
            Return At(index).StartWidth
        End Function
        Public Function GetEndWidthAt(index As Integer) As Double
            Return At(index).EndWidth
        End Function
        Public Overrides Property StartPoint As Point3d
            Get
                Return MyBase.StartPoint
            End Get
            Set(value As Point3d)
                At(0).Pt = New Point2d(value.X, value.Y)
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return MyBase.EndPoint
            End Get
            Set(value As Point3d)
                At(If(pClosed, 0, pVertices.Count - 1)).Pt = New Point2d(value.X, value.Y)
            End Set
        End Property
        Friend Overrides Function Vertices() As List(Of Point3d)
            Return pVertices.Select(Function(v) New Point3d(v.Pt.X, v.Pt.Y, Elevation)).ToList()
        End Function
        Friend Overrides Function BulgeAt(index As Integer) As Double
            Return pVertices(index).Bulge
        End Function
        Friend Overrides ReadOnly Property IsClosedShape As Boolean
            Get
                Return pClosed
            End Get
        End Property
        ''' <summary>A polyline, or a 3D polyline when the straight vertices do not share one height.</summary>
        Friend Overrides Function Create(pts As List(Of Point3d), bulges As List(Of Double), closed As Boolean) As Curve
            If pts.Count = 0 Then Return New Polyline()
            If pts.Any(Function(p) Math.Abs(p.Z - pts(0).Z) > 0.000001) Then Return New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(pts.ToArray()), closed)
            Dim pl As New Polyline() With {.Elevation = pts(0).Z, .Closed = closed}
            For i As Integer = 0 To pts.Count - 1
                pl.AddVertexAt(i, New Point2d(pts(i).X, pts(i).Y), If(i < bulges.Count, bulges(i), 0), 0, 0)
            Next
            Return pl
        End Function
        ''' <summary>Keeps the polyline horizontal: matrices that tilt it throw; a mirror reverses the bulges.</summary>
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim pts As List(Of Point3d) = Vertices().Select(Function(p) p.TransformBy(m)).ToList()
            ' AutoCAD instead turns the polyline's normal with a tilting matrix; this stub keeps
            ' every polyline in a horizontal plane, so it refuses such a matrix.
            If pts.Any(Function(p) Math.Abs(p.Z - pts(0).Z) > 0.000001) Then Throw New Runtime.Exception("eNotApplicable")
            Dim mirror As Boolean = Vector3d.XAxis.TransformBy(m).CrossProduct(Vector3d.YAxis.TransformBy(m)).Z < 0
            For i As Integer = 0 To pts.Count - 1
                pVertices(i).Pt = New Point2d(pts(i).X, pts(i).Y)
                If mirror Then pVertices(i).Bulge = -pVertices(i).Bulge
            Next
            Elevation = If(pts.Count > 0, pts(0).Z, New Point3d(0, 0, Elevation).TransformBy(m).Z)
        End Sub
    End Class

    <RXClassName("AcDb3dPolyline", "POLYLINE")>
    Public Class Polyline3d
        Inherits Curve
        Private ReadOnly pPoints As New List(Of Point3d)
        Private pClosed As Boolean
        Public ReadOnly Property PolyType As Poly3dType
        Public Sub New()
        End Sub
        Public Sub New(polyType As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            Me.PolyType = polyType
            For Each p As Point3d In vertices
                pPoints.Add(p)
            Next
            pClosed = closed
        End Sub
        Public Shadows Property Closed As Boolean
            Get
                Return pClosed
            End Get
            Set(value As Boolean)
                pClosed = value
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return TotalLength
            End Get
        End Property
        Public Overrides Property StartPoint As Point3d
            Get
                Return MyBase.StartPoint
            End Get
            Set(value As Point3d)
                If pPoints.Count = 0 Then Throw New Runtime.Exception("eDegenerateGeometry")
                pPoints(0) = value
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return MyBase.EndPoint
            End Get
            Set(value As Point3d)
                If pPoints.Count = 0 Then Throw New Runtime.Exception("eDegenerateGeometry")
                pPoints(If(pClosed, 0, pPoints.Count - 1)) = value
            End Set
        End Property
        Friend Overrides Function Vertices() As List(Of Point3d)
            Return pPoints.ToList()
        End Function
        Friend Overrides ReadOnly Property IsClosedShape As Boolean
            Get
                Return pClosed
            End Get
        End Property
        Friend Overrides Function Create(pts As List(Of Point3d), bulges As List(Of Double), closed As Boolean) As Curve
            Return New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(pts.ToArray()), closed)
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            For i As Integer = 0 To pPoints.Count - 1
                pPoints(i) = pPoints(i).TransformBy(m)
            Next
        End Sub
    End Class

    <RXClassName("AcDbFace", "3DFACE")>
    Public Class Face
        Inherits Entity
        Private ReadOnly pCorners(3) As Point3d
        Private ReadOnly pEdges() As Boolean = {True, True, True, True}
        Public Sub New()
        End Sub
        Public Sub New(pointer0 As Point3d, pointer1 As Point3d, pointer2 As Point3d, edge0visibility As Boolean, edge1visibility As Boolean, edge2visibility As Boolean, edge3visibility As Boolean)
            Me.New(pointer0, pointer1, pointer2, pointer2, edge0visibility, edge1visibility, edge2visibility, edge3visibility)
        End Sub
        Public Sub New(pointer0 As Point3d, pointer1 As Point3d, pointer2 As Point3d, pointer3 As Point3d, edge0visibility As Boolean, edge1visibility As Boolean, edge2visibility As Boolean, edge3visibility As Boolean)
            pCorners = {pointer0, pointer1, pointer2, pointer3}
            pEdges = {edge0visibility, edge1visibility, edge2visibility, edge3visibility}
        End Sub
        Public Function GetVertexAt(index As Short) As Point3d
            If index < 0 OrElse index > 3 Then Throw New Runtime.Exception("eInvalidIndex")
            Return pCorners(index)
        End Function
        Public Sub SetVertexAt(index As Short, value As Point3d)
            If index < 0 OrElse index > 3 Then Throw New Runtime.Exception("eInvalidIndex")
            pCorners(index) = value
        End Sub
        Public Function IsEdgeVisibleAt(index As Short) As Boolean
            Return pEdges(index)
        End Function
        Public Overrides Sub GetStretchPoints(points As Point3dCollection)
            For i As Integer = 0 To 3
                If i < 3 OrElse Not pCorners(3).IsEqualTo(pCorners(2)) Then points.Add(pCorners(i))
            Next
        End Sub
        Public Overrides Sub TransformBy(m As Matrix3d)
            For i As Integer = 0 To 3
                pCorners(i) = pCorners(i).TransformBy(m)
            Next
        End Sub
    End Class

    ''' <summary>An insert of a block (INSERT); Name is the name of its block table record.</summary>
    <RXClassName("AcDbBlockReference", "INSERT")>
    Public Class BlockReference
        Inherits Entity
        Public Property Position As Point3d
        Public Property Rotation As Double
        Public ReadOnly Property BlockTableRecord As ObjectId
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position
            Me.BlockTableRecord = blockTableRecord
        End Sub
        Public ReadOnly Property Name As String
            Get
                Dim r = TryCast(BlockTableRecord.Obj, Global.Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                Return If(r Is Nothing, "", r.Name)
            End Get
        End Property
        Public Overrides Sub GetStretchPoints(points As Point3dCollection)
            points.Add(Position)
        End Sub
        ''' <summary>
        ''' In this stub only the insertion point and rotation follow the matrix, so any scaling in
        ''' it is dropped, whereas AutoCAD also changes the reference's scale factors.
        ''' </summary>
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim x As Vector3d = New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0).TransformBy(m)
            Position = Position.TransformBy(m)
            Rotation = Math.Atan2(x.Y, x.X)
        End Sub
    End Class

    Public Class IntegerCollection
        Implements IEnumerable
        Private ReadOnly pItems As New List(Of Integer)
        Public Function Add(value As Integer) As Integer
            pItems.Add(value)
            Return pItems.Count - 1
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return pItems.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Integer
            Get
                Return pItems(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pItems.GetEnumerator()
        End Function
    End Class

    ''' <summary>A region bounded by loops (closed plan polygons; arcs are divided into 5-degree chords).</summary>
    <RXClassName("AcDbMPolygon", "MPOLYGON")>
    Public Class MPolygon
        Inherits Entity
        Private ReadOnly pLoops As New List(Of List(Of Point3d))
        Public Sub AppendLoopFromBoundary(curve As Curve, excludeCrossing As Boolean, tolerance As Double)
            Dim pts As New List(Of Point3d)
            For Each g As CurveSeg In curve.Segs()
                ' This stub stores each arc as chords of at most 5 degrees, unlike AutoCAD, whose
                ' MPolygon loops keep arcs as bulged vertices.
                Dim n As Integer = If(g.IsArc, Math.Max(1, CInt(Math.Ceiling(Math.Abs(g.Sweep) / (Math.PI / 36)))), 1)
                For k As Integer = 0 To n - 1
                    pts.Add(g.PointAt(k / n))
                Next
            Next
            If Not curve.Closed AndAlso pts.Count > 0 Then pts.Add(curve.EndPoint)
            If pts.Count < 3 Then Throw New Runtime.Exception("eInvalidInput")
            pLoops.Add(pts)
        End Sub
        Public ReadOnly Property NumMPolygonLoops As Integer
            Get
                Return pLoops.Count
            End Get
        End Property
        ''' <summary>The loops around the plan point when it lies inside an odd number of loops, else none.</summary>
        Public Function IsPointInsideMPolygon(pt As Point3d, tolerance As Double) As IntegerCollection
            Dim around As New List(Of Integer)
            For i As Integer = 0 To pLoops.Count - 1
                If Inside(pLoops(i), pt) Then around.Add(i)
            Next
            Dim res As New IntegerCollection()
            If around.Count Mod 2 = 1 Then around.ForEach(Sub(i) res.Add(i))
            Return res
        End Function
        Private Shared Function Inside(poly As List(Of Point3d), p As Point3d) As Boolean
            Dim res As Boolean = False
            Dim j As Integer = poly.Count - 1
            For i As Integer = 0 To poly.Count - 1
                If (poly(i).Y > p.Y) <> (poly(j).Y > p.Y) AndAlso
                   p.X < (poly(j).X - poly(i).X) * (p.Y - poly(i).Y) / (poly(j).Y - poly(i).Y) + poly(i).X Then res = Not res
                j = i
            Next
            Return res
        End Function
        Public Overrides Sub GetStretchPoints(points As Point3dCollection)
            For Each p As Point3d In pLoops.SelectMany(Function(l) l)
                points.Add(p)
            Next
        End Sub
        Public Overrides Sub TransformBy(m As Matrix3d)
            For Each l As List(Of Point3d) In pLoops
                For i As Integer = 0 To l.Count - 1
                    l(i) = l(i).TransformBy(m)
                Next
            Next
        End Sub
    End Class

End Namespace
