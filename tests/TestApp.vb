Imports System.IO
Imports OCDb.App

''' <summary>Test helper: a project database with categories and numbered items, chosen the way
''' the project dialog leaves it (Main.frmProjectSelect.projectName), and MainForm opened on it.</summary>
Public Module TestApp

    ''' <summary>A new SQL Server project (stand-in) set as the chosen project, with a diagram folder
    ''' saved for the current user so that MainForm asks for nothing. Returns the connection string.</summary>
    Public Function OpenProject(ByVal writePerm As Boolean, ByVal ParamArray categories() As String) As String
        Dim cn = TestDb.NewProject()
        Main.frmProjectSelect = New ProjectSelect
        Main.frmProjectSelect.projectName = New ProjectInfo With {.cnString = cn, .writePerm = writePerm, .dbType = "SQLServer", .login = "", .DBName = "proj"}
        Main.frmProjectSelect.rbnWindowsLogin.Checked = True
        Dim schema As New Schema(cn)
        For Each c In categories
            schema.AddNewEntity(c)
        Next
        Dim folder = Path.Combine(Path.GetDirectoryName(StandIn.StandInConnection.FileOf(cn)), "diagrams")
        Directory.CreateDirectory(folder)
        With New Preferences(cn, Environment.UserName)
            .diagramPath = folder
        End With
        Return cn
    End Function

    ''' <summary>Creates items "Number" (named "Item Number") in a category, each under the item whose
    ''' Number is its own less the last segment, if there is one. Returns Number -> ID.</summary>
    Public Function AddItems(ByVal cn As String, ByVal category As String, ByVal ParamArray numbers() As String) As Dictionary(Of String, Integer)
        Dim ids As New Dictionary(Of String, Integer)
        For Each n In numbers
            Dim item As New Entity(New Dictionary(Of String, Object) From {{"entityType", category}, {"Number", n}, {"Name", "Item " & n}, {"Description", ""}}, cn)
            ids(n) = item.CreateRecord()
            Dim parent = If(n.Contains("."), n.Substring(0, n.LastIndexOf("."c)), Nothing)
            If parent IsNot Nothing AndAlso ids.ContainsKey(parent) Then item.SetComprisedBy(ids(parent))
        Next
        Return ids
    End Function

    ''' <summary>MainForm as the program starts it behind the licence, shown.</summary>
    Public Function ShowMainForm() As MainForm
        Main.frm = New MainForm("permanent")
        Main.frm.Show()
        Return Main.frm
    End Function

End Module
