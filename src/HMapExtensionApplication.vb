''' <summary>Started by the host when it loads the plug-in: HMapDGM gets the host's application; unloading ends it.</summary>
Public Class HMapExtensionApplication
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

    Public Sub Initialize() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize
        HMapDGM.Init(TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcadAppCOM)
    End Sub

    Public Sub Terminate() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate
        HMapDGM.myFinalize()
    End Sub
End Class
