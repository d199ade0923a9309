''' <summary>
''' Shows the trial licence notice with the days remaining that were passed in, and closes on OK.
''' </summary>
Public Class frmSplash

    Public Sub New(ByVal trialDays As String)
        InitializeComponent()
        lblTrial.Text = "This is a trial licence." & vbCrLf & "Days remaining: " & trialDays
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
