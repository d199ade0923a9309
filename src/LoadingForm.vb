Public Class LoadingForm
    ' Shown modeless while the data and the tree are loaded; the caller sets lblLoad and pbrLoad
    ' and refreshes them, as no message loop runs meanwhile.
End Class
