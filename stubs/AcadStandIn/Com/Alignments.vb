' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): sites, alignments, their styles and station label sets. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to.
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AECC.Interop.Land

    Public Class AeccAlignment
        Inherits IAeccAlignment
    End Class

    Public Class AeccAlignmentStyle
        Inherits IAeccAlignmentStyle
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

    Public Class IAeccAlignmentLabelStyleSet
        Inherits IAeccStyle
    End Class

    Public Class IAeccAlignmentLabelStyleSets
        Inherits StandIn.StyleCollection(Of IAeccAlignmentLabelStyleSet)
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
        Inherits IAeccStyle
    End Class

    Public Class IAeccAlignmentStyles
        Inherits StandIn.StyleCollection(Of AeccAlignmentStyle)
    End Class

    Public Class IAeccAlignmentTangent
        Public Overridable ReadOnly Property Id As Integer
            Get
                Throw New NotImplementedException("IAeccAlignmentTangent.Id")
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
        Inherits StandIn.DbCollection(Of IAeccSite)
        Public Overridable Function Add(Name As String) As IAeccSite
            Throw New NotImplementedException("IAeccSites.Add")
        End Function
    End Class

End Namespace
