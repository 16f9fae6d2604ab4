Imports CydaRio
Imports CydaRioWin
Imports WelraTix
Imports SolvaVan
Imports System.ComponentModel

Partial Public Class Form_Lokomotywy
  Inherits System.Windows.Forms.Form

  Private WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
  Private WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
  Private WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape

  Protected Overrides Sub OnLoad(e As EventArgs)
    InLoad = True

    Try
      CoalGroup_OrgText = Coal_GroupBox.Text
      WaterGroup_OrgText = Water_GroupBox.Text
      OilGroup_OrgText = Oil_GroupBox.Text

      'Muszę zapamietać swoją lokomotywę
      Dim myLocomotywa As Train = Me.AktLokomotywa

      'Wstawienie list
      For Each System As SystemBaza In Me.Engine.Systemy
        If System.IsLocSupported Then
          ComboBox_SystemyDCC.Items.Add(System)
        End If
      Next
      For Each Skala As Scale In Me.Engine.Scales
        ComboBox_Skala.Items.Add(Skala)
      Next

      Me.ComboBox_CVSet.myDataSource = Engine.CVSets
      Me.TrainTab_ComboBox.DataSource = Me.Engine.TrainTabs
      ' Setting DataSource makes the list select its first item and raise its selection events
      ' while InLoad is still True.
      Me.ListBox_Lokomotywy.DataSource = Me.Engine.Trains
      ' Called after the lists are filled, so Load handlers already see the data, and still inside
      ' Try, so InLoad stays True for them.
      MyBase.OnLoad(e)

      Me.Ctl_WFEventList1.myEngine = Engine

      If myLocomotywa IsNot Nothing Then
        ' Matches by reference with Is, so only the very same instance is selected; if none
        ' matches, the first item stays selected.
        For Each mLoc As Train In Me.ListBox_Lokomotywy.DataSource
          If mLoc Is myLocomotywa Then
            Me.ListBox_Lokomotywy.SelectedItem = mLoc
            Exit For
          End If
        Next
      End If
			' Called directly because assigning the item that is already selected raises no change
			' event; the handler must accept Nothing arguments.
			ListBox_Lokomotywy_SelectedValueChanged(Nothing, Nothing)
    Finally
      ' Cleared in Finally so a failed load does not leave the form in load mode.
      InLoad = False
    End Try

  End Sub

  Protected Overrides Sub OnClosed(e As EventArgs)
    If Engine IsNot Nothing Then
      ' Raises a Reset change so every control bound to the shared list rereads it; the cast fails
      ' if Trains is not a BindingList(Of Train).
      CType(Engine.Trains, BindingList(Of Train)).ResetBindings()
    End If
  End Sub

  Protected Overrides Function ProcessDialogKey(keyData As System.Windows.Forms.Keys) As Boolean
    Dim ProcessDialogKey_Return As Boolean
    ' keyData includes modifiers, so only plain F1 matches, not Shift+F1. Handling it here works
    ' whichever control has focus.
    If keyData = Keys.F1 Then
      Button_Pomoc_Click(Nothing, Nothing)
      ProcessDialogKey_Return = True
    Else
      ProcessDialogKey_Return = MyBase.ProcessDialogKey(keyData)

    End If
    Return ProcessDialogKey_Return
  End Function

  Private Sub Button_Pomoc_Click(sender As Object, e As EventArgs) Handles Button_Pomoc.Click
    ' Checks the backing field because reading My.Forms.Form_Start creates the form when none
    ' exists.
    If My.Forms.m_Form_Start IsNot Nothing Then
      My.Forms.Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_LOKOMOTYWY_EN, ExportIds.HelpTopicIds.HELP_LOKOMOTYWY)
    End If
  End Sub

End Class
