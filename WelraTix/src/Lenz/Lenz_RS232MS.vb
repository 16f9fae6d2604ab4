' Serial Lenz transport using System.IO.Ports.SerialPort. Open creates a new port from the
' LenzSystem name and baud rate, hooks its data and error events, and opens it. Received bytes are
' drained into a fresh array and raised through DataReceived. Port errors become
' ApplicationException messages through ErrorReceived. Close unhooks and disposes the port and
' clears SP, which IsOpen checks.
Namespace Lenz
Public Class Lenz_RS232MS
    Implements ILenzSubdriver

    Private SP As IO.Ports.SerialPort

    Public Event DataReceived(ReadBuff() As Byte, len As Integer) Implements ILenzSubdriver.DataReceived
    Public Event ErrorReceived(e As Exception) Implements ILenzSubdriver.ErrorReceived

    Public Sub Open(Params As Lenz.LenzSystem) Implements ILenzSubdriver.Open
        SP = New IO.Ports.SerialPort
        With SP
            .BaudRate = Params.BaudRate
            .PortName = Params.PortName
            .ReadTimeout = IO.Ports.SerialPort.InfiniteTimeout 'W CF jest bug w ".ReadTimeout = 10000" - ime overflow
            .Parity = IO.Ports.Parity.None
            .StopBits = IO.Ports.StopBits.One
        End With
        ' handle the DataReceived event
        AddHandler SP.DataReceived, AddressOf SerialPort_DataReceived
        ' handle the ErrorReceived Event
        AddHandler SP.ErrorReceived, AddressOf SerialPort_ErrorReceived
        ' Handlers are attached before opening, so no event from the open port is missed.
        SP.Open()
    End Sub

    Public Sub Close() Implements ILenzSubdriver.Close
        If SP IsNot Nothing Then
            SP.Close()
            RemoveHandler SP.DataReceived, AddressOf SerialPort_DataReceived
            RemoveHandler SP.ErrorReceived, AddressOf SerialPort_ErrorReceived
            SP.Dispose()
            SP = Nothing
        End If
    End Sub

    Public Sub Write(Buff() As Byte, len As Integer) Implements ILenzSubdriver.Write
        ' Requires a successful Open: while SP is Nothing, before Open or after Close, this call
        ' throws.
        SP.Write(Buff, 0, len)
    End Sub

    Public Function IsOpen() As Boolean Implements ILenzSubdriver.IsOpen
        Return SP IsNot Nothing AndAlso SP.IsOpen
    End Function

    Private Sub SerialPort_DataReceived(sender As Object, e As System.IO.Ports.SerialDataReceivedEventArgs)
        ' Events whose sender is not a SerialPort are ignored.
        Dim Port As IO.Ports.SerialPort = TryCast(sender, IO.Ports.SerialPort)
        If Port Is Nothing Then Return
        Dim dbLen As Integer
        Dim ReadBuffer() As Byte
        Try
            ' BytesToRead is sampled once and a new array of that size is allocated, so handlers
            ' may keep it. If the count is 0, ReDim to -1 gives an empty array and the event still
            ' fires with len 0.
            dbLen = Port.BytesToRead
            ReDim ReadBuffer(dbLen - 1)
            Port.Read(ReadBuffer, 0, dbLen)
        Catch ex As InvalidOperationException
            ' The port was closed while this event was being handled.
            Return
        End Try
        ' SerialPort raises DataReceived on a secondary thread, so subscribers run there.
        RaiseEvent DataReceived(ReadBuffer, dbLen)
    End Sub

    Private Sub SerialPort_ErrorReceived(sender As Object, e As System.IO.Ports.SerialErrorReceivedEventArgs)
        Dim Komunikat As String
        ' Each known SerialError value maps to a fixed message. Any other value falls to the
        ' generic text.
        Select Case e.EventType
            Case IO.Ports.SerialError.Frame
                Komunikat = "SerialPort: Frame error"
            Case IO.Ports.SerialError.Overrun
                Komunikat = "SerialPort: Overrun error"
            Case IO.Ports.SerialError.RXOver
                Komunikat = "SerialPort: RXOver error"
            Case IO.Ports.SerialError.RXParity
                Komunikat = "SerialPort: RXParity error"
            Case IO.Ports.SerialError.TXFull
                Komunikat = "SerialPort: TXFull error"
            Case Else
                Komunikat = "SerialPort: Unknown error"
        End Select
        RaiseEvent ErrorReceived(New ApplicationException(Komunikat))
    End Sub
End Class
End Namespace
