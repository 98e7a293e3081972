' Builds a printable document from code open in the IDE, then previews, prints or saves it.
' OutputSourceCode first resets the class's counters and the global print state. It creates the
' preview form, whose control owns the target document, and adds the optional coversheet and
' contents canvases at the front of the document body. It then branches on the configured
' PrintWhat option to append canvases for solutions, projects, project items, selections or custom
' tree nodes, recording index canvases in m_IndexTable by key. Only after all content exists are
' the coversheet, contents and indexes drawn into their canvases, the document generated, and the
' result printed, saved or shown. The Finally block disposes the forms, resets the global flags
' and closes the editor windows listed in m_WindowsOpenedByAddIn.
Option Compare Text

Imports EnvDTE
Imports EnvDTE80
Imports System
Imports System.Text.RegularExpressions
Imports System.Data
Imports System.Windows.Forms
Imports System.Drawing
Imports C1.C1Preview
Imports System.Collections
Imports System.Diagnostics
Imports Microsoft.VisualBasic


Partial Friend Class clsCodeProcessor
    Implements IDisposable

#Region "Public Methods"

    '-----------------------------------------------------------------------------
    ' OutputSourceCode
    '
    ' Description: High level routine that is responsible for formatting n 
    ' printing the contents of a solution to the current output device.
    '
    ' Parameters:
    '
    '  OutputType   : Print,Print to file, Preview
    '-----------------------------------------------------------------------------

    Friend Sub OutputSourceCode(ByVal OutputType As enOutputType, _
                        Optional ByVal NodesToPrint As Collection = Nothing)

        ' Passed to ShowError in the Catch block so the error report can name the routine.
        Dim PROCEDURE_NAME As String = ""

        ' Set by any branch that reports a problem or whose output routine asks to stop. When it
        ' is True, the whole rendering and output phase after the Select is skipped, and the
        ' Finally block closes the preview form even for a preview run.
        Dim bCancel As Boolean = False
        ' Shared by every OutputStatementBasic and OutputStatementSharp call in the custom
        ' selection branch. It is not reset between nodes, so it lives for the whole run.
        Dim bInMultiLineComment As Boolean = False
        ' Passed only to OutputStatementSharp, for the C# and J# comment and header lines in the
        ' custom selection branch.
        Dim bInPreprocessorDirective As Boolean = False
        ' Counts pages put in front of the content. Producing a coversheet adds one.
        Dim lngNumberOfBlankPagesInserted As Integer = 0
        ' Holds the end of the declaration range for a member node, used with LineCount when the
        ' header lines are read from the editor.
        Dim lngEndLine As Integer = 0
        ' Passed as the line argument to OutputCodeElement for top-level file elements. Nothing in
        ' this method changes it from 0.
        Dim lngMemberLine As Integer = 0

        Try

            ' Lets later trace lines in this routine be attributed to this component and method.
            g_objTrace.SetContext(COMPONENT_NAME, "OutputSourceCode", "")

            Dim intStatus As Integer = 0

            ' Without the IDE automation object there is nothing to read. The Finally block still
            ' runs and resets the global state.
            If g_objDTE Is Nothing Then Exit Sub

            ' In the normal IDE an open, non-empty solution is required. In the Macros IDE that
            ' check is replaced by the UIHierarchyExample2 call.
            If Not IsMacrosIDE() Then
                Dim objSolution As Solution2 = g_objDTE.Solution

                ' Or, not OrElse, is used here, so IsOpen is read even when Count is already 0.
                If objSolution.Count = 0 Or Not objSolution.IsOpen Then
                    'Solution was not available or is empty
                    MsgBox("Current solution is empty. Please open or create a project and try again", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Else

                UIHierarchyExample2()

            End If

            ' Set before the collections are cleared. The Finally block always restores the
            ' default cursor.
            Cursor.Current = Cursors.WaitCursor

            'clean out the collections
            m_WindowsOpenedByAddIn.Clear()

            'Reset all the counters
            m_ProgressCounterProjects = 0
            ' These progress counters are fields of the class. Zeroing them here keeps counts from
            ' an earlier printout from carrying into this one.
            m_ProgressCounterProjectItems = 0
            m_ProgressCounterMembers = 0
            m_ProgressCounterMemberLines = 0
            ' Cleared so that a cancellation caused by an unregistered version in an earlier run
            ' does not affect this one.
            g_CancelledDueToUnregisteredVersion = False

            'Cancellation
            bCancel = False

            ' Emptied before any content is output. Each index entry created below takes a copy of
            ' its IndexList, which is handed back to m_objIndex when the indexes are rendered.
            m_objIndex.Clear()

            'Check the language options and enforce restrictions
            ChabiOks()

            'Variable that hold info on different index entries
            m_IndexTable = New SortedList

            'Create the Preview form
            m_fPreview = New frmPreview

            ' Everything is built into the Document of the preview control on the new form. Print,
            ' save and preview all later use this same control.
            m_CurrentPrintPreviewControl = m_fPreview.S1PrintPreviewControl
            m_PrintDocument = m_CurrentPrintPreviewControl.Document
            ' The contents and coversheet canvases are created now so they can sit ahead of the
            ' source code in the body. Their content is drawn only after all source has been
            ' output.
            m_TocCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)
            m_CoversheetCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)

            'Stream in the standard styles
            g_objOptions.LoadStyles(m_PrintDocument)

            'Tag the document when not all languages are registered
            m_PrintDocument.Reserved = Not (g_RegisteredLanguages.ASP And _
                                            g_RegisteredLanguages.CSharp And _
                                            g_RegisteredLanguages.JSharp And _
                                            g_RegisteredLanguages.Basic)

            ' A cancel request still pending from before this call ends the run here, before the
            ' flag is reset further down. GoTo leaves the Try block, so the Finally block runs
            ' first, and because bCancel is True it also closes the preview form.
            If (g_fCancelPrinting = True) Then
                g_CurrentOperation = enOperations.NO_OPERATION
                g_objTrace.LogTrace("Exiting because operation was cancelled")
                Cursor.Current = Cursors.Default
                bCancel = True
                GoTo SafeExit
            End If

            g_objTrace.LogTrace("Create frmProgress")
            ' Created per run. Normal completion disposes it, and the Finally block disposes it if
            ' an error or cancellation left it alive.
            m_fProgress = New frmProgress

            'Update all outstanding Events, screen updates...
            DoEvents()

            ' The printer must be set up before any canvas is laid out, since InitialisePrinter
            ' sets printable-area values for the document.
            g_objTrace.LogTrace("Initialise printer")

            'Set PrintableAreaWidth etc. for this printer
            InitialisePrinter(m_PrintDocument)

            'set current printing operation
            If (OutputType = enOutputType.otExport) Then
                ' Maps the requested output type onto the global operation. The output phase
                ' treats any operation other than print or export as a preview.
                g_CurrentOperation = enOperations.EXPORT_OPERATION
            ElseIf (OutputType = enOutputType.otPrint) Then
                g_CurrentOperation = enOperations.PRINT_OPERATION
            ElseIf (OutputType = enOutputType.otPreview) Then
                g_CurrentOperation = enOperations.PREVIEW_OPERATION
            End If

            'local cache option to speed up processing
            Dim lngPrintOption As enPrintWhat = g_objOptions.General.PrintWhat
            ' Records the operation and the selected content option, so a trace shows which Select
            ' branch ran.
            g_objTrace.LogTrace("g_CurrentOperation=" & g_CurrentOperation.ToString)
            g_objTrace.LogTrace("PrintWhat=" & lngPrintOption.ToString)

            'clear TOC out

            m_objTOC.Clear()

            ' These globals are shared with the output routines. Line numbering and item counts
            ' restart at 1 for every run.
            g_fCancelPrinting = False
            g_LineNumber = 1
            g_ProjectItemLineCount = 1
            g_ProjectItemCount = 1
            g_Prompted = False

            ' The mode moves through the run: each content branch sets source-code mode, then the
            ' contents, coversheet and source-code modes follow in the output phase, and the
            ' Finally block returns it to nothing.
            g_CurrentPrintingMode = enPrinting.PRINTING_NOTHING

            g_objTrace.LogTrace("g_CurrentPrintingMode = " & g_CurrentPrintingMode.ToString)

            ' Shown before the version check and content output, so the output routines can report
            ' progress on it.
            m_fProgress.Show()

            ' The version check runs only when at least one language is registered.
            If g_RegisteredLanguages.ASP _
                 Or g_RegisteredLanguages.Basic _
                 Or g_RegisteredLanguages.CSharp _
                 Or g_RegisteredLanguages.CSS _
                 Or g_RegisteredLanguages.JSharp _
                 Then
                ' When the version string has fewer than two dot-separated parts, or a part is not
                ' a number from 0 to 255, the CByte conversions below raise an exception. The
                ' outer Catch then reports it through ShowError.
                Dim Vers() As String = Main.g_ProductVersion.Split(".")

                'Registered version must match the product version
                If CDbl(m_RegisteredVersion) <> MakeWord(CByte(Vers(1)), CByte(After(Vers(0), "version "))) Then
                    ' A registered version that differs from the product version clears every
                    ' language flag, CSS included. The nag screen test further down then applies
                    ' to all languages.
                    g_RegisteredLanguages.Basic = False
                    g_RegisteredLanguages.CSharp = False
                    g_RegisteredLanguages.JSharp = False
                    g_RegisteredLanguages.ASP = False
                    g_RegisteredLanguages.CSS = False
                End If
            End If

            If g_objOptions.General.PrintCoversheet Then
                ' Added first, so the cover page comes before the contents and the code.
                ' clsCoversheet fills the canvas later.
                m_PrintDocument.Body.Children.Add(m_CoversheetCanvas)
            End If


            'Only insert the TOC when required...
            If (lngPrintOption = enPrintWhat.pwCurrentProject) Or _
               (lngPrintOption = enPrintWhat.pwCurrentProjectItem) Or _
               (lngPrintOption = enPrintWhat.pwCurrentSolution) Or _
               (lngPrintOption = enPrintWhat.pwSelectedProjectItems) Or _
               (lngPrintOption = enPrintWhat.pwSelectedProjects) Or _
               (lngPrintOption = enPrintWhat.pwCustomSelection) Then
                ' The contents canvas is added only for these six options, after the coversheet
                ' and before any source canvas, so the contents page comes ahead of the code it
                ' lists.
                m_PrintDocument.Body.Children.Add(m_TocCanvas)
            End If

            ' Cleared so that afterwards it holds only a project set during this run. The document
            ' title, the preview caption and the nag screen all read it at the end.
            g_CurrentProject = Nothing

            g_objTrace.LogTrace("Start generating preview")

            Select Case lngPrintOption

                ' Project details come from the active document's project when a document is open.
                ' Otherwise they come from the project selected in Solution Explorer.
                Case enPrintWhat.pwProjectDetails

                    'Print Project Details for Current Project
                    If IsNothing(g_objDTE.ActiveDocument) Then

                        'No ProjectItems Open
                        'Try to determine the current Project in another Manner

                        Dim Project As EnvDTE.Project = getSelectedProject()

                        ' With no document open and no project selected, the run is cancelled
                        ' after a message.
                        If Project Is Nothing Then
                            '************************
                            'Resource 
                            '************************

                            MsgBox("Unable to determine current project. Please select a project in the Solution Explorer and try again", MsgBoxStyle.Exclamation)
                            bCancel = True
                        Else
                            Dim PrjDetails As clsProjectDetails

                            PrjDetails = New clsProjectDetails
                            ' Project details are written straight into the preview document.
                            ' Because of this, the output phase generates the whole document for
                            ' this option instead of calling a source renderer.
                            PrjDetails.OutputProjectDetails(Project, m_fPreview.S1PrintPreviewControl.Document)
                            PrjDetails = Nothing
                        End If
                    Else
                        ' TypeOf is False when the document has no ProjectItem. Such a document
                        ' produces no output, and bCancel stays False.
                        If TypeOf g_objDTE.ActiveDocument.ProjectItem Is EnvDTE.ProjectItem Then

                            Try

                                ' Reaching the containing project can throw for project types the
                                ' automation model does not support. The Catch below turns that
                                ' into a message and cancels the run.
                                Dim Project As EnvDTE.Project = g_objDTE.ActiveDocument.ProjectItem.ContainingProject

                                Dim PrjDetails1 As clsProjectDetails

                                PrjDetails1 = New clsProjectDetails
                                PrjDetails1.OutputProjectDetails(Project, m_fPreview.S1PrintPreviewControl.Document)
                                PrjDetails1 = Nothing

                            Catch ex As System.Exception
                                '************************
                                'Resource 
                                '************************

                                'File type not supported
                                MsgBox("VS.NETcodePrint is not designed to process source code of this type of project", MsgBoxStyle.Exclamation)
                                bCancel = True
                            End Try
                        End If
                    End If

                ' Solution details need the IDE object and a solution; both checks end the run
                ' with a message when they fail.
                Case enPrintWhat.pwSolutionDetails

                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True

                    ElseIf g_objDTE.Solution Is Nothing Then

                        'Solution was not available
                        '************************
                        'Resource 
                        '************************

                        MsgBox("There is no solution available for processing", MsgBoxStyle.Exclamation)
                        bCancel = True

                    Else

                        'Print the details of this Solution
                        OutputSolutionDetails()

                    End If

                ' Outputs every project of the solution through OutputProjects. An index page can
                ' follow when the option places the index at the end of the solution.
                Case enPrintWhat.pwCurrentSolution

                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True

                    ElseIf g_objDTE.Solution Is Nothing Then

                        'Solution was not available
                        '************************
                        'Resource 
                        '************************

                        MsgBox("There is no solution available for processing", MsgBoxStyle.Exclamation)
                        bCancel = True

                    Else

                        'Print every Project in this Solution
                        OutputProjects(g_objDTE.Solution.Projects)

                        ' The index canvas is added to the body right after the solution's code.
                        ' It stays empty until the index phase renders this entry into it.
                        If g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_SOLUTION Then

                            'Now add the index
                            Dim clsIndex As New clsIndexEntry

                            'Set up the page for the Index
                            m_RenderIndexCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)

                            ' The index canvas gets its own header text and the usual footer.
                            SetPageHeaderFooter(m_RenderIndexCanvas, "|Index|", GetFooterText(), 2, False, True)

                            'Add a render canvas for the index
                            m_PrintDocument.Body.Children.Add(m_RenderIndexCanvas)

                            ' In the Macros IDE the canvas is added but no entry is recorded, so
                            ' the index phase never renders into it.
                            If Not IsMacrosIDE() Then
                                clsIndex = New clsIndexEntry
                                With clsIndex
                                    ' The entry takes the index lines gathered so far. Before
                                    ' rendering, the index phase hands them back to m_objIndex.
                                    .IndexList = m_objIndex.IndexList
                                    .IndexCanvas = m_RenderIndexCanvas
                                    .PagesBeforeThisIndex = 0
                                    .ThisIndexPageCount = 0
                                    ' Name is what the progress form shows while this index is
                                    ' being rendered. Key is the solution's full path.
                                    .Name = "Solution: " & g_objDTE.Solution.FullName
                                    .Key = g_objDTE.Solution.FullName
                                End With

                                ' The same key can appear only once in the SortedList, and Add
                                ' would throw on a duplicate. A second index for the same solution
                                ' therefore removes the canvas just added, leaving only the first
                                ' index page.
                                If m_IndexTable.Contains(clsIndex.Key) Then
                                    m_PrintDocument.Body.Children.Remove(m_RenderIndexCanvas)
                                Else
                                    'Add it
                                    m_IndexTable.Add(clsIndex.Key, clsIndex)
                                End If
                            End If
                        End If

                    End If


                ' Prints only the text selected in the active editor. Each missing piece ends the
                ' run with its own message.
                Case enPrintWhat.pwCurrentSelection

                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True

                    ElseIf g_objDTE.ActiveDocument Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("There is no active document in this solution to process", MsgBoxStyle.Exclamation)
                        bCancel = True

                    Else

                        Dim CurrentSelection As EnvDTE.TextSelection = g_objDTE.ActiveDocument.Selection
                        If CurrentSelection Is Nothing Then

                            '************************
                            'Resource 
                            '************************

                            MsgBox("There is no selection in this document to process", MsgBoxStyle.Exclamation)
                            bCancel = True

                        Else

                            Try
                                ' The order matters, because each global comes from the one before
                                ' it: project item, then its containing project, then that
                                ' project's solution. A document with no ProjectItem fails here,
                                ' and the Catch reports it.
                                g_CurrentProjectItem = g_objDTE.ActiveDocument.ProjectItem
                                g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                g_CurrentSolution = g_CurrentProject.DTE.Solution

                                g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                                ' A True result from OutputCurrentSelection cancels the output
                                ' phase, the same as a failed check.
                                bCancel = OutputCurrentSelection(CurrentSelection)

                            Catch ex As System.Exception
                                '************************
                                'Resource 
                                '************************

                                'File type not supported
                                MsgBox("VS.NETcodePrint is not designed to process source code of this type of project", MsgBoxStyle.Exclamation)
                                bCancel = True
                            End Try

                        End If

                    End If


                ' Same checks and setup as the selection branch, but the caret position decides
                ' which namespace OutputCurrentNamespace prints.
                Case enPrintWhat.pwCurrentNamespace

                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True

                    ElseIf g_objDTE.ActiveDocument Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("There is no active document in this solution to process", MsgBoxStyle.Exclamation)
                        bCancel = True

                    Else

                        Dim CurrentSelection As EnvDTE.TextSelection = g_objDTE.ActiveDocument.Selection
                        If CurrentSelection Is Nothing Then

                            '************************
                            'Resource 
                            '************************

                            MsgBox("There is no current Namespace at the current point to process", MsgBoxStyle.Exclamation)
                            bCancel = True

                        Else

                            Try
                                g_CurrentProjectItem = g_objDTE.ActiveDocument.ProjectItem
                                g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                g_CurrentSolution = g_CurrentProject.DTE.Solution

                                g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                                ' The result becomes bCancel, so a True result skips contents,
                                ' index and output.
                                bCancel = OutputCurrentNamespace(g_CurrentProjectItem, CurrentSelection)

                            Catch ex As System.Exception
                                '************************
                                'Resource 
                                '************************

                                'File type not supported
                                MsgBox("VS.NETcodePrint is not designed to process source code of this type of project", MsgBoxStyle.Exclamation)
                                bCancel = True
                            End Try

                        End If

                    End If

                ' Same pattern again, with OutputCurrentClass choosing the class around the
                ' current selection.
                Case enPrintWhat.pwCurrentClass

                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True

                    ElseIf g_objDTE.ActiveDocument Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("There is no active document in this solution to process", MsgBoxStyle.Exclamation)
                        bCancel = True

                    Else

                        Dim CurrentSelection As EnvDTE.TextSelection = g_objDTE.ActiveDocument.Selection
                        If CurrentSelection Is Nothing Then

                            '************************
                            'Resource 
                            '************************

                            MsgBox("There is no current class in this document to process", MsgBoxStyle.Exclamation)
                            bCancel = True

                        Else

                            Try
                                g_CurrentProjectItem = g_objDTE.ActiveDocument.ProjectItem
                                g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                g_CurrentSolution = g_CurrentProject.DTE.Solution

                                g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                                ' The result becomes bCancel, so a True result skips contents,
                                ' index and output.
                                bCancel = OutputCurrentClass(g_CurrentProjectItem, CurrentSelection)

                            Catch ex As System.Exception
                                '************************
                                'Resource 
                                '************************

                                'File type not supported
                                MsgBox("VS.NETcodePrint is not designed to process source code of this type of project", MsgBoxStyle.Exclamation)
                                bCancel = True
                            End Try

                        End If

                    End If


                ' Same pattern, with OutputCurrentModule choosing the module around the current
                ' selection.
                Case enPrintWhat.pwCurrentModule

                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True

                    ElseIf g_objDTE.ActiveDocument Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("There is no active document in this solution to process", MsgBoxStyle.Exclamation)
                        bCancel = True

                    Else

                        Dim CurrentSelection As EnvDTE.TextSelection = g_objDTE.ActiveDocument.Selection
                        If CurrentSelection Is Nothing Then

                            '************************
                            'resource
                            '************************

                            MsgBox("There is no current Module in this document to process", MsgBoxStyle.Exclamation)
                            bCancel = True

                        Else

                            Try
                                g_CurrentProjectItem = g_objDTE.ActiveDocument.ProjectItem
                                g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                g_CurrentSolution = g_CurrentProject.DTE.Solution

                                g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                                ' The result becomes bCancel, so a True result skips contents,
                                ' index and output.
                                bCancel = OutputCurrentModule(g_CurrentProjectItem, CurrentSelection)

                            Catch ex As System.Exception
                                '************************
                                'Resource 
                                '************************

                                'File type not supported
                                MsgBox("VS.NETcodePrint is not designed to process source code of this type of project", MsgBoxStyle.Exclamation)
                                bCancel = True
                            End Try

                        End If

                    End If

                ' Same pattern, with OutputCurrentProcedure choosing the procedure around the
                ' current selection.
                Case enPrintWhat.pwCurrentProcedure

                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True

                    ElseIf g_objDTE.ActiveDocument Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("There is no active document in this solution to process", MsgBoxStyle.Exclamation)
                        bCancel = True

                    Else

                        Dim CurrentSelection As EnvDTE.TextSelection = g_objDTE.ActiveDocument.Selection
                        If CurrentSelection Is Nothing Then

                            '************************
                            'Resource 
                            '************************

                            MsgBox("There is no current procedure at the current point in this document to process", MsgBoxStyle.Exclamation)
                            bCancel = True

                        Else

                            Try
                                g_CurrentProjectItem = g_objDTE.ActiveDocument.ProjectItem
                                g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                g_CurrentSolution = g_CurrentProject.DTE.Solution

                                g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                                ' The result becomes bCancel, so a True result skips contents,
                                ' index and output.
                                bCancel = OutputCurrentProcedure(g_CurrentProjectItem, CurrentSelection)

                            Catch ex As System.Exception
                                '************************
                                'Resource 
                                '************************

                                'File type not supported
                                MsgBox("VS.NETcodePrint is not designed to process source code of this type of project", MsgBoxStyle.Exclamation)
                                bCancel = True
                            End Try

                        End If

                    End If

                ' Walks the items selected in Solution Explorer. There is no local Try here, so a
                ' failure in OutputProjectItem goes to the outer Catch.
                Case enPrintWhat.pwSelectedProjectItems

                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True

                    Else

                        ' When SelectedItems is Nothing, the run ends with a message.
                        Dim SelectedItems As EnvDTE.SelectedItems = g_objDTE.SelectedItems
                        If SelectedItems Is Nothing Then

                            '************************
                            'Resource 
                            '************************

                            MsgBox("There are no selected Project Items to process", MsgBoxStyle.Exclamation)
                            bCancel = True
                        Else

                            ' Set once, before the loop, for all the selected items.
                            g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                            For Each SelectedItem As SelectedItem In SelectedItems
                                ' Selected entries that are not project items, such as a project
                                ' or the solution, have no ProjectItem and are skipped.
                                If TypeOf SelectedItem.ProjectItem Is EnvDTE.ProjectItem Then
                                    OutputProjectItem(SelectedItem.ProjectItem)
                                    ' A cancel request takes effect only after the current item
                                    ' has been fully output.
                                    If g_fCancelPrinting Then Exit For
                                End If

                            Next
                        End If
                    End If


                ' Prefers the item behind the active editor, and falls back to the Solution
                ' Explorer selection when no document is open.
                Case enPrintWhat.pwCurrentProjectItem

                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True

                    Else

                        'Are we printing from Project Explorer or from an open ProjectItem ?
                        'Print the current ProjectItem
                        Dim obProjectItem As EnvDTE.ProjectItem = Nothing


                        ' With no document open, the current item is taken from the Solution
                        ' Explorer selection.
                        If IsNothing(g_objDTE.ActiveDocument) Then

                            'No ProjectItems Open
                            'Try to determine the current ProjectItem in another Manner

                            obProjectItem = getSelectedProjectItem()

                        Else

                            ' A document without a ProjectItem leaves obProjectItem as Nothing,
                            ' which leads to the message below.
                            If TypeOf g_objDTE.ActiveDocument.ProjectItem Is EnvDTE.ProjectItem Then
                                obProjectItem = g_objDTE.ActiveDocument.ProjectItem
                            End If
                        End If

                        ' When no item could be found either way, the run ends with a message.
                        If obProjectItem Is Nothing Then
                            '************************
                            'Resource 
                            '************************

                            MsgBox("Unable to determine current ProjectItem. Please open the ProjectItem and try again", MsgBoxStyle.Exclamation)
                            bCancel = True
                        Else

                            'Intercept screen updates...
                            DoEvents()

                            Try

                                ' A failure inside OutputProjectItem, for example on an
                                ' unsupported file type, is caught here and cancels the run.
                                OutputProjectItem(obProjectItem)

                            Catch ex As System.Exception
                                '************************
                                'Resource 
                                '************************

                                'File type not supported
                                MsgBox("VS.NETcodePrint is not designed to process source code of this type of project", MsgBoxStyle.Exclamation)
                                bCancel = True
                            End Try

                        End If
                    End If

                ' Each entry in ActiveSolutionProjects is output in array order. An empty array
                ' outputs nothing and shows no message.
                Case enPrintWhat.pwSelectedProjects

                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True

                    ElseIf g_objDTE.ActiveSolutionProjects Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("There are no projects in this solution", MsgBoxStyle.Exclamation)
                        bCancel = True

                    Else

                        'Cast the selected projects to an array object
                        Dim vProjects As System.Array

                        ' The property returns an untyped array, so each element is fetched with
                        ' GetValue and assigned to a Project variable.
                        vProjects = g_objDTE.ActiveSolutionProjects

                        ' There is no cancel check between projects. Any cancellation must be
                        ' handled inside OutputProject.
                        For i As Integer = 0 To vProjects.Length - 1
                            Dim Project As EnvDTE.Project = vProjects.GetValue(i)
                            OutputProject(Project)
                        Next

                    End If

                ' Tries getCurrentProject first. Only when it returns Nothing does it fall back to
                ' the active document's containing project.
                Case enPrintWhat.pwCurrentProject

                    Dim obProject As EnvDTE.Project = Nothing

                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True


                    Else
                        ' When a project is found this way, the active document is not consulted.
                        obProject = getCurrentProject()

                        If Not obProject Is Nothing Then

                            'Print Project
                            OutputProject(obProject)

                        Else

                            ' With no project and no open document there is nothing to print, so
                            ' the run ends with a message.
                            If IsNothing(g_objDTE.ActiveDocument) Then

                                'No ProjectItems Open

                                '************************
                                'Resource 
                                '************************

                                MsgBox("Unable to determine current Project. Please open an ProjectItem in the project and try again", MsgBoxStyle.Exclamation)
                                bCancel = True

                            Else
                                ' A document without a ProjectItem produces no output, and bCancel
                                ' stays False.
                                If TypeOf g_objDTE.ActiveDocument.ProjectItem Is EnvDTE.ProjectItem Then

                                    Try

                                        ' ContainingProject can fail for unsupported item types.
                                        ' The Catch below reports this and cancels the run.
                                        obProject = g_objDTE.ActiveDocument.ProjectItem.ContainingProject

                                        'Print Project
                                        OutputProject(obProject)

                                    Catch ex As System.Exception
                                        '************************
                                        'Resource 
                                        '************************

                                        'File type not supported
                                        MsgBox("VS.NETcodePrint does not support processing the source code of this type of Project Item", MsgBoxStyle.Exclamation)
                                        bCancel = True
                                    End Try

                                End If
                            End If

                        End If
                    End If

                ' Prints the nodes the caller collected from the custom selection tree. This
                ' option needs a NodesToPrint collection from the caller, because the default
                ' Nothing cannot be counted.
                Case enPrintWhat.pwCustomSelection
                    If g_objDTE Is Nothing Then

                        '************************
                        'Resource 
                        '************************

                        MsgBox("VS.NETcodePrint is not yet initialised", MsgBoxStyle.Exclamation)
                        bCancel = True

                    Else

                        'Print selected nodes from custom node list
                        Dim LineCount As Integer = -1
                        Dim lngLineCount As Integer = -1
                        Dim strLines As String = ""
                        Dim CodeElement As CodeElement = Nothing
                        Dim BehindCodeElement As CodeElement = Nothing
                        Dim tmpFunctionComments As String = ""
                        Dim strAllLines As String()
                        Dim i As Integer

                        ' With the current item cleared, the first member node is always seen as
                        ' coming from a new project item, so its member list is filled.
                        g_CurrentProjectItem = Nothing

                        g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                        ' Both renderer fields are cleared here. The output phase calls Generate
                        ' only when a node branch has created a new renderer.
                        m_RenderCanvas = Nothing
                        m_RenderSourceCode = Nothing

                        ' An empty collection ends the run with a message instead of producing an
                        ' empty document.
                        If NodesToPrint.Count = 0 Then
                            '************************
                            'Resource 
                            '************************

                            MsgBox("Please select one or more items in the custom selection Solution Explorer and try again", MsgBoxStyle.Information)
                            bCancel = True
                        Else

                            'Process each node in the supplied NodesToPrint collection.

                            For Each Node As Windows.Forms.TreeNode In NodesToPrint

                                'Check type of node object represents
                                'Branch according to type

                                Dim NodeTag As NodeTag

                                ' Each tree node's Tag holds the automation object it stands for.
                                ' The branches below test its type in order, so a ProjectItem node
                                ' with image index 9 skips the project-item branch and is handled
                                ' by the image-index branch further down.
                                NodeTag = Node.Tag

                                If TypeOf NodeTag.Item Is Solution Then
                                    'Print complete Solution
                                    g_CurrentSolution = NodeTag.Item

                                    ' A solution node outputs all of its projects, like the
                                    ' current-solution option.
                                    OutputProjects(g_CurrentSolution.Projects)

                                    ' The index is keyed on the IDE's open solution path, as in
                                    ' the current-solution branch. Several solution nodes
                                    ' therefore end up with a single index page.
                                    If g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_SOLUTION Then

                                        'Set up the page for the index
                                        m_RenderIndexCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)

                                        ' The index canvas gets its own header text and the usual
                                        ' footer.
                                        SetPageHeaderFooter(m_RenderIndexCanvas, "|Index|", GetFooterText(), 2, False, True)

                                        'Add a render canvas for the index
                                        m_PrintDocument.Body.Children.Add(m_RenderIndexCanvas)

                                        'Now add an entry to the index 
                                        'check to see if we already added this index
                                        If Not IsMacrosIDE() Then

                                            Dim clsIndex As clsIndexEntry

                                            clsIndex = New clsIndexEntry
                                            With clsIndex
                                                .IndexList = m_objIndex.IndexList
                                                .IndexCanvas = m_RenderIndexCanvas
                                                .PagesBeforeThisIndex = 0
                                                .ThisIndexPageCount = 0
                                                .Name = "Solution: " & g_objDTE.Solution.FullName
                                                .Key = g_objDTE.Solution.FullName
                                            End With

                                            ' On a duplicate key the canvas just appended is
                                            ' removed again, so only the first index canvas for
                                            ' the solution stays in the body.
                                            If m_IndexTable.Contains(clsIndex.Key) Then
                                                m_PrintDocument.Body.Children.Remove(m_RenderIndexCanvas)
                                            Else
                                                'Add it
                                                m_IndexTable.Add(clsIndex.Key, clsIndex)
                                            End If

                                        End If


                                    End If

                                ElseIf TypeOf NodeTag.Item Is Project Then

                                    'Print complete Project
                                    g_CurrentProject = NodeTag.Item

                                    'Save current Project
                                    g_CurrentSolution = g_CurrentProject.DTE.Solution

                                    ' The project's own index is decided by the option check
                                    ' below.
                                    OutputProject(g_CurrentProject)

                                    ' The per-project index is only built when the index option is
                                    ' set to the end of each project. The key is the project's name, as
                                    ' in OutputProject, so the index it already added is not repeated.
                                    If (g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_PROJECT) Then

                                        'Set up the page for the PROJECT
                                        m_RenderIndexCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)

                                        'Add a render canvas for the index
                                        m_PrintDocument.Body.Children.Add(m_RenderIndexCanvas)
                                        'Now add an entry to the index
                                        If Not IsMacrosIDE() Then
                                            Dim clsIndex As clsIndexEntry
                                            clsIndex = New clsIndexEntry
                                            With clsIndex
                                                .IndexList = m_objIndex.IndexList
                                                .IndexCanvas = m_RenderIndexCanvas
                                                .PagesBeforeThisIndex = 0
                                                .ThisIndexPageCount = 0
                                                ' The name is used only for the progress text.
                                                ' Because the key is the project name, two projects
                                                ' with the same name share the first index page.
                                                .Name = "Project : " & g_CurrentProject.Name
                                                .Key = g_CurrentProject.Name
                                            End With

                                            ' On a duplicate key the canvas just appended is
                                            ' removed again, so only the first index canvas for
                                            ' the project stays in the body.
                                            If m_IndexTable.Contains(clsIndex.Key) Then
                                                m_PrintDocument.Body.Children.Remove(m_RenderIndexCanvas)
                                            Else
                                                'Add it
                                                m_IndexTable.Add(clsIndex.Key, clsIndex)
                                            End If
                                        End If
                                    End If

                                ElseIf (TypeOf NodeTag.Item Is ProjectItem) And (Not (Node.ImageIndex = 9)) Then
                                    'print a ProjectItem

                                    Try
                                        ' Each failure is reported and sets bCancel. The loop
                                        ' still goes on to the remaining nodes.
                                        g_CurrentProjectItem = NodeTag.Item

                                        'Save current Project
                                        g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                        g_CurrentSolution = g_CurrentProject.DTE.Solution

                                        ' Outputs the whole project item, with the globals set to
                                        ' match it first.
                                        OutputProjectItem(g_CurrentProjectItem)

                                    Catch ex As System.Exception
                                        '************************
                                        'Resource 
                                        '************************

                                        MsgBox("VS.NETcodePrint only processes VB, C# and J# Projects", MsgBoxStyle.Exclamation)
                                        bCancel = True
                                    End Try

                                ElseIf TypeOf NodeTag.Item Is CodeFunction Or _
                                        TypeOf NodeTag.Item Is CodeEnum Or _
                                        TypeOf NodeTag.Item Is CodeInterface Or _
                                        TypeOf NodeTag.Item Is CodeProperty Then
                                    'Print any of these elements directly

                                    CodeElement = NodeTag.Item

                                    ' The parent node's tag is read to get the enclosing element,
                                    ' which getFunctionComments uses with the member to collect
                                    ' the comment lines above it.
                                    NodeTag = Node.Parent.Tag

                                    ' The member list of a project item is refilled only when this
                                    ' member belongs to a different item than the previous node.
                                    ' Consecutive members of one file reuse it.
                                    BehindCodeElement = NodeTag.Item
                                    'Printing more than one procedure in this ProjectItem
                                    'We may need to set up the Line number table
                                    If Not g_CurrentProjectItem Is CodeElement.ProjectItem Then
                                        'We have a different container ProjectItem
                                        g_CurrentProjectItem = CodeElement.ProjectItem

                                        'get project object from Project Item object
                                        g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                        g_CurrentSolution = g_CurrentProject.DTE.Solution

                                        ' The progress form labels change only when the containing
                                        ' item changes.
                                        m_fProgress.setProjectName = g_CurrentProject.Name
                                        m_fProgress.setProjectItemName = g_CurrentProjectItem.Name

                                        'FILL ProjectItem LIST
                                        getProjectItemMembers(g_CurrentProjectItem)

                                    Else

                                        'get project object from Project Item object
                                        g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                        ' When the item is unchanged, the project and solution are
                                        ' still set again from the current item.
                                        g_CurrentSolution = g_CurrentProject.DTE.Solution

                                    End If

                                    'Set up the page for the PROJECT
                                    m_RenderCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)
                                    'Set up the PROJECT ITEM rendering
                                    m_RenderSourceCode = New S1PrintPreviewControl.S1RenderSourceCode(m_RenderCanvas, m_PrintDocument)

                                    'Set tabsize based upon language
                                    If isVBProject(g_CurrentProject) Then
                                        ' The indent follows the project's language. A project
                                        ' matching none of the four tests keeps the indent the
                                        ' renderer was created with.
                                        m_RenderSourceCode.IndentSize = g_objOptions.BasicIndentSize
                                    ElseIf isCSharpProject(g_CurrentProject) Then
                                        m_RenderSourceCode.IndentSize = g_objOptions.CSharpIndentSize
                                    ElseIf isJSharpProject(g_CurrentProject) Then
                                        m_RenderSourceCode.IndentSize = g_objOptions.JSharpIndentSize
                                    ElseIf isASPProject(g_CurrentProject) Then
                                        m_RenderSourceCode.IndentSize = g_objOptions.HTMLIndentSize
                                    End If

                                    ' Binds the new canvas and renderer to the document and
                                    ' preview control before anything is written to them.
                                    Initialise(m_PrintDocument, m_CurrentPrintPreviewControl, m_RenderCanvas, m_RenderSourceCode)

                                    ' The member's canvas gets the normal page header and footer
                                    ' text.
                                    SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

                                    'Get the comments above the element
                                    tmpFunctionComments = getFunctionComments(BehindCodeElement, CodeElement)

                                    ' Splitting on CR gives one entry per comment line. An empty
                                    ' comment string still gives one empty entry, so at least one
                                    ' line is always output.
                                    strAllLines = tmpFunctionComments.Split(vbCr)

                                    LineCount = CodeElement.StartPoint.Line

                                    g_LineNumber = LineCount - strAllLines.Length

                                    'Output the comment lines
                                    For i = 0 To strAllLines.Length - 1

                                        ' Only VB, C# and J# projects output the comment lines.
                                        ' Other project types get no comment lines, but the member
                                        ' itself is still output.
                                        If isVBProject(g_CurrentProject) Then

                                            'VB Code in a VB Project
                                            strLines = ReplaceTabsWithSpaces(strAllLines(i), g_objOptions.BasicTabSize, enSupportedLanguages.NONE)
                                            ' Tabs become spaces at the language's tab size before
                                            ' the line reaches the formatter.
                                            OutputStatementBasic(g_LineNumber, strLines, CodeElement.Kind, strLines, bInMultiLineComment, False, False)

                                        ElseIf isCSharpProject(g_CurrentProject) Then

                                            'C# Code in a C# Project
                                            strLines = ReplaceTabsWithSpaces(strAllLines(i), g_objOptions.CSharpTabSize, enSupportedLanguages.NONE)
                                            ' C# comment lines go through the shared formatter
                                            ' that handles both C# and J#.
                                            OutputStatementSharp(enSupportedLanguages.CSHARP, g_LineNumber, strLines, CodeElement.Kind, strLines, bInMultiLineComment, bInPreprocessorDirective, False, False)

                                        ElseIf isJSharpProject(g_CurrentProject) Then

                                            'J# Code in a J# Project
                                            strLines = ReplaceTabsWithSpaces(strAllLines(i), g_objOptions.JSharpTabSize, enSupportedLanguages.NONE)
                                            ' J# lines use the same formatter, marked with the J#
                                            ' language value.
                                            OutputStatementSharp(enSupportedLanguages.JSHARP, g_LineNumber, strLines, CodeElement.Kind, strLines, bInMultiLineComment, bInPreprocessorDirective, False, False)

                                        End If

                                    Next i

                                    'Now output member
                                    OutputCodeElement(CodeElement, LineCount, True)

                                    'Flush buffer
                                    m_RenderSourceCode.Flush()

                                    'Add the new canvas to the collection
                                    m_PrintDocument.Body.Children.Add(m_RenderCanvas)

                                ElseIf Node.ImageIndex = 9 Then
                                    'Render a ProjectItem member that is contained within a ProjectItem


                                    m_RenderCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)
                                    'Set up the PROJECT ITEM rendering
                                    m_RenderSourceCode = New S1PrintPreviewControl.S1RenderSourceCode(m_RenderCanvas, m_PrintDocument)

                                    ' A node with image index 9 can hold either a project item or
                                    ' a code element. Either way it resolves to the containing
                                    ' project item, whose project then decides the indent size.
                                    g_CurrentProjectItem = If(TypeOf NodeTag.Item Is ProjectItem, CType(NodeTag.Item, ProjectItem), CType(NodeTag.Item, CodeElement).ProjectItem)
                                    g_CurrentProject = g_CurrentProjectItem.ContainingProject

                                    'Set tabsize based upon language
                                    If isVBProject(g_CurrentProject) Then


                                        ' Only the indent size changes with the language here. The
                                        ' tab size is applied later, line by line.
                                        m_RenderSourceCode.IndentSize = g_objOptions.BasicIndentSize
                                    ElseIf isCSharpProject(g_CurrentProject) Then

                                        m_RenderSourceCode.IndentSize = g_objOptions.CSharpIndentSize
                                    ElseIf isJSharpProject(g_CurrentProject) Then

                                        m_RenderSourceCode.IndentSize = g_objOptions.JSharpIndentSize
                                    ElseIf isASPProject(g_CurrentProject) Then

                                        m_RenderSourceCode.IndentSize = g_objOptions.HTMLIndentSize
                                    End If

                                    ' Binds the new canvas and renderer before any header or code
                                    ' is written to them.
                                    Initialise(m_PrintDocument, m_CurrentPrintPreviewControl, m_RenderCanvas, m_RenderSourceCode)

                                    ' The node's canvas gets the normal page header and footer
                                    ' text.
                                    SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

                                    If (TypeOf NodeTag.Item Is ProjectItem) Then

                                        ' For a project item node, only the file's top-level
                                        ' elements that come before its first class, module or
                                        ' namespace are output.
                                        g_CurrentProjectItem = NodeTag.Item

                                        'Print FILE PROPERTIES
                                        SetStyle(enSTYLES.PROJECT_INFORMATION, True, vsCMElement.vsCMElementFunction)

                                        'FILL ProjectItem LIST
                                        Dim objCodeElements As CodeElements = g_CurrentProjectItem.FileCodeModel.CodeElements
                                        ' The member list must be filled before OutputCodeElement
                                        ' runs on this item's elements.
                                        getProjectItemMembers(g_CurrentProjectItem)

                                        ' A file with no code model elements adds an empty canvas
                                        ' with only its header.
                                        If Not objCodeElements Is Nothing Then
                                            If (objCodeElements.Count > 0) Then
                                                Try
                                                    ' Only top-level elements are walked, not their
                                                    ' children.
                                                    For Each CodeElement In objCodeElements

                                                        Select Case CodeElement.Kind

                                                            ' Exit For at the first class stops the walk, so no
                                                            ' elements after it are printed.
                                                            Case vsCMElement.vsCMElementClass
                                                                Exit For

                                                            Case vsCMElement.vsCMElementModule, _
                                                                 vsCMElement.vsCMElementNamespace, _
                                                                 vsCMElement.vsCMElementOther
                                                                ' Exit Try leaves both the loop and the Try block at
                                                                ' the first module, namespace or other element.
                                                                ' Execution continues after End Try, so the canvas
                                                                ' is still flushed and added.
                                                                Exit Try

                                                            Case Else
                                                                ' Each element before that point is output. An
                                                                ' exception in any of them is shown as a message and
                                                                ' ends the walk.
                                                                OutputCodeElement(CodeElement, lngMemberLine, False)

                                                        End Select


                                                    Next
                                                Catch f As System.Exception
                                                    '****************************
                                                    'Resource Finished
                                                    '****************************


                                                    MsgBox(f.Message)

                                                End Try

                                            End If
                                        End If
                                        ' Writes whatever the renderer still holds before the
                                        ' canvas joins the document.
                                        m_RenderSourceCode.Flush()
                                        m_PrintDocument.Body.Children.Add(m_RenderCanvas)

                                    Else
                                        'Is a Member within a ProjectItem
                                        CodeElement = NodeTag.Item

                                        'Save current Project
                                        g_CurrentProjectItem = CodeElement.ProjectItem

                                        ' The file-information style is applied before the header
                                        ' lines of a member node are output.
                                        SetStyle(enSTYLES.PROJECT_INFORMATION, True, vsCMElement.vsCMElementFunction)

                                        'FILL ProjectItem LIST
                                        getProjectItemMembers(g_CurrentProjectItem)

                                        'Print header plus comments up to procedure identified by CodeElement
                                        getClassModuleDeclarationLines(CodeElement, LineCount, lngEndLine)

                                        tmpFunctionComments = CodeElement.StartPoint.CreateEditPoint.GetLines(LineCount, lngEndLine)

                                        ' CRLF is turned into CR so the split below yields clean
                                        ' lines with no stray line feeds.
                                        tmpFunctionComments = tmpFunctionComments.Replace(vbCrLf, vbCr)

                                        'Reflect relevant details
                                        g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                        g_CurrentSolution = g_CurrentProject.DTE.Solution

                                        m_fProgress.setProjectName = g_CurrentProject.Name
                                        m_fProgress.setProjectItemName = g_CurrentProjectItem.Name

                                        ' When the end line is not past the start, no header lines
                                        ' are output, but the canvas is still added below.
                                        If lngEndLine > LineCount Then
                                            strAllLines = tmpFunctionComments.Split(vbCr)

                                            EndCodeText()

                                            'RESET
                                            If (g_objOptions.LineNumbers.ResetOn = enResetLineNumber.RESET_LINE_NUMBER_START_OF_PROJECT_ITEM) Then
                                                ' Line numbers restart at 1 only when the options
                                                ' say to reset at the start of each project item.
                                                g_LineNumber = 1
                                            End If

                                            For i = 0 To strAllLines.Length - 1

                                                If isVBProject(g_CurrentProject) Then

                                                    'VB Code in a VB Project
                                                    strLines = ReplaceTabsWithSpaces(strAllLines(i), g_objOptions.BasicTabSize, enSupportedLanguages.NONE)
                                                    ' Tabs become spaces at the language's tab size
                                                    ' before the line reaches the formatter.
                                                    OutputStatementBasic(g_LineNumber, strLines, CodeElement.Kind, strLines, bInMultiLineComment, False, False)

                                                ElseIf isCSharpProject(g_CurrentProject) Then

                                                    'C# Code in a C# Project
                                                    strLines = ReplaceTabsWithSpaces(strAllLines(i), g_objOptions.CSharpTabSize, enSupportedLanguages.NONE)
                                                    ' C# header lines go through the shared formatter
                                                    ' that handles both C# and J#.
                                                    OutputStatementSharp(enSupportedLanguages.CSHARP, g_LineNumber, strLines, CodeElement.Kind, strLines, bInMultiLineComment, bInPreprocessorDirective, False, False)

                                                ElseIf isJSharpProject(g_CurrentProject) Then

                                                    'J# Code in a J# Project
                                                    strLines = ReplaceTabsWithSpaces(strAllLines(i), g_objOptions.JSharpTabSize, enSupportedLanguages.NONE)
                                                    ' J# lines use the same formatter, marked with the
                                                    ' J# language value.
                                                    OutputStatementSharp(enSupportedLanguages.JSHARP, g_LineNumber, strLines, CodeElement.Kind, strLines, bInMultiLineComment, bInPreprocessorDirective, False, False)

                                                End If

                                            Next i
                                        End If

                                        ' Writes whatever the renderer still holds before the
                                        ' canvas joins the document.
                                        m_RenderSourceCode.Flush()
                                        m_PrintDocument.Body.Children.Add(m_RenderCanvas)

                                    End If

                                Else
                                    'Render a class, module or namespace

                                    m_RenderCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)
                                    ' The renderer is created and initialised before the element's
                                    ' kind is checked.
                                    m_RenderSourceCode = New S1PrintPreviewControl.S1RenderSourceCode(m_RenderCanvas, m_PrintDocument)

                                    ' Binds the new canvas and renderer before anything is written
                                    ' to them.
                                    Initialise(m_PrintDocument, m_CurrentPrintPreviewControl, m_RenderCanvas, m_RenderSourceCode)

                                    CodeElement = NodeTag.Item

                                    ' Elements of any other kind produce no output, and the canvas
                                    ' made above is never added to the document.
                                    If CodeElement.Kind = vsCMElement.vsCMElementNamespace Or _
                                       CodeElement.Kind = vsCMElement.vsCMElementModule Or _
                                       CodeElement.Kind = vsCMElement.vsCMElementClass Then

                                        CodeElement = NodeTag.Item
                                        LineCount = -1

                                        Select Case CodeElement.Kind

                                            ' Classes and modules set the indent for their
                                            ' language. The namespace case below does not set it.
                                            Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule

                                                g_CurrentProjectItem = CodeElement.ProjectItem
                                                g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                                g_CurrentSolution = g_CurrentProject.DTE.Solution

                                                'Set tabsize based upon language
                                                If isVBProject(g_CurrentProject) Then
                                                    m_RenderSourceCode.IndentSize = g_objOptions.BasicIndentSize
                                                ElseIf isCSharpProject(g_CurrentProject) Then
                                                    m_RenderSourceCode.IndentSize = g_objOptions.CSharpIndentSize
                                                ElseIf isJSharpProject(g_CurrentProject) Then
                                                    m_RenderSourceCode.IndentSize = g_objOptions.JSharpIndentSize
                                                ElseIf isASPProject(g_CurrentProject) Then
                                                    m_RenderSourceCode.IndentSize = g_objOptions.HTMLIndentSize
                                                End If

                                                ' The element's canvas gets the normal page header
                                                ' and footer text.
                                                SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

                                                Dim lngLines As Integer = 0
                                                lngLineCount = 0

                                                'FILL ProjectItem LIST
                                                getProjectItemMembers(g_CurrentProjectItem)

                                                lngLines = CodeElement.EndPoint.Line - CodeElement.StartPoint.Line

                                                ' The meter covers one element and is ended after
                                                ' the canvas is added.
                                                m_fProgress.StartProgress(enProgressMeter.pmPROJECT_ITEM, lngLines, g_CurrentProjectItem.Name)

                                                ' OutputCodeElement writes the whole element,
                                                ' members included, into the renderer.
                                                OutputCodeElement(CodeElement, LineCount, False)

                                                m_RenderSourceCode.Flush()
                                                m_PrintDocument.Body.Children.Add(m_RenderCanvas)

                                                ' Ends the meter started for this element.
                                                m_fProgress.EndProgress(enProgressMeter.pmPROJECT_ITEM)

                                            ' Same as the class case, except that the indent size
                                            ' keeps the renderer's initial value.
                                            Case vsCMElement.vsCMElementNamespace

                                                g_CurrentProjectItem = CodeElement.ProjectItem
                                                g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                                g_CurrentSolution = g_CurrentProject.DTE.Solution
                                                ' The namespace's canvas gets the normal page header
                                                ' and footer text.
                                                SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

                                                Dim lngLines As Integer = 0
                                                lngLineCount = 0

                                                'FILL ProjectItem LIST
                                                getProjectItemMembers(g_CurrentProjectItem)

                                                ' The progress meter's maximum is the namespace's
                                                ' line span.
                                                lngLines = CodeElement.EndPoint.Line - CodeElement.StartPoint.Line

                                                m_fProgress.StartProgress(enProgressMeter.pmPROJECT_ITEM, lngLines, g_CurrentProjectItem.Name)

                                                ' OutputCodeElement writes the whole namespace into
                                                ' the renderer.
                                                OutputCodeElement(CodeElement, LineCount, False)

                                                m_RenderSourceCode.Flush()
                                                m_PrintDocument.Body.Children.Add(m_RenderCanvas)

                                                ' Ends the meter started for this namespace.
                                                m_fProgress.EndProgress(enProgressMeter.pmPROJECT_ITEM)

                                        End Select

                                    End If
                                End If

                            Next

                        End If
                    End If
            End Select

            ' Lets pending window messages, such as progress form repaints, run before the output
            ' phase.
            DoEvents()

            Cursor.Current = Cursors.Default

            ' The output phase runs only when no branch set bCancel.
            If Not bCancel Then

                If m_PrintDocument.IsGenerating Or _
                   m_PrintDocument.IsInlineStarted() Then
                    ' Comment text still held in the buffer is written out while the document is
                    ' generating or has inline output started.
                    FlushBufferedComments()
                End If

                ' The single end-of-printout index is added only for these content options.
                ' Solution details, project details and the current selection get no such index.
                If (g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_PRINTOUT) _
                           AndAlso ((g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentSolution) Or _
                            (g_objOptions.General.PrintWhat = enPrintWhat.pwSelectedProjects) Or _
                            (g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentProject) Or _
                            (g_objOptions.General.PrintWhat = enPrintWhat.pwSelectedProjectItems) Or _
                            (g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentClass) Or _
                            (g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentModule) Or _
                            (g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentNamespace) Or _
                            (g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentProcedure) Or _
                            (g_objOptions.General.PrintWhat = enPrintWhat.pwCustomSelection) Or _
                            (g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentProjectItem)) Then
                    'Add a page for the index
                    m_RenderIndexCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)

                    ' Like the other index canvases, this one gets its own header text and the
                    ' usual footer.
                    SetPageHeaderFooter(m_RenderIndexCanvas, "|Index|", GetFooterText(), 2, False, True)

                    'Add a render canvas for the index
                    m_PrintDocument.Body.Children.Add(m_RenderIndexCanvas)

                    ' There is one fixed key, so only one end-of-printout index can exist. It
                    ' takes the index lines gathered so far.
                    Dim clsIndex As clsIndexEntry

                    clsIndex = New clsIndexEntry
                    With clsIndex
                        .IndexList = m_objIndex.IndexList
                        .IndexCanvas = m_RenderIndexCanvas
                        .PagesBeforeThisIndex = 0
                        .ThisIndexPageCount = 0
                        ' With an empty name, the progress text for this entry is just the word
                        ' Indexing.
                        .Name = ""
                        .Key = "End of Printout"
                    End With
                    ' On a duplicate key the canvas just appended is removed, so only one
                    ' end-of-printout index canvas stays in the body.
                    If m_IndexTable.Contains(clsIndex.Key) Then
                        m_PrintDocument.Body.Children.Remove(m_RenderIndexCanvas)
                    Else
                        'Add it
                        m_IndexTable.Add(clsIndex.Key, clsIndex)
                    End If

                End If

                ' Cleared so that a cancel request made while the content was output does not
                ' block the contents and index steps. Those steps test the flag again.
                g_fCancelPrinting = False
                g_CurrentPrintingMode = enPrinting.PRINTING_TOC
                Cursor.Current = Cursors.Hand

                ' The coversheet canvas was added first in the body, so its page is the first
                ' page. The header and footer are switched off there.
                If g_objOptions.General.PrintCoversheet Then

                    Dim objCoversheet As New clsCoversheet

                    ' Turn off the header/footer text on the first page
                    m_PrintDocument.PageLayouts.PrintFooterOnFirstPage = False
                    m_PrintDocument.PageLayouts.PrintHeaderOnFirstPage = False

                    ' The coversheet mode is set just before CreateCoversheet draws into the
                    ' canvas added at the start.
                    g_CurrentPrintingMode = enPrinting.PRINTING_COVERSHEET

                    objCoversheet.CreateCoversheet(m_PrintDocument, _
                                                   m_CoversheetCanvas)

                    ' At least one new page is inserted...
                    lngNumberOfBlankPagesInserted += 1

                End If

                'only add TOC for these print options
                If ((g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentSolution) Or _
                   (g_objOptions.General.PrintWhat = enPrintWhat.pwSelectedProjects) Or _
                   (g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentProject) Or _
                   (g_objOptions.General.PrintWhat = enPrintWhat.pwSelectedProjectItems) Or _
                   (g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentClass) Or _
                   (g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentModule) Or _
                   (g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentNamespace) Or _
                   (g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentProjectItem) Or _
                   (g_objOptions.General.PrintWhat = enPrintWhat.pwCustomSelection)) AndAlso _
                   Not g_fCancelPrinting Then

                    ' When contents are not wanted, the canvas placed at the front of the body is
                    ' taken out again.
                    If g_objOptions.General.PrintTOC Then
                        '************************
                        'Resource 
                        '************************
                        m_fProgress.StartProgress(enProgressMeter.pmFEEDBACK, 0, "Generating table of contents")

                        ' The contents mode is set just before the contents are rendered.
                        g_CurrentPrintingMode = enPrinting.PRINTING_TOC

                        ' The contents walk sets g_CurrentProject to every project of the solution in turn;
                        ' the last project output is kept for the title, document info and nag screen.
                        Dim objLastProject As EnvDTE.Project = g_CurrentProject
                        ' The contents are drawn only now, after all source canvases exist, into
                        ' the canvas that already sits near the front of the document.
                        m_objTOC.Render(m_PrintDocument, m_TocCanvas, m_fPreview)
                        g_CurrentProject = objLastProject

                    Else
                        m_PrintDocument.Body.Children.Remove(m_TocCanvas)
                    End If

                    ' Ends the feedback meter for the contents step.
                    m_fProgress.EndProgress(enProgressMeter.pmFEEDBACK)
                End If

                ' Indexes are rendered unless the option is never, or project details were
                ' printed.
                If (Not g_fCancelPrinting) AndAlso _
                    (g_objOptions.General.PrintProcedureIndex <> enPrintProcedureIndex.pxa_NEVER) AndAlso _
                    (g_objOptions.General.PrintWhat <> enPrintWhat.pwProjectDetails) Then

                    m_fProgress.StartProgress(enProgressMeter.pmFEEDBACK, 0, "Generating Index")


                    ' SortedList enumerates in key order, so the indexes are rendered in order of
                    ' their keys, whatever order they were added in.
                    Dim enumIndex As System.Collections.IDictionaryEnumerator = m_IndexTable.GetEnumerator

                    While enumIndex.MoveNext

                        Dim de As DictionaryEntry
                        Dim clsIndex As clsIndexEntry

                        ' Each entry's stored index lines are put back into m_objIndex, which then
                        ' renders them into that entry's own canvas. The canvas keeps its place in
                        ' the body.
                        de = enumIndex.Current
                        clsIndex = de.Value

                        'Add the required Index Lines
                        m_objIndex.IndexList = clsIndex.IndexList
                        Dim Canvas As S1PrintPreviewControl.S1RenderCanvas

                        Canvas = clsIndex.IndexCanvas


                        ' The progress text is the word Indexing followed by the entry's name.
                        m_fProgress.ShowProgress(enProgressMeter.pmFEEDBACK, 0, "Indexing " & clsIndex.Name)

                        m_objIndex.Render(Canvas, m_fPreview)

                    End While
                    ' Ends the feedback meter once every index entry has been rendered.
                    m_fProgress.EndProgress(enProgressMeter.pmFEEDBACK)
                End If

                ' Watermark and unregistered-version rendering both run after all content,
                ' contents and indexes are in place.
                RenderWatermark()
                RenderUnregisteredVersion()

                ' The document properties use the last project set during the run. With no project
                ' set, the subject and title stay as they were.
                With m_PrintDocument.DocumentInfo
                    .Author = "VSNETcodePrint"
                    .Creator = "VSNETcodePrint"

                    If Not g_CurrentProject Is Nothing Then
                        .Subject = g_CurrentProject.Name
                        .Title = g_CurrentProject.Name & " generated using VSNETcodePrint Add-in by BelveNex Limited. http://www.belvenextools.example"
                    End If

                End With

                Dim sw As Stopwatch = New Stopwatch

                ' Document generation is bracketed by a feedback meter on the progress form.
                m_fProgress.StartProgress(enProgressMeter.pmFEEDBACK, 0, "Rendering phase started")

                ' The details options write straight into the document, so the document itself is
                ' generated. Other options generate through the source-code renderer field, which
                ' is skipped when the field holds no renderer.
                If (lngPrintOption = enPrintWhat.pwSolutionDetails) Or (lngPrintOption = enPrintWhat.pwProjectDetails) Then
                    m_PrintDocument.Generate()
                Else
                    If Not m_RenderSourceCode Is Nothing Then
                        m_RenderSourceCode.Generate()
                    End If
                End If

                ' The progress form is disposed and set to Nothing here, so the Finally block
                ' skips it.
                m_fProgress.EndProgress(enProgressMeter.pmFEEDBACK)
                m_fProgress.Dispose()

                m_fProgress = Nothing

                'Show the nag screen for unregistered languages
                If Not g_CurrentProject Is Nothing Then
                    If isVBProject(g_CurrentProject) Then
                        If Not g_RegisteredLanguages.Basic Then
                            Dim frmX As New frmNag
                            frmX.ShowDialog()
                        End If
                    ElseIf isCSharpProject(g_CurrentProject) Then
                        If Not g_RegisteredLanguages.CSharp Then
                            Dim frmX As New frmNag
                            frmX.ShowDialog()
                        End If
                    ElseIf isASPProject(g_CurrentProject) Then
                        If Not g_RegisteredLanguages.ASP Then
                            Dim frmX As New frmNag
                            frmX.ShowDialog()
                        End If
                    ElseIf isJSharpProject(g_CurrentProject) Then
                        If Not g_RegisteredLanguages.JSharp Then
                            Dim frmX As New frmNag
                            frmX.ShowDialog()
                        End If
                    End If
                End If

                ' Print and export both hand the finished document back to the preview control
                ' before using it.
                If g_CurrentOperation = enOperations.PRINT_OPERATION Or _
                    g_CurrentOperation = enOperations.EXPORT_OPERATION Then
                    'Print
                    g_CurrentPrintingMode = enPrinting.PRINTING_NOTHING
                    g_fCancelPrinting = False

                    g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE
                    Cursor.Current = Cursors.Default
                    ' The document is assigned back to the control, and the zoom comes from the
                    ' preview options.
                    m_CurrentPrintPreviewControl.Document = m_PrintDocument
                    m_CurrentPrintPreviewControl.ZoomMode = g_objOptions.Preview.ZoomMode

                    If g_CurrentOperation = enOperations.PRINT_OPERATION Then

                        Cursor.Current = Cursors.WaitCursor

                        ' The print job is named after the solution file without its extension, so
                        ' App.sln gives App. The Macros IDE has no solution, so it passes an empty
                        ' name.
                        If IsMacrosIDE() Then
                            m_CurrentPrintPreviewControl.Print("", False)
                        Else
                            m_CurrentPrintPreviewControl.Print(System.IO.Path.GetFileNameWithoutExtension(g_objDTE.Solution.FullName), False)
                        End If

                        Cursor.Current = Cursors.Default

                        ' The form is disposed right after printing and set to Nothing, so the
                        ' Finally block does not close it again.
                        m_fPreview.Dispose()
                        m_fPreview = Nothing

                    ElseIf g_CurrentOperation = enOperations.EXPORT_OPERATION Then

                        Cursor.Current = Cursors.WaitCursor

                        ' Without a solution nothing is saved, but the form is still disposed
                        ' below.
                        If Not g_objDTE.Solution Is Nothing Then

                            If IsMacrosIDE() Then

                                'Macros IDE
                                m_CurrentPrintPreviewControl.ExportFileName = "Macros"
                                ' In the Macros IDE there is no solution to name the file after,
                                ' so the fixed name Macros is used.
                                m_CurrentPrintPreviewControl.Save("Macros")

                            Else
                                'Export file is named after the solution

                                m_CurrentPrintPreviewControl.ExportFileName = System.IO.Path.GetFileNameWithoutExtension( _
                                        g_objDTE.Solution.FullName)

                                ' The export file is named after the solution file without its
                                ' extension.
                                m_CurrentPrintPreviewControl.Save(System.IO.Path.GetFileNameWithoutExtension( _
                                        g_objDTE.Solution.FullName))

                            End If
                        End If

                        Cursor.Current = Cursors.Default

                        ' The form is disposed after saving and set to Nothing, so the Finally
                        ' block does not close it again.
                        m_fPreview.Dispose()
                        m_fPreview = Nothing
                    End If
                Else
                    'Preview
                    m_fPreview.Show()
                    ' The preview window title uses the name of the last current project, if any was output.
                    If g_CurrentProject IsNot Nothing Then m_fPreview.Text = g_CurrentProject.Name & " - Preview using VSNETcodePrint"
                    ' The preview form stays open after this method returns. The Finally block
                    ' leaves it alone unless bCancel is set.
                    m_CurrentPrintPreviewControl.ShowDocument()
                End If

            End If

            ' Leaving here still runs the Finally block.
            Exit Sub

        Catch ex As System.Exception
            ' For a preview run that fails, bCancel keeps its earlier value, so the Finally block
            ' closes the preview form only if a branch had already set it.
            ShowError(ex, PROCEDURE_NAME)
        Finally

            ' This catches a progress form left alive by an error or by cancellation.
            If Not m_fProgress Is Nothing Then
                m_fProgress.Dispose()
                m_fProgress = Nothing
            End If

            ' Print and export have already disposed the preview form on success, so this catches
            ' print and export failures and cancellations. A preview that completes normally keeps
            ' its form open.
            If OutputType = enOutputType.otPrint Or OutputType = enOutputType.otExport Or bCancel Then
                If Not m_fPreview Is Nothing Then
                    m_fPreview.Close()
                    ' Close raises FormClosed once the form has a window, and its handler clears
                    ' m_fPreview.
                    If Not m_fPreview Is Nothing Then m_fPreview.Dispose()
                    m_fPreview = Nothing
                End If
            End If

            'Restore default pointer
            Cursor.Current = Cursors.Default

            'We are no longer looking at the outlines for the 
            ' document
            m_Outlines = Nothing

            'clean paths up
            g_ExportFile = ""
            ' The global state is reset whatever happened, so the next run starts with no
            ' operation, no printing mode and no pending cancel.
            g_fCancelPrinting = False

            g_CurrentPrintingMode = enPrinting.PRINTING_NOTHING
            g_CurrentOperation = enOperations.NO_OPERATION

            'Now close only the windows we opened
            For Each Win As Window In m_WindowsOpenedByAddIn

                ' Only windows the add-in opened itself are closed.
                If Not Win Is Nothing Then
                    ' A window whose document is unchanged is closed without saving. One with
                    ' unsaved changes is saved as it closes.
                    If Win.Document.Saved Then
                        Win.Close(vsSaveChanges.vsSaveChangesNo)
                    Else
                        Win.Close(vsSaveChanges.vsSaveChangesYes)
                    End If
                End If

            Next
        End Try

' Reached only from the early cancel check. The Finally block has already run by the time control
' gets here.
SafeExit:
    End Sub

#End Region

End Class
