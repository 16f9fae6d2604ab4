Imports System.ComponentModel.Design
Imports System.Workflow.ComponentModel.Design

''' <summary>
''' The designer host's menu commands; a right click in the workflow view shows Cut, Copy, Paste
''' and Delete for the selected activities (the view registers those commands).
''' </summary>
Public Class MenuCommandSrv
    Inherits MenuCommandService

    Public Sub New(ByVal serviceProvider As IServiceProvider)
        MyBase.New(serviceProvider)
    End Sub

    Public Overrides Sub ShowContextMenu(ByVal menuID As CommandID, ByVal x As Integer, ByVal y As Integer)
        If Not menuID.Equals(WorkflowMenuCommands.SelectionMenu) Then Return
        Dim menu As New ContextMenuStrip
        AddItem(menu, My.Resources.MenuCommandSrv_Cut, StandardCommands.Cut)
        AddItem(menu, My.Resources.MenuCommandSrv_Copy, StandardCommands.Copy)
        AddItem(menu, My.Resources.MenuCommandSrv_Paste, StandardCommands.Paste)
        AddItem(menu, My.Resources.MenuCommandSrv_Delete, StandardCommands.Delete)
        menu.Show(New Point(x, y))
    End Sub

    Private Sub AddItem(ByVal menu As ContextMenuStrip, ByVal text As String, ByVal cmd As CommandID)
        Dim command As MenuCommand = FindCommand(cmd)
        Dim item As New ToolStripMenuItem(text)
        item.Enabled = command IsNot Nothing AndAlso command.Enabled
        AddHandler item.Click, Sub() GlobalInvoke(cmd)
        menu.Items.Add(item)
    End Sub
End Class
