' Builds an optional cover page for a printout. CreateCoversheet first gives the output canvas its
' own page layout with no header or footer, plus a page break after it. When the cover-sheet
' option names a .txt or .rtf file whose name does not begin with http:, it loads that file into
' an off-screen RichTextBox. rtfReplace then fills the fixed angle-bracket placeholders for the
' solution, project, date and time, and rtfReplaceEnvironmentVariables expands %NAME% tokens. The
' resulting RTF is added to the canvas as one rich-text block. The shared printing-mode global is
' set to cover-sheet mode at the start and is switched to source-code mode only after that block
' is added.
Option Compare Text

Imports System.Windows.Forms

Public Class clsCoversheet

    ''' <summary>
    ''' Name handed to the trace context; it differs from the class name, so trace output shows
    ''' clsOutputCoversheet.
    ''' </summary>
    Private COMPONENT_NAME As String = "clsOutputCoversheet"
    Private Const BaseFont As String = "Trebuchet MS"

    ''' <summary>
    ''' Replaces every occurrence by calling Find, which searches the whole text and selects the
    ''' match, and then overwriting the selection; the loop ends when Find returns -1. myStart
    ''' starts at 1 only so that the loop body runs at least once.
    ''' </summary>
    Private Sub rtfReplace(ByRef ctrl As RichTextBox, ByVal FindString As String, ByVal ReplaceString As String)

        Dim myStart As Integer = 1
        Do While myStart >= 0
            myStart = ctrl.Find(FindString)
            If myStart >= 0 Then
                ctrl.SelectedText = ReplaceString
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Expands each %NAME% pair in place: the text between two percent signs is looked up with
    ''' Environ, and the whole span, delimiters included, is replaced by the value. After a
    ''' replacement EnvStartPos stays where it was, so scanning resumes at the start of the inserted
    ''' value. The loop ends when no further % is found or an opening % has no partner.
    ''' </summary>
    Friend Sub rtfReplaceEnvironmentVariables(ByRef ctrl As RichTextBox)

        Dim EnvPosStart As Integer
        Dim EnvPosStop As Integer
        Dim EnvStartPos As Integer
        Dim EnvVarTocheck As String = ""
        Dim EnvVarContent As String = ""
        Dim keepgoing As Boolean = True

        EnvStartPos = 0

        Do While keepgoing
            EnvPosStart = ctrl.Find("%", EnvStartPos, RichTextBoxFinds.None)
            If EnvPosStart >= 0 Then
                EnvStartPos = EnvPosStart
                ' The closing % is searched from the character after the opening one, so any hit
                ' is at least 1 and the test below only rejects the -1 not-found result.
                EnvPosStop = ctrl.Find("%", EnvPosStart + 1, RichTextBoxFinds.None)
                If EnvPosStop > 0 Then
                    ' Adjacent %% gives an empty name: it is not looked up, and the start moves
                    ' one past the first %, so the second % becomes the next opening delimiter.
                    If EnvPosStop > EnvPosStart + 1 Then
                        ' Example: in 'a %X% b' the delimiters are at 2 and 4, so the name is
                        ' start 3, length 1 ('X'), and the span replaced next is start 2, length 3
                        ' ('%X%').
                        ctrl.SelectionStart = EnvPosStart + 1
                        ctrl.SelectionLength = EnvPosStop - EnvPosStart - 1
                        EnvVarTocheck = ctrl.SelectedText

                        ctrl.SelectionStart = EnvPosStart
                        ctrl.SelectionLength = EnvPosStop - EnvPosStart + 1
                        EnvVarContent = Environ(EnvVarTocheck)
                        If EnvVarContent IsNot Nothing Then
                            ctrl.SelectedText = EnvVarContent
                        Else
                            ' Unknown name: the text is left as it is and scanning resumes one
                            ' past the opening %, so its closing % is tried as a new opening
                            ' delimiter.
                            EnvStartPos = EnvStartPos + 1
                        End If
                    Else
                        EnvStartPos = EnvStartPos + 1
                    End If
                Else
                    keepgoing = False
                End If

            Else
                keepgoing = False
            End If
        Loop

    End Sub

    Public Sub CreateCoversheet(ByVal objPrintDocument As S1PrintPreviewControl.S1PrintDocument, ByRef OutputCanvas As S1PrintPreviewControl.S1RenderCanvas)

        Dim ProcName As String = ""
        Dim CoversheetSourceFile As String = ""
        Dim CoverSheetLines As String = ""
        Dim rtfdoc As New System.Windows.Forms.RichTextBox
        Dim myObjRenderRichText As C1.C1Preview.RenderRichText = Nothing

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "CreateCoversheet")

            g_SomeOutputGenerated = True

            ' The canvas gets a nested new-page layout change with an empty header and footer, and
            ' it takes its page settings from objPrintDocument, so the cover page uses the
            ' document's paper setup.
            Dim myObjPageLayout As C1.C1Preview.PageLayout = New C1.C1Preview.PageLayout()
            myObjPageLayout.PageHeader = New C1.C1Preview.RenderEmpty()
            myObjPageLayout.PageFooter = New C1.C1Preview.RenderEmpty()

            Dim myObjLayoutChange As C1.C1Preview.LayoutChangeNewPage = New C1.C1Preview.LayoutChangeNewPage(myObjPageLayout)
            OutputCanvas.LayoutChangeBefore = myObjLayoutChange
            myObjLayoutChange.Nested = True
            myObjLayoutChange.PageLayout = New C1.C1Preview.PageLayout
            myObjLayoutChange.PageLayout.PageSettings = objPrintDocument.PageLayout.PageSettings
            myObjLayoutChange.PageLayout.PageFooter = New C1.C1Preview.RenderEmpty
            myObjLayoutChange.PageLayout.PageHeader = New C1.C1Preview.RenderEmpty
            ' No break before the canvas but a page break after it, so whatever is rendered next
            ' starts on a fresh page.
            OutputCanvas.BreakBefore = C1.C1Preview.BreakEnum.None
            OutputCanvas.BreakAfter = C1.C1Preview.BreakEnum.Page
            g_CurrentPrintingMode = enPrinting.PRINTING_COVERSHEET


            If g_objOptions.General.PrintCoversheet Then
                If Trim(g_objOptions.General.CoverSheetFileName) <> "" Then
                    If Not StartsWith(g_objOptions.General.CoverSheetFileName, "http:") Then
                        Try
                            ' The file is read whole on channel 1, and the channel is closed in
                            ' Finally even if the read throws; an open or read failure lands in
                            ' the message-box Catch below.
                            FileOpen(1, g_objOptions.General.CoverSheetFileName, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                            Try
                                CoverSheetLines = InputString(1, CInt(FileLen(g_objOptions.General.CoverSheetFileName)))
                            Finally
                                FileClose(1)
                            End Try

                            Dim templine As String = ""

                            ' The extension check ignores case: .txt is loaded as plain text and
                            ' .rtf as rich text. Any other extension only shows a message, and
                            ' processing goes on with the empty control.
                            If g_objOptions.General.CoverSheetFileName.EndsWith(".txt", StringComparison.OrdinalIgnoreCase) Then
                                rtfdoc.LoadFile(g_objOptions.General.CoverSheetFileName, RichTextBoxStreamType.PlainText)
                            ElseIf g_objOptions.General.CoverSheetFileName.EndsWith(".rtf", StringComparison.OrdinalIgnoreCase) Then
                                rtfdoc.LoadFile(g_objOptions.General.CoverSheetFileName, RichTextBoxStreamType.RichText)
                            Else
                                MsgBox("Failure to render the Coversheet. " & vbCrLf & vbCrLf & "File '" & g_objOptions.General.CoverSheetFileName & "' must have .txt or .rtf extension.", _
                                       (vbExclamation + vbOKOnly + vbMsgBoxSetForeground), vbNullString)
                            End If


                            ' The solution and project placeholders sit in their own Try with an
                            ' empty Catch. If reading the current solution or project throws, the
                            ' rest of this group is skipped silently and the date placeholders are
                            ' still filled.
                            Try
                                rtfReplace(rtfdoc, "<Solution Name>", System.IO.Path.GetFileName(g_CurrentSolution.FullName))
                                rtfReplace(rtfdoc, "<Project Name>", g_CurrentProject.Name)
                                rtfReplace(rtfdoc, "<Project Long Filename>", g_CurrentProject.FullName)
                                rtfReplace(rtfdoc, "<Project Short FileName>", System.IO.Path.GetFileName(g_CurrentProject.FullName))
                            Catch
                            End Try
                            rtfReplace(rtfdoc, "<General Date>", FormatDateTime(Now, DateFormat.GeneralDate))
                            rtfReplace(rtfdoc, "<Long Date>", FormatDateTime(Now, DateFormat.LongDate))
                            rtfReplace(rtfdoc, "<Short Date>", FormatDateTime(Now, DateFormat.ShortDate))
                            rtfReplace(rtfdoc, "<Long Time>", FormatDateTime(Now, DateFormat.LongTime))
                            rtfReplace(rtfdoc, "<Short Time>", FormatDateTime(Now, DateFormat.ShortTime))
                            rtfReplace(rtfdoc, "<Today>", Now.ToString)

                            ' Environment variables are expanded after the fixed placeholders, so
                            ' %NAME% text that arrives inside a substituted value is expanded too.
                            rtfReplaceEnvironmentVariables(rtfdoc)

                            ' The block is built from the control's Rtf, which also holds
                            ' plain-text input in RTF form.
                            myObjRenderRichText = New C1.C1Preview.RenderRichText(rtfdoc.Rtf)
                            OutputCanvas.Children.Add(myObjRenderRichText)

                            'Beyond this point, we shouldn't be parsing/returning anything else
                            'onto the coversheet
                            g_CurrentPrintingMode = enPrinting.PRINTING_SOURCE_CODE

                        Catch ex As Exception
                            MsgBox("Failure to render the Coversheet. " & vbCrLf & vbCrLf & "File '" & g_objOptions.General.CoverSheetFileName & "', Error = " & ex.ToString, _
                                   (vbExclamation + vbOKOnly + vbMsgBoxSetForeground), vbNullString)
                        End Try
                    End If


                End If
            End If

        Catch ex As Exception
            ShowError(ex, ProcName)
        End Try

    End Sub

End Class
