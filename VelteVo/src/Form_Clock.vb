Imports WelraTix
Imports SolvaVan

''' <summary>
''' The engine's fast clock (DccEngine.Clock_CurrTime): a dial, or the time as text when the
''' engine's Clock_Digital is set. The title shows the clock's date, marked while the clock stands.
''' The context menu chooses how the second hand moves (AnalogClock.TickStyle).
''' </summary>
Public Class Form_Clock

    Private m_TickStyle As AnalogClock.TickStyle

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        Timer_Tyk.Stop()
        ' Form_Start reads OknoClock right after Close to untick its button.
        If ourStartForm IsNot Nothing Then ourStartForm.OknoClock = Nothing
        MyBase.OnClosed(e)
    End Sub

    Private Sub Timer_Tyk_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_Tyk.Tick
        Me.Invalidate()
    End Sub

    Private Sub PlynnaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlynnaToolStripMenuItem.Click
        If PlynnaToolStripMenuItem.Checked Then
            m_TickStyle = AnalogClock.TickStyle.Smooth
        Else
            m_TickStyle = AnalogClock.TickStyle.Normal
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If ourEngine Is Nothing Then Return
        Dim t As Date = ourEngine.Clock_CurrTime
        Dim tytul As String = t.ToLongDateString()
        If Not ourEngine.Clock_IsRunning Then tytul &= " (stop)"
        If Me.Text <> tytul Then Me.Text = tytul

        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim sr As New PointF(ClientSize.Width / 2.0F, ClientSize.Height / 2.0F)
        Dim r As Single = Math.Min(sr.X, sr.Y) - 6
        If r < 10 Then Return

        If ourEngine.Clock_Digital Then
            Using f As New Font(Me.Font.FontFamily, r / 3.0F, FontStyle.Bold, GraphicsUnit.Pixel)
                Using sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                    g.DrawString(t.ToLongTimeString(), f, Brushes.Black, New RectangleF(0, 0, ClientSize.Width, ClientSize.Height), sf)
                End Using
            End Using
            Return
        End If

        g.FillEllipse(Brushes.White, sr.X - r, sr.Y - r, 2 * r, 2 * r)
        g.DrawEllipse(Pens.Black, sr.X - r, sr.Y - r, 2 * r, 2 * r)
        For i As Integer = 0 To 59
            Dim dl As Single = If(i Mod 5 = 0, r * 0.15F, r * 0.05F)
            Dim kat As Double = i * Math.PI / 30
            g.DrawLine(Pens.Black, CSng(sr.X + (r - dl) * Math.Sin(kat)), CSng(sr.Y - (r - dl) * Math.Cos(kat)),
                       CSng(sr.X + r * Math.Sin(kat)), CSng(sr.Y - r * Math.Cos(kat)))
        Next

        ' Smooth moves the second hand with the milliseconds, Normal once a second.
        Dim sek As Double = t.Second
        If m_TickStyle = AnalogClock.TickStyle.Smooth Then sek += t.Millisecond / 1000.0
        Dim min As Double = t.Minute + sek / 60
        Using p As New Pen(Color.Black, Math.Max(2.0F, r / 20))
            Wskazowka(g, p, sr, ((t.Hour Mod 12) + min / 60) / 12, r * 0.5F)
            Wskazowka(g, p, sr, min / 60, r * 0.8F)
        End Using
        Wskazowka(g, Pens.Red, sr, sek / 60, r * 0.9F)
    End Sub

    ''' <summary>
    ''' A hand from the centre, Czesc of a full turn clockwise from twelve.
    ''' </summary>
    Private Shared Sub Wskazowka(ByVal g As Graphics, ByVal p As Pen, ByVal sr As PointF, ByVal Czesc As Double, ByVal Dlugosc As Single)
        Dim kat As Double = Czesc * 2 * Math.PI
        g.DrawLine(p, sr.X, sr.Y, CSng(sr.X + Dlugosc * Math.Sin(kat)), CSng(sr.Y - Dlugosc * Math.Cos(kat)))
    End Sub

End Class
