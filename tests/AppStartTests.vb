Imports System.IO
Imports System.Windows.Forms
Imports OCDb.App

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>  ' the forms tests share Application.OpenForms and the Main module

''' <summary>The program's start behind the licence: the project dialog, then MainForm and its tree.</summary>
Public Class AppStartTests

    ''' <summary>Opens the project dialog modeless, lets the test fill it, presses OK and hides it.</summary>
    Private Shared Function Choose(ByVal fill As Action(Of ProjectSelect)) As ProjectSelect
        ' The dialog is shown modeless so the test can fill its controls after Load has applied
        ' the saved settings.
        Dim ps As New ProjectSelect
        ps.Show()
        fill(ps)
        ' PerformClick runs btnOK_Click; on a modeless form, setting DialogResult does not close
        ' it, so it is only hidden, and the caller must dispose it.
        ps.btnOK.PerformClick()
        ps.Hide()
        Return ps
    End Function

    Private Shared Function ChooseSqlServer(ByVal cn As String, Optional ByVal login As String = "") As ProjectSelect
        ' Turns a string such as "Data Source=srv;Initial Catalog=proj" into a key/value
        ' dictionary; every part must hold an '=' (or p(1) fails), and the keys must be distinct.
        Dim parts = cn.Split(";"c).Select(Function(p) p.Split("="c)).ToDictionary(Function(p) p(0), Function(p) p(1))
        Return Choose(Sub(p)
                          p.rbnSQLServer.Checked = True
                          p.txtServer.Text = parts("Data Source")
                          p.txtDatabase.Text = parts("Initial Catalog")
                          ' The Windows login is chosen when no login is given, and the SQL login
                          ' otherwise.
                          p.rbnWindowsLogin.Checked = login = ""
                          p.rbnSqlLogin.Checked = login <> ""
                          p.txtLogin.Text = login
                          p.txtPassword.Text = "secret"
                      End Sub)
    End Function

    Private Shared Function ChooseAccess(ByVal file As String) As ProjectSelect
        Return Choose(Sub(p)
                          p.rbnAccess.Checked = True
                          p.txtAccessPath.Text = file
                      End Sub)
    End Function

    <Fact>
    Public Sub MainFormLoadsTheTreeOfTheChosenProject()
        Main.frmProjectSelect = ChooseSqlServer(TestDb.NewProject())
        ' The chosen project's connection string seeds the schema, items and preferences that the
        ' form is expected to show.
        Dim cn = Main.frmProjectSelect.projectName.cnString
        Dim schema As New Schema(cn)
        schema.AddNewEntity("Capability")
        schema.AddNewEntity("BusinessProcess")
        Dim ids As New Dictionary(Of String, Integer)
        ' "2" is created before "1", and "1.1" and "1.2" are then tied to the id recorded for "1",
        ' so "1" must come before its children in this list.
        For Each n In {"2", "1", "1.1", "1.2"}
            Dim item As New Entity(New Dictionary(Of String, Object) From {{"entityType", "Capability"}, {"Number", n}, {"Name", "Item " & n}}, cn)
            ids(n) = item.CreateRecord()
            If n.StartsWith("1.") Then item.SetComprisedBy(ids("1"))
        Next
        Dim prefs As New Preferences(cn, Environment.UserName)
        prefs.diagramPath = Path.GetTempPath()
        prefs.architectureHeading = "Test Architecture"

        Main.frm = New MainForm("permanent")
        Try
            Main.frm.Show()
            ' The heading node should hold one node per entity type. Capability's top-level items
            ' are sorted before they are compared, so creation order does not matter, while 1's
            ' children are compared in tree order.
            Dim root = Main.frm.treeCapability.Nodes(0)
            Assert.Equal("Test Architecture", root.Text)
            Assert.Equal({"Capability", "Business Process"}, root.Nodes.Cast(Of TreeNode).Select(Function(t) t.Text))
            Dim items = root.Nodes(0).Nodes
            Assert.Equal({"1: Item 1", "2: Item 2"}, items.Cast(Of TreeNode).Select(Function(t) t.Text).OrderBy(Function(t) t))
            Dim one = items.Cast(Of TreeNode).Single(Function(t) t.Text = "1: Item 1")
            Assert.Equal({"1.1: Item 1.1", "1.2: Item 1.2"}, one.Nodes.Cast(Of TreeNode).Select(Function(t) t.Text))
            Assert.Equal(0, root.Nodes(1).Nodes.Count)
        Finally
            Main.frm.Dispose()
            Main.frmProjectSelect.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ProjectSelectGivesTheProjectOfEachKind()
        Dim sql = ChooseSqlServer(TestDb.NewProject(), "planner")
        Assert.Equal(DialogResult.OK, sql.DialogResult)
        Assert.Equal("SQLServer", sql.projectName.dbType)
        ' "proj" is the catalog these asserts expect in the connection string that TestDb returns.
        Assert.Equal("proj", sql.projectName.DBName)
        Assert.Equal("planner", sql.projectName.login)
        Assert.Contains("User ID=planner", sql.projectName.cnString)
        Assert.True(sql.projectName.writePerm)
        Assert.Empty(New Schema(sql.projectName.cnString).categories)

        ' The Access file path is whatever follows "Data Source=" in the connection string that
        ' TestDb returns.
        Dim file = TestDb.NewAccessProject().Split({"Data Source="}, StringSplitOptions.None)(1)
        Dim access = ChooseAccess(file)
        Assert.Equal(DialogResult.OK, access.DialogResult)
        Assert.Equal("Access", access.projectName.dbType)
        Assert.Equal(file, access.projectName.DBName)
        Assert.True(access.projectName.writePerm)
        Assert.Empty(New Schema(access.projectName.cnString).categories)

        Dim readOnlyFile As New FileInfo(file)
        ' ProjectSelect takes Access write permission from this attribute alone, so writePerm must
        ' turn False.
        readOnlyFile.IsReadOnly = True
        Using readOnlyChoice = ChooseAccess(file)
            Assert.False(readOnlyChoice.projectName.writePerm)
        End Using

        ' A missing file stops btnOK_Click before anything is assigned, so DialogResult is not OK
        ' and projectName stays Nothing.
        Dim missing = ChooseAccess(file & ".missing")
        Assert.NotEqual(DialogResult.OK, missing.DialogResult)
        Assert.Null(missing.projectName)
        For Each ps In {sql, access, missing}
            ps.Dispose()
        Next
    End Sub

End Class
