Imports System.Text

Public Class Form_About
    ''' <summary>
    ''' Read only in OnLoad, so changing it after the form has loaded does not change the button.
    ''' </summary>
    Public MoznaZamknac As Boolean

    Public Sub New()
        Form_Start.Lang_Init()

        InitializeComponent()
    End Sub

    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)

        TextBox_Wersja.Text = My.Resources.Form_About_Version & Application.ProductVersion
        TextBox_CopyRight.Text = "(C) Velvator Software - Jan Nowak 2005-" & DateTime.Today.Year

        Dim Eng = WelraTix.BobEngine.Instance
        Dim Info = Eng.WezInfo
        Dim buf As New StringBuilder()
        ' Unlicensed engines show only "DEMO". The expiry line is added only when DoDnia has a
        ' value.
        If Info.JestLicencja Then
            buf.Append(My.Resources.Form_About_LicNo)
            buf.AppendLine(Info.NrLicencji)
            buf.Append(My.Resources.Form_About_Owner)
            buf.AppendLine(Info.Owner)
            If Info.DoDnia.HasValue Then
                buf.Append(My.Resources.Form_About_Timeout)
                buf.AppendLine(CStr(Info.DoDnia.Value))
            End If
        Else
            buf.AppendLine("DEMO")
        End If
        ' A Nothing or empty LastError adds nothing. Otherwise a blank line separates the error
        ' from the licence text.
        If Eng.LastError IsNot Nothing AndAlso Eng.LastError.Length > 0 Then
            buf.AppendLine()
            buf.AppendLine(My.Resources.Form_About_LastError)
            buf.Append(Eng.LastError)
        End If
        TextBox_Licencja.Text = buf.ToString

        Button_OK.Visible = MoznaZamknac
    End Sub

    Private Sub Button_OK_Click(sender As System.Object, e As System.EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub


    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' On Unix the link text is passed to xdg-open. Elsewhere it goes straight to
            ' Process.Start. Any failure is reported in a message box instead of being thrown.
            If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", LinkLabel1.Text) Else Process.Start(LinkLabel1.Text)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
