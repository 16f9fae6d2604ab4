' Factory for the Loconet system kind: makes new Loconet systems and picks the configuration panel
' for a system or for one of its elements.
Option Strict On
Option Explicit On

Imports WelraTix.Loconet

Namespace Loconet
Public Class LoconetFabryka
    Inherits VelteVo.FabrykaSystemu
    Public Sub New()
        MyBase.New("Loconet")
    End Sub
    Public Overrides Function Nowy() As WelraTix.SystemBaza
        Return New LoconetSystem
    End Function
    Public Overrides Function WezPodformuKonfiguracji(ByVal formularz As Systemy_fSystemy, ByVal system As WelraTix.SystemBaza) As System.Windows.Forms.UserControl
        ' The function name serves as the return variable; the panel gets the owning form so it
        ' can refresh that form's list when the name changes.
        WezPodformuKonfiguracji = New Systemy_Loconet_fSystem
        CType(WezPodformuKonfiguracji, Systemy_Loconet_fSystem).Formularz = formularz
    End Function
    Public Overrides Function WezPodformuKonfiguracjiElementu(ByVal parent As System.Windows.Forms.Control, elem As WelraTix.SystemElementBaza) As System.Windows.Forms.UserControl
        ' Element panels are chosen by the element's runtime type, and any other type yields
        ' Nothing.
        If TypeOf elem Is WelraTix.Loconet.DecoderSwitch Then
            Return New Systemy_Loconet_fZwrotnica()
        ElseIf TypeOf elem Is WelraTix.Loconet.DecoderAccessory Then
            Return New Systemy_Loconet_fDekAkces()
        ElseIf TypeOf elem Is WelraTix.Loconet.f Then
            Return New Systemy_Loconet_fFeedback
        Else
            Return Nothing
        End If
    End Function
    Public Overrides Function ToString() As String
        Return My.Resources.Systemy_Loconet_Name
    End Function
End Class
End Namespace
