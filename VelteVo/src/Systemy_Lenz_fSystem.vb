' Provides the settings panel for a Lenz command-station system: assigning ParametrySystemu copies
' the object's values into the controls, and each control's change handler writes its edited value
' back into that same object. Because the setter assigns m_System before filling the controls, the
' change events it triggers pass their null checks and write the loaded values straight back.
' OnLoad must fill the device-kind list before a system is assigned, since the setter walks that
' list. The owner must also set Formularz so that renames can refresh its list. Handler errors are
' shown in a message box instead of propagating.
Imports CydaRioWin

Public Class Systemy_Lenz_fSystem
    Inherits Systemy_fSystemy_ParametryPanel

    Private m_System As WelraTix.Lenz.LenzSystem
    Public Property ParametrySystemu() As WelraTix.Lenz.LenzSystem
        Get
            Return m_System
        End Get
        Set(ByVal value As WelraTix.Lenz.LenzSystem)
            ' Stored first so the change events fired by the assignments below already see the new
            ' object.
            m_System = value
            If Not value Is Nothing Then
                TextBox_Nazwa.Text = m_System.Nazwa
                ComboBox_Com.Text = m_System.PortName
                ComboBox_Predkosc.Text = m_System.BaudRate
                TextBox_czasAwarii.Value = m_System.CzasAwarii
                TextBox_czasPrzelaczania.Value = m_System.CzasPrzelaczenia
                WaitTimeAfterNoRespondCommand_NumericUpDown.Value = m_System.WaitTimeAfterNoRespondCommand
                DontReadInitState_CheckBox.Checked = m_System.DontReadInitStateFromCommandStation
                ' Selects the list entry whose mRodzaj matches the stored kind. If none matches,
                ' the previous selection stays. The list comes from OnLoad, so this relies on
                ' OnLoad having run first.
                For Each it As WelraTix.Lenz.LenzSystem.RodzajeUrzadzen_Item In ComboBox_RodzajUrzadzenia.DataSource
                    If it.mRodzaj = m_System.RodzajUrzadzenia Then
                        ComboBox_RodzajUrzadzenia.SelectedItem = it
                        Exit For
                    End If
                Next
                NetAddress_TextBox.Text = m_System.NetAddress
                NetPort_TextBox.Text = m_System.NetPort
                AltDriver_CheckBox.Checked = m_System.AltDriver
                F13ByRoco_CheckBox.Checked = m_System.F13forRoco
            End If
        End Set
    End Property

    ''' <summary>
    ''' The base-class SystemBaza is converted implicitly to LenzSystem by the setter, so passing
    ''' any other kind of system raises a cast error here.
    ''' </summary>
    Public Overrides Sub WczytajDane(ByVal System As WelraTix.SystemBaza)
        ParametrySystemu = System
    End Sub


    ''' <summary>
    ''' The owning list form. Renames call its OdswierzListe, so it must be set before the name can
    ''' be edited.
    ''' </summary>
    Public Formularz As Systemy_fSystemy
    Public Sub New()

        ' Wywołanie wymagane przez Projektanta formularzy systemu Windows.
        InitializeComponent()

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        ' Bound before MyBase.OnLoad so the list already exists when Load handlers run or a system
        ' is assigned.
        ComboBox_RodzajUrzadzenia.DataSource = WelraTix.Lenz.LenzSystem.RodzajeUrzadzen_Lista
        MyBase.OnLoad(e)

    End Sub


    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' Empty text is ignored, so clearing the box keeps the last stored name.
            If Not m_System Is Nothing And Len(TextBox_Nazwa.Text) Then
                ' Comparing first avoids refreshing the owner's list when the setter reloads an
                ' unchanged name.
                If m_System.Nazwa <> TextBox_Nazwa.Text Then
                    m_System.Nazwa = TextBox_Nazwa.Text
                    Formularz.OdswierzListe(m_System.Nazwa)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Com_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Com.TextChanged
        Try
            If Not m_System Is Nothing And Len(ComboBox_Com.Text) Then m_System.PortName = ComboBox_Com.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Predkosc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Predkosc.TextChanged
        Try
            If Not m_System Is Nothing And Len(ComboBox_Predkosc.Text) Then
                ' A non-numeric speed only shows a message and leaves BaudRate unchanged. For
                ' example, typing "96a0" keeps the previous rate.
                If Not IsNumeric(ComboBox_Predkosc.Text) Then
                    MessageBox.Show(Me, My.Resources.Systemy_Lenz_fSystem_ComSpeed)
                Else : m_System.BaudRate = ComboBox_Predkosc.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_czasAwarii_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_czasAwarii.TextChanged
        Try
            If TextBox_czasAwarii.Text.Length > 0 Then
                ' A non-numeric entry is replaced with the stored value. That reassignment fires
                ' this handler again with numeric text, which is then written back.
                If Not IsNumeric(TextBox_czasAwarii.Text) Then
                    TextBox_czasAwarii.Text = m_System.CzasAwarii
                Else : m_System.CzasAwarii = TextBox_czasAwarii.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_czasPrzelaczania_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_czasPrzelaczania.TextChanged
        Try
            If TextBox_czasPrzelaczania.Text.Length > 0 Then
                If Not IsNumeric(TextBox_czasPrzelaczania.Text) Then
                    TextBox_czasPrzelaczania.Text = m_System.CzasPrzelaczenia
                Else : m_System.CzasPrzelaczenia = TextBox_czasPrzelaczania.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub WaitTimeAfterNoRespondCommand_NumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WaitTimeAfterNoRespondCommand_NumericUpDown.ValueChanged
        Try
            ' Convert.ToInt32 on a Decimal rounds to the nearest integer, with halves going to the
            ' even value, so 2.5 becomes 2 and 3.5 becomes 4.
            m_System.WaitTimeAfterNoRespondCommand = Convert.ToInt32(WaitTimeAfterNoRespondCommand_NumericUpDown.Value)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_RodzajUrzadzenia_SelectedIndexChanged(ByVal sender As System.Object, ByVal ea As System.EventArgs) Handles ComboBox_RodzajUrzadzenia.SelectedIndexChanged
        If Not m_System Is Nothing Then
            Try
                If Not ComboBox_RodzajUrzadzenia.SelectedItem Is Nothing Then
                    Dim it As WelraTix.Lenz.LenzSystem.RodzajeUrzadzen_Item = ComboBox_RodzajUrzadzenia.SelectedItem
                    m_System.RodzajUrzadzenia = it.mRodzaj
                    ' Redisplays whatever BaudRate the object reports after its kind has changed.
                    ComboBox_Predkosc.Text = m_System.BaudRate
                    ' The wait time is editable only for LI101F. For any other kind it is forced
                    ' to 0, and that change fires ValueChanged, which stores 0 in the system.
                    WaitTimeAfterNoRespondCommand_NumericUpDown.Enabled = it.mRodzaj = WelraTix.Lenz.LenzSystem.RodzajeUrzadzen.LI101F
                    If Not it.mRodzaj = WelraTix.Lenz.LenzSystem.RodzajeUrzadzen.LI101F Then WaitTimeAfterNoRespondCommand_NumericUpDown.Value = 0
                    ' Serial and network settings are mutually exclusive. For LINet, val is False,
                    ' so COM and speed are disabled and the network address and port are enabled;
                    ' for every other kind the reverse holds.
                    Dim val As Boolean = (it.mRodzaj <> WelraTix.Lenz.LenzSystem.RodzajeUrzadzen.LINet)
                    ComboBox_Com.Enabled = val
                    ComboBox_Predkosc.Enabled = val
                    NetPort_TextBox.Enabled = Not val
                    NetAddress_TextBox.Enabled = Not val
                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message)
            End Try
        End If
    End Sub

    Private Sub DontReadInitState_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DontReadInitState_CheckBox.CheckedChanged
        If Not m_System Is Nothing Then
            Try
                m_System.DontReadInitStateFromCommandStation = DontReadInitState_CheckBox.Checked
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message)
            End Try
        End If
    End Sub

    Private Sub NetPort_TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetPort_TextBox.TextChanged
        Try
            ' Empty port text is skipped, so the last port stays stored while the box is being
            ' cleared.
            If Not m_System Is Nothing And NetPort_TextBox.Text.Length > 0 Then m_System.NetPort = NetPort_TextBox.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub NetAddress_TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetAddress_TextBox.TextChanged
        Try
            ' Unlike the port, the address is stored even when empty.
            If Not m_System Is Nothing Then m_System.NetAddress = NetAddress_TextBox.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub AltDriver_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AltDriver_CheckBox.CheckedChanged
        Try
            ' Checkbox changes, including those caused by the setter, are copied directly whenever
            ' a system is assigned.
            If Not m_System Is Nothing Then m_System.AltDriver = AltDriver_CheckBox.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub F13ByRoco_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles F13ByRoco_CheckBox.CheckedChanged
        Try
            If Not m_System Is Nothing Then m_System.F13forRoco = F13ByRoco_CheckBox.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
