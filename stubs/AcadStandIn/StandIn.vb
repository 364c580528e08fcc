' Plain stand-in for the AutoCAD host: the parts of the host program itself (command input, NETLOAD, drawing
' files). Not Autodesk's code.
Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices.Styles

Namespace StandIn

    ''' <summary>The host's command line: lines of input, one answer each, and the text it prints.</summary>
    Public NotInheritable Class HostIO
        Private Shared ReadOnly pLines As New Queue(Of String)
        Private Shared pClosed As Boolean
        ''' <summary>True in the host: a read waits for the next line. False (tests): no line left cancels.</summary>
        Public Shared Property Blocking As Boolean
        ''' <summary>Print each answer after its prompt (input from a file or pipe).</summary>
        Public Shared Property Echo As Boolean
        Public Shared Property Output As TextWriter = Console.Out
        Public Shared ReadOnly OpenWindows As New List(Of System.Windows.Forms.Form)

        Public Shared Sub Feed(ParamArray lines As String())
            SyncLock pLines
                For Each l As String In lines
                    pLines.Enqueue(l)
                Next
                Threading.Monitor.PulseAll(pLines)
            End SyncLock
        End Sub
        Public Shared Sub CloseInput()
            SyncLock pLines
                pClosed = True
                Threading.Monitor.PulseAll(pLines)
            End SyncLock
        End Sub
        ''' <summary>Drops the lines not yet read.</summary>
        Public Shared Sub Clear()
            SyncLock pLines
                pLines.Clear()
            End SyncLock
        End Sub
        ''' <summary>The next line, or Nothing at the end of input.</summary>
        Public Shared Function ReadLine() As String
            SyncLock pLines
                Do While pLines.Count = 0
                    If pClosed OrElse Not Blocking Then Return Nothing
                    Threading.Monitor.Wait(pLines)
                Loop
                Return pLines.Dequeue()
            End SyncLock
        End Function
        ''' <summary>Prints the message and reads one answer; an empty line or no input gives Nothing (cancel).</summary>
        Public Shared Function Prompt(message As String) As String
            Write(message)
            Dim answer As String = ReadLine()
            If Echo Then Output.WriteLine(If(answer, ""))
            If String.IsNullOrEmpty(answer) Then Return Nothing
            Return answer
        End Function
        Public Shared Sub Write(text As String)
            Output.Write(text)
            Output.Flush()
        End Sub
        Public Shared Sub WriteLine(text As String)
            Output.WriteLine(text)
            Output.Flush()
        End Sub
        ''' <summary>Feeds the lines of a reader (the console) from a background thread.</summary>
        Public Shared Sub StartReader(reader As TextReader)
            Dim t As New Threading.Thread(
                Sub()
                    Dim l As String = reader.ReadLine()
                    Do While l IsNot Nothing
                        Feed(l)
                        l = reader.ReadLine()
                    Loop
                    CloseInput()
                End Sub)
            t.IsBackground = True
            t.Start()
        End Sub
    End Class

    ''' <summary>What AutoCAD's NETLOAD does with a plug-in assembly, and running its commands by name.</summary>
    Public NotInheritable Class Host
        Private Shared ReadOnly pCommands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly pApps As New List(Of IExtensionApplication)

        ''' <summary>Runs Initialize of each IExtensionApplication class and registers each CommandMethod.</summary>
        Public Shared Sub Netload(plugin As Assembly)
            For Each t As Type In plugin.GetTypes()
                If GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso Not t.IsInterface Then
                    Dim app = CType(Activator.CreateInstance(t), IExtensionApplication)
                    pApps.Add(app)
                    app.Initialize()
                End If
                If GetType(System.Configuration.ApplicationSettingsBase).IsAssignableFrom(t) Then KeepSettingsOnSave(t)
                For Each m As MethodInfo In t.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance)
                    For Each a As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                        pCommands(a.GlobalName) = m
                    Next
                Next
            Next
        End Sub
        ''' <summary>
        ''' Under Mono, Save writes each setting still at its default value as an empty value, which the next load
        ''' reads back. Setting each value to itself before saving makes Save write it.
        ''' </summary>
        Private Shared Sub KeepSettingsOnSave(t As Type)
            Dim p As PropertyInfo = t.GetProperty("Default", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
            Dim settings = TryCast(p?.GetValue(Nothing), System.Configuration.ApplicationSettingsBase)
            If settings Is Nothing Then Return
            AddHandler settings.SettingsSaving,
                Sub(sender, e)
                    For Each v As System.Configuration.SettingsPropertyValue In settings.PropertyValues.Cast(Of System.Configuration.SettingsPropertyValue)().ToList()
                        settings(v.Name) = v.PropertyValue
                    Next
                End Sub
        End Sub
        Public Shared ReadOnly Property CommandNames As IEnumerable(Of String)
            Get
                Return pCommands.Keys
            End Get
        End Property
        ''' <summary>Runs the named command; False when no command has that name.</summary>
        Public Shared Function RunCommand(name As String) As Boolean
            Dim m As MethodInfo = Nothing
            If Not pCommands.TryGetValue(name.Trim(), m) Then Return False
            Dim target As Object = If(m.IsStatic, Nothing, Activator.CreateInstance(m.DeclaringType))
            Try
                m.Invoke(target, Nothing)
            Catch ex As TargetInvocationException
                Throw ex.InnerException
            End Try
            Return True
        End Function
        ''' <summary>Quitting: raises BeginQuit, then runs Terminate of each loaded application.</summary>
        Public Shared Sub Quit()
            Core.Application.RaiseBeginQuit()
            For Each app As IExtensionApplication In pApps
                app.Terminate()
            Next
            pApps.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' Reads a drawing of the stand-in's own plain-text format. One record a line, fields separated by "|"
    ''' (blanks around them are ignored); empty lines and lines starting with "#" are skipped:
    '''   layer | NAME | COLOR                     a layer with its colour index (1-255)
    '''   style | CLASS | NAME                     a Civil style of that class (TableStyle, AlignmentStyle, ...;
    '''                                            label and band style sets too, e.g. AlignmentLabelStyleSet)
    '''   description | TEXT                       the description of the style above
    '''   component | VIEW | COMPONENT | LAYER     the layer of a display component of the style above;
    '''                                            VIEW is Plan, Model, Section or Profile, COMPONENT a member
    '''                                            of the style's display-style enum (empty where it has none)
    '''   entry | KIND | STYLE | VALUE             an entry of the label or band style set above: for an
    '''                                            AlignmentLabelStyleSet KIND Major or Minor, a station label
    '''                                            style and its increment; for a Profile- or SectionViewBandStyleSet
    '''                                            the band style's class (ProfileDataBandStyle, SectionDataBandStyle,
    '''                                            ...), its name and the gap; for a SectionLabelStyleSet the label
    '''                                            style's class (MajorOffsetLabelStyle), its name and the increment
    '''   text | HEIGHT | CONTENTS                 a text component of the label style above: text height in drawing
    '''                                            units and contents (the rest of the line, "|" included)
    ''' </summary>
    Public NotInheritable Class DrawingFile
        Public Shared Function Read(fileName As String) As Document
            Dim fullName As String = Path.GetFullPath(fileName)
            Dim db As New Database() With {.Filename = fullName}
            Dim style As StyleBase = Nothing
            Dim lineNo As Integer = 0
            For Each raw As String In File.ReadAllLines(fullName)
                lineNo += 1
                Dim line As String = raw.Trim()
                If line = "" OrElse line.StartsWith("#") Then Continue For
                Dim f As String() = line.Split("|"c).Select(Function(s) s.Trim()).ToArray()
                Select Case f(0).ToLowerInvariant()
                    Case "layer"
                        db.Layers.Add(New LayerTableRecord() With {.Name = f(1), .ColorIndex = CShort(If(f.Length > 2, f(2), "7"))})
                    Case "style"
                        Dim t As Type = GetType(StyleBase).Assembly.GetType(GetType(StyleBase).Namespace & "." & f(1))
                        If t Is Nothing OrElse Not GetType(StyleBase).IsAssignableFrom(t) Then Throw New InvalidDataException(fileName & ":" & lineNo & ": no style class " & f(1))
                        style = CType(Activator.CreateInstance(t), StyleBase)
                        style.Name = f(2)
                        db.AddObject(style)
                    Case "description"
                        If style Is Nothing Then Throw New InvalidDataException(fileName & ":" & lineNo & ": description before any style")
                        style.Description = f(1)
                    Case "component"
                        If style Is Nothing Then Throw New InvalidDataException(fileName & ":" & lineNo & ": component before any style")
                        style.Component(f(1), f(2)).Layer = f(3)
                    Case "entry"
                        Dim entries = If(style Is Nothing, Nothing, CivilStyleArgs.EntriesOf(style))
                        If entries Is Nothing Then Throw New InvalidDataException(fileName & ":" & lineNo & ": entry without a label or band style set")
                        entries.Add(New StyleSetEntry With {.Kind = f(1), .StyleName = f(2), .Value = Double.Parse(f(3), Globalization.CultureInfo.InvariantCulture)})
                    Case "text"
                        Dim label = If(style Is Nothing, Nothing, TryCast(style.AcadObject, Autodesk.AECC.Interop.Land.IAeccLabelStyle))
                        If label Is Nothing Then Throw New InvalidDataException(fileName & ":" & lineNo & ": text without a label style")
                        Dim text As New Autodesk.AECC.Interop.Land.IAeccLabelStyleTextComponent()
                        text.pHeight.Value = Double.Parse(f(1), Globalization.CultureInfo.InvariantCulture)
                        text.pContents.Value = line.Split({"|"c}, 3)(2).Trim()
                        label.TextComponents.Items.Add(text)
                    Case Else
                        Throw New InvalidDataException(fileName & ":" & lineNo & ": unknown record " & f(0))
                End Select
            Next
            Return New Document(db, Path.GetFileName(fullName))
        End Function
    End Class

End Namespace
