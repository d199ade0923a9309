''' <summary>
''' Lets the user choose a project database, either an Access file or a SQL Server database reached
''' with a Windows or SQL login, and publishes it in projectName only after the database has been
''' opened. Load fills the fields from the saved settings, and EnableControls keeps the groups and
''' login boxes in step with the radio buttons. OK builds a ProjectInfo, checks the file or queries
''' the server, and only then saves the settings and sets DialogResult; any failure keeps the dialog
''' as it was, with the reason in lblStatus.
''' </summary>
Public Class ProjectSelect
    ' Read by the rest of the program for the whole session; set before the dialog returns OK.
    Public projectName As ProjectInfo

    Private Sub ProjectSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtServer.Text = My.Settings.SQLServer
        txtLogin.Text = My.Settings.login
        txtAccessPath.Text = My.Settings.accessPath
        ' Access is preselected only when no server is saved but an Access path is.
        If My.Settings.SQLServer = "" AndAlso My.Settings.accessPath <> "" Then rbnAccess.Checked = True
        If My.Settings.login <> "" Then rbnSqlLogin.Checked = True
        ' Called by hand because setting Checked to the value it already has raises no
        ' CheckedChanged, so the enabled state would not follow the restored choice.
        EnableControls(Nothing, Nothing)
    End Sub

    Private Sub EnableControls(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnSQLServer.CheckedChanged, rbnAccess.CheckedChanged, rbnSqlLogin.CheckedChanged
        grpSQLServer.Enabled = rbnSQLServer.Checked
        grpAccess.Enabled = rbnAccess.Checked
        txtLogin.Enabled = rbnSqlLogin.Checked
        txtPassword.Enabled = rbnSqlLogin.Checked
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        dlgOpenAccess.FileName = txtAccessPath.Text
        If dlgOpenAccess.ShowDialog() = DialogResult.OK Then txtAccessPath.Text = dlgOpenAccess.FileName
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim info As New ProjectInfo With {.login = ""}
        If rbnAccess.Checked Then
            info.dbType = "Access"
            info.DBName = txtAccessPath.Text
            info.cnString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & txtAccessPath.Text
            If Not IO.File.Exists(info.DBName) Then
                lblStatus.Text = "The file " & info.DBName & " does not exist."
                Return
            End If
            ' For Access, write permission is just the file's read-only attribute; for SQL Server
            ' it is asked of the server below.
            info.writePerm = Not New IO.FileInfo(info.DBName).IsReadOnly
        Else
            info.dbType = "SQLServer"
            info.DBName = txtDatabase.Text
            info.cnString = "Data Source=" & txtServer.Text & ";Initial Catalog=" & txtDatabase.Text
            If rbnSqlLogin.Checked Then
                info.login = txtLogin.Text
                info.cnString &= ";User ID=" & txtLogin.Text & ";Password=" & txtPassword.Text
            Else
                info.cnString &= ";Integrated Security=True"
            End If
        End If
        '--the project is taken only when its database opens
        Try
            If info.dbType = "Access" Then
                OCDb.BO.Db.Open(info.cnString).Dispose()
            Else
                ' The query yields 1 when the login may update the current database, so any other
                ' value leaves writePerm False.
                info.writePerm = CInt(OCDb.BO.Db.Scalar(info.cnString, "SELECT HAS_PERMS_BY_NAME(NULL, 'DATABASE', 'UPDATE')")) = 1
            End If
        Catch ex As Exception
            lblStatus.Text = "The database could not be opened: " & ex.Message
            Return
        End Try

        If info.dbType = "Access" Then
            My.Settings.accessPath = txtAccessPath.Text
        Else
            My.Settings.SQLServer = txtServer.Text
            ' login is "" for a Windows login, so Load will not preselect the SQL login next time;
            ' the password is never saved.
            My.Settings.login = info.login
        End If
        My.Settings.Save()
        lblStatus.Text = ""
        ' Set last, so projectName stays Nothing after every failed attempt.
        projectName = info
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
