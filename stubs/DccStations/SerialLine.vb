' Part of the DCC station stand-ins (see Program.vb): the station's end of a serial pty (socat's
' second pty), whose bytes are handed one by one to the station on a thread of its own.
Public Class SerialLine
    ' Read and written through two streams: Mono's FileStream, read and then written, writes the
    ' bytes read again.
    Private ReadOnly Reader, Writer As IO.Stream
    Private ReadOnly Take As Action(Of Byte)

    Public Sub New(ByVal path As String, ByVal take As Action(Of Byte))
        Reader = OpenSerial(path)
        Writer = OpenSerial(path)
        Me.Take = take
    End Sub

    ''' <summary>Starts handing the bytes read to take, until the line is lost.</summary>
    Public Sub Start()
        Dim t As New Threading.Thread(AddressOf ReadLoop) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub ReadLoop()
        Do
            Dim c As Integer
            Try
                c = Reader.ReadByte
            Catch ex As IO.IOException
                c = -1
            End Try
            If c < 0 Then Station.Show("line closed") : Return
            Take(CByte(c))
        Loop
    End Sub

    Public Sub Write(ByVal b() As Byte)
        Writer.Write(b, 0, b.Length)
        Writer.Flush()
    End Sub
End Class
