' Stand-in for Microsoft Excel's Worksheet, Range, column/row sets and Pictures (see
' Application.vb): a sheet keeps the values written to its cells, column widths and row heights,
' and the pictures inserted, for Workbook.SaveAs.
Public Class Worksheet
    Friend ReadOnly App As Application
    Friend ReadOnly Cells As New Dictionary(Of Point, Object)
    Friend ReadOnly ColumnWidths As New Dictionary(Of Integer, Double)
    Friend ReadOnly RowHeights As New Dictionary(Of Integer, Double)
    Friend StandardWidth As Double = 8.43 ' w znakach, jak w Excelu
    Public ReadOnly Pictures As New Pictures(Me)
    Public ReadOnly Columns As New Columns(Me)
    Public ReadOnly Rows As New Rows(Me)

    Friend Sub New(ByVal app As Application)
        Me.App = app
    End Sub

    ' Adres w postaci "A1", "BC12"
    Public Function Range(ByVal Cell1 As String) As Range
        Dim col As Integer = 0, i As Integer = 0
        Cell1 = Cell1.ToUpperInvariant()
        While i < Cell1.Length AndAlso Char.IsLetter(Cell1(i))
            col = col * 26 + AscW(Cell1(i)) - AscW("A"c) + 1
            i += 1
        End While
        Return New Range(Me, CInt(Cell1.Substring(i)), col)
    End Function

    Friend Function Text(ByVal row As Integer, ByVal col As Integer) As String
        Dim v As Object = Nothing
        If Cells.TryGetValue(New Point(row, col), v) AndAlso v IsNot Nothing Then Return Convert.ToString(v)
        Return ""
    End Function

    Friend Function ToCSV() As String
        Dim maxRow As Integer = 0, maxCol As Integer = 0
        For Each p As Point In Cells.Keys
            maxRow = Math.Max(maxRow, p.Row)
            maxCol = Math.Max(maxCol, p.Col)
        Next
        Dim sb As New Text.StringBuilder
        For r As Integer = 1 To maxRow
            For c As Integer = 1 To maxCol
                If c > 1 Then sb.Append(";"c)
                Dim s As String = Text(r, c)
                If s.IndexOfAny(New Char() {";"c, Chr(34), ChrW(10), ChrW(13)}) >= 0 Then
                    s = Chr(34) & s.Replace(Chr(34), Chr(34) & Chr(34)) & Chr(34)
                End If
                sb.Append(s)
            Next
            sb.AppendLine()
        Next
        Return sb.ToString()
    End Function

    Friend Structure Point
        Public Row, Col As Integer
        Public Sub New(ByVal r As Integer, ByVal c As Integer)
            Row = r : Col = c
        End Sub
    End Structure
End Class

Public Class Range
    Private ReadOnly m_Sheet As Worksheet
    Private ReadOnly m_Row, m_Col As Integer

    Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal col As Integer)
        m_Sheet = sheet : m_Row = row : m_Col = col
    End Sub

    Public Property Value() As Object
        Get
            Dim v As Object = Nothing
            m_Sheet.Cells.TryGetValue(New Worksheet.Point(m_Row, m_Col), v)
            Return v
        End Get
        Set(ByVal v As Object)
            m_Sheet.Cells(New Worksheet.Point(m_Row, m_Col)) = v
        End Set
    End Property

    Public ReadOnly Property Row() As Integer
        Get
            Return m_Row
        End Get
    End Property

    Public ReadOnly Property Column() As Integer
        Get
            Return m_Col
        End Get
    End Property

    Public Function Offset(ByVal RowOffset As Integer, ByVal ColumnOffset As Integer) As Range
        Return New Range(m_Sheet, m_Row + RowOffset, m_Col + ColumnOffset)
    End Function

    Public Sub [Select]()
        m_Sheet.App.ActiveCell = Me
    End Sub

    ' W punktach: szerokość standardowej kolumny (8,43 znaku) to 48 pt, wiersz ma 15 pt
    Public ReadOnly Property Width() As Double
        Get
            Dim w As Double = m_Sheet.StandardWidth
            m_Sheet.ColumnWidths.TryGetValue(m_Col, w)
            Return w * 48 / 8.43
        End Get
    End Property

    Public ReadOnly Property Height() As Double
        Get
            Dim h As Double = 15
            m_Sheet.RowHeights.TryGetValue(m_Row, h)
            Return h
        End Get
    End Property
End Class

' Worksheet.Columns: wszystkie kolumny arkusza
Public Class Columns
    Private ReadOnly m_Sheet As Worksheet

    Friend Sub New(ByVal sheet As Worksheet)
        m_Sheet = sheet
    End Sub

    Public WriteOnly Property ColumnWidth() As Double
        Set(ByVal value As Double)
            m_Sheet.StandardWidth = value
            m_Sheet.ColumnWidths.Clear()
        End Set
    End Property

    ' Każda użyta kolumna dostaje szerokość najdłuższego tekstu w niej
    Public Sub AutoFit()
        m_Sheet.ColumnWidths.Clear()
        For Each p As Worksheet.Point In m_Sheet.Cells.Keys
            Dim w As Double = 0
            m_Sheet.ColumnWidths.TryGetValue(p.Col, w)
            For Each line As String In m_Sheet.Text(p.Row, p.Col).Split(ChrW(10))
                w = Math.Max(w, line.Length)
            Next
            m_Sheet.ColumnWidths(p.Col) = w
        Next
    End Sub
End Class

' Worksheet.Rows: wszystkie wiersze arkusza
Public Class Rows
    Private ReadOnly m_Sheet As Worksheet

    Friend Sub New(ByVal sheet As Worksheet)
        m_Sheet = sheet
    End Sub

    ' Każdy użyty wiersz dostaje 15 pt na każdą linię tekstu najwyższej komórki
    Public Sub AutoFit()
        m_Sheet.RowHeights.Clear()
        For Each p As Worksheet.Point In m_Sheet.Cells.Keys
            Dim h As Double = 0
            m_Sheet.RowHeights.TryGetValue(p.Row, h)
            m_Sheet.RowHeights(p.Row) = Math.Max(h, 15 * m_Sheet.Text(p.Row, p.Col).Split(ChrW(10)).Length)
        Next
    End Sub
End Class

Public Class Pictures
    Public ReadOnly Items As New List(Of Picture)
    Private ReadOnly m_Sheet As Worksheet

    Friend Sub New(ByVal sheet As Worksheet)
        m_Sheet = sheet
    End Sub

    ' Wstawia obrazek z pliku w komórce wybranej ostatnio przez Range.Select
    Public Function Insert(ByVal Filename As String) As Picture
        Dim p As New Picture(Filename, m_Sheet.App.ActiveCell)
        Items.Add(p)
        Return p
    End Function
End Class

Public Class Picture
    Public ReadOnly FileName As String
    Public ReadOnly TopLeftCell As Range
    Public Width, Height As Double

    Friend Sub New(ByVal file As String, ByVal cell As Range)
        FileName = file : TopLeftCell = cell
    End Sub
End Class
