' Stand-in for the third-party LocoNet library RRAutoLib.Loconet: LoconetService, the link to a
' LocoNet interface (LocoBuffer, Intellibox, MS100) on a serial port. A writer thread sends the
' queued packets (priority ones first); the port's reader thread cuts the received bytes into
' packets, marks the echoes of what was sent, hands a request's Tag on to its response and
' raises RxPacketOnWorkerThread.
Imports System.Threading

Namespace Loconet

    Public Class LoconetService

        Public Property ComPort As ComPort = ComPort.Com1
        Public Property BaudRate As BaudRate = BaudRate.bd57600

        ''' <summary>Every received packet, echoes included, on the reader thread.</summary>
        Public Event RxPacketOnWorkerThread(ByVal p As Packet)

        Private Line As SerialLine
        Private Writer As Thread
        Private Running As Boolean
        Private ReadOnly Queue As New Queue(Of Packet)
        Private ReadOnly PriorityQueue As New Queue(Of Packet)
        ' Sent packets whose echo has not come back, and requests whose response has not.
        Private ReadOnly Sent As New List(Of Packet)
        Private ReadOnly Waiting As New List(Of Packet)
        Private RxBuf(127) As Byte
        Private RxLen, RxNeed As Integer

        ''' <summary>Opens the port COMn; returns the error, or Nothing.</summary>
        Public Function Start() As Exception
            [Stop]()
            Try
                Line = New SerialLine(Me)
                Line.Open()
            Catch ex As Exception
                Line = Nothing
                Return ex
            End Try
            Running = True
            Writer = New Thread(AddressOf WriteLoop) With {.IsBackground = True, .Name = "LocoNet writer"}
            Writer.Start()
            Return Nothing
        End Function

        Public Sub [Stop]()
            SyncLock Queue
                Running = False
                Queue.Clear()
                PriorityQueue.Clear()
                Monitor.PulseAll(Queue)
            End SyncLock
            If Writer IsNot Nothing Then Writer.Join(2000)
            Writer = Nothing
            If Line IsNot Nothing Then Line.Close()
            Line = Nothing
            SyncLock Sent
                Sent.Clear()
                Waiting.Clear()
            End SyncLock
        End Sub

        Public Sub TxPacket(ByVal p As Packet)
            Enqueue(Queue, p)
        End Sub

        Public Sub TxPriorityPacket(ByVal p As Packet)
            Enqueue(PriorityQueue, p)
        End Sub

        Private Sub Enqueue(ByVal q As Queue(Of Packet), ByVal p As Packet)
            SyncLock Queue
                q.Enqueue(p)
                Monitor.PulseAll(Queue)
            End SyncLock
        End Sub

        Private Sub WriteLoop()
            Do
                Dim p As Packet
                SyncLock Queue
                    Do While Running AndAlso Queue.Count = 0 AndAlso PriorityQueue.Count = 0
                        Monitor.Wait(Queue)
                    Loop
                    If Not Running Then Return
                    p = If(PriorityQueue.Count > 0, PriorityQueue.Dequeue, Queue.Dequeue)
                End SyncLock
                Dim raw() As Byte = p.GetBytes
                SyncLock Sent
                    p.SentAt = Now
                    Sent.Add(p)
                    If p.NeedsPacketResponse Then Waiting.Add(p)
                End SyncLock
                Try
                    Line.Send(raw, raw.Length)
                Catch ex As Exception
                    ' Nothing to report it to: the packet is lost, and whoever waits for it times out.
                    Continue Do
                End Try
                If Not p.NeedsPacketResponse AndAlso p.CallBackOnRequest IsNot Nothing Then p.CallBackOnRequest.Invoke(p)
            Loop
        End Sub

        ''' <summary>
        ''' A byte with bit 7 set starts a packet; its length comes from opcode bits 6-5 (2, 4, 6
        ''' bytes, or the count in the second byte).
        ''' </summary>
        Private Sub RxByte(ByVal ch As Byte)
            If (ch And &H80) <> 0 Then
                RxLen = 0
                RxNeed = {2, 4, 6, 0}((ch >> 5) And 3)
            ElseIf RxLen = 0 Then
                Return
            End If
            RxBuf(RxLen) = ch
            RxLen += 1
            If RxLen = 2 AndAlso RxNeed = 0 Then RxNeed = ch
            If RxNeed = 0 OrElse RxLen < RxNeed Then Return
            Dim raw() As Byte = RxBuf.Take(RxLen).ToArray
            RxLen = 0
            If raw.Aggregate(Function(x, y) x Xor y) <> &HFF Then Return
            Received(raw)
        End Sub

        Private Sub Received(ByVal raw() As Byte)
            Dim p As Packet = Nothing
            Dim request As Packet = Nothing
            SyncLock Sent
                Sent.RemoveAll(Function(x) (Now - x.SentAt).TotalSeconds > 2)
                Waiting.RemoveAll(Function(x) (Now - x.SentAt).TotalSeconds > 5)
                Dim echo As Packet = Sent.Find(Function(x) x.b.SequenceEqual(raw))
                Sent.Remove(echo)
                p = Packet.Parse(raw, echo IsNot Nothing)
                If echo Is Nothing Then
                    request = Waiting.Find(Function(x) x.IsResponse(p))
                    If request IsNot Nothing Then
                        Waiting.Remove(request)
                        p.Tag = request.Tag
                    End If
                End If
            End SyncLock
            RaiseEvent RxPacketOnWorkerThread(p)
            If request IsNot Nothing AndAlso request.CallBackOnRequest IsNot Nothing Then request.CallBackOnRequest.Invoke(p)
        End Sub

        Private Class SerialLine
            Inherits JH.CommBase.CommBase
            Private ReadOnly Service As LoconetService
            Private ReadOnly Settings As New CommBaseSettings

            Public Sub New(ByVal Service As LoconetService)
                Me.Service = Service
                ' The MS100 has no flow control; LocoBuffer and Intellibox use CTS/RTS.
                Settings.SetStandard("COM" & CInt(Service.ComPort), Service.BaudRate, If(Service.BaudRate = BaudRate.bd16457, Handshake.None, Handshake.CtsRts))
            End Sub

            Protected Overrides Function CommSettings() As CommBaseSettings
                Return Settings
            End Function

            Protected Overrides Sub OnRxChar(ByVal ch As Byte)
                Service.RxByte(ch)
            End Sub
        End Class

    End Class

End Namespace
