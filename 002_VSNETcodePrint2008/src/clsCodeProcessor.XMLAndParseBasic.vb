' Renders a Visual Studio project item's source text into the print-preview output, and splits one
' line of Basic source into typed tokens. OutputProjectItemXML gets the item's whole text from the
' editor, or from disk if that fails. It splits the text into lines and passes each line to
' OutputHTML, moving the progress meter as it goes. It also sets globals that name the current
' item, project, solution and file. ParseStatementBasic keeps Static locals per instance across
' calls, so it must be given a statement's lines in order for continuation indentation and
' open-tag tracking to work. Option Compare Text makes the = tests and Select Case ranges here
' case-insensitive, so "H" also matches "h" and "a" To "z" matches capitals.
Option Compare Text

Imports System.Text
Imports EnvDTE
Imports EnvDTE80
Imports HTMLParser
Imports System.IO
Imports S1PrintPreviewControl
Partial Friend Class clsCodeProcessor
    Implements IDisposable

#Region "Processing Project Item"

    ''' <summary>
    ''' Renders one project item. It makes sure the item has an open document, reads its full text,
    ''' splits it into lines and feeds them in order to OutputHTML. All exceptions end at ShowError,
    ''' so a failing item does not stop the caller.
    ''' </summary>
    Friend Sub OutputProjectItemXML(ByVal ProjectItem As EnvDTE.ProjectItem)
        Dim sFunctionName As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputXMLProjectItem", "")
            Dim fItemIsOpen As Boolean
            Dim fShowEmbeddedChanges As Boolean = False
            Dim sFileName As String = ""
            Dim sDocumentText As String = ""
            Dim sSourceCodeText() As String
            Dim colStoredLines As New ArrayList()
            Dim sTextLine As String = ""
            Dim sInitialTextLine As String = ""

            g_objTrace.SetContext(COMPONENT_NAME, "OutputXMLProjectItem", "")
            g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE
            g_ProjectItemLineCount = 1
            ' The meter shows the item count as it was before this item is counted.
            m_fProgress.ShowProgress(enProgressMeter.pmPROJECT, g_ProjectItemCount, "")
            g_ProjectItemCount = g_ProjectItemCount + 1
            If ProjectItem Is Nothing Then
                g_objTrace.LogTrace("ProjectItem is nothing")
            Else

                ' if project item has a document then proceed with the output.
                Dim sTrailing1 As String = ""
                ' An item with no open document is opened in its primary view. A failure there is
                ' ignored, and the next check skips the item if it still has no Document.
                If ProjectItem.Document Is Nothing Then
                    Try
                        Dim objWin As EnvDTE.Window = ProjectItem.Open(EnvDTE.Constants.vsViewKindPrimary)
                    Catch ex As Exception
                    End Try
                End If
                If Not ProjectItem.Document Is Nothing Then
                    ' The lower-cased path becomes g_CurrentFileName and is also the path used for
                    ' the fallback disk read below.
                    sFileName = LCase(ProjectItem.Document.FullName)
                    g_CurrentProjectItem = ProjectItem
                    g_CurrentProject = g_CurrentProjectItem.ContainingProject
                    g_CurrentSolution = CType(g_CurrentProject.DTE, EnvDTE.DTE).Solution
                    g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE
                    g_Prompted = False
                    g_BeginningOfLine = True
                    g_CurrentFileName = sFileName

                    fItemIsOpen = False
                    ' Only items that expose a TextDocument produce output. For others, Object
                    ' returns Nothing and nothing is rendered, though m_PrintingCodeLine is still
                    ' cleared at the end.
                    Dim objTextDoc As TextDocument = ProjectItem.Document.Object("TextDocument")
                    If Not objTextDoc Is Nothing Then
                        Dim objEditPointEnd As EditPoint
                        Dim objEditPointStart As EditPoint
                        Try
                            objEditPointEnd = objTextDoc.EndPoint.CreateEditPoint
                            objEditPointStart = objTextDoc.StartPoint.CreateEditPoint

                            objEditPointEnd.StartOfDocument()
                            objEditPointStart.EndOfDocument()

                            sDocumentText = objEditPointEnd.GetLines(1, objEditPointStart.Line + 1)
                        Catch
                            ' the file is currently open but has been changed by the code
                            ' pretty printer and still has the changes showing which makes
                            ' the automation difficult.
                            ' when you change a file using automation instead of using the 
                            ' built in text editor , visual studio keeps track of the original
                            ' file and the modifications.
                            Dim objStream As StreamReader = File.OpenText(sFileName)
                            ' This fallback reads the saved file, so any edits that exist only in
                            ' the editor are not printed.
                            sDocumentText = objStream.ReadToEnd()
                            objStream.Close()
                        End Try
                        ' CRLF is folded to CR first so that splitting on CR yields one entry per
                        ' line. For example "a\r\nb\r\n" becomes {"a", "b", ""}: a trailing line
                        ' break adds a final empty entry.
                        sDocumentText = sDocumentText.Replace(vbCrLf, vbCr)

                        sSourceCodeText = sDocumentText.Split(ControlChars.Cr)
                        m_PrintingCodeLine = True

                        sTrailing1 = ""
                        m_fProgress.setProjectItemName = ProjectItem.Name
                        ' The meter's range is the line count, and each loop index is reported
                        ' against it.
                        m_fProgress.StartProgress(enProgressMeter.pmMEMBER, sSourceCodeText.Length, "")

                        Dim ParseStatus1 As HTMLParser.Parser.ParseStatus
                        ' The parse status and trailing text start fresh for each item. The same
                        ' two variables are then handed to every OutputHTML call for this item's
                        ' lines.
                        ParseStatus1 = HTMLParser.Parser.ParseStatus.MoreTokenAvailable
                        sTrailing1 = ""
                        m_RenderSourceCode.IndentSize = g_objOptions.HTMLIndentSize
                        ' The indent size is set before Initialise, and the header and footer are
                        ' set before the first line is rendered.
                        Initialise(m_PrintDocument, m_CurrentPrintPreviewControl, m_RenderCanvas, m_RenderSourceCode)
                        SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)
                        For lLoop As Integer = 0 To sSourceCodeText.Length - 1
                            m_fProgress.ShowProgress(enProgressMeter.pmMEMBER, lLoop, "")
                            OutputHTML(sSourceCodeText(lLoop), ParseStatus1, sTrailing1, True)
                        Next

                        m_fProgress.EndProgress(enProgressMeter.pmMEMBER)

                        m_PrintingCodeLine = True
                        sTrailing1 = ""

                    End If

                End If
            End If
            ' Reached on every path without an exception, including items that rendered nothing.
            m_PrintingCodeLine = False

        Catch ex As Exception
            ' sFunctionName never changes in this method, so errors from here carry an empty
            ' label.
            ShowError(ex, sFunctionName)
        End Try

    End Sub

#End Region

#Region "Parse Token"
    ''' <summary>
    ''' Tokenizes one line of Basic and appends TokenEntry items to TokenArray. Each entry is tagged
    ''' with inHeader and with the current tag flag. Static locals carry state from one call to the
    ''' next on the same instance, so a statement's lines must be passed in order.
    ''' </summary>
    Friend Sub ParseStatementBasic(ByVal Text As String, ByRef TokenArray As ArrayList, ByVal inHeader As Boolean)
        Dim sFunctionName As String = ""

        ' These hold the leading-space column and the renderer indent level of the first line of
        ' the current statement. Its continuation lines are re-indented relative to them.
        Static iSavedContinuationColumn As Integer = 0
        Static iSavedIndentLevel As Integer = 0
        ' IsContinuedLine records whether the previous line ended with " _". IsInHTMLTag stays
        ' True from a line-leading "<" until a ">" is seen, even across lines.
        Static IsContinuedLine As Boolean
        Static IsInHTMLTag As Boolean

        Try
            Dim inKeyword As Boolean
            Dim tokenVal As StringBuilder
            Dim Ch As String
            Dim iFirstNonSpace As Integer
            Dim sText As String
            Dim strSoFar As String
            Dim iKeywordIndex As Integer
            Dim sToken1 As Main.TokenEntry
            Dim sToken2 As Main.TokenEntry

            g_objTrace.SetContext(COMPONENT_NAME, "ParseStatementBasic", "")
            sText = ""
            Ch = ""
            strSoFar = ""
            inKeyword = True
            iFirstNonSpace = 0

            sText = Text

            ' A continuation line keeps only its indent beyond the statement's first line. If the
            ' first line sat at column 8 and this one at 12, leftSpace is 4 and four spaces are
            ' put back in front of the trimmed text.
            If IsContinuedLine Then
                sText = RTrim(sText)

                iFirstNonSpace = 0
                While (iFirstNonSpace < sText.Length AndAlso sText.Substring(iFirstNonSpace, 1) = " ")
                    iFirstNonSpace = iFirstNonSpace + 1
                End While

                sText = sText.Trim
                Dim leftSpace As Integer = iFirstNonSpace - iSavedContinuationColumn
                ' If the renderer's indent grew since the statement began, IndentSize is
                ' subtracted so the line is not shifted twice. With IndentSize 4, the example
                ' above gives leftSpace 0 and no padding.
                If (m_RenderSourceCode.CurrentIndentLevel > iSavedIndentLevel) Then
                    leftSpace = leftSpace - m_RenderSourceCode.IndentSize
                End If
                If leftSpace > 0 Then
                    ' " ".PadLeft(n) yields exactly n spaces.
                    sText = " ".PadLeft(leftSpace) & sText
                End If


            Else

                ' Only spaces are counted, so a tab ends the count even though Trim then removes
                ' it.
                iFirstNonSpace = 0
                While (iFirstNonSpace < sText.Length AndAlso sText.Substring(iFirstNonSpace, 1) = " ")
                    iFirstNonSpace = iFirstNonSpace + 1
                End While
                ' A non-continued line starts a new statement, so its column and indent level
                ' become the new reference point.
                iSavedContinuationColumn = iFirstNonSpace
                iSavedIndentLevel = m_RenderSourceCode.CurrentIndentLevel
                sText = sText.Trim

            End If

            ' The test runs on the trimmed and re-padded text, so a line that is just "_" does not
            ' mark a continuation.
            IsContinuedLine = sText.EndsWith(" _")

            ' A blank or all-whitespace line yields a single EOL token and returns. TrimToSize is
            ' not called on this path.
            If sText = "" Then
                TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_EOL, "", inHeader, IsInHTMLTag))
                Exit Sub
            End If
            Ch = GetNextChar(sText)

            ' The only Exit While is in the vbCr/vbLf case, so the loop relies on GetNextChar
            ' eventually returning one of them. Each branch leaves in Ch the first character it
            ' did not consume, and the next pass dispatches on it.
            While True
                Select Case Ch
                    Case vbCr, vbLf
                        sFunctionName = "Processing 'End of Line'"
                        TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_EOL, "", inHeader, IsInHTMLTag))

                        Exit While
                    Case " "
                        ' A run of spaces becomes one visible-whitespace token.
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)
                        Do
                            Ch = GetNextChar(sText)
                            Select Case Ch
                                Case " "
                                    tokenVal.Append(Ch)
                                Case Else
                                    Exit Do
                            End Select
                        Loop


                        TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_VISIBLE_WHITESPACE, tokenVal.ToString, inHeader, IsInHTMLTag))
                    Case "a" To "z", "A" To "Z", "_"
                        ' keywords can start with an underscore, alpha characters or _ and contain numeric digits
                        ' Keywords can also include $ as the last character.
                        ' REM lines start with REM and the character directly after it must be a space.
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)
                        ' Ch is put back in front of the remaining text for the REM test. The test
                        ' needs a space after REM, so a word such as "REMARK" is read as an
                        ' ordinary word.
                        strSoFar = Ch & sText
                        If StartsWith(UCase(LTrim(strSoFar)), "REM ") Then
                            sFunctionName = "Processing a REM line"
                            ' A REM comment takes everything up to the vbCr.
                            Do
                                Ch = GetNextChar(sText)
                                Select Case Ch
                                    Case vbCr
                                        Exit Do
                                    Case Else
                                        tokenVal.Append(Ch)
                                End Select
                            Loop

                            TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_COMMENT, tokenVal.ToString, inHeader, IsInHTMLTag))
                        Else
                            sFunctionName = "Processing a keyword "
                            Do
                                Ch = GetNextChar(sText)
                                Select Case Ch
                                    ' Digits, underscores and $ are accepted at any position after
                                    ' the first character.
                                    Case "a" To "z", "A" To "Z", "0" To "9", "_", "$"
                                        tokenVal.Append(Ch)
                                    Case Else
                                        Exit Do
                                End Select
                            Loop
                            ' iKeywordIndex is the index of the last token already stored. A merge
                            ' is tried only when two or three tokens precede the word, meaning it
                            ' sits near the start of the line. For "End Sub", the tokens "End" and
                            ' " " give index 1, and "End" & " " & "Sub" is checked as one keyword.
                            iKeywordIndex = TokenArray.Count - 1

                            If (iKeywordIndex > 0 And iKeywordIndex <= 2) Then
                                ' the statement End Sub can have space between the keywords
                                ' so we need to look back to see if the keyword can contain 
                                ' the left hand side of the previous keyword.
                                ' end function or end sub 
                                Dim sPreviousKeyword As String = ""

                                sToken1 = TokenArray(iKeywordIndex - 1)
                                sToken2 = TokenArray(iKeywordIndex)
                                sPreviousKeyword = sToken1.Value & sToken2.Value & tokenVal.ToString

                                If (g_objKeywords.isKeyword(sPreviousKeyword, enSupportedLanguages.BASIC)) Then
                                    ' The two earlier tokens are replaced by the merged keyword.
                                    ' Any token before them, such as leading padding, stays in
                                    ' place.
                                    TokenArray.RemoveRange(iKeywordIndex - 1, 2)
                                    TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_KEYWORD, sPreviousKeyword, inHeader, IsInHTMLTag))
                                ElseIf (g_objKeywords.isKeyword(tokenVal.ToString, enSupportedLanguages.BASIC)) Then
                                    TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_KEYWORD, tokenVal.ToString, inHeader, IsInHTMLTag))
                                Else
                                    TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_IDENTIFIER, tokenVal.ToString, inHeader, IsInHTMLTag))
                                End If
                            ElseIf (g_objKeywords.isKeyword(tokenVal.ToString, enSupportedLanguages.BASIC)) Then
                                TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_KEYWORD, tokenVal.ToString, inHeader, IsInHTMLTag))
                            Else
                                TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_IDENTIFIER, tokenVal.ToString, inHeader, IsInHTMLTag))
                            End If
                        End If
                    Case "<"
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)
                        ' The original Text is checked, not sText, so "<" opens a tag only when
                        ' the line itself begins with it. Elsewhere, as in "a < b", it is an
                        ' operator. The flag is set before the token is built, so the start
                        ' delimiter carries True.
                        If (LTrim(Text).StartsWith("<")) Then
                            IsInHTMLTag = True
                            TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_HTML_TAG_DELIMITER_START, tokenVal.ToString, inHeader, IsInHTMLTag))
                        Else
                            TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_OPERATOR, tokenVal.ToString, inHeader, IsInHTMLTag))
                        End If
                        Ch = GetNextChar(sText)
                    Case ">"
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)
                        ' The flag is cleared before the token is built, so the end delimiter
                        ' carries False. Outside a tag, ">" is an operator.
                        If (IsInHTMLTag) Then
                            IsInHTMLTag = False
                            TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_HTML_TAG_DELIMITER_END, tokenVal.ToString, inHeader, IsInHTMLTag))
                        Else
                            TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_OPERATOR, tokenVal.ToString, inHeader, IsInHTMLTag))
                        End If
                        Ch = GetNextChar(sText)
                    ' Digits and periods form one number, so "3.14" is one token. "10L" gives the
                    ' number "10" followed by the identifier "L".
                    Case "0" To "9"
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)
                        Do
                            Ch = GetNextChar(sText)
                            Select Case Ch
                                Case "0" To "9", "."
                                    tokenVal.Append(Ch)
                                Case Else
                                    Exit Do
                            End Select
                        Loop
                        TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_NUMBER, tokenVal.ToString, inHeader, IsInHTMLTag))
                    Case "&"
                        sFunctionName = "Processing a Hex value"
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)
                        Ch = GetNextChar(sText)
                        ' "&H" collects hex digits and a trailing "&", so "&HFF&" is one number.
                        ' If the character after "&" is not H, that character stays in Ch for the
                        ' next pass and "&" alone becomes an operator.
                        If Ch = "H" Then
                            tokenVal.Append(Ch)
                            Do
                                Ch = GetNextChar(sText)
                                Select Case Ch
                                    Case "a" To "f", "A" To "F", "&"
                                        tokenVal.Append(Ch)
                                    Case "0" To "9"
                                        tokenVal.Append(Ch)
                                    Case Else
                                        Exit Do
                                End Select
                            Loop
                        End If
                        If tokenVal.Length = 1 Then
                            TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_OPERATOR, tokenVal.ToString, inHeader, IsInHTMLTag))
                        Else
                            TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_NUMBER, tokenVal.ToString, inHeader, IsInHTMLTag))
                        End If

                    Case "."
                        'number appearing after a period 
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)

                        ' In collapsed-outline output, a line whose remaining text is exactly ".."
                        ' (the line "...") becomes one collapsible token. Because And does not
                        ' short-circuit, isLineOutputAsCollapsedOutline is called for every
                        ' period.
                        If ((isLineOutputAsCollapsedOutline() And sText.Length = 2) And sText.Equals("..")) Then
                            Ch = GetNextChar(sText)
                            tokenVal.Append(Ch)
                            Ch = GetNextChar(sText)
                            tokenVal.Append(Ch)

                            TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_COLLAPSIBLE_TEXT, tokenVal.ToString, inHeader, IsInHTMLTag))

                        Else
                            ' Otherwise the lone period is emitted with the number kind. Digits
                            ' after it form a separate token, so ".5" gives "." and "5".
                            TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_NUMBER, tokenVal.ToString, inHeader, IsInHTMLTag))

                        End If
                        Ch = GetNextChar(sText)

                    Case "'"
                        ' An apostrophe comment runs to the end of the line.
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)
                        Do
                            Ch = GetNextChar(sText)
                            Select Case Ch
                                Case vbCr
                                    Exit Do
                                Case Else
                                    tokenVal.Append(Ch)
                            End Select
                        Loop
                        TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_COMMENT, tokenVal.ToString, inHeader, IsInHTMLTag))
                    Case ":"
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)
                        TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_OPERATOR, tokenVal.ToString, inHeader, IsInHTMLTag))
                        ' The text after the colon is tested for REM, so "x = 1 : REM note" ends
                        ' in a comment token. That token begins with the character right after the
                        ' colon, including a space.
                        strSoFar = sText
                        Ch = GetNextChar(sText)
                        If StartsWith(UCase(LTrim(strSoFar)), "REM ") Then
                            tokenVal = New StringBuilder
                            tokenVal.Append(Ch)
                            Do
                                Ch = GetNextChar(sText)
                                Select Case Ch
                                    Case vbCr
                                        Exit Do
                                    Case Else
                                        tokenVal.Append(Ch)
                                End Select
                            Loop
                            TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_COMMENT, tokenVal.ToString, inHeader, IsInHTMLTag))
                        End If
                    ' The closing quote is consumed along with the character after it, which then
                    ' goes to the next pass.
                    Case Chr(34)
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)
                        ' A backslash is an ordinary character inside the string. A doubled quote
                        ' closes the token, and the second quote starts a new string token, so
                        ' "a""b" gives "a" and "b". An unterminated string stops at the end of the
                        ' line.
                        Do
                            Ch = GetNextChar(sText)
                            Select Case Ch
                                Case Chr(34)
                                    tokenVal.Append(Ch)
                                    Ch = GetNextChar(sText)
                                    Exit Do
                                Case vbCr
                                    Exit Do
                                Case Else
                                    tokenVal.Append(Ch)
                            End Select
                        Loop

                        TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_STRING, tokenVal.ToString, inHeader, IsInHTMLTag))

                    ' "#" is emitted on its own as a preprocessor token, then the run of letters,
                    ' digits, "_" and "$" follows as a text token. "#Region" gives "#" and
                    ' "Region". A "#" followed by a space gives an empty text token.
                    Case "#"
                        Dim bInLineEnd As Boolean = True
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)
                        TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_PREPROCESSOR_KEYWORD, tokenVal.ToString, inHeader, IsInHTMLTag))
                        tokenVal = New StringBuilder
                        Do
                            Ch = GetNextChar(sText)
                            Select Case Ch
                                Case "a" To "z", "A" To "Z"
                                    tokenVal.Append(Ch)
                                Case "0" To "9", "_", "$"
                                    tokenVal.Append(Ch)
                                    bInLineEnd = False
                                Case Else
                                    Exit Do
                            End Select
                        Loop
                        TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_TEXT, tokenVal.ToString, inHeader, IsInHTMLTag))
                    Case Else
                        ' Any other character, such as "(", "=" or ",", becomes a one-character
                        ' text token.
                        tokenVal = New StringBuilder
                        tokenVal.Append(Ch)
                        TokenArray.Add(New Main.TokenEntry(Main.TOKEN_KINDS.TOKEN_TEXT, tokenVal.ToString, inHeader, IsInHTMLTag))
                        Ch = GetNextChar(sText)
                End Select
                inKeyword = False
            End While


            ' Shrinks the list's capacity to its count once the line has been fully tokenized.
            TokenArray.TrimToSize()

        Catch ex As Exception
            ' sFunctionName holds the label of the most recent branch that set one. Several
            ' branches set none, so the label can belong to an earlier token.
            ShowError(ex, sFunctionName)
        End Try
    End Sub

#End Region
End Class
