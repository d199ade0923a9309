''' <summary>
''' Each test builds Entity and ListEntity objects on a new project database that has Function and
''' DataItem categories, and checks them against that database. Since xUnit creates a new instance
''' per test, the field initializer gives every test its own database. NewItem creates records; Id,
''' Version and Count read back what the code under test stored. The tests cover outline ordering by
''' Number, comprised-by hierarchy and its cycle rules, record create/update/delete with category
''' versions, links seen from both ends, and diagram storage.
''' </summary>
Public Class EntityTests

    Private ReadOnly cn As String = TestDb.NewProject()

    Public Sub New()
        Dim s As New Schema(cn)
        s.AddNewEntity("Function")
        s.AddNewEntity("DataItem")
    End Sub

    Private Function NewItem(ByVal category As String, ByVal number As String, Optional ByVal name As String = "") As Entity
        Dim e As New Entity(New Dictionary(Of String, Object) From {{"entityType", category}, {"Number", number}, {"Name", name}, {"Description", ""}}, cn)
        ' CreateRecord inserts the row and leaves the new ID in properties, which Id reads.
        e.CreateRecord()
        Return e
    End Function

    Private Function Id(ByVal e As Entity) As Integer
        Return CInt(e.properties("ID"))
    End Function

    Private Function Version(ByVal category As String) As Integer
        Return New ListEntity(category, cn, True).version
    End Function

    Private Function Count(ByVal table As String, ByVal where As String) As Integer
        Return New myDatabase(cn).SelectDb(table, "[ID]", where, "[ID]").Rows.Count
    End Function

    <Fact>
    Public Sub ListLoadsInNumberOrderAndGivesTheHierarchy()
        ' IDs are deliberately given as an Integer and as a String to show that SetComprisedBy
        ' accepts both.
        Dim two = NewItem("Function", "2"), one = NewItem("Function", "1", "Root")
        Dim ten = NewItem("Function", "1.10"), onetwo = NewItem("Function", "1.2")
        ten.SetComprisedBy(Id(one))
        onetwo.SetComprisedBy(CStr(Id(one)))

        Dim list As New ListEntity("Function", cn, False)
        ' The sort is numeric per part: 1.2 comes before 1.10 because Number2 compares 2 with 10.
        Assert.Equal({"1", "1.2", "1.10", "2"}, list.Select(Function(e) CStr(e.properties("Number"))).ToArray())
        ' Only items with no comprised-by parent ("1" and "2") are top nodes.
        Assert.Equal({True, False, False, True}, list.Select(Function(e) CBool(e.IsTopNode)).ToArray())
        Assert.IsType(Of Integer)(list(0).properties("ID"))
        ' GetParents gives each parent as {Number, Name, ID} strings.
        Assert.Equal({"1", "Root", CStr(Id(one))}, list(1).GetParents().Single())

        Dim bare As New Entity(New Dictionary(Of String, Object) From {{"ID", CStr(Id(one))}, {"entityType", "Function"}}, cn)
        ' An Entity holding only ID and type can still read its children, each as {ID, Number,
        ' ...}, in number order.
        Dim children = bare.GetRelatedItems("Function")
        Assert.Equal({CStr(Id(onetwo)), CStr(Id(ten))}, children.Select(Function(r) r(0)).ToArray())
        Assert.Equal({"1.2", "1.10"}, children.Select(Function(r) r(1)).ToArray())
        Assert.Equal({"1.2", "1.10"}, bare.GetChildren("Comprises", False).Select(Function(e) CStr(e.properties("Number"))).ToArray())
        Assert.Empty(bare.GetRelatedItems("NoSuchThing"))

        list.Reverse()
        ' The collection initializer adds the list itself as item 0, so sort is late-bound on
        ' Object and resolves to List.Sort with Entity.sortByNumber.
        Dim capability As New ArrayList From {list}
        capability.Item(0).sort(Entity.sortByNumber)
        Assert.Equal({"1", "1.2", "1.10", "2"}, list.Select(Function(e) CStr(e.properties("Number"))).ToArray())
    End Sub

    <Fact>
    Public Sub CreateUpdateAndDeleteKeepNumbersLinksAndVersion()
        Dim v0 = Version("Function")
        Dim parent = NewItem("Function", "3")
        Dim item = NewItem("Function", "3.4.5", "Made")
        Assert.True(Version("Function") > v0)
        ' "3.4.5" is split into Number1 to Number3, so Number3 is 5 and Number4 stays null.
        Assert.Equal(5, CInt(item.properties("Number3")))
        Assert.IsType(Of DBNull)(item.properties("Number4"))
        Assert.Equal("", item.properties("Description"))
        item.SetComprisedBy(Id(parent))

        Dim list As New ListEntity("Function", cn, False)
        Dim v1 = list.version
        item.properties("Number") = "7.1"
        item.properties("Name") = "Renamed"
        item.UpdateRecord(item.properties)
        Assert.NotEqual(v1, Version("Function"))
        ' Renumbering to "7.1" rewrites the parts: Number1 7, Number2 1, and the old Number3
        ' cleared to NULL.
        Assert.Equal(1, Count("Function", "[Number] = '7.1' AND [Number1] = 7 AND [Number2] = 1 AND [Number3] IS NULL AND [Name] = 'Renamed'"))
        Assert.Equal(7, CInt(item.properties("Number1")))

        Dim blank As New Dictionary(Of String, Object) From {{"entityType", "Function"}, {"Number", ""}, {"Name", "x"}}
        ' A blank Number is refused with an exception, and the in-memory properties keep "7.1".
        Assert.ThrowsAny(Of Exception)(Sub() item.UpdateRecord(blank))
        Assert.Equal("7.1", item.properties("Number"))

        list.IncrementVersion()
        Assert.Equal(list.version, Version("Function"))

        ' The diagram lock is taken so that Delete can be seen clearing it along with the row and
        ' its comprised-by link.
        Dim lock As New DiagramLock("FFBD", "Function", Id(item), cn)
        lock.Locked = True
        item.Delete()
        Assert.Equal(0, Count("Function", "[ID] = " & Id(item)))
        Assert.Equal(0, Count("Links", "1 = 1"))
        Assert.False(lock.Locked)
        Assert.True(parent.GetRelatedItems("Function").Count = 0)
    End Sub

    <Fact>
    Public Sub ComprisedByParentRefusesDuplicateSelfCycleAndMissingParent()
        Dim a = NewItem("Function", "1"), b = NewItem("Function", "1.1"), c = NewItem("Function", "1.1.1"), d = NewItem("Function", "2")
        ' ComprisedByParent returns True only when it adds a link. A duplicate, the item itself, a
        ' cycle through b or c, or a missing ID (999) all return False.
        Assert.True(b.ComprisedByParent(Id(a)))
        Assert.False(b.ComprisedByParent(Id(a)))
        Assert.False(a.ComprisedByParent(Id(a)))
        Assert.False(a.ComprisedByParent(Id(b)))
        Assert.True(c.ComprisedByParent(Id(b)))
        Assert.False(a.ComprisedByParent(Id(c)))
        Assert.False(a.ComprisedByParent(999))
        ' SetComprisedBy throws on a cycle instead of returning False.
        Assert.Throws(Of InvalidOperationException)(Sub() a.SetComprisedBy(Id(c)))

        Dim v = Version("Function")
        ' A second parent bumps the category version, marks the item as copied and gives it two
        ' parents.
        Assert.True(c.ComprisedByParent(Id(d)))
        Assert.NotEqual(v, Version("Function"))
        Assert.True(c.isCopied)
        Assert.Equal(2, c.GetParents().Count)

        ' Once both parents are removed the item is a top node again and no longer copied.
        c.DeleteComprisedByParent(Id(b))
        c.DeleteComprisedByParent(Id(d))
        Assert.True(c.IsTopNode)
        Assert.False(c.isCopied)
        ' Linking an item to itself fails. Linking a to c makes a the parent of c, and a's Name is
        ' "".
        Assert.False(a.CreateLink("Function", Id(a)))
        Assert.True(a.CreateLink("Function", Id(c)))
        Assert.Equal({"1", "", CStr(Id(a))}, c.GetParents().Single())
    End Sub

    <Fact>
    Public Sub SchemaRelationshipsShowOnBothEndsAndLinksChangeThem()
        Dim s As New Schema(cn)
        s.AddNewEntity("Component")
        s.AddRelationship("Function", "Component", "Performed By", "Performs")
        Dim f = NewItem("Function", "1", "Fly"), comp = NewItem("Component", "1", "Wing")

        Dim fl As New ListEntity("Function", cn, False)
        Dim fe = fl.Single()
        ' relationships maps each relation name to the target category, and rels is keyed by the
        ' target category.
        Assert.Equal("Component", fe.relationships("Performed By"))
        Assert.Equal(fe.relationships.Count, fe.GetRelationships().Count)
        Assert.True(fe.relationships.Values.All(Function(t) fe.rels(t).Count = 0))
        Assert.Equal("Component", fe.GetChildTable("Performed By"))
        ' An unknown relation name gives Nothing rather than an exception.
        Assert.Null(fe.GetChildObject("Connected To"))

        Dim v = Version("Component")
        ' A repeated link, a missing ID or an unknown category returns False. A successful link
        ' bumps the version of Component, the target category.
        Assert.True(fe.CreateLink("Component", Id(comp)))
        Assert.False(fe.CreateLink("Component", Id(comp)))
        Assert.False(fe.CreateLink("Component", 999))
        Assert.False(fe.CreateLink("Nowhere", Id(comp)))
        Assert.NotEqual(v, Version("Component"))

        Dim ce = New ListEntity("Component", cn, False).Single()
        Assert.Equal("Function", ce.relationships("Performs"))
        ' Reloaded from the other end, the link appears under "Performs" with the Function's row.
        Assert.Equal("Fly", ce.rels("Function").Single()("Name"))
        Assert.Equal(Id(comp), fe.rels("Component").Single()("ID"))

        ' After the link is deleted from the Component end, fe's rels and a fresh Component load
        ' both show it gone.
        ce.DeleteLink("Function", Id(f), "Function")
        fe.RemoveRelationship("Elsewhere", Id(comp))
        Assert.Empty(fe.rels("Component"))
        Assert.Empty(New ListEntity("Component", cn, False).Single().rels("Function"))
    End Sub

    <Fact>
    Public Sub InputAndOutputLinksAreSeenFromBothEnds()
        Dim s As New Schema(cn)
        s.AddRelationship("Function", "DataItem", "Input", "Input To")
        s.AddRelationship("Function", "DataItem", "Output", "Output From")
        Dim top = NewItem("Function", "1"), producer = NewItem("Function", "1.1", "Make"), consumer = NewItem("Function", "1.2", "Use")
        producer.SetComprisedBy(Id(top))
        consumer.SetComprisedBy(Id(top))
        Dim d = NewItem("DataItem", "1", "Data")
        Assert.True(producer.CreateLink("Output", Id(d)))
        Assert.True(consumer.CreateLink("Input", Id(d)))

        Dim dataItem As New Entity(New Dictionary(Of String, Object) From {{"ID", CStr(Id(d))}, {"entityType", "DataItem"}}, cn)
        ' Seen from the DataItem, the Output link gives the producer as {ID, Number, Name,
        ' "False", "False"}.
        Assert.Equal({CStr(Id(producer)), "1.1", "Make", "False", "False"}, dataItem.GetRelatedItems("Output").Single())
        Assert.Equal("Use", dataItem.GetRelatedItems("Input").Single()(2))
        Assert.Equal("Data", producer.GetRelatedItems("Output").Single()(2))
        Assert.Equal("DataItem", top.GetChildTable("Input"))

        Dim inputs As New List(Of String())
        ' top has no direct Input; d is found through its child consumer.
        top.GetSubordinateInputs(inputs)
        Assert.Equal(CStr(Id(d)), inputs.Single()(0))
        Dim readWrite As Boolean
        ' The producer child outputs d and the consumer child reads it; in this setup readWrite
        ' comes back True.
        Assert.True(top.IsOutputFromChild(CStr(Id(d)), readWrite))
        Assert.True(readWrite)
        readWrite = False
        ' consumer has no children, so nothing of its own outputs d.
        Assert.False(consumer.IsOutputFromChild(CStr(Id(d)), readWrite))
    End Sub

    <Fact>
    Public Sub DiagramReadsBackByteForByte()
        Dim f = NewItem("Function", "1")
        Assert.False(f.hasDiagram("FFBD"))
        Dim data As New IO.MemoryStream(60000)
        ' 5000 bytes are written into a stream created with a capacity of 60000, so the read-back
        ' must match exactly what was written, not the capacity.
        Dim bytes = Enumerable.Range(0, 5000).Select(Function(i) CByte(i Mod 251)).ToArray()
        data.Write(bytes, 0, bytes.Length)
        f.SaveDiagram(data, "FFBD")
        Assert.True(f.hasDiagram("FFBD"))
        ' Diagrams are stored per type, so an "Interfaces" diagram does not exist.
        Assert.False(f.hasDiagram("Interfaces"))

        Dim target As New IO.MemoryStream()
        Dim writer As New IO.BinaryWriter(target)
        ' The stored bytes are written into target through the BinaryWriter.
        f.GetDiagram(writer, "FFBD")
        target.Seek(0, IO.SeekOrigin.Begin)
        Assert.Equal(bytes, target.ToArray())

        f.RemoveDiagram("FFBD")
        Assert.False(f.hasDiagram("FFBD"))
    End Sub

End Class
