Imports WelraTix

''' <summary>
''' The engine's stored routes (Engine.Routes). A new route is searched over the track from an end
''' of one block into an end of another, whatever routes are already stored there. Set throws the
''' route's switches (Routes_SetRoute) and then highlights it on the board, which the engine allows
''' only outside edit mode.
''' </summary>
Public Class Plansza_fRoutes

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        For Each cb As ComboBox In New ComboBox() {ComboBox_KoniecZ, ComboBox_KoniecDo}
            cb.Items.AddRange(New Object() {Block.BlockEnds.RightTopEnd, Block.BlockEnds.LeftBottomEnd})
            cb.SelectedIndex = 0
        Next
        ' Each block combo gets its own copy of the list, or both would follow one position.
        For Each cb As ComboBox In New ComboBox() {ComboBox_BlokZ, ComboBox_BlokDo}
            cb.DisplayMember = "Name"
            cb.DataSource = New ArrayList(OurEngine.Blocks)
        Next
        ListBox_Routes.DisplayMember = "Name"
        ListBox_Routes.DataSource = OurEngine.Routes
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        If OurStartForm IsNot Nothing Then OurStartForm.OknoRoutes = Nothing
        MyBase.OnClosed(e)
    End Sub

    Private ReadOnly Property Wybrana() As Route
        Get
            Return TryCast(ListBox_Routes.SelectedItem, Route)
        End Get
    End Property

    Private Sub ListBox_Routes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox_Routes.SelectedIndexChanged
        Dim r As Route = Wybrana
        TextBox_Nazwa.Text = If(r Is Nothing, "", r.Name)
        PokazWezly()
    End Sub

    ''' <summary>
    ''' One line per node: the cell's place, its block or switch, and the corners it is entered and
    ''' left by.
    ''' </summary>
    Private Sub PokazWezly()
        ListBox_Wezly.Items.Clear()
        If Wybrana Is Nothing Then Return
        For Each n As RouteNode In Wybrana.Nodes
            Dim c As CellBase = n.Cell
            Dim opis As String = ""
            If c.Block IsNot Nothing Then
                opis = c.Block.ToString
            ElseIf TypeOf c Is Switch OrElse TypeOf c Is Turntable Then
                opis = c.ToString
            End If
            ListBox_Wezly.Items.Add(String.Format("{0},{1} {2} ({3} > {4})", c.X, c.Y, opis, n.EnterCorner, n.LeaveCorner))
        Next
    End Sub

    Private Sub TextBox_Nazwa_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Nazwa.Validated
        Dim r As Route = Wybrana
        If r Is Nothing OrElse r.Name = TextBox_Nazwa.Text Then Return
        r.Name = TextBox_Nazwa.Text
        ' Route tells no one of a new name, so the list is told.
        OurEngine.Routes.ResetItem(OurEngine.Routes.IndexOf(r))
    End Sub

    Private Sub Button_Nowy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Nowy.Click
        Try
            Dim bZ As Block = CType(ComboBox_BlokZ.SelectedItem, Block)
            Dim bDo As Block = CType(ComboBox_BlokDo.SelectedItem, Block)
            If bZ Is Nothing OrElse bDo Is Nothing Then Return
            Dim kZ As Block.BlockEnds = CType(ComboBox_KoniecZ.SelectedItem, Block.BlockEnds)
            Dim kDo As Block.BlockEnds = CType(ComboBox_KoniecDo.SelectedItem, Block.BlockEnds)
            ' The search runs on a temporary route, which stays out of Engine.Routes.
            Dim tmp As New Route(True, OurEngine)
            Dim wp0 As New RouteNode(tmp, bZ.CellEnd(kZ), bZ.Cell_Corner(kZ, False), bZ.Cell_Corner(kZ, True))
            If Not tmp.CreateToCell(bDo.CellEnd(kDo), bDo.Cell_Corner(kDo, True), True) Then
                Throw New ApplicationException("Can't find route from block '" & bZ.Name & "' to block '" & bDo.Name & "'")
            End If
            ' The new route joins the list before its nodes, so they are shown here.
            ListBox_Routes.SelectedItem = tmp.Clone(False, bZ.Name & " - " & bDo.Name)
            PokazWezly()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_UsunWezly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_UsunWezly.Click
        Try
            Dim r As Route = Wybrana
            If r Is Nothing OrElse ListBox_Wezly.SelectedIndex < 0 Then Return
            r.DeleteToEnd(r.Nodes(ListBox_Wezly.SelectedIndex), True)
            PokazWezly()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Usun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Usun.Click
        Try
            Dim r As Route = Wybrana
            If r Is Nothing Then Return
            If MessageBox.Show(Me, String.Format("Delete route '{0}'?", r.Name), "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
            If OurEngine.Routes_Highlighted Is r Then OurEngine.Routes_Highlighted = Nothing
            OurEngine.Routes.Remove(r)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Button_Ustaw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Ustaw.Click
        Try
            Dim r As Route = Wybrana
            If r Is Nothing Then Return
            Dim callback As New EndOfJobCallback(AddressOf Ustawiono, OurEngine.SynchContx)
            callback.Param = r
            OurEngine.Routes_SetRoute(r, callback)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub Ustawiono(ByVal arg As Object, ByVal callback As EndOfJobCallback)
        If callback.WasException IsNot Nothing Then
            OurEngine.Log_Exception(callback.WasException, "Set Route: ")
        ElseIf Not OurEngine.EditMode Then
            OurEngine.Routes_Highlighted = CType(callback.Param, Route)
        End If
    End Sub

    Private Sub Button_Zamknij_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Zamknij.Click
        Me.Close()
    End Sub

End Class
