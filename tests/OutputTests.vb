Public Class OutputTests
    <Fact>
    Public Sub PreviewCurrentSolutionShowsBothProjects()
        Session.Run(
            Sub(s)
                s.Exec("Preview_CurrentSolution")
                Dim text = s.PreviewText()
                Console.WriteLine(text)
                Console.WriteLine(String.Join(vbLf, s.Dialogs))
            End Sub)
    End Sub
End Class
