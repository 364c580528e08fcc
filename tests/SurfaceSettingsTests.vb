Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports TORTERIO.HMap
Imports Xunit
Imports Settings = TORTERIO.HMap.My.MySettings

''' <summary>
''' Issue 7. settings.dwg.txt holds two contour label styles (see there). The surface DGM7 gets the points
''' A(0,0,100) B(10,0,110) C(0,10,120) D(10,12,130): triangles ABC and BDC; a minimum height of 105 leaves BDC.
''' </summary>
Public Class SurfaceSettingsTests

    ''' <summary>Keeps every setting's value and gives it back (in memory and saved) at the end of a test.</summary>
    Private NotInheritable Class KeptSettings
        Implements IDisposable
        ''' <summary>
        ''' Snapshots every setting's current value when the object is constructed, so a test must
        ''' create KeptSettings before it changes any setting.
        ''' </summary>
        Private ReadOnly pValues As Dictionary(Of String, Object) =
            Settings.Default.Properties.Cast(Of Configuration.SettingsProperty)().ToDictionary(Function(p) p.Name, Function(p) Settings.Default(p.Name))
        ''' <summary>
        ''' Writes every snapshot value back and then saves, so values a test persisted through Save
        ''' or savePropertiesAsDefaults are overwritten in the settings file as well as in memory.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each kv In pValues
                Settings.Default(kv.Key) = kv.Value
            Next
            Settings.Default.Save()
        End Sub
    End Class

    ''' <summary>
    ''' Answers each message box the code shows (MsgBox, a modal MessageBox) with the given button once the
    ''' modal loop is idle, and keeps its title and text (Mono's message box form holds the text in msgbox_text).
    ''' </summary>
    Private NotInheritable Class MessageBoxes
        Implements IDisposable
        ''' <summary>
        ''' Holds one "title: text" entry per answered box, in the order the boxes were seen; tests
        ''' compare the whole list, so an extra or a missing box fails them.
        ''' </summary>
        Public ReadOnly Texts As New List(Of String)
        ''' <summary>
        ''' A box can stay in OpenForms across several Idle events after its DialogResult is set;
        ''' remembering it means each box is recorded and answered only once.
        ''' </summary>
        Private ReadOnly pSeen As New HashSet(Of Form)
        Private ReadOnly pHandler As EventHandler
        Public Sub New(answer As DialogResult)
            pHandler = Sub(s, e)
                           ' ToList copies the matching forms first, because answering a box
                           ' closes it and changes OpenForms while it is being enumerated.
                           ' Matching by type name catches only message box forms, not other
                           ' dialogs.
                           For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso x.GetType().Name = "MessageBoxForm" AndAlso Not pSeen.Contains(x)).ToList()
                               pSeen.Add(f)
                               Texts.Add(f.Text & ": " & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                               ' Setting DialogResult on a modal form ends its modal loop, so the
                               ' code under test returns from the box with this answer.
                               f.DialogResult = answer
                           Next
                       End Sub
            ' Idle is raised while the box's modal loop waits for input, which is when the box is
            ' visible and can be answered.
            AddHandler System.Windows.Forms.Application.Idle, pHandler
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Removes the same delegate instance, so boxes in later tests are neither answered nor
            ' recorded by this object.
            RemoveHandler System.Windows.Forms.Application.Idle, pHandler
        End Sub
    End Class

    ''' <summary>
    ''' Opens the drawing first and only then loads the plug-in, so the plug-in starts against the
    ''' drawing that has the two contour label styles.
    ''' </summary>
    Private Shared Function Start() As Document
        Dim doc = TestHost.OpenDrawing("settings.dwg.txt")
        TestHost.LoadPlugin()
        Return doc
    End Function

    ''' <summary>The display values in getCacheData's order.</summary>
    Private Class Values
        ''' <summary>
        ''' Read, Save and SaveAsDefaults pass these fields to HMapDGM in the same order; Read fills
        ''' them through getCacheData's parameters.
        ''' </summary>
        Public BoundaryShow, ContourShow, ContourSmooth, FaceShow, GridShow, SlopeShow, BreaklineCalc As Boolean
        Public ContourADist, ContourBDist, GridADist, GridBDist, SlopeArrowSize, TextSize, MinHeight As Double
        Public Prefix, Suffix As String
        Public DezPlaces As Integer
        ''' <summary>
        ''' Returns getCacheData's success flag; the fields hold whatever the call wrote into them.
        ''' </summary>
        Public Function Read(id As ObjectId) As Boolean
            Return HMapDGM.getCacheData(id, BoundaryShow, ContourShow, ContourADist, ContourBDist, ContourSmooth, FaceShow, GridShow, GridADist, GridBDist,
                                        SlopeShow, SlopeArrowSize, TextSize, MinHeight, BreaklineCalc, Prefix, Suffix, DezPlaces)
        End Function
        ''' <summary>
        ''' doc and id name the drawing and the surface whose values and style are updated; the
        ''' first argument is passed as Nothing.
        ''' </summary>
        Public Function Save(doc As Document, id As ObjectId) As Boolean
            Return HMapDGM.saveCacheData(Nothing, doc, id, BoundaryShow, ContourShow, ContourADist, ContourBDist, ContourSmooth, FaceShow, GridShow, GridADist, GridBDist,
                                         SlopeShow, SlopeArrowSize, TextSize, MinHeight, BreaklineCalc, Prefix, Suffix, DezPlaces)
        End Function
        ''' <summary>
        ''' Persists these values as user defaults without naming a drawing or a surface; the test
        ''' later reloads Settings to see what was saved.
        ''' </summary>
        Public Function SaveAsDefaults() As Boolean
            Return HMapDGM.savePropertiesAsDefaults(BoundaryShow, ContourShow, ContourADist, ContourBDist, ContourSmooth, FaceShow, GridShow, GridADist, GridBDist,
                                                    SlopeShow, SlopeArrowSize, TextSize, MinHeight, BreaklineCalc, Prefix, Suffix, DezPlaces)
        End Function
        ''' <summary>
        ''' Puts all 17 values on one line: the seven booleans, then the seven doubles in invariant
        ''' culture with TextSize rounded to nine decimals, then prefix and suffix in brackets so
        ''' empty strings and spaces stay visible, then the decimal places, for example "[NN ][ m]
        ''' 2".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Join(" ", {BoundaryShow, ContourShow, ContourSmooth, FaceShow, GridShow, SlopeShow, BreaklineCalc}.Select(Function(b) b.ToString())) & " | " &
                   String.Join(" ", {ContourADist, ContourBDist, GridADist, GridBDist, SlopeArrowSize, Math.Round(TextSize, 9), MinHeight}.Select(Function(d) d.ToString(Globalization.CultureInfo.InvariantCulture))) &
                   " | [" & Prefix & "][" & Suffix & "] " & DezPlaces
        End Function
    End Class

    ''' <summary>
    ''' Yields "contents height gap" for each text component of contour label style number style,
    ''' with height and gap shown to at most four decimals; the main test uses it to see TextSize
    ''' 1.8 stored as height 0.0018.
    ''' </summary>
    Private Shared Function Texts(doc As Document, style As Integer) As String()
        Dim label As IAeccLabelStyle = CType(doc.AcadDocument, IAeccDocument).SurfaceLabelStyles.ContourLabelStyles(style)
        Return label.TextComponents.Cast(Of IAeccLabelStyleTextComponent)().Select(
            Function(t) String.Format(Globalization.CultureInfo.InvariantCulture, "{0} {1:0.####} {2:0.####}", CType(t.Contents, IAeccPropertyString).Value,
                                      CType(t.Height, IAeccPropertyDouble).Value, CType(t.BorderStyle.Gap, IAeccPropertyDouble).Value)).ToArray()
    End Function

    <Fact>
    Public Sub ReadsChangesAndReadsBackASurfacesDisplayValues()
        Dim doc = Start()
        Using New KeptSettings()
            ' With this on, saving the changed values asks one question before recalculating, and
            ' the test expects exactly that box.
            Settings.Default.HMapDGM_AskForCriticalUpdate = True
            Dim surf As IAeccTinSurface = HMapDGM.DGMGetCreate(doc, "DGM7", "Bestand", True)
            ' Flat x,y,z triples: the points A, B, C and D from the class summary.
            HMapDGM.DGMAddPoints(doc, CObj(surf), {0, 0, 100, 10, 0, 110, 0, 10, 120, 10, 12, 130})
            ' The COM handle is a hex string, so parsing it in base 16 gives the database handle,
            ' which GetObjectId turns into the surface's id.
            Dim id = doc.Database.GetObjectId(False, New Handle(Convert.ToInt64(surf.Handle, 16)), 0)
            Dim v As New Values()
            Assert.True(v.Read(id))
            ' The values read from a fresh surface: every display switch on except breakline
            ' calculation, intervals 10 and 1, minimum height -999, and prefix, suffix and two
            ' decimals taken from the drawing's label style.
            Assert.Equal("True True True True True True False | 10 1 10 10 3 2.5 -999 | [NN ][ m] 2", v.ToString())

            v.BoundaryShow = False : v.ContourBDist = 0.5 : v.ContourSmooth = False : v.FaceShow = False : v.GridShow = False : v.GridADist = 20
            v.SlopeArrowSize = 5 : v.TextSize = 1.8 : v.MinHeight = 105 : v.Prefix = "H=" : v.Suffix = "" : v.DezPlaces = 3
            ' Remembers the last message id, so MessagesErrOccured checks only messages logged
            ' during the save.
            Dim logged = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID()
            Using boxes As New MessageBoxes(DialogResult.Yes)
                Assert.True(v.Save(doc, id))
                Assert.Equal({"HMap-Frage: Zeichnungsbezogene DGM-Einstellung, Update durchführen berechnet alle DGM's neu?"}, boxes.Texts)
            End Using
            Assert.False(TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(logged))
            ' Both intervals are taken as given; only elevation texts are rewritten.
            Dim back As New Values()
            Assert.True(back.Read(id))
            ' Every change is kept, including TextSize 1.8 and MinHeight 105, while ContourShow,
            ' SlopeShow and BreaklineCalc keep their first values.
            Assert.Equal("False True False False False True False | 10 0.5 20 10 5 1.8 105 | [H=][] 3", back.ToString())
            ' Style 0 also has a name component, which keeps its content; only the elevation text
            ' gets the prefix, height 0.0018 and gap 0.0006.
            Assert.Equal({"H=<[DGM-Höhe(Um|P3|RN|AP|Sn|OF)]> 0.0018 0.0006", "<[Name(CP)]> 0.003 0"}, Texts(doc, 0))
            Assert.Equal({"H=<[DGM-Höhe(Um|P3|RN|AP|Sn|OF)]> 0.0018 0.0006"}, Texts(doc, 1))
            Dim style As IAeccSurfaceStyle = CType(doc.AcadDocument, IAeccDocument).SurfaceStyles.Item("DGM7")
            ' Or over Booleans is true if any component is visible, so this checks that all three
            ' 2d displays are hidden.
            Assert.False(style.BoundaryStyle.DisplayStyle2d.Visible Or style.TriangleStyle.DisplayStyle2d.Visible Or style.GridStyle.DisplayStyle2d.Visible)
            ' Nine doubles make exactly one triangle: with a minimum height of 105, A (z 100) is
            ' excluded and only BDC remains.
            Assert.Equal(9, CType(surf.OutputTriangles, Double()).Length)
            ' Only the major interval changed.
            back.ContourADist = 2
            Assert.True(back.Save(doc, id))
            ' The minor interval is still the 0.5 from the first save.
            Assert.Equal({2.0, 0.5}, {style.ContourStyle.MajorContourInterval, style.ContourStyle.MinorContourInterval})

            Assert.True(back.SaveAsDefaults())
            ' Reload rereads the saved file, so the check proves that SaveAsDefaults wrote to disk
            ' and not only to memory.
            Settings.Default.Reload()
            ' MinHeight stays -999 while the other values match the surface, so the surface's
            ' height of 105 does not become a default.
            Assert.Equal({"False", "0.5", "20", "5", "1.8", "H=", "", "3", "-999"},
                         {Settings.Default.HMapDGM_BoundaryShow, Settings.Default.HMapDGM_ContourBDist, Settings.Default.HMapDGM_GridADist, Settings.Default.HMapDGM_SlopeArrowSize,
                          Math.Round(Settings.Default.HMapDGM_ContourTextSize, 9), Settings.Default.HMapDGM_ContourLabelPrefix, Settings.Default.HMapDGM_ContourLabelSuffix,
                          Settings.Default.HMapDGM_ContourDezPlaces, Settings.Default.HMapDGM_MinHeight}.Select(Function(o) Convert.ToString(o, Globalization.CultureInfo.InvariantCulture)))
        End Using
    End Sub

    ''' <summary>Issue 18: surface.dwg.txt has no contour label style, so prefix and suffix are empty and the decimal places 0.</summary>
    <Fact>
    Public Sub ReadsTheDisplayValuesWithoutAContourLabelStyle()
        ' Uses the other test file's drawing, which has no contour label style.
        Dim doc = SurfaceTests.Start()
        Dim surf As IAeccTinSurface = HMapDGM.DGMGetCreate(doc, "DGM1", "", True)
        Dim v As New Values()
        Assert.True(v.Read(doc.Database.GetObjectId(False, New Handle(Convert.ToInt64(surf.Handle, 16)), 0)))
        Assert.Equal("True True True True True True False | 10 1 10 10 3 2.5 -999 | [][] 0", v.ToString())
    End Sub

    <Fact>
    Public Sub SetsTheDrawingScaleAndTheMatchingAnnotationScale()
        Dim doc = Start()
        ' The setup scales become the scale divided by 1000: 500 gives 0.5 here and 300 gives 0.3
        ' below.
        Assert.True(HMapDGM.setAecDwgScale(doc, 500))
        Dim setup As Autodesk.Aec.ApplicationServices.DrawingSetupVariables
        Using tr = doc.TransactionManager.StartTransaction()
            ' The setup object is read once and checked again after the second call, where it
            ' shows that call's values.
            setup = CType(tr.GetObject(Autodesk.Aec.ApplicationServices.DrawingSetupVariables.GetInstance(doc.Database, False), OpenMode.ForRead), Autodesk.Aec.ApplicationServices.DrawingSetupVariables)
        End Using
        Assert.Equal({0.5, 0.5}, {setup.DwgScale, setup.VerticalScale})
        ' The drawing has an annotation scale named "1:500", and it becomes current.
        Assert.Equal("1:500", doc.Database.Cannoscale.Name)
        Assert.Equal(500.0, HMapDGM.getAecDwgScale())
        ' No annotation scale ends in ":300": the setup takes it, the annotation and Civil drawing scale stay.
        Assert.True(HMapDGM.setAecDwgScale(doc, 300))
        Assert.Equal({0.3, 0.3}, {setup.DwgScale, setup.VerticalScale})
        Assert.Equal(500.0, HMapDGM.getAecDwgScale())
        ' Without a document the call reports failure.
        Assert.False(HMapDGM.setAecDwgScale(Nothing, 500))
    End Sub

    <Fact>
    Public Sub TheSettingsGridRefusesInvalidValuesAndSavesTheValidOnes()
        Start()
        Using kept As New KeptSettings(), boxes As New MessageBoxes(DialogResult.OK)
            ' TypeDescriptor's SetValue goes through each property's setter, the same route a
            ' property grid uses, so the grid's validation runs.
            Dim grid As New HMapDGM.HMapDGM_Properties()
            Dim props = TypeDescriptor.GetProperties(grid)
            ' The major contour interval must exceed the minor one (1), not the grid's secondary interval (10).
            For Each change In {("ContourADist", CObj(5.0)), ("ContourADist", 1.0), ("ContourTextSize", 0.0), ("BorderLayerColor", 256S),
                                ("GridLayer", "  Raster "), ("DGMLayer", "  "), ("SlopeArrowSize", 0.0), ("DGMIgnoreZ0", False)}
                props(change.Item1).SetValue(grid, change.Item2)
            Next
            ' Eight changes give five boxes: ContourADist 5, the trimmed GridLayer and DGMIgnoreZ0
            ' False pass, and the other five values are refused.
            Assert.Equal({"TORTERIOHMap: angegebener Abstand muss größer als Abstand Nebenschichtlinien sein", "HMap - Hinweis: Wert muss > 0.0 sein",
                          "TORTERIOHMap: angegebene Layerfarbe ungültig (1-255)", "TORTERIOHMap: angegebener Layername ungültig",
                          "TORTERIOHMap: angegebener Faktor muss größer 0 sein"}, boxes.Texts)
            HMapDGM.HMapDGM_Properties.saveSettings()
            Settings.Default.Reload()
            ' Refused changes keep their earlier values (1.8, 4, HMapDGM_CivObj, 3), so only 5,
            ' "Raster" and False are new, and the layer name arrives without spaces.
            Assert.Equal({"5", "1.8", "4", "Raster", "HMapDGM_CivObj", "3", "False"},
                         {"ContourADist", "ContourTextSize", "BorderLayerColor", "GridLayer", "DGMLayer", "SlopeArrowSize", "DGMIgnoreZ0"}.Select(
                             Function(n) Convert.ToString(props(n).GetValue(grid), Globalization.CultureInfo.InvariantCulture)))
            ' The static getter returns the False that saveSettings stored.
            Assert.False(HMapDGM.HMapDGM_Properties.HMapDGM_DGMIgnoreZ0())
        End Using
    End Sub

    <Fact>
    Public Sub UnloadRemovesTheEventsAndStopsAtTheComRelease()
        Start()
        ' Reads the private static event field by reflection; Nothing means that no quit handler
        ' is subscribed.
        Dim quitHandlers = Function() CType(GetType(Core.Application).GetField("BeginQuitEvent", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), [Delegate])
        Assert.NotNull(HMapDGM.getAeccApp())
        Assert.NotNull(quitHandlers())
        Try
            ' Marshal.ReleaseComObject rejects the stand-in's application object, which is no COM object.
            Dim plugin As New HMapExtensionApplication()
            ' Terminate throws at the COM release, but only after it has removed the quit handler,
            ' and HMapDGM is still marked as initialized.
            Assert.Throws(Of ArgumentException)(Sub() plugin.Terminate())
            Assert.Null(quitHandlers())
            Assert.True(HMapDGM.Initialized)
        Finally
            ' Initializes again, so later tests in the same process find the quit handler in
            ' place, as the last assertion checks.
            HMapDGM.Init(TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcadAppCOM)
        End Try
        Assert.NotNull(quitHandlers())
    End Sub

End Class
