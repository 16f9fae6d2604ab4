' Stand-in for WF3's System.Workflow.ComponentModel.ActivityBind: binds a property to a member
' path (e.g. "Globals.X", "ActiveTrain.Name") of the activity named Name, which is the root
' activity ("Workflow") or another activity of the same workflow.
Namespace System.Workflow.ComponentModel

    Public NotInheritable Class ActivityBind
        Private m_Name As String
        Private m_Path As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            m_Name = name
        End Sub

        Public Sub New(ByVal name As String, ByVal path As String)
            m_Name = name
            m_Path = path
        End Sub

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        Public Property Path() As String
            Get
                Return m_Path
            End Get
            Set(ByVal value As String)
                m_Path = value
            End Set
        End Property

        Public Function GetRuntimeValue(ByVal activity As Activity) As Object
            Dim o As Object = Target(activity)
            If Not String.IsNullOrEmpty(m_Path) Then
                For Each member As String In m_Path.Split("."c)
                    If o Is Nothing Then Throw New InvalidOperationException("ActivityBind " & ToString() & ": '" & member & "' read on null")
                    o = CallByName(o, member, CallType.Get)
                Next
            End If
            Return o
        End Function

        Public Sub SetRuntimeValue(ByVal activity As Activity, ByVal value As Object)
            Dim o As Object = Target(activity)
            Dim members() As String = m_Path.Split("."c)
            For i As Integer = 0 To members.Length - 2
                If o Is Nothing Then Throw New InvalidOperationException("ActivityBind " & ToString() & ": '" & members(i) & "' read on null")
                o = CallByName(o, members(i), CallType.Get)
            Next
            If o Is Nothing Then Throw New InvalidOperationException("ActivityBind " & ToString() & ": '" & members(members.Length - 1) & "' set on null")
            ' Late binding converts the value to the member's type (e.g. Integer into a Long global).
            CallByName(o, members(members.Length - 1), CallType.Let, value)
        End Sub

        Private Function Target(ByVal activity As Activity) As Activity
            Dim t As Activity = activity.RootActivity.GetActivityByName(m_Name)
            If t Is Nothing Then Throw New InvalidOperationException("ActivityBind " & ToString() & ": no activity named '" & m_Name & "'")
            Return t
        End Function

        ''' <summary>The markup form, read back by WorkflowMarkupSerializer.</summary>
        Public Overrides Function ToString() As String
            Return "{ActivityBind " & m_Name & If(String.IsNullOrEmpty(m_Path), "", ",Path=" & m_Path) & "}"
        End Function
    End Class

End Namespace
