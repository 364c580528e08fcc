' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): surfaces (TIN, boundaries, breaklines); their styles are in SurfaceStyles.vb. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to.
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.DatabaseServices.Styles

Namespace Autodesk.AECC.Interop.Land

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

    ''' <summary>A surface; its TIN data and triangles are in Tin.</summary>
    Public Class IAeccSurface
        Inherits AcadEntity
        Friend ReadOnly Tin As New StandIn.Tin()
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
            Tin.Build()
        End Sub
        Public Overrides Sub Update()
            Tin.Build()
        End Sub
        ''' <summary>Flat x,y,z triples from start to end: the ends and the crossings with triangle edges on the surface.</summary>
        Public Overridable Function SampleElevations(StartX As Double, StartY As Double, EndX As Double, EndY As Double) As Object
            Return Tin.Sample(StartX, StartY, EndX, EndY)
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

    Public Class IAeccSurfaceBreakline
        Public Overridable ReadOnly Property Description As String
            Get
                Throw New NotImplementedException("IAeccSurfaceBreakline.Description")
            End Get
        End Property
    End Class

    Public Class IAeccSurfaces
        Inherits StandIn.DbCollection(Of AeccSurface)
        ''' <summary>
        ''' A new empty TIN surface in the drawing, on the layer of the creation data (made when missing), with the
        ''' named surface style. A blank or existing name, or an unknown style, throws.
        ''' </summary>
        Public Overridable Function AddTinSurface(CreationData As AeccTinCreationData) As AeccTinSurface
            Dim name As String = CreationData.Name
            If String.IsNullOrWhiteSpace(name) Then Throw New ArgumentException("A surface needs a name")
            If Items.Any(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)) Then Throw New ArgumentException("A surface named " & name & " exists")
            Dim style As SurfaceStyle = Db.Objects.Values.OfType(Of SurfaceStyle)().FirstOrDefault(
                Function(st) Not st.IsErased AndAlso String.Equals(st.Name, CreationData.Style, StringComparison.OrdinalIgnoreCase))
            If style Is Nothing Then Throw New ArgumentException("No surface style named " & CreationData.Style)
            Dim layer As String = If(String.IsNullOrEmpty(CreationData.Layer), "0", CreationData.Layer)
            If Not Db.Layers.Has(layer) Then Db.Layers.Add(New Autodesk.AutoCAD.DatabaseServices.LayerTableRecord With {.Name = layer})
            Return StandIn.Civil.Register(Db, New AeccTinSurface With {.Name = name, .StyleName = style.Name}, "AeccDbSurfaceTin", "AECC_TIN_SURFACE", layer)
        End Function
    End Class

    Public Class IAeccTinSurface
        Inherits AeccSurface
        ''' <summary>Adds the points of a flat x,y,z array.</summary>
        Public Overridable Sub AddPointMultiple(Points As Object)
            Tin.AddPoints(CType(Points, IEnumerable).Cast(Of Object)().Select(Function(o) CDbl(o)).ToArray())
        End Sub
        Public Overridable ReadOnly Property Breaklines As AeccSurfaceBreaklines
            Get
                Throw New NotImplementedException("IAeccTinSurface.Breaklines")
            End Get
        End Property
        Public Overridable ReadOnly Property DefinitionProperties As AeccTinSurfaceDefinitionProperties
            Get
                Return Tin.Definition
            End Get
        End Property
        ''' <summary>The height at X,Y, linear in the triangle holding it; a point off the surface throws.</summary>
        Public Overridable Function FindElevationAtXY(X As Double, Y As Double) As Double
            Dim z As Double
            If Not Tin.ElevationAt(X, Y, z) Then Throw New System.Runtime.InteropServices.COMException("The point " & X & "," & Y & " is outside the surface " & Name)
            Return z
        End Function
        ''' <summary>Nine doubles per triangle: x,y,z of its three corners.</summary>
        Public Overridable ReadOnly Property OutputTriangles As Object
            Get
                Return Tin.OutputTriangles()
            End Get
        End Property
    End Class

End Namespace
