Option Compare Text

Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the page tree and the lists, wires the handlers that have no Handles clause, loads the
    ''' options into the controls and draws the preview. Called once, after New.
    ''' </summary>
    Friend Sub InitialiseForm()
        Dim i As Integer
        ' Languages and LanguageNames are parallel arrays paired by index, so they must stay the
        ' same length and order.
        Dim Languages() As enSupportedLanguages = {enSupportedLanguages.BASIC, enSupportedLanguages.CSHARP, enSupportedLanguages.JSHARP, enSupportedLanguages.HTML, enSupportedLanguages.CSS}
        Dim LanguageNames() As String = {"Visual Basic", "C#", "J#", "HTML", "CSS"}

        ' While this is set, the change handlers return early, so filling lists and boxes below
        ' writes nothing back to g_objOptions.
        g_LoadingOptions = True

        AddOptionNodes("Page Setup", tbMain_PageMargins, tbMain_HeaderFooter, tbMain_Print_Quality, tbMain_Line_Spacing)
        ' An empty folder name puts these pages at the top level of the tree, beside the folder
        ' nodes.
        AddOptionNodes("", tbMain_Fonts, tbMain_Line_Numbers, tbMain_Connecting_Lines, tbMain_Dividers)
        AddOptionNodes("Source Code", tbMain_Basic_Indenting, tbMain_CSharp_Indenting, tbMain_JSharp_Indenting, tbMain_HTML_Indenting, tbMain_XML_Indenting, tbMain_CSS_Indenting)
        AddOptionNodes("", tbMain_Bitmaps, tbMain_Coversheet, tbMain_Watermark, tbMain_Misc, tbMain_ExcludeFiles)

        ' Each ID is the enum's integer as text. The lstDividerFor lambda and
        ' DividerCheckedChanged turn it back into enDividers, and clrDividerLine_ColorChanged
        ' turns it into an Integer.
        lstDividerFor.Items.Add(New clsMultipleValues("Procedures", CStr(CInt(enDividers.PROCEDURES))))
        lstDividerFor.Items.Add(New clsMultipleValues("Classes and Modules", CStr(CInt(enDividers.CLASS_MODULES))))
        lstDividerFor.Items.Add(New clsMultipleValues("Namespaces", CStr(CInt(enDividers.NAMESPACES))))
        ' SetMeasuringSystem finds these entries by the IDs "in" and "cm".
        cboMeasuringSystem.Items.Add(New clsMultipleValues("Inches", "in"))
        cboMeasuringSystem.Items.Add(New clsMultipleValues("Centimetres", "cm"))
        For i = 0 To Languages.Length - 1
            cboPreviewLanguage.Items.Add(New clsMultipleValues(LanguageNames(i), CStr(CInt(Languages(i)))))
        Next
        SelectByID(cboPreviewLanguage, CStr(CInt(g_objOptions.General.PreviewLanguage)))
        For Each Family As FontFamily In FontFamily.Families
            cboFontName.Items.Add(Family.Name)
        Next
        ' Splitting on spaces gives 14 size strings. ShowFontsFor finds a size by its text, so
        ' size 10 selects index 4.
        cboFontSize.Items.AddRange("6 7 8 9 10 11 12 14 16 18 20 24 28 36".Split(" "c))
        ' The loop runs 0 to 10 inclusive, giving 11 thickness entries in each list.
        ' ShowDividerFor matches a divider's thickness against this text.
        For i = 0 To 10
            cboLines.Items.Add(CStr(i))
            cboDividerLines.Items.Add(CStr(i))
        Next
        cboBmFileExtensions.Items.AddRange(New Object() {"BMP", "GIF", "JPG"})
        For Each cmb As ComboBox In New ComboBox() {cmbHeaderLeft, cmbHeaderCentre, cmbHeaderRight, cmbFooterLeft, cmbFooterCentre, cmbFooterRight}
            cmb.Items.AddRange(New Object() {"{Blank}", "{Date}", "{Time}", "{Datetime}", "{Year}", "{Page Number}", "{Page Number Only}", _
                "{Solution Name}", "{Project Name}", "{Project Long Filename}", "{Project Short Filename}", "{Project Version}", "{Project Last Modified}", _
                "{ProjectItem Name}", "{ProjectItem Long Filename}", "{ProjectItem Short Filename}", "{ProjectItem Last Modified}"})
        Next

        ' These handlers have no Handles clause, so they do nothing until wired here.
        AddHandler cmdOK.Click, AddressOf cmdOKClick
        AddHandler cmdResetDefaults.Click, AddressOf cmdResetDefaultsClick
        AddHandler cmdCoversheetFileName.Click, AddressOf cmdCoversheetFileNameClick
        AddHandler cmdWatermarkBitmapFile.Click, AddressOf cmdWatermarkBitmapFileClick
        AddHandler cmdbmFormBitmapDirectory.Click, AddressOf cmdbmFormBitmapDirectoryClick
        AddHandler cmbPaperSizes.SelectedIndexChanged, AddressOf cmbPaperSizesSelectedIndexChanged
        ' The lambda drops the event arguments because DeviceChanged takes none.
        AddHandler cmbDevice.SelectedIndexChanged, Sub() DeviceChanged()
        ' All three buttons share one handler, which tells them apart by sender.
        For Each rbtn As RadioButton In New RadioButton() {rbtnDividerNone, rbtnDividerLine, rbtnDividerPage}
            AddHandler rbtn.CheckedChanged, AddressOf DividerCheckedChanged
        Next
        ' Header boxes react to both selection and text changes, while footer boxes react only to
        ' text changes.
        For Each cmb As ComboBox In New ComboBox() {cmbHeaderLeft, cmbHeaderCentre, cmbHeaderRight}
            AddHandler cmb.SelectedIndexChanged, AddressOf HeaderSelectionChanged
            AddHandler cmb.TextChanged, AddressOf HeaderTextChanged
        Next
        For Each cmb As ComboBox In New ComboBox() {cmbFooterLeft, cmbFooterCentre, cmbFooterRight}
            AddHandler cmb.TextChanged, AddressOf FooterTextChanged
        Next
        For Each txt As NumericUpDown In New NumericUpDown() {txtBasicIndentSize, txtCSharpIndentSize, txtJSharpIndentSize, txtHTMLIndentSize, txtXMLIndentSize, txtCSSIndentSize}
            AddHandler txt.ValueChanged, AddressOf IndentSizeChanged
        Next
        For Each txt As NumericUpDown In New NumericUpDown() {txtBasicTabSize, txtCSharpTabSize, txtJSharpTabSize, txtHTMLTabSize, txtXMLTabSize, txtCSSTabSize}
            AddHandler txt.ValueChanged, AddressOf TabSizeChanged
        Next
        For Each opt As RadioButton In New RadioButton() {optBasicIndentStyleNone, optBasicIndentStyleBlock, optBasicIndentStyleSmart, _
                optCSharpIndentStyleNone, optCSharpIndentStyleBlock, optCSharpIndentStyleSmart, optJSharpIndentStyleNone, optJSharpIndentStyleBlock, _
                optJSharpIndentStyleSmart, optHTMLIndentStyleNone, optHTMLIndentStyleBlock, optHTMLIndentStyleSmart, optCSSIndentStyleNone, _
                optCSSIndentStyleBlock, optCSSIndentStyleSmart}
            AddHandler opt.CheckedChanged, AddressOf IndentStyleChanged
        Next
        For Each opt As RadioButton In New RadioButton() {optIndexNone, optIndexEndOfProjectItem, optIndexEndOfProject, optIndexEndOfSolution, optIndexEndofPrintout}
            AddHandler opt.CheckedChanged, AddressOf IndexChanged
        Next
        ' Clearing a list's selection also raises SelectedIndexChanged, with no item, hence the
        ' Nothing check. Refresh False means picking a font does not redraw the preview.
        AddHandler lstFontFor.SelectedIndexChanged, Sub() If lstFontFor.SelectedItem IsNot Nothing Then ShowFontsFor(CType(lstFontFor.SelectedItem, clsMultipleValues).getID, False)
        AddHandler lstDividerFor.SelectedIndexChanged, Sub() If lstDividerFor.SelectedItem IsNot Nothing Then ShowDividerFor(CType(CType(lstDividerFor.SelectedItem, clsMultipleValues).getID, enDividers))

        ' The editor's indent and tab sizes (ShowOptions shows only the indent styles).
        Dim SizeBoxes() As NumericUpDown = {txtBasicIndentSize, txtBasicTabSize, txtCSharpIndentSize, txtCSharpTabSize, txtJSharpIndentSize, txtJSharpTabSize, _
            txtHTMLIndentSize, txtHTMLTabSize, txtXMLIndentSize, txtXMLTabSize, txtCSSIndentSize, txtCSSTabSize}
        ' SizeBoxes and Sizes pair up by index over 12 entries, so their orders must match. A
        ' NumericUpDown throws when given a Value outside its Minimum and Maximum.
        With g_objOptions
            Dim Sizes() As Integer = {.BasicIndentSize, .BasicTabSize, .CSharpIndentSize, .CSharpTabSize, .JSharpIndentSize, .JSharpTabSize, _
                .HTMLIndentSize, .HTMLTabSize, .XMLIndentSize, .XMLTabSize, .CSSIndentSize, .CSSTabSize}
            For i = 0 To SizeBoxes.Length - 1
                SizeBoxes(i).Value = Sizes(i)
            Next
        End With

        ' This raises SelectedIndexChanged, and the lambda wired above then calls ShowDividerFor
        ' for the first divider.
        lstDividerFor.SelectedIndex = 0
        chkHideASPNETFontItems.Checked = g_objOptions.General.HideASPNETFontItems
        ' This runs while the flag is still set, so selecting a paper size inside it does not
        ' write to the options or redraw the preview.
        DeviceChanged()
        ' From here on, the change handlers shown write control changes through to g_objOptions
        ' again.
        g_LoadingOptions = False

        ' Fills lstFontFor from the fonts and selects its first entry.
        chkHideASPNETFontItems_CheckedChanged(chkHideASPNETFontItems, EventArgs.Empty)
        ShowOptions()
        ' Nodes(0) is the Page Setup folder, added first. Its Tag is not a TabPage.
        trwOptions.SelectedNode = trwOptions.Nodes(0)
        UpdatePreview()
    End Sub

    ''' <summary>
    ''' Adds a node for each tab page, under a folder node when Folder is given. The node's Tag is
    ''' the page that NodeSelect shows.
    ''' </summary>
    Private Sub AddOptionNodes(ByVal Folder As String, ByVal ParamArray Pages() As TabPage)
        Dim Nodes As TreeNodeCollection = trwOptions.Nodes
        ' The folder gets image 1, and its child collection replaces Nodes, so the pages go under
        ' it.
        If Folder <> "" Then Nodes = Nodes.Add(Folder, Folder, 1).Nodes
        For Each Page As TabPage In Pages
            ' The key is the page's Name and the Tag is the page, which NodeSelect reads back.
            Nodes.Add(Page.Name, Page.Text, 2, 2).Tag = Page
        Next
    End Sub

    ''' <summary>
    ''' This is a linear search where the first match wins. With no match the selection stays as it
    ''' was. Every item must be a clsMultipleValues, or the cast throws.
    ''' </summary>
    Private Sub SelectByID(ByVal cbo As ComboBox, ByVal ID As String)
        For i As Integer = 0 To cbo.Items.Count - 1
            If CType(cbo.Items(i), clsMultipleValues).getID = ID Then
                cbo.SelectedIndex = i
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the name, size, colour and boldness of one font. The change handlers of those controls
    ''' are held back meanwhile, so nothing is written to the fonts.
    ''' </summary>
    Private Sub ShowFontsFor(ByVal FontFor As String, ByVal Refresh As Boolean)
        Dim objFont As clsFont = g_objOptions.Fonts.Font(FontFor)
        ' WasLoading is captured before the Nothing check, and the early exit changes no flag.
        Dim WasLoading As Boolean = g_LoadingOptions
        If objFont Is Nothing Then Exit Sub

        ' Both flags are raised because clrFonts_ColorChanged tests each one. g_LoadingOptions is
        ' restored afterwards rather than cleared, so a call made during InitialiseForm's loading
        ' keeps it set.
        g_LoadingOptions = True
        g_LoadingFonts = True
        ' IndexOf gives -1 for a name or size not in the list, such as CStr(10.5) = "10.5", and
        ' that clears the selection.
        cboFontName.SelectedIndex = cboFontName.Items.IndexOf(objFont.Name)
        cboFontSize.SelectedIndex = cboFontSize.Items.IndexOf(CStr(objFont.Size))
        clrFonts.Color = TranslateColor(objFont.Foreground)
        chkFontBold.Checked = objFont.Bold
        g_LoadingFonts = False
        g_LoadingOptions = WasLoading
        ' Only the chkUseEditorFonts path passes True; selecting in lstFontFor passes False.
        If Refresh Then UpdatePreview()
    End Sub

    ''' <summary>
    ''' Shows the kind, line thickness and colour of one divider, without writing them back.
    ''' </summary>
    Private Sub ShowDividerFor(ByVal DividerFor As enDividers)
        Dim Divider As stDivider = g_objOptions.Dividers(DividerFor)
        Dim WasLoading As Boolean = g_LoadingOptions

        g_LoadingOptions = True
        ' m_LoadingDivider makes DividerCheckedChanged return, and g_LoadingOptions makes
        ' clrDividerLine_ColorChanged return before storing anything.
        m_LoadingDivider = True
        ' A Kind matching none of the three leaves every button unchecked.
        rbtnDividerNone.Checked = (Divider.Kind = enDividerKind.DIVIDER_NONE)
        rbtnDividerLine.Checked = (Divider.Kind = enDividerKind.DIVIDER_LINE)
        rbtnDividerPage.Checked = (Divider.Kind = enDividerKind.DIVIDER_NEW_PAGE)
        clrDividerLine.Color = Divider.Line.Color
        cboDividerLines.SelectedIndex = cboDividerLines.Items.IndexOf(CStr(Divider.Line.Thickness))
        grpDividerLineAttributes.Visible = (Divider.Kind = enDividerKind.DIVIDER_LINE)
        m_LoadingDivider = False
        g_LoadingOptions = WasLoading
    End Sub

    ''' <summary>
    ''' Selects "in" or "cm" and sets the margin boxes' range for it: 0.3 to 10.5 inches.
    ''' </summary>
    Private Sub SetMeasuringSystem(ByVal MeasuringSystem As String)
        ' Any value other than "cm" is treated as inches.
        Dim Factor As Decimal = If(MeasuringSystem = "cm", 2.54D, 1D)

        SelectByID(cboMeasuringSystem, MeasuringSystem)
        For Each txt As ctrlDecimal.ctrlDecimal In New ctrlDecimal.ctrlDecimal() {txtTopMargin, txtBottomMargin, txtLeftMargin, txtRightMargin}
            ' For cm the limits are 0.762 rounded to 0.8, and 26.67 rounded to 26.7. For inches
            ' they are 0.3 and 10.5.
            txt.Minimum = Math.Round(0.3D * Factor, 1)
            txt.Maximum = Math.Round(10.5D * Factor, 1)
        Next
    End Sub

    ''' <summary>
    ''' Converts the four margins into the measuring system just chosen, from the other one.
    ''' </summary>
    Private Sub RecalculateMargins()
        ' MeasuringSystem must already hold the new unit while the margins are still in the old
        ' one. For example, 1 in becomes 2.54 cm, and 2 cm becomes 0.7874, rounded to 0.79 in.
        Dim Factor As Decimal = If(g_objOptions.PageLayout.Margins.MeasuringSystem = "cm", 2.54D, 1D / 2.54D)

        g_LoadingOptions = True
        ' The new unit's limits are set before the converted values are assigned to the boxes.
        SetMeasuringSystem(g_objOptions.PageLayout.Margins.MeasuringSystem)
        With g_objOptions.PageLayout.Margins
            .Top = Math.Round(.Top * Factor, 2)
            .Bottom = Math.Round(.Bottom * Factor, 2)
            .Left = Math.Round(.Left * Factor, 2)
            .Right = Math.Round(.Right * Factor, 2)
            ' ValidateMargins runs on the converted values before they reach the boxes.
            ValidateMargins()
            txtTopMargin.Value = .Top
            txtBottomMargin.Value = .Bottom
            txtLeftMargin.Value = .Left
            txtRightMargin.Value = .Right
        End With
        ' The flag is cleared here, not restored to an earlier value.
        g_LoadingOptions = False
    End Sub

    Private Sub SetDevice(ByVal Device As String)
        ' A device missing from the list leaves the selection as it was. A new selection raises
        ' SelectedIndexChanged, and the wired lambda then runs DeviceChanged.
        If cmbDevice.Items.Contains(Device) Then cmbDevice.SelectedItem = Device
    End Sub

    Private Sub SetPaperKind(ByVal Kind As Drawing.Printing.PaperKind)
        ' The kind is matched through its integer text, the same form DeviceChanged builds from
        ' RawKind, so A4 (9) looks for "9".
        SelectByID(cmbPaperSizes, CStr(CInt(Kind)))
    End Sub

    Private Sub NodeSelect(ByVal Node As TreeNode)
        ' Folder nodes carry no TabPage, so selecting one leaves the current tab showing.
        If TypeOf Node.Tag Is TabPage Then tbMain.SelectedTab = CType(Node.Tag, TabPage)
    End Sub

    ''' <summary>
    ''' Opens the node and its ancestors, each with the open-folder image.
    ''' </summary>
    Private Sub OpenParent(ByVal Node As TreeNode)
        ' The walk climbs until Parent is Nothing, past the root, and sets image 0 on the node
        ' itself as well.
        Do While Node IsNot Nothing
            If Not Node.IsExpanded Then Node.Expand()
            Node.ImageIndex = 0
            Node = Node.Parent
        Loop
    End Sub

End Class
