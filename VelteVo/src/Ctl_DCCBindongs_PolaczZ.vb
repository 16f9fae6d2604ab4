' A dialog for linking an element to a DCC item from one of the engine's DCC systems, either an
' existing item or a new one of a chosen kind. On load it lists the systems and preselects the
' first one able to create a new item of the element's type. Changing the system refills both item
' lists. Picking in either list checks the matching radio button. Element, Engine, NrPodelementu
' and RodzajWiezi must be set before the dialog loads.
Imports System.Windows.Forms

Public Class Ctl_DCCBindongs_PolaczZ

    Public Element As WelraTix.IBindToDCCItem
    Public Engine As WelraTix.DccEngine
    Public NrPodelementu As Integer 'z jakiego podelementu brac
    Public RodzajWiezi As Integer

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Binding the list can itself raise SelectedIndexChanged, which fills the item lists for
        ' the first system.
        Me.ComboBox_SystemyDCC.DataSource = Me.Engine.Systemy

        If Me.Engine.Systemy.Count = 0 Then
            MessageBox.Show(Me, My.Resources.Plansza_fPolaczZ_NoDCCSystems)
        Else
            Dim Ok As Boolean = False
            For Each System As WelraTix.SystemBaza In Me.Engine.Systemy
                Dim Daje As WelraTix.SystemBaza.DccItemTypes = Element.GetDccItemType(NrPodelementu, Me.RodzajWiezi)

                ' A system qualifies only if it offers at least one new item of this type; its
                ' existing matching items are not considered.
                If System.PodajListeNowychElementow(Daje).Count > 0 Then
                    Me.ComboBox_SystemyDCC.SelectedItem = System
                    Ok = True
                    Exit For
                End If
            Next
            ' When no system qualifies, the list keeps whatever selection binding gave it and the
            ' user is only warned.
            If (Not Ok) Then
                MessageBox.Show(Me, My.Resources.Plansza_fPolaczZ_NoGoodDCCSystem)
            End If
        End If
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        ' Only closes with OK; the chosen item and mode are not read here.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ComboBox_SystemyDCC_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_SystemyDCC.SelectedIndexChanged
        Try
            If Me.ComboBox_SystemyDCC.SelectedItem IsNot Nothing Then
                Dim System As WelraTix.SystemBaza = CType(Me.ComboBox_SystemyDCC.SelectedItem, WelraTix.SystemBaza)
                Dim Daje As WelraTix.SystemBaza.DccItemTypes = Me.Element.GetDccItemType(NrPodelementu, Me.RodzajWiezi)

                ' Any error from the system is shown in a message box rather than rethrown.
                Me.ComboBox_Istniejace.DataSource = System.PodajListePasujacychElementow(Daje)
                Me.ComboBox_RodzajNowego.DataSource = System.PodajListeNowychElementow(Daje)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_RodzajNowego_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_RodzajNowego.SelectedIndexChanged
        Try
            ' Choosing a kind of new item switches the dialog to create-new mode.
            Me.RadioButton_Nowe.Checked = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Istniejace_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Istniejace.SelectedIndexChanged
        Try
            ' Choosing an existing item switches the dialog to link-existing mode.
            Me.RadioButton_Istniejacy.Checked = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
