' Reads and writes profile view properties and builds sample lines through the Civil 3D COM
' interop API. getHMapObjCacheData resolves a view from an AutoCAD ObjectId and copies its name,
' elevation range, scale, axis tick intervals, style names and direction into ByRef arguments.
' saveHMapObjCacheData takes the same values back, writes only those that differ, and updates the
' view once at the end. Both use the getBandStyle overloads to find bands by style type, and style
' lookups go through helpers that can create missing styles. createSamplelineByPolyline prepares
' an alignment's sample line group and surfaces, then turns a curve's points into a sample line
' with sections. Most errors are reported through the messaging helper instead of being thrown.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class HMapDGMV2
    Partial Public Class HMapProfileView


        ''' <summary>
        ''' Looks up a vertical geometry band style by name in the document's band style collection
        ''' through the shared getCreateStyle helper, creating it when createIfMissing is True. If
        ''' the lookup returns nothing, or returns an object that does not cast to the vertical
        ''' geometry interface, the result is Nothing. Exceptions are reported as a message and also
        ''' yield Nothing.
        ''' </summary>
        Private Shared Function getVertGeomBandStyle(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, StyleName As String, createIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccBandVerticalGeometryStyle
            getVertGeomBandStyle = Nothing
            Try
                getVertGeomBandStyle = TryCast(HMapDGMV2.HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.ProfileViewBandStyles.VerticalGeometryBandStyles, StyleName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccBandVerticalGeometryStyle)
            Catch ex As Exception
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Erstellung von Bandstil", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getVertGeomBandStyle")
            End Try
        End Function


        ''' <summary>
        ''' Same lookup as getVertGeomBandStyle, but against the superelevation band style
        ''' collection. A missing style, a failed cast or an exception yields Nothing; only the
        ''' exception path adds a message.
        ''' </summary>
        Private Shared Function getSuperElevBandStyle(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, StyleName As String, createIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccBandSuperElevationStyle
            getSuperElevBandStyle = Nothing
            Try
                getSuperElevBandStyle = TryCast(HMapDGMV2.HMapStyleHandling.getCreateStyle(AeccDoc, AeccDoc.ProfileViewBandStyles.SuperElevationBandStyles, StyleName, createIfMissing), Autodesk.AECC.Interop.Land.IAeccBandSuperElevationStyle)
            Catch ex As Exception
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Erstellung von Bandstil", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getSuperElevBandStyle")
            End Try
        End Function


        ''' <summary>
        ''' Scans the view's band set in index order and returns the style of the first band whose
        ''' style type equals BandStyleType. It returns Nothing for a null view, a null or empty
        ''' band set, or when no band matches.
        ''' </summary>
        Private Shared Function getBandStyle(ByRef ProfileView As Autodesk.AECC.Interop.Land.IAeccProfileView, ByRef BandStyleType As Autodesk.AECC.Interop.Land.AeccBandStyleType) As Autodesk.AECC.Interop.Land.IAeccBandStyle
            getBandStyle = Nothing
            Try
                If ProfileView IsNot Nothing AndAlso ProfileView.BandSet IsNot Nothing AndAlso ProfileView.BandSet.Count > 0 Then
                    For n As Int32 = 0 To ProfileView.BandSet.Count - 1
                        Dim BandSetItem = ProfileView.BandSet.Item(n)
                        Try
                            ' The BandStyle property is read by name through TypeDescriptor
                            ' instead of a typed member, so it works on whatever object the band
                            ' set hands back.
                            Dim bandItemTD As ComponentModel.PropertyDescriptorCollection = ComponentModel.TypeDescriptor.GetProperties(BandSetItem)
                            Dim bandItemPS As ComponentModel.PropertyDescriptor = bandItemTD("BandStyle")
                            Dim bandStyle = TryCast(bandItemPS.GetValue(BandSetItem), Autodesk.AECC.Interop.Land.IAeccBandStyle)
                            If bandStyle IsNot Nothing AndAlso bandStyle.Type = BandStyleType Then
                                getBandStyle = bandStyle
                                Exit For
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            Catch ex As Exception
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Abfrage von Bandstil (Datenband) aus Höhenplan/ProfileView", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getBandStyle")
            End Try
        End Function


        ''' <summary>
        ''' Single-item variant: returns the BandStyle of one band set item, read through
        ''' TypeDescriptor, or Nothing when the item is null or the property cannot be read. Unlike
        ''' the view overload it does not filter by style type, so callers check Type themselves.
        ''' </summary>
        Private Shared Function getBandStyle(ByRef BandSetItem As Autodesk.AECC.Interop.Land.IAeccBandSetItem) As Autodesk.AECC.Interop.Land.IAeccBandStyle
            getBandStyle = Nothing
            Try
                If BandSetItem IsNot Nothing Then
                    Try
                        Dim bandItemTD As ComponentModel.PropertyDescriptorCollection = ComponentModel.TypeDescriptor.GetProperties(BandSetItem)
                        Dim bandItemPS As ComponentModel.PropertyDescriptor = bandItemTD("BandStyle")
                        Dim bandStyle = TryCast(bandItemPS.GetValue(BandSetItem), Autodesk.AECC.Interop.Land.IAeccBandStyle)
                        If bandStyle IsNot Nothing Then getBandStyle = bandStyle
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Abfrage von Bandstil (Datenband) aus Höhenplan/ProfileView", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getBandStyle")
            End Try
        End Function


        ''' <summary>
        ''' Fills the ByRef arguments from the profile view behind ObjID so an editor can show and
        ''' cache them. The result is always True; failures show up only as messages. If the view
        ''' cannot be resolved, every output keeps the value the caller passed in.
        ''' </summary>
        Public Shared Function getHMapObjCacheData(ByRef ObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByRef Name As String, ByRef ElevMin As Double, ByRef ElevMax As Double, ByRef VertScale As Double,
                                                   ByRef LeftAxisIntervalMain As Double, ByRef LeftAxisIntervalSub As Double, ByRef BottomAxisIntervalMain As Double, ByRef BottomAxisIntervalSub As Double,
                                                   ByRef StyleName As String, ByRef StyleNameList As Microsoft.VisualBasic.Collection,
                                                   ByRef DataBandStyleName As String, ByRef DataBandStyleNameList As Microsoft.VisualBasic.Collection,
                                                   ByRef SectionBandStyleName As String, ByRef SectionBandStyleNameList As Microsoft.VisualBasic.Collection,
                                                   ByRef LeftToRight As Boolean) As Boolean
            getHMapObjCacheData = True
            Try
                Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = HMapDGM.getAeccApp(True).ActiveDocument
                ' HandleToObject expects the handle as a hexadecimal string, so the numeric handle
                ' is converted; a handle value of 255 becomes "FF".
                Dim ProfileView As Autodesk.AECC.Interop.Land.IAeccProfileView = AeccDoc.HandleToObject(Hex(ObjID.Handle.Value))
                If ProfileView IsNot Nothing Then
                    Name = ProfileView.Name
                    ElevMin = ProfileView.ElevationMin
                    ElevMax = ProfileView.ElevationMax
                    VertScale = ProfileView.VerticalScale
                    ' The axis tick intervals belong to the view's style, not the view, so they
                    ' are read from the style object.
                    Dim Style As Autodesk.AECC.Interop.Land.IAeccProfileViewStyle = ProfileView.Style
                    LeftAxisIntervalMain = Style.LeftAxis.MajorTickStyle.Interval
                    LeftAxisIntervalSub = Style.LeftAxis.MinorTickStyle.Interval
                    BottomAxisIntervalMain = Style.BottomAxis.MajorTickStyle.Interval
                    BottomAxisIntervalSub = Style.BottomAxis.MinorTickStyle.Interval
                    StyleName = ProfileView.StyleName
                    StyleNameList = New Microsoft.VisualBasic.Collection
                    ' Each style name is also the collection key, so a duplicate name would make
                    ' Add throw, and the outer catch would then end the read early.
                    For Each aStyle As Autodesk.AECC.Interop.Land.IAeccProfileViewStyle In AeccDoc.ProfileViewStyles
                        StyleNameList.Add(aStyle.Name, aStyle.Name)
                    Next
                    Dim AeccBandStyle As Autodesk.AECC.Interop.Land.IAeccBandStyle
                    ' Only the first data band found sets DataBandStyleName; if the view has no
                    ' data band, the caller's value is left unchanged.
                    AeccBandStyle = getBandStyle(ProfileView, Autodesk.AECC.Interop.Land.AeccBandStyleType.aeccBandTypeData)
                    If AeccBandStyle IsNot Nothing Then
                        DataBandStyleName = AeccBandStyle.Name
                    End If
                    DataBandStyleNameList = New Microsoft.VisualBasic.Collection
                    ' The list holds every profile data band style in the document, added without
                    ' keys, so it is the choice list for DataBandStyleName.
                    For n As Int32 = 0 To AeccDoc.ProfileViewBandStyles.ProfileDataBandStyles.Count - 1
                        DataBandStyleNameList.Add(AeccDoc.ProfileViewBandStyles.ProfileDataBandStyles.Item(n).Name)
                    Next
                    ' The section band name comes from the first cross-section data band, if any;
                    ' otherwise SectionBandStyleName keeps its incoming value.
                    AeccBandStyle = getBandStyle(ProfileView, Autodesk.AECC.Interop.Land.AeccBandStyleType.aeccBandTypeCrossSectionData)
                    If AeccBandStyle IsNot Nothing Then
                        SectionBandStyleName = AeccBandStyle.Name
                    End If
                    SectionBandStyleNameList = New Microsoft.VisualBasic.Collection
                    ' Only the aeccToRight direction maps to True; any other direction value reads
                    ' as False.
                    LeftToRight = (ProfileView.Style.GraphStyle.Direction = Autodesk.AECC.Interop.Land.AeccGraphDirectionType.aeccToRight)
                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Einlesen der ProfileView/Höhenplan-Eigenschaften (Main)", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getHMapObjCacheData", TORTERIOTools.TORTERIOMessaging.MsgTypes.Warning)
                End If
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Einlesen der ProfileView/Höhenplan-Eigenschaften", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.getHMapObjCacheData", ex)
            End Try
        End Function


        ''' <summary>
        ''' Writes edited values back to the profile view behind ObjID. Each property is compared
        ''' first, and only differences are written, with hasChanged deciding whether Update runs
        ''' once at the end. The result is always True; problems are reported as messages.
        ''' </summary>
        Public Shared Function saveHMapObjCacheData(ByRef TrAct As Transaction, ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef ObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByRef Name As String, ByRef ElevMin As Double, ByRef ElevMax As Double, ByRef VertScale As Double, ByRef LeftAxisIntervalMain As Double, ByRef LeftAxisIntervalSub As Double, ByRef BottomAxisIntervalMain As Double, ByRef BottomAxisIntervalSub As Double, ByRef StyleName As String, ByRef DataBandStyleName As String, ByRef SectionBandStyleName As String, ByRef LeftToRight As Boolean) As Boolean
            saveHMapObjCacheData = True
            Try
                Dim AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = HMapDGM.getAeccApp(True).ActiveDocument
                Dim ProfileView As Autodesk.AECC.Interop.Land.IAeccProfileView = AeccDoc.HandleToObject(Hex(ObjID.Handle.Value))
                If ProfileView IsNot Nothing Then
                    Dim hasChanged As Boolean = False
                    If ProfileView.Name <> Name Then
                        ProfileView.Name = Name
                        hasChanged = True
                    End If
                    ' A difference in either limit writes both. The elevation lock is cleared
                    ' before the two limits are set.
                    If ProfileView.ElevationMin <> ElevMin OrElse ProfileView.ElevationMax <> ElevMax Then
                        ProfileView.ElevationLocked = False
                        ProfileView.ElevationMin = ElevMin
                        ProfileView.ElevationMax = ElevMax
                        hasChanged = True
                    End If
                    ' getStyle is called with create enabled, so a name that does not exist yet
                    ' produces a new style that is then assigned.
                    If ProfileView.StyleName <> StyleName Then
                        ProfileView.Style = getStyle(AeccDoc, StyleName, True)
                        hasChanged = True
                    End If
                    ' The style is read again after a possible reassignment, so the axis, scale
                    ' and direction edits below go to the newly chosen style. These edits change
                    ' the style object itself, which any other view using that style shares.
                    Dim Style As Autodesk.AECC.Interop.Land.IAeccProfileViewStyle = ProfileView.Style
                    ' Zero or negative values mean keep the current setting. For example,
                    ' VertScale = 0 leaves both the view scale and the style exaggeration
                    ' untouched.
                    If VertScale > 0 Then
                        If ProfileView.VerticalScale <> VertScale Then
                            ProfileView.VerticalScale = VertScale
                            hasChanged = True
                        End If
                        ' The same factor is mirrored into the style's vertical exaggeration, so
                        ' the view scale and the graph style stay equal.
                        If Style.GraphStyle.VerticalExaggeration <> VertScale Then
                            Style.GraphStyle.VerticalExaggeration = VertScale
                            hasChanged = True
                        End If
                    End If
                    If LeftAxisIntervalMain > 0 Then
                        If Style.LeftAxis.MajorTickStyle.Interval <> LeftAxisIntervalMain Then
                            Style.LeftAxis.MajorTickStyle.Interval = LeftAxisIntervalMain
                            hasChanged = True
                        End If
                    End If
                    If LeftAxisIntervalSub > 0 Then
                        If Style.LeftAxis.MinorTickStyle.Interval <> LeftAxisIntervalSub Then
                            Style.LeftAxis.MinorTickStyle.Interval = LeftAxisIntervalSub
                            hasChanged = True
                        End If
                    End If
                    If BottomAxisIntervalMain > 0 Then
                        If Style.BottomAxis.MajorTickStyle.Interval <> BottomAxisIntervalMain Then
                            Style.BottomAxis.MajorTickStyle.Interval = BottomAxisIntervalMain
                            hasChanged = True
                        End If
                    End If
                    If BottomAxisIntervalSub > 0 Then
                        If Style.BottomAxis.MinorTickStyle.Interval <> BottomAxisIntervalSub Then
                            Style.BottomAxis.MinorTickStyle.Interval = BottomAxisIntervalSub
                            hasChanged = True
                        End If
                    End If
                    ' The direction is flipped only between aeccToRight and aeccToLeft; any other
                    ' direction value is left as it is.
                    If LeftToRight = False AndAlso Style.GraphStyle.Direction = Autodesk.AECC.Interop.Land.AeccGraphDirectionType.aeccToRight Then
                        Style.GraphStyle.Direction = Autodesk.AECC.Interop.Land.AeccGraphDirectionType.aeccToLeft
                        hasChanged = True
                    ElseIf LeftToRight = True AndAlso Style.GraphStyle.Direction = Autodesk.AECC.Interop.Land.AeccGraphDirectionType.aeccToLeft Then
                        Style.GraphStyle.Direction = Autodesk.AECC.Interop.Land.AeccGraphDirectionType.aeccToRight
                        hasChanged = True
                    End If
                    Dim AeccBandStyle As Autodesk.AECC.Interop.Land.IAeccBandStyle
                    Dim AeccDataBandStyle As Autodesk.AECC.Interop.Land.IAeccBandStyle
                    ' The first data band decides whether band replacement runs at all. The target
                    ' style is fetched, and created if missing, before that check, even when no
                    ' replacement follows.
                    AeccBandStyle = getBandStyle(ProfileView, Autodesk.AECC.Interop.Land.AeccBandStyleType.aeccBandTypeData)
                    AeccDataBandStyle = getDataBandStyle(AeccDoc, DataBandStyleName, True)
                    If AeccBandStyle IsNot Nothing AndAlso AeccBandStyle.Name <> DataBandStyleName Then
                        ' The loop walks downward because bands are removed and inserted by index.
                        ' Changes at n and n+1 then never shift the indices still to be visited
                        ' below n.
                        For n As Int32 = ProfileView.BandSet.Count - 1 To 0 Step -1
                            Dim AeccBandSetItem As Autodesk.AECC.Interop.Land.IAeccBandSetItem = ProfileView.BandSet.Item(n)
                            Dim AeccBandStyle2 As Autodesk.AECC.Interop.Land.IAeccBandStyle
                            AeccBandStyle2 = getBandStyle(AeccBandSetItem)
                            If AeccBandStyle2 IsNot Nothing AndAlso AeccBandStyle2.Type = Autodesk.AECC.Interop.Land.AeccBandStyleType.aeccBandTypeData Then
                                ' Data bands without a first profile cannot be rebuilt with a
                                ' profile, so they are dropped outright.
                                If (CType(AeccBandSetItem, Autodesk.AECC.Interop.Land.IAeccProfileViewBandSetItem).Profile1 Is Nothing) Then
                                    ProfileView.BandSet.Remove(n)
                                Else
                                    If AeccBandStyle2.Name <> DataBandStyleName Then
                                        ' The replacement is inserted directly after the old band
                                        ' with the target style. The view's parent is passed, and
                                        ' the old band's first profile fills both profile slots.
                                        ' Removing index n then puts the new band in the old one's
                                        ' place. For example, with three bands and an outdated
                                        ' data band at 1, the insert goes to 2 and the remove
                                        ' shifts it back to 1.
                                        Dim AeccBandItem As Autodesk.AECC.Interop.Land.IAeccBandSetItem = ProfileView.BandSet.Insert(n + 1, CType(AeccDataBandStyle, Autodesk.AECC.Interop.Land.AeccBandStyle), ProfileView.Parent, CType(AeccBandSetItem, Autodesk.AECC.Interop.Land.IAeccProfileViewBandSetItem).Profile1, CType(AeccBandSetItem, Autodesk.AECC.Interop.Land.IAeccProfileViewBandSetItem).Profile1)
                                        ' Gap and Location are copied so the replacement sits
                                        ' where the old band was.
                                        AeccBandItem.Gap = AeccBandSetItem.Gap
                                        AeccBandItem.Location = AeccBandSetItem.Location
                                        ProfileView.BandSet.Remove(n)
                                        hasChanged = True
                                    End If
                                End If
                            End If
                        Next
                        ' Once replacement was entered the view counts as changed, even if every
                        ' data band already matched and none was touched.
                        hasChanged = True
                    End If
                    ' Update runs once after all edits rather than after each property.
                    If hasChanged Then
                        ProfileView.Update()
                    End If
                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Sichern der ProfileView/Höhenplan-Eigenschaften", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.saveHMapObjCacheData")
                End If
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Sichern der ProfileView/Höhenplan-Eigenschaften", "TORTERIO.HMap.HMapDGMV2.HMapProfileView.saveHMapObjCacheData", ex)
            End Try
        End Function


        ''' <summary>
        ''' Lets the user pick a profile view, delegating to the version-specific helper and
        ''' returning its object unchanged; MsgText is passed through as the prompt.
        ''' </summary>
        Public Shared Function selectProfileView(ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef TrAct As Transaction, MsgText As String) As Object
            Return TORTERIOAcadConn.AcadVersionSpecific.selectProfileView(AcadDoc, TrAct, MsgText)
        End Function

    End Class


    Partial Public Class HMapSampleLine

        ''' <summary>
        ''' Builds a sample line on Alignment from the points of Curve. If the alignment has no
        ''' sample line group it creates one; otherwise it uses the first existing group. It syncs
        ''' the group's sampled surfaces, draws a lightweight polyline through the curve's stretch
        ''' points, turns it into a sample line and creates dynamic sections on it. Returns the new
        ''' sample line, or Nothing with a summary message.
        ''' </summary>
        Private Shared Function createSamplelineByPolyline(ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, ByRef Alignment As Autodesk.AECC.Interop.Land.IAeccAlignment, ByRef Curve As Autodesk.AutoCAD.DatabaseServices.Curve,
        SampleLineName As String,
        SectionStyleName As String, SampleLineStyleName As String, SampleLineLabelStyleName As String, GroupPlotStyleName As String, SheetStyleName As String,
        createStylesIfMissing As Boolean) As Autodesk.AECC.Interop.Land.IAeccSampleLine
            createSamplelineByPolyline = Nothing
            If AeccDoc IsNot Nothing AndAlso Alignment IsNot Nothing AndAlso Curve IsNot Nothing Then
                Dim SampleLineStyle As Autodesk.AECC.Interop.Land.IAeccSampleLineStyle
                ' A missing sample line style, when creation is off, ends the method with no group
                ' or polyline created.
                SampleLineStyle = getStyle(AeccDoc, SampleLineStyleName, createStylesIfMissing)
                If SampleLineStyle IsNot Nothing Then
                    Dim SectionStyle As Autodesk.AECC.Interop.Land.AeccSectionStyle = Nothing
                    Dim AeccSampleLineGroup As Autodesk.AECC.Interop.Land.IAeccSampleLineGroup = Nothing
                    Try
                        ' A new group is named after the alignment and placed on the layer from
                        ' the application settings. The sheet style is always created if missing,
                        ' while the other styles follow createStylesIfMissing.
                        If Alignment.SampleLineGroups.Count <= 0 Then
                            Dim AeccSheetStyle As Autodesk.AECC.Interop.Land.IAeccSheetStyle = getSheetStyle(AeccDoc, SheetStyleName, True)
                            Dim AeccSLStyle As Autodesk.AECC.Interop.Land.AeccSampleLineStyle = TryCast(getSampleLineStyle(AeccDoc, SampleLineStyleName, createStylesIfMissing), Autodesk.AECC.Interop.Land.AeccSampleLineStyle)
                            Dim AeccLabelStyle As Autodesk.AECC.Interop.Land.AeccLabelStyle = TryCast(getSampleLineLabelStyle(AeccDoc, SampleLineLabelStyleName, createStylesIfMissing), Autodesk.AECC.Interop.Land.AeccLabelStyle)
                            Dim AeccGroupPlotStyle As Autodesk.AECC.Interop.Land.AeccGroupPlotStyle = TryCast(getGroupPlotStyle(AeccDoc, AeccSheetStyle, GroupPlotStyleName, createStylesIfMissing), Autodesk.AECC.Interop.Land.AeccGroupPlotStyle)
                            SectionStyle = TryCast(getSectionStyle(AeccDoc, SectionStyleName, createStylesIfMissing), Autodesk.AECC.Interop.Land.AeccSectionStyle)
                            AeccSampleLineGroup = Alignment.SampleLineGroups.Add(Alignment.Name, My.Settings.HMapDGMV2_SectionGroupLayerName, AeccGroupPlotStyle, AeccSLStyle, AeccLabelStyle)
                            AeccSampleLineGroup.Update()
                        Else
                            ' With existing groups, the first one is always used, and SectionStyle
                            ' stays Nothing until it is needed below.
                            AeccSampleLineGroup = Alignment.SampleLineGroups.Item(0)
                        End If
                    Catch ex As Exception
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Querprofillinie-Gruppen-Erstellung", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.createSampleline", ex)
                        ' Any failure while getting or creating the group leaves it Nothing, which
                        ' skips the sample line step and leads to the summary message.
                        AeccSampleLineGroup = Nothing
                    End Try
                    If AeccSampleLineGroup IsNot Nothing Then
                        Try
                            ' Counts the profiles that have a surface; this count is what the
                            ' group's sampled surfaces are expected to match.
                            Dim SurfaceCount As Int32 = 0
                            For n As Int32 = 0 To Alignment.Profiles.Count - 1
                                If Alignment.Profiles.Item(n).Surface IsNot Nothing Then
                                    SurfaceCount = SurfaceCount + 1
                                End If
                            Next
                            ' The check compares counts only. When they differ, all sampled
                            ' surfaces are removed and rebuilt. For example, three profiles of
                            ' which two have surfaces against a group sampling one surface gives 2
                            ' versus 1, so the group is cleared and two surfaces are added.
                            If AeccSampleLineGroup.SampledSurfaces.Count <> SurfaceCount Then
                                AeccSampleLineGroup.SampledSurfaces.RemoveAll()
                                ' SectionStyle is fetched here only when the group already
                                ' existed, since the creation branch has already set it.
                                If SectionStyle Is Nothing Then
                                    SectionStyle = TryCast(getSectionStyle(AeccDoc, SectionStyleName, createStylesIfMissing), Autodesk.AECC.Interop.Land.AeccSectionStyle)
                                End If
                                For n As Int32 = 0 To Alignment.Profiles.Count - 1
                                    If (Alignment.Profiles.Item(n).Surface IsNot Nothing) Then
                                        Dim AeccSampledSurface = AeccSampleLineGroup.SampledSurfaces.Add(Alignment.Profiles.Item(n).Surface, SectionStyle)
                                        ' Each sampled surface is set to dynamic and marked for
                                        ' sampling, and the group is updated once after the loop.
                                        AeccSampledSurface.UpdateMode = Autodesk.AECC.Interop.Land.AeccSectionStateType.aeccStateDynamic
                                        AeccSampledSurface.Sample = True
                                    End If
                                Next
                                AeccSampleLineGroup.Update()
                            End If
                            ' The array starts empty with an upper bound of -1. Each point grows
                            ' it by two and writes X then Y into the last two slots; Z is dropped.
                            ' For example, stretch points (10,5,0) and (20,8,0) produce
                            ' {10,5,20,8}.
                            Dim points() As Double = {}
                            Dim UCS_points As New Point3dCollection()
                            Curve.GetStretchPoints(UCS_points)
                            For Each a_point In UCS_points
                                Dim OCS_point As Point3d = a_point
                                ReDim Preserve points(points.GetUpperBound(0) + 2)
                                points(points.GetUpperBound(0) - 1) = OCS_point.X
                                points(points.GetUpperBound(0) - 0) = OCS_point.Y
                            Next
                            Dim AcadLWPolyline As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline
                            ' The COM document is cast to an AutoCAD document so the flat X,Y
                            ' array can be added to model space as a lightweight polyline.
                            AcadLWPolyline = CType(AeccDoc, Autodesk.AutoCAD.Interop.AcadDocument).ModelSpace.AddLightWeightPolyline(points)
                            Dim AeccSampleLine As Autodesk.AECC.Interop.Land.IAeccSampleLine
                            ' The sample line is built from that polyline in the chosen group. A
                            ' Nothing result skips section creation and leaves the return value
                            ' Nothing.
                            AeccSampleLine = AeccSampleLineGroup.SampleLines.AddByPolyline(SampleLineName, AcadLWPolyline, True)
                            If AeccSampleLine IsNot Nothing Then
                                ' Station locking is turned off before sections are created on the
                                ' line.
                                AeccSampleLine.LockToStation = False
                                AeccSampleLineGroup.CreateSectionsAtSampleLine(AeccSampleLine)
                                Dim AeccSections As Autodesk.AECC.Interop.Land.IAeccSections = AeccSampleLine.Sections
                                If AeccSections IsNot Nothing AndAlso AeccSections.Count > 0 Then
                                    ' Every created section is set to the section view data type
                                    ' and to dynamic state.
                                    For i As Int32 = 0 To AeccSections.Count - 1
                                        AeccSections.Item(i).DataType = Autodesk.AECC.Interop.Land.AeccSectionDataType.aeccSectionDataTypeSectionView
                                        AeccSections.Item(i).StaticDynamic = Autodesk.AECC.Interop.Land.AeccSectionStateType.aeccStateDynamic
                                    Next
                                End If
                                createSamplelineByPolyline = AeccSampleLine
                            End If
                        Catch ex As Exception
                            TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Querprofillinie-Erstellung", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.createSampleline", ex)
                        End Try
                    End If
                End If
                ' This summary message covers every path that produced no sample line, including a
                ' missing style, a group failure or an exception during creation, each of which
                ' may already have logged its own message.
                If createSamplelineByPolyline Is Nothing Then
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Querprofillinie-Erstellung (resultierend aus Fehlern in Teilmodulen)", "TORTERIO.HMap.HMapDGMV2.HMapSampleLine.createSampleline")
                End If
            Else
                ' A null document, alignment or curve skips all work and returns Nothing with this
                ' message.
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Querprofillinie-Erstellung, unzureichende Parameterangaben bei Funktionsaufruf", "TORTERIO.HMap.HMapSampleLine.HMapProfile.createSampleline")
            End If
        End Function

    End Class


End Class
