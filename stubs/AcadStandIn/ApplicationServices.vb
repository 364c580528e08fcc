' Plain stand-in for the AutoCAD host (Autodesk.AutoCAD.ApplicationServices): not Autodesk's code. Documents
' are drawings read by StandIn.DrawingFile; the active one is what commands work on.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Autodesk.AutoCAD.ApplicationServices

    Public Class Document
        Implements IDisposable
        Private ReadOnly pDatabase As Database
        Private ReadOnly pEditor As Editor
        Private pDisposed As Boolean
        Public Property Name As String
        ''' <summary>
        ''' Settable here so Open can mark the document; in AutoCAD this property can only be read.
        ''' </summary>
        Public Property IsReadOnly As Boolean
        Public Sub New(db As Database, name As String)
            pDatabase = db
            Me.Name = name
            pEditor = New Editor(Me)
        End Sub
        Public ReadOnly Property Database As Database
            Get
                Return pDatabase
            End Get
        End Property
        Public ReadOnly Property Editor As Editor
            Get
                Return pEditor
            End Get
        End Property
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return pDatabase.TransactionManager
            End Get
        End Property
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return pDisposed
            End Get
        End Property
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function
        ''' <summary>The COM view of the document: the Civil document, made once.</summary>
        Friend ComDocument As Autodesk.AECC.Interop.UiLand.AeccDocument
        Public ReadOnly Property AcadDocument As Object
            Get
                If ComDocument Is Nothing Then ComDocument = New Autodesk.AECC.Interop.UiLand.AeccDocument With {.Doc = Me}
                Return ComDocument
            End Get
        End Property
        Friend ReadOnly SentCommands As New List(Of String)
        ''' <summary>
        ''' Queues a command string; the stand-in prints it ("[sent] ...", a carriage return shown as \n) and keeps it.
        ''' For a (handent "H") expression it also prints the object it selects ("[selects] ..."): its class, handle
        ''' and name, or that the drawing has no such object.
        ''' </summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            ' The activate, wrapUpInactiveDoc and echoCommand arguments are ignored and the
            ' command is never run, whereas AutoCAD runs a queued command once the host is idle.
            SentCommands.Add(command)
            StandIn.HostIO.WriteLine("[sent] " & command.Replace(vbCr, "\n"))
            Dim m = System.Text.RegularExpressions.Regex.Match(command, "\(handent\s+""([0-9A-Fa-f]+)""\)")
            If Not m.Success Then Return
            Dim id As ObjectId
            If Not pDatabase.TryGetObjectId(New Handle(Convert.ToInt64(m.Groups(1).Value, 16)), id) OrElse id.IsErased Then
                StandIn.HostIO.WriteLine("[selects] nothing: no object with handle " & m.Groups(1).Value.ToUpperInvariant())
                Return
            End If
            Dim com As Object = id.Obj.AcadObject
            Dim name = com.GetType().GetProperties().FirstOrDefault(Function(p) p.Name = "Name" AndAlso p.GetIndexParameters().Length = 0)
            StandIn.HostIO.WriteLine("[selects] " & id.ObjectClass.Name & " " & id.Handle.ToString() & If(name Is Nothing, "", " """ & CStr(name.GetValue(com)) & """"))
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            pDisposed = True
        End Sub
    End Class

    Public Class DocumentLock
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DocumentCollection
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Document)
        Private pActive As Document
        Public Property MdiActiveDocument As Document
            Get
                Return pActive
            End Get
            Set(value As Document)
                If value IsNot Nothing AndAlso Not Items.Contains(value) Then Items.Add(value)
                Dim old As Document = pActive
                pActive = value
                If old IsNot Nothing AndAlso old IsNot value AndAlso old.ComDocument IsNot Nothing Then old.ComDocument.RaiseDeactivate()
            End Set
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' <summary>Opens a drawing file of the stand-in's format (see StandIn.DrawingFile).</summary>
        Public Function Open(fileName As String, forReadOnly As Boolean) As Document
            Dim doc As Document = StandIn.DrawingFile.Read(fileName)
            doc.IsReadOnly = forReadOnly
            Items.Add(doc)
            Return doc
        End Function
        Friend Sub Close(doc As Document)
            Items.Remove(doc)
            If pActive Is doc Then pActive = Items.LastOrDefault()
            doc.Dispose()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToList().GetEnumerator()
        End Function
    End Class

    Namespace Core
        Public NotInheritable Class Application
            Private Shared ReadOnly pDocuments As New DocumentCollection()
            Private Shared ReadOnly pMainWindow As New Autodesk.AutoCAD.Windows.Window()
            Public Shared Event BeginQuit As EventHandler
            Public Shared ReadOnly Property DocumentManager As DocumentCollection
                Get
                    Return pDocuments
                End Get
            End Property
            Public Shared ReadOnly Property MainWindow As Autodesk.AutoCAD.Windows.Window
                Get
                    Return pMainWindow
                End Get
            End Property
            ''' <summary>Raised by the host when it starts quitting.</summary>
            Friend Shared Sub RaiseBeginQuit()
                RaiseEvent BeginQuit(Nothing, EventArgs.Empty)
            End Sub
        End Class
    End Namespace

    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return Core.Application.DocumentManager
            End Get
        End Property
        Public Shared ReadOnly Property MainWindow As Autodesk.AutoCAD.Windows.Window
            Get
                Return Core.Application.MainWindow
            End Get
        End Property
        ''' <summary>The host's COM application: one object that is also the Civil application.</summary>
        Friend Shared ReadOnly ComApplication As New Autodesk.AECC.Interop.UiLand.AeccApplication()
        Public Shared ReadOnly Property AcadApplication As Object
            Get
                Return ComApplication
            End Get
        End Property
        Public Shared ReadOnly Property Version As System.Version
            Get
                ' A fixed 24.0 in this stub, whereas AutoCAD reports the version of the running
                ' host.
                Return New System.Version(24, 0)
            End Get
        End Property
        ''' <summary>Shows the window and returns at once; the host's message loop keeps it usable.</summary>
        Public Shared Sub ShowModelessDialog(formToShow As System.Windows.Forms.Form)
            StandIn.HostIO.OpenWindows.Add(formToShow)
            AddHandler formToShow.FormClosed, Sub() StandIn.HostIO.OpenWindows.Remove(formToShow)
            formToShow.Show()
        End Sub
        Public Shared Function ShowModalDialog(formToShow As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Return formToShow.ShowDialog()
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Windows
    ''' <summary>The host's main window: a fixed screen rectangle.</summary>
    Public Class Window
        Public ReadOnly Property Bounds As New System.Drawing.Rectangle(0, 0, 1280, 800)
        Public ReadOnly Property Location As System.Drawing.Point
            Get
                Return Bounds.Location
            End Get
        End Property
        Public ReadOnly Property Size As System.Drawing.Size
            Get
                Return Bounds.Size
            End Get
        End Property
    End Class
End Namespace
