' A user control that shows event groups in one list box and the events of the selected group in a
' second, with buttons to create, edit and delete events. Setting myEventOwnerList binds the first
' list, and each selection change rebinds the second. New and Edit load a designer through
' myEngine and run it on the event, so myEngine must be set before those buttons are used. Every
' handler reports exceptions in a message box.
Imports WelraTix

Public Class Ctl_WFEventList

    ''' <summary>
    ''' Held as Object and cast back to WFEvent_List in the getter.
    ''' </summary>
    Private m_EventOwnerList As Object

    Public Property myEventOwnerList() As WFEventOwner_List
        Get
            Return CType(m_EventOwnerList, WFEventOwner_List)
        End Get
        Set(ByVal value As WFEventOwner_List)
            m_EventOwnerList = value
            ' DisplayMember is set before DataSource so that items show their EventTypeName as
            ' soon as they are bound.
            EventInfos_ListBox.DisplayMember = "EventTypeName"
            EventInfos_ListBox.DataSource = value
        End Set
    End Property

    Private m_Engine As DccEngine
    Public Property myEngine() As DccEngine
        Get
            Return m_Engine
        End Get
        Set(ByVal value As DccEngine)
            m_Engine = value
        End Set
    End Property

    Private Sub EventInfos_ListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EventInfos_ListBox.SelectedIndexChanged
        Try
            ' An item that is not a WFEvent_List makes CType throw; the Catch below reports it.
            Dim myWFEList As WFEvent_List = CType(EventInfos_ListBox.SelectedItem, WFEvent_List)
            If (myWFEList Is Nothing) Then
                Me.Events_ListBox.DataSource = Nothing
            Else
                Me.Events_ListBox.DataSource = myWFEList
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub New_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles New_Button.Click
        Try
            Dim myWFEList As WFEvent_List = CType(EventInfos_ListBox.SelectedItem, WFEvent_List)
            If Not (myWFEList Is Nothing) Then
                ' The result of AddNew is cast to WFEvent and handed to the designer as the event
                ' to edit.
                Dim myNewWFEvent As WFEvent = CType(myWFEList.AddNew, WFEvent)

                Dim myDesignerObject As IWFEngineDesigner
                Try
                    Cursor.Current = Cursors.WaitCursor
                    myDesignerObject = myEngine.LoadWFEngineDesigner
                Finally
                    ' Finally restores the arrow cursor even when loading the designer fails; the
                    ' wait cursor covers only the loading, not the designer run.
                    Cursor.Current = Cursors.Arrow
                End Try

                ' The designer is owned by the owner of the form hosting this control; with no
                ' hosting form, FindForm returns Nothing and the outer Catch reports the error.
                myDesignerObject.RunDesigner(myEngine, myNewWFEvent, Me.FindForm.Owner)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Edit_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_Button.Click
        Try
            Dim myWFEvent As WFEvent = CType(Events_ListBox.SelectedItem, WFEvent)
            If Not (myWFEvent Is Nothing) Then
                Dim myDesignerObject As IWFEngineDesigner
                Try
                    Cursor.Current = Cursors.WaitCursor
                    myDesignerObject = myEngine.LoadWFEngineDesigner
                Finally
                    Cursor.Current = Cursors.Arrow
                End Try

                myDesignerObject.RunDesigner(myEngine, myWFEvent, Me.FindForm.Owner)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Delete_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete_Button.Click
        Try
            Dim myWFEvent As WFEvent = CType(Events_ListBox.SelectedItem, WFEvent)
            If Not (myWFEvent Is Nothing) Then
                ' Frage ob gelöscht werden soll
                If (MessageBox.Show("Do you want to delete this event: '" & myWFEvent.Name & "'?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    ' Removal goes through the event's own engine collection, not through the list
                    ' box's data source.
                    myWFEvent.Engine.Events.Remove(myWFEvent)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

End Class
