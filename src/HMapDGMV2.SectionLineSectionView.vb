' Reads and writes the name, style and label style of a Civil 3D section on a sample line, and
' creates section views for sample lines the user picks. The read and save functions look the
' section up by its handle, and pass values through ByRef parameters: current names and lists of
' available style names go out, edited names come back in. createSectionViews asks for a sample
' line and an insertion point in a loop and hands each pair to createSectionView.
' createSectionView first resolves or creates the view style, band style set and label style set,
' then adds the view under a numbered name from getSectionViewNameNext. It then adds one data band
' per sampled surface and replaces the section labels.
Imports Autodesk.Aec.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DynamicBlocks
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land

Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Interop.Common

Imports System
Imports System.Windows.Forms

Imports System.Runtime.InteropServices

Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools

Partial Public Class HMapDGMV2
#Region "SectionLine/Querprofilplan/HMapObjects"

    Partial Public Class HMapSectionLine
#Region "SectionLine-HMapObjCache (HMapObj)"

        ''' <summary>
        ''' HMAP-ObjCacheDaten einlesen
        ''' </summary>
        ''' <param name="ObjID"></param>
        ''' <param name="Name"></param>
        ''' <param name="SectionLineStyleName"></param>
        ''' <param name="SectionLineStyleNameList"></param>
        ''' <param name="SectionLineLabelStyleName"></param>
        ''' <param name="SectionLineLabelStyleNameList"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function getHMapObjCacheData(ByRef ObjID As ObjectId, _
                                                    ByRef Name As String, _
                                                    ByRef SectionLineStyleName As String, _
                                                    ByRef SectionLineStyleNameList As Collection, _
                                                    ByRef SectionLineLabelStyleName As String, _
                                                    ByRef SectionLineLabelStyleNameList As Collection _
                                                    ) As Boolean
            ' Never changed, so every call reports success; callers must not rely on the result to
            ' learn whether reading worked.
            Dim ret As Boolean = True

            Try
                ' The COM document is fetched from the active document, not from ObjID's database,
                ' so ObjID has to belong to the drawing that is active.
                Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = HMapDGM.getAeccApp(True).ActiveDocument

                ' The handle is turned into the hex string that HandleToObject expects. If the
                ' object is not a section, the result is Nothing and the Else branch only logs a
                ' warning, so every ByRef output keeps the value the caller passed in.
                Dim SectionLine As IAeccSection = _
                    AeccDoc.HandleToObject(Hex(ObjID.Handle.Value))

                'Das eigentliche Objekt-Einlesen
                If Not SectionLine Is Nothing Then

                    'Objektname
                    Name = SectionLine.Name 'Querprofilplanname

                    'Objektstil_Name
                    SectionLineStyleName = SectionLine.StyleName

                    'Liste der in der Zeichnung verfügbaren Objektstile 
                    '(basierend auf dem Objekt wären nur die möglichen Objektstile auskollektierbar...) 
                    SectionLineStyleNameList = New Collection
                    ' Each style name is added as its own key, and Collection keys must be unique.
                    ' A repeated name would raise, and the outer Catch would then leave the label
                    ' outputs unfilled.
                    For Each SectionLineStyle As IAeccSectionStyle In AeccDoc.SectionStyles
                        SectionLineStyleNameList.Add(SectionLineStyle.Name, SectionLineStyle.Name)
                    Next

                    'Objektlabel_Name
                    SectionLineLabelStyleName = ""
                    ' The label style is read only from the first section view of the parent
                    ' sample line. With no views, SectionLineLabelStyleName stays "".
                    If CType(CType(SectionLine.Parent, IAeccSampleLine).SectionViews, IAeccSectionViews).Count > 0 Then
                        Try
                            Dim AeccSectionView As IAeccSectionView = CType(CType(SectionLine.Parent, IAeccSampleLine).SectionViews, IAeccSectionViews).Item(0)

                            Dim SectionLineLabelGroups As IAeccSectionLabelGroups = Nothing
                            ' Failures here are swallowed so that a missing label group still lets
                            ' the label style list below be filled; the label name then stays "".
                            Try
                                SectionLineLabelGroups = SectionLine.LabelGroups(AeccSectionView)
                                If Not SectionLineLabelGroups Is Nothing Then
                                    If SectionLineLabelGroups.Count > 0 Then
                                        SectionLineLabelStyleName = SectionLineLabelGroups.Item(0).LabelStyle.Name

                                        If SectionLineLabelGroups.Count > 1 Then
                                            Debug.Print("SectionLine hat mehr als eine LabelGroup")
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                    End If

                    'Liste der in der Zeichnung verfügbaren Objektlabelstile
                    '(basierend auf dem Objekt wären nur die möglichen Objektlabelstile auskollektierbar...)
                    SectionLineLabelStyleNameList = New Collection
                    ' Only major offset label styles are listed, and they are added without keys,
                    ' so repeated names are allowed here, unlike in the style list above.
                    For LabelStyleCNT As Integer = 0 To AeccDoc.SectionLabelStyles.MajorOffsetLabelStyles.Count - 1
                        SectionLineLabelStyleNameList.Add(AeccDoc.SectionLabelStyles.MajorOffsetLabelStyles(LabelStyleCNT).Name)
                    Next

                Else
                    ' This branch adds a Warnung-type message, while the outer Catch below calls
                    ' MessageAdd with only the exception.
                    TORTERIOMessaging.MessageAdd("Fehler bei Einlesen der SectionLine/Querprofillinien-Eigenschaften (Main)", _
                                             "TORTERIO.HMap.HMapDGMV2.HMapSectionLine.getHMapObjCacheData", _
                                             Nothing, TORTERIOMessaging.MsgTypes.Warnung)
                End If
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Einlesen der SectionLine/Querprofillinien-Eigenschaften", _
                                         "TORTERIO.HMap.HMapDGMV2.HMapSectionLine.getHMapObjCacheData", _
                                         ex)
            End Try

            ' This is always True; failures are reported only through TORTERIOMessaging.
            Return ret
        End Function

        ''' <summary>
        ''' HMAP-ObjCacheDaten zurückschreiben
        ''' </summary>
        ''' <param name="TrAct"></param>
        ''' <param name="AcadDoc"></param>
        ''' <param name="ObjID"></param>
        ''' <param name="Name"></param>
        ''' <param name="SectionLineStyleName"></param>
        ''' <param name="SectionLineLabelStyleName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function saveHMapObjCacheData(ByRef TrAct As Transaction, _
                                                    ByRef AcadDoc As Document, _
                                                    ByRef ObjID As ObjectId, _
                                                    ByRef Name As String, _
                                                    ByRef SectionLineStyleName As String, _
                                                    ByRef SectionLineLabelStyleName As String _
                                                    ) As Boolean
            Dim ret As Boolean = True

            Try
                Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = HMapDGM.getAeccApp(True).ActiveDocument

                Dim SectionLine As IAeccSection = _
                    AeccDoc.HandleToObject(Hex(ObjID.Handle.Value))

                'Das eigentliche Objekt-Schreiben
                If Not SectionLine Is Nothing Then
                    ' Collects whether any property was written, so that Update is skipped when
                    ' the cached values equal the drawing's values.
                    Dim UpdateObj As Boolean = False

                    'Objektname
                    If SectionLine.Name <> Name Then
                        SectionLine.Name = Name
                        UpdateObj = True
                    End If

                    'Objektstil_Name
                    If SectionLine.StyleName <> SectionLineStyleName Then
                        ' The style is looked up by name with creation enabled, so a name missing
                        ' from the drawing leads to an attempt to create that style rather than to
                        ' an error.
                        SectionLine.Style = getStyle(AeccDoc, SectionLineStyleName, True)
                        UpdateObj = True
                    End If

                    'Objektlabel_Name
                    For SectionViewCnt As Integer = 0 To CType(CType(SectionLine.Parent, IAeccSampleLine).SectionViews, IAeccSectionViews).Count - 1
                        ' Unlike the read side, which looks only at the first view, every section
                        ' view of the parent sample line is updated, so one label style name
                        ' applies to the section in all of its views.
                        Dim AeccSectionView As IAeccSectionView = CType(CType(SectionLine.Parent, IAeccSampleLine).SectionViews, IAeccSectionViews).Item(SectionViewCnt)

                        Dim SectionLineLabelGroups As IAeccSectionLabelGroups = SectionLine.LabelGroups(AeccSectionView)
                        If Not SectionLineLabelGroups Is Nothing Then
                            If SectionLineLabelGroups.Count > 0 Then
                                ' Only the first label group per view is compared and restyled;
                                ' any further groups keep their style and only cause a debug
                                ' print.
                                If SectionLineLabelStyleName <> SectionLineLabelGroups.Item(0).LabelStyle.Name Then
                                    ' The new style is fetched by name from the major offset label
                                    ' styles, the same collection that getHMapObjCacheData lists
                                    ' for the user.
                                    Dim NewAeccLabelStyle As Autodesk.AECC.Interop.Land.IAeccLabelStyle = AeccDoc.SectionLabelStyles.MajorOffsetLabelStyles(SectionLineLabelStyleName)
                                    SectionLineLabelGroups.Item(0).LabelStyle = NewAeccLabelStyle
                                    UpdateObj = True
                                End If

                                If SectionLineLabelGroups.Count > 1 Then
                                    Debug.Print("SectionLine hat mehr als eine LabelGroup (2)")
                                End If
                            End If
                        End If
                    Next

                    ' Update runs only when the name, the style or a label style changed.
                    If UpdateObj Then
                        SectionLine.Update()
                    End If
                Else
                    TORTERIOMessaging.MessageAdd("Fehler bei Sichern der SectionLine/Querprofillinien-Eigenschaften", _
                                             "TORTERIO.HMap.HMapDGMV2.HMapSectionLine.saveHMapObjCacheData", _
                                             Nothing)
                End If
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Sichern der SectionLine/Querprofillinien-Eigenschaften", _
                                         "TORTERIO.HMap.HMapDGMV2.HMapSectionLine.saveHMapObjCacheData", _
                                         ex)
            End Try

            ' This is always True; failures are reported only through TORTERIOMessaging.
            Return ret
        End Function
