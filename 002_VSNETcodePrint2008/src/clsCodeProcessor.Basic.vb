' Renders Visual Basic source lines into a print preview document and walks a code model element
' line by line to feed them there. OutputCodeElement reads each line of the element through an
' EditPoint, skips hidden designer regions and collapsed outlines, records table-of-contents
' entries and dividers for declarations, and sends each line to the Basic or C#/J# statement
' renderer. OutputStatementBasic holds back leading comment lines until a code line arrives, then
' tokenizes the line, adjusts indent and connection-line state, prints the line number and appends
' each token in its style. SetStyle picks that style. State such as m_CurrentOutline,
' m_OutputDivider and the render indent level is set by one call and read by the next, so lines
' must be processed in source order. Option Compare Text makes this file's = and <> string
' comparisons case-insensitive.
Option Compare Text

Imports System.Drawing
Imports EnvDTE

Imports C1.C1Preview
Imports C1.C1Preview.Export
Imports S1PrintPreviewControl
Imports S1PrintPreviewControl.BasPrintPreviewMain

Imports VSNETcodePrint2008.Main



Partial Friend Class clsCodeProcessor
    Implements System.IDisposable

   


#Region "Class Interface methods & properties"





#End Region


#Region "Output"

    ''' <summary>
    ''' Renders one Basic line and is called once per line, in order. CurrentLineNumber keys the
    ''' outline and member lookups, Line is the text that is rendered, and statement is passed only
    ''' to the connection analyser. SkipLineNumber suppresses this line's number. When
    ''' CalledFromFlushComments is True, the comment-buffering step is skipped and the line is
    ''' rendered directly.
    ''' </summary>
    Friend Function OutputStatementBasic(ByVal CurrentLineNumber As Integer, ByVal Line As String, ByVal MemberKind As vsCMElement, ByVal statement As String, ByRef inHeader As Boolean, Optional ByVal SkipLineNumber As Boolean = False, Optional ByVal CalledFromFlushComments As Boolean = False) As Integer
        ' Static locals keep their values between calls. This flag is True while the previous line
        ' was buffered as a comment, so blank lines that follow a comment are buffered with it.
        Static m_bFirstFunctionComment As Boolean
        ' Set only when a line starting with a comment is dropped because comments are not
        ' printed.
        Static m_bCommentsOnly As Boolean
        Dim ProcName As String = ""
        Try

            g_objTrace.SetContext(COMPONENT_NAME, "OutputBasicStatement", "")

            ' Lets the UI run between lines, so the cancel flag checked below can change while
            ' printing.
            DoEvents()

            Dim l_connection As clsConnection = Nothing
            Dim l_codeLine As String = ""
            Dim l_character As String = ""

            Dim l_Token As TokenEntry = New TokenEntry

            Dim ro As RenderObject
            Dim Lines() As String
            Dim i As Integer

            Dim l_tokens As ArrayList = New ArrayList

            Dim l_outline As String = ""

            ro = Nothing

            If g_fCancelPrinting Then Exit Try

            'put line back together with original indent

            l_codeLine = ReplaceTabsWithSpaces(Line, g_objOptions.BasicTabSize, enSupportedLanguages.NONE)

            Dim l_trimmedLine As String = ""

            If CalledFromFlushComments = False Then

                l_trimmedLine = l_codeLine.Trim

                ' And binds tighter than Or, so this buffers any line starting with a quote, plus
                ' a blank line only when the line before was buffered. Example: a comment line, a
                ' blank line, then "Sub Foo()": the first two are buffered, and the third flushes
                ' them before it renders.
                If l_trimmedLine.StartsWith("'") Or m_bFirstFunctionComment = True And l_trimmedLine = "" Then

                    ' Each buffered entry joins the line number, member kind, language and text with
                    ' vbCr. The text comes last, so a reader that splits on vbCr finds it in the
                    ' fourth field.
                    m_Comments.Add(CStr(CurrentLineNumber) + vbCr + CStr(MemberKind) + vbCr + CStr(enSupportedLanguages.BASIC) + vbCr + l_codeLine)

                    m_bFirstFunctionComment = True

                    ' A buffered line produces no text and no line number in this call.
                    Exit Try
                End If
            End If


            ' Any non-comment line ends the comment run, so a later blank line is rendered
            ' normally.
            m_bFirstFunctionComment = False



            ' Buffered comments are flushed before this line's divider and text, so they come out
            ' above both. The check keeps a call made with CalledFromFlushComments from starting
            ' another flush.
            If CalledFromFlushComments = False Then FlushBufferedComments()

            ' A divider requested by OutputCodeElement for a declaration is drawn once, at the
            ' first rendered line, and then cleared.
            If m_OutputDivider <> enDividers.MIN Then
                RenderDividerLine(m_OutputDivider, m_CurrentIndentSpaces)
                m_OutputDivider = enDividers.MIN
            End If


            m_PrintingCodeLine = True

            Dim processedDrawConnection As Boolean = False

            m_LineNumberMargin = 0

            ' An empty line becomes a single vbCr so the parser receives a non-empty string.
            If Len(l_codeLine) = 0 Then l_codeLine = vbCr

            'reset outline
            If m_Outlines Is Nothing Then
                m_CurrentOutline = Nothing
            Else
                If m_Outlines.ContainsKey(CurrentLineNumber) Then
                    m_CurrentOutline = m_Outlines(CurrentLineNumber)
                Else
                    m_CurrentOutline = Nothing
                End If
            End If

            'get outline        
            If isLineOutputAsCollapsedOutline() = True Then
                l_outline = m_CurrentOutline.BannerText
                If l_outline.Equals("...") Then
                    l_outline = " ..."
                    l_codeLine = l_codeLine + " ..."
                    ParseStatementBasic(l_codeLine, l_tokens, inHeader)
                Else
                    l_codeLine = l_outline
                    l_Token.Value = l_codeLine
                    l_Token.Kind = TOKEN_KINDS.TOKEN_COLLAPSIBLE_TEXT
                    l_Token.inHeader = False
                    l_Token.inAttribute = False
                    l_tokens.Add(l_Token)
                    l_tokens.TrimToSize()
                End If
            Else
                ParseStatementBasic(l_codeLine, l_tokens, inHeader)
            End If

            'process comments
            If Not g_objOptions.General.PrintComments Then
                Dim l_index As Integer = -1

                Do
                    l_Token = getNextToken(l_tokens, l_index)
                    If l_Token.Kind <> TOKEN_KINDS.TOKEN_VISIBLE_WHITESPACE Then
                        If l_Token.Kind = TOKEN_KINDS.TOKEN_COMMENT Then
                            m_bCommentsOnly = True
                            Exit Try
                        End If
                        Exit Do
                    End If
                Loop
            End If


            If g_objDrawConnections IsNot Nothing Then
                If processedDrawConnection = False Then
                    If Not isLineOutputAsCollapsedOutline() Then
                        processedDrawConnection = True
                        ' Connection lines are analysed only for lines shown in full. A middle or
                        ' end keyword lowers the indent level before rendering so the line lines
                        ' up with its opener, and the EOL case raises it again after a start or
                        ' middle keyword. Example: If at level 0 leaves level 1; Else renders at 0
                        ' and leaves 1; End If renders at 0 and leaves 0.
                        m_RenderSourceCode.CurrentLineConnectionType = LineConnectionType.INDENTED_LINE
                        l_connection = g_objDrawConnections.AnalyseStatementBasic(m_Members.ContainsKey(CurrentLineNumber), statement, l_tokens, inHeader)
                        If l_connection IsNot Nothing Then
                            If l_connection.isStartKeyword Then
                                m_RenderSourceCode.CurrentLineConnectionType = LineConnectionType.START_LINE
                            ElseIf l_connection.isMiddleKeyword Then
                                m_RenderSourceCode.CurrentLineConnectionType = LineConnectionType.MIDDLE_LINE
                                m_RenderSourceCode.CurrentIndentLevel -= 1
                            ElseIf l_connection.isEndKeyword Then
                                m_RenderSourceCode.CurrentLineConnectionType = LineConnectionType.END_LINE
                                m_RenderSourceCode.CurrentIndentLevel -= 1
                            End If
                        End If
                    End If
                End If
            End If

            'reset line number if required
            If g_objOptions.LineNumbers.ResetOn = enResetLineNumber.RESET_LINE_NUMBER_START_OF_PROJECT_ITEM Then
                ' With numbering reset per project item, the running number simply follows the
                ' source line number.
                g_LineNumber = CurrentLineNumber
            End If

            ' Spaces are removed before the marker test, so spaced forms such as "< PageBreak >"
            ' also match. A line holding a page-break marker gets no line number here.
            Dim l_check As String = l_codeLine.Replace(" ", "")
            If Includes(l_check, "<PageBreak>") Or (Includes(l_check, "<NextPage>") Or Includes(l_check, "<NewPage>")) Then
            Else
                If Not SkipLineNumber Then
                    OutputLineNumber()
                End If
            End If

            Dim index As Integer = -1

            m_PreviousToken = Nothing
            ProcName = "Get next token"
            l_Token = getNextToken(l_tokens, index)

            ' The loop is left only at a TOKEN_EOL token, at a REM comment, or through an
            ' exception.
            Do

                l_character = l_Token.Value

                ' A token beginning with REM, in any case and after leading spaces, is styled as a
                ' comment and ends the line at once, skipping the TOKEN_EOL case below.
                If StartsWith(LTrim(UCase(l_character)), "REM ") Then

                    SetStyle(enSTYLES.COMMENT, inHeader, MemberKind)

                    ' Splitting on spaces sends the text to AppendText one word at a time, each
                    ' followed by a space, so even the last word gains a trailing space.
                    Lines = l_Token.Value.Split(" ")
                    For i = 0 To Lines.Length - 1
                        ro = AppendText(Lines(i) + " ")
                    Next


                    EndCodeText()

                    Exit Try
                End If


                Select Case l_Token.Kind
                    Case TOKEN_KINDS.TOKEN_EOL


                        ' m_PrintingCodeLine goes back to False only here, after the last token of
                        ' the line.
                        m_PrintingCodeLine = False
                        EndCodeText()
                        If l_connection IsNot Nothing Then
                            If l_connection.isStartKeyword Or l_connection.isMiddleKeyword Then
                                ' the next line will be indented if this statement begins an indented block
                                m_RenderSourceCode.CurrentIndentLevel += 1
                            End If
                        End If
                        Exit Do

                    Case TOKEN_KINDS.TOKEN_COLLAPSIBLE_TEXT
                        SetStyle(enSTYLES.OUTLINES, inHeader, MemberKind)
                        ro = AppendText(l_Token.Value)

                    Case TOKEN_KINDS.TOKEN_VISIBLE_WHITESPACE
                        ro = AppendText(l_Token.Value)

                    Case TOKEN_KINDS.TOKEN_HTML_TAG_DELIMITER_START, TOKEN_KINDS.TOKEN_HTML_TAG_DELIMITER_END
                        SetStyle(enSTYLES.TEXT, inHeader, MemberKind)
                        ro = AppendText(l_Token.Value)

                    Case TOKEN_KINDS.TOKEN_COMMENT

                        Dim comment As String = ""
                        Dim l_pageBreaksInComment As Boolean


                        comment = l_Token.Value

                        ' This is the same space-stripped marker test used for the whole line. A
                        ' comment holding a marker starts a new page and prints the line number
                        ' again there.
                        comment = Replace(comment, " ", "")

                        l_pageBreaksInComment = Includes(comment, "<PageBreak>") Or _
                                                  (Includes(comment, "<NextPage>") Or Includes(comment, "<NewPage>"))

                        If l_pageBreaksInComment Then
                            m_RenderSourceCode.NewPage()
                            OutputLineNumber()
                        End If

                        SetStyle(enSTYLES.COMMENT, inHeader, MemberKind)

                        If l_Token.Value <> "" Then
                            Lines = l_Token.Value.Split(" ")
                            For i = 0 To Lines.Length - 1
                                ro = AppendText(Lines(i) + " ")
                            Next

                        End If

                        ' An <Img SRC=...> tag in a comment adds a picture after the comment text.
                        ' Example: <Img SRC="a.bmp"> yields a.bmp once the quotes are stripped;
                        ' with a Bitmaps directory of Pics it becomes Pics\a.bmp, and with an
                        ' empty directory the name is used as given.
                        If Includes(l_Token.Value, "<Img") Then
                            Dim l_filename As String = ""
                            Dim l_vals As String = After(l_Token.Value, "<Img ")
                            l_filename = Before(After(l_vals, "SRC="), ">")
                            If StartsWith(l_filename, Chr(34)) Then
                                l_filename = After(l_filename, Chr(34))
                            End If
                            If EndsWith(l_filename, Chr(34)) Then
                                l_filename = Before(l_filename, Chr(34))
                            End If

                            If g_objOptions.Bitmaps.Directory.EndsWith("\") Then
                                l_filename = g_objOptions.Bitmaps.Directory + l_filename
                            Else
                                If g_objOptions.Bitmaps.Directory <> "" Then
                                    l_filename = g_objOptions.Bitmaps.Directory + "\" + l_filename
                                End If
                            End If

                            ' A file that does not exist is skipped with no output. Pending source
                            ' text is flushed first, so text written so far is output before the
                            ' picture is added to the canvas.
                            If IO.File.Exists(l_filename) Then

                                m_RenderSourceCode.Flush()

                                With m_RenderCanvas
                                    Dim l_renderArea As New RenderArea
                                    Dim l_renderImage As New RenderImage

                                    l_renderImage.Image = Image.FromFile(l_filename)
                                    ' Alignment values other than these three leave the image's
                                    ' default flow alignment.
                                    Select Case g_objOptions.Bitmaps.Alignment
                                        Case enFormBitmapsAlignments.ALIGN_CENTER
                                            l_renderImage.Style.FlowAlign = FlowAlignEnum.Center
                                        Case enFormBitmapsAlignments.ALIGN_LEFT
                                            l_renderImage.Style.FlowAlign = FlowAlignEnum.Near
                                        Case enFormBitmapsAlignments.ALIGN_RIGHT
                                            l_renderImage.Style.FlowAlign = FlowAlignEnum.Far
                                    End Select

                                    l_renderArea.Children.Add(l_renderImage)
                                    .Children.Add(l_renderArea)
                                End With
                            End If
                        End If

                    Case TOKEN_KINDS.TOKEN_STRING
                        SetStyle(enSTYLES.STRING, inHeader, MemberKind)

                        Lines = l_Token.Value.Split(" ")
                        For i = 0 To Lines.Length - 1
                            ro = AppendText(Lines(i) + " ")
                        Next

                    Case TOKEN_KINDS.TOKEN_NUMBER
                        SetStyle(enSTYLES.NUMBER, inHeader, MemberKind)
                        ro = AppendText(l_Token.Value)

                    Case TOKEN_KINDS.TOKEN_KEYWORD

                        ' A keyword directly after "." or "!" is a member access, so it is styled
                        ' as an identifier. Words the keyword table does not list as Basic
                        ' keywords are styled the same way.
                        If g_objKeywords.isKeyword(l_Token.Value, enSupportedLanguages.BASIC) And _
                                m_PreviousToken.Value <> "." And _
                                m_PreviousToken.Value <> "!" Then
                            SetStyle(enSTYLES.KEYWORD, inHeader, MemberKind)
                        Else
                            SetStyle(enSTYLES.IDENTIFIER, inHeader, MemberKind)
                        End If

                        ro = AppendText(l_Token.Value)
                        ' Only keywords and identifiers are recorded in m_objIndex with their
                        ' rendered object; strings, numbers, operators and comments are not.
                        m_objIndex.Add(l_Token.Value, ro)


                    Case TOKEN_KINDS.TOKEN_IDENTIFIER
                        SetStyle(enSTYLES.IDENTIFIER, inHeader, MemberKind)
                        ro = AppendText(l_Token.Value)
                        m_objIndex.Add(l_Token.Value, ro)

                    Case TOKEN_KINDS.TOKEN_OPERATOR
                        SetStyle(enSTYLES.TEXT, inHeader, MemberKind)
                        ro = AppendText(l_Token.Value)


                    Case TOKEN_KINDS.TOKEN_TEXT

                        SetStyle(enSTYLES.TEXT, inHeader, MemberKind)
                        ro = AppendText(l_Token.Value)

                    ' Any other token kind gets the identifier style, and an empty value is not
                    ' appended.
                    Case Else

                        SetStyle(enSTYLES.IDENTIFIER, inHeader, MemberKind)
                        If l_Token.Value <> "" Then
                            ro = AppendText(l_Token.Value)
                        End If

                End Select

                ProcName = "Get next token"
                l_Token = getNextToken(l_tokens, index)
            Loop

        Catch ex As Exception
            ShowError(ex, ProcName)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The chosen style depends only on StyleFor. Its enum name, such as KEYWORD, is the key into
    ''' the options' Styles collection, and the result is stored in m_CurrentStyle, which stays in
    ''' force until the next call.
    ''' </summary>
    Friend Sub SetStyle(ByVal StyleFor As enSTYLES, ByVal Header As Boolean, ByVal Kind As vsCMElement)
        Dim ProcName As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "SetStyle", "")
            Dim pageStyle As Style
            pageStyle = CType(g_objOptions.Styles.Item(StyleFor.ToString), Style)
            m_CurrentStyle = pageStyle
        Catch ex As Exception
            ShowError(ex, ProcName)
        End Try
    End Sub


    Friend Sub OutputCodeElement(ByVal CodeElement As CodeElement, ByRef StartFromLine As Integer, Optional ByVal OutputFunctionComments As Boolean = False)

        Dim ProcName As String = ""

        Try

            g_objTrace.SetContext(COMPONENT_NAME, "OutputCodeElement", "")

            Dim l_codeLine As String = ""
            Dim l_functionBodyStartLine As Integer
            Dim l_functionBodyEndLine As Integer

            ' The current item, project and solution globals are set before any line is rendered;
            ' the language checks below read g_CurrentProjectItem.
            g_CurrentProjectItem = CodeElement.ProjectItem
            g_CurrentProject = g_CurrentProjectItem.ContainingProject
            g_CurrentSolution = g_CurrentProject.DTE.Solution

            Dim firstCodeLine As Integer
            Dim codeEditPoint As EditPoint = CodeElement.StartPoint.CreateEditPoint
            Dim outputFunctionBody As Boolean
            Dim inAttribute As Boolean
            Dim uFunctionKind As vsCMElement

            g_CurrentCodeElement = CodeElement

            g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

            ' The divider request starts clear for each element. A function element may request
            ' the procedure divider just below.
            m_OutputDivider = enDividers.MIN

            ChabiOks()


            Dim l_versionarray() As String


            ' When any language is registered, the registered version must equal a word built by
            ' MakeWord from the second part of the product version and the number after "version "
            ' in the first part. On a mismatch, every language flag is cleared.
            If g_RegisteredLanguages.ASP Or g_RegisteredLanguages.Basic Or g_RegisteredLanguages.CSharp Or g_RegisteredLanguages.CSS Or g_RegisteredLanguages.JSharp Then

                l_versionarray = g_ProductVersion.Split(".")

                If m_RegisteredVersion <> MakeWord(CByte(l_versionarray(1)), CByte(After(l_versionarray(0), "version "))) Then
                    g_RegisteredLanguages.Basic = False
                    g_RegisteredLanguages.CSharp = False
                    g_RegisteredLanguages.JSharp = False
                    g_RegisteredLanguages.ASP = False
                    g_RegisteredLanguages.CSS = False
                End If
            End If

            With m_PrintDocument

                'get startline
                If StartFromLine > 0 And CodeElement.StartPoint.Line > 1 Then
                    firstCodeLine = StartFromLine
                Else
                    firstCodeLine = CodeElement.StartPoint.Line
                End If

                'Output divider if necessary
                Select Case CodeElement.Kind
                    Case vsCMElement.vsCMElementFunction
                        If g_objOptions.Dividers(enDividers.PROCEDURES).Kind = enDividerKind.DIVIDER_LINE Then
                            m_OutputDivider = enDividers.PROCEDURES
                        End If
                End Select

                'Is this the right version of VS.NET
                If g_objDTE.Version.StartsWith(Before(After(g_ProductVersion, "Version "), ".")) = False Then
                    m_IncorrectVersion = True
                End If


                ' Set before the loop, so the caller's next start line is correct even when
                ' printing is cancelled part way.
                StartFromLine = CodeElement.EndPoint.Line + 1

                ' The loop variable is also advanced inside the body for generated regions,
                ' declaration header lines and collapsed outlines. The For then continues after
                ' the last line consumed.
                For l_lineNumber As Integer = firstCodeLine To CodeElement.EndPoint.Line

                    ' Exit If user pressed ESC key

                    If g_fCancelPrinting Then Exit For

                    'reset outline
                    If m_Outlines Is Nothing Then
                        m_CurrentOutline = Nothing
                    Else
                        If m_Outlines.ContainsKey(l_lineNumber) Then
                            m_CurrentOutline = CType(m_Outlines(l_lineNumber), OutlinesSupport.Outline)
                        Else
                            m_CurrentOutline = Nothing
                        End If
                    End If

                    l_codeLine = getSourceCodeLine(codeEditPoint, l_lineNumber)
                    l_codeLine = NormaliseSourceCode(l_codeLine)
                    codeEditPoint.MoveToLineAndOffset(l_lineNumber, 1)

                    ' With generated code hidden, a designer region is skipped through its #End
                    ' Region line. g_LineNumber is still advanced for the hidden lines so later
                    ' numbers follow the source, and l_codeLine ends holding the line after #End
                    ' Region.
                    If Not g_objOptions.General.PrintGeneratedCode Then
                        Dim trimmed As String = l_codeLine.Trim.ToLower
                        If trimmed.StartsWith("#region "" windows form designer generated code """) Or trimmed.StartsWith("#region windows form designer generated code") Then
                            g_LineNumber += 1
                            Do
                                l_codeLine = getSourceCodeLine(codeEditPoint, l_lineNumber)
                                trimmed = l_codeLine.Trim.ToLower
                                If trimmed.StartsWith("#end region") Or trimmed.StartsWith("#endregion") Then
                                    l_lineNumber += 1
                                    codeEditPoint.MoveToLineAndOffset(l_lineNumber, 1)
                                    l_codeLine = getSourceCodeLine(codeEditPoint, l_lineNumber)
                                    Exit Do
                                Else
                                    l_lineNumber += 1
                                    g_LineNumber += 1
                                End If
                            Loop
                        End If
                    End If

                    ' -1 keeps the header loop below from running for a line that is not a
                    ' declaration.
                    l_functionBodyStartLine = -1

                    Dim member As CodeElementMember
                    ' m_Members is keyed by a declaration's line number. uFunctionKind is assigned
                    ' only here, so it keeps the last declaration's kind for the lines that
                    ' follow.
                    If m_Members.ContainsKey(l_lineNumber) Then
                        member = CType(m_Members(l_lineNumber), CodeElementMember)
                        uFunctionKind = member.Kind
                        Select Case member.Kind
                            Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementModule, _
                                 vsCMElement.vsCMElementNamespace, vsCMElement.vsCMElementDelegate, vsCMElement.vsCMElementProperty
                                outputFunctionBody = True
                                l_functionBodyStartLine = member.BodyStartLine
                                l_functionBodyEndLine = member.EndLine
                        End Select

                        Dim c As CodeElement = CodeElement
                        codeEditPoint.MoveToLineAndOffset(l_lineNumber, 1)
                        If Not c Is Nothing Then

                            ' Each declaration gets a table-of-contents entry keyed by its path
                            ' and anchored to the last rendered object. Before anything has been
                            ' rendered, an AppendText call with no arguments supplies the anchor.
                            Dim toc As New tocEntry
                            With toc
                                .Kind = member.CodeElement.Kind
                                .KindName = member.CodeElement.Kind.ToString
                                .Name = member.CodeElement.Name
                                .Path = member.Path
                                If isBasicProjectItem(g_CurrentProjectItem) Then
                                    m_RenderSourceCode.IndentSize = g_objOptions.BasicIndentSize
                                ElseIf isCSharpProjectItem(g_CurrentProjectItem) Then
                                    m_RenderSourceCode.IndentSize = g_objOptions.CSharpIndentSize
                                ElseIf isJSharpProjectItem(g_CurrentProjectItem) Then
                                    m_RenderSourceCode.IndentSize = g_objOptions.JSharpIndentSize
                                End If

                                If m_RenderSourceCode.LastRenderedObject Is Nothing Then
                                    .RenderedObject = m_RenderSourceCode.AppendText
                                Else
                                    .RenderedObject = m_RenderSourceCode.LastRenderedObject
                                End If
                            End With
                            m_objTOC.Add(toc.Path, toc, False)
                            Select Case uFunctionKind
                                Case vsCMElement.vsCMElementNamespace
                                    If g_objOptions.Dividers(enDividers.NAMESPACES).Kind = enDividerKind.DIVIDER_LINE Then
                                        m_OutputDivider = enDividers.NAMESPACES
                                    End If
                                Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                                    If g_objOptions.Dividers(enDividers.CLASS_MODULES).Kind = enDividerKind.DIVIDER_LINE Then
                                        m_OutputDivider = enDividers.CLASS_MODULES
                                    End If
                                Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementProperty
                                    If g_objOptions.LineNumbers.Reset Then
                                        If g_objOptions.LineNumbers.ResetOn = enResetLineNumber.RESET_LINE_NUMBER_START_OF_PROCEDURE Then
                                            g_LineNumber = 1
                                            m_RenderSourceCode.LineNumber = g_LineNumber
                                        End If
                                    End If
                                    Select Case uFunctionKind
                                        Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementProperty

                                            g_MemberLineCount = 1

                                            m_fProgress.StartProgress(enProgressMeter.pmMEMBER, l_functionBodyEndLine - l_functionBodyStartLine + 2, member.MemberName)

                                            If g_objOptions.General.KeepProcLinesTogether Then

                                            End If
                                    End Select

                                    ' The procedure divider setting chooses between a divider line
                                    ' drawn at the next rendered line and starting the current
                                    ' text on a new page.
                                    Select Case g_objOptions.Dividers(enDividers.PROCEDURES).Kind
                                        Case enDividerKind.DIVIDER_LINE
                                            m_OutputDivider = enDividers.PROCEDURES
                                        Case enDividerKind.DIVIDER_NEW_PAGE
                                            m_RenderSourceCode.StartCurrentTextOnNewPage()
                                    End Select
                            End Select
                        End If
                    Else
                        ' A non-declaration line turns outputFunctionBody off for every language
                        ' except C#, which keeps the value left by the previous line.
                        If isCSharpProjectItem(g_CurrentProjectItem) Then

                        Else
                            outputFunctionBody = False
                        End If

                    End If

                    If isBasicProjectItem(g_CurrentProjectItem) Then
                        m_RenderSourceCode.IndentSize = g_objOptions.BasicIndentSize
                        If outputFunctionBody Then
                            ' outputFunctionBody is passed ByRef as inHeader, so any change the
                            ' callee makes carries into the next lines and calls.
                            OutputStatementBasic(l_lineNumber, l_codeLine, uFunctionKind, l_codeLine, outputFunctionBody, False)
                            If m_CurrentOutline Is Nothing Then
                                While l_lineNumber + 1 < l_functionBodyStartLine
                                    l_lineNumber += 1

                                    l_codeLine = getSourceCodeLine(codeEditPoint, l_lineNumber)
                                    l_codeLine = NormaliseSourceCode(l_codeLine)

                                    ' This ends as the number of leading spaces plus one, because
                                    ' Mid is 1-based: "    X" gives 5. The value positions any
                                    ' procedure divider drawn for these lines.
                                    m_CurrentIndentSpaces = 1
                                    While Mid(l_codeLine, m_CurrentIndentSpaces, 1) = " " And l_codeLine.Length > 0
                                        m_CurrentIndentSpaces += 1
                                    End While

                                    If m_OutputDivider = enDividers.PROCEDURES Then
                                        RenderDividerLine(enDividers.PROCEDURES, m_CurrentIndentSpaces)
                                    End If

                                    OutputStatementBasic(l_lineNumber, l_codeLine, uFunctionKind, l_codeLine, outputFunctionBody, False)

                                End While
                            End If
                        Else
                            l_codeLine = getSourceCodeLine(codeEditPoint, l_lineNumber)
                            l_codeLine = NormaliseSourceCode(l_codeLine)
                            OutputStatementBasic(l_lineNumber, l_codeLine, uFunctionKind, l_codeLine, outputFunctionBody, False)
                        End If
                    ElseIf isCSharpProjectItem(g_CurrentProjectItem) Then
                        m_RenderSourceCode.IndentSize = g_objOptions.CSharpIndentSize
                        l_codeLine = getSourceCodeLine(codeEditPoint, l_lineNumber)
                        l_codeLine = NormaliseSourceCode(l_codeLine)
                        OutputStatementSharp(enSupportedLanguages.CSHARP, l_lineNumber, l_codeLine, uFunctionKind, l_codeLine, outputFunctionBody, inAttribute, False, False)
                    ElseIf isJSharpProjectItem(g_CurrentProjectItem) Then
                        m_RenderSourceCode.IndentSize = g_objOptions.JSharpIndentSize
                        l_codeLine = getSourceCodeLine(codeEditPoint, l_lineNumber)
                        l_codeLine = NormaliseSourceCode(l_codeLine)
                        OutputStatementSharp(enSupportedLanguages.JSHARP, l_lineNumber, l_codeLine, uFunctionKind, l_codeLine, outputFunctionBody, inAttribute, False, False)
                    End If

                    'is this line the start of an outline
                    If isLineOutputAsCollapsedOutline() = True Then
                        While l_lineNumber < m_CurrentOutline.EndLine

                            l_lineNumber += 1

                            g_LineNumber += 1

                        End While
                    End If

                    If g_fCancelPrinting Then Exit For
                Next
            End With

            ' The member progress meter is closed here only when the element itself is a function
            ' or property.
            If TypeOf CodeElement Is CodeFunction Or TypeOf CodeElement Is CodeProperty Then
                m_fProgress.EndProgress(enProgressMeter.pmMEMBER)
            End If

        Catch ex As Exception
            ShowError(ex, ProcName)
        End Try
    End Sub


#End Region


End Class
