' Represents a LocoNet feedback input whose single one-based address Adres can also be edited as a
' BDL16 board and port, or as a DS5 address, pair and type. Every one of these views reads and
' writes bit fields of the zero-based Adres0. Feedback stores a reported byte state and raises
' NormalFeedback only when it differs from the stored one.
Imports System.Runtime.Serialization

Namespace Loconet
<Serializable()> _
Public Class f 'Feedback
    Inherits SystemElementBaza
    Implements IFeedback

#Region " Konstruktory "

    Public Sub New()
        MyBase.New(My.Resources.Resources.DCCItemName_Feedback, RodzajeAdresowania.InformacjaZwrotna, 1, 1, 1)
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, RodzajeAdresowania.InformacjaZwrotna, 1, 1, 1)
        info.GetInt32("Wersja3")
    End Sub

    <Global.System.Security.Permissions.SecurityPermission(Global.System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("Wersja3", CInt(0))
    End Sub

#End Region 'konstruktory

#Region " ToString "

    Public Overrides Function ToString() As String
        If Me.System Is Nothing Then
            Return Me.Nazwa
        Else
            Return Me.Nazwa & String.Format(My.Resources.Resources.Systemy_LoconetFeedback_Name, Me.Adres)
        End If
    End Function

#End Region 'to string

    Private Property Adres0() As Integer
        Get
            ' Adres is one-based, while the bit fields are packed in the zero-based value, e.g.
            ' Adres 37 gives Adres0 36.
            Return Adres - 1
        End Get
        Set(ByVal value As Integer)
            Adres = value + 1
        End Set
    End Property

    Public Property BDL16_Port() As Integer
        Get
            ' The low four bits hold the port 1..16 and the higher bits the board address, e.g.
            ' Adres0 36 (0x24) is board 3, port 5.
            Return (Adres0 And &HF) + 1
        End Get
        Set(ByVal value As Integer)
            value -= 1
            ' Only the port bits are replaced; port 17 wraps to 1 because the value is masked to
            ' four bits.
            Adres0 = (Adres0 And Not &HF) Or (value And &HF)
        End Set
    End Property

    Public Property BDL16_Address() As Integer
        Get
            Return (Adres0 >> 4) + 1
        End Get
        Set(ByVal value As Integer)
            value -= 1
            Adres0 = (value << 4) Or (Adres0 And &HF)
        End Set
    End Property

    Public Property DS5_TypeIsSwitch() As Boolean
        Get
            ' Bit 0 is the type flag, bits 1 to 2 the pair 1..4, and bits from 3 up the address,
            ' e.g. Adres0 36 is not a switch, pair 3, address 5.
            Return (Adres0 And 1) <> 0
        End Get
        Set(ByVal value As Boolean)
            If value Then Adres0 = (Adres0 And Not 1) Or 1 Else Adres0 = Adres0 And Not 1
        End Set
    End Property

    Public Property DS5_Pair() As Integer
        Get
            Return ((Adres0 >> 1) And 3) + 1
        End Get
        Set(ByVal value As Integer)
            value -= 1
            ' The pair is masked into bits 1 to 2, so pair 5 wraps to 1.
            Adres0 = (Adres0 And Not &H6) Or ((value << 1) And &H6)
        End Set
    End Property

    Public Property DS5_Address() As Integer
        Get
            Return (Adres0 >> 3) + 1
        End Get
        Set(ByVal value As Integer)
            value -= 1
            Adres0 = (value << 3) Or (Adres0 And &H7)
        End Set
    End Property

    Public Sub Feedback(ByVal NowyStan As Byte) Implements IFeedback.Feedback
        ' Comparing with the stored state means repeated identical reports raise no notification.
        If NowyStan <> m_Stan Then
            m_Stan = NowyStan
            ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.NormalFeedback, Nothing)
        End If
    End Sub

End Class
End Namespace
