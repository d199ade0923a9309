Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.mnuAddNode = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.txtEditEntities = New System.Windows.Forms.ToolStripTextBox()
        Me.addNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.deleteNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.unlinkNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.renumberNode = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.txtShowDiagrams = New System.Windows.Forms.ToolStripTextBox()
        Me.showFFBDDiagram = New System.Windows.Forms.ToolStripMenuItem()
        Me.showHierarchyDiagram = New System.Windows.Forms.ToolStripMenuItem()
        Me.showConnectionsDiagram = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.unlockFFBD = New System.Windows.Forms.ToolStripMenuItem()
        Me.unlockInterface = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.txtRefresh = New System.Windows.Forms.ToolStripTextBox()
        Me.refreshTreeCapability = New System.Windows.Forms.ToolStripMenuItem()
        Me.treeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.NetworkExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OCDbPreferencesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SchemaEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DropDownListsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowUIDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateSystemRequirementNumbersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateBaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReviewBaselineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateAllocatedBaselineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.treeCapability = New System.Windows.Forms.TreeView()
        Me.TabProperties = New System.Windows.Forms.TabControl()
        Me.propertyPage = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.pnlRel = New System.Windows.Forms.Panel()
        Me.txtRelDescription = New System.Windows.Forms.TextBox()
        Me.ToolTipLeft = New System.Windows.Forms.Label()
        Me.pnlChoice = New System.Windows.Forms.Panel()
        Me.txtChoiceDescription = New System.Windows.Forms.TextBox()
        Me.ToolTipRight = New System.Windows.Forms.Label()
        Me.tabSearch = New System.Windows.Forms.TabPage()
        Me.pnlSearch = New System.Windows.Forms.SplitContainer()
        Me.btnExcelSearch = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSearchTerm = New System.Windows.Forms.TextBox()
        Me.dgvSearch = New System.Windows.Forms.DataGridView()
        Me.tabSQL = New System.Windows.Forms.TabPage()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.btnExcelSQL = New System.Windows.Forms.Button()
        Me.lblSQL = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtOrderBy = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnSQL = New System.Windows.Forms.Button()
        Me.txtCriteria = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lstFields = New System.Windows.Forms.ListBox()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dgvSQL = New System.Windows.Forms.DataGridView()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbChild1 = New System.Windows.Forms.ComboBox()
        Me.cmbParent = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dgvOrphans = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmbChild4 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbChild3 = New System.Windows.Forms.ComboBox()
        Me.cmbChild2 = New System.Windows.Forms.ComboBox()
        Me.btnOrphans = New System.Windows.Forms.Button()
        Me.btnExcelOrphans = New System.Windows.Forms.Button()
        Me.radShowAll = New System.Windows.Forms.RadioButton()
        Me.radShowOrphansOnly = New System.Windows.Forms.RadioButton()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.dlgSaveExcel = New System.Windows.Forms.SaveFileDialog()
        Me.dlgDiagramFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.mnuAddNode.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabProperties.SuspendLayout()
        Me.propertyPage.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.tabSearch.SuspendLayout()
        Me.pnlSearch.Panel1.SuspendLayout()
        Me.pnlSearch.Panel2.SuspendLayout()
        Me.pnlSearch.SuspendLayout()
        CType(Me.dgvSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSQL.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        CType(Me.dgvSQL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        CType(Me.dgvOrphans, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuAddNode
        '
        Me.mnuAddNode.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuAddNode.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txtEditEntities, Me.addNode, Me.deleteNode, Me.unlinkNode, Me.renumberNode, Me.ToolStripSeparator1, Me.txtShowDiagrams, Me.showFFBDDiagram, Me.showHierarchyDiagram, Me.showConnectionsDiagram, Me.ToolStripSeparator5, Me.unlockFFBD, Me.unlockInterface, Me.ToolStripSeparator2, Me.txtRefresh, Me.refreshTreeCapability})
        Me.mnuAddNode.Name = "mnuAddNode"
        Me.mnuAddNode.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.mnuAddNode.Size = New System.Drawing.Size(222, 418)
        '
        'txtEditEntities
        '
        Me.txtEditEntities.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEditEntities.Name = "txtEditEntities"
        Me.txtEditEntities.ReadOnly = True
        Me.txtEditEntities.Size = New System.Drawing.Size(100, 30)
        Me.txtEditEntities.Text = "Edit Entities"
        Me.txtEditEntities.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'addNode
        '
        Me.addNode.Name = "addNode"
        Me.addNode.Size = New System.Drawing.Size(221, 30)
        Me.addNode.Text = "Add Node"
        Me.addNode.ToolTipText = "Add a new node to this group"
        '
        'deleteNode
        '
        Me.deleteNode.Name = "deleteNode"
        Me.deleteNode.Size = New System.Drawing.Size(221, 30)
        Me.deleteNode.Text = "Delete Node"
        '
        'unlinkNode
        '
        Me.unlinkNode.Name = "unlinkNode"
        Me.unlinkNode.Size = New System.Drawing.Size(221, 30)
        Me.unlinkNode.Text = "Unlink Node"
        '
        'renumberNode
        '
        Me.renumberNode.Name = "renumberNode"
        Me.renumberNode.Size = New System.Drawing.Size(221, 30)
        Me.renumberNode.Text = "Re-number Node"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(218, 6)
        '
        'txtShowDiagrams
        '
        Me.txtShowDiagrams.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.txtShowDiagrams.Name = "txtShowDiagrams"
        Me.txtShowDiagrams.Size = New System.Drawing.Size(100, 30)
        Me.txtShowDiagrams.Text = "Show Diagram"
        '
        'showFFBDDiagram
        '
        Me.showFFBDDiagram.Name = "showFFBDDiagram"
        Me.showFFBDDiagram.Size = New System.Drawing.Size(221, 30)
        Me.showFFBDDiagram.Text = "Show FFBD"
        '
        'showHierarchyDiagram
        '
        Me.showHierarchyDiagram.Name = "showHierarchyDiagram"
        Me.showHierarchyDiagram.Size = New System.Drawing.Size(221, 30)
        Me.showHierarchyDiagram.Text = "Show Hierarchy"
        '
        'showConnectionsDiagram
        '
        Me.showConnectionsDiagram.Name = "showConnectionsDiagram"
        Me.showConnectionsDiagram.Size = New System.Drawing.Size(221, 30)
        Me.showConnectionsDiagram.Text = "Show Interfaces"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(218, 6)
        '
        'unlockFFBD
        '
        Me.unlockFFBD.Name = "unlockFFBD"
        Me.unlockFFBD.Size = New System.Drawing.Size(221, 30)
        Me.unlockFFBD.Text = "Unlock FFBD"
        '
        'unlockInterface
        '
        Me.unlockInterface.Name = "unlockInterface"
        Me.unlockInterface.Size = New System.Drawing.Size(221, 30)
        Me.unlockInterface.Text = "Unlock Interface"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(218, 6)
        '
        'txtRefresh
        '
        Me.txtRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.txtRefresh.Name = "txtRefresh"
        Me.txtRefresh.Size = New System.Drawing.Size(100, 30)
        Me.txtRefresh.Text = "Refresh"
        '
        'refreshTreeCapability
        '
        Me.refreshTreeCapability.Name = "refreshTreeCapability"
        Me.refreshTreeCapability.Size = New System.Drawing.Size(221, 30)
        Me.refreshTreeCapability.Text = "Refresh Tree"
        '
        'treeImageList
        '
        Me.treeImageList.ImageStream = CType(resources.GetObject("treeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.treeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.treeImageList.Images.SetKeyName(0, "folder_closed.gif")
        Me.treeImageList.Images.SetKeyName(1, "folder_open.gif")
        Me.treeImageList.Images.SetKeyName(2, "document.gif")
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.RegisterToolStripMenuItem, Me.ToolsToolStripMenuItem1, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(9, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1815, 33)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator3, Me.ExitToolStripMenuItem, Me.ToolStripSeparator4, Me.NetworkExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(50, 29)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(192, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(195, 30)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(192, 6)
        '
        'NetworkExitToolStripMenuItem
        '
        Me.NetworkExitToolStripMenuItem.Name = "NetworkExitToolStripMenuItem"
        Me.NetworkExitToolStripMenuItem.Size = New System.Drawing.Size(195, 30)
        Me.NetworkExitToolStripMenuItem.Text = "Network exit"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OCDbPreferencesToolStripMenuItem, Me.SchemaEditorToolStripMenuItem, Me.DropDownListsToolStripMenuItem, Me.ShowUIDToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(54, 29)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'OCDbPreferencesToolStripMenuItem
        '
        Me.OCDbPreferencesToolStripMenuItem.Name = "OCDbPreferencesToolStripMenuItem"
        Me.OCDbPreferencesToolStripMenuItem.Size = New System.Drawing.Size(228, 30)
        Me.OCDbPreferencesToolStripMenuItem.Text = "Preferences"
        '
        'SchemaEditorToolStripMenuItem
        '
        Me.SchemaEditorToolStripMenuItem.Name = "SchemaEditorToolStripMenuItem"
        Me.SchemaEditorToolStripMenuItem.Size = New System.Drawing.Size(228, 30)
        Me.SchemaEditorToolStripMenuItem.Text = "Schema Editor"
        '
        'DropDownListsToolStripMenuItem
        '
        Me.DropDownListsToolStripMenuItem.Name = "DropDownListsToolStripMenuItem"
        Me.DropDownListsToolStripMenuItem.Size = New System.Drawing.Size(228, 30)
        Me.DropDownListsToolStripMenuItem.Text = "Drop Down Lists"
        '
        'ShowUIDToolStripMenuItem
        '
        Me.ShowUIDToolStripMenuItem.CheckOnClick = True
        Me.ShowUIDToolStripMenuItem.Name = "ShowUIDToolStripMenuItem"
        Me.ShowUIDToolStripMenuItem.Size = New System.Drawing.Size(228, 30)
        Me.ShowUIDToolStripMenuItem.Text = "Show UID"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpdateSystemRequirementNumbersToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(65, 29)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        Me.ToolsToolStripMenuItem.Visible = False
        '
        'UpdateSystemRequirementNumbersToolStripMenuItem
        '
        Me.UpdateSystemRequirementNumbersToolStripMenuItem.Name = "UpdateSystemRequirementNumbersToolStripMenuItem"
        Me.UpdateSystemRequirementNumbersToolStripMenuItem.Size = New System.Drawing.Size(399, 30)
        Me.UpdateSystemRequirementNumbersToolStripMenuItem.Text = "Update System Requirement Numbers"
        Me.UpdateSystemRequirementNumbersToolStripMenuItem.Visible = False
        '
        'RegisterToolStripMenuItem
        '
        Me.RegisterToolStripMenuItem.Name = "RegisterToolStripMenuItem"
        Me.RegisterToolStripMenuItem.Size = New System.Drawing.Size(87, 29)
        Me.RegisterToolStripMenuItem.Text = "Register"
        '
        'ToolsToolStripMenuItem1
        '
        Me.ToolsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateBaToolStripMenuItem, Me.ReviewBaselineToolStripMenuItem, Me.CreateAllocatedBaselineToolStripMenuItem})
        Me.ToolsToolStripMenuItem1.Name = "ToolsToolStripMenuItem1"
        Me.ToolsToolStripMenuItem1.Size = New System.Drawing.Size(65, 29)
        Me.ToolsToolStripMenuItem1.Text = "Tools"
        '
        'CreateBaToolStripMenuItem
        '
        Me.CreateBaToolStripMenuItem.Name = "CreateBaToolStripMenuItem"
        Me.CreateBaToolStripMenuItem.Size = New System.Drawing.Size(293, 30)
        Me.CreateBaToolStripMenuItem.Text = "Create Baseline"
        '
        'ReviewBaselineToolStripMenuItem
        '
        Me.ReviewBaselineToolStripMenuItem.Name = "ReviewBaselineToolStripMenuItem"
        Me.ReviewBaselineToolStripMenuItem.Size = New System.Drawing.Size(293, 30)
        Me.ReviewBaselineToolStripMenuItem.Text = "Review Baseline"
        '
        'CreateAllocatedBaselineToolStripMenuItem
        '
        Me.CreateAllocatedBaselineToolStripMenuItem.Name = "CreateAllocatedBaselineToolStripMenuItem"
        Me.CreateAllocatedBaselineToolStripMenuItem.Size = New System.Drawing.Size(293, 30)
        Me.CreateAllocatedBaselineToolStripMenuItem.Text = "Create Allocated Baseline"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.IndexToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(61, 29)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(303, 30)
        Me.ContentsToolStripMenuItem.Text = "Contents"
        '
        'IndexToolStripMenuItem
        '
        Me.IndexToolStripMenuItem.Name = "IndexToolStripMenuItem"
        Me.IndexToolStripMenuItem.Size = New System.Drawing.Size(303, 30)
        Me.IndexToolStripMenuItem.Text = "Index"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(303, 30)
        Me.AboutToolStripMenuItem.Text = "About Capability Architect"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.SplitContainer1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.MenuStrip1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1815, 887)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(4, 38)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.AutoScroll = True
        Me.SplitContainer1.Panel1.Controls.Add(Me.treeCapability)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabProperties)
        Me.SplitContainer1.Size = New System.Drawing.Size(1807, 844)
        Me.SplitContainer1.SplitterDistance = 295
        Me.SplitContainer1.SplitterWidth = 6
        Me.SplitContainer1.TabIndex = 3
        '
        'treeCapability
        '
        Me.treeCapability.AllowDrop = True
        Me.treeCapability.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeCapability.HotTracking = True
        Me.treeCapability.Location = New System.Drawing.Point(0, 0)
        Me.treeCapability.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.treeCapability.Name = "treeCapability"
        Me.treeCapability.Size = New System.Drawing.Size(295, 844)
        Me.treeCapability.TabIndex = 0
        '
        'TabProperties
        '
        Me.TabProperties.Controls.Add(Me.propertyPage)
        Me.TabProperties.Controls.Add(Me.tabSearch)
        Me.TabProperties.Controls.Add(Me.tabSQL)
        Me.TabProperties.Controls.Add(Me.TabPage1)
        Me.TabProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabProperties.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabProperties.Location = New System.Drawing.Point(0, 0)
        Me.TabProperties.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabProperties.Name = "TabProperties"
        Me.TabProperties.SelectedIndex = 0
        Me.TabProperties.Size = New System.Drawing.Size(1506, 844)
        Me.TabProperties.TabIndex = 0
        '
        'propertyPage
        '
        Me.propertyPage.BackColor = System.Drawing.Color.Transparent
        Me.propertyPage.Controls.Add(Me.SplitContainer2)
        Me.propertyPage.Location = New System.Drawing.Point(4, 35)
        Me.propertyPage.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.propertyPage.Name = "propertyPage"
        Me.propertyPage.Size = New System.Drawing.Size(1498, 805)
        Me.propertyPage.TabIndex = 0
        Me.propertyPage.Text = "Properties"
        Me.propertyPage.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.AutoScroll = True
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.Transparent
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(1498, 805)
        Me.SplitContainer2.SplitterDistance = 586
        Me.SplitContainer2.SplitterWidth = 6
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.AutoScroll = True
        Me.SplitContainer3.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainer3.Panel1.Controls.Add(Me.pnlRel)
        Me.SplitContainer3.Panel1.Controls.Add(Me.txtRelDescription)
        Me.SplitContainer3.Panel1.Controls.Add(Me.ToolTipLeft)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.AutoScroll = True
        Me.SplitContainer3.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer3.Panel2.Controls.Add(Me.pnlChoice)
        Me.SplitContainer3.Panel2.Controls.Add(Me.txtChoiceDescription)
        Me.SplitContainer3.Panel2.Controls.Add(Me.ToolTipRight)
        Me.SplitContainer3.Size = New System.Drawing.Size(1498, 213)
        Me.SplitContainer3.SplitterDistance = 750
        Me.SplitContainer3.SplitterWidth = 6
        Me.SplitContainer3.TabIndex = 0
        '
        'pnlRel
        '
        Me.pnlRel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRel.Location = New System.Drawing.Point(0, 0)
        Me.pnlRel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.pnlRel.Name = "pnlRel"
        Me.pnlRel.Size = New System.Drawing.Size(750, 139)
        Me.pnlRel.TabIndex = 4
        '
        'txtRelDescription
        '
        Me.txtRelDescription.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtRelDescription.Location = New System.Drawing.Point(0, 139)
        Me.txtRelDescription.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtRelDescription.Multiline = True
        Me.txtRelDescription.Name = "txtRelDescription"
        Me.txtRelDescription.Size = New System.Drawing.Size(750, 74)
        Me.txtRelDescription.TabIndex = 3
        '
        'ToolTipLeft
        '
        Me.ToolTipLeft.AutoSize = True
        Me.ToolTipLeft.BackColor = System.Drawing.Color.Khaki
        Me.ToolTipLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolTipLeft.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolTipLeft.Location = New System.Drawing.Point(414, 14)
        Me.ToolTipLeft.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ToolTipLeft.Name = "ToolTipLeft"
        Me.ToolTipLeft.Size = New System.Drawing.Size(178, 38)
        Me.ToolTipLeft.TabIndex = 0
        Me.ToolTipLeft.Text = "Double-Click to delete " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the selected relationship"
        Me.ToolTipLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTipLeft.UseMnemonic = False
        Me.ToolTipLeft.Visible = False
        '
        'pnlChoice
        '
        Me.pnlChoice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChoice.Location = New System.Drawing.Point(0, 0)
        Me.pnlChoice.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.pnlChoice.Name = "pnlChoice"
        Me.pnlChoice.Size = New System.Drawing.Size(742, 139)
        Me.pnlChoice.TabIndex = 3
        '
        'txtChoiceDescription
        '
        Me.txtChoiceDescription.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtChoiceDescription.Location = New System.Drawing.Point(0, 139)
        Me.txtChoiceDescription.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtChoiceDescription.Multiline = True
        Me.txtChoiceDescription.Name = "txtChoiceDescription"
        Me.txtChoiceDescription.Size = New System.Drawing.Size(742, 74)
        Me.txtChoiceDescription.TabIndex = 2
        '
        'ToolTipRight
        '
        Me.ToolTipRight.AutoSize = True
        Me.ToolTipRight.BackColor = System.Drawing.Color.Khaki
        Me.ToolTipRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolTipRight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolTipRight.Location = New System.Drawing.Point(388, 14)
        Me.ToolTipRight.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ToolTipRight.Name = "ToolTipRight"
        Me.ToolTipRight.Size = New System.Drawing.Size(178, 38)
        Me.ToolTipRight.TabIndex = 1
        Me.ToolTipRight.Text = "Double-Click to add " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the selected relationship"
        Me.ToolTipRight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTipRight.Visible = False
        '
        'tabSearch
        '
        Me.tabSearch.Controls.Add(Me.pnlSearch)
        Me.tabSearch.Location = New System.Drawing.Point(4, 35)
        Me.tabSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabSearch.Name = "tabSearch"
        Me.tabSearch.Size = New System.Drawing.Size(1498, 805)
        Me.tabSearch.TabIndex = 2
        Me.tabSearch.Text = "Search"
        Me.tabSearch.UseVisualStyleBackColor = True
        '
        'pnlSearch
        '
        Me.pnlSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSearch.Location = New System.Drawing.Point(0, 0)
        Me.pnlSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'pnlSearch.Panel1
        '
        Me.pnlSearch.Panel1.Controls.Add(Me.btnExcelSearch)
        Me.pnlSearch.Panel1.Controls.Add(Me.btnSearch)
        Me.pnlSearch.Panel1.Controls.Add(Me.Label1)
        Me.pnlSearch.Panel1.Controls.Add(Me.txtSearchTerm)
        '
        'pnlSearch.Panel2
        '
        Me.pnlSearch.Panel2.Controls.Add(Me.dgvSearch)
        Me.pnlSearch.Size = New System.Drawing.Size(1498, 805)
        Me.pnlSearch.SplitterDistance = 115
        Me.pnlSearch.SplitterWidth = 6
        Me.pnlSearch.TabIndex = 0
        '
        'btnExcelSearch
        '
        Me.btnExcelSearch.BackgroundImage = My.Resources.Resources.excel_icon_2
        Me.btnExcelSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.HelpProvider1.SetHelpString(Me.btnExcelSearch, "Export to Excel")
        Me.btnExcelSearch.Location = New System.Drawing.Point(1190, 26)
        Me.btnExcelSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnExcelSearch.Name = "btnExcelSearch"
        Me.HelpProvider1.SetShowHelp(Me.btnExcelSearch, True)
        Me.btnExcelSearch.Size = New System.Drawing.Size(78, 78)
        Me.btnExcelSearch.TabIndex = 14
        Me.btnExcelSearch.UseVisualStyleBackColor = True
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(896, 42)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(144, 46)
        Me.btnSearch.TabIndex = 4
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(58, 54)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(147, 26)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Search Term:"
        '
        'txtSearchTerm
        '
        Me.txtSearchTerm.Location = New System.Drawing.Point(260, 49)
        Me.txtSearchTerm.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSearchTerm.Name = "txtSearchTerm"
        Me.txtSearchTerm.Size = New System.Drawing.Size(554, 33)
        Me.txtSearchTerm.TabIndex = 2
        '
        'dgvSearch
        '
        Me.dgvSearch.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSearch.Location = New System.Drawing.Point(0, 0)
        Me.dgvSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvSearch.Name = "dgvSearch"
        Me.dgvSearch.Size = New System.Drawing.Size(1498, 684)
        Me.dgvSearch.TabIndex = 3
        '
        'tabSQL
        '
        Me.tabSQL.Controls.Add(Me.SplitContainer4)
        Me.tabSQL.Location = New System.Drawing.Point(4, 35)
        Me.tabSQL.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabSQL.Name = "tabSQL"
        Me.tabSQL.Size = New System.Drawing.Size(1498, 805)
        Me.tabSQL.TabIndex = 3
        Me.tabSQL.Text = "SQL Query"
        Me.tabSQL.UseVisualStyleBackColor = True
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.btnExcelSQL)
        Me.SplitContainer4.Panel1.Controls.Add(Me.lblSQL)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label6)
        Me.SplitContainer4.Panel1.Controls.Add(Me.txtOrderBy)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer4.Panel1.Controls.Add(Me.btnSQL)
        Me.SplitContainer4.Panel1.Controls.Add(Me.txtCriteria)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer4.Panel1.Controls.Add(Me.lstFields)
        Me.SplitContainer4.Panel1.Controls.Add(Me.cmbCategory)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label2)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.dgvSQL)
        Me.SplitContainer4.Size = New System.Drawing.Size(1498, 805)
        Me.SplitContainer4.SplitterDistance = 257
        Me.SplitContainer4.SplitterWidth = 6
        Me.SplitContainer4.TabIndex = 0
        '
        'btnExcelSQL
        '
        Me.btnExcelSQL.BackgroundImage = My.Resources.Resources.excel_icon_2
        Me.btnExcelSQL.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.HelpProvider1.SetHelpString(Me.btnExcelSQL, "Export to Excel")
        Me.btnExcelSQL.Location = New System.Drawing.Point(1164, 188)
        Me.btnExcelSQL.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnExcelSQL.Name = "btnExcelSQL"
        Me.HelpProvider1.SetShowHelp(Me.btnExcelSQL, True)
        Me.btnExcelSQL.Size = New System.Drawing.Size(78, 78)
        Me.btnExcelSQL.TabIndex = 13
        Me.btnExcelSQL.UseVisualStyleBackColor = True
        '
        'lblSQL
        '
        Me.lblSQL.AutoSize = True
        Me.lblSQL.Location = New System.Drawing.Point(20, 258)
        Me.lblSQL.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSQL.Name = "lblSQL"
        Me.lblSQL.Size = New System.Drawing.Size(125, 26)
        Me.lblSQL.TabIndex = 12
        Me.lblSQL.Text = "SQL Query"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(558, 145)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(131, 26)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "ORDER BY"
        '
        'txtOrderBy
        '
        Me.txtOrderBy.Location = New System.Drawing.Point(690, 140)
        Me.txtOrderBy.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtOrderBy.Name = "txtOrderBy"
        Me.txtOrderBy.Size = New System.Drawing.Size(550, 33)
        Me.txtOrderBy.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(585, 62)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(99, 26)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "WHERE"
        '
        'btnSQL
        '
        Me.btnSQL.Location = New System.Drawing.Point(690, 205)
        Me.btnSQL.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnSQL.Name = "btnSQL"
        Me.btnSQL.Size = New System.Drawing.Size(238, 40)
        Me.btnSQL.TabIndex = 8
        Me.btnSQL.Text = "Execute SQL"
        Me.btnSQL.UseVisualStyleBackColor = True
        '
        'txtCriteria
        '
        Me.txtCriteria.Location = New System.Drawing.Point(690, 58)
        Me.txtCriteria.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtCriteria.Name = "txtCriteria"
        Me.txtCriteria.Size = New System.Drawing.Size(550, 33)
        Me.txtCriteria.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(902, 18)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 26)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Criteria"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(390, 18)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 26)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Fields"
        '
        'lstFields
        '
        Me.lstFields.FormattingEnabled = True
        Me.lstFields.ItemHeight = 26
        Me.lstFields.Location = New System.Drawing.Point(352, 58)
        Me.lstFields.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstFields.Size = New System.Drawing.Size(148, 134)
        Me.lstFields.TabIndex = 2
        '
        'cmbCategory
        '
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Location = New System.Drawing.Point(8, 58)
        Me.cmbCategory.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(308, 34)
        Me.cmbCategory.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 18)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(105, 26)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Category"
        '
        'dgvSQL
        '
        Me.dgvSQL.AllowUserToAddRows = False
        Me.dgvSQL.AllowUserToDeleteRows = False
        Me.dgvSQL.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSQL.Location = New System.Drawing.Point(0, 0)
        Me.dgvSQL.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvSQL.Name = "dgvSQL"
        Me.dgvSQL.ReadOnly = True
        Me.dgvSQL.Size = New System.Drawing.Size(1498, 542)
        Me.dgvSQL.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.cmbChild1)
        Me.TabPage1.Controls.Add(Me.cmbParent)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.dgvOrphans)
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 35)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(1498, 805)
        Me.TabPage1.TabIndex = 4
        Me.TabPage1.Text = "Orphans"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(47, 149)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(95, 26)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Children"
        '
        'cmbChild1
        '
        Me.cmbChild1.FormattingEnabled = True
        Me.cmbChild1.Location = New System.Drawing.Point(29, 192)
        Me.cmbChild1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbChild1.Name = "cmbChild1"
        Me.cmbChild1.Size = New System.Drawing.Size(308, 34)
        Me.cmbChild1.TabIndex = 4
        '
        'cmbParent
        '
        Me.cmbParent.FormattingEnabled = True
        Me.cmbParent.Location = New System.Drawing.Point(29, 69)
        Me.cmbParent.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbParent.Name = "cmbParent"
        Me.cmbParent.Size = New System.Drawing.Size(308, 34)
        Me.cmbParent.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(47, 29)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 26)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Parent"
        '
        'dgvOrphans
        '
        Me.dgvOrphans.AllowUserToAddRows = False
        Me.dgvOrphans.AllowUserToDeleteRows = False
        Me.dgvOrphans.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOrphans.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvOrphans.Location = New System.Drawing.Point(0, 290)
        Me.dgvOrphans.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvOrphans.Name = "dgvOrphans"
        Me.dgvOrphans.ReadOnly = True
        Me.dgvOrphans.Size = New System.Drawing.Size(1498, 515)
        Me.dgvOrphans.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.cmbChild4)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.cmbChild3)
        Me.Panel1.Controls.Add(Me.cmbChild2)
        Me.Panel1.Controls.Add(Me.btnOrphans)
        Me.Panel1.Controls.Add(Me.btnExcelOrphans)
        Me.Panel1.Controls.Add(Me.radShowAll)
        Me.Panel1.Controls.Add(Me.radShowOrphansOnly)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1498, 290)
        Me.Panel1.TabIndex = 16
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(1105, 196)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 26)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "OR"
        '
        'cmbChild4
        '
        Me.cmbChild4.FormattingEnabled = True
        Me.cmbChild4.Location = New System.Drawing.Point(1158, 192)
        Me.cmbChild4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbChild4.Name = "cmbChild4"
        Me.cmbChild4.Size = New System.Drawing.Size(308, 34)
        Me.cmbChild4.TabIndex = 21
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(393, 69)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(382, 26)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Check for missing child requirements"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(723, 196)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(47, 26)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "OR"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(356, 196)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(47, 26)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "OR"
        '
        'cmbChild3
        '
        Me.cmbChild3.FormattingEnabled = True
        Me.cmbChild3.Location = New System.Drawing.Point(776, 192)
        Me.cmbChild3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbChild3.Name = "cmbChild3"
        Me.cmbChild3.Size = New System.Drawing.Size(308, 34)
        Me.cmbChild3.TabIndex = 17
        '
        'cmbChild2
        '
        Me.cmbChild2.FormattingEnabled = True
        Me.cmbChild2.Location = New System.Drawing.Point(408, 192)
        Me.cmbChild2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbChild2.Name = "cmbChild2"
        Me.cmbChild2.Size = New System.Drawing.Size(308, 34)
        Me.cmbChild2.TabIndex = 16
        '
        'btnOrphans
        '
        Me.btnOrphans.Location = New System.Drawing.Point(387, 110)
        Me.btnOrphans.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnOrphans.Name = "btnOrphans"
        Me.btnOrphans.Size = New System.Drawing.Size(368, 40)
        Me.btnOrphans.TabIndex = 14
        Me.btnOrphans.Text = "Check"
        Me.btnOrphans.UseVisualStyleBackColor = True
        '
        'btnExcelOrphans
        '
        Me.btnExcelOrphans.BackgroundImage = My.Resources.Resources.excel_icon_2
        Me.btnExcelOrphans.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.HelpProvider1.SetHelpString(Me.btnExcelOrphans, "Export to Excel")
        Me.btnExcelOrphans.Location = New System.Drawing.Point(1082, 72)
        Me.btnExcelOrphans.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnExcelOrphans.Name = "btnExcelOrphans"
        Me.HelpProvider1.SetShowHelp(Me.btnExcelOrphans, True)
        Me.btnExcelOrphans.Size = New System.Drawing.Size(78, 78)
        Me.btnExcelOrphans.TabIndex = 15
        Me.btnExcelOrphans.UseVisualStyleBackColor = True
        '
        'radShowAll
        '
        Me.radShowAll.AutoSize = True
        Me.radShowAll.Location = New System.Drawing.Point(847, 109)
        Me.radShowAll.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.radShowAll.Name = "radShowAll"
        Me.radShowAll.Size = New System.Drawing.Size(203, 30)
        Me.radShowAll.TabIndex = 9
        Me.radShowAll.Text = "Show all records"
        Me.radShowAll.UseVisualStyleBackColor = True
        '
        'radShowOrphansOnly
        '
        Me.radShowOrphansOnly.AutoSize = True
        Me.radShowOrphansOnly.Checked = True
        Me.radShowOrphansOnly.Location = New System.Drawing.Point(847, 69)
        Me.radShowOrphansOnly.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.radShowOrphansOnly.Name = "radShowOrphansOnly"
        Me.radShowOrphansOnly.Size = New System.Drawing.Size(226, 30)
        Me.radShowOrphansOnly.TabIndex = 8
        Me.radShowOrphansOnly.TabStop = True
        Me.radShowOrphansOnly.Text = "Show orphans only"
        Me.radShowOrphansOnly.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "CAHelp.chm"
        '
        'dlgSaveExcel
        '
        Me.dlgSaveExcel.Filter = "Excel Files|*.xlsx|All Files|*.*"
        '
        'dlgDiagramFolder
        '
        Me.dlgDiagramFolder.Description = "Please select a folder in which to save your diagrams."
        '
        'MainForm
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1815, 887)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "MainForm"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "Capability Architect"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.mnuAddNode.ResumeLayout(False)
        Me.mnuAddNode.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabProperties.ResumeLayout(False)
        Me.propertyPage.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.PerformLayout()
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.Panel2.PerformLayout()
        Me.SplitContainer3.ResumeLayout(False)
        Me.tabSearch.ResumeLayout(False)
        Me.pnlSearch.Panel1.ResumeLayout(False)
        Me.pnlSearch.Panel1.PerformLayout()
        Me.pnlSearch.Panel2.ResumeLayout(False)
        Me.pnlSearch.ResumeLayout(False)
        CType(Me.dgvSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSQL.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.PerformLayout()
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        CType(Me.dgvSQL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.dgvOrphans, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
