' Defines two serializable DDW system elements: an accessory decoder that is switched and queried
' with text commands, and a feedback input whose state callers push in. The decoder builds "SET"
' and "GET" lines from the subsystem number, address and sub-address and sends them over the
' system's channel. GA_Dekoduj parses the replies, stores the state and raises feedback. Both
' classes rely on the base class for name, address and state storage, and use the "Wersja3" key to
' tell apart older saved data.
Namespace DDW
  <Serializable()> _
  Public Class DDWDekoderAkcesoriow : Inherits SystemElementBaza

    ''' <summary>
    ''' Starts at -1, which is also what ZmianaStanu sends when no delay applies; a stored 0 is sent
    ''' as -1 too.
    ''' </summary>
    Private _Opoznienie As Integer = -1
    Public Property Opoznienie() As Integer
      Get
        Return _Opoznienie
      End Get
      Set(ByVal value As Integer)
        ' Equal values return early so the element is not marked dirty without a real change.
        If _Opoznienie = value Then Return
        _Opoznienie = value
        UstawDirty()
      End Set
    End Property

    Public Sub New()
      MyBase.New(My.Resources.DCCItemName_AccessoryDecoder, RodzajeAdresowania.Akcesoria, 1, 0, 1)
    End Sub

    'required by ISerializable
    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      ' Saves below version 3 kept the output under "NrWyjscia", so it is copied into SubAdres.
      ' The delay exists only from version 2, so older data keeps -1.
      MyBase.New(info, context, RodzajeAdresowania.Akcesoria, 1, 0, 1)
      Dim wersionNumber As Integer = info.GetInt32("Wersja3")
      If wersionNumber < 3 Then SubAdres = info.GetInt32("NrWyjscia")
      If wersionNumber >= 2 Then
        _Opoznienie = info.GetInt32("Delay")
      End If
    End Sub

    'required by ISerializable
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
      ' "NrWyjscia" is still written so the layout matches what older readers expect; version 3
      ' readers ignore it.
      info.AddValue("NrWyjscia", SubAdres)
      info.AddValue("Delay", _Opoznienie)
      info.AddValue("Wersja3", 3)
    End Sub

    Public Overrides Function ToString() As String
      ' Without an attached system the address is not shown, only the name.
      If Me.System Is Nothing Then Return Nazwa
      Return Nazwa & " " & String.Format(My.Resources.Systemy_DDWDekAkces_Name, Adres.ToString, SubAdres.ToString)
    End Function

    ''' <summary>
    ''' Reads the output state from the station. For subsystem 2, address 22 and sub-address 1 the
    ''' query is "GET 2 GA 22 1".
    ''' </summary>
    Public Sub OdczytajStanZDCC()
      Dim sb As New Text.StringBuilder
      sb.Append("GET ")
      sb.Append(DDWSystem.NrPodsystemu)
      sb.Append(" GA ")
      sb.Append(Adres)
      sb.Append(" ")
      sb.Append(SubAdres)
      Dim Odp As Odpowiedz = Nothing
      ' If this exchange reports failure, the GA address is initialised with the system's protocol
      ' and parameters and the GET is sent again. The retry's reply goes to GA_Dekoduj just like a
      ' first-try reply.
      If Not DDWSystem.Kanal.WyslijIOdbierz(sb.ToString, Odp, 416, -1, -1) Then
        Dim sbi As New Text.StringBuilder
        sbi.Append("INIT ")
        sbi.Append(DDWSystem.NrPodsystemu)
        sbi.Append(" GA ")
        sbi.Append(Adres)
        sbi.Append(" ")
        sbi.Append(DDWSystem.GA_Protokol)
        sbi.Append(" ")
        sbi.Append(DDWSystem.GA_Parametry)

        DDWSystem.Kanal.WyslijIOdbierz(sbi.ToString, -1, -1, -1)
        DDWSystem.Kanal.WyslijIOdbierz(sb.ToString, Odp, -1, -1, -1)
      End If

      GA_Dekoduj(Odp, IBindToDCCItem.FeedbackReason.DccItemStateRead)
    End Sub

    ''' <summary>
    ''' Sends the command only while the system is not disconnected, but m_Stan is updated in both
    ''' cases. Any exception is passed to the callback together with a False result; success calls
    ''' the callback with no arguments.
    ''' </summary>
    Public Overrides Function ZmianaStanu(ByVal Stan As Integer, ByVal Poczatek As Boolean, ByVal wiez As WiezSystemAPulpit, ByVal elem As IBindToDCCItem, ByVal SynchStanu As Boolean, ByVal callback As EndOfJobCallback) As Boolean
      Try
        If DDWSystem.Status_Tryb <> DccEngine.PowerStatuses.Status_9Rozlaczony Then
          Dim sb As New Text.StringBuilder
          sb.Append("SET ")
          sb.Append(DDWSystem.NrPodsystemu)
          sb.Append(" GA ")
          sb.Append(Adres)
          sb.Append(" ")
          sb.Append(Me.SubAdres)
          sb.Append(" ")
          sb.Append(Stan)
          sb.Append(" ")
          ' A delay of 0 is sent as -1. State 1 on address 22, sub-address 1, subsystem 2 gives
          ' "SET 2 GA 22 1 1 -1".
          If Opoznienie = 0 Then sb.Append("-1") Else sb.Append(Opoznienie)
          DDWSystem.Kanal.WyslijIOdbierz(sb.ToString, -1, -1, -1)
        End If
        m_Stan = Stan
      Catch ex As Exception
        If callback IsNot Nothing Then callback.CallCallback(Nothing, ex)
        Return False
      End Try
      If callback IsNot Nothing Then callback.CallCallback()
      Return True
    End Function

    Public Sub GA_Dekoduj(ByVal odp As Odpowiedz, ByVal PowodZmiany As IBindToDCCItem.FeedbackReason)
      GA_Dekoduj(odp.Bufor.Split(" "c), PowodZmiany)
    End Sub

    ''' <summary>
    ''' The reply is split on spaces. The code expects s(1) to be "100", s(3) the subsystem, s(4)
    ''' "GA", s(5) the address, s(6) the sub-address and s(7) the state. A reply for any other
    ''' subsystem, address or sub-address, or one that is too short, leaves the state untouched. A
    ''' non-numeric field makes CDbl or CInt throw.
    ''' </summary>
    Public Sub GA_Dekoduj(ByVal s() As String, ByVal PowodZmiany As IBindToDCCItem.FeedbackReason)
      'GET 2 GA 22 1
      '100
      '<GET> <2> <GA> <22 - adres> <0 - wyjscie> <1 - stan>
      If UBound(s) >= 5 Then
        If s(4) = "GA" AndAlso CDbl(s(3)) = DDWSystem.NrPodsystemu AndAlso CDbl(s(5)) = Adres Then
        Else
          Exit Sub
        End If
      Else
        Exit Sub
      End If

      If s(1) <> "100" Then Exit Sub
      If UBound(s) >= 7 Then
        If CDbl(s(6)) = SubAdres Then
        Else
          Exit Sub
        End If
      Else
        Exit Sub
      End If

      ' The parsed state is stored before the feedback is raised, so listeners see the new value;
      ' the caller's reason is passed through.
      Dim Stan As Integer = CInt(s(7))
      m_Stan = Stan
      ZmianaStanu_FeedBack(PowodZmiany, Nothing)
    End Sub

    ''' <summary>
    ''' DirectCast throws if System is set to a system of another type.
    ''' </summary>
    Public Function DDWSystem() As DDWSystem
      Return DirectCast(Me.System, DDWSystem)
    End Function

  End Class

  <Serializable()> _
  Public Class DDWFeedback : Inherits SystemElementBaza

    Public Sub New()
      MyBase.New(My.Resources.DCCItemName_Feedback, RodzajeAdresowania.InformacjaZwrotna, 1, 0, 0)
      ' -1 ensures the first Feedback with any real state counts as a change.
      m_Stan = -1
    End Sub

    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      MyBase.New(info, context, RodzajeAdresowania.InformacjaZwrotna, 1, 0, 0)
      ' The state is not saved, so a loaded input always starts at -1 again.
      m_Stan = -1
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
      info.AddValue("Wersja3", 1)
    End Sub

    Public Overrides Function ToString() As String
      If Me.System Is Nothing Then Return Nazwa
      Return Nazwa & " " & String.Format(My.Resources.Systemy_DDWFeedback_Name, Adres.ToString)
    End Function

    ''' <summary>
    ''' Repeated reports of the same state are dropped, so feedback fires only on a real change.
    ''' </summary>
    Public Sub Feedback(ByVal NowyStan As Integer)
      If NowyStan = m_Stan Then Return
      m_Stan = NowyStan
      ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.NormalFeedback, Nothing)
    End Sub

  End Class
End Namespace
