' Collects blocks that need a train and lets the user assign each one a train from a filtered
' list. Blocks arrive through OurAddBlock, which refreshes the train list each time it is called.
' The list holds engine trains that are not hidden, not flagged NotForBlock and not bound to a
' block. Binding sets the selected block's CurrentTrain and then skips that block. Skipping
' removes the block and refreshes the trains; the form closes once no blocks remain. Enter without
' modifiers acts as Bind.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices
Imports WelraTix

Public Class Plansza_fBindEngine
    Inherits FormBase
    ''' <summary>
    ''' Blocks waiting for a train, in the order added; the same object is never listed twice.
    ''' </summary>
    Private lBlocks As New BindingList(Of Block)
    Private lTrains As New BindingList(Of Train)
    Public Sub New()
        ' To jest wymagane przez projektanta.
        InitializeComponent()
        ' Dodaj funkcje inicjacji po wywołaniu polecenia InitializeComponent().
        Blocks_ListBox.DataSource = lBlocks
        Trains_ListBox.DataSource = lTrains
    End Sub

    Private Sub Plansza_fBindEngine_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Trains_ListBox.Focus()
    End Sub

    Protected Overrides Sub OnClosed(e As EventArgs)
        ' Drops the start form's reference to this window once it has closed.
        If (ourStartForm.OknoBindEngineToBlock IsNot Nothing) Then
            ourStartForm.OknoBindEngineToBlock = Nothing
        End If
        MyBase.OnClosed(e)
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        ' Enter with no Shift, Ctrl or Alt triggers Bind and is marked handled, so the base form
        ' does not also process it.
        If (e.KeyCode = Keys.Enter) AndAlso (e.Modifiers = 0) Then
            e.Handled = True
            Button_Bind_Click(Nothing, Nothing) 'i tak znajdzie właściwy przycisk
        End If
        If (Not e.Handled) Then MyBase.OnKeyDown(e)
    End Sub

    Public Sub OurAddBlock(block As Block)
        Dim found As Boolean = False
        ' Compares by reference, so a block added twice is listed once, but the train list is
        ' still refreshed.
        For Each b As Block In lBlocks
            If (b Is block) Then
                found = True
                Exit For
            End If
        Next
        If (Not found) Then lBlocks.Add(block)
        RefreshTrains()
    End Sub

    ''' <summary>
    ''' Merges in place, keeping lTrains in engine order. For each eligible train, if position i
    ''' does not hold that same object it is inserted there; entries left past i are removed.
    ''' Example: lTrains [A,X,B], eligible [A,B]: A matches, B is inserted at 1 giving [A,B,X,B],
    ''' then X and the old B are removed, leaving [A,B].
    ''' </summary>
    Private Sub RefreshTrains()
        Dim selIndex As Integer = Trains_ListBox.SelectedIndex
        Dim i As Integer = 0
        For idx As Integer = 0 To ourEngine.Trains.Count - 1
            With ourEngine.Trains(idx)
                If (Not .Hidden) AndAlso (Not .NotForBlock) AndAlso (Not .IsBindToBlock()) Then
                    If (i >= lTrains.Count) OrElse (ourEngine.Trains(idx) IsNot lTrains(i)) Then
                        lTrains.Insert(i, ourEngine.Trains(idx))
                    End If
                    i += 1
                End If
            End With
        Next
        While (i < lTrains.Count)
            lTrains.RemoveAt(i)
        End While
        ' No selection defaults to the first train; an index past the end moves to the last; an
        ' empty list ends at -1.
        If (selIndex < 0) AndAlso (lTrains.Count > 0) Then selIndex = 0
        If (selIndex >= lTrains.Count) Then selIndex = lTrains.Count - 1
        Trains_ListBox.SelectedIndex = selIndex
    End Sub

    Private Sub Button_Bind_Click(sender As Object, e As EventArgs) Handles Button_Bind.Click
        Try
            ' Needs both a block and a train selected; otherwise it does nothing. Exceptions from
            ' the assignment or the skip are shown in a message box.
            If Blocks_ListBox.SelectedIndex >= 0 AndAlso Trains_ListBox.SelectedIndex >= 0 Then
                lBlocks.Item(Blocks_ListBox.SelectedIndex).CurrentTrain = lTrains(Trains_ListBox.SelectedIndex)
                ' Reuses the skip path to remove the bound block and move on to the next one.
                Button_Skip_Click(Nothing, Nothing)
            End If
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message)
        End Try
    End Sub

    Private Sub Button_Skip_Click(sender As Object, e As EventArgs) Handles Button_Skip.Click
        Try
            If Blocks_ListBox.SelectedIndex >= 0 Then
                ' After removal the trains are refreshed, then either the form closes or the first
                ' remaining block is selected.
                lBlocks.RemoveAt(Blocks_ListBox.SelectedIndex)
                RefreshTrains()
                If (lBlocks.Count = 0) Then
                    Button_Close_Click(Nothing, Nothing)
                Else
                    Blocks_ListBox.SelectedIndex = 0
                End If
            End If
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message)
        End Try
    End Sub

    Private Sub Button_Close_Click(sender As Object, e As EventArgs) Handles Button_Close.Click
        Try
            Me.Close()
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message)
        End Try

    End Sub
End Class
