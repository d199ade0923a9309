''' <summary>Every drop-down list of the project: one per "cmb…" column of the category tables
''' and per list name that has items (BO-SPEC §8, §14.5). Lists are shared by property key.</summary>
Public Class DropDownList
    Inherits List(Of DropDown)

    Public Sub New(ByVal cnString As String)
        Dim names As New List(Of String)
        For Each category In New Schema(cnString).categories
            names.AddRange(Catalog.ColumnNames(cnString, category).Where(Function(c) c.StartsWith("cmb", StringComparison.OrdinalIgnoreCase)))
        Next
        For Each r As DataRow In Table(cnString, "SELECT DISTINCT [ListName] FROM [DropDownItems]").Rows
            names.Add(CStr(r("ListName")))
        Next
        For Each n In names.Distinct(StringComparer.OrdinalIgnoreCase).OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase)
            Add(New DropDown(n, cnString))
        Next
    End Sub

    Public ReadOnly Property listOfNames As List(Of String)
        Get
            Return Me.Select(Function(d) d.name).ToList()
        End Get
    End Property
End Class

''' <summary>One drop-down list; its items live in DropDownItems in SortOrder, and every change is written at once.</summary>
Public Class DropDown
    Private ReadOnly cnString As String

    Friend Sub New(ByVal name As String, ByVal cnString As String)
        Me.name = name
        Me.cnString = cnString
    End Sub

    ''' <summary>The property key, e.g. "cmbOwner".</summary>
    Public ReadOnly Property name As String

    ''' <summary>The items in stored order; a new list on every read.</summary>
    Public ReadOnly Property items As List(Of String)
        Get
            Dim list As New List(Of String)
            For Each r As DataRow In Table(cnString, "SELECT [Item] FROM [DropDownItems] WHERE [ListName] = @n ORDER BY [SortOrder]", "@n", name).Rows
                list.Add(CStr(r("Item")))
            Next
            Return list
        End Get
    End Property

    Public Sub AddItem(ByVal item As String)
        If String.IsNullOrEmpty(item) Then Throw New ArgumentException("Enter an item.")
        Dim current = items
        If current.Contains(item) Then Throw New ArgumentException("'" & item & "' is already in the list.")
        Execute(cnString, "INSERT INTO [DropDownItems] ([ListName], [Item], [SortOrder]) VALUES (@n, @i, @s)", "@n", name, "@i", item, "@s", current.Count + 1)
    End Sub

    Public Sub RemoveItem(ByVal item As String)
        If item Is Nothing Then Exit Sub
        Execute(cnString, "DELETE FROM [DropDownItems] WHERE [ListName] = @n AND [Item] = @i", "@n", name, "@i", item)
        Store(items)
    End Sub

    Public Sub MoveItemUp(ByVal index As Integer)
        Swap(index - 1, index)
    End Sub

    Public Sub MoveItemDown(ByVal index As Integer)
        Swap(index, index + 1)
    End Sub

    Private Sub Swap(ByVal a As Integer, ByVal b As Integer)
        Dim list = items
        If a < 0 OrElse b >= list.Count Then Exit Sub
        Dim t = list(a)
        list(a) = list(b)
        list(b) = t
        Store(list)
    End Sub

    ' Writes the list's order as SortOrder 1..n.
    Private Sub Store(ByVal list As List(Of String))
        For i = 0 To list.Count - 1
            Execute(cnString, "UPDATE [DropDownItems] SET [SortOrder] = @s WHERE [ListName] = @n AND [Item] = @i", "@s", i + 1, "@n", name, "@i", list(i))
        Next
    End Sub
End Class
