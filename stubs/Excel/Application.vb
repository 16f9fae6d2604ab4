' Stand-in for Microsoft Excel's automation object "Excel.Application" (Application, Workbooks,
' Workbook, Window), which SymeDor's Collector.SaveExcel_Items creates with CreateObject. There is
' no COM here: Mono's CreateObject makes the class of a program file whose ProgId attribute (or
' full name) is "Excel.Application", so Excel.dll must lie beside the program. Only the members
' SaveExcel_Items calls; Workbook.SaveAs writes the first sheet as a CSV text file.
Imports System.Runtime.InteropServices

<ProgId("Excel.Application")>
Public Class Application
    Public ReadOnly Workbooks As New Workbooks(Me)
    Public ReadOnly ActiveWindow As New Window
    Public Visible As Boolean
    Public UserControl As Boolean
    ' Komórka wskazana ostatnio przez Range.Select (tam Pictures.Insert wstawia obrazek)
    Public ActiveCell As Range

    Public Sub Quit()
        Workbooks.Clear()
    End Sub
End Class

Public Class Workbooks
    Inherits List(Of Workbook)
    Private ReadOnly m_App As Application

    Friend Sub New(ByVal app As Application)
        m_App = app
    End Sub

    Public Overloads Function Add() As Workbook
        Dim w As New Workbook(m_App)
        MyBase.Add(w)
        Return w
    End Function
End Class

Public Class Workbook
    Private ReadOnly m_Sheets As New List(Of Worksheet)

    Friend Sub New(ByVal app As Application)
        m_Sheets.Add(New Worksheet(app))
    End Sub

    ' Numbered from 1, as in Excel
    Public ReadOnly Property Worksheets(ByVal Index As Integer) As Worksheet
        Get
            Return m_Sheets(Index - 1)
        End Get
    End Property

    ' Writes the first sheet as CSV: columns separated by ";", a value holding ";", a quote or a
    ' line break is quoted with its quotes doubled.
    Public Sub SaveAs(ByVal FileName As String)
        IO.File.WriteAllText(FileName, m_Sheets(0).ToCSV(), Text.Encoding.UTF8)
    End Sub
End Class

Public Class Window
    Public FreezePanes As Boolean
End Class
