' Holds one shared list of every supported system factory and finds the factory whose kind matches
' a given system. WezListe builds the list on its first call. The two lookup methods scan the list
' in insertion order and return the matching factory's configuration panel, throwing
' NotSupportedException when no kind matches.
Option Strict On
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports System.Collections

Public Class ListaFabrykSystemow
    Inherits ArrayList
    ''' <summary>
    ''' Filled lazily by WezListe and shared by all callers, so the same factory instances are
    ''' returned each time.
    ''' </summary>
    Private Shared _Lista As ListaFabrykSystemow = Nothing
    Public Shared Function WezListe() As ListaFabrykSystemow
        If _Lista Is Nothing Then
            _Lista = New ListaFabrykSystemow
            _Lista.Add(New Lenz.LenzFabryka(Lenz.LenzFabryka.Types.Lenz_LIUSB))
            _Lista.Add(New Lenz.LenzFabryka(Lenz.LenzFabryka.Types.Lenz_LI101F))
            _Lista.Add(New Lenz.LenzFabryka(Lenz.LenzFabryka.Types.Martinezo))
            _Lista.Add(New Lenz.LenzFabryka(Lenz.LenzFabryka.Types.GenLI))
            _Lista.Add(New Lenz.LenzFabryka(Lenz.LenzFabryka.Types.Lenz_LINET))
            _Lista.Add(New Loconet.LoconetFabryka)
            _Lista.Add(New ECoS.ECoSFabryka)
            ' Five DDW factories share one system type and differ by their first number, resource
            ' texts and last flag; two of them use the number 2.
            _Lista.Add(New DDW.DDWFabryka(2, My.Resources.Systemy_DDW1_Desc, My.Resources.Systemy_DDW1_Name, WelraTix.DDW.DDWSystem.Types.Other, False))
            _Lista.Add(New DDW.DDWFabryka(6, My.Resources.Systemy_DDW2_Desc, My.Resources.Systemy_DDW2_Name, WelraTix.DDW.DDWSystem.Types.Other, False))
            _Lista.Add(New DDW.DDWFabryka(8, My.Resources.Systemy_DDW3_Desc, My.Resources.Systemy_DDW3_Name, WelraTix.DDW.DDWSystem.Types.Other, False))
            _Lista.Add(New DDW.DDWFabryka(1, My.Resources.Systemy_DDWGBB_Desc, My.Resources.Systemy_DDWGBB_Name, WelraTix.DDW.DDWSystem.Types.Other, True))
            _Lista.Add(New DDW.DDWFabryka(2, My.Resources.Systemy_DDW0_Desc, My.Resources.Systemy_DDW0_Name, WelraTix.DDW.DDWSystem.Types.Other, False))
            _Lista.Add(New HSI88.HSI88Fabryka)
        End If
        Return _Lista
    End Function
    Public Sub New()
        MyBase.New()
    End Sub
    Public Function SzukajPodformuKonfiguracji(ByVal formularz As Systemy_fSystemy, ByVal s As WelraTix.SystemBaza) As UserControl
        Dim fab As FabrykaSystemu
        ' The first factory whose Rodzaj equals the system's kind wins, so any later factory with
        ' a duplicate kind is never reached by this lookup.
        For Each fab In Me
            If fab.Rodzaj = s.Rodzaj() Then Return fab.WezPodformuKonfiguracji(formularz, s)
        Next
        Throw New NotSupportedException("Internal error: No form to edit configuration for DCC System: " & s.Nazwa)
    End Function
    Public Function SzukajPodformuKonfiguracjiElementu(ByVal formularz As Control, elem As WelraTix.SystemElementBaza) As UserControl
        Dim fab As FabrykaSystemu
        For Each fab In Me
            ' Same lookup as above, keyed by the kind of the element's owning system.
            If fab.Rodzaj = elem.System.Rodzaj() Then Return fab.WezPodformuKonfiguracjiElementu(formularz, elem)
        Next
        Throw New NotSupportedException("Internal error: No form to edit configuration for DCC System: " & elem.System.Nazwa)
    End Function
End Class
