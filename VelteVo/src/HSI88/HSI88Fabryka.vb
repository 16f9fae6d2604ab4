' Registers the HSI88 system type under the key "HSI88" and supplies its parts: new system
' instances, the configuration control for the system, and a configuration control for its
' feedback elements.
Imports System.Windows.Forms

Namespace HSI88
Public Class HSI88Fabryka
    Inherits FabrykaSystemu

    Public Sub New()
        MyBase.New("HSI88")
    End Sub

    Public Overrides Function Nowy() As WelraTix.SystemBaza
        Return New WelraTix.HSI88.HSI88System
    End Function

    Public Overrides Function WezPodformuKonfiguracji(ByVal formularz As Systemy_fSystemy, ByVal system As WelraTix.SystemBaza) As System.Windows.Forms.UserControl
        Return New Systemy_HSI88_fSystem With {.Formularz = formularz}
    End Function

    ''' <summary>
    ''' Only HSI88Feedback elements get a configuration control; any other element yields Nothing.
    ''' </summary>
    Public Overrides Function WezPodformuKonfiguracjiElementu(ByVal parent As Control, ByVal elem As WelraTix.SystemElementBaza) As System.Windows.Forms.UserControl
        If TypeOf elem Is WelraTix.HSI88.HSI88Feedback Then
            Return New Systemy_HSI88_fFeedback
        End If
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        Return My.Resources.Systemy_HSI88_Name
    End Function
End Class
End Namespace
