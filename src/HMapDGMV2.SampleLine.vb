' Creates Civil 3D sample lines from AutoCAD polylines that the user picks along a picked
' alignment, finds or creates sample line and section styles by name, and reads and writes a
' sample line's name and styles for a property cache. createSampleLinesByPolyline runs the
' interactive loop: one transaction, one alignment chosen once, then repeated curve picks, each
' named by getSamplelineNameNext before createSamplelineByPolyline builds it. Each style getter
' hands a different style collection of the COM document to HMapStyleHandling.getCreateStyle and
' reports failures through TORTERIOMessaging instead of throwing. getHMapObjCacheData and
' saveHMapObjCacheData are a read/write pair over the same values, and both find the object by its
' handle in the active Civil 3D document.
Imports TORTERIO.TORTERIOTools

Partial Public Class HMapDGMV2

    Partial Public Class HMapSampleLine


#Region "HMapCreate"

        ''' <summary>
        ''' Returns Nothing if no alignment is chosen, if the first pick is cancelled, or if the
        ''' first creation fails; otherwise it returns a Collection of the created sample lines
        ''' keyed by name. The loop ends on the first empty pick or failed creation. The "no
        ''' polyline" message appears only while nothing has been created, so cancelling after one
        ''' or more lines ends quietly. An exception is caught and logged, and whatever was
        ''' collected before it is still returned.
        ''' </summary>
        Public Shared Function createSampleLinesByPolyline(ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, ProfileStyleName As String) As Microsoft.VisualBasic.Collection
            Dim SampleLines As Microsoft.VisualBasic.Collection = Nothing

            ' The transaction is passed to the curve selection, which opens the picked curve
            ' ForRead. It is committed on the normal path even when no alignment was chosen. After
            ' an exception the Using block disposes it without a commit.
            Using TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = AcadDoc.TransactionManager.StartTransaction()

                Try

                    'Selektieren der Autodesk Civil3D Achse/Alignment
                    Dim AcadDocCOM As Autodesk.AutoCAD.Interop.IAcadDocument = TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(AcadDoc, False)
                    ' The Civil 3D COM document is matched to the AutoCAD document through the COM
                    ' document's full name and name.
                    Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = HMapAeccDocHandling.getAeccDoc(AcadDocCOM.FullName, AcadDocCOM.Name)
                    Dim Alignment As Autodesk.AECC.Interop.Land.IAeccAlignment = HMapAlignment.selectAlignment(AeccDoc)
                    'Selektieren der Autodesk Civil3D Achse/Alignment

                    If Alignment IsNot Nothing Then

                        ' Runs until the user gives no curve or creation fails. There is no other
                        ' exit condition, so each pass prompts again.
                        Do

                            'Selektieren der Autocad Polyline (Kurve)
                            Dim curve As Autodesk.AutoCAD.DatabaseServices.Curve = TORTERIOAcadConn.TORTERIOAcTools.selectSingleCurve(TrAct, AcadDoc, "Querprofillinienerstellung: Polylinie auswählen: ", Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False)

                            If curve IsNot Nothing Then

                                'Querprofillinie erzeugen:
                                Dim SamplelineName As String = getSamplelineNameNext(AeccDoc.Sites, My.Settings.HMapDGMV2_SamplelineNameDefault & AutoNumberSuffix)
                                ' The one ProfileStyleName is passed in all five style slots, so
                                ' every style the call uses gets the same name.
                                Dim Sampleline As Autodesk.AECC.Interop.Land.IAeccSampleLine = createSamplelineByPolyline(AeccDoc, Alignment, curve, SamplelineName,
                                                                                                                          ProfileStyleName, ProfileStyleName, ProfileStyleName, ProfileStyleName, ProfileStyleName, True)


                                If Sampleline IsNot Nothing Then
                                    If SampleLines Is Nothing Then SampleLines = New Microsoft.VisualBasic.Collection
                                    ' The sample line name is the Collection key. A duplicate name
                                    ' makes Add throw, and the outer Catch then ends the whole
                                    ' loop.
                                    SampleLines.Add(Sampleline, Sampleline.Name)
                                Else
                                    ' A failed creation ends the loop even when earlier picks
                                    ' succeeded. Lines already created stay in the returned
                                    ' collection.
                                    TORTERIOMessaging.MessageAdd("Fehler bei Querprofillinienerstellung", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.createSampleLinesByPolyline")
                                    Exit Do
                                End If

                            Else
                                If SampleLines Is Nothing Then TORTERIOMessaging.MessageAdd("Keine Polylinie ausgewählt", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.createSampleLinesByPolyline")
                                Exit Do
                            End If

                        Loop

                    Else
                        TORTERIOMessaging.MessageAdd("Keine Achse/Alignment ausgewählt", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.createSampleLinesByPolyline")
                    End If

                    TrAct.Commit()

                Catch ex As Exception
                    TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Profilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.createSampleLinesByPolyline", ex)
                End Try

            End Using

            Return SampleLines

        End Function

        ''' <summary>
        ''' Returns the input unchanged when it does not end with AutoNumberSuffix. If Sites is
        ''' Nothing or the name is blank, it logs a message and also returns the input. Otherwise it
        ''' scans every sample line of every sample line group of every alignment reached through
        ''' Sites and returns the base followed by the next number above the highest one in use.
        ''' Alignments outside Sites are not scanned.
        ''' </summary>
        Private Shared Function getSamplelineNameNext(ByVal Sites As Autodesk.AECC.Interop.Land.IAeccSites, ByVal SamplelineName As String) As String

            ' The function-name variable holds the fallback result, so every early path and the
            ' Catch path return the name as passed in.
            getSamplelineNameNext = SamplelineName

            If Sites IsNot Nothing AndAlso
              SamplelineName IsNot Nothing AndAlso
              SamplelineName.Trim.Length > 0 Then

                If SamplelineName.EndsWith(AutoNumberSuffix) Then

                    Try
                        ' Replace takes out every occurrence of the suffix, not only the trailing
                        ' one, so a suffix that also appears earlier in the name shortens the base
                        ' further.
                        Dim nameBase As String = SamplelineName.Replace(AutoNumberSuffix, "")
                        ' num starts at -1 so that with no sample line named after the base the first number
                        ' is 0. The new number is num + 1, zero-padded to as many digits as AutoNumberSuffix has
                        ' "X" characters. If the suffix holds three X, base "QP" with highest existing number 12
                        ' gives "QP013", and with no such sample line it gives "QP000".
                        Dim num As Integer = -1

                        ' Count guards at each level skip empty collections before indexing with
                        ' Item.
                        If Sites.Count > 0 Then
                            For s As Integer = 0 To Sites.Count - 1
                                Dim site As Autodesk.AECC.Interop.Land.IAeccSite = Sites.Item(s)
                                If site.Alignments.Count > 0 Then
                                    For a As Integer = 0 To site.Alignments.Count - 1
                                        Dim alignment As Autodesk.AECC.Interop.Land.IAeccAlignment = site.Alignments.Item(a)

                                        If alignment.SampleLineGroups.Count > 0 Then
                                            For slg As Integer = 0 To alignment.SampleLineGroups.Count - 1
                                                Dim sampleLineGroup As Autodesk.AECC.Interop.Land.IAeccSampleLineGroup = alignment.SampleLineGroups.Item(slg)

                                                If sampleLineGroup.SampleLines.Count > 0 Then
                                                    For sl As Integer = 0 To sampleLineGroup.SampleLines.Count - 1
                                                        Dim sampleLine As Autodesk.AECC.Interop.Land.IAeccSampleLine =
                                                          sampleLineGroup.SampleLines.Item(sl)

                                                        ' Only names that start with the base (any case) count.
                                                        If sampleLine.Name.ToUpper.StartsWith(nameBase.ToUpper) Then
                                                            ' eventuell numerischen Anteil bestimmen
                                                            Dim tmpNum As String = Mid(sampleLine.Name, nameBase.Length + 1)
                                                            ' Val reads only leading digits and gives 0 for text without them, so
                                                            ' every such sample line counts as at least 0. A number too large
                                                            ' for Integer makes CInt throw, and the input name is then returned
                                                            ' with the suffix still in it.
                                                            Dim iNum As Integer = CInt(Val(tmpNum))

                                                            ' Keeps the maximum, so gaps in the numbering are
                                                            ' not filled. With existing numbers 1 and 7 the next
                                                            ' name gets 8.
                                                            If iNum > num Then
                                                                num = iNum
                                                            End If
                                                        End If

                                                    Next sl
                                                End If
                                            Next slg
                                        End If

                                    Next a
                                End If
                            Next s
                        End If

                        ' erzeuge den neuen namen durch concat abstellen und Formatierung
                        getSamplelineNameNext = nameBase & Format(num + 1,
                          Space(TORTERIOTools.TORTERIOString.TORTERIO_CharCount(AutoNumberSuffix, "X")).Replace(" ", "0"))

                    Catch ex As Exception
                        ' Any COM or conversion error ends here. The returned name still holds the
                        ' unreplaced suffix.
                        TORTERIOMessaging.MessageAdd("Fehler bei ProfileView/Hoehenplannamensermittlung", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getSamplelineNameNext", ex)
                    End Try

                End If

            Else
                ' Reached for a missing Sites collection or a blank name. The input, which may be
                ' Nothing, is returned.
                TORTERIOMessaging.MessageAdd("Fehler bei ProfileView/Hoehenplan anlegen, unzureichende Parameterangaben bei Funktionsaufruf", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getSamplelineNameNext")
            End If

            Return getSamplelineNameNext

        End Function

#End Region 'HMapCreate

#Region "HMapStyles"

        ''' <summary>
        ''' Looks up a sample line style in SampleLineStyles and creates it when createIfMissing is
        ''' True. TryCast gives Nothing if the returned object is not a sample line style, and an
        ''' exception is logged and also gives Nothing. saveHMapObjCacheData uses this to assign a
        ''' changed style.
        ''' </summary>
        Friend Shared Function getStyle(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, StyleName As String, createIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccSampleLineStyle
            getStyle = Nothing
            Try
                getStyle = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.SampleLineStyles, StyleName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccSampleLineStyle)
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Querprofillinien-Stilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getStyle")
            End Try
        End Function

        ''' <summary>
        ''' Same lookup pattern over SectionLabelStyleSets, returning a section label style set or
        ''' Nothing.
        ''' </summary>
        Friend Shared Function getLabelStyleSet(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, StyleSetName As String, createIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccSectionLabelStyleSet
            getLabelStyleSet = Nothing
            Try
                getLabelStyleSet = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.SectionLabelStyleSets, StyleSetName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccSectionLabelStyleSet)
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Erstellung von Querprofillinien-Labelstilsatz", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getLabelStyleSet")
            End Try
        End Function

        ''' <summary>
        ''' Same lookup pattern over GroupPlotStyles. Only StyleName and createIfMissing affect
        ''' which style is found.
        ''' </summary>
        Friend Shared Function getGroupPlotStyle(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, ByRef SheetStyle As Autodesk.AECC.Interop.Land.IAeccSheetStyle, StyleName As String, createIfMissing As Boolean) _
                                                 As Autodesk.AECC.Interop.Land.IAeccGroupPlotStyle

            getGroupPlotStyle = Nothing
            Try
                getGroupPlotStyle = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.GroupPlotStyles, StyleName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccGroupPlotStyle)
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei QuerprofillinienGruppen-Stilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getGroupPlotStyle")
            End Try
        End Function

        ''' <summary>
        ''' Same lookup pattern over SheetStyles, returning Nothing on a type mismatch or an
        ''' exception.
        ''' </summary>
        Friend Shared Function getSheetStyle(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, StyleName As String, createIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccSheetStyle
            getSheetStyle = Nothing
            Try
                getSheetStyle = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.SheetStyles, StyleName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccSheetStyle)
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei SheetStyle-Erstellung (Querprofil)", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getSheetStyle")
            End Try
        End Function

        ''' <summary>
        ''' Same lookup pattern over SectionStyles. It gives the same result as
        ''' HMapSectionLine.getStyle for the same arguments.
        ''' </summary>
        Friend Shared Function getSectionStyle(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, StyleName As String, createIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccSectionStyle
            getSectionStyle = Nothing
            Try
                getSectionStyle = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.SectionStyles, StyleName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccSectionStyle)
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Querprofillinien-Stilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getSampleLineStyle")
            End Try
        End Function

        ''' <summary>
        ''' Same as getStyle in this class: a lookup over SampleLineStyles with optional creation.
        ''' </summary>
        Friend Shared Function getSampleLineStyle(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, StyleName As String, createIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccSampleLineStyle
            getSampleLineStyle = Nothing
            Try
                getSampleLineStyle = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.SampleLineStyles, StyleName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccSampleLineStyle)
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Querprofillinien-Stilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getSampleLineStyle")
            End Try
        End Function

        ''' <summary>
        ''' Looks up a label style in SampleLineLabelStyles. saveHMapObjCacheData calls it with
        ''' createIfMissing True before applying a label style to the label groups.
        ''' </summary>
        Friend Shared Function getSampleLineLabelStyle(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, StyleName As String, createIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccLabelStyle

            getSampleLineLabelStyle = Nothing

            Try
                getSampleLineLabelStyle = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.SampleLineLabelStyles, StyleName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccLabelStyle)
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Querprofillinien-Stilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getStyle")
            End Try

        End Function

#End Region 'HMapStyles

#Region "HMapPropertiesApply"

        ''' <summary>
        ''' Fills the ByRef outputs with the sample line's name, its style name, the names of all
        ''' sample line styles, its label style name and the names of all sample line label styles.
        ''' It always returns True, and failures show up only as messages. SampleLabelStyleName is
        ''' left as the caller passed it when the parent group has no label groups or the first
        ''' label group has no style. The name lists are Collections keyed by name, so a duplicate
        ''' name would throw and be caught.
        ''' </summary>
        Public Shared Function getHMapObjCacheData(ByRef ObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByRef Name As String,
                                                   ByRef SampleLineStyleName As String, ByRef SampleLineStyleNameList As Microsoft.VisualBasic.Collection,
                                                   ByRef SampleLabelStyleName As String, ByRef SampleLabelStyleNameList As Microsoft.VisualBasic.Collection) As Boolean
            getHMapObjCacheData = True

            Try
                Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = HMapDGM.getAeccApp(True).ActiveDocument

                Dim SampleLine As Autodesk.AECC.Interop.Land.IAeccSampleLine
                ' The object handle is turned into its hexadecimal string so the COM document can
                ' resolve it with HandleToObject.
                SampleLine = AeccDoc.HandleToObject(Hex(ObjID.Handle.Value))

                If SampleLine IsNot Nothing Then

                    Name = SampleLine.Name
                    SampleLineStyleName = SampleLine.StyleName
                    SampleLineStyleNameList = New Microsoft.VisualBasic.Collection

                    For Each Style As Autodesk.AECC.Interop.Land.IAeccSampleLineStyle In AeccDoc.SampleLineStyles
                        SampleLineStyleNameList.Add(Style.Name, Style.Name)
                    Next

                    ' The parent is cast to a sample line group. If it is not one, CType throws
                    ' and the outer Catch logs it.
                    If CType(SampleLine.Parent, Autodesk.AECC.Interop.Land.IAeccSampleLineGroup).LabelGroups.Count > 0 Then
                        Dim LabelGroup As Autodesk.AECC.Interop.Land.IAeccSampleLineLabelGroup
                        LabelGroup = CType(SampleLine.Parent, Autodesk.AECC.Interop.Land.IAeccSampleLineGroup).LabelGroups.Item(0)
                        ' LabelStyle is read through a TypeDescriptor property lookup on the COM
                        ' label group, not through a typed member. Only the first label group is
                        ' read.
                        Dim PDLabelStyle As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(LabelGroup)("LabelStyle")
                        Dim LabelStyle As Autodesk.AECC.Interop.Land.IAeccLabelStyle = PDLabelStyle.GetValue(LabelGroup)
                        If LabelStyle IsNot Nothing Then
                            SampleLabelStyleName = LabelStyle.Name
                        End If
                    End If

                    SampleLabelStyleNameList = New Microsoft.VisualBasic.Collection

                    For Each Style As Autodesk.AECC.Interop.Land.IAeccLabelStyle In AeccDoc.SampleLineLabelStyles
                        SampleLabelStyleNameList.Add(Style.Name, Style.Name)
                    Next

                Else
                    ' A sample line that cannot be resolved is reported as Information rather than
                    ' as an error, and the outputs stay unchanged.
                    TORTERIOMessaging.MessageAdd("Fehler bei Einlesen der SampleLine/Querprofillinien-Eigenschaften (Main)", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getHMapObjCacheData", Nothing, TORTERIOMessaging.MsgTypes.Information)
                End If

            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Einlesen der SampleLine/Querprofillinien-Eigenschaften", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getHMapObjCacheData", ex)
            End Try
        End Function

        ''' <summary>
        ''' Writes back the values that getHMapObjCacheData read. Only differing values are changed,
        ''' and Update runs at most once. It always returns True, and errors are only reported as
        ''' messages.
        ''' </summary>
        Public Shared Function saveHMapObjCacheData(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef ObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByRef Name As String,
                                                    ByRef SampleLineStyleName As String, ByRef SampleLabelStyleName As String) As Boolean
            saveHMapObjCacheData = True

            Try

                Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = HMapDGM.getAeccApp(True).ActiveDocument
                Dim SampleLine As Autodesk.AECC.Interop.Land.IAeccSampleLine =
                  AeccDoc.HandleToObject(Hex(ObjID.Handle.Value))

                If SampleLine IsNot Nothing Then

                    Dim Updated As Boolean = False

                    If SampleLine.Name <> Name Then
                        SampleLine.Name = Name
                        Updated = True
                    End If

                    If SampleLine.StyleName <> SampleLineStyleName Then
                        ' The style is fetched by name and created when missing, then assigned
                        ' directly to the sample line.
                        SampleLine.Style = getStyle(AeccDoc, SampleLineStyleName, True)
                        Updated = True
                    End If

                    ' Label styles belong to the parent sample line group's label groups. A change
                    ' here therefore applies to the whole group, not only to this sample line.
                    If CType(SampleLine.Parent, Autodesk.AECC.Interop.Land.IAeccSampleLineGroup).LabelGroups.Count > 0 Then

                        ' Fetched or created once before the loop, so every label group receives
                        ' the same style object.
                        Dim LabelStyle As Autodesk.AECC.Interop.Land.IAeccLabelStyle = getSampleLineLabelStyle(AeccDoc, SampleLabelStyleName, True)

                        For i As Integer = 0 To CType(SampleLine.Parent, Autodesk.AECC.Interop.Land.IAeccSampleLineGroup).LabelGroups.Count - 1
                            Dim Labelgroup As Autodesk.AECC.Interop.Land.IAeccSampleLineLabelGroup = CType(SampleLine.Parent, Autodesk.AECC.Interop.Land.IAeccSampleLineGroup).LabelGroups.Item(i)
                            Dim PDLabelStyle As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(Labelgroup)("LabelStyle")
                            Dim iLabelStyle As Autodesk.AECC.Interop.Land.IAeccLabelStyle = PDLabelStyle.GetValue(Labelgroup)
                            ' A label group with no style is also set. Groups that already carry
                            ' the requested name are left alone and do not set Updated.
                            If iLabelStyle Is Nothing OrElse iLabelStyle.Name <> SampleLabelStyleName Then
                                PDLabelStyle.SetValue(Labelgroup, LabelStyle)
                                Updated = True
                            End If
                        Next

                    End If

                    ' Updated ensures Update runs at most once per call and only when something changed (see
                    ' note below).
                    'Hinweis: IAeccSampleLine Mehrfachausführung von Update() führt zu Abstürzen von Civil3D!!!
                    If Updated Then SampleLine.Update()

                Else
                    ' Reached when the handle does not resolve to a sample line. Nothing is
                    ' written.
                    TORTERIOMessaging.MessageAdd("Fehler bei Sichern der SampleLine/Querprofillinien-Eigenschaften", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.saveHMapObjCacheData")
                End If

            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Sichern der SampleLine/Querprofillinien-Eigenschaften", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.saveHMapObjCacheData", ex)
            End Try

        End Function

#End Region 'HMapPropertiesApply

        ''' <summary>
        ''' Prompts for one object limited to the AeccDbSampleLine class in the current AutoCAD
        ''' document and returns its COM object through AcadObject. It returns Nothing when the
        ''' selection yields nothing. A Nothing transaction is passed, and the selection routine
        ''' receives it ByRef.
        ''' </summary>
        Public Shared Function selectSampleLine(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument) As Autodesk.AECC.Interop.Land.IAeccSampleLine
            selectSampleLine = Nothing

            Dim dbObject As Autodesk.AutoCAD.DatabaseServices.DBObject
            Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
            dbObject = TORTERIOAcadConn.TORTERIOAcTools.selectSingle_byGeomName(TrAct, TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current, "QuerprofilLinie/SampleLine auswählen: ", "AeccDbSampleLine", Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, True)

            If dbObject IsNot Nothing Then
                selectSampleLine = dbObject.AcadObject
            End If

        End Function


    End Class

    Partial Public Class HMapSectionLine

#Region "HMapStyles"

        ''' <summary>
        ''' Looks up or creates a section style in SectionStyles. TryCast gives Nothing on a type
        ''' mismatch, and an exception is logged and also gives Nothing.
        ''' </summary>
        Friend Shared Function getStyle(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, StyleName As String, createIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccSectionStyle
            getStyle = Nothing
            Try
                getStyle = TryCast(HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.SectionStyles, StyleName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccSectionStyle)
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Querprofillinien-Stilerstellung", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.getStyle")
            End Try
        End Function

#End Region 'HMapStyles

    End Class

End Class
