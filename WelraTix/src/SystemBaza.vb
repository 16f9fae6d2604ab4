' Abstract bases for a DCC command system (SystemBaza) and for the addressable items it holds
' (SystemElementBaza), plus two small packet classes. A system adds itself to its engine's Systemy
' list, and an element moves itself between systems' Elementy lists through its System property,
' where it also picks the next free address. Every change to a stored property goes through
' UstawDirty to SetDirty and sets the engine's Dirty flag. Both bases serialize by hand with a
' "Wersja" key, so data saved with Wersja below 2 still loads, with defaults for the newer fields.
Option Explicit On
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports WelraTix.VelvatorEnums
<Serializable()> _
Public MustInherit Class SystemBaza
    Implements ISerializable

    Public Enum DccItemTypes
        DekoderZwrotnicy
        DekoderUrzadzen
        InformacjaZwrotna
    End Enum

    ''' <summary>
    ''' The values are distinct bits (1, 2, 4), so a set of modes fits in one Integer, for example 1
    ''' Or 4 = 5 for Direct plus PoM.
    ''' </summary>
    Public Enum Prog_Tryby
        Tryb_Direct = 1
        Tryb_Paged = 2
        Tryb_PoM = 4
    End Enum

    Public MustOverride Function Rodzaj() As String

    Private _Nazwa As String
    Public Property Nazwa() As String
        Get
            Return Me._Nazwa
        End Get
        Set(ByVal value As String)
            ' Returning early on an equal name keeps the engine from being marked dirty when
            ' nothing changed.
            If _Nazwa = value Then Return
            Me._Nazwa = value
            Me.SetDirty()
        End Set
    End Property
    ''' <summary>
    ''' The element's System setter fills and empties this list, which is why it is Protected Friend
    ''' and not private.
    ''' </summary>
    Protected Friend Elementy As System.Collections.ArrayList = New System.Collections.ArrayList
    ''' <summary>
    ''' Sorting a clone leaves the live list in its order, and the read-only wrapper stops callers
    ''' from changing the snapshot; elements added later are not seen in it.
    ''' </summary>
    Public Function WezListeElementowRO() As System.Collections.ArrayList
        Dim Result As New System.Collections.ArrayList
        Result = CType(Elementy.Clone, System.Collections.ArrayList)
        Result.Sort(New ElementyComparer)
        Return ArrayList.ReadOnly(Result)
    End Function
    Private Class ElementyComparer
        Implements System.Collections.IComparer
        ''' <summary>
        ''' Orders by ToString, which for elements returns Nazwa, so the list comes out sorted by
        ''' name with String.Compare's culture-aware rules.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Return String.Compare(x.ToString, y.ToString)
        End Function
    End Class

    Public MustOverride Function PodajListeNowychElementow(ByVal RodzajCzujki As DccItemTypes) As System.Collections.ArrayList
    Public MustOverride Function PodajListePasujacychElementow(ByVal RodzajCzujki As DccItemTypes) As System.Collections.ArrayList

    Private m_Engine As DccEngine
    ''' <summary>
    ''' Moving a system that still holds elements to another engine, or to Nothing, throws. Setting
    ''' the same engine again is allowed and detaches and reattaches the system.
    ''' </summary>
    Public Property Engine() As DccEngine
        Get
            Return m_Engine
        End Get
        Set(ByVal value As DccEngine)
            If m_Engine IsNot Nothing Then
                If value IsNot m_Engine AndAlso Elementy.Count > 0 Then
                    Throw New ApplicationException(My.Resources.SystemBaza_SetEngine_CantDelete)
                End If

                ' Trains and turntables of the old engine that point at this system lose the link.
                ' Only trains are linked again below, so a turntable's link is not restored, even
                ' when the same engine is set again.
                For Each k As Train In m_Engine.Trains
                    If k.SystemDCC Is Me Then k.SystemDCC = Nothing
                Next
                For Each z As Turntable In m_Engine.Turntables
                    If z.SystemDCC Is Me Then z.SystemDCC = Nothing
                Next
                m_Engine.Systemy.Remove(Me)
                ' This runs while m_Engine is still the old engine, so the engine being left is
                ' the one marked dirty.
                SetDirty()
            End If

            m_Engine = value
            If m_Engine IsNot Nothing Then
                m_Engine.Systemy.Add(Me)
                ' Only trains with no system take this one, and existing links to other systems
                ' stay as they are.
                If IsLocSupported() Then
                    For Each lok As Train In m_Engine.Trains
                        If lok.SystemDCC Is Nothing Then
                            lok.SystemDCC = Me
                        End If
                    Next
                End If
                ' Marks the new engine dirty, since the old one was marked above.
                SetDirty()
            End If
        End Set
    End Property

    Private _CzasPrzelaczenia As Long = 200

    Public Property CzasPrzelaczenia() As Long
        Get
            Return Me._CzasPrzelaczenia
        End Get
        Set(ByVal value As Long)
            If value <> Me._CzasPrzelaczenia Then
                Me._CzasPrzelaczenia = value
                SetDirty()
            End If
        End Set
    End Property

    Private _CzasAwarii As Long = 2000
    Public Property CzasAwarii() As Long
        Get
            Return Me._CzasAwarii
        End Get
        Set(ByVal value As Long)
            If value <> Me._CzasAwarii Then
                Me._CzasAwarii = value
                SetDirty()
            End If
        End Set
    End Property

    Public ReadOnly Property Status_Tryb() As DccEngine.PowerStatuses
        Get
            Return m_Status_Tryb
        End Get
    End Property
    ''' <summary>
    ''' Starts disconnected; both constructors also set it, and derived drivers change it through
    ''' this protected field.
    ''' </summary>
    Protected m_Status_Tryb As DccEngine.PowerStatuses = DccEngine.PowerStatuses.Status_9Rozlaczony

    Friend MustOverride Sub Polacz()
    Friend MustOverride Sub Rozlacz()
    Friend MustOverride Function ZmienStatus(ByVal s As DccEngine.PowerStatuses) As Boolean

    Public MustOverride Sub WlaczPodglad(ByVal q As PodgladInfo)
    Public MustOverride Function IsLocSupported() As Boolean


    Public Sub New(ByVal Nazwa As String)
        ' Going through the property calls SetDirty, but no engine is set yet, so nothing is
        ' flagged.
        Me.Nazwa = Nazwa
        m_Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        m_Status_Tryb = DccEngine.PowerStatuses.Status_9Rozlaczony
        ' Read first, because it decides which keys the stream holds: below 2 there are no time
        ' keys and the defaults 200 and 2000 are used.
        Dim Wersja As Integer = info.GetInt32("Wersja")
        Me._Nazwa = info.GetString("Nazwa")
        Me.Elementy = CType(info.GetValue("Elementy", GetType(System.Collections.ArrayList)), ArrayList)
        ' Set straight into the field and not through the Engine setter, so loading does not
        ' register the system in Systemy, link trains or set Dirty.
        Me.m_Engine = CType(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
        If Wersja < 2 Then
            Me._CzasPrzelaczenia = 200
            Me._CzasAwarii = 2000
        Else
            Me._CzasPrzelaczenia = info.GetInt32("CzasPrzelaczenia")
            Me._CzasAwarii = info.GetInt32("CzasAwarii")
        End If
    End Sub

    ''' <summary>
    ''' Always writes Wersja 2 with both time keys; an override should call this so that every key
    ''' the loading constructor reads is present.
    ''' </summary>
    <SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overridable Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("Nazwa", Me._Nazwa)
        info.AddValue("Elementy", Me.Elementy, GetType(System.Collections.ArrayList))
        info.AddValue("Engine", Me.m_Engine, GetType(DccEngine))
        info.AddValue("CzasPrzelaczenia", Me._CzasPrzelaczenia)
        info.AddValue("CzasAwarii", Me._CzasAwarii)
        info.AddValue("Wersja", 2)
    End Sub

    ''' <summary>
    ''' Friend entry point that hands off to the overridable driver hook below.
    ''' </summary>
    Friend Sub UpdateLoc(ByVal lok As Train, ByVal TylkoGdyZabrana As Boolean, ByVal Asynchronicznie As Boolean, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        UpdateLoc_Driver(lok, TylkoGdyZabrana, Asynchronicznie, callback, ServerCtx)
    End Sub
    Protected Overridable Sub UpdateLoc_Driver(ByVal lok As Train, ByVal TylkoGdyZabrana As Boolean, ByVal Asynchronicznie As Boolean, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        ' The base hook sends nothing but still runs the callback, so a caller waiting for the job
        ' to end is not left hanging.
        If Not callback Is Nothing Then callback.CallCallback()
    End Sub

    Friend Overridable Sub SendLocChanges(ByVal lok As Train, ByVal flags As Train.SendChanges_Flags, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        SendLocChanges_Driver(lok, flags, callback, ServerCtx)
    End Sub
    Protected Overridable Sub SendLocChanges_Driver(ByVal lok As Train, ByVal flags As Train.SendChanges_Flags, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        ' parametry flags, callback, ServerCtx nie sa uzywane
        ' ale nie mozna ich usunac bo wtedy by byla
        ' niejednoznacznosc ze nie wiadomo do ktorej metody
        ' nalezy przekazac parametry w Sendlocchanges
    End Sub

    ' COMPATIBIITY !!!! 
    Public Overridable Function Prog_DostepneTryby() As Integer
        ' Zero means the base class offers no programming modes; Prog_Wczytaj likewise returns 0
        ' without reading anything.
        Return 0
    End Function
    Public Overridable Function Prog_Wczytaj(ByVal tryb As Prog_Tryby, ByVal Adres As Integer, ByVal CV As Integer) As Byte
        Return 0
    End Function
    Public Overridable Sub Prog_Zapisz(ByVal tryb As Prog_Tryby, ByVal Adres As Integer, ByVal CV As Integer, ByVal Wartosc As Byte)
    End Sub
    Public Overridable Sub Prog_Koniec()
    End Sub

    Friend Overridable Sub Wykonaj_Timer1s()

    End Sub

#Region "ToString"
    Public Overrides Function ToString() As String
        Return Nazwa
    End Function

#End Region

    ''' <summary>
    ''' Refreshes through the engine with Nothing as the argument; a system without an engine does
    ''' nothing here.
    ''' </summary>
    Public Sub AktualizujStatusTryb()
        If Engine IsNot Nothing Then
            Engine.AktualizujStatusTryb(Nothing)
        End If
    End Sub

    Public Sub SetDirty()
        ' A system with no engine has nowhere to record changes, so edits made while it is
        ' detached are not flagged.
        If m_Engine IsNot Nothing Then m_Engine.Dirty = True
    End Sub

End Class

''' <summary>
''' Base for an item addressed through a system; its address kind and sub-address bounds are fixed
''' per instance by the constructor.
''' </summary>
<Serializable()> _
Public MustInherit Class SystemElementBaza
    Implements ISerializable

    Public Enum RodzajeAdresowania
        Lokomotywa = 1
        Akcesoria = 2
        InformacjaZwrotna = 3
    End Enum

    ''' <summary>
    ''' ReadOnly fields set only in the constructors; SubAdres_Min and SubAdres_Max bound the
    ''' sub-address given out by the System setter.
    ''' </summary>
    Public ReadOnly RodzajAdresowania As RodzajeAdresowania
    Public ReadOnly SubAdres_Min As Integer
    Public ReadOnly SubAdres_Max As Integer

    Private m_Nazwa As String
    Public Property Nazwa() As String
        Get
            Return Me.m_Nazwa
        End Get
        Set(ByVal value As String)
            If value = Me.m_Nazwa Then Return

            Me.m_Nazwa = value
            UstawDirty()
        End Set
    End Property

    Protected m_Adres As Integer = 0
    Public Property Adres() As Integer
        Get
            Return m_Adres
        End Get
        Set(ByVal Value As Integer)
            If m_Adres <> value Then
                m_Adres = value
                UstawDirty()
            End If
        End Set
    End Property


    Protected m_SubAdres As Integer
    Public Property SubAdres() As Integer
        Get
            Return m_SubAdres
        End Get
        Set(ByVal Value As Integer)
            If m_SubAdres <> value Then
                m_SubAdres = value
                UstawDirty()
            End If
        End Set
    End Property

    Protected Friend m_System As SystemBaza = Nothing
    Public Property System() As SystemBaza
        Get
            Return m_System
        End Get
        Set(ByVal Value As SystemBaza)
            ' Detaching first cuts every panel link, always taking item 0, so the loop ends only
            ' once Odlacz takes that link out of the list.
            If m_System IsNot Nothing Then
                While WieziDoElementowPulpitow.Count > 0
                    CType(WieziDoElementowPulpitow.Item(0), WiezSystemAPulpit).Odlacz()
                End While
                ' Called while m_System is still the old system, so the engine of the system being
                ' left is the one marked dirty.
                UstawDirty()
                If m_System IsNot Nothing Then
                    m_System.Elementy.Remove(Me)
                    m_System = Nothing
                End If
            End If
            m_System = Value
            If Value IsNot Nothing Then
                ' The element is in the list before the search, which is why the loop below skips
                ' Me.
                m_System.Elementy.Add(Me)
                UstawDirty()
                ' Nowa zasada nadawania adresow: takze pamieta sumadresy (adres+subaddr)
                If Me.SubAdres_Max >= 100 Then Throw New ApplicationException("Internal error: SubAdres_Max is too big!")
                ' Finds the same-kind element with the highest key at or above this element's own
                ' key. If none is found, the address is left as it is.
                Dim NajwyzszyAdres As Integer = Me.Adres
                Dim NajwyzszySubAdres As Integer = Me.SubAdres
                Dim Found As Boolean = False
                For Each Element As SystemElementBaza In System.Elementy
                    If Element IsNot Me AndAlso Element.RodzajAdresowania = Me.RodzajAdresowania AndAlso _
                       Element.Adres * 100 + Element.SubAdres >= NajwyzszyAdres * 100 + NajwyzszySubAdres Then
                        NajwyzszyAdres = Element.Adres
                        NajwyzszySubAdres = Element.SubAdres
                        found = True
                    End If
                Next
                ' Example with SubAdres_Max 3, starting at 1/0, with others at 3/2 and 5/1: the
                ' keys are 302 and 501, so 5/1 wins and this element becomes 5/2. If the highest
                ' were 5/3, it would become 6/SubAdres_Min.
                If found Then
                    If NajwyzszySubAdres >= Me.SubAdres_Max Then
                        ' Setting through the properties marks the engine dirty once the address
                        ' changes.
                        Me.Adres = NajwyzszyAdres + 1
                        Me.SubAdres = Me.SubAdres_Min
                    Else
                        Me.Adres = NajwyzszyAdres
                        Me.SubAdres = NajwyzszySubAdres + 1
                    End If
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at -1 and is not serialized, so a loaded element also starts at -1 until a derived
    ''' class sets it.
    ''' </summary>
    Protected Friend m_Stan As Integer = -1
    Protected m_StanWyslany As Integer

    Protected Friend WieziDoElementowPulpitow As ArrayList = New ArrayList
    ''' <summary>
    ''' A read-only wrapper over the live list and not a copy, so later links and unlinks show
    ''' through it.
    ''' </summary>
    Public Function WezListeWieziDoElementowPulpituRO() As Global.System.Collections.ArrayList
        Return ArrayList.ReadOnly(WieziDoElementowPulpitow)
    End Function

    Public ReadOnly Property Stan() As Integer
        Get
            Return m_Stan
        End Get
    End Property
    Public Overridable Function ZmianaStanu(ByVal Stan As Integer, ByVal Poczatek As Boolean, ByVal wiez As WiezSystemAPulpit, ByVal elem As IBindToDCCItem, ByVal SynchStanu As Boolean, ByVal callback As EndOfJobCallback) As Boolean
        ' The base item accepts no state change and reports False.
        Return False
    End Function

    Public Overridable Sub ZmianaStanu_FeedBack(ByVal powod As IBindToDCCItem.FeedbackReason, ByVal par As Object)
        ' Each linked panel element gets the current m_Stan before the event is raised for other
        ' listeners.
        For Each wiez As WiezSystemAPulpit In WieziDoElementowPulpitow
            wiez.ElementPlansz.FeedbackFromDCCItem(Me.m_Stan, wiez, powod, Me, par)
        Next
        RaiseEvent OnZmianaStanu_Feedback(Me, powod)
    End Sub
    Public Event OnZmianaStanu_Feedback(ByVal caller As SystemElementBaza, ByVal powod As IBindToDCCItem.FeedbackReason)


    Public Sub New(ByVal pNazwa As String, ByVal RodzajAdresowania As RodzajeAdresowania, ByVal Adres_Min As Integer, ByVal SubAdres_Min As Integer, ByVal SubAdres_Max As Integer)
        Me.m_Nazwa = pNazwa
        Me.RodzajAdresowania = RodzajAdresowania
        Me.SubAdres_Min = SubAdres_Min
        Me.SubAdres_Max = SubAdres_Max
        ' Set through the properties, but with no system yet UstawDirty does nothing; Adres_Min is
        ' only the starting address.
        Me.Adres = Adres_Min
        Me.SubAdres = SubAdres_Min
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext, ByVal RodzajAdresowania As RodzajeAdresowania, ByVal Adres_Min As Integer, ByVal SubAdres_Min As Integer, ByVal SubAdres_Max As Integer)
        Me.RodzajAdresowania = RodzajAdresowania
        Me.SubAdres_Min = SubAdres_Min
        Me.SubAdres_Max = SubAdres_Max
        ' Values are set straight into fields, so no dirty flag and no re-adding to the system's
        ' Elementy happen on load.
        Dim Wersja As Integer = info.GetInt32("Wersja")
        Me.m_Nazwa = info.GetString("Nazwa")
        Me.m_Adres = info.GetInt32("Adres")
        Me.m_System = CType(info.GetValue("System", GetType(SystemBaza)), SystemBaza)
        Me.WieziDoElementowPulpitow = CType(info.GetValue("Wiezi", GetType(Global.System.Collections.ArrayList)), ArrayList)
        ' Data with Wersja below 2 has no SubAdres key, so m_SubAdres stays 0 and SubAdres_Min is
        ' not applied.
        If Wersja >= 2 Then Me.m_SubAdres = info.GetInt32("SubAdres")

    End Sub

    <SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overridable Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("Nazwa", Me.m_Nazwa)
        info.AddValue("Adres", Me.m_Adres)
        info.AddValue("System", Me.m_System)
        info.AddValue("Wiezi", Me.WieziDoElementowPulpitow)
        info.AddValue("SubAdres", Me.m_SubAdres)
        ' m_Stan is not written, which is why a loaded element starts from -1.
        info.AddValue("Wersja", 2)
    End Sub

#Region "ToString"
    Public Overrides Function ToString() As String
        Return Nazwa
    End Function
#End Region

    Public Sub UstawDirty()
        ' Passes the change up to the system, which in turn marks its engine dirty if it has one.
        If Me.System IsNot Nothing Then
            Me.System.SetDirty()
        End If
    End Sub

End Class


Namespace DDW
''' <summary>
''' Holds the raw text buffer of one packet.
''' </summary>
Public Class Pakiet
    Public Bufor As String

    Public Sub New(ByVal pBufor As String)
        Bufor = pBufor
    End Sub
End Class

Public Class Odpowiedz
    Inherits Pakiet

    ''' <summary>
    ''' A reply is a packet plus the number that goes with it.
    ''' </summary>
    Public Sub New(ByVal Bufor As String, ByVal Numer As Integer)
        MyBase.New(Bufor)
        Me.Numer = Numer
    End Sub

    Public Const INFO_BRAKPOLACZENIA As Integer = 699
    Public Numer As Integer

End Class
End Namespace
