' Builds and edits Civil 3D TIN surfaces from boundary curves through the AECC COM interop layer,
' reaching each database object's COM counterpart through its AcadObject property.
' DGMCreateFromBoundaries is the main path: it turns one outline and optional islands into 3D
' polylines against a source surface, clears a destination surface, adds those polylines as
' breaklines and boundaries, optionally raises or explodes the result, and then erases the helper
' polylines. The public boundary entry points validate their input, resolve the surface COM object
' and pass it to the Friend setDGMBorder helper, which chooses the boundary type. Except for the
' two AddIslands methods, the public methods first require the shared Initialized flag, and most
' methods refresh the shared pAeccAppCOM before reading AeccDocCOM. Most failures are reported as
' messages and returned as False, -1 or Nothing.
Option Explicit On

Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Acds = Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Acis = Autodesk.AutoCAD.Interop
Imports Acis2 = Autodesk.AutoCAD.Interop.Common
Imports Aecc = Autodesk.AECC.Interop
Imports AeccLand = Autodesk.AECC.Interop.Land
Imports AeccUiLand = Autodesk.AECC.Interop.UiLand

Imports ISA = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports ISA2 = TORTERIO.TORTERIOAcadConn.TORTERIOAcConn

Imports ISS = TORTERIO.TORTERIOStringLib.TORTERIOStringLib

Imports ISG2D = TORTERIO.TORTERIOGeometry.TORTERIO2DGeometry

Imports ISM = TORTERIO.TORTERIOTools.TORTERIOMessaging

Partial Public Class HMapDGM


