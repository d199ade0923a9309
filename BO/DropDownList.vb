Public Class DropDownList
    Inherits List(Of DropDown)

    Public Sub New(ByVal cnString As String)
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property listOfNames As List(Of String)
        Get
            Throw New NotImplementedException()
        End Get
    End Property
End Class

Public Class DropDown
    Public ReadOnly Property name As String
    Public ReadOnly Property items As List(Of String)
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public Sub AddItem(ByVal item As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub RemoveItem(ByVal item As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub MoveItemUp(ByVal index As Integer)
        Throw New NotImplementedException()
    End Sub
    Public Sub MoveItemDown(ByVal index As Integer)
        Throw New NotImplementedException()
    End Sub
End Class
