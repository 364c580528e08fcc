Imports System.Windows.Forms

Namespace TORTERIO.TORTERIOTools

    ''' <summary>
    ''' The plug-in's message log: every message gets the next ID; callers remember the last ID before a task
    ''' and show what was logged after it.
    ''' </summary>
    Public NotInheritable Class TORTERIOMessaging

        <Flags>
        Public Enum MsgTypes
            Undefined = 0
            OKOnly = 0
            Information = 1
            Details = 2
            Warning = 4
            Warnung = 4
            Exclamation = 8
            Err = 16
            [Error] = 16
            Fehler = 16
            MsgError = 16
            MsgErrorCritical = 32
            en_ComCancel = 64
            All = 255
        End Enum

        Private Class Message
            Public Id As Long
            Public Text As String
            Public Source As String
            Public Ex As Exception
            Public Type As MsgTypes
        End Class

        Private Shared ReadOnly pMessages As New List(Of Message)
        Private Shared pLastId As Long = 0

        ''' <summary>Logs a message; never throws, as it is called from Catch blocks.</summary>
        Public Shared Sub MessageAdd(Text As String, Source As String, Optional ExOrType As Object = Nothing,
                                     Optional MsgType As MsgTypes = MsgTypes.Err, Optional Flag As Boolean = False,
                                     Optional Extra As Object = Nothing)
            Try
                SyncLock pMessages
                    pLastId += 1
                    pMessages.Add(New Message With {.Id = pLastId, .Text = Text, .Source = Source,
                                                    .Ex = TryCast(ExOrType, Exception), .Type = MsgType})
                End SyncLock
            Catch
            End Try
        End Sub

        Private Shared Function Matches(m As Message, Filter As MsgTypes) As Boolean
            Return Filter = MsgTypes.All OrElse (m.Type And Filter) <> 0
        End Function

        ''' <summary>The highest ID logged so far that fits the filter (0 when there is none).</summary>
        Public Shared Function MessagesLastID(Optional MsgType As MsgTypes = MsgTypes.All) As Long
            SyncLock pMessages
                Dim last = pMessages.LastOrDefault(Function(m) Matches(m, MsgType))
                Return If(last Is Nothing, 0, last.Id)
            End SyncLock
        End Function

        ''' <summary>True when an error, or a message with an exception, was logged after FromID.</summary>
        Public Shared Function MessagesErrOccured(FromID As Long) As Boolean
            SyncLock pMessages
                Return pMessages.Any(Function(m) m.Id > FromID AndAlso
                    (m.Ex IsNot Nothing OrElse (m.Type And (MsgTypes.Err Or MsgTypes.MsgErrorCritical)) <> 0))
            End SyncLock
        End Function

        ''' <summary>Shows the messages logged after FromID that fit the filter in a window; nothing when none.</summary>
        Public Shared Sub MessagesShow(FromID As Long, Optional Filter As MsgTypes = MsgTypes.All, Optional Owner As Object = Nothing,
                                       Optional b1 As Boolean = False, Optional b2 As Boolean = False, Optional b3 As Boolean = False)
            Dim lines As New List(Of String)
            SyncLock pMessages
                For Each m As Message In pMessages.Where(Function(x) x.Id > FromID AndAlso Matches(x, Filter))
                    lines.Add(m.Type.ToString() & ": " & m.Text & " (" & m.Source & ")" &
                              If(m.Ex Is Nothing, "", vbCrLf & "    " & m.Ex.Message))
                Next
            End SyncLock
            If lines.Count = 0 Then Return
            Dim f As New Form With {.Text = "Meldungen", .Width = 600, .Height = 300}
            f.Controls.Add(New TextBox With {.Name = "TXT_Messages", .Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill,
                                            .ScrollBars = ScrollBars.Both, .Text = String.Join(vbCrLf, lines)})
            f.Show(TryCast(Owner, IWin32Window))
        End Sub

    End Class

End Namespace
