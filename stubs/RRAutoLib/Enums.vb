' Stand-in for the third-party LocoNet library RRAutoLib.Loconet: the enums WelraTix's LocoNet
' driver uses. Values are the LocoNet bit codes (or the baud rate / port number).
Namespace Loconet

    ''' <summary>Serial port COMn; under Mono the name "COMn" is a path relative to the current folder.</summary>
    Public Enum ComPort
        Com1 = 1
        Com2
        Com3
        Com4
        Com5
        Com6
        Com7
        Com8
    End Enum

    Public Enum BaudRate
        bd16457 = 16457 ' MS100
        bd19200 = 19200 ' Intellibox
        bd57600 = 57600 ' LocoBuffer
    End Enum

    ''' <summary>STAT1 bits D5-D4 (1 common and 2 idle have no name here).</summary>
    Public Enum SlotActivity As Byte
        Free_Idle = 0
        Common_in_Use = 3
    End Enum

    ''' <summary>STAT1 bits D6 and D3.</summary>
    Public Enum ConsistType As Byte
        No_Consist = 0
    End Enum

    ''' <summary>STAT1 bits D2-D0 (1, 28 steps trinary, has no name here).</summary>
    Public Enum SpeedSteps As Byte
        S28_Active3 = 0     ' 28 steps, 3-byte packets
        S14_Active = 2      ' 14 steps
        S14 = S14_Active
        S128_supported = 3  ' 128 steps
        S28 = 4             ' 28 steps, advanced consisting
        S128 = 7            ' 128 steps, advanced consisting
    End Enum

    ''' <summary>DIRF bit D5.</summary>
    Public Enum LocoDirection As Byte
        Forward = 0
        Reverse = 1
    End Enum

    Public Enum OnOffState As Byte
        OFF = 0
        [ON] = 1
    End Enum

    Public Enum LongAckType
        Other = 0
        NoFreeSlot          ' answer 0 to OPC_LOCO_ADR
    End Enum

    ''' <summary>OPC_SW_REQ bit DIR.</summary>
    Public Enum SwitchState As Byte
        Thrown = 0
        Closed = 1
    End Enum

    ''' <summary>OPC_SW_REP SN2 bit 6: output level report (as a DS64 sends) or input report.</summary>
    Public Enum SwitchInputType As Byte
        DS64 = 0
        Closed = 1
    End Enum

    ''' <summary>OPC_SW_REP SN2 bit 5: aux input (or thrown output) / switch input (or closed output).</summary>
    Public Enum DS54InputType As Byte
        Aux = 0
        Controller = 1
    End Enum

End Namespace
