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
        StandIn.Host.Netload(GetType(TORTERIO.HMap.HMapDGM).Assembly)
        pLoaded = True
    End Sub
End Module
