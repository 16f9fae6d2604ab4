' Stand-in for a DDW command station (see Program.vb): an SRCP 0.8 server on TCP (default port
' 12345), not a device. Command sessions change and query its state (power, locos GL, accessories
' GA, feedback inputs FB, CVs SM); info sessions get every change pushed as an INFO line.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class DdwStation
    Inherits Station

    Private ReadOnly Port As Integer = 12345
    ''' <summary>The bus the program asked the description of; console changes are pushed on it.</summary>
    Private Bus As String = "2"
    Private Power As Boolean
    ''' <summary>Loco address -> dir, speed, speed steps, F0...</summary>
    Private ReadOnly Locos As New Dictionary(Of String, String())
    ''' <summary>"address port" -> value</summary>
    Private ReadOnly Accessories As New Dictionary(Of String, String)
    Private ReadOnly Inputs As New Dictionary(Of Integer, Boolean)
    ''' <summary>"decoder cv" -> value; decoder 0 is the one on the programming track.</summary>
    Private ReadOnly CVs As New Dictionary(Of String, String)
    Private ReadOnly InfoSessions As New List(Of StreamWriter)
    Private Sessions As Integer

    Public Sub New(ByVal args() As String)
        If args.Length > 1 Then Port = CInt(args(1))
    End Sub

    Public Overrides Sub Start()
        Listen(Port, AddressOf Session)
        Show("DDW (SRCP 0.8) on port " & Port)
    End Sub

    Private Shared Sub Send(ByVal w As StreamWriter, ByVal line As String)
        w.WriteLine((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalSeconds.ToString("0.000", Globalization.CultureInfo.InvariantCulture) & " " & line)
    End Sub

    ''' <summary>One connection: the handshake, then commands, or (info mode) pushed lines only.</summary>
    Private Sub Session(ByVal client As Object)
        Dim id As Integer = Threading.Interlocked.Increment(Sessions)
        Dim s As NetworkStream = DirectCast(client, TcpClient).GetStream
        Dim r As New StreamReader(s, Text.Encoding.ASCII)
        Dim w As New StreamWriter(s, Text.Encoding.ASCII) With {.NewLine = vbLf, .AutoFlush = True}
        Dim info As Boolean
        Try
            w.WriteLine("DccStations DDW stand-in; SRCP 0.8")
            Do
                Dim line As String = r.ReadLine
                If line Is Nothing Then Exit Do
                Show(id & " < " & line)
                Dim t() As String = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim reply As String
                Dim go As Boolean = t.Length = 1 AndAlso t(0) = "GO"
                If t.Length = 4 AndAlso t(1) = "CONNECTIONMODE" Then
                    info = t(3) = "INFO"
                    reply = "202 OK CONNECTIONMODE"
                ElseIf go Then
                    reply = "200 OK GO " & id
                Else
                    reply = Answer(t)
                End If
                Show(id & " > " & reply)
                SyncLock InfoSessions
                    Send(w, reply)
                    If info AndAlso go Then InfoSessions.Add(w) : InfoState(w)
                End SyncLock
            Loop
        Catch ex As IOException
        End Try
        SyncLock InfoSessions
            InfoSessions.Remove(w)
        End SyncLock
        DirectCast(client, TcpClient).Close()
        Show(id & " closed")
    End Sub

    ''' <summary>What a new info session is told first: power and the inputs that are on.</summary>
    Private Sub InfoState(ByVal w As StreamWriter)
        Send(w, "100 INFO " & Bus & " POWER " & If(Power, "ON", "OFF"))
        For Each i As KeyValuePair(Of Integer, Boolean) In Inputs
            If i.Value Then Send(w, "100 INFO " & Bus & " FB " & i.Key & " 1")
        Next
    End Sub

    ''' <summary>A line to every info session.</summary>
    Private Sub Push(ByVal line As String)
        SyncLock InfoSessions
            Show("info > " & line)
            For Each w As StreamWriter In InfoSessions.ToArray
                Try
                    Send(w, line)
                Catch ex As IOException
                    InfoSessions.Remove(w)
                End Try
            Next
        End SyncLock
    End Sub

    ''' <summary>The reply to one command (without its time stamp).</summary>
    Private Function Answer(ByVal t() As String) As String
        If t.Length < 3 Then Return "410 ERROR unknown command"
        If t(0) = "SET" AndAlso t(1) = "PROTOCOL" Then Return "201 OK PROTOCOL SRCP"
        Dim b As String = t(1)
        Try
            SyncLock InfoSessions
                Select Case t(2)
                    Case "DESCRIPTION"
                        Bus = b
                        Return "100 INFO " & b & " DESCRIPTION GL GA FB POWER SM"
                    Case "POWER"
                        If t(0) = "GET" Then Return "100 INFO " & b & " POWER " & If(Power, "ON", "OFF")
                        If t(0) = "SET" Then SetPower(t(3) = "ON")
                        Return "200 OK"
                    Case "FB"
                        If t(0) = "GET" Then Return "100 INFO " & b & " FB " & t(3) & " " & If(Inputs.ContainsKey(CInt(t(3))) AndAlso Inputs(CInt(t(3))), "1", "0")
                        Return "200 OK"
                    Case "GL"
                        Dim a As String = t(3)
                        If t(0) = "INIT" Then
                            If Not Locos.ContainsKey(a) Then
                                Dim l(2 + CInt(t(7))) As String
                                For i As Integer = 0 To l.Length - 1 : l(i) = "0" : Next
                                l(0) = "1" : l(2) = t(6)
                                Locos(a) = l
                            End If
                            Push("101 INFO " & b & " GL " & String.Join(" ", t, 3, t.Length - 3))
                        ElseIf t(0) = "SET" Then
                            Locos(a) = t.Skip(4).ToArray
                            Push("100 INFO " & b & " GL " & a & " " & String.Join(" ", Locos(a)))
                        ElseIf Locos.ContainsKey(a) Then
                            Return "100 INFO " & b & " GL " & a & " " & String.Join(" ", Locos(a))
                        Else
                            Return "416 ERROR no data"
                        End If
                        Return "200 OK"
                    Case "GA"
                        Dim a As String = t(3)
                        If t(0) = "INIT" Then
                            For p As Integer = 0 To 1
                                If Not Accessories.ContainsKey(a & " " & p) Then Accessories(a & " " & p) = "0"
                            Next
                        ElseIf t(0) = "SET" Then
                            SetAccessory(b, a, t(4), t(5))
                            If t.Length > 6 AndAlso CInt(t(6)) > 0 Then
                                Threading.Tasks.Task.Delay(CInt(t(6))).ContinueWith(Sub(x) SetAccessory(b, a, t(4), "0"))
                            End If
                        ElseIf Accessories.ContainsKey(a & " " & t(4)) Then
                            Return "100 INFO " & b & " GA " & a & " " & t(4) & " " & Accessories(a & " " & t(4))
                        Else
                            Return "416 ERROR no data"
                        End If
                        Return "200 OK"
                    Case "SM"
                        ' GET <bus> SM <decoder> CV <cv>: the program reads the value as the fourth word.
                        Dim cv As String = If(t.Length > 5, t(3) & " " & t(5), "")
                        If t(0) = "GET" Then
                            If Not CVs.ContainsKey(cv) Then Return "416 ERROR no data"
                            Return "100 INFO " & CVs(cv)
                        End If
                        If t(0) = "SET" Then CVs(cv) = t(6)
                        Return "200 OK"
                End Select
            End SyncLock
        Catch ex As IndexOutOfRangeException
            Return "419 ERROR list too short"
        Catch ex As InvalidCastException
            Return "412 ERROR wrong value"
        End Try
        Return "422 ERROR unsupported device group"
    End Function

    Private Sub SetAccessory(ByVal b As String, ByVal a As String, ByVal port As String, ByVal value As String)
        SyncLock InfoSessions
            Accessories(a & " " & port) = value
            Push("100 INFO " & b & " GA " & a & " " & port & " " & value)
        End SyncLock
    End Sub

    Public Overrides Sub SetFeedback(ByVal address As Integer, ByVal isOn As Boolean)
        SyncLock InfoSessions
            Inputs(address) = isOn
            Push("100 INFO " & Bus & " FB " & address & " " & If(isOn, "1", "0"))
        End SyncLock
    End Sub

    Public Overrides Sub SetPower(ByVal isOn As Boolean)
        SyncLock InfoSessions
            Power = isOn
            Push("100 INFO " & Bus & " POWER " & If(isOn, "ON", "OFF"))
        End SyncLock
    End Sub
End Class
