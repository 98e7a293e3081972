' Prepares a source-code print job and renders ASP/HTML project items into it, as part of
' clsCodeProcessor. Initialise stores the print document, canvas and source-code renderer and
' styles the renderer from g_objOptions. InitialisePrinter applies printer, paper, margin and
' orientation settings to a print document. OutputProjectItemASP loads an item's text, rewrites
' ASP delimiters, splits it into lines and passes each one to OutputHTML. Initialise must run
' before OutputProjectItemASP, which draws through the m_RenderSourceCode and m_RenderCanvas
' fields it sets. Option Compare Text makes the string comparisons below case-insensitive, so a
' margin unit of "IN" counts the same as "in".
Option Compare Text

Imports VSNETcodePrint2008.Main
Imports OutlinesSupport
Imports S1PrintPreviewControl
Imports HTMLParser
Imports C1.C1Preview
Imports EnvDTE

Partial Friend Class clsCodeProcessor
    Implements System.IDisposable

#Region "properties..."

    ' m_PrintDocument is set in Initialise

#End Region

    ''' <summary>
    ''' Adds to LineCount the counts of ndx and every node beneath it, depth first, skipping any
    ''' count of -1. The caller must zero LineCount first. Children pass their Tag as a NodeTag, so
    ''' each Tag in the subtree must hold one. Example: root 10, child -1, grandchild 5 adds 15.
    ''' </summary>
    Friend Sub getTotalLineCountOfChildNodes(ByVal ndx As TreeNode, ByVal ndxTag As NodeTag, ByRef LineCount As Integer)
        Dim child As TreeNode

        If Not (ndxTag.LineCount = -1) Then
            LineCount = LineCount + ndxTag.LineCount
        End If
        For Each child In ndx.Nodes
            Call getTotalLineCountOfChildNodes(child, child.Tag, LineCount)
        Next child
    End Sub

    ''' <summary>
    ''' Must run before OutputProjectItemASP. Images(0) and Images(1) of the preview control become
    ''' the line-continuation and outline markers.
    ''' </summary>
    Public Sub Initialise(ByVal doc As S1PrintDocument, ByVal PrintPreviewControl As S1PrintPreviewControl.S1PrintPreviewControl, ByVal RenderSourceCodeCanvas As S1RenderCanvas, ByVal RenderSourceCode As S1RenderSourceCode)

        Dim l_deStyle As Style
        m_PrintDocument = doc

        m_RenderCanvas = RenderSourceCodeCanvas
        m_RenderSourceCode = RenderSourceCode

        With m_RenderSourceCode
            .LineContinuationMarkerImage = PrintPreviewControl.Images(0)
            .OutlineMarkerImage = PrintPreviewControl.Images(1)

            l_deStyle = g_objOptions.Style(enSTYLES.LINE_NUMBERS, False)

            .OutputLineNumbers = g_objOptions.LineNumbers.Required

            .LineNumberIncrement = g_objOptions.LineNumbers.LineStep

            ' Setting both Parent and AmbientParent makes line numbers take the configured
            ' LINE_NUMBERS style.
            .LineNumberStyle.Parent = l_deStyle
            .LineNumberStyle.AmbientParent = l_deStyle

            .DrawConnectingLines = g_objOptions.General.PrintConnections
            ' Connecting lines keep their configured colour only when the printer is in colour
            ' mode; otherwise they print black.
            .ConnectingLinesColor = IIf(g_objOptions.Printer.ColorMode, g_objOptions.Lines.Color, Color.Black)
            .ConnectingLinesThickness = g_objOptions.Lines.Thickness

            ' Indent level zero and ResetLineNumber make the next rendered item start numbering
            ' afresh.
            .CurrentIndentLevel = 0
            .ResetLineNumber = True
        End With
    End Sub

    ''' <summary>
    ''' Each setting has its own Try, so one bad option falls back to its default without stopping
    ''' the rest: printer "Display ", A3 paper, or a 1440-twip (one inch) margin.
    ''' </summary>
    Friend Sub InitialisePrinter(ByVal PrintDocument As S1PrintDocument)
        Dim strMethodName As String
        Dim strMeasureSystem As String
        strMethodName = ""
        Try
            Call g_objTrace.SetContext(COMPONENT_NAME, "InitialisePrinter")

            With PrintDocument
                ' Get printer settings
                g_objTrace.LogTrace("Device = " & Trim$(g_objOptions.Printer.Device))
                Try
                    .Printer = Trim$(g_objOptions.Printer.Device)
                Catch oEx As Exception
                    .Printer = "Display "
                End Try

                g_objTrace.LogTrace("PaperSize = " & CStr(g_objOptions.Printer.PaperSize))
                Try
                    .PaperKind = g_objOptions.Printer.PaperSize
                Catch oEx As Exception
                    .PaperKind = Printing.PaperKind.A3
                End Try

                strMeasureSystem = g_objOptions.PageLayout.Margins.MeasuringSystem

                g_objTrace.LogTrace("MarginTop = " & CStr(g_objOptions.PageLayout.Margins.Top) & strMeasureSystem)
                Try
                    ' Any unit other than "in" is treated as centimetres. For example, Top = 2.5
                    ' with "cm" gives a 2.5 cm top margin.
                    If ( strMeasureSystem = "in" ) Then
                        .MarginTop = New C1.C1Preview.Unit(CDbl(g_objOptions.PageLayout.Margins.Top), UnitTypeEnum.Inch)
                    Else
                        .MarginTop = New C1.C1Preview.Unit(CDbl(g_objOptions.PageLayout.Margins.Top), UnitTypeEnum.Cm)
                    End If
                Catch oEx As Exception
                    .MarginTop = New C1.C1Preview.Unit(1440, UnitTypeEnum.Twip)
                End Try

                g_objTrace.LogTrace("MarginBottom = " & CStr(g_objOptions.PageLayout.Margins.Bottom) & strMeasureSystem)
                Try
                    If ( strMeasureSystem = "in" ) Then
                        .MarginBottom = New C1.C1Preview.Unit(CDbl(g_objOptions.PageLayout.Margins.Bottom), UnitTypeEnum.Inch)
                    Else
                        .MarginBottom = New C1.C1Preview.Unit(CDbl(g_objOptions.PageLayout.Margins.Bottom), UnitTypeEnum.Cm)
                    End If
                Catch oEx As Exception
                    .MarginBottom = New C1.C1Preview.Unit(1440, UnitTypeEnum.Twip)
                End Try

                g_objTrace.LogTrace("MarginLeft = " & CStr(g_objOptions.PageLayout.Margins.Left) & strMeasureSystem)
                Try
                    If ( strMeasureSystem = "in" ) Then
                        .MarginLeft = New C1.C1Preview.Unit(CDbl(g_objOptions.PageLayout.Margins.Left), UnitTypeEnum.Inch)
                    Else
                        .MarginLeft = New C1.C1Preview.Unit(CDbl(g_objOptions.PageLayout.Margins.Left), UnitTypeEnum.Cm)
                    End If
                Catch oEx As Exception
                    .MarginLeft = New C1.C1Preview.Unit(1440, UnitTypeEnum.Twip)
                End Try

                g_objTrace.LogTrace("MarginRight = " & CStr(g_objOptions.PageLayout.Margins.Right) & strMeasureSystem)
                Try
                    If ( strMeasureSystem = "in" ) Then
                        .MarginRight = New C1.C1Preview.Unit(CDbl(g_objOptions.PageLayout.Margins.Right), UnitTypeEnum.Inch)
                    Else
                        .MarginRight = New C1.C1Preview.Unit(CDbl(g_objOptions.PageLayout.Margins.Right), UnitTypeEnum.Cm)
                    End If
                Catch oEx As Exception
                    .MarginRight = New C1.C1Preview.Unit(1440, UnitTypeEnum.Twip)
                End Try

                g_objTrace.LogTrace("Orientation = " & CStr(g_objOptions.PageLayout.Orientation))
                ' Landscape is set only for orLandscape; every other orientation value prints
                ' portrait.
                .Landscape = (g_objOptions.PageLayout.Orientation = PageOrientationSettings.orLandscape)
                g_objTrace.LogTrace("Printer initialised")
            End With

        Catch oEx As System.ArithmeticException
            Return
        Catch oEx As Exception
            ShowError(oEx, strMethodName)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for a trimmed label made of a letter, then letters, digits or underscores, up
    ''' to a colon, and not a BASIC keyword. If an exception occurs, the result is never assigned,
    ''' so False is returned.
    ''' </summary>
    Public Function IsBasicLabel(ByVal Label As String) As Boolean
        Dim strMethodName As String = ""
        Dim first_char As String
        Dim remainder As String
        Dim bIsBasicLabel As Boolean

        Try
            Call g_objTrace.SetContext(COMPONENT_NAME, "IsBasicLabel", "")

            first_char = ""
            remainder = ""

            ' Start by assuming true
            bIsBasicLabel = True

            remainder = Trim$(Label)
            ' BEWARE : A basic label cannot be the same as any keyword - so we need to check for this
            If g_objKeywords.isKeyword(Before(remainder, ":"), enSupportedLanguages.BASIC) Then
                bIsBasicLabel = False
            Else

                ' A basic label must start with A-Z or a-z and end with a colon
                If Len(remainder) < 2 Then
                    bIsBasicLabel = False
                Else
                    first_char = Mid$(remainder, 1, 1)
                    Select Case first_char
                        Case "a" To "z", "A" To "Z"
                            If (EndsWith(remainder, ":")) Then
                                bIsBasicLabel = True
                                first_char = ""
                                ' Walks the label one character at a time by dropping the first
                                ' character. "Loop1:" strips L, o, o, p and 1, then meets ":" and
                                ' stays True. "Loop 1:" reaches the space and becomes False. The
                                ' loop always ends, because the text ends with a colon.
                                Do
                                    first_char = Mid$(remainder, 1, 1)
                                    Select Case first_char
                                        Case "a" To "z", "A" To "Z", "0" To "9", "_"
                                            remainder = Mid$(remainder, 2)
                                        Case ":"
                                            Exit Do
                                        Case Else
                                            bIsBasicLabel = False
                                            Exit Do
                                    End Select
                                Loop
                            Else
                                bIsBasicLabel = False
                            End If

                        Case Else
                            bIsBasicLabel = False
                    End Select
                End If
            End If

            IsBasicLabel = bIsBasicLabel
        Catch oEx As Exception
            ShowError(oEx, strMethodName)
        End Try

    End Function

    ''' <summary>
    ''' True only when there is a current outline, that outline is collapsed, and the option to
    ''' print code inside closed outlines is off. Callers use it to decide whether a line is shown.
    ''' </summary>
    Public Function isLineOutputAsCollapsedOutline() As Boolean
        isLineOutputAsCollapsedOutline = False

        If (m_CurrentOutline IsNot Nothing) Then
            If m_CurrentOutline.IsCollapsed And Not g_objOptions.General.OutputCodeInClosedOutlines Then
                isLineOutputAsCollapsedOutline = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Progress is shown and g_ProjectItemCount is advanced even when ProjectItem is Nothing.
    ''' Nothing is rendered in that case, and nothing is rendered when no Document can be obtained.
    ''' </summary>
    Friend Sub OutputProjectItemASP(ByVal ProjectItem As EnvDTE.ProjectItem)

        ' Outputs the source code for the specified ProjectItem within the current project
        Dim strMember As String = ""

        Dim bIsKeyword As Boolean

        Dim strFileName As String
        Dim lngPos As Integer

        Dim tmpWindow As EnvDTE.Window
        Dim HTML_ParsingContext As Parser
        Dim vLines() As String
        Dim vVersion() As String
        Dim strTag As String
        Dim InASPServerTag As Parser.ParseStatus

        Dim collTasks As ArrayList
        Dim dteDocument As TextDocument
        Dim dteEditPoint As EditPoint
        Dim dteStartPoint As EditPoint

        Dim ProjectItemOpened As Boolean
        Dim strDocumentText As String

        Try

            Call g_objTrace.SetContext(COMPONENT_NAME, "OutputASPProjectItem", "")

            strFileName = ""
            strDocumentText = ""

            collTasks = New ArrayList

            Call g_objTrace.SetContext(COMPONENT_NAME, "OutputASPProjectItem", "")

            g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE     ' Printing code - not collecting tasks
            g_ProjectItemLineCount = 1


            m_fProgress.ShowProgress(enProgressMeter.pmPROJECT, g_ProjectItemCount, "")
            g_ProjectItemCount = g_ProjectItemCount + 1

            If ProjectItem Is Nothing Then
                g_objTrace.LogTrace("ProjectItem is nothing")
            Else

                ProjectItemOpened = False

                strTag = ""
                ' Any window opened here is recorded in m_WindowsOpenedByAddIn. A failure to open
                ' is ignored, and the Document check below then skips the item.
                If ProjectItem.Document Is Nothing Then
                    ' Open the ProjectItem in the editor so that we can access the text document object for the ProjectItem
                    Try
                        tmpWindow = ProjectItem.Open(EnvDTE.Constants.vsViewKindPrimary)
                        Call m_WindowsOpenedByAddIn.Add(tmpWindow)
                    Catch oEx As Exception
                    End Try
                End If

                If (ProjectItem.Document IsNot Nothing) Then

                    ' Set current context
                    g_CurrentProjectItem = ProjectItem
                    g_CurrentProject = g_CurrentProjectItem.ContainingProject
                    g_CurrentSolution = CType(g_CurrentProject.DTE, EnvDTE.DTE).Solution

                    g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE     ' Printing code - not collecting tasks
                    g_Prompted = False
                    g_ScriptMarkerLineNumber = 0                                 ' always reset
                    g_BeginningOfLine = True


                    g_CurrentFileName = strFileName
                    g_CurrentScriptingLanguage = enSupportedLanguages.HTML
                    g_CurrentScriptType = enScriptTypes.CLIENT_SIDE_SCRIPT

                    bIsKeyword = False
                    Try

                        dteDocument = CType(ProjectItem.Document.Object("TextDocument"), TextDocument)

                        ' The names are swapped: dteEditPoint is moved to the start and
                        ' dteStartPoint to the end. GetLines takes an exclusive end line, so
                        ' adding 1 includes the last line.
                        dteEditPoint = dteDocument.EndPoint.CreateEditPoint
                        dteStartPoint = dteDocument.StartPoint.CreateEditPoint


                        dteEditPoint.StartOfDocument()
                        dteStartPoint.EndOfDocument()
                        ' strMember records the GetLines call so that ShowError can name it if
                        ' this step fails.
                        strMember = "getLines(1," & CStr(dteStartPoint.Line) & ")"

                        strDocumentText = dteEditPoint.GetLines(1, dteStartPoint.Line + 1)
                    Catch
                        ' code view is not currently open for the project item
                        ' We just open the file and read all of its contents and then process the lines in the file :(
                        Dim sr As System.IO.StreamReader

                        ' FileNames is 1-based in EnvDTE, so index 1 is the item's first file on
                        ' disk.
                        strFileName = ProjectItem.FileNames(1)
                        sr = System.IO.File.OpenText(strFileName)
                        strDocumentText = sr.ReadToEnd

                        ' Close the stream 
                        sr.Close()
                    End Try


                    HTML_ParsingContext = New Parser

                    ' replace things like the following: <% Response.Write("some text and <more text> and </more-text>") %>
                    strDocumentText = strDocumentText.Replace("<%", "<jscript>").Replace("%>", "</jscript>")
                    ' CRLF is folded to CR before splitting on CR, so each source line becomes
                    ' exactly one array entry.
                    strDocumentText = HTML_ParsingContext.PreprocessScript(strDocumentText.Replace(Chr(13) & Chr(10), Chr(13)), "script")                         ' this is to cope with client-side script that contains HTML/XML in strings !!!!!
                    strDocumentText = HTML_ParsingContext.PreprocessScript(strDocumentText.Replace(Chr(13) & Chr(10), Chr(13)), "scriptmanager")                         ' this is to cope with <asp:ScriptManager
                    strDocumentText = HTML_ParsingContext.PreprocessScript(strDocumentText, "jscript")                                                 ' and this one is to cope with <jscript> tags !!!
                    vLines = strDocumentText.Split(Chr(13))


                    m_PrintingCodeLine = True
                    strTag = ""

                    ChabiOks()
                    ' If any of the five language flags is set and m_RegisteredVersion differs
                    ' from MakeWord applied to the first two dot-separated parts of
                    ' g_ProductVersion, all five flags are cleared.
                    If g_RegisteredLanguages.ASP Or g_RegisteredLanguages.Basic Or g_RegisteredLanguages.CSharp Or g_RegisteredLanguages.CSS Or g_RegisteredLanguages.JSharp Then
                        vVersion = g_ProductVersion.Split(".")
                        If m_RegisteredVersion <> MakeWord(vVersion(1), After(vVersion(0), "version ")) Then
                            g_RegisteredLanguages.Basic = False
                            g_RegisteredLanguages.CSharp = False
                            g_RegisteredLanguages.JSharp = False
                            g_RegisteredLanguages.ASP = False
                            g_RegisteredLanguages.CSS = False
                        End If
                    End If
                    m_fProgress.Show()
                    m_fProgress.setProjectItemName = ProjectItem.Name
                    ' The member meter runs from zero to the number of lines and is advanced once
                    ' per line in the loop below.
                    m_fProgress.StartProgress(enProgressMeter.pmMEMBER, vLines.Length, ProjectItem.Name)

                    InASPServerTag = Nothing
                    ' HTML uses its own configured indent size, and the header and footer are set
                    ' before any line is drawn.
                    m_RenderSourceCode.IndentSize = g_objOptions.HTMLIndentSize

                    SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

                    ' The same InASPServerTag and strTag variables are passed for every line and
                    ' are not reset between lines, so any state OutputHTML leaves in them reaches
                    ' the next line.
                    For lngPos = 0 To vLines.Length - 1

                        m_fProgress.ShowProgress(enProgressMeter.pmMEMBER, lngPos, "")

                        OutputHTML(vLines(lngPos), InASPServerTag, strTag, False)

                    Next lngPos
                    m_fProgress.EndProgress(enProgressMeter.pmMEMBER)
                End If

            End If

            ' Both of these are reset only on success. An exception skips to ShowError and leaves
            ' m_PrintingCodeLine as it was.
            m_PrintingCodeLine = False
            HTML_ParsingContext = Nothing

        Catch oEx As Exception            ' and display something
            ShowError(oEx, strMember)
        End Try
    End Sub

End Class
