Imports System.Reflection
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>Edit > Drop Down Lists: the lists and their items through the editor's own controls, read
''' back from the form, the database and the property page's drop-down.</summary>
Public Class DropDownJobTests

    ''' <summary>A project whose Capability has two drop-down properties (cmbOwner holding "Ann") and
    ''' one item; MainForm shown and the editor opened from its Edit menu.</summary>
    Private Shared Function Open(ByRef cn As String) As DropDownEditor
        cn = TestApp.OpenProject(True, "Capability")
        Dim schema As New Schema(cn)
        schema.AddProperty("Capability", "cmbStatus")
        schema.AddProperty("Capability", "cmbOwner")
        ' cmbOwner is given one item before the editor opens, so the editor has a non-empty list
        ' to show first.
        Call New DropDownList(cn).Single(Function(d) d.name = "cmbOwner").AddItem("Ann")
        TestApp.AddItems(cn, "Capability", "1")
        ' The main form stays open in Main.frm; the Edit menu item opens the editor without a
        ' modal loop.
        TestApp.ShowMainForm().DropDownListsToolStripMenuItem.PerformClick()
        Return Application.OpenForms.OfType(Of DropDownEditor).Single()
    End Function

    Private Shared Function Items(ByVal dd As DropDownEditor) As List(Of String)
        Return dd.lstItems.Items.Cast(Of String).ToList()
    End Function

    <Fact>
    Public Sub OpensOnTheFirstListAndShowsTheChosenOne()
        Dim cn As String = Nothing
        Dim dd = Open(cn)
        Try
            ' The combo lists cmbOwner before cmbStatus, although cmbStatus was added first, and
            ' opens on cmbOwner with its item Ann.
            Assert.Equal({"cmbOwner", "cmbStatus"}, dd.cmbDropDowns.Items.Cast(Of String))
            Assert.Equal({"Ann"}, Items(dd))
            dd.cmbDropDowns.SelectedItem = "cmbStatus"
            Assert.Empty(Items(dd))
        Finally
            dd.Dispose()
            ' Main.frm is disposed too, so the next test's Single lookup finds only its own forms.
            Main.frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ItemsAddDeleteAndMoveAreStoredAndOfferedInOrderOnThePage()
        Dim cn As String = Nothing
        Dim dd = Open(cn)
        Try
            dd.cmbDropDowns.SelectedItem = "cmbStatus"
            For Each item In {"Alpha", "Gamma", "Zeta"}
                dd.txtNewItem.Text = item
                ' Each add through the button raises no message box.
                Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() dd.btnNewItem.PerformClick()))
            Next
            dd.txtNewItem.Text = "Beta"
            ' OnKeyPress is protected, so reflection invokes it with Enter (character 13). That
            ' adds "Beta" and clears the text box, just as the button does.
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dd.txtNewItem, {New KeyPressEventArgs(ChrW(13))})
            Assert.Equal({"Alpha", "Gamma", "Zeta", "Beta"}, Items(dd))
            Assert.Equal("", dd.txtNewItem.Text)
            dd.txtNewItem.Text = "Beta"
            ' A duplicate is reported to the user by message box instead of reaching the list.
            Assert.Equal({"Error adding new drop down item: 'Beta' is already in the list."}, Dialogs.Answering(DialogResult.OK, Sub() dd.btnNewItem.PerformClick()))

            dd.lstItems.SelectedItem = "Zeta"
            dd.btnDeleteItem.PerformClick()
            dd.lstItems.SelectedItem = "Gamma"
            ' After Zeta is deleted the list is Alpha, Gamma, Beta. Moving Gamma up gives Gamma,
            ' Alpha, Beta, and the selection follows the moved item.
            dd.btnArrowUp.PerformClick()
            Assert.Equal("Gamma", dd.lstItems.SelectedItem)
            dd.lstItems.SelectedItem = "Alpha"
            ' Moving Alpha down then gives Gamma, Beta, Alpha.
            dd.btnArrowDown.PerformClick()
            Assert.Equal("Alpha", dd.lstItems.SelectedItem)
            Dim order = {"Gamma", "Beta", "Alpha"}
            Assert.Equal(order, Items(dd))
            ' The database holds the same order as the editor.
            Assert.Equal(order, New DropDownList(cn).Single(Function(d) d.name = "cmbStatus").items)

            Dim tree = Main.frm.treeCapability
            ' Selecting the Capability item's tree node builds its property page, whose cmbStatus
            ' combo is read below.
            tree.SelectedNode = tree.Nodes(0).Nodes(0).Nodes(0)
            Dim cmb = CType(Main.frm.SplitContainer2.Panel1.Controls("cmbStatus"), ComboBox)
            ' The page offers a blank entry and then the list in its stored order.
            Assert.Equal({"", "Gamma", "Beta", "Alpha"}, cmb.Items.Cast(Of String))
        Finally
            dd.Dispose()
            Main.frm.Dispose()
        End Try
    End Sub

End Class
