Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.ApplicationServices
Imports TORTERIO.HMap
Imports TORTERIO.TORTERIOTools
Imports Xunit
Imports TORTERIOAcTools = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools

''' <summary>
''' Issue 11. Alignment AC000 runs from 0,0 to 100,0 (its left is +y). Surface DGM: corners (0,-20,100), (100,-20,110),
''' (100,20,130), (0,20,120) and the centre (50,0,120), four triangles fanning from the centre: left z = 110 + 0.2x + 0.5y,
''' top z = 115 + 0.1x + 0.25y, bottom z = 115 + 0.1x + 0.75y, right z = 120 + 0.5y. The centre's edges to (0,±20)
''' cross x = 20 at y = ±12, those to (100,±20) cross x = 70 at y = ±8. Surface Planum: one flat triangle at height 100
''' around it all. AC000 has a surface profile of each.
''' </summary>
Public Class SectionTests

    ''' <summary>
    ''' Opens a fresh copy of section.dwg.txt through the ByRef doc, so the caller gets the drawing
    ''' that every later call works on. It draws the polyline (0,0)-(100,0), makes it an alignment
    ''' with style "Standard", then builds both TIN surfaces and adds one surface profile of each.
    ''' </summary>
    Private Shared Function Setup(ByRef doc As Document) As IAeccAlignment
        doc = AlignmentTests.OpenCopy("section.dwg.txt")
        Dim a = AlignmentTests.Create(doc, AlignmentTests.AddCurve(doc, AlignmentTests.Poly(0, 0, 100, 0)), "Standard")
        Dim surfaces = CType(doc.AcadDocument, IAeccDocument).Surfaces
        ' Each tuple pairs a surface name with flat x,y,z triples: five points for DGM and three
        ' for Planum, whose triangle reaches from -100 to 200 and so covers every sample line.
        For Each s In {("DGM", New Double() {0, -20, 100, 100, -20, 110, 100, 20, 130, 0, 20, 120, 50, 0, 120}),
                       ("Planum", New Double() {-100, -100, 100, 200, -100, 100, 50, 200, 100})}
            surfaces.AddTinSurface(New AeccTinCreationData With {.Name = s.Item1, .Style = "Standard", .Layer = "C-DGM"}).AddPointMultiple(s.Item2)
            ' The profile is added in the same pass as its surface and after AddTinSurface, so the
            ' surface it names already exists. It takes the surface's name and spans stations 0 to
            ' 100, the whole alignment.
            a.Profiles.AddFromSurface(s.Item1, AeccProfileType.aeccProfileExistingGround, "Standard", s.Item1, 0, 100, "0")
        Next
        Return a
    End Function

    ''' <summary>createSampleLinesByPolyline with style "Querprofil", picking the alignment, then polylines through these x,y.</summary>
    Private Shared Function CreateSampleLines(doc As Document, a As IAeccAlignment, ParamArray lines As Double()()) As Collection
        ' Clear drops answers left over from earlier calls, so the prompts consume only what is
        ' fed here. The alignment handle is queued first, then one polyline per line in the given
        ' order. With no lines only the alignment is queued, which makes the creation return
        ' Nothing.
        StandIn.HostIO.Clear()
        StandIn.HostIO.Feed(a.Handle)
        For Each l In lines
            StandIn.HostIO.Feed(AlignmentTests.AddCurve(doc, AlignmentTests.Poly(l)))
        Next
        Return AcadVersionSpecific.createSampleLinesByPolyline(doc, "Querprofil")
    End Function

    ''' <summary>
    ''' Queues the answers in prompt order: the sample line handle, then an insertion point as "x,y"
    ''' text. Leaving the point out makes createSectionViews return Nothing.
    ''' </summary>
    Private Shared Function CreateViews(doc As Document, ParamArray answers As String()) As Collection
        StandIn.HostIO.Clear()
        StandIn.HostIO.Feed(answers)
        Return AcadVersionSpecific.createSectionViews(doc, "Querprofilplan", "Standard", "Standard")
    End Function

    ''' <summary>
    ''' Flattens a section into offset, elevation pairs and rounds each value to 6 places, so float
    ''' noise does not break exact comparisons such as 105.75.
    ''' </summary>
    Private Shared Function Pts(s As AeccSection) As Double()
        Return s.Points.Select(Function(d) Math.Round(d, 6)).ToArray()
    End Function

    <Fact>
    Public Sub CreatesNumberedSampleLinesWithASectionOfEachSurfaceProfile()
        Dim doc As Document = Nothing
        Dim a = Setup(doc)
        ' The first line stands at x=20 and is drawn from y=15 to y=-15. The second stands at x=70
        ' and is drawn the other way.
        Dim res = CreateSampleLines(doc, a, {20, 15, 20, -15}, {70, -15, 70, 15})
        Dim group = a.SampleLineGroups.Item(0)
        Assert.Equal({"AC000", "P_AL_QU_QUGR_B_LP$_____$QuerprofilLinienGruppe", "Querprofil"}, {group.Name, group.Layer, group.LabelGroups.Item(0).LabelStyle.Name})
        Assert.Equal({"DGM", "Planum"}, group.SampledSurfaces.Cast(Of IAeccSampledSurface)().Select(Function(s) CType(s.Surface, IAeccSurface).Name))
        Assert.Equal({"QP000", "QP001"}, res.Cast(Of IAeccSampleLine)().Select(Function(s) s.Name))
        Dim first = CType(res("QP000"), IAeccSampleLine), second = CType(res("QP001"), IAeccSampleLine)
        ' The alignment starts at 0,0 and runs along +x, so each station equals the line's x.
        Assert.Equal({20.0, 70.0}, {first.Station, second.Station})
        Assert.Equal({70.0, -15, 0, 70, 15, 0}, second.Vertices.Cast(Of IAeccSampleLineVertex)().SelectMany(Function(v) CType(v.Location, Double())))
        Assert.Equal({"Querprofil", "QP000 - DGM", "Querprofil"}, {first.StyleName, first.Sections.Item(0).Name, first.Sections.Item(0).StyleName})
        ' The left side (+y) gets negative offsets. Offset -15 is y=15 in the top triangle:
        ' 115+2+3.75=120.75. Offset -12 is y=12 in the left triangle: 110+4+6=120. Offset 12 gives
        ' 110+4-6=108. Offset 15 is y=-15 in the bottom triangle: 115+2-11.25=105.75.
        Assert.Equal({-15, 120.75, -12, 120, 12, 108, 15, 105.75}, Pts(first.Sections.Item(0)))
        ' At x=70, y=15 lies in the top triangle: 115+7+3.75=125.75. At y=±8 the right triangle
        ' gives 120±4, and y=-15 in the bottom triangle gives 115+7-11.25=110.75.
        Assert.Equal({-15, 125.75, -8, 124, 8, 116, 15, 110.75}, Pts(second.Sections.Item(0)))
        ' Sections follow the sampled surfaces, DGM then Planum. Planum is flat at 100, so its
        ' section has only its two ends.
        Assert.Equal({-15.0, 100, 15, 100}, Pts(second.Sections.Item(1)))
        Assert.Equal(AeccSectionStateType.aeccStateDynamic, second.Sections.Item(1).StaticDynamic)
        ' Both polylines become lines of the same group rather than each starting a group.
        Assert.Equal(2, group.SampleLines.Count)
    End Sub

    <Fact>
    Public Sub CreatesASectionViewWithADataBandAndLabelsForEachSection()
        Dim doc As Document = Nothing
        Dim a = Setup(doc)
        ' VB Collection indices start at 1, so (1) is the first sample line created.
        Dim sl = CType(CreateSampleLines(doc, a, {20, 15, 20, -15})(1), IAeccSampleLine)
        Dim views = CreateViews(doc, sl.Handle, "200,50")
        Assert.Equal(1, views.Count)
        Dim v = CType(views(1), IAeccSectionView)
        ' The view's name is the sample line's name with a three-digit counter: "QP000" becomes
        ' "QP000000", and a second view becomes "QP000001".
        Assert.Equal({"QP000000", "P_AL_QU_QUPV_B_LP$_____$QuerProfil", "Querprofilplan"}, {v.Name, v.Layer, v.StyleName})
        Assert.Equal({200.0, 50, 0}, CType(v.Location, Double()))
        Assert.Same(sl, v.Parent)
        ' The band set has one item per section, each with band style "Standard" and gap 0.
        Assert.Equal({"DGM/Standard/0", "Planum/Standard/0"}, v.BandSet.Cast(Of IAeccSectionViewBandSetItem)().Select(Function(b) CType(b.Section1, IAeccSection).Name & "/" & b.BandStyle.Name & "/" & b.Gap))
        Assert.Equal({"Standard", "Standard"}, sl.Sections.Cast(Of AeccSection)().Select(Function(s) s.LabelGroups(v).Item(0).LabelStyle.Name))
        Assert.All(v.Overrides.Cast(Of IAeccSectionOverride)(), Sub(o) Assert.True(o.Draw AndAlso o.OverrideStyle))
        ' A second view of the same sample line gets the next number.
        Assert.Equal("QP000001", CType(CreateViews(doc, sl.Handle, "300,50")(1), IAeccSectionView).Name)
    End Sub

    <Fact>
    Public Sub ReadsSavesAndReadsBackSampleLineSectionAndSectionViewProperties()
        Dim doc As Document = Nothing
        Dim a = Setup(doc)
        Dim sl = CType(CreateSampleLines(doc, a, {20, 15, 20, -15})(1), IAeccSampleLine)
        Dim v = CType(CreateViews(doc, sl.Handle, "200,50")(1), IAeccSectionView)
        ' The get/save functions take ObjectIds, so this lambda turns each COM handle into an id
        ' in the drawing's database.
        Dim id = Function(h As String) TORTERIOAcTools.getObjectIDByHandle(doc.Database, h)
        ' These ByRef outputs are reused for the sample line, the section and the view reads, each
        ' of which overwrites them.
        Dim name = "", style = "", styles As Collection = Nothing, label = "", labels As Collection = Nothing
        AcadVersionSpecific.getHMapObjCacheData_HMapSampleLine(id(sl.Handle), name, style, styles, label, labels)
        Assert.Equal({"QP000", "Querprofil", "Querprofil"}, {name, style, label})
        Assert.Equal({"Standard", "Querprofil"}, styles.Cast(Of String)())
        Assert.Equal({"Standard", "Nummer", "Querprofil"}, labels.Cast(Of String)())
        ' The later read expects the saved values even though tr is disposed without Commit.
        Using tr = doc.Database.TransactionManager.StartTransaction()
            AcadVersionSpecific.saveHMapObjCacheData_HMapSampleLine(tr, doc, id(sl.Handle), "QP100", "Standard", "Nummer")
        End Using
        AcadVersionSpecific.getHMapObjCacheData_HMapSampleLine(id(sl.Handle), name, style, styles, label, labels)
        Assert.Equal({"QP100", "Standard", "Nummer"}, {name, style, label})

        Dim sec = id(sl.Sections.Item(0).Handle)
        AcadVersionSpecific.getHMapObjCacheData_HMapSectionLine(sec, name, style, styles, label, labels)
        ' The section reads back the surface name "DGM", not the section's own name "QP000 - DGM".
        Assert.Equal({"DGM", "Querprofil", "Standard"}, {name, style, label})
        Assert.Equal({"Standard", "Querprofil"}, styles.Cast(Of String)())
        Assert.Equal({"Standard", "Hoehe"}, labels.Cast(Of String)())
        Using tr = doc.Database.TransactionManager.StartTransaction()
            AcadVersionSpecific.saveHMapObjCacheData_HMapSectionLine(tr, doc, sec, "Gelaende", "Standard", "Hoehe")
        End Using
        AcadVersionSpecific.getHMapObjCacheData_HMapSectionLine(sec, name, style, styles, label, labels)
        Assert.Equal({"Gelaende", "Standard", "Hoehe"}, {name, style, label})

        Dim scale, leftMain, leftSub, bottomMain, bottomSub As Double
        ' The outputs are the view's scale and the major and minor tick intervals of its left and
        ' bottom axes.
        AcadVersionSpecific.getHMapObjCacheData_HMapSectionView(id(v.Handle), name, scale, leftMain, leftSub, bottomMain, bottomSub, style, styles)
        Assert.Equal({"QP000000", "Querprofilplan"}, {name, style})
        Assert.Equal({1.0, 5, 1, 10, 1}, {scale, leftMain, leftSub, bottomMain, bottomSub})
        Assert.Equal({"Standard", "Querprofilplan"}, styles.Cast(Of String)())
        Using tr = doc.Database.TransactionManager.StartTransaction()
            AcadVersionSpecific.saveHMapObjCacheData_HMapSectionView(tr, doc, id(v.Handle), "Ansicht", 2, 2, 0.5, 20, 5, "Standard")
        End Using
        AcadVersionSpecific.getHMapObjCacheData_HMapSectionView(id(v.Handle), name, scale, leftMain, leftSub, bottomMain, bottomSub, style, styles)
        Assert.Equal({"Ansicht", "Standard"}, {name, style})
        Assert.Equal({2.0, 2, 0.5, 20, 5}, {scale, leftMain, leftSub, bottomMain, bottomSub})
        ' After the view moves to "Standard", "Querprofilplan" keeps the left major interval 5
        ' read before, so the saved 2 did not go into that style.
        Assert.Equal(5, CType(doc.AcadDocument, IAeccDocument).SectionViewStyles.Item("Querprofilplan").LeftAxis.MajorTickStyle.Interval)
        ' A deleted view can be neither read nor saved.
        Dim gone = id(v.Handle)
        v.Delete()
        Assert.False(AcadVersionSpecific.getHMapObjCacheData_HMapSectionView(gone, name, scale, leftMain, leftSub, bottomMain, bottomSub, style, styles))
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Assert.False(AcadVersionSpecific.saveHMapObjCacheData_HMapSectionView(tr, doc, gone, "Ansicht", 2, 2, 0.5, 20, 5, "Standard"))
        End Using
    End Sub

    <Fact>
    Public Sub ReportsNoAlignmentNoPolylineAPolylineBesideTheAlignmentOrNoInsertionPoint()
        Dim doc As Document = Nothing
        Dim a = Setup(doc)
        ' Only messages logged after this id are shown at the end, so earlier tests' messages do
        ' not count.
        Dim before = TORTERIOMessaging.MessagesLastID()
        StandIn.HostIO.Clear()
        ' With an empty queue no alignment is picked: "Keine Achse/Alignment ausgewählt".
        Assert.Null(AcadVersionSpecific.createSampleLinesByPolyline(doc, "Querprofil"))
        ' An alignment with no polyline gives "Keine Polylinie ausgewählt".
        Assert.Null(CreateSampleLines(doc, a))
        ' Only the first line is created. The second runs from y=15 to y=5 at x=30 and never
        ' reaches the alignment at y=0. The third crosses, yet after that failure it yields no
        ' sample line.
        Dim res = CreateSampleLines(doc, a, {20, 15, 20, -15}, {30, 15, 30, 5}, {40, 15, 40, -15})
        Assert.Equal({"QP000"}, res.Cast(Of IAeccSampleLine)().Select(Function(s) s.Name))
        Dim sl = CType(res(1), IAeccSampleLine)
        ' With the handle but no insertion point, no view is made and the run reports "Keine
        ' Einfuegepunkt ausgewählt".
        Assert.Null(CreateViews(doc, sl.Handle))
        Assert.Equal(0, sl.SectionViews.Count)
        ' The first pick is the sample line and is returned. The second is the alignment, which is
        ' not a sample line, so the call gives Nothing.
        StandIn.HostIO.Feed(sl.Handle, a.Handle)
        Dim aeccDoc = CType(doc.AcadDocument, IAeccDocument)
        Assert.Same(sl, HMapDGMV2.HMapSampleLine.selectSampleLine(aeccDoc))
        Assert.Null(HMapDGMV2.HMapSampleLine.selectSampleLine(aeccDoc))
        TORTERIOMessaging.MessagesShow(before)
        Dim text = Dialogs.CloseMessages()
        For Each m In {"Keine Achse/Alignment ausgewählt", "Keine Polylinie ausgewählt", "Fehler bei Querprofillinie-Erstellung (resultierend aus Fehlern in Teilmodulen)", "The sample line does not cross its alignment", "Fehler bei Querprofillinienerstellung", "Keine Einfuegepunkt ausgewählt"}
            Assert.Contains(m, text)
        Next
    End Sub

End Class
