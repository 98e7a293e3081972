' Collects the Visual Studio context that the code printer works on and supplies small rendering
' helpers for it. The selection helpers read the selected items of a UIHierarchy window fetched
' from the global DTE object and turn them into a project, project item or solution; when several
' items are selected, the last matching one wins. The line-range helpers walk the file code model
' to find where a file's or a type's declaration section starts and ends, and return the range
' through ByRef parameters. The rendering helpers check the global cancel flag and then write
' through the shared m_RenderSourceCode, while FlushBufferedComments replays queued comment
' records through the language-specific statement writers. Most routines set the trace context on
' entry and pass exceptions to ShowError rather than rethrowing them. Option Compare Text makes
' plain = string comparisons in this file case-insensitive.
Option Compare Text
Option Strict On
Option Explicit On

Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports System.Runtime.InteropServices.marshal
Imports Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Drawing
Partial Friend Class clsCodeProcessor
    Implements IDisposable

    'local constants

    'Local variables


    Private Sub CheckRegistration_RegisteredUser(ByRef User As String) Handles CheckRegistration.RegisteredUser
        ' Stores the user name reported by the CheckRegistration RegisteredUser event in
        ' m_RegisteredUser; the value arrives ByRef but is only read here.
        m_RegisteredUser = User
    End Sub

    '==================================================
    'Procedure : Dispose
    'Purpose   : Release resource
    '==================================================
    'Created   : 18-Jan-06  12:16
    '==================================================
    Friend Sub Dispose() Implements IDisposable.Dispose
        'Release memory
        m_fProgress.Dispose()

        ' Each form is disposed first, and only then is its field set to Nothing.
        m_fPreview.Dispose()

        ' Clearing the fields after disposal drops this object's references to the preview and
        ' progress forms.
        m_fPreview = Nothing
        m_fProgress = Nothing
    End Sub

    '===============================================================
    'Procedure : DoEvents
    'Purpose   : Allows progress dialog to update during processing
    '===============================================================
    'Created   : 18-Jan-06  12:12
    '===============================================================
    Friend Sub DoEvents()
        ' Pumps the Windows message queue so the progress dialog can repaint while processing runs
        ' on the same thread; event handlers may run re-entrantly during this call.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    '==================================================
    'Procedure : RenderDividerLine
    'Purpose   : Renders a divider line to the PREVIEW control
    '==================================================
    'Created   : 18-Jan-06  12:14
    '==================================================
    Friend Sub RenderDividerLine(ByVal DividerFor As enDividers, ByVal Indent As Integer)

        Const ksDIVIDER_ELEMENT As String = ""
        Dim fError As Boolean

        Dim sMessage As String = ""

        Dim lColor As Color
        Dim iThickness As Int16

        Dim iLineNumber As Integer
        Dim sTemp As String
        Dim fShow As Boolean
        Try
            sTemp = String.Empty
            fShow = False

            ' Registers this routine with the tracer under the name DrawDividerLine.
            g_objTrace.SetContext(COMPONENT_NAME, "DrawDividerLine", ksDIVIDER_ELEMENT)

            ' fShow ends True when there is no current outline or when the current outline is
            ' expanded, and False when the outline is collapsed.
            If m_CurrentOutline Is Nothing Then
                fShow = True
            Else
                If m_CurrentOutline.IsExpanded = False Then
                    fShow = False
                Else
                    fShow = True
                End If
            End If

            ' Returns before any drawing once printing has been cancelled.
            If g_fCancelPrinting Then Exit Sub

            sTemp = "M"

            ' The divider enum value is used as an index into the options' Dividers collection, so
            ' each divider kind has its own thickness and colour settings.
            iThickness = g_objOptions.Dividers(CInt(DividerFor)).Line.Thickness

            ' When the printer is not in colour mode, the configured colour is ignored and the
            ' line is always drawn in black.
            If Not g_objOptions.Printer.ColorMode Then
                lColor = Color.Black
            Else
                lColor = g_objOptions.Dividers(CInt(DividerFor)).Line.Color
            End If

            With m_RenderSourceCode
                If g_objOptions.LineNumbers.Reset And g_objOptions.LineNumbers.ResetOn = enResetLineNumber.RESET_LINE_NUMBER_START_OF_PROCEDURE Then
                End If
                ' The line is drawn on the shared render target at its current output position,
                ' using the thickness and colour chosen above.
                .DrawDividerLine(lColor, iThickness)
            End With

        Catch ex As Exception
            ' Errors go to ShowError with an empty message instead of being rethrown to the
            ' caller.
            ShowError(ex, sMessage)
        End Try
    End Sub


    '==================================================
    'Procedure : dumpSolution
    'Purpose   : Used to find out information when we
    '           need it!
    '==================================================
    'Created   : 18-Jan-06  12:14
    '==================================================
    Public Sub dumpSolution()

        Dim oSolutionDocument1 As Window
        Dim oUIHierarchy As UIHierarchy

        ' Looks up the hierarchy window by that identifier and continues only if its Object
        ' reports the COM type name UIHierarchy.
        oSolutionDocument1 = g_objDTE.Windows.Item("{3AE79031-E1BC-11D0-8F78-00A0C9110057}")

        If TypeName(oSolutionDocument1.Object) = "UIHierarchy" Then

            ' The root item collection is passed to Traverse together with a starting value of 0.
            oUIHierarchy = CType(oSolutionDocument1.Object, UIHierarchy)

            'Traverse the tree of the UIHierarchy object.
            Traverse(0, oUIHierarchy.UIHierarchyItems)

        End If

    End Sub


    ''' <summary>
    ''' Ends the current rendered code line by starting a new line on the render target, unless
    ''' printing has been cancelled.
    ''' </summary>
    Friend Sub EndCodeText()

        Const ksROUTINE As String = "EndCodeText"
        Dim sMessage As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, ksROUTINE, "")

            If g_fCancelPrinting Then Exit Sub

            m_RenderSourceCode.NewLine()

        Catch ex As Exception
            ShowError(ex, sMessage)
        End Try

    End Sub


    ''' <summary>
    ''' Writes out the comment records buffered in m_Comments through the BASIC or C#/J# statement
    ''' writer, numbers them consecutively from the current global line number and then empties the
    ''' buffer. Each record is a single string split on carriage returns: field 1 holds the element
    ''' kind, field 2 the language and field 3 the text; field 0 is not read here.
    ''' </summary>
    Friend Sub FlushBufferedComments()

        Const ksROUTINE As String = "OutputCodeElement"

        Dim iLineNumber As Integer
        Dim iType As Integer
        Dim xlLanguage As enSupportedLanguages
        Dim xlElement As vsCMElement
        Dim CommentData() As String
        Dim fFirstProcedure As Boolean
        Dim fError As Boolean
        Dim fPrecompiler As Boolean
        Dim fComments As Boolean
        Dim sCodeLine As String
        Dim i As Integer
        Dim iFirstLineNumber As Integer

        Dim sMessage As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, ksROUTINE, "")

            sCodeLine = ""
            fError = False
            fFirstProcedure = False
            fPrecompiler = False
            fComments = True

            If m_Comments.Count > 0 Then
                CommentData = Split(m_Comments(i).ToString, vbCr, -1, CompareMethod.Text)
                iFirstLineNumber = g_LineNumber
            End If
            For i = 0 To m_Comments.Count - 1
                CommentData = Split(m_Comments(i).ToString, vbCr, -1, CompareMethod.Text)
                ' The numeric text fields are converted back to their enums; a record with fewer
                ' than four fields raises an exception, which the outer Catch handles.
                xlElement = CType(CommentData(1), vsCMElement)
                xlLanguage = CType(CommentData(2), enSupportedLanguages)
                sCodeLine = CommentData(3)
                g_LineNumber = iFirstLineNumber + i

                ' Languages other than BASIC, CSHARP and JSHARP are skipped, but they still use up
                ' a line number because g_LineNumber is set before this test.
                Select Case xlLanguage
                    Case enSupportedLanguages.BASIC
                        ' sCodeLine is passed in two argument positions, and fComments starts True
                        ' for the whole batch.
                        OutputStatementBasic(g_LineNumber, sCodeLine, xlElement, sCodeLine, fError, fPrecompiler, fComments)


                    Case enSupportedLanguages.CSHARP, enSupportedLanguages.JSHARP
                        OutputStatementSharp(xlLanguage, g_LineNumber, sCodeLine, xlElement, sCodeLine, fError, fFirstProcedure, fPrecompiler, fComments)

                End Select

            Next i

            ' After a non-empty flush, the next divider choice is reset to enDividers.MIN.
            If m_Comments.Count > 0 Then
                m_OutputDivider = enDividers.MIN
            End If

            ' The buffer is cleared only when the loop finishes; if an exception occurs earlier,
            ' the records stay in m_Comments.
            m_Comments.Clear()

        Catch ex As Exception
            ShowError(ex, sMessage)
        End Try

    End Sub


    '==================================================
    'Procedure : getClassModuleDeclarationLines
    'Purpose   : Returns the lines of the class declaration
    '==================================================
    Private Sub getClassModuleDeclarationLines(ByVal CodeElement As CodeElement, ByRef StartLineNumber As Integer, ByRef EndLineNumber As Integer)

        ' Finds the header region of a type. On return, StartLineNumber is the line after the
        ' type's Class, Module or Namespace line (or after the C# opening brace), and
        ' EndLineNumber is the line before the type's first function or property. For elements
        ' that are not types, both ByRef values are left unchanged.
        Const ksROUTINE As String = "getClassModuleDeclarationLines"

        Dim xlClass As CodeType
        Dim xlFunction As CodeFunction
        Dim xlProperty As CodeProperty
        Dim xlElement As CodeElement
        Dim sClass As String
        Dim fFound As Boolean
        Dim vMatch As System.Text.RegularExpressions.Match
        Dim vMatches As System.Text.RegularExpressions.MatchCollection
        Dim vSearchPattern As String
        Dim vGroup As Group
        Dim sLine As String

        Dim sMessage As String = ""
        Dim oEdit As EditPoint

        Try
            g_objTrace.SetContext(COMPONENT_NAME, ksROUTINE, "")

            If CodeElement.IsCodeType Then
                xlClass = CType(CodeElement, CodeType)
                xlFunction = Nothing
                xlProperty = Nothing
                xlElement = Nothing

                'Determine lines of declaration
                StartLineNumber = CodeElement.StartPoint.Line 'Must include attributes
                ' 999999 means that no member has been found yet; each function or property lowers
                ' it to the earliest member start line.
                EndLineNumber = 999999

                For Each xlElement In xlClass.Members
                    If xlElement.Kind = vsCMElement.vsCMElementFunction Then
                        xlFunction = CType(xlElement, CodeFunction)
                        If EndLineNumber > xlElement.StartPoint.Line Then
                            EndLineNumber = xlElement.StartPoint.Line
                        End If
                    ElseIf xlElement.Kind = vsCMElement.vsCMElementProperty Then
                        xlProperty = CType(xlElement, CodeProperty)
                        If xlElement.StartPoint.Line < EndLineNumber Then
                            EndLineNumber = xlElement.StartPoint.Line
                        End If
                    End If
                Next

                ' GetLines takes absolute line numbers, so an edit point from any element in the
                ' document can read any line. This one comes from the type itself.
                oEdit = CodeElement.StartPoint.CreateEditPoint

                sClass = ""
                ' StartLineNumber is reused as the loop counter. After the loop it points at the
                ' line that matched, or at EndLineNumber plus one if no line matched.
                For StartLineNumber = StartLineNumber To EndLineNumber
                    ' GetLines(n, n + 1) reads exactly line n as absolute text.
                    sClass = oEdit.GetLines(StartLineNumber, StartLineNumber + 1)

                    ' The pattern allows leading modifiers, attribute brackets, parentheses and
                    ' dots before the keyword; its last group captures Class, Module or Namespace,
                    ' which must be followed by a space and a name starting with a letter or a
                    ' dot.
                    vSearchPattern = "(?im)^\s*([A-Z0-9<>(). ])*(Class|Module|Namespace) [A-Z.]\w*"

                    vMatches = Regex.Matches(sClass, vSearchPattern, RegexOptions.IgnoreCase)
                    fFound = False

                    For Each vMatch In vMatches

                        If vMatch.Groups.Count > 1 Then
                            sLine = ""
                            ' The last group is the keyword group, so the keyword itself, not a
                            ' modifier character, decides whether the line is the declaration.
                            vGroup = vMatch.Groups.Item(vMatch.Groups.Count - 1)
                            sLine = vGroup.Value

                            Select Case sLine.ToLower
                                Case "class", "namespace", "module"
                                    fFound = True
                                    Exit For
                            End Select
                        End If
                    Next vMatch

                    If fFound Then
                        Exit For
                    End If
                Next StartLineNumber

                ' For C#, the region must start after the opening brace. The scan therefore moves
                ' forward one line at a time until the text read contains '{', stopping at
                ' EndLineNumber.
                If CodeElement.Language = vsCMLanguageCSharp Then
                    Do While StartLineNumber <= EndLineNumber
                        If sClass.IndexOf("{") >= 0 Then
                            Exit Do
                        End If
                        StartLineNumber += 1
                        sClass = oEdit.GetLines(StartLineNumber, StartLineNumber + 1)
                    Loop
                End If

                StartLineNumber += 1
                EndLineNumber -= 1
            End If
        Catch ex As Exception
            ShowError(ex, sMessage)
        End Try
    End Sub

    '==================================================
    'Procedure : getCurrentProject
    'Purpose   : Returns the current selected project
    '==================================================
    Friend Function getCurrentProject() As Project

        Const ksROUTINE As String = "getCurrentProject"

        Dim sMessage As String = ""
        Dim xlProject As Project
        Dim xlItem As UIHierarchyItem
        Dim xlProjectItem As ProjectItem
        Dim xlFile As VSLangProj.VSProjectItem
        Dim xlUIHierarchy As UIHierarchy
        Dim iIndex As Integer

        xlProjectItem = Nothing
        xlProject = Nothing

        Try
            g_objTrace.SetContext(COMPONENT_NAME, ksROUTINE, "")

            ' In the macros IDE, the first entry of ActiveSolutionProjects is used; an empty list
            ' leaves through Exit Try, and the function returns Nothing.
            If IsMacrosIDE() = True Then
                'Select first item
                Dim xlList As System.Array
                xlList = CType(g_objDTE.ActiveSolutionProjects, System.Array)

                If xlList.Length <= 0 Then Exit Try
                xlProject = CType(xlList.GetValue(0), Project)

                Return xlProject
            Else
                ' Otherwise, the project comes from the hierarchy selection. A selected project is
                ' taken directly, a project item gives its containing project, and the last
                ' matching item processed decides the result.
                xlUIHierarchy = CType(g_objDTE.Windows.Item("{3AE79031-E1BC-11D0-8F78-00A0C9110057}").Object, UIHierarchy)

                For Each xlItem In CType(xlUIHierarchy.SelectedItems, System.Array)
                    If TypeOf xlItem.Object Is Project Then
                        xlProject = CType(xlItem.Object, Project)

                    ElseIf TypeOf xlItem.Object Is ProjectItem Then
                        xlProjectItem = CType(xlItem.Object, ProjectItem)
                        ' A failure reading ContainingProject is handled here and sets the result
                        ' to Nothing for that item, without calling ShowError.
                        Try
                            xlProject = xlProjectItem.ContainingProject
                        Catch ex As Exception

                            xlProject = Nothing
                        End Try
                    End If
                Next
            End If

        Catch ex As Exception
            ShowError(ex, sMessage)
        End Try

        ' Reached after the loop or after an error, so the result may be Nothing.
        Return xlProject

    End Function

    '==================================================
    'Procedure : getCurrentProjectItem
    'Purpose   : Returns the current selected project item
    '==================================================
    Friend Function getCurrentProjectItem() As ProjectItem

        Const ksROUTINE As String = "getCurrentProjectItem"

        Dim sMessage As String = ""

        Dim xlProjectItem As ProjectItem
        Dim xlProject As Project
        Dim xlItem As UIHierarchyItem


        xlProjectItem = Nothing
        xlProject = Nothing

        Try
            g_objTrace.SetContext(COMPONENT_NAME, ksROUTINE, "")

            'Must extract currently selected project item from UIHierarchy
            Dim xlUIHierarchy As UIHierarchy

            ' Only ProjectItem selections count here; selected projects and solution nodes are
            ' ignored.
            xlUIHierarchy = CType(g_objDTE.Windows.Item("{3AE79031-E1BC-11D0-8F78-00A0C9110057}").Object, UIHierarchy)

            For Each xlItem In CType(xlUIHierarchy.SelectedItems, System.Array)
                If TypeOf xlItem.Object Is ProjectItem Then
                    xlProjectItem = CType(xlItem.Object, ProjectItem)
                End If
            Next


        Catch ex As Exception
            ShowError(ex, sMessage)
        End Try

        ' Returns the last selected project item, or Nothing when none is selected or the lookup
        ' fails.
        Return xlProjectItem

    End Function

    '==================================================
    'Procedure : getCurrentSolution
    'Purpose   : Returns the current selected solution
    '==================================================
    Friend Function getCurrentSolution() As Solution

        Const ksROUTINE As String = "getCurrentProjectItem"

        Dim sMessage As String = ""
        Dim xlProjectItem As ProjectItem

        Dim xlProject As Project
        Dim xlItem As UIHierarchyItem

        Dim xlSolution As Solution


        xlProjectItem = Nothing
        xlProject = Nothing

        xlSolution = Nothing

        Try
            g_objTrace.SetContext(COMPONENT_NAME, ksROUTINE, "")

            'Must extract currently selected project item from UIHierarchy
            Dim xlUIHierarchy As UIHierarchy

            ' Every selected solution, project or project item resolves to a solution; projects
            ' and items do so through their DTE object's Solution.
            xlUIHierarchy = CType(g_objDTE.Windows.Item("{3AE79031-E1BC-11D0-8F78-00A0C9110057}").Object, UIHierarchy)

            For Each xlItem In CType(xlUIHierarchy.SelectedItems, System.Array)
                If TypeOf xlItem.Object Is Solution Then
                    xlSolution = CType(xlItem.Object, Solution)
                ElseIf TypeOf xlItem.Object Is Project Then
                    xlProject = CType(xlItem.Object, Project)
                    xlSolution = xlProject.DTE.Solution
                ElseIf TypeOf xlItem.Object Is ProjectItem Then
                    xlProjectItem = CType(xlItem.Object, ProjectItem)
                    ' If the containing project cannot be read, the result is reset to Nothing,
                    ' which discards any solution found from earlier selected items.
                    Try
                        xlProject = xlProjectItem.ContainingProject
                        xlSolution = xlProject.DTE.Solution
                    Catch ex As Exception

                        xlSolution = Nothing
                    End Try

                End If
            Next

        Catch ex As Exception
            ShowError(ex, sMessage)
        End Try

        Return xlSolution

    End Function

    ''' <summary>
    ''' Finds a member's start and end lines by searching the source text rather than by code-model
    ''' positions, and writes them to objMember.StartLine and objMember.EndLine.
    ''' </summary>
    Public Sub getDuplicateMemberDetails(ByRef objMember As CodeElementMember)

        Dim codeElements As EnvDTE.CodeElements
        Dim element As CodeElement
        Dim iLine As Integer
        Dim oEdit As EnvDTE.EditPoint
        Dim sCodeLine As String
        Dim sBuffer As String = ""

        Dim sKeyword As String
        Dim oEndEdit As EnvDTE.EditPoint
        Dim iEndLine As Integer
        Dim sEndLine As String

        g_objTrace.SetContext(COMPONENT_NAME, "getDuplicateMemberDetails", "")

        sCodeLine = ""

        Try
            ' Files with no code model are skipped, so objMember keeps the line values it already
            ' had.
            If Not g_CurrentProjectItem.FileCodeModel Is Nothing Then
                codeElements = g_CurrentProjectItem.FileCodeModel.CodeElements
                If codeElements Is Nothing Then Exit Sub

                If codeElements.Count > 0 Then
                    'This code is to find the number of instances of the same named member and to find each member and isolate the starting line number
                    Try

                        For Each element In codeElements
                            oEdit = element.StartPoint.CreateEditPoint

                            For iLine = 1 To element.EndPoint.Line
                                ' sKeyword is taken from the member kind's enum name using After
                                ' with the vsCMElement prefix. A line qualifies only if it
                                ' contains both the member name and that keyword with a space on
                                ' each side.
                                sKeyword = After(objMember.Kind.ToString, "vsCMElement")

                                sCodeLine = getSourceCodeLine(oEdit, iLine)
                                If InStr(sCodeLine, objMember.MemberName, CompareMethod.Text) > 0 And InStr(sCodeLine, " " & sKeyword & " ", CompareMethod.Text) > 0 Then
                                    'Found the starting line text at this point
                                    oEndEdit = oEdit
                                    'Take starting line number
                                    objMember.StartLine = iLine
                                    ' From the matching start line, the scan looks for the first
                                    ' line whose trimmed text begins with End followed by the
                                    ' keyword, and records that line as EndLine; if no such line
                                    ' exists, EndLine keeps its previous value.
                                    oEndEdit.MoveToLineAndOffset(iLine, 1)
                                    For iEndLine = iLine To element.EndPoint.Line

                                        sEndLine = oEndEdit.GetLines(iEndLine, iEndLine + 1)
                                        If sEndLine.Trim().StartsWith("End " + sKeyword) = True Then
                                            objMember.EndLine = iEndLine
                                            Exit For

                                        End If
                                    Next
                                End If
                            Next

                        Next

                    Catch ex As Exception
                        ' Errors during the text scan are shown in a message box, while errors
                        ' outside the scan go to ShowError.
                        MsgBox(ex.Message)
                    End Try
                
                End If
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Maps the extension of a file name to an integer file-type code; anything that is not
    ''' recognised, or any error, gives 0.
    ''' </summary>
    Public Function getFileType(ByVal Filename As String) As Integer

        Const ksINI_UNKNOWN As Integer = 0
        Const ksINI_RESOURCE_CPP As Integer = 1
        Const ksINI_JAVA As Integer = 2
        Const ksINI_RESOURCE As Integer = 4
        Const ksINI_DEF As Integer = 7

        Dim sFilename As String

        Try
            'Upper case filename to remove any attempt at disguise!
            sFilename = Filename.ToUpper(g_enUS)

            ' The tests run in order and check only the suffix, so PAGE.ASPX gives 11, MAIN.BAS
            ' gives 8 and NOTES.TXT falls through to 0.
            If sFilename.EndsWith(".RC") Or sFilename.EndsWith(".RC2") Then
                Return ksINI_RESOURCE
            ElseIf sFilename.EndsWith(".CPP") Or sFilename.EndsWith(".C") Or sFilename.EndsWith(".H") Or sFilename.EndsWith(".HPP") Then
                Return ksINI_RESOURCE_CPP
            ElseIf sFilename.EndsWith(".JAV") Or sFilename.EndsWith(".JAVA") Then
                Return ksINI_JAVA
            ElseIf sFilename.EndsWith(".DEF") Then
                Return ksINI_DEF
            ElseIf sFilename.EndsWith(".VB") Or sFilename.EndsWith(".BAS") Then
                Return 8
            ElseIf sFilename.EndsWith(".CS") Then
                Return 9
            ElseIf sFilename.EndsWith(".BAT") Then
                Return 10
            ElseIf sFilename.EndsWith(".JS") Then
                ' Script files and the markup types in the next branch share code 11.
                Return 11
            ElseIf sFilename.EndsWith(".HTML") Or sFilename.EndsWith(".HTM") Or sFilename.EndsWith(".XML") Or sFilename.EndsWith(".XSD") Or sFilename.EndsWith(".ASPX") Or sFilename.EndsWith(".ASCX") Then
                Return 11
            Else
                Return ksINI_UNKNOWN
            End If
        Catch ex As Exception
            'Pass default if an error occurs
            Return ksINI_UNKNOWN
        End Try

    End Function

    Private Sub getProjectItemDeclarationLines(ByVal ProjectItem As EnvDTE.ProjectItem, ByRef StartLineNumber As Integer, ByRef EndLineNumber As Integer)

        Const ksROUTINE As String = "getProjectItemDeclarationLines"

        Dim sMessage As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, ksROUTINE, "")

            StartLineNumber = 1
            EndLineNumber = 999999

            Try
                'Check if module containts only variable and/or function/sub decs
                If hasFileCodeModel(ProjectItem) = False Then Exit Sub
                Dim aCodeElements As CodeElements
                Dim aCodeElement As CodeElement

                aCodeElements = ProjectItem.FileCodeModel.CodeElements
                If aCodeElements Is Nothing Then Exit Sub
                If aCodeElements.Count > 0 Then

                    Try
                        For Each aCodeElement In aCodeElements
                            ' Only CodeClass and CodeNamespace elements end the region; other
                            ' top-level elements do not move EndLineNumber.
                            If TypeOf aCodeElement Is CodeClass Or TypeOf aCodeElement Is CodeNamespace Then
                                If EndLineNumber > aCodeElement.StartPoint.Line Then
                                    EndLineNumber = aCodeElement.StartPoint.Line
                                End If
                            End If
                        Next

                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
            Catch ex As Exception

            End Try


        Catch ex As Exception
            ShowError(ex, sMessage)
        End Try

    End Sub

    '==================================================
    'Procedure : getProjectItemMembers
    'Purpose   : Returns references to the methods,
    '           variable etc for the current project
    '           item
    '==================================================
    Private Sub getProjectItemMembers(ByVal ProjectItem As ProjectItem)

        Const ksROUTINE As String = "getProjectItemMembers"

        Dim sMessage As String = ""

        ' m_Members is cleared before any check, so a null item or an item without a code model
        ' leaves the collection empty.
        m_Members.Clear()

        Try
            g_objTrace.SetContext(COMPONENT_NAME, ksROUTINE, "")

            If ProjectItem Is Nothing Then Exit Sub
            If ProjectItem.FileCodeModel Is Nothing Then Exit Sub


            Try

                Dim aCodeElements As CodeElements
                Dim aCodeElement As CodeElement

                aCodeElements = ProjectItem.FileCodeModel.CodeElements
                If aCodeElements Is Nothing Then Exit Sub
                If aCodeElements.Count > 0 Then

                    Try
                        For Each aCodeElement In aCodeElements
                            ' Only top-level code elements are iterated here; each one is passed
                            ' to getCodeElementMembers.
                            getCodeElementMembers(aCodeElement)
                        Next

                    Catch ex As Exception
                        ' A failure during the iteration is shown in a message box instead of
                        ' through ShowError.
                        MsgBox(ex.Message)
                    End Try
                End If
            Catch ex As Exception
                ShowError(ex, sMessage)
            End Try

        Catch ex As Exception
            ShowError(ex, sMessage)
        End Try

    End Sub

    '==================================================
    'Procedure : getScriptingLanguage
    'Purpose   : <SCRIPT LANGUAGE=JSCRIPT RUNAT=SERVER>
    '            <SCRIPT RUNAT=SERVER LANGUAGE="JS">
    '            if not found set the default language
    '==================================================
    Public Function getScriptingLanguage(ByVal Script As String) As enSupportedLanguages

        ' Reads the language attribute from a script tag or page directive and maps its value to a
        ' supported language. When the text has no Language attribute, it falls back to
        ' g_CurrentScriptingLanguage.
        Dim sScript As String
        Dim sLanguage As String

        sScript = ""
        sLanguage = ""
        sScript = Script
        If Includes(sScript, "Language") = True Then
            ' Replacing %@ with script, ignoring case, makes the directive text look like a script
            ' tag before the attribute value is cut out.
            sScript = Replace(sScript, "%@", "script", , , CompareMethod.Text)
            sScript = After(sScript, "language")
            ' The value is the text after the equals sign that follows the language keyword,
            ' trimmed and stripped of double quotes; only its prefix is tested below, so trailing
            ' attributes or the closing bracket make no difference.
            sLanguage = After(sScript, "=").Trim.Replace("""", "")
            Select Case True
                ' The order of the cases matters: JS and JavaScript map to JSCRIPT, any VB prefix
                ' (including VBScript) maps to BASIC, C# maps to CSHARP, and any other stated
                ' language maps to HTML rather than to the default.
                Case StartsWith(sLanguage, "JS"), StartsWith(sLanguage, "JavaScript")
                    Return enSupportedLanguages.JSCRIPT
                Case StartsWith(sLanguage, "VB")
                    Return enSupportedLanguages.BASIC
                Case StartsWith(sLanguage, "C#")
                    Return enSupportedLanguages.CSHARP
                Case Else
                    Return enSupportedLanguages.HTML
            End Select
        Else
            Return g_CurrentScriptingLanguage

        End If


    End Function

    '==================================================
    'Procedure : getSelectedProject
    'Purpose   : Returns the current selected project
    '==================================================
    Friend Function getSelectedProject() As Project

        Const ksROUTINE As String = "getSelectedProject"

        Dim sMessage As String = ""

        Dim xlProjectItem As ProjectItem
        Dim xlProject As Project

        Dim xlItem As UIHierarchyItem
        Dim xlUIHierarchy As UIHierarchy

        xlProjectItem = Nothing
        xlProject = Nothing

        Try
            g_objTrace.SetContext(COMPONENT_NAME, ksROUTINE, "")

            xlUIHierarchy = CType(g_objDTE.Windows.Item("{3AE79031-E1BC-11D0-8F78-00A0C9110057}").Object, UIHierarchy)

            ' A selected project item stands for its containing project.
            For Each xlItem In CType(xlUIHierarchy.SelectedItems, System.Array)
                If TypeOf xlItem.Object Is Project Then
                    xlProject = CType(xlItem.Object, Project)
                ElseIf TypeOf xlItem.Object Is ProjectItem Then
                    ' Unlike getCurrentProject, this routine does not catch a ContainingProject
                    ' failure per item; such a failure ends the whole loop, goes to ShowError, and
                    ' the function returns whatever project was found before it.
                    xlProject = CType(xlItem.Object, ProjectItem).ContainingProject
                End If
            Next


        Catch ex As Exception
            ShowError(ex, sMessage)
        End Try

        Return xlProject

    End Function

    '==================================================
    'Procedure : getSelectedProjectItem
    'Purpose   : Returns the current selected project item
    '==================================================
    Friend Function getSelectedProjectItem() As ProjectItem

        Const ksROUTINE As String = "getSelectedProjectItem"

        Dim sMessage As String = ""

        Dim xlProjectItem As ProjectItem
        Dim xlProject As Project

        Dim xlItem As UIHierarchyItem
        Dim xlUIHierarchy As UIHierarchy


        xlProjectItem = Nothing
        xlProject = Nothing

        Try
            g_objTrace.SetContext(COMPONENT_NAME, ksROUTINE, "")


            xlUIHierarchy = CType(g_objDTE.Windows.Item("{3AE79031-E1BC-11D0-8F78-00A0C9110057}").Object, UIHierarchy)

            ' Keeps the last selected ProjectItem and ignores other node types, returning Nothing
            ' if no project item is selected.
            For Each xlItem In CType(xlUIHierarchy.SelectedItems, System.Array)
                If TypeOf xlItem.Object Is ProjectItem Then
                    xlProjectItem = CType(xlItem.Object, ProjectItem)
                End If
            Next


        Catch ex As Exception
            ShowError(ex, sMessage)
        End Try

        Return xlProjectItem

    End Function

    '==================================================
    'Procedure : getSelectedSolution
    'Purpose   : Returns the current selected solution
    '==================================================
    Friend Function getSelectedSolution() As Solution

        Const ksROUTINE As String = "getSelectedSolution"

        Dim sMessage As String = ""
        Dim xlProjectItem As ProjectItem

        Dim xlProject As Project

        Dim xlItem As UIHierarchyItem

        Dim xlSolution As Solution

        Dim xlUIHierarchy As UIHierarchy

        xlProjectItem = Nothing
        xlProject = Nothing

        xlSolution = Nothing

        Try
            g_objTrace.SetContext(COMPONENT_NAME, ksROUTINE, "")

            xlUIHierarchy = CType(g_objDTE.Windows.Item("{3AE79031-E1BC-11D0-8F78-00A0C9110057}").Object, UIHierarchy)

            For Each xlItem In CType(xlUIHierarchy.SelectedItems, System.Array)
                If TypeOf xlItem.Object Is Solution Then
                    xlSolution = CType(xlItem.Object, Solution)
                ElseIf TypeOf xlItem.Object Is Project Then
                    xlProject = CType(xlItem.Object, Project)
                    ' A selected project or project item resolves to its solution through the DTE
                    ' object it belongs to.
                    xlSolution = xlProject.DTE.Solution
                ElseIf TypeOf xlItem.Object Is ProjectItem Then
                    xlProjectItem = CType(xlItem.Object, ProjectItem)
                    ' A failure reading the containing project is not caught per item here; it
                    ' abandons the loop through the outer Catch, and the function returns the
                    ' solution found before the failure.
                    xlProject = xlProjectItem.ContainingProject
                    xlSolution = xlProject.DTE.Solution
                End If
            Next

        Catch ex As Exception
            ShowError(ex, sMessage)
        End Try

        Return xlSolution

    End Function

End Class
