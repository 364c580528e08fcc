' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): sites, alignments, their styles and station label sets. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to. An alignment is carried by a managed Autodesk.Civil.DatabaseServices.Alignment (a
' curve); its stations start at ReferencePointStation at its start point; a positive offset lies to the right.
' A new alignment gets the station labels its label style set lists, each a drawing object of its own.
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.DatabaseServices.Styles
Imports StandIn

Namespace Autodesk.AECC.Interop.Land

    Public Class AeccAlignment
        Inherits IAeccAlignment
    End Class

    Public Class AeccAlignmentStyle
        Inherits IAeccAlignmentStyle
    End Class

    Public Class IAeccAlignment
        Inherits AcadEntity
        Private pName As String = ""
        Private pEntities As IAeccAlignmentEntities
        Private ReadOnly pLabelSet As New IAeccAlignmentLabelSet
        Private pProfiles As IAeccProfiles
        Private pProfileViews As IAeccProfileViews
        Private pSampleLineGroups As IAeccSampleLineGroups
        Friend ReadOnly Property Path As Autodesk.Civil.DatabaseServices.Alignment
            Get
                Return CType(DbObject, Autodesk.Civil.DatabaseServices.Alignment)
            End Get
        End Property
        Public Overridable ReadOnly Property EndingStation As Double
            Get
                Return StartingStation + Length
            End Get
        End Property
        Public Overridable ReadOnly Property Entities As IAeccAlignmentEntities
            Get
                If pEntities Is Nothing Then pEntities = New IAeccAlignmentEntities With {.Path = Path}
                Return pEntities
            End Get
        End Property
        Public Overridable ReadOnly Property LabelSet As IAeccAlignmentLabelSet
            Get
                Return pLabelSet
            End Get
        End Property
        Public Overridable ReadOnly Property Length As Double
            Get
                Return Path.TotalLength
            End Get
        End Property
        ''' <summary>The name; another alignment of the drawing with the same name (any case) makes the setter throw.</summary>
        Public Overridable Property Name As String
            Get
                Return pName
            End Get
            Set(value As String)
                If DbObject IsNot Nothing Then CheckName(DbObject.Database, value, Me)
                pName = value
            End Set
        End Property
        Public Overridable ReadOnly Property Profiles As IAeccProfiles
            Get
                If pProfiles Is Nothing Then pProfiles = New IAeccProfiles With {.Alignment = Me}
                Return pProfiles
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileViews As IAeccProfileViews
            Get
                If pProfileViews Is Nothing Then pProfileViews = New IAeccProfileViews With {.Alignment = Me}
                Return pProfileViews
            End Get
        End Property
        Public Overridable Property ReferencePointStation As Double
        Public Overridable ReadOnly Property SampleLineGroups As IAeccSampleLineGroups
            Get
                If pSampleLineGroups Is Nothing Then pSampleLineGroups = New IAeccSampleLineGroups With {.Alignment = Me}
                Return pSampleLineGroups
            End Get
        End Property
        Public Overridable ReadOnly Property StartingStation As Double
            Get
                Return ReferencePointStation
            End Get
        End Property
        Public Overridable Property Style As IAeccAlignmentStyle
        Public Overridable ReadOnly Property StyleName As String
            Get
                Return If(Style Is Nothing, "", Style.Name)
            End Get
        End Property
        ''' <summary>A new polyline in model space along the alignment (on its layer); returns its COM object.</summary>
        Public Overridable Function GetLWPolyline() As Object
            Dim pl = CType(Path.Create(Path.Vertices(), Path.Entities.Select(Function(e) e.Bulge).ToList(), False), Autodesk.AutoCAD.DatabaseServices.Polyline)
            pl.Layer = Layer
            DbObject.Database.ModelSpace.AppendEntity(pl)
            Return pl.AcadObject
        End Function
        Public Overridable Sub PointLocation(Station As Double, Offset As Double, ByRef Easting As Double, ByRef Northing As Double)
            Dim dir As Autodesk.AutoCAD.Geometry.Vector3d
            Dim p = Path.PointAt(Station - StartingStation, dir)
            Easting = p.X + dir.Y * Offset
            Northing = p.Y - dir.X * Offset
        End Sub
        ''' <summary>Station of the alignment point nearest to the plan point, and the point's offset from it.</summary>
        Public Overridable Sub StationOffset(Easting As Double, Northing As Double, ByRef Station As Double, ByRef Offset As Double)
            Station = StartingStation + Path.DistanceAndOffset(New Autodesk.AutoCAD.Geometry.Point3d(Easting, Northing, 0), Offset)
        End Sub
        ''' <summary>Refreshes the display: the stand-in shows nothing, so there is nothing to do.</summary>
        Public Overrides Sub Update()
        End Sub
        Friend Shared Sub CheckName(db As Autodesk.AutoCAD.DatabaseServices.Database, name As String, self As IAeccAlignment)
            If String.IsNullOrWhiteSpace(name) Then Throw New ArgumentException("Alignment name is empty")
            If StandIn.Civil.ComObjects(Of IAeccAlignment)(db).Any(Function(a) a IsNot self AndAlso String.Equals(a.Name, name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New System.Runtime.InteropServices.COMException("An alignment named " & name & " exists")
            End If
        End Sub
    End Class

    ''' <summary>The entities of an alignment; Ids count up from 1.</summary>
    Public Class IAeccAlignmentEntities
        Friend Path As Autodesk.Civil.DatabaseServices.Alignment
        Public Overridable Function AddFixedLine1(StartPoint As Object, EndPoint As Object) As IAeccAlignmentTangent
            Return Add(Path.Entities.Count, StartPoint, EndPoint)
        End Function
        ''' <summary>A tangent after the entity with that Id; it runs on from that entity's end.</summary>
        Public Overridable Function AddFixedLine3(PreviousEntityId As Integer, StartPoint As Object, EndPoint As Object) As IAeccAlignmentTangent
            Dim i As Integer = Path.Entities.FindIndex(Function(e) e.Id = PreviousEntityId)
            If i < 0 Then Throw New ArgumentException("No alignment entity with Id " & PreviousEntityId)
            Return Add(i + 1, StartPoint, EndPoint)
        End Function
        Private Function Add(index As Integer, StartPoint As Object, EndPoint As Object) As IAeccAlignmentTangent
            Dim a = CivilStyleArgs.PointArg(StartPoint), b = CivilStyleArgs.PointArg(EndPoint)
            Dim e As New AlignmentEntity With {
                .Id = If(Path.Entities.Count = 0, 1, Path.Entities.Max(Function(x) x.Id) + 1),
                .StartPoint = New Autodesk.AutoCAD.Geometry.Point3d(a.X, a.Y, 0),
                .EndPoint = New Autodesk.AutoCAD.Geometry.Point3d(b.X, b.Y, 0)}
            Path.Entities.Insert(index, e)
            Return New IAeccAlignmentTangent With {.Entity = e}
        End Function
    End Class

    Public Class IAeccAlignmentLabelSet
        Private ReadOnly pMajor As New IAeccLabelMajorStationSet
        Private ReadOnly pMinor As New IAeccLabelMinorStationSet
        Public Overridable ReadOnly Property MajorStationLabelSet As IAeccLabelMajorStationSet
            Get
                Return pMajor
            End Get
        End Property
        Public Overridable ReadOnly Property MinorStationLabelSet As IAeccLabelMinorStationSet
            Get
                Return pMinor
            End Get
        End Property
    End Class

    Public Class IAeccAlignmentLabelStyles
        Friend Db As Autodesk.AutoCAD.DatabaseServices.Database
        Public Overridable ReadOnly Property MajorStationLabelStyles As IAeccLabelStyles
            Get
                Return New IAeccLabelStyles With {.Db = Db, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.MajorStationLabelStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property MinorStationLabelStyles As IAeccLabelStyles
            Get
                Return New IAeccLabelStyles With {.Db = Db, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.MinorStationLabelStyle)}
            End Get
        End Property
    End Class

    ''' <summary>An alignment label style set: the station labels (Major/Minor, label style, increment) it gives an alignment.</summary>
    Public Class IAeccAlignmentLabelStyleSet
        Inherits StandIn.StyleSet
    End Class

    Public Class IAeccAlignmentLabelStyleSets
        Inherits StandIn.StyleCollection(Of IAeccAlignmentLabelStyleSet)
    End Class

    ''' <summary>The alignments of a site (erased ones left out).</summary>
    Public Class IAeccAlignments
        Inherits StandIn.OwnedCollection(Of IAeccAlignment)
        Friend Site As IAeccSite
        ''' <summary>A new alignment without entities; the style and label style set are COM styles or style names.</summary>
        Public Overridable Function Add(Name As String, Layer As String, AlignmentStyle As Object, AlignmentLabelStyleSet As Object) As IAeccAlignment
            Return Create(Name, Layer, AlignmentStyle, AlignmentLabelStyleSet, New Autodesk.Civil.DatabaseServices.Alignment())
        End Function
        ''' <summary>
        ''' An alignment along the light-weight polyline with that ObjectID: one entity per segment (arcs stay arcs).
        ''' The polyline is erased when EraseExistingEntities; no curves are added between the tangents.
        ''' A polyline of no length throws.
        ''' </summary>
        Public Overridable Function AddFromPolyline(Name As String, Layer As String, PolylineObjectId As Long, AlignmentStyle As Object, AlignmentLabelStyleSet As Object, AddCurvesBetweenTangents As Boolean, EraseExistingEntities As Boolean) As IAeccAlignment
            ' AddCurvesBetweenTangents is read nowhere in this stub, whereas Civil 3D places
            ' curves between the tangents when that flag is True.
            Dim db = Site.DbObject.Database
            Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim pl As Autodesk.AutoCAD.DatabaseServices.Polyline = Nothing
            If db.TryGetObjectId(New Autodesk.AutoCAD.DatabaseServices.Handle(PolylineObjectId), id) AndAlso Not id.IsErased Then pl = TryCast(id.Obj, Autodesk.AutoCAD.DatabaseServices.Polyline)
            If pl Is Nothing Then Throw New ArgumentException("No polyline with ObjectID " & PolylineObjectId)
            If pl.Length <= 0 Then Throw New System.Runtime.InteropServices.COMException("The polyline has no length")
            Dim path As New Autodesk.Civil.DatabaseServices.Alignment()
            Dim v = pl.Vertices()
            For i As Integer = 0 To If(pl.Closed, v.Count, v.Count - 1) - 1
                path.Entities.Add(New AlignmentEntity With {.Id = i + 1, .Bulge = pl.GetBulgeAt(i),
                    .StartPoint = New Autodesk.AutoCAD.Geometry.Point3d(v(i).X, v(i).Y, 0),
                    .EndPoint = New Autodesk.AutoCAD.Geometry.Point3d(v((i + 1) Mod v.Count).X, v((i + 1) Mod v.Count).Y, 0)})
            Next
            Dim res = Create(Name, Layer, AlignmentStyle, AlignmentLabelStyleSet, path)
            If EraseExistingEntities Then pl.Erase()
            Return res
        End Function
        Private Function Create(Name As String, Layer As String, AlignmentStyle As Object, LabelStyleSet As Object, path As Autodesk.Civil.DatabaseServices.Alignment) As IAeccAlignment
            Dim db = Site.DbObject.Database
            IAeccAlignment.CheckName(db, Name, Nothing)
            Dim style = CivilStyleArgs.StyleArg(Of IAeccAlignmentStyle)(db, AlignmentStyle, GetType(AlignmentStyle))
            Dim labels = CivilStyleArgs.StyleArg(Of IAeccAlignmentLabelStyleSet)(db, LabelStyleSet, GetType(AlignmentLabelStyleSet))
            Dim a As New AeccAlignment With {.Name = Name, .Style = style}
            StandIn.Civil.Register(db, a, "AeccDbAlignment", "AECC_ALIGNMENT", Layer, path)
            For Each e In labels.Entries
                Dim major As Boolean = String.Equals(e.Kind, "Major", StringComparison.OrdinalIgnoreCase)
                Dim ls = CivilStyleArgs.FindStyle(db, If(major, GetType(MajorStationLabelStyle), GetType(MinorStationLabelStyle)), e.StyleName)
                Dim lsCom = If(ls Is Nothing, Nothing, CType(ls.AcadObject, AeccLabelStyle))
                If major Then
                    Dim item As New IAeccLabelMajorStationSetItem With {.Alignment = a, .Increment = e.Value, .Style = lsCom}
                    StandIn.Civil.Register(db, item, "AeccDbAlignmentStationLabeling", "AECC_ALIGNMENT_STATION_LABELING", a.Layer)
                    a.LabelSet.MajorStationLabelSet.Items.Add(item)
                Else
                    Dim item As New IAeccLabelMinorStationSetItem With {.Alignment = a, .Increment = e.Value, .Style = lsCom}
                    StandIn.Civil.Register(db, item, "AeccDbAlignmentMinorStationLabeling", "AECC_ALIGNMENT_MINOR_STATION_LABELING", a.Layer)
                    a.LabelSet.MinorStationLabelSet.Items.Add(item)
                End If
            Next
            Items.Add(a)
            Return a
        End Function
    End Class

    Public Class IAeccAlignmentStyle
        Inherits IAeccStyle
    End Class

    Public Class IAeccAlignmentStyles
        Inherits StandIn.StyleCollection(Of AeccAlignmentStyle)
    End Class

    Public Class IAeccAlignmentTangent
        Friend Entity As AlignmentEntity
        Public Overridable ReadOnly Property Id As Integer
            Get
                Return Entity.Id
            End Get
        End Property
    End Class

    Public Class IAeccLabelMajorStationSet
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccLabelMajorStationSetItem)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccLabelMajorStationSetItem
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The major station labels of an alignment: a drawing object that knows its alignment.</summary>
    Public Class IAeccLabelMajorStationSetItem
        Inherits AcadEntity
        Public Property Alignment As IAeccAlignment
        Public Overridable Property Increment As Double
        Public Overridable Property Style As AeccLabelStyle
    End Class

    Public Class IAeccLabelMinorStationSet
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccLabelMinorStationSetItem)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccLabelMinorStationSetItem
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The minor station labels of an alignment: a drawing object that knows its alignment.</summary>
    Public Class IAeccLabelMinorStationSetItem
        Inherits AcadEntity
        Public Property Alignment As IAeccAlignment
        Public Overridable Property Increment As Double
        Public Overridable Property Style As AeccLabelStyle
    End Class

    Public Class IAeccSite
        Inherits AcadObject
        Friend pName As String = ""
        Private pAlignments As IAeccAlignments
        Public Overridable ReadOnly Property Alignments As IAeccAlignments
            Get
                If pAlignments Is Nothing Then pAlignments = New IAeccAlignments With {.Site = Me}
                Return pAlignments
            End Get
        End Property
        Public Overridable ReadOnly Property Name As String
            Get
                Return pName
            End Get
        End Property
    End Class

    Public Class IAeccSites
        Inherits StandIn.DbCollection(Of IAeccSite)
        ''' <summary>A new site; an empty name or one a site of the drawing has (any case) throws.</summary>
        Public Overridable Function Add(Name As String) As IAeccSite
            If String.IsNullOrWhiteSpace(Name) Then Throw New ArgumentException("Site name is empty")
            If Items.Any(Function(s) String.Equals(s.Name, Name, StringComparison.OrdinalIgnoreCase)) Then Throw New System.Runtime.InteropServices.COMException("A site named " & Name & " exists")
            Return StandIn.Civil.Register(Db, New IAeccSite With {.pName = Name}, "AeccDbSite", "AECC_SITE")
        End Function
    End Class

End Namespace
