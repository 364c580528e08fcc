' Sets up drawing scale and COM cleanup helpers, and holds the small geometry types and user
' settings used for terrain-model work in AutoCAD. setAecDwgScale writes the architecture
' drawing-setup scale and picks a matching annotation scale inside one locked transaction.
' WorkAroundForExit walks a COM object graph to a fixed depth, collects every object it visits in
' a shared list, and then fully releases each one. myEdge, myFace and myBrkLine model triangle
' sides and polyline segments so an edge can be moved toward the far corner of an adjacent face.
' HMapDGM_Properties exposes the module's My.Settings values to a property grid and checks each
' value before storing it.
Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Partial Public Class HMapDGM
    ''' <summary>
    ''' Returns True only when the transaction commits, even if no annotation scale matched. Returns
    ''' False without touching the drawing when the document is Nothing or disposed, and also when
    ''' any step throws. The caller passes the plain scale denominator, for example 500 for 1:500.
    ''' </summary>
    Public Shared Function setAecDwgScale(ByRef AcadDoc As Document, NewDwgScale As Double) As Boolean
        Dim retval As Boolean = False

        If AcadDoc Is Nothing Then Return retval
        If AcadDoc.IsDisposed Then Return retval

        Dim lck As DocumentLock = Nothing
        Dim acTrans As Transaction = Nothing
        Dim acVarSetup As Autodesk.Aec.ApplicationServices.DrawingSetupVariables = Nothing

        Try
            Dim acDb As Autodesk.AutoCAD.DatabaseServices.Database = AcadDoc.Database
            ' The lock is taken before the transaction starts and released after it in Finally, so
            ' writes to the database happen under the lock.
            lck = AcadDoc.LockDocument
            acTrans = AcadDoc.Database.TransactionManager.StartTransaction()

            ' The returned ObjectId is opened for write through getObjectByObjectID within the
            ' same transaction, so the changes below are only kept when that transaction commits.
            Dim acVarSetupId As ObjectId = Autodesk.Aec.ApplicationServices.DrawingSetupVariables.GetInstance(AcadDoc.Database, True)

            acVarSetup = CType(TORTERIOAcTools.getObjectByObjectID(acTrans, acVarSetupId, OpenMode.ForWrite), Autodesk.Aec.ApplicationServices.DrawingSetupVariables)

            ' The main application version decides the unit of the stored scale. For a main
            ' version of 17 or higher, 500 becomes 0.5 for both DwgScale and VerticalScale. Below
            ' 17, 500 is written unchanged.
            If CDbl(TORTERIOAcConn.AcadApp_VersionMain) >= 17 Then
                ' AutoCAD 2015
                acVarSetup.DwgScale = NewDwgScale / 1000.0
                acVarSetup.VerticalScale = NewDwgScale / 1000.0
            Else
                acVarSetup.DwgScale = NewDwgScale
                acVarSetup.VerticalScale = NewDwgScale
            End If

            ' Annotation scale names are matched by their suffix after the colon. With NewDwgScale
            ' 500 the suffix is ":500", so "1:500" matches. The first match in collection order
            ' becomes CANNOSCALE. Double.ToString follows the current culture, so a fractional
            ' scale such as 2.5 only matches names that use the same decimal separator. If nothing
            ' matches, the current annotation scale stays as it is.
            Dim acColl As ObjectContextCollection = acDb.ObjectContextManager.GetContextCollection("ACDB_ANNOTATIONSCALES")
            For Each acContext As Autodesk.AutoCAD.DatabaseServices.AnnotationScale In acColl
                If acContext.Name.EndsWith(":" + NewDwgScale.ToString) Then
                    acDb.Cannoscale = acContext
                    Exit For
                End If
            Next
            If Not acTrans Is Nothing Then
                ' Commit is the only point where the scale changes are kept. On an exception
                ' control jumps past it, and Dispose in Finally ends the transaction without
                ' committing, so the drawing-setup changes are dropped.
                acTrans.Commit()
            End If
            retval = True
        Catch ex As Exception
            ' The failure is reported through the shared messaging helper with the exception
            ' attached and is not rethrown, so callers learn of the failure only through the False
            ' result.
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Zuweisen des projektbezogenen Maßstabs", "TORTERIO.HMap.HMapDGM.setAecDwgScale", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Finally
            ' Disposal runs in reverse order of acquisition: the opened setup object, then the
            ' transaction, then the document lock.
            If Not acVarSetup Is Nothing Then
                acVarSetup.Dispose()
                acVarSetup = Nothing
            End If
            If Not acTrans Is Nothing Then
                acTrans.Dispose()
                acTrans = Nothing
            End If
            If Not lck Is Nothing Then
                lck.Dispose()
                lck = Nothing
            End If
        End Try

        Return retval
    End Function




    ''' <summary>
    ''' Releases COM wrappers by first collecting them in ObjLst through a property walk and then
    ''' calling FinalReleaseComObject on each one. Both CleanAecObjects overloads create ObjLst and
    ''' drop it again, so dumpProperties must only run inside one of them.
    ''' </summary>
    Public Class WorkAroundForExit

        ''' <summary>
        ''' Holds every object visited during one cleanup run. It is Nothing outside a
        ''' CleanAecObjects call, and each object is stored once because dumpProperties checks
        ''' Contains before adding.
        ''' </summary>
        Private Shared ObjLst As ArrayList = Nothing

        ''' <summary>
        ''' Recursively visits target's properties and, for enumerable targets, its items, passing
        ''' depth minus one on each step. Every visited object is recorded in ObjLst before the
        ''' depth check. Starting at depth 2, objects at depths 2, 1 and 0 are expanded, and those
        ''' reached at depth -1 are recorded only. Each COM property value and each enumerated item
        ''' gets one ReleaseComObject right after its own walk, and the enumerable target gets one
        ''' in its Finally.
        ''' </summary>
        Private Shared Sub dumpProperties(name As String, target As Object, depth As Integer)
            ' From the article "An Introduction to COM with VB 
            ' programmers Use early binding for production systems. (That's easier to do with an ActiveX DLL as well, since you can use self-debug on the project - Simply right click to View Code.)
            ' Esoterica - Atomic Actions
            ' http://msdn.microsoft.com/en-us/library/cc421904.aspx
            Dim s As Object = Nothing

            ' Recording happens before the depth test, so leaf objects one level past the limit
            ' still receive the final release in CleanAecObjects.
            If Not ObjLst.Contains(target) Then
                ObjLst.Add(target)
            End If
            If depth < 0 Then
                Return
            End If

            Debug.Print("Properties of {0}", name)

            ' get the properties for the object. 
            Dim props As PropertyDescriptorCollection = Nothing
            ' If TypeDescriptor cannot describe the target, props stays Nothing and the object is
            ' recorded but not expanded.
            Try
                props = TypeDescriptor.GetProperties(target)
            Catch ex As Exception
            End Try

            If Not props Is Nothing Then
                ' Points, _NewEnum and CommandBars are skipped by name, and any property whose
                ' upper-cased name ends with ID32 is skipped as well. Their values are never read.
                For Each prop As PropertyDescriptor In props
                    ' fetch the value of the property 
                    If prop.Name = "Points" OrElse prop.Name = "_NewEnum" OrElse prop.Name = "CommandBars" Then
                        Continue For
                    End If
                    If prop.Name.ToUpper.EndsWith("ID32") Then
                        Continue For
                    End If
                    Try
                        s = Nothing
                        ' Reading a property can throw on a COM object. The Catch handles it so
                        ' the loop goes on with the next property. Only values whose runtime type
                        ' is a COM object are followed. Strings, numbers and other .NET values are
                        ' ignored.
                        s = prop.GetValue(target)

                        ' nested objects return null if not initialized. 
                        If s IsNot Nothing Then
                            ' If the field is a COM object, go down the hierarchy for more properties. 
                            If s.GetType.IsCOMObject Then
                                ' Nested names build a path such as "Application.Documents", and
                                ' enumerated items get an index such as
                                ' "Application.Documents[0]". These names are used only in the
                                ' Debug output.
                                dumpProperties(String.Format("{0}.{1}", name, prop.Name), s, depth - 1)

                                Marshal.ReleaseComObject(s)
                            End If
                        End If
                    Catch ex As Exception
                        s = "Error: " & ex.Message
                    End Try
                Next

                ' now see whether it's an enumerable object. 
                Try
                    ' The enumerator is fetched through a late-bound getenumerator call, which
                    ' Option Strict Off allows. Items are numbered from 0 in enumeration order.
                    If TypeOf target Is System.Collections.IEnumerable Then
                        Try
                            Dim i As Integer = 0
                            ' loop through the contents of the array, calling this function recursively for each. 
                            Dim e As System.Collections.IEnumerator = target.getenumerator()
                            Dim c As Object = Nothing
                            If e IsNot Nothing Then
                                Do While e.MoveNext
                                    c = e.Current
                                    dumpProperties(String.Format("{0}[{1}]", name, i), c, depth - 1)
                                    ' ReleaseComObject throws when an item is not a COM object.
                                    ' The Catch then ends the walk of that collection, and the
                                    ' Finally still releases the target.
                                    Marshal.ReleaseComObject(c)
                                    i += 1
                                Loop
                            Else
                                Debug.Print("da ist array, der nicht auswertbar ist")
                            End If
                        Catch ex As Exception

                        Finally
                            ' release the COM object for the parent array. 
                            Marshal.ReleaseComObject(target)
                        End Try
                    End If
                Catch ex As Exception

                End Try

            End If
        End Sub
        ''' <summary>
        ''' Entry point for an application object: it walks two levels below "Application", then
        ''' fully releases every collected wrapper. Exceptions from the walk or the release loop are
        ''' swallowed. If one occurs, the remaining list entries are not released, and the list is
        ''' still cleared.
        ''' </summary>
        Friend Shared Sub CleanAecObjects(ByRef AeccApp As IAeccApplication)
            If AeccApp Is Nothing Then Return
            ObjLst = New ArrayList

            ' http://www.gamedev.net/topic/347092-how-to-release-a-com-object/
            ' COM Runtime Callable Wrapper 
            ' Vorsicht am Anfang beim analysieren, da Application2=nothing zu ApplicationClosing momentanem EXIT des Prozesses führt
            ' Exit führt zu Abort von Aufrufer (Engine-Wrapper)
            ' "ComTypes.TypeLibTypeFlags.FNonExtensible"
            Try
                dumpProperties("Application", AeccApp, 2)

                ' FinalReleaseComObject drops the wrapper's reference count to zero. Any .NET
                ' reference to these objects that is still held elsewhere can no longer be used
                ' afterwards.
                For Each obj In ObjLst
                    Marshal.FinalReleaseComObject(obj)
                Next
            Catch ex As Exception

            End Try
            ' Clearing and dropping the list lets the next call start empty and keeps released
            ' wrappers from staying referenced.
            ObjLst.Clear()
            ObjLst = Nothing
        End Sub
        ''' <summary>
        ''' Same procedure as the application overload, but rooted at a document and named
        ''' "Document" in the Debug output. It is Public, while the application overload is Friend.
        ''' </summary>
        Public Shared Sub CleanAecObjects(ByRef AcadDoc As Autodesk.AutoCAD.Interop.AcadDocument)
            If AcadDoc Is Nothing Then Return
            ObjLst = New ArrayList

            ' http://www.gamedev.net/topic/347092-how-to-release-a-com-object/
            ' COM Runtime Callable Wrapper 
            ' Vorsicht am Anfang beim analysieren, da Application2=nothing zu ApplicationClosing momentanem EXIT des Prozesses führt
            ' Exit führt zu Abort von Aufrufer (Engine-Wrapper)
            ' "ComTypes.TypeLibTypeFlags.FNonExtensible"
            Try
                dumpProperties("Document", AcadDoc, 2)

                For Each obj In ObjLst
                    Marshal.FinalReleaseComObject(obj)
                Next
            Catch ex As Exception

            End Try
            ObjLst.Clear()
            ObjLst = Nothing
        End Sub
    End Class


    ''' <summary>
    ''' A straight segment between two three-element coordinate arrays (X, Y, Z), with a rounded
    ''' midpoint and links to at most two faces.
    ''' </summary>
    Private Class myEdge
        ''' <summary>
        ''' The constructor replaces these arrays with the caller's own array references, so later
        ''' changes to the passed arrays show up in the edge.
        ''' </summary>
        Friend pPntStart(2) As Double
        Friend pPntEnd(2) As Double
        Friend pPntMid(2) As Double
        ''' <summary>
        ''' pFace0 and pFace1 are the faces chosen by index 0 and 1 in getOffsetEdge. The face for
        ''' the requested index must be set before that call.
        ''' </summary>
        Friend pFace0 As myFace
        Friend pFace1 As myFace
        Friend pFaceCounter As Integer = 0 'Zähler der Anzahl 3D-Faces, an die die Kante angebunden ist
        Friend Sub New(ByVal Pnt1 As Double(), Pnt2 As Double())
            pPntStart = Pnt1
            pPntEnd = Pnt2
            ' The midpoint is rounded to two decimals with Math.Round's default banker's rounding.
            ' For example, (0,0,10) and (3,4,11) give (1.5, 2, 10.5).
            pPntMid(0) = Math.Round((Pnt2(0) + Pnt1(0)) / 2, 2)
            pPntMid(1) = Math.Round((Pnt2(1) + Pnt1(1)) / 2, 2)
            pPntMid(2) = Math.Round((Pnt2(2) + Pnt1(2)) / 2, 2)
        End Sub
        ''' <summary>
        ''' Builds a new edge shifted toward the corner of the selected face that is not on this
        ''' edge. Both ends move by pContourBreakLineOffset toward that same corner. Any index other
        ''' than 0 or 1, or a face that has no such corner, returns Nothing.
        ''' </summary>
        Public Function getOffsetEdge(ByVal Index As Integer) As myEdge
            ' liefert zur Kante die Offsetkante, die abseits der angebundenen outer-3D-Face liegt
            Dim retval As myEdge = Nothing
            Dim curOuterPnt() As Double = Nothing
            Select Case Index
                Case 0
                    curOuterPnt = pFace0.getPointNotOnEdge(Me)
                Case 1
                    curOuterPnt = pFace1.getPointNotOnEdge(Me)
            End Select
            ' The offset is applied only when a corner was found and it has exactly three
            ' coordinates, that is, an upper bound of 2.
            If Not curOuterPnt Is Nothing AndAlso curOuterPnt.GetUpperBound(0) = 2 Then
                ' Kante verschieben
                Dim pPntStartT() As Double = getOffsetPoint(Me.pPntStart, curOuterPnt, pContourBreakLineOffset)
                Dim pPntEndT() As Double = getOffsetPoint(Me.pPntEnd, curOuterPnt, pContourBreakLineOffset)
                retval = New myEdge(pPntStartT, pPntEndT)
            Else

            End If
            Return retval
        End Function
        ''' <summary>
        ''' Converts the arrays to Point3d for LineSetLength and converts the result back with
        ''' ToArray, so the returned array is a new one and P1 is left unchanged.
        ''' </summary>
        Private Function getOffsetPoint(ByVal P1 As Double(), ByVal DirPnt As Double(), ByVal Dist As Double) As Double()
            ' liefert Punkt2 um Distance DIST verschoben in Richtung Punkt DirPnt
            Dim retvalP2T As Point3d
            retvalP2T = TORTERIOAcTools.LineSetLength(New Point3d(P1), New Point3d(DirPnt), Dist)

            Return retvalP2T.ToArray
        End Function

    End Class


    ''' <summary>
    ''' A triangle built from three corner arrays. Each edge starts at a different corner, so the
    ''' start points of pEdges list all three corners once.
    ''' </summary>
    Private Class myFace
        'pSeite 1 - Pnt1-Pnt2
        'pSeite 2 - Pnt2-Pnt3
        'pSeite 3 - Pnt3-Pnt1
        Friend pEdges(2) As myEdge 'Seite1-pEdges(0), Seite2-pEdges(1), Seite3-pEdges(2)
        ''' <summary>
        ''' Each edge's start point is a corner, and edge 2 closes the triangle back to Pnt1.
        ''' getPointNotOnEdge depends on this order.
        ''' </summary>
        Friend Sub New(ByVal Pnt1 As Double(), Pnt2 As Double(), Pnt3 As Double())
            pEdges(0) = New myEdge(Pnt1, Pnt2)
            pEdges(1) = New myEdge(Pnt2, Pnt3)
            pEdges(2) = New myEdge(Pnt3, Pnt1)
        End Sub
        ''' <summary>
        ''' Scans the edges in order and returns the first start point whose X and Y differ from
        ''' both ends of Edge. For corners A, B, C and Edge A–B, A and B match, so C is returned.
        ''' The same array object held by the face is returned. If all three corners match, the
        ''' result is Nothing.
        ''' </summary>
        Friend Function getPointNotOnEdge(ByRef Edge As myEdge) As Double()
            'liefert einen Punkt der Face, der nicht auf Edge liegt; Null bei Fehler
            Dim retval() As Double = Nothing
            Dim curEdge As myEdge
            For Each curEdge In pEdges
                ' A corner is on Edge when X and Y both match the same end of Edge, within
                ' pPointEqualTolerance; Z is not compared.
                If (Math.Abs(Edge.pPntStart(0) - curEdge.pPntStart(0)) <= pPointEqualTolerance AndAlso Math.Abs(Edge.pPntStart(1) - curEdge.pPntStart(1)) <= pPointEqualTolerance) OrElse _
                   (Math.Abs(Edge.pPntEnd(0) - curEdge.pPntStart(0)) <= pPointEqualTolerance AndAlso Math.Abs(Edge.pPntEnd(1) - curEdge.pPntStart(1)) <= pPointEqualTolerance) Then
                    ' nicht diese Kante ok
                Else
                    retval = curEdge.pPntStart
                    Exit For
                End If
            Next
            Return retval
        End Function
    End Class

    ''' <summary>
    ''' Splits a polyline's point list into consecutive segment edges. n points give n minus 1
    ''' edges, and a single point gives an empty edge array.
    ''' </summary>
    Private Class myBrkLine
        Friend pEdges() As myEdge
        Friend Sub New(ByRef PntColl As Point3dCollection)
            ReDim pEdges(PntColl.Count - 2)
            For i As Integer = 0 To PntColl.Count - 2
                ' Each edge gets arrays from Point3d.ToArray, so the edges do not share coordinate
                ' arrays with the collection or with each other.
                pEdges(i) = New myEdge(PntColl.Item(i).ToArray, PntColl.Item(i + 1).ToArray)
            Next
        End Sub
    End Class
    Partial Public Class HMapDGM_Properties

        ''' <summary>
        ''' Every setter here writes only to the in-memory My.Settings and does not call Save.
        ''' Rejected values show a message box and leave the old setting in place. Layer names are
        ''' stored trimmed.
        ''' </summary>
        <DisplayName("DGM-Objekt Layername")> _
     <Description("Name des Layers, auf dem DGM-Objekte angelegt werden")> _
     <Category("allgemein")> _
        Public Property DGMLayer() As String
            Get
                Return My.Settings.HMapDGM_CivObjLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_CivObjLayer = value.Trim
                Else
                    MsgBox("angegebener Layername ungültig")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Any Boolean is accepted. No further check is made here.
        ''' </summary>
        <DisplayName("Bruchkantenerstellung an Grenze")> _
    <Description("gibt an, ob bei Verwendung von Grenzpolylinien diese zu Bruchkanten umgewandelt werden sollen.")> _
    <Category("Bruchkanten")> _
        Public Property TrimToBorder() As Boolean
            Get
                Return My.Settings.HMapDGM_BorderBreakLines
            End Get
            Set(ByVal value As Boolean)
                My.Settings.HMapDGM_BorderBreakLines = value
            End Set
        End Property
        <DisplayName("DGM-Erstellung Punkte Z=0 ignorieren")> _
    <Description("gibt an, ob Punkte mit Z/Höhe = 0.0 bei der DGM-Erstellung/Punktzuweisung verwendet werden sollen.")> _
    <Category("allgemein")> _
        Public Property DGMIgnoreZ0() As Boolean
            Get
                Return My.Settings.HMapDGM_IgnoreZ0
            End Get
            Set(ByVal value As Boolean)
                My.Settings.HMapDGM_IgnoreZ0 = value
            End Set
        End Property
        ''' <summary>
        ''' The setter stores the list as typed, trimmed only at the outer ends. Commas and
        ''' wildcards are not split or checked here, and only a null or whitespace-only value is
        ''' rejected.
        ''' </summary>
        <DisplayName("Bruchkanten 2D-angenähert Layername(n)")> _
                 <Description("Angabe von Layer(n), auf denen Polylinien für angenäherte Bruchkanten enthalten sind (2D Polylinien), bei Mehrfachangaben durch ',' getrennt, WildChar '*' erlaubt")> _
                 <Category("Bruchkanten")> _
        Public Property BreakLines2D() As String
            Get
                Return My.Settings.HMapDGM_BreakLine2DLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_BreakLine2DLayer = value.Trim
                Else
                    MsgBox("angegebene(r) Layername(n) ungültig")
                End If
            End Set
        End Property
        <DisplayName("Bruchkanten 3D Layername(n)")> _
    <Description("Angabe von Layer(n), auf denen 3D-Polylinien für 'echte' Bruchkanten enthalten sind, bei mehrfachangaben durch ',' getrennt, WildChar '*' erlaubt")> _
    <Category("Bruchkanten")> _
        Public Property BreakLines3D() As String
            Get
                Return My.Settings.HMapDGM_BreakLine3DLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_BreakLine3DLayer = value.Trim
                Else
                    MsgBox("angegebene(r) Layername(n) ungültig")
                End If
            End Set
        End Property
        <DisplayName("Bruchkanten HöhenLinienKnickung Layername(n)")> _
    <Description("Angabe von Layer(n), auf denen Polylinien (3D-Bruchkanten) enthalten sind, die Basis für Knicken von Höhenlinien darstellen, bei Mehrfachangaben durch ',' getrennt, WildChar '*' erlaubt")> _
    <Category("Bruchkanten")> _
        Public Property BreakLinesContourBreakLayer() As String
            Get
                Return My.Settings.HMapDGM_BreakLineContourBreakLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_BreakLineContourBreakLayer = value.Trim
                Else
                    MsgBox("angegebene(r) Layername(n) ungültig")
                End If
            End Set
        End Property

        <DisplayName("Bruchkanten 2D-angenähert Layername-Erstellung")> _
        <Description("dieser Layer wird verwendet, wenn neue angenäherte Bruchkante gezeichnet wird")> _
        <Category("Bruchkanten")> _
        Public Property BreakLines2DCreateLayer() As String
            Get
                Return My.Settings.HMapDGM_BreakLine2DCreateLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_BreakLine2DCreateLayer = value.Trim
                Else
                    MsgBox("angegebene(r) Layername(n) ungültig")
                End If
            End Set
        End Property
        <DisplayName("Bruchkanten 3D Layername-Erstellung")> _
    <Description("dieser Layer wird verwendet, wenn neue 'echte' Bruchkante gezeichnet wird")> _
    <Category("Bruchkanten")> _
        Public Property BreakLines3DCreateLayer() As String
            Get
                Return My.Settings.HMapDGM_BreakLine3DCreateLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_BreakLine3DCreateLayer = value.Trim
                Else
                    MsgBox("angegebene(r) Layername(n) ungültig")
                End If
            End Set
        End Property
        <DisplayName("Bruchkanten HöhenLinienKnickung Layername-Erstellung")> _
    <Description("dieser Layer wird verwendet, wenn neue 'echte' Bruchkante gezeichnet wird, die Basis für Knicken von Höhenlinien darstellen")> _
    <Category("Bruchkanten")> _
        Public Property BreakLinesContourBreakLayerCreateLayer() As String
            Get
                Return My.Settings.HMapDGM_BreakLineContourBreakCreateLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_BreakLineContourBreakCreateLayer = value.Trim
                Else
                    MsgBox("angegebene(r) Layername(n) ungültig")
                End If
            End Set
        End Property


        ' Standarddarstellung DWG
        <DisplayName("DGM-Grenze Layername")> _
     <Description("Layername für Anzeige von Grenzen")> _
     <Category("DGM Darstellung")> _
        Public Property BorderLayer() As String
            Get
                Return My.Settings.HMapDGM_BorderLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_BorderLayer = value.Trim
                Else
                    MsgBox("angegebene Layername ungültig")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Color values outside 1 to 255, including 0 and negative values, are rejected with a
        ''' message and not stored.
        ''' </summary>
        <DisplayName("DGM-Grenze Layerfarbe")> _
    <Description("Layerfarbe für Layer DGM-Grenze (1-255)")> _
    <Category("DGM Darstellung")> _
        Public Property BorderLayerColor() As Short
            Get
                Return My.Settings.HMapDGM_BorderLayerColor
            End Get
            Set(ByVal value As Short)
                If value > 0 AndAlso value <= 255 Then
                    My.Settings.HMapDGM_BorderLayerColor = value
                Else
                    MsgBox("angegebene Layerfarbe ungültig (1-255)")
                End If
            End Set
        End Property
        <DisplayName("Höhenschichtlinien Haupt- Layername")> _
    <Description("Layername für Anzeige von Hauptschichtlinien")> _
    <Category("DGM Darstellung")> _
        Public Property ContourALayer() As String
            Get
                Return My.Settings.HMapDGM_ContourALayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_ContourALayer = value.Trim
                Else
                    MsgBox("angegebene Layername ungültig")
                End If
            End Set
        End Property
        <DisplayName("Höhenschichtlinien Haupt- Layerfarbe")> _
    <Description("Layerfarbe für Layer für Hauptschichtlinien (1-255)")> _
    <Category("DGM Darstellung")> _
        Public Property ContourALayerColor() As Short
            Get
                Return My.Settings.HMapDGM_ContourALayerColor
            End Get
            Set(ByVal value As Short)
                If value > 0 AndAlso value <= 255 Then
                    My.Settings.HMapDGM_ContourALayerColor = value
                Else
                    MsgBox("angegebene Layerfarbe ungültig (1-255)")
                End If
            End Set
        End Property
        <DisplayName("Höhenschichtlinien Neben- Layername")> _
    <Description("Layername für Anzeige von Nebenschichtlinien")> _
    <Category("DGM Darstellung")> _
        Public Property ContourBLayer() As String
            Get
                Return My.Settings.HMapDGM_ContourBLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_ContourBLayer = value.Trim
                Else
                    MsgBox("angegebene Layername ungültig")
                End If
            End Set
        End Property
        <DisplayName("Höhenschichtlinien Neben- Layerfarbe")> _
    <Description("Layerfarbe für Layer für Nebenschichtlinie (1-255)")> _
    <Category("DGM Darstellung")> _
        Public Property ContourBLayerColor() As Short
            Get
                Return My.Settings.HMapDGM_ContourBLayerColor
            End Get
            Set(ByVal value As Short)
                If value > 0 AndAlso value <= 255 Then
                    My.Settings.HMapDGM_ContourBLayerColor = value
                Else
                    MsgBox("angegebene Layerfarbe ungültig (1-255)")
                End If
            End Set
        End Property
        ''' <summary>
        ''' DefaultValue affects only how a property grid shows and resets the value. The stored
        ''' value comes from My.Settings, and only values above zero are accepted.
        ''' </summary>
        <Browsable(True)> _
<DefaultValue(1.8)> _
<DisplayName("Textgröße")> _
<Description("Textgrösse für Schichtlinienbeschriftung (mm am Plot)")> _
<Category("HMapDgm-Höhenschichten")> _
         Public Property ContourTextSize() As Double
            Get
                Return My.Settings.HMapDGM_ContourTextSize
            End Get
            Set(ByVal value As Double)
                If value <= 0 Then
                    MsgBox("Wert muss > 0.0 sein", MsgBoxStyle.OkOnly, "HMap - Hinweis")
                Else
                    My.Settings.HMapDGM_ContourTextSize = value
                End If
            End Set
        End Property
        <DisplayName("Höhenschichtlinien Beschriftung Layername")> _
    <Description("Layername für Anzeige von Beschriftung")> _
    <Category("DGM Darstellung")> _
        Public Property ContourTextLayer() As String
            Get
                Return My.Settings.HMapDGM_ContourTextLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_ContourTextLayer = value.Trim
                Else
                    MsgBox("angegebene Layername ungültig")
                End If
            End Set
        End Property
        <DisplayName("Höhenschichtlinien Beschriftung Layerfarbe")> _
    <Description("Layerfarbe für Layer für Beschriftung (1-255)")> _
    <Category("DGM Darstellung")> _
        Public Property ContourTextLayerColor() As Short
            Get
                Return My.Settings.HMapDGM_ContourTextLayerColor
            End Get
            Set(ByVal value As Short)
                If value > 0 AndAlso value <= 255 Then
                    My.Settings.HMapDGM_ContourTextLayerColor = value
                Else
                    MsgBox("angegebene Layerfarbe ungültig (1-255)")
                End If
            End Set
        End Property
        ''' <summary>
        ''' ContourADist and ContourBDist depend on each other. To lower both values, set
        ''' ContourBDist first. For example, going from A=5, B=1 to A=0.5, B=0.25 fails if A is set
        ''' first, because 0.5 is not greater than 1.
        ''' </summary>
        <DisplayName("Höhenschichtlinien Abstand Haupt")> _
    <Description("Abstand der Hauptschichtlinien")> _
    <Category("DGM Darstellung-Abmessungen")> _
        Public Property ContourADist() As Double
            Get
                Return My.Settings.HMapDGM_ContourADist
            End Get
            Set(ByVal value As Double)
                ' The main distance is accepted only when it is strictly greater than ContourBDist.
                ' An equal value is rejected.
                If value > ContourBDist Then
                    My.Settings.HMapDGM_ContourADist = value
                Else
                    MsgBox("angegebener Abstand muss größer als Abstand Nebenschichtlinien sein")
                End If
            End Set
        End Property
        ''' <summary>
        ''' This setter compares only against zero and does not compare against ContourADist.
        ''' </summary>
        <DisplayName("Höhenschichtlinien Abstand Neben")> _
    <Description("Abstand der Nebenschichtlinien")> _
    <Category("DGM Darstellung-Abmessungen")> _
        Public Property ContourBDist() As Double
            Get
                Return My.Settings.HMapDGM_ContourBDist
            End Get
            Set(ByVal value As Double)
                If value > 0 Then
                    My.Settings.HMapDGM_ContourBDist = value
                Else
                    MsgBox("angegebener Abstand muss größer 0 sein")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same rule as the other layer-name setters: a null or whitespace-only value is rejected
        ''' with a message, and any other value is stored trimmed.
        ''' </summary>
        <DisplayName("Dreiecksvermaschung Layername")> _
     <Description("Layername für Anzeige von Dreiecksvermaschung")> _
     <Category("DGM Darstellung")> _
        Public Property FaceLayer() As String
            Get
                Return My.Settings.HMapDGM_FaceLayer
            End Get
            Set(ByVal value As String)
                If Not value Is Nothing AndAlso value.Trim.Length > 0 Then
                    My.Settings.HMapDGM_FaceLayer = value.Trim
                Else
                    MsgBox("angegebene Layername ungültig")
                End If
            End Set
        End Property


    End Class

End Class
