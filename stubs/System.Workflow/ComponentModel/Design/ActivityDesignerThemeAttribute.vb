' Stand-in for WF3's System.Workflow.ComponentModel.Design.ActivityDesignerThemeAttribute: names the
' theme class of an activity designer. It also gives the namespace System.Workflow.ComponentModel.Design
' a public type, which the "using" lines of the compiled code-beside need; the designer surface
' itself is added to this namespace in files of its own.
Namespace System.Workflow.ComponentModel.Design

    <AttributeUsage(AttributeTargets.Class, Inherited:=True)>
    Public NotInheritable Class ActivityDesignerThemeAttribute
        Inherits Attribute

        Private ReadOnly m_DesignerThemeType As Type

        Public Sub New(ByVal designerThemeType As Type)
            m_DesignerThemeType = designerThemeType
        End Sub

        Public ReadOnly Property DesignerThemeType() As Type
            Get
                Return m_DesignerThemeType
            End Get
        End Property
    End Class

End Namespace
