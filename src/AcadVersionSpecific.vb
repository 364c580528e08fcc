' Gives the rest of the program one flat set of entry points for Civil 3D drawing work, held in a
' module so callers need no instance. Most members pass their arguments straight to the matching
' HMapDGMV2 class: style handling, alignment, profile, profile view, sample line, section line and
' section view. The get/save pairs move each object kind's settings in and out through ByRef
' parameters, and the save variants run inside a transaction and document that the caller
' supplies. Only three members have logic of their own: a de-duplicating point collector, a TIN
' point loader, and CreateProfileFromPolyline. That last one runs a gated sequence: resolve the
' alignment, open a transaction, pick a polyline, pick a profile view, build PVIs from the
' vertices, commit, then list the result in the form's grid.
Imports TORTERIO.TORTERIOAcadConn.AcadKonstanten

Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn

Imports TORTERIO.HMap.HMapDGMV2
Imports TORTERIO.HMap.HMapDGMV2.ProfileStyleTools

Imports TORTERIO.HMap.HMapDGM


Imports AecBaseMgd
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports acApp = Autodesk.AutoCAD.ApplicationServices
Imports acCOM = Autodesk.AutoCAD.Interop
Imports acDb = Autodesk.AutoCAD.DatabaseServices
Imports acEd = Autodesk.AutoCAD.EditorInput
Imports acRt = Autodesk.AutoCAD.Runtime
Imports acGm = Autodesk.AutoCAD.Geometry

Imports cviCOM = Autodesk.AECC.Interop.Land

''' <summary>
''' Members of a VB module are shared and can be called without qualifying them by the module name,
''' so callers reach these wrappers as if they were global functions.
''' </summary>
Module AcadVersionSpecific

