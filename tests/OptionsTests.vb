' The Options dialog (Connect.HandleOptions → frmOptions), answered as a user would. OK and disconnecting save the options
' file in isolated storage, so each test puts the user's file back afterwards.
Public Class OptionsTests

    <Fact>
    Public Sub OkSavesOptionsThatHoldAfterTheAddinIsLoadedAgain()
        ' These three check boxes are turned off in the first dialog and read back after the
        ' add-in is loaded again.
        Dim boxes = {"chkPrintTOC", "chkPrintConnections", "chkPrintLineNumbers"}
        Dim shown As Boolean() = Nothing, spacing As Boolean
        Session.RunKeepingOptions(
            Sub(s)
                ' Line spacing has no control that writes it: it is set in the file.
                Reconnect(s, Sub(x) DirectCast(x.SelectSingleNode("Options/Printer"), Xml.XmlElement).SetAttribute("LineSpacing", "150"))
                ' Each Page call selects that page's tree node before its controls are set, as a
                ' user would.
                Options(s, Sub(f)
                               Page(f, "Connecting Lines") : Ctl(Of CheckBox)(f, "chkPrintConnections").Checked = False
                               Page(f, "Line Numbers") : Ctl(Of CheckBox)(f, "chkPrintLineNumbers").Checked = False
                               Page(f, "Misc") : Ctl(Of CheckBox)(f, "chkPrintTOC").Checked = False
                               Page(f, "Fonts") : Ctl(Of ComboBox)(f, "cboFontSize").Text = "14"
                               ' The one printer here lists its paper sizes.
                               Dim papers = Ctl(Of ComboBox)(f, "cmbPaperSizes")
                               ' The paper size is picked by its display text; the saved file is
                               ' expected to hold PaperSize "1" for it.
                               papers.SelectedItem = papers.Items.Cast(Of Object).First(Function(p) p.ToString() = "US Letter")
                               ' One pattern per line in the box is saved joined by semicolons,
                               ' e.g. "*.css;*.aspx".
                               Page(f, "Exclude Folders and Files") : Ctl(Of TextBox)(f, "txtExcludeFiles").Text = "*.css" & vbCrLf & "*.aspx"
                           End Sub)
                ' The file is read after Options has returned, and so after OK has saved it.
                Dim saved = Session.OptionsFile()
                Assert.Equal("1", saved.SelectSingleNode("Options/Printer/@PaperSize").Value)
                Assert.Equal("*.css;*.aspx", saved.SelectSingleNode("Options/General/@ExcludeFiles").Value)
                Assert.Equal("0", saved.SelectSingleNode("Options/General/@PrintTOC").Value)
                Assert.Equal("0", saved.SelectSingleNode("Options/General/@PrintConnections").Value)
                Assert.Equal("0", saved.SelectSingleNode("Options/LineNumbers/@Print").Value)
                Assert.Equal("14", saved.SelectSingleNode("Options/Fonts/Font[@Name='Text']/@FontSize").Value)
                ' Reloading without a change makes the second dialog show what was saved, not what
                ' the first dialog's controls held.
                Reconnect(s)
                Options(s, Sub(f)
                               shown = boxes.Select(Function(n) Ctl(Of CheckBox)(f, n).Checked).ToArray()
                               ' The LineSpacing of 150 written into the file before the first
                               ' dialog is expected to select the 1.5-line radio button.
                               spacing = Ctl(Of RadioButton)(f, "optLineSpacing1Point5").Checked
                           End Sub)
                Assert.DoesNotContain(s.Dialogs, Function(d) d.StartsWith("frmError"))
            End Sub)
        ' The values are captured inside the session and asserted after it, once the dialogs are
        ' closed.
        Assert.Equal({False, False, False}, shown)
        Assert.True(spacing)
    End Sub

    <Fact>
    Public Sub OkOnTheFirstOpeningGivesTheHostWindowBack()
        Session.RunKeepingOptions(
            Sub(s)
                ' The host window is shown before the dialog opens; afterwards it must be enabled
                ' and its menu must still open the About window.
                Dim window As New VSHost.HostWindow(s.Dte)
                window.Show()
                Options(s, Sub(f) Ctl(Of CheckBox)(f, "chkPrintTOC").Checked = False)
                Assert.True(window.Enabled)
                Dim menu = s.Dte.Bars.MenuStrip.Items.OfType(Of ToolStripMenuItem).Single(Function(i) i.Text = "VS.NETcodePri&nt")
                ' The click runs inside s.Click so that the About window it opens is recorded in
                ' s.Dialogs.
                s.Click(AddressOf menu.DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "About").PerformClick)
                Assert.StartsWith("frmAbout", s.Dialogs.Last())
            End Sub)
    End Sub

    <Fact>
    Public Sub ResetDefaultsLoadsTheDefaultOptions()
        Dim before As Boolean, after As Boolean
        Session.RunKeepingOptions(
            Sub(s)
                ' The first opening turns the contents off and saves, so the second opening must
                ' start with it off before the reset turns it back on.
                Options(s, Sub(f) Ctl(Of CheckBox)(f, "chkPrintTOC").Checked = False)
                Options(s, Sub(f)
                               before = Ctl(Of CheckBox)(f, "chkPrintTOC").Checked
                               Ctl(Of Button)(f, "cmdResetDefaults").PerformClick()
                               after = Ctl(Of CheckBox)(f, "chkPrintTOC").Checked
                           End Sub,
                        Function(box)
                            ' The reply confirms the reset box with Yes by setting its
                            ' DialogResult; returning True marks the box as handled.
                            box.DialogResult = DialogResult.Yes
                            Return True
                        End Function)
                ' The default is saved by OK, so the file holds PrintTOC "1" again.
                Assert.Equal("1", Session.OptionsFile().SelectSingleNode("Options/General/@PrintTOC").Value)
                Assert.Contains(s.Dialogs, Function(d) d.Contains("reset ALL the options"))
            End Sub)
        Assert.False(before)
        Assert.True(after)
    End Sub

    <Fact>
    Public Sub SamplePreviewFollowsAChangeInTheLanguageChosen()
        ' The tab pages go into a HashSet, so each page counts once however many tree nodes show
        ' it.
        Dim pages As New HashSet(Of TabPage), shown As String = Nothing, tabs As Integer
        Session.RunKeepingOptions(
            Sub(s)
                Options(s, Sub(f)
                               Dim tree = Ctl(Of TreeView)(f, "trwOptions"), tb = Ctl(Of TabControl)(f, "tbMain")
                               ' Every tree node is selected in turn; the test needs the distinct
                               ' pages seen to equal the tab count, so every tab is reachable from
                               ' some node.
                               For Each n In Nodes(tree.Nodes)
                                   tree.SelectedNode = n
                                   pages.Add(tb.SelectedTab)
                               Next
                               tabs = tb.TabPages.Count
                               Ctl(Of ComboBox)(f, "cboPreviewLanguage").Text = "C#"
                               Page(f, "Line Numbers")
                               ' With a step of 5, only every fifth line is numbered: "15 }"
                               ' appears, while the first line ("namespace WorkerThread {")
                               ' appears without a number.
                               Ctl(Of NumericUpDown)(f, "txtLineNumberStep").Value = 5
                               shown = Sample(f)
                           End Sub)
            End Sub)
        Assert.Equal(tabs, pages.Count)
        Assert.Contains(vbLf & "namespace WorkerThread {" & vbLf, shown)
        Assert.Contains(vbLf & "15 }", shown)
        Assert.DoesNotContain("1 namespace", shown)
    End Sub

    <Fact>
    Public Sub ChecksGiveTheirMessages()
        Dim margins As Decimal() = Nothing
        Session.RunKeepingOptions(
            Sub(s)
                ' Both indent styles are set to None before reloading, so the add-in sees them
                ' when it loads.
                s.Dte.Properties("TextEditor", "Basic").Item("IndentStyle").Value = EnvDTE.vsIndentStyle.vsIndentStyleNone
                s.Dte.Properties("TextEditor", "CSS").Item("IndentStyle").Value = EnvDTE.vsIndentStyle.vsIndentStyleNone
                Reconnect(s)
                Options(s, Sub(f)
                               Page(f, "Connecting Lines")
                               ' Turning each box off and then on again is expected to show one
                               ' message box each. They come in the order the boxes are turned on:
                               ' the Visual Basic message first, then the CSS one.
                               Ctl(Of CheckBox)(f, "chkPrintConnections").Checked = False
                               Ctl(Of CheckBox)(f, "chkPrintConnections").Checked = True
                               Page(f, "CSS Indenting")
                               Ctl(Of CheckBox)(f, "chkCSSFormatSourceCode").Checked = False
                               Ctl(Of CheckBox)(f, "chkCSSFormatSourceCode").Checked = True
                               ' 0.3 in is 0.76 cm, below the least centimetre margin: it is replaced by 2 cm.
                               Page(f, "Page Layout")
                               ' The margin is set while the units are still inches, before
                               ' switching to centimetres.
                               Ctl(Of NumericUpDown)(f, "txtTopMargin").Value = 0.3D
                               Ctl(Of ComboBox)(f, "cboMeasuringSystem").Text = "Centimetres"
                               ' The margins are read after the switch. The test expects 2 and
                               ' 1.27: the top margin of 0.3 in is 0.76 cm, which is too small, so
                               ' it is raised to 2.
                               margins = {"txtTopMargin", "txtBottomMargin"}.Select(Function(n) Ctl(Of NumericUpDown)(f, n).Value).ToArray()
                           End Sub)
                Dim messages = s.Dialogs.Where(Function(d) d.StartsWith("MessageBoxForm")).ToList()
                Assert.Equal(2, messages.Count)
                Assert.Contains("Visual Basic Editor are set to 'None'", messages(0))
                Assert.Contains("CSS Editor are set to 'None'", messages(1))
            End Sub)
        Assert.Equal({2D, 1.27D}, margins)
    End Sub

    ' ---- helpers ----

    ''' <summary>Unloads the add-in and loads it again in the same host; Change edits the options file in between.</summary>
    Private Shared Sub Reconnect(s As Session, Optional change As Action(Of Xml.XmlDocument) = Nothing)
        ' Disconnecting saves the options file. The change must therefore be written after the
        ' disconnect, or that save would overwrite it, and before Connect reads the file.
        VSHost.Start.Disconnect(s.Dte)
        If change IsNot Nothing Then
            Dim file = Session.OptionsFile()
            change(file)
            Session.OptionsFile(file)
        End If
        VSHost.Start.Connect(s.Dte, New VSNETcodePrint2008.Connect())
    End Sub

    ''' <summary>Runs the Options command: Act does what the user does on the dialog, then OK is pressed.
    ''' Reply answers the message boxes met meanwhile (unanswered ones are closed and kept in s.Dialogs).</summary>
    Private Shared Sub Options(s As Session, act As Action(Of Form), Optional reply As Func(Of Form, Boolean) = Nothing)
        ' "answered" makes act run only once even if frmOptions reaches the answer again.
        ' "failure" carries an exception raised on the dialog's message loop back to this method.
        Dim answered As Boolean, failure As Exception = Nothing
        s.Answer = Function(f)
                       ' Other windows go to the reply. Without a reply the answer returns False,
                       ' which leaves the window to the session.
                       If f.GetType().Name <> "frmOptions" Then Return reply IsNot Nothing AndAlso reply(f)
                       If Not answered Then
                           answered = True
                           ' Acts from the dialog's own message loop, so that message boxes it opens get answered.
                           f.BeginInvoke(Sub()
                                             Try
                                                 act(f)
                                             Catch ex As Exception
                                                 failure = ex
                                             Finally
                                                 ' OK is pressed in Finally so the dialog closes even
                                                 ' when act throws; otherwise s.Exec would not
                                                 ' return.
                                                 Ctl(Of Button)(f, "cmdOK").PerformClick()
                                             End Try
                                         End Sub)
                       End If
                       Return True
                   End Function
        s.Exec("Options")
        ' The answer is cleared so it cannot handle windows opened by later commands in the same
        ' session.
        s.Answer = Nothing
        ' The exception from act is wrapped as the inner exception, so the test fails with act's
        ' message and keeps its stack.
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Selects the tree node of a page, as a click on it would.</summary>
    Private Shared Sub Page(f As Form, text As String)
        Dim tree = Ctl(Of TreeView)(f, "trwOptions")
        ' The whole tree is searched by the visible text; First throws if no node has that text.
        tree.SelectedNode = Nodes(tree.Nodes).First(Function(n) n.Text = text)
    End Sub

    Private Shared Function Nodes(list As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' The tree is flattened recursively, each node before its children.
        Return list.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(Nodes(n.Nodes)))
    End Function

    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        ' The control is matched by Name among all nested controls; DirectCast throws if it is not
        ' of type T.
        Return DirectCast(Session.AllControls(f).First(Function(c) c.Name = name), T)
    End Function

    ''' <summary>The text of the dialog's sample preview.</summary>
    Private Shared Function Sample(f As Form) As String
        Dim doc = DirectCast(Session.AllControls(f).OfType(Of C1.Win.C1Preview.C1PrintPreviewControl).First().Document, C1.C1Preview.C1PrintDocument)
        ' The text of every page, from PageText in page order, is joined with LF.
        Return String.Join(vbLf, Enumerable.Range(0, doc.Pages.Count).SelectMany(Function(i) doc.PageText(i)))
    End Function
End Class
