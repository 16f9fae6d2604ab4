' Abstract factory for one kind of control system: each subclass carries a kind name, creates new
' systems and builds configuration panels for systems and their elements.
Option Strict On
Option Explicit On

Imports System.Windows.Forms

Public MustInherit Class FabrykaSystemu
    Public ReadOnly Rodzaj As String
    Public MustOverride Function Nowy() As WelraTix.SystemBaza
    Public MustOverride Function WezPodformuKonfiguracji(ByVal formularz As Systemy_fSystemy, ByVal system As WelraTix.SystemBaza) As UserControl
    Public MustOverride Function WezPodformuKonfiguracjiElementu(ByVal parent As Control, elem As WelraTix.SystemElementBaza) As UserControl
    Public Sub New(ByVal Rodzaj As String)
        MyBase.New
        Me.Rodzaj = Rodzaj
    End Sub
End Class
