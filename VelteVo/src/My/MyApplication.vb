' During the Startup event, calls Form_Start.Lang_Init; any exception it throws is shown in a
' message box and startup continues.
Imports Microsoft.VisualBasic.ApplicationServices

Namespace My
  Partial Friend Class MyApplication
  Private Sub MyApplication_Startup(ByVal sender As Object, _
        ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) _
        Handles Me.Startup

    Try
      ' Ustaw język
      Global.VelteVo.Form_Start.Lang_Init()
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try

  End Sub
    End Class
End Namespace
