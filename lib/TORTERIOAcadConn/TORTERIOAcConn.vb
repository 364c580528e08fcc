Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Namespace TORTERIO.TORTERIOAcadConn

    ''' <summary>The running host: version, COM application, active document and its command line.</summary>
    Public Module TORTERIOAcConn

        Public ReadOnly Property AcadApp_VersionMain As String
            Get
                Return Application.Version.Major.ToString()
            End Get
        End Property

        Public ReadOnly Property AcadApp_VersionDouble As Double
            Get
                Dim v As Version = Application.Version
                Return v.Major + v.Minor / 10
            End Get
        End Property

        Public ReadOnly Property AcadAppCOM As Autodesk.AutoCAD.Interop.AcadApplication
            Get
                Return CType(Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication)
            End Get
        End Property

        Public ReadOnly Property AcadDocument_Current As Document
            Get
                Return Application.DocumentManager.MdiActiveDocument
            End Get
        End Property

        Public ReadOnly Property AcadDocEditor_Current As Editor
            Get
                Dim doc As Document = AcadDocument_Current
                Return If(doc Is Nothing, Nothing, doc.Editor)
            End Get
        End Property

        ''' <summary>Writes Message to the active document's command line, followed by a line break when NewLine.
        ''' Never throws. The last two flags are accepted for the callers and have no effect.</summary>
        Public Sub AcSendMessage(Message As String, Optional NewLine As Boolean = False,
                                 Optional Flag2 As Boolean = False, Optional Flag3 As Boolean = False)
            Try
                Dim ed As Editor = AcadDocEditor_Current
                If ed Is Nothing OrElse Message Is Nothing Then Return
                ed.WriteMessage(If(NewLine AndAlso Not Message.EndsWith(vbLf) AndAlso Not Message.EndsWith(vbCr), Message & vbLf, Message))
            Catch
            End Try
        End Sub

        ''' <summary>Queues Command (with its own vbCr) on the active document's command line; returns at once.</summary>
        Public Sub AcSendCommand(Command As String)
            Dim doc As Document = AcadDocument_Current
            If doc IsNot Nothing Then doc.SendStringToExecute(Command, True, False, True)
        End Sub

        ''' <summary>Gives the keyboard to the host's command line. The stand-in's command line is the console,
        ''' which always has it, so there is nothing to do.</summary>
        Public Sub AcSetFocus()
        End Sub

    End Module

End Namespace
