' Modal picker that lists every factory from ListaFabrykSystemow.WezListe and exposes the
' highlighted one through WybranaFabrykaSystemow after the dialog closes with OK.
Imports System.Windows.Forms

Public Class Systemy_fDodaj

  Public WybranySystem As FabrykaSystemu

  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    MyBase.OnLoad(e)

    For Each Fabryka As VelteVo.FabrykaSystemu In ListaFabrykSystemow.WezListe()
      ListBox_Systemy.Items.Add(Fabryka)
    Next
    ' Selecting the first entry means an immediate OK still yields a factory; with an empty list
    ' nothing is selected and the property returns Nothing.
    If ListBox_Systemy.Items.Count > 0 Then
      ListBox_Systemy.SelectedIndex = 0
    End If
  End Sub

  Public ReadOnly Property WybranaFabrykaSystemow() As FabrykaSystemu
    Get
      Return ListBox_Systemy.SelectedItem
    End Get
  End Property

  Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
    Try
      Me.DialogResult = System.Windows.Forms.DialogResult.OK
      Me.Close()
    Catch Ex As Exception
      MessageBox.Show(Me, Ex.Message)
    End Try
  End Sub

  Private Sub ListBox_Systemy_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox_Systemy.DoubleClick
    ' Double-clicking an entry acts as pressing OK.
    Button_OK_Click(Nothing, Nothing)
  End Sub

End Class
