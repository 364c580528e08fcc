' Configures the contour, grid, slope-arrow and triangle components of an AECC land surface style,
' either from application settings or by copying a template style. Each of the four component
' functions sets its component's numeric properties itself. It then routes every 2D and 3D display
' style through DGMCreateStyle_Defaults, which creates the target layer and assigns layer, ByLayer
' color and lineweight, and visibility. When a template is given, intervals, scales and the 3D
' type come from it, but layer names and colors still come from My.Settings, and only visibility
' is taken from the template. All functions work inside the caller's transaction without
' committing it, log exceptions through the messaging tool and report the outcome as a Boolean.
Imports Autodesk.AutoCAD.ApplicationServices
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class HMapDGM

#Region "HMap.DGM - Style-Definitionen"

#Region "ContourStyle definieren"
    ''' <summary>
    ''' Aktualisieren des SurfaceContourStyle
    ''' </summary>
    ''' <param name="TrAct">Transaktionsobjekt</param>
    ''' <param name="AcadDoc">Autocad-Dokument</param>
    ''' <param name="SurfStyle">SurfaceStyle-Objekt</param>
    ''' <param name="SourceStyle">Vorlagedefinition, die Style-Definitionen sind zu übertragen</param>
    ''' <returns>Ergebnis OK oder Fehler</returns>
    Private Shared Function DGMCreateStyle_Contour(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                                   ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                                   ByRef SurfStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle, _
                                                    Optional ByRef SourceStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle = Nothing) As Boolean
        ' Starts as success; only the catch block below sets it to False, so the result reflects
        ' exceptions raised directly in this method.
        Dim Ret As Boolean = True

        ' An exception at any assignment skips the remaining steps, but properties already written
        ' to SurfStyle keep their new values; nothing here rolls them back.
        Try

            ' Nothing selects the default mode built from My.Settings; any other value switches to
            ' copying from the template, whose ContourStyle must then be readable.
            If SourceStyle Is Nothing Then
                ' Erstelle Standard-Styles

                SurfStyle.ContourStyle.Display3dType = Autodesk.AECC.Interop.Land.AeccDisplay3dType.aec3dBoth
                ' Major (A) and minor (B) intervals come straight from settings; no check keeps
                ' the minor interval below the major one.
                SurfStyle.ContourStyle.MajorContourInterval = My.Settings.HMapDGM_ContourADist
                SurfStyle.ContourStyle.MinorContourInterval = My.Settings.HMapDGM_ContourBDist
                ' The smoothing flag comes from settings, while the factor below is fixed at 3
                ' whatever the flag says.
                SurfStyle.ContourStyle.SmoothContours = My.Settings.HMapDGM_ContourSmooth
                SurfStyle.ContourStyle.SmoothingFactor = 3

                ' Major contours use the A layer and color; the single ContourShow flag is applied
                ' to all six display styles in this branch, so major, minor and user contours are
                ' shown or hidden together.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.MajorContourDisplayStyle2d, _
                                        My.Settings.HMapDGM_ContourALayer, My.Settings.HMapDGM_ContourALayerColor, My.Settings.HMapDGM_ContourShow)
                ' The Boolean returned by each DGMCreateStyle_Defaults call is discarded; that
                ' helper logs its own exceptions, so a failed display style still leaves this
                ' function returning True.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.MajorContourDisplayStyle3d, _
                                        My.Settings.HMapDGM_ContourALayer, My.Settings.HMapDGM_ContourALayerColor, My.Settings.HMapDGM_ContourShow)
                ' Minor contours switch to the B layer and color.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.MinorContourDisplayStyle2d, _
                                        My.Settings.HMapDGM_ContourBLayer, My.Settings.HMapDGM_ContourBLayerColor, My.Settings.HMapDGM_ContourShow)
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.MinorContourDisplayStyle3d, _
                                        My.Settings.HMapDGM_ContourBLayer, My.Settings.HMapDGM_ContourBLayerColor, My.Settings.HMapDGM_ContourShow)

                ' User contours have no settings of their own and reuse the B layer, color and
                ' visibility of the minor contours.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.UserContourDisplayStyle2d, _
                                        My.Settings.HMapDGM_ContourBLayer, My.Settings.HMapDGM_ContourBLayerColor, My.Settings.HMapDGM_ContourShow)
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.UserContourDisplayStyle3d, _
                                        My.Settings.HMapDGM_ContourBLayer, My.Settings.HMapDGM_ContourBLayerColor, My.Settings.HMapDGM_ContourShow)

            Else
                'Kopiere Style

                SurfStyle.ContourStyle.Display3dType = SourceStyle.ContourStyle.Display3dType
                ' Intervals, the smoothing flag and the factor are copied one to one, so the new
                ' style draws contours at the same spacing and smoothness as the template.
                SurfStyle.ContourStyle.MajorContourInterval = SourceStyle.ContourStyle.MajorContourInterval
                SurfStyle.ContourStyle.MinorContourInterval = SourceStyle.ContourStyle.MinorContourInterval
                SurfStyle.ContourStyle.SmoothContours = SourceStyle.ContourStyle.SmoothContours
                SurfStyle.ContourStyle.SmoothingFactor = SourceStyle.ContourStyle.SmoothingFactor

                ' Layer and color ignore the template and still come from My.Settings, so copies
                ' always land on the configured layers; only Visible is read from the matching
                ' template display style.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.MajorContourDisplayStyle2d, _
                                        My.Settings.HMapDGM_ContourALayer, _
                                        My.Settings.HMapDGM_ContourALayerColor, _
                                        SourceStyle.ContourStyle.MajorContourDisplayStyle2d.Visible _
                                        )

                ' Each 3D display style takes the visibility of its own 3D counterpart in the
                ' template, so a component can be visible in plan and hidden in 3D, which the
                ' default branch cannot produce.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.MajorContourDisplayStyle3d, _
                                        My.Settings.HMapDGM_ContourALayer, _
                                        My.Settings.HMapDGM_ContourALayerColor, _
                                        SourceStyle.ContourStyle.MajorContourDisplayStyle3d.Visible _
                                        )
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.MinorContourDisplayStyle2d, _
                                        My.Settings.HMapDGM_ContourBLayer, _
                                        My.Settings.HMapDGM_ContourBLayerColor, _
                                        SourceStyle.ContourStyle.MinorContourDisplayStyle2d.Visible _
                                        )
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.MinorContourDisplayStyle3d, _
                                        My.Settings.HMapDGM_ContourBLayer, _
                                        My.Settings.HMapDGM_ContourBLayerColor, _
                                        SourceStyle.ContourStyle.MinorContourDisplayStyle3d.Visible _
                                        )

                ' As in the default branch, user contours are placed on the B layer, but their
                ' visibility is copied from the template's user contour styles rather than from
                ' the minor ones.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.UserContourDisplayStyle2d, _
                                        My.Settings.HMapDGM_ContourBLayer, _
                                        My.Settings.HMapDGM_ContourBLayerColor, _
                                        SourceStyle.ContourStyle.UserContourDisplayStyle2d.Visible _
                                        )
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.ContourStyle.UserContourDisplayStyle3d, _
                                        My.Settings.HMapDGM_ContourBLayer, _
                                        My.Settings.HMapDGM_ContourBLayerColor, _
                                        SourceStyle.ContourStyle.UserContourDisplayStyle3d.Visible _
                                        )


            End If

        Catch ex As Exception
            ' The message text and method path identify the failing step; the exception is logged,
            ' not rethrown, so callers must check the returned value.
            Call TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Definieren von ContourStyle", _
                                                  "TORTERIO.HMap.HMapDGM.DGMCreateStyle_Contour", _
                                                  ex)
            Ret = False
        End Try

        ' True unless an exception reached the catch block above.
        Return Ret


    End Function
