''' <summary>
''' Edits an ECoS system's settings in a panel: WczytajDane casts the loaded base system and hands
''' it to ParametrySystemu, which fills the text boxes from it. Each TextChanged handler then writes
''' its box's value back into that same object. Name and address changes also ask Formularz to
''' refresh its list by name, so Formularz must be set first. Errors in the handlers are shown in a
''' message box rather than raised.
''' </summary>
Public Class Systemy_ECoS_fSystem
    Inherits Systemy_fSystemy_ParametryPanel

    Private _System As WelraTix.ECoS.ECoSSystem = Nothing
    Public Property ParametrySystemu() As WelraTix.ECoS.ECoSSystem
        Set(ByVal Value As WelraTix.ECoS.ECoSSystem)

            ' The field is assigned before the boxes are filled because filling them fires the
            ' TextChanged handlers. Those handlers then compare against the new object, find equal
            ' values and make no list refresh. Passing Nothing keeps the old box contents.
            _System = Value
            If Value IsNot Nothing Then
                TextBox_Nazwa.Text = _System.Nazwa
                TextBox_AdresSerwera.Text = _System.AdresSerwera
                TextBox_PortSerwera.Text = CStr(_System.Port)
                TextBox_czasAwarii.Text = CStr(_System.CzasAwarii)
                TextBox_czasPrzelaczania.Text = CStr(_System.CzasPrzelaczenia)
            End If

        End Set
        Get
            Return _System
        End Get
    End Property

    Public Overrides Sub WczytajDane(ByVal System As WelraTix.SystemBaza)

        ' An object that is not an ECoSSystem makes CType throw. Nothing passes through unchanged.
        ParametrySystemu = CType(System, WelraTix.ECoS.ECoSSystem)

    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Set by the owning form; a name or address edit without it throws inside the handler's Try.
    ''' </summary>
    Public Formularz As Systemy_fSystemy


    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            If _System IsNot Nothing And
            Len(TextBox_Nazwa.Text) <> 0 Then
                If _System.Nazwa <> TextBox_Nazwa.Text Then
                    _System.Nazwa = TextBox_Nazwa.Text
                    Formularz.OdswierzListe(_System.Nazwa)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub TextBox_AdresSerwera_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_AdresSerwera.TextChanged
        Try
            If _System IsNot Nothing And
           Len(TextBox_AdresSerwera.Text) <> 0 Then
                If _System.AdresSerwera <> TextBox_AdresSerwera.Text Then
                    _System.AdresSerwera = TextBox_AdresSerwera.Text
                    Formularz.OdswierzListe(_System.Nazwa)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_PortSerwera_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox_PortSerwera.TextChanged
        Try
            If _System IsNot Nothing AndAlso
            TextBox_PortSerwera.Text.Length > 0 Then
                ' Non-numeric text such as "80a" is replaced with the stored port, for example
                ' "80". That assignment re-enters this handler with numeric text.
                If Not IsNumeric(TextBox_PortSerwera.Text) Then
                    TextBox_PortSerwera.Text = CStr(_System.Port)
                Else
                    _System.Port = CInt(TextBox_PortSerwera.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_czasAwarii_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_czasAwarii.TextChanged
        Try
            If _System IsNot Nothing Then _System.CzasAwarii = CLng(TextBox_czasAwarii.Value)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_czasPrzelaczania_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_czasPrzelaczania.TextChanged
        Try
            If _System IsNot Nothing Then _System.CzasPrzelaczenia = CLng(TextBox_czasPrzelaczania.Value)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
