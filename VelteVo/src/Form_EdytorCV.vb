' Reads and writes decoder CVs through a DCC system taken from Engine. OnLoad lists the systems
' that offer any programming mode. Picking a system enables the matching mode buttons and lists
' the trains bound to it. A train picked from the list supplies the address, CV set and locomotive
' to the tree. Selecting a tree node fills the description, meanings and values. One value is
' mirrored in the decimal box, the hex box, eight bit boxes and the meaning combo, and each
' handler is guarded by its own Blokada flag. Reads and writes validate the inputs, call PoczProg,
' then store the result through ZapamietajCV.
Imports CydaRio
Imports SolvaVan

Public Class Form_EdytorCV
    ''' <summary>
    ''' Must be assigned before the form loads, because OnLoad reads Engine.CVSets and
    ''' Engine.Systemy and the system handler reads Engine.Trains.
    ''' </summary>
    Public Engine As WelraTix.DccEngine
    ''' <summary>
    ''' Optional; when set it receives Escape and help requests, and its OknoEdytorCV reference is
    ''' cleared when this form closes.
    ''' </summary>
    Public GlowneOkno As Form_Start
    ''' <summary>
    ''' True while OnLoad fills the lists, so the train handler does not force
    ''' RadioButton_RodzajLok_ZListy during that fill.
    ''' </summary>
    Private InLoad As Boolean
    ''' <summary>
    ''' AktSystem follows the system combo; LastSystem is the system PoczProg last used and whose
    ''' Prog_Koniec has not yet been called. KoniecProg resets it to Nothing.
    ''' </summary>
    Private AktSystem As WelraTix.SystemBaza
    Private LastSystem As WelraTix.SystemBaza
    ''' <summary>
    ''' Combo entry for ComboBox_Znaczenie: Numer is the CV value that the text means, and ToString
    ''' makes the combo display Nazwa.
    ''' </summary>
    Friend Class ElementListy
        Public Numer As Integer
        Public Nazwa As String
        Public Sub New(ByVal Numer As Integer, ByVal Nazwa As String)
            Me.Numer = Numer
            Me.Nazwa = Nazwa
        End Sub
        Public Overrides Function ToString() As String
            Return Nazwa
        End Function
    End Class

    ''' <summary>
    ''' Each handler below sets its own flag while it pushes its value into the other controls. When
    ''' those controls echo back into it, it returns at once. Example: typing 5 checks Bit0 and
    ''' Bit2. Their CheckBox_Bit calls write 5 back to TextBox_Wartosc, and the value handler exits
    ''' because Blokada_Wartosc is still set.
    ''' </summary>
    Private Blokada_Wartosc As Boolean
    Private Blokada_WartoscHex As Boolean
    Private Blokada_Bit As Boolean
    Private Blokada_Znaczenie As Boolean
    Private Blokada_CV As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Escape is offered to the main window first; if that sets e.Handled, the base key handling is
    ''' skipped.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not (GlowneOkno Is Nothing) And e.KeyCode = Keys.Escape Then
            GlowneOkno.OnKeyDown_Wykonaj(e)
        End If
        If Not e.Handled Then
            MyBase.OnKeyDown(e)
        End If
    End Sub
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        If Not (GlowneOkno Is Nothing) And e.KeyCode = Keys.Escape Then
            GlowneOkno.OnKeyUp_Wykonaj(e)
        End If
        If Not e.Handled Then
            MyBase.OnKeyUp(e)
        End If
    End Sub
    ''' <summary>
    ''' F1 opens help and reports the key as handled, even with no main window, since
    ''' Button_Pomoc_Click checks for one itself. Escape goes to the main window first, and the base
    ''' class runs only if that returns False.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.F1 Then
            Button_Pomoc_Click(Nothing, Nothing)
            Return True
        ElseIf Not GlowneOkno Is Nothing AndAlso keyData = Keys.Escape Then
            If GlowneOkno.ProcessDialogKey_Wykonaj(keyData) Then
                Return True
            Else
                Return MyBase.ProcessDialogKey(keyData)
            End If
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
    Private Sub Button_Pomoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click
        If Not (GlowneOkno Is Nothing) Then
            ' Passes two topic ids, an EN one and a default one, and lets the main window choose.
            GlowneOkno.Help_Pokaz(ExportIds.HelpTopicIds.HELP_PROGRAMOWANIE_EN, ExportIds.HelpTopicIds.HELP_PROGRAMOWANIE)
        End If
    End Sub
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            InLoad = True
            ' The CV set list is filled before any system is selected, because selecting a train
            ' sets ComboBox_CVSet.mySelectedItem to that train's set.
            ComboBox_CVSet.myDataSource = Engine.CVSets
            For Each Sys As WelraTix.SystemBaza In Engine.Systemy
                ' A system whose Prog_DostepneTryby is 0 has none of the three mode bits set, so
                ' it cannot program and is left out.
                If Sys.Prog_DostepneTryby <> 0 Then
                    ComboBox_SystemDCC.Items.Add(Sys)
                End If
            Next
            If ComboBox_SystemDCC.Items.Count > 0 Then
                ' Selecting index 0 raises ComboBox_SystemDCC_SelectedIndexChanged, which sets
                ' AktSystem and fills the train list before the form is shown.
                ComboBox_SystemDCC.SelectedIndex = 0
            End If
            InLoad = False
        Catch ex As Exception
            ' Any failure while filling the lists is shown and the form closes.
            MessageBox.Show(Me, ex.Message)
            Me.Close()
        End Try
        MyBase.OnLoad(e)
    End Sub
    Protected Overrides Sub OnClosed(ByVal e As EventArgs)
        ' Ends any programming session still open on LastSystem before the form is detached from
        ' the main window.
        KoniecProg()
        If Not GlowneOkno Is Nothing Then
            GlowneOkno.OknoEdytorCV = Nothing
        End If
        MyBase.OnClosed(e)
    End Sub
    Private Sub Button_KoniecProg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_KoniecProg.Click
        KoniecProg()
    End Sub
    ''' <summary>
    ''' Runs just before each read or write. In PoM mode any previous session is always ended first.
    ''' In Direct or Paged mode it is ended only when the selected system differs from the last one
    ''' used, so repeated operations on one system keep their session. AktSystem then becomes
    ''' LastSystem.
    ''' </summary>
    Private Sub PoczProg()
        If RadioButton_Metoda_PoM.Checked Then
            KoniecProg()
        Else
            If Not (AktSystem Is LastSystem) Then
                KoniecProg()
            End If
        End If
        LastSystem = AktSystem
    End Sub
    ''' <summary>
    ''' Does nothing when LastSystem is Nothing. An error from Prog_Koniec is shown, but Finally
    ''' still clears LastSystem, so the same system is not asked to end again on the next call.
    ''' </summary>
    Private Sub KoniecProg()
        Try
            If Not (LastSystem Is Nothing) Then
                LastSystem.Prog_Koniec()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            LastSystem = Nothing
        End Try
    End Sub



    Private Sub ComboBox_SystemDCC_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_SystemDCC.SelectedIndexChanged
        Try
            ' SelectedIndex is -1 when nothing is selected; AktSystem is then left unchanged.
            If ComboBox_SystemDCC.SelectedIndex < 0 Then
                Exit Sub
            End If
            AktSystem = ComboBox_SystemDCC.SelectedItem
            Dim DostTryb As Integer = AktSystem.Prog_DostepneTryby
            ' Mode bits: 1 is Direct, 2 is Paged, 4 is PoM. For example, 5 enables Direct and PoM
            ' and disables Paged. Only Enabled changes, so a button that was already checked stays
            ' checked.
            RadioButton_Metoda_Direct.Enabled = CBool(DostTryb And 1)
            RadioButton_Metoda_Paged.Enabled = CBool(DostTryb And 2)
            RadioButton_Metoda_PoM.Enabled = CBool(DostTryb And 4)
            ComboBox_Lokomotywa.Items.Clear()
            ' Only trains whose SystemDCC is this same system object are offered. Selecting the
            ' first one raises the train handler, which loads its address and CV set.
            For Each Loko As WelraTix.Train In Engine.Trains
                If Loko.SystemDCC Is AktSystem Then
                    ComboBox_Lokomotywa.Items.Add(Loko)
                End If
            Next
            If ComboBox_Lokomotywa.Items.Count > 0 Then
                ComboBox_Lokomotywa.SelectedIndex = 0
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Only the PoM button is wired among the modes. Address editing depends only on PoM, and
    ''' leaving PoM for Direct or Paged also raises this handler as PoM becomes unchecked.
    ''' </summary>
    Private Sub RadioButton_Metoda_PoM_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton_Metoda_PoM.CheckedChanged
        Licz_AdresDekodera()
    End Sub
    Private Sub RadioButton_RodzajLok_Inna_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton_RodzajLok_Inna.CheckedChanged
        Licz_AdresDekodera()
    End Sub
    Private Sub RadioButton_RodzajLok_ZListy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton_RodzajLok_ZListy.CheckedChanged
        Licz_AdresDekodera()
    End Sub
    Private Sub ComboBox_Lokomotywa_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Lokomotywa.SelectedIndexChanged
        ' Recomputes first, then switches to the list option outside OnLoad. If that option was
        ' not already checked, its CheckedChanged runs Licz_AdresDekodera again with the new
        ' train.
        Licz_AdresDekodera()
        If Not InLoad Then
            RadioButton_RodzajLok_ZListy.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' The address box is editable only for PoM with RadioButton_RodzajLok_Inna, where the user
    ''' types the address. With the list option and a selected train, it copies the train's Address
    ''' and CV set. The tree gets that train, or Nothing otherwise, and Nothing makes ZapamietajCV
    ''' store nothing.
    ''' </summary>
    Private Sub Licz_AdresDekodera()
        Try
            Dim IsLokomotywa As Boolean = False
            If RadioButton_Metoda_PoM.Checked AndAlso RadioButton_RodzajLok_Inna.Checked Then
                IsLokomotywa = True
            End If
            TextBox_Adres.Enabled = IsLokomotywa
            Dim Loko As WelraTix.Train = Nothing
            If RadioButton_RodzajLok_ZListy.Checked Then
                Dim FromList As WelraTix.Train = ComboBox_Lokomotywa.SelectedItem
                If Not FromList Is Nothing Then
                    Loko = FromList
                    TextBox_Adres.Text = FromList.Address
                    ' Setting the CV set raises ComboBox_CVSet_SelectedIndexChanged, which hands
                    ' the set to the tree.
                    ComboBox_CVSet.mySelectedItem = FromList.CVSet
                End If
            End If
            TreeView.myLokomotywa = Loko
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub ComboBox_CVSet_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_CVSet.SelectedIndexChanged
        Try
            ' Passes the set to the tree, and when a list train is in use writes it back onto the
            ' train. Picking a set here therefore changes that train's CVSet.
            TreeView.myCVSet = ComboBox_CVSet.mySelectedItem
            If RadioButton_RodzajLok_ZListy.Checked Then
                Dim Loko As WelraTix.Train = ComboBox_Lokomotywa.SelectedItem
                If Not Loko Is Nothing Then
                    Loko.CVSet = ComboBox_CVSet.mySelectedItem
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A group node or no node clears the description, meanings and previous value. TextBox_CV and
    ''' TextBox_Wartosc are left as they were in that case. For a CV node, TextBox_Poprzednio always
    ''' shows the stored value. TextBox_Wartosc shows the stored value, or the comparison value when
    ''' CheckBox_Porownaj is checked.
    ''' </summary>
    Private Sub TreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
        Try
            Dim Node As Ctl_CVTree.Element = TreeView.SelectedNode
            If Node Is Nothing OrElse Node.myToGrupa Then
                TextBox_Opis.Text = ""
                ComboBox_Znaczenie.Items.Clear()
                TextBox_Poprzednio.Text = ""
            Else
                If Not Node.myCV Is Nothing Then
                    TextBox_Opis.Text = Node.myCV.Opis
                Else
                    TextBox_Opis.Text = ""
                End If
                ' Writing the CV number raises TextBox_CV_TextChanged, which searches the tree for
                ' that number; when this handler was itself reached from that search, Blokada_CV
                ' stops the loop.
                TextBox_CV.Text = Node.myNumer
                ComboBox_Znaczenie.Items.Clear()
                If Not Node.myCV Is Nothing Then
                    ' The meaning list is rebuilt for each node so that the value handler can
                    ' match a value to its ElementListy.Numer.
                    For Each Wartosc As WelraTix.CVSetCVValue In Node.myCV.Values
                        Dim WLista As New ElementListy(Wartosc.Wartosc, Wartosc.Opis)
                        ComboBox_Znaczenie.Items.Add(WLista)
                    Next
                End If
                If Node.myJestWartosc Then
                    TextBox_Poprzednio.Text = Node.myWartosc
                Else
                    TextBox_Poprzednio.Text = ""
                End If
                If Not CheckBox_Porownaj.Checked Then
                    If Node.myJestWartosc Then
                        TextBox_Wartosc.Text = Node.myWartosc
                    Else
                        TextBox_Wartosc.Text = ""
                    End If
                ElseIf Node.myPorownanie_JestWartosc Then
                    TextBox_Wartosc.Text = Node.myPorownanie_Wartosc
                Else
                    TextBox_Wartosc.Text = ""
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    Private Sub TextBox_Wartosc_VaChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Wartosc.ValueChanged
        If Blokada_Wartosc Then Exit Sub
        Try
            Blokada_Wartosc = True
            ' Clamps to 0..255 and writes the clamped value back, so 300 becomes 255. Then it
            ' mirrors the value as hex ("FF"), as bit boxes, and as the meaning whose Numer equals
            ' it, or no meaning when none matches.
            Dim Liczba As Integer = Convert.ToInt32(TextBox_Wartosc.Value)
            If Liczba < 0 Then
                Liczba = 0
                TextBox_Wartosc.Text = Liczba
            ElseIf Liczba > 255 Then
                Liczba = 255
                TextBox_Wartosc.Text = Liczba
            End If
            ' The hex handler raised here writes the decimal box again, but Blokada_Wartosc makes
            ' that echo return at once.
            TextBox_WartoscHex.Text = Liczba.ToString("X")
            CheckBox_Bit0.Checked = ((Liczba And 1) <> 0)
            CheckBox_Bit1.Checked = ((Liczba And 2) <> 0)
            CheckBox_Bit2.Checked = ((Liczba And 4) <> 0)
            CheckBox_Bit3.Checked = ((Liczba And 8) <> 0)
            CheckBox_Bit4.Checked = ((Liczba And 16) <> 0)
            CheckBox_Bit5.Checked = ((Liczba And 32) <> 0)
            CheckBox_Bit6.Checked = ((Liczba And 64) <> 0)
            CheckBox_Bit7.Checked = ((Liczba And 128) <> 0)
            Dim ZnaleziotoZnaczenie As Boolean = False
            For Each ELem As ElementListy In ComboBox_Znaczenie.Items
                If ELem.Numer = Liczba Then
                    ComboBox_Znaczenie.SelectedItem = ELem
                    ZnaleziotoZnaczenie = True
                    Exit For
                End If
            Next
            If Not ZnaleziotoZnaczenie Then
                ComboBox_Znaczenie.SelectedIndex = -1
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            Blokada_Wartosc = False
        End Try
    End Sub
    ''' <summary>
    ''' An empty hex box empties the decimal box. Text longer than two characters is cut to its
    ''' first two, so at most FF (255); for example "1A3" becomes "1A", which is 26. Invalid hex
    ''' digits throw and the message is shown.
    ''' </summary>
    Private Sub TextBox_WartoscHex_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_WartoscHex.TextChanged
        If Blokada_WartoscHex Then Exit Sub
        Try
            Blokada_WartoscHex = True
            If TextBox_WartoscHex.Text.Length = 0 Then
                TextBox_Wartosc.Text = ""
            Else
                If TextBox_WartoscHex.Text.Length > 2 Then
                    TextBox_WartoscHex.Text = TextBox_WartoscHex.Text.Substring(0, 2)
                End If
                Dim Liczba As Integer = "&h" & TextBox_WartoscHex.Text
                ' The value handler then rewrites the hex box as Liczba.ToString("X").
                ' Blokada_WartoscHex blocks that, so text such as "0a" is not replaced while the
                ' user types.
                TextBox_Wartosc.Text = Liczba
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            Blokada_WartoscHex = False
        End Try
    End Sub

    ''' <summary>
    ''' Each bit box passes its weight, 2 to the power of its bit number.
    ''' </summary>
    Private Sub CheckBox_Bit0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Bit0.CheckedChanged
        CheckBox_Bit(sender, 1)
    End Sub
    Private Sub CheckBox_Bit1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Bit1.CheckedChanged
        CheckBox_Bit(sender, 2)
    End Sub
    Private Sub CheckBox_Bit2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Bit2.CheckedChanged
        CheckBox_Bit(sender, 4)
    End Sub
    Private Sub CheckBox_Bit3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Bit3.CheckedChanged
        CheckBox_Bit(sender, 8)
    End Sub
    Private Sub CheckBox_Bit4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Bit4.CheckedChanged
        CheckBox_Bit(sender, 16)
    End Sub
    Private Sub CheckBox_Bit5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Bit5.CheckedChanged
        CheckBox_Bit(sender, 32)
    End Sub
    Private Sub CheckBox_Bit6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Bit6.CheckedChanged
        CheckBox_Bit(sender, 64)
    End Sub
    Private Sub CheckBox_Bit7_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Bit7.CheckedChanged
        CheckBox_Bit(sender, 128)
    End Sub
    ''' <summary>
    ''' Reads the current decimal value, taking empty as 0, then sets or clears the weight. For
    ''' example, 5 with Bit1 checked becomes 7. Unchecking a bit while the box is empty gives 0, and
    ''' the box is left empty so that no value appears. The value handler then resets all eight
    ''' boxes, and their echoes are stopped by Blokada_Bit.
    ''' </summary>
    Private Sub CheckBox_Bit(ByVal sender As CheckBox, ByVal waga As Integer)
        If Blokada_Bit Then Exit Sub
        Try
            Blokada_Bit = True
            Dim Liczba As Integer
            If TextBox_Wartosc.Text.Length = 0 Then
                Liczba = 0
            Else
                Liczba = TextBox_Wartosc.Text
            End If
            If sender.Checked Then
                Liczba = Liczba Or waga
            Else
                Liczba = Liczba And (Not waga)
            End If
            If Liczba <> 0 OrElse TextBox_Wartosc.Text.Length <> 0 Then
                TextBox_Wartosc.Text = Liczba
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            Blokada_Bit = False
        End Try
    End Sub
    Private Sub ComboBox_Znaczenie_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Znaczenie.SelectedIndexChanged
        If Blokada_Znaczenie Then Exit Sub
        Try
            Blokada_Znaczenie = True
            ' Clearing the selection (-1) leaves the value unchanged; picking a meaning writes its
            ' Numer, and the value handler's reselection of it is blocked by Blokada_Znaczenie.
            If Not ComboBox_Znaczenie.SelectedItem Is Nothing Then
                Dim SelRec As ElementListy = ComboBox_Znaczenie.SelectedItem
                TextBox_Wartosc.Text = SelRec.Numer
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            Blokada_Znaczenie = False
        End Try
    End Sub
    ''' <summary>
    ''' Only mirrors into the hex box and never writes back, so it needs no Blokada flag.
    ''' </summary>
    Private Sub TextBox_Poprzednio_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Poprzednio.TextChanged
        If TextBox_Poprzednio.Text.Length = 0 Then
            TextBox_PoprzednioHex.Text = ""
        Else
            Dim Liczba As Integer = TextBox_Poprzednio.Text
            TextBox_PoprzednioHex.Text = Liczba.ToString("X")
        End If
    End Sub
    Private Sub CheckBox_Porownaj_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Porownaj.CheckedChanged
        ' Re-runs the node display so TextBox_Wartosc switches between the stored value and the
        ' comparison value.
        TreeView_AfterSelect(sender, Nothing)
    End Sub
    ''' <summary>
    ''' Selects the first CV node, two levels deep (group, then CV), whose number matches. That
    ''' raises AfterSelect, whose write to TextBox_CV is blocked here. An empty box or an unmatched
    ''' number clears the selection and the fields but keeps the typed number. Read and write can
    ''' therefore still reach a CV not in the tree.
    ''' </summary>
    Private Sub TextBox_CV_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_CV.TextChanged
        If Blokada_CV Then Exit Sub
        Try
            Blokada_CV = True
            Dim ZnCV As Boolean = False
            If TextBox_CV.Text.Length > 0 Then
                Dim CV As Integer = TextBox_CV.Text
                For Each GrupaElem As Ctl_CVTree.Element In TreeView.Nodes
                    For Each SubElem As Ctl_CVTree.Element In GrupaElem.Nodes
                        If SubElem.myNumer = CV Then
                            TreeView.SelectedNode = SubElem
                            ZnCV = True
                            Exit For
                        End If
                    Next
                    If ZnCV Then
                        Exit For
                    End If
                Next
            End If
            If Not ZnCV Then
                TreeView.SelectedNode = Nothing
                TreeView_AfterSelect(Nothing, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            Blokada_CV = False
        End Try
    End Sub

    Private Sub Button_Odczyt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Odczyt.Click
        Try
            Wykonaj_Odczyt()
            ' The completion message appears only if Wykonaj_Odczyt raised no exception.
            MessageBox.Show(Me, My.Resources.Form_EdytorCV_Read_End)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Every failed check throws an ApplicationException carrying resource text. The group and all
    ''' loops have their catch outside the loop, so the first failure stops the whole batch. Adres
    ''' is set only in PoM mode and stays 0 for Direct and Paged. PoczProg runs only after every
    ''' check has passed, so bad input never ends a session.
    ''' </summary>
    Private Sub Wykonaj_Odczyt()
        Dim Tryb As WelraTix.SystemBaza.Prog_Tryby
        Dim Adres As Integer
        If RadioButton_Metoda_Direct.Checked Then
            Tryb = WelraTix.SystemBaza.Prog_Tryby.Tryb_Direct
        ElseIf RadioButton_Metoda_Paged.Checked Then
            Tryb = WelraTix.SystemBaza.Prog_Tryby.Tryb_Paged
        ElseIf RadioButton_Metoda_PoM.Checked Then
            Tryb = WelraTix.SystemBaza.Prog_Tryby.Tryb_PoM
            If Not IsNumeric(TextBox_Adres.Text) Then
                Throw New ApplicationException(My.Resources.Form_EdytorCV_WrongAddress)
            End If
            Adres = TextBox_Adres.Text
        Else
            Throw New ApplicationException(My.Resources.Form_EdytorCV_WrongMode)
        End If
        If Not IsNumeric(TextBox_CV.Text) Then
            Throw New ApplicationException(My.Resources.Form_EdytorCV_WrongCV)
        End If
        Dim CV As Integer = TextBox_CV.Text
        If ComboBox_SystemDCC.SelectedItem Is Nothing Then
            Throw New ApplicationException(My.Resources.Form_EdytorCV_WrongDCC)
        End If
        Dim Sys As WelraTix.SystemBaza = ComboBox_SystemDCC.SelectedItem
        ' A system whose Status_Tryb is Status_9Rozlaczony is refused before any programming is
        ' attempted.
        If Sys.Status_Tryb = WelraTix.DccEngine.PowerStatuses.Status_9Rozlaczony Then
            Throw New ApplicationException(My.Resources.Form_EdytorCV_NoConnection)
        End If
        PoczProg()
        Try
            ' The cursor is restored in Finally even when Prog_Wczytaj throws; the exception still
            ' reaches the caller.
            Cursor.Current = Cursors.WaitCursor
            Dim Wartosc1 As Byte = Sys.Prog_Wczytaj(Tryb, Adres, CV)
            TextBox_Wartosc.Text = Wartosc1
            ZapamietajCV(CV, Wartosc1, CheckBox_Porownaj.Checked)
        Finally
            Cursor.Current = Cursors.Arrow
        End Try
    End Sub

    Private Sub Button_Zapis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Zapis.Click
        Try
            Wykonaj_Zapis()
            MessageBox.Show(Me, My.Resources.Form_EdytorCV_Write_End)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same checks and order as Wykonaj_Odczyt, plus a numeric value. Converting to Byte fails
    ''' outside 0..255, a range the value handler's clamp normally keeps. With CheckBox_Porownaj
    ''' checked the value box holds the comparison value, so that value is what gets written.
    ''' </summary>
    Private Sub Wykonaj_Zapis()
        Dim Tryb As WelraTix.SystemBaza.Prog_Tryby
        Dim Adres As Integer
        If RadioButton_Metoda_Direct.Checked Then
            Tryb = WelraTix.SystemBaza.Prog_Tryby.Tryb_Direct
        ElseIf RadioButton_Metoda_Paged.Checked Then
            Tryb = WelraTix.SystemBaza.Prog_Tryby.Tryb_Paged
        ElseIf RadioButton_Metoda_PoM.Checked Then
            Tryb = WelraTix.SystemBaza.Prog_Tryby.Tryb_PoM
            If Not IsNumeric(TextBox_Adres.Text) Then
                Throw New ApplicationException(My.Resources.Form_EdytorCV_WrongAddress)
            End If
            Adres = TextBox_Adres.Text
        Else
            Throw New ApplicationException(My.Resources.Form_EdytorCV_WrongMode)
        End If
        If Not IsNumeric(TextBox_CV.Text) Then
            Throw New ApplicationException(My.Resources.Form_EdytorCV_WrongCV)
        End If
        Dim CV As Integer = TextBox_CV.Text
        If Not IsNumeric(TextBox_Wartosc.Text) Then
            Throw New ApplicationException(My.Resources.Form_EdytorCV_Write_WrongValue)
        End If
        Dim Wartosc As Byte = TextBox_Wartosc.Text
        If ComboBox_SystemDCC.SelectedItem Is Nothing Then
            Throw New ApplicationException(My.Resources.Form_EdytorCV_WrongDCC)
        End If
        Dim Sys As WelraTix.SystemBaza = ComboBox_SystemDCC.SelectedItem
        If Sys.Status_Tryb = WelraTix.DccEngine.PowerStatuses.Status_9Rozlaczony Then
            Throw New ApplicationException(My.Resources.Form_EdytorCV_NoConnection)
        End If
        PoczProg()
        Try
            Cursor.Current = Cursors.WaitCursor
            Sys.Prog_Zapisz(Tryb, Adres, CV, Wartosc)
            ' A written value is stored exactly as if it had been read back.
            ZapamietajCV(CV, Wartosc, CheckBox_Porownaj.Checked)
        Finally
            Cursor.Current = Cursors.Arrow
        End Try
    End Sub
    ''' <summary>
    ''' Acts only when the tree holds a list train. It uses the selected node if its number is CV,
    ''' otherwise the first matching node, otherwise a new node from DodajCV, which it selects.
    ''' Without comparison the value goes to the train's CV table and the node. With comparison only
    ''' the node's comparison fields change, and the train is untouched.
    ''' </summary>
    Private Sub ZapamietajCV(ByVal CV As Integer, ByVal Wartosc As Byte, ByVal Porownaj As Boolean)
        If Not TreeView.myLokomotywa Is Nothing Then
            Dim NodeINF As Ctl_CVTree.Element = Nothing
            If Not TreeView.SelectedNode Is Nothing Then
                NodeINF = TreeView.SelectedNode
                If NodeINF.myNumer <> CV Then
                    NodeINF = Nothing
                End If
            End If
            If NodeINF Is Nothing Then
                For Each GrupaElem As Ctl_CVTree.Element In TreeView.Nodes
                    For Each SubElem As Ctl_CVTree.Element In GrupaElem.Nodes
                        If SubElem.myNumer = CV Then
                            NodeINF = SubElem
                            Exit For
                        End If
                    Next
                    If Not NodeINF Is Nothing Then
                        Exit For
                    End If
                Next
            End If
            If NodeINF Is Nothing Then
                NodeINF = TreeView.DodajCV(CV, Wartosc)
                TreeView.SelectedNode = NodeINF
            End If
            If Not Porownaj Then
                TreeView.myLokomotywa.CV(CV) = Wartosc
                NodeINF.myWartosc = Wartosc
                NodeINF.myLiczText()
            Else
                NodeINF.myPorownanie_JestWartosc = True
                NodeINF.myPorownanie_Wartosc = Wartosc
            End If
            ' Refreshes the value and previous fields from the updated node.
            TreeView_AfterSelect(Me, Nothing)
        End If
    End Sub
    Private Sub Button_OdczytGrupa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OdczytGrupa.Click
        Wykonaj_Grupe(True)
    End Sub
    Private Sub Button_ZapisGrupa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ZapisGrupa.Click
        Wykonaj_Grupe(False)
    End Sub
    ''' <summary>
    ''' After confirmation it works on the selected group's children, or on all siblings of a
    ''' selected CV node. Each selection raises AfterSelect, which loads TextBox_CV and
    ''' TextBox_Wartosc, and these are what Wykonaj_Odczyt and Wykonaj_Zapis then use. Writing skips
    ''' nodes with an empty value. An exception ends the loop, and the completion message is then
    ''' not shown.
    ''' </summary>
    Private Sub Wykonaj_Grupe(ByVal Odczyt As Boolean)
        Try
            If Odczyt Then
                If MessageBox.Show(Me, My.Resources.Form_EdytorCV_Group_Read, "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
                    Exit Sub
                End If
            Else
                If MessageBox.Show(Me, My.Resources.Form_EdytorCV_Group_Write, "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
                    Exit Sub
                End If
            End If
            Dim Node As Ctl_CVTree.Element = TreeView.SelectedNode
            If Node Is Nothing Then Exit Sub
            If Node.myToGrupa Then
                Node = Node.FirstNode
            Else
                Node = Node.Parent.FirstNode
            End If
            If Not Node Is Nothing Then
                Dim ParentNode As Ctl_CVTree.Element = Node.Parent
                Do Until Node Is Nothing
                    TreeView.SelectedNode = Node
                    If Odczyt Then
                        Wykonaj_Odczyt()
                    Else
                        If TextBox_Wartosc.Text.Length <> 0 Then
                            Wykonaj_Zapis()
                        End If
                    End If
                    Node = Node.NextNode
                Loop
                ' Reselects the group node, which clears the description, meaning and previous
                ' fields.
                TreeView.SelectedNode = ParentNode
                If Odczyt Then
                    MessageBox.Show(Me, My.Resources.Form_EdytorCV_Group_ReadEnd)
                Else
                    MessageBox.Show(Me, My.Resources.Form_EdytorCV_Group_WriteEnd)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_OdczytWszystko_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OdczytWszystko.Click
        Wykonaj_Wszystko(True)
    End Sub
    Private Sub Button_ZapisWszystko_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ZapisWszystko.Click
        Wykonaj_Wszystko(False)
    End Sub
    ''' <summary>
    ''' Runs the same read or skip-empty write over every CV node of every group in tree order,
    ''' stopping at the first exception. No completion message is shown; on success the first
    ''' top-level node is selected again.
    ''' </summary>
    Private Sub Wykonaj_Wszystko(ByVal Odczyt As Boolean)
        Try
            If Odczyt Then
                If MessageBox.Show(Me, My.Resources.Form_EdytorCV_All_Read, "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
                    Exit Sub
                End If
            Else
                If MessageBox.Show(Me, My.Resources.Form_EdytorCV_All_Write, "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
                    Exit Sub
                End If
            End If
            For Each GrupaElem As Ctl_CVTree.Element In TreeView.Nodes
                For Each SubElem As Ctl_CVTree.Element In GrupaElem.Nodes
                    TreeView.SelectedNode = SubElem
                    If Odczyt Then
                        Wykonaj_Odczyt()
                    Else
                        If TextBox_Wartosc.Text.Length <> 0 Then
                            Wykonaj_Zapis()
                        End If
                    End If
                Next
            Next
            ' GetNodeCount(False) counts only top-level nodes, so this checks that at least one
            ' group exists before selecting Nodes(0).
            If TreeView.GetNodeCount(False) > 0 Then
                TreeView.SelectedNode = TreeView.Nodes(0)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
End Class
