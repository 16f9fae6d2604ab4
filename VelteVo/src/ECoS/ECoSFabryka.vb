' Supplies the ECoS variant of FabrykaSystemu: Nowy creates an ECoSSystem named from Nazwa, and
' the other overrides choose the configuration controls for that system and for its feedback,
' pulse and switch elements.
Imports WelraTix.Helper

Namespace ECoS
Public Class ECoSFabryka : Inherits FabrykaSystemu
    Private Opis As String = "ECoS"
    Private Nazwa As String = "ECoS"

    Public Sub New()
        MyBase.New( "ECoS" )
    End Sub

    ''' <summary>
    ''' Each call returns a fresh ECoSSystem whose Nazwa is copied from this factory's field.
    ''' </summary>
    Public Overrides Function Nowy() As WelraTix.SystemBaza
        Dim s As New WelraTix.ECoS.ECoSSystem()
        s.Nazwa = Nazwa
        Return s
    End Function

    Public Overrides Function WezPodformuKonfiguracji( ByVal formularz As Systemy_fSystemy, ByVal system As WelraTix.SystemBaza ) As System.Windows.Forms.UserControl
        Return ( New Systemy_ECoS_fSystem() With {.Formularz = formularz} )
    End Function

    ''' <summary>
    ''' Any element that is none of the three ECoS types gets Nothing, so a caller may receive no
    ''' panel.
    ''' </summary>
    Public Overrides Function WezPodformuKonfiguracjiElementu( ByVal parent As Windows.Forms.Control, ByVal elem As WelraTix.SystemElementBaza ) As System.Windows.Forms.UserControl
        If TypeOf elem Is WelraTix.ECoS.ECoSFeedback Then
            Return New Systemy_ECoS_fFeedback()
        ElseIf TypeOf elem Is WelraTix.ECoS.ECoSPulse Then
            Return New Systemy_ECoS_fPulse()
        ElseIf TypeOf elem Is WelraTix.ECoS.ECoSSwitch Then
            Return New Systemy_ECoS_fSwitch()
        Else
            Return Nothing
        End If
    End Function

    Public Overrides Function ToString() As String
        Return Opis
    End Function
End Class
End Namespace
