' Builds a table listing, for each drawing object that exposes display styles, the layer that each
' of its display components is drawn on. A command opens a modeless dialog. getStylesByLayer,
' which takes a progress bar, resets the shared table and scans the database handle by handle for
' objects with GetDisplayStyle methods. It then feeds each display style of those objects to
' StyleLayerItem.addItem. Two style types are read through fixed enum members, and every other
' type goes to evalStyleLayer, which pairs display-style enums with the object's type by
' reflection using the cached list from getDisplayStyleTypes.
Imports TORTERIO.Shared.Files
Imports Autodesk.Civil
Imports System.ComponentModel

''' <summary>
''' The members of this class itself are all Shared, so the cached type lists and the nested result
''' table last as long as the loaded assembly.
''' </summary>
Public Class HMapCivilTools


    ''' <summary>
    ''' Evaluates the Style Data
    ''' </summary>
    Class StyleLayerItem
        ''' <summary>
        ''' One item describes one display component of a style: the style it belongs to, the
        ''' component name, its display style and the view it is shown in. The properties below read
        ''' these values only when they are asked for.
        ''' </summary>
        Private pStyleDbObj As Autodesk.Civil.DatabaseServices.Styles.StyleBase = Nothing

        Private pStyleTypename As String = ""
        Private pDispStyle As Autodesk.Civil.DatabaseServices.Styles.DisplayStyle = Nothing
        Private pViewTypeName As String = ""

        ''' <summary>
        ''' This is the result table shared by all items. It stays Nothing until resetList first
        ''' runs, so resetList must be called before any call to addItem.
        ''' </summary>
        Private Shared pStyleLayerItems As DataTable = Nothing
        ''' <summary>
        ''' Wraps the arguments in a temporary item and copies its five values into a new row. A
        ''' component whose layer reads as empty is dropped, and that includes one whose display
        ''' style is Nothing or throws, so every row in the table has a layer.
        ''' </summary>
        Friend Shared Sub addItem(ByRef StyleDbObj As Autodesk.Civil.DatabaseServices.Styles.StyleBase, _
                                  ByVal StyleTypeName As String, _
                                  ByRef DispStyle As Autodesk.Civil.DatabaseServices.Styles.DisplayStyle, _
                                  ByVal ViewTypeName As String)
            Dim StyleLayer As StyleLayerItem = New StyleLayerItem(StyleDbObj, StyleTypeName, DispStyle, ViewTypeName)
            If StyleLayer.Layer <> "" Then
                Dim pNewRow As DataRow = pStyleLayerItems.NewRow()
                pNewRow.Item("StyleGroup") = StyleLayer.StyleGroup
                pNewRow.Item("StyleName") = StyleLayer.StyleName
                pNewRow.Item("StyleTypeName") = StyleLayer.StyleTypeName
                pNewRow.Item("ViewType") = StyleLayer.ViewType
                pNewRow.Item("Layer") = StyleLayer.Layer
                pStyleLayerItems.Rows.Add(pNewRow)
            End If

        End Sub

        ''' <summary>
        ''' The first call builds the table with five string columns. Later calls only clear the
        ''' rows, so the columns and the table instance stay the same.
        ''' </summary>
        Friend Shared Sub resetList()
            If pStyleLayerItems IsNot Nothing Then
                pStyleLayerItems.Rows.Clear()
            Else
                pStyleLayerItems = New DataTable()


                pStyleLayerItems.Columns.Add("StyleGroup", GetType(String)) 'group
                pStyleLayerItems.Columns.Add("StyleName", GetType(String)) 'Name
                pStyleLayerItems.Columns.Add("StyleTypeName", GetType(String)) 'type or position in group
                pStyleLayerItems.Columns.Add("ViewType", GetType(String)) 'Plan, Model, Section, Profile
                pStyleLayerItems.Columns.Add("Layer", GetType(String)) 'Layer
            End If
        End Sub
        ''' <summary>
        ''' Returns the shared table itself, so a later resetList also empties the table that any
        ''' caller still holds.
        ''' </summary>
        Public Shared ReadOnly Property StyleLayerItems() As DataTable
            Get
                Return pStyleLayerItems
            End Get
        End Property

        ''' <summary>
        ''' The constructor only stores the arguments, and nothing is read from the style until a
        ''' property is used.
        ''' </summary>
        Public Sub New(ByRef StyleDbObj As Autodesk.Civil.DatabaseServices.Styles.StyleBase, _
                            ByVal StyleTypeName As String, _
                            ByRef DispStyle As Autodesk.Civil.DatabaseServices.Styles.DisplayStyle, _
                            ByVal ViewTypeName As String)
            pStyleDbObj = StyleDbObj
            pStyleTypename = StyleTypeName
            pDispStyle = DispStyle
            pViewTypeName = ViewTypeName
        End Sub

        ''' <summary>
        ''' Uses the runtime type name of the style object; for example, an object of type
        ''' TableStyle gives TableStyle.
        ''' </summary>
        Public ReadOnly Property StyleGroup() As String
            Get
                Return pStyleDbObj.GetType().Name
            End Get
        End Property

        Public ReadOnly Property StyleName() As String
            Get
                Return pStyleDbObj.Name
            End Get
        End Property

        Public ReadOnly Property StyleTypeName() As String
            Get
                Return pStyleTypename
            End Get
        End Property

        Public ReadOnly Property ViewType() As String
            Get
                Return pViewTypeName
            End Get
        End Property


        ''' <summary>
        ''' Any exception while reading the layer, including one from a Nothing display style, turns
        ''' into an empty string, which addItem treats as having no layer.
        ''' </summary>
        Public ReadOnly Property Layer() As String
            Get
                Dim pLayer As String = ""
                Try
                    pLayer = pDispStyle.Layer
                Catch ex As Exception
                    pLayer = ""
                End Try
                Return pLayer
            End Get
        End Property

    End Class

    Private Shared pAppForm_StyleLayerList As F_StyleLayerList = Nothing
    ''' <summary>
    ''' These are lazily filled caches of types from the styles assembly. Each is built once by its
    ''' getter and reused on every later call.
    ''' </summary>
    Private Shared pStyleTypes As List(Of Type) = Nothing
    Private Shared pDisplayStyleTypes As List(Of Type) = Nothing

    ''' <summary>
    ''' Registered drawing command that creates a new style-layer dialog and shows it modeless, so
    ''' the drawing stays usable while the dialog is open.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("HMap_C3DTools_getStylesByLayer", Autodesk.AutoCAD.Runtime.CommandFlags.NoBlockEditor)>
    Public Shared Sub HMap_C3DTools_getStylesByLayer()

        Dim pAppForm_StyleLayerList As F_StyleLayerList = New F_StyleLayerList()
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(pAppForm_StyleLayerList)


    End Sub

    ''' <summary>
    ''' Rebuilds the shared table from the active drawing and returns it. The first pass collects
    ''' candidate objects, and the second pass advances the progress bar once per object and adds
    ''' rows. The transaction and the lock are released in Finally, the transaction first and then
    ''' the lock.
    ''' </summary>
    Friend Shared Function getStylesByLayer(ByRef ProgressBar As ProgressBar) As DataTable

        Dim acDocument As Autodesk.AutoCAD.ApplicationServices.Document = Nothing
        Dim acDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Nothing
        Dim acTransaction As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Try


            ' Clears or creates the table before any addItem call, which would otherwise hit a
            ' table that is Nothing.
            StyleLayerItem.resetList()
            acDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument


            ' The document is locked because the database is accessed from outside a command,
            ' through the modeless dialog. The transaction opens objects ForRead only.
            acDocLock = acDocument.LockDocument()
            acTransaction = acDocument.Database.TransactionManager.StartOpenCloseTransaction()


            ' The range runs from the block table's handle up to Handseed, the next handle the
            ' database will issue, so every handle already assigned at or above the block table is
            ' visited.
            Dim acBlkTbl_minhnd As Autodesk.AutoCAD.DatabaseServices.Handle = acDocument.Database.BlockTableId.Handle()
            Dim acBlkTbl_maxhnd As Autodesk.AutoCAD.DatabaseServices.Handle = acDocument.Database.Handseed()
            Dim acDBObjCollection As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection = New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection()

            For i As Long = acBlkTbl_minhnd.Value To acBlkTbl_maxhnd.Value
                Dim acCHandle As Autodesk.AutoCAD.DatabaseServices.Handle = New Autodesk.AutoCAD.DatabaseServices.Handle(i)
                Dim acCID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
                ' The error from any single handle is swallowed here, so the scan goes on with the
                ' next handle.
                Try


                    ' Handles that were never used or have been freed make TryGetObjectId return
                    ' False, and they are skipped.
                    If acDocument.Database.TryGetObjectId(acCHandle, acCID) Then
                        If (acCID.IsValid) Then
                            If Not acCID.IsErased Then
                                ' Only objects whose DXF class name contains AEC, in any letter
                                ' case, are opened; all others are passed over without being
                                ' opened.
                                If acCID.ObjectClass.DxfName.ToUpper() Like "*AEC*" Then
                                    Dim acBObj As Autodesk.AutoCAD.DatabaseServices.DBObject = acTransaction.GetObject(acCID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                    ' The public methods of the object's runtime type are
                                    ' searched, so only objects that have a display-style getter
                                    ' reach the second pass.
                                    Dim pMethodInfo As Reflection.MethodInfo() = acBObj.GetType().GetMethods()
                                    For Each mi As Reflection.MethodInfo In pMethodInfo
                                        ' Both sides are upper-cased, so this is a
                                        ' case-insensitive prefix test. The object is added once,
                                        ' at its first matching method.
                                        If mi.Name.ToUpper() Like "GetDisplayStyle*".ToUpper Then
                                            acDBObjCollection.Add(acBObj)
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next


            ' With no candidates, the progress bar is left untouched and the table stays empty.
            If acDBObjCollection.Count > 0 Then
                With ProgressBar
                    ' The range is 1 to Count and the value is raised before each object is read,
                    ' so with 3 objects the bar shows 1, 2 and 3 and ends full.
                    .Minimum = 1
                    .Maximum = acDBObjCollection.Count
                    Dim currentProgressBarValue As Integer = 0

                    For Each curDBObj As Autodesk.AutoCAD.DatabaseServices.DBObject In acDBObjCollection

                        ' TryCast gives Nothing for an object that is not a StyleBase; the result
                        ' is still passed on as the owning style of each row.
                        Dim curStyle As Autodesk.Civil.DatabaseServices.Styles.StyleBase = TryCast(curDBObj, Autodesk.Civil.DatabaseServices.Styles.StyleBase)
                        currentProgressBarValue += 1
                        ProgressBar.Value = currentProgressBarValue
                        ProgressBar.Refresh()
                        ' The dispatch compares full type names. The two listed types are read
                        ' with fixed enum members in the Plan view, and every other type is
                        ' resolved by reflection in evalStyleLayer.
                        Select Case curDBObj.GetType().FullName
                            Case GetType(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryBandStyle).FullName
                                Dim curHorGeomBandStyle As Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryBandStyle = TryCast(curDBObj, Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryBandStyle)

                                ' Each call records one band component. The string becomes the
                                ' row's StyleTypeName and matches the enum member passed.
                                StyleLayerItem.addItem(curStyle, "Border", curHorGeomBandStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryDisplayStyleType.Border), "Plan")
                                StyleLayerItem.addItem(curStyle, "CurveGeometry", curHorGeomBandStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryDisplayStyleType.CurveGeometry), "Plan")
                                StyleLayerItem.addItem(curStyle, "CurveLabels", curHorGeomBandStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryDisplayStyleType.CurveLabels), "Plan")
                                StyleLayerItem.addItem(curStyle, "SpiralGeometry", curHorGeomBandStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryDisplayStyleType.SpiralGeometry), "Plan")
                                StyleLayerItem.addItem(curStyle, "SpiralLabels", curHorGeomBandStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryDisplayStyleType.SpiralLabels), "Plan")
                                StyleLayerItem.addItem(curStyle, "TangentGeometry", curHorGeomBandStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryDisplayStyleType.TangentGeometry), "Plan")
                                StyleLayerItem.addItem(curStyle, "TangentLabels", curHorGeomBandStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryDisplayStyleType.TangentLabels), "Plan")
                                StyleLayerItem.addItem(curStyle, "Ticks", curHorGeomBandStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryDisplayStyleType.Ticks), "Plan")
                                StyleLayerItem.addItem(curStyle, "TitleBox", curHorGeomBandStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryDisplayStyleType.TitleBox), "Plan")
                                StyleLayerItem.addItem(curStyle, "TitleBoxText", curHorGeomBandStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.HorizontalGeometryDisplayStyleType.TitleBoxText), "Plan")


                            Case GetType(Autodesk.Civil.DatabaseServices.Styles.TableStyle).FullName
                                Dim curTableStyle As Autodesk.Civil.DatabaseServices.Styles.TableStyle = TryCast(curDBObj, Autodesk.Civil.DatabaseServices.Styles.TableStyle)

                                ' Eleven table parts are read, all for the Plan view, and any part
                                ' without a layer is dropped by addItem.
                                StyleLayerItem.addItem(curStyle, "Border", curTableStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.TableDisplayStyleType.Border), "Plan")
                                StyleLayerItem.addItem(curStyle, "DataAreaFill", curTableStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.TableDisplayStyleType.DataAreaFill), "Plan")
                                StyleLayerItem.addItem(curStyle, "DataDivider", curTableStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.TableDisplayStyleType.DataDivider), "Plan")
                                StyleLayerItem.addItem(curStyle, "DataSeparator", curTableStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.TableDisplayStyleType.DataSeparator), "Plan")
                                StyleLayerItem.addItem(curStyle, "DataText", curTableStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.TableDisplayStyleType.DataText), "Plan")
                                StyleLayerItem.addItem(curStyle, "HeaderAreaFill", curTableStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.TableDisplayStyleType.HeaderAreaFill), "Plan")
                                StyleLayerItem.addItem(curStyle, "HeaderSeparator", curTableStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.TableDisplayStyleType.HeaderSeparator), "Plan")
                                StyleLayerItem.addItem(curStyle, "HeaderText", curTableStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.TableDisplayStyleType.HeaderText), "Plan")

                                StyleLayerItem.addItem(curStyle, "TitleAreaFill", curTableStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.TableDisplayStyleType.TitleAreaFill), "Plan")
                                StyleLayerItem.addItem(curStyle, "TitleSeparator", curTableStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.TableDisplayStyleType.TitleSeparator), "Plan")
                                StyleLayerItem.addItem(curStyle, "TitleText", curTableStyle.GetDisplayStylePlan(Autodesk.Civil.DatabaseServices.Styles.TableDisplayStyleType.TitleText), "Plan")

                            Case Else
                                ' An exception thrown inside evalStyleLayer is not caught per
                                ' object. It ends this loop and lands in the outer Catch, leaving
                                ' only the rows added so far.
                                evalStyleLayer(curDBObj)
                        End Select
                    Next
                End With
            End If
            ' Commit ends the read-only transaction normally, and Finally then disposes the
            ' transaction and the lock.
            acTransaction.Commit()
        Catch ex As Exception
            ' The error is handed to the shared messaging helper with this method named as its
            ' source and is not rethrown.
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Styles could not be read from current drawing.", "TORTERIO.HMap.HMapCivilTools.getStylesByLayer", ex)
        Finally
            If Not acTransaction Is Nothing Then
                acTransaction.Dispose()
                acTransaction = Nothing
            End If
            If Not acDocLock Is Nothing Then
                acDocLock.Dispose()
                acDocLock = Nothing
            End If


        End Try
        ' The table is returned even when the scan failed. The catch above logs the error for the
        ' caller to show, with whatever rows were added before it.
        Return StyleLayerItem.StyleLayerItems
    End Function
    ''' <summary>
    ''' Adds rows for a style type that is not handled explicitly. For each public method named
    ''' exactly GetDisplayStylePlan, Model, Section or Profile, it finds the display-style enums
    ''' whose names map to the object's type name. It then calls the method by reflection for each
    ''' enum member and tags each row with the matching view.
    ''' </summary>
    Private Shared Sub evalStyleLayer(ByRef DbObj As Autodesk.AutoCAD.DatabaseServices.DBObject)
        ' CType throws if the object is not a StyleBase. Nothing in this method catches that, so
        ' it reaches the Catch in getStylesByLayer.
        Dim curStyle As Autodesk.Civil.DatabaseServices.Styles.StyleBase = CType(DbObj, Autodesk.Civil.DatabaseServices.Styles.StyleBase)

        Dim pMIs = DbObj.GetType.GetMethods()
        Dim cntMi As Int32 = 0
        Do Until cntMi >= pMIs.Length
            Dim MI As System.Reflection.MethodInfo = pMIs(cntMi)

            ' Like with no wildcard is an exact name match, which is case-sensitive under Option
            ' Compare Binary, the default. That is why the four view names are tested before the
            ' StartsWith fallback below.
            If MI.Name Like "GetDisplayStylePlan" Then
                For Each DispStyleType As Type In getDisplayStyleTypes()
                    ' Maps an enum name to a style type name: BandStyle becomes Style,
                    ' DisplayStyleType is removed and Style is appended. For example,
                    ' XDisplayStyleType gives XStyle, which must equal the object's type name
                    ' exactly.
                    If DispStyleType.Name.Replace("BandStyle", "Style").Replace("DisplayStyleType", "") & "Style" = DbObj.GetType().Name Then
                        ' Names and values come from the same enum and are listed in the same
                        ' order, so index i pairs a member name with its value.
                        Dim Names_Array As Array = System.Enum.GetNames(DispStyleType)
                        Dim Values_Array As Array = System.Enum.GetValues(DispStyleType)
                        Dim cnt_str As Int32 = Names_Array.GetLowerBound(0)
                        Dim cnt_end As Int32 = Names_Array.GetUpperBound(0)
                        For i = cnt_str To cnt_end
                            Dim name_enum As String = Names_Array(i)
                            Dim val_enum As Int32 = Values_Array(i)
                            ' The enum value is passed as the single argument. A result that is
                            ' not a DisplayStyle becomes Nothing and is skipped.
                            Dim curDispStyle As Autodesk.Civil.DatabaseServices.Styles.DisplayStyle = TryCast(MI.Invoke(DbObj, {val_enum}), Autodesk.Civil.DatabaseServices.Styles.DisplayStyle)
                            If Not curDispStyle Is Nothing Then
                                StyleLayerItem.addItem(curStyle, name_enum, curDispStyle, "Plan")
                            End If

                        Next
                    End If
                Next
            ElseIf MI.Name Like "GetDisplayStyleModel" Then
                ' Works the same way as the Plan branch but tags rows Model. This branch has no
                ' Try, so an exception from Invoke leaves the method.
                For Each DispStyleType As Type In getDisplayStyleTypes()
                    If DispStyleType.Name.Replace("BandStyle", "Style").Replace("DisplayStyleType", "") & "Style" = DbObj.GetType().Name Then

                        Dim Names_Array As Array = System.Enum.GetNames(DispStyleType)
                        Dim Values_Array As Array = System.Enum.GetValues(DispStyleType)
                        Dim cnt_str As Int32 = Names_Array.GetLowerBound(0)
                        Dim cnt_end As Int32 = Names_Array.GetUpperBound(0)
                        For i = cnt_str To cnt_end
                            Dim name_enum As String = Names_Array(i)
                            Dim val_enum As Int32 = Values_Array(i)
                            Dim curDispStyle As Autodesk.Civil.DatabaseServices.Styles.DisplayStyle = TryCast(MI.Invoke(DbObj, {val_enum}), Autodesk.Civil.DatabaseServices.Styles.DisplayStyle)
                            If Not curDispStyle Is Nothing Then
                                StyleLayerItem.addItem(curStyle, name_enum, curDispStyle, "Model")
                            End If

                        Next
                    End If
                Next
            ElseIf MI.Name Like "GetDisplayStyleSection" Then
                ' In the Section view, only InterferenceStyle and ShapeStyle are called once per
                ' enum member. Other matching types get a single call with no arguments, which
                ' gives one row with an empty StyleTypeName.
                For Each DispStyleType As Type In getDisplayStyleTypes()
                    If DispStyleType.Name.Replace("BandStyle", "Style").Replace("DisplayStyleType", "") & "Style" = DbObj.GetType().Name Then
                        ' Errors are caught per enum type, so a failing call skips the rest of
                        ' that enum without ending the whole scan.
                        Try
                            If DbObj.GetType().Name = "InterferenceStyle" OrElse DbObj.GetType().Name = "ShapeStyle" Then
                                Dim Names_Array As Array = System.Enum.GetNames(DispStyleType)
                                Dim Values_Array As Array = System.Enum.GetValues(DispStyleType)
                                Dim cnt_str As Int32 = Names_Array.GetLowerBound(0)
                                Dim cnt_end As Int32 = Names_Array.GetUpperBound(0)
                                For i = cnt_str To cnt_end
                                    Dim name_enum As String = Names_Array(i)
                                    Dim val_enum As Int32 = Values_Array(i)
                                    Dim curDispStyle As Autodesk.Civil.DatabaseServices.Styles.DisplayStyle = TryCast(MI.Invoke(DbObj, {val_enum}), Autodesk.Civil.DatabaseServices.Styles.DisplayStyle)
                                    If Not curDispStyle Is Nothing Then
                                        StyleLayerItem.addItem(curStyle, name_enum, curDispStyle, "Section")
                                    End If

                                Next
                            Else
                                ' If the method needs an argument, this call without one throws,
                                ' and the Catch below absorbs it.
                                Dim curDispStyle As Autodesk.Civil.DatabaseServices.Styles.DisplayStyle = TryCast(MI.Invoke(DbObj, Nothing), Autodesk.Civil.DatabaseServices.Styles.DisplayStyle)
                                If Not curDispStyle Is Nothing Then
                                    StyleLayerItem.addItem(curStyle, "", curDispStyle, "Section")
                                End If
                            End If
                        Catch ex As Exception
                            Debug.Print("")
                        End Try
                    End If
                    Debug.Print("")
                Next

            ElseIf MI.Name Like "GetDisplayStyleProfile" Then
                ' Works like the Section branch, but the types driven by enum members are
                ' ShapeStyle and MassHaulLineStyle, and rows are tagged Profile.
                For Each DispStyleType As Type In getDisplayStyleTypes()
                    If DispStyleType.Name.Replace("BandStyle", "Style").Replace("DisplayStyleType", "") & "Style" = DbObj.GetType().Name Then
                        Try
                            If DbObj.GetType().Name = "ShapeStyle" OrElse DbObj.GetType().Name = "MassHaulLineStyle" Then
                                Dim Names_Array As Array = System.Enum.GetNames(DispStyleType)
                                Dim Values_Array As Array = System.Enum.GetValues(DispStyleType)
                                Dim cnt_str As Int32 = Names_Array.GetLowerBound(0)
                                Dim cnt_end As Int32 = Names_Array.GetUpperBound(0)
                                For i = cnt_str To cnt_end
                                    Dim name_enum As String = Names_Array(i)
                                    Dim val_enum As Int32 = Values_Array(i)
                                    Dim curDispStyle As Autodesk.Civil.DatabaseServices.Styles.DisplayStyle = TryCast(MI.Invoke(DbObj, {val_enum}), Autodesk.Civil.DatabaseServices.Styles.DisplayStyle)
                                    If Not curDispStyle Is Nothing Then
                                        StyleLayerItem.addItem(curStyle, name_enum, curDispStyle, "Profile")
                                    End If

                                Next
                            Else
                                Dim curDispStyle As Autodesk.Civil.DatabaseServices.Styles.DisplayStyle = TryCast(MI.Invoke(DbObj, Nothing), Autodesk.Civil.DatabaseServices.Styles.DisplayStyle)
                                If Not curDispStyle Is Nothing Then
                                    StyleLayerItem.addItem(curStyle, "", curDispStyle, "Profile")
                                End If
                            End If
                        Catch ex As Exception
                            Debug.Print("")
                        End Try

                    End If
                    Debug.Print("")

                Next

            ElseIf MI.Name.StartsWith("GetDisplayStyle") Then
                ' Any other method whose name starts with GetDisplayStyle is only reported to the
                ' debug output, and no rows are added for it.
                Debug.Print("Noch ein GetDisplayStyle vorhanden")
            End If
            ' The counter advances once per method, so every public method, each overload
            ' included, is checked once.
            cntMi += 1
        Loop


    End Sub


    ''' <summary>
    ''' Builds the list once from every type in the styles assembly whose name ends in Style,
    ''' ignoring case. Later calls return the same list.
    ''' </summary>
    Private Shared Function getStyleTypes() As List(Of Type)
        If pStyleTypes Is Nothing Then
            pStyleTypes = New List(Of Type)
            Dim stylesAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(GetType(Autodesk.Civil.DatabaseServices.Styles.DisplayStyle))
            Dim pTypes = stylesAssembly.GetTypes()
            For Each t As Type In pTypes
                If t.Name.ToUpper() Like "*STYLE" Then
                    Debug.Print("Style: " & t.Name)
                    pStyleTypes.Add(t)
                End If
            Next
        End If
        Return pStyleTypes
    End Function

    ''' <summary>
    ''' Uses the same one-time caching for types whose names end in StyleType, in any letter case.
    ''' evalStyleLayer walks this list for each view method it finds.
    ''' </summary>
    Private Shared Function getDisplayStyleTypes() As List(Of Type)
        If pDisplayStyleTypes Is Nothing Then
            pDisplayStyleTypes = New List(Of Type)
            ' The assembly is located through the DisplayStyle type, so only types from that one
            ' assembly are considered.
            Dim stylesAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(GetType(Autodesk.Civil.DatabaseServices.Styles.DisplayStyle))
            Dim pTypes = stylesAssembly.GetTypes()
            For Each t As Type In pTypes
                If t.Name.ToUpper() Like "*STYLETYPE" Then
                    Debug.Print("StyleType: " & t.Name)
                    pDisplayStyleTypes.Add(t)
                End If
            Next
        End If
        Return pDisplayStyleTypes
    End Function


End Class
