' Plain stand-in for the AutoCAD host program: opens a drawing of the stand-in's format, loads a plug-in as
' NETLOAD does and runs the commands typed at "Command:", one a line. Modeless windows stay usable meanwhile.
' Usage: mono AcadHost.exe <drawing file> <plug-in dll>
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports StandIn

Module Program

    Private pUi As Form

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: AcadHost.exe <drawing file> <plug-in dll>")
            Return 2
        End If
        Core.Application.DocumentManager.MdiActiveDocument = DrawingFile.Read(args(0))
        HostIO.Blocking = True
        HostIO.Echo = Console.IsInputRedirected
        HostIO.StartReader(Console.In)
        Host.Netload(Reflection.Assembly.LoadFrom(IO.Path.GetFullPath(args(1))))
        pUi = New Form()
        Dim h As IntPtr = pUi.Handle
        Dim loopThread As New Threading.Thread(AddressOf CommandLoop) With {.IsBackground = True}
        loopThread.Start()
        System.Windows.Forms.Application.Run()
        Return 0
    End Function

    ''' <summary>Reads commands; each runs on the window thread, as AutoCAD runs commands on its main thread.</summary>
    Private Sub CommandLoop()
        Do
            HostIO.Write("Command: ")
            Dim line As String = HostIO.ReadLine()
            If line Is Nothing Then
                If HostIO.Echo Then HostIO.WriteLine("")
                Do While OnUi(Function() HostIO.OpenWindows.Count) > 0
                    Threading.Thread.Sleep(200)
                Loop
                Exit Do
            End If
            If HostIO.Echo Then HostIO.WriteLine(line)
            If line.Trim() = "" Then Continue Do
            If line.Trim().Equals("QUIT", StringComparison.OrdinalIgnoreCase) Then Exit Do
            Dim known As Boolean = OnUi(
                Function()
                    Try
                        Return Host.RunCommand(line)
                    Catch ex As Exception
                        HostIO.WriteLine(ex.GetType().FullName & ": " & ex.Message)
                        Return True
                    End Try
                End Function)
            If Not known Then HostIO.WriteLine("Unknown command """ & line.Trim().ToUpper() & """.")
        Loop
        OnUi(Function()
                 Try
                     Host.Quit()
                 Catch ex As Exception
                     HostIO.WriteLine("Terminate: " & ex.GetType().FullName & ": " & ex.Message)
                 End Try
                 System.Windows.Forms.Application.ExitThread()
                 Return 0
             End Function)
    End Sub

    Private Function OnUi(Of T)(f As Func(Of T)) As T
        Return CType(pUi.Invoke(f), T)
    End Function

End Module
