' Models a LocoNet accessory output addressed by Adres plus SubAdres. ZmianaStanu turns a
' requested state into a PkSetSwitch packet and records it in m_StanWyslany. Feedback maps
' incoming PkSwitchInput reports into m_Stan. ZmianaStanu_FeedBack can adopt the sent state on
' Autofeedback before the base class is notified. Polacz asks for the current switch state, and
' serialization adds only a version number to the base data.
Imports System.Runtime.Serialization

Namespace Loconet
<Serializable()> _
Public Class DecoderAccessory
    Inherits SystemElementBaza
    Implements IConnectDisconnect, ISwitchFeedback

#Region " Konstruktory "

    Public Sub New()
        MyBase.New(My.Resources.Resources.DCCItemName_AccessoryDecoder, RodzajeAdresowania.Akcesoria, 0, 0, 1)
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, RodzajeAdresowania.Akcesoria, 0, 0, 1)
        ' The value is not used, but GetInt32 throws a SerializationException when the Wersja3
        ' entry is missing, so such data is rejected.
        info.GetInt32("Wersja3")
    End Sub

    <Global.System.Security.Permissions.SecurityPermission(Global.System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("Wersja3", CInt(1))
    End Sub

#End Region 'konstruktory

#Region " ToString "

    Public Overrides Function ToString() As String
        If Me.System Is Nothing Then
            Return Me.Nazwa
        Else
            Return Me.Nazwa & String.Format(My.Resources.Resources.Systemy_LoconetDecoderAccessory_Name, Me.Adres, Me.SubAdres)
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
        ' Asks the command station for the state of switch Adres, with no callback attached;
        ' Rozlacz below has nothing to undo and always reports success.
        Me.WezSystem.Send(New RRAutoLib.Loconet.PkGetSwitchState(Me.Adres), False, Nothing)
    End Sub

    Public Function Rozlacz() As Boolean Implements IConnectDisconnect.Rozlacz
        Return True
    End Function

#End Region 'con

    Public Overrides Function ZmianaStanu(ByVal Stan As Integer, ByVal Poczatek As Boolean, ByVal wiez As WiezSystemAPulpit, ByVal elem As IBindToDCCItem, ByVal SynchStanu As Boolean, ByVal callback As EndOfJobCallback) As Boolean
        ' Below Status_1EmergencyStop the packet is sent. Otherwise nothing is sent, but the state is still
        ' recorded and the callback completed at once, so a waiting task does not stall.
        If Me.WezSystem.Status_Tryb < DccEngine.PowerStatuses.Status_1EmergencyStop Then
            Dim p As New RRAutoLib.Loconet.PkSetSwitch
            p.Switch = CShort(Me.Adres)
            ' SubAdres picks the output: 0 drives Closed and any other value Thrown, while Stan
            ' only switches that output on (nonzero) or off.
            If Me.SubAdres = 0 Then p.State = RRAutoLib.Loconet.SwitchState.Closed Else p.State = RRAutoLib.Loconet.SwitchState.Thrown
            If Stan <> 0 Then p.Key = RRAutoLib.Loconet.OnOffState.ON Else p.Key = RRAutoLib.Loconet.OnOffState.OFF

            Me.WezSystem.Send(p, False, New LoconetSystem.OurPacketArg(callback))
            ' The requested state is kept so that an Autofeedback can later take it as the current
            ' state.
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
        ' A DS64-type report is taken only while the state is still unknown (negative); a
        ' Closed-type report is always taken.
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
                If (p.DS54InputType = RRAutoLib.Loconet.DS54InputType.Controller) = (Me.SubAdres = 0) Then st = CInt(p.State)
            Else
                ' For DS64 reports with SubAdres 0 the input kind decides (Controller gives 0,
                ' anything else 1); with another SubAdres, State 0 gives 0 and any other value 1.
                If Me.SubAdres = 0 Then
                    If p.DS54InputType = RRAutoLib.Loconet.DS54InputType.Controller Then st = 0 Else st = 1
                Else
                    If p.State = 0 Then st = 0 Else st = 1
                End If
            End If
            ' Only a real change is passed on, so repeated identical reports raise no
            ' notification.
            If st <> Me.m_Stan Then
                Me.m_Stan = st
                Me.ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.NormalFeedback, Nothing)
            End If
        End If
    End Sub

    Public Overrides Sub ZmianaStanu_FeedBack(ByVal powod As WelraTix.IBindToDCCItem.FeedbackReason, ByVal par As Object)
        If powod = IBindToDCCItem.FeedbackReason.Autofeedback Then
            Me.m_Stan = m_StanWyslany
        End If
        MyBase.ZmianaStanu_FeedBack(powod, par)
    End Sub

    Private Function WezSystem() As LoconetSystem
        ' DirectCast throws if System holds anything other than a LoconetSystem.
        Return DirectCast(Me.System, LoconetSystem)
    End Function

End Class
End Namespace
