Imports System.Text

Partial Public Class DccEngine
    ''' <summary>
    ''' Event argument for Routes_Hightlighted_AfterChanged. PrevRoute is the route highlighted
    ''' before the change and is Nothing when none was; the new route is read from
    ''' Routes_Highlighted.
    ''' </summary>
    Public Class Routes_Hightlighted_AfterChanged_EventArg
        Inherits EventArgs
        Public PrevRoute As Route
    End Class

    Public Event SRCPSever_SendToInfosEvent(ByVal msg As IRemoteClient.ClientToServerMessage, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
    ''' <summary>
    ''' Only raises SRCPSever_SendToInfosEvent. AfterPowerStatusChanged uses it to announce power
    ''' changes together with the context that caused them.
    ''' </summary>
    Protected Friend Sub SRCPSever_SendToInfos(ByVal msg As IRemoteClient.ClientToServerMessage, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        RaiseEvent SRCPSever_SendToInfosEvent(msg, ServerCtx)
    End Sub


#Region "SRCP server and client"
    ''' <summary>
    ''' Created on the first read of SRCPServer, with this engine as its owner, and reused
    ''' afterwards.
    ''' </summary>
    Private m_SRCPServer As SRCPServer
    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property SRCPServer() As SRCPServer
        Get
            If m_SRCPServer Is Nothing Then m_SRCPServer = New SRCPServer(Me)
            Return m_SRCPServer
        End Get
    End Property

    ''' <summary>
    ''' Convert RemoteMessage (from Client) to the SRCP buffor string (row)
    ''' </summary>
    ''' <param name="RemoteMessage"></param>
    ''' <param name="NrPodsystemu"></param>
    ''' <param name="result"></param>
    ''' <param name="VelvatorExtVersion">Version of velvatorExtension</param>
    ''' <returns>True if the message was converted</returns>
    ''' <remarks>Result doesn't contain "SYS ...", only the result starting from SET.</remarks>
    Friend Function SRCP_ClientToServerMessage2Set(ByRef RemoteMessage As IRemoteClient.ClientToServerMessage, ByVal NrPodsystemu As Integer, ByRef result As String, ByVal VelvatorExtVersion As Integer) As Boolean
        ' Holds the success flag as text, converted back with CBool at the end. It stays False for
        ' operations that have no case below, such as Block_Status and Block_Route, so the
        ' function then returns False and leaves result unchanged.
        Dim retIsOk As String = CStr(False)
        Dim sb As New Text.StringBuilder
        Select Case RemoteMessage.Operation
            ' Layout is SET bus MAP sheet CELL x y SW subswitch state, the order
            ' SRCP_ConvertString2ClientToServerMessage reads back. Example: subsystem 1, a switch
            ' on the first sheet at (5, 7), sub-switch 0 and state value 1 give "SET 1 MAP 0 CELL
            ' 5 7 SW 0 1".
            Case IRemoteClient.ClientToServerMessage.Operations.ChangeSwitch
                sb.Append("SET ")
                sb.Append(NrPodsystemu.ToString)
                sb.Append(" MAP ")
                sb.Append(Me.Sheets_IndexOf(RemoteMessage.Switch.Sheet).ToString)
                sb.Append(" CELL ")
                sb.Append(RemoteMessage.Switch.X.ToString)
                sb.Append(" ")
                sb.Append(RemoteMessage.Switch.Y.ToString)
                sb.Append(" SW ")
                sb.Append(RemoteMessage.SwitchSubNo.ToString)
                sb.Append(" ")
                sb.Append(CInt(RemoteMessage.SwitchState).ToString)
                retIsOk = CStr(True)
            ' The semaphore is cast to CellBase only to read its sheet and position. The trailing
            ' number is the requested signal, which the decoder parses as an integer at
            ' OperationPos+6.
            Case IRemoteClient.ClientToServerMessage.Operations.Semaphore
                With CType(RemoteMessage.semaphore, CellBase)
                    sb.Append("SET ")
                    sb.Append(NrPodsystemu.ToString)
                    sb.Append(" MAP ")
                    sb.Append(Me.Sheets_IndexOf(.Sheet).ToString)
                    sb.Append(" CELL ")
                    sb.Append(.X.ToString)
                    sb.Append(" ")
                    sb.Append(.Y.ToString)
                    sb.Append(" SMPH ")
                    sb.Append(RemoteMessage.SemaphoreSignalNo.ToString)
                    retIsOk = CStr(True)

                End With
            ' The on/off state is sent as its integer value. The decoder maps "0" to StatusOff and
            ' every other token to StatusOn.
            Case IRemoteClient.ClientToServerMessage.Operations.Device
                sb.Append("SET ")
                sb.Append(NrPodsystemu.ToString)
                sb.Append(" MAP ")
                sb.Append(Me.Sheets_IndexOf(RemoteMessage.Device.Sheet).ToString)
                sb.Append(" CELL ")
                sb.Append(RemoteMessage.Device.X.ToString)
                sb.Append(" ")
                sb.Append(RemoteMessage.Device.Y.ToString)
                sb.Append(" DEV ")
                sb.Append(CInt(RemoteMessage.DeviceOnOff))
                retIsOk = CStr(True)

            ' Only the requested position is sent. The decoder therefore takes its single-argument
            ' TT form and passes -1 as the current position.
            Case IRemoteClient.ClientToServerMessage.Operations.Turntable
                sb.Append("SET ")
                sb.Append(NrPodsystemu.ToString)
                sb.Append(" MAP ")
                sb.Append(Me.Sheets_IndexOf(RemoteMessage.Turntable.Sheet).ToString)
                sb.Append(" CELL ")
                sb.Append(RemoteMessage.Turntable.X.ToString)
                sb.Append(" ")
                sb.Append(RemoteMessage.Turntable.Y.ToString)
                sb.Append(" TT ")
                sb.Append(RemoteMessage.TurntableReqPos.ToString)
                retIsOk = CStr(True)

            ' Layout is SET bus GL address[,name] direction speed maxsteps F0..F28. Spaces in a
            ' name are replaced by the character with code 31 so the name stays one
            ' space-separated token. SRCP_DecodeTrain restores the spaces and then looks the train
            ' up by name, not by address.
            Case IRemoteClient.ClientToServerMessage.Operations.TrainSpeed
                sb.Append("SET ")
                sb.Append(NrPodsystemu.ToString)
                sb.Append(" GL ")
                sb.Append(RemoteMessage.Train.Address.ToString)
                If Not String.IsNullOrEmpty(RemoteMessage.Train.Name) Then
                    sb.Append(","c)
                    sb.Append(RemoteMessage.Train.Name.Replace(" "c, ChrW(31S)))
                End If
                ' The direction token is 2 for emergency stop, 1 for forward and 0 for backward.
                ' When the message leaves direction unchanged but explicitly clears emergency
                ' stop, the train's current DriveForward is sent so the token carries a real
                ' direction. Otherwise "=" matches none of the decoder's cases, so neither
                ' direction nor emergency stop is set.
                If RemoteMessage.TrainChangeInfo.EmergencyStop = Train.ChangeSpeedAndDirInfo.EmergencyStopTypes.StopOn Then
                    sb.Append(" 2 ")
                Else
                    Select Case RemoteMessage.TrainChangeInfo.Direction
                        Case Train.ChangeSpeedAndDirInfo.DirectionTypes.Forward
                            sb.Append(" 1 ")
                        Case Train.ChangeSpeedAndDirInfo.DirectionTypes.Backward
                            sb.Append(" 0 ")
                        Case Else
                            If RemoteMessage.TrainChangeInfo.EmergencyStop = Train.ChangeSpeedAndDirInfo.EmergencyStopTypes.StopOff Then
                                If RemoteMessage.Train.DriveForward Then
                                    sb.Append(" 1 ")
                                Else
                                    sb.Append(" 0 ")
                                End If
                            Else
                                sb.Append(" = ")
                            End If
                    End Select
                End If
                ' The speed is sent as a step value only when the message sets steps; otherwise it
                ' is "=". The maximum that follows is Kroki2PredkoscMax of the message's SpeedMax.
                ' The decoder uses it as V2 to rescale the speed to the receiving train's own step
                ' count.
                If RemoteMessage.TrainChangeInfo.SpeedChangeType = Train.ChangeSpeedAndDirInfo.SpeedChangeTypes.SetSteps Then
                    sb.Append(RemoteMessage.TrainChangeInfo.SpeedValue)
                Else
                    sb.Append("=")
                End If
                sb.Append(" ")
                sb.Append(Train.Kroki2PredkoscMax(RemoteMessage.SpeedMax))
                ' Always emits 29 function tokens, F0 to F28. An unchanged function is sent as "="
                ' only to peers with VelvatorExtVersion 2 or higher. Older peers get "0", which
                ' this file's decoder reads as SwitchOff.
                For k As Integer = 0 To 28
                    Select Case RemoteMessage.TrainChangeInfo.Functions(k)
                        Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOff
                            sb.Append(" 0")
                        Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOn
                            sb.Append(" 1")
                        Case Else
                            If VelvatorExtVersion >= 2 Then
                                sb.Append(" =")
                            Else
                                sb.Append(" 0")
                            End If
                    End Select
                Next
                retIsOk = CStr(True)
            ' Status_0Normalny is sent as ON. An emergency stop is sent as STOP to peers with
            ' VelvatorExtVersion 2 or higher and as OFF otherwise. Power off, service mode and
            ' Status_9Rozlaczony all become OFF. The decoder maps OFF to Status_2PowerOff, so an
            ' emergency stop sent as OFF comes back as power off.
            Case IRemoteClient.ClientToServerMessage.Operations.ChangePower
                sb.Append("SET ")
                sb.Append(NrPodsystemu.ToString)
                sb.Append(" POWER ")
                Select Case RemoteMessage.PowerStatus
                    Case PowerStatuses.Status_0Normalny
                        sb.Append("ON")
                    Case PowerStatuses.Status_1EmergencyStop
                        If VelvatorExtVersion >= 2 Then
                            sb.Append("STOP")
                        Else
                            sb.Append("OFF")
                        End If
                    Case Else
                        sb.Append("OFF")
                End Select
                retIsOk = CStr(True)
            ' Layout is SET bus BLOCK number ATTACH address[,name] end onEnd, or DETACH when the
            ' message has no train. The block number is its Blocks index, -1 if absent. The end
            ' token is 0 for RightTopEnd and 1 otherwise. Example: block 4 with train 3 at
            ' LeftBottomEnd, engine not on the end, gives "SET 1 BLOCK 4 ATTACH 3 1 0".
            Case IRemoteClient.ClientToServerMessage.Operations.Block_Attach
                With RemoteMessage
                    sb.Append("SET ")
                    sb.Append(NrPodsystemu.ToString)
                    sb.Append(" BLOCK ")
                    sb.Append(Me.Blocks.IndexOf(.Block))
                    If .Train Is Nothing Then
                        sb.Append(" DETACH")
                    Else
                        sb.Append(" ATTACH ")
                        sb.Append(.Train.Address)
                        If Not String.IsNullOrEmpty(RemoteMessage.Train.Name) Then
                            sb.Append(","c)
                            sb.Append(RemoteMessage.Train.Name.Replace(" "c, ChrW(31S)))
                        End If
                        sb.Append(" ")
                        sb.Append(IIf(RemoteMessage.TrainDirection = Block.BlockEnds.RightTopEnd, 0, 1))
                        sb.Append(" ")
                        sb.Append(IIf(.TrainOnEnd, 1, 0))
                    End If
                End With
                retIsOk = CStr(True)
            ' Start modes are numbered 0 to 3 in the order StartTrain, shunting, substitute,
            ' DontStartTrain, matching the decoder's RUN table. An unknown mode throws instead of
            ' returning False. The direction token is 1 only for LeftBottomEnd. Example: block 2
            ' starting normally towards LeftBottomEnd gives "SET 1 BLOCK 2 RUN 0 1".
            Case IRemoteClient.ClientToServerMessage.Operations.Block_Run
                sb.Append("SET ")
                sb.Append(NrPodsystemu.ToString)
                sb.Append(" BLOCK ")
                sb.Append(Me.Blocks.IndexOf(RemoteMessage.Block).ToString)
                sb.Append(" RUN ")
                Select Case RemoteMessage.StartMode
                    Case Block.STARTInfo_Modes.StartTrain
                        sb.Append("0 ")
                    Case Block.STARTInfo_Modes.StartTrain_Shunting
                        sb.Append("1 ")
                    Case Block.STARTInfo_Modes.StartTrain_Substitute
                        sb.Append("2 ")
                    Case Block.STARTInfo_Modes.DontStartTrain
                        sb.Append("3 ")
                    Case Else
                        Throw New ApplicationException("internal error: Unsupported start mode: " & CInt(RemoteMessage.StartMode))
                End Select
                Select Case RemoteMessage.TrainDirection
                    Case Block.BlockEnds.LeftBottomEnd
                        sb.Append("1")
                    Case Else
                        sb.Append("0")
                End Select
                retIsOk = CStr(True)
            ' STOP, CANCEL, MoveToNext and RemoveTail carry nothing beyond the block number. The
            ' decoder compares these keywords exactly as written here, so their spelling is part
            ' of the format.
            Case IRemoteClient.ClientToServerMessage.Operations.Block_Stop
                sb.Append("SET ")
                sb.Append(NrPodsystemu.ToString)
                sb.Append(" BLOCK ")
                sb.Append(Me.Blocks.IndexOf(RemoteMessage.Block).ToString)
                sb.Append(" STOP")
                retIsOk = CStr(True)
            Case IRemoteClient.ClientToServerMessage.Operations.Block_Cancel
                sb.Append("SET ")
                sb.Append(NrPodsystemu.ToString)
                sb.Append(" BLOCK ")
                sb.Append(Me.Blocks.IndexOf(RemoteMessage.Block).ToString)
                sb.Append(" CANCEL")
                retIsOk = CStr(True)
            Case IRemoteClient.ClientToServerMessage.Operations.Block_MoveToNext
                sb.Append("SET ")
                sb.Append(NrPodsystemu.ToString)
                sb.Append(" BLOCK ")
                sb.Append(Me.Blocks.IndexOf(RemoteMessage.Block).ToString)
                sb.Append(" MoveToNext")
                retIsOk = CStr(True)
            Case IRemoteClient.ClientToServerMessage.Operations.Block_RemoveTail
                sb.Append("SET ")
                sb.Append(NrPodsystemu.ToString)
                sb.Append(" BLOCK ")
                sb.Append(Me.Blocks.IndexOf(RemoteMessage.Block).ToString)
                sb.Append(" RemoveTail")
                retIsOk = CStr(True)
            ' Layout is SET bus AUTORUN number START|STOP [block]. The block number is appended
            ' only when the message names a block, and the decoder treats it as optional in the
            ' same position.
            Case IRemoteClient.ClientToServerMessage.Operations.AutoRun
                sb.Append("SET ")
                sb.Append(NrPodsystemu.ToString)
                sb.Append(" AUTORUN ")
                sb.Append(Me.AutoRuns.IndexOf(RemoteMessage.Autorun).ToString)
                If RemoteMessage.AutorunRun Then
                    sb.Append(" START")
                Else
                    sb.Append(" STOP")
                End If
                If RemoteMessage.Block IsNot Nothing Then
                    sb.Append(" ")
                    sb.Append(Me.Blocks.IndexOf(RemoteMessage.Block).ToString)
                End If
                retIsOk = CStr(True)
        End Select
        ' result is assigned only on success, so on False the caller's variable keeps whatever it
        ' held before.
        If CBool(retIsOk) Then result = sb.ToString()
        Return CBool(retIsOk)
    End Function

    ''' <summary>
    ''' Convert SRCP_row (command form the SERVER) to the internal EngineMessage
    ''' </summary>
    ''' <param name="s">SRCP_row</param>
    ''' <param name="OperationPos"></param>
    ''' <param name="ret">Output EngineMessage</param>
    ''' <returns>If success</returns>
    Friend Function SRCP_ConvertString2ClientToServerMessage(ByVal s() As String, ByVal OperationPos As Integer, ByRef ret As IRemoteClient.ClientToServerMessage) As Boolean
        ' s holds the already split tokens and OperationPos indexes the keyword. Token counts are
        ' checked per command, and a line that is too short returns False. A bad map, block or
        ' train number, a wrong cell type or a non-numeric token throws from the decode helpers or
        ' the conversions instead.
        Select Case s(OperationPos)
            Case "MAP"
                ' Decodes MAP sheet CELL x y with the type check on, so the cell is known to match
                ' the type keyword at OperationPos+5 before the casts below.
                Dim cell As CellBase = SRCP_DecodeCell(s, OperationPos, True)
                Select Case s(OperationPos + 5)
                    Case "SW"
                        ' Needs the sub-switch number at +6 and the state at +7. The state integer
                        ' is cast straight to Switch.Statuses.
                        If s.GetUpperBound(0) < OperationPos + 7 Then Return False
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.ChangeSwitch, _
                            CType(cell, Switch), _
                            CInt(s(OperationPos + 6)), _
                            CType(CInt(s(OperationPos + 7)), Switch.Statuses), _
                            Nothing)
                        Return True
                    Case "SMPH"
                        If s.GetUpperBound(0) < OperationPos + 6 Then Return False
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.Semaphore, _
                            CType(cell, ISemaphore), _
                            Integer.Parse(s(OperationPos + 6)), _
                            Nothing)
                        Return True
                    Case "DEV"
                        If s.GetUpperBound(0) < OperationPos + 6 Then Return False
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.Device, _
                            CType(cell, Device), _
                            CType(CInt(IIf(s(OperationPos + 6) = "0", Device.Statuses.StatusOff, Device.Statuses.StatusOn)), Device.Statuses), _
                            Nothing)
                        Return True
                    Case "TT"
                        ' Exactly one argument means only the requested position was sent, as the
                        ' SET encoder does, and -1 is passed as the current position. With two or
                        ' more arguments, +6 is the requested position and +7 the current one, the
                        ' order SRCP_MAP_TT_100Info writes them. Example: "MAP 0 CELL 2 3 TT 4 1"
                        ' requests track 4 while the turntable is at 1.
                        If s.GetUpperBound(0) = OperationPos + 6 Then
                            ret = New IRemoteClient.ClientToServerMessage( _
                                IRemoteClient.ClientToServerMessage.Operations.Turntable, _
                                CType(cell, Turntable), _
                                -1, _
                                Integer.Parse(s(OperationPos + 6)), _
                                Nothing)
                            Return True
                        End If
                        If s.GetUpperBound(0) < OperationPos + 7 Then Return False
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.Turntable, _
                            CType(cell, Turntable), _
                            Integer.Parse(s(OperationPos + 7)), _
                            Integer.Parse(s(OperationPos + 6)), _
                            Nothing)
                        Return True
                End Select
            Case "BLOCK"
                ' SRCP_DecodeBlock checks the BLOCK keyword and the number at +1 and requires a
                ' token at +2, so the sub-command can be read without another length check.
                Dim Block As Block = SRCP_DecodeBlock(s, OperationPos)
                Select Case s(OperationPos + 2)
                    ' Needs the train at +3, the end at +4 and the engine-on-end flag at +5. End
                    ' "1" is LeftBottomEnd and anything else RightTopEnd, and only "1" sets
                    ' engine-on-end, mirroring SRCP_MAP_BLOCK_ATTACH_100Info.
                    Case "ATTACH"
                        If s.GetUpperBound(0) < OperationPos + 5 Then Return False
                        Dim train As Train = SRCP_DecodeTrain(s(OperationPos + 3))
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.Block_Attach, _
                            Block, _
                            train, _
                            CType(IIf(s(OperationPos + 4) = "1", Block.BlockEnds.LeftBottomEnd, Block.BlockEnds.RightTopEnd), Block.BlockEnds), _
                            CBool(IIf(s(OperationPos + 5) = "1", True, False)))
                        Return True
                    ' Built without a train. SRCP_Execute treats that as a detach, and
                    ' SRCP_ClientToServerMessage2Set writes it back as DETACH.
                    Case "DETACH"
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.Block_Attach, _
                            Block)
                        Return True
                    ' Mode and end tokens are checked strictly: any value outside the listed ones
                    ' returns False rather than falling back to a default.
                    Case "RUN"
                        If s.GetUpperBound(0) < OperationPos + 4 Then Return False
                        Dim stm As Block.STARTInfo_Modes
                        Select Case s(OperationPos + 3)
                            Case "0"         '  bStart_TrainStartsNormaly
                                stm = Block.STARTInfo_Modes.StartTrain
                            Case "1"        '  bStart_TrainIsInShuntingPhase
                                stm = Block.STARTInfo_Modes.StartTrain_Shunting
                            Case "2"         '  bStart_SubstituteOn
                                stm = Block.STARTInfo_Modes.StartTrain_Substitute
                            Case "3"        '  bDontStartTrain
                                stm = Block.STARTInfo_Modes.DontStartTrain
                            Case Else
                                Return False
                        End Select

                        Dim dir As Block.BlockEnds
                        Select Case s(OperationPos + 4)
                            Case "0"        '  bRightTopEnd
                                dir = Block.BlockEnds.RightTopEnd
                            Case "1"         '  bLeftBottomEnd
                                dir = Block.BlockEnds.LeftBottomEnd
                            Case Else
                                Return False
                        End Select
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.Block_Run, _
                            Block, dir, stm)
                        Return True
                    Case "STOP"
                        ret = New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Stop, Block)
                        Return True
                    Case "CANCEL"
                        ret = New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_Cancel, Block)
                        Return True
                    Case "MoveToNext"
                        ret = New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_MoveToNext, Block)
                        Return True
                    Case "RemoveTail"
                        ret = New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Block_RemoveTail, Block)
                        Return True
                    ' Status tokens 0, 1, 2 and 100 map to the block train statuses.
                    ' SRCP_BLOCK_STATUS_100Info also sends BeforeSlowDown and Breaking as 1, so
                    ' those arrive here as Running.
                    Case "STATUS"
                        If s.GetUpperBound(0) < OperationPos + 4 Then Return False
                        Dim b0 As Block.TrainStatuses
                        Select Case s(OperationPos + 3)
                            Case "0"         '  Doesn't go (intentional stop)
                                b0 = Block.TrainStatuses.StopOrMissing
                            Case "1"        '  goes
                                b0 = Block.TrainStatuses.Running
                            Case "2"         '  Shunting
                                b0 = Block.TrainStatuses.Shunting
                            Case "100"     '  Error
                                b0 = Block.TrainStatuses.IsError
                            Case Else
                                Return False
                        End Select

                        Dim dir As Block.BlockEnds
                        Select Case s(OperationPos + 4)
                            Case "0"        '  bRightTopEnd
                                dir = Block.BlockEnds.RightTopEnd
                            Case "1"         '  bLeftBottomEnd
                                dir = Block.BlockEnds.LeftBottomEnd
                            Case Else
                                Return False
                        End Select
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.Block_Status, Block, b0, dir)
                        Return True
                    ' The four route codes map to Free, Busy, TailFree and TailBusy. The route at
                    ' +4 is the pipe-separated node list parsed by SRCP_DecodeRoute. STATUS and
                    ' ROUTE are decoded here and written by the INFO encoders, but
                    ' SRCP_ClientToServerMessage2Set has no case for them.
                    Case "ROUTE"
                        If s.GetUpperBound(0) < OperationPos + 4 Then Return False
                        Dim r0 As IRemoteClient.ClientToServerMessage.RouteStatuses
                        Select Case s(OperationPos + 3)
                            Case "0"  '  SRCP_BLOCK_ROUTE_FREE       = 0
                                r0 = IRemoteClient.ClientToServerMessage.RouteStatuses.Free
                            Case "10"  '  SRCP_BLOCK_ROUTE_BUSY       = 10
                                r0 = IRemoteClient.ClientToServerMessage.RouteStatuses.Busy
                            Case "100"      '  SRCP_BLOCK_ROUTE_TAILFREE  = 100
                                r0 = IRemoteClient.ClientToServerMessage.RouteStatuses.TailFree
                            Case "110"      '  SRCP_BLOCK_ROUTE_TAILBUSY  = 110
                                r0 = IRemoteClient.ClientToServerMessage.RouteStatuses.TailBusy
                            Case Else
                                Return False
                        End Select
                        Dim w As Route = SRCP_DecodeRoute(s(OperationPos + 4))
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.Block_Route, _
                            Block, w, r0)
                        Return True
                End Select

            Case "GL"
                ' Needs at least one function token at +5. Direction "0" or "1" also clears
                ' emergency stop and "2" sets it. Any other token, such as "=", leaves both at
                ' their defaults in the new info.
                If s.GetUpperBound(0) < OperationPos + 5 Then Return False
                Dim Train As Train = SRCP_DecodeTrain(s(OperationPos + 1))
                Dim info As New Train.ChangeSpeedAndDirInfo
                Select Case s(OperationPos + 2)
                    Case "0"
                        info.Direction = Train.ChangeSpeedAndDirInfo.DirectionTypes.Backward
                        info.EmergencyStop = Train.ChangeSpeedAndDirInfo.EmergencyStopTypes.StopOff
                    Case "1"
                        info.Direction = Train.ChangeSpeedAndDirInfo.DirectionTypes.Forward
                        info.EmergencyStop = Train.ChangeSpeedAndDirInfo.EmergencyStopTypes.StopOff
                    Case "2" 'Hamowanie awaryjne
                        info.EmergencyStop = Train.ChangeSpeedAndDirInfo.EmergencyStopTypes.StopOn
                End Select
                ' A "=" speed skips both the value and the maximum at +4. Otherwise V1 must lie in
                ' 0..V2 with V2 above zero, or ApplicationException is thrown. The speed is then
                ' rescaled to this train's steps: V1 = 64 and V2 = 128 on a train whose
                ' Kroki2PredkoscMax is 28 gives 0.5 * 28 = 14. CInt rounds halves to even, so 2.5
                ' becomes 2.
                If s(OperationPos + 3) <> "=" Then
                    Dim V1 As Integer = Integer.Parse(s(OperationPos + 3))
                    Dim V2 As Integer = Integer.Parse(s(OperationPos + 4))
                    If V1 < 0 Or V2 <= 0 Or V1 > V2 Then Throw New ApplicationException( _
                        "Wrong value (V or V_Max): " & s(OperationPos + 3) & " " & s(OperationPos + 4))
                    info.SpeedChangeType = Train.ChangeSpeedAndDirInfo.SpeedChangeTypes.SetSteps
                    info.SpeedValue = CInt(V1 / V2 * Train.Kroki2PredkoscMax(Train.SpeedStepsType))
                End If

                ' Reads up to 29 function tokens starting at +5 and stops early on a shorter line.
                ' A token other than "0" or "1" leaves that function at its default state in the
                ' new info, so SRCP_Execute does not touch it.
                For k As Integer = 0 To 28
                    Dim i As Integer = OperationPos + 5 + k
                    If i > s.GetUpperBound(0) Then Exit For
                    Select Case s(i)
                        Case "0"
                            info.Functions(k) = Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOff
                        Case "1"
                            info.Functions(k) = Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOn
                    End Select
                Next

                ' The message always records SpeedSteps128, whatever the train's own step type.
                ret = New IRemoteClient.ClientToServerMessage( _
                    IRemoteClient.ClientToServerMessage.Operations.TrainSpeed, _
                    Train, info, Train.SpeedStepsTypes.SpeedSteps128, Nothing)
                Return True

            Case "POWER"
                ' Only ON, STOP and OFF are recognised; any other word falls through to the final
                ' Return False.
                If s.GetUpperBound(0) < OperationPos + 1 Then Return False
                Select Case s(OperationPos + 1)
                    Case "ON"
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.ChangePower, _
                            PowerStatuses.Status_0Normalny, Nothing)
                        Return True
                    Case "STOP"
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.ChangePower, _
                            PowerStatuses.Status_1EmergencyStop, Nothing)
                        Return True
                    Case "OFF"
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.ChangePower, _
                            PowerStatuses.Status_2PowerOff, Nothing)
                        Return True
                End Select
            Case "AUTORUN"
                ' Needs the AutoRun number at +1 and START or STOP at +2; the block at +3 is
                ' optional and stays Nothing when absent. Both numbers are range-checked before
                ' the verb is looked at, so a bad index throws even when the verb is unknown.
                If s.GetUpperBound(0) < OperationPos + 2 Then Return False
                Dim ar As AutoRun = SRCP_DecodeAutorun(CInt(s(OperationPos + 1)))
                Dim Block As Block = Nothing
                If s.GetUpperBound(0) >= OperationPos + 3 Then Block = SRCP_DecodeBlock(CInt(s(OperationPos + 3)))
                Select Case s(OperationPos + 2)
                    Case "START"
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.AutoRun, _
                            ar, True, Block, Nothing)
                        Return True
                    Case "STOP"
                        ret = New IRemoteClient.ClientToServerMessage( _
                            IRemoteClient.ClientToServerMessage.Operations.AutoRun, _
                            ar, False, Block, Nothing)
                        Return True
                End Select

        End Select

        ' Reached for unknown keywords and for MAP or BLOCK sub-commands that match no case.
        Return False
    End Function

    ''' <summary>
    ''' Checks the MAP n CELL x y layout, the sheet index against Sheets, and that a cell exists at
    ''' that position, throwing ApplicationException on each failure. With CheckType it also
    ''' requires the type keyword at +5 to match the cell's class. An unknown keyword leaves isOK
    ''' False and throws as well.
    ''' </summary>
    Private Function SRCP_DecodeCell(ByVal s() As String, ByVal OperationPos As Integer, ByVal CheckType As Boolean) As CellBase
        If s.GetUpperBound(0) < OperationPos + 4 OrElse s(OperationPos) <> "MAP" OrElse s(OperationPos + 2) <> "CELL" Then
            Throw New ApplicationException("Can't decode cell position!")
        End If
        Dim MapNo As Integer = CInt(s(OperationPos + 1))
        If MapNo < 0 OrElse MapNo > Sheets.GetUpperBound(0) Then Throw New ApplicationException("Invalide map number!")
        Dim cell As CellBase = Sheets(MapNo).Cells_Get(CInt(s(OperationPos + 3)), CInt(s(OperationPos + 4)))
        If cell Is Nothing Then
            Throw New ApplicationException("No cell in position (" & s(OperationPos + 3) & ", " & s(OperationPos + 4) & ")")
        End If
        If CheckType Then
            If s.GetUpperBound(0) < OperationPos + 5 Then
                Throw New ApplicationException("Can't check cell type!")
            End If
            Dim isOK As Boolean = False
            Select Case s(OperationPos + 5)
                Case "SW"
                    isOK = TypeOf cell Is Switch
                Case "SMPH"
                    isOK = TypeOf cell Is ISemaphore
                Case "DEV"
                    isOK = TypeOf cell Is Device
                Case "TT"
                    isOK = TypeOf cell Is Turntable
            End Select
            If Not isOK Then Throw New ApplicationException("Wrong cell (" & cell.X & ", " & cell.Y & ") type, expected: " & s(OperationPos + 5))
        End If
        Return cell
    End Function
    ''' <summary>
    ''' Reads the block number after a BLOCK keyword. Requiring a token at +2 lets callers read the
    ''' sub-command without another check.
    ''' </summary>
    Private Function SRCP_DecodeBlock(ByVal s() As String, ByVal OperationPos As Integer) As Block
        If s.GetUpperBound(0) < OperationPos + 2 OrElse s(OperationPos) <> "BLOCK" Then
            Throw New ApplicationException("Can't decode block!")
        End If
        Dim BlockNo As Integer = CInt(s(OperationPos + 1))
        Return SRCP_DecodeBlock(BlockNo)
    End Function
    ''' <summary>
    ''' Block numbers are indexes into Blocks and are valid from 0 to Count - 1; anything else
    ''' throws.
    ''' </summary>
    Private Function SRCP_DecodeBlock(ByVal BlockNo As Integer) As Block
        If BlockNo < 0 OrElse BlockNo >= Blocks.Count Then Throw New ApplicationException("Invalide block number!")
        Return CType(Blocks.Item(BlockNo), Block)
    End Function
    ''' <summary>
    ''' Accepts "address" or "address,name". With a name, the character with code 31 is turned back
    ''' into spaces and only the name is compared; the address is ignored. Without a name, the
    ''' address is parsed with CInt and compared. Returns the first match in Trains order, and
    ''' throws ApplicationException quoting the original token when none matches.
    ''' </summary>
    Private Function SRCP_DecodeTrain(ByVal s As String) As Train
        Dim a() As String = s.Split(","c)
        If a.GetUpperBound(0) >= 1 Then
            Dim name As String = a(1).Replace(ChrW(31S), " "c)
            For Each Loc As Train In Trains
                If Loc.Name = name Then Return Loc
            Next
        Else
            Dim Address As Integer = CInt(a(0))
            For Each Loc As Train In Trains
                If Loc.Address = Address Then Return Loc
            Next
        End If

        Throw New ApplicationException("Unknown train address/name: '" & s & "'")
    End Function
    ''' <summary>
    ''' Parses the node list written by SRCP_BLOCK_ROUTE_100Info: nodes separated by "|", each
    ''' written as "sheet,x,y,enter,leave". Every node needs at least five fields and both corner
    ''' values must lie between -1 and 7, otherwise ApplicationException is thrown. An empty string
    ''' splits into one empty node, which fails the field count.
    ''' </summary>
    Private Function SRCP_DecodeRoute(ByVal s As String) As Route
        Dim ret As New Route(True, Me)

        For Each n As String In s.Split("|"c)
            Dim a() As String = n.Split(","c)
            If a.GetUpperBound(0) < 4 Then Throw New ApplicationException("Wrong route (number of node parameters): " & s)
            Dim cell As CellBase = Me.Sheets(CInt(a(0))).Cells_Get(CInt(a(1)), CInt(a(2)))
            Dim v0, v1 As Integer
            v0 = CInt(a(3))
            v1 = CInt(a(4))
            If v0 < -1 OrElse v0 > 7 OrElse v1 < -1 OrElse v1 > 7 Then Throw New ApplicationException("Wrong route parameter (exit or enter corner): " & s)

            Dim node As New RouteNode(ret, cell, CType(v0, Corners), CType(v1, Corners))
        Next
        Return ret
    End Function
    ''' <summary>
    ''' AutoRun numbers are indexes into AutoRuns, valid from 0 to Count - 1; anything else throws.
    ''' </summary>
    Private Function SRCP_DecodeAutorun(ByVal AutoRunNo As Integer) As AutoRun
        If AutoRunNo < 0 OrElse AutoRunNo >= AutoRuns.Count Then Throw New ApplicationException("Invalide autorun number!")
        Return CType(AutoRuns.Item(AutoRunNo), AutoRun)
    End Function

