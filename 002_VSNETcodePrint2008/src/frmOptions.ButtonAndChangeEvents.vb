' Handles the options dialog's control events by copying each control's new value into the shared
' g_objOptions object, and often calls UpdatePreview(False, BASIC) afterwards so the preview shows
' the change. Most handlers return at once while g_LoadingOptions is set, so values assigned to
' controls during that time are not written back. The divider handlers also honour
' m_LoadingDivider, and the font colour handler honours g_LoadingFonts. Handlers without a Handles
' clause are shared by several controls and tell them apart by comparing sender with each control
' by reference. OK persists the options through SaveOptions, Reset reloads them from a defaults
' file in isolated storage, and DeviceChanged fills the printer and paper-size lists.
Option Compare Text
Option Explicit On
Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed with each procedure name to g_objTrace.SetContext, so trace output from cmdOK and
    ''' DeviceChanged is labelled with this form.
    ''' </summary>
    Private Const COMPONENT_NAME As String = "frmOptions"

#Region "Events"
    ''' <summary>
    ''' Stores the flag first, so the warning checks below and the preview refresh already see the
    ''' new value.
    ''' </summary>
    Private Sub chkPrintConnections_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPrintConnections.CheckedChanged
        If g_LoadingOptions Then Return
        g_objOptions.General.PrintConnections = chkPrintConnections.Checked
        ' The indent-style warnings are shown only when connection lines are being turned on;
        ' unchecking just stores the flag and refreshes the preview.
        If g_objOptions.General.PrintConnections Then
            ' Each language is tested on its own, so with Basic, C#, J#, HTML and XML all set to
            ' None the user sees five message boxes in a row.
            If g_objOptions.BasicIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleNone Then
                MsgBox("Your current indenting settings for the Visual Basic Editor are set to 'None'." & vbNewLine & vbNewLine & _
                   "As a result the connecting lines may not be drawn as expected. " & vbNewLine & vbNewLine & _
                   "If this happens then set the indenting settings to SMART using the following menu commands: " & vbNewLine & vbNewLine & _
                   "Tools|Options|Text Editor|Basic|Tab", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MsgBoxStyle))
            End If

            If g_objOptions.CSharpIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleNone Then
                MsgBox("Your current indenting settings for the C# Editor are set to 'None'. " & vbNewLine & vbNewLine & _
                "As a result the connecting lines may not be drawn as expected. " & vbNewLine & _
                "If this happens then set the indenting settings to SMART " & vbNewLine & _
                "using the following menu commands: " & vbNewLine & vbNewLine & _
                "Tools|Options|Text Editor|C#|Tab", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MsgBoxStyle))
            End If

            If g_objOptions.JSharpIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleNone Then
                MsgBox("Your current indenting settings for the Visual J# Editor are set to 'None'. " & vbNewLine & vbNewLine & _
                "As a result the connecting lines may not be drawn as expected. " & vbNewLine & _
                "If this happens then set the indenting settings to SMART " & vbNewLine & _
                "using the following menu commands: " & vbNewLine & vbNewLine & _
                "Tools|Options|Text Editor|Visual J#|Tab", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            End If

            If g_objOptions.HTMLIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleNone Then
                MsgBox("Your current indenting settings for the HTML Editor are set to 'None'. " & vbNewLine & vbNewLine & _
                "As a result the connecting lines may not be drawn as expected. " & vbNewLine & _
                "If this happens then set the indenting settings to SMART " & vbNewLine & _
                "using the following menu commands: " & vbNewLine & vbNewLine & _
                "Tools|Options|Text Editor|Visual J#|Tab", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            End If

            If g_objOptions.XMLIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleNone Then
                MsgBox("Your current indenting settings for the XML Editor are set to 'None'. " & vbNewLine & vbNewLine & _
                "As a result the connecting lines may not be drawn as expected. " & vbNewLine & _
                "If this happens then set the indenting settings to SMART " & vbNewLine & _
                "using the following menu commands: " & vbNewLine & vbNewLine & _
                "Tools|Options|Text Editor|Visual J#|Tab", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            End If
        End If

        ' Runs for both the checked and unchecked state, after any warnings have been dismissed.
        UpdatePreview(False, Main.enSupportedLanguages.BASIC)
    End Sub

    Private Sub chkPrintGeneratedCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPrintGeneratedCode.CheckedChanged
        If g_LoadingOptions Then Return
        ' Only stores the flag; unlike most handlers here it does not refresh the preview.
        g_objOptions.General.PrintGeneratedCode = chkPrintGeneratedCode.Checked
    End Sub

    Private Sub chkPrintLineNumbers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPrintLineNumbers.CheckedChanged
        If g_LoadingOptions Then Return

        g_objOptions.LineNumbers.Required = chkPrintLineNumbers.Checked
        ' The step box and the reset group follow Required, so they can be edited only while line
        ' numbers are printed.
        txtLineNumberStep.Enabled = g_objOptions.LineNumbers.Required
        grpResetLineNumbers.Enabled = g_objOptions.LineNumbers.Required
        grpResetLineNumbers.Enabled = g_objOptions.LineNumbers.Required

        UpdatePreview(False, Main.enSupportedLanguages.BASIC)
    End Sub

    Private Sub chkPrintTOC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPrintTOC.CheckedChanged
        If g_LoadingOptions Then Return

        g_objOptions.General.PrintTOC = chkPrintTOC.Checked
    End Sub

    ''' <summary>
    ''' Despite its name, this handler is wired to CheckedChanged.
    ''' </summary>
    Private Sub chkUseEditorFonts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseEditorFonts.CheckedChanged
        If g_LoadingOptions Then Return

        g_objOptions.General.UseEditorFonts = chkUseEditorFonts.Checked
        ' The wait cursor and the disabled form cover the font reload below and are restored at
        ' the end of the method.
        Me.Cursor = Cursors.WaitCursor
        Me.Enabled = False
        If chkUseEditorFonts.Checked Then
            'Checked so use ide display options
            g_objOptions.LoadEditorFontsAndColors()
            cmdCopyIDEEditorFonts.Enabled = False
        Else
            'UnChecked so use code print display options
            cmdCopyIDEEditorFonts.Enabled = True
            ' Unchecked: the form's own fonts are reloaded and then saved at once through
            ' SaveOptions, rather than waiting for OK.
            g_objOptions.LoadFonts()
            g_objOptions.SaveOptions()
        End If
        ' t starts as the first list entry, which requires lstFontFor to hold at least one item,
        ' but it is used only when exactly one entry is selected; with none or several selected,
        ' the font display is not refreshed.
        Dim t As clsMultipleValues = DirectCast(lstFontFor.Items(0), clsMultipleValues)
        If lstFontFor.SelectedItems.Count = 1 Then
            t = DirectCast(lstFontFor.SelectedItem, clsMultipleValues)
            ' Redisplays the settings of the single selected font entry so they match the source
            ' just chosen.
            ShowFontsFor(t.getID, True)
        End If
        Me.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub clrDividerLine_ColorChanged(ByVal sender As System.Object, ByVal e As Belvenex.ColorPicker.ColorEventArgs) Handles clrDividerLine.ColorChanged
        Dim strStage As String = ""

        Try
            If g_LoadingOptions Then Return
            cboDividerLines.Refresh()
            Dim item As clsMultipleValues
            ' The colour goes to every selected divider, so a multi-selection is recoloured in one
            ' step; each item's getID is converted to Integer to index Dividers.
            For Each item In lstDividerFor.SelectedItems
                'get enumeration from value
                g_objOptions.Dividers(CType(item.getID, Integer)).Line.Color = e.color
            Next
            ' While m_LoadingDivider is set the colour is still stored, but the preview is not
            ' redrawn.
            If Not m_LoadingDivider Then
                UpdatePreview(False, Main.enSupportedLanguages.BASIC)
            End If
        Catch ex As Exception
            ShowError(ex, strStage)
        End Try
    End Sub

    Private Sub clrFonts_ColorChanged(ByVal sender As System.Object, ByVal e As Belvenex.ColorPicker.ColorEventArgs) Handles clrFonts.ColorChanged
        Dim strStage As String = ""

        Dim objFont As clsFont
        Try
            If g_LoadingOptions Then Return
            For Each item As clsMultipleValues In lstFontFor.SelectedItems
                ' Every selected font entry gets the colour, looked up by its getID.
                objFont = g_objOptions.Fonts.Font(item.getID)
                ' Foreground is kept as an HTML colour string: Color.FromArgb(255, 0, 0) is stored
                ' as "#FF0000", and a named colour such as Color.Red as "Red".
                objFont.Foreground = ColorTranslator.ToHtml(e.color)
            Next item
            ' g_LoadingFonts does not block the store above; it only suppresses the preview
            ' refresh.
            If Not g_LoadingFonts Then
                UpdatePreview(False, Main.enSupportedLanguages.BASIC)
            End If
        Catch ex As Exception
            ShowError(ex, strStage)
        End Try
    End Sub

    Private Sub clrLines_ColorChanged(ByVal sender As System.Object, ByVal e As Belvenex.ColorPicker.ColorEventArgs) Handles clrLines.ColorChanged
        If g_LoadingOptions Then Return

        ' Lines has a single colour, so there is no selection list to loop over, unlike dividers
        ' and fonts.
        g_objOptions.Lines.Color = e.color
        cboLines.Refresh()
        UpdatePreview(False, Main.enSupportedLanguages.BASIC)
    End Sub

    Private Sub cmbDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDevice.SelectedIndexChanged
        If g_LoadingOptions Then Return

        ' The printer is stored by the text of the selected entry; DeviceChanged later uses this
        ' value to list that printer's paper sizes.
        g_objOptions.Printer.Device = cmbDevice.SelectedItem.ToString
    End Sub

    Private Sub cmbPaperSizesSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'cmbPaperSizes_SelectedIndexChanged

        If g_LoadingOptions Then Return

        'paper size change
        Dim pso As clsMultipleValues = DirectCast(cmbPaperSizes.SelectedItem, clsMultipleValues)
        ' getID holds the paper size's RawKind as a string (see DeviceChanged), so, for example,
        ' an ID of "9" is converted back to PaperKind value 9.
        g_objOptions.Printer.PaperSize = CType(pso.getID, Printing.PaperKind)
        UpdatePreview(False, Main.enSupportedLanguages.BASIC)
    End Sub

    Private Sub cmdbmFormBitmapDirectoryClick(ByVal sender As Object, ByVal e As System.EventArgs)
        'cmdBitmapDirectory_Click
        Dim strPath As String = ""

        ' The browser opens at the current bitmap directory and offers no New Folder button, so
        ' only existing folders can be chosen.
        With dlgBrowseFolder
            .Description = "Please select a folder that contains the bitmaps"
            .ShowNewFolderButton = False
            .SelectedPath = g_objOptions.Bitmaps.Directory

            If .ShowDialog() = DialogResult.OK Then
                strPath = .SelectedPath
            End If
        End With

        ' strPath stays empty when the dialog is cancelled, so the stored directory and the text
        ' box are changed only on OK.
        If strPath <> "" Then
            txtbmformbitmapsdirectory.Text = strPath
            g_objOptions.Bitmaps.Directory = strPath
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Closes without calling SaveOptions.
        Me.Close()
    End Sub

    Private Sub cmdCoversheetFileNameClick(ByVal sender As Object, ByVal e As System.EventArgs)
        'cmdCoversheetFileName_Click
        With dlgOpenFile
            .ReadOnlyChecked = True
            ' A single filter pair that matches both .rtf and .txt files.
            .Filter = "Coversheet Files (*.rtf, *.txt)|*.rtf;*.txt"
            .Title = "Please select a file to use for the coversheet"
            .FilterIndex = 2
            .RestoreDirectory = True
            ' Clearing FileName stops a previous selection being offered again.
            .FileName = ""
            ' On OK the chosen path is stored in the options and shown in the text box; on cancel
            ' nothing changes.
            If .ShowDialog() = DialogResult.OK Then
                g_objOptions.General.CoverSheetFileName = .FileName
                txtCoversheetFileName.Text = .FileName
            End If
        End With
    End Sub

    Private Sub cmdOKClick(ByVal sender As Object, ByVal e As System.EventArgs)
        'cmdOK_Click
        Const PROCEDURE_NAME As String = "cmdOK_Click"
        Dim strStage As String = ""
        Try
            ' Tracing context is set before any work, so errors raised while saving are traced
            ' under cmdOK_Click.
            g_objTrace.SetContext(COMPONENT_NAME, PROCEDURE_NAME, "")
            strStage = "Save options"
            ' Saving comes before DialogResult is set; if SaveOptions throws, ShowError reports
            ' the "Save options" stage and DialogResult is not set to OK.
            g_objOptions.SaveOptions()
            ' Setting DialogResult to OK ends a modal dialog and returns OK to the code that
            ' showed it.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            ShowError(ex, strStage)
        End Try
    End Sub

    Private Sub cmdResetDefaultsClick(ByVal sender As Object, ByVal e As System.EventArgs)
        'cmdResetDefaults_Click
        Dim r As Long = MsgBox("Would you like to reset " & _
        "ALL the options on every tab to their defaults values?", _
        CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle))

        ' MsgBox returns a MsgBoxResult, which is held in a Long here and compared with vbYes; any
        ' other answer leaves every option unchanged.
        If r = vbYes Then

            Dim strDirectoryAndFileName As String

            ' The defaults are read from isolated storage, and the directory part of the default
            ' file's path must first be initialised.
            Dim isolatedStorageSupport As New clsIsolatedStorageSupport()
            'Default Options in the Isolated Storage
            strDirectoryAndFileName = getDefaultOptionsFileNameInIsolatedStorage()
            ' When Initialse fails, nothing is reloaded; the failure is traced and the user is
            ' told that isolated storage cannot be used.
            If isolatedStorageSupport.Initialse(IO.Path.GetDirectoryName(strDirectoryAndFileName)) Then
                ' g_xmlOptions is replaced with the defaults file before LoadOptions(False) is
                ' called.
                g_xmlOptions = isolatedStorageSupport.ReadOptions(strDirectoryAndFileName)  'Load from Default File
                ' Controls and preview are refreshed only when LoadOptions reports success.
                If g_objOptions.LoadOptions(False) Then
                    ShowOptions()
                    UpdatePreview(False, Main.enSupportedLanguages.BASIC)
                End If
            Else
                g_objTrace.LogTrace("Failed to create isolatedStorage")
                ' The {0} placeholder is filled from the second argument of String.Format.
                MsgBox(String.Format("{0} maintains its preferences in IsolatedStorage (Containment = User, IsolationLevel= Assembly). " & _
                "You do not have permissions or quota to create files in isolatedstorage. " & _
                "Please your Administration to grant you permissions", "VSNETcodePrint2008"), MsgBoxStyle.Critical)
            End If
        End If

    End Sub

    Private Sub cmdWatermarkBitmapFileClick(ByVal sender As Object, ByVal e As System.EventArgs)
        'cmdWatermarkBitmapFile_Click

        With dlgOpenFile
            ' Same flow as the coversheet picker: clear the file name, show the dialog, and store
            ' and display the path only on OK.
            .ReadOnlyChecked = True
            .Filter = "Image Files (*.bmp, *.gif, *.jpg, *.jpeg)|*.bmp;*.gif;*.jpg;*.jpeg"
            .FilterIndex = 2
            .Title = "Please select a bitmap file to use for the watermark"
            .FileName = ""
            .RestoreDirectory = True
            If .ShowDialog() = DialogResult.OK Then
                g_objOptions.General.WatermarkBitmapFile = .FileName
                txtWatermarkBitmapFile.Text = .FileName
            End If
        End With

    End Sub

    ''' <summary>
    ''' Fills the printer list and rebuilds the paper-size list for the printer held in
    ''' g_objOptions.Printer.Device, then selects the stored paper size.
    ''' </summary>
    Private Sub DeviceChanged()
        'DeviceChanged
        Const PROCEDURE_NAME As String = "DeviceChanged"

        Dim i As Integer
        Dim strStage As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, PROCEDURE_NAME, "")
            Dim pd As S1PrintPreviewControl.S1PrintDocument = S1PrintPreviewControl.Document

            ' The printer list is filled only while it is empty, so later calls keep the existing
            ' entries and only rebuild the paper sizes.
            If cmbDevice.Items.Count = 0 Then
                Dim col As Collection = pd.Printers
                ' pd.Printers is a VB Collection, which is indexed from 1, so the loop runs from 1
                ' to Count.
                For i = 1 To col.Count
                    cmbDevice.Items.Add(col.Item(i))
                Next
            End If

            ' The paper list is rebuilt only when at least one printer is listed.
            If cmbDevice.Items.Count > 0 Then
                cmbPaperSizes.Items.Clear()
                Dim ps As Drawing.Printing.PaperSize
                ' The document's paper kind is saved because the loop below sets each size on pd
                ' in turn; it is restored once the loop ends.
                Dim originalKind As Drawing.Printing.PaperKind = pd.PaperKind
                For Each ps In pd.PaperSizes(g_objOptions.Printer.Device)
                    Try
                        ' A size that pd rejects throws before Add, so it is reported in a message
                        ' box and left out of the list, and the loop goes on with the next size.
                        pd.PaperKind = ps.Kind
                        ' The entry shows the paper name and keeps RawKind as a string ID, which
                        ' cmbPaperSizesSelectedIndexChanged converts back to PaperKind.
                        cmbPaperSizes.Items.Add(New frmOptions.clsMultipleValues(ps.PaperName, CType(ps.RawKind, String)))
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                Next
                pd.PaperKind = originalKind
                ' After Clear nothing is selected, so if no entry's ID matches the stored paper
                ' size, the list stays without a selection.
                For i = 0 To cmbPaperSizes.Items.Count - 1
                    Dim clsMV As clsMultipleValues = DirectCast(cmbPaperSizes.Items.Item(i), clsMultipleValues)
                    If g_objOptions.Printer.PaperSize = clsMV.getID Then
                        cmbPaperSizes.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ShowError(ex, strStage)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the None, Line and New Page radio buttons of the selected divider.
    ''' </summary>
    Private Sub DividerCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'hdlrDividerNoneOrLineCheckChanged
        'hdlrDividerNewPageCheckChanged

        If g_LoadingOptions Or m_LoadingDivider Then Return
        ' Kind is set for one divider at a time, so with no divider or several dividers selected
        ' the change is ignored.
        If lstDividerFor.SelectedItems.Count <> 1 Then Return
        'need to set selected divider field with appropriate value
        Dim dvOption As clsMultipleValues = CType(lstDividerFor.SelectedItem, clsMultipleValues)
        Dim enDv As Main.enDividers 'get enumeration from value
        enDv = CType(dvOption.getID, Main.enDividers)
        ' Each radio button acts only when it becomes checked, so the event from the button that
        ' is losing its check changes nothing.
        If sender Is rbtnDividerNone Then 'sender = rbtnDividerNone
            If rbtnDividerNone.Checked Then
                g_objOptions.Dividers(enDv).Kind = Main.enDividerKind.DIVIDER_NONE
                grpDividerLineAttributes.Visible = False
                If Not m_LoadingDivider Then
                    UpdatePreview(False, Main.enSupportedLanguages.BASIC)
                End If
            End If
        ElseIf sender Is rbtnDividerLine Then 'rbtnDividerLine
            If rbtnDividerLine.Checked Then
                g_objOptions.Dividers(enDv).Kind = Main.enDividerKind.DIVIDER_LINE
                grpDividerLineAttributes.Visible = True
                ' Choosing a line fills the thickness and colour controls from the stored divider
                ' and repaints the thickness list.
                Dim dvd As Main.stDivider = g_objOptions.Dividers(enDv)
                cboDividerLines.Text = CType(dvd.Line.Thickness, String)
                clrDividerLine.Color = dvd.Line.Color
                cboDividerLines.Refresh()
                If Not m_LoadingDivider Then
                    UpdatePreview(False, Main.enSupportedLanguages.BASIC)
                End If
            End If
        ElseIf sender Is rbtnDividerPage Then
            If rbtnDividerPage.Checked Then
                g_objOptions.Dividers(enDv).Kind = Main.enDividerKind.DIVIDER_NEW_PAGE
                grpDividerLineAttributes.Visible = False
                If Not m_LoadingDivider Then
                    UpdatePreview(False, Main.enSupportedLanguages.BASIC)
                End If
            End If
        End If
    End Sub

    Private Sub FooterTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'FooterTextChanged
        If g_LoadingOptions Then Return

        ' The sender must be a ComboBox; Text is used, so typed footer codes are stored as well as
        ' picked ones.
        Dim cmb As ComboBox = CType(sender, ComboBox)
        If cmb Is cmbFooterLeft Then
            g_objOptions.PageLayout.FooterCodes.Left = cmb.Text
        ElseIf cmb Is cmbFooterCentre Then
            g_objOptions.PageLayout.FooterCodes.Center = cmb.Text
        ElseIf cmb Is cmbFooterRight Then
            g_objOptions.PageLayout.FooterCodes.Right = cmb.Text
        End If

    End Sub

    Private Sub frmOptions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'need to add 10 because the height is too short
        tbMain.ItemSize = New System.Drawing.Size(1, 1)
        tbMain.Height = tbMain.Height + 10

    End Sub

    Private Sub HeaderSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If g_LoadingOptions Then Return

        'HeaderSelectionChanged

        If sender Is cmbHeaderLeft Then
            ' sender is typed as Object, so SelectedItem is resolved at run time through late
            ' binding.
            g_objOptions.PageLayout.HeaderCodes.Left = sender.SelectedItem.ToString()
        ElseIf sender Is cmbHeaderCentre Then
            g_objOptions.PageLayout.HeaderCodes.Center = sender.SelectedItem.ToString()
        ElseIf sender Is cmbHeaderRight Then
            g_objOptions.PageLayout.HeaderCodes.Right = sender.SelectedItem.ToString()
        End If
    End Sub

    Private Sub HeaderTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'HeaderTextChanged
        If g_LoadingOptions Then Return

        ' Stores typed text, while HeaderSelectionChanged stores a picked item; both write the
        ' same HeaderCodes field for each combo.
        Dim cmb As ComboBox = CType(sender, ComboBox)
        If cmb Is cmbHeaderLeft Then
            g_objOptions.PageLayout.HeaderCodes.Left = cmb.Text
        ElseIf cmb Is cmbHeaderCentre Then
            g_objOptions.PageLayout.HeaderCodes.Center = cmb.Text
        ElseIf cmb Is cmbHeaderRight Then
            g_objOptions.PageLayout.HeaderCodes.Right = cmb.Text
        End If

    End Sub

    Private Sub IndentSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'hdlrIndentSizeChanged
        If g_LoadingOptions Then Return
        ' Val reads the control's Value as a Double and CType rounds it to Integer with banker's
        ' rounding, so 2.5 becomes 2 and 3.5 becomes 4.
        If sender Is txtCSSIndentSize Then
            g_objOptions.CSSIndentSize = CType(Val(txtCSSIndentSize.Value), Integer)
        ElseIf sender Is txtHTMLIndentSize Then
            g_objOptions.HTMLIndentSize = CType(Val(txtHTMLIndentSize.Value), Integer)
        ElseIf sender Is txtXMLIndentSize Then
            g_objOptions.XMLIndentSize = CType(Val(txtXMLIndentSize.Value), Integer)
        ElseIf sender Is txtBasicIndentSize Then
            g_objOptions.BasicIndentSize = CType(Val(txtBasicIndentSize.Value), Integer)
        ElseIf sender Is txtCSharpIndentSize Then
            g_objOptions.CSharpIndentSize = CType(Val(txtCSharpIndentSize.Value), Integer)
        ElseIf sender Is txtJSharpIndentSize Then
            g_objOptions.JSharpIndentSize = CType(Val(txtJSharpIndentSize.Value), Integer)
        End If

    End Sub

    Private Sub IndentStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'IndentStyleChanged    
        If g_LoadingOptions Then Return
        ' Fifteen buttons, three per language for CSS, HTML, Basic, C# and J#; each writes its
        ' fixed style to its language without checking its own Checked state.
        If sender Is optCSSIndentStyleNone Then
            g_objOptions.CSSIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleNone
        ElseIf sender Is optCSSIndentStyleBlock Then
            g_objOptions.CSSIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleBlock
        ElseIf sender Is optCSSIndentStyleSmart Then
            g_objOptions.CSSIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleSmart
        ElseIf sender Is optHTMLIndentStyleNone Then
            g_objOptions.HTMLIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleNone
        ElseIf sender Is optHTMLIndentStyleBlock Then
            g_objOptions.HTMLIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleBlock
        ElseIf sender Is optHTMLIndentStyleSmart Then
            g_objOptions.HTMLIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleSmart
        ElseIf sender Is optBasicIndentStyleNone Then
            g_objOptions.BasicIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleNone
        ElseIf sender Is optBasicIndentStyleBlock Then
            g_objOptions.BasicIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleBlock
        ElseIf sender Is optBasicIndentStyleSmart Then
            g_objOptions.BasicIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleSmart
        ElseIf sender Is optCSharpIndentStyleNone Then
            g_objOptions.CSharpIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleNone
        ElseIf sender Is optCSharpIndentStyleBlock Then
            g_objOptions.CSharpIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleBlock
        ElseIf sender Is optCSharpIndentStyleSmart Then
            g_objOptions.CSharpIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleSmart
        ElseIf sender Is optJSharpIndentStyleNone Then
            g_objOptions.JSharpIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleNone
        ElseIf sender Is optJSharpIndentStyleBlock Then
            g_objOptions.JSharpIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleBlock
        ElseIf sender Is optJSharpIndentStyleSmart Then
            g_objOptions.JSharpIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleSmart
        End If

    End Sub

    Private Sub IndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'hdlrPrintProcedureIndexCheckChanged

        Dim o As RadioButton = CType(sender, RadioButton)
        ' When the sender has just been checked, the first checked button among None, end of item,
        ' end of project and end of solution decides the index setting.
        If o.Checked Then
            If optIndexNone.Checked Then
                g_objOptions.General.PrintProcedureIndex = Main.enPrintProcedureIndex.pxa_NEVER
            ElseIf optIndexEndOfProjectItem.Checked Then
                g_objOptions.General.PrintProcedureIndex = Main.enPrintProcedureIndex.pxa_END_OF_PROJECT_ITEM
            ElseIf optIndexEndOfProject.Checked Then
                g_objOptions.General.PrintProcedureIndex = Main.enPrintProcedureIndex.pxa_END_OF_PROJECT
            ElseIf optIndexEndOfSolution.Checked Then
                g_objOptions.General.PrintProcedureIndex = Main.enPrintProcedureIndex.pxa_END_OF_SOLUTION
            End If
        Else
            'optIndexEndOfPrintout_CheckedChanged:
            If optIndexEndofPrintout.Checked Then
                g_objOptions.General.PrintProcedureIndex = Main.enPrintProcedureIndex.pxa_END_OF_PRINTOUT
            End If
        End If
    End Sub

#End Region 'Events
End Class
