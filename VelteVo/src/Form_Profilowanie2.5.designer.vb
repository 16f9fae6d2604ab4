Partial Class Form_Profilowanie2
    Inherits System.Windows.Forms.Form

End Class
