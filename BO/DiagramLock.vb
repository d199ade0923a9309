''' <summary>The edit lock of one diagram (type "FFBD" or "Interface", category, item ID), kept in
''' DiagramLocks so that every user sees it; myDatabase.UnlockDiagram removes the same row.</summary>
Public Class DiagramLock
    Private ReadOnly diagramType As String
    Private ReadOnly category As String
    Private ReadOnly entityID As Integer
    Private ReadOnly cnString As String

    Public Sub New(ByVal diagramType As String, ByVal category As String, ByVal entityID As Integer, ByVal cnString As String)
        Me.diagramType = diagramType
        Me.category = category
        Me.entityID = entityID
        Me.cnString = cnString
    End Sub

    ''' <summary>Get: someone holds the lock. Set True: take it (throws if it is held). Set False: release it.</summary>
    Public Property Locked As Boolean
        Get
            Return Holder() IsNot Nothing
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Dim current = Holder()
                If current IsNot Nothing Then Throw New InvalidOperationException("The diagram is locked for editing by " & If(current = "", "another user", current) & ".")
                Execute(cnString, "INSERT INTO [DiagramLocks] ([DiagramType], [Category], [EntityID], [UserName], [LockedAt]) VALUES (@t, @c, @i, @u, @d)",
                        "@t", diagramType, "@c", category, "@i", entityID, "@u", Environment.UserName, "@d", Catalog.NowToSecond())
            Else
                Execute(cnString, "DELETE FROM [DiagramLocks] WHERE [DiagramType] = @t AND [Category] = @c AND [EntityID] = @i",
                        "@t", diagramType, "@c", category, "@i", entityID)
            End If
        End Set
    End Property

    ' The holder's name ("" if not recorded), or Nothing when the diagram is free.
    Private Function Holder() As String
        Dim dt = Table(cnString, "SELECT [UserName] FROM [DiagramLocks] WHERE [DiagramType] = @t AND [Category] = @c AND [EntityID] = @i",
                       "@t", diagramType, "@c", category, "@i", entityID)
        If dt.Rows.Count = 0 Then Return Nothing
        Return If(IsDBNull(dt.Rows(0)(0)), "", CStr(dt.Rows(0)(0)))
    End Function
End Class
