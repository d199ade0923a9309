Public Class Schema
    Private ReadOnly cnString As String

    Public Sub New(ByVal cnString As String)
        Me.cnString = cnString
    End Sub

    Public ReadOnly Property categories As List(Of String)
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property baselines As List(Of String)
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property dataSource As DataTable
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property relations As Dictionary(Of String, Dictionary(Of String, String))
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public Sub Refresh()
        Throw New NotImplementedException()
    End Sub
    Public Function GetProperties(ByVal tableName As String) As List(Of String)
        Throw New NotImplementedException()
    End Function
    Public Function GetComboList(ByVal propertyKey As String) As List(Of String)
        Throw New NotImplementedException()
    End Function
    Public Function GetChildMap(ByVal category As String, ByVal tag As String) As String
        Throw New NotImplementedException()
    End Function
    Public Sub AddNewEntity(ByVal category As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub DeleteEntity(ByVal category As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub AddProperty(ByVal category As String, ByVal propertyName As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub RemoveProperty(ByVal category As String, ByVal propertyName As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub AddRelationship(ByVal category As String, ByVal child As String, ByVal forwardName As String, ByVal reverseName As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub DeleteRelationship(ByVal category As String, ByVal child As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub ReduceRank(ByVal category As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub IncreaseRank(ByVal category As String)
        Throw New NotImplementedException()
    End Sub
End Class
