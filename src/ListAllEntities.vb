Imports OCDb.BO

''' <summary>
''' Dialog that lists every entity of one category across the capability lists, sorted by number,
''' and on OK appends the property dictionaries of the chosen rows to the caller's list.
''' </summary>
Public Class ListAllEntities
    Private selected As List(Of Dictionary(Of String, Object))
    Private entities As New List(Of Entity)

    ''' <summary>Lists the items of one category; OK adds the properties of the chosen ones to selected.</summary>
    Public Sub New(ByVal capability As ArrayList, ByVal entityType As String, ByVal selected As List(Of Dictionary(Of String, Object)))
        InitializeComponent()
        ' The caller's list object itself is kept, so OK fills it in place.
        Me.selected = selected
        Me.Text = "Add " & entityType
        For Each list In capability
            If list.listType = entityType Then entities.AddRange(list)
        Next
        entities.Sort(Entity.sortByNumber)
        ' Rows are added in entities order, so a list index in btnOK_Click maps straight to the
        ' same entity.
        For Each ent In entities
            lstEntities.Items.Add(ent.properties("Number") & ": " & ent.properties("Name"))
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        For Each i As Integer In lstEntities.SelectedIndices
            selected.Add(entities(i).properties)
        Next
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
