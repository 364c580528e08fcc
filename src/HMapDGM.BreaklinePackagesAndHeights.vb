' Adds breakline packages to a TIN surface and removes them, finds a surface by picking or by
' name, and samples surface elevations along curves or at single points to build 3D polylines. The
' collection overload of setDGMBreakLines3D keeps only valid, unerased curves whose COM object
' name matches a poly or line pattern. It buffers them in arrays of 100 and passes each full or
' final partial array to the array overload, which adds one standard breakline per package. The
' sampling methods open the surface from an ObjectId inside the caller's transaction, take its COM
' object and pass it to getDGMPointsFromCurveCOM or FindElevationAtXY. Each of them assigns
' pAeccAppCOM from getAeccApp before reading AeccDocCOM, and most return an empty or default value
' instead of raising.
Option Strict Off
Option Explicit On

Imports TORTERIOAcConn = TORTERIO.TORTERIOAcadConn.TORTERIOAcConn
Imports TORTERIOAcadTools = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports TORTERIOCurveSegmented = TORTERIO.TORTERIOAcadConn.TORTERIOCurveSegmented
Imports AeccDb = Autodesk.AECC.Interop.Land
Imports AeccDbApp = Autodesk.AECC.Interop.UiLand
Imports AeccSurDb = Autodesk.AECC.Interop.Land
Imports AcadGeometry = Autodesk.AutoCAD.Geometry
Imports AcadEntities = Autodesk.AutoCAD.Interop.Common
Imports AcadAutoDesk = Autodesk.AutoCAD.Interop

