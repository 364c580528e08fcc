' Plain stand-in for Civil 3D's .NET objects (Autodesk.Civil.DatabaseServices): not Autodesk's code. An alignment
' is a plan curve through its entities (tangents, and arcs from polylines); its stations run along it from its
' start. A profile view maps drawing coordinates to station and elevation from its origin (its alignment's starting
' station at Origin.X, elevation LowestElevation at Origin.Y) and its vertical exaggeration.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices.Styles

Namespace Autodesk.Civil.DatabaseServices

    ''' <summary>The drawing object of an alignment: its entities in order, each running on from the end of the one before.</summary>
    Public Class Alignment
        Inherits Curve
        Friend ReadOnly Entities As New List(Of StandIn.AlignmentEntity)
        Public Overrides ReadOnly Property ObjectClass As RXClass
            Get
                Return New RXClass("AeccDbAlignment", "AECC_ALIGNMENT")
            End Get
        End Property
        Friend Overrides Function Vertices() As List(Of Point3d)
            Dim v As New List(Of Point3d)
            If Entities.Count > 0 Then v.Add(Entities(0).StartPoint)
            v.AddRange(Entities.Select(Function(e) e.EndPoint))
            Return v
        End Function
        Friend Overrides Function BulgeAt(index As Integer) As Double
            Return Entities(index).Bulge
        End Function
        Friend Overrides Function Create(pts As List(Of Point3d), bulges As List(Of Double), closed As Boolean) As Curve
            Return New Polyline().Create(pts, bulges, closed)
        End Function
        ''' <summary>The point at a distance along the alignment and the unit direction of travel there.</summary>
        Friend Function PointAt(dist As Double, ByRef direction As Vector3d) As Point3d
            Dim s As List(Of CurveSeg) = Segs()
            If s.Count = 0 OrElse dist < -CurveSeg.Eps OrElse dist > TotalLength + CurveSeg.Eps Then Throw New System.Runtime.InteropServices.COMException("Station outside the alignment")
            Dim i As Integer = 0
            Do While i < s.Count - 1 AndAlso dist > s(i).Length
                dist -= s(i).Length
                i += 1
            Loop
            Dim g As CurveSeg = s(i)
            Dim t As Double = If(g.Length = 0, 0, Math.Max(0, Math.Min(1, dist / g.Length)))
            If g.IsArc Then
                Dim ang As Double = g.StartAngle + g.Sweep * t
                direction = New Vector3d(-Math.Sin(ang) * Math.Sign(g.Sweep), Math.Cos(ang) * Math.Sign(g.Sweep), 0)
            Else
                direction = If(g.Length = 0, Vector3d.XAxis, (g.B - g.A).GetNormal())
            End If
            Return g.PointAt(t)
        End Function
        ''' <summary>Distance along the alignment of the plan point nearest to p, and p's offset from it (positive: right).</summary>
        Friend Function DistanceAndOffset(p As Point3d, ByRef offset As Double) As Double
            Dim flat As New Point3d(p.X, p.Y, 0)
            Dim q As Point3d = GetClosestPointTo(flat, False)
            Dim dist As Double = GetDistAtPoint(q)
            Dim dir As Vector3d
            PointAt(dist, dir)
            offset = (flat - q).DotProduct(New Vector3d(dir.Y, -dir.X, 0))
            Return dist
        End Function
    End Class

    <RXClassName("AeccDbGraphProfile", "AECC_PROFILE_VIEW")>
    Public Class ProfileView
        Inherits Entity
        Friend Origin As Point3d
        Friend LowestElevation As Double
        Friend VerticalScale As Double = 1
        Public Property Name As String = ""
        ''' <summary>The starting station of the view's alignment.</summary>
        Friend ReadOnly Property StartStation As Double
            Get
                Return CType(pComView, Autodesk.AECC.Interop.Land.IAeccProfileView).Alignment.StartingStation
            End Get
        End Property
        Public Sub FindStationAndElevationAtXY(x As Double, y As Double, ByRef station As Double, ByRef elevation As Double)
            station = StartStation + (x - Origin.X)
            elevation = LowestElevation + (y - Origin.Y) / VerticalScale
        End Sub
        Public Sub FindXYAtStationAndElevation(station As Double, elevation As Double, ByRef x As Double, ByRef y As Double)
            x = Origin.X + (station - StartStation)
            y = Origin.Y + (elevation - LowestElevation) * VerticalScale
        End Sub
        Public Overrides Sub GetStretchPoints(points As Point3dCollection)
            points.Add(Origin)
        End Sub
    End Class

