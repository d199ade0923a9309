''' <summary>
''' Exercises Schema directly against a fresh project database for each test, with no form involved.
''' The tests check new categories (standard columns, self Comprises relations, rejected names),
''' adding and removing properties and the class version each change raises, and deleting a category
''' with every table row, relationship, link and diagram lock tied to it. They also check category
''' rank moves at the list ends, and relationship pairs as seen through dataSource, relations and
''' GetChildMap. Most tests read results back through a second Schema or myDatabase on the same
''' connection, so they prove what was saved and not just what one object holds in memory.
''' </summary>
Public Class SchemaTests

    <Fact>
    Public Sub NewEntityGetsStandardColumnsAndPropertiesComeAndGo()
        Dim cn = TestDb.NewProject()
        Dim s As New Schema(cn)
        s.AddNewEntity("Function")
        s.Refresh()
        Assert.Equal({"Function"}, s.categories)
        ' A new category starts at class version 0; 4 property adds plus 1 remove later bring it
        ' to 5, so the refused calls leave the version unchanged.
        Assert.Equal(0, New myDatabase(cn).GetClassVersion("Function"))
        Assert.Equal({"ID", "Number", "Name", "Description", "Number1", "Number2", "Number3", "Number4", "Number5", "Number6"}, s.GetProperties("Function"))
        Assert.Equal("Comprises", s.relations("Function")("Comprises"))
        Assert.Equal("Comprised By", s.relations("Function")("Comprised By"))
        ' Refused names: leading digits, a space, a colon, the "Baseline_" prefix, "Links", an
        ' existing category and the empty string.
        For Each bad In {"12", "Has Space", "A:B", "Baseline_X", "Links", "Function", ""}
            Assert.ThrowsAny(Of Exception)(Sub() s.AddNewEntity(bad))
        Next

        For Each p In {"Owner", "_Notes", "cmbStatus", "chkDone"}
            s.AddProperty("Function", p)
        Next
        Assert.Equal({"Owner", "_Notes", "cmbStatus", "chkDone"}, s.GetProperties("Function").Skip(10))
        ' "owner" is refused even though only its case differs from the existing "Owner"; a bare
        ' "cmb" prefix is refused too.
        Assert.ThrowsAny(Of Exception)(Sub() s.AddProperty("Function", "owner"))
        Assert.ThrowsAny(Of Exception)(Sub() s.AddProperty("Function", "cmb"))
        s.RemoveProperty("Function", "Owner")
        Assert.DoesNotContain("Owner", s.GetProperties("Function"))
        For Each fixedColumn In {"ID", "Number", "Name", "Description", "Number3", "Diagram_FFBD", "Diagram_Interfaces"}
            Assert.ThrowsAny(Of Exception)(Sub() s.RemoveProperty("Function", fixedColumn))
        Next
        Assert.Equal(5, New myDatabase(cn).GetClassVersion("Function"))
    End Sub

    <Fact>
    Public Sub DeleteEntityRemovesTableSchemaRowsLinksAndLocks()
        Dim cn = TestDb.NewProject()
        Dim s As New Schema(cn)
        s.AddNewEntity("Function")
        s.AddNewEntity("DataItem")
        s.AddRelationship("Function", "DataItem", "Input", "Input To")
        Dim f = TestRows.AddItem(cn, "Function", "1", "Pump", "")
        Dim d = TestRows.AddItem(cn, "DataItem", "1", "Water", "")
        TestRows.Link(cn, "Function", f, "Input", "DataItem", d)
        Dim lock As New DiagramLock("FFBD", "DataItem", d, cn)
        lock.Locked = True
        s.DeleteEntity("DataItem")
        s.Refresh()
        Assert.Equal({"Function"}, s.categories)
        Assert.ThrowsAny(Of Exception)(Function() s.GetProperties("DataItem"))
        ' Schema rows with DataItem on either side are gone, as are its links and the diagram lock
        ' set just before.
        Assert.Empty(s.dataSource.Select("Category = 'DataItem' OR [Child] = 'DataItem'"))
        Assert.Equal(0, TestRows.Count(cn, "Links"))
        Assert.Equal(0, TestRows.Count(cn, "DiagramLocks"))
        Assert.ThrowsAny(Of Exception)(Sub() s.DeleteEntity(Nothing))
    End Sub

    <Fact>
    Public Sub RankMovesReorderCategoriesAtOnce()
        Dim cn = TestDb.NewProject()
        Dim s As New Schema(cn)
        For Each c In {"A", "B", "C"}
            s.AddNewEntity(c)
        Next
        ' ReduceRank moves a category one place toward the front: A,B,C becomes A,C,B, then
        ' IncreaseRank A gives C,A,B. The last two calls hit the list ends and change nothing.
        s.ReduceRank("C")
        Assert.Equal({"A", "C", "B"}, s.categories)
        s.IncreaseRank("A")
        s.ReduceRank("C")
        s.IncreaseRank("B")
        Assert.Equal({"C", "A", "B"}, s.categories)
        Assert.Equal({"C", "A", "B"}, New Schema(cn).categories)
        ' Each read of categories returns a new list, so changing it cannot alter the schema.
        Assert.NotSame(s.categories, s.categories)
    End Sub

    <Fact>
    Public Sub RelationshipsShowInDataSourceAndRelationsWithTheirTags()
        Dim cn = TestDb.NewProject()
        Dim s As New Schema(cn)
        For Each cat In {"Function", "DataItem", "Component"}
            s.AddNewEntity(cat)
        Next
        s.AddRelationship("Function", "DataItem", "Input", "Input To")
        s.AddRelationship("Function", "Component", "Performed By", "Performs")
        s.AddRelationship("Function", "Component", "Checked By", "Checks")
        Dim rel = s.relations
        Assert.Equal("Input", rel("Function")("Input"))
        ' The reverse of the Input pair carries "Input" as its tag, while each side of the
        ' Performed By pair carries its own name.
        Assert.Equal("Input", rel("DataItem")("Input To"))
        Assert.Equal("Performed By", rel("Function")("Performed By"))
        Assert.Equal("Performs", rel("Component")("Performs"))
        Assert.Equal("DataItem", s.GetChildMap("Function", "Input"))
        Assert.Equal("Component", s.GetChildMap("Function", "Checked By"))
        Assert.Null(s.GetChildMap("Function", Nothing))
        Assert.Null(s.GetChildMap("DataItem", "Output"))
        Assert.Single(s.dataSource.Select("Category = 'DataItem' AND Relationship = 'Input To' AND [Child] = 'Function'"))
        ' A second pair that reuses the forward name "Input" between the same two categories is
        ' refused.
        Assert.ThrowsAny(Of Exception)(Sub() s.AddRelationship("Function", "DataItem", "Input", "Fed To"))

        Dim f = TestRows.AddItem(cn, "Function", "1", "Pump", "")
        Dim c = TestRows.AddItem(cn, "Component", "1", "Motor", "")
        Dim d = TestRows.AddItem(cn, "DataItem", "1", "Water", "")
        TestRows.Link(cn, "Function", f, "Performed By", "Component", c)
        TestRows.Link(cn, "Component", c, "Checks", "Function", f)
        TestRows.Link(cn, "Function", f, "Input", "DataItem", d)
        Dim before = New myDatabase(cn).GetClassVersion("Component")
        ' Deleting by category pair removes every relationship between Function and Component in
        ' both directions and raises Component's class version; Function keeps its Comprises pair
        ' and Input.
        s.DeleteRelationship("Function", "Component")
        Assert.Empty(s.dataSource.Select("(Category = 'Component' AND [Child] = 'Function') OR (Category = 'Function' AND [Child] = 'Component')"))
        Assert.Equal({"Comprises", "Comprised By", "Input"}, s.relations("Function").Keys)
        Assert.Equal(3, TestRows.Count(cn, "Links"))
        Assert.True(New myDatabase(cn).GetClassVersion("Component") > before)
    End Sub

End Class
