<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DropDownEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DropDownEditor))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbDropDowns = New System.Windows.Forms.ComboBox()
        Me.lstItems = New System.Windows.Forms.ListBox()
        Me.txtNewItem = New System.Windows.Forms.TextBox()
        Me.btnNewItem = New System.Windows.Forms.Button()
        Me.btnDeleteItem = New System.Windows.Forms.Button()
        Me.btnArrowDown = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnArrowUp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(73, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(135, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select List to Edit"
        '
        'cmbDropDowns
        '
        Me.cmbDropDowns.FormattingEnabled = True
        Me.cmbDropDowns.Location = New System.Drawing.Point(49, 49)
        Me.cmbDropDowns.Name = "cmbDropDowns"
        Me.cmbDropDowns.Size = New System.Drawing.Size(175, 27)
        Me.cmbDropDowns.TabIndex = 1
        '
        'lstItems
        '
        Me.lstItems.FormattingEnabled = True
        Me.lstItems.ItemHeight = 19
        Me.lstItems.Location = New System.Drawing.Point(49, 88)
        Me.lstItems.Name = "lstItems"
        Me.lstItems.Size = New System.Drawing.Size(175, 251)
        Me.lstItems.TabIndex = 2
        '
        'txtNewItem
        '
        Me.txtNewItem.Location = New System.Drawing.Point(261, 112)
        Me.txtNewItem.Name = "txtNewItem"
        Me.txtNewItem.Size = New System.Drawing.Size(199, 27)
        Me.txtNewItem.TabIndex = 3
        '
        'btnNewItem
        '
        Me.btnNewItem.Location = New System.Drawing.Point(261, 152)
        Me.btnNewItem.Name = "btnNewItem"
        Me.btnNewItem.Size = New System.Drawing.Size(199, 29)
        Me.btnNewItem.TabIndex = 4
        Me.btnNewItem.Text = "Add New List Item"
        Me.btnNewItem.UseVisualStyleBackColor = True
        '
        'btnDeleteItem
        '
        Me.btnDeleteItem.Location = New System.Drawing.Point(49, 354)
        Me.btnDeleteItem.Name = "btnDeleteItem"
        Me.btnDeleteItem.Size = New System.Drawing.Size(175, 25)
        Me.btnDeleteItem.TabIndex = 5
        Me.btnDeleteItem.Text = "Delete List Item"
        Me.btnDeleteItem.UseVisualStyleBackColor = True
        '
        'btnArrowDown
        '
        Me.btnArrowDown.ImageIndex = 1
        Me.btnArrowDown.ImageList = Me.ImageList1
        Me.btnArrowDown.Location = New System.Drawing.Point(21, 210)
        Me.btnArrowDown.Name = "btnArrowDown"
        Me.btnArrowDown.Size = New System.Drawing.Size(22, 28)
        Me.btnArrowDown.TabIndex = 10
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
        Me.btnArrowUp.Location = New System.Drawing.Point(21, 178)
        Me.btnArrowUp.Name = "btnArrowUp"
        Me.btnArrowUp.Size = New System.Drawing.Size(22, 26)
        Me.btnArrowUp.TabIndex = 9
        Me.btnArrowUp.UseVisualStyleBackColor = True
        '
        'DropDownEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(525, 430)
        Me.Controls.Add(Me.btnArrowDown)
        Me.Controls.Add(Me.btnArrowUp)
        Me.Controls.Add(Me.btnDeleteItem)
        Me.Controls.Add(Me.btnNewItem)
        Me.Controls.Add(Me.txtNewItem)
        Me.Controls.Add(Me.lstItems)
        Me.Controls.Add(Me.cmbDropDowns)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DropDownEditor"
        Me.Text = "Edit Drop Down Lists"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents cmbDropDowns As ComboBox
    Friend WithEvents lstItems As ListBox
    Friend WithEvents txtNewItem As TextBox
    Friend WithEvents btnNewItem As Button
    Friend WithEvents btnDeleteItem As Button
    Friend WithEvents btnArrowDown As Button
    Friend WithEvents btnArrowUp As Button
    Friend WithEvents ImageList1 As ImageList
End Class
