' Serial Lenz transport built on CommBase. The base class drives the port with the settings
' returned by CommSettings. Open copies the port name and baud rate from LenzSystem into those
' settings before opening. Every received byte is raised alone through DataReceived, and receive
' errors from the base are passed on through ErrorReceived.
Imports JH.CommBase

Namespace Lenz
Public Class Lenz_RS232
    Inherits JH.CommBase.CommBase
    Implements ILenzSubdriver

    ' Otwarty zestaw parametrów komunikacyjnych
    Private Class LenzCommSettings
        Inherits CommBase.CommBaseSettings
        Public Sub New()
            ' Defaults are COM1 at 19200 baud with CTS/RTS handshake, 8 data bits, no parity and
            ' one stop bit. Open replaces the port and baud rate.
            SetStandard("COM1", 19200, CommBase.Handshake.CtsRts)
            AutoReopen = True
            DataBits = 8
            Parity = CommBase.Parity.none
            StopBits = CommBase.StopBits.one
            SendTimeoutMultiplier = CType(1000, UInt32)
            Port = "COM1"
        End Sub
    End Class

    Private ParametryCom As New LenzCommSettings

    Public Event DataReceived(ReadBuff() As Byte, len As Integer) Implements ILenzSubdriver.DataReceived
    Public Event ErrorReceived(e As System.Exception) Implements ILenzSubdriver.ErrorReceived

    Public Sub Open(Params As Lenz.LenzSystem) Implements ILenzSubdriver.Open
        ' These are set before MyBase.Open so the open uses them instead of the COM1/19200
        ' defaults.
        ParametryCom.Port = Params.PortName
        ParametryCom.BaudRate = Params.BaudRate
        MyBase.Open()
    End Sub

    Public Sub Close() Implements ILenzSubdriver.Close
        MyBase.Close()
    End Sub

    Public Sub Write(Buff() As Byte, len As Integer) Implements ILenzSubdriver.Write
        Send(Buff, len)
    End Sub

    Public Function IsOpen() As Boolean Implements ILenzSubdriver.IsOpen
        Return Online
    End Function

    Protected Overrides Function CommSettings() As CommBase.CommBaseSettings
        Return ParametryCom
    End Function

    Protected Overrides Sub OnRxChar(ch As Byte)
        ' A new one-byte array is made per character, so consumers see a stream of calls that each
        ' have len 1.
        Dim Buff(0) As Byte
        Buff(0) = ch
        RaiseEvent DataReceived(Buff, 1)
    End Sub

    Protected Overrides Sub OnRxException(e As System.Exception)
        RaiseEvent ErrorReceived(e)
    End Sub

End Class
End Namespace
