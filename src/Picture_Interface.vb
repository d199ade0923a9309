Imports OCDb.BO
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary


''' <summary>
''' Free-form diagram of entities and the connections between them. Add and Refresh put an entity in
''' the root branch and merge its connections into connections; Cut clears that entity's endpoints
''' and drops connections left with none; Draw paints connections beneath the entities.
''' </summary>
<Serializable()> Public Class Picture_Interface
    Inherits Picture_Base

    ''' <summary>
    ''' Holds one PicConnection per distinct Connection.ID; its endpoints fill in as the entities
    ''' that report it are added, and it is removed once both endpoints are Nothing.
    ''' </summary>
    Public connections As New List(Of PicConnection)

    ''' <summary>
    ''' Both flags are passed unchanged to each entity's GetConnections when connections are
    ''' gathered.
    ''' </summary>
    Public showInterfaces As Boolean = True
    Public showLinks As Boolean = True


    Public Sub New(ByVal _height As Integer, ByVal _width As Integer, ByVal _entityType As String, ByVal _pictureType As String)

        height = _height
        width = _width
        entityType = _entityType
        pictureType = _pictureType
        elements = New Branch(20, 20, False)
        elements.branchID = elements.ID
        elements.Head.Value.width = 0


    End Sub


    ''' <summary>
    ''' _picElm must be a PicEntity, since PopulateConnections casts it; any other element fails
    ''' inside that cast and comes back as an error adding Entity.
    ''' </summary>
    Public Overrides Sub Add(ByVal _picElm As PicElm)
        Try
            elements.Add(_picElm)
            PopulateConnections(_picElm)
        Catch ex As Exception
            Throw New Exception("Error adding Entity: " & ex.Message)
        End Try
    End Sub

    Public Sub Refresh(ByVal _picElm As PicElm, ByVal localX As Integer, ByVal localY As Integer)
        Try
            elements.Add(_picElm)
            _picElm.X1 = localX
            _picElm.Y1 = localY
            PopulateConnections(_picElm)
        Catch ex As Exception
            Throw New Exception("Error refreshing diagram: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Merges the entity's connections into connections by ID. A new ID is added as a
    ''' PicConnection, while a known ID copies the incoming endpoint1 into its first empty slot,
    ''' endpoint1 before endpoint2, and changes nothing when both are set. Example: connection 7 is
    ''' stored with only endpoint1; a later copy of 7 puts its endpoint1 into endpoint2.
    ''' </summary>
    Public Sub PopulateConnections(ByVal _picelm As PicElm)
        Dim tmpConnects As List(Of Connection)
        Dim connectFound As Boolean = False

        Try
            tmpConnects = CType(_picelm, PicEntity).GetConnections(showInterfaces, showLinks)

            connectFound = False
            For Each tmpConnect As Connection In tmpConnects

                ' We want to verify that we don't have any duplicate connections, so lets do a quick check
                For Each existConnect As PicConnection In connections
                    If existConnect.con.ID = tmpConnect.ID Then
                        If existConnect.con.endpoint1 Is Nothing Then
                            existConnect.con.endpoint1 = tmpConnect.endpoint1
                        ElseIf existConnect.con.endpoint2 Is Nothing Then
                            existConnect.con.endpoint2 = tmpConnect.endpoint1
                        End If
                        connectFound = True
                        Exit For
                    End If
                Next

                ' Add the connection if not found
                If Not connectFound Then connections.Add(New PicConnection(elements.ID, tmpConnect))
                ' Reset for each incoming connection, so the flag reflects only the current one.
                connectFound = False

            Next
        Catch ex As Exception
            Throw New Exception("Error populating connections: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Gives each set of connections joining the same two entities, in either direction, distinct
    ''' sequence values. A connection counts only partners whose sequence is still 0 when it is
    ''' checked. Example: three parallel connections A, B, C end with 2, 1 and 0: A counts B and C,
    ''' B counts only C, and C counts none. Two parallel connections end with 1 and 0.
    ''' </summary>
    Public Sub ChkDoubleLines()
        ' connection.sequence = 0:  has not been drawn
        Dim checkConnect As PicConnection
        Dim scanConnect As PicConnection
        Try

            ' Set all sequences to 0'
            For Each scanConnect In connections
                scanConnect.sequence = 0
            Next

            ' Go through and check for dup lines
            For i As Integer = 0 To connections.Count - 1
                checkConnect = connections(i)
                ' A connection missing an endpoint keeps sequence 0 and is never compared.
                If checkConnect.con.endpoint1 Is Nothing Or checkConnect.con.endpoint2 Is Nothing Then Continue For
                For Each scanConnect In connections
                    If scanConnect.con.endpoint1 Is Nothing Or scanConnect.con.endpoint2 Is Nothing Then Continue For
                    If scanConnect.con.ID <> checkConnect.con.ID Then
                        If (scanConnect.con.endpoint1.ID = checkConnect.con.endpoint1.ID And scanConnect.con.endpoint2.ID = checkConnect.con.endpoint2.ID) Or _
                        (scanConnect.con.endpoint1.ID = checkConnect.con.endpoint2.ID And scanConnect.con.endpoint2.ID = checkConnect.con.endpoint1.ID) Then
                            If scanConnect.sequence = 0 Then checkConnect.sequence += 1

                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            Throw New Exception("Error checking for double lines: " & ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' FindBranch searches only the root branch, so target has to be a root-level item; adjust is
    ''' passed to the branch as False.
    ''' </summary>
    Public Overrides Sub Cut(ByRef target As EntityItem)
        Dim mBranch As Branch = FindBranch(target.Value, elements)
        Dim adjust As Boolean = False

        Try

            'Need to delete local connections to this interface now, since we cannot reach them in the deleted recordsets
            DeleteConnections(target)

            mBranch.Delete(target, adjust)

        Catch ex As Exception
            Throw New Exception("Error cutting object: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Two passes: the first clears every endpoint whose nodeTag equals the target's; the second
    ''' removes each connection left with no endpoints. A connection whose other endpoint is still
    ''' present keeps that endpoint and stays in the list.
    ''' </summary>
    Public Sub DeleteConnections(ByRef target As EntityItem)
        ' Removes any connections matching the deleted item.
        Try
            For Each mConnection As PicConnection In connections
                If mConnection.con.endpoint1 IsNot Nothing Then
                    If mConnection.con.endpoint1.nodeTag = CType(target.Value, PicEntity).nodeTag Then
                        mConnection.con.endpoint1 = Nothing
                    End If
                End If
                If mConnection.con.endpoint2 IsNot Nothing Then
                    If mConnection.con.endpoint2.nodeTag = CType(target.Value, PicEntity).nodeTag Then
                        mConnection.con.endpoint2 = Nothing
                    End If
                End If
            Next
            ' Walking backward keeps RemoveAt from skipping the item that slides into a removed
            ' slot.
            For i As Integer = connections.Count - 1 To 0 Step -1
                If connections(i).con.endpoint1 Is Nothing And connections(i).con.endpoint2 Is Nothing Then
                    connections.RemoveAt(i)
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Error deleting connections: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Subtracts dx from every root item's X1, so a positive dx moves the picture left; the
    ''' connections list itself is not changed.
    ''' </summary>
    Public Sub ShiftX(ByVal dx As Integer)
        Dim curElm As EntityItem

        curElm = elements.Head

        Try
            Do While curElm IsNot Nothing
                curElm.Value.X1 -= dx
                curElm = curElm.NextItem
            Loop
        Catch ex As Exception
            Throw New Exception("Error shifting picture: " & ex.Message)
        End Try
    End Sub


    Public Sub ShiftY(ByVal dy As Integer)

        ' Shift the picture in the Y direction.

        Dim curElm As EntityItem

        curElm = elements.Head

        Try
            Do While curElm IsNot Nothing

                curElm.Value.Y1 -= dy
                curElm = curElm.NextItem
            Loop
        Catch ex As Exception
            Throw New Exception("Error shifting picture: " & ex.Message)
        End Try
    End Sub


    Public Overrides Function FindBranch(ByVal index As PicElm, ByVal br As Branch) As Branch
        Dim curElem As EntityItem = br.Head
        Dim currentBranch As Branch = Nothing
        Try
            Do While curElem IsNot Nothing
                If curElem.Value.branchID = index.branchID Then currentBranch = br
                If currentBranch IsNot Nothing Then Exit Do
                curElem = curElem.NextItem
            Loop
            Return currentBranch
        Catch ex As Exception
            Throw New Exception("Error finding branch: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Connections are drawn before entities so that the entities paint over the line ends.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal viewMatrix As Drawing2D.Matrix)
        Dim curElm As EntityItem
        Dim myConnect As PicConnection

        curElm = elements.Head

        Try

            '' set the smoothing mode
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality


            '' set the transform matrix for the graphics context.
            g.MultiplyTransform(viewMatrix, Drawing2D.MatrixOrder.Append)


            ' Draw the connections first.
            For Each myConnect In connections
                myConnect.Draw(g)
            Next


            Do While curElm IsNot Nothing
                If showUID Then curElm.Value.displayUID = True Else curElm.Value.displayUID = False
                curElm.Value.Draw(g)
                curElm = curElm.NextItem
            Loop


        Catch ex As Exception
            Throw New Exception("Error drawing Interface picture: " & ex.Message)
        End Try

    End Sub

    Public Overrides Sub SelectObjectAt(ByVal x As Integer, ByVal y As Integer)
        SelectedElement = elements.SelectObjectAt(x, y)

    End Sub

    ''' <summary>
    ''' Skips leading non-entity items, seeds the box from the first "Entity", then widens it over
    ''' that item and every later item of any type. coords(4) and coords(5) keep the square of the
    ''' item that last raised the right and the bottom, so a caller can add that cell's size; on
    ''' ties the earlier item's square stays. If br holds no entity, coords is left as passed in.
    ''' </summary>
    Public Overrides Sub GetExtremePoints(ByRef coords() As Integer, ByRef br As Branch)
        Dim curElm As EntityItem = br.Head

        Try
            Do While curElm IsNot Nothing AndAlso curElm.Value.picElmType <> "Entity" : curElm = curElm.NextItem : Loop

            If curElm IsNot Nothing Then


                coords(0) = curElm.Value.X1
                coords(1) = curElm.Value.Y1
                coords(2) = curElm.Value.X1
                coords(3) = curElm.Value.Y1

                coords(4) = curElm.Value.square
                coords(5) = curElm.Value.square

                Do While curElm IsNot Nothing
                    coords(0) = Math.Min(coords(0), curElm.Value.X1)  'Left
                    coords(1) = Math.Min(coords(1), curElm.Value.Y1)  'Top

                    If curElm.Value.X1 > coords(2) Then
                        coords(2) = curElm.Value.X1
                        coords(4) = curElm.Value.square
                    End If
                    If curElm.Value.Y1 > coords(3) Then
                        coords(3) = curElm.Value.Y1
                        coords(5) = curElm.Value.square
                    End If

                    ' Just in case we have links, the link box will go to the top left, but not bottom right, so scan the whole picture, don't use the last element
                    curElm = curElm.NextItem

                Loop
            End If
        Catch ex As Exception
            Throw New Exception("Error getting extreme points: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared counterpart of LoadPictureBinaryBase that casts to Picture_Interface. No failure is
    ''' thrown, including a stored picture of another type: the user is shown the message, can ask
    ''' for the inner or full exception text, and Nothing is returned, so callers have to test the
    ''' result.
    ''' </summary>
    Public Shared Function LoadPictureBinary(ByVal curObject As BO.Entity, ByVal diagramType As String) As Picture_Interface

        Dim mem_buffer_size As Long = 60000

        Dim tmp_stream As New MemoryStream(mem_buffer_size)
        Dim bin_file_writer As New BinaryWriter(tmp_stream)

        Try
            Dim formatter As New BinaryFormatter With {.Binder = New DiagramBinder}
            curObject.GetDiagram(bin_file_writer, diagramType)
            tmp_stream.Seek(0, SeekOrigin.Begin)

            Dim Temp As Picture_Interface = CType(formatter.Deserialize(tmp_stream), Picture_Interface)

            tmp_stream.Close()


            Return Temp

        Catch ex As Exception
            If MessageBox.Show(ex.Message & vbCrLf & "Show internal error?", "Save Error", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                MessageBox.Show(If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, ex.ToString), "Internal Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Return Nothing
        End Try


    End Function


    ''' <summary>
    ''' Uses no instance state; the business object drops the stored diagram for diagramType.
    ''' </summary>
    Public Sub RemovePictureBinary(ByRef curObject As BO.Entity, ByVal diagramType As String)

        Try

            curObject.RemoveDiagram(diagramType)

        Catch ex As Exception
            Throw New Exception("Error removing binary picture: " & ex.Message)
        End Try
    End Sub

End Class
