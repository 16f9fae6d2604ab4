' Lets the user bind an element to an item of a DCC system: pick a system, then either an existing
' matching item or the kind of a new one. The caller must set Element, Engine, NrPodelementu and
' BindType before showing the form. OnLoad fills the system list and preselects the first system
' that offers new items for the element's item type. Changing the system refills both item lists,
' picking from either list checks its radio button, and OK sets DialogResult.
Imports WelraTix

Public Class Plansza_fPolaczZ

    ''' <summary>
    ''' Must be set before the form loads, because the element is asked for its item type using
    ''' NrPodelementu and BindType.
    ''' </summary>
    Public Element As IBindToDCCItem

    Public Engine As DccEngine
    Public NrPodelementu As Integer
    Public BindType As Integer

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Binding a non-empty list can already raise SelectedIndexChanged, which fills the item
        ' lists for the first system.
        Me.ComboBox_SystemyDCC.DataSource = Me.Engine.Systemy

        If Engine.Systemy.Count = 0 Then
            MessageBox.Show(Me, My.Resources.Plansza_fPolaczZ_NoDCCSystems)
            ' With no systems the form stays open, with empty lists.
            Exit Sub
        End If

        Dim GoodSystemFound As Boolean = False

        For Each System As SystemBaza In Engine.Systemy

            Dim DccItemType As SystemBaza.DccItemTypes = Element.GetDccItemType(NrPodelementu, BindType)

            ' The first system with at least one new-item kind wins, and selecting it refills the
            ' lists through the handler below.
            If System.PodajListeNowychElementow(DccItemType).Count > 0 Then
                ComboBox_SystemyDCC.SelectedItem = System
                GoodSystemFound = True

                Exit For
            End If
        Next

        If GoodSystemFound = False Then
            MessageBox.Show(Me, My.Resources.Plansza_fPolaczZ_NoGoodDCCSystem)
        End If
    End Sub

    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OK.Click
        ' On a modal dialog, setting DialogResult closes the form with OK.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    Private Sub ComboBox_SystemyDCC_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_SystemyDCC.SelectedIndexChanged
        Try
            If Me.ComboBox_SystemyDCC.SelectedItem IsNot Nothing Then

                Dim System As SystemBaza
                System = CType(ComboBox_SystemyDCC.SelectedItem, SystemBaza)

                Dim DccItemType As SystemBaza.DccItemTypes = Element.GetDccItemType(NrPodelementu, BindType)

                ComboBox_Istniejace.DataSource = System.PodajListePasujacychElementow(DccItemType)
                ComboBox_RodzajNowego.DataSource = System.PodajListeNowychElementow(DccItemType)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_RodzajNowego_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_RodzajNowego.SelectedIndexChanged
        Try
            ' Choosing a kind switches the dialog to creating a new item.
            Me.RadioButton_Nowe.Checked = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Istniejace_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_Istniejace.SelectedIndexChanged
        Try
            Me.RadioButton_Istniejacy.Checked = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
