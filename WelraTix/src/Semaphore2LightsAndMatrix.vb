Imports System.ComponentModel
Imports System.Xml
Imports CydaRio
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Security.Permissions

#Region "Util_BindingList<Semaphore2Light>"


''' <summary>
''' W zasadzie lista lamp
''' Pozwala Dostać się do konfiguracji semafora zaerializować zdeserializować z xml
''' Wywołuje zdarzenia ze zmianami właściwości oraz ustawiania DCCEngine.Dirty
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Semaphore2Light_List
    Inherits Util_BindingList(Of Semaphore2Light)
    Implements ISerializable

    ''' <summary>
    ''' Every lamp in this list belongs to this configuration. The list ignores duplicates,
    ''' refuses SetItem and ClearItems, and on removal detaches the lamp's links and panel
    ''' bindings.
    ''' </summary>
    Private ReadOnly m_Semaphore2Cfg As Semaphore2Cfg
    Private Const VERSION As Integer = 1


    ''' <summary>
    ''' Referencja do semafora dla tej listy
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Semaphore2 As Semaphore2
        Get
            Return Cfg.Semaphore2
        End Get
    End Property

    ''' <summary>
    ''' Referencja do konfiguracji semafora dla tej listy
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Cfg As Semaphore2Cfg
        Get
            Return m_Semaphore2Cfg
        End Get
    End Property


    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    INIT
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    Friend Sub New(ByVal sem As Semaphore2Cfg)
        If sem Is Nothing Then Throw New ArgumentNullException("sem")
        m_Semaphore2Cfg = sem
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SERIALIZE
    '/////////////////////////////////////////////////////////////////////////////////////////////////

#Region "SERIALIZE"
    'do deserializajcji
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        ' Keys "Wersja2" and "Semaphore2Cfg" must match GetObjectData.
        LoadFrom(info)
        Dim Wersja2 As Integer = info.GetInt32("Wersja2")
        m_Semaphore2Cfg = DirectCast(info.GetValue("Semaphore2Cfg", GetType(Semaphore2Cfg)), Semaphore2Cfg)
    End Sub

    'do serializajcji
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ISerializable.GetObjectData
        SaveTo(info)
        info.AddValue("Semaphore2Cfg", m_Semaphore2Cfg, GetType(Semaphore2Cfg))

        info.AddValue("Wersja2", 1)

    End Sub
#End Region

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    INSERT/ADD
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
        ' The new lamp adds itself to Cfg.Lights in its constructor. The add that AddNew
        ' performs afterwards reaches InsertItem as a duplicate and is dropped, so the lamp
        ' appears once.
        ee.NewObject = New Semaphore2Light(Cfg)
        MyBase.OnAddingNew(ee)
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SERIALIZE XML
    '/////////////////////////////////////////////////////////////////////////////////////////////////

#Region "SERIALIZE_XML"

    ''' <summary>
    ''' Serializuje liste swiatel do XMLa
    ''' </summary>
    ''' <param name="x"></param>
    ''' <remarks></remarks>
    Public Sub WriteToXML(ByVal x As XmlWriter)
        x.WriteStartElement("Lights")
        x.WriteAttributeString("Version2", XmlConvert.ToString(1))

        For Each l As Semaphore2Light In Me
            l.WriteToXML(x)
        Next

        x.WriteEndElement() '"Lights"
    End Sub

    ''' <summary>
    ''' Deserializuje z XMLa liste lamp
    ''' </summary>
    ''' <param name="x"></param>
    ''' <remarks></remarks>
    Public Sub ReadFromXML(ByVal x As XmlReader)
        'sprawdz czy to element "Lights" 
        If x.MoveToContent <> XmlNodeType.Element OrElse x.Name <> "Lights" Then Throw New ApplicationException("Expected <Lights> element!")

        ' An empty <Lights/> leaves the list unchanged.
        If Not x.IsEmptyElement Then
            x.ReadStartElement()
            Do While (x.NodeType <> XmlNodeType.EndElement)
                If x.NodeType = XmlNodeType.Element Then
                    Select Case x.Name
                        Case "Light"
                            ' The constructor adds the lamp to this list as "?", and
                            ' ReadFromXML then renames it.
                            Dim a As New Semaphore2Light(Cfg)
                            a.ReadFromXML(x)
                    End Select
                End If
                ' Light.ReadFromXML reads only attributes and leaves the reader on the
                ' element. Skip moves past it together with any content.
                x.Skip()
            Loop
        End If
    End Sub

#End Region

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    INDEX
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Zwraca lampe o wskazanej we parametrze nazwie
    ''' </summary>
    ''' <param name="n">Nazwa lampy</param>
    ''' <returns>Nulla jak nie ma takiej lampy</returns>
    ''' <remarks></remarks>
    Public Function FindByName(ByVal n As String) As Semaphore2Light
        ' Names are kept unique by MakeNameUnique, so at most one lamp matches. Returns
        ' Nothing for an empty list.
        For Each l As Semaphore2Light In Me
            If l.Name = n Then Return l
        Next
        Return Nothing
    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    REMOVE
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    Protected Overrides Sub RemoveItem(ByVal index As Integer)

        'usuwa wszystkie powiazania zdefiniowane daneij lampy
        Dim L As Semaphore2Light = Item(index)
        ' Removing each link from the lamp's list also takes it off its signal's list, as done
        ' in Semaphore2Matrix_List.RemoveItem. RemoveAt is used because ClearItems throws.
        While L.Speeds.Count > 0
            L.Speeds.RemoveAt(0)
        End While

        'upewnia sie że lampa przestanie być pulpitem
        'niezbyt pewne - bo usuwa z semafora jeżeli wyjmuje lupt swiateł
        ' ale czy sie mu nie przyda jako ze ma 4 linie statusu itp. to chyba nie
        If Semaphore2 IsNot Nothing Then
            ' Walks from the end so the loop stays valid if Odlacz takes the entry out of
            ' BindList. Every entry must cast to WiezSystemAPulpit, otherwise
            ' InvalidCastException is thrown.
            For i As Integer = Semaphore2.BindList.Count - 1 To 0 Step -1
                Dim Light As WiezSystemAPulpit = CType(Semaphore2.BindList.Item(i), WiezSystemAPulpit)
                If Light.Tag Is L Then Light.Odlacz()
            Next
        End If

        If MyBase.IndexOf(L) >= 0 Then MyBase.RemoveItem(index)
        SetDirty()
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    INSERT
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Semaphore2Light)

        ' The check compares semaphores, not configurations, and is skipped when this
        ' configuration has no semaphore.
        If Semaphore2 IsNot Nothing AndAlso item.Semaphore2 IsNot Semaphore2 Then Throw New System.ApplicationException("Item is for other Semaphore then me!")
        ' Duplicates are ignored rather than rejected, because a lamp's constructor already
        ' inserts it and AddNew inserts it again.
        If MyBase.IndexOf(item) >= 0 Then Exit Sub
        MyBase.InsertItem(index, item)
        SetDirty()
    End Sub

    Public Overrides Function MoveItem(ByVal oldIndex As Integer, ByVal InsertBeforeIndex As Integer, Optional ByVal NewList As Util_BindingList(Of Semaphore2Light) = Nothing) As Semaphore2Light
        ' Only reordering within this list is allowed; moving to another list throws.
        If NewList IsNot Nothing Then Throw New ApplicationException("Moving to different list is not supperted!")
        Return MyBase.MoveItem(oldIndex, InsertBeforeIndex, NewList)
    End Function


    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SET/CLEAR
    '/////////////////////////////////////////////////////////////////////////////////////////////////


    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Semaphore2Light)
        ' Items can only be inserted and removed, so every removal passes through RemoveItem
        ' and its cleanup.
        Throw New NotSupportedException("SetItem")
    End Sub

    Protected Overrides Sub ClearItems()
        ' ClearAll in Semaphore2Cfg removes items one by one instead.
        Throw New NotSupportedException("ClearItems")
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    ENGINE
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Zwraca Enigne dla tej listy lampy 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Engine() As DccEngine
        If Semaphore2 Is Nothing Then Return Nothing
        Return Semaphore2.Engine
    End Function

    ''' <summary>
    ''' Jeżeli Semafor pracuje to ustawia go na dirty 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetDirty()
        ' With no semaphore, or a semaphore without an engine, there is nothing to mark.
        If Engine() Is Nothing Then Exit Sub
        Engine().Dirty = True
    End Sub


    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    MISC
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Daje unikalną nazwe
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeNameUnique(ByVal n As String) As String
        ' Returns n when no lamp uses it, otherwise n followed by the first free number from
        ' 2. With "Red" and "Red2" taken, "Red" gives "Red3", and there is never a "Red1". A
        ' name ending in digits just gets another number appended, so "A1" can become "A12".
        Dim i As Integer = 1
        Dim baseName As String = n
        Dim newName As String
        Dim UniqueName As Boolean
        Do
            If i = 1 Then
                newName = baseName
            Else
                newName = baseName & i
            End If

            'sprawdza czy jest linia z taka nazwa
            UniqueName = True
            For Each l As Semaphore2Light In Me
                If l IsNot Me AndAlso newName = l.Name Then UniqueName = False : Exit For
            Next
            'jesli jest unwikalna nazwa to koniec
            If UniqueName Then Exit Do
            i += 1
        Loop

        Return newName
    End Function
End Class


#End Region

''' <summary>
''' Lampa Semafora2
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Semaphore2Light
    Implements ISerializable

    ''' <summary>
    ''' A lamp belongs to one configuration for its whole life and owns the list of its links to
    ''' signals. New lamps start as NormalLight and White.
    ''' </summary>
    Private ReadOnly m_Semaphore2Cfg As Semaphore2Cfg
    Private ReadOnly m_Speeds As Semaphore2Matrix_List
    Private m_LightType As Semaphore2Light.LightTypes
    Private m_Name As String
    Private m_Color As Color = Drawing.Color.White


    ''' <summary>
    ''' Referencja do semafora tego pulpitu
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Semaphore2 As Semaphore2
        Get
            Return m_Semaphore2Cfg.Semaphore2
        End Get
    End Property

    ''' <summary>
    ''' Referencja do konfiguracji semafora do której ta lampa należy
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Cfg As Semaphore2Cfg
        Get
            Return m_Semaphore2Cfg
        End Get
    End Property

    ''' <summary>
    ''' Lista aspektow dla tego swiatla
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Speeds As Semaphore2Matrix_List
        Get
            Return m_Speeds
        End Get
    End Property


    ''' <summary>
    ''' Rodzaj lampy
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LightType As Semaphore2Light.LightTypes
        Get
            Return m_LightType
        End Get

        Set(ByVal value As Semaphore2Light.LightTypes)
            If value = m_LightType Then Exit Property
            m_LightType = value
            SetDirty()
        End Set
    End Property

    Public Property LightType2 As Integer
        Get
            Return CInt(m_LightType)
        End Get

        Set(ByVal value As Integer)
            ' Integer view of LightType. The cast does not check that the value is a defined
            ' LightTypes member.
            LightType = CType(value, LightTypes)
        End Set
    End Property


    ''' <summary>
    ''' Nazwa lampy
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            ' Nothing and "" are refused, so every lamp keeps a non-empty name that links can
            ' refer to.
            If value Is Nothing OrElse value.Length = 0 Then Throw New ApplicationException("Invalide name")
            ' Setting the current name again changes nothing and raises no notification.
            If m_Name = value Then Exit Property

            ' The stored name can differ from the one asked for: with "Red" taken by another
            ' lamp, setting "Red" stores "Red2". Read Name back after setting it.
            m_Name = Nothing
            m_Name = m_Semaphore2Cfg.Lights.MakeNameUnique(value)
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' Kolor w jakim bedzie zapalona lampa
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Color As Color
        Get
            Return m_Color
        End Get
        Set(ByVal value As Color)
            ' Transparent is stored as White. Only the named Color.Transparent is replaced,
            ' because Color equality also compares the known-color state; an unnamed color
            ' with the same ARGB stays.
            If value = Drawing.Color.Transparent Then value = Drawing.Color.White
            If m_Color = value Then Exit Property
            m_Color = value
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' 1 - jak lampa jest zapalona
    ''' </summary>
    ''' <remarks></remarks>
    Friend m_IsOn As Boolean

    ''' <summary>
    ''' 1 - Jak lampa jest w fazie blinku
    ''' </summary>
    ''' <remarks></remarks>
    Friend IsBlinking As Boolean

    Private Const VERSION As Integer = 2

    ''' <summary>
    ''' Czy zapalona
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsOn As Boolean
        Get
            Return m_IsOn
        End Get
    End Property


    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    INIT
    '/////////////////////////////////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' Tworzy nową lampę semafora
    ''' </summary>
    ''' <param name="l"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal l As Semaphore2Cfg)
        ' The configuration is stored before Add because InsertItem reads the lamp's
        ' Semaphore2 through it. A Nothing configuration fails here with
        ' NullReferenceException.
        m_Semaphore2Cfg = l
        If m_Semaphore2Cfg.Lights.IndexOf(Me) < 0 Then
            m_Semaphore2Cfg.Lights.Add(Me)
        End If


        ' At this point the lamp is already in Cfg.Lights, but has no name and no Speeds list.
        m_Speeds = New Semaphore2Matrix_List(Me)

        ' Goes through the setter, so "?" is made unique: the second unnamed lamp becomes
        ' "?2".
        Name = "?"
    End Sub


    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SERIALIZE'
    '/////////////////////////////////////////////////////////////////////////////////////////////////

#Region "SERIALIZE"

    'do deserializajcji
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        ' Version 1 streams carry no LightType, so it stays NormalLight.
        Dim Wersja2 As Integer = info.GetInt32("Wersja2")

        m_Semaphore2Cfg = DirectCast(info.GetValue("Semaphore2Cfg", GetType(Semaphore2Cfg)), Semaphore2Cfg)
        m_Speeds = DirectCast(info.GetValue("Speeds", GetType(Semaphore2Matrix_List)), Semaphore2Matrix_List)

        ' Fields are set directly, so the name is not made unique and no change is reported.
        m_Name = info.GetString("Name")
        m_Color = CType(info.GetValue("Color", GetType(Color)), Color)

        If Wersja2 >= 2 Then
            m_LightType = CType(info.GetInt32("LightType"), LightTypes)
        End If

    End Sub

    'do serializajcji
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ISerializable.GetObjectData

        info.AddValue("Semaphore2Cfg", m_Semaphore2Cfg, GetType(Semaphore2Cfg))
        info.AddValue("Speeds", m_Speeds, GetType(Semaphore2Matrix_List))

        info.AddValue("Name", m_Name)
        info.AddValue("Color", m_Color, GetType(Color))
        info.AddValue("LightType", CInt(m_LightType))

        info.AddValue("Wersja2", 2)
    End Sub

#End Region

    ''' <summary>
    ''' Kopiuje właściwości z innej Lampy
    ''' </summary>
    ''' <param name="L"></param>
    ''' <remarks></remarks>
    Public Sub CopyFrom(ByVal L As Semaphore2Light)
        ' Goes through the setters: the name is made unique within this configuration, and
        ' each change marks the lamp dirty. Links are not copied here.
        Name = L.Name
        Color = L.Color
        LightType = L.LightType
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SERIALIZE XML
    '/////////////////////////////////////////////////////////////////////////////////////////////////

