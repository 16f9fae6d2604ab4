' Toolbar click handlers for placing board objects: each button picks a resource image and, in
' most cases, builds a new element object (end track, jump track, switch, track, semaphore or
' device), then hands both to the board control's Tryb_Start together with a cursor mode. The
' board control comes from WezPlanszaCtrl on every click, and when that returns Nothing the click
' does nothing. Handlers wrapped in Try show any exception's message in a box owned by this form
' and then return. The last track group delegates to ToolBar_Tory_Start with an image and two
' numbers instead. Digits in each button name repeat the constructor arguments in order, so
' Zwr15_37 passes 1, 5, 3, 7.
Imports CydaRio
Imports WelraTix

Partial Public Class Form_Start
    Inherits System.Windows.Forms.Form
    Implements ILog

#Region " ToolBar - obiekty plansz"

#Region " ToolBar - Torów końcowy "

    ''' <summary>
    ''' Passes 3 to PlanszaTorKoniec, matching the 3 in the button and resource names; the 5 and 7
    ''' handlers below follow the same pattern, so a new variant needs its button, resource and
    ''' constructor argument kept in step.
    ''' </summary>
    Private Sub ToolStripButton_TorKoniec3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_TorKoniec3.Click
        Try
            ' The board control is fetched on each click rather than cached, so the handler acts
            ' on whatever WezPlanszaCtrl returns at that moment; Nothing means there is no board
            ' to place on, and the click is ignored without a message.
            Dim P As PlanszaCtrl = WezPlanszaCtrl()
            If P IsNot Nothing Then
                ' A new PlanszaTorKoniec is built on every click, so two placements started one
                ' after another do not share one element instance.
                P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.torKoniec_3), New WelraTix.PlanszaTorKoniec(3))
            End If

        Catch ex As Exception
            ' Any exception from the lookup, the resource, the constructor or Tryb_Start ends
            ' here: its message is shown modally over this form and the handler returns normally
            ' instead of letting the exception leave the Click event.
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub ToolStripButton_TorKoniec5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_TorKoniec5.Click
        Try
            Dim P As PlanszaCtrl = WezPlanszaCtrl()
            If P IsNot Nothing Then
                ' Only the resource and the constructor argument differ from the handler above;
                ' the mode, the Nothing check and the error handling are identical.
                P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.torKoniec_5), New WelraTix.PlanszaTorKoniec(5))
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub ToolStripButton_TorKoniec7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_TorKoniec7.Click
        Try
            Dim P As PlanszaCtrl = WezPlanszaCtrl()
            If P IsNot Nothing Then
                P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.torKoniec_7), New WelraTix.PlanszaTorKoniec(7))
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

#End Region

#Region " ToolBar - Torów skoków "

    ''' <summary>
    ''' Jump-track handlers mirror the end-track ones but build PlanszaTorSkok, and this group
    ''' starts at 1, giving arguments 1, 3, 5 and 7 against 3, 5 and 7 for end tracks.
    ''' </summary>
    Private Sub ToolStripButton_TorSkok1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_TorSkok1.Click
        Try
            Dim P As PlanszaCtrl = WezPlanszaCtrl()
            If P IsNot Nothing Then
                P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.torSkok_1), New WelraTix.PlanszaTorSkok(1))
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub ToolStripButton_TorSkok3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_TorSkok3.Click
        Try
            Dim P As PlanszaCtrl = WezPlanszaCtrl()
            If P IsNot Nothing Then
                P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.torSkok_3), New WelraTix.PlanszaTorSkok(3))
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub ToolStripButton_TorSkok5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_TorSkok5.Click
        Try
            Dim P As PlanszaCtrl = WezPlanszaCtrl()
            If P IsNot Nothing Then
                P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.torSkok_5), New WelraTix.PlanszaTorSkok(5))
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

    Private Sub ToolStripButton_TorSkok7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_TorSkok7.Click
        Try
            Dim P As PlanszaCtrl = WezPlanszaCtrl()
            If P IsNot Nothing Then
                ' Same shape again; resource torSkok_7 goes with argument 7, and a mismatch would
                ' show one image while placing a different element.
                P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.torSkok_7), New WelraTix.PlanszaTorSkok(7))
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub

#End Region

#Region " ToolBar - zwrotnice "

    ''' <summary>
    ''' The four current switches pass rotations of one pattern: (1,5,3,7), (3,7,5,1), (5,1,7,3),
    ''' (7,3,1,5). Each handler's first pair is the previous handler's second pair, and within a
    ''' handler the second pair is the first pair plus 2 wrapped past 7, e.g. 7 + 2 gives 1.
    ''' </summary>
    Private Sub ToolStripButton_Zwr15_37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr15_37.Click
        Try
            Dim P As PlanszaCtrl = WezPlanszaCtrl()
            If P IsNot Nothing Then
                P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_15_37), New WelraTix.Switch(1, 5, 3, 7))
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try

    End Sub
	''' <summary>
	''' Name Zwr37_51 and arguments 3, 7, 5, 1 follow the name's digit order; resource
	''' zwrotnica_37_51 carries the same digits.
	''' </summary>
	Private Sub ToolStripButton_Zwr37_51_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr37_51.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_37_51), New WelraTix.Switch(3, 7, 5, 1))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	Private Sub ToolStripButton_Zwr51_73_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr51_73.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_51_73), New WelraTix.Switch(5, 1, 7, 3))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	''' <summary>
	''' Closes the rotation: its second pair (1,5) is the first pair of the Zwr15_37 handler.
	''' </summary>
	Private Sub ToolStripButton_Zwr73_15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr73_15.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_73_15), New WelraTix.Switch(7, 3, 1, 5))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub

#End Region

#Region " ToolBar - Torów "

	''' <summary>
	''' Straight tracks use PlanszaTor with four arguments. Tor15_37 and Tor37_15 pass the same two
	''' pairs in swapped order, (1,5,3,7) versus (3,7,1,5), so pair order matters and each order has
	''' its own image.
	''' </summary>
	Private Sub ToolStripButton_Tor15_37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor15_37.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.tor_15_37), New WelraTix.PlanszaTor(1, 5, 3, 7))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	Private Sub ToolStripButton_Tor37_15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor37_15.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.tor_37_15), New WelraTix.PlanszaTor(3, 7, 1, 5))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	''' <summary>
	''' Even-valued counterpart of the two handlers above: (0,4,2,6) here and (2,6,0,4) in the next
	''' handler.
	''' </summary>
	Private Sub ToolStripButton_Tor04_26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor04_26.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.tor_04_26), New WelraTix.PlanszaTor(0, 4, 2, 6))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	Private Sub ToolStripButton_Tor26_04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor26_04.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.tor_26_04), New WelraTix.PlanszaTor(2, 6, 0, 4))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub

