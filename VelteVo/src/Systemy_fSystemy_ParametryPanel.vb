''' <summary>
''' Base settings panel; WczytajDane does nothing here, so each system's panel overrides it.
''' </summary>
Public Class Systemy_fSystemy_ParametryPanel
    Inherits System.Windows.Forms.UserControl
    Public Overridable Sub WczytajDane(ByVal System As WelraTix.SystemBaza)

    End Sub
End Class
