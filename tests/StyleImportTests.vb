Imports System.Windows.Forms
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.ApplicationServices
Imports TORTERIO.HMap
Imports Xunit

Public Class StyleImportTests
    ''' <summary>
    ''' The full path is compared with Database.Filename in TemplatesOpen, so it must match exactly.
    ''' </summary>
    Private Shared ReadOnly Template As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "style_template.dwg.txt")

    ''' <summary>The styles of a collection as "Name=Description", in drawing order.</summary>
    Private Shared Function Held(styles As IEnumerable) As String
        Return String.Join(", ", styles.Cast(Of IAeccStyle)().Select(Function(s) s.Name & "=" & s.Description))
    End Function

    ''' <summary>The read-only flag of each open copy of the template.</summary>
    Private Shared Function TemplatesOpen() As String
        ' Gives an empty string when no copy of the template is open. Otherwise it gives one
        ' "True" or "False" per open copy.
        Return String.Join(",", Core.Application.DocumentManager.Cast(Of Document)().Where(Function(d) d.Database.Filename = Template).Select(Function(d) d.IsReadOnly))
    End Function

    <Fact>
    Public Sub ImportsTheTickedStylesWithTheirLabelSetsUnderEachConflictMethod()
        TestHost.LoadPlugin()
        ' The target holds Standard=Grundstil and Achse=alt. Method 0 replaces Achse with the
        ' template's, method 1 adds the template's as "Achse.1", and method 2 keeps the target's.
        ' Hauptachse is imported under every method.
        Dim expected = {"Standard=Grundstil, Achse=Vorlage A, Hauptachse=Vorlage H",
                        "Standard=Grundstil, Achse=alt, Achse.1=Vorlage A, Hauptachse=Vorlage H",
                        "Standard=Grundstil, Achse=alt, Hauptachse=Vorlage H"}
        For method As Integer = 0 To 2
            Dim target = CType(TestHost.OpenDrawing("style_target.dwg.txt").AcadDocument, AeccDocument)
            ' For method 2 the test opens the template writable first. The form then reuses that
            ' copy, and the seen text reports "False" instead of "True".
            Dim opened As AeccDocument = If(method = 2, HMapDGM.getAeccApp().Documents.Open(Template, False), Nothing)
            Dim seen As String = Nothing
            Dialogs.WhenShown(Of F_CivilStyleImport)(
                Sub(f)
                    ' The path is typed only for method 0, yet the seen text expects the template
                    ' path in the box for all three methods.
                    If method = 0 Then f.TXT_DwgName.Text = Template
                    f.CMD_DwgOpen.PerformClick()
                    ' The second click must not open another copy: TemplatesOpen reports exactly
                    ' one flag.
                    f.CMD_DwgOpen.PerformClick()
                    ' Records the style type label, path, open flags, and each listed style with
                    ' "+" if ticked and "-" if not.
                    seen = f.L_LabelStyle.Text & " " & f.TXT_DwgName.Text & " " & TemplatesOpen() & " " &
                           String.Join(",", Enumerable.Range(0, f.CHKLST_Styles.Items.Count).Select(Function(i) f.CHKLST_Styles.Items(i).ToString() & If(f.CHKLST_Styles.GetItemChecked(i), "+", "-")))
                    Dim conflict As RadioButton = {f.RAD_ImportUsage01, f.RAD_ImportUsage02, f.RAD_ImportUsage03}(method)
                    conflict.Checked = True
                    f.CMD_Import.PerformClick()
                    f.CMD_OK.PerformClick()
                End Sub)
            ' WhenShown is registered before the call, so its handler runs while importCivilStyle
            ' shows the dialog.
            Assert.True(AcadVersionSpecific.importCivilStyle(HMapDGM.CivilStyleTypeEnum.AeccAlignmentStyle))
            Assert.Equal("AeccAlignmentStyle " & Template & " " & (method < 2) & " Standard-,Achse+,Hauptachse+", seen)
            Assert.Equal(expected(method), Held(target.AlignmentStyles))
            Assert.Equal(expected(method), Held(target.AlignmentLabelStyleSets))
            ' Afterwards the form's read-only copy is closed, and only the test's own writable
            ' copy for method 2 remains.
            Assert.Equal(If(method = 2, "False", ""), TemplatesOpen())
            If opened IsNot Nothing Then opened.Close(False)
            target.Close(False)
        Next
    End Sub

    <Fact>
    Public Sub ImportReportsAMissingPathImportBeforeReadingAndNothingTicked()
        TestHost.LoadPlugin()
        Dim target = CType(TestHost.OpenDrawing("style_target.dwg.txt").AcadDocument, AeccDocument)
        Dim shown As New List(Of String)
        Dialogs.WhenShown(Of F_CivilStyleImport)(
            Sub(f)
                ' An empty path and a missing file both give "Kein Zeichnungsname angegeben".
                For Each path In {"", Template & ".fehlt"}
                    f.TXT_DwgName.Text = path
                    f.CMD_DwgOpen.PerformClick()
                    shown.Add(Dialogs.CloseMessages())
                Next
                ' Importing before any template was read gives "VorlageDwg nicht definiert".
                f.CMD_Import.PerformClick()
                shown.Add(Dialogs.CloseMessages())
                f.TXT_DwgName.Text = Template
                f.CMD_DwgOpen.PerformClick()
                For i As Integer = 0 To f.CHKLST_Styles.Items.Count - 1
                    f.CHKLST_Styles.SetItemChecked(i, False)
                Next
                f.CMD_Import.PerformClick()
                shown.Add(Dialogs.CloseMessages())
                ' Another template closes the one opened before; its "Achse" has no label style set.
                f.TXT_DwgName.Text = IO.Path.Combine(IO.Path.GetDirectoryName(Template), "style_names.dwg.txt")
                f.CMD_DwgOpen.PerformClick()
                shown.Add(TemplatesOpen())
                ' The second radio button renames on conflict, which is why the target ends with
                ' "Achse.1=alt".
                f.RAD_ImportUsage02.Checked = True
                f.CMD_Import.PerformClick()
                shown.Add(Dialogs.CloseMessages())
                f.CMD_OK.PerformClick()
            End Sub)
        Assert.True(AcadVersionSpecific.importCivilStyle(HMapDGM.CivilStyleTypeEnum.AeccAlignmentStyle))
        Assert.All(shown.Take(2), Sub(s) Assert.Contains("Kein Zeichnungsname angegeben", s))
        Assert.Contains("VorlageDwg nicht definiert", shown(2))
        Assert.Contains("Keine Stile für Import ausgewählt", shown(3))
        ' The template is closed on opening style_names, and the rename import logs no message.
        Assert.Equal({"", ""}, shown.Skip(4))
        Assert.Equal("Standard=Grundstil, Achse=alt, Achse.1=alt", Held(target.AlignmentStyles))
        Assert.Equal("", TemplatesOpen())
        target.Close(False)
    End Sub

    <Fact>
    Public Sub ListsStyleNamesAndFindsOrMakesAStyle()
        TestHost.LoadPlugin()
        Dim civil As IAeccDocument = CType(TestHost.OpenDrawing("style_names.dwg.txt").AcadDocument, AeccDocument)
        Assert.Equal({"Standard", "Achse"}, AcadVersionSpecific.getCivilStyleNames(civil, HMapDGM.CivilStyleTypeEnum.AeccAlignmentStyle).Cast(Of String)())
        ' This drawing yields Nothing for section view styles.
        Assert.Null(HMapDGMV2.HMapStyleHandling.getCivilStyleNames(civil, HMapDGM.CivilStyleTypeEnum.AeccSectionViewStyle))
        ' The flag is reset so the asserts below see only these two calls. Finding "ACHSE" matches
        ' "Achse" regardless of case and leaves it False, while making "Neu" sets it.
        AcadVersionSpecific.CivilStylesAdded = False
        Assert.Same(civil.AlignmentStyles.Item("Achse"), HMapDGMV2.HMapStyleHandling.getCreateStyle(civil, civil.AlignmentStyles, "ACHSE", True))
        Assert.False(AcadVersionSpecific.CivilStylesAdded)
        Assert.Equal("Neu", CType(HMapDGMV2.HMapStyleHandling.getCreateStyle(civil, civil.AlignmentStyles, "Neu", True), IAeccStyle).Name)
        Assert.True(AcadVersionSpecific.CivilStylesAdded)
        Assert.Equal("Standard=Grundstil, Achse=alt, Neu=Grundstil", Held(civil.AlignmentStyles))
        CType(civil, AeccDocument).Close(False)
    End Sub

End Class
