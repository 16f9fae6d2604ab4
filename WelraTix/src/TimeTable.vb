' Runs one automatic timetable: an ordered list of nodes that the engine works through while the
' timetable is running. DoSTART, DoPAUSE and DoSTOP move the timetable between Stopped, Paused and
' Running, and keep a running time that leaves out paused periods. The engine calls OnEvery01Sek
' on each tick and OnTrainArriveOnBlock when a train is detected; these advance CurrItem once its
' time condition is met. A FromBlockToBlock node makes DoDEPARTURE pick a start block and a
' weighted random route, and the route is set asynchronously. ZakonczonoUstawianiePrzebiegu then
' starts the train and moves to the next node, and errors go through OnError according to the
' node's ErrorMode.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports CydaRio

''' <summary>
''' Ustawienie akcji automatycznych
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class TimeTable
    Inherits Util_BindingList_ItemBase
    Implements ISerializable

    ''' <summary>
    ''' Lista rozkładów, do której należy ten rozkład
    ''' </summary>
    Private _Parent As TimeTable_List
    ''' <summary>
    ''' Owning list, set by either constructor; Engine and OnListItemChanged reach the engine and
    ''' the list through it.
    ''' </summary>
    ReadOnly Property Parent() As TimeTable_List
        Get
            Return _Parent
        End Get
    End Property

    ReadOnly Property Engine() As DccEngine
        Get
            Return Parent.Engine
        End Get
    End Property

    ReadOnly Property Self As TimeTable
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Nazwa rozkładu
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Name As String
    Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            ' Returning early on an equal value means no change events fire and the engine is not
            ' marked dirty when nothing changed.
            If value = m_Name Then Return
            OnPropertyChanging("Name")
            m_Name = value
            OnPropertyChanged("Name")
            ' Only edited, persisted settings call SetDirty; runtime state such as Status or
            ' CurrItem only notifies the parent list.
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' po zakończeniu powtarza od nowa
    ''' </summary>
    ''' <remarks></remarks>
    Private m_RestartAfterFinish As Boolean
    Property RestartAfterFinish() As Boolean
        Get
            Return m_RestartAfterFinish
        End Get
        Set(ByVal value As Boolean)
            If value = m_RestartAfterFinish Then Return
            OnPropertyChanging("RestartAfterFinish")
            m_RestartAfterFinish = value
            OnPropertyChanged("RestartAfterFinish")
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' klawiz uruchomienia rozkładu
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Start_Key As Integer
    Property Start_Key() As Integer
        Get
            Return m_Start_Key
        End Get
        Set(ByVal value As Integer)
            If m_Start_Key = value Then Return
            OnPropertyChanging("Start_Key")
            m_Start_Key = value
            OnPropertyChanged("Start_Key")
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' klawisze uruchomienia rozkładu
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Start_Modifiers As Integer
    Property Start_Modifiers() As Integer
        Get
            Return m_Start_Modifiers
        End Get
        Set(ByVal value As Integer)
            If m_Start_Modifiers = value Then Return
            OnPropertyChanging("Start_Modifiers")
            m_Start_Modifiers = value
            OnPropertyChanged("Start_Modifiers")
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' klawiz zatrzymania rozkładu
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Stop_Key As Integer
    Property Stop_Key() As Integer
        Get
            Return m_Stop_Key
        End Get
        Set(ByVal value As Integer)
            If m_Stop_Key = value Then Return
            OnPropertyChanging("Stop_Key")
            m_Stop_Key = value
            OnPropertyChanged("Stop_Key")
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' klawisze zatrzymania rozkładu
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Stop_Modifiers As Integer
    Property Stop_Modifiers() As Integer
        Get
            Return m_Stop_Modifiers
        End Get
        Set(ByVal value As Integer)
            If m_Stop_Modifiers = value Then Return
            OnPropertyChanging("Stop_Modifiers")
            m_Stop_Modifiers = value
            OnPropertyChanged("Stop_Modifiers")
            SetDirty()
        End Set
    End Property

    ''' <summary>opis tego co robi rozkład itd</summary>
    Private m_UserDesciption As String
    ''' <summary>
    ''' opis tego co robi rozkład itd
    ''' </summary>
    ''' <remarks></remarks>
    Property UserDesciption() As String
        Get
            Return m_UserDesciption
        End Get
        Set(ByVal value As String)
            If m_UserDesciption = value Then Return
            OnPropertyChanging("UserDesciption")
            m_UserDesciption = value
            OnPropertyChanged("UserDesciption")
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' Elementy rozkładu
    ''' </summary>
    ''' <remarks></remarks>
    Private _Nodes As New TimeTableNode_List(Me)
    ''' <summary>
    ''' The node list is created with this timetable as its owner, and its ListChanged event is
    ''' hooked in both constructors so that deleting the current node is handled.
    ''' </summary>
    ReadOnly Property Nodes() As TimeTableNode_List
        Get
            Return _Nodes
        End Get
    End Property

    ''' <summary>
    ''' Stan rozkładu
    ''' </summary>
    Private m_Status As Statuses
    Property Status() As Statuses
        Get
            Return m_Status
        End Get
        Private Set(ByVal value As Statuses)
            ' The setter is private, so the status changes only through DoSTART, DoPAUSE, DoSTOP
            ' and the departure flow in this class.
            If m_Status = value Then Return
            OnPropertyChanging("Status")
            m_Status = value
            OnPropertyChanged("Status")
            OnListItemChanged()
            ' A stopped timetable forgets its last train, so StartStopLastTrain has nothing to act
            ' on until a new departure sets m_LastTrain again.
            If value = Statuses.Stopped Then m_LastTrain = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Czas uruchomienia rozkładu
    ''' </summary>
    Private m_StartTime As DateTime?
    Property StartTime() As DateTime?
        Get
            Return m_StartTime
        End Get
        Friend Set(ByVal value As DateTime?)
            ' Comparing HasValue first catches changes between Nothing and a value; the lifted <>
            ' yields Nothing when either side is empty, and OrElse treats that as False.
            If m_StartTime.HasValue <> value.HasValue OrElse m_StartTime <> value Then
                OnPropertyChanging("StartTime")
                m_StartTime = value
                OnPropertyChanged("StartTime")
                OnListItemChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Czas działania rozkładu (bez pauz)
    ''' </summary>
    Private m_RunningTime As TimeSpan?
    Property RunningTime() As TimeSpan?
        Get
            Return m_RunningTime
        End Get
        Friend Set(ByVal value As TimeSpan?)
            If m_RunningTime.HasValue <> value.HasValue OrElse m_RunningTime <> value Then
                OnPropertyChanging("RunningTime")
                m_RunningTime = value
                OnPropertyChanged("RunningTime")
                OnListItemChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clock time when the current running period began; it is reset on each start and resume so
    ''' paused time is never counted.
    ''' </summary>
    Private m_LastStartTime As DateTime?
    ''' <summary>
    ''' Running time collected before the current period; DoSTART sets it to zero and DoPAUSE
    ''' freezes the total into it.
    ''' </summary>
    Private m_PrevRunningTime As TimeSpan?

    Private Sub RunningTime_Calculate()
        ' All three values must be present; otherwise RunningTime keeps its last value.
        If m_PrevRunningTime.HasValue AndAlso Engine IsNot Nothing AndAlso m_LastStartTime.HasValue Then
            ' Example: 5 minutes collected earlier, resumed at 10:00:00, clock at 10:02:30, giving
            ' 00:07:30.
            RunningTime = m_PrevRunningTime.Value + (Engine.Clock_CurrTime - m_LastStartTime)
        End If
    End Sub

    ''' <summary>
    ''' Prefix added to <see cref="TimeTableNode.ErrorDesc"/> of <see cref="CurrItem"/>.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Const CurrItem_SELECTOR As String = "<= "

    ''' <summary>
    ''' Aktualny element rozkładu
    ''' </summary>
    ''' <remarks>Każda zmiana wartości <b>sama</b> wywołuje OnPropertyChanged i OnDescriptionChanged</remarks>
    Private m_CurrItem As TimeTableNode
    ''' <summary>
    ''' Setting the current node also moves the CurrItem_SELECTOR marker from the old node's
    ''' ErrorDesc to the new one, so the node list shows which node is active.
    ''' </summary>
    Property CurrItem() As TimeTableNode
        Get
            Return m_CurrItem
        End Get
        Set(ByVal value As TimeTableNode)
            If value Is m_CurrItem Then Return
            Dim OldItem = m_CurrItem
            OnPropertyChanging("CurrItem")
            m_CurrItem = value
            OnPropertyChanged("CurrItem")
            OnListItemChanged()
            OnDescriptionChanged()
            If OldItem IsNot Nothing Then
                ' The null-conditional call gives Nothing when ErrorDesc is Nothing, and
                ' GetValueOrDefault turns that into False, so an empty description is left alone.
                If (OldItem.ErrorDesc?.StartsWith(CurrItem_SELECTOR)).GetValueOrDefault Then
                    ' Example: "<= Block A" becomes "Block A" once the node is no longer current.
                    OldItem.ErrorDesc = OldItem.ErrorDesc.Substring(CurrItem_SELECTOR.Length)
                End If
            End If
            If m_CurrItem IsNot Nothing Then
                ' The check prevents a second prefix when the same node becomes current again. An
                ' ErrorDesc of Nothing becomes just the marker.
                If m_CurrItem.ErrorDesc Is Nothing OrElse m_CurrItem.ErrorDesc.StartsWith(CurrItem_SELECTOR) = False Then
                    m_CurrItem.ErrorDesc = CurrItem_SELECTOR & m_CurrItem.ErrorDesc
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Handles deletion of the current node. The node that moved into the deleted index becomes
    ''' current, or Nothing if the last node was removed.
    ''' </summary>
    Private Sub Nodes_OnDelete(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        If e.ListChangedType <> ListChangedType.ItemDeleted Then Return
        ' If the current node is still in the list, some other node was deleted and nothing needs
        ' to change.
        If Me.CurrItem Is Nothing OrElse Nodes.IndexOf(Me.CurrItem) >= 0 Then Return   'exists

        ' Example: with three nodes and the current one at index 1 deleted, NewIndex is 1 and
        ' Count is 2, so the node formerly third becomes current.
        If e.NewIndex < Nodes.Count Then
            CurrItem = Nodes.Item(e.NewIndex)
        Else
            CurrItem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Short status text for display: "-" while paused, and "number: time: text" for the current
    ''' node while running or departing, where the number is 1-based. It is empty otherwise.
    ''' </summary>
    ReadOnly Property Description As String
        Get
            Dim ret = ""
            If Status = Statuses.Paused Then
                ret = "-"
            ElseIf Status = Statuses.Running OrElse Status = Statuses.Departuring Then
                If CurrItem IsNot Nothing Then
                    ' An ErrorDesc, which also holds the route being driven or the last error,
                    ' takes precedence over the node's own description.
                    If String.IsNullOrEmpty(CurrItem.ErrorDesc) Then
                        ret = Nodes.IndexOf(CurrItem) + 1 & ": " & CurrItem.Time.ToLongTimeString & ": " & CurrItem.Description
                    Else
                        ret = Nodes.IndexOf(CurrItem) + 1 & ": " & CurrItem.Time.ToLongTimeString & ": " & CurrItem.ErrorDesc
                    End If
                End If
            End If
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Raises only the change notification; Description is always computed again from Status and
    ''' CurrItem.
    ''' </summary>
    Public Sub OnDescriptionChanged()
        OnPropertyChanged("Description")
    End Sub

    ''' <summary>
    ''' Ostatnio uruchomiony pociąg
    ''' </summary>
    Public m_LastTrain As Train
    ReadOnly Property LastTrain As Train
        Get
            Return m_LastTrain
        End Get
    End Property

    ''' <summary>
    ''' Untyped entry point for callers holding the request as Object; the DirectCast throws if the
    ''' argument is not a TimeTableInfo.
    ''' </summary>
    Public Sub Change(info As Object)
        Me.Change(DirectCast(info, TimeTable.TimeTableInfo))
    End Sub

    <Browsable(False)> _
    Public Sub Change(info As TimeTableInfo)
        ' Pause is requested with OnlyRunning True, so a Pause request never resumes an already
        ' paused timetable. Neither Start nor Pause touches the last train.
        Select Case info.NewState
            Case TimeTableInfo.TimeTableStates.Start
                DoSTART(False)
            Case TimeTableInfo.TimeTableStates.Pause
                DoPAUSE(True, False)
            Case TimeTableInfo.TimeTableStates.Stop
                DoSTOP()
            Case Else
                Throw New ApplicationException("Unknown new Timetable state: " & CInt(info.NewState))
        End Select 'info.NewState
        ' The callback runs after the state change. The Do methods log their own exceptions, so it
        ' also runs after a failed start.
        If info.callback IsNot Nothing Then
            info.callback.CallCallback()
        End If
    End Sub

    Public Sub New(ByVal Parent As TimeTable_List)
        ' Engine and OnListItemChanged both go through Parent, so a timetable without a list is
        ' rejected here.
        If Parent Is Nothing Then Throw New ArgumentException("Parent can't be null!")
        Me._Parent = Parent

        AddHandler Nodes.ListChanged, AddressOf Nodes_OnDelete
    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' The stored version number decides which later fields are present: UserDesciption from
        ' version 2 and RestartAfterFinish from version 3. Older data keeps the defaults.
        Dim Wersja As Integer = info.GetInt32("Wersja")
        _Parent = DirectCast(info.GetValue("Parent", GetType(TimeTable_List)), TimeTable_List)

        m_Name = info.GetString("Name")
        ' The deserialized node list replaces the one created by the field initializer, so the
        ' delete handler must be attached to this new instance.
        _Nodes = DirectCast(info.GetValue("Nodes", GetType(TimeTableNode_List)), TimeTableNode_List)

        m_Start_Key = info.GetInt32("Start_Key")
        m_Start_Modifiers = info.GetInt32("Start_Modifiers")
        m_Stop_Key = info.GetInt32("Stop_Key")
        m_Stop_Modifiers = info.GetInt32("Stop_Modifiers")

        If Wersja >= 2 Then m_UserDesciption = info.GetString("UserDesciption")
        If Wersja >= 3 Then m_RestartAfterFinish = info.GetBoolean("RestartAfterFinish")

        ' RemoveHandler before AddHandler keeps the handler from being registered twice on the
        ' same list.
        RemoveHandler Nodes.ListChanged, AddressOf Nodes_OnDelete
        AddHandler Nodes.ListChanged, AddressOf Nodes_OnDelete

    End Sub

    ''' <summary>
    ''' Writes every persisted setting and always tags it as version 3, matching the newest branch
    ''' of the deserialization constructor. Runtime state such as Status, times and CurrItem is not
    ''' stored.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("Parent", Parent)
        info.AddValue("Name", m_Name)
        info.AddValue("Nodes", Nodes)
        info.AddValue("Start_Key", m_Start_Key)
        info.AddValue("Start_Modifiers", m_Start_Modifiers)
        info.AddValue("Stop_Key", m_Stop_Key)
        info.AddValue("Stop_Modifiers", m_Stop_Modifiers)

        info.AddValue("UserDesciption", m_UserDesciption)
        info.AddValue("RestartAfterFinish", m_RestartAfterFinish)
        info.AddValue("Wersja", 3)
    End Sub