#Region "HMapDGM.DGMCreateFromBoundaries"
    ''' <summary>
    ''' Builds or refills the surface named DestDgmName from one outline curve and any island
    ''' curves, taking heights from SourceDgm. It returns the exploded face objects when
    ''' ExplodeToFaces is set, otherwise the surface object itself, and Nothing on every failure
    ''' path. Exactly one outline is accepted; a collection with two or more outlines is rejected
    ''' with a message.
    ''' </summary>
    Public Shared Function DGMCreateFromBoundaries( _
                ByRef TrAct As Transaction, ByRef AcadDoc As Document, ByRef SourceDgm As Object, _
                ByVal DestDgmName As String, ByRef DestDgmOutlines As DBObjectCollection, _
                ByRef DestDgmIslands As DBObjectCollection, _
                ByVal BorderName As String, ByVal ExplodeToFaces As Boolean, ByVal addToModelSpace As Boolean, _
                ByVal RaiseValue As Double _
            ) As DBObjectCollection

        ' Starts with an empty collection so the Nothing conversion at the end covers every branch
        ' that adds nothing.
        DGMCreateFromBoundaries = New Acds.DatabaseServices.DBObjectCollection
        If Initialized = True Then
            ' SourceDgm must be a DBObject whose AcadObject is an AECC surface, or the cast below
            ' throws.
            If (SourceDgm IsNot Nothing) AndAlso (DestDgmOutlines IsNot Nothing) AndAlso (DestDgmOutlines.Count > 0) Then
                pAeccAppCOM = getAeccApp(True)
                Dim pAeccDocCOM As AeccUiLand.IAeccDocument = AeccDocCOM
                Dim oAeccSurfacesCOM As AeccLand.IAeccSurfaces = pAeccDocCOM.Surfaces
                Dim blockTableRecordOut As BlockTableRecord = Nothing
                Dim AeccSurface_SrcObjectCOM As AeccLand.IAeccSurface = CType(CType(SourceDgm, Acds.DatabaseServices.DBObject).AcadObject, AeccLand.IAeccSurface)

                Dim DgmOutlinesCollection As New DBObjectCollection
                Dim DgmIslandsCollection As New DBObjectCollection

                If DestDgmOutlines.Count = 1 Then
                    ' The flat outline becomes a Polyline3d built from the source surface's
                    ' heights; Nothing here aborts the whole build with the message below.
                    Dim DestDgmOutlinePline As Polyline3d = createCurveFromDgmHeights(AeccSurface_SrcObjectCOM, CType(DestDgmOutlines.Item(0), Curve))
                    If (DestDgmOutlinePline IsNot Nothing) Then
                        'DgmOutlineCollection anfüllen
                        DgmOutlinesCollection.Add(DestDgmOutlinePline)

                        'Inseln 
                        If (DestDgmIslands IsNot Nothing) AndAlso (DestDgmIslands.Count > 0) Then
                            ' Islands whose conversion returns Nothing are dropped silently, so
                            ' the island collection can hold fewer items than DestDgmIslands.
                            For Each foundCurve As Curve In DestDgmIslands
                                Dim pIslandPoly As Polyline3d = createCurveFromDgmHeights(AeccSurface_SrcObjectCOM, foundCurve)
                                If (pIslandPoly IsNot Nothing) Then
                                    'DgmIslandsCollection anfüllen
                                    DgmIslandsCollection.Add(pIslandPoly)
                                End If
                            Next
                        End If

                        ' TryCast yields Nothing for a surface that is not a TIN surface, which
                        ' sends the run to the failure branch where the helper polylines are only
                        ' disposed.
                        Dim pAeccSurf_Out As AeccLand.IAeccTinSurface = TryCast(DGMGetCreate(AcadDoc, DestDgmName, DestDgmName, False), AeccLand.AeccTinSurface)
                        Dim AllWasWell As Boolean = False
                        ' Existing breaklines and boundaries are cleared first, so the rebuilt
                        ' surface reflects only the new curves; a failure here is only printed to
                        ' the debug output and the build continues.
                        If (pAeccSurf_Out IsNot Nothing) Then
                            'Grenzen & Breaklines entfernen
                            If Not removeDGMBreakLines(pAeccSurf_Out) Then Debug.Print("Fehler bei Entfernen von Breaklines")
                            If Not removeDGMBorders(pAeccSurf_Out) Then Debug.Print("Fehler bei Entfernen von Boundaries")

                            'Objekte hinzufügen
                            If blockTableRecordOut Is Nothing Then blockTableRecordOut = ISA.getModelSpace(TrAct, AcadDoc.Database, OpenMode.ForWrite)
                            ' aEntArray holds the COM entities passed as breaklines: index 0 is
                            ' the outline and indexes 1 to n are the islands.
                            Dim aEntArray(-1) As Acis2.AcadEntity
                            ReDim aEntArray(0)
                            ' The polylines must be in model space and in the transaction before
                            ' their AcadObject can be handed to the COM breakline and boundary
                            ' calls.
                            blockTableRecordOut.AppendEntity(CType(DgmOutlinesCollection(0), Entity))
                            TrAct.AddNewlyCreatedDBObject(DgmOutlinesCollection(0), True)
                            aEntArray(0) = DgmOutlinesCollection(0).AcadObject
                            If DgmIslandsCollection.Count > 0 Then
                                ' ReDim Preserve with Count as the upper bound gives Count + 1
                                ' slots; with 2 islands the array becomes indexes 0..2, keeping
                                ' the outline at 0.
                                ReDim Preserve aEntArray(DgmIslandsCollection.Count)
                                Dim I As Integer = 1
                                For Each islandCurve As Entity In DgmIslandsCollection
                                    blockTableRecordOut.AppendEntity(islandCurve)
                                    TrAct.AddNewlyCreatedDBObject(islandCurve, True)
                                    aEntArray(I) = islandCurve.AcadObject
                                    I += 1
                                Next
                            End If

                            'Breaklines hinzufügen
                            Dim InitialBreaklineType As Integer = 0
                            ' Breakline type 0 is passed as-is; outline and islands go in as one
                            ' breakline set before any boundary is added.
                            If setDGMBreakLines3D(pAeccSurf_Out, aEntArray, InitialBreaklineType) Then
                                'Outline einrechnen
                                If setDGMBorder(pAeccSurf_Out, CType(DgmOutlinesCollection.Item(0), Curve), BorderName, False, False, False) Then
                                    'Inselgrenzen einrechnen
                                    If DgmIslandsCollection.Count > 0 Then
                                        ' Each island is added as a void boundary; a failing
                                        ' island only logs a message and does not clear
                                        ' AllWasWell.
                                        For Each islandCurve As Curve In DgmIslandsCollection
                                            If Not setDGMBorder(pAeccSurf_Out, islandCurve, BorderName, True, False, False) Then
                                                Call ISM.MessageAdd("Erstellung des Geländes fehlerhaft (Innenkante konnte nicht eingerechnet werden, es wird fortgesetzt)", "TORTERIO.HMap.HMapDGM.DGMCreateFromBoundaries")
                                            End If
                                        Next
                                    End If
                                    ' AllWasWell becomes True only when both the breaklines and
                                    ' the outer border succeed.
                                    AllWasWell = True
                                Else
                                    Call ISM.MessageAdd("Erstellung des Geländes fehlerhaft (Aussenkante konnte nicht eingerechnet werden)", "TORTERIO.HMap.HMapDGM.DGMCreateFromBoundaries")
                                End If
                            Else
                                Call ISM.MessageAdd("Erstellung des Geländes fehlerhaft (Bruchkanten konnten nicht eingerechnet werden)", "TORTERIO.HMap.HMapDGM.DGMCreateFromBoundaries")
                            End If
                            If (AllWasWell = True) Then
                                ' Moving from the origin (0,0,0) to (0,0,RaiseValue) shifts the
                                ' whole surface vertically; for example, RaiseValue 1.5 lifts
                                ' every point by 1.5 units. A RaiseValue of 0 skips the move.
                                If (RaiseValue <> 0) Then
                                    ' New Double(2) {} is a three-element array of zeros, used as
                                    ' the base point.
                                    Dim oBasePoint As Object = New Double(2) {}
                                    Dim oDestPoint As Object = New Double() {0.0, 0.0, RaiseValue}
                                    CType(pAeccSurf_Out, AeccLand.IAeccSurface).Move(oBasePoint, oDestPoint)
                                End If
                            End If
                            ' A partly built surface is deleted, so a failed run leaves no
                            ' destination surface behind.
                            If AllWasWell = False AndAlso pAeccSurf_Out IsNot Nothing Then
                                pAeccSurf_Out.Delete()
                                pAeccSurf_Out = Nothing
                            Else
                                ' When faces are wanted, the result is the set of objects made by
                                ' DGMExplodeToFaces, and the surface is deleted afterwards, so
                                ' only the faces remain.
                                If (pAeccSurf_Out IsNot Nothing) AndAlso ExplodeToFaces Then
                                    '-- Objekt wieder erstellen, wenn man in Breaklines gefilterte Geländeflächen generieren will
                                    DGMCreateFromBoundaries = DGMExplodeToFaces(TrAct, AcadDoc, pAeccSurf_Out, addToModelSpace, Nothing, Nothing)
                                    pAeccSurf_Out.Delete()
                                Else
                                    '-- Objekt wieder erstellen, wenn nur eine normalisierte Hoheitsfläche gewünscht ist
                                    DGMCreateFromBoundaries.Add(ISA.getObjectByHandle(TrAct, AcadDoc.Database, pAeccSurf_Out.Handle, OpenMode.ForWrite))
                                End If
                            End If

                            ' The projected helper polylines are erased on both the success and
                            ' the failure path; without a target surface they are only disposed.
                            DgmOutlinesCollection.Item(0).Erase()
                            ' Dispose after Erase releases the managed wrapper; the helper curves
                            ' are no longer needed once they have been added to the surface.
                            DgmOutlinesCollection.Item(0).Dispose()
                            If DgmIslandsCollection.Count > 0 Then
                                For Each islandCurve As Entity In DgmIslandsCollection
                                    islandCurve.Erase()
                                    islandCurve.Dispose()
                                Next
                            End If

                        Else
                            ' No target surface was obtained, so the helper polylines were never
                            ' added to the database and are only disposed.
                            Call ISM.MessageAdd("Erstellung des Geländes fehlerhaft", "TORTERIO.HMap.HMapDGM.DGMCreateFromBoundaries")
                            DgmOutlinesCollection.Item(0).Dispose()
                            For Each islandCurve As Entity In DgmIslandsCollection
                                islandCurve.Dispose()
                            Next
                        End If
                    Else
                        ' The hexadecimal handle of the outline is included so the failing curve
                        ' can be located in the drawing.
                        Call ISM.MessageAdd("Outline für Geländeerstellung konnte nicht auf Gelände projiziert werden (Handle: &h" & Hex(DestDgmOutlines.Item(0).Handle.Value) & ")", "TORTERIO.HMap.HMapDGM.DGMCreateFromBoundaries")
                    End If
                Else
                    Call ISM.MessageAdd("Mehr als eine Outline für Geländeerstellung ist derzeit nicht möglich", "TORTERIO.HMap.HMapDGM.DGMCreateFromBoundaries")
                End If
            Else
                Call ISM.MessageAdd("Fehler bei Funktionsaufruf der Civil-Modulinitialisierung (unzureichende Parameterangaben)", "TORTERIO.HMap.HMapDGM.DGMCreateFromBoundaries")
            End If
        Else
            Call ISM.MessageAdd("Fehler bei Funktionsaufruf der Civil-Modulinitialisierung", "TORTERIO.HMap.HMapDGM.DGMCreateFromBoundaries")
        End If

        ' Callers get Nothing rather than an empty collection, so a Nothing check is enough to
        ' detect failure.
        If DGMCreateFromBoundaries IsNot Nothing AndAlso DGMCreateFromBoundaries.Count = 0 Then DGMCreateFromBoundaries = Nothing
    End Function
#End Region


#Region "HMapDGM.DGMCount"
    ''' <summary>
    ''' Returns the number of surfaces in the active Civil document: -1 when the module is not
    ''' initialized or access throws, 0 when the Surfaces collection is Nothing, and otherwise its
    ''' Count.
    ''' </summary>
    Public Shared Function DGMCount(ByRef AcadDoc As Document) As Integer

        ' -1 is kept as the error marker so callers can tell a failure apart from a drawing with
        ' no surfaces.
        Dim fAnzahl As Integer = -1
        If Initialized = True Then
            Try
                pAeccAppCOM = getAeccApp(True)
                Dim pAeccDocCOM As AeccUiLand.IAeccDocument = AeccDocCOM
                If (pAeccDocCOM.Surfaces IsNot Nothing) Then
                    Dim oAeccSurfacesCOM As AeccLand.IAeccSurfaces = pAeccDocCOM.Surfaces
                    fAnzahl = oAeccSurfacesCOM.Count
                Else
                    fAnzahl = 0
                End If
            Catch ex As Exception
                Call ISA2.AcSendMessage("in der aktuellen DWG kann auf 'Surfaces' nicht zugegriffen werden, Abbruch", True, False)
            End Try
        Else
            Call ISA2.AcSendMessage("LandUI kann nicht initialisiert werden, Abbruch", True, False)
        End If
        DGMCount = fAnzahl

    End Function
