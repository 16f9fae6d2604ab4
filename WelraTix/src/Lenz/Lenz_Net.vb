' Carries Lenz traffic over TCP. Open connects to the configured address and port and starts an
' asynchronous read loop. Each completed read raises DataReceived with the shared buffer and byte
' count, then queues the next read. Close clears TcpKanal before closing, so a pending callback
' exits instead of reading. Write sends only while IsOpen holds.
Imports System.Net.Sockets

Namespace Lenz
Public Class Lenz_Net
    Implements ILenzSubdriver

    Private tcpClient As TcpClient
    Private TcpKanal As NetworkStream

    Public Sub Open(Params As Lenz.LenzSystem) Implements ILenzSubdriver.Open
        tcpClient = New TcpClient(Params.NetAddress, Params.NetPort)
        TcpKanal = tcpClient.GetStream()

        ' Reading starts at once, so data that arrives before any Write is still captured.
        TcpKanal.BeginRead(ReadBuff, 0, ReadBuff.Length, AddressOf ProcessReceiveResults, Nothing)
    End Sub

    ''' <summary>
    ''' Declared with upper bound 4096, so the array holds 4097 bytes. Every read reuses it, so a
    ''' handler that keeps data after the event must copy it.
    ''' </summary>
    Private ReadBuff(4096) As Byte
    Public Sub ProcessReceiveResults(ar As IAsyncResult)
        Try
            If TcpKanal Is Nothing Then Exit Sub
            Dim dblen As Integer = TcpKanal.EndRead(ar)
            ' A zero-length read means the remote side closed. The loop then stops without raising
            ' any event.
            If dblen <= 0 Then
                Exit Sub
            End If

            RaiseEvent DataReceived(ReadBuff, dblen)
            TcpKanal.BeginRead(ReadBuff, 0, ReadBuff.Length, AddressOf ProcessReceiveResults, Nothing)

        Catch ex As Exception
            ' Any failure, including EndRead on a stream that Close has already disposed, is
            ' reported here and ends the read loop.
            RaiseEvent ErrorReceived(ex)
        End Try
    End Sub

    Public Sub Close() Implements ILenzSubdriver.Close
        If TcpKanal IsNot Nothing Then
            Dim kanal As NetworkStream = TcpKanal
            ' Clearing the field before closing lets a callback still in flight see Nothing and
            ' return.
            TcpKanal = Nothing
            kanal.Flush()
            kanal.Close()
            kanal.Dispose()
        End If

        If tcpClient IsNot Nothing Then
            tcpClient.Close()
            tcpClient = Nothing
        End If
    End Sub

    Public Sub Write(Buff() As Byte, len As Integer) Implements ILenzSubdriver.Write
        If IsOpen() Then
            TcpKanal.Write(Buff, 0, len)
        End If
    End Sub

    Public Function IsOpen() As Boolean Implements ILenzSubdriver.IsOpen
        Return ((TcpKanal IsNot Nothing) AndAlso (tcpClient IsNot Nothing) AndAlso (tcpClient.Connected))
    End Function

    Public Event DataReceived(ReadBuff() As Byte, len As Integer) Implements ILenzSubdriver.DataReceived
    Public Event ErrorReceived(e As System.Exception) Implements ILenzSubdriver.ErrorReceived

End Class
End Namespace
