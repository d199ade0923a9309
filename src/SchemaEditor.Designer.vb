<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SchemaEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SchemaEditor))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabViewSchema = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lstSchemaList = New System.Windows.Forms.ListView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnDeleteRelationship = New System.Windows.Forms.Button()
        Me.tabModifySchema = New System.Windows.Forms.TabPage()
        Me.btnAddRelationship = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblChildRev = New System.Windows.Forms.Label()
        Me.lblCategoryRev = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtRelationshipRev = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbnLink = New System.Windows.Forms.RadioButton()
        Me.rbnGeneral = New System.Windows.Forms.RadioButton()
        Me.rbnOutput = New System.Windows.Forms.RadioButton()
        Me.rbnInput = New System.Windows.Forms.RadioButton()
        Me.cmbCategoryFwd = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbChildFwd = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtRelationshipFwd = New System.Windows.Forms.TextBox()
        Me.tabModifyProperties = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbnMultiline = New System.Windows.Forms.RadioButton()
        Me.rbnCheckBox = New System.Windows.Forms.RadioButton()
        Me.rbnComboBox = New System.Windows.Forms.RadioButton()
        Me.rbnTextBox = New System.Windows.Forms.RadioButton()
        Me.btnRemoveProperty = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmbEntityList = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lstCurrentProperties = New System.Windows.Forms.ListBox()
        Me.btnAddProperty = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtNewProperty = New System.Windows.Forms.TextBox()
        Me.tabAddElements = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnArrowDown = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnArrowUp = New System.Windows.Forms.Button()
        Me.btnDeleteEntity = New System.Windows.Forms.Button()
        Me.txtNewEntity = New System.Windows.Forms.TextBox()
        Me.btnAddEntity = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lstCurrentEntities = New System.Windows.Forms.ListBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.TabControl1.SuspendLayout()
        Me.tabViewSchema.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tabModifySchema.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.tabModifyProperties.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.tabAddElements.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabViewSchema)
        Me.TabControl1.Controls.Add(Me.tabModifySchema)
        Me.TabControl1.Controls.Add(Me.tabModifyProperties)
        Me.TabControl1.Controls.Add(Me.tabAddElements)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(974, 625)
        Me.TabControl1.TabIndex = 0
        '
        'tabViewSchema
        '
        Me.tabViewSchema.Controls.Add(Me.Panel2)
        Me.tabViewSchema.Controls.Add(Me.Panel1)
        Me.tabViewSchema.Location = New System.Drawing.Point(8, 45)
        Me.tabViewSchema.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabViewSchema.Name = "tabViewSchema"
        Me.tabViewSchema.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabViewSchema.Size = New System.Drawing.Size(1023, 734)
        Me.tabViewSchema.TabIndex = 0
        Me.tabViewSchema.Text = "Remove Category Relationships"
        Me.tabViewSchema.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lstSchemaList)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 78)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1017, 652)
        Me.Panel2.TabIndex = 2
        '
        'lstSchemaList
        '
        Me.lstSchemaList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSchemaList.Location = New System.Drawing.Point(0, 0)
        Me.lstSchemaList.Name = "lstSchemaList"
        Me.lstSchemaList.Size = New System.Drawing.Size(1017, 652)
        Me.lstSchemaList.TabIndex = 1
        Me.lstSchemaList.UseCompatibleStateImageBehavior = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnDeleteRelationship)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1017, 74)
        Me.Panel1.TabIndex = 1
        '
        'btnDeleteRelationship
        '
        Me.btnDeleteRelationship.Location = New System.Drawing.Point(384, 14)
        Me.btnDeleteRelationship.Name = "btnDeleteRelationship"
        Me.btnDeleteRelationship.Size = New System.Drawing.Size(399, 48)
        Me.btnDeleteRelationship.TabIndex = 0
        Me.btnDeleteRelationship.Text = "Delete Relationship"
        Me.btnDeleteRelationship.UseVisualStyleBackColor = True
        '
        'tabModifySchema
        '
        Me.tabModifySchema.Controls.Add(Me.btnAddRelationship)
        Me.tabModifySchema.Controls.Add(Me.GroupBox2)
        Me.tabModifySchema.Controls.Add(Me.GroupBox1)
        Me.tabModifySchema.Location = New System.Drawing.Point(8, 45)
        Me.tabModifySchema.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabModifySchema.Name = "tabModifySchema"
        Me.tabModifySchema.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabModifySchema.Size = New System.Drawing.Size(1023, 734)
        Me.tabModifySchema.TabIndex = 1
        Me.tabModifySchema.Text = "Add Category Relationships"
        Me.tabModifySchema.UseVisualStyleBackColor = True
        '
        'btnAddRelationship
        '
        Me.btnAddRelationship.Location = New System.Drawing.Point(341, 604)
        Me.btnAddRelationship.Name = "btnAddRelationship"
        Me.btnAddRelationship.Size = New System.Drawing.Size(160, 47)
        Me.btnAddRelationship.TabIndex = 7
        Me.btnAddRelationship.Text = "Add Relationship"
        Me.btnAddRelationship.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblChildRev)
        Me.GroupBox2.Controls.Add(Me.lblCategoryRev)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtRelationshipRev)
        Me.GroupBox2.Location = New System.Drawing.Point(35, 418)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(790, 155)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Reverse Relationship"
        '
        'lblChildRev
        '
        Me.lblChildRev.AutoSize = True
        Me.lblChildRev.Location = New System.Drawing.Point(630, 89)
        Me.lblChildRev.Name = "lblChildRev"
        Me.lblChildRev.Size = New System.Drawing.Size(74, 31)
        Me.lblChildRev.TabIndex = 10
        Me.lblChildRev.Text = "Child"
        '
        'lblCategoryRev
        '
        Me.lblCategoryRev.AutoSize = True
        Me.lblCategoryRev.Location = New System.Drawing.Point(82, 89)
        Me.lblCategoryRev.Name = "lblCategoryRev"
        Me.lblCategoryRev.Size = New System.Drawing.Size(118, 31)
        Me.lblCategoryRev.TabIndex = 7
        Me.lblCategoryRev.Text = "Category"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(630, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(74, 31)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Child"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(82, 36)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(118, 31)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Category"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(311, 36)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(156, 31)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Relationship"
        '
        'txtRelationshipRev
        '
        Me.txtRelationshipRev.Location = New System.Drawing.Point(306, 89)
        Me.txtRelationshipRev.Name = "txtRelationshipRev"
        Me.txtRelationshipRev.Size = New System.Drawing.Size(161, 37)
        Me.txtRelationshipRev.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Controls.Add(Me.cmbCategoryFwd)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cmbChildFwd)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtRelationshipFwd)
        Me.GroupBox1.Location = New System.Drawing.Point(34, 63)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(791, 349)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Forward Relationship"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbnLink)
        Me.GroupBox6.Controls.Add(Me.rbnGeneral)
        Me.GroupBox6.Controls.Add(Me.rbnOutput)
        Me.GroupBox6.Controls.Add(Me.rbnInput)
        Me.GroupBox6.Location = New System.Drawing.Point(264, 114)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(321, 210)
        Me.GroupBox6.TabIndex = 10
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Relationship Type"
        '
        'rbnLink
        '
        Me.rbnLink.AutoSize = True
        Me.rbnLink.Location = New System.Drawing.Point(43, 128)
        Me.rbnLink.Name = "rbnLink"
        Me.rbnLink.Size = New System.Drawing.Size(143, 35)
        Me.rbnLink.TabIndex = 10
        Me.rbnLink.Text = "Interface"
        Me.rbnLink.UseVisualStyleBackColor = True
        '
        'rbnGeneral
        '
        Me.rbnGeneral.AutoSize = True
        Me.rbnGeneral.Checked = True
        Me.rbnGeneral.Location = New System.Drawing.Point(43, 169)
        Me.rbnGeneral.Name = "rbnGeneral"
        Me.rbnGeneral.Size = New System.Drawing.Size(258, 35)
        Me.rbnGeneral.TabIndex = 4
        Me.rbnGeneral.TabStop = True
        Me.rbnGeneral.Text = "Other Relationship"
        Me.rbnGeneral.UseVisualStyleBackColor = True
        '
        'rbnOutput
        '
        Me.rbnOutput.AutoSize = True
        Me.rbnOutput.Location = New System.Drawing.Point(43, 87)
        Me.rbnOutput.Name = "rbnOutput"
        Me.rbnOutput.Size = New System.Drawing.Size(122, 35)
        Me.rbnOutput.TabIndex = 3
        Me.rbnOutput.Text = "Output"
        Me.rbnOutput.UseVisualStyleBackColor = True
        '
        'rbnInput
        '
        Me.rbnInput.AutoSize = True
        Me.rbnInput.Location = New System.Drawing.Point(43, 46)
        Me.rbnInput.Name = "rbnInput"
        Me.rbnInput.Size = New System.Drawing.Size(101, 35)
        Me.rbnInput.TabIndex = 2
        Me.rbnInput.Text = "Input"
        Me.rbnInput.UseVisualStyleBackColor = True
        '
        'cmbCategoryFwd
        '
        Me.cmbCategoryFwd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategoryFwd.FormattingEnabled = True
        Me.cmbCategoryFwd.Location = New System.Drawing.Point(43, 70)
        Me.cmbCategoryFwd.Name = "cmbCategoryFwd"
        Me.cmbCategoryFwd.Size = New System.Drawing.Size(179, 39)
        Me.cmbCategoryFwd.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(631, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 31)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Child"
        '
        'cmbChildFwd
        '
        Me.cmbChildFwd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChildFwd.FormattingEnabled = True
        Me.cmbChildFwd.Location = New System.Drawing.Point(570, 70)
        Me.cmbChildFwd.Name = "cmbChildFwd"
        Me.cmbChildFwd.Size = New System.Drawing.Size(182, 39)
        Me.cmbChildFwd.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(83, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 31)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Category"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(312, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(156, 31)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Relationship"
        '
        'txtRelationshipFwd
        '
        Me.txtRelationshipFwd.Location = New System.Drawing.Point(307, 70)
        Me.txtRelationshipFwd.Name = "txtRelationshipFwd"
        Me.txtRelationshipFwd.Size = New System.Drawing.Size(161, 37)
        Me.txtRelationshipFwd.TabIndex = 3
        '
        'tabModifyProperties
        '
        Me.tabModifyProperties.Controls.Add(Me.GroupBox4)
        Me.tabModifyProperties.Location = New System.Drawing.Point(8, 45)
        Me.tabModifyProperties.Name = "tabModifyProperties"
        Me.tabModifyProperties.Size = New System.Drawing.Size(1586, 669)
        Me.tabModifyProperties.TabIndex = 3
        Me.tabModifyProperties.Text = "Modify Category Properties"
        Me.tabModifyProperties.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox5)
        Me.GroupBox4.Controls.Add(Me.btnRemoveProperty)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.cmbEntityList)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.lstCurrentProperties)
        Me.GroupBox4.Controls.Add(Me.btnAddProperty)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.txtNewProperty)
        Me.GroupBox4.Location = New System.Drawing.Point(43, 53)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(912, 515)
        Me.GroupBox4.TabIndex = 15
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Modify Properties"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbnMultiline)
        Me.GroupBox5.Controls.Add(Me.rbnCheckBox)
        Me.GroupBox5.Controls.Add(Me.rbnComboBox)
        Me.GroupBox5.Controls.Add(Me.rbnTextBox)
        Me.GroupBox5.Location = New System.Drawing.Point(270, 148)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(306, 259)
        Me.GroupBox5.TabIndex = 23
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Property Control Type"
        '
        'rbnMultiline
        '
        Me.rbnMultiline.AutoSize = True
        Me.rbnMultiline.Location = New System.Drawing.Point(21, 114)
        Me.rbnMultiline.Name = "rbnMultiline"
        Me.rbnMultiline.Size = New System.Drawing.Size(251, 35)
        Me.rbnMultiline.TabIndex = 16
        Me.rbnMultiline.Text = "Multi-line Text Box"
        Me.rbnMultiline.UseVisualStyleBackColor = True
        '
        'rbnCheckBox
        '
        Me.rbnCheckBox.AutoSize = True
        Me.rbnCheckBox.Location = New System.Drawing.Point(21, 196)
        Me.rbnCheckBox.Name = "rbnCheckBox"
        Me.rbnCheckBox.Size = New System.Drawing.Size(168, 35)
        Me.rbnCheckBox.TabIndex = 2
        Me.rbnCheckBox.Text = "Check Box"
        Me.rbnCheckBox.UseVisualStyleBackColor = True
        '
        'rbnComboBox
        '
        Me.rbnComboBox.AutoSize = True
        Me.rbnComboBox.Location = New System.Drawing.Point(21, 155)
        Me.rbnComboBox.Name = "rbnComboBox"
        Me.rbnComboBox.Size = New System.Drawing.Size(225, 35)
        Me.rbnComboBox.TabIndex = 1
        Me.rbnComboBox.Text = "Drop Down Box"
        Me.rbnComboBox.UseVisualStyleBackColor = True
        '
        'rbnTextBox
        '
        Me.rbnTextBox.AutoSize = True
        Me.rbnTextBox.Checked = True
        Me.rbnTextBox.Location = New System.Drawing.Point(21, 73)
        Me.rbnTextBox.Name = "rbnTextBox"
        Me.rbnTextBox.Size = New System.Drawing.Size(141, 35)
        Me.rbnTextBox.TabIndex = 0
        Me.rbnTextBox.TabStop = True
        Me.rbnTextBox.Text = "Text Box"
        Me.rbnTextBox.UseVisualStyleBackColor = True
        '
        'btnRemoveProperty
        '
        Me.btnRemoveProperty.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveProperty.Location = New System.Drawing.Point(712, 369)
        Me.btnRemoveProperty.Name = "btnRemoveProperty"
        Me.btnRemoveProperty.Size = New System.Drawing.Size(130, 38)
        Me.btnRemoveProperty.TabIndex = 22
        Me.btnRemoveProperty.Text = "Remove Property"
        Me.btnRemoveProperty.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(13, 41)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(77, 31)
        Me.Label16.TabIndex = 21
        Me.Label16.Text = "Entity"
        '
        'cmbEntityList
        '
        Me.cmbEntityList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEntityList.FormattingEnabled = True
        Me.cmbEntityList.Location = New System.Drawing.Point(307, 33)
        Me.cmbEntityList.Name = "cmbEntityList"
        Me.cmbEntityList.Size = New System.Drawing.Size(199, 39)
        Me.cmbEntityList.TabIndex = 20
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(644, 33)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(218, 31)
        Me.Label12.TabIndex = 19
        Me.Label12.Text = "CurrentProperties"
        '
        'lstCurrentProperties
        '
        Me.lstCurrentProperties.FormattingEnabled = True
        Me.lstCurrentProperties.ItemHeight = 31
        Me.lstCurrentProperties.Location = New System.Drawing.Point(650, 81)
        Me.lstCurrentProperties.Name = "lstCurrentProperties"
        Me.lstCurrentProperties.Size = New System.Drawing.Size(229, 252)
        Me.lstCurrentProperties.TabIndex = 18
        '
        'btnAddProperty
        '
        Me.btnAddProperty.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddProperty.Location = New System.Drawing.Point(307, 422)
        Me.btnAddProperty.Name = "btnAddProperty"
        Me.btnAddProperty.Size = New System.Drawing.Size(175, 35)
        Me.btnAddProperty.TabIndex = 17
        Me.btnAddProperty.Text = "Add New Property"
        Me.btnAddProperty.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(13, 87)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(246, 31)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "New Property Name"
        '
        'txtNewProperty
        '
        Me.txtNewProperty.Location = New System.Drawing.Point(307, 81)
        Me.txtNewProperty.Name = "txtNewProperty"
        Me.txtNewProperty.Size = New System.Drawing.Size(198, 37)
        Me.txtNewProperty.TabIndex = 15
        '
        'tabAddElements
        '
        Me.tabAddElements.Controls.Add(Me.GroupBox3)
        Me.tabAddElements.Location = New System.Drawing.Point(8, 45)
        Me.tabAddElements.Name = "tabAddElements"
        Me.tabAddElements.Size = New System.Drawing.Size(958, 572)
        Me.tabAddElements.TabIndex = 2
        Me.tabAddElements.Text = "Add/Remove Categories"
        Me.tabAddElements.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnArrowDown)
        Me.GroupBox3.Controls.Add(Me.btnArrowUp)
        Me.GroupBox3.Controls.Add(Me.btnDeleteEntity)
        Me.GroupBox3.Controls.Add(Me.txtNewEntity)
        Me.GroupBox3.Controls.Add(Me.btnAddEntity)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.lstCurrentEntities)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Location = New System.Drawing.Point(47, 37)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(830, 506)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Add New Entity"
        '
        'btnArrowDown
        '
        Me.btnArrowDown.ImageIndex = 1
        Me.btnArrowDown.ImageList = Me.ImageList1
        Me.btnArrowDown.Location = New System.Drawing.Point(517, 238)
        Me.btnArrowDown.Name = "btnArrowDown"
        Me.btnArrowDown.Size = New System.Drawing.Size(22, 28)
        Me.btnArrowDown.TabIndex = 8
        Me.btnArrowDown.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "up_arrow.png")
        Me.ImageList1.Images.SetKeyName(1, "down_arrow.png")
        '
        'btnArrowUp
        '
        Me.btnArrowUp.ImageIndex = 0
        Me.btnArrowUp.ImageList = Me.ImageList1
        Me.btnArrowUp.Location = New System.Drawing.Point(517, 206)
        Me.btnArrowUp.Name = "btnArrowUp"
        Me.btnArrowUp.Size = New System.Drawing.Size(22, 26)
        Me.btnArrowUp.TabIndex = 7
        Me.btnArrowUp.UseVisualStyleBackColor = True
        '
        'btnDeleteEntity
        '
        Me.btnDeleteEntity.Location = New System.Drawing.Point(602, 418)
        Me.btnDeleteEntity.Name = "btnDeleteEntity"
        Me.btnDeleteEntity.Size = New System.Drawing.Size(119, 34)
        Me.btnDeleteEntity.TabIndex = 6
        Me.btnDeleteEntity.Text = "Delete Entity"
        Me.btnDeleteEntity.UseVisualStyleBackColor = True
        '
        'txtNewEntity
        '
        Me.txtNewEntity.Location = New System.Drawing.Point(259, 58)
        Me.txtNewEntity.Name = "txtNewEntity"
        Me.txtNewEntity.Size = New System.Drawing.Size(193, 37)
        Me.txtNewEntity.TabIndex = 5
        '
        'btnAddEntity
        '
        Me.btnAddEntity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddEntity.Location = New System.Drawing.Point(311, 115)
        Me.btnAddEntity.Name = "btnAddEntity"
        Me.btnAddEntity.Size = New System.Drawing.Size(86, 42)
        Me.btnAddEntity.TabIndex = 4
        Me.btnAddEntity.Text = "Add New Entity"
        Me.btnAddEntity.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(570, 58)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(191, 31)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Current Entities"
        '
        'lstCurrentEntities
        '
        Me.lstCurrentEntities.FormattingEnabled = True
        Me.lstCurrentEntities.ItemHeight = 31
        Me.lstCurrentEntities.Location = New System.Drawing.Point(559, 98)
        Me.lstCurrentEntities.Name = "lstCurrentEntities"
        Me.lstCurrentEntities.Size = New System.Drawing.Size(222, 314)
        Me.lstCurrentEntities.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(54, 58)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(153, 31)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Entity Name"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(470, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Child"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(50, 36)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Category"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(252, 27)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Relationship"
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'SchemaEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(15.0!, 31.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(974, 625)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "SchemaEditor"
        Me.Text = "Capability Architect Schema Editor"
        Me.TabControl1.ResumeLayout(False)
        Me.tabViewSchema.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.tabModifySchema.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.tabModifyProperties.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.tabAddElements.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents tabViewSchema As TabPage
    Friend WithEvents tabModifySchema As TabPage
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents txtRelationshipRev As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cmbCategoryFwd As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbChildFwd As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtRelationshipFwd As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents tabAddElements As TabPage
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents tabModifyProperties As TabPage
    Friend WithEvents btnAddEntity As Button
    Friend WithEvents Label15 As Label
    Friend WithEvents lstCurrentEntities As ListBox
    Friend WithEvents txtNewEntity As TextBox
    Friend WithEvents btnDeleteEntity As Button
    Friend WithEvents btnAddRelationship As Button
    Friend WithEvents lblChildRev As Label
    Friend WithEvents lblCategoryRev As Label
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents btnRemoveProperty As Button
    Friend WithEvents Label16 As Label
    Friend WithEvents cmbEntityList As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents lstCurrentProperties As ListBox
    Friend WithEvents btnAddProperty As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents txtNewProperty As TextBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents rbnGeneral As RadioButton
    Friend WithEvents rbnOutput As RadioButton
    Friend WithEvents rbnInput As RadioButton
    Friend WithEvents btnArrowDown As Button
    Friend WithEvents btnArrowUp As Button
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents PrintDialog1 As PrintDialog
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents rbnCheckBox As RadioButton
    Friend WithEvents rbnComboBox As RadioButton
    Friend WithEvents rbnTextBox As RadioButton
    Friend WithEvents Panel1 As Panel
    Friend WithEvents btnDeleteRelationship As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents lstSchemaList As ListView
    Friend WithEvents rbnMultiline As RadioButton
    Friend WithEvents rbnLink As RadioButton
End Class
