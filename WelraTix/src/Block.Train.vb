' Keeps the train-related state of one layout block: the attached train, which end the engine
' faces, whether the engine is at the train's end, the running direction, the train status, and
' the current route and tail route. The `_Set` methods taking a ServerCtx share one flow. In
' remote mode, a change that did not come from the remote server is only sent to the server as a
' `Block_Attach` message. Otherwise it is applied under `SyncLock Me`, broadcast through
' `SRCPSever_SendToInfos` with the same ServerCtx, and followed by a redraw posted to
' `Engine.SynchContx`. `CurrentRoute_Set` links the route's destination block back through
' `m_PreviousBlock`, which `PreviousBlock`, `CurrentOrVirtualTrain`, `IsFree` and the direction
' setters all read.
Imports CydaRio
Imports System.Drawing
Imports System.ComponentModel
Imports System.Runtime.Serialization

Partial Public Class Block
    Implements IBindToDCCItem
    Implements Runtime.Serialization.ISerializable

#Region "Engine"

    ''' <summary>
    ''' Declared with upper bound 1, so each of these arrays holds two entries, index 0 and index 1.
    ''' </summary>
    Private m_CurrentMaxSpeed(1) As Integer
    Private m_CurrentMaxSpeedFromSignal(1) As Integer
    Private m_CurrentSignalType(1) As ISemaphore.UISignalTypes

    Private m_WieziDoElementowSystemow As New ArrayList

    ''' <summary>
    ''' The initializer passes this block as the list's owner and runs before the constructor body.
    ''' </summary>
    Private _TimeTableBlocks As New Block_TimeTableBlock_List(Me)

    ''' <summary>
    ''' ReadOnly fixes only the reference; the list's contents can still be changed.
    ''' </summary>
    Private ReadOnly m_Cells As ArrayList = New ArrayList()


    Private m_DistanceToStop(1), m_DistanceToStopTmp(1), m_DistanceBeforeBreaking(1) As Single
    Private m_DontStopOnEnd(1) As Boolean

    ''' <summary>
    ''' Friend, so code in the same assembly can change it; outside callers only see it through the
    ''' read-only wrapper returned by `AutoRun_Blocks`.
    ''' </summary>
    Friend m_AutoRun_Blocks As New ArrayList

    ''' <summary>
    ''' The three delay setters share one pattern: a negative value throws `ArgumentException`, zero
    ''' is accepted, and `UstawDirty` runs only when the stored value actually changes, so assigning
    ''' the same value again leaves the dirty state alone.
    ''' </summary>
    Public Property SignalSetDelay_Max() As Integer
        Get
            Return m_SignalSetDelay_Max
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then Throw New ArgumentException(My.Resources.PlanszaBlock_SignalSetDelay_From_Less0)
            If m_SignalSetDelay_Max <> value Then
                m_SignalSetDelay_Max = value
                UstawDirty()
            End If
        End Set
    End Property

    Public Property SignalRedDelay_Min() As Integer
        Get
            Return m_SignalRedDelay_Min
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then Throw New ArgumentException(My.Resources.PlanszaBlock_TrainStartDelay_From_Less0)
            If m_SignalRedDelay_Min <> value Then
                m_SignalRedDelay_Min = value
                UstawDirty()
            End If
        End Set
    End Property

    Public Property SignalRedDelay_Max() As Integer
        Get
            Return m_SignalRedDelay_Max
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then Throw New ArgumentException(My.Resources.PlanszaBlock_TrainStartDelay_From_Less0)
            If m_SignalRedDelay_Max <> value Then
                m_SignalRedDelay_Max = value
                UstawDirty()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property AutoRun_Blocks() As ArrayList
        Get
            ' `ArrayList.ReadOnly` wraps the live list: later changes to `m_AutoRun_Blocks` show
            ' through, and a caller that tries to modify the wrapper gets `NotSupportedException`.
            Return ArrayList.ReadOnly(m_AutoRun_Blocks)
        End Get
    End Property

#End Region

