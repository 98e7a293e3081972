' Preview of the element scopes (namespace, class, module, procedure, selection) from the start, and their checks.
Public Class ElementTests
    <Fact>
    Public Sub PreviewCurrentNamespace()
        Shows(Preview("CurrentNamespace", "ShapesVB/Shapes.vb:37"), {"End Enum", "End Class", "End Namespace"}, {"Option Strict On", "Imports"})
        Shows(Preview("CurrentNamespace", "InventoryCS/Inventory.cs:30"), {"public interface IStock", "private int quantity;"}, {"using System"})
    End Sub

    <Fact>
    Public Sub PreviewCurrentClass()
        Shows(Preview("CurrentClass", "ShapesVB/Shapes.vb:37"), {"Implements IShape", "End Class"}, {"End Structure", "End Namespace"})
        Shows(Preview("CurrentClass", "InventoryCS/Inventory.cs:30"), {"private int quantity;", "public void Add(int count)"}, {"public interface IStock", "namespace"})
    End Sub

    <Fact>
    Public Sub PreviewCurrentModule()
        Shows(Preview("CurrentModule", "ShapesVB/ShapeTools.vb:10"), {"Dim total As Double = 0", "Public Function CountOf(", "End Module"}, {"Imports", "' Helpers"})
    End Sub

    ''' <summary>Also: a C# string holding an apostrophe ends at its own quote, so the code after it is not coloured as a string.</summary>
    <Fact>
    Public Sub PreviewCurrentProcedure()
        Shows(Preview("CurrentProcedure", "ShapesVB/Shapes.vb:43"), {"m_Radius = Math.Max(0, value)", "End Property"}, {"' The radius", "Public Sub New", "Kind()"})
        Shows(Preview("CurrentProcedure", "InventoryCS/Inventory.cs:43"), {"get { return quantity; }"}, {"// How many", "public void Add"})
        Dim drawn As IEnumerable(Of (Text As String, X As Double, Color As Color)) = Nothing
        Preview("CurrentProcedure", "InventoryCS/Inventory.Labels.cs:8", Sub() drawn = Runs().ToList())
        Assert.NotEqual(drawn.First(Function(r) r.Text.StartsWith("""Product")).Color.ToArgb(), drawn.First(Function(r) r.Text.Contains("product.Code")).Color.ToArgb())
    End Sub

    ''' <summary>Also: VB comments keep the comment colour, the selected function's body is indented under it as
    ''' its member line is found, and comment lines ending the selection are printed.</summary>
    <Fact>
    Public Sub PreviewCurrentSelection()
        Dim drawn As IEnumerable(Of (Text As String, X As Double, Color As Color)) = Nothing
        Dim text = Preview("CurrentSelection", "ShapesVB/ShapeTools.vb:6-15", Sub() drawn = Runs().ToList())
        Shows(text, {"1 ' Adds up the areas of all shapes.", "3 Dim total As Double = 0", "10 ' Counts the shapes of one kind."}, {"Public Module", "CountOf"})
        Assert.All(drawn.Where(Function(r) r.Text.StartsWith("'")), Sub(r) Assert.Equal(Color.FromArgb(0, 128, 0).ToArgb(), r.Color.ToArgb()))
        Assert.True(drawn.First(Function(r) r.Text = "Dim ").X > drawn.First(Function(r) r.Text = "Public Function ").X)
        Shows(Preview("CurrentSelection", "InventoryCS/Inventory.cs:46-50"), {"public void Add(int count)", "quantity = Math.Max(0, quantity + count);"}, {"public int Quantity", "get {"})
    End Sub

    <Fact>
    Public Sub ElementScopeChecksGiveTheirMessages()
        Dim scopes = {"CurrentNamespace", "CurrentClass", "CurrentModule", "CurrentProcedure", "CurrentSelection"}
        ' No open document.
        Said(scopes, Enumerable.Repeat("There is no active document in this solution to process", 5))
        ' Caret on a comment line outside every element: a message and no preview (nor nag) after it.
        Said(scopes.Take(4), {"Unable to determine current Namespace", "Unable to determine current Class", "Unable to determine current Module", "Unable to determine current procedure"},
             "ShapesVB/ShapeTools.vb:3")
        ' A document without a text selection (Document.Selection is Nothing).
        Said(scopes, {"There is no current Namespace at the current point to process", "There is no current class in this document to process",
                      "There is no current Module in this document to process", "There is no current procedure at the current point in this document to process",
                      "There is no selection in this document to process"}, "ShapesVB/Shapes.vb:37", True)
    End Sub

    Private Shared Function Preview(scope As String, edit As String, Optional more As Action = Nothing) As String
        Dim text As String = Nothing
        Session.Run(
            Sub(s)
                s.Exec("Preview_" & scope)
                text = s.PreviewText()
                If more IsNot Nothing Then more()
            End Sub, "/edit", edit)
        Return text
    End Function

    Private Shared Sub Shows(text As String, inside As String(), outside As String())
        For Each t In inside
            Assert.Contains(t, text)
        Next
        For Each t In outside
            Assert.DoesNotContain(t, text)
        Next
    End Sub

    ''' <summary>Runs each scope in one start; the windows met must be exactly these messages, and no preview stays open.</summary>
    Private Shared Sub Said(scopes As IEnumerable(Of String), messages As IEnumerable(Of String), Optional edit As String = Nothing, Optional noSelection As Boolean = False)
        Session.Run(
            Sub(s)
                If noSelection Then DirectCast(s.Dte.ActiveDocument, VSHost.Doc).Selection = Nothing
                For Each scope In scopes
                    s.Exec("Preview_" & scope)
                Next
                Assert.Equal(messages.Count(), s.Dialogs.Count)
                For Each pair In messages.Zip(s.Dialogs, Function(m, d) (m, d))
                    Assert.Contains(pair.m, pair.d)
                Next
                Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.GetType().Name = "frmPreview")
            End Sub, If(edit Is Nothing, {}, {"/edit", edit}))
    End Sub

    ''' <summary>What the preview's pages draw: each text with its left edge (twips) and colour.</summary>
    Private Shared Function Runs() As IEnumerable(Of (Text As String, X As Double, Color As Color))
        Dim preview = Application.OpenForms.Cast(Of Form).First(Function(f) f.GetType().Name = "frmPreview")
        Dim doc = Session.AllControls(preview).OfType(Of S1PrintPreviewControl.S1PrintPreviewControl).First().Document
        Dim field = Function(o As Object, name As String) o.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(o)
        Return From page In CType(field(doc.Pages, "Items"), IEnumerable).Cast(Of Object)
               From it In CType(field(page, "Items"), IEnumerable).Cast(Of Object)
               Where field(it, "Text") IsNot Nothing
               Select (CStr(field(it, "Text")), CDbl(field(it, "X")), CType(field(it, "Color"), Color))
    End Function
End Class
