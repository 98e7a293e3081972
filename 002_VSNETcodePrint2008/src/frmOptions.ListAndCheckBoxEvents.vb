' Copies edits made on the options form's list, combo and check box controls into the shared
' g_objOptions settings, and redraws the preview through UpdatePreview where a change alters the
' printed look. Each selection and check handler first tests g_LoadingOptions, so filling the
' controls while options load neither writes values back nor re-renders. Font and divider handlers
' apply a value to every entry selected in lstFontFor or lstDividerFor. The font handlers then
' carry that value to fonts keyed in m_FontKeys that are not individually set. Two owner-draw
' handlers paint a sample line for each thickness item, and Option Compare Text makes string
' comparisons in this file case-insensitive.
Option Compare Text

Imports S1PrintPreviewControl.S1PrintPreviewControl
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so handlers in any part of the partial class can attach to its events
    ''' through Handles clauses.
    ''' </summary>
    Public WithEvents chkPrintLineNumbers As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Saves the selected item's text as the bitmap file extension; unlike the line and font
    ''' handlers it does not call UpdatePreview.
    ''' </summary>
    Private Sub cboBmFileExtensions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBmFileExtensions.SelectedIndexChanged
        If g_LoadingOptions = False Then
            g_objOptions.Bitmaps.FileExtension = Me.cboBmFileExtensions.SelectedItem.ToString
        End If
    End Sub

    ''' <summary>
    ''' Owner-draws one entry of the divider thickness list as an outlined box with a horizontal
    ''' sample line in the current divider color.
    ''' </summary>
    Private Sub cboDividerLines_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboDividerLines.DrawItem
        'ensures that we get a valid index and not an enumerated constant
        'corresponding to the selected item

        If e.Index = -1 Then
            Exit Sub
        End If

        'Draw the line to the control with the correct color and size
        Dim l_ItemBounds As System.Drawing.Rectangle = e.Bounds
        Dim l_LineBounds As System.Drawing.Rectangle = l_ItemBounds
        ' The pen is half the item's value, so an item of 4 draws a 2-pixel line and an item of 3
        ' draws 1.5 pixels; cboLines_DrawItem uses the full value instead.
        Dim l_Thickness As Single = CSng(cboDividerLines.Items(e.Index) / 2)
        Dim l_CheckPen = New Pen(Color.Gray)
        ' The color is read from clrDividerLine at paint time, so the samples only show a new
        ' color once the list repaints.
        Dim l_DrawPen = New Pen(clrDividerLine.Color, l_Thickness)

        'find the X point to draw from and to
        Dim l_ItemBoundsLeftX As Single = l_ItemBounds.X + 5
        Dim l_ItemBoundsRightX As Single = l_ItemBounds.X + l_ItemBounds.Width - 5

        'find the Y point to draw from and to
        Dim l_ItemBoundsLeftY As Single = CSng(l_ItemBounds.Y + l_ItemBounds.Height / 2)
        Dim l_ItemBoundsRightY As Single = l_ItemBoundsLeftY

        'first make the box smaller for our purposes
        l_LineBounds.Inflate(-2, -2)

        'outline the rectangles for both the name and the lines
        If CBool(e.State And DrawItemState.Selected) Then
            ' Selected items get a gray outline, and unselected ones are outlined in white, which
            ' paints over a gray outline left from an earlier selection.
            e.Graphics.DrawRectangle(l_CheckPen, l_LineBounds)
        Else
            e.Graphics.DrawRectangle(Pens.White, l_LineBounds)
        End If

        ' Together with the earlier Inflate(-2, -2), this shrinks the box by 6 pixels on each
        ' side; an item at (0,0) sized 100 by 20 ends as (6,6) sized 88 by 8, so the line runs
        ' from x 6 to 94 at y 10.
        l_LineBounds.Inflate(-4, -4)

        'draw the line horizontally across centered in the item
        'first find the X point to draw from and to
        l_ItemBoundsLeftX = l_LineBounds.X
        l_ItemBoundsRightX = l_LineBounds.X + l_LineBounds.Width

        'find the Y point to draw from and to
        l_ItemBoundsLeftY = CSng(l_LineBounds.Y + l_LineBounds.Height / 2)
        l_ItemBoundsRightY = l_ItemBoundsLeftY

        'draw the line
        e.Graphics.DrawLine(l_DrawPen, l_ItemBoundsLeftX, l_ItemBoundsLeftY, l_ItemBoundsRightX, l_ItemBoundsRightY)

        e.DrawFocusRectangle()

        ' Both pens are created for each item, so they are released after each paint; Pens.White
        ' is a shared system pen and is not disposed.
        l_CheckPen.Dispose()
        l_DrawPen.Dispose()

    End Sub

    ''' <summary>
    ''' Sets the chosen thickness on every divider selected in lstDividerFor, so several dividers
    ''' can change at once; a failed conversion of the item text or ID is reported through ShowError
    ''' with an empty key.
    ''' </summary>
    Private Sub cboDividerLines_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDividerLines.SelectedIndexChanged
        Dim strKey As String = ""

        Try
            If g_LoadingOptions = False Then
                Dim objItem As clsMultipleValues

                For Each objItem In Me.lstDividerFor.SelectedItems
                    g_objOptions.Dividers(CInt(objItem.getID)).Line.Thickness = CShort(Me.cboDividerLines.SelectedItem.ToString)
                Next objItem

                ' m_LoadingDivider is tested separately so the preview is not redrawn while a
                ' divider's own settings are being shown in the controls.
                If m_LoadingDivider = False Then
                    UpdatePreview(False, enSupportedLanguages.BASIC)
                End If
            End If

        Catch ex As Exception
            ShowError(ex, strKey)
        End Try
    End Sub

    Private Sub cboFontName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboFontName.MouseMove
        'no longer required.
    End Sub

    ''' <summary>
    ''' Sets the font name from the combo's text on each font selected in lstFontFor, then on each
    ''' font in m_FontKeys whose IndividuallySet flag is off, so fonts the user has not tuned follow
    ''' the general choice.
    ''' </summary>
    Private Sub cboFontName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFontName.SelectedIndexChanged

        Dim objNewFont As clsFont

        If g_LoadingOptions = False AndAlso g_LoadingFonts = False Then
            Dim objFont As frmOptions.clsMultipleValues

            For Each objFont In Me.lstFontFor.SelectedItems
                objNewFont = g_objOptions.Fonts.Font(objFont.getID)

                objNewFont.Name = Me.cboFontName.Text
            Next objFont

            ' now set all the dynamically created fonts that have not been
            ' individually set
            Dim intIndex As Integer

            ' The loop runs from 1 to Count, so m_FontKeys is indexed from 1.
            For intIndex = 1 To m_FontKeys.Count
                objNewFont = CType(g_objOptions.Fonts.Font(m_FontKeys(intIndex)), clsFont)
                If Not objNewFont.IndividuallySet Then
                    objNewFont.Name = Me.cboFontName.Text
                End If
            Next

            If g_LoadingFonts = False Then
                UpdatePreview(False, enSupportedLanguages.BASIC)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies the size in the combo's text to each selected font, then to fonts in m_FontKeys that
    ''' are not individually set; a non-numeric size makes CInt fail, and the error goes to
    ''' ShowError.
    ''' </summary>
    Private Sub cboFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFontSize.SelectedIndexChanged
        Const PROCEDURE_NAME As String = "cboFontSize_SelectedIndexChanged"

        Dim strKey As String = ""

        Try
            ' Records this procedure's name with the trace object before any work, so later trace
            ' output is tied to it.
            g_objTrace.SetContext(COMPONENT_NAME, PROCEDURE_NAME, "")

            If g_LoadingOptions = False Then
                If g_LoadingFonts = False Then
                    Dim objNewFont As clsFont = Nothing
                    Dim intIndex As Integer

                    For Each objFont As frmOptions.clsMultipleValues In Me.lstFontFor.SelectedItems
                        objNewFont = g_objOptions.Fonts.Font(objFont.getID)

                        objNewFont.Size = CInt(Me.cboFontSize.Text)
                    Next

                    ' objNewFont holds the last font from the loop, so the spread to other fonts
                    ' runs only when nothing was selected or that last font is not individually
                    ' set; with two fonts selected and the second individually set, no other font
                    ' changes size.
                    If objNewFont Is Nothing OrElse objNewFont.IndividuallySet = False Then
                        ' now set all the dynamically created fonts that have not been
                        ' individually set
                        For intIndex = 1 To m_FontKeys.Count
                            Dim objFont As clsFont = CType(g_objOptions.Fonts.Font(m_FontKeys(intIndex)), clsFont)
                            If Not objFont.IndividuallySet Then
                                objFont.Size = CInt(Me.cboFontSize.Text)
                            End If
                        Next

                    End If

                End If

                If g_LoadingFonts = False Then
                    UpdatePreview(False, enSupportedLanguages.BASIC)
                End If
            End If

        Catch ex As Exception
            ShowError(ex, strKey)
        End Try

    End Sub


    ''' <summary>
    ''' Draws the same way as cboDividerLines_DrawItem, but the pen uses the item value unhalved, so
    ''' an item of 4 draws a 4-pixel line in the clrLines color.
    ''' </summary>
    Private Sub cboLines_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboLines.DrawItem
        'ensures that we get a valid index and not an enumerated constant
        'corresponding to the selected item

        If e.Index = -1 Then
            Exit Sub
        End If

        'Draw the line to the control with the correct color and size
        Dim l_ItemBounds As System.Drawing.Rectangle = e.Bounds
        Dim l_LineBounds As System.Drawing.Rectangle = l_ItemBounds
        Dim l_Thickness As Single = CSng(Me.cboLines.Items(e.Index))
        Dim l_CheckPen = New Pen(Color.Gray)
        Dim l_DrawPen = New Pen(Me.clrLines.Color, l_Thickness)

        'find the X point to draw from and to
        Dim l_ItemBoundsLeftX As Single = l_ItemBounds.X + 5
        Dim l_ItemBoundsRightX As Single = l_ItemBounds.X + l_ItemBounds.Width - 5

        'find the Y point to draw from and to
        Dim l_ItemBoundsLeftY As Single = CSng(l_ItemBounds.Y + l_ItemBounds.Height / 2)
        Dim l_ItemBoundsRightY As Single = l_ItemBoundsLeftY

        'first make the box smaller for our purposes
        l_LineBounds.Inflate(-2, -2)

        'outline the rectangles for both the name and the lines
        If CBool(e.State And DrawItemState.Selected) Then
            e.Graphics.DrawRectangle(l_CheckPen, l_LineBounds)
        Else
            e.Graphics.DrawRectangle(Pens.White, l_LineBounds)
        End If

        l_LineBounds.Inflate(-4, -4)

        'draw the line horizontally across centered in the item
        'first find the X point to draw from and to
        l_ItemBoundsLeftX = l_LineBounds.X
        l_ItemBoundsRightX = l_LineBounds.X + l_LineBounds.Width


        'find the Y point to draw from and to
        l_ItemBoundsLeftY = CSng(l_LineBounds.Y + l_LineBounds.Height / 2)
        l_ItemBoundsRightY = l_ItemBoundsLeftY

        'draw the line
        e.Graphics.DrawLine(l_DrawPen, l_ItemBoundsLeftX, l_ItemBoundsLeftY, l_ItemBoundsRightX, l_ItemBoundsRightY)

        e.DrawFocusRectangle()

        l_CheckPen.Dispose()
        l_DrawPen.Dispose()

    End Sub

    ''' <summary>
    ''' Line thickness is one shared setting, so it is stored directly rather than on each selected
    ''' item.
    ''' </summary>
    Private Sub cboLines_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLines.SelectedIndexChanged

        If g_LoadingOptions = False Then
            g_objOptions.Lines.Thickness = CShort(Me.cboLines.SelectedItem.ToString)

            UpdatePreview(False, enSupportedLanguages.BASIC)
        End If

    End Sub

    ''' <summary>
    ''' Stores the ID of the selected measuring system, then recalculates margins before redrawing,
    ''' so the preview is built from the recalculated margins.
    ''' </summary>
    Private Sub cboMeasuringSystem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMeasuringSystem.SelectedIndexChanged
        Dim objMeasuringSystem As clsMultipleValues

        If g_LoadingOptions = False Then
            objMeasuringSystem = CType(cboMeasuringSystem.SelectedItem, clsMultipleValues)

            g_objOptions.PageLayout.Margins.MeasuringSystem = objMeasuringSystem.getID

            RecalculateMargins()

            UpdatePreview(False, enSupportedLanguages.BASIC)
        End If

    End Sub

    ''' <summary>
    ''' Stores the cover sheet choice only; no preview refresh follows, as with the watermark and
    ''' bitmap options below.
    ''' </summary>
    Private Sub chkRenderCoversheet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRenderCoversheet.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.General.PrintCoversheet = chkRenderCoversheet.Checked
        End If
    End Sub

    Private Sub chkRenderWatermark_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRenderWatermark.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.General.PrintWatermark = Me.chkRenderWatermark.Checked

        End If
    End Sub

    Private Sub chkbmIncludeFormBitmaps_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkbmIncludeFormBitmaps.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.Bitmaps.IncludeBitmaps = chkbmIncludeFormBitmaps.Checked
        End If
    End Sub

    Private Sub chkBasicFormatSourceCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBasicFormatSourceCode.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.Indenting.Basic.FormatSourceCode = chkBasicFormatSourceCode.Checked
        End If
    End Sub

    Private Sub chkCSharpFormatSourceCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCSharpFormatSourceCode.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.Indenting.CSharp.FormatSourceCode = chkCSharpFormatSourceCode.Checked
        End If
    End Sub

    ''' <summary>
    ''' Besides storing the flag, warns when formatting is switched on while the Visual Studio CSS
    ''' editor's indent style is None; the message only advises, and the option stays on.
    ''' </summary>
    Private Sub chkCSSFormatSourceCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCSSFormatSourceCode.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.Indenting.CSS.FormatSourceCode = chkCSSFormatSourceCode.Checked

            ' the following section checks the CSS editor settings because
            ' we are assuming that these settings might be bad if indenting
            ' style is set to none.
            If (g_objOptions.Indenting.CSS.FormatSourceCode = True) AndAlso (g_objOptions.CSSIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleNone) Then
                Dim strMessage As String

                strMessage = "Your current indenting settings for the CSS Editor are set to 'None'. "
                strMessage = strMessage & vbNewLine & vbNewLine
                strMessage = strMessage & "As a result the connecting lines may not be drawn as expected. "
                strMessage = strMessage & vbNewLine
                strMessage = strMessage & "If this happens then set the indenting settings to SMART "
                strMessage = strMessage & vbNewLine
                strMessage = strMessage & "using the following menu commands: "
                strMessage = strMessage & vbNewLine & vbNewLine
                strMessage = strMessage & "Tools|Options|Text Editor|Visual CSS|Tab"

                Call MsgBox(strMessage, MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds lstFontFor from the fonts in g_objOptions.Fonts, leaving out ASP.NET fonts while
    ''' the new setting hides them.
    ''' </summary>
    Private Sub chkHideASPNETFontItems_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHideASPNETFontItems.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.General.HideASPNETFontItems = chkHideASPNETFontItems.Checked

            Dim objSortedList As New SortedList
            Dim iFont As clsFont
            Dim objEnumerator As IDictionaryEnumerator

            ' clear out the font list
            Dim i As Integer
            Dim objListBox As ListBox

            objListBox = lstFontFor
            objListBox.Items.Clear()

            objEnumerator = g_objOptions.Fonts.GetEnumerator()

            While objEnumerator.MoveNext()
                iFont = CType(objEnumerator.Value, clsFont)

                ' With And, both parts are evaluated; an ASP.NET font is skipped only while hiding
                ' is on, and otherwise every font is added.
                If iFont.ASPNETFont = True And g_objOptions.General.HideASPNETFontItems Then
                    Continue While
                Else
                    ' Keyed by font ID, so the list shows fonts in ID order whatever order the
                    ' enumerator returns; SortedList.Add throws if two fonts share an ID.
                    objSortedList.Add(iFont.ID, iFont)
                End If
            End While

            For i = 0 To objSortedList.Count - 1
                iFont = DirectCast(objSortedList.GetByIndex(i), clsFont)

                ' Entries are clsMultipleValues built from the display name and FontFor, the same
                ' type the font handlers read IDs from.
                objListBox.Items.Add(New clsMultipleValues(iFont.DisplayName, iFont.FontFor))
            Next

            ' After the clear no entry is selected, so choosing the first entry changes the
            ' selection and the list raises SelectedIndexChanged.
            objListBox.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' One check box drives both the ASP and HTML formatting flags, keeping them equal.
    ''' </summary>
    Private Sub chkHTMLFormatSourceCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHTMLFormatSourceCode.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.Indenting.ASP.FormatSourceCode = chkHTMLFormatSourceCode.Checked
            g_objOptions.Indenting.HTML.FormatSourceCode = chkHTMLFormatSourceCode.Checked
        End If
    End Sub

    Private Sub chkJSharpFormatSourceCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkJSharpFormatSourceCode.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.Indenting.JSharp.FormatSourceCode = chkJSharpFormatSourceCode.Checked
        End If
    End Sub

    Private Sub chkKeepProcLinesTogether_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkKeepProcLinesTogether.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.General.KeepProcLinesTogether = chkKeepProcLinesTogether.Checked
        End If
    End Sub

    ''' <summary>
    ''' Handles CheckedChanged despite its name; ColorMode is the inverse of the box, so checking
    ''' monochrome sets ColorMode to False before the preview is redrawn.
    ''' </summary>
    Private Sub chkMonochromePrinting_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMonochromePrinting.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.Printer.ColorMode = Not chkMonochromePrinting.Checked

            UpdatePreview(False, enSupportedLanguages.BASIC)
        End If
    End Sub

    ''' <summary>
    ''' Saves the closed-outlines choice without redrawing the preview.
    ''' </summary>
    Private Sub chkOutputCodeInClosedOutlines_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOutputCodeInClosedOutlines.CheckedChanged
        If g_LoadingOptions = False Then
            g_objOptions.General.OutputCodeInClosedOutlines = Me.chkOutputCodeInClosedOutlines.Checked
        End If
    End Sub


End Class
