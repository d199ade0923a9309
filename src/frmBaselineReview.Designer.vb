<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaselineReview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaselineReview))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnExcelSQL = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtOrderBy = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnSQL = New System.Windows.Forms.Button()
        Me.txtCriteria = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lstFields = New System.Windows.Forms.ListBox()
        Me.cmbBaseline = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.dgvBaseline = New System.Windows.Forms.DataGridView()
        Me.dlgSaveExcel = New System.Windows.Forms.SaveFileDialog()
        Me.lblQuery = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvBaseline, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnExcelSQL)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblQuery)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label6)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtOrderBy)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnSQL)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtCriteria)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label7)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstFields)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmbBaseline)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label8)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvBaseline)
        Me.SplitContainer1.Size = New System.Drawing.Size(1196, 511)
        Me.SplitContainer1.SplitterDistance = 204
        Me.SplitContainer1.TabIndex = 0
        '
        'btnExcelSQL
        '
        Me.btnExcelSQL.BackgroundImage = My.Resources.Resources.excel_icon_2
        Me.btnExcelSQL.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnExcelSQL.Location = New System.Drawing.Point(1049, 128)
        Me.btnExcelSQL.Name = "btnExcelSQL"
        Me.btnExcelSQL.Size = New System.Drawing.Size(52, 50)
        Me.btnExcelSQL.TabIndex = 23
        Me.btnExcelSQL.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(579, 99)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(63, 13)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "ORDER BY"
        '
        'txtOrderBy
        '
        Me.txtOrderBy.Location = New System.Drawing.Point(667, 96)
        Me.txtOrderBy.Name = "txtOrderBy"
        Me.txtOrderBy.Size = New System.Drawing.Size(368, 20)
        Me.txtOrderBy.TabIndex = 20
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(597, 46)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "WHERE"
        '
        'btnSQL
        '
        Me.btnSQL.Location = New System.Drawing.Point(874, 140)
        Me.btnSQL.Name = "btnSQL"
        Me.btnSQL.Size = New System.Drawing.Size(159, 26)
        Me.btnSQL.TabIndex = 18
        Me.btnSQL.Text = "Execute SQL"
        Me.btnSQL.UseVisualStyleBackColor = True
        '
        'txtCriteria
        '
        Me.txtCriteria.Location = New System.Drawing.Point(667, 43)
        Me.txtCriteria.Name = "txtCriteria"
        Me.txtCriteria.Size = New System.Drawing.Size(368, 20)
        Me.txtCriteria.TabIndex = 17
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(466, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Select Fields"
        '
        'lstFields
        '
        Me.lstFields.FormattingEnabled = True
        Me.lstFields.Location = New System.Drawing.Point(450, 43)
        Me.lstFields.MultiColumn = True
        Me.lstFields.Name = "lstFields"
        Me.lstFields.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstFields.Size = New System.Drawing.Size(100, 121)
        Me.lstFields.TabIndex = 14
        '
        'cmbBaseline
        '
        Me.cmbBaseline.FormattingEnabled = True
        Me.cmbBaseline.Location = New System.Drawing.Point(22, 42)
        Me.cmbBaseline.Name = "cmbBaseline"
        Me.cmbBaseline.Size = New System.Drawing.Size(403, 21)
        Me.cmbBaseline.TabIndex = 13
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(34, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Select Baseline"
        '
        'dgvBaseline
        '
        Me.dgvBaseline.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvBaseline.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvBaseline.Location = New System.Drawing.Point(0, 0)
        Me.dgvBaseline.Name = "dgvBaseline"
        Me.dgvBaseline.Size = New System.Drawing.Size(1196, 303)
        Me.dgvBaseline.TabIndex = 0
        '
        'dlgSaveExcel
        '
        Me.dlgSaveExcel.Filter = "Excel Files|*.xlsx|All Files|*.*"
        '
        'lblQuery
        '
        Me.lblQuery.AutoSize = True
        Me.lblQuery.Location = New System.Drawing.Point(16, 176)
        Me.lblQuery.Name = "lblQuery"
        Me.lblQuery.Size = New System.Drawing.Size(35, 13)
        Me.lblQuery.TabIndex = 22
        Me.lblQuery.Text = "Query"
        '
        'frmBaselineReview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1196, 511)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBaselineReview"
        Me.Text = "Review Baseline"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvBaseline, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents Label7 As Label
    Friend WithEvents lstFields As ListBox
    Friend WithEvents cmbBaseline As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtOrderBy As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents btnSQL As Button
    Friend WithEvents txtCriteria As TextBox
    Friend WithEvents dgvBaseline As DataGridView
    Friend WithEvents btnExcelSQL As Button
    Friend WithEvents dlgSaveExcel As SaveFileDialog
    Friend WithEvents lblQuery As Label
End Class
