''' <summary>
''' Checks that starting the add-in on the sample solution with "/select ShapesVB" connects it
''' without error. The test finds the top menu by its caption and compares the captions of its
''' non-empty items, in order. It then clicks "Current Project Details" through Session.Click, which
''' records and closes each modal window. Finally it checks that the preview shows the project
''' details and that frmNag was the only modal window met.
''' </summary>
Public Class StartTests
    ''' <summary>The start connects the add-in with no error: its menu carries the captions of config\en-GB.xml, and a click reaches Connect.Exec.</summary>
    <Fact>
    Public Sub MenuCarriesTheMessageCaptionsAndAClickRunsItsCommand()
        Session.Run(
            Sub(s)
                Dim top = s.Dte.Bars.MenuStrip.Items.OfType(Of ToolStripMenuItem).Single(Function(i) i.Text = "VS.NETcodePri&nt")
                Dim names = top.DropDownItems.OfType(Of ToolStripMenuItem).Select(Function(i) i.Text).ToList()
                Assert.Equal({"Preview", "Print", "Export", "Show Toolbar", "Custom Selection", "Options", "Register", "Help", "About"}, names.Where(Function(n) n <> ""))
                Dim preview = top.DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Preview")
                Assert.Contains("Current ProjectItem", preview.DropDownItems.OfType(Of ToolStripItem).Select(Function(i) i.Text))
                s.Click(AddressOf preview.DropDownItems.OfType(Of ToolStripItem).First(Function(i) i.Text = "Current Project Details").PerformClick)
                Assert.Contains("Project Details", s.PreviewText())
                ' Each Dialogs entry begins "TypeName: ", so splitting on the colon leaves only
                ' the window type names.
                Assert.Equal({"frmNag"}, s.Dialogs.Select(Function(d) d.Split(":"c)(0)))
            End Sub, "/select", "ShapesVB")
    End Sub
End Class
