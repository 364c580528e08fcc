' A Windows Forms dialog that copies Civil style definitions of one chosen kind from a template
' drawing into a target drawing. The caller sets DestDoc and StyleType and may centre the form
' with setLocation. The user then picks a template path, opens it to fill the checklist with style
' names, and imports the checked names using the selected conflict rule. The template handle and a
' flag saying whether the template was already open are shared by the open, import and closing
' handlers, so that closing can decide between closing the drawing and only releasing it. Each
' handler notes the message log position first and, if an error was logged, shows only the
' messages added after that point.
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.HMap.HMapDGM
Imports TORTERIO.HMap.HMapDGMV2

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand

Public Class F_CivilStyleImport

    ''' <summary>
    ''' Selects which style family getCivilStyleNames lists and which Select Case branch the import
    ''' takes; setting StyleType also updates the label.
    ''' </summary>
    Private pStyleType As CivilStyleTypeEnum

    Private pDestDoc As IAeccDocument = Nothing 'ZielDWG fuer Import
    Private pImportDoc As IAeccDocument = Nothing 'VorlageDWG fuer Import
    ''' <summary>
    ''' True when openAeccDoc reported the template as already open before this dialog asked for it.
    ''' Closing then only releases the COM reference and leaves the user's drawing open.
    ''' </summary>
    Private pImportDocWasOpen As Boolean = False

    Private Sub F_CivilStyleImport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Restores the last template path saved by CMD_DwgOpen_Click; nothing is opened until the
        ' user clicks the open button.
        Me.TXT_DwgName.Text = My.Settings.HMapDGMV2_StyleImportLastDwg
    End Sub

    Public Sub setLocation(ByRef AcadWindow As Autodesk.AutoCAD.Windows.Window)
        ' Get the location
        Dim pntLocation = TORTERIO.TORTERIOAcadConn.AcadVersionSpecific.getAppWindowLocation(AcadWindow)
        Dim pntSize = TORTERIO.TORTERIOAcadConn.AcadVersionSpecific.getAppWindowSize(AcadWindow)

        ' Offset to the middle of AutoCAD
        pntLocation = Point.Add(pntLocation, New Size(pntSize.Width / 2, pntSize.Height / 2))
        ' Offset based upon the dialog size
        pntLocation = Point.Subtract(pntLocation, New Size(Me.Width / 2, Me.Height / 2))
        ' Set the location
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = pntLocation
    End Sub


    ''' <summary>
    ''' Must be set before importing, or CMD_Import_Click only logs a message. The closing handler
    ''' releases this COM reference.
    ''' </summary>
    Property DestDoc As IAeccDocument
        Get
            Return pDestDoc
        End Get
        Set(ByVal value As IAeccDocument)
            pDestDoc = value
        End Set
    End Property

    Property StyleType As CivilStyleTypeEnum
        Get
            Return pStyleType
        End Get
        Set(value As CivilStyleTypeEnum)
            L_LabelStyle.Text = value.ToString
            pStyleType = value
        End Set
    End Property

    Private Sub CMD_DwgOpen_Click(sender As Object, e As EventArgs) Handles CMD_DwgOpen.Click
        Dim aMsgLater As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID
        ' A blank path and a path to a missing file both end in the same "no drawing name"
        ' message.
        If (TXT_DwgName.Text.Trim.Length > 0) AndAlso FileIO.FileSystem.FileExists(TXT_DwgName.Text.Trim) Then 'file exists
            'SaveBuffer
            My.Settings.HMapDGMV2_StyleImportLastDwg = TXT_DwgName.Text.Trim
            Dim tmpImportDoc As AeccDocument = Nothing
            Dim tmpImportDocWasOpen As Boolean = False
            ' openAeccDoc returns the document and its was-already-open state through the ByRef
            ' arguments; a False result leaves both unused.
            If HMapDGMV2.HMapAeccDocHandling.openAeccDoc(TXT_DwgName.Text.Trim, tmpImportDoc, tmpImportDocWasOpen) Then
                ' The fields and the list change only after a successful open. A failed open
                ' leaves the previous template and its list in place. A template this dialog
                ' opened before stays its own when opened again, or is closed for another one.
                If pImportDoc IsNot Nothing AndAlso Not pImportDocWasOpen Then
                    If tmpImportDoc Is pImportDoc Then tmpImportDocWasOpen = False Else pImportDoc.Close(False)
                End If
                pImportDoc = tmpImportDoc
                pImportDocWasOpen = tmpImportDocWasOpen
                ' Cleared only after a successful open, so the names shown always belong to
                ' pImportDoc.
                CHKLST_Styles.Items.Clear()
                'get names
                Dim stylesColl As Collection = HMapDGMV2.HMapStyleHandling.getCivilStyleNames(pImportDoc, pStyleType)
                If (Not stylesColl Is Nothing) AndAlso stylesColl.Count > 0 Then

                    For Each stylename In stylesColl 'add to Checklistbox
                        ' Each name is added checked unless it equals STANDARD, ignoring case. For
                        ' example, "Standard" starts unchecked while "Design" starts checked.
                        CHKLST_Styles.Items.Add(stylename, (Not stylename.ToString.ToUpper = "STANDARD"))
                    Next stylename
                Else
                    ' Reached for both a Nothing and an empty collection; the checklist then stays
                    ' empty.
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Keine Stildefinitionen in der Vorlage vorhanden", "TORTERIO.HMap.F_CivilStyleImport.CMD_DwgOpen_Click")
                End If
            Else
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Öffnen der Vorlage", "TORTERIO.HMap.F_CivilStyleImport.CMD_DwgOpen_Click")
            End If
        Else
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Kein Zeichnungsname angegeben", "TORTERIO.HMap.F_CivilStyleImport.CMD_DwgOpen_Click")
        End If
        If TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(aMsgLater) Then TORTERIOTools.TORTERIOMessaging.MessagesShow(aMsgLater)
    End Sub

    Private Sub CMD_Import_Click(sender As Object, e As EventArgs) Handles CMD_Import.Click
        Dim aMsgLater As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID
        ' The checks run in order (target, template, selection), and only the first missing item
        ' is reported.
        If (pDestDoc Is Nothing) Then
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("ZielDwg nicht definiert", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click")
        ElseIf (pImportDoc Is Nothing) Then
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("VorlageDwg nicht definiert", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click")
        ElseIf (CHKLST_Styles.CheckedItems Is Nothing OrElse CHKLST_Styles.CheckedItems.Count = 0) Then
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Keine Stile für Import ausgewählt", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click")
        Else ' Bedingt erfüllt
            ' Items are read back as String, the type in which CMD_DwgOpen_Click added them; empty
            ' names are skipped.
            For Each styleName As String In CHKLST_Styles.CheckedItems
                If styleName.Length > 0 Then
                    ' Each style has its own Try, so one failing export is logged and the loop
                    ' continues with the next name.
                    Try
                        ' If no option is checked, the method stays at enum value 0 and is passed
                        ' to ExportTo unchanged.
                        Dim ConflictResolution As Autodesk.AECC.Interop.Land.AeccStyleExportConflictResolutionMethod = 0
                        If (RAD_ImportUsage01.Checked) Then
                            ConflictResolution = Autodesk.AECC.Interop.Land.AeccStyleExportConflictResolutionMethod.AeccOverwrite
                        ElseIf (RAD_ImportUsage02.Checked) Then
                            ConflictResolution = Autodesk.AECC.Interop.Land.AeccStyleExportConflictResolutionMethod.AeccRename
                        ElseIf (RAD_ImportUsage03.Checked) Then
                            ConflictResolution = Autodesk.AECC.Interop.Land.AeccStyleExportConflictResolutionMethod.AeccDont
                        End If

                        ' A StyleType not listed here matches no Case, so nothing is exported and
                        ' no message is logged for that name.
                        Select Case pStyleType
                            Case CivilStyleTypeEnum.AeccAlignmentStyle
                                Dim pStyle As IAeccAlignmentStyle = HMapDGMV2.HMapAlignment.getStyle(pImportDoc, styleName, False)
                                ' The label style set is looked up under the same name as the
                                ' style. For alignments it is optional: the style is exported
                                ' alone when no set is found.
                                Dim pLabelStyleSet As IAeccAlignmentLabelStyleSet = HMapDGMV2.HMapAlignment.getLabelStyleSet(pImportDoc, styleName, False)

                                If pStyle Is Nothing Then
                                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Stil '" & styleName & "' konnte aus Vorlage nicht eingelesen werden ", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click")
                                Else
                                    ' The target document is cast to AcadDocument to reach the
                                    ' Database that ExportTo writes into.
                                    pStyle.ExportTo(CType(pDestDoc, AcadDocument).Database, ConflictResolution)
                                    If pLabelStyleSet IsNot Nothing Then pLabelStyleSet.ExportTo(CType(pDestDoc, AcadDocument).Database, ConflictResolution)
                                End If

                            Case CivilStyleTypeEnum.AeccProfileStyle
                                Dim pStyle As IAeccProfileStyle = HMapDGMV2.HMapProfile.getStyle(pImportDoc, styleName, False)
                                ' Unlike alignments, profiles need both the style and the label
                                ' style set; if either is missing, neither is exported.
                                Dim pLabelStyleSet As IAeccProfileLabelStyleSet = HMapDGMV2.HMapProfile.getLabelStyleSet(pImportDoc, styleName, False)

                                If pStyle Is Nothing Then
                                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Stil '" & styleName & "' konnte aus Vorlage nicht eingelesen werden ", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click")
                                ElseIf pLabelStyleSet Is Nothing Then
                                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("BeschriftungsStilSatz '" & styleName & "' konnte aus Vorlage nicht eingelesen werden ", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click")
                                Else
                                    pStyle.ExportTo(CType(pDestDoc, AcadDocument).Database, ConflictResolution)
                                    pLabelStyleSet.ExportTo(CType(pDestDoc, AcadDocument).Database, ConflictResolution)
                                End If

                            Case CivilStyleTypeEnum.AeccProfileViewStyle
                                Dim pStyle As IAeccProfileViewStyle = HMapDGMV2.HMapProfileView.getStyle(pImportDoc, styleName, False)
                                ' The band style set must exist under the same name as the view
                                ' style; otherwise nothing is exported for this name.
                                Dim pBandStyleSet As IAeccProfileViewBandStyleSet = HMapDGMV2.HMapProfileView.getBandStyleSet(pImportDoc, styleName, False)

                                If pStyle Is Nothing Then
                                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Stil '" & styleName & "' konnte aus Vorlage nicht eingelesen werden ", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click")
                                ElseIf pBandStyleSet Is Nothing Then
                                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("BandStilsatz '" & styleName & "' konnte aus Vorlage nicht eingelesen werden ", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click")
                                Else
                                    pStyle.ExportTo(CType(pDestDoc, AcadDocument).Database, ConflictResolution)
                                    pBandStyleSet.ExportTo(CType(pDestDoc, AcadDocument).Database, ConflictResolution)
                                End If

                            Case CivilStyleTypeEnum.AeccSampleLineStyle
                                Dim pStyle As IAeccSampleLineStyle = HMapDGMV2.HMapSampleLine.getStyle(pImportDoc, styleName, False)
                                ' The label set is read as a section label style set and, as with
                                ' profiles, is required alongside the style.
                                Dim pLabelStyleSet As IAeccSectionLabelStyleSet = HMapDGMV2.HMapSampleLine.getLabelStyleSet(pImportDoc, styleName, False)

                                If pStyle Is Nothing Then
                                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Stil '" & styleName & "' konnte aus Vorlage nicht eingelesen werden ", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click")
                                ElseIf pLabelStyleSet Is Nothing Then
                                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("BeschriftungsStilSatz '" & styleName & "' konnte aus Vorlage nicht eingelesen werden ", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click")
                                Else
                                    pStyle.ExportTo(CType(pDestDoc, AcadDocument).Database, ConflictResolution)
                                    pLabelStyleSet.ExportTo(CType(pDestDoc, AcadDocument).Database, ConflictResolution)
                                End If

                            Case CivilStyleTypeEnum.AeccSectionViewStyle
                                ' Section view styles have no companion set, so only the style
                                ' itself is exported.
                                Dim pStyle As IAeccSectionViewStyle = HMapDGMV2.HMapSectionView.getStyle(pImportDoc, styleName, False)

                                If pStyle Is Nothing Then
                                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Stil '" & styleName & "' konnte aus Vorlage nicht eingelesen werden ", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click")
                                Else
                                    pStyle.ExportTo(CType(pDestDoc, AcadDocument).Database, ConflictResolution)
                                End If
                        End Select
                    Catch ex As Exception
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Stil '" & styleName & "' konnte nicht importiert werden ", "TORTERIO.HMap.F_CivilStyleImport.CMD_Import_Click", ex)
                    End Try
                End If
            Next

            ' Runs once after the loop, whether or not any export succeeded, so the target drawing
            ' reflects the new styles.
            pDestDoc.Application.Update()
        End If
        If TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(aMsgLater) Then TORTERIOTools.TORTERIOMessaging.MessagesShow(aMsgLater)
    End Sub

    Private Sub CMD_OK_Click(sender As Object, e As EventArgs) Handles CMD_OK.Click
        ' Saves only the remembered template path and other settings; they are saved again on
        ' closing.
        My.Settings.Save()
    End Sub

    Private Sub F_CivilStyleImport_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Lets every cleanup step run even if an earlier one throws, for example releasing the
        ' target after a failed template close.
        On Error Resume Next
        My.Settings.Save()
        ' A template this dialog opened is closed without saving and fully released. One that was
        ' already open only has this dialog's reference released.
        If (Not pImportDoc Is Nothing) AndAlso Not pImportDocWasOpen Then 'Zustand wiederherstellen
            pImportDoc.Close(False)
            Runtime.InteropServices.Marshal.FinalReleaseComObject(pImportDoc)
            pImportDoc = Nothing
        ElseIf (Not pImportDoc Is Nothing) Then 'only release
            System.Runtime.InteropServices.Marshal.ReleaseComObject(pImportDoc)
        End If
        If (Not pDestDoc Is Nothing) Then
            ' The reference is released, but the field keeps the object.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(pDestDoc)
        End If
        On Error GoTo 0
    End Sub

    Private Sub CMD_DwgNameSelect_Click(sender As Object, e As EventArgs) Handles CMD_DwgNameSelect.Click
        'Beim Oeffnen des Dialoges den bereits vorhandenen Wert als Vorgabe mitgeben
        If (Not TXT_DwgName.Text Is Nothing) AndAlso (TXT_DwgName.Text.Length > 0) Then
            ' Pre-fills the file dialog with the current path so the user starts from it.
            Me.FDLG_TemplateSelect.FileName = TXT_DwgName.Text
        End If
        Me.FDLG_TemplateSelect.ShowDialog()
        ' The text box is updated from FileName whenever FileName is non-empty; the dialog's
        ' result is not consulted.
        If (FDLG_TemplateSelect.FileName <> "") Then TXT_DwgName.Text = FDLG_TemplateSelect.FileName
    End Sub

End Class
