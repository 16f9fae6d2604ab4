' Shows the bind names of the current bindable item, and for the selected name and sub-item number
' it looks up a matching WiezSystemAPulpit in BindList and hosts that element's settings control
' in Panel. Setting OurPolaczenieZDCC refills the list, and setting OurCellSubItemNo re-runs the
' lookup. Button_Polacz opens Ctl_DCCBindongs_PolaczZ with the item, engine, sub-item number and
' bind type. From the dialog's result it detaches the old binding, creates a new one or leaves
' things alone, then refreshes the panel through the same selection handler.
Imports System.Windows.Forms

Public Class Ctl_DCCBindings
    ''' <summary>
    ''' Item whose bindings are shown; when it is Nothing the list is empty and both handlers do
    ''' nothing beyond clearing the panel.
    ''' </summary>
    Private m_PolaczenieZDCC As WelraTix.IBindToDCCItem
    ''' <summary>
    ''' 1-based sub-item number compared with CellSubItemNo_1Base during lookup; defaults to 1.
    ''' </summary>
    Private m_CellSubItemNo As Integer = 1
    Private m_Engine As WelraTix.DccEngine


    Public Property OurPolaczenieZDCC() As WelraTix.IBindToDCCItem
        Get
            Return m_PolaczenieZDCC
        End Get
        Set(ByVal value As WelraTix.IBindToDCCItem)
            m_PolaczenieZDCC = value
            If value IsNot Nothing Then
                ListBox_Wiezi.DataSource = value.GetListOfBindNames()
            Else
                ListBox_Wiezi.DataSource = Nothing
            End If
        End Set
    End Property
    Public Property OurCellSubItemNo() As Integer
        Get
            Return m_CellSubItemNo
        End Get
        Set(ByVal value As Integer)
            m_CellSubItemNo = value
            ' Re-runs the lookup so the panel follows the new sub-item number; the handler reads
            ' neither sender nor e, so passing Nothing is harmless.
            ListBox_Wiezi_SelectedIndexChanged(Nothing, Nothing)
        End Set
    End Property
    Public Property OurEngine() As WelraTix.DccEngine
        Get
            Return m_Engine
        End Get
        Set(ByVal value As WelraTix.DccEngine)
            ' Stored only to be handed to the dialog in Button_Polacz_Click; setting it does not
            ' refresh anything.
            m_Engine = value
        End Set
    End Property

    Private Sub ListBox_Wiezi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_Wiezi.SelectedIndexChanged
        Try
            Dim IstniejeWiez As Boolean = False
            Dim Wiez As WelraTix.WiezSystemAPulpit = Nothing
            ' Match rule: the first entry in BindList with the selected BindType and the current
            ' sub-item number; later duplicates are never reached.
            If ListBox_Wiezi.SelectedItem IsNot Nothing AndAlso OurPolaczenieZDCC IsNot Nothing Then
                Dim ItemNew As WelraTix.BindNameWithType = CType(ListBox_Wiezi.SelectedItem, WelraTix.BindNameWithType)
                For Each Item As WelraTix.WiezSystemAPulpit In OurPolaczenieZDCC.BindList
                    If Item.BindType = ItemNew.BindType AndAlso Item.CellSubItemNo_1Base = OurCellSubItemNo Then
                        IstniejeWiez = True
                        Wiez = Item
                        Exit For
                    End If
                Next
            End If
            If IstniejeWiez = False Then
                ' No binding found: the first child is disposed and the panel emptied, so a stale
                ' settings control is not left showing.
                If Panel.Controls.Count > 0 Then Panel.Controls.Item(0).Dispose()
                Panel.Controls.Clear()
            Else
                ' The factory result is cast to Systemy_fWiezi_ParametryPanel; any other type
                ' throws, and the Catch below reports it.
                Dim NewControl As Systemy_fWiezi_ParametryPanel = CType(ListaFabrykSystemow.WezListe.SzukajPodformuKonfiguracjiElementu(Panel, Wiez.ElementSystemu), Systemy_fWiezi_ParametryPanel)
                ' The flag is reused here to mean the panel already holds a control of the same
                ' type.
                IstniejeWiez = False
                If Panel.Controls.Count > 0 Then
                    ' A control of the same type is kept, which avoids flicker; a different one is
                    ' removed from the panel before it is disposed.
                    If Panel.Controls.Item(0).GetType Is NewControl.GetType Then
                        IstniejeWiez = True
                    Else
                        Dim Stary As Control = Panel.Controls.Item(0)
                        Panel.Controls.RemoveAt(0)
                        Stary.Dispose()
                    End If
                End If
                If IstniejeWiez = False Then
                    Panel.Controls.Add(NewControl)
                Else
                    NewControl = CType(Panel.Controls.Item(0), Systemy_fWiezi_ParametryPanel)
                End If
                ' Whichever control ends up in the panel is loaded with the found binding's
                ' element.
                NewControl.WczytajDane(Wiez.ElementSystemu)
            End If
        Catch ex As Exception
            ' Errors are shown to the user instead of escaping the event handler.
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Polacz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Polacz.Click
        Try
            ' Binding needs both a selected name and an item.
            If ListBox_Wiezi.SelectedItem Is Nothing OrElse OurPolaczenieZDCC Is Nothing Then Exit Sub
            Dim ItemNew As WelraTix.BindNameWithType = CType(ListBox_Wiezi.SelectedItem, WelraTix.BindNameWithType)
            ' Using disposes the dialog after its radio buttons and combo boxes have been read
            ' below.
            Using Dlg As New Ctl_DCCBindongs_PolaczZ
            Dlg.Element = OurPolaczenieZDCC
            Dlg.Engine = OurEngine
            Dlg.NrPodelementu = OurCellSubItemNo
            Dlg.RodzajWiezi = ItemNew.BindType

            ' Cancelling leaves every binding unchanged and skips the refresh.
            If Dlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

            ' Same match rule as in ListBox_Wiezi_SelectedIndexChanged.
            Dim ItemIstniejace As WelraTix.WiezSystemAPulpit = Nothing
            Dim Istniejace As Boolean = False
            For Each Item As WelraTix.WiezSystemAPulpit In OurPolaczenieZDCC.BindList
                If Item.BindType = ItemNew.BindType AndAlso Item.CellSubItemNo_1Base = OurCellSubItemNo Then
                    Istniejace = True
                    ItemIstniejace = Item
                    Exit For
                End If
            Next

            ' Zaden detaches the existing binding only after the user answers Yes; with no
            ' existing binding it does nothing.
            If Dlg.RadioButton_Zaden.Checked Then
                If Istniejace Then
                    If MessageBox.Show(Me, My.Resources.Resources.Plansza_f_Bind_Unbind, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        ItemIstniejace.Odlacz()
                    End If
                End If
            ElseIf Dlg.RadioButton_Istniejacy.Checked Then
                ' Rebinds only if an element is chosen and differs by reference from the one
                ' already bound; choosing the already-bound element changes nothing.
                If Dlg.ComboBox_Istniejace.SelectedItem IsNot Nothing AndAlso (Not Istniejace OrElse ItemIstniejace.ElementSystemu IsNot Dlg.ComboBox_Istniejace.SelectedItem) Then
                    If Istniejace Then
                        ItemIstniejace.Odlacz()
                    End If
                    ' The new binding takes the chosen element, the item, and the dialog's
                    ' sub-item number and bind type.
                    ItemIstniejace = New WelraTix.WiezSystemAPulpit(CType((Dlg.ComboBox_Istniejace.SelectedItem), WelraTix.SystemElementBaza), OurPolaczenieZDCC, Dlg.NrPodelementu, Dlg.RodzajWiezi)
                End If
            ElseIf Dlg.RadioButton_Nowe.Checked Then
                If Dlg.ComboBox_RodzajNowego.SelectedItem IsNot Nothing Then
                    If Istniejace Then
                        ItemIstniejace.Odlacz()
                    End If
                    Dim RodzajElementu As WelraTix.SystemElementBaza = CType(Dlg.ComboBox_RodzajNowego.SelectedItem, WelraTix.SystemElementBaza)
                    ' The new element gets the system chosen in ComboBox_SystemyDCC; with nothing
                    ' selected it gets Nothing.
                    RodzajElementu.System = CType(Dlg.ComboBox_SystemyDCC.SelectedItem, WelraTix.SystemBaza)
                    ItemIstniejace = New WelraTix.WiezSystemAPulpit(RodzajElementu, OurPolaczenieZDCC, Dlg.NrPodelementu, Dlg.RodzajWiezi)
                End If
            End If
            ' Refreshes the panel to show the new state; this runs after every OK, even when no
            ' choice changed anything.
            ListBox_Wiezi_SelectedIndexChanged(Me, New EventArgs)
            End Using
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
