' Models a LocoNet turnout decoder whose direction can be inverted by Odwrotnie. ZmianaStanu maps
' Stan, via Odwrotnie, to a Closed or Thrown PkSetSwitch packet and records it in m_StanWyslany.
' Feedback turns PkSwitchInput reports into m_Stan, applying the same inversion, and announces
' only real changes. Odwrotnie is serialized since version 2 of the Wersja3 number.
Imports System.Runtime.Serialization

Namespace Loconet
<Serializable()> _
Public Class DecoderSwitch
    Inherits SystemElementBaza
    Implements IConnectDisconnect, ISwitchFeedback

#Region " Konstruktory "

    Public Sub New()
        MyBase.New(My.Resources.Resources.DCCItemName_SwitchDecoder, RodzajeAdresowania.Akcesoria, 1, 0, 0)
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, RodzajeAdresowania.Akcesoria, 1, 0, 0)
        ' GetInt32 throws when Wersja3 is missing, so the entry is required even in old data.
        Dim wersja As Integer = info.GetInt32("Wersja3")
        ' Data from versions before 2 has no Odwrotnie key, so the flag defaults to False.
        If wersja >= 2 Then
            Me._Odwrotnie = info.GetBoolean("Odwrotnie")
        Else
            Me._Odwrotnie = False
        End If
    End Sub

    <Global.System.Security.Permissions.SecurityPermission(Global.System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("Odwrotnie", _Odwrotnie)
        ' Version 2 tells the reading constructor that the Odwrotnie entry is present.
        info.AddValue("Wersja3", CInt(2))
    End Sub

    Private _Odwrotnie As Boolean
    Public Property Odwrotnie() As Boolean
        Get
            Return Me._Odwrotnie
        End Get
        Set(ByVal value As Boolean)
            ' Dirty is set only on an actual change, so assigning the same value leaves the
            ' element unmodified.
            If Me._Odwrotnie <> value Then
                Me._Odwrotnie = value
                Me.UstawDirty()
            End If
        End Set
    End Property

#End Region 'konstruktory

#Region " ToString "

    Public Overrides Function ToString() As String
        If Me.System Is Nothing Then
            Return Me.Nazwa
        Else
            Return Me.Nazwa & String.Format(My.Resources.Resources.Systemy_LoconetDecoderSwitch_Name, Me.Adres)
        End If
    End Function

#End Region 'to string

#Region " Connect/Disconnect "

    Private m_Status As IConnectDisconnect.Statuses

    Public Property Status() As IConnectDisconnect.Statuses Implements IConnectDisconnect.Status
        Get
            Return Me.m_Status
        End Get
        Set(ByVal value As IConnectDisconnect.Statuses)
            Me.m_Status = value
        End Set
    End Property

    Public Sub Polacz() Implements IConnectDisconnect.Polacz
        Me.WezSystem.Send(New RRAutoLib.Loconet.PkGetSwitchState(Me.Adres), False, Nothing)
    End Sub

    Public Function Rozlacz() As Boolean Implements IConnectDisconnect.Rozlacz
        Return True
    End Function

#End Region 'con

    Public Overrides Function ZmianaStanu(ByVal Stan As Integer, ByVal Poczatek As Boolean, ByVal wiez As WiezSystemAPulpit, ByVal elem As IBindToDCCItem, ByVal SynchStanu As Boolean, ByVal callback As EndOfJobCallback) As Boolean
        ' At or above Status_1EmergencyStop nothing is sent, but the state is still recorded and
        ' the callback completed at once.
        If Me.WezSystem.Status_Tryb < DccEngine.PowerStatuses.Status_1EmergencyStop Then
            Dim p As New RRAutoLib.Loconet.PkSetSwitch
            p.Switch = CShort(Me.Adres)
            ' Odwrotnie swaps the mapping: normally Stan 0 drives Closed, but with Odwrotnie set
            ' Stan 0 drives Thrown and Stan 1 drives Closed, since True Xor True is False.
            If (Stan = 0) Xor Me.Odwrotnie Then
                p.State = RRAutoLib.Loconet.SwitchState.Closed
            Else
                p.State = RRAutoLib.Loconet.SwitchState.Thrown
            End If
            ' Unlike the accessory decoder, Stan chooses the direction here, and Poczatek chooses
            ' the key: OFF when set, ON otherwise.
            If Poczatek Then p.Key = RRAutoLib.Loconet.OnOffState.OFF Else p.Key = RRAutoLib.Loconet.OnOffState.ON

            Me.WezSystem.Send(p, False, New LoconetSystem.OurPacketArg(callback))
            Me.m_StanWyslany = Stan
        Else
            Me.m_StanWyslany = Stan
            If callback IsNot Nothing Then callback.CallCallback()
        End If

        Return True
    End Function

    <CLSCompliant(False)> _
    Public Sub Feedback(ByVal p As RRAutoLib.Loconet.PkSwitchInput) Implements ISwitchFeedback.Feedback
        Dim OznaczFBack As Boolean = False
        ' DS64 reports are used only while the state is unknown (negative); Closed-type reports
        ' are always used.
        If (Me.Stan < 0) And p.Type = RRAutoLib.Loconet.SwitchInputType.DS64 Then
            OznaczFBack = True
        ElseIf p.Type = RRAutoLib.Loconet.SwitchInputType.Closed Then
            'tradycyjnie lo
            OznaczFBack = True
        End If
        If OznaczFBack Then
            Dim st As Integer = Me.m_Stan
            If p.Type = RRAutoLib.Loconet.SwitchInputType.Closed Then
                'tradycyjnie lo
                If p.State = RRAutoLib.Loconet.OnOffState.ON Then
                    If p.DS54InputType = RRAutoLib.Loconet.DS54InputType.Controller Then
                        'handl na bazie stanu
                        st = 0
                    Else
                        st = 1
                    End If
                    If Me.Odwrotnie Then st = 1 - st 'xor
                End If 'fb=1
            Else
                ' For DS64 a Controller input sets 0 (1 when inverted) whatever its State; any
                ' other input changes the state only when ON, to 1 (0 when inverted).
                If p.DS54InputType = RRAutoLib.Loconet.DS54InputType.Controller Then
                    If Me.Odwrotnie Then st = 1 Else st = 0
                Else
                    If p.State = RRAutoLib.Loconet.OnOffState.ON Then
                        If Me.Odwrotnie Then st = 0 Else st = 1
                    End If 'State
                End If 'dst
            End If 'ds64
            If st <> Me.m_Stan Then
                Me.m_Stan = st
                Me.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.NormalFeedback, Nothing)
            End If 'ustaw flage
        End If 'tryg
    End Sub

    Public Overrides Sub ZmianaStanu_FeedBack(ByVal powod As WelraTix.IBindToDCCItem.FeedbackReason, ByVal par As Object)
        If powod = IBindToDCCItem.FeedbackReason.Autofeedback Then
            ' On Autofeedback the state last sent by ZmianaStanu becomes current before the base
            ' class is notified.
            Me.m_Stan = m_StanWyslany
        End If
        MyBase.ZmianaStanu_FeedBack(powod, par)
    End Sub

    Private Function WezSystem() As LoconetSystem
        Return DirectCast(Me.System, LoconetSystem)
    End Function

End Class
End Namespace
