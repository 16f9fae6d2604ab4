' Turns user-defined events into Windows Workflow Foundation workflows, compiles them into an
' assembly on demand, and runs lists of them one event after another. Each event keeps XOML markup
' plus a CodeDOM code-beside class. CompileAll writes both, with any rules, to a temporary folder,
' compiles them together with the globals code, and caches the resulting types on the events.
' RunEventList queues a list, and a background pump starts the first event of every unstarted
' list. The runtime's completion handler then starts the next event or, after the last one, sends
' the list's DoneCallback. The queue EventsList is shared by callers, the pump and the runtime
' handlers, so each access to it is taken under Monitor on that list.
Imports System.Workflow.ComponentModel
Imports System.Workflow.Runtime
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Serialization
Imports System.ComponentModel
Imports System.CodeDom
Imports System.Text
Imports System.Xml
Imports System.Workflow.Activities
Imports System.IO
Imports System.Threading
Imports WelraTix

''' <summary>
''' Single engine instance shared through Create; constructing it starts the queue pump thread at
''' once.
''' </summary>
Public Class WFEngine
    Implements WelraTix.IWFEngine

    ''' <summary>
    ''' Runs EventsPump_DoWork on a background thread for the lifetime of the object; that loop
    ''' never returns.
    ''' </summary>
    Private WithEvents EventsPump As New BackgroundWorker
    ''' <summary>
    ''' Auto-reset, so several Set calls made before the pump wakes collapse into one wake-up; the
    ''' pump therefore drains every startable item each time it wakes.
    ''' </summary>
    Private EventsPump_Signal As New AutoResetEvent(False)
    ''' <summary>
    ''' Instance cached by Create; later calls return it instead of constructing a second engine
    ''' with a second pump.
    ''' </summary>
    Private Shared m_WFEngine As WFEngine
    ''' <summary>
    ''' Queue of waiting and running event lists in arrival order. An item stays here until its last
    ''' event finishes or its workflow is terminated or faults. Its position decides which unstarted
    ''' list the pump starts first.
    ''' </summary>
    Private EventsList As New List(Of ListItem)

    ''' <summary>
    ''' One queued RunEventList call and its progress through the list.
    ''' </summary>
    Private Class ListItem
        Public EventList As WFEvent_List
        ''' <summary>
        ''' Nothing while the list waits for the pump; afterwards it holds the event whose workflow
        ''' is running, which the completion handler uses to find the next event.
        ''' </summary>
        Public CurrEvent As WFEvent
        ''' <summary>
        ''' Workflow started for CurrEvent; the runtime handlers match their event arguments against
        ''' it.
        ''' </summary>
        Public Instance As WorkflowInstance
        Public DoneCallback As System.Threading.SendOrPostCallback
        Public EventContext As WFEventContext
        ''' <summary>
        ''' Context captured on the thread that called RunEventList, so Send runs DoneCallback
        ''' there. A plain SynchronizationContext is used when none exists, and it runs the callback
        ''' on whichever thread finishes the list.
        ''' </summary>
        Public DoneCallback_SyncCtx As System.Threading.SynchronizationContext
    End Class

    Public Sub New()
        EventsPump.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Lazy factory; the first call constructs the engine and starts its pump, and later calls
    ''' return the same object.
    ''' </summary>
    Public Shared Function Create() As IWFEngine
        If m_WFEngine Is Nothing Then m_WFEngine = New WFEngine
        Return m_WFEngine
    End Function


    Public Sub InitNewEvent(ByVal Evnt As WFEvent) Implements IWFEngine.InitNewEvent
        'Create empty workflow
        Dim wf As New WorkflowBase
        wf.Name = "Workflow"
        ' Setting x:Class makes the markup compile into the class named TypeFullName. The workflow
        ' compiler merges it with the partial code-beside class declared below only when both name
        ' the same class.
        wf.SetValue(WorkflowMarkupSerializer.XClassProperty, Evnt.TypeFullName)

        ' Serialize the new workflow
        '   and put it as Workflow.Data string of new workflow
        Dim sb As New StringBuilder
        ' The markup is serialized into the StringBuilder, whose text becomes the event's XOML.
        Using xml As XmlWriter = XmlWriter.Create(New StringWriter(sb))
            Dim serializer As New WorkflowMarkupSerializer
            serializer.Serialize(xml, wf)
            xml.Close()
        End Using
        Evnt.WorkflowXoml = sb.ToString

        'Create code beside CompileUnit
        Evnt.CodeBesideUnit = New System.CodeDom.CodeCompileUnit()
        Evnt.CodeBesideUnit.ReferencedAssemblies.Add("System.Workflow.Activities")
        ' Code-beside namespace; the partial class declared in it derives from WorkflowBase, so
        ' the compiled event exposes Engine, ActiveTrain and the other properties that RunEvent
        ' fills.
        Dim ns As New System.CodeDom.CodeNamespace("VelvatorEvents")
        ns.Imports.Add(New CodeNamespaceImport("System"))
        ns.Imports.Add(New CodeNamespaceImport("System.ComponentModel"))
        ns.Imports.Add(New CodeNamespaceImport("System.ComponentModel.Design"))
        ns.Imports.Add(New CodeNamespaceImport("System.Workflow.ComponentModel.Design"))
        ns.Imports.Add(New CodeNamespaceImport("System.Workflow.ComponentModel"))
        ns.Imports.Add(New CodeNamespaceImport("System.Workflow.ComponentModel.Serialization"))
        ns.Imports.Add(New CodeNamespaceImport("System.Workflow.ComponentModel.Compiler"))
        ns.Imports.Add(New CodeNamespaceImport("System.Drawing"))
        ns.Imports.Add(New CodeNamespaceImport("System.Collections"))
        ns.Imports.Add(New CodeNamespaceImport("System.Workflow.Activities"))
        ns.Imports.Add(New CodeNamespaceImport("System.Workflow.ComponentModel"))
        ns.Imports.Add(New CodeNamespaceImport("System.Workflow.Runtime"))
        Dim cls As New System.CodeDom.CodeTypeDeclaration(Evnt.Name)
        ' The base type is given as a string and resolved at compile time against this assembly,
        ' which CompileAll adds as a reference.
        cls.BaseTypes.Add("BrilaVia.WorkflowBase")
        cls.IsPartial = True
        cls.Attributes = MemberAttributes.Public
        ns.Types.Add(cls)
        Evnt.CodeBesideUnit.Namespaces.Add(ns)

        ' Applies the versioned upgrades at once, so a new event already carries the Globals
        ' property and a VERSION=1 marker.
        UpgradeEvent(Evnt)
    End Sub

    ''' <summary>
    ''' Keeps the code-beside class current by a version number stored as its first comment. Each
    ''' upgrade step runs only when the stored version is below it, so repeated calls, including the
    ''' one made by every CompileAll, add nothing twice. The unit needs at least one namespace
    ''' holding at least one type.
    ''' </summary>
    Public Sub UpgradeEvent(ByVal ev As WFEvent) Implements IWFEngine.UpgradeEvent
        Dim cls As System.CodeDom.CodeTypeDeclaration = ev.CodeBesideUnit.Namespaces(0).Types(0)

        'Pobranie numeru wersji
        Dim Version As Integer = 0
        If cls.Comments.Count >= 1 AndAlso cls.Comments(0).Comment.Text.StartsWith("VERSION=") Then
            ' The text after the eight characters of VERSION= is parsed; for VERSION=1 the version
            ' is 1 and the Globals step is skipped. A non-numeric remainder makes Integer.Parse
            ' throw.
            Version = Integer.Parse(cls.Comments(0).Comment.Text.Substring(8))
            ' The old marker is removed here and a fresh one is inserted at the end, so exactly
            ' one marker stays at index 0.
            cls.Comments.RemoveAt(0)
        End If

        'Aktualizacja
        If Version < 1 Then
            'Dodanie nowej wersji Global'ów - od wersji 3.71.092
            AddProperty(cls, "Globals", "VelvatorEnv.Globals")
            Version = 1
        End If

        'Vepisywanie numeru wersji
        cls.Comments.Insert(0, New CodeCommentStatement("VERSION=" & Version))
    End Sub

    ''' <summary>
    ''' Adds a protected field m_Name and a public property Name of the given type, whose getter and
    ''' setter read and write that field; for example, the name Globals gives field m_Globals.
    ''' CreateWorkflow can then set the property from the parameter of the same name.
    ''' </summary>
    Private Sub AddProperty(ByVal cls As CodeTypeDeclaration, ByVal Name As String, ByVal Type As String)
        Dim MemField As New CodeMemberField
        MemField = New CodeMemberField
        MemField.Attributes = MemberAttributes.Family
        MemField.Name = "m_" & Name
        MemField.Type = New CodeTypeReference(Type)
        cls.Members.Add(MemField)

        Dim MmbPropertyCopy As New CodeMemberProperty()
        MmbPropertyCopy.Attributes = MemberAttributes.Public
        MmbPropertyCopy.HasSet = True
        MmbPropertyCopy.HasGet = True
        MmbPropertyCopy.Name = Name
        MmbPropertyCopy.Type = New CodeTypeReference(Type)
        MmbPropertyCopy.GetStatements.Add(New CodeMethodReturnStatement(New CodeFieldReferenceExpression(New CodeThisReferenceExpression(), "m_" & Name)))
        ' value is emitted as a raw snippet; it is the setter's implicit parameter in the C# that
        ' CompileAll generates.
        MmbPropertyCopy.SetStatements.Add(New CodeAssignStatement(New CodeFieldReferenceExpression(New CodeThisReferenceExpression(), "m_" & Name), New CodeSnippetExpression("value")))
        cls.Members.Add(MmbPropertyCopy)
    End Sub

    ''' <summary>
    ''' Re-targets an event after its name changes. The markup's x:Class and the code-beside class
    ''' name are updated so both still compile into one type. The event's cached compilation is then
    ''' cleared.
    ''' </summary>
    Public Sub AfterNameChanges(ByVal ev As WFEvent) Implements IWFEngine.AfterNameChanges
        If ev.WorkflowXoml IsNot Nothing Then
            ' The markup is parsed back into an activity tree, so only the class attribute changes
            ' and the rest is written out again.
            Dim act As Activity = Helpers.GetRootActivityFromXoml(ev.WorkflowXoml)
            act.SetValue(WorkflowMarkupSerializer.XClassProperty, ev.TypeFullName)

            Dim sb As New StringBuilder
            Dim settings As New XmlWriterSettings()
            settings.Encoding = Encoding.Unicode
            Using xml As XmlWriter = XmlWriter.Create(New StringWriter(sb), settings)
                Dim serializer As New WorkflowMarkupSerializer
                serializer.Serialize(xml, act)
                xml.Close()
            End Using
            ev.WorkflowXoml = sb.ToString
        End If

        If ev.CodeBesideUnit IsNot Nothing Then
            Dim cu As CodeCompileUnit = ev.CodeBesideUnit
            ' Only the first type of the first namespace is renamed, the position where
            ' InitNewEvent created the class; an empty unit is left untouched.
            If cu.Namespaces.Count > 0 AndAlso cu.Namespaces(0).Types.Count > 0 Then
                cu.Namespaces(0).Types(0).Name = ev.TypeName
            End If
        End If

        ev.Cache_Clear()
    End Sub

    ''' <summary>
    ''' Queues a list of events to run in order on the pump thread and returns without waiting. An
    ''' empty list calls DoneCallback synchronously on the caller's thread with ctx instead of being
    ''' queued.
    ''' </summary>
    Public Sub RunEventList(ByVal l As WFEvent_List, ByVal DoneCallback As System.Threading.SendOrPostCallback, ByVal ctx As WFEventContext) Implements IWFEngine.RunEventList
        If l.Engine Is Nothing Then Throw New ArgumentNullException("WFEvent_List.WF")

        If l.Count = 0 Then
            If DoneCallback IsNot Nothing Then
                DoneCallback.Invoke(ctx)
            End If
        Else
            Dim Item As New ListItem
            Item.EventList = l
            Item.CurrEvent = Nothing
            Item.DoneCallback = DoneCallback
            Item.EventContext = ctx
            Item.DoneCallback_SyncCtx = SynchronizationContext.Current
            If Item.DoneCallback_SyncCtx Is Nothing Then Item.DoneCallback_SyncCtx = New SynchronizationContext

            Monitor.Enter(EventsList)
            Try
                EventsList.Add(Item)
            Finally
                Monitor.Exit(EventsList)
            End Try

            ' Wakes the pump; the new item's CurrEvent is Nothing, which is how the pump
            ' recognises it as not yet started.
            EventsPump_Signal.Set()
        End If
    End Sub

    ''' <summary>
    ''' Pump loop: it waits for a signal, then repeatedly takes the earliest queued item not yet
    ''' started. It either finishes that item when its list is empty or starts its first event.
    ''' Starting only launches the workflow, so several lists can run at once while each list
    ''' advances event by event through OnWorkflowCompleted. An exception ends the current pass and
    ''' is logged through the engine of the item picked last, if any, and the pump then waits again.
    ''' </summary>
    Private Sub EventsPump_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles EventsPump.DoWork
        Dim env As DccEngine = Nothing
        Dim result As ListItem
        Dim key As Object
        Do
            Try
                ' Waits without a timeout until RunEventList signals.
                EventsPump_Signal.WaitOne(-1, True)

                'Szukanie rozpoczęcia, ktore ma wolny silnik (jego biezacy event=nothing) - w kolejnosci, w ktorej wpiane byly do ListItem
                Do
                    result = Nothing

                    key = EventsList
                    Monitor.Enter(key)
                    Try

                        For Each Item As ListItem In EventsList
                            If Item.CurrEvent Is Nothing Then
                                result = Item
                                Exit For
                            End If
                        Next
                    Finally
                        Monitor.Exit(key)
                    End Try


                    ' No unstarted item is left, so the pass ends and the pump sleeps until the
                    ' next signal.
                    If result Is Nothing OrElse result.CurrEvent IsNot Nothing Then Exit Do

                    env = result.EventList.Engine

                    'Czy to eventlista jest pusta? jesli tak, usuwamy ja z listy oczekujacych
                    If result.EventList.Count = 0 Then
                        Monitor.Enter(key)
                        Try
                            EventsList.Remove(result)
                        Finally
                            Monitor.Exit(key)
                        End Try

                        If result.DoneCallback IsNot Nothing Then
                            ' Send blocks the pump until the callback returns on the captured
                            ' context.
                            result.DoneCallback_SyncCtx.Send(result.DoneCallback, result.EventContext)
                        End If
                    Else
                        'Inicjacja runnera
                        result.CurrEvent = result.EventList(0)

                        ' CurrEvent was set before launching, so the next scan of this pass skips
                        ' this item. RunEvent may also end the item at once when the event has no
                        ' markup or no compiled type.
                        RunEvent(result.CurrEvent, result, result.EventContext)
                    End If
                Loop
            Catch ex As Exception
                If env IsNot Nothing Then env.Log_Exception(ex, "WFEngine: ")
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Runs a single event outside any queue; no item tracks it, so its completion triggers nothing
    ''' further.
    ''' </summary>
    Public Sub RunEvent(ByVal ev As WFEvent, ByVal ctx As WFEventContext) Implements IWFEngine.RunEvent
        RunEvent(ev, Nothing, ctx)
    End Sub
    ''' <summary>
    ''' Shared by both paths: when qi is given, every exit that starts no workflow ends that item,
    ''' so its DoneCallback still fires. Compilation runs first, on whichever thread calls this,
    ''' including the runtime thread that raises WorkflowCompleted.
    ''' </summary>
    Private Sub RunEvent(ByVal ev As WFEvent, ByVal qi As ListItem, ByVal ctx As WFEventContext)
        ' An event with no markup ends the whole queue item, so the events after it in the list
        ' are not run.
        If ev Is Nothing OrElse ev.WorkflowXoml Is Nothing Then
            If qi IsNot Nothing Then EndQueueItem(qi)
            Exit Sub
        End If

        If ev.Engine Is Nothing Then Throw New ArgumentNullException("env.Engine")

        Try
            ' Recompiles every event of the engine that needs it before starting. On failure the
            ' item is ended and the exception propagates to the pump or the completion handler.
            CompileAll(ev.Engine, Nothing)
        Catch
            If qi IsNot Nothing Then EndQueueItem(qi)
            Throw
        End Try

        If Not ev.Cache_CompiledType Is Nothing Then
            ' Keys must match public properties of the compiled class, namely those declared on
            ' WorkflowBase plus the Globals property added by AddProperty, since CreateWorkflow
            ' assigns each entry to the property of that name.
            Dim newParams As New Generic.Dictionary(Of String, Object)
            newParams.Add("Engine", ctx.Engine)
            newParams.Add("ActiveTrain", ctx.ActiveTrain)
            newParams.Add("ActiveBlock", ctx.ActiveBlock)
            newParams.Add("ActiveSwitch", ctx.ActiveSwitch)
            newParams.Add("ActiveSemaphore", ctx.ActiveSemaphore)
            newParams.Add("ActiveDevice", ctx.ActiveDevice)
            ' Builds the Globals instance from the type compiled alongside this event, using its
            ' constructor that takes the engine's global variable list.
            Dim gl As Object = ev.Cache_CompiledGlobals.GetConstructor(New Type() {GetType(WelraTix.WFGlobalVariable_List)}).Invoke(New Object() {ev.Engine.GlobalVariables})
            newParams.Add("Globals", gl)

            ' Created on the engine's own runtime; the instance is recorded on the item before
            ' Start so the completion handler can already match it.
            Dim WFInst As WorkflowInstance = GetRuntime(ev.Engine).CreateWorkflow(ev.Cache_CompiledType, newParams)
            If qi IsNot Nothing Then qi.Instance = WFInst
            WFInst.Start()
        ElseIf qi IsNot Nothing Then
            EndQueueItem(qi)
        End If
    End Sub

    ''' <summary>
    ''' Removes a queue item, then reports its list as finished through the captured context; the
    ''' lock is released before the callback runs.
    ''' </summary>
    Private Sub EndQueueItem(ByVal qi As ListItem)
        Monitor.Enter(EventsList)
        Try
            EventsList.Remove(qi)
        Finally
            Monitor.Exit(EventsList)
        End Try

        If qi.DoneCallback IsNot Nothing Then
            qi.DoneCallback_SyncCtx.Send(qi.DoneCallback, qi.EventContext)
        End If
    End Sub

    ''' <summary>
    ''' Runtime handler: it finds the queue item whose workflow just completed. It then starts the
    ''' next event of that list or, after the last one, removes the item and sends DoneCallback.
    ''' Workflows started without a queue item match nothing and are ignored.
    ''' </summary>
    Public Sub OnWorkflowCompleted(ByVal sender As Object, ByVal e As WorkflowCompletedEventArgs)
        Dim result As ListItem = Nothing

        Monitor.Enter(EventsList)
        Try
            For Each Item As ListItem In EventsList
                If Item.Instance Is e.WorkflowInstance Then
                    result = Item
                    Exit For
                End If
            Next
        Finally
            Monitor.Exit(EventsList)
        End Try

        If result IsNot Nothing Then
            ' IndexOf locates the finished event. For a list of 3 events, finishing index 1 starts
            ' index 2, while finishing index 2 gives 3, which is not below Count, so the list
            ' ends. An event no longer in the list gives -1 and also ends it.
            Dim i As Integer = result.EventList.IndexOf(result.CurrEvent)
            If i >= 0 AndAlso (i + 1) < result.EventList.Count Then
                result.CurrEvent = result.EventList(i + 1)
                RunEvent(result.CurrEvent, result, result.EventContext)
            Else
                Monitor.Enter(EventsList)
                Try
                    EventsList.Remove(result)
                Finally
                    Monitor.Exit(EventsList)
                End Try


                If result.DoneCallback IsNot Nothing Then
                    result.DoneCallback_SyncCtx.Send(result.DoneCallback, result.EventContext)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops every queue item tied to the terminated workflow without calling its DoneCallback,
    ''' then reports the termination exception.
    ''' </summary>
    Public Sub OnWorkflowTerminated(ByVal sender As Object, ByVal e As WorkflowTerminatedEventArgs)
        Monitor.Enter(EventsList)
        Try
            For i As Integer = EventsList.Count - 1 To 0 Step -1
                Dim Item As ListItem = EventsList(i)
                If Item.Instance Is e.WorkflowInstance Then
                    EventsList.Remove(Item)
                End If
            Next
        Finally
            Monitor.Exit(EventsList)
        End Try

        ShowMsgBox(e.Exception)
    End Sub

    ''' <summary>
    ''' Obsługa wyjątków przy wykonywaniu akcji w zewnętrznym wątku.
    ''' </summary>
    Public Sub OnException(ByVal sender As Object, ByVal e As ServicesExceptionNotHandledEventArgs)
        'wywalamy tracking kolejki
        Monitor.Enter(EventsList)
        Try
            For i As Integer = EventsList.Count - 1 To 0 Step -1
                Dim Item As ListItem = EventsList(i)
                ' Matched by instance id because these arguments carry no WorkflowInstance. Items
                ' whose workflow has not started yet are skipped, and only the first match is
                ' removed.
                If Item.Instance IsNot Nothing AndAlso Item.Instance.InstanceId = e.WorkflowInstanceId Then
                    EventsList.Remove(Item)
                    Exit For
                End If
            Next
        Finally
            Monitor.Exit(EventsList)
        End Try


        'informowanie klientow
        ShowMsgBox(e.Exception)
    End Sub

    ''' <summary>
    ''' Reports an exception through the current engine's log when one exists, and falls back to a
    ''' message box otherwise.
    ''' </summary>
    Public Sub ShowMsgBox(ByVal ex As System.Exception)
        If (DccEngine.CurrentEngine IsNot Nothing) Then
            DccEngine.CurrentEngine.Log_Exception(ex, "Event engine")
        Else
            MsgBox(ex.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Terminates every workflow loaded in the engine's runtime once the runtime has started. Each
    ''' termination raises WorkflowTerminated, so OnWorkflowTerminated drops the matching queue
    ''' items and logs the exception.
    ''' </summary>
    Public Sub CancelAll(ByVal engine As WelraTix.DccEngine) Implements IWFEngine.CancelAll
        If engine.WorkflowRuntime Is Nothing = False Then
            Dim WF As WorkflowRuntime = engine.WorkflowRuntime
            If WF.IsStarted = True Then
                For Each instance As WorkflowInstance In WF.GetLoadedWorkflows()
                    instance.Terminate("Terminating")
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compiles every event flagged NeedCompile, together with the engine's globals code, into one
    ''' assembly. It then stores the compiled event type and the Globals type on each of those
    ''' events. Holding the lock on Engine.Events keeps concurrent callers, such as the pump and
    ''' completion handlers, from compiling the same events at once. With nothing to compile, it
    ''' returns before touching the globals or the compiler.
    ''' </summary>
    Public Sub CompileAll(ByVal Engine As DccEngine, ByVal ReportingChannel As System.ComponentModel.BackgroundWorker) Implements IWFEngine.CompileAll
        Const WorkflowClassName As String = "CustomWorkflow"

        Monitor.Enter(Engine.Events)
        Try

            Dim Files As New List(Of String)
            Dim TempDir As String = Nothing
            Dim results As WorkflowCompilerResults

            Try
                Dim params As New WorkflowCompilerParameters

                'Compile evnets
                Dim UniqueId As String = System.Guid.NewGuid.ToString
                Dim i As Integer = 0
                For Each evnt As WFEvent In Engine.Events
                    If evnt.NeedCompile Then
                        If TempDir Is Nothing Then
                            ' A GUID-named temporary folder per compilation keeps the file and
                            ' assembly names of different runs apart; it is created only when the
                            ' first event needs compiling.
                            TempDir = Path.Combine(Path.GetTempPath(), "VelteVo_" & UniqueId)
                            Directory.CreateDirectory(TempDir)
                        End If

                        Dim FName As String

                        'Upgrading event
                        UpgradeEvent(evnt)

                        'Saving Workflow.xoml
                        FName = Path.Combine(TempDir, evnt.Name & "_Workflow.xoml")
                        My.Computer.FileSystem.WriteAllText(FName, evnt.WorkflowXoml, False, Encoding.Unicode)
                        Files.Add(FName)

                        'Saving CodeBeside.cs
                        If evnt.CodeBesideUnit IsNot Nothing Then
                            FName = Path.Combine(TempDir, evnt.Name & "_CodeBeside.cs")
                            ' The CodeDOM unit is written out as C# source, matching the CSharp
                            ' language set below.
                            Helpers.CompileCCUToFile(evnt.CodeBesideUnit, FName)
                            Files.Add(FName)
                        End If

                        'Saving CodeBeside.rules
                        If evnt.RulesData IsNot Nothing Then
                            FName = Path.Combine(TempDir, evnt.Name & "_CodeBeside.rules")
                            My.Computer.FileSystem.WriteAllText(FName, evnt.RulesData, False, Encoding.Unicode)
                            ' Rules are embedded as a resource named after the event's full type
                            ' name plus .rules, the name the workflow rules engine looks up for
                            ' that type.
                            params.CompilerOptions &= " /resource:""" & FName & """," & evnt.TypeFullName & ".rules"
                        End If

                        'Setting progress values
                        i += 1
                        ' Compiling the sources fills the first three quarters of the progress.
                        ' With 4 events all needing compile, the third gives (3*100*3)\(4*4) =
                        ' 900\16 = 56 and the fourth gives 75; progress jumps to 100 once the
                        ' results are applied.
                        Dim Percent As Integer = (i * 100 * 3) \ (Engine.Events.Count * 4)
                        If ReportingChannel Is Nothing = False Then
                            ReportingChannel.ReportProgress(Percent, My.Resources.WFEngine_Compilling)
                        ElseIf Engine.Log IsNot Nothing Then
                            Engine.Log.SendProgress(My.Resources.WFEngine_Compilling, Percent)
                        End If
                    End If
                Next

                'Check if any evnet is present
                If Files.Count = 0 Then
                    ' Exit Sub still runs both Finally blocks, so the empty file list is walked
                    ' and the lock on Engine.Events is released.
                    Exit Sub
                End If


                'Saving Globals
                Dim FName2 As String = Path.Combine(TempDir, "Globals_Code.cs")
                ' Globals code goes into every assembly built here, so each compilation carries
                ' its own VelvatorEnv.Globals type.
                Helpers.CompileCCUToFile(Engine.GlobalVariables.CodeCompiledUnit, FName2)
                Files.Add(FName2)

                'Do kompilacji: kolejka i zrodla
                params.OutputAssembly = Path.Combine(TempDir, WorkflowClassName & "_" & UniqueId & ".dll")
                params.LanguageToUse = "CSharp"
                params.GenerateExecutable = False
                params.IncludeDebugInformation = False
                ' Intermediate compiler files go to the same temporary folder, and False means
                ' they are not kept.
                params.TempFiles = New System.CodeDom.Compiler.TempFileCollection(TempDir, False)
                ' References this assembly, which declares WorkflowBase, the base class of every
                ' code-beside class.
                params.ReferencedAssemblies.Add(Reflection.Assembly.GetExecutingAssembly.Location)
                params.ReferencedAssemblies.Add(GetType(WFGlobalVariable_List).Assembly.Location)
                params.ReferencedAssemblies.Add(GetType(CydaRio.Util_Szyfrowanie).Assembly.Location)

                Dim Compiler As New System.Workflow.ComponentModel.Compiler.WorkflowCompiler()
                results = Compiler.Compile(params, Files.ToArray)
                ' Every error is logged with its file, line and column before a single exception
                ' is thrown, so no cached type is replaced when compilation fails.
                If results.Errors.Count > 0 Then
                    For Each gbberror As System.Workflow.ComponentModel.Compiler.WorkflowCompilerError In results.Errors
                        If Engine.Log IsNot Nothing Then Engine.Log.Send(gbberror.FileName & " (" & gbberror.Line.ToString & "," & gbberror.Column.ToString & "): " & gbberror.ErrorText, CydaRio.ILog.MessageType.Error)
                    Next
                    Throw New ApplicationException(My.Resources.WFEngine_ErrorInCom)
                End If
            Finally
                ' Source files are deleted whether or not compilation succeeded; the output
                ' assembly is not in Files and stays in the folder while its types are used.
                For Each FileToDelete As String In Files
                    System.IO.File.Delete(FileToDelete)
                Next
            End Try

            ' Looked up by full name in the new assembly; all events compiled in this pass share
            ' this one Globals type.
            Dim GlobalsType As Type = results.CompiledAssembly.GetType("VelvatorEnv.Globals")
            If GlobalsType Is Nothing Then Throw New ApplicationException("After compilling, can't find: VelvatorEnv.Globals")

            'Use compilation results
            For Each evnt As WFEvent In Engine.Events
                If evnt.NeedCompile Then
                    ' Events not flagged keep the types cached from an earlier compilation.
                    evnt.Cache_CompiledType = results.CompiledAssembly.GetType(evnt.TypeFullName)
                    If evnt.Cache_CompiledType Is Nothing Then Throw New ApplicationException("After compilling, can't find: " & evnt.TypeFullName)
                    evnt.Cache_CompiledGlobals = GlobalsType
                End If
            Next


            'Setting progress
            If ReportingChannel Is Nothing = False Then
                ReportingChannel.ReportProgress(100)
            ElseIf Engine.Log IsNot Nothing Then
                Engine.Log.SendProgress(My.Resources.WFEngine_Compilling, 100)
            End If
        Finally
            Monitor.Exit(Engine.Events)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the engine's WorkflowRuntime, creating it on first use. The new runtime gets this
    ''' engine's completion, termination and exception handlers, and the DccEngine is registered as
    ''' a runtime service, so workflow code can reach it through service lookup.
    ''' </summary>
    Friend Function GetRuntime(ByVal engine As DccEngine) As WorkflowRuntime
        If engine Is Nothing Then Throw New ArgumentNullException("env")
        Dim WF As WorkflowRuntime

        If engine.WorkflowRuntime Is Nothing Then
            WF = New WorkflowRuntime
            AddHandler WF.WorkflowCompleted, AddressOf Me.OnWorkflowCompleted
            AddHandler WF.WorkflowTerminated, AddressOf Me.OnWorkflowTerminated
            AddHandler WF.ServicesExceptionNotHandled, AddressOf Me.OnException
            WF.AddService(engine)
            engine.WorkflowRuntime = WF
        Else
            WF = engine.WorkflowRuntime
        End If

        Return WF
    End Function

    ''' <summary>
    ''' Walks up the Parent chain from an activity to the nearest WorkflowBase; an activity inside a
    ''' sequence inside the root, for example, returns the root. It throws when the top is reached
    ''' without finding one.
    ''' </summary>
    Friend Shared Function GetWorkflowBase(ByVal a As System.Workflow.ComponentModel.Activity) As WorkflowBase
        Do
            If TypeOf (a) Is WorkflowBase Then
                Return DirectCast(a, WorkflowBase)
            ElseIf a.Parent Is Nothing Then
                Throw New ArgumentException("Activity '" & a.Name & " is not placed on Workflow derived from WorkflowBase class!")
            Else
                a = a.Parent
            End If
        Loop
    End Function

End Class

''' <summary>
''' Base class of every compiled event workflow; its public properties receive the values RunEvent
''' passes to CreateWorkflow, so code inside the workflow can read the engine and the current train,
''' block, switch, semaphore and device.
''' </summary>
Public Class WorkflowBase
    Inherits SequentialWorkflowActivity

    'local properties
    Private m_Engine As DccEngine
    Private m_ActiveTrain As Train
    Private m_ActiveBlock As Block
    Private m_ActiveSwitch As WelraTix.Switch
    Private m_ActiveSemaphore As WelraTix.Semaphore
    Private m_ActiveSemaphore2 As Semaphore2
    Private m_ActiveDevice As Device

    'properties
    Public Property Engine() As DccEngine
        Get
            Return Me.m_Engine
        End Get
        Set(ByVal value As DccEngine)
            Me.m_Engine = value
        End Set
    End Property

    Public Property ActiveTrain() As Train
        Get
            Return Me.m_ActiveTrain
        End Get
        Set(ByVal value As Train)
            Me.m_ActiveTrain = value
        End Set
    End Property

    Public Property ActiveBlock() As Block
        Get
            Return Me.m_ActiveBlock
        End Get
        Set(ByVal value As Block)
            Me.m_ActiveBlock = value
        End Set
    End Property

    Public Property ActiveSwitch() As WelraTix.Switch
        Get
            Return Me.m_ActiveSwitch
        End Get
        Set(ByVal value As WelraTix.Switch)
            Me.m_ActiveSwitch = value
        End Set
    End Property

    Public Property ActiveSemaphore() As WelraTix.Semaphore
        Get
            Return Me.m_ActiveSemaphore
        End Get
        Set(ByVal value As WelraTix.Semaphore)
            Me.m_ActiveSemaphore = value
        End Set
    End Property

    Public Property ActiveSemaphore2() As Semaphore2
        Get
            Return Me.m_ActiveSemaphore2
        End Get
        Set(ByVal value As Semaphore2)
            Me.m_ActiveSemaphore2 = value
        End Set
    End Property

    Public Property ActiveDevice() As Device
        Get
            Return Me.m_ActiveDevice
        End Get
        Set(ByVal value As Device)
            Me.m_ActiveDevice = value
        End Set
    End Property

    'functions
    Public Function IsNull(ByVal e As Object) As Boolean
        Return (e Is Nothing)
    End Function

End Class
