' Keeps one temporary copy of a TIN surface and hands it back for reuse while it still matches its
' source; otherwise it makes a fresh copy. getDgmCopy decides which path to take. The reuse path,
' resetTempSurf, strips all boundaries from the copy and rebuilds it. The new-copy path,
' createDgmCopyObj, clears any surface under the fixed temp name, then copies and renames the
' source. pTempTinSurf and pTempSourceDgmName record the current copy and its source. Closing or
' deactivating pTempDoc calls myFinalize, which deletes the copy. Both paths log an error and
' return Nothing when they fail.
Imports Autodesk
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging

''' <remarks>Das Temp-Gelände wird gem Additiv gelegt und in Flächenhöhe wieder gelöscht.</remarks>
Partial Public Class HMapTempSurf

    Private pTempDoc As Autodesk.AutoCAD.Interop.AcadDocument

    Public pTempTinSurf As AECC.Interop.Land.IAeccTinSurface
    Public pTempSourceDgmName As String

    Private pHandlerSet As Boolean

    Public Const TempDgmName As String = "HMapTemp"

    ''' <summary>
    ''' Returns Nothing if copying or resetting fails; the cause is logged as a message rather than
    ''' thrown.
    ''' </summary>
    Friend Function getDgmCopy(ByRef SourceDgm As AECC.Interop.Land.IAeccTinSurface) As AECC.Interop.Land.IAeccTinSurface

        Dim ret As AECC.Interop.Land.IAeccTinSurface = Nothing
        Dim DoCopyNew As Boolean

        'check, if might be suitable
        Do
            ' After myFinalize has cleared pTempDoc, and when the constructor got Nothing, this
            ' check sends every call down the new-copy path.
            If pTempDoc Is Nothing Then DoCopyNew = True : Exit Do
            If pTempTinSurf Is Nothing Then DoCopyNew = True : Exit Do
            ' Example: with a copy made from "A", asking for "B" forces a new copy even within the
            ' same drawing.
            If pTempSourceDgmName <> SourceDgm.Name Then DoCopyNew = True : Exit Do
            ' A source with the same name in a different drawing also forces a new copy.
            If CType(pTempTinSurf.Document, AECC.Interop.UiLand.IAeccDocument).FullName <> _
                CType(SourceDgm.Document, AECC.Interop.UiLand.IAeccDocument).FullName Then DoCopyNew = True : Exit Do
            Try
                'access to property throws an exception
                'wenn kein gültiges Objekt da ist:
                'dessen Daten wurden also per Reset gelöscht
                Dim s As String = pTempTinSurf.Layer
            Catch ex As Exception
                DoCopyNew = True : Exit Do
            End Try

            ' The Do loop runs only once and serves as a breakable block; reaching this line means
            ' every check passed and the copy can be reused.
            Exit Do
        Loop

        If DoCopyNew Then
            ret = createDgmCopyObj(SourceDgm)
        Else
            'Kopie ist noch verwendbar:
            ret = resetTempSurf()
        End If


        getDgmCopy = ret
    End Function


    Private Function createDgmCopyObj(ByRef SourceDgm As AECC.Interop.Land.IAeccTinSurface) As AECC.Interop.Land.IAeccTinSurface


        Dim ret As AECC.Interop.Land.IAeccTinSurface = Nothing
        ' On any exception, ret stays Nothing and the fields keep their earlier values.
        Try

            'Hmap-DGM löschen (Kopien löschen)
            HMapDGM.DGMDelete(TempDgmName)


            'IAeccTinSurface Kopieren

            Dim newdgm As AECC.Interop.Land.IAeccTinSurface

            newdgm = SourceDgm.Copy 'is necessary, as Add wants an IAeccDynamicTinSurface!
            newdgm.Name = TempDgmName 'file gets "locked" here
            pTempTinSurf = newdgm
            pTempSourceDgmName = SourceDgm.Name

            ret = newdgm

        Catch ex As System.Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Erstellung einer Kopie des Basisgelände zu Temp-Gelände", _
                                                 "TORTERIO.HMap.HMapTempSurf.createDgmCopyObj", ex, MsgTypes.error, False, Nothing)
        End Try

        createDgmCopyObj = ret
    End Function


    Private Function resetTempSurf() As AECC.Interop.Land.IAeccTinSurface
        Dim ret As AECC.Interop.Land.IAeccTinSurface = Nothing
        Try
            If Not pTempTinSurf Is Nothing Then
                ' Always removes index 0 until the count reaches 0, so shifting indexes never skip
                ' a boundary; only boundaries are removed here.
                While CType(pTempTinSurf.Boundaries, AECC.Interop.Land.IAeccSurfaceBoundaries).Count > 0
                    CType(pTempTinSurf.Boundaries, AECC.Interop.Land.IAeccSurfaceBoundaries). _
                        Remove(0, AECC.Interop.Land.AeccDeleteDefinitionFromType.aeccDeleteFromSurface)
                End While
                ' Rebuild recomputes the surface now that its boundaries are gone.
                pTempTinSurf.Rebuild()
                ret = pTempTinSurf
            Else
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Reset der Daten des Temp-Geländes", _
                                                     "TORTERIO.HMap.HMapTempSurf.resetTempSurf", Nothing, MsgTypes.error, False, Nothing)
            End If
        Catch ex As System.Exception
            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Reset der Daten des Temp-Geländes", _
                                                 "TORTERIO.HMap.HMapTempSurf.resetTempSurf", ex, MsgTypes.error, False, Nothing)
        End Try
        resetTempSurf = ret
    End Function


    ''' <summary>Bound to the document the copies are made in; closing or leaving it releases them.</summary>
    Friend Sub New(ByVal TempDoc As Autodesk.AutoCAD.Interop.AcadDocument)
        pTempDoc = TempDoc
        ' With no document, no handlers are attached and pHandlerSet stays False.
        If pTempDoc IsNot Nothing Then
            AddHandler pTempDoc.BeginDocClose, AddressOf pTempDoc_BeginDocClose
            AddHandler pTempDoc.Deactivate, AddressOf pTempDoc_Deactivate
            pHandlerSet = True
        End If
    End Sub

    ''' <summary>Detaches the document's handlers, deletes the temporary copy and forgets it.</summary>
    Friend Sub myFinalize()
        ' The flag lets myFinalize run from either event or directly without detaching handlers
        ' twice.
        If pHandlerSet Then
            RemoveHandler pTempDoc.BeginDocClose, AddressOf pTempDoc_BeginDocClose
            RemoveHandler pTempDoc.Deactivate, AddressOf pTempDoc_Deactivate
            pHandlerSet = False
        End If
        If pTempTinSurf IsNot Nothing Then
            ' Delete errors are swallowed so the references below are still cleared.
            Try
                pTempTinSurf.Delete()
            Catch ex As System.Exception
            End Try
        End If
        pTempTinSurf = Nothing
        pTempSourceDgmName = Nothing
        pTempDoc = Nothing
    End Sub

    ''' <summary>
    ''' Cancel is left unchanged, so the close goes ahead after cleanup.
    ''' </summary>
    Private Sub pTempDoc_BeginDocClose(ByRef Cancel As Boolean)
        myFinalize()
    End Sub

    ''' <summary>
    ''' Switching away from the document also discards the copy; the next request makes a new one.
    ''' </summary>
    Private Sub pTempDoc_Deactivate()
        myFinalize()
    End Sub

End Class
