<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProjectSelect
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
        Me.rbnSQLServer = New System.Windows.Forms.RadioButton()
        Me.rbnAccess = New System.Windows.Forms.RadioButton()
        Me.grpSQLServer = New System.Windows.Forms.GroupBox()
        Me.picSQLServer = New System.Windows.Forms.PictureBox()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.rbnWindowsLogin = New System.Windows.Forms.RadioButton()
        Me.rbnSqlLogin = New System.Windows.Forms.RadioButton()
        Me.lblLogin = New System.Windows.Forms.Label()
        Me.txtLogin = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.grpAccess = New System.Windows.Forms.GroupBox()
        Me.txtAccessPath = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.dlgOpenAccess = New System.Windows.Forms.OpenFileDialog()
        Me.grpSQLServer.SuspendLayout()
        CType(Me.picSQLServer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAccess.SuspendLayout()
        Me.SuspendLayout()
        '
        'rbnSQLServer
        '
        Me.rbnSQLServer.Checked = True
        Me.rbnSQLServer.Image = Global.OCDb.App.My.Resources.Resources.microsoft_sql_server_icon
        Me.rbnSQLServer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbnSQLServer.Location = New System.Drawing.Point(12, 12)
        Me.rbnSQLServer.Name = "rbnSQLServer"
        Me.rbnSQLServer.Size = New System.Drawing.Size(190, 40)
        Me.rbnSQLServer.TabIndex = 0
        Me.rbnSQLServer.TabStop = True
        Me.rbnSQLServer.Text = "SQL Server"
        Me.rbnSQLServer.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rbnSQLServer.UseVisualStyleBackColor = True
        '
        'rbnAccess
        '
        Me.rbnAccess.Image = Global.OCDb.App.My.Resources.Resources.Access
        Me.rbnAccess.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbnAccess.Location = New System.Drawing.Point(218, 12)
        Me.rbnAccess.Name = "rbnAccess"
        Me.rbnAccess.Size = New System.Drawing.Size(190, 40)
        Me.rbnAccess.TabIndex = 1
        Me.rbnAccess.Text = "Access"
        Me.rbnAccess.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rbnAccess.UseVisualStyleBackColor = True
        '
        'grpSQLServer
        '
        Me.grpSQLServer.Controls.Add(Me.picSQLServer)
        Me.grpSQLServer.Controls.Add(Me.lblServer)
        Me.grpSQLServer.Controls.Add(Me.txtServer)
        Me.grpSQLServer.Controls.Add(Me.lblDatabase)
        Me.grpSQLServer.Controls.Add(Me.txtDatabase)
        Me.grpSQLServer.Controls.Add(Me.rbnWindowsLogin)
        Me.grpSQLServer.Controls.Add(Me.rbnSqlLogin)
        Me.grpSQLServer.Controls.Add(Me.lblLogin)
        Me.grpSQLServer.Controls.Add(Me.txtLogin)
        Me.grpSQLServer.Controls.Add(Me.lblPassword)
        Me.grpSQLServer.Controls.Add(Me.txtPassword)
        Me.grpSQLServer.Location = New System.Drawing.Point(12, 58)
        Me.grpSQLServer.Name = "grpSQLServer"
        Me.grpSQLServer.Size = New System.Drawing.Size(396, 170)
        Me.grpSQLServer.TabIndex = 2
        Me.grpSQLServer.TabStop = False
        Me.grpSQLServer.Text = "SQL Server"
        '
        'picSQLServer
        '
        Me.picSQLServer.Image = Global.OCDb.App.My.Resources.Resources.sql2008
        Me.picSQLServer.Location = New System.Drawing.Point(300, 20)
        Me.picSQLServer.Name = "picSQLServer"
        Me.picSQLServer.Size = New System.Drawing.Size(86, 50)
        Me.picSQLServer.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picSQLServer.TabIndex = 0
        Me.picSQLServer.TabStop = False
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(10, 25)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(41, 13)
        Me.lblServer.TabIndex = 1
        Me.lblServer.Text = "Server:"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(90, 22)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(200, 20)
        Me.txtServer.TabIndex = 2
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(10, 52)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(56, 13)
        Me.lblDatabase.TabIndex = 3
        Me.lblDatabase.Text = "Database:"
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(90, 49)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(200, 20)
        Me.txtDatabase.TabIndex = 4
        '
        'rbnWindowsLogin
        '
        Me.rbnWindowsLogin.AutoSize = True
        Me.rbnWindowsLogin.Checked = True
        Me.rbnWindowsLogin.Location = New System.Drawing.Point(13, 80)
        Me.rbnWindowsLogin.Name = "rbnWindowsLogin"
        Me.rbnWindowsLogin.Size = New System.Drawing.Size(96, 17)
        Me.rbnWindowsLogin.TabIndex = 5
        Me.rbnWindowsLogin.TabStop = True
        Me.rbnWindowsLogin.Text = "Windows login"
        Me.rbnWindowsLogin.UseVisualStyleBackColor = True
        '
        'rbnSqlLogin
        '
        Me.rbnSqlLogin.AutoSize = True
        Me.rbnSqlLogin.Location = New System.Drawing.Point(150, 80)
        Me.rbnSqlLogin.Name = "rbnSqlLogin"
        Me.rbnSqlLogin.Size = New System.Drawing.Size(106, 17)
        Me.rbnSqlLogin.TabIndex = 6
        Me.rbnSqlLogin.Text = "SQL Server login"
        Me.rbnSqlLogin.UseVisualStyleBackColor = True
        '
        'lblLogin
        '
        Me.lblLogin.AutoSize = True
        Me.lblLogin.Location = New System.Drawing.Point(10, 110)
        Me.lblLogin.Name = "lblLogin"
        Me.lblLogin.Size = New System.Drawing.Size(36, 13)
        Me.lblLogin.TabIndex = 7
        Me.lblLogin.Text = "Login:"
        '
        'txtLogin
        '
        Me.txtLogin.Location = New System.Drawing.Point(90, 107)
        Me.txtLogin.Name = "txtLogin"
        Me.txtLogin.Size = New System.Drawing.Size(200, 20)
        Me.txtLogin.TabIndex = 8
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(10, 137)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(56, 13)
        Me.lblPassword.TabIndex = 9
        Me.lblPassword.Text = "Password:"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(90, 134)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(200, 20)
        Me.txtPassword.TabIndex = 10
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'grpAccess
        '
        Me.grpAccess.Controls.Add(Me.txtAccessPath)
        Me.grpAccess.Controls.Add(Me.btnBrowse)
        Me.grpAccess.Location = New System.Drawing.Point(12, 234)
        Me.grpAccess.Name = "grpAccess"
        Me.grpAccess.Size = New System.Drawing.Size(396, 55)
        Me.grpAccess.TabIndex = 3
        Me.grpAccess.TabStop = False
        Me.grpAccess.Text = "Access database file"
        '
        'txtAccessPath
        '
        Me.txtAccessPath.Location = New System.Drawing.Point(10, 22)
        Me.txtAccessPath.Name = "txtAccessPath"
        Me.txtAccessPath.Size = New System.Drawing.Size(290, 20)
        Me.txtAccessPath.TabIndex = 0
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(306, 20)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(80, 23)
        Me.btnBrowse.TabIndex = 1
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.ForeColor = System.Drawing.Color.DarkRed
        Me.lblStatus.Location = New System.Drawing.Point(12, 296)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(230, 40)
        Me.lblStatus.TabIndex = 4
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(252, 300)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(333, 300)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dlgOpenAccess
        '
        Me.dlgOpenAccess.Filter = "Access Databases (*.mdb)|*.mdb|All Files (*.*)|*.*"
        Me.dlgOpenAccess.Title = "Open Project Database"
        '
        'ProjectSelect
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(420, 340)
        Me.Controls.Add(Me.rbnSQLServer)
        Me.Controls.Add(Me.rbnAccess)
        Me.Controls.Add(Me.grpSQLServer)
        Me.Controls.Add(Me.grpAccess)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProjectSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Capability Architect - Select Project"
        Me.grpSQLServer.ResumeLayout(False)
        Me.grpSQLServer.PerformLayout()
        CType(Me.picSQLServer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAccess.ResumeLayout(False)
        Me.grpAccess.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rbnSQLServer As System.Windows.Forms.RadioButton
    Friend WithEvents rbnAccess As System.Windows.Forms.RadioButton
    Friend WithEvents grpSQLServer As System.Windows.Forms.GroupBox
    Friend WithEvents picSQLServer As System.Windows.Forms.PictureBox
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents rbnWindowsLogin As System.Windows.Forms.RadioButton
    Friend WithEvents rbnSqlLogin As System.Windows.Forms.RadioButton
    Friend WithEvents lblLogin As System.Windows.Forms.Label
    Friend WithEvents txtLogin As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents grpAccess As System.Windows.Forms.GroupBox
    Friend WithEvents txtAccessPath As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents dlgOpenAccess As System.Windows.Forms.OpenFileDialog
End Class
