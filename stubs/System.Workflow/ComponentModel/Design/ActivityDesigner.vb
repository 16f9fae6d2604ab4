' Stand-in for WF3's System.Workflow.ComponentModel.Design.ActivityDesigner (with
' ActivityDesignerLayoutEventArgs, ActivityDesignerPaintEventArgs, HitTestInfo, HitTestLocations and
' DesignerView): the designer of one activity in a designer host. The WorkflowView lays designers
' out (OnLayoutSize, then OnLayoutPosition from the root down), paints them (OnPaint: a box with
' the activity's image and name) and hit-tests them. As the host's root designer (IRootDesigner)
' its view is a WorkflowView, and it takes a tool picked in the toolbox (IToolboxUser). Through
' IDesignerFilter the property grid gets the activity's dependency properties in a form that also
' takes a bind or a condition typed as text (PropertyDescriptors.vb).
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Drawing.Design

Namespace System.Workflow.ComponentModel.Design

    <ActivityDesignerTheme(GetType(ActivityDesignerTheme))>
    Public Class ActivityDesigner
        Implements IDesigner, IDesignerFilter, IRootDesigner, IToolboxUser

        Private m_Activity As Activity
        Private m_Location As Point
        Private m_Size As Size
        Private m_TextSize As Size
        Private m_Image As Image
        Private m_View As WorkflowView
        Private Shared ReadOnly ImageSize As New Size(16, 16)

        Public Sub New()
        End Sub

        Public ReadOnly Property Activity() As Activity
            Get
                Return m_Activity
            End Get
        End Property

        ''' <summary>The designer of the activity's parent; Nothing for the root.</summary>
        Public ReadOnly Property ParentDesigner() As CompositeActivityDesigner
            Get
                Dim host As IDesignerHost = DirectCast(GetService(GetType(IDesignerHost)), IDesignerHost)
                If host Is Nothing OrElse m_Activity.Parent Is Nothing Then Return Nothing
                Return TryCast(host.GetDesigner(m_Activity.Parent), CompositeActivityDesigner)
            End Get
        End Property

        Public Property Location() As Point
            Get
                Return m_Location
            End Get
            Set(ByVal value As Point)
                m_Location = value
            End Set
        End Property

        Public Property Size() As Size
            Get
                Return m_Size
            End Get
            Set(ByVal value As Size)
                m_Size = value
            End Set
        End Property

        Public ReadOnly Property Bounds() As Rectangle
            Get
                Return New Rectangle(m_Location, m_Size)
            End Get
        End Property

        ''' <summary>The name shown in the box.</summary>
        Public Overridable ReadOnly Property Text() As String
            Get
                Return m_Activity.Name
            End Get
        End Property

        ''' <summary>Where the activity's image is drawn (from its ToolboxBitmap); empty when it has none.</summary>
        Public Overridable ReadOnly Property ImageRectangle() As Rectangle
            Get
                If m_Image Is Nothing Then Return Rectangle.Empty
                Dim c As Rectangle = ContentRectangle()
                Return New Rectangle(c.Left, c.Top + (c.Height - ImageSize.Height) \ 2, ImageSize.Width, ImageSize.Height)
            End Get
        End Property

        Public Overridable ReadOnly Property TextRectangle() As Rectangle
            Get
                Dim c As Rectangle = ContentRectangle()
                Dim left As Integer = c.Left + If(m_Image Is Nothing, 0, ImageSize.Width + WorkflowTheme.CurrentTheme.AmbientTheme.Margin.Width \ 2)
                Return New Rectangle(left, c.Top + (c.Height - m_TextSize.Height) \ 2, m_TextSize.Width, m_TextSize.Height)
            End Get
        End Property

        Public ReadOnly Property DesignerTheme() As ActivityDesignerTheme
            Get
                Return WorkflowTheme.CurrentTheme.GetDesignerTheme(Me)
            End Get
        End Property

        ''' <summary>The part of the box that holds image and name: all of it here, the title of a composite.</summary>
        Friend Overridable ReadOnly Property HeaderBounds() As Rectangle
            Get
                Return Bounds
            End Get
        End Property

        ''' <summary>Image and name side by side, centred in the header.</summary>
        Private Function ContentRectangle() As Rectangle
            Dim h As Rectangle = HeaderBounds
            Dim w As Integer = m_TextSize.Width + If(m_Image Is Nothing, 0, ImageSize.Width + WorkflowTheme.CurrentTheme.AmbientTheme.Margin.Width \ 2)
            Dim ht As Integer = Math.Max(m_TextSize.Height, If(m_Image Is Nothing, 0, ImageSize.Height))
            Return New Rectangle(h.Left + (h.Width - w) \ 2, h.Top + (h.Height - ht) \ 2, w, ht)
        End Function

        ''' <summary>The size of image and name with the margins around them.</summary>
        Friend Function MeasureHeader(ByVal e As ActivityDesignerLayoutEventArgs) As Size
            m_TextSize = Drawing.Size.Ceiling(e.Graphics.MeasureString(If(Text, ""), e.AmbientTheme.Font))
            Dim w As Integer = m_TextSize.Width + If(m_Image Is Nothing, 0, ImageSize.Width + e.AmbientTheme.Margin.Width \ 2)
            Dim h As Integer = Math.Max(m_TextSize.Height, If(m_Image Is Nothing, 0, ImageSize.Height))
            Return New Size(w + 2 * e.AmbientTheme.Margin.Width, h + 2 * e.AmbientTheme.Margin.Height)
        End Function

        ''' <summary>A service of the designer host the activity is sited in.</summary>
        Protected Function GetService(ByVal serviceType As Type) As Object
            If m_Activity Is Nothing OrElse m_Activity.Site Is Nothing Then Return Nothing
            Return m_Activity.Site.GetService(serviceType)
        End Function

        ''' <summary>The view showing this designer (the root designer's).</summary>
        Friend ReadOnly Property View() As WorkflowView
            Get
                Dim host As IDesignerHost = DirectCast(GetService(GetType(IDesignerHost)), IDesignerHost)
                If host Is Nothing OrElse host.RootComponent Is Nothing Then Return Nothing
                Dim root As ActivityDesigner = TryCast(host.GetDesigner(host.RootComponent), ActivityDesigner)
                Return If(root Is Nothing, Nothing, root.m_View)
            End Get
        End Property

        ''' <summary>Laid out and shown: no collapsed composite above it.</summary>
        Friend ReadOnly Property IsVisible() As Boolean
            Get
                Dim p As CompositeActivityDesigner = ParentDesigner
                Do While p IsNot Nothing
                    If Not p.Expanded Then Return False
                    p = p.ParentDesigner
                Loop
                Return True
            End Get
        End Property

        Protected Overridable Sub Initialize(ByVal activity As Activity)
            m_Activity = activity
            Dim bitmap As ToolboxBitmapAttribute = DirectCast(Attribute.GetCustomAttribute(activity.GetType(), GetType(ToolboxBitmapAttribute), True), ToolboxBitmapAttribute)
            If bitmap IsNot Nothing Then m_Image = bitmap.GetImage(activity.GetType())
        End Sub

        Protected Overridable Function OnLayoutSize(ByVal e As ActivityDesignerLayoutEventArgs) As Size
            Dim header As Size = MeasureHeader(e)
            Return New Size(Math.Max(e.DesignerTheme.Size.Width, header.Width), Math.Max(e.DesignerTheme.Size.Height, header.Height))
        End Function

        ''' <summary>Places what the designer holds, once its own Location is set.</summary>
        Protected Overridable Sub OnLayoutPosition(ByVal e As ActivityDesignerLayoutEventArgs)
        End Sub

        Protected Overridable Sub OnPaint(ByVal e As ActivityDesignerPaintEventArgs)
            Dim r As Rectangle = Bounds
            Dim composite As CompositeDesignerTheme = TryCast(e.DesignerTheme, CompositeDesignerTheme)
            If composite IsNot Nothing AndAlso composite.ShowDropShadow Then
                Using shadow As New SolidBrush(Color.FromArgb(60, 0, 0, 0))
                    e.Graphics.FillRectangle(shadow, New Rectangle(r.Left + 3, r.Top + 3, r.Width, r.Height))
                End Using
            End If
            Using b As Brush = e.DesignerTheme.CreateBackgroundBrush(r)
                e.Graphics.FillRectangle(b, r)
            End Using
            e.Graphics.DrawRectangle(e.DesignerTheme.BorderPen, r)
            If m_Image IsNot Nothing Then e.Graphics.DrawImage(m_Image, ImageRectangle)
            Using b As New SolidBrush(e.DesignerTheme.ForeColor)
                e.Graphics.DrawString(Text, e.AmbientTheme.Font, b, TextRectangle.Location)
            End Using
        End Sub

        Public Overridable Function HitTest(ByVal point As Point) As HitTestInfo
            If Bounds.Contains(point) Then Return New HitTestInfo(Me, HitTestLocations.Designer)
            Return HitTestInfo.Nowhere
        End Function

        ''' <summary>Lines through points, with an arrow head at either end as the caps say.</summary>
        Protected Sub DrawConnectors(ByVal graphics As Graphics, ByVal pen As Pen, ByVal points() As Point, ByVal startCap As LineAnchor, ByVal endCap As LineAnchor)
            If points.Length < 2 Then Return
            graphics.DrawLines(pen, points)
            If startCap = LineAnchor.ArrowAnchor Then DrawArrow(graphics, pen, points(0), points(1))
            If endCap = LineAnchor.ArrowAnchor Then DrawArrow(graphics, pen, points(points.Length - 1), points(points.Length - 2))
        End Sub

        Private Shared Sub DrawArrow(ByVal graphics As Graphics, ByVal pen As Pen, ByVal tip As Point, ByVal from As Point)
            Dim dx As Double = tip.X - from.X, dy As Double = tip.Y - from.Y
            Dim length As Double = Math.Sqrt(dx * dx + dy * dy)
            If length = 0 Then Return
            dx /= length
            dy /= length
            Const L As Double = 7, W As Double = 4
            Dim head() As PointF = {New PointF(tip.X, tip.Y),
                                    New PointF(CSng(tip.X - dx * L - dy * W), CSng(tip.Y - dy * L + dx * W)),
                                    New PointF(CSng(tip.X - dx * L + dy * W), CSng(tip.Y - dy * L - dx * W))}
            Using b As New SolidBrush(pen.Color)
                graphics.FillPolygon(b, head)
            End Using
        End Sub

#Region "Layout and paint passes of the view"

        Friend Overridable Sub PerformLayoutSize(ByVal g As Graphics)
            m_Size = OnLayoutSize(New ActivityDesignerLayoutEventArgs(g, DesignerTheme))
        End Sub

        Friend Overridable Sub PerformLayoutPosition(ByVal g As Graphics)
            OnLayoutPosition(New ActivityDesignerLayoutEventArgs(g, DesignerTheme))
        End Sub

        Friend Overridable Sub PerformPaint(ByVal g As Graphics)
            OnPaint(New ActivityDesignerPaintEventArgs(g, DesignerTheme))
        End Sub

#End Region

#Region "IDesigner, IRootDesigner, IToolboxUser, IDesignerFilter"

        Private Sub InitializeDesigner(ByVal component As IComponent) Implements IDesigner.Initialize
            Initialize(DirectCast(component, Activity))
        End Sub

        Private ReadOnly Property Component() As IComponent Implements IDesigner.Component
            Get
                Return m_Activity
            End Get
        End Property

        Private ReadOnly Property Verbs() As DesignerVerbCollection Implements IDesigner.Verbs
            Get
                Return New DesignerVerbCollection
            End Get
        End Property

        ''' <summary>A double click on an activity has nothing more to open here.</summary>
        Private Sub DoDefaultAction() Implements IDesigner.DoDefaultAction
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_View IsNot Nothing Then
                m_View.Dispose()
                m_View = Nothing
            End If
        End Sub

        Private ReadOnly Property SupportedTechnologies() As ViewTechnology() Implements IRootDesigner.SupportedTechnologies
            Get
                Return New ViewTechnology() {ViewTechnology.Default}
            End Get
        End Property

        Private Function GetView(ByVal technology As ViewTechnology) As Object Implements IRootDesigner.GetView
            If m_View Is Nothing Then m_View = New WorkflowView(DirectCast(GetService(GetType(IDesignerHost)), IServiceProvider))
            Return m_View
        End Function

        Private Function GetToolSupported(ByVal tool As ToolboxItem) As Boolean Implements IToolboxUser.GetToolSupported
            Return True
        End Function

        ''' <summary>A tool picked (e.g. double-clicked) in the toolbox goes in after the selected activity.</summary>
        Private Sub ToolPicked(ByVal tool As ToolboxItem) Implements IToolboxUser.ToolPicked
            If m_View IsNot Nothing Then m_View.InsertTool(tool, m_View.InsertLocationAtSelection())
        End Sub

        Private Sub PreFilterProperties(ByVal properties As IDictionary) Implements IDesignerFilter.PreFilterProperties
            ActivityPropertyDescriptor.Wrap(m_Activity, properties)
        End Sub

        Private Sub PreFilterAttributes(ByVal attributes As IDictionary) Implements IDesignerFilter.PreFilterAttributes
        End Sub

        Private Sub PreFilterEvents(ByVal events As IDictionary) Implements IDesignerFilter.PreFilterEvents
        End Sub

        Private Sub PostFilterAttributes(ByVal attributes As IDictionary) Implements IDesignerFilter.PostFilterAttributes
        End Sub

        Private Sub PostFilterEvents(ByVal events As IDictionary) Implements IDesignerFilter.PostFilterEvents
        End Sub

        Private Sub PostFilterProperties(ByVal properties As IDictionary) Implements IDesignerFilter.PostFilterProperties
        End Sub

#End Region
    End Class

    Public Class ActivityDesignerLayoutEventArgs
        Inherits EventArgs

        Private ReadOnly m_Graphics As Graphics
        Private ReadOnly m_DesignerTheme As ActivityDesignerTheme

        Friend Sub New(ByVal graphics As Graphics, ByVal designerTheme As ActivityDesignerTheme)
            m_Graphics = graphics
            m_DesignerTheme = designerTheme
        End Sub

        Public ReadOnly Property Graphics() As Graphics
            Get
                Return m_Graphics
            End Get
        End Property

        Public ReadOnly Property DesignerTheme() As ActivityDesignerTheme
            Get
                Return m_DesignerTheme
            End Get
        End Property

        Public ReadOnly Property AmbientTheme() As AmbientTheme
            Get
                Return WorkflowTheme.CurrentTheme.AmbientTheme
            End Get
        End Property
    End Class

    Public Class ActivityDesignerPaintEventArgs
        Inherits ActivityDesignerLayoutEventArgs

        Friend Sub New(ByVal graphics As Graphics, ByVal designerTheme As ActivityDesignerTheme)
            MyBase.New(graphics, designerTheme)
        End Sub
    End Class

    Public Enum HitTestLocations
        None
        Designer
        Connector
    End Enum

    ''' <summary>What a point of the view falls on: a designer, or a connector of a composite (where activities go in).</summary>
    Public Class HitTestInfo
        Private Shared ReadOnly s_Nowhere As New HitTestInfo(Nothing, HitTestLocations.None)

        Private ReadOnly m_Designer As ActivityDesigner
        Private ReadOnly m_Location As HitTestLocations
        Private ReadOnly m_Index As Integer

        Public Sub New(ByVal designer As ActivityDesigner, ByVal location As HitTestLocations)
            m_Designer = designer
            m_Location = location
        End Sub

        ''' <summary>The connector (or insert position) index of a composite.</summary>
        Friend Sub New(ByVal index As Integer, ByVal designer As CompositeActivityDesigner)
            m_Designer = designer
            m_Location = HitTestLocations.Connector
            m_Index = index
        End Sub

        Public Shared ReadOnly Property Nowhere() As HitTestInfo
            Get
                Return s_Nowhere
            End Get
        End Property

        Public ReadOnly Property AssociatedDesigner() As ActivityDesigner
            Get
                Return m_Designer
            End Get
        End Property

        Public ReadOnly Property HitLocation() As HitTestLocations
            Get
                Return m_Location
            End Get
        End Property

        ''' <summary>Where in the composite's Activities an activity inserted here goes: at the connector, else at the end.</summary>
        Public Overridable Function MapToIndex() As Integer
            If m_Location = HitTestLocations.Connector Then Return m_Index
            Dim c As CompositeActivity = If(m_Designer Is Nothing, Nothing, TryCast(m_Designer.Activity, CompositeActivity))
            Return If(c Is Nothing, 0, c.Activities.Count)
        End Function
    End Class

    ''' <summary>A view of a structured composite designer; here each has one, itself.</summary>
    Public Class DesignerView
        Private ReadOnly m_AssociatedDesigner As ActivityDesigner

        Friend Sub New(ByVal associatedDesigner As ActivityDesigner)
            m_AssociatedDesigner = associatedDesigner
        End Sub

        Public ReadOnly Property AssociatedDesigner() As ActivityDesigner
            Get
                Return m_AssociatedDesigner
            End Get
        End Property
    End Class

End Namespace
