' Lets the user name a baseline and copy a chosen category into it. Categories load on the first
' drop-down, choosing one enables the name box, and each edit rebuilds the name shown in the label
' and kept in baselineName for OK.
Imports OCDb.BO
Public Class frmBaselineCreate

	Private schema As New BO.Schema(frmProjectSelect.projectName.cnString)
	Private db As New BO.myDatabase(frmProjectSelect.projectName.cnString)
	Private baselineName As String

	Private Sub cmbCategory_DropDown(sender As Object, e As EventArgs) Handles cmbCategory.DropDown
		If cmbCategory.DataSource Is Nothing Then
			cmbCategory.DataSource = schema.categories
		End If

	End Sub
	Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
		Try
			db.Copy(cmbCategory.SelectedItem, baselineName)

		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Critical, "Database Error")
		End Try
		' Reached even when the copy failed, so callers always see OK.
		Me.DialogResult = DialogResult.OK
		Me.Close()
		Return
	End Sub

	Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
		Me.DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub

	Private Sub txtBaselineName_TextChanged(sender As Object, e As EventArgs) Handles txtBaselineName.TextChanged, cmbCategory.SelectedValueChanged
		' Spaces become underscores: category A with text "my base" gives Baseline_A_my_base.
		Dim typedName As String = txtBaselineName.Text.Replace(" ", "_")
		lblBaselineName.Text = "Baseline_" & cmbCategory.SelectedItem & "_" & typedName
		baselineName = lblBaselineName.Text

	End Sub

	Private Sub cmbCategory_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbCategory.SelectedValueChanged
		If Not cmbCategory.SelectedItem Is Nothing Then txtBaselineName.Enabled = True
	End Sub
End Class
