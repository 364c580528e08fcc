' Rebuilds the breaklines of a Civil 3D TIN surface from drawing objects on layers named in the
' application settings. setDGMBreakLines clears the surface's breaklines. It then adds curves from
' the 3D and contour layers through the ObjectId overload of setDGMBreakLines3D, and curves from
' the 2D layer through setDGMBreakLines2D, handing them over in packages of at most 100 COM
' entities. setDGMContourBreaks instead matches each contour-layer breakline edge to the surface
' triangles whose edges share its midpoint, draws one or two offset lines per matched edge on a
' _TEMP layer, passes those to setDGMContourBreakLines3D and then hides them; its next run erases
' them. Both entry points check the shared Initialized flag, open the surface through the caller's
' transaction, and finish with Rebuild.
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Partial Public Class HMapDGM

#Region "DGM"

#Region "Bruchkanten"

    ''' <summary>
    ''' Replaces the breaklines of the surface identified by DgmObjID. Returns True only when the
    ''' surface was opened and both the 3D pass and the 2D pass ran without an exception. TrAct must
    ''' be an open transaction on AcadDoc's database, because every object, including the surface,
    ''' is opened through it.
    ''' </summary>
    Public Shared Function setDGMBreakLines(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal DgmObjID As ObjectId) As Boolean

        Dim pRetVal As Boolean = False
        ' Set by the Catch of either pass. A failing 3D pass therefore does not stop the 2D pass,
        ' but the function still returns False.
        Dim pPassFailed As Boolean = False

        'Sicherheitscheck
        If Not HMapDGM.Initialized Then
            TORTERIOMessaging.MessageAdd("LandUI kann nicht initialisiert werden", "TORTERIO.HMap.HMapDGM.setDGMBreakLines", Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            ' Exit Function returns the default False without passing through raus2.
            Exit Function
        End If
        If Not DgmObjID.IsValid OrElse DgmObjID.IsErased Then
            TORTERIOMessaging.MessageAdd("Kein Name für Gelände angegeben", "TORTERIO.HMap.HMapDGM.setDGMBreakLines", Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            ' Jumps past the Try to return False before any surface call has been made.
            GoTo raus2
        End If

        Dim pAeccTin As Autodesk.AECC.Interop.Land.IAeccTinSurface = Nothing
        Dim pAeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument

        Try
            'AeccAppCOM holen...
            pAeccAppCOM = getAeccApp(True)

            'ActiveDocument in aec umwandeln
            pAeccDoc = AeccDocCOM

            'Die TIN Surface holen
            Dim pDBObj As DBObject = TORTERIOAcTools.getObjectByObjectID(TrAct, DgmObjID, OpenMode.ForRead)
            ' Late-bound conversion of the COM wrapper to the TIN interface. An object that does
            ' not expose this interface throws here and lands in the outer Catch.
            pAeccTin = pDBObj.AcadObject

            ' A Nothing surface skips all work and returns False without a message.
            If Not pAeccTin Is Nothing Then
                'Bruchkanten löschen
                HMapDGM.removeDGMBreakLines(pAeccTin)

                ' The surface is rebuilt once here, after the removal, and once more at the end
                ' after both passes.
                pAeccTin.Rebuild()

                '10.06.2014 hm
                '-allowCrossingBreaklines aufheben
                pAeccTin.DefinitionProperties.AllowCrossingBreaklines = My.Settings.HMapDGM_BreakLineCrossAllowed    '01.07.2014 hm geändert von "True"

                '20.07.2014 hm
                '-ElevationToUse auf "Aus Bruchkante interpolieren" stellen
                pAeccTin.DefinitionProperties.ElevationToUse = CType(3, Autodesk.AECC.Interop.Land.AeccBreaklineElevationToUseType)    '01.07.2014 hm s.o.

                'Try....auf Bruchkanten 3D reagieren
                Try

                    ' Objects on the contour layer are also added here as ordinary 3D
                    ' breaklines. An exception in this block is reported, and the 2D pass below
                    ' still runs.
                    Dim myLayer As String = ""
                    ' Builds a comma-separated layer filter. With both settings set, for example
                    ' 3D layer A and contour layer B, the filter becomes A,B. With only A set it
                    ' becomes A, with a trailing comma, which the emptiness check below still
                    ' accepts because it strips commas before measuring.
                    If Not My.Settings.HMapDGM_BreakLine3DLayer Is Nothing Then
                        myLayer = myLayer & My.Settings.HMapDGM_BreakLine3DLayer & ","
                    End If
                    If Not My.Settings.HMapDGM_BreakLineContourBreakLayer Is Nothing Then
                        myLayer = myLayer & My.Settings.HMapDGM_BreakLineContourBreakLayer
                    End If

                    'Layer normalisieren
                    myLayer = myLayer.Replace(";", ",").Replace(",,", ",")


                    'wenn der Layer spezifiziert ist...
                    If myLayer.Replace(",", "").Trim.Length > 0 Then
                        'dann suchen wir Bruchkanten in der Auswahlliste

                        Dim pSelectionSet As Autodesk.AutoCAD.EditorInput.SelectionSet = TORTERIOAcTools.getSelectionSet_ByObjectType(AcadDoc.Editor, "*", myLayer, True, False, "")

                        ' An empty selection adds nothing but still reaches Update below.
                        If Not pSelectionSet Is Nothing AndAlso pSelectionSet.Count > 0 Then
                            ' Hands the ids to the overload at the end of this class, which keeps
                            ' only curves, batches them, and prints its own count because
                            ' SendMessage is True.
                            setDGMBreakLines3D(TrAct, pAeccTin, pSelectionSet.GetObjectIds, True)
                        End If

                        'Änderungen berücksichtigen
                        pAeccTin.Update()
                    End If


                Catch ex As Exception
                    TORTERIOMessaging.MessageAdd("Fehler bei Bruchkanten 3D", "TORTERIO.HMap.HMapDGM.setDGMBreakLines", ex, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                    pPassFailed = True
                End Try

                'JetztPolys als 2D Bruchkanten verarbeiten

                Try

                    'Layer normalisieren
                    Dim myLayer As String = ""
                    ' A Nothing setting raises an exception here, and the Catch below then
                    ' reports it and skips the whole 2D pass.
                    myLayer = My.Settings.HMapDGM_BreakLine2DLayer.Replace(";", ",").Replace(",,", ",")

                    'wenn der Layer spezifiziert ist...
                    If myLayer.Replace(",", "").Trim.Length > 0 Then
                        'dann suchen wir Bruchkanten in der Auswahlliste

                        Dim pSelectionSet As Autodesk.AutoCAD.EditorInput.SelectionSet = TORTERIOAcTools.getSelectionSet_ByObjectType(AcadDoc.Editor, "*", myLayer, True, False, "")
                        ' As in the 3D pass, Update below runs even when nothing was selected.
                        If Not pSelectionSet Is Nothing AndAlso pSelectionSet.Count > 0 Then

                            'Die Objekte in einem Zwischenarray sammeln und bei Überschreiten der Grenze das Array zur Funktion senden und die Zählervariable zurücksetzen
                            Dim ElementCount As Integer = 0
                            ' BrkLineArrCounter is the next free slot in the current package,
                            ' ElementCount is the running total for the message, and
                            ' BreakLinePackageCounter is the index passed with each package.
                            Dim BrkLineArrCounter As Integer = 0
                            Dim BreakLinePackageCounter As Integer = 0

                            ' Declared with upper bound 99, so one package holds 100 entities.
                            Dim pTmpBreaks(99) As Autodesk.AutoCAD.Interop.Common.AcadEntity

                            'DBObjects holen
                            For Each pSelObj As Autodesk.AutoCAD.EditorInput.SelectedObject In pSelectionSet

                                ' Invalid or erased ids are skipped and not counted.
                                If pSelObj.ObjectId.IsValid AndAlso Not pSelObj.ObjectId.IsErased Then

                                    Dim pDBObj2 As DBObject = TORTERIOAcTools.getObjectByObjectID(TrAct, pSelObj.ObjectId, OpenMode.ForRead)
                                    Dim pCurve As Autodesk.AutoCAD.DatabaseServices.Curve = TryCast(pDBObj2, Autodesk.AutoCAD.DatabaseServices.Curve)

                                    If Not pCurve Is Nothing Then

                                        Dim pAcadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity = pCurve.AcadObject

                                        ' Only curves whose uppercased COM object name contains
                                        ' POLY or LINE anywhere are taken. The 3D overload below
                                        ' instead requires LINE at the end of the name.
                                        If pAcadEntity.ObjectName.ToUpper Like "*POLY*" OrElse pAcadEntity.ObjectName.ToUpper Like "*LINE*" Then

                                            pTmpBreaks(BrkLineArrCounter) = pAcadEntity

                                            ElementCount = ElementCount + 1
                                            BrkLineArrCounter = BrkLineArrCounter + 1

                                            'Wenn wir die Maximalobjektzahl erreicht/überschritten haben, dann senden wir den Schwanz
                                            If BrkLineArrCounter > pTmpBreaks.GetUpperBound(0) Then
                                                ' Fires when the 100th entity has been stored. For
                                                ' example, 250 matching curves give packages 0 and 1
                                                ' with 100 entities each, and the remainder step
                                                ' sends package 2 with 50.
                                                setDGMBreakLines2D(pAeccTin, pTmpBreaks, BreakLinePackageCounter)
                                                BreakLinePackageCounter = BreakLinePackageCounter + 1
                                                BrkLineArrCounter = 0
                                                ' A fresh array is allocated rather than cleared, so
                                                ' the array just handed to setDGMBreakLines2D is not
                                                ' overwritten by the next package.
                                                ReDim pTmpBreaks(99)
                                            End If

                                        End If

                                    End If
                                End If
                            Next

                            'Restlichen Inhalt des temporären Arrays senden
                            If BrkLineArrCounter > 0 Then
                                ' Shrinks the last package to its filled length so that no Nothing
                                ' slots are passed. With 50 leftovers, the upper bound becomes 49.
                                ReDim Preserve pTmpBreaks(BrkLineArrCounter - 1)

                                setDGMBreakLines2D(pAeccTin, pTmpBreaks, BreakLinePackageCounter)
                            End If


                            ' ElementCount counts the entities handed over, not the breaklines the
                            ' surface actually accepted.
                            TORTERIOAcConn.AcSendMessage(vbCrLf & "Bruchkanten 2D: " & ElementCount.ToString & " hinzugefügt", True, False, True)

                        End If
                        'Änderungen berücksichtigen
                        pAeccTin.Update()
                    End If
                Catch ex As Exception
                    TORTERIOMessaging.MessageAdd("Fehler bei Bruchkanten 2D", "TORTERIO.HMap.HMapDGM.setDGMBreakLines", ex, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                    pPassFailed = True
                End Try

                ' Runs even when a pass failed, so the surface is rebuilt with whatever breaklines
                ' were added.
                pAeccTin.Rebuild()

                ' True once the surface was reached and neither breakline pass failed.
                pRetVal = Not pPassFailed

            End If


        Catch ex As Exception
            ' Reached when getting the Civil application, opening or converting the surface, or a
            ' Rebuild throws. The exception object is not passed to the message, and pRetVal stays
            ' False.
            TORTERIOMessaging.MessageAdd("in der aktuellen DWG kann auf 'Surfaces' nicht zugegriffen werden", "TORTERIO.HMap.HMapDGM.setDGMBreakLines", Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
        Finally

        End Try


raus2:
        Return pRetVal


    End Function


    ''' <summary>
    ''' Replaces the surface breaklines whose description begins with HMapContourBreakLines3D with
    ''' offset lines derived from the contour-layer curves and the current triangulation. Returns
    ''' True once the surface was opened, even when the inner offset step failed and reported its
    ''' own message.
    ''' </summary>
    Public Shared Function setDGMContourBreaks(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal DgmObjID As ObjectId) As Boolean

        Dim pRetVal As Boolean = False

        'Sicherheitscheck
        If Not HMapDGM.Initialized Then
            TORTERIOMessaging.MessageAdd("LandUI kann nicht initialisiert werden", "TORTERIO.HMap.HMapDGM.setDGMContourBreaks", Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            ' Exit Function returns the default False without passing through raus.
            Exit Function
        End If
        If Not DgmObjID.IsValid OrElse DgmObjID.IsErased Then
            TORTERIOMessaging.MessageAdd("Kein Name für Gelände angegeben", "TORTERIO.HMap.HMapDGM.setDGMContourBreaks", Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            GoTo raus
        End If

        Dim pAeccTin As Autodesk.AECC.Interop.Land.IAeccTinSurface = Nothing
        Dim pAeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument

        Try
            'AeccAppCOM holen...
            pAeccAppCOM = getAeccApp(True)

            'ActiveDocument in aec umwandeln
            pAeccDoc = AeccDocCOM

            'Die TIN Surface holen
            Dim pDBObj As DBObject = TORTERIOAcTools.getObjectByObjectID(TrAct, DgmObjID, OpenMode.ForRead)
            ' Same late-bound conversion as in setDGMBreakLines; a failure lands in the outer
            ' Catch.
            pAeccTin = pDBObj.AcadObject

            If Not pAeccTin Is Nothing Then

                'vorher gesetzte Höhenlinienbruchkanten entfernen
                '---------------------------------------------------------------------------------------
                Dim cc As Integer = pAeccTin.Breaklines.Count - 1

                ' Counting down from the last index means Remove(i) only shifts items that have
                ' already been visited.
                For i As Integer = cc To 0 Step -1

                    '20.07.2014 hm
                    '-hier wurde vorher die Liste fortlaufend gekürzt und die Schleife dann unsauber beendet...
                    Dim pBl As Autodesk.AECC.Interop.Land.IAeccSurfaceBreakline
                    pBl = pAeccTin.Breaklines.Item(i)
                    If Not pBl Is Nothing Then
                        If pBl.Description Like "HMapContourBreakLines3D*" Then
                            pAeccTin.Breaklines.Remove(i)
                        End If
                    End If
                Next
                '---------------------------------------------------------------------------------------


                pAeccTin.Rebuild()

                '10.06.2014 hm
                '-allowCrossingBreaklines aufheben
                pAeccTin.DefinitionProperties.AllowCrossingBreaklines = My.Settings.HMapDGM_BreakLineCrossAllowed    '01.07.2014 hm geändert von "True"

                '20.07.2014 hm
                '-ElevationToUse auf "Aus Bruchkante interpolieren" stellen
                pAeccTin.DefinitionProperties.ElevationToUse = CType(3, Autodesk.AECC.Interop.Land.AeccBreaklineElevationToUseType)    '01.07.2014 hm s.o.

                'Try....auf Bruchkanten 3D reagieren
                Try

                    'Finde vorherige Bruchkantenoffsets und lösche sie
                    Dim pSelectionSet As Autodesk.AutoCAD.EditorInput.SelectionSet = TORTERIOAcTools.getSelectionSet_ByObjectType(AcadDoc.Editor, "LINE", My.Settings.HMapDGM_BreakLineContourBreakLayer & "_TEMP", True, False, Nothing)
                    ' Erases the lines left hidden on the contour layer plus _TEMP by the previous
                    ' run. Only LINE entities are selected, which is what the offset step below
                    ' creates.
                    If Not pSelectionSet Is Nothing Then
                        If pSelectionSet.Count > 0 Then
                            'Objekte löschen
                            For i As Integer = 0 To pSelectionSet.Count - 1
                                ' Each object is opened for write, because Erase requires it.
                                Dim pDBObj2 As DBObject = TORTERIOAcTools.getObjectByObjectID(TrAct, pSelectionSet(i).ObjectId, OpenMode.ForWrite)
                                pDBObj2.Erase(True)
                            Next
                        End If
                    End If


                    'suche Bruchkanten...die müssen vorher schon vorhanden sein...wie beim Gelände erstellen
                    Dim pBreakLine3DExists As Boolean = True

                    Dim pSelectionSet2 As Autodesk.AutoCAD.EditorInput.SelectionSet = Nothing

                    'Die Variable für 3D Strecken
                    Dim pT3Dpoly() As Point3dCollection = Nothing

                    ''wenn die Variable daneben ist dann suchen wir nach Strecken
                    If Not My.Settings.HMapDGM_BreakLineContourBreakLayer Is Nothing AndAlso My.Settings.HMapDGM_BreakLineContourBreakLayer.Length > 0 Then

                        ' Every object on the contour layer is selected, whatever its type.
                        pSelectionSet2 = TORTERIOAcTools.getSelectionSet_ByObjectType(AcadDoc.Editor, "*", My.Settings.HMapDGM_BreakLineContourBreakLayer, True, False, "")
                        If Not pSelectionSet2 Is Nothing AndAlso pSelectionSet2.Count > 0 Then

                            ReDim pT3Dpoly(pSelectionSet2.Count - 1)
                            Dim Cnt As Integer = 0

                            'DBObjects holen
                            For Each pSelObj As Autodesk.AutoCAD.EditorInput.SelectedObject In pSelectionSet2
                                Dim pNewBreaks2 As New Point3dCollection
                                Dim pDBObj2 As DBObject = TORTERIOAcTools.getObjectByObjectID(TrAct, pSelObj.ObjectId, OpenMode.ForRead)
                                ' Implicit conversion to Curve. An object on the layer that is not
                                ' a curve throws here, and the Catch below abandons the whole
                                ' offset step.
                                Dim pCurve As Autodesk.AutoCAD.DatabaseServices.Curve = pDBObj2
                                ' The stretch points serve as the vertex list from which myBrkLine
                                ' builds its edges below.
                                pCurve.GetStretchPoints(pNewBreaks2)
                                If Not pNewBreaks2 Is Nothing Then
                                    'Diese Vertizes-Liste füllen
                                    pT3Dpoly(Cnt) = pNewBreaks2
                                    Cnt = Cnt + 1
                                End If
                            Next
                            'Jetzt sind die Daten aller Bruchkanten gesammelt
                            If Cnt > 0 Then
                                ' The array is trimmed only when fewer collections were stored
                                ' than objects were selected.
                                If Not Cnt = pSelectionSet2.Count Then
                                    ReDim Preserve pT3Dpoly(Cnt - 1)
                                End If
                            Else
                                TORTERIOMessaging.MessageAdd("Ermitteln der Bruchkantenvertizes fehlerhaft", "TORTERIO.HMap.HMapDGM.setDGMContourBreaks", Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                                ' Clearing the flag skips triangulation, matching, drawing and
                                ' hand-over; only the cleanup and the final Rebuild still run.
                                pBreakLine3DExists = False
                            End If
                        Else
                            TORTERIOMessaging.MessageAdd("keine Bruchkanten für Höhenlinienknickung gefunden", "TORTERIO.HMap.HMapDGM.setDGMContourBreaks", Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                            pBreakLine3DExists = False
                        End If
                    Else
                        pBreakLine3DExists = False
                    End If

                    'Dreiecksinformation besorgen
                    '----------------------------------------------------------------------------------------
                    Dim Dreieckstemp() As Double = Nothing
                    If pBreakLine3DExists Then

                        ' OutputTriangles is read as a flat array of nine doubles per triangle: x,
                        ' y and z of the three corners in turn.
                        Dreieckstemp = pAeccTin.OutputTriangles

                        ' A Nothing result or an upper bound of 0 means there is no triangulation
                        ' to match against.
                        If Not Dreieckstemp Is Nothing AndAlso Dreieckstemp.GetUpperBound(0) > 0 Then
                            'erst mal so, tatsächlich existieren bruchkanten
                        Else
                            pBreakLine3DExists = False
                        End If
                    End If

                    'Datenstrukturen erstellen
                    '----------------------------------------------------------------------------------------
                    Dim pBrkLines() As myBrkLine = Nothing 'Bruchkantenvertizes in Bruchkanten umwandeln
                    Dim pFaces() As myFace = Nothing    'Die Triangles zu Flächen verarbeiten

                    If pBreakLine3DExists Then

                        'Bruchkanten zu Geometrieformat transferieren
                        ReDim pBrkLines(pT3Dpoly.GetUpperBound(0))
                        ' One myBrkLine per collected vertex list. pT3Dpoly is filled here,
                        ' because the flag can only still be True after at least one vertex list
                        ' was stored.
                        For i As Integer = 0 To pT3Dpoly.GetUpperBound(0)
                            pBrkLines(i) = New myBrkLine(pT3Dpoly(i))
                        Next

                        'Dreiecke in zusammengesetzte Kanten zerlegen
                        ReDim pFaces(CInt((Dreieckstemp.GetUpperBound(0) + 1) / 9) - 1)
                        ' pFaces gets one slot per nine doubles. For example, 18 doubles give
                        ' upper bound 17, and (17 + 1) / 9 = 2 faces, filled at i = 0 and i = 9
                        ' into slots 0 and 1.
                        For i As Integer = 0 To Dreieckstemp.GetUpperBound(0) Step 9
                            '3D-Koordinaten lesen
                            Dim p1(2) As Double
                            p1(0) = Dreieckstemp(i + 0)
                            p1(1) = Dreieckstemp(i + 1)
                            p1(2) = Dreieckstemp(i + 2)
                            Dim p2(2) As Double
                            p2(0) = Dreieckstemp(i + 3)
                            p2(1) = Dreieckstemp(i + 4)
                            p2(2) = Dreieckstemp(i + 5)
                            Dim p3(2) As Double
                            p3(0) = Dreieckstemp(i + 6)
                            p3(1) = Dreieckstemp(i + 7)
                            p3(2) = Dreieckstemp(i + 8)

                            pFaces(Int(i / 9)) = New myFace(p1, p2, p3)
                        Next
                    End If


                    'Jedem Dreieck die dazugehörigen Kanten anheften
                    '----------------------------------------------------------------------------------------
                    If pBreakLine3DExists Then

                        ' Reset so that the flag ends True only if at least one breakline edge
                        ' finds its first matching triangle edge.
                        pBreakLine3DExists = False

                        ' Every face edge is compared with every breakline edge, so the work grows
                        ' with the product of the triangle count and the breakline edge count.
                        For Each pFace As myFace In pFaces
                            For Each pEFace As myEdge In pFace.pEdges
                                For Each pBrkLine As myBrkLine In pBrkLines
                                    For Each pEBrk As myEdge In pBrkLine.pEdges
                                        ' Edges are matched by their midpoints in x and y only,
                                        ' within pPointEqualTolerance. Z is ignored, and both
                                        ' coordinates must lie within the tolerance.
                                        If Math.Abs(pEFace.pPntMid(0) - pEBrk.pPntMid(0)) < HMapDGM.pPointEqualTolerance Then
                                            If Math.Abs(pEFace.pPntMid(1) - pEBrk.pPntMid(1)) < HMapDGM.pPointEqualTolerance Then
                                                ' Records at most two adjacent faces per breakline
                                                ' edge, in the order the faces are visited. A third
                                                ' match leaves the edge unchanged.
                                                Select Case pEBrk.pFaceCounter
                                                    Case 0
                                                        pEBrk.pFace0 = pFace
                                                        pEBrk.pFaceCounter = 1
                                                        pBreakLine3DExists = True
                                                    Case 1
                                                        pEBrk.pFace1 = pFace
                                                        pEBrk.pFaceCounter = 2
                                                End Select
                                            End If
                                        End If
                                    Next
                                Next
                            Next
                        Next
                    End If
                    '----------------------------------------------------------------------------------------


                    'Aus dieser Zuweisung Linen generieren
                    '----------------------------------------------------------------------------------------

                    'hier die entstandenen Offsets ablegen, um sie gleich zu loeschen
                    Dim pOffsets1 As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection = New DBObjectCollection

                    If pBreakLine3DExists Then

                        ' Reset so that the flag ends True only if at least one offset line was
                        ' actually created.
                        pBreakLine3DExists = False

                        Dim pBltr As BlockTableRecord = TORTERIOAcTools.getModelSpace(TrAct, AcadDoc.Database, OpenMode.ForWrite)
                        ' This _TEMP layer is the one the erase step at the start of this method
                        ' searches on the next run.
                        Dim layerOId As ObjectId = TORTERIOAcTools.createLayer(TrAct, AcadDoc.Database, My.Settings.HMapDGM_BreakLineContourBreakLayer & "_TEMP", 7, -1, 0, "", True, True, 0)
                        Dim pline As Line = Nothing
                        Dim pedge As myEdge = Nothing


                        For Each pBrkLine As myBrkLine In pBrkLines
                            For Each pEBrk As myEdge In pBrkLine.pEdges

                                'sollte gar nicht mehr passieren
                                If pEBrk.pFaceCounter = 0 Then
                                    ' Edges without any matched face get no offset line.
                                    System.Diagnostics.Debug.Print("Fehler")
                                    Continue For
                                End If


                                '1 soweit alles glatt -> normaler Fall
                                If pEBrk.pFaceCounter = 1 Then

                                    ' One neighbouring face: getOffsetEdge(0) supplies the single
                                    ' offset, which is drawn as a new Line on the _TEMP layer.
                                    pedge = pEBrk.getOffsetEdge(0)
                                    pline = New Line(New Point3d(pedge.pPntStart), New Point3d(pedge.pPntEnd))
                                    pline.LayerId = layerOId


                                    pBltr.AppendEntity(pline)
                                    ' Appending to model space and registering with the
                                    ' transaction makes the line database-resident, so its
                                    ' AcadObject can be read when the package is built below.
                                    TrAct.AddNewlyCreatedDBObject(pline, True)
                                    pOffsets1.Add(pline)

                                    pBreakLine3DExists = True

                                Else
                                    ' Two neighbouring faces: one offset line is drawn from
                                    ' getOffsetEdge(0) and another from getOffsetEdge(1).
                                    If pEBrk.pFaceCounter = 2 Then 'Millsteilkante

                                        pedge = pEBrk.getOffsetEdge(0)
                                        pline = New Line(New Point3d(pedge.pPntStart), New Point3d(pedge.pPntEnd))
                                        pline.LayerId = layerOId


                                        pBltr.AppendEntity(pline)
                                        TrAct.AddNewlyCreatedDBObject(pline, True)
                                        pOffsets1.Add(pline)

                                        pedge = pEBrk.getOffsetEdge(1)
                                        pline = New Line(New Point3d(pedge.pPntStart), New Point3d(pedge.pPntEnd))
                                        pline.LayerId = layerOId


                                        pBltr.AppendEntity(pline)
                                        TrAct.AddNewlyCreatedDBObject(pline, True)
                                        pOffsets1.Add(pline)
                                        pBreakLine3DExists = True

                                    End If
                                End If
                            Next
                        Next
                    End If


                    'Jetzt sind die Bruchkanten generiert -> von der ACAD-Auflistung in ein AC-Objekt-Array kopieren
                    If pBreakLine3DExists Then
                        'hier die entstandenen Offsets ablegen und an die Funktion aufgeteilt senden
                        Dim ElementCount As Integer = 0
                        Dim BrkLineArrCounter As Integer = 0
                        Dim BreakLinePackageCounter As Integer = 0

                        ' Same batching as the 2D pass in setDGMBreakLines: packages of 100
                        ' entities, each sent with its running package index.
                        Dim pNewBreakLines(99) As Autodesk.AutoCAD.Interop.Common.AcadEntity

                        For Each pLine1 As Autodesk.AutoCAD.DatabaseServices.Line In pOffsets1

                            ' The COM wrapper of the new line is what the package array holds.
                            pNewBreakLines(BrkLineArrCounter) = pLine1.AcadObject

                            ElementCount = ElementCount + 1
                            BrkLineArrCounter = BrkLineArrCounter + 1

                            'Wenn wir die Maximalobjektzahl erreicht/überschritten haben, dann senden wir den Schwanz
                            If BrkLineArrCounter > pNewBreakLines.GetUpperBound(0) Then
                                ' Sends the full package; for example, 230 offset lines go out as
                                ' packages 0 and 1 with 100 each, then package 2 with 30.
                                setDGMContourBreakLines3D(pAeccTin, pNewBreakLines, BreakLinePackageCounter)
                                BreakLinePackageCounter = BreakLinePackageCounter + 1
                                BrkLineArrCounter = 0
                                ReDim pNewBreakLines(99)
                            End If
                        Next

                        If BrkLineArrCounter > 0 Then
                            ' Trims the final package to its filled length before sending it.
                            ReDim Preserve pNewBreakLines(BrkLineArrCounter - 1)
                            setDGMContourBreakLines3D(pAeccTin, pNewBreakLines, BreakLinePackageCounter)
                        End If

                        ' Counts offset lines handed over, which can be up to two per breakline
                        ' edge.
                        TORTERIOAcConn.AcSendMessage(vbCrLf & "Contour Bruchkanten: " & ElementCount.ToString & " hinzugefügt", True, False, True)

                    End If
                    'Alle Objekte in der pOffsets1-Kollektion löschen
                    If Not pOffsets1 Is Nothing Then
                        If pOffsets1.Count > 0 Then

                            ' Removes entry 0 until the collection is empty and hides each line.
                            ' The lines stay in the drawing on the _TEMP layer until the erase
                            ' step of the next run removes them.
                            Do While pOffsets1.Count > 0

                                Dim pEnt As Autodesk.AutoCAD.DatabaseServices.Line = pOffsets1(0)
                                pOffsets1.Remove(pEnt)
                                pEnt.Visible = False
                            Loop

                        End If
                    End If

                Catch ex As Exception
                    ' The exception is not passed to the message, and pRetVal is still set to True
                    ' below.
                    TORTERIOMessaging.MessageAdd("Fehler beim Erstellen von Bruchkanten-Offsets", "TORTERIO.HMap.HMapDGM.setDGMContourBreaks", Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                End Try

                ' Runs whether or not the offset step succeeded.
                pAeccTin.Rebuild()

                pRetVal = True

            End If


        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("in der aktuellen DWG kann auf 'Surfaces' nicht zugegriffen werden", "TORTERIO.HMap.HMapDGM.setDGMContourBreaks", Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
        Finally

        End Try

raus:
        Return pRetVal

    End Function


    ''' <summary>
    ''' Adds the curves among ObjIDs to Surf as breaklines, in packages of 100, through the overload
    ''' that takes an entity array, and prints the count when SendMessage is True. Returns False
    ''' only on an exception. An empty array returns True with a count of 0.
    ''' </summary>
    Public Overloads Shared Function setDGMBreakLines3D(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef Surf As Autodesk.AECC.Interop.Land.IAeccTinSurface, ByRef ObjIDs() As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal SendMessage As Boolean) As Boolean

        Dim myRet As Boolean = True

        Try

            'Die Objekte in einem Zwischenarray sammeln und bei Überschreiten der Grenze das Array zur Funktion senden und die Zählervariable zurücksetzen
            Dim ElementCount As Integer = 0
            Dim BrkLineArrCounter As Integer = 0
            Dim BreakLinePackageCounter As Integer = 0

            ' Upper bound 99 gives 100 slots per package.
            Dim pUpperBreakLines(99) As Autodesk.AutoCAD.Interop.Common.AcadEntity


            ' A Nothing ObjIDs makes this loop throw, and the Catch turns that into False.
            For Each wrkOId As Autodesk.AutoCAD.DatabaseServices.ObjectId In ObjIDs

                ' Invalid or erased ids are skipped and not counted.
                If wrkOId.IsValid AndAlso Not wrkOId.IsErased Then
                    Dim pDBObj As DBObject = TORTERIOAcTools.getObjectByObjectID(TrAct, wrkOId, OpenMode.ForRead)
                    Dim pCurve As Autodesk.AutoCAD.DatabaseServices.Curve = TryCast(pDBObj, Autodesk.AutoCAD.DatabaseServices.Curve)

                    If Not pCurve Is Nothing Then

                        Dim pAcadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity = pCurve.AcadObject

                        ' With the pattern *LINE, the uppercased name must end in LINE, while POLY
                        ' may appear anywhere in it.
                        If pAcadEntity.ObjectName.ToUpper Like "*POLY*" OrElse pAcadEntity.ObjectName.ToUpper Like "*LINE" Then

                            pUpperBreakLines(BrkLineArrCounter) = pAcadEntity

                            ElementCount = ElementCount + 1
                            BrkLineArrCounter = BrkLineArrCounter + 1


                            'Wenn wir die Maximalobjektzahl erreicht/überschritten haben, dann senden wir den Schwanz
                            If BrkLineArrCounter > pUpperBreakLines.GetUpperBound(0) Then
                                ' Calls the overload taking an entity array and a package index,
                                ' not this one. For example, 120 curves go out as package 0 with
                                ' 100 and package 1 with 20.
                                setDGMBreakLines3D(Surf, pUpperBreakLines, BreakLinePackageCounter)
                                BreakLinePackageCounter = BreakLinePackageCounter + 1
                                BrkLineArrCounter = 0
                                ' A fresh array keeps the package just sent from being
                                ' overwritten.
                                ReDim pUpperBreakLines(99)
                            End If

                        End If

                    End If

                End If
            Next

            'Restlichen Inhalt des temporären Arrays senden
            If BrkLineArrCounter > 0 Then
                ' Trims the last package so that no Nothing slots reach the surface call.
                ReDim Preserve pUpperBreakLines(BrkLineArrCounter - 1)
                setDGMBreakLines3D(Surf, pUpperBreakLines, BreakLinePackageCounter)
            End If

            ' ElementCount counts entities handed over, not breaklines the surface accepted.
            If SendMessage Then TORTERIOAcConn.AcSendMessage(vbCrLf & "Bruchkanten 3D: " & ElementCount.ToString & " hinzugefügt", True, False, True)

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Bruchkanten können nicht hinzugefügt werden", "TORTERIO.HMap.HMapDGM.setDGMBreakLines3D", Nothing, TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            ' An exception in any package stops the remaining ones; earlier packages are not
            ' undone here.
            myRet = False
        End Try

        Return myRet

    End Function


#End Region

#End Region


End Class
