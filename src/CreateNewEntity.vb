''' <summary>
''' Shows a modal dialog seeded from the caller's dictionary, which must already hold Number and
''' entityType. On Create, or Enter in the number or name box, it writes the edited Number plus Name
''' and Description back into that same dictionary and closes with OK. Cancel closes and leaves the
''' dictionary unchanged.
''' </summary>
Public Class CreateNewEntity


    Private properties As Dictionary(Of String, Object)

    Public Overloads Function ShowDialog(ByRef _properties As Dictionary(Of String, Object)) As DialogResult

        'keep the caller's dictionary in a field for createEntity to fill in
        properties = _properties

        txtNumber.Text = properties("Number")
        lblEntityType.Text = properties("entityType")

        Return MyBase.ShowDialog()
    End Function

    Private Sub btn_Create_Click(sender As Object, e As EventArgs) Handles btnCreate.Click

        createEntity()

        ' Setting DialogResult closes the modal form, so ShowDialog returns OK to the caller.
        Me.DialogResult = DialogResult.OK


    End Sub


    ''' <summary>
    ''' Add needs Name and Description to be absent, so reusing a filled dictionary throws on the
    ''' duplicate key, while Number is simply overwritten.
    ''' </summary>
    Private Sub createEntity()

        properties("Number") = pnlNewEntity.Controls("txtNumber").Text
        properties.Add("Name", pnlNewEntity.Controls("txtName").Text)
        properties.Add("Description", pnlNewEntity.Controls("txtDescription").Text)

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub txtNumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNumber.KeyPress
        Try
            'Code to run on button press
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then

                e.Handled = True

                createEntity()

                Me.DialogResult = DialogResult.OK

        End If


    Catch ex As Exception
        Throw ex

    End Try
    End Sub

    Private Sub txtName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtName.KeyPress
        Try
            'Code to run on button press
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then

                e.Handled = True

                ' Enter here takes the same path as the Create button.
                createEntity()

                Me.DialogResult = DialogResult.OK

            End If


        Catch ex As Exception
            Throw ex

        End Try
    End Sub
End Class
