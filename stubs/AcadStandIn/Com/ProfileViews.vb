' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): profile views, their styles, band sets and band styles. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to. A profile view is carried by the managed Autodesk.Civil.DatabaseServices.ProfileView,
' which holds its origin, start station, lowest elevation and vertical scale; a new view gets the bands its band
' style set lists and shows the elevation range of its alignment's profiles (whole metres outward).
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.DatabaseServices.Styles
Imports StandIn

Namespace Autodesk.AECC.Interop.Land

    Public Class AeccBandStyle
        Inherits IAeccBandStyle
    End Class

    ''' <summary>Band types; the code spells the profile-data band three ways, all with one value.</summary>
    Public Enum AeccBandStyleType
        aeccBandStyleTypeData = 1
        aeccBandTypeData = 1
        aeccBandProfileDataStyle = 1
        aeccBandTypeCrossSectionData = 2
        aeccBandTypeVerticalGeometry = 3
        aeccBandTypeHorizontalGeometry = 4
        aeccBandTypeSuperElevation = 5
    End Enum

    Public Enum AeccGraphDirectionType
        aeccToRight = 0
        aeccToLeft = 1
    End Enum

    Public Class AeccProfileView
        Inherits IAeccProfileView
    End Class

    Public Class AeccProfileViewStyle
        Inherits IAeccProfileViewStyle
    End Class

    Public Class IAeccAxisStyle
        Private ReadOnly pMajor As New IAeccTickStyle
        Private ReadOnly pMinor As New IAeccTickStyle
        Friend Sub New(major As Double, minor As Double)
            pMajor.Interval = major
            pMinor.Interval = minor
        End Sub
        Public Overridable ReadOnly Property MajorTickStyle As IAeccTickStyle
            Get
                Return pMajor
            End Get
        End Property
        Public Overridable ReadOnly Property MinorTickStyle As IAeccTickStyle
            Get
                Return pMinor
            End Get
        End Property
        Friend Sub CopyInto(target As IAeccAxisStyle)
            target.pMajor.Interval = pMajor.Interval
            target.pMinor.Interval = pMinor.Interval
        End Sub
    End Class

    Public Class IAeccBandHorizontalGeometryStyle
        Inherits AeccBandStyle
    End Class

    Public Class IAeccBandProfileDataStyle
        Inherits AeccBandStyle
    End Class

    Public Class IAeccBandSetItem
        Friend pBandStyle As AeccBandStyle
        Public Overridable ReadOnly Property BandStyle As AeccBandStyle
            Get
                Return pBandStyle
            End Get
        End Property
        Public Overridable Property Gap As Double
        Public Overridable Property Location As Integer
    End Class

    ''' <summary>A band style; its type and class name (ending in "Bands") follow its managed style class.</summary>
    Public Class IAeccBandStyle
        Inherits IAeccStyle
        Private Shared ReadOnly pTypes As New Dictionary(Of String, AeccBandStyleType) From {
            {"ProfileDataBandStyle", AeccBandStyleType.aeccBandTypeData},
            {"SectionDataBandStyle", AeccBandStyleType.aeccBandTypeCrossSectionData},
            {"VerticalGeometryBandStyle", AeccBandStyleType.aeccBandTypeVerticalGeometry},
            {"HorizontalGeometryBandStyle", AeccBandStyleType.aeccBandTypeHorizontalGeometry},
            {"SuperElevationBandStyle", AeccBandStyleType.aeccBandTypeSuperElevation}}
        Public Overridable ReadOnly Property Type As AeccBandStyleType
            Get
                Return pTypes(Managed.GetType().Name)
            End Get
        End Property
        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AeccDb" & Managed.GetType().Name.Replace("BandStyle", "Bands")
            End Get
        End Property
    End Class

    Public Class IAeccBandStyles
        Inherits StandIn.StyleCollection(Of AeccBandStyle)
    End Class

    Public Class IAeccBandSuperElevationStyle
        Inherits AeccBandStyle
    End Class

    Public Class IAeccBandVerticalGeometryStyle
        Inherits AeccBandStyle
    End Class

    Public Class IAeccGraphStyle
        Public Overridable Property Direction As AeccGraphDirectionType
        Public Overridable Property VerticalExaggeration As Double = 1
    End Class

    ''' <summary>The settings of one profile in one view: the label style set imported for it.</summary>
    Public Class IAeccProfileOverride
        Friend Profile As AeccProfile
        Friend View As IAeccProfileView
        Friend LabelSet As Object
        Public Overridable Property OverrideStyle As Boolean
        ''' <summary>The profile's label groups in the view become the one group of this label style set.</summary>
        Public Overridable Sub ImportLabelSet(LabelSet As Object)
            If TypeOf LabelSet IsNot IAeccProfileLabelStyleSet Then Throw New ArgumentException("Not a profile label style set")
            Me.LabelSet = LabelSet
            Dim groups = Profile.LabelGroups(View).Items
            groups.Clear()
            groups.Add(LabelSet)
        End Sub
    End Class

    Public Class IAeccProfileOverrides
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccProfileOverride)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccProfileOverride
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccProfileView
        Inherits AcadEntity
        Friend Alignment As IAeccAlignment
        Private ReadOnly pBandSet As New IAeccProfileViewBandSet
        Private ReadOnly pOverrides As New Dictionary(Of AeccProfile, IAeccProfileOverride)
        Private pElevationMax As Double
        Friend ReadOnly Property View As Autodesk.Civil.DatabaseServices.ProfileView
            Get
                Return CType(DbObject, Autodesk.Civil.DatabaseServices.ProfileView)
            End Get
        End Property
        Public Overridable ReadOnly Property BandSet As IAeccProfileViewBandSet
            Get
                Return pBandSet
            End Get
        End Property
        Public Overridable Property Description As String = ""
        ''' <summary>While True the elevation range cannot be set.</summary>
        Public Overridable Property ElevationLocked As Boolean
        Public Overridable Property ElevationMax As Double
            Get
                Return pElevationMax
            End Get
            Set(value As Double)
                CheckUnlocked()
                pElevationMax = value
            End Set
        End Property
        Public Overridable Property ElevationMin As Double
            Get
                Return View.LowestElevation
            End Get
            Set(value As Double)
                CheckUnlocked()
                View.LowestElevation = value
            End Set
        End Property
        Private Sub CheckUnlocked()
            If ElevationLocked Then Throw New System.Runtime.InteropServices.COMException("The elevation range of the profile view is locked")
        End Sub
        ''' <summary>The name; an empty one or one another view of the drawing has (any case) makes the setter throw.</summary>
        Public Overridable Property Name As String
            Get
                Return View.Name
            End Get
            Set(value As String)
                CheckName(DbObject.Database, value, Me)
                View.Name = value
            End Set
        End Property
        Friend Shared Sub CheckName(db As Autodesk.AutoCAD.DatabaseServices.Database, name As String, self As IAeccProfileView)
            If String.IsNullOrWhiteSpace(name) OrElse StandIn.Civil.ComObjects(Of IAeccProfileView)(db).Any(Function(v) v IsNot self AndAlso String.Equals(v.Name, name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New System.Runtime.InteropServices.COMException("Profile view name empty or in use: " & name)
            End If
        End Sub
        ''' <summary>One override for each profile of the alignment, in the order of its profiles.</summary>
        Public Overridable ReadOnly Property [Overrides] As IAeccProfileOverrides
            Get
                Dim res As New IAeccProfileOverrides()
                For Each p As AeccProfile In Alignment.Profiles
                    If Not pOverrides.ContainsKey(p) Then pOverrides(p) = New IAeccProfileOverride With {.Profile = p, .View = Me}
                    res.Items.Add(pOverrides(p))
                Next
                Return res
            End Get
        End Property
        Public Overridable ReadOnly Property Parent As Object
            Get
                Return Alignment
            End Get
        End Property
        Public Overridable Property Style As IAeccProfileViewStyle
        ''' <summary>The style's name; setting it gives the view the drawing's profile view style of that name.</summary>
        Public Overridable Property StyleName As String
            Get
                Return If(Style Is Nothing, "", Style.Name)
            End Get
            Set(value As String)
                Style = CivilStyleArgs.StyleArg(Of IAeccProfileViewStyle)(DbObject.Database, value, GetType(ProfileViewStyle))
            End Set
        End Property
        Public Overridable Property VerticalScale As Double
            Get
                Return View.VerticalScale
            End Get
            Set(value As Double)
                If value <= 0 Then Throw New ArgumentException("The vertical scale must be positive")
                View.VerticalScale = value
            End Set
        End Property
        ''' <summary>Refreshes the display: the stand-in shows nothing, so there is nothing to do.</summary>
        Public Overrides Sub Update()
        End Sub
    End Class

    ''' <summary>The bands of a view, top to bottom as listed.</summary>
    Public Class IAeccProfileViewBandSet
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccProfileViewBandSetItem)
        Public Overridable Function Add(BandStyle As Object, Alignment As Object, Profile1 As Object, Profile2 As Object) As IAeccProfileViewBandSetItem
            Return Insert(Items.Count, BandStyle, Alignment, Profile1, Profile2)
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' <summary>A new band at the index (Count appends); later bands move up. Its gap and location are 0.</summary>
        Public Overridable Function Insert(Index As Integer, BandStyle As Object, Alignment As Object, Profile1 As Object, Profile2 As Object) As IAeccProfileViewBandSetItem
            If Index < 0 OrElse Index > Items.Count Then Throw New ArgumentOutOfRangeException(NameOf(Index))
            Dim bs = TryCast(BandStyle, AeccBandStyle)
            If bs Is Nothing Then Throw New ArgumentException("Not a band style")
            Dim item As New IAeccProfileViewBandSetItem With {.pBandStyle = bs, .pAlignment = CType(Alignment, IAeccAlignment),
                                                             .Profile1 = TryCast(Profile1, IAeccProfile), .Profile2 = TryCast(Profile2, IAeccProfile)}
            Items.Insert(Index, item)
            Return item
        End Function
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccProfileViewBandSetItem
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Overridable Sub Remove(Index As Object)
            Items.RemoveAt(CInt(Index))
        End Sub
        Public Overridable Sub Swap(Index1 As Integer, Index2 As Integer)
            Dim a = Items(Index1)
            Items(Index1) = Items(Index2)
            Items(Index2) = a
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccProfileViewBandSetItem
        Inherits IAeccBandSetItem
        Friend pAlignment As IAeccAlignment
        Public Overridable ReadOnly Property Alignment As IAeccAlignment
            Get
                Return pAlignment
            End Get
        End Property
        Public Overridable Property Profile1 As IAeccProfile
        Public Overridable Property Profile2 As IAeccProfile
    End Class

    Public Class IAeccProfileViewBandStyles
        Friend Db As Autodesk.AutoCAD.DatabaseServices.Database
        Public Overridable ReadOnly Property HorizontalGeometryBandStyles As IAeccBandStyles
            Get
                Return New IAeccBandStyles With {.Db = Db, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryBandStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileDataBandStyles As IAeccBandStyles
            Get
                Return New IAeccBandStyles With {.Db = Db, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.ProfileDataBandStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property SuperElevationBandStyles As IAeccBandStyles
            Get
                Return New IAeccBandStyles With {.Db = Db, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.SuperElevationBandStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property VerticalGeometryBandStyles As IAeccBandStyles
            Get
                Return New IAeccBandStyles With {.Db = Db, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.VerticalGeometryBandStyle)}
            End Get
        End Property
    End Class

    ''' <summary>A profile view band style set: the bands (band style class, band style, gap) it gives a new view.</summary>
    Public Class IAeccProfileViewBandStyleSet
        Inherits StandIn.StyleSet
    End Class

    Public Class IAeccProfileViewBandStyleSets
        Inherits StandIn.StyleCollection(Of IAeccProfileViewBandStyleSet)
    End Class

    ''' <summary>The profile views of an alignment (erased ones left out).</summary>
    Public Class IAeccProfileViews
        Inherits StandIn.OwnedCollection(Of IAeccProfileView)
        Friend Alignment As IAeccAlignment
        ''' <summary>
        ''' A new view with its lower left corner at Location (an array of Doubles); style and band set are COM styles
        ''' or style names. A name another view of the drawing has (any case) throws.
        ''' </summary>
        Public Overridable Function Add(Name As String, Layer As String, Location As Object, Style As Object, BandSet As Object) As IAeccProfileView
            Dim db = Alignment.DbObject.Database
            IAeccProfileView.CheckName(db, Name, Nothing)
            Dim viewStyle = CivilStyleArgs.StyleArg(Of IAeccProfileViewStyle)(db, Style, GetType(ProfileViewStyle))
            Dim bands = CivilStyleArgs.StyleArg(Of IAeccProfileViewBandStyleSet)(db, BandSet, GetType(ProfileViewBandStyleSet))
            Dim elevations = Alignment.Profiles.Cast(Of AeccProfile)().SelectMany(Function(p) p.PVIs.Items).Select(Function(p) p.Y).ToList()
            Dim carrier As New Autodesk.Civil.DatabaseServices.ProfileView With {
                .Name = Name, .Origin = CivilStyleArgs.PointArg(Location),
                .LowestElevation = If(elevations.Count = 0, 0, Math.Floor(elevations.Min())), .VerticalScale = viewStyle.GraphStyle.VerticalExaggeration}
            Dim view As New AeccProfileView With {.Alignment = Alignment, .Style = viewStyle, .ElevationMax = If(elevations.Count = 0, 0, Math.Ceiling(elevations.Max()))}
            StandIn.Civil.Register(db, view, "AeccDbGraphProfile", "AECC_PROFILE_VIEW", Layer, carrier)
            For Each e In bands.Entries
                Dim kind As Type = GetType(StyleBase).Assembly.GetType(GetType(StyleBase).Namespace & "." & e.Kind)
                Dim bs As StyleBase = If(kind Is Nothing, Nothing, CivilStyleArgs.FindStyle(db, kind, e.StyleName))
                If bs Is Nothing Then Throw New System.Runtime.InteropServices.COMException("The band style set names a missing band style: " & e.Kind & " " & e.StyleName)
                view.BandSet.Add(bs.AcadObject, Alignment, Nothing, Nothing).Gap = e.Value
            Next
            Items.Add(view)
            Return view
        End Function
    End Class

    ''' <summary>A profile view style: its axes' tick intervals and its graph settings, kept with the style.</summary>
    Public Class IAeccProfileViewStyle
        Inherits StandIn.ViewStyle
        Public Sub New()
            MyBase.New(10, 1, 100, 10)
        End Sub
    End Class

    Public Class IAeccProfileViewStyles
        Inherits StandIn.StyleCollection(Of AeccProfileViewStyle)
    End Class

    Public Class IAeccTickStyle
        Public Overridable Property Interval As Double
    End Class

End Namespace
