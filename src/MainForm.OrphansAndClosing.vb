' Handles part of the main form: exporting the SQL and orphan grids to Excel, choosing a parent
' category and up to four child relations for an orphan query, and closing the form. For SQL
' Server projects, closing is a two-step handshake with a poll thread: the first close attempt is
' cancelled, and CloseMainForm later closes the form on the UI thread. The nested NoWheelComboBox
' keeps its selection when the mouse wheel turns over it. The delegate types let work from other
' threads run on the UI thread through Invoke.
Imports OCDb.BO
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region

#Region " Reporting "
#Region " SQL "
    ''' <summary>
    ''' Exports whatever rows dgvSQL currently shows to the file picked in dlgSaveExcel.
    ''' </summary>
    Private Sub btnExcelSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcelSQL.Click
        ' The export object is created before the dialog, so Release is also called when the user
        ' cancels or the save fails. HideAlerts runs first on cancel.
        Dim excelx As New ExcelExport(dgvSQL)
        Try
            If dlgSaveExcel.ShowDialog = DialogResult.OK Then
                excelx.SaveAs(dlgSaveExcel.FileName)
            Else
                excelx.HideAlerts()
            End If
        Catch ex As Exception
            MsgBox("Error saving Excel file: " & ex.Message, MsgBoxStyle.Critical, "Error")
        Finally
            excelx.Release()
        End Try
    End Sub
#End Region

#Region " Orphan "
    ''' <summary>
    ''' Loads the parent list only on the first drop-down; later drop-downs keep that DataSource. If
    ''' the assignment throws, DataSource stays Nothing, so the next drop-down tries again.
    ''' </summary>
    Private Sub cmbParent_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbParent.DropDown
        If cmbParent.DataSource IsNot Nothing Then Exit Sub
        Try
            cmbParent.DataSource = schema.categories
        Catch ex As Exception
            MsgBox("Error getting categories: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the four child combos with the values, not the keys, of the selected parent's relation
    ''' dictionary. For relations {"a":"X","b":"Y"}, cmbChild1 gets [X, Y] and children 2 to 4 get
    ''' ["", X, Y], so only the first child can't be left blank. Each combo gets its own list, so
    ''' binding one list to several combos doesn't tie their selections together.
    ''' </summary>
    Private Sub cmbParent_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbParent.SelectedValueChanged
        Dim categoryRelations As Dictionary(Of String, String)
        Dim children1 As List(Of String) = New List(Of String)
        Dim children2 As List(Of String) = New List(Of String)
        Dim children3 As List(Of String) = New List(Of String)
        Dim children4 As List(Of String) = New List(Of String)

        Try
            ' Item throws when the selected category has no relations entry; the catch then leaves
            ' the child combos with their previous lists.
            categoryRelations = schema.relations.Item(CStr(cmbParent.SelectedValue))
            children2.Add("")
            children3.Add("")
            children4.Add("")

            For Each thisKey As String In categoryRelations.Keys
                children1.Add(categoryRelations(thisKey))
                children2.Add(categoryRelations(thisKey))
                children3.Add(categoryRelations(thisKey))
                children4.Add(categoryRelations(thisKey))
            Next

            cmbChild1.DataSource = children1
            cmbChild2.DataSource = children2
            cmbChild3.DataSource = children3
            cmbChild4.DataSource = children4

        Catch ex As Exception
            MsgBox("Error adding relationships: " & ex.Message, MsgBoxStyle.Critical, "Error")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Runs the orphan query for the selected parent and children; radShowOrphansOnly only decides
    ''' the final True/False argument.
    ''' </summary>
    Private Sub btnOrphans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOrphans.Click
        Dim orphanResults As DataTable
        Dim child2 As String = ""
        Dim child3 As String = ""
        Dim child4 As String = ""

        Try
            If cmbParent.SelectedValue Is Nothing Then
                MsgBox("You must select a category.", MsgBoxStyle.Information, "SQL Error")
                Exit Sub
            End If

            ' A missing selection and the blank first entry both reach orphanQuery as an empty
            ' string.
            child2 = CStr(IIf(cmbChild2.SelectedValue = Nothing, "", cmbChild2.SelectedValue))
            child3 = CStr(IIf(cmbChild3.SelectedValue = Nothing, "", cmbChild3.SelectedValue))
            child4 = CStr(IIf(cmbChild4.SelectedValue = Nothing, "", cmbChild4.SelectedValue))

            Try
                If radShowOrphansOnly.Checked = True Then
                    ' cmbChild1 has no blank entry, so its value is passed without mapping to an
                    ' empty string.
                    orphanResults = thisDb.orphanQuery(CStr(cmbParent.SelectedValue), CType(cmbChild1.SelectedValue, String), child2, child3, child4, True)
                Else
                    orphanResults = thisDb.orphanQuery(CStr(cmbParent.SelectedValue), CType(cmbChild1.SelectedValue, String), child2, child3, child4, False)
                End If
                With dgvOrphans
                    ' When the query returns Nothing, the grid keeps its earlier results, and the
                    ' loop below still reformats those columns.
                    If orphanResults IsNot Nothing Then .DataSource = orphanResults
                    For i As Integer = 0 To dgvOrphans.Columns.Count - 1
                        .Columns(i).Resizable = DataGridViewTriState.True
                        .Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                        .Columns(i).ReadOnly = True
                    Next
                End With

            Catch ex As Exception
                ' Failures while querying or binding are reported here as database errors; the
                ' outer handler only sees failures from reading the optional child values.
                MsgBox("Error: Unable to complete orphan query: " & ex.Message, MsgBoxStyle.Exclamation, "Database Error")
                GoTo endFunction
            End Try
endFunction:
        Catch ex As Exception
            MsgBox("Error running orphan query: " & ex.Message, MsgBoxStyle.Critical, "Error")

        End Try
    End Sub

    ''' <summary>
    ''' Same save, cancel and release sequence as the SQL export, applied to dgvOrphans.
    ''' </summary>
    Private Sub btnExcelOrphans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcelOrphans.Click
        Dim excelx As New ExcelExport(dgvOrphans)
        Try
            If dlgSaveExcel.ShowDialog = DialogResult.OK Then
                excelx.SaveAs(dlgSaveExcel.FileName)
            Else
                excelx.HideAlerts()
            End If
        Catch ex As Exception
            MsgBox("Error saving Excel file: " & ex.Message, MsgBoxStyle.Critical, "Error")
        Finally
            excelx.Release()
        End Try
    End Sub

