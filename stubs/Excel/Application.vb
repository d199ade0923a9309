' Stand-in for Excel's automation object "Excel.Application", which can't be had here.
' Only the members src/ExcelExport.vb calls: Workbooks.Add, Worksheets(1), Cells(r, c).Value,
' SaveAs, DisplayAlerts, Close, Quit. SaveAs writes the cells to the named file as plain
' tab-delimited text (one line per row), overwriting it.
Imports System.Runtime.InteropServices

<ComVisible(True), ProgId("Excel.Application")>
Public Class Application
    Public Property DisplayAlerts As Boolean = True
    Public ReadOnly Property Workbooks As New Workbooks

    Public Sub Quit()
    End Sub
End Class

<ComVisible(True)>
Public Class Workbooks
    Public Function Add() As Workbook
        Return New Workbook
    End Function
End Class

<ComVisible(True)>
Public Class Workbook
    Private ReadOnly sheet As New Worksheet

    ''' <summary>
    ''' Every index gives the same single sheet; in Excel, an index past the workbook's sheets
    ''' raises an error.
    ''' </summary>
    Public ReadOnly Property Worksheets(ByVal index As Object) As Worksheet
        Get
            Return sheet
        End Get
    End Property

    Public Sub SaveAs(ByVal fileName As Object)
        IO.File.WriteAllText(CStr(fileName), sheet.Text())
    End Sub

    Public Sub Close()
    End Sub
End Class

<ComVisible(True)>
Public Class Worksheet
    Private ReadOnly cellsByPlace As New Dictionary(Of Point, Range)

    Public ReadOnly Property Cells(ByVal row As Integer, ByVal column As Integer) As Range
        Get
            Dim place As New Point(row, column)
            If Not cellsByPlace.ContainsKey(place) Then cellsByPlace(place) = New Range
            Return cellsByPlace(place)
        End Get
    End Property

    Friend Function Text() As String
        If cellsByPlace.Count = 0 Then Return ""
        Dim rows = cellsByPlace.Keys.Max(Function(p) p.Row), columns = cellsByPlace.Keys.Max(Function(p) p.Column)
        Dim lines As New List(Of String)
        For r = 1 To rows
            Dim fields As New List(Of String)
            For c = 1 To columns
                Dim cell As Range = Nothing
                fields.Add(If(cellsByPlace.TryGetValue(New Point(r, c), cell), Convert.ToString(cell.Value), ""))
            Next
            lines.Add(String.Join(vbTab, fields))
        Next
        Return String.Join(vbCrLf, lines) & vbCrLf
    End Function

    Private Structure Point
        Public Row, Column As Integer
        Public Sub New(ByVal row As Integer, ByVal column As Integer)
            Me.Row = row : Me.Column = column
        End Sub
    End Structure
End Class

<ComVisible(True)>
Public Class Range
    Public Property Value As Object
End Class
