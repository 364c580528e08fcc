' Looks up Civil 3D alignments and their profiles in the active drawing through the AECC COM
' interop API, and builds profiles along an alignment either sampled from a surface or as straight
' tangents through surveyed points. Lookups walk every site's alignment collection and match by
' name, and several entry points first initialise HMapDGM with the running AutoCAD application and
' then take the active Civil document from it. HMapVermPoint carries a surveyed point with its
' station and its point on the alignment; callers set Station and PntOnAlignment before passing a
' keyed collection of these to the point-based createProfile, which sorts them by station and
' empties the collection. Failures are reported through the TORTERIO messaging calls and come back
' as Nothing, False or negative sentinel values rather than as exceptions.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Partial Public Class HMapDGMV2


    Partial Public Class HMapAlignment

        ''' <summary>
        ''' Prompts the user to pick a single alignment entity in the current AutoCAD document and
        ''' returns its COM wrapper, or Nothing if the pick yields no object; the AeccDoc argument
        ''' is not read.
        ''' </summary>
        Public Shared Function selectAlignment(ByRef AeccDoc As IAeccDocument) As IAeccAlignment
            selectAlignment = Nothing

            Dim Tract As Transaction = Nothing
            Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current
            ' The selection is filtered by the "AeccDbAlignment" geometry name, so only alignment
            ' entities can be picked; Tract starts as Nothing and is handed over ByRef.
            Dim tempAlignment As Autodesk.AutoCAD.DatabaseServices.DBObject = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.selectSingle_byGeomName(Tract, AcadDoc, "Achse/Alignment auswählen: ", "AeccDbAlignment", OpenMode.ForRead, True)

            If Not tempAlignment Is Nothing Then
                ' The managed DBObject is turned into the interop interface through its AcadObject
                ' property, so the caller gets the COM alignment rather than the database object.
                selectAlignment = CType(tempAlignment.AcadObject, IAeccAlignment)
            End If

        End Function

        ''' <summary>
        ''' Finds an alignment by name across all sites of the document, ignoring case through
        ''' ToUpper on both sides; returns Nothing when no site holds a match.
        ''' </summary>
        Public Shared Function getAlignmentByName(ByRef AeccDoc As IAeccDocument, Name As String) As IAeccAlignment
            getAlignmentByName = Nothing

            ' Exit For below leaves only the inner loop over alignments, so the search goes on
            ' through the remaining sites and a match in a later site replaces an earlier one.
            For i = 0 To AeccDoc.Sites.Count - 1
                Dim Site As IAeccSite = CType(AeccDoc.Sites.Item(i), IAeccSite)

                For j = 0 To Site.Alignments.Count - 1
                    If CType(Site.Alignments.Item(j), IAeccAlignment).Name.ToUpper = Name.ToUpper Then
                        getAlignmentByName = Site.Alignments.Item(j)
                        Exit For
                    End If

                Next

            Next


        End Function

        ''' <summary>
        ''' Returns the site whose alignment collection holds an alignment with the same name as the
        ''' given one, or Nothing; unlike getAlignmentByName, the comparison here is case-sensitive.
        ''' </summary>
        Public Shared Function getAlignmentSite(ByRef AeccDoc As IAeccDocument, ByRef Alignment As IAeccAlignment) As IAeccSite
            getAlignmentSite = Nothing

            Dim AlignmentName As String = Alignment.Name

            For i = 0 To AeccDoc.Sites.Count - 1
                Dim Site As IAeccSite = CType(AeccDoc.Sites.Item(i), IAeccSite)

                For j = 0 To Site.Alignments.Count - 1
                    ' Matching is by name only, not by object identity, so two alignments with the
                    ' same name in different sites cannot be told apart; as in the search above, a
                    ' later site overrides an earlier one.
                    If CType(Site.Alignments.Item(j), IAeccAlignment).Name = AlignmentName Then
                        getAlignmentSite = Site
                        Exit For
                    End If

                Next

            Next


        End Function

        ''' <summary>
        ''' Maps an entity's ObjectId to the ObjectId of the alignment it refers to, by reading a
        ''' property named "Alignment" from the entity's COM wrapper; it returns the default (null)
        ''' ObjectId when the entity exposes no such property, the property is empty or the handle
        ''' does not resolve.
        ''' </summary>
        Public Shared Function getAlignmentHandle(ByRef ObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            getAlignmentHandle = Nothing

            Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = CType(HMapDGM.getAeccApp(True).ActiveDocument, Autodesk.AECC.Interop.UiLand.IAeccDocument)
            ' HandleToObject expects the handle as a hexadecimal string, so the numeric handle
            ' value is converted with Hex; for example, handle value 255 becomes "FF".
            Dim Element As Autodesk.AutoCAD.Interop.Common.AcadEntity = CType(AeccDoc.HandleToObject(Hex(ObjID.Handle.Value)), Autodesk.AutoCAD.Interop.Common.AcadEntity)

            ' Properties are found through TypeDescriptor rather than a typed interface, so any
            ' entity type whose COM wrapper exposes an "Alignment" property works, without knowing
            ' its concrete type.
            Dim props As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(Element)
            Try

                If Not props.Item("Alignment") Is Nothing Then

                    Dim Alignment As Object = props("Alignment").GetValue(Element)

                    If Not Alignment Is Nothing Then
                        ' The alignment's COM handle is resolved in the same database as the input
                        ' ObjectId, and only a valid result is returned.
                        Dim tempObjID As ObjectId = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.getObjectIDByHandle(ObjID.Database, CType(Alignment, Autodesk.AutoCAD.Interop.Common.AcadEntity).Handle)
                        If tempObjID.IsValid Then
                            getAlignmentHandle = tempObjID
                        End If
                    End If

                    Debug.Print("")
                End If
            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' Looks up an alignment by name, ignoring case, and returns it as a managed Curve opened
        ''' for read in the caller's transaction, together with its start and end stations; the
        ''' function result is True only when the handle resolved to a Curve.
        ''' </summary>
        Public Shared Function getAlignmentByNameAsCurve(ByRef Tract As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, Name As String, ByRef RetCurve As Autodesk.AutoCAD.DatabaseServices.Curve, ByRef RetStartStation As Double, ByRef RetEndStation As Double) As Boolean
            getAlignmentByNameAsCurve = False
            Try
                Dim AcadApp As Autodesk.AutoCAD.Interop.AcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication)
                ' Init is called before getAeccApp on every call, so this function can be used
                ' without the caller having set up HMapDGM first.
                HMapDGM.Init(AcadApp)

                Dim AeccApp As IAeccApplication = HMapDGM.getAeccApp(True)
                Dim AeccDoc As IAeccDocument = CType(AeccApp.ActiveDocument, IAeccDocument)

                For i = 0 To AeccDoc.Sites.Count - 1
                    Dim Site As IAeccSite = CType(AeccDoc.Sites.Item(i), IAeccSite)

                    For j = 0 To Site.Alignments.Count - 1
                        If CType(Site.Alignments.Item(j), IAeccAlignment).Name.ToUpper = Name.ToUpper Then
                            Dim Alignment As IAeccAlignment = Site.Alignments.Item(j)

                            ' The COM handle string is hexadecimal; prefixing "&h" lets CLng parse
                            ' it, e.g. "1A3" becomes 419. If the object is not a Curve, the CType
                            ' throws and the catch below logs it and leaves the result False.
                            RetCurve = CType(TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.getObjectByHandle(Tract, AcadDocDB, CLng("&h" & Alignment.Handle), OpenMode.ForRead), Curve)
                            ' The station outputs are written only when a name matches, so on no
                            ' match the caller's ByRef variables keep their previous values.
                            RetStartStation = Alignment.StartingStation
                            RetEndStation = Alignment.EndingStation

                            getAlignmentByNameAsCurve = RetCurve IsNot Nothing
                            ' This leaves only the inner loop; a same-named alignment in a later
                            ' site overwrites the outputs.
                            Exit For
                        End If

                    Next

                Next

            Catch ex As Exception
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Error: " & ex.Message, "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getAlignmentByNameAsCurve", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            End Try


        End Function

        ''' <summary>
        ''' Finds a profile by name, ignoring case, on the alignment found by getAlignmentByName and
        ''' returns True with the profile in RetProfile; RetProfile is left untouched when nothing
        ''' matches or an error is logged.
        ''' </summary>
        Public Shared Function getProfileByName(AlignmentName As String, ProfileName As String, ByRef RetProfile As IAeccProfile) As Boolean
            getProfileByName = False

            Try

                Dim AcadApp As Autodesk.AutoCAD.Interop.AcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication)
                HMapDGM.Init(AcadApp)

                Dim AeccApp As IAeccApplication = HMapDGM.getAeccApp(True)
                Dim AeccDoc As IAeccDocument = CType(AeccApp.ActiveDocument, IAeccDocument)

                Dim Alignment As IAeccAlignment = getAlignmentByName(AeccDoc, AlignmentName)
                If Not Alignment Is Nothing Then

                    ' The loop does not stop at a match, so if several profiles share a name up to
                    ' case, the last one in the collection is returned.
                    For Each tempProfiles In Alignment.Profiles
                        If CType(tempProfiles, IAeccProfile).Name.ToUpper = ProfileName.ToUpper Then
                            RetProfile = CType(tempProfiles, IAeccProfile)
                            getProfileByName = True
                        End If
                    Next
                End If

            Catch ex As Exception
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Error: " & ex.Message, "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getProfileByName", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            End Try

        End Function

        ''' <summary>
        ''' Liefert die Elevation (Z-Wert) des Alignments am übergebenen Profil zur Station
        ''' </summary>
        ''' <param name="AlignmentName"></param>
        ''' <param name="ProfileName"></param>
        ''' <param name="Station"></param>
        ''' <returns>
        ''' Wert kleiner 0.0: Alignment oder Profile nicht gefunden
        ''' Wert kleiner gleich -2: Fehler
        ''' </returns>
        ''' <remarks></remarks>
        Public Shared Function getProfileElevByStation(AlignmentName As String, ProfileName As String, Station As Double) As Double
            ' Sentinel for "alignment or profile not found"; -2.0 is used when ElevationAt itself
            ' fails, so callers must check for these values before using the result as an
            ' elevation.
            getProfileElevByStation = -1.0

            Dim ActProfile As IAeccProfile = Nothing
            If getProfileByName(AlignmentName, ProfileName, ActProfile) Then
                Try
                    ' The station is passed to ElevationAt unchanged; a station outside the
                    ' profile's range raises an error here, which is logged and turned into -2.0.
                    getProfileElevByStation = ActProfile.ElevationAt(Station)
                Catch ex As Exception
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Error: " & ex.Message, "TORTERIO.HMap.HMapDGMV2.HMapAlignment.getProfileElevByStation", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                    getProfileElevByStation = -2.0
                End Try
            End If

        End Function

        ''' <summary>
        ''' Holds one surveyed point (keyed by its entity's handle) together with its station on an
        ''' alignment and its point on that alignment, with plan copies (Z set to 0) of both points
        ''' for horizontal distance checks.
        ''' </summary>
        Public Class HMapVermPoint

            Private pObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId
            ''' <summary>
            ''' pVermPntZ0 is fixed once in the constructor, so it always matches the point given
            ''' there.
            ''' </summary>
            Private pVermPnt As Autodesk.AutoCAD.Geometry.Point3d, pVermPntZ0 As Autodesk.AutoCAD.Geometry.Point3d
            Private pStation As Double
            ''' <summary>
            ''' pPntOnAlignmentZ0 is only set through the PntOnAlignment setter; until then both
            ''' fields hold the origin (0,0,0).
            ''' </summary>
            Private pPntOnAlignment As Autodesk.AutoCAD.Geometry.Point3d, pPntOnAlignmentZ0 As Autodesk.AutoCAD.Geometry.Point3d
            Private pPntName As String = ""

            ''' <summary>
            ''' Station and PntOnAlignment are not set here; Station stays 0 until the caller
            ''' assigns it, which matters because createProfile sorts points by Station.
            ''' </summary>
            Public Sub New(ByRef ObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByRef VermPnt As Autodesk.AutoCAD.Geometry.Point3d, PntName As String)
                pObjID = ObjID
                pVermPnt = VermPnt
                pVermPntZ0 = New Autodesk.AutoCAD.Geometry.Point3d(pVermPnt.X, pVermPnt.Y, 0)
                pPntName = PntName
            End Sub

            ''' <summary>
            ''' The key is the decimal text of the entity handle, and createProfile removes points
            ''' from its collection by this key, so such a collection must be filled using the same
            ''' key.
            ''' </summary>
            ReadOnly Property Key As String
                Get
                    Key = getKey(pObjID)
                End Get
            End Property
            ReadOnly Property Name As String
                Get
                    Name = pPntName
                End Get
            End Property
            ReadOnly Property VermPnt As Autodesk.AutoCAD.Geometry.Point3d
                Get
                    VermPnt = pVermPnt
                End Get
            End Property
            ReadOnly Property VermPntZ0 As Autodesk.AutoCAD.Geometry.Point3d
                Get
                    VermPntZ0 = pVermPntZ0
                End Get
            End Property
            Property Station As Double
                Get
                    Station = pStation
                End Get
                Set(value As Double)
                    pStation = value
                End Set
            End Property

            ''' <summary>
            ''' The setter also refreshes the Z=0 copy, so assigning this property is the only way
            ''' to keep PntOnAlignmentZ0 consistent.
            ''' </summary>
            Property PntOnAlignment As Autodesk.AutoCAD.Geometry.Point3d
                Get
                    PntOnAlignment = pPntOnAlignment
                End Get
                Set(value As Autodesk.AutoCAD.Geometry.Point3d)
                    pPntOnAlignment = value
                    pPntOnAlignmentZ0 = New Autodesk.AutoCAD.Geometry.Point3d(value.X, value.Y, 0)
                End Set
            End Property
            ReadOnly Property PntOnAlignmentZ0 As Autodesk.AutoCAD.Geometry.Point3d
                Get
                    PntOnAlignmentZ0 = pPntOnAlignmentZ0
                End Get
            End Property

            ''' <summary>
            ''' Horizontal (plan) distance between the surveyed point and its point on the
            ''' alignment, ignoring heights; e.g. VermPnt (3,4,10) and PntOnAlignment (0,0,2) give
            ''' 5.
            ''' </summary>
            Public Function getDistZ0() As Double
                getDistZ0 = pVermPntZ0.DistanceTo(pPntOnAlignmentZ0)
            End Function

            ''' <summary>
            ''' Shared so that collections can be keyed before or without building an HMapVermPoint;
            ''' for handle value 419 the key is "419" (decimal, not hexadecimal).
            ''' </summary>
            Public Shared Function getKey(ObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId) As String
                getKey = ObjID.Handle.Value.ToString
            End Function

        End Class

    End Class

    Partial Public Class HMapProfile
        ''' <summary>
        ''' Längenschnitt/Profil entlang eines Achs-/Alignmentobjektes mit Bezug zur Bestandsoberfläche erstellen
        ''' </summary>
        ''' <param name="AeccDoc"></param>
        ''' <param name="Alignment"></param>
        ''' <param name="Surface"></param>
        ''' <param name="ProfileName"></param>
        ''' <param name="ProfileStyleName"></param>
        ''' <returns>Längenschnitt/Profilobjekt, wenn erstellt, sonst "Nothing"</returns>
        ''' <remarks></remarks>
        Private Shared Function createProfile(ByRef AeccDoc As IAeccDocument,
                                              ByRef Alignment As IAeccAlignment,
                                              ByRef Surface As IAeccSurface,
                                              ProfileName As String, ProfileStyleName As String, createStylesIfMissing As Boolean) As IAeccProfile
            ' Returns an existing profile named ProfileName on the alignment, or creates an
            ' existing-ground profile sampled from the surface over the alignment's full station
            ' range. Each step runs only while ret is still True, so the first failure is logged
            ' and every later step is skipped, leaving the result Nothing.
            createProfile = Nothing

            Dim ret As Boolean = True

            '0. Parameterprüfung
            If ret Then
                ' All three objects are required; a missing one is reported once and no style
                ' lookup or profile creation happens.
                ret = Not AeccDoc Is Nothing AndAlso Not Alignment Is Nothing AndAlso Not Surface Is Nothing
                If Not ret Then TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Längenschnitt-/Profilerstellung, unzureichende Parameterangaben bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            End If

            '1. Profilbandbeschriftungsstil finden
            Dim ProfileStyle As IAeccProfileStyle = Nothing
            If ret Then
                Try
                    ' createStylesIfMissing is passed through unchanged to getStyle; a Nothing
                    ' result and an exception are both treated as a style failure.
                    ProfileStyle = getStyle(AeccDoc, ProfileStyleName, createStylesIfMissing)
                    If ProfileStyle Is Nothing Then
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Längenschnitt-/Profilerstellung (Stildefinition konnte nicht eingestellt werden", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                        ret = False
                    End If
                Catch ex As Exception
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Längenschnitt-/Profilerstellung (Stildefinition konnte nicht eingestellt werden", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                    ret = False
                End Try
            End If

            '2. Profil erstellt?
            If ret Then
                Try

                    '3. Profil suchen, wenn nicht existent anlegen
                    Dim Profile As IAeccProfile = getProfile(Alignment, ProfileName)
                    ' An existing profile of this name is returned as it is, without resampling it
                    ' from the surface or checking its type or style.
                    If Profile Is Nothing Then
                        'Anlegen eines bestandsorientierten Profils
                        Try
                            ' Sampling covers StartingStation to EndingStation of the alignment,
                            ' so the profile spans its whole length; the surface is passed by
                            ' name, not as an object.
                            Profile = Alignment.Profiles.AddFromSurface(ProfileName, AeccProfileType.aeccProfileExistingGround, ProfileStyle, Surface.Name, Alignment.StartingStation, Alignment.EndingStation, "0")
                            If Not Profile Is Nothing Then
                                ' Update is called before ShowLabels so that the profile is built
                                ' from the surface before labels are switched on.
                                Profile.Update()
                                Profile.ShowLabels = True
                            End If
                        Catch ex As Exception
                            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Profilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                            Profile = Nothing
                        End Try
                    End If

                    ' A failure inside the creation Try has already been logged and set Profile to
                    ' Nothing, so this adds a second, summarising message.
                    If Profile Is Nothing Then
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Profilerstellung (Fehler in vorangegangenen Modulen)", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                        ret = False
                        createProfile = Nothing
                    Else
                        createProfile = Profile
                    End If

                Catch ex As Exception
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Profilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                    ret = False
                End Try
            End If


        End Function

        ''' <summary>
        ''' Längenschnitt/Profil auf Basis einer übergebenen Punktkollektion erstellen
        ''' </summary>
        ''' <param name="AeccDoc"></param>
        ''' <param name="Alignment"></param>
        ''' <param name="PntColl"></param>
        ''' <param name="ProfileName"></param>
        ''' <param name="ProfileStyleName"></param>
        ''' <returns>Längenschnitt/Profilobjekt, wenn erstellt, sonst "Nothing"</returns>
        ''' <remarks></remarks>
        Private Shared Function createProfile(ByRef AeccDoc As IAeccDocument,
                                              ByRef Alignment As IAeccAlignment,
                                              ByRef PntColl As Collection,
                                              ProfileName As String, ProfileStyleName As String, createStylesIfMissing As Boolean) As IAeccProfile
            ' Returns an existing profile named ProfileName, or creates a finished-grade profile
            ' made of straight tangents through the given HMapVermPoint objects, ordered by their
            ' Station. When a new profile is made, PntColl is emptied, because the points are
            ' moved out of it while sorting.
            createProfile = Nothing

            Dim ret As Boolean = True

            '0. Parameterprüfung
            If ret Then
                ' At least two points are required, since a tangent needs a start and an end.
                ret = Not AeccDoc Is Nothing AndAlso Not Alignment Is Nothing AndAlso Not PntColl Is Nothing AndAlso PntColl.Count > 1
                If Not ret Then TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Längenschnitt-/Profilerstellung, unzureichende Parameterangaben bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
            End If

            '1. Profilbandbeschriftungsstil finden
            Dim ProfileStyle As IAeccProfileStyle = Nothing
            If ret Then
                Try
                    ProfileStyle = getStyle(AeccDoc, ProfileStyleName, createStylesIfMissing)
                    If ProfileStyle Is Nothing Then
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Längenschnitt-/Profilerstellung (Stildefinition konnte nicht eingestellt werden", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                        ret = False
                    End If
                Catch ex As Exception
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Längenschnitt-/Profilerstellung (Stildefinition konnte nicht eingestellt werden", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                    ret = False
                End Try
            End If

            '2. Profil erstellt?
            If ret Then
                Try

                    '3. Profil suchen, wenn nicht existent anlegen
                    Dim Profile As IAeccProfile = getProfile(Alignment, ProfileName)
                    If Profile Is Nothing Then
                        'Anlegen eines Profils aus den Vermessungspunkten
                        Try
                            ' The profile is added to the alignment before any point is processed,
                            ' so it exists even if no tangent is added later.
                            Profile = Alignment.Profiles.Add(ProfileName, AeccProfileType.aeccProfileFinishedGrade, ProfileStyle)

                            'Punkte aufnehmen
                            Dim HMapVermPointColl As New Collection
                            ' Selection sort: each pass picks the point with the smallest Station
                            ' still in PntColl and moves it to HMapVermPointColl, so the new
                            ' collection ends up in ascending station order.
                            While PntColl.Count > 0
                                Dim tempStation As Double = Double.MaxValue
                                Dim pnt As HMapAlignment.HMapVermPoint = Nothing
                                For Each vPntTemp As HMapAlignment.HMapVermPoint In PntColl
                                    ' The strict comparison keeps the first point found among
                                    ' equal stations; a point whose Station equals Double.MaxValue
                                    ' is never picked, and the loop ends through Exit While with
                                    ' it still in PntColl.
                                    If vPntTemp.Station < tempStation Then
                                        tempStation = vPntTemp.Station
                                        pnt = vPntTemp
                                    End If
                                Next
                                If Not pnt Is Nothing Then
                                    HMapVermPointColl.Add(pnt)
                                    ' Removal is by key, so PntColl must have been filled with
                                    ' each point keyed by its Key; otherwise Remove throws, the
                                    ' error is logged below, and the result is Nothing.
                                    PntColl.Remove(pnt.Key)
                                Else
                                    'kein Punkt gefunden -> Abbruch
                                    Exit While
                                End If
                            End While

                            ' Collection indexes start at 1, so the loop pairs items (1,2), (2,3),
                            ' … up to (Count-1, Count), one tangent per neighbouring pair.
                            If HMapVermPointColl.Count > 1 Then
                                For i As Integer = 1 To HMapVermPointColl.Count - 1
                                    Dim vPnt1 As HMapAlignment.HMapVermPoint = CType(HMapVermPointColl.Item(i), HMapAlignment.HMapVermPoint)
                                    Dim vPnt2 As HMapAlignment.HMapVermPoint = CType(HMapVermPointColl.Item(i + 1), HMapAlignment.HMapVermPoint)
                                    ' Pairs with equal stations are skipped with a message; e.g.
                                    ' stations 0, 10, 10, 25 give tangents 0–10 and 10–25, with
                                    ' the 10–10 pair reported, and each tangent runs from station
                                    ' and surveyed Z to station and surveyed Z.
                                    If vPnt2.Station > vPnt1.Station Then
                                        Profile.Entities.AddFixedTangent(New Double() {vPnt1.Station, vPnt1.VermPnt.Z}, New Double() {vPnt2.Station, vPnt2.VermPnt.Z})
                                    Else
                                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Stationierungen der Punkte (Pnt1: '" & vPnt1.Name & "' / Pnt2: '" & vPnt2.Name & "')", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                                    End If
                                Next
                            Else
                                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Sortierung der Vermessungspunkte nach Stationierung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                            End If

                            ' Reached even when fewer than two sorted points remain, so in that
                            ' case a profile without tangents is returned.
                            Profile.Update()
                            Profile.ShowLabels = True
                        Catch ex As Exception
                            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Profilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                            Profile = Nothing
                        End Try
                    End If

                    ' An existing profile found by getProfile is returned unchanged and PntColl is
                    ' not touched in that case.
                    If Profile Is Nothing Then
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Profilerstellung (Fehler in vorangegangenen Modulen)", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                        ret = False
                        createProfile = Nothing
                    Else
                        createProfile = Profile
                    End If

                Catch ex As Exception
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Profilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapProfile.createProfile", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.Undefined, False, Nothing)
                    ret = False
                End Try
            End If


        End Function


    End Class

End Class
