Public Class ListEntity
    Inherits List(Of Entity)

    Private ReadOnly _listType As String
    Private ReadOnly cnString As String
    Private _version As Integer

    Public Sub New(ByVal listType As String, ByVal cnString As String, ByVal refresh As Boolean)
        _listType = listType
        Me.cnString = cnString
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property listType As String
        Get
            Return _listType
        End Get
    End Property

    Public ReadOnly Property version As Integer
        Get
            Return _version
        End Get
    End Property

    Public Sub IncrementVersion()
        Throw New NotImplementedException()
    End Sub
End Class
