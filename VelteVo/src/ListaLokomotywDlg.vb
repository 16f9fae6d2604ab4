' Dialog hosting Plansza_Lokomotywy1. The caller sets Engine before showing it, and OnLoad passes
' Engine on to that control. Closing clears the owner's back-reference.
Imports CydaRio

Public Class ListaLokomotywDlg




    Public Engine As WelraTix.DccEngine
    Public GlowneOkno As Form_Start


    Protected Overrides Sub OnLoad(e As EventArgs)
        Me.Plansza_Lokomotywy1.Engine = Engine
        MyBase.OnLoad(e)
    End Sub ' OnLoad
    Protected Overrides Sub OnClosed(e As EventArgs)

        If Not GlowneOkno Is Nothing Then GlowneOkno.OknoLokomotywyLista = Nothing
    End Sub


End Class
