' Builds a tree view of the open solution from the EnvDTE automation model while this form shows
' progress text. Under Option Compare Text, every string comparison with = in this file ignores
' case, including the project-kind and item-kind GUID checks. LoadSolution adds the root node and
' hands off to LoadProjects, LoadProject, LoadProjectItems and LoadProjectItem, which recurse
' through projects, folders, files and sub-projects. WalkElements recurses through the code
' elements of each file when LoadCodeElements is True, and LoadDeclarations adds a declarations
' node to classes and modules. Every node's Tag holds a NodeTag recording its name, kind,
' selection flag and the DTE object behind it; the shared g_fCancelPrinting flag can stop loading
' early.
Option Compare Text

Imports EnvDTE
Imports EnvDTE80
Imports System
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports System.IO
Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Progress window for the solution tree loader; the tree it fills is passed in by the caller and
''' is not owned by this form.
''' </summary>
Public Class frmSolutionLoader

#Region "Declarations"
    ''' <summary>
    ''' Passed to g_objTrace.SetContext so that trace entries from each method name this form as
    ''' their source.
    ''' </summary>
    Private Const COMPONENT_NAME As String = "frmSolutionLoader"
#End Region

#Region "Methods"
    ''' <summary>
    ''' Entry point: shows this form owned by fParent, rebuilds trwSolution from scratch, then hides
    ''' the form whether loading succeeded or failed. The catch reports the error but never
    ''' rethrows, so Me.Hide below always runs.
    ''' </summary>
    Friend Sub LoadSolution(ByVal Solution As EnvDTE.Solution, _
        ByVal trwSolution As System.Windows.Forms.TreeView, _
                            ByVal LoadCodeElements As Boolean, _
                            ByRef fParent As Form)
        Dim objChildNode As TreeNode
        Dim strMessage As String = ""
        Dim strSolutionName As String = ""
        Dim intFolderIndex As Integer
        Dim tagNode As NodeTag

        ' A single NodeTag used only for the root node; the deeper loaders create their own.
        tagNode = New NodeTag()
        lblWarning.Text = "Visual Studio .NET loads code elements on demand for efficiency reasons. " & _
            "This means that this process is slow when used first time"
        ' Show with an owner keeps this progress form tied to fParent while the slow load runs on
        ' the same thread.
        Me.Show(fParent)
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadSolution", "")
            With trwSolution
                ' BeginUpdate stops repainting while the old nodes are cleared and every new node
                ' is added; EndUpdate is called below, and again in the catch, so the tree is
                ' never left frozen.
                .BeginUpdate()
                .Nodes.Clear()
                ' In the macros environment the name "Macros" is used as is; it has no backslash,
                ' so the trimming below is skipped.
                If IsMacrosIDE() Then
                    strSolutionName = "Macros"
                Else
                    strSolutionName = Solution.FullName
                End If
                ' Keeps only the file-name part of the full path, e.g. "C:\src\App.sln" gives
                ' index 6 and Substring(7) gives "App.sln", which is then passed to Before with
                ' ".".
                intFolderIndex = strSolutionName.LastIndexOf("\")
                If intFolderIndex <> -1 Then
                    strSolutionName = Before(strSolutionName.Substring(intFolderIndex + 1), ".")
                End If
                objChildNode = .Nodes.Add(strSolutionName)
                objChildNode.ImageIndex = 7
                objChildNode.SelectedImageIndex = 7
                tagNode.Name = strSolutionName
                ' The root has no code-model kind; KindName "Solution" is what marks it.
                tagNode.Kind = Nothing
                tagNode.KindName = "Solution"
                tagNode.Item = Solution
                tagNode.SelectForTOC = True
                objChildNode.Tag = tagNode
                ' Projects are read from g_objDTE.Solution, not from the Solution parameter, which
                ' is kept only in the root's tag.
                LoadProjects(objChildNode, g_objDTE.Solution.Projects, _
                                trwSolution, LoadCodeElements, fParent)
                fParent.Activate()
                objChildNode.Expand()
                ' EndUpdate comes before Sort so that the sort and repaint happen once, over the
                ' finished tree.
                .EndUpdate()
                .Sort()
                .Update()
                .Visible = True
            End With
        Catch ex As Exception
            ' Resumes painting and redraws whatever part of the tree was built before the failure.
            trwSolution.EndUpdate()
            trwSolution.Update()
            ShowError(ex, strMessage)
        End Try

        Me.Hide()
    End Sub
    ''' <summary>
    ''' Adds one node per project under ParentNode, stopping after the current project if
    ''' g_fCancelPrinting has been set.
    ''' </summary>
    Private Sub LoadProjects(ByVal ParentNode As System.Windows.Forms.TreeNode, _
    ByVal Projects As EnvDTE.Projects, ByVal trwSolution As System.Windows.Forms.TreeView, _
    ByVal LoadCodeElements As Boolean, ByVal fParent As Form)
        Dim strMessage As String = ""
        Dim intLoop As Integer
        Dim objProject As EnvDTE.Project
        Dim objChildNode As System.Windows.Forms.TreeNode

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadProjects", "")
            With trwSolution
                objChildNode = ParentNode
                If Projects.Count > 0 Then
                    ' EnvDTE collections are indexed from 1, so the loop runs 1 to Count; an empty
                    ' collection is skipped by the Count check above.
                    For intLoop = 1 To Projects.Count
                        objProject = Projects.Item(intLoop)
                        If objProject IsNot Nothing Then
                            LoadProject(objChildNode, objProject, LoadCodeElements, fParent)
                        End If
                        ' Re-activates the parent form after each project, since loading a project
                        ' can take a while and shift focus.
                        fParent.Activate()
                        If g_fCancelPrinting Then
                            Exit For
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            ShowError(ex, strMessage)
        End Try

    End Sub
    ''' <summary>
    ''' Adds one project node and fills it with the project's items. Any exception is swallowed, so
    ''' a failing project may leave a node with no children, or no node at all, and loading goes on
    ''' with the next project.
    ''' </summary>
    Private Sub LoadProject(ByVal ParentNode As System.Windows.Forms.TreeNode, _
    ByVal Project As EnvDTE.Project, ByVal LoadCodeElements As Boolean, ByVal fParent As Form)
        Dim strMessage As String = ""
        Dim objChildNode As System.Windows.Forms.TreeNode
        Dim tagNode As NodeTag

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadProject", "")
            objChildNode = ParentNode.Nodes.Add(Project.Name)
            tagNode = New NodeTag()
            tagNode.Name = Project.Name
            tagNode.Kind = Nothing
            tagNode.SelectForTOC = True
            ' Under Option Compare Text this GUID match ignores the case of its hex digits.
            If Project.Kind = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" Then
                'is this a web site project
                tagNode.KindName = "Folder"
            Else
                tagNode.KindName = "Project"
            End If
            tagNode.Item = Project
            objChildNode.Tag = tagNode
            ' The same kind test as above also picks a different icon and selected icon for this
            ' kind of project.
            If Project.Kind = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" Then
                'is this a web site project
                objChildNode.ImageIndex = 11
                objChildNode.SelectedImageIndex = 10
            Else
                ' Language checks run in order, C# first, then J#; anything else gets the default
                ' project icon.
                If isCSharpProject(Project) Then
                    objChildNode.ImageIndex = 15
                    objChildNode.SelectedImageIndex = 15
                ElseIf isJSharpProject(Project) Then
                    objChildNode.ImageIndex = 16
                    objChildNode.SelectedImageIndex = 16
                Else
                    objChildNode.ImageIndex = 5
                    objChildNode.SelectedImageIndex = 5
                End If
            End If
            ' Items are loaded before Expand so that the node opens with its children already in
            ' place.
            LoadProjectItems(objChildNode, Project.ProjectItems, LoadCodeElements, fParent)
            objChildNode.Expand()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Adds a node for one code element and, for namespaces, classes, modules, structs and
    ''' interfaces, recurses into their Members. Functions and properties are leaves, and every
    ''' other kind is ignored. An exception ends the work on this element silently; a node that was
    ''' already added stays in the tree.
    ''' </summary>
    Private Sub WalkElements(ByVal parentNode As System.Windows.Forms.TreeNode, ByVal thisCodeElement As EnvDTE.CodeElement)
        'Recursive procedure which actually loads the code elements
        Dim objCodeElement As EnvDTE.CodeElement
        Dim colCodeElements As EnvDTE.CodeElements
        Dim tagNode As NodeTag
        Dim objChildNode As System.Windows.Forms.TreeNode
        Dim ns As CodeNamespace
        Dim objBaseClass As EnvDTE.CodeClass
        Dim objClass As EnvDTE.CodeClass
        Dim objStruct As EnvDTE.CodeStruct
        Dim objInterface As EnvDTE.CodeInterface
        Dim objFunction As EnvDTE.CodeFunction
        Dim objParameter As EnvDTE.CodeParameter
        Dim strParameters As String
        Dim objProperty As EnvDTE.CodeProperty

        ' Members collections can yield Nothing entries; they are skipped without adding a node.
        If thisCodeElement Is Nothing Then
            Exit Sub
        End If
        tagNode = New NodeTag
        Try
            Select Case thisCodeElement.Kind
                Case vsCMElement.vsCMElementNamespace
                    'Load namespaces
                    ns = thisCodeElement
                    'we want to print this node and all its children from all files. 
                    objChildNode = parentNode.Nodes.Add(ns.Name)
                    objChildNode.ForeColor = Color.Blue
                    txtMessage.Text = " Loading " & ns.Name
                    ' Lets the form repaint so that the " Loading ..." text in txtMessage is
                    ' visible during the long walk.
                    DoEvents()
                    With tagNode
                        .Name = ns.Name
                        .Kind = ns.Kind
                        .KindName = ns.Kind.ToString
                        .Item = ns
                        .SelectForTOC = True
                    End With
                    objChildNode.Tag = tagNode
                    objChildNode.ImageIndex = 4
                    objChildNode.SelectedImageIndex = 4
                    'we have to recursively call ourselves to load all the children too.
                    colCodeElements = ns.Members
                    For Each objCodeElement In colCodeElements
                        WalkElements(objChildNode, objCodeElement)
                    Next
                    Exit Sub
                Case vsCMElement.vsCMElementClass
                    'Load classes
                    objClass = thisCodeElement
                    'we want to print this node and all its children from all files. 
                    objChildNode = parentNode.Nodes.Add(objClass.Name)
                    objChildNode.ForeColor = Color.Blue
                    txtMessage.Text = " Loading " & objClass.Name
                    DoEvents()
                    With tagNode
                        .Name = objClass.Name
                        .Kind = objClass.Kind
                        .KindName = objClass.Kind.ToString
                        .Item = objClass
                        .SelectForTOC = True
                    End With
                    objChildNode.Tag = tagNode
                    objChildNode.ImageIndex = 3
                    objChildNode.SelectedImageIndex = 3
                    ' The declarations node is added before the member nodes are walked, so it is
                    ' this class node's first child when added.
                    LoadDeclarations(objChildNode, objClass)
                    'we have to recursively call ourselves to load all the children too.
                    colCodeElements = objClass.Members
                    For Each objCodeElement In colCodeElements
                        WalkElements(objChildNode, objCodeElement)
                    Next
                    Exit Sub
                Case vsCMElement.vsCMElementModule
                    'Load modules
                    objBaseClass = thisCodeElement
                    'we want to print this node and all its children from all files. 
                    objChildNode = parentNode.Nodes.Add(objBaseClass.Name)
                    objChildNode.ForeColor = Color.Blue
                    txtMessage.Text = " Loading " & objBaseClass.Name
                    DoEvents()
                    With tagNode
                        .Name = objBaseClass.Name
                        .Kind = objBaseClass.Kind
                        .KindName = objBaseClass.Kind.ToString
                        .Item = objBaseClass
                        .SelectForTOC = True
                    End With
                    objChildNode.Tag = tagNode
                    objChildNode.ImageIndex = 3
                    objChildNode.SelectedImageIndex = 3
                    ' Modules are handled through the CodeClass interface and get the same
                    ' declarations node as classes.
                    LoadDeclarations(objChildNode, objBaseClass)
                    'we have to recursively call ourselves to load all the children too.
                    colCodeElements = objBaseClass.Members
                    For Each objCodeElement In colCodeElements
                        WalkElements(objChildNode, objCodeElement)
                    Next
                    Exit Sub
                Case vsCMElement.vsCMElementStruct
                    'Load structures
                    objStruct = thisCodeElement
                    'we want to print this node and all its children from all files. 
                    objChildNode = parentNode.Nodes.Add(objStruct.Name)
                    txtMessage.Text = " Loading " & objStruct.Name
                    DoEvents()
                    With tagNode
                        .Name = objStruct.Name
                        .Kind = objStruct.Kind
                        .KindName = objStruct.Kind.ToString
                        .Item = objStruct
                        .SelectForTOC = True
                    End With
                    objChildNode.Tag = tagNode
                    objChildNode.ImageIndex = 8
                    objChildNode.SelectedImageIndex = 8
                    'we have to recursively call ourselves to load all the children too.
                    colCodeElements = objStruct.Members
                    For Each objCodeElement In colCodeElements
                        WalkElements(objChildNode, objCodeElement)
                    Next
                    Exit Sub
                Case vsCMElement.vsCMElementInterface
                    'Load Interfaces
                    objInterface = thisCodeElement
                    'we want to print this node and all its children from all files. 
                    objChildNode = parentNode.Nodes.Add(objInterface.Name)
                    txtMessage.Text = " Loading " & objInterface.Name
                    DoEvents()
                    With tagNode
                        .Name = objInterface.Name
                        .Kind = objInterface.Kind
                        .KindName = objInterface.Kind.ToString
                        .Item = objInterface
                        .SelectForTOC = True
                    End With
                    objChildNode.Tag = tagNode
                    objChildNode.ImageIndex = 0
                    objChildNode.SelectedImageIndex = 0
                    'we have to recursively call ourselves to load all the children too.
                    colCodeElements = objInterface.Members
                    For Each objCodeElement In colCodeElements
                        WalkElements(objChildNode, objCodeElement)
                    Next
                    Exit Sub
                Case vsCMElement.vsCMElementFunction
                    'Load functions
                    strParameters = ""
                    objFunction = thisCodeElement
                    For Each objParameter In objFunction.Parameters
                        If strParameters = "" Then
                            strParameters = objParameter.Name & " AS " & objParameter.Type.AsString
                        Else
                            strParameters = strParameters & ", " & objParameter.Name & " AS " & objParameter.Type.AsString
                        End If
                    Next
                    objChildNode = parentNode.Nodes.Add(objFunction.Name & " (" & strParameters & ")")
                    txtMessage.Text = " Loading " & objFunction.Name
                    DoEvents()
                    With tagNode
                        .Name = objFunction.Name
                        .Kind = objFunction.Kind
                        .KindName = objFunction.Kind.ToString
                        ' Only functions store their parameter text in the tag; other kinds leave
                        ' Parameters unset.
                        .Parameters = strParameters
                        .Item = objFunction
                        .SelectForTOC = True
                    End With
                    objChildNode.Tag = tagNode
                    objChildNode.ImageIndex = 2
                    objChildNode.SelectedImageIndex = 2
                    Exit Sub
                Case vsCMElement.vsCMElementProperty
                    'Load properties
                    objProperty = thisCodeElement
                    ' Property labels always end in " ()", whatever the property's parameters.
                    objChildNode = parentNode.Nodes.Add(objProperty.Name & " ()")
                    txtMessage.Text = " Loading " & objProperty.Name

                    DoEvents()
                    With tagNode
                        .Name = objProperty.Name
                        .Kind = objProperty.Kind
                        .KindName = objProperty.Kind.ToString
                        .Item = objProperty
                        .SelectForTOC = True
                    End With
                    objChildNode.Tag = tagNode
                    objChildNode.ImageIndex = 6
                    objChildNode.SelectedImageIndex = 6
                Case Else
                    Exit Sub
            End Select
        Catch ex As Exception
        End Try
    End Sub
    Private Function getLineNumberOfFirstClassInProjectItem(ByVal ProjectItem As EnvDTE.ProjectItem) As Long
        Dim strMessage As String = ""
        Dim objCodeElement As EnvDTE.CodeElement
        Dim objCodeElements As EnvDTE.CodeElements
        Dim intFirstClassLineNumber As Long
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "getLineNumberOfFirstClassInProjectItem", "")
            ' 999999 is a "not found" sentinel that any real start line will undercut.
            intFirstClassLineNumber = 999999
            Try
                If hasFileCodeModel(ProjectItem) Then
                    objCodeElements = ProjectItem.FileCodeModel.CodeElements
                    If objCodeElements Is Nothing Then
                        ' Jumps past the scan so that the sentinel check below still runs and
                        ' returns 0.
                        GoTo Here
                    End If
                    If objCodeElements.Count > 0 Then
                        Try
                            ' Errors while enumerating are swallowed, so any lines found before
                            ' the failure still count.
                            For Each objCodeElement In objCodeElements
                                ' Only top-level elements are checked; classes nested inside a
                                ' namespace are covered by that namespace's own start line.
                                If (TypeOf objCodeElement Is CodeClass) Or (TypeOf objCodeElement Is CodeNamespace) Then
                                    If objCodeElement.StartPoint IsNot Nothing Then
                                        If intFirstClassLineNumber > objCodeElement.StartPoint.Line Then
                                            intFirstClassLineNumber = objCodeElement.StartPoint.Line
                                        End If
                                    End If
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                    End If
                End If
