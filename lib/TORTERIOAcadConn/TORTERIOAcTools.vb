Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace TORTERIO.TORTERIOAcadConn

    ''' <summary>Opening, finding and selecting drawing objects. Where a transaction is Nothing, the object is
    ''' opened in a transaction of its own that is committed at once.</summary>
    Public NotInheritable Class TORTERIOAcTools

        Private Shared Function OpenObject(TrAct As Transaction, Id As ObjectId, Mode As OpenMode) As DBObject
            If TrAct IsNot Nothing Then Return TrAct.GetObject(Id, Mode)
            Using tr As Transaction = Id.Database.TransactionManager.StartTransaction()
                Dim obj As DBObject = tr.GetObject(Id, Mode)
                tr.Commit()
                Return obj
            End Using
        End Function

        ''' <summary>The object opened in TrAct; Nothing for a null or erased id.</summary>
        Public Shared Function getObjectByObjectID(ByRef TrAct As Transaction, Id As ObjectId, Mode As OpenMode) As DBObject
            If Not Id.IsValid OrElse Id.IsErased Then Return Nothing
            Return OpenObject(TrAct, Id, Mode)
        End Function

        ''' <summary>The object with the hex handle (no prefix, "&amp;H" or "0x" allowed); Nothing when not found.</summary>
        Public Shared Function getObjectByHandle(ByRef TrAct As Transaction, Db As Database, HandleText As String, Mode As OpenMode) As DBObject
            Return getObjectByObjectID(TrAct, getObjectIDByHandle(Db, HandleText), Mode)
        End Function

        Public Shared Function getObjectByHandle(ByRef TrAct As Transaction, Db As Database, HandleValue As Long, Mode As OpenMode) As DBObject
            Return getObjectByObjectID(TrAct, getObjectIDByHandle(Db, HandleValue), Mode)
        End Function

        ''' <summary>The id of the object with the hex handle; the null id when there is none.</summary>
        Public Shared Function getObjectIDByHandle(Db As Database, HandleText As String) As ObjectId
            If HandleText Is Nothing Then Return ObjectId.Null
            Dim h As String = HandleText.Trim()
            If h.StartsWith("&H", StringComparison.OrdinalIgnoreCase) OrElse h.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then h = h.Substring(2)
            Dim value As Long
            If Not Long.TryParse(h, NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, value) Then Return ObjectId.Null
            Return getObjectIDByHandle(Db, value)
        End Function

        Private Shared Function getObjectIDByHandle(Db As Database, HandleValue As Long) As ObjectId
            Dim id As ObjectId = ObjectId.Null
            If Db Is Nothing OrElse Not Db.TryGetObjectId(New Handle(HandleValue), id) Then Return ObjectId.Null
            Return id
        End Function

        Public Shared Function getModelSpace(ByRef TrAct As Transaction, Db As Database, Mode As OpenMode) As BlockTableRecord
            Dim bt As BlockTable = CType(OpenObject(TrAct, Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Return CType(OpenObject(TrAct, bt(BlockTableRecord.ModelSpace), Mode), BlockTableRecord)
        End Function

        ''' <summary>The id of the layer, created with the ACI colour (on and thawed as LayerOn/LayerThawed say) when
        ''' missing; an existing layer is left as it is. LineWeight, Transparency, LineType and Plot are accepted
        ''' for the callers and have no effect.</summary>
        Public Shared Function createLayer(ByRef TrAct As Transaction, Db As Database, LayerName As String, ColorIndex As Short,
                                           LineWeight As Integer, Optional Transparency As Integer = 0, Optional LineType As String = "",
                                           Optional LayerOn As Boolean = True, Optional LayerThawed As Boolean = True,
                                           Optional Plot As Integer = 0) As ObjectId
            If TrAct Is Nothing Then
                Using tr As Transaction = Db.TransactionManager.StartTransaction()
                    Dim id As ObjectId = createLayer(tr, Db, LayerName, ColorIndex, LineWeight, Transparency, LineType, LayerOn, LayerThawed, Plot)
                    tr.Commit()
                    Return id
                End Using
            End If
            Dim lt As LayerTable = CType(TrAct.GetObject(Db.LayerTableId, OpenMode.ForRead), LayerTable)
            If lt.Has(LayerName) Then Return lt(LayerName)
            lt.UpgradeOpen()
            Dim ltr As New LayerTableRecord With {
                .Name = LayerName,
                .Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, ColorIndex),
                .IsOff = Not LayerOn,
                .IsFrozen = Not LayerThawed}
            Dim newId As ObjectId = lt.Add(ltr)
            TrAct.AddNewlyCreatedDBObject(ltr, True)
            Return newId
        End Function

        Private Shared Function Filter(ParamArray values As TypedValue()) As SelectionFilter
            Dim used As TypedValue() = values.Where(Function(v) Not String.IsNullOrWhiteSpace(CStr(v.Value).Replace(",", ""))).ToArray()
            Return If(used.Length = 0, Nothing, New SelectionFilter(used))
        End Function

        Private Shared Function Normalized(List As String) As String
            Return If(List, "").Replace(";", ",").Trim()
        End Function

        Private Shared Function SelectionOrNothing(res As PromptSelectionResult) As SelectionSet
            Return If(res.Status = PromptStatus.OK, res.Value, Nothing)
        End Function

        ''' <summary>Entities of the DXF types (comma-separated patterns) on the layers (same form). With
        ''' SelectAll all matching entities of model space without a prompt, otherwise what the user selects at
        ''' Prompt. Nothing when nothing matches or the selection is cancelled. Flag is accepted and has no effect.</summary>
        Public Shared Function getSelectionSet_ByObjectType(Ed As Editor, ObjectTypes As String, Layers As String,
                                                            SelectAll As Boolean, Flag As Boolean, Prompt As String) As SelectionSet
            Dim f As SelectionFilter = Filter(New TypedValue(DxfCode.Start, Normalized(ObjectTypes)),
                                              New TypedValue(DxfCode.LayerName, Normalized(Layers)))
            If SelectAll Then Return SelectionOrNothing(Ed.SelectAll(f))
            Return SelectionOrNothing(Ed.GetSelection(New PromptSelectionOptions With {.MessageForAdding = If(Prompt, "")}, f))
        End Function

        ''' <summary>On-screen selection of block references of the named blocks (comma-separated patterns),
        ''' on the layers in Layers when that is a non-empty String; Nothing when cancelled. The two flags are
        ''' accepted for the callers and have no effect.</summary>
        Public Shared Function getSelectionSet_ByBlockNames(Ed As Editor, BlockNames As String, Layers As Object,
                                                            Flag1 As Boolean, Flag2 As Boolean, Prompt As String) As SelectionSet
            Dim f As SelectionFilter = Filter(New TypedValue(DxfCode.Start, "INSERT"),
                                              New TypedValue(DxfCode.BlockName, Normalized(BlockNames)),
                                              New TypedValue(DxfCode.LayerName, Normalized(TryCast(Layers, String))))
            Return SelectionOrNothing(Ed.GetSelection(New PromptSelectionOptions With {.MessageForAdding = If(Prompt, "")}, f))
        End Function

        ''' <summary>Prompts for one entity whose runtime class name matches GeomName (VB Like, case-insensitive)
        ''' and returns it opened in Mode; Nothing on cancel or mismatch (reported on the command line when
        ''' ReportMismatch).</summary>
        Public Shared Function selectSingle_byGeomName(ByRef TrAct As Transaction, ByRef AcadDoc As Document, Prompt As String,
                                                       GeomName As String, Mode As OpenMode, ReportMismatch As Boolean) As DBObject
            Dim res As PromptEntityResult = AcadDoc.Editor.GetEntity(New PromptEntityOptions(Prompt))
            If res.Status <> PromptStatus.OK Then Return Nothing
            Dim className As String = res.ObjectId.ObjectClass.Name
            If Not className.ToUpperInvariant() Like If(GeomName, "*").ToUpperInvariant() Then
                If ReportMismatch Then AcadDoc.Editor.WriteMessage(vbLf & "Gewähltes Objekt (" & className & ") ist kein " & GeomName & "." & vbLf)
                Return Nothing
            End If
            Return OpenObject(TrAct, res.ObjectId, Mode)
        End Function

        ''' <summary>Prompts for one curve and returns it opened in Mode; Nothing on cancel or when the picked
        ''' object is no curve. Flag is accepted for the callers and has no effect.</summary>
        Public Shared Function selectSingleCurve(ByRef TrAct As Transaction, ByRef AcadDoc As Document, Prompt As String,
                                                 Mode As OpenMode, Flag As Boolean) As Curve
            Dim res As PromptEntityResult = AcadDoc.Editor.GetEntity(New PromptEntityOptions(Prompt))
            If res.Status <> PromptStatus.OK Then Return Nothing
            Dim c As Curve = TryCast(OpenObject(TrAct, res.ObjectId, Mode), Curve)
            If c Is Nothing Then AcadDoc.Editor.WriteMessage(vbLf & "Gewähltes Objekt ist keine Kurve." & vbLf)
            Return c
        End Function

        Public Shared Function getPoint(Ed As Editor, Prompt As String, ByRef Pnt As Point3d) As Boolean
            Dim res As PromptPointResult = Ed.GetPoint(New PromptPointOptions(Prompt))
            If res.Status <> PromptStatus.OK Then Return False
            Pnt = res.Value
            Return True
        End Function

        ''' <summary>The point at distance Length from StartPnt toward DirPnt; StartPnt when both coincide.</summary>
        Public Shared Function LineSetLength(StartPnt As Point3d, DirPnt As Point3d, Length As Double) As Point3d
            Dim v As Vector3d = DirPnt - StartPnt
            If v.Length = 0 Then Return StartPnt
            Return StartPnt + v.GetNormal() * Length
        End Function

        Public Shared Function getAcadOrigExtents3D(Ent As Entity) As Extents3d
            Return Ent.GeometricExtents
        End Function

        ''' <summary>A new curve, not in the database: C projected onto P along Dir.</summary>
        Public Shared Function CurveProject(C As Curve, P As Plane, Dir As Vector3d) As Curve
            Return C.GetProjectedCurve(P, Dir)
        End Function

        Public Shared Function getIntersectPoints(C1 As Curve, C2 As Curve, Mode As Intersect) As Point3dCollection
            Dim pts As New Point3dCollection()
            C1.IntersectWith(C2, Mode, pts, IntPtr.Zero, IntPtr.Zero)
            Return pts
        End Function

    End Class

End Namespace
