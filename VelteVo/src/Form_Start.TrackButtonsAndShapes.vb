' Wires the start form's toolbar buttons and menu items to the PlanszaCtrl returned by
' WezPlanszaCtrl, and to the train held in Engine.CurrentTrainUI. Track-element handlers build a
' new switch, track end, track jump, speed-limit cell or turntable and pass it, with a resource
' image, to Tryb_Start in trybNowyElement mode. Drawing handlers build a shape, copy the toolbar's
' border and fill settings into it through GetShapeColors, and pass it to Tryb_StartDrawing. The
' fill and border controls reuse GetShapeColors on a throwaway shape to push the same settings to
' the current shape, reading the m_FillDirection field that the direction items write. Every
' handler catches any exception and shows only its message, in a box owned by this form.
Imports WelraTix
Imports WelraTix.Shapes

Partial Public Class Form_Start
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------

#Region "Toolbar Plansza"

    ''' <summary>
    ''' Builds a cross switch whose corner arguments pair corner 1 with 5 and corner 0 with 4. The
    ''' digits in the button and resource names follow the corner numbers: 15_04 means Corner1_Top
    ''' with Corner5_Bottom, then Corner0_LeftTop with Corner4_RightBottom. If WezPlanszaCtrl
    ''' returns Nothing, the click does nothing.
    ''' </summary>
    Private Sub ToolStripButton_Ang_15_04_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Ang_15_04.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                ' All four cross-switch buttons pass CrossSwitch_1Motor and Types2.Normal. Only
                ' the four corners and the cursor image change between them.
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.angielski_15_04, New WelraTix.Switch(Corners.Corner1_Top, Corners.Corner5_Bottom, Corners.Corner0_LeftTop, Corners.Corner4_RightBottom, WelraTix.Switch.Types.CrossSwitch_1Motor, WelraTix.Switch.Types2.Normal))
            End If
        Catch ex As Exception
            ' An exception from the lookup, the Switch constructor or Tryb_Start lands here. Only
            ' its message is shown, and the box is owned by this form.
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern with pairs 1–5 and 2–6 (Corner2_RightTop, Corner6_LeftBottom), matching the
    ''' 15_26 image.
    ''' </summary>
    Private Sub ToolStripButton_Ang_15_26_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Ang_15_26.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.angielski_15_26, New WelraTix.Switch(Corners.Corner1_Top, Corners.Corner5_Bottom, Corners.Corner2_RightTop, Corners.Corner6_LeftBottom, WelraTix.Switch.Types.CrossSwitch_1Motor, WelraTix.Switch.Types2.Normal))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Pairs 3–7 (Corner3_Right, Corner7_Left) with 2–6.
    ''' </summary>
    Private Sub ToolStripButton_Ang_37_26_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Ang_37_26.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.angielski_37_26, New WelraTix.Switch(Corners.Corner3_Right, Corners.Corner7_Left, Corners.Corner2_RightTop, Corners.Corner6_LeftBottom, WelraTix.Switch.Types.CrossSwitch_1Motor, WelraTix.Switch.Types2.Normal))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Pairs 3–7 with 4–0. The second pair is passed as Corner4_RightBottom then Corner0_LeftTop,
    ''' in the order the name 40 gives, whereas 15_04 passes Corner0 first.
    ''' </summary>
    Private Sub ToolStripButton_Ang_37_40_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Ang_37_40.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.angielski_37_40, New WelraTix.Switch(Corners.Corner3_Right, Corners.Corner7_Left, Corners.Corner4_RightBottom, Corners.Corner0_LeftTop, WelraTix.Switch.Types.CrossSwitch_1Motor, WelraTix.Switch.Types2.Normal))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Plain diagonal tracks go through ToolBar_Tory_Start rather than building the element here.
    ''' The 26 button passes Corner2_RightTop and Corner6_LeftBottom as its two corners.
    ''' </summary>
    Private Sub ToolStripButton_Tor26_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Tor26.Click
        ToolBar_Tory_Start(My.Resources.tor_26, Corners.Corner2_RightTop, Corners.Corner6_LeftBottom)
    End Sub

    ''' <summary>
    ''' Like Tor26 but on the other diagonal: Corner4_RightBottom and Corner0_LeftTop.
    ''' </summary>
    Private Sub ToolStripButton_Tor48_Click(sender As Object, e As EventArgs) Handles ToolStripButton_Tor48.Click
        ToolBar_Tory_Start(My.Resources.tor_48, Corners.Corner4_RightBottom, Corners.Corner0_LeftTop)
    End Sub

    ''' <summary>
    ''' Track-end elements take a single corner. The four TorKoniec buttons cover the even corners
    ''' 0, 2, 4 and 6, named LeftTop, RightTop, RightBottom and LeftBottom, each with its own image.
    ''' </summary>
    Private Sub ToolStripButton_TorKoniec0_Click(sender As Object, e As EventArgs) Handles ToolStripButton_TorKoniec0.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.torKoniec_0, New PlanszaTorKoniec(Corners.Corner0_LeftTop))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_TorKoniec2_Click(sender As Object, e As EventArgs) Handles ToolStripButton_TorKoniec2.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.torKoniec_2, New PlanszaTorKoniec(Corners.Corner2_RightTop))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_TorKoniec4_Click(sender As Object, e As EventArgs) Handles ToolStripButton_TorKoniec4.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.torKoniec_4, New PlanszaTorKoniec(Corners.Corner4_RightBottom))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The last track-end variant: corner 6, LeftBottom.
    ''' </summary>
    Private Sub ToolStripButton_TorKoniec6_Click(sender As Object, e As EventArgs) Handles ToolStripButton_TorKoniec6.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.torKoniec_6, New PlanszaTorKoniec(Corners.Corner6_LeftBottom))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Track-jump elements use the same single-corner scheme as the track ends, with a
    ''' PlanszaTorSkok and a torSkok image per corner.
    ''' </summary>
    Private Sub ToolStripButton_TorSkok0_Click(sender As Object, e As EventArgs) Handles ToolStripButton_TorSkok0.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.torSkok_0, New PlanszaTorSkok(Corners.Corner0_LeftTop))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_TorSkok2_Click(sender As Object, e As EventArgs) Handles ToolStripButton_TorSkok2.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.torSkok_2, New PlanszaTorSkok(Corners.Corner2_RightTop))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ToolStripButton_TorSkok4_Click(sender As Object, e As EventArgs) Handles ToolStripButton_TorSkok4.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.torSkok_4, New PlanszaTorSkok(Corners.Corner4_RightBottom))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Corner 6 completes the four even corners for track jumps.
    ''' </summary>
    Private Sub ToolStripButton_TorSkok6_Click(sender As Object, e As EventArgs) Handles ToolStripButton_TorSkok6.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.torSkok_6, New PlanszaTorSkok(Corners.Corner6_LeftBottom))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Speed-limit cells take the two corners of their straight run: here Corner1_Top and
    ''' Corner5_Bottom.
    ''' </summary>
    Private Sub ToolStripButton_SpeedLimit15_Click(sender As Object, e As EventArgs) Handles ToolStripButton_SpeedLimit15.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.speedlimit_15, New SpeedLimitCell(Corners.Corner1_Top, Corners.Corner5_Bottom))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The 37 variant passes Corner3_Right and Corner7_Left to the same SpeedLimitCell constructor.
    ''' </summary>
    Private Sub ToolStripButton_SpeedLimit37_Click(sender As Object, e As EventArgs) Handles ToolStripButton_SpeedLimit37.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.speedlimit_15, New SpeedLimitCell(Corners.Corner3_Right, Corners.Corner7_Left))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A Turntable is passed with whatever defaults its constructor sets.
    ''' </summary>
    Private Sub TurntableToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TurntableToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.turntable, New Turntable())
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A transfer table is the same Turntable class, configured before it is handed over: eight
    ''' tracks, vertical, with IsTransferTable set, and shown with the turntable2 image.
    ''' </summary>
    Private Sub TransferTableToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TransferTableToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                Dim table As New Turntable()
                ' These properties are set before Tryb_Start, so the element it receives already
                ' carries the transfer-table settings.
                table.Tracks_Count = 8
                table.IsVerticalTransfertable = True
                table.IsTransferTable = True
                plansza.Tryb_Start(PlanszaCtrl.TrybyKursora.trybNowyElement, My.Resources.turntable2, table)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region