Here:
            Catch ex As Exception
            End Try
            ' Turns the sentinel back into 0, which LoadProjectItem reads as "no class or
            ' namespace found".
            If intFirstClassLineNumber = 999999 Then
                Return 0
            Else
                Return intFirstClassLineNumber
            End If
        Catch ex As Exception
            ShowError(ex, strMessage)
        End Try
    End Function
    ''' <summary>
    ''' Adds a node, or nothing, for one project item. Items with no files, items whose details
    ''' cannot be read and matching image files are skipped. Items without a file code model become
    ''' folder or file nodes with their children nested under them, or are loaded as sub-projects.
    ''' Code files get a file node and, when LoadCodeElements is True, a declarations node and their
    ''' code elements.
    ''' </summary>
    Private Sub LoadProjectItem(ByVal ParentNode As System.Windows.Forms.TreeNode, _
        ByVal ProjectItem As EnvDTE.ProjectItem, ByVal LoadCodeElements As Boolean, _
        ByRef fParent As Form)
        Dim strMessage As String = ""
        Dim objChildNode As System.Windows.Forms.TreeNode
        Dim objCodeElement As EnvDTE.CodeElement
        Dim objCodeElements As EnvDTE.CodeElements
        Dim tagNode As New NodeTag
        Dim LineNumber As Long
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadProjectItem", "")
            If ProjectItem Is Nothing Then
                Exit Sub
            End If
            ' Items with no files on disk, such as some virtual entries, are skipped before any
            ' node is made.
            If ProjectItem.FileCount = 0 Then
                Exit Sub
            End If
            Dim strFilename As String = ""
            Dim fExclude As Boolean = False
            txtMessage.Text = "Found ProjectItem '" & ProjectItem.Name & "'"
            DoEvents()
            ' The three values are not kept; the calls only probe whether the item's project and
            ' directory can be resolved, and a failure here marks the item as excluded.
            Try
                Dim projPath As String = getProjectDirectory(ProjectItem.ContainingProject)
                Dim projItemPath As String = getProjectItemDirectory(ProjectItem)
                Dim projName As String = ProjectItem.ContainingProject.Name
            Catch ex As Exception
                ' strFilename is still empty at this point, so the logged text starts with " has
                ' been excluded".
                g_objTrace.LogTrace(strFilename & " has been excluded. Unable to determine item details. Error: " & ex.Message)
                fExclude = True
            End Try

            If fExclude = False And ProjectItem.FileCount > 0 Then
                Try
                    strFilename = ProjectItem.FileNames(0)
                    Dim fi As New FileInfo(strFilename)
                    ' Both FileInfo and DirectoryInfo are built because FileNames(0) may be either
                    ' a file or a folder; the pattern check runs only if one of them exists.
                    Dim di As New DirectoryInfo(strFilename)
                    If fi.Exists Or di.Exists Then
                        ' The pattern list is separated by CR/LF and starts with an empty entry,
                        ' followed by four image extensions.
                        Dim xPattern As String = "" & vbCrLf & "*.bmp" & vbCrLf & "*.gif" & vbCrLf & "*.jpg" & vbCrLf & "*.ico"
                        If ExcludeFile(strFilename, xPattern) Then
                            g_objTrace.LogTrace(strFilename & " has been excluded. Pattern = " & xPattern)
                            fExclude = True
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
            If fExclude Then
                txtMessage.Text = " Loading " & ProjectItem.Name & " has been excluded"
                DoEvents()
                Exit Sub
            End If
            ' The two branches below are chosen by whether the item has a file code model; only
            ' one of them runs.
            If hasFileCodeModel(ProjectItem) = False Then
                fParent.Activate()
                'WebSite projects produce stuff with no FileCodeModel
                'e.g. References, service references etc.
                g_objTrace.LogTrace("Loading ProjectItem (No FCM): " & ProjectItem.Name)
                If ProjectItem.ProjectItems IsNot Nothing Then
                    Try
                        g_objTrace.LogTrace("Load sub projects")
                        ' Exit Try leaves the whole block, so a .cd item gets no node and its
                        ' nested items are not loaded.
                        If ProjectItem.FileNames(0).ToLower.EndsWith(".cd") Then
                            Exit Try
                        End If
                        Dim di As New DirectoryInfo(ProjectItem.FileNames(0))
                        objChildNode = ParentNode.Nodes.Add(ProjectItem.Name)
                        objChildNode.ForeColor = Color.Blue
                        ' An item whose path is an existing directory gets the folder icon pair;
                        ' otherwise the icon is chosen by extension, then by item kind, then by
                        ' language.
                        If di.Exists Then
                            With tagNode
                                .Name = ProjectItem.Name
                                .Kind = Nothing
                                .KindName = DecodeProjectItemKind(ProjectItem.Kind)
                                .Item = ProjectItem
                                .SelectForTOC = True
                            End With
                            objChildNode.Tag = tagNode
                            objChildNode.SelectedImageIndex = 10
                            objChildNode.ImageIndex = 11
                        Else
                            With tagNode
                                .Name = ProjectItem.Name
                                .Kind = Nothing
                                .KindName = DecodeProjectItemKind(ProjectItem.Kind)
                                .Item = ProjectItem
                                .SelectForTOC = True
                            End With
                            objChildNode.Tag = tagNode
                            If ProjectItem.FileNames(0).ToLower.EndsWith(".resx") Or ProjectItem.FileNames(0).ToLower.EndsWith(".addin") Then
                                objChildNode.ImageIndex = 13
                                objChildNode.SelectedImageIndex = 13
                            ElseIf ProjectItem.Kind = "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}" Or _
                                    ProjectItem.Kind = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}" Or _
                                    ProjectItem.Kind = "{6BB5F8F0-4483-11D3-8BCF-00C04F8EC28C}" Or _
                                    ProjectItem.Kind = "{EA6618E8-6E24-4528-94BE-6889FE16485C}" Then
                                objChildNode.SelectedImageIndex = 10
                                objChildNode.ImageIndex = 11
                            ElseIf ProjectItem.FileCodeModel Is Nothing Then
                                objChildNode.ImageIndex = 1
                                objChildNode.SelectedImageIndex = 1
                            ElseIf ProjectItem.FileCodeModel.Language = vsCMLanguageCSharp Then
                                objChildNode.ImageIndex = 12
                                objChildNode.SelectedImageIndex = 12
                            ElseIf ProjectItem.FileCodeModel.Language = vsCMLanguageBasic Then
                                objChildNode.ImageIndex = 1
                                objChildNode.SelectedImageIndex = 1
                            ElseIf ProjectItem.FileCodeModel.Language = vsCMLanguageJSharp Then
                                objChildNode.ImageIndex = 17
                                objChildNode.SelectedImageIndex = 17
                            Else
                                objChildNode.ImageIndex = 1
                                objChildNode.SelectedImageIndex = 1
                            End If
                        End If
                        ' Nested items are added under this item's own node, so folder contents
                        ' appear inside the folder.
                        LoadProjectItems(objChildNode, ProjectItem.ProjectItems, LoadCodeElements, fParent)
                    Catch ex As Exception
                    End Try
                ElseIf ProjectItem.SubProject IsNot Nothing Then
                    Try
                        g_objTrace.LogTrace("Load sub projects")
                        If ProjectItem.SubProject IsNot Nothing Then
                            ' A sub-project is added at the same level as this item, under
                            ' ParentNode, not beneath a node of its own.
                            LoadProject(ParentNode, ProjectItem.SubProject, LoadCodeElements, fParent)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            ElseIf hasFileCodeModel(ProjectItem) Then

                g_objTrace.LogTrace("Loading ProjectItem (FilecodeModel): " & ProjectItem.Name)
                ' Files with ".designer." in their name, compared in lower case, are left out
                ' entirely unless the PrintGeneratedCode option is on.
                If g_objOptions.General.PrintGeneratedCode = False And ProjectItem.Name.ToLower.Contains(".designer.") Then
                    Exit Sub
                End If
                Try
                    ' strMessage is set before the code-model work so that ShowError in the outer
                    ' catch reports which file failed.
                    strMessage = "Get code elements for file '" & ProjectItem.Name & "'"
                    ' ASPx, XML and stylesheet items get a file node only; their code elements are
                    ' never walked.
                    If isASPxProjectItem(ProjectItem) Then
                        objChildNode = ParentNode.Nodes.Add(ProjectItem.Name)
                        objChildNode.ForeColor = Color.Blue
                        With tagNode
                            .Name = ProjectItem.Name
                            .Kind = Nothing
                            .KindName = "ProjectItem"
                            .Item = ProjectItem
                            .SelectForTOC = True
                        End With
                        objChildNode.Tag = tagNode
                        objChildNode.ImageIndex = 19
                        objChildNode.SelectedImageIndex = 19
                    ElseIf isXMLProjectItem(ProjectItem) Then
                        objChildNode = ParentNode.Nodes.Add(ProjectItem.Name)
                        objChildNode.ForeColor = Color.Blue
                        With tagNode
                            .Name = ProjectItem.Name
                            .Kind = Nothing
                            .KindName = "ProjectItem"
                            .Item = ProjectItem
                            .SelectForTOC = True
                        End With
                        objChildNode.Tag = tagNode
                        objChildNode.ImageIndex = 14
                        objChildNode.SelectedImageIndex = 14
                    ElseIf isStyleSheetProjectItem(ProjectItem) Then
                        objChildNode = ParentNode.Nodes.Add(ProjectItem.Name)
                        objChildNode.ForeColor = Color.Blue
                        With tagNode
                            .Name = ProjectItem.Name
                            .Kind = Nothing
                            .KindName = "ProjectItem"
                            .Item = ProjectItem
                            .SelectForTOC = True
                        End With
                        objChildNode.Tag = tagNode
                        objChildNode.ImageIndex = 20
                        objChildNode.SelectedImageIndex = 20
                    Else
                        objCodeElements = Nothing
                        If ProjectItem.FileCodeModel Is Nothing Then
                            objCodeElements = Nothing
                        Else
                            objCodeElements = ProjectItem.FileCodeModel.CodeElements
                        End If
                        If objCodeElements IsNot Nothing Then
                            ' A code file with zero code elements gets no node at all, although
                            ' its nested items are still loaded below.
                            If objCodeElements.Count > 0 Then
                                LineNumber = getLineNumberOfFirstClassInProjectItem(ProjectItem)
                                objChildNode = ParentNode.Nodes.Add(ProjectItem.Name)
                                objChildNode.ForeColor = Color.Blue
                                With tagNode
                                    .Name = ProjectItem.Name
                                    .Kind = Nothing
                                    .KindName = "ProjectItem"
                                    .Item = ProjectItem
                                    .SelectForTOC = True
                                End With
                                objChildNode.Tag = tagNode
                                If ProjectItem.FileCodeModel.Language = vsCMLanguageCSharp Then
                                    objChildNode.ImageIndex = 12
                                    objChildNode.SelectedImageIndex = 12
                                ElseIf ProjectItem.FileCodeModel.Language = vsCMLanguageBasic Then
                                    objChildNode.ImageIndex = 1
                                    objChildNode.SelectedImageIndex = 1
                                ElseIf ProjectItem.FileCodeModel.Language = vsCMLanguageJSharp Then
                                    objChildNode.ImageIndex = 17
                                    objChildNode.SelectedImageIndex = 17
                                Else
                                    objChildNode.ImageIndex = 1
                                    objChildNode.SelectedImageIndex = 1
                                End If
                                If LoadCodeElements Then
                                    ' A nonzero line means the file has a top-level class or
                                    ' namespace, so a declarations node is added for the text
                                    ' above it.
                                    If LineNumber <> 0 Then
                                        Dim objDeclarationsNode As System.Windows.Forms.TreeNode = objChildNode.Nodes.Add("[Project Item Declarations]")
                                        ' This reuses the same tagNode object already assigned to
                                        ' the file node, so its KindName is overwritten for both
                                        ' nodes.
                                        With tagNode
                                            .Name = ProjectItem.Name
                                            .Kind = Nothing
                                            .KindName = DecodeProjectItemKind(ProjectItem.Kind)
                                            .Item = ProjectItem
                                            .SelectForTOC = True
                                        End With
                                        objDeclarationsNode.Tag = tagNode
                                        objDeclarationsNode.ImageIndex = 9
                                        objDeclarationsNode.SelectedImageIndex = 9
                                    End If
                                    Try
                                        ' Each top-level element is walked under the file node; an
                                        ' exception here is shown in a message box and ends the
                                        ' walk for this file.
                                        For Each objCodeElement In objCodeElements
                                            WalkElements(objChildNode, objCodeElement)
                                        Next
                                    Catch ex As Exception
                                        MsgBox(ex.Message)
                                    End Try
                                End If
                            End If
                        End If
                    End If
                    ' Nested items are added under ParentNode, beside this file, and this runs
                    ' whether or not a node was made for the file.
                    If ProjectItem.ProjectItems IsNot Nothing Then
                        LoadProjectItems(ParentNode, ProjectItem.ProjectItems, LoadCodeElements, fParent)
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            ShowError(ex, strMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Loads each item of PItems in turn, stopping after the current item if g_fCancelPrinting has
    ''' been set; a Nothing collection adds nothing.
    ''' </summary>
    Public Sub LoadProjectItems(ByVal ParentNode As System.Windows.Forms.TreeNode, _
    ByVal PItems As EnvDTE.ProjectItems, ByVal LoadCodeElements As Boolean, _
    ByRef fParent As Form)
        Dim objProjectItem As EnvDTE.ProjectItem
        If Not PItems Is Nothing Then
            For Each objProjectItem In PItems
                ' Only items whose Collection is this very collection object are loaded, so an
                ' item that reports a different owning collection is skipped here.
                If objProjectItem.Collection Is PItems Then
                    LoadProjectItem(ParentNode, objProjectItem, LoadCodeElements, fParent)
                    If g_fCancelPrinting Then
                        Exit For
                    End If
                End If
            Next
        End If
    End Sub
    Private Sub LoadDeclarations(ByVal ParentNode As System.Windows.Forms.TreeNode, _
        ByVal CodeElement As EnvDTE.CodeElement)
        Dim strMessage As String = ""
        Dim fSuccess As Boolean
        Dim CodeType As EnvDTE.CodeType
        Dim CodeFunction As EnvDTE.CodeFunction
        Dim CodeProperty As EnvDTE.CodeProperty
        Dim intFirstMemberLineNumber As Integer
        Dim intStartLineNumber As Integer
        Dim tagNode As NodeTag
        Dim objCodeElement As EnvDTE.CodeElement
        Dim objChildNode As System.Windows.Forms.TreeNode
        Dim tp As EnvDTE.TextPoint
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadDeclarations", "")
            ' Only code types such as classes, modules, structs and interfaces have Members and a
            ' declarations area; any other element returns at once.
            If CodeElement.IsCodeType = False Then
                Exit Sub
            End If
            CodeType = CodeElement
            intFirstMemberLineNumber = 999999
            tagNode = New NodeTag
            If CodeElement.IsCodeType Then
                strMessage = "Check if StartPoint is Nothing for code element: " _
                        & CodeElement.FullName
                ' Reading StartPoint can throw for some elements; the failure is swallowed and the
                ' element just gets no declarations node.
                Try
                    fSuccess = True
                    tp = CodeElement.StartPoint
                Catch ex As Exception
                    fSuccess = False
                    'eat the error
                End Try
                If fSuccess Then
                    If CodeElement.StartPoint IsNot Nothing Then
                        strMessage = "Get the startline of code element: " _
                            & CodeElement.FullName & " in '" & CodeElement.ProjectItem.Name & "'"
                        intStartLineNumber = CodeElement.StartPoint.Line
                        ' Only functions and properties end the declarations area, so fields and
                        ' other members before the first method fall inside it.
                        For Each objCodeElement In CodeType.Members
                            If objCodeElement.Kind = vsCMElement.vsCMElementFunction Then
                                CodeFunction = objCodeElement
                                strMessage = "Check if we have hit start of a member of code element: " _
                                    & objCodeElement.FullName & " in '" & CodeElement.ProjectItem.Name & "'"
                                ' Takes the minimum start line over all functions; the property
                                ' branch below does the same comparison written the other way
                                ' round.
                                If intFirstMemberLineNumber > objCodeElement.StartPoint.Line Then
                                    strMessage = "We have hit the start of member. Remember this point " & _
                                        "as the end of declarations of code element: " _
                                            & CodeElement.FullName & " in '" & CodeElement.ProjectItem.Name & "'"
                                    intFirstMemberLineNumber = objCodeElement.StartPoint.Line
                                End If
                            ElseIf objCodeElement.Kind = vsCMElement.vsCMElementProperty Then
                                CodeProperty = objCodeElement
                                strMessage = "This is a Property. is StartPoint code element: " _
                                        & CodeElement.FullName & " < " & intFirstMemberLineNumber.ToString & " in '" & CodeElement.ProjectItem.Name & "'"
                                If objCodeElement.StartPoint.Line < intFirstMemberLineNumber Then
                                    strMessage = "We have hit the start of property. Remember this point " & _
                                        "as the end of declarations of code element: " _
                                            & CodeElement.FullName & " in '" & CodeElement.ProjectItem.Name & "'"
                                    intFirstMemberLineNumber = objCodeElement.StartPoint.Line
                                End If
                            End If
                        Next
                        ' The sentinel still being 999999 means the type has no functions or
                        ' properties, so no declarations node is added.
                        If intFirstMemberLineNumber <> 999999 Then
                            ' Steps one line past the type header and one line before the first
                            ' member, giving the bounds of the declarations area.
                            intStartLineNumber = intStartLineNumber + 1
                            intFirstMemberLineNumber = intFirstMemberLineNumber - 1
                            If (intFirstMemberLineNumber <> intStartLineNumber) Then
                                ' The parent's Tag must already hold a NodeTag, as WalkElements
                                ' sets it before calling, and the node is added only when that
                                ' item is a CodeClass or CodeNamespace.
                                If (TypeOf (CType(ParentNode.Tag, NodeTag).Item) Is CodeClass) Or (TypeOf (CType(ParentNode.Tag, NodeTag).Item) Is CodeNamespace) Then
                                    objChildNode = ParentNode.Nodes.Add("[Class/Module Declarations]")
                                    objChildNode.Tag = CodeElement
                                    tagNode.Name = CodeElement.Name
                                    tagNode.Kind = CodeElement.Kind
                                    tagNode.KindName = CodeElement.Kind.ToString
                                    tagNode.Item = CodeElement
                                    objChildNode.Tag = tagNode
                                    objChildNode.ImageIndex = 9
                                    objChildNode.SelectedImageIndex = 9
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' strMessage holds the last step described above, so the error report names where in
            ' this element the failure happened.
            ShowError(ex, strMessage)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Passes the kind text to After with the prefix "vsCMElement" and returns its result
    ''' unchanged.
    ''' </summary>
    Private Function getKindString(ByVal kind As String) As String
        Dim retString As String
        Dim strPrefix As String

        strPrefix = "vsCMElement"
        retString = After(kind, strPrefix)
        Return retString
    End Function
    Private Sub frmSolutionLoader_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub pnlProgress_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles pnlProgress.Paint

    End Sub

    Private Sub lblWarning_Click(sender As Object, e As EventArgs) Handles lblWarning.Click

    End Sub

    ''' <summary>
    ''' Shown is raised only the first time the form is displayed, which is inside LoadSolution
    ''' after lblWarning has been set, so anything this call writes to the form's controls comes
    ''' after that text.
    ''' </summary>
    Private Sub frmSolutionLoader_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        g_objMessages.LoadFormControls(Me.Name, Me, True)
    End Sub

End Class