#Region "SRCP_Execute"

    ''' <summary>
    ''' Applies a decoded message to the model and passes ServerCtx on with each change. Switch,
    ''' semaphore, device, local turntable and train speed operations hand the callback to the
    ''' target method. Every other operation changes state directly and calls callback.CallCallback
    ''' here afterwards. An operation with no case throws.
    ''' </summary>
    Friend Sub SRCP_Execute( _
                    ByVal RemoteMessage As IRemoteClient.ClientToServerMessage, _
                    ByVal ServerCtx As IRemoteClient.ServerClientCtx, _
                    ByVal callback As EndOfJobCallback)
        Select Case RemoteMessage.Operation
            Case IRemoteClient.ClientToServerMessage.Operations.ChangeSwitch
                RemoteMessage.Switch.ChangeSwitch( _
                    RemoteMessage.SwitchState, _
                    RemoteMessage.SwitchSubNo, False, Nothing, callback, ServerCtx)
            Case IRemoteClient.ClientToServerMessage.Operations.Semaphore
                RemoteMessage.semaphore.SetSignal(RemoteMessage.SemaphoreSignalNo, callback, ServerCtx)
            Case IRemoteClient.ClientToServerMessage.Operations.Device
                RemoteMessage.Device.ChangeState(RemoteMessage.DeviceOnOff, callback, ServerCtx, False)

            Case IRemoteClient.ClientToServerMessage.Operations.Turntable
                With RemoteMessage
                    ' A message from a remote server only mirrors that server's turntable. The
                    ' required position field is overwritten and redrawn when it differs, the
                    ' current position is set, and the callback fires at once without driving
                    ' anything. Other messages run GotoNTrack towards the requested position
                    ' through DoOperation.
                    If ServerCtx IsNot Nothing AndAlso ServerCtx.isFromRemoteServer Then
                        If .Turntable.RequiredPosition <> .TurntableReqPos Then
                            .Turntable.m_RequiredPosition = .TurntableReqPos
                            .Turntable.Redraw(Nothing)
                        End If
                        .Turntable.CurrentPosition_Set(.TurntablePosition, ServerCtx)
                        callback.CallCallback()
                    Else
                        .Turntable.DoOperation(Turntable.Operations_UI.GotoNTrack, _
                                               .TurntableReqPos, Nothing, callback, ServerCtx)
                    End If
                End With

            Case IRemoteClient.ClientToServerMessage.Operations.TrainSpeed
                With RemoteMessage
                    ' Update runs before any field is touched. The steps below then set only the
                    ' parts the info marks as changed.
                    .Train.Update(False, False, Nothing, ServerCtx)
                    ' Collects the groups that changed so SendLocChanges is told which ones to
                    ' send. Example: info that only switches F6 on sets FunctionStatus(6) and the
                    ' Func5to8 flag, and leaves speed, direction and the other groups out.
                    Dim fChanges As Train.SendChanges_Flags = 0
                    Select Case .TrainChangeInfo.EmergencyStop
                        Case Train.ChangeSpeedAndDirInfo.EmergencyStopTypes.StopOff
                            .Train.EmergencyStop = False
                            fChanges = fChanges Or Train.SendChanges_Flags.EmergencyStop
                        Case Train.ChangeSpeedAndDirInfo.EmergencyStopTypes.StopOn
                            .Train.EmergencyStop = True
                            fChanges = fChanges Or Train.SendChanges_Flags.EmergencyStop
                    End Select
                    Select Case .TrainChangeInfo.Direction
                        Case Train.ChangeSpeedAndDirInfo.DirectionTypes.Forward
                            .Train.DriveForward = True
                            fChanges = fChanges Or Train.SendChanges_Flags.Direction
                        Case Train.ChangeSpeedAndDirInfo.DirectionTypes.Backward
                            .Train.DriveForward = False
                            fChanges = fChanges Or Train.SendChanges_Flags.Direction
                    End Select
                    If .TrainChangeInfo.SpeedChangeType = Train.ChangeSpeedAndDirInfo.SpeedChangeTypes.SetSteps Then
                        .Train.Speed = .TrainChangeInfo.SpeedValue
                        fChanges = fChanges Or Train.SendChanges_Flags.Speed
                    End If

                    ' Functions fall into the five groups F0-F4, F5-F8, F9-F12, F13-F20 and
                    ' F21-F28, each with its own flag. A function left unchanged in the info sets
                    ' neither its status nor its group flag.
                    For k = 0 To 4
                        Select Case .TrainChangeInfo.Functions(k)
                            Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOn
                                .Train.FunctionStatus(k) = True
                                fChanges = fChanges Or Train.SendChanges_Flags.Func0to4
                            Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOff
                                .Train.FunctionStatus(k) = False
                                fChanges = fChanges Or Train.SendChanges_Flags.Func0to4
                        End Select
                    Next
                    For k = 5 To 8
                        Select Case .TrainChangeInfo.Functions(k)
                            Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOn
                                .Train.FunctionStatus(k) = True
                                fChanges = fChanges Or Train.SendChanges_Flags.Func5to8
                            Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOff
                                .Train.FunctionStatus(k) = False
                                fChanges = fChanges Or Train.SendChanges_Flags.Func5to8
                        End Select
                    Next
                    For k = 9 To 12
                        Select Case .TrainChangeInfo.Functions(k)
                            Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOn
                                .Train.FunctionStatus(k) = True
                                fChanges = fChanges Or Train.SendChanges_Flags.Func9to12
                            Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOff
                                .Train.FunctionStatus(k) = False
                                fChanges = fChanges Or Train.SendChanges_Flags.Func9to12
                        End Select
                    Next
                    For k = 13 To 20
                        Select Case .TrainChangeInfo.Functions(k)
                            Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOn
                                .Train.FunctionStatus(k) = True
                                fChanges = fChanges Or Train.SendChanges_Flags.Func13to20
                            Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOff
                                .Train.FunctionStatus(k) = False
                                fChanges = fChanges Or Train.SendChanges_Flags.Func13to20
                        End Select
                    Next
                    For k = 21 To 28
                        Select Case .TrainChangeInfo.Functions(k)
                            Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOn
                                .Train.FunctionStatus(k) = True
                                fChanges = fChanges Or Train.SendChanges_Flags.Func21to28
                            Case Train.ChangeSpeedAndDirInfo.FunctionState.SwitchOff
                                .Train.FunctionStatus(k) = False
                                fChanges = fChanges Or Train.SendChanges_Flags.Func21to28
                        End Select
                    Next
                    .Train.SendLocChanges(fChanges, callback, ServerCtx)
                End With
            Case IRemoteClient.ClientToServerMessage.Operations.ChangePower
                ' Power is set with the originating context, and the callback is completed right
                ' after.
                PowerStatus_Set(RemoteMessage.PowerStatus, ServerCtx)
                callback.CallCallback()
            Case IRemoteClient.ClientToServerMessage.Operations.Block_Attach
                With RemoteMessage
                    ' On detach the block's train status is reset to StopOrMissing before the
                    ' train is removed. Direction and engine-on-end are set only when a train is
                    ' attached.
                    If .Train Is Nothing Then
                        .Block.CurrentTrainStatus = Block.TrainStatuses.StopOrMissing
                    End If
                    .Block.CurrentTrain_Set(.Train, ServerCtx)
                    If .Train IsNot Nothing Then
                        .Block.CurrentEngineDirection_Set(.TrainDirection, ServerCtx)
                        .Block.CurrentTrainHasEngineOnEnd_Set(.TrainOnEnd, ServerCtx)
                    End If
                End With
                callback.CallCallback()
            Case IRemoteClient.ClientToServerMessage.Operations.Block_Run
                With RemoteMessage
                    .Block.RUN(.StartMode, .TrainDirection, "Manual", ServerCtx)
                End With
                callback.CallCallback()
            Case IRemoteClient.ClientToServerMessage.Operations.Block_Stop
                RemoteMessage.Block.STOPTRAIN(False, True, ServerCtx)
                callback.CallCallback()
            Case IRemoteClient.ClientToServerMessage.Operations.Block_Cancel
                RemoteMessage.Block.CANCEL(ServerCtx)
                callback.CallCallback()
            Case IRemoteClient.ClientToServerMessage.Operations.Block_MoveToNext
                RemoteMessage.Block.MOVETONEXTBLOCK(ServerCtx)
                callback.CallCallback()
            Case IRemoteClient.ClientToServerMessage.Operations.Block_RemoveTail
                RemoteMessage.Block.REMOVETRAINTAIL(ServerCtx)
                callback.CallCallback()
            Case IRemoteClient.ClientToServerMessage.Operations.Block_Status
                With RemoteMessage
                    ' The two assignments run in opposite orders. When the block is at
                    ' StopOrMissing the running direction is set before the status; otherwise the
                    ' status changes first. Swapping them changes which value each assignment
                    ' observes.
                    If .Block.CurrentTrainStatus = Block.TrainStatuses.StopOrMissing Then
                        .Block.CurrentTrainRunningDirection = .TrainDirection
                        .Block.CurrentTrainStatus = .BlockStatus
                    Else
                        .Block.CurrentTrainStatus = .BlockStatus
                        .Block.CurrentTrainRunningDirection = .TrainDirection
                    End If
                End With
                callback.CallCallback()
            Case IRemoteClient.ClientToServerMessage.Operations.Block_Route
                With RemoteMessage
                    ' Free clears the block's route and marks it Wolny, and Busy installs the
                    ' decoded route as Przydzielony. The two tail statuses only set or clear
                    ' CurrentTrainTailRoute.
                    Select Case RemoteMessage.RouteStatus
                        Case IRemoteClient.ClientToServerMessage.RouteStatuses.Free
                            .Block.CurrentRoute_Set(Nothing, CellBase.Reservation_Statuses.Wolny, ServerCtx)
                        Case IRemoteClient.ClientToServerMessage.RouteStatuses.Busy
                            .Block.CurrentRoute_Set(.Route, CellBase.Reservation_Statuses.Przydzielony, ServerCtx)
                        Case IRemoteClient.ClientToServerMessage.RouteStatuses.TailFree
                            .Block.CurrentTrainTailRoute = Nothing
                        Case IRemoteClient.ClientToServerMessage.RouteStatuses.TailBusy
                            .Block.CurrentTrainTailRoute = .Route
                    End Select
                End With
                callback.CallCallback()
            Case IRemoteClient.ClientToServerMessage.Operations.AutoRun
                With RemoteMessage
                    ' START passes the optional block and the context. The callback is completed
                    ' after either call returns.
                    If .AutorunRun Then
                        .Autorun.START(.Block, ServerCtx)
                    Else
                        .Autorun.CANCEL(ServerCtx)
                    End If
                    callback.CallCallback()
                End With
            Case Else
                Throw New ApplicationException("Internal error (SRCP_Execute): Unknown operation: " & CInt(RemoteMessage.Operation))
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Writes the reply to a SET command as a code 100 INFO line built from the model's state after
    ''' SRCP_Execute, not from the request. Block run, stop, cancel, MoveToNext and RemoveTail reply
    ''' only with OK. It covers the same operations as SRCP_Execute and throws on any other.
    ''' </summary>
    Friend Sub SRCP_SendAnswer( _
                            ByVal channel As SRCPServer_Channel, _
                            ByVal sw As System.IO.StreamWriter, _
                            ByVal RemoteMessage As IRemoteClient.ClientToServerMessage, _
                            ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        Select Case RemoteMessage.Operation
            Case IRemoteClient.ClientToServerMessage.Operations.ChangeSwitch
                ' Reads Switch.Status for the sub-switch back from the model, so the reply shows
                ' the state actually reached.
                channel.Send(sw, ServerCtx, 100, SRCP_MAP_SW_100Info( _
                    RemoteMessage.Switch, _
                    RemoteMessage.SwitchSubNo, _
                    CInt(RemoteMessage.Switch.Status(RemoteMessage.SwitchSubNo))), False, False)
            Case IRemoteClient.ClientToServerMessage.Operations.Semaphore
                channel.Send(sw, ServerCtx, 100, SRCP_MAP_SMPH_100Info( _
                    RemoteMessage.semaphore), False, False)
            Case IRemoteClient.ClientToServerMessage.Operations.Device
                channel.Send(sw, ServerCtx, 100, SRCP_MAP_DEV_100Info( _
                    RemoteMessage.Device), False, False)
            Case IRemoteClient.ClientToServerMessage.Operations.Turntable
                channel.Send(sw, ServerCtx, 100, SRCP_MAP_TT_100Info( _
                    RemoteMessage.Turntable), False, False)

            ' Reports the train's whole current state: direction, speed, maximum and all
            ' functions.
            Case IRemoteClient.ClientToServerMessage.Operations.TrainSpeed
                channel.Send(sw, ServerCtx, 100, SRCP_GL_100Info( _
                    RemoteMessage.Train), False, False)

            Case IRemoteClient.ClientToServerMessage.Operations.ChangePower
                ' Passes the channel's VelvatorExtVersion, so an emergency stop is reported as
                ' STOP or OFF depending on the peer.
                channel.Send(sw, ServerCtx, 100, SRCP_POWER_100Info(channel.VelvatorExtVersion), False, False)

            Case IRemoteClient.ClientToServerMessage.Operations.Block_Attach
                channel.Send(sw, ServerCtx, 100, SRCP_MAP_BLOCK_ATTACH_100Info( _
                    RemoteMessage.Block, _
                    RemoteMessage.Train, _
                    RemoteMessage.TrainDirection, _
                    RemoteMessage.TrainOnEnd), False, False)

            Case _
                IRemoteClient.ClientToServerMessage.Operations.Block_Run, _
                IRemoteClient.ClientToServerMessage.Operations.Block_Stop, _
                IRemoteClient.ClientToServerMessage.Operations.Block_Cancel, _
                IRemoteClient.ClientToServerMessage.Operations.Block_MoveToNext, _
                IRemoteClient.ClientToServerMessage.Operations.Block_RemoveTail
                ' These operations have no state line of their own, so the reply is only an
                ' acknowledgement.
                channel.Send(sw, ServerCtx, 100, "OK", False, False)

            Case IRemoteClient.ClientToServerMessage.Operations.Block_Status
                channel.Send(sw, ServerCtx, 100, SRCP_BLOCK_STATUS_100Info( _
                    RemoteMessage.Block, _
                    RemoteMessage.BlockStatus, _
                    RemoteMessage.TrainDirection), False, False)
            Case IRemoteClient.ClientToServerMessage.Operations.Block_Route
                channel.Send(sw, ServerCtx, 100, SRCP_BLOCK_ROUTE_100Info( _
                    RemoteMessage.Block, _
                    RemoteMessage.Route, _
                    RemoteMessage.RouteStatus), False, False)

            ' Reports whether the AutoRun is running now, as read after execution.
            Case IRemoteClient.ClientToServerMessage.Operations.AutoRun
                channel.Send(sw, ServerCtx, 100, SRCP_AUTORUN_100Info( _
                    RemoteMessage.Autorun), False, False)

            Case Else
                Throw New ApplicationException("Internal error (MAP_Set_SendResp): Unknown operation: " & CInt(RemoteMessage.Operation))
        End Select
    End Sub

    ''' <summary>
    ''' Same layout as the SET switch command, with "INFO 1" in place of "SET bus"; the bus number
    ''' here is always 1. Example: "INFO 1 MAP 0 CELL 5 7 SW 0 1".
    ''' </summary>
    Friend Function SRCP_MAP_SW_100Info(ByVal l As Switch, ByVal SwitchSubNo As Integer, ByVal SwitchState As Integer) As String
        Dim sb As New StringBuilder
        sb.Append("INFO 1 MAP ")
        sb.Append(Me.Sheets_IndexOf(l.Sheet).ToString)
        sb.Append(" CELL ")
        sb.Append(l.X.ToString)
        sb.Append(" ")
        sb.Append(l.Y.ToString)
        sb.Append(" SW ")
        sb.Append(SwitchSubNo.ToString)
        sb.Append(" ")
        sb.Append(SwitchState.ToString)
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Reports the semaphore's current signal as returned by GetSignalNo, at the position given by
    ''' its CellBase view.
    ''' </summary>
    Friend Function SRCP_MAP_SMPH_100Info(ByVal l As ISemaphore) As String
        With CType(l, CellBase)
            Dim sb As New StringBuilder
            sb.Append("INFO 1 MAP ")
            sb.Append(Me.Sheets_IndexOf(.Sheet).ToString)
            sb.Append(" CELL ")
            sb.Append(.X.ToString)
            sb.Append(" ")
            sb.Append(.Y.ToString)
            sb.Append(" SMPH ")
            sb.Append(l.GetSignalNo.ToString)
            Return sb.ToString
        End With
    End Function
    ''' <summary>
    ''' Reports the device's Status2 as an integer after the usual MAP and CELL prefix.
    ''' </summary>
    Friend Function SRCP_MAP_DEV_100Info(ByVal l As Device) As String
        With CType(l, CellBase)
            Dim sb As New StringBuilder
            sb.Append("INFO 1 MAP ")
            sb.Append(Me.Sheets_IndexOf(.Sheet).ToString)
            sb.Append(" CELL ")
            sb.Append(.X.ToString)
            sb.Append(" ")
            sb.Append(.Y.ToString)
            sb.Append(" DEV ")
            sb.Append(CInt(l.Status2).ToString)
            Return sb.ToString
        End With
    End Function
    ''' <summary>
    ''' Writes the required position and then the current one, the two-argument order the TT decoder
    ''' reads at +6 and +7.
    ''' </summary>
    Friend Function SRCP_MAP_TT_100Info(ByVal l As Turntable) As String
        With CType(l, CellBase)
            Dim sb As New StringBuilder
            sb.Append("INFO 1 MAP ")
            sb.Append(Me.Sheets_IndexOf(.Sheet).ToString)
            sb.Append(" CELL ")
            sb.Append(.X.ToString)
            sb.Append(" ")
            sb.Append(.Y.ToString)
            sb.Append(" TT ")
            sb.Append(l.RequiredPosition.ToString)
            sb.Append(" ")
            sb.Append(l.CurrentPosition.ToString)
            Return sb.ToString
        End With
    End Function

    ''' <summary>
    ''' Uses the same ATTACH/DETACH tokens the decoder reads: end 0 for RightTopEnd and 1 otherwise,
    ''' then 1 when the engine is on the end. A name has its spaces replaced by the character with
    ''' code 31.
    ''' </summary>
    Friend Function SRCP_MAP_BLOCK_ATTACH_100Info(ByVal b As Block, ByVal train As Train, ByVal CurrentEngineDirection As Block.BlockEnds, ByVal CurrentTrainHasEngineOnEnd As Boolean) As String
        Dim sb As New StringBuilder
        sb.Append("INFO 1 BLOCK ")
        sb.Append(Me.Blocks.IndexOf(b))
        If train Is Nothing Then
            sb.Append(" DETACH")
        Else
            sb.Append(" ATTACH ")
            sb.Append(train.Address)
            If Not String.IsNullOrEmpty(train.Name) Then
                sb.Append(","c)
                sb.Append(train.Name.Replace(" "c, ChrW(31S)))
            End If
            If CurrentEngineDirection = Block.BlockEnds.RightTopEnd Then
                sb.Append(" 0")
            Else
                sb.Append(" 1")
            End If
            If Not CurrentTrainHasEngineOnEnd Then
                sb.Append(" 0")
            Else
                sb.Append(" 1")
            End If
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Unlike the SET encoder, it appends no name, so a decoder of this line looks the train up by
    ''' address. Direction is 2 when emergency-stopped, otherwise 1 or 0. Speed, SpeedMaxSteps and
    ''' all 29 functions follow as 0 or 1, never "=". Example: address 3 driving forward at 14 of 28
    ''' with only F0 on gives "INFO 1 GL 3 1 14 28 1 0 ... 0".
    ''' </summary>
    Friend Function SRCP_GL_100Info(ByVal l As Train) As String
        Dim sb As New StringBuilder
        sb.Append("INFO 1 GL ")
        sb.Append(l.Address)
        If l.EmergencyStop Then
            sb.Append(" 2 ")
        ElseIf l.DriveForward Then
            sb.Append(" 1 ")
        Else
            sb.Append(" 0 ")
        End If
        sb.Append(l.Speed)
        sb.Append(" ")
        sb.Append(l.SpeedMaxSteps)
        For k As Integer = 0 To 28
            sb.Append(" ")
            If l.FunctionStatus(k) Then
                sb.Append("1")
            Else
                sb.Append("0")
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Reads the engine's current PowerStatus and maps it the same way the SET POWER encoder does,
    ''' including the version check for STOP.
    ''' </summary>
    Friend Function SRCP_POWER_100Info(ByVal VelvatorExtVersion As Integer) As String
        Dim sb As New StringBuilder
        sb.Append("INFO 1 POWER ")
        Select Case PowerStatus
            Case DccEngine.PowerStatuses.Status_0Normalny
                sb.Append("ON")
            Case DccEngine.PowerStatuses.Status_1EmergencyStop
                If VelvatorExtVersion >= 2 Then
                    sb.Append("STOP")
                Else
                    sb.Append("OFF")
                End If
            Case Else
                sb.Append("OFF")
        End Select
        Return sb.ToString
    End Function

    ''' <summary>
    ''' BeforeSlowDown and Breaking are reported as running (1), so a peer cannot tell them apart
    ''' from Running. Direction is 0 for RightTopEnd and 1 otherwise. Any other status throws.
    ''' </summary>
    Friend Function SRCP_BLOCK_STATUS_100Info(ByVal b As Block, ByVal Status As Block.TrainStatuses, ByVal dir As Block.BlockEnds) As String
        Dim sb As New StringBuilder
        sb.Append("INFO 1 BLOCK ")
        sb.Append(Me.Blocks.IndexOf(b))
        sb.Append(" STATUS ")
        Select Case Status
            Case Block.TrainStatuses.StopOrMissing : sb.Append("0") 'Doesn't go (intentional stop)
            Case Block.TrainStatuses.Running, Block.TrainStatuses.BeforeSlowDown, Block.TrainStatuses.Breaking : sb.Append("1")
            Case Block.TrainStatuses.Shunting : sb.Append("2")
            Case Block.TrainStatuses.IsError : sb.Append("100")
            Case Else : Throw New ApplicationException("internal error: Unknown block train status: " & CInt(b.CurrentTrainStatus))
        End Select
        If dir = Block.BlockEnds.RightTopEnd Then
            sb.Append(" 0")
        Else
            sb.Append(" 1")
        End If
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Writes the status as the enum's integer value, which the decoder expects to be 0, 10, 100 or
    ''' 110. The nodes follow as sheet,x,y,enter,leave joined by "|". An empty route throws here,
    ''' since it would produce a node list the decoder rejects.
    ''' </summary>
    Friend Function SRCP_BLOCK_ROUTE_100Info(ByVal b As Block, ByVal r As Route, ByVal stat As IRemoteClient.ClientToServerMessage.RouteStatuses) As String
        Dim sb As New StringBuilder
        sb.Append("INFO 1 BLOCK ")
        sb.Append(Me.Blocks.IndexOf(b))
        sb.Append(" ROUTE ")
        sb.Append(CInt(stat))
        sb.Append(" ")
        If r.Nodes.Count = 0 Then Throw New ApplicationException("Internal error: route can't be empty!")
        Dim firstEl As Boolean = True
        For Each e As RouteNode In r.Nodes
            If firstEl Then
                firstEl = False
            Else
                sb.Append("|")
            End If
            sb.Append(Me.Sheets_IndexOf(e.Cell.Sheet).ToString)
            sb.Append(","c)
            sb.Append(e.Cell.X.ToString)
            sb.Append(","c)
            sb.Append(e.Cell.Y.ToString)
            sb.Append(","c)
            sb.Append(CInt(e.EnterCorner).ToString)
            sb.Append(","c)
            sb.Append(CInt(e.LeaveCorner).ToString)
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Reports START or STOP from isRunning, not from the action that was requested.
    ''' </summary>
    Friend Function SRCP_AUTORUN_100Info(ByVal ar As AutoRun) As String
        Dim sb As New StringBuilder
        sb.Append("INFO 1 AUTORUN ")
        sb.Append(Me.AutoRuns.IndexOf(ar))
        If ar.isRunning Then
            sb.Append(" START")
        Else
            sb.Append(" STOP")
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Silently ignores any line of another shape. Year and month come from the current clock time;
    ''' only the day is taken from the line, and the clock is then started. Example: tokens 12 8 30
    ''' 0 set the 12th of the clock's current month at 08:30:00. A day the month does not have makes
    ''' the Date constructor throw.
    ''' </summary>
    Friend Sub SRCP_TIME_Decode(ByVal s() As String)
        'Format: "... 100 INFO x TIME DD H MM S"
        If s.GetUpperBound(0) < 8 OrElse s(1) <> "100" OrElse s(2) <> "INFO" OrElse s(4) <> "TIME" Then Exit Sub
        Dim d As Date = Me.Clock_CurrTime
        Me.Clock_SetTime( _
            New Date(d.Year, d.Month, CInt(s(5))), _
            New TimeSpan(CInt(s(6)), CInt(s(7)), CInt(s(8))))
        Me.Clock_IsRunning = True
    End Sub

    ''' <summary>
    ''' Matches "... 101 INIT INFO 0 TIME a b" and passes the two integers to Clock_SetFX_FY. For
    ''' any other line it returns False without touching the clock.
    ''' </summary>
    Friend Function SRCP_TIME_DecodeINIT(ByVal ss() As String) As Boolean
        If ss.GetUpperBound(0) < 7 OrElse ss(1) <> "101" OrElse ss(2) <> "INIT" OrElse ss(3) <> "INFO" OrElse ss(4) <> "0" OrElse ss(5) <> "TIME" Then Return False
        Me.Clock_SetFX_FY(CInt(ss(6)), CInt(ss(7)))
        Return True
    End Function
#End Region
End Class
