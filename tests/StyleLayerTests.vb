Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports TORTERIO.HMap
Imports Xunit

Public Class StyleLayerTests

    <Fact>
    Public Sub ListsEachComponentWithALayerOnce()
        TestHost.OpenDrawing("styles.dwg.txt")
        Dim bar As New ProgressBar()
        ' Each row joins the style type, style name, component, view and layer. Rows are sorted so
        ' the check does not depend on scan order.
        Dim table As DataTable = HMapCivilTools.getStylesByLayer(bar)
        Dim rows = table.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("/", r.ItemArray)).OrderBy(Function(s) s).ToArray()
        Assert.Equal({"HorizontalGeometryBandStyle/Band A/Ticks/Plan/C-BAND",
                      "ShapeStyle/Fläche/Border/Profile/0",
                      "ShapeStyle/Fläche/Border/Section/C-SHAPE",
                      "ShapeStyle/Fläche/Hatch/Plan/C-SHAPE",
                      "TableStyle/Mengen/Border/Plan/C-TABLE",
                      "TableStyle/Mengen/TitleText/Plan/C-TABLE"}, rows)
        ' The bar's maximum is 3 and it ends full.
        Assert.Equal(3, bar.Maximum)
        Assert.Equal(bar.Maximum, bar.Value)
        ' With no drawing open the scan fails, and the window says so.
        Core.Application.DocumentManager.MdiActiveDocument = Nothing
        Using f As New F_StyleLayerList()
            f.Show()
            f.CMD_Start.PerformClick()
            Assert.Contains("could not be read", Dialogs.CloseMessages())
        End Using
    End Sub

End Class
