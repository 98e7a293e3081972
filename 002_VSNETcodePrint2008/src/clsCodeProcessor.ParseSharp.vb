' Breaks one line of source text that uses braces, semicolons, slash comments and quoted strings
' into a list of typed tokens for printing. ParseStatementSharp reads the line one character at a
' time through GetNextChar and PeekNextChar, dispatches on each character, and appends TokenEntry
' objects tagged with the current header and attribute flags. Its ByRef header, attribute and
' block-comment flags let the caller pass that state into the call for the next line. The same
' partial class also places a watermark image on the print document and, when the preview form
' closes, releases the preview objects and clears the member list. Option Compare Text makes the
' Select Case character ranges and the 'H' test ignore letter case.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Text.RegularExpressions
Imports HTMLParser


Partial Friend Class clsCodeProcessor
    Implements IDisposable


    ''' <summary>
    ''' Holds what is recorded for one code-model element: the EnvDTE element and its kind, several
    ''' line positions, a page number, and the names of its project, project item and path.
    ''' </summary>
    Friend Structure CodeElementMember

        Dim BodyStartLine As Integer
        Dim CodeElement As EnvDTE.CodeElement
        Dim EndLine As Integer
        Dim Kind As EnvDTE.vsCMElement
        Dim Line As Integer
        Dim MemberName As String
        Dim Page As Integer
        Dim ProjectItemName As String
        Dim ReferencedOn As String
        Dim StartLine As Integer
        Dim Path As String
        Dim ProjectName As String

    End Structure


    ''' <summary>
    ''' Names three pagination modes with explicit values 0, 1 and 2, so reordering the members
    ''' cannot change their numeric values.
    ''' </summary>
    Private Enum Paginating As Integer

        PAGINATING_TOC = 0
        PAGINATING_SOURCE_CODE = 1
        PAGINATING_COVERSHEET = 2

    End Enum


    ''' <summary>
    ''' Pairs two flags, Outline and Collapsed, with two coordinate pairs (x1, y1) and (x2, y2)
    ''' stored as Double.
    ''' </summary>
    Private Structure OutlinedLine

        Dim Outline As Boolean
        Dim Collapsed As Boolean
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double

    End Structure


    ''' <summary>
    ''' Appends the tokens for Text to TokenArray. Every token records inHeader and inAttribute as
    ''' they stand when it is created, so the order of flag updates and Add calls in each branch
    ''' decides how that token is marked. TokenArray must already exist, and Language is only passed
    ''' on to the keyword lookup. An exception is reported through ShowError, and the tokens added
    ''' before it stay in the list.
    ''' </summary>
    Friend Sub ParseStatementSharp(ByVal Language As enSupportedLanguages, ByVal Text As String, ByRef TokenArray As ArrayList, ByRef inHeader As Boolean, ByRef inAttribute As Boolean, ByRef inMultiLineComment As Boolean)
        'parses the text for inclusion on the print statement

        Dim strOperation As String = ""
        Dim strChar As String
        Dim strCode1 As String
        Dim strCode As String
        Dim strBuffer As StringBuilder
        Dim blnIsToken As Boolean
        Dim intStartKeyword As Integer
        Dim strToken As String
        Dim objLastToken As TokenEntry
        Dim objLastToken2 As TokenEntry
        Dim astrRegExp As MatchCollection
        Dim objRegExp As Match
        Dim blnIsWhitespace As Boolean
        Dim intJ As Integer
        Dim objToken As TokenEntry
        Dim blnIsHex As Boolean
        Dim blnEscaped As Boolean
        Dim blnIsPreprocessor As Boolean

        Try

            'set up tracing information
            g_objTrace.SetContext(COMPONENT_NAME, "ParseStatementSharp", "")

            strChar = ""
            strCode1 = ""
            strCode = ""
            blnIsToken = True
            strCode = Text
            ' Trimming removes leading indentation and trailing whitespace, including line-break
            ' characters, before tokenizing starts.
            strCode = strCode.Trim()

            ' A blank or whitespace-only line yields a single end-of-line token and leaves every
            ' ByRef flag unchanged, so an open block comment stays open across it; TrimToSize is
            ' not reached on this path.
            If strCode = "" Then
                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_EOL, "", inHeader, inAttribute))
                Exit Sub
            End If

            'iterate code text
            strChar = GetNextChar(strCode)
            intStartKeyword = -1

            'check if we are inside a multiline comment
            If inMultiLineComment Then
                strBuffer = New StringBuilder()
                Do
                    Select Case strChar
                        Case ControlChars.Cr, ControlChars.Lf
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, strBuffer.ToString, inHeader, inAttribute))
                            Exit Do
                        Case "*"
                            strBuffer.Append(strChar)
                            If PeekNextChar(strCode) = "/" Then
                                strChar = GetNextChar(strCode)
                                strBuffer.Append(strChar)
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, strBuffer.ToString, inHeader, inAttribute))
                                inMultiLineComment = False
                                strChar = GetNextChar(strCode)
                                Exit Do
                            End If
                        Case Else
                            strBuffer.Append(strChar)
                    End Select
                    strChar = GetNextChar(strCode)
                Loop

            End If

            ' Main dispatch loop: the branches consume one token and leave strChar on the first
            ' character not yet tokenized, so the next pass starts there. The only exit from this
            ' loop is the CR/LF case, which adds the end-of-line token.
            Do
                Select Case strChar

                    Case ControlChars.Cr, ControlChars.Lf
                        strOperation = "Processing 'End of Line'"
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_EOL, "", inHeader, inAttribute))
                        Exit Do

                    ' A run of spaces becomes one visible-whitespace token, so three spaces give a
                    ' single three-space token; tabs are not part of the run and fall to Case
                    ' Else.
                    Case " "
                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)

                        'look ahead
                        Do
                            strChar = GetNextChar(strCode)
                            Select Case strChar
                                Case " "
                                    strBuffer.Append(strChar)
                                Case Else
                                    Exit Do
                            End Select
                        Loop

                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_VISIBLE_WHITESPACE, strBuffer.ToString, inHeader, inAttribute))

                    ' Words start with a letter or underscore and continue over letters, digits,
                    ' '_' and '$'.
                    Case "a" To "z", "A" To "Z", "_"

                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)
                        strOperation = "Processing a keyword"

                        'look ahead
                        Do
                            strChar = GetNextChar(strCode)
                            Select Case strChar
                                Case "a" To "z", "A" To "Z", "0" To "9", "_", "$"
                                    strBuffer.Append(strChar)
                                Case Else
                                    Exit Do
                            End Select
                        Loop

                        ' When two or three tokens already exist, the last two are joined with the
                        ' word and tried as one keyword. For 'else if', the tokens 'else' and ' '
                        ' give intStartKeyword 1 and the candidate 'else if'. If the lookup
                        ' accepts the candidate, those pieces become one keyword token; otherwise
                        ' only the word itself is looked up.
                        intStartKeyword = TokenArray.Count - 1
                        If intStartKeyword > 0 And intStartKeyword <= 2 Then
                            strToken = ""

                            objLastToken = CType(TokenArray(intStartKeyword - 1), TokenEntry)
                            objLastToken2 = CType(TokenArray(intStartKeyword), TokenEntry)
                            strToken = objLastToken.Value & objLastToken2.Value & strBuffer.ToString

                            If g_objKeywords.isKeyword(strToken, Language) Then
                                ' RemoveRange(intStartKeyword - 1, 2) removes exactly the two
                                ' tokens that went into the candidate before the merged token is
                                ' added.
                                TokenArray.RemoveRange(intStartKeyword - 1, 2)
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_KEYWORD, strToken, inHeader, inAttribute))
                            Else
                                If g_objKeywords.isKeyword(strBuffer.ToString, Language) Then
                                    TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_KEYWORD, strBuffer.ToString, inHeader, inAttribute))
                                Else
                                    TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_IDENTIFIER, strBuffer.ToString, inHeader, inAttribute))
                                End If
                            End If
                        Else
                            If g_objKeywords.isKeyword(strBuffer.ToString, Language) Then
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_KEYWORD, strBuffer.ToString, inHeader, inAttribute))
                            Else
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_IDENTIFIER, strBuffer.ToString, inHeader, inAttribute))
                            End If
                        End If

                    ' Braces are emitted as keyword tokens; '}' clears inHeader before its token
                    ' is built, so the closing brace is already marked outside the header.
                    Case "{", "}"
                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)
                        If strChar = "}" Then
                            inHeader = False
                        End If
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_KEYWORD, strBuffer.ToString, inHeader, inAttribute))
                        strChar = GetNextChar(strCode)

                    ' A semicolon ends the header: inHeader is cleared first, so the semicolon
                    ' token itself carries False.
                    Case ";"
                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)
                        inHeader = False
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TEXT, strBuffer.ToString, inHeader, inAttribute))
                        strChar = GetNextChar(strCode)

                    Case "]"
                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)
                        ' The closing bracket is added while inAttribute is still set, so it is
                        ' marked as part of the attribute, and only then is the flag cleared for
                        ' the tokens after it.
                        If inAttribute Then
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TEXT, strBuffer.ToString, inHeader, inAttribute))
                            inAttribute = False
                        Else
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TEXT, strBuffer.ToString, inHeader, inAttribute))
                        End If
                        strChar = GetNextChar(strCode)

                    Case "["
                        blnIsWhitespace = True
                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)

                        ' '[' opens an attribute only when every token already in TokenArray is
                        ' visible whitespace or the list is empty. '[Serializable]' at the start
                        ' of a line sets inAttribute, while 'arr[0]' does not, because 'arr'
                        ' precedes the bracket.
                        For intJ = TokenArray.Count - 1 To 0 Step -1

                            objToken = CType(TokenArray(intJ), TokenEntry)
                            If objToken.Kind <> TOKEN_KINDS.TOKEN_VISIBLE_WHITESPACE Then
                                blnIsWhitespace = False
                                Exit For
                            End If

                        Next

                        ' inAttribute is set before Add so the opening bracket is marked as
                        ' attribute text.
                        If blnIsWhitespace Then
                            inAttribute = True
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TEXT, strBuffer.ToString, inHeader, inAttribute))
                        Else
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TEXT, strBuffer.ToString, inHeader, inAttribute))
                        End If

                        strChar = GetNextChar(strCode)

                    ' Numbers collect digits and dots in any order, so '1.2.3' is one token; a
                    ' suffix letter such as the 'f' in '3.14f' stops the run and is tokenized next
                    ' as a word.
                    Case "0" To "9"
                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)

                        'look ahead
                        Do
                            strChar = GetNextChar(strCode)
                            Select Case strChar
                                Case "0" To "9", "."
                                    strBuffer.Append(strChar)
                                Case Else
                                    Exit Do
                            End Select
                        Loop

                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_NUMBER, strBuffer.ToString, inHeader, inAttribute))

                    Case "&"
                        'could be a hex value outside of parameterized declarations, in which case VBC will error
                        blnIsHex = False
                        strOperation = "Processing a possible Hex value or && operator"
                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)
                        ' The character after '&' is read before the hex test; when it is not 'H'
                        ' it stays in strChar for the next pass, so '&&' becomes two one-character
                        ' operator tokens.
                        strChar = GetNextChar(strCode)

                        ' A hex literal continues over hex digits and '&', so '&H1F&' is one
                        ' number token; 'h' passes this test too.
                        If strChar = "H" Then

                            blnIsHex = True
                            strBuffer.Append(strChar)

                            Do
                                strChar = GetNextChar(strCode)
                                Select Case strChar
                                    Case "a" To "f", "A" To "F", "&"
                                        strBuffer.Append(strChar)
                                    Case "0" To "9"
                                        strBuffer.Append(strChar)
                                    Case Else
                                        Exit Do
                                End Select
                            Loop

                        End If

                        If blnIsHex Then
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_NUMBER, strBuffer.ToString, inHeader, inAttribute))
                        Else
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_OPERATOR, strBuffer.ToString, inHeader, inAttribute))
                        End If

                    Case "."
                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)
                        ' A dot becomes collapsible text only when isLineOutputAsCollapsedOutline
                        ' returns True and strCode equals '..' exactly; then the dot and the next
                        ' two characters read form one three-character token. Otherwise the dot is
                        ' a one-character operator.
                        If isLineOutputAsCollapsedOutline() And strCode.Length = 2 And strCode.Equals("..") Then
                            strChar = GetNextChar(strCode)
                            strBuffer.Append(strChar)
                            strChar = GetNextChar(strCode)
                            strBuffer.Append(strChar)
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COLLAPSIBLE_TEXT, strBuffer.ToString, inHeader, inAttribute))
                        Else
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_OPERATOR, strBuffer.ToString, inHeader, inAttribute))
                        End If
                        strChar = GetNextChar(strCode)

                    Case "/"

                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)

                        If PeekNextChar(strCode) = "/" Then
                            'single line comment
                            astrRegExp = System.Text.RegularExpressions.Regex.Matches(strCode, "/[^\r]*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                            ' Only the first regex match is used: a slash and everything after it
                            ' up to a carriage return. It is appended after the slash already in
                            ' strBuffer. Under collapsed-outline output, a match that ends in
                            ' '...' becomes collapsible text instead of a comment. Mid with Length
                            ' + 1 then cuts strCode to the text after the matched length.
                            If astrRegExp.Count >= 1 Then
                                objRegExp = CType(astrRegExp.Item(0), Match)
                                If isLineOutputAsCollapsedOutline() And EndsWith(objRegExp.Value, "...") Then
                                    strBuffer.Append(objRegExp.Value)
                                    TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COLLAPSIBLE_TEXT, strBuffer.ToString, inHeader, inAttribute))
                                Else
                                    strBuffer.Append(objRegExp.Value)
                                    TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, strBuffer.ToString, inHeader, inAttribute))
                                End If
                                strCode = Mid(strCode, objRegExp.Length + 1)
                                strChar = GetNextChar(strCode)
                            End If

                        ElseIf PeekNextChar(strCode) = "*" Then

                            strChar = GetNextChar(strCode)
                            strBuffer.Append(strChar)
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, strBuffer.ToString, inHeader, inAttribute))
                            strBuffer = New StringBuilder()

                            'multiline comment
                            strChar = GetNextChar(strCode)
                            inMultiLineComment = True
                            Do
                                Select Case strChar
                                    Case ControlChars.Cr, ControlChars.Lf
                                        ' When the line ends inside the comment, the partial body
                                        ' is emitted and the flag stays True for the next line's
                                        ' call. strChar stays on the CR or LF, so the main loop
                                        ' adds the end-of-line token.
                                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, strBuffer.ToString, inHeader, inAttribute))
                                        Exit Do
                                    Case "*"
                                        strBuffer.Append(strChar)
                                        If PeekNextChar(strCode) = "/" Then
                                            strChar = GetNextChar(strCode)
                                            strBuffer.Append(strChar)
                                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, strBuffer.ToString, inHeader, inAttribute))
                                            strChar = GetNextChar(strCode)
                                            inMultiLineComment = False
                                            Exit Do
                                        End If
                                    Case Else
                                        strBuffer.Append(strChar)
                                End Select
                                strChar = GetNextChar(strCode)
                            Loop
                        Else
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_OPERATOR, strBuffer.ToString, inHeader, inAttribute))
                            strChar = GetNextChar(strCode)
                        End If

                    Case ":"

                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_OPERATOR, strBuffer.ToString, inHeader, inAttribute))

                        'look ahead
                        strCode1 = strCode
                        ' strCode1 keeps strCode as it was before this read, and the REM test
                        ' below runs on that copy after trimming leading spaces and upper-casing.
                        strChar = GetNextChar(strCode)

                        ' A 'REM ' remainder after ':' turns the rest of the line into one comment
                        ' token. Only a carriage return ends this collection, and strChar is left
                        ' on it for the main loop's end-of-line token.
                        If StartsWith(UCase(LTrim(strCode1)), "REM ") Then
                            'single line comment
                            strBuffer = New StringBuilder()
                            strBuffer.Append(strChar)
                            Do
                                strChar = GetNextChar(strCode)
                                Select Case strChar
                                    Case ControlChars.Cr
                                        Exit Do
                                    Case Else
                                        strBuffer.Append(strChar)
                                End Select
                            Loop
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, strBuffer.ToString, inHeader, inAttribute))
                        End If

                    ' Double and single quotes both open a string token that keeps its delimiters.
                    Case """", "'"

                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)

                        blnEscaped = False

                        ' The opening quote character closes the string unless a backslash escapes
                        ' it, so an apostrophe inside "it's" stays in the token. A second backslash cancels
                        ' the first, so in "a\\" the next quote closes the string. An unclosed
                        ' string stops at CR without consuming it, and the main loop then emits
                        ' the end-of-line token.
                        Do
                            strChar = GetNextChar(strCode)
                            Select Case strChar
                                Case """", "'"
                                    strBuffer.Append(strChar)
                                    If blnEscaped Then
                                        blnEscaped = False
                                    ElseIf strChar = strBuffer.ToString(0, 1) Then
                                        strChar = GetNextChar(strCode)
                                        Exit Do
                                    End If
                                Case "\"
                                    If blnEscaped Then
                                        blnEscaped = False
                                    Else
                                        blnEscaped = True
                                    End If
                                    strBuffer.Append(strChar)
                                Case ControlChars.Cr
                                    Exit Do
                                ' Any other character cancels a pending escape, so in '\n' the
                                ' backslash no longer affects a later quote.
                                Case Else
                                    blnEscaped = False
                                    strBuffer.Append(strChar)
                            End Select
                        Loop

                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_STRING, strBuffer.ToString, inHeader, inAttribute))

                    ' '#' and the letters, digits, '_' and '$' after it form one
                    ' preprocessor-keyword token; in '#region Setup' the token is '#region' and
                    ' the space ends the run.
                    Case "#"
                        blnIsPreprocessor = True
                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)
                        Do
                            strChar = GetNextChar(strCode)
                            Select Case strChar
                                Case "a" To "z", "A" To "Z"
                                    strBuffer.Append(strChar)
                                Case "0" To "9", "_", "$"
                                    strBuffer.Append(strChar)
                                    blnIsPreprocessor = False
                                Case Else
                                    Exit Do
                            End Select
                        Loop
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_PREPROCESSOR_KEYWORD, strBuffer.ToString, inHeader, inAttribute))

                    ' Remaining single-character operators become one-character operator tokens.
                    Case "=", ".", "+", "<", ">", "-", "&", "/", "%", "!", "?", "~"
                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_OPERATOR, strBuffer.ToString, inHeader, inAttribute))
                        strChar = GetNextChar(strCode)

                    ' Parentheses, commas and similar punctuation become one-character text
                    ' tokens.
                    Case ";", "{", "}", "[", "]", "(", ")", ","
                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TEXT, strBuffer.ToString, inHeader, inAttribute))
                        strChar = GetNextChar(strCode)

                    ' Any other character, such as a tab, '*', '@' or '|', becomes a one-character
                    ' token of the number kind.
                    Case Else

                        strBuffer = New StringBuilder()
                        strBuffer.Append(strChar)
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_NUMBER, strBuffer.ToString, inHeader, inAttribute))
                        strChar = GetNextChar(strCode)

                End Select

                blnIsToken = False

            Loop

            ' TrimToSize drops spare ArrayList capacity once the line is done; it runs only on the
            ' normal path, not for blank lines or after an error.
            TokenArray.TrimToSize()

        Catch ex As Exception

            ' strOperation holds the most recent stage label set above, which may belong to an
            ' earlier token than the one that failed.
            ShowError(ex, strOperation)

        End Try

    End Sub


    ''' <summary>
    ''' Sets the print document's page-layout watermark to the configured image, centered on the
    ''' page, when watermarks are enabled, a file is named and the current mode is not the cover
    ''' sheet; otherwise the watermark is left untouched.
    ''' </summary>
    Friend Sub RenderWatermark()

        Dim strOperation As String = ""
        Dim img As C1.C1Preview.RenderImage
        Dim area As C1.C1Preview.RenderArea


        Try

            'set up tracing information
            g_objTrace.SetContext(COMPONENT_NAME, "RenderWatermark", "")


            ' A path made only of spaces counts as no file.
            If g_objOptions.General.PrintWatermark And Not Trim(g_objOptions.General.WatermarkBitmapFile) = "" Then
                If Not g_CurrentPrintingMode = enPrinting.PRINTING_COVERSHEET Then
                    With m_PrintDocument
                        ' The area spans the full page width and height so the image can be
                        ' centered in it. FlowAlign centers it horizontally, and the Y expression,
                        ' evaluated by the preview engine, places it midway down: with an 11-inch
                        ' page and a 3-inch image it lands 4 inches from the top.
                        area = New C1.C1Preview.RenderArea
                        img = New C1.C1Preview.RenderImage
                        area.Width = "100%"
                        area.Height = "100%"
                        ' Image.FromFile throws when the file is missing or not a valid image; the
                        ' Catch reports it with an empty stage label because strOperation is never
                        ' set in this method.
                        img.Image = Image.FromFile(g_objOptions.General.WatermarkBitmapFile)
                        img.Style.FlowAlign = C1.C1Preview.FlowAlignEnum.Center
                        img.Y = "(page.height - img.height)/2"
                        area.Children.Add(img)
                        .PageLayout.Watermark = area
                    End With
                End If
            End If

        Catch ex As Exception

            ShowError(ex, strOperation)

        End Try

    End Sub



    ''' <summary>
    ''' Runs when the preview form closes. It drops the references to the preview control, progress
    ''' form, preview form, print document and render canvas, and empties m_Members, which must not
    ''' be Nothing here or Clear throws.
    ''' </summary>
    Private Sub m_fPreview_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles m_fPreview.FormClosed

        m_CurrentPrintPreviewControl = Nothing
        m_fProgress = Nothing
        ' Setting the WithEvents field m_fPreview to Nothing also detaches this handler from the
        ' closed form.
        m_fPreview = Nothing
        m_Members.Clear()
        m_PrintDocument = Nothing
        m_RenderCanvas = Nothing

    End Sub

End Class