#Region "Drawings"

    ''' <summary>
    ''' Selection and deletion use the Tryb_StartDrawing overload that takes a cursor mode and an
    ''' image but no shape. Both pass Drawings_Strzalka and differ only in trybDrawingSelect versus
    ''' trybDrawingDelete.
    ''' </summary>
    Private Sub Drawings_SelectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Drawings_SelectToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_StartDrawing(PlanszaCtrl.TrybyKursora.trybDrawingSelect, My.Resources.Drawings_Strzalka)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletion mode, set up exactly like selection apart from the mode value.
    ''' </summary>
    Private Sub DeleteShapeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteShapeToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                plansza.Tryb_StartDrawing(PlanszaCtrl.TrybyKursora.trybDrawingDelete, My.Resources.Drawings_Strzalka)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Line and Lines items build the same Shape_Lines class and differ only in the constructor
    ''' flag: True here, False in the Lines handler.
    ''' </summary>
    Private Sub Shapes_Line_ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Drawings_Line_ToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                Dim shape As New Shape_Lines(True)
                ' GetShapeColors runs before Tryb_StartDrawing, so the new shape starts with the
                ' border colour, fill flag, fill colours and gradient direction shown on the
                ' toolbar at this moment.
                GetShapeColors(shape)
                plansza.Tryb_StartDrawing(My.Resources.Drawings_Line, shape)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Shapes_Lines_ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Drawings_Lines_ToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                Dim shape As New Shape_Lines(False)
                GetShapeColors(shape)
                plansza.Tryb_StartDrawing(My.Resources.Drawings_Lines, shape)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub RectangleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RectangleToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                Dim shape As New Shape_Rect()
                GetShapeColors(shape)
                plansza.Tryb_StartDrawing(My.Resources.Drawings_Rect, shape)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Circle and Ellipse share Shape_Circle. IsEllipse is set explicitly (False here, True in the
    ''' Ellipse handler), so neither depends on the constructor's default.
    ''' </summary>
    Private Sub CircleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CircleToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                Dim shape As New Shape_Circle()
                shape.IsEllipse = False
                GetShapeColors(shape)
                plansza.Tryb_StartDrawing(My.Resources.Drawings_Circle, shape)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub EllipseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EllipseToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                Dim shape As New Shape_Circle()
                shape.IsEllipse = True
                GetShapeColors(shape)
                plansza.Tryb_StartDrawing(My.Resources.Drawings_Ellipse, shape)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ArcToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ArcToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                Dim shape As New Shape_Arc()
                GetShapeColors(shape)
                plansza.Tryb_StartDrawing(My.Resources.Drawings_Arc, shape)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub TextToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TextToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                Dim shape As New Shape_Text()
                GetShapeColors(shape)
                ' The default caption comes from the resources. GetShapeColors does not touch
                ' Text, so the order of these two steps does not matter.
                shape.Text = My.Resources.TextToolStripMenuItem_DefaultText
                plansza.Tryb_StartDrawing(My.Resources.Drawings_Text, shape)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A picture is placed as a Shape_Rect built from an image the user picks, and uses the
    ''' rectangle cursor image.
    ''' </summary>
    Private Sub PictureToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PictureToolStripMenuItem.Click
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                Dim dialog As New OpenFileDialog()
                ' With CheckFileExists set, the dialog refuses a name that does not exist, so
                ' FileName names an existing file when OK comes back.
                dialog.CheckFileExists = True
                dialog.Filter = My.Resources.Systemy_fLokomotywy_Picture_Filter
                ' Cancelling leaves the board mode unchanged and shows nothing.
                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    ' A file that exists but is not a readable image makes Image.FromFile throw.
                    ' The Catch below then shows the message, and no drawing starts.
                    Dim picture As Image = Image.FromFile(dialog.FileName)
                    Dim shape As New Shape_Rect(picture)
                    GetShapeColors(shape)
                    plansza.Tryb_StartDrawing(My.Resources.Drawings_Rect, shape)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the toolbar state into a shape: BorderColor from the border picker, Filled from
    ''' Fill_ToolStripButton.Checked, the two fill colours from their pickers, and FillMode from
    ''' m_FillDirection. It prepares new shapes and also fills the carrier shapes that
    ''' SetBorderColor and SetFillColors pass to the board, so a toolbar setting added here reaches
    ''' both paths.
    ''' </summary>
    Private Sub GetShapeColors(s As ShapeBase)
        s.BorderColor = BorderPen_ToolStripColorPicker.Color
        s.Filled = Fill_ToolStripButton.Checked
        s.FillColor1 = FillColor1_ToolStripColorPicker.Color
        s.FillColor2 = FillColor2_ToolStripColorPicker2.Color
        ' m_FillDirection is written by the four direction handlers below. Each sets it before
        ' calling SetFillColors, so this line reads the new value.
        s.FillMode = m_FillDirection
    End Sub

#End Region

#Region "Drawings - FILL"

    ''' <summary>
    ''' Both a new colour choice and a click on the button part of the picker reapply the border
    ''' colour to the current shape.
    ''' </summary>
    Private Sub BorderPen_ToolStripColorPicker_SelectedColorChanged(sender As Object, e As EventArgs) Handles BorderPen_ToolStripColorPicker.SelectedColorChanged, BorderPen_ToolStripColorPicker.ButtonPortionClicked
        SetBorderColor()
    End Sub

    ''' <summary>
    ''' Toggling fill goes through SetFillColors, which passes the button's current Checked state as
    ''' Filled.
    ''' </summary>
    Private Sub Fill_ToolStripButton_Click(sender As Object, e As EventArgs) Handles Fill_ToolStripButton.Click
        SetFillColors()
    End Sub

    ''' <summary>
    ''' Picking a fill colour also switches fill on first. GetShapeColors then reads Filled as True,
    ''' so the current shape receives the new colour together with fill enabled.
    ''' </summary>
    Private Sub FillColor1_ToolStripColorPicker_SelectedColorChanged(sender As Object, e As EventArgs) Handles FillColor1_ToolStripColorPicker.SelectedColorChanged, FillColor1_ToolStripColorPicker.ButtonPortionClicked
        Fill_ToolStripButton.Checked = True
        SetFillColors()
    End Sub

    ''' <summary>
    ''' Same rule for the second gradient colour.
    ''' </summary>
    Private Sub FillColor2_ToolStripColorPicker2_SelectedColorChanged(sender As Object, e As EventArgs) Handles FillColor2_ToolStripColorPicker2.SelectedColorChanged, FillColor2_ToolStripColorPicker2.ButtonPortionClicked
        Fill_ToolStripButton.Checked = True
        SetFillColors()
    End Sub

    ''' <summary>
    ''' Each direction item stores its LinearGradientMode, copies its own icon onto the drop-down
    ''' button so the button shows the active direction, then reapplies the fill.
    ''' </summary>
    Private Sub Fill_HorizontalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Fill_HorizontalToolStripMenuItem.Click
        m_FillDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        FillDirection_ToolStripDropDownButton1.Image = Fill_HorizontalToolStripMenuItem.Image
        SetFillColors()
    End Sub

    Private Sub Fill_VerticalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Fill_VerticalToolStripMenuItem.Click
        m_FillDirection = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        FillDirection_ToolStripDropDownButton1.Image = Fill_VerticalToolStripMenuItem.Image
        SetFillColors()
    End Sub

    Private Sub Fill_ForwardDiagonalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Fill_ForwardDiagonalToolStripMenuItem.Click
        m_FillDirection = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        FillDirection_ToolStripDropDownButton1.Image = Fill_ForwardDiagonalToolStripMenuItem.Image
        SetFillColors()
    End Sub

    Private Sub Fill_BackwardDiagonalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Fill_BackwardDiagonalToolStripMenuItem.Click
        m_FillDirection = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        FillDirection_ToolStripDropDownButton1.Image = Fill_BackwardDiagonalToolStripMenuItem.Image
        SetFillColors()
    End Sub

    ''' <summary>
    ''' Builds a temporary Shape_Lines only to carry the toolbar values, and lets
    ''' CurrShape_SetBorderColorFrom take the border colour from it. Any ShapeBase would serve,
    ''' because GetShapeColors accepts the base type.
    ''' </summary>
    Private Sub SetBorderColor()
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                Dim shape As New Shape_Lines(True)
                GetShapeColors(shape)
                plansza.CurrShape_SetBorderColorFrom(shape)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same carrier approach for fill: the temporary shape holds Filled, both fill colours and
    ''' FillMode, and CurrShape_SetFillColorsFrom reads them from it.
    ''' </summary>
    Private Sub SetFillColors()
        Try
            Dim plansza As PlanszaCtrl = WezPlanszaCtrl()
            If plansza IsNot Nothing Then
                Dim shape As New Shape_Lines(True)
                GetShapeColors(shape)
                plansza.CurrShape_SetFillColorsFrom(shape)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region


#Region "Engine"

    ''' <summary>
    ''' Rebuilds the train context menu from Engine.CurrentTrainUI each time it opens. With no
    ''' current train, the shunting and resource items are hidden and true-throttle is unchecked.
    ''' With a train, the resource item is hidden in remote mode, and the remaining items follow the
    ''' train's own flags.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles LocContextMenuStrip.Opening
        Try
            If Engine.CurrentTrainUI Is Nothing Then
                ShuntingModeToolStripMenuItem.Visible = False
                ResourcesToolStripMenuItem.Visible = False
                TrueThrotleModeToolStripMenuItem.Checked = False
            Else
                ShuntingModeToolStripMenuItem.Visible = True
                If Engine.isRemoteMode() Then
                    ResourcesToolStripMenuItem.Visible = False
                Else
                    ResourcesToolStripMenuItem.Visible = True
                End If
                With Engine.CurrentTrainUI
                    ' Shunting can be toggled only when the train has a positive shunting speed
                    ' limit. A limit of 0 km/h leaves the item visible but disabled.
                    ShuntingModeToolStripMenuItem.Enabled = .Speed_MaximumShuntingKmH > 0
                    ShuntingModeToolStripMenuItem.Checked = .ShuntingMode
                    ResetSecondDistanceMilageToolStripMenuItem.Enabled = .Distance2Enable
                    ' Each load item is enabled only when the train's matching CoalShow, WaterShow
                    ' or OilShow flag is set.
                    LoadCoalToolStripMenuItem.Enabled = .CoalShow
                    LoadWaterToolStripMenuItem.Enabled = .WaterShow
                    LoadOilToolStripMenuItem.Enabled = .OilShow
                    TrueThrotleModeToolStripMenuItem.Checked = .TrueThrottle_IsOn
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Flips the train's shunting mode, then calls SpeedCheckAndCorrect, so the speed check runs
    ''' with the new mode already in place.
    ''' </summary>
    Private Sub ShuntingModeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShuntingModeToolStripMenuItem.Click
        Try
            If Engine.CurrentTrainUI IsNot Nothing Then
                Dim train As Train = Engine.CurrentTrainUI
                train.ShuntingMode = Not train.ShuntingMode
                train.SpeedCheckAndCorrect(Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub ResetSecondDistanceMilageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResetSecondDistanceMilageToolStripMenuItem.Click
        Try
            ' AndAlso stops the confirmation box from being built when there is no current train,
            ' since its text formats that train's Name. Only a Yes answer calls Distance2Reset.
            If Engine.CurrentTrainUI IsNot Nothing AndAlso MessageBox.Show(Me, String.Format(My.Resources.Form_Start_ResetDistance2, Engine.CurrentTrainUI.Name), Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Engine.CurrentTrainUI.Distance2Reset()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

#End Region

End Class
