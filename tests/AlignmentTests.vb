Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TORTERIO.HMap
Imports TORTERIOAcTools = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports TORTERIO.TORTERIOTools
Imports Xunit

Public Class AlignmentTests

    ''' <summary>Loads the plug-in and opens a copy of a test drawing under a file name of its own (the plug-in
    ''' finds the Civil document by file name, so two tests must not share one).</summary>
    Friend Shared Function OpenCopy(name As String) As Document
        TestHost.LoadPlugin()
        Dim copy As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & "_" & name)
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name), copy)
        Dim doc = TestHost.OpenDrawing(copy)
        IO.File.Delete(copy)
        Return doc
    End Function

    ''' <summary>Puts the curve into model space on layer C-ACHSE; returns its handle.</summary>
    Friend Shared Function AddCurve(doc As Document, c As Curve) As String
        Using tr = doc.Database.TransactionManager.StartTransaction()
            c.Layer = "C-ACHSE"
            TORTERIOAcTools.getModelSpace(tr, doc.Database, OpenMode.ForWrite).AppendEntity(c)
            tr.AddNewlyCreatedDBObject(c, True)
            tr.Commit()
        End Using
        Return c.Handle.ToString()
    End Function

    ''' <summary>A polyline through x,y pairs.</summary>
    Friend Shared Function Poly(ParamArray xy As Double()) As Polyline
        Dim pl As New Polyline()
        For i = 0 To xy.Length \ 2 - 1
            pl.AddVertexAt(i, New Point2d(xy(2 * i), xy(2 * i + 1)), 0, 0, 0)
        Next
        Return pl
    End Function

    ''' <summary>createAlignmentByPolyline with the curve of that handle picked.</summary>
    Friend Shared Function Create(doc As Document, handle As String, Optional style As String = "Achse") As IAeccAlignment
        StandIn.HostIO.Clear()
        StandIn.HostIO.Feed(handle)
        Return CType(AcadVersionSpecific.createAlignmentByPolyline(doc, style, "Achsbeschriftung"), IAeccAlignment)
    End Function

    Private Shared Function Located(a As IAeccAlignment, station As Double, offset As Double) As Double()
        Dim e, n As Double
        a.PointLocation(station, offset, e, n)
        Return {Math.Round(e, 9), Math.Round(n, 9)}
    End Function

    <Fact>
    Public Sub CreatesNumberedAlignmentsAlongAPolylineAndThroughTheVerticesOfOtherCurves()
        Dim doc = OpenCopy("alignment.dwg.txt")
        Dim pl = Poly(0, 0, 30, 40, 30, 100, 50, 100)
        pl.SetBulgeAt(2, -1)
        Dim a = Create(doc, AddCurve(doc, pl))
        Assert.Equal({"AC000", "C-ACHSE", "Achse"}, {a.Name, a.Layer, a.StyleName})
        Assert.Equal(110 + 10 * Math.PI, a.Length, 9)
        Assert.Equal(0, a.StartingStation)
        Assert.Equal(a.Length, a.EndingStation, 9)
        Assert.Equal({30.0, 40.0}, Located(a, 50, 0))
        Assert.Equal({35.0, 70.0}, Located(a, 80, 5))
        Assert.Equal({40.0, 108.0}, Located(a, 110 + 5 * Math.PI, 2))
        Dim sta, off As Double
        a.StationOffset(25, 75, sta, off)
        Assert.Equal({85.0, -5.0}, {Math.Round(sta, 9), Math.Round(off, 9)})

        Dim b = Create(doc, AddCurve(doc, New Line(New Point3d(0, 0, 0), New Point3d(0, -25, 0))))
        Assert.Equal("AC001", b.Name)
        Assert.Equal(25, b.Length, 9)
        Dim sites = CType(doc.AcadDocument, IAeccDocument).Sites
        Assert.Equal(1, sites.Count)
        Assert.Equal("HMapSite", sites.Item(0).Name)
        Assert.Equal(2, sites.Item(0).Alignments.Count)
    End Sub

    <Fact>
    Public Sub FindsAnAlignmentByNameByPickItsSiteAndItAsACurve()
        Dim doc = OpenCopy("alignment.dwg.txt")
        Dim pl = AddCurve(doc, Poly(0, 0, 30, 40, 30, 100))
        Dim a = Create(doc, pl)
        Dim aeccDoc = CType(doc.AcadDocument, IAeccDocument)
        Assert.Same(a, HMapDGMV2.HMapAlignment.getAlignmentByName(aeccDoc, "ac000"))
        Assert.Null(HMapDGMV2.HMapAlignment.getAlignmentByName(aeccDoc, "AC001"))
        Assert.Equal("HMapSite", HMapDGMV2.HMapAlignment.getAlignmentSite(aeccDoc, a).Name)
        StandIn.HostIO.Clear()
        StandIn.HostIO.Feed(a.Handle, pl)
        Assert.Same(a, HMapDGMV2.HMapAlignment.selectAlignment(aeccDoc))
        Assert.Null(HMapDGMV2.HMapAlignment.selectAlignment(aeccDoc))

        Dim curve As Curve = Nothing, startSta, endSta As Double
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Assert.True(HMapDGMV2.HMapAlignment.getAlignmentByNameAsCurve(tr, doc.Database, "Ac000", curve, startSta, endSta))
            Assert.Equal({0.0, 110.0}, {startSta, endSta})
            Assert.Equal(50, curve.GetDistAtPoint(New Point3d(30, 40, 0)), 9)
            Assert.Equal(New Point3d(30, 70, 0), curve.GetPointAtDist(80))
            Assert.False(HMapDGMV2.HMapAlignment.getAlignmentByNameAsCurve(tr, doc.Database, "AC001", Nothing, 0, 0))
        End Using
    End Sub

    <Fact>
    Public Sub ReadsSavesAndReadsBackAlignmentProperties()
        Dim doc = OpenCopy("alignment.dwg.txt")
        Dim a = Create(doc, AddCurve(doc, Poly(0, 0, 0, 100)))
        Dim id = TORTERIOAcTools.getObjectIDByHandle(doc.Database, a.Handle)
        Dim name = "", main, minor, sta0 As Double, style = "", styles As Collection = Nothing, label = "", labels As Collection = Nothing
        Assert.True(AcadVersionSpecific.getHMapObjCacheData_HMapAlignment(id, name, main, minor, sta0, style, styles, label, labels))
        Assert.Equal({"AC000", "Achse", "Standard"}, {name, style, label})
        Assert.Equal({100.0, 20.0, 0.0}, {main, minor, sta0})
        Assert.Equal({"Standard", "Bestand", "Achse"}, styles.Cast(Of String)())
        Assert.Equal({"Standard", "Km"}, labels.Cast(Of String)())

        name = "Haupt" : main = 50 : minor = 10 : sta0 = 1000 : style = "Bestand" : label = "Km"
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Assert.True(AcadVersionSpecific.saveHMapObjCacheData_HMapAlignment(tr, doc, id, name, main, minor, sta0, style, label))
        End Using
        name = "" : main = 0 : minor = 0 : sta0 = 0 : style = "" : label = ""
        AcadVersionSpecific.getHMapObjCacheData_HMapAlignment(id, name, main, minor, sta0, style, styles, label, labels)
        Assert.Equal({"Haupt", "Bestand", "Km"}, {name, style, label})
        Assert.Equal({50.0, 10.0, 1000.0}, {main, minor, sta0})
        Assert.Equal("Km", a.LabelSet.MinorStationLabelSet.Item(0).Style.Name)
        Assert.Equal(1100, a.EndingStation)

        Dim labelId = TORTERIOAcTools.getObjectIDByHandle(doc.Database, a.LabelSet.MinorStationLabelSet.Item(0).Handle)
        Assert.Equal(id, AcadVersionSpecific.getHandle_HMapAlignment(labelId))
        Dim plId = TORTERIOAcTools.getObjectIDByHandle(doc.Database, AddCurve(doc, Poly(0, 0, 1, 1)))
        Assert.True(AcadVersionSpecific.getHandle_HMapAlignment(plId).IsNull)
    End Sub

    <Fact>
    Public Sub GivesNothingForACancelledPickACurveOfNoLengthOrABlankStyleName()
        Dim doc = OpenCopy("alignment.dwg.txt")
        Dim before = TORTERIOMessaging.MessagesLastID()
        Assert.Null(Create(doc, ""))
        Assert.Equal(before, TORTERIOMessaging.MessagesLastID())
        Assert.Null(Create(doc, AddCurve(doc, Poly(5, 5, 5, 5))))
        Assert.Null(Create(doc, AddCurve(doc, Poly(0, 0, 10, 0)), " "))
        TORTERIOMessaging.MessagesShow(before)
        Dim text = Dialogs.CloseMessages()
        Assert.Contains("Fehler bei Achserstellung (Erstellung aus Polylinie fehlerhaft) (1)", text)
        Assert.Contains("Fehler bei Achserstellung, unzureichende Parameterangaben", text)
        Assert.Equal(0, CType(doc.AcadDocument, IAeccDocument).Sites.Item(0).Alignments.Count)
    End Sub

End Class