#Region "SERIALIZE_XML"
    ''' <summary>
    ''' Serializuje Lampę do XMLa
    ''' </summary>
    ''' <param name="x"></param>
    ''' <remarks></remarks>
    Public Sub WriteToXML(ByVal x As XmlWriter)
        x.WriteStartElement("Light")
        x.WriteAttributeString("Version2", XmlConvert.ToString(2))


        ' EncodeName escapes characters not allowed in XML names, a space becoming _x0020_.
        ' Reading decodes it, both here and in the LightRef lookup.
        x.WriteAttributeString("Name", XmlConvert.EncodeName(Name))
        ' Stored as a signed ARGB integer including alpha; opaque white is -1.
        x.WriteAttributeString("Color", XmlConvert.ToString(Color.ToArgb))

        ' Enum values are stored as integers, so renumbering LightTypes changes the meaning of
        ' saved files.
        x.WriteAttributeString("LightType", XmlConvert.ToString(CInt(LightType)))

        x.WriteEndElement() '"Light"
    End Sub

    ''' <summary>
    ''' Deserializuje Lampę z XMLa
    ''' </summary>
    ''' <param name="x"></param>
    ''' <remarks></remarks>
    Public Sub ReadFromXML(ByVal x As XmlReader)

        ' The reader stays on the element; the caller's Skip moves past it.
        If x.MoveToContent <> XmlNodeType.Element OrElse x.Name <> "Light" Then Throw New ApplicationException("Expected <Light> element!")

        Dim a As String
        a = x.GetAttribute("Name")
        ' A missing or empty attribute keeps the current value, so such a lamp keeps its "?"
        ' name, White and NormalLight.
        If a <> "" Then Name = XmlConvert.DecodeName(a)

        a = x.GetAttribute("Color") : If a <> "" Then Color = Drawing.Color.FromArgb(XmlConvert.ToInt32(a))
        ' No range check; any integer is accepted as a LightTypes value.
        a = x.GetAttribute("LightType") : If a <> "" Then LightType = CType(XmlConvert.ToInt32(a), LightTypes)

    End Sub

