''' <summary>
''' A Windows form for editing the item lists of drop-downs, built from the connection string of the
''' project chosen in Main.frmProjectSelect. Picking a name in cmbDropDowns stores the matching
''' BO.DropDown in the shared field cmb. The add, delete and move handlers then change cmb and
''' rebind lstItems to its items, so a name must be selected first. Each handler joins the messages
''' of an exception and its inner exceptions into one error box.
''' </summary>
Public Class DropDownEditor

    Dim dropDowns As New BO.DropDownList(Main.frmProjectSelect.projectName.cnString)
    ''' <summary>
    ''' Stays Nothing until the first selection in cmbDropDowns.
    ''' </summary>
    Dim cmb As BO.DropDown


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        cmbDropDowns.DataSource = dropDowns.listOfNames
    End Sub


    Private Sub cmbDropDowns_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbDropDowns.SelectedValueChanged
        Try
            ' The loop does not stop at a match, so if two drop-downs share a name the last one is
            ' used. If none matches, cmb keeps its previous value.
            For Each cmb1 As BO.DropDown In dropDowns
                If cmb1.name = cmbDropDowns.SelectedItem Then
                    cmb = cmb1
                End If
            Next

            lstItems.DataSource = cmb.items

        Catch ex As Exception
            Dim msg As String = Nothing
            ' Appends each message in the inner-exception chain with no separator, e.g. outer "A"
            ' and inner "B" give "AB".
            Do While ex IsNot Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error getting drop down items for this entity: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnNewItem_Click(sender As Object, e As EventArgs) Handles btnNewItem.Click
        Try
            cmb.AddItem(txtNewItem.Text)
            lstItems.DataSource = cmb.items
            txtNewItem.Text = ""
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While ex IsNot Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error adding new drop down item: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnDeleteItem_Click(sender As Object, e As EventArgs) Handles btnDeleteItem.Click
        Try
            cmb.RemoveItem(lstItems.SelectedItem)
            lstItems.DataSource = cmb.items
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While ex IsNot Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error removing drop down item: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnArrowUp_Click(sender As Object, e As EventArgs) Handles btnArrowUp.Click
        ' Index 0 is already at the top and -1 means nothing is selected, so both are skipped.
        If lstItems.SelectedIndex > 0 Then
            ' The index is kept so the moved item can be reselected after rebinding, e.g. moving
            ' index 3 up selects index 2.
            Dim i = lstItems.SelectedIndex
            Try
                cmb.MoveItemUp(lstItems.SelectedIndex)
                lstItems.DataSource = cmb.items
                lstItems.SelectedIndex = i - 1
            Catch ex As Exception
                Dim msg As String = Nothing
                Do While ex IsNot Nothing
                    msg &= ex.Message
                    ex = ex.InnerException
                Loop
                MsgBox("Error changing drop down item order: " & msg, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

    Private Sub btnArrowDown_Click(sender As Object, e As EventArgs) Handles btnArrowDown.Click
        ' This excludes the bottom item and the no-selection value of -1.
        If lstItems.SelectedIndex > -1 And lstItems.SelectedIndex < lstItems.Items.Count - 1 Then
            ' With 5 items, index 3 moves to 4 and index 4 is never moved.
            Dim i = lstItems.SelectedIndex
            Try
                cmb.MoveItemDown(lstItems.SelectedIndex)
                lstItems.DataSource = cmb.items
                lstItems.SelectedIndex = i + 1
            Catch ex As Exception
                Dim msg As String = Nothing
                Do While ex IsNot Nothing
                    msg &= ex.Message
                    ex = ex.InnerException
                Loop
                MsgBox("Error changing drop down item order: " & msg, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

    Private Sub txtNewItem_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNewItem.KeyPress
        Try
            ' Enter adds the typed text as if btnNewItem were clicked, and marking it handled
            ' keeps the key out of the text box.
            If e.KeyChar = ControlChars.Cr Then
                e.Handled = True
                btnNewItem_Click(sender, New EventArgs)
            Else
                e.Handled = False
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
End Class
