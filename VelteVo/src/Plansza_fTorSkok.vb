' Edits a jump-track cell in a dialog. The public PlanszaTorSkok field must be set before the form
' loads. OnLoad copies the cell's name, kind and linked track into the controls. Each control's
' handler then writes its value straight back to the cell, so edits apply at once rather than on
' OK. Each handler shows any exception in a message box.
Option Explicit On
Option Strict On
Imports CydaRio
Imports WelraTix

Public Class Plansza_fTorSkok

    Private mInLoad As Boolean = False

    Public PlanszaTorSkok As PlanszaTorSkok

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        ' If the field was never set, the controls stay empty, and later handlers hit a null
        ' reference that their Catch shows as a message.
        If Not Me.PlanszaTorSkok Is Nothing Then
            With Me.PlanszaTorSkok

                Me.mInLoad = True
                Me.TextBox_Nazwa.Text = .Name
                If .Type = PlanszaTorSkok.Rodzaje.Przeskok Then
                    Me.RadioButton_Przeskok.Checked = True
                Else
                    Me.RadioButton_Tunel.Checked = True
                End If
                ' Offers every other jump-track cell on any sheet of the same engine as a link
                ' target, so a cell cannot be linked to itself.
                For Each sheet As Sheet In .Engine.Sheets
                    For Each obj As CellBase In sheet.Cells_List
                        If TypeOf obj Is PlanszaTorSkok AndAlso obj IsNot Me.PlanszaTorSkok Then
                            Me.ListBox_Drugi.Items.Add(obj)
                        End If
                    Next
                Next

                ' When the current link is in the list, selecting it raises SelectedIndexChanged,
                ' which assigns that same track back.
                Me.ListBox_Drugi.SelectedItem = .RefJumpTrack
                Me.mInLoad = False
            End With
        End If
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            Me.PlanszaTorSkok.Name = Me.TextBox_Nazwa.Text
            Me.PlanszaTorSkok.Redraw(Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub RadioButton_Przeskok_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_Przeskok.CheckedChanged
        Try
            Me.PlanszaTorSkok.Type = PlanszaTorSkok.Rodzaje.Przeskok
            Me.PlanszaTorSkok.Redraw(Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub RadioButton_Tunel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_Tunel.CheckedChanged
        Try
            Me.PlanszaTorSkok.Type = PlanszaTorSkok.Rodzaje.Tunel
            Me.PlanszaTorSkok.Redraw(Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ListBox_Drugi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_Drugi.SelectedIndexChanged
        Try
            ' With no selection, SelectedItem is Nothing and the cast yields Nothing, which clears
            ' the link; no redraw follows.
            Me.PlanszaTorSkok.RefJumpTrack = CType(ListBox_Drugi.SelectedItem, PlanszaTorSkok)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            ' Setting DialogResult closes a modally shown form, and the cell is redrawn once more
            ' on the way out.
            Me.DialogResult = DialogResult.OK
            Me.PlanszaTorSkok.Redraw(Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
