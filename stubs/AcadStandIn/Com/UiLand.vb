' Plain stand-in for Civil 3D's UI COM API (Autodesk.AECC.Interop.UiLand): not Autodesk's code. The Civil
' application is an AutoCAD application and the Civil document an AutoCAD document (one object each).
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop

Namespace Autodesk.AECC.Interop.UiLand

    Public Class IAeccApplication
        Inherits AcadApplication
        Public Overridable ReadOnly Property Documents As IAeccDocuments
            Get
                Return New IAeccDocuments()
            End Get
        End Property
        ''' <summary>Refreshes the display: the stand-in shows nothing, so there is nothing to do.</summary>
        Public Overrides Sub Update()
        End Sub
    End Class

    Public Class AeccApplication
        Inherits IAeccApplication
    End Class

    Public Class IAeccDocument
        Inherits AcadDocument
        Public Overridable ReadOnly Property AlignmentLabelStyles As IAeccAlignmentLabelStyles
            Get
                Return New IAeccAlignmentLabelStyles With {.Db = Doc.Database}
            End Get
        End Property
        Public Overridable ReadOnly Property AlignmentLabelStyleSets As IAeccAlignmentLabelStyleSets
            Get
                Return New IAeccAlignmentLabelStyleSets With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.AlignmentLabelStyleSet)}
            End Get
        End Property
        Public Overridable ReadOnly Property AlignmentStyles As IAeccAlignmentStyles
            Get
                Return New IAeccAlignmentStyles With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.AlignmentStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property GroupPlotStyles As IAeccGroupPlotStyles
            Get
                Return New IAeccGroupPlotStyles With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.GroupPlotStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property LandProfileStyles As IAeccProfileStyles
            Get
                Return New IAeccProfileStyles With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.ProfileStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileLabelStyleSets As IAeccProfileLabelStyleSets
            Get
                Return New IAeccProfileLabelStyleSets With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.ProfileLabelStyleSet)}
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileViewBandStyles As IAeccProfileViewBandStyles
            Get
                Return New IAeccProfileViewBandStyles With {.Db = Doc.Database}
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileViewBandStyleSets As IAeccProfileViewBandStyleSets
            Get
                Return New IAeccProfileViewBandStyleSets With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.ProfileViewBandStyleSet)}
            End Get
        End Property
        Public Overridable ReadOnly Property ProfileViewStyles As IAeccProfileViewStyles
            Get
                Return New IAeccProfileViewStyles With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.ProfileViewStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property SampleLineLabelStyles As IAeccLabelStyles
            Get
                Return New IAeccLabelStyles With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.SampleLineLabelStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property SampleLineStyles As IAeccSampleLineStyles
            Get
                Return New IAeccSampleLineStyles With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.SampleLineStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property SectionLabelStyles As IAeccSectionLabelStyles
            Get
                Return New IAeccSectionLabelStyles With {.Db = Doc.Database}
            End Get
        End Property
        Public Overridable ReadOnly Property SectionLabelStyleSets As IAeccSectionLabelStyleSets
            Get
                Return New IAeccSectionLabelStyleSets With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.SectionLabelStyleSet)}
            End Get
        End Property
        Public Overridable ReadOnly Property SectionStyles As IAeccSectionStyles
            Get
                Return New IAeccSectionStyles With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.SectionStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property SectionViewBandStyleSets As IAeccSectionViewBandStyleSets
            Get
                Return New IAeccSectionViewBandStyleSets With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.SectionViewBandStyleSet)}
            End Get
        End Property
        Public Overridable ReadOnly Property SectionViewStyles As IAeccSectionViewStyles
            Get
                Return New IAeccSectionViewStyles With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.SectionViewStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property Settings As IAeccSettingsRoot
            Get
                Return IAeccSettingsRoot.Of(Doc.Database)
            End Get
        End Property
        Public Overridable ReadOnly Property SheetStyles As IAeccSheetStyles
            Get
                Return New IAeccSheetStyles With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.SheetStyle)}
            End Get
        End Property
        Public Overridable ReadOnly Property Sites As IAeccSites
            Get
                Return New IAeccSites With {.Db = Doc.Database}
            End Get
        End Property
        Public Overridable ReadOnly Property SurfaceLabelStyles As IAeccSurfaceLabelStyles
            Get
                Return New IAeccSurfaceLabelStyles With {.Db = Doc.Database}
            End Get
        End Property
        Public Overridable ReadOnly Property Surfaces As AeccSurfaces
            Get
                Return New AeccSurfaces With {.Db = Doc.Database}
            End Get
        End Property
        Public Overridable ReadOnly Property SurfaceStyles As AeccSurfaceStyles
            Get
                Return New AeccSurfaceStyles With {.Db = Doc.Database, .ManagedType = GetType(Autodesk.Civil.DatabaseServices.Styles.SurfaceStyle)}
            End Get
        End Property
    End Class

    Public Class AeccDocument
        Inherits IAeccDocument
        ''' <summary>Closes the drawing (it leaves the open documents); the stand-in cannot save, so SaveChanges True throws.</summary>
        Public Overrides Sub Close(Optional SaveChanges As Object = Nothing, Optional FileName As Object = Nothing)
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Throw New NotImplementedException("AeccDocument.Close with SaveChanges")
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Close(Doc)
        End Sub
    End Class

    ''' <summary>The Civil documents of the open drawings, read from the document manager on each use.</summary>
    Public Class IAeccDocuments
        Implements IEnumerable
        Friend ReadOnly Property Items As List(Of AeccDocument)
            Get
                Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Items.Select(Function(d) CType(d.AcadDocument, AeccDocument)).ToList()
            End Get
        End Property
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
        ''' <summary>
        ''' The Password argument is ignored in this stub, whereas the Documents.Open of AutoCAD's
        ''' ActiveX API uses it to open a password-protected drawing.
        ''' </summary>
        Public Overridable Function Open(FullName As String, Optional [ReadOnly] As Object = Nothing, Optional Password As Object = Nothing) As AeccDocument
            Return CType(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Open(FullName, [ReadOnly] IsNot Nothing AndAlso CBool([ReadOnly])).AcadDocument, AeccDocument)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

End Namespace
