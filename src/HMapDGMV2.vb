' Finds or creates Civil 3D sites and alignments through the Aecc COM interop, and copies
' alignment properties between a drawing and caller-held cache values. A site or alignment name
' that ends in the AutoNumberSuffix placeholder gets the next free zero-padded number, found by
' scanning the existing names. The public createAlignmentByPolyline drives the main path: the user
' picks a curve, getSite finds or adds the default site, and getAlignmentNameNext builds a
' numbered name. The private overload then resolves the styles with getStyle and getLabelStyleSet
' before it builds the alignment. getHMapObjCacheData and saveHMapObjCacheData form a read/write
' pair keyed by an ObjectId, resolved through the active Aecc document. Errors are reported
' through MessageAdd instead of being thrown.
Option Explicit On
Option Infer On

Imports TORTERIO.TORTERIOTools.TORTERIOString

Imports TORTERIO.TORTERIOTools.TORTERIOMessaging

Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcadConnDef

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand


Partial Public Class HMapDGMV2

    ''' <summary>
    ''' String, der an zu erstellende Namen angehängt wird, um sie als AutoNumber-Namen zu kennzeichnen
    ''' </summary>
    ''' <remarks>
    ''' Standard-Namen enden mit "(XXX)", wobei XXX im Rahmen der Namensgenerierung ersetzt/formatiert wird
    ''' </remarks>
    Public Const AutoNumberSuffix = "(XXX)"

    ''' <summary>
    ''' Lokale Zuweisung des Wertes, ob bereits die Stile geladen sind, um Mehrfachabfragen zu vermeiden 
    ''' </summary>
    Private Shared pStylesAdded As Boolean = False

    ''' <summary>
    ''' Lokale Anzeige, ob die HMap-Stile bereits geladen und zugeordnet sind
    ''' </summary>
    Public Shared Property StylesAdded() As Boolean
        Get
            ' The backing field is Shared, so one assignment is seen by every caller in the
            ' process.
            Return pStylesAdded
        End Get
        Set(ByVal value As Boolean)
            pStylesAdded = value
        End Set
    End Property

    ''' <summary>
    ''' Holds no state, so getSite and getSiteNameNext are called without an instance.
    ''' </summary>
    Public Class HMapSite


#Region "Site getCreate"

        ''' <summary>
        ''' bietet Wert zur Rückgabe eines Aecc-Objektes einer vorgegebenen Gebiets-Bestandsnummer
        ''' </summary>
        ''' <param name="AeccDoc">AeccDoc des Handleeintrages und der Bestandsnummerverwaltung</param>
        ''' <param name="SiteName">Name des Gebietes</param>
        ''' <param name="createIfMissing">Anlegen, wenn vorhandene Gebiet noch nicht gefunden</param>
        ''' <returns>Rückgabe der Gebietsinstanz kann für direkte Abfragen der Gebietseigenschaften verwendet werden</returns>
        Public Shared Function getSite(ByRef AeccDoc As IAeccDocument, ByVal SiteName As String, createIfMissing As Boolean) As IAeccSite
            ' Nothing stays the result for invalid input, for a missing site when createIfMissing
            ' is False, and when Sites.Add throws.
            getSite = Nothing
            ' Only the argument is trimmed before comparing; existing site names are compared as
            ' stored.
            If Not AeccDoc Is Nothing AndAlso Not SiteName Is Nothing AndAlso SiteName.Trim.Length > 0 Then
                Dim Sites As IAeccSites = AeccDoc.Sites
                Try
                    If Sites.Count > 0 Then
                        For i = 0 To Sites.Count - 1
                            ' Upper-casing both sides makes the match ignore case, so 'Gebiet'
                            ' finds 'GEBIET'; the first match in collection order wins.
                            If Sites.Item(i).Name.ToUpper = SiteName.Trim.ToUpper Then
                                getSite = Sites.Item(i)
                                Exit For
                            End If
                        Next
                    End If
                    ' A placeholder name such as 'Gebiet(XXX)' is matched literally above, so it
                    ' normally finds nothing, and a new numbered site is added on every call.
                    If createIfMissing AndAlso getSite Is Nothing Then
                        'NamensMuster überprüfen und POTENTIELL verändern:
                        Dim NewSiteName As String = SiteName
                        If NewSiteName.EndsWith(AutoNumberSuffix) Then
                            ' The full name, placeholder included, is handed on; getSiteNameNext
                            ' strips the placeholder and appends the next number.
                            NewSiteName = getSiteNameNext(Sites, SiteName)
                        End If

                        'Gebiet anlegen:
                        getSite = Sites.Add(NewSiteName.Trim)
                    End If
                Catch ex As Exception
                    ' Exceptions from the collection or from Sites.Add end here; the result stays
                    ' Nothing if the add failed.
                    MessageAdd("Fehler bei Gebietsauswahl/-anlegen", _
                               "TORTERIO.HMap.HMapDGMV2.getSite", _
                               ex)
                End Try
            Else
                ' Nothing or blank arguments skip the lookup entirely and return Nothing.
                MessageAdd("Fehler bei Gebietsauswahl/-anlegen, unzureichende Parameterangaben bei Funktionsaufruf", _
                           "TORTERIO.HMap.HMapDGMV2.HMapSite.getSite")
            End If
        End Function

        ''' <summary>
        ''' bietet Aufbereitungsfunktion zum Anlegen eines Gebietsnamens aus Restnummernermittlung (mit abbauender Restnummer)
        ''' </summary>
        ''' <param name="Sites">Gebietsverwaltungsliste</param>
        ''' <param name="SiteName">zu erstellendes Gebiet (kann automatische Nummernsymbole enthalten)</param>
        ''' <returns>zu verwendende Gebietsnummer</returns>
        Private Shared Function getSiteNameNext(ByVal Sites As IAeccSites, ByVal SiteName As String) As String
            'VORBE: SiteName endet mit "(XXX)"
            getSiteNameNext = SiteName
            ' Without a usable collection or name, the input is returned unchanged, placeholder
            ' included.
            If Not Sites Is Nothing AndAlso Not SiteName Is Nothing AndAlso SiteName.Trim.Length > 0 Then
                If SiteName.EndsWith(AutoNumberSuffix) Then
                    ' Replace removes every occurrence of the suffix, not only the trailing one.
                    ' The format string is as many zeros as TORTERIO_CharCount reports for 'X' in
                    ' the suffix. Example with three zeros: sites 'Gebiet001' and 'Gebiet004' with
                    ' input 'Gebiet(XXX)' give prefix 'Gebiet', highest number 4, and result
                    ' 'Gebiet005'.
                    Try
                        'Ermittlung des ersten Namensteiles
                        Dim FirstSiteName As String = SiteName.Replace(AutoNumberSuffix, "")

                        'Vorhandene Gebiete durchlaufen
                        Dim NbrAct As Integer = -1
                        ' NbrAct starts at -1, so with no matching names the first generated
                        ' number is 0, e.g. 'Gebiet000'.
                        If Sites.Count > 0 Then
                            For i = 0 To Sites.Count - 1
                                ' Any name that starts with the prefix counts, whatever follows
                                ' it; the comparison ignores case.
                                If Sites.Item(i).Name.ToUpper.StartsWith(FirstSiteName.ToUpper) Then
                                    ' Mid is 1-based, so starting at prefix length + 1 yields the
                                    ' text after the prefix; for prefix 'Gebiet' and name
                                    ' 'Gebiet004' this is '004'.
                                    Dim TrimmedSiteName As String = Mid(Sites.Item(i).Name, FirstSiteName.Length + 1)
                                    ' Val reads leading digits and stops at the first character it
                                    ' cannot use, so '004' gives 4, '12a' gives 12, and an empty
                                    ' or non-numeric rest gives 0.
                                    Dim SiteNumber As Integer = Val(TrimmedSiteName)
                                    ' Only the highest number is kept; gaps are not refilled, so
                                    ' existing 1 and 4 lead to 5, not 2.
                                    If SiteNumber > NbrAct Then NbrAct = SiteNumber
                                End If
                            Next
                        End If

                        'Neue Nummer = 1 + höchste vorhandene Nummer, formatiert, hinten angehängt
                        getSiteNameNext = FirstSiteName & Format(NbrAct + 1, Space(TORTERIO_CharCount(AutoNumberSuffix, "X")).Replace(" ", "0"))
                    Catch ex As Exception
                        ' After an exception the untouched input name, placeholder included, is
                        ' returned to the caller.
                        MessageAdd("Fehler bei Gebietsnamensermittlung", _
                                   "TORTERIO.HMap.HMapDGMV2.getSiteNameNext", _
                                   ex)
                    End Try
                End If
            Else
                MessageAdd("Fehler bei Gebietsauswahl/-anlegen, unzureichende Parameterangaben bei Funktionsaufruf", _
                           "TORTERIO.HMap.HMapDGMV2.HMapSite.getSite")
            End If
        End Function

