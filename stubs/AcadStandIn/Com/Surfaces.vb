' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): surfaces (TIN, boundaries, breaklines), surface styles and their components, surface label styles, drawing settings. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to.
Imports Autodesk.AutoCAD.Interop.Common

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

    Public Class IAeccSurfaceBreakline
        Public Overridable ReadOnly Property Description As String
            Get
                Throw New NotImplementedException("IAeccSurfaceBreakline.Description")
            End Get
        End Property
    End Class

    Public Class IAeccSurfaces
        Inherits StandIn.DbCollection(Of AeccSurface)
        Public Overridable Function AddTinSurface(CreationData As AeccTinCreationData) As AeccTinSurface
            Throw New NotImplementedException("IAeccSurfaces.AddTinSurface")
        End Function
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

    Public Class IAeccDisplayStyle
        Public Overridable Property Color As Object = 256
        Public Overridable Property Layer As String = ""
        Public Overridable Property Lineweight As Integer = -1
        Public Overridable Property Visible As Boolean = True
    End Class

    Public Class IAeccSurfaceStyle
        Inherits IAeccStyle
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
        Public Overridable ReadOnly Property GridStyle As IAeccSurfaceGridStyle
            Get
                Throw New NotImplementedException("IAeccSurfaceStyle.GridStyle")
            End Get
        End Property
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
