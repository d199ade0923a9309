''' <summary>A user's preferences (a row per user name, "" for Access). Values are kept in memory
''' and every setter writes through at once (BO-SPEC §6, §14.3).</summary>
Public Class Preferences
    Private ReadOnly cnString As String
    Private ReadOnly user As String
    Private _architectureHeading As String
    Private _diagramPath As String
    Private _autoNumber As Boolean
    Private _polling As Boolean
    Private _pollingInterval As Integer

    Public Sub New(ByVal cnString As String, ByVal userName As String)
        Me.cnString = cnString
        ' A null user name becomes "", so a missing name and an empty one share the same row.
        user = If(userName, "")
        Dim dt = Table(cnString, "SELECT [DiagramPath], [ArchitectureHeading], [AutoNumber], [Polling], [PollingInterval] FROM [Preferences] WHERE [UserName] = @u", "@u", user)
        ' With no row yet, the defaults are inserted and copied into the fields; _autoNumber and
        ' _polling keep their False default, which matches the inserted values.
        If dt.Rows.Count = 0 Then
            Execute(cnString, "INSERT INTO [Preferences] ([UserName], [DiagramPath], [ArchitectureHeading], [AutoNumber], [Polling], [PollingInterval]) VALUES (@u, @d, @a, @n, @p, @i)",
                    "@u", user, "@d", "", "@a", "Architecture", "@n", False, "@p", False, "@i", 30)
            _diagramPath = ""
            _architectureHeading = "Architecture"
            _pollingInterval = 30
        Else
            Dim r = dt.Rows(0)
            ' A null column reads as "", False or 30 here, but the stored value is left as it is.
            _diagramPath = If(IsDBNull(r("DiagramPath")), "", CStr(r("DiagramPath")))
            _architectureHeading = If(IsDBNull(r("ArchitectureHeading")), "", CStr(r("ArchitectureHeading")))
            _autoNumber = Not IsDBNull(r("AutoNumber")) AndAlso CBool(r("AutoNumber"))
            _polling = Not IsDBNull(r("Polling")) AndAlso CBool(r("Polling"))
            ' The stored interval is clamped on read, so a stored 0 reads as 1 and a stored 3600
            ' reads as 1800.
            _pollingInterval = Clamp(If(IsDBNull(r("PollingInterval")), 30, CInt(r("PollingInterval"))))
        End If
    End Sub

    Public Property architectureHeading As String
        Get
            Return _architectureHeading
        End Get
        Set(ByVal value As String)
            ' A null value is kept as "", so the getter never returns Nothing.
            _architectureHeading = If(value, "")
            Save("ArchitectureHeading", _architectureHeading)
        End Set
    End Property

    Public Property diagramPath As String
        Get
            Return _diagramPath
        End Get
        Set(ByVal value As String)
            _diagramPath = If(value, "")
            Save("DiagramPath", _diagramPath)
        End Set
    End Property

    Public Property autoNumber As Boolean
        Get
            Return _autoNumber
        End Get
        Set(ByVal value As Boolean)
            _autoNumber = value
            Save("AutoNumber", value)
        End Set
    End Property

    Public Property polling As Boolean
        Get
            Return _polling
        End Get
        Set(ByVal value As Boolean)
            _polling = value
            Save("Polling", value)
        End Set
    End Property

    ''' <summary>Seconds between polls, 1..1800.</summary>
    Public Property pollingInterval As Integer
        Get
            Return _pollingInterval
        End Get
        Set(ByVal value As Integer)
            ' The value is clamped before it is saved, so the field and the column agree; setting
            ' 5000 stores 1800.
            _pollingInterval = Clamp(value)
            Save("PollingInterval", _pollingInterval)
        End Set
    End Property

    Private Shared Function Clamp(ByVal seconds As Integer) As Integer
        Return Math.Max(1, Math.Min(1800, seconds))
    End Function

    Private Sub Save(ByVal column As String, ByVal value As Object)
        ' The column name is built into the SQL text; it comes only from the setters' fixed names,
        ' and the value goes in as a parameter.
        Execute(cnString, "UPDATE [Preferences] SET [" & column & "] = @v WHERE [UserName] = @u", "@v", value, "@u", user)
    End Sub
End Class