#End Region

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only SQL Server projects wait; other database types close at once.
        If Main.frmProjectSelect.projectName.dbType = "SQLServer" Then
            closePollThread = True

            ' The first close only signals the poll thread and is cancelled, with a wait cursor
            ' shown. CloseMainForm sets safeToCloseMainForm and calls Close again, and that second
            ' pass goes through.
            If Not safeToCloseMainForm Then
                'wait for poll thread to exit
                e.Cancel = True
                Me.Cursor = Cursors.WaitCursor
            End If
        End If
    End Sub

    ''' <summary>
    ''' A ComboBox whose selection the mouse wheel can't change.
    ''' </summary>
    Public Class NoWheelComboBox
        Inherits ComboBox

        Private _selectedIndex As Integer = 0
        Private _onMouseWheel As Boolean = False

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)

            _onMouseWheel = True
            _selectedIndex = Me.SelectedIndex

            ' Base handling sees a wheel event with zero rotation, and the saved index lets
            ' OnSelectedIndexChanged undo any change the wheel still makes.
            Dim mEvent As New MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, Delta:=0)
            MyBase.OnMouseWheel(mEvent)
            ' The flag is cleared once this wheel message is handled, so a turn that changed
            ' nothing does not revert the next selection.
            BeginInvoke(New MethodInvoker(Sub() _onMouseWheel = False))

        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)

            ' A wheel-caused change is reverted. Setting SelectedIndex re-enters this method while
            ' the flag is still set; the indexes now match, so the flag is cleared and the base is
            ' skipped. Neither the wheel change nor the revert raises SelectedIndexChanged.
            If _onMouseWheel Then
                If Me.SelectedIndex <> _selectedIndex Then
                    Me.SelectedIndex = _selectedIndex
                End If
                _onMouseWheel = False
            Else
                MyBase.OnSelectedIndexChanged(e)
            End If

        End Sub

    End Class

#Region " Multithreaded Methods "
    Delegate Sub CloseMainFormDelegate()
    ''' <summary>
    ''' Invoke runs this on the UI thread and blocks the calling thread until it finishes. The flag
    ''' must be set before Close so that FormClosing lets the close through.
    ''' </summary>
    Private Sub CloseMainForm()
        If Me.InvokeRequired = True Then
            Me.Invoke(New CloseMainFormDelegate(AddressOf CloseMainForm))
        Else
            safeToCloseMainForm = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Tree-node delegate types; like CloseMainFormDelegate, each can wrap a method passed to
    ''' Invoke so that it runs on the UI thread.
    ''' </summary>
    Private Delegate Sub AddNodesDelegate(ByVal topNode As TreeNode, ByVal newNode As TreeNode)

    Private Delegate Sub RemoveNodesDelegate(ByVal topNode As TreeNode)

    Private Delegate Sub MoveNodeDelegate(ByRef childNode As TreeNode, ByRef newparentNode As TreeNode)

    Private Delegate Sub AddNewNodeDelegate(topNode As TreeNode, parentNumber As String, newNode As TreeNode)
    Private Delegate Sub InsertNodeDelegate(ByRef topNode As TreeNode, ByRef newNode As TreeNode, ByVal position As Integer)
    Private Delegate Sub RemoveNodeDelegate(ByRef thisNode As TreeNode, ByRef entities As ListEntity)
    Private Delegate Sub UpdateNodeDelegate(ByVal thisNode As TreeNode, ByVal properties As Dictionary(Of String, Object), ByVal topNode As TreeNode, ByVal parents As List(Of String()))
    Private Delegate Sub ChangeNodeIconDelegate(thisNode As TreeNode)

#End Region
#End Region

End Class