#End Region

#Region " ToolBar - semafory "

	''' <summary>
	''' Semaphore takes two values and a Boolean. This button passes True with resource semafor2,
	''' while ToolStripButton_Semafor2 passes False with resource semafor, so image and flag are
	''' crossed relative to the button names and must stay paired as written.
	''' </summary>
	Private Sub ToolStripButton_Semafor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Semafor.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.semafor2), New WelraTix.Semaphore(1, 5, True))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	Private Sub ToolStripButton_Semafor2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Semafor2.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.semafor), New WelraTix.Semaphore(1, 5, False))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	''' <summary>
	''' Semaphore2 adds a fourth argument, passed as 0 by both handlers; the flag and image pairing
	''' follows the older semaphore buttons, with semafor2_new going with True.
	''' </summary>
	Private Sub ToolStripButton_SemaforNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_SemaforNew.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.semafor2_new), New WelraTix.Semaphore2(1, 5, True, 0))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	''' <summary>
	''' The False variant of the handler above, paired with resource semafor_new.
	''' </summary>
	Private Sub ToolStripButton_SemaforNew_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_SemaforNew_2.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.semafor_new), New WelraTix.Semaphore2(1, 5, False, 0))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub

#End Region

#Region " ToolBar - inne "

	''' <summary>
	''' The only handler here that uses trybBlok and passes Nothing as the element, so Tryb_Start
	''' gets no template object from this button in that mode.
	''' </summary>
	Private Sub ToolStripButton_Blok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Blok.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybBlok, (My.Resources.blok), Nothing)
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	''' <summary>
	''' Device is built with no arguments, unlike the other elements in this file, and is placed
	''' with the WlaczWylacz image.
	''' </summary>
	Private Sub ToolStripButton_Urzadzenie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Urzadzenie.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.WlaczWylacz), New WelraTix.Device())
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub

#End Region

