' Turns the byte stream from an HSI88 serial link into packets and logs the traffic. Open resets
' the frame-parsing state and opens the port with the settings in ParametryCom, which CommSettings
' hands to the base class. OnRxChar receives each byte and collects it in Bufor. It works out the
' expected frame length from the first one or two bytes, and on a closing CR passes a Pakiet to
' the owning HSI88System. Sent, received and skipped frames and receive errors go to the system's
' info sink, and nothing is logged when that sink is Nothing.
Imports JH.CommBase

namespace HSI88
    <CLSCompliant(false)> _
    Public Class CommHSI88
        Inherits CommBase

        ''' <summary>
        ''' Holds 111 bytes (indexes 0 to 110), and WBuforze is both the fill count and the next
        ''' write index.
        ''' </summary>
        Private Bufor(110) As Byte                      ' bo najdłuższa wiadomość
        Private WBuforze As Integer = 0
        Private Dlugosc As Integer
        ''' <summary>
        ''' Set when a frame is unusable or too long, after which bytes are ignored until a CR
        ''' resets the parser.
        ''' </summary>
        Private CzekamyNaCR As Boolean = False
        Private System As HSI88System

        Friend Sub New(ByVal System As HSI88System)
            MyBase.New()
            Me.System = System
        End Sub

        Public Overloads Function Open() As Boolean
            ' Clears any half-read frame so a new session starts parsing at a frame's first byte.
            WBuforze = 0
            CzekamyNaCR = False
            Dlugosc = 0
            Return MyBase.Open
        End Function

        Public Sub Wyslij(ByVal toSend() As Byte, ByVal dlug As Integer)
            DoPodgladu(My.Resources.Systemy_HSI88_Driver_Sending, toSend, dlug)
            Send(toSend, dlug)
        End Sub

        Protected Overrides Sub OnRxChar(ByVal ch As Byte)

            ' Once all 111 slots are filled, further bytes are not stored and the frame is
            ' abandoned until the next CR.
            If WBuforze <= UBound(Bufor) Then               ' można jeszcze coś czytać
                Bufor(WBuforze) = ch
                WBuforze += 1
            Else
                CzekamyNaCR = True
            End If

            If CzekamyNaCR Then     ' jeœli czekamy na CR to...
                If ch = &HD Then                    ' a jest CR to kasujemy bufor bez sensu
                    DoPodgladu(My.Resources.Systemy_HSI88_Driver_Skipped, Bufor, WBuforze)
                    WBuforze = 0
                    CzekamyNaCR = False
                    Dlugosc = 0
                    Exit Sub
                End If
            Else
                If WBuforze = 1 Then              ' jeœli WBuforze jest 1
                    Select Case Bufor(0)
                        Case Asc("i"), Asc("m")         ' jest dobrze, bêdzie dalej
                            Exit Sub
                        Case Asc("t"), Asc("s")             ' jest dobrze, ustawiamy dlugoœæ pakietu
                            ' A 't' or 's' frame is three bytes: the letter, one data byte and the
                            ' closing CR.
                            Dlugosc = 3
                            Exit Sub
                        Case &HD                          ' jest Cr - b³¹d!
                            ' A bare CR is dropped without logging.
                            WBuforze = 0        ' zaczniemy WBuforze od pocz¹tku
                            Exit Sub
                        Case Else                       ' w ka¿dym z danej sytuacji: czekamy na CR
                            CzekamyNaCR = True
                            Exit Sub
                    End Select
                End If
                If WBuforze = 2 And Dlugosc = 0 Then              ' jeœli m i WBuforze jest 2
                    Select Case Bufor(0)
                        Case Asc("i"), Asc("m")         ' jest dobrze, ustawiamy dlugoœæ pakietu
                            ' The second byte counts 3-byte entries, so the frame is letter,
                            ' count, 3 times count bytes, then CR; for example, a count of 2 gives
                            ' 2*3+3 = 9 bytes. A count above 36 needs more than 111 bytes, so such
                            ' a frame ends in the overflow path.
                            Dlugosc = Bufor(1) * 3 + 3
                            Exit Sub
                        Case Else                       ' w ka¿dym z danej sytuacji: czekamy na CR
                            CzekamyNaCR = True
                            Exit Sub
                    End Select
                End If
                ' Reached at the expected length, where the last byte must be CR or the whole
                ' frame is logged as skipped; either way the state is reset for the next frame.
                If WBuforze >= Dlugosc Then       ' to już mamy to co potrzeba (iloœæ lub koniec)...
                    If ch <> &HD Then                                ' a nie ma CR to kasujemy bufor bez sensu
                        DoPodgladu(My.Resources.Systemy_HSI88_Driver_Skipped, Bufor, WBuforze)

                    Else
                        DoPodgladu(My.Resources.Systemy_HSI88_Driver_Received, Bufor, WBuforze)
                        System.PrzeslijPakietDoGlownejKolejki(New Pakiet(WBuforze, Bufor))
                    End If

                    WBuforze = 0
                    CzekamyNaCR = False
                    Dlugosc = 0
                End If
            End If
        End Sub

        Protected Overrides Function CommSettings() As CommBaseSettings
            Return ParametryCom
        End Function

        Public ParametryCom As CommLenzSettings = New CommLenzSettings

        Public Class CommLenzSettings
            Inherits CommBaseSettings

            Public Sub New()
                ' Uses COM1 at 9600 baud with CTS/RTS handshake, 8 data bits, no parity and one
                ' stop bit, and callers can change ParametryCom before Open.
                MyBase.SetStandard("COM1", 9600, Handshake.CTS_RTS)
                autoReopen = True
                dataBits = 8
                parity = Parity.None
                stopBits = StopBits.One
                sendTimeoutMultiplier = Convert.ToUInt32(1000)
            End Sub
        End Class

        ' metoda do podglądu ramek
        Private Sub DoPodgladu(ByVal Tekst As String, ByVal buf() As Byte, ByVal dlug As Integer)
            If System.mInfoSystem Is Nothing Then Return
            Dim s As New Global.System.Text.StringBuilder
            ' Each entry holds a timestamp, the label and the decoded description, then on a new
            ' indented line the first dlug bytes as two-digit hex.
            s.AppendFormat("{0:yyyy-MM-dd HH:mm:ss} ", Now)

            s.Append(Tekst)
            s.Append(HSI88System.PodajOpisWiadomosci(buf, dlug))
            s.Append(vbCrLf)
            s.Append("   ")
            For i As Integer = 0 To dlug - 1
                s.AppendFormat("{0:x2} ", buf(i))
            Next
            System.mInfoSystem.NoweInfo(System, s.ToString)
        End Sub

        Protected Overrides Sub OnRxException(ByVal e As Global.System.Exception)
            ' Receive errors are reported to the info sink with the exception text appended to the
            ' label.
            If System.mInfoSystem Is Nothing Then Return
            System.mInfoSystem.NoweInfo(System, My.Resources.Systemy_HSI88_Driver_Err & e.Message)
        End Sub
    End Class
End Namespace
