Public Class About

    Public Sub New(license As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If license = "permanent" Then
            lblVersion.Text = "This copy is licensed."
        End If

        txtVersion.Text = String.Format("Capability Architect {0} by Contoso {0} Version {1}", Environment.NewLine, Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString)
        txtCopyright.Text = My.Application.Info.Copyright
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
