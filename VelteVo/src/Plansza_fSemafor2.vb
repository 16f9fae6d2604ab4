' Dialog form that edits one Semaphore2: its lights and signals lists, the light-by-signal action
' matrix, predefined configurations and its DCC bindings. The edited object comes in through
' OurSemaphore2, whose setter makes it the data source for the designer bindings, and every
' handler then reads and writes that same object, mostly through its Cfg. Tabs fill when they are
' chosen: the matrix tab rebuilds the grid, the predefined tab rereads Signals.xml, and the DCC
' tab syncs the type combo and bind list. The three imports share one confirm step that sets
' mImportCancelled, which each caller checks before it changes Cfg. Most handlers catch exceptions
' and show the message in a box.
Imports WelraTix
Imports CydaRioWin
Imports System.Xml

Public Class Plansza_fSemafor2
    Private mInLoad As Boolean = False

    ''' <summary>
    ''' The edited semaphore lives only as Semaphore2_BindingSource.DataSource, so it must be set
    ''' before the form loads or any tab is used; the child binding sources hang off that source
    ''' through their DataMember.
    ''' </summary>
    Public Property OurSemaphore2() As Semaphore2
        Get
            ' Returns Nothing while no data source is set; Load and the DCC handlers test for that
            ' before they use the object.
            Return CType(Semaphore2_BindingSource.DataSource, Semaphore2)
        End Get
        Set(ByVal value As Semaphore2)
            Semaphore2_BindingSource.DataSource = value
            ' Mono drops a DataMember that InitializeComponent sets before its DataSource; on .NET
            ' these are the same values again and change nothing.
            Lights_BindingSource.DataMember = "Lights"
            Speeds_BindingSource.DataMember = "Signals"
        End Set
    End Property

    Private Sub Plansza_fSemafor2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A semaphore without a Block cannot signal a slow-down speed, so the slow-down field is
        ' hidden for it.
        If (Not OurSemaphore2 Is Nothing) AndAlso (OurSemaphore2.Block Is Nothing) Then
            'Nie obsługujemy sygnalizacji blokady
            SlowDownToSpeed_Label.Visible = False
            SlowDownToSpeed_TextBox.Visible = False
        End If

        ' Pairs each resource text with its Semaphore2Light.LightTypes value; the combo shows Name
        ' and binds the integer Value.
        Dim li As New List(Of LightTypeItem)

        li.Add(New LightTypeItem(My.Resources.Plansza_fSemafor2_Light_Normal, Semaphore2Light.LightTypes.NormalLight))
        li.Add(New LightTypeItem(My.Resources.Plansza_fSemafor2_Light_OneLightBar, Semaphore2Light.LightTypes.OneLightBar))

        LightType_ComboBox.DataSource = li
        LightType_ComboBox.DisplayMember = "Name"
        LightType_ComboBox.ValueMember = "Value"

        ' Fills the DCC type combo with the list that Semaphore2 supplies; its selection is
        ' written back in RodzajDCC_ComboBox_SelectedIndexChanged.
        RodzajeDCCItemBindingSource.DataSource = Semaphore2.RodzajeDCC_Lista()
    End Sub

#Region "Button Pomoc"
    ''' <summary>
    ''' F1 is caught before normal dialog key processing and opens help as the button does;
    ''' returning True marks the key as handled so it goes no further.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
        If keyData = Keys.F1 Then
            Button_Pomoc_Click(Nothing, Nothing)
            Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Passes both help topic ids to Form_Start, and does nothing when no start form exists.
    ''' </summary>
    Private Sub Button_Pomoc_Click(sender As Object, e As EventArgs) Handles Button_Pomoc.Click
        If Form_Start IsNot Nothing Then
            Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_SEMAFOR_EN, ExportIds.HelpTopicIds.HELP_SEMAFOR)
        End If
    End Sub

#End Region

#Region "Kolumny, wiązania DCC"

    ''' <summary>
    ''' Display item for the light type combo; the enum is stored as Integer so it can serve as the
    ''' ValueMember.
    ''' </summary>
    Private Class LightTypeItem
        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property Value As Integer
            Get
                Return m_Value
            End Get
        End Property
        Private m_Name As String
        Private m_Value As Integer

        Public Sub New(Name As String, Value As Semaphore2Light.LightTypes)
            m_Name = Name
            m_Value = CInt(Value)
        End Sub
    End Class


    ''' <summary>
    ''' Writes the chosen DCC type into the semaphore and rebuilds the bind list, because the set of
    ''' bind names comes from the semaphore and can change with the type.
    ''' </summary>
    Private Sub RodzajDCC_ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RodzajDCC_ComboBox.SelectedIndexChanged
        Try
            OurSemaphore2.DCCType = CType(RodzajDCC_ComboBox.SelectedValue, Semaphore2.RodzajeDCC)
            ListBox_Wiezi_Refresh()
        Catch ex As Exception
            ' If the semaphore rejects the type, the combo is set back to the type it still holds;
            ' that raises this handler once more with the unchanged value.
            RodzajDCC_ComboBox.SelectedValue = OurSemaphore2.DCCType
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the list's data source with the semaphore's current bind names; with no semaphore
    ''' the list is left as it is.
    ''' </summary>
    Private Sub ListBox_Wiezi_Refresh()
        If Not OurSemaphore2 Is Nothing Then
            ListBox_Wiezi.DataSource = OurSemaphore2.GetListOfBindNames()
        End If
    End Sub

    ''' <summary>
    ''' Shows the settings panel for the binding behind the selected bind name, or empties the panel
    ''' when that name has no binding yet.
    ''' </summary>
    Private Sub ListBox_Wiezi_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox_Wiezi.SelectedIndexChanged
        Try
            Dim Bind As BindNameWithType = CType(ListBox_Wiezi.SelectedItem, BindNameWithType)
            Dim PolaczZ As WiezSystemAPulpit = Nothing
            Dim Found As Boolean = False
            For Each PolaczZ In OurSemaphore2.BindList
                ' A binding belongs to a bind name when its Tag is the same object as the name's
                ' Obj and its BindType matches; Button_Polacz_Click sets Tag the same way.
                If PolaczZ.Tag Is Bind.Obj AndAlso PolaczZ.BindType = Bind.BindType Then
                    Found = True
                    Exit For
                End If
            Next
            If Not Found Then
                ' Disposing the hosted control also takes it out of Panel.Controls; Clear then
                ' leaves the panel empty.
                If Panel.Controls.Count > 0 Then Panel.Controls(0).Dispose()
                Panel.Controls.Clear()
                Return
            End If

            'Coś tam wybrano wpisz to do Panel.Controls
            Dim PanelGood As Systemy_fWiezi_ParametryPanel
            ' Asks the system factory list for the configuration panel that fits this binding's
            ' system element.
            PanelGood = CType(ListaFabrykSystemow.WezListe.SzukajPodformuKonfiguracjiElementu(Panel, PolaczZ.ElementSystemu), Systemy_fWiezi_ParametryPanel)

            Found = False
            If Panel.Controls.Count > 0 Then
                ' A panel of the same type already in place is reused; one of another type is
                ' disposed, which removes it, so the new panel becomes the only control.
                If Panel.Controls(0).GetType Is PanelGood.GetType Then
                    Found = True
                Else
                    Panel.Controls(0).Dispose() 'inny rodzaj panelu -> panel trzeba usunąć
                End If
            End If

            If Not Found Then
                Panel.Controls.Add(PanelGood)
            Else
                ' When reusing, data goes into the panel already shown, and the panel just
                ' returned by the factory is not added.
                PanelGood = CType(Panel.Controls(0), Systemy_fWiezi_ParametryPanel)
            End If
            PanelGood.WczytajDane(PolaczZ.ElementSystemu)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user bind, rebind or unbind the selected bind name through the Plansza_fPolaczZ
    ''' dialog and then refreshes the settings panel.
    ''' </summary>
    Private Sub Button_Polacz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Polacz.Click
        Try
            If ListBox_Wiezi.SelectedItem Is Nothing Then
                Return
            End If

            Dim Bind As BindNameWithType = CType(ListBox_Wiezi.SelectedItem, BindNameWithType)

            ' The dialog is given the semaphore, its engine, sub-element 1 and the bind type, so
            ' the choices it offers fit this binding.
            Using okno As New Plansza_fPolaczZ
            okno.Element = OurSemaphore2
            okno.Engine = OurSemaphore2.Engine
            okno.NrPodelementu = 1
            okno.BindType = Bind.BindType
            ' Any result other than OK leaves the bindings as they are; the early return also
            ' skips the panel refresh.
            If okno.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                Return
            End If

            Dim Prev As WiezSystemAPulpit = Nothing
            Dim Found As Boolean = False
            ' Looks for the binding that already exists for this bind name, matched the same way
            ' as in ListBox_Wiezi_SelectedIndexChanged; Prev is only used when Found is True.
            For Each Prev In OurSemaphore2.BindList
                If Prev.Tag Is Bind.Obj AndAlso Prev.BindType = Bind.BindType Then
                    Found = True
                    Exit For
                End If
            Next

            ' The first option unbinds, but only after the user confirms; with no existing binding
            ' there is nothing to do.
            If okno.RadioButton_Zaden.Checked Then
                'Chcemy odłączyć (jeśli nie ma bindu, to nie ma co robić, i tzre jedna w drugą)
                If Found Then
                    If MessageBox.Show(Me, My.Resources.Plansza_f_Bind_Unbind, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        Prev.Odlacz()
                    End If
                End If
            ElseIf okno.RadioButton_Istniejacy.Checked Then

                If Not okno.ComboBox_Istniejace.SelectedItem Is Nothing Then
                    ' Choosing the element that is already bound changes nothing; a different
                    ' element first detaches the old binding, then a new one is built.
                    If (Not Found) OrElse (Prev.ElementSystemu IsNot okno.ComboBox_Istniejace.SelectedItem) Then
                        If Found Then
                            Prev.Odlacz()
                        End If
                        ' Tag is set to the bind name's Obj so later lookups by Tag and BindType
                        ' find this binding.
                        Prev = New WiezSystemAPulpit(CType(okno.ComboBox_Istniejace.SelectedItem, SystemElementBaza), OurSemaphore2, okno.NrPodelementu, okno.BindType)
                        Prev.Tag = Bind.Obj
                    End If
                End If
            Else
                ' A new element needs a chosen kind; without one, the old binding is kept.
                If (okno.RadioButton_Nowe.Checked) AndAlso Not okno.ComboBox_RodzajNowego.SelectedItem Is Nothing Then
                    If Found Then
                        Prev.Odlacz()
                    End If

                    Dim elemBase As SystemElementBaza
                    elemBase = CType(okno.ComboBox_RodzajNowego.SelectedItem, SystemElementBaza)

                    ' The new element is given the DCC system chosen in the dialog before the
                    ' binding is created.
                    elemBase.System = CType(okno.ComboBox_SystemyDCC.SelectedItem, SystemBaza)
                    Prev = New WiezSystemAPulpit(elemBase, OurSemaphore2, okno.NrPodelementu, okno.BindType)
                    Prev.Tag = Bind.Obj
                End If
            End If
            End Using
            ' Runs the selection handler directly so the panel shows the binding that now exists,
            ' or clears it after an unbind.
            ListBox_Wiezi_SelectedIndexChanged(Me, New System.EventArgs)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' DialogResult is set first, so the form still closes as OK even when Redraw throws and the
    ''' message is shown.
    ''' </summary>
    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            OurSemaphore2.Redraw(Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


#Region "Predeifniowane konfiguracje"

    ''' <summary>
    ''' Starts with a backslash because Application.StartupPath has no trailing separator;
    ''' GetFileName just joins the two.
    ''' </summary>
    Private Const PLIK_XML As String = "\Signals.xml"

    Private Function GetFileName() As String
        Return Application.StartupPath & PLIK_XML
    End Function

    ''' <summary>
    ''' Offers every other semaphore of the engine as a copy source, then builds a two-level tree of
    ''' group and configuration names from Signals.xml.
    ''' </summary>
    Private Sub Predef_Fill()
        Try
            ' The edited semaphore is removed so it cannot be chosen as the source for copying
            ' into itself.
            Dim l As List(Of Semaphore2) = OurSemaphore2.Engine.Semaphores2_List
            l.Remove(OurSemaphore2)
            Pred_CopyFromSem_ComboBox.DataSource = l

            Predef_TreeView.Nodes.Clear()
            Dim xmlSettings As New XmlReaderSettings()
            Using file As New System.IO.FileStream(GetFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Using reader As XmlReader = XmlReader.Create(file, xmlSettings)


                    ' Moves past the root element; the loop then walks its children until the
                    ' root's end tag.
                    reader.ReadStartElement("VelteVoFile")
                    While reader.NodeType <> System.Xml.XmlNodeType.EndElement
                        ' Only non-empty SemaphoreConfig elements are entered; any other node,
                        ' whitespace included, is passed over by the Skip at the end of the loop.
                        If reader.NodeType() = System.Xml.XmlNodeType.Element AndAlso reader.Name = "SemaphoreConfig" AndAlso Not reader.IsEmptyElement Then
                            reader.ReadStartElement()
                            While reader.NodeType <> System.Xml.XmlNodeType.EndElement
                                If reader.NodeType() = System.Xml.XmlNodeType.Element AndAlso reader.Name = "Configuration" Then
                                    Dim sGroup As String = reader.GetAttribute("Group")
                                    Dim sName As String = reader.GetAttribute("Name")
                                    ' A missing Group or Name gets a fixed label;
                                    ' Prefed_Load_Button_Click applies the same defaults, so the
                                    ' tree text still matches the file when it loads.
                                    If String.IsNullOrEmpty(sGroup) Then
                                        sGroup = "=>"
                                    End If
                                    If String.IsNullOrEmpty(sName) Then
                                        sName = "(???)"
                                    End If

                                    Dim NodeGroup As TreeNode = Nothing
                                    ' Group nodes are found by text, so configurations that share
                                    ' a Group attribute gather under one node.
                                    For Each n As TreeNode In Predef_TreeView.Nodes
                                        If n.Text = sGroup Then
                                            NodeGroup = n
                                            Exit For
                                        End If
                                    Next
                                    If NodeGroup Is Nothing Then
                                        NodeGroup = New TreeNode(sGroup)
                                        Predef_TreeView.Nodes.Add(NodeGroup)
                                    End If

                                    Dim Node As New TreeNode(sName)
                                    NodeGroup.Nodes.Add(Node)
                                    ' Each group is expanded as soon as it gets a child, so every
                                    ' configuration is visible without clicking.
                                    NodeGroup.Expand()
                                End If
                                ' Skip passes the whole current child, with its subtree, and stops
                                ' on the next sibling or on the SemaphoreConfig end tag.
                                reader.Skip()
                            End While
                        End If
                        ' Passes the SemaphoreConfig end tag, or any other root child, so the
                        ' outer loop reaches the next element.
                        reader.Skip()
                    End While

                    reader.Close()
                End Using
                file.Close()
            End Using
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Predef_TreeView_DoubleClick(sender As Object, e As EventArgs) Handles Predef_TreeView.DoubleClick
        Prefed_Load_Button_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Finds in Signals.xml the configuration whose group and name match the selected tree node and
    ''' reads it into the semaphore's Cfg; group nodes, which have no parent, are ignored.
    ''' </summary>
    Private Sub Prefed_Load_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Prefed_Load_Button.Click
        Try
            If Not Predef_TreeView.SelectedNode Is Nothing Then
                Dim node As TreeNode = Predef_TreeView.SelectedNode
                If Not node.Parent Is Nothing Then
                    Dim Name As String = node.Text
                    Dim Group As String = node.Parent.Text

                    Dim Found As Boolean = False
                    Dim xmlSettings As New XmlReaderSettings()
                    Using file As New System.IO.FileStream(GetFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                        Using reader As XmlReader = XmlReader.Create(file, xmlSettings)


                            reader.ReadStartElement("VelteVoFile")
                            ' Found stops both loops at the first match, so when two entries share
                            ' group and name, the one earlier in the file always loads.
                            While Not Found AndAlso reader.NodeType <> System.Xml.XmlNodeType.EndElement
                                If reader.NodeType() = System.Xml.XmlNodeType.Element AndAlso reader.Name = "SemaphoreConfig" AndAlso Not reader.IsEmptyElement Then
                                    reader.ReadStartElement()
                                    While Not Found AndAlso reader.NodeType <> System.Xml.XmlNodeType.EndElement
                                        If reader.NodeType() = System.Xml.XmlNodeType.Element AndAlso reader.Name = "Configuration" Then
                                            Dim sGroup As String = reader.GetAttribute("Group")
                                            Dim sName As String = reader.GetAttribute("Name")
                                            If String.IsNullOrEmpty(sGroup) Then
                                                sGroup = "=>"
                                            End If
                                            If String.IsNullOrEmpty(sName) Then
                                                sName = "(???)"
                                            End If

                                            ' Example: an entry with no Group and Name "B" shows
                                            ' as "B" under "=>"; choosing it gives Group "=>" and
                                            ' Name "B", which the defaulted attributes match here.
                                            If sGroup = Group AndAlso sName = Name Then 'To jest nasz konfig
                                                Found = True
                                                ' The confirmation comes only once the entry is
                                                ' found, so the user is never asked about a
                                                ' configuration that is not in the file.
                                                UIBeforeImportConf()
                                                If Not mImportCancelled Then
                                                    ' The reader is handed over while it sits on the
                                                    ' matching Configuration element.
                                                    OurSemaphore2.Cfg.ReadFromXML(reader)
                                                    UIAfterImportConf()
                                                End If
                                            End If
                                        End If
                                        reader.Skip()
                                    End While
                                End If
                                reader.Skip()
                            End While

                            reader.Close()
                        End Using
                        file.Close()
                    End Using
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets mImportCancelled for the caller to check right after; it asks only when Cfg already has
    ''' signals or lights, so an empty configuration imports without a question.
    ''' </summary>
    Private Sub UIBeforeImportConf()
        mImportCancelled = False
        If OurSemaphore2.Cfg.Signals.Count > 0 OrElse OurSemaphore2.Cfg.Lights.Count > 0 Then
            If MessageBox.Show(Me, My.Resources.Plansza_fSemafor2_ImportXML, "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                mImportCancelled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Result of the last UIBeforeImportConf call, shared by the three import paths.
    ''' </summary>
    Private mImportCancelled As Boolean = False
    Private Sub UIAfterImportConf()
        MessageBox.Show(Me, My.Resources.Plansza_fSemafor2_ImportXML_Done)
    End Sub

    ''' <summary>
    ''' Copies the configuration of the semaphore chosen in the combo into this one, after the same
    ''' confirmation as the file imports.
    ''' </summary>
    Private Sub Pred_CopyFromSem_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pred_CopyFromSem_Button.Click
        Try
            If Not Pred_CopyFromSem_ComboBox.SelectedItem Is Nothing Then
                UIBeforeImportConf()
                If Not mImportCancelled Then
                    Dim s2 As Semaphore2 = CType(Pred_CopyFromSem_ComboBox.SelectedItem, Semaphore2)
                    OurSemaphore2.Cfg.CopyFrom(s2.Cfg)
                    UIAfterImportConf()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a whole configuration from a file the user picks; CheckFileExists makes the dialog
    ''' refuse names that do not exist.
    ''' </summary>
    Private Sub Predef_LoadFromXML_Button_Click(sender As Object, e As EventArgs) Handles Predef_LoadFromXML_Button.Click
        Try
            Dim [of] As New OpenFileDialog
            [of].AddExtension = True
            [of].CheckFileExists = True
            [of].DefaultExt = "xml"
            [of].Filter = "*.xml|*.xml|*.*|*.*"

            Dim qRes As DialogResult = [of].ShowDialog(Me)
            If qRes = System.Windows.Forms.DialogResult.OK Then
                UIBeforeImportConf()
                If Not mImportCancelled Then
                    OurSemaphore2.Cfg.ReadFromXML([of].FileName)
                    UIAfterImportConf()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the current configuration to a file the user names; no confirmation is asked before
    ''' the save.
    ''' </summary>
    Private Sub Predef_SaveToXML_Button_Click(sender As Object, e As EventArgs) Handles Predef_SaveToXML_Button.Click
        Try
            Dim [of] As New SaveFileDialog
            [of].AddExtension = True
            [of].DefaultExt = "xml"
            [of].Filter = "*.xml|*.xml|*.*|*.*"

            Dim qRes As DialogResult = [of].ShowDialog
            If qRes = System.Windows.Forms.DialogResult.OK Then
                ' The two extra arguments are passed as Nothing.
                OurSemaphore2.Cfg.WriteToXML([of].FileName, Nothing, Nothing)
                UIAfterImportConf()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub
