' Contract with a NoInit or Inited status property, plus Polacz and a Boolean-returning Rozlacz.
Namespace Loconet
    Public Interface IConnectDisconnect
        Enum Statuses As Integer
            NoInit
            Inited
        End Enum
        Property Status() As Statuses
        Sub Polacz()
        Function Rozlacz() As Boolean
    End Interface
End Namespace
