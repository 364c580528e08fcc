' Builds Civil 3D proposed profiles along an alignment, and looks up, names and edits them through
' the AECC COM interop. The createProfileBy... entry points check their inputs, derive a numbered
' name with getProfileNameNext, and pass on to createProfile with style creation enabled.
' createProfile resolves the style through getStyle, then either reuses an existing profile of
' that name or adds a new one and fills its PVIs from station/elevation pairs. createProfiles
' hands the document, style name, points and block names to the F_ProfileCreate dialog, and
' getHMapObjCacheData and saveHMapObjCacheData read and write a profile's name and style, found
' from an ObjectId handle in the active document. Failures are reported through MessageAdd and end
' in Nothing or unchanged values rather than thrown exceptions.
Option Explicit On
Imports TORTERIO.HMap.HMapDGMV2.HMapStyleHandling
Imports TORTERIO.HMap.HMapDGM
Imports System.Windows.Forms
Imports TORTERIO.TORTERIOTools.TORTERIOTypeConversion
Imports TORTERIO.TORTERIOTools.TORTERIOSpatial
Imports TORTERIO.TORTERIOTools.TORTERIOString
Imports TORTERIO.HMap.HMapDGMV2.HMapAeccDocHandling

Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcConn
Imports TORTERIO.TORTERIOAcadConn.AcadVersionSpecific
Partial Public Class HMapDGMV2
    Partial Public Class HMapProfile
        ''' <summary>
        ''' Adds a proposed profile to Alignment from Stations, where each Point2d holds the station
        ''' in X and the elevation in Y. At least two stations are required. It returns Nothing and
        ''' logs a message when the input, the style lookup or the creation fails. If the alignment
        ''' already has a profile with that name, ignoring case, that profile is returned as it is
        ''' and Stations are not applied.
        ''' </summary>
        Private Shared Function createProfile(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, ByRef Alignment As Autodesk.AECC.Interop.Land.IAeccAlignment, ByRef Stations As Autodesk.AutoCAD.Geometry.Point2dCollection, ByVal ProfileName As String, ByVal ProfileStyleName As String, ByVal createStylesIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccProfile
            Dim Profile As Autodesk.AECC.Interop.Land.IAeccProfile = Nothing

            ' doContinue gates each stage, so later steps run only when all earlier ones
            ' succeeded. A failed stage logs once and the function falls through to return
            ' Nothing.
            Dim doContinue As Boolean = True
            If doContinue Then
                doContinue = (Not AeccDoc Is Nothing) AndAlso (Not Alignment Is Nothing) AndAlso
                             (Not Stations Is Nothing) AndAlso (Stations.Count > 1)
                If Not doContinue Then MessageAdd("Fehler bei Längenschnitt-/Profilerstellung, unzureichende Parameterangaben bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile")
            End If

            Dim ProfileStyle As Autodesk.AECC.Interop.Land.IAeccProfileStyle = Nothing
            If doContinue Then
                Try
                    ' The style is resolved before checking for an existing profile, so a missing
                    ' style stops the function even when a profile of that name already exists.
                    ' createStylesIfMissing is passed straight through to getStyle.
                    ProfileStyle = getStyle(AeccDoc, ProfileStyleName, createStylesIfMissing)
                    If ProfileStyle Is Nothing Then
                        MessageAdd("Fehler bei Längenschnitt-/Profilerstellung (Stildefinition konnte nicht eingestellt werden", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile")
                        doContinue = False
                    End If
                Catch ex As Exception
                    MessageAdd("Fehler bei Längenschnitt-/Profilerstellung (Stildefinition konnte nicht eingestellt werden", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", ex)
                    doContinue = False
                End Try
            End If

            If doContinue Then
                Try
                    ' The lookup by name comes first; only when nothing matches is a new profile
                    ' added and filled with PVIs.
                    Dim newProfile As Autodesk.AECC.Interop.Land.IAeccProfile = getProfile(Alignment, ProfileName)

                    If newProfile Is Nothing Then
                        Try
                            Try
                                ' An exception from Add is swallowed here; newProfile then stays
                                ' Nothing and is reported by the check that follows the outer
                                ' block.
                                newProfile = Alignment.Profiles.Add(ProfileName, Autodesk.AECC.Interop.Land.AeccProfileType.aeccProfileProposed, ProfileStyle)
                            Catch ex As Exception
                            End Try
                            If Not newProfile Is Nothing Then
                                ' Added1Pnt marks whether the first station has been taken.
                                ' StationLast holds the last station actually added, and every
                                ' later station is compared against it.
                                Dim Added1Pnt As Boolean = False
                                Dim StationLast As Autodesk.AutoCAD.Geometry.Point2d
                                AcSendMessage("", True)
                                For Each Station As Autodesk.AutoCAD.Geometry.Point2d In Stations
                                    ' The first station is always added, without the spacing or
                                    ' zero checks applied to the rest.
                                    If Not Added1Pnt Then
                                        Added1Pnt = True
                                        StationLast = Station
                                        Try
                                            newProfile.PVIs.Add(Station.X, Station.Y, Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccProfilePVICurveTypeArc, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                                        Catch ex As Exception
                                            MessageAdd("Fehler bei Stationierungen der Punkte (Stationierung: " & Format(Station.X, "0.000") & ")", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", ex)
                                        End Try
                                    Else
                                        Try
                                            ' A later station is added only if it lies more than
                                            ' 0.01 beyond the last added one and neither station
                                            ' nor elevation is exactly zero. For example, with a
                                            ' last station of 10.000, 10.005 is skipped and 10.020
                                            ' is added. Skipped stations do not move StationLast.
                                            If Station.X > (StationLast.X + 0.01) AndAlso Station.X <> 0.0# AndAlso Station.Y <> 0.0# Then
                                                ' A station that overshoots the alignment end by
                                                ' less than 0.001 is clamped to EndingStation, so an
                                                ' ending of 250.0 and a station of 250.0004 give a
                                                ' PVI at 250.0. Larger overshoots are passed as they
                                                ' are.
                                                If Station.X > Alignment.EndingStation AndAlso _
                                                    Math.Abs(Station.X - Alignment.EndingStation) < 0.001 Then
                                                    newProfile.PVIs.Add(Alignment.EndingStation, Station.Y, Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccProfilePVICurveTypeArc, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                                                Else
                                                    newProfile.PVIs.Add(Station.X, Station.Y, Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccProfilePVICurveTypeArc, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                                                End If
                                                StationLast = Station
                                                AcSendMessage(vbCr & "Station: " & Format(Station.X, "0.000"))
                                            ElseIf Station.X > StationLast.X Then

                                                'ignoriere Station wenn selbe Stationierung wie letzter oder Stationierung < 0
                                            End If
                                        Catch ex As Exception
                                            ' Errors are caught per station, so one failing PVI is
                                            ' logged and the loop goes on with the next one.
                                            MessageAdd("Fehler bei Profilerstellung (Stationierung: " & Format(Station.X, "0.000") & ")", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", ex)
                                        End Try
                                    End If
                                Next
                                ' Update and ShowLabels run once, after all PVIs are in. An
                                ' exception here drops into the outer Catch, which discards
                                ' newProfile so the function returns Nothing.
                                newProfile.Update()
                                newProfile.ShowLabels = True
                            End If
                        Catch ex As Exception
                            MessageAdd("Fehler bei Profilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", ex)
                            newProfile = Nothing
                        End Try
                    End If

                    ' This check covers both a failed Add and an exception while filling the
                    ' profile.
                    If newProfile Is Nothing Then
                        MessageAdd("Fehler bei Profilerstellung (Fehler in vorangegangenen Modulen)", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile")
                        doContinue = False
                        Profile = Nothing
                        Exit Function
                    End If

                    Profile = newProfile
                Catch ex As Exception
                    MessageAdd("Fehler bei Profilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", ex)
                    doContinue = False
                End Try
            End If

            Return Profile
        End Function
        ''' <summary>
        ''' Looks up the surface by name, derives the next profile name and passes the surface to
        ''' the createProfile overload that takes one, with style creation enabled. Each failure
        ''' path logs a message and returns Nothing.
        ''' </summary>
        Friend Shared Function createProfileBySurface(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, _
                                                       ByRef Alignment As Autodesk.AECC.Interop.Land.IAeccAlignment, _
                                                       ByVal SurfaceName As String, _
                                                       ByVal ProfileName As String, ByVal ProfileStyleName As String) As Autodesk.AECC.Interop.Land.IAeccProfile
            createProfileBySurface = Nothing
            Try
                If (Not AeccDoc Is Nothing) AndAlso (Not Alignment Is Nothing) Then
                    Dim Surface As Autodesk.AECC.Interop.Land.IAeccSurface = HMapSurface.getSurfaceByName(AeccDoc, SurfaceName)
                    If Not Surface Is Nothing Then
                        ' getProfileNameNext changes the name only when it ends with
                        ' AutoNumberSuffix; otherwise ProfileName is used unchanged.
                        Dim newProfileNname As String = getProfileNameNext(AeccDoc.Sites, ProfileName)
                        '^f/hre das Profil ein
                        Dim newProfile As Autodesk.AECC.Interop.Land.IAeccProfile = HMapProfile.createProfile(AeccDoc, Alignment, Surface, newProfileNname, ProfileStyleName, True)
                        If Not newProfile Is Nothing Then
                            createProfileBySurface = newProfile
                        Else
                            MessageAdd("Fehler bei Profil/Längenschnitterstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfilesBySurface")
                        End If
                    Else
                        MessageAdd("Angegebenes Dgm ('" & SurfaceName & "') existiert nicht oder ist nicht selektierbar", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfilesBySurface")
                    End If
                Else
                    MessageAdd("Unzureichende Parameter bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfilesBySurface")
                End If
            Catch ex As Exception
                MessageAdd("Unbekannter Fehler bei Profilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfilesBySurface", ex)
            Finally
            End Try
            Return createProfileBySurface
        End Function
        ''' <summary>
        ''' Requires a points Collection with at least two entries, then derives the next name and
        ''' calls the createProfile overload taking a Collection, creating the style if it is
        ''' missing. Returns Nothing if anything fails.
        ''' </summary>
        Friend Shared Function createProfileByPoints(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, _
                                                       ByRef Alignment As Autodesk.AECC.Interop.Land.IAeccAlignment, _
                                                       ByRef PntColl As Collection, _
                                                       ByVal ProfileName As String, ByVal ProfileStyleName As String) As Autodesk.AECC.Interop.Land.IAeccProfile
            createProfileByPoints = Nothing
            Try
                If (Not AeccDoc Is Nothing) AndAlso (Not Alignment Is Nothing) AndAlso _
                   (Not PntColl Is Nothing) AndAlso (PntColl.Count > 1) Then
                    Dim newProfileNname As String = getProfileNameNext(AeccDoc.Sites, ProfileName)
                    '^f/hre das Profil ein
                    Dim newProfile As Autodesk.AECC.Interop.Land.IAeccProfile = HMapProfile.createProfile(AeccDoc, Alignment, PntColl, newProfileNname, ProfileStyleName, True)
                    If Not newProfile Is Nothing Then
                        createProfileByPoints = newProfile
                    End If
                Else
                    MessageAdd("Unzureichende Parameter bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfilesBySurface")
                End If
            Catch ex As Exception
                MessageAdd("Unbekannter Fehler bei Profilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfilesBySurface", ex)
            Finally
            End Try
            Return createProfileByPoints
        End Function
        ''' <summary>
        ''' Applies the same check as createProfile (two or more stations), derives the next profile
        ''' name and calls createProfile with createStylesIfMissing set to True. A name without
        ''' AutoNumberSuffix is not numbered, so a plain name that matches an existing profile makes
        ''' createProfile return that profile unchanged.
        ''' </summary>
        Friend Shared Function createProfileByStations(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, _
                                                       ByRef Alignment As Autodesk.AECC.Interop.Land.IAeccAlignment, _
                                                       ByRef Stations As Autodesk.AutoCAD.Geometry.Point2dCollection, _
                                                       ByVal ProfileName As String, ByVal ProfileStyleName As String) As Autodesk.AECC.Interop.Land.IAeccProfile
            createProfileByStations = Nothing
            Try
                If (Not AeccDoc Is Nothing) AndAlso (Not Alignment Is Nothing) AndAlso _
                   (Not Stations Is Nothing) AndAlso (Stations.Count > 1) Then
                    Dim newProfileNname As String = getProfileNameNext(AeccDoc.Sites, ProfileName)
                    '^f/hre das Profil ein
                    Dim newProfile As Autodesk.AECC.Interop.Land.IAeccProfile = HMapProfile.createProfile(AeccDoc, Alignment, Stations, newProfileNname, ProfileStyleName, True)
                    If Not newProfile Is Nothing Then
                        createProfileByStations = newProfile
                    End If
                Else
                    MessageAdd("Unzureichende Parameter bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfilesBySurface")
                End If
            Catch ex As Exception
                MessageAdd("Unbekannter Fehler bei Profilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfilesBySurface", ex)
            Finally
            End Try
            Return createProfileByStations

        End Function
        ''' <summary>
        ''' Resolves the COM and Civil documents for AcadDoc, places an F_ProfileCreate dialog over
        ''' the AutoCAD main window and shows it modally only if Init accepts the inputs.
        ''' </summary>
        Public Shared Function createProfiles(ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                               ByVal ProfileStyleName As String, _
                                               ByRef VermPnts As Collection, _
                                               ByVal BlNamesWithHOEHE As String) As Collection
            createProfiles = Nothing
            Dim F_ProfileCreate As F_ProfileCreate = Nothing
            Try
                Dim AcadDocCOM As Autodesk.AutoCAD.Interop.IAcadDocument = getAcadDocCOM(AcadDoc)
                ' The Civil document is located by the drawing's full path and name, both taken
                ' from its COM counterpart.
                Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = getAeccDoc(AcadDocCOM.FullName, AcadDocCOM.Name)
                F_ProfileCreate = New F_ProfileCreate
                F_ProfileCreate.setLocation(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow)
                If F_ProfileCreate.Init(AcadDoc, AeccDoc, ProfileStyleName, VermPnts, BlNamesWithHOEHE) Then
                    F_ProfileCreate.ShowDialog()
                End If
            Catch ex As Exception
                MessageAdd("Unbekannter Fehler bei Profilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfiles", ex)
            Finally
                ' Finally disposes the form whether Init failed, the dialog closed or an exception
                ' occurred. The Disposing check avoids a second Dispose while one is already in
                ' progress.
                If Not F_ProfileCreate Is Nothing Then
                    If Not F_ProfileCreate.Disposing Then F_ProfileCreate.Dispose()
                    F_ProfileCreate = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' When ProfileName ends with AutoNumberSuffix, returns the base name plus one more than
        ''' the highest number already used by any profile of any alignment in any site. Any other
        ''' name is returned unchanged. A Nothing Sites or a blank name is logged and also returned
        ''' unchanged.
        ''' </summary>
        Private Shared Function getProfileNameNext(ByVal Sites As Autodesk.AECC.Interop.Land.IAeccSites, ByVal ProfileName As String) As String
            Dim ProfileNameNext As String = ProfileName
            If Not Sites Is Nothing AndAlso _
                Not ProfileName Is Nothing AndAlso ProfileName.Trim.Length > 0 Then
                If ProfileName.EndsWith(AutoNumberSuffix) Then
                    Try
                        ' Replace strips every occurrence of the suffix, not just the trailing
                        ' one.
                        Dim ProfileNameBase As String = ProfileName.Replace(AutoNumberSuffix, "")
                        Dim ProfileNameNumber As Integer = -1
                        If Sites.Count > 0 Then
                            For i As Integer = 0 To Sites.Count - 1
                                Dim Site As Autodesk.AECC.Interop.Land.IAeccSite = Sites.Item(i)
                                If Site.Alignments.Count > 0 Then
                                    For ii As Integer = 0 To Site.Alignments.Count - 1
                                        Dim Alignment As Autodesk.AECC.Interop.Land.IAeccAlignment = Site.Alignments.Item(ii)
                                        If Alignment.Profiles.Count > 0 Then
                                            For iii As Integer = 0 To Alignment.Profiles.Count - 1
                                                ' The prefix match ignores case, so a base of
                                                ' "prof_" matches an existing "PROF_007".
                                                If Alignment.Profiles.Item(iii).Name.ToUpper.StartsWith(ProfileNameBase.ToUpper) Then
                                                    Dim ProfileNumber As String = Mid(Alignment.Profiles.Item(iii).Name, ProfileNameBase.Length + 1)
                                                    ' Val reads the leading numeric part of the
                                                    ' remainder and gives 0 for non-numeric text or an
                                                    ' empty remainder. A profile named exactly as the
                                                    ' base therefore counts as number 0, and the next
                                                    ' name gets 1. For example, remainders "003" and "x"
                                                    ' give 3 and 0, so the maximum is 3.
                                                    Dim ProfileNumberInt As Integer = CInt(Val(ProfileNumber))
                                                    If ProfileNumberInt > ProfileNameNumber Then

                                                        ProfileNameNumber = ProfileNumberInt
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            Next
                        End If
                        ' The pad width is the TORTERIO_CharCount of "X" in the suffix. With width
                        ' 3, no match gives base & "000" (start value -1 + 1), and a highest match
                        ' of 4 gives base & "005".
                        ProfileNameNext = ProfileNameBase & _
                       Format(ProfileNameNumber + 1, Space(TORTERIO_CharCount(AutoNumberSuffix, "X")).Replace(" ", "0"))
                    Catch ex As Exception
                        ' An exception anywhere in the scan leaves ProfileNameNext as the
                        ' unchanged input name.
                        MessageAdd("Fehler bei Gebietsnamensermittlung", "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getAlignmentNameNext", ex)
                    End Try
                End If
            Else
                MessageAdd("Fehler bei Gebietsauswahl/-anlegen, unzureichende Parameterangaben bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getAlignmentNameNext")
            End If
            getProfileNameNext = ProfileNameNext
        End Function
        ''' <summary>
        ''' Builds the default name setting &amp; "_" &amp; alignment name &amp; "_" &amp; surface
        ''' name. The surface name is empty when Surface is Nothing, so the result then ends with
        ''' "_". Alignment must not be Nothing. With AddAutoNumber set, the suffix is appended and
        ''' resolved to the next free number through getProfileNameNext.
        ''' </summary>
        Public Shared Function getProfileName(ByRef Sites As Autodesk.AECC.Interop.Land.IAeccSites, _
                                              ByRef Alignment As Autodesk.AECC.Interop.Land.IAeccAlignment, _
                                              ByRef Surface As Autodesk.AECC.Interop.Land.IAeccSurface, _
                                              ByVal AddAutoNumber As Boolean) As String
            Dim SurfaceName As String = ""
            If Not Surface Is Nothing Then SurfaceName = Surface.Name

            getProfileName = My.Settings.HMapDGMV2_ProfileNameDefault & "_" & _
                                      Alignment.Name & "_" & SurfaceName
            If AddAutoNumber Then
                getProfileName = getProfileNameNext(Sites, getProfileName & "_" & AutoNumberSuffix)
            End If
        End Function
        ''' <summary>
        ''' Returns the first profile of Alignment whose name equals ProfileName, ignoring case, or
        ''' Nothing. Only the search name is trimmed, not the existing names. Alignment and
        ''' ProfileName must not be Nothing.
        ''' </summary>
        Private Shared Function getProfile(ByRef Alignment As Autodesk.AECC.Interop.Land.IAeccAlignment, ByVal ProfileName As String) As Autodesk.AECC.Interop.Land.IAeccProfile
            Dim Profile As Autodesk.AECC.Interop.Land.IAeccProfile = Nothing
            'suche Profil in Schleife
            If Not Alignment.Profiles Is Nothing AndAlso Alignment.Profiles.Count > 0 Then
                For i As Integer = 0 To Alignment.Profiles.Count - 1
                    If Alignment.Profiles.Item(i).Name.ToUpper = ProfileName.Trim.ToUpper Then
                        Profile = Alignment.Profiles.Item(i)
                        Exit For
                    End If
                Next
            End If
            getProfile = Profile
        End Function
        ''' <summary>
        ''' Walks the band set of ProfileView and returns the first item whose band style is of data
        ''' type and whose Profile1 has the same name as Profile. Returns Nothing if none matches or
        ''' either argument is Nothing.
        ''' </summary>
        Private Shared Function getDataBandSetItem(ByRef ProfileView As Autodesk.AECC.Interop.Land.IAeccProfileView, _
                                                   ByRef Profile As Autodesk.AECC.Interop.Land.IAeccProfile) _
                                                   As Autodesk.AECC.Interop.Land.IAeccProfileViewBandSetItem

            getDataBandSetItem = Nothing
            If Not Profile Is Nothing AndAlso Not ProfileView Is Nothing Then

                For i As Integer = 0 To ProfileView.BandSet.Count - 1
                    Dim bandSetItem As Autodesk.AECC.Interop.Land.IAeccProfileViewBandSetItem = ProfileView.BandSet.Item(i)
                    Try
                        ' BandStyle is read through a TypeDescriptor property descriptor of the
                        ' COM object rather than a typed member. TryCast yields Nothing if the
                        ' value is not an IAeccBandStyle.
                        Dim objDescriptorCollBandSetItem As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(ProfileView.BandSet.Item(i))

                        'Process BandStyle
                        Dim propDescriptorCurBandStyle As System.ComponentModel.PropertyDescriptor = objDescriptorCollBandSetItem.Item("BandStyle")
                        Dim bandStyle As Autodesk.AECC.Interop.Land.IAeccBandStyle = _
                            TryCast(propDescriptorCurBandStyle.GetValue(ProfileView.BandSet.Item(i)), Autodesk.AECC.Interop.Land.IAeccBandStyle)
                        ' Exceptions for a single item, such as one without Profile1, are
                        ' swallowed and that item is skipped.
                        If Not bandStyle Is Nothing AndAlso bandStyle.Type = Autodesk.AECC.Interop.Land.AeccBandStyleType.aeccBandStyleTypeData _
                        AndAlso bandSetItem.Profile1.Name = Profile.Name Then getDataBandSetItem = bandSetItem : Exit Function
                    Catch ex As Exception
                    End Try

                Next
            End If
        End Function
        ''' <summary>
        ''' Fetches a profile style by name from LandProfileStyles through getCreateStyle, creating
        ''' it when createIfMissing is True. Returns Nothing if the result is not a profile style or
        ''' if an exception occurs, which is logged.
        ''' </summary>
        Friend Shared Function getStyle(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, ByVal StyleName As String, ByVal createIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccProfileStyle
            getStyle = Nothing
            Try
                getStyle = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.LandProfileStyles, StyleName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccProfileStyle)
            Catch ex As Exception
                MessageAdd("Fehler bei Längenschnitt-/Profilstilauswahl bzw. -erstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.getStyle")
            End Try
        End Function
        ''' <summary>
        ''' Follows the same pattern as getStyle, but works on ProfileLabelStyleSets and casts the
        ''' result to a profile label style set.
        ''' </summary>
        Friend Shared Function getLabelStyleSet(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, ByVal StyleSetName As String, ByVal createIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccProfileLabelStyleSet
            getLabelStyleSet = Nothing
            Try
                getLabelStyleSet = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.ProfileLabelStyleSets, StyleSetName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccProfileLabelStyleSet)
            Catch ex As Exception
                MessageAdd("Fehler bei Längenschnitt-/Profilstilsatzauswahl bzw. -erstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.getLabelStyleSet")
            End Try
        End Function
        ''' <summary>
        ''' Fills Name, StyleName and StyleNameList (every profile style name, keyed by itself) for
        ''' the profile behind ObjID in the active Civil document. Returns True in every path, so
        ''' failures show only as messages and unchanged ByRef arguments.
        ''' </summary>
        Public Shared Function getHMapObjCacheData(ByRef ObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                                                    ByRef Name As String, ByRef StyleName As String, _
                                                                    ByRef StyleNameList As Collection) As Boolean
            getHMapObjCacheData = True
            Try
                Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = getAeccApp.ActiveDocument
                ' The AutoCAD handle value is turned into its hex string form, which
                ' HandleToObject takes to find the COM object.
                Dim Profile As Autodesk.AECC.Interop.Land.IAeccProfile = AeccDoc.HandleToObject(Hex(ObjID.Handle.Value))
                If Not Profile Is Nothing Then
                    Name = Profile.Name
                    StyleName = Profile.StyleName
                    StyleNameList = New Collection
                    For Each s As Autodesk.AECC.Interop.Land.IAeccProfileStyle In AeccDoc.LandProfileStyles
                        ' Using the name as the key makes Add throw on a duplicate style name. The
                        ' Catch then logs it and StyleNameList stays partly filled.
                        StyleNameList.Add(s.Name, s.Name)
                    Next
                Else
                    MessageAdd("Fehler bei Einlesen der Profile/Längenschnitt-Eigenschaften (Main)", "TORTERIO.HMap.HMapDGMV2.HMapProfile.getHMapObjCacheData", MsgTypes.Exclamation Or MsgTypes.OKOnly)
                End If
            Catch ex As Exception
                MessageAdd("Fehler bei Einlesen der Profile/Längenschnitt-Eigenschaften", "TORTERIO.HMap.HMapDGMV2.HMapProfile.getHMapObjCacheData", ex)
            End Try
        End Function
        ''' <summary>
        ''' Writes Name and StyleName back to the profile behind ObjID in the active Civil document.
        ''' Only values that differ are changed, and Update is called only when something changed.
        ''' Returns True in every path; failures are only logged.
        ''' </summary>
        Public Shared Function saveHMapObjCacheData(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                                     ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, _
                                                     ByRef ObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                                     ByRef Name As String, ByRef StyleName As String) As Boolean
            saveHMapObjCacheData = True
            Try
                Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = getAeccApp.ActiveDocument
                Dim Profile As Autodesk.AECC.Interop.Land.IAeccProfile = AeccDoc.HandleToObject(Hex(ObjID.Handle.Value))
                If Not Profile Is Nothing Then
                    Dim DoUpdate As Boolean = False
                    If Profile.Name <> Name Then
                        Profile.Name = Name
                        DoUpdate = True
                    End If
                    If Profile.StyleName <> StyleName Then
                        ' The style is looked up with createIfMissing set to False, so a style
                        ' name that is not in the drawing is not created here.
                        Profile.Style = getStyle(AeccDoc, StyleName, False)
                        DoUpdate = True
                    End If
                    If DoUpdate Then Profile.Update()
                Else
                    MessageAdd("Fehler bei Sichern der Profile/Längenschnitt-Eigenschaften", "TORTERIO.HMap.HMapDGMV2.HMapProfile.saveHMapObjCacheData")
                End If
            Catch ex As Exception
                MessageAdd("Fehler bei Sichern der Profile/Längenschnitt-Eigenschaften", "TORTERIO.HMap.HMapDGMV2.HMapProfile.saveHMapObjCacheData", ex)
            End Try
        End Function
    End Class
End Class
