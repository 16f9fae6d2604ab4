' Shows the message of any unhandled exception except a thread abort, then keeps the application
' running.
Imports Microsoft.VisualBasic.ApplicationServices

Namespace My
  Partial Friend Class MyApplication
    Private Sub MyApplication_UnhandledException(ByVal sender As Object, _
        ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) _
        Handles Me.UnhandledException
      If TypeOf (e.Exception) IsNot Threading.ThreadAbortException Then
        MessageBox.Show(e.Exception.Message, "Ups...")
        ' Clearing this flag stops the framework from closing the application.
        e.ExitApplication = False
      End If
    End Sub
  End Class
End Namespace
