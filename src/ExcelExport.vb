Imports System.Runtime.InteropServices

''' <summary>
''' Exports a grid to an Excel workbook through Excel automation ("Excel.Application", late bound).
''' The callers create it before their save dialog, then call SaveAs (OK) or HideAlerts (Cancel),
''' and always Release.
''' </summary>
Public Class ExcelExport
    Private xlApp As Object
    Private xlBook As Object
    Private xlSheet As Object

    Public Sub New(ByVal grid As DataGridView)
        xlApp = CreateObject("Excel.Application")
        xlBook = xlApp.Workbooks.Add
        xlSheet = xlBook.Worksheets(1)
        For c = 0 To grid.Columns.Count - 1
            xlSheet.Cells(1, c + 1).Value = grid.Columns(c).HeaderText
        Next
        Dim row = 2
        For Each gridRow As DataGridViewRow In grid.Rows
            If gridRow.IsNewRow Then Continue For
            For c = 0 To grid.Columns.Count - 1
                xlSheet.Cells(row, c + 1).Value = gridRow.Cells(c).Value
            Next
            row += 1
        Next
    End Sub

    Public Sub SaveAs(ByVal fileName As String)
        ' Overwrites an existing file without Excel's prompt.
        xlApp.DisplayAlerts = False
        xlBook.SaveAs(fileName)
    End Sub

    Public Sub HideAlerts()
        xlApp.DisplayAlerts = False
    End Sub

    Public Sub Release()
        xlBook.Close()
        xlApp.Quit()
        For Each o In {xlSheet, xlBook, xlApp}
            If o IsNot Nothing AndAlso Marshal.IsComObject(o) Then Marshal.ReleaseComObject(o)
        Next
        xlSheet = Nothing
        xlBook = Nothing
        xlApp = Nothing
    End Sub
End Class
