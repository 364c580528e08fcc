' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land), first half (Aecc* types and IAeccAlignment
' ... IAeccProfileOverride, plus the style collections IAeccDocument returns): not Autodesk's code. Drawing
' entities derive from AcadEntity, styles from AcadObject; each coclass interface AeccX derives from IAeccX.
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AECC.Interop.Land

    Public Class AeccAlignment
        Inherits IAeccAlignment
    End Class

    Public Class AeccAlignmentStyle
        Inherits IAeccAlignmentStyle
    End Class

    Public Class AeccBandStyle
        Inherits IAeccBandStyle
    End Class

    Public Enum AeccBandStyleType
        aeccBandStyleTypeData = 1
        aeccBandTypeData = 1
        aeccBandProfileDataStyle = 1
        aeccBandTypeCrossSectionData = 2
    End Enum

    Public Enum AeccBoundaryType
        aeccVoidBoundary = 2
        aeccInvisibleBoundary = 3
        aeccNotOverridden = 4
    End Enum

    Public Enum AeccBreaklineElevationToUseType
        aeccBreaklineElevationInterpolate = 3
    End Enum

    Public Enum AeccDeleteDefinitionFromType
        aeccDeleteDefinitionFromDefault = 0
        aeccDeleteFromSurface = 1
        aeccDeleteFromDrawingOnly = 2
    End Enum

    Public Enum AeccDisplay3dType
        aeccDisplay3dBoundaryInModelSpace = 1
        aec3dBoth = 2
    End Enum

    Public Enum AeccGraphDirectionType
        aeccToRight = 0
        aeccToLeft = 1
    End Enum

    Public Class AeccGroupPlotStyle
        Inherits IAeccGroupPlotStyle
    End Class

    Public Class AeccLabelStyle
        Inherits IAeccLabelStyle
    End Class

    Public Class AeccProfile
        Inherits IAeccProfile
        Public Overridable ReadOnly Property LabelGroups(ProfileView As Object) As IAeccProfileLabelGroups
            Get
                Throw New NotImplementedException("AeccProfile.LabelGroups")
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

    Public Class AeccProfileView
        Inherits IAeccProfileView
    End Class

    Public Class AeccProfileViewStyle
        Inherits IAeccProfileViewStyle
    End Class

    Public Class AeccPropertyDouble
        Inherits IAeccPropertyDouble
    End Class

    Public Class AeccSampleLineStyle
        Inherits IAeccSampleLineStyle
    End Class

    Public Class AeccSection
        Inherits IAeccSection
        Public Overridable Property DataType As AeccSectionDataType
        Public Overridable Property StaticDynamic As AeccSectionStateType
    End Class

    Public Enum AeccSectionDataType
        aeccSectionDataTypeSectionView = 1
    End Enum

    Public Enum AeccSectionStateType
        aeccStateDynamic = 1
    End Enum

    Public Class AeccSectionStyle
        Inherits IAeccSectionStyle
    End Class

    Public Class AeccSectionViewStyle
        Inherits IAeccSectionViewStyle
    End Class

    Public Enum AeccStyleExportConflictResolutionMethod
        AeccOverwrite = 0
        AeccRename = 1
        AeccDont = 2
    End Enum

    Public Class AeccSurface
        Inherits IAeccSurface
    End Class

    Public Class AeccSurfaceBreakline
        Inherits IAeccSurfaceBreakline
    End Class

    Public Class AeccSurfaceBreaklines
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccSurfaceBreakline)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccSurfaceBreakline
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Overridable Function AddProximityBreakline(pBreaklineEntities As Object, Description As String, MidOrdinateDistance As Double) As AeccSurfaceBreakline
            Throw New NotImplementedException("AeccSurfaceBreaklines.AddProximityBreakline")
        End Function
        Public Overridable Function AddStandardBreakline(pBreaklineEntities As Object, Description As String, MidOrdinateDistance As Double) As AeccSurfaceBreakline
            Throw New NotImplementedException("AeccSurfaceBreaklines.AddStandardBreakline")
        End Function
        Public Overridable Sub Remove(Index As Object)
            Throw New NotImplementedException("AeccSurfaceBreaklines.Remove")
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class AeccSurfaces
        Inherits IAeccSurfaces
    End Class

    Public Class AeccSurfaceStyle
        Inherits IAeccSurfaceStyle
    End Class

    Public Class AeccSurfaceStyles
        Inherits IAeccSurfaceStyles
    End Class

    Public Class AeccTinCreationData
        Public Overridable Property BaseLayer As String = ""
        Public Overridable Property Description As String = ""
        Public Overridable Property Layer As String = ""
        Public Overridable Property Name As String = ""
        Public Overridable Property Style As String = ""
    End Class

    Public Class AeccTinSurface
        Inherits IAeccTinSurface
    End Class

    Public Class AeccTinSurfaceDefinitionProperties
        Public Overridable Property AllowCrossingBreaklines As Boolean
        Public Overridable Property ElevationToUse As AeccBreaklineElevationToUseType
        Public Overridable Property ExcludeElevationsLessThan As Boolean
        Public Overridable Property LowerElevation As Double
    End Class

    Public Class IAeccAlignment
        Inherits AcadEntity
        Public Overridable ReadOnly Property EndingStation As Double
            Get
                Throw New NotImplementedException("IAeccAlignment.EndingStation")
            End Get
        End Property
        Public Overridable ReadOnly Property Entities As IAeccAlignmentEntities
            Get
                Throw New NotImplementedException("IAeccAlignment.Entities")
            End Get
        End Property
        Public Overridable ReadOnly Property LabelSet As IAeccAlignmentLabelSet
            Get
                Throw New NotImplementedException("IAeccAlignment.LabelSet")
            End Get
        End Property
        Public Overridable ReadOnly Property Length As Double
            Get
                Throw New NotImplementedException("IAeccAlignment.Length")
            End Get
        End Property
        Public Overridable Property Name As String = ""
        Public Overridable ReadOnly Property Profiles As IAeccProfiles
            Get
                Throw New NotImplementedException("IAeccAlignment.Profiles")
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileViews As IAeccProfileViews
            Get
                Throw New NotImplementedException("IAeccAlignment.ProfileViews")
            End Get
        End Property
        Public Overridable Property ReferencePointStation As Double
        Public Overridable ReadOnly Property SampleLineGroups As IAeccSampleLineGroups
            Get
                Throw New NotImplementedException("IAeccAlignment.SampleLineGroups")
            End Get
        End Property
        Public Overridable ReadOnly Property StartingStation As Double
            Get
                Throw New NotImplementedException("IAeccAlignment.StartingStation")
            End Get
        End Property
        Public Overridable Property Style As IAeccAlignmentStyle
        Public Overridable ReadOnly Property StyleName As String
            Get
                Throw New NotImplementedException("IAeccAlignment.StyleName")
            End Get
        End Property
        Public Overridable Function GetLWPolyline() As Object
            Throw New NotImplementedException("IAeccAlignment.GetLWPolyline")
        End Function
        Public Overridable Sub PointLocation(Station As Double, Offset As Double, ByRef Easting As Double, ByRef Northing As Double)
            Throw New NotImplementedException("IAeccAlignment.PointLocation")
        End Sub
    End Class

    Public Class IAeccAlignmentEntities
        Public Overridable Function AddFixedLine1(StartPoint As Object, EndPoint As Object) As IAeccAlignmentTangent
            Throw New NotImplementedException("IAeccAlignmentEntities.AddFixedLine1")
        End Function
        Public Overridable Function AddFixedLine3(PreviousEntityId As Integer, StartPoint As Object, EndPoint As Object) As IAeccAlignmentTangent
            Throw New NotImplementedException("IAeccAlignmentEntities.AddFixedLine3")
        End Function
    End Class

    Public Class IAeccAlignmentLabelSet
        Public Overridable ReadOnly Property MajorStationLabelSet As IAeccLabelMajorStationSet
            Get
                Throw New NotImplementedException("IAeccAlignmentLabelSet.MajorStationLabelSet")
            End Get
        End Property
        Public Overridable ReadOnly Property MinorStationLabelSet As IAeccLabelMinorStationSet
            Get
                Throw New NotImplementedException("IAeccAlignmentLabelSet.MinorStationLabelSet")
            End Get
        End Property
    End Class

    Public Class IAeccAlignmentLabelStyles
        Public Overridable ReadOnly Property MajorStationLabelStyles As IAeccLabelStyles
            Get
                Throw New NotImplementedException("IAeccAlignmentLabelStyles.MajorStationLabelStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property MinorStationLabelStyles As IAeccLabelStyles
            Get
                Throw New NotImplementedException("IAeccAlignmentLabelStyles.MinorStationLabelStyles")
            End Get
        End Property
    End Class

    Public Class IAeccAlignmentLabelStyleSet
        Inherits AcadObject
        Public Overridable Property Name As String = ""
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccAlignmentLabelStyleSet.ExportTo")
        End Sub
    End Class

    Public Class IAeccAlignmentLabelStyleSets
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccAlignmentLabelStyleSet)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccAlignmentLabelStyleSet
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccAlignments
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccAlignment)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccAlignment
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Overridable Function Add(Name As String, Layer As String, AlignmentStyle As Object, AlignmentLabelStyleSet As Object) As IAeccAlignment
            Throw New NotImplementedException("IAeccAlignments.Add")
        End Function
        Public Overridable Function AddFromPolyline(Name As String, Layer As String, PolylineObjectId As Long, AlignmentStyle As Object, AlignmentLabelStyleSet As Object, AddCurvesBetweenTangents As Boolean, EraseExistingEntities As Boolean) As IAeccAlignment
            Throw New NotImplementedException("IAeccAlignments.AddFromPolyline")
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccAlignmentStyle
        Inherits AcadObject
        Public Overridable Property Name As String = ""
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccAlignmentStyle.ExportTo")
        End Sub
    End Class

    Public Class IAeccAlignmentStyles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccAlignmentStyle)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccAlignmentStyle
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccAlignmentTangent
        Public Overridable ReadOnly Property Id As Integer
            Get
                Throw New NotImplementedException("IAeccAlignmentTangent.Id")
            End Get
        End Property
    End Class

    Public Class IAeccAxisStyle
        Public Overridable ReadOnly Property MajorTickStyle As IAeccTickStyle
            Get
                Throw New NotImplementedException("IAeccAxisStyle.MajorTickStyle")
            End Get
        End Property
        Public Overridable ReadOnly Property MinorTickStyle As IAeccTickStyle
            Get
                Throw New NotImplementedException("IAeccAxisStyle.MinorTickStyle")
            End Get
        End Property
    End Class

    Public Class IAeccBandHorizontalGeometryStyle
        Inherits AeccBandStyle
    End Class

    Public Class IAeccBandProfileDataStyle
        Inherits AeccBandStyle
    End Class

    Public Class IAeccBandSetItem
        Public Overridable ReadOnly Property BandStyle As AeccBandStyle
            Get
                Throw New NotImplementedException("IAeccBandSetItem.BandStyle")
            End Get
        End Property
        Public Overridable Property Gap As Double
        Public Overridable Property Location As Integer
    End Class

    Public Class IAeccBandStyle
        Inherits AcadObject
        Public Overridable Property Name As String = ""
        Public Overridable ReadOnly Property Type As AeccBandStyleType
            Get
                Throw New NotImplementedException("IAeccBandStyle.Type")
            End Get
        End Property
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccBandStyle.ExportTo")
        End Sub
    End Class

    Public Class IAeccBandStyles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccBandStyle)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccBandStyle
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccBandSuperElevationStyle
        Inherits AeccBandStyle
    End Class

    Public Class IAeccBandVerticalGeometryStyle
        Inherits AeccBandStyle
    End Class

    Public Class IAeccDatabase
        Inherits AcadDatabase
    End Class

    Public Class IAeccDisplayStyle
        Public Overridable Property Color As Object = 256
        Public Overridable Property Layer As String = ""
        Public Overridable Property Lineweight As Integer = -1
        Public Overridable Property Visible As Boolean = True
    End Class

    Public Class IAeccGraphStyle
        Public Overridable Property Direction As AeccGraphDirectionType
        Public Overridable Property VerticalExaggeration As Double = 1
    End Class

    Public Class IAeccGroupPlotStyle
        Inherits AcadObject
        Public Overridable Property Name As String = ""
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccGroupPlotStyle.ExportTo")
        End Sub
    End Class

    Public Class IAeccGroupPlotStyles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccGroupPlotStyle)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccGroupPlotStyle
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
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

    Public Class IAeccLabelMajorStationSetItem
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

    Public Class IAeccLabelMinorStationSetItem
        Public Overridable Property Increment As Double
        Public Overridable Property Style As AeccLabelStyle
    End Class

    Public Class IAeccLabelStyle
        Inherits AcadObject
        Public Overridable Property Name As String = ""
        Public Overridable ReadOnly Property TextComponents As IAeccLabelStyleTextComponents
            Get
                Throw New NotImplementedException("IAeccLabelStyle.TextComponents")
            End Get
        End Property
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccLabelStyle.ExportTo")
        End Sub
    End Class

    Public Class IAeccLabelStyleBorderComponent
        Public Overridable ReadOnly Property Gap As Object
            Get
                Throw New NotImplementedException("IAeccLabelStyleBorderComponent.Gap")
            End Get
        End Property
    End Class

    Public Class IAeccLabelStyleComponentDefaults
        Public Overridable ReadOnly Property TextHeight As AeccPropertyDouble
            Get
                Throw New NotImplementedException("IAeccLabelStyleComponentDefaults.TextHeight")
            End Get
        End Property
    End Class

    Public Class IAeccLabelStyleDefaults
        Public Overridable ReadOnly Property ComponentProperties As IAeccLabelStyleComponentDefaults
            Get
                Throw New NotImplementedException("IAeccLabelStyleDefaults.ComponentProperties")
            End Get
        End Property
    End Class

    Public Class IAeccLabelStyles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccLabelStyle)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccLabelStyle
            Get
                If TypeOf Index Is String Then
                    Dim found As AeccLabelStyle = Items.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New ArgumentException("IAeccLabelStyles: no item named " & CStr(Index))
                    Return found
                End If
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccLabelStyleTextComponent
        Public Overridable ReadOnly Property BorderStyle As IAeccLabelStyleBorderComponent
            Get
                Throw New NotImplementedException("IAeccLabelStyleTextComponent.BorderStyle")
            End Get
        End Property
        Public Overridable ReadOnly Property Contents As Object
            Get
                Throw New NotImplementedException("IAeccLabelStyleTextComponent.Contents")
            End Get
        End Property
        Public Overridable ReadOnly Property Height As Object
            Get
                Throw New NotImplementedException("IAeccLabelStyleTextComponent.Height")
            End Get
        End Property
    End Class

    Public Class IAeccLabelStyleTextComponents
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccLabelStyleTextComponent)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccLabelStyleTextComponent
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccProfile
        Inherits AcadEntity
        Public Overridable ReadOnly Property Alignment As Object
            Get
                Throw New NotImplementedException("IAeccProfile.Alignment")
            End Get
        End Property
        Public Overridable ReadOnly Property Entities As IAeccProfileEntities
            Get
                Throw New NotImplementedException("IAeccProfile.Entities")
            End Get
        End Property
        Public Overridable Property Name As String = ""
        Public Overridable ReadOnly Property PVIs As IAeccProfilePVIs
            Get
                Throw New NotImplementedException("IAeccProfile.PVIs")
            End Get
        End Property
        Public Overridable Property ShowLabels As Boolean
        Public Overridable Property Style As IAeccProfileStyle
        Public Overridable Property StyleName As String = ""
        Public Overridable ReadOnly Property Surface As Object
            Get
                Throw New NotImplementedException("IAeccProfile.Surface")
            End Get
        End Property
        Public Overridable Function ElevationAt(Station As Double) As Double
            Throw New NotImplementedException("IAeccProfile.ElevationAt")
        End Function
    End Class

    Public Class IAeccProfileEntities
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
        Public Overridable Function AddFixedTangent(Point1 As Object, Point2 As Object) As Object
            Throw New NotImplementedException("IAeccProfileEntities.AddFixedTangent")
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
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
            Throw New NotImplementedException("IAeccProfileLabelGroups.Remove")
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccProfileLabelStyleSet
        Inherits AcadObject
        Public Overridable Property Name As String = ""
        Public Overridable Sub ExportTo(Database As Object, ConflictResolution As Integer)
            Throw New NotImplementedException("IAeccProfileLabelStyleSet.ExportTo")
        End Sub
    End Class

    Public Class IAeccProfileLabelStyleSets
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccProfileLabelStyleSet)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccProfileLabelStyleSet
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccProfileOverride
        Public Overridable Property OverrideStyle As Boolean
        Public Overridable Sub ImportLabelSet(LabelSet As Object)
            Throw New NotImplementedException("IAeccProfileOverride.ImportLabelSet")
        End Sub
    End Class

    Public Class IAeccProfileViewBandStyleSets
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccProfileViewBandStyleSet)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccProfileViewBandStyleSet
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSectionLabelStyleSets
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSectionLabelStyleSet)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSectionLabelStyleSet
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSectionViewBandStyleSets
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSectionViewBandStyleSet)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSectionViewBandStyleSet
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IAeccSheetStyles
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IAeccSheetStyle)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As IAeccSheetStyle
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

End Namespace
