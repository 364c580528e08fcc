' Plain stand-in for Civil 3D's .NET styles (Autodesk.Civil.DatabaseServices.Styles): not Autodesk's code. A
' style is a drawing object holding one display style per view and component, created when first asked for,
' with an empty layer until a drawing file or the code gives it one.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.Civil.DatabaseServices.Styles

    Public Class DisplayStyle
        Public Property Layer As String = ""
        ''' <summary>
        ''' Color is a plain integer colour index here, with 256 meaning ByLayer in AutoCAD's index
        ''' scheme, whereas Civil 3D's DisplayStyle exposes an AutoCAD Color object; this stub also
        ''' has no LinetypeScale or PlotStyle.
        ''' </summary>
        Public Property Color As Integer = 256
        Public Property Linetype As String = "ByLayer"
        ''' <summary>
        ''' Lineweight is a bare integer here, where Civil 3D uses AutoCAD's LineWeight enumeration;
        ''' there, -1 is its ByLayer value.
        ''' </summary>
        Public Property Lineweight As Integer = -1
        Public Property Visible As Boolean = True
    End Class

    Public MustInherit Class StyleBase
        Inherits DBObject
        Friend ReadOnly Components As New Dictionary(Of String, DisplayStyle)(StringComparer.OrdinalIgnoreCase)
        Public Property Name As String = ""
        Public Property Description As String = ""
        ''' <summary>The display style of a component in a view (Plan, Model, Section, Profile).</summary>
        Friend Function Component(view As String, name As String) As DisplayStyle
            Dim key As String = view & "|" & name
            Dim ds As DisplayStyle = Nothing
            If Not Components.TryGetValue(key, ds) Then
                ds = New DisplayStyle()
                Components(key) = ds
            End If
            Return ds
        End Function
        Friend Overrides Function MakeComView() As Object
            Return StandIn.Civil.MakeStyleView(Me)
        End Function
        Public Overrides ReadOnly Property ObjectClass As RXClass
            Get
                Return New RXClass("AeccDb" & Me.GetType().Name, "AECC_" & Me.GetType().Name.ToUpper())
            End Get
        End Property
    End Class

    Public Enum TableDisplayStyleType
        Border
        DataAreaFill
        DataDivider
        DataSeparator
        DataText
        HeaderAreaFill
        HeaderSeparator
        HeaderText
        TitleAreaFill
        TitleSeparator
        TitleText
    End Enum
    Public Class TableStyle
        Inherits StyleBase
        Public Function GetDisplayStylePlan(type As TableDisplayStyleType) As DisplayStyle
            Return Component("Plan", type.ToString())
        End Function
    End Class

    Public Enum HorizontalGeometryDisplayStyleType
        Border
        CurveGeometry
        CurveLabels
        SpiralGeometry
        SpiralLabels
        TangentGeometry
        TangentLabels
        Ticks
        TitleBox
        TitleBoxText
    End Enum
    Public Class HorizontalGeometryBandStyle
        Inherits StyleBase
        Public Function GetDisplayStylePlan(type As HorizontalGeometryDisplayStyleType) As DisplayStyle
            Return Component("Plan", type.ToString())
        End Function
    End Class

    Public Enum ShapeDisplayStyleType
        Border
        Hatch
    End Enum
    Public Class ShapeStyle
        Inherits StyleBase
        Public Function GetDisplayStylePlan(type As ShapeDisplayStyleType) As DisplayStyle
            Return Component("Plan", type.ToString())
        End Function
        Public Function GetDisplayStyleModel(type As ShapeDisplayStyleType) As DisplayStyle
            Return Component("Model", type.ToString())
        End Function
        Public Function GetDisplayStyleSection(type As ShapeDisplayStyleType) As DisplayStyle
            Return Component("Section", type.ToString())
        End Function
        Public Function GetDisplayStyleProfile(type As ShapeDisplayStyleType) As DisplayStyle
            Return Component("Profile", type.ToString())
        End Function
    End Class

    Public Enum InterferenceDisplayStyleType
        Solid
        Symbol
    End Enum
    Public Class InterferenceStyle
        Inherits StyleBase
        Public Function GetDisplayStylePlan(type As InterferenceDisplayStyleType) As DisplayStyle
            Return Component("Plan", type.ToString())
        End Function
        Public Function GetDisplayStyleSection(type As InterferenceDisplayStyleType) As DisplayStyle
            Return Component("Section", type.ToString())
        End Function
    End Class

    Public Enum MassHaulLineDisplayStyleType
        Line
        CutArea
        FillArea
    End Enum
    Public Class MassHaulLineStyle
        Inherits StyleBase
        Public Function GetDisplayStyleProfile(type As MassHaulLineDisplayStyleType) As DisplayStyle
            Return Component("Profile", type.ToString())
        End Function
    End Class

    Public Enum AlignmentDisplayStyleType
        Arrow
        Curve
        Line
        Spiral
        WarningSymbol
    End Enum
    Public Class AlignmentStyle
        Inherits StyleBase
        Public Function GetDisplayStylePlan(type As AlignmentDisplayStyleType) As DisplayStyle
            Return Component("Plan", type.ToString())
        End Function
        Public Function GetDisplayStyleModel(type As AlignmentDisplayStyleType) As DisplayStyle
            Return Component("Model", type.ToString())
        End Function
    End Class

    Public Enum SurfaceDisplayStyleType
        Border
        MajorContour
        MinorContour
        UserContours
        Gridded
        Points
        Triangles
        SlopeArrows
        Elevations
    End Enum
    Public Class SurfaceStyle
        Inherits StyleBase
        Public Function GetDisplayStylePlan(type As SurfaceDisplayStyleType) As DisplayStyle
            Return Component("Plan", type.ToString())
        End Function
        Public Function GetDisplayStyleModel(type As SurfaceDisplayStyleType) As DisplayStyle
            Return Component("Model", type.ToString())
        End Function
        Public Function GetDisplayStyleSection() As DisplayStyle
            Return Component("Section", "")
        End Function
    End Class

    Public Enum ProfileDisplayStyleType
        Line
        LineExtensions
        Curve
        ParabolicCurveExtensions
    End Enum
    Public Class ProfileStyle
        Inherits StyleBase
        Public Function GetDisplayStylePlan(type As ProfileDisplayStyleType) As DisplayStyle
            Return Component("Plan", type.ToString())
        End Function
        Public Function GetDisplayStyleProfile() As DisplayStyle
            Return Component("Profile", "")
        End Function
    End Class

    Public Enum ProfileViewDisplayStyleType
        Graph
        GridHorizontalMajor
        GridVerticalMajor
        Title
    End Enum
    Public Class ProfileViewStyle
        Inherits StyleBase
        Public Function GetDisplayStylePlan(type As ProfileViewDisplayStyleType) As DisplayStyle
            Return Component("Plan", type.ToString())
        End Function
    End Class

    Public Enum SampleLineDisplayStyleType
        Line
        Vertices
        Swath
    End Enum
    Public Class SampleLineStyle
        Inherits StyleBase
        Public Function GetDisplayStylePlan(type As SampleLineDisplayStyleType) As DisplayStyle
            Return Component("Plan", type.ToString())
        End Function
        Public Function GetDisplayStyleModel(type As SampleLineDisplayStyleType) As DisplayStyle
            Return Component("Model", type.ToString())
        End Function
    End Class

    Public Enum SectionViewDisplayStyleType
        Graph
        GridHorizontalMajor
        GridVerticalMajor
        Title
    End Enum
    Public Class SectionViewStyle
        Inherits StyleBase
        Public Function GetDisplayStylePlan(type As SectionViewDisplayStyleType) As DisplayStyle
            Return Component("Plan", type.ToString())
        End Function
    End Class

    Public Enum SectionDisplayStyleType
        Segments
        Vertices
    End Enum
    Public Class SectionStyle
        Inherits StyleBase
        Public Function GetDisplayStyleSection() As DisplayStyle
            Return Component("Section", "")
        End Function
    End Class

    ''' <summary>Label styles; each kind of label has its own class.</summary>
    Public Class LabelStyle
        Inherits StyleBase
    End Class
    Public Class MajorStationLabelStyle
        Inherits LabelStyle
    End Class
    Public Class MinorStationLabelStyle
        Inherits LabelStyle
    End Class
    Public Class SampleLineLabelStyle
        Inherits LabelStyle
    End Class
    Public Class ContourLabelStyle
        Inherits LabelStyle
    End Class
    Public Class MajorOffsetLabelStyle
        Inherits LabelStyle
    End Class
    Public Class AlignmentLabelStyleSet
        Inherits StyleBase
    End Class
    Public Class ProfileLabelStyleSet
        Inherits StyleBase
    End Class
    Public Class SectionLabelStyleSet
        Inherits StyleBase
    End Class
    Public Class ProfileViewBandStyleSet
        Inherits StyleBase
    End Class
    Public Class SectionViewBandStyleSet
        Inherits StyleBase
    End Class
    Public Class GroupPlotStyle
        Inherits StyleBase
    End Class
    Public Class SheetStyle
        Inherits StyleBase
    End Class
    Public Class ProfileDataBandStyle
        Inherits StyleBase
    End Class
    Public Class SectionDataBandStyle
        Inherits StyleBase
    End Class
    Public Class VerticalGeometryBandStyle
        Inherits StyleBase
    End Class
    Public Class SuperElevationBandStyle
        Inherits StyleBase
    End Class

End Namespace
