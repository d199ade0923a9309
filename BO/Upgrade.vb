''' <summary>Brings an older project database up to what the program needs (BO-SPEC §7). The
''' constructor does not touch the database.</summary>
Public Class Upgrade
    Private ReadOnly cnString As String

    Public Sub New(ByVal cnString As String)
        Me.cnString = cnString
    End Sub

    ''' <summary>True when the class versions or the polling preferences are missing.</summary>
    Public Function PollingUpgradeRequired() As Boolean
        Return Missing("Categories", "Version") OrElse Missing("Preferences", "Polling") OrElse Missing("Preferences", "PollingInterval")
    End Function

    ''' <summary>Adds what PollingUpgradeRequired finds missing: version 0 for every category,
    ''' polling off, interval 30 seconds.</summary>
    Public Sub PollingUpgradeExecute()
        If Missing("Categories", "Version") Then
            AddColumn("Categories", "Version", "INT", "INTEGER", 0)
        End If
        If Missing("Preferences", "Polling") Then
            AddColumn("Preferences", "Polling", "BIT", "YESNO", False)
        End If
        If Missing("Preferences", "PollingInterval") Then
            AddColumn("Preferences", "PollingInterval", "INT", "INTEGER", 30)
        End If
    End Sub

    ''' <summary>Creates the login table when it is missing.</summary>
    Public Sub LoginTableUpgradeExecute()
        If Catalog.TableExists(cnString, "Logins") Then Exit Sub
        If IsAccess(cnString) Then
            Execute(cnString, "CREATE TABLE [Logins] ([UserName] TEXT(128) NOT NULL PRIMARY KEY, [LastLogin] DATETIME NULL)")
        Else
            Execute(cnString, "CREATE TABLE [Logins] ([UserName] NVARCHAR(128) NOT NULL PRIMARY KEY, [LastLogin] DATETIME NULL)")
        End If
    End Sub

    Private Function Missing(ByVal table As String, ByVal column As String) As Boolean
        Return Not Catalog.ColumnNames(cnString, table).Contains(column, StringComparer.OrdinalIgnoreCase)
    End Function

    ' Added as a nullable column, then filled: neither engine fills existing rows of a new column alike.
    Private Sub AddColumn(ByVal table As String, ByVal column As String, ByVal sqlType As String, ByVal accessType As String, ByVal value As Object)
        If IsAccess(cnString) Then
            Execute(cnString, "ALTER TABLE [" & table & "] ADD COLUMN [" & column & "] " & accessType)
        Else
            Execute(cnString, "ALTER TABLE [" & table & "] ADD [" & column & "] " & sqlType & " NULL")
        End If
        Execute(cnString, "UPDATE [" & table & "] SET [" & column & "] = @v WHERE [" & column & "] IS NULL", "@v", value)
    End Sub
End Class
