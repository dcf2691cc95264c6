' Stand-in for the CAD host program itself (command line, plug-in loading, document handling, dialog
' driving); not the real product. CadHost.exe calls Host.Run.
'
' ==================================================================================================
' INPUT LANGUAGE (standard input, one line at a time)
'
'   mono CadHost.exe [drawing] [plugin.dll ...]
'     Opens the drawing (none or a missing file: a new untitled "Drawing1.dwg"), loads the managed
'     applications registered for autoload under
'     HKCU\Software\Bricsys\Bricscad\V21x64\en_US\Applications\* (LOADER, LOADCTRLS 2, MANAGED 1) and
'     each plug-in named on the command line (an assembly once, by its identity: the same assembly
'     from another folder is skipped), calls IExtensionApplication.Initialize and collects the
'     <CommandMethod> names. Then it reads standard input. The host reports _VERNUM 21.2.07, or the
'     value of the environment variable CADHOST_VERNUM when set.
'
'   Commands (any case; a leading "_" or "." is ignored; empty lines are skipped):
'     <NAME>            runs the plug-in command NAME
'     QSAVE             saves the drawing to its file (an untitled drawing asks "Save drawing as:")
'     SAVEAS [file]     saves under a new name (asks for it on the next line when not given);
'                       the document takes that name (DWGTITLED 1)
'     OPEN [file]       opens another drawing as a new, current document
'     CLOSE             closes the current document (without saving)
'     QUIT              ends the host (so does the end of input)
'   An unknown name prints: Unknown command "X".  An exception escaping a command is printed
'   ("Exception in command X: <type>: <message>") and the host goes on.
'
'   Prompt answers (each Editor.GetXxx prints its message on a line and takes the NEXT line):
'     point       x,y[,z]
'     distance    a number, two points "x1,y1 x2,y2", or one point (distance from the base point)
'     entity      a handle in hex, optionally followed by the picked point: "2A 10,5"
'                 (GetEntity: entities of model/paper space; a disallowed class prints the reject
'                 message and reads the next line. GetNestedEntity: also entities inside block
'                 definitions and attributes)
'     selection   handles separated by spaces or commas, or ALL (the SelectionFilter applies)
'     keyword     a keyword, case-insensitive, or a unique prefix; empty = Keywords.Default
'     string      the line as is
'     An empty line answers None (or the default where one exists); the end of input answers Cancel.
'     Any prompt also accepts its keywords.
'
'   Dialog lines (while a modal window is open: a form, a message box, a file or folder dialog).
'   They act on the topmost open window; <Name> is a control's Name or its text:
'     !click <Name or Text>          Button, CheckBox, RadioButton, ToolStrip/menu item; for a
'                                    message box its button text (OK, Yes, No, Cancel, ...)
'     !set <Name> <text>             TextBox / ComboBox text, NumericUpDown value (any control's Text)
'     !check <Name> 0|1              CheckBox / RadioButton / checkable menu item
'     !select <Name> <index|text>    ComboBox, ListBox, ListView item, DataGridView row, TreeView
'                                    node (by text), TabControl page
'     !tick <Name> <index|text> 0|1  CheckedListBox item, ListView item checkbox, DataGridView
'                                    checkbox cell (first checkbox column)
'     !cell <Grid> <row> <col> <text>  DataGridView cell value (col: index, Name or header text)
'     !file <path>                   answers the open/save/folder dialog with that path and OK
'     !dump                          prints the window's title and its controls (name, type, text,
'                                    checked state, items, grid rows), one per line, as "[dump] ..."
'     !shot <file.png>               saves a screenshot of the topmost window
'     !close                         closes the topmost window with DialogResult.Cancel
'   When a window opens the host prints "[dialog] <title>", for a message box
'   "[msgbox] <title>: <text>". A window stays open until a "!" line acts on it; at the end of input
'   open windows are closed (Cancel). Lines not starting with "!" while a window is open go to the
'   prompts its handlers issue (e.g. a Pick button that hides the form and calls GetEntity); such a
'   line with no prompt waiting is dropped with a note.
' ==================================================================================================

Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices

Namespace CadHostStandIn

    ''' <summary>Lines read from standard input; prompts and the command loop take them in order.</summary>
    Friend NotInheritable Class InputQueue
        Private ReadOnly Lines As New LinkedList(Of String)
        Private Ended As Boolean

        Friend Sub Add(line As String)
            SyncLock Lines
                Lines.AddLast(line)
                Monitor.PulseAll(Lines)
            End SyncLock
        End Sub

        Friend Sub EndInput()
            SyncLock Lines
                Ended = True
                Monitor.PulseAll(Lines)
            End SyncLock
        End Sub

        Friend Function TryPeek(ByRef line As String) As Boolean
            SyncLock Lines
                If Lines.Count = 0 Then Return False
                line = Lines.First.Value
                Return True
            End SyncLock
        End Function

        Friend Function TryTake(ByRef line As String) As Boolean
            SyncLock Lines
                If Lines.Count = 0 Then Return False
                line = Lines.First.Value
                Lines.RemoveFirst()
                Return True
            End SyncLock
        End Function

        ''' <summary>Blocks for the next line; Nothing at the end of input.</summary>
        Friend Function WaitTake() As String
            SyncLock Lines
                While Lines.Count = 0 AndAlso Not Ended
                    Monitor.Wait(Lines)
                End While
                If Lines.Count = 0 Then Return Nothing
                Dim line As String = Lines.First.Value
                Lines.RemoveFirst()
                Return line
            End SyncLock
        End Function

        Friend ReadOnly Property IsFinished As Boolean
            Get
                SyncLock Lines
                    Return Ended AndAlso Lines.Count = 0
                End SyncLock
            End Get
        End Property
    End Class

    ''' <summary>The host program: message loop, stdin reader, command dispatch, plug-ins.</summary>
    Public NotInheritable Class Host

        Friend Shared MainForm As Form
        Friend Shared ReadOnly Input As New InputQueue

        Private Shared ReadOnly OutLock As New Object
        Private Shared AtLineStart As Boolean = True

        Private Shared ReadOnly Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly CommandObjects As New Dictionary(Of Document, Dictionary(Of Type, Object))
        Private Shared ReadOnly Apps As New List(Of Teigha.Runtime.IExtensionApplication)
        Private Shared ReadOnly LoadedNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Private Shared PumpTimer As System.Windows.Forms.Timer
        Private Shared ReadOnly ActionBaselines As New Stack(Of List(Of Form))
        Private Shared Pending As Boolean
        Private Shared Quitting As Boolean

        Private Sub New()
        End Sub

        ''' <summary>Runs the host: Run({drawing, plugin.dll, ...}); returns the exit code.</summary>
        Public Shared Function Run(args As String()) As Integer
            Dim drawing As String = Nothing
            Dim plugins As New List(Of String)
            For Each a As String In args
                Dim ext As String = Path.GetExtension(a).ToLowerInvariant()
                If ext = ".dll" OrElse ext = ".exe" Then
                    plugins.Add(a)
                ElseIf drawing Is Nothing Then
                    drawing = a
                End If
            Next

            HostRegistry.IgnoreValueNameCase()
            System.Windows.Forms.Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf OnThreadException

            MainForm = New Form With {.Text = "BricsCAD", .ShowInTaskbar = False, .WindowState = FormWindowState.Minimized}
            Dim h As IntPtr = MainForm.Handle ' create the window without showing it

            Dim reader As New Thread(AddressOf ReadInput) With {.IsBackground = True, .Name = "stdin"}
            reader.Start()

            PumpTimer = New System.Windows.Forms.Timer With {.Interval = 20}
            AddHandler PumpTimer.Tick, AddressOf OnTick

            Pending = True
            MainForm.BeginInvoke(New MethodInvoker(Sub() RunAction(Sub() Startup(drawing, plugins))))
            PumpTimer.Start()
            System.Windows.Forms.Application.Run()
            Return 0
        End Function

        Private Shared Sub ReadInput()
            Try
                Do
                    Dim line As String = Console.In.ReadLine()
                    If line Is Nothing Then Exit Do
                    Input.Add(line.TrimEnd(ChrW(13)))
                Loop
            Catch ex As System.Exception
            End Try
            Input.EndInput()
        End Sub

        Private Shared Sub Startup(drawing As String, plugins As List(Of String))
            Dim docs As DocumentCollection = Bricscad.ApplicationServices.Application.DocumentManager
            Dim opened As Boolean = False
            If Not String.IsNullOrEmpty(drawing) AndAlso File.Exists(drawing) Then
                Try
                    docs.Open(drawing)
                    opened = True
                Catch ex As System.Exception
                    ReportException("opening " & drawing, ex)
                End Try
            End If
            If Not opened Then
                If Not String.IsNullOrEmpty(drawing) AndAlso Not File.Exists(drawing) Then Out("Drawing not found: " & drawing & "; starting a new drawing." & vbLf)
                docs.AddNew()
            End If
            For Each p As String In RegisteredPlugins()
                LoadPlugin(p)
            Next
            For Each p As String In plugins
                LoadPlugin(p)
            Next
        End Sub

        ' ------------------------------------------------------------------ plug-ins

        ''' <summary>LOADER paths registered for autoload (LOADCTRLS has 2, MANAGED 1).</summary>
        Private Shared Function RegisteredPlugins() As List(Of String)
            Dim list As New List(Of String)
            Dim root As String = HostApplicationServices.Current.UserRegistryProductRootKey & "\Applications"
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(root)
                If key Is Nothing Then Return list
                For Each subName As String In key.GetSubKeyNames()
                    Using app As Microsoft.Win32.RegistryKey = key.OpenSubKey(subName)
                        If app Is Nothing Then Continue For
                        Dim loader As Object = RegValue(app, "LOADER")
                        Dim ctrls As Object = RegValue(app, "LOADCTRLS")
                        Dim managed As Object = RegValue(app, "MANAGED")
                        If loader Is Nothing OrElse ctrls Is Nothing OrElse managed Is Nothing Then Continue For
                        Try
                            If (CInt(ctrls) And 2) <> 0 AndAlso CInt(managed) = 1 Then list.Add(CStr(loader))
                        Catch ex As System.Exception
                        End Try
                    End Using
                Next
            End Using
            Return list
        End Function

        Private Shared Function RegValue(key As Microsoft.Win32.RegistryKey, name As String) As Object
            For Each n As String In key.GetValueNames()
                If String.Equals(n, name, StringComparison.OrdinalIgnoreCase) Then Return key.GetValue(n)
            Next
            Return Nothing
        End Function

        ''' <summary>Loads a managed plug-in once, registers its commands and initializes its applications.</summary>
        Friend Shared Sub LoadPlugin(fileName As String)
            Dim full As String
            Try
                full = Path.GetFullPath(fileName)
            Catch ex As System.Exception
                full = fileName
            End Try
            If Not File.Exists(full) Then
                Out("Cannot load " & full & ": file not found." & vbLf)
                Return
            End If
            Dim asm As Assembly
            Try
                ' Once per assembly identity: the same plug-in from another folder is not loaded again.
                If Not LoadedNames.Add(AssemblyName.GetAssemblyName(full).FullName) Then Return
                asm = Assembly.LoadFrom(full)
            Catch ex As System.Exception
                Out("Cannot load " & full & ": " & ex.GetType().FullName & ": " & ex.Message & vbLf)
                Return
            End Try
            Dim types As Type()
            Try
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = Array.FindAll(ex.Types, Function(t) t IsNot Nothing)
                For Each le As System.Exception In ex.LoaderExceptions
                    If le IsNot Nothing Then Console.Error.WriteLine("Loader: " & le.Message)
                Next
            End Try
            Dim newApps As New List(Of Teigha.Runtime.IExtensionApplication)
            For Each t As Type In types
                If t.IsClass AndAlso Not t.IsAbstract AndAlso GetType(Teigha.Runtime.IExtensionApplication).IsAssignableFrom(t) Then
                    Try
                        newApps.Add(CType(Activator.CreateInstance(t), Teigha.Runtime.IExtensionApplication))
                    Catch ex As System.Exception
                        ReportException("creating " & t.FullName, ex)
                    End Try
                End If
                Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.DeclaredOnly
                For Each m As MethodInfo In t.GetMethods(flags)
                    Dim attrs As Object()
                    Try
                        attrs = m.GetCustomAttributes(GetType(Teigha.Runtime.CommandMethodAttribute), False)
                    Catch ex As System.Exception
                        Continue For
                    End Try
                    For Each a As Teigha.Runtime.CommandMethodAttribute In attrs
                        If Commands.ContainsKey(a.GlobalName) Then
                            Out("Command " & a.GlobalName & " already defined; " & t.FullName & "." & m.Name & " ignored." & vbLf)
                        Else
                            Commands.Add(a.GlobalName, m)
                        End If
                    Next
                Next
            Next
            For Each app As Teigha.Runtime.IExtensionApplication In newApps
                Apps.Add(app)
                Try
                    app.Initialize()
                Catch ex As System.Exception
                    ReportException("Initialize of " & app.GetType().FullName, ex)
                End Try
            Next
        End Sub

        ' ------------------------------------------------------------------ message loop

        ''' <summary>Runs queued work on the UI thread: commands when idle, "!" lines when a dialog waits.</summary>
        Private Shared Sub OnTick(sender As Object, e As EventArgs)
            If Pending OrElse Quitting Then Return
            ' A user acts once the window is idle, not while one of its handlers runs DoEvents.
            If InDoEvents() Then Return
            HostDialogs.DetectWindows()
            Dim line As String = Nothing
            If ActionBaselines.Count > 0 Then
                ' Something runs; act only when a window opened since the innermost action began.
                Dim before As List(Of Form) = ActionBaselines.Peek()
                If Not HostDialogs.OpenWindows().Exists(Function(w) Not before.Contains(w)) Then Return
                If Input.TryPeek(line) Then
                    Input.TryTake(line)
                    If line.StartsWith("!") Then
                        Dispatch(Sub() HostDialogs.Execute(line))
                    Else
                        Out("[dialog] line ignored while a window is open: " & line & vbLf)
                    End If
                ElseIf Input.IsFinished Then
                    Dispatch(Sub() HostDialogs.CloseTopmost("end of input"))
                End If
                Return
            End If
            If Input.TryTake(line) Then
                If line.StartsWith("!") Then
                    If HostDialogs.OpenWindows().Count > 0 Then
                        Dispatch(Sub() HostDialogs.Execute(line))
                    Else
                        Out("[dialog] no window open: " & line & vbLf)
                    End If
                Else
                    Dispatch(Sub() RunCommandLine(line))
                End If
            ElseIf Input.IsFinished Then
                Quit()
            End If
        End Sub

        Private Shared Function InDoEvents() As Boolean
            For Each f As System.Diagnostics.StackFrame In New System.Diagnostics.StackTrace(False).GetFrames()
                Dim m As MethodBase = f.GetMethod()
                If m IsNot Nothing AndAlso m.Name = "DoEvents" AndAlso m.DeclaringType Is GetType(System.Windows.Forms.Application) Then Return True
            Next
            Return False
        End Function

        ''' <summary>Runs an action through the message queue (so the timer is free to tick in nested loops).</summary>
        Private Shared Sub Dispatch(action As Action)
            Pending = True
            MainForm.BeginInvoke(New MethodInvoker(Sub() RunAction(action)))
        End Sub

        Private Shared Sub RunAction(action As Action)
            Pending = False
            ActionBaselines.Push(HostDialogs.OpenWindows())
            Try
                action()
            Catch ex As System.Exception
                ReportException("", ex)
            Finally
                ActionBaselines.Pop()
                HostRegistry.Flush()
            End Try
        End Sub

        Private Shared Sub OnThreadException(sender As Object, e As ThreadExceptionEventArgs)
            ReportException("", e.Exception)
        End Sub

        Friend Shared Sub ReportException(context As String, ex As System.Exception)
            While (TypeOf ex Is TargetInvocationException) AndAlso ex.InnerException IsNot Nothing
                ex = ex.InnerException
            End While
            Dim where As String = If(String.IsNullOrEmpty(context), "Exception", "Exception in " & context)
            Out(where & ": " & ex.GetType().FullName & ": " & ex.Message & vbLf)
            Console.Error.WriteLine(ex.ToString())
        End Sub

        Private Shared Sub Quit()
            If Quitting Then Return
            Quitting = True
            PumpTimer.Stop()
            For Each app As Teigha.Runtime.IExtensionApplication In Apps
                Try
                    app.Terminate()
                Catch ex As System.Exception
                    ReportException("Terminate of " & app.GetType().FullName, ex)
                End Try
            Next
            Console.Out.Flush()
            System.Windows.Forms.Application.ExitThread()
        End Sub

        ' ------------------------------------------------------------------ commands

        Private Shared Sub RunCommandLine(line As String)
            Dim text As String = line.Trim()
            If text.Length = 0 Then Return
            Dim name As String = text
            Dim arg As String = ""
            Dim sp As Integer = text.IndexOfAny(New Char() {" "c, ChrW(9)})
            If sp > 0 Then
                name = text.Substring(0, sp)
                arg = text.Substring(sp + 1).Trim()
            End If
            name = name.TrimStart("_"c, "."c, "'"c)
            Out(If(AtLineStart, "", vbLf) & "Command: " & text & vbLf)
            Try
                Select Case name.ToUpperInvariant()
                    Case "QUIT", "EXIT"
                        Quit()
                    Case "QSAVE", "SAVE"
                        Dim doc As Document = ActiveDocument()
                        If doc.Titled Then
                            SaveDocument(doc, doc.Name)
                        Else
                            Dim target As String = If(arg.Length > 0, arg, ReadAnswer("Save drawing as:"))
                            If String.IsNullOrEmpty(target) Then Return
                            SaveDocument(doc, target)
                        End If
                    Case "SAVEAS"
                        Dim target As String = If(arg.Length > 0, arg, ReadAnswer("Save drawing as:"))
                        If String.IsNullOrEmpty(target) Then Return
                        SaveDocument(ActiveDocument(), target)
                    Case "OPEN"
                        Dim target As String = If(arg.Length > 0, arg, ReadAnswer("Open drawing:"))
                        If String.IsNullOrEmpty(target) Then Return
                        Bricscad.ApplicationServices.Application.DocumentManager.Open(target)
                    Case "CLOSE"
                        Dim doc As Document = ActiveDocument()
                        Bricscad.ApplicationServices.Application.DocumentManager.CloseDocument(doc)
                    Case Else
                        Dim m As MethodInfo = Nothing
                        If Not Commands.TryGetValue(name, m) Then
                            Out("Unknown command """ & name.ToUpperInvariant() & """." & vbLf)
                            Return
                        End If
                        Dim target As Object = Nothing
                        If Not m.IsStatic Then target = CommandObject(m.DeclaringType)
                        m.Invoke(target, Nothing)
                End Select
            Catch ex As System.Exception
                ReportException("command " & name.ToUpperInvariant(), ex)
            End Try
        End Sub

        Private Shared Function ActiveDocument() As Document
            Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Throw New InvalidOperationException("No drawing is open.")
            Return doc
        End Function

        ''' <summary>One instance of a command class per document, like the host.</summary>
        Private Shared Function CommandObject(t As Type) As Object
            Dim doc As Document = ActiveDocument()
            Dim map As Dictionary(Of Type, Object) = Nothing
            If Not CommandObjects.TryGetValue(doc, map) Then
                map = New Dictionary(Of Type, Object)
                CommandObjects.Add(doc, map)
            End If
            Dim obj As Object = Nothing
            If Not map.TryGetValue(t, obj) Then
                obj = Activator.CreateInstance(t, True)
                map.Add(t, obj)
            End If
            Return obj
        End Function

        Friend Shared Sub ForgetDocument(doc As Document)
            CommandObjects.Remove(doc)
        End Sub

        ''' <summary>Saves the document's drawing under a path; the document takes that name.</summary>
        Friend Shared Sub SaveDocument(doc As Document, fileName As String)
            Dim full As String = Path.GetFullPath(fileName)
            If Path.GetExtension(full).Length = 0 Then full &= ".dwg"
            If doc.IsReadOnly AndAlso String.Equals(full, doc.Name, StringComparison.OrdinalIgnoreCase) Then
                Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.FileAccessErr, "Drawing is read-only: " & full)
            End If
            doc.Database.SaveAs(full, DwgVersion.Current)
            doc.Rename(full)
            Out("Saved " & full & vbLf)
        End Sub

        ' ------------------------------------------------------------------ output, prompts, dialogs

        ''' <summary>Writes command-line text: CR and CRLF become line breaks; a leading break at a line start is dropped.</summary>
        Friend Shared Sub Out(text As String)
            If String.IsNullOrEmpty(text) Then Return
            text = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
            SyncLock OutLock
                If AtLineStart AndAlso text.StartsWith(vbLf) Then text = text.Substring(1)
                If text.Length = 0 Then Return
                Console.Out.Write(text)
                Console.Out.Flush()
                AtLineStart = text.EndsWith(vbLf)
            End SyncLock
        End Sub

        ''' <summary>Prints a prompt on its own line and returns the next input line (Nothing at end of input).</summary>
        Friend Shared Function ReadAnswer(prompt As String) As String
            Dim msg As String = If(prompt, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Trim(ChrW(10))
            SyncLock OutLock
                If Not AtLineStart Then Console.Out.Write(vbLf)
                AtLineStart = True
            End SyncLock
            Out(msg & vbLf)
            Do
                If MainForm IsNot Nothing AndAlso Not MainForm.InvokeRequired Then HostDialogs.DetectWindows()
                Dim line As String = Input.WaitTake()
                If line Is Nothing Then Return Nothing
                If line.StartsWith("!") Then
                    If HostDialogs.OpenWindows().Count > 0 Then
                        Try
                            HostDialogs.Execute(line)
                        Catch ex As System.Exception
                            ReportException("", ex)
                        End Try
                    Else
                        Out("[dialog] no window open: " & line & vbLf)
                    End If
                    Continue Do
                End If
                Return line
            Loop
        End Function

        ''' <summary>Shows a form modally on the UI thread.</summary>
        Friend Shared Function ShowModal(owner As IWin32Window, form As Form) As DialogResult
            If MainForm IsNot Nothing AndAlso MainForm.InvokeRequired Then
                Return CType(MainForm.Invoke(New Func(Of DialogResult)(Function() ShowModal(owner, form))), DialogResult)
            End If
            If owner Is Nothing Then Return form.ShowDialog()
            Return form.ShowDialog(owner)
        End Function

        ''' <summary>Main window caption "BricsCAD - [drawing]".</summary>
        Friend Shared Sub UpdateCaption()
            If MainForm Is Nothing Then Return
            Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim caption As String = "BricsCAD"
            If doc IsNot Nothing Then caption &= " - [" & Path.GetFileName(doc.Name) & "]"
            If MainForm.InvokeRequired Then
                MainForm.BeginInvoke(New MethodInvoker(Sub() MainForm.Text = caption))
            Else
                MainForm.Text = caption
            End If
        End Sub

    End Class

End Namespace
