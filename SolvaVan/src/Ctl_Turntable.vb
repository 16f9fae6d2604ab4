''' <summary>
''' Draws an assigned Turntable in design mode, scaled to fit the control with row and column
''' numbers around it, and repaints whenever the turntable raises OnRedraw. The OurTurntable setter
''' moves the OnRedraw subscription from the old turntable to the new one. DestroyHandle clears the
''' property, so the subscription is dropped along with the window. OnPaint computes a centred
''' rectangle with the turntable's aspect ratio and transforms the Graphics so simulation pixels map
''' into it. It then draws the numbers and hands the rest of the drawing to the turntable's
''' HandleOnDraw.
''' </summary>
Public Class Ctl_Turntable
    Public Property OurTurntable() As WelraTix.Turntable
        Get
            Return m_Turntable
        End Get
        Set(ByVal value As WelraTix.Turntable)
            ' The handler is removed before the field is replaced; otherwise the old turntable
            ' would keep calling HandleOnRedraw on this control.
            If m_Turntable IsNot Nothing Then
                RemoveHandler m_Turntable.OnRedraw, AddressOf HandleOnRedraw
            End If
            m_Turntable = value
            Refresh()
            If value IsNot Nothing Then
                AddHandler value.OnRedraw, AddressOf HandleOnRedraw
            End If
        End Set
    End Property
    Private m_Turntable As WelraTix.Turntable

    Protected Overrides Sub DestroyHandle()
        MyBase.DestroyHandle()
        Me.OurTurntable = Nothing
    End Sub
    Private Sub HandleOnRedraw(ByVal caller As Object, ByVal arg As System.EventArgs)
        Refresh()
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If Me.OurTurntable Is Nothing Then Return

        With Me.OurTurntable
            Dim param As New WelraTix.Sheet_DrawParam(.Sheet, e.Graphics)
            param.IsDesignMode = True
            ' Graphics.Transform returns a copy, so und keeps the starting matrix, which is
            ' restored at the end of painting.
            Dim und As System.Drawing.Drawing2D.Matrix = param.g.Transform()
            ' Rysujemy wzornik
            Dim PXMargin As Integer = 20
            Dim r As New Rectangle
            Dim f As Double

            ' Skalowanie
            f = .Width / .Height
            r.Height = Me.ClientRectangle.Height
            r.Width = Me.ClientRectangle.Height * f
            If r.Width > Me.ClientRectangle.Width Then
                r.Width = Me.ClientRectangle.Width
                r.Height = Me.ClientRectangle.Width / f
            End If
            r.X = Me.ClientRectangle.Left + (Me.ClientRectangle.Width - r.Width) \ 2
            r.Y = Me.ClientRectangle.Top + (Me.ClientRectangle.Height - r.Height) \ 2

            Dim simulRect As New Rectangle
            simulRect.Width = .Width * .Sheet.CellSizeInPixels
            simulRect.Height = .Height * .Sheet.CellSizeInPixels

            ' The transform maps the simulation rectangle plus a 20-pixel band on each side onto
            ' r, which leaves room for the numbers; when r has no area, only the frame is drawn.
            If r.Height > 0 And r.Width > 0 Then
                ' Przesuniecie
                param.g.TranslateTransform(r.X + PXMargin, r.Y + PXMargin)
                param.g.ScaleTransform(r.Width / (simulRect.Width + 2 * PXMargin), _
                    r.Height / (simulRect.Height + 2 * PXMargin))

                'numery kolumn
                Dim FontSize As Integer = PXMargin * 2 \ 3
                param.TurnTable_NumberFont = New Font("Arial", FontSize, FontStyle.Bold, GraphicsUnit.Pixel)
                For Ix As Integer = 1 To .Width
                    ' Column numbers go above and below each column unless the turntable is a
                    ' vertical transfer table, and row numbers go on both sides unless it is a
                    ' horizontal transfer table.
                    If .IsTransferTable = False OrElse .IsVerticalTransfertable = False Then
                        param.g.DrawString(CStr(Ix), param.TurnTable_NumberFont, Brushes.Black, _
                                           CInt((Ix - 1) * .Sheet.CellSizeInPixels + .Sheet.CellSizeInPixels \ 3), _
                                           -FontSize - 2)
                        param.g.DrawString(CStr(Ix), param.TurnTable_NumberFont, Brushes.Black, _
                                           CInt((Ix - 1) * .Sheet.CellSizeInPixels + .Sheet.CellSizeInPixels \ 3), _
                                           simulRect.Height + 2)
                    End If
                Next Ix

                For Ix As Integer = 1 To .Height
                    'numery wierszy
                    If .IsTransferTable = False OrElse .IsVerticalTransfertable Then
                        param.g.DrawString(CStr(Ix), param.TurnTable_NumberFont, Brushes.Black, _
                                           -FontSize, _
                                           CInt((Ix - 1) * .Sheet.CellSizeInPixels + .Sheet.CellSizeInPixels \ 2) - PXMargin \ 2)
                        param.g.DrawString(CStr(Ix), param.TurnTable_NumberFont, Brushes.Black, _
                                           simulRect.Width, _
                                           CInt((Ix - 1) * .Sheet.CellSizeInPixels + .Sheet.CellSizeInPixels \ 2) - PXMargin \ 2)
                    End If
                Next Ix

                .HandleOnDraw(param, simulRect, Nothing)
                ' The font is created for this paint only, so it is disposed once HandleOnDraw has
                ' used it.
                param.TurnTable_NumberFont.Dispose()
            End If

            ' narysujmy ramkę ?
            param.g.DrawRectangle(Pens.Black, simulRect)
            param.g.Transform = und
        End With
    End Sub
End Class
