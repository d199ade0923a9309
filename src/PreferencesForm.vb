' Edits a Preferences object supplied by the caller. Load copies its values into the controls. The
' two checkbox handlers and the interval handler write back at once and start, stop or re-time the
' poll timer on Main.frm. The diagram path and architecture heading are written only when OK is
' clicked, and Cancel does not undo changes already written.
Imports OCDb.BO
Imports System.Threading

Public Class PreferencesForm
    Dim prefs As Preferences
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByRef _prefs As OCDb.BO.Preferences)
        prefs = _prefs
        InitializeComponent()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'Set preferences
        prefs.diagramPath = txtDiagrams.Text
        prefs.architectureHeading = txtArchitecture.Text

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        If dlgFolder.ShowDialog = vbOK Then
            txtDiagrams.Text = dlgFolder.SelectedPath
        End If
    End Sub

    Private Sub PreferencesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Populate boxes with saved values
        txtDiagrams.Text = prefs.diagramPath
        txtArchitecture.Text = prefs.architectureHeading
        chkAutonumber.Checked = prefs.autoNumber
        chkPolling.Checked = prefs.polling
        ' Setting Checked and Value here raises the change handlers below when the value differs
        ' from the control's current one, so loading can itself touch the poll timer. The checkbox
        ' is set first, so the interval handler sees the loaded polling state.
        numPollInterval.Value = prefs.pollingInterval

        'disable polling if the database is not SQL Server
        If Main.frmProjectSelect.projectName.dbType <> "SQLServer" Then
            chkPolling.Enabled = False
            numPollInterval.Enabled = False
        End If
    End Sub
    Private Sub chkAutonumber_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutonumber.CheckedChanged
        prefs.autoNumber = chkAutonumber.Checked
    End Sub
    Private Sub chkPolling_CheckedChanged(sender As Object, e As EventArgs) Handles chkPolling.CheckedChanged
        prefs.polling = chkPolling.Checked
        If Not Main.frm Is Nothing Then
            If chkPolling.Checked Then
                If Not Main.frm.pollThread Is Nothing Then
                    ' A due time of 0 fires the first poll at once, and the period is converted
                    ' from seconds to milliseconds, e.g. 5 becomes 5000.
                    Main.frm.pollThread.Change(0, prefs.pollingInterval * 1000) 'turned on, resume
                Else
                    ' No timer exists yet, so PollStart creates it.
                    Main.frm.PollStart()
                End If
            ElseIf chkPolling.Checked = False Then
                ' Infinite for both arguments pauses the timer without disposing it, so turning
                ' polling back on can resume it.
                Main.frm.pollThread.Change(Timeout.Infinite, Timeout.Infinite) 'suspend
            End If
        End If

    End Sub
    Private Sub numPollInterval_ValueChanged(sender As Object, e As EventArgs) Handles numPollInterval.ValueChanged
        prefs.pollingInterval = Convert.ToInt32(numPollInterval.Value)
        If Not Main.frm Is Nothing Then
            If chkPolling.Checked Then
                Main.frm.pollThread.Change(0, prefs.pollingInterval * 1000) 'update timer
            End If
        End If
    End Sub
End Class
