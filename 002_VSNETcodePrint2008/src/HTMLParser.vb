' Tokenizer for HTML, ASPX and XML lines, as clsCodeProcessor.OutputHTML consumes it.
' OutputHTML puts one space between two tokens unless one of them is a "tight" kind (brackets,
' TAGCLOSE, TAGCOMMENT, TAGENDOPEN), so Add turns the source whitespace into TAGTEXT tokens or
' empty TAGENDOPEN tokens that make the rendered line equal to the source line.
Namespace Global.HTMLParser

    ''' <summary>
    ''' Tokenizes one line at a time through GetTokens, with the caller carrying the ParseStatus
    ''' from line to line. Add and AddText turn the source spacing into filler tokens.
    ''' PreprocessScript works on whole text before it is split into lines.
    ''' </summary>
    Public Class Parser

        ' Same values as the names in Main.TOKEN_KINDS, which OutputHTML compares against.
        Public Enum TOKEN_KINDS As Integer
            TOKEN_NUMBER = 26
            TOKEN_EOS = 44
            TOKEN_TAGTEXT = 45
            TOKEN_ATTRIBUTE = 46
            TOKEN_QUOTETEXT = 47
            TOKEN_TAGNAME = 48
            TOKEN_TAGCOMMENT = 49
            TOKEN_QUOTE = 50
            TOKEN_ALPHA = 51
            TOKEN_SCRIPT = 52
            TOKEN_TAGENDOPEN = 53
            TOKEN_LEFTBRACKET = 54
            TOKEN_RIGHTBRACKET = 55
            TOKEN_TAGCLOSE = 56
        End Enum

        ' What a line ended inside of, so that the next line goes on from there.
        Public Enum ParseStatus As Integer
            ''' <summary>
            ''' MoreTokenAvailable is the state for plain text between tags. Every other state names
            ''' a construct that may have been left open at the end of the previous line.
            ''' </summary>
            MoreTokenAvailable = 0
            InTag
            InScriptTag
            InScript
            InComment
            InAspComment
            InCData
            InAsp
            InQuote
            InSQuote
        End Enum

        Public Structure TokenEntry
            Public Kind As TOKEN_KINDS
            Public Text As String
            Public Sub New(ByVal kind As TOKEN_KINDS, ByVal text As String)
                Me.Kind = kind
                Me.Text = text
            End Sub
        End Structure

        ''' <summary>
        ''' The tokens of the current line; each GetTokens call replaces the list, so a returned
        ''' list is not touched by later calls.
        ''' </summary>
        Private m_Tokens As ArrayList
        ''' <summary>
        ''' Whitespace read but not yet turned into tokens. Whitespace still pending at the end of a
        ''' line is dropped when the next call resets it.
        ''' </summary>
        Private m_Ws As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The caller passes the status the previous line ended in and gets back the status this
        ''' line ends in. Each branch of the Select consumes at least one character or switches
        ''' state, so the loop always moves forward.
        ''' </summary>
        Public Function GetTokens(ByVal line As String, ByRef status As ParseStatus) As ArrayList
            m_Tokens = New ArrayList
            m_Ws = ""
            If line Is Nothing Then line = ""
            ' skip offsets only the first search for a comment's end mark, so the "--" of "<!--"
            ' cannot close the comment it opens.
            Dim pos As Integer = 0, i As Integer, skip As Integer = 0
            Dim afterEquals As Boolean = False, decl As Boolean = False
            Do While pos < line.Length
                Select Case status
                    Case ParseStatus.InComment, ParseStatus.InAspComment, ParseStatus.InCData
                        Dim mark As String = If(status = ParseStatus.InComment, "-->", If(status = ParseStatus.InCData, "]]>", "--%>"))
                        i = line.IndexOf(mark, pos + skip, StringComparison.Ordinal)
                        ' In a single-line If, everything after Else up to the end of the line
                        ' belongs to Else. The status is reset only when the end mark is found;
                        ' otherwise the whole rest of the line is comment.
                        If i < 0 Then i = line.Length Else i += mark.Length : status = ParseStatus.MoreTokenAvailable
                        Add(TOKEN_KINDS.TOKEN_TAGCOMMENT, line.Substring(pos, i - pos))
                        pos = i

                    Case ParseStatus.InScript, ParseStatus.InAsp
                        ' The "</script" itself is not consumed here. It is left for the Case Else
                        ' branch to tokenize as an ordinary closing tag.
                        i = line.IndexOf(If(status = ParseStatus.InScript, "</script", "%>"), pos, StringComparison.OrdinalIgnoreCase)
                        If i < 0 Then i = line.Length
                        AddText(TOKEN_KINDS.TOKEN_SCRIPT, line.Substring(pos, i - pos))
                        pos = i
                        If pos < line.Length Then
                            ' Both statements after Then belong to it, so only "%>" is consumed
                            ' here.
                            If status = ParseStatus.InAsp Then Add(TOKEN_KINDS.TOKEN_RIGHTBRACKET, "%>") : pos += 2
                            status = ParseStatus.MoreTokenAvailable
                        End If

                    Case ParseStatus.InQuote, ParseStatus.InSQuote
                        i = line.IndexOf(If(status = ParseStatus.InQuote, """"c, "'"c), pos)
                        ' A closing quote found on this line returns to InTag, so attributes after
                        ' a multi-line value are still tokenized.
                        If i < 0 Then i = line.Length Else i += 1 : status = ParseStatus.InTag
                        Add(TOKEN_KINDS.TOKEN_QUOTETEXT, line.Substring(pos, i - pos))
                        pos = i

                    Case ParseStatus.InTag, ParseStatus.InScriptTag
                        Do While pos < line.Length AndAlso Char.IsWhiteSpace(line(pos))
                            m_Ws &= line(pos)
                            pos += 1
                        Loop
                        ' Whitespace at the end of a line inside a tag stays in m_Ws and is never
                        ' emitted.
                        If pos >= line.Length Then Exit Do
                        Dim c As Char = line(pos)
                        ' An empty look-ahead at the last character makes every two-character test
                        ' below fail.
                        Dim two As String = If(pos + 1 < line.Length, line.Substring(pos, 2), "")
                        If two = "/>" Then
                            Add(TOKEN_KINDS.TOKEN_TAGCLOSE, two)
                            pos += 2
                            status = ParseStatus.MoreTokenAvailable
                        ElseIf c = ">"c Then
                            Add(TOKEN_KINDS.TOKEN_RIGHTBRACKET, ">")
                            pos += 1
                            status = If(status = ParseStatus.InScriptTag, ParseStatus.InScript, ParseStatus.MoreTokenAvailable)
                        ElseIf two = "%>" Or two = "?>" Then
                            Add(TOKEN_KINDS.TOKEN_RIGHTBRACKET, two)
                            pos += 2
                            status = ParseStatus.MoreTokenAvailable
                        ElseIf c = "="c Then
                            ' A tight kind, so that name="value" stays together as in the source.
                            Add(TOKEN_KINDS.TOKEN_RIGHTBRACKET, "=")
                            pos += 1
                            afterEquals = True
                            ' Continue Do skips the reset at the end of this branch, so
                            ' afterEquals still holds for the value token that follows.
                            Continue Do
                        ElseIf c = """"c Or c = "'"c Then
                            ' A quoted value after "=" is QUOTETEXT; any other quoted string
                            ' inside a tag, such as one in a <!DOCTYPE>, is QUOTE. An unclosed
                            ' quote takes the rest of the line and sets the matching quote state
                            ' for the next line.
                            Dim kind As TOKEN_KINDS = If(afterEquals, TOKEN_KINDS.TOKEN_QUOTETEXT, TOKEN_KINDS.TOKEN_QUOTE)
                            i = line.IndexOf(c, pos + 1)
                            If i < 0 Then
                                i = line.Length
                                status = If(c = """"c, ParseStatus.InQuote, ParseStatus.InSQuote)
                            Else
                                i += 1
                            End If
                            Add(kind, line.Substring(pos, i - pos))
                            pos = i
                        Else
                            i = pos + 1
                            ' A word ends at whitespace, "=", ">", a quote, or a "/>", "%>" or
                            ' "?>" pair. For example, "checked/>" gives the word "checked"
                            ' followed by a TAGCLOSE token.
                            Do While i < line.Length AndAlso Not (Char.IsWhiteSpace(line(i)) Or "=>""'".IndexOf(line(i)) >= 0 Or _
                                                                 (i + 1 < line.Length AndAlso "/%?".IndexOf(line(i)) >= 0 AndAlso line(i + 1) = ">"c))
                                i += 1
                            Loop
                            Dim word As String = line.Substring(pos, i - pos)
                            If afterEquals Then
                                Add(If(IsNumeric(word), TOKEN_KINDS.TOKEN_NUMBER, TOKEN_KINDS.TOKEN_ALPHA), word)
                            Else
                                ' Inside a "<!" declaration, words are ALPHA rather than attribute
                                ' names.
                                Add(If(decl, TOKEN_KINDS.TOKEN_ALPHA, TOKEN_KINDS.TOKEN_ATTRIBUTE), word)
                            End If
                            pos = i
                        End If
                        afterEquals = False

                    Case Else
                        i = pos
                        Do
                            i = line.IndexOf("<"c, i)
                            ' A "<" starts a tag only when followed by a letter or one of / ! ? %
                            ' _ :. So "a < b" stays text, and a "<" at the very end of a line is
                            ' text.
                            If i < 0 OrElse (i + 1 < line.Length AndAlso (Char.IsLetter(line(i + 1)) Or "/!?%_:".IndexOf(line(i + 1)) >= 0)) Then Exit Do
                            i += 1
                        Loop
                        If i < 0 Then i = line.Length
                        ' Text between tags goes through AddText, so its outer whitespace becomes
                        ' spacing.
                        If i > pos Then AddText(TOKEN_KINDS.TOKEN_SCRIPT, line.Substring(pos, i - pos))
                        pos = i
                        If pos < line.Length Then
                            Dim rest As String = line.Substring(pos)
                            skip = 0
                            ' The comment and CDATA openers only set the state without moving pos.
                            ' The comment branch on the next pass therefore emits the opener as
                            ' part of its TAGCOMMENT token. These tests must come before the plain
                            ' "<%" and "<" cases.
                            If rest.StartsWith("<!--") Then
                                status = ParseStatus.InComment : skip = 4
                            ElseIf rest.StartsWith("<%--") Then
                                status = ParseStatus.InAspComment : skip = 4
                            ElseIf rest.StartsWith("<![CDATA[") Then
                                status = ParseStatus.InCData : skip = 9
                            ElseIf rest.StartsWith("<%") Then
                                Dim name As String = "%"
                                ' A directive character joins the name, so "<%@" gives "%@". Only
                                ' "%@" is read as a tag with attributes; any other "<%" body is
                                ' read as script up to "%>".
                                If rest.Length > 2 AndAlso "@=#:$".IndexOf(rest(2)) >= 0 Then name &= rest(2)
                                Add(TOKEN_KINDS.TOKEN_LEFTBRACKET, "<")
                                Add(TOKEN_KINDS.TOKEN_TAGNAME, name)
                                pos += 1 + name.Length
                                decl = False
                                status = If(name = "%@", ParseStatus.InTag, ParseStatus.InAsp)
                            Else
                                Dim open As String = If(rest.StartsWith("</"), "</", "<")
                                Add(TOKEN_KINDS.TOKEN_LEFTBRACKET, open)
                                pos += open.Length
                                i = pos
                                ' A "?" ends the name only after its first character, so "<?xml"
                                ' yields the name "?xml".
                                Do While i < line.Length AndAlso Not (Char.IsWhiteSpace(line(i)) Or "/>=""'".IndexOf(line(i)) >= 0 Or (i > pos AndAlso line(i) = "?"c))
                                    i += 1
                                Loop
                                Dim name As String = line.Substring(pos, i - pos)
                                ' A name can be empty, as in "</>", and then no TAGNAME token is
                                ' added.
                                If name <> "" Then Add(TOKEN_KINDS.TOKEN_TAGNAME, name)
                                pos = i
                                decl = name.StartsWith("!")
                                ' Only an opening script tag switches to InScriptTag. After its
                                ' ">", the body is read as SCRIPT until "</script".
                                status = If(open = "<" AndAlso String.Equals(name, "script", StringComparison.OrdinalIgnoreCase), ParseStatus.InScriptTag, ParseStatus.InTag)
                            End If
                        End If
                End Select
                skip = If(status = ParseStatus.InComment Or status = ParseStatus.InAspComment Or status = ParseStatus.InCData, skip, 0)
            Loop
            Return m_Tokens
        End Function

        ' Adds a token after the pending whitespace m_Ws so that OutputHTML draws exactly m_Ws between it
        ' and the token before (the start of the line counts as a tight token).
        Private Sub Add(ByVal kind As TOKEN_KINDS, ByVal text As String)
            ' The start of a line counts as a tight token.
            Dim prevTight As Boolean = m_Tokens.Count = 0 OrElse IsTight(CType(m_Tokens(m_Tokens.Count - 1), TokenEntry).Kind)
            Dim n As Integer = m_Ws.Length
            ' Both neighbours tight means no space is drawn, so all of m_Ws is emitted. With
            ' exactly one tight neighbour, one space is still drawn beside the TAGTEXT, so one
            ' whitespace character is dropped.
            If prevTight And IsTight(kind) Then
                If n > 0 Then m_Tokens.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TAGTEXT, m_Ws))
            ElseIf prevTight Or IsTight(kind) Then
                If n > 0 Then m_Tokens.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TAGTEXT, m_Ws.Substring(1)))
            ElseIf n = 0 Then
                ' Neither neighbour is tight. With no whitespace, an empty tight TAGENDOPEN
                ' suppresses the space. One whitespace character is the drawn space itself. With
                ' more, two characters are dropped because a space is drawn on each side of the
                ' TAGTEXT. For example, three spaces between two ALPHA words give a one-character
                ' TAGTEXT drawn as three spaces.
                m_Tokens.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TAGENDOPEN, ""))
            ElseIf n > 1 Then
                m_Tokens.Add(New TokenEntry(TOKEN_KINDS.TOKEN_TAGTEXT, m_Ws.Substring(2)))
            End If
            m_Tokens.Add(New TokenEntry(kind, text))
            m_Ws = ""
        End Sub

        ' Adds text without its outer whitespace, which becomes spacing.
        Private Sub AddText(ByVal kind As TOKEN_KINDS, ByVal text As String)
            ' "  foo  " adds "  " to the pending whitespace, emits "foo", and leaves "  " pending
            ' for the next token. All-whitespace text only grows m_Ws.
            Dim core As String = text.Trim()
            If core = "" Then m_Ws &= text : Return
            m_Ws &= text.Substring(0, text.IndexOf(core))
            Add(kind, core)
            m_Ws = text.Substring(text.IndexOf(core) + core.Length)
        End Sub

        Private Shared Function IsTight(ByVal kind As TOKEN_KINDS) As Boolean
            Select Case kind
                Case TOKEN_KINDS.TOKEN_LEFTBRACKET, TOKEN_KINDS.TOKEN_RIGHTBRACKET, TOKEN_KINDS.TOKEN_TAGCLOSE, TOKEN_KINDS.TOKEN_TAGCOMMENT, TOKEN_KINDS.TOKEN_TAGENDOPEN
                    Return True
            End Select
            Return False
        End Function

        ' Encodes CR, LF, < and > inside the body of every <tagName ...>...</tagName> (any prefix such as
        ' asp:, any case), so that each such element stays on one line.
        Public Function PreprocessScript(ByVal text As String, ByVal tagName As String) As String
            Dim opt As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase
            ' The lookahead requires whitespace, "/" or ">" after the name, so asking for "script"
            ' does not match "<scripts".
            Dim openTag As New System.Text.RegularExpressions.Regex("<(?:[\w.-]+:)?" & System.Text.RegularExpressions.Regex.Escape(tagName) & "(?=[\s/>])", opt)
            Dim closeTag As New System.Text.RegularExpressions.Regex("</(?:[\w.-]+:)?" & System.Text.RegularExpressions.Regex.Escape(tagName) & "\s*>", opt)
            Dim sb As New System.Text.StringBuilder
            Dim pos As Integer = 0
            Do
                Dim m As System.Text.RegularExpressions.Match = openTag.Match(text, pos)
                If Not m.Success Then Exit Do
                Dim gt As Integer = m.Index + m.Length
                ' Nothing as a Char is the zero character, used here to mean "not inside a quoted
                ' attribute". A ">" inside quotes therefore does not end the open tag.
                Dim quote As Char = Nothing
                Do While gt < text.Length AndAlso (quote <> Nothing Or text(gt) <> ">"c)
                    If quote <> Nothing Then
                        If text(gt) = quote Then quote = Nothing
                    ElseIf text(gt) = """"c Or text(gt) = "'"c Then
                        quote = text(gt)
                    End If
                    gt += 1
                Loop
                ' An open tag with no ">" ends the scan, and the rest of the text is copied as it
                ' is.
                If gt >= text.Length Then Exit Do
                Dim c As System.Text.RegularExpressions.Match = closeTag.Match(text, gt + 1)
                ' A self-closing tag, or one with no matching close tag, is copied through its ">"
                ' and the scan goes on after it.
                If text(gt - 1) = "/"c Or Not c.Success Then
                    sb.Append(text, pos, gt + 1 - pos)
                    pos = gt + 1
                Else
                    sb.Append(text, pos, gt + 1 - pos)
                    sb.Append(text.Substring(gt + 1, c.Index - gt - 1).Replace(vbCr, "[MIL-SCRIPT-CR]").Replace(vbLf, "[MIL-SCRIPT-LF]") _
                              .Replace("<", "[MIL-SCRIPT-LT]").Replace(">", "[MIL-SCRIPT-GT]"))
                    ' Scanning resumes at the close tag, which the open-tag pattern cannot match,
                    ' so it is copied unchanged on a later pass.
                    pos = c.Index
                End If
            Loop
            sb.Append(text, pos, text.Length - pos)
            Return sb.ToString()
        End Function

    End Class

End Namespace
