''' <summary>
''' Product, version and the registered user, or that the copy is unregistered.
''' </summary>
Friend Class frmAbout
    Inherits Form

    Public Sub New()
        ' Any one of the five language flags being set counts as registered, so registering a
        ' single language is enough to show the user name.
        Dim Registered As Boolean = g_RegisteredLanguages.Basic Or g_RegisteredLanguages.CSharp Or _
            g_RegisteredLanguages.JSharp Or g_RegisteredLanguages.ASP Or g_RegisteredLanguages.CSS
        Dim lblAbout As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, _
            .Text = g_ProductName & vbCrLf & g_ProductVersion & vbCrLf & vbCrLf & _
                    If(Registered, "Registered to " & g_objOptions.Registration.UserName, "Unregistered copy")}
        Dim cmdOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        ' The button comes last in the collection, so it is docked first and takes the bottom
        ' edge; the filled label then gets the space left.
        Controls.AddRange(New Control() {lblAbout, cmdOK})
        Text = "About " & g_ProductName
        ClientSize = New Size(360, 180)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        AcceptButton = cmdOK
    End Sub

End Class
