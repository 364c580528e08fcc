' Plain stand-in for Civil 3D's COM API (Autodesk.AECC.Interop.Land): surface styles and their components, surface label styles, drawing settings. Not Autodesk's code.
' Interfaces and coclass interfaces are classes in single-inheritance chains, so one object converts to each type
' the plug-in casts it to.
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.DatabaseServices.Styles

Namespace Autodesk.AECC.Interop.Land

    Public Enum AeccDisplay3dType
        aeccDisplay3dBoundaryInModelSpace = 1
        aec3dBoth = 2
    End Enum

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
        ''' <summary>
        ''' The component settings that are not display styles (intervals, smoothing, arrow scale,
        ''' Display3dType and the like) are cached here, in this view object only, and never reach
        ''' the managed SurfaceStyle; in Civil 3D the COM surface style wraps the drawing's own
        ''' style object, so such settings are stored with it.
        ''' </summary>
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

    ''' <summary>A text component of a label style: its contents, text height (drawing units) and border.</summary>
    Public Class IAeccLabelStyleTextComponent
        Friend ReadOnly pContents As New AeccPropertyString()
        Friend ReadOnly pHeight As New AeccPropertyDouble()
        Friend ReadOnly pBorder As New IAeccLabelStyleBorderComponent()
        Public Overridable ReadOnly Property BorderStyle As IAeccLabelStyleBorderComponent
            Get
                Return pBorder
            End Get
        End Property
        Public Overridable ReadOnly Property Contents As Object
            Get
                Return pContents
            End Get
        End Property
        Public Overridable ReadOnly Property Height As Object
            Get
                Return pHeight
            End Get
        End Property
        Friend Function Copy() As IAeccLabelStyleTextComponent
            Dim c As New IAeccLabelStyleTextComponent()
            c.pContents.Value = pContents.Value
            c.pHeight.Value = pHeight.Value
            c.pBorder.pGap.Value = pBorder.pGap.Value
            Return c
        End Function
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
        Friend ReadOnly pGap As New AeccPropertyDouble()
        Public Overridable ReadOnly Property Gap As Object
            Get
                Return pGap
            End Get
        End Property
    End Class

    Public Class IAeccLabelStyleComponentDefaults
        ''' <summary>
        ''' Every drawing starts at 0.0025 here, and the value is never read from the drawing; in
        ''' Civil 3D this default text height is a setting held by the drawing.
        ''' </summary>
        Public Overridable ReadOnly Property TextHeight As New AeccPropertyDouble() With {.Value = 0.0025}
    End Class

    Public Class IAeccLabelStyleDefaults
        Public Overridable ReadOnly Property ComponentProperties As New IAeccLabelStyleComponentDefaults()
    End Class

    Public Class IAeccSettingsDrawing
        Friend Db As Autodesk.AutoCAD.DatabaseServices.Database
        Public Overridable ReadOnly Property LabelStyleDefaults As New IAeccLabelStyleDefaults()
        Public Overridable ReadOnly Property UnitZoneSettings As IAeccSettingsUnitZone
            Get
                Return New IAeccSettingsUnitZone With {.Db = Db}
            End Get
        End Property
    End Class

    ''' <summary>The Civil settings of a drawing: one per drawing, kept while the drawing lives.</summary>
    Public Class IAeccSettingsRoot
        ''' <summary>
        ''' Settings are kept in memory per Database and are dropped when that Database is
        ''' collected, so nothing set through them is saved with the drawing; in Civil 3D drawing
        ''' settings are stored in the drawing file.
        ''' </summary>
        Private Shared ReadOnly pByDrawing As New System.Runtime.CompilerServices.ConditionalWeakTable(Of Autodesk.AutoCAD.DatabaseServices.Database, IAeccSettingsRoot)
        Private pDrawing As IAeccSettingsDrawing
        Friend Shared Function [Of](db As Autodesk.AutoCAD.DatabaseServices.Database) As IAeccSettingsRoot
            Return pByDrawing.GetValue(db, Function(d) New IAeccSettingsRoot With {.pDrawing = New IAeccSettingsDrawing With {.Db = d}})
        End Function
        Public Overridable ReadOnly Property DrawingSettings As IAeccSettingsDrawing
            Get
                Return pDrawing
            End Get
        End Property
    End Class

    Public Class IAeccSettingsUnitZone
        Friend Db As Autodesk.AutoCAD.DatabaseServices.Database
        ''' <summary>The drawing scale follows the current annotation scale: 500 for "1:500".</summary>
        Public Overridable ReadOnly Property DrawingScale As Double
            Get
                Return Db.Cannoscale.DrawingUnits / Db.Cannoscale.PaperUnits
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

    Public Class AeccPropertyString
        Inherits IAeccPropertyString
    End Class

End Namespace
