' Stand-in for an HSI-88 feedback module (see Program.vb), not a device: on a serial pty it plays
' what the program's HSI-88 system (WelraTix HSI88/, through the JH.CommBase stand-in) reads.
' "s l m r CR" sets how many 16-input modules hang on the left, middle and right lines; it is
' answered "s n CR" and an "i" frame with every module. "fb <n> on|off", n = (module - 1) * 16 +
' input (1-16), pushes "i 1 module high low CR". It has no power: go and stop only say so.
'   socat pty,raw,echo=0,link=COM6 pty,raw,echo=0,link=/tmp/hsi88 &   (COM6 in the program's folder)
'   DccStations hsi88 /tmp/hsi88
Public Class Hsi88Station
    Inherits Station

    Private ReadOnly PtyPath As String
    Private Line As SerialLine
    ' The command being received.
    Private ReadOnly Rx As New List(Of Byte)
    Private Modules As Integer
    ' The inputs of modules 1 to 255, input 1 as bit 0.
    Private ReadOnly Inputs(255) As Integer

    Public Sub New(ByVal args() As String)
        PtyPath = args(1)
    End Sub

    Public Overrides Sub Start()
        Line = New SerialLine(PtyPath, AddressOf RxByte)
        Line.Start()
    End Sub

    ''' <summary>Takes commands: "s" and its three counts, any other up to a CR.</summary>
    Private Sub RxByte(ByVal c As Byte)
        Rx.Add(c)
        If c <> 13 OrElse (Rx(0) = Asc("s"c) AndAlso Rx.Count < 5) Then Return
        SyncLock Me
            If Rx(0) = Asc("s"c) Then
                Modules = Rx(1) + Rx(2) + Rx(3)
                Show(String.Format("modules: {0} left, {1} middle, {2} right", Rx(1), Rx(2), Rx(3)))
                Line.Write(New Byte() {Asc("s"c), CByte(Modules), 13})
                Report(Enumerable.Range(1, Modules))
            Else
                Show("? " & String.Join(" ", Rx.Select(Function(x) x.ToString("X2"))))
            End If
        End SyncLock
        Rx.Clear()
    End Sub

    ''' <summary>An "i" frame: the count, then each module's number, high and low input byte, and CR.</summary>
    Private Sub Report(ByVal mods As IEnumerable(Of Integer))
        Dim f As New List(Of Byte) From {Asc("i"c), CByte(mods.Count)}
        For Each m As Integer In mods
            f.AddRange({CByte(m), CByte(Inputs(m) >> 8), CByte(Inputs(m) And &HFF)})
        Next
        f.Add(13)
        Line.Write(f.ToArray)
    End Sub

    Public Overrides Sub SetFeedback(ByVal address As Integer, ByVal isOn As Boolean)
        Dim m As Integer = (address - 1) \ 16 + 1, bit As Integer = 1 << ((address - 1) Mod 16)
        SyncLock Me
            Inputs(m) = If(isOn, Inputs(m) Or bit, Inputs(m) And Not bit)
            Show(String.Format("module {0} input {1}: {2}", m, (address - 1) Mod 16 + 1, If(isOn, "on", "off")))
            If m <= Modules Then Report({m}) Else Show(String.Format("module {0} is not among the {1} set up by ""s""", m, Modules))
        End SyncLock
    End Sub

    Public Overrides Sub SetPower(ByVal isOn As Boolean)
        Show("an HSI-88 has no power keys")
    End Sub

End Class
