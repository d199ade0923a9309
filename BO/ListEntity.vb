''' <summary>Every item of one category in Number order, with the class version read before them (BO-SPEC §3).</summary>
Public Class ListEntity
    Inherits List(Of Entity)

    Private ReadOnly _listType As String
    Private ReadOnly cnString As String
    Private _version As Integer

    Public Sub New(ByVal listType As String, ByVal cnString As String, ByVal refresh As Boolean)
        _listType = listType
        Me.cnString = cnString
        _version = ReadVersion(cnString, listType)
        ' The category's hierarchy in one query: the parents of each item, as GetParents gives them
        ' (l.[ParentID], not t.[ID]: DataTable.Load would key on t.[ID] and merge the rows of one parent).
        Dim parents As New Dictionary(Of Integer, List(Of String()))
        For Each r As DataRow In Table(cnString, "SELECT l.[ChildID], t.[Number], t.[Name], l.[ParentID] FROM [Links] AS l INNER JOIN [" & listType & "] AS t ON t.[ID] = l.[ParentID] " &
                                                 "WHERE l.[ParentCategory] = @c AND l.[ChildCategory] = @c2 AND l.[Relationship] = @r " &
                                                 "ORDER BY t.[Number1], t.[Number2], t.[Number3], t.[Number4], t.[Number5], t.[Number6], t.[ID]",
                                       "@c", listType, "@c2", listType, "@r", "Comprises").Rows
            Dim child = Convert.ToInt32(r(0))
            If Not parents.ContainsKey(child) Then parents(child) = New List(Of String())
            If Not parents(child).Any(Function(p) p(2) = CStr(Convert.ToInt32(r(3)))) Then
                parents(child).Add({Convert.ToString(r(1)), Convert.ToString(r(2)), CStr(Convert.ToInt32(r(3)))})
            End If
        Next
        For Each r As DataRow In Table(cnString, "SELECT * FROM [" & listType & "] ORDER BY [Number1], [Number2], [Number3], [Number4], [Number5], [Number6], [ID]").Rows
            Dim e As New Entity(Entity.ToProperties(r, listType), cnString)
            Dim id = CInt(e.properties("ID"))
            e.parentsSnapshot = If(parents.ContainsKey(id), parents(id), New List(Of String()))
            Add(e)
        Next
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
        BumpVersion(cnString, _listType)
        _version = ReadVersion(cnString, _listType)
    End Sub
End Class
