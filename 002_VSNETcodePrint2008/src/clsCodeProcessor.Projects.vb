' Walks the projects and project items of the open Visual Studio solution and renders each item
' into the shared print document, one canvas per item. OutputProjects and OutputProjectItems loop
' over collections and call OutputProjectItem. OutputProjectItem filters the item, routes it to an
' ASP, CSS, XML or code-element renderer, records a table-of-contents entry, and then recurses
' into nested items or a sub project. The g_Current* globals, g_fCancelPrinting and the m_ render
' and TOC fields are shared along the way, and the cancel flag is checked between steps. With
' Option Compare Text, every =, <> and Like string test in this file ignores case.
Option Compare Text
Imports VSLangProj
Imports System.Configuration.Install
Imports EnvDTE
Imports S1PrintPreviewControl
Partial Friend Class clsCodeProcessor
    Implements IDisposable

#Region " CLAUSE GLOBAL DECLARATIONS "

    Private t As Integer

#End Region


    'Output a project item - some project items may have sub project items on them.
#Region "OutputProjectItem"
    ''' <summary>
    ''' Renders one project item and then recurses into its nested items or sub project. Every early
    ''' Exit Sub (exclusion, generated code, no code elements, a matched exclude pattern) also skips
    ''' that recursion, so an item's children are dropped along with it.
    ''' </summary>
    Private Sub OutputProjectItem(ByVal ProjectItem As ProjectItem)
        Dim ProjectName As String = ""
        Dim c As EnvDTE.CodeElement
        Dim fExclude As Boolean = False

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputProjectItem", "")

            Dim bExclude As Boolean = False
            Dim strProjectName As String = ""
            Dim strProjectItemKind As String = ""
            Dim tocEntry As tocEntry = Nothing
            Dim strProjectItemName As String = ""

            If g_fCancelPrinting Then Exit Sub
            g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

            ' The per-item line counter restarts at 1 for every item visited, including items that
            ' are later excluded.
            g_ProjectItemLineCount = 1

            ' The progress meter is shown with the count before it is incremented, so the first
            ' item reports 0.
            m_fProgress.ShowProgress(enProgressMeter.pmPROJECT, g_ProjectItemCount, "")

            g_ProjectItemCount += 1
            bExclude = False

            ' A fresh canvas and source renderer are built for each item. The same canvas later
            ' becomes the TOC entry's RenderedObject and is appended to the document body.
            m_RenderCanvas = New S1RenderCanvas(m_PrintDocument)
            m_RenderSourceCode = New S1RenderSourceCode(m_RenderCanvas, m_PrintDocument)
            Initialise(m_PrintDocument, m_CurrentPrintPreviewControl, m_RenderCanvas, m_RenderSourceCode)

            If ProjectItem Is Nothing Then Exit Sub

            strProjectItemKind = DecodeProjectItemKind(ProjectItem.Kind)

            Dim strProjectItemFile As String = ""
            Try
                Dim strProjectPath As String
                Dim strProjectItemPath As String
                Dim strProjectFileName As String

                ' If any of these project or directory lookups throws, the item is quietly treated
                ' as excluded rather than reported.
                Try
                    strProjectPath = getProjectDirectory(ProjectItem.ContainingProject)
                    strProjectItemPath = getProjectItemDirectory(ProjectItem)
                    strProjectFileName = ProjectItem.ContainingProject.Name
                Catch ex As Exception
                    bExclude = True
                End Try
                If bExclude = False And ProjectItem.FileCount > 0 Then
                    Try
                        strProjectItemFile = ProjectItem.FileNames(0)
                        ' Exclude patterns are only tested when the first file name exists on disk
                        ' as a file or a folder. Items with no files skip the test entirely.
                        If (FileExists(strProjectItemFile) = True) Or (FolderExists(strProjectItemFile) = True) Then
                            Dim strExcluded As String = ""
                            If ExcludeFile(strProjectItemFile, strExcluded) Then
                                g_objTrace.LogTrace(strProjectItemFile + " has been excluded. Pattern = " + strExcluded)

                                m_fProgress.txtProjectItem.Text = ProjectItem.Name + " excluded"

                                bExclude = True
                            End If
                        End If
                    Catch

                    End Try
                End If

            Catch ex As Exception
                ' An unexpected failure here is shown to the user, and processing of the item then
                ' continues.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ProcessigExclude file:" + strProjectItemFile)
            End Try


            If bExclude Then
                Exit Sub
            End If

            ' When generated code is not wanted, names such as "Form1.Designer.vb", "DataSet1.xss"
            ' or "DataSet1.xsc" match these patterns and the item, with its children, is skipped.
            If Not g_objOptions.General.PrintGeneratedCode Then

                Dim strLowerName As String = ProjectItem.Name.ToLower
                If strLowerName Like "*.designer.*" Or _
                        strLowerName Like "*.xss" Or _
                        strLowerName Like "*.xsc" Then
                    bExclude = True
                End If

            End If

            If bExclude Then Exit Sub

            g_CurrentProjectItem = ProjectItem
            g_CurrentProject = g_CurrentProjectItem.ContainingProject
            g_CurrentSolution = g_CurrentProject.DTE.Solution

            g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

            SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

            ChabiOks()

            ' The version check runs only when at least one language flag is still set. A mismatch
            ' turns all five flags off for the rest of the run.
            If g_RegisteredLanguages.ASP Or g_RegisteredLanguages.Basic Or g_RegisteredLanguages.CSharp Or g_RegisteredLanguages.CSS Or g_RegisteredLanguages.JSharp Then
                ' The product version is split on dots. Part 1 and the text of part 0 after
                ' "version " are passed as bytes to MakeWord. A version string with fewer than two
                ' parts raises here, and the outer handler reports it.
                Dim arrProductVersion() As String = g_ProductVersion.Split("."c)

                If m_RegisteredVersion <> MakeWord(CByte(arrProductVersion(1)), CByte(After(arrProductVersion(0), "version "))) Then
                    g_RegisteredLanguages.Basic = False
                    g_RegisteredLanguages.CSharp = False
                    g_RegisteredLanguages.JSharp = False
                    g_RegisteredLanguages.ASP = False
                    g_RegisteredLanguages.CSS = False
                End If

            End If

            Dim aIn As EnvDTE.Window
            ' Physical files whose lowercased extension without its dot (".VB" becomes "vb") is
            ' listed in FileExtensions are opened in the view whose GUID is given. Any failure,
            ' such as an item with no file names, is ignored.
            Try
                Dim strExtension As String = System.IO.Path.GetExtension(ProjectItem.FileNames(0))
                If ProjectItem.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile Then
                    If Array.IndexOf(FileExtensions, strExtension.TrimStart("."c).ToLower) >= 0 Then
                        aIn = ProjectItem.Open("{7651A701-06E5-11D1-8EBD-00A0C90F26EA}")
                    End If
                End If
            Catch ex As Exception

            End Try

            ' Only the first matching project type sets the indent, so a project that passes more
            ' than one test gets the earliest one's size. If none match, IndentSize keeps its
            ' existing value.
            If isVBProject(ProjectItem.ContainingProject) Then
                m_RenderSourceCode.IndentSize = g_objOptions.BasicIndentSize
            ElseIf isVSAProject(ProjectItem.ContainingProject) Then
                m_RenderSourceCode.IndentSize = g_objOptions.BasicIndentSize
            ElseIf isCSharpProject(ProjectItem.ContainingProject) Then
                m_RenderSourceCode.IndentSize = g_objOptions.CSharpIndentSize
            ElseIf isJSharpProject(ProjectItem.ContainingProject) Then
                m_RenderSourceCode.IndentSize = g_objOptions.JSharpIndentSize
            ElseIf isASPProject(ProjectItem.ContainingProject) Then
                m_RenderSourceCode.IndentSize = g_objOptions.HTMLIndentSize
            End If

            ' ASPX items get a TOC entry before rendering and their parent entry after rendering.
            ' The canvas is flushed before and after OutputProjectItemASP so buffered text lands
            ' in this item's canvas.
            If isASPxProjectItem(ProjectItem) Then
                g_CurrentProjectItem = ProjectItem
                g_CurrentProject = g_CurrentProjectItem.ContainingProject
                g_CurrentSolution = g_CurrentProject.DTE.Solution
                g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                tocEntry = New tocEntry
                With tocEntry
                    .Kind = vsCMElement.vsCMElementOther
                    .KindName = strProjectItemKind
                    .Name = ProjectItem.Name

                    ' For the kind GUID compared here, the path is the project's unique name plus
                    ' the item name. Otherwise it comes from the file path.
                    If ProjectItem.Kind = "{66A26722-8FB5-11D2-AA7E-00C04F688DDE}" Then
                        .Path = ProjectItem.ContainingProject.UniqueName + "." + ProjectItem.Name
                    Else
                        ' Dots become tabs before backslashes become dots, so existing dots stay
                        ' distinct from folder separators. For example, "C:\App\Site.aspx" gives
                        ' "C:.App.Site", a tab, then "aspx".
                        .Path = Replace(Replace(ProjectItem.FileNames(0), ".", vbTab), "\", ".")
                    End If

                    .RenderedObject = m_RenderCanvas

                End With

                m_RenderSourceCode.Flush()

                m_objTOC.Add(tocEntry.Path, tocEntry, False)
                OutputProjectItemASP(ProjectItem)

                m_RenderSourceCode.Flush()

                m_PrintDocument.Body.Children.Add(m_RenderCanvas)
                m_objTOC.AddParent(ProjectItem)

            ElseIf isStyleSheetProjectItem(ProjectItem) Then
                g_CurrentProjectItem = ProjectItem
                g_CurrentProject = g_CurrentProjectItem.ContainingProject
                g_CurrentSolution = g_CurrentProject.DTE.Solution
                g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                tocEntry = New tocEntry
                With tocEntry
                    .Kind = vsCMElement.vsCMElementOther
                    .KindName = strProjectItemKind
                    .Name = ProjectItem.Name

                    If ProjectItem.Kind = "{66A26722-8FB5-11D2-AA7E-00C04F688DDE}" Then
                        .Path = ProjectItem.ContainingProject.UniqueName + "." + ProjectItem.Name
                    Else
                        .Path = Replace(Replace(ProjectItem.FileNames(0), ".", vbTab), "\", ".")
                    End If

                    .RenderedObject = m_RenderCanvas

                End With

                m_RenderSourceCode.Flush()

                m_objTOC.Add(tocEntry.Path, tocEntry, False)
                m_objTOC.AddParent(ProjectItem)
                OutputProjectItemCSS(ProjectItem)

                m_RenderSourceCode.Flush()

                m_PrintDocument.Body.Children.Add(m_RenderCanvas)

            ElseIf isXMLProjectItem(ProjectItem) Then
                g_CurrentProjectItem = ProjectItem
                g_CurrentProject = g_CurrentProjectItem.ContainingProject
                g_CurrentSolution = g_CurrentProject.DTE.Solution
                g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                tocEntry = New tocEntry
                With tocEntry
                    .Kind = vsCMElement.vsCMElementOther
                    .KindName = strProjectItemKind
                    .Name = ProjectItem.Name

                    If ProjectItem.Kind = "{66A26722-8FB5-11D2-AA7E-00C04F688DDE}" Then
                        .Path = ProjectItem.ContainingProject.UniqueName + "." + ProjectItem.Name
                    Else
                        .Path = Replace(Replace(After(ProjectItem.FileNames(0), strProjectName), ".", vbTab), "\", ".")
                        ' The Path that is kept is the one set here, built from the whole first
                        ' file name in the same tab and dot form as the other branches.
                        .Path = Replace(Replace(ProjectItem.FileNames(0), ".", vbTab), "\", ".")
                    End If

                    .RenderedObject = m_RenderCanvas

                End With

                m_objTOC.Add(tocEntry.Path, tocEntry, False)
                m_objTOC.AddParent(ProjectItem)

                OutputProjectItemXML(ProjectItem)

                m_RenderSourceCode.Flush()

                m_PrintDocument.Body.Children.Add(m_RenderCanvas)

            ElseIf Not hasFileCodeModel(ProjectItem) Then

                If ProjectItem.Kind = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}" Then
                    tocEntry = New tocEntry
                    With tocEntry
                        .Kind = vsCMElement.vsCMElementOther
                        .KindName = strProjectItemKind
                        .Name = ProjectItem.Name

                        If ProjectItem.Kind = "{66A26722-8FB5-11D2-AA7E-00C04F688DDE}" Then
                            .Path = ProjectItem.ContainingProject.UniqueName + "." + ProjectItem.Name
                        Else
                            .Path = Replace(Replace(After(ProjectItem.FileNames(0), strProjectName), ".", vbTab), "\", ".")
                            .Path = Replace(Replace(ProjectItem.FileNames(0), ".", vbTab), "\", ".")
                        End If

                    End With

                    m_objTOC.Add(tocEntry.Path, tocEntry, False)
                    m_objTOC.AddParent(ProjectItem)

                End If
            Else
                Try
                    Dim cel As EnvDTE.CodeElements
                    cel = ProjectItem.FileCodeModel.CodeElements

                    ' A missing element collection ends the whole method, so nested items of this
                    ' item are not visited.
                    If cel Is Nothing Then Exit Sub


                    If cel.Count > 0 Then
                        g_CurrentProjectItem = ProjectItem
                        g_CurrentProject = g_CurrentProjectItem.ContainingProject
                        g_CurrentSolution = g_CurrentProject.DTE.Solution
                        g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                        If IsMacrosIDE() Then
                            g_CurrentProjectItem.Open(EnvDTE.Constants.vsViewKindPrimary)
                        End If

                        ' The project name shown in the progress form is read through the first
                        ' code element (the collection is 1-based), which the Count check above
                        ' makes safe.
                        m_fProgress.setProjectName = cel.Item(1).ProjectItem.ContainingProject.Name

                        ' This repeats the designer-file filter for code items, using a substring
                        ' test instead of Like.
                        If Not g_objOptions.General.PrintGeneratedCode And ProjectItem.Name.ToLower.Contains(".designer.") = True Then
                            Exit Sub
                        End If

                        If ProjectItem.Kind = "{66A26722-8FB5-11D2-AA7E-00C04F688DDE}" Then
                            'subproject

                            'in some projects, certainly msi's, vsta's and apf's, a project
                            'may have a component that hasn't been allocated yet (used
                            'for adding components etc). If so the ProjectItem.SubProject
                            'will be nothing and so we mustn't output it.

                            If ProjectItem.SubProject IsNot Nothing Then
                                Try
                                    g_objTrace.LogTrace("Output sub projects")
                                    OutputProject(ProjectItem.SubProject)
                                Catch ex As Exception
                                    'nothing
                                End Try

                            End If
                            'project
                        Else

                            Dim strProjectItemPath As String = ""
                            Try
                                Dim strProjectPath As String
                                Dim strProjectItemDirectory As String
                                Dim strProjectFileName As String

                                ' This repeats the exclude-pattern test for code items. On a match
                                ' the method returns before any rendering, TOC entry or recursion.
                                strProjectPath = getProjectDirectory(ProjectItem.ContainingProject)
                                strProjectItemDirectory = getProjectItemDirectory(ProjectItem)
                                strProjectFileName = ProjectItem.ContainingProject.Name
                                If ProjectItem.FileCount > 0 Then
                                    Try
                                        strProjectItemPath = ProjectItem.FileNames(0)
                                        Dim fi As System.IO.FileInfo = New System.IO.FileInfo(strProjectItemPath)
                                        Dim di As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strProjectItemPath)
                                        ' FileInfo and DirectoryInfo are both checked, so a path
                                        ' that exists as either a file or a folder is tested
                                        ' against the patterns.
                                        If fi.Exists = True Or di.Exists = True Then

                                            Dim strExcluded As String = ""
                                            If ExcludeFile(strProjectItemPath, strExcluded) Then
                                                g_objTrace.LogTrace(strProjectItemPath + " has been excluded. Pattern = " + strExcluded)

                                                m_objTOC.Remove(strProjectItemName)

                                                Exit Sub
                                            End If

                                        End If
                                    Catch excep As Exception

                                    End Try
                                End If
                            Catch ex As Exception
                                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ProcessigExclude file:" + strProjectItemPath)
                            End Try

                        End If

                        Dim nItem As Integer = 1
                        Dim nLine As Integer = 0

                        Dim bOk As Boolean = False


                        ' Outline regions are read from the item's open document before its
                        ' elements are rendered.
                        m_Outlines = getOutlines(ProjectItem.Document)

                        For Each c In cel
                            With c
                                nLine += .EndPoint.Line - .StartPoint.Line
                            End With
                        Next

                        ' Line numbering restarts at 1 for each item under both the per-item and
                        ' the per-procedure reset options.
                        If g_objOptions.LineNumbers.ResetOn = enResetLineNumber.RESET_LINE_NUMBER_START_OF_PROJECT_ITEM _
                               Or g_objOptions.LineNumbers.ResetOn = enResetLineNumber.RESET_LINE_NUMBER_START_OF_PROCEDURE Then
                            g_LineNumber = 1
                        End If

                        ' In end-of-item index mode the shared index is cleared, so the index page
                        ' built below lists only this item's entries.
                        If g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_PROJECT_ITEM Then
                            m_objIndex.Clear()
                        End If

                        tocEntry = New tocEntry
                        With tocEntry
                            .Kind = vsCMElement.vsCMElementOther
                            .KindName = strProjectItemKind
                            .Name = ProjectItem.Name

                            If ProjectItem.Kind = "{66A26722-8FB5-11D2-AA7E-00C04F688DDE}" Then
                                .Path = ProjectItem.ContainingProject.UniqueName + "." + ProjectItem.Name
                            Else
                                .Path = Replace(Replace(ProjectItem.FileNames(0), ".", vbTab), "\", ".")
                            End If

                            .RenderedObject = m_RenderCanvas

                        End With

                        If IsMacrosIDE() Then
                            m_objTOC.Add(tocEntry.Path, tocEntry, False)
                            m_objTOC.AddParent(ProjectItem)
                        Else
                            m_objTOC.Add(tocEntry.Path, tocEntry, False)
                            m_objTOC.AddParent(ProjectItem)
                        End If

                        m_fProgress.StartProgress(enProgressMeter.pmPROJECT_ITEM, nLine, ProjectItem.Name)

                        ' Cancellation is checked before each element. bOk makes
                        ' getProjectItemMembers run once, just before the first element is
                        ' rendered, and not at all if printing is cancelled first.
                        For Each c In cel
                            If g_fCancelPrinting Then Exit For
                            If bOk = False Then
                                getProjectItemMembers(ProjectItem)
                                bOk = True
                            End If

                            OutputCodeElement(c, nItem, False)
                        Next

                        ' Flushing before the canvas is added to the body makes sure the last
                        ' buffered lines are part of this item's output.
                        m_RenderSourceCode.Flush()

                        m_PrintDocument.Body.Children.Add(m_RenderCanvas)

                        m_fProgress.EndProgress(enProgressMeter.pmPROJECT_ITEM)

                        If Not g_fCancelPrinting Then
                            If g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_PROJECT_ITEM Then
                                Dim objIndexEntry As New clsIndexEntry

                                ' The index page gets its own canvas, with "|Index|" as header and
                                ' 2 columns. It is added to the body before the duplicate check
                                ' below.
                                m_RenderIndexCanvas = New S1RenderCanvas(m_PrintDocument)
                                SetPageHeaderFooter(m_RenderIndexCanvas, "|Index|", GetFooterText(), 2, False)
                                m_PrintDocument.Body.Children.Add(m_RenderIndexCanvas)

                                With objIndexEntry

                                    .IndexList = m_objIndex.IndexList
                                    .IndexCanvas = m_RenderIndexCanvas
                                    .PagesBeforeThisIndex = 0
                                    .ThisIndexPageCount = 0

                                    .Name = ProjectItem.Name

                                    ' The index key is built exactly like the TOC path, so one
                                    ' item yields the same key in both.
                                    If ProjectItem.Kind = "{66A26722-8FB5-11D2-AA7E-00C04F688DDE}" Then
                                        .Key = ProjectItem.ContainingProject.UniqueName + "." + ProjectItem.Name
                                    Else
                                        .Key = Replace(Replace(ProjectItem.FileNames(0), ".", vbTab), "\", ".")
                                    End If
                                End With

                                ' add to index collection if not already present
                                If m_IndexTable.Contains(objIndexEntry.Key) Then
                                    m_PrintDocument.Body.Children.Remove(m_RenderIndexCanvas)
                                Else
                                    m_IndexTable.Add(objIndexEntry.Key, objIndexEntry)
                                End If
                            End If
                        End If

                    End If



                Catch ex As Exception
                    ShowError(ex, ProjectName)
                End Try
            End If

            ' This is where recursion happens: a sub project is output as a project, and otherwise
            ' the item's own children are walked with OutputProjectItems.
            If ProjectItem.SubProject IsNot Nothing Then
                OutputProject(ProjectItem.SubProject)
            Else
                OutputProjectItems(ProjectItem.ContainingProject, ProjectItem.ProjectItems)
            End If
        Catch ex As Exception
            ShowError(ex, ProjectName)
        Finally
        End Try

    End Sub
#End Region
#Region "OutputProjectItems"
    ''' <summary>
    ''' Walks one collection of project items, calling OutputProjectItem on each. That method calls
    ''' back here for children, so the two together traverse the whole item tree depth first.
    ''' </summary>
    Private Sub OutputProjectItems(ByVal Project As EnvDTE.Project, ByVal ProjectItems As EnvDTE.ProjectItems)
        If ProjectItems Is Nothing Then Exit Sub

        Dim ProjectItem As EnvDTE.ProjectItem


        'DO NOT PUT ANY ERROR HANDLING in this procedure...it's recursive.

        For Each ProjectItem In ProjectItems
            ' Only items whose Collection is this very collection object are processed. Items
            ' reporting a different parent collection are skipped.
            If ProjectItem.Collection Is ProjectItems Then

                ' The current item is published before rendering so code reached through
                ' OutputProjectItem sees it even on paths that exit early.
                g_CurrentProjectItem = ProjectItem

                OutputProjectItem(ProjectItem)

                ' Cancellation stops the remaining siblings here. Each enclosing level returns to
                ' its own loop, which checks the same flag.
                If g_fCancelPrinting Then Exit Sub
            End If

        Next

    End Sub
#End Region
#Region "OutputProjects"
    ''' <summary>
    ''' Outputs each project in turn. A cancel caused by the unregistered-version case is cleared so
    ''' the next project still runs, while any other cancel stops the loop.
    ''' </summary>
    Private Sub OutputProjects(ByVal Projects As EnvDTE.Projects)
        Dim ProjectName As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputProjects", "")

            Dim Project As EnvDTE.Project

            For Each Project In Projects
                OutputProject(Project)
                If g_fCancelPrinting Then
                    If g_CancelledDueToUnregisteredVersion Then
                        g_fCancelPrinting = False
                    Else
                        Exit For
                    End If
                End If

            Next
        Catch ex As Exception
            ShowError(ex, ProjectName)
        End Try

    End Sub
#End Region


#Region "OutputSolutionDetails"
    ''' <summary>
    ''' Writes one project-details section per solution project into the preview control's document,
    ''' using a new clsProjectDetails for each. The loop stops at the first project after which
    ''' printing is cancelled.
    ''' </summary>
    Private Sub OutputSolutionDetails()
        Dim ProjectName As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputSolutionDetails", "")

            Dim Project As EnvDTE.Project
            Dim objProjectDetails As New clsProjectDetails
            For Each Project In g_objDTE.Solution.Projects

                ' The current project and solution are published before the details object is
                ' called.
                g_CurrentProject = Project
                g_CurrentSolution = Project.DTE.Solution

                objProjectDetails = New clsProjectDetails
                objProjectDetails.OutputProjectDetails(Project, m_fPreview.S1PrintPreviewControl.Document)
                objProjectDetails = Nothing
                'want to stop processing projects if any errors
                If g_fCancelPrinting Then Exit Sub
            Next

        Catch ex As Exception
            ShowError(ex, ProjectName)
        End Try

    End Sub
