' Stand-in for the outside toolbar colour picker OfficePickers.ColorPicker.ToolStripColorPicker
' (Form_Start's border and fill colours for drawings). A split button: its button part raises
' ButtonPortionClicked, its drop-down offers a few colours and "More colors..." (a ColorDialog),
' and a choice sets Color and raises SelectedColorChanged. Only the members Form_Start uses.
Imports System.Drawing
Imports System.Windows.Forms

Namespace ColorPicker

  Public Enum ToolStripColorPickerDisplayType
    NormalImage
    IconColorBar
  End Enum

  Public Class ToolStripColorPicker
    Inherits ToolStripSplitButton

    Public Event SelectedColorChanged As EventHandler
    Public Event ButtonPortionClicked As EventHandler

    Private m_Color As Color = Color.Black
    Public Property ButtonDisplayStyle As ToolStripColorPickerDisplayType = ToolStripColorPickerDisplayType.IconColorBar

    Public Property Color As Color
      Get
        Return m_Color
      End Get
      Set(value As Color)
        m_Color = value
        Invalidate()
      End Set
    End Property

    Public Sub New()
      For Each c As Color In New Color() {Color.Black, Color.White, Color.Gray, Color.Red, Color.Orange, Color.Yellow, Color.Green, Color.Blue, Color.Brown}
        Dim it As New ToolStripMenuItem(c.Name, ColorImage(c))
        it.Tag = c
        DropDownItems.Add(it)
      Next
      DropDownItems.Add(New ToolStripMenuItem("More colors...") With {.Tag = Nothing})
    End Sub

    Private Shared Function ColorImage(c As Color) As Image
      Dim bmp As New Bitmap(16, 16)
      Using g As Graphics = Graphics.FromImage(bmp)
        g.Clear(c)
        g.DrawRectangle(Pens.DimGray, 0, 0, 15, 15)
      End Using
      Return bmp
    End Function

    Protected Overrides Sub OnDropDownItemClicked(e As ToolStripItemClickedEventArgs)
      MyBase.OnDropDownItemClicked(e)
      If e.ClickedItem.Tag IsNot Nothing Then
        SelectColor(CType(e.ClickedItem.Tag, Color))
      Else
        Using dlg As New ColorDialog With {.Color = m_Color, .FullOpen = True}
          If dlg.ShowDialog() = DialogResult.OK Then SelectColor(dlg.Color)
        End Using
      End If
    End Sub

    Private Sub SelectColor(c As Color)
      Color = c
      RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnButtonClick(e As EventArgs)
      MyBase.OnButtonClick(e)
      RaiseEvent ButtonPortionClicked(Me, EventArgs.Empty)
    End Sub

    ' IconColorBar: the chosen colour as a bar under the icon.
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
      MyBase.OnPaint(e)
      If ButtonDisplayStyle = ToolStripColorPickerDisplayType.IconColorBar Then
        Dim b As New Rectangle(0, 0, Width - DropDownButtonWidth, Height)
        Using br As New SolidBrush(m_Color)
          e.Graphics.FillRectangle(br, b.Left + 3, b.Bottom - 5, b.Width - 6, 3)
        End Using
      End If
    End Sub
  End Class

End Namespace