#Region "DoSTART / DoPAUSE / DoSTOP"

    ''' <summary>Sprawdza czy timetable jest poprawny (czy czasy są posortowane itd). Jak nie, zgłasza wyjątek</summary>
    Private Sub CheckTimeTable()
        ' ClockTime and StartTime nodes are checked separately, each against the previous node of
        ' the same mode; WaitTime nodes are not ordered.
        Dim LastClockTime As DateTime?
        Dim LastStartTime As DateTime?
        ' 1-based node number used in the error messages.
        Dim NumerItemu = 0
        For Each li In Nodes
            NumerItemu += 1

            'Czy kolejność czasów jest OK?
            Select Case li.TimeMode
                Case TimeTableNode.TimeModes.ClockTime
                    If LastClockTime.HasValue Then
                        ' Times must strictly increase, so two ClockTime nodes with the same time
                        ' also fail validation.
                        If li.Time <= LastClockTime.Value Then
                            Throw New ApplicationException(
                                 String.Format(My.Resources.TimeTable_Check_WrongClockTime, NumerItemu))
                        End If
                    End If
                    LastClockTime = li.Time
                Case TimeTableNode.TimeModes.StartTime
                    If LastStartTime.HasValue Then
                        If li.Time <= LastStartTime.Value Then
                            Throw New ApplicationException(
                                 String.Format(My.Resources.TimeTable_Check_WrongStartTime, NumerItemu))
                        End If
                    End If
                    LastStartTime = li.Time
            End Select

            Dim i As Integer

            'remove disposed blocks
            For i = li.StartBlocks.Count - 1 To 0 Step -1
                If li.StartBlocks.Item(i).Block Is Nothing Then li.StartBlocks.RemoveAt(i)
            Next i

            For i = li.EndBlocks.Count - 1 To 0 Step -1
                If li.EndBlocks.Item(i).Block Is Nothing Then li.EndBlocks.RemoveAt(i)
            Next i

            Select Case li.Type
                Case TimeTableNode.Types.StartTimeTable
                    ' A StartTimeTable node must name the timetable it controls; OnEvery01Sek
                    ' relies on this.
                    If li.TimeTableRef Is Nothing Then
                        Throw New ApplicationException(
                             String.Format(My.Resources.TimeTable_Check_MissingTimeTableRef, NumerItemu))
                    End If
            End Select

        Next 'For Each li In Nodes
    End Sub

    ''' <summary>Zaczynanie od Pauzy lub od zatrzymania</summary>
    Public Sub DoSTART(ByVal AlsoTrain As Boolean)
        ' Exceptions, including validation failures from CheckTimeTable, are logged under the
        ' timetable's name and leave the status as it was.
        Try
            Select Case Status
                Case Statuses.Stopped
                    ' An empty timetable cannot start and stays Stopped.
                    If Nodes.Count <= 0 Then Return
                    ' Clears times and error text left from an earlier run before validating, so
                    ' Description and the start logic see a fresh node list.
                    For Each li In Nodes
                        'zerowanie gdyby coś wisiało, np. z poprzedniego razu
                        li.ArrivalTime = Nothing
                        li.DepartureTime = Nothing
                        li.ErrorDesc = Nothing
                    Next 'For Each li In Nodes
                    CheckTimeTable()
                    ' One clock reading is used for StartTime, the first running period and every
                    ' arrival time set below, so they all agree.
                    Dim tt As Date = Engine.Clock_CurrTime
                    StartTime = tt
                    m_LastStartTime = tt
                    m_PrevRunningTime = TimeSpan.Zero

                    'start
                    For Each li In Nodes
                        ' StartTimeTable nodes get an arrival time and the scan goes on. The first
                        ' block-type node ends the scan, whatever its position.
                        Select Case li.Type
                            Case TimeTableNode.Types.StartTimeTable
                                li.ArrivalTime = tt
                            Case TimeTableNode.Types.FromBlockToBlock, _
                                    TimeTableNode.Types.WaitForTrainInBlock
                                Dim ZaczynaODepartureNaWykryjBlocku = False
                                ' The choice uses the start blocks of the first node, not of the
                                ' node reached by the scan.
                                For Each bl In Nodes.Item(0).StartBlocks
                                    If bl.Block IsNot Nothing AndAlso bl.Block.CurrentTrain IsNot Nothing Then
                                        ZaczynaODepartureNaWykryjBlocku = True
                                        Exit For 'For Each bl
                                    End If
                                Next 'For Each bl

                                'jeżeli startowy blok FromBlockToBlock ma pociag to ustawiamy mu arrivaltime na Start
                                If ZaczynaODepartureNaWykryjBlocku = False Then Exit For 'For Each li In Nodes
                                Nodes.Item(0).ArrivalTime = tt
                                Exit For 'For Each li In Nodes
                        End Select 'li.Type
                    Next 'For Each li In Nodes
                    ' The first node becomes current, and the CurrItem setter marks it with the
                    ' selector prefix.
                    CurrItem = Nodes.Item(0)
                    Status = Statuses.Running
                    ' Right after start this gives a running time of about zero, because
                    ' m_PrevRunningTime is zero and m_LastStartTime was just set.
                    RunningTime_Calculate()
                Case Statuses.Paused
                    Status = Statuses.Running
                    ' Resuming starts a new running period; m_PrevRunningTime keeps the total
                    ' frozen by DoPAUSE, so the paused interval is excluded.
                    m_LastStartTime = Engine.Clock_CurrTime
                    If AlsoTrain Then StartStopLastTrain(False)
            End Select
        Catch ex As Exception
            Engine.Log_Exception(ex, Name)
        End Try
    End Sub

    ''' <summary>Pauza rozkładu</summary>
    ''' <param name="OnlyRunning">Gdy False, pauza na zapauzowanym rozkładzie wznawia go</param>
    Public Sub DoPAUSE(ByVal OnlyRunning As Boolean, ByVal AlsoTrain As Boolean)
        Try
            ' A Departuring timetable matches neither branch, so it cannot be paused until the
            ' route callback returns it to Running.
            If Status = Statuses.Running Then
                Status = Statuses.Paused
                ' Updates RunningTime to the moment of pausing and then freezes it as the base for
                ' the next period.
                RunningTime_Calculate()
                m_PrevRunningTime = RunningTime
                ' With AlsoTrain, the last started train is emergency-stopped too; resuming with
                ' AlsoTrain releases it.
                If AlsoTrain Then StartStopLastTrain(True)
            ElseIf OnlyRunning = False AndAlso Status = Statuses.Paused Then
                DoSTART(AlsoTrain)
            End If
        Catch ex As Exception
            Engine.Log_Exception(ex, Name)
        End Try
    End Sub

    ''' <summary>Zatrzymanie rozkładu</summary>
    Public Sub DoSTOP()
        Try
            ' Running time is brought up to date only while it is still advancing, so a paused
            ' total is not increased by the time spent paused.
            If Status <> Statuses.Paused AndAlso Status <> Statuses.Stopped Then RunningTime_Calculate()
            ' Setting Stopped also clears LastTrain. Nodes and CurrItem are kept until the next
            ' DoSTART resets them.
            Status = Statuses.Stopped
        Catch ex As Exception
            Engine.Log_Exception(ex, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Zatrzymuje LUB STARTUJE ostatni uruchomiony pociąg rozkładu
    ''' </summary>
    Private Sub StartStopLastTrain(ByVal DoStop As Boolean)
        ' Called with DoStop True to stop the train and False to release it again.
        If LastTrain Is Nothing Then Return

        With LastTrain
            Call .Update(True, False, Nothing, Nothing)  'zaktualizuj (jeżeli już jest właczona automatyka to będziemy w lepszym stanie)
            ' When the train already has the requested EmergencyStop state, nothing is sent.
            If .EmergencyStop = DoStop Then Return
            .EmergencyStop = DoStop
            ' The change is sent asynchronously; StartStopLastTrain_Done is run through the
            ' engine's synchronization context when it finishes.
            .SendLocChanges(Train.SendChanges_Flags.EmergencyStop, New EndOfJobCallback(AddressOf StartStopLastTrain_Done, Engine.SynchContx), Nothing)
        End With
    End Sub

    ''' <summary>
    ''' Only reports a failure of the emergency stop request; success needs no further action.
    ''' </summary>
    Private Sub StartStopLastTrain_Done(ByVal ret As Object, ByVal callback As EndOfJobCallback)
        If callback Is Nothing Then Return
        If callback.WasException Is Nothing Then Return
        If Engine Is Nothing Then Return
        Engine.Log_Exception(callback.WasException, "Engine: ")
    End Sub

    ''' <summary>
    ''' Procedura wywoływana cyklicznie przez Engine
    ''' </summary>
    ''' <returns>Czy wyjechał startowy blok (aby pociąg/reservacja nie uciekła z maszynowni)</returns>
    ''' <remarks></remarks>
    Friend Function OnEvery01Sek(ByVal CurrClockTime As DateTime, ByVal Sec1 As Boolean) As Boolean
        ' Processes as many due nodes as possible in one tick. StartTimeTable and
        ' WaitForTrainInBlock nodes advance and the loop continues, while a FromBlockToBlock node
        ' ends the loop after one departure attempt.
        Try
            'liczymy czas
            If Status = Statuses.Running Then
                ' Running time is refreshed only on ticks flagged as a full second, not on every
                ' call.
                If Sec1 Then Call RunningTime_Calculate()
            End If

            Dim ReturnCzyWyjechalPierwszyBlok = False
            Do
                ' A node is only considered once it has an arrival time or may run without waiting
                ' for one. Any status other than Running, including Departuring, also stops the
                ' loop.
                If Status <> Statuses.Running OrElse CurrItem Is Nothing OrElse (CurrItem.ArrivalTime Is Nothing And CurrItem.TryWithoutStop = False) Then Exit Do   'wychodzimy z Loop

                Dim lastDateCzyTimeTrue = False
                Select Case CurrItem.TimeMode
                    Case TimeTableNode.TimeModes.ClockTime
                        ' The clock is reduced to its time of day on 1 January of year 1 before
                        ' comparing, so only the hour, minute and second of the node's Time
                        ' matter.
                        If CurrItem.Time <= New Date(1, 1, 1, CurrClockTime.Hour, CurrClockTime.Minute, CurrClockTime.Second) Then lastDateCzyTimeTrue = True
                    Case TimeTableNode.TimeModes.StartTime
                        ' The node's time of day is used as an offset. Example: started at
                        ' 10:00:00 with a node time of 00:05:00, the node becomes due at 10:05:00.
                        Dim ItemWait = New TimeSpan(CurrItem.Time.Hour, CurrItem.Time.Minute, CurrItem.Time.Second)
                        If StartTime IsNot Nothing Then
                            If StartTime.Value.Add(ItemWait) <= CurrClockTime Then lastDateCzyTimeTrue = True
                        End If
                    Case TimeTableNode.TimeModes.WaitTime
                        Dim ItemWait = New TimeSpan(CurrItem.Time.Hour, CurrItem.Time.Minute, CurrItem.Time.Second)
                        If CurrItem.ArrivalTime IsNot Nothing Then
                            ' The wait is counted from the node's arrival. Example: arrival at
                            ' 10:03:00 and a 00:01:30 wait makes it due at 10:04:30.
                            If CurrItem.ArrivalTime.Value.Add(ItemWait) <= CurrClockTime Then lastDateCzyTimeTrue = True
                        ElseIf CurrItem.TryWithoutStop Then
                            lastDateCzyTimeTrue = True
                        End If
                    Case Else
                        Throw New ApplicationException("Unknown Item.TimeMode: " & CInt(CurrItem.TimeMode))
                End Select

                If lastDateCzyTimeTrue = False Then Exit Do   'wychodzimy z Loop

                Select Case CurrItem.Type
                    Case TimeTableNode.Types.FromBlockToBlock
                        ' The result tells the engine whether a departure was set in motion. The
                        ' status becomes Departuring on success, which ends further processing
                        ' until the route callback.
                        ReturnCzyWyjechalPierwszyBlok = DoDEPARTURE()
                        Exit Do
                    Case TimeTableNode.Types.StartTimeTable
                        If CurrItem.TimeTableRef IsNot Nothing Then
                            CurrItem.DepartureTime = CurrClockTime
                            Select Case CurrItem.TimeTable_Operation
                                Case TimeTableNode.TimeTable_Operations.Operation_Start
                                    ' Pause is applied with OnlyRunning True, so this node never
                                    ' resumes a paused timetable; Stop works from any state.
                                    CurrItem.TimeTableRef.DoSTART(False)
                                Case TimeTableNode.TimeTable_Operations.Operation_Pause
                                    CurrItem.TimeTableRef.DoPAUSE(True, False)
                                Case TimeTableNode.TimeTable_Operations.Operation_Stop
                                    CurrItem.TimeTableRef.DoSTOP()
                                Case Else
                                    Throw New ApplicationException("Unknown Item.TimeTable_Operation: " & CInt(CurrItem.TimeTable_Operation))
                            End Select 'CurrItem.TimeTable_Operation
                        End If
                        ' Advancing happens even when TimeTableRef is missing, so such a node is
                        ' passed over.
                        MoveCurrToNext()
                    Case TimeTableNode.Types.WaitForTrainInBlock
                        MoveCurrToNext()
                    Case Else
                        Throw New ApplicationException("Unknown Item.Type: " & CInt(CurrItem.Type))
                End Select
            Loop

            Return ReturnCzyWyjechalPierwszyBlok
        Catch ex As Exception
            Engine.Log_Exception(ex, Name)
        End Try
        ' Reached only after a logged exception; Nothing converts to False.
        Return Nothing
    End Function

