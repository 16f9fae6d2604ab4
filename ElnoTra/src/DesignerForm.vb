''' <summary>
''' Hosts a workflow designer control that edits the events of one engine and keeps an events combo
''' box in step with the event the control shows. Picking an event in the combo box saves the event
''' shown so far and loads the new one into the control. When the control reports that its current
''' event changed, the combo box selection follows it. A flag stops selection handling while the
''' list is bound. Closing the form saves the shown event and unbinds the list.
''' </summary>
Public Class DesignerForm

    Friend ReadOnly OurWFDesigner As WFDesigner
    Friend ReadOnly OurEngine As WelraTix.DccEngine
    Friend WithEvents OurDesignerCtr As New WorkflowDesignerControl
    Public Property OurCurrentWFEvent() As WelraTix.WFEvent
        Get
            Return OurDesignerCtr.OurEvent
        End Get
        Set(ByVal value As WelraTix.WFEvent)
            ' Assigning the event already shown does nothing, so the combo box echoing the
            ' control's own change does not trigger a save and reload.
            If (Not value Is OurDesignerCtr.OurEvent) Then
                ' The event shown so far keeps its changes.
                OurDesignerCtr.Save()
                OurDesignerCtr.LoadWorkflow(value)
            End If
        End Set
    End Property
    Public Sub New(ByVal WFDesigner As WFDesigner, ByVal WF As WelraTix.DccEngine)
        OurWFDesigner = WFDesigner
        OurEngine = WF
        InitializeComponent()
    End Sub

    Private Sub DesignerForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            OurDesignerCtr.Dock = DockStyle.Fill
            Panel1.Controls.Add(OurDesignerCtr)
            Try
                ' Binding the DataSource raises SelectedIndexChanged, and this flag makes that
                ' handler return, so binding does not load the first event into the control.
                m_BlockComboBox = True
                Events_ComboBox.DataSource = OurEngine.Events
            Finally
                m_BlockComboBox = False
            End Try
            ' Called directly with Nothing arguments so that the combo box first shows whatever
            ' event the control already holds.
            OurDesignerCtr_CurrentEventChanged(Nothing, Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub DesignerForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the owner's reference to this form before the shown event is saved and the list
        ' is unbound.
        OurWFDesigner.DesignerForm = Nothing
        OurDesignerCtr.Save()
        Events_ComboBox.DataSource = Nothing
    End Sub

    Private Sub OurDesignerCtr_CurrentEventChanged(ByVal sender As Object, _
                                          ByVal arg As EventArgs) Handles OurDesignerCtr.CurrentEventChanged
        Events_ComboBox.SelectedItem = OurCurrentWFEvent
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private m_BlockComboBox As Boolean
    Private Sub Events_ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Events_ComboBox.SelectedIndexChanged
        Try
            If (m_BlockComboBox) Then
                Return
            End If
            ' An empty list or a cleared selection gives Nothing, which is ignored rather than
            ' loaded.
            If (Not Events_ComboBox.SelectedItem Is Nothing) Then
                OurCurrentWFEvent = CType(Events_ComboBox.SelectedItem, WelraTix.WFEvent)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub GlobalVariablesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GlobalVariablesToolStripMenuItem.Click
        Try
            Using Gf As New Globals_Form
                Gf.OurGlobals = OurEngine.GlobalVariables
                Gf.ShowDialog(Me)
            End Using
            ' After the globals dialog closes, the loader is told to refresh its globals, but only
            ' if a loader exists.
            If (Not OurDesignerCtr Is Nothing) Then
                If (Not OurDesignerCtr.loader Is Nothing) Then
                    OurDesignerCtr.loader.RefreshGlobalsCCU()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
