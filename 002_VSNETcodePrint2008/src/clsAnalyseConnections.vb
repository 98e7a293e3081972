Option Compare Text

''' <summary>
''' Keeps a stack of clsConnection entries; the last element is the top. Each Analyse call may
''' push, then pops the top and returns it.
''' </summary>
Friend Class clsAnalyseConnections

    Private Const COMPONENT_NAME As String = "clsAnalyseConnections"

    Private m_ConnectionStack As New ArrayList
    ''' <summary>
    ''' Searched by isPairingConstruct, case-sensitively.
    ''' </summary>
    Private m_ConstructModifiers As New ArrayList
    Private m_ConstructNames As New ArrayList
    Private m_ExpectingOpenBracket As Boolean = False
    Private m_ExpectingCloseBracket As Boolean = False
    Private m_OpenBracketCount As Integer = 0
    Private m_UnwantedOpenBracketCount As Integer = 0
    Private m_IndentSize As Integer

    Private mvasInProc As Object
    Private mvasInCode As Object
    Private mvasOutProc As Object
    Private mvasOutCode As Object
    Private mbIndentProc As Boolean     ' Indent sub function do property code
    Private mbIndentCase As Boolean     ' Indent case code inside select
    Private mbIndentFirst As Boolean    ' Indent 1st layer of sub,functtion, property
    Private miIndents As Integer
    Private miIndentNext As Integer

    Private m_ConnectingPairOnSameLine As Boolean

    Public Enum ConnectionReasons
        CLOSED_CONNECTIONS
        NEW_PAGE
        NEW_COLUMN
    End Enum

    ''' <summary>
    ''' Called from New. If any step throws, only a message box is shown and later fields keep
    ''' their defaults.
    ''' </summary>
    Public Sub Initialise()

        Try
            'List the Construct modifiers
            With m_ConstructModifiers
                .Add("Default")
                .Add("Friend")
                .Add("MustOverride")
                .Add("NotInheritable")
                .Add("NotOverridable")
                .Add("Overloads")
                .Add("Overridable")
                .Add("Overrides")
                .Add("Partial")
                .Add("Private")
                .Add("Protected")
                .Add("Public")
                .Add("ReadOnly")
                .Add("Shadows")
                .Add("Shared")
                .Add("WriteOnly")
            End With

            'List the Construct names
            With m_ConstructNames
                .Add("Class")
                .Add("Enum")
                .Add("Function")
                .Add("Get")
                .Add("Interface")
                .Add("Module")
                .Add("Namespace")
                .Add("Property")
                .Add("Set")
                .Add("Structure")
                .Add("Sub")
            End With

            miIndents = 0
            miIndentNext = 0

            mbIndentProc = True
            mbIndentCase = False
            mbIndentFirst = False

            ' Split(",") keeps the blank after each comma, so every element after the first
            ' starts with a space. mvasInProc gets 4 x 2 x 7 = 56 entries, indexes 0 to 55.
            Dim vasPublic As String() = ", Public, Private, Friend".Split(",")
            Dim vasStatic As String() = ", Static ".Split(",")
            Dim vasKeywords As String() = "Sub, Function, Property Let, Property Get, Property Set, Type, Enum".Split(",")
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim iPos As Integer
            iPos = 0

            mvasInProc = New Object(1) {}
            For i = 0 To UBound(vasPublic)
                For j = 0 To UBound(vasStatic)
                    For k = 0 To UBound(vasKeywords)
                        ' The array grows one slot per combination, so its final length equals
                        ' the count.
                        ReDim Preserve mvasInProc(iPos)
                        mvasInProc(iPos) = vasPublic(i) & vasStatic(j) & vasKeywords(k)
                        iPos = iPos + 1
                    Next
                Next
            Next

            mvasInCode = "If, ElseIf, Else, #If, #ElseIf, #Else, Select Case, Case, Using, With, For, Do, While".Split(",")
            mvasOutProc = "End Sub, End Function, End Property, End Type, End Enum".Split(",")
            mvasOutCode = "ElseIf, Else, End If, #ElseIf, #Else, #End If, Case, End Select, End With, End Using, Next, Loop, Wend".Split(",")
            ' So select case is indented if we lnow what the next token is
            If mbIndentCase Then
                ReDim Preserve mvasInCode(UBound(mvasInCode) + 1)
                mvasInCode(UBound(mvasInCode)) = "Select Case"
                ReDim Preserve mvasOutCode(UBound(mvasOutCode) + 1)
                mvasOutCode(UBound(mvasOutCode)) = "End Select"
            End If
        Catch excep As System.Exception
            MsgBox("DrawConnections class failed to initalise")
        End Try

    End Sub

    ' Method       : AnalyseStatementBasic
    ' Inputs       : SourceLine - the sourceline (which may contain more than one statement (separated by ':')
    '                Header - TRUE if we know we are in the first line of a connecting construct (Sub MyName)
    ' Description  : Analyse the statement and push/pop keywords from the connect stack as necessary
    '                
    Public Function AnalyseStatementBasic(ByVal StarOfMember As Boolean, ByVal SourceLine As String, ByVal Tokens As ArrayList, ByVal inHeader As Boolean) As clsConnection
        Dim objToken As Main.TokenEntry = Nothing
        Dim bInComment As Boolean = False
        Dim chThis As Char
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim strWorking As String
        Dim OpenBrackets As Integer
        Dim vasPhrases() As String = Nothing
        Dim intStatementNr As Integer = 0
        Dim bSplitStatement As Boolean
        Dim sbThis As System.Text.StringBuilder
        Dim strToken As String
        Dim strKeyword As String
        Dim objThis As Main.TokenEntry

        Dim iToken As Integer
        Dim bIsPairingConstruct As Boolean

        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "AnalyseStatementBasic", "")

            iToken = 0
            'Init routine
            OpenBrackets = -1
            bSplitStatement = False

            ' Split up the sourceline into several statements
            strWorking = SourceLine
            pos1 = 0
            chThis = Main.GetNextChar(strWorking)
            ' Do the buffer assembly loop
            sbThis = New System.Text.StringBuilder
            sbThis.Append(chThis)
            ' The scan ends only when a carriage return is read, so SourceLine must end with
            ' vbCr whenever it contains ':'.
            If InStr(SourceLine, ":", CompareMethod.Text) > 0 Then
                'The statement contains a : (may be part of a comment or string
                'Split into separate statements
                Do
                    Select Case chThis
                        Case ":"        'Found a seperator
                            ' Drops the ':' appended on the previous step.
                            sbThis.Remove(sbThis.Length - 1, 1)
                            OpenBrackets = OpenBrackets + 1
                            ReDim Preserve vasPhrases(OpenBrackets)
                            vasPhrases(OpenBrackets) = sbThis.ToString()
                            sbThis = New System.Text.StringBuilder
                            chThis = Main.GetNextChar(strWorking)
                            sbThis.Append(chThis)

                        Case vbCr        'Found end of line
                            sbThis.Append(chThis)
                            OpenBrackets = OpenBrackets + 1
                            ReDim Preserve vasPhrases(OpenBrackets)
                            vasPhrases(OpenBrackets) = sbThis.ToString()
                            Exit Do

                        ' Quoted text is copied as is, so ':' inside it does not split the
                        ' line. After the closing quote the next character is read, so a ':'
                        ' right after a string still splits. An unterminated string stops at
                        ' vbCr, and the outer loop then stores the phrase.
                        Case """"        'Found start of string, make sure we do not see split on ':' inside it
                            Do
                                chThis = Main.GetNextChar(strWorking)
                                sbThis.Append(chThis)
                                Select Case chThis
                                    Case """"
                                        chThis = Main.GetNextChar(strWorking)
                                        sbThis.Append(chThis)
                                        Exit Do
                                    Case vbCr
                                        Exit Do
                                End Select
                            Loop

                        Case Else
                            chThis = Main.GetNextChar(strWorking)
                            sbThis.Append(chThis)
                    End Select
                Loop
            End If

            ' Without ':' the whole line is the single phrase.
            If vasPhrases Is Nothing Then
                OpenBrackets = OpenBrackets + 1
                ReDim Preserve vasPhrases(OpenBrackets)
                vasPhrases(0) = SourceLine
            End If
            ' True with two or more phrases. "a = 1: b = 2" plus its line end gives two
            ' phrases (UBound 1), so this is True and the loop below analyses each
            ' phrase.
            bSplitStatement = (UBound(vasPhrases) > 0)

            'Work through each statement (there may be more than one
            While intStatementNr <= UBound(vasPhrases)

                strToken = " " & ReplaceTabsWithSpaces(vasPhrases(intStatementNr), g_objOptions.BasicTabSize, Main.enSupportedLanguages.NONE).Trim
                intStatementNr = intStatementNr + 1     'Set up the next statement in readiness
                ' Get first char from buffer
                Do
                    chThis = Main.GetNextChar(strToken)
                    Select Case chThis
                        ' A phrase starting with '<' is skipped up to the matching '>'. Quoted
                        ' text inside is passed over with backslash escapes honoured, so a '>'
                        ' within quotes does not end the skip.
                        Case "<"
                            bInComment = True
                            Exit Do
                        Case " "
                        Case vbCr
                            Exit Do
                        Case Else
                            ' The first non-blank character is put back in front of the rest.
                            strToken = chThis & strToken
                            Exit Do
                    End Select
                Loop

                If bInComment Then
                    Do
                        chThis = Main.GetNextChar(strToken)
                        Select Case chThis
                            Case vbCr
                                Exit Do
                            Case ">"
                                chThis = Main.GetNextChar(strToken)
                                Exit Do
                            Case """"
                                ' Searching for the end of a string. Must ignore escaped quotes
                                Dim bForNextEscape As Boolean = False
                                Do
                                    chThis = Main.GetNextChar(strToken)
                                    Select Case chThis
                                        Case """"
                                            If bForNextEscape = False Then
                                                chThis = Main.GetNextChar(strToken)
                                                Exit Do
                                            Else
                                                bForNextEscape = False
                                            End If
                                        Case "\"
                                            bForNextEscape = True
                                        Case vbCr
                                            Exit Do
                                        Case Else
                                            bForNextEscape = False
                                    End Select
                                Loop
                        End Select
                    Loop
                    bInComment = False
                End If

                Dim strConstruct As String = ""
                bIsPairingConstruct = isPairingConstruct(strToken, strConstruct, StarOfMember)

                ' aha.. we found a pairing construct. So we must do a Push of that item
                If bIsPairingConstruct Then
                    ' Interface members have no End lines in Visual Basic. Once an Interface
                    ' is pushed, nothing more is pushed until an "End Interface" keyword
                    ' clears the flag.
                    If Not m_bInterface Then
                        Me.PushKeyword(strConstruct, True, False, False, bSplitStatement)
                        m_bInterface = strConstruct.Equals("Interface")
                    End If
                    ' This skips the keyword scan for this phrase. It is never reset, so it
                    ' also holds for the remaining phrases of this call.
                    inHeader = True
                End If

                If Not inHeader Then

                    ' iToken carries across phrases. If every remaining token is blank, it
                    ' ends at Tokens.Count and the indexing below raises, which is reported
                    ' through ShowError.
                    For iToken = iToken To Tokens.Count - 1
                        objToken = CType(Tokens(iToken), TokenEntry)
                        If Trim(objToken.Value) <> "" Or objToken.Kind = TOKEN_KINDS.TOKEN_EOL Then Exit For
                    Next iToken

                    objToken = CType(Tokens(iToken), TokenEntry)
                    strKeyword = objToken.Value
                    'Do the analysis - the string 'phrases' must be one of the following:
                    Dim bNotKeyword As Boolean = True
                    'Find any keyword that may be at the start (note only 1 per line will result in entries on the connect stack
                    '(The first one actually)
                    If g_objKeywords.isKeyword(strKeyword, Main.enSupportedLanguages.BASIC) Then
                        bNotKeyword = False
                        Select Case strKeyword
                            Case "If"
                                Dim bIsMultiStatement As Boolean = True       'Assume this is a multiline if by default
                                'Should now search the statement, part in part out of start kdeyword connectors
                                'Purpose:
                                'Do not find a spurious match in a comnent midway
                                'If multiline start is as normal eg If 1=1 Then
                                'But if started as eg If: statement Then we need to scan the entire lineto detect the Then is a comnet and avoid a spurious match
                                'Also note that there are two possivilities involving the If.
                                '<If> <condition> <Then> <statement>
                                '<If> <condition> <Then> <'comment>
                                'If we find < Then > Then need to peek at the next token to see if end of line off
                                Dim strThis As String = LTrim(strToken)
                                ' A single-line If (code after Then) has no End If, so it must
                                ' not be pushed. String literals and the trailing comment are
                                ' removed first, so a " Then " inside them is not matched. "If
                                ' a = 1 Then b = 2" is not pushed; "If a Then ' note" is.
                                If Left(strThis, 3) = "If " Or Left(strThis, 4) = "#If " Then
                                    'Looks like a normal If, but may have a wrong split
                                    pos1 = InStr(1, strThis, """", CompareMethod.Text)
                                    'Buffer up the phrases trapping the string constants
                                    While pos1 <> 0
                                        pos2 = InStr(pos1 + 1, strThis, """", CompareMethod.Text)
                                        ' An unterminated string removes everything from its
                                        ' opening quote to the end.
                                        If pos2 = 0 Then pos2 = Len(strThis)
                                        strThis = Left(strThis, pos1 - 1) & Mid(strThis, pos2 + 1)
                                        pos1 = InStr(1, strThis, """", CompareMethod.Text)
                                    End While
                                    'Trap comments
                                    pos1 = InStr(1, strThis, "'", CompareMethod.Text)
                                    If pos1 > 0 Then strThis = Left(strThis, pos1 - 1)

                                    ' The padding lets " Then " match when Then is the last
                                    ' word. Mid from pos1 + 5 starts at the blank after Then,
                                    ' so only text following it counts.
                                    strThis = " " & strThis & " "
                                    pos1 = InStr(1, strThis, " Then ", CompareMethod.Text)
                                    If pos1 > 0 Then
                                        'Ooops got a 'Then' in to make sure there is nothing after it
                                        If Trim(Mid(strThis, pos1 + 5)) <> "" Then
                                            'Code following the Then so not Multi - line
                                            bIsMultiStatement = False
                                        End If
                                    End If

                                ElseIf Left(strThis, 3) = "if(" Then
                                    bIsMultiStatement = False
                                End If
                                If bIsMultiStatement Then Me.PushKeyword(strKeyword, True, False, False, bSplitStatement)
                            Case Else

                                ' Look for vb end of construct in case this starts a interface
                                If strKeyword = "End Interface" Then
                                    m_bInterface = False
                                End If

                                If Not m_bInterface Then
                                    ' Process connections else don't in interface
                                    If g_objKeywords.ConnectionStart Then
                                        ' With Option Compare Text this also matches
                                        ' "Function". As in isPairingConstruct, it opens a
                                        ' connection only at the start of a member.
                                        If strKeyword = "function" And StarOfMember = False Then
                                            Exit Select
                                        ElseIf strKeyword = "select" Then
                                            ' Select is pushed only when "case" is two tokens
                                            ' on. If the line ends sooner, nothing is pushed.
                                            If iToken + 2 < Tokens.Count Then
                                                objThis = CType(Tokens(iToken + 2), Main.TokenEntry)
                                                If objThis.Value = "case" Then
                                                    Me.PushKeyword(strKeyword, True, False, False, bSplitStatement)
                                                End If
                                            End If
                                        Else
                                            Me.PushKeyword(strKeyword, True, False, False, bSplitStatement)
                                        End If

                                    ElseIf g_objKeywords.ConnectionMiddle Then
                                        Me.PushKeyword(strKeyword, False, True, False, bSplitStatement)

                                    ElseIf g_objKeywords.ConnectionEnd Then
                                        Me.PushKeyword(strKeyword, False, False, True, bSplitStatement)
                                    End If
                                End If
                        End Select
                    End If
                End If
                If Not bSplitStatement Then Exit While

                Dim bFoundSplitSeparator As Boolean = False
                ' This moves past the next ':' token so the next phrase's keyword search
                ' starts after it. With no ':' token left, analysis stops.
                For iToken = iToken To Tokens.Count - 1
                    objToken = CType(Tokens(iToken), TokenEntry)
                    If objToken.Value = ":" Then
                        bFoundSplitSeparator = True
                        OpenBrackets = OpenBrackets + 1
                        iToken = iToken + 1
                        Exit For
                    End If
                Next

                If Not bFoundSplitSeparator Then Exit While

            End While

        Catch excep As System.Exception
            ShowError(excep, "")
        End Try
        ' This runs even after an exception. The top entry is always removed from the stack
        ' and returned, or Nothing when the stack is empty.
        AnalyseStatementBasic = PopKeyword()
    End Function

    Private m_bInterface As Boolean

    ''' <summary>
    ''' True when the phrase is a declaration: a construct name preceded only by modifiers.
    ''' "Public Shared Function Foo(ByVal x)" gives True with Construct "Function". "End Sub"
    ''' gives False because "End" is not a modifier.
    ''' </summary>
    Private Function isPairingConstruct(ByVal Buffer As String, ByRef Construct As String, ByVal StartOfmember As Boolean) As Boolean
        Dim bFoundConstruct As Boolean
        Dim i As Integer
        Dim strWholePhrase As String
        Dim vasThis() As String

        ' Text from the first "(" on is dropped, so parameter lists and arguments are never
        ' searched for construct names.
        If Buffer.Contains("(") Then
            Buffer = Before(Buffer, "(")
        End If

        vasThis = Buffer.Split(" ")
        For i = 0 To vasThis.Length - 1
            ' ArrayList.Contains uses Equals, which is case-sensitive regardless of Option
            ' Compare Text. So "sub" in lower case is not recognised.
            If m_ConstructNames.Contains(vasThis(i)) Then
                bFoundConstruct = True
                Construct = vasThis(i)
                ' Function pairs only at the start of a member. Otherwise the search continues
                ' with the following words.
                If vasThis(i) = "Function" And StartOfmember = False Then
                    ' In code functions do not pair.. only in header
                    bFoundConstruct = False
                    Construct = vasThis(i)
                End If

                If bFoundConstruct Then
                    Exit For
                End If
            End If
        Next i

        ' When no construct is found, control falls through and the result is the Boolean
        ' default, False.
        If bFoundConstruct Then
            ' After that Check that everything before the keyword is a recognised modifier for Constructs
            ReDim Preserve vasThis(i - 1)
            For i = 0 To vasThis.Length - 1
                If m_ConstructModifiers.Contains(vasThis(i)) Then
                    vasThis(i) = ""
                End If
            Next
            ' Empty entries from doubled blanks join into spaces that Trim removes, so they do
            ' not count as non-modifiers.
            strWholePhrase = String.Join(" ", vasThis).Trim()
            If strWholePhrase.Equals("") Then
                Return True
            Else
                Return False
            End If
        End If

    End Function
    ' Method       : AnalyseStatementSharp
    ' Inputs       : Language
    '                          Options
    '                          Tokens
    '               Header
    ' Description  : Analyse the statement and push/pop keywords from the connect stack as necessary
    '                
    Public Function AnalyseStatementSharp(ByVal Language As Main.enSupportedLanguages, ByVal Tokens As ArrayList, ByVal TokenIndex As Integer, ByVal FirstPrintPosition As Double, ByVal Header As Boolean) As clsConnection
        Dim bWellBracketed As Boolean
        Dim iToken As Integer

        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "AnalyseStatementSharp", "")

            bWellBracketed = False

            ' The bracket-state fields persist between calls because the opening brace may sit
            ' on a following line.
            If Header Then
                'This is the header line of a bracket marked construct ( if, for, while ...)
                '(Note it may have multiple keywords in it (If a = b so if m_exoecting open bracket set on any keyword)
                '(should find one immediately but it (the open bracket) could be in the second line)
                'Set the variables to show that we expect one
                m_ExpectingOpenBracket = True
                'We also expect no spurious open brackets that could mess this up eg
                m_UnwantedOpenBracketCount = 0
            End If
            Dim TokenContent As String
            For iToken = TokenIndex To Tokens.Count - 1
                Dim objToken As Main.TokenEntry = CType(Tokens(iToken), Main.TokenEntry)
                ' Find any keyword that may be at the start (note only 1 per line will result in entries on the connect stack
                ' (The first one actually)
                TokenContent = objToken.Value
                ' Only tokens of kind TOKEN_KEYWORD are examined, so braces must arrive
                ' tokenised as keywords.
                If objToken.Kind = Main.TOKEN_KINDS.TOKEN_KEYWORD AndAlso TokenContent.Trim <> "" Then
                    Select Case TokenContent
                        Case "{"
                            ' Do open bracket onward from here
                            If m_ExpectingOpenBracket Then
                                m_ExpectingCloseBracket = True
                                m_ExpectingOpenBracket = False

                                Me.PushKeyword(TokenContent, True, False, False, FirstPrintPosition <> 0)
                                m_OpenBracketCount += 1
                                bWellBracketed = True
                            Else
                                'Unexpected bracket shouldn't happen normal close bracket unless known reason
                                m_UnwantedOpenBracketCount += 1
                            End If
                        Case "}"
                            ' aha at last maybe we found a close bracket of choice
                            If m_ExpectingCloseBracket And m_UnwantedOpenBracketCount = 0 Then

                                m_OpenBracketCount -= 1

                                ' Were we upstart or bottom end ?
                                If bWellBracketed Then
                                    ' We should then Pop from the bracketed construct, should be the start of line KW
                                    AnalyseStatementSharp = PopKeyword()
                                Else
                                    ' aha we must have been a downgate (or pop) keyword so do push with next construct
                                    Me.PushKeyword(TokenContent, False, False, True, FirstPrintPosition <> 0)
                                    ' Are we expecting another close bracket 
                                    m_ExpectingCloseBracket = m_OpenBracketCount > 0

                                    ' Could we be now looking for a new construct b) 
                                    m_ExpectingOpenBracket = True
                                End If
                            Else
                                If m_UnwantedOpenBracketCount > 0 Then
                                    m_UnwantedOpenBracketCount -= 1
                                End If
                            End If
                        Case Else

                            ' Dealing with a keyword that could be a construct start, mid or end
                            If g_objKeywords.isKeyword(TokenContent, Language) Then
                                ' Once an open bracket is expected, later keywords on the line
                                ' do not clear the expectation.
                                If Not m_ExpectingOpenBracket Then
                                    'e.g.Do has no bracket
                                    m_ExpectingOpenBracket = Header Or g_objKeywords.ExpectOpenBracketAfter
                                End If
                            End If
                    End Select
                End If
            Next

        Catch excep As System.Exception
            ShowError(excep, "")
        End Try

        'Must have been a simple line or we messed up, whatever send 'em home status
        Return PopKeyword()

    End Function

    Public Sub PushKeyword(ByVal Keyword As String, ByRef StartKeyword As Boolean, ByRef MiddleKeyword As Boolean, ByRef EndKeyword As Boolean, ByVal KeywordOnSameLine As Boolean)
        Dim bPush As Boolean
        Dim iPos As Integer
        Dim objNewKeyword As clsConnection
        Dim objTopKeyword As clsConnection

        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "Initialise", "")

            objNewKeyword = New clsConnection
            bPush = True

            With objNewKeyword
                .Dead = False
                .Keyword = Keyword
                .isStartKeyword = StartKeyword
                .isMiddleKeyword = MiddleKeyword
                .isEndKeyword = EndKeyword
            End With

            iPos = m_ConnectionStack.Count - 1
            If iPos >= 0 Then
                objTopKeyword = CType(m_ConnectionStack(iPos), clsConnection)
                If StartKeyword Or EndKeyword Then
                    ' Members without their End line would otherwise pile up as nested starts.
                    ' A new Sub, Function or Property start on top of another such start
                    ' replaces it (case-insensitive compare).
                    If objTopKeyword.isStartKeyword And (String.Compare(objTopKeyword.Keyword, "sub", True) = 0 Or String.Compare(objTopKeyword.Keyword, "function", True) = 0 Or String.Compare(objTopKeyword.Keyword, "property", True) = 0) And (String.Compare(objNewKeyword.Keyword, "sub", True) = 0 Or String.Compare(objNewKeyword.Keyword, "function", True) = 0 Or String.Compare(objNewKeyword.Keyword, "property", True) = 0) Then        ' stacking a start top of start
                        ' Vba has a strange sub,function,property which mean that sub ends are missing.
                        ' These goit showing as multiple subs withoit the loop end.. so we remove 
                        Me.PopKeyword()
                        bPush = True
                    ElseIf (EndKeyword And String.Compare(objNewKeyword.Keyword, "End Class", True) = 0) Then
                        ' full end of odd type of things in VB so pop with it
                        objTopKeyword = CType(m_ConnectionStack(iPos), clsConnection)
                        ' Vba has a strange sub,function,property which mean that sub ends are missing.
                        ' These goit showing as multiple subs withoit the loop end.. so we remove 
                        If objTopKeyword.isStartKeyword And (String.Compare(objTopKeyword.Keyword, "sub", True) = 0 Or String.Compare(objTopKeyword.Keyword, "function", True) = 0 Or String.Compare(objTopKeyword.Keyword, "property", True) = 0) Then        ' stacking a start top of start
                            Me.PopKeyword()
                            bPush = True
                        End If
                    End If
                End If
            End If

            'Check the end and middle keywords
            If bPush Then
                'OK passed start test but may have a pop or mid keyword on the end, in which case
                'We do not want to push on another start if the pop or middle part occurs on the same line.
                'because it really ends the thing off. Or it may end an entirely different thing off
                'by popping the stack flat :
                'E.G. comm = 5: exit/endwhile
                iPos = m_ConnectionStack.Count - 1
                ' An end or middle keyword on the same line as an open start or middle entry
                ' closes that entry within one line. The open entry is popped and nothing is
                ' pushed. Otherwise the keyword is pushed on top.
                If EndKeyword Or MiddleKeyword Then
                    If iPos >= 0 Then
                        objTopKeyword = DirectCast(m_ConnectionStack(iPos), clsConnection)
                        If KeywordOnSameLine And (objTopKeyword.isMiddleKeyword Or objTopKeyword.isStartKeyword) Then
                            Me.PopKeyword()
                            bPush = False
                        End If
                    End If    'All ok at stack base)
                End If
            End If

            If bPush Then
                m_ConnectionStack.Add(objNewKeyword)    'Push it 
                bPush = True
            End If

        Catch excep As System.Exception
            ShowError(excep, "")
        End Try
    End Sub
    ''' <summary>
    ''' Index -1 pops the top. An index at or beyond Count returns Nothing. Other negative
    ''' indexes raise inside the Try, go to ShowError, and Nothing is returned.
    ''' </summary>
    Public Function PopKeyword(Optional ByVal Index As Integer = -1) As clsConnection
        Dim pos As Integer
        Dim objThis As clsConnection = Nothing

        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "PopKeyword", "")

            If Index = -1 Then
                pos = m_ConnectionStack.Count - 1
                ' Do  we really want to pop for a bad counter =(
                If pos >= 0 Then
                    ' objThis keeps the reference, so clearing the slot before RemoveAt does
                    ' not affect the returned entry.
                    objThis = CType(m_ConnectionStack(pos), clsConnection)
                    m_ConnectionStack(pos) = Nothing
                    m_ConnectionStack.RemoveAt(pos)
                End If        'All ok at stack base
            ElseIf Index < m_ConnectionStack.Count Then
                objThis = CType(m_ConnectionStack(Index), clsConnection)
                m_ConnectionStack(Index) = Nothing
                m_ConnectionStack.RemoveAt(Index)
            End If

        Catch excep As System.Exception
            ShowError(excep, "")
        End Try
        PopKeyword = objThis
    End Function
    ''' <summary>
    ''' The keyword lists must be filled before any statement is analysed.
    ''' </summary>
    Public Sub New()

        Call Initialise()

    End Sub

End Class
