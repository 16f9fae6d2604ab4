' Binds one block to one automatic run and holds that block's per-end settings for the run: entry
' and exit flags, reversing, non-stop passing and the chance of trying it, waiting time limits,
' menu display, exit reservation and exclusivity. The AutoPrzejazd and Blok setters keep both
' sides' lists in step. They add this object to the run's m_Bloki and the block's m_AutoRun_Blocks
' and remove it from the old ones. The run must be set before the block, and every setter that
' changes a value calls UstawDirty, which flags the engine as dirty and raises an ItemChanged
' notice on the run's list. State is saved through ISerializable with a version number so older
' streams still load.
Imports System.Text
Imports CydaRio

<Serializable()> Public Class AutoRun_Block
    Implements Runtime.Serialization.ISerializable

    ''' <summary>
    ''' The parameterless constructor leaves both links empty and every flag False; unlike the other
    ''' constructor it neither opens entry and exit nor sets the probability to 100.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Both ends start open for entry and exit, with a 100 percent chance of trying not to stop.
    ''' AutoPrzejazd is assigned before Blok because the Blok setter throws while no run is set, and
    ''' each assignment registers this object in the matching list.
    ''' </summary>
    Public Sub New(ByVal AutoPrzejazd As AutoRun, ByVal Blok As Block)
        m_BlokWjazdowy(0) = True
        m_BlokWjazdowy(1) = True
        m_BlokWyjazdowy(0) = True
        m_BlokWyjazdowy(1) = True
        mProbujBezZatrzymania_PrawdProc(0) = 100
        mProbujBezZatrzymania_PrawdProc(1) = 100
        Me.AutoPrzejazd = AutoPrzejazd
        Me.Blok = Blok
    End Sub

