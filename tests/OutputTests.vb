Public Class OutputTests
    <Fact>
    Public Sub PreviewCurrentSolutionShowsBothProjects()
        Session.Run(
            Sub(s)
                s.Exec("Preview_CurrentSolution")
                Dim rows = s.PreviewText().Split(ChrW(10))
                ' Contents with page numbers; headers (project, item); numbered code of every kind in both projects; an index per project.
                For Each r In {"Table of Contents", "ShapesVB {Project}  2", "Inventory.Labels.cs {ProjectItem}  14",
                               "ShapesVB Shapes.vb", "37 Public Class Circle", "40 Fields", "8   <shape kind=""Circle"" radius=""10"" />",
                               "InventoryCS Inventory.cs", "159 public class Product : IStock", "99 body",
                               "118         <asp:Label ID=""Total"" runat=""server"" />", "Index", "Area 4, 6", "Add 12"}
                    Assert.Contains(r, rows)
                Next
                ' Footers number the pages 1..n of n.
                Dim footers = rows.Select(Function(r) Text.RegularExpressions.Regex.Match(r, "day, .* (\d+) of (\d+)$")).Where(Function(m) m.Success).ToList()
                Assert.Equal(Enumerable.Range(1, footers.Count), footers.Select(Function(m) CInt(m.Groups(1).Value)))
                Assert.All(footers, Sub(m) Assert.Equal(CStr(footers.Count), m.Groups(2).Value))
                ' A child item is output once; each project's index holds its own names only.
                Assert.Single(rows, Function(r) r.EndsWith("public static class Labels"))
                Assert.Single(rows, Function(r) r = "Circle 4")
                Assert.Single(rows, Function(r) r = "Product 12, 14")
                Assert.Equal("InventoryCS - Preview using VSNETcodePrint", Application.OpenForms.Cast(Of Form).First(Function(f) f.GetType().Name = "frmPreview").Text)
                ' The tree the contents were built from is not left open.
                Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.GetType().Name = "frmSolutionLoader")
            End Sub)
    End Sub
End Class