#Region "Train Arrive"
    ''' <summary>
    ''' Ustawia CurrItem.ArrivalTime na bieżący czas - jeżeli się wykryło pociąg na bloku.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub OnTrainArriveOnBlock(ByVal CurrClockTime As DateTime)
        ' Records only the first arrival for the current node; later detections leave ArrivalTime
        ' unchanged.
        Try
            If CurrItem Is Nothing Then Exit Sub
            If CurrItem.ArrivalTime IsNot Nothing Then Exit Sub
            CurrItem.ArrivalTime = CurrClockTime
            ' A WaitForTrainInBlock node is checked at once, passing False so the running time is
            ' not recomputed out of its one-second rhythm.
            If CurrItem.Type = TimeTableNode.Types.WaitForTrainInBlock Then
                'Od razu, nie czekać następną sekundę na OnEvery01Sek()
                OnEvery01Sek(Engine.Clock_CurrTime, False)
            End If
        Catch ex As Exception
            Engine.Log_Exception(ex, Name)
        End Try
    End Sub
#End Region

#End Region


#Region "Sekwecje radnomowe"

    ''' <summary>
    ''' Start block chosen by DoDEPARTURE. It is read later by the asynchronous
    ''' ZakonczonoUstawianiePrzebiegu, so it must stay set until that callback runs.
    ''' </summary>
    Private StartBlock As TimeTableBlock

    ''' <summary>
    ''' Chooses a start block, collects free target cells, finds candidate routes and draws one
    ''' weighted by preference. It then switches to Departuring and asks the engine to set the
    ''' route, returning True only when that request was made.
    ''' </summary>
    Private Function DoDEPARTURE() As Boolean
        ' Without start or end blocks no departure is possible; this returns False without calling
        ' OnError.
        If CurrItem Is Nothing OrElse CurrItem.StartBlocks.Count = 0 OrElse CurrItem.EndBlocks.Count = 0 Then Return False

        StartBlock = Nothing
        ' Wraps an index that may point past the end after start blocks were removed.
        If CurrItem.NextStartBlockNo >= CurrItem.StartBlocks.Count Then CurrItem.NextStartBlockNo = 0
        Dim Start = CurrItem.NextStartBlockNo
        ' Round-robin search that begins at the stored index and stops after one full cycle.
        ' Example: three blocks, index 1, block 1 rejected and block 2 accepted gives index 3,
        ' which wraps to 0 on the next call.
        Do
            Dim bl = CurrItem.StartBlocks(CurrItem.NextStartBlockNo)
            If CzyDobryKandydatNaWyjazd(CurrItem, bl) Then
                CurrItem.NextStartBlockNo += 1
                StartBlock = bl
                Exit Do
            End If

            CurrItem.NextStartBlockNo += 1
            If CurrItem.NextStartBlockNo >= CurrItem.StartBlocks.Count Then CurrItem.NextStartBlockNo = 0
        Loop Until CurrItem.NextStartBlockNo = Start

        If StartBlock Is Nothing Then
            OnError(My.Resources.TimeTable_NoExitBlocks)
            Return False
        End If

        ' Shows the chosen start block in the node's description while the route is being
        ' searched.
        CurrItem.ErrorDesc = StartBlock.Block.Name

        '-----------------------
        'Ustalamy komórki docelowe
        Dim DocelowyCells As New List(Of Route.CreateToMultiCells_DestinationCells)
        For Each bl In CurrItem.EndBlocks
            If CzyDobryKandydatNaWjazd(bl) = False Then Continue For

            ' A turntable target is added once for each corner it can be entered from, so the
            ' route search may reach it from any side.
            If (bl.Block.IsWithoutCells = False) AndAlso TypeOf (bl.Block.Cells(0)) Is Turntable Then
                'KONCOWKA ZAWIERA TURNTABLE
                'musimy się przebić przez WSYSTKIE KĄTY PLATFORMY
                Dim Obcad = CType(bl.Block.Cells(0), Turntable)
                Dim Wszystkie_katy = Obcad.GetAllCorners
                For Each li In Wszystkie_katy
                    DocelowyCells.Add( _
                              New Route.CreateToMultiCells_DestinationCells With _
                              {.DocelowyElement = Obcad, .ZKierunku = li.Corner})
                Next 'For Each li
                Continue For
            End If
            ' An ordinary block is entered through the cell at its configured end, from the corner
            ' given by Cell_Corner.
            DocelowyCells.Add( _
                          New Route.CreateToMultiCells_DestinationCells With _
                          {.DocelowyElement = bl.Block.CellEnd(bl.BlockEnd),
                           .ZKierunku = bl.Block.Cell_Corner(bl.BlockEnd, True)})
        Next 'For Each bl In CurrItem.EndBlocks

        If DocelowyCells.Count = 0 Then
            OnError(My.Resources.AutoPrzejazdy_SzukajPrzebiegu_NoOutgoingBlocks)
            Return False
        End If

        Dim Przebieg = New Route(True, Engine)
        Dim cell = StartBlock.Block.CellEnd(StartBlock.BlockEnd)
        ' Route start: the cell at the start block's configured end, with the corners passed by
        ' Cell_Corner for that end.
        Dim node = New RouteNode(Przebieg, cell, StartBlock.Block.Cell_Corner(StartBlock.BlockEnd, False),
                                 StartBlock.Block.Cell_Corner(StartBlock.BlockEnd, True))
        Dim ret As New List(Of Route)
        ' Fills ret with every route found to any of the target cells; False means none could be
        ' built.
        Dim retb = Przebieg.CreateToMultiCells(DocelowyCells.ToArray, ret)
        If retb = False Then
            OnError(My.Resources.AutoPrzejazdy_SzukajPrzebiegu_CantFind)
            Return False
        End If

        'Mamy wszystkie możliwe przejazdy
        'Wychycamy jeden z nich
        'sumą preferencji
        Dim Max = 0
        For Each li In ret
            If li.Szukanie_SumaPreferencji > Max Then Max = li.Szukanie_SumaPreferencji
        Next 'For Each li In ret
        Dim SumaPreferencji = 0
        For Each li In ret
            SumaPreferencji += (Max - li.Szukanie_SumaPreferencji + 1)
        Next 'For Each li In ret
        ' Draws a value in the running total of weights. Example: sums 2 and 5 give Max 5 and
        ' weights 4 and 1, total 5. A draw of 1 to 4 picks the first route and 5 picks the second.
        SumaPreferencji = DccEngine.Rand(SumaPreferencji) + 1
        Dim DoWstawienia As Route = Nothing   'musi być na pewno coś ustawione
        For Each li In ret
            SumaPreferencji -= (Max - li.Szukanie_SumaPreferencji + 1)
            If SumaPreferencji <= 0 Then
                DoWstawienia = li
                Exit For
            End If
        Next 'For Each li In ret
        If (DoWstawienia Is Nothing) Then Throw New ApplicationException("Internal error: No course was draw")
        ' Description now shows the start block and the block holding the route's last cell.
        CurrItem.ErrorDesc = StartBlock.Block.Name & " => " & DoWstawienia.Nodes(DoWstawienia.Nodes.Count - 1).Cell.Block.Name

        ' Departuring keeps OnEvery01Sek from handling this node again while the route is being
        ' set.
        Status = Statuses.Departuring
        Dim cback = New EndOfJobCallback(AddressOf ZakonczonoUstawianiePrzebiegu, Engine.SynchContx)
        Engine.Routes_SetRoute(DoWstawienia, cback)

        Return True
    End Function

    ''' <summary>
    ''' Completion of the route request from DoDEPARTURE, run through the engine's synchronization
    ''' context; StartBlock still holds the block chosen there.
    ''' </summary>
    Private Sub ZakonczonoUstawianiePrzebiegu(ByVal sender As Object, ByVal arg As EndOfJobCallback)
        If arg.WasException IsNot Nothing Then
            Engine.Log_Exception(arg.WasException, Name)
            OnError(arg.WasException.Message)
            Return
        End If

        ' If the timetable was stopped in the meantime, the finished route is not used to start a
        ' train.
        If Status <> Statuses.Departuring Then Return

        Try
            ' Remembered so DoPAUSE and DoSTART with AlsoTrain can stop or release this train.
            m_LastTrain = StartBlock.Block.CurrentOrVirtualTrain
            If StartBlock.Block.RUN(Block.STARTInfo_Modes.StartTrain, StartBlock.BlockEnd, Name, Nothing) = False Then
                OnError(My.Resources.AutoPrzejazdy_UstawionoPrzebieg_CantStartEngine)
                Return
            End If

            'Wyjechał pociąg z pierwszej kratki
            Dim nod = StartBlock.TimeTableNode
            Dim tt As Date = Engine.Clock_CurrTime
            nod.DepartureTime = tt
            If nod.ArrivalTime Is Nothing Then nod.ArrivalTime = tt

            ' Advances only if the departing node is still current, since the node list may have
            ' changed while the route was being set.
            If CurrItem Is nod Then MoveCurrToNext()
            If Status = Statuses.Departuring Then Status = Statuses.Running

        Catch ex As Exception
            Engine.Log_Exception(ex, Name)
            If ex.InnerException IsNot Nothing Then
                OnError(ex.InnerException.Message)
            Else
                OnError(ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Moves to the next node. After the last node the timetable stops and, with
    ''' RestartAfterFinish, starts again from the first node with freshly cleared times.
    ''' </summary>
    Private Sub MoveCurrToNext()
        Dim index = Nodes.IndexOf(CurrItem)
        ' A current node that is no longer in the list, or Nothing, leaves everything as it is.
        If index < 0 Then Return
        index += 1
        If index < Nodes.Count Then
            CurrItem = Nodes.Item(index)
            Return
        End If

        DoSTOP()
        If RestartAfterFinish Then
            DoSTART(False)
        End If

    End Sub
#End Region

    ''' <summary>Oznacza że pojawił się błąd - nie można wyjechać, nie ma bloku docelowego itd</summary>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Private Sub OnError(ByVal msg As String)
        ' Leaving Departuring first lets OnEvery01Sek handle the current node again.
        If Status = Statuses.Departuring Then Status = Statuses.Running
        If CurrItem Is Nothing Then Exit Sub
        ' Overwrites any text, including the current-node prefix, with the error message.
        CurrItem.ErrorDesc = msg
        Select Case CurrItem.ErrorMode
            ' Wait keeps the node current, so the departure is tried again on the next tick that
            ' finds it due.
            Case TimeTableNode.ErrorModes.Wait
                If Status = Statuses.Departuring Then Status = Statuses.Running
            Case TimeTableNode.ErrorModes.SkipOnError
                MoveCurrToNext()
                If Status = Statuses.Departuring Then Status = Statuses.Running
            Case TimeTableNode.ErrorModes.StopOnError : DoSTOP()
        End Select 'CurrItem.ErrorMode
    End Sub


