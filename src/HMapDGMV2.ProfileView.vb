' Creates and maintains AECC profile views for alignments through the AECC COM API, and maps an
' entity that has a Profile property to the ObjectId of that profile. The interactive
' createProfileView asks for an alignment and an insertion point and works out the next free view
' name. It then hands off to the private overload, which resolves the view style, band style set
' and label style set through the wrappers in the style region, adds the view, adds one
' profile-data band per profile and replaces the label sets. The two updateProfileViews overloads
' rework existing views of an alignment: one swaps the band style of bands showing one profile,
' the other makes the profile-data bands follow an ordered list of profile names. The style
' wrappers and the interactive creation catch exceptions, log them through the shared message
' helper and return Nothing.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports TORTERIO.TORTERIOAcadConn
Imports IAeccDocument = Autodesk.AECC.Interop.UiLand.IAeccDocument

Partial Public Class HMapDGMV2

    Partial Public Class HMapProfile

        ''' <summary>
        ''' Maps an entity that carries a late-bound Profile property to the ObjectId of that
        ''' profile in the same database. Returns a default ObjectId when the property is absent,
        ''' its value is Nothing, the handle does not resolve to a valid id, or a step inside the
        ''' Try throws.
        ''' </summary>
        Public Shared Function getProfileHandle(ByRef ObjID As ObjectId) As ObjectId

            Dim ret As ObjectId
            ' The entity is looked up in the active AECC document from getAeccApp(True), not
            ' through the database of ObjID.
            Dim AeccDoc As IAeccDocument = CType(HMapDGM.getAeccApp(True).ActiveDocument, IAeccDocument)

            ' HandleToObject takes the handle as a hexadecimal string, so the numeric handle is
            ' converted with Hex; for example, handle value 255 becomes "FF".
            Dim Element As AcadEntity = CType(AeccDoc.HandleToObject(Hex(ObjID.Handle.Value)), AcadEntity)
            ' TypeDescriptor exposes the COM object's properties by name, so Profile can be read
            ' without binding to a specific interface.
            Dim EnDCol As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(Element)

            Try

                ' Item returns Nothing when the entity has no property named Profile, which is why
                ' the next check is needed.
                Dim PrDCProfile As System.ComponentModel.PropertyDescriptor = EnDCol.Item("Profile") ' Input Property
                If PrDCProfile IsNot Nothing Then
                    Dim Profile As Object = PrDCProfile.GetValue(Element)   ' Value Profile (IAeccObject)

                    If Profile IsNot Nothing Then
                        ' The COM handle of the profile is turned back into an ObjectId in the
                        ' database of the input id, so the result belongs to the same drawing as
                        ' ObjID.
                        Dim hProfile As ObjectId = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.getObjectIDByHandle(ObjID.Database, CType(Profile, AcadEntity).Handle)

                        If hProfile.IsValid Then
                            ret = hProfile
                        End If
                    End If

                    Debug.Print("")
                End If

            Catch ex As Exception

            End Try

            Return ret
        End Function
    End Class

    Partial Public Class HMapProfileView

        ''' <summary>
        ''' Builds a profile view for Alignment at InsPnt with the given view style, band style set
        ''' and label style set, and creates missing styles when createStylesIfMissing is True.
        ''' Returns the new view, or Nothing when parameters are missing, a style cannot be resolved
        ''' or the view cannot be added; each of these failures is logged.
        ''' </summary>
        Private Shared Function createProfileView(ByRef AeccDoc As IAeccDocument, ByRef Alignment As IAeccAlignment,
                                                  ByVal ProfileViewName As String, ByVal InsPnt As Point3d,
                                                  ByVal ProfileViewStyleName As String,
                                                  ByVal ProfileViewBandStyleSetName As String,
                                                  ByVal ProfileViewLabelStyleSetName As String,
                                                  ByVal createStylesIfMissing As Boolean) As IAeccProfileView
            Dim ret As IAeccProfileView = Nothing

            ' The view name, the view style name and the label style set name must be non-blank;
            ' the band style set name is passed on as given.
            If AeccDoc IsNot Nothing AndAlso Alignment IsNot Nothing AndAlso
                ProfileViewName IsNot Nothing AndAlso ProfileViewName.Trim.Length > 0 AndAlso
                ProfileViewStyleName IsNot Nothing AndAlso ProfileViewStyleName.Trim.Length > 0 AndAlso
                ProfileViewLabelStyleSetName IsNot Nothing AndAlso ProfileViewLabelStyleSetName.Trim.Length > 0 Then

                ' OK gates every later step, so the first style that cannot be resolved stops the
                ' rest and no view is created.
                Dim OK As Boolean = True

                'ProfileView
                Dim ProfileViewStyle As IAeccProfileViewStyle = Nothing
                Dim ProfileViewBandSetStyle As IAeccProfileViewBandStyleSet = Nothing
                Dim ProfileViewLabelSetStyle As IAeccProfileLabelStyleSet = Nothing

                'Stilzuweisung
                'ProfileView
                If OK Then
                    ' Styles are resolved in the order view style, band style set, label style
                    ' set; each lookup logs and returns Nothing on failure instead of throwing.
                    ProfileViewStyle = getStyle(AeccDoc, ProfileViewStyleName, createStylesIfMissing)
                    OK = ProfileViewStyle IsNot Nothing
                    If Not OK Then TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Erstellung/Aktivsetzen von 'ProfileViewStyleName'", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.createProfileView")
                End If
                If OK Then
                    ProfileViewBandSetStyle = getBandStyleSet(AeccDoc, ProfileViewBandStyleSetName, createStylesIfMissing)
                    OK = ProfileViewBandSetStyle IsNot Nothing
                    If Not OK Then TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Erstellung/Aktivsetzen von 'BandStyleSet'", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.createProfileView")
                End If
                If OK Then
                    ' The label style set comes from HMapProfile.getLabelStyleSet, not from the
                    ' wrappers in this class.
                    ProfileViewLabelSetStyle = HMapProfile.getLabelStyleSet(AeccDoc, ProfileViewLabelStyleSetName, createStylesIfMissing)
                    OK = ProfileViewLabelSetStyle IsNot Nothing
                    If Not OK Then TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Erstellung/Aktivsetzen von 'ProfileViewLabelStyleSet'", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.createProfileView")
                End If

                'Hoehenplanerstellung
                Dim ProfileView As IAeccProfileView = Nothing
                If OK Then
                    ' The height argument of ProfileViews.Add is passed as the string "0", and the
                    ' insertion point is flattened to Z = 0.
                    Dim HeightOf As String = CStr(0)
                    Try
                        ProfileView = Alignment.ProfileViews.Add(ProfileViewName, HeightOf, {InsPnt.X, InsPnt.Y, 0}, ProfileViewStyle, ProfileViewBandSetStyle)

                        'Label Data-Band
                        If ProfileView.BandSet.Count > 0 Then
                            Dim iDataBand As Integer = -1
                            Dim DataBand As IAeccProfileViewBandSetItem = Nothing
                            For i As Integer = 0 To ProfileView.BandSet.Count - 1
                                Dim Band As IAeccProfileViewBandSetItem = ProfileView.BandSet.Item(i)
                                ' Like "*DataBands" matches any style object name ending in
                                ' DataBands, so only the first such band in the set is picked; it
                                ' is bound to the alignment's first profile.
                                If Band.BandStyle.ObjectName Like "*DataBands" Then
                                    iDataBand = i
                                    DataBand = Band
                                    DataBand.Profile1 = DataBand.Alignment.Profiles.Item(0)
                                    Exit For
                                End If
                            Next
                            ' Each further profile gets a copy of the data band, inserted directly
                            ' after the previous one with Gap 0. Example: with three profiles and
                            ' the data band at index 2, profile 1 goes to index 3 and profile 2 to
                            ' index 4, so profile order is kept.
                            If DataBand IsNot Nothing AndAlso DataBand.Alignment.Profiles.Count > 1 Then
                                For i As Integer = 1 To DataBand.Alignment.Profiles.Count - 1
                                    Dim newBand As IAeccProfileViewBandSetItem = ProfileView.BandSet.Insert(iDataBand + 1, DataBand.BandStyle, DataBand.Alignment, DataBand.Alignment.Profiles.Item(i), DataBand.Alignment.Profiles.Item(i))
                                    newBand.Gap = 0
                                    iDataBand += 1
                                Next
                            End If
                        End If

                        ProfileView.Description = "Höhenplanbeschriftung"
                        ' ret is set only when every step inside the Try succeeded; the Catch logs
                        ' the exception and clears ProfileView, which also skips the label step.
                        ret = ProfileView

                    Catch ex As Exception
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei ProfileView/Hoehenplanerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.createProfileView", ex)
                        ProfileView = Nothing
                    End Try
                    OK = ProfileView IsNot Nothing
                End If

                'Höhenplanbeschriftung
                If OK AndAlso ProfileView IsNot Nothing Then
                    'Override //Beschriftung entfernen, neuen Satz zuweisen
                    If ProfileViewLabelSetStyle IsNot Nothing AndAlso
                        ProfileView.Overrides IsNot Nothing AndAlso
                        ProfileView.Overrides.Count = Alignment.Profiles.Count Then

                        ' Labels are replaced only when the view holds one override per profile,
                        ' so index i of Overrides and of Profiles refer to the same profile.
                        For i As Integer = 0 To Alignment.Profiles.Count - 1
                            'Beschriftung entfernen
                            Dim ProfileLabels As IAeccProfileLabelGroups = Alignment.Profiles.Item(i).LabelGroups(ProfileView)
                            ' Label groups are removed from the highest index down so each Remove
                            ' leaves the lower indexes valid.
                            For j As Integer = ProfileLabels.Count - 1 To 0 Step -1
                                ProfileLabels.Remove(j)
                            Next
                            ' With the old labels gone, the label style set is imported into this
                            ' profile's override, and OverrideStyle is switched on so the view
                            ' uses it.
                            CType(ProfileView.Overrides, IAeccProfileOverrides).Item(i).ImportLabelSet(ProfileViewLabelSetStyle)
                            CType(ProfileView.Overrides, IAeccProfileOverrides).Item(i).OverrideStyle = True
                        Next
                    End If
                End If

                ' ret ends as the view whenever one exists at this point, whether or not the label
                ' step ran.
                If ProfileView IsNot Nothing Then ret = ProfileView
            Else
                ' Insufficient parameters are logged and Nothing is returned without touching the
                ' drawing.
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei ProfileView/Hoehenplanerstellung, unzureichende Parameterangaben bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.createProfileView")
                ret = Nothing
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Interactive entry point that turns the .NET document into its COM counterpart, gets the
        ''' matching AECC document, lets the user pick an alignment and an insertion point, and
        ''' creates a view. Returns the view as Object, or Nothing if the user cancels or anything
        ''' throws.
        ''' </summary>
        Public Shared Function createProfileView(ByRef AcadDoc As Document, ByVal ProfileStyleName As String) As Object

            Dim ProfileView As IAeccProfileView = Nothing
            Try
                '-----------------------------------------------------------
                Dim AcadDOCCom As IAcadDocument = TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(AcadDoc, False)

                ' The AECC document is looked up by the drawing's full path and name.
                Dim AeccDoc As IAeccDocument = HMapAeccDocHandling.getAeccDoc(AcadDOCCom.FullName, AcadDOCCom.Name)

                'Achse wählen
                Dim Alignment As IAeccAlignment = HMapAlignment.selectAlignment(AeccDoc)
                If Alignment IsNot Nothing Then
                    'Einfügepunkt
                    Dim InsPnt As Point3d
                    ' When getPoint does not return True, a cancel-type message is logged and
                    ' nothing is created.
                    If TORTERIOAcTools.getPoint(TORTERIOAcConn.AcadDocEditor_Current, "ProfileView/Hoehenplan Einfügepunkt: ", InsPnt) = True Then
                        ' The candidate name is the configured default, an underscore, the
                        ' alignment name and AutoNumberSuffix; because it ends in
                        ' AutoNumberSuffix, getProfileViewNameNext replaces that suffix with the
                        ' next free number.
                        Dim ProfileViewName As String = HMapProfileView.getProfileViewNameNext(AeccDoc.Sites, My.Settings.HMapDGMV2_ProfileViewNameDefault & "_" & Alignment.Name & AutoNumberSuffix)

                        ' The one name ProfileStyleName is used for view style, band style set and
                        ' label style set, and True lets missing styles be created.
                        Dim newPV As IAeccProfileView = createProfileView(AeccDoc, Alignment, ProfileViewName, InsPnt, ProfileStyleName, ProfileStyleName, ProfileStyleName, True)
                        If newPV IsNot Nothing Then
                            ProfileView = newPV
                        End If

                    Else
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Keine Einfuegepunkt ausgewählt", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.createProfileView", , TORTERIOTools.TORTERIOMessaging.MsgTypes.en_ComCancel)
                    End If
                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("Keine Achse/Alignment ausgewählt", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.createProfileView", , TORTERIOTools.TORTERIOMessaging.MsgTypes.en_ComCancel)
                End If

            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei ProfileView/Hoehenplanerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.createProfileView", ex)
            Finally
            End Try

            Return ProfileView
        End Function

        ''' <summary>
        ''' For each view of the profile's alignment, replaces the first profile-data band that
        ''' shows a profile of the same name with a band using NewProfileBandStyle, unless its style
        ''' name already matches. Returns True if at least one band was replaced, and False
        ''' otherwise or when the alignment is missing or has no views.
        ''' </summary>
        Public Shared Function updateProfileViews(ByRef Profile As IAeccProfile,
                                                  ByRef NewProfileBandStyle As IAeccBandProfileDataStyle) As Boolean
            Dim ret As Boolean = False
            If Profile.Alignment IsNot Nothing AndAlso
                CType(Profile.Alignment, IAeccAlignment).ProfileViews.Count > 0 Then

                For i As Integer = 0 To CType(Profile.Alignment, IAeccAlignment).ProfileViews.Count - 1
                    Dim ProfileView As IAeccProfileView = CType(Profile.Alignment, IAeccAlignment).ProfileViews.Item(i)

                    If ProfileView.BandSet.Count > 0 Then

                        For ii As Integer = 0 To ProfileView.BandSet.Count - 1
                            Dim Band As IAeccProfileViewBandSetItem = ProfileView.BandSet.Item(ii)

                            ' BandStyle is read through TypeDescriptor with TryCast, so a band
                            ' whose style does not cast to IAeccBandStyle is passed over instead
                            ' of failing.
                            Dim descriptorCollection As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(Band)
                            Dim PropertyBandStyle As System.ComponentModel.PropertyDescriptor = descriptorCollection("BandStyle")
                            Dim BandStyle As IAeccBandStyle = TryCast(PropertyBandStyle.GetValue(Band), IAeccBandStyle)
                            ' A band whose profile cannot be read is skipped.
                            Dim BandProfile As IAeccProfile = Nothing
                            Try
                                BandProfile = Band.Profile1
                            Catch ex As Exception
                            End Try
                            ' Profiles are matched by name, not by object identity.
                            If BandStyle IsNot Nothing AndAlso Band.BandStyle.Type = AeccBandStyleType.aeccBandProfileDataStyle AndAlso BandProfile IsNot Nothing AndAlso BandProfile.Name = Profile.Name Then
                                If Band.BandStyle.Name <> NewProfileBandStyle.Name Then
                                    ' The replacement goes in at ii + 1 and copies the old band's
                                    ' Gap and Location; removing index ii afterwards moves it into
                                    ' the old band's slot, so band order is kept.
                                    Dim newBand As IAeccProfileViewBandSetItem = ProfileView.BandSet.Insert(ii + 1, NewProfileBandStyle, Profile.Alignment, Profile, Profile)
                                    Debug.Print(Profile.PVIs.Count.ToString)

                                    newBand.Gap = Band.Gap

                                    newBand.Location = Band.Location

                                    ProfileView.BandSet.Remove(ii)
                                    ret = True
                                End If
                                ' Exit For ends the scan of this view after the first matching
                                ' band, whether or not it was replaced.
                                Exit For
                            End If

                        Next
                    End If
                Next
            Else
                ret = False
            End If

            Return ret

        End Function

        ''' <summary>
        ''' Makes the profile-data bands of each view of Alignment follow ProfileNamesSorted. Data
        ''' bands for profiles not in the list are removed, listed profiles get a band at the slot
        ''' matching their list position (moved by Swap or newly inserted), and gaps are reset.
        ''' Bands of other types are kept but still count in the slot positions. Always returns
        ''' True.
        ''' </summary>
        Public Shared Function updateProfileViews(ByRef Alignment As IAeccAlignment, ByRef ProfileNamesSorted() As String) As Boolean
            Dim ret As Boolean = True
            If Alignment IsNot Nothing AndAlso
                Alignment.ProfileViews IsNot Nothing AndAlso
                Alignment.ProfileViews.Count > 0 Then

                Dim GapFirstBand As Double = -1
                Dim GapOtherBands As Double = -1
                For i As Integer = 0 To Alignment.ProfileViews.Count - 1
                    Dim ProfileView As IAeccProfileView = Alignment.ProfileViews.Item(i)
                    Dim ProfileViewBandset As IAeccProfileViewBandSet = ProfileView.BandSet
                    If ProfileViewBandset IsNot Nothing Then

                        ' Bands are walked from the end so removing one does not shift the indexes
                        ' still to be visited.
                        For ii As Integer = ProfileViewBandset.Count - 1 To 0 Step -1

                            Dim ProfBand As IAeccProfileViewBandSetItem = ProfileViewBandset.Item(ii)
                            ' Gaps are sampled before any removal. Because the loop runs
                            ' backwards, GapOtherBands ends as the gap of band 1 and GapFirstBand as the gap
                            ' of band 0. Both are declared outside the view loop, so a view with a
                            ' single band keeps GapOtherBands from the previous view, or -1 if none was
                            ' seen.
                            If ii = 0 Then GapFirstBand = ProfBand.Gap Else GapOtherBands = ProfBand.Gap
                            Dim descriptorCollection As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(ProfileView.BandSet.Item(ii))
                            Dim PropertyBandStyle As System.ComponentModel.PropertyDescriptor = descriptorCollection("BandStyle")
                            Dim BandStyle As IAeccBandStyle = TryCast(PropertyBandStyle.GetValue(ProfileView.BandSet.Item(ii)), IAeccBandStyle)
                            ' Only bands whose style is a profile-data band style are candidates
                            ' for removal.
                            If BandStyle IsNot Nothing AndAlso BandStyle.Type = AeccBandStyleType.aeccBandProfileDataStyle Then

                                'vorhandene Profile/Profilansichtsbänder prüfen
                                Dim fndProfile As Boolean = False
                                ' A band is kept when its Profile1 name equals any listed name; a
                                ' band whose Profile1 cannot be read counts as not found and is
                                ' removed.
                                For Each Prof As String In ProfileNamesSorted
                                    Dim pp As IAeccProfile = Nothing
                                    Try
                                        pp = ProfBand.Profile1
                                    Catch ex As Exception

                                    End Try
                                    If pp IsNot Nothing AndAlso pp.Name = Prof Then
                                        fndProfile = True
                                        Exit For
                                    End If
                                Next

                                If Not fndProfile Then
                                    ProfileViewBandset.Remove(ii)
                                End If

                            End If

                        Next

                        ' iIns is the target slot: the position of the current name in
                        ' ProfileNamesSorted, starting at 0.
                        Dim iIns As Integer = -1
                        For Each Prof As String In ProfileNamesSorted
                            iIns = iIns + 1

                            Dim fndProfBand As Integer = -1
                            ' Finds the first band in the set, of any type, whose Profile1 carries
                            ' the current name.
                            For ii As Integer = 0 To ProfileViewBandset.Count - 1
                                Dim ProfBand As IAeccProfileViewBandSetItem = ProfileViewBandset.Item(ii)
                                Dim pp As IAeccProfile = Nothing
                                Try
                                    pp = ProfBand.Profile1
                                Catch ex As Exception

                                End Try
                                If pp IsNot Nothing AndAlso pp.Name = Prof Then
                                    fndProfBand = ii
                                    Exit For
                                End If
                            Next

                            If fndProfBand >= 0 Then
                                ' A band found at another slot gets the gap for its target slot
                                ' and is swapped into place. Example: names {A, B} and bands [B,
                                ' A]: A is found at 1 with iIns 0, gets GapFirstBand and is
                                ' swapped to give [A, B]; B is then found at 1, which equals iIns,
                                ' so only its gap is set.
                                If fndProfBand <> iIns Then
                                    'verschieben
                                    If iIns = 0 Then CType(ProfileViewBandset.Item(fndProfBand), IAeccProfileViewBandSetItem).Gap = GapFirstBand Else CType(ProfileViewBandset.Item(fndProfBand), IAeccProfileViewBandSetItem).Gap = GapOtherBands
                                    ProfileViewBandset.Swap(fndProfBand, iIns)
                                Else
                                    If fndProfBand = 0 Then CType(ProfileViewBandset.Item(fndProfBand), IAeccProfileViewBandSetItem).Gap = GapFirstBand Else CType(ProfileViewBandset.Item(fndProfBand), IAeccProfileViewBandSetItem).Gap = GapOtherBands
                                End If
                            Else
                                'einfügen
                                Dim bst As AeccBandStyle = getDataBandStyle(Alignment.Document, ProfileView.StyleName, True)
                                Dim pf As AeccProfile = Alignment.Profiles.Item(Prof)
                                ' Insert places the new band at its slot iIns.
                                Dim ProfBand As IAeccProfileViewBandSetItem = ProfileViewBandset.Insert(iIns, bst, Alignment, pf, pf)

                                Try

                                    ' A failure when setting the gap is ignored, so the inserted
                                    ' band stays in place even if its gap cannot be set.
                                    If iIns = 0 Then ProfBand.Gap = GapFirstBand Else ProfBand.Gap = GapOtherBands
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    End If
                Next
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Derives the next free profile view name for a name ending in AutoNumberSuffix; any other
        ''' name is returned unchanged, and a missing Sites or a blank name is logged and returned
        ''' as given.
        ''' </summary>
        Private Shared Function getProfileViewNameNext(ByVal Sites As IAeccSites,
                                                       ByVal ProfileViewName As String) As String
            Dim ret As String = ProfileViewName
            If Sites IsNot Nothing AndAlso
                ProfileViewName IsNot Nothing AndAlso
                ProfileViewName.Trim.Length > 0 Then

                If ProfileViewName.EndsWith(AutoNumberSuffix) Then
                    Try
                        ' Replace removes every occurrence of AutoNumberSuffix, leaving the base
                        ' that existing view names are compared against.
                        Dim nameBase As String = ProfileViewName.Replace(AutoNumberSuffix, "")

                        'nächsten Suffix ermitteln
                        Dim iSfx As Integer = -1
                        If Sites.Count > 0 Then
                            For i As Integer = 0 To Sites.Count - 1
                                Dim Site As IAeccSite = Sites.Item(i)
                                If Site.Alignments.Count > 0 Then
                                    For ii As Integer = 0 To Site.Alignments.Count - 1
                                        Dim Alignment As IAeccAlignment = Site.Alignments.Item(ii)
                                        ' Views are scanned across all sites and alignments, but
                                        ' only on alignments that have at least one profile.
                                        If Alignment.Profiles.Count > 0 Then
                                            For v As Integer = 0 To CType(Alignment.ProfileViews, IAeccProfileViews).Count - 1
                                                ' Names are compared case-insensitively by prefix;
                                                ' Mid is 1-based, so it takes the text right after
                                                ' the base, and Val reads its leading digits, giving
                                                ' 0 when there are none.
                                                If CType(Alignment.ProfileViews, IAeccProfileViews).Item(v).Name.ToUpper.StartsWith(nameBase.ToUpper) Then
                                                    Dim sfx As String = Mid(CType(Alignment.ProfileViews, IAeccProfileViews).Item(v).Name, nameBase.Length + 1)
                                                    Dim i0 As Integer = CInt(Val(sfx))
                                                    If i0 > iSfx Then iSfx = i0
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            Next
                        End If

                        ' The number is the highest suffix plus one, zero-padded to as many digits
                        ' as AutoNumberSuffix has X characters. Example: with three X characters
                        ' the format is "000"; if the highest suffix found is 4, the result is
                        ' base & "005", and with no match iSfx stays -1, so the result is base &
                        ' "000".
                        ret = nameBase & Format(iSfx + 1, Space(TORTERIOTools.TORTERIOString.TORTERIO_CharCount(AutoNumberSuffix, "X")).Replace(" ", "0"))

                    Catch ex As Exception
                        ' On an exception ret keeps the unchanged input name.
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei ProfileView/Hoehenplannamensermittlung", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getProfileViewNameNext", ex)

                    End Try
                End If
            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei ProfileView/Hoehenplan anlegen, unzureichende Parameterangaben bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getProfileViewNameNext")
            End If
            Return ret

        End Function


