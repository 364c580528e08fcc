' Exposes terrain-model display settings as checked properties for a property grid, and builds a
' graded surface that slopes from a closed boundary up or down to a target height. Each property
' reads and writes the application settings directly. Invalid input is refused with a message box
' and leaves the stored value unchanged. createDtmGradeObj drapes the boundary onto the source
' surface and offsets it inward by a distance derived from the height difference and the slope. It
' lifts that offset to the target height and builds the destination surface from both curves,
' using the draped boundary as the outer border.
Option Explicit On
Imports System
Imports System.Math
Imports Microsoft.VisualBasic

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface


Imports Autodesk.AECC.Interop.LAND

Partial Public Class HMapDGM

    Partial Public Class HMapDGM_Properties

        ''' <summary>
        ''' Only 1 to 255 is stored. Zero, negatives and 256 or more show a message and keep the
        ''' previous color.
        ''' </summary>
        <System.ComponentModel.Category("DGM Darstellung"), _
        System.ComponentModel.DisplayName("Dreiecksvermaschung Layerfarbe"), _
        System.ComponentModel.Description("Layerfarbe für Layer für Dreiecksvermaschung (1-255)")> _
        Public Property FaceLayerColor() As Int16
            Get
                Return My.Settings.HMapDGM_FaceLayerColor
            End Get
            Set(ByVal value As Int16)
                If value > 0 AndAlso value <= 255 Then
                    My.Settings.HMapDGM_FaceLayerColor = value
                Else
                    MsgBox("angegebene Layerfarbe ungültig (1-255)")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Leading and trailing blanks are trimmed before storing. A null, empty or all-blank name
        ''' is refused with a message, and the old name stays.
        ''' </summary>
        <System.ComponentModel.Category("DGM Darstellung"), _
        System.ComponentModel.DisplayName("Raster Layername"), _
       System.ComponentModel.Description("Layername für Anzeige von Raster")> _
      Public Property GridLayer() As String
            Get
                Return My.Settings.HMapDGM_GridLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim().Length > 0 Then
                    My.Settings.HMapDGM_GridLayer = value.Trim()
                Else
                    MsgBox("angegebene Layername ungültig")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same 1 to 255 check as the face layer color. Out-of-range input leaves the
        ''' stored color untouched.
        ''' </summary>
        <System.ComponentModel.Category("DGM Darstellung"), _
        System.ComponentModel.DisplayName("Raster Layerfarbe"), _
       System.ComponentModel.Description("Layerfarbe für Layer für Raster (1-255)")> _
      Public Property GridLayerColor() As Int16
            Get
                Return My.Settings.HMapDGM_GridLayerColor
            End Get
            Set(ByVal value As Int16)
                If value > 0 AndAlso value <= 255 Then
                    My.Settings.HMapDGM_GridLayerColor = value
                Else
                    MsgBox("angegebene Layerfarbe ungültig (1-255)")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Only strictly positive spacings are stored. Zero or negative input keeps the old
        ''' spacing.
        ''' </summary>
        <System.ComponentModel.Category("DGM Darstellung-Abmessungen"), _
        System.ComponentModel.DisplayName("Raster Abstand"), _
       System.ComponentModel.Description("Abstand für Raster")> _
      Public Property GridADist() As Double
            Get
                Return My.Settings.HMapDGM_GridADist
            End Get
            Set(ByVal value As Double)
                If value > 0 Then
                    My.Settings.HMapDGM_GridADist = value
                Else
                    MsgBox("angegebener Abstand muss größer 0 sein")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Browsable(False) hides this from the property grid, so it is set only from code. It uses
        ''' the same positive-only check as the A spacing.
        ''' </summary>
        <System.ComponentModel.Browsable(False), _
       System.ComponentModel.Category("DGM Darstellung-Abmessungen"), _
       System.ComponentModel.DisplayName("Raster Abstand B"), _
      System.ComponentModel.Description("Abstand B für Raster")> _
     Public Property GridBDist() As Double
            Get
                Return My.Settings.HMapDGM_GridBDist
            End Get
            Set(ByVal value As Double)
                If value > 0 Then
                    My.Settings.HMapDGM_GridBDist = value
                Else
                    MsgBox("angegebener Abstand muss größer 0 sein")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Trimmed and checked exactly like the grid layer name.
        ''' </summary>
        <System.ComponentModel.Category("DGM Darstellung"), _
        System.ComponentModel.DisplayName("Neigungen Layername"), _
       System.ComponentModel.Description("Layername für Anzeige von Neigungen (Neigungspfeile)")> _
      Public Property SlopeLayer() As String
            Get
                Return My.Settings.HMapDGM_SlopeLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim().Length > 0 Then
                    My.Settings.HMapDGM_SlopeLayer = value.Trim()
                Else
                    MsgBox("angegebene Layername ungültig")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The description names no range, but the setter still enforces 1 to 255.
        ''' </summary>
        <System.ComponentModel.Category("DGM Darstellung"), _
      System.ComponentModel.DisplayName("Neigungen Layerfarbe"), _
     System.ComponentModel.Description("Layerfarbe für Layer für Neigungspfeile")> _
    Public Property SlopeLayerColor() As Int16
            Get
                Return My.Settings.HMapDGM_SlopeLayerColor
            End Get
            Set(ByVal value As Int16)
                If value > 0 AndAlso value <= 255 Then
                    My.Settings.HMapDGM_SlopeLayerColor = value
                Else
                    MsgBox("angegebene Layerfarbe ungültig (1-255)")
                End If
            End Set
        End Property


        ''' <summary>
        ''' A scale factor, so only values above zero are accepted.
        ''' </summary>
        <System.ComponentModel.Category("DGM Darstellung-Abmessungen"), _
       System.ComponentModel.DisplayName("Neigungen Pfeilgröße"), _
      System.ComponentModel.Description("Skalierfaktor für Neigungspfeile)")> _
     Public Property SlopeArrowSize() As Double
            Get
                Return My.Settings.HMapDGM_SlopeArrowSize
            End Get
            Set(ByVal value As Double)
                If value > 0 Then
                    My.Settings.HMapDGM_SlopeArrowSize = value
                Else
                    MsgBox("angegebener Faktor muss größer 0 sein")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setters only change the in-memory settings. This call writes them to the settings
        ''' store.
        ''' </summary>
        Public Shared Sub saveSettings()

            My.Settings.Save()

        End Sub

        ''' <summary>
        ''' Read-only access to the IgnoreZ0 setting, which no property in this class exposes for
        ''' editing.
        ''' </summary>
        Public Shared Function HMapDGM_DGMIgnoreZ0() As Boolean

            Return My.Settings.HMapDGM_IgnoreZ0

        End Function

    End Class
    Public Enum CivilStyleTypeEnum
        AeccAlignmentStyle
        AeccProfileStyle
        AeccProfileViewStyle
        AeccSampleLineStyle
        AeccSectionViewStyle
    End Enum

End Class


Public Class HMapDGMGradingObj

    ''' <summary>
    ''' Selects how createDtmGradeObj turns DestHeight into a target elevation. It is either an
    ''' absolute elevation or a rise above the highest or lowest point of the draped boundary.
    ''' </summary>
    Public Enum DestHeightType
        Absolut
        RelToTopPoint
        RelToBottomPoint
    End Enum


    ''' <summary>
    ''' Erstellt ein neuen DgmGrade-Bereich mit den angegebenen Voraussetzungen
    ''' </summary>
    ''' <param name="TrAct">Aktive Transaction</param>
    ''' <param name="AcadDoc">AutoCAD-Dokument (cadDoc.cadDoc)</param>
    ''' <param name="DtmObjID">Abzugleichender Dgm</param>
    ''' <param name="DtmCutCurve">Polyline die die Randkontur des abzuaergenden Bereichs beinhaltet</param>
    ''' <param name="Neigung">Gewünschte Neigung des Bereichs</param>
    ''' <param name="DestHeight">Angabe der Zielhöhe wie in DestHeightType angegeben</param>
    ''' <param name="DestHeightType">Angabe Zielhöheberechnungsweise</param>
    ''' <remarks>DtmGrade-Objekt wird in der aktuellen Transaction erstellt</remarks>
    Public Shared Function createDtmGradeObj(ByRef TrAct As Transaction, ByRef AcadDoc As Document, _
                                             ByRef DtmObjID As ObjectId, ByRef DtmCutCurve As Curve, _
                                             ByVal DestDgmName As String, _
                                             ByVal Neigung As Double, _
                                             ByVal DestHeight As Double, ByVal DestHeightType As DestHeightType, _
                                             ByVal ExplodeToFaces As Boolean) As DBObjectCollection


        'Return-Obj
        Dim retVal As New DBObjectCollection

        Try
            ' Model space is opened for write because the draped boundary and the offset contour
            ' are appended to it as temporary entities.
            Dim acBlockTableRecord As BlockTableRecord = _
                TORTERIOAcadConn.TORTERIOAcTools.getModelSpace(TrAct, AcadDoc.Database, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            Dim cDtm As IAeccSurface = _
                TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(TrAct, DtmObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead).AcadObject

            ' Builds a 3D copy of the boundary whose elevations come from the source surface. If
            ' this yields Nothing, everything below is skipped and an empty collection is
            ' returned.
            Dim _3dCutCurve As Curve = HMapDGM.createCurveFromDgmHeights(cDtm, DtmCutCurve)

            If Not _3dCutCurve Is Nothing Then
                ' The draped boundary is added to the database, because it must be a database
                ' object to serve as breakline and border. It is erased again once the surface is
                ' built.
                acBlockTableRecord.AppendEntity(_3dCutCurve)
                TrAct.AddNewlyCreatedDBObject(_3dCutCurve, True)

                Dim curMinHeight As Double
                Dim curMaxHeight As Double

                ' The Z extents of the draped boundary give the lowest and highest terrain points
                ' along the edge, which are the basis for all three height modes.
                Dim _3dCutCurveExt As Extents3d = TORTERIOAcadConn.TORTERIOAcTools.getAcadOrigExtents3D(_3dCutCurve)
                ' curMinHeight is the reference on the terrain and curMaxHeight the target. Take
                ' boundary Z from 98 to 102: RelToTopPoint with DestHeight 2 gives 102 and 104,
                ' while Absolut with DestHeight 95 gives 100 (the mid height) and 95. The target
                ' may therefore lie below the reference.
                Select Case DestHeightType
                    Case HMapDGMGradingObj.DestHeightType.Absolut
                        curMinHeight = (_3dCutCurveExt.MaxPoint.Z + _3dCutCurveExt.MinPoint.Z) / 2
                        curMaxHeight = DestHeight
                    Case HMapDGMGradingObj.DestHeightType.RelToTopPoint
                        curMinHeight = _3dCutCurveExt.MaxPoint.Z
                        curMaxHeight = curMinHeight + DestHeight
                    Case HMapDGMGradingObj.DestHeightType.RelToBottomPoint
                        curMinHeight = _3dCutCurveExt.MinPoint.Z
                        curMaxHeight = curMinHeight + DestHeight
                End Select

                'Distanz für Versätze berechnen
                Dim dVersatz As Double = System.Math.Abs(curMinHeight - curMaxHeight) / Neigung

                ' dVersatz, computed just above as the height difference divided by Neigung, is a
                ' horizontal run; a difference of 2 at Neigung 0.5 gives 4. The boundary is
                ' projected flat along Z, so offsets and areas are measured in plan.
                Dim cutCurveProj As Curve = _
                    TORTERIOAcadConn.TORTERIOAcTools.CurveProject(DtmCutCurve, New Plane, New Vector3d(0, 0, 1))
                ' A tiny trial offset shows which sign of distance moves this curve outward,
                ' because the side an offset goes to depends on the curve's direction.
                Dim dgObjColl As DBObjectCollection = cutCurveProj.GetOffsetCurves(0.00001)

                If Not dgObjColl Is Nothing AndAlso dgObjColl.Count > 0 Then
                    'Wird kleinere oder größere Fläche erhalten
                    Dim bVersatzIsLess As Boolean = True 'Default
                    ' If any trial curve encloses more area than the original, positive offsets
                    ' grow the shape. The distance is then negated so the real offset stays inside
                    ' the boundary. The trial curves are only measured and disposed.
                    Dim dArea As Double = cutCurveProj.Area
                    For Each actCurve As Curve In dgObjColl
                        If actCurve.Area > dArea Then
                            bVersatzIsLess = False
                        End If
                        actCurve.Dispose()
                    Next

                    If Not bVersatzIsLess Then
                        dVersatz = -1 * dVersatz
                    End If

                    ' When dVersatz is too large for the shape, this offset can come back empty or
                    ' split into several pieces. An empty result is reported as not possible with
                    ' the given height and slope.
                    Dim dgRefObjColl As DBObjectCollection = cutCurveProj.GetOffsetCurves(dVersatz)

                    If Not dgRefObjColl Is Nothing AndAlso dgRefObjColl.Count > 0 Then
                        'Für die folgende Verwendung notwendig
                        Dim dgRefObj As Curve = Nothing
                        ' Of several pieces, only the one with the largest area is kept as the
                        ' upper edge. Every other piece is disposed, so only dgRefObj remains.
                        For Each actCurve As Curve In dgRefObjColl
                            If dgRefObj Is Nothing Then
                                dgRefObj = actCurve
                            Else
                                If dgRefObj.Area < actCurve.Area Then
                                    dgRefObj.Dispose()
                                    dgRefObj = actCurve
                                Else
                                    actCurve.Dispose()
                                End If
                            End If
                        Next

                        ' Lifts the flat contour by curMaxHeight, so the inner edge sits at the
                        ' target height while the draped outer edge stays on the terrain. The
                        ' triangles between the two edges form the slope.
                        dgRefObj.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, curMaxHeight)))

                        'In den Block übertragen
                        acBlockTableRecord.AppendEntity(dgRefObj)
                        TrAct.AddNewlyCreatedDBObject(dgRefObj, True)

                        'Erstellung eines neuen Oberflächenobjektes
                        Dim cDgmNew As IAeccSurface = HMapDGM.DGMGetCreate(AcadDoc, DestDgmName, DestDgmName, False)
                        If Not HMapDGM.removeDGMBorders(cDgmNew) Then
                            cDgmNew = HMapDGM.DGMGetCreate(AcadDoc, DestDgmName, DestDgmName, True)
                        End If
                        HMapDGM.removeDGMBreakLines(cDgmNew)
                        cDgmNew.Rebuild()

                        ' Both the draped boundary and the lifted contour are added as breaklines
                        ' so the triangulation follows them. The draped boundary also becomes the
                        ' outer border that clips the surface to the graded area.
                        HMapDGM.setDGMBreakLines3D(cDgmNew, CType(_3dCutCurve, DBObject), False)
                        HMapDGM.setDGMBreakLines3D(cDgmNew, CType(dgRefObj, DBObject), False)
                        HMapDGM.setDGMBorder(cDgmNew, _3dCutCurve, DestDgmName & "_Outer", False, True, False)

                        If Not cDgmNew Is Nothing Then
                            ' With ExplodeToFaces, the surface is turned into face entities
                            ' returned in retVal, and it is deleted unless it is the shared
                            ' temporary surface. Otherwise the surface entity itself, opened for
                            ' write, is the single returned object.
                            If ExplodeToFaces Then
                                retVal = HMapDGM.DGMExplodeToFaces(TrAct, AcadDoc, cDgmNew, False, Nothing, 0)


                                'DGM Löschen
                                If cDgmNew.Name <> HMapTempSurf.TempDgmName Then
                                    cDgmNew.Delete()
                                End If
                            Else
                                retVal.Add(TORTERIOAcadConn.TORTERIOAcTools.getObjectByHandle(TrAct, AcadDoc.Database, cDgmNew.Handle, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite))
                            End If
                        End If


                        '3D Polyline löschen
                        dgRefObj.Erase()
                        ' The lifted contour is erased only after the surface has been built from
                        ' it.
                        dgRefObj.Dispose()
                    Else
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("DgmGrade-Erstellung ist mit dieser Zielhoehen und Neigungsangabe nicht möglich", _
                                                    "TORTERIO.HMap.HMapDGMGradingObj.createDtmGradeObj", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Details, False, Nothing)
                    End If
                Else
                    ' Reached when the trial offset produces no curves, so no inward direction can
                    ' be chosen.
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Versetzen im Zuge der DgmGrade-Erstellung", _
                                                "TORTERIO.HMap.HMapDGMGradingObj.createDtmGradeObj", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Details, False, Nothing)
                End If

                If Not cutCurveProj Is Nothing Then
                    ' The flat projection is released whether or not the offsets succeeded.
                    cutCurveProj.Dispose()
                End If

                '3D Polyline löschen
                _3dCutCurve.Erase()
                ' The draped boundary is erased last, after all its uses as breakline and border.
                _3dCutCurve.Dispose()

            End If

        Catch ex As System.Exception
            ' Any exception is logged here, and the function then returns whatever retVal held at
            ' that moment.
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Erstellung eines Verschneidungsobjekts", _
                                        "TORTERIO.HMap.HMapDGMCutObj.createDtmCutObj", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Details, False, Nothing)
        End Try

        ' The collection is empty when the draped boundary, the trial offset or the inward offset
        ' could not be produced.
        Return retVal

    End Function


End Class
