' Moves the display settings of a TIN surface between the drawing's AECC COM objects and a flat
' set of ByRef values held by the caller, and can also store those values as user defaults.
' getCacheData fills the values from the selected surface, its named surface style, the drawing's
' label-style defaults and the first contour label style. saveCacheData writes the same values
' back, changing only properties that differ, and can start updateDgmAll when drawing-wide label
' settings changed. Every COM access first calls getAeccApp, which caches its result in the shared
' pAeccAppCOM after one attempt, and then uses the shared AeccDocCOM; checkAeccApp calls Init and
' then getAeccApp without error messages. Text sizes are passed in units 1000 times larger than
' the stored label heights.
Option Explicit On

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports AECC = Autodesk.AECC.Interop
Imports TORTERIO.TORTERIOTools

Partial Public Class HMapDGM

    '##########################################################
    '##### Klassenmember, DGM-handling Autodesk-COM-API   #####
    '##########################################################

    ''' <summary>
    ''' read DGM-attributes defined in Document-Settings
    ''' </summary>
    ''' <param name="ObjID">ObjectId of selected TIN-Surface</param>
    ''' <param name="pBoundaryShow">DGM-Style, Boundary show Flag</param>
    ''' <param name="pContourShow">DGM-Style, following contour params until end of procedure</param>
    ''' <param name="pFaceShow">DGM-Style, face line show flag</param>
    ''' <param name="pGridShow">DGM-Style, grid line show flag</param>
    ''' <param name="pSlopeShow">DGM-Style, slope arrow show flag</param>
    ''' <returns></returns>
    ''' <remarks>Flag or Value, Outcall-Error to use default on error cases.</remarks>
    Public Shared Function getCacheData(ByRef ObjID As ObjectId _
            , ByRef pBoundaryShow As Boolean _
            , ByRef pContourShow As Boolean _
            , ByRef pContourADist As Double _
            , ByRef pContourBDist As Double _
            , ByRef pContourSmooth As Boolean _
            , ByRef pFaceShow As Boolean _
            , ByRef pGridShow As Boolean _
            , ByRef pGridADist As Double _
            , ByRef pGridBDist As Double _
            , ByRef pSlopeShow As Boolean _
            , ByRef pSlopeArrowSize As Double _
            , ByRef pContourTextSize As Double _
            , ByRef pMinHeight As Double _
            , ByRef pContourBreaklineCalc As Boolean _
            , ByRef pContourLabelPrefix As String _
            , ByRef pContourLabelSuffix As String _
            , ByRef pContourDezPlaces As Integer) _
            As Boolean

        ' Returns True only when the surface and its style were both found and read, and False on
        ' every other path. The text size, label prefix, suffix and decimal places are assigned
        ' before the style lookup. So if the style is missing, those values are already
        ' overwritten while the style-based values stay as they were passed in.
        ' pContourBreaklineCalc is never assigned here, so the caller's value comes back
        ' unchanged.
        Dim pRetVal As Boolean

        pRetVal = False
        ' Both the ObjectId and the shared Initialized flag must hold; otherwise nothing is read
        ' and a message is sent through AcSendMessage.
        If ObjID.IsValid = True AndAlso Initialized = True Then
            Try
                ' Refreshes the shared pAeccAppCOM; after the first call this only returns the
                ' cached interface.
                pAeccAppCOM = getAeccApp()
                '### AECC.Document ###########################################
                Dim pAeccDoc As AECC.UiLand.IAeccDocument
                ' The document comes from the shared AeccDocCOM, so the handle below is resolved
                ' in whatever drawing that reference points to.
                pAeccDoc = AeccDocCOM
                '### Surfaces #################################################
                Dim x_tin As AECC.Land.AeccTinSurface = pAeccDoc.HandleToObject(Hex(ObjID.Handle.Value))
                If Not x_tin Is Nothing Then

                    Dim pDwgScale As Double = getAecDwgScale()

                    ' The stored default label height is scaled by 1000 for the caller, so 0.0025
                    ' becomes 2.5; saveCacheData divides by 1000 when writing back.
                    pContourTextSize = CType(pAeccDoc.Settings.DrawingSettings.LabelStyleDefaults.ComponentProperties.TextHeight, AECC.Land.IAeccPropertyDouble).Value * 1000
                    Dim pLabelStyleName As String = ""

                    ' Only the first contour label style and its first text component are read;
                    ' when there are none, pLabelStyleName keeps its initial value before the
                    ' three values below are derived from it.
                    If Not pAeccDoc.SurfaceLabelStyles Is Nothing AndAlso pAeccDoc.SurfaceLabelStyles.ContourLabelStyles.Count > 0 Then
                        Dim pLabel As Autodesk.AECC.Interop.Land.IAeccLabelStyle = pAeccDoc.SurfaceLabelStyles.ContourLabelStyles(0)
                        If pLabel.TextComponents.Count > 0 Then pLabelStyleName = CType(pLabel.TextComponents(0).Contents, AECC.Land.IAeccPropertyString).Value
                    End If
                    ' Prefix, suffix and decimal places are taken from the label content by the
                    ' TORTERIOString helpers, using the same "<", ">", "|P" and "|RN" markers that
                    ' saveCacheData writes into the label.
                    pContourLabelPrefix = TORTERIOString.TORTERIO_StringPart(pLabelStyleName, 0, "<")
                    pContourLabelSuffix = TORTERIOString.TORTERIO_StringPart(pLabelStyleName, -1, ">")

                    pContourDezPlaces = TORTERIOString.TORTERIO_StringPart2(pLabelStyleName, 0, "|P", "|RN", False)
                    '### Surface-Style ######################################
                    Dim x_st As AECC.Land.AeccSurfaceStyle = pAeccDoc.SurfaceStyles.Item(x_tin.StyleName)
                    If Not x_st Is Nothing Then
                        ' Visibility is read from the 3D display styles only, and for contours
                        ' only from the major contours; saveCacheData sets the 2D and minor flags
                        ' to match.
                        pBoundaryShow = x_st.BoundaryStyle.DisplayStyle3d.Visible
                        pContourShow = x_st.ContourStyle.MajorContourDisplayStyle3d.Visible
                        pContourADist = x_st.ContourStyle.MajorContourInterval
                        pContourBDist = x_st.ContourStyle.MinorContourInterval
                        pContourSmooth = x_st.ContourStyle.SmoothContours
                        pFaceShow = x_st.TriangleStyle.DisplayStyle3d.Visible
                        pGridShow = x_st.GridStyle.DisplayStyle3d.Visible
                        pGridADist = x_st.GridStyle.PrimaryGridInterval
                        pGridBDist = x_st.GridStyle.SecondaryGridInterval
                        pSlopeShow = x_st.SlopeArrowStyle.DisplayStyle3d.Visible
                        pSlopeArrowSize = x_st.SlopeArrowStyle.ArrowScale
                        ' The minimum height is the only value read from the surface definition
                        ' instead of the style.
                        pMinHeight = x_tin.DefinitionProperties.LowerElevation
                        '### check return values ###############################
                        'pContourBreaklineCalc --> Default

                        pRetVal = True
                    Else
                        TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Geländestil nicht zugreifbar, Abbruch", True, False, True)
                    End If
                Else
                    TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Gelände nicht zugreifbar, Abbruch", True, False, True)
                End If

            Catch ex As Exception
                ' Any COM failure inside the block ends here with False; the exception details are
                ' not reported.
                TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("in der aktuellen DWG kann auf 'Surfaces' nicht zugegriffen werden, Abbruch", True, False, True)
            Finally
            End Try
        Else
            TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("LandUI oder Geländeobjekt kann nicht initialisiert werden, Abbruch", True, False, True)
        End If

        Return pRetVal
    End Function

    ''' <summary>
    ''' save DGM-attributes back into DGM and settings (defaults for new DGM's)
    ''' </summary>
    ''' <param name="TrAct">current Transaction</param>
    ''' <param name="AcadDoc">actual AutoCAD Document</param>
    ''' <param name="ObjID">ObjectId of selected TIN-Surface</param>
    ''' <param name="pBoundaryShow">DGM-Style, Boundary show Flag</param>
    ''' <param name="pContourShow">DGM-Style, following contour params until end of procedure</param>
    ''' <param name="pFaceShow">DGM-Style, face line show flag</param>
    ''' <param name="pGridShow">DGM-Style, grid line show flag</param>
    ''' <param name="pSlopeShow">DGM-Style, slope arrow show flag</param>
    ''' <returns></returns>
    ''' <remarks>Flag or Value, Outcall-Error to use default on error cases.</remarks>
    Public Shared Function saveCacheData(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction _
            , ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document _
            , ByRef ObjID As ObjectId _
            , ByRef pBoundaryShow As Boolean _
            , ByRef pContourShow As Boolean _
            , ByRef pContourADist As Double _
            , ByRef pContourBDist As Double _
            , ByRef pContourSmooth As Boolean _
            , ByRef pFaceShow As Boolean _
            , ByRef pGridShow As Boolean _
            , ByRef pGridADist As Double _
            , ByRef pGridBDist As Double _
            , ByRef pSlopeShow As Boolean _
            , ByRef pSlopeArrowSize As Double _
            , ByRef pContourTextSize As Double _
            , ByRef pMinHeight As Double _
            , ByRef pContourBreaklineCalc As Boolean _
            , ByRef pContourLabelPrefix As String _
            , ByRef pContourLabelSuffix As String _
            , ByRef pContourDezPlaces As Integer) _
            As Boolean

        ' Returns True only when the surface and its style were found and all writes ran.
        ' Drawing-wide changes (default text height, contour label contents) are applied before
        ' the style is touched, so they remain even if the style lookup fails later. The ByRef
        ' values are only read, never assigned.
        Dim pRetVal As Boolean
        Dim pAeccDoc As AECC.UiLand.IAeccDocument

        pRetVal = False
        ' Uses the same guard as getCacheData, but failures here are logged through
        ' TORTERIOMessaging.MessageAdd with the method name instead of AcSendMessage.
        If ObjID.IsValid = True AndAlso Initialized = True Then
            Try
                pAeccAppCOM = getAeccApp()
                '### AECC.Document ###########################################
                pAeccDoc = AeccDocCOM
                '### Surfaces #################################################
                Dim x_tin As Autodesk.AECC.Interop.Land.AeccTinSurface = pAeccDoc.HandleToObject(Hex(ObjID.Handle.Value))
                If Not x_tin Is Nothing Then
                    ' Set when a drawing-wide setting changed that affects every surface; it
                    ' decides below whether all surfaces are recalculated.
                    Dim pTempUpdNotPossible As Boolean = False
                    '### set DGM-Draw-Settings ####################################
                    Dim pDrawMapScale As Double = pAeccDoc.Settings.DrawingSettings.UnitZoneSettings.DrawingScale
                    ' The comparison uses the caller's units: a stored 0.0025 matches
                    ' pContourTextSize 2.5 and nothing is written, while 3 writes 0.003.
                    If pAeccDoc.Settings.DrawingSettings.LabelStyleDefaults.ComponentProperties.TextHeight.Value * 1000 = pContourTextSize Then
                        'do nothing
                    Else
                        ' The new default height is written at once, before the user's answer
                        ' below and independent of it.
                        pAeccDoc.Settings.DrawingSettings.LabelStyleDefaults.ComponentProperties.TextHeight.Value = pContourTextSize / 1000
                        pTempUpdNotPossible = True
                    End If
                    'update Textgrößeneinstellungen vor TIN-Update für temporary Grafik (beschleunigt Grafikerzeugung)
                    'oder bei pTempUpdNotPossible = True für später nach Berechnung aller TIN's

                    'default Beschriftungseinstellung: Prefix<[DGM-Höhe(Um|P3|RN|AP|Sn|OF)]>Suffix
                    Dim pDgmLabel As String = pContourLabelPrefix & "<[DGM-Höhe(Um|P" & pContourDezPlaces.ToString & "|RN|AP|Sn|OF)]>" & pContourLabelSuffix

                    '### Label-Defaults  ##############################################
                    If pAeccDoc.SurfaceLabelStyles.ContourLabelStyles.Count > 0 Then

                        ' Every contour label style is scanned here, not only the first one that
                        ' getCacheData reads, and every matching text component in each style is
                        ' rewritten.
                        For i As Integer = 0 To pAeccDoc.SurfaceLabelStyles.ContourLabelStyles.Count - 1
                            Dim pActContourLabel As AECC.Land.IAeccLabelStyle = pAeccDoc.SurfaceLabelStyles.ContourLabelStyles(i)
                            'hier Annahme, mehrere Scheiben an Beschriftung des oder der ersten angehängt
                            If pActContourLabel.TextComponents.Count > 0 Then

                                For j As Integer = 0 To pActContourLabel.TextComponents.Count - 1
                                    Dim pActTextComp As AECC.Land.IAeccLabelStyleTextComponent = pActContourLabel.TextComponents(j)
                                    ' ToUpper makes the match ignore case; components without the
                                    ' marker text are left unchanged.
                                    If CType(pActTextComp.Contents, AECC.Land.IAeccPropertyString).Value.ToUpper.Contains("DGM-HÖHE") = True Then
                                        '### Label-Contents ################################################
                                        If CType(pActTextComp.Contents, AECC.Land.IAeccPropertyString).Value <> pDgmLabel _
                                                Then
                                            ' The content is replaced only when it differs. Only
                                            ' in that case is the full update flagged and the
                                            ' border gap reset to a third of the text height; for
                                            ' example, 2.5 gives 2.5 / 3 / 1000, about 0.000833.
                                            CType(pActTextComp.Contents, AECC.Land.IAeccPropertyString).Value = pDgmLabel
                                            pTempUpdNotPossible = True
                                            '### Textgap ###################################################
                                            If pActTextComp.BorderStyle Is Nothing = False Then CType(pActTextComp.BorderStyle.Gap, AECC.Land.IAeccPropertyDouble).Value = pContourTextSize / 3 / 1000
                                        End If
                                        '### contour label text size #######################################
                                        If CType(pActTextComp.Height, AECC.Land.IAeccPropertyDouble).Value <> pContourTextSize / 1000 Then
                                            ' The height is synced separately from the content
                                            ' check, so a size change alone does not set
                                            ' pTempUpdNotPossible inside this loop.
                                            CType(pActTextComp.Height, AECC.Land.IAeccPropertyDouble).Value = pContourTextSize / 1000
                                        End If
                                    End If
                                Next j
                            End If
                        Next i
                    End If

                    ' When either drawing-wide change happened, the user setting
                    ' HMapDGM_AskForCriticalUpdate decides whether to ask first. If the user
                    ' answers No, no recalculation runs, but the default height and label contents
                    ' written above stay changed.
                    If pTempUpdNotPossible = True Then

                        If My.Settings.HMapDGM_AskForCriticalUpdate = True Then
                            If MsgBox("Zeichnungsbezogene DGM-Einstellung, Update durchführen berechnet alle DGM's neu?" _
                                    , vbYesNo, "HMap-Frage") = MsgBoxResult.Yes Then
                                pAeccDoc.Settings.DrawingSettings.LabelStyleDefaults.ComponentProperties.TextHeight.Value = pContourTextSize / 1000
                                ' updateDgmAll calls Update on every surface in the document, not
                                ' only on the selected one.
                                updateDgmAll()
                            End If
                        Else
                            ' Without the question, the height write and the full recalculation
                            ' always run.
                            pAeccDoc.Settings.DrawingSettings.LabelStyleDefaults.ComponentProperties.TextHeight.Value = pContourTextSize / 1000
                            updateDgmAll()
                        End If

                        'wegen Kumulation pTempUpdNotPossible für nachfolgenden Einstellungen nicht nutzbar
                        pTempUpdNotPossible = False
                    End If
                    '### check if recent DGM-Properties are equal to settings ####
                    Dim x_st As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle = pAeccDoc.SurfaceStyles.Item(x_tin.StyleName)
                    ' Each style property below is written only when it differs from its current
                    ' value, so an unchanged style is not touched.
                    If Not x_st Is Nothing Then
                        '### set DGM-Style ###################################
                        'default setting == show (only then disable not needed functions)
                        '### Surface Boundary Style ##########################
                        If x_st.BoundaryStyle.DisplayStyle3d.Visible <> pBoundaryShow Then
                            ' Only the 3D flag is compared; the 2D flag is set with it so both
                            ' views follow the same value.
                            x_st.BoundaryStyle.DisplayStyle3d.Visible = pBoundaryShow
                            x_st.BoundaryStyle.DisplayStyle2d.Visible = pBoundaryShow
                        End If
                        '### Contour Style ###################################
                        If x_st.ContourStyle.MajorContourDisplayStyle3d.Visible <> pContourShow Then
                            ' Major and minor contours in both views are switched together, while
                            ' getCacheData reads back only the major 3D flag.
                            x_st.ContourStyle.MajorContourDisplayStyle3d.Visible = pContourShow
                            x_st.ContourStyle.MajorContourDisplayStyle2d.Visible = pContourShow
                            x_st.ContourStyle.MinorContourDisplayStyle3d.Visible = pContourShow
                            x_st.ContourStyle.MinorContourDisplayStyle2d.Visible = pContourShow
                        End If
                        If x_st.ContourStyle.MajorContourInterval <> pContourADist _
                                OrElse x_st.ContourStyle.MinorContourInterval <> pContourBDist _
                                Then
                            ' Both intervals are written whenever either one differs, with the
                            ' minor interval set before the major.
                            x_st.ContourStyle.MinorContourInterval = pContourBDist
                            x_st.ContourStyle.MajorContourInterval = pContourADist
                        End If
                        If x_st.ContourStyle.SmoothContours <> pContourSmooth Then x_st.ContourStyle.SmoothContours = pContourSmooth
                        '### Face Style ######################################
                        If x_st.TriangleStyle.DisplayStyle3d.Visible <> pFaceShow Then
                            x_st.TriangleStyle.DisplayStyle3d.Visible = pFaceShow
                            x_st.TriangleStyle.DisplayStyle2d.Visible = pFaceShow
                        End If
                        '### Grid Style ######################################
                        If x_st.GridStyle.DisplayStyle3d.Visible <> pGridShow Then
                            x_st.GridStyle.DisplayStyle3d.Visible = pGridShow
                            x_st.GridStyle.DisplayStyle2d.Visible = pGridShow
                        End If
                        ' Grid intervals are compared and written one by one, unlike the contour
                        ' intervals.
                        If x_st.GridStyle.PrimaryGridInterval <> pGridADist Then x_st.GridStyle.PrimaryGridInterval = pGridADist
                        If x_st.GridStyle.SecondaryGridInterval <> pGridBDist Then x_st.GridStyle.SecondaryGridInterval = pGridBDist
                        '### Slope Arrow Style ##############################
                        If x_st.SlopeArrowStyle.DisplayStyle3d.Visible <> pSlopeShow Then
                            x_st.SlopeArrowStyle.DisplayStyle3d.Visible = pSlopeShow
                            x_st.SlopeArrowStyle.DisplayStyle2d.Visible = pSlopeShow
                        End If
                        ' The arrow scale is passed through with no unit conversion, as in
                        ' getCacheData.
                        If x_st.SlopeArrowStyle.ArrowScale <> pSlopeArrowSize Then x_st.SlopeArrowStyle.ArrowScale = pSlopeArrowSize

                        ' A changed minimum height also turns on the exclusion of lower elevations
                        ' and rebuilds the surface definition; an unchanged height skips the
                        ' rebuild.
                        If pMinHeight <> x_tin.DefinitionProperties.LowerElevation Then
                            x_tin.DefinitionProperties.LowerElevation = pMinHeight
                            x_tin.DefinitionProperties.ExcludeElevationsLessThan = True
                            x_tin.Rebuild()
                        End If
                        ' Update runs on every path that reaches this point, even when no property
                        ' differed.
                        x_tin.Update()
                        pRetVal = True
                    End If
                Else
                    TORTERIOMessaging.MessageAdd("Gelände nicht zugreifbar", "TORTERIO.HMap.HMapDGM.saveCacheData")
                End If

            Catch ex As Exception
                ' The exception is logged with ex attached and the method returns False; changes
                ' written before the failure are not undone.
                TORTERIOMessaging.MessageAdd("In der aktuellen DWG kann auf 'Surfaces' nicht zugegriffen werden", "TORTERIO.HMap.HMapDGM.saveCacheData", ex)
            Finally
            End Try
        Else
            TORTERIOMessaging.MessageAdd("LandUI oder Geländeobjekt kann nicht initialisiert werden", "TORTERIO.HMap.HMapDGM.saveCacheData")
        End If

        Return pRetVal
    End Function

    ''' <summary>
    ''' only needed for saveCacheData, Update all DGM after settings-change
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function updateDgmAll() As Boolean
        ' Returns True only when every surface's Update completed. An exception stops the loop,
        ' leaves the surfaces already updated as they are, and returns False.
        Dim pRetVal As Boolean
        pRetVal = False
        Try
            pAeccAppCOM = getAeccApp()
            '### AECC.Document ###########################################
            Dim pAeccDoc As AECC.UiLand.IAeccDocument = AeccDocCOM
            For Each tin As AECC.Land.IAeccSurface In pAeccDoc.Surfaces
                tin.Update()
            Next
            pRetVal = True

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("LandUI oder Geländeobjekt kann nicht initialisiert werden", "TORTERIO.HMap.HMapDGM.updateDgmAll", ex)
        End Try
        Return pRetVal
    End Function

    ''' <summary>
    ''' save DGM-properties as default to the settings for new DGM's
    ''' </summary>
    ''' <param name="pBoundaryShow">DGM-Style, Boundary show Flag</param>
    ''' <param name="pContourShow">DGM-Style, following contour params until end of procedure</param>
    ''' <param name="pFaceShow">DGM-Style, face line show flag</param>
    ''' <param name="pGridShow">DGM-Style, grid line show flag</param>
    ''' <param name="pSlopeShow">DGM-Style, slope arrow show flag</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function savePropertiesAsDefaults(ByRef pBoundaryShow As Boolean _
            , ByRef pContourShow As Boolean _
            , ByRef pContourADist As Double _
            , ByRef pContourBDist As Double _
            , ByRef pContourSmooth As Boolean _
            , ByRef pFaceShow As Boolean _
            , ByRef pGridShow As Boolean _
            , ByRef pGridADist As Double _
            , ByRef pGridBDist As Double _
            , ByRef pSlopeShow As Boolean _
            , ByRef pSlopeArrowSize As Double _
            , ByRef pContourTextSize As Double _
            , ByRef pMinHeight As Double _
            , ByRef pContourBreaklineCalc As Boolean _
            , ByRef pContourLabelPrefix As String _
            , ByRef pContourLabelSuffix As String _
            , ByRef pContourDezPlaces As Integer) _
            As Boolean

        ' Writes the values into the application's user settings and saves them. pRetVal starts as
        ' True and only an exception turns it False; settings assigned before a failure stay in
        ' memory but may not be saved.
        Dim pRetVal As Boolean
        pRetVal = True

        Try
            My.Settings.HMapDGM_BoundaryShow = pBoundaryShow
            My.Settings.HMapDGM_ContourShow = pContourShow
            My.Settings.HMapDGM_ContourADist = pContourADist
            My.Settings.HMapDGM_ContourBDist = pContourBDist
            My.Settings.HMapDGM_ContourSmooth = pContourSmooth
            My.Settings.HMapDGM_FaceShow = pFaceShow
            My.Settings.HMapDGM_GridShow = pGridShow
            My.Settings.HMapDGM_GridADist = pGridADist
            My.Settings.HMapDGM_GridBDist = pGridBDist
            My.Settings.HMapDGM_SlopeShow = pSlopeShow
            My.Settings.HMapDGM_SlopeArrowSize = pSlopeArrowSize
            My.Settings.HMapDGM_ContourTextSize = pContourTextSize
            My.Settings.HMapDGM_ContourBreaklineCalc = pContourBreaklineCalc

            My.Settings.HMapDGM_ContourLabelPrefix = pContourLabelPrefix
            My.Settings.HMapDGM_ContourLabelSuffix = pContourLabelSuffix
            My.Settings.HMapDGM_ContourDezPlaces = pContourDezPlaces

            ' Save writes the user settings to storage; without it, the assignments above would
            ' last only for the running session.
            My.Settings.Save()
        Catch ex As Exception
            pRetVal = False
        End Try

        Return pRetVal
    End Function

    ''' <summary>
    ''' return COM Interface of Land Desktop with passed version
    ''' </summary>
    ''' <param name="SendErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks>pass Version to ensure equality of LD-version to linked LD-object-lib</remarks>
    Public Shared Function getAeccApp(Optional ByVal SendErrMsg As Boolean = True) _
            As AECC.UiLand.IAeccApplication
        ' The interface is requested only once for the shared class state. pInitializationDone is
        ' set in Finally even when the request throws, so later calls return the cached
        ' pAeccAppCOM, which stays Nothing after a failure, with no retry.
        If pInitializationDone = False Then
            Try
                ' Errors are reported only when SendErrMsg is True; checkAeccApp passes False so
                ' its check stays silent.
                Dim pObj As Object = pAcadAppCOM.GetInterfaceObject("AeccXUILand.AeccApplication.13.2")
                If pObj Is Nothing = False Then pAeccAppCOM = CType(pObj, AECC.UiLand.IAeccApplication)
            Catch ex As Exception
                pAeccAppCOM = Nothing
                If SendErrMsg = True Then
                    TORTERIOMessaging.MessageAdd("LandUI kann nicht initialisiert werden", "TORTERIO.HMapDGM.getAeccApp", ex)
                End If
            Finally
                pInitializationDone = True
            End Try
        End If
        ' Returns Nothing when the first request failed; callers such as checkAeccApp test the
        ' result for Nothing.
        Return pAeccAppCOM
    End Function

    ''' <summary>
    ''' Initialize HMapDGM
    ''' </summary>
    ''' <param name="AcadAppCOM">AutiCAD Application</param>
    ''' <returns></returns>
    ''' <remarks>have to be called before using HMapDGM</remarks>
    Public Shared Function checkAeccApp(ByRef AcadAppCOM As AcadApplication) As Boolean
        ' Returns True only when Init succeeds and getAeccApp yields an interface. Because all
        ' exceptions are swallowed and no message is sent, a failure shows only as False.
        Dim pRetVal As Boolean
        pRetVal = False
        Try
            If Init(AcadAppCOM) = True Then
                If getAeccApp(False) Is Nothing = False Then pRetVal = True
            End If
        Catch ex As Exception
        End Try
        Return pRetVal
    End Function

    Public Shared Function getAecDwgScale() As Double
        ' Returns the drawing scale from the AECC drawing settings; on error a message is logged
        ' and 0 is returned.
        Dim pRetVal As Double

        pRetVal = 0

        Try
            pAeccAppCOM = getAeccApp()
            '### AECC.Document ###########################################
            Dim pAeccDoc As AECC.UiLand.IAeccDocument = AeccDocCOM
            Dim pDrawScale As Double = pAeccDoc.Settings.DrawingSettings.UnitZoneSettings.DrawingScale

            ' AcadApp_VersionMain is compared as a string, so only exactly "17" takes the scaled
            ' branch; for example, a drawing scale of 0.5 gives 500 there and 0.5 otherwise.
            If TORTERIOAcadConn.TORTERIOAcConn.AcadApp_VersionMain = "17" Then
                pRetVal = pDrawScale * 1000
            Else
                'ab 2012
                pRetVal = pDrawScale
            End If

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler bei Abfrage des projektbezogenen Maßstabs", "TORTERIO.HMap.HMapDGM.getAecDwgScale", ex)
        End Try

        Return pRetVal
    End Function

End Class