#Region " Properties "

    Private m_AutoPrzejazd As AutoRun
    ''' <summary>
    ''' Checks that the new run has an engine, detaches from the current block and the old run, then
    ''' joins the new run's list. The block is not re-attached, so after a change Blok is Nothing
    ''' and must be set again. Clearing the block goes through the Blok setter, so the change throws
    ''' while the old run is running.
    ''' </summary>
    Public Shadows Property AutoPrzejazd() As AutoRun
        Get
            Return m_AutoPrzejazd
        End Get

        Set(ByVal Value As AutoRun)
            'Sprawdzenie poprawności
            If Value IsNot Nothing Then
                If Value.Engine Is Nothing Then
                    Throw New NotSupportedException(My.Resources.AutoPrzejazdyBloki_NoEngine)
                End If
            End If

            'Usunięcie
            If Blok IsNot Nothing Then
                Blok = Nothing
            End If
            If m_AutoPrzejazd IsNot Nothing Then
                m_AutoPrzejazd.m_Bloki.Remove(Me)
            End If

            'Ustawienie
            m_AutoPrzejazd = Value

            'Dodanie
            If m_AutoPrzejazd IsNot Nothing Then
                ' Added before UstawDirty so IndexOf finds this object and the ItemChanged notice
                ' carries a real position; with a Nothing value UstawDirty does nothing.
                m_AutoPrzejazd.m_Bloki.Add(Me)
            End If

            UstawDirty()
        End Set
    End Property

    Private m_Blok As Block
    ''' <summary>
    ''' The block may be changed only while a run exists and is not running, and a new block must be
    ''' on the same engine instance as the run; Nothing is allowed and simply detaches. The block's
    ''' own m_AutoRun_Blocks list is kept in step, so it knows which run entries refer to it.
    ''' </summary>
    Public Shadows Property Blok() As Block
        Get
            Return m_Blok
        End Get

        Set(ByVal Value As Block)
            'Sprawdzenie poprawności
            If m_AutoPrzejazd Is Nothing Then
                Throw New NotSupportedException(My.Resources.AutoPrzejazdyBloki_NoEngine)
            End If
            If m_AutoPrzejazd.isRunning Then
                Throw New ApplicationException(My.Resources.AutoPrzejazdyBloki_Running)
            End If
            If Value IsNot Nothing Then
                If Value.Engine Is Nothing Then
                    Throw New NotSupportedException(My.Resources.AutoPrzejazdyBloki_BlokNotOnPanel)
                End If
                If Value.Engine IsNot m_AutoPrzejazd.Engine Then
                    Throw New NotSupportedException(My.Resources.AutoPrzejazdyBloki_WrongEngine)
                End If
            End If

            'Usunięcie
            If m_Blok IsNot Nothing Then
                m_Blok.m_AutoRun_Blocks.Remove(Me)
            End If

            'Ustawienie
            m_Blok = Value

            'Dodanie
            If m_Blok IsNot Nothing Then
                m_Blok.m_AutoRun_Blocks.Add(Me)
            End If

            UstawDirty()
        End Set
    End Property

    ''' <summary>
    ''' Each per-end array is declared with upper bound 1, so it holds two entries indexed by a
    ''' Block.BlockEnds value; the setters skip UstawDirty when the value is unchanged.
    ''' </summary>
    Private m_BlokWjazdowy(1) As Boolean
    ''' <summary>
    ''' Default property, so indexing an instance by an end reads or writes the entry flag for that
    ''' end.
    ''' </summary>
    Default Public Property BlokWjazdowy(ByVal kierunekjechania As Block.BlockEnds) As Boolean
        Get
            Return m_BlokWjazdowy(kierunekjechania)
        End Get
        Set(ByVal Value As Boolean)
            If m_BlokWjazdowy(kierunekjechania) <> Value Then
                m_BlokWjazdowy(kierunekjechania) = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private m_BlokWyjazdowy(1) As Boolean
    Public Property BlokWyjazdowy(ByVal kierunekjechania As Block.BlockEnds) As Boolean
        Get
            Return m_BlokWyjazdowy(kierunekjechania)
        End Get
        Set(ByVal Value As Boolean)
            If m_BlokWyjazdowy(kierunekjechania) <> Value Then
                m_BlokWyjazdowy(kierunekjechania) = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private mMoznaZmieniacKierunek(1) As Boolean
    Public Property MoznaZmieniacKierunek(ByVal kierunekJechania As Block.BlockEnds) As Boolean
        Get
            Return mMoznaZmieniacKierunek(kierunekJechania)
        End Get
        Set(ByVal Value As Boolean)
            If mMoznaZmieniacKierunek(kierunekJechania) <> Value Then
                mMoznaZmieniacKierunek(kierunekJechania) = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private mNieZatrzymujSie(1) As Boolean
    Public Property NieZatrzymujSie(ByVal kierunekJechania As Block.BlockEnds) As Boolean
        Get
            Return mNieZatrzymujSie(kierunekJechania)
        End Get
        Set(ByVal Value As Boolean)
            If mNieZatrzymujSie(kierunekJechania) <> Value Then
                mNieZatrzymujSie(kierunekJechania) = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private mProbujBezZatrzymania(1) As Boolean
    Public Property ProbujBezZatrzymania(ByVal kierunekJechania As Block.BlockEnds) As Boolean
        Get
            Return mProbujBezZatrzymania(kierunekJechania)
        End Get
        Set(ByVal Value As Boolean)
            If mProbujBezZatrzymania(kierunekJechania) <> Value Then
                mProbujBezZatrzymania(kierunekJechania) = Value
                UstawDirty()
            End If
        End Set
    End Property
    Private mProbujBezZatrzymania_PrawdProc(1) As Integer
    Public Property ProbujBezZatrzymania_PrawdProc(ByVal kierunekJechania As Block.BlockEnds) As Integer
        Get
            Return mProbujBezZatrzymania_PrawdProc(kierunekJechania)
        End Get
        Set(ByVal Value As Integer)
            ' The range 0 to 100 inclusive is checked before the equality test, so an out-of-range
            ' value throws even when nothing would change.
            If Value < 0 Or Value > 100 Then Throw New ArgumentException("Value must be in range 0 to 100!")

            If mProbujBezZatrzymania_PrawdProc(kierunekJechania) <> Value Then
                mProbujBezZatrzymania_PrawdProc(kierunekJechania) = Value
                UstawDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Run-time status of the non-stop draw for each end; it is neither serialized nor cloned, so a
    ''' loaded or cloned object starts at ZrobLosowanie, the enum's first value.
    ''' </summary>
    Friend ProbujBezZatrzymania_Status(1) As ProbujBezZatrzymania_Statusy
    Public Enum ProbujBezZatrzymania_Statusy
        ZrobLosowanie
        Wylosowano_Probuj
        Wylosowano_NieProbuj
    End Enum

    ''' <summary>
    ''' The minimum and maximum waiting times are stored as given, with no range check and no check
    ''' of one against the other.
    ''' </summary>
    Private mCzasCzekania_Min(1) As Integer
    Public Property CzasCzekania_Min(ByVal kierunekJechania As Block.BlockEnds) As Integer
        Get
            Return mCzasCzekania_Min(kierunekJechania)
        End Get
        Set(ByVal Value As Integer)
            If mCzasCzekania_Min(kierunekJechania) <> Value Then
                mCzasCzekania_Min(kierunekJechania) = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private mCzasCzekania_Max(1) As Integer
    Public Property CzasCzekania_Max(ByVal kierunekJechania As Block.BlockEnds) As Integer
        Get
            Return mCzasCzekania_Max(kierunekJechania)
        End Get
        Set(ByVal Value As Integer)
            If mCzasCzekania_Max(kierunekJechania) <> Value Then
                mCzasCzekania_Max(kierunekJechania) = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private mPokazWMenu(1) As Boolean
    Public Property PokazWMenu(ByVal koniecBloku As Block.BlockEnds) As Boolean
        Get
            Return mPokazWMenu(koniecBloku)
        End Get
        Set(ByVal Value As Boolean)
            If mPokazWMenu(koniecBloku) <> Value Then
                mPokazWMenu(koniecBloku) = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private mWymaganaRezerwacjaWyjazdu(1) As Boolean
    Public Property WymaganaRezerwacjaWyjazdu(ByVal kierunekJechania As Block.BlockEnds) As Boolean
        Get
            Return mWymaganaRezerwacjaWyjazdu(kierunekJechania)
        End Get
        Set(ByVal Value As Boolean)
            If mWymaganaRezerwacjaWyjazdu(kierunekJechania) <> Value Then
                mWymaganaRezerwacjaWyjazdu(kierunekJechania) = Value
                UstawDirty()
            End If
        End Set
    End Property

    Private m_ExclusiveToAutoRun As Boolean
    Public Property ExclusiveToAutoRun() As Boolean
        Get
            Return m_ExclusiveToAutoRun
        End Get
        Set(ByVal Value As Boolean)
            If ExclusiveToAutoRun <> Value Then
                m_ExclusiveToAutoRun = Value
                UstawDirty()
            End If
        End Set
    End Property

#End Region

#Region " Serialize "
    ''' <summary>
    ''' Deserializing writes the fields directly, so the object is not added to the run's or the
    ''' block's lists and nothing is marked dirty. Keys present in every version are read
    ''' unconditionally; later keys are read only when Wersja is high enough.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Dim iWersja As Int32 = info.GetInt32("Wersja")
        m_AutoPrzejazd = CType(info.GetValue("AutoPrzejazd", GetType(AutoRun)), AutoRun)
        m_Blok = CType(info.GetValue("Blok", GetType(Block)), Block)
        m_BlokWjazdowy(0) = info.GetBoolean("BlokWjazdowy0")
        m_BlokWjazdowy(1) = info.GetBoolean("BlokWjazdowy1")
        m_BlokWyjazdowy(0) = info.GetBoolean("BlokWyjazdowy0")
        m_BlokWyjazdowy(1) = info.GetBoolean("BlokWyjazdowy1")
        mMoznaZmieniacKierunek(0) = info.GetBoolean("MoznaZmieniacKierunek0")
        mMoznaZmieniacKierunek(1) = info.GetBoolean("MoznaZmieniacKierunek1")
        mNieZatrzymujSie(0) = info.GetBoolean("NieZatrzymujSie0")
        mNieZatrzymujSie(1) = info.GetBoolean("NieZatrzymujSie1")
        mCzasCzekania_Min(0) = info.GetInt32("CzasCzekania_Min0")
        mCzasCzekania_Min(1) = info.GetInt32("CzasCzekania_Min1")
        mCzasCzekania_Max(0) = info.GetInt32("CzasCzekania_Max0")
        mCzasCzekania_Max(1) = info.GetInt32("CzasCzekania_Max1")
        mPokazWMenu(0) = info.GetBoolean("PokazWMenu0")
        mPokazWMenu(1) = info.GetBoolean("PokazWMenu1")
        mWymaganaRezerwacjaWyjazdu(0) = info.GetBoolean("WymaganaRezerwacjaWyjazdu0")
        mWymaganaRezerwacjaWyjazdu(1) = info.GetBoolean("WymaganaRezerwacjaWyjazdu1")

        'ver 2
        If iWersja >= 2 Then
            mProbujBezZatrzymania(0) = info.GetBoolean("ProbujBezZatrzymania0")
            mProbujBezZatrzymania(1) = info.GetBoolean("ProbujBezZatrzymania1")
        End If

        'ver 3
        If iWersja >= 3 Then
            mProbujBezZatrzymania_PrawdProc(0) = info.GetInt32("ProbujBezZatrzymania0_PrawdProc")
            mProbujBezZatrzymania_PrawdProc(1) = info.GetInt32("ProbujBezZatrzymania1_PrawdProc")
        Else
            ' Streams older than version 3 carry no probability, so both ends get 100, the same
            ' default the main constructor uses. For example, a version 2 stream loads
            ' ProbujBezZatrzymania but gets 100 percent and ExclusiveToAutoRun False.
            mProbujBezZatrzymania_PrawdProc(0) = 100
            mProbujBezZatrzymania_PrawdProc(1) = 100
        End If

        'ver4
        If iWersja >= 4 Then
            ' Streams older than version 4 leave exclusivity at False.
            m_ExclusiveToAutoRun = info.GetBoolean("ExclusiveToAutoRun")
        End If

    End Sub

    ''' <summary>
    ''' Always writes the full current key set and Wersja 4. A new field needs its key here, a
    ''' higher version number and a matching Wersja check in the constructor above.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("AutoPrzejazd", m_AutoPrzejazd, GetType(AutoRun))
        info.AddValue("Blok", m_Blok, GetType(Block))
        info.AddValue("BlokWjazdowy0", m_BlokWjazdowy(0))
        info.AddValue("BlokWjazdowy1", m_BlokWjazdowy(1))
        info.AddValue("BlokWyjazdowy0", m_BlokWyjazdowy(0))
        info.AddValue("BlokWyjazdowy1", m_BlokWyjazdowy(1))
        info.AddValue("MoznaZmieniacKierunek0", mMoznaZmieniacKierunek(0))
        info.AddValue("MoznaZmieniacKierunek1", mMoznaZmieniacKierunek(1))
        info.AddValue("NieZatrzymujSie0", mNieZatrzymujSie(0))
        info.AddValue("NieZatrzymujSie1", mNieZatrzymujSie(1))
        info.AddValue("CzasCzekania_Min0", mCzasCzekania_Min(0))
        info.AddValue("CzasCzekania_Min1", mCzasCzekania_Min(1))
        info.AddValue("CzasCzekania_Max0", mCzasCzekania_Max(0))
        info.AddValue("CzasCzekania_Max1", mCzasCzekania_Max(1))
        info.AddValue("PokazWMenu0", mPokazWMenu(0))
        info.AddValue("PokazWMenu1", mPokazWMenu(1))
        info.AddValue("WymaganaRezerwacjaWyjazdu0", mWymaganaRezerwacjaWyjazdu(0))
        info.AddValue("WymaganaRezerwacjaWyjazdu1", mWymaganaRezerwacjaWyjazdu(1))

        'ver 2
        info.AddValue("ProbujBezZatrzymania0", ProbujBezZatrzymania(Block.BlockEnds.RightTopEnd))
        ' This line, the one above and the two probability keys below are read through properties
        ' indexed by RightTopEnd and LeftBottomEnd. The loader stores keys 0 and 1 directly at
        ' array indices 0 and 1, so each value returns to its own end only when RightTopEnd is
        ' index 0 and LeftBottomEnd is index 1.
        info.AddValue("ProbujBezZatrzymania1", ProbujBezZatrzymania(Block.BlockEnds.LeftBottomEnd))

        'ver 3
        info.AddValue("ProbujBezZatrzymania0_PrawdProc", ProbujBezZatrzymania_PrawdProc(Block.BlockEnds.RightTopEnd))
        info.AddValue("ProbujBezZatrzymania1_PrawdProc", ProbujBezZatrzymania_PrawdProc(Block.BlockEnds.LeftBottomEnd))

        'ver 4
        info.AddValue("ExclusiveToAutoRun", m_ExclusiveToAutoRun)

        info.AddValue("Wersja", 4) 'numer wersji
    End Sub
