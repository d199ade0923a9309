<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Diagram_Interface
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Diagram_Interface))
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
        Me.ShowUIDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowInterfacesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowLinksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ZoomInToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomOutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowMousePositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ResetDiagramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SelectFillColour = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectTextColour = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveImageFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblMouse = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.picCanvas = New System.Windows.Forms.PictureBox()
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
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(6, 3, 0, 3)
        Me.MenuStrip1.Size = New System.Drawing.Size(1335, 35)
        Me.MenuStrip1.TabIndex = 0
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
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(248, 30)
        Me.CopyToolStripMenuItem.Text = "Copy to clipboard.."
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
        Me.AddNewEntityToolStripMenuItem.Size = New System.Drawing.Size(216, 30)
        Me.AddNewEntityToolStripMenuItem.Text = "Add new entity"
        '
        'DeleteEntityToolStripMenuItem
        '
        Me.DeleteEntityToolStripMenuItem.Name = "DeleteEntityToolStripMenuItem"
        Me.DeleteEntityToolStripMenuItem.Size = New System.Drawing.Size(216, 30)
        Me.DeleteEntityToolStripMenuItem.Text = "Delete entity"
        '
        'DiagramToolStripMenuItem
        '
        Me.DiagramToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveTheDiagramNowToolStripMenuItem, Me.RefreshDiagramToolStripMenuItem, Me.ShowUIDToolStripMenuItem, Me.ShowInterfacesToolStripMenuItem, Me.ShowLinksToolStripMenuItem, Me.ToolStripSeparator1, Me.ZoomInToolStripMenuItem, Me.ZoomOutToolStripMenuItem, Me.ShowMousePositionToolStripMenuItem, Me.ToolStripSeparator2, Me.ResetDiagramToolStripMenuItem})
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
        Me.RefreshDiagramToolStripMenuItem.Text = "Refresh diagram"
        '
        'ShowUIDToolStripMenuItem
        '
        Me.ShowUIDToolStripMenuItem.CheckOnClick = True
        Me.ShowUIDToolStripMenuItem.Name = "ShowUIDToolStripMenuItem"
        Me.ShowUIDToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.ShowUIDToolStripMenuItem.Text = "Show UID"
        '
        'ShowInterfacesToolStripMenuItem
        '
        Me.ShowInterfacesToolStripMenuItem.Checked = True
        Me.ShowInterfacesToolStripMenuItem.CheckOnClick = True
        Me.ShowInterfacesToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowInterfacesToolStripMenuItem.Name = "ShowInterfacesToolStripMenuItem"
        Me.ShowInterfacesToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.ShowInterfacesToolStripMenuItem.Text = "Show Interfaces"
        '
        'ShowLinksToolStripMenuItem
        '
        Me.ShowLinksToolStripMenuItem.Checked = True
        Me.ShowLinksToolStripMenuItem.CheckOnClick = True
        Me.ShowLinksToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowLinksToolStripMenuItem.Name = "ShowLinksToolStripMenuItem"
        Me.ShowLinksToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.ShowLinksToolStripMenuItem.Text = "Show Links"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(281, 6)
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
        'ShowMousePositionToolStripMenuItem
        '
        Me.ShowMousePositionToolStripMenuItem.CheckOnClick = True
        Me.ShowMousePositionToolStripMenuItem.Name = "ShowMousePositionToolStripMenuItem"
        Me.ShowMousePositionToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.ShowMousePositionToolStripMenuItem.Text = "Show mouse position"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(281, 6)
        '
        'ResetDiagramToolStripMenuItem
        '
        Me.ResetDiagramToolStripMenuItem.Name = "ResetDiagramToolStripMenuItem"
        Me.ResetDiagramToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.ResetDiagramToolStripMenuItem.Text = "Reset diagram"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectFillColour, Me.SelectTextColour})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(224, 64)
        '
        'SelectFillColour
        '
        Me.SelectFillColour.Name = "SelectFillColour"
        Me.SelectFillColour.Size = New System.Drawing.Size(223, 30)
        Me.SelectFillColour.Text = "Select Fill Colour"
        '
        'SelectTextColour
        '
        Me.SelectTextColour.Name = "SelectTextColour"
        Me.SelectTextColour.Size = New System.Drawing.Size(223, 30)
        Me.SelectTextColour.Text = "Select Text Colour"
        '
        'SaveImageFileDialog
        '
        Me.SaveImageFileDialog.Filter = "jpg|*.jpg|bmp|*.bmp"
        Me.SaveImageFileDialog.FilterIndex = 2
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.AutoSize = True
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.lblMouse)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.picCanvas)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 35)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1335, 841)
        Me.Panel1.TabIndex = 10
        '
        'lblMouse
        '
        Me.lblMouse.AutoSize = True
        Me.lblMouse.Location = New System.Drawing.Point(638, 2)
        Me.lblMouse.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMouse.Name = "lblMouse"
        Me.lblMouse.Size = New System.Drawing.Size(105, 20)
        Me.lblMouse.TabIndex = 12
        Me.lblMouse.Text = "X: 345  Y:234"
        Me.lblMouse.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(174, 22)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Insert Diagram Name   "
        '
        'picCanvas
        '
        Me.picCanvas.BackColor = System.Drawing.SystemColors.Window
        Me.picCanvas.ContextMenuStrip = Me.ContextMenuStrip1
        Me.picCanvas.Location = New System.Drawing.Point(0, 0)
        Me.picCanvas.Margin = New System.Windows.Forms.Padding(4)
        Me.picCanvas.Name = "picCanvas"
        Me.picCanvas.Size = New System.Drawing.Size(1057, 750)
        Me.picCanvas.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picCanvas.TabIndex = 10
        Me.picCanvas.TabStop = False
        '
        'Diagram_Interface
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1335, 876)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Diagram_Interface"
        Me.Text = "InterfaceDiagram"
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
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EntityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DiagramToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddNewEntityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteEntityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveTheDiagramNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshDiagramToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetDiagramToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveImageFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents picCanvas As System.Windows.Forms.PictureBox
    Friend WithEvents SelectFillColour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectTextColour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgFillColor As System.Windows.Forms.ColorDialog
    Friend WithEvents ShowUIDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomInToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomOutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowLinksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowInterfacesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowMousePositionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblMouse As Label
End Class
