' Shows a live log of the SRCP server's send/receive messages for the engine in Engine, which must
' be set before the form loads. On load NoweInfo subscribes to the server's info event and the
' server's init is called. On close it unsubscribes and clears the start form's reference to this
' window.
Imports WelraTix

Public Class SRCPServer_fPodglad
    Inherits FormBase
    Public Engine As DccEngine
    Public Sub New()
        ' To jest wymagane przez projektanta.
        InitializeComponent()
        ' Dodaj funkcje inicjacji po wywołaniu polecenia InitializeComponent().
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        AddHandler Engine.SRCPServer.OnSendReceiveInfoEvent, AddressOf NoweInfo
        Engine.SRCPServer.OnSendReceiveInfo_Init()
    End Sub

    Protected Overrides Sub OnClosed(e As EventArgs)
        RemoveHandler Engine.SRCPServer.OnSendReceiveInfoEvent, AddressOf NoweInfo
        If (ourStartForm IsNot Nothing) Then ourStartForm.OknoPodgladSRCP = Nothing
        MyBase.OnClosed(e)
    End Sub

    Public Delegate Sub AppendTextDelegate(ByVal s As String)
    Public Sub NoweInfo(ByVal sender As Object, ByVal arg As EventArgs)
        Try
            Dim invokeDelegate As New AppendTextDelegate(AddressOf TextBox.AppendText)
            ' GetInfoMsgs runs on the thread raising the event. BeginInvoke then queues AppendText
            ' on the textbox's UI thread without waiting for it.
            TextBox.BeginInvoke(invokeDelegate, New Object() {Engine.SRCPServer.GetInfoMsgs()})
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message)
        End Try
    End Sub

    Private Sub Button_Czysc_Click(sender As Object, e As EventArgs) Handles Button_Czysc.Click
        TextBox.Text = ""
    End Sub

    Private Sub Copy_Button_Click(sender As Object, e As EventArgs) Handles Copy_Button.Click
        Try
            ' Clearing first means an empty log leaves the clipboard empty rather than holding
            ' older content.
            My.Computer.Clipboard.Clear()
            If (Not String.IsNullOrEmpty(TextBox.Text)) Then My.Computer.Clipboard.SetText(TextBox.Text)
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message)
        End Try
    End Sub
End Class
