' Plain stand-in for the Civil COM interop (Autodesk.AECC.Interop.Land), second half of the types: not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so that one object converts to each
' type the plug-in casts it to; members without behaviour yet throw NotImplementedException.
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AECC.Interop.Land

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

    Public Class IAeccProfilePVIs
        Public Overridable Function Add(Station As Double, Elevation As Double, CurveType As AeccProfilePVICurveType, Optional Param1 As Object = Nothing, Optional Param2 As Object = Nothing) As Object
            Throw New NotImplementedException("IAeccProfilePVIs.Add")
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Throw New NotImplementedException("IAeccProfilePVIs.Count")
            End Get
        End Property
    End Class

    Public Class IAeccProfiles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccProfile)
        Public Overridable Function Add(Name As String, ProfileType As AeccProfileType, ProfileStyle As Object) As AeccProfile
            Throw New NotImplementedException("IAeccProfiles.Add")
        End Function
        Public Overridable Function AddFromSurface(Name As String, ProfileType As AeccProfileType, ProfileStyle As Object, Surface As Object, SampleStartStation As Double, SampleEndStation As Double, LayerName As String) As AeccProfile
            Throw New NotImplementedException("IAeccProfiles.AddFromSurface")
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccProfile
            Get
                If TypeOf Index Is String Then
                    Dim found As AeccProfile = Items.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New ArgumentException("IAeccProfiles: no item named " & CStr(Index))
                    Return found
                End If
                Return Items(CInt(Index))
            End Get
        End Property
        Public Overridable Sub Remove(Index As Object)
            Throw New NotImplementedException("IAeccProfiles.Remove")
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccProfileStyle
        Inherits AcadObject
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccProfileStyle.ExportTo")
        End Sub
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccProfileStyles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccProfileStyle)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccProfileStyle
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
        Public Overridable ReadOnly Property BandSet As IAeccProfileViewBandSet
            Get
                Throw New NotImplementedException("IAeccProfileView.BandSet")
            End Get
        End Property
        Public Overridable Property Description As String = ""
        Public Overridable Property ElevationLocked As Boolean
        Public Overridable Property ElevationMax As Double
        Public Overridable Property ElevationMin As Double
        Public Overridable Property Name As String = ""
        Public Overridable ReadOnly Property [Overrides] As IAeccProfileOverrides
            Get
                Throw New NotImplementedException("IAeccProfileView.Overrides")
            End Get
        End Property
        Public Overridable ReadOnly Property Parent As Object
            Get
                Throw New NotImplementedException("IAeccProfileView.Parent")
            End Get
        End Property
        Public Overridable Property Style As IAeccProfileViewStyle
        Public Overridable Property StyleName As String = ""
        Public Overridable Property VerticalScale As Double
    End Class

    Public Class IAeccProfileViewBandSet
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccProfileViewBandSetItem)
        Public Overridable Function Add(BandStyle As Object, Alignment As Object, Profile1 As Object, Profile2 As Object) As IAeccProfileViewBandSetItem
            Throw New NotImplementedException("IAeccProfileViewBandSet.Add")
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Overridable Function Insert(Index As Integer, BandStyle As Object, Alignment As Object, Profile1 As Object, Profile2 As Object) As IAeccProfileViewBandSetItem
            Throw New NotImplementedException("IAeccProfileViewBandSet.Insert")
        End Function
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccProfileViewBandSetItem
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Overridable Sub Remove(Index As Object)
            Throw New NotImplementedException("IAeccProfileViewBandSet.Remove")
        End Sub
        Public Overridable Sub Swap(Index1 As Integer, Index2 As Integer)
            Throw New NotImplementedException("IAeccProfileViewBandSet.Swap")
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccProfileViewBandSetItem
        Inherits IAeccBandSetItem
        Public Overridable ReadOnly Property Alignment As IAeccAlignment
            Get
                Throw New NotImplementedException("IAeccProfileViewBandSetItem.Alignment")
            End Get
        End Property
        Public Overridable Property Profile1 As IAeccProfile
    End Class

    Public Class IAeccProfileViewBandStyles
        Public Overridable ReadOnly Property HorizontalGeometryBandStyles As IAeccBandStyles
            Get
                Throw New NotImplementedException("IAeccProfileViewBandStyles.HorizontalGeometryBandStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileDataBandStyles As IAeccBandStyles
            Get
                Throw New NotImplementedException("IAeccProfileViewBandStyles.ProfileDataBandStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property SuperElevationBandStyles As IAeccBandStyles
            Get
                Throw New NotImplementedException("IAeccProfileViewBandStyles.SuperElevationBandStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property VerticalGeometryBandStyles As IAeccBandStyles
            Get
                Throw New NotImplementedException("IAeccProfileViewBandStyles.VerticalGeometryBandStyles")
            End Get
        End Property
    End Class

    Public Class IAeccProfileViewBandStyleSet
        Inherits AcadObject
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccProfileViewBandStyleSet.ExportTo")
        End Sub
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccProfileViews
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccProfileView)
        Public Overridable Function Add(Name As String, Layer As String, Location As Object, Style As Object, BandSet As Object) As IAeccProfileView
            Throw New NotImplementedException("IAeccProfileViews.Add")
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccProfileView
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccProfileViewStyle
        Inherits AcadObject
        Public Overridable ReadOnly Property BottomAxis As IAeccAxisStyle
            Get
                Throw New NotImplementedException("IAeccProfileViewStyle.BottomAxis")
            End Get
        End Property
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccProfileViewStyle.ExportTo")
        End Sub
        Public Overridable ReadOnly Property GraphStyle As IAeccGraphStyle
            Get
                Throw New NotImplementedException("IAeccProfileViewStyle.GraphStyle")
            End Get
        End Property
        Public Overridable ReadOnly Property LeftAxis As IAeccAxisStyle
            Get
                Throw New NotImplementedException("IAeccProfileViewStyle.LeftAxis")
            End Get
        End Property
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccProfileViewStyles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccProfileViewStyle)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccProfileViewStyle
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccPropertyDouble
        Public Overridable Property Value As Double
    End Class

    Public Class IAeccPropertyString
        Public Overridable Property Value As String = ""
    End Class

    Public Class IAeccSampledSurface
        Public Overridable Property Sample As Boolean
        Public Overridable ReadOnly Property Surface As Object
            Get
                Throw New NotImplementedException("IAeccSampledSurface.Surface")
            End Get
        End Property
        Public Overridable Property UpdateMode As AeccSectionStateType
    End Class

    Public Class IAeccSampledSurfaces
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSampledSurface)
        Public Overridable Function Add(Surface As Object, SectionStyle As Object) As IAeccSampledSurface
            Throw New NotImplementedException("IAeccSampledSurfaces.Add")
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
            Throw New NotImplementedException("IAeccSampledSurfaces.RemoveAll")
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSampleLine
        Inherits AcadEntity
        Public Overridable Property LockToStation As Boolean
        Public Overridable Property Name As String = ""
        Public Overridable ReadOnly Property Parent As Object
            Get
                Throw New NotImplementedException("IAeccSampleLine.Parent")
            End Get
        End Property
        Public Overridable ReadOnly Property Sections As IAeccSections
            Get
                Throw New NotImplementedException("IAeccSampleLine.Sections")
            End Get
        End Property
        Public Overridable ReadOnly Property SectionViews As IAeccSectionViews
            Get
                Throw New NotImplementedException("IAeccSampleLine.SectionViews")
            End Get
        End Property
        Public Overridable ReadOnly Property Station As Double
            Get
                Throw New NotImplementedException("IAeccSampleLine.Station")
            End Get
        End Property
        Public Overridable Property Style As IAeccSampleLineStyle
        Public Overridable Property StyleName As String = ""
        Public Overridable ReadOnly Property Vertices As IAeccSampleLineVertices
            Get
                Throw New NotImplementedException("IAeccSampleLine.Vertices")
            End Get
        End Property
    End Class

    Public Class IAeccSampleLineGroup
        Inherits AcadEntity
        Public Overridable Sub CreateSectionsAtSampleLine(SampleLine As Object)
            Throw New NotImplementedException("IAeccSampleLineGroup.CreateSectionsAtSampleLine")
        End Sub
        Public Overridable ReadOnly Property LabelGroups As IAeccSampleLineLabelGroups
            Get
                Throw New NotImplementedException("IAeccSampleLineGroup.LabelGroups")
            End Get
        End Property
        Public Overridable ReadOnly Property SampledSurfaces As IAeccSampledSurfaces
            Get
                Throw New NotImplementedException("IAeccSampleLineGroup.SampledSurfaces")
            End Get
        End Property
        Public Overridable ReadOnly Property SampleLines As IAeccSampleLines
            Get
                Throw New NotImplementedException("IAeccSampleLineGroup.SampleLines")
            End Get
        End Property
    End Class

    Public Class IAeccSampleLineGroups
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSampleLineGroup)
        Public Overridable Function Add(Name As String, Layer As String, GroupPlotStyle As Object, SampleLineStyle As Object, SampleLineLabelStyle As Object) As IAeccSampleLineGroup
            Throw New NotImplementedException("IAeccSampleLineGroups.Add")
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSampleLineGroup
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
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

    Public Class IAeccSampleLines
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSampleLine)
        Public Overridable Function AddByPolyline(Name As String, Polyline As Object, ErasePolyline As Boolean) As IAeccSampleLine
            Throw New NotImplementedException("IAeccSampleLines.AddByPolyline")
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSampleLine
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSampleLineStyle
        Inherits AcadObject
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccSampleLineStyle.ExportTo")
        End Sub
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccSampleLineStyles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccSampleLineStyle)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccSampleLineStyle
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSampleLineVertex
        Public Overridable ReadOnly Property Location As Object
            Get
                Throw New NotImplementedException("IAeccSampleLineVertex.Location")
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
        Public Overridable ReadOnly Property LabelGroups(SectionView As Object) As IAeccSectionLabelGroups
            Get
                Throw New NotImplementedException("IAeccSection.LabelGroups")
            End Get
        End Property
        Public Overridable Property Name As String = ""
        Public Overridable ReadOnly Property Parent As Object
            Get
                Throw New NotImplementedException("IAeccSection.Parent")
            End Get
        End Property
        Public Overridable Property Style As IAeccSectionStyle
        Public Overridable Property StyleName As String = ""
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
            Throw New NotImplementedException("IAeccSectionLabelGroups.Remove")
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSectionLabelStyles
        Public Overridable ReadOnly Property MajorOffsetLabelStyles As IAeccLabelStyles
            Get
                Throw New NotImplementedException("IAeccSectionLabelStyles.MajorOffsetLabelStyles")
            End Get
        End Property
    End Class

    Public Class IAeccSectionLabelStyleSet
        Inherits AcadObject
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccSectionLabelStyleSet.ExportTo")
        End Sub
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccSectionOverride
        Public Overridable Property Draw As Boolean
        Public Overridable Sub ImportLabelSet(LabelSet As Object)
            Throw New NotImplementedException("IAeccSectionOverride.ImportLabelSet")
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

    Public Class IAeccSections
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccSection)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccSection
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSectionStyle
        Inherits AcadObject
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccSectionStyle.ExportTo")
        End Sub
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccSectionStyles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccSectionStyle)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccSectionStyle
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSectionView
        Inherits AcadEntity
        Public Overridable ReadOnly Property BandSet As IAeccSectionViewBandSet
            Get
                Throw New NotImplementedException("IAeccSectionView.BandSet")
            End Get
        End Property
        Public Overridable Property Name As String = ""
        Public Overridable ReadOnly Property [Overrides] As IAeccSectionOverrides
            Get
                Throw New NotImplementedException("IAeccSectionView.Overrides")
            End Get
        End Property
        Public Overridable ReadOnly Property Parent As Object
            Get
                Throw New NotImplementedException("IAeccSectionView.Parent")
            End Get
        End Property
        Public Overridable Property Style As IAeccSectionViewStyle
        Public Overridable Property StyleName As String = ""
        Public Overridable Property VerticalScale As Double
    End Class

    Public Class IAeccSectionViewBandSet
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSectionViewBandSetItem)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Overridable Function Insert(Index As Integer, BandStyle As Object, Section1 As Object, Section2 As Object) As IAeccSectionViewBandSetItem
            Throw New NotImplementedException("IAeccSectionViewBandSet.Insert")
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
    End Class

    Public Class IAeccSectionViewBandStyleSet
        Inherits AcadObject
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccSectionViewBandStyleSet.ExportTo")
        End Sub
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccSectionViews
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSectionView)
        Public Overridable Function Add(Name As String, Layer As String, Location As Object, Style As Object, BandSet As Object) As IAeccSectionView
            Throw New NotImplementedException("IAeccSectionViews.Add")
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSectionView
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSectionViewStyle
        Inherits AcadObject
        Public Overridable ReadOnly Property BottomAxis As IAeccAxisStyle
            Get
                Throw New NotImplementedException("IAeccSectionViewStyle.BottomAxis")
            End Get
        End Property
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccSectionViewStyle.ExportTo")
        End Sub
        Public Overridable ReadOnly Property GraphStyle As IAeccGraphStyle
            Get
                Throw New NotImplementedException("IAeccSectionViewStyle.GraphStyle")
            End Get
        End Property
        Public Overridable ReadOnly Property LeftAxis As IAeccAxisStyle
            Get
                Throw New NotImplementedException("IAeccSectionViewStyle.LeftAxis")
            End Get
        End Property
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccSectionViewStyles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccSectionViewStyle)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccSectionViewStyle
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSettingsDrawing
        Public Overridable ReadOnly Property LabelStyleDefaults As IAeccLabelStyleDefaults
            Get
                Throw New NotImplementedException("IAeccSettingsDrawing.LabelStyleDefaults")
            End Get
        End Property
        Public Overridable ReadOnly Property UnitZoneSettings As IAeccSettingsUnitZone
            Get
                Throw New NotImplementedException("IAeccSettingsDrawing.UnitZoneSettings")
            End Get
        End Property
    End Class

    Public Class IAeccSettingsRoot
        Public Overridable ReadOnly Property DrawingSettings As IAeccSettingsDrawing
            Get
                Throw New NotImplementedException("IAeccSettingsRoot.DrawingSettings")
            End Get
        End Property
    End Class

    Public Class IAeccSettingsUnitZone
        Public Overridable ReadOnly Property DrawingScale As Double
            Get
                Throw New NotImplementedException("IAeccSettingsUnitZone.DrawingScale")
            End Get
        End Property
    End Class

    Public Class IAeccSheetStyle
        Inherits AcadObject
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccSheetStyle.ExportTo")
        End Sub
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccSite
        Inherits AcadObject
        Public Overridable ReadOnly Property Alignments As IAeccAlignments
            Get
                Throw New NotImplementedException("IAeccSite.Alignments")
            End Get
        End Property
        Public Overridable ReadOnly Property Name As String
            Get
                Throw New NotImplementedException("IAeccSite.Name")
            End Get
        End Property
    End Class

    Public Class IAeccSites
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSite)
        Public Overridable Function Add(Name As String) As IAeccSite
            Throw New NotImplementedException("IAeccSites.Add")
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSite
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSurface
        Inherits AcadEntity
        Public Overridable ReadOnly Property Boundaries As AeccSurfaceBoundaries
            Get
                Throw New NotImplementedException("IAeccSurface.Boundaries")
            End Get
        End Property
        Public Overridable Sub Move(FromPoint As Object, ToPoint As Object)
            Throw New NotImplementedException("IAeccSurface.Move")
        End Sub
        Public Overridable Property Name As String = ""
        Public Overridable Sub Rebuild()
            Throw New NotImplementedException("IAeccSurface.Rebuild")
        End Sub
        Public Overridable Function SampleElevations(StartX As Double, StartY As Double, EndX As Double, EndY As Double) As Object
            Throw New NotImplementedException("IAeccSurface.SampleElevations")
        End Function
        Public Overridable Property StyleName As String = ""
    End Class

    Public Class IAeccSurfaceBoundaries
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccSurfaceBoundary)
        Public Overridable Function Add(pBoundaryEntity As Object, Name As String, Type As AeccBoundaryType, NonDestructiveBreakline As Boolean, MidOrdinateDistance As Double) As AeccSurfaceBoundary
            Throw New NotImplementedException("IAeccSurfaceBoundaries.Add")
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Overridable Sub Remove(Index As Object, DeleteFrom As AeccDeleteDefinitionFromType)
            Throw New NotImplementedException("IAeccSurfaceBoundaries.Remove")
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class AeccSurfaceBoundaries
        Inherits IAeccSurfaceBoundaries
    End Class

    Public Class IAeccSurfaceBoundary
    End Class

    Public Class AeccSurfaceBoundary
        Inherits IAeccSurfaceBoundary
    End Class

    Public Class IAeccSurfaceBoundaryStyle
        Public Overridable Property Display3dType As AeccDisplay3dType
        Public Overridable Property DisplayInteriorBoundaries As Boolean
        Public Overridable ReadOnly Property DisplayStyle2d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceBoundaryStyle.DisplayStyle2d")
            End Get
        End Property
        Public Overridable ReadOnly Property DisplayStyle3d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceBoundaryStyle.DisplayStyle3d")
            End Get
        End Property
    End Class

    Public Class IAeccSurfaceBreakline
        Public Overridable ReadOnly Property Description As String
            Get
                Throw New NotImplementedException("IAeccSurfaceBreakline.Description")
            End Get
        End Property
    End Class

    Public Class IAeccSurfaceContourStyle
        Public Overridable Property Display3dType As AeccDisplay3dType
        Public Overridable ReadOnly Property MajorContourDisplayStyle2d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceContourStyle.MajorContourDisplayStyle2d")
            End Get
        End Property
        Public Overridable ReadOnly Property MajorContourDisplayStyle3d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceContourStyle.MajorContourDisplayStyle3d")
            End Get
        End Property
        Public Overridable Property MajorContourInterval As Double
        Public Overridable ReadOnly Property MinorContourDisplayStyle2d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceContourStyle.MinorContourDisplayStyle2d")
            End Get
        End Property
        Public Overridable ReadOnly Property MinorContourDisplayStyle3d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceContourStyle.MinorContourDisplayStyle3d")
            End Get
        End Property
        Public Overridable Property MinorContourInterval As Double
        Public Overridable Property SmoothContours As Boolean
        Public Overridable Property SmoothingFactor As Integer
        Public Overridable ReadOnly Property UserContourDisplayStyle2d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceContourStyle.UserContourDisplayStyle2d")
            End Get
        End Property
        Public Overridable ReadOnly Property UserContourDisplayStyle3d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceContourStyle.UserContourDisplayStyle3d")
            End Get
        End Property
    End Class

    Public Class IAeccSurfaceGridStyle
        Public Overridable Property Display3dType As AeccDisplay3dType
        Public Overridable ReadOnly Property DisplayStyle2d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceGridStyle.DisplayStyle2d")
            End Get
        End Property
        Public Overridable ReadOnly Property DisplayStyle3d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceGridStyle.DisplayStyle3d")
            End Get
        End Property
        Public Overridable Property PrimaryGridInterval As Double
        Public Overridable Property SecondaryGridInterval As Double
        Public Overridable Property UsePrimaryGrid As Boolean
    End Class

    Public Class IAeccSurfaceLabelStyles
        Public Overridable ReadOnly Property ContourLabelStyles As IAeccLabelStyles
            Get
                Throw New NotImplementedException("IAeccSurfaceLabelStyles.ContourLabelStyles")
            End Get
        End Property
    End Class

    Public Class IAeccSurfaces
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccSurface)
        Public Overridable Function AddTinSurface(CreationData As AeccTinCreationData) As AeccTinSurface
            Throw New NotImplementedException("IAeccSurfaces.AddTinSurface")
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccSurface
            Get
                If TypeOf Index Is String Then
                    Dim found As AeccSurface = Items.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New ArgumentException("IAeccSurfaces: no item named " & CStr(Index))
                    Return found
                End If
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSurfaceSlopeArrowStyle
        Public Overridable Property ArrowScale As Double
        Public Overridable Property Display3dType As AeccDisplay3dType
        Public Overridable ReadOnly Property DisplayStyle2d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceSlopeArrowStyle.DisplayStyle2d")
            End Get
        End Property
        Public Overridable ReadOnly Property DisplayStyle3d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceSlopeArrowStyle.DisplayStyle3d")
            End Get
        End Property
    End Class

    Public Class IAeccSurfaceSlopeStyle
        Public Overridable Property Display3dType As AeccDisplay3dType
    End Class

    Public Class IAeccSurfaceStyle
        Inherits AcadObject
        Public Overridable ReadOnly Property BoundaryStyle As IAeccSurfaceBoundaryStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceStyle.BoundaryStyle")
            End Get
        End Property
        Public Overridable ReadOnly Property ContourStyle As IAeccSurfaceContourStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceStyle.ContourStyle")
            End Get
        End Property
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccSurfaceStyle.ExportTo")
        End Sub
        Public Overridable ReadOnly Property GridStyle As IAeccSurfaceGridStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceStyle.GridStyle")
            End Get
        End Property
        Public Overridable Property Name As String = ""
        Public Overridable ReadOnly Property SlopeArrowStyle As IAeccSurfaceSlopeArrowStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceStyle.SlopeArrowStyle")
            End Get
        End Property
        Public Overridable ReadOnly Property SlopeStyle As IAeccSurfaceSlopeStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceStyle.SlopeStyle")
            End Get
        End Property
        Public Overridable ReadOnly Property TriangleStyle As IAeccSurfaceTriangleStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceStyle.TriangleStyle")
            End Get
        End Property
    End Class

    Public Class IAeccSurfaceStyles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccSurfaceStyle)
        Public Overridable Function Add(Name As String) As AeccSurfaceStyle
            Throw New NotImplementedException("IAeccSurfaceStyles.Add")
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccSurfaceStyle
            Get
                If TypeOf Index Is String Then
                    Dim found As AeccSurfaceStyle = Items.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New ArgumentException("IAeccSurfaceStyles: no item named " & CStr(Index))
                    Return found
                End If
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSurfaceTriangleStyle
        Public Overridable Property Display3dType As AeccDisplay3dType
        Public Overridable ReadOnly Property DisplayStyle2d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceTriangleStyle.DisplayStyle2d")
            End Get
        End Property
        Public Overridable ReadOnly Property DisplayStyle3d As IAeccDisplayStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceTriangleStyle.DisplayStyle3d")
            End Get
        End Property
    End Class

    Public Class IAeccTickStyle
        Public Overridable Property Interval As Double
    End Class

    Public Class IAeccTinSurface
        Inherits AeccSurface
        Public Overridable Sub AddPointMultiple(Points As Object)
            Throw New NotImplementedException("IAeccTinSurface.AddPointMultiple")
        End Sub
        Public Overridable ReadOnly Property Breaklines As AeccSurfaceBreaklines
            Get
                Throw New NotImplementedException("IAeccTinSurface.Breaklines")
            End Get
        End Property
        Public Overridable ReadOnly Property DefinitionProperties As AeccTinSurfaceDefinitionProperties
            Get
                Throw New NotImplementedException("IAeccTinSurface.DefinitionProperties")
            End Get
        End Property
        Public Overridable Function FindElevationAtXY(X As Double, Y As Double) As Double
            Throw New NotImplementedException("IAeccTinSurface.FindElevationAtXY")
        End Function
        Public Overridable ReadOnly Property OutputTriangles As Object
            Get
                Throw New NotImplementedException("IAeccTinSurface.OutputTriangles")
            End Get
        End Property
    End Class

End Namespace
