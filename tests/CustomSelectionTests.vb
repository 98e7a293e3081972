' Custom Selection window: the checked nodes of its tree are output, saved and restored.
Public Class CustomSelectionTests
    ''' <summary>
    ''' The window is found by its type name among the open forms, so it can only be called after
    ''' s.Exec("CustomSelection") has opened it; First throws if it is not open.
    ''' </summary>
    Private Shared Function Window() As Form
        Return Application.OpenForms.Cast(Of Form).First(Function(f) f.GetType().Name = "frmCustomSelection")
    End Function

    ''' <summary>The node below the solution at "Project|Item|...", by the texts the user sees.</summary>
    Private Shared Function Node(w As Form, path As String) As TreeNode
        ' The walk starts from the first root node of the window's first TreeView, which is the
        ' solution node, and each part matches a child one level deeper. For example,
        ' "InventoryCS|Inventory.cs" goes from the solution to InventoryCS and then to
        ' Inventory.cs.
        Dim n = Session.AllControls(w).OfType(Of TreeView).First().Nodes(0)
        For Each part In path.Split("|"c)
            ' First throws when no child has exactly this text, so a misspelled part fails the
            ' test here instead of checking some other node.
            n = n.Nodes.Cast(Of TreeNode).First(Function(c) c.Text = part)
        Next
        Return n
    End Function

    ''' <summary>The FullPath of every checked node, in tree order.</summary>
    Private Shared Function CheckedPaths(w As Form) As String()
        ' The lambda calls itself through this variable, so the variable must exist before the
        ' lambda is assigned to it.
        Dim all As Func(Of TreeNodeCollection, IEnumerable(Of TreeNode)) = Nothing
        ' Each node is yielded before its children (pre-order, depth first), which gives the same
        ' order as the nodes appear in the tree.
        all = Function(ns) ns.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(all(n.Nodes)))
        ' FullPath joins the node texts from the root with the tree's path separator, which is why
        ' the saved lines are expected to begin with "Sample\".
        Return all(Session.AllControls(w).OfType(Of TreeView).First().Nodes).Where(Function(n) n.Checked).Select(Function(n) n.FullPath).ToArray()
    End Function

    ''' <summary>Presses the toolbar button with this tag as a click does: its toolbar raises ButtonClick.</summary>
    Private Shared Sub Press(s As Session, w As Form, tag As String)
        ' Buttons are matched by Tag, not by caption, across every ToolBar on the window; First
        ' throws if no button carries the tag.
        Dim button = Session.AllControls(w).OfType(Of ToolBar).SelectMany(Function(b) b.Buttons.Cast(Of ToolBarButton)).First(Function(b) CStr(b.Tag) = tag)
        ' OnButtonClick is not public on ToolBar, so it is fetched by reflection with NonPublic
        ' and Instance binding; invoking it on the button's parent raises ButtonClick the way a
        ' real click does.
        Dim onClick = GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Running the call inside s.Click lets the session deal with any windows the handler
        ' opens, such as the file dialog answered by FileDialog.
        s.Click(Sub() onClick.Invoke(button.Parent, {New ToolBarButtonClickEventArgs(button)}))
    End Sub

    ''' <summary>Answers a file dialog with this file name and presses Save or Open.</summary>
    Private Shared Function FileDialog(file As String) As Func(Of Form, Boolean)
        ' The returned function is meant for s.Answer. It returns False for every window that is
        ' not a "DialogForm", leaving that window to the session, and returns True after filling
        ' in and accepting the dialog.
        Return Function(d)
                   If d.GetType().Name <> "DialogForm" Then Return False
                   ' The file name box is taken to be the first editable (DropDown style) combo
                   ' box on the dialog.
                   Session.AllControls(d).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   ' Accepting either a Save or an Open button lets the same answer serve both the
                   ' Save and the Restore toolbar buttons.
                   Session.AllControls(d).OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>
    ''' Five nodes at different levels are checked: a file's declarations, a class's declarations,
    ''' one procedure, a module and a whole file. The test then expects exactly their code, and the
    ''' preview must begin with the InventoryCS file even though that node is checked last.
    ''' </summary>
    <Fact>
    Public Sub PreviewOutputsExactlyTheCheckedNodes()
        Session.Run(
            Sub(s)
                s.Exec("CustomSelection")
                Dim w = Window()
                For Each path In {"ShapesVB|Shapes.vb|[Project Item Declarations]", "ShapesVB|Shapes.vb|Geometry|Circle|[Class/Module Declarations]",
                                  "ShapesVB|Shapes.vb|Geometry|Circle|Area ()", "ShapesVB|ShapeTools.vb|ShapeTools", "InventoryCS|Inventory.cs|InventoryCS"}
                    Node(w, path).Checked = True
                Next
                Press(s, w, "Preview")
                ' "Unregistered " is removed so that the expected lines match whether or not that
                ' word is printed in front of them.
                Dim text = s.PreviewText().Replace("Unregistered ", "")
                Assert.StartsWith("InventoryCS Inventory.cs", text)
                For Each line In {"public interface IStock", "ShapesVB Shapes.vb", "Imports System.Collections.Generic", "Private m_Centre As Point",
                                  "Public Function Area() As Double", "ShapesVB ShapeTools.vb", "Public Module ShapeTools", "Function TotalArea("}
                    Assert.Contains(line, text)
                Next
                ' Code from unchecked nodes must be absent, as must the table of contents.
                ' Unchecked here means the enclosing namespace and class lines, the constructor,
                ' ShapeTools.vb's imports and the C# usings.
                For Each line In {"Table of Contents", "using System;", "Namespace Geometry", "Public Class Circle", "Public Sub New(", "Imports ShapesVB.Geometry"}
                    Assert.DoesNotContain(line, text)
                Next
                ' Every window met during the run must be the nag form; any other dialog, an error
                ' for example, fails the test.
                Assert.All(s.Dialogs, Sub(d) Assert.StartsWith("frmNag", d))
            End Sub)
    End Sub

    <Fact>
    Public Sub CheckedProjectGetsOneIndex()
        Session.Run(
            Sub(s)
                s.Exec("CustomSelection")
                Node(Window(), "InventoryCS").Checked = True
                Press(s, Window(), "Preview")
                ' The preview text is split on LF, and exactly one row may read "Index", so
                ' checking one project yields a single index.
                Assert.Single(s.PreviewText().Split({vbLf}, StringSplitOptions.None), Function(l) l = "Index")
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesTheCheckedNodesAndRestoreChecksThemAgain()
        ' A new GUID name keeps each run's selection file apart from others in the shared temp
        ' folder.
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".ssl")
        Session.Run(
            Sub(s)
                s.Exec("CustomSelection")
                Dim w = Window()
                Node(w, "ShapesVB|ShapeTools.vb|ShapeTools").Checked = True
                Node(w, "InventoryCS|Inventory.cs").Checked = True
                ' The checked paths are taken before saving so the file can be compared with the
                ' tree's own FullPath values, one per line in tree order.
                Dim saved = CheckedPaths(w)
                s.Answer = FileDialog(file)
                Press(s, w, "Save")
                Assert.Equal(saved, IO.File.ReadAllLines(file))
                Assert.Equal("Sample", Session.AllControls(w).OfType(Of TreeView).First().Nodes(0).Text)
                Assert.All(saved, Sub(l) Assert.StartsWith("Sample\", l))
                ' After Refresh no node is checked, so what Restore checks afterwards can only
                ' come from the file.
                Press(s, w, "Refresh")
                Assert.Empty(CheckedPaths(w))
                ' Checking an unsaved node before Restore shows that Restore replaces the current
                ' checks: afterwards only the saved paths remain checked.
                Node(w, "ShapesVB|Shapes.vb").Checked = True
                ' Restore opens the same file, because FileDialog is still installed as s.Answer
                ' and accepts the Open button as well.
                Press(s, w, "Restore")
                Assert.Equal(saved, CheckedPaths(w))
            End Sub)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub NothingCheckedAsksForASelection()
        Session.Run(
            Sub(s)
                s.Exec("CustomSelection")
                Press(s, Window(), "Preview")
                Assert.Contains(s.Dialogs, Function(d) d.Contains("Please select one or more items in the custom selection Solution Explorer and try again"))
                ' With nothing checked, the only result is the message; no frmPreview may be left
                ' open.
                Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.GetType().Name = "frmPreview")
            End Sub)
    End Sub
End Class