#End Region

    End Class

    Partial Public Class HMapAlignment

#Region "Alignment getCreate/Änder..."

        ''' <summary>
        ''' bietet Funktion zum ändernden Erstellen eines Alignments über eine Polylinie des HMap-Datensatzes
        ''' </summary>
        ''' <param name="AeccDoc">relevantes Aecc-Dokument</param>
        ''' <param name="Site">zum Anlegen/Ändern verwendendes Gebiet</param>
        ''' <param name="Curve">zu erstellende Polylinie</param>
        ''' <param name="AlignmentName">zu verwendender Achsname (ist durchsuchbar im Sinne einer Redundanzverhinderung)</param>
        ''' <param name="AlignmentStyleName">zu verwendender Achsstil</param>
        ''' <param name="AlignmentLabelStyleSetName">zu verwendender AchsLabelstilsatz</param>
        ''' <returns>eingestellte Alignment-Instanz oder Nothing</returns>
        Private Shared Function createAlignmentByPolyline(ByRef AeccDoc As IAeccDocument, ByRef Site As IAeccSite, ByRef Curve As Curve, ByVal AlignmentName As String, ByVal AlignmentStyleName As String, ByVal AlignmentLabelStyleSetName As String, createStylesIfMissing As Boolean, ChordHeight As Double) As IAeccAlignment
            'Ergebnistyp festlegen:
            createAlignmentByPolyline = Nothing

            'Basisüberprüfung der erhaltenen Variablen:
            Dim Passed As Boolean = True
            ' Passed carries the outcome of each stage; every later stage is skipped once it turns
            ' False, and each failure posts its own message.
            If Passed Then
                ' All three names must be non-blank after trimming, because both styles are
                ' resolved before anything is created.
                Passed = Not AeccDoc Is Nothing AndAlso Not Site Is Nothing And Not Curve Is Nothing _
                    AndAlso Not AlignmentName Is Nothing AndAlso AlignmentName.Trim.Length > 0 _
                    AndAlso Not AlignmentStyleName Is Nothing AndAlso AlignmentStyleName.Trim.Length > 0 _
                    AndAlso Not AlignmentLabelStyleSetName Is Nothing AndAlso AlignmentLabelStyleSetName.Trim.Length > 0
                If Not Passed Then
                    MessageAdd("Fehler bei Achserstellung, unzureichende Parameterangaben bei Funktionsaufruf", _
                               "TORTERIO.HMap.HMapDGMV2.HMapAlignment.createAlignmentByPolyline")
                End If
            End If

            'Unterstützungsklassen:
            Dim Style As IAeccAlignmentStyle = Nothing
            ' Both style objects stay Nothing until their lookups succeed; they are handed
            ' unchanged to the Civil 3D creation calls.
            Dim LabelStyleSet As IAeccAlignmentLabelStyleSet = Nothing

            If Passed Then
                Try
                    'Stile für Alignmenterstellung einstellen:
                    If Passed Then
                        ' The style may be created here when createStylesIfMissing is True, which
                        ' the public overload always passes.
                        Style = getStyle(AeccDoc, AlignmentStyleName, createStylesIfMissing)
                        If Style Is Nothing Then
                            ' Separate texts for the style and for the label style set let the
                            ' message show which lookup failed.
                            MessageAdd("Fehler bei Achserstellung (Stildefinition konnte nicht eingestellt werden)", _
                                       "TORTERIO.HMap.HMapDGMV2.HMapAlignment.createAlignmentByPolyline")
                            Passed = False
                        End If
                    End If
                    If Passed Then
                        ' The label style set is resolved only after the alignment style
                        ' succeeded, so one failure produces one message.
                        LabelStyleSet = getLabelStyleSet(AeccDoc, AlignmentLabelStyleSetName, createStylesIfMissing)
                        If LabelStyleSet Is Nothing Then
                            MessageAdd("Fehler bei Achserstellung (BeschriftungsStilSatzdefinition konnte nicht eingestellt werden)", _
                                       "TORTERIO.HMap.HMapDGMV2.HMapAlignment.createAlignmentByPolyline")
                            Passed = False
                        End If
                    End If
                Catch ex As Exception
                    ' Exceptions from either lookup end up here and stop the creation stage.
                    MessageAdd("Fehler bei Achserstellung (Stildefinition konnte nicht eingestellt werden)", _
                               "TORTERIO.HMap.HMapDGMV2.HMapAlignment.createAlignmentByPolyline", _
                               ex)
                    Passed = False
                End Try
            End If

            'Alignmenterstellung durchführen:
            If Passed Then
                Try
                    ' The COM entity supplies the layer name and the ObjectID for the interop
                    ' calls, so the new alignment lands on the source curve's layer.
                    Dim AcadCurve As Autodesk.AutoCAD.Interop.Common.AcadEntity = Curve.AcadObject
                    Dim fnc_Alignment As IAeccAlignment = Nothing

                    'A) Polylinie => direkte Erstellung aus der Polylinie
                    If TypeOf Curve Is Polyline Then
                        ' Only the lightweight Polyline type takes this path, and Civil 3D
                        ' converts it directly; every other Curve type is rebuilt from points
                        ' below.
                        fnc_Alignment = Site.Alignments.AddFromPolyline(AlignmentName, AcadCurve.Layer, AcadCurve.ObjectID, Style, LabelStyleSet, False, False)
                    Else
                        'B) sonstige Kurven => Erstellung über die Segment-Punkte (Bögen werden segmentiert)
                        '   (leichte Abweichungen von der Ausgangskurve sind zu erwarten)
                        Dim Pts As Point3dCollection = TORTERIOCurveSegmented.CurveToPoints_SegArcsOnly(Curve, My.Settings.HMapDGM_MidOrdDist, 0)

                        ' The first tangent needs two points; fewer means the segmentation gave
                        ' nothing usable, and no alignment is added.
                        If Pts Is Nothing OrElse Pts.Count <= 1 Then
                            MessageAdd("Fehler bei Achserstellung (Punktauswertung fehlerhaft)", _
                                       "TORTERIO.HMap.HMapDGMV2.HMapAlignment.createAlignmentByPolyline")
                            fnc_Alignment = Nothing
                        Else
                            ' The alignment is first created empty on the curve's layer and then
                            ' filled with fixed tangents.
                            fnc_Alignment = Site.Alignments.Add(AlignmentName, AcadCurve.Layer, Style, LabelStyleSet)
                            ' The first fixed line joins points 0 and 1; each later one is
                            ' attached to the previous tangent's Id, so the chain stays connected.
                            Dim NewTangent As IAeccAlignmentTangent = fnc_Alignment.Entities.AddFixedLine1(New Double() {Pts.Item(0).X, Pts.Item(0).Y, Pts.Item(0).Z}, _
                                                                                                           New Double() {Pts.Item(1).X, Pts.Item(1).Y, Pts.Item(1).Z})
                            ' For N points the loop adds segments 1–2 up to (N-2)–(N-1); with 4
                            ' points it runs for i = 1 and 2, giving three tangents in total.
                            For i = 1 To Pts.Count - 2
                                NewTangent = fnc_Alignment.Entities.AddFixedLine3(NewTangent.Id, _
                                                                                  New Double() {Pts.Item(i).X, Pts.Item(i).Y, Pts.Item(i).Z}, _
                                                                                  New Double() {Pts.Item(i + 1).X, Pts.Item(i + 1).Y, Pts.Item(i + 1).Z})
                            Next
                        End If
                    End If

                    'Auswertung des Erfolges, bzw. Misserfolges:
                    If fnc_Alignment Is Nothing OrElse fnc_Alignment.Length <= 0 Then
                        ' A zero-length alignment counts as a failure just like Nothing, and the
                        ' caller receives Nothing.
                        MessageAdd("Fehler bei Achserstellung (Erstellung aus Polylinie fehlerhaft) (0)", _
                               "TORTERIO.HMap.HMapDGMV2.HMapAlignment.createAlignmentByPolyline")
                        createAlignmentByPolyline = Nothing
                    Else
                        createAlignmentByPolyline = fnc_Alignment
                    End If
                Catch ex As Exception
                    MessageAdd("Fehler bei Achserstellung (Erstellung aus Polylinie fehlerhaft) (1)", _
                               "TORTERIO.HMap.HMapDGMV2.HMapAlignment.createAlignmentByPolyline", _
                               ex)
                    createAlignmentByPolyline = Nothing
                End Try
            End If


        End Function


        ''' <summary>
        ''' bietet Interfacefunktion zum ändernden Erstellen eines Alignments über eine Polylinie des HMap-Datensatzes
        ''' </summary>
        ''' <param name="AcadDoc">AutoCAD-Dokument, wo eine der Polylinendefinition sich anschließende Achse einzufügen ist</param>
        ''' <param name="StyleName">Namen des Alignment-Stiles</param>
        ''' <param name="LabelStyleName">Namen des relevanten Beschriftungsstilsatzes</param>
        ''' <returns>erstelltes Alignmentobjekt oder Nothing</returns>
        Public Shared Function createAlignmentByPolyline(ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal StyleName As String, ByVal LabelStyleName As String) As Object
            ' The return type is Object. Nothing means the selection returned no curve or a later
            ' step failed.
            createAlignmentByPolyline = Nothing
            Try
                'Achs-Polylinie auswählen lassen
                Dim Curve As Curve = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.selectSingleCurve(Nothing, AcadDoc, "Achserstellung: Polylinie auswählen: ", OpenMode.ForRead, False)
                ' Without a selected curve the function ends without posting a message.
                If Not Curve Is Nothing Then
                    'Kontextaufbereitung (insbes. Gebietsgrobfeststellung):
                    Dim AcadDocCOM As Autodesk.AutoCAD.Interop.IAcadDocument = TORTERIO.TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(AcadDoc, False)
                    Dim AeccDoc As IAeccDocument = HMapAeccDocHandling.getAeccDoc(AcadDocCOM.FullName, AcadDocCOM.Name)
                    ' The default site from the settings is created if it is absent; if that name
                    ' ends in the placeholder, a new numbered site is added each time.
                    Dim Site As IAeccSite = HMapSite.getSite(AeccDoc, My.Settings.HMapDGMV2_SiteNameDefault, True)
                    ' The placeholder is appended here, so the alignment name is numbered; the
                    ' scan covers the alignments of every site in the document, not only Site.
                    Dim AlignmentName As String = getAlignmentNameNext(AeccDoc.Sites, My.Settings.HMapDGMV2_AlignmentNameDefault & AutoNumberSuffix)

                    'Achs-Collection modifizieren/ändern
                    Dim NewAlignment As IAeccAlignment = createAlignmentByPolyline(AeccDoc, Site, Curve, AlignmentName, StyleName, LabelStyleName, True, My.Settings.HMapDGM_MidOrdDist)
                    If Not NewAlignment Is Nothing Then createAlignmentByPolyline = NewAlignment
                End If
            Catch ex As Exception
                ' The exception object is not passed on, so only the generic text is reported.
                MessageAdd("Unbekannter Fehler bei Achserstellung", _
                           "TORTERIO.HMap.HMapDGMV2.HMapAlignment.createAlignmentByPolyline")
            Finally
            End Try
        End Function

#End Region

#Region "Hilfsfunktionen: ...(UC) ..."

        ''' <summary>
        ''' bietet Funktion zur Bereitstellung des nächstfolgenden gängigen Nummernkreis-Bezeichnungseintrages auf der Basis des Textmusters für einen Namen
        ''' </summary>
        ''' <param name="Sites">relevante Sitesverwaltungsliste</param>
        ''' <param name="AlignmentName">Basis-Text mit Nummernplatzhalter am Ende</param>
        ''' <returns>Rückgabe des Namens mit Ergänzungsnummer</returns>
        ''' <remarks>IMPORTANT: Versteht nur Nummernmuster, die mit "(",  umgeben sind (sogesehen der Standard :-) )</remarks>
        Private Shared Function getAlignmentNameNext(ByVal Sites As IAeccSites, ByVal AlignmentName As String) As String
            ' Follows the same numbering rule as getSiteNameNext, but the new number exceeds every
            ' number found among alignments of all sites sharing the prefix.
            getAlignmentNameNext = AlignmentName
            If Not Sites Is Nothing AndAlso Not AlignmentName Is Nothing AndAlso AlignmentName.Trim.Length > 0 Then
                If AlignmentName.EndsWith(AutoNumberSuffix) Then
                    Try
                        'Ermittlung des ersten Namensteiles
                        Dim StartFirst As String = AlignmentName.Replace(AutoNumberSuffix, "")

                        'Vorhandene Alignments/AeccSites durchlaufen
                        Dim NbrAct As Integer = -1
                        If Sites.Count > 0 Then
                            For i = 0 To Sites.Count - 1
                                Dim Site As IAeccSite = Sites.Item(i)
                                If Site.Alignments.Count > 0 Then
                                    ' Nested loops visit each alignment of each site once; the
                                    ' prefix match ignores case, as it does for sites.
                                    For j = 0 To Site.Alignments.Count - 1
                                        If Site.Alignments.Item(j).Name.ToUpper.StartsWith(StartFirst.ToUpper) Then
                                            Dim TrimmedAlignmentName As String = Mid(Site.Alignments.Item(j).Name, StartFirst.Length + 1)
                                            ' Example with a three-zero format: alignments
                                            ' 'Achse000' and 'Achse002' in different sites give 0
                                            ' and 2, so the next name is 'Achse003'.
                                            Dim AlignmentNumber As Integer = Val(TrimmedAlignmentName)
                                            If AlignmentNumber > NbrAct Then NbrAct = AlignmentNumber
                                        End If
                                    Next
                                End If
                            Next
                        End If

                        'Neue Nummer = 1 + höchste vorhandene Nummer, formatiert, hinten angehängt
                        getAlignmentNameNext = StartFirst & Format(NbrAct + 1, Space(TORTERIO_CharCount(AutoNumberSuffix, "X")).Replace(" ", "0"))
                    Catch ex As Exception
                        ' After an exception the input, placeholder included, is returned
                        ' unchanged.
                        MessageAdd("Fehler bei Achsen-/Alignmentnamensermittlung", _
                                   "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getAlignmentNameNext", _
                                   ex)
                    End Try
                End If
            Else
                MessageAdd("Fehler bei Achsen-/Alignmentnamensermittlung, unzureichende Parameterangaben bei Funktionsaufruf", _
                           "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getAlignmentNameNext")
            End If
        End Function

        ''' <summary>
        ''' bietet Funktion zur Rückgabe eines Stiles (bei Bedarf anlegend) aus einer AeccDoc-Collection
        ''' </summary>
        ''' <param name="AeccDoc">relevante Dokumentdefinitionsinstanz</param>
        ''' <param name="StyleName">relevanter Stilsatzname</param>
        ''' <param name="createIfMissing">Signal zur Anlage eines fehlenden Stils im Bedarfsfall</param>
        ''' <returns>rückgabe des Stils</returns>
        Friend Shared Function getStyle(ByRef AeccDoc As IAeccDocument, ByVal StyleName As String, createIfMissing As Boolean) As IAeccAlignmentStyle
            getStyle = Nothing
            Try
                ' getCreateStyle works on the alignment style collection passed in; TryCast turns
                ' a result of another type into Nothing instead of throwing.
                getStyle = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.AlignmentStyles, StyleName, createIfMissing), IAeccAlignmentStyle)
            Catch ex As Exception
                ' The exception detail is not passed on; callers see only a Nothing result.
                MessageAdd("Fehler bei Achsstilerstellung", _
                           "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getStyle")
            End Try
        End Function

        ''' <summary>
        ''' bietet Funktionalität zur Einstellung eines AchsLabelstilsatzes (bei Bedarf anlegen)
        ''' </summary>
        ''' <param name="AeccDoc">relevantes AeccDoc</param>
        ''' <param name="StyleSetName">relevanter LabelStilsatzname</param>
        ''' <param name="createIfMissing">Signal zur automatischern Anlage bei Fehlen des LabelStilsatzes in der Dokumentdefinition</param>
        ''' <returns>rückgabe des relevanten AchsLabelstilsatzes</returns>
        Friend Shared Function getLabelStyleSet(ByRef AeccDoc As IAeccDocument, ByVal StyleSetName As String, createIfMissing As Boolean) As IAeccAlignmentLabelStyleSet
            getLabelStyleSet = Nothing
            Try
                ' Same pattern as getStyle, but on AlignmentLabelStyleSets; a non-matching type
                ' again becomes Nothing.
                getLabelStyleSet = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.AlignmentLabelStyleSets, StyleSetName, createIfMissing), IAeccAlignmentLabelStyleSet)
            Catch ex As Exception
                MessageAdd("Fehler bei Erstellung von AchsLabelstilsatz", _
                           "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getLabelStyleSet")
            End Try
        End Function

