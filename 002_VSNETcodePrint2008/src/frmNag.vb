''' <summary>
''' Reminds the user, after a run, that this copy is unregistered.
''' </summary>
Friend Class frmNag
    Inherits Form

    ''' <summary>
    ''' Lays out the whole dialog here: the label fills whatever space the bottom-docked button
    ''' leaves.
    ''' </summary>
    Public Sub New()
        Dim lblNag As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, _
            .Text = "This copy of " & g_ProductName & " is not registered." & vbCrLf & vbCrLf & _
                    "An unregistered copy marks its output and limits printing and export." & vbCrLf & _
                    "Choose Register on the add-in's menu to enter your registration code."}
        ' Setting DialogResult means a click closes a modal ShowDialog call with OK, so the button
        ' needs no Click handler.
        Dim cmdOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        ' The Fill control must come first in the collection, because docking is laid out from the
        ' last control back, so the button claims the bottom strip before the label fills the
        ' rest.
        Controls.AddRange(New Control() {lblNag, cmdOK})
        Text = "Unregistered copy"
        ClientSize = New Size(440, 160)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ' Enter presses OK and gives the same result.
        AcceptButton = cmdOK
    End Sub

End Class
