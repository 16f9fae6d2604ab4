' Builds DDW systems from settings fixed at construction and supplies the editor panels for those
' systems and their elements. The base factory is created with the name "DDW". Each call to Nowy
' makes a new DDWSystem of the stored type and copies in the bus number, name and clock-reading
' flag. Opis is used only as the ToString text.
Namespace DDW

Public Class DDWFabryka : Inherits FabrykaSystemu
    Dim Bus As Integer
    Dim Opis As String
    Dim Nazwa As String
    Dim [Type] As WelraTix.DDW.DDWSystem.Types
    Dim ReadClock As Boolean

    Public Sub New(ByVal Bus As Integer, ByVal Opis As String, ByVal Nazwa As String, ByVal t As WelraTix.DDW.DDWSystem.Types, ByVal ReadClock As Boolean)
        MyBase.New("DDW")
        Me.Bus = Bus
        Me.Opis = Opis
        Me.Nazwa = Nazwa
        Me.[Type] = t
        Me.ReadClock = ReadClock
    End Sub

    Public Overrides Function Nowy() As WelraTix.SystemBaza
        ' The system's type comes from the constructor and is the same for every instance this
        ' factory creates.
        Dim r As New WelraTix.DDW.DDWSystem([Type])
        r.NrPodsystemu = Bus
        r.Nazwa = Nazwa
        r.ReadClock = ReadClock
        Return r
    End Function

    ''' <summary>
    ''' The system argument is not used. The panel only receives a reference to the owning form.
    ''' </summary>
    Public Overrides Function WezPodformuKonfiguracji(ByVal formularz As Systemy_fSystemy, ByVal system As WelraTix.SystemBaza) As UserControl
        Dim p As New Systemy_DDW_fSystem
        p.Formularz = formularz
        Return p
    End Function

    ''' <summary>
    ''' The panel is chosen by the element's runtime type. Here it is only created; its data is not
    ''' loaded.
    ''' </summary>
    Public Overrides Function WezPodformuKonfiguracjiElementu(ByVal parent As Control, ByVal elem As WelraTix.SystemElementBaza) As UserControl
        If (TypeOf elem Is WelraTix.DDW.DDWFeedback) Then
            Dim p As New Systemy_DDW_fFeedback
            Return p
        ElseIf (TypeOf elem Is WelraTix.DDW.DDWDekoderAkcesoriow) Then
            Dim p As New Systemy_DDW_fDekAkces
            Return p
        End If
        ' Any element type other than DDWFeedback or DDWDekoderAkcesoriow gets no panel, so
        ' callers must handle Nothing.
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        Return Opis
    End Function
End Class

End Namespace
