' Shows one Train as a compact WinForms panel and sends the user's commands to it. RefreshLoc
' copies the train's state into every control at load and on each AfterTrainParamsChangedEvent,
' while RefreshDistance alone answers AfterDistanceFuelCSpeedChangedEvent. Buttons, mouse presses
' and keys change a train property and call SendLocChanges with the matching change group; speed
' keys only move the track bar, whose ValueChanged handler sends the speed. The first refresh
' collapses the rows that ShowUI switches off, and ZmienWyglad later toggles between that height
' and a short one. m_TrackBar_ValueChanged_Blocked keeps track bar moves made by the refresh from
' being sent back.
Imports System.Windows.Forms
Imports System.Text
Imports WelraTix

''' <summary>
''' Every handler assumes OurTrain is set before the panel loads. Most command paths return quietly
''' when the train or its SystemDCC is Nothing, but OnLoad, RefreshLoc and the layout code read the
''' train without such a check.
''' </summary>
Public Class Plansza_cLokOld
    Inherits UserControl


    ''' <summary>
    ''' The train this panel shows and commands; it has to be assigned from outside before the
    ''' control is loaded, because OnLoad reads it and subscribes to its events at once.
    ''' </summary>
    Public OurTrain As Train ' na razie publiczne

#Region "Wielkosc i rozsuwanie"

    ''' <summary>
    ''' Full panel height, measured after the first collapse in ZmienWyglad. It starts at 0, which
    ''' makes the first ZmienWyglad call take the measuring branch.
    ''' </summary>
    Dim m_HOrg As Integer
    ''' <summary>
    ''' Short height used when the engine list is shortened: the picture's height plus 4, or the top
    ''' title label's height plus 6 when there is no picture.
    ''' </summary>
    Dim m_HSmall As Integer

    ''' <summary>
    ''' One-shot guard for Chowaj_Wykonaj. The collapse moves controls and shrinks the panel, so
    ''' running it on every refresh would lift the rows again and again.
    ''' </summary>
    Private Schowano As Boolean

    ''' <summary>
    ''' Accumulators shared by Chowaj_Init, Chowaj and Chowaj_Fin for one group of controls: maxH is
    ''' the tallest hidden control and MaxBottom the lowest bottom edge among them.
    ''' </summary>
    Private maxH As Integer
    Private MaxBottom As Integer
    ''' <summary>
    ''' Stays True when Chowaj_Fin is reached without any Chowaj call since Chowaj_Init, so an empty
    ''' group shifts nothing.
    ''' </summary>
    Private NothingToHide As Boolean

    ''' <summary>
    ''' Hides the UI groups the train's settings turn off and pulls everything below each group
    ''' upward. Each group is one Chowaj_Init, several Chowaj calls and one Chowaj_Fin; because
    ''' Chowaj reads the controls' current positions, each group is measured after earlier groups
    ''' have already moved. The Schowano guard makes it run only once per panel, although RefreshLoc
    ''' calls it on every refresh.
    ''' </summary>
    Private Sub Chowaj_Wykonaj()
        If (Schowano = True) Then Exit Sub
        Schowano = True

        ' Resets to a fixed starting size before any collapse, so the height subtractions that
        ' follow start from the same 215 by 255 panel.
        Me.Size = New Size(215, 255)

        Chowaj_Init()
        ' With a picture the one-line title is not needed; without it the picture and both name
        ' labels go and the title line shows instead.
        If (Me.OurTrain.ShowUI(Train.ShowUIType.ShowUI_Picture) = True) Then
            Chowaj(Me.Label_NazwaGorna)
        Else
            Chowaj(Me.PictureBox)
            Chowaj(Me.Label_Nazwa)
            Chowaj(Me.Label_Nazwa2)
        End If
        Chowaj_Fin()

        ' Function buttons collapse in four independent rows (F0–F8 with the stop button, F9–F16,
        ' F17–F24, F25–F28), each only when its own ShowUI flag is off.
        If (Me.OurTrain.ShowUI(Train.ShowUIType.ShowUI_Functions) = False) Then
            Chowaj_Init()
            Chowaj(Me.Button_F0)
            Chowaj(Me.Button_F1)
            Chowaj(Me.Button_F2)
            Chowaj(Me.Button_F3)
            Chowaj(Me.Button_F4)
            Chowaj(Me.Button_F5)
            Chowaj(Me.Button_F6)
            Chowaj(Me.Button_F7)
            Chowaj(Me.Button_F8)
            Chowaj(Me.Button_Stop)
            Chowaj_Fin()
        End If

        If (Me.OurTrain.ShowUI(Train.ShowUIType.ShowUI_Functions2) = False) Then
            Chowaj_Init()
            Chowaj(Me.Button_F9)
            Chowaj(Me.Button_F10)
            Chowaj(Me.Button_F11)
            Chowaj(Me.Button_F12)
            Chowaj(Me.Button_F13)
            Chowaj(Me.Button_F14)
            Chowaj(Me.Button_F15)
            Chowaj(Me.Button_F16)
            Chowaj_Fin()
        End If

        If (Me.OurTrain.ShowUI(Train.ShowUIType.ShowUI_Functions3) = False) Then
            Chowaj_Init()
            Chowaj(Me.Button_F17)
            Chowaj(Me.Button_F18)
            Chowaj(Me.Button_F19)
            Chowaj(Me.Button_F20)
            Chowaj(Me.Button_F21)
            Chowaj(Me.Button_F22)
            Chowaj(Me.Button_F23)
            Chowaj(Me.Button_F24)
            Chowaj_Fin()
        End If

        If (Me.OurTrain.ShowUI(Train.ShowUIType.ShowUI_Functions4) = False) Then
            Chowaj_Init()
            Chowaj(Me.Button_F25)
            Chowaj(Me.Button_F26)
            Chowaj(Me.Button_F27)
            Chowaj(Me.Button_F28)
            Chowaj_Fin()
        End If

        ' Speed controls collapse as one row; the track bar is passed with isTrackBar True so it
        ' is moved off-screen rather than hidden.
        If (Me.OurTrain.ShowUI(Train.ShowUIType.ShowUI_TrackBar) = False) Then
            Chowaj_Init()
            Chowaj(Me.Button_WTyl)
            Chowaj(Me.Button_WPrzod)
            Chowaj(Me.Button_Zero)
            Chowaj(Me.Label_Predkosc)
            Chowaj(Me.TrackBar, True)   ' To przenosimy
            Chowaj_Fin()
        End If

        ' The distance line is collapsed only when neither distance is shown; RefreshDistance
        ' still writes text into it either way.
        If (Me.OurTrain.DistanceShow = False AndAlso Me.OurTrain.Distance2Show = False) Then
            Chowaj_Init()
            Chowaj(Me.Label_Distance)
            Chowaj_Fin()
        End If

        ' The three fuel bars share one row, so the row is collapsed only when none of them is
        ' shown. When at least one is shown, the others are only made invisible and their space
        ' stays, so the visible bars keep their positions.
        If (Me.OurTrain.CoalShow = False AndAlso Me.OurTrain.WaterShow = False AndAlso Me.OurTrain.OilShow = False) Then
            Chowaj_Init()
            Chowaj(Me.Coal_ProgressBar)
            Chowaj(Me.Water_ProgressBar)
            Chowaj(Me.Oil_ProgressBar)
            Chowaj_Fin()
        Else
            If (Me.OurTrain.CoalShow = False) Then Me.Coal_ProgressBar.Visible = False
            If (Me.OurTrain.WaterShow = False) Then Me.Water_ProgressBar.Visible = False
            If (Me.OurTrain.OilShow = False) Then Me.Oil_ProgressBar.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Starts a new group by clearing the height and bottom accumulators, so each group is measured
    ''' on its own.
    ''' </summary>
    Private Sub Chowaj_Init()
        maxH = 0
        MaxBottom = 0
        NothingToHide = True
    End Sub

    ''' <summary>
    ''' Hides one control of the current group and widens the group's measure. The track bar is
    ''' moved to Left = -1000 instead of being hidden: WinForms cannot focus an invisible control,
    ''' and the picture and name clicks call TrackBar.Focus while the key handlers drive speed
    ''' through TrackBar.Value. Only Left changes, so its Top, Height and Bottom still count for the
    ''' collapse.
    ''' </summary>
    Private Sub Chowaj(ByVal c As Control, Optional ByVal isTrackBar As Boolean = False)
        If (isTrackBar = True) Then
            c.Left = -1000   ' przemieść a nie ukrywaj TrackBar
        Else
            c.Visible = False
        End If
        ' Visible does not change Height or Bottom, so a control just hidden still measures
        ' normally here.
        If c.Height > maxH Then maxH = c.Height
        If c.Bottom > MaxBottom Then MaxBottom = c.Bottom
        NothingToHide = False
    End Sub

    ''' <summary>
    ''' Closes a group: finds MinTop, the highest top edge at or below the group's lowest bottom,
    ''' lifts every control at or below MaxBottom by the row height plus the gap to that next
    ''' control, and shrinks the panel by the same amount. Example: a hidden row with Top 100 and
    ''' Height 23 gives MaxBottom 123; if the next control starts at 127, delta is 23 + (127 − 123)
    ''' = 27, that control moves to Top 100 and the panel loses 27 pixels.
    ''' </summary>
    Private Sub Chowaj_Fin()
        If NothingToHide = True Then Exit Sub

        ' Minimalna wysokość ktora nam o odjąć
        Dim MinTop As Integer = 0
        For Each c As Control In Me.Controls
            ' A MinTop of 0 means nothing found yet; a later control below replaces it only if it
            ' starts higher.
            If c.Top >= MaxBottom Then If MinTop = 0 OrElse c.Top < MinTop Then MinTop = c.Top
        Next
        Dim delta As Integer
        ' With no control below the group, MinTop stays 0 and only the row height is removed.
        If MinTop > MaxBottom Then
            delta = maxH + (MinTop - MaxBottom)
        Else
            delta = maxH
        End If

        ' przemieszczamy pozostałe kontrolki
        For Each c As Control In Me.Controls
            ' Controls of the group itself are not moved, since with a positive height their Top
            ' lies above MaxBottom; controls hidden by earlier groups but lying below still move,
            ' so all rows stay consistent for later groups.
            If c.Top >= MaxBottom Then c.Top -= delta
        Next

        ' The panel shrinks by the same delta so no empty band is left at the bottom.
        Me.Height -= delta
    End Sub

    ''' <summary>
    ''' Switches the panel between its full height and the short header height. The first call after
    ''' the panel has grown past m_HOrg (initially 0) runs the collapse and records both heights;
    ''' later calls only choose one. Skroc takes effect only when the engine parameter
    ''' ListaLokomotywSkrocona is on; otherwise the full height is always used.
    ''' </summary>
    Friend Sub ZmienWyglad(ByVal Skroc As Boolean)
        ' Zmiana rozmiaru
        If (Me.Height > Me.m_HOrg) Then
            ' The collapse runs before measuring, so m_HOrg is the height without the hidden rows.
            Chowaj_Wykonaj()
            Me.m_HOrg = Me.Height
            If (Me.OurTrain.ShowUI(Train.ShowUIType.ShowUI_Picture) = True) Then
                Me.m_HSmall = Me.PictureBox.Height + 4
            Else
                Me.m_HSmall = Me.Label_NazwaGorna.Height + 6
            End If
        End If

        ' The parent's layout is suspended around the height change and resumed afterwards, so the
        ' parent lays out its children once for the new height.
        If (Me.Parent IsNot Nothing) Then Me.Parent.SuspendLayout()
        If (Me.OurTrain.Engine.Parameters.ListaLokomotywSkrocona = True) Then
            If (Skroc = True) Then
                Me.Height = Me.m_HSmall
            Else
                Me.Height = Me.m_HOrg
            End If
        Else
            Me.Height = Me.m_HOrg
        End If

        If (Me.Parent IsNot Nothing) Then Me.Parent.ResumeLayout()
    End Sub


