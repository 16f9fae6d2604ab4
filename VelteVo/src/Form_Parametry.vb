' Settings dialog that shows and edits the options held in the DccEngine's Parameters object and
' clock properties, plus one per-user stored flag. OnLoad copies the current values into the
' controls while InLoad is set. From then on most control events write straight back into the
' engine, so a change takes effect as soon as it is made, not when OK is pressed. Colour pickers
' also invalidate Form_Start so it repaints at once. OK pushes the clock factors and the turntable
' and transfer-table colours, notifies Form_Start and closes the dialog.
Option Explicit On
Imports CydaRio

Public Class Form_Parametry
   ''' <summary>
   ''' Name of a stored value. REG_OSTATNIAPLANSZA_OTWORZ holds 1 or 0 for CheckBox_WczytajPlansze
   ''' and is read with 1 as the fallback.
   ''' </summary>
   Public Const REG_OSTATNIAPLANSZA As String = "OstatniaPlansza"
   Public Const REG_OSTATNIAPLANSZA_OTWORZ As String = "OstatniaPlansza_Otworz"

   Public Const REG_MRU As String = "MRU_"
   ''' <summary>
   ''' Engine whose settings this form reads and writes. The caller must assign it before the form
   ''' loads; otherwise OnLoad's first access fails and only the error message is shown.
   ''' </summary>
   Public DccEngine As WelraTix.DccEngine

   ''' <summary>
   ''' True only while OnLoad fills the controls. Only the language combo and FXFY_Button_Click
   ''' check it. The unguarded CheckedChanged and ValueChanged handlers do run during loading, but
   ''' they write back the value that was just read.
   ''' </summary>
   Private InLoad As Boolean

   Public Sub New()
      MyBase.New()

      ' This call is required by the Windows Form Designer.
      Me.InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
   End Sub

   ''' <summary>
   ''' The base OnLoad runs first, so Load event subscribers see the form before the controls are
   ''' filled. Any exception stops the filling at that point and is shown in a message box. Finally
   ''' clears InLoad even after a failure, so the guarded handlers work afterwards.
   ''' </summary>
   Protected Overrides Sub OnLoad(ByVal e As EventArgs)
      MyBase.OnLoad(e)
      Try
         InLoad = True

         With DccEngine

            CheckBox_AutoKasElemDCC.Checked = .Parameters.KasujNiepotrzebneElemDCC
            CheckBox_ZatrzymajMakiete.Checked = .Parameters.ZatrzymajMakietePrzyWyjsciu

            ManualControlAllEngines_CheckBox.Checked = .Parameters.AllTrainControledByUser
            PgUpPgDownReverse_CheckBox.Checked = .Parameters.PgUpPgDownSwap
            CheckBox_HideStopButton.Checked = .Parameters.HideStopButton

            ' 1 is passed as the fallback, so a missing value leaves the box checked. Any nonzero
            ' stored value counts as checked. The CheckedChanged handler then stores it back
            ' normalised, e.g. a stored 5 becomes 1.
            CheckBox_WczytajPlansze.Checked = Form_Start.WezUserAppDataRegistry.GetValue(REG_OSTATNIAPLANSZA_OTWORZ, 1) <> 0

            CheckBox_SynchronizujUrzadzenia.Checked = .Parameters.SynchronizujUrzadzenia
            CheckBox_SynchronizujSemafory.Checked = .Parameters.SynchronizujSemafory
            SRCPServerAutostart_CheckBox.Checked = .Parameters.SRCPServerAutostart
            ConnectToDCCSystemsWithoutAsking_CheckBox.Checked = .Parameters.ConnectToDCCSystemsWithoutAsking

            Util_Color_PlanszaTlo.Color = .Parameters.Plansza_Tlo
            Util_Color_TloAwaria.Color = .Parameters.Plansza_TloAwaria
            Util_Color_PlanszaKreski.Color = .Parameters.Plansza_Kreski

            Util_Color_Kwadrat_Zaznaczenie.Color = .Parameters.Kwadrat_Zaznaczenie
            Util_Color_Kwadrat_Przelaczanie.Color = .Parameters.Kwadrat_Przelaczanie
            Util_Color_Kwadrat_Awaria.Color = .Parameters.Kwadrat_Awaria

            Util_Color_Tor_Ramka.Color = .Parameters.Tor_Ramka
            Util_Color_Tor_Wolny.Color = .Parameters.Tor_Wolny
            Util_Color_Tor_Zaznaczony.Color = .Parameters.Tor_Zaznaczony
            Util_Color_Tor_Zarezerwowany.Color = .Parameters.Tor_Zarezerwowany
            Util_Color_Tor_ZajetyPrzezPociag.Color = .Parameters.Tor_ZajetyPrzezPociag
            Util_Color_Tor_ZwrotnicaProsto.Color = .Parameters.Tor_ZwrotnicaProsto
            Util_Color_Blok_Ramka.Color = .Parameters.Blok_Ramka
            Util_Color_Blok_Zaznaczony.Color = .Parameters.Blok_Zaznaczony

            Util_Color_Skok_Kreski.Color = .Parameters.Skok_Kreski

            Turntable_KoloColor1_Color.Color = .Parameters.Turntable_KoloColor1
            Turntable_KoloColor2_Color.Color = .Parameters.Turntable_KoloColor2
            Turntable_BelkaColor_Color.Color = .Parameters.Turntable_BelkaColor
            Turntable_BudkaColor_Color.Color = .Parameters.Turntable_BudkaColor
            Turntable_BelkaEcho_Color.Color = .Parameters.Turntable_BelkaEcho
            Turntable_BudkaEcho_Color.Color = .Parameters.Turntable_BudkaEcho
            Turntable_odcinekColor_Color.Color = .Parameters.Turntable_odcinekColor

            TransferTable_BrzegColor1_Color.Color = .Parameters.TransferTable_BrzegColor1
            TransferTable_BrzegColor2_Color.Color = .Parameters.TransferTable_BrzegColor2
            TransferTable_BelkaColor_Color.Color = .Parameters.TransferTable_BelkaColor
            TransferTable_BudkaColor_Color.Color = .Parameters.TransferTable_BudkaColor
            TransferTable_BelkaEcho_Color.Color = .Parameters.TransferTable_BelkaEcho
            TransferTable_BudkaEcho_Color.Color = .Parameters.TransferTable_BudkaEcho
            TransferTable_odcinekColor_Color.Color = .Parameters.TransferTable_odcinekColor

            'ComboBox z jezykami
            Dim list As List(Of Form_Start.Lang_Info) = Form_Start.Lang_GetList
            ' Assigning DataSource and SelectedItem can raise SelectedIndexChanged; InLoad keeps
            ' that from calling Lang_Set while loading.
            ComboBox_Language.DataSource = list
            ' When Lang_Get finds no matching entry it returns Nothing, and the selection is left
            ' as the binding set it.
            Dim info As Form_Start.Lang_Info = Form_Start.Lang_Get(list)
            If info IsNot Nothing Then
               ComboBox_Language.SelectedItem = info
            End If

            'Zegar
            FX_NumericUpDown.Value = .Clock_FX
            FY_NumericUpDown.Value = .Clock_FY

            'Czas
            Time_CheckBox.Checked = Not .Clock_OnStart_CurrTime
            ' The picker shows only a time of day, so a fixed day is used and only Hours, Minutes
            ' and Seconds are taken. A TimeSpan of 1.02:30:00 therefore displays as 02:30:00 and
            ' loses its day.
            Time_DateTimePicker.Value = New Date(2000, 1, 1, .Clock_OnStart_Time.Hours, .Clock_OnStart_Time.Minutes, .Clock_OnStart_Time.Seconds)

            'Data
            Date_CheckBox.Checked = Not .Clock_OnStart_CurrDate
            ' The stored start date is shown only when a fixed date is in use. Otherwise the
            ' picker starts at today, which is also what Time_Button_Click would apply.
            If .Clock_OnStart_CurrDate = False Then
               Date_DateTimePicker.Value = .Clock_OnStart_Date
            Else
               Date_DateTimePicker.Value = Date.Today
            End If

            Show_CheckBox.Checked = .Clock_OnStart_Show

            'StopIfDisconnected
            StopIfDisconnected_CheckBox.Checked = .Clock_StopIfDisconnected

            'StopIfEmergencyStop
            StopIfEmergencyStop_CheckBox.Checked = .Clock_StopIfEmergencyStop

            'Digital
            Digital_CheckBox.Checked = .Clock_Digital

            'SaveState_NumericUpDown
            SaveState_NumericUpDown.Value = .Parameters.SaveStateEverySec

            'SelectFirstRoute_CheckBox
            SelectFirstRoute_CheckBox.Checked = .Parameters.SelectFirstRouteOnBlockClick

            'RestoreSwitchAfterRemoveRoute_CheckBox
            RestoreSwitchAfterRemoveRoute_CheckBox.Checked = .Parameters.RestoreSwitchAfterRemoveRoute

            'SwitchDelay_NumericUpDown
            SwitchDelay_NumericUpDown.Value = .Parameters.SwitchAfterSwitchDelayMs

            'FeedbackTime_NumericUpDown
            FeedbackTime_NumericUpDown.Value = .Parameters.FeedbackMinTimeMs
         End With

      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      Finally
         ' Reset here rather than at the end of the Try, so an exception during loading does not
         ' leave the guarded handlers disabled.
         InLoad = False
      End Try
   End Sub

   ''' <summary>
   ''' Intercepts F1 anywhere in the dialog before the focused control handles it. Returning True
   ''' marks the key as handled; every other key goes to the base so Enter, Esc and Tab keep
   ''' working.
   ''' </summary>
   Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
      If keyData = Keys.F1 Then
         Button_Pomoc_Click(Nothing, Nothing)
         Return True
      Else
         Return MyBase.ProcessDialogKey(keyData)
      End If
   End Function

   ''' <summary>
   ''' Also reached from ProcessDialogKey with Nothing arguments, which this handler never uses. The
   ''' call passes two topic ids to Form_Start.Help_Pokaz.
   ''' </summary>
   Private Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pomoc.Click
      If Form_Start Is Nothing = False Then
         Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_PARAMETRY_EN, ExportIds.HelpTopicIds.HELP_PARAMETRY)
      End If
   End Sub

   ''' <summary>
   ''' Order matters: the clock factors are pushed first, then the colours that have no change
   ''' handlers, then Form_Start is refreshed and notified. DialogResult is set last, so the dialog
   ''' closes only after all of this. Exceptions from the colour assignments are not caught here.
   ''' </summary>
   Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
      ' InLoad is False by now, so this really calls Clock_SetFX_FY. A failure there is reported
      ' inside that handler and OK still continues.
      FXFY_Button_Click(Nothing, Nothing)

      With DccEngine
         ' The turntable and transfer-table colours have no ColorChangedEvent handlers in this
         ' class, so these assignments are the only place they reach the engine.
         .Parameters.Turntable_KoloColor1 = Turntable_KoloColor1_Color.Color
         .Parameters.Turntable_KoloColor2 = Turntable_KoloColor2_Color.Color
         .Parameters.Turntable_BelkaColor = Turntable_BelkaColor_Color.Color
         .Parameters.Turntable_BudkaColor = Turntable_BudkaColor_Color.Color
         .Parameters.Turntable_BelkaEcho = Turntable_BelkaEcho_Color.Color
         .Parameters.Turntable_BudkaEcho = Turntable_BudkaEcho_Color.Color
         .Parameters.Turntable_odcinekColor = Turntable_odcinekColor_Color.Color

         .Parameters.TransferTable_BrzegColor1 = TransferTable_BrzegColor1_Color.Color
         .Parameters.TransferTable_BrzegColor2 = TransferTable_BrzegColor2_Color.Color
         .Parameters.TransferTable_BelkaColor = TransferTable_BelkaColor_Color.Color
         .Parameters.TransferTable_BudkaColor = TransferTable_BudkaColor_Color.Color
         .Parameters.TransferTable_BelkaEcho = TransferTable_BelkaEcho_Color.Color
         .Parameters.TransferTable_BudkaEcho = TransferTable_BudkaEcho_Color.Color
         .Parameters.TransferTable_odcinekColor = TransferTable_odcinekColor_Color.Color
         OdswiezKolory()
      End With

      If Form_Start Is Nothing = False Then
         ' Form_Start is told only after every value above has been written, so it sees the
         ' complete new set.
         Form_Start.Engine_Parameters_Changed()
      End If
      ' Setting DialogResult on a form shown modally closes it and returns OK to the caller of
      ' ShowDialog.
      DialogResult = System.Windows.Forms.DialogResult.OK
   End Sub

   ''' <summary>
   ''' Handles Click rather than CheckedChanged, so OnLoad's programmatic assignment never writes
   ''' back. When Click fires, Checked already holds the toggled state.
   ''' </summary>
   Private Sub CheckBox_AutoKasElemDCC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_AutoKasElemDCC.Click
      Try
         DccEngine.Parameters.KasujNiepotrzebneElemDCC = CheckBox_AutoKasElemDCC.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub CheckBox_WczytajPlansze_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_WczytajPlansze.CheckedChanged
      Try
         ' IIf yields 1 or 0 as Object, and this is the value OnLoad reads back. Unlike the engine
         ' options, it is stored immediately even if the dialog is later closed without OK.
         Form_Start.WezUserAppDataRegistry.SetValue(REG_OSTATNIAPLANSZA_OTWORZ, IIf(CheckBox_WczytajPlansze.Checked, 1, 0))
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' CheckedChanged fires on every change to Checked, including OnLoad's assignment when it
   ''' differs from the designer default. It then rewrites the value OnLoad just read.
   ''' </summary>
   Private Sub CheckBox_ZatrzymajMakiete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_ZatrzymajMakiete.CheckedChanged
      Try
         DccEngine.Parameters.ZatrzymajMakietePrzyWyjsciu = CheckBox_ZatrzymajMakiete.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub ManualControlAllEngines_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualControlAllEngines_CheckBox.CheckedChanged
      Try
         DccEngine.Parameters.AllTrainControledByUser = ManualControlAllEngines_CheckBox.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub CheckBox_SynchronizujUrzadzenia_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_SynchronizujUrzadzenia.CheckedChanged
      Try
         DccEngine.Parameters.SynchronizujUrzadzenia = CheckBox_SynchronizujUrzadzenia.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub CheckBox_SynchronizujSemafory_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_SynchronizujSemafory.CheckedChanged
      Try
         DccEngine.Parameters.SynchronizujSemafory = CheckBox_SynchronizujSemafory.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub SRCPServerAutostart_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SRCPServerAutostart_CheckBox.CheckedChanged
      Try
         DccEngine.Parameters.SRCPServerAutostart = SRCPServerAutostart_CheckBox.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub ConnectToDCCSystemsWithoutAsking_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectToDCCSystemsWithoutAsking_CheckBox.CheckedChanged
      Try
         DccEngine.Parameters.ConnectToDCCSystemsWithoutAsking = ConnectToDCCSystemsWithoutAsking_CheckBox.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Every colour handler checks DccEngine first, so a ColorChangedEvent raised before the engine
   ''' is assigned is ignored rather than reported. After storing the colour, each one invalidates
   ''' Form_Start to show it at once.
   ''' </summary>
   Private Sub Util_Color_PlanszaTlo_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_PlanszaTlo.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Plansza_Tlo = Util_Color_PlanszaTlo.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Blok_Ramka_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Blok_Ramka.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Blok_Ramka = Util_Color_Blok_Ramka.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Blok_Zaznaczony_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Blok_Zaznaczony.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Blok_Zaznaczony = Util_Color_Blok_Zaznaczony.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Kwadrat_Awaria_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Kwadrat_Awaria.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Kwadrat_Awaria = Util_Color_Kwadrat_Awaria.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Kwadrat_Przelaczanie_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Kwadrat_Przelaczanie.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Kwadrat_Przelaczanie = Util_Color_Kwadrat_Przelaczanie.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Kwadrat_Zaznaczenie_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Kwadrat_Zaznaczenie.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Kwadrat_Zaznaczenie = Util_Color_Kwadrat_Zaznaczenie.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_PlanszaKreski_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_PlanszaKreski.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Plansza_Kreski = Util_Color_PlanszaKreski.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Skok_Kreski_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Skok_Kreski.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Skok_Kreski = Util_Color_Skok_Kreski.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_TloAwaria_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_TloAwaria.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Plansza_TloAwaria = Util_Color_TloAwaria.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Tor_Ramka_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Tor_Ramka.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Tor_Ramka = Util_Color_Tor_Ramka.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Tor_Wolny_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Tor_Wolny.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Tor_Wolny = Util_Color_Tor_Wolny.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Tor_ZajetyPrzezPociag_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Tor_ZajetyPrzezPociag.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Tor_ZajetyPrzezPociag = Util_Color_Tor_ZajetyPrzezPociag.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Tor_Zarezerwowany_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Tor_Zarezerwowany.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Tor_Zarezerwowany = Util_Color_Tor_Zarezerwowany.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Tor_Zaznaczony_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Tor_Zaznaczony.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Tor_Zaznaczony = Util_Color_Tor_Zaznaczony.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Util_Color_Tor_ZwrotnicaProsto_ColorChangedEvent(ByVal caller As Object, ByVal arg As System.EventArgs) Handles Util_Color_Tor_ZwrotnicaProsto.ColorChangedEvent
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.Tor_ZwrotnicaProsto = Util_Color_Tor_ZwrotnicaProsto.Color
            OdswiezKolory()
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Invalidate(True) also marks Form_Start's child controls for repaint, so everything drawn with
   ''' the changed colours is redrawn. It does nothing when Form_Start is Nothing.
   ''' </summary>
   Private Sub OdswiezKolory()
      If Form_Start Is Nothing = False Then
         Form_Start.Invalidate(True)
      End If
   End Sub

   ''' <summary>
   ''' Guarded by InLoad because filling the combo raises this event. A selected item that is not a
   ''' Lang_Info fails the conversion and is reported in the message box. The message is shown only
   ''' when Lang_Set returns True.
   ''' </summary>
   Private Sub ComboBox_Language_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Language.SelectedIndexChanged
      If InLoad = False Then
         Try
            Dim iInfo As Form_Start.Lang_Info = ComboBox_Language.SelectedItem
            If iInfo Is Nothing = False Then
               If Form_Start.Lang_Set(iInfo) Then
                  MessageBox.Show(Me, My.Resources.Form_Parametry_LangChanged)
               End If
            End If
         Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
         End Try
      End If

   End Sub