#End Region
#Region "PeekNextToken"
    ''' <summary>
    ''' Returns the token after TokenIndex without advancing it, even though the index is passed
    ''' ByRef. With 5 tokens and TokenIndex 4, 5 &gt;= 5 holds and an EOL token is returned. Any
    ''' error also yields EOL, so callers never get Nothing from this method.
    ''' </summary>
    Private Function PeekNextToken(ByVal Tokens As System.Collections.ArrayList, ByRef TokenIndex As Integer) As TokenEntry
        Dim ProcedureName As String = ""
        Dim TokenEntry As TokenEntry

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "PeektNextToken", "")

            If (TokenIndex + 1) >= Tokens.Count Then
                'end of the line
                Return New TokenEntry(TOKEN_KINDS.TOKEN_EOL, "", False, False)
            End If

            TokenEntry = Tokens.Item(TokenIndex + 1)
            Return TokenEntry

        Catch ex As Exception
            Return New TokenEntry(TOKEN_KINDS.TOKEN_EOL, "", False, False)
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Forwards to the canvas with the page-header style from the options. By default this means no
    ''' columns, portrait, and a new page.
    ''' </summary>
    Private Sub SetPageHeaderFooter(ByVal canvas As S1RenderCanvas, ByVal HeaderText As String, ByVal FooterText As String, Optional ByVal Columns As Integer = 0, Optional ByVal Landscape As Boolean = False, Optional ByVal NewPage As Boolean = True)
        canvas.SetPageHeaderFooter(HeaderText, FooterText, g_objOptions.Style(enSTYLES.PAGE_HEADER, False), Columns, Landscape, NewPage)
    End Sub

#Region "solutions explore rc code"
    ''' <summary>
    ''' Visits a UI hierarchy depth first, raising Indent by one at each level. The walk does
    ''' nothing else with the nodes.
    ''' </summary>
    Private Sub Traverse(ByVal Indent As Integer, ByVal items As UIHierarchyItems)
        For Each child As UIHierarchyItem In items
            If child.UIHierarchyItems IsNot Nothing Then
                Traverse(Indent + 1, child.UIHierarchyItems)
            End If
        Next
    End Sub

#End Region
#Region " DrawDivider Property "
    ''' <summary>
    ''' Exposes the divider setting kept in m_OutputDivider.
    ''' </summary>
    Public Property DrawDivider() As enDividers
        Get
            Return m_OutputDivider
        End Get
        Set(ByVal value As enDividers)
            m_OutputDivider = value
        End Set
    End Property

