Public Class DiagramLock
    Public Sub New(ByVal diagramType As String, ByVal category As String, ByVal entityID As Integer, ByVal cnString As String)
        Throw New NotImplementedException()
    End Sub
    Public Property Locked As Boolean
End Class
