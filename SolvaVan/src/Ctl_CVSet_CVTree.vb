' Shows a CVSet as a two-level tree: top nodes wrap the groups in its Grupy list, and child nodes
' wrap the CVs of each group. Setting myCVSet moves the ListChanged subscription from the old
' Grupy list to the new one and rebuilds the tree through FillGroups. After that, each group node
' keeps its own children in step through its own subscription to its group's CVs list.
' mySelectedCV and mySelectedGroup read and set the selection by matching wrapped objects by
' reference, and each AfterSelect is forwarded as AfterSelect_Group or AfterSelect_CV.
Imports WelraTix
Partial Public Class Ctl_CVSet_CVTree
    Inherits TreeView

#Region "Właściwości"


    ''' <summary>
    ''' Only the myCVSet setter changes this field, which keeps the Grupy handler attached to the
    ''' current set alone.
    ''' </summary>
    Private m_CvSet As CVSet

    <ComponentModel.ReadOnly(True)> _
    Public Property myCVSet() As CVSet
        Get
            Return m_CvSet
        End Get
        Set(ByVal value As CVSet)
            ' The comparison is by reference, so assigning the same instance again skips the
            ' rebuild, but the selection reset below still runs.
            If Not (m_CvSet Is value) Then
                If Not m_CvSet Is Nothing Then
                    ' The handler must be detached before the field is replaced, or the old set
                    ' would keep feeding list changes into nodes built for the new set.
                    RemoveHandler m_CvSet.Grupy.ListChanged, AddressOf OnListChanged_Group
                End If
                m_CvSet = value
                If Not value Is Nothing Then
                    AddHandler value.Grupy.ListChanged, AddressOf OnListChanged_Group
                End If
                ' FillGroups reads myCVSet, so the field has to be assigned first.
                FillGroups()
            End If
            ' Prefers the first CV of the first group and falls back to the first group node;
            ' either assignment raises AfterSelect and so one of the custom events.
            If Nodes.Count > 0 Then
                If Nodes.Item(0).Nodes.Count > 0 Then
                    SelectedNode = Nodes.Item(0).Nodes.Item(0)
                Else
                    SelectedNode = Nodes.Item(0)
                End If
            Else
                'jeżeli nie ma żadnych grup, to zgłaszam, że wybrana grupa zniknęła
                OnAfterSelect(New TreeViewEventArgs(Nothing, TreeViewAction.Unknown))
            End If
        End Set
    End Property


    ''' <summary>
    ''' Pobiera wybrane CV. nothing, jeżeli wybrana jest grupa
    ''' </summary>
    ''' <value>wybrane CV lub nothing</value>
    ''' <returns>wybrane CVlub nothing</returns>
    ''' <remarks>podanie zmiennej o nieistniejącym CV nie zaznaczy żadnego CV.</remarks>
    Public Property mySelectedCV() As CVSetCV
        Get
            ' TypeOf on a Nothing node is False, so with no selection this returns Nothing.
            If TypeOf (SelectedNode) Is TreeCV Then
                Return CType(SelectedNode, TreeCV).CV
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As CVSetCV)
            Dim zaznaczono As Boolean = False
            ' Linear search over every group and its CVs; a CV not in the tree leaves the current
            ' selection unchanged.
            For Each Grupa As TreeGroup In Nodes
                For Each CV As TreeCV In Grupa.Nodes
                    If value Is CV.CV Then
                        SelectedNode = CV
                        zaznaczono = True
                        Exit For
                    End If
                Next
                ' Exit For leaves only the inner loop, so the flag is what stops the outer one.
                If zaznaczono Then Exit For
            Next
        End Set
    End Property

    ''' <summary>
    ''' Pobiera wybraną grupę. nothing gdy wybrane CV.
    ''' </summary>
    ''' <value>Grupa lub nothing</value>
    ''' <returns>Zaznaczona grupa lub nothing</returns>
    ''' <remarks>Jeżeli do tego propertis zostanie przekazana grupa która nie istnieje w group collection, to nie zostanie zaznaczona.</remarks>
    Public Property mySelectedGroup() As CVSetGroup
        Get
            If TypeOf (SelectedNode) Is TreeGroup Then
                Return CType(SelectedNode, TreeGroup).Grupa
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As CVSetGroup)
            ' Only top-level nodes are searched, so a match is always a group node.
            For Each Grupa As TreeGroup In Nodes
                If value Is Grupa.Grupa Then
                    SelectedNode = Grupa
                    Exit For
                End If
            Next
        End Set
    End Property
#End Region

#Region "Zdarzenia"

    Public Event AfterSelect_Group(ByVal sender As Object, ByVal e As CVSetGroup)
    Public Event AfterSelect_CV(ByVal sender As Object, ByVal e As CVSetCV)

    ''' <summary>
    ''' Dispatches by wrapper type; the Nothing node raised when there are no groups matches neither
    ''' branch, so only plain AfterSelect listeners see it.
    ''' </summary>
    Private Sub Ctl_CVSet_CVTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterSelect
        If TypeOf (e.Node) Is TreeGroup Then
            Dim g As TreeGroup = e.Node
            RaiseEvent AfterSelect_Group(Me, g.Grupa)
        ElseIf TypeOf (e.Node) Is TreeCV Then
            Dim CV As TreeCV = e.Node
            RaiseEvent AfterSelect_CV(Me, CV.CV)
        End If
    End Sub
