''' <summary>
''' The add-in's help: the text of config\Help.txt beside the add-in, shown read-only.
''' </summary>
Friend Class frmHelp
    Inherits Form

    Private txtHelp As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}

    Public Sub New()
        Text = "Help"
        ClientSize = New Size(600, 440)
        Controls.Add(txtHelp)
    End Sub

    ''' <summary>
    ''' Navigator and Parameter would pick a page of a compiled help file; the text has one page.
    ''' </summary>
    Friend Sub DisplayHelp(ByVal Navigator As HelpNavigator, ByVal Parameter As Object)
        Try
            txtHelp.Lines = IO.File.ReadAllLines(IO.Path.Combine(getAddinPath(), "config", "Help.txt"))
            Show()
        Catch ex As Exception
            ShowError(ex, "Help")
        End Try
    End Sub

End Class
