''' <summary>
''' Hands out one shared designer instance through Create, and that instance manages at most one
''' DesignerForm tied to one engine. The first RunDesigner call opens the form. Later calls with the
''' same engine pass the new event and bring the form forward. A different engine is refused until
''' CloseDesigner closes the form and clears it.
''' </summary>
Public Class WFDesigner
    Implements WelraTix.IWFEngineDesigner

    Shared workflowRuntime As System.Workflow.Runtime.WorkflowRuntime
    Friend DesignerForm As DesignerForm
    Private Shared m_WFDesigner As WFDesigner

    Public Shared Function Create() As WelraTix.IWFEngineDesigner
        ' Lazily builds the single instance, so every Create call returns the same object.
        If m_WFDesigner Is Nothing Then
            m_WFDesigner = New WFDesigner
        End If
        Create = m_WFDesigner
    End Function

    Public Sub RunDesigner(ByVal Engine As WelraTix.DccEngine, ByVal ev As WelraTix.WFEvent, ByVal owner As Object) Implements WelraTix.IWFEngineDesigner.RunDesigner
        If Engine Is Nothing Then Throw New ArgumentNullException("wf")

        If DesignerForm Is Nothing Then
            DesignerForm = New DesignerForm(Me, Engine)
            With DesignerForm
                .OurCurrentWFEvent = ev
                .Show(owner)
            End With
        ElseIf DesignerForm.OurEngine Is Engine Then
            With DesignerForm
                .OurCurrentWFEvent = ev
                .Activate()
            End With
        Else
            Throw New ApplicationException("Can't run Designer with other Engine parameter!")
        End If
    End Sub

    Public Sub CloseDesigner() Implements WelraTix.IWFEngineDesigner.CloseDesigner
        If Not DesignerForm Is Nothing Then
            DesignerForm.Close()
            ' Clearing the field lets the next RunDesigner open a new form for any engine.
            DesignerForm = Nothing
        End If
    End Sub
End Class
