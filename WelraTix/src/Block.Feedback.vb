' Cancels a train's run along a chain of routed blocks, and turns DCC feedback reports into train
' movement for this block. A report is classified as coming from the start sensor, the end sensor
' or both, using the binding's BindType and the running direction. It is then either applied at
' once or held for a minimum time by timer A (start side) or timer B (end side), with the pending
' state kept in fields. ZmianaStanu_Feedback_Wykonaj applies it: it runs the feedback events, then
' starts entry handling (Ruch_OnWjechanoDoBloku) or exit handling. Entry handling chains block and
' train events through RunEvents callbacks, computes times from the train's speed profile, and
' starts timers that slow the train and then brake it. Route devices are switched by an
' asynchronous node walk driven by EndOfJobCallback.
Option Strict On
Option Explicit On
Imports System.Threading
Imports CydaRio

Partial Public Class Block
    Implements System.Runtime.Serialization.ISerializable, IBindToDCCItem

    ''' <summary>
    ''' Ruch_Kontrola(True) runs first, so its checks throw even before a remote call is forwarded,
    ''' and edit mode is allowed. In remote mode, a call that did not come from the remote server is
    ''' sent to the server as Block_Cancel and nothing is changed locally; only a call whose
    ''' ServerCtx comes from the remote server goes on to the local path.
    ''' </summary>
    Public Sub CANCEL(ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        Ruch_Kontrola(True)
        If Engine IsNot Nothing AndAlso Engine.isRemoteMode Then
            If ServerCtx Is Nothing OrElse Not ServerCtx.isFromRemoteServer Then
                Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Cancel, Me))
                Return
            End If
        End If

        StopTrain(False, False, ServerCtx)

        ' Walks forward through the chain. Each block's successor is the block of the last node of
        ' its current route. The walk stops at a block with no route, or at a successor that
        ' already holds a train. Example: A is routed to B, B is routed to C, and C holds a train.
        ' A and B are cleared, while C only loses its m_PreviousBlock link and is redrawn.
        Dim currBlock As Block = Me
        While True
            Dim nextBlock As Block
            ' The successor must be read here, before CurrentRoute_Set(Nothing) below clears the
            ' route it comes from.
            If currBlock.m_CurrentRoute Is Nothing OrElse currBlock.m_CurrentRoute.Nodes.Count = 0 Then nextBlock = Nothing Else nextBlock = currBlock.m_CurrentRoute.Nodes(currBlock.m_CurrentRoute.Nodes.Count - 1).Cell.Block
            currBlock.CzyscTimery(False)
            If currBlock.m_CurrentRoute IsNot Nothing Then
                ' Devices along the route are switched off before the route is released. The
                ' callback is Nothing, so a switching failure is only logged by Urzadzenia_Nast.
                Urzadzenia_WlaczWylacz(currBlock.m_CurrentRoute, False, Nothing)
                currBlock.CurrentRoute_Set(Nothing, CellBase.Reservation_Statuses.Wolny, ServerCtx)
            End If
            If currBlock.CurrentTrainTailRoute IsNot Nothing Then
                Urzadzenia_WlaczWylacz(currBlock.CurrentTrainTailRoute, False, Nothing)
                currBlock.CurrentTrainTailRoute = Nothing
            End If
            currBlock.CurrentTrainStatus = TrainStatuses.StopOrMissing
            currBlock.RedrawWholeBlock(Nothing)

            ' Every block cleared by the walk gets a stop signal, not only the block CANCEL was
            ' called on.
            currBlock.SemaphoreSet(ISemaphore.UISignalTypes.Signal_Stop)

            If nextBlock Is Nothing Then Exit While
            ' Cuts the successor's link back to this block, so backward walks over PreviousBlock,
            ' as in ZmianaStanu_Feedback_Wykonaj, no longer reach the cancelled chain.
            nextBlock.m_PreviousBlock = Nothing
            nextBlock.RedrawWholeBlock(Nothing)
            If nextBlock.CurrentTrain IsNot Nothing Then Exit While
            currBlock = nextBlock
        End While

    End Sub

