' Models the Lenz-system elements: an accessory decoder output, a function output of a decoder
' addressed like a locomotive, a feedback input and a turnout, all built on the ElementLenz base
' with its three-step status. On connect, each element first reads its state synchronously from
' the command station, unless the system's DontReadInitStateFromCommandStation is set, and then
' lets the base mark it initialised. State changes are sent asynchronously while the system is
' connected and are only stored while it is disconnected. Incoming Feedback(Nible, Flagi) carries
' four bits at a time, and each element keeps only the half that covers its sub-address. The
' function-output class keeps a per-address FxNode cache in LenzSystem.Fx, guarded by Fx_Sync, so
' that its read-modify-write steps stay consistent.
Option Explicit On

Imports CydaRio
Imports System.Runtime.Serialization

Namespace Lenz
''' <summary>
''' One accessory output with addressing kind Akcesoria, address from 0 and sub-address 0 to 7, and
''' one state bit per output; sub-addresses 0-3 are reported in the lower nibble and 4-7 in the
''' upper nibble.
''' </summary>
<Serializable()> Public Class LenzDekoderAkcesoriow : Inherits ElementLenz
    Public Sub New()
        MyBase.New(My.Resources.DCCItemName_AccessoryDecoder, RodzajeAdresowania.Akcesoria, 0, 0, 7)
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, RodzajeAdresowania.Akcesoria, 0, 0, 7)
        ' For streams whose "Wersja" is below 2, the output number is taken from the "NrWyjscia"
        ' entry.
        If info.GetInt32("Wersja") < 2 Then SubAdres = info.GetInt32("NrWyjscia")
    End Sub
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        ' The entries added here are read back by the deserialising constructor; "Wersja3" is
        ' written as 2.
        info.AddValue("NrWyjscia", SubAdres)
        info.AddValue("Wersja3", 2)
    End Sub
    Public Overrides Function ToString() As String
        If System Is Nothing Then
            Return Nazwa
        Else
            Return Nazwa & String.Format(My.Resources.Systemy_LenzDekAkces_Name, Adres, SubAdres)
        End If
    End Function
    Public Overrides Sub Polacz()
        ' The read comes before MyBase.Polacz, so if it throws, the status stays Niezainicjowany.
        If Not WezLenzSystem.DontReadInitStateFromCommandStation Then OdczytajStanZDCC()
        MyBase.Polacz()
    End Sub
    Public Sub OdczytajStanZDCC()
        ' The request is &H42, the address, then &H80 for sub-addresses 0-3 or &H81 for 4-7. buf2
        ' is pre-filled with the expected first two reply bytes, and the four state bits are read
        ' from buf2(2) after SendSynch returns.
        Dim buf(16), buf2(16) As Byte
        buf(0) = &H42 : buf(1) = CByte(Adres)
        If SubAdres < 4 Then buf(2) = &H80 Else buf(2) = &H81
        buf2(0) = &H42 : buf2(1) = CByte(Adres)
        WezLenzSystem.SendSynch(buf, 3, buf2, 2, My.Resources.Systemy_LenzDekAkces_ReadingState & Adres, False, 0, False)
        ' Worked example: SubAdres 5 with buf2(2) = &H4B gives 5 Mod 4 = 1, &H4B >> 1 = &H25, And
        ' 1 = 1, so the output reads as on.
        m_Stan = ((buf2(2) >> (SubAdres Mod 4)) And 1)
    End Sub
    Public Overrides Function ZmianaStanu(ByVal Stan As Integer, ByVal Poczatek As Boolean, ByVal wiez As WiezSystemAPulpit, ByVal elem As IBindToDCCItem, ByVal SynchStanu As Boolean, ByVal callback As EndOfJobCallback) As Boolean
        ' While disconnected nothing is sent; the requested state is only kept in m_StanWyslany
        ' until an Autofeedback copies it into m_Stan.
        If WezLenzSystem.Status_Tryb >= DccEngine.PowerStatuses.Status_9Rozlaczony Then
            Me.m_StanWyslany = Stan
            If callback IsNot Nothing Then callback.CallCallback()
        Else
            Dim buf2(16) As Byte
            buf2(0) = &H52S : buf2(1) = CByte(Me.Adres)
            ' Bit 3 carries the requested state and the low three bits carry the output. For
            ' example, SubAdres 5 with Stan 1 gives &H88 Or 5 = &H8D, and with Stan 0 gives &H85.
            ' Poczatek, wiez, elem and SynchStanu play no part in this method.
            If Stan = 0 Then buf2(2) = CByte(&H80 Or (Me.SubAdres Mod 8)) Else buf2(2) = CByte(&H88 Or (Me.SubAdres Mod 8))
            ' m_Stan is not touched when sending; it changes only through Feedback, or through an
            ' Autofeedback that copies this stored value.
            m_StanWyslany = Stan
            WezLenzSystem.SendAsynch0(buf2, 3, String.Format(My.Resources.Systemy_LenzDekAkces_StateChange, Adres, SubAdres), callback, 0, False)
        End If
        ' Both branches report success, whatever happens to the queued send.
        Return True
    End Function
    Public Overrides Sub Feedback(ByVal Nible As Byte, ByVal Flagi As Byte)
        ' A zero Nible carries sub-addresses 0-3 and a non-zero one carries 4-7, so a report for
        ' the other half is ignored.
        If Me.SubAdres < 4 Then
            If Nible <> 0 Then Return
        ElseIf Nible = 0 Then
            Return
        End If

        Dim nowy As Integer = ((Flagi >> (Me.SubAdres Mod 4)) And 1)
        ' Listeners are notified only on a real change, so repeated identical reports cause
        ' nothing.
        If nowy <> Me.m_Stan Then
            m_Stan = nowy
            ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.NormalFeedback, Nothing)
        End If
    End Sub
    Public Overrides Sub ZmianaStanu_FeedBack(ByVal powod As IBindToDCCItem.FeedbackReason, ByVal par As Object)
        ' An Autofeedback takes the last requested state as the actual one before the base passes
        ' the notification on.
        If powod = IBindToDCCItem.FeedbackReason.Autofeedback Then m_Stan = m_StanWyslany
        MyBase.ZmianaStanu_FeedBack(powod, par)
    End Sub
End Class

''' <summary>
''' A function output of a decoder addressed like a locomotive, with address from 1 and sub-address
''' 1 to 4. Its state is one bit of the reply bytes Bufor(3) or Bufor(4), inverted when Odwrotnie is
''' set.
''' </summary>
<Serializable()> Public Class LenzDekoderAkcesoriowF1 : Inherits ElementLenz

    Private _Odwrotnie As Boolean
    Public Property Odwrotnie() As Boolean
        Get
            Return _Odwrotnie
        End Get
        Set(ByVal value As Boolean)
            ' The element is marked dirty only on a real change of the flag.
            If _Odwrotnie <> value Then
                _Odwrotnie = value
                UstawDirty()
            End If
        End Set
    End Property
    Public Sub New()
        MyBase.New(My.Resources.DCCItemName_AccessoryDecoderF1, RodzajeAdresowania.Lokomotywa, 1, 1, 4)
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, RodzajeAdresowania.Lokomotywa, 1, 1, 4)
        If info.GetInt32("Wersja") < 2 Then SubAdres = info.GetInt32("NrPrzycisku")
        ' Odwrotnie is read unconditionally, so each stream must contain that entry.
        Me._Odwrotnie = info.GetBoolean("Odwrotnie")
    End Sub
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("NrPrzycisku", SubAdres)
        info.AddValue("Odwrotnie", Me._Odwrotnie)
        info.AddValue("Wersja3", 2)
    End Sub
    Public Overrides Function ToString() As String
        If System Is Nothing Then
            Return Nazwa
        Else
            Return Nazwa & String.Format(My.Resources.Systemy_LenzDekAkcesF1_Name, Adres, SubAdres)
        End If
    End Function
    Public Overrides Sub Polacz()
        If Not WezLenzSystem.DontReadInitStateFromCommandStation Then OdczytajStanZDCC()
        MyBase.Polacz()
    End Sub
    Friend Sub OdczytajStanZDCC()
        Dim buf(16), buf2(16) As Byte
        ' The request is &HE3, &H00 and the address encoded by KodujNumerLokomotywy into bytes 2
        ' and 3, with &HE4 as the expected reply prefix.
        buf(0) = &HE3S : buf(1) = &H0S
        Lenz.LenzSystem.KodujNumerLokomotywy(Me.Adres, buf(2), buf(3))
        buf2(0) = &HE4S
        Dim Pakiet As LenzSystem.LenzPakiet
        Pakiet = WezLenzSystem.SendSynch(buf, 4, buf2, 1, My.Resources.Systemy_LenzDekAkcesF1_ReadingState & Adres, False, 0, False)
        With WezLenzSystem
            SyncLock .Fx_Sync
                ' ReDim Preserve grows the shared Fx array to reach Adres without losing other
                ' entries, and the node is created on first use. Both steps run under Fx_Sync,
                ' because ZmianaStanu and ZmianaStanu_part2 touch the same node.
                If .Fx.GetUpperBound(0) < Me.Adres Then ReDim Preserve .Fx(Me.Adres)
                If .Fx(Me.Adres) Is Nothing Then .Fx(Me.Adres) = New LenzSystem.FxNode
                With .Fx(Me.Adres)
                    'kasuje flagę, żeby po wysłaniu komendy nie brać pod uwagę UpdateNr, tylko stan wyliczony tutaj
                    .LastUpdateNo = 0
                    ' The freshly read bytes become the baseline that ZmianaStanu_part2 patches.
                    .Bufor3 = Pakiet.Bufor(3)
                    .Bufor4 = Pakiet.Bufor(4)
                End With
            End SyncLock
        End With
        Dim nowy As Integer
        ' Sub-addresses 5 and above use bit SubAdres-5 of Bufor(4); lower ones use bit SubAdres-1
        ' of Bufor(3). For example, SubAdres 2 with Bufor(3) = &H02 gives 1, or 0 when Odwrotnie
        ' is set.
        If Me.SubAdres >= 5 Then
            If ((Pakiet.Bufor(4) And (1 << (Me.SubAdres - 5))) <> 0) Xor (Me.Odwrotnie) Then nowy = 1 Else nowy = 0
        Else
            If ((Pakiet.Bufor(3) And (1 << (Me.SubAdres - 1))) <> 0) Xor (Me.Odwrotnie) Then nowy = 1 Else nowy = 0
        End If

        If m_Stan <> nowy Then
            m_Stan = nowy

            ' Each bound panel element is notified directly with the DccItemStateRead reason, and
            ' only when the state changed.
            For Each Wiez As WiezSystemAPulpit In WieziDoElementowPulpitow
                Wiez.ElementPlansz.FeedbackFromDCCItem(m_Stan, Wiez, IBindToDCCItem.FeedbackReason.DccItemStateRead, Me, Nothing)
            Next
        End If
    End Sub
    Public Overrides Function ZmianaStanu(ByVal NowyStan As Integer, ByVal Poczatek As Boolean, ByVal wiez As WiezSystemAPulpit, ByVal elem As IBindToDCCItem, ByVal SynchStanu As Boolean, ByVal callback As EndOfJobCallback) As Boolean
        ' When disconnected, m_Stan itself is set, unlike the accessory decoder, which only stores
        ' the requested value.
        If WezLenzSystem.Status_Tryb >= DccEngine.PowerStatuses.Status_9Rozlaczony Then
            Me.m_Stan = NowyStan
            If callback IsNot Nothing Then callback.CallCallback()
            Return True
        Else
            ' When connected, only the normal status goes on; any other status throws.
            If WezLenzSystem.Status_Tryb <> DccEngine.PowerStatuses.Status_0Normalny Then Throw New System.ApplicationException(My.Resources.Systemy_LenzDekAkcesF1_NoPower)
            Dim buf(16), buf2(16) As Byte
            buf(0) = &HE3S : buf(1) = &H0S
            Lenz.LenzSystem.KodujNumerLokomotywy(Me.Adres, buf(2), buf(3))
            buf2(0) = &HE4S
            ' A change takes two steps: an asynchronous read of the current function bytes, then
            ' ZmianaStanu_part2 patches one bit and writes it. The original callback rides along
            ' as PrevCallback.
            Dim cb As New EndOfJobCallback(callback, AddressOf ZmianaStanu_part2)
            cb.Param = NowyStan
            With WezLenzSystem
                SyncLock .Fx_Sync
                    If .Fx.GetUpperBound(0) < Me.Adres Then ReDim Preserve .Fx(Me.Adres)
                    If .Fx(Me.Adres) Is Nothing Then .Fx(Me.Adres) = New LenzSystem.FxNode
                    ' A snapshot of the update counter lets part2 see whether another change to
                    ' this address happened while the read was in flight.
                    cb.param2 = .Fx(Me.Adres).LastUpdateNo
                End SyncLock
            End With
            WezLenzSystem.SendAsynch(buf, 4, buf2, 1, My.Resources.Systemy_LenzDekAkcesF1_Read & Adres, False, cb, 0, False)
            Return True
        End If
    End Function
    Private Sub ZmianaStanu_part2(ByVal ret As Object, ByVal arg As EndOfJobCallback)
        ' On a failed read nothing is written; the exception only goes on to the original
        ' callback, if there is one.
        If arg.WasException IsNot Nothing Then
            If arg.PrevCallback IsNot Nothing Then arg.PrevCallback.CallCallback(CType(Nothing, Object), arg.WasException)
        Else
            Dim Stan As Integer = CInt(arg.Param)
            Dim UpdateNo As Long = CLng(arg.param2)
            If Not TypeOf ret Is LenzSystem.LenzPakiet Then Throw New ArgumentException("ZmianaStanu_part2.ret")
            Dim Pakiet As LenzSystem.LenzPakiet = DirectCast(ret, LenzSystem.LenzPakiet)
            With WezLenzSystem
                SyncLock .Fx_Sync
                    If .Fx.GetUpperBound(0) < Me.Adres Then ReDim Preserve .Fx(Me.Adres)
                    If .Fx(Me.Adres) Is Nothing Then .Fx(Me.Adres) = New LenzSystem.FxNode
                    ' A changed counter means the cache was updated after the snapshot, so its
                    ' bytes replace the reply. For example, a snapshot of 5 against a counter now
                    ' at 6 means the cache is used.
                    If .Fx(Me.Adres).LastUpdateNo <> UpdateNo Then
                        Pakiet.Bufor(3) = .Fx(Me.Adres).Bufor3
                        Pakiet.Bufor(4) = .Fx(Me.Adres).Bufor4
                    End If

                    ' The bit is cleared when (Stan = 0) Xor Odwrotnie and set otherwise. For
                    ' example, SubAdres 3, Stan 1 and Odwrotnie False give Bufor(3) Or &H04.
                    If SubAdres <= 4 Then
                        If (Stan = 0) Xor Me.Odwrotnie Then Pakiet.Bufor(3) = CByte(Pakiet.Bufor(3) And Not (1 << (Me.SubAdres - 1))) Else Pakiet.Bufor(3) = CByte(Pakiet.Bufor(3) Or (1 << (Me.SubAdres - 1)))
                    Else
                        If (Stan = 0) Xor Me.Odwrotnie Then Pakiet.Bufor(4) = CByte(Pakiet.Bufor(4) And Not (1 << (Me.SubAdres - 5))) Else Pakiet.Bufor(4) = CByte(Pakiet.Bufor(4) Or (1 << (Me.SubAdres - 5)))
                    End If

                    ' The patched bytes go back into the cache and the counter moves on. It wraps
                    ' to 1 at 33000, so it never returns to 0, the value OdczytajStanZDCC writes.
                    .Fx(Me.Adres).Bufor3 = Pakiet.Bufor(3) : .Fx(Me.Adres).Bufor4 = Pakiet.Bufor(4)
                    .Fx(Me.Adres).LastUpdateNo += 1
                    If .Fx(Me.Adres).LastUpdateNo >= 33000 Then .Fx(Me.Adres).LastUpdateNo = 1
                End SyncLock
            End With

            Dim buf2(16) As Byte
            ' The write is &HE4, a group byte, the address in bytes 2 and 3, and the masked bits.
            ' Sub-addresses up to 4 use &H20 with Bufor(3) And &H1F. Sub-addresses 5-8 use &H21
            ' with the low nibble of Bufor(4). Higher ones use &H22 with its upper nibble; for
            ' example, Bufor(4) = &H35 gives &H03.
            If SubAdres >= 5 Then buf2(4) = Pakiet.Bufor(4) Else buf2(4) = Pakiet.Bufor(3)
            buf2(0) = &HE4S
            If Me.SubAdres <= 4 Then
                buf2(1) = &H20S : buf2(4) = CByte(buf2(4) And &H1FS)
            ElseIf Me.SubAdres <= 8 Then
                buf2(1) = &H21S : buf2(4) = CByte(buf2(4) And &HFS)
            Else
                buf2(1) = &H22S : buf2(4) = CByte((buf2(4) >> 4) And &HFS)
            End If
            Lenz.LenzSystem.KodujNumerLokomotywy(Me.Adres, buf2(2), buf2(3))
            ' The state and status are set when the write is queued, not when it is confirmed.
            Me.m_Stan = Stan
            Me.Status = Statusy.Zainicjowany

            WezLenzSystem.SendAsynch0(buf2, 5, My.Resources.Systemy_LenzDekAkcesF1_Write & Adres, arg.PrevCallback, 0, False)
        End If
    End Sub
