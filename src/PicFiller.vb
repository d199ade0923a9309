''' <summary>
''' A PicLine that never reports a mouse hit, built from a branch and start point only.
''' </summary>
<Serializable> Public Class PicFiller
    Inherits PicLine

    Sub New(ByVal _branchID As Guid, ByVal _x1 As Integer, ByVal _y1 As Integer)
        MyBase.New(_branchID, _x1, _y1)
    End Sub

    Public Overrides Function IsAt(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return False
    End Function
End Class