#End Region

    ''' <summary>
    ''' Zwraca nazwe lampy (Semaphore2.Light.Name)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return Name
    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    ENGINE
    '/////////////////////////////////////////////////////////////////////////////////////////////////


    ''' <summary>
    ''' Daje Engine dla Semafor2.Pulpit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Engine As DccEngine
        Get
            If Semaphore2 IsNot Nothing Then Return Semaphore2.Engine
            Return Nothing
        End Get
    End Property


    '//////////////////////////////////////////////////////////////////////
    '//     Zdarzenia - obsluga
    '//////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Ustawia Dirty dla silnika semafora oraz listy do ktorej należy ta lampa
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetDirty()
        ' Notifies through Cfg.Lights, which already holds the lamp from the constructor
        ' onward.
        m_Semaphore2Cfg.SetDirty()
        m_Semaphore2Cfg.Lights.OnItemChanged(Me)
    End Sub

    ''' <summary>
    ''' Informacja o możliwy rodzajach swiatel stadnardowe swiatła lub obszar obslugi specjalnej
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum LightTypes
        ''' <summary>
        ''' Zwykłe światło
        ''' </summary>
        ''' <remarks></remarks>
        NormalLight = 0

        ''' <summary>
        ''' Belka świetlna
        ''' </summary>
        ''' <remarks></remarks>
        OneLightBar = 100
    End Enum

