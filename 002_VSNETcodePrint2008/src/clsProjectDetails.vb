Option Compare Text
Option Strict On
Option Explicit On

Imports System.IO

Imports C1.C1Preview
Imports S1PrintPreviewControl
Imports EnvDTE
Imports VSLangProj
Imports System.Text


Public Class clsProjectDetails
    ''' <summary>
    ''' 720 twips is half an inch at 1440 twips per inch.
    ''' </summary>
    Private Const PAGES_COLUMN_WIDTH As Long = 720L

    Private COMPONENT_NAME As String = "clsProjectDetails"

    Private m_Canvas As S1RenderCanvas 'this is the document canvas onto which we will draw the printing

    Private m_CurrentTableRowIndex As Integer = 0 'used for row and column coordinates
    Private m_rtLines As RenderTable

    Private m_PrintDocument As S1PrintDocument


    Private ReadOnly Property PageWidthMinusMargins() As Double
        Get
            Dim PageSizeInchesWidth As Double
            PageSizeInchesWidth = m_PrintDocument.PageLayout.PageSettings.Width.ConvertUnit(UnitTypeEnum.Twips)
            PageSizeInchesWidth -= m_PrintDocument.PageLayout.PageSettings.LeftMargin.ConvertUnit(UnitTypeEnum.Twips)
            PageSizeInchesWidth -= m_PrintDocument.PageLayout.PageSettings.RightMargin.ConvertUnit(UnitTypeEnum.Twips)
            Return PageSizeInchesWidth ' this is the width that we need for the three tables that contain, event source code, non-event
        End Get
    End Property
    ''' <summary>
    ''' This resets the row index and replaces the table, so each report starts writing at row 0 of
    ''' a new table.
    ''' </summary>
    Private Sub CreateLinesTable()
        Dim i As Integer

        m_CurrentTableRowIndex = 0

        m_rtLines = New RenderTable
        m_rtLines.Style.Parent = g_objOptions.Style(enSTYLES.PROJECT_INFORMATION, False)
        m_rtLines.Style.AmbientParent = g_objOptions.Style(enSTYLES.PROJECT_INFORMATION, False)
        m_rtLines.Style.Spacing.Top = 0
        m_rtLines.Style.Spacing.Bottom = 1

        m_rtLines.Style.Padding.Top = 0
        m_rtLines.Style.Padding.Bottom = "3pt"

        ' The pages column is reserved first, so only the remaining width is split into character
        ' columns.
        Dim maxWidthAvailable As Long = Me.AvailableLineWidth - PAGES_COLUMN_WIDTH
        Dim PageNumberCharacters As Integer

        Dim CharacterWidth As Long = CLng(m_Canvas.CalcText("F", m_rtLines.Style))

        ' For example, 9360 twips of width with an "F" of 112 gives 83 characters (83 * 112 =
        ' 9296) and a leftover of 64 twips for the next column. CalcText must not return less than
        ' 1, because a zero character width makes this division throw.
        Dim NumberOfCharactersAvailable As Integer = CInt(maxWidthAvailable \ CharacterWidth)
        PageNumberCharacters = CInt(maxWidthAvailable - (CharacterWidth * NumberOfCharactersAvailable))

        m_rtLines.RowSizingMode = TableSizingModeEnum.Manual

        ' The loop creates NumberOfCharactersAvailable fixed columns, and it leaves i one past
        ' the last of them. The next two columns use i and i + 1, so the pages column is always
        ' the last column of the table. RenderLine depends on that when it writes to Cols.Count -
        ' 1.
        For i = 0 To NumberOfCharactersAvailable - 1
            m_rtLines.Cols(i).Width = New Unit(CharacterWidth, UnitTypeEnum.Twips)
            m_rtLines.Cols(i).SizingMode = TableSizingModeEnum.Fixed
        Next i

        m_rtLines.Cols(i).Width = New Unit(PageNumberCharacters, UnitTypeEnum.Twips)
        m_rtLines.Cols(i).SizingMode = TableSizingModeEnum.Fixed

        m_rtLines.Cols(i + 1).Width = New Unit(PAGES_COLUMN_WIDTH, UnitTypeEnum.Twips)
        m_rtLines.Cols(i + 1).SizingMode = TableSizingModeEnum.Fixed
        m_rtLines.Cols(i + 1).Style.TextAlignHorz = AlignHorzEnum.Right


    End Sub 'CreateLinesTable

    Private ReadOnly Property AvailableLineWidth() As Long
        Get
            Dim LineWidth As Long

            ' For example, a page 12240 twips wide with 1440-twip margins on each side gives 9360.
            ' The property converts each term to Long before subtracting, unlike
            ' PageWidthMinusMargins, which keeps the Double.
            LineWidth = CLng(m_PrintDocument.PageLayout.PageSettings.Width.ConvertUnit(C1.C1Preview.UnitTypeEnum.Twips))
            LineWidth = LineWidth - CLng(m_PrintDocument.PageLayout.PageSettings.LeftMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Twips))
            LineWidth = LineWidth - CLng(m_PrintDocument.PageLayout.PageSettings.RightMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Twips))
            Return LineWidth

        End Get

    End Property

    Private Sub RenderLine(ByVal IndentLevel As Integer, ByVal Text As String, ByVal Pages As String, Optional ByVal Bold As Boolean = False)
        ' The current row index is taken as the next free row, so CreateLinesTable must have reset
        ' it before the first call.
        m_rtLines.Cells(m_CurrentTableRowIndex, IndentLevel).Text = Text
        If Bold Then m_rtLines.Cells(m_CurrentTableRowIndex, IndentLevel).Style.FontBold = True
        m_rtLines.Cells(m_CurrentTableRowIndex, m_rtLines.Cols.Count - 1).Text = Pages
        If Bold Then m_rtLines.Cells(m_CurrentTableRowIndex, m_rtLines.Cols.Count - 1).Style.FontBold = True
        m_rtLines.Cells(m_CurrentTableRowIndex, m_rtLines.Cols.Count - 1).Style.TextAlignHorz = AlignHorzEnum.Right
        ' The text runs from its indent column up to the pages column. With 86 columns, an indent
        ' of 2 spans 86 - 2 - 1 = 83 columns. IndentLevel must stay below Cols.Count - 1, or the
        ' span is zero or negative.
        m_rtLines.Cells(m_CurrentTableRowIndex, IndentLevel).SpanCols = m_rtLines.Cols.Count - IndentLevel - 1

        ' Even rows get a light cyan with alpha 75 of 255, so rows are shaded alternately starting
        ' with row 0.
        If m_CurrentTableRowIndex Mod 2 = 0 Then
            m_rtLines.Rows(m_CurrentTableRowIndex).Style.BackColor = Color.FromArgb(75, Color.LightCyan)
        End If

        m_CurrentTableRowIndex += 1

    End Sub 'RenderLine

    Private Sub MarkChildren(ByVal ndx As TreeNode)
        Dim ThisProcedure As String = ""

        Dim tn As TreeNode
        Dim NodeTag As NodeTag

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "CheckChildren", "")

            NodeTag = CType(ndx.Tag, NodeTag)

            NodeTag.SelectForTOC = False

            ' The tag is written back so the cleared flag holds even if NodeTag is a structure.
            ndx.Tag = NodeTag

            For Each tn In ndx.Nodes
                MarkChildren(tn)
            Next

        Catch ex As Exception

            ShowError(ex, ThisProcedure)
        End Try

    End Sub 'MarkChildren

    ''' <summary>
    ''' A missing file counts as 0.
    ''' </summary>
    Private Function CountLines(ByVal Filename As String) As Integer
        ' ** Purpose: Count the number of lines in a file
        ' ** Arguments: Filename to be analyzed

        Dim LineCount As Integer

        If File.Exists(Filename) Then
            Dim strm As StreamReader
            Dim l As String

            strm = File.OpenText(Filename)
            l = ""
            l = strm.ReadLine

            ' The first line is read before the loop, and each pass reads one more line and counts
            ' one. A 3-line file gives 3, and an empty file gives 0.
            Do Until l Is Nothing
                l = strm.ReadLine
                LineCount += 1
            Loop

            strm.Close()
        End If
        Return LineCount
    End Function 'CountLines

    ''' <summary>
    ''' This adds the node's own count and those of all its descendants into LineCount. The caller
    ''' must set LineCount to 0 first, because the total is only ever added to.
    ''' </summary>
    Friend Sub getTotalLineCountOfChildNodes(ByVal ndx As TreeNode, ByVal ndxTag As NodeTag, ByRef LineCount As Integer)
        Dim tn As TreeNode
        Dim tnNodeTag As NodeTag

        ' A LineCount of -1 marks a node without its own count, and such a node adds nothing. Its
        ' children are still visited.
        If ndxTag.LineCount <> -1 Then
            LineCount += ndxTag.LineCount
        End If

        For Each tn In ndx.Nodes
            Me.getTotalLineCountOfChildNodes(tn, CType(tn.Tag, NodeTag), LineCount)
        Next

    End Sub 'getTotalLineCountOfChildNodes

    Private Sub OutputProjectLineCounts(ByVal thisProject As Project)
        Dim ThisProcedure As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputProjectLineCounts", "")

            Dim frmSolutionLoader As frmSolutionLoader


            Dim trwSolution As TreeView

            Dim frmLoadSolutionWaiting As Form

            Dim tnTopNode As TreeNode
            Dim NodeTag As NodeTag

            Dim currentProject As Project

            Dim stlOutput As C1.C1Preview.RenderParagraph
            Dim stlPara As C1.C1Preview.Style

            Dim solutionNode As TreeNode

            frmSolutionLoader = New frmSolutionLoader
            trwSolution = frmSolutionLoader.trwSolution
            frmLoadSolutionWaiting = New Form
            frmSolutionLoader.LoadSolution(g_objDTE.Solution, trwSolution, False, frmLoadSolutionWaiting)

            solutionNode = trwSolution.Nodes.Item(0)

            ' Now mark only the project in which the current item is located
            ' Mark also all children of this project (and subfolders of this project)
            ' Check will be done just below
            For Each tnTopNode In solutionNode.Nodes
                ' Every top node is first marked as selected and then unmarked below, so the flags
                ' from loading the tree do not decide the output.
                NodeTag = CType(tnTopNode.Tag, NodeTag)
                NodeTag.SelectForTOC = True
                tnTopNode.Tag = NodeTag

                ' Only project nodes whose name differs from thisProject are cleared with their
                ' subtree. Other top nodes keep the SelectForTOC = True set just above. The name
                ' comparison ignores case under Option Compare Text.
                If TypeOf NodeTag.Item Is Project Then
                    currentProject = CType(NodeTag.Item, Project)

                    If currentProject.Name <> thisProject.Name Then
                        NodeTag.SelectForTOC = False
                        tnTopNode.Tag = NodeTag
                        MarkChildren(tnTopNode)
                    End If

                End If
            Next tnTopNode

            trwSolution.Visible = True

            g_CurrentPrintingMode = enPrinting.PRINTING_PROJECT_DETAILS

            stlPara = g_objOptions.Style(enSTYLES.PROJECT_INFORMATION, False)

            stlOutput = New RenderParagraph

            With stlOutput
                .Style.Parent = stlPara
                .Style.AmbientParent = stlPara
                ' We don't want the heading to come from the underlying style
                .Style.FontBold = True
                .Style.Spacing.Top = "2mm"
                .Style.Spacing.Bottom = "2mm"

                .Text = "Project source code line counts"
            End With 'stlOutput

            m_Canvas.Children.Add(stlOutput)

            solutionNode = trwSolution.Nodes.Item(0)

            ' The table here as I interpret it, should leave out references, settings, code behind files
            CreateLinesTable()
            Dim CurrentIndentLevel As Integer

            CurrentIndentLevel = 0
            ' The first pass renders nothing. It only reads each file and stores its count in the
            ' node tag. The second pass sums those stored counts for folders, projects and the
            ' solution, so the first pass must finish before the second starts.
            OutputProjectNodeLineCounts(trwSolution, solutionNode, solutionNode.Checked, CurrentIndentLevel, True)

            CurrentIndentLevel = 0
            ' This header row sits between the passes, so it becomes row 0 of the table, above
            ' every item row.
            RenderLine(CurrentIndentLevel, "Project Items", "Line Count", True)

            CurrentIndentLevel = 0
            OutputProjectNodeLineCounts(trwSolution, solutionNode, solutionNode.Checked, CurrentIndentLevel, False)

            m_Canvas.Children.Add(m_rtLines)

        Catch ex As Exception
            ShowError(ex, ThisProcedure)
        End Try
    End Sub 'OutputProjectLineCounts

    Private Sub OutputProjectNodeLineCounts(ByRef trwSolution As TreeView, ByVal ndx As TreeNode, ByVal Checked As Boolean, _
                                            ByRef IndentLevel As Integer, ByVal FirstPass As Boolean)
        Dim NodeTag As NodeTag
        Dim ThisProcedure As String = ""
        Dim tn As TreeNode

        Dim o As StringBuilder

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputProjectNodeLineCounts", "")

            Dim TotalLineCount As Integer

            o = New StringBuilder

            Dim tempName As String = ""
            Dim found As Boolean = False

            g_CurrentProjectItem = Nothing

            TotalLineCount = NodeTag.LineCount 'This will be the amount we increment from one file to next

            NodeTag = CType(ndx.Tag, NodeTag)

            With NodeTag

                ' An unselected node and its whole subtree produce no row and no count. The level
                ' is still lowered at the end of the call.
                If .SelectForTOC Then

                    If TypeOf .Item Is EnvDTE.Solution Then
                        'Solution node
                        ThisProcedure = "Processing a Solution node"

                        g_CurrentSolution = CType(.Item, Solution)

                        ' On the first pass, solution, project and folder nodes have no count of
                        ' their own. Their totals are built only on the second pass, from the
                        ' children.
                        If Not FirstPass Then
                            ' Need to get the line count of all child nodes
                            TotalLineCount = 0
                            getTotalLineCountOfChildNodes(ndx, NodeTag, TotalLineCount)
                        End If

                        found = True

                    ElseIf TypeOf .Item Is Project Then
                        'project node
                        ThisProcedure = "Processing a Project node"

                        g_CurrentProject = CType(.Item, Project)
                        g_CurrentSolution = g_CurrentProject.DTE.Solution

                        If Not FirstPass Then
                            'Need to get the line count of all child nodes
                            TotalLineCount = 0
                            getTotalLineCountOfChildNodes(ndx, NodeTag, TotalLineCount)
                        End If

                        found = True

                    ElseIf TypeOf .Item Is ProjectItem And ndx.ImageIndex <> 9 And .KindName <> "PhysicalFolder" Then
                        'This is a project item node within a project in which the hierarchy has not expanded into folders.

                        ThisProcedure = "Processing a ProjectItem node"

                        ' If the project item is a code editor window then the LineList has probably been removed
                        '   since the solution building
                        ' We should get the LineList collection of RenderLineElements again before coutning the 
                        '   lines within it
                        If FirstPass Then

                            Try
                                g_CurrentProjectItem = CType(.Item, ProjectItem)
                                g_CurrentProject = g_CurrentProjectItem.ContainingProject
                                g_CurrentSolution = g_CurrentProject.DTE.Solution
                                Dim tempFullName As String = g_CurrentProject.FullName
                                Dim tempUniqueName As String = g_CurrentProject.UniqueName
                                Dim rootPath As String = Before(tempFullName, tempUniqueName)


                                Dim i As Short
                                'find out how many files are contained in the project item. 
                                For i = 0 To CShort(g_CurrentProjectItem.FileCount - 1)
                                    Dim currentItemFile As String = g_CurrentProjectItem.FileNames(i)

                                    'one file should be a windows file, but if the vb file is represented as an xss or xsc
                                    'then we should run through the RenderCode Buildup process.
                                    '    but if the user is processing a webservice we won't get line numbers.
                                    'These xss and xsc or .webservice files will be automagically available in code editor if user 
                                    '   looks at other file types than the code file. 
                                    '   If not then we rely on the control loosing and gaining focus to get the line list
                                    'So if we have built the xss and xsc files to get the .designer file, we can count the lines 
                                    ' in the resulting .designer files now.

                                    'typically we process the .designer file and not the .internal files. should allow option of
                                    'doing the internal rather than display.

                                    'skip looking at the *.designer.* that does not belong to the project item.
                                    If currentItemFile Like "*.designer.*" Or currentItemFile Like "*.xss" Or currentItemFile Like "*.xsc" Then
                                        ' just not interested in coutning the lines in these files in the total line count.
                                    ElseIf hasFileCodeModel(g_CurrentProjectItem) Then
                                        'must be something like .wms file where FileCodeModel is Nothing
                                        TotalLineCount += CountLines(g_CurrentProjectItem.FileNames(i))
                                    End If

                                Next i
                                ' The count is stored in the tag and the tag is written back to
                                ' the node, because the second pass reads it from there.
                                .LineCount = TotalLineCount
                                ndx.Tag = CType(NodeTag, Object)

                            Catch ex As System.Exception

                                ' When this item fails, its tag keeps whatever LineCount it
                                ' already had, and the walk goes on with the next node.
                                MsgBox("VS.NETcodePrint is not designed to process the source code of this type of project item ", MsgBoxStyle.Exclamation)

                            End Try

                        Else

                            ' The second pass takes the count stored by the first pass instead of
                            ' reading the file again.
                            TotalLineCount = .LineCount


                        End If


                        found = True

                    ElseIf .KindName = "Folder" Or .KindName = "PhysicalFolder" Then
                        ' If the user is lazy enough not to have brought up code editor over any of the
                        '   child files in the folder, then we rely on the user taking the Linecounts of them now
                        '   or later. Therefore we need the ability to get the line list later.

                        ' Need to get the line count of all child nodes
                        If Not FirstPass Then
                            TotalLineCount = 0
                            getTotalLineCountOfChildNodes(ndx, NodeTag, TotalLineCount)
                        End If


                        found = True
                    End If

                    'The first pass is just for CreatingMotif Rows and creating Rich Text box linelists
                    If Not FirstPass And found Then

                        With m_PrintDocument
                            ' output the text into the appropriate cell. 
                            'They are dependent on which tables are already shown and on the IndentLevels

                            ' The windows project item will be displayed the designer code
                            o.Append(NodeTag.Name)


                            ' add file name or folder to cell. 
                            'set formatting properties
                            ' If windows file was rendered from designer also show code-behind file for event code

                            If NodeTag.KindName = "Folder" Then

                                o.Append(" {")
                                o.Append(NodeTag.KindName)
                                o.Append("} ")
                                RenderLine(IndentLevel, o.ToString(), "", False)
                            ElseIf TypeOf NodeTag.Item Is Solution Then
                                o.Append(" {")
                                o.Append(NodeTag.KindName)
                                o.Append("} ")
                                RenderLine(IndentLevel, o.ToString(), "", False)
                            Else
                                o.Append(" {")

                                ' A code element kind is shown without its "vsCMElement" prefix.
                                If NodeTag.KindName.StartsWith("vsCMElement") Then
                                    o.Append(After(NodeTag.KindName, "vsCMElement"))
                                Else
                                    o.Append(NodeTag.KindName)
                                End If
                                o.Append("} ")
                                RenderLine(IndentLevel, o.ToString(), TotalLineCount.ToString(), False)
                            End If
                        End With

                    End If

                    'Output the Document Files
                    For Each tn In ndx.Nodes
                        ' The level is raised before each child rather than once before the loop,
                        ' because each child lowers it again on exit.
                        IndentLevel += 1

                        'This takes each child iteratively
                        OutputProjectNodeLineCounts(trwSolution, tn, Checked, IndentLevel, FirstPass)
                    Next tn

                End If

                ' Every call lowers the level once on exit, and the caller raised it once before
                ' the call. Siblings therefore share one column, and a walk started at 0 ends at
                ' -1. That is why the caller resets the level to 0 before each pass.
                IndentLevel -= 1
            End With 'NodeTag

        Catch ex As Exception

            ShowError(ex, ThisProcedure)
        End Try
    End Sub 'OutputProjectNodeLineCounts

    Private Sub OutputProjectProperties(ByVal Project As Project)

        Dim ThisProcedure As String = ""
        Dim ppr As [Property]


        Try

            g_objTrace.SetContext(COMPONENT_NAME, "OutputProjectProperties", "")
            Dim DocInfo As String = ""

            Dim gridProperties As S1RenderGrid

            gridProperties = New S1RenderGrid(m_Canvas)




            Dim stlHeading As Style
            Dim stlText As Style


            stlHeading = g_objOptions.Style(enSTYLES.PROJECT_INFORMATION, True)
            stlText = g_objOptions.Style(enSTYLES.PROJECT_INFORMATION, False)

            m_Canvas.Paragraph("Project Properties", stlHeading, "12pt", "3pt")

            With gridProperties
                .HeaderStyle.Parent = stlHeading

                .HeaderStyle.AmbientParent = stlHeading

                'We want the lowest level collections to get their style settings from 
                'stlText. They have there own AmbientParent established when they
                'get added to Children of the Canvas. Any lower level collections 
                'can get their parents set here, but we also want to set thier
                '.AmbientParent to stlText so that all children get the style
                'specific to the vi entReport Text Style.
                'If the ambient parents are all the same as here, you may be able
                'to just get away with setting .Style even to .AmbientStyle of the control (e.g. the table)
                .Style.GridLines.All = New C1.C1Preview.LineDef("1pt", Color.LightGray)

                ' Header will be light blue (like VS.NET)
                .HeaderStyle.BackColor = Color.AliceBlue

                'Set the content for these cells and ensure the stlText styles are 
                'inherited by grids content.
                .TextStyle.Parent = stlText
                .TextStyle.AmbientParent = stlText

                ' FillCells and the column calls split their arguments on these separators, so a
                ' value holding "|" lands in another column.
                .RowSeparator = ControlChars.Cr
                .ColumnSeparator = "|"c

                'grid objects content
                'Build up cell content :

                .CurrentRowIndex = 0
                .ColumnFormats("25%|60%|15%")
                .ColumnHeadings("Name|Value|Type")

                'set grid object content
                Dim properties As Properties

                properties = Project.Properties

                DocInfo = Project.UniqueName & vbCrLf


                Try
                    For Each ppr In properties
                        ' Any property that throws while its value is read is left out, and the
                        ' listing goes on with the next one. The rows filled are added to the canvas below.
                        Try
                            .FillCells(ppr.Name, ppr.Value.ToString(), ppr.Value.GetType.ToString)

                            .CurrentRowIndex += 1
                            .CurrentColumnIndex = 0
                        Catch exProperty As Exception
                            .CurrentColumnIndex = 0
                        End Try
                    Next ppr
                Catch ex As Exception
                    ' do nothing
                End Try

            End With 'gridProperties

            m_Canvas.Children.Add(gridProperties)


        Catch ex As Exception
            ShowError(ex, ThisProcedure)
        End Try
    End Sub 'OutputProjectProperties

    Private Sub OutputProjectReferences(ByVal Project As Project)

        Dim ThisProcedure As String = ""
        Dim gridReferences As S1RenderGrid

        Dim temp As String
        Dim stlSave As Style
        Dim stlHeading As Style


        Try

            g_objTrace.SetContext(COMPONENT_NAME, "OutputProjectReferences", "")
            gridReferences = New S1RenderGrid(m_Canvas)
            Dim DocInfo As String = ""

            ' Need to find appropriate style.
            stlSave = m_Canvas.CurrentStyle
            stlHeading = CType(g_objOptions.Styles(enSTYLES.PROJECT_INFORMATION.ToString), Style)


            m_Canvas.Paragraph("Project References", stlHeading, "12pt", "3pt")

            If Not Project Is Nothing Then
                'This is a desktop project

                With gridReferences
                    .HeaderStyle.Parent = stlHeading

                    .HeaderStyle.AmbientParent = stlHeading

                    'We want the lowest level collections to get their style settings from 
                    'the text style. They have there own AmbientParent established when they
                    'get added to Children of the Canvas. Any lower level collections 
                    'can get their parents set here, but we also want to set thier
                    '.AmbientParent to the text style so that all children get the style
                    'specific to the vi entReport Text Style.
                    'If the ambient parents are all the same as here, you may be able
                    'to just get away with setting .Style even to .AmbientStyle of the control (e.g. the table)
                    .Style.GridLines.All = New C1.C1Preview.LineDef("1pt", Color.LightGray)

                    ' Header will be light blue (like VS.NET)
                    .HeaderStyle.BackColor = Color.AliceBlue

                    'Set the content for these cells and ensure the text styles are 
                    'inherited by grids content.
                    .TextStyle.Parent = stlHeading
                    .TextStyle.AmbientParent = stlHeading

                    .CurrentRowIndex = 0
                    .RowSeparator = ControlChars.Lf
                    .ColumnSeparator = "|"c
                    .ColumnFormats("25%|12%|48%|15%")
                    .ColumnHeadings("Name|Version|Path|Type")

                    ' Projects of this kind get only the heading, and no references grid is added.
                    If Project.Kind <> "{54435603-DBB4-11D2-8724-00A0C9A8B90C}" Then
                        Try

                            Dim oVSProject As VSLangProj.VSProject = Nothing ' This only applies to vsProjTypeGeneric (no point resetting anyway - see below)
                            Dim ThisReference As Reference
                            temp = ""
                            Try
                                ' If the project object cannot be cast, the grid is added with a
                                ' single failure row. oVSProject stays Nothing, so the grid is not
                                ' added a second time below.
                                oVSProject = CType(Project.Object, VSLangProj.VSProject)
                            Catch ex As Exception
                                .FillCells("Failure to get references", "", "Visual Studio .NET IDE failure", "")
                                m_Canvas.Children.Add(gridReferences)

                            End Try

                            If Not oVSProject Is Nothing Then
                                For Each ThisReference In oVSProject.References
                                    Select Case ThisReference.Type
                                        Case prjReferenceType.prjReferenceTypeActiveX : temp = "COM"
                                        Case prjReferenceType.prjReferenceTypeAssembly : temp = "Assembly"
                                    End Select
                                    .FillCells(ThisReference.Name, String.Format("{0}.{1}.{2}.{3}", ThisReference.MajorVersion, ThisReference.MinorVersion, ThisReference.BuildNumber, ThisReference.RevisionNumber), ThisReference.Path, temp)
                                    .CurrentRowIndex += 1
                                    .CurrentColumnIndex = 0
                                Next

                                m_Canvas.Children.Add(gridReferences)
                            End If
                        Catch ex As Exception

                            ShowError(ex, ThisProcedure)

                        End Try

                    End If
                End With 'gridReferences
            End If
        Catch ex As Exception
            ShowError(ex, ThisProcedure)
        End Try
    End Sub 'OutputProjectReferences


    Private Sub SetPageHeaderFooter(ByVal canvas As S1RenderCanvas, ByVal HeaderText As String, ByVal FooterText As String, _
      ByVal Columns As Integer, ByVal Landscape As Boolean, ByVal NewPage As Boolean)

        canvas.SetPageHeaderFooter(HeaderText, FooterText, g_objOptions.Style(enSTYLES.PAGE_HEADER, False), Columns, Landscape, NewPage)

    End Sub 'SetPageHeaderFooter

    Friend Sub OutputProjectDetails(ByVal thisProject As Project, ByVal PrintDocument As S1PrintDocument)
        Dim ThisProcedure As String = ""

        Dim stlOutput As C1.C1Preview.RenderParagraph

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputProjectDetails", "")


            ' The canvas and print document must be set before any Output method runs, because
            ' they all draw through these fields.
            m_Canvas = New S1RenderCanvas(PrintDocument)
            m_PrintDocument = PrintDocument

            SetPageHeaderFooter(CType(m_Canvas, S1RenderCanvas), _
              "Project Details||", _
              "Sample Page Footer|~~~[PageNo~~~] of ~~~[PageCount~~~]|", 0, _
              True, _
              True)


            ' We will print out the name of the project as a heading.
            Dim stlPara As Style

            stlPara = g_objOptions.Style(enSTYLES.PROJECT_INFORMATION, False)

            stlOutput = New RenderParagraph

            With stlOutput
                stlPara.FontBold = True
                .Style.Parent = stlPara
                .Style.AmbientParent = stlPara
                .Style.Spacing.Top = "2mm"
                .Style.Spacing.Bottom = "4mm"

                .Text = "Project Name: " & thisProject.Name
            End With

            m_Canvas.Children.Add(stlOutput)

            ' The calls run in the order the sections appear in the report: properties, then
            ' references, then line counts.
            OutputProjectProperties(thisProject)
            OutputProjectReferences(thisProject)
            OutputProjectLineCounts(thisProject)


            ' The canvas joins the document body only after all sections are on it.
            m_PrintDocument.Body.Children.Add(m_Canvas)

        Catch ex As Exception

            ShowError(ex, ThisProcedure)
        End Try
    End Sub 'OutputProjectDetails

End Class 'clsProjectDetails
