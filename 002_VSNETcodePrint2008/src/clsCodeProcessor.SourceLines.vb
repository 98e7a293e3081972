Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO
Imports S1PrintPreviewControl
Imports EnvDTE
Imports EnvDTE80
Imports VSNETcodePrint2008.Main

Partial Friend Class clsCodeProcessor
    Implements IDisposable

    ''' <summary>
    ''' TokenIndex is advanced before it is read, so a caller starts it at -1 to get the first
    ''' token.
    ''' </summary>
    Private Function getNextToken(ByVal Tokens As ArrayList, ByRef TokenIndex As Integer) As TokenEntry

        Const THIS_FUNC As String = "GetNextToken"

        Dim objToken As TokenEntry
        Dim objReturnToken As TokenEntry
        Dim ex As Exception

        Try

            g_objTrace.SetContext(COMPONENT_NAME, THIS_FUNC, "")

            TokenIndex += 1

            '   Do we have any more tokens ?
            '   Return the token
            If TokenIndex < Tokens.Count Then

                ' m_PreviousToken is only updated from the second token on. At index 0 it keeps
                ' whatever value it had before.
                If TokenIndex > 0 Then
                    m_PreviousToken = DirectCast(Tokens(TokenIndex - 1), TokenEntry)
                End If

                objToken = DirectCast(Tokens(TokenIndex), TokenEntry)

                getNextToken = objToken

            Else

                ' Past the end, a new empty TOKEN_EOL is returned instead of throwing, so a caller
                ' can stop on EOL rather than check the count.
                objReturnToken = New TokenEntry(TOKEN_KINDS.TOKEN_EOL, "", False, False)

                getNextToken = objReturnToken

            End If

        Catch ex

            ' Any error is also reported as end of line, so a caller's loop still ends.
            objReturnToken = New TokenEntry(TOKEN_KINDS.TOKEN_EOL, "", False, False)

            getNextToken = objReturnToken

        End Try


    End Function

    Private Function getOutlines(ByVal doc As Document) As SortedList

        '   Use OutlinesSupport to find the Start Line of Outlines

        Dim Outlines As OutlinesSupport.Outlines
        Dim col As Collections.SortedList

        ' When code in closed outlines is printed, Nothing is returned and no outline lines are
        ' looked up.
        If g_objOptions.General.OutputCodeInClosedOutlines Then
            Return Nothing
        End If

        '   Have we a document to get the outlines for ?
        '   Have we a text document

        If doc Is Nothing Then
            Return Nothing
        End If
        ' Only text documents have outlines. Designers and other editors also return Nothing.
        If Not TypeOf doc.Object("") Is TextDocument Then
            Return Nothing
        End If

        Outlines = New OutlinesSupport.Outlines
        col = New Collections.SortedList
        Outlines.ProcessHiddenRegions(doc.FullName, g_objDTE, col)

        '   Return a collection of outlines
        Return col

    End Function

    ''' <summary>
    ''' Returns PRODUCT_CODE_NONE unless the user name is not on the decrypted chor list and the
    ''' third dash-separated group of m_RegisteredCode matches this assembly's Major and Minor
    ''' version.
    ''' </summary>
    Private Function getProductCode(ByVal UserName As String, ByVal RegistrationCode As String) As en_PRODUCT_CODES

        Dim intIndex0 As Integer
        Dim intIndex1 As Integer
        Dim bCorrect As Boolean

        ' Both fields are reset before Chabi runs, so a value left by an earlier call is never
        ' compared here.
        m_ProductCode = en_PRODUCT_CODES.PRODUCT_CODE_NONE
        m_RegisteredCode = ""

        Chabi(UserName, RegistrationCode)

        '   If it is one of the blocked users
        '   then return
        bCorrect = False

        Dim chorkey As Byte() = Main.chorkey
        Dim chor As String() = Main.getChor

        Dim i As Integer
        Dim y As Integer
        Dim chorChar As Char()

        Dim userNameChar As Char() = UserName.ToCharArray

        For i = 0 To chor.Length - 1
            chorChar = clsEandD.Decrypt(chor(i), chorkey, saltValue, initVector).ToCharArray
            ' A name matches only when it has the same length and every character is equal.
            If chorChar.Length = UserName.Length Then
                bCorrect = True
                For y = 0 To (chorChar.Length - 1)
                    If userNameChar(y) <> chorChar(y) Then
                        bCorrect = False
                    End If
                Next
                If bCorrect Then
                    Exit For
                End If
            End If
        Next

        If bCorrect Then
            ' If the user is a chor.. let him be !!
            getProductCode = en_PRODUCT_CODES.PRODUCT_CODE_NONE
            Exit Function
        End If

        '   Extract the Major and Minor version from the registration code.
        '   It is stored in hexadecimal format which needs to be converted
        '   into integers before being compared with VSNETCodePrint's version
        '   number (decimal)
        '
        '   VERSION is in the form  r.m.b.rev so we only consider MAJOR re MINOR release
        If m_RegisteredCode Is Nothing Then
            getProductCode = en_PRODUCT_CODES.PRODUCT_CODE_NONE
            Exit Function
        End If

        Dim arrSub As String() = m_RegisteredCode.Split("-")

        ' The code must have exactly five dash-separated groups, and the third must be four
        ' characters long.
        If arrSub.Length <> 5 Then
            getProductCode = en_PRODUCT_CODES.PRODUCT_CODE_NONE
            Exit Function
        End If

        If arrSub(2).Length <> 4 Then
            getProductCode = en_PRODUCT_CODES.PRODUCT_CODE_NONE
            Exit Function
        End If


        Dim strIndex0 As String = arrSub(2).Substring(0, 2)
        Dim strIndex1 As String = arrSub(2).Substring(2)

        Dim Idx0 As String = arrSub(2).Substring(0, 2)
        Dim Idx1 As String = arrSub(2).Substring(2)

        ' Each pair of characters is read as hexadecimal, e.g. "0A03" gives Major 10 and Minor 3.
        ' Int32.Parse throws on any other character.
        intIndex0 = Int32.Parse(Idx0, Globalization.NumberStyles.HexNumber)
        intIndex1 = Int32.Parse(Idx1, Globalization.NumberStyles.HexNumber)

        If intIndex0 = My.Application.Info.Version.Major And _
            intIndex1 = My.Application.Info.Version.Minor Then
            Return m_ProductCode
        Else
            Return en_PRODUCT_CODES.PRODUCT_CODE_NONE
        End If

    End Function

    ''' <summary>
    ''' Counts every item, including nested ones, into ProjectItemCount. The caller must pass it in
    ''' as 0.
    ''' </summary>
    Private Function getProjectItemCount(ByVal ProjectItems As EnvDTE.ProjectItems, ByRef ProjectItemCount As Long) As Long

        Const THIS_FUNC As String = "getProjectItemCount"

        Dim ex As Exception
        Dim objProjectItem As EnvDTE.ProjectItem

        Try

            g_objTrace.SetContext(COMPONENT_NAME, THIS_FUNC, "")

            '   Iterate through each Project Item in the Project Items collection
            For Each objProjectItem In ProjectItems
                ProjectItemCount += 1
                '   If the Project Item itself has an Project Items collection then check it out
                If Not objProjectItem.ProjectItems Is Nothing Then
                    getProjectItemCount(objProjectItem.ProjectItems, ProjectItemCount)
                End If

            Next

            ' The result is only set on success. After an error the function returns 0, while
            ' ProjectItemCount keeps the partial count.
            getProjectItemCount = ProjectItemCount

        Catch ex

            ShowError(ex, "")

        End Try

    End Function

    ''' <summary>
    ''' EditPoint.GetLines treats its end line as exclusive, so (n, n + 1) returns line n alone.
    ''' </summary>
    Private Overloads Function getSourceCodeLine(ByVal ep As EditPoint, ByVal LineNumber As Integer) As String

        Dim strText As String

        '   Call using the StartOfLine to keep normal familiarity with
        '   string subscripts ( Which are 0 based )

        '   To get the line, we pick StartOfline + 1 and the EOL Char
        strText = ep.GetLines(LineNumber, LineNumber + 1)

        '   Replace the TABS with the appropriate number of spaces
        strText = ReplaceTabsWithSpaces(strText, 0, Main.enSupportedLanguages.NONE)

        '   Return the source code
        Return strText

    End Function

    Private Function NormaliseSourceCode(ByVal szSource As String) As String

        Const THIS_FUNC As String = "NormaliseSourceCode"

        Dim szNormalisedSource As String = ""
        Dim ex As Exception

        Try

            g_objTrace.SetContext(COMPONENT_NAME, THIS_FUNC, "")
            szNormalisedSource = szSource
            '   Replace all /r/n with /r
            szNormalisedSource = szNormalisedSource.Replace(ControlChars.CrLf, ControlChars.Cr)

        Catch ex

            ShowError(ex, "")

        End Try

        '   Return the normalsed text
        Return szNormalisedSource

    End Function

    Private Sub OutputCodeBehindFile(ByVal Filename As String)

        Const THIS_FUNC As String = "OutputCodeBehindFile"

        Dim ex As Exception
        Dim objProjectItem As ProjectItem

        Try

            g_objTrace.SetContext(COMPONENT_NAME, THIS_FUNC, "")

            '   Get the project containing the file
            '   Then get the Project Item
            objProjectItem = g_objDTE.Solution.FindProjectItem(Filename)

            '   Output the Project Item
            OutputProjectItem(objProjectItem)

        Catch ex

            ShowError(ex, "")

        End Try

    End Sub

    Private Sub OutputLineNumber()

        Const THIS_FUNC As String = "OutputLineNumber"

        Dim ex As Exception

        Try

            g_objTrace.SetContext(COMPONENT_NAME, THIS_FUNC, "")

            '   Must initialise the user options for lineNumber Step
            If g_objOptions.LineNumbers.LineStep = 0 Then
                ' A step of 0 is stored back as 1 before any line is output.
                g_objOptions.LineNumbers.LineStep = 1
            End If

            If g_objOptions.LineNumbers.Required Then
                m_RenderSourceCode.RenderLineNumber(g_LineNumber)
            End If

            ' The marker is rendered after the line number and before the counters move on, so
            ' both refer to the same line.
            If isLineOutputAsCollapsedOutline() Then

                '   Output the start of a collapsible outline
                m_RenderSourceCode.RenderOutlineMarker()

            End If


            '   Increment the line number printed
            g_LineNumber += 1

            '   Keep track of how many source code lines we output for a project
            '   and progress.
            g_ProjectItemLineCount += 1

            '   Keep track of how many source code lines we output for a member 
            g_MemberLineCount += 1

            '   Update the progress meter if it is on screen
            If Not m_fProgress Is Nothing Then
                ' The meters get running totals for the project item and the member, not
                ' increments.
                m_fProgress.ShowProgress(enProgressMeter.pmPROJECT_ITEM, g_ProjectItemLineCount, "")
                m_fProgress.ShowProgress(enProgressMeter.pmMEMBER, g_MemberLineCount, "")
            End If

        Catch ex

            ShowError(ex, "")

        End Try

    End Sub

    Private Sub OutputProject(ByVal Project As EnvDTE.Project)

        Const THIS_FUNC As String = "OutputProject"

        Dim blnOutput As Boolean
        Dim ex As Exception
        Dim strName As String
        Dim lngCount As Long
        Dim strExcludedFilesFolderFileName As String
        Dim strProjectDirectory As String
        Dim strProjectName As String
        Dim strText As String
        Dim I As Integer
        Dim strType As String
        Dim strValue As String
        Dim strSplit() As String
        Dim objFileNotFoundException As FileNotFoundException
        Dim objOutput As clsIndexEntry

        Try

            g_objTrace.SetContext(COMPONENT_NAME, THIS_FUNC, "")

            lngCount = 0

            '   Get the type of Project Item
            '   Only process those we want to
            blnOutput = True

            ' If the language is not supported then
            '   DON'T ECHO AN ERROR as it would pop-up for every project item !!
            '   This includes most C++ projects, .vdproj setup projects !!!
            '   Don't need to worry too much though because the format presently is compatabile


            '   Keep track of the current project
            g_CurrentProject = Project

            g_CurrentSolution = Project.DTE.Solution

            strName = DecodeProjectKind(Project.Kind)
            ' With Option Compare Text this Select Case matches kind names without regard to case.
            ' Any kind not listed is skipped.
            Select Case strName
                Case "VBProject" : blnOutput = True
                Case "CSharpProject" : blnOutput = True
                Case "JSharpProject" : blnOutput = True
                Case "WEBProject" : blnOutput = True
                Case "VBAProject"  '; {567B127F-6F76-11D0-9948-00C04FC2DE12}
                    blnOutput = True
                Case "VSAProject"  '; {185ED8D0-1C9B-11d2-8EC6-00C04F79DB49}
                    blnOutput = True

                '   SDE Projects do not include components
                Case "SDEVBProject"    ' {F18A0D60-3DF7-11D2-8ED3-00C04F79DB49} 
                    blnOutput = False
                Case "SDECSharpProject"    ' {F18A0D5E-3DF7-11D2-8ED3-00C04F79DB49}
                    blnOutput = False

                Case "Misc" : blnOutput = False
                Case "SolutionItems" : blnOutput = True
                Case "Unmodeled" : blnOutput = False
                Case "dVSAProject" : blnOutput = False
                Case "Enterprise project" : blnOutput = False
                Case "C++ project" : blnOutput = False
                Case "Setup project"
                    blnOutput = False
                Case Else : blnOutput = False
            End Select

            If blnOutput Then

                '   Initialise the exclude file
                If Project.ProjectItems Is Nothing Then
                    ' A project with no ProjectItems collection is skipped before its exclusion
                    ' file is read.
                    Exit Sub
                End If

                Try

                    '   If the user is using a VB/C# IDE then do not use 
                    '   the ExcludedFiles List ib the Macros IDE

                    If IsMacrosIDE() Then
                        Exit Try
                    End If

                    strExcludedFilesFolderFileName = ""
                    strExcludedFilesFolderFileName = Project.FullName
                    ' The exclusion list is read from a file beside the project file, named after
                    ' it with ".vsnetcodeprint" added.
                    strExcludedFilesFolderFileName &= ".vsnetcodeprint"

                    '   Clean the hashtables for the next project
                    m_ExcludedFiles.Clear()
                    m_ExcludedFolders.Clear()

                    If File.Exists(strExcludedFilesFolderFileName) Then

                        Dim srReader As StreamReader = New StreamReader(strExcludedFilesFolderFileName)

                        '   Parse the file for files and folders for the project
                        strProjectDirectory = getProjectDirectory(Project)
                        strProjectName = Project.Name
                        g_objTrace.LogTrace("Excluded Files and Folders file is '" & strExcludedFilesFolderFileName & "'")

                        '   Read the file
                        strText = srReader.ReadToEnd()

                        srReader.Close()
                        ' Splitting on CR and LF as separate characters, the empty entry
                        ' between the two characters of each CRLF is dropped.
                        strSplit = strText.Split(ControlChars.CrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries)

                        '   Parse each line in the string array
                        '       Split the line up into tokens using the Tab as the token

                        If strSplit.Length > 0 Then

                            For I = 0 To strSplit.Length - 1

                                '   Format of the string is
                                '       Type    Value   FullPath to Type and Value
                                '
                                strType = Before(strSplit(I), vbTab)
                                strValue = After(After(strSplit(I), vbTab), strProjectName)

                                '   Check if the entru in the file starts with a \
                                '   This can happen if the previous file was the project name
                                '       SampleProject       \Form1.vb

                                If strValue.StartsWith("\") Then
                                    ' Path.Combine returns the second path unchanged when it
                                    ' starts with a backslash, so the backslash is removed to keep
                                    ' the path under the project directory.
                                    strValue = After(strValue, "\")
                                End If

                                strValue = Path.Combine(strProjectDirectory, strValue)

                                '   Need to split the string into
                                '       The filename to be excluded
                                '       The FullPath of the Filename which will give us the Folder to exclude
                                If File.Exists(strValue) Then
                                    g_objTrace.LogTrace("File   to exclude : '" & strValue & "'")
                                    ' Hashtable.Add throws on a duplicate key. The general Catch
                                    ' below then shows a message, and the remaining lines are not
                                    ' read.
                                    m_ExcludedFiles.Add(strValue, strValue)
                                Else
                                    g_objTrace.LogTrace("Folder to exclude : '" & strValue & "'")
                                    m_ExcludedFolders.Add(strValue, strValue)
                                End If

                            Next

                        End If

                    End If

                Catch objFileNotFoundException
                    '   Do nothing if there is no .VSNETCodePrint File

                Catch ex

                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Read Error")

                End Try

                ' The total counts nested items, so it sets the range of the project progress
                ' meter.
                lngCount = getProjectItemCount(Project.ProjectItems, lngCount)

                m_fProgress.StartProgress(enProgressMeter.pmPROJECT, lngCount, Project.Name)

                ' The item counter restarts at 1 for each project.
                g_ProjectItemCount = 1

                If IsMacrosIDE() Then
                    g_objTrace.LogTrace("Output Project: " & Project.Name)
                Else
                    g_objTrace.LogTrace("Output Project: " & Project.FullName)
                End If

                ' A per-project index starts empty, so it lists this project's names only.
                If g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_PROJECT Then m_objIndex.Clear()
                OutputProjectItems(Project, Project.ProjectItems)

                '   Update the progress meter
                m_fProgress.EndProgress(enProgressMeter.pmPROJECT)

                If g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_PROJECT Then

                    '   Output the procedure index at the end of the project
                    '       Create an index of what is in the COllections and 
                    '       output it at the end of the project
                    '
                    '1]  Create index canvas
                    '2]  Set page header and footer for the canvas.

                    objOutput = New clsIndexEntry
                    ' The index canvas is added to the body after the project's items have been
                    ' output, so it prints at the end of the project.
                    m_RenderIndexCanvas = New S1RenderCanvas(m_PrintDocument)
                    SetPageHeaderFooter(m_RenderIndexCanvas, "|Index|", GetFooterText(), eHeaderFooterPageNumbering.HFPN_ePageNo, False, True)
                    m_PrintDocument.Body.Children.Add(m_RenderIndexCanvas)

                    With objOutput
                        .IndexList = m_objIndex.IndexList
                        .IndexCanvas = m_RenderIndexCanvas
                        .PagesBeforeThisIndex = 0
                        .ThisIndexPageCount = 0
                        .Name = "Project: " & Project.Name
                        .Key = Project.Name
                    End With

                    ' The index table is keyed by project name. For a second project with the same
                    ' name, its canvas is taken out of the document and only the first index is
                    ' kept. This also avoids SortedList.Add throwing on a duplicate key.
                    If m_IndexTable.Contains(objOutput.Key) Then
                        m_PrintDocument.Body.Children.Remove(m_RenderIndexCanvas)
                    Else
                        m_IndexTable.Add(objOutput.Key, objOutput)
                    End If

                End If

            End If

        Catch ex

            ShowError(ex, "")

        End Try

    End Sub

End Class
