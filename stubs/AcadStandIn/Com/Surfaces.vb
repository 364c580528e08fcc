' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): surfaces (TIN, boundaries, breaklines), surface styles and their components, surface label styles, drawing settings. Not Autodesk's code.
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

    Public Enum AeccDisplay3dType
        aeccDisplay3dBoundaryInModelSpace = 1
        aec3dBoth = 2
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

    Public Class IAeccSurfaceBoundaryStyle
        Friend Style As StyleBase
        Public Overridable Property Display3dType As AeccDisplay3dType
        Public Overridable Property DisplayInteriorBoundaries As Boolean
        Public Overridable ReadOnly Property DisplayStyle2d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Plan", "Border")
            End Get
        End Property
        Public Overridable ReadOnly Property DisplayStyle3d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Model", "Border")
            End Get
        End Property
    End Class

    Public Class IAeccSurfaceContourStyle
        Friend Style As StyleBase
        Public Overridable Property Display3dType As AeccDisplay3dType
        Public Overridable ReadOnly Property MajorContourDisplayStyle2d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Plan", "MajorContour")
            End Get
        End Property
        Public Overridable ReadOnly Property MajorContourDisplayStyle3d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Model", "MajorContour")
            End Get
        End Property
        Public Overridable Property MajorContourInterval As Double
        Public Overridable ReadOnly Property MinorContourDisplayStyle2d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Plan", "MinorContour")
            End Get
        End Property
        Public Overridable ReadOnly Property MinorContourDisplayStyle3d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Model", "MinorContour")
            End Get
        End Property
        Public Overridable Property MinorContourInterval As Double
        Public Overridable Property SmoothContours As Boolean
        Public Overridable Property SmoothingFactor As Integer
        Public Overridable ReadOnly Property UserContourDisplayStyle2d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Plan", "UserContours")
            End Get
        End Property
        Public Overridable ReadOnly Property UserContourDisplayStyle3d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Model", "UserContours")
            End Get
        End Property
    End Class

    Public Class IAeccSurfaceGridStyle
        Friend Style As StyleBase
        Public Overridable Property Display3dType As AeccDisplay3dType
        Public Overridable ReadOnly Property DisplayStyle2d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Plan", "Gridded")
            End Get
        End Property
        Public Overridable ReadOnly Property DisplayStyle3d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Model", "Gridded")
            End Get
        End Property
        Public Overridable Property PrimaryGridInterval As Double
        Public Overridable Property SecondaryGridInterval As Double
        Public Overridable Property UsePrimaryGrid As Boolean
    End Class

    Public Class IAeccSurfaceSlopeArrowStyle
        Friend Style As StyleBase
        Public Overridable Property ArrowScale As Double
        Public Overridable Property Display3dType As AeccDisplay3dType
        Public Overridable ReadOnly Property DisplayStyle2d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Plan", "SlopeArrows")
            End Get
        End Property
        Public Overridable ReadOnly Property DisplayStyle3d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Model", "SlopeArrows")
            End Get
        End Property
    End Class

    Public Class IAeccSurfaceSlopeStyle
        Public Overridable Property Display3dType As AeccDisplay3dType
    End Class

    Public Class IAeccSurfaceTriangleStyle
        Friend Style As StyleBase
        Public Overridable Property Display3dType As AeccDisplay3dType
        Public Overridable ReadOnly Property DisplayStyle2d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Plan", "Triangles")
            End Get
        End Property
        Public Overridable ReadOnly Property DisplayStyle3d As IAeccDisplayStyle
            Get
                Return IAeccDisplayStyle.Of(Style, "Model", "Triangles")
            End Get
        End Property
    End Class

    ''' <summary>The COM view of a managed style's display style of one component in one view.</summary>
    Public Class IAeccDisplayStyle
        Friend Target As DisplayStyle
        Friend Shared Function [Of](style As StyleBase, view As String, component As String) As IAeccDisplayStyle
            Return New IAeccDisplayStyle With {.Target = style.Component(view, component)}
        End Function
        Public Overridable Property Color As Object
            Get
                Return Target.Color
            End Get
            Set(value As Object)
                Target.Color = CInt(value)
            End Set
        End Property
        Public Overridable Property Layer As String
            Get
                Return Target.Layer
            End Get
            Set(value As String)
                Target.Layer = value
            End Set
        End Property
        Public Overridable Property Lineweight As Integer
            Get
                Return Target.Lineweight
            End Get
            Set(value As Integer)
                Target.Lineweight = value
            End Set
        End Property
        Public Overridable Property Visible As Boolean
            Get
                Return Target.Visible
            End Get
            Set(value As Boolean)
                Target.Visible = value
            End Set
        End Property
    End Class

    ''' <summary>A surface style: the managed SurfaceStyle holds the display styles; this view keeps the other component settings.</summary>
    Public Class IAeccSurfaceStyle
        Inherits IAeccStyle
        Private ReadOnly pParts As New Dictionary(Of String, Object)
        Private Function Part(Of T)(name As String, make As Func(Of T)) As T
            If Not pParts.ContainsKey(name) Then pParts(name) = make()
            Return CType(pParts(name), T)
        End Function
        Public Overridable ReadOnly Property BoundaryStyle As IAeccSurfaceBoundaryStyle
            Get
                Return Part("BoundaryStyle", Function() New IAeccSurfaceBoundaryStyle With {.Style = Managed})
            End Get
        End Property
        Public Overridable ReadOnly Property ContourStyle As IAeccSurfaceContourStyle
            Get
                Return Part("ContourStyle", Function() New IAeccSurfaceContourStyle With {.Style = Managed})
            End Get
        End Property
        Public Overridable ReadOnly Property GridStyle As IAeccSurfaceGridStyle
            Get
                Return Part("GridStyle", Function() New IAeccSurfaceGridStyle With {.Style = Managed})
            End Get
        End Property
        Public Overridable ReadOnly Property SlopeArrowStyle As IAeccSurfaceSlopeArrowStyle
            Get
                Return Part("SlopeArrowStyle", Function() New IAeccSurfaceSlopeArrowStyle With {.Style = Managed})
            End Get
        End Property
        Public Overridable ReadOnly Property SlopeStyle As IAeccSurfaceSlopeStyle
            Get
                Return Part("SlopeStyle", Function() New IAeccSurfaceSlopeStyle())
            End Get
        End Property
        Public Overridable ReadOnly Property TriangleStyle As IAeccSurfaceTriangleStyle
            Get
                Return Part("TriangleStyle", Function() New IAeccSurfaceTriangleStyle With {.Style = Managed})
            End Get
        End Property
    End Class

    Public Class AeccSurfaceStyle
        Inherits IAeccSurfaceStyle
    End Class

    Public Class IAeccSurfaceStyles
        Inherits StandIn.StyleCollection(Of AeccSurfaceStyle)
    End Class

    Public Class AeccSurfaceStyles
        Inherits IAeccSurfaceStyles
    End Class

    Public Class IAeccSurfaceLabelStyles
        Friend Db As Autodesk.AutoCAD.DatabaseServices.Database
        Public Overridable ReadOnly Property ContourLabelStyles As IAeccLabelStyles
            Get
                Return New IAeccLabelStyles With {.Db = Db, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.ContourLabelStyle)}
            End Get
        End Property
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

    Public Class IAeccPropertyDouble
        Public Overridable Property Value As Double
    End Class

    Public Class AeccPropertyDouble
        Inherits IAeccPropertyDouble
    End Class

    Public Class IAeccPropertyString
        Public Overridable Property Value As String = ""
    End Class

End Namespace
