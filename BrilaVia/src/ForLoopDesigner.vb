' Supplies the workflow designer look for the loop activity: a theme and a sequential designer
' that draws a return path from the bottom of the shape back up to its header. OnLayoutSize
' enlarges the shape to leave room for that path. GetConnectors shortens the final connector so it
' stops where the path begins, and OnPaint draws the path over that gap. All three read the
' connector size from the same composite theme and add nothing when the shape is collapsed or the
' theme is of another type.
Imports System
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.ComponentModel.Design

Friend NotInheritable Class ForLoopDesignerTheme
    Inherits CompositeDesignerTheme

    Public Sub New(ByVal theme As WorkflowTheme)
        MyBase.New(theme)
        Me.ShowDropShadow = False
        Me.ConnectorStartCap = LineAnchor.None
        Me.ConnectorEndCap = LineAnchor.ArrowAnchor
        Me.ForeColor = Color.FromArgb(255, 82, 138, 247)
        Me.BorderColor = Color.FromArgb(255, 224, 224, 224)
        Me.BorderStyle = DashStyle.Dash
        ' Alpha 0 on both gradient ends makes the background fully transparent, so only the dashed
        ' light border outlines the loop body.
        Me.BackColorStart = Color.FromArgb(0, 0, 0, 0)
        Me.BackColorEnd = Color.FromArgb(0, 0, 0, 0)
    End Sub
End Class

<ActivityDesignerTheme(GetType(ForLoopDesignerTheme))> _
Friend NotInheritable Class ForLoopDesigner
    Inherits SequentialActivityDesigner
    Public Sub New()
    End Sub

    Public Overrides Function CanInsertActivities(ByVal insertLocation As HitTestInfo, ByVal activitiesToInsert As ReadOnlyCollection(Of Activity)) As Boolean
        ' When this designer is the one shown in the active view and it already holds a child,
        ' further drops are refused, so the body stays a single activity; at runtime the loop runs
        ' only its first enabled child.
        If (Me Is Me.ActiveView.AssociatedDesigner) AndAlso (Me.ContainedDesigners.Count > 0) Then
            Return False
        Else
            Return MyBase.CanInsertActivities(insertLocation, activitiesToInsert)
        End If
    End Function

    Protected Overrides Function GetConnectors() As Rectangle()
        Dim connectors As Rectangle() = MyBase.GetConnectors()
        Dim theme As CompositeDesignerTheme = TryCast(Me.DesignerTheme, CompositeDesignerTheme)
        If (Expanded) AndAlso connectors.GetLength(0) > 0 Then
            If theme IsNot Nothing Then
                ' Trims the last connector by a third of the connector height: with a height of
                ' 30, the final 10 pixels are left free. OnPaint's return path starts exactly that
                ' far above the bottom edge.
                connectors(connectors.GetLength(0) - 1).Height = (connectors((connectors.GetLength(0) - 1)).Height - (theme.ConnectorSize.Height \ 3))
            Else
                connectors((connectors.GetLength(0) - 1)).Height = connectors((connectors.GetLength(0) - 1)).Height
            End If
        End If
        Return connectors
    End Function

    Protected Overrides Sub Initialize(ByVal activity As Activity)
        MyBase.Initialize(activity)
        HelpText = My.Resources.Resources.ForLoop_Activity_HelpText
    End Sub

    Protected Overrides Function OnLayoutSize(ByVal e As ActivityDesignerLayoutEventArgs) As Size
        Dim layoutSize As Size = MyBase.OnLayoutSize(e)
        Dim theme As CompositeDesignerTheme = TryCast(e.DesignerTheme, CompositeDesignerTheme)
        If theme IsNot Nothing AndAlso Expanded Then
            ' Two connector widths leave room for the return line drawn a third of a connector in
            ' from the right edge, and one extra connector height makes room at the bottom for the
            ' turn.
            layoutSize.Width = layoutSize.Width + (2 * theme.ConnectorSize.Width)
            layoutSize.Height = layoutSize.Height + theme.ConnectorSize.Height
        End If
        Return layoutSize
    End Function

    Protected Overrides Sub OnPaint(ByVal e As ActivityDesignerPaintEventArgs)
        MyBase.OnPaint(e)
        If Expanded Then
            Dim theme As CompositeDesignerTheme = TryCast(e.DesignerTheme, CompositeDesignerTheme)
            If theme IsNot Nothing Then
                Dim designerBounds As Rectangle = Me.Bounds
                Dim labelRect As Rectangle = Me.TextRectangle
                Dim imageRect As Rectangle = Me.ImageRectangle
                Dim anchorPoint As Point = Point.Empty
                ' The arrow points at the vertical middle just right of the icon, or else of the
                ' caption, or else at a spot near the top center, each offset by half the ambient
                ' margin.
                If Not imageRect.IsEmpty Then
                    anchorPoint = New Point(imageRect.Right + (e.AmbientTheme.Margin.Width \ 2), imageRect.Top + (imageRect.Height \ 2))
                ElseIf Not labelRect.IsEmpty Then
                    anchorPoint = New Point(labelRect.Right + (e.AmbientTheme.Margin.Width \ 2), labelRect.Top + (labelRect.Height \ 2))
                Else
                    anchorPoint = New Point(designerBounds.Left + (designerBounds.Width \ 2) + (e.AmbientTheme.Margin.Width \ 2), designerBounds.Top + (e.AmbientTheme.Margin.Height \ 2))
                End If
                ' Four points form the return path: from the bottom center, across to the right,
                ' up to the anchor's height, then left to the anchor, where the arrowhead is
                ' drawn.
                Dim line As Point() = New Point(3) {}
                line(0).X = designerBounds.Left + designerBounds.Width \ 2
                line(0).Y = (designerBounds.Bottom - (theme.ConnectorSize.Height \ 3))
                line(1).X = designerBounds.Right - theme.ConnectorSize.Width \ 3
                line(1).Y = designerBounds.Bottom - theme.ConnectorSize.Height \ 3
                line(2).X = designerBounds.Right - theme.ConnectorSize.Width \ 3
                line(2).Y = anchorPoint.Y
                line(3).X = anchorPoint.X
                line(3).Y = anchorPoint.Y
                DrawConnectors(e.Graphics, theme.ForegroundPen, line, LineAnchor.None, LineAnchor.ArrowAnchor)
                ' Joins the path's start to the true bottom center, bridging the piece cut from
                ' the last connector in GetConnectors.
                Dim backLine As Point() = {line(0), New Point(designerBounds.Left + designerBounds.Width \ 2, designerBounds.Bottom)}
                DrawConnectors(e.Graphics, theme.ForegroundPen, backLine, LineAnchor.None, LineAnchor.None)
            End If
        End If
    End Sub
End Class
