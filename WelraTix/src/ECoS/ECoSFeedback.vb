' Represents a feedback element of an ECoS system. It is built with the feedback addressing kind
' and the fixed arguments 1, 0 and 15, both when created and when deserialised. It serialises
' through the base class plus one extra key. It reports a state change only when the incoming
' value differs from the stored one.
Option Strict On


Namespace ECoS
#Region "Element             : ECoSFeedback"

    <Serializable()> Public Class ECoSFeedback
        Inherits WelraTix.SystemElementBaza

        Public Sub New()
            MyBase.New(My.Resources.DCCItemName_Feedback, SystemElementBaza.RodzajeAdresowania.InformacjaZwrotna, 1, 0, 15)
        End Sub
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, _
                          context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, _
                       SystemElementBaza.RodzajeAdresowania.InformacjaZwrotna, _
                       1, 0, 15)
        End Sub
        <Security.Permissions.SecurityPermission( _
        Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                           ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            ' The marker key is written after all base data.
            info.AddValue("Wersja3", 1)
        End Sub

        Public Overrides Function ToString() As String
            ' An element not attached to a system shows only its name, so the address and
            ' subaddress are left out.
            If System Is Nothing Then Return Nazwa
            Return Nazwa & " " & String.Format(My.Resources.Systemy_ECoSFeedback_Name, Adres.ToString, SubAdres)
        End Function

#Region "Obsługa zdarzeń"

        Public Sub Feedback(ByVal NowyStan As Integer)
            ' Equal values are ignored, so the sequence 1, 1, 0 raises two notifications, not
            ' three.
            If NowyStan <> m_Stan Then
                m_Stan = NowyStan
                ZmianaStanu_FeedBack(IBindToDCCItem.FeedbackReason.NormalFeedback, Nothing)
            End If
        End Sub

#End Region

    End Class

#End Region

End Namespace
