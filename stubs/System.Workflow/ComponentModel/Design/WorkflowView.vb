' Stand-in for WF3's System.Workflow.ComponentModel.Design.WorkflowView and WorkflowMenuCommands:
' the control that shows a workflow in a designer host: the root designer's boxes top-down with
' their connectors, centred, scrolled with its two scroll bars or the mouse wheel. Every service
' comes from the IServiceProvider it is built with (the designer host), and GetService hands them
' on. A click selects an activity through the host's ISelectionService (the property grid follows
' the selection); a click on a +/- collapses or expands a composite. A toolbox item dragged from
' the host's IToolboxService onto a connector (or onto an activity: after it), or picked in the
' toolbox, is created through the designer host (ToolboxItem.CreateComponents) and inserted there
' by the composite's designer. The Delete key and the host's IMenuCommandService commands
' StandardCommands.Delete, Cut, Copy and Paste act on the selected activities (copies are kept as
' markup); a right click asks that service to show WorkflowMenuCommands.SelectionMenu.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Drawing.Design
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports System.Workflow.ComponentModel.Serialization

Namespace System.Workflow.ComponentModel.Design

    Public NotInheritable Class WorkflowMenuCommands
        Private Shared ReadOnly MenuGuid As New Guid("6b6b2a5e-5b8c-4e9e-9a55-1c4b6e0f2d31")

        ''' <summary>The context menu of the selected activities.</summary>
        Public Shared ReadOnly SelectionMenu As New CommandID(MenuGuid, 1)

        Private Sub New()
        End Sub
    End Class

    Public Class WorkflowView
        Inherits UserControl
        Implements IServiceProvider

        ' Markup of the activities copied last; Paste reads them back.
        Private Shared s_Clipboard As New List(Of String)

        Private ReadOnly m_Services As IServiceProvider
        Private ReadOnly m_HScrollBar As New HScrollBar
        Private ReadOnly m_VScrollBar As New VScrollBar
        Private ReadOnly m_Selection As ISelectionService
        Private ReadOnly m_Changes As IComponentChangeService
        Private ReadOnly m_MenuCommands As IMenuCommandService
        Private ReadOnly m_Commands As New List(Of MenuCommand)
        Private m_LayoutDirty As Boolean = True
        Private m_Extent As Size
        Private m_DropTarget As HitTestInfo
        Private m_DragActivities As ReadOnlyCollection(Of Activity)

        Public Sub New(ByVal parentProvider As IServiceProvider)
            m_Services = parentProvider
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = Color.White
            AllowDrop = True
            m_HScrollBar.Dock = DockStyle.Bottom
            m_VScrollBar.Dock = DockStyle.Right
            m_HScrollBar.SmallChange = 20
            m_VScrollBar.SmallChange = 20
            Controls.Add(m_HScrollBar)
            Controls.Add(m_VScrollBar)
            AddHandler m_HScrollBar.ValueChanged, AddressOf OnScrolled
            AddHandler m_VScrollBar.ValueChanged, AddressOf OnScrolled

            m_Selection = DirectCast(GetService(GetType(ISelectionService)), ISelectionService)
            If m_Selection IsNot Nothing Then AddHandler m_Selection.SelectionChanged, AddressOf OnSelectionChanged
            m_Changes = DirectCast(GetService(GetType(IComponentChangeService)), IComponentChangeService)
            If m_Changes IsNot Nothing Then
                AddHandler m_Changes.ComponentChanged, AddressOf OnComponentChanged
                AddHandler m_Changes.ComponentAdded, AddressOf OnComponentAddedOrRemoved
                AddHandler m_Changes.ComponentRemoved, AddressOf OnComponentAddedOrRemoved
                AddHandler m_Changes.ComponentRename, AddressOf OnComponentRename
            End If
            m_MenuCommands = DirectCast(GetService(GetType(IMenuCommandService)), IMenuCommandService)
            If m_MenuCommands IsNot Nothing Then
                For Each c As MenuCommand In New MenuCommand() {New MenuCommand(AddressOf OnDelete, StandardCommands.Delete),
                                                                New MenuCommand(AddressOf OnCut, StandardCommands.Cut),
                                                                New MenuCommand(AddressOf OnCopy, StandardCommands.Copy),
                                                                New MenuCommand(AddressOf OnPaste, StandardCommands.Paste)}
                    If m_MenuCommands.FindCommand(c.CommandID) Is Nothing Then
                        m_MenuCommands.AddCommand(c)
                        m_Commands.Add(c)
                    End If
                Next
                UpdateCommands()
            End If
        End Sub

        Public ReadOnly Property HScrollBar() As HScrollBar
            Get
                Return m_HScrollBar
            End Get
        End Property

        Public ReadOnly Property VScrollBar() As VScrollBar
            Get
                Return m_VScrollBar
            End Get
        End Property

        Protected Overrides Function GetService(ByVal serviceType As Type) As Object
            Dim s As Object = If(m_Services Is Nothing, Nothing, m_Services.GetService(serviceType))
            Return If(s, MyBase.GetService(serviceType))
        End Function

        Private Function GetHostService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return GetService(serviceType)
        End Function

        Private ReadOnly Property Host() As IDesignerHost
            Get
                Return DirectCast(GetService(GetType(IDesignerHost)), IDesignerHost)
            End Get
        End Property

        Private ReadOnly Property RootDesigner() As ActivityDesigner
            Get
                Dim h As IDesignerHost = Host
                If h Is Nothing OrElse h.RootComponent Is Nothing Then Return Nothing
                Return TryCast(h.GetDesigner(h.RootComponent), ActivityDesigner)
            End Get
        End Property

#Region "Layout, scrolling and painting"

        ''' <summary>Lays the designers out again before the next paint.</summary>
        Friend Sub Relayout()
            m_LayoutDirty = True
            Invalidate()
        End Sub

        Private Sub EnsureLayout()
            Dim root As ActivityDesigner = RootDesigner
            If Not m_LayoutDirty OrElse root Is Nothing Then Return
            m_LayoutDirty = False
            Dim margin As Size = WorkflowTheme.CurrentTheme.AmbientTheme.Margin
            Using g As Graphics = CreateGraphics()
                root.PerformLayoutSize(g)
                root.Location = New Point(2 * margin.Width, 2 * margin.Height)
                root.PerformLayoutPosition(g)
            End Using
            m_Extent = New Size(root.Size.Width + 4 * margin.Width, root.Size.Height + 4 * margin.Height)
            UpdateScrollBars()
        End Sub

        Private Sub UpdateScrollBars()
            Dim w As Integer = ClientSize.Width, h As Integer = ClientSize.Height
            Dim needV As Boolean = m_Extent.Height > h
            Dim needH As Boolean = m_Extent.Width > w - If(needV, m_VScrollBar.Width, 0)
            If needH AndAlso Not needV Then needV = m_Extent.Height > h - m_HScrollBar.Height
            If needV Then w -= m_VScrollBar.Width
            If needH Then h -= m_HScrollBar.Height
            SetScrollBar(m_HScrollBar, needH, m_Extent.Width, w)
            SetScrollBar(m_VScrollBar, needV, m_Extent.Height, h)
        End Sub

        Private Shared Sub SetScrollBar(ByVal bar As ScrollBar, ByVal needed As Boolean, ByVal extent As Integer, ByVal viewport As Integer)
            bar.Visible = needed
            If Not needed Then
                bar.Value = 0
                Return
            End If
            bar.Maximum = extent - 1
            bar.LargeChange = Math.Max(1, viewport)
            ScrollTo(bar, bar.Value)
        End Sub

        Private Shared Sub ScrollTo(ByVal bar As ScrollBar, ByVal value As Integer)
            bar.Value = Math.Max(0, Math.Min(value, bar.Maximum - bar.LargeChange + 1))
        End Sub

        Private Sub OnScrolled(ByVal sender As Object, ByVal e As EventArgs)
            Invalidate()
        End Sub

        ''' <summary>Where the designers' point (0,0) is in the control: scrolled, and centred while narrower than the view.</summary>
        Private Function Origin() As Point
            Dim viewport As Integer = ClientSize.Width - If(m_VScrollBar.Visible, m_VScrollBar.Width, 0)
            Return New Point(Math.Max(0, (viewport - m_Extent.Width) \ 2) - m_HScrollBar.Value, -m_VScrollBar.Value)
        End Function

        Private Function ToDesigner(ByVal clientPoint As Point) As Point
            Dim o As Point = Origin()
            Return New Point(clientPoint.X - o.X, clientPoint.Y - o.Y)
        End Function

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            UpdateScrollBars()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If m_VScrollBar.Visible Then ScrollTo(m_VScrollBar, m_VScrollBar.Value - (e.Delta \ 120) * 3 * m_VScrollBar.SmallChange)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            EnsureLayout()
            Dim root As ActivityDesigner = RootDesigner
            If root Is Nothing Then Return
            Dim g As Graphics = e.Graphics
            Dim o As Point = Origin()
            g.TranslateTransform(o.X, o.Y)
            root.PerformPaint(g)
            Dim ambient As AmbientTheme = WorkflowTheme.CurrentTheme.AmbientTheme
            For Each a As Activity In SelectedActivities(True)
                Dim d As ActivityDesigner = TryCast(Host.GetDesigner(a), ActivityDesigner)
                If d IsNot Nothing AndAlso d.IsVisible Then
                    Dim r As Rectangle = d.Bounds
                    r.Inflate(3, 3)
                    g.DrawRectangle(ambient.SelectionPen, r)
                End If
            Next
            If m_DropTarget IsNot Nothing Then
                g.FillRectangle(ambient.DropIndicatorBrush, DirectCast(m_DropTarget.AssociatedDesigner, CompositeActivityDesigner).DropBounds(m_DropTarget.MapToIndex()))
            End If
            g.ResetTransform()
        End Sub

        Private Sub OnComponentChanged(ByVal sender As Object, ByVal e As ComponentChangedEventArgs)
            Relayout()
        End Sub

        Private Sub OnComponentAddedOrRemoved(ByVal sender As Object, ByVal e As ComponentEventArgs)
            Relayout()
        End Sub

        Private Sub OnComponentRename(ByVal sender As Object, ByVal e As ComponentRenameEventArgs)
            Relayout()
        End Sub

        Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
            UpdateCommands()
            Invalidate()
        End Sub

#End Region

#Region "Mouse, keys, drag and drop"

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            EnsureLayout()
            Dim root As ActivityDesigner = RootDesigner
            If root Is Nothing Then Return
            Dim p As Point = ToDesigner(e.Location)
            Dim d As ActivityDesigner = root.HitTest(p).AssociatedDesigner
            Dim composite As CompositeActivityDesigner = TryCast(d, CompositeActivityDesigner)
            If composite IsNot Nothing AndAlso composite.ExpandButtonRectangle.Contains(p) Then
                composite.Expanded = Not composite.Expanded
                Return
            End If
            ' Ctrl adds or takes away; a plain click selects the one activity.
            If m_Selection IsNot Nothing Then m_Selection.SetSelectedComponents(New Object() {If(d, root).Activity}, If((ModifierKeys And Keys.Control) = Keys.Control, SelectionTypes.Toggle, SelectionTypes.Replace))
            If e.Button = MouseButtons.Right AndAlso m_MenuCommands IsNot Nothing Then
                Dim screen As Point = PointToScreen(e.Location)
                m_MenuCommands.ShowContextMenu(WorkflowMenuCommands.SelectionMenu, screen.X, screen.Y)
            End If
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Delete Then
                DeleteSelection()
                e.Handled = True
            End If
        End Sub

        Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
            MyBase.OnDragEnter(e)
            ' What the dragged tool makes, built once per drag so the composites can say whether they take it.
            m_DragActivities = Nothing
            Dim toolbox As IToolboxService = DirectCast(GetService(GetType(IToolboxService)), IToolboxService)
            If toolbox Is Nothing OrElse Not toolbox.IsToolboxItem(e.Data, Host) Then Return
            Dim item As ToolboxItem = toolbox.DeserializeToolboxItem(e.Data, Host)
            Dim t As Type = If(item Is Nothing, Nothing, item.GetType(Host))
            If t Is Nothing OrElse Not GetType(Activity).IsAssignableFrom(t) Then Return
            m_DragActivities = New List(Of Activity) From {DirectCast(Activator.CreateInstance(t), Activity)}.AsReadOnly
            OnDragOver(e)
        End Sub

        Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
            MyBase.OnDragOver(e)
            m_DropTarget = If(m_DragActivities Is Nothing, Nothing, DropTargetAt(PointToClient(New Point(e.X, e.Y)), m_DragActivities))
            e.Effect = If(m_DropTarget Is Nothing, DragDropEffects.None, DragDropEffects.Copy)
            Invalidate()
        End Sub

        Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
            MyBase.OnDragLeave(e)
            m_DropTarget = Nothing
            m_DragActivities = Nothing
            Invalidate()
        End Sub

        Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
            MyBase.OnDragDrop(e)
            Dim target As HitTestInfo = m_DropTarget
            m_DropTarget = Nothing
            m_DragActivities = Nothing
            Invalidate()
            Dim toolbox As IToolboxService = DirectCast(GetService(GetType(IToolboxService)), IToolboxService)
            If target Is Nothing OrElse toolbox Is Nothing Then Return
            Dim item As ToolboxItem = toolbox.DeserializeToolboxItem(e.Data, Host)
            If item IsNot Nothing Then InsertTool(item, target)
        End Sub

        ''' <summary>The insert position at a point of the control: a connector, or after the (not composite) activity there; Nothing if the composite refuses.</summary>
        Private Function DropTargetAt(ByVal clientPoint As Point, ByVal activities As ReadOnlyCollection(Of Activity)) As HitTestInfo
            EnsureLayout()
            Dim root As ActivityDesigner = RootDesigner
            If root Is Nothing Then Return Nothing
            Dim hit As HitTestInfo = root.HitTest(ToDesigner(clientPoint))
            If hit.HitLocation = HitTestLocations.Designer AndAlso TypeOf hit.AssociatedDesigner IsNot CompositeActivityDesigner AndAlso hit.AssociatedDesigner.ParentDesigner IsNot Nothing Then
                Dim a As Activity = hit.AssociatedDesigner.Activity
                hit = New HitTestInfo(a.Parent.Activities.IndexOf(a) + 1, hit.AssociatedDesigner.ParentDesigner)
            End If
            If hit.HitLocation <> HitTestLocations.Connector Then Return Nothing
            If Not DirectCast(hit.AssociatedDesigner, CompositeActivityDesigner).CanInsertActivities(hit, activities) Then Return Nothing
            Return hit
        End Function

#End Region

#Region "Editing"

        ''' <summary>Where a picked or pasted activity goes: into the selected composite at its end, else after the selected activity, else at the end of the workflow.</summary>
        Friend Function InsertLocationAtSelection() As HitTestInfo
            Dim root As ActivityDesigner = RootDesigner
            Dim a As Activity = If(m_Selection Is Nothing, Nothing, TryCast(m_Selection.PrimarySelection, Activity))
            Dim d As ActivityDesigner = If(a Is Nothing, root, TryCast(Host.GetDesigner(a), ActivityDesigner))
            Dim composite As CompositeActivityDesigner = TryCast(d, CompositeActivityDesigner)
            If composite IsNot Nothing AndAlso composite.Expanded Then Return New HitTestInfo(DirectCast(composite.Activity, CompositeActivity).Activities.Count, composite)
            If d IsNot Nothing AndAlso d.ParentDesigner IsNot Nothing Then Return New HitTestInfo(a.Parent.Activities.IndexOf(a) + 1, d.ParentDesigner)
            Return New HitTestInfo(root, HitTestLocations.Designer)
        End Function

        ''' <summary>Creates the tool's activities through the host and inserts them at target, if its composite takes them.</summary>
        Friend Sub InsertTool(ByVal tool As ToolboxItem, ByVal target As HitTestInfo)
            Dim h As IDesignerHost = Host
            Using transaction As DesignerTransaction = h.CreateTransaction("Insert " & tool.DisplayName)
                Dim activities As New List(Of Activity)
                For Each c As IComponent In tool.CreateComponents(h)
                    Dim a As Activity = TryCast(c, Activity)
                    If a IsNot Nothing Then activities.Add(a) Else If c.Site IsNot Nothing Then h.DestroyComponent(c)
                Next
                If Insert(activities, target) Then transaction.Commit() Else transaction.Cancel()
            End Using
        End Sub

        Private Function Insert(ByVal activities As List(Of Activity), ByVal target As HitTestInfo) As Boolean
            Dim composite As CompositeActivityDesigner = TryCast(target.AssociatedDesigner, CompositeActivityDesigner)
            If activities.Count = 0 OrElse composite Is Nothing OrElse Not composite.CanInsertActivities(target, activities.AsReadOnly) Then
                For Each a As Activity In activities
                    If a.Site IsNot Nothing Then Host.DestroyComponent(a)
                Next
                Return False
            End If
            composite.InsertActivities(target, activities.AsReadOnly)
            If m_Selection IsNot Nothing Then m_Selection.SetSelectedComponents(activities.ToArray, SelectionTypes.Replace)
            Return True
        End Function

        ''' <summary>The selected activities; without the root and without those inside another selected one unless all is wanted.</summary>
        Private Function SelectedActivities(ByVal all As Boolean) As List(Of Activity)
            Dim l As New List(Of Activity)
            If m_Selection Is Nothing Then Return l
            For Each c As Object In m_Selection.GetSelectedComponents()
                Dim a As Activity = TryCast(c, Activity)
                If a Is Nothing OrElse a.Site Is Nothing Then Continue For
                If Not all Then
                    If a.Parent Is Nothing Then Continue For
                    Dim p As Activity = a.Parent
                    Do While p IsNot Nothing AndAlso Not m_Selection.GetComponentSelected(p)
                        p = p.Parent
                    Loop
                    If p IsNot Nothing Then Continue For
                End If
                l.Add(a)
            Next
            Return l
        End Function

        Private Sub DeleteSelection()
            Dim activities As List(Of Activity) = SelectedActivities(False)
            If activities.Count = 0 Then Return
            Dim parent As CompositeActivity = activities(0).Parent
            Using transaction As DesignerTransaction = Host.CreateTransaction("Delete")
                For Each a As Activity In activities
                    DirectCast(Host.GetDesigner(a.Parent), CompositeActivityDesigner).RemoveActivities(New List(Of Activity) From {a}.AsReadOnly)
                Next
                transaction.Commit()
            End Using
            If m_Selection IsNot Nothing Then m_Selection.SetSelectedComponents(New Object() {If(parent.Site Is Nothing, Host.RootComponent, parent)}, SelectionTypes.Replace)
        End Sub

        Private Sub CopySelection()
            Dim copies As New List(Of String)
            For Each a As Activity In SelectedActivities(False)
                Dim sw As New StringWriter
                Using xml As XmlWriter = XmlWriter.Create(sw)
                    Dim serializer As New WorkflowMarkupSerializer
                    serializer.Serialize(xml, a)
                End Using
                copies.Add(sw.ToString)
            Next
            If copies.Count > 0 Then s_Clipboard = copies
            UpdateCommands()
        End Sub

        Private Sub PasteClipboard()
            If s_Clipboard.Count = 0 OrElse RootDesigner Is Nothing Then Return
            Dim activities As New List(Of Activity)
            For Each markup As String In s_Clipboard
                activities.Add(DirectCast(New WorkflowMarkupSerializer().Deserialize(XmlReader.Create(New StringReader(markup))), Activity))
            Next
            Using transaction As DesignerTransaction = Host.CreateTransaction("Paste")
                If Insert(activities, InsertLocationAtSelection()) Then transaction.Commit() Else transaction.Cancel()
            End Using
        End Sub

        Private Sub OnDelete(ByVal sender As Object, ByVal e As EventArgs)
            DeleteSelection()
        End Sub

        Private Sub OnCut(ByVal sender As Object, ByVal e As EventArgs)
            CopySelection()
            DeleteSelection()
        End Sub

        Private Sub OnCopy(ByVal sender As Object, ByVal e As EventArgs)
            CopySelection()
        End Sub

        Private Sub OnPaste(ByVal sender As Object, ByVal e As EventArgs)
            PasteClipboard()
        End Sub

        Private Sub UpdateCommands()
            Dim anySelected As Boolean = SelectedActivities(False).Count > 0
            For Each c As MenuCommand In m_Commands
                c.Enabled = If(c.CommandID.Equals(StandardCommands.Paste), s_Clipboard.Count > 0, anySelected)
            Next
        End Sub

#End Region

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If m_Selection IsNot Nothing Then RemoveHandler m_Selection.SelectionChanged, AddressOf OnSelectionChanged
                If m_Changes IsNot Nothing Then
                    RemoveHandler m_Changes.ComponentChanged, AddressOf OnComponentChanged
                    RemoveHandler m_Changes.ComponentAdded, AddressOf OnComponentAddedOrRemoved
                    RemoveHandler m_Changes.ComponentRemoved, AddressOf OnComponentAddedOrRemoved
                    RemoveHandler m_Changes.ComponentRename, AddressOf OnComponentRename
                End If
                For Each c As MenuCommand In m_Commands
                    m_MenuCommands.RemoveCommand(c)
                Next
                m_Commands.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
