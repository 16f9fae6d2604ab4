' Models a signal cell placed on a straight track piece, in arm variants (Types below 100) and
' light variants (100 and up), and keeps it in step with the DCC outputs bound to it. Requests
' from clicks, routes and remote clients enter through the SetSignal overloads, which all end in
' the four-argument SetSignal. That one either applies the new signal at once, forwards it to the
' remote server, or commands the bound outputs and starts a timer. Completion comes back through
' FeedbackFromDCCItem, from real feedback or from the autofeedback that minalCzas_Wylaczenie
' requests, while a timeout or a failed command reverts through PokazBlad. The pending change
' lives in ZmianaStanu_callback, ParamStanu and the two timer fields, and only one change may be
' pending at a time; HandleOnDraw paints arms or lamps from CurrSignal.
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports System.Xml


''' <summary>
''' Serialized through the custom constructor and GetObjectData below, so every field added here
''' needs a key in both. Stan and m_CurrSignal are not written, so a loaded or cloned signal starts
''' at Stop with both Stan entries 0, and these two agree with each other (positions 0,0 decode to
''' Stop in FeedbackFromDCCItem).
''' </summary>
<Serializable()> _
Public Class Semaphore
    Inherits PlanszaTor
    Implements ISemaphore

    ''' <summary>
    ''' Pairs a Types value with its display text; ToString returns only the text, so any list bound
    ''' to these items shows the names while the caller reads Typ back from the chosen item.
    ''' </summary>
    Public Structure Typy_Item
        Public Typ As Types
        Public Nazwa As String
        Public Overrides Function ToString() As String
            Return Nazwa
        End Function
    End Structure

    ''' <summary>
    ''' Same pattern as Typy_Item for the DCC wiring kinds returned by RodzajeDCC_Lista and
    ''' RodzajeDCC_ListaFiltrowana.
    ''' </summary>
    Public Structure RodzajeDCC_Item
        Public Rodzaj As RodzajeDCC
        Public Nazwa As String
        Public Overrides Function ToString() As String
            Return Nazwa
        End Function
    End Structure


    ''' <summary>
    ''' Pairs a bind type with its display text; RodzajeWiezi_Lista builds arrays of these, and
    ''' GetBindName searches them to name an existing bind.
    ''' </summary>
    Public Structure RodzajeWiezi_Item
        Public mRodzajWiezi As RodzajeWiezi
        Public mNazwa As String
        Public Overrides Function ToString() As String
            Return mNazwa
        End Function
    End Structure

#Region "Konstruktory i właściwości"

    ''' <summary>
    ''' Takes only the corners of the track t and the direction of wzorzec; type, DCC kind and both
    ''' timings keep their field defaults (Swietlny2, Semafor_DekAkc_BezFB, 0 and 0) rather than
    ''' being copied.
    ''' </summary>
    Public Sub New(ByVal t As PlanszaTor, ByVal wzorzec As Semaphore)
        MyBase.New(t.Corner1a, t.Corner1b)
        Me.m_DirectionBack = wzorzec.m_DirectionBack
    End Sub

    ''' <summary>
    ''' Direction is fixed here and never changes afterwards, because DirectionBack has no setter.
    ''' </summary>
    Public Sub New(ByVal rogPoczatek As Corners, ByVal rogKoniec As Corners, ByVal SemaforWTyl As Boolean)
        MyBase.New(rogPoczatek, rogKoniec)
        Me.m_DirectionBack = SemaforWTyl
    End Sub

    ''' <summary>
    ''' Deserialization constructor; the base reads its own keys first, then the keys written by
    ''' GetObjectData. "Wersja3" tells whether the timing keys exist at all.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        ' Streams written before VERSION reached 2 have no "czasPrzelaczenia" or "czasAwarii"
        ' keys, so reading them unconditionally would throw.
        Dim wersja As Integer = info.GetInt32("Wersja3")
        Me.m_DirectionBack = (info.GetInt32("WTyl") <> 0)
        Me.m_Type = info.GetInt32("Typ")
        Me.m_DccType = info.GetInt32("RodzajDCC")
        ' Older streams get the same SwitchingTime default that the DccType setter applies, so a
        ' loaded signal behaves as if its DCC kind had just been chosen. Example: an old stream
        ' with RodzajDCC = Semafor_DekAkc_ZFB loads with SwitchingTime -1 and ErrorTime 0.
        If wersja < 2 Then
            If Me.DccType = RodzajeDCC.Semafor_DekAkc_BezFB_FB OrElse DccType = RodzajeDCC.Semafor_DekAkc_ZFB Then
                m_SwitchingTime = -1
            Else
                m_SwitchingTime = 0
            End If
            m_ErrorTime = 0
        Else
            m_SwitchingTime = info.GetInt32("czasPrzelaczenia")
            m_ErrorTime = info.GetInt32("czasAwarii")
        End If
    End Sub

    ''' <summary>
    ''' Written both as "Wersja3" in the binary stream and as "Version3" in XML; the deserializing
    ''' constructor treats anything below 2 as lacking the timing fields.
    ''' </summary>
    Private Const VERSION As Integer = 2
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("WTyl", Me.m_DirectionBack)
        info.AddValue("Typ", CInt(m_Type))
        info.AddValue("RodzajDCC", CInt(m_DccType))
        info.AddValue("czasPrzelaczenia", m_SwitchingTime)
        info.AddValue("czasAwarii", m_ErrorTime)
        info.AddValue("Wersja3", VERSION)
    End Sub

    ''' <summary>
    ''' Writes one "Semaphore" element; the attributes here are added after whatever
    ''' SaveToXML_PlanszaTor writes inside that element.
    ''' </summary>
    Public Overrides Sub SaveToXML(ByVal x As XmlWriter)
        x.WriteStartElement("Semaphore")

        SaveToXML_PlanszaTor(x)

        x.WriteAttributeString("Version3", XmlConvert.ToString(VERSION))
        ' DirectionBack is written only when True, and SwitchingTime and ErrorTime only when
        ' nonzero, so a reader must take a missing attribute as False or 0.
        If Me.DirectionBack Then x.WriteAttributeString("DirectionBack", XmlConvert.ToString(Me.DirectionBack))
        x.WriteAttributeString("Type", XmlConvert.ToString(Me.Type2))
        x.WriteAttributeString("DccType", XmlConvert.ToString(Me.DccType))
        If Me.SwitchingTime <> 0 Then x.WriteAttributeString("SwitchingTime", XmlConvert.ToString(Me.SwitchingTime))
        If Me.ErrorTime <> 0 Then x.WriteAttributeString("ErrorTime", XmlConvert.ToString(Me.ErrorTime))

        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Used in error texts by SetSignal and minalCzas_Timeout, so the resource prefix shows up in
    ''' those messages too.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return My.Resources.PlanszaSemafor_ToString_Prefix & Name
    End Function

    ''' <summary>
    ''' Copies only corners and direction; type, DCC kind and timings revert to their defaults, as
    ''' with the copying constructor above.
    ''' </summary>
    Public Overrides Function Clone() As CellBase
        Return New Semaphore(Me.Corner1a, Me.Corner1b, Me.m_DirectionBack)
    End Function

    Protected Overrides Function NazwaBazowa() As String
        Return My.Resources.PlanszaSemafor_Name_Default
    End Function

    Protected Overrides Function NumerujLiterowo() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Accepts only a track with a single path (Corner2a is aaNon) whose start corner is odd and
    ''' whose end lies four steps further round modulo 8. Example: Corner1a 1 needs Corner1b 5, and
    ''' Corner1a 7 needs (7 + 4) Mod 8 = 3; any even start corner is rejected.
    ''' </summary>
    Public Shared Function CzyTorDlaSemafora(ByVal t As PlanszaTor) As Boolean
        If t.Corner2a <> Corners.aaNon Then Return False

        Dim cor As Integer = t.Corner1a
        If (cor Mod 2) <> 1 Then Return False

        If (((cor + 4) Mod 8)) <> t.Corner1b Then Return False

        Return True
    End Function

    ''' <summary>
    ''' If a change is still pending (either timer exists), it is ended as a timeout:
    ''' minalCzas_Timeout clears the timers and PokazBlad reverts the commanded outputs and fails
    ''' the waiting callback, so nothing is left waiting on this signal.
    ''' </summary>
    Public Overrides Sub Rozlacz()
        If (Me.ZmianaStanu_timerTimeout IsNot Nothing) OrElse (Me.ZmianaStanu_timerWylacz IsNot Nothing) Then
            minalCzas_Timeout(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Click coordinates are ignored; every click steps to the next signal through the NextSignal
    ''' case of the three-argument SetSignal.
    ''' </summary>
    Protected Overrides Sub ChangeStateFromUI_Direct(ByVal ClickX As Integer, ByVal ClickY As Integer, ByVal callback As EndOfJobCallback)
        If Not Me.Engine Is Nothing Then Me.Engine.CheckMainThread()
        SetSignal(ISemaphore.UISignalTypes.NextSignal, callback, 0)
    End Sub

    ''' <summary>
    ''' NrZwrotnicy and ReservedByRoute are not used. The error state is checked before the
    ''' pending-change state, so a signal that is both in error and waiting reports CanNot_Error
    ''' unless IgnorujBlad is set.
    ''' </summary>
    Public Overrides Function CanChangeState(ByVal IgnorujBlad As Boolean, ByVal NrZwrotnicy As Integer, ByVal ReservedByRoute As Route) As CanChangeState_Answer
        If Not Me.Engine Is Nothing Then Me.Engine.CheckMainThread()
        If (Not IgnorujBlad) AndAlso (Me.WarningShow = WarningTypes.JestBlad) Then
            Return CanChangeState_Answer.CanNot_Error
        ElseIf (Me.ZmianaStanu_timerTimeout IsNot Nothing) OrElse (Me.ZmianaStanu_timerWylacz IsNot Nothing) Then
            Return CanChangeState_Answer.CanNot_Wait
        Else
            Return CanChangeState_Answer.Yes
        End If
    End Function

#End Region

#Region "Obsługa interfejsu ISemaphore"

    ''' <summary>
    ''' Chooses which corner counts as the exit in CheckSemaphoreDirection and which corner
    ''' HandleOnDraw anchors the drawing at; set only by the constructors.
    ''' </summary>
    Private m_DirectionBack As Boolean
    Public ReadOnly Property DirectionBack() As Boolean
        Get
            Return Me.m_DirectionBack
        End Get
    End Property


    ''' <summary>
    ''' SetSignal, FeedbackFromDCCItem and HandleOnDraw split arm from light handling with "Type
    ''' &lt; 100" or "Type &lt; Types.Swietlny2", so a new arm type must stay below 100 and a new
    ''' light type at 100 or above.
    ''' </summary>
    Public Enum Types
        Ksztaltowy1 = 1
        Ksztaltowy2Sprzezony = 2
        Ksztaltowy2 = 3
        Swietlny2 = 100
        Swietlny3 = Swietlny2 + 1
    End Enum

    ''' <summary>
    ''' Typed view of the Integer Type property, hidden from property browsers; setting it goes
    ''' through Type's setter, so the dirty flag and redraw still happen.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property Type2() As Types
        Get
            Return CType(Type, Types)
        End Get
        Set(ByVal value As Types)
            Type = CType(value, Integer)
        End Set
    End Property
    Private m_Type As Types = Types.Swietlny2
    ''' <summary>
    ''' Any integer is stored without a range check; values outside Types give "?" from Typy_Opis
    ''' and make RodzajeWiezi_Lista throw for the accessory-decoder kinds. Setting the same value
    ''' again does not mark the sheet dirty or redraw.
    ''' </summary>
    Public Property Type() As Integer
        Get
            Return m_Type
        End Get
        Set(ByVal value As Integer)
            If CType(value, Integer) = m_Type Then Return
            m_Type = CType(value, Types)
            SetDirty()
            Redraw(Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Bind types linking an output to this signal. The Gorne values drive Stan(0) and the Dolne
    ''' values drive Stan(1). Values 1 and 2 are commanded with the position itself; values 3 to 6
    ''' are separate outputs switched to 1 to move one way and back to 0 afterwards; 10 to 12 are
    ''' lamps; 20 to 23 only report positions.
    ''' </summary>
    Public Enum RodzajeWiezi
        UrzadzenieRamie_Gorne = 1
        UrzadzenieRamie_Dolne = 2

        UrzadzenieRamie_Gorne_WGore = 3
        UrzadzenieRamie_Dolne_WGore = 4
        UrzadzenieRamie_Gorne_WDol = 5
        UrzadzenieRamie_Dolne_WDol = 6

        Urzadzenie_Zielony = 10
        Urzadzenie_Czerwony = 11
        Urzadzenie_Pomaranczowy = 12

        UrzadzenieRamie_GorneFB_WGore = 20
        UrzadzenieRamie_GorneFB_WDol = 21
        UrzadzenieRamie_DolneFB_WGore = 22
        UrzadzenieRamie_DolneFB_WDol = 23
    End Enum

    ''' <summary>
    ''' Wiring kinds offered for the signal. Semafor_DekAkc_ZFB and Semafor_DekAkc_BezFB_FB default
    ''' SwitchingTime to -1, so a change waits for feedback under a timeout, while the other kinds
    ''' use a fixed switching delay.
    ''' </summary>
    Public Enum RodzajeDCC
        Semafor_DekAkc_BezFB = 0
        Semafor_DekAkc_ZFB = 1
        Semafor_DekAkc_BezFB_FB = 2

        Semafor_Zwrotnica = 10
    End Enum

    ''' <summary>
    ''' Changing the kind resets SwitchingTime and so overwrites any value set by hand. Example:
    ''' switching to Semafor_DekAkc_ZFB sets it to -1, and switching back to Semafor_Zwrotnica sets
    ''' it to 0. Setting the same kind again leaves the timing alone.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property DccType() As RodzajeDCC
        Get
            Return m_DccType
        End Get
        Set(ByVal value As RodzajeDCC)
            If Me.m_DccType <> value Then
                m_DccType = value
                If value = RodzajeDCC.Semafor_DekAkc_BezFB_FB OrElse value = RodzajeDCC.Semafor_DekAkc_ZFB Then
                    m_SwitchingTime = -1
                Else
                    m_SwitchingTime = 0
                End If
                SetDirty()
            End If
        End Set
    End Property
    Private m_DccType As RodzajeDCC = RodzajeDCC.Semafor_DekAkc_BezFB
    ''' <summary>
    ''' Milliseconds before a change is completed by autofeedback. 0 means the bound system's
    ''' CzasPrzelaczenia is used; a negative value means no switching timer, and SetSignal arms a
    ''' timeout of ErrorTime instead.
    ''' </summary>
    Private m_SwitchingTime As Long
    Public Property SwitchingTime() As Long
        Get
            Return Me.m_SwitchingTime
        End Get
        Set(ByVal value As Long)
            If value = Me.m_SwitchingTime Then Return
            Me.m_SwitchingTime = value
            SetDirty()
        End Set
    End Property
    ''' <summary>
    ''' Milliseconds allowed for feedback when SwitchingTime is negative; 0 means the bound system's
    ''' CzasAwarii is used. It is not read when SwitchingTime is 0 or more.
    ''' </summary>
    Private m_ErrorTime As Long
    Public Property ErrorTime() As Long
        Get
            Return Me.m_ErrorTime
        End Get
        Set(ByVal value As Long)
            If value = Me.m_ErrorTime Then Return
            Me.m_ErrorTime = value
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' The signal shown and reported; starts at Stop. It changes only when a change completes,
    ''' never when one is merely started, so during a pending change it still holds the old signal.
    ''' </summary>
    Private m_CurrSignal As ISemaphore.UISignalTypes = ISemaphore.UISignalTypes.Signal_Stop
    Public ReadOnly Property CurrSignal() As ISemaphore.UISignalTypes
        Get
            Return m_CurrSignal
        End Get
    End Property
    ''' <summary>
    ''' Two entries, used only by arm types. Stan(0) holds the position driven by the Gorne binds (0
    ''' for Stop, 1 otherwise) and Stan(1) the position driven by the Dolne binds (1 only for Slowly
    ''' on Ksztaltowy2). SetSignal compares targets against these to decide which outputs to
    ''' command.
    ''' </summary>
    Private Stan(1) As Integer

    ''' <summary>
    ''' NrPodelementu is ignored; the result depends only on the bind type.
    ''' RodzajeDCC_ListaFiltrowana calls this with every bind type it finds to ask the systems for
    ''' matching item kinds, so a new RodzajeWiezi value needs a case here or it throws.
    ''' </summary>
    Public Overrides Function GetDccItemType(ByVal NrPodelementu As Integer, ByVal RodzajWiezi As Integer) As SystemBaza.DccItemTypes
        Select Case CType(RodzajWiezi, RodzajeWiezi)
            Case RodzajeWiezi.UrzadzenieRamie_Gorne, RodzajeWiezi.UrzadzenieRamie_Dolne
                Return SystemBaza.DccItemTypes.DekoderZwrotnicy
            Case RodzajeWiezi.UrzadzenieRamie_Gorne_WGore, RodzajeWiezi.UrzadzenieRamie_Dolne_WGore
                Return SystemBaza.DccItemTypes.DekoderUrzadzen
            Case RodzajeWiezi.UrzadzenieRamie_Gorne_WDol, RodzajeWiezi.UrzadzenieRamie_Dolne_WDol
                Return SystemBaza.DccItemTypes.DekoderUrzadzen
            Case RodzajeWiezi.Urzadzenie_Zielony, RodzajeWiezi.Urzadzenie_Czerwony, RodzajeWiezi.Urzadzenie_Pomaranczowy
                Return SystemBaza.DccItemTypes.DekoderUrzadzen
            Case RodzajeWiezi.UrzadzenieRamie_GorneFB_WGore, RodzajeWiezi.UrzadzenieRamie_GorneFB_WDol
                Return SystemBaza.DccItemTypes.InformacjaZwrotna
            Case RodzajeWiezi.UrzadzenieRamie_DolneFB_WGore, RodzajeWiezi.UrzadzenieRamie_DolneFB_WDol
                Return SystemBaza.DccItemTypes.InformacjaZwrotna
            Case Else
                Throw New ApplicationException("Internal error: Unknown bind type")
        End Select
    End Function

    ''' <summary>
    ''' Unknown values give "?" rather than throwing, so a stored out-of-range Type still has some
    ''' text.
    ''' </summary>
    Public Shared Function Typy_Opis(ByVal t As Types) As String
        Select Case t
            Case Types.Ksztaltowy1 : Return My.Resources.PlanszaSemafor_Type_Sem1Arm
            Case Types.Ksztaltowy2 : Return My.Resources.PlanszaSemafor_Type_Sem2Arm
            Case Types.Ksztaltowy2Sprzezony : Return My.Resources.PlanszaSemafor_Type_Sem2ArmCoup

            Case Types.Swietlny2 : Return My.Resources.PlanszaSemafor_Type_Light2RedGreet
            Case Types.Swietlny3 : Return My.Resources.PlanszaSemafor_Type_Light3RedGreenOrange
            Case Else : Return "?"
        End Select
    End Function

    ''' <summary>
    ''' A fresh five-entry array each call, in display order; Ksztaltowy2 is listed before
    ''' Ksztaltowy2Sprzezony even though its enum value is higher.
    ''' </summary>
    Public Shared Function Typy_Lista() As Typy_Item()
        Dim lista(4) As Typy_Item

        lista(0).Typ = Types.Ksztaltowy1
        lista(0).Nazwa = Typy_Opis(lista(0).Typ)

        lista(1).Typ = Types.Ksztaltowy2
        lista(1).Nazwa = Typy_Opis(lista(1).Typ)

        lista(2).Typ = Types.Ksztaltowy2Sprzezony
        lista(2).Nazwa = Typy_Opis(lista(2).Typ)

        lista(3).Typ = Types.Swietlny2
        lista(3).Nazwa = Typy_Opis(lista(3).Typ)

        lista(4).Typ = Types.Swietlny3
        lista(4).Nazwa = Typy_Opis(lista(4).Typ)

        Return lista
    End Function

    ''' <summary>
    ''' Unknown kinds give "?" rather than throwing.
    ''' </summary>
    Public Shared Function RodzajeDCC_Opis(ByVal t As RodzajeDCC) As String
        Select Case t
            Case RodzajeDCC.Semafor_DekAkc_BezFB : Return My.Resources.DCCItemName_AccessoryDecoder
            Case RodzajeDCC.Semafor_DekAkc_ZFB : Return My.Resources.DCCItemName_AccessoryDecoderFeedback
            Case RodzajeDCC.Semafor_DekAkc_BezFB_FB : Return My.Resources.DCCItemName_AccessoryDekoderAndFeedback
            Case RodzajeDCC.Semafor_Zwrotnica : Return My.Resources.DCCItemName_SwitchDecoder
            Case Else : Return "?"
        End Select
    End Function

    ''' <summary>
    ''' Builds a new list on every call, so callers may remove entries; RodzajeDCC_ListaFiltrowana
    ''' relies on this when it trims the list in place.
    ''' </summary>
    Public Shared Function RodzajeDCC_Lista() As List(Of RodzajeDCC_Item)
        Return New List(Of RodzajeDCC_Item) From {New RodzajeDCC_Item With {.Rodzaj = RodzajeDCC.Semafor_Zwrotnica, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Semafor_Zwrotnica)}, _
                                                  New RodzajeDCC_Item With {.Rodzaj = RodzajeDCC.Semafor_DekAkc_BezFB, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Semafor_DekAkc_BezFB)}, _
                                                  New RodzajeDCC_Item With {.Rodzaj = RodzajeDCC.Semafor_DekAkc_ZFB, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Semafor_DekAkc_ZFB)}, _
                                                  New RodzajeDCC_Item With {.Rodzaj = RodzajeDCC.Semafor_DekAkc_BezFB_FB, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Semafor_DekAkc_BezFB_FB)}}
    End Function

    ''' <summary>
    ''' With no systems in the engine the full list is returned unfiltered. Otherwise a kind is kept
    ''' when at least one of its bind types, for type t, has a non-empty PodajListeNowychElementow
    ''' in some system. Needs Engine to be set.
    ''' </summary>
    Public Function RodzajeDCC_ListaFiltrowana(ByVal t As Types) As List(Of RodzajeDCC_Item)
        Dim lista As List(Of RodzajeDCC_Item) = RodzajeDCC_Lista()
        If Me.Engine.Systemy.Count > 0 Then
            ' Walks backwards so RemoveAt does not shift the entries still to be visited.
            For idxDCCType As Integer = lista.Count - 1 To 0 Step -1
                Dim ElementDozwolony As Boolean = False

                ' A Nothing result means the kind has no binds for this type, so the kind is
                ' removed. Example: for Swietlny3, both Semafor_DekAkc_BezFB_FB and
                ' Semafor_Zwrotnica return Nothing, so only the two plain accessory-decoder kinds
                ' can remain.
                Dim listaWiezi() As RodzajeWiezi_Item = RodzajeWiezi_Lista(lista(idxDCCType).Rodzaj, t)
                If listaWiezi IsNot Nothing Then
                    For Each BW As RodzajeWiezi_Item In listaWiezi
                        For Each sys As SystemBaza In Me.Engine.Systemy
                            ' The inner loops stop at the first system that offers an item, since
                            ' one match is enough to keep the kind.
                            If sys.PodajListeNowychElementow(GetDccItemType(0, BW.mRodzajWiezi)).Count > 0 Then ElementDozwolony = True
                            If ElementDozwolony Then Exit For
                        Next
                        If ElementDozwolony Then Exit For
                    Next
                End If

                If Not ElementDozwolony Then lista.RemoveAt(idxDCCType)
            Next
        End If
        Return lista
    End Function

    ''' <summary>
    ''' Returns the binds a signal of this kind and type may use, in display order, or Nothing when
    ''' the combination has none. Counts: plain accessory kinds give 2, 4, 2 or 3 entries by type;
    ''' the feedback kind gives 4 or 8 for arm types; Semafor_Zwrotnica gives 1 or 2.
    ''' Ksztaltowy2Sprzezony offers only Gorne binds, like Ksztaltowy1.
    ''' </summary>
    Public Shared Function RodzajeWiezi_Lista(ByVal r As RodzajeDCC, ByVal typ As Types) As RodzajeWiezi_Item()
        Dim bindlist() As RodzajeWiezi_Item = Nothing
        Select Case r
            Case RodzajeDCC.Semafor_DekAkc_BezFB, RodzajeDCC.Semafor_DekAkc_ZFB
                If (typ = Types.Ksztaltowy1) Or (typ = Types.Ksztaltowy2Sprzezony) Then
                    ReDim bindlist(1)
                    bindlist(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore : bindlist(0).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Up
                    bindlist(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol : bindlist(1).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Down
                ElseIf (typ = Types.Ksztaltowy2) Then
                    ReDim bindlist(3)
                    bindlist(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore : bindlist(0).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Up
                    bindlist(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol : bindlist(1).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Down
                    bindlist(2).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Dolne_WGore : bindlist(2).mNazwa = My.Resources.PlanszaSemafor_BindType_2Arm_Up
                    bindlist(3).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Dolne_WDol : bindlist(3).mNazwa = My.Resources.PlanszaSemafor_BindType_2Arm_Down
                ElseIf (typ = Types.Swietlny2) Then
                    ReDim bindlist(1)
                    bindlist(0).mRodzajWiezi = RodzajeWiezi.Urzadzenie_Czerwony : bindlist(0).mNazwa = My.Resources.PlanszaSemafor_BindType_SignalRed
                    bindlist(1).mRodzajWiezi = RodzajeWiezi.Urzadzenie_Zielony : bindlist(1).mNazwa = My.Resources.PlanszaSemafor_BindType_SignalGreen
                ElseIf (typ = Types.Swietlny3) Then
                    ReDim bindlist(2)
                    bindlist(0).mRodzajWiezi = RodzajeWiezi.Urzadzenie_Czerwony : bindlist(0).mNazwa = My.Resources.PlanszaSemafor_BindType_SignalRed
                    bindlist(1).mRodzajWiezi = RodzajeWiezi.Urzadzenie_Zielony : bindlist(1).mNazwa = My.Resources.PlanszaSemafor_BindType_SignalGreen
                    bindlist(2).mRodzajWiezi = RodzajeWiezi.Urzadzenie_Pomaranczowy : bindlist(2).mNazwa = My.Resources.PlanszaSemafor_BindType_SignalOrange
                Else
                    Throw New NotSupportedException("Internal error: Unknown semaphore type: " & CType(typ, Integer))
                End If

            ' Adds the feedback-only binds beside the output binds. Light types get Nothing here
            ' rather than an exception.
            Case RodzajeDCC.Semafor_DekAkc_BezFB_FB
                If (typ = Types.Ksztaltowy1) Or (typ = Types.Ksztaltowy2Sprzezony) Then
                    ReDim bindlist(3)
                    bindlist(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore : bindlist(0).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Up
                    bindlist(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol : bindlist(1).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Down
                    bindlist(2).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_GorneFB_WGore : bindlist(2).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Up_FB
                    bindlist(3).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_GorneFB_WDol : bindlist(3).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Down_FB
                ElseIf (typ = Types.Ksztaltowy2) Then
                    ReDim bindlist(7)
                    bindlist(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore : bindlist(0).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Up
                    bindlist(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol : bindlist(1).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Down
                    bindlist(2).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_GorneFB_WGore : bindlist(2).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Up_FB
                    bindlist(3).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_GorneFB_WDol : bindlist(3).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm_Down_FB
                    bindlist(4).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Dolne_WGore : bindlist(4).mNazwa = My.Resources.PlanszaSemafor_BindType_2Arm_Up
                    bindlist(5).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Dolne_WDol : bindlist(5).mNazwa = My.Resources.PlanszaSemafor_BindType_2Arm_Down
                    bindlist(6).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_DolneFB_WGore : bindlist(6).mNazwa = My.Resources.PlanszaSemafor_BindType_2Arm_Up_FB
                    bindlist(7).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_DolneFB_WDol : bindlist(7).mNazwa = My.Resources.PlanszaSemafor_BindType_2Arm_Down_FB
                ElseIf (typ = Types.Swietlny2) Then
                    bindlist = Nothing
                ElseIf (typ = Types.Swietlny3) Then
                    bindlist = Nothing
                Else
                    Throw New NotSupportedException("Internal error: Not supported semaphore type: " & CType(typ, Integer))
                End If

            ' Arm types only; any other type falls through with bindlist still Nothing instead of
            ' throwing.
            Case RodzajeDCC.Semafor_Zwrotnica
                If (typ = Types.Ksztaltowy1) Or (typ = Types.Ksztaltowy2Sprzezony) Then
                    ReDim bindlist(0)
                    bindlist(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Gorne : bindlist(0).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm
                ElseIf (typ = Types.Ksztaltowy2) Then
                    ReDim bindlist(1)
                    bindlist(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Gorne : bindlist(0).mNazwa = My.Resources.PlanszaSemafor_BindType_1Arm
                    bindlist(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieRamie_Dolne : bindlist(1).mNazwa = My.Resources.PlanszaSemafor_BindType_2Arm
                End If
            Case Else
                Throw New NotSupportedException("Internal type: Unknown DCC type: " & r.ToString())
        End Select
        Return bindlist
    End Function

    ''' <summary>
    ''' Looks up the display name of an existing bind under the current kind and type. A bind type
    ''' that no longer fits them, for example after Type was changed, gives "???".
    ''' </summary>
    Public Overrides Function GetBindName(ByVal w As WiezSystemAPulpit) As String
        For Each item As RodzajeWiezi_Item In RodzajeWiezi_Lista(Me.DccType, CType(Me.Type, Types))
            If item.mRodzajWiezi = w.BindType Then Return item.mNazwa
        Next
        Return "???"
    End Function


    ''' <summary>
    ''' The list index is used as the signal number: SetSignal casts it straight to UISignalTypes
    ''' and GetSignalNo returns that enum's value, so this order must follow the enum's numbering.
    ''' One-arm and two-light types offer two entries, all others three.
    ''' </summary>
    Public Function GetSignals() As String() Implements ISemaphore.GetSignals
        If Type2 = Types.Ksztaltowy1 OrElse Type2 = Types.Swietlny2 Then
            Return New String() {My.Resources.Semaphore_Light_Stop, My.Resources.Semaphore_Light_Go}
        Else
            Return New String() {My.Resources.Semaphore_Light_Stop, My.Resources.Semaphore_Light_Go, My.Resources.Semaphore_Light_Slowly}
        End If
    End Function

    Public Function GetSignalNo() As Integer Implements ISemaphore.GetSignalNo
        Return CType(CurrSignal, Integer)
    End Function

    ''' <summary>
    ''' Stop and NoSpeedLimit are reported for every type; SpeedLimit only for Ksztaltowy2Sprzezony
    ''' and Swietlny3. Any other value gives False.
    ''' </summary>
    Public Function IsSignalPresent(ByVal signal As ISemaphore.SemaphoreSignalTypes) As Boolean Implements ISemaphore.IsSignalPresent
        If signal = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit OrElse signal = ISemaphore.SemaphoreSignalTypes.SignalStop Then Return True
        If signal = ISemaphore.SemaphoreSignalTypes.SpeedLimit Then
            If Type2 = Types.Ksztaltowy2Sprzezony OrElse Type2 = Types.Swietlny3 Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when ExitCorner is the corner that DirectionBack selects: Corner1a normally, Corner1b
    ''' when the signal faces back.
    ''' </summary>
    Public Function CheckSemaphoreDirection(ByVal ExitCorner As Corners) As Boolean Implements ISemaphore.CheckSemaphoreDirection
        If Me.DirectionBack Then
            Return Corner1b = ExitCorner
        Else
            Return Corner1a = ExitCorner
        End If
    End Function

    ''' <summary>
    ''' Only CurrSignal and CurrMaxSpeed are used. NextSignal, NextMaxSpeed and DontChangeIfMissing
    ''' are ignored, and the ByRef NewMaxSpeed is left as the caller passed it.
    ''' </summary>
    Public Sub SetSignal(ByVal CurrSignal As ISemaphore.UISignalTypes, _
                         ByVal CurrMaxSpeed As Integer, _
                         ByVal NextSignal As ISemaphore.UISignalTypes, _
                         ByVal NextMaxSpeed As Integer, _
                         ByRef NewMaxSpeed As Integer, _
                         ByVal callback As EndOfJobCallback, _
                         ByVal DontChangeIfMissing As Boolean) Implements ISemaphore.SetSignal
        Dim Sig As ISemaphore.UISignalTypes
        ' A Go above 40 stays Go; 40 or less becomes Slowly; any other request becomes Stop.
        ' Example: Go with 40 gives Slowly, which the four-argument SetSignal then turns back into
        ' Go for Ksztaltowy1 and Swietlny2, since those cannot show it.
        If CurrSignal = ISemaphore.UISignalTypes.Signal_Go Then
            If CurrMaxSpeed > 40 Then
                Sig = ISemaphore.UISignalTypes.Signal_Go
            Else
                Sig = ISemaphore.UISignalTypes.Signal_Slowly
            End If
        Else
            Sig = ISemaphore.UISignalTypes.Signal_Stop
        End If

        SetSignal(Sig, callback)
    End Sub

    ''' <summary>
    ''' Turns UI commands into one of Stop, Go or Slowly and passes Nothing as ServerCtx, so in
    ''' remote mode the request is forwarded to the server rather than applied here.
    ''' </summary>
    Public Sub SetSignal(ByVal Signal As ISemaphore.UISignalTypes, _
                         ByVal callback As EndOfJobCallback, _
                         Optional ByVal SignalNo As Integer = 0) Implements ISemaphore.SetSignal
        Dim stan2 As ISemaphore.UISignalTypes
        Dim SynchOperation As Boolean = False
        Select Case Signal
            Case ISemaphore.UISignalTypes.Signal_Stop, ISemaphore.UISignalTypes.Signal_Go, ISemaphore.UISignalTypes.Signal_Slowly
                stan2 = Signal
            Case ISemaphore.UISignalTypes.Signal_Shunting
                Throw New ApplicationException("Can't set shunting signal for this type of signal!")
            ' Re-sends the signal already shown with the synch flag set, so the bound outputs are
            ' commanded again to match the displayed state.
            Case ISemaphore.UISignalTypes.SynchOperation
                stan2 = CurrSignal
                SynchOperation = True
            ' Cycles Stop, then Slowly for Ksztaltowy2 and Swietlny3 or Go for the rest, then Go,
            ' then Stop. Ksztaltowy2Sprzezony therefore never reaches Slowly by clicking, only
            ' Stop and Go.
            Case ISemaphore.UISignalTypes.NextSignal
                If CurrSignal = ISemaphore.UISignalTypes.Signal_Stop Then
                    If (Me.Type = Types.Ksztaltowy2) Or (Me.Type = Types.Swietlny3) Then
                        stan2 = ISemaphore.UISignalTypes.Signal_Slowly
                    Else
                        stan2 = ISemaphore.UISignalTypes.Signal_Go
                    End If
                ElseIf CurrSignal = ISemaphore.UISignalTypes.Signal_Slowly Then
                    stan2 = ISemaphore.UISignalTypes.Signal_Go
                Else
                    stan2 = ISemaphore.UISignalTypes.Signal_Stop
                End If
            ' The allowed range follows GetSignals: 0 to 1 for two-signal types, 0 to 2 otherwise,
            ' and the number is cast to the enum without translation.
            Case ISemaphore.UISignalTypes.SignalFromList
                If (Type2 = Types.Ksztaltowy1 OrElse Type2 = Types.Swietlny2) Then
                    If (SignalNo < 0) OrElse (SignalNo > 1) Then Throw New ApplicationException("Wrong signal number: " & SignalNo)
                Else
                    If (SignalNo < 0) OrElse (SignalNo > 2) Then Throw New ApplicationException("Wrong signal number: " & SignalNo)
                End If
                stan2 = CType(SignalNo, ISemaphore.UISignalTypes)
        End Select
        SetSignal(stan2, callback, Nothing, SynchOperation)
    End Sub

    ''' <summary>
    ''' Entry for remote or server requests; the number must be 0 to 2, and the type check that
    ''' turns Slowly into Go happens later in the four-argument SetSignal.
    ''' </summary>
    Public Function SetSignal(ByVal SignalNo As Integer, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx) As Boolean Implements ISemaphore.SetSignal
        If (SignalNo < 0) OrElse (SignalNo > 2) Then Throw New ArgumentException("SignalNo")
        Return SetSignal(CType(SignalNo, ISemaphore.UISignalTypes), callback, ServerCtx, False)
    End Function

    ''' <summary>
    ''' Returns True when the change finished, was forwarded or was not needed, and False when it
    ''' waits on a timer and will end through ZmianaStanu_callback. Light types also end through
    ''' feedback but still return True.
    ''' </summary>
    Public Function SetSignal(ByVal NowyStan As ISemaphore.UISignalTypes, _
                              ByVal callback As EndOfJobCallback, _
                              ByVal ServerCtx As IRemoteClient.ServerClientCtx, _
                              ByVal SynchStanu As Boolean) As Boolean
        Dim koniec As Boolean = True
        If Not Me.Engine Is Nothing Then Me.Engine.CheckMainThread()
        If (NowyStan <> ISemaphore.UISignalTypes.Signal_Stop) AndAlso (NowyStan <> ISemaphore.UISignalTypes.Signal_Go) AndAlso (NowyStan <> ISemaphore.UISignalTypes.Signal_Slowly) Then Throw New ArgumentException("NowyStan")

        ' In remote mode a local request (no ServerCtx, or one not from the server) only goes to
        ' the server; the server's echo later arrives with isFromRemoteServer set and is applied
        ' here without touching any outputs.
        If (Me.Engine IsNot Nothing) AndAlso Me.Engine.isRemoteMode Then
            If (ServerCtx Is Nothing) OrElse Not ServerCtx.isFromRemoteServer Then
                Me.Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Semaphore, CType(Me, ISemaphore), CType(NowyStan, Integer), callback))
            Else
                If NowyStan <> Me.m_CurrSignal Then
                    Me.m_CurrSignal = NowyStan
                    Me.WarningShow = WarningTypes.BrakBledu
                    Redraw(Nothing)
                    If callback IsNot Nothing Then callback.CallCallback()
                    Me.OnStateChange(Me, 0, Nothing, ServerCtx)
                End If
            End If

            Return True
        End If

        ' The callback slot doubles as the busy flag: a second request while one is pending
        ' throws. Every completion path clears it before calling the stored callback, so that
        ' callback may start a new change.
        If Me.ZmianaStanu_callback IsNot Nothing Then Throw New ApplicationException("Callback is not nothing!")
        Me.ZmianaStanu_callback = callback

        ' Types that have no Slowly show Go instead, so callers may always ask for Slowly.
        If NowyStan = ISemaphore.UISignalTypes.Signal_Slowly Then
            If (Me.Type2 = Types.Ksztaltowy1) OrElse (Me.Type2 = Types.Swietlny2) Then
                NowyStan = ISemaphore.UISignalTypes.Signal_Go
            End If
        End If

        ' An unchanged signal is skipped unless the synch flag forces the outputs to be re-sent;
        ' the Else branch then completes the caller's callback at once.
        If (NowyStan <> CurrSignal) Or SynchStanu Then

            ' IgnorujBlad is True, so a signal in error may still be changed; only a pending timer
            ' blocks, and that throws.
            If Me.CanChangeState(True, -1, Nothing) <> CanChangeState_Answer.Yes Then
                Throw New ApplicationException(String.Format(My.Resources.PlanszaSemafor_Change_CantChange, Me.ToString))
            End If

            ' Arm targets: node_noderef is 0 for Stop and 1 otherwise; node_upperArm is 1 only for
            ' Slowly on a non-coupled type. Example: Ksztaltowy2 gives Stop (0,0), Go (1,0),
            ' Slowly (1,1); Ksztaltowy2Sprzezony gives (1,0) for both Go and Slowly.
            If Me.Type < 100 Then
                Dim node_noderef As Integer
                Dim node_upperArm As Integer
                If NowyStan = ISemaphore.UISignalTypes.Signal_Stop Then
                    node_noderef = 0
                Else
                    node_noderef = 1
                End If
                If Me.Type = Types.Ksztaltowy2Sprzezony Then
                    node_upperArm = 0
                Else
                    If NowyStan = ISemaphore.UISignalTypes.Signal_Slowly Then node_upperArm = 1 Else node_upperArm = 0
                End If

                ' With no binds there is nothing to wait for, so Stan, the signal and the display
                ' are updated immediately and the callback runs.
                If Me.BindList.Count = 0 Then
                    Me.m_CurrSignal = NowyStan
                    Me.Stan(0) = node_noderef
                    Me.Stan(1) = node_upperArm
                    Me.WarningShow = WarningTypes.BrakBledu
                    Redraw(Nothing)
                    Me.ZmianaStanu_callback = Nothing
                    If callback IsNot Nothing Then callback.CallCallback()
                    Me.OnStateChange(Me, 0, Nothing, ServerCtx)
                Else
                    ' Snapshot of the targets; it travels as par0 through the autofeedback so
                    ' FeedbackFromDCCItem can tell when the awaited positions are reached, even
                    ' after ParamStanu has been cleared.
                    Dim param As New ParametryStanu(Me)
                    param.ZmianaStanu_OczekiwanyStan_Gora = node_noderef
                    param.ZmianaStanu_OczekiwanyStan_Dol = node_upperArm

                    param.ZmianaStanu_OczekiwanyStan = NowyStan

                    param.ZmianaStanu_SynchStanu = SynchStanu
                    Dim TimeSwitch As Long = Me.SwitchingTime
                    Dim TImeError As Long = Me.ErrorTime
                    Dim elemCurrState As WiezSystemAPulpit = Nothing
                    ' Commands only outputs whose arm must move: a _WDol bind when its arm goes to
                    ' 0 from nonzero, a _WGore bind when it goes to nonzero from 0, and a
                    ' two-state bind when its position differs, sent the target position itself.
                    If Not SynchStanu Then
                        For Each wz As WiezSystemAPulpit In Me.BindList
                            Dim b As Boolean = False
                            If (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol) AndAlso (node_noderef = 0) AndAlso (Stan(0) <> 0) Then
                                wz.ElementSystemu.ZmianaStanu(1, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore) AndAlso (node_noderef <> 0) AndAlso (Stan(0) = 0) Then
                                wz.ElementSystemu.ZmianaStanu(1, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WDol) AndAlso (node_upperArm = 0) AndAlso (Stan(1) <> 0) Then
                                wz.ElementSystemu.ZmianaStanu(1, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WGore) AndAlso (node_upperArm <> 0) AndAlso (Stan(1) = 0) Then
                                wz.ElementSystemu.ZmianaStanu(1, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne) AndAlso (node_noderef <> Stan(0)) Then
                                wz.ElementSystemu.ZmianaStanu(node_noderef, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne) AndAlso (node_upperArm <> Stan(1)) Then
                                wz.ElementSystemu.ZmianaStanu(node_upperArm, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            End If
                            If b Then
                                ' The first commanded bind whose system gives a nonzero value
                                ' fills a zero SwitchingTime or ErrorTime; elemCurrState ends as
                                ' the last commanded bind and marks which output the warning is
                                ' shown against.
                                If TimeSwitch = 0 Then TimeSwitch = wz.ElementSystemu.System.CzasPrzelaczenia
                                If TImeError = 0 Then TImeError = wz.ElementSystemu.System.CzasAwarii
                                elemCurrState = wz
                            End If
                        Next
                    Else
                        For Each wz As WiezSystemAPulpit In Me.BindList
                            Dim b As Boolean = False
                            If (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol) AndAlso (node_noderef = 0) AndAlso (Stan(0) = 0) Then
                                wz.ElementSystemu.ZmianaStanu(1, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore) AndAlso (node_noderef <> 0) AndAlso (Stan(0) <> 0) Then
                                wz.ElementSystemu.ZmianaStanu(1, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WDol) AndAlso (node_upperArm = 0) AndAlso (Stan(1) = 0) Then
                                wz.ElementSystemu.ZmianaStanu(1, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WGore) AndAlso (node_upperArm <> 0) AndAlso (Stan(1) <> 0) Then
                                wz.ElementSystemu.ZmianaStanu(1, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne) AndAlso (node_noderef = Stan(0)) Then
                                wz.ElementSystemu.ZmianaStanu(node_noderef, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne) AndAlso (node_upperArm = Stan(1)) Then
                                wz.ElementSystemu.ZmianaStanu(node_upperArm, True, wz, Me, SynchStanu, New EndOfJobCallback(AddressOf callback_checkerr, Me.Engine.SynchContx))
                                b = True
                            End If
                            If b Then
                                If TimeSwitch = 0 Then TimeSwitch = wz.ElementSystemu.System.CzasPrzelaczenia
                                If TImeError = 0 Then TImeError = wz.ElementSystemu.System.CzasAwarii
                                elemCurrState = wz
                            End If
                        Next
                    End If

                    ' Something was commanded, so the change now waits: the warning shows that
                    ' switching is in progress, ParamStanu is stored before the timer starts, and
                    ' the method returns False.
                    If elemCurrState IsNot Nothing Then
                        If SynchStanu OrElse (NowyStan <> Me.CurrSignal) OrElse (node_noderef <> Me.Stan(0)) OrElse (node_upperArm <> Me.Stan(1)) Then

                            Me.PokazBladWgWiezi(elemCurrState, WarningTypes.Przelaczamy)
                            Redraw(Nothing)

                            Me.ParamStanu = param
                            ' Example: SwitchingTime 0 with a system CzasPrzelaczenia of 500
                            ' starts a 500 ms timer, after which minalCzas_Wylaczenie requests
                            ' autofeedback. SwitchingTime -1 starts a timeout of ErrorTime (or the
                            ' system's CzasAwarii) instead, and real feedback must arrive before
                            ' it runs out.
                            If TimeSwitch >= 0 Then
                                Me.ZmianaStanu_timerWylacz = New Timer.TimerWpis(Timer.TimerWpis.FlagList.Normal)
                                AddHandler Me.ZmianaStanu_timerWylacz.MinalCzas, AddressOf Me.minalCzas_Wylaczenie
                                Me.Sheet.Engine.Timer.Dodaj(Me.ZmianaStanu_timerWylacz, TimeSpan.FromMilliseconds(TimeSwitch))
                            Else
                                Me.ZmianaStanu_timerTimeout = New Timer.TimerWpis(Timer.TimerWpis.FlagList.Normal)
                                AddHandler Me.ZmianaStanu_timerTimeout.MinalCzas, AddressOf Me.minalCzas_Timeout
                                Me.Sheet.Engine.Timer.Dodaj(Me.ZmianaStanu_timerTimeout, TimeSpan.FromMilliseconds(TImeError))
                            End If

                            koniec = False
                        End If
                    Else
                        Me.m_CurrSignal = NowyStan
                        Me.PokazBladWgWiezi(elemCurrState, WarningTypes.BrakBledu)
                        Redraw(Nothing)
                        Me.ZmianaStanu_callback = Nothing
                        If callback IsNot Nothing Then callback.CallCallback()
                        Me.OnStateChange(Me, 0, Nothing, ServerCtx)
                    End If
                End If

            Else    'rodzina świateł
                ' Lights have no timers: the lamp of the old signal is switched to 0 and the lamp
                ' of the new one to 1, each followed by autofeedback, and FeedbackFromDCCItem sets
                ' the signal when the new lamp reports on.
                Dim stan2 As Integer
                Dim wyslano As Boolean = False
                If Not SynchStanu Then
                    ' Skipped in synch mode, where the old and new signals are the same and
                    ' switching the lamp off first would only flicker it.
                    Dim Stan1 As RodzajeWiezi = Me.Stan2RodzajWiezi(Me.CurrSignal)
                    For Each wz As WiezSystemAPulpit In Me.BindList
                        If wz.BindType = Stan1 Then
                            wz.ElementSystemu.ZmianaStanu(0, True, wz, Me, False, Nothing)
                            wyslano = True
                        End If
                    Next
                    If wyslano Then
                        For Each wz As WiezSystemAPulpit In Me.BindList
                            If wz.BindType = Stan1 Then
                                wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, Nothing)
                            End If
                        Next
                    End If
                End If

                stan2 = Me.Stan2RodzajWiezi(NowyStan)
                For Each wz As WiezSystemAPulpit In Me.BindList
                    If wz.BindType = stan2 Then
                        wz.ElementSystemu.ZmianaStanu(1, True, wz, Me, SynchStanu, Nothing)
                        wyslano = True
                    End If
                Next

                ' The autofeedback for the new lamp carries pa, so the synch flag reaches
                ' FeedbackFromDCCItem and forces the update even when the signal is unchanged.
                If wyslano Then
                    Dim pa As New ParametryStanu(Me)
                    pa.ZmianaStanu_SynchStanu = SynchStanu
                    For Each wz As WiezSystemAPulpit In Me.BindList
                        If wz.BindType = stan2 Then
                            wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, pa)
                        End If
                    Next

                Else
                    Me.m_CurrSignal = NowyStan
                    Me.WarningShow = WarningTypes.BrakBledu
                    Redraw(Nothing)
                    Me.ZmianaStanu_callback = Nothing
                    If callback IsNot Nothing Then callback.CallCallback()
                    Me.OnStateChange(Me, 0, Nothing, ServerCtx)
                End If

            End If
        Else
            Me.ZmianaStanu_callback = Nothing
            If callback IsNot Nothing Then callback.CallCallback()
        End If

        Return koniec
    End Function

    ''' <summary>
    ''' Runs as each commanded output finishes. On an exception, and only while a change is still
    ''' pending, it stops the timers and reverts through PokazBlad; the ParamStanu check keeps a
    ''' second failing output from reverting twice.
    ''' </summary>
    Private Sub callback_checkerr(ByVal ret As Object, ByVal callback As EndOfJobCallback)
        If (callback IsNot Nothing) AndAlso (callback.WasException IsNot Nothing) Then
            If Me.ParamStanu IsNot Nothing Then
                Me.CzyscTimery()
                Me.PokazBlad(callback.WasException)
            End If
        End If
    End Sub

    ''' <summary>
    ''' After the base handling, every signal change is also announced through SRCPSever_SendToInfos
    ''' with the current signal number, passing ServerCtx along.
    ''' </summary>
    Public Overrides Sub OnStateChange(ByVal caller As CellBase, ByVal NrPodelementu As Integer, ByVal ex As Exception, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        MyBase.OnStateChange(caller, NrPodelementu, ex, ServerCtx)
        If Me.Engine IsNot Nothing Then Me.Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Semaphore, CType(Me, ISemaphore), CType(Me.CurrSignal, Integer), Nothing), ServerCtx)
    End Sub

    Private ZmianaStanu_callback As EndOfJobCallback

    ''' <summary>
    ''' Maps a signal to the lamp bind that shows it; any other signal throws, so both light
    ''' branches accept only Stop, Go and Slowly.
    ''' </summary>
    Private Function Stan2RodzajWiezi(ByVal s As ISemaphore.UISignalTypes) As RodzajeWiezi
        Select Case s
            Case ISemaphore.UISignalTypes.Signal_Stop : Return RodzajeWiezi.Urzadzenie_Czerwony
            Case ISemaphore.UISignalTypes.Signal_Go : Return RodzajeWiezi.Urzadzenie_Zielony
            Case ISemaphore.UISignalTypes.Signal_Slowly : Return RodzajeWiezi.Urzadzenie_Pomaranczowy
            Case Else : Throw New ApplicationException("Internal error: Wrong signal state: " & s)
        End Select
    End Function