#End Region

#Region "Właściwości"

    ''' <summary>
    ''' Tab contents are rebuilt every time their tab is chosen, so the matrix and the predefined
    ''' list show the lights, signals and file as they are then.
    ''' </summary>
    Private Sub TabControl1_Selected(sender As Object, e As TabControlEventArgs) Handles TabControl1.Selected
        Try
            If TabControl1.SelectedTab Is Me.Matrix_TabPage Then
                Matrix_Generate()
            ElseIf TabControl1.SelectedTab Is Me.Predefined_TabPage Then
                Predef_Fill()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region

#Region "Klasa do wyświetlania"

    Private Class ActionItem
        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property Value As Integer
            Get
                Return m_Value
            End Get
        End Property
        Private m_Name As String
        Private m_Value As Integer

        ''' <summary>
        ''' The matrix cells show Name; the change handler finds the item by it and stores Value.
        ''' </summary>
        Public Sub New(Name As String, Value As Semaphore2Matrix.Actions)
            m_Name = Name
            m_Value = CInt(Value)
        End Sub
    End Class

    ''' <summary>
    ''' Built once, on the first Matrix_Generate; its order matters, because index 0 is both the
    ''' default cell text and the action the change handler treats as no entry.
    ''' </summary>
    Private m_ActionList As List(Of ActionItem)
#End Region

#Region "Macierz"

    ''' <summary>
    ''' Builds the grid with one row per light and one combo column per signal, each cell showing
    ''' that light's action for that signal; row and column Tags carry the objects that the change
    ''' handler needs.
    ''' </summary>
    Private Sub Matrix_Generate()
        With Matrix_DataGridView
            .Rows.Clear()
            .Columns.Clear()

            If m_ActionList Is Nothing Then
                m_ActionList = New List(Of ActionItem)
                m_ActionList.Add(New ActionItem(My.Resources.Plansza_fSemafor2_Matrix_Action_Off, Semaphore2Matrix.Actions.LightOff))
                m_ActionList.Add(New ActionItem(My.Resources.Plansza_fSemafor2_Matrix_Action_On, Semaphore2Matrix.Actions.LightOn))
                m_ActionList.Add(New ActionItem(My.Resources.Plansza_fSemafor2_Matrix_Action_Blinking, Semaphore2Matrix.Actions.LightBlinking))

            End If

            Dim Col As System.Windows.Forms.DataGridViewColumn

            ' The first column holds the light name; it is frozen and read-only, and its Tag stays
            ' Nothing, so the change handler ignores it.
            Col = New DataGridViewTextBoxColumn()
            Col.DefaultCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Col.ValueType = GetType(String)
            Col.Frozen = True
            Col.HeaderText = My.Resources.Plansza_fSemafor2_Matrix_Col1_Name
            Col.ReadOnly = True
            .Columns.Add(Col)

            ' Example: with signals S1 and S2 the grid gets three columns, S1 at index 1 and S2 at
            ' index 2, in the order of Cfg.Signals.
            For Each Signal In OurSemaphore2.Cfg.Signals
                Dim colTypeTor As New DataGridViewComboBoxColumn
                colTypeTor.DefaultCellStyle = New DataGridViewCellStyle
                ' The cells hold the action names: Mono's combo cells neither show nor parse a
                ' ValueMember.
                colTypeTor.Items.AddRange(m_ActionList.Select(Function(a) a.Name).ToArray())

                colTypeTor.HeaderText = Signal.FullName
                colTypeTor.DisplayStyleForCurrentCellOnly = True
                colTypeTor.Width = 50
                colTypeTor.Tag = Signal
                .Columns.Add(colTypeTor)
            Next

            For Each Light In OurSemaphore2.Cfg.Lights
                ' Sized from the columns just built, so index i lines up with the i-th signal
                ' column; with two signals it holds three values.
                Dim obArr(.Columns.Count - 1) As Object
                obArr(0) = Light.Name
                Dim i As Integer = 1
                For Each Signal In OurSemaphore2.Cfg.Signals
                    ' A light with no entry for a signal shows the first action (off, 0), the same
                    ' value the change handler reads as "no entry".
                    obArr(i) = m_ActionList(0).Name
                    For Each matrix In Light.Speeds
                        If matrix.Signal Is Signal Then
                            ' The stored action value is turned back into its display name,
                            ' because the cells hold names and not values.
                            obArr(i) = m_ActionList.Find(Function(a) a.Value = CInt(matrix.Action)).Name
                            Exit For
                        End If
                    Next
                    i += 1
                Next

                .Rows.Add(obArr)
                ' The new row keeps its light in Tag; a light whose Color is not Transparent tints
                ' its name cell.
                With .Rows(.Rows.Count - 1)
                    .Tag = Light
                    If Light.Color <> Color.Transparent Then
                        .Cells(0).Style.BackColor = Light.Color
                    End If
                End With
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes one edited cell back into the light's entries: the row Tag gives the light and the
    ''' column Tag gives the signal.
    ''' </summary>
    Private Sub Matrix_DataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles Matrix_DataGridView.CellValueChanged
        Dim L As Semaphore2Light = CType(Matrix_DataGridView.Rows(e.RowIndex).Tag, Semaphore2Light)
        Dim S As Semaphore2Signal = CType(Matrix_DataGridView.Columns(e.ColumnIndex).Tag, Semaphore2Signal)

        ' Edits in the name column, which has no signal Tag, change nothing.
        If (Not S Is Nothing) AndAlso (Not L Is Nothing) Then
            Dim Matrix As Semaphore2Matrix = Nothing
            Dim Found As Boolean = False
            For Each Matrix In L.Speeds
                If Matrix.Signal Is S AndAlso Matrix.Light Is L Then
                    Found = True
                    Exit For
                End If
            Next

            ' The cell holds an action name, so the value is found by matching that name in
            ' m_ActionList.
            Dim Text As Integer = m_ActionList.Find(Function(a) a.Name = CStr(Matrix_DataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)).Value

            ' Value 0 removes any entry for this light and signal; any other value updates the
            ' found entry or one made for the pair.
            If Text = 0 Then
                If Found Then
                    L.Speeds.Remove(Matrix)
                End If
            Else
                If Not Found Then
                    Matrix = New Semaphore2Matrix(L, S)
                End If
                Matrix.Action = CType(Text, Semaphore2Matrix.Actions)
            End If
        End If
    End Sub

