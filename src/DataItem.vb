''' <summary>
''' Wraps a PicDataItem together with two PicEntity lists, inputsTo and outputFrom; Value reads the
''' public mValue field.
''' </summary>
<Serializable()>
Public Class DataItem
    Public mValue As PicDataItem
    Public inputsTo As New List(Of PicEntity)
    Public outputFrom As New List(Of PicEntity)
    Public ReadOnly Property Value() As PicDataItem
        Get
            Return mValue
        End Get
    End Property
    Public Sub New()
    End Sub
    Public Sub New(ByVal ent As PicDataItem)
        mValue = ent
    End Sub
End Class