#End Region

#Region "Obsługa timeout"
    ''' <summary>
    ''' At most one timer field is set at a time: SetSignal creates either the switching timer or
    ''' the timeout, and CzyscTimery clears both. CanChangeState, Rozlacz and FeedbackFromDCCItem
    ''' read "either is set" as a change being pending.
    ''' </summary>
    Private ZmianaStanu_timerTimeout As Timer.TimerWpis
    Private ZmianaStanu_timerWylacz As Timer.TimerWpis
    Private ParamStanu As ParametryStanu
    ''' <summary>
    ''' Snapshot of a pending arm change: target positions for Stan(0) and Stan(1), target signal
    ''' and synch flag. elem lets FeedbackFromDCCItem accept par0 only when it belongs to this
    ''' signal.
    ''' </summary>
    Private Class ParametryStanu
        Public ReadOnly elem As Semaphore
        Public Sub New(ByVal elem As Semaphore)
            Me.elem = elem
        End Sub
        Public ZmianaStanu_OczekiwanyStan_Gora As Integer
        Public ZmianaStanu_OczekiwanyStan_Dol As Integer
        Public ZmianaStanu_OczekiwanyStan As Integer
        Public ZmianaStanu_SynchStanu As Boolean
    End Class

    ''' <summary>
    ''' Switching time has passed with no real feedback. Timers are cleared first so the change no
    ''' longer counts as pending, then ParamStanu is taken and cleared, and each output commanded by
    ''' SetSignal (same selection, same Stan values) is asked for autofeedback carrying the
    ''' snapshot.
    ''' </summary>
    Private Sub minalCzas_Wylaczenie(ByVal param As Timer.TimerWpis, ByVal WasException As Exception)
        CzyscTimery()
        If WasException Is Nothing Then
            Dim parRet As ParametryStanu = ParamStanu
            ParamStanu = Nothing
            Dim node_noderef As Integer = parRet.ZmianaStanu_OczekiwanyStan_Gora
            Dim node_upperArm As Integer = parRet.ZmianaStanu_OczekiwanyStan_Dol
            ' The two loops must mirror the selection in SetSignal, or some commanded outputs
            ' would never report back.
            If Not parRet.ZmianaStanu_SynchStanu Then
                For Each wz As WiezSystemAPulpit In Me.BindList
                    If (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol) AndAlso (node_noderef = 0) AndAlso (Stan(0) <> 0) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore) AndAlso (node_noderef <> 0) AndAlso (Stan(0) = 0) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WDol) AndAlso (node_upperArm = 0) AndAlso (Stan(1) <> 0) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WGore) AndAlso (node_upperArm <> 0) AndAlso (Stan(1) = 0) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne) AndAlso (node_noderef <> Stan(0)) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne) AndAlso (node_upperArm <> Stan(1)) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    End If
                Next
            Else
                For Each wz As WiezSystemAPulpit In Me.BindList
                    If (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol) AndAlso (node_noderef = 0) AndAlso (Stan(0) = 0) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore) AndAlso (node_noderef <> 0) AndAlso (Stan(0) <> 0) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WDol) AndAlso (node_upperArm = 0) AndAlso (Stan(1) = 0) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WGore) AndAlso (node_upperArm <> 0) AndAlso (Stan(1) <> 0) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne) AndAlso (node_noderef = Stan(0)) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne) AndAlso (node_upperArm = Stan(1)) Then
                        wz.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, parRet)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Also called directly by Rozlacz with Nothing arguments. A timer that reported an exception
    ''' only clears the timers and does not raise the timeout error.
    ''' </summary>
    Private Sub minalCzas_Timeout(ByVal param As Timer.TimerWpis, ByVal WasException As Exception)
        CzyscTimery()
        If WasException Is Nothing Then
            Dim ex As New ApplicationException(Me.ToString & ": Timeout")
            Me.PokazBlad(ex)
        End If
    End Sub

    ''' <summary>
    ''' Expects ParamStanu to be set; both callers make sure of it. Directional outputs that were
    ''' switched on go back to 0, and two-state outputs are sent the target position again with
    ''' False as second argument. Stan and the signal keep their old values.
    ''' </summary>
    Private Sub PokazBlad(ByVal ex As Exception)
        Dim parRet As ParametryStanu = ParamStanu
        ParamStanu = Nothing
        Dim node_noderef As Integer = parRet.ZmianaStanu_OczekiwanyStan_Gora
        Dim node_upperArm As Integer = parRet.ZmianaStanu_OczekiwanyStan_Dol
        Dim FirstBindElem As WiezSystemAPulpit = Nothing
        If Not parRet.ZmianaStanu_SynchStanu Then
            For Each wz As WiezSystemAPulpit In Me.BindList
                If (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol) AndAlso (node_noderef = 0) AndAlso (Stan(0) <> 0) Then
                    wz.ElementSystemu.ZmianaStanu(0, True, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore) AndAlso (node_noderef <> 0) AndAlso (Stan(0) = 0) Then
                    wz.ElementSystemu.ZmianaStanu(0, True, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WDol) AndAlso (node_upperArm = 0) AndAlso (Stan(1) <> 0) Then
                    wz.ElementSystemu.ZmianaStanu(0, True, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WGore) AndAlso (node_upperArm <> 0) AndAlso (Stan(1) = 0) Then
                    wz.ElementSystemu.ZmianaStanu(0, True, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne) AndAlso (node_noderef <> Stan(0)) Then
                    wz.ElementSystemu.ZmianaStanu(node_noderef, False, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne) AndAlso (node_upperArm <> Stan(1)) Then
                    wz.ElementSystemu.ZmianaStanu(node_upperArm, False, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                End If
            Next
        Else
            For Each wz As WiezSystemAPulpit In Me.BindList
                If (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol) AndAlso (node_noderef = 0) AndAlso (Stan(0) = 0) Then
                    wz.ElementSystemu.ZmianaStanu(0, True, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore) AndAlso (node_noderef <> 0) AndAlso (Stan(0) <> 0) Then
                    wz.ElementSystemu.ZmianaStanu(0, True, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WDol) AndAlso (node_upperArm = 0) AndAlso (Stan(1) = 0) Then
                    wz.ElementSystemu.ZmianaStanu(0, True, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WGore) AndAlso (node_upperArm <> 0) AndAlso (Stan(1) <> 0) Then
                    wz.ElementSystemu.ZmianaStanu(0, True, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne) AndAlso (node_noderef = Stan(0)) Then
                    wz.ElementSystemu.ZmianaStanu(node_noderef, False, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                ElseIf (wz.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne) AndAlso (node_upperArm = Stan(1)) Then
                    wz.ElementSystemu.ZmianaStanu(node_upperArm, False, wz, Me, parRet.ZmianaStanu_SynchStanu, Nothing)
                    FirstBindElem = wz
                End If
            Next
        End If

        ' The error state makes CanChangeState answer CanNot_Error to callers that do not ignore
        ' errors; SetSignal itself ignores it, so a new request can still clear it. The callback
        ' is cleared before it is called with the exception.
        PokazBladWgWiezi(FirstBindElem, WarningTypes.JestBlad)
        Redraw(Nothing)
        Dim [call] As EndOfJobCallback = Me.ZmianaStanu_callback
        Me.ZmianaStanu_callback = Nothing
        If [call] IsNot Nothing Then [call].CallCallback(Nothing, ex)
        Me.OnStateChange(Me, 0, ex, Nothing)
    End Sub
#End Region

#Region "Rozsylanie wiadomosci"

    ''' <summary>
    ''' The Stan parameter shadows the field, so the field is always read as Me.Stan. New positions
    ''' start from the stored ones and only the reporting output's position is replaced.
    ''' </summary>
    Public Overrides Sub FeedbackFromDCCItem(ByVal Stan As Integer, ByVal wiez As WiezSystemAPulpit, ByVal powod As IBindToDCCItem.FeedbackReason, ByVal elem As SystemElementBaza, ByVal par0 As Object)
        If Not Me.Engine Is Nothing Then Me.Engine.CheckMainThread()
        Dim ASynchOperation As Boolean
        Dim node_noderef As Integer = Me.Stan(0)
        Dim node_upperArm As Integer = Me.Stan(1)
        Dim nowyStan As ISemaphore.UISignalTypes = Me.CurrSignal
        If Me.Type < 100 Then
            Dim SignalChanged As Boolean = False
            ' Two-state outputs report the position directly; directional and feedback-only
            ' outputs count only when they report nonzero, which sets their arm to 1 (_WGore) or 0
            ' (_WDol).
            If wiez.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne Then
                node_noderef = Stan
                SignalChanged = True
            ElseIf wiez.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne Then
                node_upperArm = Stan
                SignalChanged = True
            ElseIf wiez.BindType = RodzajeWiezi.UrzadzenieRamie_GorneFB_WGore OrElse wiez.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore Then
                If Stan <> 0 Then
                    node_noderef = 1
                    SignalChanged = True
                End If
            ElseIf wiez.BindType = RodzajeWiezi.UrzadzenieRamie_GorneFB_WDol OrElse wiez.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol Then
                If Stan <> 0 Then
                    node_noderef = 0
                    SignalChanged = True
                End If
            ElseIf wiez.BindType = RodzajeWiezi.UrzadzenieRamie_DolneFB_WGore OrElse wiez.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WGore Then
                If Stan <> 0 Then
                    node_upperArm = 1
                    SignalChanged = True
                End If
            ElseIf wiez.BindType = RodzajeWiezi.UrzadzenieRamie_DolneFB_WDol OrElse wiez.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WDol Then
                If Stan <> 0 Then
                    node_upperArm = 0
                    SignalChanged = True
                End If
            End If
            ' While a change is pending, a report from a command output is ignored unless it is
            ' autofeedback or the kind is Semafor_DekAkc_ZFB; feedback-only binds always count.
            If (Me.ZmianaStanu_timerTimeout IsNot Nothing) OrElse (Me.ZmianaStanu_timerWylacz IsNot Nothing) Then
                If (wiez.BindType <> RodzajeWiezi.UrzadzenieRamie_DolneFB_WDol) AndAlso (wiez.BindType <> RodzajeWiezi.UrzadzenieRamie_DolneFB_WGore) AndAlso (wiez.BindType <> RodzajeWiezi.UrzadzenieRamie_GorneFB_WDol) AndAlso (wiez.BindType <> RodzajeWiezi.UrzadzenieRamie_GorneFB_WGore) Then
                    If (powod <> IBindToDCCItem.FeedbackReason.Autofeedback) AndAlso (Me.DccType <> RodzajeDCC.Semafor_DekAkc_ZFB) Then
                        SignalChanged = False
                    End If
                End If
            End If
            ' Positions (0,0) give Stop, (1,0) Go and (1,1) Slowly; (0,1) matches none and leaves
            ' the signal as it was.
            If SignalChanged Then
                If (node_noderef = 0) AndAlso (node_upperArm = 0) Then
                    nowyStan = ISemaphore.UISignalTypes.Signal_Stop
                ElseIf (node_noderef <> 0) AndAlso (node_upperArm = 0) Then
                    nowyStan = ISemaphore.UISignalTypes.Signal_Go
                ElseIf (node_noderef <> 0) AndAlso (node_upperArm <> 0) Then
                    nowyStan = ISemaphore.UISignalTypes.Signal_Slowly
                End If

                Dim ZmianaStanu_czySygnalGotowy As Boolean = True

                Dim FirstBindElem As WiezSystemAPulpit = Nothing
                Dim parRet As ParametryStanu
                ' par0 wins when it is this signal's snapshot, which matters after
                ' minalCzas_Wylaczenie has already cleared ParamStanu; otherwise the stored
                ' snapshot is used, and with neither the report is applied as it stands.
                If (par0 IsNot Nothing) AndAlso (TypeOf (par0) Is ParametryStanu) AndAlso (CType(par0, ParametryStanu).elem Is Me) Then
                    parRet = CType(par0, ParametryStanu)
                Else
                    parRet = Me.ParamStanu
                End If
                ' The coupled arms stand the same for Go and Slowly, so these positions count as
                ' Slowly while Slowly is awaited or, with no change pending, is shown.
                If (Me.Type = Types.Ksztaltowy2Sprzezony) AndAlso (nowyStan = ISemaphore.UISignalTypes.Signal_Go) AndAlso (If(parRet IsNot Nothing, parRet.ZmianaStanu_OczekiwanyStan, Me.CurrSignal) = ISemaphore.UISignalTypes.Signal_Slowly) Then nowyStan = ISemaphore.UISignalTypes.Signal_Slowly
                ' The change completes only when signal and both positions equal the targets.
                ' Example, Stop to Slowly on Ksztaltowy2: the Gorne report gives (1,0) = Go, which
                ' is not the awaited Slowly, so only Stan is stored; the Dolne report then gives
                ' (1,1) and completes.
                If parRet IsNot Nothing Then
                    If (nowyStan <> parRet.ZmianaStanu_OczekiwanyStan) OrElse (node_noderef <> parRet.ZmianaStanu_OczekiwanyStan_Gora) OrElse (node_upperArm <> parRet.ZmianaStanu_OczekiwanyStan_Dol) Then
                        ZmianaStanu_czySygnalGotowy = False
                    Else
                        ASynchOperation = parRet.ZmianaStanu_SynchStanu

                        ' On a match the timers stop and the commanded outputs are released:
                        ' directional ones back to 0, two-state ones sent the target with False.
                        ' Stan is not yet updated here, so the selection is the same as in
                        ' SetSignal.
                        Me.CzyscTimery()
                        If parRet Is Me.ParamStanu Then Me.ParamStanu = Nothing

                        If Not ASynchOperation Then
                            For Each wiezb As WiezSystemAPulpit In Me.BindList
                                If (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Gora = 0) AndAlso (Me.Stan(0) <> 0) Then
                                    wiezb.ElementSystemu.ZmianaStanu(0, True, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                ElseIf (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Gora <> 0) AndAlso (Me.Stan(0) = 0) Then
                                    wiezb.ElementSystemu.ZmianaStanu(0, True, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                ElseIf (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WDol) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Dol = 0) AndAlso (Me.Stan(1) <> 0) Then
                                    wiezb.ElementSystemu.ZmianaStanu(0, True, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                ElseIf (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WGore) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Dol <> 0) AndAlso (Me.Stan(1) = 0) Then
                                    wiezb.ElementSystemu.ZmianaStanu(0, True, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                ElseIf (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Gora <> Me.Stan(0)) Then
                                    wiezb.ElementSystemu.ZmianaStanu(parRet.ZmianaStanu_OczekiwanyStan_Gora, False, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                ElseIf (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Dol <> Me.Stan(1)) Then
                                    wiezb.ElementSystemu.ZmianaStanu(parRet.ZmianaStanu_OczekiwanyStan_Dol, False, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                End If
                            Next
                        Else
                            For Each wiezb As WiezSystemAPulpit In Me.BindList
                                If (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WDol) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Gora = 0) AndAlso (Me.Stan(0) = 0) Then
                                    wiezb.ElementSystemu.ZmianaStanu(0, True, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                ElseIf (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne_WGore) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Gora <> 0) AndAlso (Me.Stan(0) <> 0) Then
                                    wiezb.ElementSystemu.ZmianaStanu(0, True, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                ElseIf (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WDol) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Dol = 0) AndAlso (Me.Stan(1) = 0) Then
                                    wiezb.ElementSystemu.ZmianaStanu(0, True, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                ElseIf (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne_WGore) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Dol <> 0) AndAlso (Me.Stan(1) <> 0) Then
                                    wiezb.ElementSystemu.ZmianaStanu(0, True, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                ElseIf (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Gorne) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Gora = Me.Stan(0)) Then
                                    wiezb.ElementSystemu.ZmianaStanu(parRet.ZmianaStanu_OczekiwanyStan_Gora, False, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                ElseIf (wiezb.BindType = RodzajeWiezi.UrzadzenieRamie_Dolne) AndAlso (parRet.ZmianaStanu_OczekiwanyStan_Dol = Me.Stan(1)) Then
                                    wiezb.ElementSystemu.ZmianaStanu(parRet.ZmianaStanu_OczekiwanyStan_Dol, False, wiezb, Me, ASynchOperation, Nothing)
                                    FirstBindElem = wiezb
                                End If
                            Next
                        End If

                    End If
                End If

                ' Positions are stored even when the change is not yet complete, so the next
                ' report builds on them.
                Me.Stan(0) = node_noderef
                Me.Stan(1) = node_upperArm


                ' The warning clears on any change of position-derived signal, but the signal,
                ' callback and notification wait until the awaited state is reached.
                If (nowyStan <> Me.CurrSignal) OrElse ASynchOperation Then

                    Me.PokazBladWgWiezi(FirstBindElem, WarningTypes.BrakBledu)

                    If ZmianaStanu_czySygnalGotowy Then
                        Me.m_CurrSignal = nowyStan
                        Redraw(Nothing)

                        ' The callback is taken and cleared before it is called, so the callback
                        ' may start a new change without hitting the busy check in SetSignal.
                        Dim cb As EndOfJobCallback = Me.ZmianaStanu_callback
                        Me.ZmianaStanu_callback = Nothing

                        If cb IsNot Nothing Then cb.CallCallback()
                        Me.OnStateChange(CType(Me, CellBase), 0, Nothing, Nothing)
                    End If
                End If
            End If

        Else


            ' A lamp reporting on selects its signal. A lamp reporting off matters only when it is
            ' the single bind: red off means Go, green off means Stop; a single orange lamp going
            ' off changes nothing.
            If Stan <> 0 Then
                If wiez.BindType = RodzajeWiezi.Urzadzenie_Czerwony Then
                    nowyStan = ISemaphore.UISignalTypes.Signal_Stop
                ElseIf wiez.BindType = RodzajeWiezi.Urzadzenie_Zielony Then
                    nowyStan = ISemaphore.UISignalTypes.Signal_Go
                ElseIf wiez.BindType = RodzajeWiezi.Urzadzenie_Pomaranczowy Then
                    nowyStan = ISemaphore.UISignalTypes.Signal_Slowly
                End If
            ElseIf (Me.BindList.Count = 1) Then
                If wiez.BindType = RodzajeWiezi.Urzadzenie_Czerwony Then
                    nowyStan = ISemaphore.UISignalTypes.Signal_Go
                ElseIf wiez.BindType = RodzajeWiezi.Urzadzenie_Zielony Then
                    nowyStan = ISemaphore.UISignalTypes.Signal_Stop
                End If
            End If

            Dim parRet As ParametryStanu
            If (par0 IsNot Nothing) AndAlso (TypeOf (par0) Is ParametryStanu) AndAlso (CType(par0, ParametryStanu).elem Is Me) Then
                parRet = CType(par0, ParametryStanu)
            Else
                parRet = Me.ParamStanu
            End If
            ' Lights carry only the synch flag in the snapshot; with it set, the update and
            ' callback run even when the signal is unchanged.
            If parRet IsNot Nothing Then
                ASynchOperation = parRet.ZmianaStanu_SynchStanu
            End If

            If (nowyStan <> Me.CurrSignal) OrElse ASynchOperation Then
                Me.m_CurrSignal = nowyStan
                Me.WarningShow = WarningTypes.BrakBledu
                Redraw(Nothing)

                Dim cb As EndOfJobCallback = Me.ZmianaStanu_callback
                Me.ZmianaStanu_callback = Nothing

                If cb IsNot Nothing Then cb.CallCallback()
                Me.OnStateChange(CType(Me, CellBase), 0, Nothing, Nothing)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Unhooks each handler before removing its timer from the engine and clearing the field, so a
    ''' stale timer cannot call back; safe to call when nothing is pending. ParamStanu and the
    ''' callback are left to the caller.
    ''' </summary>
    Private Sub CzyscTimery()
        If Me.ZmianaStanu_timerTimeout IsNot Nothing Then
            RemoveHandler Me.ZmianaStanu_timerTimeout.MinalCzas, AddressOf Me.minalCzas_Timeout
            Me.Sheet.Engine.Timer.Usun(Me.ZmianaStanu_timerTimeout)
            Me.ZmianaStanu_timerTimeout = Nothing
        End If
        If Me.ZmianaStanu_timerWylacz IsNot Nothing Then
            RemoveHandler Me.ZmianaStanu_timerWylacz.MinalCzas, AddressOf Me.minalCzas_Wylaczenie
            Me.Sheet.Engine.Timer.Usun(Me.ZmianaStanu_timerWylacz)
            Me.ZmianaStanu_timerWylacz = Nothing
        End If
    End Sub
