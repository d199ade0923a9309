Imports System.Xml.Serialization

''' <summary>
''' This class houses an entity item that is used to create linked lists
''' </summary>
''' <remarks>Contains PicElm items such as lines, entities, OR Constructs, etc.</remarks>
<Serializable()>
Public Class EntityItem
    Private mValue As PicElm
    ''' <summary>
    ''' The links are left out of XML serialization, so a node deserialized from XML has no
    ''' neighbours.
    ''' </summary>
    <XmlIgnore()>
    Public Property NextItem() As EntityItem
        Get
            Return mNext
        End Get
        Set(ByVal Value As EntityItem)
            mNext = Value
        End Set
    End Property
    <XmlIgnore()>
    Public Property PrevItem() As EntityItem
        Get
            Return mPrev
        End Get
        Set(ByVal Value As EntityItem)
            mPrev = Value
        End Set

    End Property
    ''' <summary>
    ''' Only the constructor sets the value, so a node holds the same element for its whole life.
    ''' </summary>
    Public ReadOnly Property Value() As PicElm
        Get
            Return mValue
        End Get
    End Property
    Private mNext As EntityItem = Nothing
    Private mPrev As EntityItem = Nothing
    Public Sub New()
    End Sub
    Public Sub New(ByVal ent As PicElm)
        mValue = ent
    End Sub
End Class
