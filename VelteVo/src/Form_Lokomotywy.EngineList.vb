' A locomotive editor form. Loading fills the DCC system, scale, CV set, tab and train lists from
' Engine, reselects the train that was current, and then fills every control through the list's
' selection handler. Add, remove and move buttons change Engine.Trains and refresh the controls
' through that same handler. Two flags are shared: InLoad marks refills done by code, and
' ListBox_Lokomotywy_Blokada stops the selection handler while a train is being moved. Closing the
' form resets the train list bindings, and F1 opens help.
Imports CydaRio
Imports CydaRioWin
Imports WelraTix
Imports SolvaVan
Imports System.ComponentModel

Partial Public Class Form_Lokomotywy
  Inherits System.Windows.Forms.Form

  Private WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
  Private WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
  Private WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape

  Protected Overrides Sub OnLoad(e As EventArgs)
    ' InLoad is cleared in the Finally block, so a failure while filling the lists cannot leave it
    ' stuck at True.
    InLoad = True

    Try
      ' The designer captions are kept so that a locomotive with no alternative resource name gets
      ' the default group title back.
      CoalGroup_OrgText = Coal_GroupBox.Text
      WaterGroup_OrgText = Water_GroupBox.Text
      OilGroup_OrgText = Oil_GroupBox.Text

      'Muszę zapamietać swoją lokomotywę
      Dim myLocomotywa As Train = Me.AktLokomotywa

      'Wstawienie list
      For Each System As SystemBaza In Me.Engine.Systemy
        ' Only systems that support locomotives are offered in the DCC combo box.
        If System.IsLocSupported Then
          ComboBox_SystemyDCC.Items.Add(System)
        End If
      Next
      For Each Skala As Scale In Me.Engine.Scales
        ComboBox_Skala.Items.Add(Skala)
      Next

      Me.ComboBox_CVSet.myDataSource = Engine.CVSets
      Me.TrainTab_ComboBox.DataSource = Me.Engine.TrainTabs
      ' Binding the list selects its first item and runs the selection handler, which replaces
      ' AktLokomotywa. That is why the current train was stored before any binding and is searched
      ' for below.
      Me.ListBox_Lokomotywy.DataSource = Me.Engine.Trains
      MyBase.OnLoad(e)

      Me.Ctl_WFEventList1.myEngine = Engine

      If myLocomotywa IsNot Nothing Then
        ' The match is by reference (Is), so the very same train object is reselected, not one
        ' that only compares equal.
        For Each mLoc As Train In Me.ListBox_Lokomotywy.DataSource
          If mLoc Is myLocomotywa Then
            Me.ListBox_Lokomotywy.SelectedItem = mLoc
            Exit For
          End If
        Next
      End If
			' This call fills the controls even when the selection did not change, for example
			' when the stored train was already first or the list is empty.
			ListBox_Lokomotywy_SelectedValueChanged(Nothing, Nothing)
    Finally
      InLoad = False
    End Try

  End Sub

  Protected Overrides Sub OnClosed(e As EventArgs)
    If Engine IsNot Nothing Then
      ' ResetBindings raises a reset ListChanged, so every control bound to the train list rereads
      ' it and shows edits made here.
      CType(Engine.Trains, BindingList(Of Train)).ResetBindings()
    End If
    MyBase.OnClosed(e)
  End Sub

  Protected Overrides Function ProcessDialogKey(keyData As System.Windows.Forms.Keys) As Boolean
    Dim ProcessDialogKey_Return As Boolean
    ' F1 opens help instead of the default key handling, and returning True marks the key as
    ' handled.
    If keyData = Keys.F1 Then
      Button_Pomoc_Click(Nothing, Nothing)
      ProcessDialogKey_Return = True
    Else
      ProcessDialogKey_Return = MyBase.ProcessDialogKey(keyData)

    End If
    Return ProcessDialogKey_Return
  End Function

  Private Sub Button_Pomoc_Click(sender As Object, e As EventArgs) Handles Button_Pomoc.Click
    ' Checking the backing field m_Form_Start shows help only if the start form already exists,
    ' without creating its default instance.
    If My.Forms.m_Form_Start IsNot Nothing Then
      My.Forms.Form_Start.Help_Pokaz(ExportIds.HelpTopicIds.HELP_LOKOMOTYWY_EN, ExportIds.HelpTopicIds.HELP_LOKOMOTYWY)
    End If
  End Sub

