Public Class Smoke
    <Fact>
    Public Sub SchemaCanBeCreatedWithoutTouchingTheDatabase()
        Assert.NotNull(New Schema("Data Source=nowhere;Initial Catalog=none"))
    End Sub
End Class
