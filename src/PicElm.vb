Imports System.Drawing


''' <summary>
''' Base for every drawable diagram element. ORConstruct sets the branchID of each of its
''' branches to its own ID.
''' </summary>
<Serializable()> Public MustInherit Class PicElm
    Private _external As Boolean = False
    Public square As Decimal = 100
    Public X1 As Integer
    Public Y1 As Integer
    Public ID As Guid = Guid.NewGuid()
    Public branchID As Guid = Nothing
    Public IsSelected As Boolean = False
    Public picElmType As String = "" ' entity type within main class
    Public rectangleWidth As Integer = 80
    Public rectangleHeight As Integer = 60
    Public name As String ' name of entity
    Public number As String ' tagnumber of entity
    Public entityType As String 'type of entity eg control valve

    Public tag As String = ""
    Public displayUID As Boolean = False

    ' denotes free movement for items like line tags, text boxes
    ' i.e. not connected elements
    Public freeMovement As Boolean = False
    Public includeSidebars As Boolean = True ' find out whether or not it should be in branch manipulation
    Public grabbedHandle As Boolean = False  ' to provide the line width grabber

    ' can set properties of how an element is drawn in a materials file for example
    Public ForeColor As Color = Color.Black
    Public HighlightColor As Color = Color.CadetBlue
    Public LineWidth As Integer = 1


    Public FillColor As Color = Color.AntiqueWhite
    Public text_colour As Color = Color.Black

    ''' <summary>
    ''' Every read builds a new brush, so each caller owns the brush it gets and has to dispose
    ''' it.
    ''' </summary>
    Public ReadOnly Property fill_brush As SolidBrush
        Get
            fill_brush = New SolidBrush(FillColor)
        End Get
    End Property

    Public ReadOnly Property text_brush As SolidBrush
        Get
            text_brush = New SolidBrush(text_colour)
        End Get
    End Property


    ' the property is abstract as often the width is not a parameter that can be set
    Public MustOverride Property width As Integer
    Public MustOverride Function IsAt(ByVal x As Integer, ByVal y As Integer) As Boolean
    Public MustOverride Sub Draw(ByVal g As Graphics)


    ''' <summary>
    ''' Setting this also overwrites freeMovement, includeSidebars and FillColor. Changing those
    ''' afterwards does not update external.
    ''' </summary>
    Public Property external As Boolean
        Get
            external = _external
        End Get
        Set(value As Boolean)
            _external = value
            If value = True Then
                freeMovement = True
                includeSidebars = False
                FillColor = Color.White
            Else
                freeMovement = False
                includeSidebars = True
                FillColor = Color.AntiqueWhite
            End If
        End Set
    End Property


    Public Sub New()

    End Sub

    Public Sub New(ByVal _branchID As Guid)
        branchID = _branchID
    End Sub

    ''' <summary>
    ''' Draws a 5 by 5 square centred on (x, y). Integer halving gives 2, so for x = 100 the
    ''' square starts at 98.
    ''' </summary>
    Public Sub DrawGrabHandle(ByVal gr As Graphics, ByVal x As Integer, ByVal y As Integer)
        Dim rect_wid As Integer = 5
        Dim rect_hgt As Integer = 5
        'The location is in the center of the rectangle.
        Dim half_wid As Integer = rect_wid \ 2
        Dim half_hgt As Integer = rect_hgt \ 2

        Try


            gr.FillRectangle(Brushes.White,
                    x - half_wid, y - half_hgt,
                    rect_wid, rect_hgt)
            gr.DrawRectangle(Pens.Black,
                    x - half_wid, y - half_hgt,
                    rect_wid, rect_hgt)
        Catch exc As Exception
            Throw New Exception("Error drawing GrabHandles: " & exc.Message)
        End Try
    End Sub

End Class
