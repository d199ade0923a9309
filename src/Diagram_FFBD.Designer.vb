<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Diagram_FFBD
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Diagram_FFBD))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EntityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddNewEntityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteEntityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DiagramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveTheDiagramNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshDiagramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowDataItemsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowUIDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ZoomInToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomOutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.MouseCursorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetDiagramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UnlinkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddEntityToolstripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.InsertORBranchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertANDBranchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertLOOPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteBranchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddBranchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectFillColour = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectTextColour = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblMouse = New System.Windows.Forms.Label()
        Me.picCanvas = New System.Windows.Forms.PictureBox()
        Me.SaveImageFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.dlgFillColor = New System.Windows.Forms.ColorDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.picCanvas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.EntityToolStripMenuItem, Me.DiagramToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1316, 33)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportAsToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(50, 29)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ExportAsToolStripMenuItem
        '
        Me.ExportAsToolStripMenuItem.Name = "ExportAsToolStripMenuItem"
        Me.ExportAsToolStripMenuItem.Size = New System.Drawing.Size(181, 30)
        Me.ExportAsToolStripMenuItem.Text = "Export as..."
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(54, 29)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(243, 30)
        Me.CopyToolStripMenuItem.Text = "Copy to Clipboard"
        '
        'EntityToolStripMenuItem
        '
        Me.EntityToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewEntityToolStripMenuItem, Me.DeleteEntityToolStripMenuItem})
        Me.EntityToolStripMenuItem.Name = "EntityToolStripMenuItem"
        Me.EntityToolStripMenuItem.Size = New System.Drawing.Size(68, 29)
        Me.EntityToolStripMenuItem.Text = "Entity"
        '
        'AddNewEntityToolStripMenuItem
        '
        Me.AddNewEntityToolStripMenuItem.Name = "AddNewEntityToolStripMenuItem"
        Me.AddNewEntityToolStripMenuItem.Size = New System.Drawing.Size(219, 30)
        Me.AddNewEntityToolStripMenuItem.Text = "Add New Entity"
        '
        'DeleteEntityToolStripMenuItem
        '
        Me.DeleteEntityToolStripMenuItem.Name = "DeleteEntityToolStripMenuItem"
        Me.DeleteEntityToolStripMenuItem.Size = New System.Drawing.Size(219, 30)
        Me.DeleteEntityToolStripMenuItem.Text = "Delete Entity"
        '
        'DiagramToolStripMenuItem
        '
        Me.DiagramToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveTheDiagramNowToolStripMenuItem, Me.RefreshDiagramToolStripMenuItem, Me.ToolStripSeparator5, Me.ShowDataItemsToolStripMenuItem1, Me.ShowUIDToolStripMenuItem, Me.ToolStripSeparator6, Me.ZoomInToolStripMenuItem, Me.ZoomOutToolStripMenuItem, Me.ToolStripSeparator7, Me.MouseCursorToolStripMenuItem, Me.ResetDiagramToolStripMenuItem})
        Me.DiagramToolStripMenuItem.Name = "DiagramToolStripMenuItem"
        Me.DiagramToolStripMenuItem.Size = New System.Drawing.Size(92, 29)
        Me.DiagramToolStripMenuItem.Text = "Diagram"
        '
        'SaveTheDiagramNowToolStripMenuItem
        '
        Me.SaveTheDiagramNowToolStripMenuItem.Name = "SaveTheDiagramNowToolStripMenuItem"
        Me.SaveTheDiagramNowToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.SaveTheDiagramNowToolStripMenuItem.Text = "Save the diagram now"
        '
        'RefreshDiagramToolStripMenuItem
        '
        Me.RefreshDiagramToolStripMenuItem.Name = "RefreshDiagramToolStripMenuItem"
        Me.RefreshDiagramToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.RefreshDiagramToolStripMenuItem.Text = "Refresh Diagram"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(281, 6)
        '
        'ShowDataItemsToolStripMenuItem1
        '
        Me.ShowDataItemsToolStripMenuItem1.AutoToolTip = True
        Me.ShowDataItemsToolStripMenuItem1.CheckOnClick = True
        Me.ShowDataItemsToolStripMenuItem1.Name = "ShowDataItemsToolStripMenuItem1"
        Me.ShowDataItemsToolStripMenuItem1.Size = New System.Drawing.Size(284, 30)
        Me.ShowDataItemsToolStripMenuItem1.Text = "Show Data Items"
        Me.ShowDataItemsToolStripMenuItem1.ToolTipText = "Displays the inputs and outputs"
        '
        'ShowUIDToolStripMenuItem
        '
        Me.ShowUIDToolStripMenuItem.CheckOnClick = True
        Me.ShowUIDToolStripMenuItem.Name = "ShowUIDToolStripMenuItem"
        Me.ShowUIDToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.ShowUIDToolStripMenuItem.Text = "Show UID"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(281, 6)
        '
        'ZoomInToolStripMenuItem
        '
        Me.ZoomInToolStripMenuItem.Name = "ZoomInToolStripMenuItem"
        Me.ZoomInToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.ZoomInToolStripMenuItem.Text = "Zoom In                Ctl-Z"
        '
        'ZoomOutToolStripMenuItem
        '
        Me.ZoomOutToolStripMenuItem.Name = "ZoomOutToolStripMenuItem"
        Me.ZoomOutToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.ZoomOutToolStripMenuItem.Text = "Zoom Out             Ctl-A"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(281, 6)
        '
        'MouseCursorToolStripMenuItem
        '
        Me.MouseCursorToolStripMenuItem.CheckOnClick = True
        Me.MouseCursorToolStripMenuItem.Name = "MouseCursorToolStripMenuItem"
        Me.MouseCursorToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.MouseCursorToolStripMenuItem.Text = "Show Mouse Position"
        '
        'ResetDiagramToolStripMenuItem
        '
        Me.ResetDiagramToolStripMenuItem.Name = "ResetDiagramToolStripMenuItem"
        Me.ResetDiagramToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.ResetDiagramToolStripMenuItem.Text = "Reset Diagram"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem, Me.UnlinkToolStripMenuItem, Me.ToolStripSeparator1, Me.AddEntityToolstripMenuItem, Me.InsertToolStripMenuItem, Me.ToolStripSeparator2, Me.InsertORBranchToolStripMenuItem, Me.InsertANDBranchToolStripMenuItem, Me.InsertLOOPToolStripMenuItem, Me.DeleteBranchToolStripMenuItem, Me.AddBranchToolStripMenuItem, Me.ToolStripSeparator4, Me.SelectFillColour, Me.SelectTextColour})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(245, 352)
        '
        'UnlinkToolStripMenuItem
        '
        Me.UnlinkToolStripMenuItem.Name = "UnlinkToolStripMenuItem"
        Me.UnlinkToolStripMenuItem.Size = New System.Drawing.Size(244, 30)
        Me.UnlinkToolStripMenuItem.Text = "Unlink Entity"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(244, 30)
        Me.DeleteToolStripMenuItem.Text = "Delete Entity"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(241, 6)
        '
        'AddEntityToolstripMenuItem
        '
        Me.AddEntityToolstripMenuItem.Name = "AddEntityToolstripMenuItem"
        Me.AddEntityToolstripMenuItem.Size = New System.Drawing.Size(244, 30)
        Me.AddEntityToolstripMenuItem.Text = "Add Existing Entity"
        '
        'InsertToolStripMenuItem
        '
        Me.InsertToolStripMenuItem.Name = "InsertToolStripMenuItem"
        Me.InsertToolStripMenuItem.Size = New System.Drawing.Size(244, 30)
        Me.InsertToolStripMenuItem.Text = "Create New Entity"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(241, 6)
        '
        'InsertORBranchToolStripMenuItem
        '
        Me.InsertORBranchToolStripMenuItem.Name = "InsertORBranchToolStripMenuItem"
        Me.InsertORBranchToolStripMenuItem.Size = New System.Drawing.Size(244, 30)
        Me.InsertORBranchToolStripMenuItem.Text = "Insert 'OR branch'"
        '
        'InsertANDBranchToolStripMenuItem
        '
        Me.InsertANDBranchToolStripMenuItem.Name = "InsertANDBranchToolStripMenuItem"
        Me.InsertANDBranchToolStripMenuItem.Size = New System.Drawing.Size(244, 30)
        Me.InsertANDBranchToolStripMenuItem.Text = "Insert 'AND' Branch"
        '
        'InsertLOOPToolStripMenuItem
        '
        Me.InsertLOOPToolStripMenuItem.Name = "InsertLOOPToolStripMenuItem"
        Me.InsertLOOPToolStripMenuItem.Size = New System.Drawing.Size(244, 30)
        Me.InsertLOOPToolStripMenuItem.Text = "Insert 'LOOP'"
        '
        'DeleteBranchToolStripMenuItem
        '
        Me.DeleteBranchToolStripMenuItem.Name = "DeleteBranchToolStripMenuItem"
        Me.DeleteBranchToolStripMenuItem.Size = New System.Drawing.Size(244, 30)
        Me.DeleteBranchToolStripMenuItem.Text = "Delete single branch"
        '
        'AddBranchToolStripMenuItem
        '
        Me.AddBranchToolStripMenuItem.Name = "AddBranchToolStripMenuItem"
        Me.AddBranchToolStripMenuItem.Size = New System.Drawing.Size(244, 30)
        Me.AddBranchToolStripMenuItem.Text = "Add single branch"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(241, 6)
        '
        'SelectFillColour
        '
        Me.SelectFillColour.Name = "SelectFillColour"
        Me.SelectFillColour.Size = New System.Drawing.Size(244, 30)
        Me.SelectFillColour.Text = "Select Fill Colour"
        '
        'SelectTextColour
        '
        Me.SelectTextColour.Name = "SelectTextColour"
        Me.SelectTextColour.Size = New System.Drawing.Size(244, 30)
        Me.SelectTextColour.Text = "Select Text Colour"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(8, 42)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(174, 22)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Insert Diagram Name   "
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.AutoSize = True
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.lblMouse)
        Me.Panel1.Controls.Add(Me.picCanvas)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 33)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1316, 847)
        Me.Panel1.TabIndex = 5
        '
        'lblMouse
        '
        Me.lblMouse.AutoSize = True
        Me.lblMouse.Location = New System.Drawing.Point(848, 12)
        Me.lblMouse.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMouse.Name = "lblMouse"
        Me.lblMouse.Size = New System.Drawing.Size(105, 20)
        Me.lblMouse.TabIndex = 6
        Me.lblMouse.Text = "X: 345  Y:234"
        Me.lblMouse.Visible = False
        '
        'picCanvas
        '
        Me.picCanvas.BackColor = System.Drawing.SystemColors.Window
        Me.picCanvas.ContextMenuStrip = Me.ContextMenuStrip1
        Me.picCanvas.Location = New System.Drawing.Point(0, 0)
        Me.picCanvas.Margin = New System.Windows.Forms.Padding(4)
        Me.picCanvas.Name = "picCanvas"
        Me.picCanvas.Size = New System.Drawing.Size(1086, 557)
        Me.picCanvas.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picCanvas.TabIndex = 4
        Me.picCanvas.TabStop = False
        '
        'SaveImageFileDialog
        '
        Me.SaveImageFileDialog.Filter = "jpg|*.jpg|bmp|*.bmp"
        Me.SaveImageFileDialog.FilterIndex = 2
        '
        'Diagram_FFBD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1316, 880)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Diagram_FFBD"
        Me.Text = "FFBD"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picCanvas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EntityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteEntityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddNewEntityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InsertORBranchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents picCanvas As System.Windows.Forms.PictureBox
    Friend WithEvents DiagramToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveTheDiagramNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetDiagramToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveImageFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents InsertANDBranchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MouseCursorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblMouse As System.Windows.Forms.Label
    Friend WithEvents ShowDataItemsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshDiagramToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddEntityToolstripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnlinkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertLOOPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectFillColour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents dlgFillColor As System.Windows.Forms.ColorDialog
    Friend WithEvents SelectTextColour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowUIDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ZoomInToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomOutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DeleteBranchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddBranchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
