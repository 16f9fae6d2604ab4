' Sets up the Visual Basic application framework: Windows authentication, multiple instances
' allowed, settings not saved on exit, Form_Start as main form and Form_About as splash screen.
Namespace My

#Region ">>> Wewnętrzny kod generowany przez platformę Visual Basic <<<"
   Partial Friend Class MyApplication
      <System.Diagnostics.DebuggerStepThrough()> _
      Public Sub New() 
         MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
         Me.IsSingleInstance = false
         Me.EnableVisualStyles = true
         Me.SaveMySettingsOnExit = false
         ' The process ends when Form_Start closes, even if other forms are still open.
         Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
     End Sub

      <System.Diagnostics.DebuggerStepThrough()> _
      Protected Overrides Sub OnCreateMainForm() 
         Me.MainForm = Global.VelteVo.Form_Start
     End Sub

      <System.Diagnostics.DebuggerStepThrough()> _
      Protected Overrides Sub OnCreateSplashScreen() 
         ' Form_About is shown while the main form is being created.
         Me.SplashScreen = Global.VelteVo.Form_About
     End Sub
    End Class
#End Region

End Namespace
