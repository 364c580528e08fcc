' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): sample line groups, sample lines, sections, section views and their styles. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to.
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AECC.Interop.Land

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
        Inherits IAeccStyle
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccSampleLineStyles
        Inherits StandIn.StyleCollection(Of AeccSampleLineStyle)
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
        Friend Db As Autodesk.AutoCAD.DatabaseServices.Database
        Public Overridable ReadOnly Property MajorOffsetLabelStyles As IAeccLabelStyles
            Get
                Return New IAeccLabelStyles With {.Db = Db, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.MajorOffsetLabelStyle)}
            End Get
        End Property
    End Class

    Public Class IAeccSectionLabelStyleSet
        Inherits IAeccStyle
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccSectionLabelStyleSets
        Inherits StandIn.StyleCollection(Of IAeccSectionLabelStyleSet)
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
        Inherits IAeccStyle
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccSectionStyles
        Inherits StandIn.StyleCollection(Of AeccSectionStyle)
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
        Inherits IAeccStyle
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccSectionViewBandStyleSets
        Inherits StandIn.StyleCollection(Of IAeccSectionViewBandStyleSet)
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
        Inherits IAeccStyle
        Public Overridable ReadOnly Property BottomAxis As IAeccAxisStyle
            Get
                Throw New NotImplementedException("IAeccSectionViewStyle.BottomAxis")
            End Get
        End Property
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
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccSheetStyles
        Inherits StandIn.StyleCollection(Of IAeccSheetStyle)
    End Class

End Namespace
