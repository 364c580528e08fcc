' Plain stand-in for the host: the triangulated irregular network behind a Civil TIN surface. Not Autodesk's code.
' The surface keeps its source data: the points added, breaklines and boundaries (their geometry copied when they
' were added). The triangles are the Delaunay triangulation (Bowyer-Watson) of the points the minimum-elevation
' filter lets through together with the vertices of the standard breaklines (their own heights), then with the
' vertices of the proximity breaklines (heights from that surface), built again whenever the data or the filter
' changed. Boundaries then decide which triangles are kept, by the plan position of each triangle's centroid: with
' outer boundaries only triangles inside one of them, void and invisible (hide) boundaries drop the triangles inside
' them. A boundary added as a non-destructive breakline first joins the triangulation with its vertices and its
' crossings with the triangle edges (heights from the surface), again until no crossing is new, so the triangles end
' at the boundary; without that flag whole triangles are kept or dropped. Heights are linear within each triangle.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace StandIn

    Friend Class Tin
        Private Const Eps As Double = 0.000000001
        Friend ReadOnly Points As New List(Of Point3d)
        Friend ReadOnly Breaklines As New List(Of AeccSurfaceBreakline)
        Friend ReadOnly Boundaries As New List(Of AeccSurfaceBoundary)
        Friend ReadOnly Definition As New AeccTinSurfaceDefinitionProperties
        Private pTriangles As List(Of Point3d())
        Private pBuiltFilter As Double

        ''' <summary>Adds the points of a flat x,y,z array.</summary>
        Friend Sub AddPoints(xyz As Double())
            If xyz Is Nothing OrElse xyz.Length = 0 OrElse xyz.Length Mod 3 <> 0 Then Throw New ArgumentException("Points must be x,y,z triples")
            For i As Integer = 0 To xyz.Length - 3 Step 3
                Points.Add(New Point3d(xyz(i), xyz(i + 1), xyz(i + 2)))
            Next
            Invalidate()
        End Sub

        Friend Sub Invalidate()
            pTriangles = Nothing
        End Sub

        ''' <summary>Moves all data by the vector (boundaries in plan).</summary>
        Friend Sub Shift(v As Vector3d)
            For i As Integer = 0 To Points.Count - 1
                Points(i) += v
            Next
            For Each b As AeccSurfaceBreakline In Breaklines
                b.Chains = b.Chains.Select(Function(c) c.Select(Function(p) p + v).ToList()).ToList()
            Next
            For Each b As AeccSurfaceBoundary In Boundaries
                b.Ring = b.Ring.Select(Function(p) p + New Vector3d(v.X, v.Y, 0)).ToList()
            Next
            Invalidate()
        End Sub

        ''' <summary>Takes over the data and definition of another surface.</summary>
        Friend Sub CopyFrom(other As Tin)
            Points.AddRange(other.Points)
            Breaklines.AddRange(other.Breaklines.Select(Function(b) New AeccSurfaceBreakline With {.pDescription = b.pDescription, .Proximity = b.Proximity, .Chains = b.Chains}))
            Boundaries.AddRange(other.Boundaries.Select(Function(b) New AeccSurfaceBoundary With {.pName = b.pName, .pType = b.pType, .NonDestructive = b.NonDestructive, .Ring = b.Ring}))
            Definition.AllowCrossingBreaklines = other.Definition.AllowCrossingBreaklines
            Definition.ElevationToUse = other.Definition.ElevationToUse
            Definition.ExcludeElevationsLessThan = other.Definition.ExcludeElevationsLessThan
            Definition.LowerElevation = other.Definition.LowerElevation
            Invalidate()
        End Sub

        Private ReadOnly Property Filter As Double
            Get
                Return If(Definition.ExcludeElevationsLessThan, Definition.LowerElevation, Double.NegativeInfinity)
            End Get
        End Property

        Private Function Vertices(proximity As Boolean) As IEnumerable(Of Point3d)
            Return Breaklines.Where(Function(b) b.Proximity = proximity).SelectMany(Function(b) b.Chains).SelectMany(Function(c) c)
        End Function

        Friend Sub Build()
            pBuiltFilter = Filter
            Dim pts As List(Of Point3d) = Points.Concat(Vertices(False)).Where(Function(p) p.Z >= pBuiltFilter).ToList()
            Dim tris As List(Of Point3d()) = Triangulate(pts)
            Dim prox As New List(Of Point3d)
            For Each p As Point3d In Vertices(True)
                Dim z As Double
                If HeightAt(tris, p.X, p.Y, z) Then prox.Add(New Point3d(p.X, p.Y, z))
            Next
            If prox.Count > 0 Then
                pts.AddRange(prox)
                tris = Triangulate(pts)
            End If
            Dim rings As List(Of List(Of Point3d)) = Boundaries.Where(Function(b) b.NonDestructive).Select(Function(b) b.Ring).ToList()
            For pass As Integer = 1 To 20
                Dim known As New HashSet(Of Tuple(Of Double, Double))(pts.Select(AddressOf Key))
                Dim extra As List(Of Point3d) = rings.SelectMany(Function(r) Enumerable.Range(0, r.Count).SelectMany(
                    Function(i) SampleOn(tris, r(i).X, r(i).Y, r((i + 1) Mod r.Count).X, r((i + 1) Mod r.Count).Y))).Where(Function(p) known.Add(Key(p))).ToList()
                If extra.Count = 0 Then Exit For
                pts.AddRange(extra)
                tris = Triangulate(pts)
            Next
            pTriangles = tris.Where(Function(t) Kept((t(0).X + t(1).X + t(2).X) / 3, (t(0).Y + t(1).Y + t(2).Y) / 3)).ToList()
        End Sub

        ''' <summary>Whether the boundaries keep a triangle with its centroid at x,y.</summary>
        Private Function Kept(x As Double, y As Double) As Boolean
            Dim outer As List(Of AeccSurfaceBoundary) = Boundaries.Where(Function(b) b.pType = AeccBoundaryType.aeccNotOverridden).ToList()
            If outer.Count > 0 AndAlso Not outer.Any(Function(b) Inside(b.Ring, x, y)) Then Return False
            Return Not Boundaries.Any(Function(b) b.pType <> AeccBoundaryType.aeccNotOverridden AndAlso Inside(b.Ring, x, y))
        End Function

        Private Shared Function Inside(ring As List(Of Point3d), x As Double, y As Double) As Boolean
            Dim res As Boolean = False
            Dim j As Integer = ring.Count - 1
            For i As Integer = 0 To ring.Count - 1
                If (ring(i).Y > y) <> (ring(j).Y > y) AndAlso x < (ring(j).X - ring(i).X) * (y - ring(i).Y) / (ring(j).Y - ring(i).Y) + ring(i).X Then res = Not res
                j = i
            Next
            Return res
        End Function

        ''' <summary>The points along a curve: its vertices, arcs divided so no chord lies farther than midOrdinate from them.</summary>
        Friend Shared Function CurvePoints(c As Curve, midOrdinate As Double) As List(Of Point3d)
            Dim segs As List(Of CurveSeg) = c.Segs()
            If segs.Count = 0 Then Return c.Vertices()
            Dim pts As New List(Of Point3d)
            For Each g As CurveSeg In segs
                Dim n As Integer = 1
                If g.IsArc Then
                    Dim stepAngle As Double = If(midOrdinate > 0, 2 * Math.Acos(Math.Max(-1, 1 - midOrdinate / g.Radius)), Math.PI / 36)
                    n = Math.Max(1, CInt(Math.Ceiling(Math.Abs(g.Sweep) / stepAngle - Eps)))
                End If
                For k As Integer = 0 To n - 1
                    pts.Add(g.PointAt(k / n))
                Next
            Next
            If Not c.Closed Then pts.Add(segs.Last().B)
            Return pts
        End Function

        ''' <summary>The triangles, counter-clockwise, up to date with the data and the filter.</summary>
        Friend ReadOnly Property Triangles As List(Of Point3d())
            Get
                If pTriangles Is Nothing OrElse pBuiltFilter <> Filter Then Build()
                Return pTriangles
            End Get
        End Property

        ''' <summary>x1,y1,z1,x2,y2,z2,x3,y3,z3 per triangle.</summary>
        Friend Function OutputTriangles() As Double()
            Return Triangles.SelectMany(Function(t) t.SelectMany(Function(p) {p.X, p.Y, p.Z})).ToArray()
        End Function

        ''' <summary>The height at x,y from the triangle that holds it (edges included); False outside the surface.</summary>
        Friend Function ElevationAt(x As Double, y As Double, ByRef z As Double) As Boolean
            Return HeightAt(Triangles, x, y, z)
        End Function

        Private Shared Function HeightAt(tris As List(Of Point3d()), x As Double, y As Double, ByRef z As Double) As Boolean
            For Each t As Point3d() In tris
                Dim area As Double = Cross(t(0), t(1), t(2).X, t(2).Y)
                Dim w0 As Double = Cross(t(1), t(2), x, y) / area
                Dim w1 As Double = Cross(t(2), t(0), x, y) / area
                Dim w2 As Double = 1 - w0 - w1
                If w0 >= -Eps AndAlso w1 >= -Eps AndAlso w2 >= -Eps Then
                    z = w0 * t(0).Z + w1 * t(1).Z + w2 * t(2).Z
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' x,y,z triples along the segment, ordered from its start: its ends and every point where it meets a
        ''' triangle edge, as far as they lie on the surface.
        ''' </summary>
        Friend Function Sample(sx As Double, sy As Double, ex As Double, ey As Double) As Double()
            Return SampleOn(Triangles, sx, sy, ex, ey).SelectMany(Function(p) {p.X, p.Y, p.Z}).ToArray()
        End Function

        Private Shared Function SampleOn(tris As List(Of Point3d()), sx As Double, sy As Double, ex As Double, ey As Double) As List(Of Point3d)
            Dim dx As Double = ex - sx, dy As Double = ey - sy
            Dim us As New List(Of Double) From {0, 1}
            For Each t As Point3d() In tris
                For k As Integer = 0 To 2
                    Dim a As Point3d = t(k), b As Point3d = t((k + 1) Mod 3)
                    Dim bx As Double = b.X - a.X, by As Double = b.Y - a.Y
                    Dim denom As Double = dx * by - dy * bx
                    Dim ax As Double = a.X - sx, ay As Double = a.Y - sy
                    If Math.Abs(denom) <= Eps * Math.Sqrt((dx * dx + dy * dy) * (bx * bx + by * by)) Then
                        If Math.Abs(ax * dy - ay * dx) <= Eps * (dx * dx + dy * dy) AndAlso dx * dx + dy * dy > 0 Then
                            us.Add((ax * dx + ay * dy) / (dx * dx + dy * dy))
                            us.Add(((b.X - sx) * dx + (b.Y - sy) * dy) / (dx * dx + dy * dy))
                        End If
                    Else
                        Dim u As Double = (ax * by - ay * bx) / denom
                        Dim v As Double = (ax * dy - ay * dx) / denom
                        If v >= -Eps AndAlso v <= 1 + Eps Then us.Add(u)
                    End If
                Next
            Next
            Dim result As New List(Of Point3d)
            Dim last As Double = Double.NegativeInfinity
            For Each u As Double In us.Where(Function(x) x >= -Eps AndAlso x <= 1 + Eps).Select(Function(x) Math.Min(1, Math.Max(0, x))).OrderBy(Function(x) x)
                Dim x As Double = sx + u * dx, y As Double = sy + u * dy, z As Double
                If u - last > Eps AndAlso HeightAt(tris, x, y, z) Then
                    result.Add(New Point3d(x, y, z))
                    last = u
                End If
            Next
            Return result
        End Function

        ''' <summary>Twice the signed area of a, b, (x, y): positive when counter-clockwise.</summary>
        Private Shared Function Cross(a As Point3d, b As Point3d, x As Double, y As Double) As Double
            Return (b.X - a.X) * (y - a.Y) - (b.Y - a.Y) * (x - a.X)
        End Function

        ''' <summary>True when d lies strictly inside the circle through the counter-clockwise a, b, c.</summary>
        Private Shared Function InCircle(a As Point3d, b As Point3d, c As Point3d, d As Point3d) As Boolean
            Dim adx As Double = a.X - d.X, ady As Double = a.Y - d.Y
            Dim bdx As Double = b.X - d.X, bdy As Double = b.Y - d.Y
            Dim cdx As Double = c.X - d.X, cdy As Double = c.Y - d.Y
            Return (adx * adx + ady * ady) * (bdx * cdy - cdx * bdy) -
                   (bdx * bdx + bdy * bdy) * (adx * cdy - cdx * ady) +
                   (cdx * cdx + cdy * cdy) * (adx * bdy - bdx * ady) > 0
        End Function

        ''' <summary>Plan position rounded to 6 decimals: points with the same key are one vertex.</summary>
        Private Shared Function Key(p As Point3d) As Tuple(Of Double, Double)
            Return Tuple.Create(Math.Round(p.X, 6), Math.Round(p.Y, 6))
        End Function

        ''' <summary>Bowyer-Watson: points with the same x,y count once (the first); fewer than three give none.</summary>
        Private Shared Function Triangulate(pts As List(Of Point3d)) As List(Of Point3d())
            Dim seen As New HashSet(Of Tuple(Of Double, Double))
            Dim v As List(Of Point3d) = pts.Where(Function(p) seen.Add(Key(p))).ToList()
            Dim n As Integer = v.Count
            If n < 3 Then Return New List(Of Point3d())
            Dim minX As Double = v.Min(Function(p) p.X), maxX As Double = v.Max(Function(p) p.X)
            Dim minY As Double = v.Min(Function(p) p.Y), maxY As Double = v.Max(Function(p) p.Y)
            Dim d As Double = Math.Max(Math.Max(maxX - minX, maxY - minY), 1) * 100
            Dim cx As Double = (minX + maxX) / 2, cy As Double = (minY + maxY) / 2
            v.Add(New Point3d(cx - 2 * d, cy - d, 0))
            v.Add(New Point3d(cx + 2 * d, cy - d, 0))
            v.Add(New Point3d(cx, cy + 2 * d, 0))
            Dim tris As New List(Of Integer()) From {New Integer() {n, n + 1, n + 2}}
            For i As Integer = 0 To n - 1
                Dim p As Point3d = v(i)
                Dim bad As List(Of Integer()) = tris.Where(Function(t) InCircle(v(t(0)), v(t(1)), v(t(2)), p)).ToList()
                Dim rim As New List(Of Integer())
                For Each t As Integer() In bad
                    For k As Integer = 0 To 2
                        Dim a As Integer = t(k), b As Integer = t((k + 1) Mod 3)
                        If Not bad.Any(Function(o) o IsNot t AndAlso Enumerable.Range(0, 3).Any(Function(j) o(j) = b AndAlso o((j + 1) Mod 3) = a)) Then rim.Add({a, b})
                    Next
                Next
                tris.RemoveAll(Function(t) bad.Contains(t))
                tris.AddRange(rim.Select(Function(e) New Integer() {e(0), e(1), i}))
            Next
            Return tris.Where(Function(t) t.All(Function(k) k < n)).
                        Select(Function(t) t.Select(Function(k) v(k)).ToArray()).
                        Where(Function(t) Cross(t(0), t(1), t(2).X, t(2).Y) > Eps).ToList()
        End Function
    End Class

End Namespace
