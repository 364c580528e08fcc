' Plain stand-in for the AutoCAD host (Autodesk.AutoCAD.EditorInput): not Autodesk's code. Every prompt prints
' its message and reads one line of StandIn.HostIO: an entity as its hex handle, several as handles separated by
' blanks, a point as x,y[,z], a number with a dot, a keyword or a string as typed; an empty line or the end of
' input cancels.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
        Keyword = -5005
        Cancel = -5002
        [Error] = -5001
    End Enum

    Public Class PromptResult
        Public Property Status As PromptStatus
        Public Property StringResult As String = ""
    End Class

    Public Class Editor
        Private ReadOnly pDocument As Document
        Friend Sub New(doc As Document)
            pDocument = doc
        End Sub
        Public ReadOnly Property Document As Document
            Get
                Return pDocument
            End Get
        End Property
        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            StandIn.HostIO.Write(If(parameter.Length = 0, message, String.Format(message, parameter)))
        End Sub
        ''' <summary>Prints the message and reads the answer; Nothing when cancelled.</summary>
        Friend Function Ask(message As String) As String
            Return StandIn.HostIO.Prompt(message)
        End Function
    End Class

End Namespace
