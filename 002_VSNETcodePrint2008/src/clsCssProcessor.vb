Option Compare Text

Imports System.Text.RegularExpressions

Friend Class clsCssProcessor

    Private Const COMPONENT_NAME As String = "clsCssProcessor"

    ''' <summary>
    ''' Every token here is created with StartOfWord and ContinueString False. The outer loop leaves
    ''' only through its vbCr/vbLf case, so the characters read must reach a line break; a line
    ''' processed without error ends with one EOL token.
    ''' </summary>
    Friend Sub ParseStatement(ByVal Language As enSupportedLanguages, ByRef ParsingState As Parsing_State, ByVal Statement As String, ByRef TokenArray As System.Collections.ArrayList, ByRef inMultiLineComment As Boolean)
        Dim ProcName As String = ""

        Dim myStringBuilder As System.Text.StringBuilder
        Dim myChar As String
        Dim StartOfWord As Boolean
        Dim ContinueString As Boolean
        Dim inEscapeSequence As Boolean
        Dim WorkingStatement As String
        Dim indexCss As Integer
        Dim matchCollection As MatchCollection
        Dim match As Match

        Try

            g_objTrace.SetContext(COMPONENT_NAME, "ParseStatement")

            myChar = ""
            ContinueString = False
            StartOfWord = False
            WorkingStatement = Statement

            ' A line that is empty or only whitespace yields a single EOL token and changes
            ' neither ParsingState nor inMultiLineComment, so an open comment stays open across
            ' it.
            If WorkingStatement.TrimEnd = "" Then
                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_EOL, "", StartOfWord, ContinueString))
                Exit Sub
            End If

            ' Each branch below is entered with the character it must handle already in myChar.
            myChar = GetNextChar(WorkingStatement)

            indexCss = -1

            If inMultiLineComment Then
                myStringBuilder = New System.Text.StringBuilder

                While 1
                    Select Case myChar
                        Case vbCr
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, myStringBuilder.ToString, StartOfWord, ContinueString))
                            Exit While
                        Case vbLf
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, myStringBuilder.ToString, StartOfWord, ContinueString))
                            Exit While
                        Case "*"
                            'If the star is the last character of the string
                            myStringBuilder.Append(myChar)
                            If PeekNextChar(WorkingStatement) = "/" Then
                                myChar = GetNextChar(WorkingStatement)
                                myStringBuilder.Append(myChar)
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, myStringBuilder.ToString, StartOfWord, ContinueString))
                                inMultiLineComment = False
                                myChar = GetNextChar(WorkingStatement)
                                Exit While
                            End If

                        Case Else
                            myStringBuilder.Append(myChar)
                    End Select
                    myChar = GetNextChar(WorkingStatement)
                End While

            End If

            While 1

                Select Case myChar
                    Case vbCr, vbLf
                        ProcName = "Processing 'End of Line'"
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_EOL, "", StartOfWord, ContinueString))
                        Exit While

                    ' A run of spaces becomes one visible-whitespace token; the loop stops on the
                    ' first non-space, which is left in myChar for the next pass. Tabs are not
                    ' part of the run and fall to Case Else as single text tokens.
                    Case " "
                        'save it away in case...
                        myStringBuilder = New System.Text.StringBuilder
                        myStringBuilder.Append(myChar)
                        Do While 1
                            myChar = GetNextChar(WorkingStatement)
                            If myChar = " " Then
                                myStringBuilder.Append(myChar)
                            Else
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_VISIBLE_WHITESPACE, myStringBuilder.ToString, StartOfWord, ContinueString))
                                Exit Do
                            End If
                        Loop

                    ' A word begins with a letter, underscore or dot and continues with letters,
                    ' digits, underscore, comma or hyphen. So '.5em' and 'h1,h2' each form one
                    ' word, while a leading '#' or '-' does not start one. The character that ends
                    ' the word stays in myChar.
                    Case "a" To "z", "A" To "Z", "_", "."
                        myStringBuilder = New System.Text.StringBuilder
                        myStringBuilder.Append(myChar)
                        Do While 1
                            myChar = GetNextChar(WorkingStatement)

                            Select Case myChar
                                Case "a" To "z", "A" To "Z", "0" To "9", "_", ",", "-"
                                    'handle the remaining characters of the type
                                    myStringBuilder.Append(myChar)
                                Case Else
                                    'we've reached a invalid character for a type. Abort
                                    Exit Do
                            End Select
                        Loop

                        ' The word's kind depends on ParsingState, and for any other state the
                        ' word is dropped. Example: 'body { color: red; }' yields selector 'body',
                        ' '{' (state becomes property name), property name 'color', ':' (state
                        ' becomes property value), value 'red', ';' (back to property name) and
                        ' '}' (back to selector), with whitespace tokens between them.
                        Select Case ParsingState
                            Case Parsing_State.Parsing_selector
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_CSS_SELECTOR, myStringBuilder.ToString, StartOfWord, ContinueString))
                            Case Parsing_State.Parsing_property_name
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_CSS_PROPERTY_NAME, myStringBuilder.ToString, StartOfWord, ContinueString))
                            Case Parsing_State.Parsing_property_value
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_CSS_PROPERTY_VALUE, myStringBuilder.ToString, StartOfWord, ContinueString))
                            Case Else
                                'nothing to do here
                        End Select

                    ' Each of these four delimiters becomes a one-character text token and sets
                    ' the state for the words after it: ':' starts a value, '{' and ';' a property
                    ' name, '}' a selector. The state carries over to later lines because
                    ' ParsingState is passed by reference.
                    Case ":"

                        myStringBuilder = New System.Text.StringBuilder
                        myStringBuilder.Append(myChar)
                        StartOfWord = False
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TEXT, myStringBuilder.ToString, StartOfWord, ContinueString))
                        myChar = GetNextChar(WorkingStatement)
                        ParsingState = Parsing_State.Parsing_property_value

                    Case "{"
                        myStringBuilder = New System.Text.StringBuilder
                        myStringBuilder.Append(myChar)
                        StartOfWord = False
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TEXT, myStringBuilder.ToString, StartOfWord, ContinueString))
                        myChar = GetNextChar(WorkingStatement)
                        ParsingState = Parsing_State.Parsing_property_name

                    Case "}"
                        myStringBuilder = New System.Text.StringBuilder
                        myStringBuilder.Append(myChar)
                        StartOfWord = False
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TEXT, myStringBuilder.ToString, StartOfWord, ContinueString))
                        myChar = GetNextChar(WorkingStatement)
                        ParsingState = Parsing_State.Parsing_selector

                    Case ";"
                        myStringBuilder = New System.Text.StringBuilder
                        myStringBuilder.Append(myChar)
                        StartOfWord = False
                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TEXT, myStringBuilder.ToString, StartOfWord, ContinueString))
                        myChar = GetNextChar(WorkingStatement)
                        ParsingState = Parsing_State.Parsing_property_name

                    ' A number takes only digits and dots, so a unit ends it and is read next as a
                    ' word: '12.5px' gives '12.5' and then 'px', both of the current state's kind.
                    Case "0" To "9"
                        myStringBuilder = New System.Text.StringBuilder
                        myStringBuilder.Append(myChar)

                        Do While 1
                            myChar = GetNextChar(WorkingStatement)
                            Select Case myChar
                                Case "0" To "9"
                                    'nothing to do here
                                Case "."
                                    'nothing to do here
                                Case Else
                                    Exit Do
                            End Select
                            myStringBuilder.Append(myChar)
                        Loop


                        Select Case ParsingState
                            Case Parsing_State.Parsing_selector
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_CSS_SELECTOR, myStringBuilder.ToString, StartOfWord, ContinueString))
                            Case Parsing_State.Parsing_property_name
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_CSS_PROPERTY_NAME, myStringBuilder.ToString, StartOfWord, ContinueString))
                            Case Parsing_State.Parsing_property_value
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_CSS_PROPERTY_VALUE, myStringBuilder.ToString, StartOfWord, ContinueString))
                            Case Else
                                'nothing to do here
                        End Select

                    Case "/"
                        myStringBuilder = New System.Text.StringBuilder
                        myStringBuilder.Append(myChar)

                        'Look for a comment - could be exactly one "/" if it's an operator
                        If ParsingState <> Parsing_State.Parsing_property_value AndAlso PeekNextChar(WorkingStatement) = "/" Then
                            'Single line comment c++ style, tack on the end of the line and then push a comment onto the stack -- the "/"
                            matchCollection = Regex.Matches(WorkingStatement, "/[^\r]*", RegexOptions.IgnoreCase)
                            If matchCollection.Count >= 1 Then
                                match = matchCollection(0)
                                myStringBuilder.Append(match.Value)
                                TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, myStringBuilder.ToString, StartOfWord, ContinueString))
                                WorkingStatement = Mid(WorkingStatement, match.Length + 1)
                                myChar = GetNextChar(WorkingStatement)
                            End If

                        ElseIf PeekNextChar(WorkingStatement) = "*" Then
                            'Multi-line comment C-style!! 
                            myChar = GetNextChar(WorkingStatement)
                            myStringBuilder.Append(myChar)
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, myStringBuilder.ToString, StartOfWord, ContinueString))

                            ' get the next character
                            myStringBuilder = New System.Text.StringBuilder
                            myChar = GetNextChar(WorkingStatement)

                            inMultiLineComment = True
                            While 1
                                Select Case myChar
                                    Case vbCr
                                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, myStringBuilder.ToString, StartOfWord, ContinueString))
                                        Exit While
                                    Case vbLf
                                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, myStringBuilder.ToString, StartOfWord, ContinueString))
                                        Exit While

                                    Case "*"
                                        'If the star is the last character of the string
                                        myStringBuilder.Append(myChar)
                                        If PeekNextChar(WorkingStatement) = "/" Then
                                            myChar = GetNextChar(WorkingStatement)
                                            myStringBuilder.Append(myChar)
                                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_COMMENT, myStringBuilder.ToString, StartOfWord, ContinueString))
                                            inMultiLineComment = False
                                            myChar = GetNextChar(WorkingStatement)
                                            Exit While
                                        End If

                                    Case Else
                                        myStringBuilder.Append(myChar)
                                End Select
                                myChar = GetNextChar(WorkingStatement)
                            End While
                        Else
                            'We are a divide operator
                            TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_OPERATOR, myStringBuilder.ToString, StartOfWord, ContinueString))
                            myChar = GetNextChar(WorkingStatement)
                        End If

                    ' A backslash makes the following quote part of the string; any other
                    ' character clears the escape. At vbCr or vbLf the string stops without consuming it,
                    ' so an unterminated string is still followed by an EOL token.
                    Case """", "'"
                        myStringBuilder = New System.Text.StringBuilder
                        myStringBuilder.Append(myChar)
                        inEscapeSequence = False

                        Do While 1
                            myChar = GetNextChar(WorkingStatement)
                            Select Case myChar
                                Case """", "'"
                                    myStringBuilder.Append(myChar)
                                    ' Only the quote character that opened the string closes it,
                                    ' compared with the builder's first character, so the
                                    ' apostrophe in "it's" stays content. The closing quote is
                                    ' kept in the token and myChar moves past it.
                                    If Not inEscapeSequence AndAlso myChar = myStringBuilder.ToString(0, 1) Then
                                        ' We've found the end of our string
                                        myChar = GetNextChar(WorkingStatement)
                                        Exit Do
                                    End If
                                    inEscapeSequence = False
                                Case "\"
                                    inEscapeSequence = True
                                    myStringBuilder.Append(myChar)
                                Case vbCr, vbLf
                                    Exit Do
                                Case Else
                                    inEscapeSequence = False
                                    myStringBuilder.Append(myChar)
                            End Select
                        Loop

                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_STRING, myStringBuilder.ToString, StartOfWord, ContinueString))

                    ' Any other character, such as '#', '(', a tab, or a '-' or ',' not inside a
                    ' word, becomes a one-character text token.
                    Case Else
                        myStringBuilder = New System.Text.StringBuilder
                        myStringBuilder.Append(myChar)

                        TokenArray.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TEXT, myStringBuilder.ToString, StartOfWord, ContinueString))
                        myChar = GetNextChar(WorkingStatement)
                End Select
            End While

            ' TrimToSize only shrinks the list's capacity to its count; the tokens themselves are
            ' unchanged.
            TokenArray.TrimToSize()

        Catch ex As Exception

            ' After ShowError the method returns with whatever tokens were added so far, which may
            ' lack the line's EOL token.
            ShowError(ex, ProcName)

        End Try

    End Sub


End Class
