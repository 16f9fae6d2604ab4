' Edits the settings of one Loconet system and writes each change straight back to it as the user
' types. OnLoad fills the device-type list, then WczytajDane passes the system to OurSystem, which
' fills every field. Each change handler copies its field to the system and shows any exception in
' a message box rather than letting it escape. Formularz must be set before a name edit, because a
' changed name refreshes that form's list.
Option Strict On
Option Explicit On

Imports WelraTix
Imports WelraTix.Loconet

Public Class Systemy_Loconet_fSystem
    Inherits Systemy_fSystemy_ParametryPanel
    ''' <summary>
    ''' Nothing until a system is loaded; every handler does nothing while it is Nothing.
    ''' </summary>
    Private m_System As LoconetSystem
    Public Property OurSystem() As LoconetSystem
        Get
            Return m_System
        End Get
        Set(ByVal value As LoconetSystem)
            ' Assigned before the fields are filled, so the TextChanged handlers raised by these
            ' assignments write the same values back into this system; the name handler skips its
            ' list refresh because the name is unchanged.
            m_System = value
            If value Is Nothing Then Exit Property
            TextBox_Nazwa.Text = m_System.Nazwa
            ComboBox_Com.Text = m_System.Port
            ComboBox_Predkosc.Text = CStr(m_System.Speed)
            TextBox_czasAwarii.Text = CStr(m_System.CzasAwarii)
            TextBox_czasPrzelaczania.Text = CStr(m_System.CzasPrzelaczenia)

            ' Needs the DataSource set in OnLoad. Selecting the item whose DeviceType matches
            ' raises SelectedIndexChanged and reloads the speed box; if none matches, the
            ' selection is left as it was.
            For Each t As WelraTix.Loconet.LoconetSystem.DeviceTypeAndSpeed In CType(ComboBox_RodzajUrzadzenia.DataSource, IEnumerable)
                If t.DeviceType = m_System.DeviceType Then
                    ComboBox_RodzajUrzadzenia.SelectedItem = t
                    Exit For
                End If
            Next t
        End Set
    End Property
    Public Overrides Sub WczytajDane(ByVal System As SystemBaza)
        OurSystem = CType(System, LoconetSystem)
    End Sub
    Public Formularz As Systemy_fSystemy

    Public Sub New()
        InitializeComponent()


    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Set before the base call so the list is ready when Load handlers run.
        ComboBox_RodzajUrzadzenia.DataSource = LoconetSystem.GetDeviceTypesAndSpeeds
        MyBase.OnLoad(e)
    End Sub

    Private Sub TextBox_Nazwa_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.TextChanged
        Try
            ' Empty text is ignored, so clearing the box keeps the previous name.
            If Not (m_System Is Nothing) And Len(TextBox_Nazwa.Text) <> 0 Then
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
            If Not (m_System Is Nothing) And Len(ComboBox_Com.Text) <> 0 Then
                m_System.Port = ComboBox_Com.Text
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_Predkosc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Predkosc.TextChanged
        Try
            If Not (m_System Is Nothing) And Len(ComboBox_Predkosc.Text) <> 0 Then
                ' Non-numeric text only shows a warning; the text stays and Speed keeps its old
                ' value, so for example "abc" leaves Speed unchanged.
                If Not (IsNumeric(ComboBox_Predkosc.Text)) Then
                    MessageBox.Show(Me, My.Resources.Systemy_Loconet_fSystem_ComSpeed)
                Else
                    m_System.Speed = CInt(ComboBox_Predkosc.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


    Private Sub TextBox_czasAwarii_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_czasAwarii.TextChanged
        Try
            If Not (m_System Is Nothing) AndAlso TextBox_czasAwarii.Text.Length > 0 Then
                If Not IsNumeric(TextBox_czasAwarii.Text) Then
                    ' Non-numeric text is replaced with the stored value; that raises this handler
                    ' again, which writes the same number back.
                    TextBox_czasAwarii.Text = CStr(m_System.CzasAwarii)
                Else
                    m_System.CzasAwarii = CLng(TextBox_czasAwarii.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_czasPrzelaczania_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_czasPrzelaczania.TextChanged
        Try
            If Not (m_System Is Nothing) AndAlso TextBox_czasPrzelaczania.Text.Length > 0 Then
                If Not IsNumeric(TextBox_czasPrzelaczania.Text) Then
                    TextBox_czasPrzelaczania.Text = CStr(m_System.CzasPrzelaczenia)
                Else
                    m_System.CzasPrzelaczenia = CLng(TextBox_czasPrzelaczania.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_RodzajUrzadzenia_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_RodzajUrzadzenia.SelectedIndexChanged
        If m_System Is Nothing Then Exit Sub
        Try
            If (ComboBox_RodzajUrzadzenia.SelectedItem Is Nothing) Then Exit Sub
            Dim dat As WelraTix.Loconet.LoconetSystem.DeviceTypeAndSpeed = DirectCast(ComboBox_RodzajUrzadzenia.SelectedItem, WelraTix.Loconet.LoconetSystem.DeviceTypeAndSpeed)
            m_System.DeviceType = dat.DeviceType
            ' Setting this text raises the speed handler, which writes the shown value back to
            ' Speed.
            ComboBox_Predkosc.Text = CStr(m_System.Speed)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