#Region " Ruch pojazdow "

    ''' <summary>
    ''' Throws ApplicationException with a resource message at the first failed check. The checks
    ''' run in this order: engine present, main thread, train present, block has cells, not in edit
    ''' mode (skipped when DozwolonaEdycja is True), no current reservation.
    ''' </summary>
    Private Sub Ruch_Kontrola(ByVal DozwolonaEdycja As Boolean)
        If Engine Is Nothing Then Throw New System.ApplicationException(My.Resources.PlanszaBlok_RunCheck_NoEngine)
        Engine.CheckMainThread()
        If Me.IsFree(False) Then Throw New System.ApplicationException(My.Resources.PlanszaBlok_RunCheck_NoTrain)
        If Me.IsWithoutCells Then Throw New System.ApplicationException(My.Resources.PlanszaBlok_RunCheck_BlockCantBeEmpty)
        If Not DozwolonaEdycja AndAlso Engine.EditMode Then Throw New System.ApplicationException(My.Resources.PlanszaBlok_RunCheck_NoEditMode)
        If Me.CurrentReservation_IsPresent Then Throw New System.ApplicationException(My.Resources.PlanszaBlok_RunCheck_Reserved)
    End Sub

    ''' <summary>
    ''' Starts the asynchronous walk over the route's nodes. An empty route does nothing, and the
    ''' caller's callback is then never called. The EndOfJobCallback keeps the caller's callback as
    ''' PrevCallback and sends each completion back to Urzadzenia_Nast on Engine.SynchContx. Its
    ''' Param holds the route, the current node and the on/off flag, and the first step is called
    ''' directly with no result.
    ''' </summary>
    Private Sub Urzadzenia_WlaczWylacz(ByVal przebieg As Route, ByVal Wlacz As Boolean, ByVal callback As EndOfJobCallback)
        If przebieg.Nodes.Count > 0 Then
            Dim EndOfJob As New EndOfJobCallback(callback, AddressOf Urzadzenia_Nast, Engine.SynchContx)
            Dim Par As New Urzadzenia_Arg
            With Par
                .przebieg = przebieg
                .Akt = przebieg.Nodes(0)
                .Wlacz = Wlacz
            End With
            EndOfJob.Param = Par
            Urzadzenia_Nast(Nothing, EndOfJob)
        End If
    End Sub
    ''' <summary>
    ''' Each call starts at par.Akt and moves Akt on before acting on a node. It then issues at most
    ''' one state change, passing this same callback, so the completion comes back here and the walk
    ''' resumes from the stored node. Nodes that need no change are passed over within the loop. The
    ''' loop ends when the current node is the last one or is no longer found in the route, so the
    ''' last node is not acted on. Example: for nodes [D1, S, D2], D1 and S are handled and D2 is
    ''' not.
    ''' </summary>
    Private Sub Urzadzenia_Nast(ByVal ret As Object, ByVal callback As EndOfJobCallback)
        ' A failure reported by the previous state change ends the walk. It goes to the caller's
        ' callback, or is logged when there is none.
        If callback.WasException IsNot Nothing Then
            If callback.PrevCallback IsNot Nothing Then
                callback.PrevCallback.CallCallback(Nothing, callback.WasException)
            Else
                Engine.Log_Exception(callback.WasException, "Block: ")
            End If
            Return
        End If
        Dim par As Urzadzenia_Arg = DirectCast(callback.Param, Urzadzenia_Arg)

        With par
            While True
                Dim ELEMENT As RouteNode = par.Akt
                Dim indx As Integer = .przebieg.Nodes.IndexOf(CType(.Akt, RouteNode))
                If indx >= 0 AndAlso (indx + 1) < .przebieg.Nodes.Count Then

                    ' Akt must advance before the asynchronous call so that the resumed call
                    ' continues after this node instead of repeating it.
                    .Akt = .przebieg.Nodes(indx + 1)

                    If TypeOf (ELEMENT.Cell) Is Device Then
                        With DirectCast(ELEMENT.Cell, Device)
                            ' A device is switched only when CanChangeState answers Yes; otherwise
                            ' the loop moves on to the next node.
                            If .CanChangeState(False, 0, Nothing) = CellBase.CanChangeState_Answer.Yes Then
                                If par.Wlacz Then
                                    .ChangeState(Device.Statuses.StatusOn, callback, Nothing, False)
                                Else
                                    .ChangeState(Device.Statuses.StatusOff, callback, Nothing, False)
                                End If
                                ' Returns here and waits: the ChangeState completion re-enters
                                ' Urzadzenia_Nast through the callback.
                                Exit Sub
                            End If
                        End With
                    End If

                    ' Applies only when switching off and when the RestoreSwitchAfterRemoveRoute
                    ' parameter is set. The switch's states for indices 0 and 1 each go to
                    ' NotStraight where NoStraightIsDefault says so, and to Straight otherwise.
                    If Engine.Parameters.RestoreSwitchAfterRemoveRoute AndAlso Not par.Wlacz AndAlso TypeOf (ELEMENT.Cell) Is Switch Then
                        Dim sw = DirectCast(ELEMENT.Cell, Switch)
                        If sw.CanChangeState(False, 0, ELEMENT.Route) = CellBase.CanChangeState_Answer.Yes Then
                            Dim newState0 = Switch.Statuses.Straight
                            Dim newState1 = Switch.Statuses.Straight
                            If sw.NoStraightIsDefault(0) Then newState0 = Switch.Statuses.NotStraight
                            If sw.NoStraightIsDefault(1) Then newState1 = Switch.Statuses.NotStraight
                            sw.Wykonaj_ZmienStany(newState0, newState1, False, ELEMENT.Route, callback)

                            Exit Sub
                        End If
                    End If

                Else
                    Exit While
                End If
            End While
        End With
        ' Reached only when the walk has run out of nodes; the caller's callback is then told the
        ' job finished, with no result.
        If callback.PrevCallback IsNot Nothing Then callback.PrevCallback.CallCallback()
    End Sub


    ''' <summary>
    ''' Processing is skipped entirely when Engine.Bob.CheckLevel(100) is true, and the block is
    ''' still redrawn. Stan is only compared with zero: nonzero runs the OnFeedbackOn events and
    ''' zero runs the OnFeedbackOff events.
    ''' </summary>
    Public Sub FeedbackFromDCCItem(ByVal Stan As Integer, ByVal wiez As WiezSystemAPulpit, ByVal powod As IBindToDCCItem.FeedbackReason, ByVal elem As SystemElementBaza, ByVal par As Object) Implements IBindToDCCItem.FeedbackFromDCCItem
        If Engine IsNot Nothing Then Engine.CheckMainThread()

        Dim CzyElementPoczatkowy, CzyElementKoncowy, CzyTimerA As Boolean
        If Not Engine.Bob.CheckLevel(100) Then
            ' With no binding, or BindType 1, one report counts as both start and end sensor and
            ' uses timer A. Otherwise the running direction decides the meaning. Toward
            ' LeftBottomEnd, BindType 11 is the start sensor (timer A) and 10 is the end sensor
            ' (timer B); in the other direction the two are swapped. Any other BindType sets
            ' neither flag, so only the parts of ZmianaStanu_Feedback_Wykonaj not tied to these
            ' flags can run, and only when no minimum time applies.
            If wiez Is Nothing OrElse wiez.BindType = 1 Then
                CzyElementPoczatkowy = True
                CzyElementKoncowy = True
                CzyTimerA = True
            Else

                If Me.CurrentTrainRunningDirection = BlockEnds.LeftBottomEnd Then
                    If wiez.BindType = 11 Then
                        CzyElementPoczatkowy = True
                        CzyTimerA = True
                    ElseIf wiez.BindType = 10 Then
                        CzyElementKoncowy = True
                        CzyTimerA = False
                    End If
                Else
                    If wiez.BindType = 10 Then
                        CzyElementPoczatkowy = True
                        CzyTimerA = True
                    ElseIf wiez.BindType = 11 Then
                        CzyElementKoncowy = True
                        CzyTimerA = False
                    End If
                End If
            End If

            Dim czyPominac As Boolean = False
            ' Works as a debounce. While a timer for this side is pending, a new report never
            ' starts another one. A report with a different state cancels the pending timer, and
            ' the report itself is dropped too. Example: with a 200 ms minimum, "on" at 0 ms and
            ' "off" at 50 ms means neither is applied. The next report starts a fresh timer.
            If CzyElementPoczatkowy OrElse CzyElementKoncowy Then
                If CzyTimerA Then
                    If Feedback_TimerA IsNot Nothing Then
                        If Feedback_TimerA_Stan <> Stan Then
                            RemoveHandler Feedback_TimerA.MinalCzas, AddressOf ZmianaStanu_TimerA_Koniec
                            Engine.Timer.Usun(Feedback_TimerA)
                            Feedback_TimerA = Nothing
                        End If
                        czyPominac = True
                    End If
                Else
                    If Feedback_TimerB IsNot Nothing Then
                        If Feedback_TimerB_Stan <> Stan Then
                            RemoveHandler Feedback_TimerB.MinalCzas, AddressOf ZmianaStanu_TimerB_Koniec
                            Engine.Timer.Usun(Feedback_TimerB)
                            Feedback_TimerB = Nothing
                        End If
                        czyPominac = True
                    End If
                End If
            End If

            If Not czyPominac Then
                ' The block's own FeedbackMinTimeMs overrides the engine parameter when it has a
                ' value. Zero or a negative value applies the report at once.
                If Me.FeedbackMinTimeMs.GetValueOrDefault(Engine.Parameters.FeedbackMinTimeMs) <= 0 Then
                    ZmianaStanu_Feedback_Wykonaj(Stan, CzyElementPoczatkowy, CzyElementKoncowy)
                Else
                    If CzyElementPoczatkowy OrElse CzyElementKoncowy Then
                        If CzyTimerA Then
                            If Feedback_TimerA Is Nothing Then
                                ' The state and flags go into fields because the timer handler
                                ' receives only the TimerWpis. ZmianaStanu_TimerA_Koniec reads
                                ' them back when the time has passed.
                                Feedback_TimerA_Stan = Stan
                                Feedback_TimerA_CzujnikPocz = CzyElementPoczatkowy
                                Feedback_TimerA_CzujnikKon = CzyElementKoncowy

                                Feedback_TimerA = New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnPowerOffOrDisconnect)
                                AddHandler Feedback_TimerA.MinalCzas, AddressOf ZmianaStanu_TimerA_Koniec
                                Engine.Timer.Dodaj(Feedback_TimerA, TimeSpan.FromMilliseconds(Me.FeedbackMinTimeMs.GetValueOrDefault(Engine.Parameters.FeedbackMinTimeMs)))
                            End If
                        Else
                            If Feedback_TimerB Is Nothing Then
                                Feedback_TimerB_Stan = Stan
                                Feedback_TimerB_CzujnikPocz = CzyElementPoczatkowy
                                Feedback_TimerB_CzujnikKon = CzyElementKoncowy

                                Feedback_TimerB = New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnPowerOffOrDisconnect)
                                AddHandler Feedback_TimerB.MinalCzas, AddressOf ZmianaStanu_TimerB_Koniec
                                Engine.Timer.Dodaj(Feedback_TimerB, TimeSpan.FromMilliseconds(Me.FeedbackMinTimeMs.GetValueOrDefault(Engine.Parameters.FeedbackMinTimeMs)))
                            End If
                        End If
                    End If
                End If
            End If

        End If
        ' Redraw happens on every path, including skipped and pending reports.
        RedrawWholeBlock(Nothing)
    End Sub
    ''' <summary>
    ''' Clears the timer field first, so a later report can start a fresh timer. If the timer
    ''' reports an exception, it is logged and the stored state is dropped; otherwise the stored
    ''' state is applied.
    ''' </summary>
    Private Sub ZmianaStanu_TimerA_Koniec(ByVal Wpis As Timer.TimerWpis, ByVal WasException As System.Exception)
        If Feedback_TimerA IsNot Nothing Then
            RemoveHandler Feedback_TimerA.MinalCzas, AddressOf ZmianaStanu_TimerA_Koniec
            Engine.Timer.Usun(Feedback_TimerA)
            Feedback_TimerA = Nothing
        End If
        If WasException IsNot Nothing Then
            Engine.Log_Exception(WasException, "Block: " & Me.Name)
            Exit Sub
        End If
        ZmianaStanu_Feedback_Wykonaj(Feedback_TimerA_Stan, Feedback_TimerA_CzujnikPocz, Feedback_TimerA_CzujnikKon)
    End Sub
    ''' <summary>
    ''' Same as the timer A handler, but for the end-side state stored with timer B.
    ''' </summary>
    Private Sub ZmianaStanu_TimerB_Koniec(ByVal Wpis As Timer.TimerWpis, ByVal WasException As System.Exception)
        If Feedback_TimerB IsNot Nothing Then
            RemoveHandler Feedback_TimerB.MinalCzas, AddressOf ZmianaStanu_TimerB_Koniec
            Engine.Timer.Usun(Feedback_TimerB)
            Feedback_TimerB = Nothing
        End If
        If WasException IsNot Nothing Then
            Engine.Log_Exception(WasException, "Block: " & Me.Name)
            Exit Sub
        End If
        ZmianaStanu_Feedback_Wykonaj(Feedback_TimerB_Stan, Feedback_TimerB_CzujnikPocz, Feedback_TimerB_CzujnikKon)
    End Sub

    ''' <summary>
    ''' Finds the train the report belongs to. It walks back over PreviousBlock through empty
    ''' blocks, stopping at a block that has a train or at the start of the chain. The active train
    ''' for the events is that block's train when one is found, and otherwise this block's own
    ''' train, which may be Nothing.
    ''' </summary>
    Private Sub ZmianaStanu_Feedback_Wykonaj(ByVal Stan As Integer, ByVal ToCzujnikPoczatkowy As Boolean, ByVal ToCzujnikKoncowy As Boolean)

        Dim fromBlock As Block = Me.PreviousBlock
        While fromBlock IsNot Nothing AndAlso fromBlock.CurrentTrain Is Nothing AndAlso fromBlock.PreviousBlock IsNot Nothing
            fromBlock = fromBlock.PreviousBlock
        End While

        Dim activeTrain As Train = Me.CurrentTrain
        If fromBlock IsNot Nothing AndAlso fromBlock.CurrentTrain IsNot Nothing Then activeTrain = fromBlock.CurrentTrain


        Dim EventContext = New WFEventContext(Engine, activeTrain, Me)
        ' Events run first, whatever the sensor flags are, so they also fire for reports that
        ' cause no movement.
        If Stan <> 0 Then
            Event_OnFeedbackOn.RunEvents(EventContext)
        Else
            Event_OnFeedbackOff.RunEvents(EventContext)
        End If

        ' Entry counts only when the start sensor turns on, this block is empty, and the train
        ' behind is moving, braking, in error, or shunting under control. A stopped train behind
        ' the block therefore does not move in.
        If ToCzujnikPoczatkowy AndAlso Stan <> 0 AndAlso Me.CurrentTrain Is Nothing AndAlso fromBlock IsNot Nothing AndAlso fromBlock.CurrentTrain IsNot Nothing Then
            If fromBlock.CurrentTrainStatus = TrainStatuses.Running OrElse fromBlock.CurrentTrainStatus = TrainStatuses.BeforeSlowDown OrElse fromBlock.CurrentTrainStatus = TrainStatuses.Breaking OrElse fromBlock.CurrentTrainStatus = TrainStatuses.IsError OrElse (fromBlock.CurrentTrainStatus = TrainStatuses.Shunting AndAlso fromBlock.CanControlTrain(False)) Then
                Ruch_OnWjechanoDoBloku()
            End If
        End If
        ' A nonzero report on an empty block with no predecessor can ask the user to bind a new
        ' train, when AskUserToBindNewTrain is set.
        If Stan <> 0 AndAlso Me.CurrentTrain Is Nothing AndAlso Me.PreviousBlock Is Nothing AndAlso Me.AskUserToBindNewTrain AndAlso Engine IsNot Nothing Then Engine.OnAskToBindNewTrainToBlock(Me)
        ' Exit counts only when the end sensor turns off while the block's train is Running or
        ' Shunting. When AutoUnBindTrainOnLeaveBlock_Direction matches the running direction,
        ' CANCEL runs while the train is still bound, and only then is the train removed.
        If ToCzujnikKoncowy AndAlso Stan = 0 Then
            If Me.CurrentTrain IsNot Nothing AndAlso (Me.CurrentTrainStatus = TrainStatuses.Running OrElse Me.CurrentTrainStatus = TrainStatuses.Shunting) Then Ruch_OnWyjechanoZBloku()

            If Me.CurrentTrain IsNot Nothing AndAlso (Me.CurrentTrainStatus = TrainStatuses.Running OrElse Me.CurrentTrainStatus = TrainStatuses.Shunting) AndAlso Me.AutoUnBindTrainOnLeaveBlock_Direction = Me.CurrentTrainRunningDirection Then
                Me.CANCEL(Nothing)
                Me.CurrentTrain = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reached only from ZmianaStanu_Feedback_Wykonaj after a predecessor with a train was found,
    ''' so PreviousBlock is not Nothing here. The walk goes back to the first block of the chain,
    ''' stopping if the chain loops back to this block. MOVETONEXTBLOCK2 then moves the train from
    ''' that block into this one.
    ''' </summary>
    Private Sub Ruch_OnWjechanoDoBloku()

        Dim fromBlock = Me.PreviousBlock
        While fromBlock.PreviousBlock IsNot Nothing AndAlso fromBlock.PreviousBlock IsNot Me
            fromBlock = fromBlock.PreviousBlock
        End While

        fromBlock.MOVETONEXTBLOCK2(Me, True, False, Nothing)

        If Me.CurrentTrain IsNot Nothing Then
            ' Events run in this order: the block's BeforeBlockEnter, then the train's
            ' BeforeBlockEnter, then the main entry handling.
            Event_BeforeBlockEnter.RunEvents(AddressOf Ruch_OnWjechanoDoBloku_SecondBeforeEvent, New WFEventContext(Engine, Me.CurrentTrain, Me))
        Else
            ' With no train, no Before events run and handling goes straight to the main step.
            Ruch_OnWjechanoDoBloku_Main()
        End If
    End Sub

    Private Sub Ruch_OnWjechanoDoBloku_SecondBeforeEvent(ByVal _Context As Object)
        Dim EventContext As WFEventContext = CType(_Context, WFEventContext)
        EventContext.ActiveTrain.Event_BeforeBlockEnter.RunEvents(AddressOf Ruch_OnWjechanoDoBloku_Main, EventContext)
    End Sub

    ''' <summary>
    ''' The two branches depend on status. If the train is not Running, this is a stopping block:
    ''' timer A waits before slowing, and timer B, stored in OpoznienieHamowania, waits before
    ''' braking. A Running train passes through: its speed is limited by the passing-by limit and
    ''' the signal, and one timer leads to minalCzas_LokomotywaWBloku.
    ''' </summary>
    Private Sub Ruch_OnWjechanoDoBloku_Main(Optional ByVal _Context As Object = Nothing)

        'sprawdzamy czy pojazd wjeżdza do bloku objętego rozkładem
        If Me.TimeTableBlocks.Count > 0 Then
            ' Only start blocks of running timetables are told of the arrival, and only when the
            ' current item is this node and it waits for the train to enter.
            Dim timeTmp = Engine.Clock_CurrTime
            For Each ttBlock In Me.TimeTableBlocks
                If ttBlock.Block Is Me AndAlso ttBlock.BlockType = TimeTableBlock.BlockTypes.StartBlock AndAlso ttBlock.TimeTableNode.WaitForTrainEnter AndAlso ttBlock.TimeTableNode.TimeTable.Status = TimeTable.Statuses.Running AndAlso ttBlock.TimeTableNode.TimeTable.CurrItem Is ttBlock.TimeTableNode Then
                    ttBlock.TimeTableNode.TimeTable.OnTrainArriveOnBlock(timeTmp)
                End If
            Next
            timeTmp = Nothing
        End If


        If Me.CurrentTrainStatus <> TrainStatuses.Running Then
            ' These defaults stay in place when there is no train or no usable profile. With timer
            ' A at 0, slowing starts at once, and braking follows after 2 s.
            Dim timerA_Time As Double = 0.0 ' czas przez jaki pojazd te przejeżdza - przyspiesza lub zwalnia , rzeczywistość
            Dim timerB_Time As Double = 2.0 'czas po którym pociąg zatrzyma się
            Dim PozostaloKm As Double

            Dim szybkosc28 As Integer = 0
            Dim szybkosc As Integer = 0
            If Me.CurrentTrain IsNot Nothing Then
                With Me.CurrentTrain
                    Try
                        .Update(True, False, Nothing, Nothing)
                    Catch ex As Exception
                        Engine.Log_Exception(ex, .Name)
                    End Try

                    ' Target speed comes from the per-direction SpeedBeforeStop in km/h. If that
                    ' is zero, the train's Speed_SlowKmH is used, and if that is also zero, a
                    ' quarter of the current speed. Example: Speed 100 with both zero gives 25.
                    ' The result is capped at the current speed and also converted with
                    ' PredkoscToPredkosc28 for the profile lookups.
                    Dim szybkoscKmH As Integer
                    If Me.CurrentTrainRunningDirection = BlockEnds.RightTopEnd Then
                        szybkoscKmH = Me.SpeedBeforeStop
                    Else
                        szybkoscKmH = Me.SpeedBeforeStop_ToLeftBottomEnd
                    End If

                    If szybkoscKmH = 0 Then
                        If .Speed_SlowKmH = 0 Then
                            szybkosc = .Speed \ 4
                        Else
                            szybkosc = .PredkoscKmH2Predkosc(.Speed_SlowKmH, Not .DriveForward)
                        End If
                    Else
                        szybkosc = .PredkoscKmH2Predkosc(szybkoscKmH, Not .DriveForward)
                    End If
                    If szybkosc > .Speed Then szybkosc = .Speed
                    szybkosc28 = .PredkoscToPredkosc28(szybkosc)
                    If .ProfilePresent And Not .Profile_DecelerationCV4 <= 0 Then
                        ' The braking distance from the current step is taken from
                        ' Profile_DistanceToStop when the profile has it. Otherwise trapezoids
                        ' between adjacent steps, weighted by the CV4-based factor, are summed
                        ' from the current step down to 1, skipping the target step. Example:
                        ' current 5 and target 2 add the terms for t = 4, 3 and 1.
                        Dim Ilosc_m_NaKm As Double = .Profile_DecelerationCV4 * 0.893 / 28
                        Dim Przejechano_m As Double = 0

                        Dim lastSpeed = .PredkoscToPredkosc28(.Speed)
                        If .Profile_DistanceToStop(lastSpeed, Not .DriveForward).HasValue = True Then
                            Przejechano_m = .Profile_DistanceToStop(lastSpeed, Not .DriveForward).Value
                        Else
                            For t As Integer = lastSpeed - 1 To 1 Step -1
                                If t <> szybkosc28 Then Przejechano_m += Ilosc_m_NaKm * (.Profile_Speed(t + 1, Not .DriveForward) + .Profile_Speed(t, Not .DriveForward)) / 2
                            Next
                        End If

                        ' The remaining distance is the block's stop distance plus any turntable
                        ' correction, minus the detection-point offset. When the train runs
                        ' backward, its length is also subtracted and the other detection offset
                        ' is added back.
                        PozostaloKm = GetDistanceToStop(Me.CurrentTrainRunningDirection)
                        If Me.Cells.Count > 0 AndAlso TypeOf (Me.Cells(0)) Is Turntable Then
                            Dim tTable As Turntable = DirectCast(Me.Cells(0), Turntable)
                            Dim val As Double? = tTable(CInt(tTable.CurrentCorner(CType(1 - Me.CurrentEngineDirection, BlockEnds))) - 101).StopDistanceCorrection
                            If val.HasValue Then PozostaloKm += val.Value
                        End If
                        If Me.CurrentTrain_IsRunningForward Then
                            PozostaloKm -= .DetectedPointDistanceCm(True)
                        Else
                            PozostaloKm = PozostaloKm - .Length + .DetectedPointDistanceCm(False)
                        End If
                        timerA_Time = 0.0
                        timerB_Time = 0.0

                        ' When braking fits, the slack is the remaining distance minus the braking
                        ' distance. If the slack is shorter than DistanceBeforeBreaking, timer A
                        ' is slack divided by current profile speed and timer B stays 0. Otherwise
                        ' timer A covers DistanceBeforeBreaking at current speed and timer B
                        ' covers the rest at target speed. Example: slack 100,
                        ' DistanceBeforeBreaking 40, speeds 20 and 10 give A = 2 and B = 6.
                        If Przejechano_m < PozostaloKm Then
                            Dim PozostalaDlugoscKm_DoZwalniania As Double = PozostaloKm - Przejechano_m
                            If PozostalaDlugoscKm_DoZwalniania < Me.DistanceBeforeBreaking(Me.CurrentTrainRunningDirection) Then
                                Dim toMinHam As Single = CSng(.Profile_Speed(.PredkoscToPredkosc28(.Speed), Not .DriveForward)) ' predkosc do hamowanie
                                If toMinHam <> 0 Then timerA_Time = PozostalaDlugoscKm_DoZwalniania / toMinHam
                            Else
                                Dim V As Single = CSng(.Profile_Speed(.PredkoscToPredkosc28(.Speed), Not .DriveForward))
                                If V <> 0 Then timerA_Time = Me.DistanceBeforeBreaking(Me.CurrentTrainRunningDirection) / V
                                If .Profile_Speed(szybkosc28, Not .DriveForward) <> 0 Then timerB_Time = (PozostalaDlugoscKm_DoZwalniania - Me.DistanceBeforeBreaking(Me.CurrentTrainRunningDirection)) / .Profile_Speed(szybkosc28, Not .DriveForward)
                            End If

                            ' A report reaches this point only after the minimum feedback time, so
                            ' that time is taken off the first timer that will run: A if positive,
                            ' otherwise B. The value is clamped at zero and a too-short warning is
                            ' sent. Example: A = 0.5 s with 200 ms gives 0.3 s.
                            If Me.FeedbackMinTimeMs.GetValueOrDefault(Engine.Parameters.FeedbackMinTimeMs) > 0 Then
                                Dim timeMinus = Me.FeedbackMinTimeMs.GetValueOrDefault(Engine.Parameters.FeedbackMinTimeMs) / 1000.0
                                If timerA_Time > 0.0 Then
                                    timerA_Time -= timeMinus
                                    If timerA_Time < 0.0 Then
                                        timerA_Time = 0.0

                                        Engine.Log.Send(String.Format(My.Resources.PlanszaBlok_BlockTooShort, Me.Name, .Name & " [A]"), ILog.MessageType.Warning)
                                    End If
                                Else
                                    timerB_Time -= timeMinus
                                    If timerB_Time < 0.0 Then
                                        timerB_Time = 0.0

                                        Engine.Log.Send(String.Format(My.Resources.PlanszaBlok_BlockTooShort, Me.Name, .Name & " [B]"), ILog.MessageType.Warning)
                                    End If

                                End If
                            End If
                        Else
                            ' When braking does not fit, both timers stay 0. The braking speed
                            ' becomes the current speed, so the slow-down step does not lower it.
                            Engine.Log.Send(String.Format(My.Resources.PlanszaBlok_BlockTooShort, Me.Name, .Name), ILog.MessageType.Warning)

                            szybkosc = .Speed
                            szybkosc28 = .PredkoscToPredkosc28(szybkosc)
                        End If

                    Else
                        ' A missing profile, or CV4 not above zero, only gives a warning. The
                        ' default times are kept, together with the target speed already computed.
                        If Not .ProfilePresent Then
                            Engine.Log.Send(String.Format(My.Resources.PlanszaBlok_Train_MissingProfile, .Name), ILog.MessageType.Warning)
                        Else
                            Engine.Log.Send(String.Format(My.Resources.PlanszaBlok_Train_MissingCV4, .Name), ILog.MessageType.Warning)
                        End If
                    End If
                End With
            End If

            ' These fields pass state down the timer chain: Ruch_RozpocznijZwalnianie reads
            ' PredkoscHamowania and OpoznienieHamowania. The timer is started even when there is
            ' no train.
            Me.CurrentTrainStatus = TrainStatuses.BeforeSlowDown
            PredkoscHamowania = szybkosc
            PredkoscHamowania28 = szybkosc28
            OpoznienieHamowania = timerB_Time

            Ruch_timerPrzedHamowaniem = New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnDisconect)
            AddHandler Ruch_timerPrzedHamowaniem.MinalCzas, AddressOf minalCzas_RozpocznijZwalnianie
            Engine.Timer.Dodaj(Ruch_timerPrzedHamowaniem, TimeSpan.FromSeconds(timerA_Time))

            If Me.CurrentTrain IsNot Nothing Then
                ' OnBlockEnter runs for the block and then, through
                ' Ruch_OnWjechanoDoBloku_SecondEvent, for the train.
                Event_OnBlockEnter.RunEvents(AddressOf Ruch_OnWjechanoDoBloku_SecondEvent, New WFEventContext(Engine, Me.CurrentTrain, Me))
            End If
        Else
            Dim InitSpeed As Integer = 0
            Dim nextSpeed As Integer = 0
            Dim timerB_Time As Double = 2.0 'czas po którym pociąg zatrzyma się
            If Me.CurrentTrain IsNot Nothing Then
                With Me.CurrentTrain
                    Try
                        .Update(True, False, Nothing, Nothing)
                    Catch ex As Exception
                        If Engine IsNot Nothing Then Engine.Log_Exception(ex, "Block - read train speed: ")
                    End Try

                    ' InitSpeed starts as the current speed. A nonzero passing-by speed for the
                    ' running direction replaces it, after SpeedLimitCheck. That value is
                    ' converted km/h to the 28 scale and back, so that InitSpeed and nextSpeed
                    ' describe the same step.
                    InitSpeed = .Speed
                    nextSpeed = .PredkoscToPredkosc28(InitSpeed)
                    If Me.CurrentTrainRunningDirection = BlockEnds.RightTopEnd AndAlso Me.SpeedOnPassingBy <> 0 Then
                        Dim limitSpeed As Integer = Me.SpeedLimitCheck(Me.CurrentTrain, Me.SpeedOnPassingBy, Me.SpeedOnPassingBy_LimitType)
                        nextSpeed = .PredkoscKmH2Predkosc28(limitSpeed, Not .DriveForward)
                        InitSpeed = .Predkosc28ToPredkosc(nextSpeed)
                    ElseIf Me.CurrentTrainRunningDirection = BlockEnds.LeftBottomEnd AndAlso Me.SpeedOnPassingBy_ToLeftBottomEnd <> 0 Then
                        Dim limitSpeed As Integer = Me.SpeedLimitCheck(Me.CurrentTrain, Me.SpeedOnPassingBy_ToLeftBottomEnd, Me.SpeedOnPassingBy_ToLeftBottomEnd_LimitType)
                        nextSpeed = .PredkoscKmH2Predkosc28(limitSpeed, Not .DriveForward)
                        InitSpeed = .Predkosc28ToPredkosc(nextSpeed)
                    End If

                    ' The signal limit is converted with the reverse flag set when the engine
                    ' direction differs from the running direction. It applies only when lower
                    ' than InitSpeed.
                    Dim signalVel As Integer = Me.CurrentMaxSpeedFromSignal(Me.CurrentTrainRunningDirection)
                    Dim signalN As Integer = .PredkoscKmH2Predkosc28(signalVel, Me.CurrentEngineDirection <> Me.CurrentTrainRunningDirection)
                    signalVel = .PredkoscKmH2Predkosc(signalVel, Me.CurrentEngineDirection <> Me.CurrentTrainRunningDirection)
                    If signalVel < InitSpeed Then
                        InitSpeed = signalVel
                        nextSpeed = signalN
                    End If

                    ' Timer B steps down from the current step to nextSpeed. Each step adds the
                    ' CV4 factor to the time and factor × profile speed to the distance. It stops
                    ' early once the distance reaches the block's stop distance. Example: current
                    ' 10, target 8 loops over 10, 9 and 8. If the current step is below the
                    ' target, the loop body never runs.
                    If .ProfilePresent AndAlso InitSpeed > 0 Then
                        Dim PrzejechanoCm As Double = 0
                        timerB_Time = 0.0

                        If .Profile_DecelerationCV4 > 0 Then
                            Dim Ilosc_m_NaKm As Double = .Profile_DecelerationCV4 * 0.893 / 28

                            Dim lastSpeed = .PredkoscToPredkosc28(.Speed)
                            For t As Integer = lastSpeed To nextSpeed Step -1
                                PrzejechanoCm += Ilosc_m_NaKm * .Profile_Speed(t, Not .DriveForward)
                                timerB_Time += Ilosc_m_NaKm
                                If PrzejechanoCm >= Me.GetDistanceToStop(Me.CurrentTrainRunningDirection) Then
                                    Exit For
                                End If
                            Next
                        End If

                        Dim PozostaloKm As Double = GetDistanceToStop(Me.CurrentTrainRunningDirection)

                        If Me.CurrentTrain_IsRunningForward Then
                            PozostaloKm -= .DetectedPointDistanceCm(True)
                        Else
                            PozostaloKm = PozostaloKm - .Length + .DetectedPointDistanceCm(False)
                        End If

                        ' The distance still left after the step-down is covered at nextSpeed. A
                        ' zero profile speed adds nothing, which avoids dividing by zero.
                        If PrzejechanoCm < PozostaloKm AndAlso Not .Profile_Speed(nextSpeed, Not .DriveForward) = 0 Then
                            timerB_Time += (PozostaloKm - PrzejechanoCm) / .Profile_Speed(nextSpeed, Not .DriveForward)
                        End If

                        ' As in the stopping branch, the minimum feedback time has already passed,
                        ' so it is subtracted and the result is clamped at zero.
                        If Me.FeedbackMinTimeMs.GetValueOrDefault(Engine.Parameters.FeedbackMinTimeMs) > 0 Then
                            Dim timeMinus = Me.FeedbackMinTimeMs.GetValueOrDefault(Engine.Parameters.FeedbackMinTimeMs) / 1000.0
                            timerB_Time -= timeMinus
                            If timerB_Time < 0.0 Then timerB_Time = 0.0
                        End If
                    End If
                End With
            End If

            Ruch_timerPrzedZatrzymaniem = New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnDisconect)
            AddHandler Ruch_timerPrzedZatrzymaniem.MinalCzas, AddressOf minalCzas_LokomotywaWBloku
            Engine.Timer.Dodaj(Ruch_timerPrzedZatrzymaniem, TimeSpan.FromSeconds(timerB_Time))
            ' The new speed is sent only when it is nonzero, differs from the current speed, and
            ' this block may control the train.
            If InitSpeed <> 0 Then
                If Me.CurrentTrain IsNot Nothing AndAlso Me.CanControlTrain(False) Then
                    With Me.CurrentTrain
                        Try
                            If .Speed <> InitSpeed Then
                                .Speed = InitSpeed
                                .SendLocChanges(Train.SendChanges_Flags.Speed, Nothing, Nothing)
                            End If
                        Catch ex As Exception
                            If Engine IsNot Nothing Then Engine.Log_Exception(ex, "Block: ")
                        End Try
                    End With
                End If
            End If

            ' OnBlockPass runs for the block and then, through
            ' Ruch_OnWjechanoDoBlokuBezZatrzymania_SecondEvent, for the train.
            If Me.CurrentTrain IsNot Nothing Then Event_OnBlockPass.RunEvents(AddressOf Ruch_OnWjechanoDoBlokuBezZatrzymania_SecondEvent, New WFEventContext(Engine, Me.CurrentTrain, Me))
        End If
    End Sub

    Private Sub Ruch_OnWjechanoDoBloku_SecondEvent(ByVal _Context As Object)
        Dim EventContext As WFEventContext = CType(_Context, WFEventContext)
        EventContext.ActiveTrain.Event_OnBlockEnter.RunEvents(EventContext)
    End Sub
    Private Sub Ruch_OnWjechanoDoBlokuBezZatrzymania_SecondEvent(ByVal _Context As Object)
        Dim EventContext As WFEventContext = CType(_Context, WFEventContext)
        EventContext.ActiveTrain.Event_OnBlockPass.RunEvents(EventContext)
    End Sub


    ''' <summary>
    ''' Timer A expiry: timers are cleared before slowing starts. If the timer reports an exception,
    ''' it is only logged and no slowing or braking follows.
    ''' </summary>
    Private Sub minalCzas_RozpocznijZwalnianie(ByVal param As Timer.TimerWpis, ByVal WasException As System.Exception)
        CzyscTimery(False)
        If WasException IsNot Nothing Then
            If Engine IsNot Nothing Then
                Engine.Log_Exception(WasException, "Train stopping")
            End If
        Else
            Ruch_RozpocznijZwalnianie()
        End If
    End Sub

    ''' <summary>
    ''' The braking timer is always scheduled, using OpoznienieHamowania. The status and speed
    ''' change only while the status is still BeforeSlowDown. Speed is only ever lowered, never
    ''' raised, and a zero delay skips the speed change, so braking follows at once.
    ''' </summary>
    Private Sub Ruch_RozpocznijZwalnianie()
        Ruch_timerPrzedHamowaniem = New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnDisconect)
        AddHandler Ruch_timerPrzedHamowaniem.MinalCzas, AddressOf minalCzas_RozpocznijHamowanie
        Engine.Timer.Dodaj(Ruch_timerPrzedHamowaniem, TimeSpan.FromSeconds(OpoznienieHamowania))

        If Me.CurrentTrainStatus = TrainStatuses.BeforeSlowDown Then
            Me.CurrentTrainStatus = TrainStatuses.Breaking
            If Me.CurrentTrain IsNot Nothing AndAlso OpoznienieHamowania > 0.0 AndAlso Me.CanControlTrain(False) Then
                With Me.CurrentTrain
                    Try
                        .Update(False, False, Nothing, Nothing)
                        If .Speed > PredkoscHamowania Then
                            .Speed = PredkoscHamowania
                            .SendLocChanges(Train.SendChanges_Flags.Speed, Nothing, Nothing)
                        End If
                    Catch ex As Exception
                        If Engine IsNot Nothing Then Engine.Log_Exception(ex, "BlockBreak: ")
                    End Try
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Timer B expiry: timers are cleared, and braking starts unless the timer reported an
    ''' exception, which is logged instead.
    ''' </summary>
    Private Sub minalCzas_RozpocznijHamowanie(ByVal param As Timer.TimerWpis, ByVal WasException As System.Exception)
        CzyscTimery(False)
        If WasException IsNot Nothing Then
            If Engine IsNot Nothing Then
                Engine.Log_Exception(WasException, "Train stopping")
            End If
        Else
            Ruch_RozpocznijHamowanie()
        End If

    End Sub

#End Region

End Class
