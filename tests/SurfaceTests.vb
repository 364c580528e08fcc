Imports System.Globalization
Imports System.Windows.Forms
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TORTERIO.HMap
Imports TORTERIO.TORTERIOAcadConn
Imports Xunit

''' <summary>
''' Issue 4. The sample surface: A(0,0,100) B(10,0,110) C(0,10,120) D(10,12,130), and E(5,-5,-1000) below the
''' default minimum height -999. D lies outside the circle through A, B, C (centre 5,5, r² 50; D gives 74), so the
''' Delaunay triangles are ABC (z = 100 + x + 2y) and BDC (z = (310 + 2x + 5y) / 3), folded along BC (x + y = 10).
''' </summary>
Public Class SurfaceTests

    ''' <summary>
    ''' Five x,y,z triples for A to E; Take(9) gives A, B and C, and Skip(9) gives D and E.
    ''' </summary>
    Private Shared ReadOnly SamplePoints As Double() = {0, 0, 100, 10, 0, 110, 0, 10, 120, 10, 12, 130, 5, -5, -1000}

    ''' <summary>Opens the empty drawing with the plug-in loaded.</summary>
    Friend Shared Function Start() As Document
        Dim doc = TestHost.OpenDrawing("surface.dwg.txt")
        TestHost.LoadPlugin()
        Return doc
    End Function

    Friend Shared Function Txt(p As Point3d) As String
        ' Up to three decimals in invariant culture, so whole values print with no decimals and
        ' 113.5 prints as "113.5".
        Return String.Format(CultureInfo.InvariantCulture, "{0:0.###},{1:0.###},{2:0.###}", p.X, p.Y, p.Z)
    End Function

    ''' <summary>Each triangle as its sorted corners, the triangles sorted.</summary>
    Friend Shared Function Triangles(surf As IAeccTinSurface) As String()
        ' Flat array holding nine doubles per triangle: three corners of x, y and z.
        Dim d As Double() = surf.OutputTriangles
        ' Integer division counts whole triangles; sorting the corners and then the triangles
        ' makes the result independent of the order the surface returns them in.
        Return Enumerable.Range(0, d.Length \ 9).Select(
            Function(t) String.Join(" ", Enumerable.Range(0, 3).Select(Function(k) Txt(New Point3d(d(9 * t + 3 * k), d(9 * t + 3 * k + 1), d(9 * t + 3 * k + 2)))).OrderBy(Function(s) s))).
            OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>
    ''' Appends the entity to model space in its own committed transaction and returns it, so the
    ''' caller can read the handle it now has in the database.
    ''' </summary>
    Friend Shared Function Append(Of T As Entity)(doc As Document, ent As T) As T
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            TORTERIOAcTools.getModelSpace(tr, doc.Database, OpenMode.ForWrite).AppendEntity(ent)
            tr.AddNewlyCreatedDBObject(ent, True)
            tr.Commit()
        End Using
        Return ent
    End Function

    Private Shared Function LayerColor(doc As Document, name As String) As Short
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim lt = CType(tr.GetObject(doc.Database.LayerTableId, OpenMode.ForRead), LayerTable)
            ' Looks the layer up by name through the layer table and returns its color index.
            Return CType(tr.GetObject(lt(name), OpenMode.ForRead), LayerTableRecord).ColorIndex
        End Using
    End Function

    Private Shared Function SampleSurface(doc As Document) As IAeccTinSurface
        ' True overwrites any existing DGM1; after the five points are added, E (below -999) is
        ' excluded, leaving ABC and BDC.
        Dim surf As IAeccTinSurface = HMapDGM.DGMGetCreate(doc, "DGM1", "Bestand", True)
        HMapDGM.DGMAddPoints(doc, surf, SamplePoints)
        Return surf
    End Function

    <Fact>
    Public Sub CreatesASurfaceWithItsOwnStyleAndRebuildsItOnlyWhenOverwriting()
        Dim doc = Start()
        Dim surf As IAeccTinSurface = SampleSurface(doc)
        ' The new surface has a style named after it and sits on the plug-in's object layer.
        Assert.Equal({"DGM1", "DGM1", "HMapDGM_CivObj"}, {surf.Name, surf.StyleName, surf.Layer})
        Assert.Equal(-999.0, surf.DefinitionProperties.LowerElevation)
        Assert.True(surf.DefinitionProperties.ExcludeElevationsLessThan)
        Dim style As IAeccSurfaceStyle = CType(doc.AcadDocument, IAeccDocument).SurfaceStyles.Item("DGM1")
        Assert.Equal({10.0, 1.0, 10.0, 3.0}, {style.ContourStyle.MajorContourInterval, style.ContourStyle.MinorContourInterval, style.GridStyle.PrimaryGridInterval, style.SlopeArrowStyle.ArrowScale})
        Assert.Equal(AeccDisplay3dType.aeccDisplay3dBoundaryInModelSpace, style.BoundaryStyle.Display3dType)
        Assert.Equal({"HMapDGM_Face", "256", "-1", "True"}, {style.TriangleStyle.DisplayStyle3d.Layer, CStr(style.TriangleStyle.DisplayStyle3d.Color), CStr(style.TriangleStyle.DisplayStyle3d.Lineweight), CStr(style.TriangleStyle.DisplayStyle3d.Visible)})
        Assert.Equal({4S, 40S, 44S, 145S, 10S, 150S}, {"HMapDGM_Borders", "HMapDGM_ContourH", "HMapDGM_ContourN", "HMapDGM_Grid", "HMapDGM_Slope", "HMapDGM_Face"}.Select(Function(n) LayerColor(doc, n)).ToArray())
        ' Keeps the rows for style DGM1; column 1 holds the style name, column 2 the component and
        ' column 4 the layer.
        Dim rows = HMapCivilTools.getStylesByLayer(New ProgressBar()).Rows.Cast(Of DataRow)().Where(Function(r) CStr(r(1)) = "DGM1").ToList()
        ' The 14 rows reduce to the seven distinct component/layer pairs checked below.
        Assert.Equal(14, rows.Count)
        Assert.Equal({"Border/HMapDGM_Borders", "Gridded/HMapDGM_Grid", "MajorContour/HMapDGM_ContourH", "MinorContour/HMapDGM_ContourN",
                      "SlopeArrows/HMapDGM_Slope", "Triangles/HMapDGM_Face", "UserContours/HMapDGM_ContourN"},
                     rows.Select(Function(r) r(2) & "/" & r(4)).Distinct().OrderBy(Function(s) s, StringComparer.Ordinal).ToArray())

        ' Lookup ignores case, and with False the existing surface object is returned unchanged.
        Assert.Same(surf, HMapDGM.DGMGetCreate(doc, "dgm1", "", False))
        ' With True the surface is rebuilt: it gets a new handle, there is still only one surface,
        ' it has no triangles and it keeps its style.
        Dim rebuilt As IAeccTinSurface = HMapDGM.DGMGetCreate(doc, "DGM1", "", True)
        Assert.NotEqual(surf.Handle, rebuilt.Handle)
        Assert.Equal(1, HMapDGM.DGMCount(doc))
        Assert.Empty(CType(rebuilt.OutputTriangles, Double()))
        Assert.Equal("DGM1", rebuilt.StyleName)
    End Sub

    <Fact>
    Public Sub FindsCountsPicksAndDeletesSurfaces()
        Dim doc = Start()
        Dim a As IAeccTinSurface = HMapDGM.DGMGetCreate(doc, "DGM1", "", True)
        Dim b As IAeccTinSurface = HMapDGM.DGMGetCreate(doc, "DGM2", "", True)
        Dim line = Append(doc, New Line(New Point3d(0, 0, 0), New Point3d(5, 5, 0)))
        Assert.Equal(2, HMapDGM.DGMCount(doc))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            ' The hex form of the id's handle equals the COM handle string, and the name lookup
            ' ignores case.
            Assert.Equal(b.Handle, Hex(HMapDGM.getDgmIDByName(tr, doc, "dgm2").Handle.Value))
            Assert.True(HMapDGM.getDgmIDByName(tr, doc, "DGM9").IsNull)
            StandIn.HostIO.Clear()
            ' Queues two picks: the first hits surface a, and the second hits the line, which is
            ' no surface, so the second selectDgm returns a null id.
            StandIn.HostIO.Feed(a.Handle, Hex(line.Handle.Value))
            Assert.Equal(a.Handle, Hex(HMapDGM.selectDgm(tr, doc).Handle.Value))
            Assert.True(HMapDGM.selectDgm(tr, doc).IsNull)
        End Using
        ' Deletes by name alone; the overload below takes the surface collection explicitly.
        HMapDGM.DGMDelete("DGM1")
        Assert.Equal(1, HMapDGM.DGMCount(doc))
        HMapDGM.DGMDelete(CType(doc.AcadDocument, IAeccDocument).Surfaces, "DGM2")
        Assert.Equal(0, HMapDGM.DGMCount(doc))
    End Sub

    <Fact>
    Public Sub AddedPointsAreTriangulatedAboveTheMinimumHeight()
        Dim doc = Start()
        Dim surf As IAeccTinSurface = HMapDGM.DGMGetCreate(doc, "DGM1", "", True)
        ' A, B and C alone give the single triangle ABC.
        Assert.True(HMapDGM.DGMAddPoints(doc, surf, SamplePoints.Take(9).ToArray()))
        Assert.Equal({"0,0,100 0,10,120 10,0,110"}, Triangles(surf))
        ' Adding D and E through the version-specific call adds BDC; E stays out because of the
        ' minimum height of -999.
        Assert.True(TORTERIO.HMap.AcadVersionSpecific.DGMAddPoints(doc, surf, SamplePoints.Skip(9).ToArray()))
        Assert.Equal({"0,0,100 0,10,120 10,0,110", "0,10,120 10,0,110 10,12,130"}, Triangles(surf))
        ' Drawing folder and base name, then "__DGMPoints_", then the trimmed surface name and
        ' ".txt".
        Assert.Equal("C:\Projekt\Plan__DGMPoints_DGM1.txt", HMapDGM.getDGMPointFileName("C:\Projekt\Plan.dwg", " DGM1 "))
    End Sub

    <Fact>
    Public Sub ReadsHeightsAndDrapesCurvesOverTheTriangleEdges()
        Dim doc = Start()
        Dim surf = SampleSurface(doc)
        ' Path (2,2) to (8,8) to (6,2): the first leg crosses edge BC at (5,5) and the second at t
        ' = 0.75, at (6.5,3.5).
        Dim pl As New Polyline()
        pl.AddVertexAt(0, New Point2d(2, 2), 0, 0, 0)
        pl.AddVertexAt(1, New Point2d(8, 8), 0, 0, 0)
        pl.AddVertexAt(2, New Point2d(6, 2), 0, 0, 0)
        Append(doc, pl)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim id = HMapDGM.getDgmIDByName(tr, doc, "DGM1")
            ' (2,3) lies in ABC: 100 + 2 + 2·3 = 108.
            Assert.Equal("2,3,108", Txt(HMapDGM.getDGMPointFromXY(tr, doc, id, 2, 3)))
            ' (8,8) lies in BDC: (310 + 16 + 40) / 3 = 122.
            Assert.Equal("8,8,122", Txt(HMapDGM.getDGMPointFromXY(tr, doc, id, 8, 8)))
            ' Draped points are the vertices plus one point where each leg crosses BC; (6.5,3.5)
            ' gives 113.5 in both triangles, so the surface has no step along the fold.
            Assert.Equal({"2,2,106", "5,5,115", "8,8,122", "6.5,3.5,113.5", "6,2,110"},
                         HMapDGM.getDGMPointsFromCurve(tr, doc, id, pl, 0.1).Cast(Of Point3d)().Select(AddressOf Txt).ToArray())
        End Using
        Assert.Equal({"2,2,106", "5,5,115", "8,8,122"},
                     HMapDGM.getDGMPointsFromCurveCOM(surf, New Line(New Point3d(2, 2, 0), New Point3d(8, 8, 0)), 0).Cast(Of Point3d)().Select(AddressOf Txt).ToArray())
        Dim stretch As New Point3dCollection()
        ' The curve's stretch points are only the three vertices at surface height, without the BC
        ' crossings.
        HMapDGM.createCurveFromDgmHeights(surf, pl, 0.5).GetStretchPoints(stretch)
        Assert.Equal({"2,2,106", "8,8,122", "6,2,110"}, stretch.Cast(Of Point3d)().Select(AddressOf Txt).ToArray())
    End Sub

    <Fact>
    Public Sub RefusesBlankNamesShortPointArraysAndPointsOffTheSurface()
        Dim doc = Start()
        Dim out As New IO.StringWriter()
        ' Host output is redirected into out and restored in Finally, so a failing assertion
        ' cannot leave it redirected for later tests.
        Dim saved = StandIn.HostIO.Output
        StandIn.HostIO.Output = out
        Try
            ' A name of spaces only is refused and no surface is created.
            Assert.Null(HMapDGM.DGMGetCreate(doc, "  ", "", True))
        Finally
            StandIn.HostIO.Output = saved
        End Try
        Assert.Contains("Kein Name für Gelände angegeben, Abbruch", out.ToString())
        Assert.Equal(0, HMapDGM.DGMCount(doc))

        Dim surf = SampleSurface(doc)
        ' Two doubles do not make a whole x,y,z triple, so nothing is added.
        Assert.False(HMapDGM.DGMAddPoints(doc, surf, {20.0, 20.0}))
        Assert.False(TORTERIO.HMap.AcadVersionSpecific.DGMAddPoints(doc, surf, Nothing))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim id = HMapDGM.getDgmIDByName(tr, doc, "DGM1")
            Assert.Equal(Point3d.Origin, HMapDGM.getDGMPointFromXY(tr, doc, id, 20, 20))
            ' (20,20) lies outside the hull, and (5,-4) lies inside only the part that E would
            ' span, which is excluded; both give the origin.
            Assert.Equal(Point3d.Origin, HMapDGM.getDGMPointFromXY(tr, doc, id, 5, -4))
        End Using
        ' The refused calls left the two triangles unchanged.
        Assert.Equal(2, Triangles(surf).Length)
    End Sub

End Class
