Option Explicit On
Imports System.Xml.XPath
Imports CydaRio
Imports WelraTix
Imports SolvaVan
Imports CydaRioWin
Imports CSLibWin.System.Windows.Forms

Partial Public Class Form_Lokomotywy
    Inherits System.Windows.Forms.Form

End Class
