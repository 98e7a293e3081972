' Shows the solution as a checkable tree and turns the checked nodes into a collection that the
' code processor prints, previews or exports. Checking a node cascades the same state to all its
' descendants and clears every ancestor, with the flag w keeping those programmatic changes from
' re-entering the handler. Selections persist as text files holding one node FullPath per line,
' and restoring re-checks nodes by matching those paths. The tree is built through
' frmSolutionLoader when the form becomes visible with an empty tree, on Refresh, and from the
' solution and project-item event methods.
Option Compare Text

Imports EnvDTE

Friend Class frmCustomSelection

    ''' <summary>
    ''' Passed as the first argument to g_objTrace.SetContext in each traced method.
    ''' </summary>
    Private Const COMPONENT_NAME As String = "CustomSelection"

    Private m_Members As New Hashtable

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' If the dialog is cancelled, sPath stays empty and no file is written; otherwise only the
    ''' subtree under the first root node is walked.
    ''' </summary>
    Private Sub SaveSelection()
        Dim sPath As String
        Dim iTestFile As Integer
        Dim strThisMethodName As String = ""

        sPath = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "SaveSelection", "")

            With dlgSaveFile
                .Filter = "All Files (*.*)|*.*|Saved Selection File (*.ssl)|*.ssl"
                ' FilterIndex is 1-based, so 2 preselects the *.ssl entry.
                .FilterIndex = 2
                .DefaultExt = "ssl"
                .CheckPathExists = True
                .FileName = "VSNETcodePrint"
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    sPath = .FileName
                End If
            End With

            If sPath <> "" Then
                ' FreeFile supplies an unused file number for the Visual Basic runtime file
                ' functions used by FileOpen, PrintLine and FileClose.
                iTestFile = FreeFile()
                FileOpen(iTestFile, sPath, OpenMode.Output)
                SaveNode(trwSolution.Nodes(0), iTestFile)
                FileClose(iTestFile)
            End If

        Catch ex As Exception
            ShowError(ex, strThisMethodName)
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first preorder walk that writes the FullPath (node labels from the root joined by the
    ''' tree's PathSeparator) of each checked node, one per line. Unchecked nodes are still
    ''' descended, so checked descendants of an unchecked parent are saved.
    ''' </summary>
    Private Sub SaveNode(ByVal node As TreeNode, ByVal FileNumber As Integer)
        Dim childnode As TreeNode
        Dim strThisMethodName As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "SaveNode", "")

            If node.Checked = True Then
                PrintLine(FileNumber, node.FullPath)
            End If

            For Each childnode In node.Nodes
                SaveNode(childnode, FileNumber)
            Next

        Catch ex As Exception
            ShowError(ex, strThisMethodName)
        End Try
    End Sub

    ''' <summary>
    ''' Reads every line into a Hashtable keyed by the path text and then lets CheckNodes set each
    ''' node's state from it, so nodes absent from the file end up unchecked.
    ''' </summary>
    Private Sub RestoreSelection()
        Dim iTestFile As Integer
        Dim sPath As String
        Dim sInputLine As String
        Dim lngCounter As Integer
        Dim strThisMethodName As String = ""
        Dim Members As New Hashtable

        sPath = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "RestoreSelection", "")

            With dlgOpenFile
                .Filter = "All Files (*.*)|*.*|Saved Selection File (*.ssl)|*.ssl"
                .FilterIndex = 2
                .DefaultExt = "ssl"
                .CheckFileExists = True
                .FileName = "VSNetcodePrint.ssl"
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    sPath = .FileName
                End If
            End With

            If sPath <> "" Then
                iTestFile = FreeFile()
                FileOpen(iTestFile, sPath, OpenMode.Input)

                lngCounter = 1

                Do While Not EOF(iTestFile)
                    sInputLine = LineInput(iTestFile)
                    Try
                        ' Hashtable.Add throws on a duplicate key; swallowing it here collapses
                        ' repeated lines into one entry instead of aborting the restore.
                        Members.Add(sInputLine, sInputLine)
                    Catch Ex As Exception
                    End Try
                    lngCounter = lngCounter + 1
                Loop

                ' Runs only after the whole file is read, so the lookup table is complete before
                ' any node is touched.
                CheckNodes(trwSolution.Nodes(0), Members)

                FileClose(iTestFile)
            End If

        Catch ex As Exception
            ShowError(ex, strThisMethodName)
        End Try
    End Sub

    ''' <summary>
    ''' Preorder walk that checks a node if its FullPath is in the table and unchecks it otherwise.
    ''' A change to Checked raises AfterCheck, and because w is False here the handler runs:
    ''' checking a parent cascades to its children first, then each child not listed is unchecked,
    ''' which through CheckParents also clears that child's ancestors.
    ''' </summary>
    Private Sub CheckNodes(ByVal node As TreeNode, ByVal CheckedNodes As Hashtable)
        Dim childnode As TreeNode
        Dim strThisMethodName As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "CheckNodes", "")

            If CheckedNodes.ContainsKey(node.FullPath) Then
                If node.Checked = False Then
                    node.Checked = True
                End If
            Else
                node.Checked = False
            End If

            For Each childnode In node.Nodes
                CheckNodes(childnode, CheckedNodes)
            Next

        Catch ex As Exception
            ShowError(ex, strThisMethodName)
        End Try
    End Sub

    Private Function getKindString(ByVal kind As String) As String
        Const strBefore As String = "vsCMElement"

        Return After(kind, strBefore)
    End Function

    ''' <summary>
    ''' Sets n and every descendant to the given state, depth-first. The AfterCheck events these
    ''' assignments raise are ignored while the handler's w flag is set.
    ''' </summary>
    Private Sub CheckChildren(ByVal n As TreeNode, ByVal Checked As Boolean)
        Dim node As TreeNode
        Dim strThisMethodName As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "CheckChildren", "")

            n.Checked = Checked
            For Each node In n.Nodes
                CheckChildren(node, Checked)
            Next
        Catch ex As Exception
            ShowError(ex, strThisMethodName)
        End Try
    End Sub

    ''' <summary>
    ''' Clears n and each ancestor up to the root whatever the Checked argument is; a Nothing
    ''' argument (the parent of a root node) does nothing.
    ''' </summary>
    Private Sub CheckParents(ByVal n As TreeNode, ByVal Checked As Boolean)
        Dim strThisMethodName As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "CheckParents", "")

            If Not n Is Nothing Then
                n.Checked = False
                If Not (IsNothing(n.Parent)) Then
                    CheckParents(n.Parent, Checked)
                End If
            End If
        Catch ex As Exception
            ShowError(ex, strThisMethodName)
        End Try
    End Sub

