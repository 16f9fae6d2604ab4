' Stand-in for WF3's System.Workflow.ComponentModel.Design.CompositeActivityDesigner,
' StructuredCompositeActivityDesigner and SequentialActivityDesigner: designers of activities that
' hold others. A composite shows its name as a title (with a +/- button to collapse it, except the
' root) above the designers of its children (ContainedDesigners: the host's designers of its
' Activities), and inserts and removes activities through the designer host, so that the loader
' sees each change. A sequential one stacks its children top-down, joined by connectors
' (GetConnectors: one before the first child, one between each two, one from the last to its
' bottom edge); dropping on a connector inserts there, and an empty one shows HelpText.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing

Namespace System.Workflow.ComponentModel.Design

    <ActivityDesignerTheme(GetType(CompositeDesignerTheme))>
    Public MustInherit Class CompositeActivityDesigner
        Inherits ActivityDesigner

        Private Const ButtonSize As Integer = 9
        Private m_Expanded As Boolean = True
        Friend m_HeaderHeight As Integer

        Public Overridable Property Expanded() As Boolean
            Get
                Return m_Expanded
            End Get
            Set(ByVal value As Boolean)
                m_Expanded = value
                Dim v As WorkflowView = View
                If v IsNot Nothing Then v.Relayout()
            End Set
        End Property

        Public ReadOnly Property ContainedDesigners() As ReadOnlyCollection(Of ActivityDesigner)
            Get
                Dim l As New List(Of ActivityDesigner)
                Dim host As IDesignerHost = DirectCast(GetService(GetType(IDesignerHost)), IDesignerHost)
                If host IsNot Nothing Then
                    For Each a As Activity In DirectCast(Activity, CompositeActivity).Activities
                        Dim d As ActivityDesigner = TryCast(host.GetDesigner(a), ActivityDesigner)
                        If d IsNot Nothing Then l.Add(d)
                    Next
                End If
                Return l.AsReadOnly
            End Get
        End Property

        Public Overridable Function CanInsertActivities(ByVal insertLocation As HitTestInfo, ByVal activitiesToInsert As ReadOnlyCollection(Of Activity)) As Boolean
            Return True
        End Function

        ''' <summary>Puts the activities in at insertLocation.MapToIndex() and into the designer host, with unique names.</summary>
        Public Overridable Sub InsertActivities(ByVal insertLocation As HitTestInfo, ByVal activitiesToInsert As ReadOnlyCollection(Of Activity))
            Dim host As IDesignerHost = DirectCast(GetService(GetType(IDesignerHost)), IDesignerHost)
            Dim changes As IComponentChangeService = DirectCast(GetService(GetType(IComponentChangeService)), IComponentChangeService)
            Dim composite As CompositeActivity = DirectCast(Activity, CompositeActivity)
            Dim index As Integer = Math.Min(insertLocation.MapToIndex(), composite.Activities.Count)
            If changes IsNot Nothing Then changes.OnComponentChanging(composite, Nothing)
            For Each a As Activity In activitiesToInsert
                composite.Activities.Insert(index, a)
                index += 1
                AddToHost(host, a)
            Next
            If changes IsNot Nothing Then changes.OnComponentChanged(composite, Nothing, Nothing, Nothing)
        End Sub

        ''' <summary>Takes the activities out and destroys them, and all they hold, in the designer host.</summary>
        Public Overridable Sub RemoveActivities(ByVal activitiesToRemove As ReadOnlyCollection(Of Activity))
            Dim host As IDesignerHost = DirectCast(GetService(GetType(IDesignerHost)), IDesignerHost)
            Dim changes As IComponentChangeService = DirectCast(GetService(GetType(IComponentChangeService)), IComponentChangeService)
            Dim composite As CompositeActivity = DirectCast(Activity, CompositeActivity)
            If changes IsNot Nothing Then changes.OnComponentChanging(composite, Nothing)
            For Each a As Activity In activitiesToRemove
                composite.Activities.Remove(a)
                DestroyInHost(host, a)
            Next
            If changes IsNot Nothing Then changes.OnComponentChanged(composite, Nothing, Nothing, Nothing)
        End Sub

        ''' <summary>Sites the activity and what it holds in the host, named uniquely in the workflow.</summary>
        Friend Shared Sub AddToHost(ByVal host As IDesignerHost, ByVal a As Activity)
            a.Name = UniqueName(host, a)
            If a.Site Is Nothing Then
                host.Container.Add(a, a.Name)
            ElseIf a.Site.Name <> a.Name Then
                ' Made by the host (ToolboxItem.CreateComponents) under a name of its own.
                a.Site.Name = a.Name
            End If
            Dim c As CompositeActivity = TryCast(a, CompositeActivity)
            If c IsNot Nothing Then
                For Each child As Activity In c.Activities
                    AddToHost(host, child)
                Next
            End If
        End Sub

        Private Shared Sub DestroyInHost(ByVal host As IDesignerHost, ByVal a As Activity)
            Dim c As CompositeActivity = TryCast(a, CompositeActivity)
            If c IsNot Nothing Then
                For Each child As Activity In c.Activities
                    DestroyInHost(host, child)
                Next
            End If
            If a.Site IsNot Nothing Then host.DestroyComponent(a)
        End Sub

        ''' <summary>The activity's own name if no other activity or component has it, else its stem (or type name) with the first free number.</summary>
        Private Shared Function UniqueName(ByVal host As IDesignerHost, ByVal a As Activity) As String
            If Not String.IsNullOrEmpty(a.Name) AndAlso Not NameTaken(host, a, a.Name) Then Return a.Name
            Dim stem As String = a.Name
            If String.IsNullOrEmpty(stem) Then stem = Char.ToLowerInvariant(a.GetType().Name(0)) & a.GetType().Name.Substring(1)
            stem = stem.TrimEnd("0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c)
            Dim n As Integer = 1
            Do While NameTaken(host, a, stem & n)
                n += 1
            Loop
            Return stem & n
        End Function

        Private Shared Function NameTaken(ByVal host As IDesignerHost, ByVal a As Activity, ByVal name As String) As Boolean
            Dim other As Activity = a.RootActivity.GetActivityByName(name)
            If other IsNot Nothing AndAlso other IsNot a Then Return True
            Dim c As IComponent = host.Container.Components(name)
            Return c IsNot Nothing AndAlso c IsNot a
        End Function

        ''' <summary>The +/- button in the title; none on the root.</summary>
        Friend ReadOnly Property ExpandButtonRectangle() As Rectangle
            Get
                If ParentDesigner Is Nothing Then Return Rectangle.Empty
                Return New Rectangle(Location.X + WorkflowTheme.CurrentTheme.AmbientTheme.Margin.Width, Location.Y + (m_HeaderHeight - ButtonSize) \ 2, ButtonSize, ButtonSize)
            End Get
        End Property

        Friend Overrides ReadOnly Property HeaderBounds() As Rectangle
            Get
                Return New Rectangle(Location.X, Location.Y, Size.Width, m_HeaderHeight)
            End Get
        End Property

        ''' <summary>The title's size; a derived designer adds what it shows when expanded.</summary>
        Protected Overrides Function OnLayoutSize(ByVal e As ActivityDesignerLayoutEventArgs) As Size
            Dim header As Size = MeasureHeader(e)
            If Activity.Parent IsNot Nothing Then header.Width += 2 * (ButtonSize + e.AmbientTheme.Margin.Width)
            m_HeaderHeight = header.Height
            Return New Size(Math.Max(e.DesignerTheme.Size.Width, header.Width), header.Height)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As ActivityDesignerPaintEventArgs)
            MyBase.OnPaint(e)
            Dim b As Rectangle = ExpandButtonRectangle
            If b.IsEmpty Then Return
            Dim pen As Pen = e.DesignerTheme.ForegroundPen
            e.Graphics.DrawRectangle(pen, b)
            e.Graphics.DrawLine(pen, b.Left + 2, b.Top + ButtonSize \ 2, b.Right - 2, b.Top + ButtonSize \ 2)
            If Not Expanded Then e.Graphics.DrawLine(pen, b.Left + ButtonSize \ 2, b.Top + 2, b.Left + ButtonSize \ 2, b.Bottom - 2)
        End Sub

        Public Overrides Function HitTest(ByVal point As Point) As HitTestInfo
            If Not Bounds.Contains(point) Then Return HitTestInfo.Nowhere
            If Expanded Then
                For Each d As ActivityDesigner In ContainedDesigners
                    Dim hit As HitTestInfo = d.HitTest(point)
                    If hit.HitLocation <> HitTestLocations.None Then Return hit
                Next
                Dim connector As HitTestInfo = ConnectorAt(point)
                If connector IsNot Nothing Then Return connector
            End If
            Return New HitTestInfo(Me, HitTestLocations.Designer)
        End Function

        ''' <summary>The insert position at point, if the designer offers one there.</summary>
        Friend Overridable Function ConnectorAt(ByVal point As Point) As HitTestInfo
            Return Nothing
        End Function

        ''' <summary>Where the view marks a drop at insert position index.</summary>
        Friend Overridable Function DropBounds(ByVal index As Integer) As Rectangle
            Return Rectangle.Empty
        End Function

        Friend Overrides Sub PerformLayoutSize(ByVal g As Graphics)
            If Expanded Then
                For Each d As ActivityDesigner In ContainedDesigners
                    d.PerformLayoutSize(g)
                Next
            End If
            MyBase.PerformLayoutSize(g)
        End Sub

        Friend Overrides Sub PerformLayoutPosition(ByVal g As Graphics)
            MyBase.PerformLayoutPosition(g)
            If Expanded Then
                For Each d As ActivityDesigner In ContainedDesigners
                    d.PerformLayoutPosition(g)
                Next
            End If
        End Sub

        Friend Overrides Sub PerformPaint(ByVal g As Graphics)
            MyBase.PerformPaint(g)
            If Expanded Then
                For Each d As ActivityDesigner In ContainedDesigners
                    d.PerformPaint(g)
                Next
            End If
        End Sub
    End Class

    Public MustInherit Class StructuredCompositeActivityDesigner
        Inherits CompositeActivityDesigner

        Private m_ActiveView As DesignerView

        ''' <summary>The view shown: the designer's own (it has no other).</summary>
        Public ReadOnly Property ActiveView() As DesignerView
            Get
                If m_ActiveView Is Nothing Then m_ActiveView = New DesignerView(Me)
                Return m_ActiveView
            End Get
        End Property
    End Class

    Public Class SequentialActivityDesigner
        Inherits StructuredCompositeActivityDesigner

        Private m_HelpText As String = "Drop activities here"
        Private m_HelpSize As Size

        ''' <summary>Shown while the sequence is empty.</summary>
        Protected Overridable Property HelpText() As String
            Get
                Return m_HelpText
            End Get
            Set(ByVal value As String)
                m_HelpText = value
            End Set
        End Property

        Protected Overrides Function OnLayoutSize(ByVal e As ActivityDesignerLayoutEventArgs) As Size
            Dim title As Size = MyBase.OnLayoutSize(e)
            If Not Expanded Then Return title
            Dim connector As Size = DirectCast(e.DesignerTheme, CompositeDesignerTheme).ConnectorSize
            Dim margin As Size = e.AmbientTheme.Margin
            Dim width As Integer = title.Width
            Dim height As Integer = title.Height
            Dim children As ReadOnlyCollection(Of ActivityDesigner) = ContainedDesigners
            If children.Count = 0 Then
                m_HelpSize = Drawing.Size.Ceiling(e.Graphics.MeasureString(If(HelpText, ""), e.AmbientTheme.Font))
                width = Math.Max(width, m_HelpSize.Width + 2 * margin.Width)
                height += m_HelpSize.Height + 2 * connector.Height
            Else
                For Each d As ActivityDesigner In children
                    width = Math.Max(width, d.Size.Width + 2 * margin.Width)
                    height += d.Size.Height
                Next
                height += (children.Count + 1) * connector.Height
            End If
            Return New Size(width, height)
        End Function

        Protected Overrides Sub OnLayoutPosition(ByVal e As ActivityDesignerLayoutEventArgs)
            Dim connector As Size = DirectCast(e.DesignerTheme, CompositeDesignerTheme).ConnectorSize
            Dim y As Integer = Location.Y + m_HeaderHeight + connector.Height
            For Each d As ActivityDesigner In ContainedDesigners
                d.Location = New Point(Location.X + (Size.Width - d.Size.Width) \ 2, y)
                y += d.Size.Height + connector.Height
            Next
        End Sub

        ''' <summary>The connectors, top-down: from the title to the first child, between children, from the last child to the bottom edge.</summary>
        Protected Overridable Function GetConnectors() As Rectangle()
            If Not Expanded Then Return New Rectangle() {}
            Dim connector As Size = DirectCast(DesignerTheme, CompositeDesignerTheme).ConnectorSize
            Dim tops As New List(Of Integer) From {Location.Y + m_HeaderHeight}
            Dim bottoms As New List(Of Integer)
            For Each d As ActivityDesigner In ContainedDesigners
                bottoms.Add(d.Location.Y)
                tops.Add(d.Bounds.Bottom)
            Next
            bottoms.Add(Bounds.Bottom)
            Dim x As Integer = Location.X + (Size.Width - connector.Width) \ 2
            Dim connectors(tops.Count - 1) As Rectangle
            For i As Integer = 0 To tops.Count - 1
                connectors(i) = New Rectangle(x, tops(i), connector.Width, bottoms(i) - tops(i))
            Next
            Return connectors
        End Function

        Protected Overrides Sub OnPaint(ByVal e As ActivityDesignerPaintEventArgs)
            MyBase.OnPaint(e)
            If Not Expanded Then Return
            Dim theme As CompositeDesignerTheme = DirectCast(e.DesignerTheme, CompositeDesignerTheme)
            Dim connectors() As Rectangle = GetConnectors()
            If ContainedDesigners.Count = 0 Then
                Dim r As Rectangle = connectors(0)
                Using b As New SolidBrush(theme.ForeColor)
                    e.Graphics.DrawString(HelpText, e.AmbientTheme.Font, b, r.Left + (r.Width - m_HelpSize.Width) \ 2, r.Top + (r.Height - m_HelpSize.Height) \ 2)
                End Using
                Return
            End If
            For Each r As Rectangle In connectors
                Dim x As Integer = r.Left + r.Width \ 2
                DrawConnectors(e.Graphics, theme.ForegroundPen, New Point() {New Point(x, r.Top), New Point(x, r.Bottom)}, theme.ConnectorStartCap, theme.ConnectorEndCap)
            Next
        End Sub

        ''' <summary>A connector takes drops across the whole width of the sequence.</summary>
        Friend Overrides Function ConnectorAt(ByVal point As Point) As HitTestInfo
            Dim connectors() As Rectangle = GetConnectors()
            For i As Integer = 0 To connectors.Length - 1
                If New Rectangle(Location.X, connectors(i).Top, Size.Width, connectors(i).Height).Contains(point) Then Return New HitTestInfo(i, Me)
            Next
            Return Nothing
        End Function

        Friend Overrides Function DropBounds(ByVal index As Integer) As Rectangle
            Dim connectors() As Rectangle = GetConnectors()
            If index >= connectors.Length Then Return Rectangle.Empty
            Dim r As Rectangle = connectors(index)
            Return New Rectangle(r.Left, r.Top + r.Height \ 2 - 5, r.Width, 10)
        End Function
    End Class

End Namespace
