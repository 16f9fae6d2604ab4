' Dialog for browsing and deleting the elements of the engine's systems, built as a cascade of
' selection handlers. Picking a system binds its element list, picking an element binds its
' WezListeWieziDoElementowPulpituRO list, and picking an entry there shows a matching
' configuration panel. Engine must be assigned before the form loads, because OnLoad binds the
' combo box to Engine.Systemy.
Imports System.Windows.Forms

Public Class Systemy_fElementy

  Public Engine As WelraTix.DccEngine

#Region "Form"

  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    MyBase.OnLoad(e)

    ' Setting the data source selects the first system, which raises SelectedIndexChanged and
    ' fills the element and Wiezi lists in turn.
    ComboBox_Systemy.DataSource = Engine.Systemy
  End Sub

  Protected Overloads Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
    ' F1 is caught here so help opens wherever focus is; returning True marks the key as handled.
    If keyData = Keys.F1 Then
      Button_Pomoc_Click(Nothing, Nothing)
      Return True
    Else
      Return MyBase.ProcessDialogKey(keyData)
    End If
  End Function

  Private Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click
    ' Help is shown only when Form_Start exists; otherwise F1 does nothing.
    If Form_Start IsNot Nothing Then
      Form_Start.Help_Pokaz(VelteVo.ExportIds.HelpTopicIds.HELP_ELEMENTYDCC_EN, VelteVo.ExportIds.HelpTopicIds.HELP_ELEMENTYDCC)
    End If
  End Sub

#End Region

#Region "Elementy"

  Private Sub ComboBox_Systemy_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_Systemy.SelectedIndexChanged
    Try
      Dim Baza As WelraTix.SystemBaza = ComboBox_Systemy.SelectedItem
      ListBox_Elementy.DataSource = Baza.WezListeElementowRO()
    Catch Ex As Exception
      MessageBox.Show(Me, Ex.Message)
    End Try
  End Sub

  Private Sub ListBox_Elementy_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox_Elementy.SelectedIndexChanged
    Try
      Dim Element As WelraTix.SystemElementBaza = ListBox_Elementy.SelectedItem
      If Element Is Nothing Then
        ListBox_Wiezi.DataSource = Nothing
      Else
        ListBox_Wiezi.DataSource = Element.WezListeWieziDoElementowPulpituRO()
      End If
    Catch Ex As Exception
      MessageBox.Show(Me, Ex.Message)
    End Try
  End Sub

  Private Sub ListBox_Wiezi_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox_Wiezi.SelectedIndexChanged
    Try
      Dim Wiez As WelraTix.WiezSystemAPulpit = ListBox_Wiezi.SelectedItem
      If Wiez Is Nothing Then
        ' Disposing a control also removes it from Panel.Controls, so index 0 always refers to the
        ' next remaining control and the loop ends.
        Do While Panel.Controls.Count > 0
          Panel.Controls(0).Dispose()
        Loop
        Panel.Controls.Clear()
      Else
        Dim Subform As Systemy_fWiezi_ParametryPanel
        ' A new subform is always created, and is kept only if it is needed.
        Subform = ListaFabrykSystemow.WezListe().SzukajPodformuKonfiguracjiElementu(Panel, Wiez.ElementSystemu)
        Dim DodajSubForm As Boolean = False
        If Panel.Controls.Count > 0 Then
          ' When the panel already shows a subform of the same type, that instance is reused and
          ' the new one is disposed. Otherwise the old subform is disposed and the new one is
          ' added, so the panel holds at most one subform.
          If Panel.Controls(0).GetType() Is Subform.GetType() Then
            DodajSubForm = True
          Else
            Dim Stary As Control = Panel.Controls(0)
            Panel.Controls.RemoveAt(0)
            Stary.Dispose()
          End If
        End If
        If Not DodajSubForm Then
          Panel.Controls.Add(Subform)
        Else
          Subform.Dispose()
          Subform = Panel.Controls(0)
        End If
        ' Reused and new subforms alike reload their data from the newly selected element.
        Subform.WczytajDane(Wiez.ElementSystemu)
      End If
    Catch Ex As Exception
      MessageBox.Show(Me, Ex.Message)
    End Try
  End Sub

#End Region

  Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
    Try
      ' On a modal dialog, setting DialogResult closes the form.
      Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Catch Ex As Exception
      MessageBox.Show(Me, Ex.Message)
    End Try
  End Sub


  Private Sub Button_Skasuj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Skasuj.Click
    Try
      Dim Element As WelraTix.SystemElementBaza = ListBox_Elementy.SelectedItem
      If Element Is Nothing Then Exit Sub
      If MessageBox.Show(Me, My.Resources.Systemy_fElementy_Delete_UI, "", MessageBoxButtons.YesNo) <> System.Windows.Forms.DialogResult.Yes Then Exit Sub
      ' The index is saved before the lists are rebuilt so the selection can stay at the same
      ' position.
      Dim prevNum As Integer = ListBox_Elementy.SelectedIndex
      Element.System = Nothing
      ' Re-running the combo handler rebinds the element list without the deleted element.
      ComboBox_Systemy_SelectedIndexChanged(Nothing, Nothing)

      ' Keeps the same position when possible; deleting the last of four items (index 3) leaves
      ' three, so 3 < 3 fails and index 2 is selected.
      If prevNum < ListBox_Elementy.Items.Count Then
        ListBox_Elementy.SelectedIndex = prevNum
      Else
        ListBox_Elementy.SelectedIndex = prevNum - 1
      End If

      ' Deleting the only element selects index -1, so the handler is called directly to clear the
      ' Wiezi list and the panel.
      If ListBox_Elementy.SelectedIndex = -1 Then
        ListBox_Elementy_SelectedIndexChanged(Nothing, Nothing)
      End If

    Catch Ex As Exception
      MessageBox.Show(Me, Ex.Message)
    End Try
  End Sub
End Class
