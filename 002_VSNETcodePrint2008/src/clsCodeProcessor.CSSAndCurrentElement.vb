' Renders CSS project items, and the class, module, namespace or procedure under the editor
' cursor, into the shared print document. For CSS, OutputProjectItemCSS reads the whole text from
' the IDE buffer, or from disk when that fails. It splits the text into lines and passes each to
' OutputCSSStatement, threading one Parsing_State through all lines so that constructs spanning
' lines keep their context. Each line is tokenised and appended with a style chosen per token
' kind. The four OutputCurrent functions share one sequence: check the selection and item kind,
' look up the enclosing code element by kind name, rebuild m_RenderCanvas and m_RenderSourceCode,
' render through OutputCodeElement, flush, and attach the canvas to m_PrintDocument's body.
Option Compare Text
Option Strict Off
Option Explicit On

Imports HTMLParser
Imports EnvDTE
Imports VSLangProj
Imports VSNETcodePrint2008.BasFindAndReplace
Imports Microsoft.VisualStudio.CommandBars

Partial Friend Class clsCodeProcessor
	Implements System.IDisposable

    Private m_Disposed As Boolean
    ''' <summary>
    ''' Passed to the CSS processor for every line; because it is a field rather than a local, its
    ''' value carries from one line to the next and from one item to the next.
    ''' </summary>
    Private g_NamespaceRoot As Boolean
    ''' <summary>
    ''' Written at the end of each CSS statement from that method's local progress value.
    ''' </summary>
    Private g_Progress As Double
    Private m_ItemCount As Integer

    ''' <summary>
    ''' Renders one CSS project item line by line into the current m_RenderCanvas; unlike the
    ''' OutputCurrent functions it does not create a new canvas, so the caller must have set one up.
    ''' </summary>
    Friend Sub OutputProjectItemCSS(ByVal ProjectItem As ProjectItem)
		Dim sTempName As String = ""

		Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputCSSProjectItem", "")

            Dim sFullFileName As String = ""
			Dim objEndPoint As EditPoint
			Dim sCurrentFileName As String
			Dim arSourceCode() As String
			Dim laDocument As TextDocument
			Dim sSourceCode As String = ""

			Dim CurrentState As Parsing_State
			Dim Window As Window
			Dim FileName As String


			Dim objStartPoint As EditPoint
            Dim Tokens As New System.Collections.ArrayList

            Dim line As String = ""
			Dim FullLine As String
			Dim CurrentLanguage As enSupportedLanguages
            Dim lIndex As Integer
            Dim objParser As HTMLParser.Parser

            g_objTrace.SetContext(COMPONENT_NAME, "OutputCSSProjectItem", "")

            g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE
            g_ProjectItemLineCount = 1

			' The project meter is shown with the item count before it is incremented, so the
			' displayed value counts the items already started, not including this one.
			m_fProgress.ShowProgress(enProgressMeter.pmPROJECT, g_ProjectItemCount, "")
            g_ProjectItemCount = g_ProjectItemCount + 1

			' A missing item is only traced, but it has still been counted by the increment above.
			If ProjectItem Is Nothing Then
                g_objTrace.LogTrace("ProjectItem is nothing")
            Else

                sCurrentFileName = ""
                If ProjectItem.Document Is Nothing Then
                    Try
                        ' The item is opened only to obtain its Document, and a failure is ignored
                        ' because the Document test below then skips the item.
                        Window = ProjectItem.Open(EnvDTE.Constants.vsViewKindPrimary)
                    Catch ex As Exception

                    End Try
                End If
                ' Items whose Document could not be obtained, even after the open attempt, are
                ' skipped silently and produce no output.
                If Not ProjectItem.Document Is Nothing Then
                    ' The lowered path becomes g_CurrentFileName and is also the path used by the
                    ' disk fallback below, which relies on the file system ignoring case in file
                    ' names.
                    sFullFileName = LCase(ProjectItem.Document.FullName)

                    g_CurrentProjectItem = ProjectItem
                    g_CurrentProject = g_CurrentProjectItem.ContainingProject

                    g_CurrentSolution = CType(g_CurrentProject.DTE, EnvDTE.DTE).Solution
                    g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                    ' Per-file state is reset here so that prompts, script markers and the
                    ' scripting language left over from a previous item do not leak into this one.
                    g_Prompted = False
                    g_ScriptMarkerLineNumber = 0
                    g_BeginningOfLine = True
                    g_CurrentFileName = sFullFileName
                    g_CurrentScriptingLanguage = enSupportedLanguages.HTML
                    g_CurrentScriptType = enScriptTypes.CLIENT_SIDE_SCRIPT

                    Dim bUnableToGetCSSText As Boolean = False
                    Try
                        laDocument = CType(ProjectItem.Document.Object("TextDocument"), TextDocument)
                        objEndPoint = laDocument.EndPoint.CreateEditPoint()
                        objStartPoint = laDocument.StartPoint.CreateEditPoint

                        objEndPoint.StartOfDocument()
                        objStartPoint.EndOfDocument()
                        sSourceCode = objEndPoint.GetLines(1, objStartPoint.Line + 1)
                    Catch
                        ' When the text document cannot be read through the IDE, the file is read
                        ' from disk instead, so the output reflects the saved file rather than any
                        ' unsaved edits.
                        Dim sr As System.IO.StreamReader
                        sr = System.IO.File.OpenText(sFullFileName)

                        sSourceCode = sr.ReadToEnd()
                        sr.Close()

                    End Try

                    ' Line endings are normalised so that a split on CR alone yields one entry per
                    ' line. For example "a{" CRLF "}" CRLF becomes three entries, "a{", "}" and an
                    ' empty last entry, each of which is rendered as a line.
                    sSourceCode = sSourceCode.Replace(vbCrLf, vbCr)

                    arSourceCode = sSourceCode.Split(vbCr)

                    m_PrintingCodeLine = True

                    sCurrentFileName = ""

                    m_fProgress.Show()

                    ' Parsing starts in the selector state, so the first line is treated as being
                    ' outside any declaration block. The state is then updated by reference on
                    ' each line and is never reset between lines.
                    CurrentState = Parsing_State.Parsing_selector

                    m_fProgress.setProjectItemName = ProjectItem.Name
                    ' The member meter is sized to the number of split lines, which matches the
                    ' number of OutputCSSStatement calls made below.
                    m_fProgress.StartProgress(enProgressMeter.pmMEMBER, arSourceCode.Length, "")

                    ' Set the indent to match the browsers
                    m_RenderSourceCode.IndentSize = g_objOptions.CSSIndentSize
                    ' Header and footer are set before any line is rendered so that the first page
                    ' already carries them.
                    SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

                    For lIndex = 0 To arSourceCode.Length - 1
                        m_fProgress.ShowProgress(enProgressMeter.pmMEMBER, lIndex, "")
                        OutputCSSStatement(enSupportedLanguages.CSS, lIndex + 1, arSourceCode(lIndex), CurrentState)
                    Next

                    'ASSUME: There are no changes to line length
                    m_fProgress.EndProgress(enProgressMeter.pmMEMBER)

                    m_PrintingCodeLine = True

                    sCurrentFileName = ""
                End If
            End If

			' Cleared on every exit path through the Try, including a missing item or Document, so
			' later non-code output is not treated as a code line.
			m_PrintingCodeLine = False
            objParser = Nothing
        Catch ex As Exception
			ShowError(ex, sTempName)
        End Try
    End Sub
    ''' <summary>
    ''' Tokenises one CSS line and appends each token to the source-code renderer in its style.
    ''' ParsingState is read and updated by reference, and that is the only parse state that
    ''' survives between lines.
    ''' </summary>
    Friend Sub OutputCSSStatement(ByVal Language As enSupportedLanguages, ByVal CurrentLineNumber As Integer, ByVal Line As String, ByRef ParsingState As Parsing_State)
		Dim sTempName As String = ""

		Try
			g_objTrace.SetContext(COMPONENT_NAME, "OutputCSSStatement", "")

			Dim sIdentifierName As String = ""

			Dim iProgress As Double

			Dim lIndex As Integer

			Dim bPrintingXMLDocTags As Boolean
			Dim sCurrentXMLTag As String
			Dim sLine As String

			Dim bIsCSSClass As Boolean
			Dim bIsGoToLabel As Boolean

			Dim bFlushRenderText As Boolean
			Dim bConstantFound As Boolean

			Dim sTempFullLine As String
			Dim laRenderTextObject As C1.C1Preview.RenderObject
			Dim arLetters() As Char

			Dim blnInFunction As Boolean
			Dim Kind As EnvDTE.vsCMElement
			Dim sValue As String = ""
			Dim FullLine As String = ""
			Dim ProjectItemName As String
            Dim Tokens As New System.Collections.ArrayList
            Dim CurrentLanguage As enSupportedLanguages
            Dim sFunctionSuffix As String = ""
			Dim bIsWindowsProcedure As Boolean
			Dim CSSProcessor As clsCssProcessor

            ' DoEvents lets the progress form and the cancel request be processed between lines;
            ' the cancel check just below depends on it.
            DoEvents()

			bFlushRenderText = False
			bConstantFound = False

            ' When printing is cancelled the line is dropped before any line number or text is
            ' written for it.
            If g_fCancelPrinting Then
                Exit Sub
            End If

            ' Tabs are expanded with the CSS tab size before tokenising, so token text and the
            ' indent count below both see spaces only.
            FullLine = ReplaceTabsWithSpaces(Line, g_objOptions.CSSTabSize, enSupportedLanguages.NONE)

			' Identify the language being parsed
			CSSProcessor = New clsCssProcessor
            ' A new processor is created for every line, so nothing kept inside it survives;
            ' context that spans lines has to travel through ParsingState and g_NamespaceRoot.
            CSSProcessor.ParseStatement(Language, ParsingState, FullLine, Tokens, g_NamespaceRoot)

            ' m_CurrentIndentSpaces ends at one more than the number of leading spaces, because it
            ' is a 1-based position for Mid. For "  color: red" the loop stops at 3, and for an
            ' empty line it stays at 1.
            m_CurrentIndentSpaces = 1
            'Find out how many leading spaces are in the in this line
            Do While Mid(FullLine, m_CurrentIndentSpaces, 1) = " " And FullLine.Length > 0
                m_CurrentIndentSpaces = m_CurrentIndentSpaces + 1
            Loop


			' With the per-item reset option, the printed number is the file line number itself;
			' otherwise OutputLineNumber continues from the running g_LineNumber.
			If g_objOptions.LineNumbers.ResetOn = enResetLineNumber.RESET_LINE_NUMBER_START_OF_PROJECT_ITEM Then g_LineNumber = CurrentLineNumber
			OutputLineNumber()

			bIsCSSClass = False
			bIsGoToLabel = False

            m_LineNumberMargin = 0
            iProgress = -1

			If Len(FullLine) = 0 Then FullLine = vbCr

            m_PrintingCodeLine = True

            ' Each line is drawn with a closed line-connection type before any of its tokens are
            ' appended.
            m_RenderSourceCode.CurrentLineConnectionType = S1PrintPreviewControl.BasPrintPreviewMain.LineConnectionType.Closed

			If Not bConstantFound Then
				Dim iTokenIndex As Integer = -1


                ' Initialise the previous token
                m_PreviousToken = New Main.TokenEntry

                sTempName = "Get next token"
                ' The index starts at -1 and is passed to getNextToken together with the token
                ' list on each call.
                Dim Token As Main.TokenEntry = getNextToken(Tokens, iTokenIndex)
                ' The loop has no condition; it ends only through the Exit Do on a TOKEN_EOL token
                ' or through an exception, so each token list must end with an end-of-line token.
                Do
                    sValue = Token.Value


                    ' Tokens inside a header or an attribute are styled with the second SetStyle
                    ' argument set, whatever their kind.
                    bPrintingXMLDocTags = Token.inHeader
					If Token.inAttribute Then bPrintingXMLDocTags = True

                    Select Case Token.Kind
                        ' End of line finishes the code line: the flag is cleared and EndCodeText
                        ' closes the text already appended for this line.
                        Case TOKEN_KINDS.TOKEN_EOL
                            m_PrintingCodeLine = False
                            EndCodeText()

                            Exit Do
                        Case TOKEN_KINDS.TOKEN_CSS_SELECTOR
                            SetStyle(enSTYLES.CSS_SELECTOR, bPrintingXMLDocTags, Kind)
                            laRenderTextObject = AppendText(Token.Value)


                        Case TOKEN_KINDS.TOKEN_CSS_PROPERTY_NAME
                            SetStyle(enSTYLES.CSS_PROPERTY_NAME, bPrintingXMLDocTags, Kind)
                            laRenderTextObject = AppendText(Token.Value)

                        Case TOKEN_KINDS.TOKEN_CSS_PROPERTY_VALUE
                            SetStyle(enSTYLES.CSS_PROPERTY_VALUE, bPrintingXMLDocTags, Kind)
                            laRenderTextObject = AppendText(Token.Value)

                        ' Comment text is appended one character at a time, unlike selectors and
                        ' property tokens, which go out as whole strings; an empty comment appends
                        ' nothing.
                        Case TOKEN_KINDS.TOKEN_COMMENT
                            Dim sTempText As String = ""
                            SetStyle(enSTYLES.COMMENT, bPrintingXMLDocTags, Kind)
                            If Token.Value <> "" Then
                                arLetters = Token.Value.ToCharArray
                                For lIndex = 0 To arLetters.Length - 1
                                    laRenderTextObject = AppendText(CStr(arLetters(lIndex)))
                                Next
                            End If


                        ' String values are also appended one character at a time; an empty string
                        ' gives an empty character array, so nothing is appended.
                        Case TOKEN_KINDS.TOKEN_CSS_STRING_VALUE
                            SetStyle(enSTYLES.CSS_STRING_VALUE, bPrintingXMLDocTags, Kind)
                            arLetters = Token.Value.ToCharArray
                            For lIndex = 0 To arLetters.Length - 1
                                laRenderTextObject = AppendText(CStr(arLetters(lIndex)))
                            Next


                        Case TOKEN_KINDS.TOKEN_TEXT
                            SetStyle(enSTYLES.TEXT, bPrintingXMLDocTags, Kind)
                            laRenderTextObject = AppendText(Token.Value)

                        ' Any kind not listed above is drawn in identifier style, and an empty
                        ' value appends nothing.
                        Case Else

                            SetStyle(enSTYLES.IDENTIFIER, bPrintingXMLDocTags, Kind)

                            If Token.Value <> "" Then
                                laRenderTextObject = AppendText(Token.Value)

                            End If
                    End Select

                    sTempName = "Get next token"
                    Token = getNextToken(Tokens, iTokenIndex)

				Loop ' Parse every character in the line
			End If

			g_Progress = iProgress
        Catch ex As Exception
			ShowError(ex, sTempName)
        End Try
    End Sub

	''' <summary>
	''' Renders the class or module enclosing the cursor into a fresh canvas. It returns True after
	''' showing a message and stopping, and False when it renders, when the item has no
	''' FileCodeModel, or when an error is reported through ShowError.
	''' </summary>
	Friend Function OutputCurrentClass(ByVal ProjectItem As ProjectItem, ByVal objSelection As TextSelection) As Boolean
        Dim sTempName As String = ""
        Try

            g_objTrace.SetContext(COMPONENT_NAME, "OutputCurrentClass", String.Empty)

			' ASSUME: This function will handle the errors

			Dim objCodeElement As CodeElement = Nothing
            Dim objCollection As Collection
            Dim lIndex As Integer
            Dim lTopOfSelection As Integer

            Dim lProjectItemIndex As Integer

            OutputCurrentClass = False

            ' A missing selection means there is no cursor position to resolve, so the user is
            ' told and nothing is rendered.
            If objSelection Is Nothing Then
                MsgBox("Unable to determine current Class", MsgBoxStyle.Exclamation)
                OutputCurrentClass = True
                Exit Function
            End If

			' Miscellaneous files have no code model, so they are rejected with instructions
			' before any lookup is tried.
			If ProjectItem.Kind = EnvDTE.Constants.vsProjectItemKindMisc Then
                MsgBox("VSNETcodePrint does not handle Miscellaneous files as the IDE does not provide any information about the code elements inside the file." & vbCrLf & vbCrLf & _
                "Add the file to the project using the following command before attempting to print, preview or export it: " & vbCrLf & vbCrLf & "Add -> Existing Item" & vbCrLf & vbCrLf, MsgBoxStyle.Information)
                OutputCurrentClass = True
                Exit Function
            End If

            If Not ProjectItem.FileCodeModel Is Nothing Then

                objCollection = getCodeElementFromPoint()
                Try
                    ' The collection is keyed by element kind name; a missing key raises an error,
                    ' which is swallowed so that objCodeElement stays Nothing and the message
                    ' below is shown.
                    objCodeElement = CType(objCollection.Item("vsCMElementClass"), CodeElement)
                Catch
                End Try

                If objCodeElement Is Nothing Then
                    MsgBox("Unable to determine current Class. " & vbCrLf & vbCrLf & "Please make sure that the cursor is not on a comment line and try again", MsgBoxStyle.Exclamation)
                    OutputCurrentClass = True
                    Exit Function
                Else
                    ' The element is accepted only when it is a class or a module.
                    If objCodeElement.Kind <> vsCMElement.vsCMElementClass And objCodeElement.Kind <> vsCMElement.vsCMElementModule Then
                        MsgBox("Unable to determine current Class. " & vbCrLf & vbCrLf & "Please make sure that the cursor is not on a comment line and try again", MsgBoxStyle.Exclamation)
                        OutputCurrentClass = True

                        Exit Function
                    End If

                End If

				Dim lCurrentMemberIndex As Integer = -1

                Dim lCodeElementLineCount As Integer = 0

				' Get collection of member objects and create the Arraylist
                getProjectItemMembers(ProjectItem)

                ' The per-item line count restarts at 1 before rendering, in the same way as the
                ' CSS path.
                g_ProjectItemLineCount = 1

				' A new canvas and renderer replace the previous ones, and Initialise binds them
				' to the print document and preview control before the header and footer are
				' applied.
				m_RenderCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)
                m_RenderSourceCode = New S1PrintPreviewControl.S1RenderSourceCode(m_RenderCanvas, m_PrintDocument)
                Initialise(m_PrintDocument, m_CurrentPrintPreviewControl, m_RenderCanvas, m_RenderSourceCode)
                SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

				m_Outlines = getOutlines(ProjectItem.Document)

				lCodeElementLineCount = objCodeElement.EndPoint.Line - objCodeElement.StartPoint.Line

				m_fProgress.StartProgress(enProgressMeter.pmPROJECT_ITEM, lCodeElementLineCount, ProjectItem.Name)

				' A member index of -1 is passed so that OutputCodeElement starts before the first
				' member in the list built by getProjectItemMembers.
				Call OutputCodeElement(objCodeElement, lCurrentMemberIndex, False)

				' Flush the text from the last line
				m_RenderSourceCode.Flush()
                ' The canvas is attached to the document body only after the flush, so the text of
                ' the last line is already on it.
                m_PrintDocument.Body.Children.Add(m_RenderCanvas)

				m_fProgress.EndProgress(enProgressMeter.pmPROJECT_ITEM)

			End If
        Catch ex As Exception
			ShowError(ex, sTempName)
		End Try
    End Function

    ''' <summary>
    ''' Renders the module enclosing the cursor, following the same sequence and return convention
    ''' as OutputCurrentClass, but a missing FileCodeModel is reported with a message and returns
    ''' True.
    ''' </summary>
    Friend Function OutputCurrentModule(ByVal ProjectItem As ProjectItem, ByVal objSelection As TextSelection) As Boolean
        Dim sTempName As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputCurrentModule", "")
            'ASSUME: This function will handle the errors

            Dim sFullFileName As String = ""
            Dim objCodeElement As CodeElement = Nothing
            Dim objCollection As Collection
            Dim objCodeElements As CodeElements
            Dim iIndex As Integer
            Dim lTopOfSelection As Integer
            Dim lCodeElementLineCount As Integer
            Dim lProjectItemIndex As Integer
			Dim ProjectItemName As String

			Dim lCurrentMemberIndex As Integer


            OutputCurrentModule = False


            If objSelection Is Nothing Then
                MsgBox("Unable to determine current Module", MsgBoxStyle.Exclamation)
                OutputCurrentModule = True
                Exit Function
            End If

			If ProjectItem.Kind = EnvDTE.Constants.vsProjectItemKindMisc Then
                MsgBox("VSNETcodePrint does not handle Miscellaneous files as the IDE does not provide any information about the code elements inside the file." & vbCrLf & vbCrLf & _
                "Add the file to the project using the following command before attempting to print, preview or export it: " & vbCrLf & vbCrLf & "Add -> Existing Item" & vbCrLf & vbCrLf, MsgBoxStyle.Information)
                OutputCurrentModule = True
                Exit Function
            End If

            If ProjectItem.FileCodeModel Is Nothing Then
                MsgBox("No filecodemodel")
                OutputCurrentModule = True
                Exit Function
            End If

            objCollection = getCodeElementFromPoint()
            Try
                ' Only the module key is looked up, although the kind check below also accepts a
                ' class element.
                objCodeElement = CType(objCollection.Item("vsCMElementModule"), CodeElement)
            Catch
            End Try
            If objCodeElement Is Nothing Then
                MsgBox("Unable to determine current Module. " & vbCrLf & vbCrLf & "Please make sure that the cursor is not on a comment line and try again", MsgBoxStyle.Exclamation)
                OutputCurrentModule = True
                Exit Function
            Else
                If objCodeElement.Kind <> vsCMElement.vsCMElementClass And objCodeElement.Kind <> vsCMElement.vsCMElementModule Then
                    MsgBox("Unable to determine current Module. " & vbCrLf & vbCrLf & "Please make sure that the cursor is not on a comment line and try again", MsgBoxStyle.Exclamation)
                    OutputCurrentModule = True
                    Exit Function
                End If

            End If

            lCurrentMemberIndex = -1

            lCodeElementLineCount = 0
            iIndex = 0


			' Get collection of member objects and create the Arraylist
            getProjectItemMembers(ProjectItem)

            g_ProjectItemLineCount = 1


            m_RenderCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)
            m_RenderSourceCode = New S1PrintPreviewControl.S1RenderSourceCode(m_RenderCanvas, m_PrintDocument)
            Initialise(m_PrintDocument, m_CurrentPrintPreviewControl, m_RenderCanvas, m_RenderSourceCode)
            SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

			m_Outlines = getOutlines(ProjectItem.Document)

			lCodeElementLineCount = objCodeElement.EndPoint.Line - objCodeElement.StartPoint.Line

			m_fProgress.StartProgress(enProgressMeter.pmPROJECT_ITEM, lCodeElementLineCount, ProjectItem.Name)

            ' Rendering starts before the first member, as indicated by the -1 index, and is
            ' flushed before the canvas is added to the body.
            Call OutputCodeElement(objCodeElement, lCurrentMemberIndex, False)

            ' Flush the text from the last line
            m_RenderSourceCode.Flush()

            m_PrintDocument.Body.Children.Add(m_RenderCanvas)

            m_fProgress.EndProgress(enProgressMeter.pmPROJECT_ITEM)
            m_fProgress.EndProgress(enProgressMeter.pmPROJECT_ITEM)
        Catch ex As Exception
			ShowError(ex, sTempName)
        End Try
    End Function

    ''' <summary>
    ''' Renders the namespace enclosing the cursor. When the item has no FileCodeModel it returns
    ''' False without a message; it returns True when the namespace cannot be found.
    ''' </summary>
    Friend Function OutputCurrentNamespace(ByVal ProjectItem As ProjectItem, ByVal objSelection As TextSelection) As Boolean
        Dim sTempName As String = ""
        Dim sDescription As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputCurrentNamespace", "")

            ' ASSUME: This function will handle the errors

            Dim objCodeElement As CodeElement = Nothing


            OutputCurrentNamespace = False

            If objSelection Is Nothing Then
                MsgBox("Unable to determine current Namespace", MsgBoxStyle.Exclamation)
                OutputCurrentNamespace = True
                Exit Function
            End If

            If ProjectItem.Kind = EnvDTE.Constants.vsProjectItemKindMisc Then
                MsgBox("VSNETcodePrint does not handle Miscellaneous files as the IDE does not provide any information about the code elements inside the file." & vbCrLf & vbCrLf & _
                "Add the file to the project using the following command before attempting to print, preview or export it: " & vbCrLf & vbCrLf & "Add -> Existing Item" & vbCrLf & vbCrLf, MsgBoxStyle.Information)
                OutputCurrentNamespace = True
                Exit Function
            End If

            If Not ProjectItem.FileCodeModel Is Nothing Then
                Dim lCurrentMemberIndex As Integer = -1


                Dim lCodeElementLineCount As Integer = 0

                Dim iIndex As Integer = 0

                ' The line count is reset before the lookup, so it is already 1 even when the
                ' function then stops with a message.
                g_ProjectItemLineCount = 1

                ' Get the current code element
                Dim objCollection As Collection = getCodeElementFromPoint()

                Try
                    ' Whatever is stored under the namespace key is used without any further kind
                    ' check, unlike the class and module paths.
                    objCodeElement = CType(objCollection.Item("vsCMElementNamespace"), CodeElement)
                Catch
                End Try
                If objCodeElement Is Nothing Then
                    MsgBox("Unable to determine current Namespace after formatting source code. " & vbCrLf & vbCrLf & "Please make sure that the cursor is not on a comment line and try again", MsgBoxStyle.Exclamation)
                    OutputCurrentNamespace = True
                    Exit Function
                End If

                getProjectItemMembers(ProjectItem)

                m_RenderCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)
                m_RenderSourceCode = New S1PrintPreviewControl.S1RenderSourceCode(m_RenderCanvas, m_PrintDocument)
                Initialise(m_PrintDocument, m_CurrentPrintPreviewControl, m_RenderCanvas, m_RenderSourceCode)
                SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

                m_Outlines = getOutlines(ProjectItem.Document)

                ' Progress is sized to the namespace's line span, end line minus start line.
                lCodeElementLineCount = objCodeElement.EndPoint.Line - objCodeElement.StartPoint.Line

                m_fProgress.StartProgress(enProgressMeter.pmPROJECT_ITEM, lCodeElementLineCount, ProjectItem.Name)

                Call OutputCodeElement(objCodeElement, lCurrentMemberIndex, False)

                ' Flush the text from the last line
                m_RenderSourceCode.Flush()

                m_PrintDocument.Body.Children.Add(m_RenderCanvas)

                m_fProgress.EndProgress(enProgressMeter.pmPROJECT_ITEM)
                m_fProgress.EndProgress(enProgressMeter.pmPROJECT_ITEM)
            End If


            Exit Function

        Catch ex As Exception
            ShowError(ex, sDescription)
        End Try
    End Function

    ''' <summary>
    ''' Renders the property or function enclosing the cursor. It returns True after showing a
    ''' message and stopping, and False otherwise.
    ''' </summary>
    Friend Function OutputCurrentProcedure(ByVal ProjectItem As ProjectItem, ByVal objSelection As TextSelection) As Boolean
        Dim sDescription As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OutputCurrentProcedure", "")

            ' ASSUME: This function will handle the errors

            Dim ProjectItemName As String = ""
            Dim objCodeElement As CodeElement = Nothing

            OutputCurrentProcedure = False

            If objSelection Is Nothing Then
                MsgBox("Unable to determine current procedure", MsgBoxStyle.Exclamation)
                OutputCurrentProcedure = True
                Exit Function
            End If

			If ProjectItem.Kind = EnvDTE.Constants.vsProjectItemKindMisc Then
                MsgBox("VSNETcodePrint does not handle Miscellaneous files as the IDE does not provide any information about the code elements inside the file." & vbCrLf & vbCrLf & _
                "Add the file to the project using the following command before attempting to print, preview or export it: " & vbCrLf & vbCrLf & "Add -> Existing Item" & vbCrLf & vbCrLf, MsgBoxStyle.Information)
                OutputCurrentProcedure = True
                Exit Function
            End If

            If Not ProjectItem.FileCodeModel Is Nothing Then


                Try

                    Dim objCollection As Collection = getCodeElementFromPoint()

                    ' An empty collection means the cursor lies in no code element at all, and the
                    ' user is told before any key lookup is tried.
                    If objCollection.Count = 0 Then
                        MsgBox("Unable to determine current procedure. " & vbCrLf & vbCrLf & "Please make sure that the cursor is not on a comment line and try again", MsgBoxStyle.Exclamation)
                        OutputCurrentProcedure = True
                        Exit Function
                    Else
                        Try
                            ' The property key is tried first and the function key only if that
                            ' fails, so when both are present the whole property is printed rather
                            ' than the inner function.
                            objCodeElement = CType(objCollection.Item("vsCMElementProperty"), CodeElement)
                        Catch
                        End Try
                        If objCodeElement Is Nothing Then
                            Try
                                objCodeElement = CType(objCollection.Item("vsCMElementFunction"), CodeElement)
                            Catch
                            End Try
                        End If
                        If objCodeElement Is Nothing Then
                            MsgBox("Unable to determine current procedure. " & vbCrLf & vbCrLf & "Please make sure that the cursor is not on a comment line and try again", MsgBoxStyle.Exclamation)
                            OutputCurrentProcedure = True
                            Exit Function
                        Else
                            ' A procedure means a function or a property here; any other kind is
                            ' rejected with the same message.
                            If objCodeElement.Kind <> vsCMElement.vsCMElementFunction And objCodeElement.Kind <> vsCMElement.vsCMElementProperty Then
                                MsgBox("Unable to determine current procedure. " & vbCrLf & vbCrLf & "Please make sure that the cursor is not on a comment line and try again", MsgBoxStyle.Exclamation)
                                OutputCurrentProcedure = True
                                Exit Function
                            End If


                        End If
                    End If

                    Dim lCurrentMemberIndex As Integer = -1

                    Dim lCodeElementLineCount As Integer = 0

                    Dim iIndex As Integer = -1

                    getProjectItemMembers(ProjectItem)

                    ' Unlike the class, module and namespace paths, this path fetches no outline
                    ' data and starts no project-item progress meter before rendering.
                    m_RenderCanvas = New S1PrintPreviewControl.S1RenderCanvas(m_PrintDocument)
                    m_RenderSourceCode = New S1PrintPreviewControl.S1RenderSourceCode(m_RenderCanvas, m_PrintDocument)
                    Initialise(m_PrintDocument, m_CurrentPrintPreviewControl, m_RenderCanvas, m_RenderSourceCode)
                    SetPageHeaderFooter(m_RenderCanvas, GetHeaderText(), GetFooterText(), 0, False, True)

                    ' Rendering starts before the first member, as indicated by the -1 index, and
                    ' the flush below completes the last line before the canvas is attached.
                    Call OutputCodeElement(objCodeElement, lCurrentMemberIndex, False)

                    ' Flush the text from the last line
                    m_RenderSourceCode.Flush()

                    m_PrintDocument.Body.Children.Add(m_RenderCanvas)

                    m_fProgress.EndProgress(enProgressMeter.pmPROJECT_ITEM)


                Catch ex As Exception
                    ' Any exception in this block, including one raised while rendering, is
                    ' reported through ShowError.
                    ShowError(ex, sDescription)

                    Exit Function
                End Try

            End If
        Catch ex As Exception
            ShowError(ex, sDescription)
        End Try
    End Function

End Class
