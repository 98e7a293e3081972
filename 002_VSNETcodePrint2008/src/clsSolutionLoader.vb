' Builds a TreeView outline of the open solution from the Visual Studio automation model (EnvDTE):
' a root solution node, then projects, their items and, on request, the code elements inside each
' source file. Control runs LoadSolution, LoadProjects, LoadProject, LoadProjectItems,
' LoadProjectItem, which recurses into nested items and sub-projects. When LoadCodeElements is
' set, LoadProjectItem calls WalkElements depth first, and LoadDeclarations adds a declarations
' node to classes and modules. Every node carries a NodeTag holding its name, kind, kind name and
' automation object. The global g_fCancelPrinting is checked between projects and items so a load
' can stop early; g_objTrace records which method is running.
Option Compare Text
Imports VSNETcodePrint2008.Main
Imports ctrlDecimal
Imports System.IO
Imports System.Security.Cryptography

Public Class clsSolutionLoader
    ''' <summary>
    ''' Passed to g_objTrace.SetContext by every traced method so trace entries name this class.
    ''' </summary>
    Private Const COMPONENT_NAME As String = "clsSolutionLoader"

    ''' <summary>
    ''' Rebuilds the whole tree from scratch, so any earlier content and expansion state are lost.
    ''' Painting is suspended while nodes are added, and the finished tree is sorted and shown.
    ''' </summary>
    Friend Sub LoadSolution(ByVal Solution As EnvDTE.Solution, ByVal trwSolution As TreeView, ByVal LoadCodeElements As Boolean)
        Dim P As String = ""
        Dim l_intPeriod As Integer
        Dim l_strSolution As String = ""
        Dim l_objNodeTag As NodeTag = Nothing
        Dim l_trnNode As TreeNode

        ' P starts as the full path of the solution file and is reduced to a display name below.
        P = Solution.FullName

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadSolution", "")

            With trwSolution
                'make sure treeview doesn't repaint as we work with it.
                .BeginUpdate()
                'clear it out
                .Nodes.Clear()

                ' For a path such as C:\Src\App.sln the text after the last backslash is App.sln,
                ' which Before then cuts at the period. If there is no backslash, the full name is
                ' used unchanged.
                l_intPeriod = P.LastIndexOf("\")
                If l_intPeriod = -1 Then
                    P = Solution.FullName
                Else
                    P = Before(P.Substring(l_intPeriod + 1), ".")
                End If
                ' Image 7 marks the solution root; its tag uses kind 0 and the kind name
                ' "Solution".
                l_trnNode = .Nodes.Add(P)
                l_trnNode.ImageIndex = 7
                l_trnNode.SelectedImageIndex = 7

                l_objNodeTag.Name = P
                l_objNodeTag.Kind = 0
                l_objNodeTag.KindName = "Solution"
                l_objNodeTag.Item = Solution
                l_trnNode.Tag = l_objNodeTag

                ' The projects are read from the global g_objDTE.Solution rather than from the
                ' Solution argument, and are hung under the root node.
                LoadProjects(l_trnNode, g_objDTE.Solution.Projects, trwSolution, LoadCodeElements)
                l_trnNode.Expand()
                ' EndUpdate comes before Sort so the sort runs once on the finished tree rather
                ' than during loading; Sort orders every level by node text.
                .EndUpdate()
                .Sort()
                .Update()
                .Visible = True
            End With

        Catch ex As Exception
            ' Painting was suspended by BeginUpdate, so the handler must resume it, or the tree
            ' would stay frozen after a failure.
            trwSolution.EndUpdate()
            trwSolution.Update()
            ShowError(ex, l_strSolution)
        End Try

    End Sub

    ''' <summary>
    ''' Adds each top-level project under ParentNode; the trwSolution argument is only used as the
    ''' With target.
    ''' </summary>
    Private Sub LoadProjects(ByVal ParentNode As TreeNode, ByVal Projects As EnvDTE.Projects, _
                             ByVal trwSolution As TreeView, ByVal LoadCodeElements As Boolean)
        Dim l_intOffset As Integer
        Dim l_strProjects As String = ""
        Dim l_objProject As EnvDTE.Project
        Dim l_strSubProjects As String = ""
        Dim l_trnNode As TreeNode

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadProjects", "")
            With trwSolution
                l_trnNode = ParentNode
                If Projects.Count > 0 Then
                    ' EnvDTE collections are indexed from 1, so the loop runs 1 to Count; an empty
                    ' collection skips the loop entirely.
                    For l_intOffset = 1 To Projects.Count
                        l_objProject = Projects.Item(l_intOffset)
                        ' Entries that come back as Nothing are skipped instead of stopping the
                        ' loop.
                        If l_objProject IsNot Nothing Then
                            LoadProject(l_trnNode, l_objProject, LoadCodeElements)
                        End If
                        ' Cancellation is checked after each project, so the project being loaded
                        ' is always finished before the loop stops.
                        If g_fCancelPrinting Then
                            Exit For
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            ShowError(ex, l_strProjects)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one project node, tags it, picks its icon and loads its items. Any exception ends
    ''' this project silently, leaving whatever nodes were already added, so a load continues with
    ''' the next project.
    ''' </summary>
    Private Sub LoadProject(ByVal ParentNode As TreeNode, ByVal Project As EnvDTE.Project, ByVal LoadCodeElements As Boolean)
        Dim l_objNodeTag As NodeTag
        Dim l_trnNode As TreeNode

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadProject", "")
            l_trnNode = ParentNode.Nodes.Add(Project.Name)

            l_objNodeTag = New NodeTag
            l_objNodeTag.Name = Project.Name
            l_objNodeTag.Kind = 0  ' unknown
            ' The code treats this Kind GUID as a folder. With Option Compare Text the string
            ' comparison ignores letter case.
            If Project.Kind = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" Then
                l_objNodeTag.KindName = "Folder"
            Else
                l_objNodeTag.KindName = "Project"
            End If
            l_objNodeTag.Item = Project
            l_trnNode.Tag = l_objNodeTag

            ' Folder nodes use image 11 normally and 10 when selected. Projects are tested for C#
            ' before J#, and anything else gets the generic image 5.
            If Project.Kind = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" Then
                l_trnNode.ImageIndex = 11
                l_trnNode.SelectedImageIndex = 10
            Else
                If isCSharpProject(Project) Then
                    l_trnNode.ImageIndex = 15
                    l_trnNode.SelectedImageIndex = 15
                ElseIf isJSharpProject(Project) Then
                    l_trnNode.ImageIndex = 16
                    l_trnNode.SelectedImageIndex = 16
                Else
                    l_trnNode.ImageIndex = 5
                    l_trnNode.SelectedImageIndex = 5
                End If

            End If

            ' Items are loaded before Expand so the node opens on its filled child list.
            LoadProjectItems(l_trnNode, Project, LoadCodeElements)
            l_trnNode.Expand()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds one node for a code element and recurses into the members of container kinds, so nested
    ''' types end up below their parents. A failure is swallowed inside this call only, so the
    ''' caller's loop moves on to the next sibling element.
    ''' </summary>
    Private Sub WalkElements(ByVal parentNode As TreeNode, ByVal thisCodeElement As EnvDTE.CodeElement)
        If thisCodeElement Is Nothing Then Exit Sub
        Dim lcl_oCE As EnvDTE.CodeElement
        Dim myCodeElements As EnvDTE.CodeElements
        ' A fresh NodeTag per call gives every element node its own tag.
        Dim l_objNodeTag As New NodeTag
        Dim l_trnNode As TreeNode

        Try
            Select Case thisCodeElement.Kind
                Case EnvDTE.vsCMElement.vsCMElementNamespace
                    'depth first recursion
                    Dim NameSpaceElement As EnvDTE.CodeNamespace
                    ' The Kind test above ensures the element implements CodeNamespace before it
                    ' is narrowed to that interface.
                    NameSpaceElement = thisCodeElement
                    l_trnNode = parentNode.Nodes.Add(NameSpaceElement.Name)
                    l_trnNode.ForeColor = Color.Blue

                    l_objNodeTag.Name = NameSpaceElement.Name
                    l_objNodeTag.Kind = NameSpaceElement.Kind
                    l_objNodeTag.KindName = NameSpaceElement.Kind.ToString
                    l_objNodeTag.Item = NameSpaceElement
                    l_trnNode.Tag = l_objNodeTag

                    l_trnNode.ImageIndex = 4
                    l_trnNode.SelectedImageIndex = 4

                    myCodeElements = NameSpaceElement.Members
                    For Each lcl_oCE In myCodeElements
                        WalkElements(l_trnNode, lcl_oCE)
                    Next
                ' Classes get blue text and image 3. LoadDeclarations runs before the member loop,
                ' so the declarations node is added ahead of the member nodes.
                Case EnvDTE.vsCMElement.vsCMElementClass
                    'depth first recursion
                    Dim classElement As EnvDTE.CodeClass
                    classElement = thisCodeElement
                    l_trnNode = parentNode.Nodes.Add(classElement.Name)
                    l_trnNode.ForeColor = Color.Blue
                    l_objNodeTag.Name = classElement.Name
                    l_objNodeTag.Kind = classElement.Kind
                    l_objNodeTag.KindName = classElement.Kind.ToString
                    l_objNodeTag.Item = classElement
                    l_trnNode.Tag = l_objNodeTag

                    l_trnNode.ImageIndex = 3
                    l_trnNode.SelectedImageIndex = 3

                    LoadDeclarations(l_trnNode, classElement)

                    myCodeElements = classElement.Members
                    For Each lcl_oCE In myCodeElements
                        WalkElements(l_trnNode, lcl_oCE)
                    Next
                ' Modules are handled exactly like classes, through the CodeClass interface,
                ' including the declarations node.
                Case EnvDTE.vsCMElement.vsCMElementModule
                    'depth first recursion
                    Dim classElement As EnvDTE.CodeClass
                    classElement = thisCodeElement
                    l_trnNode = parentNode.Nodes.Add(classElement.Name)
                    l_trnNode.ForeColor = Color.Blue
                    l_objNodeTag.Name = classElement.Name
                    l_objNodeTag.Kind = classElement.Kind
                    l_objNodeTag.KindName = classElement.Kind.ToString
                    l_objNodeTag.Item = classElement
                    l_trnNode.Tag = l_objNodeTag

                    l_trnNode.ImageIndex = 3
                    l_trnNode.SelectedImageIndex = 3

                    LoadDeclarations(l_trnNode, classElement)

                    myCodeElements = classElement.Members
                    For Each lcl_oCE In myCodeElements
                        WalkElements(l_trnNode, lcl_oCE)
                    Next

                ' Structs recurse into their members like classes but get no declarations node and
                ' keep the default text colour.
                Case EnvDTE.vsCMElement.vsCMElementStruct
                    Dim StructElement As EnvDTE.CodeStruct
                    StructElement = thisCodeElement

                    l_trnNode = parentNode.Nodes.Add(StructElement.Name)
                    l_objNodeTag.Name = StructElement.Name
                    l_objNodeTag.Kind = StructElement.Kind
                    l_objNodeTag.KindName = StructElement.Kind.ToString
                    l_objNodeTag.Item = StructElement
                    l_trnNode.Tag = l_objNodeTag
                    l_trnNode.ImageIndex = 8
                    l_trnNode.SelectedImageIndex = 8
                    myCodeElements = StructElement.Members

                    For Each lcl_oCE In myCodeElements
                        WalkElements(l_trnNode, lcl_oCE)
                    Next

                ' Interfaces use image 0 and recurse so their member signatures appear as child
                ' nodes.
                Case EnvDTE.vsCMElement.vsCMElementInterface
                    Dim InterfaceElement As EnvDTE.CodeInterface
                    InterfaceElement = thisCodeElement
                    l_trnNode = parentNode.Nodes.Add(InterfaceElement.Name)
                    l_objNodeTag.Name = InterfaceElement.Name
                    l_objNodeTag.Kind = InterfaceElement.Kind
                    l_objNodeTag.KindName = InterfaceElement.Kind.ToString
                    l_objNodeTag.Item = InterfaceElement
                    l_trnNode.Tag = l_objNodeTag
                    l_trnNode.ImageIndex = 0
                    l_trnNode.SelectedImageIndex = 0

                    myCodeElements = InterfaceElement.Members
                    For Each lcl_oCE In myCodeElements
                        WalkElements(l_trnNode, lcl_oCE)
                    Next


                ' Functions are leaves. The label lists each parameter as Name AS Type: a Sub
                ' Foo(a As Integer, b As String) becomes "Foo (a AS Integer, b AS String)", and
                ' one with no parameters becomes "Foo ()".
                Case EnvDTE.vsCMElement.vsCMElementFunction
                    Dim functionElement As EnvDTE.CodeFunction
                    Dim parmElement As EnvDTE.CodeParameter
                    Dim l_strFunctionParameters As String = ""
                    functionElement = thisCodeElement
                    With functionElement
                        For Each parmElement In .Parameters
                            If l_strFunctionParameters = "" Then
                                ' The first parameter is written without a separator, and each
                                ' later one is prefixed with a comma and space.
                                l_strFunctionParameters = parmElement.Name & " AS " & parmElement.Type.AsString
                            Else
                                l_strFunctionParameters = l_strFunctionParameters & ", " & parmElement.Name & " AS " & parmElement.Type.AsString
                            End If
                        Next
                    End With

                    l_trnNode = parentNode.Nodes.Add(functionElement.Name & " (" & l_strFunctionParameters & ")")
                    l_objNodeTag.Name = functionElement.Name
                    l_objNodeTag.Kind = functionElement.Kind
                    l_objNodeTag.KindName = functionElement.Kind.ToString
                    ' The parameter text is also kept in the tag, so later code can use the
                    ' signature without rebuilding it.
                    l_objNodeTag.Parameters = l_strFunctionParameters
                    l_objNodeTag.Item = functionElement
                    l_trnNode.Tag = l_objNodeTag
                    l_trnNode.ImageIndex = 2
                    l_trnNode.SelectedImageIndex = 2

                ' Variables get no node of their own; a class's field area is represented by the
                ' declarations node from LoadDeclarations instead.
                Case EnvDTE.vsCMElement.vsCMElementVariable
                    'do nothing
                Case EnvDTE.vsCMElement.vsCMElementProperty
                    ' Properties are leaves with image 6. The parameter string is never filled, so
                    ' every property label ends in empty parentheses, for example "Count ()".
                    Dim propertyElement As EnvDTE.CodeProperty
                    Dim l_strPropertyParameters As String = ""

                    propertyElement = thisCodeElement

                    propertyElement = thisCodeElement
                    l_trnNode = parentNode.Nodes.Add(propertyElement.Name & " (" & l_strPropertyParameters & ")")
                    l_objNodeTag.Name = propertyElement.Name
                    l_objNodeTag.Kind = propertyElement.Kind
                    l_objNodeTag.KindName = propertyElement.Kind.ToString
                    l_objNodeTag.Item = propertyElement
                    l_trnNode.Tag = l_objNodeTag
                    l_trnNode.ImageIndex = 6
                    l_trnNode.SelectedImageIndex = 6

                ' Any other element kind produces no node and is not recursed into.
                Case Else

            End Select

        Catch ex As Exception
        End Try

    End Sub

    Private Function getLineNumberOfFirstClassInProjectItem(ByVal ProjectItem As EnvDTE.ProjectItem) As Long
        Dim l_strCodeElements As String = ""
        Dim l_objCodeElement As EnvDTE.CodeElement
        Dim l_objCodeElements As EnvDTE.CodeElements
        ' 999999 is a sentinel meaning no start line found yet; any real line below it replaces
        ' it.
        Dim l_lngStartLine As Long = 999999
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "getLineNumberOfFirstClassInProjectItem", "")
            Try
                If hasFileCodeModel(ProjectItem) Then
                    l_objCodeElements = ProjectItem.FileCodeModel.CodeElements
                    If l_objCodeElements Is Nothing Then
                    Else
                        If l_objCodeElements.Count > 0 Then
                            Try
                                For Each l_objCodeElement In l_objCodeElements
                                    ' Only top-level elements are examined, so a class nested
                                    ' inside a namespace never counts on its own; the namespace
                                    ' line covers it.
                                    If TypeOf l_objCodeElement Is EnvDTE.CodeClass Or TypeOf l_objCodeElement Is EnvDTE.CodeNamespace Then
                                        If l_objCodeElement.StartPoint IsNot Nothing AndAlso l_lngStartLine > l_objCodeElement.StartPoint.Line Then
                                            l_lngStartLine = l_objCodeElement.StartPoint.Line
                                        End If
                                    End If
                                Next
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            ' The sentinel is mapped to 0, which LoadProjectItem reads as no class or namespace
            ' found.
            If l_lngStartLine = 999999 Then
                Return 0
            Else
                Return l_lngStartLine
            End If
        Catch ex As Exception
            ShowError(ex, l_strCodeElements)
        End Try
    End Function

    ''' <summary>
    ''' Adds the node for one project item and everything below it. Excluded and generated files are
    ''' skipped. Web, XML and stylesheet files get placeholder nodes, code files get a node whose
    ''' code elements can be expanded, and items without a code model become folder-like nodes whose
    ''' children are loaded recursively.
    ''' </summary>
    Private Sub LoadProjectItem(ByVal ParentNode As TreeNode, ByVal ProjectItem As EnvDTE.ProjectItem, ByVal LoadCodeElements As Boolean)
        Dim l_intItemIndex As Integer
        Dim l_strProjectItemName As String = ""
        Dim l_objCodeElement As EnvDTE.CodeElement
        Dim l_objCodeElements As EnvDTE.CodeElements
        Dim l_objNodeTag As New NodeTag
        Dim l_trnNode As TreeNode

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadProjectItem", "")
            ' A missing item, or one with no file behind it, is ignored without adding a node.
            If ProjectItem Is Nothing Then
                Exit Sub
            End If

            If ProjectItem.FileCount = 0 Then
                Exit Sub
            End If

            Dim l_strFileName As String = ""
            Dim l_fExcludeFile As Boolean = False
            Try
                ' If any of these lookups throws, the outer handler shows a message box and
                ' loading goes on; the item is not excluded, because l_fExcludeFile is still
                ' False.
                Dim projectDir As String = getProjectDirectory(ProjectItem.ContainingProject)
                Dim strFileName As String = getProjectItemDirectory(ProjectItem)
                Dim strContainingProjectName As String = ProjectItem.ContainingProject.Name
                Dim astrFilename() As String

                If ProjectItem.FileCount > 0 Then
                    Try
                        ' Only the first file name is checked. Testing both FileInfo and
                        ' DirectoryInfo lets exclusion patterns apply to folders as well as files,
                        ' and ExcludeFile passes back the matching pattern through l_strReason for
                        ' the trace.
                        l_strFileName = ProjectItem.FileNames(0)
                        Dim l_fiProjectItem As FileInfo = New FileInfo(l_strFileName)
                        Dim l_diProjectItem As DirectoryInfo = New DirectoryInfo(l_strFileName)
                        If l_fiProjectItem.Exists Or l_diProjectItem.Exists Then
                            Dim l_strReason As String = ""
                            If ExcludeFile(l_strFileName, l_strReason) Then
                                g_objTrace.LogTrace("" & l_strFileName & " has been excluded. Pattern = " & l_strReason)
                                l_fExcludeFile = True
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ProcessigExclude file:" & l_strFileName)
            End Try

            ' An excluded item gets no node, and none of its nested items are visited.
            If l_fExcludeFile Then
            Else
                If hasFileCodeModel(ProjectItem) Then
                    g_objTrace.LogTrace("Loading ProjectItem (FilecodeModel): " & ProjectItem.Name)
                    ' With PrintGeneratedCode off, any item whose name contains ".designer." in
                    ' any casing, such as Form1.Designer.vb, is dropped.
                    If g_objOptions.General.PrintGeneratedCode = False And ProjectItem.Name.ToLower.Contains(".designer.") Then
                        Exit Sub
                    End If
                    Try
                        l_strProjectItemName = "Get code elements for file '" & ProjectItem.Name & "'"
                        l_objCodeElements = ProjectItem.FileCodeModel.CodeElements
                        ' A code model without elements adds no node. ASPX, XML and stylesheet
                        ' items only get a placeholder, so their code elements are never walked.
                        If l_objCodeElements Is Nothing Then
                        ElseIf isASPxProjectItem(ProjectItem) Then
                            ' create a place holder
                            l_trnNode = ParentNode.Nodes.Add(ProjectItem.Name)
                            l_trnNode.ForeColor = Color.Blue
                            l_objNodeTag.Name = ProjectItem.Name
                            l_objNodeTag.Kind = 0  'unknown
                            l_objNodeTag.KindName = "ProjectItem"
                            l_objNodeTag.Item = ProjectItem
                            l_trnNode.Tag = l_objNodeTag
                            l_trnNode.ImageIndex = 19
                            l_trnNode.SelectedImageIndex = 19
                        ElseIf isXMLProjectItem(ProjectItem) Then

                            ' create a place holder
                            l_trnNode = ParentNode.Nodes.Add(ProjectItem.Name)
                            l_trnNode.ForeColor = Color.Blue
                            l_objNodeTag.Name = ProjectItem.Name
                            l_objNodeTag.Kind = 0  'unknown
                            l_objNodeTag.KindName = "ProjectItem"
                            l_objNodeTag.Item = ProjectItem
                            l_trnNode.Tag = l_objNodeTag
                            l_trnNode.ImageIndex = 14
                            l_trnNode.SelectedImageIndex = 14

                        ElseIf isStyleSheetProjectItem(ProjectItem) Then
                            ' create a place holder
                            l_trnNode = ParentNode.Nodes.Add(ProjectItem.Name)
                            l_trnNode.ForeColor = Color.Blue
                            l_objNodeTag.Name = ProjectItem.Name
                            l_objNodeTag.Kind = 0  'unknown
                            l_objNodeTag.KindName = "ProjectItem"

                            l_objNodeTag.Item = ProjectItem
                            l_trnNode.Tag = l_objNodeTag
                            l_trnNode.ImageIndex = 20
                            l_trnNode.SelectedImageIndex = 20
                        ElseIf l_objCodeElements.Count > 0 Then
                            Dim l_strLine As String
                            Dim l_lngStartLineNode As Long
                            ' Computed before the node is added; a non-zero result later decides
                            ' whether the file-level declarations node is shown.
                            l_lngStartLineNode = getLineNumberOfFirstClassInProjectItem(ProjectItem)

                            l_trnNode = ParentNode.Nodes.Add(ProjectItem.Name)
                            l_trnNode.ForeColor = Color.Blue

                            l_objNodeTag.Name = ProjectItem.Name
                            l_objNodeTag.Kind = 0  'unknown
                            l_objNodeTag.KindName = "ProjectItem"

                            l_objNodeTag.Item = ProjectItem
                            l_trnNode.Tag = l_objNodeTag
                            ' The node icon follows the file's language: C# 12, J# 17, and Visual
                            ' Basic or any unknown language 1.
                            If ProjectItem.FileCodeModel.Language = vsCMLanguageCSharp Then
                                l_trnNode.ImageIndex = 12
                                l_trnNode.SelectedImageIndex = 12
                            ElseIf ProjectItem.FileCodeModel.Language = vsCMLanguageBasic Then
                                l_trnNode.ImageIndex = 1
                                l_trnNode.SelectedImageIndex = 1
                            ElseIf ProjectItem.FileCodeModel.Language = vsCMLanguageJSharp Then
                                l_trnNode.ImageIndex = 17
                                l_trnNode.SelectedImageIndex = 17
                            Else
                                l_trnNode.ImageIndex = 1
                                l_trnNode.SelectedImageIndex = 1
                            End If

                            ' ProjectItem declarations have to be between the last declaration and the first class...
                            If LoadCodeElements Then
                                ' The "[Project Item Declarations]" child is added only when a
                                ' top-level class or namespace was found, so a file-level
                                ' declarations area exists above it.
                                If l_lngStartLineNode <> 0 Then
                                    Dim l_trnNodeProjectItemDeclarations As TreeNode = l_trnNode.Nodes.Add("[Project Item Declarations]")
                                    l_objNodeTag.Name = ProjectItem.Name
                                    l_objNodeTag.Kind = 0  'unknown
                                    l_objNodeTag.KindName = DecodeProjectItemKind(ProjectItem.Kind)
                                    l_objNodeTag.Item = ProjectItem
                                    l_trnNodeProjectItemDeclarations.Tag = l_objNodeTag
                                    l_trnNodeProjectItemDeclarations.ImageIndex = 9
                                    l_trnNodeProjectItemDeclarations.SelectedImageIndex = 9
                                End If
                                Try
                                    ' Each top-level element is walked under the file node. An
                                    ' exception shows its message and skips the remaining elements
                                    ' of this file only.
                                    For Each l_objCodeElement In l_objCodeElements
                                        WalkElements(l_trnNode, l_objCodeElement)
                                    Next l_objCodeElement
                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                End Try
                            End If
                        End If
                    Catch
                    End Try
                    ' An item with a code model can also wrap a sub-project, which is loaded
                    ' beneath the item's own node.
                    If ProjectItem.SubProject IsNot Nothing Then
                        LoadProject(l_trnNode, ProjectItem.SubProject, LoadCodeElements)
                    End If
                Else
                    ' Without a code model, an item with nested items becomes a folder-like node;
                    ' one with only a sub-project is loaded as a project.
                    g_objTrace.LogTrace("Loading ProjectItem (No FCM): " & ProjectItem.Name)
                    If ProjectItem.ProjectItems IsNot Nothing Then
                        Try
                            g_objTrace.LogTrace("Load sub projects")
                            ' Items whose first file ends in ".cd" are left out together with
                            ' everything nested under them.
                            If ProjectItem.FileNames(0).ToLower.EndsWith(".cd") Then
                                ' Do not load these
                            Else
                                Dim myDI As DirectoryInfo
                                ' DirectoryInfo tells a real folder on disk apart from a file that
                                ' merely has nested items; both cases get a node, but their icons
                                ' differ.
                                myDI = New DirectoryInfo(ProjectItem.FileNames(0))
                                l_trnNode = ParentNode.Nodes.Add(ProjectItem.Name)
                                l_trnNode.ForeColor = Color.Blue
                                ' Physical folders use image 11 normally and 10 when selected, the
                                ' same pair as solution folders.
                                If myDI.Exists Then
                                    l_objNodeTag.Name = ProjectItem.Name
                                    l_objNodeTag.Kind = 0  'unknown
                                    l_objNodeTag.KindName = DecodeProjectItemKind(ProjectItem.Kind)
                                    l_objNodeTag.Item = ProjectItem
                                    l_trnNode.Tag = l_objNodeTag

                                    l_trnNode.SelectedImageIndex = 10
                                    l_trnNode.ImageIndex = 11
                                Else
                                    l_objNodeTag.Name = ProjectItem.Name
                                    l_objNodeTag.Kind = 0  'unknown
                                    l_objNodeTag.KindName = DecodeProjectItemKind(ProjectItem.Kind)
                                    l_objNodeTag.Item = ProjectItem
                                    l_trnNode.Tag = l_objNodeTag
                                    ' .resx and .addin files get image 13. The Kind GUIDs tested
                                    ' next are given the folder image pair.
                                    If ProjectItem.FileNames(0).ToLower.EndsWith(".resx") Or ProjectItem.FileNames(0).ToLower.EndsWith(".addin") Then
                                        l_trnNode.ImageIndex = 13
                                        l_trnNode.SelectedImageIndex = 13
                                    ElseIf _
                                            ProjectItem.Kind = "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}" _
                                            Or ProjectItem.Kind = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}" _
                                            Or ProjectItem.Kind = "{6BB5F8F0-4483-11D3-8BCF-00C04F8EC28C}" _
                                            Or ProjectItem.Kind = "{EA6618E8-6E24-4528-94BE-6889FE16485C}" _
                                            Then
                                        l_trnNode.SelectedImageIndex = 10
                                        l_trnNode.ImageIndex = 11

                                    ElseIf ProjectItem.FileCodeModel Is Nothing Then
                                        l_trnNode.ImageIndex = 1
                                        l_trnNode.SelectedImageIndex = 1
                                    ElseIf ProjectItem.FileCodeModel.Language = vsCMLanguageCSharp Then
                                        l_trnNode.ImageIndex = 12
                                        l_trnNode.SelectedImageIndex = 12
                                    ElseIf ProjectItem.FileCodeModel.Language = vsCMLanguageBasic Then
                                        l_trnNode.ImageIndex = 1
                                        l_trnNode.SelectedImageIndex = 1
                                    ElseIf ProjectItem.FileCodeModel.Language = vsCMLanguageJSharp Then
                                        l_trnNode.ImageIndex = 17
                                        l_trnNode.SelectedImageIndex = 17
                                    Else
                                        l_trnNode.ImageIndex = 1
                                        l_trnNode.SelectedImageIndex = 1
                                    End If
                                End If
                                ' Children go under the node just created, so nesting in the
                                ' project is mirrored in the tree. Cancellation is checked after
                                ' each child.
                                For Each l_objSubItem As EnvDTE.ProjectItem In ProjectItem.ProjectItems
                                    LoadProjectItem(l_trnNode, l_objSubItem, LoadCodeElements)
                                    If g_fCancelPrinting Then
                                        Exit For
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                            ' nothing to do...
                        End Try
                    ElseIf ProjectItem.SubProject IsNot Nothing Then
                        ' With no nested items, the sub-project is attached directly to
                        ' ParentNode, so no extra level is added for the wrapping item.
                        Try
                            g_objTrace.LogTrace("Load sub projects")
                            If ProjectItem.SubProject IsNot Nothing Then
                                LoadProject(ParentNode, ProjectItem.SubProject, LoadCodeElements)
                            End If
                        Catch
                        End Try
                    End If
                End If
            End If

        Catch ex As Exception
            ' l_strProjectItemName is set only on the code-element path, so it describes that step
            ' when an error is reported.
            ShowError(ex, l_strProjectItemName)
        End Try
    End Sub
    ''' <summary>
    ''' Loads a project's items in collection order, stopping early on cancellation. There is no
    ''' handler here, so an exception passes up to LoadProject, which swallows it.
    ''' </summary>
    Private Sub LoadProjectItems(ByVal ParentNode As TreeNode, ByVal Project As EnvDTE.Project, ByVal LoadCodeElements As Boolean)
        Dim l_objProjectItem As EnvDTE.ProjectItem

        If Project.ProjectItems IsNot Nothing Then
            For Each l_objProjectItem In Project.ProjectItems
                ' Verify we are getting project items that actually belong to this Project
                If l_objProjectItem.Collection Is Project.ProjectItems Then
                    LoadProjectItem(ParentNode, l_objProjectItem, LoadCodeElements)
                    If g_fCancelPrinting Then
                        Exit For
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub LoadDeclarations(ByVal ParentNode As TreeNode, ByVal CodeElement As EnvDTE.CodeElement)
        Dim l_bStartPointExists As Boolean
        Dim l_strKind As String
        Dim l_objCodeType As EnvDTE.CodeType
        Dim l_objCodeFunction As EnvDTE.CodeFunction
        Dim l_objCodeProperty As EnvDTE.CodeProperty
        Dim l_lngEndLineDeclarations As Integer
        Dim l_lngStartLine As Integer
        Dim l_objNodeTag As NodeTag
        Dim l_objCodeElement As EnvDTE.CodeElement
        Dim l_trnNodeDeclarations As TreeNode
        Dim l_objStartPoint As EnvDTE.TextPoint
        Dim l_strCodeElementFullName As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadDeclarations", "")
            If CodeElement.IsCodeType Then

                l_objCodeType = CodeElement


                ' 999999 stands for no function or property found; if it survives the loop, no
                ' declarations node is added.
                l_lngEndLineDeclarations = 999999

                l_objNodeTag = New NodeTag
                If CodeElement.IsCodeType Then
                    ' Each step writes its description into l_strCodeElementFullName, so ShowError
                    ' can report which step failed.
                    l_strCodeElementFullName = "Check if StartPoint is Nothing for code element: " & CodeElement.FullName
                    Try
                        ' Can this property throw an exception?
                        l_bStartPointExists = True
                        l_objStartPoint = CodeElement.StartPoint

                    Catch ex As Exception
                        l_bStartPointExists = False

                    End Try

                    ' StartPoint is read once inside the Try to catch a throwing property, and
                    ' again here to rule out Nothing.
                    If l_bStartPointExists AndAlso CodeElement.StartPoint IsNot Nothing Then
                        l_strCodeElementFullName = "Get the startline of code element: " & CodeElement.FullName _
                                & " in '" & CodeElement.ProjectItem.Name & "'"
                        ' The type's own start line; the declarations range begins on the line
                        ' after it.
                        l_lngStartLine = CodeElement.StartPoint.Line

                        ' Only functions and properties can lower the end line. Variables, nested
                        ' types and other members are skipped, so fields never end the
                        ' declarations range.
                        For Each l_objCodeElement In l_objCodeType.Members
                            If l_objCodeElement.Kind = EnvDTE.vsCMElement.vsCMElementFunction Then
                                l_objCodeFunction = l_objCodeElement
                                l_strCodeElementFullName = "Check if we have hit start of a member of code element: " & l_objCodeElement.FullName _
                                        & " in '" & CodeElement.ProjectItem.Name & "'"
                                If l_lngEndLineDeclarations > l_objCodeElement.StartPoint.Line Then
                                    l_strCodeElementFullName = "We have hit the start of member. Remember this point as the end of declarations of code element: " & CodeElement.FullName _
                                        & " in '" & CodeElement.ProjectItem.Name & "'"
                                    l_lngEndLineDeclarations = l_objCodeElement.StartPoint.Line
                                End If
                            ElseIf l_objCodeElement.Kind = EnvDTE.vsCMElement.vsCMElementProperty Then
                                ' Stop at the start of the property
                                l_objCodeProperty = l_objCodeElement
                                l_strCodeElementFullName = "This is a Property. is StartPoint code element: " _
                                    & CodeElement.FullName & " < " & l_lngEndLineDeclarations.ToString & " in '" _
                                    & CodeElement.ProjectItem.Name & "'"
                                If l_objCodeElement.StartPoint.Line < l_lngEndLineDeclarations Then
                                    l_strCodeElementFullName = "We have hit the start of property. Remember this point as the end of declarations of code element: " & CodeElement.FullName _
                                        & " in '" & CodeElement.ProjectItem.Name & "'"
                                    l_lngEndLineDeclarations = l_objCodeElement.StartPoint.Line
                                End If
                            End If
                        Next
                        ' only if code elements.
                        If l_lngEndLineDeclarations <> 999999 Then
                            ' Start one after the beginning of the class/namespace...
                            l_lngStartLine = l_lngStartLine + 1
                            ' Make the endline one line before the first codeelement start point.
                            l_lngEndLineDeclarations = l_lngEndLineDeclarations - 1
                            ' The node is added only when the parent node's tagged item is a
                            ' CodeClass or CodeNamespace, and only when start and end lines
                            ' differ.
                            If l_lngEndLineDeclarations <> l_lngStartLine AndAlso (TypeOf CType(ParentNode.Tag, NodeTag).Item Is EnvDTE.CodeClass Or TypeOf CType(ParentNode.Tag, NodeTag).Item Is EnvDTE.CodeNamespace) Then
                                l_trnNodeDeclarations = ParentNode.Nodes.Add("[Class/Module Declarations]")
                                ' This tag is replaced a few lines below by the NodeTag, so the
                                ' element itself is not what remains on the node.
                                l_trnNodeDeclarations.Tag = CodeElement

                                l_objNodeTag.Name = CodeElement.Name
                                l_objNodeTag.Kind = CodeElement.Kind
                                l_objNodeTag.KindName = CodeElement.Kind.ToString
                                l_objNodeTag.Item = CodeElement
                                l_trnNodeDeclarations.Tag = l_objNodeTag

                                l_trnNodeDeclarations.ImageIndex = 9
                                l_trnNodeDeclarations.SelectedImageIndex = 9
                            End If
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            ShowError(ex, l_strCodeElementFullName)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the part of an element kind name that follows "vsCMElement", as given by After.
    ''' </summary>
    Private Function getKindString(ByVal kind As String) As String
        Return After(kind, "vsCMElement")
    End Function

End Class
