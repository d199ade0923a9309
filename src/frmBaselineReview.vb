' Lets the user build and run an ad hoc query against one baseline of the selected project and
' export the result. Baseline names come lazily from the shared schema when the combo box is first
' opened, and choosing one fills the field list from that same schema. Field and criteria changes
' rebuild a SQL preview in the label. The button handler then passes category, fields, criteria
' and ordering to myDatabase.SelectDb and binds the returned table to the grid, which the Excel
' button exports.
Imports OCDb.BO

Public Class frmBaselineReview
    ''' <summary>
    ''' Built once per form from the current project's connection string and shared by the baseline
    ''' and field lookups.
    ''' </summary>
    Dim schema As New Schema(Main.frmProjectSelect.projectName.cnString)
    Private Sub cmbBaseline_DropDown(sender As Object, e As EventArgs) Handles cmbBaseline.DropDown
        ' Baselines load only on the first drop-down; later drops reuse the bound list.
        If cmbBaseline.DataSource Is Nothing Then
            Try
                cmbBaseline.DataSource = schema.baselines
            Catch ex As Exception
                MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical, "Database Error")
            End Try
        End If
    End Sub

    Private Sub cmbBaseline_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbBaseline.SelectedValueChanged
        Try
            ' Rebinding the field list replaces it, so any earlier field selection is discarded.
            lstFields.DataSource = schema.GetProperties(CStr(cmbBaseline.SelectedItem))
        Catch ex As Exception
            Dim msg As String = Nothing
            ' Walks the inner-exception chain, joining every message with no separator.
            Do While Not ex Is Nothing
                msg += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error getting properties for this category: " & msg, MsgBoxStyle.Critical)
        End Try
        ' The preview shows at most the first selected field, e.g. "SELECT A FROM T".
        lblQuery.Text = "SELECT " & If(lstFields.SelectedItems.Count > 0, lstFields.SelectedItems.Item(0), "") & " FROM " & cmbBaseline.SelectedValue
    End Sub

    Private Sub lstFields_SelectedValueChanged(sender As Object, e As EventArgs) Handles lstFields.SelectedValueChanged
        ' Joins the selected fields with commas: A, B and C give "A, B, C", and no selection gives
        ' "".
        Dim str As String = If(lstFields.SelectedItems.Count > 0, lstFields.SelectedItems.Item(0), "")
        For i As Integer = 1 To lstFields.SelectedItems.Count - 1
            str &= ", " & lstFields.SelectedItems.Item(i)
        Next
        lblQuery.Text = "SELECT " & str & " FROM " & cmbBaseline.SelectedValue
    End Sub

    Private Sub txtCriteria_TextChanged(sender As Object, e As EventArgs) Handles txtCriteria.TextChanged
        Dim str As String = If(lstFields.SelectedItems.Count > 0, lstFields.SelectedItems.Item(0), "")
        For i As Integer = 1 To lstFields.SelectedItems.Count - 1
            str &= ", " & lstFields.SelectedItems.Item(i)
        Next
        ' This preview adds the WHERE clause even when the text is empty, and a later field change
        ' rebuilds the preview without it.
        lblQuery.Text = "SELECT " & str & " FROM " & cmbBaseline.SelectedValue & " WHERE " & txtCriteria.Text
    End Sub

    Private Sub btnSQL_Click(sender As Object, e As EventArgs) Handles btnSQL.Click
        Dim db As New myDatabase(Main.frmProjectSelect.projectName.cnString)
        Dim dt As DataTable
        Dim str As String
        Dim Category As String
        Dim Fields As String
        ' "1=1" lets a blank criteria box still produce a valid WHERE condition; the default order
        ' uses the six Number columns.
        Dim Criteria As String = "1=1"
        Dim OrderBy As String = "Number1, Number2, Number3, Number4, Number5, Number6"

        'Check to see if a category is selected
        If cmbBaseline.SelectedValue Is Nothing Then
            MsgBox("You must select a category.", MsgBoxStyle.Information, "SQL Error")
            Exit Sub
        End If

        'Check to see if a field has been selected
        If lstFields.SelectedValue Is Nothing Then
            MsgBox("You must select at least one field.", MsgBoxStyle.Information, "SQL Error")
            Exit Sub
        End If

        'Assign category
        Category = cmbBaseline.SelectedValue

        'Assign Fields
        If lstFields.SelectedItems.Count = 0 Then
            Fields = "*"
        Else
            str = lstFields.SelectedItems.Item(0)
            For i As Integer = 1 To lstFields.SelectedItems.Count - 1
                str &= ", " & lstFields.SelectedItems.Item(i)
            Next
            Fields = str
        End If

        'Assign criteria
        If Not txtCriteria.Text = "" Then
            Criteria = txtCriteria.Text
        End If

        If Not txtOrderBy.Text = "" Then
            OrderBy = txtOrderBy.Text
        End If

        'Execute query and update datagridview
        Try
            ' Any failure, including invalid user-typed criteria or ordering, is reported below
            ' and leaves the grid's previous contents in place.
            dt = db.SelectDb(Category, Fields, Criteria, OrderBy)
            With dgvBaseline
                .DataSource = dt
                ' Every returned column is made read-only and stretched to fill the grid width.
                For i As Integer = 0 To (dgvBaseline.Columns.Count - 1)
                    .Columns(i).Resizable = DataGridViewTriState.True
                    .Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    .Columns(i).ReadOnly = True
                Next
            End With
        Catch ex As Exception
            MsgBox("Error: Check your SQL syntax: " & ex.Message, MsgBoxStyle.Exclamation, "SQL Error")
            Exit Sub
        End Try


    End Sub

    Private Sub btnExcelSQL_Click(sender As Object, e As EventArgs) Handles btnExcelSQL.Click
        Dim Excel As New ExcelExport(dgvBaseline)
        If dlgSaveExcel.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Excel.SaveAs(dlgSaveExcel.FileName)
        Else
            Excel.HideAlerts()
        End If
        ' Called whether the save dialog was accepted or cancelled.
        Excel.Release()
    End Sub


End Class
