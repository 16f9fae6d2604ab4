Imports CydaRio.GeneralTools2
Imports System.Threading

Partial Public Class DccEngine
    '-------------Lokomotywy: 
    Friend ReadOnly m_Trains As New Train_List(Me)
    ''' <summary>
    ''' Before returning the list, moves every train still held in m_LokomotywyOld into m_Trains and
    ''' then sets that field to Nothing, so the merge runs once per assignment of m_LokomotywyOld.
    ''' Code that reads m_Trains directly instead of this property can miss trains still waiting in
    ''' the old list. TrainByName, AfterPowerStatusChanged and SRCP_DecodeTrain all go through this
    ''' property, so they see the merged list.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    ReadOnly Property Trains() As Train_List
        Get
            If m_LokomotywyOld IsNot Nothing Then
                For Each Loc As Train In m_LokomotywyOld
                    m_Trains.Add(Loc)
                Next
                m_LokomotywyOld = Nothing
            End If
            Return m_Trains
        End Get
    End Property
    ''' <summary>
    ''' Compares names with String.Compare and ignoreCase True, so "Ic 5" and "IC 5" match, and
    ''' returns the first match in list order. Unlike AutoRun_FindByName it never returns Nothing:
    ''' an unknown name throws ApplicationException, so a caller that only wants to test whether a
    ''' train exists must catch it.
    ''' </summary>
    Public Function TrainByName(ByVal Name As String) As Train
        For Each Loc As Train In Trains
            If String.Compare(Loc.Name, Name, True) = 0 Then Return Loc
        Next
        Throw New ApplicationException("Unknown train by name: " & Name)
    End Function

    ''' <summary>
    ''' Untyped list of trains waiting to be merged into m_Trains. Here only the Trains getter reads
    ''' it, and it is Nothing once the merge has run.
    ''' </summary>
    Private m_LokomotywyOld As ArrayList
    Private m_TrainTabs As New Train_Tab_List(Me)
    ReadOnly Property TrainTabs() As Train_Tab_List
        Get
            Return m_TrainTabs
        End Get
    End Property
    ''' <summary>
    ''' ListChanged handler that sets Dirty for every notification, whatever the change type. It
    ''' never clears the flag.
    ''' </summary>
    Private Sub Common_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        Me.Dirty = True
    End Sub
    Private m_TrainGroups As New TrainGroup_List(Me)
    ReadOnly Property TrainGroups() As TrainGroup_List
        Get
            Return m_TrainGroups
        End Get
    End Property
    ''' <summary>
    ''' Returned as the live list, not as a read-only wrapper, so callers can add or remove entries
    ''' directly.
    ''' </summary>
    Private ReadOnly m_Systemy As New ArrayList
    <ComponentModel.Browsable(False)> _
    ReadOnly Property Systemy() As ArrayList
        Get
            Return m_Systemy
        End Get
    End Property

    '  " Parametry Programu 
    Private ReadOnly m_Parameters As New Parameters
    <ComponentModel.Browsable(False)> _
    ReadOnly Property Parameters() As Parameters
        Get
            Return m_Parameters
        End Get
    End Property

    ''' <summary>
    ''' A sheet's position in this array is its map number in SRCP messages. Sheets_IndexOf produces
    ''' that number when encoding and SRCP_DecodeCell indexes the array with it when decoding, so
    ''' reordering sheets changes the numbers remote peers use.
    ''' </summary>
    <ComponentModel.Browsable(False)> Public Sheets() As Sheet
    ''' <summary>
    ''' Matches by reference with Is, not by equality, and returns -1 when the sheet is absent. An
    ''' empty array has upper bound -1, so the loop body never runs and the result is -1. The SRCP
    ''' encoders append this result without checking it, so a sheet missing from the array is sent
    ''' as map -1.
    ''' </summary>
    Public Function Sheets_IndexOf(ByVal s As Sheet) As Integer
        For k As Integer = 0 To Me.Sheets.GetUpperBound(0)
            If Me.Sheets(k) Is s Then Return k
        Next
        Return -1
    End Function

    <ComponentModel.Browsable(False)> _
    Public Event Sheet_AfterPropertyChangeEvent(ByVal Engine As DccEngine, ByVal aktualny As Sheet)
    ''' <summary>
    ''' Lets other objects raise Sheet_AfterPropertyChangeEvent with this engine as the sender.
    ''' </summary>
    Public Sub Sheet_AfterPropertyChange(ByVal aktualny As Sheet)
        RaiseEvent Sheet_AfterPropertyChangeEvent(Me, aktualny)
    End Sub

    '  " Bloki: 
    Friend m_Blocks As New ArrayList
    ''' <summary>
    ''' Returns a read-only wrapper over m_Blocks. The wrapper sees later additions but rejects
    ''' writes, so changes must go through the Friend field. A block's index in this list is its
    ''' block number in SRCP messages.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    ReadOnly Property Blocks() As ArrayList
        Get
            Return ArrayList.ReadOnly(m_Blocks)
        End Get
    End Property
    ''' <summary>
    ''' Scans m_Blocks directly with a case-insensitive compare and returns the first match. An
    ''' unknown name throws ApplicationException instead of returning Nothing.
    ''' </summary>
    Public Function BlockByName(ByVal Name As String) As Block
        For Each BlBlock As Block In m_Blocks
            If String.Compare(BlBlock.Name, Name, True) = 0 Then Return BlBlock
        Next
        Throw New ApplicationException("Unknown block by name: " & Name)
    End Function
    Friend m_Turntables As New TurntableList(Me)

    <ComponentModel.Browsable(False)> _
    ReadOnly Property Turntables() As TurntableList
        Get
            Return m_Turntables
        End Get
    End Property

    '  " Przebiegi
    Friend m_Routes As New RouteList(Me)
    <ComponentModel.Browsable(False)> _
    ReadOnly Property Routes() As RouteList
        Get
            Return m_Routes
        End Get
    End Property


    '  " AutoPrzejazdy
    Friend m_AutoRuns As New OurArrayList
    ''' <summary>
    ''' Live list of AutoRun objects. An entry's index here is the AUTORUN number used by the SRCP
    ''' encoders and by SRCP_DecodeAutorun.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    ReadOnly Property AutoRuns() As OurArrayList
        Get
            Return m_AutoRuns
        End Get
    End Property
    ''' <summary>
    ''' Cancels each AutoRun in list order. It passes Nothing as the context, where SRCP_Execute
    ''' passes the context of the remote peer.
    ''' </summary>
    Public Sub AutoRun_StopAll()
        For Each ar As AutoRun In m_AutoRuns
            ar.CANCEL(Nothing)
        Next ar
    End Sub
    ''' <summary>
    ''' Starts each AutoRun with the argument-less START overload, whereas SRCP_Execute calls START
    ''' with a block and the server context.
    ''' </summary>
    Public Sub AutoRun_StartAll()
        For Each ar As AutoRun In m_AutoRuns
            ar.START()
        Next ar
    End Sub
    ''' <summary>
    ''' Does a case-insensitive match on Nazwa and returns the first hit, or Nothing when no AutoRun
    ''' has that name.
    ''' </summary>
    Public Function AutoRun_FindByName(ByVal name As String) As AutoRun
        For Each autorun As AutoRun In Me.AutoRuns
            If String.Compare(autorun.Nazwa, name, True) = 0 Then
                Return autorun
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds on AutoRun_FindByName but turns a missing name into an ApplicationException. A False
    ''' result therefore always means the AutoRun exists and is not running.
    ''' </summary>
    Public Function AutoRun_IsRunning(ByVal Name As String) As Boolean
        Dim Ar As AutoRun = Me.AutoRun_FindByName(Name)
        If Ar IsNot Nothing Then Return Ar.isRunning

        Throw New ApplicationException("Unknown AutoRun name: " & Name)
    End Function

    Private _TimeTables As New TimeTable_List(Me)
    ReadOnly Property TimeTables() As TimeTable_List
        Get
            Return _TimeTables
        End Get
    End Property

    ''' <summary>
    ''' Delegates the lookup to TimeTable_List.ItemByName, so name matching and the unknown-name
    ''' case follow that method.
    ''' </summary>
    Public Function TimeTables_FindByName(ByVal Name As String) As TimeTable
        Return TimeTables.ItemByName(Name)
    End Function

    ''' <summary>
    ''' Builds a fresh list on every read by walking every cell of every sheet in sheet order and
    ''' keeping the Semaphore2 cells. The cost grows with the total cell count, and the result is a
    ''' snapshot that does not follow later edits.
    ''' </summary>
    ReadOnly Property Semaphores2_List() As Generic.List(Of Semaphore2)
        Get
            Dim ret As New Generic.List(Of Semaphore2)
            For Each SheetX As Sheet In Sheets
                For Each CellX As CellBase In SheetX.Cells_List
                    Dim S As Semaphore2 = TryCast(CellX, Semaphore2)
                    If S IsNot Nothing Then ret.Add(S)
                Next CellX
            Next SheetX
            Return ret
        End Get
    End Property
    ''' <summary>
    ''' Walks the same cells as Semaphores2_List but accepts any ISemaphore. It compares names with
    ''' the = operator rather than the case-insensitive String.Compare used by the other lookups
    ''' here. Returns the first hit, or Nothing.
    ''' </summary>
    Public Function Semaphores_FindByName(ByVal Name As String) As ISemaphore
        For Each SheetX As Sheet In Sheets
            For Each CellX As CellBase In SheetX.Cells_List
                Dim s As ISemaphore = TryCast(CellX, ISemaphore)
                If s IsNot Nothing AndAlso CellX.Name = Name Then Return s
            Next CellX
        Next SheetX
        Return Nothing
    End Function

    '  " DefinicjeSkali: 
    Friend mSkale As New ArrayList '(of Scale)

    Private m_DefaultScale As Scale

    <ComponentModel.Browsable(False)> _
    ReadOnly Property Scales() As ArrayList
        Get
            Return mSkale
        End Get
    End Property

    ''' <summary>
    ''' Assigning the scale that is already set is a no-op. Any other value, including Nothing,
    ''' replaces it and marks the engine Dirty.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Property DefaultScale() As Scale
        Get
            Return m_DefaultScale
        End Get
        Set(ByVal Value As Scale)
            If Me.m_DefaultScale Is Value Then Exit Property
            m_DefaultScale = Value : Dirty = True
        End Set
    End Property

    '  " Dane profilowania: 
    Private _JestProfilowanie As Boolean
    ''' <summary>
    ''' While this is True, OnAskToBindNewTrainToBlock drops its requests. Unlike DefaultScale,
    ''' changing this flag does not set Dirty.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Property JestProfilowanie() As Boolean
        Get
            Return _JestProfilowanie
        End Get
        Set(ByVal Value As Boolean)
            _JestProfilowanie = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed only through the read-only wrapper below, so entries are added through this Friend
    ''' field.
    ''' </summary>
    Friend mMiejscaProfilowania As New ArrayList
    <ComponentModel.Browsable(False)> _
    ReadOnly Property MiejscaProfilowania() As ArrayList
        Get
            Return ArrayList.ReadOnly(mMiejscaProfilowania)
        End Get
    End Property

    '  " Presety CV
    Private m_CVSets As New CVSet_List(Me)
    <ComponentModel.Browsable(False)> _
    ReadOnly Property CVSets() As CVSet_List
        Get
            Return m_CVSets
        End Get
    End Property

    '  " Delegacje:
    Private ReadOnly m_Events As New WFEvent_MasterList(Me)

    <ComponentModel.Browsable(False)> _
    ReadOnly Property Events() As WFEvent_MasterList
        Get
            Return m_Events
        End Get
    End Property
    Private ReadOnly m_GlobalVariables As New WFGlobalVariable_List(Me)
    <ComponentModel.Browsable(False)> _
    ReadOnly Property GlobalVariables() As WFGlobalVariable_List
        Get
            Return m_GlobalVariables
        End Get
    End Property
    ''' <summary>
    ''' Set by Common_ListChanged and by DefaultScale when the scale changes. Nothing here resets
    ''' it, so clearing it is left to whoever assigns False.
    ''' </summary>
    Private _Dirty As Boolean = False
    <ComponentModel.Browsable(False)> Property Dirty() As Boolean
        Get
            Return _Dirty
        End Get
        Set(ByVal Value As Boolean)
            _Dirty = Value
        End Set
    End Property

    Private m_IsConnected As Boolean
    ReadOnly Property IsConnected() As Boolean
        Get
            Return m_IsConnected
        End Get
    End Property

    ''' <summary>
    ''' The numeric values are fixed. PowerStatus exposes them as plain integers, and
    ''' AfterPowerStatusChanged and the SRCP POWER encoders compare against them.
    ''' </summary>
    Enum PowerStatuses As Integer 'Power (current status)
        Status_0Normalny = 0
        Status_1EmergencyStop = 1
        Status_2PowerOff = 2
        Status_3ServiceMode = 3
        Status_9Rozlaczony = 9
    End Enum
    ''' <summary>
    ''' The engine starts in Status_9Rozlaczony. This is the state the Clock_StopIfDisconnected rule
    ''' in AfterPowerStatusChanged tests for on both sides of a change.
    ''' </summary>
    Protected m_PowerStatus As PowerStatuses = PowerStatuses.Status_9Rozlaczony
    ''' <summary>
    ''' Integer view of m_PowerStatus. PowerStatus2 returns the same value typed as the enum.
    ''' </summary>
    Public ReadOnly Property PowerStatus() As Integer
        Get
            Return CInt(m_PowerStatus)
        End Get
    End Property
    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property PowerStatus2() As PowerStatuses
        Get
            Return m_PowerStatus
        End Get
    End Property
    Public Event AfterPowerStatusChangedEvent(ByVal caller As Object, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
    ''' <summary>
    ''' Expects m_PowerStatus to already hold the new status, because it compares prev against
    ''' PowerStatus2. It recalculates Dist for every train, works out whether the clock should run,
    ''' broadcasts the new status with the originating ServerCtx, and finally raises
    ''' AfterPowerStatusChangedEvent.
    ''' </summary>
    Protected Sub AfterPowerStatusChanged(ByVal prev As PowerStatuses, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        For Each T As Train In Trains
            T.Dist_CalcCurrent(False, False)
        Next
        ' Starting from the current clock state means that when neither rule below fires, the
        ' clock keeps running or stays stopped.
        Dim NewRunningState As Boolean = Clock_IsRunning
        ' Losing Status_9Rozlaczony stops the clock. Regaining it restarts the clock only when the
        ' emergency-stop rule is off, because otherwise that rule decides below.
        If Clock_StopIfDisconnected Then
            If prev <> PowerStatuses.Status_9Rozlaczony And PowerStatus2 = PowerStatuses.Status_9Rozlaczony Then
                NewRunningState = False
            ElseIf prev = PowerStatuses.Status_9Rozlaczony And PowerStatus2 <> PowerStatuses.Status_9Rozlaczony Then
                If Not Clock_StopIfEmergencyStop Then NewRunningState = True
            End If
        End If
        ' Evaluated after the disconnect rule, so it wins when both flags are set. Example with
        ' both flags on: going from Status_9Rozlaczony to Status_0Normalny, the first rule does
        ' nothing because this flag is set, and this rule sets True. Going from Status_0Normalny
        ' to Status_2PowerOff sets False.
        If Clock_StopIfEmergencyStop Then
            If prev = PowerStatuses.Status_0Normalny And PowerStatus2 <> PowerStatuses.Status_0Normalny Then
                NewRunningState = False
            ElseIf prev <> PowerStatuses.Status_0Normalny And PowerStatus2 = PowerStatuses.Status_0Normalny Then
                NewRunningState = True
            End If
        End If
        Clock_IsRunning = NewRunningState
        ' The broadcast carries PowerStatus2 and the ServerCtx that caused the change, so handlers
        ' of SRCPSever_SendToInfosEvent can tell which peer it came from.
        SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage( _
            IRemoteClient.ClientToServerMessage.Operations.ChangePower, PowerStatus2, Nothing), ServerCtx)
        RaiseEvent AfterPowerStatusChangedEvent(Me, ServerCtx)
    End Sub

    Public Event Status_WEdycji_PoZmianieEvent(ByVal caller As Object, ByVal arg As EventArgs)
    Private m_EditModeStatus As Boolean = True 'EditMode
    ''' <summary>
    ''' Entering edit mode clears the highlighted route and removes every timer entry flagged
    ''' StopOnEditModeOn, passing each the Engine_exEnterEditMode exception. Leaving edit mode does
    ''' neither. The change event fires on every assignment, even when the value is unchanged.
    ''' </summary>
    Public Property EditMode() As Boolean
        Get
            Return m_EditModeStatus
        End Get
        Set(ByVal Value As Boolean)
            ' Checked before any state changes, so a refused switch leaves the highlighted route
            ' and the timers as they were.
            If Value AndAlso isRemoteMode() Then Throw New ApplicationException("Can't switch to EditMode in RemoteMode!")
            If Value Then Me.Routes_Highlighted = Nothing
            Me.m_EditModeStatus = Value
            If Value Then _Timer.UsunWszystkie(Timer.TimerWpis.FlagList.StopOnEditModeOn, New ApplicationException(My.Resources.Engine_exEnterEditMode))
            ' Send waits until OnEditModeStatusChanged has run on the synchronization context.
            ' That handler calls CheckMainThread, so it throws if the context does not run on
            ' MainThread.
            Me.SynchContx.Send(AddressOf OnEditModeStatusChanged, New EventArgs())
        End Set
    End Property
    Protected Overridable Sub OnEditModeStatusChanged(ByVal arg As Object)
        CheckMainThread()
        RaiseEvent Status_WEdycji_PoZmianieEvent(Me, CType(arg, EventArgs))
    End Sub

    ''' <summary>
    ''' Secondary mode held in EditMode2. Setting it raises no event and does not touch EditMode.
    ''' </summary>
    Enum EditModes2     'TrybZaznaczaniaSkladu 
        Normal
        RouteSelecting      'waiting for the user to select a route
    End Enum

    Private m_EditMode2 As EditModes2
    Property EditMode2() As EditModes2
        Get
            Return m_EditMode2
        End Get
        Set(ByVal value As EditModes2)
            m_EditMode2 = value
        End Set
    End Property
    ''' <summary>
    ''' Exposed read-only through RunningTasks. RunningTask_Find scans this list in insertion order.
    ''' </summary>
    Friend m_RunningTasks As New ArrayList
    <ComponentModel.Browsable(False)> _
    ReadOnly Property RunningTasks() As ArrayList
        Get
            Return ArrayList.ReadOnly(m_RunningTasks)
        End Get
    End Property
    ''' <summary>
    ''' Returns the first task whose type is t or derives from it. The result is typed as TaskBase,
    ''' so callers cast it themselves, and it is Nothing when no task matches.
    ''' </summary>
    Public Function RunningTask_Find(Of t As TaskBase)() As TaskBase
        For Each x As TaskBase In m_RunningTasks
            If TypeOf x Is t Then Return x
        Next
        Return Nothing
    End Function

    Private m_Routes_Highlighted As Route
    ''' <summary>
    ''' In edit mode a route can be highlighted only by replacing one that is already highlighted.
    ''' Starting a highlight from Nothing throws NotSupportedException, while clearing is always
    ''' allowed.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Property Routes_Highlighted() As Route
        Get
            Return m_Routes_Highlighted
        End Get
        Set(ByVal value As Route)
            If value IsNot Nothing AndAlso EditMode AndAlso m_Routes_Highlighted Is Nothing Then
                Throw New NotSupportedException(My.Resources.Engine_PodswietleniePrzebieg_Err)
            End If
            ' The field is updated before either route's Highlighted_Update runs, so both the old
            ' and the new route see the new value. Assigning the same route again still refreshes
            ' it and raises the event.
            Dim prev As Route = m_Routes_Highlighted
            m_Routes_Highlighted = value
            If prev IsNot Nothing Then prev.Highlighted_Update()
            If m_Routes_Highlighted IsNot Nothing Then m_Routes_Highlighted.Highlighted_Update()
            OnRoutes_Hightlighted_AfterChanged(prev)
        End Set
    End Property
    Public Event Routes_Hightlighted_AfterChanged(ByVal caller As Object, ByVal arg As Routes_Hightlighted_AfterChanged_EventArg)
    ''' <summary>
    ''' The event argument carries only the previous route. Handlers read the new one from
    ''' Routes_Highlighted.
    ''' </summary>
    Protected Sub OnRoutes_Hightlighted_AfterChanged(ByVal prev As Route)
        Dim a As New Routes_Hightlighted_AfterChanged_EventArg
        a.PrevRoute = prev
        RaiseEvent Routes_Hightlighted_AfterChanged(Me, a)
    End Sub

    ''' <summary>
    ''' Compares the current thread with MainThread by reference.
    ''' </summary>
    Public Function IsMainThread() As Boolean
        Return System.Threading.Thread.CurrentThread Is MainThread
    End Function
    Public Sub CheckMainThread()
        If Not IsMainThread() Then Throw New ApplicationException("Function called from wrong thread!")
    End Sub

    ''' <summary>
    ''' Uses reference equality, so assigning the same train raises no CurrentTrainUI_AfterChanged
    ''' event.
    ''' </summary>
    Property CurrentTrainUI() As Train
        Get
            Return m_CurrentTrainUI
        End Get
        Set(ByVal value As Train)
            If Object.ReferenceEquals(value, m_CurrentTrainUI) Then Exit Property
            m_CurrentTrainUI = value
            RaiseEvent CurrentTrainUI_AfterChanged(Me, EventArgs.Empty)
        End Set
    End Property
    Private m_CurrentTrainUI As Train

    Public Event CurrentTrainUI_AfterChanged(ByVal caller As Object, ByVal arg As EventArgs)

    Public Event AskToBindNewTrainToBlock(ByVal block As Block, ByVal arg As EventArgs)
    ''' <summary>
    ''' Suppressed entirely while JestProfilowanie is True. Post queues OnAskToBindNewTrainToBlock2
    ''' on SynchContx and returns at once, so the caller continues before any handler runs, unlike
    ''' the blocking Send used by EditMode.
    ''' </summary>
    Friend Sub OnAskToBindNewTrainToBlock(ByVal Block As Block)
        If Me.JestProfilowanie Then Exit Sub
        Me.SynchContx.Post(AddressOf OnAskToBindNewTrainToBlock2, Block)
    End Sub
    Private Sub OnAskToBindNewTrainToBlock2(ByVal Block As Block)
        RaiseEvent AskToBindNewTrainToBlock(Block, EventArgs.Empty)
    End Sub
End Class
