' Declares the main window's state as one part of a designer-marked partial form that also
' implements the ILog interface: menu items, string constants for stored settings, help and web
' locations, public references to child windows, and private fields for the current file, engine
' and log. None of the fields is given a starting value, so object references start as Nothing and
' flags start as False until other parts of the class assign them.
Imports CydaRio.DodatkoweMetody
Imports WelraTix
Imports SolvaVan

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_Start
    Inherits System.Windows.Forms.Form
    Implements CydaRio.ILog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the partial class bind to these items' events.
    ''' </summary>
    Friend WithEvents PictureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TimetablesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeparateListOfEnginesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunningTimetablesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ' Definicje - nazwy kluczy w rejestrze
    Public Const REG_OSTATNIAPLANSZA = "OstatniaPlansza"
    Public Const REG_OSTATNIAPLANSZA_OTWORZ = "OstatniaPlansza_Otworz"
    Public Const REG_LASTREMOTESERVER = "LastRemoteServer"

    Public Const REG_MRU = "MRU_"

    Private Const HELP_FILE As String = "veltevo.chm"

    Private Const WWW_PROGRAM As String = "http://www.program.example"
    Private Const WWW_FORUM As String = "http://forum.program.example"

    ''' <summary>
    ''' These are Public so other code can reach each child window, and each stays Nothing until it
    ''' is assigned.
    ''' </summary>
    Public OknoProfilowania As Form_Profilowanie
    Public OknoEdytorCV As Form_EdytorCV
    Public OknoCVSets As Form_CVSets
    Public OknoAutoPrzejazdy As AutoPrzejazd__Form
    Public OknoTimetables As TimeTables_Form
    Public OknoTimetables2 As TimeTables_Form2
    Public OknoPodgladDcc As Systemy_fPodglad
    Public OknoPodgladSRCP As SRCPServer_fPodglad
    Public OknoClock As Form_Clock
    Public OknoRoutes As Plansza_fRoutes
    Public OknoBindEngineToBlock As Plansza_fBindEngine
    Public OknoLokomotywyLista As ListaLokomotywDlg

    Private m_NazwaPliku As String

    Private WithEvents LokomotywyCtrl As Plansza_Lokomotywy

    Private m_Engine As DccEngine

    Private m_DontShowBob As Boolean

    Private SplitContainer_NiePamietajSzerokosci As Boolean

    Private m_Log_LastLineStart As Integer
    Private m_Log_FileKilled As Boolean


End Class
