' Dialog for editing the scale list held by Engine; Engine must be assigned before the form loads,
' because OnLoad reads Engine.Scales to fill the list box. Selecting an entry stores it in m,
' shows the edit panel and copies the name, divisor and default flag into the controls. Edits in
' those controls are written back to m, and most of them set Engine.Dirty. Adding, deleting and
' reordering change the list box, and reordering also moves the same index in Engine.Scales, so
' both lists must keep the same order.
Imports CydaRio
Imports WelraTix

Public Class Form_Gauges : Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region


#Region " Variables "

    Public Engine As DccEngine
    ''' <summary>
    ''' Scale currently selected in the list box; Nothing when nothing is selected, which makes the
    ''' edit handlers do nothing.
    ''' </summary>
    Private m As WelraTix.Scale
    ''' <summary>
    ''' True only while ListBox_SelectedIndexChanged copies m into the controls.
    ''' </summary>
    Private InLoad As Boolean = False

#End Region


#Region " Form "

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ Initialize controls and display data
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        'Populate scales list box
        Dim M_ As WelraTix.Scale
        For Each M_ In Engine.Scales
            ListBox.Items.Add(M_)
        Next
        ' Nothing is selected in an empty list, so SelectedIndexChanged would not fire; calling
        ' the handler directly leaves m as Nothing and hides the panel.
        If ListBox.Items.Count = 0 Then
            ListBox_SelectedIndexChanged(Me, Nothing)
        Else
            ListBox.SelectedIndex = 0
        End If

        MyBase.OnLoad(e)
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ F1 = Help
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Returning True marks F1 as handled, so the base class does not process it further.
        If keyData = Windows.Forms.Keys.F1 Then
            Button_Pomoc_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
    Private Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click
        ' The help call is skipped when Form_Start is Nothing.
        If Form_Start IsNot Nothing Then
            Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_SKALE_EN, ExportIds.HelpTopicIds.HELP_SKALE)
        End If
    End Sub

#End Region


#Region " Scales Panel "

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ Select Scale
    Private Sub ListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox.SelectedIndexChanged
        Try

            m = ListBox.SelectedItem
            ' The panel is changed only when its visibility disagrees with the selection. For
            ' example, with no selection and a visible panel, True = True, so the panel is hidden.
            If (m Is Nothing) = Panel1.Visible Then
                Dim B As Boolean = (m IsNot Nothing)
                Panel1.Visible = B
            End If
            If m IsNot Nothing Then
                ' Assigning the text boxes raises their TextChanged handlers; the values written
                ' back match m, so neither handler changes anything.
                InLoad = True
                TextBox_Nazwa.Text = m.Nazwa
                TextBox_Dzielnik.Text = CStr(m.Dzielnik)
                If (Engine.DefaultScale Is m) Then
                    CheckBox_Domyslna.Checked = True
                Else
                    CheckBox_Domyslna.Checked = False
                End If
                InLoad = False
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ Add Scale
    Private Sub Button_Dodaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Dodaj.Click
        Try
            Dim M_ As New WelraTix.Scale
            M_.Engine = Engine
            ListBox.Items.Add(M_)
            ' Selecting the new item raises SelectedIndexChanged, which makes it m and loads its
            ' empty fields into the panel.
            ListBox.SelectedItem = M_
            Engine.Dirty = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ Delete Scale
    Private Sub Button_Usun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Usun.Click
        Try
            If ListBox.SelectedItem IsNot Nothing AndAlso _
                    MessageBox.Show(Me, My.Resources.Systemy_fSkale_Delete_UI, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                Dim Idx As Integer = ListBox.SelectedIndex
                Dim M_ As WelraTix.Scale = ListBox.SelectedItem
                M_.Engine = Nothing
                ListBox.Items.Remove(M_)
                ' When the last item is removed, the selection moves back one. For example,
                ' deleting index 2 of 3 leaves 2 items, so index 1 is selected. Deleting the only
                ' item gives -1, which clears the selection and hides the panel.
                If Idx >= ListBox.Items.Count Then Idx = Idx - 1
                ListBox.SelectedIndex = Idx
                Engine.Dirty = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region


#Region " Controls "

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ Zamykanie formularza

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Try
            ' Setting DialogResult closes the form when it is shown modally.
            DialogResult = System.Windows.Forms.DialogResult.OK

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ Zmiana nazwy skali
    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            If m IsNot Nothing Then
                If Not (m.Nazwa = TextBox_Nazwa.Text) Then
                    m.Nazwa = TextBox_Nazwa.Text
                    Engine.Dirty = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ Dzielnik skali
    Private Sub TextBox_Dzielnik_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Dzielnik.TextChanged
        Try
            If m IsNot Nothing Then
                ' An empty box is left alone so the user can clear it and type again; m keeps its
                ' old divisor.
                If TextBox_Dzielnik.Text.Length > 0 Then
                    If IsNumeric(TextBox_Dzielnik.Text) = False Then
                        ' Non-numeric text is replaced with the stored value, which raises this
                        ' handler again with numeric text that equals m.Dzielnik.
                        TextBox_Dzielnik.Text = CStr(m.Dzielnik)
                    ElseIf (Not m.Dzielnik = CInt(TextBox_Dzielnik.Text)) Then
                        m.Dzielnik = CInt(TextBox_Dzielnik.Text)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ Skala domyślna
    Private Sub CheckBox_Domyslna_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Domyslna.Click
        Try
            ' The check state has already been toggled when Click runs. Unchecked here means the
            ' user tried to clear the default, so it is checked again; the default can only move
            ' by checking another scale.
            If (CheckBox_Domyslna.Checked = False) Then
                CheckBox_Domyslna.Checked = True
            Else
                If m IsNot Nothing Then
                    Engine.DefaultScale = m
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ Kolejność skal
    Private Sub Button_WGore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WGore.Click
        Try
            Dim Idx As Integer = ListBox.SelectedIndex
            ' Index 0 cannot move up, and -1 (no selection) fails this test too.
            If Idx > 0 Then
                Dim Temp As Object = ListBox.Items(Idx)
                ListBox.Items.RemoveAt(Idx)
                ListBox.Items.Insert(Idx - 1, Temp)
                ' The same index is moved in Engine.Scales, which relies on the list box order
                ' matching it. For example, Idx 2 becomes 1 in both lists.
                Temp = Engine.Scales(Idx)
                Engine.Scales.RemoveAt(Idx)
                Engine.Scales.Insert(Idx - 1, Temp)
                Engine.Dirty = True
                ListBox.SelectedIndex = Idx - 1
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub Button_WDol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WDol.Click
        Try
            Dim Idx As Integer = ListBox.SelectedIndex
            ' With no selection, Idx is -1, so this test passes while RemoveAt(-1) throws; the
            ' Catch shows that message.
            If Idx + 1 < ListBox.Items.Count Then
                Dim Temp As Object = ListBox.Items(Idx)
                ListBox.Items.RemoveAt(Idx)
                ListBox.Items.Insert(Idx + 1, Temp)
                Temp = Engine.Scales(Idx)
                Engine.Scales.RemoveAt(Idx)
                Engine.Scales.Insert(Idx + 1, Temp)
                Engine.Dirty = True
                ListBox.SelectedIndex = Idx + 1
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region

End Class