#Region "Tree traversal"
    ''' <summary>
    ''' Collects output nodes in preorder. An unchecked node is only descended, to find checked
    ''' descendants. A checked node is added; for ImageIndex 9, Solution, Project, ProjectItem,
    ''' namespace, module or class items, the walk stops there, so the node stands for its whole
    ''' subtree.
    ''' </summary>
    Private Sub RecurseChildren(ByVal thisNode As TreeNode, ByVal Members As Microsoft.VisualBasic.Collection)
        Dim n As TreeNode
        Dim ci As CodeElement
        Dim strThisMethodName As String = ""
        Dim nt As NodeTag = CType(thisNode.Tag, NodeTag)

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "RecurseChildren", "")

            If thisNode.Checked = True Then
                If thisNode.ImageIndex = 9 Then
                    Members.Add(thisNode)
                ElseIf TypeOf nt.Item Is EnvDTE.Solution Or TypeOf nt.Item Is EnvDTE.Project Or TypeOf nt.Item Is EnvDTE.ProjectItem Then
                    Members.Add(thisNode)
                Else
                    ' If Item is not a CodeElement, this cast throws, ShowError reports it, and
                    ' the node's subtree is skipped.
                    ci = CType(nt.Item, CodeElement)
                    If ci.Kind = vsCMElement.vsCMElementNamespace Or ci.Kind = vsCMElement.vsCMElementModule Or ci.Kind = vsCMElement.vsCMElementClass Then
                        Members.Add(thisNode)
                    Else
                        ' Other code elements are added and also descended, so their checked
                        ' children are added after them.
                        Members.Add(thisNode)

                        For Each n In thisNode.Nodes
                            RecurseChildren(n, Members)
                        Next
                    End If
                End If
            Else
                For Each n In thisNode.Nodes
                    RecurseChildren(n, Members)
                Next
            End If
        Catch ex As Exception
            ShowError(ex, strThisMethodName)
        End Try
    End Sub

    Private Sub RecurseParents(ByVal n As TreeNode)
        Dim s As String
        Dim ci As EnvDTE.CodeElement
        Dim cf As EnvDTE.CodeFunction
        Dim cp As EnvDTE.CodeProperty
        Dim pi As EnvDTE.ProjectItem
        Dim strThisMethodName As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "RecurseParents", "")

            Dim nt As NodeTag = CType(n.Tag, NodeTag)
            If TypeOf nt.Item Is EnvDTE.CodeElement Then
                ci = CType(nt.Item, EnvDTE.CodeElement)
                If TypeOf ci Is EnvDTE.CodeFunction Then
                    cf = CType(ci, EnvDTE.CodeFunction)

                    s = "Function: " & cf.Name
                ElseIf TypeOf ci Is EnvDTE.CodeProperty Then
                    cp = CType(ci, EnvDTE.CodeProperty)

                    s = "Property: " & cp.Name
                End If

            ElseIf TypeOf nt.Item Is EnvDTE.ProjectItem Then
                pi = CType(nt.Item, EnvDTE.ProjectItem)

                s = "ProjectItem: " & pi.Name

            ElseIf TypeOf nt.Item Is String Then
                s = "String: " & nt.Item.ToString

            End If

            If Not (IsNothing(n.Parent)) Then
                RecurseParents(n.Parent)
            End If

        Catch ex As Exception
            ShowError(ex, strThisMethodName)
        End Try
    End Sub
