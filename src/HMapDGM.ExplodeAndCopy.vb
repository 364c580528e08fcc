' Copies a Civil 3D TIN surface, limits the copy to outline and island curves, and either returns
' the bounded surface as a database object or breaks it into 3D faces. DGMCopyAndSplit drives the
' flow: it makes the copy, adds each outline and then each island as a border through
' setDGMBorder, and stops at the first border that fails. The copy comes from the shared temporary
' surface when exploding; otherwise it is a renamed copy that replaces any surface with the same
' name. A height offset moves the whole surface when it is kept, or is added to each vertex inside
' DGMExplodeToFaces when it is exploded, so it is applied only once. The DGMExplodeToFaces
' overloads read the surface's flat triangle array, can drop triangles outside a polygon, and
' catch and report their errors through TORTERIOMessaging.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Security.AccessControl

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface

Imports Autodesk.AECC
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land

Imports System.Runtime.InteropServices.Marshal
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOStringLib
Imports AcadDocumentLock = Autodesk.AutoCAD.ApplicationServices.DocumentLock



Partial Public Class HMapDGM


#Region "DGM-Funktionen"

    ''' <summary>
    ''' Looks for a surface by name, ignoring case, and returns False when the collection is Nothing
    ''' or empty.
    ''' </summary>
    Private Shared Function DGMExists(ByRef Surfaces As IAeccSurfaces, ByVal Name As String) As Boolean
        DGMExists = False
        If Not Surfaces Is Nothing Then
            If Surfaces.Count > 0 Then
                For i As Integer = 0 To Surfaces.Count - 1
                    Dim surf As IAeccSurface = Surfaces.Item(i)
                    ' Both sides are upper-cased, so "Gelände1" and "GELÄNDE1" count as the same
                    ' surface.
                    If surf.Name.ToUpper = Name.ToUpper Then
                        DGMExists = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Works like DGMExists but for surface styles; the late-bound style collection is cast to its
    ''' interface for each Count and Item call.
    ''' </summary>
    Private Shared Function DGMStyleExists(ByRef Styles As AeccSurfaceStyles, ByVal StyleName As String) As Boolean
        DGMStyleExists = False
        If Not Styles Is Nothing Then
            ' A Nothing or empty style collection leaves the result at False.
            If CType(Styles, IAeccSurfaceStyles).Count > 0 Then
                For i As Integer = 0 To CType(Styles, IAeccSurfaceStyles).Count - 1
                    Dim styl As AeccSurfaceStyle = CType(Styles, IAeccSurfaceStyles).Item(i)
                    If CType(styl, IAeccSurfaceStyle).Name.ToUpper = StyleName.ToUpper Then
                        DGMStyleExists = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Overload for a plain outline curve plus island curves; the curves are wrapped into a
    ''' TORTERIO polygon and the work is delegated to the tolerance overload.
    ''' </summary>
    Friend Shared Function DGMExplodeToFaces(ByRef TrAct As Transaction, ByRef AcadDoc As Document, ByRef Dgm As IAeccTinSurface, ByVal addToModelSpace As Boolean, ByRef ExtentsOutlineCurve As Curve, ByRef ExtentsIslandCurves As DBObjectCollection, ByVal RaiseValue As Double) As DBObjectCollection
        DGMExplodeToFaces = New DBObjectCollection
        If Not Dgm Is Nothing Then
            Dim ExtentsMPoly As MPolygon = Nothing
            Try
                Try

                    Dim MPolyTemp As TORTERIO.TORTERIOAcadConn.MPolygon_TORTERIO = Nothing
                    If Not ExtentsOutlineCurve Is Nothing Then
                        ' The polygon is only built when an outline exists, so a Nothing outline
                        ' means no clipping at all and every triangle is kept.
                        MPolyTemp = New TORTERIO.TORTERIOAcadConn.MPolygon_TORTERIO(ExtentsOutlineCurve, ExtentsIslandCurves)
                    End If

                    ' Uses a fixed 2D tolerance of 0.001 drawing units for the inside test.
                    DGMExplodeToFaces = DGMExplodeToFaces(TrAct, AcadDoc, Dgm, addToModelSpace, MPolyTemp, RaiseValue, 0.001)

                Catch ex As System.Exception
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("Flächen konnten aus Gelände nicht fehlerfrei abgeleitet werden", "TORTERIO.HMap.HMapDGM.DGMExplodeToFaces", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                End Try

            Finally
                If Not ExtentsMPoly Is Nothing Then
                    ExtentsMPoly.Dispose()
                    ExtentsMPoly = Nothing
                End If
            End Try

            If Not ExtentsMPoly Is Nothing Then
                Dim addTo As BlockTableRecord = TORTERIOAcTools.getModelSpace(TrAct, AcadDoc.Database, OpenMode.ForWrite)
                addTo.AppendEntity(ExtentsMPoly)
                TrAct.AddNewlyCreatedDBObject(ExtentsMPoly, True)
            End If
        End If

    End Function

    ''' <summary>
    ''' Überladene Methode, um den Explode-Outline als MPolygon durchzureichen. DBObjectcollection wird nur als Rückgabewert verwendet.
    ''' </summary>
    Friend Shared Function DGMExplodeToFaces(ByRef TrAct As Transaction, ByRef AcadDoc As Document, ByRef Dgm As IAeccTinSurface, ByVal addToModelSpace As Boolean, ByRef ExtentsMPoly As MPolygon, ByVal RaiseValue As Double) As DBObjectCollection
        ' Overload for an AutoCAD MPolygon; passing Nothing keeps every triangle, which is how
        ' DGMCopyAndSplit explodes without an extents check.
        DGMExplodeToFaces = New DBObjectCollection
        If Not Dgm Is Nothing Then
            Try
                Dim addTo As BlockTableRecord = Nothing
                If addToModelSpace = True Then
                    ' The model space record is opened for write only when faces go into the
                    ' drawing; otherwise addTo stays Nothing and is never used.
                    addTo = TORTERIOAcTools.getModelSpace(TrAct, AcadDoc.Database, OpenMode.ForWrite)
                End If

                'Dreiecke der DGM auslesen
                Dim dgmOutputTrianglesArray As Double() = Nothing
                ' OutputTriangles returns all triangles as one flat array of doubles, nine per
                ' triangle: x, y and z of the first, second and third corner.
                dgmOutputTrianglesArray = CType(Dgm.OutputTriangles, Double())
                If Not dgmOutputTrianglesArray Is Nothing Then
                    ' An upper bound of 0 or less (no or one element) is treated as an empty
                    ' surface and yields an empty collection.
                    If dgmOutputTrianglesArray.GetUpperBound(0) > 0 Then
                        Dim OutLMax As Integer = dgmOutputTrianglesArray.GetUpperBound(0)
                        ' Steps one triangle at a time; for an array of 18 values the upper bound
                        ' is 17, so OutLI takes 0 and 9. A length that is not a multiple of nine
                        ' runs past the end, and the exception is caught below with the faces
                        ' built so far kept.
                        For OutLI As Integer = 0 To OutLMax Step 9
                            ' RaiseValue is added to each corner's z, so a corner at z 100.0 with
                            ' RaiseValue 0.5 becomes 100.5; x and y are unchanged.
                            Dim P1 As New Point3d(dgmOutputTrianglesArray(OutLI + 0), dgmOutputTrianglesArray(OutLI + 1), dgmOutputTrianglesArray(OutLI + 2) + RaiseValue)
                            Dim P2 As New Point3d(dgmOutputTrianglesArray(OutLI + 3), dgmOutputTrianglesArray(OutLI + 4), dgmOutputTrianglesArray(OutLI + 5) + RaiseValue)
                            Dim P3 As New Point3d(dgmOutputTrianglesArray(OutLI + 6), dgmOutputTrianglesArray(OutLI + 7), dgmOutputTrianglesArray(OutLI + 8) + RaiseValue)
                            ' Add Faces from Triangles to Drawing
                            Dim addF As Boolean = True
                            If Not ExtentsMPoly Is Nothing Then
                                ' The test point is ((P1+P2)/2+P3)/2, an interior point of the
                                ' triangle with weights 1/4, 1/4 and 1/2. For P1 (0,0), P2 (4,0),
                                ' P3 (0,4) it is (1,2). Z is set to 0 because only the plan
                                ' position is tested.
                                Dim Pmid As New Point3d((((P1.X + P2.X) / 2 + P3.X) / 2), (((P1.Y + P2.Y) / 2 + P3.Y) / 2), 0)
                                addF = TORTERIOAcMPolygon.isPointInside(ExtentsMPoly, Pmid, 0.001)
                            End If

                            If addF = True Then
                                ' All four edges are created visible, so each triangle shows its
                                ' full outline.
                                Dim Face As New Face(P1, P2, P3, True, True, True, True)
                                If addToModelSpace = True Then
                                    addTo.AppendEntity(Face)
                                    TrAct.AddNewlyCreatedDBObject(Face, True)
                                End If
                                ' Faces are returned even when they are not added to model space;
                                ' in that case they are not database-resident and the caller must
                                ' add or dispose them.
                                DGMExplodeToFaces.Add(Face)
                            End If
                        Next
                    End If
                End If
            Catch ex As System.Exception
                ' Errors are logged instead of thrown; the caller receives whatever faces were
                ' collected before the failure.
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Flächen konnten aus Gelände nicht fehlerfrei abgeleitet werden", "TORTERIO.HMap.HMapDGM.DGMExplodeToFaces", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End Try

        End If
    End Function

    Friend Shared Function DGMExplodeToFaces(ByRef TrAct As Transaction, ByRef AcadDoc As Document, ByRef Dgm As IAeccTinSurface, ByVal addToModelSpace As Boolean, ByRef ExtentsMPoly As TORTERIO.TORTERIOAcadConn.MPolygon_TORTERIO, ByVal RaiseValue As Double, ByVal Tolerance As Double) As DBObjectCollection
        ' Works like the MPolygon overload but tests against the TORTERIO polygon in 2D with the
        ' given tolerance.
        DGMExplodeToFaces = New DBObjectCollection
        If Not Dgm Is Nothing Then
            Try
                Dim addTo As BlockTableRecord = Nothing
                If addToModelSpace = True Then
                    addTo = TORTERIOAcTools.getModelSpace(TrAct, AcadDoc.Database, OpenMode.ForWrite)
                End If

                'Dreiecke der DGM auslesen
                Dim dgmOutputTrianglesArray As Double() = Nothing
                dgmOutputTrianglesArray = CType(Dgm.OutputTriangles, Double())
                If Not dgmOutputTrianglesArray Is Nothing Then
                    If dgmOutputTrianglesArray.GetUpperBound(0) > 0 Then
                        Dim OutLMax As Integer = dgmOutputTrianglesArray.GetUpperBound(0)
                        For OutLI As Integer = 0 To OutLMax Step 9
                            Dim P1 As New Point3d(dgmOutputTrianglesArray(OutLI + 0), dgmOutputTrianglesArray(OutLI + 1), dgmOutputTrianglesArray(OutLI + 2) + RaiseValue)
                            Dim P2 As New Point3d(dgmOutputTrianglesArray(OutLI + 3), dgmOutputTrianglesArray(OutLI + 4), dgmOutputTrianglesArray(OutLI + 5) + RaiseValue)
                            Dim P3 As New Point3d(dgmOutputTrianglesArray(OutLI + 6), dgmOutputTrianglesArray(OutLI + 7), dgmOutputTrianglesArray(OutLI + 8) + RaiseValue)
                            ' Add Faces from Triangles to Drawing
                            Dim addF As Boolean = True
                            If Not ExtentsMPoly Is Nothing Then
                                Dim Pmid As New Point3d((((P1.X + P2.X) / 2 + P3.X) / 2), (((P1.Y + P2.Y) / 2 + P3.Y) / 2), 0)
                                ' The TORTERIO polygon does its own 2D test with the tolerance
                                ' passed in, which is 0.001 when called from the curve overload.
                                addF = ExtentsMPoly.isInside2D(Pmid, Tolerance)
                            End If

                            If addF = True Then
                                Dim Face As New Face(P1, P2, P3, True, True, True, True)
                                If addToModelSpace = True Then
                                    addTo.AppendEntity(Face)
                                    TrAct.AddNewlyCreatedDBObject(Face, True)
                                End If
                                DGMExplodeToFaces.Add(Face)
                            End If
                        Next
                    End If
                End If
            Catch ex As System.Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Flächen konnten aus Gelände nicht fehlerfrei abgeleitet werden", "TORTERIO.HMap.HMapDGM.DGMExplodeToFaces", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End Try

        End If

    End Function


    ''' <summary>
    ''' Kopiert eine DGM und fügt ihre Kanten in das Objekt ein. Übermittelte Kanten, die noch nicht in der Zeichnung lagen, werden wieder gelöscht und nicht zurückgegeben.
    ''' </summary>
    ''' <param name="TrAct">Übergabe einer bestehenden Transaktion</param>
    ''' <param name="AcadDoc">AutoCAD Referenzdokument</param>
    ''' <param name="DestDgmName">Name der neuen DGM</param>
    ''' <param name="DestDgmOutlines">Außenkanten</param>
    ''' <param name="DestDgmIslands">Insel</param>
    ''' <param name="ExtentsCheck">Kontrolle der Flächen (nicht erzeugen, wenn Außerhalb der Kontur)</param>
    ''' <param name="RaiseValue">Wertübergabe in Meter, um die jeder Triangulierungspunkt erhöht wird.</param>
    Public Shared Function DGMCopyAndSplit(ByRef TrAct As Transaction, ByRef AcadDoc As Document, ByRef SourceDgm As Object, ByVal DestDgmName As String, ByRef DestDgmOutlines As DBObjectCollection, ByRef DestDgmIslands As DBObjectCollection, ByVal BorderName As String, ByVal ExplodeToFaces As Boolean, ByVal addToModelSpace As Boolean, ByVal RaiseValue As Double, ByVal ExtentsCheck As Boolean) As DBObjectCollection
        ' Starts with an empty collection; the end of the function turns an empty result into
        ' Nothing.
        DGMCopyAndSplit = New DBObjectCollection
        If Initialized = True Then
            If Not SourceDgm Is Nothing AndAlso Not DestDgmOutlines Is Nothing AndAlso DestDgmOutlines.Count > 0 Then

                ' The Civil application is fetched again before the surface collection of the
                ' active Civil document is read.
                pAeccAppCOM = getAeccApp(True)

                Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = CType(AeccDocCOM, Autodesk.AECC.Interop.UiLand.IAeccDocument)
                Dim DgmCol As IAeccSurfaces = AeccDoc.Surfaces
                Dim addTo As BlockTableRecord = Nothing

                Dim CurrentBorder As Boolean = True
                ' The managed surface object is bridged to its COM interface, which the copy,
                ' border and move calls need.
                Dim SourceDgm_COM As IAeccSurface = CType(CType(SourceDgm, DBObject).AcadObject, IAeccSurface)
                Dim DestDGMCOM As IAeccSurface = Nothing
                If ExplodeToFaces = True Then
                    ' The temporary surface helper is created once and kept in a shared field, so
                    ' later explode calls reuse it.
                    If pTempSurf Is Nothing Then
                        pTempSurf = New HMapTempSurf(TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(AcadDoc, False))
                    End If
                    DestDGMCOM = pTempSurf.getDgmCopy(CType(SourceDgm_COM, IAeccTinSurface))
                Else
                    'bestehende Surfaces löschen
                    DGMDelete(DgmCol, DestDgmName)
                    DestDGMCOM = CType(SourceDgm_COM.Copy, IAeccSurface)
                    DestDGMCOM.Name = DestDgmName
                End If

                ' A failed copy skips every later step and leaves the result empty, which becomes
                ' Nothing.
                CurrentBorder = DestDGMCOM IsNot Nothing

                ' Add outer DGM-Border
                If CurrentBorder = True Then
                    Dim firstOutline As Boolean = True
                    For Each curv As Curve In DestDgmOutlines
                        Dim Added As Boolean = False
                        ' setDGMBorder needs a curve in the drawing, so a curve that is not yet in
                        ' the transaction is added to model space for the border call and erased
                        ' right after; curves the caller already had in the drawing stay.
                        If curv.IsTransactionResident = False Then
                            If addTo Is Nothing Then
                                addTo = TORTERIOAcTools.getModelSpace(TrAct, AcadDoc.Database, OpenMode.ForWrite)
                            End If
                            addTo.AppendEntity(curv)
                            TrAct.AddNewlyCreatedDBObject(curv, True)
                            Added = True
                        End If
                        ' Only the first outline is flagged as first; the island flag is False
                        ' here and True for the island loop below.
                        CurrentBorder = setDGMBorder(DestDGMCOM, curv, BorderName, False, firstOutline, False)
                        ' The temporary curve is erased even when the border failed, so no helper
                        ' geometry stays behind.
                        If Added Then curv.Erase()
                        If CurrentBorder = False Then Exit For
                        firstOutline = False
                    Next
                End If

                ' Add inner/Island DGM-Border
                If CurrentBorder = True Then
                    If Not DestDgmIslands Is Nothing Then
                        For Each curv As Curve In DestDgmIslands
                            Dim Added As Boolean = False
                            If curv.IsTransactionResident = False Then
                                If addTo Is Nothing Then
                                    addTo = TORTERIOAcTools.getModelSpace(TrAct, AcadDoc.Database, OpenMode.ForWrite)
                                End If
                                addTo.AppendEntity(curv)
                                TrAct.AddNewlyCreatedDBObject(curv, True)
                                Added = True
                            End If
                            ' Island borders use the same add, set and erase steps but are marked
                            ' as islands, never as a first outline.
                            CurrentBorder = setDGMBorder(DestDGMCOM, curv, BorderName, True, False, False)
                            If Added Then curv.Erase()
                            If CurrentBorder = False Then Exit For
                        Next
                    End If
                End If

                'Höhenwert hinzurechnen, falls Höhenanpassung vorgenommen werden soll
                If CurrentBorder = True Then
                    ' A zero offset skips the move; when exploding, the offset is applied per
                    ' vertex in DGMExplodeToFaces instead.
                    If RaiseValue <> 0.0 Then
                        If ExplodeToFaces = False Then
                            ' The base point stays at the origin, so the move vector is (0, 0,
                            ' RaiseValue) and the whole surface is lifted or lowered by that
                            ' amount.
                            Dim dblObjPoint As Object = New Double(2) {}
                            Dim dblNewObjPoint As Object = New Double(2) {}
                            dblNewObjPoint(0) = 0
                            dblNewObjPoint(1) = 0
                            dblNewObjPoint(2) = RaiseValue
                            DestDGMCOM.Move(dblObjPoint, dblNewObjPoint)
                        End If
                    End If
                End If



                If CurrentBorder = True Then
                    If ExplodeToFaces = True Then
                        Dim resultsExpl As DBObjectCollection = Nothing
                        If ExtentsCheck = True Then
                            'Fälle, in denen Außenkante nicht gefunden wurde oder mehr als eine Outline als Grenzdefinition vorliegt, werden hier aussortiert.
                            'Ansonsten erfolgt die Berechnung auf Basis der Outline-Curve und nicht des MPolygon (was bei sehr genauen Liniensegmenten zu Rechenfehler führt)
                            If DestDgmOutlines IsNot Nothing AndAlso DestDgmOutlines.Count = 1 Then
                                ' With exactly one outline, the outline curve and islands are used
                                ' to drop faces outside the boundary.
                                resultsExpl = DGMExplodeToFaces(TrAct, AcadDoc, CType(DestDGMCOM, IAeccTinSurface), addToModelSpace, CType(DestDgmOutlines.Item(0), Curve), DestDgmIslands, RaiseValue)
                            ElseIf DestDgmOutlines IsNot Nothing AndAlso DestDgmOutlines.Count > 1 Then
                                ' More than one outline is reported and resultsExpl stays Nothing,
                                ' so the call returns Nothing without faces.
                                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Kopieerstellung von BasisDGM (mehr als eine Aussenkante definiert)", "TORTERIO.HMap.HMapDGM.DGMCopyAndSplit", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                            End If
                        Else
                            ' Without an extents check, a Nothing MPolygon is passed, so every
                            ' triangle of the bounded copy becomes a face.
                            resultsExpl = DGMExplodeToFaces(TrAct, AcadDoc, CType(DestDGMCOM, IAeccTinSurface), addToModelSpace, CType(Nothing, MPolygon), RaiseValue)
                        End If


                        ' After exploding, the copy is no longer needed and is deleted, except
                        ' when it is the shared temporary surface, which stays for reuse.
                        If DestDGMCOM.Name <> HMapTempSurf.TempDgmName Then
                            DestDGMCOM.Delete()
                        End If
                        DGMCopyAndSplit = resultsExpl
                    Else
                        ' For a kept surface, the result is the single database object found by
                        ' the copy's handle, opened for write within the caller's transaction.
                        DGMCopyAndSplit.Add(TORTERIOAcTools.getObjectByHandle(TrAct, AcadDoc.Database, DestDGMCOM.Handle, OpenMode.ForWrite))
                    End If

                Else
                    ' When a border failed, the partial copy is deleted unless it is the shared
                    ' temporary surface.
                    If Not DestDGMCOM Is Nothing Then
                        If Not DestDGMCOM.Name = HMapTempSurf.TempDgmName Then
                            DestDGMCOM.Delete()
                        End If
                    End If
                End If

            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Kopieerstellung von BasisDGM (unzureichende Parameterübergabe an Funktion)", "TORTERIO.HMap.HMapDGM.DGMCopyAndSplit", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If
        Else
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Funktionsaufruf der Civil-Modulinitialisierung", "TORTERIO.HMap.HMapDGM.DGMCopyAndSplit", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        End If

        ' Callers never get an empty collection: an empty result, including one from a failed copy
        ' or border, is returned as Nothing.
        If Not DGMCopyAndSplit Is Nothing Then
            If DGMCopyAndSplit.Count = 0 Then DGMCopyAndSplit = Nothing
        End If

    End Function

#End Region

End Class
