' Stand-in for an ECoS command station (see Program.vb): its text protocol on TCP (default port
' 15471), not a device. Its objects: 1 (the station: status GO or STOP), the locos given at its start
' as <addr>=<name> (ids 1000...), the switches the program sets (ids 20000..., one per accessory
' address, made on first use) and 4 S88 modules of 16 inputs (ids 100...: input n of the console is
' module (n-1)\16+1, port (n-1) mod 16). Each command is answered <REPLY cmd> ... <END 0 (OK)>;
' each change goes to every connection as an <EVENT id> block.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Answers ECoS text-protocol commands over TCP from a table of objects and their attributes, and
''' every read or change of that table is done under a lock on it. A real ECoS sends an object's
''' events only to connections that asked for them with request(id, view). This stub instead writes
''' each event block to every open connection.
''' </summary>
Public Class ECoSStation
    Inherits Station

    Private ReadOnly Port As Integer = 15471
    ''' <summary>Object id -> attribute -> the text between its brackets (func[n] -> "n, 0|1").</summary>
    Private ReadOnly Objects As New SortedDictionary(Of Integer, Dictionary(Of String, String))
    Private ReadOnly Clients As New List(Of StreamWriter)

    Public Sub New(ByVal args() As String)
        Objects(1) = New Dictionary(Of String, String) From {{"status", "STOP"}, {"ProtocolVersion", "0.1"}, {"ApplicationVersion", "1.0"}, {"HardwareVersion", "1.0"}}
        For i As Integer = 1 To args.Length - 1
            Dim a() As String = args(i).Split("="c)
            If a.Length = 1 Then Port = CInt(a(0)) : Continue For
            Dim l As New Dictionary(Of String, String) From {{"addr", a(0)}, {"name", """" & a(1) & """"}, {"protocol", "DCC128"}, {"speedstep", "0"}, {"dir", "0"}}
            For f As Integer = 0 To 28 : l("func[" & f & "]") = f & ", 0" : Next
            Objects(999 + Objects.Count) = l
        Next
        For Each m As Integer In {10, 11, 26}
            Objects(m) = New Dictionary(Of String, String)
        Next
        For m As Integer = 100 To 103
            Objects(m) = New Dictionary(Of String, String) From {{"ports", "16"}, {"state", "0x0"}}
        Next
    End Sub

    Public Overrides Sub Start()
        Listen(Port, AddressOf Session)
        Show("ECoS on port " & Port)
    End Sub

    Private Sub Session(ByVal client As Object)
        Dim s As NetworkStream = DirectCast(client, TcpClient).GetStream
        Dim r As New StreamReader(s, Text.Encoding.UTF8)
        Dim w As New StreamWriter(s, New Text.UTF8Encoding(False)) With {.AutoFlush = True}
        SyncLock Objects
            Clients.Add(w)
        End SyncLock
        Try
            Do
                Dim cmd As String = r.ReadLine
                If cmd Is Nothing Then Exit Do
                cmd = cmd.Trim
                Show("< " & cmd)
                SyncLock Objects
                    w.Write(Answer(cmd))
                End SyncLock
            Loop
        Catch ex As IOException
        End Try
        SyncLock Objects
            Clients.Remove(w)
        End SyncLock
        DirectCast(client, TcpClient).Close()
        Show("closed")
    End Sub

    ''' <summary>"set(1000, func[3, 1], dir[0])" -> set, 1000, func[3, 1], dir[0]</summary>
    Private Shared Function Words(ByVal cmd As String) As List(Of String)
        Dim w As New List(Of String)
        Dim p As Integer = cmd.IndexOf("("c)
        If p < 0 OrElse Not cmd.EndsWith(")") Then Return w
        w.Add(cmd.Substring(0, p))
        Dim depth As Integer, start As Integer = p + 1
        For i As Integer = start To cmd.Length - 1
            If cmd(i) = "["c Then depth += 1
            If cmd(i) = "]"c Then depth -= 1
            If depth = 0 AndAlso (cmd(i) = ","c OrElse cmd(i) = ")"c) Then
                w.Add(cmd.Substring(start, i - start).Trim)
                start = i + 1
            End If
        Next
        Return w
    End Function

    ''' <summary>"1000 func[3, 1]" for key "func[3]".</summary>
    Private Function Line(ByVal id As Integer, ByVal key As String) As String
        Return id & " " & Attribute(id, key)
    End Function

    Private Function Attribute(ByVal id As Integer, ByVal key As String) As String
        Return key.Split("["c)(0) & "[" & Objects(id)(key) & "]"
    End Function

    Private Shared Function Manager(ByVal id As Integer) As Integer
        If id >= 20000 Then Return 11
        If id >= 1000 Then Return 10
        If id >= 100 Then Return 26
        Return 0
    End Function

    Private Function Answer(ByVal cmd As String) As String
        Dim body As New Text.StringBuilder
        Dim err As String = "0 (OK)"
        Dim w As List(Of String) = Words(cmd)
        Dim id As Integer
        If w.Count < 2 OrElse Not Integer.TryParse(w(1), id) OrElse Not Objects.ContainsKey(id) Then
            err = "15 (unknown object)"
        Else
            Try
                Select Case w(0)
                    Case "get"
                        For Each a As String In w.Skip(2)
                            If a = "info" Then
                                body.AppendLine("1 ECoS")
                                For Each k As String In {"ProtocolVersion", "ApplicationVersion", "HardwareVersion"}
                                    body.AppendLine(Line(id, k))
                                Next
                            ElseIf Objects(id).ContainsKey(a) Then
                                body.AppendLine(Line(id, a))
                            Else
                                err = "11 (unknown option " & a & ")"
                            End If
                        Next
                    Case "queryObjects"
                        For Each o As Integer In Objects.Keys
                            If Manager(o) = id Then
                                body.Append(o)
                                For Each a As String In w.Skip(2)
                                    body.Append(" " & Attribute(o, a))
                                Next
                                body.AppendLine()
                            End If
                        Next
                    Case "set"
                        Change(id, w.Skip(2))
                    ' Here request and release are accepted and ignored, and the reply has an
                    ' empty body. A real ECoS grants or withdraws view or control of the object,
                    ' and refuses a set on a locomotive from a connection without control. This
                    ' stub lets any connection set any attribute.
                    Case "request", "release"
                    Case Else
                        err = "10 (unknown command)"
                End Select
            Catch ex As Exception
                err = "11 (" & ex.Message & ")"
            End Try
        End If
        Return "<REPLY " & cmd & ">" & vbLf & body.ToString.Replace(vbCrLf, vbLf) & "<END " & err & ">" & vbLf
    End Function

    ''' <summary>set(id, ...): keeps each value and tells every connection what changed.</summary>
    Private Sub Change(ByVal id As Integer, ByVal values As IEnumerable(Of String))
        Dim o As Dictionary(Of String, String) = Objects(id)
        Dim ev As New List(Of String)
        For Each a As String In values
            Dim name As String = a.Split("["c)(0)
            Dim v As String = If(a.Contains("["), a.Substring(name.Length + 1, a.Length - name.Length - 2), "")
            If id = 11 AndAlso name = "switch" Then
                SetSwitch(v.Substring(0, v.Length - 1), If(v.EndsWith("r"), "1", "0"))
            ElseIf id = 1 AndAlso (a = "go" OrElse a = "stop") Then
                o("status") = a.ToUpperInvariant : ev.Add(Line(id, "status"))
            ElseIf a = "stop" Then
                o("speedstep") = "0" : ev.Add(Line(id, "speedstep"))
            ElseIf name = "func" Then
                name = "func[" & v.Split(","c)(0).Trim & "]"
                o(name) = v : ev.Add(Line(id, name))
            Else
                o(name) = v : ev.Add(Line(id, name))
            End If
        Next
        Push(id, ev)
    End Sub

    ''' <summary>The switch object of an accessory address, made on first use, goes to state 0 (g) or 1 (r).</summary>
    Private Sub SetSwitch(ByVal addr As String, ByVal state As String)
        Dim id As Integer = 20000
        Do While Objects.ContainsKey(id) AndAlso Objects(id)("addr") <> addr
            id += 1
        Loop
        If Not Objects.ContainsKey(id) Then
            Objects(id) = New Dictionary(Of String, String) From {{"addr", addr}, {"state", state}}
            Push(11, New List(Of String) From {"11 msg[LIST_CHANGED]"})
        End If
        Objects(id)("state") = state
        Push(id, New List(Of String) From {Line(id, "state")})
    End Sub

    ''' <summary>An event block to every connection.</summary>
    Private Sub Push(ByVal id As Integer, ByVal lines As List(Of String))
        If lines.Count = 0 Then Exit Sub
        Dim ev As String = "<EVENT " & id & ">" & vbLf & String.Join(vbLf, lines) & vbLf & "<END 0 (OK)>" & vbLf
        Show("event > " & ev.Replace(vbLf, " "))
        For Each w As StreamWriter In Clients.ToArray
            Try
                w.Write(ev)
            Catch ex As IOException
                Clients.Remove(w)
            End Try
        Next
    End Sub

    Public Overrides Sub SetFeedback(ByVal address As Integer, ByVal isOn As Boolean)
        Dim id As Integer = 100 + (address - 1) \ 16
        SyncLock Objects
            If address < 1 OrElse Not Objects.ContainsKey(id) Then Show("inputs are 1 to 64") : Exit Sub
            Dim v As Integer = Convert.ToInt32(Objects(id)("state").Substring(2), 16)
            Dim bit As Integer = 1 << ((address - 1) Mod 16)
            v = If(isOn, v Or bit, v And Not bit)
            Objects(id)("state") = "0x" & Hex(v)
            Push(id, New List(Of String) From {Line(id, "state")})
        End SyncLock
    End Sub

    Public Overrides Sub SetPower(ByVal isOn As Boolean)
        SyncLock Objects
            Change(1, {If(isOn, "go", "stop")})
        End SyncLock
    End Sub
End Class
