Public Class Entity
    Private _properties As Dictionary(Of String, Object)
    Private ReadOnly cnString As String

    Public Sub New(ByVal properties As Dictionary(Of String, Object), ByVal cnString As String)
        _properties = New Dictionary(Of String, Object)(properties)
        Me.cnString = cnString
    End Sub

    Public ReadOnly Property properties As Dictionary(Of String, Object)
        Get
            Return _properties
        End Get
    End Property

    Public ReadOnly Property tableName As String
        Get
            Return CStr(_properties("entityType"))
        End Get
    End Property

    Public ReadOnly Property relationships As Dictionary(Of String, String)
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property rels As Dictionary(Of String, List(Of Dictionary(Of String, Object)))
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Shared ReadOnly Property sortByNumber As IComparer(Of Entity)
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property isCopied As Boolean
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsTopNode As Boolean
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Function CreateRecord() As Integer
        Throw New NotImplementedException()
    End Function
    Public Sub UpdateRecord(ByVal newProperties As Dictionary(Of String, Object))
        Throw New NotImplementedException()
    End Sub
    Public Sub RefreshProperties()
        Throw New NotImplementedException()
    End Sub
    Public Sub RefreshLinks()
        Throw New NotImplementedException()
    End Sub
    Public Sub Delete()
        Throw New NotImplementedException()
    End Sub
    Public Sub SetComprisedBy(ByVal parentID As Integer)
        Throw New NotImplementedException()
    End Sub
    Public Function ComprisedByParent(ByVal parentID As Integer) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Sub DeleteComprisedByParent(ByVal parentID As Integer)
        Throw New NotImplementedException()
    End Sub
    Public Function GetParents() As List(Of String())
        Throw New NotImplementedException()
    End Function
    Public Function GetRelatedItems(ByVal relationshipOrCategory As String) As List(Of String())
        Throw New NotImplementedException()
    End Function
    Public Function GetChildren(ByVal relationshipName As String, ByVal recursive As Boolean) As List(Of Entity)
        Throw New NotImplementedException()
    End Function
    Public Function GetChildTable(ByVal tag As String) As String
        Throw New NotImplementedException()
    End Function
    Public Function GetChildObject(ByVal relationshipName As String) As String
        Throw New NotImplementedException()
    End Function
    Public Function GetRelationships() As List(Of String())
        Throw New NotImplementedException()
    End Function
    Public Sub GetSubordinateInputs(ByRef inputs As List(Of String()))
        Throw New NotImplementedException()
    End Sub
    Public Function IsOutputFromChild(ByVal dataItemID As Object, ByRef readWriteLink As Boolean) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Function CreateLink(ByVal tag As String, ByVal otherID As Integer) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Sub DeleteLink(ByVal tag As String, ByVal otherID As Integer, ByVal otherCategory As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub UpdateRelationship(ByVal key As String, ByVal otherProperties As Dictionary(Of String, Object))
        Throw New NotImplementedException()
    End Sub
    Public Sub RemoveRelationship(ByVal key As String, ByVal otherID As Object)
        Throw New NotImplementedException()
    End Sub
    Public Function hasDiagram(ByVal diagramType As String) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Sub GetDiagram(ByVal writer As IO.BinaryWriter, ByVal diagramType As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub SaveDiagram(ByVal data As IO.MemoryStream, ByVal diagramType As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub RemoveDiagram(ByVal diagramType As String)
        Throw New NotImplementedException()
    End Sub
End Class
