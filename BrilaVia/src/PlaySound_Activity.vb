' Plays or stops a sound file through My.Computer.Audio as one step of a workflow. The file path
' and whether to wait for playback come from two dependency properties set in the designer.
' Execute acts once and then hands back to the base implementation, which completes the activity.
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Serialization
Imports System.Workflow.ComponentModel.Design
Imports System.ComponentModel

Imports System.Media

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.ComponentModel.DisplayName("GrajWav")> _
Public Class PlaySound_Activity
    Inherits Activity

#Region " Dependency properties "

    Public Shared FileToPlayProperty As DependencyProperty = DependencyProperty.Register("FileToPlay", GetType(String), GetType(PlaySound_Activity))
    <PROPCategory("PlaySound_Activity_GROUP"), PROPName("PlaySound_Activity_FileToPlay_Name"), _
        PROPDescription("PlaySound_Activity_FileToPlay_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property FileToPlay() As String
        Get
            Return Me.GetValue(FileToPlayProperty)
        End Get
        Set(ByVal value As String)
            Me.SetValue(FileToPlayProperty, value)
        End Set
    End Property
    Public Shared WaitToCompleteProperty As DependencyProperty = DependencyProperty.Register("WaitToComplete", GetType(Boolean), GetType(PlaySound_Activity))
    <PROPCategory("PlaySound_Activity_GROUP"), PROPName("PlaySound_Activity_WaitToComplete_Name"), _
        PROPDescription("PlaySound_Activity_WaitToComplete_Desc"), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property WaitToComplete() As Boolean
        Get
            Return Me.GetValue(WaitToCompleteProperty)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(WaitToCompleteProperty, value)
        End Set
    End Property

#End Region
    Private WithEvents player As New System.Media.SoundPlayer
    Dim lastContext As ActivityExecutionContext

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Me.Name = "PlaySound_Activity"
    End Sub

    Protected Overrides Function Execute(ByVal executionContext As System.Workflow.ComponentModel.ActivityExecutionContext) As System.Workflow.ComponentModel.ActivityExecutionStatus
        ' Only a Nothing path stops playback; an empty string still goes to Play.
        If FileToPlay IsNot Nothing Then
            If WaitToComplete Then
                ' WaitToComplete blocks the workflow thread until the sound ends, so the activity
                ' does not close before playback finishes. Background returns at once, and
                ' playback continues after the activity closes.
                My.Computer.Audio.Play(FileToPlay, AudioPlayMode.WaitToComplete)
            Else
                My.Computer.Audio.Play(FileToPlay, AudioPlayMode.Background)
            End If
        Else
            My.Computer.Audio.Stop()
        End If
        ' The base Activity.Execute returns Closed, so this activity completes in a single call.
        Return MyBase.Execute(executionContext)
    End Function
End Class
