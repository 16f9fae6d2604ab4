Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Workflow.Activities
Imports System.Workflow.ComponentModel.Design

''' <summary>
''' The toolbox beside the workflow view: the activities an event may hold, by category. An item
''' dragged onto the view, or double-clicked, is added to the event. It serves the designer host
''' as its IToolboxService (the view asks the host for it when something is dropped).
''' </summary>
Public Class ToolboxSrv
    Inherits UserControl
    Implements IToolboxService

    Private ReadOnly m_Provider As IServiceProvider
    Private WithEvents m_Tree As New TreeView
    Private ReadOnly m_Title As New Label
    Private ReadOnly m_Items As New List(Of ToolboxItem)

    Public Sub New(ByVal provider As IServiceProvider)
        m_Provider = provider
        m_Title.Text = My.Resources.ToolboxSrv_Tools
        m_Title.Dock = DockStyle.Top
        m_Tree.Dock = DockStyle.Fill
        m_Tree.HideSelection = False
        Controls.Add(m_Tree)
        Controls.Add(m_Title)

        AddCategory(My.Resources.TB_Adv, GetType(SequenceActivity), My.Resources.TB_Adv_Sequence, GetType(TerminateActivity), My.Resources.TB_Adv_Terminate)
        AddCategory(My.Resources.TB_Wf, GetType(DelayActivity), My.Resources.TB_Wf_Delay, GetType(IfElseActivity), My.Resources.TB_Wf_IfElse,
                    GetType(WhileActivity), My.Resources.TB_Wf_WhileActivity, GetType(BrilaVia.ForLoop_Activity), My.Resources.TB_Wf_ForLoop)
        AddCategory(My.Resources.TB_Add, GetType(BrilaVia.Message_Activity), My.Resources.TB_Add_Message, GetType(BrilaVia.PlaySound_Activity), My.Resources.TB_Add_PlaySound)
        AddCategory(My.Resources.TB_Exp, GetType(BrilaVia.BooleanExpression_Activity), My.Resources.TB_Exp_BooleanExpression,
                    GetType(BrilaVia.IntegerExpression_Activity), My.Resources.TB_Exp_IntegerExpression,
                    GetType(BrilaVia.DoubleExpression_Activity), My.Resources.TB_Exp_DoubleExpression,
                    GetType(BrilaVia.StringExpression_Activity), My.Resources.TB_Exp_StringExpression)
        AddCategory(My.Resources.TB_Oper, GetType(BrilaVia.Engine_ChangeSpeedAndDir), My.Resources.TB_Oper_Engine_ChangeSpeedAndDir,
                    GetType(BrilaVia.Switch_Change), My.Resources.TB_Oper_Switch_Change,
                    GetType(BrilaVia.Semaphore_Change), My.Resources.TB_Oper_Semaphore_Change,
                    GetType(BrilaVia.Device_Change), My.Resources.TB_Oper_Device_Change,
                    GetType(BrilaVia.Block_StartTrain), My.Resources.TB_Oper_Block_StartTrain,
                    GetType(BrilaVia.Block_SetPassage), My.Resources.TB_Oper_Block_SetPassage,
                    GetType(BrilaVia.TimeTable_Change), My.Resources.TB_Oper_TimeTable_Change,
                    GetType(BrilaVia.AutoRun_Change), My.Resources.TB_Oper_AutoRun_Change)
        m_Tree.ExpandAll()
    End Sub

    ''' <summary>typesAndNames: the activity type, then its text, for each item.</summary>
    Private Sub AddCategory(ByVal category As String, ByVal ParamArray typesAndNames() As Object)
        Dim node As TreeNode = m_Tree.Nodes.Add(category)
        For i As Integer = 0 To typesAndNames.Length - 1 Step 2
            Dim item As ToolboxItem = MakeItem(DirectCast(typesAndNames(i), Type))
            item.DisplayName = CStr(typesAndNames(i + 1))
            m_Items.Add(item)
            node.Nodes.Add(item.DisplayName).Tag = item
        Next
    End Sub

    ''' <summary>The type's own ToolboxItem class when it names one (IfElse comes with two branches).</summary>
    Private Shared Function MakeItem(ByVal t As Type) As ToolboxItem
        Dim a As ToolboxItemAttribute = DirectCast(TypeDescriptor.GetAttributes(t)(GetType(ToolboxItemAttribute)), ToolboxItemAttribute)
        If a IsNot Nothing AndAlso a.ToolboxItemType IsNot Nothing AndAlso a.ToolboxItemType IsNot GetType(ToolboxItem) Then
            Return DirectCast(Activator.CreateInstance(a.ToolboxItemType, t), ToolboxItem)
        End If
        Return New ToolboxItem(t)
    End Function

    ''' <summary>The loaded workflow's host, with this toolbox registered in it; Nothing while none is loaded.</summary>
    Private Function Host() As IDesignerHost
        Dim h As IDesignerHost = DirectCast(m_Provider.GetService(GetType(IDesignerHost)), IDesignerHost)
        If h IsNot Nothing AndAlso h.GetService(GetType(IToolboxService)) Is Nothing Then h.AddService(GetType(IToolboxService), Me)
        Return h
    End Function

    Private Sub m_Tree_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles m_Tree.ItemDrag
        Dim item As ToolboxItem = TryCast(DirectCast(e.Item, TreeNode).Tag, ToolboxItem)
        If item Is Nothing OrElse Host() Is Nothing Then Return
        m_Tree.DoDragDrop(SerializeToolboxItem(item), DragDropEffects.Copy)
    End Sub

    Private Sub m_Tree_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles m_Tree.NodeMouseDoubleClick
        Dim item As ToolboxItem = TryCast(e.Node.Tag, ToolboxItem)
        Dim h As IDesignerHost = Host()
        If item Is Nothing OrElse h Is Nothing Then Return
        DirectCast(h.GetDesigner(h.RootComponent), IToolboxUser).ToolPicked(item)
    End Sub

