Imports System

Imports System.Workflow.ComponentModel

<System.ComponentModel.DisplayName("Message")> _
Public Class Message_Activity
    Inherits Activity

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub InitializeComponent()
        Me.Name = "Message_Activity"
    End Sub

    Public Shared MessageProperty As DependencyProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Message", GetType(System.String), GetType(Message_Activity))

    <System.ComponentModel.Browsable(True)> _
    <PROPCategory("Message_Activity_GROUP")> _
    <PROPDescription("Message_Activity_Message_Desc")> _
    <PROPName("Message_Activity_Message_Name")> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property Message() As System.String
        Get
            Return MyBase.GetValue(MessageProperty)
        End Get
        Set(value As System.String)
            MyBase.SetValue(MessageProperty, value)
        End Set
    End Property

    Protected Overrides Function Execute(ByVal ctx As ActivityExecutionContext) As ActivityExecutionStatus
        Dim s As String = Me.Message

        ' A Nothing message is skipped, but an empty string is still sent.
        If s IsNot Nothing Then

            ' If the runtime offers no such service, the message is dropped without raising an
            ' error.
            Dim Engine As WelraTix.DccEngine = ctx.GetService(GetType(WelraTix.DccEngine))

            If Engine IsNot Nothing Then

                Engine.Log.Send(s, CydaRio.ILog.MessageType.Log)

            End If

        End If


        ' Closes synchronously in every case, whether or not anything was logged.
        Return ActivityExecutionStatus.Closed
    End Function

    Public Delegate Function ObjectToIntegerHandler(ByVal value As Object) As Integer

End Class