#End Region

    ''' <summary>
    ''' Paints the initial state by calling the change handler with All before subscribing, so the
    ''' panel shows the train even if no event ever arrives. It then listens for parameter changes,
    ''' which rebuild everything, and for distance, fuel and speed changes, which only rerun
    ''' RefreshDistance. The base OnLoad, and with it the Load event, runs last.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Me.ZmienionoDaneDynamiczneEvent(Me, Me.OurTrain, Train.SendChanges_Flags.All)
        ' przesłuchiwanie zdarzeń
        AddHandler Me.OurTrain.AfterTrainParamsChangedEvent, AddressOf Me.ZmienionoDaneDynamiczneEvent
        AddHandler Me.OurTrain.AfterDistanceFuelCSpeedChangedEvent, AddressOf Me.RefreshDistance
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Detaches both handlers attached in OnLoad, so the train's events no longer hold a reference
    ''' to this panel.
    ''' </summary>
    Private Sub OnUnload()
        RemoveHandler Me.OurTrain.AfterDistanceFuelCSpeedChangedEvent, AddressOf Me.RefreshDistance
        RemoveHandler Me.OurTrain.AfterTrainParamsChangedEvent, AddressOf Me.ZmienionoDaneDynamiczneEvent
    End Sub

#Region "Komunikacja z lokiem - obsługa"

    ''' <summary>
    ''' Ignores which parts changed (CoZmieniono) and rebuilds the whole panel.
    ''' </summary>
    Private Sub ZmienionoDaneDynamiczneEvent(ByVal sender As Object, ByVal lok As Train, ByVal CoZmieniono As Train.SendChanges_Flags)
        ' gdyby chciano sprawdzac co sie zmienilo
        Me.RefreshLoc()
    End Sub

    ''' <summary>
    ''' Copies the whole train state into the controls: visibility, picture, button enable states
    ''' and colors, labels, tooltips, the track bar and finally the distance line through
    ''' RefreshDistance. Track bar properties are set with m_TrackBar_ValueChanged_Blocked on, so
    ''' its ValueChanged handler neither sends the value back nor calls RefreshLoc again.
    ''' </summary>
    Sub RefreshLoc()

        With Me.OurTrain

            ' The colors are computed first and assigned once each further down.
            Dim newBackColor As Color, newBackColorWTyl As Color, newBackColorWPrzod As Color

            ' ukrywamy jesli trzeba
            Me.Visible = Not .Hidden

            ' Picture and its size mode come straight from the train on every refresh.
            Me.PictureBox.Image = .Picture
            Me.PictureBox.SizeMode = .Picture_Mode

            ' A function button is enabled for every type except Brak; the same index selects
            ' FunctionType, FunctionStatus and FunctionName throughout this method.
            Me.Button_F0.Enabled = (.FunctionType(0) <> Train.FunctionTypes.Brak)
            Me.Button_F1.Enabled = (.FunctionType(1) <> Train.FunctionTypes.Brak)
            Me.Button_F2.Enabled = (.FunctionType(2) <> Train.FunctionTypes.Brak)
            Me.Button_F3.Enabled = (.FunctionType(3) <> Train.FunctionTypes.Brak)
            Me.Button_F4.Enabled = (.FunctionType(4) <> Train.FunctionTypes.Brak)
            Me.Button_F5.Enabled = (.FunctionType(5) <> Train.FunctionTypes.Brak)
            Me.Button_F6.Enabled = (.FunctionType(6) <> Train.FunctionTypes.Brak)
            Me.Button_F7.Enabled = (.FunctionType(7) <> Train.FunctionTypes.Brak)
            Me.Button_F8.Enabled = (.FunctionType(8) <> Train.FunctionTypes.Brak)
            Me.Button_F9.Enabled = (.FunctionType(9) <> Train.FunctionTypes.Brak)
            Me.Button_F10.Enabled = (.FunctionType(10) <> Train.FunctionTypes.Brak)
            Me.Button_F11.Enabled = (.FunctionType(11) <> Train.FunctionTypes.Brak)
            Me.Button_F12.Enabled = (.FunctionType(12) <> Train.FunctionTypes.Brak)
            Me.Button_F13.Enabled = (.FunctionType(13) <> Train.FunctionTypes.Brak)
            Me.Button_F14.Enabled = (.FunctionType(14) <> Train.FunctionTypes.Brak)
            Me.Button_F15.Enabled = (.FunctionType(15) <> Train.FunctionTypes.Brak)
            Me.Button_F16.Enabled = (.FunctionType(16) <> Train.FunctionTypes.Brak)
            Me.Button_F17.Enabled = (.FunctionType(17) <> Train.FunctionTypes.Brak)
            Me.Button_F18.Enabled = (.FunctionType(18) <> Train.FunctionTypes.Brak)
            Me.Button_F19.Enabled = (.FunctionType(19) <> Train.FunctionTypes.Brak)
            Me.Button_F20.Enabled = (.FunctionType(20) <> Train.FunctionTypes.Brak)
            Me.Button_F21.Enabled = (.FunctionType(21) <> Train.FunctionTypes.Brak)
            Me.Button_F22.Enabled = (.FunctionType(22) <> Train.FunctionTypes.Brak)
            Me.Button_F23.Enabled = (.FunctionType(23) <> Train.FunctionTypes.Brak)
            Me.Button_F24.Enabled = (.FunctionType(24) <> Train.FunctionTypes.Brak)
            Me.Button_F25.Enabled = (.FunctionType(25) <> Train.FunctionTypes.Brak)
            Me.Button_F26.Enabled = (.FunctionType(26) <> Train.FunctionTypes.Brak)
            Me.Button_F27.Enabled = (.FunctionType(27) <> Train.FunctionTypes.Brak)
            Me.Button_F28.Enabled = (.FunctionType(28) <> Train.FunctionTypes.Brak)

            ' Nie da sie ukryc button Zero (by miec dobre buttony) przyjmujemy ze bedzie tylko ikona (tecza)
            '   ale zerowanie gdy jest true throttle juz bedzie widoczne -- no i mamy 1 ikone wiecej <grrr>
            Me.Button_Zero.BackColor = System.Drawing.SystemColors.Control

            ' Ukrywanie po funkcjach
            Me.Chowaj_Wykonaj()

            ' Label predkosci
            If (.ProfilePresent = True) Then
                ' With a speed profile the label shows steps and the converted value, for example
                ' Speed 12 and Speed_Km 40.4 give "12 (40)" since N0 rounds and groups thousands;
                ' without a profile only the steps appear.
                Me.Label_Predkosc.Text = String.Format("{0} ({1:N0})", .Speed, .Speed_Km)
            Else
                Me.Label_Predkosc.Text = CStr(.Speed)
            End If

            ' Tytuł
            If (.ShowUI(Train.ShowUIType.ShowUI_Picture) = False) Then
                ' The title line shows without a picture (Chowaj_Wykonaj). Its Visible is not
                ' asked: it reads False while any parent is hidden, and under Mono the panel loads
                ' while the engine list is still hidden, which left the designer text. At speed 12
                ' with a profile it ends in " V=12 (40)"; at 0 it is the name alone.
                Dim sb As New StringBuilder
                sb.Append(.Name)
                If (OurTrain.Speed > 0) Then
                    sb.Append(" V=")
                    sb.Append(.Speed)
                    If (.ProfilePresent = True) Then sb.Append(" (").Append(.Speed_Km).Append(")")
                End If
                Me.Label_NazwaGorna.Text = sb.ToString
            End If

            ' Label_Nazwa always receives the name; it only stays visible when the picture layout
            ' is used.
            Me.Label_Nazwa.Text = .Name
            ' Second line of the picture layout: address, a leading arrow when reversing or a
            ' trailing one when forward, and the speed with the optional profile value. Address 3
            ' at speed 12 forward gives "3: 12->"; in reverse it gives "3:  <-12" with two spaces.
            If (.ShowUI(Train.ShowUIType.ShowUI_Picture) = True) Then
                Dim sb As New StringBuilder
                sb.Append(.Address).Append(": ")
                If (.DriveForward = False) Then sb.Append(" <-")
                sb.Append(.Speed)
                If (.ProfilePresent = True) Then sb.Append(" (").Append(.Speed_Km).Append(")")
                If (.DriveForward = True) Then sb.Append("->")
                Me.Label_Nazwa2.Text = sb.ToString
            End If

            ' Panel background: default when standing, red when Zabrana is set while moving, gold
            ' when moving otherwise; Zabrana plays no part at speed 0.
            If (.Speed = 0) Then
                newBackColor = SystemColors.Control
            Else
                If (.Zabrana = True) Then
                    newBackColor = Color.Red
                Else
                    newBackColor = Color.Gold
                End If
            End If

            Me.BackColor = newBackColor

            ' The button of the current direction is lit GreenYellow and the other keeps the
            ' default color.
            If (.DriveForward = True) Then
                newBackColorWTyl = SystemColors.Control
                newBackColorWPrzod = Color.GreenYellow
            Else
                newBackColorWTyl = Color.GreenYellow
                newBackColorWPrzod = SystemColors.Control
            End If

            Me.Button_WTyl.BackColor = newBackColorWTyl
            Me.Button_WPrzod.BackColor = newBackColorWPrzod

            ' Kolor przyciskow
            KolorFunkcji(Me.Button_F0, .FunctionStatus(0), .FunctionType(0))
            ' Every function button is colored from its own status and type by KolorFunkcji, the
            ' same index on both arguments.
            KolorFunkcji(Me.Button_F1, .FunctionStatus(1), .FunctionType(1))
            KolorFunkcji(Me.Button_F2, .FunctionStatus(2), .FunctionType(2))
            KolorFunkcji(Me.Button_F3, .FunctionStatus(3), .FunctionType(3))
            KolorFunkcji(Me.Button_F4, .FunctionStatus(4), .FunctionType(4))
            KolorFunkcji(Me.Button_F5, .FunctionStatus(5), .FunctionType(5))
            KolorFunkcji(Me.Button_F6, .FunctionStatus(6), .FunctionType(6))
            KolorFunkcji(Me.Button_F7, .FunctionStatus(7), .FunctionType(7))
            KolorFunkcji(Me.Button_F8, .FunctionStatus(8), .FunctionType(8))
            KolorFunkcji(Me.Button_F9, .FunctionStatus(9), .FunctionType(9))
            KolorFunkcji(Me.Button_F10, .FunctionStatus(10), .FunctionType(10))
            KolorFunkcji(Me.Button_F11, .FunctionStatus(11), .FunctionType(11))
            KolorFunkcji(Me.Button_F12, .FunctionStatus(12), .FunctionType(12))
            KolorFunkcji(Me.Button_F13, .FunctionStatus(13), .FunctionType(13))
            KolorFunkcji(Me.Button_F14, .FunctionStatus(14), .FunctionType(14))
            KolorFunkcji(Me.Button_F15, .FunctionStatus(15), .FunctionType(15))
            KolorFunkcji(Me.Button_F16, .FunctionStatus(16), .FunctionType(16))
            KolorFunkcji(Me.Button_F17, .FunctionStatus(17), .FunctionType(17))
            KolorFunkcji(Me.Button_F18, .FunctionStatus(18), .FunctionType(18))
            KolorFunkcji(Me.Button_F19, .FunctionStatus(19), .FunctionType(19))
            KolorFunkcji(Me.Button_F20, .FunctionStatus(20), .FunctionType(20))
            KolorFunkcji(Me.Button_F21, .FunctionStatus(21), .FunctionType(21))
            KolorFunkcji(Me.Button_F22, .FunctionStatus(22), .FunctionType(22))
            KolorFunkcji(Me.Button_F23, .FunctionStatus(23), .FunctionType(23))
            KolorFunkcji(Me.Button_F24, .FunctionStatus(24), .FunctionType(24))
            KolorFunkcji(Me.Button_F25, .FunctionStatus(25), .FunctionType(25))
            KolorFunkcji(Me.Button_F26, .FunctionStatus(26), .FunctionType(26))
            KolorFunkcji(Me.Button_F27, .FunctionStatus(27), .FunctionType(27))
            KolorFunkcji(Me.Button_F28, .FunctionStatus(28), .FunctionType(28))

            ' The stop button reuses the function coloring by posing as an OnOff function: red
            ' while EmergencyStop is set, yellow otherwise.
            KolorFunkcji(Me.Button_Stop, .EmergencyStop, Train.FunctionTypes.OnOff)

            ' Tooltips carry the function names and are set again on every refresh, so a renamed
            ' function shows up after the next change event.
            Me.ToolTip1.SetToolTip(Me.Button_F0, .FunctionName(0))
            Me.ToolTip1.SetToolTip(Me.Button_F1, .FunctionName(1))
            Me.ToolTip1.SetToolTip(Me.Button_F2, .FunctionName(2))
            Me.ToolTip1.SetToolTip(Me.Button_F3, .FunctionName(3))
            Me.ToolTip1.SetToolTip(Me.Button_F4, .FunctionName(4))
            Me.ToolTip1.SetToolTip(Me.Button_F5, .FunctionName(5))
            Me.ToolTip1.SetToolTip(Me.Button_F6, .FunctionName(6))
            Me.ToolTip1.SetToolTip(Me.Button_F7, .FunctionName(7))
            Me.ToolTip1.SetToolTip(Me.Button_F8, .FunctionName(8))
            Me.ToolTip1.SetToolTip(Me.Button_F9, .FunctionName(9))
            Me.ToolTip1.SetToolTip(Me.Button_F10, .FunctionName(10))
            Me.ToolTip1.SetToolTip(Me.Button_F11, .FunctionName(11))
            Me.ToolTip1.SetToolTip(Me.Button_F12, .FunctionName(12))
            Me.ToolTip1.SetToolTip(Me.Button_F13, .FunctionName(13))
            Me.ToolTip1.SetToolTip(Me.Button_F14, .FunctionName(14))
            Me.ToolTip1.SetToolTip(Me.Button_F15, .FunctionName(15))
            Me.ToolTip1.SetToolTip(Me.Button_F16, .FunctionName(16))
            Me.ToolTip1.SetToolTip(Me.Button_F17, .FunctionName(17))
            Me.ToolTip1.SetToolTip(Me.Button_F18, .FunctionName(18))
            Me.ToolTip1.SetToolTip(Me.Button_F19, .FunctionName(19))
            Me.ToolTip1.SetToolTip(Me.Button_F20, .FunctionName(20))
            Me.ToolTip1.SetToolTip(Me.Button_F21, .FunctionName(21))
            Me.ToolTip1.SetToolTip(Me.Button_F22, .FunctionName(22))
            Me.ToolTip1.SetToolTip(Me.Button_F23, .FunctionName(23))
            Me.ToolTip1.SetToolTip(Me.Button_F24, .FunctionName(24))
            Me.ToolTip1.SetToolTip(Me.Button_F25, .FunctionName(25))
            Me.ToolTip1.SetToolTip(Me.Button_F26, .FunctionName(26))
            Me.ToolTip1.SetToolTip(Me.Button_F27, .FunctionName(27))
            Me.ToolTip1.SetToolTip(Me.Button_F28, .FunctionName(28))

            ' Trackbar
            Try
                ' Blocks TrackBar_ValueChanged while Minimum, Maximum and Value are set here; the
                ' Finally clears the flag even when a setter throws, for example on a value
                ' outside the track bar's range, so user moves are not ignored afterwards.
                Me.m_TrackBar_ValueChanged_Blocked = True
                ' True throttle mode: the bar spans TrueThrottle_ValueMin to TrueThrottle_ValueMax
                ' and shows the throttle value, not the speed steps.
                If (.TrueThrottle_IsOn = True) Then
                    Me.TrackBar.TickStyle = TickStyle.Both
                    ' Tick spacing equals the size of the minimum: with ValueMin −10, ticks sit at
                    ' −10, 0, 10 and so on, so a negative minimum puts a tick on zero.
                    Me.TrackBar.TickFrequency = -.TrueThrottle_ValueMin
                    Me.TrackBar.Minimum = .TrueThrottle_ValueMin
                    Me.TrackBar.Maximum = .TrueThrottle_ValueMax
                    Me.TrackBar.Value = .TrueThrottle_Value

                    Dim TB_newColor As Color
                    ' Throttle color bands: above 0 green; −1 and 0 blend with the panel
                    ' background; −5 to −2 yellow; below −5 red. For example −3 shows yellow and
                    ' −8 red.
                    If (.TrueThrottle_Value > 0) Then
                        TB_newColor = Color.FromArgb(0, 255, 0)
                    ElseIf (Me.OurTrain.TrueThrottle_Value >= -1) Then
                        TB_newColor = Me.BackColor
                    ElseIf (Me.OurTrain.TrueThrottle_Value >= -5) Then
                        TB_newColor = Color.Yellow
                    Else
                        TB_newColor = Color.Red
                    End If
                    Me.TrackBar.BackColor = TB_newColor

                    ' The throttle label copies the bar's color; positive values are shown as the
                    ' percentage TrueThrottle_AccMaxSpeedPercent returns for them, zero and
                    ' negative ones as the plain number.
                    Me.Label_Throttle.BackColor = Me.TrackBar.BackColor
                    If (.TrueThrottle_Value > 0) Then
                        Me.Label_Throttle.Text = CStr(.TrueThrottle_AccMaxSpeedPercent(.TrueThrottle_Value)) & "%"
                    Else
                        Me.Label_Throttle.Text = CStr(.TrueThrottle_Value)
                    End If
                Else
                    ' Plain speed mode: 0 up to the train's SpeedMax for the current direction,
                    ' one tick per step.
                    Me.TrackBar.TickStyle = TickStyle.BottomRight
                    Me.TrackBar.TickFrequency = 1
                    Me.TrackBar.Minimum = 0
                    Me.TrackBar.Maximum = .SpeedMax(.DriveForward)

                    ' Speed is capped at the maximum, since a TrackBar rejects a Value above
                    ' Maximum with an exception.
                    If (.Speed > Me.TrackBar.Maximum) Then
                        Me.TrackBar.Value = Me.TrackBar.Maximum
                    Else
                        Me.TrackBar.Value = .Speed
                    End If

                    ' Outside true throttle the bar blends with the panel and the throttle label
                    ' is emptied.
                    Me.TrackBar.BackColor = Me.BackColor
                    Me.Label_Throttle.BackColor = Me.TrackBar.BackColor
                    Me.Label_Throttle.Text = ""
                End If

            Finally
                Me.m_TrackBar_ValueChanged_Blocked = False
            End Try

            ' Dystans
            Me.RefreshDistance(Nothing, Nothing)

        End With

    End Sub


    ''' <summary>
    ''' Writes the speed and distance line and the three fuel bars. It is attached directly to
    ''' AfterDistanceFuelCSpeedChangedEvent, so these parts update without a full refresh, and
    ''' RefreshLoc also calls it at its end. Exceptions are logged through the train's engine with
    ''' the prefix "LocDistance: " instead of being shown in a message box.
    ''' </summary>
    Private Sub RefreshDistance(ByVal sender As Object, ByVal arg As EventArgs)
        ' Dystans
        Try
            With Me.OurTrain
                ' When both distances are shown, the text is packed without spaces after the
                ' colons and the two distances are separated by a comma.
                Dim sb As New StringBuilder, DoubleLine As Boolean = False
                If (.DistanceShow = True AndAlso .Distance2Show = True) Then DoubleLine = True
                sb.Append("km/h:")
                If (Not DoubleLine) Then sb.Append(" ")
                ' Speed in km/h is converted from CurrentSpeed28; the second argument is True when
                ' driving in reverse.
                sb.AppendFormat("{0}", .Predkosc282PredkoscKmH(.CurrentSpeed28, Not .DriveForward))
                If (Not DoubleLine) Then sb.Append(" ")
                ' Worked examples with speed 30, distance 12.4 and second distance 3.456: only the
                ' first distance gives "km/h: 30  km: 12"; both give "km/h:30 km:12, km:3.46". The
                ' decimal separator follows the current culture.
                If (.DistanceShow = True) Then
                    If (sb.Length > 0) Then sb.Append(" ")
                    sb.Append("km:")
                    If (Not DoubleLine) Then sb.Append(" ")
                    ' f0 rounds the first distance to whole units, while f2 keeps two decimals for
                    ' the second.
                    sb.AppendFormat("{0:f0}", .DistanceRealKm)
                End If
                If (DoubleLine) Then
                    sb.Append(",")
                    If (Not DoubleLine) Then sb.Append(" ")
                End If
                If (.Distance2Show = True) Then
                    If (sb.Length > 0) Then sb.Append(" ")
                    sb.Append("km:")
                    If (Not DoubleLine) Then sb.Append(" ")
                    sb.AppendFormat("{0:f2}", .Distance2RealKm)
                End If
                Me.Label_Distance.Text = sb.ToString

                ' Each fuel bar takes its color and prefix from the train on every call; the fill
                ' and tooltip are only recomputed when the start capacity is nonzero, which also
                ' keeps the division away from zero.
                Me.Coal_ProgressBar.DrawingColor = .CoalColor
                Me.Coal_ProgressBar.Prefix = .CoalAltPrefix
                ' Fill is the current capacity as a percentage of the start capacity, capped at
                ' 100 when refilled above the start: 45 of 60 gives 75. CInt rounds to the nearest
                ' integer, halves going to the even number.
                If (.CoalStartCapacity <> 0) Then
                    Me.ToolTip1.SetToolTip(Me.Coal_ProgressBar, .CoalCurrentCapacity().ToString("0.##"))
                    If (.CoalCurrentCapacity() > .CoalStartCapacity) Then
                        Me.Coal_ProgressBar.Value = 100
                    Else
                        Me.Coal_ProgressBar.Value = CInt(.CoalCurrentCapacity() / .CoalStartCapacity * 100)
                    End If
                    ' Background warns on low fuel: white above 10 percent, yellow from 1 to 10,
                    ' red at 0.
                    If (Me.Coal_ProgressBar.Value > 10) Then
                        Me.Coal_ProgressBar.BackColor = Color.White
                    ElseIf (Me.Coal_ProgressBar.Value <> 0) Then
                        Me.Coal_ProgressBar.BackColor = Color.Yellow
                    Else
                        Me.Coal_ProgressBar.BackColor = Color.Red
                    End If
                End If

                ' Water follows exactly the same rules as coal.
                Me.Water_ProgressBar.DrawingColor = .WaterColor
                Me.Water_ProgressBar.Prefix = .WaterAltPrefix
                If (.WaterStartCapacity <> 0) Then
                    Me.ToolTip1.SetToolTip(Me.Water_ProgressBar, .WaterCurrentCapacity().ToString("0.##"))
                    If (.WaterCurrentCapacity() > .WaterStartCapacity) Then
                        Me.Water_ProgressBar.Value = 100
                    Else
                        Me.Water_ProgressBar.Value = CInt(.WaterCurrentCapacity() / .WaterStartCapacity * 100)
                    End If
                    If (Me.Water_ProgressBar.Value > 10) Then
                        Me.Water_ProgressBar.BackColor = Color.White
                    ElseIf (Me.Water_ProgressBar.Value <> 0) Then
                        Me.Water_ProgressBar.BackColor = Color.Yellow
                    Else
                        Me.Water_ProgressBar.BackColor = Color.Red
                    End If
                End If

                ' Oil follows exactly the same rules as coal.
                Me.Oil_ProgressBar.DrawingColor = .OilColor
                Me.Oil_ProgressBar.Prefix = .OilAltPrefix
                If (.OilStartCapacity <> 0) Then
                    Me.ToolTip1.SetToolTip(Me.Oil_ProgressBar, .OilCurrentCapacity().ToString("0.##"))
                    If (.OilCurrentCapacity() > .OilStartCapacity) Then
                        Me.Oil_ProgressBar.Value = 100
                    Else
                        Me.Oil_ProgressBar.Value = CInt(.OilCurrentCapacity() / .OilStartCapacity * 100)
                    End If
                    If (Me.Oil_ProgressBar.Value > 10) Then
                        Me.Oil_ProgressBar.BackColor = Color.White
                    ElseIf (Me.Oil_ProgressBar.Value <> 0) Then
                        Me.Oil_ProgressBar.BackColor = Color.Yellow
                    Else
                        Me.Oil_ProgressBar.BackColor = Color.Red
                    End If
                End If
            End With
        Catch ex As Exception
            ' Logging goes through the train's engine, so nothing is logged when OurTrain is
            ' Nothing.
            If (Me.OurTrain IsNot Nothing) Then Me.OurTrain.Engine.Log_Exception(ex, "LocDistance: ")
        End Try
    End Sub


    ''' <summary>
    ''' Coloring rule for one function button: default color when the function is absent (Brak), red
    ''' when on, yellow when off. It reads no panel state, which is why it can be Shared.
    ''' </summary>
    Shared Sub KolorFunkcji(ByVal btn As Button, ByVal stan As Boolean, ByVal rodzaj As Train.FunctionTypes)
        Dim newColor As Color
        If (rodzaj = Train.FunctionTypes.Brak) Then
            newColor = SystemColors.Control
        Else
            If (stan = True) Then
                newColor = Color.Red
            Else
                newColor = Color.Yellow
            End If
        End If
        btn.BackColor = newColor
    End Sub

