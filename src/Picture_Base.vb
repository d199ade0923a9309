Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports OCDb.BO

''' <summary>
''' Holds one diagram as a linked list of EntityItem nodes carrying PicElm values. Subclasses supply
''' drawing, hit-testing, bounds and cutting, and this class builds deletion, measuring, lookups and
''' binary load and save on top of them. SavePictureBinary serializes the whole graph from here, so
''' every type reachable from these fields has to be serializable.
''' </summary>
<Serializable()> Public MustInherit Class Picture_Base

    ''' <summary>
    ''' Root branch. size, Delete, GetCoords and the list walkers all read elements.Head, so a
    ''' subclass constructor has to create it before any of them runs.
    ''' </summary>
    Public elements As Branch

    Public Property height As Integer
    Public Property width As Integer

    Public Property entityType As String = Nothing

    Private mSelectedElement As EntityItem = Nothing
    Public Property SelectedElement As EntityItem
        Get
            Return mSelectedElement
        End Get
        Set(ByVal value As EntityItem)
            mSelectedElement = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the root branch's own ID; the mFirstBranch field below plays no part in it.
    ''' </summary>
    Public ReadOnly Property firstBranch As Guid
        Get
            Return elements.ID
        End Get
    End Property

    Private mPictureType As String
    Public Property pictureType As String
        Get
            Return mPictureType
        End Get
        Set(ByVal value As String)
            mPictureType = value
        End Set
    End Property

    Private mFirstBranch As Guid = Guid.NewGuid
    Public showUID As Boolean = False

    Public ReadOnly Property size As Size
        Get
            Dim MyCoords(5) As Integer
            Dim s As Size
            ' MyCoords starts at all zeros. Whether that seed counts depends on the subclass:
            ' Picture_Hierarchy only widens it, while Picture_Interface reseeds from its first
            ' entity.
            GetExtremePoints(MyCoords, elements)
            ' Extremes are element origins, so one head square is added to reach the far edge:
            ' extremes 0, 0, 300, 100 with square 50 give a size of 350 by 150.
            s = New Size(CInt(MyCoords(2) + elements.Head.Value.square - MyCoords(0)), CInt(MyCoords(3) + elements.Head.Value.square - MyCoords(1)))
            Return s
        End Get
    End Property

    ''' <summary>
    ''' Unlinks nodes from the front until the head is the tail, zeroing X1 on each new head, so
    ''' only the last node remains.
    ''' </summary>
    Public Sub Clear()

        Do Until elements.Head Is elements.Tail
            elements.Head = elements.Head.NextItem
            elements.Head.PrevItem = Nothing
            elements.Head.Value.X1 = 0
        Loop

    End Sub

    Public Overridable Sub Add(ByVal _picElm As PicElm)
    End Sub

    Public Sub Delete(ByRef target As EntityItem)
        Try
            Me.Cut(target)
            ' Recalculate the Y coords after the delete
            Dim MyCoords(5) As Integer
            MyCoords(0) = elements.Head.Value.X1
            MyCoords(1) = elements.Head.Value.Y1
            MyCoords(2) = MyCoords(0)
            MyCoords(3) = MyCoords(1)

            GetExtremePoints(MyCoords, elements)

            ' Only a picture whose top lies below y = 0 is shifted: a top of 120 passes dy = -100,
            ' the distance that takes 120 to 20.
            If MyCoords(1) > 0 Then
                Shift(-MyCoords(1) + 20, elements)
            End If
        Catch ex As Exception
            Throw New Exception("Error deleting picture entity: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Vertical span between the highest and lowest element origins in br, seeded from its head.
    ''' Unlike GetCoords, no square is added, so a head at Y 20 and a lowest item at Y 220 give 200.
    ''' </summary>
    Friend Function GetBranchHeight(ByRef br As Branch) As Integer
        Dim MyCoords(5) As Integer
        MyCoords(0) = br.Head.Value.X1
        MyCoords(1) = br.Head.Value.Y1
        MyCoords(2) = br.Head.Value.X1
        MyCoords(3) = br.Head.Value.Y1
        GetExtremePoints(MyCoords, br)
        Return MyCoords(3) - MyCoords(1)
    End Function


    Public Overridable Sub Shift(ByVal dy As Integer, ByRef br As Branch)
    End Sub

    Public MustOverride Sub Cut(ByRef target As EntityItem)
    Public MustOverride Function FindBranch(ByVal index As PicElm, ByVal br As Branch) As Branch

    Public MustOverride Sub Draw(ByVal g As Graphics, ByVal viewMatrix As Drawing2D.Matrix)

    Public MustOverride Sub SelectObjectAt(ByVal x As Integer, ByVal y As Integer)

    ''' <summary>
    ''' Implementations write left, top, right and bottom of element origins into coords(0) to
    ''' coords(3). Picture_Interface also writes coords(4) and coords(5), so callers pass six slots.
    ''' </summary>
    Public MustOverride Sub GetExtremePoints(ByRef coords() As Integer, ByRef br As Branch)

    Public Sub GetCoords(ByRef coords() As Integer)
        coords(0) = elements.Head.Value.X1
        coords(1) = elements.Head.Value.Y1
        coords(2) = elements.Head.Value.X1
        coords(3) = elements.Head.Value.Y1
        GetExtremePoints(coords, elements)
        ' Right and bottom are pushed out by the head's square so the box covers the last cell,
        ' not just its origin.
        coords(2) += elements.Head.Value.square
        coords(3) += elements.Head.Value.square
    End Sub

    Public Function GetEntity(ByVal nodeTag As Integer) As PicEntity
        Try
            Return GetEntityRecursive(nodeTag, elements)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Walks br's own list front to back and returns the first item whose type is "Entity" and
    ''' whose nodeTag matches, or Nothing. OR_H groups and other items are passed over without
    ''' looking inside them.
    ''' </summary>
    Public Overridable Function GetEntityRecursive(ByVal nodetag As Integer, ByRef br As Branch) As PicEntity
        Dim curElm As EntityItem = br.Head
        Dim mEntity As PicEntity = Nothing
        Try
            Do While curElm IsNot Nothing
                If curElm.Value.picElmType = "Entity" Then
                    If CType(curElm.Value, PicEntity).nodeTag = nodetag Then
                        mEntity = CType(curElm.Value, PicEntity)
                        Exit Do
                    End If
                End If
                If mEntity IsNot Nothing Then Exit Do
                curElm = curElm.NextItem

            Loop
            Return mEntity
        Catch ex As Exception
            Throw New Exception("Error in EntityRecursive: " & ex.Message)
        End Try
    End Function

    Public Function GetEntityList() As List(Of EntityItem)
        Try
            Dim mList As List(Of EntityItem) = GetEntityListRecursive(elements)
            Return mList
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the EntityItem nodes themselves, in list order, which is the form Delete takes; the
    ''' list is empty when br holds no entity.
    ''' </summary>
    Public Overridable Function GetEntityListRecursive(ByVal br As Branch) As List(Of EntityItem)
        Dim mList As New List(Of EntityItem)
        Dim curElm As EntityItem = br.Head
        Try
            Do While curElm IsNot Nothing
                If curElm.Value.picElmType = "Entity" Then mList.Add(curElm)
                curElm = curElm.NextItem
            Loop
            Return mList
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Number for a new entity: one more than the largest last dotted segment of any entity number
    ''' in the root branch. So "1.2" and "1.10" give "11", and a picture with no entities gives "1".
    ''' </summary>
    Public Function GetNextNumber() As String
        Try
            Return RecursiveGetNextNumber(elements, 0)
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Public Overridable Function RecursiveGetNextNumber(ByRef br As Branch, ByRef maxNum As Integer) As String
        Dim curElm As EntityItem = br.Head
        Try
            Do While curElm IsNot Nothing
                If curElm.Value.picElmType = "Entity" Then
                    ' Only the segment after the last dot is compared; CInt throws on a
                    ' non-numeric segment, which comes back as the wrapped exception below.
                    Dim num() As String = CType(curElm.Value, PicEntity).number.Split("."c)
                    Dim numend As String = num(num.Length - 1)
                    maxNum = Math.Max(maxNum, CInt(numend))
                End If
                curElm = curElm.NextItem
            Loop
            Return CStr(maxNum + 1)
        Catch ex As Exception
            Throw New Exception("Error getting recursive next number: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Reads no instance state: the business object writes the stored bytes into a memory stream,
    ''' which is rewound and deserialized through DiagramBinder before the result is cast to
    ''' Picture_Base.
    ''' </summary>
    Public Function LoadPictureBinaryBase(ByVal curObject As BO.Entity, ByVal diagramtype As String) As Picture_Base
        Dim mem_buffer_size As Long = 60000

        Dim tmp_stream As New MemoryStream(mem_buffer_size)
        Dim bin_file_writer As New BinaryWriter(tmp_stream)

        Try

            Dim formatter As New BinaryFormatter With {.Binder = New DiagramBinder}
            curObject.GetDiagram(bin_file_writer, diagramtype)
            ' Deserialize reads from the current position, so the stream is moved back to the
            ' start of what GetDiagram wrote.
            tmp_stream.Seek(0, SeekOrigin.Begin)

            Dim Temp As Picture_Base = CType(formatter.Deserialize(tmp_stream), Picture_Base)
            tmp_stream.Close()
            Return Temp

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Lets stored diagram bytes make only the program's own diagram types (pictures, their
    ''' elements, list nodes, data items and connections) and the framework types these hold. Any
    ''' other type is refused before an object of it is made.
    ''' </summary>
    Friend NotInheritable Class DiagramBinder
        Inherits Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim t As Type = Nothing
            ' Only the simple assembly name is compared, against the core library, the assembly
            ' that defines Color, and this program's own assembly. Type.GetType is never reached
            ' for any other assembly, so none is loaded by name here.
            If {GetType(Object), GetType(Color), GetType(Picture_Base)}.Any(Function(k) k.Assembly.GetName().Name = New Reflection.AssemblyName(assemblyName).Name) Then
                t = Type.GetType(typeName & ", " & assemblyName, False)
            End If
            ' Throwing here stops the formatter before it builds an object of the refused type. A
            ' name that did not resolve comes back as Nothing because of throwOnError False, and
            ' is refused the same way.
            If t Is Nothing OrElse Not Admitted(t) Then Throw New Runtime.Serialization.SerializationException("The stored diagram holds a type that no diagram has: " & typeName)
            Return t
        End Function

        Private Shared Function Admitted(ByVal t As Type) As Boolean
            ' Arrays and List(Of T) are judged by their element type, recursively, so Guid() and
            ' List(Of Guid) pass while List(Of String) does not.
            If t.IsArray Then Return Admitted(t.GetElementType())
            If t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is GetType(List(Of )) Then Return Admitted(t.GetGenericArguments()(0))
            Return t Is GetType(Guid) OrElse t Is GetType(Color) OrElse (t.Assembly Is GetType(Picture_Base).Assembly AndAlso
                (GetType(Picture_Base).IsAssignableFrom(t) OrElse GetType(PicElm).IsAssignableFrom(t) OrElse t Is GetType(EntityItem) OrElse t Is GetType(DataItem) OrElse t Is GetType(Connection)))
        End Function
    End Class

    ''' <summary>
    ''' Serializes the whole graph reachable from Me, including elements and, in Picture_Interface,
    ''' connections, then hands the stream to the business object; after Serialize the position is
    ''' at the end of the written bytes.
    ''' </summary>
    Public Sub SavePictureBinary(ByRef curObject As BO.Entity, ByVal diagramType As String)
        Try
            Dim mem_buffer_size As Long = 60000
            Dim formatter As New BinaryFormatter
            Dim ms As New MemoryStream(mem_buffer_size)
            formatter.Serialize(ms, Me)
            curObject.SaveDiagram(ms, diagramType)
            ms.Close()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
