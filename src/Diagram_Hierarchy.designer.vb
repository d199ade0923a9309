<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Diagram_Hierarchy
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Diagram_Hierarchy))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DiagramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowUIDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ZoomInToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomOutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowMousePositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.numLevels = New System.Windows.Forms.ToolStripMenuItem()
        Me.Level1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Level2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Level3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Level4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Level5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Level6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveImageFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblMouse = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.picCanvas = New System.Windows.Forms.PictureBox()
        Me.dlgFillColor = New System.Windows.Forms.ColorDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.picCanvas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.DiagramToolStripMenuItem, Me.numLevels})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(9, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1330, 33)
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
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToClipboardToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(54, 29)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(240, 30)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy to clipboard"
        '
        'DiagramToolStripMenuItem
        '
        Me.DiagramToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowUIDToolStripMenuItem, Me.ToolStripSeparator1, Me.ZoomInToolStripMenuItem, Me.ZoomOutToolStripMenuItem, Me.ToolStripSeparator2, Me.ShowMousePositionToolStripMenuItem})
        Me.DiagramToolStripMenuItem.Name = "DiagramToolStripMenuItem"
        Me.DiagramToolStripMenuItem.Size = New System.Drawing.Size(92, 29)
        Me.DiagramToolStripMenuItem.Text = "Diagram"
        '
        'ShowUIDToolStripMenuItem
        '
        Me.ShowUIDToolStripMenuItem.CheckOnClick = True
        Me.ShowUIDToolStripMenuItem.Name = "ShowUIDToolStripMenuItem"
        Me.ShowUIDToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.ShowUIDToolStripMenuItem.Text = "Show UID"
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
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(281, 6)
        '
        'ShowMousePositionToolStripMenuItem
        '
        Me.ShowMousePositionToolStripMenuItem.CheckOnClick = True
        Me.ShowMousePositionToolStripMenuItem.Name = "ShowMousePositionToolStripMenuItem"
        Me.ShowMousePositionToolStripMenuItem.Size = New System.Drawing.Size(284, 30)
        Me.ShowMousePositionToolStripMenuItem.Text = "Show Mouse Position"
        '
        'numLevels
        '
        Me.numLevels.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Level1, Me.Level2, Me.Level3, Me.Level4, Me.Level5, Me.Level6})
        Me.numLevels.Name = "numLevels"
        Me.numLevels.Size = New System.Drawing.Size(71, 29)
        Me.numLevels.Text = "Levels"
        '
        'Level1
        '
        Me.Level1.Name = "Level1"
        Me.Level1.Size = New System.Drawing.Size(106, 30)
        Me.Level1.Text = "1"
        '
        'Level2
        '
        Me.Level2.Name = "Level2"
        Me.Level2.Size = New System.Drawing.Size(106, 30)
        Me.Level2.Text = "2"
        '
        'Level3
        '
        Me.Level3.Name = "Level3"
        Me.Level3.Size = New System.Drawing.Size(106, 30)
        Me.Level3.Text = "3"
        '
        'Level4
        '
        Me.Level4.Name = "Level4"
        Me.Level4.Size = New System.Drawing.Size(106, 30)
        Me.Level4.Text = "4"
        '
        'Level5
        '
        Me.Level5.Name = "Level5"
        Me.Level5.Size = New System.Drawing.Size(106, 30)
        Me.Level5.Text = "5"
        '
        'Level6
        '
        Me.Level6.Name = "Level6"
        Me.Level6.Size = New System.Drawing.Size(106, 30)
        Me.Level6.Text = "6"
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
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.lblMouse)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.picCanvas)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 33)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1330, 729)
        Me.Panel1.TabIndex = 2
        '
        'lblMouse
        '
        Me.lblMouse.AutoSize = True
        Me.lblMouse.Location = New System.Drawing.Point(752, 5)
        Me.lblMouse.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMouse.Name = "lblMouse"
        Me.lblMouse.Size = New System.Drawing.Size(105, 20)
        Me.lblMouse.TabIndex = 7
        Me.lblMouse.Text = "X: 345  Y:234"
        Me.lblMouse.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(159, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Insert Element Name"
        '
        'picCanvas
        '
        Me.picCanvas.BackColor = System.Drawing.SystemColors.Window
        Me.picCanvas.Location = New System.Drawing.Point(0, 0)
        Me.picCanvas.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picCanvas.Name = "picCanvas"
        Me.picCanvas.Size = New System.Drawing.Size(964, 466)
        Me.picCanvas.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picCanvas.TabIndex = 0
        Me.picCanvas.TabStop = False
        '
        'Diagram_Hierarchy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1330, 762)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "Diagram_Hierarchy"
        Me.Text = "Hierarchy Diagram"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picCanvas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExportAsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveImageFileDialog As SaveFileDialog
    Friend WithEvents EditToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyToClipboardToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents picCanvas As PictureBox
    Friend WithEvents DiagramToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ShowMousePositionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents lblMouse As Label
    Friend WithEvents numLevels As ToolStripMenuItem
    Friend WithEvents Level1 As ToolStripMenuItem
    Friend WithEvents Level2 As ToolStripMenuItem
    Friend WithEvents Level3 As ToolStripMenuItem
    Friend WithEvents Level4 As ToolStripMenuItem
    Friend WithEvents Level5 As ToolStripMenuItem
    Friend WithEvents Level6 As ToolStripMenuItem
    Friend WithEvents dlgFillColor As ColorDialog
    Friend WithEvents ShowUIDToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ZoomInToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ZoomOutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
End Class