#End Region

#Region " Overrides "
    ''' <summary>
    ''' Copies this entry into run a for the same block. The constructor registers the copy in a's
    ''' list and the block's list, so a must share the block's engine and must not be running. The
    ''' settings are then copied straight into the fields, which bypasses the setters and their
    ''' per-field dirty notices. ProbujBezZatrzymania_Status is not copied.
    ''' </summary>
    Public Function Clone(ByVal a As AutoRun) As AutoRun_Block
        Clone = New AutoRun_Block(a, Blok)

        Clone.BlokWyjazdowy(Block.BlockEnds.RightTopEnd) = BlokWyjazdowy(Block.BlockEnds.RightTopEnd)

        Clone.m_BlokWjazdowy(0) = m_BlokWjazdowy(0)
        Clone.m_BlokWjazdowy(1) = m_BlokWjazdowy(1)

        Clone.m_BlokWyjazdowy(0) = m_BlokWyjazdowy(0)
        Clone.m_BlokWyjazdowy(1) = m_BlokWyjazdowy(1)

        Clone.mMoznaZmieniacKierunek(0) = mMoznaZmieniacKierunek(0)
        Clone.mMoznaZmieniacKierunek(1) = mMoznaZmieniacKierunek(1)

        Clone.mNieZatrzymujSie(0) = mNieZatrzymujSie(0)
        Clone.mNieZatrzymujSie(1) = mNieZatrzymujSie(1)

        Clone.mCzasCzekania_Min(0) = mCzasCzekania_Min(0)
        Clone.mCzasCzekania_Min(1) = mCzasCzekania_Min(1)

        Clone.mCzasCzekania_Max(0) = mCzasCzekania_Max(0)
        Clone.mCzasCzekania_Max(1) = mCzasCzekania_Max(1)

        Clone.mPokazWMenu(0) = mPokazWMenu(0)
        Clone.mPokazWMenu(1) = mPokazWMenu(1)

        Clone.mWymaganaRezerwacjaWyjazdu(0) = mWymaganaRezerwacjaWyjazdu(0)
        Clone.mWymaganaRezerwacjaWyjazdu(1) = mWymaganaRezerwacjaWyjazdu(1)

        Clone.mProbujBezZatrzymania(0) = mProbujBezZatrzymania(0)
        Clone.mProbujBezZatrzymania(1) = mProbujBezZatrzymania(1)
        Clone.mProbujBezZatrzymania_PrawdProc(0) = mProbujBezZatrzymania_PrawdProc(0)
        Clone.mProbujBezZatrzymania_PrawdProc(1) = mProbujBezZatrzymania_PrawdProc(1)

        Clone.m_ExclusiveToAutoRun = m_ExclusiveToAutoRun
    End Function
    ''' <summary>
    ''' Builds a compact symbol line around the block name. Before the name come the LeftBottomEnd
    ''' reservation letter, exit '&lt;' and no-stop '=', then a dash, the RightTopEnd reverse letter
    ''' and entry '&gt;'. After the name comes the mirror set, and an asterisk marks
    ''' ExclusiveToAutoRun. For a block named B1 with the main constructor's defaults this gives
    ''' '&lt;-&gt; B1 &lt;-&gt;'. With no block the base ToString is returned.
    ''' </summary>
    Public Overrides Function tostring() As String
        If Blok Is Nothing Then
            Return MyBase.ToString
        Else
            Dim sb As New StringBuilder
            If WymaganaRezerwacjaWyjazdu(Block.BlockEnds.LeftBottomEnd) Then sb.Append(My.Resources.AutoPrzejazdyBloki_Letter_Reservation)
            If BlokWyjazdowy(Block.BlockEnds.LeftBottomEnd) Then sb.Append("<")
            If NieZatrzymujSie(Block.BlockEnds.LeftBottomEnd) Then sb.Append("=")
            sb.Append("-")
            If MoznaZmieniacKierunek(Block.BlockEnds.RightTopEnd) Then sb.Append(My.Resources.AutoPrzejazdyBloki_Letter_Reverse)
            If BlokWjazdowy(Block.BlockEnds.RightTopEnd) Then sb.Append(">")
            sb.Append(" ")
            sb.Append(Blok.Name)
            If Me.ExclusiveToAutoRun Then sb.Append("*")
            sb.Append(" ")
            If BlokWjazdowy(Block.BlockEnds.LeftBottomEnd) Then sb.Append("<")
            If MoznaZmieniacKierunek(Block.BlockEnds.LeftBottomEnd) Then sb.Append(My.Resources.AutoPrzejazdyBloki_Letter_Reverse)
            sb.Append("-")
            If NieZatrzymujSie(Block.BlockEnds.RightTopEnd) Then sb.Append("=")
            If BlokWyjazdowy(Block.BlockEnds.RightTopEnd) Then sb.Append(">")
            If WymaganaRezerwacjaWyjazdu(Block.BlockEnds.RightTopEnd) Then sb.Append(My.Resources.AutoPrzejazdyBloki_Letter_Reservation)
            Return sb.ToString
        End If
    End Function
#End Region

#Region " Friend "

    ''' <summary>
    ''' Finds this object's position in the run's m_Bloki and reports it as an ItemChanged notice;
    ''' IndexOf returns -1 if the object is not in that list. Without a run or an engine nothing
    ''' happens.
    ''' </summary>
    Public Sub UstawDirty()
        If m_AutoPrzejazd IsNot Nothing Then
            If m_AutoPrzejazd.Engine IsNot Nothing Then
                UstawDirty(New System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.ItemChanged, m_AutoPrzejazd.m_Bloki.IndexOf(Me)))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Marks the engine dirty and, when e is given, passes it to the run's list through
    ''' OnListChanged; passing Nothing only marks the engine dirty.
    ''' </summary>
    Public Sub UstawDirty(ByVal e As System.ComponentModel.ListChangedEventArgs)
        If m_AutoPrzejazd IsNot Nothing Then
            If m_AutoPrzejazd.Engine IsNot Nothing Then
                m_AutoPrzejazd.Engine.Dirty = True
                If e IsNot Nothing Then m_AutoPrzejazd.m_Bloki.OnListChanged(Me, e)
            End If
        End If
    End Sub

#End Region

End Class