#End Region

#Region "HMapDGM.DGMCopyStyle"
    ''' <summary>
    ''' Builds a temporary surface style named HMapTempSurfaceStyle whose boundary, contour, grid,
    ''' slope arrow and face settings come from SourceStyle. It returns Nothing if the style cannot
    ''' be added or if any step throws.
    ''' </summary>
    Private Shared Function DGMCopyStyle( _
                ByRef TrAct As Transaction, _
                ByRef AcadDoc As Document, _
                ByRef AeccDoc As AeccUiLand.IAeccDocument, _
                ByRef SourceStyle As AeccLand.IAeccSurfaceStyle _
            ) As AeccLand.IAeccSurfaceStyle

        DGMCopyStyle = Nothing
        Try
            '-- Standard-Geländestil ändern!!!
            Dim oStandardAeccDgmStyleCOM As AeccLand.IAeccSurfaceStyle = CType(AeccDoc.SurfaceStyles, AeccLand.IAeccSurfaceStyles).Item("Standard")
            ' This changes the document's "Standard" style itself before the temporary style
            ' exists, so its minor and major contour intervals stay changed even when the steps
            ' below fail.
            CType(oStandardAeccDgmStyleCOM.ContourStyle, AeccLand.IAeccSurfaceContourStyle).MinorContourInterval = CType(SourceStyle.ContourStyle, AeccLand.IAeccSurfaceContourStyle).MinorContourInterval
            CType(oStandardAeccDgmStyleCOM.ContourStyle, AeccLand.IAeccSurfaceContourStyle).MajorContourInterval = CType(SourceStyle.ContourStyle, AeccLand.IAeccSurfaceContourStyle).MajorContourInterval
            '-- temporären Geländestil erstellen
            Dim oTempAeccDgmStyleCOM As AeccLand.IAeccSurfaceStyle = CType(AeccDoc.SurfaceStyles, AeccLand.IAeccSurfaceStyles).Add("HMapTempSurfaceStyle")

            ' The five helper calls each fill one display component of the new style from
            ' SourceStyle; the style is returned only after all of them have run.
            If oTempAeccDgmStyleCOM IsNot Nothing Then
                '-- aktuellen DGM-Stil kopieren und temporärem Stil zuweisen (= Standard-Geländestil kopieren)
                DGMCreateStyle_Boundary(TrAct, AcadDoc, oTempAeccDgmStyleCOM, SourceStyle)
                DGMCreateStyle_Contour(TrAct, AcadDoc, oTempAeccDgmStyleCOM, SourceStyle)
                DGMCreateStyle_Grid(TrAct, AcadDoc, oTempAeccDgmStyleCOM, SourceStyle)
                DGMCreateStyle_SlopeArrow(TrAct, AcadDoc, oTempAeccDgmStyleCOM, SourceStyle)
                DGMCreateStyle_Faces(TrAct, AcadDoc, oTempAeccDgmStyleCOM, SourceStyle)
                DGMCopyStyle = oTempAeccDgmStyleCOM
            End If
        Catch ex As Exception
            Call ISM.MessageAdd("Fehler beim Kopieren von DGMStyle", "TORTERIO.HMap.HMapDGM.DGMCopyStyle", ex)
        End Try

    End Function
#End Region

#Region "HMapDGM.setDGMBorder"
    ''' <summary>
    ''' Adds Border as the outer boundary of the surface identified by DgmObjID, by default first
    ''' removing all existing boundaries. It returns True only if the helper succeeds.
    ''' </summary>
    Public Shared Function setDGMBorder( _
                ByRef TrAct As Transaction, ByRef AcadDoc As Document, _
                ByVal DgmObjID As ObjectId, ByVal Border As Curve, _
                Optional ByVal removePreviousOutlines As Boolean = True, _
                Optional ByVal BorderName As String = "HMapBorder" _
            ) As Boolean

        setDGMBorder = False
        If Initialized = True Then
            ' A null or erased border, or an invalid or erased surface id, returns False with a
            ' message and no surface access.
            If DgmObjID.IsValid AndAlso Not DgmObjID.IsErased AndAlso Border IsNot Nothing AndAlso Not Border.IsErased Then
                Dim AeccSurface_COM As AeccLand.IAeccSurface = Nothing
                Try
                    pAeccAppCOM = getAeccApp(True)
                    Dim pAeccDocCOM As AeccUiLand.IAeccDocument = AeccDocCOM
                    Dim AeccSurface_DBObject As DBObject = ISA.getObjectByObjectID(TrAct, DgmObjID, OpenMode.ForRead)
                    ' The DBObject is opened for read only; the boundary change is made on its COM
                    ' surface object.
                    AeccSurface_COM = CType(AeccSurface_DBObject.AcadObject, AeccLand.IAeccSurface)
                    If AeccSurface_COM IsNot Nothing Then
                        setDGMBorder = setDGMBorder(AeccSurface_COM, Border, BorderName, False, removePreviousOutlines, False)
                    End If
                Catch ex As Exception
                    Call ISM.MessageAdd("in der aktuellen DWG kann auf 'Surfaces' nicht zugegriffen werden", "TORTERIO.HMap.HMapDGM.setDGMBorder")
                Finally

                End Try
            Else
                Call ISM.MessageAdd("Kein Name für Gelände angegeben", "TORTERIO.HMap.HMapDGM.setDGMBorder")
            End If
        Else
            Call ISM.MessageAdd("LandUI kann nicht initialisiert werden", "TORTERIO.HMap.HMapDGM.setDGMBorder")
        End If
    End Function
#End Region

#Region "HMapDGM.setDGMBorder (Helper)"
    ''' <summary>
    ''' Adds Curve to DgmObj's boundary list and returns True when no exception occurs. The boundary
    ''' type depends on the flags: outer for IsIsland False, void for IsIsland True, and
    ''' aeccInvisibleBoundary when isIslandOfIsland is also True. isIslandOfIsland is ignored when
    ''' IsIsland is False.
    ''' </summary>
    Friend Shared Function setDGMBorder( _
                ByRef DgmObj As AeccLand.IAeccSurface, _
                ByRef Curve As Curve, ByVal BorderName As String, _
                ByVal IsIsland As Boolean, _
                ByVal removePreviousBorders As Boolean, _
                ByVal isIslandOfIsland As Boolean _
            ) As Boolean

        setDGMBorder = False
        Try
            '-- Existing Boundaries entfernen
            If removePreviousBorders = True Then
                ' The loop always removes index 0 until Count is 0, because the list shrinks after
                ' each removal. aeccDeleteFromDrawingOnly differs from the option used in
                ' removeDGMBorders.
                While CType(DgmObj.Boundaries, AeccLand.IAeccSurfaceBoundaries).Count > 0
                    CType(DgmObj.Boundaries, AeccLand.IAeccSurfaceBoundaries).Remove(0, AeccLand.AeccDeleteDefinitionFromType.aeccDeleteFromDrawingOnly)
                End While
            End If

            '-- Outline hinzufügen
            Dim AeccBoundryType As AeccLand.AeccBoundaryType = AeccLand.AeccBoundaryType.aeccNotOverridden '4
            '-- Island of Island FIX
            If IsIsland = True Then
                If isIslandOfIsland Then
                    AeccBoundryType = AeccLand.AeccBoundaryType.aeccInvisibleBoundary ' -- Insel einer Insel
                Else
                    AeccBoundryType = AeccLand.AeccBoundaryType.aeccVoidBoundary '2
                End If
            End If
            ' Each boundary is named from BorderName plus the curve handle in hex, e.g.
            ' "HMapBorder_2A3F" for handle 0x2A3F. The breakline flag and mid-ordinate distance
            ' come from My.Settings, and the returned boundary object is not used further.
            Dim aeccSurfaceBoundary As AeccLand.IAeccSurfaceBoundary = CType(DgmObj.Boundaries, AeccLand.IAeccSurfaceBoundaries).Add(CType(Curve.AcadObject, Acis2.AcadEntity), BorderName & "_" & Hex(Curve.Handle.Value), AeccBoundryType, My.Settings.HMapDGM_BorderBreakLines, My.Settings.HMapDGM_MidOrdDist)

            setDGMBorder = True
        Catch ex As Exception
            ' Any COM failure, such as a curve type the surface rejects, ends here and leaves the
            ' result False.
            Call ISM.MessageAdd("Grenze konnte dem Gelände nicht zugewiesen werden (Handle: &h" & Hex(Curve.Handle.Value) & ")", "TORTERIO.HMap.HMapDGM.setDGMBorder", ex)
        End Try
    End Function
#End Region

#Region "HMapDGM.setDGMBorderIsland"
    ''' <summary>
    ''' Works like the public setDGMBorder but adds Border as a void island boundary. With the
    ''' default removePreviousOutlines True, all existing boundaries, including the outer one, are
    ''' removed first, so callers adding to an outlined surface must pass False.
    ''' </summary>
    Public Shared Function setDGMBorderIsland( _
                ByRef TrAct As Transaction, ByRef AcadDoc As Document, _
                ByVal DgmObjID As ObjectId, ByVal Border As Curve, _
                Optional ByVal removePreviousOutlines As Boolean = True, _
                Optional ByVal BorderName As String = "HMapBorder" _
            ) As Boolean

        setDGMBorderIsland = False
        If Initialized = True Then
            If DgmObjID.IsValid AndAlso Not DgmObjID.IsErased AndAlso Border IsNot Nothing AndAlso Not Border.IsErased Then
                Dim AeccSurface_COM As AeccLand.IAeccSurface = Nothing
                Try
                    pAeccAppCOM = getAeccApp(True)
                    Dim pAeccDocCOM As AeccUiLand.IAeccDocument = AeccDocCOM
                    Dim AeccSurface_DBObject As DBObject = ISA.getObjectByObjectID(TrAct, DgmObjID, OpenMode.ForRead)
                    AeccSurface_COM = CType(AeccSurface_DBObject.AcadObject, AeccLand.IAeccSurface)
                    If AeccSurface_COM IsNot Nothing Then
                        ' IsIsland True with isIslandOfIsland False selects aeccVoidBoundary in
                        ' the helper.
                        setDGMBorderIsland = setDGMBorder(AeccSurface_COM, Border, BorderName, True, removePreviousOutlines, False)
                    End If
                Catch ex As Exception
                    Call ISM.MessageAdd("in der aktuellen DWG kann auf 'Surfaces' nicht zugegriffen werden", "TORTERIO.HMap.HMapDGM.setDGMBorderIsland")
                Finally

                End Try
            Else
                Call ISM.MessageAdd("Kein Name für Gelände angegeben", "TORTERIO.HMap.HMapDGM.setDGMBorderIsland")
            End If
        Else
            Call ISM.MessageAdd("LandUI kann nicht initialisiert werden", "TORTERIO.HMap.HMapDGM.setDGMBorderIsland")
        End If
    End Function
