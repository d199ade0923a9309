''' <summary>Project-wide queries: logins, class versions, search, user SQL, orphans, baselines
''' and diagram unlocking (BO-SPEC §5). The constructor does not touch the database.</summary>
Public Class myDatabase
    Private ReadOnly cnString As String

    Public Sub New(ByVal cnString As String)
        Me.cnString = cnString
    End Sub

    ''' <summary>Records the user's login time.</summary>
    Public Sub AddUserName(ByVal userName As String)
        If String.IsNullOrEmpty(userName) Then Exit Sub
        Dim now = Catalog.NowToSecond()
        If Execute(cnString, "UPDATE [Logins] SET [LastLogin] = @d WHERE [UserName] = @u", "@d", now, "@u", userName) = 0 Then
            Execute(cnString, "INSERT INTO [Logins] ([UserName], [LastLogin]) VALUES (@u, @d)", "@u", userName, "@d", now)
        End If
    End Sub

    ''' <summary>Makes table baselineName a copy of the category's table without the diagram columns.</summary>
    Public Sub Copy(ByVal category As String, ByVal baselineName As String)
        If category Is Nothing Then Throw New ArgumentException("Select a category.")
        CheckNewTable(baselineName)
        Dim columns = Catalog.ColumnNames(cnString, category).Where(Function(c) Not Catalog.IsDiagramColumn(c)).Select(Function(c) "[" & c & "]")
        Execute(cnString, "SELECT " & String.Join(", ", columns) & " INTO [" & baselineName & "] FROM [" & category & "]")
    End Sub

    ''' <summary>Makes table baselineName with one row per linked pair of parent and child items
    ''' (either direction, any relationship); a parent without a child has one row with empty child columns.</summary>
    Public Sub GetAllocatedBaseline(ByVal parentCategory As String, ByVal childCategory As String, ByVal baselineName As String)
        If parentCategory Is Nothing OrElse childCategory Is Nothing Then Throw New ArgumentException("Select a parent and a child category.")
        CheckNewTable(baselineName)
        Dim sql = "SELECT p.[ID] AS [ParentID], p.[Number] AS [ParentNumber], p.[Name] AS [ParentName], " &
                  "c.[ID] AS [ChildID], c.[Number] AS [ChildNumber], c.[Name] AS [ChildName], " &
                  "p.[Number1], p.[Number2], p.[Number3], p.[Number4], p.[Number5], p.[Number6] " &
                  "INTO [" & baselineName & "] " &
                  "FROM ([" & parentCategory & "] AS p LEFT JOIN " &
                  "(SELECT [ParentID] AS [PID], [ChildID] AS [CID] FROM [Links] WHERE [ParentCategory] = @p1 AND [ChildCategory] = @c1 " &
                  "UNION SELECT [ChildID], [ParentID] FROM [Links] WHERE [ChildCategory] = @p2 AND [ParentCategory] = @c2) AS l " &
                  "ON p.[ID] = l.[PID]) LEFT JOIN [" & childCategory & "] AS c ON l.[CID] = c.[ID]"
        Execute(cnString, sql, "@p1", parentCategory, "@c1", childCategory, "@p2", parentCategory, "@c2", childCategory)
    End Sub

    Public Function GetClassVersion(ByVal category As String) As Integer
        Return ReadVersion(cnString, category)
    End Function

    Public Sub SetClassVersion(ByVal category As String)
        BumpVersion(cnString, category)
    End Sub

    ''' <summary>Items of a category whose Number, Name or Description contains the term; exactly
    ''' the given columns, ordered by the orderBy column.</summary>
    Public Function SearchDb(ByVal category As String, ByVal searchTerm As String, ByVal columns As String, ByVal orderBy As String) As DataTable
        Dim names = columns.Split(","c).Select(Function(c) c.Trim().Trim("["c, "]"c)).Where(Function(c) c <> "").Select(Function(c) "[" & c & "]")
        Dim term = "%" & searchTerm & "%"
        Return Table(cnString, "SELECT " & String.Join(", ", names) & " FROM [" & category & "] WHERE [Number] LIKE @t1 OR [Name] LIKE @t2 OR [Description] LIKE @t3 ORDER BY [" & orderBy.Trim().Trim("["c, "]"c) & "]",
                     "@t1", term, "@t2", term, "@t3", term)
    End Function

    ''' <summary>Runs the user's clauses as typed.</summary>
    Public Function SelectDb(ByVal tableName As String, ByVal selectClause As String, ByVal whereClause As String, ByVal orderByClause As String) As DataTable
        Return Table(cnString, "SELECT " & selectClause & " FROM [" & tableName & "] WHERE " & whereClause & " ORDER BY " & orderByClause)
    End Function

    ''' <summary>Removes the lock DiagramLock made; True when there was one.</summary>
    Public Function UnlockDiagram(ByVal diagramType As String, ByVal entityID As Object, ByVal category As Object) As Boolean
        If diagramType Is Nothing OrElse entityID Is Nothing OrElse category Is Nothing OrElse Not IsNumeric(entityID) Then Return False
        Return Execute(cnString, "DELETE FROM [DiagramLocks] WHERE [DiagramType] = @t AND [Category] = @c AND [EntityID] = @i",
                       "@t", diagramType, "@c", CStr(category), "@i", Convert.ToInt32(entityID)) > 0
    End Function

    ''' <summary>Items of parentCategory with the number of items linked to each through the
    ''' chosen relationships (tags, §1.9); with orphansOnly only those with none.</summary>
    Public Function orphanQuery(ByVal parentCategory As String, ByVal child1 As String, ByVal child2 As String, ByVal child3 As String, ByVal child4 As String, ByVal orphansOnly As Boolean) As DataTable
        Dim rows = LoadRelations(cnString, parentCategory)
        Dim conditions As New List(Of String)
        Dim args As New List(Of Object)
        For Each tag In New String() {child1, child2, child3, child4}.Where(Function(t) Not String.IsNullOrEmpty(t)).Distinct()
            Dim r = rows.FirstOrDefault(Function(x) x.Tag = tag)
            If r Is Nothing Then Continue For
            Dim n = conditions.Count
            ' A link through the row is stored from this end (Relationship) or from the other (Reverse).
            conditions.Add(String.Format("(l.[ParentCategory] = @a{0} AND l.[ParentID] = p.[ID] AND l.[Relationship] = @b{0} AND l.[ChildCategory] = @c{0}) OR " &
                                         "(l.[ChildCategory] = @d{0} AND l.[ChildID] = p.[ID] AND l.[Relationship] = @e{0} AND l.[ParentCategory] = @f{0})", n))
            args.AddRange({"@a" & n, r.Category, "@b" & n, r.Relationship, "@c" & n, r.Child, "@d" & n, r.Category, "@e" & n, r.Reverse, "@f" & n, r.Child})
        Next
        Dim linked = "FROM [Links] AS l WHERE " & If(conditions.Count = 0, "1=0", String.Join(" OR ", conditions))
        Dim sql As String
        If orphansOnly Then
            sql = "SELECT p.[ID], p.[Number], p.[Name] FROM [" & parentCategory & "] AS p WHERE NOT EXISTS (SELECT * " & linked & ")"
        Else
            sql = "SELECT p.[ID], p.[Number], p.[Name], (SELECT COUNT(*) " & linked & ") AS [Children] FROM [" & parentCategory & "] AS p"
        End If
        sql &= " ORDER BY p.[Number1], p.[Number2], p.[Number3], p.[Number4], p.[Number5], p.[Number6]"
        Return Table(cnString, sql, args.ToArray())
    End Function

    Private Sub CheckNewTable(ByVal tableName As String)
        If String.IsNullOrEmpty(tableName) Then Throw New ArgumentException("Enter a baseline name.")
        If Catalog.TableExists(cnString, tableName) Then Throw New ArgumentException("A table named '" & tableName & "' already exists.")
    End Sub
End Class