#Region "Zegar"
   ''' <summary>
   ''' Also called by Button_OK_Click with Nothing arguments. Both factors are sent together in one
   ''' call. CType rounds the Decimal values to even, e.g. 2.5 becomes 2 and 3.5 becomes 4.
   ''' </summary>
   Private Sub FXFY_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FXFY_Button.Click
      If InLoad = False Then
         Try
            DccEngine.Clock_SetFX_FY(CType(FX_NumericUpDown.Value, Integer), CType(FY_NumericUpDown.Value, Integer))

         Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
         End Try
      End If

   End Sub

   Private Sub Time_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Time_CheckBox.CheckedChanged
      Try
         ' Reverses the inversion made in OnLoad: unchecked means the clock starts at the current
         ' time.
         DccEngine.Clock_OnStart_CurrTime = Not Time_CheckBox.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Runs on Validated, i.e. only once focus leaves the picker and validation has passed, not on
   ''' each edit. The date part of the picker value is dropped, so only the time of day is stored.
   ''' </summary>
   Private Sub Time_DateTimePicker_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Time_DateTimePicker.Validated
      Try
         DccEngine.Clock_OnStart_Time = New TimeSpan(Time_DateTimePicker.Value.Hour, Time_DateTimePicker.Value.Minute, Time_DateTimePicker.Value.Second)
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Date_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Date_CheckBox.CheckedChanged
      Try
         ' Same inversion as Time_CheckBox: unchecked means the clock starts at the current date.
         DccEngine.Clock_OnStart_CurrDate = Not Date_CheckBox.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Date_DateTimePicker_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Date_DateTimePicker.Validated
      Try
         ' The whole picker Value is stored, including any time-of-day part it carries, and only
         ' after focus leaves the picker.
         DccEngine.Clock_OnStart_Date = Date_DateTimePicker.Value
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Show_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Show_CheckBox.CheckedChanged
      Try
         DccEngine.Clock_OnStart_Show = Show_CheckBox.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub StopIfDisconnected_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopIfDisconnected_CheckBox.CheckedChanged
      Try
         DccEngine.Clock_StopIfDisconnected = StopIfDisconnected_CheckBox.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub StopIfEmergencyStop_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopIfEmergencyStop_CheckBox.CheckedChanged
      Try
         DccEngine.Clock_StopIfEmergencyStop = StopIfEmergencyStop_CheckBox.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Sets the running clock at once from both pickers, whatever the two checkboxes say. It reads
   ''' the picker values directly, so it does not depend on their Validated handlers having run.
   ''' </summary>
   Private Sub Time_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Time_Button.Click
      Try
         DccEngine.Clock_SetTime(Date_DateTimePicker.Value, New TimeSpan(Time_DateTimePicker.Value.Hour, Time_DateTimePicker.Value.Minute, Time_DateTimePicker.Value.Second))
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub Digital_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Digital_CheckBox.CheckedChanged
      Try
         DccEngine.Clock_Digital = Digital_CheckBox.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

