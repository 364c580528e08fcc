Public Class F_StyleLayerList

    Private Sub CMD_Start_Click(sender As Object, e As EventArgs) Handles CMD_Start.Click

        ' letzte Messages merken
        Dim LastMsgnr As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)

        ' ProgBar is passed in so the analysis can advance it; a Nothing result is treated as no
        ' styles found.
        Dim dtStylesByLayer As Data.DataTable = HMapCivilTools.getStylesByLayer(ProgBar)

        ' Ist eine Tabelle entstanden?
        If Not dtStylesByLayer Is Nothing Then

            ' 2020-04-20 Binding Source verwenden
            ' Erläuterung für Side effects, die dabei auftreten und dieses Workaround notwendig machen:
            ' https://www.codeproject.com/Tips/412163/Sorting-DataGridView-with-a-Binding-Source-Data-So

            Dim bs As New BindingSource
            bs.DataSource = dtStylesByLayer
            ' The grid binds to the BindingSource, not directly to the table.
            DGV_ListResult.DataSource = bs
            DGV_ListResult.Refresh()

        Else
            ' keine Tabelle = keine Styles
            TORTERIOTools.TORTERIOMessaging.MessageAdd("No Styles found in current drawing.",
                    "HMapDGM.F_StyleLayerList.CMD_Start", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
        End If


        ' hat sich eine Message ergeben? -> Anzeigen
        If LastMsgnr < TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All) Then
            ' Starts from the ID taken before the analysis, so only messages raised during this
            ' run are shown.
            TORTERIOTools.TORTERIOMessaging.MessagesShow(LastMsgnr, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False, False)
        End If


    End Sub
End Class
