' Option Compare Text makes "=" string comparisons here case-insensitive, so a MeasuringSystem of
' "CM" matches "cm" in ValidateMargins. The options form draws a live sample of printed code.
' UpdatePreview fills m_colSource with a fixed snippet for the language chosen in
' cboPreviewLanguage. It passes each line through g_objCodeProcessor onto a render canvas, then
' gives the generated document to the preview control. Marker lines in the snippet are never
' printed; they only set the element kind and divider for the next real line. Handlers for font,
' language and editor-font changes write into g_objOptions and then redraw the preview or font
' controls, and g_LoadingOptions stops all of this while the form is being filled.
Option Compare Text

Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

#Region "Global variables"
#End Region


    ''' <summary>
    ''' Rebuilds the whole preview from scratch on every call. The language comes from the combo's
    ''' selected item, not from the Language argument, and falls back to BASIC when nothing is
    ''' selected.
    ''' </summary>
    Private Sub UpdatePreview(Optional ByVal ForceRefresh As Boolean = False, Optional ByVal Language As enSupportedLanguages = enSupportedLanguages.BASIC)
        Dim strHTMLState As String = ""
        Dim objDocument As S1PrintPreviewControl.S1PrintDocument
        Dim lngItem As Long
        Dim inAttribute As Boolean
        Dim inHeader As Boolean
        Dim htmlParseStatus As HTMLParser.Parser.ParseStatus
        Dim pendingKind As EnvDTE.vsCMElement
        Dim CodeFragment As String
        Const Method_Name As String = "UpdatePreview"

        ' Returns while options are loading, so filling controls doesn't start a full render for
        ' each control that changes.
        If g_LoadingOptions = True Then Exit Sub

        Dim method As EnvDTE.vsCMElement

        Dim Lang As enSupportedLanguages = enSupportedLanguages.BASIC

        Dim objLanguage As clsMultipleValues
        objLanguage = CType(Me.cboPreviewLanguage.SelectedItem, clsMultipleValues)
        ' getID is a string, converted to Integer and then to the enum; this runs before the Try,
        ' so a non-numeric ID throws to the caller instead of reaching ShowError.
        If objLanguage IsNot Nothing Then Lang = CType(CType(objLanguage.getID, Integer), enSupportedLanguages)

        Try
            Dim parsingSelector As Parsing_State

            Cursor = Cursors.WaitCursor

            ' A new document is built on each refresh, and styles are loaded into it before the
            ' code processor prepares the printer on it.
            objDocument = New S1PrintPreviewControl.S1PrintDocument
            g_objOptions.LoadStyles(objDocument)

            ' Resets the shared line counter, so each redraw starts numbering from 1 instead of
            ' going on from the last preview.
            g_LineNumber = 1

            With Me.S1PrintPreviewControl
                g_objCodeProcessor.InitialisePrinter(objDocument)

                ' The preview is display-only: the navigation panel and all four toolbars are
                ' hidden.
                .ShowNavigationPanel = False
                .ToolBars.File.Visible = False
                .ToolBars.Page.Visible = False
                .ToolBars.Text.Visible = False
                .ToolBars.Navigation.Visible = False

                .ZoomMode = C1.Win.C1Preview.ZoomModeEnum.Custom

                ' Without this clear, each refresh would add the sample again after the previous
                ' one, because m_colSource belongs to the form.
                m_colSource.Clear()

                ' Lines starting with the literal markers '<namespace>, '<class> or '<function>
                ' are read by the loop below and never printed. This holds for every language,
                ' which is why the C#/J# samples use the same markers.
                If Lang = enSupportedLanguages.BASIC Then

                    With Me.m_colSource
                        .Add("Option Strict On")
                        .Add("Imports System.Web.Mail")
                        .Add("Imports System.ServiceProcess")
                        .Add("")
                        .Add("'THIS CODE AND INFORMATION IS PROVIDED ""AS IS"" WITHOUT WARRANTY OF ANY KIND")
                        .Add("'")
                        .Add("'This code preview has been formatted using the all the attributes that you ")
                        .Add("'except the VB.NET's formatting attributes that you have set for Visual Basic Code editor")
                        .Add("'")
                        .Add("'<namespace>")
                        .Add("Namespace HumanBeings")
                        .Add("  ' This class defines a Person")
                        .Add("'<class>")
                        .Add("  Public Class Person")
                        .Add("    Public Const Title As String = ""Mr. """)
                        .Add("")
                        .Add("    Public FirstName As String")
                        .Add("    ' Returns First & Second name combined")
                        .Add("'<function>")
                        .Add("    Private Function CompleteName() As String")
                        .Add("      CompleteName = FirstName & "" "" & LastName")
                        .Add("    End Function")
                        .Add("  End Class")
                        .Add("")
                        .Add("End Namespace  ")
                        ' No real line follows this last marker, so it only changes pendingKind
                        ' and DrawDivider before the loop ends; nothing is printed for it.
                        .Add("'<class>")
                    End With

                ElseIf Lang = enSupportedLanguages.CSHARP Then

                    ' The C# and J# samples are the same text; only the output call and indent
                    ' size differ.
                    With Me.m_colSource
                        .Add("'<namespace>")
                        .Add("namespace WorkerThread {")
                        .Add("  // Declare the collection:")
                        .Add("'<class>")
                        .Add("  public class MyCollection {")
                        .Add("    int[] items;")
                        .Add("          ")
                        .Add("'<function>")
                        .Add("    public int MyCollection() {")
                        .Add("      items = new int[5] {12, 44, 33, 2, 50};")
                        .Add("      return(1);")
                        .Add("    }")
                        .Add("            ")
                        .Add("'<function>")
                        .Add("    public MyEnumerator GetEnumerator() {")
                        .Add("      return new MyEnumerator(this);")
                        .Add("    }")
                        .Add("  }")
                        .Add("}")
                    End With
                ElseIf Lang = enSupportedLanguages.JSHARP Then

                    With Me.m_colSource
                        .Add("'<namespace>")
                        .Add("namespace WorkerThread {")
                        .Add("  // Declare the collection:")
                        .Add("'<class>")
                        .Add("  public class MyCollection {")
                        .Add("    int[] items;")
                        .Add("          ")
                        .Add("'<function>")
                        .Add("    public int MyCollection() {")
                        .Add("      items = new int[5] {12, 44, 33, 2, 50};")
                        .Add("      return(1);")
                        .Add("    }")
                        .Add("            ")
                        .Add("'<function>")
                        .Add("    public MyEnumerator GetEnumerator() {")
                        .Add("      return new MyEnumerator(this);")
                        .Add("    }")
                        .Add("  }")
                        .Add("}")
                    End With
                ElseIf Lang = enSupportedLanguages.HTML Then

                    With Me.m_colSource
                        ' The HTML sample has no marker lines, so every entry goes straight to
                        ' OutputHTML.
                        .Add("<%@ Page Language=""vb"" AutoEventWireup=""false"" " & vbTab & "src=""cs3-19.aspx.vb"" Inherits=""WebControlTable""%>")
                        .Add("<HTML>")
                        .Add("  <TITLE>An Example HTML </Title>")
                        .Add("  <BODY>")
                        .Add("")
                        .Add("    <h4>Cell that spans two columns:</h4>")
                        .Add("    <table border=""1"">")
                        .Add("      <tr>")
                        .Add("        <th>Name</th>")
                        .Add("        <th colspan=""2"">Telephone</th>")
                        .Add("      </tr>")
                        .Add("      <tr>")
                        .Add("        <td>Bill Gates</td>")
                        .Add("        <td>555 77 854</td>")
                        .Add("        <td>555 77 855</td>")
                        .Add("      </tr>")
                        .Add("    </table>")
                        .Add("")
                        .Add("    <h4>Cell that spans two rows:</h4>")
                        .Add("    <table border=""1"">")
                        .Add("      <tr>")
                        .Add("        <th>First Name:</th>")
                        .Add("        <td>Bill Gates</td>")
                        .Add("      </tr>")
                        .Add("      <tr>")
                        .Add("        <th rowspan=""2"">Telephone:</th>")
                        .Add("        <td>555 77 854</td>")
                        .Add("      </tr>")
                        .Add("      <tr>")
                        .Add("        <td>555 77 855</td>")
                        .Add("      </tr>")
                        .Add("    </table>")
                        .Add("")
                        .Add("    <p>")
                        .Add("      <asp:Table id=tblDisplayWindow runat=""server""> </asp:Table>")
                        .Add("    </p>")
                        .Add("")
                        .Add("  </BODY>")
                        .Add("</HTML>")
                    End With
                ElseIf Lang = enSupportedLanguages.CSS Then

                    With Me.m_colSource
                        ' The CSS sample also has no markers; every line goes to
                        ' OutputCSSStatement with the same parsingSelector variable.
                        .Add("/*")
                        .Add(" ********************************************")
                        .Add(" *  Multiline comments                      *")
                        .Add(" ********************************************")
                        .Add("*/")

                        .Add("H6 { /*Heading level 6 */")
                        .Add(vbTab & "font-size: 1.0em; ")
                        .Add(vbTab & "font-weight: normal; ")
                        .Add(vbTab & "font-style: italic; ")
                        .Add("}")
                        .Add("")
                        .Add("OL LI { ")
                        .Add(vbTab & "margin-top: 10pt; ")
                        .Add("}")
                        .Add("")
                        .Add("PRE {")
                        .Add(vbTab & "background-color: #FFFEF8; " & "/* End of line comment */")
                        .Add(vbTab & "border-style: solid;")
                        .Add(vbTab & "border-width: 1px;")
                        .Add(vbTab & "border-color: #C0C0C0;")
                        .Add(vbTab & "font-family: Courier New, monospace;")
                        .Add("}")
                        .Add("")
                        .Add(".BreakingChange { ")
                        .Add(vbTab & "list-style-type: circle; ")
                        .Add("}")
                        .Add("")
                        .Add(".FooterBar { ")
                        .Add(vbTab & "padding: 5px; ")
                        .Add(vbTab & "background-color: #336699; ")
                        .Add(vbTab & "color: #D9E3ED; ")
                        .Add("}")
                        .Add("")
                        .Add(".FooterBar A { ")
                        .Add(vbTab & "color: white;")
                        .Add(vbTab & "font-weight: bold; ")
                        .Add("}")
                        .Add("")
                        .Add(".Indent {")
                        .Add(vbTab & "margin-left: 16px;")
                        .Add(vbTab & "margin-right: 16px;")
                        .Add("}")
                        .Add("")
                        .Add(".Spacer {")
                        .Add(vbTab & "background-image: url('Images/ContentBG.gif');")
                        .Add(vbTab & "background-color: White;")
                        .Add(vbTab & "background-repeat: repeat-y;")
                        .Add("}")
                    End With

                End If

                ' create canvas and source code renderers
                Dim canvas As New S1PrintPreviewControl.S1RenderCanvas(objDocument)

                ' The source-code renderer draws into the canvas, and its IndentSize is set from
                ' the options of the selected language.
                Dim s As New S1PrintPreviewControl.S1RenderSourceCode(canvas, objDocument)

                If Lang = enSupportedLanguages.BASIC Then
                    s.IndentSize = g_objOptions.BasicIndentSize
                    ' BASIC passes one value and C#/J# pass two; HTML and CSS don't make this
                    ' call.
                    g_objCodeProcessor.SetFakeMembersForOptionsPreview(New Integer() {20})
                ElseIf Lang = enSupportedLanguages.CSHARP Then
                    s.IndentSize = g_objOptions.CSharpIndentSize
                    g_objCodeProcessor.SetFakeMembersForOptionsPreview(New Integer() {9, 15})
                ElseIf Lang = enSupportedLanguages.JSHARP Then
                    s.IndentSize = g_objOptions.JSharpIndentSize
                    g_objCodeProcessor.SetFakeMembersForOptionsPreview(New Integer() {9, 15})
                ElseIf Lang = enSupportedLanguages.HTML Then
                    s.IndentSize = g_objOptions.HTMLIndentSize
                ElseIf Lang = enSupportedLanguages.CSS Then
                    s.IndentSize = g_objOptions.CSSIndentSize
                End If

                ' Runs after the indent size and fake members are set and before the
                ' header/footer, binding the processor to this document, the preview control, the
                ' canvas and the renderer.
                g_objCodeProcessor.Initialise(objDocument, Me.S1PrintPreviewControl, canvas, s)

                ' Both strings have three pipe-separated parts, and both use the PAGE_HEADER
                ' style.
                canvas.SetPageHeaderFooter("Sample Page Header||" & "Page 1", "Sample Page Footer|(c) 1990-2010 BELVENEX LIMITED|", g_objOptions.Style(enSTYLES.PAGE_HEADER, False), 0, False, True)

                ' CSS parsing starts in the selector state before the first line.
                parsingSelector = Parsing_State.Parsing_selector

                ' Index is the line number passed to the output methods. It goes up for marker
                ' lines too, so printed numbers skip over markers.
                Dim Index As Integer = 1

                ' Starting at class means the first real line takes the class kind: in the BASIC
                ' sample, "Option Strict On" is output as a class element.
                pendingKind = EnvDTE.vsCMElement.vsCMElementClass

                ' Readies the renderer's first line before any statement is output.
                s.PreparetNextLine()

                Dim i As Integer
                ' The outer loop runs exactly once.
                For i = 1 To 1
                    For lngItem = 1 To m_colSource.Count
                        CodeFragment = CStr(m_colSource(lngItem))

                        ' StartsWith here is a method call, not affected by Option Compare Text,
                        ' so markers must match in case. Each marker sets inHeader, records the
                        ' kind for the next line, and asks for a divider only when that divider's
                        ' kind is DIVIDER_LINE.
                        If CodeFragment.StartsWith("'<namespace>") Then
                            ' Namespace
                            inHeader = True
                            pendingKind = EnvDTE.vsCMElement.vsCMElementNamespace
                            ' Any kind other than DIVIDER_LINE leaves DrawDivider unchanged.
                            Select Case g_objOptions.Dividers(enDividers.NAMESPACES).Kind
                                Case enDividerKind.DIVIDER_LINE
                                    g_objCodeProcessor.DrawDivider = enDividers.NAMESPACES
                            End Select
                        ElseIf CodeFragment.StartsWith("'<class>") Then
                            ' div for Class / Modules vsCMElementClass 

                            inHeader = True

                            pendingKind = EnvDTE.vsCMElement.vsCMElementClass

                            'drawdivider
                            Select Case g_objOptions.Dividers(enDividers.CLASS_MODULES).Kind
                                Case Is = enDividerKind.DIVIDER_LINE
                                    g_objCodeProcessor.DrawDivider = enDividers.CLASS_MODULES
                            End Select

                        ElseIf CodeFragment.StartsWith("'<function>") Then
                            ' div for Procedures

                            If (g_objOptions.LineNumbers.Reset And g_objOptions.LineNumbers.ResetOn = enResetLineNumber.RESET_LINE_NUMBER_START_OF_PROCEDURE) Then
                                ' When reset on procedure start is set, Index becomes 1 here and
                                ' then 2 at the end of this pass. So in the BASIC sample "Private
                                ' Function CompleteName() As String" is output with Index 2.
                                Index = 1
                            End If
                            inHeader = True
                            pendingKind = EnvDTE.vsCMElement.vsCMElementFunction

                            Select Case g_objOptions.Dividers(enDividers.PROCEDURES).Kind

                                Case Is = enDividerKind.DIVIDER_LINE
                                    g_objCodeProcessor.DrawDivider = enDividers.PROCEDURES

                            End Select

                        Else
                            ' The pending kind goes to the first non-marker line only and is then
                            ' dropped to Other. After '<function>', the function header line gets
                            ' vsCMElementFunction and "CompleteName = FirstName ..." gets
                            ' vsCMElementOther.
                            If pendingKind = EnvDTE.vsCMElement.vsCMElementNamespace Or pendingKind = EnvDTE.vsCMElement.vsCMElementClass Or pendingKind = EnvDTE.vsCMElement.vsCMElementFunction Then
                                method = pendingKind
                                pendingKind = EnvDTE.vsCMElement.vsCMElementOther
                            Else
                                method = EnvDTE.vsCMElement.vsCMElementOther
                            End If

                            If Lang = enSupportedLanguages.BASIC Then
                                ' The statement text is passed twice; both arguments get the same
                                ' fragment.
                                g_objCodeProcessor.OutputStatementBasic(Index, CodeFragment, method, CodeFragment, inHeader, False, False)
                                ' Setting DrawDivider back to MIN after each output limits a
                                ' requested divider to the line right after its marker.
                                g_objCodeProcessor.DrawDivider = enDividers.MIN
                                s.IndentSize = g_objOptions.BasicIndentSize
                                inHeader = False
                            ElseIf Lang = enSupportedLanguages.CSHARP Then
                                ' inAttribute is passed on every C# line but is never assigned in
                                ' this method.
                                g_objCodeProcessor.OutputStatementSharp(enSupportedLanguages.CSHARP, Index, CodeFragment, method, CodeFragment, inHeader, inAttribute, False, False)
                                g_objCodeProcessor.DrawDivider = enDividers.MIN

                                inHeader = False

                            ElseIf Lang = enSupportedLanguages.JSHARP Then
                                g_objCodeProcessor.OutputStatementSharp(enSupportedLanguages.JSHARP, Index, CodeFragment, method, CodeFragment, inHeader, inAttribute, False, False)
                                g_objCodeProcessor.DrawDivider = enDividers.MIN
                                s.IndentSize = g_objOptions.JSharpIndentSize
                                inHeader = False

                            ElseIf Lang = enSupportedLanguages.HTML Then
                                ' The same htmlParseStatus and strHTMLState variables are used for
                                ' every line, so any state the processor leaves in them carries
                                ' into the next line.
                                g_objCodeProcessor.OutputHTML(CodeFragment, htmlParseStatus, strHTMLState, False)
                                s.IndentSize = g_objOptions.HTMLIndentSize
                                g_objCodeProcessor.DrawDivider = enDividers.MIN
                                inHeader = False

                            ElseIf Lang = enSupportedLanguages.CSS Then
                                ' Passes the shared Index and parsingSelector; the divider reset
                                ' that follows runs even though the CSS sample has no markers.
                                g_objCodeProcessor.OutputCSSStatement(enSupportedLanguages.CSS, Index, CodeFragment, parsingSelector)
                                g_objCodeProcessor.DrawDivider = enDividers.MIN
                                s.IndentSize = g_objOptions.CSSIndentSize
                                inHeader = False
                            End If

                        End If

                        ' Runs for marker and real lines alike. In the C# sample, the first real
                        ' line "namespace WorkerThread {" is item 2 and so prints with Index 2.
                        Index += 1
                    Next
                Next

                ' Writes out any text the renderer still holds before the canvas is added to the
                ' document.
                s.Flush()

                ' add canvas to document, generate report, show on preview
                objDocument.Body.Children.Add(canvas)

                ' Generate must follow adding the canvas to the body, or the rendered code would
                ' be missing from the document given to the preview control.
                objDocument.Generate()
                .Document = objDocument

            End With

            Cursor = Cursors.Default


        Catch ex As Exception
            ' On failure the error is reported with this method's name.
            ShowError(ex, Method_Name)
        End Try

        Exit Sub

    End Sub

    ''' <summary>
    ''' Each margin below its numeric control's Minimum or above its Maximum is replaced by a
    ''' default: 2 when the system is "cm", else 0.5. For example, a top margin larger than
    ''' txtTopMargin.Maximum in a "cm" layout becomes 2. IIf evaluates both values and returns
    ''' Object, hence the cast to Decimal.
    ''' </summary>
    Private Sub ValidateMargins()
        If g_objOptions.PageLayout.Margins.Top < CType(txtTopMargin.Minimum, Decimal) Or g_objOptions.PageLayout.Margins.Top > txtTopMargin.Maximum Then
            ' Margins inside the range are left unchanged; only one side is corrected by each
            ' check.
            g_objOptions.PageLayout.Margins.Top = CType(IIf(g_objOptions.PageLayout.Margins.MeasuringSystem = "cm", 2, 0.5), Decimal)
        End If
        If g_objOptions.PageLayout.Margins.Bottom < CType(txtBottomMargin.Minimum, Decimal) Or g_objOptions.PageLayout.Margins.Bottom > txtBottomMargin.Maximum Then
            g_objOptions.PageLayout.Margins.Bottom = CType(IIf(g_objOptions.PageLayout.Margins.MeasuringSystem = "cm", 2, 0.5), Decimal)
        End If
        If g_objOptions.PageLayout.Margins.Left < CType(txtLeftMargin.Minimum, Decimal) Or g_objOptions.PageLayout.Margins.Left > txtLeftMargin.Maximum Then
            g_objOptions.PageLayout.Margins.Left = CType(IIf(g_objOptions.PageLayout.Margins.MeasuringSystem = "cm", 2, 0.5), Decimal)
        End If
        If g_objOptions.PageLayout.Margins.Right < CType(txtRightMargin.Minimum, Decimal) Or g_objOptions.PageLayout.Margins.Right > txtRightMargin.Maximum Then
            g_objOptions.PageLayout.Margins.Right = CType(IIf(g_objOptions.PageLayout.Margins.MeasuringSystem = "cm", 2, 0.5), Decimal)
        End If
    End Sub

    ''' <summary>
    ''' Saves the checkbox into the options and keeps the form disabled with a wait cursor while
    ''' fonts are reloaded. Unchecking reloads the editor's fonts and colours and saves options
    ''' right away; checking only records the flag.
    ''' </summary>
    Private Sub cmdCopyIDEEditorFonts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyIDEEditorFonts.Click
        If g_LoadingOptions = True Then Exit Sub

        g_objOptions.General.UseEditorFonts = Me.chkUseEditorFonts.Checked

        Cursor = Cursors.WaitCursor
        Enabled = False

        If Me.chkUseEditorFonts.Checked = False Then
            ' if user unchecks it reset it with current fonts and options
            g_objOptions.LoadEditorFontsAndColors()

            g_objOptions.SaveOptions()
        End If

        ' Items(0) requires lstFontFor to hold at least one entry, even though this value is only
        ' used when exactly one item is selected.
        Dim objFontFor As clsMultipleValues = CType(Me.lstFontFor.Items(0), clsMultipleValues)
        ' Font controls are refreshed only when exactly one font entry is selected; with none or
        ' several, they are left as they are.
        If Me.lstFontFor.SelectedItems.Count = 1 Then
            objFontFor = CType(Me.lstFontFor.SelectedItem, clsMultipleValues)

            ShowFontsFor(objFontFor.getID, True)
        End If

        Enabled = True
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The bold setting is written to every selected font entry, so one click can change several
    ''' fonts, and then the preview is redrawn once.
    ''' </summary>
    Private Sub chkFontBold_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFontBold.CheckedChanged

        Const Method_Name As String = "chkFontBold_CheckedChanged"

        Try
            If g_LoadingOptions = True Then Exit Sub

            Dim objFontFor As clsMultipleValues
            Dim objFont As clsFont

            For Each objFontFor In Me.lstFontFor.SelectedItems

                ' Fonts is indexed by the entry's string ID.
                objFont = g_objOptions.Fonts(objFontFor.getID)
                objFont.Bold = Me.chkFontBold.Checked

            Next

            UpdatePreview()

        Catch ex As Exception
            ShowError(ex, Method_Name)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the chosen language as the preview language in the options and redraws. With no
    ''' selected item, getID throws, and the error is shown through ShowError.
    ''' </summary>
    Private Sub cboPreviewLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPreviewLanguage.SelectedIndexChanged

        Const Method_Name As String = "cboPreviewLanguage_SelectedIndexChanged"

        Try
            Dim objLanguage As clsMultipleValues
            objLanguage = CType(Me.cboPreviewLanguage.SelectedItem, clsMultipleValues)

            Dim intLanguage As enSupportedLanguages

            intLanguage = CType(CType(objLanguage.getID, Integer), enSupportedLanguages)

            g_objOptions.General.PreviewLanguage = intLanguage

            ' The loading check lives inside UpdatePreview, so changes made while loading still
            ' reach PreviewLanguage but don't redraw.
            UpdatePreview(, intLanguage)

        Catch ex As Exception
            ShowError(ex, Method_Name)
        End Try

    End Sub

#Region "Multiple Selection Combos"
    ''' <summary>
    ''' Item type for the font list and language combo. ToString returns Name, so the controls show
    ''' the name, while callers read getID and convert it.
    ''' </summary>
    Private Class clsMultipleValues
        Private ID As String
        Private Name As String

        Public Sub New(ByVal Name As String, ByVal id As String)
            Me.Name = Name
            Me.ID = id
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
        Friend ReadOnly Property getID() As String
            Get
                Return ID
            End Get
        End Property

    End Class
#End Region

    Private Sub frmOptions_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Loads the form's control texts through g_objMessages, keyed by this form's Name, once
        ' the form is first shown.
        g_objMessages.LoadFormControls(Me.Name, Me, True)
    End Sub

End Class