#End Region

#Region "GridStyle definieren"
    ''' <summary>
    ''' Aktualisieren des SurfaceGridStyle
    ''' </summary>
    ''' <param name="TrAct">Transaktionsobjekt</param>
    ''' <param name="AcadDoc">Autocad-Dokument</param>
    ''' <param name="SurfStyle">SurfaceStyle-Objekt</param>
    ''' <param name="SourceStyle">Vorlagedefinition, die Style-Definitionen sind zu übertragen</param>
    ''' <returns>Ergebnis OK oder Fehler</returns>
    Private Shared Function DGMCreateStyle_Grid(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                                ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                                ByRef SurfStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle, _
                                                Optional ByRef SourceStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle = Nothing) As Boolean
        ' Same result convention as the contour function: False only when this method itself
        ' catches an exception.
        Dim Ret As Boolean = True

        Try

            ' Without a template, the grid is built from the Grid settings; otherwise spacing and
            ' flags are copied from SourceStyle.
            If SourceStyle Is Nothing Then
                ' Erstelle Standard-Styles

                SurfStyle.GridStyle.Display3dType = Autodesk.AECC.Interop.Land.AeccDisplay3dType.aec3dBoth
                ' Primary and secondary spacing come from the A and B distance settings.
                SurfStyle.GridStyle.PrimaryGridInterval = My.Settings.HMapDGM_GridADist
                SurfStyle.GridStyle.SecondaryGridInterval = My.Settings.HMapDGM_GridBDist
                ' The primary-grid flag is set to 1 unconditionally here, whereas the copy branch
                ' takes whatever the template holds.
                SurfStyle.GridStyle.UsePrimaryGrid = 1

                ' The 2D and 3D grid display styles share one layer, one color and the GridShow
                ' visibility.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.GridStyle.DisplayStyle2d, _
                                        My.Settings.HMapDGM_GridLayer, My.Settings.HMapDGM_GridLayerColor, My.Settings.HMapDGM_GridShow)
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.GridStyle.DisplayStyle3d, _
                                        My.Settings.HMapDGM_GridLayer, My.Settings.HMapDGM_GridLayerColor, My.Settings.HMapDGM_GridShow)

            Else
                'Kopiere Style

                SurfStyle.GridStyle.Display3dType = SourceStyle.GridStyle.Display3dType
                ' Spacing and the primary-grid flag are copied so the grid geometry matches the
                ' template.
                SurfStyle.GridStyle.PrimaryGridInterval = SourceStyle.GridStyle.PrimaryGridInterval
                SurfStyle.GridStyle.SecondaryGridInterval = SourceStyle.GridStyle.SecondaryGridInterval
                SurfStyle.GridStyle.UsePrimaryGrid = SourceStyle.GridStyle.UsePrimaryGrid

                ' Layer and color stay on the configured grid layer; visibility is taken
                ' separately from the template's 2D and 3D grid display styles.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.GridStyle.DisplayStyle2d, _
                                        My.Settings.HMapDGM_GridLayer, _
                                        My.Settings.HMapDGM_GridLayerColor, _
                                        SourceStyle.GridStyle.DisplayStyle2d.Visible _
                                        )
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                        SurfStyle.GridStyle.DisplayStyle3d, _
                        My.Settings.HMapDGM_GridLayer, _
                        My.Settings.HMapDGM_GridLayerColor, _
                        SourceStyle.GridStyle.DisplayStyle3d.Visible _
                        )

            End If

        Catch ex As Exception
            ' Logged under the grid method's name; a partially updated grid component is left as
            ' it is.
            Call TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Definieren von GridStyle", _
                                                  "TORTERIO.HMap.HMapDGM.DGMCreateStyle_Grid", _
                                                  ex)
            Ret = False
        End Try

        ' True unless the catch block above ran.
        Return Ret


    End Function