#End Region

#Region "Obsługa klawiszy"

    ''' <summary>
    ''' Each click handler passes the function number and its change group: F0–F4 Func0to4, F5–F8
    ''' Func5to8, F9–F12 Func9to12, F13–F20 Func13to20, F21–F28 Func21to28. The mouse and key
    ''' handlers further down use the same pairing.
    ''' </summary>
    Private Sub Button_F0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F0.Click
        Me.Funkcja_Click(0, Train.SendChanges_Flags.Func0to4)
    End Sub
    Private Sub Button_F1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F1.Click
        Me.Funkcja_Click(1, Train.SendChanges_Flags.Func0to4)
    End Sub
    Private Sub Button_F2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F2.Click
        Me.Funkcja_Click(2, Train.SendChanges_Flags.Func0to4)
    End Sub
    Private Sub Button_F3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F3.Click
        Me.Funkcja_Click(3, Train.SendChanges_Flags.Func0to4)
    End Sub
    Private Sub Button_F4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F4.Click
        Me.Funkcja_Click(4, Train.SendChanges_Flags.Func0to4)
    End Sub
    Private Sub Button_F5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F5.Click
        Me.Funkcja_Click(5, Train.SendChanges_Flags.Func5to8)
    End Sub
    Private Sub Button_F6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F6.Click
        Me.Funkcja_Click(6, Train.SendChanges_Flags.Func5to8)
    End Sub
    Private Sub Button_F7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F7.Click
        Me.Funkcja_Click(7, Train.SendChanges_Flags.Func5to8)
    End Sub
    Private Sub Button_F8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F8.Click
        Me.Funkcja_Click(8, Train.SendChanges_Flags.Func5to8)
    End Sub
    Private Sub Button_F9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F9.Click
        Me.Funkcja_Click(9, Train.SendChanges_Flags.Func9to12)
    End Sub
    Private Sub Button_F10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F10.Click
        Me.Funkcja_Click(10, Train.SendChanges_Flags.Func9to12)
    End Sub
    Private Sub Button_F11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F11.Click
        Me.Funkcja_Click(11, Train.SendChanges_Flags.Func9to12)
    End Sub
    Private Sub Button_F12_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F12.Click
        Me.Funkcja_Click(12, Train.SendChanges_Flags.Func9to12)
    End Sub
    ''' <summary>
    ''' F13 opens the Func13to20 group, which runs to F20.
    ''' </summary>
    Private Sub Button_F13_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F13.Click
        Me.Funkcja_Click(13, Train.SendChanges_Flags.Func13to20)
    End Sub
    Private Sub Button_F14_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F14.Click
        Me.Funkcja_Click(14, Train.SendChanges_Flags.Func13to20)
    End Sub
    Private Sub Button_F15_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F15.Click
        Me.Funkcja_Click(15, Train.SendChanges_Flags.Func13to20)
    End Sub
    Private Sub Button_F16_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F16.Click
        Me.Funkcja_Click(16, Train.SendChanges_Flags.Func13to20)
    End Sub
    Private Sub Button_F17_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F17.Click
        Me.Funkcja_Click(17, Train.SendChanges_Flags.Func13to20)
    End Sub
    Private Sub Button_F18_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F18.Click
        Me.Funkcja_Click(18, Train.SendChanges_Flags.Func13to20)
    End Sub
    Private Sub Button_F19_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F19.Click
        Me.Funkcja_Click(19, Train.SendChanges_Flags.Func13to20)
    End Sub
    Private Sub Button_F20_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F20.Click
        Me.Funkcja_Click(20, Train.SendChanges_Flags.Func13to20)
    End Sub
    ''' <summary>
    ''' F21 opens the last group, Func21to28, which runs to F28.
    ''' </summary>
    Private Sub Button_F21_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F21.Click
        Me.Funkcja_Click(21, Train.SendChanges_Flags.Func21to28)
    End Sub
    Private Sub Button_F22_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F22.Click
        Me.Funkcja_Click(22, Train.SendChanges_Flags.Func21to28)
    End Sub
    Private Sub Button_F23_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F23.Click
        Me.Funkcja_Click(23, Train.SendChanges_Flags.Func21to28)
    End Sub
    Private Sub Button_F24_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F24.Click
        Me.Funkcja_Click(24, Train.SendChanges_Flags.Func21to28)
    End Sub
    Private Sub Button_F25_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F25.Click
        Me.Funkcja_Click(25, Train.SendChanges_Flags.Func21to28)
    End Sub
    Private Sub Button_F26_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F26.Click
        Me.Funkcja_Click(26, Train.SendChanges_Flags.Func21to28)
    End Sub
    Private Sub Button_F27_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F27.Click
        Me.Funkcja_Click(27, Train.SendChanges_Flags.Func21to28)
    End Sub
    Private Sub Button_F28_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_F28.Click
        Me.Funkcja_Click(28, Train.SendChanges_Flags.Func21to28)
    End Sub

    ''' <summary>
    ''' Toggles an OnOff function on click and sends it with the given group and no end-of-job
    ''' callback. Momentary functions are left alone here; they are switched by press and release
    ''' through Funkcja_WlaczWylacz. Nothing happens without a train or SystemDCC, and errors are
    ''' shown in a message box.
    ''' </summary>
    Sub Funkcja_Click(ByVal Nr As Integer, ByVal Grupa As Train.SendChanges_Flags)
        Try
            If (Me.OurTrain Is Nothing) Then Exit Sub
            If (Me.OurTrain.SystemDCC Is Nothing) Then Exit Sub
            With Me.OurTrain
                ' Update(True) is called before the status is read and changed, as in every
                ' command path of this panel.
                .Update(True)
                If (.FunctionType(Nr) = Train.FunctionTypes.OnOff AndAlso .FunctionStatus(Nr) <> Not .FunctionStatus(Nr)) Then   ' function is ON/OFF?
                    .FunctionStatus(Nr) = Not .FunctionStatus(Nr)
                    .SendLocChanges(Grupa, Nothing, Nothing)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a momentary function on (Wlacz True) or off, sending only when the stored status
    ''' differs, so auto-repeated key-down events while a key is held send once. Returns True
    ''' whenever the function is momentary, even when nothing was sent, and False for other types, a
    ''' missing train or DCC system, or an exception; Button_OnKey uses the result to mark the key
    ''' handled.
    ''' </summary>
    Function Funkcja_WlaczWylacz(ByVal Nr As Integer, ByVal Grupa As Train.SendChanges_Flags, ByVal Wlacz As Boolean) As Boolean
        Dim ret As Boolean = False
        Try
            If (Me.OurTrain Is Nothing) Then ret = False : Return ret
            If (Me.OurTrain.SystemDCC Is Nothing) Then ret = False : Return ret
            With Me.OurTrain
                .Update(True)
                If (.FunctionType(Nr) = Train.FunctionTypes.Momentalna) Then    ' Sprawdzamy czy to na pewno kontakt, ale to jest w sumie nie potrzebne
                    If (.FunctionStatus(Nr) <> Wlacz) Then   ' only when really need to SEND
                        .FunctionStatus(Nr) = Wlacz
                        ' The end-of-job callback is built with the engine's SynchContx and
                        ' reports a failed send through CheckCallback.
                        .SendLocChanges(Grupa, New EndOfJobCallback(AddressOf Me.CheckCallback, Me.OurTrain.Engine.SynchContx), Nothing)
                    End If
                    ret = True
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Each click flips EmergencyStop and sends it with a CheckCallback callback; errors raised
    ''' here go to a message box.
    ''' </summary>
    Private Sub Button_Stop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Stop.Click
        Try
            If (Me.OurTrain Is Nothing) Then Exit Sub
            If (Me.OurTrain.SystemDCC Is Nothing) Then Exit Sub
            With Me.OurTrain
                .Update(True)
                .EmergencyStop = Not .EmergencyStop
                .SendLocChanges(Train.SendChanges_Flags.EmergencyStop, New EndOfJobCallback(AddressOf Me.CheckCallback, Me.OurTrain.Engine.SynchContx), Nothing)
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Switches to reverse only when the train currently drives forward, so clicking the already
    ''' active direction sends nothing.
    ''' </summary>
    Private Sub Button_WTyl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_WTyl.Click
        Try
            If (Me.OurTrain Is Nothing) Then Exit Sub
            If (Me.OurTrain.SystemDCC Is Nothing) Then Exit Sub
            With Me.OurTrain
                .Update(True)
                If (.DriveForward = True) Then
                    .DriveForward = False
                    .SendLocChanges(Train.SendChanges_Flags.Direction, New EndOfJobCallback(AddressOf Me.CheckCallback, Me.OurTrain.Engine.SynchContx), Nothing)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of Button_WTyl_Click: switches to forward only when currently reversing.
    ''' </summary>
    Private Sub Button_WPrzod_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_WPrzod.Click
        Try
            If (Me.OurTrain Is Nothing) Then Exit Sub
            If (Me.OurTrain.SystemDCC Is Nothing) Then Exit Sub
            With Me.OurTrain
                .Update(True)
                If (.DriveForward = False) Then
                    .DriveForward = True
                    .SendLocChanges(Train.SendChanges_Flags.Direction, New EndOfJobCallback(AddressOf Me.CheckCallback, Me.OurTrain.Engine.SynchContx), Nothing)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ' Dzieki temu dodajemy intelligence dla throttle
    Private m_TrackBar_ValueChanged_Blocked As Boolean
    ''' <summary>
    ''' Turns track bar moves into train changes. In true throttle mode the value is stored in
    ''' TrueThrottle_Value and the panel is refreshed, with nothing sent from here; otherwise the
    ''' bar value becomes the speed and is sent only if it differs. The keyboard handlers that set
    ''' TrackBar.Value reach the train through this handler too.
    ''' </summary>
    Private Sub TrackBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBar.ValueChanged
        Try
            If (Me.OurTrain Is Nothing) Then Exit Sub
            If (Me.OurTrain.SystemDCC Is Nothing) Then Exit Sub

            ' Set by RefreshLoc for the whole of its track bar update; without this check every
            ' assignment there would be sent as a new speed.
            If (Me.m_TrackBar_ValueChanged_Blocked = True) Then Exit Sub

            With Me.OurTrain
                If (.TrueThrottle_IsOn = True) Then
                    .TrueThrottle_Value = Me.TrackBar.Value
                    ' RefreshLoc recolors the bar and throttle label for the new value; its own
                    ' track bar updates are blocked, so this does not recurse.
                    Me.RefreshLoc()
                Else
                    .Update(True)
                    If (.Speed <> Me.TrackBar.Value) Then       'only when really need to SEND
                        .Speed = Me.TrackBar.Value
                        .SendLocChanges(Train.SendChanges_Flags.Speed, New EndOfJobCallback(AddressOf Me.CheckCallback, Me.OurTrain.Engine.SynchContx), Nothing)
                    End If
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Zero means the throttle minimum in true throttle mode and speed 0 otherwise; speed 0 is sent
    ''' only when the speed is not already 0.
    ''' </summary>
    Private Sub Button_Zero_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Zero.Click
        Try
            If (Me.OurTrain Is Nothing) Then Exit Sub
            If (Me.OurTrain.SystemDCC Is Nothing) Then Exit Sub

            With Me.OurTrain
                If (.TrueThrottle_IsOn = True) Then
                    .TrueThrottle_Value = .TrueThrottle_ValueMin
                    Me.RefreshLoc()
                Else
                    .Update(True)
                    If (.Speed <> 0) Then       'only when really need to SEND
                        .Speed = 0
                        .SendLocChanges(Train.SendChanges_Flags.Speed, New EndOfJobCallback(AddressOf Me.CheckCallback, Me.OurTrain.Engine.SynchContx), Nothing)
                    End If
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region

#Region "przycisk myszki puszczony"
    ''' <summary>
    ''' A mouse release on the panel itself calls Update(True) on the train before the base
    ''' handling; errors go to a message box and the base handler still runs.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        ' updatujemy predkosc (moze sie zmienil predkosciomierz?)
        Try
            If (Me.OurTrain Is Nothing) Then Exit Sub
            If (Me.OurTrain.SystemDCC Is Nothing) Then Exit Sub
            ' go through dll class - update thriu train
            Me.OurTrain.Update(True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
        MyBase.OnMouseUp(e)
    End Sub
#End Region

#Region "Rozne zdarzenia - z innych, w celu przesyłania ole ole"

    ''' <summary>
    ''' Key events reaching the panel are first offered to the containing form when it is a
    ''' Form_Start; the base handler runs only if that form left e.Handled False.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim frm As Form = Me.FindForm
        If (TypeOf frm Is Form_Start) Then CType(frm, Form_Start).OnKeyDown_Wykonaj(e)
        If (e.Handled() = False) Then MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>
    ''' Same hand-off as OnKeyDown, for key releases.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim frm As Form = Me.FindForm
        If (TypeOf frm Is Form_Start) Then CType(frm, Form_Start).OnKeyUp_Wykonaj(e)
        If (e.Handled() = False) Then MyBase.OnKeyUp(e)
    End Sub

    ''' <summary>
    ''' Same hand-off as OnKeyDown, for character input.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        Dim frm As Form = Me.FindForm
        If (TypeOf frm Is Form_Start) Then CType(frm, Form_Start).OnKeyPress_Wykonaj(e)
        If (e.Handled() = False) Then MyBase.OnKeyPress(e)
    End Sub

    ''' <summary>
    ''' Dialog keys such as Tab, arrows, Enter and Escape are first offered to a containing
    ''' Form_Start; ok stays False for any other form, so the base processing runs.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim ok As Boolean
        Dim frm As Form = Me.FindForm
        If (TypeOf frm Is Form_Start) Then
            ok = CType(frm, Form_Start).ProcessDialogKey_Wykonaj(keyData)
        End If
        If (ok = True) Then
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
#End Region

#Region "Obsluga klawiatury - przekazywana z innych dla jednego traina"
    ''' <summary>
    ''' Keyboard command map for this train, taking key events from outside. Home, End, the arrows
    ''' and PageUp/PageDown only move the track bar, so its ValueChanged handler does the sending.
    ''' Ctrl+digit picks functions 10–19; numpad digits without Ctrl press momentary functions 0–9;
    ''' Backspace or Delete flips direction; Insert flips the emergency stop. OnKeyUp_Wykonaj
    ''' releases what is pressed here.
    ''' </summary>
    Sub OnKeyDown_Wykonaj(ByVal e As KeyEventArgs)
        ' thru window (if any) going to this class
        If Me.OurTrain Is Nothing Then Exit Sub
        If (Me.OurTrain.SystemDCC Is Nothing) Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Home
                With Me.OurTrain
                    ' Home sets 0, which in true throttle mode is not the minimum when
                    ' TrueThrottle_ValueMin is negative.
                    Me.TrackBar.Value = 0
                    e.Handled = True
                End With
            Case Keys.End
                With Me.OurTrain
                    Me.TrackBar.Value = Me.TrackBar.Maximum
                    e.Handled = True
                End With
            Case Keys.PageDown
                ' PgUpPgDownSwap exchanges which key makes the bigger step up and which the step
                ' down.
                If (Me.OurTrain.Engine.Parameters.PgUpPgDownSwap = False) Then
                    Me.PgDown_Wykonaj()
                Else
                    Me.PgUp_Wykonaj()
                End If
                e.Handled = True
            Case Keys.PageUp
                If (Me.OurTrain.Engine.Parameters.PgUpPgDownSwap = False) Then
                    Me.PgUp_Wykonaj()
                Else
                    Me.PgDown_Wykonaj()
                End If
                e.Handled = True
            Case Keys.Right
                With Me.OurTrain
                    If (Me.TrackBar.Value < Me.TrackBar.Maximum) Then Me.TrackBar.Value += 1
                    e.Handled = True
                End With
            Case Keys.Left
                With Me.OurTrain
                    If (Me.TrackBar.Value > Me.TrackBar.Minimum) Then Me.TrackBar.Value -= 1
                    e.Handled = True
                End With
            ' Ctrl+0 to Ctrl+2 on the top row map to functions 10–12 (key offset plus 10) in group
            ' Func9to12; momentary ones are pressed, other types toggled.
            Case Keys.D0 To Keys.D2
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.D0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func9to12, True)
                        e.Handled = True
                    Else
                        Me.Funkcja_Click(nr, Train.SendChanges_Flags.Func9to12)
                        e.Handled = True
                    End If
                End If

            ' Ctrl+3 to Ctrl+9 map to functions 13–19 in group Func13to20, e.g. Ctrl+7 gives 17.
            Case Keys.D3 To Keys.D9
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.D0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func13to20, True)
                        e.Handled = True
                    Else
                        Me.Funkcja_Click(nr, Train.SendChanges_Flags.Func13to20)
                        e.Handled = True
                    End If
                End If

            ' Numpad with Ctrl uses the same plus-10 mapping as the top row, here 10–12; without
            ' Ctrl only a momentary function 0–2 is pressed, and other types are left unhandled.
            Case Keys.NumPad0 To Keys.NumPad2
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func9to12, True)
                        e.Handled = True
                    Else
                        Me.Funkcja_Click(nr, Train.SendChanges_Flags.Func9to12)
                        e.Handled = True
                    End If
                Else
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0)
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func0to4, True)
                        e.Handled = True
                    End If
                End If
            ' NumPad3 and NumPad4: Ctrl gives 13–14 in Func13to20, plain gives momentary 3–4 in
            ' Func0to4.
            Case Keys.NumPad3 To Keys.NumPad4
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func13to20, True)
                        e.Handled = True
                    Else
                        Me.Funkcja_Click(nr, Train.SendChanges_Flags.Func13to20)
                        e.Handled = True
                    End If
                Else
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0)
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func0to4, True)
                        e.Handled = True
                    End If
                End If
            ' NumPad5 to NumPad8: Ctrl gives 15–18 in Func13to20, plain gives momentary 5–8 in
            ' Func5to8.
            Case Keys.NumPad5 To Keys.NumPad8
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func13to20, True)
                        e.Handled = True
                    Else
                        Me.Funkcja_Click(nr, Train.SendChanges_Flags.Func13to20)
                        e.Handled = True
                    End If
                Else
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0)
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func5to8, True)
                        e.Handled = True
                    End If
                End If
            ' NumPad9: Ctrl gives 19 in Func13to20, plain gives momentary 9 in Func9to12.
            Case Keys.NumPad9
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func13to20, True)
                        e.Handled = True
                    Else
                        Me.Funkcja_Click(nr, Train.SendChanges_Flags.Func13to20)
                        e.Handled = True
                    End If
                Else
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0)
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func9to12, True)
                        e.Handled = True
                    End If
                End If
            ' Backspace and Delete flip the direction and send it, unlike the direction buttons,
            ' which only switch to the other side.
            Case Keys.Back, Keys.Delete
                With Me.OurTrain
                    .Update(True)
                    .DriveForward = Not .DriveForward
                    .SendLocChanges(Train.SendChanges_Flags.Direction, New EndOfJobCallback(AddressOf Me.CheckCallback, Me.OurTrain.Engine.SynchContx), Nothing)
                    e.Handled = True
                End With
            ' Insert flips the emergency stop exactly like the stop button.
            Case Keys.Insert
                With Me.OurTrain
                    .Update(True)
                    .EmergencyStop = Not .EmergencyStop
                    .SendLocChanges(Train.SendChanges_Flags.EmergencyStop, New EndOfJobCallback(AddressOf Me.CheckCallback, Me.OurTrain.Engine.SynchContx), Nothing)
                    e.Handled = True
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Moves the track bar one big step toward its minimum: 4 in true throttle mode, 16 with 128
    ''' speed steps, 8 otherwise, clamped to Minimum. Setting Value triggers TrackBar_ValueChanged,
    ''' which sends the change.
    ''' </summary>
    Private Sub PgUp_Wykonaj()
        With Me.OurTrain
            Dim NewValue As Integer = Me.TrackBar.Value

            If (.TrueThrottle_IsOn = True) Then
                NewValue -= 4
            Else
                If (.SpeedStepsType = Train.SpeedStepsTypes.SpeedSteps128) Then
                    NewValue -= 16
                Else
                    NewValue -= 8
                End If
            End If

            If (NewValue < Me.TrackBar.Minimum) Then NewValue = Me.TrackBar.Minimum
            ' The sign product is negative only when old and new values lie on opposite sides of
            ' zero, so a step stops at 0 first: from 2 in throttle mode, 2 − 4 = −2 becomes 0, and
            ' the next press goes to −4.
            If (Math.Sign(Me.TrackBar.Value) * Math.Sign(NewValue) < 0) Then NewValue = 0

            Me.TrackBar.Value = NewValue
        End With
    End Sub

    ''' <summary>
    ''' Opposite of PgUp_Wykonaj: one big step toward Maximum, clamped, and stopping at 0 when it
    ''' would cross zero; with 128 steps, 40 becomes 56.
    ''' </summary>
    Private Sub PgDown_Wykonaj()
        With Me.OurTrain
            Dim NewValue As Integer = Me.TrackBar.Value

            If (.TrueThrottle_IsOn = True) Then
                NewValue += 4
            Else
                If (.SpeedStepsType = Train.SpeedStepsTypes.SpeedSteps128) Then
                    NewValue += 16
                Else
                    NewValue += 8
                End If
            End If

            If (NewValue > Me.TrackBar.Maximum) Then NewValue = Me.TrackBar.Maximum
            If (Math.Sign(Me.TrackBar.Value) * Math.Sign(NewValue) < 0) Then NewValue = 0

            Me.TrackBar.Value = NewValue
        End With
    End Sub

    ''' <summary>
    ''' Releases the momentary functions pressed in OnKeyDown_Wykonaj with the same key-to-function
    ''' mapping, switching each off; toggled functions need no release handling.
    ''' </summary>
    Sub OnKeyUp_Wykonaj(ByVal e As KeyEventArgs)
        ' thru window (if any) going to this class
        If (Me.OurTrain Is Nothing) Then Exit Sub
        If (Me.OurTrain.SystemDCC Is Nothing) Then Exit Sub
        Select Case e.KeyCode
            Case Keys.D0 To Keys.D2
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.D0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func9to12, False)
                        e.Handled = True
                    End If
                End If
            Case Keys.D3 To Keys.D9
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.D0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func13to20, False)
                        e.Handled = True
                    End If
                End If
            Case Keys.NumPad0 To Keys.NumPad2
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func9to12, False)
                        e.Handled = True
                    End If
                Else
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0)
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func0to4, False)
                        e.Handled = True
                    End If
                End If
            Case Keys.NumPad3 To Keys.NumPad4
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func13to20, False)
                        e.Handled = True
                    End If
                Else
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0)
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func0to4, False)
                        e.Handled = True
                    End If
                End If
            Case Keys.NumPad5 To Keys.NumPad8
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func13to20, False)
                        e.Handled = True
                    End If
                Else
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0)
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func5to8, False)
                        e.Handled = True
                    End If
                End If
            Case Keys.NumPad9
                If (e.Control = True) Then
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0) + 10
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func13to20, False)
                        e.Handled = True
                    End If
                Else
                    Dim nr As Integer = CInt(e.KeyCode - Keys.NumPad0)
                    If (Me.OurTrain.FunctionType(nr) = Train.FunctionTypes.Momentalna) Then
                        Me.Funkcja_WlaczWylacz(nr, Train.SendChanges_Flags.Func9to12, False)
                        e.Handled = True
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Character keys: digits toggle functions 0–9 through Funkcja_Click, where momentary functions
    ''' are ignored; '*' flips direction, '/' flips the emergency stop, and '+', '=' and '-' move
    ''' the track bar by one step.
    ''' </summary>
    Sub OnKeyPress_Wykonaj(ByVal e As KeyPressEventArgs)
        ' thru window (if any) going to this class
        If Me.OurTrain Is Nothing Then Exit Sub
        If (Me.OurTrain.SystemDCC Is Nothing) Then Exit Sub
        Select Case e.KeyChar
            ' These punctuation characters match a case with no action, so they leave the Select
            ' with e.Handled still False.
            Case ","c, "."c, ";"c, ":"c, "<"c

            Case "0"c To "4"c
                ' The function number is the character's code minus that of '0': '3' gives 3.
                Me.Funkcja_Click(Asc(e.KeyChar) - Asc("0"), Train.SendChanges_Flags.Func0to4)
                e.Handled = True

            Case "5"c To "8"c
                Me.Funkcja_Click(Asc(e.KeyChar) - Asc("0"), Train.SendChanges_Flags.Func5to8)
                e.Handled = True

            Case "9"c
                Me.Funkcja_Click(Asc(e.KeyChar) - Asc("0"), Train.SendChanges_Flags.Func9to12)
                e.Handled = True

            Case "*"c    ' zmiana kierunku
                With Me.OurTrain
                    .Update(True)
                    .DriveForward = Not .DriveForward
                    .SendLocChanges(Train.SendChanges_Flags.Direction, New EndOfJobCallback(AddressOf Me.CheckCallback, Me.OurTrain.Engine.SynchContx), Nothing)
                    e.Handled = True
                End With

            Case "/"c

                With Me.OurTrain
                    .Update(True)
                    .EmergencyStop = Not .EmergencyStop
                    .SendLocChanges(Train.SendChanges_Flags.EmergencyStop, New EndOfJobCallback(AddressOf Me.CheckCallback, Me.OurTrain.Engine.SynchContx), Nothing)
                    e.Handled = True
                End With

            Case "+"c, "="c
                With Me.OurTrain
                    If (Me.TrackBar.Value < Me.TrackBar.Maximum) Then Me.TrackBar.Value += 1
                    e.Handled = True
                End With

            Case "-"c
                With Me.OurTrain
                    If (Me.TrackBar.Value > Me.TrackBar.Minimum) Then Me.TrackBar.Value -= 1
                    e.Handled = True
                End With

        End Select
    End Sub
