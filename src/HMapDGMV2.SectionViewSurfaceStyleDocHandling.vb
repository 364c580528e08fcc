' Reads and writes Civil 3D objects through the COM interfaces of the active Civil application,
' which most methods reach through HMapDGM.getAeccApp(True). getHMapObjCacheData copies a section
' view's name, vertical scale, axis tick intervals, style name and the document's section view
' style names into ByRef outputs. saveHMapObjCacheData later writes those values back, changes
' only what differs and calls Update once at the end. Alongside this, the code picks or finds
' surfaces, lists, imports or finds-or-creates styles, and finds or opens drawings. Failures are
' logged through TORTERIOMessaging and reported as a False or Nothing result rather than thrown to
' the caller.
#Region "Imports"
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AECC.Interop
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn
Imports System.Math
Imports System.Collections.Generic


#End Region

Partial Public Class HMapDGMV2
#Region "HMapSectionView"
    Partial Class HMapSectionView

#Region "HmapBase, Commoon Section View Functions"

        ''' <summary>
        ''' Sammeln aller "projektwichtigen" Eigenschaften der Objekte
        ''' </summary>
        ''' <param name="ObjID">ObjID der SectionView</param>
        ''' <param name="Name">Name der Sectionview</param>
        ''' <param name="VertScale">Wert der aktuellen vertikalen Skalierung</param>
        ''' <param name="LeftAxisIntervalMain">Wert des Hauptintervals der Linken Achse</param>
        ''' <param name="LeftAxisIntervalSub">Wert des Unterintervals der Linken Achse</param>
        ''' <param name="BottomAxisIntervalMain">Wert des Hauptintervals der Unteren Achse</param>
        ''' <param name="BottomAxisIntervalSub">Wert des Unterintervals der Unteren Achse</param>
        ''' <param name="StyleName">Aktueller StyleName der SectionView</param>
        ''' <param name="StyleNameList">Liste der Stylenamen des Zieldokumentes</param>
        ''' <returns>True=OK; False=Error</returns>
        ''' <remarks></remarks>
        Public Shared Function getHMapObjCacheData(ByRef ObjID As ObjectId, _
                                    ByRef Name As String, _
                                    ByRef VertScale As Double, _
                                    ByRef LeftAxisIntervalMain As Double, _
                                    ByRef LeftAxisIntervalSub As Double, _
                                    ByRef BottomAxisIntervalMain As Double, _
                                    ByRef BottomAxisIntervalSub As Double, _
                                    ByRef StyleName As String, _
                                    ByRef StyleNameList As Collection) _
                                    As Boolean

            ' RetVal only turns False in the Nothing branch or the Catch, so a False result can
            ' still leave some ByRef outputs written if the exception came partway through.
            Dim RetVal As Boolean = True
            Dim SectionViewGEN As Land.IAeccSectionView
            Dim CivilDoc As UiLand.IAeccDocument
            Dim SectionViewStyle As Land.IAeccSectionViewStyle
            Try
                'Akutelle Section view
                CivilDoc = HMapDGM.getAeccApp(True).ActiveDocument
                ' HandleToObject expects the handle as a hex string, so the ObjectId handle value
                ' is converted (e.g. 255 becomes "FF"); the lookup runs against the active Civil
                ' document, so ObjID must belong to that drawing.
                SectionViewGEN = CivilDoc.HandleToObject(Hex(ObjID.Handle.Value))
                If SectionViewGEN IsNot Nothing Then

                    'Name der Section view
                    Name = SectionViewGEN.Name

                    'Vertikale Skalierung
                    VertScale = SectionViewGEN.VerticalScale

                    'Stile einsammeln
                    SectionViewStyle = SectionViewGEN.Style

                    'Achsenintervall : Left , BOTTOM uebergeben
                    LeftAxisIntervalMain = SectionViewStyle.LeftAxis.MajorTickStyle.Interval
                    ' The tick intervals are read from the view's style object, not the view, so
                    ' they are the values shared by every section view using that style.
                    LeftAxisIntervalSub = SectionViewStyle.LeftAxis.MinorTickStyle.Interval
                    BottomAxisIntervalMain = SectionViewStyle.BottomAxis.MajorTickStyle.Interval
                    BottomAxisIntervalSub = SectionViewStyle.BottomAxis.MinorTickStyle.Interval

                    'StyleName der SectionView
                    StyleName = SectionViewGEN.StyleName

                    'StyleListe des Zieldokumentes
                    StyleNameList = New Collection
                    ' Create list of Section View Style names
                    For Each aStyle As Land.IAeccSectionViewStyle In CivilDoc.SectionViewStyles
                        ' The style name is also used as the Collection key so callers can look
                        ' names up directly; a repeated key makes Add throw, which ends in the
                        ' Catch and returns False.
                        StyleNameList.Add(aStyle.Name, aStyle.Name)
                    Next

                Else
                    'ObjektError
                    TORTERIOMessaging.MessageAdd("Fehler bei Einlesen der SectionView/Querprofilplan-Eigenschaften (Main)", _
                                         "TORTERIO.HMap.HMapDGMV2.HMapSectionView.getHMapObjCacheData", _
                                         Nothing, TORTERIOMessaging.MsgTypes.MsgError)
                    ' A handle that resolves to nothing is logged as a plain error, while
                    ' exceptions below are logged as critical.
                    RetVal = False
                End If

            Catch ex As Exception
                ' Any COM failure while reading, including a style with no axis settings, ends up
                ' here.
                TORTERIOMessaging.MessageAdd("Fehler bei Einlesen der SectionView/Querprofilplan-Eigenschaften", _
                                     "TORTERIO.HMap.HMapDGMV2.HMapSectionView.getHMapObjCacheData", _
                                     ex, _
                                     TORTERIOMessaging.MsgTypes.MsgErrorCritical)
                RetVal = False
            End Try

            Return RetVal
        End Function

        ''' <summary>
        ''' Zurueckspiegeln der Eigenschaften der Objekte
        ''' </summary>
        ''' <param name="TrAct">Aktuelle Transaktion</param>
        ''' <param name="AcadDoc">Aktuelles AutoCADDocument</param>
        ''' <param name="ObjID">ObjID der SectionView</param>
        ''' <param name="Name">Name der Sectionview</param>
        ''' <param name="VertScale">Wert der aktuellen vertikalen Skalierung</param>
        ''' <param name="LeftAxisIntervalMain">Wert des Hauptintervals der Linken Achse</param>
        ''' <param name="LeftAxisIntervalSub">Wert des Unterintervals der Linken Achse</param>
        ''' <param name="BottomAxisIntervalMain">Wert des Hauptintervals der Unteren Achse</param>
        ''' <param name="BottomAxisIntervalSub">Wert des Unterintervals der Unteren Achse</param>
        ''' <param name="StyleName">Aktueller StyleName der SectionView</param>
        ''' <returns>True=OK; False=Error</returns>
        ''' <remarks></remarks>
        Public Shared Function saveHMapObjCacheData(ByRef TrAct As Transaction, _
                                                ByRef AcadDoc As Document, _
                                                ByRef ObjID As ObjectId, _
                                                ByRef Name As String, _
                                                ByRef VertScale As Double, _
                                                ByRef LeftAxisIntervalMain As Double, _
                                                ByRef LeftAxisIntervalSub As Double, _
                                                ByRef BottomAxisIntervalMain As Double, _
                                                ByRef BottomAxisIntervalSub As Double, _
                                                ByRef StyleName As String) _
                                                As Boolean

            ' Counterpart of getHMapObjCacheData: values it filled can be passed back unchanged,
            ' and only the ones that differ from the drawing are written.
            Dim RetVal As Boolean = True
            Try

                Dim CivilDoc As UiLand.IAeccDocument
                Dim SectionViewGEN As Land.IAeccSectionView
                Dim SectionViewStyle As Land.IAeccSectionViewStyle

                'Akutelle Section view
                CivilDoc = HMapDGM.getAeccApp(True).ActiveDocument
                ' The same hex-handle lookup as in getHMapObjCacheData, again against the active
                ' Civil document.
                SectionViewGEN = CivilDoc.HandleToObject(Hex(ObjID.Handle.Value))
                If SectionViewGEN IsNot Nothing Then

                    ' Collects whether anything was written, so Update runs once at the end and
                    ' not at all when every value already matches.
                    Dim RefreshRequired As Boolean = False

                    'Name der Section view
                    If SectionViewGEN.Name <> Name Then
                        SectionViewGEN.Name = Name
                        RefreshRequired = True
                    End If

                    'StyleName der SectionView
                    If SectionViewGEN.StyleName <> StyleName Then
                        ' The style is swapped before SectionViewStyle is read below, so the scale
                        ' and interval edits that follow land on the newly assigned style, not the
                        ' old one.
                        SectionViewGEN.Style = getStyle(CivilDoc, StyleName, True)
                        RefreshRequired = True
                    End If

                    'Stile einsammeln
                    SectionViewStyle = SectionViewGEN.Style
                    'Vertikale Skalierung
                    If VertScale > 0 Then
                        'Profilview 
                        If SectionViewGEN.VerticalScale <> VertScale Then
                            ' A VertScale of zero or less means leave the scale alone; a positive
                            ' value is written both to the view and to the style's graph
                            ' exaggeration so the two agree.
                            SectionViewGEN.VerticalScale = VertScale
                            RefreshRequired = True
                        End If
                        'Plusvaria Style ueberschreiben
                        If SectionViewStyle.GraphStyle.VerticalExaggeration <> VertScale Then
                            ' This edits the style object itself, so every section view sharing
                            ' this style gets the new exaggeration too.
                            SectionViewStyle.GraphStyle.VerticalExaggeration = VertScale
                            RefreshRequired = True
                        End If
                    End If

                    'Achsenintervall : Left , BOTTOM uebergeben
                    If LeftAxisIntervalMain > 0 Then
                        ' Each interval follows the same rule: values of zero or less are ignored,
                        ' and a positive value is written only if it differs. For example, with an
                        ' existing major interval of 10, passing 5 sets 5 and flags a refresh,
                        ' while passing 0 keeps 10.
                        If SectionViewStyle.LeftAxis.MajorTickStyle.Interval <> LeftAxisIntervalMain Then
                            SectionViewStyle.LeftAxis.MajorTickStyle.Interval = LeftAxisIntervalMain
                            RefreshRequired = True
                        End If
                    End If

                    If LeftAxisIntervalSub > 0 Then
                        If SectionViewStyle.LeftAxis.MinorTickStyle.Interval <> LeftAxisIntervalSub Then
                            SectionViewStyle.LeftAxis.MinorTickStyle.Interval = LeftAxisIntervalSub
                            RefreshRequired = True
                        End If
                    End If

                    ' The bottom-axis intervals are also stored in the shared style, so changing
                    ' them affects other views with the same style.
                    If BottomAxisIntervalMain > 0 Then
                        If SectionViewStyle.BottomAxis.MajorTickStyle.Interval <> BottomAxisIntervalMain Then
                            SectionViewStyle.BottomAxis.MajorTickStyle.Interval = BottomAxisIntervalMain
                            RefreshRequired = True
                        End If
                    End If

                    If BottomAxisIntervalSub > 0 Then
                        If SectionViewStyle.BottomAxis.MinorTickStyle.Interval <> BottomAxisIntervalSub Then
                            SectionViewStyle.BottomAxis.MinorTickStyle.Interval = BottomAxisIntervalSub
                            RefreshRequired = True
                        End If
                    End If

                    If RefreshRequired Then
                        ' One Update after all edits redraws the view with the new name, style,
                        ' scale and intervals.
                        SectionViewGEN.Update() 'Profil updaten
                    Else
                        'Keine Updates notwendig - keine Veraenderungen durchgefuehrt - OK
                    End If

                Else
                    'ObjektError
                    TORTERIOMessaging.MessageAdd("Fehler bei Sichern der SectionView/Querprofilplan-Eigenschaften", _
                                         "TORTERIO.HMap.HMapDGMV2.HMapSectionView.saveHMapObjCacheData", _
                                         , _
                                         TORTERIOMessaging.MsgTypes.MsgErrorCritical)
                    ' No exception exists in this case, so the message argument for it is left
                    ' empty.
                    RetVal = False

                End If

            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Sichern der SectionView/Querprofilplan-Eigenschaften", _
                                     "TORTERIO.HMap.HMapDGMV2.HMapSectionView.saveHMapObjCacheData", _
                                     ex, _
                                     TORTERIOMessaging.MsgTypes.MsgErrorCritical)
                ' Properties already written before the failure stay changed, and Update is
                ' skipped because execution jumps here.
                RetVal = False
            End Try

            Return RetVal
        End Function

#End Region

    End Class
#End Region

#Region "HMapSurface"
    ''' <summary>
    ''' Helpers for getting a Civil surface, either by interactive pick or by name in a given
    ''' document.
    ''' </summary>
    Public Class HMapSurface

        ''' <summary>
        ''' Auswahl einer Surface
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function selectSurface(ByRef AeccDoc As UiLand.IAeccDocument) As Land.IAeccSurface
            Dim RetSurface As Land.AeccSurface = Nothing
            Dim TrAct As Transaction
            Dim AcadObj As DBObject
            TrAct = Nothing
            ' Prompts for one entity in the current AutoCAD document whose geometry name matches
            ' the wildcard "*Aecc*Surface*" and opens it for write.
            AcadObj = TORTERIOAcTools.selectSingle_byGeomName(TrAct, _
                                                          TORTERIOAcConn.AcadDocument_Current, _
                                                          "DGM auswählen: ", _
                                                          "*Aecc*Surface*", _
                                                          OpenMode.ForWrite, True)
            If AcadObj IsNot Nothing Then
                ' AcadObject yields the COM object behind the picked entity; if nothing was
                ' picked, Nothing is returned.
                RetSurface = AcadObj.AcadObject
            End If
            Return RetSurface
        End Function

        ''' <summary>
        ''' Liefert ein Surface anhand seines Namens
        ''' Null, falls nicht gefunden
        ''' </summary>
        ''' <param name="Name">Name der Surface</param>
        ''' <returns>Surface oder Null, falls nicht vorhanden</returns>
        ''' <remarks></remarks>
        Public Shared Function getSurfaceByName(ByRef AeccDoc As UiLand.IAeccDocument, _
                                         ByVal Name As String) _
                                         As Land.IAeccSurface
            Dim RetObj As Land.IAeccSurface = Nothing
            ' Linear scan of the document's surfaces with a case-insensitive comparison; the first
            ' match wins, e.g. "ground" finds "Ground". A Nothing Name throws a
            ' NullReferenceException at ToUpper.
            For actSurface As Integer = 0 To AeccDoc.Surfaces.Count - 1
                If AeccDoc.Surfaces(actSurface).Name.ToUpper = Name.ToUpper Then
                    RetObj = AeccDoc.Surfaces(actSurface)
                    Exit For
                End If
            Next
            Return RetObj
        End Function

    End Class
