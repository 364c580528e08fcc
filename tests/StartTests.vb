Imports TORTERIO.HMap
Imports Xunit

Public Class StartTests

    <Fact>
    Public Sub LoadingThePluginInitialisesHMapDGMWithTheCivilApplication()
        ' The drawing is opened before the plugin loads. Loading must set up HMapDGM with a Civil
        ' application whose active document is that same drawing and file.
        Dim doc = TestHost.OpenDrawing("styles.dwg.txt")
        TestHost.LoadPlugin()
        Assert.True(HMapDGM.Initialized)
        Dim app = HMapDGM.getAeccApp()
        Assert.NotNull(app)
        Assert.Same(doc.AcadDocument, app.ActiveDocument)
        Assert.Equal(doc.Database.Filename, CType(app.ActiveDocument, Autodesk.AutoCAD.Interop.IAcadDocument).FullName)
    End Sub

End Class
