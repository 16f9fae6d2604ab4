' Estimates how long a train needs to brake or pass through this block, arms a stop timer for that
' time, and on expiry records a stop or a pass-through, then notifies listeners, running
' timetables and user events. It also handles clicks on the block's end cells. A single click
' highlights or sets a route, and a double click starts the train. InSetRoute and
' InSetRoute_WasDblClick carry a double click that arrives during an asynchronous route setup over
' to AfterSetupRoute. The file also builds routes between blocks, supplies the DCC feedback
' bindings (ids 1, 10 and 11) and keeps the cell list. Whenever an end cell is added or removed,
' the stored routes from and to that end are rewritten so they still start or finish at the
' block's edge. Engine.Timer, Engine.SynchContx and Engine.Routes_Highlighted are the shared state
' used across these paths.
Imports CydaRio

Partial Public Class Block
    Implements System.Runtime.Serialization.ISerializable, IBindToDCCItem



    ''' <summary>
    ''' Computes the seconds left before the train counts as stopped or through the block, then arms
    ''' the stop timer whose expiry runs minalCzas_LokomotywaWBloku. The value starts at 1 second
    ''' and stays there in three cases: there is no train, the status is Breaking with CV4 not
    ''' positive, or the status is not Breaking and the train has no profile.
    ''' </summary>
    Private Sub Ruch_RozpocznijHamowanie()
        Dim PozostaleNaHamowanie As Double = 1.0

        If Not CurrentTrain Is Nothing Then

            With CurrentTrain

                ' The update is requested first so the CV4 and speed read below match the train's
                ' current state. A failure is only logged, and the estimate continues with
                ' whatever values the train holds.
                Try
                    'Request update because train can be after update state and can be new CV4 brake distance calculated, but engine speed (profile) unknown
                    .Update(True, False, Nothing, Nothing)
                Catch ex As Exception
                    Engine.Log_Exception(ex, "BlockBreak: ") 'We can't do anything
                End Try

                ' While braking, the time grows linearly with the current speed expressed in
                ' 28-step units. Example: CV4 = 10 at step 14 gives 10 × 0.893 / 28 × 14 ≈ 4.47
                ' seconds.
                If CurrentTrainStatus = Block.TrainStatuses.Breaking Then
                    'uzywamy wartosci CV4
                    If .Profile_DecelerationCV4 > 0 Then
                        PozostaleNaHamowanie = .Profile_DecelerationCV4 * 0.893 / 28.0 * .PredkoscToPredkosc28(.Speed)
                    End If

                ' With a speed profile, the remaining time is the braking distance from
                ' PredkoscHamowania28 divided by the profile speed at that step. It stays 0 when
                ' the train already stands, so the timer then fires at once.
                ElseIf .ProfilePresent Then
                    Dim TmpPredkoscHamowania28 As Integer = Me.PredkoscHamowania28

                    PozostaleNaHamowanie = 0
                    If .Speed > 0 Then
                        ' Same per-step factor as in the Breaking branch, used here as the time
                        ' spent on each speed step while decelerating.
                        Dim HamowanieNaSpeedStep As Double = (.Profile_DecelerationCV4 * 0.893 / 28.0)

                        'Policz hamowanie z predkosci hamowania
                        Dim DlugoscHamowania As Double
                        ' The profile's own distance-to-stop is used when it has one. Both profile
                        ' calls take the direction as Not DriveForward.
                        Dim tmpDlug As Double? = .Profile_DistanceToStop(TmpPredkoscHamowania28, Not .DriveForward)
                        If tmpDlug.HasValue Then
                            DlugoscHamowania = tmpDlug.Value
                        Else
                            ' Fallback: sums per-step time × profile speed from the braking step
                            ' down to step 0 inclusive. Example: from step 2 with factor 0.5 and
                            ' speeds 20, 10, 0 the distance is 10 + 5 + 0 = 15.
                            For i As Integer = TmpPredkoscHamowania28 To 0 Step -1
                                DlugoscHamowania += (HamowanieNaSpeedStep * .Profile_Speed(i, Not .DriveForward))
                            Next
                        End If

                        'Oblicz czas wymagany do hamowania bloku z predkosci profilu
                        If .Profile_Speed(TmpPredkoscHamowania28, Not .DriveForward) <> 0.0 Then
                            ' Guarded against a zero profile speed, in which case the time stays
                            ' 0. Example: distance 15 at speed 10 gives 1.5 seconds.
                            PozostaleNaHamowanie = DlugoscHamowania / .Profile_Speed(TmpPredkoscHamowania28, Not .DriveForward)
                        End If
                    End If
                End If
            End With
        End If

        ' A new timer entry replaces the field on every call. Its handler is attached before the
        ' entry is scheduled with Engine.Timer.
        Ruch_timerPrzedZatrzymaniem = New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnDisconect)
        AddHandler Ruch_timerPrzedZatrzymaniem.MinalCzas, AddressOf minalCzas_LokomotywaWBloku

        Engine.Timer.Dodaj(Ruch_timerPrzedZatrzymaniem, TimeSpan.FromSeconds(PozostaleNaHamowanie))

        ' This runs only in the Breaking state and only after the timer is armed. Speed 0 is sent
        ' so the locomotive ramps down at its own CV4 rate, which the estimate above mirrors.
        ' CanControlTrain(False) must allow it, and a send failure is only logged.
        If Not CurrentTrain Is Nothing AndAlso CurrentTrainStatus = TrainStatuses.Breaking Then
            If Not CurrentTrain Is Nothing AndAlso CanControlTrain(False) Then
                With CurrentTrain
                    Try
                        .Speed = 0
                        .SendLocChanges(Train.SendChanges_Flags.Speed, Nothing, Nothing)
                    Catch ex As Exception
                        If Not Engine Is Nothing Then Engine.Log_Exception(ex, "BlockBreak: ") 'We can't do anything
                    End Try
                End With
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles stop-timer expiry. The three movement timers are cleared first so none stays
    ''' scheduled, but feedback timers are kept. A timer exception is logged and the arrival is not
    ''' processed. Breaking becomes StopOrMissing and counts as a stop; Running counts as a
    ''' pass-through; any other status counts as a stop without a status change.
    ''' </summary>
    Private Sub minalCzas_LokomotywaWBloku(ByVal param As Timer.TimerWpis, ByVal WasException As Exception)
        CzyscTimery(False)

        If Not WasException Is Nothing Then
            If Not Engine Is Nothing Then Engine.Log_Exception(WasException, "Train stopping")
            Return
        End If

        Dim PrzejazdemElementEntered As Boolean = False
        If Me.CurrentTrainStatus = Block.TrainStatuses.Breaking Then
            Me.CurrentTrainStatus = Block.TrainStatuses.StopOrMissing
        ElseIf Me.CurrentTrainStatus = Block.TrainStatuses.Running Then
            'Potencjalnie przejazdem dojedziemy na nastepny element
            PrzejazdemElementEntered = True
        End If

        LokomotywaWBloku(PrzejazdemElementEntered)
    End Sub

    ''' <summary>
    ''' On a stop (Przejazdem False) it stamps the train's last stop time and clears
    ''' AutoRun_IsLastStartTime. On a pass-through it runs KasowanieSemafora instead. In both cases
    ''' it counts the block in AutoRun_PassedBlocks, calls REMOVETRAINTAIL, stamps the arrival time
    ''' and raises Przyjechano with the same flag.
    ''' </summary>
    Private Sub LokomotywaWBloku(ByVal Przejazdem As Boolean)
        If Not CurrentTrain Is Nothing Then
            If Przejazdem = False Then
                CurrentTrain.AutoRun_LastStopTime = DateTime.Now
                CurrentTrain.AutoRun_IsLastStartTime = False
            End If
            CurrentTrain.AutoRun_PassedBlocks += 1
        End If

        '---------------
        If Przejazdem Then KasowanieSemafora()
        REMOVETRAINTAIL(Nothing)
        '---------------

        m_CzasPrzyjazdu = DateTime.Now
        OnRuch_Przyjechano(Przejazdem)

        'sprawdzamy, czy to jest element, dla którego zaplanowano tę lokomotywę:
        '1/ musi być odpowiedni element na rozkładzie
        '2/ rozkład musi być aktywny
        '3/ element musi być bieżący
        If TimeTableBlocks.Count > 0 Then
            ' The clock is read once, so every matching timetable gets the same arrival time. A
            ' timetable is notified only when the entry is this block's StartBlock, its node does
            ' not wait for the train to enter, the timetable is Running and the node is its
            ' current item.
            Dim Ra As DateTime = Engine.Clock_CurrTime
            For Each ttb As TimeTableBlock In TimeTableBlocks
                If ttb.Block Is Me AndAlso ttb.BlockType = TimeTableBlock.BlockTypes.StartBlock AndAlso ttb.TimeTableNode.WaitForTrainEnter = False Then
                    Dim tn As TimeTableNode = ttb.TimeTableNode
                    If tn.TimeTable.Status = TimeTable.Statuses.Running AndAlso tn.TimeTable.CurrItem Is tn Then
                        tn.TimeTable.OnTrainArriveOnBlock(Ra)
                    End If
                End If
            Next
        End If

        ' User events run only on a real stop with a train present. LokomotywaWBloku_SecondEvent
        ' is passed as the continuation, so the train's events follow the block's events with the
        ' same context.
        If Not Me.CurrentTrain Is Nothing AndAlso Przejazdem = False Then
            'WYDARZENIA USER'a   EventType.Block_Stopped
            Me.Event_AfterStopOnBlock.RunEvents(New System.Threading.SendOrPostCallback(AddressOf LokomotywaWBloku_SecondEvent), New WFEventContext(Me.Engine, Me.CurrentTrain, Me))
        End If

    End Sub
    ''' <summary>
    ''' Continuation for the block's after-stop events. It unpacks the WFEventContext built in
    ''' LokomotywaWBloku and runs the active train's own after-stop events with it.
    ''' </summary>
    Private Sub LokomotywaWBloku_SecondEvent(ByVal _Context As Object)
        Dim Context As WFEventContext = CType(_Context, WFEventContext)
        Context.ActiveTrain.Event_AfterStopOnBlock.RunEvents(Context)
    End Sub
    Protected Sub OnRuch_Przyjechano(ByVal Przejazdem As Boolean)
        RaiseEvent Przyjechano(Me, Przejazdem)
    End Sub


    ''' <summary>
    ''' Removes each pending timer from Engine.Timer and sets its field to Nothing, so later checks
    ''' see no pending timer. Feedback timers are cleared only when TakzeFeedback is True, and their
    ''' MinalCzas handlers are unhooked before removal.
    ''' </summary>
    Private Sub CzyscTimery(Optional ByVal TakzeFeedback As Boolean = False)

        If Not Ruch_timerPrzedZwolnieniem Is Nothing Then
            Engine.Timer.Usun(Ruch_timerPrzedZwolnieniem)
            Ruch_timerPrzedZwolnieniem = Nothing
        End If

        If Not Ruch_timerPrzedHamowaniem Is Nothing Then
            Engine.Timer.Usun(Ruch_timerPrzedHamowaniem)
            Ruch_timerPrzedHamowaniem = Nothing
        End If

        If Not Ruch_timerPrzedZatrzymaniem Is Nothing Then
            Engine.Timer.Usun(Ruch_timerPrzedZatrzymaniem)
            Ruch_timerPrzedZatrzymaniem = Nothing
        End If

        If TakzeFeedback Then
            If Not Feedback_TimerA Is Nothing Then
                RemoveHandler Feedback_TimerA.MinalCzas, AddressOf ZmianaStanu_TimerA_Koniec
                Engine.Timer.Usun(Feedback_TimerA)
                Feedback_TimerA = Nothing
            End If
            If Not Feedback_TimerB Is Nothing Then
                RemoveHandler Feedback_TimerB.MinalCzas, AddressOf ZmianaStanu_TimerB_Koniec
                Engine.Timer.Usun(Feedback_TimerB)
                Feedback_TimerB = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Maps a clicked cell to the block end it lies on and forwards the click to the overload
    ''' below.
    ''' </summary>
    Public Function ChangeStateFromUI_Direct(ByVal el As CellBase, ByVal dblclick As Boolean) As Boolean
        If Not Engine Is Nothing Then Engine.CheckMainThread()

        ' Blocks with 0 or 1 cell throw, because two distinct end cells are needed here.
        Select Case Cells.Count
            Case 0, 1
                Throw New System.ApplicationException(My.Resources.PlanszaBlok_ItemChangeState_TooShort)
        End Select

        'Dokladnie znajdz kierunek
        Dim t As PlanszaTor
        Dim WKierunku As Corners
        Dim Kierunek As BlockEnds
        ' First cell maps to Corner1a and RightTopEnd; last cell maps to Corner1b and
        ' LeftBottomEnd. A click on an inner cell returns False and does nothing.
        If Cells(0) Is el Then
            t = CType(el, PlanszaTor)
            WKierunku = t.Corner1a
            Kierunek = BlockEnds.RightTopEnd
        ElseIf Cells(Cells.Count - 1) Is el Then
            t = CType(el, PlanszaTor)
            WKierunku = t.Corner1b
            Kierunek = BlockEnds.LeftBottomEnd
        Else
            Return False
        End If

        Return ChangeStateFromUI_Direct(CType(t, CellBase), WKierunku, Kierunek, dblclick)
    End Function
    ''' <summary>
    ''' A single click acts only when the block's status is StopOrMissing. A double click either
    ''' marks a pending route setup or starts the train. The result is always False.
    ''' </summary>
    Public Function ChangeStateFromUI_Direct(ByVal t As CellBase, ByVal WKierunku As Corners, ByVal Kierunek As BlockEnds, ByVal dblclick As Boolean) As Boolean
        If dblclick = False Then
            '...jednoklikniecie

            If Me.CurrentTrainStatus = TrainStatuses.StopOrMissing Then
                ' When a route is highlighted, a click on that route's start cell clears the
                ' highlight. A click anywhere else builds and sets a route from that start cell to
                ' the clicked cell.
                If Not Engine.Routes_Highlighted Is Nothing Then

                    If Engine.Routes_Highlighted.Nodes(0).Cell Is t Then
                        'kasujemy podświetlenie
                        Engine.Routes_Highlighted = Nothing

                    Else
                        ' The new route is seeded with a node that copies the start cell and
                        ' corners of the highlighted route's first node.
                        Dim jb As New Route(True, Engine)
                        Dim src0 As RouteNode = Engine.Routes_Highlighted.Nodes(0)
                        Dim wp0 As New RouteNode(jb, src0.Cell, src0.EnterCorner, src0.LeaveCorner)

                        ' If no direct path exists, CreateToMultiCells is tried instead. For a
                        ' block starting with a turntable every turntable corner is a candidate
                        ' destination; otherwise only the clicked cell and corner are. The first
                        ' route found is used, and if none is found nothing is set.
                        If Not jb.CreateToCell(t, WKierunku) Then
                            '...docelowo ustawiony jednym kliknieciem - na skrecany lokomotywownik
                            jb.Engine = Nothing

                            Dim poctki As New List(Of Route.CreateToMultiCells_DestinationCells)

                            If Cells.Count > 0 AndAlso TypeOf Cells(0) Is Turntable Then
                                Dim Tn As Turntable = CType(Cells(0), Turntable)
                                For Each Cornerek As Turntable.CornerInfo In Tn.GetAllCorners
                                    poctki.Add(New Route.CreateToMultiCells_DestinationCells With {.DocelowyElement = Tn, .ZKierunku = Cornerek.Corner})
                                Next
                            Else
                                poctki.Add(New Route.CreateToMultiCells_DestinationCells With {.DocelowyElement = t, .ZKierunku = WKierunku})
                            End If

                            '...setup multiroute
                            jb = New Route(True, Engine)
                            Dim src0a As RouteNode = Engine.Routes_Highlighted.Nodes(0)
                            Dim wp0a As New RouteNode(jb, src0a.Cell, src0a.EnterCorner, src0a.LeaveCorner)
                            Dim ListWsp As New List(Of Route)
                            If jb.CreateToMultiCells(poctki.ToArray, ListWsp) Then
                                jb = ListWsp(0)
                            Else
                                jb.Engine = Nothing
                                jb = Nothing
                            End If
                        End If

                        ' The route is set asynchronously. AfterSwitchSet runs on the engine's
                        ' SynchContx afterwards and may clear the highlight.
                        If Not jb Is Nothing Then
                            Dim callback As New EndOfJobCallback(AddressOf AfterSwitchSet, Engine.SynchContx)
                            callback.Param = jb
                            Engine.Routes_SetRoute(jb, callback)
                        End If
                    End If

                ElseIf Me.IsFree(False) OrElse CurrentTrainStatus = TrainStatuses.StopOrMissing Then
                    ' With no highlight, the clicked end becomes the running direction and the
                    ' routes stored for that end are consulted.
                    Me.CurrentTrainRunningDirection = Kierunek

                    Dim ListRoutes As List(Of Route) = RoutesFromThisBlock(Kierunek, False)
                    ' With no stored route, one is built on the spot with CreateToBlock. For a
                    ' turntable block the build is retried for each turntable corner and stops at
                    ' the first success; each failed attempt is dropped by clearing its Engine.
                    If ListRoutes Is Nothing OrElse ListRoutes.Count = 0 Then
                        '... setup selected route to this block
                        Dim ls As Route = Nothing
                        ls = New Route(True, Engine)

                        If Not ls.CreateToBlock(t, WKierunku, True, True) Then
                            If Cells.Count > 0 AndAlso TypeOf Cells(0) Is Turntable Then
                                '...looking for more complex/other path
                                Dim Tn As Turntable = CType(Cells(0), Turntable)
                                For Each Cornerek As Turntable.CornerInfo In Tn.GetAllCorners
                                    ls.Engine = Nothing
                                    ls = New Route(True, Engine)
                                    If ls.CreateToBlock(t, Cornerek.Corner, True, True) Then
                                        Exit For
                                    End If
                                Next
                            End If

                        End If


                        ' A route with more than one node is a real path and is highlighted. A
                        ' single node means only the start exists, so the route is discarded.
                        If ls.m_Nodes.Count > 1 Then
                            Engine.Routes_Highlighted = ls
                        Else
                            'Tu trafiamy tylko, gdy CreateToBlock nie tworzy trasy
                            ls.Engine = Nothing
                        End If
                    Else
                        ' With stored routes, the first one is cloned and set only when the option
                        ' is enabled and no setup is in progress. InSetRoute blocks a second
                        ' setup, and WasDblClick is reset so only a double click during this setup
                        ' starts the train.
                        If Not InSetRoute AndAlso Engine.Parameters.SelectFirstRouteOnBlockClick Then
                            '...setup select new highlighted route
                            Dim NewRoute As Route = ListRoutes(0).Clone(True)
                            InSetRoute = True
                            InSetRoute_WasDblClick = False

                            Dim callback As New EndOfJobCallback(AddressOf AfterSetupRoute, Engine.SynchContx)
                            callback.Param = New AfterSetupRoute_Params(NewRoute, Kierunek)
                            Engine.Routes_SetRoute(NewRoute, callback)
                        End If
                    End If
                End If
            End If

        ElseIf InSetRoute Then
            '...after second click 
            InSetRoute_WasDblClick = True

        Else
            'rozpoczecie jazdy na dwuklik 
            StartTrainOnDblClick(Kierunek)
        End If

        ' Every branch reaches this point, so callers always get False.
        Return False
    End Function

    ''' <summary>
    ''' Completion of the route setup started on a single click. InSetRoute is cleared first, even
    ''' on failure. On success the new route is highlighted unless another one already is, and a
    ''' double click recorded meanwhile now starts the train in the stored direction.
    ''' </summary>
    Private Sub AfterSetupRoute(ByVal arg As Object, ByVal callback As EndOfJobCallback)
        InSetRoute = False
        If Not callback.WasException Is Nothing Then
            Engine.Log_Exception(callback.WasException, "")
        Else
            With CType(callback.Param, AfterSetupRoute_Params)
                If Engine.Routes_Highlighted Is Nothing Then
                    Engine.Routes_Highlighted = .Przebieg
                End If

                If InSetRoute_WasDblClick Then
                    StartTrainOnDblClick(.Kierunek)
                End If

            End With

        End If

    End Sub
    ''' <summary>
    ''' The train starts only when the block is occupied (IsFree(False) is False) and the engine is
    ''' not in RouteSelecting edit mode. It starts as a manual StartTrain. The function returns
    ''' whether RUN was called.
    ''' </summary>
    Private Function StartTrainOnDblClick(ByVal Kierunek As BlockEnds) As Boolean
        Dim Result As Boolean

        If Me.IsFree(False) = False AndAlso Engine.EditMode2 <> DccEngine.EditModes2.RouteSelecting Then
            'rozpoczecie jazdy na dwuklik 
            Me.RUN(Block.STARTInfo_Modes.StartTrain, Kierunek, Block.SourceName_MANUAL, Nothing)
            Result = True
        Else
            Result = False
        End If

        Return Result
    End Function

    ''' <summary>
    ''' A setup exception is logged but processing continues. The highlight is cleared only when the
    ''' parameter is a non-empty Route whose first cell belongs to a block that is free.
    ''' </summary>
    Public Sub AfterSwitchSet(ByVal sender As Object, ByVal arg As EndOfJobCallback)
        If Not arg.WasException Is Nothing Then
            If Not Engine Is Nothing Then
                Engine.Log_Exception(arg.WasException, Nothing)
            End If
        End If

        If TypeOf arg.Param Is Route Then 'Route
            Dim Ls As Route = CType(arg.Param, Route)
            If Ls.Nodes.Count > 0 Then
                'normal route
                Dim cx As RouteNode = Ls.Nodes.Item(0)
                If Not cx.Cell.Block Is Nothing AndAlso cx.Cell.Block.IsFree(False) Then
                    'entry block is free so user double cliked on destination block
                    Engine.Routes_Highlighted = Nothing
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Packs the arguments into SetPassageToBlock_Info and runs the private overload synchronously
    ''' through the engine's SynchContx. Route setup then reports through the caller's callback.
    ''' </summary>
    Public Sub SetPassageToBlock(ByVal StartBlockEnd As BlockEnds, ByVal DestBlock As Block, ByVal DestBlockEnd As BlockEnds, ByVal callback As EndOfJobCallback)
        Dim info As New Block.SetPassageToBlock_Info
        info.StartBlockEnd = StartBlockEnd
        info.DestBlock = DestBlock
        info.DestBlockEnd = DestBlockEnd
        info.callback = callback
        Engine.SynchContx.Send(New System.Threading.SendOrPostCallback(AddressOf SetPassageToBlock), info)
    End Sub
    ''' <summary>
    ''' Rejects this block as its own destination. It builds a route from the chosen end cell to the
    ''' destination's end cell and throws when no path is found, so the callback is only handed to
    ''' Routes_SetRoute for a route that exists.
    ''' </summary>
    Private Sub SetPassageToBlock(ByVal _info As Object)
        Dim info As Block.SetPassageToBlock_Info = CType(_info, Block.SetPassageToBlock_Info)

        If info.DestBlock Is Me Then
            Throw New ApplicationException("Destination block can't be start block, too")
        End If

        '2.Setup route from this block
        Dim ls As New Route(True, Engine)
        ' The start node uses Cell_Corner(end, False) as its entry corner and Cell_Corner(end,
        ' True) as its leaving corner. The destination is reached at its Cell_Corner(end, True).
        Dim wp0 As New RouteNode(ls, CellEnd(info.StartBlockEnd), Cell_Corner(info.StartBlockEnd, False), Cell_Corner(info.StartBlockEnd, True))

        If Not ls.CreateToCell(info.DestBlock.CellEnd(info.DestBlockEnd), info.DestBlock.Cell_Corner(info.DestBlockEnd, True)) Then
            Throw New ApplicationException("Can't find route from block '" + Name + "' to block '" + info.DestBlock.Name + "'")
        End If

        '3. setup
        Engine.Routes_SetRoute(ls, info.callback)
    End Sub