#Region "Ukladanie do mapy"

    ''' <summary>
    ''' `UstawDirty` is called only on a real change, as in the delay setters.
    ''' </summary>
    Public Property AskUserToBindNewTrain() As Boolean
        Get
            Return m_AskUserToBindNewTrain
        End Get
        Set(ByVal value As Boolean)
            If m_AskUserToBindNewTrain <> value Then
                m_AskUserToBindNewTrain = value
                UstawDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as `Unknown` until set.
    ''' </summary>
    Private m_AutoUnBindTrainOnLeaveBlock_Direction As BlockEnds = BlockEnds.Unknown
    Public Property AutoUnBindTrainOnLeaveBlock_Direction() As BlockEnds
        Get
            Return m_AutoUnBindTrainOnLeaveBlock_Direction
        End Get
        Set(ByVal value As BlockEnds)
            If m_AutoUnBindTrainOnLeaveBlock_Direction <> value Then
                m_AutoUnBindTrainOnLeaveBlock_Direction = value
                UstawDirty()
            End If
        End Set
    End Property

#End Region

#Region "Pociag"

#End Region

    ''' <summary>
    ''' Creates the owner list first, because each of the eight event lists is built with
    ''' `m_Engine`, that owner list and a display name from the resources.
    ''' </summary>
    Public Sub New()
        EventList = New WFEventOwner_List(Me)
        Event_BeforeStartOnBlock = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_BeforeStartOnBlock_Name)
        Event_AfterStartOnBlock = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_AfterStartOnBlock_Name)

        Event_BeforeBlockEnter = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_BeforeBlockEnter_Name)
        Event_OnBlockEnter = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnBlockEnter_Name)

        Event_OnBlockPass = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnBlockPass_Name)
        Event_AfterStopOnBlock = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_AfterStopOnBlock_Name)

        Event_OnFeedbackOn = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnFeedbackOn_Name)
        Event_OnFeedbackOff = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnFeedbackOff_Name)
    End Sub

    ''' <summary>
    ''' Empties `EventList`, then assigns it again as owner of all eight event lists created in the
    ''' constructor.
    ''' </summary>
    Friend Sub AfterEngineLoad()
        EventList.Clear()

        Event_BeforeStartOnBlock.OwnerList = EventList
        Event_AfterStartOnBlock.OwnerList = EventList

        Event_BeforeBlockEnter.OwnerList = EventList
        Event_OnBlockEnter.OwnerList = EventList

        Event_OnBlockPass.OwnerList = EventList
        Event_AfterStopOnBlock.OwnerList = EventList

        Event_OnFeedbackOn.OwnerList = EventList
        Event_OnFeedbackOff.OwnerList = EventList
    End Sub

    ''' <summary>
    ''' Nazwa planszy na ktorej taki blok jest w zrodle 
    ''' </summary>
    Public Property SourceName() As String
        Set(ByVal value As String)
            ' Unlike the other settable properties here, this setter does not call `UstawDirty`
            ' and does not validate the value.
            m_SourceName = value
        End Set
        Get
            Return m_SourceName
        End Get
    End Property


#Region "IBindToDCCItem"

    Public Property CurrentTrain() As Train
        Set(ByVal value As Train)
            ' Passing Nothing as the context marks the change as local, so in remote mode it is
            ' forwarded to the server rather than applied.
            CurrentTrain_Set(value, Nothing)
        End Set
        Get
            Return m_CurrentTrain
        End Get
    End Property

    Public Sub CurrentTrain_Set(ByVal t As Train, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        ' In remote mode, a local change is sent as `Block_Attach` together with the block's
        ' current engine direction and engine-on-end flag, and this block's state is not touched
        ' here.
        If Engine.isRemoteMode() Then
            If ServerCtx Is Nothing OrElse ServerCtx.isFromRemoteServer = False Then
                Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Attach, Me, t, Me.CurrentEngineDirection, Me.CurrentTrainHasEngineOnEnd))
                Exit Sub
            End If
        End If

        SyncLock Me
            If Not m_CurrentTrain Is Nothing Then
                ' The check runs before anything is cleared, so when the current train is not
                ' `StopOrMissing` the exception leaves both the block and the train unchanged.
                If Me.CurrentTrainStatus <> TrainStatuses.StopOrMissing Then Throw New ApplicationException(My.Resources.PlanszaBlok_SetLoco_NotStoped) 'Zabezpieczenie przed zmiana pociagu gdy ten jedzie
                ' Clears the train's back-reference so the train and block keep pointing at each
                ' other consistently.
                m_CurrentTrain.m_CurrentBlock = Nothing
                m_CurrentTrain = Nothing
            End If
            If Not t Is Nothing Then
                ' A train already on another block is first detached there through that block's
                ' own `CurrentTrain` setter, which takes that block's lock while this one is held
                ' and can throw if that train is moving.
                If t.CurrentBlock IsNot Nothing Then t.CurrentBlock.CurrentTrain = Nothing
                m_CurrentTrain = t
                m_CurrentTrain.m_CurrentBlock = Me
            End If
        End SyncLock
        ' Sent outside the lock and after the change, carrying the final train, engine direction
        ' and engine-on-end flag; passing Nothing as the train reports a detach.
        Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Attach, Me, m_CurrentTrain, Me.CurrentEngineDirection, Me.CurrentTrainHasEngineOnEnd), ServerCtx)
        If Not Engine Is Nothing Then
            ' `Post` queues the redraw on the engine's synchronization context, so it runs later
            ' on that context instead of inside this call.
            Engine.SynchContx.Post(AddressOf RedrawWholeBlock, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Zwraca pociag ktory jest przypisany do bloku lub do bloku ktory jest przed blokiem w ktorym jestesmy
    ''' bez wzgledu na to jaki blok ma kierunek jazdy. Powinna zwrocic pociag ktorym sterujemy!
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property CurrentOrVirtualTrain() As Train
        Get
            ' Walks backwards through `PreviousBlock` links until a block with an attached train
            ' is found. For example, if block A holds a train and A's route ends on B, then B's
            ' `PreviousBlock` is A, so B returns A's train. The walk returns Nothing when the
            ' chain ends without a train.
            Dim Blok As Block = Me 'Sprawdzany blok
            While True
                If Blok.CurrentTrain IsNot Nothing Then Return Blok.CurrentTrain()

                If Blok.PreviousBlock Is Nothing Then Return Nothing
                Blok = Blok.PreviousBlock()
            End While
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' In the code here, `m_PreviousBlock` is set by `CurrentRoute_Set` on the destination of
    ''' another block's route and cleared when that route is removed.
    ''' </summary>
    Public ReadOnly Property PreviousBlock() As Block
        Get
            Return m_PreviousBlock
        End Get
    End Property

    Public ReadOnly Property NextBlock() As Block
        Get
            SyncLock Me
                ' The next block is the block of the last route node's cell. The result is Nothing
                ' when there is no route, when the route is empty, or when that cell belongs to no
                ' block.
                If m_CurrentRoute Is Nothing OrElse m_CurrentRoute.Nodes.Count = 0 Then Return Nothing
                Dim Cell As CellBase = m_CurrentRoute.Nodes(m_CurrentRoute.Nodes.Count - 1).Cell
                If Cell.Block Is Nothing Then Return Nothing
                Return Cell.Block
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Zwraca kierunek w jakim ustawiona jest lokomotywa lub ktory konec bloku przeslania lokomotywa
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CurrentEngineDirection() As BlockEnds
        Set(ByVal value As BlockEnds)
            ' Routed through `CurrentEngineDirection_Set` with a Nothing context, so it follows
            ' the same remote forwarding as the other local changes.
            CurrentEngineDirection_Set(value, Nothing)
        End Set
        Get
            Return m_CurrentEngineDirection
        End Get
    End Property

    Public Sub CurrentEngineDirection_Set(ByVal value As BlockEnds, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        ' Assigning the current value does nothing at all: nothing is forwarded, broadcast or
        ' redrawn.
        If m_CurrentEngineDirection <> value Then
            If Engine IsNot Nothing AndAlso Engine.isRemoteMode() Then
                If ServerCtx Is Nothing OrElse ServerCtx.isFromRemoteServer = False Then
                    Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Attach, Me, Me.CurrentTrain, value, Me.CurrentTrainHasEngineOnEnd()))
                    Exit Sub
                End If
            End If

            SyncLock Me
                If Not Engine.isRemoteMode() Then
                    ' Changing to or from `Unknown` is always allowed. Switching between two known
                    ' ends throws unless the train is `StopOrMissing` and no other block's route
                    ' ends here. For example, going from `RightTopEnd` to `LeftBottomEnd` while
                    ' `m_PreviousBlock` is set throws, while going from `RightTopEnd` to `Unknown`
                    ' passes.
                    If m_CurrentEngineDirection <> BlockEnds.Unknown AndAlso value <> BlockEnds.Unknown Then
                        If Me.CurrentTrainStatus <> TrainStatuses.StopOrMissing OrElse m_PreviousBlock IsNot Nothing Then Throw New ApplicationException(My.Resources.PlanszaBlok_SetDir_LocoOnMove) 'Zabezpieczenie przed obroceniem lokomotywy gdy ta na bloku jedzie (bezpieczenstwo) 
                    End If
                End If
                m_CurrentEngineDirection = value
            End SyncLock
            ' The message reads the properties back, so it reports the value just stored together
            ' with the current train and engine-on-end flag.
            If Engine IsNot Nothing Then Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Attach, Me, Me.CurrentTrain, Me.CurrentEngineDirection, Me.CurrentTrainHasEngineOnEnd), ServerCtx)
            If Engine IsNot Nothing Then Engine.SynchContx.Post(AddressOf RedrawWholeBlock, Nothing) 'Dzialanie planszy wymaga aktualizacji
        End If
    End Sub

    ''' <summary>Ustawia kierunek jazdy pociagu na tym bloku</summary>
    ''' <value></value>
    Public Property CurrentEngineDirection_IsRightTop() As Boolean
        Set(ByVal value As Boolean)
            ' False maps to `LeftBottomEnd`, so `Unknown` cannot be set through this property, and
            ' the getter returns False for both `LeftBottomEnd` and `Unknown`.
            If value Then
                CurrentEngineDirection = BlockEnds.RightTopEnd
            Else
                CurrentEngineDirection = BlockEnds.LeftBottomEnd
            End If
        End Set
        Get
            Return Me.CurrentEngineDirection = BlockEnds.RightTopEnd
        End Get
    End Property

    Public Property CurrentTrainHasEngineOnEnd() As Boolean
        Set(ByVal value As Boolean)
            CurrentTrainHasEngineOnEnd_Set(value, Nothing)
        End Set
        Get
            Return m_CurrentTrainHasEngineOnEnd
        End Get
    End Property
    ''' <summary>
    ''' Follows the same forward-or-apply flow as `CurrentEngineDirection_Set`, but there is no
    ''' `Unknown` exemption here: in local mode, any change throws unless the train is
    ''' `StopOrMissing` and `m_PreviousBlock` is Nothing.
    ''' </summary>
    Public Sub CurrentTrainHasEngineOnEnd_Set(ByVal value As Boolean, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        If m_CurrentTrainHasEngineOnEnd <> value Then
            If Engine IsNot Nothing AndAlso Engine.isRemoteMode() Then
                If ServerCtx Is Nothing OrElse ServerCtx.isFromRemoteServer = False Then
                    Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Attach, Me, Me.CurrentTrain, Me.CurrentEngineDirection, value))
                    Exit Sub
                End If
            End If

            SyncLock Me
                If Not Engine.isRemoteMode() Then
                    If Me.CurrentTrainStatus <> TrainStatuses.StopOrMissing OrElse m_PreviousBlock IsNot Nothing Then Throw New ApplicationException(My.Resources.PlanszaBlok_SetPos_LocoOnMove) 'Zabezpieczenie przed obroceniem lok na bloku w ktorym jedzie
                End If
                m_CurrentTrainHasEngineOnEnd = value
            End SyncLock
            If Engine IsNot Nothing Then Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Attach, Me, Me.CurrentTrain, Me.CurrentEngineDirection, Me.CurrentTrainHasEngineOnEnd), ServerCtx)
            If Engine IsNot Nothing Then Engine.SynchContx.Post(AddressOf RedrawWholeBlock, Nothing) 'Dzialanie planszy wymaga aktualizacji
        End If
    End Sub

    ''' <summary>
    ''' W ktora strone jedzie pociag. Precyzuje tez ktory semafor jest otwarty (semafory w kierunku jazdy pociagu i profile).
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CurrentTrainRunningDirection() As BlockEnds
        Set(ByVal value As BlockEnds)
            ' There is no remote forwarding here. A change throws unless the status is
            ' `StopOrMissing`, and a successful change broadcasts `Block_Status` with the current
            ' status and the new direction.
            If m_CurrentTrainRunningDirection <> value Then
                SyncLock Me
                    If CurrentTrainStatus <> TrainStatuses.StopOrMissing Then Throw New ApplicationException(My.Resources.PlanszaBlok_SetDir2_LocoOnMove) 'Zabezpieczenie przed obroceniem lok na bloku w ktorym jedzie
                    Dim oldVal As BlockEnds = m_CurrentTrainRunningDirection
                    m_CurrentTrainRunningDirection = value
                    If oldVal <> value Then
                        Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Status, Me, Me.CurrentTrainStatus, Me.CurrentTrainRunningDirection), Nothing)
                    End If
                End SyncLock
                If Engine IsNot Nothing Then Engine.SynchContx.Post(AddressOf RedrawWholeBlock, Nothing) 'Dzialanie planszy wymaga aktualizacji
            End If
        End Set
        Get
            Return m_CurrentTrainRunningDirection
        End Get
    End Property

    ''' <summary>W ktora strone jedzie pociag. Precyzuje tez ktory semafor jest otwarty (semafory w kierunku jazdy pociagu i profile).</summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property CurrentTrainRunningDirection_IsToRightTop() As Boolean
        Set(ByVal value As Boolean)
            ' As with the engine direction, False maps to `LeftBottomEnd` and the getter is False
            ' for `Unknown`.
            If value Then
                CurrentTrainRunningDirection = BlockEnds.RightTopEnd
            Else
                CurrentTrainRunningDirection = BlockEnds.LeftBottomEnd
            End If
        End Set
        Get
            Return Me.CurrentTrainRunningDirection = BlockEnds.RightTopEnd
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Wylicza czy pociag (jesli jest) na tym bloku jedzie do przodu.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function CurrentTrain_IsRunningForward() As Boolean
        ' Two equality checks combined with Xor. For example, engine `RightTopEnd`, running
        ' `RightTopEnd`, engine not on end gives True Xor False = True. The same case with the
        ' engine on the end gives True Xor True = False. Engine `LeftBottomEnd`, running
        ' `RightTopEnd`, engine on end gives False Xor True = True.
        Return (Me.CurrentEngineDirection = Me.CurrentTrainRunningDirection) Xor Me.CurrentTrainHasEngineOnEnd
    End Function