#Region "IToolboxService"

    Public Function SerializeToolboxItem(ByVal toolboxItem As ToolboxItem) As Object Implements IToolboxService.SerializeToolboxItem
        Dim d As New DataObject
        d.SetData(GetType(ToolboxItem), toolboxItem)
        Return d
    End Function

    Public Function DeserializeToolboxItem(ByVal serializedObject As Object) As ToolboxItem Implements IToolboxService.DeserializeToolboxItem
        Dim d As IDataObject = TryCast(serializedObject, IDataObject)
        If d Is Nothing Then Return Nothing
        Return TryCast(d.GetData(GetType(ToolboxItem)), ToolboxItem)
    End Function

    Public Function DeserializeToolboxItem(ByVal serializedObject As Object, ByVal host As IDesignerHost) As ToolboxItem Implements IToolboxService.DeserializeToolboxItem
        Return DeserializeToolboxItem(serializedObject)
    End Function

    Public Function IsToolboxItem(ByVal serializedObject As Object) As Boolean Implements IToolboxService.IsToolboxItem
        Dim d As IDataObject = TryCast(serializedObject, IDataObject)
        Return d IsNot Nothing AndAlso d.GetDataPresent(GetType(ToolboxItem))
    End Function

    Public Function IsToolboxItem(ByVal serializedObject As Object, ByVal host As IDesignerHost) As Boolean Implements IToolboxService.IsToolboxItem
        Return IsToolboxItem(serializedObject)
    End Function

    Public Function IsSupported(ByVal serializedObject As Object, ByVal host As IDesignerHost) As Boolean Implements IToolboxService.IsSupported
        Return IsToolboxItem(serializedObject)
    End Function

    Public Function IsSupported(ByVal serializedObject As Object, ByVal filterAttributes As ICollection) As Boolean Implements IToolboxService.IsSupported
        Return IsToolboxItem(serializedObject)
    End Function

    Public ReadOnly Property CategoryNames() As CategoryNameCollection Implements IToolboxService.CategoryNames
        Get
            Dim l As New List(Of String)
            For Each n As TreeNode In m_Tree.Nodes
                l.Add(n.Text)
            Next
            Return New CategoryNameCollection(l.ToArray)
        End Get
    End Property

    Public Property SelectedCategory() As String Implements IToolboxService.SelectedCategory
        Get
            Return If(m_Tree.SelectedNode Is Nothing, Nothing, If(m_Tree.SelectedNode.Parent, m_Tree.SelectedNode).Text)
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Function GetSelectedToolboxItem() As ToolboxItem Implements IToolboxService.GetSelectedToolboxItem
        Return If(m_Tree.SelectedNode Is Nothing, Nothing, TryCast(m_Tree.SelectedNode.Tag, ToolboxItem))
    End Function

    Public Function GetSelectedToolboxItem(ByVal host As IDesignerHost) As ToolboxItem Implements IToolboxService.GetSelectedToolboxItem
        Return GetSelectedToolboxItem()
    End Function

    Public Sub SetSelectedToolboxItem(ByVal toolboxItem As ToolboxItem) Implements IToolboxService.SetSelectedToolboxItem
        If toolboxItem Is Nothing Then m_Tree.SelectedNode = Nothing
    End Sub

    Public Sub SelectedToolboxItemUsed() Implements IToolboxService.SelectedToolboxItemUsed
        SetSelectedToolboxItem(Nothing)
    End Sub

    Public Function SetCursor() As Boolean Implements IToolboxService.SetCursor
        Return False
    End Function

    Public Function GetToolboxItems() As ToolboxItemCollection Implements IToolboxService.GetToolboxItems
        Return New ToolboxItemCollection(m_Items.ToArray)
    End Function

    Public Function GetToolboxItems(ByVal host As IDesignerHost) As ToolboxItemCollection Implements IToolboxService.GetToolboxItems
        Return GetToolboxItems()
    End Function

    Public Function GetToolboxItems(ByVal category As String) As ToolboxItemCollection Implements IToolboxService.GetToolboxItems
        Dim l As New List(Of ToolboxItem)
        For Each n As TreeNode In m_Tree.Nodes
            If n.Text <> category Then Continue For
            For Each i As TreeNode In n.Nodes
                l.Add(DirectCast(i.Tag, ToolboxItem))
            Next
        Next
        Return New ToolboxItemCollection(l.ToArray)
    End Function

    Public Function GetToolboxItems(ByVal category As String, ByVal host As IDesignerHost) As ToolboxItemCollection Implements IToolboxService.GetToolboxItems
        Return GetToolboxItems(category)
    End Function

    ' The toolbox holds the fixed list above: nothing is added, removed or created from other formats.
    Public Sub AddToolboxItem(ByVal toolboxItem As ToolboxItem) Implements IToolboxService.AddToolboxItem
    End Sub

    Public Sub AddToolboxItem(ByVal toolboxItem As ToolboxItem, ByVal category As String) Implements IToolboxService.AddToolboxItem
    End Sub

    Public Sub AddLinkedToolboxItem(ByVal toolboxItem As ToolboxItem, ByVal host As IDesignerHost) Implements IToolboxService.AddLinkedToolboxItem
    End Sub

    Public Sub AddLinkedToolboxItem(ByVal toolboxItem As ToolboxItem, ByVal category As String, ByVal host As IDesignerHost) Implements IToolboxService.AddLinkedToolboxItem
    End Sub

    Public Sub RemoveToolboxItem(ByVal toolboxItem As ToolboxItem) Implements IToolboxService.RemoveToolboxItem
    End Sub

    Public Sub RemoveToolboxItem(ByVal toolboxItem As ToolboxItem, ByVal category As String) Implements IToolboxService.RemoveToolboxItem
    End Sub

    Public Sub AddCreator(ByVal creator As ToolboxItemCreatorCallback, ByVal format As String) Implements IToolboxService.AddCreator
    End Sub

    Public Sub AddCreator(ByVal creator As ToolboxItemCreatorCallback, ByVal format As String, ByVal host As IDesignerHost) Implements IToolboxService.AddCreator
    End Sub

    Public Sub RemoveCreator(ByVal format As String) Implements IToolboxService.RemoveCreator
    End Sub

    Public Sub RemoveCreator(ByVal format As String, ByVal host As IDesignerHost) Implements IToolboxService.RemoveCreator
    End Sub

    Public Overrides Sub Refresh() Implements IToolboxService.Refresh
        MyBase.Refresh()
    End Sub

#End Region
End Class