#End Region

#Region "HMapStyleHandling"
    ''' <summary>
    ''' Style utilities: importing styles by dialog, listing style names per style type, and finding
    ''' or creating a named style in any Civil style collection.
    ''' </summary>
    Public Class HMapStyleHandling

#Region "Commonfunctions"
        ''' <summary>
        ''' Import von Civil-Stilen ueber den Importdialog
        ''' </summary>
        ''' <param name="StyleType">Typ der zu importierenden Stile</param>
        ''' <returns>True=OK, False=Error (neue Fehlermeldungen waehrend des Imports)</returns>
        ''' <remarks></remarks>
        Public Shared Function importCivilStyle(ByVal StyleType As HMapDGM.CivilStyleTypeEnum) As Boolean
            Dim RetVal As Boolean = True
            Dim StyleImportForm As F_CivilStyleImport = Nothing
            Try
                ' Success is measured by the ID of the newest critical message; e.g. an ID of 41
                ' before the dialog and 43 afterwards means the import logged new critical errors,
                ' so False is returned.
                Dim LastMsgID As Long = TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.MsgErrorCritical)
                StyleImportForm = New F_CivilStyleImport
                ' The form is positioned over the AutoCAD main window and given the style type and
                ' target document before being shown modally.
                StyleImportForm.setLocation(Core.Application.MainWindow)
                StyleImportForm.StyleType = StyleType
                StyleImportForm.DestDoc = HMapDGM.getAeccApp(True).ActiveDocument
                StyleImportForm.ShowDialog()
                'OK, wenn keine neuen Fehlermeldungen hinzugekommen sind
                RetVal = (LastMsgID = TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.MsgErrorCritical))
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei Civil-StilImport", _
                                     "TORTERIO.HMap.HMapDGMV2.HMapStyleHandling.CivilStypeImport", _
                                     ex, _
                                     TORTERIOMessaging.MsgTypes.MsgErrorCritical)
                RetVal = False
            Finally
                ' Runs on success and failure alike, closing the form if it is still visible and
                ' disposing it.
                If StyleImportForm IsNot Nothing Then
                    If StyleImportForm.Visible Then StyleImportForm.Close()
                    If Not StyleImportForm.Disposing Then StyleImportForm.Dispose()
                    StyleImportForm = Nothing
                End If
            End Try
            Return RetVal
        End Function

        ''' <summary>
        ''' Liefert die Namen der Civil-Stile eines AutoCAD-Dokumentes
        ''' </summary>
        ''' <param name="AcadDocCOM">AutoCAD-Dokument (COM)</param>
        ''' <param name="StyleType">Typ der Stile</param>
        ''' <returns>Liste der Stilnamen oder Nothing</returns>
        ''' <remarks></remarks>
        Public Shared Function getCivilStyleNames(ByRef AcadDocCOM As Autodesk.AutoCAD.Interop.IAcadDocument, _
                                                  ByVal StyleType As HMapDGM.CivilStyleTypeEnum) As Collection
            ' Overload for an AutoCAD COM document: it finds the Civil document with the same
            ' FullName and Name and delegates to the AeccDocument overload. It returns Nothing
            ' when there is no Civil application or no match, and also when an exception occurs,
            ' because the exception is swallowed.
            Dim RetVal As Collection = Nothing
            Try
                Dim AeccApp As UiLand.IAeccApplication = HMapDGM.getAeccApp(True)
                If AeccApp IsNot Nothing Then
                    'Passendes AeccDocument suchen
                    For actDoc As Integer = 0 To HMapDGM.getAeccApp(True).Documents.Count - 1
                        Dim AeccDoc As UiLand.IAeccDocument = HMapDGM.getAeccApp(True).Documents.Item(actDoc)
                        If AeccDoc.FullName = AcadDocCOM.FullName AndAlso AeccDoc.Name = AcadDocCOM.Name Then
                            RetVal = getCivilStyleNames(AeccDoc, StyleType)
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
            Return RetVal
        End Function

        ''' <summary>
        ''' Liefert die Namen der Civil-Stile eines AeccDocumentes
        ''' </summary>
        ''' <param name="AeccDoc">AeccDocument</param>
        ''' <param name="StyleType">Typ der Stile</param>
        ''' <returns>Liste der Stilnamen oder Nothing, wenn keine vorhanden</returns>
        ''' <remarks></remarks>
        <DebuggerHidden()> _
        Public Shared Function getCivilStyleNames(ByRef AeccDoc As UiLand.IAeccDocument, _
                                                  ByVal StyleType As HMapDGM.CivilStyleTypeEnum) As Collection
            ' The names are added without keys, in the collection's index order; an unhandled
            ' StyleType leaves the collection empty.
            Dim RetVal As New Collection
            Try
                Select Case StyleType
                    ' Each case walks its own style collection by index; profile styles come from
                    ' LandProfileStyles.
                    Case HMapDGM.CivilStyleTypeEnum.AeccAlignmentStyle
                        For actStyle As Integer = 0 To AeccDoc.AlignmentStyles.Count - 1
                            Dim AlignmentStyle As Land.AeccAlignmentStyle = AeccDoc.AlignmentStyles(actStyle)
                            RetVal.Add(AlignmentStyle.Name)
                        Next
                    Case HMapDGM.CivilStyleTypeEnum.AeccProfileStyle
                        For actStyle As Integer = 0 To AeccDoc.LandProfileStyles.Count - 1
                            Dim ProfileStyle As Land.AeccProfileStyle = AeccDoc.LandProfileStyles(actStyle)
                            RetVal.Add(ProfileStyle.Name)
                        Next
                    Case HMapDGM.CivilStyleTypeEnum.AeccProfileViewStyle
                        For actStyle As Integer = 0 To AeccDoc.ProfileViewStyles.Count - 1
                            Dim ProfileViewStyle As Land.AeccProfileViewStyle = AeccDoc.ProfileViewStyles(actStyle)
                            RetVal.Add(ProfileViewStyle.Name)
                        Next
                    Case HMapDGM.CivilStyleTypeEnum.AeccSampleLineStyle
                        For actStyle As Integer = 0 To AeccDoc.SampleLineStyles.Count - 1
                            Dim SampleLineStyle As Land.AeccSampleLineStyle = AeccDoc.SampleLineStyles(actStyle)
                            RetVal.Add(SampleLineStyle.Name)
                        Next
                    Case HMapDGM.CivilStyleTypeEnum.AeccSectionViewStyle
                        For actStyle As Integer = 0 To AeccDoc.SectionViewStyles.Count - 1
                            Dim SectionViewStyle As Land.AeccSectionViewStyle = AeccDoc.SectionViewStyles(actStyle)
                            RetVal.Add(SectionViewStyle.Name)
                        Next
                End Select
            Catch ex As Exception
            End Try
            ' An empty list becomes Nothing, so callers must check for Nothing rather than Count =
            ' 0; e.g. a drawing without sample line styles yields Nothing. A list cut short by a
            ' swallowed exception still returns the names collected so far.
            If RetVal.Count = 0 Then RetVal = Nothing
            Return RetVal
        End Function

        ''' <summary>
        ''' Erstellen eines fehlenden "Default"-Stiles
        ''' der als Vorlage fuer HMap-Layer-creation herhaelt
        ''' </summary>
        ''' <param name="AeccDoc">Zieldocument</param>
        ''' <param name="Styles">CivilStyles-Collection</param>
        ''' <param name="DestStyleName">Name der Destinationsstile</param>
        ''' <param name="CreateIfMissing">Wenn True, und Stil nicht vorhanden, wird er angelegt. Die
        ''' Referenz des frisch angelegten Civil-Styles wird geliefert</param>
        ''' <returns>Basis-stil ODER Null,wenn nicht ableitbar und Defaultstyle / Vorlagenstyle nicht vorhanden</returns>
        ''' <remarks></remarks>
        Public Shared Function getCreateStyle(ByRef AeccDoc As UiLand.IAeccDocument, _
                                  ByRef Styles As Object, _
                                  ByVal DestStyleName As String, _
                                  ByVal CreateIfMissing As Boolean _
                                  ) As Object

            ' Works late-bound on any style collection: it enumerates through IEnumerable and
            ' reads each style's Name through TypeDescriptor. This lets one routine serve every
            ' Civil style type.
            Dim RetObj As Object = Nothing
            Dim DefaultStyleObj As Object = Nothing
            Dim SearchStyleObj As Object = Nothing

            'DefaultStyle (Standardstil oder irgendein) fuer spaetere Versorgung oder aber
            'den Zielstil (getrimmt auf Name des DefaultNamens) holen

            Dim StylesEnum As IEnumerator = CType(Styles, IEnumerable).GetEnumerator
            ' The first style becomes the fallback default, and a style named STANDARD replaces it
            ' when found; the loop stops at the first style that matches DestStyleName.
            StylesEnum.Reset()
            While StylesEnum.MoveNext
                Dim Stl As Object = StylesEnum.Current
                If DefaultStyleObj Is Nothing Then DefaultStyleObj = Stl
                Dim StlDes As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Stl)
                Try
                    Dim StlName As String = StlDes("Name").GetValue(Stl).ToString.ToUpper
                    ' A style named STANDARD is only taken as the match when DestStyleName is
                    ' exactly "Standard" (any case); it is not tested against a wildcard
                    ' DestStyleName.
                    If StlName = "STANDARD" Then
                        DefaultStyleObj = Stl
                        If DestStyleName.ToUpper = "STANDARD" Then
                            SearchStyleObj = Stl
                            Exit While
                        End If
                    Else
                        'Association Objekt benoutigt Parameter
                        If StlName = DestStyleName.ToUpper Then
                            SearchStyleObj = Stl
                            Exit While
                        Else
                            'WildCard ueberpruefen
                            If DestStyleName.Contains("*") Then
                                ' A wildcard is tried only when DestStyleName contains "*", using
                                ' VB Like on uppercase text; e.g. "Plan*" matches "PLAN 1:100".
                                If StlName.ToUpper Like DestStyleName.ToUpper Then
                                    SearchStyleObj = Stl
                                    Exit While
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' A style whose Name cannot be read is logged, and enumeration continues with
                    ' the next style.
                    TORTERIOMessaging.MessageAdd("Fehler bei Ableitung des BasisStils", _
                                         "TORTERIO.HMap.HMapDGMV2.HMapStyleHandling.createDefaultStyle", _
                                         ex, _
                                         TORTERIOMessaging.MsgTypes.MsgErrorCritical)
                End Try
            End While

            ' A new style is created only when there was no match, CreateIfMissing is True and the
            ' collection had at least one style to copy; StylesAdded is set before the attempt, so
            ' it stays True even if creation fails.
            If SearchStyleObj Is Nothing AndAlso CreateIfMissing AndAlso DefaultStyleObj IsNot Nothing Then
                'Ziel- ODER Default-Stil anlegen
                StylesAdded = True
                Try
                    ' The Civil document is cast to the AutoCAD COM document to reach its
                    ' database, which serves as the export target, so the copy lands in the same
                    ' drawing.
                    Dim AeccCivilDB As Land.IAeccDatabase = CType(AeccDoc, Autodesk.AutoCAD.Interop.AcadDocument).Database
                    'Namen des Standardstiles holen
                    Dim PropertyDesStil As PropertyDescriptor = TypeDescriptor.GetProperties(DefaultStyleObj)("Name")
                    Dim DefaultName As String = PropertyDesStil.GetValue(DefaultStyleObj).ToString
                    ' ExportTo is invoked by reflection on the COM style object, so the same call
                    ' works for any style type.
                    RetObj = DefaultStyleObj.GetType.InvokeMember("ExportTo", System.Reflection.BindingFlags.IgnoreCase Or _
                                                                System.Reflection.BindingFlags.Instance Or _
                                                                System.Reflection.BindingFlags.Public Or _
                                                                System.Reflection.BindingFlags.NonPublic Or _
                                                                System.Reflection.BindingFlags.InvokeMethod _
                                                                , Nothing, DefaultStyleObj, New Object() {AeccCivilDB, 1})
                    ' The exported copy is located by a recursive call with the pattern default
                    ' name plus ".*" (e.g. "Standard.*" matching "STANDARD.1"). CreateIfMissing is
                    ' False, so this recursion cannot create again.
                    RetObj = getCreateStyle(AeccDoc, Styles, PropertyDesStil.GetValue(DefaultStyleObj).ToString & ".*", False)
                    'Neuen Namen setzen
                    PropertyDesStil.SetValue(RetObj, DestStyleName)
                Catch ex As Exception
                    TORTERIOMessaging.MessageAdd("Fehler bei Erstellung eines neuen Stils auf Basis STANDARD", _
                                         "TORTERIO.HMap.HMapDGMV2.HMapStyleHandling.createDefaultStyle", _
                                         ex, _
                                         TORTERIOMessaging.MsgTypes.MsgErrorCritical)
                    ' When creation fails, Nothing is returned rather than the default style.
                    RetObj = Nothing
                End Try
            ElseIf SearchStyleObj Is Nothing Then
                'Ziel- ODER Default-Stil anlegen
                RetObj = DefaultStyleObj
            Else
                ' Without a match and without creation, the default (STANDARD or the first style)
                ' is returned, so Nothing comes back only for an empty collection or a failed
                ' creation.
                RetObj = SearchStyleObj
            End If

            Return RetObj
        End Function

#End Region
    End Class
#End Region

    ''' <summary>
    ''' Locates Civil documents for transfers between drawings, either among the open documents or
    ''' by opening the file.
    ''' </summary>
    Public Class HMapAeccDocHandling

        ''' <summary>
        ''' Oeffnen von AeccDocuments für Transfer
        ''' </summary>
        ''' <param name="DwgName">DWGName des zu öffnenden Docs</param>
        ''' <param name="RetAeccDoc">Rückgabe des AeccDocuments für Transfer-zwecke</param>
        ''' <param name="RetDocWasOpen">Rückgabe, ob das Ziel Dokument bereits geöffnet war oder neu geöffnet wird</param>
        ''' <returns>True=OK, False=Error (Datei nicht vorhanden, nicht zugreifbar)</returns>
        ''' <remarks></remarks>
        Shared Function openAeccDoc(ByVal DwgName As String, ByRef RetAeccDoc As UiLand.AeccDocument, ByRef RetDocWasOpen As Boolean) As Boolean
            Dim RetVal As Boolean = False
            Dim RetObj As UiLand.AeccDocument = Nothing
            Dim DocWasOpen As Boolean = False

            ' A missing file is logged and returns False with RetAeccDoc set to Nothing and
            ' RetDocWasOpen set to False.
            If FileIO.FileSystem.FileExists(DwgName) Then
                'Nachsehen, ob schon eines der Open-Dok
                For Each OpenDoc As UiLand.AeccDocument In HMapDGM.getAeccApp(True).Documents
                    If OpenDoc.FullName.ToUpper = DwgName.ToUpper Then
                        RetObj = OpenDoc
                        DocWasOpen = True
                        RetVal = True
                    End If
                Next
                If RetObj Is Nothing Then
                    'Dokument nicht vorhanden, ggfs. mittels .OPEN oeffnen

                    Try
                        ' Only reached when no open document matched; a failed open is logged and
                        ' returns False.
                        Dim CivilDoc As UiLand.AeccDocument = HMapDGM.getAeccApp(True).Documents.Open(DwgName, True)
                        If CivilDoc IsNot Nothing Then
                            RetObj = CivilDoc
                            DocWasOpen = False
                            RetVal = True
                        End If
                    Catch ex As Exception
                        TORTERIOMessaging.MessageAdd("Datei '" & DwgName & "' konnte nicht geoeffnet werden", _
                                              "TORTERIO.HMap.HMapDGMV2.HMapAeccDocHandling.openAeccDoc", _
                                              ex, _
                                              TORTERIOMessaging.MsgTypes.MsgErrorCritical)
                        RetVal = False
                    End Try
                End If

            Else
                TORTERIOMessaging.MessageAdd("Datei '" & DwgName & "' existiert nicht", _
                                     "TORTERIO.HMap.HMapDGMV2.HMapAeccDocHandling.openAeccDoc", _
                                     , _
                                     TORTERIOMessaging.MsgTypes.MsgErrorCritical)
            End If
            ' Both ByRef outputs are always assigned, so on failure the caller receives Nothing
            ' and False.
            RetAeccDoc = RetObj
            RetDocWasOpen = DocWasOpen
            Return RetVal
        End Function

        ''' <summary>
        ''' Parallele Oeffnung eines AEccDocuments
        ''' </summary>
        ''' <param name="FullName">FullName - identifikation</param>
        ''' <param name="Name">Name - Identifikation</param>
        ''' <returns>Retobject oder Nothing, wenn nicht mehr zugreifbar</returns>
        ''' <remarks></remarks>
        Public Shared Function getAeccDoc(ByVal FullName As String, ByVal Name As String) As UiLand.IAeccDocument
            ' Finds an already open document by both FullName and Name, ignoring case, and returns
            ' Nothing if none matches.
            Dim RetObj As UiLand.IAeccDocument = Nothing
            Try
                For Each OpenDoc As Autodesk.AutoCAD.Interop.IAcadDocument In HMapDGM.getAeccApp(True).Documents
                    If OpenDoc.FullName.ToUpper = FullName.ToUpper AndAlso _
                        OpenDoc.Name.ToUpper = Name.ToUpper Then
                        ' The matched AutoCAD document is converted to the Civil document
                        ' interface at run time; if that conversion or the enumeration fails, the
                        ' Catch logs it and Nothing is returned.
                        RetObj = OpenDoc
                        Exit For
                    End If
                Next
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Datei '" & FullName & "' ist nicht geöffnet/nicht zugreifbar", _
                                          "TORTERIO.HMap.HMapDGMV2.HMapAeccDocHandling.openAeccDoc", _
                                          , _
                                          TORTERIOMessaging.MsgTypes.MsgErrorCritical)

            End Try
            Return RetObj
        End Function

    End Class

End Class
