' Shows the trains of a DccEngine as Plansza_cLokOld controls, with one FlowLayoutPanel per
' TabPage built from the engine's TrainTabs, and keeps the focused control in step with
' Engine.CurrentTrainUI. Setting Engine subscribes to the train list, the tab list and
' CurrentTrainUI_AfterChanged. Most list changes rebuild everything through OdswierzListe, while
' an in-place item change refreshes only one control. Focus is the shared state: when a control is
' entered, Lok_OnEnter records it in m_AktLokomotywa and writes its train back to the engine, and
' a change on the engine side selects the matching tab and TrackBar. Keys passed in from the form
' move focus with Up and Down among visible controls, and other keys go to the current control.
Imports WelraTix
Imports SolvaVan
Imports System.ComponentModel

Public Class Plansza_Lokomotywy
    Inherits System.Windows.Forms.UserControl

    ' ********************************************************************************
    ' Zdefiniowanie pøedmiotu
    ' ********************************************************************************
    ' Prywatne øeczy

    Private m_Engine As DccEngine
    ''' <summary>
    ''' The control that last raised Enter. It gets ZmienWyglad(False) while the others get
    ''' ZmienWyglad(True), and it receives forwarded keys. It is reset to Nothing on every rebuild.
    ''' </summary>
    Private m_AktLokomotywa As Plansza_cLokOld
    ''' <summary>
    ''' Applied to each tab's FlowLayoutPanel, both when pages are created and when the property
    ''' changes.
    ''' </summary>
    Private m_FlowDirection As FlowDirection = FlowDirection.TopDown

    ' ********************************************************************************
    ' Publiczne właściwości
    ' ********************************************************************************
    Public Property Engine() As DccEngine
        Get
            Return Me.m_Engine
        End Get
        Set(ByVal Value As DccEngine)
            ' Odlaczenie starej wartosci
            If Me.m_Engine IsNot Nothing Then
                ' Handlers are detached from the old engine before the new one is attached, so a
                ' replaced engine no longer triggers rebuilds here. Reassigning the same engine
                ' removes the handlers and then re-adds them, so no subscription is duplicated.
                RemoveHandler Me.m_Engine.Trains.ListChanged, AddressOf ListChangedHandler
                RemoveHandler Me.m_Engine.TrainTabs.ListChanged, AddressOf TrainTabsListChangedHandler

                RemoveHandler Me.m_Engine.CurrentTrainUI_AfterChanged, AddressOf CurrentTrainUI_AfterChange
            End If

            Me.m_Engine = Value

            ' Dolaczenie nowej watosci
            If Me.m_Engine IsNot Nothing Then
                AddHandler Me.m_Engine.Trains.ListChanged, AddressOf ListChangedHandler
                AddHandler Me.m_Engine.TrainTabs.ListChanged, AddressOf TrainTabsListChangedHandler

                AddHandler Me.m_Engine.CurrentTrainUI_AfterChanged, AddressOf CurrentTrainUI_AfterChange
            End If

            ' The list is rebuilt even when Value is Nothing, which leaves no tabs at all.
            Me.OdswierzListe()
        End Set
    End Property

    Public Property FlowDirection() As FlowDirection
        Get
            Return m_FlowDirection
        End Get
        Set(ByVal Value As FlowDirection)
            ' Only existing pages are updated here. Each page relies on its first control being
            ' the FlowLayoutPanel that OdswierzListe puts there.
            If Value <> m_FlowDirection Then
                m_FlowDirection = Value
                Dim flc As FlowLayoutPanel
                For Each tabC As TabPage In TabControl.TabPages
                    flc = CType(tabC.Controls(0), FlowLayoutPanel)
                    flc.FlowDirection = Value
                Next
            End If
        End Set
    End Property

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ' Sprawdzamy czy trzeba zmienic aktualnie wybrana karte
    Private Sub CurrentTrainUI_AfterChange(ByVal sender As Object, ByVal arg As EventArgs)
        If Engine IsNot Nothing AndAlso Engine.CurrentTrainUI IsNot Nothing Then
            Dim flc As FlowLayoutPanel
            Dim czyOK As Boolean = False
            For Each tab As TabPage In TabControl.TabPages
                If tab.Controls.Count > 0 Then
                    flc = CType(tab.Controls(0), FlowLayoutPanel)
                    If flc.Controls.Count > 0 Then
                        ' Searches tab by tab for the control bound to the current train and stops
                        ' at the first match. Selecting its TrackBar moves focus into that
                        ' control, so Enter reaches Lok_OnEnter and m_AktLokomotywa follows the
                        ' engine.
                        For Each P As Plansza_cLokOld In flc.Controls
                            If P.OurTrain Is Engine.CurrentTrainUI Then
                                ' Trakcja ma być wyświetlona w aktualnej kartce
                                TabControl.SelectedTab = tab
                                P.TrackBar.Select()
                                czyOK = True
                                Exit For
                            End If
                        Next P
                    End If
                End If
                If czyOK Then Exit For
            Next tab
        End If
    End Sub

    Public Sub OdswierzListe()
        ' The tab control stays hidden while pages are torn down and rebuilt, and is shown again
        ' before focus is set.
        Me.TabControl.Hide()

        Dim pierwszyTrain As Train = Nothing
        If Engine IsNot Nothing Then
            pierwszyTrain = Engine.CurrentTrainUI
        End If

        ' Remembered so the same tab index can be restored if it still exists. For example, index
        ' 2 survives when three or more tabs are rebuilt, but not when only two are.
        Dim oldSelIndex As Integer = Me.TabControl.SelectedIndex

        ' Zrobienie czystki
        Dim ctrl As Control
        Dim pu As Control
        For Each tab As TabPage In TabControl.TabPages
            ctrl = CType(tab, TabPage).Controls(0)
            ' Each control is removed from its panel before ClearItem unhooks Enter and disposes
            ' it. Taking index 0 repeatedly empties the panel as the collection shrinks.
            Do While ctrl.Controls.Count > 0
                pu = ctrl.Controls(0)

                ctrl.Controls.RemoveAt(0)
                Me.ClearItem(CType(pu, Plansza_cLokOld))
            Loop
        Next
        TabControl.TabPages.Clear()
        ' The old current control was just disposed, so the reference is dropped. As a result,
        ' SetHeight below gives every new control ZmienWyglad(True).
        Me.m_AktLokomotywa = Nothing

        Dim LokDoSelect As Plansza_cLokOld = Nothing

        ' Tylko jak jakikolwiek jest
        If Me.m_Engine IsNot Nothing Then
            ' Tworzymy zakladki
            Dim tab As TabPage
            For Each trainTab As Train_Tab In Me.m_Engine.TrainTabs
                tab = New TabPage
                tab.Text = trainTab.Name
                tab.ToolTipText = trainTab.Description
                tab.Controls.Add(New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoScroll = True, .FlowDirection = Me.FlowDirection})
                TabControl.TabPages.Add(tab)
            Next

            ' Ustawiamy indeks zakladki
            If oldSelIndex < TabControl.TabPages.Count Then
                TabControl.SelectedIndex = oldSelIndex
            End If

            ' Tworzymy lokomotywy
            Dim tabIdx As Integer
            For Each l As Train In Me.m_Engine.Trains
                ' A train whose TrainTab is not in TrainTabs gets IndexOf -1, so it is reassigned
                ' to the first tab and shown there. This relies on TrainTabs holding at least one
                ' tab.
                tabIdx = m_Engine.TrainTabs.IndexOf(l.TrainTab)

                If tabIdx < 0 Then
                    l.TrainTab = m_Engine.TrainTabs(0)
                    tab = Me.TabControl.TabPages.Item(0)
                Else
                    tab = Me.TabControl.TabPages.Item(tabIdx)
                End If

                Dim flc As FlowLayoutPanel = CType(tab.Controls(0), FlowLayoutPanel)

                Dim obj As Plansza_cLokOld = Me.CreateItem(l)
                flc.Controls.Add(obj)
                If l Is pierwszyTrain Then
                    LokDoSelect = obj
                End If

                Me.SetHeight(obj)
                ' Hidden trains still get a control, kept in list order but invisible, so keyboard
                ' navigation and the fallback focus search skip them.
                obj.Visible = Not l.Hidden
            Next
        End If

        If TabControl.SelectedIndex < 0 AndAlso TabControl.TabPages.Count > 0 Then
            TabControl.SelectedIndex = 0
        End If

        Me.TabControl.Show()

        ' When the remembered train has no control, focus goes to the first visible train on
        ' the first tab that has one, which makes it the current train through Lok_OnEnter.
        If LokDoSelect IsNot Nothing Then
            ' Selecting the TrackBar raises Enter, which makes this control m_AktLokomotywa again
            ' after the reset above.
            LokDoSelect.TrackBar.Select()
        Else
            Dim flc As FlowLayoutPanel
            Dim czyOK As Boolean = False
            For Each tab As TabPage In TabControl.TabPages
                flc = CType(tab.Controls(0), FlowLayoutPanel)
                For Each P As Plansza_cLokOld In flc.Controls
                    If Not P.OurTrain.Hidden Then
                        TabControl.SelectedTab = tab

                        P.TrackBar.Select()
                        czyOK = True
                        Exit For
                    End If
                Next P
                If czyOK Then Exit For
            Next tab
        End If
    End Sub

    Private Sub ListChangedHandler(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)

        ' Additions, deletions and resets rebuild every tab. ItemMoved and any other change type
        ' are ignored.
        Select Case e.ListChangedType
            Case ListChangedType.ItemAdded
                OdswierzListe()
            Case ListChangedType.ItemDeleted
                OdswierzListe()
            Case ListChangedType.Reset
                OdswierzListe()
            Case ListChangedType.ItemChanged
                ' pojedyncze kontrolki
                If e.NewIndex >= 0 AndAlso e.NewIndex < Engine.Trains.Count Then
                    Dim train As Train = Me.Engine.Trains(e.NewIndex)
                    ' tabIdx is the tab where the train should appear now. Comparing it with the
                    ' page that holds the train's control detects a train moved to another tab.
                    Dim tabIdx As Integer = Me.m_Engine.TrainTabs.IndexOf(train.TrainTab)
                    Dim flc As FlowLayoutPanel
                    Dim tr As Plansza_cLokOld
                    For Each tabP As TabPage In Me.TabControl.TabPages
                        flc = CType(tabP.Controls(0), FlowLayoutPanel)
                        For Each tr In flc.Controls
                            If tr.OurTrain Is train Then
                                ' For example, a control found on page 0 for a train whose
                                ' TrainTab now has index 2 forces a full rebuild, while a match
                                ' refreshes only that control. If no control holds the train,
                                ' nothing happens.
                                If Me.TabControl.TabPages.IndexOf(tabP) = tabIdx Then
                                    tr.RefreshLoc()
                                Else
                                    OdswierzListe()
                                End If
                                Exit Sub
                            End If
                        Next
                    Next
                End If
            Case System.ComponentModel.ListChangedType.ItemMoved

        End Select

    End Sub

    Private Sub TrainTabsListChangedHandler(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        OdswierzListe()
    End Sub

    Private Function CreateItem(ByVal l As Train) As Plansza_cLokOld
        ' Each created control is hooked to Lok_OnEnter, and ClearItem removes the same handler
        ' before disposing it.
        Dim SterowanieLokomotywami As New Plansza_cLokOld With {.OurTrain = l}
        ' zapamietanie jaka lokomotywa jest wybrana,
        ' czy to jest potrzebne - nie wiem?? ?? ??
        AddHandler SterowanieLokomotywami.Enter, AddressOf Lok_OnEnter

        Return SterowanieLokomotywami
    End Function

    Private Sub ClearItem(ByVal c As Plansza_cLokOld)
        ' Wyrejestrowac
        RemoveHandler c.Enter, AddressOf Lok_OnEnter
        c.Dispose()
    End Sub

    Private Sub SetHeight(ByVal l As Plansza_cLokOld)
        ' ZmienWyglad(False) goes to the current control and ZmienWyglad(True) to every other,
        ' matching what Lok_OnEnter does when focus changes.
        If l Is m_AktLokomotywa Then
            l.ZmienWyglad(False)
        Else
            l.ZmienWyglad(True)
        End If
    End Sub

    Public Sub Lok_OnEnter(ByVal sender As Object, ByVal e As EventArgs)
        ' The previous control gets ZmienWyglad(True) before the new one is recorded, so at most
        ' one control is left with the False state.
        If Me.m_AktLokomotywa IsNot Nothing Then
            Me.m_AktLokomotywa.ZmienWyglad(True)
        End If

        ' A sender of Nothing clears the engine's current train instead of setting it.
        Me.m_AktLokomotywa = CType(sender, Plansza_cLokOld)

        If Me.m_AktLokomotywa IsNot Nothing Then
            If Engine IsNot Nothing Then
                Engine.CurrentTrainUI = Me.m_AktLokomotywa.OurTrain
            End If
            Me.m_AktLokomotywa.ZmienWyglad(False)
        Else
            If Engine IsNot Nothing Then
                Engine.CurrentTrainUI = Nothing
            End If
        End If
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Sprawdzamy od kogo jest ten cyrk
        Dim FFrm As System.Windows.Forms.Form = Me.FindForm
        ' The hosting Form_Start gets the key first. Normal dialog-key processing runs only when
        ' the form is not a Form_Start or it returns False.
        If TypeOf FFrm Is Form_Start AndAlso CType(FFrm, Form_Start).ProcessDialogKey_Wykonaj(keyData) Then
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    Friend Sub OnKeyDown_Wykonaj(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Down AndAlso Not Me.TabControl.SelectedTab Is Nothing Then
            Dim flc As FlowLayoutPanel = CType(Me.TabControl.SelectedTab.Controls(0), FlowLayoutPanel)
            ' GetChildIndex(..., False) returns -1 when the current control is on another tab, so
            ' Down then searches from index 0. With none current, the search also starts at index 0.
            Dim Akt As Integer = If(Me.m_AktLokomotywa Is Nothing, -1, flc.Controls.GetChildIndex(Me.m_AktLokomotywa, False))

            Dim ActLokomotywa As Plansza_cLokOld
            ' For example, with controls 0 to 4, the current one at 1 and control 2 hidden, focus
            ' moves to 3. Focus raises Enter, so Lok_OnEnter updates m_AktLokomotywa. At the last
            ' visible control, nothing moves.
            For ObrocSie As Integer = Akt + 1 To flc.Controls.Count - 1
                ActLokomotywa = CType(flc.Controls(ObrocSie), Plansza_cLokOld)
                If ActLokomotywa.Visible Then
                    ActLokomotywa.Focus()
                    Exit For
                End If
            Next
            ' Down is marked handled even when focus did not move, so it is never forwarded to the
            ' current control.
            e.Handled = True
        ElseIf e.KeyCode = Keys.Up AndAlso Not Me.TabControl.SelectedTab Is Nothing Then
            Dim flc As FlowLayoutPanel = CType(Me.TabControl.SelectedTab.Controls(0), FlowLayoutPanel)
            ' With no current control, the search starts from Count, so Up focuses the last
            ' visible control.
            Dim Akt As Integer = If(Me.m_AktLokomotywa Is Nothing, flc.Controls.Count, flc.Controls.GetChildIndex(Me.m_AktLokomotywa, False))

            Dim ActLokomotywa As Plansza_cLokOld
            For ObrocSie As Integer = Akt - 1 To 0 Step -1
                ActLokomotywa = CType(flc.Controls(ObrocSie), Plansza_cLokOld)
                If ActLokomotywa.Visible Then
                    ActLokomotywa.Focus()
                    Exit For
                End If
            Next
            e.Handled = True
        End If

        ' Keys other than Up and Down, and arrow keys when no tab is selected, go to the current
        ' control.
        If Me.m_AktLokomotywa IsNot Nothing AndAlso e.Handled = False Then
            Me.m_AktLokomotywa.OnKeyDown_Wykonaj(e)
        End If
    End Sub

    Friend Sub OnKeyUp_Wykonaj(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Key-up events are dropped when there is no current control, and OnKeyPress_Wykonaj below
        ' does the same for key presses.
        If Me.m_AktLokomotywa IsNot Nothing Then
            Me.m_AktLokomotywa.OnKeyUp_Wykonaj(e)
        End If
    End Sub

    Friend Sub OnKeyPress_Wykonaj(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Me.m_AktLokomotywa IsNot Nothing Then
            Me.m_AktLokomotywa.OnKeyPress_Wykonaj(e)
        End If
    End Sub

End Class
