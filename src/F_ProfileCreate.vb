' A WinForms dialog builds a list of longitudinal profiles for one Civil 3D alignment and, on OK,
' makes the alignment's profiles match that list. Init stores the AutoCAD and Civil documents, the
' survey point collection and the block-name filter, then fills the surface list and the alignment
' combo. Choosing an alignment loads its existing profiles into a BindingList of LstProfileItem
' bound to the grid. The add buttons put unsaved rows into that list: rows built from a surface
' name, from survey points given stations on the alignment, or from station/height pairs sampled
' along a picked polyline through the alignment's sample lines. CMD_OK_Click then deletes
' alignment profiles missing from the grid, creates profiles for the unsaved rows and refreshes
' the profile views with the resulting names in grid order.
Imports System.ComponentModel
Imports System.Collections.Generic

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Acad = Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand

Imports System.Runtime.InteropServices

Imports TORTERIOAcConn = TORTERIO.TORTERIOAcadConn.TORTERIOAcConn
Imports TORTERIOAcTools = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports TORTERIOMessaging = TORTERIO.TORTERIOTools.TORTERIOMessaging

''' <summary>
''' The p-prefixed fields are set once by Init and read by every handler. The handlers do not check
''' them again, so Init has to run before the user can click anything.
''' </summary>
Public Class F_ProfileCreate
    Private pAcadDoc As Document = Nothing
    Private pAeccDoc As IAeccDocument = Nothing
    ''' <summary>
    ''' Style name given to every new LstProfileItem this form creates. Rows wrapping existing
    ''' profiles keep the style read from the drawing.
    ''' </summary>
    Private pProfileStyleName As String = ""
    ''' <summary>
    ''' Block-name filter passed to the block selection prompt. An empty value makes
    ''' CMD_PointsSelect_Click log an error before it prompts.
    ''' </summary>
    Private pBlNamesWithHOEHE As String = ""
    ''' <summary>
    ''' Survey points keyed by the string HMapVermPoint.getKey returns for a block's ObjectId, and
    ''' the "Zeigen" lookup relies on that keying. It stays Nothing when Init receives an empty
    ''' collection. Each point pick writes new PntOnAlignment and Station values onto its items.
    ''' </summary>
    Private pVermPnts As Collection = Nothing

    Private Const pListStr_Surface As String = "(DGM)"
    Private Const pListStr_PntDirect As String = "(Punkte einzeln gewählt)"
    Private Const pListStr_PntPerDistance As String = "(Punkte automatisch gewählt)"

    ''' <summary>
    ''' On failure Init logs an error, returns False and stores nothing. In that case both lists
    ''' stay empty and the form fields keep their defaults. On success the points button is enabled
    ''' only when at least one survey point was passed in.
    ''' </summary>
    Public Function Init(ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                         ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, _
                         ByVal ProfileStyleName As String, _
                         ByRef VermPnts As Collection, _
                         ByVal BlNamesWithHOEHE As String) As Boolean
        Dim RetVal As Boolean = True
        ' With auto-generation off, the grid shows only the columns defined on the control. The
        ' public properties of LstProfileItem do not each become a column.
        Me.DGV_Profiles.AutoGenerateColumns = False

        If Not AcadDoc Is Nothing AndAlso Not AeccDoc Is Nothing Then
            pAcadDoc = AcadDoc
            pAeccDoc = AeccDoc
            pBlNamesWithHOEHE = BlNamesWithHOEHE
            pProfileStyleName = ProfileStyleName

            If Not VermPnts Is Nothing AndAlso VermPnts.Count > 0 Then
                pVermPnts = VermPnts
                Me.CMD_PointsSelect.Enabled = True
            Else
                Me.CMD_PointsSelect.Enabled = False
            End If

            ' Surfaces are filled before alignments because fillAlignments selects the first
            ' alignment. That selection fires the change handler, which loads the profiles for
            ' that alignment into the grid.
            fillSurfaces()
            fillAlignments()
        Else
            TORTERIOMessaging.MessageAdd( _
                        "Unzureichende Parameter bei Funktionsaufruf", _
                        "TORTERIO.HMap.F_ProfileCreate.Init", _
                        Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            RetVal = False
        End If

        Init = RetVal
    End Function
    ''' <summary>
    ''' Centres the dialog over the AutoCAD window. The window centre is the window origin plus half
    ''' the window size, and the form's top left corner is that centre minus half the form size.
    ''' Example: a window at (100, 50) sized 1600 x 900 has its centre at (900, 500), so a 400 x 300
    ''' form is placed at (700, 350).
    ''' </summary>
    Public Sub setLocation(ByRef AcadWindow As Autodesk.AutoCAD.Windows.Window)
        Dim WinPoint As Point = TORTERIO.TORTERIOAcadConn.AcadVersionSpecific.getAppWindowLocation(AcadWindow)
        Dim WinSize As Size = TORTERIO.TORTERIOAcadConn.AcadVersionSpecific.getAppWindowSize(AcadWindow)
        WinPoint = Point.Add(WinPoint, New Size(CInt(WinSize.Width / 2), CInt(WinSize.Height / 2)))
        WinPoint = Point.Subtract(WinPoint, New Size(CInt(Me.Width / 2), CInt(Me.Height / 2)))
        ' WinForms ignores Location unless StartPosition is Manual.
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = WinPoint
    End Sub
#Region "Vorbelegung Alignments und Profiles"
    ''' <summary>
    ''' Every alignment change throws away the current grid rows, including unsaved new ones, and
    ''' reloads them from the chosen alignment. If the name finds no alignment, the grid stays empty
    ''' because fillProfiles skips Nothing.
    ''' </summary>
    Private Sub COMB_AlignmentSelect_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMB_AlignmentSelect.SelectedValueChanged
        'die wirhungen dieser Procedure beeinflussen die Optionen der Profilerstellung
        Call clearProfiles()

        Dim AeccAlignment As IAeccAlignment = HMapDGMV2.HMapAlignment.getAlignmentByName(pAeccDoc, Me.COMB_AlignmentSelect.Text)

        Call fillProfiles(AeccAlignment)
    End Sub
    ''' <summary>
    ''' Creates an unsaved surface-based row from the highlighted surface name. If no surface is
    ''' highlighted, the click does nothing. addToDatagrid places the row above the selected grid
    ''' row, or at the end when no row is selected.
    ''' </summary>
    Private Sub CMD_SurfaceAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_SurfaceAdd.Click
        If Not LST_Surfaces.SelectedItem Is Nothing Then
            Dim ProfileItem As New LstProfileItem(LST_Surfaces.SelectedItem.ToString, pProfileStyleName)
            LstProfileItem.addToDatagrid(ProfileItem, Me.DGV_Profiles)
        End If
    End Sub
    ''' <summary>
    ''' Builds an unsaved points-based row from survey points. Each step runs only while RetVal is
    ''' still True, and each failing check logs its own message. The alignment's polyline is opened
    ''' in a transaction that is only read from, so the survey points can be projected onto it. The
    ''' user then either picks survey blocks or enters a maximum offset from the alignment, and at
    ''' least two points must result. The transaction is disposed in Finally and never committed.
    ''' </summary>
    Private Sub CMD_PointsSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_PointsSelect.Click
        Dim RetVal As Boolean = True
        'enthält die Punkte aus der Schnittmenge Achse/VermPkt  inner CatchDistance (holt diese aus pVermPnts)
        Dim VermPntsInDist As New Collection

        Dim AcadTrans As Acad.Transaction = Nothing

        Try
            Dim AeccAlignment As Autodesk.AECC.Interop.Land.IAeccAlignment = Nothing
            Dim AcadPoly As Acad.Curve = Nothing

            'Punkte aus Blöcken suchen
            If RetVal Then
                RetVal = Not pVermPnts Is Nothing AndAlso _
                            pVermPnts.Count > 0 AndAlso _
                            Not pBlNamesWithHOEHE Is Nothing AndAlso _
                            pBlNamesWithHOEHE.Length > 0
                If Not RetVal Then
                    TORTERIOMessaging.MessageAdd( _
                            "Keine HMap-Vermessungspunkte in der Zeichnung", _
                            "TORTERIO.HMap.F_ProfileCreate.CMD_PointsSelect_Click", _
                            Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            End If

            If RetVal Then
                AeccAlignment = HMapDGMV2.HMapAlignment.getAlignmentByName(pAeccDoc, Me.COMB_AlignmentSelect.Text)

                RetVal = Not AeccAlignment Is Nothing
                If Not RetVal Then
                    TORTERIOMessaging.MessageAdd( _
                        "Fehler bei Achsbestimmung", _
                        "TORTERIO.HMap.F_ProfileCreate.CMD_PointsSelect_Click", _
                        Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            End If

            If RetVal Then
                AcadTrans = pAcadDoc.TransactionManager.StartTransaction

                RetVal = Not AcadTrans Is Nothing
            End If

            If RetVal Then
                'Polylinie zur Achse holen
                Dim AcadDb As Acad.Database = pAcadDoc.Database
                ' The alignment's COM LWPolyline is resolved through its Handle to a managed
                ' object inside the transaction. TryCast yields Nothing when that object is not a
                ' Curve, and the next check reports this case.
                AcadPoly = TryCast(TORTERIOAcTools.getObjectByHandle(AcadTrans, _
                                                          AcadDb, _
                                                          CType(AeccAlignment.GetLWPolyline(), Autodesk.AutoCAD.Interop.Common.IAcadLWPolyline).Handle, _
                                                          Acad.OpenMode.ForRead), Acad.Curve)

                RetVal = Not AcadPoly Is Nothing
                If Not RetVal Then
                    TORTERIOMessaging.MessageAdd( _
                        "Fehler bei Achskonvertierung zu Polylinie", _
                        "TORTERIO.HMap.F_ProfileCreate.CMD_PointsSelect_Click", _
                        Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            End If

            If RetVal Then
                ' The form is hidden so the user can work in the drawing while the editor prompts.
                ' It is shown again at the end of this block, whatever the prompt result.
                Me.Visible = False
                Me.Hide()

                '############################################################
                '### Auswahl über Punkt Keywords
                '############################################################
                TORTERIOAcConn.AcSetFocus()

                ' The keyword "Zeigen" leads to picking survey blocks, and "Achse" leads to taking
                ' every survey point within a given distance of the alignment. Arbitrary input is
                ' refused, so when the status is OK the StringResult is one of these two keywords.
                Dim PromptKeywordOptions As New PromptKeywordOptions(vbCr & "Punkte definieren über: ")
                PromptKeywordOptions.Keywords.Add(("Zeigen"))
                PromptKeywordOptions.Keywords.Add("Achse", "Achse", "maximalabstand zu Achse")
                PromptKeywordOptions.AllowArbitraryInput = False
                PromptKeywordOptions.AppendKeywordsToMessage = True
                Dim PromptResultKeywords As PromptResult = pAcadDoc.Editor.GetKeywords(PromptKeywordOptions)
                If (PromptResultKeywords.Status = PromptStatus.OK) Then
                    Select Case PromptResultKeywords.StringResult
                        Case "Zeigen"
                            ' The selection is limited to blocks whose names are in
                            ' pBlNamesWithHOEHE.
                            Dim SelectionSet_BlockNames As SelectionSet = _
                                    TORTERIOAcTools.getSelectionSet_ByBlockNames(pAcadDoc.Editor, pBlNamesWithHOEHE, Nothing, True, True, vbCr & "Vermessungspunkt wählen: ")
                            If Not SelectionSet_BlockNames Is Nothing AndAlso _
                                        SelectionSet_BlockNames.Count > 0 Then
                                For Each SelectedObject As SelectedObject In SelectionSet_BlockNames
                                    'Kontrolle ob Objekt gültig ist und nicht gelöscht wurde
                                    If SelectedObject.ObjectId.IsValid AndAlso Not SelectedObject.ObjectId.IsErased Then
                                        Dim pId As String = HMapDGMV2.HMapAlignment.HMapVermPoint.getKey(SelectedObject.ObjectId)
                                        ' Picked blocks whose key is not in pVermPnts are skipped
                                        ' without a message. A selection made only of such blocks
                                        ' ends with fewer than two points and is rejected after
                                        ' the Select.
                                        If pVermPnts.Contains(pId) Then
                                            Dim VermPnt As HMapDGMV2.HMapAlignment.HMapVermPoint = CType(pVermPnts(pId), HMapDGMV2.HMapAlignment.HMapVermPoint)
                                            ' The projection direction is the Z axis, so the
                                            ' closest point is found in plan and the point's
                                            ' elevation does not count. With extend False, the
                                            ' foot point stays on the polyline itself.
                                            VermPnt.PntOnAlignment = AcadPoly.GetClosestPointTo(VermPnt.VermPnt, Vector3d.ZAxis, False)

                                            ' The station is the distance along the polyline from
                                            ' its start plus the alignment's starting station.
                                            ' Example: a foot point 35.2 along the polyline of an
                                            ' alignment that starts at station 1000 gets station
                                            ' 1035.2.
                                            VermPnt.Station = AcadPoly.GetDistAtPoint(VermPnt.PntOnAlignment) + AeccAlignment.StartingStation
                                            ' The collection is keyed by VermPnt.Key. Adding a key
                                            ' that is already present raises an error, and the
                                            ' outer Catch handles it.
                                            VermPntsInDist.Add(VermPnt, VermPnt.Key)
                                        Else
                                            'Kein VermPkt Element
                                        End If
                                    End If
                                Next
                            End If

                            If VermPntsInDist.Count < 2 Then
                                TORTERIOMessaging.MessageAdd("Keine (zu wenige) Vermessungspunkte gewählt", "TORTERIO.HMap.F_ProfileCreate.CMD_PointsSelect_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                                RetVal = False
                            End If
                        Case "Achse"
                            Dim PromptDoubleRes As PromptDoubleResult = pAcadDoc.Editor.GetDistance(vbCr & "Abstand zu Achse angeben: ")
                            ' Only a positive distance is accepted. A cancelled prompt leaves
                            ' VermPntsInDist empty, so the check after the Select rejects it.
                            If PromptDoubleRes.Status = PromptStatus.OK AndAlso PromptDoubleRes.Value > 0 Then
                                ' Dist is a plan distance entered or picked in the editor. A point
                                ' exactly at Dist still counts because the test below uses <=.
                                ' Example: with Dist 5.0, a point whose getDistZ0 is 5.0 is kept.
                                Dim Dist As Double = PromptDoubleRes.Value
                                ' Every survey point is projected, including the ones that turn
                                ' out to be too far away. So all of them get a new PntOnAlignment,
                                ' but only the points kept get a new Station.
                                For Each VermPnt As HMapDGMV2.HMapAlignment.HMapVermPoint In pVermPnts
                                    VermPnt.PntOnAlignment = AcadPoly.GetClosestPointTo(VermPnt.VermPnt, Vector3d.ZAxis, False)

                                    If VermPnt.getDistZ0() <= Dist Then
                                        VermPnt.Station = AcadPoly.GetDistAtPoint(VermPnt.PntOnAlignment) + AeccAlignment.StartingStation
                                        VermPntsInDist.Add(VermPnt, VermPnt.Key)
                                    End If
                                Next

                                If VermPntsInDist.Count < 2 Then
                                    TORTERIOMessaging.MessageAdd("Keine (zu wenige) Vermessungspunkte innerhalb der Distanz gefunden", "TORTERIO.HMap.F_ProfileCreate.CMD_PointsSelect_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                                    RetVal = False
                                End If
                            ElseIf PromptDoubleRes.Status = PromptStatus.OK Then
                                'Abstand muß grösser 0.0 sein
                                TORTERIOMessaging.MessageAdd("Abstand muß grösser 0.0 sein", "TORTERIO.HMap.F_ProfileCreate.CMD_PointsSelect_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                                RetVal = False
                            End If
                        Case Else
                            RetVal = False
                    End Select
                End If

                ' Applies the two-point rule to every keyword branch and to a cancelled prompt.
                RetVal = RetVal AndAlso Not VermPntsInDist.Count < 2

                Me.Visible = True
            End If

            ' The row holds a reference to VermPntsInDist as its point collection. CMD_OK_Click
            ' later passes it to createProfileByPoints.
            If RetVal Then
                'vorlaeufig aus Vermessungspunkte erzeugen
                Dim ProfileItem As New LstProfileItem(VermPntsInDist, pProfileStyleName)
                LstProfileItem.addToDatagrid(ProfileItem, Me.DGV_Profiles)
            End If
        Catch ex As System.Exception
            TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Profilerstellung aus Punkten", "TORTERIO.HMap.F_ProfileCreate.CMD_PointsSelect_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            ' The form may have been hidden for the prompts.
            Me.Visible = True
        Finally
            If Not AcadTrans Is Nothing Then
                AcadTrans.Dispose()
                AcadTrans = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds a station/height profile along a polyline the user picks, which need not be the
    ''' alignment itself. Each sample line of the alignment's first sample line group is intersected
    ''' with the picked curve, which ties points on the curve to alignment stations. The curve is
    ''' then split at those points and each piece is draped on the chosen surface. The draped
    ''' vertices are given stations in proportion to their plan distance along the piece. The result
    ''' is an unsaved row of (station, height) pairs.
    ''' </summary>
    Private Sub CMD_AlignmentsParallelSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_AlignmentsParallelSelect.Click
        Dim RetVal As Boolean = True

        Dim AcadTrans As Acad.Transaction = Nothing

        Try
            Dim AeccAlignment As Autodesk.AECC.Interop.Land.IAeccAlignment = Nothing
            Dim AeccSurface As Autodesk.AECC.Interop.Land.IAeccSurface = Nothing
            Dim AcadCurve As Acad.Curve = Nothing

            If RetVal Then
                AeccAlignment = HMapDGMV2.HMapAlignment.getAlignmentByName(pAeccDoc, Me.COMB_AlignmentSelect.Text)

                RetVal = Not AeccAlignment Is Nothing
                If Not RetVal Then
                    TORTERIOMessaging.MessageAdd( _
                        "Fehler bei Achs-/Alignmentbestimmung", _
                        "TORTERIO.HMap.F_ProfileCreate.CMD_AlignmentsParallelSelect_Click", _
                        Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            End If

            If RetVal Then
                ' Only the first sample line group is used. An alignment whose first group has no
                ' sample lines is rejected, even if it has other groups.
                RetVal = AeccAlignment.SampleLineGroups.Count > 0 AndAlso CType(AeccAlignment.SampleLineGroups.Item(0), IAeccSampleLineGroup).SampleLines.Count > 0
                If Not RetVal Then
                    TORTERIOMessaging.MessageAdd( _
                        "Achse/Alignment sind keine Querprofile/Sections zugeordnet", _
                        "TORTERIO.HMap.F_ProfileCreate.CMD_AlignmentsParallelSelect_Click", _
                        Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            End If

            If RetVal Then
                ' The surface is the one highlighted in LST_Surfaces at the time of the click.
                AeccSurface = HMapDGMV2.HMapSurface.getSurfaceByName(pAeccDoc, LST_Surfaces.SelectedItem.ToString)

                RetVal = Not AeccSurface Is Nothing
                If Not RetVal Then
                    TORTERIOMessaging.MessageAdd( _
                        "Kein DGM ausgewaehlt", _
                        "TORTERIO.HMap.F_ProfileCreate.CMD_AlignmentsParallelSelect_Click", _
                        Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            End If

            If RetVal Then
                AcadTrans = pAcadDoc.TransactionManager.StartTransaction

                RetVal = Not AcadTrans Is Nothing
            End If

            If RetVal Then
                Me.Visible = False
                Me.Hide()
                ' The inner Try turns a cancelled or failed pick into RetVal False. Its Finally
                ' shows the form again and logs a single message.
                Try
                    AcadCurve = TORTERIOAcTools.selectSingleCurve(AcadTrans, pAcadDoc, _
                                                            vbCr & "Polyline fuer Laengenschnitt/Profil waehlen: ", Acad.OpenMode.ForRead, False)
                    If Not AcadCurve Is Nothing Then
                        RetVal = True
                    Else
                        RetVal = False
                    End If
                Catch ex As System.Exception
                    RetVal = False
                Finally
                    Me.Visible = True

                    If Not RetVal Then
                        TORTERIOMessaging.MessageAdd( _
                            "Fehler bei Auswahl Polyline fuer Laengenschnitt/Profil (kein Element gewwaehlt)", _
                            "TORTERIO.HMap.F_ProfileCreate.CMD_AlignmentsParallelSelect_Click", _
                            Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                    End If
                End Try
            End If

            If RetVal Then
                'Schnittpunkte über Sections -> Profil
                Dim AcadPolyProfile As New SortedList(Of Double, Acad.Polyline)
                ' Both lists are keyed by sample line station, so iterating them goes in ascending
                ' station order. AcadPolyProfile only keeps the temporary sample polylines so they
                ' can be disposed at the end.
                Dim AcadPoint2dProfile As New SortedList(Of Double, Point2d)
                Dim AeccSampleLineGroup As IAeccSampleLineGroup = CType(AeccAlignment.SampleLineGroups.Item(0), IAeccSampleLineGroup)
                Dim SamLineCount As Integer = AeccSampleLineGroup.SampleLines.Count

                For SamLinePointerNr As Integer = 0 To SamLineCount - 1
                    Dim AeccSampleLine As IAeccSampleLine = CType(AeccSampleLineGroup.SampleLines.Item(SamLinePointerNr), IAeccSampleLine)
                    Dim AeccSampleLineVertices As IAeccSampleLineVertices = AeccSampleLine.Vertices

                    ' A polyline that is not in the database is built for each sample line, only
                    ' for the intersection test.
                    Dim AcadPoly As New Acad.Polyline
                    'Polylinie auf Polylinie Basis erzeugen (wie ursprünglich erfinden, ist so einfacher)
                    For VertexPointerNr As Integer = 0 To AeccSampleLineVertices.Count - 1
                        Dim SampleLineVal As Double() = CType(AeccSampleLineVertices.Item(VertexPointerNr), IAeccSampleLineVertex).Location
                        Dim Pt2Vertex As New Point2d(SampleLineVal(0), SampleLineVal(1))
                        ' Inserting every vertex at index 0 stores the vertices in reverse order.
                        ' The parameter computed below refers to this stored order.
                        AcadPoly.AddVertexAt(0, Pt2Vertex, 0, 0, 0)
                    Next

                    'Alignment-Definitionspoint
                    Dim AlignmentCoordValues(1) As Double
                    ' An offset of 0 returns the alignment's own point at the sample line's
                    ' station.
                    Call AeccAlignment.PointLocation(AeccSampleLine.Station, 0, AlignmentCoordValues(0), AlignmentCoordValues(1))

                    'Punkt auf der Sample Line bestimmen
                    Dim Pt2Sample As Point3d = AcadPoly.GetClosestPointTo(New Point3d(AlignmentCoordValues(0), AlignmentCoordValues(1), 0), Vector3d.ZAxis, False)
                    ' The parameter of the alignment point on the sample polyline decides whether
                    ' a vertex is added. If it is more than 0.001 above its integer part, the
                    ' point is inserted after the vertex below it. Example: parameter 1.4 inserts
                    ' the point at index 2. A parameter such as 2.0005 is treated as lying on
                    ' vertex 2, and nothing is inserted.
                    Dim Pt2SampleNr As Double = AcadPoly.GetParameterAtPoint(Pt2Sample)

                    'Sample Cut Polylinie (z.B. Palette Querprofil Kanal)
                    If Math.Abs(Pt2SampleNr - Int(Pt2SampleNr)) > 0.001 Then
                        '=> richtiges Polylinien Item anfügen (bisher nur Vertex), wird für den Schnitt mit der Profilebene Achse x -> Höhe z benötigt
                        AcadPoly.AddVertexAt(CInt(Int(Pt2SampleNr) + 1), New Point2d(AlignmentCoordValues), 0, 0, 0)
                    End If

                    'Muss hier gemacht werden (mit dem Acad Polymodel, ohne zusatzpunkt (SampleVertex)
                    Dim tmpIntersectPoints As Point3dCollection = Nothing
                    ' The first attempt looks for a real crossing on both curves. If there is
                    ' none, the picked curve is extended (ExtendThis), so a polyline that stops
                    ' just short of a sample line still gives a point.
                    tmpIntersectPoints = _
                            TORTERIOAcTools.getIntersectPoints(AcadCurve, CType(AcadPoly, Acad.Curve), Acad.Intersect.OnBothOperands)

                    If tmpIntersectPoints Is Nothing OrElse tmpIntersectPoints.Count = 0 Then
                        tmpIntersectPoints = _
                            TORTERIOAcTools.getIntersectPoints(AcadCurve, CType(AcadPoly, Acad.Curve), Acad.Intersect.ExtendThis)
                    End If

                    Dim Pt2ProfileIntersect As Point2d

                    ' Only a sample line that the curve crosses exactly once contributes a
                    ' station. With several crossings the sample line is left out.
                    If Not tmpIntersectPoints Is Nothing AndAlso tmpIntersectPoints.Count > 0 Then
                        'Falls mehrere Punkte im Schnitt erwischt werden dann suchen nach
                        If tmpIntersectPoints.Count = 1 Then
                            'Und auf die ProfilePoint3 berechnen
                            Pt2ProfileIntersect = New Point2d(tmpIntersectPoints.Item(0).X, tmpIntersectPoints.Item(0).Y)
                            Try
                                ' If a station is already present, Add throws and the empty Catch
                                ' drops the new point, so the first point stored for that station
                                ' is kept.
                                AcadPoint2dProfile.Add(AeccSampleLine.Station, Pt2ProfileIntersect)
                            Catch ex As System.Exception

                            End Try
                        Else
                            Debug.Print("mehrere Schnittpunkte mit SampleLine")
                        End If
                        Debug.Print(tmpIntersectPoints.Count.ToString)
                    Else
                        'kein schnittpunkt: falsch erstellte polylinie, zu nah an bestehende oder nicht vorschriftsmässig exakt beendet
                        Debug.Print("kein schnittpunkt")
                    End If
                    AcadPolyProfile.Add(AeccSampleLine.Station, AcadPoly)
                    AcadPoly = Nothing
                Next

                '##########################################################################
                '### nun Trend der Punkte ermitteln auf durchlaufendem Profil
                '### zuerst die Schnittpoints holen
                If AcadPoint2dProfile.Count > 1 Then
                    ' At least two tied points are needed so that a piece has a known station at
                    ' both ends.
                    Dim AcadPoint3dColl As New Point3dCollection
                    Dim profileCurves As DBObjectCollection = Nothing
                    For Each kvp As KeyValuePair(Of Double, Point2d) In AcadPoint2dProfile
                        Dim Point2d As Point2d = kvp.Value
                        ' Points found by extension can lie off the picked curve. Projecting them
                        ' with extend False puts every split point on the curve.
                        Dim CurvPoint3d As Point3d = AcadCurve.GetClosestPointTo(New Point3d(Point2d.X, Point2d.Y, 0), False)
                        AcadPoint3dColl.Add(CurvPoint3d)
                    Next

                    '### Achtung, Punkte richtig sortieren vom Berechnungspfad (wird sonst Fehlentstehen durch Achse an einem Ende
                    '###           zeigt nicht dem Pfad entlang
                    If AcadPoint3dColl(0).DistanceTo(AcadCurve.StartPoint) > AcadPoint3dColl(0).DistanceTo(AcadCurve.EndPoint) Then
                        'umsortieren
                        Dim AcadRevereseOrder3dColl As New Point3dCollection
                        ' GetSplitCurves needs its split points ordered along the curve. Station
                        ' order matches curve order only when the curve runs in station direction,
                        ' so the list is reversed when the lowest-station point is nearer the
                        ' curve's EndPoint. Example: a first point 2 from EndPoint and 80 from
                        ' StartPoint causes the reversal.
                        For Cntr As Integer = AcadPoint3dColl.Count - 1 To 0 Step -1
                            AcadRevereseOrder3dColl.Add(AcadPoint3dColl(Cntr))
                        Next
                        AcadPoint3dColl.Dispose()
                        AcadPoint3dColl = Nothing
                        AcadPoint3dColl = AcadRevereseOrder3dColl
                    End If

                    ' Splitting at n points returns the pieces between them, plus a leading and a
                    ' trailing piece when the outer points are not at the curve ends.
                    If AcadPoint3dColl.Count > 0 Then
                        'ist Count 0 wird Fehlermeldung introduziert: Index hängt in der Luft
                        profileCurves = AcadCurve.GetSplitCurves(AcadPoint3dColl)
                    End If

                    ' StationHeightL gathers the heights of all pieces keyed by station, so the
                    ' order in which pieces are processed does not matter for the result.
                    If profileCurves.Count > 0 Then
                        Dim StationHeightL As New SortedList(Of Double, Double)

                        For Each tmpCurve As Acad.Curve In profileCurves
                            ' Each piece is draped on the surface by createCurveFromDgmHeights
                            ' with 0.05 as its third argument. The result is a 3D polyline whose Z
                            ' values come from the surface.
                            Dim tmpDgmCurve As Acad.Polyline3d = HMapDGM.createCurveFromDgmHeights(AeccSurface, tmpCurve, 0.05)
                            If Not tmpDgmCurve Is Nothing Then
                                'erst Punkte der Curve finden, die zu erfassen sind
                                '### erster Punkt ###
                                Dim tmpCurveFrompoint2d As New Point2d(tmpDgmCurve.StartPoint.X, tmpDgmCurve.StartPoint.Y)
                                '### zweiter Punkt ###
                                Dim tmpCurveTopoint2d As New Point2d(tmpDgmCurve.GetPointAtParameter(tmpDgmCurve.EndParam).X, _
                                                        tmpDgmCurve.GetPointAtParameter(tmpDgmCurve.EndParam).Y)
                                Dim bFromFound As Boolean = False
                                Dim bToFound As Boolean = False
                                Dim FromStation As Double = 0
                                Dim ToStation As Double = 0
                                ' The ends of the draped piece are matched in plan against the
                                ' stored intersection points, within 0.001. A leading or trailing
                                ' piece has only one matching end and is skipped. A split point
                                ' that the projection above moved away from its intersection point
                                ' no longer matches.
                                For Each kvp As KeyValuePair(Of Double, Point2d) In AcadPoint2dProfile
                                    'erster Punkt suchen
                                    If kvp.Value.GetDistanceTo(tmpCurveFrompoint2d) < 0.001 Then
                                        FromStation = kvp.Key
                                        bFromFound = True
                                    End If
                                    If kvp.Value.GetDistanceTo(tmpCurveTopoint2d) < 0.001 Then
                                        ToStation = kvp.Key
                                        bToFound = True
                                    End If
                                    If bFromFound AndAlso bToFound Then Exit For
                                Next
                                'Daten für Inserts aufbereiten, falls beide Begrenzungspunkte gefunden und damit Verbindungslinie erstellbar
                                If bFromFound AndAlso bToFound Then
                                    ' KmFactor is the plan length of the piece per station unit.
                                    ' Example: a piece 52 long between stations 100 and 150 gives
                                    ' 1.04, so a vertex 26 along the piece maps to 100 + 26 / 1.04
                                    ' = 125. When the curve runs against the stations, ToStation
                                    ' is below FromStation, KmFactor is negative and the stations
                                    ' fall along the piece.
                                    Dim KmFactor As Double = tmpCurve.GetDistanceAtParameter(tmpCurve.EndParam) / (ToStation - FromStation)
                                    'Daten aufbereiten
                                    Dim PntCollStaDgmHVl As New Point3dCollection
                                    ' For a 3D polyline the stretch points are its vertices, in
                                    ' order, carrying the surface heights.
                                    tmpDgmCurve.GetStretchPoints(PntCollStaDgmHVl)

                                    'Nun Daten durchlaufen
                                    'zuerst die Stations auf Pfad suchen und
                                    Dim dgmCurveLength As Double = 0
                                    ' dgmCurveLength adds up plan (XY) segment lengths, so the
                                    ' slope of the surface does not stretch the station scale.
                                    For pntCntr As Integer = 0 To PntCollStaDgmHVl.Count - 1
                                        Dim PntStaDgmHVl As Point3d = PntCollStaDgmHVl(pntCntr)

                                        If pntCntr > 0 Then
                                            Dim PntStaDgmHVl2 As Point3d = PntCollStaDgmHVl(pntCntr - 1)
                                            Dim PntAcadStaDgmHVl As New Point2d(PntStaDgmHVl2.X, PntStaDgmHVl2.Y)
                                            Dim PntAcadStaDgmHVl2 As New Point2d(PntStaDgmHVl.X, PntStaDgmHVl.Y)
                                            'Abstand von Station zu Station (immer Achsenabstand, nicht absolute Laenge)
                                            dgmCurveLength = dgmCurveLength + PntAcadStaDgmHVl2.GetDistanceTo(PntAcadStaDgmHVl)
                                        End If
                                        'iterativ bestimmen
                                        Try
                                            Dim Station As Double = FromStation + dgmCurveLength / KmFactor
                                            ' Neighbouring pieces share their boundary point, so
                                            ' that station is produced twice. The height stored
                                            ' first is kept.
                                            If Not StationHeightL.ContainsKey(Station) Then
                                                StationHeightL.Add(Station, PntStaDgmHVl.Z)
                                            End If
                                        Catch ex As System.Exception

                                        End Try
                                    Next
                                Else
                                    Debug.Print("da haengt ein ende in der luft")
                                End If
                            End If
                            ' The draped curves are temporary and are disposed once their heights
                            ' have been read.
                            If Not tmpDgmCurve Is Nothing Then tmpDgmCurve.Dispose()
                            tmpDgmCurve = Nothing
                        Next
                        ' At least two (station, height) pairs are needed for a profile.
                        If StationHeightL.Count > 1 Then
                            '########################################################################
                            '### Profil mit paarweiser auflistung von Station und Hoehe zum Schluss
                            '########################################################################
                            Dim profileStationHeight As New Point2dCollection

                            '### sortierung dieser liste ist auch sehr wichtig!!!
                            For Each kvp As KeyValuePair(Of Double, Double) In StationHeightL
                                ' StationHeightL is a SortedList, so the pairs are added in
                                ' ascending station order.
                                profileStationHeight.Add(New Point2d(kvp.Key, kvp.Value))
                            Next
                            Dim ProfileItem As New LstProfileItem(profileStationHeight, pProfileStyleName)
                            LstProfileItem.addToDatagrid(ProfileItem, Me.DGV_Profiles)
                        End If
                    End If

                    ' The split pieces are not in the database and are disposed here.
                    While profileCurves.Count > 0
                        profileCurves(0).Dispose()
                        profileCurves.RemoveAt(0)
                    End While

                    ' The sample polylines collected above are disposed here.
                    For Each tmpAcadPoly As Acad.Polyline In AcadPolyProfile.Values
                        tmpAcadPoly.Dispose()
                    Next
                End If
            End If
        Catch ex As System.Exception
            TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Profilerstellung aus Punkten", "TORTERIO.HMap.F_ProfileCreate.CMD_AlignmentsParallelSelect_Click", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        Finally
            If Not AcadTrans Is Nothing Then
                AcadTrans.Dispose()
                AcadTrans = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The whole workflow is delegated, and this form is passed along.
    ''' </summary>
    Private Sub CMD_CreateProfileFromPolyline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_CreateProfileFromPolyline.Click
        AcadVersionSpecific.CreateProfileFromPolyline(pAcadDoc, pAeccDoc, Me)
    End Sub
    ''' <summary>
    ''' Removes the selected grid row. The drawing profile behind it is deleted only when OK is
    ''' clicked.
    ''' </summary>
    Private Sub CMD_ProfileErase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ProfileErase.Click
        LstProfileItem.removeFromDatagrid(Me.DGV_Profiles)
    End Sub

    ''' <summary>
    ''' Moves the selected row up. Row order becomes the order of names passed to the profile views
    ''' on OK.
    ''' </summary>
    Private Sub CMD_ProfileSortUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ProfileSortUp.Click
        LstProfileItem.moveUp(Me.DGV_Profiles)
    End Sub

    ''' <summary>
    ''' Moves the selected row down, which also changes the name order passed on OK.
    ''' </summary>
    Private Sub CMD_ProfileSortDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_ProfileSortDown.Click
        LstProfileItem.moveDown(Me.DGV_Profiles)
    End Sub
#End Region

    ''' <summary>
    ''' Makes the selected alignment's profiles match the grid. If there is no document, no
    ''' alignment in the combo or no alignment with that name, it logs a message and changes
    ''' nothing.
    ''' </summary>
    Private Sub CMD_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_OK.Click
        'prüfungen
        If Not pAeccDoc Is Nothing AndAlso _
                    Not Me.COMB_AlignmentSelect.SelectedItem Is Nothing AndAlso _
                    Me.COMB_AlignmentSelect.Text.Length > 0 Then
            Dim AeccAlignment As IAeccAlignment = HMapDGMV2.HMapAlignment.getAlignmentByName(pAeccDoc, Me.COMB_AlignmentSelect.Text)

            If Not AeccAlignment Is Nothing Then
                'Entfernungen (durch umbenennungen) von grundlegenden Profiles
                Dim ProfilesUpper As Integer = AeccAlignment.Profiles.Count - 1
                For profpntr As Integer = ProfilesUpper To 0 Step -1
                    Dim pAeccProfile As IAeccProfile = AeccAlignment.Profiles.Item(profpntr)

                    ' Names are compared without regard to case. Renaming an existing row writes
                    ' the new name to the drawing immediately, so a renamed profile still matches
                    ' its row and is kept.
                    If Not LstProfileItem.contains(pAeccProfile.Name, Me.DGV_Profiles) Then
                        'Finde das alte und loesche es
                        AeccAlignment.Profiles.Remove(CType(AeccAlignment.Profiles.Item(profpntr), IAeccProfile).Name)
                    End If
                Next

                ' The array starts empty with an upper bound of -1. The first ReDim Preserve to
                ' GetUpperBound(0) + 1 therefore makes room for exactly one name, at index 0.
                Dim UpdateProfileList() As String = {}

                'Nun die neuen profiles erstellen, bzw. nicht löschen
                For profpntr As Integer = 0 To Me.DGV_Profiles.Rows.Count - 1
                    Dim SelectedProfileItem As IAeccProfile = Nothing
                    ' Rows are visited in grid order, so UpdateProfileList follows the order the
                    ' user arranged. A row with no Profile is new and is created from the first
                    ' source it has, checked in this order: a non-blank surface name, survey
                    ' points, station points.
                    Dim LstProfileItemValue As LstProfileItem = CType(Me.DGV_Profiles.Rows(profpntr).DataBoundItem, LstProfileItem)

                    'Anfügen der Profiles
                    If LstProfileItemValue.Profile Is Nothing Then
                        '### Neues Profil erstellen ###
                        If Not LstProfileItemValue.ProfileSurfaceName Is Nothing AndAlso LstProfileItemValue.ProfileSurfaceName.Trim.Length > 0 Then
                            'Name setzen, falls Vorgabe, eigenes Suchkriterium (starten mit <Neu....)
                            Dim tmpProfileName As String = LstProfileItemValue.ProfileName
                            ' Only names that still start with "<NEU", in any case, are replaced
                            ' by a generated name. A name the user typed in is used as it is.
                            ' Example: alignment "A1" with surface "DGM1" becomes "A1_DGM1_"
                            ' followed by HMapDGMV2.AutoNumberSuffix.
                            If tmpProfileName.ToUpper.StartsWith("<NEU") Then
                                tmpProfileName = AeccAlignment.Name & "_" & LstProfileItemValue.ProfileSurfaceName & "_" & HMapDGMV2.AutoNumberSuffix
                            End If

                            SelectedProfileItem = HMapDGMV2.HMapProfile.createProfileBySurface(pAeccDoc, AeccAlignment, _
                                            LstProfileItemValue.ProfileSurfaceName, tmpProfileName, _
                                            LstProfileItemValue.ProfileStyleName)
                        ElseIf Not LstProfileItemValue.ProfilePoints Is Nothing Then
                            Dim tmpProfileName As String = LstProfileItemValue.ProfileName
                            If tmpProfileName.ToUpper.StartsWith("<NEU") Then
                                tmpProfileName = AeccAlignment.Name & "_VP_" & HMapDGMV2.AutoNumberSuffix
                            End If

                            SelectedProfileItem = HMapDGMV2.HMapProfile.createProfileByPoints(pAeccDoc, AeccAlignment, _
                                            LstProfileItemValue.ProfilePoints, tmpProfileName, _
                                            LstProfileItemValue.ProfileStyleName)
                        ElseIf Not LstProfileItemValue.StationPoints Is Nothing Then
                            Dim tmpProfileName As String = LstProfileItemValue.ProfileName
                            If tmpProfileName.ToUpper.StartsWith("<NEU") Then
                                tmpProfileName = AeccAlignment.Name & "_STA_" & HMapDGMV2.AutoNumberSuffix
                            End If

                            SelectedProfileItem = HMapDGMV2.HMapProfile.createProfileByStations(pAeccDoc, AeccAlignment, _
                                            LstProfileItemValue.StationPoints, tmpProfileName, _
                                            LstProfileItemValue.ProfileStyleName)
                        End If

                        ' A creation that fails is logged and its name is left out, so the views
                        ' are updated with the remaining names only.
                        If SelectedProfileItem Is Nothing Then
                            TORTERIOMessaging.MessageAdd( _
                                "Unbekannter Fehler beim Erstellen eines Längenschnitts/Profils", _
                                "TORTERIO.HMap.F_ProfileCreate.CMD_OK_Click", _
                                Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                        Else
                            'neu angefügt (auch veränderter NAME) an erhaltene KeyFelder anfügen
                            ReDim Preserve UpdateProfileList(UpdateProfileList.GetUpperBound(0) + 1)
                            UpdateProfileList(UpdateProfileList.GetUpperBound(0)) = SelectedProfileItem.Name
                        End If
                    Else
                        ' An existing row keeps its drawing profile, and its name, including any
                        ' rename, goes into the list.
                        SelectedProfileItem = LstProfileItemValue.Profile
                        'zum erhalt des Keyfelds
                        ReDim Preserve UpdateProfileList(UpdateProfileList.GetUpperBound(0) + 1)
                        UpdateProfileList(UpdateProfileList.GetUpperBound(0)) = SelectedProfileItem.Name
                    End If
                Next

                '########################################################
                '### Profilåenderungen anpassen!
                '### Erneuern der Keyfelder wodurch alles aktualisiert wird (über mtxtkey ist noch dann personalisierbar)
                Try
                    ' Views are updated only when the alignment has at least one profile view. An
                    ' error in the update is logged with its exception, and the profile changes
                    ' already made are kept.
                    If Not AeccAlignment.ProfileViews Is Nothing AndAlso _
                            AeccAlignment.ProfileViews.Count > 0 Then
                            '### Updaten der ProfileViews
                            HMapDGMV2.HMapProfileView.updateProfileViews(AeccAlignment, UpdateProfileList)
                    End If
                Catch ex As System.Exception
                    TORTERIOMessaging.MessageAdd("Fehler bei Update der ProfileViews", "TORTERIO.HMap.F_ProfileCreate.CMD_OK_Click", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End Try
            Else
                TORTERIOMessaging.MessageAdd( _
                    "Daten konnten nicht gesichert werden, keine Achse/Alignment selektierbar", _
                    "TORTERIO.HMap.F_ProfileCreate.CMD_OK_Click", _
                    Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            End If
        Else
            TORTERIOMessaging.MessageAdd( _
                "Daten konnten nicht gesichert werden, fehlende Grundeinstellungen in Dialog", _
                "TORTERIO.HMap.F_ProfileCreate.CMD_OK_Click", _
                Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
        End If
    End Sub

#Region "Listen füllen, die gelöscht werden können"
    Private Sub clearAlignments()
        Me.COMB_AlignmentSelect.Items.Clear()
    End Sub
    ''' <summary>
    ''' Lists the alignment names of every site, in site order. Only alignments reached through
    ''' pAeccDoc.Sites appear.
    ''' </summary>
    Private Sub fillAlignments()
        clearAlignments()

        clearProfiles()

        Dim AeccAlignment As IAeccAlignment

        If Not pAeccDoc Is Nothing AndAlso _
                    Not pAeccDoc.Sites Is Nothing AndAlso _
                    pAeccDoc.Sites.Count > 0 Then
            For sitencntr As Integer = 0 To pAeccDoc.Sites.Count - 1
                Dim AeccSite As IAeccSite = pAeccDoc.Sites.Item(sitencntr)

                For AlignmentPntr As Integer = 0 To AeccSite.Alignments.Count - 1
                    AeccAlignment = AeccSite.Alignments.Item(AlignmentPntr)
                    COMB_AlignmentSelect.Items.Add(AeccAlignment.Name)
                Next
            Next

            ' Setting SelectedIndex raises SelectedValueChanged, which loads the first alignment's
            ' profiles into the grid.
            If COMB_AlignmentSelect.Items.Count > 0 Then
                COMB_AlignmentSelect.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Detaching the data source empties the grid. addToDatagrid treats a source of Nothing as an
    ''' empty list and starts a new one.
    ''' </summary>
    Private Sub clearProfiles()
        Me.DGV_Profiles.DataSource = Nothing
    End Sub
    ''' <summary>
    ''' Builds the grid list in two passes. The first pass takes the profiles referenced by the band
    ''' set of the alignment's first profile view, and the second adds every other profile of the
    ''' alignment. So band-set profiles come first, and each name appears once because the
    ''' comparison ignores case.
    ''' </summary>
    Private Sub fillProfiles(ByRef Alignment As Autodesk.AECC.Interop.Land.IAeccAlignment)
        'Flackerelemination
        Me.DGV_Profiles.SuspendLayout()

        ' Layout is suspended just above and resumed at the end, even when Alignment is Nothing
        ' and the grid stays empty.
        clearProfiles()

        If Not Alignment Is Nothing Then
            '############################################
            '### bereits vorhandene Profile und Ansichten
            Dim BL As New BindingList(Of LstProfileItem)

            '1. Anführen der Profile dieenden für die GENERIERUNG der Ansichten
            If Alignment.ProfileViews.Count > 0 AndAlso _
                    CType(Alignment.ProfileViews.Item(0), IAeccProfileView).BandSet.Count > 0 Then

                ' Only the band set of the first profile view is read. Bands of other views add
                ' nothing in this pass.
                Dim BandSet As IAeccProfileViewBandSet = CType(Alignment.ProfileViews.Item(0), IAeccProfileView).BandSet

                For BandSetpntr As Integer = 0 To BandSet.Count - 1
                    Dim pAeccProfile As IAeccProfile = Nothing
                    ' A band item whose Profile1 cannot be read is skipped.
                    Try
                        pAeccProfile = CType(BandSet.Item(BandSetpntr), IAeccProfileViewBandSetItem).Profile1
                    Catch ex As System.Exception

                    End Try

                    If Not pAeccProfile Is Nothing Then
                        Dim BLItemExists As Boolean = False
                        'Bestehendes Profil gibt es schon im Binding List?
                        For Each JBlItem As LstProfileItem In BL
                            If JBlItem.ProfileName.ToUpper = CType(CType(BandSet.Item(BandSetpntr), IAeccProfileViewBandSetItem).Profile1, IAeccProfile).Name.ToUpper Then
                                BLItemExists = True
                                'Zuerst Abbruch der InnerSchleife (bei Treffer)
                                Exit For
                            End If
                        Next
                        'und Profil anfügen falls anfügbar
                        If Not BLItemExists Then
                            BL.Add(New LstProfileItem(CType(BandSet.Item(BandSetpntr), IAeccProfileViewBandSetItem).Profile1))
                        End If
                    End If
                Next
            End If

            '2. Anfügen fehlender Profile an BL
            For JPntr As Integer = 0 To Alignment.Profiles.Count - 1
                ' A profile that throws while it is being read is left out of the grid.
                ' CMD_OK_Click then treats that name as missing and removes it.
                Try
                    Dim BLItemExists As Boolean = False
                    For Each JBlItem As LstProfileItem In BL
                        If JBlItem.ProfileName.ToUpper = CType(Alignment.Profiles.Item(JPntr), IAeccProfile).Name.ToUpper Then
                            ' BLItemExists becomes True when the name is already listed, and then
                            ' nothing is added.
                            BLItemExists = True
                            'Zuerst Abbruch der InnerSchleife (bei Treffer)
                            Exit For
                        End If
                    Next

                    'Bestehendes Profil je nach treffer anfügen
                    If Not BLItemExists Then
                        BL.Add(New LstProfileItem(Alignment.Profiles.Item(JPntr)))
                    End If
                Catch ex As System.Exception

                End Try
            Next

            '########################################################################
            '### Alle bestehenden Ansichten in DGV erscheinen lassen im datasource
            '### SHIT SHIT SHIT, SO EIN LEIDIGES TEIL, DARUM GUT DAS ES NICHT UPDATEd wird
            Me.DGV_Profiles.DataSource = BL
        End If

        Me.DGV_Profiles.ResumeLayout()
    End Sub
    Private Sub clearSurfaces()
        Me.LST_Surfaces.Items.Clear()
    End Sub
    ''' <summary>
    ''' Lists the names of all surfaces in document order. CMD_SurfaceAdd_Click and
    ''' CMD_AlignmentsParallelSelect_Click use the highlighted entry.
    ''' </summary>
    Private Sub fillSurfaces()
        clearSurfaces()

        If Not pAeccDoc Is Nothing AndAlso _
                    Not pAeccDoc.Surfaces Is Nothing AndAlso _
                    pAeccDoc.Surfaces.Count > 0 Then
            For SurfacePntr As Integer = 0 To pAeccDoc.Surfaces.Count - 1
                LST_Surfaces.Items.Add(CType(pAeccDoc.Surfaces.Item(SurfacePntr), IAeccSurface).Name)
            Next
        End If
    End Sub
#End Region

#Region "Liste der Profiles für Einträge im DGV_Profiles.datasource als bindingList"
    ''' <summary>
    ''' One grid row. A row either wraps an existing drawing profile, with Profile set, or describes
    ''' a profile to create from one source: a surface name, a collection of survey points, or
    ''' (station, height) pairs. CMD_OK_Click tells new rows from existing ones by whether Profile
    ''' is Nothing.
    ''' </summary>
    Public Class LstProfileItem
        Private pProfileName As String = ""
        Private pProfile As Autodesk.AECC.Interop.Land.IAeccProfile = Nothing
        Private pSurfaceName As String = ""
        Private pProfilePoints As Collection = Nothing
        Private pProfileStyleName As String = ""
        Private pStationPoints As Point2dCollection = Nothing

        ''' <summary>
        ''' The counter is Shared, so it is one counter for the whole process. Numbering of new rows
        ''' carries on across dialog sessions and is not reset when rows are deleted.
        ''' </summary>
        Private Shared pNameIndex As Integer = 0

        ''' <summary>
        ''' Name, style and surface are read from the drawing profile. Only this constructor sets
        ''' pProfile.
        ''' </summary>
        Friend Sub New(ByRef Profile As Autodesk.AECC.Interop.Land.IAeccProfile)
            pProfile = Profile
            pProfileName = pProfile.Name
            ' A style or surface that cannot be read leaves its column empty; the profile is still
            ' listed, so CMD_OK_Click keeps it.
            Try
                pProfileStyleName = pProfile.StyleName

                If Not pProfile.Surface Is Nothing Then
                    pSurfaceName = CType(pProfile.Surface, Autodesk.AECC.Interop.Land.IAeccSurface).Name
                ElseIf Not pProfile.Entities Is Nothing AndAlso pProfile.Entities.Count > 0 Then
                End If
            Catch ex As System.Exception
            End Try
        End Sub
        ''' <summary>
        ''' Example: the seventh new row of the process is named "&lt;NEU&gt; 007". Format pads to
        ''' three digits but does not cut longer numbers, so 1234 stays "1234". CMD_OK_Click
        ''' recognises these names by their "&lt;NEU" start.
        ''' </summary>
        Friend Sub New(ByVal SurfaceName As String, ByVal ProfileStyleName As String)
            pSurfaceName = SurfaceName
            pProfileStyleName = ProfileStyleName

            pNameIndex = pNameIndex + 1
            pProfileName = "<NEU> " & Format(pNameIndex, "000")
        End Sub
        ''' <summary>
        ''' Stores a reference to the caller's collection of survey points, not a copy of it.
        ''' </summary>
        Friend Sub New(ByRef PntColl As Collection, ByVal ProfileStyleName As String)
            pProfilePoints = PntColl
            pProfileStyleName = ProfileStyleName

            pNameIndex = pNameIndex + 1
            pProfileName = "<NEU> " & Format(pNameIndex, "000")
        End Sub
        ''' <summary>
        ''' The (station, height) pairs are expected in ascending station order, which is how
        ''' CMD_AlignmentsParallelSelect_Click builds them.
        ''' </summary>
        Friend Sub New(ByRef StationPoints As Point2dCollection, ByVal ProfileStyleName As String)
            pStationPoints = StationPoints
            pProfileStyleName = ProfileStyleName

            pNameIndex = pNameIndex + 1
            pProfileName = "<NEU> " & Format(pNameIndex, "000")
        End Sub
#Region "Properties (xml-save-nomapping)"
        ''' <summary>
        ''' ProfileName is the only property with a setter. For a wrapped profile, setting it
        ''' renames the drawing profile at once, not when OK is clicked.
        ''' </summary>
        Public Property ProfileName() As String
            Get
                Return pProfileName
            End Get
            Set(ByVal value As String)
                pProfileName = value
                If Not pProfile Is Nothing Then
                    pProfile.Name = value
                End If
            End Set
        End Property
        Public ReadOnly Property ProfileSurfaceName() As String
            Get
                Return pSurfaceName
            End Get
        End Property
        Public ReadOnly Property ProfilePoints() As Collection
            Get
                Return pProfilePoints
            End Get
        End Property
        Public ReadOnly Property StationPoints() As Point2dCollection
            Get
                Return pStationPoints
            End Get
        End Property
        Public ReadOnly Property ProfileStyleName() As String
            Get
                Return pProfileStyleName
            End Get
        End Property
        Public ReadOnly Property Profile() As Autodesk.AECC.Interop.Land.IAeccProfile
            Get
                Return pProfile
            End Get
        End Property
#End Region
        ''' <summary>
        ''' Reads the name from the wrapped drawing profile rather than from pProfileName.
        ''' </summary>
        Friend ReadOnly Property DisplayStr() As String
            Get
                Return pProfile.Name
            End Get
        End Property
        ''' <summary>
        ''' With a selected row, the new item is inserted at that row's index, which pushes the
        ''' selected row down. With no selection it is appended. The grid is then rebound and the
        ''' new row selected.
        ''' </summary>
        Friend Shared Sub addToDatagrid(ByRef ProfileItem As LstProfileItem, ByRef DGV As DataGridView)
            Dim DGVList As BindingList(Of LstProfileItem) = CType(DGV.DataSource, BindingList(Of LstProfileItem))
            Dim AddIndex As Integer = 0

            If DGVList Is Nothing OrElse DGVList.Count = 0 Then
                'wenn leer, erstelle Liste und füge an Position 0 ein
                If DGVList Is Nothing Then DGVList = New BindingList(Of LstProfileItem)
                DGVList.Add(ProfileItem)
                AddIndex = DGVList.Count - 1
            ElseIf Not DGV.SelectedRows Is Nothing AndAlso DGV.SelectedRows.Count > 0 Then
                'sonst soll entsprechend der selektierten Zeile eingefügt werden
                Dim selectedProfileItem As LstProfileItem = CType(DGV.SelectedRows(0).DataBoundItem, LstProfileItem)
                Dim selectedProfileItemIndx As Integer = DGVList.IndexOf(selectedProfileItem)

                ' Example: with three rows and row 1 selected, the new item takes index 1, the old
                ' row 1 moves to index 2, and row 1 is selected afterwards.
                DGVList.Insert(selectedProfileItemIndx, ProfileItem)
                AddIndex = selectedProfileItemIndx
            Else
                'anfügen an vorhandenes Array falls nichts selektiert ist
                DGVList.Add(ProfileItem)
                AddIndex = DGVList.Count - 1
            End If

            'um Daten im DGV einzubinden mit neuem Source
            setDataSource(DGV, DGVList)
            'Select neue Zeile an Stelle Add Index
            DGV.Rows(AddIndex).Selected = True
        End Sub
        ''' <summary>
        ''' Removes the first selected row and selects the row above it. Example: deleting index 2
        ''' selects row 1. Deleting row 0 sets no selection explicitly.
        ''' </summary>
        Friend Shared Sub removeFromDatagrid(ByRef DGV As DataGridView)
            Dim DGVList As BindingList(Of LstProfileItem) = CType(DGV.DataSource, BindingList(Of LstProfileItem))

            If Not DGVList Is Nothing AndAlso DGVList.Count > 0 AndAlso Not DGV.SelectedRows Is Nothing AndAlso DGV.SelectedRows.Count > 0 Then
                Dim selectedProfileItem As LstProfileItem = CType(DGV.SelectedRows(0).DataBoundItem, LstProfileItem)
                Dim selectedProfileItemIndx As Integer = DGVList.IndexOf(selectedProfileItem)

                DGVList.Remove(selectedProfileItem)
                'um Daten im DGV einzubinden mit neuem Source
                setDataSource(DGV, DGVList)
                'Select neue Zeile, wenn ist sie eins höher als die gelöschte
                If selectedProfileItemIndx > 0 Then
                    DGV.Rows(selectedProfileItemIndx - 1).Selected = True
                End If
            End If
        End Sub
        ''' <summary>
        ''' Example: moving index 2 up removes it, inserts it again at index 1 and selects row 1.
        ''' The first row cannot move up.
        ''' </summary>
        Friend Shared Sub moveUp(ByRef DGV As DataGridView)
            Dim DGVList As BindingList(Of LstProfileItem) = CType(DGV.DataSource, BindingList(Of LstProfileItem))

            If Not DGVList Is Nothing AndAlso _
                        DGVList.Count > 0 AndAlso _
                        Not DGV.SelectedRows Is Nothing AndAlso _
                        DGV.SelectedRows.Count > 0 Then
                Dim selectedProfileListItem As LstProfileItem = CType(DGV.SelectedRows(0).DataBoundItem, LstProfileItem)
                Dim selectedProfileListItemInd As Integer = DGVList.IndexOf(selectedProfileListItem)

                If selectedProfileListItemInd > 0 Then
                    DGVList.RemoveAt(selectedProfileListItemInd)
                    DGVList.Insert(selectedProfileListItemInd - 1, selectedProfileListItem)

                    'um Daten im DGV einzubinden mit neuem Source
                    setDataSource(DGV, DGVList)
                    'Select neue Zeile an Stelle Add Index
                    DGV.Rows(selectedProfileListItemInd - 1).Selected = True
                End If
            End If
        End Sub
        ''' <summary>
        ''' Moves the selected row down by one place with RemoveAt and Insert. The last row cannot
        ''' move down.
        ''' </summary>
        Friend Shared Sub moveDown(ByRef DGV As DataGridView)
            Dim DGVList As BindingList(Of LstProfileItem) = CType(DGV.DataSource, BindingList(Of LstProfileItem))

            If Not DGVList Is Nothing AndAlso _
                        DGVList.Count > 0 AndAlso _
                        Not DGV.SelectedRows Is Nothing AndAlso _
                        DGV.SelectedRows.Count > 0 Then
                Dim selectedProfileListItem As LstProfileItem = CType(DGV.SelectedRows(0).DataBoundItem, LstProfileItem)
                Dim selectedProfileListItemInd As Integer = DGVList.IndexOf(selectedProfileListItem)

                If selectedProfileListItemInd < DGVList.Count - 1 Then
                    DGVList.RemoveAt(selectedProfileListItemInd)
                    DGVList.Insert(selectedProfileListItemInd + 1, selectedProfileListItem)

                    'um Daten im DGV einzubinden mit neuem Source
                    setDataSource(DGV, DGVList)
                    'Select neue Zeile an Stelle Add Index
                    DGV.Rows(selectedProfileListItemInd + 1).Selected = True
                End If
            End If
        End Sub
        ''' <summary>
        ''' Every list change in this class is followed by this rebind.
        ''' </summary>
        Friend Shared Sub setDataSource(ByRef DGV As DataGridView, ByRef Arr As BindingList(Of LstProfileItem))
            'VORSICHT OHNE OBEN stehendes bei AutoCAD NULL anfügen, so wird korrigiert ausgewählt!!
            DGV.DataSource = Nothing
            ' Resetting the source to Nothing just above forces the grid to bind again, even
            ' though the same list object is assigned once more.
            DGV.DataSource = Arr
            'Nötig unter AcadVersions damit Daten auch angezeigt werden
            DGV.Refresh()
            ' Refresh and Update force the grid to repaint now instead of waiting for the next
            ' paint message.
            DGV.Update()
        End Sub
        'Profiles prüen ob enthalten
        Friend Shared Function contains(ByVal ProfileName As String, _
                                        ByRef DGV As DataGridView) As Boolean
            ' Compares names without regard to case. Returns False when the grid has no data
            ' source or the list is empty.
            Dim RetVal As Boolean = False

            If Not DGV.DataSource Is Nothing Then
                Dim DGVList As BindingList(Of LstProfileItem) = CType(DGV.DataSource, BindingList(Of LstProfileItem))

                If DGVList.Count > 0 Then
                    For Each ProfileItem As LstProfileItem In DGVList
                        If ProfileItem.ProfileName.ToUpper = ProfileName.ToUpper Then
                            RetVal = True
                            Exit For
                        End If
                    Next
                End If
            End If

            contains = RetVal
        End Function
    End Class
#End Region

End Class