#End Region

#Region "rysowanie"

    ''' <summary>
    ''' Draws on top of the base drawing. Every offset is a multiple of HalfLineWidth, so the symbol
    ''' scales with line width, and everything is anchored at rog1.
    ''' </summary>
    Public Overrides Sub HandleOnDraw(ByVal par As Sheet_DrawParam, ByVal wnetrze As System.Drawing.Rectangle, ByVal KeyName As String)
        MyBase.HandleOnDraw(par, wnetrze, KeyName)

        Dim rog1 As Corners
        Dim rog2 As Corners
        ' Swapping the corners mirrors the symbol when DirectionBack is set, matching the exit
        ' corner used by CheckSemaphoreDirection.
        If Not Me.m_DirectionBack Then
            rog1 = Me.Corner1a
            rog2 = Me.Corner1b
        Else
            rog1 = Me.Corner1b
            rog2 = Me.Corner1a
        End If

        If Me.Type < Types.Swietlny2 Then
            Dim pen As New Pen(Color.Black, par.HalfLineWidth)
            Dim penEllipsa As New Pen(Color.Black)

            Dim x1 As Integer
            Dim y1 As Integer
            Dim x2 As Integer
            Dim y2 As Integer

            'słup
            Rog2Point(rog1, wnetrze, x1, y1, -1 * 3 * par.HalfLineWidth, 2 * par.HalfLineWidth, True)
            Rog2Point(rog2, wnetrze, x2, y2, -1 * 3 * par.HalfLineWidth, 2 * par.HalfLineWidth, False)
            par.g.DrawLine(pen, x1, y1, x2, y2)

            ' The first arm gets one pose for Stop and another for every other signal; the ellipse
            ' at its tip is drawn in both.
            If CurrSignal = ISemaphore.UISignalTypes.Signal_Stop Then
                Rog2Point(rog1, wnetrze, x1, y1, -1 * 2 * par.HalfLineWidth, 3 * par.HalfLineWidth, True)
                Rog2Point(rog1, wnetrze, x2, y2, -1 * 5 * par.HalfLineWidth, 3 * par.HalfLineWidth, True)
                par.g.DrawLine(pen, x1, y1, x2, y2)
                'Póki co za nic mają mu się zapalić
                Rog2Point(rog1, wnetrze, x1, y1, -1 * 4 * par.HalfLineWidth, 2 * par.HalfLineWidth, True)
                Rog2Point(rog1, wnetrze, x2, y2, -1 * 6 * par.HalfLineWidth, 4 * par.HalfLineWidth, True)
                Dim rect As Rectangle = Rectangle.FromLTRB(x1, y1, x2, y2)
                par.g.DrawEllipse(penEllipsa, rect)
            Else
                Rog2Point(rog1, wnetrze, x1, y1, -1 * 2 * par.HalfLineWidth, 5 * par.HalfLineWidth, True)
                Rog2Point(rog1, wnetrze, x2, y2, -1 * 5 * par.HalfLineWidth, 2 * par.HalfLineWidth, True)
                par.g.DrawLine(pen, x1, y1, x2, y2)
                'Póki co za nic mają mu się zapalić
                Rog2Point(rog1, wnetrze, x1, y1, -1 * 4 * par.HalfLineWidth, 1 * par.HalfLineWidth, True)
                Rog2Point(rog1, wnetrze, x2, y2, -1 * 6 * par.HalfLineWidth, 3 * par.HalfLineWidth, True)
                Dim rect As Rectangle = Rectangle.FromLTRB(x1, y1, x2, y2)
                par.g.DrawEllipse(penEllipsa, rect)
            End If


            If (Me.Type = Types.Ksztaltowy2) Or (Me.Type = Types.Ksztaltowy2Sprzezony) Then
                ' AndAlso binds tighter than OrElse, so this reads as (coupled and Stop) or (not
                ' coupled and not Slowly). The coupled second arm thus swings out for both Go and
                ' Slowly, while the Ksztaltowy2 one only for Slowly.
                If (Me.Type = Types.Ksztaltowy2Sprzezony) AndAlso (CurrSignal = ISemaphore.UISignalTypes.Signal_Stop) OrElse _
                   (Me.Type <> Types.Ksztaltowy2Sprzezony) AndAlso (CurrSignal <> ISemaphore.UISignalTypes.Signal_Slowly) Then
                    Rog2Point(rog1, wnetrze, x1, y1, -1 * 2 * par.HalfLineWidth, 5 * par.HalfLineWidth, True)
                    Rog2Point(rog1, wnetrze, x2, y2, -1 * 4 * par.HalfLineWidth, 7 * par.HalfLineWidth, True)
                    Dim rect As Rectangle = Rectangle.FromLTRB(x1, y1, x2, y2)
                    par.g.DrawEllipse(penEllipsa, rect)
                Else
                    ' The second arm uses the first arm's shape moved 4 half-widths further along.
                    Dim ofsPoraPomaranczowe As Integer = 4
                    Rog2Point(rog1, wnetrze, x1, y1, -1 * 2 * par.HalfLineWidth, (5 + ofsPoraPomaranczowe) * par.HalfLineWidth, True)
                    Rog2Point(rog1, wnetrze, x2, y2, -1 * 5 * par.HalfLineWidth, (2 + ofsPoraPomaranczowe) * par.HalfLineWidth, True)
                    par.g.DrawLine(pen, x1, y1, x2, y2)
                    'Póki co za nic mają mu się zapalić
                    Rog2Point(rog1, wnetrze, x1, y1, -1 * 4 * par.HalfLineWidth, (1 + ofsPoraPomaranczowe) * par.HalfLineWidth, True)
                    Rog2Point(rog1, wnetrze, x2, y2, -1 * 6 * par.HalfLineWidth, (3 + ofsPoraPomaranczowe) * par.HalfLineWidth, True)
                    Dim rect As Rectangle = Rectangle.FromLTRB(x1, y1, x2, y2)
                    par.g.DrawEllipse(penEllipsa, rect)
                End If

            End If

            pen.Dispose()
            penEllipsa.Dispose()
        Else
            Dim pen As New Pen(Color.Black)

            ' Three lamps need a taller housing: ofs adds 3 half-widths to the housing and to the
            ' bar below it.
            Dim ofs As Integer = 0
            If Me.Type = Types.Swietlny3 Then
                ofs = 3
            End If

            Dim poly(3) As System.Drawing.Point
            Dim x1 As Integer
            Dim y1 As Integer
            Rog2Point(rog1, wnetrze, x1, y1, -1 * 5 * par.HalfLineWidth, 1 * par.HalfLineWidth, True)
            poly(0).X = x1 : poly(0).Y = y1
            Rog2Point(rog1, wnetrze, x1, y1, -1 * 2 * par.HalfLineWidth, 1 * par.HalfLineWidth, True)
            poly(1).X = x1 : poly(1).Y = y1
            Rog2Point(rog1, wnetrze, x1, y1, -1 * 2 * par.HalfLineWidth, (7 + ofs) * par.HalfLineWidth, True)
            poly(2).X = x1 : poly(2).Y = y1
            Rog2Point(rog1, wnetrze, x1, y1, -1 * 5 * par.HalfLineWidth, (7 + ofs) * par.HalfLineWidth, True)
            poly(3).X = x1 : poly(3).Y = y1
            par.g.FillPolygon(Brushes.White, poly)
            par.g.DrawPolygon(pen, poly)

            'rysowanie światła
            Dim segmentCzerowny As Brush = Brushes.Black
            Dim segmentZielony As Brush = Brushes.Black
            Dim segmentPomaranczowy As Brush = Brushes.Black

            If CurrSignal = ISemaphore.UISignalTypes.Signal_Stop Then
                segmentCzerowny = Brushes.Red
            ElseIf CurrSignal = ISemaphore.UISignalTypes.Signal_Go Then
                segmentZielony = New SolidBrush(Color.FromArgb(0, 255, 0))
            ElseIf CurrSignal = ISemaphore.UISignalTypes.Signal_Slowly Then
                segmentPomaranczowy = Brushes.Orange
            End If

            Dim x2 As Integer
            Dim y2 As Integer
            ' Integer division places lamps at half-unit steps. Example: HalfLineWidth 4 puts the
            ' red lamp from 5 * 4 \ 2 = 10 to 9 * 4 \ 2 + 1 = 19 across; each lamp is spaced 3
            ' half-widths below the previous one.
            Rog2Point(rog1, wnetrze, x1, y1, -1 * 5 * par.HalfLineWidth \ 2, 3 * par.HalfLineWidth \ 2, True)
            Rog2Point(rog1, wnetrze, x2, y2, -1 * 9 * par.HalfLineWidth \ 2 - 1, 7 * par.HalfLineWidth \ 2 + 1, True)
            Dim rect As Rectangle = Rectangle.FromLTRB(x1, y1, x2, y2)
            par.g.FillEllipse(segmentCzerowny, rect)

            Rog2Point(rog1, wnetrze, x1, y1, -1 * 5 * par.HalfLineWidth \ 2, 9 * par.HalfLineWidth \ 2, True)
            Rog2Point(rog1, wnetrze, x2, y2, -1 * 9 * par.HalfLineWidth \ 2 - 1, 13 * par.HalfLineWidth \ 2 + 1, True)
            rect = Rectangle.FromLTRB(x1, y1, x2, y2)
            par.g.FillEllipse(segmentZielony, rect)

            If Me.Type = Types.Swietlny3 Then
                Rog2Point(rog1, wnetrze, x1, y1, -1 * 5 * par.HalfLineWidth \ 2, 15 * par.HalfLineWidth \ 2, True)
                Rog2Point(rog1, wnetrze, x2, y2, -1 * 9 * par.HalfLineWidth \ 2 - 1, 19 * par.HalfLineWidth \ 2 + 1, True)
                rect = Rectangle.FromLTRB(x1, y1, x2, y2)
                par.g.FillEllipse(segmentPomaranczowy, rect)
            End If

            'Segment przęsła
            Rog2Point(rog1, wnetrze, x1, y1, -1 * 4 * par.HalfLineWidth, (7 + ofs) * par.HalfLineWidth, True)
            poly(0).X = x1 : poly(0).Y = y1
            Rog2Point(rog1, wnetrze, x1, y1, -1 * 3 * par.HalfLineWidth, (7 + ofs) * par.HalfLineWidth, True)
            poly(1).X = x1 : poly(1).Y = y1
            Rog2Point(rog1, wnetrze, x1, y1, -1 * 3 * par.HalfLineWidth, (9 + ofs) * par.HalfLineWidth, True)
            poly(2).X = x1 : poly(2).Y = y1
            Rog2Point(rog1, wnetrze, x1, y1, -1 * 4 * par.HalfLineWidth, (9 + ofs) * par.HalfLineWidth, True)
            poly(3).X = x1 : poly(3).Y = y1
            par.g.DrawPolygon(pen, poly)
            par.g.FillPolygon(Brushes.Black, poly)
            pen.Dispose()
            ' Disposes the green brush only when it was created above; the shared brushes stay
            ' untouched.
            If CurrSignal = ISemaphore.UISignalTypes.Signal_Go Then segmentZielony.Dispose()
        End If

        'rysowanie nazwy

        Dim f As Font = New Font("Arial", par.FontSize)
        Dim penDuszek As Brush = New SolidBrush(Color.Black)
        If KeyName IsNot Nothing Then par.g.DrawString(KeyName, f, penDuszek, wnetrze.X, wnetrze.Y)
        par.g.DrawString(Me.Name, f, penDuszek, wnetrze.X, wnetrze.Y + wnetrze.Height - f.Height)
        f.Dispose()
        penDuszek.Dispose()

    End Sub

#End Region

End Class