#Region "ListaLokomotyw"

  ''' <summary>
  ''' Makes the selected locomotive the current one and fills every control from it. InLoad stays
  ''' True meanwhile, so the change handlers do not write half-loaded values back.
  ''' </summary>
  Private Sub ListBox_Lokomotywy_SelectedValueChanged(sender As Object, e As EventArgs) Handles ListBox_Lokomotywy.SelectedValueChanged
    ' The flag is set by Przesun while the list reorders.
    If ListBox_Lokomotywy_Blokada Then Exit Sub
    ' The old value is restored instead of set to False, because OnLoad calls this with InLoad
    ' already True and must keep it.
    Dim OldInLoad As Boolean = InLoad
    Try
      InLoad = True
      AktLokomotywa = ListBox_Lokomotywy.SelectedItem
      Panel1.Enabled = AktLokomotywa IsNot Nothing
      Button_Usun.Enabled = Panel1.Enabled
      Button_WGore.Enabled = Panel1.Enabled
      Button_WDol.Enabled = Panel1.Enabled
      Form_Lokomotywy_Groups.OurTrain = AktLokomotywa
      Ctl_ProfilWykresy1.myLokomotywa = AktLokomotywa
      ' With no train, the panel and buttons are disabled and the dependent controls are cleared.
      ' Exit Sub still runs the Finally block.
      If AktLokomotywa Is Nothing Then
        Ctl_WFEventList1.myEventOwnerList = Nothing
        TreeView.myLokomotywa = Nothing
        PictureBox.Image = Nothing
        Exit Sub
      End If

      With AktLokomotywa
        'Ogólne
        TextBox_Nazwa.Text = .Name
        TextBox_Adres.Value = .Address
        ' The enum values are used directly as indexes, so the combo items must stay in enum
        ' order.
        ComboBox_PredkoscMax.SelectedIndex = .SpeedStepsType
        ComboBox_Skala.SelectedItem = .Scale
        ComboBox_SystemyDCC.SelectedItem = .SystemDCC
        TrainTab_ComboBox.SelectedItem = .TrainTab
        PictureBox.Image = .Picture
        PictureBox.SizeMode = .Picture_Mode
        ComboBox_Zdjecie_Tryb.SelectedIndex = .Picture_Mode
        CheckBox_Ukryta.Checked = .Hidden

        'Prędkości
        s_TextBox_Predkosc_Normalna.Value = .Speed_NormalKmH
        s_TextBox_Predkosc_Stop.Value = .Speed_SlowKmH
        s_TextBox_Predkosc_Maksymalna.Value = .Speed_MaximumKmH
        s_TextBox_Predkosc_Manewrowa.Value = .Speed_MaximumShuntingKmH
        s_TextBox_DlugoscPociagu.Value = CDec(.Length)
        ' False and True select the two detected-point distances, which are stored in cm.
        s_TextBox_OdlegloscCzujki0.Value = CDec(.DetectedPointDistanceCm(False))
        s_TextBox_OdlegloscCzujki1.Value = CDec(.DetectedPointDistanceCm(True))

        'Funkcje
        For i As Integer = 0 To Train.Function_MaxNumber
          Dim Aktywna As CheckBox = TabPage2.Controls("CheckBox_F" & i)
          TabPage2.Controls("TextBox_F" & i).Text = .FunctionName(i)
          ' A function is active unless its type is Brak, and its On/Off box can be edited only
          ' when the function is active.
          Aktywna.Checked = .FunctionType(i) <> Train.FunctionTypes.Brak
          CType(TabPage2.Controls("CheckBox_F" & i & "_OnOff"), CheckBox).Checked = .FunctionType(i) = Train.FunctionTypes.OnOff
          TabPage2.Controls("CheckBox_F" & i & "_OnOff").Enabled = Aktywna.Checked
        Next

        'Opcje
        CheckBox_PokazUI_Zdjecie.Checked = .ShowUI(Train.ShowUIType.ShowUI_Picture)
        CheckBox_PokazUI_Funkcje.Checked = .ShowUI(Train.ShowUIType.ShowUI_Functions)
        CheckBox_PokazUI_Funkcje2.Checked = .ShowUI(Train.ShowUIType.ShowUI_Functions2)
        CheckBox_PokazUI_Funkcje3.Checked = .ShowUI(Train.ShowUIType.ShowUI_Functions3)
        CheckBox_PokazUI_Funkcje4.Checked = .ShowUI(Train.ShowUIType.ShowUI_Functions4)
        CheckBox_PokazUI_Suwak.Checked = .ShowUI(Train.ShowUIType.ShowUI_TrackBar)
        NotForBlock_CheckBox.Checked = .NotForBlock
        ' An empty text means the train has no system-specific address.
        SystemDCC_Address_TextBox.Text = If(.SystemDCC_Id.HasValue, CStr(.SystemDCC_Id.Value), "")

        'Zasoby: the group shows the resource's own name when one is given.
        Distance_Enable_CheckBox.Checked = .DistanceEnable
        Distance_Show_CheckBox.Checked = .DistanceShow
        Distance_TextBox.Text = CStr(.DistanceRealKm)
        Distance2_Enable_CheckBox.Checked = .Distance2Enable
        Distance2_Show_CheckBox.Checked = .Distance2Show
        Distance2_TextBox.Text = CStr(.Distance2RealKm)
        Coal_GroupBox.Text = If(String.IsNullOrEmpty(.CoalAltName), CoalGroup_OrgText, .CoalAltName)
        Coal_Name_TextBox.Text = .CoalAltName
        Coal_Prefix_TextBox.Text = .CoalAltPrefix
        Coal_ColorCtrl.Color = .CoalColor
        Coal_Show_CheckBox.Checked = .CoalShow
        Coal_Consum_TextBox.Text = CStr(.CoalConsumptionPer100km)
        Coal_Start_TextBox.Text = CStr(.CoalStartCapacity)
        ' Start distances are stored in cm and shown as real kilometres through cm2kmReal.
        Coal_Distance_TextBox.Text = CStr(.cm2kmReal(CDbl(.CoalStartDistance)))
        Water_GroupBox.Text = If(String.IsNullOrEmpty(.WaterAltName), WaterGroup_OrgText, .WaterAltName)
        Water_Name_TextBox.Text = .WaterAltName
        Water_Prefix_TextBox.Text = .WaterAltPrefix
        Water_ColorCtrl.Color = .WaterColor
        Water_Show_CheckBox.Checked = .WaterShow
        Water_Consum_TextBox.Text = CStr(.WaterConsumptionPer100km)
        Water_Start_TextBox.Text = CStr(.WaterStartCapacity)
        Water_Distance_TextBox.Text = CStr(.cm2kmReal(CDbl(.WaterStartDistance)))
        Oil_GroupBox.Text = If(String.IsNullOrEmpty(.OilAltName), OilGroup_OrgText, .OilAltName)
        Oil_Name_TextBox.Text = .OilAltName
        Oil_Prefix_TextBox.Text = .OilAltPrefix
        Oil_ColorCtrl.Color = .OilColor
        Oil_Show_CheckBox.Checked = .OilShow
        Oil_Consum_TextBox.Text = CStr(.OilConsumptionPer100km)
        Oil_Start_TextBox.Text = CStr(.OilStartCapacity)
        Oil_Distance_TextBox.Text = CStr(.cm2kmReal(CDbl(.OilStartDistance)))

        'Zdarzenia, CV
        Ctl_WFEventList1.myEventOwnerList = .EventList
        ComboBox_CVSet.mySelectedItem = .CVSet
        TreeView.myLokomotywa = AktLokomotywa

        'TrueThrottle
        TT_IsOn_CheckBox.Checked = .TrueThrottle_IsOn
        ' Stages 0 to 7 all have a deceleration time, while acceleration time and speed controls
        ' exist only from stage 1.
        For i As Integer = 0 To 7
          CType(TabPage9.Controls("TT_DescSec_NumericUpDown" & i), NumericUpDown).Value = .TrueThrottle_DescSec(i)
          If i > 0 Then
            CType(TabPage9.Controls("TT_AccSec_NumericUpDown" & i), NumericUpDown).Value = .TrueThrottle_AccSec(i)
            CType(TabPage9.Controls("TT_AccSpeed_NumericUpDown" & i), NumericUpDown).Value = CDec(.TrueThrottle_AccMaxSpeedPercent(i))
          End If
        Next
      End With
    Catch ex As Exception
      ' Errors are shown in a message box and the form stays open, with the fields possibly only
      ' partly filled.
      MessageBox.Show(Me, ex.Message)
    Finally
      InLoad = OldInLoad
    End Try
  End Sub

  ''' <summary>
  ''' The list adds the train with the next free address and a unique name; selecting it loads it.
  ''' </summary>
  Private Sub Button_Dodaj_Click(sender As Object, e As EventArgs) Handles Button_Dodaj.Click
    Try
      ' Selecting the new train raises the selection handler, which loads it into the controls.
      ListBox_Lokomotywy.SelectedItem = Engine.Trains.AddNew()
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Button_Usun_Click(sender As Object, e As EventArgs) Handles Button_Usun.Click
    Try
      If AktLokomotywa IsNot Nothing Then
        ' After removal, the explicit call below loads whatever the list now selects, or disables
        ' the panel if none is selected.
        Engine.Trains.Remove(AktLokomotywa)
        ' Removing the last train may leave no selection change to load from.
        ListBox_Lokomotywy_SelectedValueChanged(Nothing, Nothing)
      End If
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Button_WGore_Click(sender As Object, e As EventArgs) Handles Button_WGore.Click
    Przesun(True)
  End Sub

  Private Sub Button_WDol_Click(sender As Object, e As EventArgs) Handles Button_WDol.Click
    Przesun(False)
  End Sub

  ''' <summary>
  ''' The list removes and reinserts the train, so the selection handler is blocked meanwhile and
  ''' the same train is selected again afterwards.
  ''' </summary>
  Private Sub Przesun(WGore As Boolean)
    Try
      Dim lok As Train = AktLokomotywa
      If lok Is Nothing Then Exit Sub
      Try
        ' The Finally block clears the block even when the move throws, otherwise the list would
        ' stop loading selections.
        ListBox_Lokomotywy_Blokada = True
        If WGore Then
          Engine.Trains.MoveUp(lok)
        Else
          Engine.Trains.MoveDown(lok)
        End If
        ' Reselecting the same object keeps the moved train current while the handler is still
        ' blocked.
        ListBox_Lokomotywy.SelectedItem = lok
      Finally
        ListBox_Lokomotywy_Blokada = False
      End Try
      ' A single refresh runs after the block is lifted, so the controls show the moved train
      ' once.
      ListBox_Lokomotywy_SelectedValueChanged(Nothing, Nothing)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message)
    End Try
  End Sub

  Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
    ' Closing the form leads to OnClosed, which resets the train list bindings.
    Me.Close()
  End Sub

#End Region

End Class
