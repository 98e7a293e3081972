''' <summary>
''' Takes the user name and the registration codes into the Registration options and saves them.
''' They are checked at the start of the next run.
''' </summary>
Friend Class frmRegister
    Inherits Form

    ''' <summary>
    ''' The three text boxes are created by AddField in the constructor, not here, so each one gets
    ''' its label and position together with it.
    ''' </summary>
    Private txtUserName As TextBox
    Private txtRegistrationCode As TextBox
    Private txtUpgradeCode As TextBox
    ''' <summary>
    ''' cmdOK has no DialogResult, so the form closes only through its Click handler, which saves
    ''' first. cmdCancel's DialogResult of Cancel closes a dialog shown with ShowDialog without
    ''' touching the options.
    ''' </summary>
    Private WithEvents cmdOK As New Button With {.Text = "OK", .Location = New Point(296, 112), .Width = 75}
    Private cmdCancel As New Button With {.Text = "Cancel", .Location = New Point(377, 112), .Width = 75, .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' The boxes start from the current g_objOptions.Registration values, so reopening the dialog
    ''' shows what was saved last. The Top values 12, 44 and 76 put the rows 32 pixels apart.
    ''' </summary>
    Public Sub New()
        With g_objOptions.Registration
            txtUserName = AddField("User name:", .UserName, 12)
            txtRegistrationCode = AddField("Registration code:", .RegistrationCode_DeveloperSuite, 44)
            txtUpgradeCode = AddField("Upgrade registration code:", .UpgradeRegistrationCode, 76)
        End With
        Controls.AddRange(New Control() {cmdOK, cmdCancel})
        Text = "Register"
        ClientSize = New Size(464, 148)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Private Function AddField(ByVal Caption As String, ByVal Value As String, ByVal Top As Integer) As TextBox
        Dim txt As New TextBox With {.Text = Value, .Location = New Point(192, Top), .Width = 260}
        ' The label sits at x 12, 3 pixels lower than its text box at x 192, so that it lines up
        ' with the box's text.
        Controls.Add(New Label With {.Text = Caption, .Location = New Point(12, Top + 3), .AutoSize = True})
        Controls.Add(txt)
        Return txt
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' The three texts are copied exactly as typed, with no trimming or checking here.
        ' SaveOptions persists them before Close.
        g_objOptions.Registration.UserName = txtUserName.Text
        g_objOptions.Registration.RegistrationCode_DeveloperSuite = txtRegistrationCode.Text
        g_objOptions.Registration.UpgradeRegistrationCode = txtUpgradeCode.Text
        g_objOptions.SaveOptions()
        Close()
    End Sub

End Class