End Class


''' <summary>
''' The shared base for Lenz elements. It tracks Status and gives typed access to the owning
''' LenzSystem.
''' </summary>
<Serializable()> Public Class ElementLenz : Inherits SystemElementBaza
    Friend Status As Statusy = Statusy.Niezainicjowany
    Friend Enum Statusy
        Niezainicjowany = 1
        Zainicjowany = 2
        Zabrany = 3
    End Enum
    Public Overridable Sub Lokomotywa_Zabrana(ByVal Pakiet As LenzSystem.LenzPakiet)
        ' Only an initialised element can move to Zabrany; an uninitialised one stays as it is.
        If Me.Status = Statusy.Zainicjowany Then Status = Statusy.Zabrany
    End Sub

    ''' <summary>
    ''' By default, feedback is ignored; only elements that read feedback bits override this.
    ''' </summary>
    Public Overridable Sub Feedback(ByVal Nible As Byte, ByVal Flagi As Byte)
    End Sub

    Public Overridable Sub Polacz()
        If Status = Statusy.Niezainicjowany Then Status = Statusy.Zainicjowany
    End Sub

    Public Overridable Function Rozlacz() As Boolean
        ' Any status other than Niezainicjowany returns to it, so a later Polacz can initialise
        ' again.
        If Status <> Statusy.Niezainicjowany Then Status = Statusy.Niezainicjowany
    End Function

    Public Sub New(ByVal Nazwa As String, ByVal RodzajAdresowania As SystemElementBaza.RodzajeAdresowania, ByVal Adres_Min As Integer, ByVal SubAdres_Min As Integer, ByVal SubAdres_Max As Integer)
        MyBase.New(Nazwa, RodzajAdresowania, Adres_Min, SubAdres_Min, SubAdres_Max)
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext, ByVal RodzajAdresowania As SystemElementBaza.RodzajeAdresowania, ByVal Adres_Min As Integer, ByVal SubAdres_Min As Integer, ByVal SubAdres_Max As Integer)
        MyBase.New(info, context, RodzajAdresowania, Adres_Min, SubAdres_Min, SubAdres_Max)
    End Sub
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        ' The base level writes its own version entry, "Wersja2", alongside those of the
        ' subclasses.
        info.AddValue("Wersja2", 1I)
    End Sub

    Public Function WezLenzSystem() As LenzSystem
        ' DirectCast gives Nothing when System is Nothing and throws when System is another kind
        ' of system.
        Return DirectCast(Me.System, LenzSystem)
    End Function
End Class

''' <summary>
''' A feedback input with sub-address 1 to 8. It is shown with Adres + 1, and sub-addresses 1-4 map
''' to the lower nibble.
''' </summary>
<Serializable()> Public Class LenzFeedback : Inherits ElementLenz
    Public Sub New()
        MyBase.New(My.Resources.DCCItemName_Feedback, RodzajeAdresowania.InformacjaZwrotna, 64, 1, 8)
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, RodzajeAdresowania.InformacjaZwrotna, 64, 1, 8)
        Dim ver As Integer = info.GetInt32("Wersja3")
        ' Streams below version 4 take SubAdres from "NrWyjscia". Version 1 shifts both SubAdres
        ' and m_Adres up by one, for example sub-address 0 and address 4 become 1 and 5. Version 2
        ' lowers m_Adres by one, and version 3 keeps both.
        If ver < 4 Then
            SubAdres = info.GetInt32("NrWyjscia")
            If ver = 1 Then
                SubAdres += 1
                Me.m_Adres = Me.m_Adres + 1
            End If
            If ver = 2 Then
                Me.m_Adres = Me.m_Adres - 1
            End If
        End If
    End Sub
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("NrWyjscia", SubAdres)
        info.AddValue("Wersja3", 4)
    End Sub
    Public Overrides Function ToString() As String
        If System Is Nothing Then
            Return Nazwa
        Else
            Return Nazwa & String.Format(My.Resources.Systemy_LenzFeedback_Name, Adres + 1, Me.SubAdres)
        End If
    End Function
    Public Overrides Sub Polacz()
        If Not WezLenzSystem.DontReadInitStateFromCommandStation Then OdczytajStanZDCC()
        MyBase.Polacz()
    End Sub
    Public Function OdczytajStanZDCC() As Boolean
        ' A negative address sends nothing and reports False.
        If Adres < 0 Then
            Return False
        End If
        Dim buf(16), buf2(16) As Byte
        buf(0) = &H42 : buf(1) = CByte(Adres)
        If SubAdres < 5 Then buf(2) = &H80 Else buf(2) = &H81
        buf2(0) = &H42 : buf2(1) = CByte(Adres)
        WezLenzSystem.SendSynch(buf, 3, buf2, 2, My.Resources.Systemy_LenzFeedback_Init & (Adres + 1), False, 0, False)
        ' The bit index is (SubAdres - 1) Mod 4; for example, SubAdres 6 reads bit 1 of buf2(2).
        m_Stan = ((buf2(2) >> ((SubAdres - 1) Mod 4)) And 1)
    End Function

    Public Overrides Sub Feedback(ByVal Nible As Byte, ByVal Flagi As Byte)
        ' A zero Nible covers sub-addresses 1-4 and a non-zero one covers 5-8.
        If Me.SubAdres < 5 Then
            If Nible <> 0 Then Return
        ElseIf Nible = 0 Then
            Return
        End If
        Dim nowy As Integer = ((Flagi >> ((Me.SubAdres - 1) Mod 4)) And 1)
        If nowy <> Me.m_Stan Then
            m_Stan = nowy
            ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.NormalFeedback, Nothing)
        End If
    End Sub
End Class

''' <summary>
''' A turnout with sub-address 0 to 3, where each turnout takes two bits of a four-bit nibble.
''' Sub-addresses 0-1 sit in the lower nibble and 2-3 in the upper, and odd sub-addresses use the
''' upper bit pair.
''' </summary>
<Serializable()> Public Class LenzZwrotnica : Inherits ElementLenz

    Private _Odwrotnie As Boolean
    Public Property Odwrotnie() As Boolean
        Get
            Return _Odwrotnie
        End Get
        Set(ByVal value As Boolean)
            If _Odwrotnie <> value Then
                _Odwrotnie = value
                UstawDirty()
            End If
        End Set
    End Property
    Public Sub New()
        MyBase.New(My.Resources.DCCItemName_SwitchDecoder, RodzajeAdresowania.Akcesoria, 0, 0, 3)
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, RodzajeAdresowania.Akcesoria, 0, 0, 3)
        If info.GetInt32("Wersja") < 2 Then SubAdres = info.GetInt32("NrZwrotnicy")
        Me._Odwrotnie = info.GetBoolean("Odwrotnie")
    End Sub
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("NrZwrotnicy", SubAdres)
        info.AddValue("Odwrotnie", Me._Odwrotnie)
        info.AddValue("Wersja3", 2)
    End Sub
    Public Overrides Function ToString() As String
        If System Is Nothing Then
            Return Nazwa
        Else
            Return Nazwa & String.Format(My.Resources.Systemy_LenzZwrotnica_Name, LiczNrZwrotnicy(Me.Adres, Me.SubAdres))
        End If
    End Function

    Public Overrides Sub Polacz()
        If Not WezLenzSystem.DontReadInitStateFromCommandStation Then OdczytajStanZDCC()
        MyBase.Polacz()
    End Sub
    Public Function OdczytajStanZDCC() As Boolean
        Dim buf(16), buf2(16) As Byte

        buf(0) = &H42S : buf(1) = CByte(Me.Adres)
        If Me.SubAdres <= 1 Then buf(2) = &H80S Else buf(2) = &H81S
        buf2(0) = &H42S : buf2(1) = CByte(Me.Adres)
        WezLenzSystem.SendSynch(buf, 3, buf2, 2, My.Resources.Systemy_LenzZwrotnica_Init & Adres, False, 0, False)
        ' Starting from m_Stan keeps the state unchanged when the bit pair is 0 or 3.
        Dim nowyStan As Integer = m_Stan
        Dim Numer4 As Integer
        ' Worked example: SubAdres 3 with buf2(2) = &H48 gives (&H48 And &H0C) >> 2 = 2, so
        ' nowyStan is 0, or 1 when Odwrotnie is set.
        If (Me.SubAdres And 1) Then Numer4 = (buf2(2) And &HCS) >> 2 Else Numer4 = (buf2(2) And &H3S)
        If Numer4 = 1 Then
            If Not Odwrotnie Then
                nowyStan = 1
            Else
                nowyStan = 0
            End If
        ElseIf Numer4 = 2 Then
            If Not Odwrotnie Then
                nowyStan = 0
            Else
                nowyStan = 1
            End If
        End If
        If nowyStan <> m_Stan Then
            m_Stan = nowyStan
            ' On a change, each bound panel element is notified directly with the NormalFeedback
            ' reason.
            For Each Wiez As WiezSystemAPulpit In WieziDoElementowPulpitow
                Wiez.ElementPlansz.FeedbackFromDCCItem(m_Stan, Wiez, IBindToDCCItem.FeedbackReason.NormalFeedback, Me, Nothing)
            Next
        End If
    End Function
    Public Overrides Function ZmianaStanu(ByVal Stan As Integer, ByVal Poczatek As Boolean, ByVal wiez As WiezSystemAPulpit, ByVal elem As IBindToDCCItem, ByVal SynchStanu As Boolean, ByVal callback As EndOfJobCallback) As Boolean
        If Me.WezLenzSystem.Status_Tryb < DccEngine.PowerStatuses.Status_9Rozlaczony Then
            Dim buf2(16) As Byte
            buf2(0) = &H52 : buf2(1) = CByte(Me.Adres)
            Dim O As Byte
            ' Poczatek selects &H88 over &H80 in the command byte.
            If Poczatek Then O = &H88 Else O = &H80
            ' Bit 0 is set when (Stan = 0) Xor Odwrotnie, and bits 1-2 carry SubAdres Mod 4. For
            ' example, SubAdres 2, Stan 0, Odwrotnie False and Poczatek True give &H88 Or 1 Or 4 =
            ' &H8D.
            If (Stan = 0) Xor (Me.Odwrotnie) Then
                buf2(2) = CByte(O Or 1 Or ((Me.SubAdres Mod 4) << 1))
            Else
                buf2(2) = CByte(O Or ((Me.SubAdres Mod 4) << 1))
            End If
            Dim buf1(16) As Byte
            buf1(0) = &H42 : buf1(1) = CByte(Me.Adres)
            ' The requested state is kept so that a later Autofeedback can copy it into m_Stan.
            m_StanWyslany = Stan
            WezLenzSystem.SendAsynch(buf2, 3, buf1, 2, My.Resources.Systemy_LenzZwrotnica_Change & Me.Adres, True, callback, 0, False)
        Else
            Me.m_StanWyslany = Stan
            If callback IsNot Nothing Then callback.CallCallback()
        End If
        Return True
    End Function

    Public Overrides Sub Feedback(ByVal Nible As Byte, ByVal Flagi As Byte)
        ' A zero Nible covers sub-addresses 0-1 and a non-zero one covers 2-3; the bit pair is
        ' then picked as in OdczytajStanZDCC.
        If Me.SubAdres < 2 Then
            If Nible <> 0 Then Return
        ElseIf Nible = 0 Then
            Return
        End If

        Dim Numer4 As Integer
        Dim nowy As Integer = m_Stan
        If (Me.SubAdres And 1) Then Numer4 = (Flagi And &HCS) >> 2 Else Numer4 = (Flagi And &H3S)
        If Numer4 = 2 Then
            If Not Odwrotnie Then
                nowy = 0
            Else
                nowy = 1
            End If
        ElseIf Numer4 = 1 Then
            If Not Odwrotnie Then
                nowy = 1
            Else
                nowy = 0
            End If
        End If
        If nowy <> Me.m_Stan Then
            m_Stan = nowy
            ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.NormalFeedback, Nothing)
        End If
    End Sub
    Public Overrides Sub ZmianaStanu_FeedBack(ByVal powod As IBindToDCCItem.FeedbackReason, ByVal par As Object)
        If powod = IBindToDCCItem.FeedbackReason.Autofeedback Then m_Stan = m_StanWyslany
        MyBase.ZmianaStanu_FeedBack(powod, par)
    End Sub
    Public Overloads Shared Function LiczNrZwrotnicy(ByVal Adres As Integer, ByVal NumerPary As Integer) As Integer
        ' Four turnouts share one address, numbered from 1. For example, Adres 5 with pair 2 gives
        ' 23.
        Return Adres * 4 + (NumerPary Mod 4) + 1
    End Function
    Public Overloads Shared Sub LiczAdresNumer(ByVal NrZwrotnicy As Integer, ByRef adres As Integer, ByRef Numer As Integer)
        ' This is the inverse of LiczNrZwrotnicy: 23 gives address 5 and number 2. Numbers below 1
        ' fall back to 0 and 0.
        If NrZwrotnicy >= 1 Then
            adres = (NrZwrotnicy - 1) \ 4
            Numer = (NrZwrotnicy - 1) Mod 4
        Else
            adres = 0 : Numer = 0
        End If
    End Sub
End Class


End Namespace
