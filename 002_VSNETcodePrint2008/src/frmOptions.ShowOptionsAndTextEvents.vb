Option Compare Text

Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region 
	
#Region "Variables"
	
#End Region 
	
#Region "Subroutines"
	
	Private Sub ShowOptions()
		
		Const THIS_PROC As String = ""
		
		Try
			'LOad the general options
            g_LoadingOptions = True

            'The order is important because setting presently
            'controls may change the value of their associated
            'global options setting.
            'LOad the index options
            If g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_NEVER Then
                optIndexNone.Checked = True
            ElseIf g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_PROJECT_ITEM Then
                optIndexEndOfProjectItem.Checked = True
            ElseIf g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_PROJECT Then
                optIndexEndOfProject.Checked = True
            ElseIf g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_SOLUTION Then
                optIndexEndOfSolution.Checked = True
            ElseIf g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_END_OF_PRINTOUT Then
                optIndexEndofPrintout.Checked = True
            Else
                optIndexEndOfProject.Checked = True
            End If

            'Load reset line numbers on Options
            If g_objOptions.LineNumbers.ResetOn = enResetLineNumber.RESET_LINE_NUMBER__NEVER Then
                optResetLineNumbersNever.Checked = True
            ElseIf g_objOptions.LineNumbers.ResetOn = enResetLineNumber.RESET_LINE_NUMBER_START_OF_PROCEDURE Then
                optResetLineNumbersStartOfProcedure.Checked = True
            ElseIf g_objOptions.LineNumbers.ResetOn = enResetLineNumber.RESET_LINE_NUMBER_START_OF_PROJECT_ITEM Then
                optResetLineNumbersStartOfProjectItem.Checked = True
            Else
                optResetLineNumbersNever.Checked = True
            End If

			'Load page layout options

            'Set the measuremnt system
            SetMeasuringSystem(g_objOptions.PageLayout.Margins.MeasuringSystem)

            'Load the top margin
            If (g_objOptions.PageLayout.Margins.Top < txtTopMargin.Minimum) Or (g_objOptions.PageLayout.Margins.Top > txtTopMargin.Maximum) Then
                g_objOptions.PageLayout.Margins.Top = txtTopMargin.Minimum
                txtTopMargin.Value = g_objOptions.PageLayout.Margins.Top
            Else
                txtTopMargin.Value = g_objOptions.PageLayout.Margins.Top
            End If

            'Load the bottom margin
            If (g_objOptions.PageLayout.Margins.Bottom < txtBottomMargin.Minimum) Or (g_objOptions.PageLayout.Margins.Bottom > txtBottomMargin.Maximum) Then
                g_objOptions.PageLayout.Margins.Bottom = txtBottomMargin.Minimum
                txtBottomMargin.Value = g_objOptions.PageLayout.Margins.Bottom
            Else
                txtBottomMargin.Value = g_objOptions.PageLayout.Margins.Bottom
            End If

            'Load the left margin
            If (g_objOptions.PageLayout.Margins.Left < txtLeftMargin.Minimum) Or (g_objOptions.PageLayout.Margins.Left > txtLeftMargin.Maximum) Then
                g_objOptions.PageLayout.Margins.Left = txtLeftMargin.Minimum
                txtLeftMargin.Value = g_objOptions.PageLayout.Margins.Left
            Else
                txtLeftMargin.Value = g_objOptions.PageLayout.Margins.Left
            End If

            'Load the right margin
            If (g_objOptions.PageLayout.Margins.Right < txtRightMargin.Minimum) Or (g_objOptions.PageLayout.Margins.Right > txtRightMargin.Maximum) Then
                g_objOptions.PageLayout.Margins.Right = txtRightMargin.Minimum
                txtRightMargin.Value = g_objOptions.PageLayout.Margins.Right
            Else
                txtRightMargin.Value = g_objOptions.PageLayout.Margins.Right
            End If

            'Load the device
            SetDevice(Trim(g_objOptions.Printer.Device))

            'Load the paper size
            SetPaperKind(g_objOptions.Printer.PaperSize)

            'Load the orientation
            Select Case g_objOptions.PageLayout.Orientation
                Case PageOrientationSettings.orPortrait
                    optPortraitOrientation.Checked = True
                Case PageOrientationSettings.orLandscape
                    optLandscapeOrientation.Checked = True
                ' Unknown orientations are shown as Portrait.
                Case Else
                    optPortraitOrientation.Checked = True
            End Select

            'Load the print quality
            optPrintQualityDraft.Checked = (g_objOptions.Printer.PrintQuality = Drawing.Printing.PrinterResolutionKind.Draft)
            optPrintQualityLow.Checked = (g_objOptions.Printer.PrintQuality = Drawing.Printing.PrinterResolutionKind.Low)
            optPrintQualityMedium.Checked = (g_objOptions.Printer.PrintQuality = Drawing.Printing.PrinterResolutionKind.Medium)
            optPrintQualityHigh.Checked = (g_objOptions.Printer.PrintQuality = Drawing.Printing.PrinterResolutionKind.High)

            'Load the line spacing
            optLineSpacingSingle.Checked = (g_objOptions.Printer.LineSpacing = 100)
            optLineSpacing1Point5.Checked = (g_objOptions.Printer.LineSpacing = 150)
            optLineSpacingDouble.Checked = (g_objOptions.Printer.LineSpacing = 200)
            optLineSpacingPoint5.Checked = (g_objOptions.Printer.LineSpacing = 50)

            'LOad the line numbering options
            chkPrintLineNumbers.Checked = g_objOptions.LineNumbers.Required
            'Strict off so this works
            txtLineNumberStep.Value = g_objOptions.LineNumbers.LineStep

            ' The step and the reset choice only matter when line numbers are printed, so they
            ' follow the check box.
            txtLineNumberStep.Enabled = chkPrintLineNumbers.Checked
            grpResetLineNumbers.Enabled = chkPrintLineNumbers.Checked
            grpResetLineNumbers.Enabled = chkPrintLineNumbers.Checked

            'LOad the coversheet and watermark options
            chkRenderCoversheet.Checked = g_objOptions.General.PrintCoversheet
            chkRenderWatermark.Checked = g_objOptions.General.PrintWatermark
            txtWatermarkBitmapFile.Text = g_objOptions.General.WatermarkBitmapFile
            txtCoversheetFileName.Text = g_objOptions.General.CoverSheetFileName

            'LOad the other options
            chkPrintConnections.Checked = g_objOptions.General.PrintConnections
            chkPrintTOC.Checked = g_objOptions.General.PrintTOC
            chkPrintGeneratedCode.Checked = g_objOptions.General.PrintGeneratedCode
            chkOutputCodeInClosedOutlines.Checked = g_objOptions.General.OutputCodeInClosedOutlines
            chkHideASPNETFontItems.Checked = g_objOptions.General.HideASPNETFontItems

            'Load the exclude files text
            txtExcludeFiles.Text = g_objOptions.General.ExcludeFiles

            'Load the indent for format options
            chkBasicFormatSourceCode.Checked = g_objOptions.Indenting.Basic.FormatSourceCode
            chkCSharpFormatSourceCode.Checked = g_objOptions.Indenting.CSharp.FormatSourceCode
            chkJSharpFormatSourceCode.Checked = g_objOptions.Indenting.JSharp.FormatSourceCode

            Dim objText As clsMultipleValues
            ' Requires lstFontFor to be filled before this runs. An empty list makes Item(0)
            ' throw, and the rest of the loading is skipped and passed to ShowError.
            objText = CType(lstFontFor.Items.Item(0), clsMultipleValues)
            ShowFontsFor(objText.getID, True)

            ' The check box shows the inverse of ColorMode, so checked means color printing is
            ' off.
            chkMonochromePrinting.Checked = Not g_objOptions.Printer.ColorMode
            chkUseEditorFonts.Checked = g_objOptions.General.UseEditorFonts

            'Load the headers codes
            Dim stHeader As stHeaderCodes = g_objOptions.PageLayout.HeaderCodes
            cmbHeaderLeft.Text = stHeader.Left
            cmbHeaderCentre.Text = stHeader.Center
            cmbHeaderRight.Text = stHeader.Right

            'Load the footer codes
            Dim stFooter As stFooterCodes = g_objOptions.PageLayout.FooterCodes
            cmbFooterLeft.Text = stFooter.Left
            cmbFooterCentre.Text = stFooter.Center
            cmbFooterRight.Text = stFooter.Right

            'Load the line numbers options
            txtLineNumberStep.Value = g_objOptions.LineNumbers.LineStep

            'Load the form bitmaps options
            chkbmIncludeFormBitmaps.Checked = g_objOptions.Bitmaps.IncludeBitmaps
            cboBmFileExtensions.SelectedItem = g_objOptions.Bitmaps.FileExtension
            txtbmformbitmapsdirectory.Text = g_objOptions.Bitmaps.Directory
            chkKeepProcLinesTogether.Checked = g_objOptions.General.KeepProcLinesTogether

            ' Button positions 0, 1 and 2 stand for left, center and right. They must stay in that
            ' order to match the Tag tests in tbAlignment_ButtonClick.
            tbAlignment.Buttons.Item(0).Pushed = (g_objOptions.Bitmaps.Alignment = enFormBitmapsAlignments.ALIGN_LEFT)
            tbAlignment.Buttons.Item(1).Pushed = (g_objOptions.Bitmaps.Alignment = enFormBitmapsAlignments.ALIGN_CENTER)
            tbAlignment.Buttons.Item(2).Pushed = (g_objOptions.Bitmaps.Alignment = enFormBitmapsAlignments.ALIGN_RIGHT)

            'Load the Line options
            objText = CType(lstDividerFor.Items.Item(0), clsMultipleValues)
            ShowDividerFor(CType(objText.getID, enDividers))
            clrLines.Color = g_objOptions.Lines.Color
            cboLines.Text = CStr(g_objOptions.Lines.Thickness)

            'Load the basic indent style option
            Select Case g_objOptions.BasicIndentStyle
                Case enIndentStyle.NONE
                    optBasicIndentStyleNone.Checked = True
                    optBasicIndentStyleBlock.Checked = False
                    optBasicIndentStyleSmart.Checked = False
                Case enIndentStyle.BLOCK
                    optBasicIndentStyleNone.Checked = False
                    optBasicIndentStyleBlock.Checked = True
                    optBasicIndentStyleSmart.Checked = False
                Case enIndentStyle.SMART
                    optBasicIndentStyleNone.Checked = False
                    optBasicIndentStyleBlock.Checked = False
                    optBasicIndentStyleSmart.Checked = True
            End Select

            'Load the csharp indent style option
            Select Case g_objOptions.CSharpIndentStyle
                Case enIndentStyle.NONE
                    optCSharpIndentStyleNone.Checked = True
                    optCSharpIndentStyleBlock.Checked = False
                    optCSharpIndentStyleSmart.Checked = False
                Case enIndentStyle.BLOCK
                    optCSharpIndentStyleNone.Checked = False
                    optCSharpIndentStyleBlock.Checked = True
                    optCSharpIndentStyleSmart.Checked = False
                Case enIndentStyle.SMART
                    optCSharpIndentStyleNone.Checked = False
                    optCSharpIndentStyleBlock.Checked = False
                    optCSharpIndentStyleSmart.Checked = True
            End Select

            'Load the jsharp indent style option
            Select Case g_objOptions.JSharpIndentStyle
                Case enIndentStyle.NONE
                    optJSharpIndentStyleNone.Checked = True
                    optJSharpIndentStyleBlock.Checked = False
                    optJSharpIndentStyleSmart.Checked = False
                Case enIndentStyle.BLOCK
                    optJSharpIndentStyleNone.Checked = False
                    optJSharpIndentStyleBlock.Checked = True
                    optJSharpIndentStyleSmart.Checked = False
                Case enIndentStyle.SMART
                    optJSharpIndentStyleNone.Checked = False
                    optJSharpIndentStyleBlock.Checked = False
                    optJSharpIndentStyleSmart.Checked = True
            End Select

            'Load the html indent style option
            Select Case g_objOptions.HTMLIndentStyle
                Case enIndentStyle.NONE
                    optHTMLIndentStyleNone.Checked = True
                    optHTMLIndentStyleBlock.Checked = False
                    optHTMLIndentStyleSmart.Checked = False
                Case enIndentStyle.BLOCK
                    optHTMLIndentStyleNone.Checked = False
                    optHTMLIndentStyleBlock.Checked = True
                    optHTMLIndentStyleSmart.Checked = False
                Case enIndentStyle.SMART
                    optHTMLIndentStyleNone.Checked = False
                    optHTMLIndentStyleBlock.Checked = False
                    optHTMLIndentStyleSmart.Checked = True
            End Select

            'Load the xml indent style option
            Select Case g_objOptions.XMLIndentStyle
                Case enIndentStyle.NONE
                    optXMLIndentStyleNone.Checked = True
                    optXMLIndentStyleBlock.Checked = False
                    optXMLIndentStyleSmart.Checked = False
                Case enIndentStyle.BLOCK
                    optXMLIndentStyleNone.Checked = False
                    optXMLIndentStyleBlock.Checked = True
                    optXMLIndentStyleSmart.Checked = False
                Case enIndentStyle.SMART
                    optXMLIndentStyleNone.Checked = False
                    optXMLIndentStyleBlock.Checked = False
                    optXMLIndentStyleSmart.Checked = True
            End Select

            'Load the css indent style option
            Select Case g_objOptions.CSSIndentStyle
                Case enIndentStyle.NONE
                    optCSSIndentStyleNone.Checked = True
                    optCSSIndentStyleBlock.Checked = False
                    optCSSIndentStyleSmart.Checked = False
                Case enIndentStyle.BLOCK
                    optCSSIndentStyleNone.Checked = False
                    optCSSIndentStyleBlock.Checked = True
                    optCSSIndentStyleSmart.Checked = False
                Case enIndentStyle.SMART
                    optCSSIndentStyleNone.Checked = False
                    optCSSIndentStyleBlock.Checked = False
                    optCSSIndentStyleSmart.Checked = True
            End Select

            ' The copy button is only ever disabled here. When editor fonts are not used, it keeps
            ' whatever Enabled state it already had.
            If g_objOptions.General.UseEditorFonts Then
                cmdCopyIDEEditorFonts.Enabled = False
            End If

            'Finished loading options
            g_LoadingOptions = False

        Catch excep As Exception

            ShowError(excep, THIS_PROC)

        Finally
            g_LoadingOptions = False

        End Try
		
	End Sub
	