#Region "Trasy"


    ''' <summary>
    ''' Trasa znajdujaca sie na bloku (bez wzgledu na fakt czy blok jest fizycznie zajety czy nie). Jesli Nothing to oznacza, ze
    ''' blok nie jest nigdzie ustawiony.
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property CurrentRoute() As Route

        Get
            Return m_CurrentRoute
        End Get
    End Property

    ''' <summary>
    ''' Rejects `Wolny` together with a non-Nothing route, and always rejects `OgonPociagu`, because
    ''' tail reservations go through `CurrentTrainTailRoute`. Clearing the route means passing
    ''' Nothing with `Wolny`.
    ''' </summary>
    Friend Sub CurrentRoute_Set(ByVal r As Route, ByVal status As CellBase.Reservation_Statuses, ByVal serverCtx As IRemoteClient.ServerClientCtx)
        If status = CellBase.Reservation_Statuses.Wolny AndAlso Not r Is Nothing Then
            Throw New ApplicationException("Internal error: can't set route to free!")
        End If
        If status = CellBase.Reservation_Statuses.OgonPociagu Then
            Throw New ApplicationException("Internal error: current route can't be TrainTrail!")
        End If

        ' When the same route object is passed again, only each cell's status is updated. `Busy`
        ' is broadcast when the status becomes `Przydzielony`, and `Free` when it leaves
        ' `Przydzielony`.
        If Not m_CurrentRoute Is Nothing AndAlso m_CurrentRoute Is r Then
            For Each ni As RouteNode In m_CurrentRoute.Nodes
                ni.Cell.Ruch_wewn_UstawStatus(ni, status)
            Next
            If m_CurrentRouteStatus <> CellBase.Reservation_Statuses.Przydzielony AndAlso status = CellBase.Reservation_Statuses.Przydzielony Then
                Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Route, Me, m_CurrentRoute, IRemoteClient.ClientToServerMessage.RouteStatuses.Busy), Nothing)
            End If
            If m_CurrentRouteStatus = CellBase.Reservation_Statuses.Przydzielony AndAlso status <> CellBase.Reservation_Statuses.Przydzielony Then
                Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Route, Me, m_CurrentRoute, IRemoteClient.ClientToServerMessage.RouteStatuses.Free), Nothing)
            End If
            m_CurrentRouteStatus = status
        Else
            If Not m_CurrentRoute Is Nothing Then
                ' Takes the old route off every cell, then unlinks the old destination block.
                ' `NextBlock` must be read before `m_CurrentRoute` is cleared below, because it is
                ' computed from the route.
                For Each ni As RouteNode In m_CurrentRoute.Nodes
                    ni.Cell.Ruch_wewn_UsunPrzebieg(ni)
                Next
                Dim nxtBlock As Block = NextBlock
                If Not nxtBlock Is Nothing Then
                    nxtBlock.m_PreviousBlock = Nothing
                    nxtBlock.RedrawWholeBlock(Nothing)
                End If
                If m_CurrentRouteStatus = CellBase.Reservation_Statuses.Przydzielony Then
                    Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Route, Me, m_CurrentRoute, IRemoteClient.ClientToServerMessage.RouteStatuses.Free), Nothing)
                End If
                m_CurrentRoute = Nothing
                m_CurrentRouteStatus = CellBase.Reservation_Statuses.Wolny
            End If
            If Not r Is Nothing Then
                ' Each new node's cell is marked with this block as owner and with the requested
                ' status before the route is stored.
                For Each ni As RouteNode In r.Nodes
                    ni.Cell.Ruch_wewn_UstawPrzebieg(Me, ni, status)
                Next
            End If

            m_CurrentRoute = r : m_CurrentRouteStatus = status

            If Not r Is Nothing Then
                ' Reading node 0 requires a non-empty route; an empty `Nodes` list would fail on
                ' this index.
                Dim StartBlock As Block = r.Nodes(0).Cell.Block

                Dim odkladniaNode As RouteNode = r.Nodes(r.Nodes.Count - 1)
                Dim odkladniaBlock As Block = odkladniaNode.Cell.Block
                ' The destination is linked only when its cell belongs to a block other than this
                ' one.
                If Not odkladniaBlock Is Nothing AndAlso Not odkladniaBlock Is Me Then
                    Dim e As BlockEnds
                    '0=p,l  1=l,p

                    If odkladniaBlock.IsBlockEnd(odkladniaNode.Cell, odkladniaNode.EnterCorner, e) Then 'odwroc kier jazdy
                        ' `1 - e` gives the other end, e.g. e = 0 gives 1 and e = 1 gives 0, so
                        ' the train on the destination runs away from the end it enters through.
                        ' This assignment throws if the destination's train status is not
                        ' `StopOrMissing`.
                        odkladniaBlock.CurrentTrainRunningDirection = CType(1 - e, BlockEnds)
                        ' Copying the engine direction when both blocks run the same way, and
                        ' flipping it when they run opposite ways, keeps the engine's orientation
                        ' relative to the running direction. Combined with copying the
                        ' engine-on-end flag below, `CurrentTrain_IsRunningForward` gives the same
                        ' answer on both blocks.
                        If odkladniaBlock.CurrentTrainRunningDirection = StartBlock.CurrentTrainRunningDirection Then
                            odkladniaBlock.CurrentEngineDirection = StartBlock.CurrentEngineDirection
                        Else
                            odkladniaBlock.CurrentEngineDirection_Set(CType(1 - StartBlock.CurrentEngineDirection, BlockEnds), serverCtx)
                        End If
                        odkladniaBlock.CurrentTrainHasEngineOnEnd_Set(StartBlock.CurrentTrainHasEngineOnEnd, serverCtx)
                    Else
                        ' `Unknown` is the one value the check in `CurrentEngineDirection_Set`
                        ' accepts even while a train is moving.
                        odkladniaBlock.CurrentEngineDirection = BlockEnds.Unknown 'Ustawimy aby byl inny niz zmieniany blok bo moze byc odwracanie pociagu
                    End If
                    ' This must come after the direction and engine-on-end setters above, because
                    ' those setters throw in local mode when `m_PreviousBlock` is already set.
                    odkladniaBlock.m_PreviousBlock = Me
                    odkladniaBlock.RedrawWholeBlock(Nothing)
                End If
                ' Only a route in `Przydzielony` status is reported to the infos as `Busy`.
                If status = CellBase.Reservation_Statuses.Przydzielony Then
                    Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Route, Me, r, IRemoteClient.ClientToServerMessage.RouteStatuses.Busy), Nothing)
                End If
            End If
        End If
    End Sub

    <Browsable(False)> _
    Public ReadOnly Property CurrentRouteNodes() As RouteNode_List
        Get
            ' Returns Nothing when the block has no route, so callers must check before iterating.
            If m_CurrentRoute Is Nothing Then Return Nothing
            Return m_CurrentRoute.Nodes
        End Get
    End Property

    <Browsable(False)> _
    Public Function CurrentRoute_Clone() As Route
        If m_CurrentRoute Is Nothing Then Return Nothing
        ' Returns `m_CurrentRoute.Clone(True)`, and Nothing when there is no route.
        Return m_CurrentRoute.Clone(True)
    End Function

    <Browsable(False)> _
    Public Function CurrentRoute_IsPresent() As Boolean
        Return (Not m_CurrentRoute Is Nothing)
    End Function

    ''' <summary>
    ''' Rzeczywiste polozenie rozjazdow na blok: True jesli przytrzymywane sa sterowaniem bistabilnym, false w innych przypadkach.
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public ReadOnly Property CurrentReservation_IsPresent() As Boolean
        Get
            ' `IsFree` treats a block with this flag set as occupied, whatever the other arguments
            ' say.
            Return m_REZ_JestRezerwacja
        End Get
    End Property


    ''' <summary>
    ''' W rozumieniu programu trasa ogona pociagu - jakim pociag tu wjechal
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public ReadOnly Property CurrentTrainTailNodes() As RouteNode_List
        Get
            If CurrentTrainTailRoute Is Nothing Then Return Nothing
            Return CurrentTrainTailRoute.Nodes
        End Get
    End Property

    ''' <summary>
    ''' W rozumieniu programu trasa ogona pociagu - jakim pociag tu wjechal
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property CurrentTrainTailRoute() As Route
        Get
            Return m_CurrentTrainTail
        End Get
        Set(ByVal value As Route)
            ' The old tail is always released and `TailFree` broadcast, even when the same route
            ' object is assigned again, so that case frees the cells and then marks them again.
            If Not m_CurrentTrainTail Is Nothing Then
                For Each ni As RouteNode In m_CurrentTrainTail.Nodes
                    ni.Cell.Ruch_wewn_UsunPrzebieg(ni)
                Next
                Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Route, Me, m_CurrentTrainTail, IRemoteClient.ClientToServerMessage.RouteStatuses.TailFree), Nothing)
                m_CurrentTrainTail = Nothing
            End If

            If Not value Is Nothing Then
                For Each ni As RouteNode In value.Nodes
                    ' This is the only path shown that marks cells with `OgonPociagu`, the status
                    ' `CurrentRoute_Set` refuses.
                    ni.Cell.Ruch_wewn_UstawPrzebieg(Me, ni, CellBase.Reservation_Statuses.OgonPociagu)
                Next
                Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Route, Me, value, IRemoteClient.ClientToServerMessage.RouteStatuses.TailBusy), Nothing)
            End If

            m_CurrentTrainTail = value
        End Set
    End Property
    <Browsable(False)> _
    Public Function CurrentTrainTailNodes_IsPresent() As Boolean
        Return (Not CurrentTrainTailRoute Is Nothing)
    End Function

    ''' <summary>
    ''' Plain storage: no dirty marking, broadcast or redraw.
    ''' </summary>
    Public Property ExclusiveToAutoRun() As AutoRun
        Get
            Return _ExclusiveToAutoRun
        End Get
        Set(ByVal value As AutoRun)
            _ExclusiveToAutoRun = value
        End Set
    End Property

#End Region

#Region "Train"

    ''' <summary>Zmienia status prędkości pociągu i/lub samej jego lokomotywy</summary>
    Public Property CurrentTrainStatus() As TrainStatuses
        Get
            Return m_CurrentTrainStatus
        End Get
        Friend Set(ByVal value As TrainStatuses)
            If m_CurrentTrainStatus <> value Then
                Dim CurVal As TrainStatuses = m_CurrentTrainStatus
                m_CurrentTrainStatus = value
                ' `AndAlso` binds tighter than `OrElse`, so a `Block_Status` message is sent
                ' unless both the old and new values are among `Running`, `BeforeSlowDown` and
                ' `Breaking`. For example, `Running` to `Breaking` sends nothing, while `Running`
                ' to `StopOrMissing` and `StopOrMissing` to `Running` both send.
                If CurVal <> TrainStatuses.Running AndAlso CurVal <> TrainStatuses.BeforeSlowDown AndAlso CurVal <> TrainStatuses.Breaking OrElse (value <> TrainStatuses.Running AndAlso value <> TrainStatuses.BeforeSlowDown AndAlso value <> TrainStatuses.Breaking) Then
                    Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Status, Me, Me.CurrentTrainStatus, Me.CurrentTrainRunningDirection), Nothing)
                End If
            End If
        End Set
    End Property

    ''' <summary>Czy blok został zaznaczony przez użytkownika jako zajęty (przydatne np. przy symulowaniu jazdy </summary>
    ''' <remarks>Dodatkowo po ustawiony przecze ten blok nie może być rezerwowany na potrzeby jazdy</remarks>
    Public Property MarkedAsBusyByUser() As Boolean
        Get
            Return m_MarkedAsBusyByUser
        End Get
        Set(ByVal value As Boolean)
            ' The redraw here is called directly rather than posted, and the change does not mark
            ' the block dirty.
            If m_MarkedAsBusyByUser <> value Then
                m_MarkedAsBusyByUser = value
                RedrawWholeBlock(Nothing)
            End If
        End Set
    End Property

    ''' <summary>Czy blok nie jest zajęty przez inne pociągi / procesy (zgłoszone przez komunikację).</summary>
    Public Function IsFree(ByVal IncludeMarkedAsBusy As Boolean) As Boolean
        ' With `IncludeMarkedAsBusy` False, both the user mark and the sensors are ignored. A
        ' reservation, an attached train or a linked `PreviousBlock` always make the block not
        ' free. Any sensor status above 0 counts as occupied.
        If IncludeMarkedAsBusy AndAlso MarkedAsBusyByUser Then Return False 'Blok może jednak być czasami traktowany jako wolny
        If IncludeMarkedAsBusy AndAlso (SensorLeftBottomStatus > 0 OrElse SensorRightTopStatus > 0) Then Return False
        If CurrentReservation_IsPresent() Then Return False
        Return CurrentTrain Is Nothing AndAlso PreviousBlock Is Nothing
    End Function

    ''' <summary>
    ''' Sprawdza czy aktualny pociag mozna sterowac (ze strony automatu - zalogowany na urzadzenie oraz sterowanie autamatyczne)
    ''' </summary>
    ''' <param name="RecznieSterowaneTezZatrzymaj">Jesli false to sprawdza czy lokomotywa jest sterowana automatycznie i wtedy zwraca true.
    ''' Jesli true to sprawdza ogolnie - nawet jesli stoi gdzies i nikt z niej nie korzysta
    ''' Slouzy m.in. do sterowania regulaminem stacyjnym!</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CanControlTrain(Optional ByVal RecznieSterowaneTezZatrzymaj As Boolean = False) As Boolean
        ' With the default False, `CurrentTrain` is dereferenced here, so a train must be
        ' attached. Passing True skips the user-control check entirely.
        If RecznieSterowaneTezZatrzymaj = False AndAlso CurrentTrain.ControledByUser Then Return False
        ' When all trains are user-controlled the result is False; otherwise the result is the
        ' negation of `Engine.Bob.CheckLevel(100)`.
        If Not Engine.Parameters.AllTrainControledByUser Then
            ' Level 100 (Lite) has no automatic train control, as it has no feedback (Block.Feedback.vb).
            Return Not Engine.Bob.CheckLevel(100)
        End If
        Return False
    End Function

    ''' <summary>Przy symulacji ruchu służy e.g. do przypisuania czasu przyjazdu do sygnalizatorów na danym bloku </summary>
    <Browsable(False)> _
    Public ReadOnly Property CzasPrzyjazdu() As DateTime
        Get
            ' Read-only here; no code in this class assigns `m_CzasPrzyjazdu`.
            Return m_CzasPrzyjazdu
        End Get
    End Property

#End Region

End Class