#Region "Autodesk COM Style-API"

        ''' <summary>
        ''' Each wrapper in this region asks HMapStyleHandling.getCreateStyle for StyleName in the
        ''' matching style collection of AeccDoc, optionally creating it. TryCast turns an object of
        ''' the wrong type into Nothing, and exceptions are logged and also give Nothing.
        ''' </summary>
        Friend Shared Function getStyle(ByRef AeccDoc As IAeccDocument, ByVal StyleName As String, ByVal createIfMissing As Boolean) As IAeccProfileViewStyle
            Dim ret As IAeccProfileViewStyle = Nothing
            Try
                ret = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.ProfileViewStyles, StyleName, createIfMissing), IAeccProfileViewStyle)
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Hoehenplanstilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getStyle")
            End Try

            Return ret
        End Function


        ''' <summary>
        ''' Same pattern over the profile view band style sets.
        ''' </summary>
        Friend Shared Function getBandStyleSet(ByRef AeccDoc As IAeccDocument, ByVal StyleSetName As String, ByVal createIfMissing As Boolean) As IAeccProfileViewBandStyleSet
            Dim ret As IAeccProfileViewBandStyleSet = Nothing
            Try
                ret = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.ProfileViewBandStyleSets, StyleSetName, createIfMissing), IAeccProfileViewBandStyleSet)
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Erstellung von Bandstilsatz", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getBandStyleSet")
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Looks up profile-data band styles, the kind updateProfileViews inserts for missing
        ''' bands.
        ''' </summary>
        Private Shared Function getDataBandStyle(ByRef AeccDoc As IAeccDocument, ByVal StyleName As String, ByVal createIfMissing As Boolean) As IAeccBandProfileDataStyle
            Dim ret As IAeccBandProfileDataStyle = Nothing
            Try
                ret = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.ProfileViewBandStyles.ProfileDataBandStyles, StyleName, createIfMissing), IAeccBandProfileDataStyle)
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Erstellung von Bandstil", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getDataBandStyle")
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same pattern over the horizontal geometry band styles.
        ''' </summary>
        Private Shared Function getHorGeomBandStyle(ByRef AeccDoc As IAeccDocument, ByVal StyleName As String, ByVal createIfMissing As Boolean) As IAeccBandHorizontalGeometryStyle
            Dim ret As IAeccBandHorizontalGeometryStyle = Nothing
            Try
                ret = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.ProfileViewBandStyles.HorizontalGeometryBandStyles, StyleName, createIfMissing), IAeccBandHorizontalGeometryStyle)
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Erstellung von Bandstil", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getHorGeomBandStyle")
            End Try

            Return ret
        End Function

#End Region

    End Class

End Class
