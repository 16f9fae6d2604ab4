' Defines the client side of a link to a server. Init yields the DccEngine, Connect and Disconnect
' manage the link, SendToServer carries requests out, and OnMessageFromServer delivers messages
' back. Every request is a ClientToServerMessage: one class that holds an Operation plus the
' fields for every kind of request, filled by the constructor that matches the operation. IsEqual
' recognises two messages aimed at the same object under the same operation, and CopyTo moves the
' payload from one into the other, so a holder of earlier messages can update one in place.
' ServerClientCtx records whether a request came from an SRCP channel or from the remote server.
Imports System.Threading


Public Interface IRemoteClient
  Function Init() As DccEngine
  Sub Connect()
  Sub Disconnect()

  Event OnMessageFromServer(ByVal itm As ClientToServerMessage)
  Sub SendToServer(ByVal itm As ClientToServerMessage)

  ''' <summary>
  ''' Each constructor sets one of the two properties and leaves the other at its default, so a
  ''' context from the remote server has channel id 0 and a channel context has isFromRemoteServer
  ''' False.
  ''' </summary>
  Class ServerClientCtx
    Public Property SRCP_SenderChannelId() As Integer
    Public Property isFromRemoteServer() As Boolean
    Public Sub New(ByVal SRCPChannelId As Integer)
      SRCP_SenderChannelId = SRCPChannelId
    End Sub

    Public Sub New(ByVal FromRemoteServer As Boolean)
      Me.isFromRemoteServer = FromRemoteServer
    End Sub
  End Class


  ''' <summary>
  ''' Each instance carries one Operation; only the fields that belong to that operation are filled,
  ''' and the rest keep their defaults (Nothing, 0 or False), so readers must switch on Operation
  ''' before using any field.
  ''' </summary>
  Class ClientToServerMessage
    Enum Operations
      ClearAndEndQueue

      ChangePower
      ChangeSwitch
      TrainSpeed

      Block_Attach
      Block_Run
      Block_Stop
      Block_Cancel
      Block_MoveToNext
      Block_RemoveTail
      Block_Status
      Block_Route

      Semaphore
      Device
      Turntable

      AutoRun
    End Enum

    ''' <summary>
    ''' The values combine by place: TailBusy (110) equals TailFree (100) plus Busy (10).
    ''' </summary>
    Enum RouteStatuses As Integer
      Free = 0
      Busy = 10
      TailFree = 100
      TailBusy = 110
    End Enum

    '''<summary>Kopiowanie Operation oraz wszystkich danych w odpowiedniej operacji</summary>
    Public Sub New(ByVal op As Operations)
      Select Case op
        Case Operations.ClearAndEndQueue
          Me.Operation = op

        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub

    ''' <summary>Power change</summary>
    ''' <param name="status">New power status</param>
    ''' <param name="callback">optional callback</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal op As Operations, ByVal status As DccEngine.PowerStatuses, ByVal callback As WelraTix.EndOfJobCallback)
      ' Each constructor guards its operation with Select Case, so a mismatched op throws
      ' ApplicationException before any field is written.
      Select Case op
        Case Operations.ChangePower
          Me.Operation = op
          Me.callback = callback

          Me.PowerStatus = status

        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub
    ''' <summary>
    ''' Valid only for ChangeSwitch; keeps the switch, which of its sub-items is meant, and the
    ''' target state.
    ''' </summary>
    Public Sub New(ByVal op As Operations, ByVal Switch As Switch, ByVal SwitchSubNo As Integer, ByVal SwitchState As Switch.Statuses, ByVal callback As WelraTix.EndOfJobCallback)
      Select Case op
        Case Operations.ChangeSwitch
          Me.Operation = op
          Me.Switch = Switch
          Me.SwitchSubNo = SwitchSubNo
          Me.SwitchState = SwitchState
          Me.callback = callback

        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub
    ''' <summary>
    ''' Valid only for TrainSpeed; keeps the train and its requested speed and direction change.
    ''' </summary>
    Public Sub New(ByVal op As Operations, ByVal Train As Train, ByVal ChangeSpeedInfo As Train.ChangeSpeedAndDirInfo, ByVal SpeedStepsType As Train.SpeedStepsTypes, ByVal callback As WelraTix.EndOfJobCallback)
      Select Case op
        Case Operations.TrainSpeed
          Me.Operation = op
          Me.callback = callback

          Me.Train = Train
          Me.TrainChangeInfo = ChangeSpeedInfo
          Me.SpeedMax = Train.SpeedStepsType

        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub


    ''' <summary>
    ''' Covers the block operations that need nothing but the block. Block_Attach is also accepted
    ''' by the next overload, which adds a train.
    ''' </summary>
    Public Sub New(ByVal op As Operations, ByVal Block As Block)
      Select Case op
        Case Operations.Block_Attach, Operations.Block_Stop, Operations.Block_Cancel, Operations.Block_MoveToNext, Operations.Block_RemoveTail
          Me.Operation = op
          Me.Block = Block
        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub

    ''' <summary>
    ''' Block_Attach with a train, the block end it faces and the TrainOnEnd flag; these are the
    ''' fields CopyTo moves for this operation.
    ''' </summary>
    Public Sub New(ByVal op As Operations, ByVal Block As Block, ByVal Train As Train, ByVal TrainDir As Block.BlockEnds, trainOnEnd As Boolean)
      Select Case op
        Case Operations.Block_Attach
          Me.Operation = op
          Me.Block = Block
          Me.Train = Train
          Me.TrainDirection = TrainDir
          Me.TrainOnEnd = trainOnEnd
        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub

    ''' <summary>
    ''' Valid only for Block_Run; TrainDirection here is the end the train runs towards, used
    ''' together with the start mode.
    ''' </summary>
    Public Sub New(ByVal op As Operations, ByVal block As Block, ByVal dir As Block.BlockEnds, ByVal mode As Block.STARTInfo_Modes)
      Select Case op
        Case Operations.Block_Run
          Me.Operation = op
          Me.Block = block
          Me.TrainDirection = dir
          Me.StartMode = mode
        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub

    ''' <summary>
    ''' Block_Status reuses TrainDirection to carry the train's current running direction.
    ''' </summary>
    Public Sub New(ByVal op As Operations, ByVal block As Block, ByVal BlockStatus As Block.TrainStatuses, ByVal CurrentTrainRunningDirection As Block.BlockEnds)
      Select Case op
        Case Operations.Block_Status
          Me.Operation = op
          Me.Block = block
          Me.BlockStatus = BlockStatus
          Me.TrainDirection = CurrentTrainRunningDirection

        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub


    ''' <summary>
    ''' Valid only for Block_Route; pairs the block with a route and its RouteStatuses value.
    ''' </summary>
    Public Sub New(ByVal op As Operations, ByVal block As Block, ByVal Route As Route, ByVal RouteStatus As RouteStatuses)
      Select Case op
        Case Operations.Block_Route
          Me.Operation = op
          Me.Block = block
          Me.Route = Route
          Me.RouteStatus = RouteStatus

        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub

    ''' <summary>
    ''' Valid only for Semaphore; SignalNo selects the signal to show.
    ''' </summary>
    Public Sub New(ByVal op As Operations, ByVal sem As ISemaphore, ByVal SignalNo As Integer, ByVal callback As WelraTix.EndOfJobCallback)
      Select Case op
        Case Operations.Semaphore
          Me.Operation = op
          Me.callback = callback

          Me.semaphore = sem
          Me.SemaphoreSignalNo = SignalNo
        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub

    ''' <summary>
    ''' Valid only for Device; DeviceOnOff is the state to switch the device to.
    ''' </summary>
    Public Sub New(ByVal op As Operations, ByVal dev As Device, ByVal DeviceOnOff As Device.Statuses, ByVal callback As WelraTix.EndOfJobCallback)
      Select Case op
        Case Operations.Device
          Me.Operation = op
          Me.callback = callback

          Me.Device = dev
          Me.DeviceOnOff = DeviceOnOff
        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub


    ''' <summary>
    ''' Valid only for Turntable; keeps both the current and the requested position.
    ''' </summary>
    Public Sub New(ByVal op As Operations, ByVal tt As Turntable, ByVal CurrPos As Integer, ByVal ReqPos As Integer, ByVal callback As WelraTix.EndOfJobCallback)
      Select Case op
        Case Operations.Turntable
          Me.Operation = op
          Me.callback = callback

          Me.Turntable = tt
          Me.TurntablePosition = CurrPos
          Me.TurntableReqPos = ReqPos
        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub


    ''' <summary>
    ''' Valid only for AutoRun; Run and the block are stored alongside the AutoRun object.
    ''' </summary>
    Public Sub New(ByVal op As Operations, ByVal ar As AutoRun, ByVal Run As Boolean, block As Block, ByVal callback As WelraTix.EndOfJobCallback)
      Select Case op
        Case Operations.AutoRun
          Me.Operation = op
          Me.callback = callback

          Me.Autorun = ar
          Me.AutorunRun = Run
          Me.Block = block
        Case Else
          Throw New ApplicationException("Wrong operation!")
      End Select
    End Sub


    ''' <summary>
    ''' Two messages match only when they share an Operation and refer to the same target object by
    ''' reference (Is), not by value. Example: two TrainSpeed messages for one Train match even when
    ''' their speeds differ. ClearAndEndQueue, ChangePower, ChangeSwitch and Block_Route fall to
    ''' Case Else and never match, not even with themselves.
    ''' </summary>
    Public Function IsEqual(ByVal itm As ClientToServerMessage) As Boolean
      If Me.Operation <> itm.Operation Then Return False

      Select Case Me.Operation
        Case Operations.Block_Attach : Return Me.Block Is itm.Block
        Case Operations.TrainSpeed : Return Me.Train Is itm.Train
        Case Operations.Block_Run, Operations.Block_Stop, Operations.Block_Cancel, Operations.Block_MoveToNext, Operations.Block_RemoveTail, Operations.Block_Status : Return Me.Block Is itm.Block
        Case Operations.Semaphore : Return Me.semaphore Is itm.semaphore
        Case Operations.Device : Return Me.Device Is itm.Device
        Case Operations.Turntable : Return Me.Turntable Is itm.Turntable
        Case Operations.AutoRun : Return Me.Autorun Is itm.Autorun
        Case Else
          Return False
      End Select
    End Function

    ''' <summary>
    ''' Copies this message's payload into itm, which must have the same Operation or
    ''' ApplicationException is thrown. The target object and the callback are not copied.
    ''' Operations without a case here copy nothing.
    ''' </summary>
    Public Sub CopyTo(ByVal itm As ClientToServerMessage)
      If Me.Operation <> itm.Operation Then Throw New ApplicationException("internal error: CopyTo: different Operation!")
      Select Case Me.Operation
        Case Operations.Block_Attach
          itm.Train = Me.Train
          itm.TrainDirection = Me.TrainDirection
          itm.TrainOnEnd = Me.TrainOnEnd
        ' These five share one case, so StartMode and TrainDirection are copied for all of them
        ' even though only Block_Run's constructor sets both; the others carry defaults.
        Case Operations.Block_Run, Operations.Block_Stop, Operations.Block_Cancel, Operations.Block_MoveToNext, Operations.Block_RemoveTail
          itm.TrainDirection = Me.TrainDirection
          itm.StartMode = Me.StartMode

        Case Operations.Block_Status
          itm.BlockStatus = Me.BlockStatus
          itm.TrainDirection = Me.TrainDirection

        Case Operations.Semaphore
          itm.SemaphoreSignalNo = Me.SemaphoreSignalNo

        Case Operations.Device
          itm.DeviceOnOff = Me.DeviceOnOff

        Case Operations.Turntable
          itm.TurntablePosition = Me.TurntablePosition
          itm.TurntableReqPos = Me.TurntableReqPos

        Case Operations.AutoRun
          itm.AutorunRun = Me.AutorunRun
      End Select
    End Sub


    ''' <summary>
    ''' No constructor assigns it, so it is Nothing unless set from outside.
    ''' </summary>
    Public WaitForEnd_Signal As AutoResetEvent
    Public Operation As Operations
    ''' <summary>
    ''' Set only by constructors that take a callback; Nothing for ClearAndEndQueue and the block
    ''' operations.
    ''' </summary>
    Public callback As WelraTix.EndOfJobCallback

    Public PowerStatus As DccEngine.PowerStatuses

    Public Switch As Switch
    Public SwitchSubNo As Integer
    Public SwitchState As Switch.Statuses

    Public Block As Block
    ''' <summary>
    ''' Shared by Block_Attach (train direction), Block_Run (run direction) and Block_Status
    ''' (current running direction).
    ''' </summary>
    Public TrainDirection As Block.BlockEnds
    Public TrainOnEnd As Boolean
    Public StartMode As Block.STARTInfo_Modes
    Public BlockStatus As Block.TrainStatuses
    Public Route As Route
    Public RouteStatus As RouteStatuses

    Public Train As Train
    Public TrainChangeInfo As Train.ChangeSpeedAndDirInfo
    Public SpeedMax As Train.SpeedStepsTypes

    Public semaphore As ISemaphore
    Public SemaphoreSignalNo As Integer

    Public Device As Device
    Public DeviceOnOff As Device.Statuses

    Public Turntable As Turntable
    Public TurntablePosition As Integer
    Public TurntableReqPos As Integer

    Public Autorun As AutoRun
    Public AutorunRun As Boolean
  End Class
End Interface
