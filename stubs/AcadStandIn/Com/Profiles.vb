' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): profiles of alignments, their styles and label sets. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to.
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AECC.Interop.Land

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
        Inherits IAeccStyle
    End Class

    Public Class IAeccProfileLabelStyleSets
        Inherits StandIn.StyleCollection(Of IAeccProfileLabelStyleSet)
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
        Inherits IAeccStyle
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccProfileStyles
        Inherits StandIn.StyleCollection(Of AeccProfileStyle)
    End Class

End Namespace
