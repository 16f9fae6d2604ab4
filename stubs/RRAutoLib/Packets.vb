' Stand-in for the third-party LocoNet library RRAutoLib.Loconet: the packet classes of the
' standard LocoNet opcodes that WelraTix's LocoNet driver sends and reads.
Namespace Loconet

    ''' <summary>OPC_GPON.</summary>
    Public Class PkSetPowerOn
        Inherits Packet
        Public Sub New()
            MyBase.New(&H83)
        End Sub
    End Class

    ''' <summary>OPC_GPOFF.</summary>
    Public Class PkSetPowerOff
        Inherits Packet
        Public Sub New()
            MyBase.New(&H82)
        End Sub
    End Class

    ''' <summary>OPC_IDLE: broadcast emergency stop.</summary>
    Public Class PkSetEmergStop
        Inherits Packet
        Public Sub New()
            MyBase.New(&H85)
        End Sub
    End Class

    ''' <summary>OPC_LOCO_ADR: asks for the slot of a loco address; answered by slot data or a long ack.</summary>
    Public Class PkSetLocoAdr
        Inherits Packet
        Public Sub New(ByVal Address As Integer)
            MyBase.New(&HBF, CByte((Address >> 7) And &H7F), CByte(Address And &H7F))
        End Sub
        Public Overrides ReadOnly Property NeedsPacketResponse As Boolean
            Get
                Return True
            End Get
        End Property
        Friend Overrides Function IsResponse(ByVal p As Packet) As Boolean
            If TypeOf p Is PkLongAck Then Return p.b(1) = &H3F
            Return p.b(0) = &HE7 AndAlso TypeOf p Is PkLocoSlot AndAlso DirectCast(p, PkLocoSlot).Address = (CInt(b(1)) << 7 Or b(2))
        End Function
    End Class

    ''' <summary>OPC_MOVE_SLOTS; a move of a slot onto itself marks it in use. Answered by the slot data.</summary>
    Public Class PkSlotMove
        Inherits Packet
        Public Sub New(ByVal Source As Byte, ByVal Destination As Byte)
            MyBase.New(&HBA, Source, Destination)
        End Sub
        Public Overrides ReadOnly Property NeedsPacketResponse As Boolean
            Get
                Return True
            End Get
        End Property
        Friend Overrides Function IsResponse(ByVal p As Packet) As Boolean
            If TypeOf p Is PkLongAck Then Return p.b(1) = &H3A
            Return p.b(0) = &HE7 AndAlso p.b(2) = b(2)
        End Function
    End Class

    ''' <summary>OPC_SLOT_STAT1: writes a slot's status byte.</summary>
    Public Class PkStatus
        Inherits Packet
        Public Sub New(ByVal Slot As Byte, ByVal Activity As SlotActivity, ByVal Consist As ConsistType, ByVal Steps As SpeedSteps)
            MyBase.New(&HB5, Slot, CByte((Consist And 2) << 5 Or (Activity And 3) << 4 Or (Consist And 1) << 3 Or (Steps And 7)))
        End Sub
    End Class

    ''' <summary>OPC_LOCO_SPD.</summary>
    Public Class PkSetSlotSpeed
        Inherits Packet
        Public Sub New(ByVal Slot As Byte, ByVal Speed As Byte, ByVal Tag As Object)
            MyBase.New(&HA0, Slot, CByte(Speed And &H7F))
            Me.Tag = Tag
        End Sub
    End Class

    ''' <summary>OPC_LOCO_DIRF: direction and F0-F4 (Functions(0) is F0).</summary>
    Public Class PkSetSlotDirFunc
        Inherits Packet
        Public Sub New(ByVal Slot As Byte, ByVal Direction As LocoDirection, ByVal Functions() As OnOffState)
            MyBase.New(&HA1, Slot, CByte(Direction << 5 Or Functions(0) << 4 Or Bits(Functions, 1)))
        End Sub
        ' Four functions from index first on as bits D0-D3.
        Friend Shared Function Bits(ByVal f() As OnOffState, ByVal first As Integer) As Byte
            Return CByte(f(first) Or f(first + 1) << 1 Or f(first + 2) << 2 Or f(first + 3) << 3)
        End Function
    End Class

    ''' <summary>OPC_LOCO_SND: F5-F8 (Functions(0) is F5).</summary>
    Public Class PkSetSlotFunc5to8
        Inherits Packet
        Public Sub New(ByVal Slot As Byte, ByVal Functions() As OnOffState)
            MyBase.New(&HA2, Slot, PkSetSlotDirFunc.Bits(Functions, 0))
        End Sub
    End Class

    ''' <summary>OPC_LOCO_F9F12: F9-F12 (Functions(0) is F9).</summary>
    Public Class PkSetSlotFunc9to12
        Inherits Packet
        Public Sub New(ByVal Slot As Byte, ByVal Functions() As OnOffState)
            MyBase.New(&HA3, Slot, PkSetSlotDirFunc.Bits(Functions, 0))
        End Sub
    End Class

    ''' <summary>OPC_SW_REQ: sets a switch (address from 1) to closed or thrown, output on or off.</summary>
    Public Class PkSetSwitch
        Inherits Packet
        Public Sub New()
            MyBase.New(&HB0, 0, 0)
        End Sub
        Public Property Switch As Short
            Get
                Return CShort(SwitchAddress)
            End Get
            Set(ByVal value As Short)
                SwitchAddress = value
            End Set
        End Property
        Public Property State As SwitchState
            Get
                Return CType((b(2) >> 5) And 1, SwitchState)
            End Get
            Set(ByVal value As SwitchState)
                b(2) = CByte((b(2) And Not &H20) Or (value And 1) << 5)
            End Set
        End Property
        Public Property Key As OnOffState
            Get
                Return CType((b(2) >> 4) And 1, OnOffState)
            End Get
            Set(ByVal value As OnOffState)
                b(2) = CByte((b(2) And Not &H10) Or (value And 1) << 4)
            End Set
        End Property
    End Class

    ''' <summary>OPC_SW_STATE: asks for a switch's state; answered by a long ack.</summary>
    Public Class PkGetSwitchState
        Inherits Packet
        Public Sub New(ByVal Switch As Short)
            MyBase.New(&HBC, 0, 0)
            SwitchAddress = Switch
        End Sub
        Public Overrides ReadOnly Property NeedsPacketResponse As Boolean
            Get
                Return True
            End Get
        End Property
        Friend Overrides Function IsResponse(ByVal p As Packet) As Boolean
            Return TypeOf p Is PkLongAck AndAlso p.b(1) = &H3C
        End Function
    End Class

    ''' <summary>OPC_LONG_ACK: the answer to a request.</summary>
    Public Class PkLongAck
        Inherits Packet
        Friend Sub New()
        End Sub
        Public ReadOnly Property Type As LongAckType
            Get
                If b(1) = &H3F AndAlso b(2) = 0 Then Return LongAckType.NoFreeSlot
                Return LongAckType.Other
            End Get
        End Property
    End Class

    ''' <summary>OPC_SL_RD_DATA / OPC_WR_SL_DATA: the 10 data bytes of a slot.</summary>
    Public Class PkRdWrSlotData
        Inherits Packet
        Friend Sub New()
        End Sub
        Public ReadOnly Property Slot As Byte
            Get
                Return b(2)
            End Get
        End Property
        ''' <summary>TRK bit D0.</summary>
        Public ReadOnly Property TrackPowerIsOn As Boolean
            Get
                Return (b(7) And 1) <> 0
            End Get
        End Property
        ''' <summary>TRK bit D1 clear.</summary>
        Public ReadOnly Property TrackIsPaused As Boolean
            Get
                Return (b(7) And 2) = 0
            End Get
        End Property
    End Class

    ''' <summary>Slot data of a loco slot (1-119).</summary>
    Public Class PkLocoSlot
        Inherits PkRdWrSlotData
        Friend Sub New()
        End Sub
        Friend ReadOnly Property Address As Integer
            Get
                Return CInt(b(9)) << 7 Or b(4)
            End Get
        End Property
        Public ReadOnly Property Activity As SlotActivity
            Get
                Return CType((b(3) >> 4) And 3, SlotActivity)
            End Get
        End Property
        Public ReadOnly Property SpeedSteps As SpeedSteps
            Get
                Return CType(b(3) And 7, SpeedSteps)
            End Get
        End Property
        Public ReadOnly Property Speed As Byte
            Get
                Return b(5)
            End Get
        End Property
        Public ReadOnly Property Direction As LocoDirection
            Get
                Return CType((b(6) >> 5) And 1, LocoDirection)
            End Get
        End Property
        ''' <summary>F0 to F4, from DIRF.</summary>
        Public ReadOnly Property Functions0to4 As OnOffState()
            Get
                Return {CType((b(6) >> 4) And 1, OnOffState), Bit(b(6), 0), Bit(b(6), 1), Bit(b(6), 2), Bit(b(6), 3)}
            End Get
        End Property
        ''' <summary>F5 to F8 (index 0 is F5), from SND.</summary>
        Public ReadOnly Property Functions5to8 As OnOffState()
            Get
                Return {Bit(b(10), 0), Bit(b(10), 1), Bit(b(10), 2), Bit(b(10), 3)}
            End Get
        End Property
        Private Shared Function Bit(ByVal x As Byte, ByVal n As Integer) As OnOffState
            Return CType((x >> n) And 1, OnOffState)
        End Function
    End Class

    ''' <summary>OPC_INPUT_REP: a sensor (address from 1, the I bit being its lowest bit) went on or off.</summary>
    Public Class PkInput
        Inherits Packet
        Friend Sub New()
        End Sub
        Public ReadOnly Property Address As Integer
            Get
                Return (CInt(b(2) And &HF) << 7 Or b(1)) * 2 + ((b(2) >> 5) And 1) + 1
            End Get
        End Property
        Public ReadOnly Property State As OnOffState
            Get
                Return CType((b(2) >> 4) And 1, OnOffState)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' OPC_SW_REP: SN2 = 0,1,I,L,A10-A7 reports an input (Type Closed; I gives DS54InputType, L the
    ''' State), SN2 = 0,0,C,T,A10-A7 the outputs (Type DS64; C gives DS54InputType Controller, T the
    ''' State).
    ''' </summary>
    Public Class PkSwitchInput
        Inherits Packet
        Friend Sub New()
        End Sub
        Public ReadOnly Property Address As Integer
            Get
                Return SwitchAddress
            End Get
        End Property
        Public ReadOnly Property Type As SwitchInputType
            Get
                Return CType((b(2) >> 6) And 1, SwitchInputType)
            End Get
        End Property
        Public ReadOnly Property DS54InputType As DS54InputType
            Get
                Return CType((b(2) >> 5) And 1, DS54InputType)
            End Get
        End Property
        Public ReadOnly Property State As OnOffState
            Get
                Return CType((b(2) >> 4) And 1, OnOffState)
            End Get
        End Property
    End Class

End Namespace
