Imports System.Reflection
Imports System.Windows.Forms

''' <summary>Test helper: answers the modal dialogs (MsgBox, ShowDialog) that an action opens
''' and records their texts, so that tests can drive the program's own handlers.</summary>
Public Module Dialogs

    ''' <summary>Runs action; each modal dialog it opens is first passed to handle (if any), then
    ''' closed with answer unless handle closed it. Returns the texts of the dialogs, in order.</summary>
    Public Function Answering(ByVal answer As DialogResult, ByVal action As Action, Optional ByVal handle As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 20}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Modal AndAlso f.Visible Then
                                       seen.Add(TextOf(f))
                                       If handle IsNot Nothing Then handle(f)
                                       If f.Visible Then f.DialogResult = answer
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>A message box's message, else the dialog's caption.</summary>
    Public Function TextOf(ByVal f As Form) As String
        Dim fi = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(fi Is Nothing, f.Text, CStr(fi.GetValue(f)))
    End Function

End Module
