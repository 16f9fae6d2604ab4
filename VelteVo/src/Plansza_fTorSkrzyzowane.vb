' Lets the user mark a crossing track as colliding or collision-free. OnLoad checks the radio
' button that matches the assigned PlanszaTor's IsCollision flag. Each button's handler writes its
' value straight back to the track, with no redraw.
Option Explicit On
Option Strict On
Imports CydaRio
Imports WelraTix

Public Class Plansza_fTorSkrzyzowane

    Public PlanszaTor As PlanszaTor

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        ' Without an assigned track nothing is checked, and each handler's null reference becomes
        ' a message box.
        If Not Me.PlanszaTor Is Nothing Then
            With Me.PlanszaTor
                If .IsCollision Then
                    RadioButton_Kolizyjne.Checked = True
                Else
                    RadioButton_Bezkolizyjne.Checked = True
                End If
            End With
        End If
    End Sub

    Private Sub RadioButton_Bezkolizyjne_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_Bezkolizyjne.CheckedChanged
        Try
            Me.PlanszaTor.IsCollision = False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub RadioButton_Kolizyjne_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_Kolizyjne.CheckedChanged
        Try
            Me.PlanszaTor.IsCollision = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            ' Changes are already stored on the track, so OK only sets DialogResult to close the
            ' form.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
