''' <summary>
''' Holds the per-paint settings for drawing a sheet: the graphics target, the cell size, and the
''' line width, gap and font size derived from that cell size, plus the scroll offset to apply. Both
''' constructors end in the full one, which derives every size once. The two-argument form uses a
''' zero scroll offset.
''' </summary>
Public Class Sheet_DrawParam
    Public g As Drawing.Graphics
    Public ReadOnly HalfLineWidth As Int32
    Public ReadOnly WielkoscPrzerwyPrzyKreskachObcietych As Int32
    Public ReadOnly FontSize As Int32

    Public ReadOnly CellSizeInPixels As Int32
    Public [AutoScrollPosition_X] As Int32 = 0
    Public [AutoScrollPosition_Y] As Int32 = 0

    Public TurnTable_NumberFont As System.Drawing.Font

    Private m_DesignMode As Boolean
    Public Property IsDesignMode() As Boolean
        Get
            Return Me.m_DesignMode
        End Get
        Set(ByVal Value As Boolean)
            Me.m_DesignMode = Value
        End Set
    End Property

    Public Sub New(ByVal p As Sheet, ByVal graph As Drawing.Graphics)
        Me.New(p, graph, New Drawing.Point(0, 0))
    End Sub
    Public Sub New(ByVal p As Sheet, ByVal graph As Drawing.Graphics, ByVal AutoScrollPosition As Drawing.Point)

        Me.g = graph
        Me.CellSizeInPixels = p.CellSizeInPixels

        ' Line half-width grows by one for every 10 pixels of cell size above 15, with a minimum
        ' of 1. For example, a 25-pixel cell gives (10 \ 10) + 1 = 2, a 15-pixel cell gives 1, and
        ' a 5-pixel cell gives (-10 \ 10) + 1 = 0, which the next line raises to 1.
        Me.HalfLineWidth = ((p.CellSizeInPixels - 15) \ 10 + 1)
        If Me.HalfLineWidth < 1 Then Me.HalfLineWidth = 1
        Me.WielkoscPrzerwyPrzyKreskachObcietych = 3
        If (Me.WielkoscPrzerwyPrzyKreskachObcietych - 1) * Me.HalfLineWidth < 2 Then
            Me.WielkoscPrzerwyPrzyKreskachObcietych = CInt((2 / Me.HalfLineWidth) + 1) ' minimalna zewnetrzna przerwa powinna wynosic 2 pixele
        End If
        ' Font size follows the same step as the line width but starts at 6. A 25-pixel cell gives
        ' 7, and anything below a 15-pixel cell is held at 6.
        Me.FontSize = ((p.CellSizeInPixels - 15) \ 10 + 6)
        If Me.FontSize < 6 Then Me.FontSize = 6

        Me.AutoScrollPosition_X = AutoScrollPosition.X
        Me.AutoScrollPosition_Y = AutoScrollPosition.Y
    End Sub
End Class
