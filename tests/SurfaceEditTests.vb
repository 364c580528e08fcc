Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports TORTERIO.HMap
Imports TORTERIO.TORTERIOTools
Imports Xunit

''' <summary>
''' Issues 5 and 6. The planar surface: A(0,0) B(10,0) C(0,10) D(10,12) on z = 100 + x + 2y, and E(5,-5,-1000)
''' below the minimum height; its Delaunay triangles are ABC (area 50) and BDC (area 60), so every height read
''' anywhere on it lies on that plane whatever the triangles.
''' </summary>
Public Class SurfaceEditTests

    Private Shared ReadOnly Planar As Double() = {0, 0, 100, 10, 0, 110, 0, 10, 120, 10, 12, 134, 5, -5, -1000}
    Private Shared ReadOnly Settings As TORTERIO.HMap.My.MySettings = TORTERIO.HMap.My.MySettings.Default

    Private Shared Function Surface(doc As Document, name As String, points As Double()) As IAeccTinSurface
        Dim surf As IAeccTinSurface = HMapDGM.DGMGetCreate(doc, name, "", True)
        HMapDGM.DGMAddPoints(doc, surf, points)
        Return surf
    End Function

    Private Shared Function Poly(closed As Boolean, ParamArray xy As Double()) As Polyline
        Dim pl As New Polyline() With {.Closed = closed}
        For i As Integer = 0 To xy.Length \ 2 - 1
            pl.AddVertexAt(i, New Point2d(xy(2 * i), xy(2 * i + 1)), 0, 0, 0)
        Next
        Return pl
    End Function

    Private Shared Function Coll(ParamArray objs As DBObject()) As DBObjectCollection
        Dim c As New DBObjectCollection()
        For Each o As DBObject In objs
            c.Add(o)
        Next
        Return c
    End Function

    Private Shared Function Tris(surf As IAeccTinSurface) As List(Of Point3d())
        Dim d As Double() = surf.OutputTriangles
        Return Enumerable.Range(0, d.Length \ 9).Select(Function(t) Enumerable.Range(0, 3).Select(Function(k) New Point3d(d(9 * t + 3 * k), d(9 * t + 3 * k + 1), d(9 * t + 3 * k + 2))).ToArray()).ToList()
    End Function

    Private Shared Function Tris(faces As DBObjectCollection) As List(Of Point3d())
        Return faces.Cast(Of Face)().Select(Function(f) Enumerable.Range(0, 3).Select(Function(k) f.GetVertexAt(CShort(k))).ToArray()).ToList()
    End Function

    Private Shared Function Area(tris As IEnumerable(Of Point3d())) As Double
        Return Math.Round(tris.Sum(Function(t) Math.Abs((t(1).X - t(0).X) * (t(2).Y - t(0).Y) - (t(1).Y - t(0).Y) * (t(2).X - t(0).X)) / 2), 6)
    End Function

    Private Shared Function OnPlane(tris As IEnumerable(Of Point3d()), raise As Double) As Boolean
        Return tris.SelectMany(Function(t) t).All(Function(p) Math.Abs(p.Z - (100 + p.X + 2 * p.Y + raise)) < 0.000001)
    End Function

    Private Shared Function Sorted(tris As IEnumerable(Of Point3d())) As String()
        Return tris.Select(Function(t) String.Join(" ", t.Select(AddressOf SurfaceTests.Txt).OrderBy(Function(s) s))).OrderBy(Function(s) s).ToArray()
    End Function

    Private Shared Function Descriptions(surf As IAeccTinSurface) As String()
        Return surf.Breaklines.Cast(Of IAeccSurfaceBreakline)().Select(Function(b) b.Description).ToArray()
    End Function

    ''' <summary>The messages logged since before, as the plug-in's message window shows them.</summary>
    Private Shared Function Messages(before As Long) As String
        TORTERIOMessaging.MessagesShow(before)
        Return Dialogs.CloseMessages()
    End Function

    ''' <summary>The entities of model space (not erased) of the DXF types on the layers.</summary>
    Private Shared Function Selected(doc As Document, types As String, layers As String) As List(Of Entity)
        Dim res = doc.Editor.SelectAll(New SelectionFilter({New TypedValue(DxfCode.Start, types), New TypedValue(DxfCode.LayerName, layers)}))
        If res.Status <> PromptStatus.OK Then Return New List(Of Entity)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Return res.Value.GetObjectIds().Select(Function(i) CType(tr.GetObject(i, OpenMode.ForRead), Entity)).ToList()
        End Using
    End Function

    ''' <summary>What the host's command line printed while the action ran.</summary>
    Private Shared Function Printed(action As Action) As String
        Dim out As New IO.StringWriter()
        Dim saved = StandIn.HostIO.Output
        StandIn.HostIO.Output = out
        Try
            action()
        Finally
            StandIn.HostIO.Output = saved
        End Try
        Return out.ToString()
    End Function

    ' ---- Issue 5 ----

    ''' <summary>
    ''' The outline ABC keeps triangle ABC (50); the voids (4 and 1) and the invisible boundary (1) lie inside it and
    ''' cut their areas out: 44. Setting the outline again replaces all boundaries; removing them gives ABDC (110).
    ''' </summary>
    <Fact>
    Public Sub BoundariesKeepTheTrianglesInsideTheOutlineAndOutsideTheIslands()
        Dim doc = SurfaceTests.Start()
        Dim surf = Surface(doc, "DGM1", Planar)
        Dim outline = SurfaceTests.Append(doc, Poly(True, 0, 0, 10, 0, 0, 10))
        Dim island = SurfaceTests.Append(doc, Poly(True, 2, 2, 4, 2, 4, 4, 2, 4))
        Dim island2 = SurfaceTests.Append(doc, Poly(True, 5, 1, 6, 1, 6, 2, 5, 2))
        Dim hidden = SurfaceTests.Append(doc, Poly(True, 1, 5, 2, 5, 2, 6, 1, 6))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim id = HMapDGM.getDgmIDByName(tr, doc, "DGM1")
            Assert.True(HMapDGM.setDGMBorder(tr, doc, id, outline))
            Assert.Equal({"0,0,100 0,10,120 10,0,110"}, Sorted(Tris(surf)))
            Assert.True(HMapDGM.setDGMBorderIsland(tr, doc, id, island, False))
            Assert.True(HMapDGM.setDGMBorder_AddIslands(tr, id, New ObjectIdCollection({island2.ObjectId})))
            Assert.True(HMapDGM.setDGMBorder_AddIslandIslands(tr, id, New ObjectIdCollection({hidden.ObjectId})))
            Assert.Equal(44.0, Area(Tris(surf)))
            Assert.True(OnPlane(Tris(surf), 0))
            Assert.Equal({"HMapBorder_" & Hex(outline.Handle.Value), "HMapBorder_" & Hex(island.Handle.Value), "DGM1_Inner_" & Hex(island2.Handle.Value) & "_" & Hex(island2.Handle.Value), "DGM1_Inner_" & Hex(hidden.Handle.Value) & "_" & Hex(hidden.Handle.Value)},
                         surf.Boundaries.Cast(Of IAeccSurfaceBoundary)().Select(Function(b) b.Name).ToArray())

            Assert.True(HMapDGM.setDGMBorder(tr, doc, id, outline))
            Assert.Equal(1, CType(surf.Boundaries, IAeccSurfaceBoundaries).Count)
            Assert.Equal(50.0, Area(Tris(surf)))
            Assert.True(HMapDGM.removeDGMBorders(surf))
            Assert.Equal(0, CType(surf.Boundaries, IAeccSurfaceBoundaries).Count)
            Assert.Equal(110.0, Area(Tris(surf)))
        End Using
    End Sub

    ''' <summary>An erased curve, a null id and a deleted surface are refused; a curve outside the drawing cannot be a boundary.</summary>
    <Fact>
    Public Sub SurfaceEditsRefuseErasedCurvesInvalidIdsAndDeletedSurfaces()
        Dim doc = SurfaceTests.Start()
        Dim surf = Surface(doc, "DGM1", Planar)
        HMapDGM.DGMGetCreate(doc, "DGM2", "", True)
        Dim outline = SurfaceTests.Append(doc, Poly(True, 0, 0, 10, 0, 0, 10))
        Dim gone = SurfaceTests.Append(doc, Poly(True, 0, 0, 10, 0, 0, 10))
        Dim before = TORTERIOMessaging.MessagesLastID()
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim id = HMapDGM.getDgmIDByName(tr, doc, "DGM1")
            Dim deleted = HMapDGM.getDgmIDByName(tr, doc, "DGM2")
            HMapDGM.DGMDelete("DGM2")
            gone.Erase()
            Assert.False(HMapDGM.setDGMBorder(tr, doc, id, gone))
            Assert.False(HMapDGM.setDGMBorderIsland(tr, doc, ObjectId.Null, outline))
            Assert.False(HMapDGM.setDGMBorder(tr, doc, deleted, outline))
            Assert.False(HMapDGM.setDGMBreakLines(tr, doc, deleted))
            Assert.False(HMapDGM.setDGMContourBreaks(tr, doc, deleted))
            Assert.False(HMapDGM.setDGMBorder(tr, doc, id, Poly(True, 0, 0, 10, 0, 0, 10)))
        End Using
        Dim text = Messages(before)
        Assert.Equal(5, text.Split({"Kein Name für Gelände angegeben"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("Grenze konnte dem Gelände nicht zugewiesen werden (Handle: &h0)", text)
        Assert.Equal(0, CType(surf.Boundaries, IAeccSurfaceBoundaries).Count)
        Assert.Equal(2, Tris(surf).Count)
    End Sub

    ''' <summary>
    ''' The source is one planar triangle around everything, so the draped square 0..10 and the island 4..6 keep
    ''' their corners; the new surface is the square without the island (96) in 8 triangles, raised by 1.5.
    ''' </summary>
    <Fact>
    Public Sub BuildsASurfaceFromAnOutlineAndIslandsWithTheSourceHeights()
        Dim doc = SurfaceTests.Start()
        Surface(doc, "Quelle", {-20, -20, 40, 60, -20, 120, -20, 60, 200})
        Dim before = TORTERIOMessaging.MessagesLastID()
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim source = tr.GetObject(HMapDGM.getDgmIDByName(tr, doc, "Quelle"), OpenMode.ForRead)
            Dim res = HMapDGM.DGMCreateFromBoundaries(tr, doc, source, "DGM2", Coll(Poly(True, 0, 0, 10, 0, 10, 10, 0, 10)), Coll(Poly(True, 4, 4, 6, 4, 6, 6, 4, 6)), "HMapBorder", False, False, 1.5)
            Dim dest = CType(res(0).AcadObject, IAeccTinSurface)
            Assert.Equal("DGM2", dest.Name)
            Assert.Equal({"HMapBreakLines3D0"}, Descriptions(dest))
            Assert.Equal(2, CType(dest.Boundaries, IAeccSurfaceBoundaries).Count)
            Assert.Equal(8, Tris(dest).Count)
            Assert.Equal(96.0, Area(Tris(dest)))
            Assert.True(OnPlane(Tris(dest), 1.5))

            Dim faces = HMapDGM.DGMCreateFromBoundaries(tr, doc, source, "DGM3", Coll(Poly(True, 0, 0, 10, 0, 10, 10, 0, 10)), Nothing, "HMapBorder", True, True, 0)
            Assert.Equal(2, Tris(faces).Count)
            Assert.Equal(100.0, Area(Tris(faces)))
            Assert.True(OnPlane(Tris(faces), 0))
            Assert.True(faces.Cast(Of Face)().All(Function(f) f.OwnerId = doc.Database.CurrentSpaceId))
            Assert.Equal({"DGM2", "Quelle"}, CType(doc.AcadDocument, IAeccDocument).Surfaces.Cast(Of IAeccSurface)().Select(Function(s) s.Name).OrderBy(Function(s) s).ToArray())
            Assert.Empty(Selected(doc, "POLYLINE", "*"))

            Assert.Null(HMapDGM.DGMCreateFromBoundaries(tr, doc, source, "DGM4", Coll(Poly(True, 100, 100, 110, 100, 110, 110)), Nothing, "HMapBorder", False, False, 0))
            Assert.Null(HMapDGM.DGMCreateFromBoundaries(tr, doc, source, "DGM4", Coll(Poly(True, 0, 0, 1, 0, 1, 1), Poly(True, 2, 2, 3, 2, 3, 3)), Nothing, "HMapBorder", False, False, 0))
            tr.Commit()
        End Using
        Dim text = Messages(before)
        Assert.Contains("Outline für Geländeerstellung konnte nicht auf Gelände projiziert werden", text)
        Assert.Contains("Mehr als eine Outline für Geländeerstellung ist derzeit nicht möglich", text)
    End Sub

    ''' <summary>
    ''' 100 copies of the line AB and the 3D polyline A-P(7,2,130) on the 3D layer make the packages 3D0 and 3D1;
    ''' P lies inside the circles of ABC and BDC, so the triangles become PAB, PBD, PDC and PCA. The 2D polyline
    ''' from (3.5,1) to (3.5,6) runs between the midpoints of AP and CP and takes their heights 115 and 125.
    ''' </summary>
    <Fact>
    Public Sub RebuildsTheBreaklinesFromTheLayersInPackagesOf100()
        Dim doc = SurfaceTests.Start()
        Dim surf = Surface(doc, "DGM1", Planar)
        For i As Integer = 1 To 100
            SurfaceTests.Append(doc, New Line(New Point3d(0, 0, 100), New Point3d(10, 0, 110)) With {.Layer = Settings.HMapDGM_BreakLine3DLayer})
        Next
        SurfaceTests.Append(doc, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 100), New Point3d(7, 2, 130)}), False) With {.Layer = Settings.HMapDGM_BreakLine3DLayer})
        Dim pl = Poly(False, 3.5, 1, 3.5, 6)
        pl.Layer = Settings.HMapDGM_BreakLine2DLayer
        SurfaceTests.Append(doc, pl)
        Dim face = SurfaceTests.Append(doc, New Face(New Point3d(0, 0, 0), New Point3d(1, 0, 0), New Point3d(0, 1, 0), True, True, True, True))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim id = HMapDGM.getDgmIDByName(tr, doc, "DGM1")
            Dim text = Printed(Sub() Assert.True(HMapDGM.setDGMBreakLines(tr, doc, id)))
            Assert.Contains("Bruchkanten 3D: 101 hinzugefügt", text)
            Assert.Contains("Bruchkanten 2D: 1 hinzugefügt", text)
            Assert.True(HMapDGM.setDGMBreakLines(tr, doc, id))
        End Using
        Assert.Equal({"HMapBreakLines3D0", "HMapBreakLines3D1", "HMapBreakLines2D0"}, Descriptions(surf))
        Assert.Equal(CType(3, AeccBreaklineElevationToUseType), surf.DefinitionProperties.ElevationToUse)
        Assert.Equal(Settings.HMapDGM_BreakLineCrossAllowed, surf.DefinitionProperties.AllowCrossingBreaklines)
        Dim corners = Tris(surf).SelectMany(Function(t) t).Select(AddressOf SurfaceTests.Txt).Distinct().OrderBy(Function(s) s).ToArray()
        Assert.Equal({"0,0,100", "0,10,120", "10,0,110", "10,12,134", "3.5,1,115", "3.5,6,125", "7,2,130"}, corners)

        Assert.True(HMapDGM.setDGMBreakLines3D(surf, CType(face, DBObject), False))
        Assert.Equal(3, surf.Breaklines.Count)
        Assert.True(HMapDGM.removeDGMBreakLines(surf))
        Assert.Equal(0, surf.Breaklines.Count)
        Assert.Equal(2, Tris(surf).Count)
    End Sub

    ''' <summary>
    ''' A flat surface A(0,0) B(8,6) C(6,8) D(14,14): the contour break BC is the edge between ABC and BCD, so each
    ''' of its ends moves 0.05 toward A (by -0.005 * (8,6) and (6,8)) and toward D (by +0.005 * (6,8) and (8,6)).
    ''' </summary>
    <Fact>
    Public Sub ContourBreaksAddOffsetLinesOnBothSidesAndReplaceEarlierOnes()
        Dim doc = SurfaceTests.Start()
        Dim surf = Surface(doc, "DGM1", {0, 0, 100, 8, 6, 100, 6, 8, 100, 14, 14, 100})
        SurfaceTests.Append(doc, New Line(New Point3d(8, 6, 100), New Point3d(6, 8, 100)) With {.Layer = Settings.HMapDGM_BreakLineContourBreakLayer})
        HMapDGM.setDGMBreakLines3D(surf, CType(SurfaceTests.Append(doc, New Line(New Point3d(0, 0, 100), New Point3d(14, 14, 100))), DBObject), False)
        Dim temp As String = Settings.HMapDGM_BreakLineContourBreakLayer & "_TEMP"
        Dim first As List(Of Entity)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim id = HMapDGM.getDgmIDByName(tr, doc, "DGM1")
            Assert.True(HMapDGM.setDGMContourBreaks(tr, doc, id))
            first = Selected(doc, "LINE", temp)
            Assert.Contains("Contour Bruchkanten: 2 hinzugefügt", Printed(Sub() Assert.True(HMapDGM.setDGMContourBreaks(tr, doc, id))))
            tr.Commit()
        End Using
        Assert.True(first.All(Function(l) l.IsErased))
        Dim kept = Selected(doc, "LINE", temp).Cast(Of Line)().ToList()
        Assert.Equal({"5.97,7.96,100 7.96,5.97,100", "6.04,8.03,100 8.03,6.04,100"},
                     kept.Select(Function(l) String.Join(" ", {SurfaceTests.Txt(l.StartPoint), SurfaceTests.Txt(l.EndPoint)}.OrderBy(Function(x) x))).OrderBy(Function(x) x).ToArray())
        Assert.All(kept, Sub(l) Assert.False(l.Visible))
        Assert.Equal({"HMapBreakLines3D0", "HMapContourBreakLines3D0"}, Descriptions(surf))
    End Sub

    ''' <summary>
    ''' Issue 15. P(0,0,100) R(10,0,90) Q(10,10,100) S(-1,12,100) give the triangles PRQ and PQS; the contour line
    ''' P->Q->S runs along the diagonal PQ (R shares X with Q and Y with P, and is still the corner off PQ) and
    ''' then along the outline QS. PQ moves 0.05 toward R (z 100 - 0.05/sqrt 2 = 99.965) and toward S; QS moves
    ''' toward P only (z 100): three lines in either direction.
    ''' </summary>
    <Fact>
    Public Sub ContourBreaksFollowEverySegmentAndTheDiagonal()
        Dim doc = SurfaceTests.Start()
        Dim surf = Surface(doc, "DGM1", {0, 0, 100, 10, 0, 90, 10, 10, 100, -1, 12, 100})
        Dim temp As String = Settings.HMapDGM_BreakLineContourBreakLayer & "_TEMP"
        For Each pts As Point3d() In {({New Point3d(0, 0, 100), New Point3d(10, 10, 100), New Point3d(-1, 12, 100)}), ({New Point3d(-1, 12, 100), New Point3d(10, 10, 100), New Point3d(0, 0, 100)})}
            Dim brk = SurfaceTests.Append(doc, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(pts), False) With {.Layer = Settings.HMapDGM_BreakLineContourBreakLayer})
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                Assert.Contains("Contour Bruchkanten: 3 hinzugefügt", Printed(Sub() Assert.True(HMapDGM.setDGMContourBreaks(tr, doc, HMapDGM.getDgmIDByName(tr, doc, "DGM1")))))
                tr.Commit()
            End Using
            Assert.Equal({"-0.004,0.05,100 9.951,10.009,100", "0.035,0,99.965 10,9.965,99.965", "-0.996,11.95,100 9.965,9.965,100"},
                         Selected(doc, "LINE", temp).Cast(Of Line)().Where(Function(l) Not l.IsErased).Select(Function(l) String.Join(" ", {SurfaceTests.Txt(l.StartPoint), SurfaceTests.Txt(l.EndPoint)}.OrderBy(Function(x) x))).OrderBy(Function(x) x).ToArray())
            brk.Erase()
        Next
    End Sub

    <Fact>
    Public Sub ContourLabellingIsSentWithTheSurfaceSelectedByHandleWhenThereAreSeveral()
        Dim doc = SurfaceTests.Start()
        HMapDGM.DGMGetCreate(doc, "DGM1", "", True)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim id = HMapDGM.getDgmIDByName(tr, doc, "DGM1")
            Assert.Equal("[sent] _AddContourLabeling\n", Printed(Sub() Assert.True(HMapDGM.setDGMContourText(tr, doc, id))).Trim())
            Dim second As IAeccTinSurface = HMapDGM.DGMGetCreate(doc, "DGM2", "", True)
            id = HMapDGM.getDgmIDByName(tr, doc, "DGM2")
            Assert.Equal({"[sent] _AddContourLabeling\n", "[sent] (handent """ & second.Handle & """)\n", "[selects] AeccDbSurfaceTin " & second.Handle & " ""DGM2"""},
                         Printed(Sub() Assert.True(HMapDGM.setDGMContourText(tr, doc, id))).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
        End Using
    End Sub

    ' ---- Issue 6 ----

    ''' <summary>
    ''' The outline ABC cuts the copy down to ABC, raised by 1.5. With HMapDGM_BorderBreakLines off, a boundary keeps
    ''' whole triangles by their centroids: the region R holds those of ABC (3.33,3.33) and BDC (6.67,7.33), so both
    ''' come back as faces (raised by 1); the extents check tests
    ''' each face at the middle of a median, which for ABC ((2.5,2.5), (5,2.5) or (2.5,5)) lies in R and for BDC
    ''' ((7.5,5.5), (7.5,8.5) or (5,8)) does not, so only ABC is returned.
    ''' </summary>
    <Fact>
    Public Sub CopiesAndSplitsASurfaceIntoARaisedCopyOrItsFaces()
        Dim doc = SurfaceTests.Start()
        Dim src = Surface(doc, "DGM1", Planar)
        Dim breaks As Boolean = Settings.HMapDGM_BorderBreakLines
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim source = tr.GetObject(HMapDGM.getDgmIDByName(tr, doc, "DGM1"), OpenMode.ForRead)
            Dim part = CType(HMapDGM.DGMCopyAndSplit(tr, doc, source, "DGM1_Teil", Coll(Poly(True, 0, 0, 10, 0, 0, 10)), Nothing, "HMapBorder", False, False, 1.5, False)(0).AcadObject, IAeccTinSurface)
            Assert.Equal("DGM1_Teil", part.Name)
            Assert.Equal(1, CType(part.Boundaries, IAeccSurfaceBoundaries).Count)
            Assert.Equal({"0,0,101.5 0,10,121.5 10,0,111.5"}, Sorted(Tris(part)))
            Assert.Equal(2, Tris(src).Count)
            Settings.HMapDGM_BorderBreakLines = False
            Try
                Dim r As Double() = {2, 2, 6, 2, 7.2, 7.6, 2, 6}
                Dim all = HMapDGM.DGMCopyAndSplit(tr, doc, source, "", Coll(Poly(True, r)), Nothing, "HMapBorder", True, False, 1, False)
                Assert.Equal({"0,0,101 0,10,121 10,0,111", "0,10,121 10,0,111 10,12,135"}, Sorted(Tris(all)))
                Dim inside = HMapDGM.DGMCopyAndSplit(tr, doc, source, "", Coll(Poly(True, r)), Nothing, "HMapBorder", True, True, 1, True)
                Assert.Equal({"0,0,101 0,10,121 10,0,111"}, Sorted(Tris(inside)))
                Assert.True(inside.Cast(Of Face)().All(Function(f) f.OwnerId = doc.Database.CurrentSpaceId))
            Finally
                Settings.HMapDGM_BorderBreakLines = breaks
            End Try
            tr.Commit()
        End Using
        Assert.Equal({"DGM1", "DGM1_Teil", "HMapTemp"}, CType(doc.AcadDocument, IAeccDocument).Surfaces.Cast(Of IAeccSurface)().Select(Function(s) s.Name).OrderBy(Function(s) s).ToArray())
    End Sub

    <Fact>
    Public Sub CopyAndSplitRefusesNoOutlineAndSeveralOutlinesWithTheExtentsCheck()
        Dim doc = SurfaceTests.Start()
        Surface(doc, "DGM1", Planar)
        Dim before = TORTERIOMessaging.MessagesLastID()
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim source = tr.GetObject(HMapDGM.getDgmIDByName(tr, doc, "DGM1"), OpenMode.ForRead)
            Assert.Null(HMapDGM.DGMCopyAndSplit(tr, doc, source, "DGM2", New DBObjectCollection(), Nothing, "HMapBorder", False, False, 0, False))
            Assert.Null(HMapDGM.DGMCopyAndSplit(tr, doc, source, "", Coll(Poly(True, 0, 0, 5, 0, 0, 5), Poly(True, 6, 6, 9, 6, 6, 9)), Nothing, "HMapBorder", True, False, 0, True))
            tr.Commit()
        End Using
        Dim text = Messages(before)
        Assert.Contains("Fehler bei Kopieerstellung von BasisDGM (unzureichende Parameterübergabe an Funktion)", text)
        Assert.Contains("Fehler bei Kopieerstellung von BasisDGM (mehr als eine Aussenkante definiert)", text)
    End Sub

    ''' <summary>
    ''' On flat ground at 100 the square 0..10 is graded to 98 with a slope of 0.5: the offset is 2 / 0.5 = 4 inward,
    ''' so the surface runs from the square at 100 down to the square 4..6 at 98: 10 triangles over 100, of which
    ''' the two over the inner square (4) lie at 98. Down to 97 the offset would be 6, more than half the square.
    ''' </summary>
    <Fact>
    Public Sub GradingObjectSlopesFromTheDrapedCurveToTheTargetHeight()
        Dim doc = SurfaceTests.Start()
        Surface(doc, "DGM1", {-10, -10, 100, 20, -10, 100, -10, 20, 100, 20, 20, 100})
        Dim cut As Curve = SurfaceTests.Append(doc, Poly(True, 0, 0, 10, 0, 10, 10, 0, 10))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim id = HMapDGM.getDgmIDByName(tr, doc, "DGM1")
            Dim grade = CType(HMapDGMGradingObj.createDtmGradeObj(tr, doc, id, cut, "Planum", 0.5, 98, HMapDGMGradingObj.DestHeightType.Absolut, False)(0).AcadObject, IAeccTinSurface)
            Assert.Equal({"HMapBreakLines3D0", "HMapBreakLines3D0"}, Descriptions(grade))
            Assert.StartsWith("Planum_Outer_", CType(grade.Boundaries, IAeccSurfaceBoundaries)(0).Name)
            Assert.Equal(1, CType(grade.Boundaries, IAeccSurfaceBoundaries).Count)
            Dim t = Tris(grade)
            Assert.Equal(10, t.Count)
            Assert.Equal(100.0, Area(t))
            Assert.Equal(4.0, Area(t.Where(Function(x) x.All(Function(p) p.Z = 98))))
            Assert.Equal({"0,0,100", "0,10,100", "10,0,100", "10,10,100", "4,4,98", "4,6,98", "6,4,98", "6,6,98"}, t.SelectMany(Function(x) x).Select(AddressOf SurfaceTests.Txt).Distinct().OrderBy(Function(s) s).ToArray())

            Dim faces = HMapDGMGradingObj.createDtmGradeObj(tr, doc, id, cut, "Planum2", 0.5, -2, HMapDGMGradingObj.DestHeightType.RelToTopPoint, True)
            Assert.Equal(Sorted(t), Sorted(Tris(faces)))
            Dim before = TORTERIOMessaging.MessagesLastID()
            Assert.Equal(0, HMapDGMGradingObj.createDtmGradeObj(tr, doc, id, cut, "Planum3", 0.5, 97, HMapDGMGradingObj.DestHeightType.Absolut, False).Count)
            Assert.Contains("DgmGrade-Erstellung ist mit dieser Zielhoehen und Neigungsangabe nicht möglich", Messages(before))
            tr.Commit()
        End Using
        Assert.Equal({"DGM1", "Planum"}, CType(doc.AcadDocument, IAeccDocument).Surfaces.Cast(Of IAeccSurface)().Select(Function(s) s.Name).OrderBy(Function(s) s).ToArray())
        Assert.Equal({cut.ObjectId}, Selected(doc, "LINE,LWPOLYLINE,POLYLINE", "*").Select(Function(e) e.ObjectId).ToArray())
    End Sub

End Class
