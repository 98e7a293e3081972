' The toolbar, the preview window's own buttons, Register, Help and About, each from the start.
Public Class ToolbarTests
    ''' <summary>
    ''' The add-in's assembly gives both the folder holding config\Help.txt and the version shown in
    ''' the About text.
    ''' </summary>
    Private Shared ReadOnly AddIn As Assembly = GetType(VSNETcodePrint2008.Connect).Assembly

    <Fact>
    Public Sub ShowToolbarAddsAndRemovesTheBarAndKeepsItsPosition()
        Session.RunKeepingOptions(
            Sub(s)
                s.Exec("ShowToolbar")
                Dim bar = Toolbar(s)
                Assert.True(s.Dte.Bars.ToolPanel.Controls.Contains(bar.Strip))
                ' MenuFace reads the FaceId of the Show Toolbar menu button; the test expects 990
                ' while the bar is shown and 0 once it is removed.
                Assert.Equal(990, MenuFace(s))
                ' The position is moved before hiding so that the third ShowToolbar can be checked
                ' for restoring row 3 and left 40 from a freshly fetched bar.
                bar.RowIndex = 3 : bar.Left = 40
                s.Exec("ShowToolbar")
                Assert.DoesNotContain(bar.Strip, s.Dte.Bars.ToolPanel.Controls.Cast(Of Control))
                Assert.Equal(0, MenuFace(s))
                s.Exec("ShowToolbar")
                Assert.Equal({3, 40}, {Toolbar(s).RowIndex, Toolbar(s).Left})
            End Sub)
    End Sub

    <Fact>
    Public Sub PrintWhatComboChoosesTheScopeOfTheToolbarPreview()
        Session.RunKeepingOptions(
            Sub(s)
                s.Exec("ShowToolbar")
                ' The scope is chosen before the click, and "/edit" opens ShapeTools.vb, so
                ' Current ProjectItem must preview only that file and leave out Circle from
                ' elsewhere in the project.
                ToolbarItems(s).OfType(Of ToolStripComboBox).Single().SelectedItem = "Current ProjectItem"
                s.Click(AddressOf ToolbarItems(s).First(Function(i) i.Text = "Preview").PerformClick)
                Dim text = s.PreviewText()
                Assert.Contains("Module ShapeTools", text)
                Assert.DoesNotContain("Class Circle", text)
            End Sub, "/edit", "ShapesVB/ShapeTools.vb")
    End Sub

    <Fact>
    Public Sub PreviewWindowSaveButtonExportsThePreviewedDocument()
        Dim file = Path.Combine(Path.GetTempPath(), "toolbar_save_test.html")
        ' Deleting first keeps a file left by an earlier run from passing the assertion below.
        IO.File.Delete(file)
        Try
            Session.RunKeepingOptions(
                Sub(s)
                    s.Exec("Preview_CurrentProjectItem")
                    ' Answer is set only after the preview opens, so it applies to the Save
                    ' dialog. A window with fewer than two combo boxes returns False and is
                    ' cancelled and closed by AnswerModal.
                    s.Answer = Function(f)
                                   Dim boxes = Session.AllControls(f).OfType(Of ComboBox).ToList()
                                   If boxes.Count < 2 Then Return False
                                   boxes(0).SelectedIndex = 2
                                   boxes(1).Text = file
                                   Session.AllControls(f).OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                                   Return True
                               End Function
                    Dim preview = Application.OpenForms.Cast(Of Form).First(Function(f) f.GetType().Name = "frmPreview")
                    s.Click(AddressOf Session.AllControls(preview).OfType(Of C1.Win.C1Preview.C1PrintPreviewControl).Single().ToolBars.File.Save.PerformClick)
                End Sub, "/edit", "ShapesVB/ShapeTools.vb")
            ' The file is read after Run has returned, by which point every form is closed and the
            ' host is disconnected.
            Assert.Contains("Module ShapeTools", IO.File.ReadAllText(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub RegisterStoresWhatIsTypedAndTheCopyStaysUnregistered()
        Session.RunKeepingOptions(
            Sub(s)
                s.Answer = Function(f)
                               ' Only the register window is filled in: its first text box gets
                               ' the name and its second gets the code, and then its accept button
                               ' is pressed.
                               If f.GetType().Name <> "frmRegister" Then Return False
                               Dim boxes = Session.AllControls(f).OfType(Of TextBox).ToList()
                               boxes(0).Text = "A User" : boxes(1).Text = "1234-5678"
                               f.AcceptButton.PerformClick()
                               Return True
                           End Function
                s.Exec("Register")
                ' Clearing Answer lets the About window that follows simply be recorded and
                ' closed.
                s.Answer = Nothing
                ' The options are read back through the add-in's own isolated storage, and
                ' RunKeepingOptions writes the earlier file back afterwards.
                Dim saved = Session.OptionsFile().SelectSingleNode("//Registration")
                Assert.Equal("A User", saved.Attributes("UserName").Value)
                Assert.Equal("1234-5678", saved.Attributes("RegistrationCode_DeveloperSuite").Value)
                ' The check itself next runs at the next start or print run, and throws there on the key placeholders.
                s.Exec("About")
                Assert.Contains("Unregistered copy", s.Dialogs.Last())
            End Sub)
    End Sub

    <Fact>
    Public Sub HelpAndAboutShowTheirText()
        Session.RunKeepingOptions(
            Sub(s)
                s.Exec("ShowToolbar")
                s.Click(AddressOf ToolbarItems(s).First(Function(i) i.Text = "Help").PerformClick)
                ' The help window is still open because only modal windows are answered and
                ' closed.
                Dim help = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType().Name = "frmHelp")
                Assert.Equal(IO.File.ReadAllText(Path.Combine(Path.GetDirectoryName(AddIn.Location), "config", "Help.txt")).Trim(),
                             Session.AllControls(help).OfType(Of TextBox).Single().Text.Trim())
                s.Exec("About")
                ' The About window must be the only modal window recorded. Its entry joins the
                ' type name, caption and every label and text box text, each separated by a space.
                Assert.Equal("frmAbout: About VSNETcodePrint2008 VSNETcodePrint2008" & vbCrLf & "Version " & AddIn.GetName().Version.ToString() &
                             vbCrLf & vbCrLf & "Unregistered copy", s.Dialogs.Single())
            End Sub)
    End Sub

    Private Shared Function Toolbar(s As Session) As VSHost.Bar
        Return DirectCast(s.Dte.Bars("VSNetcodePrintToolbar"), VSHost.Bar)
    End Function

    Private Shared Function ToolbarItems(s As Session) As IEnumerable(Of ToolStripItem)
        Return Toolbar(s).Strip.Items.Cast(Of ToolStripItem)
    End Function

    Private Shared Function MenuFace(s As Session) As Integer
        Dim items = s.Dte.Bars.MenuStrip.Items.OfType(Of ToolStripMenuItem).Single(Function(i) i.Text = "VS.NETcodePri&nt").DropDownItems
        ' The menu item's Tag holds the VSHost.BarButton, whose FaceId shows the toolbar's state.
        Return DirectCast(items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Show Toolbar").Tag, VSHost.BarButton).FaceId
    End Function
End Class
