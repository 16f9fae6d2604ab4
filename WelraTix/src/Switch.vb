' Models a track switch cell on a sheet: a plain turnout, a three-way turnout with two motors, or
' a crossing switch with one or two motors and an optional single slip. Each motor slot holds a
' Straight or NotStraight status in m_Status. Path search asks the Chodzenie_* methods which
' corners connect now or could connect. Routes_SetRoute and UI clicks turn a wanted path into
' target statuses, which Wykonaj_ZmienStany applies one slot at a time through chained
' EndOfJobCallback objects. ChangeSwitch drives the bound DCC items and arms one timer, and
' FeedbackFromDCCItem or PokazBlad finishes the change. These share ZmianaStanu_callback,
' ParamStanu and the two timer fields, so only one change can be pending, and the versioned
' serialization constructor, GetObjectData and SaveToXML must stay in step.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' Corner values are compared as integers modulo 8 throughout the class, so the geometry checks
''' treat the corners as positions on a ring of eight, where adding 4 gives the opposite corner.
''' </summary>
<Serializable()> _
Public Class Switch
    Inherits CellBase
    Implements ISpeedLimit

    ''' <summary>
    ''' Values are persisted as integers by GetObjectData and SaveToXML, so existing numbers must
    ''' not change. TreeWay and CrossSwitch_2Motors drive motor slot 1 on their own, and
    ''' Type_Is2Motors reports exactly these two types.
    ''' </summary>
    Public Enum Types
        Normal = 1
        TreeWay = 2

        CrossSwitch_2Motors = 10
        CrossSwitch_1Motor = 11
    End Enum

    ''' <summary>
    ''' Meaningful only for the crossing types, because the Type and Type2 setters keep it Normal
    ''' otherwise. With Normal, both diagonals A–D and C–B are usable in routing and drawing; a slip
    ''' value keeps only the one chosen by Type2_IsSlip_RogAD or Type2_IsSlip_RogCB.
    ''' </summary>
    Public Enum Types2
        Normal = 0
        SingleSlip_Right = 10
        SingleSlip_Left = 11
    End Enum

    ''' <summary>
    ''' Snapshot of one pending slot change, created in ChangeSwitch and kept in ParamStanu.
    ''' ZmianaStanu_OczekiwanyStan holds the target after OdwrocStan, so it is in the devices'
    ''' polarity, not the logical status. FeedbackFromDCCItem uses elem to accept an instance passed
    ''' back in par0 only when it belongs to this switch.
    ''' </summary>
    Private Class ParametryStanu
        Public Sub New(ByVal elem As Switch)
            Me.elem = elem
        End Sub

        Public ReadOnly elem As Switch

        Public ZmianaStanu_OczekiwanyStan As Integer
        Public ZmianaStanu_NrZwrotnicy As Integer
        Public ZmianaStanu_SynchStanu As Boolean
        Public ZmianaStanu_ServerCtx As IRemoteClient.ServerClientCtx
    End Class

    ''' <summary>
    ''' CrossSwitch_1Motor is excluded because it never drives slot 1; Routes_SetRoute always keeps
    ''' that slot Straight for it.
    ''' </summary>
    Public Function Type_Is2Motors() As Boolean
        Return (Type = Types.TreeWay) OrElse (Type = Types.CrossSwitch_2Motors)
    End Function

    ''' <summary>
    ''' For Normal and TreeWay, m_Rog1a is the corner every leg starts from. For crossings, A pairs
    ''' with B and C pairs with D as the straight legs. The three-corner constructor does not assign
    ''' m_Rog1d, and SaveToXML skips any corner equal to Corners.aaNon.
    ''' </summary>
    Private m_Rog1a As Corners
    Private m_Rog1b As Corners
    Private m_Rog1c As Corners
    Private m_Rog1d As Corners
    Private m_Type As Types
    ''' <summary>
    ''' When the type changes to a non-crossing type, m_Type2 is reset directly, bypassing the Type2
    ''' setter. That setter would refuse the current slip value once Type is no longer a crossing,
    ''' so going through it here would be impossible.
    ''' </summary>
    Public Property Type As Types
        Get
            Return m_Type
        End Get
        Set(ByVal value As Types)
            If (m_Type <> value) Then
                m_Type = value
                If (value <> Types.CrossSwitch_1Motor) And (value <> Types.CrossSwitch_2Motors) Then
                    m_Type2 = Types2.Normal
                End If
                SetDirty()
            End If
        End Set
    End Property

    Private m_Type2 As Types2
    ''' <summary>
    ''' Throws ArgumentException for any slip value unless Type is already a crossing. Callers that
    ''' set both properties must therefore assign Type first, as Clone does.
    ''' </summary>
    Public Property Type2() As Types2
        Get
            Return m_Type2
        End Get
        Set(value As Types2)
            If (value <> Types2.Normal) AndAlso (Type <> Types.CrossSwitch_1Motor) AndAlso (Type <> Types.CrossSwitch_2Motors) Then
                Throw New ArgumentException("Type2")
            End If

            If (value <> m_Type2) Then
                m_Type2 = value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Which slip value keeps the C–B diagonal depends on orientation: SingleSlip_Right does when C
    ''' is one step after A on the ring of eight, and SingleSlip_Left does otherwise. For example,
    ''' with A at 1 and C at 2, only SingleSlip_Right returns True here, while Type2_IsSlip_RogAD
    ''' returns True only for SingleSlip_Left. A slip switch therefore keeps exactly one diagonal.
    ''' Both methods return False for Types2.Normal, which callers test separately.
    ''' </summary>
    Public Function Type2_IsSlip_RogCB() As Boolean
        If (CInt(m_Rog1a) + 1) Mod 8 = CInt(m_Rog1c) Then
            Return Type2 = Types2.SingleSlip_Right
        Else
            Return Type2 = Types2.SingleSlip_Left
        End If
    End Function

    ''' <summary>
    ''' Mirror of Type2_IsSlip_RogCB for the A–D diagonal, with the two slip values swapped for the
    ''' same orientation test.
    ''' </summary>
    Public Function Type2_IsSlip_RogAD() As Boolean
        If (CInt(m_Rog1a) + 1) Mod 8 = CInt(m_Rog1c) Then
            Return Type2 = Types2.SingleSlip_Left
        Else
            Return Type2 = Types2.SingleSlip_Right
        End If
    End Function

    ''' <summary>
    ''' Kind of DCC hardware attached to a motor slot. RodzajeWiezi_Lista maps each kind to the bind
    ''' kinds it offers, and the integer values are persisted.
    ''' </summary>
    Public Enum RodzajeDCC
        Zwrotnica_Zwrotnica = 0
        Zwrotnica_DekAkc_BezFB = 10
        Zwrotnica_DekAkc_ZFB = 11
        Zwrotnica_DekAkc_BezFB_FB = 12
        Zwrotnica_DekAkc_JedenFB_Prosto = 20
        Zwrotnica_DekAkc_JedenFB_WBok = 21
    End Enum

    ''' <summary>
    ''' One entry per motor slot, so only indexes 0 and 1 are valid. Its default of 0 equals
    ''' Zwrotnica_Zwrotnica, so constructors that assign that value through the property change
    ''' nothing and mark nothing dirty.
    ''' </summary>
    Private _RodzajDCC(1) As RodzajeDCC
    <Browsable(False)> _
    Default Public Property RodzajDCC(ByVal i As Integer) As RodzajeDCC
        Get
            Return _RodzajDCC(i)
        End Get
        Set(ByVal value As RodzajeDCC)
            If (_RodzajDCC(i) <> value) Then
                _RodzajDCC(i) = value
                ' Feedback-capable kinds get SwitchingTime -1, which makes ChangeSwitch arm only
                ' the timeout timer and wait for a real report. Every other kind gets 0, which
                ' ChangeSwitch replaces with the bound system's switching time. A custom
                ' SwitchingTime for the slot is overwritten whenever its kind changes.
                If value = RodzajeDCC.Zwrotnica_DekAkc_BezFB_FB OrElse _
                   value = RodzajeDCC.Zwrotnica_DekAkc_ZFB OrElse _
                   value = RodzajeDCC.Zwrotnica_DekAkc_JedenFB_Prosto OrElse _
                   value = RodzajeDCC.Zwrotnica_DekAkc_JedenFB_WBok Then
                    m_SwitchingTime(i) = -1
                Else
                    m_SwitchingTime(i) = 0
                End If
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Milliseconds per slot, as read by ChangeSwitch. A value of 0 takes the bound system's
    ''' CzasPrzelaczenia. A non-negative value arms the switching timer, which completes the change
    ''' through autofeedback. A negative value waits for device feedback instead. For example, 250
    ''' completes the change 250 ms after the devices are driven.
    ''' </summary>
    Private m_SwitchingTime(1) As Long
    Public Property SwitchingTime(ByVal i As Integer) As Long
        Get
            Return m_SwitchingTime(i)
        End Get
        Set(ByVal Value As Long)
            If (Value <> m_SwitchingTime(i)) Then
                m_SwitchingTime(i) = Value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Milliseconds ChangeSwitch waits for feedback before reporting a timeout. It is used only
    ''' when SwitchingTime is negative, and 0 takes the bound system's CzasAwarii.
    ''' </summary>
    Private m_ErrorTime(1) As Long
    Public Property ErrorTime(ByVal i As Integer) As Long
        Get
            Return m_ErrorTime(i)
        End Get
        Set(ByVal Value As Long)
            If (Value <> m_ErrorTime(i)) Then
                m_ErrorTime(i) = Value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Per-slot polarity flag read by OdwrocStan. When it is set, Straight and NotStraight swap
    ''' between the logical status and what is sent to or read from the devices.
    ''' </summary>
    Private m_ViceVersa(1) As Boolean
    Public Property ViceVersa(ByVal nr As Integer) As Boolean
        Get
            Return m_ViceVersa(nr)
        End Get
        Set(ByVal Value As Boolean)
            If (m_ViceVersa(nr) <> Value) Then
                m_ViceVersa(nr) = Value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' When set, deserialization starts that slot in NotStraight instead of Straight. The
    ''' constructors do not read it.
    ''' </summary>
    Private m_NoStraightIsDefault(1) As Boolean
    Public Property NoStraightIsDefault(ByVal nr As Integer) As Boolean
        Get
            Return m_NoStraightIsDefault(nr)
        End Get
        Set(ByVal Value As Boolean)
            If (m_NoStraightIsDefault(nr) <> Value) Then
                m_NoStraightIsDefault(nr) = Value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indexed by motor slot and by Statuses value. Chodzenie_ZWejDoWieluWyjsc copies these values
    ''' into each offered exit's Preferencja, and the two wrapper properties below fix the second
    ''' index.
    ''' </summary>
    Private m_SearchWay_Weight(1, 1) As Integer
    Public Property SearchWeight_Straight(ByVal nr As Integer) As Integer
        Get
            Return SearchWeight(nr, Statuses.Straight)
        End Get
        Set(ByVal value As Integer)
            SearchWeight(nr, Statuses.Straight) = value
        End Set
    End Property

    Public Property SearchWeight_NotStraight(ByVal nr As Integer) As Integer
        Get
            Return SearchWeight(nr, Statuses.NotStraight)
        End Get
        Set(ByVal value As Integer)
            SearchWeight(nr, Statuses.NotStraight) = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts -1 to 1000 inclusive and throws ArgumentException with a localized message
    ''' otherwise. For example, -1 is stored and 1001 is rejected.
    ''' </summary>
    Public Property SearchWeight(ByVal nr As Integer, ByVal kierunek As Statuses) As Integer
        Get
            Return m_SearchWay_Weight(nr, kierunek)
        End Get
        Set(ByVal value As Integer)
            If (value < -1) Then

                Throw New ArgumentException(My.Resources.PlanszaZwrotnica_SetSearchPref)
            End If
            If (value > 1000) Then

                Throw New ArgumentException(My.Resources.PlanszaZwrotnica_SetSearchPref_TooBig)
            End If
            If (m_SearchWay_Weight(nr, kierunek) <> value) Then
                m_SearchWay_Weight(nr, kierunek) = value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Speed cap per slot and Statuses value. GetSpeedLimit consults it only when the matching
    ''' MaxSpeed_IsPresent flag is set, and negative values throw.
    ''' </summary>
    Private m_MaxSpeed(1, 1) As Integer
    Public Property MaxSpeed(ByVal nr As Integer, ByVal kierunek As Statuses) As Integer
        Get
            Return m_MaxSpeed(nr, kierunek)
        End Get
        Set(ByVal value As Integer)
            If (value < 0) Then
                Throw New ArgumentException("Speed can't be less than 0")
            End If
            If (m_MaxSpeed(nr, kierunek) <> value) Then
                m_MaxSpeed(nr, kierunek) = value
                SetDirty()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Kept as Integer so it serializes as one. CInt(True) is -1 in Visual Basic, so a set flag is
    ''' stored as -1, and the getter treats any nonzero value as True.
    ''' </summary>
    Private m_MaxSpeed_IsPresent(1, 1) As Integer
    Public Property MaxSpeed_IsPresent(ByVal nr As Integer, ByVal kierunek As Statuses) As Boolean
        Get
            Return m_MaxSpeed_IsPresent(nr, kierunek) <> 0
        End Get
        Set(ByVal value As Boolean)
            If (m_MaxSpeed_IsPresent(nr, kierunek) <> CInt(value)) Then
                m_MaxSpeed_IsPresent(nr, kierunek) = CInt(value)
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The values 0 and 1 double as the second index of the weight and speed arrays and are sent to
    ''' Dekoder binds as integers, so they must stay 0 and 1.
    ''' </summary>
    Public Enum Statuses
        Straight = 0
        NotStraight = 1
    End Enum

    ''' <summary>
    ''' Logical state of each motor slot as shown on the panel. It is written by the constructors,
    ''' deserialization, ChangeSwitch (for a switch without binds or for a remote echo) and
    ''' FeedbackFromDCCItem, and it is not serialized.
    ''' </summary>
    Private m_Status(1) As Statuses
    Public ReadOnly Property Status(ByVal Nr As Integer) As Statuses
        Get
            Return m_Status(Nr)
        End Get
    End Property

    Public Function Status_IsStraight(ByVal Nr As Integer) As Boolean
        Return Status(Nr) = Statuses.Straight
    End Function

    ''' <summary>
    ''' Builds a Normal switch with one motor slot: A to B is the Straight leg and A to C the
    ''' NotStraight leg. The corner check throws NotSupportedException whenever RogA's value is even
    ''' or RogB is not (RogA + 4) mod 8; for example, RogA 1 needs RogB 5. Defaults are search
    ''' weight 1 for straight and 2 for diverging, diverging speed 40 with no speed flags set, and a
    ''' fresh event list.
    ''' </summary>
    Public Sub New(ByVal RogA As Corners, ByVal RogB As Corners, ByVal RogC As Corners)
        If (((CInt(RogA) Mod 2) <> 1) OrElse _
            (((CInt(RogA) + 4) Mod 8) <> CInt(RogB)) OrElse _
            (((CInt(RogA) + 2) Mod 8) = CInt(RogC) AndAlso _
             ((CInt(RogC) + 2) Mod 8) = CInt(RogA))) AndAlso _
           (((CInt(RogA) Mod 2) <> 1) OrElse _
            (((CInt(RogA) + 4) Mod 8) <> CInt(RogB)) OrElse _
            (((CInt(RogA) + 3) Mod 8) = CInt(RogC) AndAlso _
             ((CInt(RogC) + 5) Mod 8) = CInt(RogA))) Then

            Throw New NotSupportedException("Internal Error: Invalid corners of switch")
        End If

        m_Rog1a = RogA
        m_Rog1b = RogB
        m_Rog1c = RogC
        m_Status(0) = Statuses.Straight
        m_Type = Types.Normal
        RodzajDCC(0) = RodzajeDCC.Zwrotnica_Zwrotnica
        m_SearchWay_Weight(0, 0) = 1
        m_SearchWay_Weight(0, 1) = 2
        m_MaxSpeed(0, 0) = 0
        m_MaxSpeed(1, 0) = 0
        m_MaxSpeed(0, 1) = 40
        m_MaxSpeed(1, 1) = 40
        Event_Stworz()
    End Sub

    ''' <summary>
    ''' Builds a crossing switch. RogA must be Corner1_Top or Corner3_Right, RogB must be (RogA + 4)
    ''' mod 8, RogC one step either side of RogA, and RogD opposite RogC. The arithmetic for a RogA
    ''' value of 3 allows RogB 7 with RogC 4 and RogD 0, or with RogC 2 and RogD 6. Type must be a
    ''' crossing type, and type2 is stored without the Type2 setter's check. Both slots start
    ''' Straight, and the straight speeds of 100 stay inactive until their IsPresent flags are set.
    ''' </summary>
    Public Sub New(ByVal RogA As Corners, ByVal RogB As Corners, ByVal RogC As Corners, ByVal RogD As Corners, ByVal Type As Types, ByVal type2 As Types2)
        Select Case RogA
            Case Corners.Corner1_Top, Corners.Corner3_Right

                If (((CInt(RogA) + 4) Mod 8) <> CInt(RogB)) Then

                    Throw New NotSupportedException("Internal Error: Invalid corners of switch")
                End If
                If ((((CInt(RogA) + 1) Mod 8) <> CInt(RogC)) AndAlso _
                    (((CInt(RogC) + 1) Mod 8) <> CInt(RogA))) Then

                    Throw New NotSupportedException("Internal Error: Invalid corners of switch")
                End If
                If (((CInt(RogC) + 4) Mod 8) <> CInt(RogD)) Then

                    Throw New NotSupportedException("Internal Error: Invalid corners of switch")
                End If

                If (Type <> Types.CrossSwitch_1Motor) AndAlso (Type <> Types.CrossSwitch_2Motors) Then
                    Throw New ArgumentException("Type")
                End If

                m_Rog1a = RogA
                m_Rog1b = RogB
                m_Rog1c = RogC
                m_Rog1d = RogD
                m_Status(0) = Statuses.Straight
                m_Status(1) = Statuses.Straight
                m_Type = Type
                m_Type2 = type2
                RodzajDCC(0) = RodzajeDCC.Zwrotnica_Zwrotnica
                RodzajDCC(1) = RodzajeDCC.Zwrotnica_Zwrotnica
                m_SearchWay_Weight(0, 0) = 1
                m_SearchWay_Weight(0, 1) = 2
                m_SearchWay_Weight(1, 0) = 1
                m_SearchWay_Weight(1, 1) = 2
                m_MaxSpeed(0, 0) = 100
                m_MaxSpeed(1, 0) = 100
                m_MaxSpeed(0, 1) = 40
                m_MaxSpeed(1, 1) = 40
                Event_Stworz()
            Case Else

                Throw New NotSupportedException("Internal Error: Invalid corners of switch")
        End Select
    End Sub

    ''' <summary>
    ''' Builds a TreeWay switch with two motor slots. It accepts an odd RogA value and RogB = (RogA
    ''' + 4) mod 8, plus either RogC = RogA + 2 with RogD = RogB + 2, or RogC = RogA + 3 with RogD =
    ''' RogA + 5, all mod 8. For RogA 1, that means B 5 with C 3 and D 7, or with C 4 and D 6.
    ''' </summary>
    Public Sub New(ByVal RogA As Corners, ByVal RogB As Corners, ByVal RogC As Corners, ByVal RogD As Corners)
        If ((((CInt(RogA) Mod 2) <> 1) Or _
              (((CInt(RogA) + 4) Mod 8) <> CInt(RogB)) Or _
              (((CInt(RogA) + 2) Mod 8) <> CInt(RogC)) Or _
              (((CInt(RogB) + 2) Mod 8) <> CInt(RogD))) AndAlso _
             ((((CInt(RogA) Mod 2) <> 1) Or _
              (((CInt(RogA) + 4) Mod 8) <> CInt(RogB)) Or _
              (((CInt(RogA) + 3) Mod 8) <> CInt(RogC)) Or _
              (((CInt(RogA) + 5) Mod 8) <> CInt(RogD))))) Then

            Throw New NotSupportedException("Internal Error: Invalid corners of switch")
        End If

        m_Rog1a = RogA
        m_Rog1b = RogB
        m_Rog1c = RogC
        m_Rog1d = RogD
        m_Status(0) = Statuses.Straight
        m_Status(1) = Statuses.Straight
        m_Type = Types.TreeWay
        RodzajDCC(0) = RodzajeDCC.Zwrotnica_Zwrotnica
        RodzajDCC(1) = RodzajeDCC.Zwrotnica_Zwrotnica
        m_SearchWay_Weight(0, 0) = 1
        m_SearchWay_Weight(0, 1) = 2
        m_SearchWay_Weight(1, 0) = 1
        m_SearchWay_Weight(1, 1) = 2
        m_MaxSpeed(0, 0) = 0
        m_MaxSpeed(1, 0) = 0
        m_MaxSpeed(0, 1) = 40
        m_MaxSpeed(1, 1) = 40
        Event_Stworz()
    End Sub

    ''' <summary>
    ''' Empties EventList and reattaches Event_AfterChange to that list and to the engine now
    ''' returned by Engine().
    ''' </summary>
    Protected Friend Overrides Sub AfterEngineLoad()
        EventList.Clear()
        Event_AfterChange.OwnerList = EventList
        Event_AfterChange.Engine = Engine()
    End Sub

    ''' <summary>
    ''' Reads the keys written by GetObjectData. Wersja2 tells which keys exist, and each newer
    ''' block falls back to constructor-style defaults when the data is older. Corners are taken as
    ''' stored, without the constructors' checks.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        Dim Wersja2 As Integer = info.GetInt32("Wersja2")
        m_Type = CType(info.GetInt32("Typ"), Types)
        m_Rog1a = CType(info.GetInt32("Rog1a"), Corners)
        m_Rog1b = CType(info.GetInt32("Rog1b"), Corners)
        m_Rog1c = CType(info.GetInt32("Rog1c"), Corners)
        m_Rog1d = CType(info.GetInt32("Rog1d"), Corners)
        ' Before version 3, a stored DCC kind of 100 is mapped to Zwrotnica_Zwrotnica; any other
        ' value is cast as it is.
        If (Wersja2 < 3) Then

            Dim t0 As Integer = info.GetInt32("RodzajDCC_0")
            If t0 = 100 Then
                t0 = RodzajeDCC.Zwrotnica_Zwrotnica
            End If
            _RodzajDCC(0) = CType(t0, RodzajeDCC)
            Dim t1 As Integer = info.GetInt32("RodzajDCC_1")
            If t1 = 100 Then
                t1 = RodzajeDCC.Zwrotnica_Zwrotnica
            End If
            _RodzajDCC(1) = CType(t1, RodzajeDCC)
        Else
            _RodzajDCC(0) = CType(info.GetInt32("RodzajDCC_0"), RodzajeDCC)
            _RodzajDCC(1) = CType(info.GetInt32("RodzajDCC_1"), RodzajeDCC)
        End If
        ' Before version 2 no times were stored, so switching times are derived from the DCC kind
        ' the way the RodzajDCC setter does, checking the two feedback kinds tested here. Error
        ' times become 0, which ChangeSwitch replaces with the system default.
        If (Wersja2 < 2) Then

            If (RodzajDCC(0) = RodzajeDCC.Zwrotnica_DekAkc_BezFB_FB) OrElse _
               (RodzajDCC(0) = RodzajeDCC.Zwrotnica_DekAkc_ZFB) Then
                m_SwitchingTime(0) = -1
            Else
                m_SwitchingTime(0) = 0
            End If
            If (RodzajDCC(1) = RodzajeDCC.Zwrotnica_DekAkc_BezFB_FB) OrElse _
                (RodzajDCC(1) = RodzajeDCC.Zwrotnica_DekAkc_ZFB) Then
                m_SwitchingTime(1) = -1
            Else
                m_SwitchingTime(1) = 0
            End If
            m_ErrorTime(0) = 0
            m_ErrorTime(1) = 0
        Else
            m_SwitchingTime(0) = info.GetInt32("czasPrzelaczenia_0")
            m_SwitchingTime(1) = info.GetInt32("czasPrzelaczenia_1")
            m_ErrorTime(0) = info.GetInt32("czasAwarii_0")
            m_ErrorTime(1) = info.GetInt32("czasAwarii_1")
        End If

        If (Wersja2 >= 4) Then
            m_ViceVersa(0) = info.GetBoolean("Odwrotnie_0")
            m_ViceVersa(1) = info.GetBoolean("Odwrotnie_1")
        End If

        If (Wersja2 >= 5) Then
            m_SearchWay_Weight(0, 0) = info.GetInt32("Szukanie_Preferencja00")
            m_SearchWay_Weight(0, 1) = info.GetInt32("Szukanie_Preferencja01")
            m_SearchWay_Weight(1, 0) = info.GetInt32("Szukanie_Preferencja10")
            m_SearchWay_Weight(1, 1) = info.GetInt32("Szukanie_Preferencja11")
        Else
            m_SearchWay_Weight(0, 0) = 1
            m_SearchWay_Weight(0, 1) = 2
            m_SearchWay_Weight(1, 0) = 1
            m_SearchWay_Weight(1, 1) = 2
        End If

        ' Status is not serialized, so a loaded slot starts Straight unless its
        ' NoStraightIsDefault flag is set.
        If (Wersja2 >= 6) Then
            m_NoStraightIsDefault(0) = (info.GetInt32("DomyslnieWBok_0") <> 0)
            m_NoStraightIsDefault(1) = (info.GetInt32("DomyslnieWBok_1") <> 0)
            If (m_NoStraightIsDefault(0)) Then
                m_Status(0) = Statuses.NotStraight
            End If
            If (m_NoStraightIsDefault(1)) Then
                m_Status(1) = Statuses.NotStraight
            End If
        End If

        ' Older data gets the Normal/TreeWay speed defaults and no IsPresent flags, so
        ' GetSpeedLimit reports no limit for it.
        If (Wersja2 >= 7) Then
            m_MaxSpeed(0, 0) = info.GetInt32("MaxSpeed_00")
            m_MaxSpeed(0, 1) = info.GetInt32("MaxSpeed_01")
            m_MaxSpeed(1, 0) = info.GetInt32("MaxSpeed_10")
            m_MaxSpeed(1, 1) = info.GetInt32("MaxSpeed_11")
            m_MaxSpeed_IsPresent(0, 0) = info.GetInt32("MaxSpeed_IsPresent_00")
            m_MaxSpeed_IsPresent(0, 1) = info.GetInt32("MaxSpeed_IsPresent_01")
            m_MaxSpeed_IsPresent(1, 0) = info.GetInt32("MaxSpeed_IsPresent_10")
            m_MaxSpeed_IsPresent(1, 1) = info.GetInt32("MaxSpeed_IsPresent_11")
        Else
            m_MaxSpeed(0, 0) = 0
            m_MaxSpeed(1, 0) = 0
            m_MaxSpeed(0, 1) = 40
            m_MaxSpeed(1, 1) = 40
        End If

        ' Before version 8, Type2 keeps its default of 0, which is Types2.Normal.
        If (Wersja2 >= 8) Then
            m_Type2 = CType(info.GetInt32("Type2"), Types2)
        End If

        ' From version 9 the event lists are restored. A missing list is recreated, and a restored
        ' AfterChange list gets its display name reset from resources. Older data builds fresh
        ' lists through Event_Stworz.
        If (Wersja2 >= 9) Then
            EventList = DirectCast(info.GetValue("EventList", GetType(WFEventOwner_List)), WFEventOwner_List)
            If (EventList Is Nothing) Then

                EventList = New WFEventOwner_List(Me)
            End If


            Event_AfterChange = DirectCast(info.GetValue("Event_AfterChange", GetType(WFEvent_List)), WFEvent_List)
            If (Event_AfterChange Is Nothing) Then
                Event_AfterChange = New WFEvent_List(Engine(), EventList, My.Resources.PlanszaZwrotnica_Event_AfterChange_Name)
            Else
                Event_AfterChange.EventTypeName = My.Resources.PlanszaZwrotnica_Event_AfterChange_Name
            End If
        Else
            Event_Stworz()
        End If
    End Sub

    ''' <summary>
    ''' Written as Wersja2 by GetObjectData and as Version2 in XML. Raise it together with a new
    ''' read block in the serialization constructor whenever GetObjectData gains keys.
    ''' </summary>
    Private Const VERSION As Integer = 9


    ''' <summary>
    ''' Owner list for this switch's events. Event_Stworz replaces it, AfterEngineLoad empties it,
    ''' and OnBeforeDeleteFromPanel closes it and sets it to Nothing.
    ''' </summary>
    <Browsable(False)> _
    Public EventList As WFEventOwner_List


    ''' <summary>
    ''' OnStateChange runs these events after each change that ended without an exception.
    ''' </summary>
    <Browsable(False)> _
    Public Event_AfterChange As WFEvent_List

    ''' <summary>
    ''' Writes every persisted field under the keys the serialization constructor reads, always
    ''' tagged with the current VERSION. Motor statuses and pending-change state are not written.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("Typ", CInt(m_Type))
        info.AddValue("Rog1a", CInt(m_Rog1a))
        info.AddValue("Rog1b", CInt(m_Rog1b))
        info.AddValue("Rog1c", CInt(m_Rog1c))
        info.AddValue("Rog1d", CInt(m_Rog1d))
        info.AddValue("RodzajDCC_0", CInt(_RodzajDCC(0)))
        info.AddValue("RodzajDCC_1", CInt(_RodzajDCC(1)))
        info.AddValue("czasPrzelaczenia_0", m_SwitchingTime(0))
        info.AddValue("czasPrzelaczenia_1", m_SwitchingTime(1))
        info.AddValue("czasAwarii_0", m_ErrorTime(0))
        info.AddValue("czasAwarii_1", m_ErrorTime(1))
        info.AddValue("Odwrotnie_0", CBool(m_ViceVersa(0)))
        info.AddValue("Odwrotnie_1", CBool(m_ViceVersa(1)))
        info.AddValue("Szukanie_Preferencja00", CInt(m_SearchWay_Weight(0, 0)))
        info.AddValue("Szukanie_Preferencja01", CInt(m_SearchWay_Weight(0, 1)))
        info.AddValue("Szukanie_Preferencja10", CInt(m_SearchWay_Weight(1, 0)))
        info.AddValue("Szukanie_Preferencja11", CInt(m_SearchWay_Weight(1, 1)))
        info.AddValue("DomyslnieWBok_0", m_NoStraightIsDefault(0))
        info.AddValue("DomyslnieWBok_1", m_NoStraightIsDefault(1))
        info.AddValue("MaxSpeed_00", CInt(m_MaxSpeed(0, 0)))
        info.AddValue("MaxSpeed_01", CInt(m_MaxSpeed(0, 1)))
        info.AddValue("MaxSpeed_10", CInt(m_MaxSpeed(1, 0)))
        info.AddValue("MaxSpeed_11", CInt(m_MaxSpeed(1, 1)))
        info.AddValue("MaxSpeed_IsPresent_00", CInt(m_MaxSpeed_IsPresent(0, 0)))
        info.AddValue("MaxSpeed_IsPresent_01", CInt(m_MaxSpeed_IsPresent(0, 1)))
        info.AddValue("MaxSpeed_IsPresent_10", CInt(m_MaxSpeed_IsPresent(1, 0)))
        info.AddValue("MaxSpeed_IsPresent_11", CInt(m_MaxSpeed_IsPresent(1, 1)))
        info.AddValue("Type2", CInt(m_Type2))
        info.AddValue("EventList", EventList, GetType(WFEventOwner_List))
        info.AddValue("Event_AfterChange", Event_AfterChange, GetType(WFEvent_List))
        info.AddValue("Wersja2", VERSION)
    End Sub

    ''' <summary>
    ''' Writes a Switch element with the base cell attributes first. Type and both DccType values
    ''' are always written. Other values are written only when they differ from their defaults:
    ''' corners other than aaNon, nonzero times and weights, set flags, speeds whose IsPresent flag
    ''' is set, and Type2 when it is not Normal.
    ''' </summary>
    Public Overrides Sub SaveToXML(ByVal x As Xml.XmlWriter)
        x.WriteStartElement("Switch")

        SaveToXML_CellBase(x)

        x.WriteAttributeString("Version2", Xml.XmlConvert.ToString(VERSION))

        x.WriteAttributeString("Type", Xml.XmlConvert.ToString(CInt(Me.Type)))
        If (m_Rog1a <> Corners.aaNon) Then x.WriteAttributeString("CornerA", Xml.XmlConvert.ToString(CInt(m_Rog1a)))
        If (m_Rog1b <> Corners.aaNon) Then x.WriteAttributeString("CornerB", Xml.XmlConvert.ToString(CInt(m_Rog1b)))
        If (m_Rog1c <> Corners.aaNon) Then x.WriteAttributeString("CornerC", Xml.XmlConvert.ToString(CInt(m_Rog1c)))
        If (m_Rog1d <> Corners.aaNon) Then x.WriteAttributeString("CornerD", Xml.XmlConvert.ToString(CInt(m_Rog1d)))
        x.WriteAttributeString("DccType0", Xml.XmlConvert.ToString(CInt(Me.RodzajDCC(0))))
        x.WriteAttributeString("DccType1", Xml.XmlConvert.ToString(CInt(Me.RodzajDCC(1))))
        If Me.SwitchingTime(0) <> 0 Then x.WriteAttributeString("SwitchingTime0", Xml.XmlConvert.ToString(Me.SwitchingTime(0)))
        If Me.SwitchingTime(1) <> 0 Then x.WriteAttributeString("SwitchingTime1", Xml.XmlConvert.ToString(Me.SwitchingTime(1)))
        If Me.ErrorTime(0) <> 0 Then x.WriteAttributeString("ErrorTime0", Xml.XmlConvert.ToString(Me.ErrorTime(0)))
        If Me.ErrorTime(1) <> 0 Then x.WriteAttributeString("ErrorTime1", Xml.XmlConvert.ToString(Me.ErrorTime(1)))
        If Me.ViceVersa(0) Then x.WriteAttributeString("ViceVersa0", Xml.XmlConvert.ToString(Me.ViceVersa(0)))
        If Me.ViceVersa(1) Then x.WriteAttributeString("ViceVersa1", Xml.XmlConvert.ToString(Me.ViceVersa(1)))
        If m_SearchWay_Weight(0, 0) <> 0 Then x.WriteAttributeString("SearchWay_Weight00", Xml.XmlConvert.ToString(m_SearchWay_Weight(0, 0)))
        If m_SearchWay_Weight(0, 1) <> 0 Then x.WriteAttributeString("SearchWay_Weight01", Xml.XmlConvert.ToString(m_SearchWay_Weight(0, 1)))
        If m_SearchWay_Weight(1, 0) <> 0 Then x.WriteAttributeString("SearchWay_Weight10", Xml.XmlConvert.ToString(m_SearchWay_Weight(1, 0)))
        If m_SearchWay_Weight(1, 1) <> 0 Then x.WriteAttributeString("SearchWay_Weight11", Xml.XmlConvert.ToString(m_SearchWay_Weight(1, 1)))
        If NoStraightIsDefault(0) Then x.WriteAttributeString("NoStraightIsDefault0", Xml.XmlConvert.ToString(NoStraightIsDefault(0)))
        If NoStraightIsDefault(1) Then x.WriteAttributeString("NoStraightIsDefault1", Xml.XmlConvert.ToString(NoStraightIsDefault(1)))
        If MaxSpeed_IsPresent(0, Statuses.Straight) Then
            x.WriteAttributeString("MaxSpeed_IsPresent_00", Xml.XmlConvert.ToString(MaxSpeed_IsPresent(0, Statuses.Straight)))
            x.WriteAttributeString("MaxSpeed_00", Xml.XmlConvert.ToString(MaxSpeed(0, Statuses.Straight)))
        End If
        If MaxSpeed_IsPresent(0, Statuses.NotStraight) Then
            x.WriteAttributeString("MaxSpeed_IsPresent_01", Xml.XmlConvert.ToString(MaxSpeed_IsPresent(0, Statuses.NotStraight)))
            x.WriteAttributeString("MaxSpeed_01", Xml.XmlConvert.ToString(MaxSpeed(0, Statuses.NotStraight)))
        End If
        If MaxSpeed_IsPresent(1, Statuses.Straight) Then
            x.WriteAttributeString("MaxSpeed_IsPresent_10", Xml.XmlConvert.ToString(MaxSpeed_IsPresent(1, Statuses.Straight)))
            x.WriteAttributeString("MaxSpeed_10", Xml.XmlConvert.ToString(MaxSpeed(1, Statuses.Straight)))
        End If
        If MaxSpeed_IsPresent(1, Statuses.NotStraight) Then
            x.WriteAttributeString("MaxSpeed_IsPresent_11", Xml.XmlConvert.ToString(MaxSpeed_IsPresent(1, Statuses.NotStraight)))
            x.WriteAttributeString("MaxSpeed_11", Xml.XmlConvert.ToString(MaxSpeed(1, Statuses.NotStraight)))
        End If
        If Type2 <> Types2.Normal Then
            x.WriteAttributeString("Type2", Xml.XmlConvert.ToString(CInt(Type2)))
        End If

        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' This text names the switch in the cannot-change and timeout error messages built elsewhere
    ''' in the class.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return My.Resources.PlanszaZwrotnica_Name_Prefix & Me.Name
    End Function

    ''' <summary>
    ''' Rebuilds the switch through the constructor that matches its type, so the corners are
    ''' checked again. Only corners, Type and Type2 carry over; DCC kinds, times, flags, weights and
    ''' speeds take constructor defaults. Type is assigned before Type2 because the Type2 setter
    ''' checks Type.
    ''' </summary>
    Public Overrides Function Clone() As CellBase
        Dim ret As Switch
        If m_Type = Types.TreeWay Then
            ret = New Switch(m_Rog1a, m_Rog1b, m_Rog1c, m_Rog1d)
        ElseIf m_Type = Types.Normal Then
            ret = New Switch(m_Rog1a, m_Rog1b, m_Rog1c)
        Else
            ret = New Switch(m_Rog1a, m_Rog1b, m_Rog1c, m_Rog1d, Me.Type, Me.Type2)
        End If
        ret.Type = Me.Type
        ret.Type2 = Me.Type2
        Return ret
    End Function

    Protected Overrides Function NazwaBazowa() As String
        Return My.Resources.PlanszaZwrotnica_Name_Default
    End Function

    ''' <summary>
    ''' A change still pending is ended as if its timeout fired: minalCzas_Timeout clears the timers
    ''' and PokazBlad reports the error to the waiting callback.
    ''' </summary>
    Public Overrides Sub Rozlacz()
        If (ZmianaStanu_timerTimeout IsNot Nothing) OrElse (ZmianaStanu_timerWylacz IsNot Nothing) Then
            minalCzas_Timeout(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Called after each state change, and also after a failure with ex set. The route highlight at
    ''' index 0 and the AfterChange events run only when ex is Nothing. The current status of slot
    ''' NrPodelementu is sent to the SRCP info clients in both cases, together with ServerCtx.
    ''' </summary>
    Public Overrides Sub OnStateChange(ByVal caller As CellBase, ByVal NrPodelementu As Integer, ByVal ex As System.Exception, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        If (Podswietlenie_Przebieg(0) IsNot Nothing) AndAlso (ex Is Nothing) Then

            Podswietlenie_Przebieg(0).Zwrotnica_OnZmienionoStan()
        End If

        MyBase.OnStateChange(caller, NrPodelementu, ex, ServerCtx)

        Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage( _
            IRemoteClient.ClientToServerMessage.Operations.ChangeSwitch, Me, NrPodelementu, Status(NrPodelementu), Nothing), ServerCtx)

        If (ex Is Nothing) Then

            Me.Event_AfterChange.RunEvents(New WFEventContext(Engine, Me))
        End If
    End Sub

    ''' <summary>
    ''' Lowers the ByRef maxspeed to the limit of the leg joining FromEnd and ToEnd, in either
    ''' direction, and returns True when that leg has a limit set; it never raises maxspeed.
    ''' Crossings map A–B to slot 0 Straight, A–D to 0 NotStraight, C–D to 1 Straight and C–B to 1
    ''' NotStraight. Other types map A–B and A–C to slot 0, and a TreeWay's A–D to slot 1
    ''' NotStraight. For example, maxspeed 60 with a set limit of 40 becomes 40 and returns True,
    ''' while 30 stays 30.
    ''' </summary>
    Public Function GetSpeedLimit(ByVal FromEnd As Corners, ByVal ToEnd As Corners, ByRef maxspeed As Integer) As Boolean Implements ISpeedLimit.GetSpeedLimit
        If (Type = Types.CrossSwitch_1Motor) Or (Type = Types.CrossSwitch_2Motors) Then
            Dim MaxSpeed_IsPresent As Boolean = False
            Dim maxspeed2 As Integer

            If ((FromEnd = Me.m_Rog1a) AndAlso (ToEnd = Me.m_Rog1b)) OrElse _
               ((ToEnd = Me.m_Rog1a) AndAlso (FromEnd = Me.m_Rog1b)) Then

                MaxSpeed_IsPresent = Me.MaxSpeed_IsPresent(0, Statuses.Straight)
                maxspeed2 = Me.MaxSpeed(0, Statuses.Straight)

            ElseIf ((FromEnd = Me.m_Rog1a) AndAlso (ToEnd = Me.m_Rog1d)) OrElse _
               ((ToEnd = Me.m_Rog1a) AndAlso (FromEnd = Me.m_Rog1d)) Then

                MaxSpeed_IsPresent = Me.MaxSpeed_IsPresent(0, Statuses.NotStraight)
                maxspeed2 = Me.MaxSpeed(0, Statuses.NotStraight)

            ElseIf ((FromEnd = Me.m_Rog1c) AndAlso (ToEnd = Me.m_Rog1d)) OrElse _
               ((ToEnd = Me.m_Rog1c) AndAlso (FromEnd = Me.m_Rog1d)) Then

                MaxSpeed_IsPresent = Me.MaxSpeed_IsPresent(1, Statuses.Straight)
                maxspeed2 = Me.MaxSpeed(1, Statuses.Straight)

            ElseIf ((FromEnd = Me.m_Rog1c) AndAlso (ToEnd = Me.m_Rog1b)) OrElse _
               ((ToEnd = Me.m_Rog1c) AndAlso (FromEnd = Me.m_Rog1b)) Then

                MaxSpeed_IsPresent = Me.MaxSpeed_IsPresent(1, Statuses.NotStraight)
                maxspeed2 = Me.MaxSpeed(1, Statuses.NotStraight)
            End If

            If (MaxSpeed_IsPresent) Then

                If (maxspeed > maxspeed2) Then

                    maxspeed = maxspeed2
                End If
                Return True
            Else

                Return False
            End If
        ElseIf ((FromEnd = Me.m_Rog1a) And (ToEnd = Me.m_Rog1b)) OrElse _
           ((FromEnd = Me.m_Rog1b) And (ToEnd = Me.m_Rog1a)) Then


            If (Me.MaxSpeed_IsPresent(0, Statuses.Straight)) Then
                If (maxspeed > Me.MaxSpeed(0, Statuses.Straight)) Then

                    maxspeed = Me.MaxSpeed(0, Statuses.Straight)
                End If

                Return True
            Else

                Return False
            End If

        ElseIf ((FromEnd = Me.m_Rog1a) And (ToEnd = Me.m_Rog1c)) OrElse _
           ((FromEnd = Me.m_Rog1c) AndAlso (ToEnd = Me.m_Rog1a)) Then

            If (Me.MaxSpeed_IsPresent(0, Statuses.NotStraight)) Then
                If (maxspeed > Me.MaxSpeed(0, Statuses.NotStraight)) Then

                    maxspeed = Me.MaxSpeed(0, Statuses.NotStraight)
                End If

                Return True
            Else

                Return False
            End If

        ElseIf (Me.Type = Types.TreeWay) AndAlso _
           (((FromEnd = Me.m_Rog1a) And (ToEnd = Me.m_Rog1d)) OrElse _
            ((FromEnd = Me.m_Rog1d) AndAlso (ToEnd = Me.m_Rog1a))) Then

            If (Me.MaxSpeed_IsPresent(1, Statuses.NotStraight)) Then
                If (maxspeed > Me.MaxSpeed(1, Statuses.NotStraight)) Then

                    maxspeed = Me.MaxSpeed(1, Statuses.NotStraight)
                End If

                Return True
            Else

                Return False
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' A switch added to a panel always gets a new, empty event list, replacing any list it had.
    ''' </summary>
    Protected Friend Overrides Sub OnAfterAddToPanel()
        MyBase.OnAfterAddToPanel()
        Event_Stworz()
    End Sub

    ''' <summary>
    ''' Creates an empty owner list and an AfterChange list bound to that list and to Engine(). The
    ''' constructors, deserialization of data older than version 9, and OnAfterAddToPanel call it.
    ''' </summary>
    Private Sub Event_Stworz()
        EventList = New WFEventOwner_List(Me)
        Event_AfterChange = New WFEvent_List(Engine(), EventList, My.Resources.PlanszaZwrotnica_Event_AfterChange_Name)
    End Sub

    ''' <summary>
    ''' OnStateChange uses Event_AfterChange after each successful change, so state changes rely on
    ''' the switch still being on a panel.
    ''' </summary>
    Protected Friend Overrides Sub OnBeforeDeleteFromPanel()
        MyBase.OnBeforeDeleteFromPanel()
        EventList.Close()
        EventList = Nothing
        Event_AfterChange = Nothing
    End Sub

    ''' <summary>
    ''' A corner is an entry when it is A, B or C of any switch, or D of any type other than Normal.
    ''' </summary>
    Public Overrides Function Chodzenie_CzyJestWejscie(ByVal KierunekZ As Corners) As Boolean
        If (Me.m_Rog1a = KierunekZ) OrElse _
           (Me.m_Rog1b = KierunekZ) OrElse _
           (Me.m_Rog1c = KierunekZ) Then
            Return True

        ElseIf (Me.Type <> Types.Normal) AndAlso (Me.m_Rog1d = KierunekZ) Then

            Return True

        Else

            Return False
        End If
    End Function

    ''' <summary>
    ''' Follows the current statuses from entry corner KierunekZ and returns the exit corner in
    ''' KierunekDo. Returns False when the switch does not join that corner in its present position.
    ''' Unlike Chodzenie_ZWejDoWieluWyjsc, it never considers moving a motor.
    ''' </summary>
    Public Overrides Function Chodzenie_ZWejDoWyjscia(ByVal KierunekZ As Corners, ByRef ElementWyjscia As CellBase, ByRef KierunekDo As Corners) As Boolean
        If (Type = Types.Normal) OrElse (Type = Types.TreeWay) Then
            ' From A, the status chooses the leg: slot 0 NotStraight leads to C. Otherwise a
            ' Normal switch, or a TreeWay with slot 1 Straight, leads to B, and a TreeWay with
            ' slot 1 NotStraight leads to D.
            If Me.m_Rog1a = KierunekZ Then

                If (Me.Status(0) = Statuses.NotStraight) Then

                    ElementWyjscia = Me
                    KierunekDo = Me.m_Rog1c

                    Return True
                ElseIf (Type = Types.Normal) OrElse (Me.Status(1) = Statuses.Straight) Then

                    ElementWyjscia = Me
                    KierunekDo = Me.m_Rog1b

                    Return True
                Else

                    ElementWyjscia = Me
                    KierunekDo = Me.m_Rog1d

                    Return True
                End If

            Else

                ' Entering from B, C or D succeeds only from the corner the current status joins
                ' to A, and the exit is then A. For example, with slot 0 NotStraight only C works,
                ' and B or D return False.
                Dim DzialaZWejScia As Boolean = False

                If (Me.Status(0) = Statuses.NotStraight) Then

                    If (KierunekZ = Me.m_Rog1c) Then

                        DzialaZWejScia = True
                    End If
                ElseIf (Me.Type = Types.Normal) OrElse (Me.Status(1) = Statuses.Straight) Then

                    If (KierunekZ = Me.m_Rog1b) Then

                        DzialaZWejScia = True

                    End If
                Else

                    If (KierunekZ = Me.m_Rog1d) Then

                        DzialaZWejScia = True
                    End If
                End If

                If (DzialaZWejScia) Then

                    ElementWyjscia = Me
                    KierunekDo = Me.m_Rog1a
                    Return True
                Else

                    Return False
                End If
            End If
        ElseIf Type = Types.CrossSwitch_2Motors Then

            ' Slot 0 selects the A or C side and slot 1 the B or D side. (Straight, Straight)
            ' joins A–B, (NotStraight, NotStraight) joins C–D, (Straight, NotStraight) joins A–D,
            ' and (NotStraight, Straight) joins C–B. A diagonal is refused when the slip type
            ' lacks it, and an entry corner whose side is not selected returns False.
            ElementWyjscia = Me
            If (KierunekZ = Me.m_Rog1a) AndAlso (Status(0) = Statuses.Straight) Then

                If (Me.Status(1) = Statuses.Straight) Then

                    KierunekDo = Me.m_Rog1b
                    Return True
                ElseIf (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogAD()) Then

                    KierunekDo = Me.m_Rog1d
                    Return True
                Else

                    Return False
                End If

            ElseIf (KierunekZ = Me.m_Rog1c) AndAlso (Status(0) = Statuses.NotStraight) Then

                If (Me.Status(1) = Statuses.NotStraight) Then

                    KierunekDo = Me.m_Rog1d
                    Return True
                ElseIf (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogCB()) Then

                    KierunekDo = Me.m_Rog1b
                    Return True
                Else

                    Return False
                End If

            ElseIf (KierunekZ = Me.m_Rog1b) AndAlso (Me.Status(1) = Statuses.Straight) Then

                If (Me.Status(0) = Statuses.Straight) Then

                    KierunekDo = Me.m_Rog1a
                    Return True
                ElseIf (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogCB()) Then

                    KierunekDo = Me.m_Rog1c
                    Return True
                Else

                    Return False
                End If

            ElseIf (KierunekZ = Me.m_Rog1d) AndAlso (Me.Status(1) = Statuses.NotStraight) Then

                If (Me.Status(0) = Statuses.NotStraight) Then

                    KierunekDo = Me.m_Rog1c
                    Return True
                ElseIf (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogAD()) Then

                    KierunekDo = Me.m_Rog1a
                    Return True
                Else

                    Return False
                End If

            Else

                Return False
            End If

        ElseIf Type = Types.CrossSwitch_1Motor Then

            ' Slot 0 alone decides. Straight joins A–B and C–D, and NotStraight joins A–D and B–C,
            ' each diagonal only when Type2 is Normal or keeps that diagonal.
            If (Status(0) = Statuses.Straight) Then

                If (KierunekZ = Me.m_Rog1a) Then

                    KierunekDo = Me.m_Rog1b
                    Return True
                ElseIf (KierunekZ = Me.m_Rog1b) Then

                    KierunekDo = Me.m_Rog1a
                    Return True
                ElseIf (KierunekZ = Me.m_Rog1c) Then

                    KierunekDo = Me.m_Rog1d
                    Return True
                ElseIf (KierunekZ = Me.m_Rog1d) Then

                    KierunekDo = Me.m_Rog1c
                    Return True
                Else

                    Return False
                End If

            Else
                Dim DzialaZWejScia As Boolean = False

                If (KierunekZ = Me.m_Rog1a) Then

                    DzialaZWejScia = (Type2 = Types2.Normal) OrElse Type2_IsSlip_RogAD()
                    If (DzialaZWejScia) Then

                        KierunekDo = Me.m_Rog1d
                        Return True
                    Else

                        Return False
                    End If
                ElseIf (KierunekZ = Me.m_Rog1b) Then

                    DzialaZWejScia = (Type2 = Types2.Normal) OrElse Type2_IsSlip_RogCB()
                    If (DzialaZWejScia) Then

                        KierunekDo = Me.m_Rog1c
                        Return True
                    Else

                        Return False
                    End If

                ElseIf (KierunekZ = Me.m_Rog1c) Then

                    DzialaZWejScia = (Type2 = Types2.Normal) OrElse Type2_IsSlip_RogCB()
                    If (DzialaZWejScia) Then

                        KierunekDo = Me.m_Rog1b
                        Return True
                    Else

                        Return False
                    End If

                ElseIf (KierunekZ = Me.m_Rog1d) Then

                    DzialaZWejScia = (Type2 = Types2.Normal) OrElse Type2_IsSlip_RogAD()
                    If (DzialaZWejScia) Then

                        KierunekDo = Me.m_Rog1a
                        Return True
                    Else

                        Return False
                    End If
                Else

                    DzialaZWejScia = False
                    Return False
                End If
            End If
        Else
            Throw New ApplicationException("Unknow switch type!")
        End If
    End Function

    ''' <summary>
    ''' Lists every exit reachable from KierunekZ, with that leg's search weight as Preferencja, and
    ''' returns False when none is reachable. Legs already set by the current statuses are listed
    ''' without checks. Legs that need a motor to move are listed when TylkoDostepna is False, or
    ''' when CanChangeState(True, slot, Nothing) does not answer CanNot, so a Wait answer still
    ''' counts as reachable. The array has room for three exits, the most found, from A of a
    ''' TreeWay.
    ''' </summary>
    Public Overrides Function Chodzenie_ZWejDoWieluWyjsc(ByVal KierunekZ As Corners, ByRef ElementWyjscia As CellBase, ByRef KierunkiDo() As Chodzenie_ZWejDoWieluWyjsc_Kierunki, ByVal TylkoDostepna As Boolean) As Boolean
        Dim Kierunki(2) As Chodzenie_ZWejDoWieluWyjsc_Kierunki
        Dim KierunkiDoCount As Integer = 0
        Dim dodaj As Boolean

        If (Type = Types.Normal) OrElse (Type = Types.TreeWay) Then
            ' From A, each of B, C and, for a TreeWay, D is tested separately, and each test
            ' checks the slots that leg needs. B and C use the slot 0 weights, and D uses weight
            ' (1, NotStraight).
            If Me.m_Rog1a = KierunekZ Then
                dodaj = False
                If (Me.Status(0) = Statuses.Straight) Then

                    dodaj = True
                ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                    dodaj = True
                End If
                If (dodaj) AndAlso (Type = Types.TreeWay) AndAlso _
                   (Me.Status(1) = Statuses.NotStraight) Then

                    If (TylkoDostepna) AndAlso _
                       (Me.CanChangeState(True, 1, Nothing) = CanChangeState_Answer.CanNot) Then

                        dodaj = False
                    End If
                End If
                If (dodaj) Then

                    Kierunki(KierunkiDoCount).KierunekDo = m_Rog1b
                    Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.Straight)
                    KierunkiDoCount += 1
                End If


                dodaj = False
                If (Me.Status(0) = Statuses.NotStraight) Then

                    dodaj = True
                ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                    dodaj = True
                End If

                If (dodaj) Then

                    Kierunki(KierunkiDoCount).KierunekDo = m_Rog1c
                    Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.NotStraight)
                    KierunkiDoCount += 1
                End If

                If (Type = Types.TreeWay) Then

                    dodaj = False
                    If (Me.Status(0) = Statuses.Straight) Then

                        dodaj = True
                    ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                        dodaj = True
                    End If

                    If (dodaj) AndAlso (Me.Status(1) = Statuses.Straight) Then

                        If (TylkoDostepna) AndAlso _
                           (Me.CanChangeState(True, 1, Nothing) = CanChangeState_Answer.CanNot) Then

                            dodaj = False
                        End If
                    End If
                    If (dodaj) Then

                        Kierunki(KierunkiDoCount).KierunekDo = m_Rog1d
                        Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(1, Statuses.NotStraight)
                        KierunkiDoCount += 1
                    End If
                End If
            Else
                ' Entering from B, C or D can only lead to A, so at most one exit is added,
                ' carrying the weight of the leg entered. An unknown corner returns False at once,
                ' leaving the outputs untouched.
                dodaj = True

                Dim Preferencja As Integer
                If (Me.m_Rog1b = KierunekZ) Then

                    Preferencja = Me.SearchWeight(0, Statuses.Straight)

                    If (TylkoDostepna) Then

                        If (Me.Status(0) <> Statuses.Straight) AndAlso _
                           (Me.CanChangeState(True, 0, Nothing) = CanChangeState_Answer.CanNot) Then

                            dodaj = False
                        End If
                        If (dodaj) AndAlso (Type = Types.TreeWay) Then

                            If (Me.Status(0) <> Statuses.Straight) AndAlso _
                               (Me.CanChangeState(True, 1, Nothing) = CanChangeState_Answer.CanNot) Then

                                dodaj = False
                            End If
                        End If
                    End If

                ElseIf (Me.m_Rog1c = KierunekZ) Then

                    Preferencja = Me.SearchWeight(0, Statuses.NotStraight)
                    If (TylkoDostepna) Then

                        If (Me.Status(0) <> Statuses.NotStraight) AndAlso _
                           (Me.CanChangeState(True, 0, Nothing) = CanChangeState_Answer.CanNot) Then

                            dodaj = False
                        End If
                    End If

                ElseIf (Type = Types.TreeWay) AndAlso (Me.m_Rog1d = KierunekZ) Then

                    Preferencja = Me.SearchWeight(1, Statuses.NotStraight)

                    If (TylkoDostepna) Then

                        If (Me.Status(0) <> Statuses.Straight) AndAlso _
                           (Me.CanChangeState(True, 0, Nothing) = CanChangeState_Answer.CanNot) Then

                            dodaj = False
                        End If

                        If (dodaj) AndAlso (Me.Status(0) <> Statuses.NotStraight) AndAlso _
                           (Me.CanChangeState(True, 1, Nothing) = CanChangeState_Answer.CanNot) Then

                            dodaj = False
                        End If
                    End If
                Else

                    Return False
                End If
                If (dodaj) Then

                    Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1a
                    Kierunki(KierunkiDoCount).Preferencja = Preferencja
                    KierunkiDoCount += 1
                End If
            End If

        ElseIf (Type = Types.CrossSwitch_2Motors) Then

            ' Each entry corner offers its straight partner and, when the slip type allows, its
            ' diagonal partner, testing both slots in the same way. Legs touching A use slot 0
            ' weights and the others use slot 1, with Straight for the straight legs and
            ' NotStraight for the diagonals, matching GetSpeedLimit's mapping.
            If (KierunekZ = Me.m_Rog1a) Then

                dodaj = False
                If (Me.Status(0) = Statuses.Straight) Then

                    dodaj = True
                ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                    dodaj = True
                End If
                If (dodaj) AndAlso (Me.Status(1) = Statuses.NotStraight) Then

                    If (TylkoDostepna) AndAlso _
                       (Me.CanChangeState(True, 1, Nothing) = CanChangeState_Answer.CanNot) Then

                        dodaj = False
                    End If
                End If

                If (dodaj) Then

                    Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1b
                    Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.Straight)
                    KierunkiDoCount += 1
                End If
                If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogAD()) Then

                    dodaj = False
                    If (Me.Status(0) = Statuses.NotStraight) Then

                        dodaj = True
                    ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                        dodaj = True
                    End If
                    If (dodaj) AndAlso (Me.Status(1) = Statuses.Straight) Then

                        If (TylkoDostepna) AndAlso _
                           (Me.CanChangeState(True, 1, Nothing) = CanChangeState_Answer.CanNot) Then

                            dodaj = False
                        End If
                    End If

                    If (dodaj) Then

                        Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1d
                        Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.NotStraight)
                        KierunkiDoCount += 1
                    End If
                End If
            ElseIf (KierunekZ = Me.m_Rog1b) Then

                dodaj = False
                If (Me.Status(1) = Statuses.Straight) Then

                    dodaj = True
                ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 1, Nothing) <> CanChangeState_Answer.CanNot) Then

                    dodaj = True
                End If
                If (dodaj) AndAlso (Me.Status(0) = Statuses.NotStraight) Then

                    If (TylkoDostepna) AndAlso _
                       (Me.CanChangeState(True, 0, Nothing) = CanChangeState_Answer.CanNot) Then

                        dodaj = False
                    End If
                End If
                If (dodaj) Then

                    Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1a
                    Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.Straight)
                    KierunkiDoCount += 1
                End If
                If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogCB()) Then

                    dodaj = False
                    If (Me.Status(1) = Statuses.NotStraight) Then

                        dodaj = True
                    ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 1, Nothing) <> CanChangeState_Answer.CanNot) Then

                        dodaj = True
                    End If
                    If (dodaj) AndAlso (Me.Status(0) = Statuses.Straight) Then

                        If (TylkoDostepna) AndAlso _
                           (Me.CanChangeState(True, 0, Nothing) = CanChangeState_Answer.CanNot) Then

                            dodaj = False
                        End If
                    End If
                    If (dodaj) Then

                        Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1c
                        Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(1, Statuses.NotStraight)
                        KierunkiDoCount += 1
                    End If
                End If
            ElseIf (KierunekZ = Me.m_Rog1c) Then

                dodaj = False
                If (Me.Status(0) = Statuses.NotStraight) Then

                    dodaj = True
                ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                    dodaj = True
                End If
                If (dodaj) AndAlso (Me.Status(1) = Statuses.Straight) Then

                    If (TylkoDostepna) AndAlso _
                       (Me.CanChangeState(True, 1, Nothing) = CanChangeState_Answer.CanNot) Then

                        dodaj = False
                    End If
                End If

                If (dodaj) Then

                    Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1d
                    Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(1, Statuses.Straight)
                    KierunkiDoCount += 1
                End If
                If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogCB()) Then

                    dodaj = False
                    If (Me.Status(0) = Statuses.NotStraight) Then

                        dodaj = True
                    ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                        dodaj = True
                    End If
                    If (dodaj) AndAlso (Me.Status(1) = Statuses.NotStraight) Then

                        If (TylkoDostepna) AndAlso _
                           (Me.CanChangeState(True, 1, Nothing) = CanChangeState_Answer.CanNot) Then

                            dodaj = False
                        End If
                    End If

                    If (dodaj) Then

                        Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1b
                        Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(1, Statuses.NotStraight)
                        KierunkiDoCount += 1
                    End If
                End If
            ElseIf (KierunekZ = Me.m_Rog1d) Then

                dodaj = False
                If (Me.Status(1) = Statuses.NotStraight) Then

                    dodaj = True
                ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 1, Nothing) <> CanChangeState_Answer.CanNot) Then

                    dodaj = True
                End If
                If (dodaj) AndAlso (Me.Status(0) = Statuses.Straight) Then

                    If (TylkoDostepna) AndAlso _
                       (Me.CanChangeState(True, 0, Nothing) = CanChangeState_Answer.CanNot) Then

                        dodaj = False
                    End If
                End If
                If (dodaj) Then

                    Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1c
                    Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(1, Statuses.Straight)
                    KierunkiDoCount += 1
                End If
                If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogAD()) Then

                    dodaj = False
                    If (Me.Status(1) = Statuses.NotStraight) Then

                        dodaj = True
                    ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 1, Nothing) <> CanChangeState_Answer.CanNot) Then

                        dodaj = True
                    End If
                    If (dodaj) AndAlso (Me.Status(0) = Statuses.NotStraight) Then

                        If (TylkoDostepna) AndAlso _
                           (Me.CanChangeState(True, 0, Nothing) = CanChangeState_Answer.CanNot) Then

                            dodaj = False
                        End If
                    End If

                    If (dodaj) Then

                        Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1a
                        Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.NotStraight)
                        KierunkiDoCount += 1
                    End If
                End If
            End If
        ElseIf Type = Types.CrossSwitch_1Motor Then

            ' Only slot 0 is tested for this type. Straight partners use weight (0, Straight) and
            ' diagonals use (0, NotStraight).
            If (KierunekZ = Me.m_Rog1a) Then

                dodaj = False
                If (Me.Status(0) = Statuses.Straight) Then

                    dodaj = True
                ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                    dodaj = True
                End If
                If (dodaj) Then

                    Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1b
                    Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.Straight)
                    KierunkiDoCount += 1
                End If
                If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogAD()) Then

                    dodaj = False
                    If (Me.Status(0) = Statuses.NotStraight) Then

                        dodaj = True
                    ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                        dodaj = True
                    End If
                    If (dodaj) Then

                        Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1d
                        Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.NotStraight)
                        KierunkiDoCount += 1
                    End If
                End If
            ElseIf (KierunekZ = Me.m_Rog1b) Then

                dodaj = False
                If (Me.Status(0) = Statuses.Straight) Then

                    dodaj = True
                ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                    dodaj = True
                End If
                If (dodaj) Then

                    Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1a
                    Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.Straight)
                    KierunkiDoCount += 1
                End If
                If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogCB()) Then

                    dodaj = False
                    If (Me.Status(0) = Statuses.NotStraight) Then

                        dodaj = True
                    ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                        dodaj = True
                    End If
                    If (dodaj) Then

                        Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1c
                        Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.NotStraight)
                        KierunkiDoCount += 1
                    End If
                End If
            ElseIf (KierunekZ = Me.m_Rog1c) Then

                dodaj = False
                If (Me.Status(0) = Statuses.Straight) Then

                    dodaj = True
                ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                    dodaj = True
                End If
                If (dodaj) Then

                    Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1d
                    Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.Straight)
                    KierunkiDoCount += 1
                End If
                If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogCB()) Then

                    dodaj = False
                    If (Me.Status(0) = Statuses.NotStraight) Then

                        dodaj = True
                    ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                        dodaj = True
                    End If
                    If (dodaj) Then

                        Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1b
                        Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.NotStraight)
                        KierunkiDoCount += 1
                    End If
                End If
            ElseIf (KierunekZ = Me.m_Rog1d) Then

                dodaj = False
                If (Me.Status(0) = Statuses.Straight) Then

                    dodaj = True
                ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                    dodaj = True
                End If
                If (dodaj) Then

                    Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1c
                    Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.Straight)
                    KierunkiDoCount += 1
                End If
                If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogAD()) Then

                    dodaj = False
                    If (Me.Status(0) = Statuses.NotStraight) Then

                        dodaj = True
                    ElseIf (Not TylkoDostepna) OrElse (Me.CanChangeState(True, 0, Nothing) <> CanChangeState_Answer.CanNot) Then

                        dodaj = True
                    End If
                    If (dodaj) Then

                        Kierunki(KierunkiDoCount).KierunekDo = Me.m_Rog1a
                        Kierunki(KierunkiDoCount).Preferencja = Me.SearchWeight(0, Statuses.NotStraight)
                        KierunkiDoCount += 1
                    End If
                End If
            End If
        Else
            Throw New ApplicationException("Unknown Type!")
        End If

        ' ReDim Preserve trims the array to the filled entries, so KierunkiDo.Length equals the
        ' number of exits found; for example, two exits leave an array of length 2.
        If KierunkiDoCount > 0 Then

            ReDim Preserve Kierunki(KierunkiDoCount - 1)
            KierunkiDo = Kierunki
            ElementWyjscia = Me

            Return True
        Else

            Return False
        End If
    End Function

    ''' <summary>
    ''' Turns the route node's enter and leave corners into target statuses for both slots and
    ''' passes them to Wykonaj_ZmienStany with the node's route. CanChangeState therefore accepts
    ''' cells that this route itself holds. A corner pair this switch cannot join is reported
    ''' through callback as an ApplicationException instead of being thrown.
    ''' </summary>
    Public Sub Routes_SetRoute(ByVal PrzebElem As RouteNode, ByVal callback As EndOfJobCallback)
        If Not PrzebElem.Cell Is Me Then
            Throw New ArgumentException("Internal error: This switch isn't an item from passage!")
        End If

        Dim NewState0, NewState1 As Statuses
        Dim ok As Boolean = True

        If (Type = Types.Normal) OrElse (Type = Types.TreeWay) Then

            ' For Normal and TreeWay, one of the two corners must be A, and the other corner picks
            ' the leg. B gives (Straight, Straight), C gives (NotStraight, Straight), and a
            ' TreeWay's D gives (Straight, NotStraight).
            If (PrzebElem.EnterCorner = Me.m_Rog1a) Then

                If (PrzebElem.LeaveCorner = Me.m_Rog1b) Then

                    NewState0 = Statuses.Straight
                    NewState1 = Statuses.Straight
                ElseIf (PrzebElem.LeaveCorner = Me.m_Rog1c) Then

                    NewState0 = Statuses.NotStraight
                    NewState1 = Statuses.Straight
                ElseIf (Me.Type = Types.TreeWay) AndAlso _
                       (PrzebElem.LeaveCorner = Me.m_Rog1d) Then

                    NewState0 = Statuses.Straight
                    NewState1 = Statuses.NotStraight
                Else

                    ok = False
                End If

            ElseIf (PrzebElem.LeaveCorner <> Me.m_Rog1a) Then

                ok = False
            ElseIf (PrzebElem.EnterCorner = Me.m_Rog1b) Then

                NewState0 = Statuses.Straight
                NewState1 = Statuses.Straight
            ElseIf (PrzebElem.EnterCorner = Me.m_Rog1c) Then

                NewState0 = Statuses.NotStraight
                NewState1 = Statuses.Straight
            ElseIf (Me.Type = Types.TreeWay) AndAlso (PrzebElem.EnterCorner = Me.m_Rog1d) Then

                NewState0 = Statuses.Straight
                NewState1 = Statuses.NotStraight
            Else

                ok = False
            End If
        ElseIf (Type = Types.CrossSwitch_1Motor) Then

            ' This type has no slot 1 motor, so slot 1 is kept Straight. Slot 0 is Straight for
            ' A–B or C–D, and NotStraight for a diagonal the slip type allows.
            NewState1 = Statuses.Straight
            If (((PrzebElem.EnterCorner = Me.m_Rog1a) AndAlso (PrzebElem.LeaveCorner = Me.m_Rog1b)) OrElse _
                ((PrzebElem.EnterCorner = Me.m_Rog1b) AndAlso (PrzebElem.LeaveCorner = Me.m_Rog1a)) OrElse _
                ((PrzebElem.EnterCorner = Me.m_Rog1c) AndAlso (PrzebElem.LeaveCorner = Me.m_Rog1d)) OrElse _
                ((PrzebElem.EnterCorner = Me.m_Rog1d) AndAlso (PrzebElem.LeaveCorner = Me.m_Rog1c))) Then

                NewState0 = Statuses.Straight
            ElseIf (((PrzebElem.EnterCorner = Me.m_Rog1a) AndAlso (PrzebElem.LeaveCorner = Me.m_Rog1d)) OrElse _
                    ((PrzebElem.EnterCorner = Me.m_Rog1d) AndAlso (PrzebElem.LeaveCorner = Me.m_Rog1a))) Then

                If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogAD()) Then

                    NewState0 = Statuses.NotStraight
                Else

                    ok = False
                End If
            ElseIf (((PrzebElem.EnterCorner = Me.m_Rog1c) AndAlso (PrzebElem.LeaveCorner = Me.m_Rog1b)) OrElse _
                    ((PrzebElem.EnterCorner = Me.m_Rog1b) AndAlso (PrzebElem.LeaveCorner = Me.m_Rog1c))) Then

                If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogCB()) Then

                    NewState0 = Statuses.NotStraight
                Else

                    ok = False
                End If
            End If
        ElseIf Type = Types.CrossSwitch_2Motors Then

            ' The combinations match Chodzenie_ZWejDoWyjscia in either direction: A–B is (S,S),
            ' A–D is (S,N), B–C is (N,S) and C–D is (N,N).
            If PrzebElem.EnterCorner = Me.m_Rog1a Then

                If PrzebElem.LeaveCorner = Me.m_Rog1b Then

                    NewState0 = Statuses.Straight
                    NewState1 = Statuses.Straight
                ElseIf (PrzebElem.LeaveCorner = Me.m_Rog1d) Then

                    NewState0 = Statuses.Straight
                    NewState1 = Statuses.NotStraight
                Else

                    ok = False
                End If
            ElseIf (PrzebElem.EnterCorner = Me.m_Rog1b) Then

                If (PrzebElem.LeaveCorner = Me.m_Rog1a) Then

                    NewState0 = Statuses.Straight
                    NewState1 = Statuses.Straight
                ElseIf (PrzebElem.LeaveCorner = Me.m_Rog1c) Then

                    NewState0 = Statuses.NotStraight
                    NewState1 = Statuses.Straight
                Else

                    ok = False
                End If
            ElseIf (PrzebElem.EnterCorner = Me.m_Rog1c) Then

                If (PrzebElem.LeaveCorner = Me.m_Rog1d) Then

                    NewState0 = Statuses.NotStraight
                    NewState1 = Statuses.NotStraight
                ElseIf (PrzebElem.LeaveCorner = Me.m_Rog1b) Then

                    NewState0 = Statuses.NotStraight
                    NewState1 = Statuses.Straight
                Else

                    ok = False
                End If
            ElseIf (PrzebElem.EnterCorner = Me.m_Rog1d) Then

                If (PrzebElem.LeaveCorner = Me.m_Rog1c) Then

                    NewState0 = Statuses.NotStraight
                    NewState1 = Statuses.NotStraight
                ElseIf (PrzebElem.LeaveCorner = Me.m_Rog1a) Then

                    NewState0 = Statuses.Straight
                    NewState1 = Statuses.NotStraight
                Else

                    ok = False
                End If
            Else

                ok = False
            End If
        Else

            Throw New ApplicationException("Unknow type!")
        End If

        If (ok) Then

            Wykonaj_ZmienStany(NewState0, NewState1, False, PrzebElem.Route, callback)
        Else

            callback.CallCallback(Me, New ApplicationException("Can't change switch in this way! Switch: " & Me.Name))
        End If
    End Sub

    ''' <summary>
    ''' The switch counts as not free whenever entry 0 or 1 of the base default indexer is set,
    ''' whatever the corners. Only otherwise does the base check run.
    ''' </summary>
    Public Overrides Function Ruch_CzyWolneKonce(ByVal KierunekZ As Corners, ByVal KierunekDo As Corners) As Boolean
        If (DirectCast(Me, CellBase)(0) IsNot Nothing) OrElse (DirectCast(Me, CellBase)(1) IsNot Nothing) Then

            Return False
        Else

            Return MyBase.Ruch_CzyWolneKonce(KierunekZ, KierunekDo)
        End If
    End Function

    ''' <summary>
    ''' Applies two slot targets one slot at a time, starting each ChangeSwitch from the previous
    ''' one's completion, so at most one change is pending. Usually slot 0 goes first and
    ''' Wykonaj_ZmienStanyCB then handles slot 1. A TreeWay moving to (NotStraight, Straight) from
    ''' (Straight, NotStraight), where both slots differ, or with SynchStanu set, first returns slot
    ''' 1 to Straight and then moves slot 0 in Wykonaj_ZmienStanyCB2. Must run on the engine's main
    ''' thread.
    ''' </summary>
    Public Sub Wykonaj_ZmienStany(ByVal NowyStan1 As Statuses, ByVal NowyStan2 As Statuses, ByVal SynchStanu As Boolean, ByVal ReservedByRoute As Route, ByVal callback As EndOfJobCallback)
        If Engine IsNot Nothing Then Engine.CheckMainThread()

        If (Type = Types.TreeWay) AndAlso (NowyStan1 <> Statuses.Straight) AndAlso (NowyStan2 = Statuses.Straight) Then

            If ((Me.Status(0) <> NowyStan1) AndAlso (Me.Status(1) <> NowyStan2)) OrElse (SynchStanu) Then

                ' The new callback keeps the caller's callback as PrevCallback and carries the
                ' remaining target in Param, the route in param2 and the synch flag in param3. The
                ' completion handler reads them back from there.
                Dim callback2 As New EndOfJobCallback(callback, New EndOfJobCallback.CallbackDelegate(AddressOf Wykonaj_ZmienStanyCB2), Engine.SynchContx)
                callback2.Param = NowyStan1
                callback2.param2 = ReservedByRoute
                callback2.param3 = SynchStanu
                ChangeSwitch(NowyStan2, 1, SynchStanu, ReservedByRoute, callback2, Nothing)
                Exit Sub
            End If
        End If

        ' When slot 0 already matches and no synch is asked, the method goes straight to slot 1
        ' with the caller's own callback.
        If (Me.Status(0) <> NowyStan1) OrElse (SynchStanu) Then

            Dim callback2 As New EndOfJobCallback(callback, New EndOfJobCallback.CallbackDelegate(AddressOf Wykonaj_ZmienStanyCB), Engine.SynchContx)
            callback2.Param = NowyStan2
            callback2.param2 = ReservedByRoute
            callback2.param3 = SynchStanu
            ChangeSwitch(NowyStan1, 0, SynchStanu, ReservedByRoute, callback2, Nothing)
        Else

            Wykonaj_ZmienStany2(NowyStan2, ReservedByRoute, SynchStanu, callback)
        End If
    End Sub

    ''' <summary>
    ''' Completion of the slot 0 change. On error the chain stops, and the exception goes to the
    ''' caller's callback, or to the engine log when there is none. Otherwise slot 1 is handled with
    ''' the values carried in Param, param2 and param3.
    ''' </summary>
    Private Sub Wykonaj_ZmienStanyCB(ByVal ret As Object, ByVal callback As EndOfJobCallback)
        If (callback.WasException IsNot Nothing) Then

            If (callback.PrevCallback Is Nothing) Then

                Engine.Log_Exception(callback.WasException, Name)
            Else

                callback.PrevCallback.CallCallback(Nothing, callback.WasException)
            End If
            Exit Sub
        End If

        Wykonaj_ZmienStany2(CType(callback.Param, Statuses), DirectCast(callback.param2, Route), CBool(callback.param3), callback.PrevCallback)
    End Sub

    ''' <summary>
    ''' A TreeWay always passes slot 1 to ChangeSwitch, which just calls back when the slot already
    ''' matches. A CrossSwitch_2Motors does so only when slot 1 differs or synch is asked. Other
    ''' types have no slot 1 motor and finish by calling the callback.
    ''' </summary>
    Private Sub Wykonaj_ZmienStany2(ByVal NowyStan2 As Statuses, ByVal ReservedByRoute As Route, ByVal SynchStanu As Boolean, ByVal callback As EndOfJobCallback)
        If (Type = Types.TreeWay) Or _
           ((Type = Types.CrossSwitch_2Motors) AndAlso ((Me.Status(1) <> NowyStan2) OrElse (SynchStanu))) Then

            ChangeSwitch(NowyStan2, 1, SynchStanu, ReservedByRoute, callback, Nothing)
            Exit Sub
        End If

        If callback IsNot Nothing Then callback.CallCallback()
    End Sub

    ''' <summary>
    ''' Completion of a TreeWay's first-step slot 1 change. Errors are forwarded as in
    ''' Wykonaj_ZmienStanyCB. Otherwise slot 0 is changed if it differs or synch is asked, or else
    ''' the caller is called back directly.
    ''' </summary>
    Private Sub Wykonaj_ZmienStanyCB2(ByVal ret As Object, ByVal callback As EndOfJobCallback)
        If (callback.WasException IsNot Nothing) Then

            If (callback.PrevCallback Is Nothing) Then

                Engine.Log_Exception(callback.WasException, Name)
            Else

                callback.PrevCallback.CallCallback(Nothing, callback.WasException)
            End If
            Exit Sub
        End If

        If (CInt(Me.Status(0)) <> CInt(callback.Param)) OrElse (CBool(callback.param3)) Then

            ChangeSwitch(CType(callback.Param, Statuses), 0, CBool(callback.param3), DirectCast(callback.param2, Route), callback.PrevCallback, Nothing)
            Exit Sub
        End If

        If callback.PrevCallback IsNot Nothing Then callback.PrevCallback.CallCallback()
    End Sub

    ''' <summary>
    ''' Chooses target statuses from a click at ClickX, ClickY inside the cell and passes them to
    ''' Wykonaj_ZmienStany without a route. A ClickX of -1 means no position, and two-motor types
    ''' then step through their states in a fixed cycle.
    ''' </summary>
    Protected Overrides Sub ChangeStateFromUI_Direct(ByVal ClickX As Integer, ByVal ClickY As Integer, ByVal callback As EndOfJobCallback)
        If Engine IsNot Nothing Then Engine.CheckMainThread()

        Dim NewState0, NewState1 As Statuses
        NewState0 = Status(0)
        NewState1 = Status(1)

        ' Normal and CrossSwitch_1Motor toggle slot 0 wherever the click lands.
        If (Type = Types.Normal) OrElse (Type = Types.CrossSwitch_1Motor) OrElse (ClickX = -1) Then

            If (m_Type = Types.Normal) OrElse (Type = Types.CrossSwitch_1Motor) Then

                If (Me.Status(0) = Statuses.Straight) Then

                    NewState0 = Statuses.NotStraight
                Else

                    NewState0 = Statuses.Straight
                End If
            Else

                ' Cycling without a position: a TreeWay goes (S,S) to (S,N) to (N,S) and back to
                ' (S,S), so the B, D and C legs come in turn. A CrossSwitch_2Motors goes (S,S) to
                ' (S,N) to (N,S) to (N,N) and back to (S,S).
                If (Me.Status(0) = Statuses.Straight) Then

                    If (Me.Status(1) = Statuses.Straight) Then

                        NewState1 = Statuses.NotStraight
                    Else

                        NewState0 = Statuses.NotStraight
                        NewState1 = Statuses.Straight
                    End If
                ElseIf (m_Type = Types.TreeWay) Then

                    NewState0 = Statuses.Straight
                    NewState1 = Statuses.Straight
                Else

                    If (Me.Status(1) = Statuses.Straight) Then

                        NewState1 = Statuses.NotStraight
                    Else

                        NewState1 = Statuses.Straight
                        NewState0 = Statuses.Straight
                    End If
                End If
            End If
        ElseIf (Me.Type = Types.TreeWay) Then
            ' The cell is split into halves along an axis chosen by A's orientation, using integer
            ' half of CellSizeInPixels. For example, with a 32-pixel cell and A at Corner1_Top, a
            ' click at ClickX 10 (below 16) clears the flag. The flag's half toggles between the C
            ' leg (N,S) and (S,S). The other half forces slot 0 Straight and toggles slot 1,
            ' switching between the B and D legs.
            Dim PolowaSzerokosciObiektu As Integer = Me.Sheet.CellSizeInPixels \ 2
            Dim KierunekPoCliknieciuZKierunkuZwrotnicy As Boolean = True

            If (m_Rog1a = Corners.Corner1_Top) Then

                If (ClickX < PolowaSzerokosciObiektu) Then

                    KierunekPoCliknieciuZKierunkuZwrotnicy = False
                End If

            ElseIf m_Rog1a = Corners.Corner3_Right Then

                If (ClickY < PolowaSzerokosciObiektu) Then

                    KierunekPoCliknieciuZKierunkuZwrotnicy = False
                End If
            ElseIf (m_Rog1a = Corners.Corner5_Bottom) Then

                If (ClickX >= PolowaSzerokosciObiektu) Then

                    KierunekPoCliknieciuZKierunkuZwrotnicy = False
                End If
            ElseIf (m_Rog1a = Corners.Corner7_Left) Then

                If (ClickY >= PolowaSzerokosciObiektu) Then

                    KierunekPoCliknieciuZKierunkuZwrotnicy = False
                End If
            Else

                Throw New ApplicationException("Internal error: Unknown type of 3-way switch")
            End If

            If (KierunekPoCliknieciuZKierunkuZwrotnicy) Then

                If (Me.Status(0) = Statuses.Straight) Then

                    NewState0 = Statuses.NotStraight
                    NewState1 = Statuses.Straight
                Else

                    NewState0 = Statuses.Straight
                    NewState1 = Statuses.Straight
                End If
            Else

                NewState0 = Statuses.Straight
                If (Me.Status(1) = Statuses.Straight) Then

                    NewState1 = Statuses.NotStraight
                Else

                    NewState1 = Statuses.Straight
                End If
            End If
        Else
            ' Only A at Corner1_Top or Corner3_Right is handled, the two orientations the crossing
            ' constructor accepts. One half of the cell toggles slot 0 and the other toggles slot
            ' 1, leaving the other slot as it is. For example, with A at Corner1_Top and a
            ' 32-pixel cell, ClickY 20 (above 16) toggles slot 1.
            Dim PolowaSzerokosciObiektu As Integer = Me.Sheet.CellSizeInPixels \ 2
            Dim KierunekPoCliknieciuZKierunkuZwrotnicy As Boolean = True

            If (m_Rog1a = Corners.Corner1_Top) Then

                If (ClickY > PolowaSzerokosciObiektu) Then

                    KierunekPoCliknieciuZKierunkuZwrotnicy = False
                End If

            ElseIf m_Rog1a = Corners.Corner3_Right Then

                If (ClickX < PolowaSzerokosciObiektu) Then

                    KierunekPoCliknieciuZKierunkuZwrotnicy = False
                End If

            Else

                Throw New ApplicationException("Internal error: Unknown type of 3-way switch")
            End If

            If (KierunekPoCliknieciuZKierunkuZwrotnicy) Then

                If (Me.Status(0) = Statuses.Straight) Then

                    NewState0 = Statuses.NotStraight
                Else

                    NewState0 = Statuses.Straight
                End If
            Else

                If (Me.Status(1) = Statuses.Straight) Then

                    NewState1 = Statuses.NotStraight
                Else

                    NewState1 = Statuses.Straight
                End If
            End If
        End If

        Wykonaj_ZmienStany(NewState0, NewState1, False, Nothing, callback)
    End Sub


    ''' <summary>
    ''' Request for the single-argument ChangeSwitch overloads. Straight and NotStraight match
    ''' Statuses, and Change (100) toggles slot SwitchSubNo from its current status.
    ''' </summary>
    Public Class ChangeSwitchInfo
        Public Enum SwitchStates
            Straight = Statuses.Straight
            NotStraight = Statuses.NotStraight
            Change = 100
        End Enum

        Public SwitchState As SwitchStates

        Public SwitchSubNo As Integer

        Public Callback As EndOfJobCallback
    End Class

    ''' <summary>
    ''' Accepts the request as Object and casts it. Any argument that is not a ChangeSwitchInfo
    ''' makes the cast throw InvalidCastException.
    ''' </summary>
    Public Sub ChangeSwitch(ByVal info As Object)
        ChangeSwitch(CType(info, ChangeSwitchInfo))
    End Sub

    ''' <summary>
    ''' Resolves the requested state and starts a plain change without synch, route or server
    ''' context. The six-argument ChangeSwitch validates SwitchSubNo.
    ''' </summary>
    Public Sub ChangeSwitch(ByVal info As ChangeSwitchInfo)
        Dim NowyStan As Statuses

        Select Case info.SwitchState
            Case ChangeSwitchInfo.SwitchStates.NotStraight
                NowyStan = Statuses.NotStraight

            Case ChangeSwitchInfo.SwitchStates.Straight
                NowyStan = Statuses.Straight

            Case ChangeSwitchInfo.SwitchStates.Change
                If (Me.Status(info.SwitchSubNo) = Statuses.NotStraight) Then
                    NowyStan = Statuses.Straight
                Else
                    NowyStan = Statuses.NotStraight
                End If

            Case Else


                Throw New ApplicationException("Unknown new switch state: " & CType(info.SwitchState, String))
        End Select

        ChangeSwitch(NowyStan, info.SwitchSubNo, False, Nothing, info.Callback, Nothing)
    End Sub

    ''' <summary>
    ''' Answers in this order. It returns CanNot_Error when the switch shows an error and
    ''' IgnorujBlad is False, and CanNot_Wait while a timer or callback of a change is pending. It
    ''' returns CanNot when this cell is reserved by a route other than ReservedByRoute, or when any
    ''' other panel cell bound to the same system element as slot NrZwrotnicy is reserved that way
    ''' (-1 checks all slots). Otherwise the answer is Yes.
    ''' </summary>
    Public Overrides Function CanChangeState(ByVal IgnorujBlad As Boolean, ByVal NrZwrotnicy As Integer, ByVal ReservedByRoute As Route) As CanChangeState_Answer
        If Engine IsNot Nothing Then Engine.CheckMainThread()

        If (IgnorujBlad = False) AndAlso (Me.WarningShow = WarningTypes.JestBlad) Then

            Return CanChangeState_Answer.CanNot_Error
        End If
        If (ZmianaStanu_timerTimeout IsNot Nothing) OrElse (ZmianaStanu_timerWylacz IsNot Nothing) OrElse (ZmianaStanu_callback IsNot Nothing) Then

            Return CanChangeState_Answer.CanNot_Wait
        End If

        ' A reserved cell whose base default indexer entry 0 is Nothing counts as held by another
        ' route, so only the matching route passes.
        If (Me.Reservation_Status(0) <> Reservation_Statuses.Wolny) Then

            If (DirectCast(Me, CellBase)(0) Is Nothing) OrElse (DirectCast(Me, CellBase)(0).Route IsNot ReservedByRoute) Then

                Return CanChangeState_Answer.CanNot
            End If
        End If


        ' CellSubItemNo_1Base is 1-based, so slot 0 matches binds numbered 1 and slot 1 matches
        ' binds numbered 2.
        For Each Wiez As WiezSystemAPulpit In Me.BindList
            If (NrZwrotnicy = -1) OrElse (Wiez.CellSubItemNo_1Base - 1 = NrZwrotnicy) Then

                If (Wiez.ElementSystemu IsNot Nothing) Then

                    For Each wiez2signaler As WiezSystemAPulpit In Wiez.ElementSystemu.WieziDoElementowPulpitow

                        Dim elemsygnalizator = wiez2signaler.ElementPlansz
                        ' Cells other than this switch that share the bound system element are
                        ' checked too, so moving the element cannot disturb a cell that another
                        ' route holds.
                        If (elemsygnalizator IsNot Nothing) And _
                           (Not elemsygnalizator Is Me) AndAlso _
                           (TypeOf elemsygnalizator Is CellBase) Then

                            Dim cell2 As CellBase = DirectCast(elemsygnalizator, CellBase)
                            If cell2.Reservation_Status(0) <> Reservation_Statuses.Wolny Then

                                If (cell2(0) Is Nothing) OrElse (cell2(0).Route IsNot ReservedByRoute) Then

                                    Return CanChangeState_Answer.CanNot
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next

        Return CanChangeState_Answer.Yes
    End Function

    ''' <summary>
    ''' Starts one slot change; it must run on the main thread and accepts only slots 0 and 1 and
    ''' the two Statuses. In remote mode, a local request is only forwarded to the server with the
    ''' Przelaczamy warning shown, and the status changes when the echo arrives with a ServerCtx
    ''' from the remote server. Locally, the change is checked, the bound devices are driven and one
    ''' timer is armed, and FeedbackFromDCCItem or PokazBlad finishes the change and calls callback.
    ''' </summary>
    Public Sub ChangeSwitch(ByVal NowyStan As Statuses, ByVal NrZwrotnicy As Integer, ByVal SynchStanu As Boolean, ByVal ReservedByRoute As Route, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        If Engine IsNot Nothing Then Engine.CheckMainThread()

        If (NrZwrotnicy <> 0) AndAlso (NrZwrotnicy <> 1) Then

            Throw New ArgumentException("Wrong switch number")
        End If
        If (NowyStan <> Statuses.Straight) AndAlso (NowyStan <> Statuses.NotStraight) Then

            Throw New ArgumentException("Wrong switch new state")
        End If

        If (Engine.isRemoteMode) Then

            If (ServerCtx Is Nothing) OrElse (Not ServerCtx.isFromRemoteServer) Then

                Me.WarningShow = WarningTypes.Przelaczamy
                Redraw(Nothing)

                Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage( _
                                        IRemoteClient.ClientToServerMessage.Operations.ChangeSwitch, Me, NrZwrotnicy, NowyStan, callback))
            Else

                ' The server echo applies the status directly, clears the warning and notifies
                ' like a local change, but passes no ServerCtx to OnStateChange.
                m_Status(NrZwrotnicy) = NowyStan
                Me.WarningShow = WarningTypes.BrakBledu
                Redraw(Nothing)
                If (callback IsNot Nothing) Then callback.CallCallback()

                OnStateChange(Me, NrZwrotnicy, Nothing, Nothing)
            End If

        Else

            ' Only one local change may be pending, because ZmianaStanu_callback, ParamStanu and
            ' the timers hold a single change. Wykonaj_ZmienStany chains the slots to respect
            ' this.
            If ZmianaStanu_callback IsNot Nothing Then

                Throw New ApplicationException("ZmianaStanu_callback is not null!")
            End If

            ' When the target is already set and no synch is asked, callback is called at once and
            ' nothing is sent to the devices.
            If (NowyStan <> Status(NrZwrotnicy)) Or (SynchStanu) Then

                ' IgnorujBlad is True, so an earlier error does not block a retry. Any answer
                ' other than Yes throws here instead of reaching callback.
                If (CanChangeState(True, NrZwrotnicy, ReservedByRoute) <> CanChangeState_Answer.Yes) Then

                    Throw New ApplicationException( _
                        String.Format(My.Resources.PlanszaZwrotnica_CantChange, Me.ToString()))
                End If
                ' Stored before the devices are driven, so from here on CanChangeState answers
                ' CanNot_Wait and a second ChangeSwitch throws.
                ZmianaStanu_callback = callback

                If (BindList.Count = 0) Then
                    'zwrotnica nie ma wiedzy, nie ma wiezy -> nie steruje nikt
                    ' przelaczamy ja od razu
                    m_Status(NrZwrotnicy) = NowyStan
                    Me.WarningShow = WarningTypes.BrakBledu
                    Redraw(Nothing)

                    ' Cleared before the callback runs, so the callback may start the next slot
                    ' without hitting the pending-change guard.
                    ZmianaStanu_callback = Nothing
                    If (callback IsNot Nothing) Then callback.CallCallback()

                    OnStateChange(Me, NrZwrotnicy, Nothing, ServerCtx)

                    Exit Sub
                End If

                ' The expected state is stored in device polarity; for example, with ViceVersa
                ' set, a NotStraight target is stored as Straight.
                Dim NoweParametry As ParametryStanu = New ParametryStanu(Me)
                NoweParametry.ZmianaStanu_NrZwrotnicy = NrZwrotnicy
                NoweParametry.ZmianaStanu_OczekiwanyStan = CInt(OdwrocStan(NrZwrotnicy, NowyStan))
                NoweParametry.ZmianaStanu_SynchStanu = SynchStanu
                NoweParametry.ZmianaStanu_ServerCtx = ServerCtx

                Dim czasPrzelaczenia As Long = SwitchingTime(NrZwrotnicy)
                Dim czasAwarii As Long = ErrorTime(NrZwrotnicy)
                Dim wiez_rozp_Przelaczenie As WiezSystemAPulpit = Nothing

                ' Each bind of this slot that applies is driven. An UrzadzenieProsto or
                ' UrzadzenieWBok bind is driven only when it is the output for the expected state,
                ' and it receives 1 (CInt of NotStraight) with the flag True. A Dekoder bind
                ' receives the expected state itself. Errors from these calls reach PokazBlad
                ' through callback_checkerr.
                For Each Wiez As WiezSystemAPulpit In Me.BindList
                    If (Wiez.CellSubItemNo_1Base - 1 = NrZwrotnicy) Then
                        Dim CzyMuszeZmienicStan As Boolean = False

                        If (Wiez.bindtype = RodzajeWiezi.UrzadzenieProsto) AndAlso _
                           (NoweParametry.ZmianaStanu_OczekiwanyStan = CInt(Statuses.Straight)) Then

                            Wiez.ElementSystemu.ZmianaStanu(CInt(Statuses.NotStraight), True, Wiez, Me, SynchStanu, New EndOfJobCallback(New EndOfJobCallback.CallbackDelegate(AddressOf callback_checkerr), Engine.SynchContx))
                            CzyMuszeZmienicStan = True
                        ElseIf (Wiez.bindtype = RodzajeWiezi.UrzadzenieWBok) AndAlso _
                            (NoweParametry.ZmianaStanu_OczekiwanyStan = CInt(Statuses.NotStraight)) Then

                            Wiez.ElementSystemu.ZmianaStanu(CInt(Statuses.NotStraight), True, Wiez, Me, SynchStanu, New EndOfJobCallback(New EndOfJobCallback.CallbackDelegate(AddressOf callback_checkerr), Engine.SynchContx))
                            CzyMuszeZmienicStan = True
                        ElseIf (Wiez.bindtype = RodzajeWiezi.Dekoder) Then

                            Wiez.ElementSystemu.ZmianaStanu(NoweParametry.ZmianaStanu_OczekiwanyStan, True, Wiez, Me, SynchStanu, New EndOfJobCallback(New EndOfJobCallback.CallbackDelegate(AddressOf callback_checkerr), Engine.SynchContx))
                            CzyMuszeZmienicStan = True
                        End If

                        ' A time of 0 is replaced by the defaults of the acting bind's system, so
                        ' the first acting bind decides. wiez_rozp_Przelaczenie ends as the last
                        ' acting bind, which selects where the Przelaczamy warning is shown.
                        If CzyMuszeZmienicStan Then
                            'uruchom
                            If (czasPrzelaczenia = 0) Then czasPrzelaczenia = Wiez.ElementSystemu.System.CzasPrzelaczenia
                            If (czasAwarii = 0) Then czasAwarii = Wiez.ElementSystemu.System.CzasAwarii

                            wiez_rozp_Przelaczenie = Wiez
                        End If

                    End If
                Next

                ' Tested again after the device calls. If the status already reached the target
                ' during those calls and no synch is asked, no timer is armed and ParamStanu stays
                ' unset.
                If (SynchStanu) Or (NowyStan <> Status(NrZwrotnicy)) Then
                    Me.PokazBladWgWiezi(wiez_rozp_Przelaczenie, WarningTypes.Przelaczamy)
                    Redraw(Nothing)
                    ParamStanu = NoweParametry

                    ' A non-negative switching time arms the timer that ends in
                    ' minalCzas_Wylaczenie and autofeedback. A negative time, as set for the
                    ' feedback DCC kinds, arms only a timeout of czasAwarii ms that ends in
                    ' minalCzas_Timeout. For example, SwitchingTime -1 with ErrorTime 0 waits the
                    ' system's CzasAwarii for real feedback.
                    If (czasPrzelaczenia >= 0) Then
                        ZmianaStanu_timerWylacz = New Timer.TimerWpis(Timer.TimerWpis.FlagList.Normal)
                        AddHandler ZmianaStanu_timerWylacz.MinalCzas, AddressOf minalCzas_Wylaczenie
                        Me.Sheet.Engine.Timer.Dodaj(ZmianaStanu_timerWylacz, TimeSpan.FromMilliseconds(czasPrzelaczenia))
                    Else
                        ZmianaStanu_timerTimeout = New Timer.TimerWpis(Timer.TimerWpis.FlagList.Normal)
                        AddHandler ZmianaStanu_timerTimeout.MinalCzas, AddressOf minalCzas_Timeout
                        Me.Sheet.Engine.Timer.Dodaj(ZmianaStanu_timerTimeout, TimeSpan.FromMilliseconds(czasAwarii))
                    End If
                End If
            Else

                If (callback IsNot Nothing) Then callback.CallCallback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Completion of each device call made by ChangeSwitch. A reported exception fails the pending
    ''' change through PokazBlad; success is ignored, because feedback or the timers complete the
    ''' change.
    ''' </summary>
    Private Sub callback_checkerr(ByVal ret As Object, ByVal callback As EndOfJobCallback)
        If (callback IsNot Nothing) AndAlso (callback.WasException IsNot Nothing) Then

            PokazBlad(callback.WasException)
        End If
    End Sub

    ''' <summary>
    ''' When the switching time elapses, the pending parameters are taken out of ParamStanu, and
    ''' every acting bind of the slot is asked for autofeedback with that ParametryStanu object.
    ''' ParamStanu is already Nothing by then, so FeedbackFromDCCItem finds the change only if that
    ''' object comes back as par0. A timer exception, or no pending change, ends the method quietly.
    ''' </summary>
    Private Sub minalCzas_Wylaczenie(ByVal param As Timer.TimerWpis, ByVal WasException As System.Exception)
        CzyscTimery()
        If (WasException IsNot Nothing) Then Exit Sub

        Dim param2 As ParametryStanu = ParamStanu
        ParamStanu = Nothing
        If (param2 Is Nothing) Then
            Exit Sub
        End If

        Dim NrZwrotnicy As Integer = param2.ZmianaStanu_NrZwrotnicy
        Dim OczekiwanyStan As Integer = param2.ZmianaStanu_OczekiwanyStan

        For Each Wiez As WiezSystemAPulpit In Me.BindList
            If (Wiez.CellSubItemNo_1Base - 1 = NrZwrotnicy) Then

                If (Wiez.BindType = RodzajeWiezi.UrzadzenieProsto) AndAlso _
                   (OczekiwanyStan = CInt(Statuses.Straight)) Then

                    Wiez.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, param2)
                ElseIf (Wiez.BindType = RodzajeWiezi.UrzadzenieWBok) AndAlso _
                    (OczekiwanyStan = CInt(Statuses.NotStraight)) Then

                    Wiez.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, param2)
                ElseIf (Wiez.BindType = RodzajeWiezi.Dekoder) Then

                    Wiez.ElementSystemu.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.Autofeedback, param2)
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' No feedback arrived within the error time: the timers are cleared and the change fails
    ''' through PokazBlad with a Timeout error naming the switch. Rozlacz also calls it, with both
    ''' arguments Nothing.
    ''' </summary>
    Private Sub minalCzas_Timeout(ByVal param As Timer.TimerWpis, ByVal WasException As Exception)
        Me.CzyscTimery()
        If (WasException IsNot Nothing) Then Exit Sub

        Dim ex As Exception = New ApplicationException(Me.ToString & ": Timeout")
        PokazBlad(ex)
    End Sub

    ''' <summary>
    ''' Fails the pending change. It takes ParamStanu, or only logs the error when there is none. It
    ''' sends 0 to each acting UrzadzenieProsto or UrzadzenieWBok output and resends the expected
    ''' state to a Dekoder with the flag False. It then shows JestBlad and hands ex to the stored
    ''' callback and to OnStateChange, leaving the status unchanged.
    ''' </summary>
    Private Sub PokazBlad(ByVal ex As Exception)
        Dim param2 As ParametryStanu = ParamStanu
        ParamStanu = Nothing
        If (param2 Is Nothing) Then
            ' jest juz "wylaczone"
            If Me.Engine IsNot Nothing Then Me.Engine.Log_Exception(ex, Me.Name)
            Exit Sub
        End If

        Dim NrZwrotnicy As Integer = param2.ZmianaStanu_NrZwrotnicy
        Dim OczekiwanyStan As Integer = param2.ZmianaStanu_OczekiwanyStan

        Dim Wiez_Przelaczenie As WiezSystemAPulpit = Nothing
        For Each Wiez As WiezSystemAPulpit In Me.BindList
            If (Wiez.CellSubItemNo_1Base - 1 = NrZwrotnicy) Then

                If (Wiez.BindType = RodzajeWiezi.UrzadzenieProsto) AndAlso _
                   (OczekiwanyStan = CInt(Statuses.Straight)) Then

                    Wiez.ElementSystemu.ZmianaStanu(CInt(Statuses.Straight), True, Wiez, Me, param2.ZmianaStanu_SynchStanu, Nothing)
                    Wiez_Przelaczenie = Wiez
                ElseIf (Wiez.BindType = RodzajeWiezi.UrzadzenieWBok) AndAlso _
                    (OczekiwanyStan = CInt(Statuses.NotStraight)) Then

                    Wiez.ElementSystemu.ZmianaStanu(CInt(Statuses.Straight), True, Wiez, Me, param2.ZmianaStanu_SynchStanu, Nothing)
                    Wiez_Przelaczenie = Wiez
                ElseIf (Wiez.BindType = RodzajeWiezi.Dekoder) Then


                    Wiez.ElementSystemu.ZmianaStanu(CInt(OczekiwanyStan), False, Wiez, Me, param2.ZmianaStanu_SynchStanu, Nothing)
                    Wiez_Przelaczenie = Wiez
                End If

            End If
        Next

        Me.PokazBladWgWiezi(Wiez_Przelaczenie, WarningTypes.JestBlad)
        Redraw(Nothing)

        ' The stored callback is taken and cleared before it is called, so a new ChangeSwitch
        ' started from inside the callback passes the pending-change check.
        Dim callback As EndOfJobCallback = ZmianaStanu_callback
        ZmianaStanu_callback = Nothing
        If (callback IsNot Nothing) Then callback.CallCallback(Nothing, ex)

        OnStateChange(Me, NrZwrotnicy, ex, Nothing)
    End Sub


    ''' <summary>
    ''' Turns a report Stan from bind wiez into a logical status for that bind's slot. When the
    ''' report is accepted, it stores the status and completes a matching pending change. Must run
    ''' on the main thread.
    ''' </summary>
    Public Overrides Sub FeedbackFromDCCItem(ByVal Stan As Integer, _
                                             ByVal wiez As WiezSystemAPulpit, _
                                             ByVal powod As IBindToDCCItem.FeedbackReason, _
                                             ByVal elem As SystemElementBaza, _
                                             ByVal par0 As Object)
        If (Engine IsNot Nothing) Then Engine.CheckMainThread()

        Dim OczekiwanyStan As Boolean = False
        Dim SynchStanu As Boolean
        ' Starts from the slot's current status, so a report the mapping below does not treat as a
        ' position leaves the status as it is.
        Dim NowyStan As Statuses = Status(wiez.CellSubItemNo_1Base - 1)

        ' Dekoder and the kinds in the final branch read nonzero as NotStraight and 0 as Straight,
        ' and OneFeedback_Straight reads them the other way round. The single-position kinds act
        ' only on nonzero, so a Stan of 0 from them is ignored. For example, OneFeedback_Straight
        ' with Stan 0 gives NotStraight, which OdwrocStan then swaps if ViceVersa is set.
        If (wiez.BindType = RodzajeWiezi.Dekoder) Then

            If (Stan <> 0) Then

                NowyStan = Statuses.NotStraight
                OczekiwanyStan = True
            Else

                NowyStan = Statuses.Straight
                OczekiwanyStan = True
            End If
            NowyStan = OdwrocStan(wiez.CellSubItemNo_1Base - 1, NowyStan)
        ElseIf (wiez.bindtype = RodzajeWiezi.FeedbackProsto) Or _
            (wiez.bindtype = RodzajeWiezi.UrzadzenieProsto) Then

            If (Stan <> 0) Then

                NowyStan = Statuses.Straight
                OczekiwanyStan = True
            End If
            NowyStan = OdwrocStan(wiez.CellSubItemNo_1Base - 1, NowyStan)
        ElseIf (wiez.bindtype = RodzajeWiezi.FeedbackWBok) Or _
            (wiez.bindtype = RodzajeWiezi.UrzadzenieWBok) Then

            If (Stan <> 0) Then

                NowyStan = Statuses.NotStraight
                OczekiwanyStan = True
            End If
            NowyStan = OdwrocStan(wiez.CellSubItemNo_1Base - 1, NowyStan)
        ElseIf (wiez.bindtype = RodzajeWiezi.OneFeedback_Straight) Then

            If (Stan <> 0) Then

                NowyStan = Statuses.Straight
            Else

                NowyStan = Statuses.NotStraight
            End If

            OczekiwanyStan = True
            NowyStan = OdwrocStan(wiez.CellSubItemNo_1Base - 1, NowyStan)
        Else

            If (Stan <> 0) Then

                NowyStan = Statuses.NotStraight
            Else

                NowyStan = Statuses.Straight
            End If

            OczekiwanyStan = True
            NowyStan = OdwrocStan(wiez.CellSubItemNo_1Base - 1, NowyStan)
        End If

        ' A ParametryStanu passed back in par0 for this switch takes priority over ParamStanu,
        ' which minalCzas_Wylaczenie has already cleared when its autofeedback arrives.
        Dim p As ParametryStanu
        If (par0 IsNot Nothing) AndAlso (TypeOf par0 Is ParametryStanu) AndAlso _
           (CType(par0, ParametryStanu).elem Is Me) Then

            p = CType(par0, ParametryStanu)
        Else

            p = ParamStanu
        End If

        ' While a timer runs, a report on the pending slot from an output or Dekoder bind is
        ' dropped, unless it is autofeedback or the slot's DCC kind is Zwrotnica_DekAkc_ZFB.
        ' Feedback-input binds always count. For example, a Dekoder report during the switching
        ' timer of a Zwrotnica_Zwrotnica slot is dropped, and the timer's autofeedback later
        ' completes the change.
        If (ZmianaStanu_timerTimeout IsNot Nothing) OrElse _
           (ZmianaStanu_timerWylacz IsNot Nothing) Then

            If (p IsNot Nothing) AndAlso _
               (wiez.CellSubItemNo_1Base - 1 = p.ZmianaStanu_NrZwrotnicy) AndAlso _
               (wiez.bindtype <> RodzajeWiezi.FeedbackProsto) AndAlso _
               (wiez.bindtype <> RodzajeWiezi.FeedbackWBok) AndAlso _
               (wiez.bindtype <> RodzajeWiezi.OneFeedback_Straight) AndAlso _
               (wiez.bindtype <> RodzajeWiezi.OneFeedback_NotStraight) AndAlso _
               (powod <> IBindToDCCItem.FeedbackReason.Autofeedback) AndAlso _
               (RodzajDCC(p.ZmianaStanu_NrZwrotnicy) <> RodzajeDCC.Zwrotnica_DekAkc_ZFB) Then

                OczekiwanyStan = False
            End If
        End If

        If (OczekiwanyStan) Then

            Dim msgzwrotnica As Boolean = True
            Dim wiez_rozp_Przelaczenie As WiezSystemAPulpit = Nothing

            ' For the pending slot, p's expected state is turned back into logical polarity by
            ' OdwrocStan, which is its own inverse. On a mismatch the status is still stored
            ' below, but the callback and OnStateChange are skipped. On a match, the timers and
            ' ParamStanu are cleared and the acting binds are reset the way PokazBlad resets them.
            If (p IsNot Nothing) Then

                If (wiez.CellSubItemNo_1Base - 1 = p.ZmianaStanu_NrZwrotnicy) Then
                    If (NowyStan <> OdwrocStan(p.ZmianaStanu_NrZwrotnicy, CType(p.ZmianaStanu_OczekiwanyStan, Statuses))) Then

                        msgzwrotnica = False
                    Else

                        SynchStanu = p.ZmianaStanu_SynchStanu
                        CzyscTimery()

                        If (p Is ParamStanu) Then
                            ParamStanu = Nothing
                        End If

                        For Each Wiez2 As WiezSystemAPulpit In Me.BindList
                            If (Wiez2.CellSubItemNo_1Base - 1 = p.ZmianaStanu_NrZwrotnicy) Then
                                If (Wiez2.BindType = RodzajeWiezi.UrzadzenieProsto) AndAlso _
                                    (p.ZmianaStanu_OczekiwanyStan = CInt(Statuses.Straight)) Then

                                    Wiez2.ElementSystemu.ZmianaStanu(CInt(Statuses.Straight), True, Wiez2, Me, SynchStanu, Nothing)
                                    wiez_rozp_Przelaczenie = Wiez2
                                ElseIf (Wiez2.BindType = RodzajeWiezi.UrzadzenieWBok) AndAlso _
                                    (p.ZmianaStanu_OczekiwanyStan = CInt(Statuses.NotStraight)) Then

                                    Wiez2.ElementSystemu.ZmianaStanu(CInt(Statuses.Straight), True, Wiez2, Me, SynchStanu, Nothing)
                                    wiez_rozp_Przelaczenie = Wiez2
                                ElseIf (Wiez2.BindType = RodzajeWiezi.Dekoder) Then

                                    Wiez2.ElementSystemu.ZmianaStanu(CInt(p.ZmianaStanu_OczekiwanyStan), False, Wiez2, Me, SynchStanu, Nothing)
                                    wiez_rozp_Przelaczenie = Wiez2
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            ' The callback and OnStateChange run only together with an actual status change or a
            ' synched one; an unchanged status without synch ends the method here.
            If (NowyStan <> Status(wiez.CellSubItemNo_1Base - 1)) Or (SynchStanu) Then

                m_Status(wiez.CellSubItemNo_1Base - 1) = NowyStan
                ' A status change while a block holds this cell's reservation stops that block's
                ' current train. It is marked as an error when the block's train status is not
                ' StopOrMissing.
                If (Reservation_Status(0) <> Reservation_Statuses.Wolny) AndAlso _
                    (Reservation_Status(0) <> Reservation_Statuses.WstepnaRezerwacja) AndAlso _
                    (Reservation_ByBlock(0) IsNot Nothing) Then

                    ' cell caught by Block
                    If (Reservation_ByBlock(0).CurrentTrainStatus <> Block.TrainStatuses.StopOrMissing) Then

                        PokazBladWgWiezi(wiez_rozp_Przelaczenie, WarningTypes.JestBlad)
                    Else

                        PokazBladWgWiezi(wiez_rozp_Przelaczenie, WarningTypes.BrakBledu)
                    End If

                    With Reservation_ByBlock(0)
                        If (.CurrentTrain IsNot Nothing) Then

                            .CurrentTrain.StopTrain(True)
                        End If
                    End With
                Else

                    PokazBladWgWiezi(wiez_rozp_Przelaczenie, WarningTypes.BrakBledu)
                End If

                Redraw(Nothing)

                ' msgzwrotnica stays True when no change is pending, so unsolicited feedback also
                ' calls any stored callback and runs OnStateChange, passing p's ServerCtx when p
                ' exists.
                If (msgzwrotnica) Then

                    Dim callback As EndOfJobCallback = ZmianaStanu_callback
                    ZmianaStanu_callback = Nothing
                    If callback IsNot Nothing Then callback.CallCallback()

                    If (p Is Nothing) Then
                        OnStateChange(Me, wiez.CellSubItemNo_1Base - 1, Nothing, Nothing)
                    Else
                        OnStateChange(Me, wiez.CellSubItemNo_1Base - 1, Nothing, p.ZmianaStanu_ServerCtx)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unhooks and removes both timers, so no late MinalCzas reaches this switch. CanChangeState
    ''' treats a set timer field as a pending change, so the timeout, switching-time and
    ''' matching-feedback paths all call this first.
    ''' </summary>
    Private Sub CzyscTimery()
        If ZmianaStanu_timerTimeout IsNot Nothing Then

            RemoveHandler ZmianaStanu_timerTimeout.MinalCzas, AddressOf minalCzas_Timeout
            Me.Sheet.Engine.Timer.Usun(ZmianaStanu_timerTimeout)
            ZmianaStanu_timerTimeout = Nothing
        End If

        If ZmianaStanu_timerWylacz IsNot Nothing Then

            RemoveHandler ZmianaStanu_timerWylacz.MinalCzas, AddressOf minalCzas_Wylaczenie
            Me.Sheet.Engine.Timer.Usun(ZmianaStanu_timerWylacz)
            ZmianaStanu_timerWylacz = Nothing
        End If
    End Sub

    ''' <summary>
    ''' State of the single pending change. ChangeSwitch sets at most one of the two timers,
    ''' ZmianaStanu_callback holds the caller to notify, and ParamStanu holds the change's
    ''' ParametryStanu. CzyscTimery, PokazBlad and FeedbackFromDCCItem clear them.
    ''' </summary>
    Private ZmianaStanu_timerTimeout As Timer.TimerWpis
    Private ZmianaStanu_timerWylacz As Timer.TimerWpis
    Private ZmianaStanu_callback As EndOfJobCallback
    Private ParamStanu As ParametryStanu

    ''' <summary>
    ''' Maps between the logical status and device polarity for slot NrOd0: unchanged without
    ''' ViceVersa, swapped with it. Applying it twice returns the input, which lets
    ''' FeedbackFromDCCItem compare a report against the device-side expected state.
    ''' </summary>
    Private Function OdwrocStan(ByVal NrOd0 As Integer, ByVal Stan As Statuses) As Statuses
        If m_ViceVersa(NrOd0) Then

            If Stan = Statuses.Straight Then

                Return Statuses.NotStraight
            Else

                Return Statuses.Straight
            End If
        ElseIf Stan = Statuses.Straight Then

            Return Statuses.Straight
        Else

            Return Statuses.NotStraight
        End If
    End Function

    ''' <summary>
    ''' Draws the leg set by the current statuses through the centre and the other legs cut short.
    ''' Crossings also get thin lines in the frame pen for each diagonal the slip type keeps. The
    ''' name is written at the bottom left and KeyName, when given, at the top left.
    ''' </summary>
    Public Overrides Sub HandleOnDraw(ByVal par As Sheet_DrawParam, ByVal wnetrze As System.Drawing.Rectangle, ByVal KeyName As String)
        If (m_Type = Types.Normal) Then

            If (Status(0) = Statuses.Straight) Then

                Rysuj_Kreska(par, wnetrze, m_Rog1a, m_Rog1b, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1c, m_Rog1b)
            Else

                Rysuj_Kreska(par, wnetrze, m_Rog1a, m_Rog1c, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1b, m_Rog1c)
            End If
        ElseIf (Type = Types.TreeWay) Then

            If (Status(0) = Statuses.NotStraight) Then

                Rysuj_Kreska(par, wnetrze, m_Rog1a, m_Rog1c, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1b, m_Rog1c)
                Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1d, m_Rog1b)
            ElseIf (Status(1) = Statuses.Straight) Then

                Rysuj_Kreska(par, wnetrze, m_Rog1a, m_Rog1b, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1c, m_Rog1b)
                Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1d, m_Rog1b)
            Else
                Rysuj_Kreska(par, wnetrze, m_Rog1a, m_Rog1d, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1b, m_Rog1d)
                Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1c, m_Rog1b)
            End If
        ElseIf (Type = Types.CrossSwitch_1Motor) Or (Type = Types.CrossSwitch_2Motors) Then

            Dim p(1) As Point
            Dim pen_slip As New Pen(Me.Sheet.Engine.Parameters.Tor_Ramka)

            Dim pendown As Boolean
            ' pendown comes from the same orientation test as the slip methods, whether C is one
            ' step after A, and every Rog2Point call below receives it.
            If (CInt(m_Rog1a) + 1) Mod 8 = CInt(m_Rog1c) Then
                pendown = False
            Else
                pendown = True
            End If

            If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogAD()) Then

                Dim x, y As Integer
                ' The two ends of each diagonal are offset by half the line width in opposite
                ' directions.
                Rog2Point(m_Rog1a, wnetrze, x, y, -par.HalfLineWidth, 0, pendown)
                p(0).X = x : p(0).Y = y
                Rog2Point(m_Rog1d, wnetrze, x, y, par.HalfLineWidth, 0, pendown)
                p(1).X = x : p(1).Y = y
                par.g.DrawLine(pen_slip, p(0), p(1))
            End If

            If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogCB()) Then

                Dim x, y As Integer
                Rog2Point(m_Rog1c, wnetrze, x, y, par.HalfLineWidth, 0, pendown)
                p(0).X = x : p(0).Y = y
                Rog2Point(m_Rog1b, wnetrze, x, y, -par.HalfLineWidth, 0, pendown)
                p(1).X = x : p(1).Y = y
                par.g.DrawLine(pen_slip, p(0), p(1))
            End If

            If (Type = Types.CrossSwitch_1Motor) Then

                ' In Straight, both straight legs are drawn full. When Drawing_IsSelected(C, D)
                ' holds, C–D is drawn last and so ends up on top; otherwise A–B does.
                If (Me.Status(0) = Statuses.Straight) Then

                    If (Drawing_IsSelected(Me.m_Rog1c, Me.m_Rog1d)) Then

                        Rysuj_Kreska(par, wnetrze, Me.m_Rog1a, Me.m_Rog1b, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                        Rysuj_Kreska(par, wnetrze, Me.m_Rog1c, Me.m_Rog1d, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                    Else

                        Rysuj_Kreska(par, wnetrze, Me.m_Rog1c, Me.m_Rog1d, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                        Rysuj_Kreska(par, wnetrze, Me.m_Rog1a, Me.m_Rog1b, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                    End If
                Else

                    ' In NotStraight, the straight legs shrink to thin frame-pen lines, and the
                    ' diagonals the slip type allows are drawn in NaSkroty mode.
                    Dim x, y As Integer
                    Rog2Point(m_Rog1a, wnetrze, x, y, 0, 0, pendown)
                    p(0).X = x : p(0).Y = y
                    Rog2Point(m_Rog1b, wnetrze, x, y, 0, 0, pendown)
                    p(1).X = x : p(1).Y = y
                    par.g.DrawLine(pen_slip, p(0), p(1))

                    Rog2Point(m_Rog1c, wnetrze, x, y, 0, 0, pendown)
                    p(0).X = x : p(0).Y = y
                    Rog2Point(m_Rog1d, wnetrze, x, y, 0, 0, pendown)
                    p(1).X = x : p(1).Y = y
                    par.g.DrawLine(pen_slip, p(0), p(1))

                    If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogAD()) Then
                        Rysuj_Kreska(par, wnetrze, Me.m_Rog1a, Me.m_Rog1d, True, Rysuj_Kreska_Tryb.NaSkroty)
                    End If

                    If (Type2 = Types2.Normal) OrElse (Type2_IsSlip_RogCB()) Then
                        Rysuj_Kreska(par, wnetrze, Me.m_Rog1b, Me.m_Rog1c, True, Rysuj_Kreska_Tryb.NaSkroty)
                    End If
                End If
            Else

                ' Each of the four slot combinations draws its leg through the centre and trims
                ' the others, pairing states and legs as Chodzenie_ZWejDoWyjscia does.
                If (Status(0) = Statuses.Straight) And (Status(1) = Statuses.Straight) Then

                    Rysuj_Kreska(par, wnetrze, m_Rog1a, m_Rog1b, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                    Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1d, m_Rog1b)
                    Rysuj_KreskaObcieta(par, wnetrze, m_Rog1b, m_Rog1c, m_Rog1a)
                ElseIf (Status(0) = Statuses.Straight) And (Status(1) = Statuses.NotStraight) Then

                    Rysuj_Kreska(par, wnetrze, m_Rog1a, m_Rog1d, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                    Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1b, m_Rog1d)
                    Rysuj_KreskaObcieta(par, wnetrze, m_Rog1b, m_Rog1c, m_Rog1a)
                ElseIf (Status(0) = Statuses.NotStraight) And (Status(1) = Statuses.Straight) Then

                    Rysuj_Kreska(par, wnetrze, m_Rog1c, m_Rog1b, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                    Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1d, m_Rog1b)
                    Rysuj_KreskaObcieta(par, wnetrze, m_Rog1b, m_Rog1a, m_Rog1c)
                Else

                    Rysuj_Kreska(par, wnetrze, m_Rog1c, m_Rog1d, True, Rysuj_Kreska_Tryb.PrzezSrodek)
                    Rysuj_KreskaObcieta(par, wnetrze, m_Rog1a, m_Rog1b, m_Rog1d)
                    Rysuj_KreskaObcieta(par, wnetrze, m_Rog1b, m_Rog1a, m_Rog1c)
                End If
            End If
            pen_slip.Dispose()
        Else

            Throw New ApplicationException("Unknown type!")
        End If

        ' The font and brush are created on every draw and disposed at the end of it.
        Dim cz_font As New Font("Arial", par.FontSize)
        Dim cz As New System.Drawing.SolidBrush(Color.Black)

        If KeyName IsNot Nothing Then
            par.g.DrawString(KeyName, cz_font, cz, wnetrze.X, wnetrze.Y)
        End If
        par.g.DrawString(Name, cz_font, cz, wnetrze.X, wnetrze.Bottom - cz_font.Height)
        cz.Dispose()
        cz_font.Dispose()
    End Sub

    ''' <summary>
    ''' Pairs a DCC kind with its localized name. ToString returns the name, so the item appears as
    ''' that text wherever it is converted to a string.
    ''' </summary>
    Public Structure RodzajeDCC_Item
        Public Rodzaj As RodzajeDCC
        Public Nazwa As String

        Public Overrides Function ToString() As String
            Return Me.Nazwa
        End Function
    End Structure

    ''' <summary>
    ''' Pairs a bind kind with its localized name, and ToString returns the name.
    ''' </summary>
    Public Structure RodzajeWiezi_Item
        Public mRodzajWiezi As RodzajeWiezi
        Public mNazwa As String

        Public Overrides Function ToString() As String
            Return Me.mNazwa
        End Function
    End Structure

    ''' <summary>
    ''' Localized display name for each DCC kind; an unlisted value gives an empty string.
    ''' </summary>
    Public Shared Function RodzajeDCC_Opis(ByVal t As RodzajeDCC) As String
        Select Case t
            Case RodzajeDCC.Zwrotnica_Zwrotnica

                Return My.Resources.DCCItemName_SwitchDecoder

            Case RodzajeDCC.Zwrotnica_DekAkc_BezFB

                Return My.Resources.DCCItemName_AccessoryDecoder

            Case RodzajeDCC.Zwrotnica_DekAkc_ZFB

                Return My.Resources.DCCItemName_AccessoryDecoderFeedback

            Case RodzajeDCC.Zwrotnica_DekAkc_BezFB_FB

                Return My.Resources.DCCItemname_AccessoryDekoderAndFeedback

            Case RodzajeDCC.Zwrotnica_DekAkc_JedenFB_Prosto

                Return My.Resources.DCCItemName_AccessoryDecoderOneFeed_Straight

            Case RodzajeDCC.Zwrotnica_DekAkc_JedenFB_WBok

                Return My.Resources.DCCItemName_AccessoryDecoderOneFeed_NotStraight

            Case Else

                Return ""
        End Select
    End Function

    ''' <summary>
    ''' All six DCC kinds in declaration order with their names. A new list is built on each call,
    ''' so callers may remove entries from it.
    ''' </summary>
    Public Shared Function RodzajeDCC_Lista() As List(Of RodzajeDCC_Item)
        Return New List(Of Switch.RodzajeDCC_Item) From { _
            New Switch.RodzajeDCC_Item() With {.Rodzaj = RodzajeDCC.Zwrotnica_Zwrotnica, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Zwrotnica_Zwrotnica)}, _
            New Switch.RodzajeDCC_Item() With {.Rodzaj = RodzajeDCC.Zwrotnica_DekAkc_BezFB, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Zwrotnica_DekAkc_BezFB)}, _
            New Switch.RodzajeDCC_Item() With {.Rodzaj = RodzajeDCC.Zwrotnica_DekAkc_ZFB, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Zwrotnica_DekAkc_ZFB)}, _
            New Switch.RodzajeDCC_Item() With {.Rodzaj = RodzajeDCC.Zwrotnica_DekAkc_BezFB_FB, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Zwrotnica_DekAkc_BezFB_FB)}, _
            New Switch.RodzajeDCC_Item() With {.Rodzaj = RodzajeDCC.Zwrotnica_DekAkc_JedenFB_Prosto, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Zwrotnica_DekAkc_JedenFB_Prosto)}, _
            New Switch.RodzajeDCC_Item() With {.Rodzaj = RodzajeDCC.Zwrotnica_DekAkc_JedenFB_WBok, .Nazwa = RodzajeDCC_Opis(RodzajeDCC.Zwrotnica_DekAkc_JedenFB_WBok)} _
        }

    End Function

    ''' <summary>
    ''' Keeps only the DCC kinds for which at least one of their bind kinds maps, for slot
    ''' NrPodelementu, to an item type that some engine system can offer new elements of. With no
    ''' systems, the full list is returned. The loop walks backwards so that RemoveAt never shifts
    ''' an entry not yet visited; for example, removing index 4 of six leaves indexes 0 to 3 in
    ''' place.
    ''' </summary>
    Public Function RodzajeDCC_ListaFiltrowana(ByVal NrPodelementu As Integer) As List(Of RodzajeDCC_Item)
        Dim lista = RodzajeDCC_Lista()
        If (Engine.Systemy.Count > 0) Then

            For i As Integer = lista.Count - 1 To 0 Step -1
                Dim ok As Boolean = False
                Dim RodzajeWiezi = RodzajeWiezi_Lista(lista(i).Rodzaj)
                For Each rodz In RodzajeWiezi
                    For Each s As SystemBaza In Me.Engine.Systemy
                        If (s.PodajListeNowychElementow(GetDccItemType(NrPodelementu, rodz.mRodzajWiezi)).Count > 0) Then

                            ok = True
                            Exit For
                        End If
                    Next
                    If (ok = True) Then Exit For
                Next
                If (ok = False) Then

                    lista.RemoveAt(i)
                End If
            Next
        End If
        Return lista
    End Function

    ''' <summary>
    ''' Maps a bind kind to the item type a system must provide: both outputs map to
    ''' DekoderUrzadzen, every feedback kind to InformacjaZwrotna, and Dekoder to DekoderZwrotnicy.
    ''' </summary>
    Public Overrides Function GetDccItemType(ByVal NrPodelementu As Integer, ByVal RodzajWiezi As Integer) As SystemBaza.DccItemTypes
        Select Case CType(RodzajWiezi, RodzajeWiezi)
            Case RodzajeWiezi.UrzadzenieProsto, RodzajeWiezi.UrzadzenieWBok

                Return SystemBaza.DccItemTypes.DekoderUrzadzen

            Case RodzajeWiezi.FeedbackProsto, RodzajeWiezi.FeedbackWBok, _
                 RodzajeWiezi.OneFeedback_Straight, RodzajeWiezi.OneFeedback_NotStraight

                Return SystemBaza.DccItemTypes.InformacjaZwrotna

            Case RodzajeWiezi.Dekoder

                Return SystemBaza.DccItemTypes.DekoderZwrotnicy
        End Select
    End Function

    ''' <summary>
    ''' Bind kinds between a slot and a system element. ChangeSwitch, PokazBlad and
    ''' FeedbackFromDCCItem branch on these values, and RodzajeWiezi_Lista decides which kinds each
    ''' DCC kind offers.
    ''' </summary>
    Public Enum RodzajeWiezi
        UrzadzenieProsto = 1
        UrzadzenieWBok = 2
        FeedbackProsto = 10
        FeedbackWBok = 11
        Dekoder = 20
        OneFeedback_Straight = 30
        OneFeedback_NotStraight = 31
    End Enum

    ''' <summary>
    ''' Bind kinds offered per DCC kind: one Dekoder for Zwrotnica_Zwrotnica, and both outputs for
    ''' the two plain accessory kinds. Zwrotnica_DekAkc_BezFB_FB adds both feedback inputs to the
    ''' outputs, and each single-feedback kind adds its one input. An unknown kind throws
    ''' NotSupportedException.
    ''' </summary>
    Public Shared Function RodzajeWiezi_Lista(ByVal r As RodzajeDCC) As RodzajeWiezi_Item()
        Dim ret() As RodzajeWiezi_Item

        Select Case r
            Case RodzajeDCC.Zwrotnica_Zwrotnica

                ReDim ret(0)

                ret(0).mRodzajWiezi = RodzajeWiezi.Dekoder
                ret(0).mNazwa = My.Resources.PlanszaZwrotnica_BindType_SwitchDecoder

            Case RodzajeDCC.Zwrotnica_DekAkc_BezFB, RodzajeDCC.Zwrotnica_DekAkc_ZFB

                ReDim ret(1)

                ret(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieProsto
                ret(0).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoStraight
                ret(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieWBok
                ret(1).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoFlank

            Case RodzajeDCC.Zwrotnica_DekAkc_BezFB_FB

                ReDim ret(3)

                ret(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieProsto
                ret(0).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoStraight
                ret(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieWBok
                ret(1).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoFlank
                ret(2).mRodzajWiezi = RodzajeWiezi.FeedbackProsto
                ret(2).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoStraight_FB
                ret(3).mRodzajWiezi = RodzajeWiezi.FeedbackWBok
                ret(3).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoFlank_FB

            Case RodzajeDCC.Zwrotnica_DekAkc_JedenFB_Prosto

                ReDim ret(2)

                ret(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieProsto
                ret(0).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoStraight
                ret(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieWBok
                ret(1).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoFlank
                ret(2).mRodzajWiezi = RodzajeWiezi.OneFeedback_Straight
                ret(2).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoStraight_FB

            Case RodzajeDCC.Zwrotnica_DekAkc_JedenFB_WBok

                ReDim ret(2)

                ret(0).mRodzajWiezi = RodzajeWiezi.UrzadzenieProsto
                ret(0).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoStraight
                ret(1).mRodzajWiezi = RodzajeWiezi.UrzadzenieWBok
                ret(1).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoFlank
                ret(2).mRodzajWiezi = RodzajeWiezi.OneFeedback_NotStraight
                ret(2).mNazwa = My.Resources.PlanszaZwrotnica_BindType_GoFlank_FB

            Case Else

                Throw New NotSupportedException("Internal error: Unknown type of DCC: " & r.ToString)
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Looks up the bind's kind among the kinds offered by its slot's DCC kind. A TreeWay prefixes
    ''' the 1-based slot number, for example "2: " for slot 1. A kind that is not offered gives the
    ''' prefix followed by "?".
    ''' </summary>
    Public Overrides Function GetBindName(ByVal w As WiezSystemAPulpit) As String
        Dim RodzajeWiezi = RodzajeWiezi_Lista(Me.RodzajDCC(w.CellSubItemNo_1Base - 1))

        Dim prefix As String = ""
        If (Type = Types.TreeWay) Then prefix = w.CellSubItemNo_1Base & ": "

        For Each rodzaj In RodzajeWiezi
            If (rodzaj.mRodzajWiezi = w.BindType) Then

                Return prefix & rodzaj.mNazwa
            End If
        Next
        Return prefix & "?"
    End Function

End Class