End Class


''' <summary>
''' Powiązanie lampy z sygnałem semafora
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Semaphore2Matrix
    Implements ISerializable


    ''' <summary>
    ''' Lampa tego powiązania
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly m_Light As Semaphore2Light

    ''' <summary>
    ''' Komenda Sterujaca Predkosci
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly m_Signal As Semaphore2Signal

    ''' <summary>
    ''' A link ties one lamp to one signal with an action. It sits in both the lamp's Speeds and
    ''' the signal's Lights, and each pair occurs once per configuration. Light and Signal never
    ''' change after construction.
    ''' </summary>
    Private Const VERSION As Integer = 1

    ''' <summary>
    ''' Lampa tego powiązania
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Light As Semaphore2Light
        Get
            Return m_Light
        End Get
    End Property

    ''' <summary>
    ''' Komenda Sterujaca Predkosci
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Signal As Semaphore2Signal
        Get
            Return m_Signal
        End Get
    End Property

    ''' <summary>
    ''' Przechowuje rodzaj akcji ktorą powinien wykonac semafor
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Action As Semaphore2Matrix.Actions
    ''' <summary>
    ''' Rodzaje akcji lampy
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Actions
        ''' <summary>
        ''' Wyłącza lampę
        ''' </summary>
        ''' <remarks></remarks>
        LightOff = 0

        ''' <summary>
        ''' Zapala lampę
        ''' </summary>
        ''' <remarks></remarks>
        LightOn = 10

        ''' <summary>
        ''' Zapala lampę migając
        ''' </summary>
        ''' <remarks></remarks>
        LightBlinking = 20

    End Enum

    ''' <summary>
    ''' Pobiera lub ustala rodzaj akctji ktora powinien wykonac semafor dla danej lampki w zaleznosci od id predkosci
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Action As Semaphore2Matrix.Actions
        Get
            Return m_Action
        End Get
        Set(ByVal value As Semaphore2Matrix.Actions)
            ' A new link starts as LightOff (0). Setting the same action again reports
            ' nothing.
            If value = m_Action Then Exit Property
            m_Action = value
            SetDirty()
        End Set
    End Property

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    INIT
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Robi powiązanie Lampy z Komendą Prędkości i dodaje je do obu list
    ''' </summary>
    ''' <param name="l"></param>
    ''' <param name="s"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal l As Semaphore2Light, ByVal s As Semaphore2Signal)

        'sprawdza czy nie ma juz takiej pary
        For Each lp As Semaphore2Light In l.Cfg.Lights
            For Each m As Semaphore2Matrix In lp.Speeds
                ' Scans every lamp's links in the configuration and throws on a repeated
                ' lamp/signal pair. The check runs before anything is linked, so a failure
                ' leaves both lists unchanged.
                If m.Light Is l AndAlso m.Signal Is s Then Throw New ApplicationException("Can't add twice then same speed+light combination to semaphore matrix!")
            Next
        Next

        'muszę sobei zapamiętać że jest, żeby nie bylo dwa razy ani brakowalo
        m_Light = l
        ' Both fields are set before the adds, because InsertItem in each list checks the
        ' link's Light or Signal against the list owner.
        m_Signal = s
        If l.Speeds.IndexOf(Me) < 0 Then l.Speeds.Add(Me)
        If s.Lights.IndexOf(Me) < 0 Then s.Lights.Add(Me)
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SERIALIZE'
    '/////////////////////////////////////////////////////////////////////////////////////////////////