#Region "Warunki wyboru bloków"

    ''' <summary>
    ''' Czy blok jest dobrym kandydatem na blok startowy (czy z niego wyjedzie lokomotywa)
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CzyDobryKandydatNaWyjazd(ByVal node As TimeTableNode, ByVal b As TimeTableBlock) As Boolean
        ' Blocks without a Block, blocks without cells, reserved blocks and blocks held by
        ' ExclusiveToAutoRun are never used for a start.
        If b.Block Is Nothing OrElse b.Block.IsWithoutCells Then Return False
        If b.Block.CurrentReservation_IsPresent Then Return False

        'czy może być startem w normalnych warunkach
        If b.Block.ExclusiveToAutoRun IsNot Nothing Then Return False

        'Zwarty pociąg
        If b.Block.CurrentTrain IsNot Nothing AndAlso b.Block.PreviousBlock Is Nothing Then
            If b.Block.CurrentTrainStatus = Block.TrainStatuses.StopOrMissing Then GoTo 1
        End If

        'Pociąg w drodze
        If b.Block.CurrentTrain Is Nothing AndAlso b.Block.PreviousBlock IsNot Nothing AndAlso b.Block.NextBlock Is Nothing Then
            If b.Block.CurrentTrainStatus = Block.TrainStatuses.StopOrMissing AndAlso node.TryWithoutStop Then
                GoTo 1
            End If
        End If

        'czy pociąg jest w trakcie wyhamowania
        If b.Block.CurrentTrain IsNot Nothing AndAlso b.Block.PreviousBlock Is Nothing AndAlso b.Block.NextBlock Is Nothing Then
            If (b.Block.CurrentTrainStatus = Block.TrainStatuses.BeforeSlowDown OrElse
            b.Block.CurrentTrainStatus = Block.TrainStatuses.Breaking) AndAlso node.TryWithoutStop Then GoTo 1
        End If

        Return False

