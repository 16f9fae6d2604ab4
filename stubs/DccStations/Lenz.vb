' Stand-in for a Lenz XpressNet command station with its PC interface (see Program.vb), for the
' program's Lenz system (WelraTix Lenz/): not a device, it answers what that code sends, in the
' form that code reads. "lenz net [port]" is an LI-Net on TCP (default 5550, this machine only);
' "lenz li101f <pty>" and "lenz liusb <pty>" are the serial interfaces on the station's end of a
' pty pair. LI-Net and LIUSB frames start with FF FE (FF FD for broadcasts), LI101F frames are bare;
' every frame ends with its XOR byte. It keeps power, locos (steps, speed, direction, F0-F28),
' accessory and feedback inputs (8 bits an address, as read by 42) and the programming track's
' CVs, acknowledges with 01 04 and broadcasts 61 01 / 61 00 / 81 00 / 61 02, 42 (feedback) and
' E3 40 (a loco taken over by another LI-Net client).
Public Class LenzStation
    Inherits Station

    Private ReadOnly Kind As String
    Private ReadOnly Where As String
    Private ReadOnly Prefixed As Boolean
    Private ReadOnly Clients As New List(Of IO.Stream)

    ''' <summary>The status byte of 62 22: 1 power off, 2 emergency stop, 8 service mode.</summary>
    Private Status As Byte = 1
    ''' <summary>Address: step mode (0 14, 1 27, 2 28, 4 128), speed byte (80 = forward), F0-F4 (F0 in bit 4), F5-F12, F13-F20, F21-F28.</summary>
    Private ReadOnly Locos As New Dictionary(Of Integer, Byte())
    Private ReadOnly Owners As New Dictionary(Of Integer, IO.Stream)
    ''' <summary>Addresses 0-63 accessory decoders (two bits a turnout: 01 output 0, 10 output 1), 64-255 feedback modules.</summary>
    Private ReadOnly Inputs(255) As Byte
    Private ReadOnly CVs As New Dictionary(Of Integer, Byte)
    ''' <summary>The 63 1x cv value frame that 21 10 returns after a service-mode read or write.</summary>
    Private ProgResult() As Byte

    Public Sub New(ByVal args() As String)
        Kind = If(args.Length > 1, args(1).ToLowerInvariant, "net")
        Where = If(args.Length > 2, args(2), "5550")
        Prefixed = Kind <> "li101f"
    End Sub

    Public Overrides Sub Start()
        If Kind = "net" Then
            Listen(CInt(Where), Sub(c)
                                    Show("client connected")
                                    Serve(DirectCast(c, Net.Sockets.TcpClient).GetStream)
                                End Sub)
        ElseIf Kind = "li101f" OrElse Kind = "liusb" Then
            Dim s As IO.Stream = OpenSerial(Where)
            Run(Sub() Serve(s))
        Else
            Throw New ArgumentException("lenz net [port] | lenz li101f <pty> | lenz liusb <pty>")
        End If
        Show("lenz " & Kind & " on " & Where)
    End Sub

    Private Shared Sub Run(ByVal work As Threading.ThreadStart)
        Dim t As New Threading.Thread(work)
        t.IsBackground = True
        t.Start()
    End Sub

    ''' <summary>Reads frames from one client until it goes; a frame with a wrong XOR byte gets 01 01.</summary>
    Private Sub Serve(ByVal s As IO.Stream)
        SyncLock Me
            Clients.Add(s)
        End SyncLock
        Dim f As New List(Of Byte)
        Dim b(255) As Byte
        Try
            Do
                Dim n As Integer = s.Read(b, 0, b.Length)
                If n <= 0 Then Exit Do
                For i As Integer = 0 To n - 1
                    If Prefixed AndAlso f.Count = 0 AndAlso b(i) <> &HFF Then Continue For
                    If Prefixed AndAlso f.Count = 1 AndAlso b(i) <> &HFE Then f.Clear() : Continue For
                    f.Add(b(i))
                    Dim h As Integer = If(Prefixed, 2, 0)
                    If f.Count > h AndAlso f.Count = h + (f(h) And 15) + 2 Then
                        Dim m() As Byte = f.GetRange(h, f.Count - h - 1).ToArray
                        f.Clear()
                        SyncLock Me
                            Show("< " & Hex(m))
                            If Xor8(m) <> b(i) Then
                                Show("wrong XOR byte")
                                Send(s, False, &H1, &H1)
                            Else
                                Handle(s, m)
                            End If
                        End SyncLock
                    End If
                Next
            Loop
        Catch ex As Exception
            Show("client error: " & ex.Message)
        End Try
        SyncLock Me
            Clients.Remove(s)
        End SyncLock
        Show("client gone")
    End Sub

    ''' <summary>One frame (header and data) from client s.</summary>
    Private Sub Handle(ByVal s As IO.Stream, ByVal m() As Byte)
        Dim a As Integer
        Select Case m(0)
            Case &H21
                Select Case m(1)
                    Case &H24
                        Show("status asked: " & Status.ToString("x2"))
                        Send(s, False, &H62, &H22, Status)
                    Case &H81 : Send(s, False, &H1, &H4) : SetPower(True)
                    Case &H80 : Send(s, False, &H1, &H4) : SetPower(False)
                    Case &H10
                        If ProgResult Is Nothing Then
                            Show("programming result asked: none")
                            Send(s, False, &H61, &H13)
                        Else
                            Show("programming result: CV " & CvNo(ProgResult(2)) & " = " & ProgResult(3))
                            Send(s, False, ProgResult)
                        End If
                    Case Else : Unknown(s, m)
                End Select
            Case &H80
                Send(s, False, &H1, &H4)
                Status = 2
                For Each l As Byte() In Locos.Values
                    l(1) = l(1) And &H80
                Next
                Show("emergency stop")
                Broadcast(&H81, &H0)
            Case &H22, &H23
                ' 22 15|14 cv reads, 23 16|17 cv val writes on the programming track.
                Dim cv As Integer = CvNo(m(2))
                If m(0) = &H23 Then CVs(cv) = m(3)
                Dim v As Byte = 0
                CVs.TryGetValue(cv, v)
                ProgResult = New Byte() {&H63, If(m(1) = &H15 OrElse m(1) = &H16, &H14, &H10), m(2), v}
                Status = 8
                Show("CV " & cv & If(m(0) = &H23, " written = ", " read = ") & v)
                Broadcast(&H61, &H2)
            Case &HE3
                If m(1) <> 0 Then Unknown(s, m) : Return
                a = Address(m(2), m(3))
                Dim l() As Byte = Loco(a)
                Dim o As IO.Stream = Nothing
                Dim busy As Byte = If(Owners.TryGetValue(a, o) AndAlso o IsNot s AndAlso Clients.Contains(o), &H8, &H0)
                Show("loco " & a & " asked")
                Send(s, False, &HE4, l(0) Or busy, l(1), l(2), l(3))
            Case &HE4
                a = Address(m(2), m(3))
                Dim l() As Byte = Loco(a)
                Select Case m(1)
                    Case &H10, &H11, &H12, &H13
                        l(0) = If(m(1) = &H13, 4, m(1) And 3) : l(1) = m(4)
                        Show("loco " & a & " speed " & Speed(l) & If((l(1) And &H80) <> 0, " forward", " backward"))
                    Case &H20 : l(2) = m(4) And &H1F
                    Case &H21 : l(3) = (l(3) And &HF0) Or (m(4) And &HF)
                    Case &H22 : l(3) = (l(3) And &HF) Or ((m(4) And &HF) << 4)
                    Case &H23, &HF3 : l(4) = m(4)
                    Case &H28, &HF8 : l(5) = m(4)
                    Case Else : Unknown(s, m) : Return
                End Select
                If m(1) >= &H20 Then Show("loco " & a & " functions on:" & FunctionsOn(l))
                Send(s, False, &H1, &H4)
                Dim o As IO.Stream = Nothing
                If Owners.TryGetValue(a, o) AndAlso o IsNot s AndAlso Clients.Contains(o) Then
                    Show("loco " & a & " taken over")
                    Send(o, True, &HE3, &H40, m(2), m(3))
                End If
                Owners(a) = s
            Case &HE6
                Show("loco " & Address(m(2), m(3)) & " on main: CV " & (((m(4) And 3) << 8) + m(5) + 1) & " = " & m(6))
                Send(s, False, &H1, &H4)
            Case &H42
                Send(s, False, &H42, m(1), InputsByte(m(1), m(2) And 1))
            Case &H52
                a = m(1)
                Dim pair As Integer = (m(2) >> 1) And 3
                Show("turnout " & (a * 4 + pair + 1) & " output " & (m(2) And 1) & If((m(2) And 8) <> 0, " on", " off"))
                Send(s, False, &H1, &H4)
                If (m(2) And 8) <> 0 Then
                    Inputs(a) = (Inputs(a) And Not (3 << (pair * 2))) Or ((1 + (m(2) And 1)) << (pair * 2))
                    Broadcast(&H42, CByte(a), InputsByte(a, pair \ 2))
                End If
            Case Else
                Unknown(s, m)
        End Select
    End Sub

    Private Sub Unknown(ByVal s As IO.Stream, ByVal m() As Byte)
        Show("unknown command: " & Hex(m))
        Send(s, False, &H61, &H82)
    End Sub

    ''' <summary>A feedback input n = module address * 8 + input (1-8), as the program shows them: fb 513 is module 65 input 1.</summary>
    Public Overrides Sub SetFeedback(ByVal address As Integer, ByVal isOn As Boolean)
        SyncLock Me
            Dim a As Integer = (address - 1) \ 8, bit As Integer = (address - 1) Mod 8
            If isOn Then Inputs(a) = Inputs(a) Or (1 << bit) Else Inputs(a) = Inputs(a) And Not (1 << bit)
            Show("feedback " & address & " (module " & (a + 1) & " input " & (bit + 1) & If(isOn, ") on", ") off"))
            Broadcast(&H42, CByte(a), InputsByte(a, bit \ 4))
        End SyncLock
    End Sub

    Public Overrides Sub SetPower(ByVal isOn As Boolean)
        SyncLock Me
            If isOn Then
                If Status = 8 Then ProgResult = Nothing
                Status = 0
                Show("power on")
                Broadcast(&H61, &H1)
            Else
                Status = 1
                Show("power off")
                Broadcast(&H61, &H0)
            End If
        End SyncLock
    End Sub

    ''' <summary>The data byte of a 42 frame: type (accessory decoder 20, feedback module 40), nibble in bit 4, its four inputs.</summary>
    Private Function InputsByte(ByVal a As Integer, ByVal nibble As Integer) As Byte
        Return If(a < 64, &H20, &H40) Or (nibble << 4) Or ((Inputs(a) >> (nibble * 4)) And &HF)
    End Function

    Private Function Loco(ByVal a As Integer) As Byte()
        If Not Locos.ContainsKey(a) Then Locos(a) = New Byte() {2, &H80, 0, 0, 0, 0}
        Return Locos(a)
    End Function

    Private Shared Function Address(ByVal h As Byte, ByVal l As Byte) As Integer
        Return ((h And &H3F) << 8) + l
    End Function

    Private Shared Function CvNo(ByVal b As Byte) As Integer
        Return If(b = 0, 256, b)
    End Function

    ''' <summary>The speed step of a loco as the program codes it, or "emergency stop".</summary>
    Private Shared Function Speed(ByVal l() As Byte) As String
        Dim r As Integer = l(1) And If(l(0) = 4, &H7F, &HF)
        If r = 1 Then Return "emergency stop"
        Dim v As Integer = r - 1
        If l(0) = 1 OrElse l(0) = 2 Then v = ((r << 1) Or ((l(1) >> 4) And 1)) - 3
        Return Math.Max(v, 0) & " of " & New Integer() {14, 27, 28, 0, 126}(l(0))
    End Function

    Private Shared Function FunctionsOn(ByVal l() As Byte) As String
        Dim t As String = If((l(2) And &H10) <> 0, " F0", "")
        For f As Integer = 1 To 28
            Dim i As Integer = If(f <= 4, 2, (f + 11) \ 8 + 1), bit As Integer = If(f <= 4, f - 1, (f - 5) Mod 8)
            If (l(i) And (1 << bit)) <> 0 Then t &= " F" & f
        Next
        Return t
    End Function

    ''' <summary>Writes a frame with its prefix and XOR byte to one client (a reply, or a broadcast).</summary>
    Private Sub Send(ByVal s As IO.Stream, ByVal isBroadcast As Boolean, ByVal ParamArray m() As Byte)
        Dim f As New List(Of Byte)
        If Prefixed Then f.AddRange(New Byte() {&HFF, If(isBroadcast, &HFD, &HFE)})
        f.AddRange(m)
        f.Add(Xor8(m))
        Try
            s.Write(f.ToArray, 0, f.Count)
            s.Flush()
        Catch ex As Exception
            Show("send error: " & ex.Message)
        End Try
    End Sub

    Private Sub Broadcast(ByVal ParamArray m() As Byte)
        For Each s As IO.Stream In Clients.ToArray
            Send(s, True, m)
        Next
    End Sub

    Private Shared Function Xor8(ByVal m() As Byte) As Byte
        Dim x As Byte = 0
        For i As Integer = 0 To m.Length - 1
            x = x Xor m(i)
        Next
        Return x
    End Function

    Private Shared Function Hex(ByVal m() As Byte) As String
        Return BitConverter.ToString(m).Replace("-", " ")
    End Function
End Class
