Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace TORTERIO.TORTERIOAcadConn

    Public NotInheritable Class TORTERIOCurveSegmented

        ''' <summary>The vertices of C in order, a closed curve ending with its first vertex again. Arc segments of
        ''' a Polyline (bulge) are split so no chord is farther than ChordHeight from its arc; other curves give their
        ''' stretch points. Points within Tolerance of the previous one are dropped. Nothing when C is Nothing or, for
        ''' a polyline with arcs, ChordHeight is not positive.</summary>
        Public Shared Function CurveToPoints_SegArcsOnly(C As Curve, ChordHeight As Double, Tolerance As Double) As Point3dCollection
            If C Is Nothing Then Return Nothing
            Dim pts As New Point3dCollection()
            Dim pl As Polyline = TryCast(C, Polyline)
            If pl IsNot Nothing Then
                Dim n As Integer = pl.NumberOfVertices
                If n = 0 Then Return pts
                Dim segments As Integer = If(pl.Closed, n, n - 1)
                AddPoint(pts, pl.GetPoint3dAt(0), Tolerance)
                For i As Integer = 0 To segments - 1
                    Dim p1 As Point3d = pl.GetPoint3dAt(i)
                    Dim p2 As Point3d = pl.GetPoint3dAt((i + 1) Mod n)
                    Dim bulge As Double = pl.GetBulgeAt(i)
                    If bulge <> 0 Then
                        If ChordHeight <= 0 Then Return Nothing
                        For Each p As Point3d In ArcPoints(p1, p2, bulge, ChordHeight)
                            AddPoint(pts, p, Tolerance)
                        Next
                    End If
                    AddPoint(pts, p2, Tolerance)
                Next
            Else
                Dim sp As New Point3dCollection()
                C.GetStretchPoints(sp)
                For Each p As Point3d In sp
                    AddPoint(pts, p, Tolerance)
                Next
                If C.Closed AndAlso sp.Count > 1 Then pts.Add(sp(0))
            End If
            Return pts
        End Function

        Private Shared Sub AddPoint(pts As Point3dCollection, p As Point3d, Tolerance As Double)
            If pts.Count > 0 AndAlso pts(pts.Count - 1).DistanceTo(p) <= Tolerance Then Return
            pts.Add(p)
        End Sub

        ''' <summary>The inner points of the arc from p1 to p2 with the bulge (tan of a quarter of the included
        ''' angle, positive = counter-clockwise), at the height of p1.</summary>
        Private Shared Function ArcPoints(p1 As Point3d, p2 As Point3d, bulge As Double, ChordHeight As Double) As List(Of Point3d)
            Dim result As New List(Of Point3d)
            Dim dx As Double = p2.X - p1.X, dy As Double = p2.Y - p1.Y
            Dim chord As Double = Math.Sqrt(dx * dx + dy * dy)
            If chord = 0 Then Return result
            Dim angle As Double = 4 * Math.Atan(bulge)
            Dim k As Double = (1 - bulge * bulge) / (4 * bulge)
            Dim cx As Double = (p1.X + p2.X) / 2 - dy * k
            Dim cy As Double = (p1.Y + p2.Y) / 2 + dx * k
            Dim r As Double = Math.Sqrt((p1.X - cx) ^ 2 + (p1.Y - cy) ^ 2)
            Dim maxStep As Double = 2 * Math.Acos(Math.Max(-1, 1 - ChordHeight / r))
            Dim count As Integer = CInt(Math.Ceiling(Math.Abs(angle) / maxStep - 0.000000001))
            Dim start As Double = Math.Atan2(p1.Y - cy, p1.X - cx)
            For i As Integer = 1 To count - 1
                Dim a As Double = start + angle * i / count
                result.Add(New Point3d(cx + r * Math.Cos(a), cy + r * Math.Sin(a), p1.Z))
            Next
            Return result
        End Function

    End Class

End Namespace
