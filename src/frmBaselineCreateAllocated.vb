Public Class frmBaselineCreateAllocated
    Private Sub cmbParentCategory_DropDown(sender As Object, e As EventArgs) Handles cmbParentCategory.DropDown
        ' The category list is bound only on the first drop-down, and later openings keep the
        ' existing binding and selection.
        If cmbParentCategory.DataSource Is Nothing Then
            cmbParentCategory.DataSource = schema.categories
        End If
    End Sub

    ''' <summary>
    ''' Both objects are built when the form is constructed, using the connection string of the
    ''' currently selected project.
    ''' </summary>
    Private schema As New BO.Schema(Main.frmProjectSelect.projectName.cnString)
    Private db As New BO.myDatabase(Main.frmProjectSelect.projectName.cnString)
    ''' <summary>
    ''' Only the name handler below sets this, so it stays Nothing until the text or a category
    ''' changes.
    ''' </summary>
    Private baselineName As String

    Private Sub cmbChildCategory_DropDown(sender As Object, e As EventArgs) Handles cmbChildCategory.DropDown
        If cmbChildCategory.DataSource Is Nothing Then
            cmbChildCategory.DataSource = schema.categories
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Try
            ' The selected categories and the composed name are passed as strings to build the
            ' allocated baseline.
            db.GetAllocatedBaseline(CStr(cmbParentCategory.SelectedItem), CStr(cmbChildCategory.SelectedItem), baselineName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Database Error")
        End Try
        ' The dialog still closes with OK after a database error, once the message box is
        ' dismissed.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' This also runs on either category's selection change, so the previewed name follows the
    ''' combos as well as the text.
    ''' </summary>
    Private Sub txtBaselineName_TextChanged(sender As Object, e As EventArgs) Handles txtBaselineName.TextChanged, cmbParentCategory.SelectedValueChanged, cmbChildCategory.SelectedValueChanged
        'replace spaces with underscores

        Dim typedName As String
        typedName = txtBaselineName.Text.Replace(" ", "_")

        ' The name uses the categories selected when the text or a category changes, e.g. parent "A", child "B"
        ' and text "my base" give "Baseline_Allocated_A_B_my_base".
        lblBaselineName.Text = "Baseline_Allocated_" & cmbParentCategory.SelectedItem & "_" & cmbChildCategory.SelectedItem & "_" & typedName
        ' This label text is the value the OK handler passes to the database.
        baselineName = lblBaselineName.Text

    End Sub

    Private Sub cmbParentCategory_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbParentCategory.SelectedValueChanged
        ' The text box is enabled only once both categories are chosen, and nothing here disables
        ' it again.
        If cmbParentCategory.SelectedItem IsNot Nothing And cmbChildCategory.SelectedItem IsNot Nothing Then
            txtBaselineName.Enabled = True
        End If
    End Sub

    Private Sub cmbChildCategory_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbChildCategory.SelectedValueChanged
        If cmbParentCategory.SelectedItem IsNot Nothing And cmbChildCategory.SelectedItem IsNot Nothing Then
            txtBaselineName.Enabled = True
        End If
    End Sub

End Class