#Region " Block.RodzajeDCC "

    ''' <summary>
    ''' Maps each of the two DCC block types to its resource text; any other value throws.
    ''' </summary>
    Public Shared Function RodzajeDCC_Opis(ByVal t As Block.RodzajeDCC) As String
        Select Case t
            Case RodzajeDCC.Blok_1czujnik
                Return My.Resources.PlanszaBlok_DCCType_1Sensor
            Case RodzajeDCC.Blok_2czujniki
                Return My.Resources.PlanszaBlok_DCCType_2Sensors
            Case Else
                Throw New ApplicationException("Internal error: unknown DCC type")
        End Select
    End Function

    ''' <summary>
    ''' Returns a fixed two-element array (upper bound 1), one entry per DCC type. The elements are
    ''' filled field by field without New, which works only because the item type is a value type.
    ''' </summary>
    Public Shared Function RodzajeDCC_Lista() As Block.RodzajeDCC_Item()
        Dim Lista(1) As Block.RodzajeDCC_Item
        Lista(0).Rodzaj = RodzajeDCC.Blok_1czujnik
        Lista(0).Nazwa = RodzajeDCC_Opis(Lista(0).Rodzaj)

        Lista(1).Rodzaj = RodzajeDCC.Blok_2czujniki
        Lista(1).Nazwa = RodzajeDCC_Opis(Lista(1).Rodzaj)

        Return Lista
    End Function

#End Region

#Region " IBindToDCCItem Implementation "

    ''' <summary>
    ''' Reports SystemBaza.DccItemTypes.InformacjaZwrotna for every sub-element and binding kind,
    ''' because both arguments are ignored.
    ''' </summary>
    Public Function GetDccItemType(ByVal NrPodelementu As Integer, ByVal RodzajWiezi As Integer) As SystemBaza.DccItemTypes Implements IBindToDCCItem.GetDccItemType
        Return SystemBaza.DccItemTypes.InformacjaZwrotna
    End Function

    Public Function GetDescription() As String Implements IBindToDCCItem.GetDescription
        Return ToString()
    End Function

    ''' <summary>
    ''' Looks up the binding's BindType among the ids from GetListOfBindNames and returns "?" when
    ''' none matches.
    ''' </summary>
    Public Function GetBindName(ByVal w As WiezSystemAPulpit) As String Implements IBindToDCCItem.GetBindName

        Dim l As List(Of BindNameWithType) = GetListOfBindNames()

        For Each v As BindNameWithType In l
            If v.BindType = w.BindType Then
                Return v.Name
            End If
        Next
        Return "?"
    End Function

    ''' <summary>
    ''' Zwraca liste mozliwych do ustawienia powiazan wraz z opisami.
    ''' </summary>
    ''' <returns>Lista powiazan</returns>
    Public Function GetListOfBindNames() As List(Of BindNameWithType) Implements IBindToDCCItem.GetListOfBindNames
        ' A one-sensor block offers binding id 1; a two-sensor block offers ids 10 and 11.
        ' GetBindName matches on these ids, and any other DCC type throws.
        Dim l As New List(Of BindNameWithType)

        Select Case DCCType
            Case RodzajeDCC.Blok_1czujnik
                l.Add(New BindNameWithType(1, My.Resources.PlanszaBlok_BindType_1Sensor))
            Case RodzajeDCC.Blok_2czujniki
                l.Add(New BindNameWithType(10, My.Resources.PlanszaBlok_BindType_2SensorA))
                l.Add(New BindNameWithType(11, My.Resources.PlanszaBlok_BindType_2SensorB))

            Case Else
                Throw New NotSupportedException("Internal error: unknown DCC type: " & DCCType.ToString)
        End Select

        Return l
    End Function

#End Region

    'Wewnetrznie, bo nie usuwa tory okalajace. 
    'Dla uzytkownika Routy sa kasowane przy: Plansza.UsunPoziomyWBloku, Plansza.UsunPionowyWBloku, Plansza.UsunEwentualnySymbol
    Friend Sub Wewn_UsunElement(ByVal value As CellBase)

        ' The last remaining cell cannot be removed while the block is used by AutoRun.
        If Cells.Count = 1 AndAlso m_AutoRun_Blocks.Count > 0 Then
            Throw New NotSupportedException(My.Resources.PlanszaBlok_SetEngine_UseInAutoRun)
        End If

        ' A cell that is not in the block skips the structural changes, but the defaults and
        ' redraws at the end still run.
        Dim ind As Integer = Cells.IndexOf(value)

        If ind >= 0 Then

            ' Only the first or last cell may be removed; removing an inner cell throws.
            If ind <> 0 AndAlso ind <> Cells.Count - 1 Then
                Throw New ApplicationException(My.Resources.PlanszaBlok_RemoveItem_Wrong)
            End If

            ' Removing the only cell drops every stored route from or to either end by clearing
            ' its Engine.
            If Cells.Count = 1 Then
                '...remove last (and first) item - free all connected routes
                For Each multi As Route In RoutesFromThisBlock(BlockEnds.RightTopEnd, True)
                    multi.Engine = Nothing
                Next
                For Each multi As Route In RoutesFromThisBlock(BlockEnds.LeftBottomEnd, True)
                    multi.Engine = Nothing
                Next
                For Each multi As Route In RoutesToThisBlock(BlockEnds.RightTopEnd, True)
                    multi.Engine = Nothing
                Next
                For Each multi As Route In RoutesToThisBlock(BlockEnds.LeftBottomEnd, True)
                    multi.Engine = Nothing
                Next

            ElseIf ind = 0 Then
                '....Uaktualnij Wejsciowo-Wyjsciowe Globalnych Routów "od tego Bloku"
                ' (Skrajne elementy sie zmieniaja, dlatego Routy Globalne tez musza byc zmodyfikowane)
                Dim el As PlanszaTor = CType(Cells(1), PlanszaTor)
                ' The removed end cell becomes ordinary track outside the block. Example with
                ' cells A, B, C when A is removed: each route from RightTopEnd gets B inserted in
                ' front, and A's node keeps its switch state but now enters from B's Corner1b.
                ' Each route to RightTopEnd gets B appended after A.
                For Each Ls As Route In Me.RoutesFromThisBlock(BlockEnds.RightTopEnd, True)
                    Ls.Nodes(0).EnterCorner = el.Corner1b '...dotychczasowy pierwszy element  - nie kasujemy stanu
                    Ls.Nodes.Insert(0, New RouteNode(Ls, el, el.Corner1b, el.Corner1a))
                Next
                '....Uaktualnij Wejsciowo-Wyjsciowe Globalnych Routów "do tego Bloku"
                For Each Ls As Route In Me.RoutesToThisBlock(BlockEnds.RightTopEnd, True)
                    '...dolaczona wizytowka do konca
                    Ls.Nodes.Add(New RouteNode(Ls, el, el.Corner1a, el.Corner1b))
                Next

            Else
                '....Uaktualnij Wejsciowo-Wyjsciowe Globalnych Routów "od tego Bloku"
                ' (Skrajne elementy sie zmieniaja, dlatego Routy Globalne tez musza byc zmodyfikowane)
                Dim el As PlanszaTor = CType(Cells(Cells.Count - 2), PlanszaTor)
                ' Mirror of the first-cell case for the last cell, with Cells(Count - 2) as the
                ' new end and the corners swapped.
                For Each Ls As Route In Me.RoutesFromThisBlock(BlockEnds.LeftBottomEnd, True)
                    Ls.Nodes(0).EnterCorner = el.Corner1a '...dotychczasowy pierwszy element - nie kasujemy stanu
                    Ls.Nodes.Insert(0, New RouteNode(Ls, el, el.Corner1a, el.Corner1b))
                Next
                '....Uaktualnij Wejsciowo-Wyjsciowe Globalnych Routów "do tego Bloku"
                For Each Ls As Route In Me.RoutesToThisBlock(BlockEnds.LeftBottomEnd, True)
                    '...dolaczona wizytowka do konca
                    Ls.Nodes.Add(New RouteNode(Ls, el, el.Corner1b, el.Corner1a))
                Next
            End If

            ' Example: with 3 cells, removing index 0 gives 1 < 2, so cell 1 redraws as the new
            ' end. With 2 cells the test 1 < 1 fails, and the whole-block redraw below covers it.
            If ind = 0 AndAlso ind + 1 < Cells.Count - 1 Then
                'not last and not first - first must redraw end
                CType(m_Cells(ind + 1), CellBase).Redraw(Nothing)
            End If
            If ind > 0 Then
                'not first - previous must redraw end
                CType(m_Cells(ind - 1), CellBase).Redraw(Nothing)
            End If
            ' Removal happens only after the route rewrite, because the rewrite reads the
            ' neighbour by index in the unchanged list.
            m_Cells.Remove(value)
        End If
        ' The end cells may have changed from signal to track or back, so the stop-on-end defaults
        ' are recomputed.
        NieZatrzymujRuchuNormalnego_UstawDomyslnie()
        value.Redraw(Nothing)
        Me.RedrawWholeBlock(Nothing) '..."value.Redraw()" doesn't redraw connection line
    End Sub
    'Wewnetrznie, bo nie dodaje tory okalajace. 
    'Dla uzytkownika Routy sa usuwane przy: Plansza.DodajPoziomyWBloku, Plansza.DodajPionowyWBloku
    Friend Sub Wewn_DodajElement(ByVal value As CellBase)

        ' Adds a cell at whichever block end it touches. An exact PlanszaTor or an ISemaphore must
        ' be on the sheet and must line up with an end. A Turntable skips all adjacency and route
        ' checks and is appended at the end; any other type throws.
        If Engine Is Nothing Then Throw New ApplicationException(My.Resources.PlanszaBlok_AddItem_NoEngine)

        Dim IsSignal As Boolean
        Dim IsTurntable As Boolean = False
        If value.GetType Is GetType(PlanszaTor) Then
            IsSignal = False
        ElseIf TypeOf value Is ISemaphore Then
            IsSignal = True
        ElseIf TypeOf value Is Turntable Then
            IsTurntable = True
        Else
            Throw New ApplicationException(My.Resources.PlanszaBlok_AddItem_WrongItem)
        End If

        Dim AddAsFirst As Boolean = False
        Dim UsunieteWcześniejszeRouty As Boolean = False

        If Not IsTurntable Then
            Dim tor As PlanszaTor = CType(value, PlanszaTor)
            Dim semafor As ISemaphore = Nothing
            If IsSignal Then
                semafor = CType(value, ISemaphore)
            End If

            '---Sprawdzamy, czy element nie jest nowy wzgledem pulpitu,
            '---czy element dodajemy tam, gdzie trzeba:
            '   a) dokladamy zgodnie ze zwrotnica poprzedniego:
            '           jesli jest semafor - dokladamy tor idacy w strone semafora
            '           jesli nie ma semafora - dokladamy tor tak, by zwrotnica poprzedniego elementu bloku byla wejsciem
            '   b) dokladamy semafor zgodnie ze zwrotnica sasiedniego toru

            If tor.Sheet Is Nothing Then
                Throw New NotSupportedException(My.Resources.PlanszaBlok_AddItem_NoOnPanel)
            End If

            ' The first cell of an empty block must be a straight plain track running top-bottom
            ' or right-left with no second path.
            If Cells.Count = 0 Then
                'jesli wstawiam do pustej listy, od początku, musi być tor prosty
                If tor.Corner2a <> Corners.aaNon OrElse Not ((tor.Corner1a = Corners.Corner1_Top AndAlso tor.Corner1b = Corners.Corner5_Bottom) OrElse (tor.Corner1a = Corners.Corner3_Right AndAlso tor.Corner1b = Corners.Corner7_Left)) Then
                    Throw New ApplicationException(My.Resources.PlanszaBlok_AddItem_NoHorVerTrack)
                End If
                AddAsFirst = True
                UsunieteWcześniejszeRouty = True

            Else
                Dim OutCell As CellBase

                Dim EndCorner As Corners
                Dim SomeCell2 As PlanszaTor

                '!!! Dopisanie na początku: sprawdzamy pierwszy element !!!
                SomeCell2 = CType(Cells(0), PlanszaTor)
                OutCell = Nothing
                ' The new cell is prepended when it is the neighbour across the first cell's
                ' Corner1a and is reached at its own Corner1b. UsunieteWcześniejszeRouty records
                ' that a valid end was found.
                If SomeCell2.GetNeighbourCell(SomeCell2.Corner1a, OutCell, EndCorner, True) _
                    AndAlso OutCell Is tor AndAlso EndCorner = tor.Corner1b Then

                    AddAsFirst = True
                    UsunieteWcześniejszeRouty = True
                End If

                If Not UsunieteWcześniejszeRouty Then
                    '!!! Dopisanie na końcu: sprawdzamy ostatni element !!!
                    SomeCell2 = CType(Cells(Cells.Count - 1), PlanszaTor)
                    OutCell = Nothing
                    ' Otherwise the new cell is appended when it is the neighbour across the last
                    ' cell's Corner1b and is reached at its Corner1a. With no match at either end
                    ' the addition throws.
                    If SomeCell2.GetNeighbourCell(SomeCell2.Corner1b, OutCell, EndCorner, True) _
                        AndAlso OutCell Is tor AndAlso EndCorner = tor.Corner1a Then

                        AddAsFirst = False
                        UsunieteWcześniejszeRouty = True
                    End If
                End If

                If Not UsunieteWcześniejszeRouty Then
                    Throw New ApplicationException(My.Resources.PlanszaBlok_AddItem_NoHorVerTrack)
                End If

                ' An end cell that is a signal is refused as the neighbour when its direction
                ' check on Corner1a equals AddAsFirst. A new signal must give the opposite result,
                ' with its direction checked against the neighbour's Corner1a.
                If TypeOf SomeCell2 Is ISemaphore Then
                    If CType(SomeCell2, ISemaphore).CheckSemaphoreDirection(SomeCell2.Corner1a) = AddAsFirst Then
                        Throw New ApplicationException(My.Resources.PlanszaBlok_AddItem_SignalOnEnd)
                    End If
                End If

                If IsSignal AndAlso semafor.CheckSemaphoreDirection(SomeCell2.Corner1a) <> AddAsFirst Then
                    Throw New ApplicationException(My.Resources.PlanszaBlok_AddItem_WrongSignalDir)
                End If

                ' The old end cell is redrawn because it is about to stop being an end.
                SomeCell2.Redraw(Nothing)
            End If

            ' Reverses the rewrite done on removal. Routes from this end detach their first node
            ' (Route set to Nothing) and clear the next node's entry corner, so they start at the
            ' added cell. Routes to this end detach their last node.
            If AddAsFirst Then
                'Usuwane globalne routy biegnace NA element w Bloku 
                For Each lcx As Route In Me.RoutesFromThisBlock(BlockEnds.RightTopEnd, True)
                    lcx.Nodes(1).EnterCorner = Corners.aaNon 'Usuwamy zwrotnice ustawien
                    lcx.Nodes(0).Route = Nothing
                Next
                For Each lcx As Route In Me.RoutesToThisBlock(BlockEnds.RightTopEnd, True)
                    '...dolaczona wizytowka do konca, niech bedzie szybko i bez uzywania zmiennej
                    lcx.Nodes(lcx.Nodes.Count - 1).Route = Nothing
                Next
            Else
                'Usuwane globalne routy biegnace NA element w Bloku
                For Each lcx As Route In Me.RoutesFromThisBlock(BlockEnds.LeftBottomEnd, True)
                    lcx.Nodes(1).EnterCorner = Corners.aaNon 'Usuwamy zwrotnice ustawien
                    lcx.Nodes(0).Route = Nothing
                Next
                For Each lcx As Route In Me.RoutesToThisBlock(BlockEnds.LeftBottomEnd, True)
                    '...dolaczona wizytowka do konca, niech bedzie szybko i bez uzywania zmiennej
                    lcx.Nodes(lcx.Nodes.Count - 1).Route = Nothing
                Next
            End If
        End If

        ' The cell is inserted only after the route rewrite, which still relies on the old node
        ' layout.
        If AddAsFirst Then
            'dodaj jako pierwszy (lewy) element
            m_Cells.Insert(0, value)
        Else
            'dodaj jako ostatni (prawy) element
            m_Cells.Add(value)
        End If

        Me.NieZatrzymujRuchuNormalnego_UstawDomyslnie()
        Me.RedrawWholeBlock(Nothing)
    End Sub

    ''' <summary>
    ''' Derives DontStopOnEnd for each end from whether the first and last cells are signals. An
    ''' empty block is left unchanged.
    ''' </summary>
    Public Sub NieZatrzymujRuchuNormalnego_UstawDomyslnie()
        If m_Cells.Count <> 0 Then
            Dim start As Boolean


            If TypeOf m_Cells(0) Is ISemaphore Then
                start = True
            Else
                start = False
            End If

            Dim teend As Boolean

            If TypeOf m_Cells(m_Cells.Count - 1) Is ISemaphore Then
                teend = True
            Else
                teend = False
            End If

            'do tej chwili zakladam ze moga zaistniec 3 sytuacje domyslne. pozostale - chyba tylko ze w konkretnym bloku, w ktorym reguluje
            'semafor ma to nastepowac - beda tez powinny byc przez niego regulowane, nie widze sensu istniania globalnego ustawienia dla
            'kazdego bloku. to manka ustawienia dla pojedynczego bloku.
            If start = False AndAlso teend = False Then
                'brak semaforow po obu stronach - jazda po calej dlugosci ma params 0 (jedziemy bez restrykcji)
                Me.DontStopOnEnd(BlockEnds.LeftBottomEnd) = False
                Me.DontStopOnEnd(BlockEnds.RightTopEnd) = False

            Else 'jezeli jest conajmniej jeden semafor
                Me.DontStopOnEnd(BlockEnds.LeftBottomEnd) = Not teend
                Me.DontStopOnEnd(BlockEnds.RightTopEnd) = Not start
            End If
        End If
    End Sub
    ''' <summary>
    ''' return true if Element can be added to block 
    ''' </summary>
    Public Shared Function CzyElementDlaBloku(ByVal el As CellBase) As Boolean
        ' Accepts only an exact PlanszaTor or an ISemaphore. The element must also be straight and
        ' plain (top-bottom or right-left, with no Corner2a), so a Turntable returns False here.
        If el Is Nothing OrElse (Not el.GetType Is GetType(PlanszaTor) AndAlso Not TypeOf el Is ISemaphore) Then
            Return False
        End If
        Dim p As PlanszaTor = CType(el, PlanszaTor)
        If Not (p.Corner2a = Corners.aaNon AndAlso ((p.Corner1a = Corners.Corner1_Top AndAlso p.Corner1b = Corners.Corner5_Bottom) OrElse (p.Corner1a = Corners.Corner3_Right AndAlso p.Corner1b = Corners.Corner7_Left))) Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Jesli to jest element na plytce (nieprzekatny tor, lub nieprzekatny semafor), szuka sasiedniego bloku
    ''' </summary>
    Public Shared Function ZnajdzSasiedniBlok(ByVal el As CellBase, ByRef blok As Block) As Boolean
        ' The neighbour across Corner1a is checked first. Corner1b is checked only when Corner1a
        ' has no neighbour or that neighbour has no block. blok is left untouched when the
        ' function returns False.
        If el Is Nothing OrElse Not CzyElementDlaBloku(el) Then Return False
        With CType(el, PlanszaTor)
            Dim jb As CellBase = Nothing
            Dim wj As Corners
            If .GetNeighbourCell(.Corner1a, jb, wj, True) AndAlso Not jb.Block Is Nothing Then
                blok = jb.Block
                Return True
            ElseIf .GetNeighbourCell(.Corner1b, jb, wj, True) AndAlso Not jb.Block Is Nothing Then
                blok = jb.Block
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Sub UstawDirty()
        ' Marks the engine's layout as changed; a block without an engine does nothing.
        If Engine IsNot Nothing Then Engine.Dirty = True
    End Sub
End Class
