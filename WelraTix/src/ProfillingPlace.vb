' Describes a profiling place with two sides, numbered 0 and 1. Each side holds a system, a
' feedback sensor on that system, a distance and a stop delay. Assigning a DccEngine through
' Engine adds the place to the engine's mMiejscaProfilowania list, gives it a unique default name
' if it has none and points both sides at the engine's first system. The setters reject invalid
' input and call UstawDirty, which only flags the engine as dirty.
Imports System.Text
<Serializable()> Public Class ProfillingPlace
    Implements Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Both sides start with a distance of 20 and a stop delay of 20; the name stays Nothing until
    ''' it is set or an engine is assigned.
    ''' </summary>
    Public Sub New()
        mOdleglosc(0) = 20
        mOdleglosc(1) = 20
        mOpoznienieZatrzymania(0) = 20
        mOpoznienieZatrzymania(1) = 20
    End Sub

    ''' <summary>
    ''' The fields are restored directly, so the place is not re-added to the engine's list and no
    ''' validation runs; the version is read, but no field depends on it.
    ''' </summary>
    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        Dim iVer As Int32 = info.GetInt32("Wersja")
        mNazwa = info.GetString("Nazwa")
        mSystem(0) = CType(info.GetValue("System0", GetType(SystemBaza)), SystemBaza)
        mSystem(1) = CType(info.GetValue("System1", GetType(SystemBaza)), SystemBaza)
        mCzujka(0) = CType(info.GetValue("Czujka0", GetType(SystemElementBaza)), SystemElementBaza)
        mCzujka(1) = CType(info.GetValue("Czujka1", GetType(SystemElementBaza)), SystemElementBaza)
        mOdleglosc(0) = info.GetSingle("Odleglosc0")
        mOdleglosc(1) = info.GetSingle("Odleglosc1")
        mOpoznienieZatrzymania(0) = info.GetInt32("OpoznienieZatrzymania0")
        mOpoznienieZatrzymania(1) = info.GetInt32("OpoznienieZatrzymania1")
        mEngine = CType(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
    End Sub

#Region " Properties "

    Private mNazwa As String
    Public Property Nazwa() As String
        Get
            Return mNazwa
        End Get
        Set(ByVal Value As String)
            If mNazwa <> Value Then
                mNazwa = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private mSystem(1) As SystemBaza
    ''' <summary>
    ''' Default property, so place(nr) is the system of side nr, and nr must be 0 or 1. Changing the
    ''' system clears that side's sensor, because a sensor must belong to its side's system.
    ''' </summary>
    Default Public Property System(ByVal nr As Int32) As SystemBaza
        Get
            Return mSystem(nr)
        End Get
        Set(ByVal value As SystemBaza)
            If mSystem(nr) IsNot value Then
                mSystem(nr) = value
                mCzujka(nr) = Nothing
                UstawDirty()
            End If
        End Set
    End Property

    Private mCzujka(1) As SystemElementBaza
    ''' <summary>
    ''' Nothing is always accepted. Any other sensor needs the side's system to be set, must belong
    ''' to that same system instance and must use InformacjaZwrotna addressing, or an
    ''' ApplicationException is thrown.
    ''' </summary>
    Public Property Czujka(ByVal nr As Int32) As SystemElementBaza
        Get
            Return mCzujka(nr)
        End Get
        Set(ByVal Value As SystemElementBaza)
            If mCzujka(nr) IsNot Value Then
                If Value IsNot Nothing Then
                    If mSystem(nr) Is Nothing Then
                        Throw New ApplicationException(My.Resources.EngineProfPlace_SetGauge_NoEngine)
                    ElseIf Value.System IsNot mSystem(nr) Then
                        Throw New ApplicationException(My.Resources.EngineProfPlace_SetGauge_WrongEngine)
                    ElseIf Value.RodzajAdresowania <> SystemElementBaza.RodzajeAdresowania.InformacjaZwrotna Then
                        Throw New ApplicationException(My.Resources.EngineProfPlace_SetGauge_WrongGauge)
                    End If
                End If
                mCzujka(nr) = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private mOdleglosc(1) As Single
    Public Property Odleglosc(ByVal nr As Int32) As Single
        Get
            Return mOdleglosc(nr)
        End Get
        Set(ByVal Value As Single)
            ' The check runs only when the value differs, so setting the current value again never
            ' throws; any new value of 0 or less, such as 0, is rejected.
            If mOdleglosc(nr) <> Value Then
                If Value <= 0 Then
                    Throw New ApplicationException(My.Resources.EngineProfPlace_SetDistance_NoLessZero)
                End If
                mOdleglosc(nr) = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private mOpoznienieZatrzymania(1) As Int32
    Public Property OpoznienieZatrzymania(ByVal nr As Int32) As Int32
        Get
            Return mOpoznienieZatrzymania(nr)
        End Get
        Set(ByVal Value As Int32)
            ' Zero is allowed here, unlike for the distance; only negative delays are rejected.
            If mOpoznienieZatrzymania(nr) <> Value Then
                If Value < 0 Then
                    Throw New ApplicationException(My.Resources.EngineProfPlace_SetStopDelay_NoLessZero)
                End If
                mOpoznienieZatrzymania(nr) = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private mEngine As DccEngine
    Public Property Engine() As DccEngine
        Get
            Return mEngine
        End Get
        Set(ByVal Value As DccEngine)
            'Usunięcie
            If mEngine IsNot Nothing Then
                ' Leaving the old engine removes the place from that engine's list and marks it
                ' dirty before the field changes.
                mEngine.mMiejscaProfilowania.Remove(Me)
                UstawDirty()
            End If

            'Ustawienie
            mEngine = Value

            'Dodanie
            If mEngine IsNot Nothing Then
                'Nazwa
                If mNazwa Is Nothing Then
                    ' Tries the default name with suffix 1, then 2, and so on, and takes the first
                    ' that no place in the engine's list already has. With places named 'default
                    ' name 1' and 'default name 3' it picks 'default name 2'. The check runs
                    ' before this place is added, so it never compares the place with itself.
                    For nr As Integer = 1 To Integer.MaxValue
                        Dim sProposedName = My.Resources.EngineProfPlace_Name_Default & " " & nr
                        Dim bUnique = True
                        For Each p As ProfillingPlace In mEngine.mMiejscaProfilowania
                            If sProposedName = p.Nazwa Then
                                bUnique = False
                                Exit For
                            End If
                        Next
                        If bUnique Then
                            mNazwa = sProposedName
                            Exit For
                        End If
                    Next
                End If

                'Silnik
                mEngine.mMiejscaProfilowania.Add(Me)

                'System
                If mEngine.Systemy.Count > 0 Then
                    ' Both sides are set to the engine's first system on every assignment,
                    ' replacing any earlier choice. Going through the System setter clears a
                    ' side's sensor whenever its system actually changes.
                    Me.System(0) = CType(mEngine.Systemy(0), SystemBaza)
                    Me.System(1) = CType(mEngine.Systemy(0), SystemBaza)
                End If

                UstawDirty()
            End If
        End Set
    End Property

#End Region

#Region " Serialize "
    ''' <summary>
    ''' Demands serialization formatter permission from callers, then writes version 1 with every
    ''' field, including the engine reference.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("Nazwa", mNazwa)
        info.AddValue("System0", mSystem(0))
        info.AddValue("System1", mSystem(1))
        info.AddValue("Czujka0", mCzujka(0))
        info.AddValue("Czujka1", mCzujka(1))
        info.AddValue("Odleglosc0", mOdleglosc(0))
        info.AddValue("Odleglosc1", mOdleglosc(1))
        info.AddValue("OpoznienieZatrzymania0", mOpoznienieZatrzymania(0))
        info.AddValue("OpoznienieZatrzymania1", mOpoznienieZatrzymania(1))
        info.AddValue("Engine", mEngine)
        info.AddValue("Wersja", 1)
    End Sub
#End Region

#Region " Overrides "
    ''' <summary>
    ''' Returns Nothing while no name is set, which holds until a name is given or an engine is
    ''' assigned.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Nazwa
    End Function
#End Region

#Region " Friend "

    Public Sub UstawDirty()
        If mEngine IsNot Nothing Then
            mEngine.Dirty = True
        End If
    End Sub

#End Region

End Class