1:      If b.Block.CurrentOrVirtualTrain.CoalWaterOil_IsZero Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Czy blok jest dobrym kandydatem na blok docelowy - do niego, jako end_block wjedzie lokomotywa
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CzyDobryKandydatNaWjazd(ByVal b As TimeTableBlock) As Boolean
        If b.Block Is Nothing OrElse b.Block.IsWithoutCells Then Return False
        If b.Block.IsFree(True) = False Then Return False
        Return True
    End Function

#End Region

    <Browsable(False)> _
    Public Sub SetDirty()
        ' Marks the engine's data as changed and also refreshes the list entry.
        If Engine IsNot Nothing Then Engine.Dirty = True
        OnListItemChanged()
    End Sub

    <Browsable(False)> _
    Public Sub OnListItemChanged()
        If Parent IsNot Nothing Then
            Parent.OnItemChanged(Me)
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return Me.Name
    End Function

#Region "Description"

    ''' <summary>
    ''' Values are spaced rather than consecutive. Departuring is used only between DoDEPARTURE and
    ''' the route callback or OnError.
    ''' </summary>
    Enum Statuses As Integer
        Stopped = 0
        Paused = 100
        Running = 200

        Departuring = 250
    End Enum

#End Region


#Region "TimeTableInfo"

    ''' <summary>
    ''' Request passed to Change: the state to switch to and an optional callback run after the
    ''' switch.
    ''' </summary>
    Class TimeTableInfo
        Enum TimeTableStates As Integer
            Start = 0
            Pause = 100
            [Stop] = 200
        End Enum
        Public NewState As TimeTableStates

        Public callback As EndOfJobCallback
    End Class

#End Region

End Class
