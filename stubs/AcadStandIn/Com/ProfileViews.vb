' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): profile views, their styles, band sets and band styles. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to.
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AECC.Interop.Land

    Public Class AeccBandStyle
        Inherits IAeccBandStyle
    End Class

    Public Enum AeccBandStyleType
        aeccBandStyleTypeData = 1
        aeccBandTypeData = 1
        aeccBandProfileDataStyle = 1
        aeccBandTypeCrossSectionData = 2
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
        Inherits IAeccStyle
        Public Overridable ReadOnly Property Type As AeccBandStyleType
            Get
                Throw New NotImplementedException("IAeccBandStyle.Type")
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

    Public Class IAeccProfileOverride
        Public Overridable Property OverrideStyle As Boolean
        Public Overridable Sub ImportLabelSet(LabelSet As Object)
            Throw New NotImplementedException("IAeccProfileOverride.ImportLabelSet")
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

    Public Class IAeccProfileViewBandStyleSet
        Inherits IAeccStyle
        Public Overridable Property Name As String = ""
    End Class

    Public Class IAeccProfileViewBandStyleSets
        Inherits StandIn.StyleCollection(Of IAeccProfileViewBandStyleSet)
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
        Inherits IAeccStyle
        Public Overridable ReadOnly Property BottomAxis As IAeccAxisStyle
            Get
                Throw New NotImplementedException("IAeccProfileViewStyle.BottomAxis")
            End Get
        End Property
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
        Inherits StandIn.StyleCollection(Of AeccProfileViewStyle)
    End Class

    Public Class IAeccTickStyle
        Public Overridable Property Interval As Double
    End Class

End Namespace
