''' <summary>
''' Holds a link between two PicEntity endpoints, with an ID, a name and an interface flag; one
''' constructor sets both endpoints, another sets only the one chosen by number.
''' </summary>
<Serializable> Public Class Connection
    Public ID As Int32
    Public name As String
    Public endpoint1, endpoint2 As PicEntity
    Public isInterface As Boolean = False

    ''' <summary>
    ''' Leaves every field at its default: ID 0, no name, no endpoints and isInterface False.
    ''' </summary>
    Sub New()

    End Sub

    Sub New(_id As Int32, ByRef _endpoint1 As PicEntity, _endpoint2 As PicEntity)
        ID = _id
        endpoint1 = _endpoint1
        endpoint2 = _endpoint2
    End Sub

    ''' <summary>
    ''' An endpointNumber other than 1 or 2 leaves both endpoints unset.
    ''' </summary>
    Sub New(_id As Int32, _name As String, ByRef _endpoint As PicEntity, endpointNumber As Integer, _isInterface As Boolean)
        ID = _id
        name = _name

        isInterface = _isInterface

        Try
            If endpointNumber = 1 Then
                endpoint1 = _endpoint
            ElseIf endpointNumber = 2 Then
                ' A connection built this way has only one endpoint set; the other stays Nothing.
                endpoint2 = _endpoint
            End If
        Catch ex As Exception
            Throw New Exception("Connection endpoint numbers can only be 1 or 2.")
        End Try

    End Sub

End Class