#End Region

#Region "Windows Handlers"
    Private Sub frmCustomSelection_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        g_objMessages.LoadFormControls(Me.Name, Me, True)
    End Sub

    ''' <summary>
    ''' VisibleChanged fires on both showing and hiding; building only when the tree is empty keeps
    ''' the existing checks across later shows.
    ''' </summary>
    Private Sub CustomSelection_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If trwSolution.Nodes.Count = 0 Then
            RefreshTreeView()
        End If
    End Sub

    ''' <summary>
    ''' Re-entrancy guard: True while AfterCheck cascades, so the events raised by its own
    ''' CheckChildren and CheckParents changes skip the cascade instead of recursing back into it.
    ''' </summary>
    Private w As Boolean
    Private Sub trwSolution_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trwSolution.AfterCheck
        If Not w Then
            w = True

            Dim n As TreeNode = e.Node
            CheckChildren(n, n.Checked)
            ' Because a checked class or project stops RecurseChildren, leaving the parent checked
            ' after checking, say, one method would output the whole parent; clearing the
            ' ancestors keeps output limited to what was checked.
            CheckParents(n.Parent, False) 'Do not check parents
            w = False
        End If
    End Sub

#Region "Handles Toolbar buttons behaviour"
    ''' <summary>
    ''' Options opens its dialog and exits without output. Any other tag leaves OutputType at its
    ''' default enum value. Option Compare Text makes these Select Case tag matches
    ''' case-insensitive.
    ''' </summary>
    Private Sub tbrTop_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrTop.ButtonClick
        Dim OutputType As enOutputType
        Dim strThisMethodName As String = ""
        Dim Members As New Microsoft.VisualBasic.Collection

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "tbrTop_ButtonClick", "")

            Select Case e.Button.Tag.ToString
                Case "Options"
                    g_frmOptions.ShowDialog()
                    Exit Sub

                Case "Print"
                    OutputType = enOutputType.otPrint

                Case "Preview"
                    OutputType = enOutputType.otPreview

                Case "Export"
                    OutputType = enOutputType.otExport

            End Select

            ' Set before OutputSourceCode so the options record a custom-selection run.
            g_objOptions.General.PrintWhat = enPrintWhat.pwCustomSelection

            ' With an empty tree nothing is collected or output; with several roots only the first
            ' is walked.
            If trwSolution.Nodes.Count >= 1 Then
                RecurseChildren(trwSolution.Nodes.Item(0), Members)

                g_objCodeProcessor.OutputSourceCode(OutputType, Members)
            End If
        Catch ex As Exception
            ShowError(ex, strThisMethodName)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the button Tag, compared case-insensitively under Option Compare Text; unknown
    ''' tags do nothing.
    ''' </summary>
    Private Sub tbrBottom_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrBottom.ButtonClick
        Dim strThisMethodName As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "tbrBottom_ButtonClick", "")

            Select Case e.Button.Tag.ToString
                Case "Refresh"
                    RefreshTreeView()
                Case "Save"
                    SaveSelection()
                Case "Restore"
                    RestoreSelection()
            End Select
        Catch ex As Exception
            ShowError(ex, strThisMethodName)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Sets tooltip timings in milliseconds and hands the DTE solution, the tree and this form to a
    ''' new frmSolutionLoader, which fills trwSolution.
    ''' </summary>
    Friend Sub RefreshTreeView()
        Dim f As New frmSolutionLoader()

        ToolTip.AutoPopDelay = 5000
        ToolTip.InitialDelay = 1000
        ToolTip.ReshowDelay = 500
        ToolTip.ShowAlways = True

        ToolTip.SetToolTip(Me.trwSolution, "Please click Refresh to reflect the changes to the Solution")
        f.LoadSolution(g_objDTE.Solution, trwSolution, True, Me)
    End Sub

#End Region

#Region "Solution Setup Documents events handlers"
    ''' <summary>
    ''' Each handler below reacts to a solution or project-item change by rebuilding the tree
    ''' through RefreshTreeView.
    ''' </summary>
    Private WithEvents _ProjectItemEvents As ProjectItemsEvents
    Private WithEvents _SolutionEvents As SolutionEvents

    Private Sub _ProjectItemEvents_ItemAdded(ByVal ProjectItem As EnvDTE.ProjectItem)
        RefreshTreeView()
    End Sub

    Private Sub _ProjectItemEvents_ItemRemoved(ByVal ProjectItem As EnvDTE.ProjectItem)
        RefreshTreeView()
    End Sub

    Private Sub _ProjectItemEvents_ItemRenamed(ByVal ProjectItem As EnvDTE.ProjectItem, ByVal OldName As String)
        RefreshTreeView()
    End Sub

    Private Sub _SolutionEvents_ProjectAdded(ByVal Project As EnvDTE.Project)
        RefreshTreeView()
    End Sub

    Private Sub _SolutionEvents_ProjctRemovd(ByVal Project As EnvDTE.Project)
        RefreshTreeView()
    End Sub

    Private Sub _SolutionEvents_ProjectRenamed(ByVal Project As EnvDTE.Project, ByVal OldName As String)
        RefreshTreeView()
    End Sub

    Private Sub _SolutionEvents_Opened()
        RefreshTreeView()
    End Sub

#End Region

#Region "Handles TreeView nodes state changes"
    ''' <summary>
    ''' Swaps ImageIndex 10 to 11 on collapse; AfterExpand below swaps it back, so the two indexes
    ''' alternate with the node's expanded state.
    ''' </summary>
    Private Sub trwSolution_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trwSolution.AfterCollapse
        If e.Node.ImageIndex = 10 Then
            e.Node.ImageIndex = 11
        End If

    End Sub

    Private Sub trwSolution_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trwSolution.AfterExpand
        If e.Node.ImageIndex = 11 Then
            e.Node.ImageIndex = 10
        End If
    End Sub

    Private Sub trwSolution_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trwSolution.AfterSelect
    End Sub
#End Region

End Class
