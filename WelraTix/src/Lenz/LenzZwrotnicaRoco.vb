' Drives a single output bit of a Lenz-attached accessory decoder that is addressed like a
' locomotive, with each sub-address mapped to one bit of the decoder's reply bytes. State is kept
' in m_Stan, and Odwrotnie inverts the mapping between that state and the hardware bit in both
' directions. Polacz reads the current bits from the command station and then lets Inicjuj write
' state 0 if nothing is set. Writes go through two steps: ZmianaStanu sends an asynchronous read,
' and ZmianaStanu_part2 changes only the target bit in that reply and sends it back, so the
' neighbouring outputs keep their values. Rozlacz sets bound switches to Straight before the base
' class disconnects.
Namespace Lenz
    <Serializable()> _
    Public Class LenzZwrotnicaRoco
        Inherits ElementLenz

        Private _Odwrotnie As Boolean
        ''' <summary>
        ''' UstawDirty is called only when the value actually changes, so setting the same value
        ''' again does not mark the item as modified.
        ''' </summary>
        Public Property Odwrotnie() As Boolean
            Get
                Return _Odwrotnie
            End Get
            Set(ByVal value As Boolean)
                If (_Odwrotnie <> value) Then
                    _Odwrotnie = value
                    UstawDirty()
                End If
            End Set
        End Property

        Public Sub New()
            MyBase.New(My.Resources.DCCItemName_AccessoryDecoderF1, SystemElementBaza.RodzajeAdresowania.Lokomotywa, 1, 1, 4)
        End Sub
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, SystemElementBaza.RodzajeAdresowania.Lokomotywa, 1, 1, 4)
            ' Data saved with a stored version below 2 has its sub-address only under the key
            ' "NrPrzycisku", so it is read back from there.
            If info.GetInt32("Wersja") < 2 Then
                SubAdres = info.GetInt32("NrPrzycisku")
            End If
            _Odwrotnie = info.GetBoolean("Odwrotnie")
        End Sub
        <System.Security.Permissions.SecurityPermission(Global.System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            ' The sub-address is written under "NrPrzycisku" too, so data written by this method
            ' can still be read by the version-below-2 branch of the constructor.
            info.AddValue("NrPrzycisku", SubAdres)
            info.AddValue("Odwrotnie", _Odwrotnie)
            info.AddValue("Wersja3", 2)
        End Sub
        Public Overrides Function ToString() As String
            ' With no system attached, only the name is returned, because the format string needs
            ' the address and sub-address.
            If Me.System Is Nothing Then
                Return Nazwa
            End If
            Return Nazwa & String.Format(My.Resources.Systemy_LenzZwrotnicaRoco_Name, Adres, SubAdres)
        End Function

        Public Overrides Sub Polacz()
            ' The read runs first so that Inicjuj sees the real hardware state. Inicjuj writes
            ' only while m_Stan is still 0.
            If Not CType(Me.System, LenzSystem).DontReadInitStateFromCommandStation Then
                OdczytajStanZDCC()
            End If
            Inicjuj()
        End Sub
        Friend Sub Inicjuj()
            ' State 0 is pushed with Poczatek True and SynchStanu False, which is the only
            ' combination that makes ZmianaStanu write to hardware. Nothing is sent unless the
            ' power status is normal.
            If Status = Statusy.Niezainicjowany AndAlso m_Stan = 0 AndAlso WezLenzSystem.Status_Tryb = DccEngine.PowerStatuses.Status_0Normalny Then
                ZmianaStanu(0, True, Nothing, Nothing, False, Nothing)
            End If
        End Sub
        Public Overrides Function Rozlacz() As Boolean
            ' Power is restored to normal first, because the switch commands that follow need it.
            ' Each switch is given a bounded wait, and a failure is logged, not thrown, so the
            ' loop still reaches the remaining switches and the base class still disconnects.
            If (Not Status = Statusy.Niezainicjowany) AndAlso (Not m_Stan = 0) Then
                If WezLenzSystem.Status_Tryb > DccEngine.PowerStatuses.Status_0Normalny Then
                    WezLenzSystem.ZmienStatus(DccEngine.PowerStatuses.Status_0Normalny)
                End If
                For Each wws As WiezSystemAPulpit In WieziDoElementowPulpitow
                    If TypeOf wws.ElementPlansz Is Switch Then
                        Dim sw As Switch = CType(wws.ElementPlansz, Switch)
                        ' CellSubItemNo_1Base is one-based and the switch methods take a
                        ' zero-based index, hence the minus one.
                        If sw.CanChangeState(True, wws.CellSubItemNo_1Base - 1, Nothing) = CellBase.CanChangeState_Answer.Yes Then
                            Dim ej As New EndOfJobCallback
                            sw.ChangeSwitch(Switch.Statuses.Straight, wws.CellSubItemNo_1Base - 1, False, Nothing, ej, Nothing)
                            Dim ex As Exception = ej.WaitForEndOfJob(200, Me.System.Nazwa)
                            If ex IsNot Nothing Then Me.System.Engine.Log_Exception(ex, Nazwa & ": ")
                        End If
                    End If
                Next
            End If
            Return MyBase.Rozlacz()
        End Function
        Friend Sub OdczytajStanZDCC()
            Dim m() As Byte = New Byte(16) {}
            Dim ret() As Byte = New Byte(16) {}
            Dim o As LenzSystem.LenzPakiet = Nothing
            m(0) = &HE3 : m(1) = 0
            ' The address is encoded into m(2) and m(3), and ret(0) holds the reply header byte
            ' that the response is matched against.
            LenzSystem.KodujNumerLokomotywy(Adres, m(2), m(3))
            ret(0) = &HE4
            o = WezLenzSystem.SendSynch(m, 4I, ret, 1I, My.Resources.Systemy_LenzZwrotnicaRoco_Init & Adres, False, 0, False)

            Dim st As Integer
            ' Sub-addresses 1 to 4 use bits 0 to 3 of reply byte 3, and 5 and up use byte 4
            ' starting at bit 0. For example, with SubAdres 6, bit 1 of Bufor(4) is tested. If
            ' that bit is set and Odwrotnie is False, st becomes 1.
            If SubAdres >= 5 Then
                Dim a As Integer = CInt(o.Bufor(4))
                st = If(((a And (1 << (SubAdres - 5))) <> 0) Xor Odwrotnie, 1I, 0I)
            Else
                Dim a As Integer = CInt(o.Bufor(3))
                st = If(((a And (1 << (SubAdres - 1))) <> 0) Xor Odwrotnie, 1I, 0I)
            End If
            ' Bound panel elements are notified only when the value read differs from the stored
            ' state.
            If m_Stan <> st Then
                m_Stan = st
                For Each wws As WiezSystemAPulpit In WieziDoElementowPulpitow
                    wws.ElementPlansz.FeedbackFromDCCItem(m_Stan, wws, IBindToDCCItem.FeedbackReason.DccItemStateRead, Me, Nothing)
                Next
            End If
        End Sub

        Public Overrides Function ZmianaStanu(ByVal NowyStan As Integer, ByVal Poczatek As Boolean, ByVal wiez As WiezSystemAPulpit, ByVal elem As IBindToDCCItem, ByVal SynchStanu As Boolean, ByVal callback As EndOfJobCallback) As Boolean
            ' Hardware is written only below Status_9Rozlaczony, with Poczatek set and SynchStanu
            ' off. Otherwise the state is only recorded and the callback is called.
            If (WezLenzSystem.Status_Tryb < DccEngine.PowerStatuses.Status_9Rozlaczony) AndAlso Poczatek AndAlso (Not SynchStanu) Then
                ' Any power status below disconnected but other than normal makes the write fail
                ' at once, instead of recording a state that was never sent.
                If WezLenzSystem.Status_Tryb <> DccEngine.PowerStatuses.Status_0Normalny Then Throw New ApplicationException(My.Resources.Systemy_LenzZwrotnicaRoco_NoPower)
                Dim m() As Byte = New Byte(16) {}
                Dim ret() As Byte = New Byte(16) {}
                m(0) = &HE3 : m(1) = 0
                LenzSystem.KodujNumerLokomotywy(Adres, m(2), m(3))
                ret(0) = &HE4
                ' NowyStan is carried in Param, and the caller's callback is chained as
                ' PrevCallback so that ZmianaStanu_part2 can complete it after the write.
                Dim e As New EndOfJobCallback(callback, AddressOf ZmianaStanu_part2)
                e.Param = NowyStan
                WezLenzSystem.SendAsynch(m, 4I, ret, 1I, My.Resources.Systemy_LenzZwrotnicaRoco_Read & Adres, False, e, 0, False)
            Else
                m_Stan = NowyStan
                If callback IsNot Nothing Then callback.CallCallback()
            End If
            Return True
        End Function
        Private Sub ZmianaStanu_part2(ByVal ret As Object, ByVal arg As EndOfJobCallback)
            ' A failed read is passed on to the caller's callback, and no write is sent.
            If arg.WasException IsNot Nothing Then
                If arg.PrevCallback IsNot Nothing Then arg.PrevCallback.CallCallback(Nothing, arg.WasException)
            Else
                Dim NowyStan As Integer = CInt(arg.Param)
                If Not TypeOf ret Is LenzSystem.LenzPakiet Then Throw New ArgumentException("ZmianaStanu_part2.ret")
                Dim o As LenzSystem.LenzPakiet = CType(ret, LenzSystem.LenzPakiet)

                Dim m() As Byte = New Byte(16) {}
                ' The current byte that holds the target bit is copied, so only that bit changes
                ' and its neighbours are written back as they were read.
                If SubAdres >= 5 Then
                    m(4) = o.Bufor(4)
                Else
                    m(4) = o.Bufor(3)
                End If
                m(0) = &HE4
                If SubAdres <= 4 Then
                    m(1) = 32
                    ' Example: SubAdres 3, NowyStan 1, Odwrotnie False. The condition is False, so
                    ' bit 2 (value 4) is set. The And 31 then keeps only the low five bits.
                    If NowyStan = 0 Xor Odwrotnie Then m(4) = CByte(m(4) And Not (1 << (SubAdres - 1))) _
                    Else m(4) = CByte(m(4) Or (1 << (SubAdres - 1)))
                    m(4) = CByte(m(4) And 31)
                ElseIf SubAdres <= 8 Then
                    m(1) = 33
                    If NowyStan = 0 Xor Odwrotnie Then m(4) = CByte(m(4) And Not (1 << (SubAdres - 5))) _
                    Else m(4) = CByte(m(4) Or (1 << (SubAdres - 5)))
                    m(4) = CByte(m(4) And 15)
                Else
                    m(1) = 34
                    ' For sub-address 9 and up, the high nibble is shifted down first, so bit
                    ' (SubAdres - 9) is taken from it.
                    If NowyStan = 0 Xor Odwrotnie Then m(4) = CByte(CByte(m(4) >> 4) And Not (1 << (SubAdres - 9))) _
                    Else m(4) = CByte(CByte(m(4) >> 4) Or (1 << (SubAdres - 9)))
                    m(4) = CByte(m(4) And 15)
                End If
                LenzSystem.KodujNumerLokomotywy(Adres, m(2), m(3))
                ' Status and m_Stan are updated before the write is sent, not when it completes.
                Status = Statusy.Zainicjowany
                m_Stan = NowyStan
                WezLenzSystem.SendAsynch0(m, 5, My.Resources.Systemy_LenzZwrotnicaRoco_Write & Adres, arg.PrevCallback, 0, False)
            End If
        End Sub

    End Class

End Namespace
