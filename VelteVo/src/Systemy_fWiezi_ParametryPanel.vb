''' <summary>
''' Base panel; WczytajDane does nothing until a subclass overrides it.
''' </summary>
Public Class Systemy_fWiezi_ParametryPanel
    Inherits UserControl

    Public Overridable Sub WczytajDane(ByVal elem As WelraTix.SystemElementBaza)
    End Sub
End Class
