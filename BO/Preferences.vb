Public Class Preferences
    Public Sub New(ByVal cnString As String, ByVal userName As String)
        Throw New NotImplementedException()
    End Sub
    Public Property architectureHeading As String
    Public Property diagramPath As String
    Public Property autoNumber As Boolean
    Public Property polling As Boolean
    Public Property pollingInterval As Integer
End Class
