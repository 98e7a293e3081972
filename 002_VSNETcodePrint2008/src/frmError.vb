''' <summary>
''' Shows an error: its message, the stage it happened at, and the details.
''' </summary>
Friend Class frmError
    Inherits Form

    Private txtDetails As New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill}
    Private lblMessage As New Label With {.Dock = DockStyle.Top, .Height = 64, .Padding = New Padding(6)}
    Private cmdOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New()
        Text = "Error"
        ClientSize = New Size(560, 320)
        StartPosition = FormStartPosition.CenterScreen
        ' In this order the button docks to the bottom first, then the label to the top, and the
        ' text box fills what remains.
        Controls.AddRange(New Control() {txtDetails, lblMessage, cmdOK})
        AcceptButton = cmdOK
    End Sub

    Friend Sub ShowError(ByVal e As Exception, ByVal Stage As String)
        lblMessage.Text = e.Message & vbCrLf & vbCrLf & "Stage: " & Stage
        ' Exception.ToString adds the type and stack trace; with WordWrap off each trace line
        ' stays whole.
        txtDetails.Text = e.ToString()
        ' ShowDialog is modal, so ShowError returns only after the dialog closes.
        ShowDialog()
    End Sub

End Class
