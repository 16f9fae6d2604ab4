' Handles train movement through a Block: reserving a route, starting, moving, stopping and
' listing the routes that start or end at one of its ends. A start goes RUN → RUN_OnMainThread,
' which runs synchronously on Engine.SynchContx, assigns routes, sets statuses and queues a timer.
' The start then continues as a chain: RUN_SetSignals after the signal delay, RUN_BeforeStart
' after the start delay, the block's and the train's before-start events, RUN_StartEngine, and
' then the after-start events. Both start stages reuse the Start_timerPrzedRuszeniem field, and
' each callback calls CzyscTimery(False) first. In remote mode, RUN, MOVETONEXTBLOCK,
' REMOVETRAINTAIL and STOPTRAIN forward the operation to the server unless the call itself came
' from the remote server.
Imports System.Runtime.Serialization
Imports CydaRio
Imports System.Threading
Imports System.ComponentModel

Partial Public Class Block
    Implements ISerializable
    Implements IBindToDCCItem




#Region "Rezerwacje a przjazd pociągów przez Block"
    ''' <summary>
    ''' Stops the train only when the status is one of the moving states, asking STOPTRAIN to stop
    ''' manually driven trains too, without marking a fault. An ApplicationException from STOPTRAIN
    ''' is logged; any other exception propagates to the caller.
    ''' </summary>
    Public Sub Rozlacz()
        If Engine IsNot Nothing Then
            Engine.CheckMainThread()
        End If
        ' A remote client does nothing here and does not forward the disconnect, so only the local
        ' or server side acts.
        If Engine IsNot Nothing AndAlso Engine.isRemoteMode Then
            Return
        End If
        Select Case CurrentTrainStatus
            Case TrainStatuses.Running, TrainStatuses.BeforeSlowDown, TrainStatuses.Breaking, TrainStatuses.Shunting
                Try
                    ' ServerCtx is Nothing, but remote mode has already returned above, so
                    ' STOPTRAIN takes its local path.
                    STOPTRAIN(False, True, Nothing)
                Catch ex As ApplicationException
                    Engine.Log_Exception(ex, Me.Name)
                End Try
        End Select
    End Sub

#End Region

#Region "Ruch pociągu"


    ''' <summary>
    ''' Makes a preliminary reservation (WstepnaRezerwacja) of a route. This is allowed only with an
    ''' Engine present and the block in StopOrMissing, and only for a route whose first node lies in
    ''' this block.
    ''' </summary>
    Public Sub REZ_Ustaw(ByVal Przebieg As Route)
        If Engine IsNot Nothing Then
            Engine.CheckMainThread()
        End If
        'sprawdzam, czy jakaś lokomotywa przypadkiem nie stoi na torze
        If Engine Is Nothing Then Throw New ApplicationException(My.Resources.Resources.PlanszaBlok_RezSet_NoEngine)
        If CurrentTrainStatus <> TrainStatuses.StopOrMissing Then Throw New ApplicationException(My.Resources.Resources.PlanszaBlok_RezSet_MustStop)
        'sprawdzam, czy przebieg na pewno zaczyna się od tego torze
        If Przebieg.Nodes.Count = 0 Then Throw New ArgumentException(My.Resources.Resources.PlanszaBlok_RezSet_Empty)
        If Przebieg.Nodes(0).Cell.Block IsNot Me Then Throw New ArgumentException(My.Resources.Resources.PlanszaBlok_RezSet_WrongStart)

        Try
            ' The flag is raised before the route is set, so that if CurrentRoute_Set throws,
            ' REZ_Usun can undo the partial state; the bare Throw then rethrows the original
            ' exception with its stack trace.
            m_REZ_JestRezerwacja = True
            CurrentRoute_Set(Przebieg, CellBase.Reservation_Statuses.WstepnaRezerwacja, Nothing)
        Catch ex As Exception
            REZ_Usun()
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Frees the current route and lowers the reservation flag, but only when
    ''' CurrentReservation_IsPresent reports a reservation; otherwise it does nothing.
    ''' </summary>
    Public Sub REZ_Usun()
        If Engine IsNot Nothing Then
            Engine.CheckMainThread()
        End If
        If CurrentReservation_IsPresent Then
            CurrentRoute_Set(Nothing, CellBase.Reservation_Statuses.Wolny, Nothing)
            m_REZ_JestRezerwacja = False
        End If
    End Sub
    'wszystkie te funkcjie można wywoływać zarówno w serwerze, jak i w UI
    Public Function RUN(ByVal tryb As STARTInfo_Modes, ByVal el As CellBase, ByVal SourceName As String) As Boolean
        ' Direction is derived from which end cell was clicked: the first cell starts a run toward
        ' RightTopEnd, the last toward LeftBottomEnd. Any middle cell returns False without
        ' starting. In a one-cell block the first test already matches, so it runs toward
        ' RightTopEnd.
        Dim KierunekJechania As BlockEnds
        If Cells(0) Is el Then
            KierunekJechania = BlockEnds.RightTopEnd
        ElseIf Cells(Cells.Count - 1) Is el Then
            KierunekJechania = BlockEnds.LeftBottomEnd
        Else
            Return False
        End If
        Return RUN(tryb, KierunekJechania, SourceName, Nothing)
    End Function
    ''' <summary>
    ''' Packs the arguments into a STARTInfo and returns its ret after RUN(Info). The BlockEnds
    ''' value is cast straight to STARTInfo_Direction, and RUN_OnMainThread casts it back the same
    ''' way.
    ''' </summary>
    Public Function RUN(ByVal tryb As STARTInfo_Modes, ByVal KierunekJechania As BlockEnds, ByVal SourceName As String, ByVal ServerCtx As IRemoteClient.ServerClientCtx) As Boolean
        Dim Info As New STARTInfo
        Info.Mode = tryb
        Info.Direction = CType(KierunekJechania, STARTInfo_Direction)
        Info.ServerCtx = ServerCtx
        Info.SourceName = SourceName
        RUN(Info)
        Return Info.ret
    End Function
    Public Sub RUN(ByVal info As STARTInfo)
        ' Forwards to the server when in remote mode and the call did not come from the remote
        ' server. Any direction other than LeftBottomEnd is sent as RightTopEnd.
        If Engine IsNot Nothing AndAlso Engine.isRemoteMode AndAlso (info.ServerCtx Is Nothing OrElse info.ServerCtx.isFromRemoteServer = False) Then
                Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Run, Me, _
                                                                                                  IIf(info.Direction = STARTInfo_Direction.LeftBottomEnd, BlockEnds.LeftBottomEnd, BlockEnds.RightTopEnd), _
                                                                                                  info.Mode))
                Return
        Else
            ' SynchronizationContext.Send blocks until RUN_OnMainThread finishes, which is why
            ' info.ret is already filled when the overloads above read it.
            Engine.SynchContx.Send(New SendOrPostCallback(AddressOf RUN_OnMainThread), info)
        End If
    End Sub
    Private Sub RUN_OnMainThread(ByVal _info As Object)
        Dim info As STARTInfo = CType(_info, STARTInfo)
        ' ret stays False through every early Exit Sub below; only reaching the end after the
        ' timer is queued sets it True.
        info.ret = False
        Ruch_Kontrola(False)
        Engine.CompileAll()
        Dim StartCell As CellBase
        Dim StartCorn As Corners

        ' The status before any change is kept so the error cleanup further down still sees
        ' IsError after statuses have been rewritten.
        Dim OldAwaria As TrainStatuses = CurrentTrainStatus
        ' The requested direction is adopted only when no route is assigned; with an existing
        ' route the stored direction stays, and a mismatching request is rejected further down.
        If m_CurrentRoute Is Nothing Then
            CurrentTrainRunningDirection = CType(info.Direction, BlockEnds)
        End If
        ' On a turntable the start corner comes from the turntable's current orientation for the
        ' requested direction; other blocks start from the end cell matching info.Direction, cast
        ' to PlanszaTor.
        If TypeOf Cells(0) Is Turntable Then
            'obrotnica
            StartCell = CType(Cells(0), CellBase)
            StartCorn = CType(StartCell, Turntable).CurrentCorner(CType(info.Direction, BlockEnds))
        Else
            If info.Direction = STARTInfo_Direction.RightTopEnd Then
                StartCell = CType(Cells(0), CellBase)
            Else
                StartCell = CType(Cells(Cells.Count - 1), CellBase)
            End If
            ' The corner follows the stored running direction: Corner1a when running toward
            ' RightTopEnd, Corner1b otherwise.
            If CurrentTrainRunningDirection = BlockEnds.RightTopEnd Then
                StartCorn = CType(StartCell, PlanszaTor).Corner1a
            Else
                StartCorn = CType(StartCell, PlanszaTor).Corner1b
            End If
        End If

        Dim NewRouteStatus As CellBase.Reservation_Statuses = CellBase.Reservation_Statuses.Przydzielony 'na razie docelowy stan ustawienia przebiegu
        ' Shunting drops any preliminary reservation first, since the route is about to be
        ' assigned directly.
        If info.Mode = STARTInfo_Modes.StartTrain_Shunting Then
            'Przydzielanie skasuję wcześniejszą rezerwację wstępną
            REZ_Usun()
        End If

        ' With no route yet, a route is built from the start corner up to the next block and split
        ' into inter-block pieces. Each piece is then assigned to the block in which it begins.
        If m_CurrentRoute Is Nothing Then
            Dim tmpInteligentProste As Route = New Route(True) With {.Engine = Me.Engine}
            If tmpInteligentProste.CreateToBlock(StartCell, StartCorn, True, True) = False Then
                Throw New ApplicationException(Me.Name & ": " & My.Resources.Resources.PlanszaBlok_RunStart_NoNextBlock)
            End If

            Dim TmpSubInteligentDivide As Route() = tmpInteligentProste.DzielNaPrzebiegiMiedzyblokowe
            ' A Nothing split ends the start with ret still False.
            If TmpSubInteligentDivide Is Nothing Then Exit Sub
            ' The destination is the block of the last node of the last piece.
            Dim TmpStartBlockStateLast As Block = TmpSubInteligentDivide(TmpSubInteligentDivide.GetUpperBound(0)).Nodes(TmpSubInteligentDivide(TmpSubInteligentDivide.GetUpperBound(0)).Nodes.Count - 1).Cell.Block
            ' A single piece that ends in this same block means there is nowhere to go, so the
            ' train is not started.
            If TmpSubInteligentDivide.GetUpperBound(0) = 0 AndAlso TmpStartBlockStateLast Is Me Then
                'przebieg kończy się w tym samym bloku - nie ruszamy
                Exit Sub
            End If
            ' An occupied destination is accepted only if it is the block reached by following
            ' PreviousBlock from here until none is left. For example, with Me.PreviousBlock = B
            ' and B.PreviousBlock = C, the walk ends at C, so only a route ending in C may start.
            If TmpStartBlockStateLast.IsFree(False) = False Then
                'jeżeli ostatni Block nie jest wolny, to zacznij tylko wtedy, gdy jest on pierwszym blokiem tego składu
                Dim TmpStartBlockState As Block = Me
                While TmpStartBlockState.PreviousBlock IsNot Nothing
                    TmpStartBlockState = TmpStartBlockState.PreviousBlock
                End While
                If TmpStartBlockStateLast IsNot TmpStartBlockState Then
                    Exit Sub
                End If
            End If
            ' Each piece gets the Przydzielony status in its own starting block. Shunting assigns
            ' only the first piece, so a shunting move claims just the next block.
            For Each rr As Route In TmpSubInteligentDivide
                rr.Nodes(0).Cell.Block.CurrentRoute_Set(rr, NewRouteStatus, info.ServerCtx)
                If info.Mode = STARTInfo_Modes.StartTrain_Shunting Then Exit For
            Next
        Else
            ' An already assigned route is re-set with the allocated status only when the
            ' requested direction matches the stored one.
            If CurrentTrainRunningDirection <> info.Direction Then
                Exit Sub
            End If
            CurrentRoute_Set(CurrentRoute, NewRouteStatus, info.ServerCtx)
        End If

        ' Restarting from IsError clears the fault marks on every node of the current route and of
        ' the tail. It then resets the status to StopOrMissing so the loop below can set the
        ' running state.
        If OldAwaria = TrainStatuses.IsError Then
            'skasowanie stanu błędu
            If m_CurrentRoute IsNot Nothing Then
                For Each r As RouteNode In m_CurrentRoute.Nodes
                    r.Cell.Ruch_wewn_UstawAwaria(r, False)
                Next
            End If
            If CurrentTrainTailRoute IsNot Nothing Then
                For Each r As RouteNode In CurrentTrainTailRoute.Nodes
                    r.Cell.Ruch_wewn_UstawAwaria(r, False)
                Next
            End If
            CurrentTrainStatus = TrainStatuses.StopOrMissing
        End If

        ' Walks forward through the chain of blocks. For each block that has a NextBlock, it
        ' clears the next block's timers, sets its source name and the status for the mode, and
        ' switches on the devices of the block's route. DontStartTrain changes no status here. If
        ' this block has no NextBlock, the walk ends at once and nothing is changed.
        Dim ciagle As Block = Me
        SourceName = info.SourceName
        While ciagle IsNot Nothing
            Dim NextBlock As Block = ciagle.NextBlock
            If NextBlock Is Nothing Then Exit While
            NextBlock.CzyscTimery(False)
            NextBlock.SourceName = info.SourceName
            Try
                If info.Mode = STARTInfo_Modes.StartTrain OrElse info.Mode = STARTInfo_Modes.StartTrain_Substitute Then
                    ciagle.CurrentTrainStatus = TrainStatuses.Running
                ElseIf info.Mode = STARTInfo_Modes.StartTrain_Shunting Then
                    ciagle.CurrentTrainStatus = TrainStatuses.Shunting
                End If
                ciagle.Urzadzenia_WlaczWylacz(ciagle.m_CurrentRoute, True, Nothing)

            Catch ex As Exception
                ' A failure in one block is only logged, so the walk still continues to the blocks
                ' after it.
                If Engine IsNot Nothing Then Engine.Log_Exception(ex, "Block: ")

            End Try

            ' The walk moves on only while the next block has a route and DontStopOnEnd holds for
            ' its running direction, meaning the train passes through it without stopping.
            If NextBlock.m_CurrentRoute IsNot Nothing AndAlso NextBlock.DontStopOnEnd(NextBlock.CurrentTrainRunningDirection) Then
                ciagle = NextBlock
            Else
                Exit While
            End If
        End While
        Engine.Routes_Highlighted = Nothing
        'opóźnienie ustawienia semaforów (SignalSetDelay)
        Start_timerPrzedRuszeniem = New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnDisconect)
        Start_timerPrzedRuszeniem.Param = info
        AddHandler Start_timerPrzedRuszeniem.MinalCzas, AddressOf RUN_SetSignals
        Engine.Timer.Dodaj(Start_timerPrzedRuszeniem, TimeSpan.FromMilliseconds(DccEngine.Rand(Me.SignalSetDelay_Min, Me.SignalSetDelay_Max)))
        info.ret = True
    End Sub

    '''<summary>
    '''Wywołanie zwrotne timera Start_timerPrzedRuszeniem: ustawia semafory przy starcie składu
    '''i odlicza opóźnienie przed ruszeniem pociągu.
    ''' </summary>
    Private Sub RUN_SetSignals(ByVal param As Timer.TimerWpis, ByVal WasException As Exception)
        CzyscTimery(False)
        ' Any exception delivered by the timer is logged and aborts the start sequence.
        If WasException IsNot Nothing Then
            If Engine IsNot Nothing Then
                Engine.Log_Exception(WasException, "Train starting")
            End If
            Exit Sub
        End If

        Dim info As STARTInfo = CType(param.Param, STARTInfo)
        ' If the status changed during the delay, for example because STOPTRAIN set StopOrMissing,
        ' no signal is shown.
        If CurrentTrainStatus <> TrainStatuses.Running AndAlso CurrentTrainStatus <> TrainStatuses.Shunting Then Exit Sub
        'ustawienie semaforów
        Dim ciagle As Block = Me
        While ciagle IsNot Nothing
            Dim NextBlock As Block = ciagle.NextBlock
            If NextBlock Is Nothing Then Exit While
            Try
                If info.Mode = STARTInfo_Modes.StartTrain Then
                    ciagle.SemaphoreSet(ISemaphore.UISignalTypes.Signal_Go)
                ElseIf info.Mode = STARTInfo_Modes.StartTrain_Substitute Then
                    ciagle.SemaphoreSet(ISemaphore.UISignalTypes.Signal_Substitute)
                ElseIf ciagle.CurrentTrainStatus = TrainStatuses.Shunting Then
                    ciagle.SemaphoreSet(ISemaphore.UISignalTypes.Signal_Shunting)
                End If
            Catch ex As Exception
                If Engine IsNot Nothing Then Engine.Log_Exception(ex, "Block: ")
            End Try

            If NextBlock.m_CurrentRoute IsNot Nothing AndAlso NextBlock.DontStopOnEnd(NextBlock.CurrentTrainRunningDirection) Then
                ciagle = NextBlock
            Else
                Exit While
            End If
        End While
        ' The second stage is queued only for a controllable train, after a random delay between
        ' TrainStartDelay_Min and TrainStartDelay_Max. It replaces the field, whose first timer
        ' has already fired.
        If info.Mode <> STARTInfo_Modes.DontStartTrain Then
            If CurrentTrain IsNot Nothing AndAlso CanControlTrain(False) Then
                Start_timerPrzedRuszeniem = New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnDisconect)
                AddHandler Start_timerPrzedRuszeniem.MinalCzas, AddressOf RUN_BeforeStart
                Engine.Timer.Dodaj(Start_timerPrzedRuszeniem, TimeSpan.FromMilliseconds(DccEngine.Rand(Me.TrainStartDelay_Min, Me.TrainStartDelay_Max)))
            End If
        End If
    End Sub
    Private Sub RUN_BeforeStart(ByVal param As Timer.TimerWpis, ByVal WasException As Exception)
        CzyscTimery(False)
        If WasException IsNot Nothing Then
            If Engine IsNot Nothing Then
                Engine.Log_Exception(WasException, "Train starting")
            End If
            Exit Sub
        End If

        ' The delay may have outlasted the train or its running state, so both are checked again.
        If CurrentTrain Is Nothing Then Exit Sub
        If CurrentTrainStatus <> TrainStatuses.Running AndAlso CurrentTrainStatus <> TrainStatuses.Shunting Then Exit Sub

        ' A controllable train first receives only emergency-stop-off and direction, with no
        ' speed; the callback on the main context continues the chain. An uncontrollable train
        ' skips straight to the events.
        If CanControlTrain(False) Then
            Try
                With CurrentTrain
                    .Update(True, False, Nothing, Nothing)
                    .EmergencyStop = False
                    ' DriveForward is True exactly when the running direction equals the direction
                    ' the engine faces.
                    .DriveForward = (CurrentTrainRunningDirection = CurrentEngineDirection)
                    .SendLocChanges(Train.SendChanges_Flags.EmergencyStop Or Train.SendChanges_Flags.Direction, New EndOfJobCallback(AddressOf RUN_OnMainThread_FirstEvent, Engine.SynchContx), Nothing)
                End With
            Catch ex As Exception
                If Engine IsNot Nothing Then Engine.Log_Exception(ex, "RUN_BeforeStart: ")
            End Try
        Else
            Me.RUN_OnMainThread_FirstEvent(Nothing, Nothing)
        End If
    End Sub

    Private Sub RUN_OnMainThread_FirstEvent(ByVal ret As Object, ByVal callback As EndOfJobCallback)
        If CurrentTrain Is Nothing Then Exit Sub
        ' The block's before-start events run first; their completion callback runs the train's
        ' own before-start events, which in turn continue with RUN_StartEngine.
        Event_BeforeStartOnBlock.RunEvents(New SendOrPostCallback(AddressOf RUN_OnMainThread_SecondEvent), New WFEventContext(Engine, CurrentTrain, Me))
    End Sub
    Private Sub RUN_OnMainThread_SecondEvent(ByVal _Context As Object)
        Dim Context As WFEventContext = CType(_Context, WFEventContext)
        Context.ActiveTrain.Event_BeforeStartOnBlock.RunEvents(New SendOrPostCallback(AddressOf RUN_StartEngine), Context)
    End Sub

    ''' <summary>
    ''' The status and controllability are checked once more because the events may have changed
    ''' them. Non-shunting starts schedule the signal to return to stop.
    ''' </summary>
    Private Sub RUN_StartEngine(ByVal Context As Object)
        If CurrentTrain Is Nothing Then Exit Sub
        If CurrentTrainStatus <> TrainStatuses.Running AndAlso CurrentTrainStatus <> TrainStatuses.Shunting Then Exit Sub
        If CanControlTrain(False) = False Then Exit Sub
        If CurrentTrainStatus <> TrainStatuses.Shunting Then
            'po ruszeniu semafor wraca na sygnał stój
            KasowanieSemafora()
        End If

        Try
            With CurrentTrain
                .Update(True, False, Nothing, Nothing)
                .EmergencyStop = False
                .DriveForward = (CurrentTrainRunningDirection = CurrentEngineDirection)

                ' Predkosc holds km/h until it is converted below. Shunting uses the train's
                ' shunting maximum if set. Otherwise, for the running direction, the block's start
                ' speed passes through SpeedLimitCheck; failing that, the train's maximum is used
                ' under NoMoreThenMax; otherwise the train's normal speed. Example: RightTopEnd,
                ' SpeedAfterStart 0, Speed_MaximumKmH 80, NoMoreThenMax → 80.
                Dim Predkosc As Integer
                If CurrentTrainStatus = TrainStatuses.Shunting AndAlso _
                 .Speed_MaximumShuntingKmH > 0 Then
                    Predkosc = .Speed_MaximumShuntingKmH
                ElseIf CurrentTrainRunningDirection = BlockEnds.RightTopEnd Then
                    If SpeedAfterStart > 0 Then
                        Predkosc = SpeedLimitCheck(CurrentTrain, Me.SpeedAfterStart, Me.SpeedAfterStart_LimitType)
                    ElseIf .Speed_MaximumKmH > 0 AndAlso Me.SpeedAfterStart_LimitType = SpeedLimitTypes.NoMoreThenMax Then
                        Predkosc = .Speed_MaximumKmH
                    Else
                        Predkosc = .Speed_NormalKmH
                    End If
                ElseIf CurrentTrainRunningDirection = BlockEnds.LeftBottomEnd Then
                    If Me.SpeedAfterStart_ToLeftBottomEnd > 0 Then
                        Predkosc = SpeedLimitCheck(CurrentTrain, Me.SpeedAfterStart_ToLeftBottomEnd, Me.SpeedAfterStart_ToLeftBottomEnd_LimitType)
                    ElseIf .Speed_MaximumKmH > 0 AndAlso Me.SpeedAfterStart_ToLeftBottomEnd_LimitType = SpeedLimitTypes.NoMoreThenMax Then
                        Predkosc = .Speed_MaximumKmH
                    Else
                        Predkosc = .Speed_NormalKmH
                    End If
                End If

                If Predkosc = 0 Then
                    ' When no km/h value was found, the start speed is half of
                    ' .SpeedMax(.DriveForward), truncated by integer division. For example, 15
                    ' gives 7.
                    Predkosc = .SpeedMax(.DriveForward) \ 2
                Else
                    ' Converts km/h to the decoder's speed value, passing whether the engine faces
                    ' against the running direction.
                    Predkosc = .PredkoscKmH2Predkosc(Predkosc, CurrentEngineDirection <> CurrentTrainRunningDirection)
                End If

                ' The signal's speed limit is converted the same way and caps the start speed,
                ' including the half-maximum fallback value.
                Dim MaxSpeed As Integer = Me.CurrentMaxSpeedFromSignal(CurrentTrainRunningDirection)
                MaxSpeed = .PredkoscKmH2Predkosc(MaxSpeed, CurrentEngineDirection <> CurrentTrainRunningDirection)
                If MaxSpeed < Predkosc Then
                    Predkosc = MaxSpeed
                End If

                .Speed = Predkosc
                ' Speed, emergency stop and direction are sent together; the after-start events
                ' run only from the completion callback.
                .SendLocChanges(Train.SendChanges_Flags.Speed Or Train.SendChanges_Flags.EmergencyStop Or Train.SendChanges_Flags.Direction, New EndOfJobCallback(AddressOf RUN_StartEngine_FirstEvent, Engine.SynchContx), Nothing)
            End With
        Catch ex As Exception
            If Engine IsNot Nothing Then Engine.Log_Exception(ex, "BlockStart: ")
        End Try

    End Sub

    Private Sub RUN_StartEngine_FirstEvent(ByVal ret As Object, ByVal callback As EndOfJobCallback)
        ' A failed send is logged and the after-start events are skipped.
        If callback IsNot Nothing AndAlso callback.WasException IsNot Nothing Then
            If Engine IsNot Nothing Then
                Engine.Log_Exception(callback.WasException, "BlockStart: ")
            End If
            Exit Sub
        End If
        ' The block's after-start events run first, then the train's, through
        ' RUN_StartEngine_SecondEvent.
        Event_AfterStartOnBlock.RunEvents(New SendOrPostCallback(AddressOf RUN_StartEngine_SecondEvent), New WFEventContext(Engine, CurrentTrain, Me))

    End Sub
    Private Sub RUN_StartEngine_SecondEvent(ByVal _Context As Object)
        Dim Context As WFEventContext = CType(_Context, WFEventContext)
        Context.ActiveTrain.Event_AfterStartOnBlock.RunEvents(Context)
    End Sub
    Private Sub KasowanieSemafora()
        ' Only one return-to-stop timer can be pending; a second call while one waits leaves the
        ' existing timer in place.
        If Start_timerPoWyjechaniuZBloku_UstawRedSignal IsNot Nothing Then Exit Sub
        Dim opozniecue As TimeSpan
        ' The delay is random between SignalRedDelay_Min and SignalRedDelay_Max when a maximum is
        ' set, and a fixed 2 seconds otherwise.
        If SignalRedDelay_Max > 0 Then
            opozniecue = TimeSpan.FromMilliseconds(DccEngine.Rand(Me.SignalRedDelay_Min, Me.SignalRedDelay_Max))
        Else
            opozniecue = New TimeSpan(0, 0, 2)
        End If
        Start_timerPoWyjechaniuZBloku_UstawRedSignal = New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnDisconect)
        AddHandler Start_timerPoWyjechaniuZBloku_UstawRedSignal.MinalCzas, AddressOf KasowanieSemafora_Wykonaj
        Engine.Timer.Dodaj(Start_timerPoWyjechaniuZBloku_UstawRedSignal, opozniecue)
    End Sub
    Private Sub KasowanieSemafora_Wykonaj(ByVal param As Timer.TimerWpis, ByVal WasException As Exception)
        ' The field is cleared before anything else, so a later KasowanieSemafora can schedule
        ' again even when this run ends on an exception.
        Start_timerPoWyjechaniuZBloku_UstawRedSignal = Nothing
        If WasException IsNot Nothing Then
            If Engine IsNot Nothing Then
                Engine.Log_Exception(WasException, "Change signal to stop")
            End If
            Exit Sub
        End If
        SemaphoreSet(ISemaphore.UISignalTypes.Signal_Stop)
    End Sub

    ''' <summary>
    ''' Called when the train has left the block: the signal goes back to stop after the delay and
    ''' the tail route is released.
    ''' </summary>
    Public Sub Ruch_OnWyjechanoZBloku()
        KasowanieSemafora()
        REMOVETRAINTAIL(Nothing)
    End Sub

    Public Sub MOVETONEXTBLOCK(ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        If Engine IsNot Nothing AndAlso Engine.isRemoteMode AndAlso (ServerCtx Is Nothing OrElse ServerCtx.isFromRemoteServer = False) Then
            Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_MoveToNext, Me))
        Else
            ' A local move goes exactly one block, because blokKoncowy is Nothing; it keeps no
            ' tail and refreshes the UI.
            MOVETONEXTBLOCK2(Nothing, False, True, ServerCtx)
        End If
    End Sub

    ''' <summary>
    ''' Moves the train along its routes. It throws when there is no train or the status is
    ''' StopOrMissing, and it stops before touching blokKoncowy when that block is reached.
    ''' </summary>
    Private Sub MOVETONEXTBLOCK2(ByVal blokKoncowy As Block, ByVal PrzebiegDoRezerwacjiJakoOgon As Boolean, ByVal UI As Boolean, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        Ruch_Kontrola(True)
        If CurrentTrain Is Nothing Then Throw New ApplicationException(My.Resources.Resources.PlanszaBlok_RunMove_NoTrain)
        If CurrentTrainStatus = TrainStatuses.StopOrMissing Then Throw New ApplicationException(My.Resources.Resources.PlanszaBlok_RunMove_TrainCantStop)

        Dim tenBlock = Me 'ten blok
        Dim BlockNext As Block
        Dim LastNode As RouteNode
        Dim NewLastNode As Block.BlockEnds
        Do
            'operuję na lokomotywie w wybranym Block
            tenBlock.CzyscTimery(False)


            If tenBlock Is blokKoncowy Then
                Exit Do
            Else
                tenBlock.REMOVETRAINTAIL(Nothing)
            End If
            BlockNext = Nothing

            If tenBlock.m_CurrentRoute IsNot Nothing Then
                ' The next block is the one holding the last node of this block's current route.
                LastNode = tenBlock.m_CurrentRoute.Nodes.Item(tenBlock.m_CurrentRoute.Nodes.Count - 1)
                BlockNext = LastNode.Cell.Block


                ' IsBlockEnd reports the end the train entered through, and the running direction
                ' becomes 1 minus that value. A train entering at the end with value 0 therefore
                ' runs toward the end with value 1, and vice versa.
                BlockNext.IsBlockEnd(LastNode.Cell, LastNode.EnterCorner, NewLastNode)
                BlockNext.CurrentTrainRunningDirection = CType(1 - NewLastNode, BlockEnds)

                ' The engine keeps its facing relative to travel. If the running direction flips,
                ' the engine direction flips too; for example, RightTopEnd/RightTopEnd becomes
                ' LeftBottomEnd/LeftBottomEnd, so DriveForward stays the same.
                If BlockNext.CurrentTrainRunningDirection = tenBlock.CurrentTrainRunningDirection Then
                    BlockNext.CurrentEngineDirection = tenBlock.CurrentEngineDirection
                Else
                    If tenBlock.CurrentEngineDirection = BlockEnds.RightTopEnd Then
                        BlockNext.CurrentEngineDirection = BlockEnds.LeftBottomEnd
                    Else
                        BlockNext.CurrentEngineDirection = BlockEnds.RightTopEnd
                    End If
                End If

                BlockNext.CurrentTrainHasEngineOnEnd = tenBlock.CurrentTrainHasEngineOnEnd

                'przeniesienie samej lokomotywy
                Dim tmpTag As Train = tenBlock.CurrentTrain 'tymczasowa wartość potrzebna w poniższej operacji przenoszenia
                ' The field is cleared directly and the block redrawn before the train is assigned
                ' to the next block's property, so the train is never shown in both blocks.
                tenBlock.m_CurrentTrain = Nothing
                tenBlock.RedrawWholeBlock(Nothing)
                BlockNext.CurrentTrain = tmpTag
                'jeżeli przebieg nie zostaje jako ogon, to zwalniam dotychczasowy przebieg
                If Not PrzebiegDoRezerwacjiJakoOgon Then
                    tenBlock.Urzadzenia_WlaczWylacz(tenBlock.m_CurrentRoute, False, Nothing)
                    tenBlock.CurrentRoute_Set(Nothing, CellBase.Reservation_Statuses.Wolny, ServerCtx)
                Else
                    'przebieg zostaje jako ogon następnego bloku
                    BlockNext.REMOVETRAINTAIL(Nothing)
                    Dim tmpOgon As Route = tenBlock.CurrentRoute 'tymczasowa wartosć potrzenba w poniższych operacjach przenoszenia
                    tenBlock.CurrentRoute_Set(Nothing, CellBase.Reservation_Statuses.Wolny, ServerCtx)
                    BlockNext.CurrentTrainTailRoute = tmpOgon
                End If

                If UI Then BlockNext.LokomotywaWBloku(False)
            End If

            ' The block just left is always set to StopOrMissing. The loop continues only toward a
            ' named blokKoncowy and only while a next block was found.
            tenBlock.CurrentTrainStatus = TrainStatuses.StopOrMissing
            If BlockNext Is Nothing OrElse blokKoncowy Is Nothing Then
                Exit Do
            Else
                tenBlock = BlockNext
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Local removal switches off the devices on the tail route before dropping it; with no tail it
    ''' does nothing.
    ''' </summary>
    Public Sub REMOVETRAINTAIL(ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        If Engine IsNot Nothing Then Engine.CheckMainThread()
        If Engine IsNot Nothing AndAlso Engine.isRemoteMode AndAlso (ServerCtx Is Nothing OrElse ServerCtx.isFromRemoteServer = False) Then
            Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_RemoveTail, Me))
        Else
            If CurrentTrainTailRoute IsNot Nothing Then
                Urzadzenia_WlaczWylacz(CurrentTrainTailRoute, False, Nothing)
                CurrentTrainTailRoute = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks every node of the route and the tail with the fault flag, cancels the timers and sets
    ''' StopOrMissing. It commands the locomotive to stop only when CanControlTrain accepts the
    ''' given manual-control flag. RUN later clears these marks when restarting from IsError.
    ''' </summary>
    Public Sub STOPTRAIN(ByVal Awaria As Boolean, ByVal RecznieSterowaneTezZatrzymaj As Boolean, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        Ruch_Kontrola(True)
        If Engine IsNot Nothing AndAlso Engine.isRemoteMode = True AndAlso (ServerCtx Is Nothing OrElse ServerCtx.isFromRemoteServer = False) Then
            Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Stop, Me))
            Exit Sub
        End If

        Dim r As RouteNode
        If m_CurrentRoute IsNot Nothing Then
            For Each r In m_CurrentRoute.Nodes
                r.Cell.Ruch_wewn_UstawAwaria(r, Awaria)
            Next
        End If
        If CurrentTrainTailRoute IsNot Nothing Then
            For Each r In CurrentTrainTailRoute.Nodes
                r.Cell.Ruch_wewn_UstawAwaria(r, Awaria)
            Next
        End If
        CzyscTimery(False)
        CurrentTrainStatus = TrainStatuses.StopOrMissing

        If CurrentTrain IsNot Nothing AndAlso CanControlTrain(RecznieSterowaneTezZatrzymaj) Then
            CurrentTrain.StopTrain(Awaria)
        End If
    End Sub

    ''' <summary>
    ''' Zwraca liste wszystkich routes zaczynających się w danym End bloku
    ''' </summary>
    ''' <param name="fast">Jeżeli true, to szybsze, ale jest możliwość, że jakakolwiek trasa z tego kierunki może nie być zaliczona. 
    ''' Jeżeli false, to pewniejsze, ale wolniejsze
    ''' </param>
    Public Function RoutesFromThisBlock(ByVal blockend As BlockEnds, ByVal fast As Boolean) As List(Of Route)
        ' Returns routes whose first node is this block's end cell, leaving through corners 0–3
        ' for RightTopEnd or 4 and above for LeftBottomEnd. For example, LeaveCorner 2 counts for
        ' RightTopEnd and 5 does not. A missing end cell gives an empty list.
        Dim DoSprawdzenia As New List(Of Route)
        Dim cell As CellBase = Me.CellEnd(blockend)
        If cell Is Nothing Then Return DoSprawdzenia

        If fast Then
            ' The fast path scans only routes reachable from the cell's own route nodes. A route
            ' can appear there through several nodes, so duplicates are skipped by reference.
            For Each rn As RouteNode In cell.RouteNodes
                Dim r As Route = rn.Route
                If r Is Nothing Then Continue For
                Dim NieMaTrasyNaList As Boolean = True
                For Each r2 As Route In DoSprawdzenia
                    If r Is r2 Then NieMaTrasyNaList = False : Exit For
                Next
                If NieMaTrasyNaList = False Then Continue For

                Dim Nodes As RouteNode_List = r.Nodes
                If Nodes.Count <= 0 OrElse Nodes(0).Cell Is cell = False Then Continue For
                If blockend = BlockEnds.RightTopEnd Then
                    If Nodes(0).LeaveCorner <= 3 Then DoSprawdzenia.Add(r)
                Else
                    If Nodes(0).LeaveCorner >= 4 Then DoSprawdzenia.Add(r)
                End If
            Next
        Else
            ' The slow path scans every route of the Engine once, so it needs no duplicate check.
            For Each r As Route In Engine.Routes
                Dim Nodes As RouteNode_List = r.Nodes
                If Nodes.Count <= 0 OrElse Nodes(0).Cell Is cell = False Then Continue For
                If blockend = BlockEnds.RightTopEnd Then
                    If Nodes(0).LeaveCorner <= 3 Then DoSprawdzenia.Add(r)
                Else
                    If Nodes(0).LeaveCorner >= 4 Then DoSprawdzenia.Add(r)
                End If
            Next
        End If

        Return DoSprawdzenia
    End Function
    ''' <summary>
    ''' Zwraca liste wszystkich routes kończących się w danym End bloku
    ''' </summary>
    ''' <param name="fast">Jeżeli true, to szybsze, ale jest możliwość, że jakakolwiek trasa z tego kierunki może nie być zaliczona. 
    ''' Jeżeli false, to pewniejsze, ale wolniejsze</param>
    Public Function RoutesToThisBlock(ByVal blockend As BlockEnds, ByVal fast As Boolean) As List(Of Route)
        ' The mirror of RoutesFromThisBlock: it tests the last node and its EnterCorner with the
        ' same 0–3 and 4-and-above split, and also returns an empty list when the end cell is
        ' missing.
        Dim DoSprawdzenia As New List(Of Route)
        Dim cell As CellBase = Me.CellEnd(blockend)
        If cell Is Nothing Then Return DoSprawdzenia

        If fast Then
            ' The fast path sees only routes referenced from this cell's nodes, and a route
            ' reached through several nodes is added once.
            For Each rn As RouteNode In cell.RouteNodes
                Dim r As Route = rn.Route
                If r Is Nothing Then Continue For
                Dim NieMaTrasyNaList As Boolean = True
                For Each r2 As Route In DoSprawdzenia
                    If r Is r2 Then NieMaTrasyNaList = False : Exit For
                Next
                If NieMaTrasyNaList = False Then Continue For

                Dim Nodes As RouteNode_List = r.Nodes
                If Nodes.Count <= 0 OrElse Nodes(Nodes.Count - 1).Cell Is cell = False Then Continue For
                If blockend = BlockEnds.RightTopEnd Then
                    If Nodes(Nodes.Count - 1).EnterCorner <= 3 Then DoSprawdzenia.Add(r)
                Else
                    If Nodes(Nodes.Count - 1).EnterCorner >= 4 Then DoSprawdzenia.Add(r)
                End If
            Next
        Else
            ' The slow path checks every route of the Engine.
            For Each r As Route In Engine.Routes
                Dim Nodes As RouteNode_List = r.Nodes
                If Nodes.Count <= 0 OrElse Nodes(Nodes.Count - 1).Cell Is cell = False Then Continue For
                If blockend = BlockEnds.RightTopEnd Then
                    If Nodes(Nodes.Count - 1).EnterCorner <= 3 Then DoSprawdzenia.Add(r)
                Else
                    If Nodes(Nodes.Count - 1).EnterCorner >= 4 Then DoSprawdzenia.Add(r)
                End If
            Next
        End If

        Return DoSprawdzenia
    End Function

#End Region

End Class
