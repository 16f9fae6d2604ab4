' Drives one automatic-running job that repeatedly picks a stopped train in one of its blocks,
' finds a route to another of its blocks, reserves and sets that route, and starts the train.
' START leads through Wykonaj_Inicjuj to a timer-driven cycle: Wykonaj_Poczatek chooses a
' departure block, SzukajPrzebiegu pushes a leg onto StosPrzebiegow and reserves its route, and
' Wykonaj_Runde extends the chain from the leg's end block when needed. UstawPrzebieg,
' ZakonczonoUstawianiePrzebiegu and UstawionoPrzebieg set each leg through the engine and finally
' start the trains, Wykonaj_NastepnyRaz schedules the next round, and Czysc drops the pending
' timer and all reservations. Settings are saved through ISerializable with a version number, and
' when an engine is attached, setting changes mark it dirty and raise ItemChanged on its AutoRun
' list. In remote mode START and CANCEL are forwarded to the server instead of being run locally.
Imports CydaRio
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Runtime.Serialization

<System.Serializable()> _
Public Class AutoRun
    Implements ISerializable
    ''' <summary>
    ''' Seconds between rounds: Wykonaj_NastepnyRaz adds this delay unless it is asked to run
    ''' without waiting.
    ''' </summary>
    Private Const EVERY_X_SEC As Integer = 3

    Private m_isRunning As Boolean
    Private m_Dzialam_OstatniRaz As Date
    Private m_Uwagi As String
    Private m_Engine As DccEngine
    ''' <summary>
    ''' Blocks, as AutoRun_Block entries, that this job may depart from and arrive at; departure
    ''' scans, route destinations and the accepted end block are all drawn from this list.
    ''' </summary>
    Friend m_Bloki As New OurArrayList
    Private m_Nazwa As String
    Private m_Jednorazowy As Boolean
    Private m_IgnoreWaitTime As Boolean
    Private m_MoznaZmieniacKierunek As Boolean = True
    Private m_ZmianaKierunku_MinIlBlokow As Integer
    Private m_ZmianaKierunku_MinIlSek As Integer
    Private m_Start_Key As Integer
    Private m_Start_Modifiers As Integer
    Private m_Stop_Key As Integer
    Private m_Stop_Modifiers As Integer

    ''' <summary>
    ''' Train-group filter used by CzyDobryKandydatNaWyjazd; its ListChanged event is hooked in both
    ''' constructors so edits mark the engine dirty.
    ''' </summary>
    Private m_TrainGroupProps As New AutoRun_TrainGroupProp_List(Me)

    ''' <summary>
    ''' Train chosen in Wykonaj_Inicjuj for the Jednorazowy mode; Wykonaj_Poczatek ends the job if
    ''' it is Nothing or no longer in a block.
    ''' </summary>
    Private AktLokomotywa As Train
    ''' <summary>
    ''' Index into m_Bloki of the last block tried in the round-robin mode; it persists across
    ''' rounds so each search resumes after the previous one.
    ''' </summary>
    Private AktNrBloku As Integer
    ''' <summary>
    ''' Pending timer entry for the next step; Czysc removes it from the engine timer so a stopped
    ''' job does not fire again.
    ''' </summary>
    Private m_Timer As Timer.TimerWpis

    Private CzekamyNaUstawieniePrzebiegu As Boolean

    ''' <summary>
    ''' One leg of a chained move: its start and end blocks, the candidate routes found for it, and
    ''' the index of the one drawn.
    ''' </summary>
    Private Class StosPrzebieg
        Public AutoBlokPocz As AutoRun_Block
        Public AutoBlokKon As AutoRun_Block
        Public BlokPocz As Block
        Public BlokKon As Block
        Public Przebiegi As New List(Of Route)
        Public WybranyPrzebieg As Integer = 0
    End Class
    ''' <summary>
    ''' Legs of the current round in order, the first starting at the departure block and each
    ''' further one at the previous leg's end block; Nothing between rounds.
    ''' </summary>
    Private StosPrzebiegow As ArrayList
    ''' <summary>
    ''' Index of the leg whose route is being set; UstawionoPrzebieg advances it and Wykonaj_RundeB
    ''' resumes with it.
    ''' </summary>
    Private Stos_AktNr As Integer

    '-------------------------PROPERTIES------------------------------------------------------------------------------------------------------
    Public Class AutoRunInfo
        Public NewState As AutorunStates
        Public callback As EndOfJobCallback

        Enum AutorunStates
            [Stop]
            Start
            Change = 100
        End Enum
    End Class
    ''' <summary>
    ''' Object-typed entry point that casts and forwards, so a value that is not an AutoRunInfo
    ''' throws an InvalidCastException and Nothing fails when NewState is read.
    ''' </summary>
    Public Sub Change(ByVal info As Object)
        Me.Change(CType(info, AutoRunInfo))
    End Sub
    <Browsable(False)> _
    Public Sub Change(ByVal info As AutoRunInfo) 'METHOD
        ' Start and Stop go through START and CANCEL, and START ignores a request while the job is
        ' already running; Change toggles by the current isRunning value.
        Select Case info.NewState
            Case AutoRunInfo.AutorunStates.Start
                Me.START(Nothing, Nothing)
            Case AutoRunInfo.AutorunStates.Stop
                Me.CANCEL(Nothing)
            Case AutoRunInfo.AutorunStates.Change
                If Me.isRunning Then Me.CANCEL(Nothing) Else Me.START(Nothing, Nothing)
            Case Else
                Throw New ApplicationException("Unknown new AutoRun state: " & info.NewState)
        End Select
        ' The callback runs once the request has been handled or forwarded, not when a remote
        ' server has confirmed it; an unknown state throws first and skips it.
        If Not info.callback Is Nothing Then info.callback.CallCallback()
    End Sub

    Property isRunning() As Boolean
        Get
            Return m_isRunning
        End Get
        Private Set(ByVal value As Boolean)
            ' The private setter goes through Dzialam_Set without a server context, so local state
            ' changes are also broadcast.
            Me.Dzialam_Set(value, Nothing)
        End Set
    End Property
    ''' <summary>
    ''' Updates the running flag only when it changes; a change refreshes this job's row in the
    ''' engine list and sends an AutoRun message with the new value through SRCPSever_SendToInfos,
    ''' passing on the server context it was given.
    ''' </summary>
    <Browsable(False)> _
    Public Overloads Sub Dzialam_Set(ByVal value As Boolean, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        If m_isRunning <> value Then
            m_isRunning = value
            InformujOZmianiach()
            If Me.Engine IsNot Nothing Then Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.AutoRun, Me, value, Nothing, Nothing), ServerCtx)
        End If
    End Sub
    ''' <summary>
    ''' Stops the job. In remote mode a local request is only sent to the server, and the flag
    ''' changes here only for a call whose context is marked isFromRemoteServer. Locally Czysc(True)
    ''' clears the flag, the pending timer and all leg reservations.
    ''' </summary>
    Public Sub CANCEL(ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        If Me.Engine IsNot Nothing AndAlso Engine.isRemoteMode Then
            If ServerCtx Is Nothing OrElse Not ServerCtx.isFromRemoteServer Then
                Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.AutoRun, Me, False, Nothing, Nothing))
            Else
                Dzialam_Set(False, ServerCtx)
            End If
        Else
            Me.Czysc(True)
        End If
    End Sub
    Public Sub START()
        START(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Starts the job if it is not running. WskazanyBlok, when given, is used only in the
    ''' Jednorazowy mode to take the train in that block, and it is carried in the remote message.
    ''' </summary>
    Public Sub START(ByVal WskazanyBlok As Block, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        If Not Me.isRunning Then
            If Me.Engine IsNot Nothing AndAlso Engine.isRemoteMode Then
                If ServerCtx Is Nothing OrElse Not ServerCtx.isFromRemoteServer Then
                    Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.AutoRun, Me, True, WskazanyBlok, Nothing))
                Else
                    Dzialam_Set(True, ServerCtx)
                End If
            Else
                ' The flag is set before Wykonaj_Inicjuj because its failure paths end through
                ' Wykonaj_Koniec, which clears it again, and later callbacks check isRunning
                ' before continuing.
                Me.isRunning = True
                Wykonaj_Inicjuj(WskazanyBlok)
            End If
        End If
    End Sub

    ReadOnly Property Dzialam_OstatniRaz() As Date 'VAR
        Get
            Return m_Dzialam_OstatniRaz
        End Get
    End Property
    ''' <summary>
    ''' Stamps the time of the last start, taken once UstawionoPrzebieg has set the routes of all
    ''' legs.
    ''' </summary>
    Private Sub UstawDzialam_OstatniRaz()
        m_Dzialam_OstatniRaz = VB.Now
        InformujOZmianiach()
    End Sub
    Public Property Uwagi() As String
        Get
            Return m_Uwagi
        End Get
        Set(ByVal Value As String)
            ' Comparing first means a repeated identical note raises no extra ItemChanged; Log
            ' writes here, so Uwagi holds the latest note of the cycle, and a change here does not
            ' mark the engine dirty.
            If m_Uwagi <> Value Then
                m_Uwagi = Value
                InformujOZmianiach()
            End If
        End Set
    End Property
    Property Engine() As DccEngine
        Get
            Return m_Engine
        End Get
        Set(ByVal value As DccEngine)
            ' Detaching from the previous engine: release its blocks held exclusively for this
            ' job, detach every AutoRun_Block and remove this job from the engine list.
            If m_Engine IsNot Nothing Then
                For Each b As Block In m_Engine.Blocks
                    If b.ExclusiveToAutoRun Is Me Then
                        b.ExclusiveToAutoRun = Nothing
                    End If
                Next
                ' The loop ends only when setting AutoPrzejazd to Nothing takes the entry out of
                ' m_Bloki, which is why the first item is read again on each pass.
                While m_Bloki.Count > 0
                    CType(m_Bloki.Item(0), AutoRun_Block).AutoPrzejazd = Nothing
                End While
                m_Engine.m_AutoRuns.Remove(Me)
            End If

            m_Engine = value

            If m_Engine IsNot Nothing Then
                ' Attaching to an engine always assigns a fresh name: the base name from resources
                ' plus one more than the highest numeric suffix among existing job names. Example:
                ' existing names base+"2", base+"7" and base+"x" give NextNo 7 and the name
                ' base+"8"; with no numbered names it is base+"1".
                Dim Str As String = My.Resources.AutoPrzejazdy_BaseName
                Dim NextNo As Integer = 0
                For Each AutoPrzejazd2 As AutoRun In m_Engine.m_AutoRuns
                    If VB.Left(AutoPrzejazd2.Nazwa, Str.Length) = Str Then
                        Dim Numer2 As String = VB.Mid(AutoPrzejazd2.Nazwa, Str.Length + 1)
                        If IsNumeric(Numer2) Then
                            Dim Numer As Integer = CInt(Numer2)
                            If Numer > NextNo Then NextNo = Numer
                        End If
                    End If
                Next
                m_Nazwa = Str & (NextNo + 1)
                m_Engine.m_AutoRuns.Add(Me)
            End If

            ' With no engine UstawDirty does nothing, so clearing Engine marks nothing dirty.
            Me.UstawDirty()
        End Set
    End Property
    Public ReadOnly Property Bloki() As OurArrayList
        Get
            Return m_Bloki
        End Get
    End Property
    Public Property Nazwa() As String
        Get
            Return m_Nazwa
        End Get
        Set(ByVal value As String)
            If Me.m_Nazwa <> value Then
                Me.m_Nazwa = value
                Me.UstawDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' When True a round runs only once: Wykonaj_Inicjuj fixes one train up front and
    ''' Wykonaj_NastepnyRaz ends the job after the first round. Like the settings below, it stores
    ''' and marks dirty only when the value differs.
    ''' </summary>
    Property Jednorazowy() As Boolean
        Get
            Return m_Jednorazowy
        End Get
        Set(ByVal value As Boolean)
            If value <> m_Jednorazowy Then
                m_Jednorazowy = value
                UstawDirty()
            End If
        End Set
    End Property
    Property IgnoreWaitTime() As Boolean
        Get
            Return m_IgnoreWaitTime
        End Get
        Set(ByVal value As Boolean)
            If value <> m_IgnoreWaitTime Then
                m_IgnoreWaitTime = value
                UstawDirty()
            End If
        End Set
    End Property
    Property MoznaZmieniacKierunek() As Boolean
        Get
            Return m_MoznaZmieniacKierunek
        End Get
        Set(ByVal Value As Boolean)
            If m_MoznaZmieniacKierunek <> Value Then
                m_MoznaZmieniacKierunek = Value
                UstawDirty()
            End If
        End Set
    End Property
    Property ZmianaKierunku_MinIlBlokow() As Integer
        Get
            Return m_ZmianaKierunku_MinIlBlokow
        End Get
        Set(ByVal Value As Integer)
            ' Negative counts are rejected with a resource message before the equality check; with
            ' zero a reversal is not held back by the number of blocks passed.
            If Value < 0 Then Throw New ArgumentException(My.Resources.AutoPrzejazdy_MinNoOfBlocks)
            If m_ZmianaKierunku_MinIlBlokow <> Value Then
                m_ZmianaKierunku_MinIlBlokow = Value
                UstawDirty()
            End If
        End Set
    End Property
    Property ZmianaKierunku_MinIlSek() As Integer
        Get
            Return m_ZmianaKierunku_MinIlSek
        End Get
        Set(ByVal Value As Integer)
            ' The reversal check compares LastDirectionChangeTime plus this many seconds with now,
            ' so zero lets a train reverse again at the next round that sees it.
            If Value < 0 Then Throw New ArgumentException(My.Resources.AutoPrzejazdy_MinTime)
            If m_ZmianaKierunku_MinIlSek <> Value Then
                m_ZmianaKierunku_MinIlSek = Value
                UstawDirty()
            End If
        End Set
    End Property
    Property Start_Key() As Integer
        Get
            Return m_Start_Key
        End Get
        Set(ByVal Value As Integer)
            If m_Start_Key <> Value Then
                m_Start_Key = Value
                UstawDirty()
            End If
        End Set
    End Property
    Property Start_Modifiers() As Integer
        Get
            Return m_Start_Modifiers
        End Get
        Set(ByVal Value As Integer)
            If m_Start_Modifiers <> Value Then
                m_Start_Modifiers = Value
                UstawDirty()
            End If
        End Set
    End Property
    Property Stop_Key() As Integer
        Get
            Return m_Stop_Key
        End Get
        Set(ByVal Value As Integer)
            If m_Stop_Key <> Value Then
                m_Stop_Key = Value
                UstawDirty()
            End If
        End Set
    End Property
    Property Stop_Modifiers() As Integer
        Get
            Return m_Stop_Modifiers
        End Get
        Set(ByVal Value As Integer)
            If m_Stop_Modifiers <> Value Then
                m_Stop_Modifiers = Value
                UstawDirty()
            End If
        End Set
    End Property

    Public ReadOnly Property TrainGroupProps() As AutoRun_TrainGroupProp_List
        Get
            Return m_TrainGroupProps
        End Get
    End Property


    '--------------------------------CONSTRUCTOR-----------------------------------------------------------------------------------------------
    Public Sub New()
        ' Hooks the train-group list so adding, removing or changing groups calls UstawDirty.
        AddHandler TrainGroupProps.ListChanged, AddressOf Common_ListChanged
    End Sub


    '---------------------------------INFI-----------------------------------------------------------------------------------------------------
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Older data lacks later fields: below version 2 the key settings stay 0, below 3 the
        ' empty list from the field initializer stays, below 4 IgnoreWaitTime stays False. Runtime
        ' state such as isRunning, Uwagi and the leg stack is not stored, so a loaded job starts
        ' stopped.
        Dim Wersja As Integer = info.GetInt32("Wersja")
        m_Engine = CType(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
        m_Bloki = CType(info.GetValue("Bloki", GetType(OurArrayList)), OurArrayList)
        m_Nazwa = info.GetString("Nazwa")
        m_MoznaZmieniacKierunek = info.GetBoolean("MoznaZmieniacKierunek")
        m_ZmianaKierunku_MinIlBlokow = info.GetInt32("ZmianaKierunku_MinIlBlokow")
        m_ZmianaKierunku_MinIlSek = info.GetInt32("ZmianaKierunku_MinIlSek")
        m_Jednorazowy = info.GetBoolean("Jednorazowy")
        If Wersja >= 2 Then
            m_Start_Key = info.GetInt32("Start_Key")
            m_Start_Modifiers = info.GetInt32("Start_Modifiers")
            m_Stop_Key = info.GetInt32("Stop_Key")
            m_Stop_Modifiers = info.GetInt32("Stop_Modifiers")
        End If
        If Wersja >= 3 Then
            m_TrainGroupProps = CType(info.GetValue("TrainGroupProps", GetType(AutoRun_TrainGroupProp_List)), AutoRun_TrainGroupProp_List)
        End If
        If Wersja >= 4 Then
            m_IgnoreWaitTime = info.GetBoolean("IgnoreWaitTime")
        End If
        ' Attached after the list may have been replaced, so the handler sits on the list actually
        ' in use.
        AddHandler m_TrainGroupProps.ListChanged, AddressOf Common_ListChanged
    End Sub

    <Browsable(False)> _
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("Engine", m_Engine, GetType(DccEngine))
        info.AddValue("Bloki", m_Bloki, GetType(OurArrayList))
        info.AddValue("Nazwa", m_Nazwa)
        info.AddValue("MoznaZmieniacKierunek", m_MoznaZmieniacKierunek)
        info.AddValue("ZmianaKierunku_MinIlBlokow", m_ZmianaKierunku_MinIlBlokow)
        info.AddValue("ZmianaKierunku_MinIlSek", m_ZmianaKierunku_MinIlSek)
        info.AddValue("Jednorazowy", m_Jednorazowy)
        info.AddValue("Start_Key", m_Start_Key)
        info.AddValue("Start_Modifiers", m_Start_Modifiers)
        info.AddValue("Stop_Key", m_Stop_Key)
        info.AddValue("Stop_Modifiers", m_Stop_Modifiers)
        info.AddValue("TrainGroupProps", m_TrainGroupProps, GetType(AutoRun_TrainGroupProp_List))
        info.AddValue("IgnoreWaitTime", m_IgnoreWaitTime)
        ' The version number 4 written here drives the branches in the deserializing constructor;
        ' a new field needs a higher number in both places.
        info.AddValue("Wersja", 4)
    End Sub
    ''' <summary>
    ''' Copies the settings, and through each block's and group's own Clone the block and
    ''' train-group lists, into a new job. Engine is assigned after Nazwa, so the engine setter
    ''' replaces the copied name with a freshly numbered one and adds the copy to the engine's list.
    ''' </summary>
    <Browsable(False)> _
    Public Function Clone() As AutoRun 'METHOD
        Dim NowyPrzejazd As New AutoRun
        NowyPrzejazd.Nazwa = Me.Nazwa
        NowyPrzejazd.MoznaZmieniacKierunek = Me.MoznaZmieniacKierunek
        NowyPrzejazd.ZmianaKierunku_MinIlBlokow = Me.ZmianaKierunku_MinIlBlokow
        NowyPrzejazd.ZmianaKierunku_MinIlSek = Me.ZmianaKierunku_MinIlSek
        NowyPrzejazd.Jednorazowy = Me.Jednorazowy
        NowyPrzejazd.IgnoreWaitTime = Me.IgnoreWaitTime
        NowyPrzejazd.Engine = Me.Engine
        ' Each AutoRun_Block.Clone is handed the new job, whose Engine is already set at this
        ' point.
        For Each x As AutoRun_Block In Me.Bloki
            x.Clone(NowyPrzejazd)
        Next
        For Each Prop As AutoRun_TrainGroupProp In TrainGroupProps
            NowyPrzejazd.TrainGroupProps.Add(Prop.Clone())
        Next
        Return NowyPrzejazd
    End Function
    Public Overrides Function ToString() As String
        Return Me.m_Nazwa
    End Function
    Public ReadOnly Property Self() As AutoRun
        Get
            Return Me
        End Get
    End Property
    Private Sub Common_ListChanged(ByVal sender As Object, ByVal e As ComponentModel.ListChangedEventArgs)
        UstawDirty()
    End Sub
    ''' <summary>
    ''' Marks the engine as changed and refreshes this job's row; without an engine nothing happens.
    ''' </summary>
    <Browsable(False)> _
    Public Sub UstawDirty()
        If Me.m_Engine IsNot Nothing Then
            m_Engine.Dirty = True
            InformujOZmianiach()
        End If
    End Sub
    ''' <summary>
    ''' Raises ItemChanged on the engine's AutoRun list at this job's current index so listeners of
    ''' that list see the row change.
    ''' </summary>
    <Browsable(False)> _
    Public Sub InformujOZmianiach()
        If m_Engine IsNot Nothing Then
            m_Engine.m_AutoRuns.OnListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemChanged, m_Engine.m_AutoRuns.IndexOf(Me)))
        End If
    End Sub
    ''' <summary>
    ''' Prepares the first round. In the Jednorazowy mode it fixes AktLokomotywa, either at random
    ''' among trains in blocks passing CzyDobryKandydatNaWyjazd or from WskazanyBlok; otherwise it
    ''' seeds AktNrBloku at random. Each failing path ends the job, and an exception ends it and is
    ''' rethrown to START's caller.
    ''' </summary>
    Private Sub Wykonaj_Inicjuj(ByVal WskazanyBlok As Block)
        Try
            If Me.Jednorazowy Then
                If WskazanyBlok Is Nothing Then
                    ' The candidate test has side effects: it may draw the no-stop outcome, fix a
                    ' train's next start time and release a block claimed by a stopped job, even
                    ' for blocks that are not finally chosen.
                    Dim Kandydaci As New ArrayList
                    For Each AutoBlok As AutoRun_Block In Me.Bloki
                        Dim IsTryWithNoStop As Boolean
                        If CzyDobryKandydatNaWyjazd(AutoBlok, IsTryWithNoStop) Then
                            Kandydaci.Add(AutoBlok.Blok.CurrentOrVirtualTrain)
                        End If
                    Next
                    If Kandydaci.Count = 0 Then
                        Me.Wykonaj_Koniec(False)
                        Exit Sub
                    End If

                    ' With three candidates Rand(3) picks index 0, 1 or 2, since its result is
                    ' used directly as an index into the list.
                    Me.AktLokomotywa = CType(Kandydaci.Item(DccEngine.Rand(Kandydaci.Count)), Train)
                Else
                    ' WskazanyBlok must belong to this job and hold a train that is neither
                    ' running nor shunting; no further departure test is applied here.
                    Dim Czy_WskazanyBlok_JestNaLiscieGrupAutoBlokow As Boolean = False
                    For Each AutoBlok As AutoRun_Block In Me.Bloki
                        If AutoBlok.Blok Is WskazanyBlok Then
                            Czy_WskazanyBlok_JestNaLiscieGrupAutoBlokow = True
                            Exit For
                        End If
                    Next
                    If Not Czy_WskazanyBlok_JestNaLiscieGrupAutoBlokow Then
                        Me.Wykonaj_Koniec(False)
                        Exit Sub
                    End If
                    If WskazanyBlok.CurrentTrain Is Nothing OrElse WskazanyBlok.CurrentTrainStatus = Block.TrainStatuses.Running OrElse WskazanyBlok.CurrentTrainStatus = Block.TrainStatuses.Shunting Then
                        Me.Wykonaj_Koniec(False)
                        Exit Sub
                    End If

                    Me.AktLokomotywa = WskazanyBlok.CurrentOrVirtualTrain
                End If
            Else
                If Me.Bloki.Count = 0 Then
                    Me.Wykonaj_Koniec(False)
                    Exit Sub
                End If
                ' Wykonaj_Poczatek advances the index before using it, so with 4 blocks a seed of
                ' 3 makes the first round try blocks 0, 1, 2, 3.
                Me.AktNrBloku = DccEngine.Rand(Me.Bloki.Count)
            End If

            ' True skips the delay, so the first round is scheduled for now and the Jednorazowy
            ' mode is not ended before it runs.
            Me.Wykonaj_NastepnyRaz(True)
        Catch ex As Exception
            Me.Wykonaj_Koniec(True)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Decides whether block b can send a train out now. It accepts a stopped train in a block with
    ''' no PreviousBlock, or, in the no-stop case, a positive no-stop draw, reported through
    ''' IsTryWithNoStop. The block then needs an exit at some end, and the train must pass the group
    ''' filters, have waited its drawn stop time unless that is skipped, and not report
    ''' CoalWaterOil_IsZero.
    ''' </summary>
    Private Function CzyDobryKandydatNaWyjazd(ByVal b As AutoRun_Block, ByRef IsTryWithNoStop As Boolean) As Boolean
        IsTryWithNoStop = False

        ' No block, no cells or a reservation present means the block is never a departure
        ' candidate.
        If b.Blok Is Nothing OrElse b.Blok.Cells.Count = 0 OrElse b.Blok.CurrentReservation_IsPresent Then
            Return False
        End If
        ' A block held exclusively by another job is refused while that job runs; if that job is
        ' stopped the claim is dropped here so this job can use the block.
        If b.Blok.ExclusiveToAutoRun IsNot Nothing AndAlso b.Blok.ExclusiveToAutoRun IsNot Me Then
            If b.Blok.ExclusiveToAutoRun.isRunning Then Return False
            b.Blok.ExclusiveToAutoRun = Nothing
        End If

        ' Normal case: a train present, no PreviousBlock and status StopOrMissing. Anything else
        ' goes to the no-stop test below or is refused.
        If b.Blok.CurrentTrain Is Nothing OrElse b.Blok.PreviousBlock IsNot Nothing OrElse b.Blok.CurrentTrainStatus <> Block.TrainStatuses.StopOrMissing Then
            ' No-stop case: no CurrentTrain, a PreviousBlock, no NextBlock, status StopOrMissing
            ' and ProbujBezZatrzymania enabled for the running direction.
            If b.Blok.CurrentTrain Is Nothing AndAlso b.Blok.PreviousBlock IsNot Nothing AndAlso b.Blok.NextBlock Is Nothing AndAlso _
                    b.Blok.CurrentTrainStatus = Block.TrainStatuses.StopOrMissing AndAlso b.ProbujBezZatrzymania(b.Blok.CurrentTrainRunningDirection) Then
                ' The draw is made once and remembered per direction in
                ' ProbujBezZatrzymania_Status. Example: with ProbujBezZatrzymania_PrawdProc 30,
                ' Rand(100) values 0 to 29 give Wylosowano_Probuj, so about 30 of 100 draws try
                ' without stopping.
                If b.ProbujBezZatrzymania_Status(b.Blok.CurrentTrainRunningDirection) = AutoRun_Block.ProbujBezZatrzymania_Statusy.ZrobLosowanie Then
                    If DccEngine.Rand(100) < b.ProbujBezZatrzymania_PrawdProc(b.Blok.CurrentTrainRunningDirection) Then
                        b.ProbujBezZatrzymania_Status(b.Blok.CurrentTrainRunningDirection) = AutoRun_Block.ProbujBezZatrzymania_Statusy.Wylosowano_Probuj
                    Else
                        b.ProbujBezZatrzymania_Status(b.Blok.CurrentTrainRunningDirection) = AutoRun_Block.ProbujBezZatrzymania_Statusy.Wylosowano_NieProbuj
                    End If
                End If
                If b.ProbujBezZatrzymania_Status(b.Blok.CurrentTrainRunningDirection) = AutoRun_Block.ProbujBezZatrzymania_Statusy.Wylosowano_Probuj Then
                    IsTryWithNoStop = True
                Else
                    Return False
                End If
            Else
                ' Any state other than the no-stop case resets the status to ZrobLosowanie, so the
                ' next no-stop case draws afresh.
                If b.ProbujBezZatrzymania_Status(b.Blok.CurrentTrainRunningDirection) <> AutoRun_Block.ProbujBezZatrzymania_Statusy.ZrobLosowanie Then _
                        b.ProbujBezZatrzymania_Status(b.Blok.CurrentTrainRunningDirection) = AutoRun_Block.ProbujBezZatrzymania_Statusy.ZrobLosowanie
                Return False
            End If
        End If
        ' At least one end must be an exit; Wykonaj_Poczatek may then turn the train toward it.
        If Not b.BlokWyjazdowy(Block.BlockEnds.LeftBottomEnd) AndAlso Not b.BlokWyjazdowy(Block.BlockEnds.RightTopEnd) Then
            Return False
        End If
        Dim Tr As Train = b.Blok.CurrentOrVirtualTrain
        ' StanOp: 0 means no inclusion entries exist, 1 that some exist but none matched, 2 that
        ' one matched. Only 1 refuses, so a list without inclusion entries accepts every train.
        ' Example: entries include A and exclude B, train in A and B: StanOp becomes 2, then the
        ' exclusion loop below refuses it.
        Dim StanOp As Integer = 0
        For Each AP As AutoRun_TrainGroupProp In Me.TrainGroupProps
            If Not AP.IsExclusion Then
                If StanOp = 0 Then StanOp = 1

                For Each GR As TrainGroup In Tr.TrainGroups
                    If AP.TrainGroup Is GR Then
                        StanOp = 2
                        Exit For
                    End If
                Next
                If StanOp = 2 Then Exit For
            End If
        Next
        If StanOp = 1 Then Return False

        ' An exclusion entry matching any of the train's groups refuses it, whatever the inclusion
        ' entries matched.
        For Each AP As AutoRun_TrainGroupProp In Me.TrainGroupProps
            If AP.IsExclusion Then
                For Each GR As TrainGroup In Tr.TrainGroups
                    If AP.TrainGroup Is GR Then Return False
                Next
            End If
        Next

        ''If Not Wyrandomizowalem intencji jezdzienia bez zatrzymywania, ignorujemy opoznienia przejazdow pojazdow, ktore sie teraz zatrzymuja.
        If Not IsTryWithNoStop Then
            ' The stop time is drawn once per stop: a random number of seconds between
            ' CzasCzekania_Min and CzasCzekania_Max for the direction is added to
            ' AutoRun_LastStopTime, and AutoRun_IsLastStartTime keeps it from being redrawn.
            ' Example: range 20 to 40, draw 30, stop at T: the train qualifies from T plus 30 s.
            If Not Tr.AutoRun_IsLastStartTime Then
                Dim x As Integer = DccEngine.Rand(b.CzasCzekania_Min(b.Blok.CurrentTrainRunningDirection), b.CzasCzekania_Max(b.Blok.CurrentTrainRunningDirection))
                Tr.AutoRun_LastStartTime = Tr.AutoRun_LastStopTime.AddSeconds(x)
                Tr.AutoRun_IsLastStartTime = True
            End If
            ' IgnoreWaitTime keeps the drawn time stored but skips the comparison.
            If Not IgnoreWaitTime AndAlso b.Blok.CurrentTrain.AutoRun_LastStartTime > Date.Now Then Return False
        End If

        ' On either path a train reporting CoalWaterOil_IsZero is not sent.
        If Tr.CoalWaterOil_IsZero Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Timer callback that starts a round: it checks the power status, picks the departure block,
    ''' turns the train if allowed, then hands the block to SzukajPrzebiegu. A failed timer entry or
    ''' an exception ends the job; finding no usable block ends it in the Jednorazowy mode and only
    ''' retries after the delay in the round-robin mode.
    ''' </summary>
    Private Sub Wykonaj_Poczatek(ByVal Wpis As Timer.TimerWpis, ByVal WasException As Exception)
        ' Krok tags the step reached, so the exception logged by the catch names where it
        ' happened, for example "(1e3)" for the third block tried.
        Dim Krok As String = ""
        Try
            Krok = "(1a)"
            Wpis = Nothing
            If WasException IsNot Nothing Then
                If Me.Engine IsNot Nothing Then Me.Engine.Log_Exception(WasException, "AutoRun")
                Wykonaj_Koniec(True)
                Exit Sub
            End If
            Krok = "(1b)"
            ' Only the power statuses Status_0Normalny and Status_9Rozlaczony allow a round. Any
            ' other status retries after the usual delay.
            If Me.Engine.PowerStatus2 = DccEngine.PowerStatuses.Status_0Normalny OrElse Me.Engine.PowerStatus2 = DccEngine.PowerStatuses.Status_9Rozlaczony Then
                ''ok
            Else
                Me.Wykonaj_NastepnyRaz(False)
                Exit Sub
            End If

            Dim AktBlok As AutoRun_Block = Nothing

            ' An empty note clears Uwagi at the start of each round, so it shows only this round's
            ' messages.
            Me.Log("")

            If Me.Jednorazowy Then
                Krok = "(1c)"
                'standardowy przebieg
                If Me.AktLokomotywa Is Nothing OrElse Me.AktLokomotywa.CurrentBlock Is Nothing Then
                    'In other words, we haven't enough trains, those equal to number of WYJAZDY/POCZATEK points, so we end being jednorazowy.
                    Wykonaj_Koniec(False)
                    Exit Sub
                End If

                ' Scans for the AutoRun_Block holding the chosen train. If direction changes are
                ' allowed both for the job and for the block's running direction, the train is
                ' first turned toward the other end when its current end is not an exit.
                AktBlok = Nothing
                For Each AutoBlok2 As AutoRun_Block In Me.Bloki
                    If AutoBlok2.Blok Is Me.AktLokomotywa.CurrentBlock Then
                        AktBlok = AutoBlok2

                        Dim IsTryWithNoStop As Boolean
                        If CzyDobryKandydatNaWyjazd(AktBlok, IsTryWithNoStop) AndAlso Not IsTryWithNoStop AndAlso Me.MoznaZmieniacKierunek AndAlso AktBlok.MoznaZmieniacKierunek(AktBlok.Blok.CurrentTrainRunningDirection) Then
                            If Not AktBlok.BlokWyjazdowy(AktBlok.Blok.CurrentTrainRunningDirection) Then
                                If AktBlok.Blok.CurrentTrainRunningDirection = Block.BlockEnds.LeftBottomEnd Then AktBlok.Blok.CurrentTrainRunningDirection = Block.BlockEnds.RightTopEnd Else AktBlok.Blok.CurrentTrainRunningDirection = Block.BlockEnds.LeftBottomEnd
                            End If

                            Dim drug As Block.BlockEnds
                            If AktBlok.Blok.CurrentTrainRunningDirection = Block.BlockEnds.LeftBottomEnd Then drug = Block.BlockEnds.RightTopEnd Else drug = Block.BlockEnds.LeftBottomEnd
                            ' A reversal toward the other end is considered only if that end is an
                            ' exit, the train has passed at least ZmianaKierunku_MinIlBlokow
                            ' blocks and ZmianaKierunku_MinIlSek seconds have gone since its last
                            ' change. Example: minimums 3 and 60, train passed 4 blocks, last
                            ' change 90 s ago: eligible, and Rand(2)=0 reverses it in about half
                            ' the rounds.
                            If AktBlok.BlokWyjazdowy(drug) AndAlso AktBlok.Blok.CurrentTrain.AutoRun_PassedBlocks >= Me.ZmianaKierunku_MinIlBlokow AndAlso AktBlok.Blok.CurrentTrain.AutoRun_LastDirectionChangeTime.AddSeconds(Me.ZmianaKierunku_MinIlSek) <= Date.Now Then
                                'czas zmienic kierunek
                                If DccEngine.Rand(2) = 0 Then
                                    ' Reversing resets the train's block count and change time, so
                                    ' both minimums count again from here.
                                    AktBlok.Blok.CurrentTrainRunningDirection = drug
                                    AktBlok.Blok.CurrentTrain.AutoRun_PassedBlocks = 0
                                    AktBlok.Blok.CurrentTrain.AutoRun_LastDirectionChangeTime = Date.Now
                                End If
                            End If
                        End If
                        ' Only a block whose running direction now ends in an exit is used;
                        ' otherwise AktBlok is cleared and the job ends below.
                        If AktBlok.BlokWyjazdowy(AktBlok.Blok.CurrentTrainRunningDirection) Then Exit For

                        AktBlok = Nothing
                    End If
                Next
                If AktBlok Is Nothing Then
                    '' Train used for this thing is not on the list of eligible engines, so something must have gone wrong,
                    '' rather than that...beside - that way we would start a train only from certain places, rather than all when random train was selected.
                    Wykonaj_Koniec(False)
                    Exit Sub
                End If

            Else
                Krok = "(1d)"
                If Me.Bloki.Count = 0 Then
                    Me.Wykonaj_Koniec(False)
                    Exit Sub
                End If
                'moving at random
                Dim ZnalezionoBlokWyjazdowy As Boolean = False
                ' Round-robin: each block is tried at most once, starting after the last one used.
                ' Example: 5 blocks and AktNrBloku 3 tries 4, 0, 1, 2, 3; the index stays on the
                ' chosen block for the next round.
                For i As Integer = 1 To Me.Bloki.Count
                    Krok = "(1e" & i & ")"
                    Me.AktNrBloku += 1
                    If Me.AktNrBloku >= Me.Bloki.Count Then Me.AktNrBloku = 0
                    AktBlok = CType(Me.Bloki.Item(Me.AktNrBloku), AutoRun_Block)
                    Krok = "(1f)"
                    If AktBlok Is Nothing Then Continue For
                    Dim IsTryWithNoStop As Boolean
                    If Not CzyDobryKandydatNaWyjazd(AktBlok, IsTryWithNoStop) Then Continue For
                    Krok = "(1g)"
                    If Not IsTryWithNoStop AndAlso Me.MoznaZmieniacKierunek AndAlso AktBlok.MoznaZmieniacKierunek(AktBlok.Blok.CurrentTrainRunningDirection) Then
                        Krok = "(1h)"
                        ' Turns the train toward its other end when the current end is not an
                        ' exit; the lines that follow repeat the Jednorazowy branch's reversal
                        ' rules.
                        If Not AktBlok.BlokWyjazdowy(AktBlok.Blok.CurrentTrainRunningDirection) Then AktBlok.Blok.CurrentTrainRunningDirection = 1 - AktBlok.Blok.CurrentTrainRunningDirection
                        Krok = "(1i)"
                        Dim drug As Block.BlockEnds
                        If AktBlok.Blok.CurrentTrainRunningDirection = Block.BlockEnds.LeftBottomEnd Then drug = Block.BlockEnds.RightTopEnd Else drug = Block.BlockEnds.LeftBottomEnd
                        If AktBlok.BlokWyjazdowy(drug) AndAlso AktBlok.Blok.CurrentTrain.AutoRun_PassedBlocks >= Me.ZmianaKierunku_MinIlBlokow AndAlso AktBlok.Blok.CurrentTrain.AutoRun_LastDirectionChangeTime.AddSeconds(Me.ZmianaKierunku_MinIlSek) <= Date.Now Then
                            Krok = "(1j)"
                            'pora zmienic kierunek
                            If DccEngine.Rand(2) = 0 Then
                                Krok = "(1k)"
                                AktBlok.Blok.CurrentTrainRunningDirection = drug
                                AktBlok.Blok.CurrentTrain.AutoRun_PassedBlocks = 0
                                AktBlok.Blok.CurrentTrain.AutoRun_LastDirectionChangeTime = Date.Now
                            End If
                        End If
                    End If
                    Krok = "(1l)"
                    If AktBlok.BlokWyjazdowy(AktBlok.Blok.CurrentTrainRunningDirection) Then
                        ZnalezionoBlokWyjazdowy = True
                        Exit For
                    End If
                Next
                Krok = "(1m)"
                ' No eligible block this round: another try is scheduled after the delay instead
                ' of ending the job.
                If Not ZnalezionoBlokWyjazdowy Then
                    Krok = "(1n)"
                    Me.Wykonaj_NastepnyRaz(False)
                    Exit Sub
                End If
            End If

            Krok = "(1o)"
            Me.Log(AktBlok.Blok.Name)
            Krok = "(1p)"
            ' All route work from here on happens in SzukajPrzebiegu and the callbacks it
            ' schedules.
            Me.SzukajPrzebiegu(AktBlok)
        Catch ex As Exception
            Me.Wykonaj_Koniec(True)
            Log(ex.Message)
            If Me.Engine IsNot Nothing Then Me.Engine.Log_Exception(ex, "AutoRun '" & Me.Nazwa & "' " & Krok)
        End Try
    End Sub

    ''' <summary>
    ''' Timer callback that extends a chain: it searches the next leg from the end block of the last
    ''' leg on the stack; with no stack it only schedules the next round.
    ''' </summary>
    Private Sub Wykonaj_Runde(ByVal Wpis As Timer.TimerWpis, ByVal WasException As Exception)
        Wpis = Nothing
        If WasException IsNot Nothing Then
            If Me.Engine IsNot Nothing Then Me.Engine.Log_Exception(WasException, "AutoRun")
            Wykonaj_Koniec(True)
            Exit Sub
        End If

        If Me.StosPrzebiegow IsNot Nothing AndAlso Me.StosPrzebiegow.Count > 0 Then
            Dim stos As StosPrzebieg = CType(Me.StosPrzebiegow.Item(Me.StosPrzebiegow.Count - 1), StosPrzebieg)
            Me.SzukajPrzebiegu(stos.AutoBlokKon)
        Else
            'brak przebiegu, idziemy dalej
            Me.Wykonaj_NastepnyRaz(False)
        End If
    End Sub


    ''' <summary>
    ''' Adds one leg to StosPrzebiegow for departure block AktBlok: it reuses a route the block
    ''' already holds if that route starts at the block's running end, otherwise searches routes to
    ''' the blocks of this job that can take the train. It draws one weighted by preference,
    ''' reserves it on the start block, then either extends the chain through Wykonaj_Runde or
    ''' starts setting the legs with UstawPrzebieg(0).
    ''' </summary>
    Private Sub SzukajPrzebiegu(ByVal AktBlok As AutoRun_Block)
        ' The running direction must point at an exit; Wykonaj_Poczatek ensures this for the first
        ' leg, but a leg that starts from a previous end block may not meet it.
        If Not AktBlok.BlokWyjazdowy(AktBlok.Blok.CurrentTrainRunningDirection) Then
            'obsluga bledow
            Me.Log(My.Resources.AutoPrzejazdy_SzukajPrzebiegu_Err)
            Me.Wykonaj_NastepnyRaz(False)
            Exit Sub
        End If

        Try
            Dim nod5 As RouteNode
            Dim stos As New StosPrzebieg
            stos.AutoBlokPocz = AktBlok
            stos.BlokPocz = AktBlok.Blok
            ' The leg is pushed before the search so that Czysc, reached from later failure paths,
            ' can release the reservations of every leg on the stack.
            If Me.StosPrzebiegow Is Nothing Then Me.StosPrzebiegow = New ArrayList
            Me.StosPrzebiegow.Add(stos)

            Dim PrzebiegZZajeantegoBloku As Boolean = False
            If AktBlok.Blok.CurrentRoute_IsPresent() Then
                Dim nody As RouteNode_List = AktBlok.Blok.CurrentRouteNodes
                ' A held route is reused only when its first node is the cell at the block's
                ' running end, and it must end in a block; one that does not ends the job.
                If AktBlok.Blok.CellEnd(AktBlok.Blok.CurrentTrainRunningDirection) Is nody.Item(0).Cell Then
                    If nody.Item(nody.Count - 1).Cell.Block Is Nothing Then
                        Me.Log(My.Resources.AutoPrzejazdy_SzukajPrzebiegu_NoEndBlock)
                        Me.Wykonaj_Koniec(True)
                        Exit Sub
                    End If
                    'przebieg prawilny, nie trzeba szukac
                    stos.Przebiegi.Add(AktBlok.Blok.CurrentRoute_Clone)
                    PrzebiegZZajeantegoBloku = True
                End If
            End If
            If Not PrzebiegZZajeantegoBloku Then
                Debug.Assert(stos.AutoBlokPocz IsNot Nothing)
                ' New search route rooted at the cell at the running end, with the corners
                ' Cell_Corner gives for that end.
                Dim nod4 As New Route(True, Me.Engine)
                Dim nod4_cell As CellBase = AktBlok.Blok.CellEnd(AktBlok.Blok.CurrentTrainRunningDirection)
                nod5 = New RouteNode(nod4, nod4_cell, _
                        AktBlok.Blok.Cell_Corner(AktBlok.Blok.CurrentTrainRunningDirection, False), _
                AktBlok.Blok.Cell_Corner(AktBlok.Blok.CurrentTrainRunningDirection, True))

                'legalny pkt. docelowy = kazdy ktory ma jakikolwiek 1 wyjazd, ktory sie nie cofa!, Czyli jesli punkt konca wyjazdowy -> musi to byc pkt. wjazdowy count(Punkty_konca)=1.
                Dim st As AutoRun_Block = stos.AutoBlokPocz
                'List of destinations
                Dim docelowe_cells1 As New List(Of Route.CreateToMultiCells_DestinationCells)

                ' Destinations: for a turntable block each corner is offered for the direction it
                ' can serve; for other blocks the end cell opposite the running direction is the
                ' target, because a train moving toward LeftBottomEnd enters at RightTopEnd.
                For Each b As AutoRun_Block In Me.Bloki
                    If Not b.Blok.IsWithoutCells AndAlso TypeOf b.Blok.Cells.Item(0) Is Turntable Then
                        Dim obr As Turntable = CType(b.Blok.Cells.Item(0), Turntable)
                        Dim cor As List(Of Turntable.CornerInfo) = obr.GetAllCorners
                        For Each cr As Turntable.CornerInfo In cor
                            ' A corner with CanBe_LeftBottomEnd is tested with direction
                            ' RightTopEnd, and one with CanBe_RightBottomEnd with LeftBottomEnd,
                            ' matching the ordinary block rule below.
                            If cr.CanBe_LeftBottomEnd AndAlso CzyDobryKandydatNaWjazd(st, b, Block.BlockEnds.RightTopEnd) Then
                                docelowe_cells1.Add( _
                                    New Route.CreateToMultiCells_DestinationCells With _
                                        {.DocelowyElement = obr, .ZKierunku = cr.Corner})
                            End If
                            If cr.CanBe_RightBottomEnd AndAlso CzyDobryKandydatNaWjazd(st, b, Block.BlockEnds.LeftBottomEnd) Then
                                docelowe_cells1.Add( _
                                    New Route.CreateToMultiCells_DestinationCells With _
                                        {.DocelowyElement = obr, .ZKierunku = cr.Corner})
                            End If
                        Next
                        Continue For
                    End If
                    If CzyDobryKandydatNaWjazd(st, b, Block.BlockEnds.LeftBottomEnd) Then
                        docelowe_cells1.Add( _
                            New Route.CreateToMultiCells_DestinationCells With _
                                {.DocelowyElement = b.Blok.CellEnd(Block.BlockEnds.RightTopEnd), _
                                 .ZKierunku = b.Blok.Cell_Corner(Block.BlockEnds.RightTopEnd, True)})
                    End If
                    If CzyDobryKandydatNaWjazd(st, b, Block.BlockEnds.RightTopEnd) Then
                        docelowe_cells1.Add( _
                            New Route.CreateToMultiCells_DestinationCells With _
                                {.DocelowyElement = b.Blok.CellEnd(Block.BlockEnds.LeftBottomEnd), _
                                 .ZKierunku = b.Blok.Cell_Corner(Block.BlockEnds.LeftBottomEnd, True)})
                    End If
                Next
                ' No block can take the train now, so the round gives up and retries after the
                ' delay; Czysc in Wykonaj_NastepnyRaz clears the stack, releasing earlier legs'
                ' reservations.
                If docelowe_cells1.Count = 0 Then
                    Me.Log(My.Resources.AutoPrzejazdy_SzukajPrzebiegu_NoOutgoingBlocks)
                    Me.Wykonaj_NastepnyRaz(False)
                    Exit Sub
                End If

                ' CreateToMultiCells fills stos.Przebiegi with the routes it finds; False means
                ' none were found.
                If Not nod4.CreateToMultiCells(docelowe_cells1.ToArray, stos.Przebiegi) Then
                    Me.Log(AktBlok.Blok.Name & ": " & My.Resources.AutoPrzejazdy_SzukajPrzebiegu_CantFind)
                    Me.Wykonaj_NastepnyRaz(False)
                    Exit Sub
                End If
            End If

            ' Weighted draw favouring lower Szukanie_SumaPreferencji: each route weighs the
            ' maximum minus its own sum plus 1. Example: sums 2, 5, 3 give maximum 5, weights 4,
            ' 1, 3 and total 8; a draw of 1 to 4 takes the first route, 5 the second, 6 to 8 the
            ' third.
            Dim sump As Integer = 0

            For Each p1 As Route In stos.Przebiegi
                If p1.Szukanie_SumaPreferencji > sump Then sump = p1.Szukanie_SumaPreferencji
            Next
            Dim sume As Integer = 0
            For Each p2 As Route In stos.Przebiegi
                sume += (sump - p2.Szukanie_SumaPreferencji + 1)
            Next


            sume = DccEngine.Rand(sume) + 1
            Dim prz As Route = Nothing

            For Each p3 As Route In stos.Przebiegi
                sume -= (sump - p3.Szukanie_SumaPreferencji + 1)
                If sume <= 0 Then
                    prz = p3
                    Exit For
                End If
            Next

            If prz Is Nothing Then
                Log("Internal error: No course was draw")
                Wykonaj_Koniec(True)
            End If

            ' The index, not the route, is stored; UstawPrzebieg reads the route back by it.
            stos.WybranyPrzebieg = stos.Przebiegi.IndexOf(prz)

            If prz.Nodes.Count = 0 Then
                Log("Internal error: Course is empty")
                Wykonaj_Koniec(True)
            End If
            nod5 = prz.Nodes.Item(prz.Nodes.Count - 1)

            If nod5.Cell.Block Is Nothing Then
                Log("Internal error: Course is not ending with block!")
                Wykonaj_Koniec(True)
            End If
            ' The end block must be one of this job's blocks so its AutoRun_Block settings decide
            ' whether the chain continues.
            stos.BlokKon = nod5.Cell.Block
            For Each lok As AutoRun_Block In Me.Bloki
                If lok.Blok Is stos.BlokKon Then
                    stos.AutoBlokKon = lok
                    Exit For
                End If
            Next
            If stos.AutoBlokKon Is Nothing Then
                Log("Internal error: Ending block is not from this AutoRun!")
                Wykonaj_Koniec(True)
            End If

            ' Reserving on the start block marks this leg in use; Czysc and UstawionoPrzebieg call
            ' REZ_Usun on the same block.
            stos.BlokPocz.REZ_Ustaw(prz)

            ''czekamy na zajcie przez poprzednie skladowe przebiegu
            If stos.AutoBlokKon.WymaganaRezerwacjaWyjazdu(stos.AutoBlokKon.Blok.CurrentTrainRunningDirection) OrElse stos.AutoBlokKon.NieZatrzymujSie(stos.AutoBlokKon.Blok.CurrentTrainRunningDirection) Then
                ' An end block that requires an exit reservation or where trains do not stop needs
                ' a further leg, searched by Wykonaj_Runde through the timer; otherwise the chain
                ' is complete and the legs are set starting with the first.
                Dim timer2 As New Timer.TimerWpis( _
                        Timer.TimerWpis.FlagList.Normal, _
                AddressOf Wykonaj_Runde)
                Me.m_Timer = timer2
                Engine.Timer.Dodaj(timer2, Date.Now)
            Else
                UstawPrzebieg(0)
            End If
        Catch ex As Exception
            Me.Wykonaj_Koniec(True)
            Log(ex.Message)
            If Me.Engine IsNot Nothing Then Me.Engine.Log_Exception(ex, "AutoRun '" & Me.Nazwa & "' (2):")
        End Try
    End Sub

    ''' <summary>
    ''' Arrival test: the block has cells, offers an entrance for the given running direction and
    ''' IsFree(True) reports it free.
    ''' </summary>
    Private Function CzyDobryKandydatNaWjazd(ByVal AktBlok As AutoRun_Block, ByVal Kandydat As AutoRun_Block, ByVal kierunekJazdy As Block.BlockEnds) As Boolean
        If Kandydat.Blok.Cells.Count = 0 Then
            Return False
        End If
        If Not Kandydat.BlokWjazdowy(kierunekJazdy) Then
            Return False
        End If

        If Not Kandydat.Blok.IsFree(True) Then
            Return False
        End If
        'jesli to juz ten sam blok to fajnie.
        Return True
    End Function

    ''' <summary>
    ''' Timer callback that sets the next leg's route, with Stos_AktNr already advanced by
    ''' UstawionoPrzebieg.
    ''' </summary>
    Private Sub Wykonaj_RundeB(ByVal Wpis As Timer.TimerWpis, ByVal WasException As Exception)
        Wpis = Nothing
        If WasException IsNot Nothing Then
            If Me.Engine IsNot Nothing Then Me.Engine.Log_Exception(WasException, "AutoRun")
            Wykonaj_Koniec(True)
            Exit Sub
        End If
        'def start przebiegu
        UstawPrzebieg(Me.Stos_AktNr)
    End Sub

    ''' <summary>
    ''' Sends leg AktNr's drawn route to Engine.Routes_SetRoute; the result arrives in
    ''' ZakonczonoUstawianiePrzebiegu through an EndOfJobCallback bound to the engine's SynchContx.
    ''' An out-of-range chosen index or an exception only drops the round and schedules the next
    ''' one.
    ''' </summary>
    Private Sub UstawPrzebieg(ByVal AktNr As Integer)
        Dim Krok As String = ""
        Try
            Krok = "(3a)"
            If Me.StosPrzebiegow Is Nothing Then
                Log("Internal error: StosPrzebiegow is nothing")
                Wykonaj_Koniec(True)
            End If
            If AktNr >= Me.StosPrzebiegow.Count Then
                Log("Internal error: AktNr>=StosPrzebiegow.Count")
                Wykonaj_Koniec(True)
            End If
            If AktNr < 0 Then
                Log("Internal error: AktNr < 0")
                Wykonaj_Koniec(True)
            End If
            ' Remembered so UstawionoPrzebieg knows which leg has just been set.
            Me.Stos_AktNr = AktNr

            Krok = "(3b)"
            Dim stos As StosPrzebieg = CType(Me.StosPrzebiegow.Item(AktNr), StosPrzebieg)

            If stos.WybranyPrzebieg >= stos.Przebiegi.Count Then
                Wykonaj_NastepnyRaz(False)
                Dim DESC As String = "Internal error: WybranyPrzebieg >= Przebiegi.Count"
                Log(DESC)
                If Me.Engine IsNot Nothing Then Me.Engine.Log.Send(DESC, ILog.MessageType.Except)
                Exit Sub
            End If
            If stos.WybranyPrzebieg < 0 Then
                Wykonaj_NastepnyRaz(False)
                Dim DESC As String = "Internal error: WybranyPrzebieg <0"
                Log(DESC)
                If Me.Engine IsNot Nothing Then Me.Engine.Log.Send(DESC, ILog.MessageType.Except)
                Exit Sub
            End If

            Krok = "(3c)"
            Dim eojb As New EndOfJobCallback(AddressOf ZakonczonoUstawianiePrzebiegu, Me.Engine.SynchContx)

            Krok = "(3d)"
            Dim prz As Route = stos.Przebiegi.Item(stos.WybranyPrzebieg)

            Krok = "(3e)"
            Me.Engine.Routes_SetRoute(prz, eojb)
        Catch ex As Exception
            Me.Wykonaj_NastepnyRaz(False)
            Log(ex.Message)
            If Me.Engine IsNot Nothing Then Me.Engine.Log_Exception(ex, "AutoRun '" & Me.Nazwa & "' " & Krok)
        End Try
    End Sub

    ''' <summary>
    ''' Completion of a route setting: a failure is logged and the round is dropped, success
    ''' continues with UstawionoPrzebieg. Both paths check isRunning, so a job stopped while the
    ''' route was being set goes no further.
    ''' </summary>
    Private Sub ZakonczonoUstawianiePrzebiegu(ByVal sender As Object, ByVal arg As EndOfJobCallback)
        If arg.WasException IsNot Nothing Then
            Me.Log(My.Resources.AutoPrzejazdy_UstawPrzebieg_CantApply)
            Me.Engine.Log_Exception(arg.WasException, "SetRoute: ")
            If Me.isRunning Then Me.Wykonaj_NastepnyRaz(False)
            Exit Sub
        End If

        If Me.isRunning Then UstawionoPrzebieg()
    End Sub

    ''' <summary>
    ''' After one leg is set, either schedules the next leg through Wykonaj_RundeB or, after the
    ''' last one, releases all leg reservations, starts the trains and schedules the next round.
    ''' </summary>
    Private Sub UstawionoPrzebieg()
        Try
            If Me.Stos_AktNr < Me.StosPrzebiegow.Count - 1 Then
                Me.Stos_AktNr += 1
                Me.m_Timer = New Timer.TimerWpis(Timer.TimerWpis.FlagList.Normal, AddressOf Wykonaj_RundeB)
                Engine.Timer.Dodaj(m_Timer, Date.Now)
            Else
                ' Reservations are released last leg first, before any RUN call, in the same order
                ' Czysc uses.
                For i As Integer = StosPrzebiegow.Count - 1 To 0 Step -1
                    Dim stos As StosPrzebieg = CType(StosPrzebiegow.Item(i), StosPrzebieg)
                    stos.BlokPocz.REZ_Usun()
                Next

                ' The last-run time is stamped once all legs' routes are set, before the trains
                ' are started.
                Me.UstawDzialam_OstatniRaz()

                ' Starts trains leg by leg from their start blocks while each leg ends in a block
                ' where the train does not stop; the first leg ending in a stopping block is the
                ' last one started. Example: legs ending no-stop, stopping, stopping: RUN with
                ' StartTrain at the first two start blocks, and idx ends at 2.
                Dim idx As Integer = 0
                While idx < StosPrzebiegow.Count
                    Dim stos As StosPrzebieg = CType(StosPrzebiegow.Item(idx), StosPrzebieg)
                    If Not stos.BlokPocz.RUN(Block.STARTInfo_Modes.StartTrain, stos.BlokPocz.CurrentTrainRunningDirection, Me.Nazwa, Nothing) Then
                        Log(My.Resources.AutoPrzejazdy_UstawionoPrzebieg_CantStartEngine)
                        Wykonaj_Koniec(True)
                        Exit Sub
                    Else
                        stos.BlokPocz.ExclusiveToAutoRun = Nothing
                        If Not stos.AutoBlokKon.NieZatrzymujSie(stos.BlokKon.CurrentTrainRunningDirection) Then
                            idx = idx + 1
                            Exit While
                        End If
                    End If
                    idx = idx + 1
                End While

                ' Remaining legs whose end blocks require an exit reservation get RUN with
                ' DontStartTrain on their end blocks; the first leg without that requirement ends
                ' the loop.
                While idx < StosPrzebiegow.Count
                    Dim stos As StosPrzebieg = CType(StosPrzebiegow.Item(idx), StosPrzebieg)
                    If Not stos.AutoBlokKon.WymaganaRezerwacjaWyjazdu(stos.BlokKon.CurrentTrainRunningDirection) Then
                        Exit While
                    End If

                    If Not stos.BlokKon.RUN(Block.STARTInfo_Modes.DontStartTrain, stos.BlokKon.CurrentTrainRunningDirection, Me.Nazwa, Nothing) Then
                        Log(My.Resources.AutoPrzejazdy_UstawionoPrzebieg_CantNextCourse)
                        Wykonaj_Koniec(True)
                        Exit Sub
                    End If
                    stos.BlokPocz.ExclusiveToAutoRun = Nothing
                    idx = idx + 1
                End While

                ' If the final leg's end block is configured as exclusive, that block is claimed
                ' for this job, so other jobs refuse it in CzyDobryKandydatNaWyjazd while this one
                ' runs.
                Dim stos2 As StosPrzebieg = CType(StosPrzebiegow.Item(StosPrzebiegow.Count - 1), StosPrzebieg)
                If stos2.AutoBlokKon.ExclusiveToAutoRun Then
                    stos2.BlokKon.ExclusiveToAutoRun = Me
                End If

                ' The stack is dropped before Wykonaj_NastepnyRaz so that its Czysc does not
                ' release the reservations a second time.
                Me.StosPrzebiegow.Clear()
                Me.StosPrzebiegow = Nothing
                Wykonaj_NastepnyRaz(False)
            End If
        Catch ex As Exception
            Me.Wykonaj_NastepnyRaz(False)
            Me.Log(ex.Message)
            If Me.Engine IsNot Nothing Then Me.Engine.Log_Exception(ex, "AutoRun '" & Me.Nazwa & "' (4):")
        End Try
    End Sub

    ''' <summary>
    ''' Schedules the next round through Wykonaj_Poczatek after clearing the timer and the leg
    ''' stack, keeping the job running. BezCzekania True runs it now; False waits EVERY_X_SEC, so a
    ''' call at T fires at T plus 3 s.
    ''' </summary>
    Private Sub Wykonaj_NastepnyRaz(ByVal BezCzekania As Boolean)
        Me.Czysc(False)

        ' In the Jednorazowy mode only the initial call passes True, so the first finished or
        ' abandoned round ends the job.
        If Me.Jednorazowy And Not BezCzekania Then
            Wykonaj_Koniec(False)
            Exit Sub
        End If

        Dim timer2 As Date = VB.Now
        If Not BezCzekania Then timer2 = timer2.AddSeconds(EVERY_X_SEC)
        Me.m_Timer = New Timer.TimerWpis(Timer.TimerWpis.FlagList.Normal, AddressOf Wykonaj_Poczatek)
        Engine.Timer.Dodaj(Me.m_Timer, timer2)
    End Sub
    ''' <summary>
    ''' Ends the job the same way for normal and failed endings, through Czysc(True).
    ''' </summary>
    Private Sub Wykonaj_Koniec(ByVal Awaria As Boolean)
        Me.Czysc(True)
    End Sub
    ''' <summary>
    ''' Shared cleanup. WylaczAutoPrzebieg True also clears isRunning, which broadcasts the change;
    ''' in both cases the pending timer is removed when an engine is attached, and each leg's
    ''' start-block reservation is released, last leg first.
    ''' </summary>
    Private Sub Czysc(ByVal WylaczAutoPrzebieg As Boolean)
        If WylaczAutoPrzebieg Then
            Me.isRunning = False
        End If

        If m_Timer IsNot Nothing AndAlso Me.Engine IsNot Nothing Then
            Engine.Timer.Usun(m_Timer)
            m_Timer = Nothing
        End If
        If Me.StosPrzebiegow IsNot Nothing Then
            For i As Integer = StosPrzebiegow.Count - 1 To 0 Step -1
                Dim stos As StosPrzebieg = CType(StosPrzebiegow.Item(i), StosPrzebieg)
                If stos.BlokPocz IsNot Nothing Then
                    stos.BlokPocz.REZ_Usun()
                End If
            Next
            Me.StosPrzebiegow.Clear()
            Me.StosPrzebiegow = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Notes go to Uwagi, which refreshes this job's row in the engine list when the text changes.
    ''' </summary>
    Private Sub Log(ByVal s As String)
        Me.Uwagi = s
    End Sub
End Class
