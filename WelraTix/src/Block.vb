' Models one track block of the layout: its configuration per end (speeds, limit types, delays,
' stop distances), its link to a DccEngine, and the signalling of the route the train runs on.
' SemaphoreSet is the main path. It records this block's new aspect and calls Calculate_MaxSpeed.
' That call walks forward through chained blocks that are set not to stop at their end, takes the
' speed limits on their route nodes, and writes the result into each block it passes. SemaphoreSet
' then walks back through PreviousBlock and pushes aspect and speed to the end semaphore of each
' block and to facing signals on the approach track. Most property setters change nothing and skip
' UstawDirty when the new value equals the stored one. The Engine setter undoes every registration
' when a block leaves an engine and rebuilds events and a default name when it joins one.
Imports WelraTix.Timer
Imports CydaRio
Imports WelraTix.My.Resources
Imports CommBase

<Serializable()> Partial Public Class Block
    Implements System.Runtime.Serialization.ISerializable, IBindToDCCItem

    ''' <summary>
    ''' Delay timers for the start and run phases of a train in this block. While
    ''' Start_timerPoWyjechaniuZBloku_UstawRedSignal is set, SemaphoreSet leaves every signal
    ''' unchanged.
    ''' </summary>
    Private Start_timerPrzedRuszeniem As TimerWpis
    Private Start_timerPoWyjechaniuZBloku_UstawRedSignal As TimerWpis
    Private Ruch_timerPrzedZwolnieniem As TimerWpis
    Private Ruch_timerPrzedHamowaniem As TimerWpis
    Private Ruch_timerPrzedZatrzymaniem As TimerWpis
    ''' <summary>
    ''' Two feedback timers (A and B). Each has its own state number and two flags for the sensors
    ''' at the start and the end of the block.
    ''' </summary>
    Private Feedback_TimerA As TimerWpis
    Private Feedback_TimerA_Stan As Integer
    Private Feedback_TimerA_CzujnikPocz As Boolean
    Private Feedback_TimerA_CzujnikKon As Boolean
    Private Feedback_TimerB As TimerWpis
    Private Feedback_TimerB_Stan As Integer
    Private Feedback_TimerB_CzujnikPocz As Boolean
    Private Feedback_TimerB_CzujnikKon As Boolean
    Private PredkoscHamowania As Integer
    Private PredkoscHamowania28 As Integer
    Private OpoznienieHamowania As Double
    Private m_Engine As DccEngine
    Private m_Name As String
    Private m_DCCType As RodzajeDCC
    Private m_FeedbackMinTimeMs As Integer?
    Private m_SpeedAfterStart As Integer
    Private m_SpeedAfterStart_LimitType As SpeedLimitTypes
    Private m_SpeedOnPassingBy As Integer
    Private m_SpeedOnPassingBy_LimitType As SpeedLimitTypes
    Private m_SpeedBeforeStop As Integer
    Private m_SpeedAfterStart_ToLeftBottomEnd As Integer
    Private m_SpeedAfterStart_ToLeftBottomEnd_LimitType As SpeedLimitTypes
    Private m_SpeedOnPassingBy_ToLeftBottomEnd As Integer
    Private m_SpeedOnPassingBy_ToLeftBottomEnd_LimitType As SpeedLimitTypes
    Private m_SpeedBeforeStop_ToLeftBottomEnd As Integer
    Private m_TrainStartDelay_Min As Integer
    Private m_TrainStartDelay_Max As Integer
    Private m_SignalSetDelay_Min As Integer
    Private m_SignalSetDelay_Max As Integer
    Private m_SignalRedDelay_Min As Integer
    Private m_SignalRedDelay_Max As Integer
    Private m_AskUserToBindNewTrain As Boolean
    Private m_SourceName As String
    ''' <summary>
    ''' Fixed values that m_SourceName is compared against to tell manual actions from event-driven
    ''' ones.
    ''' </summary>
    Public Const SourceName_MANUAL As String = "Manual"
    Public Const SourceName_EVENT As String = "Event"
    Private m_CurrentTrain As Train
    ''' <summary>
    ''' Friend so that other types in this assembly can link blocks in the backward direction that
    ''' SemaphoreSet follows.
    ''' </summary>
    Friend m_PreviousBlock As Block
    Private m_CurrentEngineDirection As BlockEnds
    Private m_CurrentTrainHasEngineOnEnd As Boolean
    Private m_CurrentTrainRunningDirection As BlockEnds
    Private m_CurrentRoute As Route
    Private m_CurrentRouteStatus As CellBase.Reservation_Statuses
    Private m_REZ_JestRezerwacja As Boolean
    Private m_CurrentTrainTail As Route
    Private _ExclusiveToAutoRun As AutoRun
    Private m_CurrentTrainStatus As TrainStatuses
    Private m_MarkedAsBusyByUser As Boolean
    Private m_CzasPrzyjazdu As DateTime
    <System.ComponentModel.Browsable(False)> _
    Public EventList As WFEventOwner_List
    <System.ComponentModel.Browsable(False)> _
    Public Event_BeforeBlockEnter As WFEvent_List
    <System.ComponentModel.Browsable(False)> _
    Public Event_OnBlockEnter As WFEvent_List
    <System.ComponentModel.Browsable(False)> _
    Public Event_OnBlockPass As WFEvent_List
    <System.ComponentModel.Browsable(False)> _
    Public Event_AfterStopOnBlock As WFEvent_List
    <System.ComponentModel.Browsable(False)> _
    Public Event_BeforeStartOnBlock As WFEvent_List
    <System.ComponentModel.Browsable(False)> _
    Public Event_AfterStartOnBlock As WFEvent_List
    <System.ComponentModel.Browsable(False)> _
    Public Event_OnFeedbackOn As WFEvent_List
    <System.ComponentModel.Browsable(False)> _
    Public Event_OnFeedbackOff As WFEvent_List
    Private Const VERSION As Integer = 20
    Public Event Przyjechano As PrzyjechanoEventHandler
    Private InSetRoute As Boolean
    Private InSetRoute_WasDblClick As Boolean

    ''' <summary>
    ''' Default indexer, so Block(e) is the maximum speed toward end e. Calculate_MaxSpeed writes
    ''' this value for this block and for every pass-through block after it.
    ''' </summary>
    Default Public ReadOnly Property CurrentMaxSpeed(ByVal e As BlockEnds) As Integer
        Get
            Return m_CurrentMaxSpeed(e)
        End Get
    End Property

    ''' <summary>
    ''' The speed that SemaphoreSet last stored for end e after handing it to the end semaphore's
    ''' SetSignal call.
    ''' </summary>
    Public ReadOnly Property CurrentMaxSpeedFromSignal(ByVal e As BlockEnds) As Integer
        Get
            Return m_CurrentMaxSpeedFromSignal(e)
        End Get
    End Property

    Public ReadOnly Property CurrentSignalType(ByVal e As BlockEnds) As ISemaphore.UISignalTypes
        Get
            Return m_CurrentSignalType(e)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first block ahead where the train must stop, or Nothing if the walk never leaves
    ''' this block. The speed starts at 0 and is set to 1000 only when this block's first route node
    ''' leaves through the block's outer corner at end e. Each ISpeedLimit cell on the route nodes
    ''' then gets the running value to adjust. The walk moves to NextBlock while that block has
    ''' DontStopOnEnd set for its own running direction. Example: Me → B (pass-through) → C (stops).
    ''' Nodes of Me and B are read, and the loop exits on C without reading C's nodes. B and Me get
    ''' the speed, and C is returned.
    ''' </summary>
    Public Function Calculate_MaxSpeed(ByVal e As BlockEnds) As Block
        Dim ret As Integer = 0
        Dim block As Block = Me
        Dim block_next As Block
        Do
            Dim nodes As RouteNode_List = block.CurrentRouteNodes
            ' Without route nodes there is nothing to measure. If this happens on this block, the
            ' speed stays 0 and this block gets 0.
            If nodes Is Nothing OrElse nodes.Count = 0 Then Exit Do
            If block Is Me Then
                Dim route_node As RouteNode = nodes(0)
                ' If the route does not leave through the requested end, the speed stays 0 and the
                ' function returns Nothing.
                If route_node.LeaveCorner <> block.Cell_Corner(e, True) Then Exit Do
                ret = 1000
            End If
            For Each route_node As RouteNode In nodes
                If Not route_node.Cell Is Nothing AndAlso TypeOf route_node.Cell Is ISpeedLimit Then
                    CType(route_node.Cell, ISpeedLimit).GetSpeedLimit(route_node.EnterCorner, route_node.LeaveCorner, ret)
                End If
            Next
            block_next = block.NextBlock
            If block_next Is Nothing Then Exit Do
            block = block_next
        Loop While block.DontStopOnEnd(block.CurrentTrainRunningDirection)
        ' Writes the result into each block strictly between this block and the stopping block.
        ' The stopping block keeps its own value.
        Dim block_cur As Block = NextBlock
        Do
            If block_cur Is Nothing OrElse block_cur Is block Then Exit Do
            block_cur.m_CurrentMaxSpeed(e) = ret
            block_cur = block_cur.NextBlock
        Loop
        Me.m_CurrentMaxSpeed(e) = ret
        If block Is Me Then Return Nothing
        Return block
    End Function
    ''' <summary>
    ''' Sets this block's aspect for the current running direction, then recalculates the signals
    ''' backwards along the chain of blocks that lead here. Any exception is logged through the
    ''' engine and not passed on. Callers therefore cannot tell that the update stopped halfway.
    ''' </summary>
    Private Sub SemaphoreSet(ByVal NewSignal As ISemaphore.UISignalTypes)
        ' While the red-after-exit timer is running, no signal may change. The update is dropped,
        ' not queued.
        If Not Start_timerPoWyjechaniuZBloku_UstawRedSignal Is Nothing Then Exit Sub
        Dim value As Integer
        Dim blocknext As Block
        Dim signalnext As ISemaphore.UISignalTypes
        Dim vv2 As Integer
        Try
            Me.m_CurrentSignalType(CurrentTrainRunningDirection) = NewSignal
            ' blocknext is the next block where the train stops. Its aspect and speed are passed
            ' on as the "next signal" data.
            blocknext = Calculate_MaxSpeed(CurrentTrainRunningDirection)
            Dim block As Block = Me
            Dim vv As Integer
            Dim signal As ISemaphore.UISignalTypes
            Dim cell As CellBase
            Do
                vv = block.CurrentMaxSpeed(block.CurrentTrainRunningDirection)
                signal = block.CurrentSignalType(block.CurrentTrainRunningDirection)
                value = vv

                ' With no stopping block ahead, the next signal counts as Stop with speed 0.
                signalnext = ISemaphore.UISignalTypes.Signal_Stop
                vv2 = 0
                If Not blocknext Is Nothing Then
                    signalnext = blocknext.CurrentSignalType(blocknext.CurrentTrainRunningDirection)
                    vv2 = blocknext.CurrentMaxSpeed(blocknext.CurrentTrainRunningDirection)
                End If
                ' The semaphore at the block end in the running direction shows this block's own
                ' aspect and speed. The value it leaves in `value` is stored as the speed from
                ' signal.
                cell = block.CellEnd(block.CurrentTrainRunningDirection)
                If TypeOf cell Is ISemaphore Then
                    CType(cell, ISemaphore).SetSignal(signal, vv, _
                       signalnext, vv2, value, Nothing, False)
                End If
                block.m_CurrentMaxSpeedFromSignal(block.CurrentTrainRunningDirection) = value
                ' Builds a new route from the opposite end of the block outward. `1 - direction`
                ' switches between the two BlockEnds values. Signals on that approach track get
                ' the same data, with the last argument True.
                Dim rt As New Route(True, Me.Engine)
                rt.CreateToBlock(block.CellEnd(1 - block.CurrentTrainRunningDirection), block.Cell_Corner(1 - block.CurrentTrainRunningDirection, True), False, False)
                For Each rn As RouteNode In rt.Nodes
                    ' The approach scan stops at the first switch or at the first cell that
                    ' belongs to a block. Only plain track between blocks gets these extra signal
                    ' updates.
                    If TypeOf rn.Cell Is Switch OrElse Not rn.Cell.Block Is Nothing Then Exit For
                    If TypeOf rn.Cell Is ISemaphore Then
                        Dim s As ISemaphore = rn.Cell
                        ' Only semaphores that face the direction the route enters from are
                        ' updated.
                        If s.CheckSemaphoreDirection(rn.EnterCorner) Then
                            s.SetSignal(signal, vv, _
                           signalnext, vv2, value, Nothing, True)
                        End If
                    End If
                Next
                ' The swap comes after this block's signals are set. This block therefore still
                ' shows the stopping block further ahead. Earlier blocks see this block as their
                ' next signal only if the train must stop here.
                If Not block.DontStopOnEnd(block.CurrentTrainRunningDirection) Then blocknext = block
                block = block.PreviousBlock
            Loop While Not block Is Nothing
        Catch ex As Exception
            Engine.Log_Exception(ex, "Block: ")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the two end choices with localized texts, for binding in the user interface.
    ''' </summary>
    Public Shared Function BlockEnds_GetList() As List(Of BlockEnds_ListItem)
        Return New List(Of BlockEnds_ListItem) _
         (New BlockEnds_ListItem() _
           {
            New BlockEnds_ListItem With _
               {.Value = BlockEnds.RightTopEnd, .Text = Resources.Block_BlockEnds_0RightTopEnd},
            New BlockEnds_ListItem With _
               {.Value = BlockEnds.LeftBottomEnd, .Text = Resources.Block_BlockEnds_1LeftBottomEnd}
            })
    End Function

    ''' <summary>
    ''' Assigning an engine registers the block there. If an engine is already set, the block is
    ''' first detached from it. Assigning the same engine again goes through detach and attach,
    ''' which also gives the block a new default name.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property Engine() As DccEngine
        Get
            Return m_Engine
        End Get
        Set(ByVal value As DccEngine)
            If Not m_Engine Is Nothing Then
                ' A block can change engines only while it has no cells and is not used by any
                ' AutoRun. Otherwise the call throws and nothing is removed.
                If m_Cells.Count > 0 Then Throw New NotSupportedException(Resources.PlanszaBlok_SetEngine_NoEmpty)
                If m_AutoRun_Blocks.Count > 0 Then Throw New NotSupportedException(Resources.PlanszaBlok_SetEngine_UseInAutoRun)
                UstawDirty()
                ' The loop ends only when Odlacz takes the binding out of BindList. This runs
                ' while Engine still returns the old engine, so its parameters decide the cleanup.
                While BindList.Count > 0
                    Dim bnd As WiezSystemAPulpit = CType(BindList(0), WiezSystemAPulpit)
                    If Engine.Parameters.KasujNiepotrzebneElemDCC Then
                        Dim el As SystemElementBaza = bnd.ElementSystemu
                        bnd.Odlacz()
                        ' If the engine parameter asks for it, a system element with no remaining
                        ' bindings to the panel is detached from its system.
                        If el.WezListeWieziDoElementowPulpituRO.Count = 0 Then el.System = Nothing
                    Else
                        bnd.Odlacz()
                    End If
                End While
                ' Runs from the last index down, so indexes stay valid if removing a node entry
                ' also shrinks this list. Each entry must point back to this block, or an internal
                ' error is thrown.
                For i As Integer = TimeTableBlocks.Count - 1 To 0 Step -1
                    If TimeTableBlocks(i).Block IsNot Me Then Throw New ApplicationException("Internal Error: wrong self reference: Block.TimeTableBlocks(i).Block<>Block")
                    If TimeTableBlocks(i).BlockType = TimeTableBlock.BlockTypes.StartBlock Then
                        TimeTableBlocks(i).TimeTableNode.StartBlocks.Remove(TimeTableBlocks(i))
                    Else
                        TimeTableBlocks(i).TimeTableNode.EndBlocks.Remove(TimeTableBlocks(i))
                    End If
                Next
                ' Clears the train, closes and drops all event lists, and removes the block from
                ' the old engine's list. Then it clears the timers.
                Me.CurrentTrain = Nothing
                Me.EventList.Close()
                Me.EventList = Nothing
                Me.Event_BeforeStartOnBlock = Nothing
                Me.Event_AfterStartOnBlock = Nothing
                Me.Event_BeforeBlockEnter = Nothing
                Me.Event_OnBlockEnter = Nothing
                Me.Event_AfterStopOnBlock = Nothing
                Me.Event_OnBlockPass = Nothing
                Me.Event_OnFeedbackOn = Nothing
                Me.Event_OnFeedbackOff = Nothing
                m_Engine.m_Blocks.Remove(Me)
                CzyscTimery(True)
            End If
            m_Engine = value
            If Not m_Engine Is Nothing Then
                m_Engine.m_Blocks.Add(Me)
                ' Each event list is bound to the new engine and shares one owner list, EventList,
                ' which the detach path closes as a whole.
                Me.EventList = New WFEventOwner_List(Me)
                Me.Event_BeforeStartOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, Resources.PlanszaBlok_Event_BeforeStartOnBlock_Name)
                Me.Event_AfterStartOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, Resources.PlanszaBlok_Event_AfterStartOnBlock_Name)
                Me.Event_BeforeBlockEnter = New WFEvent_List(Me.m_Engine, Me.EventList, Resources.PlanszaBlok_Event_BeforeBlockEnter_Name)
                Me.Event_OnBlockEnter = New WFEvent_List(Me.m_Engine, Me.EventList, Resources.PlanszaBlok_Event_OnBlockEnter_Name)
                Me.Event_AfterStopOnBlock = New WFEvent_List(Me.m_Engine, Me.EventList, Resources.PlanszaBlok_Event_AfterStopOnBlock_Name)
                Me.Event_OnBlockPass = New WFEvent_List(Me.m_Engine, Me.EventList, Resources.PlanszaBlok_Event_OnBlockPass_Name)
                Me.Event_OnFeedbackOn = New WFEvent_List(Me.m_Engine, Me.EventList, Resources.PlanszaBlok_Event_OnFeedbackOn_Name)
                Me.Event_OnFeedbackOff = New WFEvent_List(Me.m_Engine, Me.EventList, Resources.PlanszaBlok_Event_OnFeedbackOff_Name)
                ' The default name is the base name plus one more than the highest number found
                ' after that base in this engine's blocks. Example: blocks named base+"2" and
                ' base+"7" give base+"8". Names without a numeric suffix are ignored. This block
                ' is already in the list at this point and takes part in the scan.
                Dim basenm As String = Resources.PlanszaBlok_Name_Default
                Dim basenm_maxnumber As Integer = 0
                For Each b As Block In m_Engine.m_Blocks
                    If Left(b.Name, basenm.Length) = basenm Then
                        Dim nm2 As String = Mid(b.Name, basenm.Length + 1)
                        If IsNumeric(nm2) Then
                            Dim nm3 As Integer = CInt(nm2)
                            If nm3 > basenm_maxnumber Then basenm_maxnumber = nm3
                        End If
                    End If
                Next
                Me.Name = basenm & CStr(basenm_maxnumber + 1)
            End If
            UstawDirty()
        End Set
    End Property

    ''' <summary>
    ''' Lista z powiazaniami do elementow systemow
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property BindList() As ArrayList Implements IBindToDCCItem.BindList
        Get
            ' Returns the binding list itself, not a copy. Callers change the bindings directly.
            Return m_WieziDoElementowSystemow
        End Get
    End Property
    ''' <summary>
    ''' Lista z blokami w rozkladzie
    ''' </summary>
    Public ReadOnly Property TimeTableBlocks() As Block_TimeTableBlock_List
        Get
            Return _TimeTableBlocks
        End Get
    End Property
    ''' <summary>
    ''' Blok jako klasa tej instancji pozwala na dostep do elem w Blokach
    ''' np planszaLinia.bloki.Item(x).Item(y) wtedy
    ''' planszaLinia.Block(x) mozna zastapic: planszaLinia.Block(x).Self np w Szlak
    ''' </summary>
    Public ReadOnly Property Self() As Block
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Nazwa identyfikatora bloku w ramach pulpitu na ktorym sie znajduje
    ''' </summary>
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            If m_Name <> Value Then
                m_Name = Value
                UstawDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lista z obectnosciami w poszczegolnych torach bloku
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Cells() As ArrayList
        Get
            ' Read-only wrapper, so cells can be added or removed only through m_Cells inside the
            ' class.
            Return ArrayList.ReadOnly(Me.m_Cells)
        End Get
    End Property

    ''' <summary>
    ''' Zwraca tor znajdujacy sie na poczatku lub koncu bloku (zwraca bezposrednia obecnosc na pulpicie, a nie wezel)
    ''' czyli tor 1 lub ostatni w bloku (zaleznie od kierutnku KoniecBloku )
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Function CellEnd(ByVal blockend As BlockEnds) As CellBase
        ' RightTopEnd is the first cell and LeftBottomEnd the last. In a block with one cell, both
        ' ends are the same cell. Returns Nothing when the block has no cells.
        If m_Cells.Count = 0 Then Return Nothing
        If blockend = BlockEnds.RightTopEnd Then
            Return CType(m_Cells(0), CellBase)
        Else
            Return CType(m_Cells(m_Cells.Count - 1), CellBase)
        End If
    End Function
    ''' <summary>
    ''' Zewnetrzny chooses the outer corner, where the block meets the next track, over the inner
    ''' corner. For a plain track, the outer corner is Corner1a of the first cell at RightTopEnd and
    ''' Corner1b of the last cell at LeftBottomEnd, and the inner corners are the other way round. A
    ''' turntable has only an outer corner, taken from its current position. A block with no cells
    ''' returns aaNon.
    ''' </summary>
    Public Function Cell_Corner(ByVal koniecbloku As BlockEnds, ByVal Zewnetrzny As Boolean) As Corners
        If m_Cells.Count = 0 Then
            Return Corners.aaNon
        ElseIf TypeOf m_Cells(0) Is Turntable Then
            If Zewnetrzny Then
                Return CType(m_Cells(0), Turntable).CurrentCorner(koniecbloku)
            Else
                Return Corners.aaNon
            End If
        Else
            If Zewnetrzny Then
                If koniecbloku = BlockEnds.RightTopEnd Then
                    Return CType(m_Cells(0), PlanszaTor).Corner1a
                Else
                    Return CType(m_Cells(m_Cells.Count - 1), PlanszaTor).Corner1b
                End If
            Else
                If koniecbloku = BlockEnds.RightTopEnd Then
                    Return CType(m_Cells(0), PlanszaTor).Corner1b
                Else
                    Return CType(m_Cells(m_Cells.Count - 1), PlanszaTor).Corner1a
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' True if the cell is the first or the last cell of the block, so any cell of a block with one
    ''' cell counts.
    ''' </summary>
    Public Function IsBlockEnd(ByVal el As CellBase) As Boolean
        If m_Cells.Count = 0 Then Return False
        If m_Cells(0) Is el Then Return True
        If m_Cells(m_Cells.Count - 1) Is el Then Return True
        Return False
    End Function

    ''' <summary>
    ''' `koniec` is written only when the result is True. In a block with one cell, the first test
    ''' wins and gives RightTopEnd.
    ''' </summary>
    Public Function IsBlockEnd(ByVal el As CellBase, ByRef koniec As BlockEnds) As Boolean
        If m_Cells.Count = 0 Then Return False
        If Cells(0) Is el Then
            koniec = BlockEnds.RightTopEnd
            Return True
        End If
        If Cells(Cells.Count - 1) Is el Then
            koniec = BlockEnds.LeftBottomEnd
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' For a plain track, matching the cell is not enough. The entry corner must also be that end's
    ''' outer corner. Turntables decide this themselves. Other cell types give False.
    ''' </summary>
    Public Function IsBlockEnd(ByVal el As CellBase, ByVal ZKierunku As Corners, ByRef koniec As BlockEnds) As Boolean
        If m_Cells.Count = 0 Then Return False
        If TypeOf el Is Turntable Then Return CType(el, Turntable).isBlockEnd(ZKierunku, koniec)
        If TypeOf el Is PlanszaTor Then
            If Cells(0) Is el Then
                If CType(m_Cells(0), PlanszaTor).Corner1a = ZKierunku Then
                    koniec = BlockEnds.RightTopEnd
                    Return True
                End If
            End If
            If Cells(Cells.Count - 1) Is el Then
                If CType(m_Cells(m_Cells.Count - 1), PlanszaTor).Corner1b = ZKierunku Then
                    koniec = BlockEnds.LeftBottomEnd
                    Return True
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Okresla jakiego typu systemem sterowany jest blok
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property DCCType() As RodzajeDCC
        Get
            Return m_DCCType
        End Get
        Set(ByVal Value As RodzajeDCC)
            If m_DCCType <> Value Then
                m_DCCType = Value
                UstawDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Przeklaniec miedzy polem detekcji a horyzontem stop
    ''' </summary>
    Public Property DistanceToStop(ByVal kier As BlockEnds) As Single
        Get
            Return m_DistanceToStop(kier)
        End Get
        Set(ByVal Value As Single)
            If Value < 0 Then Throw New ArgumentException(Resources.PlanszaBlok_Length_NoLessThanZero)
            If m_DistanceToStop(kier) <> Value Then
                m_DistanceToStop(kier) = Value
                UstawDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Double wrappers for one end each. Assigning a value converts it to Single through the
    ''' indexed property and applies the same check against negatives.
    ''' </summary>
    Public Property DistanceToStopTmp_RightTopEnd() As Double
        Get
            Return DistanceToStopTmp(BlockEnds.RightTopEnd)
        End Get
        Set(ByVal Value As Double)
            DistanceToStopTmp(BlockEnds.RightTopEnd) = Value
        End Set
    End Property

    Public Property DistanceToStopTmp_LeftBottomEnd() As Double
        Get
            Return DistanceToStopTmp(BlockEnds.LeftBottomEnd)
        End Get
        Set(ByVal Value As Double)
            DistanceToStopTmp(BlockEnds.LeftBottomEnd) = Value
        End Set
    End Property

    ''' <summary>
    ''' Przeklaniec miedzy polem detekcji a horyzontem stop (temporary) tymczasowy tj. obliczony podczas przejazdu po blokach przy AutoRun
    ''' </summary>
    Public Property DistanceToStopTmp(ByVal kier As BlockEnds) As Single
        Get
            Return m_DistanceToStopTmp(kier)
        End Get
        Set(ByVal Value As Single)
            If Value < 0 Then Throw New ArgumentException(Resources.PlanszaBlok_Length_NoLessThanZero)
            If m_DistanceToStopTmp(kier) <> Value Then
                m_DistanceToStopTmp(kier) = Value
                UstawDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A temporary distance above 0 takes precedence. A temporary value of 0 falls back to the
    ''' configured one. Example: temp 0 and configured 1.5 give 1.5.
    ''' </summary>
    Public Function GetDistanceToStop(ByVal kier As BlockEnds) As Single
        If Me.m_DistanceToStopTmp(kier) > 0 Then
            Return Me.m_DistanceToStopTmp(kier)
        Else
            Return Me.DistanceToStop(kier)
        End If
    End Function

    ''' <summary>
    ''' Dlugosc przeklania na ktotej pociag hamuje przed zatrzymaniem sie
    ''' </summary>
    Public Property DistanceBeforeBreaking(ByVal kier As BlockEnds) As Single
        Get
            Return m_DistanceBeforeBreaking(kier)
        End Get
        Set(ByVal Value As Single)
            If Value < 0 Then Throw New ArgumentException(Resources.PlanszaBlok_LengthBeforeBreak_NoLessZero)
            If m_DistanceBeforeBreaking(kier) <> Value Then
                m_DistanceBeforeBreaking(kier) = Value
                UstawDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Blok nie sa dodawane do szlaku w razie KoniecBloku
    ''' </summary>
    Public Property DontStopOnEnd(ByVal kier As BlockEnds) As Boolean
        Get
            Return m_DontStopOnEnd(kier)
        End Get
        Set(ByVal Value As Boolean)
            If m_DontStopOnEnd(kier) <> Value Then
                m_DontStopOnEnd(kier) = Value
                UstawDirty()
            End If
        End Set
    End Property
    Public Property DontStopOnTopRightEnd() As Boolean
        Get
            Return DontStopOnEnd(BlockEnds.RightTopEnd)
        End Get
        Set(ByVal value As Boolean)
            DontStopOnEnd(BlockEnds.RightTopEnd) = value
        End Set
    End Property

    Public Property DontStopOnBottomLeftEnd() As Boolean
        Get
            Return DontStopOnEnd(BlockEnds.LeftBottomEnd)
        End Get
        Set(ByVal Value As Boolean)
            DontStopOnEnd(BlockEnds.LeftBottomEnd) = Value
        End Set
    End Property

    Public Property FeedbackMinTimeMs() As Integer?
        Get
            Return m_FeedbackMinTimeMs
        End Get
        Set(ByVal Value As Integer?)
            ' The HasValue test is needed because comparing two Integer? values gives Nothing when
            ' either is empty, and OrElse treats that as False. Example: Nothing → 5 is stored. 5
            ' → 5 and Nothing → Nothing are skipped.
            If m_FeedbackMinTimeMs.HasValue <> Value.HasValue OrElse m_FeedbackMinTimeMs <> Value Then
                m_FeedbackMinTimeMs = Value
                UstawDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Limits a requested speed by the train's own values. ExactlySpeed returns the speed
    ''' unchanged. The other two types cap it at the maximum or normal speed, and a train value of 0
    ''' or less means no cap. Example: maximum 80 with 100 requested gives 80. Maximum 0 gives 100.
    ''' Any other limit type throws.
    ''' </summary>
    Public Shared Function SpeedLimitCheck(ByVal t As Train, ByVal speedKmH As Integer, ByVal limittype As SpeedLimitTypes) As Integer
        With t
            Select Case limittype
                Case SpeedLimitTypes.ExactlySpeed
                    Return speedKmH
                Case SpeedLimitTypes.NoMoreThenMax
                    If .Speed_MaximumKmH > 0 AndAlso speedKmH > .Speed_MaximumKmH Then
                        Return .Speed_MaximumKmH
                    Else
                        Return speedKmH
                    End If
                Case SpeedLimitTypes.NoMoreThenNormal
                    If .Speed_NormalKmH > 0 AndAlso speedKmH > .Speed_NormalKmH Then
                        Return .Speed_NormalKmH
                    Else
                        Return speedKmH
                    End If
                Case Else : Throw New ApplicationException("Unknow limit type: " & CStr(limittype))
            End Select
        End With
    End Function
    Public Property SpeedAfterStart() As Integer
        Get
            Return m_SpeedAfterStart
        End Get
        Set(ByVal Value As Integer)
            ' Negative speeds throw before anything is stored. The same rule holds for the other
            ' speed setters below.
            If Value < 0 Then Throw New ArgumentException(Resources.PlanszaBlok_StartSpeed_NoLessThanZero)
            If m_SpeedAfterStart <> Value Then
                m_SpeedAfterStart = Value
                UstawDirty()
            End If
        End Set
    End Property


    Public Property SpeedAfterStart_LimitType() As SpeedLimitTypes
        Get
            Return m_SpeedAfterStart_LimitType
        End Get
        Set(ByVal Value As SpeedLimitTypes)
            ' How the start speed is later capped, through SpeedLimitCheck, against the train's
            ' values.
            If m_SpeedAfterStart_LimitType <> Value Then
                m_SpeedAfterStart_LimitType = Value
                UstawDirty()
            End If
        End Set
    End Property
    Public Property SpeedOnPassingBy() As Integer
        Get
            Return m_SpeedOnPassingBy
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Throw New ArgumentException(Resources.PlanszaBlok_ByPassSpeed_NoLessThanZero)
            If m_SpeedOnPassingBy <> Value Then
                m_SpeedOnPassingBy = Value
                UstawDirty()
            End If
        End Set
    End Property
    Public Property SpeedOnPassingBy_LimitType() As SpeedLimitTypes
        Get
            Return m_SpeedOnPassingBy_LimitType
        End Get
        Set(ByVal Value As SpeedLimitTypes)
            If m_SpeedOnPassingBy_LimitType <> Value Then
                m_SpeedOnPassingBy_LimitType = Value
                UstawDirty()
            End If
        End Set
    End Property
    Public Property SpeedBeforeStop() As Integer
        Get
            Return m_SpeedBeforeStop
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Throw New ArgumentException(Resources.Planszablok_BeforeStopSpeed_NoLessThanZero)
            If m_SpeedBeforeStop <> Value Then
                m_SpeedBeforeStop = Value
                UstawDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Values used when the train runs toward the LeftBottomEnd. Each one is checked the same way
    ''' as its counterpart without the suffix.
    ''' </summary>
    Public Property SpeedAfterStart_ToLeftBottomEnd() As Integer
        Get
            Return m_SpeedAfterStart_ToLeftBottomEnd
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Throw New ArgumentException(Resources.PlanszaBlok_StartSpeed_NoLessThanZero)
            If m_SpeedAfterStart_ToLeftBottomEnd <> Value Then
                m_SpeedAfterStart_ToLeftBottomEnd = Value
                UstawDirty()
            End If
        End Set
    End Property

    Public Property SpeedAfterStart_ToLeftBottomEnd_LimitType() As SpeedLimitTypes
        Get
            Return m_SpeedAfterStart_ToLeftBottomEnd_LimitType
        End Get
        Set(ByVal Value As SpeedLimitTypes)
            If m_SpeedAfterStart_ToLeftBottomEnd_LimitType <> Value Then
                m_SpeedAfterStart_ToLeftBottomEnd_LimitType = Value
                UstawDirty()
            End If
        End Set
    End Property

    Public Property SpeedOnPassingBy_ToLeftBottomEnd() As Integer
        Get
            Return m_SpeedOnPassingBy_ToLeftBottomEnd
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Throw New ArgumentException(Resources.PlanszaBlok_ByPassSpeed_NoLessThanZero)
            If m_SpeedOnPassingBy_ToLeftBottomEnd <> Value Then
                m_SpeedOnPassingBy_ToLeftBottomEnd = Value
                UstawDirty()
            End If
        End Set
    End Property

    Public Property SpeedOnPassingBy_ToLeftBottomEnd_LimitType() As SpeedLimitTypes
        Get
            Return m_SpeedOnPassingBy_ToLeftBottomEnd_LimitType
        End Get
        Set(ByVal Value As SpeedLimitTypes)
            If m_SpeedOnPassingBy_ToLeftBottomEnd_LimitType <> Value Then
                m_SpeedOnPassingBy_ToLeftBottomEnd_LimitType = Value
                UstawDirty()
            End If
        End Set
    End Property

    Public Property SpeedBeforeStop_ToLeftBottomEnd() As Integer
        Get
            Return m_SpeedBeforeStop_ToLeftBottomEnd
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Throw New ArgumentException(Resources.Planszablok_BeforeStopSpeed_NoLessThanZero)
            If m_SpeedBeforeStop_ToLeftBottomEnd <> Value Then
                m_SpeedBeforeStop_ToLeftBottomEnd = Value
                UstawDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Start delay range. Each bound only has to be non-negative, and the setters do not compare
    ''' one bound with the other.
    ''' </summary>
    Public Property TrainStartDelay_Min() As Integer
        Get
            Return m_TrainStartDelay_Min
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Throw New ArgumentException(Resources.PlanszaBlock_TrainStartDelay_From_Less0)
            If m_TrainStartDelay_Min <> Value Then
                m_TrainStartDelay_Min = Value
                UstawDirty()
            End If
        End Set
    End Property

    Public Property TrainStartDelay_Max() As Integer
        Get
            Return m_TrainStartDelay_Max
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Throw New ArgumentException(Resources.PlanszaBlock_TrainStartDelay_From_Less0)
            If m_TrainStartDelay_Max <> Value Then
                m_TrainStartDelay_Max = Value
                UstawDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lower bound of the signal-setting delay. Negative values throw, and an unchanged value does
    ''' not mark the block dirty.
    ''' </summary>
    Public Property SignalSetDelay_Min() As Integer
        Get
            Return m_SignalSetDelay_Min
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Throw New ArgumentException(Resources.PlanszaBlock_SignalSetDelay_From_Less0)
            If m_SignalSetDelay_Min <> Value Then
                m_SignalSetDelay_Min = Value
                UstawDirty()
            End If
        End Set
    End Property
End Class