#End Region

#Region "Buttony wysyla informacje o myszce i klawiaturze"
    ''' <summary>
    ''' Mouse press and release on a function button switch a momentary function on and off, so it
    ''' stays on only while the button is held; for other types Funkcja_WlaczWylacz does nothing and
    ''' the Click handler toggles instead.
    ''' </summary>
    Private Sub Button_OnMouse(ByVal Nr As Integer, ByVal Grupa As Train.SendChanges_Flags, ByVal Down As Boolean, ByVal e As MouseEventArgs)
        Me.Funkcja_WlaczWylacz(Nr, Grupa, Down)
    End Sub

    ''' <summary>
    ''' Space pressed and released on a focused function button acts like the mouse press and
    ''' release; e.Handled is set only when the function is momentary, so other functions keep the
    ''' button's normal Space handling.
    ''' </summary>
    Private Sub Button_OnKey(ByVal nr As Integer, ByVal Grupa As Train.SendChanges_Flags, ByVal Down As Boolean, ByVal e As KeyEventArgs)
        If (e.KeyCode = Keys.Space) Then
            If (Me.Funkcja_WlaczWylacz(nr, Grupa, Down) = True) Then e.Handled = True
        End If
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F0_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F0.MouseDown
        ' F0 through F28 each route MouseDown, MouseUp, KeyDown and KeyUp to the shared helpers
        ' with the same function number and group as their Click handler.
        Me.Button_OnMouse(0, Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F0_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F0.MouseUp
        Me.Button_OnMouse(0, Train.SendChanges_Flags.Func0to4, False, e)
    End Sub
    Private Sub Button_F0_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F0.KeyDown
        Me.Button_OnKey(0, Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F0_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F0.KeyUp
        Me.Button_OnKey(0, Train.SendChanges_Flags.Func0to4, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F1.MouseDown
        Me.Button_OnMouse(1, Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F1.MouseUp
        Me.Button_OnMouse(1, Train.SendChanges_Flags.Func0to4, False, e)
    End Sub
    Private Sub Button_F1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F1.KeyDown
        Me.Button_OnKey(1, Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F1_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F1.KeyUp
        Me.Button_OnKey(1, Train.SendChanges_Flags.Func0to4, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F2_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F2.MouseDown
        Me.Button_OnMouse(2, Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F2_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F2.MouseUp
        Me.Button_OnMouse(2, Train.SendChanges_Flags.Func0to4, False, e)
    End Sub
    Private Sub Button_F2_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F2.KeyDown
        Me.Button_OnKey(2, Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F2_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F2.KeyUp
        Me.Button_OnKey(2, Train.SendChanges_Flags.Func0to4, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F3_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F3.MouseDown
        Me.Button_OnMouse(3, Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F3_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F3.MouseUp
        Me.Button_OnMouse(3, Train.SendChanges_Flags.Func0to4, False, e)
    End Sub
    Private Sub Button_F3_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F3.KeyDown
        Me.Button_OnKey(3, Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F3_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F3.KeyUp
        Me.Button_OnKey(3, Train.SendChanges_Flags.Func0to4, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F4_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F4.MouseDown
        Me.Button_OnMouse(4, Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F4_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F4.MouseUp
        Me.Button_OnMouse(4, Train.SendChanges_Flags.Func0to4, False, e)
    End Sub
    Private Sub Button_F4_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F4.KeyDown
        Me.Button_OnKey(4, Train.SendChanges_Flags.Func0to4, True, e)
    End Sub
    Private Sub Button_F4_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F4.KeyUp
        Me.Button_OnKey(4, Train.SendChanges_Flags.Func0to4, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F5_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F5.MouseDown
        ' From F5 the group is Func5to8, matching Button_F5_Click.
        Me.Button_OnMouse(5, Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F5_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F5.MouseUp
        Me.Button_OnMouse(5, Train.SendChanges_Flags.Func5to8, False, e)
    End Sub
    Private Sub Button_F5_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F5.KeyDown
        Me.Button_OnKey(5, Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F5_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F5.KeyUp
        Me.Button_OnKey(5, Train.SendChanges_Flags.Func5to8, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F6_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F6.MouseDown
        Me.Button_OnMouse(6, Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F6_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F6.MouseUp
        Me.Button_OnMouse(6, Train.SendChanges_Flags.Func5to8, False, e)
    End Sub
    Private Sub Button_F6_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F6.KeyDown
        Me.Button_OnKey(6, Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F6_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F6.KeyUp
        Me.Button_OnKey(6, Train.SendChanges_Flags.Func5to8, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F7_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F7.MouseDown
        Me.Button_OnMouse(7, Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F7_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F7.MouseUp
        Me.Button_OnMouse(7, Train.SendChanges_Flags.Func5to8, False, e)
    End Sub
    Private Sub Button_F7_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F7.KeyDown
        Me.Button_OnKey(7, Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F7_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F7.KeyUp
        Me.Button_OnKey(7, Train.SendChanges_Flags.Func5to8, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F8_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F8.MouseDown
        Me.Button_OnMouse(8, Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F8_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F8.MouseUp
        Me.Button_OnMouse(8, Train.SendChanges_Flags.Func5to8, False, e)
    End Sub
    Private Sub Button_F8_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F8.KeyDown
        Me.Button_OnKey(8, Train.SendChanges_Flags.Func5to8, True, e)
    End Sub
    Private Sub Button_F8_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F8.KeyUp
        Me.Button_OnKey(8, Train.SendChanges_Flags.Func5to8, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F9_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F9.MouseDown
        ' From F9 the group is Func9to12, matching Button_F9_Click.
        Me.Button_OnMouse(9, Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F9_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F9.MouseUp
        Me.Button_OnMouse(9, Train.SendChanges_Flags.Func9to12, False, e)
    End Sub
    Private Sub Button_F9_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F9.KeyDown
        Me.Button_OnKey(9, Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F9_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F9.KeyUp
        Me.Button_OnKey(9, Train.SendChanges_Flags.Func9to12, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F10_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F10.MouseDown
        Me.Button_OnMouse(10, Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F10_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F10.MouseUp
        Me.Button_OnMouse(10, Train.SendChanges_Flags.Func9to12, False, e)
    End Sub
    Private Sub Button_F10_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F10.KeyDown
        Me.Button_OnKey(10, Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F10_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F10.KeyUp
        Me.Button_OnKey(10, Train.SendChanges_Flags.Func9to12, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F11_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F11.MouseDown
        Me.Button_OnMouse(11, Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F11_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F11.MouseUp
        Me.Button_OnMouse(11, Train.SendChanges_Flags.Func9to12, False, e)
    End Sub
    Private Sub Button_F11_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F11.KeyDown
        Me.Button_OnKey(11, Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F11_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F11.KeyUp
        Me.Button_OnKey(11, Train.SendChanges_Flags.Func9to12, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F12_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F12.MouseDown
        Me.Button_OnMouse(12, Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F12_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F12.MouseUp
        Me.Button_OnMouse(12, Train.SendChanges_Flags.Func9to12, False, e)
    End Sub
    Private Sub Button_F12_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F12.KeyDown
        Me.Button_OnKey(12, Train.SendChanges_Flags.Func9to12, True, e)
    End Sub
    Private Sub Button_F12_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F12.KeyUp
        Me.Button_OnKey(12, Train.SendChanges_Flags.Func9to12, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F13_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F13.MouseDown
        ' From F13 the group is Func13to20, matching Button_F13_Click.
        Me.Button_OnMouse(13, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F13_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F13.MouseUp
        Me.Button_OnMouse(13, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub
    Private Sub Button_F13_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F13.KeyDown
        Me.Button_OnKey(13, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F13_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F13.KeyUp
        Me.Button_OnKey(13, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F14_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F14.MouseDown
        Me.Button_OnMouse(14, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F14_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F14.MouseUp
        Me.Button_OnMouse(14, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub
    Private Sub Button_F14_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F14.KeyDown
        Me.Button_OnKey(14, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F14_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F14.KeyUp
        Me.Button_OnKey(14, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F15_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F15.MouseDown
        Me.Button_OnMouse(15, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F15_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F15.MouseUp
        Me.Button_OnMouse(15, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub
    Private Sub Button_F15_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F15.KeyDown
        Me.Button_OnKey(15, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F15_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F15.KeyUp
        Me.Button_OnKey(15, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F16_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F16.MouseDown
        Me.Button_OnMouse(16, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F16_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F16.MouseUp
        Me.Button_OnMouse(16, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub
    Private Sub Button_F16_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F16.KeyDown
        Me.Button_OnKey(16, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F16_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F16.KeyUp
        Me.Button_OnKey(16, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F17_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F17.MouseDown
        Me.Button_OnMouse(17, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F17_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F17.MouseUp
        Me.Button_OnMouse(17, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub
    Private Sub Button_F17_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F17.KeyDown
        Me.Button_OnKey(17, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F17_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F17.KeyUp
        Me.Button_OnKey(17, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F18_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F18.MouseDown
        Me.Button_OnMouse(18, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F18_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F18.MouseUp
        Me.Button_OnMouse(18, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub
    Private Sub Button_F18_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F18.KeyDown
        Me.Button_OnKey(18, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F18_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F18.KeyUp
        Me.Button_OnKey(18, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F19_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F19.MouseDown
        Me.Button_OnMouse(19, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F19_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F19.MouseUp
        Me.Button_OnMouse(19, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub
    Private Sub Button_F19_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F19.KeyDown
        Me.Button_OnKey(19, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F19_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F19.KeyUp
        Me.Button_OnKey(19, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F20_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F20.MouseDown
        Me.Button_OnMouse(20, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F20_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F20.MouseUp
        Me.Button_OnMouse(20, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub
    Private Sub Button_F20_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F20.KeyDown
        Me.Button_OnKey(20, Train.SendChanges_Flags.Func13to20, True, e)
    End Sub
    Private Sub Button_F20_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F20.KeyUp
        Me.Button_OnKey(20, Train.SendChanges_Flags.Func13to20, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F21_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F21.MouseDown
        ' From F21 the group is Func21to28, matching Button_F21_Click.
        Me.Button_OnMouse(21, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F21_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F21.MouseUp
        Me.Button_OnMouse(21, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub
    Private Sub Button_F21_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F21.KeyDown
        Me.Button_OnKey(21, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F21_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F21.KeyUp
        Me.Button_OnKey(21, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F22_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F22.MouseDown
        Me.Button_OnMouse(22, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F22_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F22.MouseUp
        Me.Button_OnMouse(22, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub
    Private Sub Button_F22_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F22.KeyDown
        Me.Button_OnKey(22, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F22_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F22.KeyUp
        Me.Button_OnKey(22, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F23_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F23.MouseDown
        Me.Button_OnMouse(23, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F23_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F23.MouseUp
        Me.Button_OnMouse(23, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub
    Private Sub Button_F23_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F23.KeyDown
        Me.Button_OnKey(23, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F23_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F23.KeyUp
        Me.Button_OnKey(23, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F24_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F24.MouseDown
        Me.Button_OnMouse(24, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F24_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F24.MouseUp
        Me.Button_OnMouse(24, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub
    Private Sub Button_F24_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F24.KeyDown
        Me.Button_OnKey(24, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F24_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F24.KeyUp
        Me.Button_OnKey(24, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F25_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F25.MouseDown
        Me.Button_OnMouse(25, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F25_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F25.MouseUp
        Me.Button_OnMouse(25, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub
    Private Sub Button_F25_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F25.KeyDown
        Me.Button_OnKey(25, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F25_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F25.KeyUp
        Me.Button_OnKey(25, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F26_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F26.MouseDown
        Me.Button_OnMouse(26, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F26_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F26.MouseUp
        Me.Button_OnMouse(26, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub
    Private Sub Button_F26_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F26.KeyDown
        Me.Button_OnKey(26, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F26_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F26.KeyUp
        Me.Button_OnKey(26, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub

    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F27_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F27.MouseDown
        Me.Button_OnMouse(27, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F27_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F27.MouseUp
        Me.Button_OnMouse(27, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub
    Private Sub Button_F27_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F27.KeyDown
        Me.Button_OnKey(27, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F27_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F27.KeyUp
        Me.Button_OnKey(27, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub


    'SZKODA CZASU... NO ALE ZAPLACILEM WIEC......
    Private Sub Button_F28_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F28.MouseDown
        Me.Button_OnMouse(28, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F28_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button_F28.MouseUp
        Me.Button_OnMouse(28, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub
    Private Sub Button_F28_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F28.KeyDown
        Me.Button_OnKey(28, Train.SendChanges_Flags.Func21to28, True, e)
    End Sub
    Private Sub Button_F28_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Button_F28.KeyUp
        Me.Button_OnKey(28, Train.SendChanges_Flags.Func21to28, False, e)
    End Sub

#End Region

#Region "events"

    ''' <summary>
    ''' Focus is shown by a gray background; the next RefreshLoc overwrites it with the throttle or
    ''' panel color.
    ''' </summary>
    Private Sub TrackBar_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBar.GotFocus
        Me.TrackBar.BackColor = Color.Gray
    End Sub

    ''' <summary>
    ''' Color.Empty drops the bar's own color so it takes the inherited background again, until
    ''' RefreshLoc sets one.
    ''' </summary>
    Private Sub TrackBar_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBar.LostFocus
        Me.TrackBar.BackColor = Color.Empty
    End Sub

    ''' <summary>
    ''' Clicking the picture or any name label moves focus to the track bar; this works while the
    ''' bar sits off-screen because Chowaj moves it instead of hiding it.
    ''' </summary>
    Private Sub PictureBox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox.Click
        Me.TrackBar.Focus()
    End Sub

    Private Sub Label_Nazwa_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label_Nazwa.Click
        Me.TrackBar.Focus()
    End Sub

    Private Sub Label_Nazwa2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label_Nazwa2.Click
        Me.TrackBar.Focus()
    End Sub

    Private Sub Label_NazwaGorna_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label_NazwaGorna.Click
        Me.TrackBar.Focus()
    End Sub

#End Region

#Region "Callback"

    ''' <summary>
    ''' End-of-job handler for sends made with a callback: shows an exception recorded in the
    ''' callback in a message box and does nothing on success.
    ''' </summary>
    Private Sub CheckCallback(ByVal ret As Object, ByVal callback As EndOfJobCallback)
        If (callback IsNot Nothing) Then
            If (callback.WasException IsNot Nothing) Then MessageBox.Show(Me, callback.WasException.Message)
        End If
    End Sub

#End Region

End Class
