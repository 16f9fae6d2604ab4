' Edits an HSI88System in a configuration panel. WczytajDane casts the system and passes it to
' ParametrySystemu, which copies the name, port and three module counts into the controls. Each
' control's TextChanged handler writes its value straight back to the system. A name change also
' refreshes the parent form's list, so Formularz must be set before the user edits.
Imports WelraTix
Imports WelraTix.HSI88

Public Partial Class Systemy_HSI88_fSystem
    Inherits Systemy_fSystemy_ParametryPanel
    Private _System As HSI88System
    Public Formularz As Systemy_fSystemy

    ''' <summary>
    ''' Anything other than an HSI88System fails the cast and throws.
    ''' </summary>
    Public Overrides Sub WczytajDane(ByVal System As SystemBaza)
        Me.ParametrySystemu = CType(System, HSI88System)
    End Sub

    Property ParametrySystemu() As HSI88System
        Get
            Return _System
        End Get
        Set(ByVal Value As HSI88System)
            ' The field is assigned before the controls are filled, so TextChanged events fired by
            ' these assignments already see the system and write the same values back.
            _System = Value
            If Not Value Is Nothing Then
                Me.TextBox_Nazwa.Text = _System.Nazwa
                Me.ComboBox_Com.Text = _System.Port
                Me.TextBox_IloscModulow0.Text = _System.IloscModulow(0)
                Me.TextBox_IloscModulow1.Text = _System.IloscModulow(1)
                Me.TextBox_IloscModulow2.Text = _System.IloscModulow(2)
            End If
        End Set
    End Property

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' Empty text is ignored, so clearing the box keeps the old name. The list is refreshed
            ' only on a real change; if Formularz is Nothing, the resulting exception is shown in
            ' a message box.
            If Not _System Is Nothing And Len(TextBox_Nazwa.Text) Then
                If _System.Nazwa <> TextBox_Nazwa.Text Then
                    _System.Nazwa = TextBox_Nazwa.Text
                    Formularz.OdswierzListe(_System.Nazwa)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Com_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Com.TextChanged
        Try
            ' As with the name, an empty port text is not stored.
            If Not _System Is Nothing And Len(ComboBox_Com.Text) Then _System.Port = ComboBox_Com.Text
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_IloscModulow0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_IloscModulow0.TextChanged
        Wez(0, TextBox_IloscModulow0)
    End Sub
    Private Sub TextBox_IloscModulow1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_IloscModulow1.TextChanged
        Wez(1, TextBox_IloscModulow1)
    End Sub
    Private Sub TextBox_IloscModulow2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_IloscModulow2.TextChanged
        Wez(2, TextBox_IloscModulow2)
    End Sub
    ''' <summary>
    ''' Shared by the three module-count boxes, where nr is the index into IloscModulow. For
    ''' example, if entry 1 holds 4, typing "abc" resets the text to "4" and stores nothing, while
    ''' "7" stores 7. The reset raises TextChanged again, and that pass stores the same count.
    ''' </summary>
    Private Sub Wez(ByVal nr As Integer, ByVal tb As NumericUpDown)
        Try
            If Not _System Is Nothing AndAlso tb.Text.Length > 0 Then
                If Not IsNumeric(tb.Text) Then
                    tb.Text = _System.IloscModulow(nr)
                    Exit Sub
                End If
                _System.IloscModulow(nr) = CInt(tb.Text)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
