' Stand-in for the third-party LocoNet library RRAutoLib.Loconet: Packet, the base of every
' LocoNet message. It holds the bytes as they go on the line: opcode, arguments and a checksum
' that makes all bytes XOR to FF.
Imports System.ComponentModel

Namespace Loconet

    Public Class Packet

        Public Delegate Sub CallBackHandler(ByVal p As Packet)

        ''' <summary>
        ''' A method to call with a packet, on the library's thread, or through Sync when given.
        ''' </summary>
        Public Class CallBack
            Private ReadOnly Handler As CallBackHandler
            Private ReadOnly Sync As ISynchronizeInvoke

            Public Sub New(ByVal Handler As CallBackHandler, ByVal Sync As ISynchronizeInvoke)
                Me.Handler = Handler
                Me.Sync = Sync
            End Sub

            Friend Sub Invoke(ByVal p As Packet)
                If Sync IsNot Nothing AndAlso Sync.InvokeRequired Then Sync.BeginInvoke(Handler, New Object() {p}) Else Handler(p)
            End Sub
        End Class

        ' The packet, the last byte being the checksum.
        Friend b() As Byte
        Friend SentAt As Date

        Public Tag As Object
        ''' <summary>
        ''' Called once the packet has been written, or, for a packet that needs a response, with
        ''' the response.
        ''' </summary>
        Public CallBackOnRequest As CallBack

        Private m_IsEchoe As Boolean
        ''' <summary>True for a received packet that is the line's echo of one sent.</summary>
        Public ReadOnly Property IsEchoe As Boolean
            Get
                Return m_IsEchoe
            End Get
        End Property

        Protected Sub New(ByVal ParamArray data() As Byte)
            ReDim b(data.Length)
            data.CopyTo(b, 0)
        End Sub

        ''' <summary>True for a request whose answer the library waits for and hands on with its Tag.</summary>
        Public Overridable ReadOnly Property NeedsPacketResponse As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Overridable Function IsResponse(ByVal p As Packet) As Boolean
            Return False
        End Function

        Friend Function GetBytes() As Byte()
            Dim x As Byte = &HFF
            For i As Integer = 0 To b.Length - 2
                x = x Xor b(i)
            Next
            b(b.Length - 1) = x
            Return b
        End Function

        Friend Function SameBytes(ByVal p As Packet) As Boolean
            Return b.SequenceEqual(p.b)
        End Function

        ' The 11-bit switch address of OPC_SW_REQ, OPC_SW_REP and OPC_SW_STATE, counted from 1.
        Friend Property SwitchAddress As Integer
            Get
                Return (CInt(b(2) And &HF) << 7 Or b(1)) + 1
            End Get
            Set(ByVal value As Integer)
                b(1) = CByte((value - 1) And &H7F)
                b(2) = CByte((b(2) And &HF0) Or (((value - 1) >> 7) And &HF))
            End Set
        End Property

        Public Function BytesToString(ByVal Spaces As Boolean) As String
            Return String.Join(If(Spaces, " ", ""), GetBytes.Select(Function(x) x.ToString("X2")))
        End Function

        Public ReadOnly Property Description As String
            Get
                Select Case b(0)
                    Case &H82 : Return "Global power off"
                    Case &H83 : Return "Global power on"
                    Case &H85 : Return "Emergency stop (idle)"
                    Case &HA0 : Return "Set slot speed"
                    Case &HA1 : Return "Set slot direction and F0-F4"
                    Case &HA2 : Return "Set slot F5-F8"
                    Case &HA3 : Return "Set slot F9-F12"
                    Case &HB0 : Return "Switch request"
                    Case &HB1 : Return "Switch report"
                    Case &HB2 : Return "Sensor report"
                    Case &HB4 : Return "Long acknowledge"
                    Case &HB5 : Return "Set slot status"
                    Case &HBA : Return "Move slots"
                    Case &HBB : Return "Request slot data"
                    Case &HBC : Return "Request switch state"
                    Case &HBF : Return "Request loco address"
                    Case &HE7 : Return "Slot data"
                    Case &HEF : Return "Write slot data"
                    Case Else : Return "Opcode " & b(0).ToString("X2")
                End Select
            End Get
        End Property

        Public ReadOnly Property ParmsDesc As String
            Get
                Select Case b(0)
                    Case &HA0 : Return String.Format("slot {0}, speed {1}", b(1), b(2))
                    Case &HA1, &HA2, &HA3 : Return String.Format("slot {0}, bits {1:X2}", b(1), b(2))
                    Case &HB0 : Return String.Format("switch {0}, {1}, {2}", SwitchAddress, If((b(2) And &H20) <> 0, "closed", "thrown"), If((b(2) And &H10) <> 0, "on", "off"))
                    Case &HBC : Return String.Format("switch {0}", SwitchAddress)
                    Case &HB1 : Return String.Format("switch {0}, SN2 {1:X2}", SwitchAddress, b(2))
                    Case &HB2 : Return String.Format("sensor {0}, {1}", DirectCast(Me, PkInput).Address, DirectCast(Me, PkInput).State)
                    Case &HB4 : Return String.Format("answer {1:X2} to opcode {0:X2}", b(1) Or &H80, b(2))
                    Case &HB5 : Return String.Format("slot {0}, status {1:X2}", b(1), b(2))
                    Case &HBA : Return String.Format("slot {0} to slot {1}", b(1), b(2))
                    Case &HBB : Return String.Format("slot {0}", b(1))
                    Case &HBF : Return String.Format("address {0}", CInt(b(1)) << 7 Or b(2))
                    Case &HE7, &HEF : Return String.Format("slot {0}, status {1:X2}, address {2}, speed {3}, dirf {4:X2}, track {5:X2}, snd {6:X2}", b(2), b(3), CInt(b(9)) << 7 Or b(4), b(5), b(6), b(7), b(10))
                    Case Else : Return ""
                End Select
            End Get
        End Property

        ''' <summary>The packet class for received bytes.</summary>
        Friend Shared Function Parse(ByVal raw() As Byte, ByVal echo As Boolean) As Packet
            Dim p As Packet
            Select Case raw(0)
                Case &H82 : p = New PkSetPowerOff
                Case &H83 : p = New PkSetPowerOn
                Case &H85 : p = New PkSetEmergStop
                Case &HA0 : p = New PkSetSlotSpeed(0, 0, Nothing)
                Case &HA1 : p = New PkSetSlotDirFunc(0, 0, New OnOffState(4) {})
                Case &HA2 : p = New PkSetSlotFunc5to8(0, New OnOffState(3) {})
                Case &HA3 : p = New PkSetSlotFunc9to12(0, New OnOffState(3) {})
                Case &HB0 : p = New PkSetSwitch
                Case &HB1 : p = New PkSwitchInput
                Case &HB2 : p = New PkInput
                Case &HB4 : p = New PkLongAck
                Case &HB5 : p = New PkStatus(0, 0, 0, 0)
                Case &HBA : p = New PkSlotMove(0, 0)
                Case &HBC : p = New PkGetSwitchState(1)
                Case &HBF : p = New PkSetLocoAdr(0)
                Case &HE7, &HEF
                    If raw(2) >= 1 AndAlso raw(2) <= &H77 Then p = New PkLocoSlot Else p = New PkRdWrSlotData
                Case Else : p = New Packet
            End Select
            p.b = raw
            p.m_IsEchoe = echo
            Return p
        End Function

    End Class

End Namespace
