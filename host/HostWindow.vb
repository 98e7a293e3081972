' The host window of the Visual Studio stand-in: the command bars (menu bar and tool strips), the Solution
' Explorer (selecting a node selects it for the add-in; a double-click opens a file) and the active document.
Namespace VSHost

    Public Class HostWindow
        Inherits Form
        Private ReadOnly m_Dte As Dte
        Private ReadOnly m_Tree As New TreeView With {.Dock = DockStyle.Left, .Width = 260, .HideSelection = False}
        Private ReadOnly m_Editor As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .WordWrap = False,
                                                       .ScrollBars = ScrollBars.Both, .HideSelection = False, .Font = New Font(FontFamily.GenericMonospace, 9)}

        Public Sub New(dte As Dte)
            m_Dte = dte
            Text = IO.Path.GetFileName(dte.Solution.FullName) & " - Visual Studio (stand-in)"
            Size = New Size(1000, 700)
            ' Docked controls that are added later take their edge first. So the editor, added
            ' first with Fill, gets whatever space is left after the menu strip, tool panel, tree
            ' and splitter.
            Controls.Add(m_Editor)
            Controls.Add(New Splitter With {.Dock = DockStyle.Left})
            Controls.Add(m_Tree)
            Controls.Add(dte.Bars.ToolPanel)
            Controls.Add(dte.Bars.MenuStrip)
            MainMenuStrip = dte.Bars.MenuStrip
            ' The root node's Tag is the Solution, project nodes carry their Project, and item
            ' nodes carry their Item through AddNodes. Tag is what a selection hands to the
            ' add-in.
            Dim root = m_Tree.Nodes.Add(IO.Path.GetFileNameWithoutExtension(dte.Solution.FullName))
            root.Tag = dte.Solution
            For Each p As Project In dte.Solution.Projects
                AddNodes(root.Nodes.Add(p.Name), p, p.Items)
            Next
            m_Tree.ExpandAll()
            ' Picks the first node, in depth-first order, whose Tag is already in dte.Selected, so
            ' items selected at startup show as the tree's selection.
            For Each n In AllNodes(m_Tree.Nodes)
                If dte.Selected.Contains(n.Tag) Then m_Tree.SelectedNode = n : Exit For
            Next
            ' e.Action is Unknown when code sets SelectedNode, as the loop above does, so only a
            ' user's choice replaces Selected. It is replaced with a one-element array.
            AddHandler m_Tree.AfterSelect, Sub(s, e) If e.Action <> TreeViewAction.Unknown Then m_Dte.Selected = {e.Node.Tag}
            AddHandler m_Tree.NodeMouseDoubleClick, AddressOf OpenNode
            ShowDocument()
        End Sub

        Private Shared Sub AddNodes(node As TreeNode, tag As Object, items As Items)
            node.Tag = tag
            For Each i As Item In items
                AddNodes(node.Nodes.Add(i.Name), i, i.Children)
            Next
        End Sub

        ''' <summary>
        ''' Walks the tree in preorder, so each parent is yielded before its children.
        ''' </summary>
        Private Shared Iterator Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
            For Each n As TreeNode In nodes
                Yield n
                For Each c In AllNodes(n.Nodes)
                    Yield c
                Next
            Next
        End Function

        Private Sub OpenNode(sender As Object, e As TreeNodeMouseClickEventArgs)
            Dim i = TryCast(e.Node.Tag, Item)
            ' Solution and project nodes carry no Item, and folders have no file, so
            ' double-clicking them does nothing.
            If i Is Nothing OrElse i.IsFolder Then Return
            m_Dte.OpenDocument(i.Path, 1, 0)
            ShowDocument()
        End Sub

        ''' <summary>Shows the active document with its selected lines.</summary>
        Private Sub ShowDocument()
            Dim d = TryCast(m_Dte.ActiveDocument, Doc)
            If d Is Nothing Then Return
            Dim buf = d.Selection.Buf
            ' Builds one editor line per line number from 1 to LineCount, each taken as the buffer
            ' range n to n + 1.
            m_Editor.Lines = Enumerable.Range(1, buf.LineCount).Select(Function(n) buf.GetLines(n, n + 1)).ToArray()
            If d.Selection.LastLine >= d.Selection.FirstLine Then
                Dim a = m_Editor.GetFirstCharIndexFromLine(d.Selection.FirstLine - 1)
                m_Editor.Select(a, m_Editor.GetFirstCharIndexFromLine(d.Selection.LastLine - 1) + m_Editor.Lines(d.Selection.LastLine - 1).Length - a)
                m_Editor.ScrollToCaret()
            End If
        End Sub
    End Class
End Namespace
