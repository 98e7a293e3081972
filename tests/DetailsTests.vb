''' <summary>
''' These tests check the solution-details and project-details previews. Each one runs a command in
''' a fresh session and looks in the preview text for project names, properties, references with
''' versions, and line counts per project and item. The project for the project-details command
''' comes from the "/edit" or "/select" arguments passed to Session.Run. With no arguments, a single
''' message is shown and no preview opens.
''' </summary>
Public Class DetailsTests
    <Fact>
    Public Sub PreviewSolutionDetailsShowsEachProjectsPropertiesReferencesAndLineCounts()
        Session.Run(
            Sub(s)
                s.Exec("Preview_CurrentSolutionDetails")
                Dim text = s.PreviewText()
                For Each part In {"Project Name: ShapesVB", "RootNamespace ShapesVB", "System.Xml 4.0.0.0", "ShapesVB {Project}  96", "Shapes.vb {ProjectItem}  62",
                                  "Project Name: InventoryCS", "RootNamespace InventoryCS", "System.Web 4.0.0.0", "InventoryCS {Project}  99", "Inventory.cs {ProjectItem}  52"}
                    ' Each part must appear somewhere in the text. A line-count row looks like
                    ' "ShapesVB {Project}  96", with two spaces before the count.
                    Assert.Contains(part, text)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub PreviewProjectDetailsShowsOnlyTheSelectedProject()
        Session.Run(
            Sub(s)
                s.Exec("Preview_CurrentProjectDetails")
                Dim text = s.PreviewText()
                For Each part In {"Project Name: InventoryCS", "AssemblyName InventoryCS", "System.Web 4.0.0.0", "InventoryCS {Project}  99", "Default.aspx.cs {ProjectItem}  13"}
                    Assert.Contains(part, text)
                Next
                ' "ShapesVB" must not occur anywhere, so no row of the unselected project can slip
                ' into the output.
                Assert.DoesNotContain("ShapesVB", text)
            End Sub, "/select", "InventoryCS")
    End Sub

    ''' <summary>The project comes from the active document, else from the selected project or file; with neither, a message and no preview.</summary>
    <Theory>
    <InlineData("/edit ShapesVB/Shapes.vb:5-6")>
    <InlineData("/select ShapesVB/Shapes.vb")>
    <InlineData("")>
    Public Sub ProjectDetailsTakesItsProjectFromDocumentOrSelection(args As String)
        ' The theory argument is split on spaces into the session's command-line arguments. For
        ' example, "/edit ShapesVB/Shapes.vb:5-6" becomes "/edit" and "ShapesVB/Shapes.vb:5-6",
        ' and "" gives no arguments at all.
        Session.Run(
            Sub(s)
                s.Exec("Preview_CurrentProjectDetails")
                If args = "" Then
                    ' Assert.Single requires the message to be the one and only dialog of the run.
                    Assert.Contains("Unable to determine current project. Please select a project in the Solution Explorer", Assert.Single(s.Dialogs))
                    Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.GetType().Name = "frmPreview")
                Else
                    ' A line feed is appended to both sides, so the project name must end its
                    ' line; a longer name starting with ShapesVB would not match.
                    Assert.Contains("Project Name: ShapesVB" & vbLf, s.PreviewText() & vbLf)
                End If
            End Sub, args.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
    End Sub
End Class