#End Region 
	
#Region "Events"
	
	''' <summary>
	''' Has no Handles clause, so it runs only for controls attached to it with AddHandler. A sender
	''' that is none of the six tab-size controls changes nothing, and no preview is redrawn for tab
	''' sizes. CInt rounds halves to even, so 2.5 becomes 2.
	''' </summary>
	Private Sub TabSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		If Not g_LoadingOptions Then
			If sender Is txtCSSTabSize Then
				g_objOptions.CSSTabSize = CInt(Val(txtCSSTabSize.Value))
			ElseIf sender Is txtHTMLTabSize Then 
				g_objOptions.HTMLTabSize = CInt(Val(txtHTMLTabSize.Value))
			ElseIf sender Is txtBasicTabSize Then 
                g_objOptions.BasicTabSize = CInt(Val(txtBasicTabSize.Value))
			ElseIf sender Is txtCSharpTabSize Then 
                g_objOptions.CSharpTabSize = CInt(Val(txtCSharpTabSize.Value))
			ElseIf sender Is txtJSharpTabSize Then 
                g_objOptions.JSharpTabSize = CInt(Val(txtJSharpTabSize.Value))
			ElseIf sender Is txtXMLTabSize Then 
                g_objOptions.XMLTabSize = CInt(Val(txtXMLTabSize.Value))
			End If
			
		End If
	End Sub

    Private Sub tbAlignment_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbAlignment.ButtonClick

		Const THIS_PROC As String = ""
		Try
			If Not g_LoadingOptions Then
				' Option Compare Text makes these Tag tests case-insensitive, so "left" also
				' matches. A Tag matching none of the three changes nothing.
				If e.Button.Tag = "Left" Then
					g_objOptions.Bitmaps.Alignment = enFormBitmapsAlignments.ALIGN_LEFT
					' The pushed state is set for all three buttons so that exactly one stays
					' pushed, whichever was clicked.
					tbAlignment.Buttons.Item(0).Pushed = True
					tbAlignment.Buttons.Item(1).Pushed = False
					tbAlignment.Buttons.Item(2).Pushed = False
				ElseIf e.Button.Tag = "Center" Then 
					g_objOptions.Bitmaps.Alignment = enFormBitmapsAlignments.ALIGN_CENTER
					tbAlignment.Buttons.Item(0).Pushed = False
					tbAlignment.Buttons.Item(1).Pushed = True
					tbAlignment.Buttons.Item(2).Pushed = False
				ElseIf e.Button.Tag = "Right" Then 
					g_objOptions.Bitmaps.Alignment = enFormBitmapsAlignments.ALIGN_RIGHT
					tbAlignment.Buttons.Item(0).Pushed = False
					tbAlignment.Buttons.Item(1).Pushed = False
					tbAlignment.Buttons.Item(2).Pushed = True
				End If
			End If
			
		Catch excep As Exception
			
			ShowError(excep, THIS_PROC)
			
		End Try
	End Sub
	
	''' <summary>
	''' Has no Handles clause, so it runs only where it is attached with AddHandler. The clicked
	''' button's Pushed state is copied to every selected font item, and the preview is redrawn once
	''' after the loop, not once per item.
	''' </summary>
	Private Sub tbFontAttributes_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
		
		Const THIS_PROC As String = ""
		
		Try
			
			If Not g_LoadingOptions Then
				
				Dim objText As clsMultipleValues
				Dim objFont As clsFont
				For	Each objText In lstFontFor.SelectedItems
					objFont = g_objOptions.Fonts(objText.getID)
                    If e.Button.Tag = "Bold" Then
                        objFont.Bold = e.Button.Pushed
                    ElseIf e.Button.Tag = "Italic" Then
                        objFont.Italic = e.Button.Pushed
                    ElseIf e.Button.Tag = "Underline" Then
                        objFont.Underline = e.Button.Pushed
                    End If
				Next objText
                UpdatePreview(False, enSupportedLanguages.BASIC)
			End If
			
		Catch excep As Exception
			
			ShowError(excep, THIS_PROC)
			
		End Try
	End Sub
	
	Private Sub trwOptions_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trwOptions.AfterExpand
		'SELECTS ADDSubTRee NODE
		'when the user selects a main node select the first sub node.
		'In the case where a sub node has sub nodes and it ISN't selected select the first sub node of the sub
		'NODE so that it expands correctly-  eg. if the Source Code node is selected select the Basic
		' NODE so that the options in the Basic tab of the optionstabstrip are displayed - the user
		'doesn't see this unless they attempt to expand/contract the Source Code Node.
		'HOWEVER - IF the previously selected node was under the same root node the select that node AGAIN
		'So that when the user expands writingoptions if the previously selected node was "Required Text" then
		'the writing options node shouldn't disapear - it should still have the Required text node selected
		
		Dim currentNode As TreeNode
		currentNode = e.Node
		
		' Descends through FirstNode until it reaches a node with no children, so expanding a root
		' selects its first leaf. For example, expanding a root whose first child has its own
		' children selects that child's first child, not the child itself. The loop ends because
		' each step moves one level down a finite tree.
		Do 
			If currentNode.GetNodeCount(True) = 0 Then
				If LastSelectedNode Is Nothing Then
					'the user selected the root node, we know this because LastSelectedNode is empty and the newly selected node has no Parent
					'NODE: the lastselectednode  will NOT be empty and the parent will be empty when the
					'user selectes a root node.
					trwOptions.SelectedNode = currentNode
				Else
					' If the previous selection shares this leaf's parent, it is selected again,
					' so re-expanding a branch keeps the user's last page instead of jumping to
					' the first one.
					If currentNode.Parent Is LastSelectedNode.Parent Then
						'Is the this node is a sibing of LastSelectedNode or LastSelectedNode.Parent
						'the node the user selected - do 'as the user does.
						trwOptions.SelectedNode = LastSelectedNode
					Else
						trwOptions.SelectedNode = currentNode
					End If
					
				End If
				Exit Do
			Else
				currentNode = currentNode.FirstNode
			End If
		Loop 
		
	End Sub
	
	Private Sub trwOptions_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trwOptions.AfterSelect
		'Select the root node
		Dim currentNode As TreeNode
		Dim m_CurrentRootNode As TreeNode
		currentNode = e.Node
		m_CurrentRootNode = currentNode
		Do 
			' Walks up to the root of the selected node, so the previous root can be compared with
			' it.
			If m_CurrentRootNode.Parent Is Nothing Then
				Exit Do
			Else
				m_CurrentRootNode = m_CurrentRootNode.Parent
			End If
		Loop 
		
		' Collapses the previous selection's root only when it differs from the new one and has
		' children. Its ImageIndex becomes 1, the closed-folder image used in the Select below.
		If Not LastSelectedNode Is Nothing Then
			'STEP 2
			Dim previousNode As TreeNode
			previousNode = LastSelectedNode
			'Walk previousNode up to the root node of the previous tree
			Do 
				If previousNode.Parent Is Nothing Then
					'Keep the parent expanded if it was opened by this node
					'(ie. if the roots are the same) and the current note is
					'expanded else close it and change it to a closed folder.
					If m_CurrentRootNode Is previousNode Then
						Exit Do
					End If
					If previousNode.GetNodeCount(True) > 0 Then
						'If the node has no child nodes don't bother changing it.  This means that when you have selected
						'a root node, then expand one of it's branches, and then select another node on the same root - so when
						'you look at the options you don't think you've expanded anything.
						previousNode.Collapse()
						previousNode.ImageIndex = 1
					End If
					Exit Do
				Else
					previousNode = previousNode.Parent
				End If
			Loop 
		End If
		'Expand the currently selected node.
		If Not currentNode.IsExpanded Then
			currentNode.Expand()
		End If
		NodeSelect(currentNode)
		
		' Only nodes showing image 0 or 1 swap between open (0) and closed (1). Nodes with other
		' images keep theirs.
		Select Case currentNode.ImageIndex
			Case 0, 1
				If currentNode.IsExpanded = True Then
					currentNode.ImageIndex = 0
				Else
					currentNode.ImageIndex = 1
				End If
		End Select
		
		' AfterExpand reads this field, so it must be assigned only after the Expand call above.
		' Otherwise expanding a root would always find the node itself as the previous selection.
		LastSelectedNode = currentNode
		
		If Not currentNode.Parent Is Nothing Then
			OpenParent(currentNode.Parent)
		End If
	End Sub
	
	''' <summary>
	''' Has no loading guard, so while ShowOptions fills the box this stores the text just read. The
	''' preview is not redrawn for this setting.
	''' </summary>
	Private Sub txtbmformbitmapsdirectory_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtbmformbitmapsdirectory.TextChanged
		g_objOptions.Bitmaps.Directory = txtbmformbitmapsdirectory.Text
	End Sub
	
    Private Overloads Sub txtBottomMargin_ValueChanged(ByVal value As Decimal) Handles txtBottomMargin.ValueChanged
        If g_LoadingOptions Then Exit Sub
        ' Skips the write and the costly preview redraw when the value equals what is already
        ' stored. The other three margin handlers do the same.
        If g_objOptions.PageLayout.Margins.Bottom = value Then Exit Sub
        g_objOptions.PageLayout.Margins.Bottom = value
        UpdatePreview(False, enSupportedLanguages.BASIC)
    End Sub

	Private Sub txtCoversheetFileName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCoversheetFileName.Leave
		'This is a costly operation so update it only if the user leaves the text
		'box, so that the update action is only performed once, typing occurs - the
		'typing update happens way to slowly.
		If g_LoadingOptions Then Exit Sub
        ' Stores the text and redraws on every leave, even when the name was not changed.
        g_objOptions.General.CoverSheetFileName = txtCoversheetFileName.Text
        UpdatePreview(False, enSupportedLanguages.BASIC)
	End Sub
	
	''' <summary>
	''' The setting is stored trimmed while the box keeps the user's spaces. It has no loading
	''' guard, so loading stores the trimmed copy of the saved text.
	''' </summary>
	Private Sub txtExcludeFiles_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExcludeFiles.TextChanged
		Dim strExcludeFiles As String
		strExcludeFiles = txtExcludeFiles.Text.Trim
		g_objOptions.General.ExcludeFiles = strExcludeFiles
	End Sub
	
    Private Overloads Sub txtLeftMargin_ValueChanged(ByVal value As Decimal) Handles txtLeftMargin.ValueChanged
        If g_LoadingOptions Then Exit Sub
        If g_objOptions.PageLayout.Margins.Left = value Then Exit Sub
        g_objOptions.PageLayout.Margins.Left = value
        UpdatePreview(False, enSupportedLanguages.BASIC)
    End Sub

	Private Sub txtLineNumberStep_ValueChanged(ByVal value As Decimal) Handles txtLineNumberStep.ValueChanged
		If Not g_LoadingOptions Then
            ' Convert.ToInt32 rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
            g_objOptions.LineNumbers.LineStep = System.Convert.ToInt32(value)
            UpdatePreview(False, enSupportedLanguages.BASIC)
		End If
		
	End Sub
	
    Private Overloads Sub txtRightMargin_ValueChanged(ByVal value As Decimal) Handles txtRightMargin.ValueChanged
        If g_LoadingOptions Then Exit Sub
        If g_objOptions.PageLayout.Margins.Right = value Then Exit Sub
        g_objOptions.PageLayout.Margins.Right = value
        UpdatePreview(False, enSupportedLanguages.BASIC)
    End Sub


    Private Overloads Sub txtTopMargin_ValueChanged(ByVal value As Decimal) Handles txtTopMargin.ValueChanged
        If g_LoadingOptions Then Exit Sub
        If g_objOptions.PageLayout.Margins.Top = value Then Exit Sub
        g_objOptions.PageLayout.Margins.Top = value
        UpdatePreview(False, enSupportedLanguages.BASIC)
    End Sub

	Private Sub txtWatermarkBitmapFile_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWatermarkBitmapFile.Leave
		'This is a costly operation so update it only if the user leaves the text
		'box, so that the update action is only performed once, typing occurs - the
		'typing update happens way to slowly.
		If g_LoadingOptions Then Exit Sub
        g_objOptions.General.WatermarkBitmapFile = txtWatermarkBitmapFile.Text
        UpdatePreview(False, enSupportedLanguages.BASIC)
	End Sub
#End Region 
	
End Class
