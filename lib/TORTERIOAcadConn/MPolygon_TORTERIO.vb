Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace TORTERIO.TORTERIOAcadConn

    ''' <summary>A plan region: an outline with islands, each kept as its vertex list (arcs segmented).</summary>
    Public Class MPolygon_TORTERIO

        ''' <summary>
        ''' Arc points stay within 0.001 drawing units of the true arc; the tolerance 0 passed
        ''' beside it drops only exact repeats.
        ''' </summary>
        Private Const SegmentChordHeight As Double = 0.001

        Public ReadOnly Property Outline As Point3dCollection
        Public ReadOnly Property Islands As New List(Of Point3dCollection)

        Public Sub New(Outline As Curve, Islands As DBObjectCollection)
            ' A null outline curve gives an empty ring, for which isInside2D always returns False.
            Me.Outline = If(TORTERIOCurveSegmented.CurveToPoints_SegArcsOnly(Outline, SegmentChordHeight, 0), New Point3dCollection())
            If Islands Is Nothing Then Return
            For Each o As DBObject In Islands
                Dim pts As Point3dCollection = TORTERIOCurveSegmented.CurveToPoints_SegArcsOnly(TryCast(o, Curve), SegmentChordHeight, 0)
                ' Islands that are no curve or give no points are skipped, so Islands can be
                ' shorter than the collection passed in.
                If pts IsNot Nothing AndAlso pts.Count > 0 Then Me.Islands.Add(pts)
            Next
        End Sub

        ''' <summary>True when P lies in XY inside the outline and outside every island; a point within Tolerance
        ''' of an outline or island edge counts as inside the region.</summary>
        Public Function isInside2D(P As Point3d, Tolerance As Double) As Boolean
            ' Boundary points are tested first, since ray casting alone may put them on either
            ' side.
            If Not (OnEdge(Outline, P, Tolerance) OrElse Contains(Outline, P)) Then Return False
            Return Islands.All(Function(i) OnEdge(i, P, Tolerance) OrElse Not Contains(i, P))
        End Function

        Private Shared Function Contains(Ring As Point3dCollection, P As Point3d) As Boolean
            Dim inside As Boolean = False
            Dim n As Integer = Ring.Count
            If n < 3 Then Return False
            Dim j As Integer = n - 1
            For i As Integer = 0 To n - 1
                Dim a As Point3d = Ring(i), b As Point3d = Ring(j)
                ' Ray casting: P toggles inside at each edge crossing a ray toward +X. Edges not
                ' straddling P.Y are skipped, so b.Y - a.Y is never zero. Square
                ' (0,0),(10,0),(10,10),(0,10), P (5,5): only the edge at X=10 lies right of P, one
                ' toggle, True.
                If (a.Y > P.Y) <> (b.Y > P.Y) AndAlso P.X < (b.X - a.X) * (P.Y - a.Y) / (b.Y - a.Y) + a.X Then inside = Not inside
                j = i
            Next
            Return inside
        End Function

        Private Shared Function OnEdge(Ring As Point3dCollection, P As Point3d, Tolerance As Double) As Boolean
            Dim n As Integer = Ring.Count
            For i As Integer = 0 To n - 1
                ' Mod n joins the last vertex back to the first; an empty ring returns False.
                If SegmentDistance(Ring(i), Ring((i + 1) Mod n), P) <= Tolerance Then Return True
            Next
            Return False
        End Function

        Private Shared Function SegmentDistance(a As Point3d, b As Point3d, P As Point3d) As Double
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim len2 As Double = dx * dx + dy * dy
            ' t is P's projection onto the segment clamped to 0..1; a=(0,0), b=(10,0), P=(15,3)
            ' gives t 1.5 clamped to 1 and distance from (10,0) of 5.83.
            Dim t As Double = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((P.X - a.X) * dx + (P.Y - a.Y) * dy) / len2)))
            Dim ex As Double = a.X + t * dx - P.X, ey As Double = a.Y + t * dy - P.Y
            Return Math.Sqrt(ex * ex + ey * ey)
        End Function

    End Class

    Public NotInheritable Class TORTERIOAcMPolygon

        ''' <summary>True when P lies in XY inside the MPolygon (within Tolerance).</summary>
        Public Shared Function isPointInside(MP As MPolygon, P As Point3d, Tolerance As Double) As Boolean
            Return MP.IsPointInsideMPolygon(P, Tolerance).Count > 0
        End Function

    End Class

End Namespace
