' Stand-in for WF3's designers and toolbox item of the built-in activities in
' System.Workflow.Activities: IfElseDesigner (the branches side by side, each a sequence;
' only IfElseBranchActivity goes into an IfElse), WhileDesigner (a sequence that holds one
' activity, the loop's body) and IfElseToolboxItem (an IfElse comes out of the toolbox with two
' branches).
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design

Namespace System.Workflow.Activities

    Friend NotInheritable Class IfElseDesigner
        Inherits StructuredCompositeActivityDesigner

        Public Overrides Function CanInsertActivities(ByVal insertLocation As HitTestInfo, ByVal activitiesToInsert As ReadOnlyCollection(Of Activity)) As Boolean
            Return activitiesToInsert.All(Function(a) TypeOf a Is IfElseBranchActivity)
        End Function

        Protected Overrides Function OnLayoutSize(ByVal e As ActivityDesignerLayoutEventArgs) As Size
            Dim title As Size = MyBase.OnLayoutSize(e)
            If Not Expanded Then Return title
            Dim connector As Size = DirectCast(e.DesignerTheme, CompositeDesignerTheme).ConnectorSize
            Dim width As Integer = e.AmbientTheme.Margin.Width, height As Integer = 0
            For Each d As ActivityDesigner In ContainedDesigners
                width += d.Size.Width + e.AmbientTheme.Margin.Width
                height = Math.Max(height, d.Size.Height)
            Next
            Return New Size(Math.Max(title.Width, width), title.Height + height + 2 * connector.Height)
        End Function

        Protected Overrides Sub OnLayoutPosition(ByVal e As ActivityDesignerLayoutEventArgs)
            Dim connector As Size = DirectCast(e.DesignerTheme, CompositeDesignerTheme).ConnectorSize
            Dim children As ReadOnlyCollection(Of ActivityDesigner) = ContainedDesigners
            Dim used As Integer = children.Sum(Function(d) d.Size.Width) + (children.Count - 1) * e.AmbientTheme.Margin.Width
            Dim x As Integer = Location.X + (Size.Width - used) \ 2
            For Each d As ActivityDesigner In children
                d.Location = New Point(x, Location.Y + HeaderHeight + connector.Height)
                x += d.Size.Width + e.AmbientTheme.Margin.Width
            Next
        End Sub

        ''' <summary>A line from the title splits to the top of each branch, and the branches join again below.</summary>
        Protected Overrides Sub OnPaint(ByVal e As ActivityDesignerPaintEventArgs)
            MyBase.OnPaint(e)
            Dim children As ReadOnlyCollection(Of ActivityDesigner) = ContainedDesigners
            If Not Expanded OrElse children.Count = 0 Then Return
            Dim theme As CompositeDesignerTheme = DirectCast(e.DesignerTheme, CompositeDesignerTheme)
            Dim pen As Pen = theme.ForegroundPen
            Dim cx As Integer = Location.X + Size.Width \ 2
            Dim top As Integer = Location.Y + HeaderHeight + theme.ConnectorSize.Height \ 2
            Dim bottom As Integer = Bounds.Bottom - theme.ConnectorSize.Height \ 2
            Dim first As Integer = children(0).Bounds.Left + children(0).Size.Width \ 2
            Dim last As Integer = children(children.Count - 1).Bounds.Left + children(children.Count - 1).Size.Width \ 2
            e.Graphics.DrawLine(pen, cx, Location.Y + HeaderHeight, cx, top)
            e.Graphics.DrawLine(pen, first, top, last, top)
            e.Graphics.DrawLine(pen, first, bottom, last, bottom)
            For Each d As ActivityDesigner In children
                Dim x As Integer = d.Bounds.Left + d.Size.Width \ 2
                DrawConnectors(e.Graphics, pen, New Point() {New Point(x, top), New Point(x, d.Bounds.Top)}, theme.ConnectorStartCap, theme.ConnectorEndCap)
                e.Graphics.DrawLine(pen, x, d.Bounds.Bottom, x, bottom)
            Next
            DrawConnectors(e.Graphics, pen, New Point() {New Point(cx, bottom), New Point(cx, Bounds.Bottom)}, theme.ConnectorStartCap, theme.ConnectorEndCap)
        End Sub

        Private ReadOnly Property HeaderHeight() As Integer
            Get
                Return HeaderBounds.Height
            End Get
        End Property
    End Class

    Friend NotInheritable Class WhileDesigner
        Inherits SequentialActivityDesigner

        ''' <summary>The loop runs its first child only, so it takes one.</summary>
        Public Overrides Function CanInsertActivities(ByVal insertLocation As HitTestInfo, ByVal activitiesToInsert As ReadOnlyCollection(Of Activity)) As Boolean
            Return ContainedDesigners.Count + activitiesToInsert.Count <= 1
        End Function
    End Class

    Friend NotInheritable Class IfElseToolboxItem
        Inherits ToolboxItem

        Public Sub New(ByVal type As Type)
            MyBase.New(type)
        End Sub

        Protected Overrides Function CreateComponentsCore(ByVal host As IDesignerHost) As IComponent()
            Dim ifElse As New IfElseActivity
            ifElse.Activities.Add(New IfElseBranchActivity)
            ifElse.Activities.Add(New IfElseBranchActivity)
            Return New IComponent() {ifElse}
        End Function
    End Class

End Namespace
