' The project scopes (CurrentProject, CurrentProjectItem, SelectedProjects, SelectedProjectItems) and the Print and Export actions.
Public Class ScopeTests
    ''' <summary>Runs one command on the sample; the preview's title and rows (Nothing without a preview) and the dialogs met.</summary>
    Private Shared Function Preview(command As String, ParamArray args As String()) As (Title As String, Rows As String(), Dialogs As List(Of String))
        ' The tuple is filled inside the session and returned once Session.Run has finished.
        Dim result As (Title As String, Rows As String(), Dialogs As List(Of String)) = Nothing
        Session.Run(Sub(s)
                        s.Exec(command)
                        ' FirstOrDefault gives Nothing when no preview opened. The title is then
                        ' Nothing, and PreviewText is not called because the rows are Nothing too.
                        Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.GetType().Name = "frmPreview")
                        result = (f?.Text, If(f Is Nothing, Nothing, s.PreviewText().Split(ChrW(10))), s.Dialogs)
                    End Sub, args)
        Return result
    End Function

    ''' <summary>
    ''' These are the expected headers for the whole InventoryCS project, in the order they are
    ''' output.
    ''' </summary>
    Private Shared ReadOnly Inventory As String() = {"InventoryCS Site.css", "InventoryCS Default.aspx", "InventoryCS Default.aspx.cs", "InventoryCS Inventory.cs", "InventoryCS Inventory.Labels.cs"}

    ''' <summary>The distinct page headers (project and item name).</summary>
    Private Shared Function Headers(rows As String()) As IEnumerable(Of String)
        ' A header is a project name, a space and a file name with an extension, e.g. "InventoryCS
        ' Default.aspx.cs". Distinct drops the repeats on later pages and keeps the first-seen
        ' order.
        Return rows.Where(Function(x) Text.RegularExpressions.Regex.IsMatch(x, "^(ShapesVB|InventoryCS) [\w.]+\.\w+$")).Distinct()
    End Function

    Private Shared Function Tool(name As String, ParamArray args As String()) As String
        ' Each argument is wrapped in quotes and the arguments are joined with spaces. Standard
        ' output is read to the end before WaitForExit, so a full pipe cannot leave the tool
        ' waiting.
        Using p = Process.Start(New ProcessStartInfo(name, String.Join(" ", args.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    <Fact>
    Public Sub CurrentProjectComesFromTheSelectionOrTheOpenDocument()
        ' With no arguments nothing is selected or open, so only the message appears and no rows
        ' are returned.
        Dim r = Preview("Preview_CurrentProject")
        Assert.Null(r.Rows)
        Assert.Contains(r.Dialogs, Function(d) d.EndsWith("Unable to determine current Project. Please open an ProjectItem in the project and try again"))
        ' Selecting an item of InventoryCS makes that project the current one, so all five of its
        ' files are output.
        r = Preview("Preview_CurrentProject", "/select", "InventoryCS/Default.aspx")
        Assert.Equal("InventoryCS - Preview using VSNETcodePrint", r.Title)
        Assert.Equal(Inventory, Headers(r.Rows))
        ' An open document takes over when nothing is selected: editing ShapeTools.vb makes
        ' ShapesVB the current project.
        r = Preview("Preview_CurrentProject", "/edit", "ShapesVB/ShapeTools.vb")
        Assert.Equal("ShapesVB - Preview using VSNETcodePrint", r.Title)
        Assert.Equal({"ShapesVB AssemblyInfo.vb", "ShapesVB Settings.xml", "ShapesVB Shapes.vb", "ShapesVB ShapeTools.vb"}, Headers(r.Rows))
    End Sub

    <Fact>
    Public Sub CurrentProjectItemComesFromTheOpenDocumentOrTheSelection()
        Dim r = Preview("Preview_CurrentProjectItem")
        Assert.Null(r.Rows)
        Assert.Contains(r.Dialogs, Function(d) d.EndsWith("Unable to determine current ProjectItem. Please open the ProjectItem and try again"))
        r = Preview("Preview_CurrentProjectItem", "/edit", "ShapesVB/ShapeTools.vb")
        Assert.Contains("4 Public Module ShapeTools", r.Rows)
        Assert.Equal({"ShapesVB ShapeTools.vb"}, Headers(r.Rows))
        ' The selected item with its dependent item, output once.
        r = Preview("Preview_CurrentProjectItem", "/select", "InventoryCS/Inventory.cs")
        Assert.Equal({"InventoryCS Inventory.cs", "InventoryCS Inventory.Labels.cs"}, Headers(r.Rows))
        ' The dependent file follows its parent item, and its class line appears only once.
        Assert.Single(r.Rows, Function(x) x.EndsWith("public static class Labels"))
    End Sub

    <Fact>
    Public Sub SelectedProjectsAndItemsFollowTheSolutionExplorer()
        Dim r = Preview("Preview_SelectedProjects", "/select", "InventoryCS")
        Assert.Contains("62 public class Product : IStock", r.Rows)
        Assert.Equal(Inventory, Headers(r.Rows))
        ' The selection is a comma-separated list that can span projects; the headers follow the
        ' listed order.
        r = Preview("Preview_SelectedProjectItems", "/select", "ShapesVB/Shapes.vb,InventoryCS/Styles/Site.css")
        Assert.Equal({"ShapesVB Shapes.vb", "InventoryCS Site.css"}, Headers(r.Rows))
        ' Only a project selected: no item to output, an empty preview and no error.
        r = Preview("Preview_SelectedProjectItems", "/select", "ShapesVB")
        ' Rows that are not Nothing show that a preview did open, even though it is empty.
        Assert.NotNull(r.Rows)
        Assert.DoesNotContain(r.Dialogs, Function(d) d.StartsWith("frmError"))
    End Sub

    <Fact>
    Public Sub PrintSendsThePagesUpToThreeToThePrinter()
        Dim outDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' The start is moved back one second so a file whose write time falls in the same coarse
        ' time step still counts as newer.
        Dim start = Date.Now.AddSeconds(-1)
        Session.Run(Sub(s)
                        s.Answer = Function(f)
                                       ' Only the window titled "Print" is accepted, through its
                                       ' default button; every other window is left to the
                                       ' session.
                                       If f.Text <> "Print" Then Return False
                                       f.AcceptButton.PerformClick()
                                       Return True
                                   End Function
                        s.Exec("Print_CurrentSolution")
                        Assert.Contains(s.Dialogs, Function(d) d.StartsWith("DialogForm: Print"))
                    End Sub)
        ' The default printer is the CUPS-PDF queue set up by .ci/run; it writes the job to ~/PDF a moment later
        ' (under the same name each time).
        Dim printed As String = Nothing, info As String = ""
        ' The loop tries up to 150 times at 200 ms apart, about 30 seconds, until pdfinfo reports
        ' a page count. A file may exist before it is complete.
        For i = 1 To 150
            printed = If(Directory.Exists(outDir), Directory.GetFiles(outDir, "*.pdf").FirstOrDefault(Function(f) File.GetLastWriteTime(f) > start), Nothing)
            If printed IsNot Nothing Then info = Tool("pdfinfo", printed)
            If info.Contains("Pages:") Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Try
            Assert.True(printed IsNot Nothing, "nothing printed to the CUPS-PDF queue in " & outDir)
            ' The printed job must hold exactly three pages.
            Assert.Matches("Pages:\s+3\n", info)
            Dim text = Tool("pdftotext", "-layout", printed, "-")
            Assert.Contains("Table of Contents", text)
            Assert.Contains("Imports System.Reflection", text)
            Assert.Contains("Settings.xml", text)
        Finally
            ' The output file is removed whatever the assertions found, so later runs find only
            ' their own job.
            If printed IsNot Nothing Then File.Delete(printed)
        End Try
    End Sub

    <Fact>
    Public Sub ExportWritesTheChosenPdfRtfOrHtmlFile()
        ' A random folder keeps this run's three exports apart; Finally deletes it with its
        ' contents.
        Dim dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim names = {"out.pdf", "out.rtf", "out.html"}.Select(Function(n) Path.Combine(dir, n)).ToArray()
        Directory.CreateDirectory(dir)
        Try
            Session.Run(Sub(s)
                            ' "kind" is shared by the answer and the loop: each Exec sees the
                            ' current value, so 0, 1 and 2 select PDF, RTF and HTML with the
                            ' matching names.
                            Dim kind = 0
                            s.Answer = Function(f)
                                           If f.Text <> "Save document" Then Return False
                                           Dim boxes = Session.AllControls(f).OfType(Of ComboBox).ToList()
                                           ' The file type box is taken to be the combo box with
                                           ' exactly three items; the name box is the other
                                           ' editable combo box.
                                           Dim types = boxes.First(Function(b) b.Items.Count = 3)
                                           types.SelectedIndex = kind
                                           boxes.First(Function(b) b IsNot types AndAlso b.DropDownStyle = ComboBoxStyle.DropDown).Text = names(kind)
                                           f.AcceptButton.PerformClick()
                                           Return True
                                       End Function
                            For kind = 0 To 2
                                s.Exec("Export_CurrentProjectItem")
                            Next
                        End Sub, "/edit", "ShapesVB/Shapes.vb")
            ' The PDF is locked (unregistered); all three hold the item's numbered code.
            Assert.Matches("Encrypted:\s+yes \(print:no copy:no change:no", Tool("pdfinfo", names(0)))
            ' The -layout option keeps the line number and the code on one row, separated by
            ' spaces.
            Assert.Matches("26 +Public Class Circle", Tool("pdftotext", "-layout", names(0), "-"))
            Assert.StartsWith("{\rtf1", File.ReadAllText(names(1)))
            Assert.Contains("26 Public Class Circle\par", File.ReadAllText(names(1)))
            ' CR characters are removed so the check works whether the HTML lines end in CRLF or
            ' LF.
            Assert.Contains("26 Public Class Circle" & vbLf, File.ReadAllText(names(2)).Replace(vbCr, ""))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
