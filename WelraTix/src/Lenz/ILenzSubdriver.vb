' Byte channel contract: Open with LenzSystem parameters, Write a buffer with a length, and
' receive input and exceptions through events.
Namespace Lenz
    Public Interface ILenzSubdriver
        Sub Open(ByVal Params As LenzSystem)
        Sub Close()
        Function IsOpen() As Boolean
        Sub Write(ByVal Buff() As Byte, ByVal len As Integer)

        Event DataReceived(ByVal b() As Byte, ByVal len As Integer) 'W razie bledow zwraca NULL
        Event ErrorReceived(ByVal e As Exception)
    End Interface
End Namespace