#End Region

#Region "HMapDGM.setDGMBorder_AddIslands"
    ''' <summary>
    ''' Adds each polyline in PLineIDs as a void island of the surface DgmID and keeps its existing
    ''' boundaries, then rebuilds the surface once. It returns True even if single islands failed,
    ''' but False if the surface or any id cannot be opened or cast.
    ''' </summary>
    Public Shared Function setDGMBorder_AddIslands( _
                ByRef TrAct As Transaction, _
                ByRef DgmID As ObjectId, _
                ByRef PLineIDs As ObjectIdCollection _
            ) As Boolean

        setDGMBorder_AddIslands = False

        If (DgmID.IsValid) AndAlso (TrAct IsNot Nothing) AndAlso (PLineIDs IsNot Nothing) AndAlso (PLineIDs.Count >= 0) Then
            Try
                pAeccAppCOM = getAeccApp(True)
                Dim pAeccDocCOM As AeccUiLand.IAeccDocument = AeccDocCOM

                Dim dgmObj As DBObject = ISA.getObjectByObjectID(TrAct, DgmID, OpenMode.ForRead)
                ' CType throws when the object is not a TIN surface; the Catch below reports this
                ' and the result stays False.
                Dim dgmAecc As AeccLand.IAeccTinSurface = CType(dgmObj.AcadObject, AeccLand.IAeccTinSurface)
                If (dgmAecc IsNot Nothing) Then
                    For Each plineObjID As ObjectId In PLineIDs
                        ' An id that is not a Curve throws here and ends the whole loop through
                        ' the Catch, so islands already added remain on the surface without the
                        ' final Update.
                        Dim plineObj As Curve = CType(ISA.getObjectByObjectID(TrAct, plineObjID, OpenMode.ForRead), Curve)
                        ' Island names use the surface name, "_Inner_" and the hex handle, so each
                        ' polyline gets its own boundary name.
                        If Not setDGMBorder(dgmAecc, plineObj, dgmAecc.Name & "_Inner_" & Hex(plineObj.Handle.Value), True, False, False) Then _
                            Call ISM.MessageAdd("Fehler: Inselpolylinie konnte nicht hinzugefügt werden (Handle: '" & Hex(plineObj.Handle.Value) & "')", "TORTERIO.HMap.HMapDGM.setDGMBorderIsland")
                    Next
                    ' Update runs once after all islands are added, not once for each island.
                    dgmAecc.Update()
                    setDGMBorder_AddIslands = True
                End If
            Catch ex As Exception
                Call ISA2.AcSendMessage("Fehler beim Hinzufügen von Inseln" & vbNewLine & ex.Message, True, False)
            End Try
        End If
    End Function
#End Region
#Region "HMapDGM.setDGMBorder_AddIslandIslands"
    ''' <summary>
    ''' Same flow as setDGMBorder_AddIslands, but each polyline is passed with isIslandOfIsland
    ''' True, so the helper adds it as an aeccInvisibleBoundary instead of a void boundary.
    ''' </summary>
    Public Shared Function setDGMBorder_AddIslandIslands( _
                ByRef TrAct As Transaction, _
                ByRef DgmID As ObjectId, _
                ByRef PLineIDs As ObjectIdCollection _
            ) As Boolean

        setDGMBorder_AddIslandIslands = False

        If (DgmID.IsValid) AndAlso (TrAct IsNot Nothing) AndAlso (PLineIDs IsNot Nothing) AndAlso (PLineIDs.Count >= 0) Then
            Try
                pAeccAppCOM = getAeccApp(True)
                Dim pAeccDocCOM As AeccUiLand.IAeccDocument = AeccDocCOM

                Dim dgmObj As DBObject = ISA.getObjectByObjectID(TrAct, DgmID, OpenMode.ForRead)
                Dim dgmAecc As AeccLand.IAeccTinSurface = CType(dgmObj.AcadObject, AeccLand.IAeccTinSurface)
                If (dgmAecc IsNot Nothing) Then
                    For Each plineObjID As ObjectId In PLineIDs
                        Dim plineObj As Curve = CType(ISA.getObjectByObjectID(TrAct, plineObjID, OpenMode.ForRead), Curve)
                        ' The last argument True is the only difference from
                        ' setDGMBorder_AddIslands.
                        If Not setDGMBorder(dgmAecc, plineObj, dgmAecc.Name & "_Inner_" & Hex(plineObj.Handle.Value), True, False, True) Then _
                            Call ISM.MessageAdd("Fehler: Inselpolylinie konnte nicht hinzugefügt werden (Handle: '" & Hex(plineObj.Handle.Value) & "')", "TORTERIO.HMap.HMapDGM.setDGMBorderIsland")
                    Next
                    ' The surface is rebuilt once, after all boundaries of this batch have been
                    ' added.
                    dgmAecc.Update()
                    setDGMBorder_AddIslandIslands = True
                End If
            Catch ex As Exception
                Call ISA2.AcSendMessage("Fehler beim Hinzufügen von Inseln" & vbNewLine & ex.Message, True, False)
            End Try
        End If
    End Function
#End Region

#Region "HMapDGM.Remove -> DGMBorders"
    ''' <summary>
    ''' Removes every boundary from Surf with aeccDeleteDefinitionFromDefault and returns False only
    ''' if an exception occurs. A surface whose Boundaries is Nothing counts as success.
    ''' </summary>
    Friend Shared Function removeDGMBorders(ByRef Surf As AeccLand.IAeccTinSurface) As Boolean
        removeDGMBorders = True
        Try
            If Surf.Boundaries IsNot Nothing Then
                ' Index 0 is removed repeatedly because each removal shifts the remaining
                ' boundaries down.
                While CType(Surf.Boundaries, AeccLand.IAeccSurfaceBoundaries).Count > 0
                    CType(Surf.Boundaries, AeccLand.IAeccSurfaceBoundaries).Remove(0, AeccLand.AeccDeleteDefinitionFromType.aeccDeleteDefinitionFromDefault)
                End While
            End If
        Catch ex As Exception
            removeDGMBorders = False
        End Try
    End Function
#End Region


End Class