#Region "SERIALIZE"

    'do deserializajcji
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        Dim Wersja2 As Integer = info.GetInt32("Wersja2")

        m_Light = DirectCast(info.GetValue("Light", GetType(Semaphore2Light)), Semaphore2Light)
        ' The signal is stored under key "Speed". Keys must match GetObjectData.
        m_Signal = DirectCast(info.GetValue("Speed", GetType(Semaphore2Signal)), Semaphore2Signal)
        m_Action = CType(info.GetInt32("Action"), Semaphore2Matrix.Actions)


    End Sub

    'do serializajcji
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ISerializable.GetObjectData


        info.AddValue("Light", m_Light, GetType(Semaphore2Light))
        info.AddValue("Speed", m_Signal, GetType(Semaphore2Signal))

        info.AddValue("Action", CInt(m_Action))

        info.AddValue("Wersja2", 1)
    End Sub

#End Region

    ''' <summary>
    ''' Kopiuje właściwości z innego powiązania
    ''' </summary>
    ''' <param name="m"></param>
    ''' <remarks></remarks>
    Public Sub CopyFrom(ByVal m As Semaphore2Matrix)
        ' Only the action is copied; the lamp and the signal are fixed by the constructor.
        Action = m.Action
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SERIALIZE XML
    '/////////////////////////////////////////////////////////////////////////////////////////////////

#Region "SERIALIZE_XML"

    ''' <summary>
    ''' Robi node w XML do opisu Lampy i jej właściwości na Semaforze
    ''' </summary>
    ''' <param name="x"></param>
    ''' <remarks></remarks>
    Public Sub WriteToXml(ByVal x As XmlWriter)
        x.WriteStartElement("LightNode")
        x.WriteAttributeString("Version2", XmlConvert.ToString(1))

        ' The lamp is referenced by name, so a read can resolve it only after the lamps are
        ' loaded. A lamp renamed between write and read is not found.
        x.WriteAttributeString("LightRef", XmlConvert.EncodeName(Me.Light.Name))
        x.WriteAttributeString("Action", XmlConvert.ToString(CInt(Me.Action)))

        x.WriteEndElement() '"LightNode"
    End Sub

    ''' <summary>
    ''' Odczytuje powiązanie lampy z sygnałem
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="cfg"></param>
    ''' <param name="signal"></param>
    ''' <remarks></remarks>
    Public Shared Function ReadFromXML(ByVal x As XmlReader, ByVal cfg As Semaphore2Cfg, ByVal signal As Semaphore2Signal) As Semaphore2Matrix
        If x.MoveToContent <> XmlNodeType.Element OrElse x.Name <> "LightNode" Then Throw New ApplicationException("Expected <LightNode> element!")

        Dim L As Semaphore2Light = cfg.Lights.FindByName(XmlConvert.DecodeName(x.GetAttribute("LightRef")))
        ' An unknown LightRef stops the whole read; the message appends the decoded name.
        If L Is Nothing Then Throw New ApplicationException(My.Resources.Semaphore2Light_ReadFromXML_UnknownLight & " " & XmlConvert.DecodeName(x.GetAttribute("LightRef")))

        ' The constructor links the new entry into the lamp's and the signal's lists. It
        ' throws if the file repeats a lamp for this signal.
        Dim m As Semaphore2Matrix = New Semaphore2Matrix(L, signal)
        ' Action is set after linking, so the change notification reaches both lists.
        m.Action = CType(CInt(x.GetAttribute("Action")), Semaphore2Matrix.Actions)
        Return m
    End Function