Partial Public Class HMapDGM

    'Bruchkanten hinzufuegen
    Public Overloads Shared Function setDGMBreakLines3D(ByRef Surf As Autodesk.AECC.Interop.Land.IAeccTinSurface, _
                                              ByRef DBObjColl As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection, _
                                              ByVal SendMessage As Boolean) As Boolean
        ' The result stays True unless an exception reaches the Catch below; the Boolean returned
        ' by each package call is not read.
        setDGMBreakLines3D = True
        Try
            Dim ElementCount As Integer = 0
            Dim BrkLineArr() As AcadEntities.AcadEntity
            Dim BrkLineArrCounter As Integer = 0
            Dim BreakLinePackageCounter As Integer = 0
            Dim AcadEntity As AcadEntities.AcadEntity
            ' Upper bound 99 gives a 100-slot package buffer; 250 qualifying curves become package
            ' 0 (100), package 1 (100) and a trimmed package 2 (50).
            BrkLineArr = New AcadEntities.AcadEntity(99) {}
            ' Each object must have a valid, unerased ObjectId and cast to Curve before its COM
            ' name is tested.
            For Each AcDbObj As Autodesk.AutoCAD.DatabaseServices.Entity In DBObjColl
                If AcDbObj.ObjectId.IsValid AndAlso Not AcDbObj.ObjectId.IsErased Then
                    Dim poly = TryCast(AcDbObj, Autodesk.AutoCAD.DatabaseServices.Curve)
                    If poly IsNot Nothing Then
                        AcadEntity = DirectCast(poly.AcadObject, AcadEntities.AcadEntity)
                        ' Matching uses the uppercased COM ObjectName: "*POLY*" accepts any name
                        ' containing POLY, "*LINE" any name ending in LINE; "AcDbPolyline" passes
                        ' both tests, "AcDbLine" only the second, "AcDbArc" neither, so arcs are
                        ' skipped.
                        If AcadEntity.ObjectName.ToUpper Like "*POLY*" OrElse AcadEntity.ObjectName.ToUpper Like "*LINE" Then
                            BrkLineArr(BrkLineArrCounter) = AcadEntity
                            ElementCount += 1
                            BrkLineArrCounter += 1
                            ' When the counter reaches 100 the full buffer is submitted, the
                            ' package number advances and a new empty array replaces the submitted
                            ' one.
                            If BrkLineArrCounter > BrkLineArr.GetUpperBound(0) Then
                                ' The entity array argument selects the package overload, so this
                                ' is not a recursive call into the collection overload.
                                setDGMBreakLines3D(Surf, BrkLineArr, BreakLinePackageCounter)
                                BreakLinePackageCounter += 1
                                BrkLineArrCounter = 0
                                BrkLineArr = New AcadEntities.AcadEntity(99) {}
                            End If
                        End If
                    End If
                End If
            Next
            ' The leftover buffer is shrunk to its filled length so no Nothing slots reach
            ' AddStandardBreakline; with exactly 100 or 200 curves the counter is 0 here and no
            ' extra package is sent.
            If BrkLineArrCounter > 0 Then
                ReDim Preserve BrkLineArr(BrkLineArrCounter - 1)
                setDGMBreakLines3D(Surf, BrkLineArr, BreakLinePackageCounter)
            End If
            ' ElementCount is the number of curves collected, not the number of breaklines the
            ' surface confirmed.
            If SendMessage Then TORTERIOAcConn.AcSendMessage(vbCrLf & "Bruchkanten " & "3D: " & ElementCount.ToString & " hinzugefügt", True, False, True)
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Bruchkanten können nicht hinzugefügt werden", "TORTERIO.HMap.HMapDGM.setDGMBreakLines3D", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            setDGMBreakLines3D = False
        End Try
    End Function
    ''' <summary>
    ''' Wraps one object in a collection so the same filtering applies; a non-curve object adds
    ''' nothing and still yields True.
    ''' </summary>
    Public Overloads Shared Function setDGMBreakLines3D(ByRef Surf As Autodesk.AECC.Interop.Land.IAeccTinSurface, _
                                              ByRef DBObj As Autodesk.AutoCAD.DatabaseServices.DBObject, _
                                              ByVal SendMessage As Boolean) As Boolean
        Dim DBObjColl As New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
        DBObjColl.Add(DBObj)
        Return setDGMBreakLines3D(Surf, DBObjColl, SendMessage)
    End Function
    ''' <summary>
    ''' Adds the whole array as one standard breakline named "HMapBreakLines3D" plus the package
    ''' number, using the mid-ordinate distance from settings. It returns True only if the add
    ''' returned an object. Package numbers restart at 0 for every call of the collection overload.
    ''' </summary>
    Public Overloads Shared Function setDGMBreakLines3D(ByRef Surf As Autodesk.AECC.Interop.Land.IAeccTinSurface, _
                                              ByRef BrkLineArr() As AcadEntities.AcadEntity, _
                                              ByVal BreakLinePackageCounter As Integer) As Boolean
        setDGMBreakLines3D = True
        Try
            Dim BreakLine As Autodesk.AECC.Interop.Land.AeccSurfaceBreakline
            BreakLine = Surf.Breaklines.AddStandardBreakline(BrkLineArr, "HMapBreakLines3D" & BreakLinePackageCounter.ToString, My.Settings.HMapDGM_MidOrdDist)
            setDGMBreakLines3D = Not BreakLine Is Nothing
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Bruchkanten können nicht hinzugefügt werden", "TORTERIO.HMap.HMapDGM.setDGMBreakLines3D", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            setDGMBreakLines3D = False
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as the 3D package overload, but the breakline name starts with
    ''' "HMapContourBreakLines3D".
    ''' </summary>
    Private Shared Function setDGMContourBreakLines3D(ByRef Surf As Autodesk.AECC.Interop.Land.IAeccTinSurface, _
                                              ByRef BrkLineArr() As AcadEntities.AcadEntity, _
                                              ByVal BreakLinePackageCounter As Integer) As Boolean
        setDGMContourBreakLines3D = True
        Try
            Dim BreakLine As Autodesk.AECC.Interop.Land.AeccSurfaceBreakline
            BreakLine = Surf.Breaklines.AddStandardBreakline(BrkLineArr, "HMapContourBreakLines3D" & BreakLinePackageCounter.ToString, My.Settings.HMapDGM_MidOrdDist)
            setDGMContourBreakLines3D = Not BreakLine Is Nothing
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Bruchkanten können nicht hinzugefügt werden", "TORTERIO.HMap.HMapDGM.setDGMContourBreakLines3D", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            setDGMContourBreakLines3D = False
        End Try
    End Function
    ''' <summary>
    ''' Same pattern again, but uses AddProximityBreakline instead of AddStandardBreakline and names
    ''' the package "HMapBreakLines2D" plus its number.
    ''' </summary>
    Private Shared Function setDGMBreakLines2D(ByRef Surf As Autodesk.AECC.Interop.Land.IAeccTinSurface, _
                                              ByRef BrkLineArr() As AcadEntities.AcadEntity, _
                                              ByVal BreakLinePackageCounter As Integer) As Boolean
        setDGMBreakLines2D = True
        Try
            Dim BreakLine As Autodesk.AECC.Interop.Land.AeccSurfaceBreakline
            BreakLine = Surf.Breaklines.AddProximityBreakline(BrkLineArr, "HMapBreakLines2D" & BreakLinePackageCounter.ToString, My.Settings.HMapDGM_MidOrdDist)
            setDGMBreakLines2D = Not BreakLine Is Nothing
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Bruchkanten können nicht hinzugefügt werden", "TORTERIO.HMap.HMapDGM.setDGMBreakLines2D", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            setDGMBreakLines2D = False
        End Try
    End Function

    'Bruchkanten loeschen
    Friend Shared Function removeDGMBreakLines(ByRef Surf As Autodesk.AECC.Interop.Land.IAeccTinSurface) As Boolean
        ' Returns True when the surface has no Breaklines collection; False only when removal
        ' raises.
        removeDGMBreakLines = True
        Try
            If Not Surf.Breaklines Is Nothing Then
                ' Count is re-read on every pass and index 0 is always removed, so shifting
                ' indices after each removal cannot skip an entry.
                Do Until Surf.Breaklines.Count <= 0
                    Surf.Breaklines.Remove(0)
                Loop
            End If
        Catch ex As Exception
            removeDGMBreakLines = False
        End Try
    End Function
    ''' <summary>
    ''' Sends the contour labeling command and, only when the drawing holds more than one surface, a
    ''' handent expression that supplies this surface by handle as the next input. True means both
    ''' strings were passed without an exception, not that labels exist.
    ''' </summary>
    Public Shared Function setDGMContourText(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                             ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                             ByVal DgmObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId _
                                             ) As Boolean
        setDGMContourText = False
        Try
            pAeccAppCOM = getAeccApp(True)
            Dim AeccDocument As Autodesk.AECC.Interop.UiLand.IAeccDocument
            AeccDocument = AeccDocCOM
            TORTERIOAcConn.AcSendCommand("_AddContourLabeling" & vbCr)
            If AeccDocument.Surfaces.Count > 1 Then
                ' Hex of the handle value gives the form handent expects; a handle value of 675 is
                ' sent as (handent "2A3").
                TORTERIOAcConn.AcSendCommand("(handent """ & Hex(DgmObjID.Handle.Value) & """)" & vbCr)
            End If
            setDGMContourText = True
        Catch ex As Exception
        End Try
    End Function


    'DGM-Element ermitteln
    ''' <summary>
    ''' gibt die ObjectID des betreffenden Geländeobjekts zurück
    ''' </summary>
    Public Shared Function selectDgm(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                     ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document _
                                     ) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Try
            ' Prompts for one object filtered by the surface geometry name and opened ForRead. If
            ' nothing usable is picked, or an exception is raised, the function returns the
            ' default ObjectId.
            Dim dbObj As Autodesk.AutoCAD.DatabaseServices.DBObject = TORTERIOAcadTools.selectSingle_byGeomName(TrAct, AcadDoc, vbCrLf & "Gelände wählen: ", AcObjNameSurface, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, True)
            If Not dbObj Is Nothing AndAlso Not dbObj.IsErased Then
                selectDgm = dbObj.ObjectId
            End If
        Catch ex As Exception
        End Try
    End Function
    Public Shared Function getDgmIDByName(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                         ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                         ByRef DgmName As String _
                                         ) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Every failure path below returns this default ObjectId, so callers can test IsValid or
        ' IsNull.
        getDgmIDByName = New Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Init runs only once; Initialized is tested again because Init may leave it False.
        If Not Initialized Then Init(TORTERIOAcConn.AcadAppCOM)
        ' A Nothing, empty or whitespace-only name ends with the "no name" message.
        If Initialized AndAlso Not DgmName Is Nothing AndAlso DgmName.Trim.Length > 0 Then
            Dim AeccSurfaces As Autodesk.AECC.Interop.Land.IAeccSurfaces = Nothing
            Try
                pAeccAppCOM = getAeccApp(True)
                Dim AeccDocument As Autodesk.AECC.Interop.UiLand.IAeccDocument
                AeccDocument = AeccDocCOM
                AeccSurfaces = AeccDocument.Surfaces
                If Not AeccSurfaces Is Nothing AndAlso AeccSurfaces.Count > 0 Then
                    Try
                        ' A name that is not found raises inside this inner Try and is swallowed,
                        ' so the result stays default without any message, unlike the no-surfaces
                        ' case.
                        Dim AeccSurface As Autodesk.AECC.Interop.Land.AeccTinSurface = AeccSurfaces.Item(DgmName)
                        If Not AeccSurface Is Nothing Then
                            ' The COM handle of the named surface is resolved to an ObjectId in
                            ' the active document's database.
                            getDgmIDByName = TORTERIOAcadTools.getObjectIDByHandle(AcadDoc.Database, AeccSurface.Handle)
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    TORTERIOAcConn.AcSendMessage("in der aktuellen DWG kann auf 'Surfaces' nicht zugegriffen werden (kein DGM vorhanden), Abbruch", True, False, True)
                End If
            Catch ex As Exception
                TORTERIOAcConn.AcSendMessage("in der aktuellen DWG kann auf 'Surfaces' nicht zugegriffen werden, Abbruch", True, False, True)
            Finally
            End Try
        Else
            TORTERIOAcConn.AcSendMessage("Kein Name für Gelände angegeben, Abbruch", True, False, True)
        End If
    End Function
    Public Shared Function getDGMPointsFromCurve(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                                ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                                ByVal DgmObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                                ByRef CurveEnt As Autodesk.AutoCAD.DatabaseServices.Curve, _
                                                ByVal ChordHeight As Double _
                                                ) As Autodesk.AutoCAD.Geometry.Point3dCollection
        ' An empty collection is the result for an invalid or erased surface ID, a Nothing curve,
        ' or any exception.
        getDGMPointsFromCurve = New Autodesk.AutoCAD.Geometry.Point3dCollection
        Try
            If DgmObjID.IsValid AndAlso Not DgmObjID.IsErased AndAlso Not CurveEnt Is Nothing Then

                pAeccAppCOM = getAeccApp(True)


                Dim AeccDocument As Autodesk.AECC.Interop.UiLand.IAeccDocument
                AeccDocument = AeccDocCOM

                Dim AeccDBObject As Autodesk.AECC.Interop.Land.IAeccTinSurface


                ' Opens the surface ForRead inside the caller's transaction and takes its COM
                ' object; late binding under Option Strict Off does the assignment.
                AeccDBObject = TORTERIOAcadTools.getObjectByObjectID(TrAct, DgmObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead).AcadObject

                ' No tolerance is passed here, so the segmentation tolerance defaults to 0.
                getDGMPointsFromCurve = getDGMPointsFromCurveCOM(AeccDBObject, CurveEnt, ChordHeight)
            End If
        Catch ex As Exception
        End Try
    End Function
    Public Shared Function getDGMPointsFromCurveCOM(ByVal Surf As Autodesk.AECC.Interop.Land.IAeccSurface, _
                                                ByRef CurveEnt As Autodesk.AutoCAD.DatabaseServices.Curve, _
                                                ByVal ChordHeight As Double, Optional ByVal Tolerance As Double = 0 _
                                                ) As Autodesk.AutoCAD.Geometry.Point3dCollection
        ' Returns an empty collection when Surf or CurveEnt is Nothing or when an exception is
        ' raised.
        getDGMPointsFromCurveCOM = New Autodesk.AutoCAD.Geometry.Point3dCollection
        Try
            If Not Surf Is Nothing AndAlso Not CurveEnt Is Nothing Then
                Dim BrkPnts As New AcadGeometry.Point3dCollection
                ' The type test is exact: only a lightweight Polyline (not a derived type,
                ' Polyline2d or Polyline3d) with ChordHeight > 0 is segmented through
                ' CurveToPoints_SegArcsOnly. Every other curve contributes its own stretch points.
                If CurveEnt.GetType.Equals(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline)) AndAlso ChordHeight > 0 Then
                    BrkPnts = TORTERIOCurveSegmented.CurveToPoints_SegArcsOnly(CurveEnt, ChordHeight, Tolerance)
                Else
                    CurveEnt.GetStretchPoints(BrkPnts)
                End If
                ' At least two points are needed to form one sampling pair.
                If Not BrkPnts Is Nothing AndAlso BrkPnts.Count > 1 Then
                    For i As Integer = 0 To BrkPnts.Count - 2
                        Try
                            ' Each pair of consecutive points is sampled separately and returns a
                            ' flat array of x, y, z values along that span. A failure on one span
                            ' only drops that span.
                            Dim xyZ As Double() = Surf.SampleElevations(BrkPnts.Item(i).X, BrkPnts.Item(i).Y, BrkPnts.Item(i + 1).X, BrkPnts.Item(i + 1).Y) 'immer im Paar
                            ' An upper bound above 0 means at least two values. The Step 3 loop
                            ' reads triples, so 6 values (t = 0, 3) give two points.
                            If Not xyZ Is Nothing AndAlso xyZ.GetUpperBound(0) > 0 Then
                                For t As Integer = 0 To xyZ.GetUpperBound(0) Step 3
                                    Dim NewPnt As New AcadGeometry.Point3d(xyZ(t), xyZ(t + 1), xyZ(t + 2))
                                    ' Adjacent spans share an end point, so Contains keeps that
                                    ' shared point from being added twice; the search grows
                                    ' linearly with the collection.
                                    If Not getDGMPointsFromCurveCOM.Contains(NewPnt) Then getDGMPointsFromCurveCOM.Add(NewPnt)
                                Next
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Else
                    ' The hex handle is added to the message only when Handle.IsOne is True.
                    If CurveEnt.Handle.IsOne Then
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("aus Linien-/Polylinienelement (&h" & Hex(CurveEnt.Handle.Value) & ") konnten keine Punkte ermittelt werden", "TORTERIO.HMap.HMapDGM.getDGMPointsFromCurve", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                    Else
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("aus Linien-/Polylinienelement konnten keine Punkte ermittelt werden", "TORTERIO.HMap.HMapDGM.getDGMPointsFromCurve", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    Public Shared Function getDGMPointFromXY(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                                ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                                ByVal DgmObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                                ByVal X As Double, _
                                                ByVal Y As Double _
                                                ) As Autodesk.AutoCAD.Geometry.Point3d
        ' Origin is the fallback result when the surface ID is invalid or erased, or when sampling
        ' fails.
        getDGMPointFromXY = Autodesk.AutoCAD.Geometry.Point3d.Origin
        Try
            If DgmObjID.IsValid AndAlso Not DgmObjID.IsErased Then

                pAeccAppCOM = getAeccApp(True)


                Dim AeccDocument As Autodesk.AECC.Interop.UiLand.IAeccDocument
                AeccDocument = AeccDocCOM

                Dim AeccDBObject As Autodesk.AECC.Interop.Land.IAeccTinSurface


                AeccDBObject = TORTERIOAcadTools.getObjectByObjectID(TrAct, DgmObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead).AcadObject

                Try
                    ' An exception from FindElevationAtXY is swallowed here, so the outer error
                    ' message covers only failures in getting or opening the surface.
                    Dim Z As Double = AeccDBObject.FindElevationAtXY(X, Y)
                    getDGMPointFromXY = New Autodesk.AutoCAD.Geometry.Point3d(X, Y, Z)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("von angegebenem Punkt konnte Z-Wert nicht ermittelt werden", "TORTERIO.HMap.HMapDGM.getDGMPointFromXY", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        End Try
    End Function

    Friend Overloads Shared Function createCurveFromDgmHeights(ByRef Surf As Autodesk.AECC.Interop.Land.IAeccSurface, _
                                                ByRef Curve As Autodesk.AutoCAD.DatabaseServices.Curve) As Autodesk.AutoCAD.DatabaseServices.Polyline3d
        createCurveFromDgmHeights = Nothing
        Try
            ' The settings mid-ordinate distance serves as the chord height. The new polyline
            ' copies the source curve's Closed flag and keeps the sampled points in order.
            Dim BrkPnts As AcadGeometry.Point3dCollection = getDGMPointsFromCurveCOM(Surf, Curve, My.Settings.HMapDGM_MidOrdDist)
            If Not BrkPnts Is Nothing AndAlso BrkPnts.Count > 0 Then
                Dim Poly As Autodesk.AutoCAD.DatabaseServices.Polyline3d
                Poly = New Autodesk.AutoCAD.DatabaseServices.Polyline3d _
                ( _
                    Autodesk.AutoCAD.DatabaseServices.Poly3dType.SimplePoly, _
                    BrkPnts, Curve.Closed)
                If Not Poly Is Nothing Then
                    createCurveFromDgmHeights = Poly
                Else
                    TORTERIOAcConn.AcSendMessage(vbCr & "Element &h" & Hex(Curve.Handle.Value) & " konnte nicht von DGM-Höhe abgeleitet und in 3D-Polylinie konvertiert werden", True, False, True)
                End If
            Else
                TORTERIOAcConn.AcSendMessage(vbCr & "Element &h" & Hex(Curve.Handle.Value) & " konnte nicht von DGM-Höhe abgeleitet werden", True, False, True)
            End If
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Ableitung eines Linienzugs von Geländehöhe", "TORTERIO.HMap.HMapDGM.createCurveFromDgmHeights", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Like the other overload, but when cleanPolyDist &gt; 0 it first drops sampled points that
    ''' lie almost on a straight run between neighbours.
    ''' </summary>
    Friend Overloads Shared Function createCurveFromDgmHeights(ByRef Surf As Autodesk.AECC.Interop.Land.IAeccSurface, _
                                                ByRef Curve As Autodesk.AutoCAD.DatabaseServices.Curve, _
                                                ByVal cleanPolyDist As Double) As Autodesk.AutoCAD.DatabaseServices.Polyline3d
        createCurveFromDgmHeights = Nothing
        Try
            Dim BrkPnts As AcadGeometry.Point3dCollection = getDGMPointsFromCurveCOM(Surf, Curve, My.Settings.HMapDGM_MidOrdDist)
            ' BrkPnts.Item(0) needs at least one point; an empty result raises here and ends in
            ' the Catch message.
            If cleanPolyDist > 0 Then
                Dim cleanPnts As New AcadGeometry.Point3dCollection
                Dim pntA, pntTemp, pntB As AcadGeometry.Point3d
                pntTemp = BrkPnts.Item(0)
                Dim line As Autodesk.AutoCAD.DatabaseServices.Curve = Nothing
                'immer 3 pnts untersuchen
                'pntA liegt "in der Mitte"
                cleanPnts.Add(BrkPnts.Item(0))
                ' Each middle point is tested against the segment from the last kept point to the
                ' next point. With P0(0,0,0), P1(5,0.1,0), P2(10,0,0) and cleanPolyDist 0.5, P1
                ' lies 0.1 from P0–P2 and is dropped while pntTemp stays P0; with 0.05, P1 is kept
                ' and becomes the new anchor. Distances are 3D, so Z differences count.
                For i As Integer = 1 To BrkPnts.Count - 2
                    pntA = BrkPnts.Item(i)
                    pntB = BrkPnts.Item(i + 1)
                    If line Is Nothing Then
                        ' One unsaved Line object is created once, reused by resetting its end
                        ' points, and disposed after the loop.
                        line = New Autodesk.AutoCAD.DatabaseServices.Line(pntTemp, pntB)
                    Else
                        line.StartPoint = pntTemp
                        line.EndPoint = pntB
                    End If
                    ' Passing False to GetClosestPointTo keeps the closest point on the segment
                    ' itself, not on its extension.
                    If line.GetClosestPointTo(pntA, False).DistanceTo(pntA) > cleanPolyDist Then
                        cleanPnts.Add(pntA)
                        pntTemp = pntA
                    End If
                Next
                ' The last sampled point is always kept. With a single sampled point the loop does
                ' not run and that point is added twice.
                cleanPnts.Add(BrkPnts.Item(BrkPnts.Count - 1))
                If Not line Is Nothing Then line.Dispose() : line = Nothing
                ' The original collection is cleared and disposed before cleanPnts takes its
                ' place.
                BrkPnts.Clear()
                BrkPnts.Dispose()
                BrkPnts = cleanPnts
            End If
            If Not BrkPnts Is Nothing AndAlso BrkPnts.Count > 0 Then
                Dim Poly As Autodesk.AutoCAD.DatabaseServices.Polyline3d
                Poly = New Autodesk.AutoCAD.DatabaseServices.Polyline3d _
                ( _
                    Autodesk.AutoCAD.DatabaseServices.Poly3dType.SimplePoly, _
                    BrkPnts, Curve.Closed)
                If Not Poly Is Nothing Then
                    createCurveFromDgmHeights = Poly
                Else
                    TORTERIOAcConn.AcSendMessage(vbCr & "Element &h" & Hex(Curve.Handle.Value) & " konnte nicht von DGM-Höhe abgeleitet und in 3D-Polylinie konvertiert werden", True, False, True)
                End If
            Else
                TORTERIOAcConn.AcSendMessage(vbCr & "Element &h" & Hex(Curve.Handle.Value) & " konnte nicht von DGM-Höhe abgeleitet werden", True, False, True)
            End If
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Ableitung eines Linienzugs von Geländehöhe", "TORTERIO.HMap.HMapDGM.createCurveFromDgmHeights", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Delegates entirely to AcadVersionSpecific.DGMAddPoints with the same arguments.
    ''' </summary>
    Public Shared Function DGMAddPoints(ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef DGM As Object, ByRef PntArr() As Double) As Boolean
        Return AcadVersionSpecific.DGMAddPoints(AcadDoc, DGM, PntArr)
    End Function


    ''' <summary>
    ''' Returns an empty string when either name is Nothing or empty.
    ''' </summary>
    Public Shared Function getDGMPointFileName(ByVal DWGFullName As String, ByVal DGMName As String) As String
        getDGMPointFileName = ""
        ' Cuts the last four characters of the drawing path, expected to be its extension, and
        ' appends "__DGMPoints_", the trimmed surface name and ".txt". For example "plan.dwg" with
        ' " Site " gives "plan__DGMPoints_Site.txt". A path shorter than four characters makes
        ' Substring throw.
        If Not DWGFullName Is Nothing AndAlso DWGFullName.Length > 0 AndAlso Not DGMName Is Nothing AndAlso DGMName.Length > 0 Then getDGMPointFileName = DWGFullName.Substring(0, DWGFullName.Length - 4) & "__DGMPoints_" & DGMName.Trim & ".txt"
    End Function

End Class
