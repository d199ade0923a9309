Imports System.Text.RegularExpressions

''' <summary>The project's categories (one table each), their properties (columns) and the
''' relationships between them (BO-SPEC §4). The constructor does not touch the database.</summary>
Public Class Schema
    Private ReadOnly cnString As String
    ''' <summary>
    ''' When this is Nothing, the next read of categories queries the table again; Refresh,
    ''' AddNewEntity and DeleteEntity clear it, and MoveRank replaces it with the new order.
    ''' </summary>
    Private categoryCache As List(Of String)

    ' Columns the program depends on; RemoveProperty refuses them.
    Private Shared ReadOnly fixedColumns As String() = {"ID", "Number", "Name", "Description", "Number1", "Number2", "Number3",
                                                        "Number4", "Number5", "Number6", "Diagram_FFBD", "Diagram_Interfaces"}

    Public Sub New(ByVal cnString As String)
        Me.cnString = cnString
    End Sub

    ''' <summary>Category names in rank order; a new list on every read.</summary>
    Public ReadOnly Property categories As List(Of String)
        Get
            ' The list loads lazily on the first read after the cache is cleared.
            If categoryCache Is Nothing Then
                Dim names As New List(Of String)
                For Each r As DataRow In Table(cnString, "SELECT [Name] FROM [Categories] ORDER BY [SortOrder], [Name]").Rows
                    names.Add(CStr(r("Name")))
                Next
                categoryCache = names
            End If
            ' A copy is returned, so a caller such as MoveRank can reorder it without changing the
            ' cache.
            Return New List(Of String)(categoryCache)
        End Get
    End Property

    ''' <summary>Tables made by myDatabase.Copy and GetAllocatedBaseline.</summary>
    Public ReadOnly Property baselines As List(Of String)
        Get
            ' Names are matched and sorted without regard to case, so "baseline_x" is listed too.
            Return Catalog.TableNames(cnString).Where(Function(t) t.StartsWith("Baseline_", StringComparison.OrdinalIgnoreCase)).
                OrderBy(Function(t) t, StringComparer.OrdinalIgnoreCase).ToList()
        End Get
    End Property

    ''' <summary>Every schema row (both directions): ID, Category, Relationship, Child.</summary>
    Public ReadOnly Property dataSource As DataTable
        Get
            ' InsertPair writes two rows for each relationship, so every pair appears here twice,
            ' once from each end.
            Return Table(cnString, "SELECT [ID], [Category], [Relationship], [Child] FROM [Relationships] ORDER BY [Category], [Relationship]")
        End Get
    End Property

    ''' <summary>Category -> (display key -> tag), for every category.</summary>
    Public ReadOnly Property relations As Dictionary(Of String, Dictionary(Of String, String))
        Get
            ' A new dictionary is built on each read, with one LoadRelations query per category.
            Dim all As New Dictionary(Of String, Dictionary(Of String, String))
            For Each c In categories
                all(c) = RelationMap(LoadRelations(cnString, c))
            Next
            Return all
        End Get
    End Property

    Public Sub Refresh()
        ' Only the category cache is cleared; other properties read the database on every call
        ' anyway.
        categoryCache = Nothing
    End Sub

    ''' <summary>Column names of a table in ordinal order, without the binary diagram columns.</summary>
    Public Function GetProperties(ByVal tableName As String) As List(Of String)
        ' The filter uses IsDiagramColumn, so both "Diagram" and any "Diagram_" column are left
        ' out.
        Return Catalog.ColumnNames(cnString, tableName).Where(Function(c) Not Catalog.IsDiagramColumn(c)).ToList()
    End Function

    ''' <summary>"" followed by the items of the drop-down list of that property key.</summary>
    Public Function GetComboList(ByVal propertyKey As String) As List(Of String)
        ' The leading "" gives the list an empty choice; a key with no items returns just that one
        ' entry.
        Dim list As New List(Of String) From {""}
        For Each r As DataRow In Table(cnString, "SELECT [Item] FROM [DropDownItems] WHERE [ListName] = @n ORDER BY [SortOrder]", "@n", propertyKey).Rows
            list.Add(CStr(r("Item")))
        Next
        Return list
    End Function

    Public Function GetChildMap(ByVal category As String, ByVal tag As String) As String
        ' If either argument is null, the method returns Nothing without querying.
        If category Is Nothing OrElse tag Is Nothing Then Return Nothing
        Return ChildOf(LoadRelations(cnString, category), tag)
    End Function

    ''' <summary>Creates the category's table, appends it to the rank order and gives it the
    ''' built-in Comprises / Comprised By pair.</summary>
    Public Sub AddNewEntity(ByVal category As String)
        ' The pattern allows a letter followed by at most 63 letters, digits or underscores, so
        ' names are 1 to 64 characters long with nothing that could break the bracketed name in
        ' the SQL below.
        If category Is Nothing OrElse Not Regex.IsMatch(category, "^[A-Za-z][A-Za-z0-9_]{0,63}$") Then
            Throw New ArgumentException("A category name must start with a letter and hold only letters, digits and underscores (no spaces), up to 64 characters.")
        End If
        ' This prefix is kept for baseline tables, so a category with it would appear in
        ' baselines.
        If category.StartsWith("Baseline_", StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("A category name may not start with 'Baseline_'.")
        End If
        ' TableExists compares names without regard to case, so "Tasks" is refused when "tasks"
        ' already exists.
        If Catalog.TableExists(cnString, category) Then Throw New ArgumentException("A table named '" & category & "' already exists.")

        Dim sql As String
        ' Access takes COUNTER, MEMO and LONGBINARY; the other branch uses IDENTITY, NVARCHAR(MAX)
        ' and VARBINARY(MAX) for the same columns.
        If IsAccess(cnString) Then
            sql = "CREATE TABLE [" & category & "] ([ID] COUNTER PRIMARY KEY, [Number] TEXT(50) NOT NULL, [Name] TEXT(255) NOT NULL DEFAULT '', " &
                  "[Description] MEMO NOT NULL DEFAULT '', [Number1] INTEGER NULL, [Number2] INTEGER NULL, [Number3] INTEGER NULL, " &
                  "[Number4] INTEGER NULL, [Number5] INTEGER NULL, [Number6] INTEGER NULL, [Diagram_FFBD] LONGBINARY NULL, [Diagram_Interfaces] LONGBINARY NULL)"
        Else
            sql = "CREATE TABLE [" & category & "] ([ID] INT IDENTITY(1,1) PRIMARY KEY, [Number] NVARCHAR(50) NOT NULL, [Name] NVARCHAR(255) NOT NULL DEFAULT '', " &
                  "[Description] NVARCHAR(MAX) NOT NULL DEFAULT '', [Number1] INT NULL, [Number2] INT NULL, [Number3] INT NULL, " &
                  "[Number4] INT NULL, [Number5] INT NULL, [Number6] INT NULL, [Diagram_FFBD] VARBINARY(MAX) NULL, [Diagram_Interfaces] VARBINARY(MAX) NULL)"
        End If
        Execute(cnString, sql)
        ' The new category goes last. With sort orders 1, 2 and 5 it gets 6; on an empty table MAX
        ' returns NULL and it gets 1.
        Dim last = Scalar(cnString, "SELECT MAX([SortOrder]) FROM [Categories]")
        Execute(cnString, "INSERT INTO [Categories] ([Name], [SortOrder], [Version]) VALUES (@n, @s, 0)",
                "@n", category, "@s", If(last Is Nothing OrElse IsDBNull(last), 1, CInt(last) + 1))
        ' The self pair is what ListEntity's constructor reads to find each item's parents within
        ' the category.
        InsertPair(category, category, "Comprises", "Comprised By")
        categoryCache = Nothing
    End Sub

    ''' <summary>Drops the category's table with its schema rows, links and diagram locks.</summary>
    Public Sub DeleteEntity(ByVal category As String)
        If category Is Nothing Then Throw New ArgumentException("Select a category to delete.")
        If Not categories.Contains(category) Then Throw New ArgumentException("'" & category & "' is not a category.")
        ' Related categories are collected before the Relationships rows are deleted below,
        ' because afterwards LoadRelations would find none; the category itself is left out since
        ' its Categories row is removed.
        Dim related = LoadRelations(cnString, category).Select(Function(r) r.Child).Where(Function(c) c <> category).Distinct().ToList()
        Execute(cnString, "DROP TABLE [" & category & "]")
        Execute(cnString, "DELETE FROM [Categories] WHERE [Name] = @n", "@n", category)
        ' Both the forward and the reverse row of every pair that involves the category are
        ' removed.
        Execute(cnString, "DELETE FROM [Relationships] WHERE [Category] = @c OR [Child] = @k", "@c", category, "@k", category)
        Execute(cnString, "DELETE FROM [Links] WHERE [ParentCategory] = @p OR [ChildCategory] = @c", "@p", category, "@c", category)
        Execute(cnString, "DELETE FROM [DiagramLocks] WHERE [Category] = @c", "@c", category)
        ' Bumping each related category's version tells holders of its list, such as ListEntity,
        ' that its relationships changed.
        For Each c In related
            BumpVersion(cnString, c)
        Next
        categoryCache = Nothing
    End Sub

    ''' <summary>Adds a column; the prefix of the name picks its kind: none or "cmb" text, "_"
    ''' long text, "chk" 'True'/'False'.</summary>
    Public Sub AddProperty(ByVal category As String, ByVal propertyName As String)
        If category Is Nothing Then Throw New ArgumentException("Select a category.")
        ' A bare prefix is refused because it would leave no name after the prefix.
        If String.IsNullOrEmpty(propertyName) OrElse propertyName = "_" OrElse propertyName = "cmb" OrElse propertyName = "chk" Then
            Throw New ArgumentException("Enter a property name.")
        End If
        If String.Equals(propertyName, "entityType", StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("'entityType' is a reserved name.")
        End If
        ' The duplicate check ignores case, so "Cost" is refused when "cost" exists.
        If Catalog.ColumnNames(cnString, category).Any(Function(c) String.Equals(c, propertyName, StringComparison.OrdinalIgnoreCase)) Then
            Throw New ArgumentException("'" & category & "' already has a property '" & propertyName & "'.")
        End If
        Dim type As String
        If IsAccess(cnString) Then
            ' "_Notes" becomes long text; "chkDone" gets five characters, enough for "False"; any
            ' other name, "cmb" ones included, gets 255.
            type = If(propertyName.StartsWith("_"), "MEMO", If(propertyName.StartsWith("chk"), "TEXT(5)", "TEXT(255)"))
            ' Access needs ADD COLUMN, while the other dialect takes plain ADD.
            Execute(cnString, "ALTER TABLE [" & category & "] ADD COLUMN [" & propertyName & "] " & type & " NULL")
        Else
            type = If(propertyName.StartsWith("_"), "NVARCHAR(MAX)", If(propertyName.StartsWith("chk"), "NVARCHAR(5)", "NVARCHAR(255)"))
            Execute(cnString, "ALTER TABLE [" & category & "] ADD [" & propertyName & "] " & type & " NULL")
        End If
        BumpVersion(cnString, category)
    End Sub

    Public Sub RemoveProperty(ByVal category As String, ByVal propertyName As String)
        If category Is Nothing OrElse propertyName Is Nothing Then Throw New ArgumentException("Select a category and a property.")
        ' Only the fixed columns are refused, ignoring case; whether any other column exists is
        ' not checked before the DROP.
        If fixedColumns.Contains(propertyName, StringComparer.OrdinalIgnoreCase) Then
            Throw New ArgumentException("'" & propertyName & "' is needed by the program and cannot be removed.")
        End If
        Execute(cnString, "ALTER TABLE [" & category & "] DROP COLUMN [" & propertyName & "]")
        BumpVersion(cnString, category)
    End Sub

    ''' <summary>Adds the forward row (category, forward, child) and its reverse (child, reverse, category).</summary>
    Public Sub AddRelationship(ByVal category As String, ByVal child As String, ByVal forwardName As String, ByVal reverseName As String)
        If category Is Nothing OrElse child Is Nothing Then Throw New ArgumentException("Select a category and a child.")
        If String.IsNullOrEmpty(forwardName) OrElse String.IsNullOrEmpty(reverseName) Then Throw New ArgumentException("Enter a forward and a reverse relationship.")
        ' A category related to itself with one name for both directions would make its two rows
        ' identical.
        If category = child AndAlso forwardName = reverseName Then Throw New ArgumentException("The forward and reverse relationships of a category with itself must differ.")
        Dim sqlCount = "SELECT COUNT(*) FROM [Relationships] WHERE [Category] = @c AND [Relationship] = @r"
        ' Both ends are checked before either row is written, so a name clash inserts nothing.
        If CInt(Scalar(cnString, sqlCount, "@c", category, "@r", forwardName)) > 0 Then
            Throw New ArgumentException("'" & category & "' already has a relationship '" & forwardName & "'.")
        End If
        If CInt(Scalar(cnString, sqlCount, "@c", child, "@r", reverseName)) > 0 Then
            Throw New ArgumentException("'" & child & "' already has a relationship '" & reverseName & "'.")
        End If
        InsertPair(category, child, forwardName, reverseName)
        BumpVersion(cnString, category)
        ' For a self-relationship the version is bumped once, not twice.
        If child <> category Then BumpVersion(cnString, child)
    End Sub

    Private Sub InsertPair(ByVal category As String, ByVal child As String, ByVal forwardName As String, ByVal reverseName As String)
        Dim sql = "INSERT INTO [Relationships] ([Category], [Relationship], [Child], [Reverse]) VALUES (@c, @r, @k, @v)"
        ' The second insert swaps the ends and the names, so each end can look the pair up from
        ' its own side.
        Execute(cnString, sql, "@c", category, "@r", forwardName, "@k", child, "@v", reverseName)
        Execute(cnString, sql, "@c", child, "@r", reverseName, "@k", category, "@v", forwardName)
    End Sub

    ''' <summary>Deletes the rows with that category and child and their partner rows; the links stay.</summary>
    Public Sub DeleteRelationship(ByVal category As String, ByVal child As String)
        ' For each row toward the child, the row and its partner are deleted. Deleting (A,
        ' Comprises, B, Comprised By) also deletes (B, Comprised By, A, Comprises).
        For Each r In LoadRelations(cnString, category).Where(Function(x) x.Child = child)
            Execute(cnString, "DELETE FROM [Relationships] WHERE ([Category] = @c AND [Relationship] = @r AND [Child] = @k) OR ([Category] = @k2 AND [Relationship] = @v AND [Child] = @c2)",
                    "@c", r.Category, "@r", r.Relationship, "@k", r.Child, "@k2", r.Child, "@v", r.Reverse, "@c2", r.Category)
        Next
        BumpVersion(cnString, category)
        ' As in AddRelationship, a self-relationship bumps the version only once.
        If child <> category Then BumpVersion(cnString, child)
    End Sub

    ''' <summary>Moves the category one place up.</summary>
    Public Sub ReduceRank(ByVal category As String)
        MoveRank(category, -1)
    End Sub

    ''' <summary>Moves the category one place down.</summary>
    Public Sub IncreaseRank(ByVal category As String)
        MoveRank(category, 1)
    End Sub

    Private Sub MoveRank(ByVal category As String, ByVal delta As Integer)
        ' categories returns a copy, so swapping entries here leaves the cache untouched until the
        ' end.
        Dim order = categories
        Dim i = order.IndexOf(category)
        ' An unknown category, moving the first one up or moving the last one down does nothing.
        If i < 0 OrElse i + delta < 0 OrElse i + delta >= order.Count Then Exit Sub
        ' This swaps the category with its neighbour. For [A, B, C], ReduceRank(C) has i = 2 and
        ' delta = -1, giving [A, C, B].
        order(i) = order(i + delta)
        order(i + delta) = category
        ' Every row is renumbered from 1, which also closes gaps: orders 1, 2 and 5 become 1, 2
        ' and 3.
        For n = 0 To order.Count - 1
            Execute(cnString, "UPDATE [Categories] SET [SortOrder] = @s WHERE [Name] = @n", "@s", n + 1, "@n", order(n))
        Next
        ' The cache takes the new order directly, with no second query.
        categoryCache = order
    End Sub
End Class

''' <summary>Tables and columns as the connection reports them.</summary>
Friend Module Catalog

    ''' <summary>Names of the user tables.</summary>
    Friend Function TableNames(ByVal cnString As String) As List(Of String)
        Dim names As New List(Of String)
        Using cn = Open(cnString)
            For Each r As DataRow In cn.GetSchema("Tables").Rows
                ' When the provider gives no TABLE_TYPE column, every row counts as a table. Views
                ' lack "TABLE", and types with "SYSTEM" or "ACCESS" are skipped.
                Dim type = If(r.Table.Columns.Contains("TABLE_TYPE"), CStr(r("TABLE_TYPE")).ToUpperInvariant(), "TABLE")
                If type.Contains("TABLE") AndAlso Not type.Contains("SYSTEM") AndAlso Not type.Contains("ACCESS") Then names.Add(CStr(r("TABLE_NAME")))
            Next
        End Using
        Return names
    End Function

    Friend Function TableExists(ByVal cnString As String, ByVal tableName As String) As Boolean
        Return TableNames(cnString).Contains(tableName, StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>Column names of a table in ordinal order.</summary>
    Friend Function ColumnNames(ByVal cnString As String, ByVal tableName As String) As List(Of String)
        Dim names As New List(Of String)
        ' WHERE 1=0 returns no rows, but the reader still reports every column name in ordinal
        ' order.
        Using cn = Open(cnString), cmd = Command(cn, "SELECT * FROM [" & tableName & "] WHERE 1=0"), rd = cmd.ExecuteReader()
            For i = 0 To rd.FieldCount - 1
                names.Add(rd.GetName(i))
            Next
        End Using
        Return names
    End Function

    ''' <summary>Now without fractions of a second (Access rejects them in date parameters).</summary>
    Friend Function NowToSecond() As DateTime
        Dim n = DateTime.Now
        ' Rebuilding the value from its parts drops the fractions of a second; the result's Kind
        ' is Unspecified.
        Return New DateTime(n.Year, n.Month, n.Day, n.Hour, n.Minute, n.Second)
    End Function

    ''' <summary>The binary picture columns, which stay out of property lists and baselines.</summary>
    Friend Function IsDiagramColumn(ByVal column As String) As Boolean
        ' The match ignores case: "diagram_ffbd" matches, but "DiagramPath" does not, since it
        ' lacks the underscore.
        Return column.Equals("Diagram", StringComparison.OrdinalIgnoreCase) OrElse column.StartsWith("Diagram_", StringComparison.OrdinalIgnoreCase)
    End Function

End Module
