' Renders source code into a print document for preview, printing or export. It collects the code
' elements at the caret, writes a text selection line by line through the language-specific
' statement writers, and overlays a centred notice table on every page when the document's
' Reserved flag is set. It also tokenizes HTML or ASPX lines, colouring each token and passing
' embedded script blocks to the Basic or C-style writers. OutputCurrentSelection builds
' m_RenderCanvas and m_RenderSourceCode and calls Initialise before any statement or HTML output,
' and only flushes and attaches the canvas after the last line. OutputHTML shares
' g_CurrentScriptingLanguage and g_LineNumber with those writers.
Option Compare Text
Option Strict Off
Option Explicit On

Imports S1PrintPreviewControl
Imports System.Drawing.Printing
Imports EnvDTE
Imports EnvDTE80
Imports HTMLParser.Parser
Imports C1.C1Preview

Partial Friend Class clsCodeProcessor
    Implements IDisposable

    ''' <summary>
    ''' Tries every vsCMElement value in turn, because CodeElementFromPoint answers for only one
    ''' kind per call. The result holds at most one element per kind, keyed by the kind's enum name.
    ''' It can be empty, for example when the file has no code model, since each lookup then fails
    ''' and the exception is swallowed.
    ''' </summary>
    Private Function getCodeElementFromPoint() As Collection
        '-----------------------------------------------
        'DESCRIPTION:   Collects the code elements of every kind found at the active point
        '               of the current selection
        'ACCEPTS:       nil
        'RETURNS:       Collection of the code elements keyed by element kind
        '-----------------------------------------------

        Dim CurrentSelection As TextSelection = g_objDTE.ActiveDocument.Selection()
        ' ActivePoint is the end where the caret sits, which is the start of the selection only
        ' when it was made backwards.
        Dim StartPoint As TextPoint = CurrentSelection.ActivePoint()
        Dim CodeElmFileModel As FileCodeModel = g_objDTE.ActiveDocument.ProjectItem.FileCodeModel()
        Dim avMembers As New Collection
        Dim elementKind As vsCMElement

        ' The outer handler returns whatever was collected before an enumeration failure, instead
        ' of propagating it.
        Try
            For Each elementKind In [Enum].GetValues(elementKind.GetType)
                Try
                    ' The call throws when no element of this kind encloses the point, so a
                    ' failure here only means "none of this kind" and the loop moves on.
                    Dim elmID As CodeElement = CodeElmFileModel.CodeElementFromPoint(StartPoint, elementKind)
                    If Not IsNothing(elmID) Then avMembers.Add(elmID, elementKind.ToString(), , )
                Catch ex As Exception
                    'ignore the error
                End Try
            Next
        Catch ex As Exception
            'ignore the error
        End Try

        Return avMembers
    End Function

    ''' <summary>
    ''' Returns True only for Miscellaneous files. It returns False when there is no current project
    ''' item (nothing is rendered), after normal rendering, and after an error reported through
    ''' ShowError.
    ''' </summary>
    Friend Function OutputCurrentSelection(ByVal objSelection As EnvDTE.TextSelection) As Boolean
        '-----------------------------------------------
        'DESCRIPTION:   Generates the SourceCode and TextSelection sections with the current
        '               selection made within the source code
        'ACCEPTS:       The text selection to output
        'RETURNS:       True if the file is a miscellaneous file that cannot be handled
        '-----------------------------------------------
        Const cFUNCTION_NAME As String = "OutputCurrentSelection"
        Dim Statement As String = ""

        Try

            g_objTrace.SetContext(COMPONENT_NAME, cFUNCTION_NAME, "")

            Dim sLine As String = ""
            Dim bCancel As Boolean = False
            ' Never reassigned in this method, so only the project-type predicates below choose
            ' how each line is written.
            Dim CurrentScriptingLanguage As Integer = enSupportedLanguages.NONE
            ' The same two state variables are handed to OutputStatementSharp for every line of
            ' the selection.
            Dim bContextInScript As Boolean
            Dim bStatementState As Boolean

            If Not (g_CurrentProjectItem Is Nothing) Then

                ' Miscellaneous files have no code model to work from, so the user is told how to
                ' add the file and nothing is rendered.
                If g_CurrentProjectItem.Kind = EnvDTE.Constants.vsProjectItemKindMisc Then
                    MsgBox("VSNETcodePrint does not handle Miscellaneous files as the IDE does not provide any information about the code elements inside the file." & ControlChars.CrLf & ControlChars.CrLf & _
                           "Add the file to the project using the following command before attempting to print, preview or export it: " & ControlChars.CrLf & ControlChars.CrLf & _
                           "Add -> Existing Item" & ControlChars.CrLf & ControlChars.CrLf, MsgBoxStyle.Information, Nothing)
                    Return True
                End If


                With New RenderEmpty

                    ' Carriage returns are removed before splitting on line feeds, so "a\r\nb"
                    ' gives {"a","b"}. A trailing newline yields a final empty entry, which is
                    ' still written as a line.
                    Dim strSplit() As String = objSelection.Text.Replace(vbCr, "").Split(vbLf)

                    Dim status As HTMLParser.Parser.ParseStatus = Nothing
                    Dim CodeBehindFile As String = ""
                    ' A fresh canvas is created for each call and bound to m_PrintDocument. The
                    ' source-code render object is then built on top of that canvas.
                    m_RenderCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)

                    'Creates the SourceCode render object with the cells
                    m_RenderSourceCode = New S1PrintPreviewControl.S1RenderSourceCode(m_RenderCanvas, m_PrintDocument)

                    ' Must run before the header and footer are set and before any line is output,
                    ' because those steps use the objects wired up here.
                    Initialise(m_PrintDocument, m_CurrentPrintPreviewControl, m_RenderCanvas, m_RenderSourceCode)
                    SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

                    getProjectItemMembers(g_CurrentProjectItem)

                    g_LineNumber = 1

                    For i As Integer = 0 To strSplit.Length - 1

                        ' Tabs are expanded from column 0 of each selected line before
                        ' normalisation, so indentation is measured per line rather than from the
                        ' selection's start column.
                        sLine = ReplaceTabsWithSpaces(strSplit(i), 0, enSupportedLanguages.NONE)
                        sLine = NormaliseSourceCode(sLine)


                        ' The first matching branch wins. A line is silently skipped when none of
                        ' the predicates match.
                        If isVBProject(g_CurrentProject) Or CurrentScriptingLanguage = enSupportedLanguages.BASIC Then
                            Me.OutputStatementBasic(objSelection.TopPoint.Line + i, sLine, Nothing, sLine, False, False, False)
                        ElseIf isCSharpProject(g_CurrentProject) Or CurrentScriptingLanguage = enSupportedLanguages.CSHARP Then
                            Me.OutputStatementSharp(enSupportedLanguages.CSHARP, objSelection.TopPoint.Line + i, sLine, Nothing, sLine, bContextInScript, bStatementState, False, False)
                        ElseIf isJSharpProject(g_CurrentProject) Or CurrentScriptingLanguage = enSupportedLanguages.JSHARP Then
                            Me.OutputStatementSharp(enSupportedLanguages.JSHARP, objSelection.TopPoint.Line + i, sLine, Nothing, sLine, bContextInScript, bStatementState, False, False)
                        ElseIf isASPProject(g_CurrentProject) Or CurrentScriptingLanguage = enSupportedLanguages.JSHARP Then
                            ' status and CodeBehindFile are passed by reference and reused for
                            ' every line, so parser state and a discovered code-behind name carry
                            ' from one selected line to the next.
                            Me.OutputHTML(sLine, status, CodeBehindFile)
                        End If


                    Next

                    ' Pending comments and buffered source output are pushed into the canvas
                    ' before the canvas becomes part of the document body.
                    FlushBufferedComments()
                    m_RenderSourceCode.Flush()
                    m_PrintDocument.Body.Children.Add(m_RenderCanvas)

                    ' Closes the project-item progress stage opened elsewhere for this output.
                    m_fProgress.EndProgress(enProgressMeter.pmPROJECT_ITEM)

                End With

            End If

        Catch ex As System.Exception
            ' Statement is never filled in here, so the report carries only the exception.
            Call ShowError(ex, Statement)
        End Try

    End Function

    ''' <summary>
    ''' Only acts when the document's Reserved flag is set. It builds a one-column, four-row table
    ''' and installs it as the page-layout overlay, so it is drawn over every page that uses that
    ''' layout.
    ''' </summary>
    Friend Sub RenderUnregisteredVersion()
        '-----------------------------------------------
        'DESCRIPTION:   Renders unregistered version watermark
        'ACCEPTS:       nill
        'RETURNS:       Nil
        '-----------------------------------------------
        Const cFUNCTION_NAME As String = "RenderUnregisteredVersion"
        Dim Statement As String = ""

        Dim RenderArea As New RenderArea

        g_objTrace.SetContext(COMPONENT_NAME, cFUNCTION_NAME, "")

        Try
            With m_PrintDocument
                If .Reserved Then

                    Dim objRenderTable As New RenderTable()
                    ' The three styles are added as children of the document style, so any
                    ' property not set below is inherited from it.
                    Dim objStyle1 As Style = .Style.Children.Add()
                    Dim objStyle2 As Style = .Style.Children.Add()
                    Dim objStyle3 As Style = .Style.Children.Add()

                    objStyle1.BackColor = Drawing.Color.WhiteSmoke
                    objStyle1.Font = New Drawing.Font("Impact", 28)
                    objStyle1.TextColor = Drawing.Color.Red

                    objStyle2.BackColor = Drawing.Color.WhiteSmoke
                    objStyle2.Font = New Drawing.Font("Ariel", 10)
                    objStyle2.TextColor = Drawing.Color.Black


                    objStyle3.BackColor = Drawing.Color.WhiteSmoke
                    objStyle3.Font = New Drawing.Font("Ariel", 8, FontStyle.Italic)
                    objStyle3.TextColor = Drawing.Color.DarkGray

                    ' The Y value is an expression evaluated by the preview engine at layout time.
                    ' On an 11in page the table's top lands at 5in, just above the middle.
                    objRenderTable.Y = "Page.Height/2- .5in"
                    objRenderTable.Width = "auto"

                    ' Each text is stored reversed and passed through Reverse before rendering.
                    ' The first row uses the large red style and the next two rows use the smaller
                    ' styles.
                    objRenderTable.Cells(0, 0).RenderObject = New RenderText(Reverse("ypoC deretsigernU"), objStyle1)
                    objRenderTable.Cells(1, 0).RenderObject = New RenderText(Reverse("tuptuo eht ni modnar ta snekot fo sretcarahc sesrever noisrev sihT"), objStyle2)
                    objRenderTable.Cells(2, 0).RenderObject = New RenderText(Reverse("elpmaxe.erawtfos-elpmaxe.www"), objStyle3)
                    ' A single space keeps the fourth row from collapsing, adding a blank band at
                    ' the bottom of the table.
                    objRenderTable.Cells(3, 0).RenderObject = New RenderText(" ", objStyle2)

                    ' With auto table width, centred flow alignment and a 50% column, the table
                    ' spans half the available width in the middle of the page.
                    objRenderTable.Cols(0).Width = "50%"

                    objRenderTable.Style.FlowAlign = FlowAlignEnum.Center
                    objRenderTable.Style.Padding.All = 0
                    objRenderTable.Style.Spacing.All = 0
                    objRenderTable.Style.TextAlignHorz = AlignHorzEnum.Center

                    ' Draws a 1-point dark grey border around the whole table.
                    objRenderTable.Style.Borders.All = New LineDef(New Unit(1, UnitTypeEnum.Point), Drawing.Color.DarkGray)

                    RenderArea.Children.Add(objRenderTable)

                    ' The overlay replaces any earlier page-layout overlay on the document.
                    .PageLayout.Overlay = RenderArea
                End If
            End With

        Catch ex As System.Exception
            Call ShowError(ex, Statement)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one HTML, ASPX or XML line. The parser splits the line into tokens, and each token is
    ''' styled by its kind and appended to the current code line. status keeps the parser's state
    ''' between calls, and CodeBehindFile is filled from the first page directive that names one.
    ''' </summary>
    Public Sub OutputHTML(ByVal SourceCodeLine As String, _
                          ByRef status As HTMLParser.Parser.ParseStatus, _
                          ByRef CodeBehindFile As String, _
                          Optional ByVal isXML As Boolean = False)
        '-----------------------------------------------
        'DESCRIPTION:   Renders HTML source code line with colors. It breaks down the html string to tokens
        '               of various categories. Renders each token.
        'ACCEPTS:       Source line, Status, code behind file and XML flag.
        'RETURNS:       Nil
        '-----------------------------------------------
        Dim Statement As String = ""
        Try
            Const cFUNCTION_NAME As String = "OutputHTML"

            g_objTrace.SetContext(COMPONENT_NAME, cFUNCTION_NAME, "")

            Dim bFirstToken As Boolean = True
            Dim NextToken As HTMLParser.Parser.TokenEntry
            Dim indx As Integer

            Dim strToken As String = ""
            Dim oParser As HTMLParser.Parser
            Dim objToken As HTMLParser.Parser.TokenEntry
            Dim objAttrToken As HTMLParser.Parser.TokenEntry
            Dim TempObject As clsHTMLElementProfile
            Dim RendObj As RenderObject = Nothing
            Dim ScriptString As String = ""
            Dim objTokenCollection As New ArrayList
            ' Reset on every call, so each line starts as Basic unless this line's own script, %@
            ' or jscript tag selects another language.
            g_CurrentScriptingLanguage = enSupportedLanguages.BASIC

            oParser = New HTMLParser.Parser

            'Supports the cancel option.
            If g_fCancelPrinting = True Then Exit Sub

            'Gets individual tokens from the given text
            SourceCodeLine = ReplaceTabsWithSpaces(SourceCodeLine.Replace(vbCr, ""), 0, enSupportedLanguages.HTML)

            ' status is passed by reference, so the tokenizer can resume constructs that began on
            ' an earlier line.
            objTokenCollection = oParser.GetTokens(SourceCodeLine, status)

            'Script language for aspx code
            If objTokenCollection.Count >= 7 Then
                objToken = CType(objTokenCollection(0), HTMLParser.Parser.TokenEntry)
                If objToken.Kind = HTMLParser.Parser.TOKEN_KINDS.TOKEN_LEFTBRACKET Then

                    objToken = CType(objTokenCollection(1), HTMLParser.Parser.TokenEntry)
                    If objToken.Text = "jscript" Then

                        objToken = CType(objTokenCollection(3), HTMLParser.Parser.TokenEntry)
                        If objToken.Text.StartsWith("@") Then
                            ScriptString = "<%" & objToken.Text & " %>"
                            objTokenCollection = oParser.GetTokens(ScriptString, status)
                        End If
                    End If

                End If
            End If


            Dim elementKind As EnvDTE.vsCMElement
            Dim memberKind As EnvDTE.vsCMElement
            Dim savPrintingCodeLine As Boolean
            Dim bContextInScript As Boolean
            Dim bMemberDeclaration As Boolean
            Dim bStatementState As Boolean

            bContextInScript = False
            elementKind = 0
            savPrintingCodeLine = False

            'Sets the left margin to 0
            m_LineNumberMargin = 0
            ' The line-number margin is cleared and the code-line flag set before the number is
            ' written, so the number starts this HTML line.
            m_PrintingCodeLine = True

            Call OutputLineNumber()

            'Scans the whole token collection
            'and renders with following criterion
            indx = -1
            m_PreviousToken = Nothing

            NextToken = Nothing
            ' The connection type is set once per HTML line, before any token is appended.
            m_RenderSourceCode.CurrentLineConnectionType = 1

            For indx = 0 To objTokenCollection.Count - 1

                ' Because the declaration has an initialiser, this flag is set back to False at
                ' the start of every token iteration.
                Dim isVBCodeSnippet As Boolean = False

                objToken = CType(objTokenCollection(indx), HTMLParser.Parser.TokenEntry)
                ' NextToken holds the previous token at this point. A space is inserted between
                ' two tokens unless either of them is a bracket, tag close, tag comment or end-tag
                ' opener. For example, "<div class" gets no space after "<" but one between "div"
                ' and "class".
                If bFirstToken = True Then
                    bFirstToken = False
                Else

                    If Not (objToken.Kind = TOKEN_KINDS.TOKEN_RIGHTBRACKET Or _
                        objToken.Kind = TOKEN_KINDS.TOKEN_TAGCLOSE Or _
                        objToken.Kind = TOKEN_KINDS.TOKEN_LEFTBRACKET Or _
                        objToken.Kind = TOKEN_KINDS.TOKEN_TAGCOMMENT Or _
                        objToken.Kind = TOKEN_KINDS.TOKEN_TAGENDOPEN Or _
                        NextToken.Kind = TOKEN_KINDS.TOKEN_TAGENDOPEN Or _
                        NextToken.Kind = TOKEN_KINDS.TOKEN_TAGCLOSE Or _
                        NextToken.Kind = TOKEN_KINDS.TOKEN_RIGHTBRACKET Or _
                        NextToken.Kind = TOKEN_KINDS.TOKEN_TAGCOMMENT Or _
                        NextToken.Kind = TOKEN_KINDS.TOKEN_LEFTBRACKET) Then
                        RendObj = AppendText(" ")
                    End If
                End If

                NextToken = objToken

                Select Case objToken.Kind
                    ' End of stream closes the current code text, and any tokens after it are
                    ' ignored.
                    Case TOKEN_KINDS.TOKEN_EOS

                        EndCodeText()

                        Exit For

                    Case TOKEN_KINDS.TOKEN_TAGTEXT

                        SetStyle(enSTYLES.VISIBLE_WHITESPACE, bMemberDeclaration, elementKind)
                        RendObj = AppendText(objToken.Text)

                    Case TOKEN_KINDS.TOKEN_ATTRIBUTE

                        SetStyle(enSTYLES.HTML_ATTRIBUTE_NAME, bMemberDeclaration, elementKind)
                        RendObj = AppendText(objToken.Text)

                    Case TOKEN_KINDS.TOKEN_QUOTETEXT

                        SetStyle(enSTYLES.HTML_ATTRIBUTE_VALUE, bMemberDeclaration, elementKind)
                        RendObj = AppendText(objToken.Text)

                    Case TOKEN_KINDS.TOKEN_TAGNAME
                        'HTML/ASPX element names

                        'Condition to check if line consists of '<%@' or string specified in Codefile
                        '<%@ Page Language="C#" AutoEventWireup="true" CodeFile="Default.aspx.cs" Inherits="_Default" %>
                        If CodeBehindFile.Equals("") And objToken.Text.Equals("%@") Then
                            For indx2 As Integer = indx To objTokenCollection.Count - 1
                                objAttrToken = CType(objTokenCollection(indx2), HTMLParser.Parser.TokenEntry)

                                If objAttrToken.Text.ToLower().Equals("src") Or objAttrToken.Text.ToLower().Equals("compilewith") Or objAttrToken.Text.ToLower().Equals("codebehind") Or objAttrToken.Text.ToLower().Equals("codefile") Then
                                    If indx2 + 1 <= objTokenCollection.Count - 1 Then
                                        'get next token after "Codefile"
                                        objAttrToken = CType(objTokenCollection(indx2 + 1), HTMLParser.Parser.TokenEntry)
                                        If objAttrToken.Text.Equals("=") Then
                                            If indx2 + 2 <= objTokenCollection.Count - 1 Then
                                                objAttrToken = CType(objTokenCollection(indx2 + 2), HTMLParser.Parser.TokenEntry)
                                                CodeBehindFile = objAttrToken.Text.Replace(Chr(34), "") 'Removes the double quotes
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If

                            Next indx2

                        End If


                        SetStyle(enSTYLES.HTML_ELEMENT_NAME, bMemberDeclaration, elementKind)

                        'Change in condition for ASPX code to enter into 'if' block
                        If objToken.Text = "script" Or objToken.Text = "%@" Or objToken.Text = "jscript" Then

                            g_CurrentScriptingLanguage = getScriptingLanguage(SourceCodeLine)


                            If objToken.Text = "jscript" Then

                                ' Rewrites tokens in place. Each "</" and ">" becomes an empty
                                ' end-tag opener, which renders nothing, and each "jscript"
                                ' becomes "%". Every modified token is written back at the same
                                ' index.
                                For indx2 As Integer = indx To objTokenCollection.Count - 2
                                    objToken = CType(objTokenCollection(indx2), HTMLParser.Parser.TokenEntry)
                                    Select Case objToken.Text

                                        Case "</", ">"
                                            objToken.Kind = HTMLParser.Parser.TOKEN_KINDS.TOKEN_TAGENDOPEN
                                            objToken.Text = ""
                                            objTokenCollection.RemoveAt(indx2)
                                            objTokenCollection.Insert(indx2, objToken)

                                            'End keyword and ">" are commented to avoid widening colour changes
                                            'ex. <jscript <%  for(i=3;i<4;i++) { %><% } %>
                                            isVBCodeSnippet = False

                                        Case "jscript"
                                            objToken.Text = "%"
                                            objTokenCollection.RemoveAt(indx2)
                                            objTokenCollection.Insert(indx2, objToken)

                                            If indx2 + 2 <= objTokenCollection.Count - 1 Then
                                                objToken = CType(objTokenCollection(indx2 + 2), HTMLParser.Parser.TokenEntry)
                                            End If
                                            isVBCodeSnippet = True

                                    End Select

                                Next

                            End If


                            bContextInScript = True
                            ' The loop above reused objToken, so the current tag token is
                            ' reloaded. For jscript that token now reads "%", which is what gets
                            ' rendered.
                            objToken = CType(objTokenCollection(indx), HTMLParser.Parser.TokenEntry)

                        End If

                        RendObj = AppendText(objToken.Text)

                    Case TOKEN_KINDS.TOKEN_TAGCOMMENT


                        Dim strTokenText As String
                        'Removes the spaces from the token text.
                        strTokenText = ""
                        strTokenText = objToken.Text
                        strTokenText = Replace(strTokenText, " ", "")

                        ' The isXML flag selects the XML documentation comment style instead of
                        ' the HTML comment style for the whole comment token.
                        If isXML Then
                            SetStyle(enSTYLES.XML_DOC_COMMENT, bMemberDeclaration, elementKind)
                        Else
                            SetStyle(enSTYLES.HTML_COMMENT, bMemberDeclaration, elementKind)
                        End If


                        RendObj = AppendText(objToken.Text)

                    Case TOKEN_KINDS.TOKEN_QUOTE

                        SetStyle(enSTYLES.[STRING], bMemberDeclaration, elementKind)

                        Dim ctrText As Char()

                        ctrText = objToken.Text.ToCharArray()

                        ' Quoted text is appended one character at a time in the string style.
                        For i As Integer = 0 To ctrText.Length - 1
                            RendObj = AppendText(ctrText(i))

                        Next

                    Case TOKEN_KINDS.TOKEN_NUMBER
                        'Renders number
                        SetStyle(enSTYLES.NUMBER, bMemberDeclaration, elementKind)
                        RendObj = AppendText(objToken.Text)

                    Case TOKEN_KINDS.TOKEN_ALPHA
                        'Uses the HTML element profiles to render known elements as keywords.

                        SetStyle(enSTYLES.IDENTIFIER, bMemberDeclaration, elementKind)
                        Try
                            ' The style is first set to identifier and upgraded to keyword only
                            ' when the profile lookup returns without throwing.
                            TempObject = g_HTMLElementProfiles.Item(objToken.Text)
                            SetStyle(enSTYLES.KEYWORD, bMemberDeclaration, elementKind)

                        Catch EndOfStream As System.IO.EndOfStreamException

                        End Try
                        RendObj = AppendText(objToken.Text)

                        'Supports code snippet of respective language written inbetween html code,
                        'eg. <% for(i=0;i<2;i++) {  %>
                        'Handles vb codes and c# codes
                    Case TOKEN_KINDS.TOKEN_SCRIPT

                        ' Only the first script token after a script-opening tag is written as
                        ' code. bContextInScript is cleared at the end of this branch, so later
                        ' script tokens fall back to tag text.
                        If bContextInScript Then
                            Const LINE_TERMINATOR As String = vbLf

                            Dim strText As String = objToken.Text
                            ' Restores the carriage returns, line feeds and angle brackets that
                            ' appear as placeholders in the token text, so the script can be split
                            ' into lines and shown as written.
                            strText = strText.Replace("[MIL-SCRIPT-CR]", vbCr)
                            strText = strText.Replace("[MIL-SCRIPT-LF]", LINE_TERMINATOR)
                            strText = strText.Replace("[MIL-SCRIPT-LT]", "<")
                            strText = strText.Replace("[MIL-SCRIPT-GT]", ">")


                            Dim arrlines() As String
                            Dim i As Integer
                            Dim lengthLastLine As Integer = 0

                            ' For example, "[MIL-SCRIPT-CR]a[MIL-SCRIPT-CR]  " becomes {"", "a", "
                            ' "}. The empty first entry starts a new printed line, "a" is written
                            ' as a statement, and the trailing two spaces are kept for after the
                            ' block.
                            arrlines = strText.Split(vbCr)

                            ' Only the first statement written in the block is passed a realign
                            ' request. Every later one gets False.
                            Dim Realign As Boolean = True

                            If isVBCodeSnippet Then EndCodeText()


                            bMemberDeclaration = True

                            For i = 0 To arrlines.Length - 1

                                'If we have an empty line at the beginning of the script block
                                'we need to start a fresh print.


                                If i = 0 And arrlines(i) = "" Then
                                    Call EndCodeText()
                                    Call OutputLineNumber()
                                ElseIf i = arrlines.Length - 1 And Trim(arrlines(i)) = "" Then
                                    'Keeps the length of the trailing blank line.

                                    lengthLastLine = arrlines(i).Length
                                Else
                                    ' A language other than Basic, C# or JScript writes nothing
                                    ' for the line. JScript lines go through the C-style writer in
                                    ' J# mode.
                                    Select Case g_CurrentScriptingLanguage

                                        Case enSupportedLanguages.BASIC
                                            bMemberDeclaration = isBasicMemberDeclaration(arrlines(i), memberKind)
                                            OutputStatementBasic(g_LineNumber, arrlines(i), memberKind, arrlines(i), bMemberDeclaration, Realign And Not isVBCodeSnippet, False)
                                            Realign = False
                                        Case enSupportedLanguages.CSHARP

                                            ' Any line containing "{}" is treated as a member
                                            ' declaration by the C-style writers.
                                            bMemberDeclaration = arrlines(i).IndexOf("{}") >= 0
                                            OutputStatementSharp(enSupportedLanguages.CSHARP, g_LineNumber, arrlines(i), memberKind, arrlines(i), bMemberDeclaration, bStatementState, Realign And Not isVBCodeSnippet, False)
                                            Realign = False

                                        Case enSupportedLanguages.JSCRIPT
                                            bMemberDeclaration = arrlines(i).IndexOf("{}") >= 0
                                            OutputStatementSharp(enSupportedLanguages.JSHARP, g_LineNumber, arrlines(i), memberKind, arrlines(i), bMemberDeclaration, bStatementState, Realign And Not isVBCodeSnippet, False)
                                            Realign = False

                                    End Select
                                End If

                            Next

                            ' After the block, a new line number starts the rest of the HTML line
                            ' and the remembered trailing width is re-added as spaces, so
                            ' following markup keeps its column.
                            Call OutputLineNumber()
                            If lengthLastLine > 0 Then RendObj = AppendText(Space(lengthLastLine))

                            bContextInScript = False

                        Else

                            ' Script tokens outside a script context are drawn as plain tag text.
                            SetStyle(enSTYLES.HTML_TAG_TEXT, bMemberDeclaration, elementKind)
                            RendObj = AppendText(objToken.Text)

                        End If

                    ' End-tag openers render nothing, including the tokens blanked by the jscript
                    ' rewrite.
                    Case TOKEN_KINDS.TOKEN_TAGENDOPEN


                    Case Else

                        SetStyle(enSTYLES.IDENTIFIER, bMemberDeclaration, elementKind)

                        ' Empty token text is skipped, so no empty run is appended.
                        If objToken.Text <> "" Then
                            RendObj = AppendText(objToken.Text)
                        End If
                End Select

            Next

            EndCodeText()
            oParser = Nothing

        Catch ex As System.Exception
            ' The offending source line is appended to the error report, so the failing input can
            ' be seen.
            Call ShowError(ex, Statement & vbNewLine & SourceCodeLine)
        End Try

    End Sub

End Class