#End Region

#Region "SlopeStyle definieren"
    ''' <summary>
    ''' Aktualisieren des SurfaceSlopeStyle
    ''' </summary>
    ''' <param name="TrAct">Transaktionsobjekt</param>
    ''' <param name="AcadDoc">Autocad-Dokument</param>
    ''' <param name="SurfStyle">SurfaceStyle-Objekt</param>
    ''' <param name="SourceStyle">Vorlagedefinition, die Style-Definitionen sind zu übertragen</param>
    ''' <returns>Ergebnis OK oder Fehler</returns>
    Private Shared Function DGMCreateStyle_SlopeArrow(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                                      ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                                      ByRef SurfStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle, _
                                                       Optional ByRef SourceStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle = Nothing) As Boolean
        ' The result stays True unless the catch block below runs.
        Dim Ret As Boolean = True

        Try

            ' Without a template, the arrow component is built from the Slope settings; otherwise
            ' its values are copied from SourceStyle.
            If SourceStyle Is Nothing Then
                ' Erstelle Standard-Styles


                SurfStyle.SlopeArrowStyle.Display3dType = Autodesk.AECC.Interop.Land.AeccDisplay3dType.aec3dBoth
                ' The separate slope component only receives its 3D type; its display styles are
                ' not passed to DGMCreateStyle_Defaults in either branch, so their layer and
                ' visibility are left unchanged.
                SurfStyle.SlopeStyle.Display3dType = Autodesk.AECC.Interop.Land.AeccDisplay3dType.aec3dBoth
                ' Arrow size is taken from the SlopeArrowSize setting.
                SurfStyle.SlopeArrowStyle.ArrowScale = My.Settings.HMapDGM_SlopeArrowSize

                ' Arrows in 2D and 3D share the Slope layer and color and the SlopeShow
                ' visibility.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.SlopeArrowStyle.DisplayStyle2d, _
                                        My.Settings.HMapDGM_SlopeLayer, My.Settings.HMapDGM_SlopeLayerColor, My.Settings.HMapDGM_SlopeShow)
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.SlopeArrowStyle.DisplayStyle3d, _
                                        My.Settings.HMapDGM_SlopeLayer, My.Settings.HMapDGM_SlopeLayerColor, My.Settings.HMapDGM_SlopeShow)

            Else
                'Kopiere Style

                SurfStyle.SlopeArrowStyle.Display3dType = SourceStyle.SlopeArrowStyle.Display3dType
                ' Both 3D types and the arrow scale are copied so the arrows match the template's.
                SurfStyle.SlopeStyle.Display3dType = SourceStyle.SlopeStyle.Display3dType
                SurfStyle.SlopeArrowStyle.ArrowScale = SourceStyle.SlopeArrowStyle.ArrowScale
                ' Layer and color remain the configured slope layer; each arrow display style
                ' copies only its template visibility.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.SlopeArrowStyle.DisplayStyle2d, _
                                        My.Settings.HMapDGM_SlopeLayer, _
                                        My.Settings.HMapDGM_SlopeLayerColor, _
                                        SourceStyle.SlopeArrowStyle.DisplayStyle2d.Visible _
                                        )
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                        SurfStyle.SlopeArrowStyle.DisplayStyle3d, _
                        My.Settings.HMapDGM_SlopeLayer, _
                        My.Settings.HMapDGM_SlopeLayerColor, _
                        SourceStyle.SlopeArrowStyle.DisplayStyle3d.Visible _
                        )

            End If

        Catch ex As Exception
            ' Logged and swallowed; callers learn of the failure only through the False result.
            Call TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Definieren von SlopeStyle", _
                                                  "TORTERIO.HMap.HMapDGM.DGMCreateStyle_SlopeArrow", _
                                                  ex)
            Ret = False
        End Try

        Return Ret


    End Function