#End Region

#Region "Światła"

    ''' <summary>
    ''' Moves the current light up one place in Cfg.Lights and selects it again at its new position;
    ''' MoveUp returns False when nothing moved.
    ''' </summary>
    Private Sub Lights_BindingNavigatorMoveUpItem_Click(sender As Object, e As EventArgs) Handles Lights_BindingNavigatorMoveUpItem.Click
        Try
            Dim L As Semaphore2Light = CType(Lights_BindingSource.Current, Semaphore2Light)

            If OurSemaphore2.Cfg.Lights.MoveUp(L) Then
                Lights_ListBox.SelectedItem = L
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Lights_BindingNavigatorMoveDownItem_Click(sender As Object, e As EventArgs) Handles Lights_BindingNavigatorMoveDownItem.Click
        Try
            Dim L As Semaphore2Light = CType(Lights_BindingSource.Current, Semaphore2Light)

            If OurSemaphore2.Cfg.Lights.MoveDown(L) Then
                Lights_ListBox.SelectedItem = L
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region

#Region "Prędkości"

    ' Mono doesn't read the speed boxes' Enabled bindings again when a radio button writes the type.
    Private Sub SpeedLimit_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged, RadioButton9.CheckedChanged
        ' Each speed text box is enabled only while its own radio button is checked.
        TextBox1.Enabled = RadioButton2.Checked
        TextBox2.Enabled = RadioButton9.Checked
    End Sub

    ''' <summary>
    ''' Same as the light move buttons, for the current signal in Cfg.Signals.
    ''' </summary>
    Private Sub Signals_BindingNavigatorMoveUpItem_Click(sender As Object, e As EventArgs) Handles Signals_BindingNavigatorMoveUpItem.Click
        Try
            Dim L As Semaphore2Signal = CType(Speeds_BindingSource.Current, Semaphore2Signal)

            If OurSemaphore2.Cfg.Signals.MoveUp(L) Then
                Signals_ListBox.SelectedItem = L
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Signals_BindingNavigatorMoveDownItem_Click(sender As Object, e As EventArgs) Handles Signals_BindingNavigatorMoveDownItem.Click
        Try
            Dim L As Semaphore2Signal = CType(Speeds_BindingSource.Current, Semaphore2Signal)

            If OurSemaphore2.Cfg.Signals.MoveDown(L) Then
                Signals_ListBox.SelectedItem = L
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region

#Region "Wiązania DCC"

    ''' <summary>
    ''' On the DCC tab the combo is set to the semaphore's type, which also runs the combo's change
    ''' handler, and the bind list is rebuilt.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            If (TabControl1.SelectedTab Is Me.DCCBindings_TabPage) AndAlso (Not OurSemaphore2 Is Nothing) Then
                RodzajDCC_ComboBox.SelectedValue = OurSemaphore2.DCCType
                ListBox_Wiezi_Refresh()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub


#End Region

End Class
