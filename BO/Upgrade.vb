Public Class Upgrade
    Private ReadOnly cnString As String

    Public Sub New(ByVal cnString As String)
        Me.cnString = cnString
    End Sub

    Public Function PollingUpgradeRequired() As Boolean
        Throw New NotImplementedException()
    End Function
    Public Sub PollingUpgradeExecute()
        Throw New NotImplementedException()
    End Sub
    Public Sub LoginTableUpgradeExecute()
        Throw New NotImplementedException()
    End Sub
End Class
