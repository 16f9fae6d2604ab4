' Builds the form by creating its designer controls and then running Funkcje_Init; Dispose
' releases the designer's component container before the base form's cleanup.
Imports SolvaVan
Imports SolvaVan.Control
Imports WelraTix
Imports WelraTix.Functions
Imports CydaRioWin

Partial Public Class Form_Lokomotywy
    Inherits System.Windows.Forms.Form

    Dim InLoad As Boolean = False

    Dim ListBox_Lokomotywy_Blokada As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent, so any controls it touches already exist.
        Funkcje_Init()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on explicit disposal, and only when the container exists.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
