' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): surfaces (TIN, boundaries, breaklines); their styles are in SurfaceStyles.vb. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to. A surface's data, breaklines and boundaries are kept in its StandIn.Tin (Tin.vb says how
' they shape the triangles); breaklines and boundaries copy their curves' geometry when added.
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Point3d = Autodesk.AutoCAD.Geometry.Point3d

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
        Friend Tin As StandIn.Tin
        Friend ReadOnly Property Items As List(Of AeccSurfaceBreakline)
            Get
                Return Tin.Breaklines
            End Get
        End Property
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
        ''' <summary>A breakline whose vertices take their heights from the surface.</summary>
        Public Overridable Function AddProximityBreakline(pBreaklineEntities As Object, Description As String, MidOrdinateDistance As Double) As AeccSurfaceBreakline
            Return Add(pBreaklineEntities, Description, MidOrdinateDistance, True)
        End Function
        ''' <summary>A breakline whose vertices join the surface with their own heights.</summary>
        Public Overridable Function AddStandardBreakline(pBreaklineEntities As Object, Description As String, MidOrdinateDistance As Double) As AeccSurfaceBreakline
            Return Add(pBreaklineEntities, Description, MidOrdinateDistance, False)
        End Function
        ''' <summary>One breakline from the curves (arcs divided by the mid-ordinate distance); no curves, or an entry that is no curve of the drawing, throws.</summary>
        Private Function Add(entities As Object, description As String, midOrdinate As Double, proximity As Boolean) As AeccSurfaceBreakline
            Dim chains As New List(Of List(Of Point3d))
            For Each o As Object In CType(entities, IEnumerable)
                Dim c = TryCast(TryCast(o, AcadEntity)?.DbObject, Autodesk.AutoCAD.DatabaseServices.Curve)
                If c Is Nothing OrElse c.IsErased Then Throw New System.Runtime.InteropServices.COMException("A breakline needs curves of the drawing")
                chains.Add(StandIn.Tin.CurvePoints(c, midOrdinate))
            Next
            If chains.Count = 0 Then Throw New System.Runtime.InteropServices.COMException("A breakline needs curves")
            Dim b As New AeccSurfaceBreakline With {.pDescription = description, .Proximity = proximity, .Chains = chains}
            Items.Add(b)
            Tin.Invalidate()
            Return b
        End Function
        Public Overridable Sub Remove(Index As Object)
            Items.RemoveAt(CInt(Index))
            Tin.Invalidate()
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
        Private pName As String = ""
        Private pBoundaries As AeccSurfaceBoundaries
        Public Overridable ReadOnly Property Boundaries As AeccSurfaceBoundaries
            Get
                If pBoundaries Is Nothing Then pBoundaries = New AeccSurfaceBoundaries With {.Tin = Tin}
                Return pBoundaries
            End Get
        End Property
        ''' <summary>A new surface in the same drawing and layer with the same data, definition and style, named "Name (n)".</summary>
        Public Overrides Function Copy() As Object
            Dim names = StandIn.Civil.ComObjects(Of IAeccSurface)(DbObject.Database).Select(Function(s) s.Name.ToUpperInvariant()).ToList()
            Dim n As Integer = 1
            Do While names.Contains((Name & " (" & n & ")").ToUpperInvariant())
                n += 1
            Loop
            Dim c As New AeccTinSurface With {.Name = Name & " (" & n & ")", .StyleName = StyleName}
            c.Tin.CopyFrom(Tin)
            Return StandIn.Civil.Register(DbObject.Database, c, "AeccDbSurfaceTin", "AECC_TIN_SURFACE", Layer)
        End Function
        ''' <summary>Reading it throws once the surface was deleted.</summary>
        Public Overrides Property Layer As String
            Get
                If IsErased Then Throw New System.Runtime.InteropServices.COMException("The surface " & Name & " was deleted")
                Return MyBase.Layer
            End Get
            Set(value As String)
                MyBase.Layer = value
            End Set
        End Property
        ''' <summary>Moves the surface by the vector between the two x,y,z points.</summary>
        Public Overridable Sub Move(FromPoint As Object, ToPoint As Object)
            Dim a As Double() = CType(FromPoint, Double()), b As Double() = CType(ToPoint, Double())
            Tin.Shift(New Autodesk.AutoCAD.Geometry.Vector3d(b(0) - a(0), b(1) - a(1), b(2) - a(2)))
        End Sub
        ''' <summary>A name another surface of the drawing has (any case) throws.</summary>
        Public Overridable Property Name As String
            Get
                Return pName
            End Get
            Set(value As String)
                If DbObject IsNot Nothing AndAlso StandIn.Civil.ComObjects(Of IAeccSurface)(DbObject.Database).Any(
                    Function(s) s IsNot Me AndAlso String.Equals(s.Name, value, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New System.Runtime.InteropServices.COMException("A surface named " & value & " exists")
                End If
                pName = value
            End Set
        End Property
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

    ''' <summary>The boundaries of a surface (kept in its Tin), in the order they were added.</summary>
    Public Class IAeccSurfaceBoundaries
        Implements IEnumerable
        Friend Tin As StandIn.Tin
        Friend ReadOnly Property Items As List(Of AeccSurfaceBoundary)
            Get
                Return Tin.Boundaries
            End Get
        End Property
        ''' <summary>
        ''' A boundary from the curve's plan outline (arcs divided by the mid-ordinate distance; the ring is closed).
        ''' An erased entity or one that is no curve throws, as does a curve of fewer than three vertices.
        ''' </summary>
        Public Overridable Function Add(pBoundaryEntity As Object, Name As String, Type As AeccBoundaryType, NonDestructiveBreakline As Boolean, MidOrdinateDistance As Double) As AeccSurfaceBoundary
            Dim c = TryCast(TryCast(pBoundaryEntity, AcadEntity)?.DbObject, Autodesk.AutoCAD.DatabaseServices.Curve)
            If c Is Nothing OrElse c.IsErased Then Throw New System.Runtime.InteropServices.COMException("A boundary needs a curve of the drawing")
            Dim ring As List(Of Point3d) = StandIn.Tin.CurvePoints(c, MidOrdinateDistance)
            If ring.Count > 1 AndAlso ring.Last().IsEqualTo(ring(0)) Then ring.RemoveAt(ring.Count - 1)
            If ring.Count < 3 Then Throw New System.Runtime.InteropServices.COMException("A boundary needs at least three vertices")
            Dim b As New AeccSurfaceBoundary With {.pName = Name, .pType = Type, .NonDestructive = NonDestructiveBreakline, .Ring = ring}
            Items.Add(b)
            Tin.Invalidate()
            Return b
        End Function
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' <summary>Takes the boundary at the index out of the surface's definition, whatever DeleteFrom says.</summary>
        Public Overridable Sub Remove(Index As Object, DeleteFrom As AeccDeleteDefinitionFromType)
            Items.RemoveAt(CInt(Index))
            Tin.Invalidate()
        End Sub
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccSurfaceBoundary
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class AeccSurfaceBoundaries
        Inherits IAeccSurfaceBoundaries
    End Class

    ''' <summary>A boundary: its type, the non-destructive flag and its plan ring.</summary>
    Public Class IAeccSurfaceBoundary
        Friend pName As String
        Friend pType As AeccBoundaryType
        Friend NonDestructive As Boolean
        Friend Ring As List(Of Point3d)
        Public Overridable ReadOnly Property Name As String
            Get
                Return pName
            End Get
        End Property
    End Class

    Public Class AeccSurfaceBoundary
        Inherits IAeccSurfaceBoundary
    End Class

    ''' <summary>A breakline: its description, kind and the vertex chains of its curves.</summary>
    Public Class IAeccSurfaceBreakline
        Friend pDescription As String
        Friend Proximity As Boolean
        Friend Chains As List(Of List(Of Point3d))
        Public Overridable ReadOnly Property Description As String
            Get
                Return pDescription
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
        Private pBreaklines As AeccSurfaceBreaklines
        Public Overridable ReadOnly Property Breaklines As AeccSurfaceBreaklines
            Get
                If pBreaklines Is Nothing Then pBreaklines = New AeccSurfaceBreaklines With {.Tin = Tin}
                Return pBreaklines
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
