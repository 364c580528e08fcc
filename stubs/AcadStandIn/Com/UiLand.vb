' Plain stand-in for Civil 3D's UI COM API (Autodesk.AECC.Interop.UiLand): not Autodesk's code. The Civil
' application is an AutoCAD application and the Civil document an AutoCAD document (one object each).
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop

Namespace Autodesk.AECC.Interop.UiLand

    Public Class IAeccApplication
        Inherits AcadApplication
        Public Overridable ReadOnly Property Documents As IAeccDocuments
            Get
                Throw New NotImplementedException("IAeccApplication.Documents")
            End Get
        End Property
    End Class

    Public Class AeccApplication
        Inherits IAeccApplication
    End Class

    Public Class IAeccDocument
        Inherits AcadDocument
        Public Overridable ReadOnly Property AlignmentLabelStyles As IAeccAlignmentLabelStyles
            Get
                Throw New NotImplementedException("IAeccDocument.AlignmentLabelStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property AlignmentLabelStyleSets As IAeccAlignmentLabelStyleSets
            Get
                Throw New NotImplementedException("IAeccDocument.AlignmentLabelStyleSets")
            End Get
        End Property
        Public Overridable ReadOnly Property AlignmentStyles As IAeccAlignmentStyles
            Get
                Throw New NotImplementedException("IAeccDocument.AlignmentStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property GroupPlotStyles As IAeccGroupPlotStyles
            Get
                Throw New NotImplementedException("IAeccDocument.GroupPlotStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property LandProfileStyles As IAeccProfileStyles
            Get
                Throw New NotImplementedException("IAeccDocument.LandProfileStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileLabelStyleSets As IAeccProfileLabelStyleSets
            Get
                Throw New NotImplementedException("IAeccDocument.ProfileLabelStyleSets")
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileViewBandStyles As IAeccProfileViewBandStyles
            Get
                Throw New NotImplementedException("IAeccDocument.ProfileViewBandStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileViewBandStyleSets As IAeccProfileViewBandStyleSets
            Get
                Throw New NotImplementedException("IAeccDocument.ProfileViewBandStyleSets")
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileViewStyles As IAeccProfileViewStyles
            Get
                Throw New NotImplementedException("IAeccDocument.ProfileViewStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property SampleLineLabelStyles As IAeccLabelStyles
            Get
                Throw New NotImplementedException("IAeccDocument.SampleLineLabelStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property SampleLineStyles As IAeccSampleLineStyles
            Get
                Throw New NotImplementedException("IAeccDocument.SampleLineStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property SectionLabelStyles As IAeccSectionLabelStyles
            Get
                Throw New NotImplementedException("IAeccDocument.SectionLabelStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property SectionLabelStyleSets As IAeccSectionLabelStyleSets
            Get
                Throw New NotImplementedException("IAeccDocument.SectionLabelStyleSets")
            End Get
        End Property
        Public Overridable ReadOnly Property SectionStyles As IAeccSectionStyles
            Get
                Throw New NotImplementedException("IAeccDocument.SectionStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property SectionViewBandStyleSets As IAeccSectionViewBandStyleSets
            Get
                Throw New NotImplementedException("IAeccDocument.SectionViewBandStyleSets")
            End Get
        End Property
        Public Overridable ReadOnly Property SectionViewStyles As IAeccSectionViewStyles
            Get
                Throw New NotImplementedException("IAeccDocument.SectionViewStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property Settings As IAeccSettingsRoot
            Get
                Throw New NotImplementedException("IAeccDocument.Settings")
            End Get
        End Property
        Public Overridable ReadOnly Property SheetStyles As IAeccSheetStyles
            Get
                Throw New NotImplementedException("IAeccDocument.SheetStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property Sites As IAeccSites
            Get
                Throw New NotImplementedException("IAeccDocument.Sites")
            End Get
        End Property
        Public Overridable ReadOnly Property SurfaceLabelStyles As IAeccSurfaceLabelStyles
            Get
                Throw New NotImplementedException("IAeccDocument.SurfaceLabelStyles")
            End Get
        End Property
        Public Overridable ReadOnly Property Surfaces As AeccSurfaces
            Get
                Throw New NotImplementedException("IAeccDocument.Surfaces")
            End Get
        End Property
        Public Overridable ReadOnly Property SurfaceStyles As AeccSurfaceStyles
            Get
                Throw New NotImplementedException("IAeccDocument.SurfaceStyles")
            End Get
        End Property
    End Class

    Public Class AeccDocument
        Inherits IAeccDocument
    End Class

    Public Class IAeccDocuments
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of AeccDocument)
        Public Overridable ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public Overridable ReadOnly Property Item(Index As Object) As AeccDocument
            Get
                Return Items(CInt(Index))
            End Get
        End Property
        Public Overridable Function Open(FullName As String, Optional [ReadOnly] As Object = Nothing, Optional Password As Object = Nothing) As AeccDocument
            Throw New NotImplementedException("IAeccDocuments.Open")
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

End Namespace
