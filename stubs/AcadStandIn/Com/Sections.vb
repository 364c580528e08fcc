' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): sample line groups, sample lines, sections, section views and their styles. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to. A sample line group belongs to an alignment and lists the surfaces it samples; a sample
' line runs through the vertices of a polyline and stands at the station where it first crosses the alignment. A
' section holds one sampled surface's heights along its sample line, by offset from the alignment measured along
' the sample line (negative: left). A section view shows the sections of one sample line and gets the bands its
' band style set lists; each section has its own label groups in each view.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.DatabaseServices.Styles
Imports StandIn

Namespace Autodesk.AECC.Interop.Land

    Public Class AeccSampleLineStyle
        Inherits IAeccSampleLineStyle
    End Class

    Public Class AeccSection
        Inherits IAeccSection
        Private pState As AeccSectionStateType
        Private pKept As Double()
        Public Overridable Property DataType As AeccSectionDataType
        ''' <summary>A static section keeps the heights it had when it became static; a dynamic one follows its surface.</summary>
        Public Overridable Property StaticDynamic As AeccSectionStateType
            Get
                Return pState
            End Get
            Set(value As AeccSectionStateType)
                If value <> AeccSectionStateType.aeccStateDynamic AndAlso (pKept Is Nothing OrElse pState = AeccSectionStateType.aeccStateDynamic) Then pKept = SampleLine.Sample(Surface)
                pState = value
            End Set
        End Property
        ''' <summary>
        ''' Offset, elevation pairs from left to right: the surface's heights at the sample line's vertices and where
        ''' it crosses the surface's triangle edges, as far as it lies on the surface.
        ''' </summary>
        Public Overridable ReadOnly Property Points As Double()
            Get
                If pState = AeccSectionStateType.aeccStateDynamic Then Return SampleLine.Sample(Surface)
                Return pKept
            End Get
        End Property
    End Class

    Public Enum AeccSectionDataType
        aeccSectionDataTypeSectionView = 1
    End Enum

    Public Enum AeccSectionStateType
        aeccStateStatic = 0
        aeccStateDynamic = 1
    End Enum

    Public Class AeccSectionStyle
        Inherits IAeccSectionStyle
    End Class

    Public Class AeccSectionViewStyle
        Inherits IAeccSectionViewStyle
    End Class

    ''' <summary>A surface a sample line group samples, with the style of its sections.</summary>
    Public Class IAeccSampledSurface
        Friend pSurface As IAeccSurface
        Friend SectionStyle As IAeccSectionStyle
        Public Overridable Property Sample As Boolean = True
        Public Overridable ReadOnly Property Surface As Object
            Get
                Return pSurface
            End Get
        End Property
        Public Overridable Property UpdateMode As AeccSectionStateType
    End Class

    Public Class IAeccSampledSurfaces
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSampledSurface)
        Friend Group As IAeccSampleLineGroup
        ''' <summary>
        ''' Samples the surface (its COM object or name) from now on, its sections in the section style (a COM style or
        ''' a style name). A surface the group samples already throws.
        ''' </summary>
        Public Overridable Function Add(Surface As Object, SectionStyle As Object) As IAeccSampledSurface
            Dim db = Group.DbObject.Database
            Dim surfaces As New AeccSurfaces With {.Db = db}
            Dim s As IAeccSurface = If(TypeOf Surface Is String, surfaces.Item(Surface), TryCast(Surface, IAeccSurface))
            If s Is Nothing Then Throw New ArgumentException("Not a surface")
            If Items.Any(Function(x) x.pSurface Is s) Then Throw New System.Runtime.InteropServices.COMException("The group samples the surface " & s.Name & " already")
            Dim res As New IAeccSampledSurface With {.pSurface = s, .SectionStyle = CivilStyleArgs.StyleArg(Of IAeccSectionStyle)(db, SectionStyle, GetType(Autodesk.Civil.DatabaseServices.Styles.SectionStyle))}
            Items.Add(res)
            Return res
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSampledSurface
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Overridable Sub RemoveAll()
            Items.Clear()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSampleLine
        Inherits AcadEntity
        Friend Group As IAeccSampleLineGroup
        Friend Pts As List(Of Point3d)
        Private pName As String = ""
        Private ReadOnly pSections As New IAeccSections
        Private pViews As IAeccSectionViews
        Public Overridable Property LockToStation As Boolean
        ''' <summary>The name; an empty one or one another sample line of the group has (any case) makes the setter throw.</summary>
        Public Overridable Property Name As String
            Get
                Return pName
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) OrElse Group.SampleLines.Items.Any(Function(s) s IsNot Me AndAlso Not s.IsErased AndAlso String.Equals(s.Name, value, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New System.Runtime.InteropServices.COMException("Sample line name empty or in use: " & value)
                End If
                pName = value
            End Set
        End Property
        Public Overridable ReadOnly Property Parent As Object
            Get
                Return Group
            End Get
        End Property
        Public Overridable ReadOnly Property Sections As IAeccSections
            Get
                Return pSections
            End Get
        End Property
        Public Overridable ReadOnly Property SectionViews As IAeccSectionViews
            Get
                If pViews Is Nothing Then pViews = New IAeccSectionViews With {.SampleLine = Me}
                Return pViews
            End Get
        End Property
        ''' <summary>The alignment's station where the sample line first crosses it.</summary>
        Public Overridable ReadOnly Property Station As Double
            Get
                Dim off As Double
                Return Group.Alignment.StartingStation + Group.Alignment.Path.DistanceAndOffset(Crossing(), off)
            End Get
        End Property
        Public Overridable Property Style As IAeccSampleLineStyle
        ''' <summary>The style's name; setting it gives the sample line the drawing's sample line style of that name.</summary>
        Public Overridable Property StyleName As String
            Get
                Return If(Style Is Nothing, "", Style.Name)
            End Get
            Set(value As String)
                Style = CivilStyleArgs.StyleArg(Of IAeccSampleLineStyle)(DbObject.Database, value, GetType(SampleLineStyle))
            End Set
        End Property
        Public Overridable ReadOnly Property Vertices As IAeccSampleLineVertices
            Get
                Dim res As New IAeccSampleLineVertices
                res.Items.AddRange(Pts.Select(Function(p) New IAeccSampleLineVertex With {.Point = p}))
                Return res
            End Get
        End Property
        ''' <summary>Refreshes the display: the stand-in shows nothing, so there is nothing to do.</summary>
        Public Overrides Sub Update()
        End Sub
        Friend Function Path() As Autodesk.AutoCAD.DatabaseServices.Polyline
            Dim pl As New Autodesk.AutoCAD.DatabaseServices.Polyline()
            For i As Integer = 0 To Pts.Count - 1
                pl.AddVertexAt(i, New Point2d(Pts(i).X, Pts(i).Y), 0, 0, 0)
            Next
            Return pl
        End Function
        ''' <summary>The first point along the sample line where it meets the alignment; none throws.</summary>
        Friend Function Crossing() As Point3d
            Dim pl = Path()
            Dim hits = pl.IntersectPoints(Group.Alignment.Path, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands)
            If hits.Count = 0 Then Throw New System.Runtime.InteropServices.COMException("The sample line does not cross its alignment")
            Return hits.OrderBy(Function(p) pl.GetDistAtPoint(p)).First()
        End Function
        ''' <summary>The surface's heights along the sample line as offset, elevation pairs from left to right.</summary>
        Friend Function Sample(surface As IAeccSurface) As Double()
            Dim pl = Path(), alignment = Group.Alignment.Path
            Dim d0 As Double = pl.GetDistAtPoint(Crossing())
            Dim offEnd, offStart As Double
            alignment.DistanceAndOffset(Pts.Last(), offEnd)
            alignment.DistanceAndOffset(Pts(0), offStart)
            Dim sign As Double = If(offEnd > offStart, 1, -1)
            Dim res As New SortedDictionary(Of Double, Double)
            Dim along As Double = 0
            For i As Integer = 0 To Pts.Count - 2
                Dim a = Pts(i), b = Pts(i + 1)
                Dim xyz = CType(surface.SampleElevations(a.X, a.Y, b.X, b.Y), Double())
                For k As Integer = 0 To xyz.Length - 3 Step 3
                    Dim off As Double = Math.Round(sign * (along + Math.Sqrt((xyz(k) - a.X) ^ 2 + (xyz(k + 1) - a.Y) ^ 2) - d0), 9)
                    res(off) = xyz(k + 2)
                Next
                along += a.DistanceTo(New Point3d(b.X, b.Y, a.Z))
            Next
            Return res.SelectMany(Function(kv) {kv.Key, kv.Value}).ToArray()
        End Function
    End Class

    Public Class IAeccSampleLineGroup
        Inherits AcadEntity
        Friend Alignment As IAeccAlignment
        Friend SampleLineStyle As IAeccSampleLineStyle
        Friend GroupPlotStyle As IAeccGroupPlotStyle
        Private ReadOnly pLabelGroups As New IAeccSampleLineLabelGroups
        Private ReadOnly pSampledSurfaces As New IAeccSampledSurfaces With {.Group = Me}
        Private ReadOnly pSampleLines As New IAeccSampleLines With {.Group = Me}
        Public Overridable Property Name As String = ""
        ''' <summary>Gives the sample line a section of each surface the group samples (Sample True) it has none of yet.</summary>
        Public Overridable Sub CreateSectionsAtSampleLine(SampleLine As Object)
            Dim sl = TryCast(SampleLine, IAeccSampleLine)
            If sl Is Nothing OrElse sl.Group IsNot Me OrElse sl.IsErased Then Throw New ArgumentException("Not a sample line of this group")
            For Each ss In pSampledSurfaces.Items.Where(Function(x) x.Sample AndAlso Not sl.Sections.Live.Any(Function(s) s.Surface Is x.pSurface))
                Dim sec As New AeccSection With {.SampleLine = sl, .Surface = ss.pSurface, .Style = ss.SectionStyle, .Name = sl.Name & " - " & ss.pSurface.Name}
                sec.StaticDynamic = ss.UpdateMode
                StandIn.Civil.Register(DbObject.Database, sec, "AeccDbSection", "AECC_SECTION", Layer)
                sl.Sections.Items.Add(sec)
            Next
        End Sub
        ''' <summary>One label group, with the label style the group was made with.</summary>
        Public Overridable ReadOnly Property LabelGroups As IAeccSampleLineLabelGroups
            Get
                Return pLabelGroups
            End Get
        End Property
        Public Overridable ReadOnly Property SampledSurfaces As IAeccSampledSurfaces
            Get
                Return pSampledSurfaces
            End Get
        End Property
        Public Overridable ReadOnly Property SampleLines As IAeccSampleLines
            Get
                Return pSampleLines
            End Get
        End Property
        ''' <summary>Refreshes the display: the stand-in shows nothing, so there is nothing to do.</summary>
        Public Overrides Sub Update()
        End Sub
    End Class

    ''' <summary>The sample line groups of an alignment (erased ones left out).</summary>
    Public Class IAeccSampleLineGroups
        Inherits StandIn.OwnedCollection(Of IAeccSampleLineGroup)
        Friend Alignment As IAeccAlignment
        ''' <summary>
        ''' A new group of the alignment on the layer (made when missing); the styles are COM styles or style names. An
        ''' empty name or one another group of the alignment has (any case) throws.
        ''' </summary>
        Public Overridable Function Add(Name As String, Layer As String, GroupPlotStyle As Object, SampleLineStyle As Object, SampleLineLabelStyle As Object) As IAeccSampleLineGroup
            Dim db = Alignment.DbObject.Database
            If String.IsNullOrWhiteSpace(Name) OrElse Live.Any(Function(x) String.Equals(x.Name, Name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New System.Runtime.InteropServices.COMException("Sample line group name empty or in use: " & Name)
            End If
            Dim g As New IAeccSampleLineGroup With {.Alignment = Alignment, .Name = Name,
                .GroupPlotStyle = CivilStyleArgs.StyleArg(Of IAeccGroupPlotStyle)(db, GroupPlotStyle, GetType(Autodesk.Civil.DatabaseServices.Styles.GroupPlotStyle)),
                .SampleLineStyle = CivilStyleArgs.StyleArg(Of IAeccSampleLineStyle)(db, SampleLineStyle, GetType(Autodesk.Civil.DatabaseServices.Styles.SampleLineStyle))}
            g.LabelGroups.Items.Add(New IAeccSampleLineLabelGroup With {.LabelStyle = CivilStyleArgs.StyleArg(Of IAeccLabelStyle)(db, SampleLineLabelStyle, GetType(Autodesk.Civil.DatabaseServices.Styles.SampleLineLabelStyle))})
            SectionParts.EnsureLayer(db, Layer)
            StandIn.Civil.Register(db, g, "AeccDbSampleLineGroup", "AECC_SAMPLE_LINE_GROUP", Layer)
            Items.Add(g)
            Return g
        End Function
    End Class

    Public Class IAeccSampleLineLabelGroup
        Public Overridable Property LabelStyle As IAeccLabelStyle
    End Class

    Public Class IAeccSampleLineLabelGroups
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSampleLineLabelGroup)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSampleLineLabelGroup
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The sample lines of a group (erased ones left out).</summary>
    Public Class IAeccSampleLines
        Inherits StandIn.OwnedCollection(Of IAeccSampleLine)
        Friend Group As IAeccSampleLineGroup
        ''' <summary>
        ''' A sample line of the group through the vertices of the light-weight polyline (its COM object), in the group's
        ''' sample line style and on its layer; the polyline is erased when ErasePolyline. A polyline that does not cross
        ''' the alignment, or a name that is empty or in use in the group, throws.
        ''' </summary>
        Public Overridable Function AddByPolyline(Name As String, Polyline As Object, ErasePolyline As Boolean) As IAeccSampleLine
            Dim com = TryCast(Polyline, AcadObject)
            Dim pl = If(com Is Nothing, Nothing, TryCast(com.DbObject, Autodesk.AutoCAD.DatabaseServices.Polyline))
            If pl Is Nothing OrElse pl.IsErased Then Throw New ArgumentException("Not a light-weight polyline")
            Dim sl As New IAeccSampleLine With {.Group = Group, .Pts = pl.Vertices(), .Style = Group.SampleLineStyle}
            sl.Name = Name
            sl.Crossing()
            StandIn.Civil.Register(Group.DbObject.Database, sl, "AeccDbSampleLine", "AECC_SAMPLE_LINE", Group.Layer)
            Items.Add(sl)
            If ErasePolyline Then pl.Erase()
            Return sl
        End Function
    End Class

    Public Class IAeccSampleLineStyle
        Inherits IAeccStyle
    End Class

    Public Class IAeccSampleLineStyles
        Inherits StandIn.StyleCollection(Of AeccSampleLineStyle)
    End Class

    Public Class IAeccSampleLineVertex
        Friend Point As Point3d
        ''' <summary>x, y, z.</summary>
        Public Overridable ReadOnly Property Location As Object
            Get
                Return New Double() {Point.X, Point.Y, Point.Z}
            End Get
        End Property
    End Class

    Public Class IAeccSampleLineVertices
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSampleLineVertex)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSampleLineVertex
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSection
        Inherits AcadEntity
        Friend SampleLine As IAeccSampleLine
        Friend Surface As IAeccSurface
        Private ReadOnly pLabelGroups As New Dictionary(Of IAeccSectionView, IAeccSectionLabelGroups)
        Private pName As String = ""
        ''' <summary>The section's label groups in that view of its sample line (kept per view); another view throws.</summary>
        Public Overridable ReadOnly Property LabelGroups(SectionView As Object) As IAeccSectionLabelGroups
            Get
                Dim v = TryCast(SectionView, IAeccSectionView)
                If v Is Nothing OrElse v.SampleLine IsNot SampleLine Then Throw New ArgumentException("Not a section view of the section's sample line")
                If Not pLabelGroups.ContainsKey(v) Then pLabelGroups(v) = New IAeccSectionLabelGroups()
                Return pLabelGroups(v)
            End Get
        End Property
        ''' <summary>The name; setting an empty one throws.</summary>
        Public Overridable Property Name As String
            Get
                Return pName
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then Throw New ArgumentException("Section name is empty")
                pName = value
            End Set
        End Property
        Public Overridable ReadOnly Property Parent As Object
            Get
                Return SampleLine
            End Get
        End Property
        Public Overridable Property Style As IAeccSectionStyle
        ''' <summary>The style's name; setting it gives the section the drawing's section style of that name.</summary>
        Public Overridable Property StyleName As String
            Get
                Return If(Style Is Nothing, "", Style.Name)
            End Get
            Set(value As String)
                Style = CivilStyleArgs.StyleArg(Of IAeccSectionStyle)(DbObject.Database, value, GetType(SectionStyle))
            End Set
        End Property
        ''' <summary>Refreshes the display: the stand-in shows nothing, so there is nothing to do.</summary>
        Public Overrides Sub Update()
        End Sub
    End Class

    Public Class IAeccSectionLabelGroup
        Public Overridable Property LabelStyle As IAeccLabelStyle
    End Class

    Public Class IAeccSectionLabelGroups
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSectionLabelGroup)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSectionLabelGroup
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

    Public Class IAeccSectionLabelStyles
        Friend Db As Autodesk.AutoCAD.DatabaseServices.Database
        Public Overridable ReadOnly Property MajorOffsetLabelStyles As IAeccLabelStyles
            Get
                Return New IAeccLabelStyles With {.Db = Db, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.MajorOffsetLabelStyle)}
            End Get
        End Property
    End Class

    ''' <summary>A section label style set: the labels (label style class, label style, increment) it gives a section in a view.</summary>
    Public Class IAeccSectionLabelStyleSet
        Inherits StandIn.StyleSet
    End Class

    Public Class IAeccSectionLabelStyleSets
        Inherits StandIn.StyleCollection(Of IAeccSectionLabelStyleSet)
    End Class

    ''' <summary>The settings of one section in one view.</summary>
    Public Class IAeccSectionOverride
        Friend Section As IAeccSection
        Friend View As IAeccSectionView
        Public Overridable Property Draw As Boolean = True
        ''' <summary>The section's label groups in the view become one per label of the section label style set.</summary>
        Public Overridable Sub ImportLabelSet(LabelSet As Object)
            Dim labels = TryCast(LabelSet, IAeccSectionLabelStyleSet)
            If labels Is Nothing Then Throw New ArgumentException("Not a section label style set")
            Dim groups = Section.LabelGroups(View).Items
            groups.Clear()
            For Each e In labels.Entries
                groups.Add(New IAeccSectionLabelGroup With {.LabelStyle = CType(SectionParts.EntryStyle(View.DbObject.Database, e).AcadObject, IAeccLabelStyle)})
            Next
        End Sub
        Public Overridable Property OverrideStyle As Boolean
    End Class

    Public Class IAeccSectionOverrides
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSectionOverride)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSectionOverride
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The sections of a sample line, in the order of the surfaces sampled (erased ones left out).</summary>
    Public Class IAeccSections
        Inherits StandIn.OwnedCollection(Of AeccSection)
        Friend ReadOnly Property Live As List(Of AeccSection)
            Get
                Return Items.Where(Function(s) Not s.IsErased).ToList()
            End Get
        End Property
    End Class

    Public Class IAeccSectionStyle
        Inherits IAeccStyle
    End Class

    Public Class IAeccSectionStyles
        Inherits StandIn.StyleCollection(Of AeccSectionStyle)
    End Class

    Public Class IAeccSectionView
        Inherits AcadEntity
        Friend SampleLine As IAeccSampleLine
        Friend Origin As Point3d
        Private pName As String = ""
        Private pVerticalScale As Double = 1
        Private ReadOnly pBandSet As New IAeccSectionViewBandSet
        Private ReadOnly pOverrides As New Dictionary(Of IAeccSection, IAeccSectionOverride)
        Public Overridable ReadOnly Property BandSet As IAeccSectionViewBandSet
            Get
                Return pBandSet
            End Get
        End Property
        ''' <summary>The lower left corner: x, y, z.</summary>
        Public Overridable ReadOnly Property Location As Object
            Get
                Return New Double() {Origin.X, Origin.Y, Origin.Z}
            End Get
        End Property
        ''' <summary>The name; an empty one or one another section view of the drawing has (any case) makes the setter throw.</summary>
        Public Overridable Property Name As String
            Get
                Return pName
            End Get
            Set(value As String)
                If DbObject IsNot Nothing Then CheckName(DbObject.Database, value, Me)
                pName = value
            End Set
        End Property
        Friend Shared Sub CheckName(db As Autodesk.AutoCAD.DatabaseServices.Database, name As String, self As IAeccSectionView)
            If String.IsNullOrWhiteSpace(name) OrElse StandIn.Civil.ComObjects(Of IAeccSectionView)(db).Any(Function(v) v IsNot self AndAlso String.Equals(v.Name, name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New System.Runtime.InteropServices.COMException("Section view name empty or in use: " & name)
            End If
        End Sub
        ''' <summary>One override for each section of the sample line, in the order of its sections.</summary>
        Public Overridable ReadOnly Property [Overrides] As IAeccSectionOverrides
            Get
                Dim res As New IAeccSectionOverrides()
                For Each s As AeccSection In SampleLine.Sections
                    If Not pOverrides.ContainsKey(s) Then pOverrides(s) = New IAeccSectionOverride With {.Section = s, .View = Me}
                    res.Items.Add(pOverrides(s))
                Next
                Return res
            End Get
        End Property
        Public Overridable ReadOnly Property Parent As Object
            Get
                Return SampleLine
            End Get
        End Property
        Public Overridable Property Style As IAeccSectionViewStyle
        ''' <summary>The style's name; setting it gives the view the drawing's section view style of that name.</summary>
        Public Overridable Property StyleName As String
            Get
                Return If(Style Is Nothing, "", Style.Name)
            End Get
            Set(value As String)
                Style = CivilStyleArgs.StyleArg(Of IAeccSectionViewStyle)(DbObject.Database, value, GetType(SectionViewStyle))
            End Set
        End Property
        Public Overridable Property VerticalScale As Double
            Get
                Return pVerticalScale
            End Get
            Set(value As Double)
                If value <= 0 Then Throw New ArgumentException("The vertical scale must be positive")
                pVerticalScale = value
            End Set
        End Property
        ''' <summary>Refreshes the display: the stand-in shows nothing, so there is nothing to do.</summary>
        Public Overrides Sub Update()
        End Sub
    End Class

    ''' <summary>The bands of a section view, top to bottom as listed.</summary>
    Public Class IAeccSectionViewBandSet
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSectionViewBandSetItem)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' <summary>A new band at the index (Count appends); later bands move up. Its gap is 0.</summary>
        Public Overridable Function Insert(Index As Integer, BandStyle As Object, Section1 As Object, Section2 As Object) As IAeccSectionViewBandSetItem
            If Index < 0 OrElse Index > Items.Count Then Throw New ArgumentOutOfRangeException(NameOf(Index))
            Dim bs = TryCast(BandStyle, AeccBandStyle)
            If bs Is Nothing Then Throw New ArgumentException("Not a band style")
            Dim item As New IAeccSectionViewBandSetItem With {.pBandStyle = bs, .Section1 = Section1, .Section2 = Section2}
            Items.Insert(Index, item)
            Return item
        End Function
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSectionViewBandSetItem
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSectionViewBandSetItem
        Inherits IAeccBandSetItem
        Public Overridable Property Section1 As Object
        Public Overridable Property Section2 As Object
    End Class

    ''' <summary>A section view band style set: the bands (band style class, band style, gap) it gives a new view.</summary>
    Public Class IAeccSectionViewBandStyleSet
        Inherits StandIn.StyleSet
    End Class

    Public Class IAeccSectionViewBandStyleSets
        Inherits StandIn.StyleCollection(Of IAeccSectionViewBandStyleSet)
    End Class

    ''' <summary>The section views of a sample line (erased ones left out).</summary>
    Public Class IAeccSectionViews
        Inherits StandIn.OwnedCollection(Of IAeccSectionView)
        Friend SampleLine As IAeccSampleLine
        ''' <summary>
        ''' A new view of the sample line's sections with its lower left corner at Location (an array of Doubles), on the
        ''' layer (made when missing); style and band set are COM styles or style names; its vertical scale is the
        ''' style's vertical exaggeration. A name another section view of the drawing has (any case) throws.
        ''' </summary>
        Public Overridable Function Add(Name As String, Layer As String, Location As Object, Style As Object, BandSet As Object) As IAeccSectionView
            Dim db = SampleLine.DbObject.Database
            IAeccSectionView.CheckName(db, Name, Nothing)
            Dim viewStyle = CivilStyleArgs.StyleArg(Of IAeccSectionViewStyle)(db, Style, GetType(SectionViewStyle))
            Dim bands = CivilStyleArgs.StyleArg(Of IAeccSectionViewBandStyleSet)(db, BandSet, GetType(SectionViewBandStyleSet))
            Dim view As New AeccSectionView With {.SampleLine = SampleLine, .Name = Name, .Origin = CivilStyleArgs.PointArg(Location),
                                                 .Style = viewStyle, .VerticalScale = viewStyle.GraphStyle.VerticalExaggeration}
            For Each e In bands.Entries
                view.BandSet.Insert(view.BandSet.Count, SectionParts.EntryStyle(db, e).AcadObject, Nothing, Nothing).Gap = e.Value
            Next
            SectionParts.EnsureLayer(db, Layer)
            StandIn.Civil.Register(db, view, "AeccDbGraphCrossSection", "AECC_GRAPH_CROSS_SECTION", Layer)
            Items.Add(view)
            Return view
        End Function
    End Class

    Public Class AeccSectionView
        Inherits IAeccSectionView
    End Class

    ''' <summary>A section view style: its axes' tick intervals and its graph settings, kept with the style.</summary>
    Public Class IAeccSectionViewStyle
        Inherits StandIn.ViewStyle
        Public Sub New()
            MyBase.New(5, 1, 10, 1)
        End Sub
    End Class

    Public Class IAeccSectionViewStyles
        Inherits StandIn.StyleCollection(Of AeccSectionViewStyle)
    End Class

    Public Class IAeccGroupPlotStyle
        Inherits IAeccStyle
    End Class

    Public Class AeccGroupPlotStyle
        Inherits IAeccGroupPlotStyle
    End Class

    Public Class IAeccGroupPlotStyles
        Inherits StandIn.StyleCollection(Of AeccGroupPlotStyle)
    End Class

    Public Class IAeccSheetStyle
        Inherits IAeccStyle
    End Class

    Public Class IAeccSheetStyles
        Inherits StandIn.StyleCollection(Of IAeccSheetStyle)
    End Class

End Namespace

Namespace StandIn

    Friend Module SectionParts
        Friend Sub EnsureLayer(db As Autodesk.AutoCAD.DatabaseServices.Database, name As String)
            If Not String.IsNullOrEmpty(name) AndAlso Not db.Layers.Has(name) Then db.Layers.Add(New Autodesk.AutoCAD.DatabaseServices.LayerTableRecord With {.Name = name})
        End Sub
        ''' <summary>The drawing's style a label or band style set entry names (Kind: its managed class); a missing one throws.</summary>
        Friend Function EntryStyle(db As Autodesk.AutoCAD.DatabaseServices.Database, e As StyleSetEntry) As StyleBase
            Dim kind As Type = GetType(StyleBase).Assembly.GetType(GetType(StyleBase).Namespace & "." & e.Kind)
            Dim s As StyleBase = If(kind Is Nothing, Nothing, CivilStyleArgs.FindStyle(db, kind, e.StyleName))
            If s Is Nothing Then Throw New System.Runtime.InteropServices.COMException("The style set names a missing style: " & e.Kind & " " & e.StyleName)
            Return s
        End Function
    End Module

End Namespace