#Region "Konstanten fuer CommandAufruf"

    ''' <summary>
    ''' These are Public Const values, so their text is compiled into every caller that references
    ''' them; changing one here means the callers must be rebuilt to pick it up.
    ''' </summary>
    Public Const ProgID_AeccApp As String = "AeccXUILand.AeccApplication.13.2"
    Public Const CommandName_CreateContourLabels As String = "_AddContourLabeling"

    ''' <summary>
    ''' The three alignment labeling names come as a main/sub/geometry-point set; keep them together
    ''' if one is renamed so that callers comparing against them stay consistent.
    ''' </summary>
    Public Const AcObjNameAlignmentLablesMain As String = "AeccDbAlignmentStationLabeling"
    Public Const AcObjNameAlignmentLablesSub As String = "AeccDbAlignmentMinorStationLabeling"
    Public Const AcObjNameAlignmentLablesGeom As String = "AeccDbAlignmentGeomPointLabeling"

    Public Const AcObjNameAlignment As String = "AeccDbAlignment"

    ''' <summary>
    ''' The profile object name is kept separate from the alignment name, so code that tells the two
    ''' kinds apart depends on both strings being distinct.
    ''' </summary>
    Public Const AcObjNameProfile As String = "AeccDbVAlignment"

    Public Const AcObjNameProfileLabelsLine As String = "AeccDbVAlignmentLineLabeling" 'Linienbeschriftung
    Public Const AcObjNameProfileLabelsStation As String = "AeccDbVAlignmentPVILabeling"   'Stationsbeschriftung
    ''' <summary>
    ''' The profile view name goes with the two profile label names above; callers use the three
    ''' together when they work with profile graphics.
    ''' </summary>
    Public Const AcObjNameProfileView As String = "AeccDbGraphProfile"

    Public Const AcObjNameSampleLine As String = "AeccDbSampleLine"

    ''' <summary>
    ''' The section line and section view names sit next to the sample line name because the section
    ''' line wrappers below forward to HMapDGMV2.HMapSectionLine, while their styles are shared with
    ''' sample lines.
    ''' </summary>
    Public Const AcObjNameSectionLine As String = "AeccDbSection"
    Public Const AcObjNameSectionView As String = "AeccDbGraphCrossSection"

#End Region

    'Finished ======================================================================
    Public Function importCivilStyle(ByVal StyleType As CivilStyleTypeEnum) As Boolean

        ' Pure forwarder: whatever HMapStyleHandling.importCivilStyle returns is returned
        ' unchanged, with no extra checks on StyleType.
        Return HMapDGMV2.HMapStyleHandling.importCivilStyle(StyleType)

    End Function

    'Finished 140317
    Public Function getCivilStyleNames(ByRef AcadDocCOM As acCOM.IAcadDocument, ByVal StyleType As CivilStyleTypeEnum) As Collection

        ' Takes the COM document rather than the .NET Document and passes it on untouched; the
        ' returned Collection is exactly the one the callee builds, so an empty or Nothing result
        ' reaches the caller as is.
        Return HMapDGMV2.HMapStyleHandling.getCivilStyleNames(AcadDocCOM, StyleType)

    End Function



    'Finished TEST 13.06.2013 ===========================================================================================
    Public Function createAlignmentByPolyline(ByRef AcadDoc As acApp.Document,
                                              ByVal StyleName As String,
                                              ByVal LabelStyleName As String) As Object

        ' The result is typed Object, so the caller has to cast it to whatever alignment type
        ' HMapAlignment.createAlignmentByPolyline actually returns.
        Return HMapDGMV2.HMapAlignment.createAlignmentByPolyline(AcadDoc,
                                                                StyleName,
                                                                LabelStyleName)

    End Function

    'Finished TEST 13.06.2013 ===========================================================================================
    Public Sub addPointsForProfile(ByRef PntObjID As ObjectId,
                                   ByRef Pnt As acGm.Point3d,
                                   ByRef PntName As String,
                                   ByRef DestColl As Collection)

        ' Wraps one picked point with its id and name so it can be stored in a keyed Collection
        ' that is later passed to createProfiles as VermPnts.
        Dim VermPnt As HMapDGMV2.HMapAlignment.HMapVermPoint

        VermPnt = New HMapDGMV2.HMapAlignment.HMapVermPoint(PntObjID, Pnt, PntName)

        ' Duplicates are recognised only by VermPnt.Key: when a key is already present, the new
        ' point is dropped silently and the first entry is kept. Key lookups in a VB Collection
        ' ignore case, so keys differing only in case also count as duplicates.
        If Not VermPnt Is Nothing AndAlso
            Not DestColl.Contains(VermPnt.Key) Then

            ' The omitted Before/After arguments put the point at the end, so DestColl keeps the
            ' order in which distinct points were first added. PntObjID, Pnt and PntName are ByRef
            ' but are only read here.
            DestColl.Add(VermPnt, VermPnt.Key, , )

        End If

    End Sub

    'Finished TEST 16.06.2013 (update 16.01.2014) ===========================================================================================
    Public Function createProfiles(ByRef AcadDoc As acApp.Document,
                                   ByVal ProfileStyleName As String,
                                   ByRef VermPnts As Collection,
                                   ByVal BlNamesWithHOEHE As String) As Collection

        ' VermPnts is normally the collection built up by addPointsForProfile. The four arguments
        ' go on in the same order, and the callee's Collection is returned unchanged.
        Return HMapDGMV2.HMapProfile.createProfiles(AcadDoc,
                                      ProfileStyleName,
                                      VermPnts,
                                      BlNamesWithHOEHE)

    End Function

    'Finished TEST 16.06.2013 ===========================================================================================
    Public Function createProfileView(ByRef AcadDoc As acApp.Document,
                                      ByVal ProfileStyleName As String) As Object

        ' Forwards only the document and style name. The created view comes back as Object, so
        ' callers must cast it before using it.
        Return HMapDGMV2.HMapProfileView.createProfileView(AcadDoc,
                                                       ProfileStyleName)

    End Function

    'Finished TEST 16.06.2013 ===========================================================================================
    Public Function createSampleLinesByPolyline(ByRef AcadDoc As acApp.Document,
                                                ByVal ProfileStyleName As String) As Collection

        ' Like the other creators, this passes through the callee's Collection of created sample
        ' lines without filtering it.
        Return HMapDGMV2.HMapSampleLine.createSampleLinesByPolyline(AcadDoc,
                                                                ProfileStyleName)

    End Function

    'FINISHED 250415
    Public Function createSectionViews(ByRef AcadDoc As acApp.Document,
                                       ByVal SectionViewStyleName As String,
                                       ByVal SectionViewBandStyleSetName As String,
                                       ByVal SectionLabelStyleSetName As String) As Collection

        ' The view style, band style set and label style set are passed by name; the caller must
        ' supply names that HMapSectionView.createSectionViews can resolve, because nothing is
        ' validated here.
        Return HMapDGMV2.HMapSectionView.createSectionViews(AcadDoc,
                                                              SectionViewStyleName,
                                                              SectionViewBandStyleSetName,
                                                              SectionLabelStyleSetName)
    End Function

    ''' <summary>
    ''' No state is stored in the module; both accessors read and write the shared
    ''' HMapDGMV2.StylesAdded flag. Setting the property here therefore changes what every other
    ''' reader of that flag sees.
    ''' </summary>
    Public Property CivilStylesAdded As Boolean
        Get
            Return HMapDGMV2.StylesAdded
        End Get
        Set(ByVal Added As Boolean)

            HMapDGMV2.StylesAdded = Added

        End Set
    End Property

    'Finished 140103 ============================================================================
    Public Function getHMapObjCacheData_HMapAlignment(ByRef ObjID As ObjectId,
                                                      ByRef Name As String,
                                                      ByRef StationLabelDistMain As Double,
                                                      ByRef StationLabelDistSub As Double,
                                                      ByRef Station0 As Double,
                                                      ByRef StyleName As String,
                                                      ByRef StyleNameList As Collection,
                                                      ByRef LabelStyleName As String,
                                                      ByRef LabelStyleNameList As Collection) As Boolean

        ' Read side of the alignment settings pair: the Boolean result and whatever the callee
        ' writes into the ByRef arguments (name, station label distances, Station0, style names
        ' and their option lists) reach the caller unchanged.
        Return HMapDGMV2.HMapAlignment.getHMapObjCacheData(ObjID, Name, StationLabelDistMain, StationLabelDistSub, Station0, StyleName, StyleNameList, LabelStyleName, LabelStyleNameList)

    End Function

    'Finished 140103 ============================================================================
    Public Function saveHMapObjCacheData_HMapAlignment(ByRef TrAct As Transaction,
                                                          ByRef AcadDoc As Document,
                                                          ByRef ObjID As ObjectId,
                                                          ByRef Name As String,
                                                          ByRef StationLabelDistMain As Double,
                                                          ByRef StationLabelDistSub As Double,
                                                          ByRef Station0 As Double,
                                                          ByRef StyleName As String,
                                                          ByRef LabelStyleName As String) As Boolean

        ' Write side matching getHMapObjCacheData_HMapAlignment, minus the option lists. The
        ' caller's transaction and document are handed through, so the write happens inside
        ' whatever transaction the caller has open.
        Return HMapDGMV2.HMapAlignment.saveHMapObjCacheData(TrAct,
                                                              AcadDoc,
                                                              ObjID,
                                                              Name,
                                                              StationLabelDistMain,
                                                              StationLabelDistSub,
                                                              Station0,
                                                              StyleName,
                                                              LabelStyleName)
    End Function


    '----- Profile ----------------------------------------------------------------

    'Finished TEST 16.06.2013 ===========================================================================================
    Public Function getHMapObjCacheData_HMapProfile(ByRef ObjID As ObjectId,
                                                    ByRef Name As String,
                                                    ByRef StyleName As String,
                                                    ByRef StyleNameList As Collection) As Boolean

        ' Profile read side: only the name, the current style and the list of available style
        ' names are exchanged through the ByRef arguments.
        Return HMapDGMV2.HMapProfile.getHMapObjCacheData(ObjID,
                                                         Name,
                                                         StyleName,
                                                         StyleNameList)

    End Function

    'Finished TEST 16.06.2013 ===========================================================================================
    Public Function saveHMapObjCacheData_HMapProfile(ByRef TrAct As Transaction,
                                                          ByRef AcadDoc As Document,
                                                          ByRef ObjID As ObjectId,
                                                          ByRef Name As String,
                                                          ByRef StyleName As String) As Boolean

        ' Profile write side, run inside the caller's transaction; it takes the single chosen
        ' StyleName, not the list the read side returns.
        Return HMapDGMV2.HMapProfile.saveHMapObjCacheData(TrAct,
                                                              AcadDoc,
                                                              ObjID,
                                                              Name,
                                                              StyleName)
    End Function

    '----- ProfileView ---------------------------------------------------------------------

    'Finished TEST 16.06.2013 ===========================================================================================
    Public Function getHMapObjCacheData_HMapProfileView(ByRef ObjID As ObjectId,
                                                        ByRef Name As String,
                                                        ByRef ElevMin As Double,
                                                        ByRef ElevMax As Double,
                                                        ByRef VertScale As Double,
                                                        ByRef LeftAxisIntervalMain As Double,
                                                        ByRef LeftAxisIntervalSub As Double,
                                                        ByRef BottomAxisIntervalMain As Double,
                                                        ByRef BottomAxisIntervalSub As Double,
                                                        ByRef StyleName As String,
                                                        ByRef StyleNameList As Collection,
                                                        ByRef DataBandStyleName As String,
                                                        ByRef DataBandStyleNameList As Collection,
                                                        ByRef SectionBandStyleName As String,
                                                        ByRef SectionBandStyleNameList As Collection,
                                                        ByRef LeftToRight As Boolean) As Boolean

        ' The largest settings set: elevation range, vertical scale, left and bottom axis
        ' intervals (main and sub), three style/list pairs and the LeftToRight direction flag. All
        ' of them travel by reference in the same order the callee declares.
        Return HMapDGMV2.HMapProfileView.getHMapObjCacheData(ObjID,
                                                             Name,
                                                             ElevMin,
                                                             ElevMax,
                                                             VertScale,
                                                             LeftAxisIntervalMain,
                                                             LeftAxisIntervalSub,
                                                             BottomAxisIntervalMain,
                                                             BottomAxisIntervalSub,
                                                             StyleName,
                                                             StyleNameList,
                                                             DataBandStyleName,
                                                             DataBandStyleNameList,
                                                             SectionBandStyleName,
                                                             SectionBandStyleNameList,
                                                             LeftToRight)
    End Function

    'Finished TEST 16.06.2013 ===========================================================================================
    Public Function saveHMapObjCacheData_HMapProfileView(ByRef TrAct As Transaction,
                                                             ByRef AcadDoc As Document,
                                                             ByRef ObjID As ObjectId,
                                                             ByRef Name As String,
                                                             ByRef ElevMin As Double,
                                                             ByRef ElevMax As Double,
                                                             ByRef VertScale As Double,
                                                             ByRef LeftAxisIntervalMain As Double,
                                                             ByRef LeftAxisIntervalSub As Double,
                                                             ByRef BottomAxisIntervalMain As Double,
                                                             ByRef BottomAxisIntervalSub As Double,
                                                             ByRef StyleName As String,
                                                             ByRef DataBandStyleName As String,
                                                             ByRef SectionBandStyleName As String,
                                                             ByRef LeftToRight As Boolean) As Boolean

        ' Mirrors the read side, but with one chosen name per style kind instead of name plus
        ' list. The argument order has to stay identical to HMapProfileView.saveHMapObjCacheData,
        ' because every argument is positional.
        Return HMapDGMV2.HMapProfileView.saveHMapObjCacheData(TrAct,
                                                                 AcadDoc,
                                                                 ObjID,
                                                                 Name,
                                                                 ElevMin,
                                                                 ElevMax,
                                                                 VertScale,
                                                                 LeftAxisIntervalMain,
                                                                 LeftAxisIntervalSub,
                                                                 BottomAxisIntervalMain,
                                                                 BottomAxisIntervalSub,
                                                                 StyleName,
                                                                 DataBandStyleName,
                                                                 SectionBandStyleName,
                                                                 LeftToRight)
    End Function


    '----- SampleLine ---------------------------------------------------------------------

    'Finished TEST 16.06.2013 ===========================================================================================
    Public Function getHMapObjCacheData_HMapSampleLine(ByRef ObjID As ObjectId,
                                                       ByRef Name As String,
                                                       ByRef SampleLineStyleName As String,
                                                       ByRef SampleLineStyleNameList As Collection,
                                                       ByRef SampleLabelStyleName As String,
                                                       ByRef SampleLabelStyleNameList As Collection) As Boolean

        ' Sample line read side: two style/list pairs, one for the line style and one for the
        ' label style.
        Return HMapDGMV2.HMapSampleLine.getHMapObjCacheData(ObjID,
                                                             Name,
                                                             SampleLineStyleName,
                                                             SampleLineStyleNameList,
                                                             SampleLabelStyleName,
                                                             SampleLabelStyleNameList)
    End Function

    'Finished TEST 16.06.2013 ===========================================================================================
    Public Function saveHMapObjCacheData_HMapSampleLine(ByRef TrAct As Transaction,
                                                            ByRef AcadDoc As Document,
                                                            ByRef ObjID As ObjectId,
                                                            ByRef Name As String,
                                                            ByRef SampleLineStyleName As String,
                                                            ByRef SampleLabelStyleName As String) As Boolean

        ' Sample line write side; it stores the two chosen style names under the caller's
        ' transaction.
        Return HMapDGMV2.HMapSampleLine.saveHMapObjCacheData(TrAct,
                                                                 AcadDoc,
                                                                 ObjID,
                                                                 Name,
                                                                 SampleLineStyleName,
                                                                 SampleLabelStyleName)
    End Function

    '----- SectionLine ---------------------------------------------------------------------
    ' In case of .Net uses same StyleNames, Objects as SampleLine

    'Finished 140103 ============================================================================
    ' In case of .Net uses same StyleNames, Objects as SampleLine
    Public Function getHMapObjCacheData_HMapSectionLine(ByRef ObjID As ObjectId,
                                                        ByRef Name As String,
                                                        ByRef SectionLineStyleName As String,
                                                        ByRef SectionLineStyleNameList As Collection,
                                                        ByRef SectionLineLabelStyleName As String,
                                                        ByRef SectionLineLabelStyleNameList As Collection) As Boolean

        ' The section line read side has the same shape as the sample line read side, but it calls
        ' HMapSectionLine rather than HMapSampleLine.
        Return HMapDGMV2.HMapSectionLine.getHMapObjCacheData(ObjID,
                                                             Name,
                                                             SectionLineStyleName,
                                                             SectionLineStyleNameList,
                                                             SectionLineLabelStyleName,
                                                             SectionLineLabelStyleNameList)
    End Function

    'Finished 140103 ============================================================================
    ' In case of .Net uses same StyleNames, Objects as SampleLine
    Public Function saveHMapObjCacheData_HMapSectionLine(ByRef TrAct As Transaction,
                                                                ByRef AcadDoc As Document,
                                                                ByRef ObjID As ObjectId,
                                                                ByRef Name As String,
                                                                ByRef SectionLineStyleName As String,
                                                                ByRef SectionLineLabelStyleName As String) As Boolean

        ' The section line write side has the same parameter shape as
        ' saveHMapObjCacheData_HMapSampleLine, and it is routed to HMapSectionLine.
        Return HMapDGMV2.HMapSectionLine.saveHMapObjCacheData(TrAct,
                                                             AcadDoc,
                                                             ObjID,
                                                             Name,
                                                             SectionLineStyleName,
                                                             SectionLineLabelStyleName)
    End Function

    '----- SectionView ---------------------------------------------------------------------

    'Finished TEST 16.06.2013 ===========================================================================================
    Public Function getHMapObjCacheData_HMapSectionView(ByRef ObjID As ObjectId,
                                                        ByRef Name As String,
                                                        ByRef VertScale As Double,
                                                        ByRef LeftAxisIntervalMain As Double,
                                                        ByRef LeftAxisIntervalSub As Double,
                                                        ByRef BottomAxisIntervalMain As Double,
                                                        ByRef BottomAxisIntervalSub As Double,
                                                        ByRef StyleName As String,
                                                        ByRef StyleNameList As Collection) As Boolean

        ' Section view read side: unlike the profile view, it has no elevation range, band styles
        ' or direction flag, only the scale, axis intervals and one style/list pair.
        Return HMapDGMV2.HMapSectionView.getHMapObjCacheData(ObjID,
                                                             Name,
                                                             VertScale,
                                                             LeftAxisIntervalMain,
                                                             LeftAxisIntervalSub,
                                                             BottomAxisIntervalMain,
                                                             BottomAxisIntervalSub,
                                                             StyleName,
                                                             StyleNameList)
    End Function

    'Finished TEST 16.06.2013 ===========================================================================================
    Public Function saveHMapObjCacheData_HMapSectionView(ByRef TrAct As Transaction,
                                                             ByRef AcadDoc As Document,
                                                             ByRef ObjID As ObjectId,
                                                             ByRef Name As String,
                                                             ByRef VertScale As Double,
                                                             ByRef LeftAxisIntervalMain As Double,
                                                             ByRef LeftAxisIntervalSub As Double,
                                                             ByRef BottomAxisIntervalMain As Double,
                                                             ByRef BottomAxisIntervalSub As Double,
                                                             ByRef StyleName As String) As Boolean

        ' Section view write side; the values go in the same positional order as the read side,
        ' without the style list.
        Return HMapDGMV2.HMapSectionView.saveHMapObjCacheData(TrAct,
                                                                  AcadDoc,
                                                                  ObjID,
                                                                  Name,
                                                                  VertScale,
                                                                  LeftAxisIntervalMain,
                                                                  LeftAxisIntervalSub,
                                                                  BottomAxisIntervalMain,
                                                                  BottomAxisIntervalSub,
                                                                  StyleName)
    End Function

    '----------------------------------------------------------------------------------------------------------------

    Public Function getHandle_HMapAlignment(ByRef ObjID As ObjectId) As ObjectId

        ' Despite the name, the result is an ObjectId, and it comes straight from
        ' HMapAlignment.getAlignmentHandle for the given ObjID.
        Return HMapDGMV2.HMapAlignment.getAlignmentHandle(ObjID)

    End Function


    '**************************************************************************************************************
    '** DGM-Funktionen
    '**************************************************************************************************************

    'Finished TEST 16.06.2013 ============================================================================
    Public Function getHandle_HMapProfile(ByRef ObjID As ObjectId) As ObjectId


        ' Profile counterpart of getHandle_HMapAlignment; the ObjectId result comes unchanged from
        ' HMapProfile.getProfileHandle.
        Return HMapDGMV2.HMapProfile.getProfileHandle(ObjID)

    End Function


    'Finished TEST 10.01.2014 ===========================================================================================
    Public Function DGMAddPoints(ByRef AcadDoc As acApp.Document,
                                 ByRef DGM As Object,
                                 ByRef PntArr() As Double) As Boolean

        ' The result stays False unless both the add and the update below finish without throwing.
        DGMAddPoints = False

        ' The upper bound check demands at least three elements, one x, y, z triple: a 3-element
        ' array (upper bound 2) passes, a 2-element array (upper bound 1) is skipped. A length
        ' that is not a multiple of three is not rejected here.
        If Not DGM Is Nothing AndAlso
            Not PntArr Is Nothing AndAlso
            Not PntArr.GetUpperBound(0) < 2 Then

            Try
                'TinSurface
                Dim TS As cviCOM.IAeccTinSurface = DGM
                ' All points go in through a single call, and the surface is updated once
                ' afterwards rather than after each point.
                TS.AddPointMultiple(PntArr)
                TS.Update()

                ' True is set only after Update returns, so a failure in either call leaves the
                ' result False.
                DGMAddPoints = True

            Catch ex As System.Exception
                'Fehler beim Zufügen der Punkte in der Form aussteigen
                TORTERIOAcConn.AcSendMessage("DGM-Punktdatei konnte nicht hinzugefügt werden", True, False, True)

            End Try

        End If
    End Function

    'FINISHED TEST 26.01.2014
    Public Sub CreateProfileFromPolyline(ByRef AcadDoc As acApp.Document,
                                         ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument,
                                         ByRef ProfileCreateForm As F_ProfileCreate)

        ' Every stage below runs only while ContinueAction is still True. The method never returns
        ' early, so the Finally block at the end always gets to clean up the transaction.
        Dim ContinueAction As Boolean = True

        Dim AeccAlign As cviCOM.IAeccAlignment

        Dim ProfileView As Autodesk.Civil.DatabaseServices.ProfileView
        Dim profileName As String
        Dim NewPrf As Autodesk.AECC.Interop.Land.AeccProfile

        Dim Pnts As acGm.Point3dCollection

        Dim aeccSites As cviCOM.IAeccSites
        Dim aeccSurf As cviCOM.IAeccSurface

        'Try halb durch Transaction am Ende wieder verworfen
        Dim TrAct As acDb.Transaction = Nothing

        ' PolyCurve is read inside TrAct, so it must not be used after the transaction is
        ' disposed.
        Dim PolyCurve As acDb.Curve

        Try

            AeccAlign = Nothing


            PolyCurve = Nothing


            'Achse ========================================================================================================
            If ContinueAction Then
                ' The alignment is looked up by the text currently in the form's combo box. This
                ' happens before the transaction is opened, so an unknown name fails without
                ' starting one.
                AeccAlign = HMapDGMV2.HMapAlignment.getAlignmentByName(AeccDoc,
                                                                       ProfileCreateForm.COMB_AlignmentSelect.Text)

                ContinueAction = Not AeccAlign Is Nothing
                If Not ContinueAction Then
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Achs-/Alignmentbestimmung",
                                                     "TORTERIO.HMap.F_ProfileCreate.CMD_AlignmentsParallelSelect_Click",
                                                     Nothing,
                                                     CType(255, TORTERIOTools.TORTERIOMessaging.MsgTypes),
                                                     False,
                                                     Nothing)
                End If
            End If

            'StartTransaction =============================================================================================
            If ContinueAction Then
                ' One transaction spans the polyline pick, the profile view pick and the final
                ' commit, so everything read or changed in the drawing shares it.
                TrAct = AcadDoc.TransactionManager.StartTransaction()

                ContinueAction = Not TrAct Is Nothing

            End If

            'Polyline =====================================================================================================
            If ContinueAction Then
                ' The form is hidden so the user can pick objects in the drawing; the inner
                ' Finally makes it visible again.
                ProfileCreateForm.Visible = False
                ProfileCreateForm.Hide()

                Try
                    ' Only objects matching the "*POLY*" geometry filter are offered, opened for
                    ' read. TryCast turns any result that is not a Curve into Nothing, which is
                    ' then treated the same as no pick.
                    PolyCurve = TryCast(TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.selectSingle_byGeomName(TrAct, AcadDoc, "Polyline fuer Laengenschnitt/Gradiente waehlen: ", "*POLY*", acDb.OpenMode.ForRead, True), acDb.Curve)

                    If Not PolyCurve Is Nothing Then
                        ContinueAction = True
                    Else
                        ContinueAction = False
                    End If

                Catch ex As System.Exception
                    ' Any exception thrown during selection is handled like an empty pick: the
                    ' stage fails and the message below is reported.
                    ContinueAction = False
                Finally
                    ' This runs on success, failure and exception alike, so the form always
                    ' reappears, and the failure message is added once for either kind of failure.
                    ProfileCreateForm.Visible = True
                    If Not ContinueAction Then
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Auswahl Polyline fuer Laengenschnitt/Profil (kein Element gewwaehlt)",
                                                         "TORTERIO.HMap.F_ProfileCreate.CMD_AlignmentsParallelSelect_Click",
                                                         Nothing,
                                                         CType(255, TORTERIOTools.TORTERIOMessaging.MsgTypes),
                                                         False,
                                                         Nothing)
                    End If

                End Try
            End If


            'Profil ========================================================================================================
            ProfileView = Nothing
            If ContinueAction Then
                ' Uses the same transaction as the polyline pick. If the result is not a
                ' ProfileView, TryCast returns Nothing and the rest of the stage is skipped
                ' without any message.
                ProfileView = TryCast(HMapDGMV2.HMapProfileView.selectProfileView(AcadDoc, TrAct, "Höhenplan wählen: "), Autodesk.Civil.DatabaseServices.ProfileView)
                If Not ProfileView Is Nothing Then
                    'Existierende FlächeDGM ermitteln
                    aeccSites = AeccDoc.Sites
                    ' aeccSurf is passed as Nothing to getProfileName, so the generated name is
                    ' based on the sites and the alignment.
                    aeccSurf = Nothing

                    profileName = HMapDGMV2.HMapProfile.getProfileName(aeccSites,
                                                                       AeccAlign,
                                                                       aeccSurf,
                                                                       True)

                    ' The new profile is added to the chosen alignment's profile collection, using
                    ' the generated name and the style named "Standard".
                    NewPrf = AeccAlign.Profiles.Add(profileName,
                                                    CType(2, cviCOM.AeccProfileType),
                                                    "Standard")

                    'Punkte der PolyLine des AutoCADs sowie Einfügen
                    Pnts = New acGm.Point3dCollection
                    ' For a polyline the stretch points are its vertices, and they are collected
                    ' in vertex order; each one becomes a PVI candidate.
                    PolyCurve.GetStretchPoints(Pnts)

                    If Not IsNothing(Pnts) Then
                        ' With no points, no commit happens and nothing is added to the grid; the
                        ' Finally block then disposes the transaction.
                        If Pnts.Count > 0 Then
                            For Each actPoint3d As Point3d In Pnts

                                ' Sta and Elev are reset to zero for each vertex because they
                                ' serve as outputs of the lookup below.
                                Dim Sta As Double = 0
                                Dim Elev As Double = 0
                                ' Converts the vertex's drawing X/Y into the view's station and
                                ' elevation; Z is ignored.
                                ProfileView.FindStationAndElevationAtXY(actPoint3d.X,
                                                                        actPoint3d.Y,
                                                                        Sta,
                                                                        Elev)

                                ' A result of exactly (0, 0) is taken to mean no usable position
                                ' and is skipped. A vertex that really lies at station 0,
                                ' elevation 0 is skipped too, but station 12.5 with elevation 0 is
                                ' kept because only one value has to be nonzero.
                                If Sta <> 0 OrElse
                                    Elev <> 0 Then
                                    Try

                                        ' Each PVI is added on its own, so one failing vertex is
                                        ' reported to debug output while the loop moves on to the
                                        ' next vertex.
                                        NewPrf.PVIs.Add(Sta, Elev, CType(1, cviCOM.AeccProfilePVICurveType))

                                    Catch Ex As System.Exception

                                        System.Diagnostics.Debug.Print(Sta.ToString & "..." & Elev.ToString)

                                    End Try
                                Else
                                    ' Skipped vertices write an empty line to the debug output.
                                    System.Diagnostics.Debug.Print("")
                                End If
                            Next

                            ' This is the only Commit. It runs as soon as at least one stretch
                            ' point was read, even if every vertex was skipped or every PVI
                            ' add failed; the committed profile then becomes a row of the form's
                            ' grid. On every other path the Finally block disposes the
                            ' transaction without committing, which aborts its changes.
                            TrAct.Commit()
                            ' This runs after the commit. If building the grid row throws, the
                            ' profile stays committed while the outer Catch still reports an
                            ' error.
                            F_ProfileCreate.LstProfileItem.addToDatagrid(New F_ProfileCreate.LstProfileItem(NewPrf), ProfileCreateForm.DGV_Profiles)
                        End If
                    End If
                End If
            End If

        Catch ex As System.Exception
            ' Covers any exception not handled by an inner Try. The user sees a message, and
            ' unless the commit already ran, the Finally block discards the transaction's changes.
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Profilerstellung aus Punkten",
                                             "TORTERIO.HMap.F_ProfileCreate.CMD_AlignmentsParallelSelect_Click",
                                             Nothing,
                                             CType(255, TORTERIOTools.TORTERIOMessaging.MsgTypes),
                                             False,
                                             Nothing)

        Finally

            ' Runs on every path, including a failed alignment lookup where TrAct is still
            ' Nothing; the reference is cleared after disposing.
            If Not TrAct Is Nothing Then
                TrAct.Dispose()
                TrAct = Nothing
            End If

        End Try


    End Sub

    'Finished 140109
    Public Function selectProfileView(ByRef AcadDoc As acApp.Document,
                                      ByRef TrAct As Transaction,
                                      ByVal MsgText As String) As Object

        ' Forwards the caller's open transaction to the selection; the result is typed Object, so
        ' callers cast it the way CreateProfileFromPolyline does with its own direct call.
        Return HMapDGMV2.HMapProfileView.selectProfileView(AcadDoc,
                                                           TrAct,
                                                           MsgText)

    End Function


End Module
