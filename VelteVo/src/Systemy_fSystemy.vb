' Dialog that lists the systems of a DccEngine and edits the selected one. On load the list is
' filled from Engine.Systemy. Adding runs a picker dialog and asks for confirmation. It then
' creates a system from the chosen factory, gives it a unique name and attaches it to the engine;
' removing detaches it. Each selection change swaps or reuses the single configuration control
' held in Panel and loads the selected system into it.
Imports System.Windows.Forms

Public Class Systemy_fSystemy
    ''' <summary>
    ''' Must be assigned before the form loads, since OnLoad reads Engine.Systemy.
    ''' </summary>
    Public Engine As WelraTix.DccEngine

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Dim w_any As Boolean = False
        If Not Engine.Systemy Is Nothing Then
            For Each s As WelraTix.SystemBaza In Engine.Systemy
                ListBox_Systemy.Items.Add(s)
                w_any = True
            Next s
        End If
        ' Selecting the first item raises SelectedIndexChanged, which shows that system's
        ' configuration control; with no systems the panel stays empty.
        If w_any Then
            ListBox_Systemy.SelectedIndex = 0
        End If
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim w_result As Boolean
        ' F1 opens help like the help button; returning True marks the key as handled so the base
        ' class does not process it.
        If keyData = Keys.F1 Then
            Call Button_Pomoc_Click(Nothing, Nothing)
            w_result = True
        Else
            w_result = MyBase.ProcessDialogKey(keyData)
        End If
        Return w_result
    End Function

    Private Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click
        ' Nothing happens when Form_Start is not set.
        If Form_Start Is Nothing Then
        Else
            Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_SYSTEMYDCC_EN, ExportIds.HelpTopicIds.HELP_SYSTEMYDCC)
        End If
    End Sub

    Private Sub Button_Dodaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Dodaj.Click
        Try
            Dim f As New Systemy_fDodaj
            If f.ShowDialog(Me) <> DialogResult.OK Then
                Exit Sub
            End If
            If f.WybranaFabrykaSystemow Is Nothing Then
                Exit Sub
            End If
            If MessageBox.Show(Me, "Czy chcesz dodać nowy system?", "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
                Exit Sub
            End If

            Dim s As WelraTix.SystemBaza
            s = f.WybranaFabrykaSystemow.Nowy
            If s Is Nothing Then
                Exit Sub
            End If

            Dim nazwa As String = s.Nazwa
            Dim i As Integer = 1
            Dim test_nazwa As String
            Dim jest_nazwa As Boolean
            ' Tries the factory's default name first, then appends 2, 3 and so on until no system
            ' in Engine.Systemy carries that name; with "HSI88" and "HSI882" taken, the result is
            ' "HSI883".
            Do While True
                If i = 1 Then
                    test_nazwa = nazwa
                Else
                    test_nazwa = nazwa & CStr(i)
                End If

                jest_nazwa = True
                For Each ss As WelraTix.SystemBaza In Engine.Systemy
                    If test_nazwa = ss.Nazwa Then
                        jest_nazwa = False
                        Exit For
                    End If
                Next ss
                If jest_nazwa Then Exit Do
                i = i + 1
            Loop

            s.Nazwa = test_nazwa
            s.Engine = Engine
            ListBox_Systemy.Items.Add(s)
            ListBox_Systemy.SelectedItem = s
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ListBox_Systemy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_Systemy.SelectedIndexChanged
        Try
            ' With no selection the panel's control is removed and disposed, so no editor for a
            ' previous system remains visible.
            If ListBox_Systemy.SelectedIndex < 0 Then
                If Panel.Controls.Count > 0 Then
                    Dim w_stary As Control = Panel.Controls(0)
                    Panel.Controls.RemoveAt(0)
                    w_stary.Dispose()
                End If
            Else
                Dim s As WelraTix.SystemBaza
                s = ListBox_Systemy.SelectedItem
                Dim w_znaleziono_jest As Boolean = False
                Dim p As Systemy_fSystemy_ParametryPanel
                ' The new panel is created first because its type decides whether the control
                ' already in the panel can be reused.
                p = ListaFabrykSystemow.WezListe.SzukajPodformuKonfiguracji(Me, s)
                If Panel.Controls.Count > 0 Then
                    ' This code keeps a single editor in the panel, always at index 0.
                    If Panel.Controls(0).GetType Is p.GetType Then
                        '*** tego samego typu - nie trzeba dodawac, wystarczy zaladowac dane
                        w_znaleziono_jest = True
                    Else
                        '*** inny - usun
                        Dim w_stary As Control = Panel.Controls(0)
                        Panel.Controls.RemoveAt(0)
                        w_stary.Dispose()
                    End If
                End If
                If Not w_znaleziono_jest Then
                    '*** dodaj nowy
                    Panel.Controls.Add(p)
                Else
                    '*** zaladuj istniejacy
                    p.Dispose()
                    p = Panel.Controls(0)
                End If
                ' Runs on both paths, so the editor always shows the newly selected system's data.
                p.WczytajDane(s)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Usun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Usun.Click
        Try
            If ListBox_Systemy.SelectedIndex >= 0 Then
                Dim s As WelraTix.SystemBaza = ListBox_Systemy.SelectedItem
                If MessageBox.Show(Me, "Czy chcesz usunąć wskazany system?", "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    ' Clearing Engine detaches the system from the engine before the item leaves
                    ' the list.
                    s.Engine = Nothing
                    ListBox_Systemy.Items.Remove(s)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Public Sub OdswierzListe(ByVal s As String)
    End Sub
End Class
