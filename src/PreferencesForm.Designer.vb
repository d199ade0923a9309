<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreferencesForm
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.tabPaths = New System.Windows.Forms.TabPage()
        Me.numPollInterval = New System.Windows.Forms.NumericUpDown()
        Me.chkPolling = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkAutonumber = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtArchitecture = New System.Windows.Forms.TextBox()
        Me.txtDiagrams = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tabPreferences = New System.Windows.Forms.TabControl()
        Me.tabPaths.SuspendLayout()
        CType(Me.numPollInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPreferences.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(396, 534)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(195, 36)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(318, 432)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(89, 39)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(439, 432)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(89, 39)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'tabPaths
        '
        Me.tabPaths.Controls.Add(Me.numPollInterval)
        Me.tabPaths.Controls.Add(Me.chkPolling)
        Me.tabPaths.Controls.Add(Me.Label5)
        Me.tabPaths.Controls.Add(Me.Label4)
        Me.tabPaths.Controls.Add(Me.OK_Button)
        Me.tabPaths.Controls.Add(Me.Cancel_Button)
        Me.tabPaths.Controls.Add(Me.chkAutonumber)
        Me.tabPaths.Controls.Add(Me.Label3)
        Me.tabPaths.Controls.Add(Me.Label2)
        Me.tabPaths.Controls.Add(Me.txtArchitecture)
        Me.tabPaths.Controls.Add(Me.txtDiagrams)
        Me.tabPaths.Controls.Add(Me.btnBrowse)
        Me.tabPaths.Controls.Add(Me.Label1)
        Me.tabPaths.Location = New System.Drawing.Point(4, 34)
        Me.tabPaths.Margin = New System.Windows.Forms.Padding(4)
        Me.tabPaths.Name = "tabPaths"
        Me.tabPaths.Padding = New System.Windows.Forms.Padding(4)
        Me.tabPaths.Size = New System.Drawing.Size(598, 547)
        Me.tabPaths.TabIndex = 0
        Me.tabPaths.Text = "Paths"
        Me.tabPaths.UseVisualStyleBackColor = True
        '
        'numPollInterval
        '
        Me.numPollInterval.Location = New System.Drawing.Point(241, 255)
        Me.numPollInterval.Maximum = New Decimal(New Integer() {1800, 0, 0, 0})
        Me.numPollInterval.Name = "numPollInterval"
        Me.numPollInterval.Size = New System.Drawing.Size(72, 30)
        Me.numPollInterval.TabIndex = 10
        '
        'chkPolling
        '
        Me.chkPolling.AutoSize = True
        Me.chkPolling.Location = New System.Drawing.Point(241, 217)
        Me.chkPolling.Name = "chkPolling"
        Me.chkPolling.Size = New System.Drawing.Size(22, 21)
        Me.chkPolling.TabIndex = 9
        Me.chkPolling.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 255)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(193, 25)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Polling interval (sec):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 217)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(177, 25)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Check for updates:"
        '
        'chkAutonumber
        '
        Me.chkAutonumber.AutoSize = True
        Me.chkAutonumber.Location = New System.Drawing.Point(241, 139)
        Me.chkAutonumber.Name = "chkAutonumber"
        Me.chkAutonumber.Size = New System.Drawing.Size(22, 21)
        Me.chkAutonumber.TabIndex = 6
        Me.chkAutonumber.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 139)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(210, 25)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Auto Renumber Nodes"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 103)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(175, 25)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Architecture Label:"
        '
        'txtArchitecture
        '
        Me.txtArchitecture.Location = New System.Drawing.Point(241, 103)
        Me.txtArchitecture.Margin = New System.Windows.Forms.Padding(4)
        Me.txtArchitecture.Name = "txtArchitecture"
        Me.txtArchitecture.Size = New System.Drawing.Size(297, 30)
        Me.txtArchitecture.TabIndex = 3
        '
        'txtDiagrams
        '
        Me.txtDiagrams.Location = New System.Drawing.Point(241, 32)
        Me.txtDiagrams.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDiagrams.Name = "txtDiagrams"
        Me.txtDiagrams.Size = New System.Drawing.Size(297, 30)
        Me.txtDiagrams.TabIndex = 0
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(439, 61)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(99, 35)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse.."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 32)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(172, 25)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Save Diagrams in:"
        '
        'tabPreferences
        '
        Me.tabPreferences.Controls.Add(Me.tabPaths)
        Me.tabPreferences.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabPreferences.Location = New System.Drawing.Point(0, 0)
        Me.tabPreferences.Margin = New System.Windows.Forms.Padding(4)
        Me.tabPreferences.Name = "tabPreferences"
        Me.tabPreferences.SelectedIndex = 0
        Me.tabPreferences.Size = New System.Drawing.Size(606, 585)
        Me.tabPreferences.TabIndex = 1
        '
        'PreferencesForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(606, 585)
        Me.Controls.Add(Me.tabPreferences)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PreferencesForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preferences"
        Me.tabPaths.ResumeLayout(False)
        Me.tabPaths.PerformLayout()
        CType(Me.numPollInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPreferences.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents dlgFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents tabPaths As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtArchitecture As System.Windows.Forms.TextBox
    Friend WithEvents txtDiagrams As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tabPreferences As System.Windows.Forms.TabControl
    Friend WithEvents chkAutonumber As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numPollInterval As NumericUpDown
    Friend WithEvents chkPolling As CheckBox
End Class