#End Region

#Region "Bestimmung HMap-Object-Cache-Daten für einen Layerperspektivencheck "


        ''' <summary>
        ''' Fills the ByRef arguments from the alignment with the given ObjectId, plus name lists of
        ''' all alignment styles and major station label styles. The label style and the increments
        ''' keep their incoming values when the matching label set has no items.
        ''' </summary>
        Public Shared Function getHMapObjCacheData(ByRef ObjID As ObjectId, ByRef Name As String, ByRef StationLabelDistMain As Double, ByRef StationLabelDistSub As Double, ByRef Station0 As Double,
                                                   ByRef StyleName As String, ByRef StyleNameList As Collection, ByRef LabelStyleName As String, ByRef LabelStyleNameList As Collection) As Boolean
            ' The result is set to True and never changed, so failures show only through
            ' MessageAdd.
            getHMapObjCacheData = True
            Try
                'Alignmentreferenzen ermitteln:
                Dim AeccDoc As IAeccDocument = HMapDGM.getAeccApp(True).ActiveDocument
                ' The drawing handle value is formatted as a hex string for HandleToObject; the
                ' lookup uses the active Aecc document, not one derived from ObjID.
                Dim Alignment As IAeccAlignment = AeccDoc.HandleToObject(Hex(ObjID.Handle.Value))

                'Allgemein-Eigenschaften einlesen
                Name = Alignment.Name
                Station0 = Alignment.ReferencePointStation
                StyleName = Alignment.StyleName
                ' The style names serve as Collection keys; Collection.Add throws on a duplicate
                ' key, which would end the whole read in the outer Catch.
                StyleNameList = New Collection
                For Each Style As IAeccAlignmentStyle In AeccDoc.AlignmentStyles
                    StyleNameList.Add(Style.Name, Style.Name)
                Next

                ' The reported label style is that of the first major station label item; other
                ' items may use different styles.
                If Alignment.LabelSet.MajorStationLabelSet.Count > 0 Then LabelStyleName = Alignment.LabelSet.MajorStationLabelSet.Item(0).Style.Name
                LabelStyleNameList = New Collection
                For Each LabelStyle As IAeccLabelStyle In AeccDoc.AlignmentLabelStyles.MajorStationLabelStyles
                    LabelStyleNameList.Add(LabelStyle.Name, LabelStyle.Name)
                Next

                'Beschriftungen einlesen:
                Try
                    ' Each increment read has its own Try, so a failure on the major set still
                    ' lets the minor increment be read; these messages pass type 160.
                    If Alignment.LabelSet.MajorStationLabelSet.Count > 0 Then StationLabelDistMain = Alignment.LabelSet.MajorStationLabelSet.Item(0).Increment
                Catch ex As Exception
                    MessageAdd("Fehler bei Einlesen der Alignment-Label-Eigenschaften (Main)", _
                               "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getHMapObjCacheData", _
                               ex, CType(160, MsgTypes))
                End Try
                Try
                    If Alignment.LabelSet.MinorStationLabelSet.Count > 0 Then StationLabelDistSub = Alignment.LabelSet.MinorStationLabelSet.Item(0).Increment
                Catch ex As Exception
                    MessageAdd("Fehler bei Einlesen der Alignment-Label-Eigenschaften (Sub)", _
                               "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getHMapObjCacheData", _
                               ex, CType(160, MsgTypes))
                End Try
            Catch ex As Exception
                MessageAdd("Fehler bei Einlesen der Alignment-Label-Eigenschaften", _
                           "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getHMapObjCacheData", _
                           ex)
            End Try
        End Function

        ''' <summary>
        ''' dient dem Update der HMap-Objekteigenschaften aus den der Bearbeitung bereitgestellten Cachedaten
        ''' </summary>
        Public Shared Function saveHMapObjCacheData(ByRef TrAct As Transaction, ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef ObjID As ObjectId, ByRef Name As String, ByRef StationLabelDistMain As Double, ByRef StationLabelDistSub As Double, ByRef Station0 As Double, ByRef StyleName As String, ByRef LabelStyleName As String) As Boolean
            ' As in the read method, the result stays True; errors are reported only through
            ' MessageAdd.
            saveHMapObjCacheData = True
            Try
                'Alignmentreferenzen ermitteln:
                Dim AeccDoc As IAeccDocument = HMapDGM.getAeccApp(True).ActiveDocument
                Dim Alignment As IAeccAlignment = AeccDoc.HandleToObject(Hex(ObjID.Handle.Value))

                'Änderungsflag
                Dim AppliedChange As Boolean = False

                'Allgemein-Eigenschaften auf Änderung prüfen und bei Bedarf ändern
                If Alignment.Name <> Name Then
                    ' Each property is written only when it differs, and AppliedChange records
                    ' whether a final Update is needed.
                    Alignment.Name = Name
                    AppliedChange = True
                End If
                If Alignment.ReferencePointStation <> Station0 Then
                    Alignment.ReferencePointStation = Station0
                    AppliedChange = True
                End If
                If Alignment.StyleName <> StyleName Then
                    ' createIfMissing is False here, so only an existing alignment style is
                    ' assigned.
                    Alignment.Style = getStyle(AeccDoc, StyleName, False)
                    AppliedChange = True
                End If

                'Beschriftung einstellen:
                For Each Labelling As IAeccLabelMajorStationSetItem In Alignment.LabelSet.MajorStationLabelSet
                    If Labelling.Style.Name <> LabelStyleName Then
                        ' Every major station label item gets the same style; unlike the alignment
                        ' style, a missing label style is created.
                        Labelling.Style = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.AlignmentLabelStyles.MajorStationLabelStyles, LabelStyleName, True), AeccLabelStyle)
                        AppliedChange = True
                    End If
                Next

                For Each Labelling As IAeccLabelMinorStationSetItem In Alignment.LabelSet.MinorStationLabelSet
                    If Labelling.Style.Name <> LabelStyleName Then
                        ' Minor items use the same LabelStyleName, but it is resolved in the minor
                        ' station label style collection.
                        Labelling.Style = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.AlignmentLabelStyles.MinorStationLabelStyles, LabelStyleName, True), AeccLabelStyle)
                        AppliedChange = True
                    End If
                Next

                'Evaluation/Änderung des (Main)WEITE-Wertes der Beschriftung:
                If StationLabelDistMain > 0 Then
                    ' A value of 0 or less leaves the increment unchanged; only the first major
                    ' item is compared and set.
                    If Alignment.LabelSet.MajorStationLabelSet.Item(0).Increment <> StationLabelDistMain Then
                        Alignment.LabelSet.MajorStationLabelSet.Item(0).Increment = StationLabelDistMain
                        AppliedChange = True
                    End If
                End If

                'Evaluation/Änderung des (Sub)WEITE-Wertes der Beschriftung:
                If StationLabelDistSub > 0 Then
                    ' Same rule for the minor set: only values above 0 are applied, and only to
                    ' its first item.
                    If Alignment.LabelSet.MinorStationLabelSet.Item(0).Increment <> StationLabelDistSub Then
                        Alignment.LabelSet.MinorStationLabelSet.Item(0).Increment = StationLabelDistSub
                        AppliedChange = True
                    End If
                End If

                ' Update is called once, after all changes, and only when something was written.
                If AppliedChange Then Alignment.Update()
            Catch ex As Exception
                MessageAdd("Fehler bei Einlesen der Alignment-Label-Eigenschaften", _
                           "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getHMapObjCacheData_Labels", _
                           ex)
            End Try
        End Function


#End Region


    End Class

End Class
