' Builds Lenz command-station systems and hands out their configuration editors, with one factory
' instance per supported interface variant. The variant given to the constructor is fixed for the
' instance. Nowy turns that variant into device settings on a new LenzSystem. ToString supplies
' both the user-visible name and the new system's Nazwa. The two WezPodforma methods return the
' editor panels for the system and for its elements.
Imports WelraTix
Imports WelraTix.Lenz

Namespace Lenz

Public Class LenzFabryka
    Inherits FabrykaSystemu

    Public Enum Types
        Lenz_LI101F
        Lenz_LIUSB
        Lenz_LINET
        Martinezo
        GenLI
    End Enum

    ''' <summary>
    ''' Set only in the constructor; both Nowy and ToString branch on it.
    ''' </summary>
    Private m_Type As Types
    Public ReadOnly Property Type() As Types
        Get
            Return m_Type
        End Get
    End Property

    Public Sub New(ByVal t As Types)
        MyBase.New("Lenz")
        m_Type = t
    End Sub

    ''' <summary>
    ''' Martinezo and GenLI reuse the LI101F device kind but force 9600 baud, and GenLI also sets
    ''' WaitTimeAfterNoRespondCommand to 30. A value outside the enum leaves the device kind at its
    ''' default, and the ToString call below then throws.
    ''' </summary>
    Public Overrides Function Nowy() As SystemBaza
        Dim l As New LenzSystem
        Select Case Type
            Case Types.Lenz_LI101F
                l.RodzajUrzadzenia = LenzSystem.RodzajeUrzadzen.LI101F
            Case Types.Lenz_LIUSB
                l.RodzajUrzadzenia = LenzSystem.RodzajeUrzadzen.LIUSB
            Case Types.Lenz_LINET
                l.RodzajUrzadzenia = LenzSystem.RodzajeUrzadzen.LINet
            Case Types.Martinezo
                l.RodzajUrzadzenia = LenzSystem.RodzajeUrzadzen.LI101F
                l.BaudRate = 9600
            Case Types.GenLI
                l.RodzajUrzadzenia = LenzSystem.RodzajeUrzadzen.LI101F
                l.BaudRate = 9600
                l.WaitTimeAfterNoRespondCommand = 30
        End Select
        l.Nazwa = ToString()
        Return l
    End Function

    ''' <summary>
    ''' Returns a new Lenz system panel linked to the owning form; the system argument is not used
    ''' here.
    ''' </summary>
    Public Overrides Function WezPodformuKonfiguracji(ByVal formularz As Systemy_fSystemy, ByVal system As WelraTix.SystemBaza) As System.Windows.Forms.UserControl
        Dim f As New Systemy_Lenz_fSystem
        f.Formularz = formularz
        Return f
    End Function

    ''' <summary>
    ''' Chooses the editor by the element's runtime type. Checks run top to bottom and the first
    ''' match wins, so LenzZwrotnicaRoco is tested before LenzZwrotnica. Any other element yields
    ''' Nothing.
    ''' </summary>
    Public Overrides Function WezPodformuKonfiguracjiElementu(ByVal parent As System.Windows.Forms.Control, ByVal elem As WelraTix.SystemElementBaza) As System.Windows.Forms.UserControl
        If TypeOf elem Is WelraTix.Lenz.LenzZwrotnicaRoco Then
            Return New Systemy_Lenz_fRocoZwrotnica
        ElseIf TypeOf elem Is WelraTix.Lenz.LenzZwrotnica Then
            Return New Systemy_Lenz_fZwrotnica
        ElseIf TypeOf elem Is WelraTix.Lenz.LenzDekoderAkcesoriow Then
            Return New Systemy_Lenz_fDekAkces
        ElseIf TypeOf elem Is WelraTix.Lenz.LenzDekoderAkcesoriowF1 Then
            Return New Systemy_Lenz_fDekAkcesF1
        ElseIf TypeOf elem Is WelraTix.Lenz.LenzFeedback Then
            Return New Systemy_Lenz_fFeedback
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Display names come from localized resources; an unlisted value raises an exception carrying
    ''' its numeric code.
    ''' </summary>
    Public Overrides Function ToString() As String
        Select Case Type
            Case Types.Lenz_LI101F : Return My.Resources.Systemy_Lenz_Name
            Case Types.Lenz_LIUSB : Return My.Resources.Systemy_Lenz_Name2
            Case Types.Lenz_LINET : Return My.Resources.Systemy_Lenz_Name5
            Case Types.Martinezo : Return My.Resources.Systemy_Lenz_Name3
            Case Types.GenLI : Return My.Resources.Systemy_Lenz_Name4
        End Select
        Throw New ApplicationException("Unknown System type: " & CInt(Type))
    End Function

End Class

End Namespace
