Option Compare Text
Option Strict Off
Option Explicit On

Imports VSLangProj
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.IO
Imports C1.C1Preview
Imports S1PrintPreviewControl.BasPrintPreviewMain.LineConnectionType
Imports S1PrintPreviewControl.BasPrintPreviewMain

Partial Friend Class clsCodeProcessor

    'The above variables are used to print a Divider line just before printing a statement 
    'for instance a Property. VB projects do not have this information. For .NET code it gives a
    'nice touch

    ''' <summary>
    ''' Renders one C# or J# source line into the preview, or buffers it when it is a comment that
    ''' belongs with a member below. Leaves early when printing is cancelled.
    ''' </summary>
    Friend Function OutputStatementSharp(ByVal Language As Main.enSupportedLanguages,
                                  ByVal CurrentLineNumber As Integer,
                                  ByVal Line As String,
                                  ByVal MemberKind As EnvDTE.vsCMElement, _
                                  ByVal statement As String,
                                  ByRef inHeader As Boolean,
                                  ByRef inAttribute As Boolean,
                                  Optional ByVal SkipLineNumber As Boolean = False, _
                                  Optional ByVal CalledFromFlushComments As Boolean = False) As Integer

        Dim Text As String
        Static lastLineNumber As Double
        ' Static, so buffering state survives between calls; it is how the next line learns a
        ' comment run is still open. It is cleared only when a line reaches the printing path
        ' below.
        Static fBufferingComments As Boolean
        Static inAttributeScope As Boolean
        Static inComment As Boolean
        Dim CacheTokens As Boolean
        Dim s As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputSharpStatement", "")

            Text = ""
            Dim strCommentOrStringTrimmedLine As String
            Dim strTrimmedLine As String = ""
            Dim tokenEntry As Main.TokenEntry = Nothing
            Dim parsedTokens As ArrayList = New ArrayList
            Dim objConn As clsConnection = Nothing
            Dim ro As RenderObject = Nothing
            Dim strBannerText As String = ""
            Dim fCacheTokens As Boolean
            Dim tokenId As Integer
            Dim tempStr As String

            ' Lets the UI process messages so a cancel request can set g_fCancelPrinting before
            ' the check below.
            DoEvents()
            CacheTokens = False
            fCacheTokens = False

            If g_fCancelPrinting Then
                Exit Function
            End If


            'get line to output: apply tabs
            Select Case Language
                ' Only C# and J# are expanded. Any other language leaves Text empty and the line
                ' prints as blank.
                Case Main.enSupportedLanguages.CSHARP
                    Text = Main.ReplaceTabsWithSpaces(Line, _
                                                g_objOptions.CSharpTabSize, _
                                                Main.enSupportedLanguages.NONE)
                    'JSharp has its own tabsize option
                Case Main.enSupportedLanguages.JSHARP
                    Text = Main.ReplaceTabsWithSpaces(Line, _
                                                g_objOptions.JSharpTabSize, _
                                                Main.enSupportedLanguages.NONE)
            End Select

            SetStyle(enSTYLES.VISIBLE_WHITESPACE, inHeader, MemberKind)

            'Comments first:
            If Not CalledFromFlushComments Then
                'get just the first part of text before we do the comparisons below. We want to avoid
                'that some jerk is adding empty lines followed by // This is to be ignored
                strTrimmedLine = Text.Trim
                ' And binds tighter than Or here, so this reads (fBufferingComments And
                ' inAttributeScope) Or a // line. Once buffering has begun, every line inside
                ' attribute scope is buffered too, comment or not.
                If fBufferingComments And inAttributeScope Or _
                    strTrimmedLine.StartsWith("//") Then
                    'A buffered comment is nothing else than a porsed statement. 
                    'Ok, for now we keep it simple and buffer the complete line
                    'notice: don't use a comma as divider. The text may contain
                    'commas and you shouldn't expect to spread the text with commas
                    m_Comments.Add(CurrentLineNumber & vbCr & CInt(MemberKind) & vbCr & CInt(Language) & vbCr & Text)
                    fBufferingComments = True 'buffer them

                    ' The tokens from this parse are dropped on exit; the buffered record is what
                    ' gets printed.
                    ParseStatementSharp(Language, Text, parsedTokens, inHeader, inAttribute, inAttributeScope)

                    Exit Function
                ElseIf strTrimmedLine.StartsWith("//") Or _
                    strTrimmedLine.StartsWith("/*") Or inAttributeScope Then
                    'Determine if we have a Comment line that should be printed as code not comments
                    'Yikes.
                    Dim lngIndex As Integer
                    Dim objMember As CodeElementMember
                    For lngIndex = 0 To m_Members.Count - 1
                        objMember = m_Members.GetByIndex(lngIndex)
                        If (objMember.Kind = EnvDTE.vsCMElement.vsCMElementClass Or objMember.Kind = EnvDTE.vsCMElement.vsCMElementFunction) And _
                        CurrentLineNumber <= objMember.StartLine Then
                            m_Comments.Add(CurrentLineNumber & vbCr & CInt(MemberKind) & vbCr & CInt(Language) & vbCr & Text)
                            'A buffered comment is nothing else than a porsed statement. 
                            'Ok, for now we keep it simple and buffer the complete line
                            'notice: don't use a comma as divider. The text may contain
                            'commas and you shouldn't expect to spread the text with commas
                            ParseStatementSharp(Language, Text, parsedTokens, inHeader, inAttribute, inAttributeScope)
                            fBufferingComments = True 'buffer them
                            Exit Function
                        End If
                    Next
                End If
            End If

            fBufferingComments = False 'Not holding am active buffer any more.

            ' Buffered comments must be written before this line's tokens so they stay above it in
            ' source order. Calls flagged CalledFromFlushComments skip both this and the buffering
            ' checks above.
            If CalledFromFlushComments = False Then
                'A statement/line follows: Write all tokens in buffer
                FlushBufferedComments()
            End If
            'Spaces between <p> Lines </p>
            m_CurrentIndentSpaces = 1

            'count # of leading spaces of indentation
            While Mid(Text, m_CurrentIndentSpaces, 1) = " " And Text.Length > 0
                ' Ends as the leading-space count plus one, a 1-based position. "    int x" gives
                ' 5, an empty line gives 1, and a line of three spaces gives 4 because Mid past
                ' the end returns "".
                m_CurrentIndentSpaces = m_CurrentIndentSpaces + 1
            End While

            'See if this Line is the beginning of an Outline, which could be collapsed
            If m_Outlines Is Nothing Then
                m_CurrentOutline = Nothing
            ElseIf m_Outlines.ContainsKey(CurrentLineNumber) Then
                ' m_Outlines is keyed by the line number where an outline starts.
                m_CurrentOutline = m_Outlines(CurrentLineNumber)
            Else
                m_CurrentOutline = Nothing
            End If

            'VSNET: Code jump. If the current item should be reset to 1 for every
            'new code item, we reset her to the first line number of the code item,
            'which equals the line we're processing
            If g_objOptions.LineNumbers.ResetOn = _
                Main.enResetLineNumber.RESET_LINE_NUMBER_START_OF_PROJECT_ITEM Then
                ' Restarts numbering at this item's own line numbers instead of a running count.
                g_LineNumber = CurrentLineNumber
            End If

            'don't output <PageBreak> Tags
            strCommentOrStringTrimmedLine = Text.Replace(" ", "")
            If (Includes(strCommentOrStringTrimmedLine, "<PageBreak>")) Or _
                Includes(strCommentOrStringTrimmedLine, "<NextPage>") Or _
                Includes(strCommentOrStringTrimmedLine, "<NewPage>") Then
            ElseIf Not SkipLineNumber Then
                'Main Line: print the line number
                OutputLineNumber()
            End If

            ' A pending divider is drawn once, at this line's indentation, then reset to MIN so
            ' the next line does not repeat it.
            If m_OutputDivider <> enDividers.MIN Then
                RenderDividerLine(m_OutputDivider, m_CurrentIndentSpaces)

                m_OutputDivider = enDividers.MIN
            End If

            'Write the Text: either as collapsed code or else parse the statement into tokens
            If isLineOutputAsCollapsedOutline() Then
                strBannerText = m_CurrentOutline.BannerText
                ' A "..." banner keeps the whole line, parsed normally, with " ..." appended. Any
                ' other banner replaces the line with a single collapsible token.
                If strBannerText.Equals("...") Then
                    strBannerText = " ..."
                    Text = Text & " ..."
                    'Process the entire code line, not just the collapsed
                    'outline
                    ParseStatementSharp(Language, Text, parsedTokens, inHeader, inAttribute, inAttributeScope)
                Else
                    ' m_CurrentIndentSpaces - 1 is the number of leading spaces. A line indented 8
                    ' spaces (value 9) keeps 8 spaces before the banner, so the collapsed text
                    ' lines up with the code it hides.
                    If m_CurrentIndentSpaces > 1 Then
                        'Bug in VB code: Indentation spaces were already printed
                        'due to outline indentation. Take them out of the text
                        Text = Space(m_CurrentIndentSpaces - 1) & strBannerText
                    Else
                        Text = strBannerText
                    End If

                    tokenEntry.Value = Text
                    tokenEntry.Kind = Main.TOKEN_KINDS.TOKEN_COLLAPSIBLE_TEXT
                    tokenEntry.inHeader = False
                    tokenEntry.inAttribute = False
                    parsedTokens.Add(tokenEntry)
                    parsedTokens.TrimToSize()
                End If
            Else
                'parse all text into tokens
                ParseStatementSharp(Language, Text, parsedTokens, inHeader, inAttribute, inAttributeScope)
            End If

            ' With comments off, a line whose first token other than visible whitespace is a
            ' comment is dropped. Exit Try leaves before any token is drawn. A comment after code
            ' on the same line still prints.
            If Not g_objOptions.General.PrintComments Then
                tokenId = -1
                'skip lines that hold only a comment
                Do
                    tokenEntry = getNextToken(parsedTokens, tokenId)
                    If tokenEntry.Kind = Main.TOKEN_KINDS.TOKEN_VISIBLE_WHITESPACE Then
                        'continue to get next token
                    ElseIf tokenEntry.Kind = Main.TOKEN_KINDS.TOKEN_COMMENT Then
                        inComment = True
                        Exit Try
                    Else
                        Exit Do
                    End If
                Loop
            End If

            Dim Connect As Boolean = False
            Dim ConnectPrevious As Boolean = False

            Dim prevLength As Double
            Dim tokenText As String

            'see how much we need to pad the empty space to get the line num + 
            'connectors + comments right justified
            m_LineNumberMargin = 0
            prevLength = -1

            'If we have a blank line; len will be 0 for a blank line. 
            '\r is needed to add line numbers to empty lines because len is 0
            If Len(Text) = 0 Then
                Text = vbCr
            End If
            m_PrintingCodeLine = True

            If CacheTokens = False Then


                'Process Flow Connections: take place in Column to the right
                '
                If Not g_objDrawConnections Is Nothing Then
                    If Not Connect AndAlso _
                    Not isLineOutputAsCollapsedOutline() Then
                        Connect = True
                        m_RenderSourceCode.CurrentLineConnectionType = eNone

                        ' Looked up by g_LineNumber, which equals CurrentLineNumber only under the
                        ' reset-per-project-item option.
                        If m_Members.ContainsKey(g_LineNumber) Then
                            inHeader = True
                        End If
                        objConn = g_objDrawConnections.AnalyseStatementSharp(Language, parsedTokens, tokenId, prevLength, inHeader)

                        If Not objConn Is Nothing Then
                            If objConn.isStartKeyword Then
                                m_RenderSourceCode.CurrentLineConnectionType = eStart
                            ElseIf objConn.isMiddleKeyword Then
                                ' Middle and end keywords step the indent down before the line is
                                ' drawn, and the EOL case steps start and middle back up. Net per
                                ' line: start +1, middle 0, end -1. An if at level 2 puts its body
                                ' at 3, its else at 2 with body at 3, and its close at 2.
                                m_RenderSourceCode.CurrentLineConnectionType = eMiddle
                                'Middle item: adjust indentation level already
                                m_RenderSourceCode.CurrentIndentLevel = m_RenderSourceCode.CurrentIndentLevel - 1
                            ElseIf objConn.isEndKeyword Then
                                m_RenderSourceCode.CurrentLineConnectionType = eEnd
                                'End item: adjust indentation level already
                                m_RenderSourceCode.CurrentIndentLevel = m_RenderSourceCode.CurrentIndentLevel - 1
                            End If
                        End If
                    End If

                End If
            End If


            ' CacheTokens is set False at entry and never changed, so both blocks always run.
            If CacheTokens = False Then
                'if not in Attribute scope we continue with outputting the tokens
                tokenId = -1
                ' Reset per line so no previous token carries over from the line before.
                m_PreviousToken = Nothing

                s = "Get next token"
                tokenEntry = getNextToken(parsedTokens, tokenId)

                Do While True
                    tokenText = tokenEntry.Value
                    If tokenEntry.inAttribute = True Then inHeader = True
                    inHeader = tokenEntry.inHeader

                    Select Case tokenEntry.Kind
                        'Notice on purpose no cases: CSS_STRING_VALUE to TOKEN_CSS_PROPERTY_NAME from constant Main.
                        Case Main.TOKEN_KINDS.TOKEN_EOL
                            'A new line often makes everything reset
                            m_PrintingCodeLine = False
                            ' EOL is the only way out of this loop. It closes the text run and
                            ' applies the indent for the lines that follow.
                            EndCodeText()
                            If Not objConn Is Nothing Then
                                If objConn.isStartKeyword Then
                                    'A start item is mostly more than just one word. Mostly it is 
                                    'something like: If <condition> Then
                                    'As a rule we continue with a following middle or end condition
                                    'But we want to adjust the indentation to the embedded statements
                                    'following the start.
                                    m_RenderSourceCode.CurrentIndentLevel = m_RenderSourceCode.CurrentIndentLevel + 1
                                ElseIf objConn.isMiddleKeyword Then
                                    'Middle item: adjust indentation level already
                                    m_RenderSourceCode.CurrentIndentLevel = m_RenderSourceCode.CurrentIndentLevel + 1
                                End If
                            End If
                            Exit Do

                        Case Main.TOKEN_KINDS.TOKEN_COLLAPSIBLE_TEXT
                            SetStyle(enSTYLES.OUTLINES, inHeader, MemberKind)
                            ro = AppendText(tokenEntry.Value)
                        Case Main.TOKEN_KINDS.TOKEN_PREPROCESSOR_KEYWORD
                            'print the preprocessor characters
                            SetStyle(enSTYLES.PREPROCESSOR_KEYWORD, inHeader, MemberKind)
                            ro = AppendText(tokenEntry.Value)
                            SetStyle(enSTYLES.TEXT, inHeader, MemberKind)
                            ' Everything after the directive keyword, up to and including EOL, is
                            ' consumed here and printed in TEXT style. Identifiers in a directive
                            ' are therefore not coloured or indexed.
                            Do
                                tokenEntry = getNextToken(parsedTokens, tokenId)
                                If tokenEntry.Kind = Main.TOKEN_KINDS.TOKEN_EOL Then Exit Do
                                ro = AppendText(tokenEntry.Value)
                            Loop
                        Case Main.TOKEN_KINDS.TOKEN_VISIBLE_WHITESPACE
                            'Visible whitespace are spaces, which the developer has indented deliberately
                            'between two statements.
                            ro = AppendText(tokenEntry.Value)
                        Case Main.TOKEN_KINDS.TOKEN_HTML_ATTRIBUTE_NAME
                            'all HTML tags should be set to KEYWORD style color: It *is* a keyword.
                            SetStyle(enSTYLES.PREPROCESSOR_KEYWORD, True, MemberKind)
                            ro = AppendText(tokenEntry.Value)

                        Case Main.TOKEN_KINDS.TOKEN_COMMENT
                            'Write this in COMMENT style
                            tempStr = ""
                            tempStr = tokenEntry.Value
                            'Take out any vbcr and vblf text, so when we search for the page 
                            'break test it will not break en line. Replace text, not. VB string 
                            'Instr won't cover the <PageBreak> command if it breaks on a line. 
                            'Take out spaces but only in memory, leave the display string 
                            'untouched.
                            tempStr = Replace(tempStr, " ", "", 1, -1, CompareMethod.Text)

                            If (Includes(tempStr, "<PageBreak>")) Or _
                                    Includes(tempStr, "<NextPage>") Or _
                                    Includes(tempStr, "<NewPage>") Then
                                ' The page break is taken before the comment is drawn. The line
                                ' number is written again so the comment starts the new page
                                ' numbered.
                                m_RenderSourceCode.NewPage()
                                OutputLineNumber()
                            End If

                            SetStyle(enSTYLES.COMMENT, inHeader, MemberKind)

                            If tokenEntry.Value <> "" Then
                                Dim strChars() As Char = tokenEntry.Value.ToCharArray
                                For tokenI As Integer = 0 To strChars.Length - 1
                                    ro = AppendText(strChars(tokenI))
                                Next
                            End If
                            'Print .Jpegs, only files in JPEG format in Attributes. 
                            '<Img Src="JPEG image file"> OR with Alt Text:
                            '<Img Src="JPEG image file" Alt="Alterative text"> 
                            'Below we seach for <Img, and find the src="jpeg path
                            'We can re-use the path/. We drop the Alt text.
                            If Includes(tokenEntry.Value, "<Img") Then
                                Dim picturePath As String = ""
                                Dim alternativeText As String = ""
                                alternativeText = tokenEntry.Value
                                alternativeText = alternativeText.Replace(" ", "")
                                picturePath = After(tokenEntry.Value, "<Img ")

                                picturePath = After(picturePath, "SRC=")
                                picturePath = Before(picturePath, ">")
                                'remove quotes if enclosed
                                If StartsWith(picturePath, """") Then
                                    picturePath = After(picturePath, """")
                                End If
                                If EndsWith(picturePath, """") Then
                                    picturePath = Before(picturePath, """")
                                End If


                                'Add the directory to the picture
                                If g_objOptions.Bitmaps.Directory.EndsWith("\") Then
                                    ' Joins directory and file name with exactly one backslash.
                                    ' "C:\Pics" or "C:\Pics\" with "a.jpg" both give
                                    ' "C:\Pics\a.jpg".
                                    picturePath = g_objOptions.Bitmaps.Directory & picturePath
                                Else
                                    picturePath = g_objOptions.Bitmaps.Directory & "\" & picturePath
                                End If

                                'insert a new rendercode with the picture
                                If System.IO.File.Exists(picturePath) Then
                                    ' Pending text is flushed first so the picture lands below the
                                    ' line that names it.
                                    m_RenderSourceCode.Flush()
                                    With m_PrintDocument
                                        Dim renderOb = New RenderArea
                                        Dim bmp = New RenderImage
                                        renderOb.Width = "100%"
                                        renderOb.Height = "100%"
                                        bmp.Image = Image.FromFile(picturePath)
                                        bmp.Style.FlowAlign = C1.C1Preview.FlowAlignEnum.Center
                                        ' Centres the image vertically: the offset is half the
                                        ' page height left over after the image.
                                        bmp.Y = "(page.height - img.height)/2"
                                        renderOb.Children.Add(bmp)
                                        m_RenderCanvas.Children.Add(renderOb)
                                    End With
                                End If
                            End If

                        Case Main.TOKEN_KINDS.TOKEN_STRING
                            SetStyle(enSTYLES.STRING, inHeader, MemberKind)
                            ro = AppendText(tokenEntry.Value)
                        Case Main.TOKEN_KINDS.TOKEN_NUMBER
                            SetStyle(enSTYLES.NUMBER, inHeader, MemberKind)
                            ro = AppendText(tokenEntry.Value)
                        Case Main.TOKEN_KINDS.TOKEN_KEYWORD
                            Dim wordInDictionary As Boolean = False
                            'set style for keywords
                            'take closed delegates and other special objects into account
                            If g_objKeywords.isKeyword(tokenEntry.Value, Language) And Not _
                            m_PreviousToken.Value = (".") And Not m_PreviousToken.Value = "!" Then
                                'is it still in the dictionary?
                                SetStyle(enSTYLES.KEYWORD, inHeader, MemberKind)
                            Else
                                SetStyle(enSTYLES.IDENTIFIER, inHeader, MemberKind)
                            End If

                            ro = AppendText(tokenEntry.Value)
                            'Add text just written to the Index
                            m_objIndex.Add(tokenEntry.Value, ro)
                        Case Main.TOKEN_KINDS.TOKEN_IDENTIFIER
                            SetStyle(enSTYLES.IDENTIFIER, inHeader, MemberKind)
                            ro = AppendText(tokenEntry.Value)
                            'Add text just written to the Index
                            m_objIndex.Add(tokenEntry.Value, ro)
                        Case Main.TOKEN_KINDS.TOKEN_OPERATOR
                            SetStyle(enSTYLES.OPERATOR, inHeader, MemberKind)
                            ro = AppendText(tokenEntry.Value)
                        Case Main.TOKEN_KINDS.TOKEN_TEXT
                            SetStyle(enSTYLES.TEXT, inHeader, MemberKind)
                            ro = AppendText(tokenEntry.Value)

                        Case Else
                            ' Unknown token kinds print in identifier style; empty values add
                            ' nothing.
                            SetStyle(enSTYLES.IDENTIFIER, inHeader, MemberKind)
                            If tokenEntry.Value <> "" Then
                                ro = AppendText(tokenEntry.Value)
                            End If
                    End Select

                    s = "Get next token"
                    tokenEntry = getNextToken(parsedTokens, tokenId)
                Loop
            End If
            lastLineNumber = prevLength
        Catch ex As Exception
            ' s names the step that failed. The error is shown, not rethrown, and the rest of this
            ' line's tokens are not drawn.
            ShowError(ex, s)
        End Try
    End Function


    ''' <summary>
    ''' Clears the "List Macros" pane, then writes each item under Macros\Samples and, indented
    ''' three spaces, each of its children. Only two levels are listed.
    ''' </summary>
    Public Sub UIHierarchyItemExample()
        Dim item As EnvDTE.UIHierarchyItem
        Dim subitem As EnvDTE.UIHierarchyItem
        Dim uih As EnvDTE.UIHierarchy = g_objDTE.Windows.Item( _
            "{07CD18B4-3BA1-11D2-890A-0060083196C6}").Object
        Dim myMacros As EnvDTE.UIHierarchyItem
        Dim debugOutput As EnvDTE.OutputWindowPane

        myMacros = uih.GetItem("Macros\Samples")
        debugOutput = GetOutputWindowPane("List Macros", True)

        'Print macro names and module names to debug output
        debugOutput.Clear()
        For Each item In myMacros.UIHierarchyItems
            debugOutput.OutputString(item.Name & vbCrLf)
            For Each subitem In item.UIHierarchyItems
                debugOutput.OutputString("   " & subitem.Name & vbCrLf)
            Next subitem
        Next item
    End Sub

    Public Sub UIHierarchyExample2()

    End Sub

    ''' <summary>
    ''' Returns the named Output pane, adding it when the lookup by name fails, and activates it
    ''' either way. show makes the Output window visible first.
    ''' </summary>
    Public Function GetOutputWindowPane(ByVal Name As String, Optional ByVal show As Boolean = True) As EnvDTE.OutputWindowPane

        Dim win As EnvDTE.Window = g_objDTE.Windows.Item(EnvDTE.Constants.vsWindowKindOutput)
        If show Then win.Visible = True
        Dim UserWindow As EnvDTE.OutputWindow = win.Object

        Try
            GetOutputWindowPane = UserWindow.OutputWindowPanes.Item(Name)
        Catch ex As Exception
            GetOutputWindowPane = UserWindow.OutputWindowPanes.Add(Name)
        End Try
        GetOutputWindowPane.Activate()

    End Function

End Class
