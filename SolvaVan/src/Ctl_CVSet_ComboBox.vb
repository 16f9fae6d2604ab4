' Shows a default text entry followed by the CVSet items of an assigned CVSet_List, and exposes
' the selection as a CVSet. Assigning myDataSource rebuilds the list, and mySelectedItem maps
' between that list and a CVSet, treating the default entry as Nothing.
Imports WelraTix
Public Class Ctl_CVSet_ComboBox
    Inherits ComboBox
    '------------------------------------------------------------------
    ' This control is a convenient way to choose CVs from Global CVSet
    '------------------------------------------------------------------
    ''' <summary>
    ''' Can be set to Nothing, but not empty collection!
    ''' </summary>
    Public Property myDataSource() As WelraTix.CVSet_List
        Get
            Return m_DataSource
        End Get
        Set(ByVal value As WelraTix.CVSet_List)
            m_DataSource = value
            Dim i As WelraTix.CVSet
            Try
                ' Clearing and refilling happen between BeginUpdate and EndUpdate, and EndUpdate
                ' sits in Finally so repainting resumes even if adding an item throws.
                Me.BeginUpdate()
                Me.Items.Clear()
                ' The default entry always takes index 0, so the list has at least one item after
                ' assignment, even when value is Nothing.
                Me.Items.Add(My.Resources.Ctl_CVSet_ComboBox_Default)
                If value IsNot Nothing Then
                    For Each i In value
                        Me.Items.Add(i)
                    Next
                End If
            Finally
                Me.EndUpdate()
            End Try
        End Set
    End Property
    Private m_DataSource As WelraTix.CVSet_List
    Public Property mySelectedItem() As WelraTix.CVSet
        Get
            ' Selecting the default entry yields Nothing rather than the resource text.
            If Me.SelectedItem Is Nothing OrElse _
            Not TypeOf (Me.SelectedItem) Is WelraTix.CVSet Then Return Nothing
            Return CType(Me.SelectedItem, WelraTix.CVSet)
        End Get
        Set(ByVal value As WelraTix.CVSet)
            Dim found As Boolean
            For Each i In Me.Items
                If TypeOf (i) Is WelraTix.CVSet Then
                    ' Items are matched by reference, so a separate CVSet instance with equal
                    ' contents is not found.
                    If i IsNot value Then Continue For
                    Me.SelectedItem = i
                    found = True
                    Exit For
                Else
                    If value Is Nothing Then
                        Me.SelectedItem = i
                        found = True
                        Exit For
                    End If
                End If
            Next
            ' An unmatched value falls back to index 0, which is the default entry after a
            ' myDataSource assignment.
            If Not found Then
                If Me.Items.Count >= 1 Then
                    Me.SelectedItem = Me.Items(0)
                Else
                    Me.SelectedItem = Nothing
                End If
            End If
        End Set
    End Property

End Class
