' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): profiles of alignments, their styles and label sets. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to. A profile is a line through its PVIs (station, elevation): fixed tangents add PVIs at
' their ends, a surface profile has one where the alignment crosses a triangle edge of the surface (and at its
' ends). Showing a profile's labels puts its line and PVI labels into the drawing, each knowing its profile.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AECC.Interop.Land

    Public Class AeccProfile
        Inherits IAeccProfile
        Private ReadOnly pLabelGroups As New Dictionary(Of Object, IAeccProfileLabelGroups)
        ''' <summary>The label groups of the profile in that view (kept per view).</summary>
        Public Overridable ReadOnly Property LabelGroups(ProfileView As Object) As IAeccProfileLabelGroups
            Get
                If Not pLabelGroups.ContainsKey(ProfileView) Then pLabelGroups(ProfileView) = New IAeccProfileLabelGroups()
                Return pLabelGroups(ProfileView)
            End Get
        End Property
    End Class

    ''' <summary>A label object of a profile in the drawing (line or PVI labels).</summary>
    Public Class AeccProfileLabel
        Inherits AcadEntity
        Private ReadOnly pProfile As IAeccProfile
        Friend Sub New(profile As IAeccProfile)
            pProfile = profile
        End Sub
        Public Overridable ReadOnly Property Profile As IAeccProfile
            Get
                Return pProfile
            End Get
        End Property
    End Class

    Public Enum AeccProfilePVICurveType
        aeccProfilePVICurveTypeArc = 1
    End Enum

    Public Class AeccProfileStyle
        Inherits IAeccProfileStyle
    End Class

    Public Enum AeccProfileType
        aeccProfileExistingGround = 1
        aeccProfileFinishedGrade = 2
        aeccProfileProposed = 3
    End Enum

    Public Class IAeccProfile
        Inherits AcadEntity
        Friend pAlignment As IAeccAlignment
        Friend pSurface As IAeccSurface
        Private pName As String = ""
        Private ReadOnly pEntities As New IAeccProfileEntities With {.Profile = Me}
        Private ReadOnly pLabels As New List(Of AeccProfileLabel)
        Public Overridable ReadOnly Property Alignment As Object
            Get
                Return pAlignment
            End Get
        End Property
        Public Overridable ReadOnly Property Entities As IAeccProfileEntities
            Get
                Return pEntities
            End Get
        End Property
        ''' <summary>The name; an empty one or one another profile of the alignment has (any case) makes the setter throw.</summary>
        Public Overridable Property Name As String
            Get
                Return pName
            End Get
            Set(value As String)
                If pAlignment IsNot Nothing Then pAlignment.Profiles.CheckName(value, Me)
                pName = value
            End Set
        End Property
        Private ReadOnly pPVIs As New IAeccProfilePVIs
        Public Overridable ReadOnly Property PVIs As IAeccProfilePVIs
            Get
                Return pPVIs
            End Get
        End Property
        ''' <summary>True puts the profile's line and PVI labels into the drawing (once); False erases them.</summary>
        Public Overridable Property ShowLabels As Boolean
            Get
                Return pLabels.Any(Function(l) Not l.IsErased)
            End Get
            Set(value As Boolean)
                If value AndAlso Not ShowLabels Then
                    pLabels.Clear()
                    For Each kind In {"Line", "PVI"}
                        pLabels.Add(StandIn.Civil.Register(DbObject.Database, New AeccProfileLabel(Me), "AeccDbVAlignment" & kind & "Labeling", "AECC_PROFILE_" & kind.ToUpperInvariant() & "_LABELING", Layer))
                    Next
                ElseIf Not value Then
                    EraseLabels()
                End If
            End Set
        End Property
        Friend Sub EraseLabels()
            For Each l In pLabels.Where(Function(x) Not x.IsErased)
                l.Delete()
            Next
            pLabels.Clear()
        End Sub
        Public Overridable Property Style As IAeccProfileStyle
        ''' <summary>The style's name; setting it gives the profile the drawing's profile style of that name.</summary>
        Public Overridable Property StyleName As String
            Get
                Return If(Style Is Nothing, "", Style.Name)
            End Get
            Set(value As String)
                Style = StandIn.CivilStyleArgs.StyleArg(Of IAeccProfileStyle)(DbObject.Database, value, GetType(Autodesk.Civil.DatabaseServices.Styles.ProfileStyle))
            End Set
        End Property
        ''' <summary>The surface a surface profile was sampled from; Nothing for other profiles.</summary>
        Public Overridable ReadOnly Property Surface As Object
            Get
                Return pSurface
            End Get
        End Property
        ''' <summary>The elevation at the station, linear between the PVIs; a station outside them throws.</summary>
        Public Overridable Function ElevationAt(Station As Double) As Double
            Dim p = pPVIs.Items
            If p.Count = 0 OrElse Station < p(0).X - 0.000001 OrElse Station > p(p.Count - 1).X + 0.000001 Then Throw New System.Runtime.InteropServices.COMException("Station " & Station & " is outside the profile " & Name)
            Dim i As Integer = Math.Max(0, Math.Min(p.FindLastIndex(Function(v) v.X <= Station), p.Count - 2))
            If p.Count = 1 Then Return p(0).Y
            Return p(i).Y + (p(i + 1).Y - p(i).Y) * (Station - p(i).X) / (p(i + 1).X - p(i).X)
        End Function
        ''' <summary>Refreshes the display: the stand-in shows nothing, so there is nothing to do.</summary>
        Public Overrides Sub Update()
        End Sub
    End Class

    ''' <summary>The fixed tangents of a profile.</summary>
    Public Class IAeccProfileEntities
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Object)
        Friend Profile As IAeccProfile
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As Object
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        ''' <summary>
        ''' A tangent between two {station, elevation} arrays, the second at a higher station (else it throws); its ends
        ''' become PVIs where the profile has none at their stations.
        ''' </summary>
        Public Overridable Function AddFixedTangent(Point1 As Object, Point2 As Object) As Object
            Dim a = StandIn.CivilStyleArgs.PointArg(Point1), b = StandIn.CivilStyleArgs.PointArg(Point2)
            If b.X <= a.X Then Throw New System.Runtime.InteropServices.COMException("A tangent must run to a higher station")
            Dim t As New IAeccProfileTangent With {.StartPoint = New Point2d(a.X, a.Y), .EndPoint = New Point2d(b.X, b.Y)}
            For Each p In {t.StartPoint, t.EndPoint}
                If Not Profile.PVIs.Has(p.X) Then Profile.PVIs.Add(p.X, p.Y, AeccProfilePVICurveType.aeccProfilePVICurveTypeArc)
            Next
            Items.Add(t)
            Return t
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A fixed tangent of a profile, (station, elevation) to (station, elevation).</summary>
    Public Class IAeccProfileTangent
        Public Overridable Property StartPoint As Point2d
        Public Overridable Property EndPoint As Point2d
    End Class

    Public Class IAeccProfileLabelGroups
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Object)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As Object
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Overridable Sub Remove(Index As Object)
            Items.RemoveAt(CInt(Index))
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccProfileLabelStyleSet
        Inherits IAeccStyle
    End Class

    Public Class IAeccProfileLabelStyleSets
        Inherits StandIn.StyleCollection(Of IAeccProfileLabelStyleSet)
    End Class

    ''' <summary>The PVIs of a profile as (station, elevation), in station order; a second PVI at one station throws.</summary>
    Public Class IAeccProfilePVIs
        Friend ReadOnly Items As New List(Of Point2d)
        Public Overridable Function Add(Station As Double, Elevation As Double, CurveType As AeccProfilePVICurveType, Optional Param1 As Object = Nothing, Optional Param2 As Object = Nothing) As Object
            If Has(Station) Then Throw New System.Runtime.InteropServices.COMException("A PVI exists at station " & Station)
            Dim pvi As New Point2d(Station, Elevation)
            Items.Insert(Items.FindAll(Function(p) p.X < Station).Count, pvi)
            Return pvi
        End Function
        Friend Function Has(station As Double) As Boolean
            Return Items.Any(Function(p) Math.Abs(p.X - station) < 0.000001)
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    ''' <summary>The profiles of an alignment (erased ones left out).</summary>
    Public Class IAeccProfiles
        Inherits StandIn.OwnedCollection(Of AeccProfile)
        Friend Alignment As IAeccAlignment
        Friend Sub CheckName(name As String, self As IAeccProfile)
            If String.IsNullOrWhiteSpace(name) OrElse Live.Any(Function(x) x IsNot self AndAlso String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New System.Runtime.InteropServices.COMException("Profile name empty or in use: " & name)
            End If
        End Sub
        Private Function Create(Name As String, ProfileStyle As Object, layer As String) As AeccProfile
            Dim db = Alignment.DbObject.Database
            CheckName(Name, Nothing)
            Dim style = StandIn.CivilStyleArgs.StyleArg(Of IAeccProfileStyle)(db, ProfileStyle, GetType(Autodesk.Civil.DatabaseServices.Styles.ProfileStyle))
            Dim p As New AeccProfile With {.Name = Name, .Style = style, .pAlignment = Alignment}
            StandIn.Civil.Register(db, p, "AeccDbVAlignment", "AECC_PROFILE", layer)
            Items.Add(p)
            Return p
        End Function
        ''' <summary>A new profile of the alignment without PVIs; the style is a COM style or a style name. A name in use throws.</summary>
        Public Overridable Function Add(Name As String, ProfileType As AeccProfileType, ProfileStyle As Object) As AeccProfile
            Return Create(Name, ProfileStyle, Alignment.Layer)
        End Function
        ''' <summary>
        ''' A profile of the surface (a surface or a surface name) along the alignment from the start to the end station:
        ''' a PVI at each end and wherever the alignment crosses a triangle edge, as far as it runs over the surface
        ''' (arcs followed within 1 mm). An unknown surface or a station range outside the alignment throws.
        ''' </summary>
        Public Overridable Function AddFromSurface(Name As String, ProfileType As AeccProfileType, ProfileStyle As Object, Surface As Object, SampleStartStation As Double, SampleEndStation As Double, LayerName As String) As AeccProfile
            Dim db = Alignment.DbObject.Database
            Dim surf As IAeccSurface = TryCast(Surface, IAeccSurface)
            If TypeOf Surface Is String Then surf = StandIn.Civil.ComObjects(Of IAeccSurface)(db).FirstOrDefault(Function(s) String.Equals(s.Name, CStr(Surface), StringComparison.OrdinalIgnoreCase))
            If surf Is Nothing Then Throw New ArgumentException("No surface " & Convert.ToString(Surface))
            Dim d0 As Double = SampleStartStation - Alignment.StartingStation, d1 As Double = SampleEndStation - Alignment.StartingStation
            If d0 < -0.000001 OrElse d1 > Alignment.Length + 0.000001 OrElse d1 <= d0 Then Throw New ArgumentException("Stations outside the alignment")
            Dim dists As New List(Of Double) From {d0}
            Dim at As Double = 0
            For Each g In Alignment.Path.Segs()
                Dim n As Integer = If(g.IsArc, CInt(Math.Ceiling(Math.Abs(g.Sweep) / (2 * Math.Acos(Math.Max(-1, 1 - 0.001 / g.Radius))))), 1)
                For k As Integer = 1 To n
                    Dim d As Double = at + g.Length * k / n
                    If d > d0 + 0.000001 AndAlso d < d1 - 0.000001 Then dists.Add(d)
                Next
                at += g.Length
            Next
            dists.Add(d1)
            Dim p = Create(Name, ProfileStyle, LayerName)
            p.pSurface = surf
            Dim dir As Vector3d
            For i As Integer = 0 To dists.Count - 2
                Dim a = Alignment.Path.PointAt(dists(i), dir), b = Alignment.Path.PointAt(dists(i + 1), dir)
                Dim xyz = CType(surf.SampleElevations(a.X, a.Y, b.X, b.Y), Double())
                For k As Integer = 0 To xyz.Length - 3 Step 3
                    Dim f As Double = If(a.DistanceTo(b) = 0, 0, New Point3d(xyz(k), xyz(k + 1), 0).DistanceTo(New Point3d(a.X, a.Y, 0)) / a.DistanceTo(b))
                    Dim sta As Double = Alignment.StartingStation + dists(i) + (dists(i + 1) - dists(i)) * f
                    If Not p.PVIs.Has(sta) Then p.PVIs.Add(sta, xyz(k + 2), AeccProfilePVICurveType.aeccProfilePVICurveTypeArc)
                Next
            Next
            Return p
        End Function
        ''' <summary>Erases the profile (by index or name) and its labels from the drawing.</summary>
        Public Overridable Sub Remove(Index As Object)
            Dim p As AeccProfile = Item(Index)
            p.EraseLabels()
            p.Delete()
            Items.Remove(p)
        End Sub
    End Class

    Public Class IAeccProfileStyle
        Inherits IAeccStyle
    End Class

    Public Class IAeccProfileStyles
        Inherits StandIn.StyleCollection(Of AeccProfileStyle)
    End Class

End Namespace
