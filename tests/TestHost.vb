Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>Opens a test drawing as the host does: the drawing becomes the active document.</summary>
Friend Module TestHost
    Friend Function OpenDrawing(name As String) As Document
        Dim doc As Document = StandIn.DrawingFile.Read(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name))
        Core.Application.DocumentManager.MdiActiveDocument = doc
        Return doc
    End Function
End Module