#End Region 'SectionLine-HMapObjCache (HMapObj)
    End Class 'HMapSectionLine

    Partial Public Class HMapSectionView
        ''' <summary>
        ''' Returns the new section view, or Nothing if any style step, the Add call or a later step
        ''' failed. The caller uses Nothing to stop its picking loop.
        ''' </summary>
        Private Shared Function createSectionView(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, _
                                                   ByRef SampleLine As IAeccSampleLine, _
                                                   ByVal SectionViewName As String, _
                                                   ByRef Pnt As Point3d, _
                                                   ByRef StyleName As String, _
                                                   ByRef BandStyleSetName As String, _
                                                   ByRef LabelStyleSetName As String, _
                                                   ByVal createStylesIfMissing As Boolean _
                                                   ) As IAeccSectionView
            ' ret is set only at the end and only when retB is still True, so a view that failed
            ' part way is never returned.
            Dim ret As IAeccSectionView = Nothing
            ' Gates each step: once a style lookup fails, every later step is skipped and the
            ' failure has already been logged.
            Dim retB As Boolean = True
            Dim retAeccSectionView As IAeccSectionView = Nothing

            Try
                Dim SectionViewStyle As IAeccSectionViewStyle = Nothing
                Dim SectionViewBandStyleSet As IAeccSectionViewBandStyleSet = Nothing
                Dim SectionViewLabelStyleSet As IAeccSectionLabelStyleSet = Nothing

                'Stilparam1 auswerten+einstellen
                If retB Then
                    ' Only the view style honours createStylesIfMissing; the band and label style
                    ' sets below are always created if missing.
                    SectionViewStyle = getStyle(AeccDoc, StyleName, createStylesIfMissing)
                    If SectionViewStyle Is Nothing Then
                        TORTERIOMessaging.MessageAdd("Querprofilplanstil/SectionViewStyle nicht einstellbar ('" & StyleName & "')", _
                                                 "TORTERIO.HMap.HMapDGMV2.HMapSectionView.createSectionViews", _
                                                 Nothing, TORTERIOMessaging.MsgTypes.Fehler)
                        retB = False
                    End If
                End If

                'Stilparam2 auswerten+einstellen
                If retB Then
                    ' Uses the drawing's section view band style sets; a Nothing result stops
                    ' creation before any view is added.
                    SectionViewBandStyleSet = getBandStyleSet(AeccDoc, BandStyleSetName, True)
                    If SectionViewBandStyleSet Is Nothing Then
                        TORTERIOMessaging.MessageAdd("Querprofilplan-Bandstil/SectionViewBandStyle nicht einstellbar ('" & BandStyleSetName & "')", _
                                                 "TORTERIO.HMap.HMapDGMV2.HMapSectionView.createSectionViews", _
                                                 Nothing, TORTERIOMessaging.MsgTypes.Fehler)
                        retB = False
                    End If
                End If

                'Stilparam3 auswerten+einstellen
                If retB Then
                    ' The label style set is only resolved here; it is applied per section after
                    ' the view and its bands exist.
                    SectionViewLabelStyleSet = getLabelStyleSet(AeccDoc, LabelStyleSetName, True)
                    If SectionViewLabelStyleSet Is Nothing Then
                        TORTERIOMessaging.MessageAdd("Querprofil-Beschriftungsstilsatz/SectionViewLabelStyleSet nicht einstellbar ('" & LabelStyleSetName & "')", _
                                                 "TORTERIO.HMap.HMapDGMV2.HMapSectionView.createSectionViews", _
                                                 Nothing, TORTERIOMessaging.MsgTypes.Fehler)
                        retB = False
                    End If
                End If

                'Ausführen
                If retB Then
                    ' SectionViewName normally ends with AutoNumberSuffix, so the next free number
                    ' is filled in; any other name is used as given.
                    Dim nextSectionViewName As String = getSectionViewNameNext(AeccDoc.Sites, SectionViewName)

                    ' The view is placed at the picked X and Y with Z forced to 0, on the layer
                    ' named in the application settings, with the resolved style and band set.
                    retAeccSectionView = SampleLine.SectionViews.Add(nextSectionViewName, My.Settings.HMapDGMV2_SectionViewLayerName, New Double() {Pnt.X, Pnt.Y, 0}, SectionViewStyle, SectionViewBandStyleSet)

                    ' A Nothing result from Add stops the band and label steps and makes the
                    ' function return Nothing.
                    retB = Not retAeccSectionView Is Nothing
                End If

                If retB Then
                    ' Band wiring needs both a band to copy and at least one section; otherwise
                    ' the view keeps its bands as they came from the band style set.
                    If retAeccSectionView.BandSet.Count > 0 AndAlso _
                        CType(retAeccSectionView.Parent, IAeccSampleLine).Sections.Count > 0 _
                            Then
                        Dim DataBand_SetLocation As Integer = -1
                        Dim BandSetItem As IAeccSectionViewBandSetItem = Nothing
                        ' Finds the first band whose style object name ends in "DataBands" (Like
                        ' with a leading *). Its index marks where further data bands are
                        ' inserted.
                        For BSCNT As Integer = 0 To retAeccSectionView.BandSet.Count - 1
                            Dim BandSetItem2 As IAeccSectionViewBandSetItem = retAeccSectionView.BandSet.Item(BSCNT)
                            ' The first data band shows section 0, and section 0 is renamed after
                            ' the first sampled surface of the sample line group, so sections and
                            ' surfaces are paired by index.
                            If CType(BandSetItem2.BandStyle, IAeccBandStyle).ObjectName Like "*DataBands" Then
                                DataBand_SetLocation = BSCNT
                                BandSetItem = BandSetItem2

                                'Den Punkt platzieren (alle sections 1. positionieren)
                                BandSetItem.Section1 = _
                                    CType(retAeccSectionView.Parent, IAeccSampleLine).Sections.Item(0)

                                'Den Namen entsprechend festlegen
                                CType(CType(retAeccSectionView.Parent, IAeccSampleLine).Sections.Item(0), IAeccSection).Name = _
                                    CType(CType(CType(CType(CType(CType(CType(retAeccSectionView.Parent, IAeccSampleLine). _
                                        Sections.Item(0), IAeccSection).Parent, IAeccSampleLine).Parent, IAeccSampleLineGroup).SampledSurfaces, IAeccSampledSurfaces).Item(0), IAeccSampledSurface).Surface, IAeccSurface).Name

                                ' Only the first matching data band is used; later data bands in
                                ' the set are left as they are.
                                Exit For
                            End If
                        Next

                        ' Further bands are added only when a data band was found and the sample
                        ' line has more than one section.
                        If Not BandSetItem Is Nothing AndAlso _
                            CType(retAeccSectionView.Parent, IAeccSampleLine).Sections.Count > 1 Then
                            ' Starts at 1 because section 0 is already bound to the existing data
                            ' band.
                            For SectionCnt As Integer = 1 To CType(retAeccSectionView.Parent, IAeccSampleLine).Sections.Count - 1
                                Dim Section As AeccSection = CType(retAeccSectionView.Parent, IAeccSampleLine).Sections.Item(SectionCnt)
                                ' A section gets a band only if the group has a sampled surface at
                                ' the same index. For example, with 3 sections and 2 sampled
                                ' surfaces, section 1 gets a band and is renamed, and section 2
                                ' gets neither.
                                If CType(CType(CType(Section.Parent, IAeccSampleLine).Parent, IAeccSampleLineGroup).SampledSurfaces, IAeccSampledSurfaces).Count > SectionCnt Then
                                    ' Each new band copies the found data band's style, shows the
                                    ' section as both of its sections, and goes right after the
                                    ' previous data band. Incrementing DataBand_SetLocation keeps
                                    ' the bands in section order.
                                    Dim BandSetItemInserted As IAeccSectionViewBandSetItem = _
                                        retAeccSectionView.BandSet.Insert(DataBand_SetLocation + 1, _
                                                                          BandSetItem.BandStyle, _
                                                                          Section, _
                                                                          Section)
                                    ' A gap of 0 stacks the added band directly against the one
                                    ' before it.
                                    BandSetItemInserted.Gap = 0
                                    DataBand_SetLocation += 1

                                    'Den Namen entsprechend festlegen
                                    Section.Name = _
                                        CType(CType(CType(CType(CType(Section.Parent, IAeccSampleLine).Parent, IAeccSampleLineGroup).SampledSurfaces, IAeccSampledSurfaces).Item(SectionCnt), IAeccSampledSurface).Surface, IAeccSurface).Name

                                End If
                            Next
                        End If
                    End If

                    ' Labels are redone for every section, whether or not bands were added above.
                    If CType(retAeccSectionView.Parent, IAeccSampleLine).Sections.Count > 0 Then

                        For SectionCnt As Integer = 0 To CType(retAeccSectionView.Parent, IAeccSampleLine).Sections.Count - 1
                            Dim AeccSection As IAeccSection = CType(retAeccSectionView.Parent, IAeccSampleLine).Sections.Item(SectionCnt)

                            Dim AeccSectionLabelGroups As IAeccSectionLabelGroups = AeccSection.LabelGroups(retAeccSectionView)
                            If Not AeccSectionLabelGroups Is Nothing Then
                                If AeccSectionLabelGroups.Count > 0 Then
                                    ' Removing index 0 until the count is 0 clears the section's
                                    ' labels in this view, so only the labels from the imported
                                    ' style set remain.
                                    While AeccSectionLabelGroups.Count > 0
                                        AeccSectionLabelGroups.Remove(0)
                                    End While
                                End If
                            End If

                            ' Overrides are indexed by section number, so override n is taken to
                            ' belong to section n. Importing the label set, turning on Draw and
                            ' enabling the style override make each section show with the chosen
                            ' labels.
                            CType(retAeccSectionView.Overrides.Item(SectionCnt), IAeccSectionOverride).ImportLabelSet(SectionViewLabelStyleSet)
                            CType(retAeccSectionView.Overrides.Item(SectionCnt), IAeccSectionOverride).Draw = True
                            CType(retAeccSectionView.Overrides.Item(SectionCnt), IAeccSectionOverride).OverrideStyle = True
                        Next
                    End If

                    'Geändertes Objekt übernehmen
                    retAeccSectionView.Update()
                End If
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd("Querprofil-Beschriftungsstilsatz/SectionViewLabelStyleSet nicht einstellbar ('" & LabelStyleSetName & "')", _
                                         "TORTERIO.HMap.HMapDGMV2.HMapSectionView.createSectionViews", _
                                         Nothing)
                ' Any exception discards the view reference and clears retB, so the function
                ' returns Nothing.
                retAeccSectionView = Nothing
                retB = False
            End Try

            ' Returns the view only when every step before it ran through.
            If retB Then
                ret = retAeccSectionView
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Returns a Collection of every section view created in one run, or Nothing when none was
        ''' created or the parameters were incomplete.
        ''' </summary>
        Public Shared Function createSectionViews(ByRef AcadDoc As Document, _
                                                   ByVal SectionViewStyleName As String, _
                                                   ByVal SectionViewBandStyleSetName As String, _
                                                   ByVal SectionLabelStyleSetName As String _
                                                   ) As Collection
            Dim ret As Collection = Nothing
            Dim Pnt As Point3d

            Try
                ' The managed document is converted to its COM document so that the matching Civil
                ' 3D COM document can be found by full path and name.
                Dim AcadDocCOM As Autodesk.AutoCAD.Interop.IAcadDocument = TORTERIO.TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(AcadDoc, _
                                                                       False)

                ' The COM document's full path and name select which Civil 3D document is used for
                ' all later calls.
                Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = HMapDGMV2.HMapAeccDocHandling.getAeccDoc( _
                                                                       AcadDocCOM.FullName, _
                                                                       AcadDocCOM.Name)

                ' All three style names must be non-Nothing; an empty string passes this check and
                ' is left to the style lookup.
                If Not (SectionViewStyleName Is Nothing OrElse SectionViewBandStyleSetName Is Nothing OrElse SectionLabelStyleSetName Is Nothing) Then
                    'Das Sample-Line auswählen
                    '========================================
                    Dim tryAgain As Boolean = True
                    ' Repeats pick, place and create until the user picks no sample line, gives no
                    ' point, or a view fails, so several views can be made in one command.
                    Do While tryAgain
                        ' A Nothing result, such as a cancelled pick, ends the loop without a
                        ' message.
                        Dim SampleLine As IAeccSampleLine = HMapDGMV2.HMapSampleLine.selectSampleLine(AeccDoc)
                        If Not SampleLine Is Nothing Then
                            Dim Ed As Autodesk.AutoCAD.EditorInput.Editor = TORTERIOAcConn.AcadDocEditor_Current
                            ' Pnt is filled ByRef by getPoint and passed ByRef on to
                            ' createSectionView.
                            If TORTERIOAcTools.getPoint(Ed, "Querprofilplan/SectionView Einfügepunkt: ", Pnt) Then
                                ' The sample line's name plus AutoNumberSuffix makes
                                ' getSectionViewNameNext give the next free number for that sample
                                ' line. Creation is asked to create a missing view style.
                                Dim retAeccSectionView As IAeccSectionView = createSectionView(AeccDoc, _
                                                                                      SampleLine, _
                                                                                      SampleLine.Name + AutoNumberSuffix, _
                                                                                      Pnt, _
                                                                                      SectionViewStyleName, _
                                                                                      SectionViewBandStyleSetName, _
                                                                                      SectionLabelStyleSetName, _
                                                                                      True)
                                If Not retAeccSectionView Is Nothing Then
                                    If ret Is Nothing Then
                                        ret = New Collection
                                    End If

                                    ret.Add(retAeccSectionView)
                                Else
                                    ' One failed creation ends the whole run; views made before it
                                    ' stay in the returned collection.
                                    tryAgain = False
                                End If
                            Else
                                'Es wurde kein Punkt ermittelt...
                                TORTERIOMessaging.MessageAdd("Keine Einfuegepunkt ausgewählt", "TORTERIO.HMap.HMapDGMV2.HMapSectionView.createSectionViews", Nothing, TORTERIOMessaging.MsgTypes.Warnung)
                                tryAgain = False
                            End If
                        Else
                            tryAgain = False
                        End If
                    Loop
                Else
                    TORTERIOMessaging.MessageAdd("Fehler bei Erstellung von Querprofilplan/SectionView, unzureichende Parameterangaben bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapSectionView.createSectionViews", Nothing, TORTERIOMessaging.MsgTypes.Fehler)
                End If
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei ProfileView/Hoehenplanerstellung", "TORTERIO.HMap.HMapDGMV2.HMapSectionView.createSectionViews", ex, TORTERIOMessaging.MsgTypes.Fehler)
            Finally
            End Try

            ' Nothing when no view was made, so callers must check for Nothing before using the
            ' collection.
            Return ret
        End Function

        '''<summary>Evaluates the next SectionView name</summary>
        Private Shared Function getSectionViewNameNext(ByVal Sites As IAeccSites, _
                                                        ByVal SectionViewName As String _
                                                        ) As String
            ' The input name is the fallback: it is returned unchanged when the parameters are
            ' missing, the name lacks the suffix, or the search fails.
            Dim ret As String = SectionViewName

            ' Sites must be set and the name must contain more than whitespace, or only an error
            ' is logged.
            If Not Sites Is Nothing AndAlso _
                Not SectionViewName Is Nothing AndAlso SectionViewName.Trim.Length > 0 Then
                ' Numbering applies only to names ending in AutoNumberSuffix; other names are left
                ' as given.
                If SectionViewName.EndsWith(AutoNumberSuffix) Then
                    Try
                        ' Replace removes every occurrence of the suffix, not just the trailing
                        ' one, to get the prefix that existing names are matched against.
                        Dim SectionViewSearch As String = SectionViewName.Replace(AutoNumberSuffix, "")

                        ' This starts at -1 so that the first number is 0 when no section view
                        ' name starts with the prefix.
                        Dim SectionViewNamesLast As Integer = -1
                        ' Walks sites, their alignments, sample line groups and sample lines, so
                        ' only section views under site alignments are counted when finding the
                        ' highest number.
                        If Sites.Count > 0 Then
                            For SiteCnt As Integer = 0 To Sites.Count - 1
                                Dim Site As IAeccSite = Sites.Item(SiteCnt)

                                If Site.Alignments.Count > 0 Then
                                    For AlignmentCnt As Integer = 0 To Site.Alignments.Count - 1
                                        Dim Alignment As IAeccAlignment = Site.Alignments.Item(AlignmentCnt)

                                        If Alignment.SampleLineGroups.Count > 0 Then
                                            For SampleLineGroupCnt As Integer = 0 To Alignment.SampleLineGroups.Count - 1
                                                Dim SampleLineGroup As IAeccSampleLineGroup = Alignment.SampleLineGroups.Item(SampleLineGroupCnt)

                                                If SampleLineGroup.SampleLines.Count > 0 Then
                                                    For SampleLineCnt As Integer = 0 To SampleLineGroup.SampleLines.Count - 1
                                                        Dim SampleLine As IAeccSampleLine = SampleLineGroup.SampleLines.Item(SampleLineCnt)

                                                        For SectionViewCnt As Integer = 0 To SampleLine.SectionViews.Count - 1
                                                            Dim SectionViewNameOld As String = SampleLine.SectionViews.Item(SectionViewCnt).Name
                                                            ' Only the section views whose names start with
                                                            ' the prefix (any case) count: the characters after
                                                            ' the prefix length are read as a number. With
                                                            ' prefix "QP000", "QP000012" gives "012", which Val
                                                            ' reads as 12. A name no longer than the prefix
                                                            ' gives "", which Val reads as 0.
                                                            If SectionViewNameOld.ToUpper.StartsWith(SectionViewSearch.ToUpper) Then
                                                                Dim SectionViewNameSuffix As String = Mid(SectionViewNameOld, SectionViewSearch.Length + 1)
                                                                Dim SectionViewNumber As Integer = CInt(Val(SectionViewNameSuffix))
                                                                If (SectionViewNumber > SectionViewNamesLast) Then
                                                                    SectionViewNamesLast = SectionViewNumber
                                                                End If
                                                            End If
                                                        Next
                                                    Next
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            Next
                        End If
                        ' The format has as many "0" characters as TORTERIO_CharCount returns for
                        ' AutoNumberSuffix and "X". With 3 zeros and a highest number of 12, the
                        ' result is the prefix plus "013". Wider numbers are not cut, so 1234
                        ' stays "1234".
                        ret = SectionViewSearch & Format(SectionViewNamesLast + 1, Space(TORTERIOString.TORTERIO_CharCount(AutoNumberSuffix, "X")).Replace(" ", "0")) 'Liefert das nächste SectionView-Kürzel
                    Catch ex As System.Exception
                        ' A failure, such as CInt overflowing on a very long run of digits, is
                        ' logged and the unnumbered input name is returned.
                        TORTERIOMessaging.MessageAdd("Fehler bei SectionView/Querprofilplannamensermittlung", "TORTERIO.HMap.HMapDGMV2.HMapSectionView.getSectionViewNameNext", ex, TORTERIOMessaging.MsgTypes.Fehler)
                    End Try
                Else
                    'Der Parameter "SectionViewName" ist nicht compatible mit der automatischen Namensvervollständigung
                    'Regeln: muss auf "..." enden
                End If
            Else
                ' A missing Sites object or a blank name is reported as a parameter error, and the
                ' input is returned.
                TORTERIOMessaging.MessageAdd("Fehler bei SectionView/Querprofilplannamensermittlung, unzureichende Parameterangaben bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapSectionView.getSectionViewNameNext", Nothing, TORTERIOMessaging.MsgTypes.Fehler)
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Finds a section view style by name, ignoring case and the requested name's surrounding
        ''' spaces, and creates it only when asked and when no match exists.
        ''' </summary>
        Friend Shared Function getStyle(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, _
                                         ByVal StyleName As String, _
                                         ByVal createIfMissing As Boolean) As IAeccSectionViewStyle
            Dim ret As IAeccSectionViewStyle = Nothing

            'ask for styles
            Try
                Dim sty As IAeccSectionViewStyles = AeccDoc.SectionViewStyles
                If Not (sty Is Nothing) Then
                    If sty.Count > 0 Then
                        For styCtr As Integer = 0 To sty.Count - 1
                            ' Only the requested name is trimmed; a stored name with spaces around
                            ' it does not match. A Nothing name raises here or at creation, and
                            ' that is logged and gives Nothing.
                            If CType(sty(styCtr), IAeccSectionViewStyle).Name.ToUpper = StyleName.Trim.ToUpper Then
                                ret = sty(styCtr)
                                Exit For
                            End If
                        Next
                    End If
                End If

                'Try to create the style if not existing
                If (createIfMissing AndAlso ret Is Nothing) Then
                    ' Creation uses the trimmed name. If getCreateStyle gives something that is
                    ' not a section view style, TryCast turns it into Nothing.
                    ret = TryCast(HMapDGMV2.HMapStyleHandling.getCreateStyle(AeccDoc, sty, StyleName.Trim, createIfMissing), IAeccSectionViewStyle)
                End If

            Catch ex As System.Exception
                ' The message carries no exception, so a failed lookup or creation shows only as a
                ' Nothing result plus this text.
                TORTERIOMessaging.MessageAdd("Fehler bei Querprofillinien-Stilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapSectionView.getStyle", Nothing)
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Unlike getStyle, the name is not trimmed or compared here; lookup and creation are left
        ''' entirely to getCreateStyle on the drawing's section label style sets.
        ''' </summary>
        Friend Shared Function getLabelStyleSet(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, _
                                                 ByVal StyleSetName As String, _
                                                 ByVal createIfMissing As Boolean) As IAeccSectionLabelStyleSet
            Dim ret As IAeccSectionLabelStyleSet = Nothing

            'ask for styles
            Try
                ' TryCast gives Nothing if the returned object is not a section label style set,
                ' so callers see the same result as when nothing is found.
                ret = TryCast(HMapDGMV2.HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.SectionLabelStyleSets, StyleSetName, createIfMissing), IAeccSectionLabelStyleSet)

            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Erstellung von Beschriftungsstilsatz", "TORTERIO.HMap.HMapDGMV2.HMapSectionView.getLabelStyleSet", Nothing)
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Works like getLabelStyleSet, but on the drawing's section view band style sets; the name
        ''' is passed on untrimmed.
        ''' </summary>
        Friend Shared Function getBandStyleSet(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, _
                                                ByVal StyleSetName As String, _
                                                ByVal createIfMissing As Boolean) As IAeccSectionViewBandStyleSet
            Dim ret As IAeccSectionViewBandStyleSet = Nothing

            'ask for styles
            Try
                ' A result of the wrong type becomes Nothing through TryCast, and
                ' createSectionView then stops with its band style error.
                ret = TryCast(HMapDGMV2.HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.SectionViewBandStyleSets, StyleSetName, createIfMissing), IAeccSectionViewBandStyleSet)

            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Erstellung von Bandstilsatz", "TORTERIO.HMap.HMapDGMV2.HMapSectionView.getBandStyleSet", Nothing)
            End Try

            Return ret
        End Function
    End Class 'HMapSectionView
#End Region 'SectionLine/Querprofilplan/HMapObjects

End Class
