' Stand-in for the DCC command stations and feedback modules that the program drives (DDW/SRCP,
' ECoS, Lenz XpressNet, LocoNet, HSI-88): not a device, a small console program that plays one of
' them, chosen by its arguments, keeps its state and answers the program. Its console plays the
' layout's side: "fb <n> on|off" sets a feedback input, "stop" and "go" press the station's own keys.
'   DccStations ddw [port]
'   DccStations ecos [port] <addr>=<name> ...
'   DccStations lenz net [port] | lenz li101f <pty> | lenz liusb <pty>
'   DccStations loconet <pty>
'   DccStations hsi88 <pty>
Module Program

    Function Main(ByVal args() As String) As Integer
        Dim s As Station
        Select Case If(args.Length > 0, args(0).ToLowerInvariant, "")
            Case "ddw" : s = New DdwStation(args)
            Case "ecos" : s = New ECoSStation(args)
            Case "lenz" : s = New LenzStation(args)
            Case "loconet" : s = New LocoNetStation(args)
            Case "hsi88" : s = New Hsi88Station(args)
            Case Else
                Console.Error.WriteLine("DccStations ddw|ecos|lenz|loconet|hsi88 ...")
                Return 2
        End Select
        s.Start()
        Station.Show("ready")
        Do
            Dim l As String = Console.ReadLine()
            If l Is Nothing Then Exit Do
            Dim w() As String = l.Trim.ToLowerInvariant.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If w.Length = 0 Then Continue Do
            Select Case w(0)
                Case "fb" : If w.Length = 3 Then s.SetFeedback(CInt(w(1)), w(2) = "on")
                Case "go" : s.SetPower(True)
                Case "stop" : s.SetPower(False)
                Case "quit" : Exit Do
                Case Else : Station.Show("fb <n> on|off, go, stop, quit")
            End Select
        Loop
        Return 0
    End Function

    ''' <summary>
    ''' The station's end of a serial pseudo-terminal (e.g. socat's second pty), read and written
    ''' as a file; socat's raw,echo=0 sets it raw.
    ''' </summary>
    Function OpenSerial(ByVal path As String) As IO.Stream
        Return New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite, 1)
    End Function

End Module

''' <summary>One command station: started once, then driven from the console.</summary>
Public MustInherit Class Station
    Public MustOverride Sub Start()
    ''' <summary>A feedback input of the layout goes on or off.</summary>
    Public MustOverride Sub SetFeedback(ByVal address As Integer, ByVal isOn As Boolean)
    ''' <summary>The station's own go (True) or stop (False) key.</summary>
    Public MustOverride Sub SetPower(ByVal isOn As Boolean)

    ''' <summary>Listens on this machine's port; each client is served by session on a thread of its own.</summary>
    Protected Shared Sub Listen(ByVal port As Integer, ByVal session As Threading.ParameterizedThreadStart)
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, port)
        l.Start()
        Dim t As New Threading.Thread(Sub()
                                          Do
                                              Dim c As New Threading.Thread(session) With {.IsBackground = True}
                                              c.Start(l.AcceptTcpClient())
                                          Loop
                                      End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>A line on the console, e.g. what the station received.</summary>
    Public Shared Sub Show(ByVal text As String)
        SyncLock GetType(Station)
            Console.WriteLine(text)
        End SyncLock
    End Sub
End Class
