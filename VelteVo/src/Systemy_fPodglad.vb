' Shows a live text log from one system chosen in the combo box. On load the combo box is filled
' from Engine.Systemy, so Engine must be set before the form loads. Each selection change detaches
' the previous system with WlaczPodglad(Nothing) and attaches the new one, which then sends its
' messages through NoweInfo. Closing detaches the current system and clears the start form's
' reference to this window.
Imports WelraTix

Public Class Systemy_fPodglad
    Inherits FormBase
    Implements PodgladInfo

    Public Engine As DccEngine
    ''' <summary>
    ''' The system currently attached to this form, or Nothing when none is selected or after
    ''' closing.
    ''' </summary>
    Private AktSystem As SystemBaza = Nothing

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        For Each system As SystemBaza In Engine.Systemy
            Me.ComboBox_System.Items.Add(system)
        Next system

        If Me.ComboBox_System.Items.Count > 0 Then
            ' Setting the index raises SelectedIndexChanged, which attaches the first system.
            Me.ComboBox_System.SelectedIndex = 0
        End If
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        If Not (AktSystem Is Nothing) Then
            AktSystem.WlaczPodglad(Nothing)
            AktSystem = Nothing
        End If

        If Not (ourStartForm Is Nothing) Then
            ourStartForm.OknoPodgladDcc = Nothing
        End If

        MyBase.OnClosed(e)
    End Sub

    Private Sub ComboBox_System_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_System.SelectedIndexChanged
        Try
            If Not (AktSystem Is Nothing) Then AktSystem.WlaczPodglad(Nothing)
            If Not (ComboBox_System.SelectedItem Is Nothing) Then
                AktSystem = DirectCast(ComboBox_System.SelectedItem, SystemBaza)
                AktSystem.WlaczPodglad(Me)
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Public Delegate Sub AppendTextDelegate(ByVal s As String)

    Public Sub NoweInfo(ByVal system As SystemBaza, ByVal s As String) Implements PodgladInfo.NoweInfo
        Try
            Dim x As New AppendTextDelegate(AddressOf Me.TextBox.AppendText)
            ' BeginInvoke runs the append on the UI thread without waiting for it, and each
            ' message gets its own line.
            Me.TextBox.BeginInvoke(x, s + vbCrLf)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Czysc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Czysc.Click

        Me.TextBox.Text = ""
    End Sub

    Private Sub Copy_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Copy_Button.Click
        Try
            ' The clipboard is cleared first, so an empty log leaves it empty instead of keeping
            ' older content.
            My.Computer.Clipboard.Clear()
            If (String.IsNullOrEmpty(Me.TextBox.Text) = False) Then
                My.Computer.Clipboard.SetText(Me.TextBox.Text)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

End Class
