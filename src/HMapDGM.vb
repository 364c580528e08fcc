' Connects to the running AutoCAD session over COM and to its Land application to find, delete and
' create TIN surfaces (DGMs), with a named surface style per surface. Init stores the AutoCAD COM
' application and hooks BeginQuit, and a shutdown flag fed by the quit and command handlers makes
' Initialized report False once quitting starts. DGMGetCreate and the Name-only DGMDelete refresh
' the shared Land application reference before each use. DGMCreate builds the surface's style
' through DGMCreateStyle and its section helpers inside one transaction. myFinalize releases the
' temporary surface, unhooks events, releases the Land COM object and resets the flags.
Imports System.Runtime.InteropServices
Imports TORTERIO.TORTERIOStringLib.TextHelper
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports TORTERIO.HMap.AutoCADUIHooks

Partial Public Class HMapDGM
    Public Const AcObjNameSurface As String = "AeccDbSurfaceTin"
#Region "Private Declaration"
    ''' <summary>
    ''' Set only by Init when it is given a non-null application; Initialized treats a null value
    ''' here as not initialized.
    ''' </summary>
    Private Shared WithEvents pAcadAppCOM As Autodesk.AutoCAD.Interop.AcadApplication
    ''' <summary>
    ''' Refreshed from getAeccApp by DGMGetCreate and the Name-only DGMDelete, and released and
    ''' cleared in myFinalize.
    ''' </summary>
    Private Shared pAeccAppCOM As Autodesk.AECC.Interop.UiLand.IAeccApplication
    Private Const pPointEqualTolerance As Double = 0.01
    Private Const pContourBreakLineOffset As Double = 0.05
