''' <summary>One row of a category table plus its links (BO-SPEC §2). Hierarchy links are rows of
''' Links with Relationship 'Comprises' (parent -> child, both ends in the category).</summary>
Public Class Entity
    ''' <summary>
    ''' The item's column values keyed by column name, plus "entityType" for the category; the
    ''' constructor copies the caller's dictionary, so later changes to that dictionary do not reach
    ''' this item.
    ''' </summary>
    Private _properties As Dictionary(Of String, Object)
    Private ReadOnly cnString As String
    ''' <summary>
    ''' Schema rows of the category, loaded on first use by Rows and cleared by RefreshLinks.
    ''' </summary>
    Private _rows As List(Of RelationRow)
    ''' <summary>
    ''' Linked items per relationship tag, built on first read of rels and cleared by RefreshLinks
    ''' and Changed after any link write.
    ''' </summary>
    Private _rels As Dictionary(Of String, List(Of Dictionary(Of String, Object)))
    ''' <summary>Hierarchy parents as loaded by ListEntity; Nothing = read them live.</summary>
    Friend parentsSnapshot As List(Of String())

    ''' <summary>
    ''' Hierarchy links are always stored under Comprises with the parent in ParentID; "Comprised
    ''' By" is only the reverse name used when reading or deleting from the child's end.
    ''' </summary>
    Private Const Comprises = "Comprises"
    Private Const ComprisedBy = "Comprised By"
    ''' <summary>
    ''' Appended to link queries so items come back in outline order: a shorter Number has NULL in
    ''' its unused segments, and both SQL Server and Access sort NULL first, so "1" precedes "1.1".
    ''' </summary>
    Private Const ByNumber = " ORDER BY t.[Number1], t.[Number2], t.[Number3], t.[Number4], t.[Number5], t.[Number6], t.[ID]"

    Public Sub New(ByVal properties As Dictionary(Of String, Object), ByVal cnString As String)
        _properties = New Dictionary(Of String, Object)(properties)
        Me.cnString = cnString
    End Sub

    Public ReadOnly Property properties As Dictionary(Of String, Object)
        Get
            ' The live dictionary, not a copy: edits by callers change this item's values, and
            ' RefreshProperties refills this same instance.
            Return _properties
        End Get
    End Property

    Public ReadOnly Property tableName As String
        Get
            ' Throws if the dictionary has no "entityType" key, so every Entity must be built with
            ' one.
            Return CStr(_properties("entityType"))
        End Get
    End Property

    Private ReadOnly Property MyID As Integer
        Get
            Return Convert.ToInt32(_properties("ID"))
        End Get
    End Property

    ''' <summary>The schema rows of the category (cached until RefreshLinks).</summary>
    Private ReadOnly Property Rows As List(Of RelationRow)
        Get
            ' Rows are in schema-ID order, which Resolve relies on to pick the lowest ID when
            ' several rows match.
            If _rows Is Nothing Then _rows = LoadRelations(cnString, tableName)
            Return _rows
        End Get
    End Property

    Public ReadOnly Property relationships As Dictionary(Of String, String)
        Get
            ' RelationMap builds a new dictionary on each call, so callers may change the result
            ' freely.
            Return RelationMap(Rows)
        End Get
    End Property

    Public ReadOnly Property rels As Dictionary(Of String, List(Of Dictionary(Of String, Object)))
        Get
            ' Runs one Linked query per schema row; if two rows share a tag, the later row's list
            ' replaces the earlier one.
            If _rels Is Nothing Then
                Dim all As New Dictionary(Of String, List(Of Dictionary(Of String, Object)))
                For Each r In Rows
                    all(r.Tag) = Linked(r, MyID).Select(Function(d) New Dictionary(Of String, Object) From {
                        {"ID", CInt(d("ID"))}, {"Number", Convert.ToString(d("Number"))}, {"Name", Convert.ToString(d("Name"))}}).ToList()
                Next
                _rels = all
            End If
            Return _rels
        End Get
    End Property

    Public Shared ReadOnly Property sortByNumber As IComparer(Of Entity) = New NumberComparer()

    Private Class NumberComparer
        Implements IComparer(Of Entity)
        Public Function Compare(ByVal x As Entity, ByVal y As Entity) As Integer Implements IComparer(Of Entity).Compare
            ' Numbers compare segment by segment: "1.9" vs "1.10" compares 9 with 10, so "1.9"
            ' sorts first. A segment that is not an integer on either side falls back to ordinal
            ' text comparison.
            Dim a = Convert.ToString(x.properties("Number")).Split("."c)
            Dim b = Convert.ToString(y.properties("Number")).Split("."c)
            For i = 0 To Math.Min(a.Length, b.Length) - 1
                Dim m, n As Integer
                Dim c = If(Integer.TryParse(a(i), m) AndAlso Integer.TryParse(b(i), n), m.CompareTo(n), String.CompareOrdinal(a(i), b(i)))
                If c <> 0 Then Return c
            Next
            ' All shared segments equal: the shorter Number sorts first, so "1.2" comes before
            ' "1.2.1".
            Return a.Length.CompareTo(b.Length)
        End Function
    End Class

    Public ReadOnly Property isCopied As Boolean
        Get
            ' Linked with the Comprised By row reads Comprises links that have this item as
            ' ChildID, i.e. its parents; more than one parent means the item appears in several
            ' places in the hierarchy.
            Return Linked(Hierarchy(ComprisedBy), MyID).Count > 1
        End Get
    End Property

    Public ReadOnly Property IsTopNode As Boolean
        Get
            Return GetParents().Count = 0
        End Get
    End Property

    Public Function CreateRecord() As Integer
        ' ID 0 is only used for the shape: Table builds its columns from the reader even when no
        ' row matches, so this yields the table's column set.
        Dim cols = SelectRow(0).Columns
        Dim names As New List(Of String), args As New List(Of Object)
        For Each kv In _properties.ToList()
            ' DataColumnCollection lookup ignores case, so col.ColumnName is used in the SQL to
            ' get the table's own spelling.
            Dim col = If(cols.Contains(kv.Key), cols(kv.Key), Nothing)
            If col Is Nothing OrElse Not Writable(col.ColumnName) Then Continue For
            names.Add("[" & col.ColumnName & "]")
            ' Parameter names are numbered in step with names, so the i-th placeholder in VALUES
            ' matches the i-th value; OLE DB binds by position, so this order must hold.
            args.AddRange({"@p" & names.Count, ColumnValue(col, kv.Value)})
        Next
        ' Number1..Number6 are always written from the dotted Number, which must be present and
        ' numeric or Segments throws before anything is inserted.
        Dim segs = Segments(_properties("Number"))
        For i = 0 To 5
            names.Add("[Number" & (i + 1) & "]")
            args.AddRange({"@p" & names.Count, segs(i)})
        Next
        Dim id As Integer
        Using cn = Open(cnString)
            Dim sql = "INSERT INTO [" & tableName & "] (" & String.Join(", ", names) & ") VALUES (" &
                      String.Join(", ", Enumerable.Range(1, names.Count).Select(Function(i) "@p" & i)) & ")"
            Using cmd = Command(cn, sql, args.ToArray())
                cmd.ExecuteNonQuery()
            End Using
            ' @@IDENTITY is per connection, so it must run on the same open connection as the
            ' INSERT to return the new row's ID.
            Using cmd = Command(cn, "SELECT @@IDENTITY")
                id = Convert.ToInt32(cmd.ExecuteScalar())
            End Using
        End Using
        _properties("ID") = id
        ' Reloads the whole row so defaults and computed columns set by the database replace the
        ' values passed in.
        RefreshProperties()
        BumpVersion(cnString, tableName)
        Return id
    End Function

    Public Sub UpdateRecord(ByVal newProperties As Dictionary(Of String, Object))
        Dim values = newProperties.ToList()
        ' A missing Number key reaches Segments as Nothing and throws, so every update must carry
        ' Number even if it is unchanged.
        Dim segs = Segments(If(newProperties.ContainsKey("Number"), newProperties("Number"), Nothing))
        Dim cols = SelectRow(0).Columns
        Dim sets As New List(Of String), args As New List(Of Object)
        Dim written As New Dictionary(Of String, Object)
        For Each kv In values
            Dim col = If(cols.Contains(kv.Key), cols(kv.Key), Nothing)
            If col Is Nothing OrElse Not Writable(col.ColumnName) Then Continue For
            ' Stored by the caller's key but with the converted value, so a "" sent to a numeric
            ' column ends up as DBNull in the dictionary too.
            written(kv.Key) = ColumnValue(col, kv.Value)
            sets.Add("[" & col.ColumnName & "] = @p" & sets.Count)
            args.AddRange({"@p" & (sets.Count - 1), written(kv.Key)})
        Next
        For i = 0 To 5
            written("Number" & (i + 1)) = segs(i)
            sets.Add("[Number" & (i + 1) & "] = @p" & sets.Count)
            args.AddRange({"@p" & (sets.Count - 1), segs(i)})
        Next
        ' @id is added last because the WHERE clause follows the SET list and parameters bind by
        ' position.
        args.AddRange({"@id", MyID})
        Execute(cnString, "UPDATE [" & tableName & "] SET " & String.Join(", ", sets) & " WHERE [ID] = @id", args.ToArray())
        ' Only the written columns and Number1..6 are copied back; calc columns keep their old
        ' values until RefreshProperties.
        For Each kv In written
            _properties(kv.Key) = kv.Value
        Next
        BumpVersion(cnString, tableName)
    End Sub

    Public Sub RefreshProperties()
        Dim dt = SelectRow(MyID)
        If dt.Rows.Count = 0 Then Throw New InvalidOperationException("Item " & CStr(MyID) & " of " & tableName & " does not exist.")
        Dim fresh = ToProperties(dt.Rows(0), tableName)
        ' Clears and refills rather than replacing the dictionary so that holders of the
        ' properties reference see the reloaded values.
        _properties.Clear()
        For Each kv In fresh
            _properties.Add(kv.Key, kv.Value)
        Next
    End Sub

    Public Sub RefreshLinks()
        _rows = Nothing
        _rels = Nothing
        parentsSnapshot = Nothing
    End Sub

    Public Sub Delete()
        ' Collects the categories on the other end of every link before the links are deleted,
        ' since afterwards this query would find none; UNION drops repeated categories. Each value
        ' is passed twice because positional parameters cannot be reused.
        Dim others = Table(cnString, "SELECT [ChildCategory] AS [Category] FROM [Links] WHERE [ParentCategory] = @c AND [ParentID] = @id " &
                                     "UNION SELECT [ParentCategory] FROM [Links] WHERE [ChildCategory] = @c2 AND [ChildID] = @id2", "@c", tableName, "@id", MyID, "@c2", tableName, "@id2", MyID)
        Using cn = Open(cnString)
            ' The row, its links from either end and its diagram locks of every type are removed
            ' on one connection, in this order.
            For Each cmd In {Command(cn, "DELETE FROM [" & tableName & "] WHERE [ID] = @id", "@id", MyID),
                             Command(cn, "DELETE FROM [Links] WHERE ([ParentCategory] = @c AND [ParentID] = @id) OR ([ChildCategory] = @c2 AND [ChildID] = @id2)",
                                     "@c", tableName, "@id", MyID, "@c2", tableName, "@id2", MyID),
                             Command(cn, "DELETE FROM [DiagramLocks] WHERE [Category] = @c AND [EntityID] = @id", "@c", tableName, "@id", MyID)}
                Using cmd
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' Union with the own category also removes duplicates, so each affected category is bumped
        ' once.
        For Each c In others.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Category"))).Union({tableName})
            BumpVersion(cnString, c)
        Next
        RefreshLinks()
    End Sub

    Public Sub SetComprisedBy(ByVal parentID As Integer)
        ' Duplicate is not refused, so setting an existing parent again succeeds quietly.
        If AddHierarchy(parentID, MyID) = LinkResult.Refused Then
            Throw New InvalidOperationException("Item " & CStr(parentID) & " cannot comprise item " & CStr(MyID) & " of " & tableName & ".")
        End If
    End Sub

    Public Function ComprisedByParent(ByVal parentID As Integer) As Boolean
        ' False both for an existing link and for a refused one (self link, missing item or
        ' cycle).
        Return AddHierarchy(parentID, MyID) = LinkResult.Added
    End Function

    Public Sub DeleteComprisedByParent(ByVal parentID As Integer)
        ' The Comprised By row makes Unlink's second clause match the Comprises link stored with
        ' parentID as parent and this item as child.
        Unlink(Hierarchy(ComprisedBy), parentID)
    End Sub

    Public Function GetParents() As List(Of String())
        ' A copy, so callers cannot change the snapshot that ListEntity loaded; each entry is
        ' {Number, Name, ID}.
        If parentsSnapshot IsNot Nothing Then Return New List(Of String())(parentsSnapshot)
        Return Linked(Hierarchy(ComprisedBy), MyID).Select(Function(r) {Convert.ToString(r("Number")), Convert.ToString(r("Name")), CStr(CInt(r("ID")))}).ToList()
    End Function

    Public Function GetRelatedItems(ByVal relationshipOrCategory As String) As List(Of String())
        Dim r = Resolve(relationshipOrCategory)
        If r Is Nothing Then Return New List(Of String())
        ' Each entry is {ID, Number, Name, IsTrigger, IsInterface} as text; an unknown tag gives
        ' an empty list rather than throwing.
        Return Linked(r, MyID).Select(AddressOf ItemRow).ToList()
    End Function

    Public Function GetChildren(ByVal relationshipName As String, ByVal recursive As Boolean) As List(Of Entity)
        Dim r = Resolve(relationshipName)
        Dim children As New List(Of Entity)
        If r Is Nothing Then Return children
        For Each d In Linked(r, MyID)
            ' Seeded with only ID and entityType, the two keys RefreshProperties needs to load the
            ' rest; this costs one query per child.
            Dim e As New Entity(New Dictionary(Of String, Object) From {{"ID", CInt(d("ID"))}, {"entityType", r.Child}}, cnString)
            e.RefreshProperties()
            children.Add(e)
        Next
        Return children
    End Function

    Public Function GetChildTable(ByVal tag As String) As String
        ' Matches tag first, then relationship name, then child category, whereas GetChildObject
        ' matches the relationship name only.
        Return ChildOf(Rows, tag)
    End Function

    Public Function GetChildObject(ByVal relationshipName As String) As String
        Dim r = Rows.FirstOrDefault(Function(x) x.Relationship = relationshipName)
        Return If(r Is Nothing, Nothing, r.Child)
    End Function

    Public Function GetRelationships() As List(Of String())
        Return Rows.Select(Function(r) {CStr(r.ID), r.Relationship, r.Child, r.Tag}).ToList()
    End Function

    Public Sub GetSubordinateInputs(ByRef inputs As List(Of String()))
        Dim r = Resolve("Input")
        If r Is Nothing Then Exit Sub
        ' Subtree includes this item itself, so its own inputs are collected along with those of
        ' all descendants.
        For Each id In Subtree(MyID)
            For Each d In Linked(r, id)
                Dim row = ItemRow(d)
                ' Entries are matched by ID text, so an input reached from several items is added
                ' once, and entries already in the caller's list are kept.
                If Not inputs.Any(Function(x) x(0) = row(0)) Then inputs.Add(row)
            Next
        Next
    End Sub

    Public Function IsOutputFromChild(ByVal dataItemID As Object, ByRef readWriteLink As Boolean) As Boolean
        Dim outRow = Resolve("Output"), inRow = Resolve("Input")
        If outRow Is Nothing Then Return False
        ' A value that Convert cannot turn into an Integer throws here.
        Dim target = Convert.ToInt32(dataItemID)
        Dim ids = Subtree(MyID)
        ' True if any item of the subtree, including this one, has the data item under row r.
        Dim has = Function(r As RelationRow) r IsNot Nothing AndAlso ids.Any(Function(id) Linked(r, id).Any(Function(d) CInt(d("ID")) = target))
        If Not has(outRow) Then Return False
        ' readWriteLink is only ever set to True; when the subtree has no matching input it keeps
        ' the value the caller passed.
        If has(inRow) Then readWriteLink = True
        Return True
    End Function

    Public Function CreateLink(ByVal tag As String, ByVal otherID As Integer) As Boolean
        Dim r = Resolve(tag)
        If r Is Nothing Then Return False
        If IsHierarchy(r) Then
            ' Comprises makes this item the parent and otherID the child; Comprised By reverses
            ' them.
            Return If(r.Relationship = Comprises, AddHierarchy(MyID, otherID), AddHierarchy(otherID, MyID)) = LinkResult.Added
        End If
        ' Refuses a self link only when the relationship points back to this same category.
        If r.Child = tableName AndAlso otherID = MyID Then Return False
        ' The check looks at both stored directions through Linked, so a link saved earlier from
        ' the other item's end also counts as existing.
        If Not Exists(r.Child, otherID) OrElse Linked(r, MyID).Any(Function(d) CInt(d("ID")) = otherID) Then Return False
        ' Non-hierarchy links are always stored with this item as parent under the row's own
        ' relationship name.
        Execute(cnString, "INSERT INTO [Links] ([ParentCategory], [ParentID], [Relationship], [ChildCategory], [ChildID]) VALUES (@pc, @p, @r, @cc, @c)",
                "@pc", tableName, "@p", MyID, "@r", r.Relationship, "@cc", r.Child, "@c", otherID)
        Changed(r)
        Return True
    End Function

    Public Sub DeleteLink(ByVal tag As String, ByVal otherID As Integer, ByVal otherCategory As String)
        Dim r = Resolve(tag)
        ' Unlink removes the link whichever end stored it; otherCategory does not take part in the
        ' match.
        If r IsNot Nothing Then Unlink(r, otherID)
    End Sub

    Public Sub UpdateRelationship(ByVal key As String, ByVal otherProperties As Dictionary(Of String, Object))
        RefreshLinks()
    End Sub

    Public Sub RemoveRelationship(ByVal key As String, ByVal otherID As Object)
        RefreshLinks()
    End Sub

    Public Function hasDiagram(ByVal diagramType As String) As Boolean
        Dim bytes = TryCast(DiagramBytes(diagramType), Byte())
        ' A NULL column comes back as DBNull, which TryCast turns into Nothing, so an empty or
        ' missing diagram gives False.
        Return bytes IsNot Nothing AndAlso bytes.Length > 0
    End Function

    Public Sub GetDiagram(ByVal writer As IO.BinaryWriter, ByVal diagramType As String)
        Dim bytes = TryCast(DiagramBytes(diagramType), Byte())
        ' BinaryWriter.Write on a byte array writes the raw bytes with no length prefix, so the
        ' reader must know where the data ends.
        If bytes IsNot Nothing Then writer.Write(bytes)
        writer.Flush()
    End Sub

    Public Sub SaveDiagram(ByVal data As IO.MemoryStream, ByVal diagramType As String)
        ' ToArray takes the whole stream content regardless of its current Position; the column
        ' name is built from diagramType, so it must be an existing Diagram_ suffix.
        Execute(cnString, "UPDATE [" & tableName & "] SET [Diagram_" & diagramType & "] = @d WHERE [ID] = @id", "@d", data.ToArray(), "@id", MyID)
    End Sub

    Public Sub RemoveDiagram(ByVal diagramType As String)
        Execute(cnString, "UPDATE [" & tableName & "] SET [Diagram_" & diagramType & "] = NULL WHERE [ID] = @id", "@id", MyID)
    End Sub

    ' ---- helpers ----

    ''' <summary>A row's columns as properties (§1.4): column order, ID as Integer, Number/Name/Description
    ''' never DBNull, no diagram columns, plus entityType.</summary>
    Friend Shared Function ToProperties(ByVal row As DataRow, ByVal category As String) As Dictionary(Of String, Object)
        Dim p As New Dictionary(Of String, Object)
        For Each col As DataColumn In row.Table.Columns
            Dim name = col.ColumnName
            ' Diagram columns hold binary data read separately through DiagramBytes, so they never
            ' enter the property dictionary.
            If name.StartsWith("Diagram", StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim v = row(col)
            If name = "ID" Then
                v = Convert.ToInt32(v)
            ElseIf (name = "Number" OrElse name = "Name" OrElse name = "Description") AndAlso IsDBNull(v) Then
                v = ""
            End If
            p(name) = v
        Next
        ' Added after the columns, so it replaces a column of the same name if the table has one.
        p("entityType") = category
        Return p
    End Function

    Private Function SelectRow(ByVal id As Integer) As DataTable
        Return Table(cnString, "SELECT * FROM [" & tableName & "] WHERE [ID] = @id", "@id", id)
    End Function

    Private Function DiagramBytes(ByVal diagramType As String) As Object
        Return Scalar(cnString, "SELECT [Diagram_" & diagramType & "] FROM [" & tableName & "] WHERE [ID] = @id", "@id", MyID)
    End Function

    Private Function Exists(ByVal category As String, ByVal id As Integer) As Boolean
        ' COUNT(*) always returns a row, so the Scalar result is never Nothing here.
        Return Convert.ToInt32(Scalar(cnString, "SELECT COUNT(*) FROM [" & category & "] WHERE [ID] = @id", "@id", id)) > 0
    End Function

    ''' <summary>Columns the app may write: not ID, Number1..6, calc… or Diagram….</summary>
    Private Shared Function Writable(ByVal column As String) As Boolean
        ' Like "Number[1-6]" matches only Number1..Number6, so the dotted Number column itself
        ' stays writable; the calc test is case-sensitive, the Diagram test is not.
        Return Not (column = "ID" OrElse column Like "Number[1-6]" OrElse column.StartsWith("calc") OrElse
                    column.StartsWith("Diagram", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>"" goes into a column that is not text as NULL.</summary>
    Private Shared Function ColumnValue(ByVal col As DataColumn, ByVal v As Object) As Object
        ' A "" bound for a text column stays "", whereas one for a date or number column becomes
        ' NULL; a Nothing becomes NULL for any column.
        If TypeOf v Is String AndAlso CStr(v) = "" AndAlso col.DataType IsNot GetType(String) Then Return DBNull.Value
        Return If(v, DBNull.Value)
    End Function

    ''' <summary>Number1..Number6 for a dotted Number (§1.5); a blank or non-numeric Number throws.</summary>
    Private Shared Function Segments(ByVal number As Object) As Object()
        ' Example: " 1.2.10 " gives {1, 2, 10, DBNull, DBNull, DBNull}. Segments beyond the sixth
        ' are dropped, and a non-integer segment such as "1.a" makes Integer.Parse throw.
        Dim s = If(number Is Nothing OrElse IsDBNull(number), "", CStr(number).Trim())
        If s = "" Then Throw New ArgumentException("The Number field cannot be blank.")
        Dim parts = s.Split("."c)
        Dim result(5) As Object
        For i = 0 To 5
            result(i) = If(i < parts.Length, CObj(Integer.Parse(parts(i))), DBNull.Value)
        Next
        Return result
    End Function

    Private Shared Function ItemRow(ByVal d As DataRow) As String()
        Return {CStr(CInt(d("ID"))), Convert.ToString(d("Number")), Convert.ToString(d("Name")),
                CStr(CBool(d("IsTrigger"))), CStr(CBool(d("IsInterface")))}
    End Function

    Private Function Hierarchy(ByVal name As String) As RelationRow
        ' A schema row made up on the fly, with ID 0 and the category on both ends; its Reverse
        ' lets Linked and Unlink reach links stored from the other end.
        Return New RelationRow With {.Category = tableName, .Relationship = name, .Child = tableName,
                                     .Reverse = If(name = Comprises, ComprisedBy, Comprises), .Tag = name}
    End Function

    Private Function IsHierarchy(ByVal r As RelationRow) As Boolean
        Return r.Child = r.Category AndAlso (r.Relationship = Comprises OrElse r.Relationship = ComprisedBy)
    End Function

    ''' <summary>The schema row meant by a tag, relationship name or child category (lowest schema ID);
    ''' the own category is the hierarchy; Comprises / Comprised By are built in.</summary>
    Private Function Resolve(ByVal tag As String) As RelationRow
        If tag Is Nothing Then Return Nothing
        ' Passing the own category name means the hierarchy in the parent-to-child direction, i.e.
        ' the children.
        If tag = tableName Then Return Hierarchy(Comprises)
        ' Tag is tried first, then relationship name, then child category; within each,
        ' FirstOrDefault takes the lowest schema ID because Rows is in ID order.
        Dim hit = If(Rows.FirstOrDefault(Function(r) r.Tag = tag), If(Rows.FirstOrDefault(Function(r) r.Relationship = tag), Rows.FirstOrDefault(Function(r) r.Child = tag)))
        ' Comprises and Comprised By resolve even when the schema has no row for them, but a
        ' schema row matched above takes precedence.
        If hit Is Nothing AndAlso (tag = Comprises OrElse tag = ComprisedBy) Then hit = Hierarchy(tag)
        Return hit
    End Function

    ''' <summary>The existing items linked to item id by row r, from whichever end the link was stored,
    ''' one per ID, in Number order: ID, Number, Name, IsTrigger, IsInterface.</summary>
    Private Function Linked(ByVal r As RelationRow, ByVal id As Integer) As List(Of DataRow)
        ' The first branch finds links stored with Me as parent under r.Relationship, the second
        ' links stored with Me as child under r.Reverse; the inner join then drops links to
        ' deleted items. Parameters repeat because OLE DB binds by position.
        Dim dt = Table(cnString, "SELECT t.[ID], t.[Number], t.[Name], l.[IsTrigger], l.[IsInterface] FROM [" & r.Child & "] AS t INNER JOIN (" &
                       "SELECT [ChildID] AS [OtherID], [IsTrigger], [IsInterface] FROM [Links] WHERE [ParentCategory] = @c AND [ParentID] = @id AND [Relationship] = @r AND [ChildCategory] = @k " &
                       "UNION ALL SELECT [ParentID], [IsTrigger], [IsInterface] FROM [Links] WHERE [ChildCategory] = @c2 AND [ChildID] = @id2 AND [Relationship] = @v AND [ParentCategory] = @k2" &
                       ") AS l ON t.[ID] = l.[OtherID]" & ByNumber,
                       "@c", r.Category, "@id", id, "@r", r.Relationship, "@k", r.Child, "@c2", r.Category, "@id2", id, "@v", r.Reverse, "@k2", r.Child)
        Dim seen As New HashSet(Of Integer)
        ' UNION ALL can return an item from both branches; the HashSet keeps its first occurrence
        ' in Number order.
        Return dt.Rows.Cast(Of DataRow).Where(Function(d) seen.Add(CInt(d("ID")))).ToList()
    End Function

    ''' <summary>Deletes the links of row r between Me and other, stored from either end.</summary>
    Private Sub Unlink(ByVal r As RelationRow, ByVal otherID As Integer)
        ' Both clauses must match the exact pair, so other links of either item are untouched.
        Execute(cnString, "DELETE FROM [Links] WHERE ([ParentCategory] = @c AND [ParentID] = @me AND [Relationship] = @r AND [ChildCategory] = @k AND [ChildID] = @o) " &
                          "OR ([ParentCategory] = @k2 AND [ParentID] = @o2 AND [Relationship] = @v AND [ChildCategory] = @c2 AND [ChildID] = @me2)",
                "@c", r.Category, "@me", MyID, "@r", r.Relationship, "@k", r.Child, "@o", otherID,
                "@k2", r.Child, "@o2", otherID, "@v", r.Reverse, "@c2", r.Category, "@me2", MyID)
        Changed(r)
    End Sub

    ''' <summary>After a link write: bump both categories, drop Me's cached links.</summary>
    Private Sub Changed(ByVal r As RelationRow)
        BumpVersion(cnString, r.Category)
        ' Self-category relationships bump one version only, so a hierarchy change counts once.
        If r.Child <> r.Category Then BumpVersion(cnString, r.Child)
        ' _rows is kept because a link write does not change the schema.
        _rels = Nothing
        parentsSnapshot = Nothing
    End Sub

    ''' <summary>Every hierarchy link of the category as (parent, child).</summary>
    Private Function HierarchyLinks() As List(Of Integer())
        ' Reads every Comprises link of the category at once so Subtree can walk the hierarchy in
        ' memory instead of one query per level.
        Return Table(cnString, "SELECT [ParentID], [ChildID] FROM [Links] WHERE [ParentCategory] = @c AND [ChildCategory] = @c2 AND [Relationship] = @r",
                     "@c", tableName, "@c2", tableName, "@r", Comprises).Rows.Cast(Of DataRow).Select(Function(d) New Integer() {CInt(d(0)), CInt(d(1))}).ToList()
    End Function

    ''' <summary>root and all its hierarchy descendants.</summary>
    Private Function Subtree(ByVal root As Integer, Optional ByVal links As List(Of Integer()) = Nothing) As HashSet(Of Integer)
        ' AddHierarchy passes its own list so the same snapshot is used for the duplicate and
        ' cycle checks.
        If links Is Nothing Then links = HierarchyLinks()
        Dim found As New HashSet(Of Integer) From {root}
        Dim todo As New Queue(Of Integer)({root})
        While todo.Count > 0
            Dim p = todo.Dequeue()
            For Each l In links
                ' found.Add returns False for an item already reached, so shared children and
                ' cycles are visited once. Example: links 1->2, 2->3, 1->3 give Subtree(1) = {1,
                ' 2, 3}.
                If l(0) = p AndAlso found.Add(l(1)) Then todo.Enqueue(l(1))
            Next
        End While
        Return found
    End Function

    Private Enum LinkResult
        Added
        Duplicate
        Refused
    End Enum

    ''' <summary>Adds the hierarchy link parent -> child unless it exists, is a self link or a cycle, or
    ''' either item is missing.</summary>
    Private Function AddHierarchy(ByVal parentID As Integer, ByVal childID As Integer) As LinkResult
        ' Refused, Duplicate and Added are told apart so SetComprisedBy can accept a repeat while
        ' ComprisedByParent reports only new links.
        If parentID = childID OrElse Not Exists(tableName, parentID) OrElse Not Exists(tableName, childID) Then Return LinkResult.Refused
        Dim links = HierarchyLinks()
        If links.Any(Function(l) l(0) = parentID AndAlso l(1) = childID) Then Return LinkResult.Duplicate
        ' If the parent is already below the child, the new link would close a cycle. Example:
        ' with 1->2 and 2->3, AddHierarchy(3, 1) finds 3 in Subtree(1) = {1, 2, 3} and refuses.
        If Subtree(childID, links).Contains(parentID) Then Return LinkResult.Refused
        Execute(cnString, "INSERT INTO [Links] ([ParentCategory], [ParentID], [Relationship], [ChildCategory], [ChildID]) VALUES (@c, @p, @r, @c2, @ch)",
                "@c", tableName, "@p", parentID, "@r", Comprises, "@c2", tableName, "@ch", childID)
        ' Bumps the category's version and clears the cached links and parent snapshot so this
        ' item's next read reflects the new link.
        Changed(Hierarchy(Comprises))
        Return LinkResult.Added
    End Function
End Class
