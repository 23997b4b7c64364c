' Stand-in for the AutoCAD API (not AutoCAD): the host engine of acad.exe (input queue, command table, command runs).
Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Namespace AcadStandIn
    ''' <summary>
    ''' Input: text sent by SendStringToExecute / acedPostCommand / ads_queueexpr is read first, then answers queued by
    ''' QueueInput, then stdin lines (when the host reads stdin). A token containing Chr(3) cancels the pending prompt.
    ''' </summary>
    Public NotInheritable Class Host
        Private Sub New()
        End Sub
        Private Class CommandEntry
            Public Name As String, Method As MethodInfo, Builtin As Action(Of Document), Source As String
        End Class
        Private Shared ReadOnly Sent As New List(Of String), Typed As New List(Of String), Posted As New List(Of String)
        Private Shared ReadOnly Commands As New Dictionary(Of String, CommandEntry)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly Instances As New Dictionary(Of Object, Dictionary(Of Type, Object))
        Private Shared ReadOnly NoDocument As New Object
        Private Shared Stdin As BlockingCollection(Of String)
        Private Shared Running As Integer
        ''' <summary>Global name of the command running now, Nothing at the command line.</summary>
        Public Shared ReadOnly Property ActiveCommand As String
        Public Shared Property Quit As Boolean

        Shared Sub New()
            AddHandler ExtensionLoader.AssemblyLoaded, AddressOf RegisterCommands
            Builtins.Register()
            Try
                standin_set_queue(QueueCallback)
            Catch ex As System.Exception
            End Try
        End Sub

        ' ---- native command queue (libaccore.so calls back with the text of acedPostCommand / ads_queueexpr) ----
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
        Private Delegate Sub QueueText(<MarshalAs(UnmanagedType.LPStr)> text As String)
        Private Shared ReadOnly QueueCallback As QueueText = AddressOf SendText
        <DllImport("accore.dll", CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Sub standin_set_queue(cb As QueueText)
        End Sub

        ' ---- input ----
        ''' <summary>Queues prompt answers or commands (one per line), read after sent text and before stdin.</summary>
        Public Shared Sub QueueInput(text As String)
            SyncLock Sent
                Typed.AddRange(text.Replace(vbCrLf, vbLf).Split({vbLf(0), vbCr(0)}))
            End SyncLock
        End Sub
        ' True while CommandWillStart is raised: text sent then (a cancel) goes ahead of the answers typed after the
        ' command name and reaches the starting command's first prompt.
        Private Shared Starting As Boolean
        ''' <summary>Text as AutoCAD takes it from a script: Enter, Return and space end a token; a (lisp) form is one token.</summary>
        Public Shared Sub SendText(text As String)
            Dim tokens = Tokenize(text)
            SyncLock Sent
                If Starting Then Sent.InsertRange(0, tokens) Else If Running > 0 Then Posted.AddRange(tokens) Else Sent.AddRange(tokens)
            End SyncLock
        End Sub
        Friend Shared Function Tokenize(text As String) As List(Of String)
            Dim tokens As New List(Of String), cur As New Text.StringBuilder, depth = 0, inQuote = False
            For Each c In text
                If depth > 0 Then
                    cur.Append(c)
                    If c = """"c Then inQuote = Not inQuote
                    If Not inQuote AndAlso c = "("c Then depth += 1
                    If Not inQuote AndAlso c = ")"c Then depth -= 1 : If depth = 0 Then tokens.Add(cur.ToString()) : cur.Clear()
                ElseIf c = "("c AndAlso cur.Length = 0 Then
                    depth = 1 : cur.Append(c)
                ElseIf c = ChrW(3) Then
                    If cur.Length > 0 Then tokens.Add(cur.ToString()) : cur.Clear()
                    tokens.Add(ChrW(3))
                ElseIf c = vbCr(0) OrElse c = vbLf(0) OrElse c = " "c Then
                    tokens.Add(cur.ToString()) : cur.Clear()
                Else
                    cur.Append(c)
                End If
            Next
            If cur.Length > 0 Then tokens.Add(cur.ToString())
            Return tokens
        End Function
        ''' <summary>Puts tokens in front of all other input (lisp (command ...) arguments, COM SendCommand).</summary>
        Friend Shared Sub PushFront(tokens As IEnumerable(Of String))
            SyncLock Sent
                Sent.InsertRange(0, tokens)
            End SyncLock
        End Sub
        ''' <summary>Runs script text at once (COM SendCommand): its first token as a command, the rest as its answers.</summary>
        Friend Shared Sub RunNow(text As String)
            Dim tokens = Tokenize(text)
            If tokens.Count = 0 Then Return
            PushFront(tokens.Skip(1))
            Execute(tokens(0))
        End Sub
        Private Shared Function TakeQueued(ByRef token As String) As Boolean
            SyncLock Sent
                For Each l In {Sent, Typed}
                    If l.Count > 0 Then token = l(0) : l.RemoveAt(0) : Return True
                Next
            End SyncLock
            Return False
        End Function
        ''' <summary>Next token; waits for stdin while pumping WinForms messages (and raising Idle at the command line). Nothing at the end.</summary>
        Private Shared Function NextToken(atCommandLine As Boolean, ByRef fromQueue As Boolean) As String
            Dim token As String = Nothing
            Do
                If TakeQueued(token) Then fromQueue = True : Return token
                If Stdin Is Nothing OrElse Quit Then Return Nothing
                If Stdin.TryTake(token, 15) Then fromQueue = False : Return token.TrimEnd(vbCr(0))
                If Stdin.IsCompleted Then Return Nothing
                System.Windows.Forms.Application.DoEvents()
                If atCommandLine Then Autodesk.AutoCAD.ApplicationServices.Core.Application.RaiseIdle()
            Loop
        End Function
        ''' <summary>Writes the prompt and takes the answer. False when cancelled (Chr(3)) or when no input is left.</summary>
        Public Shared Function ReadAnswer(prompt As String, ByRef answer As String) As Boolean
            Console.Write(If(prompt, ""))
            Dim fromQueue As Boolean
            answer = NextToken(False, fromQueue)
            If answer Is Nothing OrElse answer.Contains(ChrW(3)) Then
                Console.WriteLine("*Cancel*")
                Return False
            End If
            If fromQueue OrElse Console.IsInputRedirected Then Console.WriteLine(answer)
            Return True
        End Function

        ' ---- commands ----
        Private Shared Function Normalize(name As String) As String
            Return name.Trim().TrimStart("_"c, "-"c, "."c, "'"c).ToUpperInvariant()
        End Function
        Friend Shared Sub AddBuiltin(name As String, run As Action(Of Document))
            Commands(name) = New CommandEntry With {.Name = name, .Builtin = run, .Source = "host"}
        End Sub
        ''' <summary>Registers the [CommandMethod]s of a loaded assembly; a later assembly takes over a name (said on stdout).</summary>
        Private Shared Sub RegisterCommands(asm As Assembly)
            Dim src = asm.GetName().Name
            For Each t In ExtensionLoader.LoadableTypes(asm)
                Dim methods As MethodInfo()
                Try
                    methods = t.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                Catch ex As System.Exception
                    Continue For
                End Try
                For Each m In methods
                    For Each a As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                        Dim name = Normalize(a.GlobalName)
                        Dim old As CommandEntry = Nothing
                        If Commands.TryGetValue(name, old) AndAlso old.Source <> src Then Console.WriteLine("Command " & name & " of " & old.Source & " is replaced by " & src & " (loaded later).")
                        Commands(name) = New CommandEntry With {.Name = name, .Method = m, .Source = src}
                    Next
                Next
            Next
        End Sub
        ''' <summary>Loads an add-in as NETLOAD does: registers its commands, then calls IExtensionApplication.Initialize.</summary>
        Public Shared Sub LoadAssembly(path As String)
            Try
                ExtensionLoader.Load(path)
            Catch ex As System.Exception
                Console.WriteLine("; error loading " & path & ": " & If(ex.InnerException, ex).Message)
            End Try
        End Sub
        Public Shared Function IsCommand(name As String) As Boolean
            Return Commands.ContainsKey(Normalize(name))
        End Function

        ''' <summary>Runs a command as typed at the command line: CommandWillStart, the command, CommandEnded (CommandCancelled when it throws).</summary>
        Public Shared Function RunCommand(name As String) As Boolean
            Dim entry As CommandEntry = Nothing
            If Not Commands.TryGetValue(Normalize(name), entry) Then
                Console.WriteLine("Unknown command """ & name.Trim().ToUpperInvariant() & """.  Type HELP for the commands.")
                Return False
            End If
            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim failed = False
            Running += 1 : _ActiveCommand = entry.Name
            If doc IsNot Nothing Then
                doc.SetCommand(entry.Name)
                Starting = True
                Try : doc.RaiseCommandWillStart(entry.Name) : Finally : Starting = False : End Try
            End If
            Try
                If entry.Builtin IsNot Nothing Then
                    entry.Builtin(doc)
                ElseIf entry.Method.IsStatic Then
                    entry.Method.Invoke(Nothing, Nothing)
                Else
                    entry.Method.Invoke(InstanceFor(doc, entry.Method.DeclaringType), Nothing)
                End If
            Catch ex As System.Exception
                failed = True
                Dim inner = If(TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException, ex)
                Console.WriteLine("; error: " & inner.GetType().Name & ": " & inner.Message)
            Finally
                Running -= 1 : _ActiveCommand = Nothing
                If doc IsNot Nothing Then doc.SetCommand("") : doc.RaiseCommandEnded(entry.Name, If(failed, 1, 0))
                SyncLock Sent
                    If Running = 0 Then Sent.InsertRange(0, Posted) : Posted.Clear()
                End SyncLock
            End Try
            Return Not failed
        End Function
        ''' <summary>Instance command methods run on one object of their class per document.</summary>
        Private Shared Function InstanceFor(doc As Document, t As Type) As Object
            Dim key = If(CObj(doc), NoDocument)
            If Not Instances.ContainsKey(key) Then Instances(key) = New Dictionary(Of Type, Object)
            If Not Instances(key).ContainsKey(t) Then Instances(key)(t) = Activator.CreateInstance(t)
            Return Instances(key)(t)
        End Function
        Friend Shared Iterator Function CommandNames() As IEnumerable(Of String)
            For Each k In Commands.Keys.OrderBy(Function(x) x)
                Yield k & "  (" & Commands(k).Source & ")"
            Next
        End Function

        ''' <summary>Runs one token at the command line: a command, a (lisp) form, or nothing for Chr(3)/empty.</summary>
        Public Shared Sub Execute(token As String)
            Dim t = token.Trim()
            If t = "" OrElse t.Contains(ChrW(3)) Then Return
            Dim sp = t.IndexOf(" "c)
            If sp > 0 AndAlso Not t.StartsWith("(") AndAlso Not IsCommand(t) Then
                ' typed "CMD answer ...": the space ends the command name as Enter does
                PushFront(Tokenize(t.Substring(sp + 1)))
                t = t.Substring(0, sp)
            End If
            If Not t.StartsWith("(") Then RunCommand(t) : Return
            For Each form In Tokenize(t).Where(Function(x) x.StartsWith("("))
                Lisp.Eval(form)
            Next
        End Sub

        ''' <summary>The command loop over queued input only (sent text, then QueueInput answers) until none is left; no stdin.</summary>
        Public Shared Sub RunQueued()
            Dim token As String = Nothing
            Do While Not Quit AndAlso TakeQueued(token)
                Execute(token)
            Loop
        End Sub

        ''' <summary>The host loop: reads stdin on a background thread and runs each line on this (UI) thread.</summary>
        Public Shared Sub Run()
            Stdin = New BlockingCollection(Of String)
            Dim reader As New Threading.Thread(Sub()
                                                   Do
                                                       Dim l = Console.ReadLine()
                                                       If l Is Nothing Then Exit Do
                                                       Stdin.Add(l)
                                                   Loop
                                                   Stdin.CompleteAdding()
                                               End Sub) With {.IsBackground = True}
            reader.Start()
            Do Until Quit
                Console.Write(vbLf & "Command: ")
                Dim fromQueue As Boolean
                Dim token = NextToken(True, fromQueue)
                If token Is Nothing Then Exit Do
                If fromQueue OrElse Console.IsInputRedirected Then Console.WriteLine(token)
                Execute(token)
            Loop
            Console.WriteLine()
        End Sub

        ''' <summary>A file as given, or (for a bare name) the first match below the program folder.</summary>
        Public Shared Function FindFile(name As String) As String
            If String.IsNullOrWhiteSpace(name) Then Return Nothing
            If IO.File.Exists(name) Then Return name
            If IO.Path.IsPathRooted(name) Then Return Nothing
            Dim baseDir = AppDomain.CurrentDomain.BaseDirectory
            Return IO.Directory.EnumerateFiles(baseDir, IO.Path.GetFileName(name), IO.SearchOption.AllDirectories).FirstOrDefault()
        End Function
    End Class
End Namespace