#End Region

#Region "FacesStyle definieren"
    ''' <summary>
    ''' Aktualisieren des SurfaceTriangleStyle
    ''' </summary>
    ''' <param name="TrAct">Transaktionsobjekt</param>
    ''' <param name="AcadDoc">Autocad-Dokument</param>
    ''' <param name="SurfStyle">SurfaceStyle-Objekt</param>
    ''' <param name="SourceStyle">Vorlagedefinition, die Style-Definitionen sind zu übertragen</param>
    ''' <returns>Ergebnis OK oder Fehler</returns>
    Private Shared Function DGMCreateStyle_Faces(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                                 ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                                 ByRef SurfStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle, _
                                                 Optional ByRef SourceStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle = Nothing) As Boolean
        ' Same result convention as the other component functions.
        Dim Ret As Boolean = True

        Try

            ' Without a template, the Face settings are used; otherwise the triangle component is
            ' copied from SourceStyle.
            If SourceStyle Is Nothing Then
                ' Erstelle Standard-Styles

                SurfStyle.TriangleStyle.Display3dType = Autodesk.AECC.Interop.Land.AeccDisplay3dType.aec3dBoth

                ' Only the triangle component's 3D type and its two display styles are set; no
                ' other triangle property is touched in either branch.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.TriangleStyle.DisplayStyle2d, _
                                        My.Settings.HMapDGM_FaceLayer, My.Settings.HMapDGM_FaceLayerColor, My.Settings.HMapDGM_FaceShow)
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.TriangleStyle.DisplayStyle3d, _
                                        My.Settings.HMapDGM_FaceLayer, My.Settings.HMapDGM_FaceLayerColor, My.Settings.HMapDGM_FaceShow)

            Else
                'Kopiere Style
                SurfStyle.TriangleStyle.Display3dType = SourceStyle.TriangleStyle.Display3dType
                ' The template supplies only the 3D type and visibility; layer and color still
                ' come from the Face settings.
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                                        SurfStyle.TriangleStyle.DisplayStyle2d, _
                                        My.Settings.HMapDGM_FaceLayer, _
                                        My.Settings.HMapDGM_FaceLayerColor, _
                                        SourceStyle.TriangleStyle.DisplayStyle2d.Visible _
                                        )
                DGMCreateStyle_Defaults(TrAct, AcadDoc, _
                        SurfStyle.TriangleStyle.DisplayStyle3d, _
                        My.Settings.HMapDGM_FaceLayer, _
                        My.Settings.HMapDGM_FaceLayerColor, _
                        SourceStyle.TriangleStyle.DisplayStyle3d.Visible _
                        )

            End If

        Catch ex As Exception
            ' Logged under the faces method's name; the exception is not rethrown.
            Call TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Definieren von FaceStyle", _
                                                  "TORTERIO.HMap.HMapDGM.DGMCreateStyle_Faces", _
                                                  ex)
            Ret = False
        End Try

        Return Ret


    End Function
