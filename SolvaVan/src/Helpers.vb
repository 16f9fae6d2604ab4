''' <summary>
''' Compiles a DccEngine's events on a BackgroundWorker behind a Util_RunInBackgroundWin window, but
''' only when the engine is local, has a workflow and reports NeedCompile; otherwise compileAll
''' returns True at once. compileAll_Run receives the engine through DoWorkEventArgs.Argument and
''' passes the worker on to CompileAll.
''' </summary>
Public Class Helpers
    Public Shared Function compileAll( Engine as WelraTix.DccEngine, ByVal parent As System.Windows.Forms.IWin32Window ) As Boolean

        If Engine isnot Nothing AndAlso Engine.isRemoteMode = False AndAlso _
        Not Engine.IsWorkflowAbsent AndAlso _
        Engine.Events.NeedCompile Then
            Return (New CydaRioWin.Util_RunInBackgroundWin).Show2(parent, _
                               AddressOf compileAll_Run, _
                               My.Resources.Engine_CompilingEvents, Engine, False)
        Else
            Return True
        End If

    End Function
    Private Shared Sub compileAll_Run(ByVal sender As System.ComponentModel.BackgroundWorker, ByVal arg As System.ComponentModel.DoWorkEventArgs)
        Dim EngineWF As WelraTix.DccEngine = CType(arg.Argument, WelraTix.DccEngine)
        EngineWF.LoadWFEngine.CompileAll(EngineWF, sender)
    End Sub


End Class
