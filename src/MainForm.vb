Imports System.Threading
Imports System.Data.SqlClient
Imports OCDb.BO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field here is declared WithEvents, so a method with a matching Handles clause
    ''' receives its events, and assigning a different instance to the field moves that binding to
    ''' the new object. Friend scope lets other code in the same assembly reach these controls
    ''' directly.
    ''' </summary>
    Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dgvSQL As System.Windows.Forms.DataGridView
    Friend WithEvents btnExcelSQL As System.Windows.Forms.Button
    ''' <summary>
    ''' A SaveFileDialog only offers a path: after ShowDialog returns OK, the chosen name is read
    ''' from FileName, and writing the file is left to the caller.
    ''' </summary>
    Friend WithEvents dlgSaveExcel As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnExcelSearch As System.Windows.Forms.Button
    Friend WithEvents showConnectionsDiagram As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateAllocatedBaselineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbChild1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbParent As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dgvOrphans As System.Windows.Forms.DataGridView
    Friend WithEvents btnExcelOrphans As System.Windows.Forms.Button
    Friend WithEvents btnOrphans As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Radio buttons uncheck each other only when they share the same parent container, so moving
    ''' one into another panel breaks that exclusivity.
    ''' </summary>
    Friend WithEvents radShowAll As System.Windows.Forms.RadioButton
    Friend WithEvents radShowOrphansOnly As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents cmbChild3 As ComboBox
    Friend WithEvents cmbChild2 As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents txtChoiceDescription As TextBox
    Friend WithEvents txtRelDescription As TextBox
    Friend WithEvents pnlRel As Panel
    Friend WithEvents pnlChoice As Panel
    Friend WithEvents ShowUIDToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label12 As Label
    Friend WithEvents cmbChild4 As ComboBox
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents NetworkExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents unlockFFBD As ToolStripMenuItem
    Friend WithEvents unlockInterface As ToolStripMenuItem
    ''' <summary>
    ''' After ShowDialog returns OK, the folder the user picked is read from SelectedPath; on Cancel
    ''' that property keeps whatever it held before.
    ''' </summary>
    Friend WithEvents dlgDiagramFolder As FolderBrowserDialog

    ''' <summary>
    ''' Dim at class level declares a Private field, so this is visible only inside MainForm, and it
    ''' holds Nothing until some code assigns it.
    ''' </summary>
    Dim license As String
    ''' <summary>
    ''' This flag, closePollThread and safeToCloseMainForm are the state shared between the poll
    ''' callback and the form's closing path.
    ''' </summary>
    Private inPoll As Boolean 'BOOLEAN VALUES ALLOW SOME OPERATION IN THE POLL THREAD TO COMPLETE BEFORE ATTEMPTING TO CLOSE CONNECTIONS
    'Application level "globals" that can be "inherited" by any user control at runtime.
    Private user As String

End Class