#Region " Stare jeszcze wersje zwrotnic do skasowania "

	''' <summary>
	''' Three-argument Switch overload: an odd pair followed by one single value, e.g. Zwr15_4
	''' passes (1,5,4). The eight handlers in this region give each of the four odd pairs two single
	''' values: 15 with 4 and 6, 51 with 0 and 2, 37 with 0 and 6, 73 with 2 and 4.
	''' </summary>
	Private Sub ToolStripButton_Zwr15_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr15_4.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_15_4), New WelraTix.Switch(1, 5, 4))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	Private Sub ToolStripButton_Zwr15_6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr15_6.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_15_6), New WelraTix.Switch(1, 5, 6))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	Private Sub ToolStripButton_Zwr51_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr51_0.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_51_0), New WelraTix.Switch(5, 1, 0))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	Private Sub ToolStripButton_Zwr51_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr51_2.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_51_2), New WelraTix.Switch(5, 1, 2))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	''' <summary>
	''' Pair (3,7) with single value 0; its partner below passes 6.
	''' </summary>
	Private Sub ToolStripButton_Zwr37_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr37_0.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_37_0), New WelraTix.Switch(3, 7, 0))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	Private Sub ToolStripButton_Zwr37_6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr37_6.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_37_6), New WelraTix.Switch(3, 7, 6))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	Private Sub ToolStripButton_Zwr73_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr73_2.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_73_2), New WelraTix.Switch(7, 3, 2))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	Private Sub ToolStripButton_Zwr73_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr73_4.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_73_4), New WelraTix.Switch(7, 3, 4))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub

#End Region

#Region " ToolBar - Torów wyciąg "

	''' <summary>
	''' These handlers have no Try block and no board lookup of their own. They pass the resource
	''' and the two digits from the button name, here 0 and 3, straight to ToolBar_Tory_Start, so
	''' any lookup or error handling for them happens inside that method.
	''' </summary>
	Private Sub ToolStripButton_Tor03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor03.Click
		Me.ToolBar_Tory_Start(My.Resources.tor_03, 0, 3)
	End Sub
	Private Sub ToolStripButton_Tor05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor05.Click
		Me.ToolBar_Tory_Start(My.Resources.tor_05, 0, 5)
	End Sub
	Private Sub ToolStripButton_Tor25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor25.Click
		Me.ToolBar_Tory_Start(My.Resources.tor_25, 2, 5)
	End Sub
	Private Sub ToolStripButton_Tor27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor27.Click
		Me.ToolBar_Tory_Start(My.Resources.tor_27, 2, 7)
	End Sub
	''' <summary>
	''' In all eight handlers of this region the first number is the smaller one, as in the button
	''' name: 0 with 3 or 5, 2 with 5 or 7, 1 with 4 or 6, then 4 with 7 and 3 with 6.
	''' </summary>
	Private Sub ToolStripButton_Tor14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor14.Click
		Me.ToolBar_Tory_Start(My.Resources.tor_14, 1, 4)
	End Sub
	Private Sub ToolStripButton_Tor47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor47.Click
		Me.ToolBar_Tory_Start(My.Resources.tor_47, 4, 7)
	End Sub
	Private Sub ToolStripButton_Tor16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor16.Click
		Me.ToolBar_Tory_Start(My.Resources.tor_16, 1, 6)
	End Sub
	Private Sub ToolStripButton_Tor36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Tor36.Click
		Me.ToolBar_Tory_Start(My.Resources.tor_36, 3, 6)
	End Sub

#End Region

	''' <summary>
	''' Four-argument switch whose second pair is even-valued, unlike the odd-only switches above:
	''' Zwr15_46 passes (1,5,4,6), the two single values of Zwr15_4 and Zwr15_6 combined in one
	''' element.
	''' </summary>
	Private Sub ToolStripButton_Zwr15_46_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr15_46.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_15_46), New WelraTix.Switch(1, 5, 4, 6))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	''' <summary>
	''' Zwr37_60 passes (3,7,6,0), keeping the name's digit order, so 6 comes before 0 here.
	''' </summary>
	Private Sub ToolStripButton_Zwr37_60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr37_60.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_37_60), New WelraTix.Switch(3, 7, 6, 0))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	''' <summary>
	''' (5,1,0,2) makes the same combination for the 5,1 pair, merging the single values of Zwr51_0
	''' and Zwr51_2.
	''' </summary>
	Private Sub ToolStripButton_Zwr51_02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr51_02.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_51_02), New WelraTix.Switch(5, 1, 0, 2))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub
	''' <summary>
	''' (7,3,2,4) merges Zwr73_2 and Zwr73_4. Each of these four combined switches uses the same two
	''' even values as the two three-argument handlers for its pair.
	''' </summary>
	Private Sub ToolStripButton_Zwr73_24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_Zwr73_24.Click
		Try
			Dim P As PlanszaCtrl = WezPlanszaCtrl()
			If P IsNot Nothing Then
				P.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, (My.Resources.zwrotnica_73_24), New WelraTix.Switch(7, 3, 2, 4))
			End If

		Catch ex As Exception
			MessageBox.Show(Me, ex.Message)
		End Try

	End Sub

#End Region

End Class