#End Region

#Region "Solution Name - extract from full name"
    ''' <summary>
    ''' From "C:\Work\App.sln", the text after the last backslash, "App.sln", is passed to Before
    ''' with ".". A full name with no backslash is returned unchanged.
    ''' </summary>
    Private ReadOnly Property SolutionName() As String
        Get
            Dim strSolutionName As String = g_objDTE.Solution.FullName

            Dim nPos As Integer = strSolutionName.LastIndexOf("\")
            If nPos = -1 Then
                strSolutionName = g_objDTE.Solution.FullName
            Else
                strSolutionName = strSolutionName.Substring(nPos + 1)
                strSolutionName = Before(strSolutionName, ".")
            End If
            Return strSolutionName
        End Get

    End Property
#End Region
#Region "AppendText"
    ''' <summary>
    ''' Appends text to the current item's source renderer using m_CurrentStyle. Empty text, a
    ''' cancelled run or an error all give back the RenderEmpty created below instead of Nothing.
    ''' </summary>
    Friend Function AppendText(ByVal Text As String) As C1.C1Preview.RenderObject
        Dim ProcedureName As String = ""

        Dim e As C1.C1Preview.RenderObject = New C1.C1Preview.RenderEmpty

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "AppendText", "")

            If Text = "" Then Return e
            If Not g_fCancelPrinting Then
                e = m_RenderSourceCode.AppendText(Text, m_CurrentStyle)
            End If
        Catch ex As Exception
            ShowError(ex, ProcedureName)
        End Try
        Return e
    End Function


#End Region
End Class
