' Stand-in for a LocoNet command station and its bus (see Program.vb), not a device: on a serial
' pty it plays what the program's LocoNet system (WelraTix Loconet/, through the RRAutoLib
' stand-in) reads. It echoes every packet as the bus does, keeps the power, the loco slots and the
' switches, answers address and slot requests with slot data (E7), reports a switch's position (B1)
' when it is asked for or set, and pushes sensor reports (B2) for "fb <n> on|off".
'   socat pty,raw,echo=0,link=COM5 pty,raw,echo=0,link=/tmp/loconet &   (COM5 in the program's folder)
'   DccStations loconet /tmp/loconet
Public Class LocoNetStation
    Inherits Station

    Private ReadOnly PtyPath As String
    Private Line As SerialLine
    ' The packet being received and its length.
    Private ReadOnly Rx(127) As Byte
    Private RxLen, RxNeed As Integer
    Private Power, Paused As Boolean
    ' Slot n's data bytes as slot data carries them: STAT1 ADR SPD DIRF TRK SS2 ADR2 SND ID1 ID2
    ' (TRK is filled in when sent); F9-F12 beside them. Slots 1 to 119 hold locos.
    Private ReadOnly Slots(127)() As Byte
    Private ReadOnly F9to12(127) As Byte
    ' Switch address (from 1) -> closed (True) or thrown.
    Private ReadOnly Switches As New Dictionary(Of Integer, Boolean)

    Public Sub New(ByVal args() As String)
        PtyPath = args(1)
    End Sub

    Public Overrides Sub Start()
        Line = New SerialLine(PtyPath, AddressOf RxByte)
        Line.Start()
    End Sub

    ''' <summary>Cuts the bytes into packets: opcode bits 6-5 give 2, 4, 6 bytes or the count in byte 2.</summary>
    Private Sub RxByte(ByVal c As Byte)
        If (c And &H80) <> 0 Then
            RxLen = 0
            RxNeed = {2, 4, 6, 0}((c >> 5) And 3)
        ElseIf RxLen = 0 Then
            Return
        End If
        Rx(RxLen) = c
        RxLen += 1
        If RxLen = 2 AndAlso RxNeed = 0 Then RxNeed = c
        If RxNeed = 0 OrElse RxLen < RxNeed Then Return
        Dim p() As Byte = Rx.Take(RxLen).ToArray
        RxLen = 0
        If p.Aggregate(Function(x, y) x Xor y) <> &HFF Then
            Show("bad checksum: " & Hex(p))
        Else
            SyncLock Me
                Received(p)
            End SyncLock
        End If
    End Sub

    ''' <summary>Echoes a packet, keeps what it sets and answers what it asks.</summary>
    Private Sub Received(ByVal p() As Byte)
        Send(p) ' the bus echo
        Dim s As Integer = p(1)
        Select Case p(0)
            Case &H83 : Power = True : Paused = False : Show("power on")
            Case &H82 : Power = False : Show("power off")
            Case &H85 : Paused = True : Show("emergency stop")
            Case &HBF : LocoAddress(CInt(p(1)) << 7 Or p(2))
            Case &HBB : SlotData(s)
            Case &HBA
                If s = p(2) AndAlso Slots(s) IsNot Nothing Then
                    Slots(s)(0) = CByte(Slots(s)(0) Or &H30)
                    Show(String.Format("slot {0}: in use", s))
                    SlotData(s)
                Else
                    Send(&HB4, &H3A, 0)
                End If
            Case &HB5, &HA0, &HA1, &HA2, &HA3
                If Slots(s) Is Nothing Then Show(String.Format("slot {0}: not taken", s)) : Return
                Select Case p(0)
                    Case &HB5 : Slots(s)(0) = p(2)
                    Case &HA0 : Slots(s)(2) = p(2)
                    Case &HA1 : Slots(s)(3) = p(2)
                    Case &HA2 : Slots(s)(7) = p(2)
                    Case &HA3 : F9to12(s) = p(2)
                End Select
                Dim d() As Byte = Slots(s)
                Show(String.Format("slot {0} loco {1}: speed {2}, {3}, F0-F4 {4}, F5-F8 {5}, F9-F12 {6}, status {7:X2}", s, CInt(d(6)) << 7 Or d(1), d(2),
                     If((d(3) And &H20) = 0, "forward", "reverse"), Bits((d(3) >> 4 And 1) Or (d(3) And &HF) << 1, 5), Bits(d(7), 4), Bits(F9to12(s), 4), d(0)))
            Case &HB0
                Dim closed As Boolean = (p(2) And &H20) <> 0
                Switches(SwitchAddress(p)) = closed
                Show(String.Format("switch {0}: {1}, output {2}", SwitchAddress(p), If(closed, "closed", "thrown"), If((p(2) And &H10) <> 0, "on", "off")))
                If (p(2) And &H10) <> 0 Then SwitchReport(p)
            Case &HBC : SwitchReport(p)
            Case Else : Show("? " & Hex(p))
        End Select
    End Sub

    ''' <summary>OPC_LOCO_ADR: the slot that holds the address, else a free one given it, else "no free slot".</summary>
    Private Sub LocoAddress(ByVal a As Integer)
        Dim free As Integer = 0
        For s As Integer = 119 To 1 Step -1
            If Slots(s) Is Nothing Then
                free = s
            ElseIf (CInt(Slots(s)(6)) << 7 Or Slots(s)(1)) = a Then
                free = s
                Exit For
            End If
        Next
        If free = 0 Then Send(&HB4, &H3F, 0) : Return
        If Slots(free) Is Nothing Then Slots(free) = {0, CByte(a And &H7F), 0, 0, 0, 0, CByte(a >> 7), 0, 0, 0}
        Show(String.Format("loco {0}: slot {1}", a, free))
        SlotData(free)
    End Sub

    ''' <summary>OPC_SL_RD_DATA; TRK: D2 LocoNet 1.1, D1 not paused, D0 power on.</summary>
    Private Sub SlotData(ByVal s As Integer)
        Dim d() As Byte = If(Slots(s), New Byte(9) {})
        d(4) = CByte(4 Or If(Paused, 0, 2) Or If(Power, 1, 0))
        Send(New Byte() {&HE7, 14, CByte(s)}.Concat(d).Concat({CByte(0)}).ToArray)
    End Sub

    ''' <summary>OPC_SW_REP of the outputs, as a DS64 sends it: SN2 = 0,0,C,T,A10-A7 (closed until set).</summary>
    Private Sub SwitchReport(ByVal p() As Byte)
        Dim closed As Boolean = Not Switches.ContainsKey(SwitchAddress(p)) OrElse Switches(SwitchAddress(p))
        Send(&HB1, p(1), CByte((p(2) And &HF) Or If(closed, &H20, &H10)), 0)
    End Sub

    Private Shared Function SwitchAddress(ByVal p() As Byte) As Integer
        Return (CInt(p(2) And &HF) << 7 Or p(1)) + 1
    End Function

    Private Shared Function Bits(ByVal x As Integer, ByVal n As Integer) As String
        Return String.Concat(Enumerable.Range(0, n).Select(Function(i) If(((x >> i) And 1) <> 0, "1", "0")))
    End Function

    Private Shared Function Hex(ByVal p() As Byte) As String
        Return String.Join(" ", p.Select(Function(x) x.ToString("X2")))
    End Function

    ''' <summary>Writes a packet, its last byte set to the checksum.</summary>
    Private Sub Send(ByVal ParamArray p() As Byte)
        p(p.Length - 1) = CByte(p.Take(p.Length - 1).Aggregate(CByte(&HFF), Function(x, y) x Xor y))
        Line.Write(p)
    End Sub

    ''' <summary>OPC_INPUT_REP: IN1 = A6-A0, IN2 = 0,X,I,L,A10-A7 of the address counted from 0.</summary>
    Public Overrides Sub SetFeedback(ByVal address As Integer, ByVal isOn As Boolean)
        Dim a As Integer = address - 1
        SyncLock Me
            Send(&HB2, CByte((a >> 1) And &H7F), CByte(&H40 Or (a And 1) << 5 Or If(isOn, &H10, 0) Or ((a >> 8) And &HF)), 0)
        End SyncLock
        Show(String.Format("sensor {0}: {1}", address, If(isOn, "on", "off")))
    End Sub

    ''' <summary>The station's go and stop keys: global power on or off on the bus.</summary>
    Public Overrides Sub SetPower(ByVal isOn As Boolean)
        SyncLock Me
            Power = isOn
            If isOn Then Paused = False
            Send(If(isOn, &H83, &H82), 0)
        End SyncLock
        Show("power " & If(isOn, "on", "off"))
    End Sub

End Class