#End Region

#Region "Allgemein gehaltene Style-Einstellungen"
    ''' <summary>
    ''' Definieren eines Displaystyle
    ''' </summary>
    Private Shared Function DGMCreateStyle_Defaults(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                                    ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                                    ByRef DispStyle As Autodesk.AECC.Interop.Land.IAeccDisplayStyle, _
                                                    ByVal LayerName As String, _
                                                    ByVal LayerColor As Short, ByVal Visible As Boolean) As Boolean
        ' Shared helper for every display style set above; it returns False only when assigning a
        ' DispStyle property throws.
        Dim Ret As Boolean = True

        Try

            ' Layer creation has its own handler that discards any exception, so a failure there
            ' does not stop the display style from being pointed at LayerName. The caller's
            ' transaction and the document database are handed to createLayer, so the layer is
            ' created within the same transaction as the style changes.
            Try

                'Layer definieren
                Call TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.createLayer(TrAct, AcadDoc.Database, LayerName, LayerColor, -1)

            Catch ex As Exception
            End Try

            'Displaystyle definieren
            DispStyle.Color = 256
            ' Together with color index 256 (the AutoCAD ByLayer color) and ByLayer lineweight,
            ' this makes the display style take its color and lineweight from the layer, so the
            ' configured color only reaches the drawing through that layer.
            DispStyle.Layer = LayerName
            DispStyle.Lineweight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer
            ' Visibility is the only value here that callers take from a template in copy mode;
            ' layer, color and lineweight are set the same way in both modes.
            DispStyle.Visible = Visible

        Catch ex As Exception
            ' Logged under the helper's name; callers discard the returned value, so this log
            ' entry is the only trace of a failed display style.
            Call TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Definieren von DisplayStyle (allgemeine Eigenschaften)", _
                                                  "TORTERIO.HMap.HMapDGM.DGMCreateStyle_Defaults", _
                                                  ex)
            Ret = False
        End Try

        ' True unless a property assignment threw; a failed layer creation alone does not change
        ' it.
        Return Ret


    End Function
#End Region

#End Region


End Class
