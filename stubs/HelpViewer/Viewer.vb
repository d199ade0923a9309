' Stand-in for the help viewer (Mono's Help.ShowHelp starts the program named by MONO_HELP_VIEWER
' with the help file). The help's content is not in the repository, so this only shows which file
' it was asked to open.
' Usage: MONO_HELP_VIEWER=<path>/HelpViewer.exe, or mono HelpViewer.exe <file>
Module Viewer
    Sub Main(ByVal args() As String)
        MessageBox.Show("Asked to open: " & String.Join(" ", args), "Help viewer stand-in")
    End Sub
End Module
