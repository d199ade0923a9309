' Defines three drawable diagram elements built on PicElm: an entity box for network diagrams, an
' entity box for a tree layout, and a horizontal line. Each one overrides width, hit testing
' through IsAt, and Draw, and works out its pixel positions from X1, Y1, square, rectangleWidth
' and rectangleHeight. PicEntity can also query the project database, through Entity and Schema
' and the connection string on Main.frmProjectSelect.projectName, for the data items and successor
' connections of the object keyed by nodeTag. Both entity constructors split their display text
' into a number and a name.
Imports System.Drawing.Drawing2D
Imports OCDb.BO

<Serializable()> Public Class PicEntity
    Inherits PicElm

    ''' <summary>
    ''' Passed to Entity as the "ID" parameter in every query, and drawn in the box's bottom-right
    ''' corner when displayUID is set.
    ''' </summary>
    Public nodeTag As String
    ''' <summary>
    ''' Draw renders each item in inputs and outputs with a line to it from the box centre;
    ''' GetRelatedDataItems returns new DataItem objects and does not fill these lists.
    ''' </summary>
    Public inputs As List(Of PicDataItem)
    Public outputs As List(Of PicDataItem)
    Public sinks As List(Of PicConnection)

    ''' <summary>
    ''' Width is pinned to square and the setter ignores its value, so setting width through the
    ''' base class cannot resize an entity.
    ''' </summary>
    Public Overrides Property width As Integer
        Get
            Return square
        End Get
        Set(ByVal value As Integer)
            'NOP
        End Set
    End Property

    ''' <summary>
    ''' Only creates the lists; position, names and entity type stay at their defaults and no branch
    ''' ID reaches the base constructor.
    ''' </summary>
    Public Sub New()
        inputs = New List(Of PicDataItem)
        outputs = New List(Of PicDataItem)
        sinks = New List(Of PicConnection)
    End Sub

    ''' <summary>
    ''' Unlike the six-argument overload, this one turns off the sidebars and makes no database
    ''' query.
    ''' </summary>
    Public Sub New(ByVal _branchID As Guid, _x1 As Integer, _y1 As Integer, _entityType As String, text As String, _nodeTag As String, _diagram As String)
        MyBase.New(_branchID)
        inputs = New List(Of PicDataItem)
        outputs = New List(Of PicDataItem)
        sinks = New List(Of PicConnection)

        X1 = _x1
        Y1 = _y1

        Me.entityType = _entityType
        ' The comparison is case-sensitive, so only the exact type "Function" gets the blue fill.
        If Me.entityType = "Function" Then Me.FillColor = Color.PowderBlue
        ' Text must hold at least one colon: "12:Pump" gives number "12" and name "Pump", and text
        ' with no colon makes strSplit(1) throw. Any space after the colon stays at the start of
        ' the name.
        Dim strSplit() = text.Split(":")
        Me.name = strSplit(1)
        Me.number = strSplit(0)
        picElmType = "Entity"
        nodeTag = _nodeTag
        includeSidebars = False
    End Sub

    Public Sub New(ByVal _branchID As Guid, _x1 As Integer, _y1 As Integer, _entityType As String, text As String, _nodeTag As String)
        MyBase.New(_branchID)

        inputs = New List(Of PicDataItem)
        outputs = New List(Of PicDataItem)
        sinks = New List(Of PicConnection)

        X1 = _x1
        Y1 = _y1

        Me.entityType = _entityType
        If Me.entityType = "Function" Then Me.FillColor = Color.PowderBlue
        Dim strSplit() = text.Split(":")
        Me.name = strSplit(1)
        Me.number = strSplit(0)
        picElmType = "Entity"
        nodeTag = _nodeTag

        'nodeTag stores the ID of the db object
        Try
            ' The returned list is thrown away here, so this call matters only through any
            ' exception. That exception is rethrown as a plain Exception with a prefix added to
            ' its message.
            GetRelatedDataItems()
        Catch ex As Exception
            Throw New Exception("Error getting related dataitems: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Input items are gathered before output items into one list, so inputs always come first. A
    ''' Nothing result for either direction is skipped. The entity's own inputs and outputs lists
    ''' are left unchanged.
    ''' </summary>
    Public Function GetRelatedDataItems() As List(Of DataItem)
        Dim dataItems = New List(Of DataItem)
        Dim param = New Dictionary(Of String, Object)
        Dim inputItems = New List(Of String())
        Dim outputItems = New List(Of String())
        ' Built before the Try, so a failure while constructing Schema reaches the caller without
        ' being rewrapped.
        Dim dSchema As New Schema(Main.frmProjectSelect.projectName.cnString)

        param.Add("ID", nodeTag)
        param.Add("entityType", entityType)
        Try
            'Get input items
            Dim sourceEntity As New Entity(param, Main.frmProjectSelect.projectName.cnString)
            inputItems = sourceEntity.GetRelatedItems("Input")
            If inputItems IsNot Nothing Then CreateRelatedItems(inputItems, "Input", dataItems, dSchema.GetChildMap(entityType, "Input"))

            'Get output items
            outputItems = sourceEntity.GetRelatedItems("Output")
            If outputItems IsNot Nothing Then CreateRelatedItems(outputItems, "Output", dataItems, dSchema.GetChildMap(entityType, "Output"))

            Return dataItems
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Lays the items out in a row below the entity. x starts at X1 + 10 and grows by
    ''' rectangleWidth for each item; with X1 = 100 and rectangleWidth = 80 the items sit at 110,
    ''' 190 and 270. Each call starts from the same point, so output items take the same positions
    ''' as input items.
    ''' </summary>
    Private Sub CreateRelatedItems(relatedItems As List(Of String()), IO As String, dataList As List(Of DataItem), dataEntity As String)
        Dim picDataItem As PicDataItem
        Dim dataItem As DataItem
        Dim x As Integer = X1 + 10
        Dim y As Integer = Y1 + square + 20

        Try
            For Each relatedItem In relatedItems
                ' Each related row needs at least four fields: fields 1 and 2 are joined with ": "
                ' as the item text, and fields 0 and 3 are passed through. The entity's own ID is
                ' used as the item's branch ID.
                picDataItem = New PicDataItem(ID, x, y, dataEntity, relatedItem(1) & ": " & relatedItem(2), relatedItem(0), relatedItem(3))
                dataItem = New DataItem(picDataItem)
                ' An IO value other than "Input" or "Output" links the item to neither list, but
                ' the item is still added to dataList.
                If IO = "Input" Then dataItem.inputsTo.Add(Me) Else If IO = "Output" Then dataItem.outputFrom.Add(Me)
                dataList.Add(dataItem)
                x += rectangleWidth
            Next


        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns all sucessor entities connected by links and interfaces
    ''' </summary>
    Public Function GetConnections(showInterfaces As Boolean, showLinks As Boolean) As List(Of Connection)
        ' The relationship type comes from the entity's "Connected To" child object; when there is
        ' none, the empty list is returned. Field 4 equal to the string "True" marks an interface
        ' and any other value marks a link, so with both flags False the result is empty.
        Dim connections = New List(Of Connection)
        Dim param = New Dictionary(Of String, Object)
        Dim matchingItems = New List(Of String())
        Dim dSchema As New Schema(Main.frmProjectSelect.projectName.cnString)

        param.Add("ID", nodeTag)
        param.Add("entityType", entityType)
        Try
            Dim refEntity As New Entity(param, Main.frmProjectSelect.projectName.cnString)
            Dim dType As String = refEntity.GetChildObject("Connected To")
            If dType Is Nothing Then Return connections
            matchingItems = refEntity.GetRelatedItems(dType)

            For Each matchingItem In matchingItems
                'add link connection
                If showInterfaces Then If matchingItem(4) = "True" Then connections.Add(New Connection(CInt(matchingItem(0)), matchingItem(2), Me, 1, True))
                If showLinks Then If matchingItem(4) <> "True" Then connections.Add(New Connection(CInt(matchingItem(0)), matchingItem(2), Me, 1, False))
            Next
            Return connections
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets grabbedHandle as a side effect of every hit test. Both bounds are exclusive and use
    ''' fixed offsets of 10 and 20, which match the box that Draw places at 0.1 and 0.2 of square
    ''' only when square is 100.
    ''' </summary>
    Public Overrides Function IsAt(x As Integer, y As Integer) As Boolean
        grabbedHandle = CheckGrabbedHandle(x, y)
        Return x > X1 + 10 And x < X1 + rectangleWidth + 10 And
            y > Y1 + 20 And y < Y1 + rectangleHeight + 20
    End Function

    ''' <summary>
    ''' Tests four 6-pixel squares centred on the box corners. With X1 = 0 and Y1 = 0, the top-left
    ''' region takes integer x from 8 to 12 and y from 18 to 22.
    ''' </summary>
    Private Function CheckGrabbedHandle(x As Integer, y As Integer) As Boolean
        Return (x > X1 + 7 And x < X1 + 13 And y > Y1 + 17 And y < Y1 + 23) Or
               (x > X1 + 10 + rectangleWidth - 3 And x < X1 + 10 + rectangleWidth + 3 And y > Y1 + 17 And y < Y1 + 23) Or
               (x > X1 + 7 And x < X1 + 13 And y > Y1 + 20 + rectangleHeight - 3 And y < Y1 + 20 + rectangleHeight + 3) Or
               (x > X1 + 10 + rectangleWidth - 3 And x < X1 + 10 + rectangleWidth + 3 And y > Y1 + 20 + rectangleHeight - 3 And y < Y1 + 20 + rectangleHeight + 3)
    End Function

    Public Overrides Sub Draw(ByVal g As Graphics)
        Dim line_pen As New Pen(ForeColor, LineWidth)

        ' The Double offsets are converted to Integer with rounding; for square = 100 the box
        ' starts at X1 + 10, Y1 + 20.
        Dim rectangle As New Rectangle(X1 + (0.1 * square), Y1 + (0.2 * square),
                                       rectangleWidth, rectangleHeight)
        Dim aFamily As New FontFamily("Arial")
        Dim aStyle As FontStyle = FontStyle.Regular
        Dim anEmSize As Single = 6
        Dim aFont As New Font(aFamily, anEmSize, aStyle)

        Dim format As StringFormat = New StringFormat
        format.LineAlignment = StringAlignment.Center
        format.Alignment = StringAlignment.Center
        ' Each read of fill_brush or text_brush makes a new brush, so one of each is taken here
        ' and disposed with the rest.
        Dim fillBrush As SolidBrush = fill_brush, textBrush As SolidBrush = text_brush

        Try
            g.SmoothingMode = SmoothingMode.HighQuality
            g.FillRectangle(fillBrush, rectangle)

            'draw borders and separators
            g.DrawRectangle(line_pen, rectangle)
            ' Separates a 15-pixel header band, where the entity type is drawn, from the centred
            ' name.
            g.DrawLine(line_pen, rectangle.X, rectangle.Y + 15, rectangle.X + rectangleWidth, rectangle.Y + 15)

            If Me.includeSidebars Then
                ' Sidebars run at half the square's height, from the square's left edge to the box
                ' and from the box to the square's right edge.
                g.DrawLine(line_pen, X1, Y1 + (square / 2), rectangle.X, Y1 + (square / 2))
                g.DrawLine(line_pen, X1 + square, Y1 + (square / 2), rectangle.X + rectangleWidth, Y1 + (square / 2))
            End If

            'draw strings, border and handles
            g.DrawString(entityType, aFont, textBrush, rectangle.X, rectangle.Y)
            g.DrawString(name, aFont, textBrush, rectangle, format)
            ' Drawn 10 pixels above the bottom edge; nodeTag goes on the same baseline, 15 pixels
            ' in from the right.
            g.DrawString(number, aFont, textBrush, rectangle.X, rectangle.Y + rectangleHeight - 10)
            If displayUID Then g.DrawString(nodeTag, aFont, textBrush, rectangle.X + rectangleWidth - 15, rectangle.Y + rectangleHeight - 10)

            If IsSelected Then
                Dim pen As New Pen(Color.Blue, LineWidth)
                g.DrawRectangle(pen, rectangle)
                ' Draws the header separator again in the normal pen once the blue border has been
                ' drawn.
                g.DrawLine(line_pen, rectangle.X, rectangle.Y + 15, rectangle.X + rectangleWidth, rectangle.Y + 15)
                pen.Dispose()

                'draw grab handles
                DrawGrabHandle(g, X1 + ((square - rectangleWidth) / 2), Y1 + ((square - rectangleHeight) / 2))
                DrawGrabHandle(g, X1 + ((square - rectangleWidth) / 2), Y1 + square - ((square - rectangleHeight) / 2))
                DrawGrabHandle(g, X1 + square - ((square - rectangleWidth) / 2), Y1 + (square - rectangleHeight) / 2)
                DrawGrabHandle(g, X1 + square - ((square - rectangleWidth) / 2), Y1 + square - ((square - rectangleHeight) / 2))
            End If

            'draw related data items and connect with entity
            For Each dataItem In inputs
                ' Each connector is drawn before its item, so the item covers the line's end.
                g.DrawLine(line_pen, CSng(rectangle.X + (rectangleWidth / 2)), CSng(rectangle.Y + (rectangleHeight / 2)), CSng(dataItem.X1 + (square / 2)), CSng(dataItem.Y1 + (square / 2)))
                dataItem.Draw(g)
            Next
            For Each dataItem In outputs
                g.DrawLine(line_pen, CSng(rectangle.X + (rectangleWidth / 2)), CSng(rectangle.Y + (rectangleHeight / 2)), CSng(dataItem.X1 + (square / 2)), CSng(dataItem.Y1 + (square / 2)))
                dataItem.Draw(g)
            Next

        Catch ex As Exception
            Throw New Exception("Error drawing PicEntity: " & ex.Message)
        Finally
            ' Runs on success and on failure alike, releasing the font, pen, family, format and
            ' both brushes made for this call.
            aFont.Dispose()
            line_pen.Dispose()
            aFamily.Dispose()
            format.Dispose()
            fillBrush.Dispose()
            textBrush.Dispose()
        End Try
    End Sub

End Class

''' <summary>
''' A variant for tree layouts: it has no data item lists and makes no database queries, and its
''' position arrives in grid cells.
''' </summary>
Public Class PicEntity_H
    Inherits PicElm

    ''' <summary>
    ''' The constructor sets parentID. hasChildren and root start as False and are set from outside;
    ''' they decide whether Draw adds the stubs to the parent and to the children.
    ''' </summary>
    Public parentID As String
    Public hasChildren As Boolean
    Public root As Boolean = False
    Public nodeTag As String

    Public Overrides Property width As Integer
        Get
            Return square
        End Get
        Set(ByVal value As Integer)
            'NOP
        End Set
    End Property

    Public Sub New(ByVal _branchID As Guid, _x1 As Integer, _y1 As Integer, _entityType As String, text As String, _nodeTag As String, parentTag As String)
        MyBase.New(_branchID)
        ' Converts grid cells to pixels; cell (3, 2) with square = 100 lands at (300, 200).
        X1 = _x1 * square
        Y1 = _y1 * square
        parentID = parentTag
        picElmType = "Entity_H"

        Me.entityType = _entityType
        If Me.entityType = "Function" Then Me.FillColor = Color.PowderBlue
        Dim strSplit() = text.Split(":")
        Me.name = strSplit(1)
        Me.number = strSplit(0)
        nodeTag = _nodeTag
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)
        Dim line_pen As New Pen(ForeColor, LineWidth)
        ' Uses fixed offsets of 10 and 20, the same ones IsAt uses, so hit testing matches the
        ' drawn box for any square.
        Dim rectangle As New Rectangle(X1 + 10, Y1 + 20, rectangleWidth, rectangleHeight)
        Dim aFamily As New FontFamily("Arial")
        Dim aStyle As FontStyle = FontStyle.Regular
        Dim anEmSize As Single = 6
        Dim aFont As New Font(aFamily, anEmSize, aStyle)

        Dim format As StringFormat = New StringFormat
        format.LineAlignment = StringAlignment.Center
        format.Alignment = StringAlignment.Center
        ' Each read of fill_brush or text_brush makes a new brush, so one of each is taken here
        ' and disposed with the rest.
        Dim fillBrush As SolidBrush = fill_brush, textBrush As SolidBrush = text_brush

        Try
            g.SmoothingMode = SmoothingMode.HighQuality
            g.FillRectangle(fillBrush, rectangle)

            'draw divisions
            g.DrawRectangle(line_pen, rectangle)
            g.DrawLine(line_pen, rectangle.X, rectangle.Y + 15, rectangle.X + rectangleWidth, rectangle.Y + 15)


            'draw strings, border and handles
            g.DrawString(entityType, aFont, textBrush, rectangle.X, rectangle.Y)
            g.DrawString(name, aFont, textBrush, rectangle, format)
            g.DrawString(number, aFont, textBrush, rectangle.X, rectangle.Y + rectangleHeight - 10)
            If displayUID Then g.DrawString(nodeTag, aFont, textBrush, rectangle.X + rectangleWidth - 15, rectangle.Y + rectangleHeight - 10)

            'connect with parent if not root
            If Not root Then g.DrawLine(line_pen, X1 + (square / 2), rectangle.Y, X1 + (square / 2), rectangle.Y - 20)

            'connect with children if they exist
            If hasChildren Then g.DrawLine(line_pen, X1 + (square / 2), rectangle.Y + rectangleHeight, X1 + (square / 2), rectangle.Y + rectangleHeight + 20)

            If IsSelected Then
                'draw borders and handles
                Dim pen As New Pen(Color.Blue, LineWidth)
                g.DrawRectangle(pen, rectangle)
                g.DrawLine(line_pen, rectangle.X, rectangle.Y + 15, rectangle.X + rectangleWidth, rectangle.Y + 15)
                pen.Dispose()

                ' Handles sit exactly on the four corners of the drawn box.
                DrawGrabHandle(g, X1 + 10, Y1 + 20)
                DrawGrabHandle(g, X1 + 10, Y1 + 20 + rectangleHeight)
                DrawGrabHandle(g, X1 + 10 + rectangleWidth, Y1 + 20)
                DrawGrabHandle(g, X1 + 10 + rectangleWidth, Y1 + 20 + rectangleHeight)
            End If

        Catch ex As Exception
            Throw New Exception("Error drawing PicEntity_H: " & ex.Message)
        Finally
            aFont.Dispose()
            line_pen.Dispose()
            aFamily.Dispose()
            format.Dispose()
            fillBrush.Dispose()
            textBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Unlike PicEntity.IsAt, this version leaves grabbedHandle unchanged.
    ''' </summary>
    Public Overrides Function IsAt(x As Integer, y As Integer) As Boolean
        Return x > X1 + 10 And x < X1 + rectangleWidth + 10 And
            y > Y1 + 20 And y < Y1 + rectangleHeight + 20
    End Function
End Class


<Serializable()> Public Class PicLine
    Inherits PicElm

    ''' <summary>
    ''' Backs width, so setting width sets the line's drawn length; both constructors start it at
    ''' square.
    ''' </summary>
    Dim mLength As Integer

    Public Overrides Property width As Integer
        Get
            Return mLength
        End Get
        Set(ByVal value As Integer)
            mLength = value
        End Set
    End Property

    Public Sub New()
        mLength = square
    End Sub
    Public Sub New(ByVal _branchID As Guid, _x1 As Integer, _y1 As Integer)
        MyBase.New(_branchID)
        mLength = square
        X1 = _x1
        Y1 = _y1
        picElmType = "Line"
    End Sub

    Public Overrides Function IsAt(x As Integer, y As Integer) As Boolean
        ' Hits cover a band 20 pixels above and below the line's y; CInt rounds half to even, so
        ' square = 101 puts the line at Y1 + 50.
        Return x > X1 And x < X1 + width And y > Y1 + CInt(square / 2) - 20 And y < Y1 + CInt(square / 2) + 20
    End Function

    Public Overrides Sub Draw(ByVal g As Graphics)
        Try
            ' A selected line turns CadetBlue and gets a grab handle at each end.
            If IsSelected Then
                Dim pen As New Pen(Color.CadetBlue, LineWidth)
                g.DrawLine(pen, X1, Y1 + CInt(square / 2), X1 + width, Y1 + CInt(square / 2))
                DrawGrabHandle(g, X1, Y1 + CInt(square / 2))
                DrawGrabHandle(g, X1 + width, Y1 + CInt(square / 2))
                pen.Dispose()
            Else
                Dim pen As New Pen(ForeColor, LineWidth)
                g.DrawLine(pen, X1, Y1 + CInt(square / 2), X1 + width, Y1 + CInt(square / 2))
                pen.Dispose()
            End If
        Catch ex As Exception
            Throw New Exception("Error drawing PicLine: " & ex.Message)
        End Try
    End Sub
End Class