#End Region

    ''' <summary>
    ''' Jako nazwa sytemowa daje połaczenie nazwy lampki i predkości semafora
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' The format receives the lamp name first and the signal second.
        Return String.Format(My.Resources.Semaphore2Matrix_Name, Light.ToString, Signal.ToString)
    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    ENGINE
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Daje Engine dla Semafor2.Pulpit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Engine As DccEngine
        Get
            Return Light.Engine
        End Get
    End Property


    ''' <summary>
    ''' Ustawia Dirty Slinia i listy silnika
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetDirty()
        ' Notifies both lists, so views of the lamp and of the signal both refresh. The link
        ' is in both lists from its constructor on.
        If Engine IsNot Nothing Then Engine.Dirty = True
        'powiadamia obie listy o zmianie powiązania
        Light.Speeds.OnItemChanged(Me)
        Signal.Lights.OnItemChanged(Me)
    End Sub
End Class

''' <summary>
''' Exactly one of Light or Speed is set. The list holds the links of one lamp or of one signal,
''' and InsertItem accepts only links that match that owner.
''' </summary>
<Serializable()> _
 Public Class Semaphore2Matrix_List
    Inherits CydaRio.Util_BindingList(Of Semaphore2Matrix)
    Implements ISerializable

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    ''' <summary>
    ''' Lista jest albo dla jednej lampy, albo dla jednej prędkości.
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly m_Light As Semaphore2Light

    Public ReadOnly Property Light As Semaphore2Light
        Get
            Return m_Light
        End Get
    End Property


    Private ReadOnly m_Speed As Semaphore2Signal
    Private Const VERSION As Integer = 1

    Public ReadOnly Property Speed As Semaphore2Signal
        Get
            Return m_Speed
        End Get
    End Property

    Friend Sub New(ByVal p As Semaphore2Light)
        If p Is Nothing Then Throw New ArgumentNullException("p")
        m_Light = p
        m_Speed = Nothing
    End Sub

    Friend Sub New(ByVal p As Semaphore2Signal)
        If p Is Nothing Then Throw New ArgumentNullException("p")
        m_Light = Nothing
        m_Speed = p
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SERIALIZE
    '/////////////////////////////////////////////////////////////////////////////////////////////////

