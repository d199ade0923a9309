<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoadingForm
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
        Me.lblLoad = New System.Windows.Forms.Label()
        Me.pbrLoad = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'lblLoad
        '
        Me.lblLoad.Location = New System.Drawing.Point(12, 12)
        Me.lblLoad.Name = "lblLoad"
        Me.lblLoad.Size = New System.Drawing.Size(316, 20)
        Me.lblLoad.TabIndex = 0
        Me.lblLoad.Text = "Loading"
        '
        'pbrLoad
        '
        Me.pbrLoad.Location = New System.Drawing.Point(12, 38)
        Me.pbrLoad.Maximum = 100
        Me.pbrLoad.Minimum = 0
        Me.pbrLoad.Name = "pbrLoad"
        Me.pbrLoad.Size = New System.Drawing.Size(316, 20)
        Me.pbrLoad.TabIndex = 1
        '
        'LoadingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(340, 70)
        Me.ControlBox = False
        Me.Controls.Add(Me.pbrLoad)
        Me.Controls.Add(Me.lblLoad)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "LoadingForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Capability Architect"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblLoad As System.Windows.Forms.Label
    Friend WithEvents pbrLoad As System.Windows.Forms.ProgressBar
End Class