#End Region
    ''' <summary>
    ''' Set by the quit handlers and by a QUIT command; while True, Initialized returns False and
    ''' addEvents does nothing.
    ''' </summary>
    Private Shared pShutDownInProcess As Boolean = False
    Private Shared pIsInitialized As Boolean = False
    ''' <summary>
    ''' Only ever reset to False by myFinalize, together with pIsInitialized.
    ''' </summary>
    Private Shared pInitializationDone As Boolean = False
    ''' <summary>
    ''' Finalized and dropped first in myFinalize, before any COM release.
    ''' </summary>
    Private Shared pTempSurf As HMapTempSurf = Nothing
    ''' <summary>
    ''' Guards against adding the BeginQuit handler twice and against removing it when it was never
    ''' added.
    ''' </summary>
    Private Shared pEventsActive As Boolean = False
    '*************************************************************************************
    ' Initialisierung der Klasse
    '*************************************************************************************
    Public Shared Function Init(ByRef AcadAppCOM As Autodesk.AutoCAD.Interop.AcadApplication) As Boolean
        ' A null argument keeps any earlier application and skips event hookup, so the result
        ' still reflects the previous state.
        If AcadAppCOM IsNot Nothing Then
            pAcadAppCOM = AcadAppCOM
            addEvents()
        End If
        Return Initialized
    End Function
    Public Shared ReadOnly Property Initialized As Boolean
        Get
            ' Latches True the first time an application is present and no shutdown is running;
            ' the shutdown flag is checked again on every read, so after BeginQuit this returns
            ' False even though the latch stays True.
            If Not pIsInitialized Then pIsInitialized = (pAcadAppCOM IsNot Nothing) AndAlso Not pShutDownInProcess
            Return pIsInitialized AndAlso Not pShutDownInProcess
        End Get
    End Property
    Private Shared Sub addEvents()
        ' Skipped when already hooked, without an application, or during shutdown, so calling Init
        ' repeatedly adds only one handler.
        If pEventsActive OrElse pAcadAppCOM Is Nothing OrElse pShutDownInProcess Then Exit Sub
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.BeginQuit, AddressOf pAcadApp_BeginQuit
        pEventsActive = True
    End Sub
    Private Shared Sub clearEvents()
        If Not pEventsActive Then Exit Sub
        If pAcadAppCOM IsNot Nothing Then
            RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.BeginQuit, AddressOf pAcadApp_BeginQuit
        End If
        pEventsActive = False
    End Sub

    ''' <summary>
    ''' Event removal and COM release depend on the Land application reference; if it was never
    ''' fetched, only the temporary surface and the flags are handled.
    ''' </summary>
    Public Shared Sub myFinalize()
        If pTempSurf IsNot Nothing Then
            pTempSurf.myFinalize()
            pTempSurf = Nothing
        End If
        If pAeccAppCOM IsNot Nothing Then
            clearEvents()
            Dim pAeccAppIsAvailable As Boolean = True
            Try
                ' A failure while reading the reference marks the Land application unavailable,
                ' which skips the cleanup and release below.
                Dim dummy As Autodesk.AECC.Interop.UiLand.IAeccApplication = pAeccAppCOM
            Catch tiE As System.Reflection.TargetInvocationException
                pAeccAppIsAvailable = False
            Catch tE As System.Reflection.TargetException
                pAeccAppIsAvailable = False
            Catch ex As Exception
                pAeccAppIsAvailable = False
            End Try
            If pAeccAppIsAvailable Then
                Try
                    ' Only for AutoCAD versions below 20.0; any error here is ignored so the COM
                    ' release still runs.
                    If TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcadApp_VersionDouble < 20.0 Then WorkAroundForExit.CleanAecObjects(pAeccAppCOM)
                Catch ex As Exception : End Try
                Marshal.ReleaseComObject(pAeccAppCOM)
                Marshal.FinalReleaseComObject(pAeccAppCOM)
                Try
                    pAeccAppCOM = Nothing
                Catch ex As Exception : End Try
            End If
        End If
        pIsInitialized = False
        pInitializationDone = False
    End Sub
    Private Shared Sub pAcadAppCOM_BeginCommand(ByVal CommandName As String)
        ' Matching is case-insensitive, so quit and QUIT both set the flag; any other command
        ' clears it.
        If CommandName.ToUpper = "QUIT" Then
            pShutDownInProcess = True
        Else
            pShutDownInProcess = False
        End If
    End Sub

    Private Shared Sub pAcadAppCOM_EndCommand(ByVal CommandName As String)
        ' Keeps the flag set when the QUIT command itself ends, so a running shutdown is not
        ' undone.
        If CommandName.ToUpper = "QUIT" AndAlso pShutDownInProcess Then
            Exit Sub
        End If
        pShutDownInProcess = False
    End Sub

    Private Shared Sub pAcadAppCOM_BeginQuit(ByRef Cancel As Boolean)
        pShutDownInProcess = True
    End Sub

    Private Shared Sub pAcadApp_BeginQuit(sender As Object, e As EventArgs)
        pShutDownInProcess = True
    End Sub

    ''' <summary>
    ''' Hands out the Land application reference through the AutoCAD application interface, so
    ''' callers can reach ActiveDocument.
    ''' </summary>
    Friend Shared ReadOnly Property AeccAppCOM As Autodesk.AutoCAD.Interop.IAcadApplication
        Get
            Return pAeccAppCOM
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing when no Land application reference is held yet.
    ''' </summary>
    Friend Shared ReadOnly Property AeccDocCOM As Autodesk.AutoCAD.Interop.IAcadDocument
        Get
            If AeccAppCOM IsNot Nothing Then
                Return AeccAppCOM.ActiveDocument
            End If
            Return Nothing
        End Get
    End Property
    '***********************************************************************************************
    'DGM - ModellFunktionen
    '***********************************************************************************************
    Public Shared Function DGMGetCreate(ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document,
                    ByVal Name As String, ByVal Description As String, Optional ByVal Overwrite As Boolean = True) As Object
        Dim ReturnDGM As Autodesk.AECC.Interop.Land.IAeccTinSurface = Nothing

        If Initialized Then
            If Name IsNot Nothing AndAlso Name.Trim.Length > 0 Then
                Dim Surfaces As Autodesk.AECC.Interop.Land.IAeccSurfaces = Nothing
                Try
                    ' Fetched again on every call, so the surface lookup always uses the current
                    ' Land application and its active document.
                    pAeccAppCOM = getAeccApp(True)
                    Dim aeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = CType(AeccDocCOM, Autodesk.AECC.Interop.UiLand.IAeccDocument)
                    'Surfaces Holen
                    Surfaces = aeccDoc.Surfaces
                    If HMapDGM.DGMExists(Surfaces, Name) Then
                        If Overwrite Then
                            'Falls vorhanden und Overwrite dann Löschen
                            HMapDGM.DGMDelete(Surfaces, Name)
                            'DGM erstellen
                            ReturnDGM = HMapDGM.DGMCreate(AcadDoc, aeccDoc, Surfaces, Name, Description, My.Settings.HMapDGM_CivObjLayer)
                        Else
                            'Falls vorhanden und nicht Overwrite dann DGM zurückgeben
                            ReturnDGM = Surfaces.Item(Name)
                        End If
                    Else
                        'DGM erstellen
                        ReturnDGM = HMapDGM.DGMCreate(AcadDoc, aeccDoc, Surfaces, Name, Description, My.Settings.HMapDGM_CivObjLayer)
                    End If
                Catch ex As Exception
                    ' Any failure while fetching the application, the document or the surfaces
                    ' ends here; ReturnDGM stays whatever it held, normally Nothing.
                    TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("in der aktuellen DWG kann auf 'Surfaces' nicht zugegriffen werden, Abbruch", True, False, True)
                Finally
                End Try
            Else
                TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Kein Name für Gelände angegeben, Abbruch", True, False, True)
            End If
        Else
            TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("LandUI kann nicht initialisiert werden, Abbruch", True, False, True)
        End If
        Return ReturnDGM
    End Function
    ''' <summary>
    ''' Does nothing for a null or empty collection or a name that is not found; errors during
    ''' deletion are swallowed.
    ''' </summary>
    Public Shared Sub DGMDelete(ByRef Surfaces As Autodesk.AECC.Interop.Land.IAeccSurfaces, ByVal Name As String)
        If Surfaces IsNot Nothing AndAlso Surfaces.Count > 0 Then
            Try
                If HMapDGM.DGMExists(Surfaces, Name) Then
                    Dim Surface As Autodesk.AECC.Interop.Land.IAeccTinSurface
                    Surface = Surfaces.Item(Name)
                    Surface.Delete()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same as the overload above, but fetches the surfaces of the active document itself and exits
    ''' silently when not initialized.
    ''' </summary>
    Public Shared Sub DGMDelete(ByVal Name As String)
        If Not Initialized Then Exit Sub
        Dim Surfaces As Autodesk.AECC.Interop.Land.IAeccSurfaces = Nothing
        'Surfaces holen
        Try
            pAeccAppCOM = getAeccApp(True)
            Dim aeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument = CType(AeccDocCOM, Autodesk.AECC.Interop.UiLand.IAeccDocument)
            'Surfaces Holen
            Surfaces = aeccDoc.Surfaces
            'DGM Suchen und falls vorhanden löschen
            If HMapDGM.DGMExists(Surfaces, Name) Then
                Dim Surface As Autodesk.AECC.Interop.Land.IAeccTinSurface
                Surface = Surfaces.Item(Name)
                Surface.Delete()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The style is named after the surface, so each surface gets its own style, which is reused if
    ''' it already exists.
    ''' </summary>
    Private Shared Function DGMCreate(ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document,
                    ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument,
                    ByRef Surfaces As Autodesk.AECC.Interop.Land.IAeccSurfaces,
                    ByVal Name As String, ByVal Description As String, ByVal DGMLayer As String) As Autodesk.AECC.Interop.Land.AeccTinSurface
        Dim ReturnDGM As Autodesk.AECC.Interop.Land.AeccTinSurface = Nothing
        Try
            ' DGMCreateStyle returns Nothing on failure, which makes the surface fall back to the
            ' style named Standard below.
            Dim aeccTinStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle = HMapDGM.DGMCreateStyle(AcadDoc, AeccDoc, Name)

            Dim pTinCreationData As New Autodesk.AECC.Interop.Land.AeccTinCreationData
            pTinCreationData.Name = Name
            pTinCreationData.Description = Description
            ' Both the base layer and the surface layer come from the same settings value.
            pTinCreationData.BaseLayer = DGMLayer
            pTinCreationData.Layer = DGMLayer
            If aeccTinStyle IsNot Nothing Then
                pTinCreationData.Style = aeccTinStyle.Name
            Else
                pTinCreationData.Style = "Standard"
            End If

            ReturnDGM = Surfaces.AddTinSurface(pTinCreationData)
            ' Elevations below the configured minimum height are excluded from the surface; if
            ' this throws after the surface was added, the partly set up surface is still
            ' returned.
            ReturnDGM.DefinitionProperties.LowerElevation = My.Settings.HMapDGM_MinHeight
            ReturnDGM.DefinitionProperties.ExcludeElevationsLessThan = True
        Catch ex As Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Erstellung des Geländes aufgetreten", "TORTERIO.HMap.HMapDGM.DGMCreate", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        End Try
        Return ReturnDGM
    End Function
    ''' <summary>
    ''' Returns an existing style of that name, or a newly built one, or Nothing if building failed.
    ''' </summary>
    Private Shared Function DGMCreateStyle(ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef AeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument, ByVal DGMName As String) As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle

        Dim ReturnDGMStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle = Nothing
        Dim aeccTinStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle = Nothing
        Dim defineNewStyle As Boolean = True
        'Stylecheck
        If DGMStyleExists(AeccDoc.SurfaceStyles, DGMName) Then
            Try
                aeccTinStyle = AeccDoc.SurfaceStyles.Item(DGMName)
                ReturnDGMStyle = aeccTinStyle
                defineNewStyle = False
            Catch ex As Exception
                defineNewStyle = True
            End Try
        End If
        If defineNewStyle Then
            Dim TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
            Try
                ' All section helpers run inside one transaction, which is committed only when
                ' none of the calls throws; the Finally block disposes it either way.
                TrAct = AcadDoc.TransactionManager.StartTransaction
                aeccTinStyle = AeccDoc.SurfaceStyles.Add(DGMName)
                DGMCreateStyle_Boundary(TrAct, AcadDoc, aeccTinStyle)
                DGMCreateStyle_Contour(TrAct, AcadDoc, aeccTinStyle)
                DGMCreateStyle_Grid(TrAct, AcadDoc, aeccTinStyle)
                DGMCreateStyle_SlopeArrow(TrAct, AcadDoc, aeccTinStyle)
                DGMCreateStyle_Faces(TrAct, AcadDoc, aeccTinStyle)
                ReturnDGMStyle = aeccTinStyle
                TrAct.Commit()
            Catch ex As Exception
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Definieren von DgmStyle", "TORTERIO.HMap.HMapDGM.DGMCreateStyle", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                ReturnDGMStyle = Nothing
            Finally
                ' Both statements after Then belong to the single-line If, so the variable is
                ' cleared only when a transaction was started.
                If TrAct IsNot Nothing Then TrAct.Dispose() : TrAct = Nothing
            End Try
        End If
        Return ReturnDGMStyle
    End Function
    ''' <summary>
    ''' Without SourceStyle the boundary is shown in model space with interior boundaries and
    ''' settings-based visibility; with SourceStyle, display type, interior flag and visibility are
    ''' copied from it. Layer and color always come from settings. Returns False after logging any
    ''' error.
    ''' </summary>
    Private Shared Function DGMCreateStyle_Boundary(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByRef SurfStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle, Optional ByRef SourceStyle As Autodesk.AECC.Interop.Land.IAeccSurfaceStyle = Nothing) As Boolean
        Dim sReturn As Boolean = True
        Try
            If SourceStyle Is Nothing Then
                'https://help.autodesk.com/view/CIV3D/2014/ENU/?guid=GUID-57F73751-3ABE-4513-9319-724300101D05
                SurfStyle.BoundaryStyle.Display3dType = Autodesk.AECC.Interop.Land.AeccDisplay3dType.aeccDisplay3dBoundaryInModelSpace
                SurfStyle.BoundaryStyle.DisplayInteriorBoundaries = True
                DGMCreateStyle_Defaults(TrAct, AcadDoc, SurfStyle.BoundaryStyle.DisplayStyle2d, My.Settings.HMapDGM_BorderLayer, My.Settings.HMapDGM_BorderLayerColor, My.Settings.HMapDGM_BoundaryShow)
                DGMCreateStyle_Defaults(TrAct, AcadDoc, SurfStyle.BoundaryStyle.DisplayStyle3d, My.Settings.HMapDGM_BorderLayer, My.Settings.HMapDGM_BorderLayerColor, My.Settings.HMapDGM_BoundaryShow)
            Else
                SurfStyle.BoundaryStyle.Display3dType = SourceStyle.BoundaryStyle.Display3dType
                SurfStyle.BoundaryStyle.DisplayInteriorBoundaries = SourceStyle.BoundaryStyle.DisplayInteriorBoundaries
                DGMCreateStyle_Defaults(TrAct, AcadDoc, SurfStyle.BoundaryStyle.DisplayStyle2d, My.Settings.HMapDGM_BorderLayer, My.Settings.HMapDGM_BorderLayerColor, SourceStyle.BoundaryStyle.DisplayStyle2d.Visible)
                DGMCreateStyle_Defaults(TrAct, AcadDoc, SurfStyle.BoundaryStyle.DisplayStyle3d, My.Settings.HMapDGM_BorderLayer, My.Settings.HMapDGM_BorderLayerColor, SourceStyle.BoundaryStyle.DisplayStyle3d.Visible)
            End If
        Catch ex As Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Definieren von BoundaryStyle", "TORTERIO.HMap.HMapDGM.DGMCreateStyle_Boundary", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            sReturn = False
        End Try
        Return sReturn
    End Function
End Class
