Imports Autodesk.AutoCAD.ApplicationServices

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Opens test drawings and loads the plug-in as the stand-in host does.</summary>
Friend Module TestHost
    Private pLoaded As Boolean

    ''' <summary>Reads a drawing of tests/data; it becomes the active document.</summary>
    Friend Function OpenDrawing(name As String) As Document
        Dim doc As Document = StandIn.DrawingFile.Read(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name))
        Core.Application.DocumentManager.MdiActiveDocument = doc
        Return doc
    End Function

    ''' <summary>Loads the plug-in once (NETLOAD: Initialize and the commands).</summary>
    Friend Sub LoadPlugin()
        If pLoaded Then Return
        ' Settings the plug-in saves go to a folder of this run, not the user's.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", IO.Path.Combine(IO.Path.GetTempPath(), "hmap-tests-" & Process.GetCurrentProcess().Id))
        StandIn.Host.Netload(GetType(TORTERIO.HMap.HMapDGM).Assembly)
        pLoaded = True
    End Sub
End Module

''' <summary>Drives the windows the plug-in opens, as a user would.</summary>
Friend Module Dialogs
    ''' <summary>Runs the action once a visible form of type F is open (a modal dialog runs its own message loop).</summary>
    Friend Sub WhenShown(Of F As System.Windows.Forms.Form)(action As Action(Of F))
        Dim handler As EventHandler = Nothing
        handler = Sub(s, e)
                      Dim frm = System.Windows.Forms.Application.OpenForms.OfType(Of F)().FirstOrDefault(Function(x) x.Visible)
                      If frm Is Nothing Then Return
                      RemoveHandler System.Windows.Forms.Application.Idle, handler
                      action(frm)
                  End Sub
        AddHandler System.Windows.Forms.Application.Idle, handler
    End Sub

    ''' <summary>Closes the message windows the plug-in showed and returns their text.</summary>
    Friend Function CloseMessages() As String
        Dim text As String = ""
        For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().Where(Function(x) x.Text = "Meldungen").ToList()
            text &= f.Controls(0).Text & vbCrLf
            f.Close()
        Next
        Return text
    End Function
End Module
