Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports TORTERIO.HMap
Imports TORTERIO.TORTERIOTools
Imports Xunit
Imports TORTERIOAcTools = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools

Public Class ProfileViewTests

    ''' <summary>A drawing with alignment AC000 from 0,0 to 200,0 and its profiles Gelaende (100.4 to 104.6) and Plan (101 to 103).</summary>
    Private Shared Function AlignmentWithProfiles(ByRef doc As Document) As IAeccAlignment
        doc = AlignmentTests.OpenCopy("profileview.dwg.txt")
        Dim a = AlignmentTests.Create(doc, AlignmentTests.AddCurve(doc, AlignmentTests.Poly(0, 0, 200, 0)))
        For Each p In {("Gelaende", 100.4, 104.6), ("Plan", 101.0, 103.0)}
            Dim prof = a.Profiles.Add(p.Item1, AeccProfileType.aeccProfileExistingGround, "Standard")
            prof.PVIs.Add(0, p.Item2, AeccProfilePVICurveType.aeccProfilePVICurveTypeArc)
            prof.PVIs.Add(200, p.Item3, AeccProfilePVICurveType.aeccProfilePVICurveTypeArc)
        Next
        Return a
    End Function

    ''' <summary>createProfileView with style "Hoehenplan" and these answers to its prompts.</summary>
    Private Shared Function CreateView(doc As Document, ParamArray answers As String()) As IAeccProfileView
        StandIn.HostIO.Clear()
        StandIn.HostIO.Feed(answers)
        Return CType(AcadVersionSpecific.createProfileView(doc, "Hoehenplan"), IAeccProfileView)
    End Function

    ''' <summary>Each band as "profile/band style/gap" ("-" for a band without profile).</summary>
    Private Shared Function Bands(v As IAeccProfileView) As String()
        Return v.BandSet.Cast(Of IAeccProfileViewBandSetItem)().Select(Function(b) If(b.Profile1 Is Nothing, "-", b.Profile1.Name) & "/" & b.BandStyle.Name & "/" & b.Gap).ToArray()
    End Function

    <Fact>
    Public Sub CreatesANumberedViewShowingTheProfilesInItsDataBands()
        Dim doc As Document = Nothing
        Dim a = AlignmentWithProfiles(doc)
        Dim v = CreateView(doc, a.Handle, "500,0")
        Assert.Equal({"LSV_AC000000", "Hoehenplan", "0"}, {v.Name, v.StyleName, v.Layer})
        Assert.Equal({"Gelaende/Standard/2", "Plan/Standard/0", "-/Standard/5"}, Bands(v))
        Assert.Equal({100.0, 105.0}, {v.ElevationMin, v.ElevationMax})
        Assert.Equal({True, True}, v.Overrides.Cast(Of IAeccProfileOverride)().Select(Function(o) o.OverrideStyle))
        Assert.Equal("Hoehenplan", CType(a.Profiles.Item(1).LabelGroups(v).Item(0), IAeccProfileLabelStyleSet).Name)
        Assert.Equal("LSV_AC000001", CreateView(doc, a.Handle, "500,-100").Name)
        Assert.Equal(2, a.ProfileViews.Count)
    End Sub

    <Fact>
    Public Sub KeepsTheDataBandsInStepWithTheProfiles()
        Dim doc As Document = Nothing
        Dim a = AlignmentWithProfiles(doc)
        Dim v = CreateView(doc, a.Handle, "500,0")
        HMapDGMV2.HMapProfileView.updateProfileViews(a, {"Plan", "Gelaende"})
        Assert.Equal({"Plan/Standard/2", "Gelaende/Standard/0", "-/Standard/5"}, Bands(v))
        HMapDGMV2.HMapProfileView.updateProfileViews(a, {"Plan"})
        Assert.Equal({"Plan/Standard/2", "-/Standard/5"}, Bands(v))
        HMapDGMV2.HMapProfileView.updateProfileViews(a, {"Plan", "Gelaende"})
        Assert.Equal({"Plan/Standard/2", "Gelaende/Hoehenplan/5", "-/Standard/5"}, Bands(v))

        Dim daten = CType(CType(doc.AcadDocument, IAeccDocument).ProfileViewBandStyles.ProfileDataBandStyles.Item("Daten"), IAeccBandProfileDataStyle)
        Assert.True(HMapDGMV2.HMapProfileView.updateProfileViews(a.Profiles.Item("Plan"), daten))
        Assert.Equal({"Plan/Daten/2", "Gelaende/Hoehenplan/5", "-/Standard/5"}, Bands(v))
    End Sub

    <Fact>
    Public Sub PicksTheProfileViewAsTheManagedObjectElseNothing()
        Dim doc As Document = Nothing
        Dim a = AlignmentWithProfiles(doc)
        Dim v = CreateView(doc, a.Handle, "500,0")
        StandIn.HostIO.Clear()
        StandIn.HostIO.Feed(v.Handle, a.Handle)
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim picked = TryCast(AcadVersionSpecific.selectProfileView(doc, tr, "Höhenplan wählen: "), Autodesk.Civil.DatabaseServices.ProfileView)
            Assert.Equal("LSV_AC000000", picked.Name)
            Dim sta, elev As Double
            picked.FindStationAndElevationAtXY(550, 2, sta, elev)
            Assert.Equal({50.0, 102.0}, {sta, elev})
            Assert.Null(AcadVersionSpecific.selectProfileView(doc, tr, "Höhenplan wählen: "))
            Assert.Null(AcadVersionSpecific.selectProfileView(doc, tr, "Höhenplan wählen: "))
        End Using
    End Sub

    <Fact>
    Public Sub ReadsSavesAndReadsBackViewProperties()
        Dim doc As Document = Nothing
        Dim a = AlignmentWithProfiles(doc)
        Dim v = CreateView(doc, a.Handle, "500,0")
        Dim id = TORTERIOAcTools.getObjectIDByHandle(doc.Database, v.Handle)
        Dim name = "", eMin, eMax, vs, lMain, lSub, bMain, bSub As Double, style = "", band = "", section = "", toRight As Boolean
        Dim styles As Collection = Nothing, bandStyles As Collection = Nothing, sections As Collection = Nothing
        Dim read = Sub() AcadVersionSpecific.getHMapObjCacheData_HMapProfileView(id, name, eMin, eMax, vs, lMain, lSub, bMain, bSub, style, styles, band, bandStyles, section, sections, toRight)
        read()
        Assert.Equal({"LSV_AC000000", "Hoehenplan", "Standard", ""}, {name, style, band, section})
        Assert.Equal({100.0, 105.0, 1.0, 10.0, 1.0, 100.0, 10.0}, {eMin, eMax, vs, lMain, lSub, bMain, bSub})
        Assert.Equal({"Standard", "Hoehenplan"}, styles.Cast(Of String)())
        Assert.Equal({"Standard", "Daten"}, bandStyles.Cast(Of String)())
        Assert.Equal(0, sections.Count)
        Assert.True(toRight)

        name = "Laengsschnitt" : eMin = 95 : eMax = 110 : vs = 10 : lMain = 5 : lSub = 0.5 : bMain = 50 : bSub = 0 : band = "Daten" : toRight = False
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Assert.True(AcadVersionSpecific.saveHMapObjCacheData_HMapProfileView(tr, doc, id, name, eMin, eMax, vs, lMain, lSub, bMain, bSub, style, band, section, toRight))
        End Using
        name = "" : eMin = 0 : eMax = 0 : vs = 0 : lMain = 0 : lSub = 0 : bMain = 0 : bSub = 0 : band = "" : toRight = True
        read()
        Assert.Equal({"Laengsschnitt", "Hoehenplan", "Daten"}, {name, style, band})
        Assert.Equal({95.0, 110.0, 10.0, 5.0, 0.5, 50.0, 10.0}, {eMin, eMax, vs, lMain, lSub, bMain, bSub})
        Assert.False(toRight)
        Assert.Equal({"Gelaende/Daten/2", "Plan/Daten/0", "-/Standard/5"}, Bands(v))
        Dim managed = CType(TORTERIOAcTools.getObjectByHandle(Nothing, doc.Database, v.Handle, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileView)
        Dim sta, elev As Double
        managed.FindStationAndElevationAtXY(550, 70, sta, elev)
        Assert.Equal({50.0, 102.0}, {sta, elev})
    End Sub

    ''' <summary>Issue 17: the host's COMException for a name in use ends in the plug-in's own Catch and message (the save returns True whatever happens).</summary>
    <Fact>
    Public Sub RefusesToSaveAViewUnderTheNameOfAnotherView()
        Dim doc As Document = Nothing
        Dim a = AlignmentWithProfiles(doc)
        Dim v = CreateView(doc, a.Handle, "500,0")
        Dim other = CreateView(doc, a.Handle, "500,-100").Name
        Dim id = TORTERIOAcTools.getObjectIDByHandle(doc.Database, v.Handle)
        Dim before = TORTERIOMessaging.MessagesLastID()
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Assert.True(AcadVersionSpecific.saveHMapObjCacheData_HMapProfileView(tr, doc, id, other, 100, 105, 1, 10, 1, 100, 10, "Hoehenplan", "Standard", "", True))
        End Using
        TORTERIOMessaging.MessagesShow(before)
        Assert.Contains("Fehler bei Sichern der ProfileView/Höhenplan-Eigenschaften", Dialogs.CloseMessages())
        Assert.Equal("LSV_AC000000", v.Name)
    End Sub

    <Fact>
    Public Sub GivesNothingForACancelledPickOrNoInsertionPoint()
        Dim doc As Document = Nothing
        Dim a = AlignmentWithProfiles(doc)
        Dim before = TORTERIOMessaging.MessagesLastID()
        Assert.Null(CreateView(doc, ""))
        Assert.Null(CreateView(doc, a.Handle))
        TORTERIOMessaging.MessagesShow(before)
        Dim text = Dialogs.CloseMessages()
        Assert.Contains("Keine Achse/Alignment ausgewählt", text)
        Assert.Contains("Keine Einfuegepunkt ausgewählt", text)
        Assert.Equal(0, a.ProfileViews.Count)
    End Sub

End Class
