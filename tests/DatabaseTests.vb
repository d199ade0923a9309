Imports System.Configuration
Imports System.Data.Common

''' <summary>
''' These tests drive myDatabase, Schema, DropDownList, DiagramLock, Preferences and Upgrade
''' directly on a fresh project database. TestRows writes rows and links with plain SQL.
''' </summary>
Public Class DatabaseTests

    ' Two categories, Function -(Input)-> DataItem, with items; returns the connection string.
    Private Shared Function Project(ByRef f1 As Integer, ByRef f2 As Integer, ByRef d1 As Integer) As String
        ' f1, f2 and d1 are returned ByRef as the IDs of Function 1, Function 2 and DataItem 1;
        ' DataItem 2's ID is not kept.
        Dim cn = TestDb.NewProject()
        Dim s As New Schema(cn)
        s.AddNewEntity("Function")
        s.AddNewEntity("DataItem")
        s.AddRelationship("Function", "DataItem", "Input", "Input To")
        f1 = TestRows.AddItem(cn, "Function", "1", "Pump water", "Moves it")
        ' "PUMP" is upper case here and "Pump" capitalised in f1's name, so a search for "pump"
        ' must ignore case to find both.
        f2 = TestRows.AddItem(cn, "Function", "2", "Store", "keeps the PUMP output")
        d1 = TestRows.AddItem(cn, "DataItem", "1", "Water", "")
        TestRows.AddItem(cn, "DataItem", "2", "Air", "")
        Return cn
    End Function

    <Fact>
    Public Sub SearchDbFindsTheTermInNameOrDescriptionAcrossCategories()
        Dim f1, f2, d1 As Integer
        Dim db As New myDatabase(Project(f1, f2, d1))
        ' "pump" matches f1 by Name and f2 by Description. The field list's trailing space does
        ' not reach the returned column names.
        Dim hits = db.SearchDb("Function", "pump", "ID, Number, Name, Description ", "Number")
        Assert.Equal({"ID", "Number", "Name", "Description"}, hits.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal({"Pump water", "Store"}, hits.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))))
        Assert.Equal(0, db.SearchDb("DataItem", "pump", "ID, Number, Name, Description ", "Number").Rows.Count)
        ' An empty term matches every row in the category.
        Assert.Equal(2, db.SearchDb("DataItem", "", "ID, Number, Name, Description ", "Number").Rows.Count)
        ' A lone quote in the term yields no rows instead of an SQL error.
        Assert.Equal(0, db.SearchDb("Function", "'", "ID, Number, Name, Description ", "Number").Rows.Count)
    End Sub

    <Fact>
    Public Sub SelectDbRunsTypedCriteriaAndThrowsOnBadSql()
        Dim f1, f2, d1 As Integer
        Dim db As New myDatabase(Project(f1, f2, d1))
        ' The criteria are passed through as SQL. "Number1 DESC" puts Store (Number1 2) before
        ' Pump water (Number1 1).
        Dim dt = db.SelectDb("Function", "[Number], [Name]", "[Name] LIKE 'S%' OR [Number] = '1'", "Number1 DESC")
        Assert.Equal({"Store", "Pump water"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))))
        ' Unlike the review form, SelectDb lets a syntax error throw.
        Assert.ThrowsAny(Of Exception)(Function() db.SelectDb("Function", "[Name]", "[Name] = ", "Number1"))
    End Sub

    <Fact>
    Public Sub OrphanQueryListsParentsWithoutChildrenOfTheChosenRelation()
        Dim f1, f2, d1 As Integer
        Dim cn = Project(f1, f2, d1)
        TestRows.Link(cn, "Function", f1, "Input", "DataItem", d1)
        TestRows.Link(cn, "Function", f1, "Comprises", "Function", f2)
        Dim db As New myDatabase(cn)
        ' With True, only parents lacking an "Input" child are returned: f1 has one, so only f2 is
        ' left.
        Assert.Equal({f2}, db.orphanQuery("Function", "Input", "", "", "", True).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ID"))))
        ' With False every parent is returned with a Children count across both named relations.
        ' f1 counts its Input to d1. f2 has no Input but is read through "Comprised By" as part of
        ' f1, so it also counts 1.
        Dim all = db.orphanQuery("Function", "Input", "Comprised By", "", "", False)
        Assert.Equal({f1, f2}, all.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ID"))))
        Assert.Equal({1, 1}, all.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Children"))))
        ' From the data item's end the same link is read through the reverse name.
        Dim items = db.orphanQuery("DataItem", "Input", "", "", "", False)
        ' d1 counts the one link and d2 none.
        Assert.Equal({1, 0}, items.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Children"))))
        ' With no relationship named, both data items count as orphans.
        Assert.Equal(2, db.orphanQuery("DataItem", Nothing, "", "", "", True).Rows.Count)
    End Sub

    <Fact>
    Public Sub BaselinesAreTablesThatSchemaListsAndSelectDbReads()
        Dim f1, f2, d1 As Integer
        Dim cn = Project(f1, f2, d1)
        ' The link is stored from the DataItem end under "Input To"; the allocated baseline below
        ' still pairs Store with Water.
        TestRows.Link(cn, "DataItem", d1, "Input To", "Function", f2)
        Dim db As New myDatabase(cn)
        db.Copy("Function", "Baseline_Function_v1")
        db.GetAllocatedBaseline("Function", "DataItem", "Baseline_Allocated_Function_DataItem_v1")
        Dim s As New Schema(cn)
        ' Schema.baselines lists both snapshot tables, as in the review form's drop-down.
        Assert.Equal({"Baseline_Allocated_Function_DataItem_v1", "Baseline_Function_v1"}, s.baselines)
        ' A copied baseline keeps the source category's property list.
        Assert.Equal(s.GetProperties("Function"), s.GetProperties("Baseline_Function_v1"))
        Assert.Equal(2, db.SelectDb("Baseline_Function_v1", "Number, Name", "1=1", "Number1, Number2, Number3, Number4, Number5, Number6").Rows.Count)
        Dim alloc = db.SelectDb("Baseline_Allocated_Function_DataItem_v1", "ParentName, ChildName", "1=1", "Number1, Number2, Number3, Number4, Number5, Number6")
        Assert.Equal({"Pump water", "Store"}, alloc.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("ParentName"))))
        ' Pump water has no linked data item, so its row has a null ChildName; ordering by Number
        ' puts it first.
        Assert.True(IsDBNull(alloc.Rows(0)("ChildName")))
        Assert.Equal("Water", alloc.Rows(1)("ChildName"))
        ' Copying onto an existing baseline name, or with either name missing, throws rather than
        ' overwriting.
        Assert.ThrowsAny(Of Exception)(Sub() db.Copy("Function", "Baseline_Function_v1"))
        Assert.ThrowsAny(Of Exception)(Sub() db.Copy("Function", Nothing))
        Assert.ThrowsAny(Of Exception)(Sub() db.Copy(Nothing, "Baseline_X"))
    End Sub

    <Fact>
    Public Sub DropDownItemsAddRemoveAndMoveAndGetComboListFollows()
        Dim cn = TestDb.NewProject()
        Dim s As New Schema(cn)
        s.AddNewEntity("Function")
        s.AddProperty("Function", "cmbOwner")
        Dim lists As New DropDownList(cn)
        ' Adding the property cmbOwner makes a drop-down list of that name available.
        Assert.Equal({"cmbOwner"}, lists.listOfNames)
        Dim owner = lists(0)
        For Each i In {"Ann", "Bob", "Cy"}
            owner.AddItem(i)
        Next
        ' Duplicates and the empty string are refused with an exception.
        Assert.ThrowsAny(Of Exception)(Sub() owner.AddItem("Bob"))
        Assert.ThrowsAny(Of Exception)(Sub() owner.AddItem(""))
        ' MoveItemUp(2) swaps index 2 with index 1: Ann, Bob, Cy becomes Ann, Cy, Bob.
        owner.MoveItemUp(2)
        Assert.Equal({"Ann", "Cy", "Bob"}, owner.items)
        ' MoveItemDown(0) swaps the first two items, giving Cy, Ann, Bob. Index -1 and the last
        ' index (2) leave the list unchanged.
        owner.MoveItemDown(0)
        owner.MoveItemDown(-1)
        owner.MoveItemDown(2)
        Assert.Equal({"Cy", "Ann", "Bob"}, owner.items)
        owner.RemoveItem("Ann")
        ' Removing Nothing or an item not in the list is a no-op rather than an error.
        owner.RemoveItem(Nothing)
        owner.RemoveItem("Zed")
        owner.AddItem("Di")
        ' GetComboList puts a blank entry first, and a name with no list still gives just the
        ' blank.
        Assert.Equal({"", "Cy", "Bob", "Di"}, s.GetComboList("cmbOwner"))
        Assert.Equal({""}, s.GetComboList("cmbOther"))
        ' A list outlives its column.
        s.RemoveProperty("Function", "cmbOwner")
        ' A fresh DropDownList still finds the list and its items after the column is removed.
        Assert.Equal({"Cy", "Bob", "Di"}, New DropDownList(cn).Single().items)
    End Sub

    <Fact>
    Public Sub DiagramLockIsSeenByASecondLockAndClearedByUnlockDiagram()
        Dim cn = TestDb.NewProject()
        ' Both locks name the same diagram (type, category, ID), so lock state is shared through
        ' the database, not held per object.
        Dim mine As New DiagramLock("FFBD", "Function", 5, cn)
        Dim theirs As New DiagramLock("FFBD", "Function", 5, cn)
        mine.Locked = True
        Assert.True(theirs.Locked)
        ' A different diagram type on the same item is a separate lock.
        Assert.False(New DiagramLock("Interface", "Function", 5, cn).Locked)
        ' Locking an already locked diagram throws instead of silently taking the lock.
        Assert.ThrowsAny(Of Exception)(Sub() theirs.Locked = True)
        Dim db As New myDatabase(cn)
        ' UnlockDiagram returns True only when it removed a lock. A missing or non-numeric ID
        ' finds nothing, while "5" as a string matches item 5.
        Assert.False(db.UnlockDiagram("FFBD", Nothing, Nothing))
        Assert.False(db.UnlockDiagram("FFBD", "Function", "Function"))
        Assert.True(db.UnlockDiagram("FFBD", "5", "Function"))
        Assert.False(theirs.Locked)
        ' The lock is already gone, so unlocking again returns False.
        Assert.False(db.UnlockDiagram("FFBD", 5, "Function"))
        theirs.Locked = True
        theirs.Locked = False
        ' The unlock made through theirs is seen by mine, confirming the state lives in the
        ' database.
        Assert.False(mine.Locked)
    End Sub

    <Fact>
    Public Sub PreferencesPersistPerUserAcrossInstances()
        Dim cn = TestDb.NewProject()
        Dim p As New Preferences(cn, "ann")
        ' Defaults for a user with no saved row: empty path, heading "Architecture", both flags
        ' off, interval 30.
        Assert.Equal({"", "Architecture", "False", "False", "30"}, {p.diagramPath, p.architectureHeading, CStr(p.autoNumber), CStr(p.polling), CStr(p.pollingInterval)})
        p.diagramPath = "/tmp/d"
        p.architectureHeading = "System"
        p.autoNumber = True
        p.polling = True
        p.pollingInterval = 5000
        ' The interval is capped: 5000 is stored as 1800.
        Assert.Equal(1800, p.pollingInterval)
        Dim again As New Preferences(cn, "ann")
        Assert.Equal({"/tmp/d", "System", "True", "True", "1800"}, {again.diagramPath, again.architectureHeading, CStr(again.autoNumber), CStr(again.polling), CStr(again.pollingInterval)})
        again.pollingInterval = 0
        ' The lower bound is 1, so 0 is stored as 1.
        Assert.Equal(1, New Preferences(cn, "ann").pollingInterval)
        ' Settings are kept per user name; a Nothing user and another user both see the defaults.
        Assert.Equal("", New Preferences(cn, Nothing).diagramPath)
        Assert.Equal("", New Preferences(cn, "bob").diagramPath)
    End Sub

    <Fact>
    Public Sub UpgradeAddsPollingSupportAndTheLoginTable()
        Dim cn = TestDb.NewProject()
        Call New Schema(cn).AddNewEntity("Function")
        Dim before As New Preferences(cn, "ann")
        before.polling = True
        ' Dropping these columns and the Logins table makes the project look like an older
        ' database that needs upgrading.
        For Each stmt In {"ALTER TABLE [Categories] DROP COLUMN [Version]", "ALTER TABLE [Preferences] DROP COLUMN [Polling]",
                         "ALTER TABLE [Preferences] DROP COLUMN [PollingInterval]", "DROP TABLE [Logins]"}
            TestRows.Exec(cn, stmt)
        Next
        Dim upg As New Upgrade(cn)
        Assert.True(upg.PollingUpgradeRequired())
        ' Running the upgrade twice must not fail on columns that already exist.
        upg.PollingUpgradeExecute()
        upg.PollingUpgradeExecute()
        Assert.False(upg.PollingUpgradeRequired())
        Dim p As New Preferences(cn, "ann")
        ' The Polling value saved earlier went with the dropped column, so the re-added columns
        ' read as the defaults.
        Assert.Equal({"False", "30"}, {CStr(p.polling), CStr(p.pollingInterval)})
        Dim db As New myDatabase(cn)
        ' A category's class version starts at 0 after the upgrade, and SetClassVersion raises it
        ' by one.
        Assert.Equal(0, db.GetClassVersion("Function"))
        db.SetClassVersion("Function")
        Assert.Equal(1, db.GetClassVersion("Function"))

        upg.LoginTableUpgradeExecute()
        upg.LoginTableUpgradeExecute()
        db.AddUserName("ann")
        ' Repeated and Nothing user names add no rows, so Logins holds one entry.
        db.AddUserName("ann")
        db.AddUserName(Nothing)
        Assert.Equal(1, TestRows.Count(cn, "Logins"))
    End Sub

    <Fact>
    Public Sub AccessProjectTakesTheJetDdl()
        Dim cn = TestDb.NewAccessProject()
        Dim s As New Schema(cn)
        s.AddNewEntity("Function")
        ' The new property is appended last even though its name starts with an underscore.
        s.AddProperty("Function", "_Notes")
        Assert.Equal("_Notes", s.GetProperties("Function").Last())
        TestRows.Exec(cn, "ALTER TABLE [Preferences] DROP COLUMN [Polling]")
        Call New Upgrade(cn).PollingUpgradeExecute()
        Assert.False(New Upgrade(cn).PollingUpgradeRequired())
    End Sub

End Class

''' <summary>Test helper (not a test): plain SQL on a project database.</summary>
Friend Module TestRows

    Friend Function Exec(ByVal cnString As String, ByVal sql As String, ByVal ParamArray args() As Object) As Object
        ' Connection strings that start with "Provider=" are routed to the Access provider, and
        ' all others to SQL Server; each key names an invariant name in appSettings.
        Dim key = If(cnString.StartsWith("Provider="), "AccessProvider", "SQLServerProvider")
        Using cn = DbProviderFactories.GetFactory(ConfigurationManager.AppSettings(key)).CreateConnection()
            cn.ConnectionString = cnString
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                ' args are name/value pairs, so the loop steps by 2. With no args it runs zero
                ' times, and an odd trailing name is skipped.
                For i = 0 To args.Length - 2 Step 2
                    Dim p = cmd.CreateParameter()
                    p.ParameterName = CStr(args(i))
                    p.Value = args(i + 1)
                    cmd.Parameters.Add(p)
                Next
                ' ExecuteScalar gives the first column of the first row, which is how AddItem and
                ' Count read their results.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Inserts an item; returns its ID.</summary>
    Friend Function AddItem(ByVal cn As String, ByVal category As String, ByVal number As String, ByVal name As String, ByVal description As String) As Integer
        ' Number1 is set from CInt(number), so callers pass whole-number strings such as "1" or
        ' "2".
        Exec(cn, "INSERT INTO [" & category & "] ([Number], [Number1], [Name], [Description]) VALUES (@n, @n1, @a, @d)", "@n", number, "@n1", CInt(number), "@a", name, "@d", description)
        ' The new item's ID is read back as the largest ID in the category.
        Return CInt(Exec(cn, "SELECT MAX([ID]) FROM [" & category & "]"))
    End Function

    Friend Sub Link(ByVal cn As String, ByVal parentCategory As String, ByVal parentID As Integer, ByVal relationship As String, ByVal childCategory As String, ByVal childID As Integer)
        Exec(cn, "INSERT INTO [Links] ([ParentCategory], [ParentID], [Relationship], [ChildCategory], [ChildID]) VALUES (@a, @b, @c, @d, @e)",
             "@a", parentCategory, "@b", parentID, "@c", relationship, "@d", childCategory, "@e", childID)
    End Sub

    Friend Function Count(ByVal cn As String, ByVal table As String) As Integer
        Return CInt(Exec(cn, "SELECT COUNT(*) FROM [" & table & "]"))
    End Function

End Module