#End Region

#Region "Obsługa drzewka"
#Region "Zarządzanki drzewkiem"
    Private Sub Ctl_CVSet_CVTree_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Goes through the setter so the Grupy handler is removed and every group node is unbound
        ' by FillGroups.
        Me.myCVSet = Nothing
    End Sub

    Private Sub FillGroups()
        Try
            ' Try/Finally makes sure EndUpdate runs and painting resumes even if building a node
            ' throws.
            BeginUpdate()
            ' Each old group node drops its CVs subscription before it is discarded.
            For Each item As TreeGroup In Nodes
                item.Unbind()
            Next
            Nodes.Clear()
            If Not myCVSet Is Nothing Then
                For Each g As CVSetGroup In myCVSet.Grupy
                    Nodes.Add(New TreeGroup(g))
                Next
            End If
        Finally
            EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Nodes are created in Grupy order, so list indexes map straight onto node indexes; for
    ''' example ItemMoved with OldIndex 0 and NewIndex 2 takes node 0 out and reinserts it at 2.
    ''' </summary>
    Private Sub OnListChanged_Group(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        If e Is Nothing Then Exit Sub
        With e
            Select Case .ListChangedType
                Case ComponentModel.ListChangedType.ItemAdded
                    Nodes.Insert(.NewIndex, New TreeGroup(myCVSet.Grupy.Item(.NewIndex)))
                Case ComponentModel.ListChangedType.ItemChanged
                    CType(Nodes.Item(.NewIndex), TreeGroup).Refresh()
                Case ComponentModel.ListChangedType.ItemDeleted
                    ' Unbind before removal, so the removed node stops reacting to its group's CV
                    ' changes.
                    CType(Nodes.Item(.NewIndex), TreeGroup).Unbind()
                    Nodes.RemoveAt(.NewIndex)
                Case ComponentModel.ListChangedType.ItemMoved
                    Dim Gr As TreeGroup = Nodes.Item(.OldIndex)
                    Nodes.RemoveAt(.OldIndex)
                    Nodes.Insert(.NewIndex, Gr)
                Case ComponentModel.ListChangedType.Reset
                    FillGroups()
            End Select
        End With
    End Sub

#End Region
#Region "Wrapper grup i CV"


    ''' <summary>
    ''' Child node for one CV; its text is the CV's ToString.
    ''' </summary>
    Private Class TreeCV
        Inherits TreeNode
        Public ReadOnly CV As CVSetCV

        ''' <summary>
        ''' Refresh calls ToString on the CV, so a Nothing CV cannot be wrapped.
        ''' </summary>
        Public Sub New(ByVal c As CVSetCV)
            CV = c
            Refresh()
        End Sub
        Public Sub Refresh()
            Text = CV.ToString()
        End Sub
    End Class

    ''' <summary>
    ''' Group node that owns a subscription to its group's CVs list, which only Unbind releases.
    ''' </summary>
    Private Class TreeGroup
        Inherits TreeNode
        Public ReadOnly Grupa As CVSetGroup

        Public Sub New(ByVal g As CVSetGroup)
            Grupa = g
            If g.Rozwin Then
                Expand()
            End If
            ' The subscription is added before the children are built, so the node keeps following
            ' the list from then on.
            AddHandler g.CVs.ListChanged, AddressOf OnListChanged_CV
            Refresh()

            For Each cv As CVSetCV In g.CVs
                Nodes.Add(New TreeCV(cv))
            Next

        End Sub
        Public Sub Refresh()
            Text = Grupa.ToString()
        End Sub
        Public Sub Unbind()
            If Not Grupa Is Nothing Then RemoveHandler Grupa.CVs.ListChanged, AddressOf OnListChanged_CV
        End Sub

        ''' <summary>
        ''' Uses the same index mapping as the group handler, one level down; Reset rebuilds every
        ''' child from Grupa.CVs.
        ''' </summary>
        Private Sub OnListChanged_CV(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
            If e Is Nothing Then Exit Sub
            With e
                Select Case .ListChangedType
                    Case ComponentModel.ListChangedType.ItemAdded
                        Nodes.Insert(.NewIndex, New TreeCV(Grupa.CVs.Item(.NewIndex)))
                    Case ComponentModel.ListChangedType.ItemChanged
                        CType(Nodes.Item(.NewIndex), TreeCV).Refresh()
                    Case ComponentModel.ListChangedType.ItemDeleted
                        Nodes.RemoveAt(.NewIndex)
                    Case ComponentModel.ListChangedType.ItemMoved
                        Dim cv As TreeCV = Nodes.Item(.OldIndex)
                        Nodes.RemoveAt(.OldIndex)
                        Nodes.Insert(.NewIndex, cv)
                    Case ComponentModel.ListChangedType.Reset
                        Nodes.Clear()
                        For Each c As CVSetCV In Grupa.CVs
                            Nodes.Add(New TreeCV(c))
                        Next
                End Select
            End With
        End Sub
    End Class
#End Region
#End Region
End Class
