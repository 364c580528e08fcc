Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace TORTERIO.TORTERIOAcadConn

    Public NotInheritable Class AcadVersionSpecific

        ''' <summary>The COM document of a managed document. Flag is accepted for the callers and has no effect.</summary>
        Public Shared Function getAcadDocCOM(AcadDoc As Document, Optional Flag As Boolean = False) As Autodesk.AutoCAD.Interop.IAcadDocument
            If AcadDoc Is Nothing Then Return Nothing
            Return CType(AcadDoc.AcadDocument, Autodesk.AutoCAD.Interop.IAcadDocument)
        End Function

        ''' <summary>Prompts for a Civil profile view and returns the managed object opened for read; Nothing on
        ''' cancel or when something else is picked.</summary>
        Public Shared Function selectProfileView(ByRef AcadDoc As Document, ByRef TrAct As Transaction, MsgText As String) As Object
            Return TORTERIOAcTools.selectSingle_byGeomName(TrAct, AcadDoc, MsgText, "AeccDbGraphProfile", OpenMode.ForRead, True)
        End Function

        Public Shared Function getAppWindowLocation(Window As Autodesk.AutoCAD.Windows.Window) As System.Drawing.Point
            Return Window.Location
        End Function

        Public Shared Function getAppWindowSize(Window As Autodesk.AutoCAD.Windows.Window) As System.Drawing.Size
            Return Window.Size
        End Function

    End Class

    Public NotInheritable Class AcadKonstanten
    End Class

    Public NotInheritable Class TORTERIOAcadConnDef
    End Class

End Namespace
