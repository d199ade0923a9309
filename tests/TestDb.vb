Imports System.IO

''' <summary>Test helper (not a test): fresh project databases made from BO/Database.sql by the database stand-in.</summary>
Public Module TestDb

    ''' <summary>A new SQL Server-style project: returns "Data Source=folder;Initial Catalog=proj;Integrated Security=True".</summary>
    Public Function NewProject() As String
        Dim folder = NewFolder()
        StandIn.CreateDatabase.Create(Path.Combine(folder, "proj.sqlite"), SchemaFile())
        Return "Data Source=" & folder & ";Initial Catalog=proj;Integrated Security=True"
    End Function

    ''' <summary>A new Access-style project: returns "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=folder/proj.mdb".</summary>
    Public Function NewAccessProject() As String
        Dim file = Path.Combine(NewFolder(), "proj.mdb")
        StandIn.CreateDatabase.Create(file, SchemaFile())
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & file
    End Function

    Private Function NewFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "ocdb-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Private Function SchemaFile() As String
        Dim dir = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(dir.FullName, "BO", "Database.sql"))
            dir = dir.Parent
        Loop
        Return Path.Combine(dir.FullName, "BO", "Database.sql")
    End Function

End Module
