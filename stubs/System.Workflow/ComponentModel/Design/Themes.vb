' Stand-in for WF3's System.Workflow.ComponentModel.Design.WorkflowTheme, AmbientTheme,
' ActivityDesignerTheme, CompositeDesignerTheme and LineAnchor: the fonts, colours, pens and sizes
' the activity designers draw with. WorkflowTheme.CurrentTheme makes one theme object per designer
' class, of the type its ActivityDesignerThemeAttribute names (a constructor taking the
' WorkflowTheme), and keeps it.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace System.Workflow.ComponentModel.Design

    ''' <summary>What a connector line ends in.</summary>
    Public Enum LineAnchor
        None
        ArrowAnchor
    End Enum

    Public Class WorkflowTheme
        Private Shared s_Current As WorkflowTheme

        Private ReadOnly m_AmbientTheme As AmbientTheme
        Private ReadOnly m_DesignerThemes As New Dictionary(Of Type, ActivityDesignerTheme)
        Private m_ReadOnly As Boolean

        Public Sub New()
            m_AmbientTheme = New AmbientTheme(Me)
        End Sub

        ''' <summary>The theme the designers draw with; it starts read-only.</summary>
        Public Shared ReadOnly Property CurrentTheme() As WorkflowTheme
            Get
                If s_Current Is Nothing Then s_Current = New WorkflowTheme With {.ReadOnly = True}
                Return s_Current
            End Get
        End Property

        ''' <summary>While set, the ambient theme's settings can't be changed.</summary>
        Public Property [ReadOnly]() As Boolean
            Get
                Return m_ReadOnly
            End Get
            Set(ByVal value As Boolean)
                m_ReadOnly = value
            End Set
        End Property

        Public ReadOnly Property AmbientTheme() As AmbientTheme
            Get
                Return m_AmbientTheme
            End Get
        End Property

        Public Function GetDesignerTheme(ByVal designer As ActivityDesigner) As ActivityDesignerTheme
            Dim t As Type = designer.GetType()
            Dim theme As ActivityDesignerTheme = Nothing
            If Not m_DesignerThemes.TryGetValue(t, theme) Then
                Dim a As ActivityDesignerThemeAttribute = DirectCast(Attribute.GetCustomAttribute(t, GetType(ActivityDesignerThemeAttribute), True), ActivityDesignerThemeAttribute)
                theme = DirectCast(Activator.CreateInstance(a.DesignerThemeType, Me), ActivityDesignerTheme)
                m_DesignerThemes(t) = theme
            End If
            Return theme
        End Function
    End Class

    ''' <summary>What all designers share: the font, margins, the selection frame and the drop mark.</summary>
    Public Class AmbientTheme
        Private ReadOnly m_Theme As WorkflowTheme
        Private m_ShowConfigErrors As Boolean = True
        Friend ReadOnly SelectionPen As New Pen(Color.FromArgb(0, 0, 255)) With {.DashStyle = DashStyle.Dot}
        Friend ReadOnly DropIndicatorBrush As Brush = New SolidBrush(Color.FromArgb(110, 0, 170, 0))

        Friend Sub New(ByVal theme As WorkflowTheme)
            m_Theme = theme
        End Sub

        Public ReadOnly Property Font() As Font
            Get
                Return Control.DefaultFont
            End Get
        End Property

        Public ReadOnly Property Margin() As Size
            Get
                Return New Size(8, 6)
            End Get
        End Property

        ''' <summary>Whether designers mark activities with configuration errors (this stand-in finds none at design time).</summary>
        Public Property ShowConfigErrors() As Boolean
            Get
                Return m_ShowConfigErrors
            End Get
            Set(ByVal value As Boolean)
                If m_Theme.ReadOnly Then Throw New InvalidOperationException("The theme is read-only")
                m_ShowConfigErrors = value
            End Set
        End Property
    End Class

    ''' <summary>How one kind of activity designer draws its box.</summary>
    Public Class ActivityDesignerTheme
        Private m_ForeColor As Color = Color.Black
        Private m_BorderColor As Color = Color.FromArgb(127, 157, 185)
        Private m_BorderStyle As DashStyle = DashStyle.Solid
        Private m_BackColorStart As Color = Color.White
        Private m_BackColorEnd As Color = Color.FromArgb(214, 226, 246)
        Private m_ForegroundPen As Pen
        Private m_BorderPen As Pen

        ''' <summary>theme: the WorkflowTheme this designer theme belongs to (all share the current one here).</summary>
        Public Sub New(ByVal theme As WorkflowTheme)
        End Sub

        Public Property ForeColor() As Color
            Get
                Return m_ForeColor
            End Get
            Set(ByVal value As Color)
                m_ForeColor = value
                m_ForegroundPen = Nothing
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return m_BorderColor
            End Get
            Set(ByVal value As Color)
                m_BorderColor = value
                m_BorderPen = Nothing
            End Set
        End Property

        Public Property BorderStyle() As DashStyle
            Get
                Return m_BorderStyle
            End Get
            Set(ByVal value As DashStyle)
                m_BorderStyle = value
                m_BorderPen = Nothing
            End Set
        End Property

        Public Property BackColorStart() As Color
            Get
                Return m_BackColorStart
            End Get
            Set(ByVal value As Color)
                m_BackColorStart = value
            End Set
        End Property

        Public Property BackColorEnd() As Color
            Get
                Return m_BackColorEnd
            End Get
            Set(ByVal value As Color)
                m_BackColorEnd = value
            End Set
        End Property

        ''' <summary>Text and connector lines.</summary>
        Public ReadOnly Property ForegroundPen() As Pen
            Get
                If m_ForegroundPen Is Nothing Then m_ForegroundPen = New Pen(m_ForeColor)
                Return m_ForegroundPen
            End Get
        End Property

        Public ReadOnly Property BorderPen() As Pen
            Get
                If m_BorderPen Is Nothing Then m_BorderPen = New Pen(m_BorderColor) With {.DashStyle = m_BorderStyle}
                Return m_BorderPen
            End Get
        End Property

        ''' <summary>The smallest size of a designer's box.</summary>
        Public ReadOnly Property Size() As Size
            Get
                Return New Size(110, 40)
            End Get
        End Property

        ''' <summary>The fill of a box: BackColorStart at the top to BackColorEnd at the bottom.</summary>
        Friend Function CreateBackgroundBrush(ByVal bounds As Rectangle) As Brush
            If bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return New SolidBrush(m_BackColorStart)
            Return New LinearGradientBrush(bounds, m_BackColorStart, m_BackColorEnd, LinearGradientMode.Vertical)
        End Function
    End Class

    ''' <summary>The theme of a designer that holds other designers joined by connectors.</summary>
    Public Class CompositeDesignerTheme
        Inherits ActivityDesignerTheme

        Private m_ShowDropShadow As Boolean
        Private m_ConnectorStartCap As LineAnchor = LineAnchor.None
        Private m_ConnectorEndCap As LineAnchor = LineAnchor.ArrowAnchor

        Public Sub New(ByVal theme As WorkflowTheme)
            MyBase.New(theme)
            BackColorEnd = Color.White
        End Sub

        Public Property ShowDropShadow() As Boolean
            Get
                Return m_ShowDropShadow
            End Get
            Set(ByVal value As Boolean)
                m_ShowDropShadow = value
            End Set
        End Property

        Public Property ConnectorStartCap() As LineAnchor
            Get
                Return m_ConnectorStartCap
            End Get
            Set(ByVal value As LineAnchor)
                m_ConnectorStartCap = value
            End Set
        End Property

        Public Property ConnectorEndCap() As LineAnchor
            Get
                Return m_ConnectorEndCap
            End Get
            Set(ByVal value As LineAnchor)
                m_ConnectorEndCap = value
            End Set
        End Property

        ''' <summary>The space a connector takes between two designers.</summary>
        Public ReadOnly Property ConnectorSize() As Size
            Get
                Return New Size(20, 24)
            End Get
        End Property
    End Class

End Namespace