#Region "SERIALIZE"
    'do deserializajcji
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Keys "Wersja2", "Light" and "Speed" must match GetObjectData.
        LoadFrom(info)
        Dim Wersja2 As Integer = info.GetInt32("Wersja2")
        m_Light = DirectCast(info.GetValue("Light", GetType(Semaphore2Light)), Semaphore2Light)
        m_Speed = DirectCast(info.GetValue("Speed", GetType(Semaphore2Signal)), Semaphore2Signal)
    End Sub

    'do serializajcji
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ISerializable.GetObjectData
        SaveTo(info)
        info.AddValue("Light", m_Light, GetType(Semaphore2Light))
        info.AddValue("Speed", m_Speed, GetType(Semaphore2Signal))

        info.AddValue("Wersja2", 1)
    End Sub
#End Region

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    INSERT/ADD
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
        ' A link needs both a lamp and a signal, which AddNew cannot supply; create links with
        ' New Semaphore2Matrix(l, s).
        Throw New NotSupportedException("OnAddingNew")
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SERIALIZE XML
    '/////////////////////////////////////////////////////////////////////////////////////////////////

#Region "SERIALIZE_XML"

    ''' <summary>
    ''' Serializuje liste powiązań do XMLa
    ''' </summary>
    ''' <param name="x"></param>
    ''' <remarks></remarks>
    Public Sub WriteToXML(ByVal x As XmlWriter)
        x.WriteStartElement("ListOfLights")
        x.WriteAttributeString("Version2", XmlConvert.ToString(1))

        For Each sma As Semaphore2Matrix In Me
            sma.WriteToXml(x)
        Next

        x.WriteEndElement() '"ListOfLights"
    End Sub

    ''' <summary>
    ''' Deserializuje z XMLa liste powiązań
    ''' </summary>
    ''' <param name="cfg"></param>
    ''' <param name="x"></param>
    ''' <remarks></remarks>
    Public Sub ReadFromXML(ByVal x As XmlReader, ByVal cfg As Semaphore2Cfg, ByVal signal As Semaphore2Signal)
        'sprawdz czy to element "ListOfLights" 
        If x.MoveToContent <> XmlNodeType.Element OrElse x.Name <> "ListOfLights" Then Throw New ApplicationException("Expected <ListOfLights> element!")

        If Not x.IsEmptyElement Then
            x.ReadStartElement()
            Do While (x.NodeType <> XmlNodeType.EndElement)
                If x.NodeType = XmlNodeType.Element Then
                    Select Case x.Name
                        Case "LightNode"
                            ' The returned link is not needed, because its constructor already
                            ' put it in the signal's and the lamp's lists.
                            Semaphore2Matrix.ReadFromXML(x, cfg, signal)
                    End Select
                End If
                x.Skip()
            Loop
        End If
    End Sub

#End Region

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    REMOVE
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    Protected Overrides Sub RemoveItem(ByVal index As Integer)

        ' Removal is mirrored: a link dropped from a lamp's list is also dropped from its
        ' signal's list, and the reverse. The base removal runs first, so when the other list
        ' calls back here its IndexOf check finds nothing and the recursion stops.
        Dim m As Semaphore2Matrix = Item(index)

        'sprawdz czy nie ma juz w liscie (smierdzi tym, jak bym sam usuwal z listy)
        If MyBase.IndexOf(m) >= 0 Then MyBase.RemoveItem(index)

        're - działa macierznie więc np jak usunie -> Semaphore2Light_List to usunie takzę z tej matrix
        If Light IsNot Nothing AndAlso m.Signal.Lights.IndexOf(m) >= 0 Then
            ' Remove goes through the signal list's RemoveItem, which checks the lamp's list
            ' again and finds the link already gone.
            m.Signal.Lights.Remove(m)
        End If

        're - działa macierznie więc np jak usunie -> Semaphore2Signal_List to usunie takzę z tej matrix
        If Speed IsNot Nothing AndAlso m.Light.Speeds.IndexOf(m) >= 0 Then
            m.Light.Speeds.Remove(m)
        End If

        SetDirty()
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    INSERT
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Semaphore2Matrix)
        If Speed IsNot Nothing AndAlso item.Signal IsNot Speed Then Throw New ApplicationException("Item is for other Speed then my!")
        If Light IsNot Nothing AndAlso item.Light IsNot Light Then Throw New ApplicationException("Item is for other Light then my!")
        ' A second insert of the same link is ignored.
        If MyBase.IndexOf(item) >= 0 Then Exit Sub
        MyBase.InsertItem(index, item)
        SetDirty()
    End Sub


    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SET/CLEAR
    '/////////////////////////////////////////////////////////////////////////////////////////////////


    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Semaphore2Matrix)
        ' Only insert and remove are allowed, so every removal passes through the mirroring in
        ' RemoveItem.
        Throw New NotSupportedException("SetItem")
    End Sub

    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")

    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    ENGINE
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Zwraca Enigne dla tej listy - wartość zależy od tego czy to lista dla lampki czy dla prędkości
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Engine() As DccEngine
        ' Follows whichever owner is set.
        If m_Light IsNot Nothing Then
            Return m_Light.Engine
        ElseIf m_Speed IsNot Nothing Then
            Return m_Speed.Engine
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Jeżeli Semafor pracuje to ustawia go na dirty 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetDirty()
        If Engine() Is Nothing Then Exit Sub
        Engine().Dirty = True
    End Sub

End Class