End Namespace

Namespace StandIn

    ''' <summary>One entity of an alignment: a tangent, or an arc when Bulge is not 0 (as in a polyline).</summary>
    Friend Class AlignmentEntity
        Friend Id As Integer
        Friend StartPoint, EndPoint As Point3d
        Friend Bulge As Double
    End Class

    ''' <summary>
    ''' An entry of a label or band style set: for an alignment label style set Kind is Major or Minor, StyleName a
    ''' station label style and Value its increment; for a profile or section view band style set Kind is the band
    ''' style's class (ProfileDataBandStyle, SectionDataBandStyle, ...), StyleName the band style and Value the gap; for a
    ''' section label style set Kind is the label style's class (MajorOffsetLabelStyle), StyleName the label style.
    ''' </summary>
    Friend Class StyleSetEntry
        Friend Kind, StyleName As String
        Friend Value As Double
        Friend Function Copy() As StyleSetEntry
            Return New StyleSetEntry With {.Kind = Kind, .StyleName = StyleName, .Value = Value}
        End Function
    End Class

    Friend Module CivilStyleArgs
        ''' <summary>The entries of a label or band style set; Nothing for other styles.</summary>
        Friend Function EntriesOf(style As StyleBase) As List(Of StyleSetEntry)
            Dim com As Object = style.AcadObject
            If TypeOf com Is Autodesk.AECC.Interop.Land.IAeccAlignmentLabelStyleSet Then Return CType(com, Autodesk.AECC.Interop.Land.IAeccAlignmentLabelStyleSet).Entries
            If TypeOf com Is Autodesk.AECC.Interop.Land.IAeccProfileViewBandStyleSet Then Return CType(com, Autodesk.AECC.Interop.Land.IAeccProfileViewBandStyleSet).Entries
            If TypeOf com Is Autodesk.AECC.Interop.Land.IAeccSectionViewBandStyleSet Then Return CType(com, Autodesk.AECC.Interop.Land.IAeccSectionViewBandStyleSet).Entries
            If TypeOf com Is Autodesk.AECC.Interop.Land.IAeccSectionLabelStyleSet Then Return CType(com, Autodesk.AECC.Interop.Land.IAeccSectionLabelStyleSet).Entries
            Return Nothing
        End Function
        ''' <summary>The drawing's style of the managed class with this name (any case), or Nothing.</summary>
        Friend Function FindStyle(db As Database, managed As Type, name As String) As StyleBase
            Return db.Objects.Values.OfType(Of StyleBase)().FirstOrDefault(
                Function(s) Not s.IsErased AndAlso s.GetType() Is managed AndAlso String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
        ''' <summary>A style argument of a Civil call: the COM style itself, or the name of one of the drawing's styles.</summary>
        Friend Function StyleArg(Of T As Class)(db As Database, arg As Object, managed As Type) As T
            If TypeOf arg Is String Then
                Dim s As StyleBase = FindStyle(db, managed, CStr(arg))
                If s Is Nothing Then Throw New ArgumentException("No style named " & CStr(arg))
                arg = s.AcadObject
            End If
            Dim res As T = TryCast(arg, T)
            If res Is Nothing Then Throw New ArgumentException("Not a " & managed.Name)
            Return res
        End Function
        ''' <summary>A point argument of a Civil call: an array of 2 or 3 Doubles.</summary>
        Friend Function PointArg(arg As Object) As Point3d
            Dim d As Double() = CType(arg, Double())
            Return New Point3d(d(0), d(1), If(d.Length > 2, d(2), 0))
        End Function
    End Module

End Namespace