#End Region

   ''' <summary>
   ''' The Nothing check lets this ValueChanged run safely before DccEngine is set. The Decimal is
   ''' rounded to an Integer number of seconds the same way as in FXFY_Button_Click.
   ''' </summary>
   Private Sub SaveState_NumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveState_NumericUpDown.ValueChanged
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.SaveStateEverySec = CType(SaveState_NumericUpDown.Value, Integer)
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Like CheckBox_AutoKasElemDCC_Click, it uses Click, so only user toggles reach the engine.
   ''' </summary>
   Private Sub PgUpPgDownReverse_CheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PgUpPgDownReverse_CheckBox.Click
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.PgUpPgDownSwap = PgUpPgDownReverse_CheckBox.Checked
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Click-based as well; OnLoad's assignment of Checked does not call it.
   ''' </summary>
   Private Sub CheckBox_HideStopButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_HideStopButton.Click
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.HideStopButton = CheckBox_HideStopButton.Checked
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Has no DccEngine check, unlike the handlers around it. With no engine the access fails and
   ''' the exception message is shown.
   ''' </summary>
   Private Sub SelectFirstRoute_CheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SelectFirstRoute_CheckBox.CheckedChanged
      Try
         DccEngine.Parameters.SelectFirstRouteOnBlockClick = SelectFirstRoute_CheckBox.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   Private Sub RestoreSwitchAfterRemoveRoute_CheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RestoreSwitchAfterRemoveRoute_CheckBox.CheckedChanged
      Try
         DccEngine.Parameters.RestoreSwitchAfterRemoveRoute = RestoreSwitchAfterRemoveRoute_CheckBox.Checked
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Value is written as an Integer count of milliseconds, rounded to even when the control allows
   ''' fractions.
   ''' </summary>
   Private Sub SwitchDelay_NumericUpDown_ValueChanged(sender As System.Object, e As System.EventArgs) Handles SwitchDelay_NumericUpDown.ValueChanged
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.SwitchAfterSwitchDelayMs = CType(SwitchDelay_NumericUpDown.Value, Integer)
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Same pattern as SwitchDelay: written in milliseconds, and skipped while DccEngine is Nothing.
   ''' </summary>
   Private Sub FeedbackTime_NumericUpDown_ValueChanged(sender As System.Object, e As System.EventArgs) Handles FeedbackTime_NumericUpDown.ValueChanged
      Try
         If DccEngine Is Nothing = False Then
            DccEngine.Parameters.FeedbackMinTimeMs = CType(FeedbackTime_NumericUpDown.Value, Integer)
         End If
      Catch ex As Exception
         MessageBox.Show(Me, ex.Message)
      End Try
   End Sub
End Class
