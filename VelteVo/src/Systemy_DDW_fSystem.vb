' Shows the parameters of one DDWSystem object in text boxes and check boxes and writes each edit
' straight back into that same object. WczytajDane passes the object to ParametrySystemu, whose
' setter keeps it in _System and fills every control. Each change handler then copies its
' control's value into _System. Edits to the name or server address also ask the Formularz menu
' form to refresh its list. Numeric fields put back the stored value when the typed text is not
' numeric.
Imports WelraTix.DDW

Public Class Systemy_DDW_fSystem

    'Formularz z parametrami systemu w interefejsie menu
    Public Formularz As Systemy_fSystemy
    Public Property ParametrySystemu() As WelraTix.DDW.DDWSystem
        Get
            Return _System
        End Get
        Set(ByVal value As WelraTix.DDW.DDWSystem)
            ' _System is stored before the controls are filled because filling them raises the
            ' TextChanged and CheckedChanged handlers, which read _System. For the string fields
            ' the handlers then find equal values and skip the write.
            _System = value
            ' Assigning Nothing clears the reference but leaves the controls showing the previous
            ' system's values.
            If Not value Is Nothing Then
                TextBox_Nazwa.Text = _System.Nazwa
                TextBox_AdresSerwera.Text = _System.AdresSerwera
                TextBox_PortSerwera.Text = _System.Port
                TextBox_nrPodsystemu.Text = _System.NrPodsystemu
                TextBox_Lok_Protokol.Text = _System.Lok_Protokol
                TextBox_Lok_ProtokolWersja.Text = _System.Lok_ProtokolWersja
                TextBox_FB_Parametry.Text = _System.FB_Parametry
                TextBox_GA_Protokol.Text = _System.GA_Protokol
                TextBox_GA_Parametry.Text = _System.GA_Parametry
                TextBox_Timeout.Text = _System.SerwerTimeout
                CheckBox_WlaczFeedbackGL.Checked = _System.WlaczFeedbackGL
                CheckBox_ReadClock.Checked = _System.ReadClock
                TextBox_czasAwarii.Text = _System.CzasAwarii
                TextBox_czasPrzelaczania.Text = _System.CzasPrzelaczenia
            End If
        End Set
    End Property
    Private _System As WelraTix.DDW.DDWSystem
    ''' <summary>
    ''' The SystemBaza argument is assigned to a property of type DDWSystem through an implicit
    ''' conversion, so an argument of any other derived type raises an InvalidCastException here.
    ''' </summary>
    Public Overrides Sub WczytajDane(ByVal System As WelraTix.SystemBaza)
        ParametrySystemu = System
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' Empty text is ignored, so clearing the box never blanks the name; the object keeps
            ' the last non-empty name typed.
            If Not _System Is Nothing And Len(TextBox_Nazwa.Text) <> 0 Then
                ' The comparison stops the setter's own fill from triggering a list refresh. A
                ' real edit refreshes on every keystroke; typing "AB" over "A" refreshes once,
                ' with "AB".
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
            If Not _System Is Nothing And Len(TextBox_AdresSerwera.Text) <> 0 Then
                If _System.AdresSerwera <> TextBox_AdresSerwera.Text Then
                    _System.AdresSerwera = TextBox_AdresSerwera.Text
                    ' The list is refreshed by the system name, not the address, because the name
                    ' is the value passed to OdswierzListe.
                    Formularz.OdswierzListe(_System.Nazwa)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub TextBox_PortSerwera_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PortSerwera.TextChanged
        Try
            If TextBox_PortSerwera.Text.Length > 0 Then
                ' Text such as "80a" is replaced with the stored Port. That assignment raises
                ' TextChanged again, and the second pass sees numeric text and writes the same
                ' value back.
                If IsNumeric(TextBox_PortSerwera.Text) = False Then
                    TextBox_PortSerwera.Text = _System.Port
                Else
                    _System.Port = TextBox_PortSerwera.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub TextBox_nrPodsystemu_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_nrPodsystemu.TextChanged
        Try
            If TextBox_nrPodsystemu.Text.Length > 0 Then
                If IsNumeric(TextBox_nrPodsystemu.Text) = False Then
                    TextBox_nrPodsystemu.Text = _System.NrPodsystemu
                Else
                    _System.NrPodsystemu = TextBox_nrPodsystemu.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The protocol fields follow the name pattern of ignoring empty text and unchanged values, but
    ''' they do not refresh the menu list.
    ''' </summary>
    Private Sub TextBox_Lok_Protokol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Lok_Protokol.TextChanged
        Try
            If Not _System Is Nothing And Len(TextBox_Lok_Protokol.Text) <> 0 Then
                If _System.Lok_Protokol <> TextBox_Lok_Protokol.Text Then
                    _System.Lok_Protokol = TextBox_Lok_Protokol.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub TextBox_Lok_ProtokolWersja_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Lok_ProtokolWersja.TextChanged
        Try
            If Not _System Is Nothing And Len(TextBox_Lok_ProtokolWersja.Text) <> 0 Then
                If _System.Lok_ProtokolWersja <> TextBox_Lok_ProtokolWersja.Text Then
                    _System.Lok_ProtokolWersja = TextBox_Lok_ProtokolWersja.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub TextBox_FB_Parametry_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_FB_Parametry.TextChanged
        Try
            ' There is no length check here, unlike the protocol fields, so clearing this box
            ' stores an empty string in FB_Parametry.
            If Not _System Is Nothing Then
                If _System.FB_Parametry <> TextBox_FB_Parametry.Text Then
                    _System.FB_Parametry = TextBox_FB_Parametry.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub TextBox_GA_Protokol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_GA_Protokol.TextChanged
        Try
            If Not _System Is Nothing And Len(TextBox_GA_Protokol.Text) <> 0 Then
                If _System.GA_Protokol <> TextBox_GA_Protokol.Text Then
                    _System.GA_Protokol = TextBox_GA_Protokol.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub TextBox_GA_Parametry_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_GA_Parametry.TextChanged
        Try
            ' Like FB_Parametry, an empty box is written through as an empty GA_Parametry.
            If Not _System Is Nothing Then
                If _System.GA_Parametry <> TextBox_GA_Parametry.Text Then
                    _System.GA_Parametry = TextBox_GA_Parametry.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub TextBox_czasAwarii_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_czasAwarii.TextChanged
        Try
            If TextBox_czasAwarii.Text.Length > 0 Then
                If IsNumeric(TextBox_czasAwarii.Text) = False Then
                    ' Non-numeric input reverts to the stored CzasAwarii in the same two-pass way
                    ' as the port field.
                    TextBox_czasAwarii.Text = _System.CzasAwarii
                Else
                    _System.CzasAwarii = TextBox_czasAwarii.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub TextBox_czasPrzelaczania_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_czasPrzelaczania.TextChanged
        Try
            If TextBox_czasPrzelaczania.Text.Length > 0 Then
                If IsNumeric(TextBox_czasPrzelaczania.Text) = False Then
                    ' The same revert pattern applies to CzasPrzelaczenia.
                    TextBox_czasPrzelaczania.Text = _System.CzasPrzelaczenia
                Else
                    _System.CzasPrzelaczenia = TextBox_czasPrzelaczania.Text
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub TextBox_Timeout_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Timeout.TextChanged
        Try
            If TextBox_Timeout.Text.Length > 0 Then
                If IsNumeric(TextBox_Timeout.Text) = False Then
                    TextBox_Timeout.Text = _System.SerwerTimeout
                Else
                    ' IsNumeric accepts decimals, and CLng rounds them half to even. For example,
                    ' "1.5" stores 2 and "2.5" also stores 2. A number outside the Long range
                    ' raises an OverflowException, which the catch below shows.
                    _System.SerwerTimeout = CLng(TextBox_Timeout.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub CheckBox_WlaczFeedbackGL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_WlaczFeedbackGL.CheckedChanged
        Try
            ' The check box value is written without comparison. During the setter's fill, this
            ' handler runs only if the Checked state actually changes.
            _System.WlaczFeedbackGL = CheckBox_WlaczFeedbackGL.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub CheckBox_ReadClock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_ReadClock.CheckedChanged
        Try
            ' As with the feedback check box, ReadClock is written on every state change,
            ' including changes made when the setter loads a system.
            _System.ReadClock = CheckBox_ReadClock.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
