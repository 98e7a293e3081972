Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.trwOptions = New System.Windows.Forms.TreeView
        Me.imgOptions = New System.Windows.Forms.ImageList(Me.components)
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboPreviewLanguage = New System.Windows.Forms.ComboBox
        Me.S1PrintPreviewControl = New S1PrintPreviewControl.S1PrintPreviewControl
        Me.grpPrinter = New System.Windows.Forms.GroupBox
        Me.cmbDevice = New System.Windows.Forms.ComboBox
        Me.stMain = New System.Windows.Forms.StatusBar
        Me.progress = New System.Windows.Forms.StatusBarPanel
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdResetDefaults = New System.Windows.Forms.Button
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCopyIDEEditorFonts = New System.Windows.Forms.Button
        Me.dlgBrowseFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.tbMain_ExcludeFiles = New System.Windows.Forms.TabPage
        Me.grpExcludeFiles = New System.Windows.Forms.GroupBox
        Me.rtfExcludeFiles = New System.Windows.Forms.RichTextBox
        Me.txtExcludeFiles = New System.Windows.Forms.TextBox
        Me.tbMain_PageMargins = New System.Windows.Forms.TabPage
        Me.grpPaperSize = New System.Windows.Forms.GroupBox
        Me.cmbPaperSizes = New System.Windows.Forms.ComboBox
        Me.grpOrientation = New System.Windows.Forms.GroupBox
        Me.optPortraitOrientation = New System.Windows.Forms.RadioButton
        Me.optLandscapeOrientation = New System.Windows.Forms.RadioButton
        Me.imgPortraitOrientation = New System.Windows.Forms.PictureBox
        Me.imgLandscapeOrientation = New System.Windows.Forms.PictureBox
        Me.grpMargins = New System.Windows.Forms.GroupBox
        Me.lblMeasureIn = New System.Windows.Forms.Label
        Me.cboMeasuringSystem = New System.Windows.Forms.ComboBox
        Me.txtBottomMargin = New ctrlDecimal.ctrlDecimal
        Me.txtRightMargin = New ctrlDecimal.ctrlDecimal
        Me.txtLeftMargin = New ctrlDecimal.ctrlDecimal
        Me.txtTopMargin = New ctrlDecimal.ctrlDecimal
        Me.lblMarginBottom = New System.Windows.Forms.Label
        Me.lblMarginLegt = New System.Windows.Forms.Label
        Me.lblMarginRight = New System.Windows.Forms.Label
        Me.lblMarginTop = New System.Windows.Forms.Label
        Me.tbMain_Print_Quality = New System.Windows.Forms.TabPage
        Me.fraQuality = New System.Windows.Forms.GroupBox
        Me.optPrintQualityHigh = New System.Windows.Forms.RadioButton
        Me.optPrintQualityMedium = New System.Windows.Forms.RadioButton
        Me.optPrintQualityLow = New System.Windows.Forms.RadioButton
        Me.optPrintQualityDraft = New System.Windows.Forms.RadioButton
        Me.tbMain_Connecting_Lines = New System.Windows.Forms.TabPage
        Me.grpLineAttributes = New System.Windows.Forms.GroupBox
        Me.clrLines = New Belvenex.ColorPicker.ColorPicker
        Me.chkPrintConnections = New System.Windows.Forms.CheckBox
        Me.lblLineColor = New System.Windows.Forms.Label
        Me.lblThickness = New System.Windows.Forms.Label
        Me.cboLines = New System.Windows.Forms.ComboBox
        Me.tbMain_CSS_Indenting = New System.Windows.Forms.TabPage
        Me.grpCSSIndenting = New System.Windows.Forms.GroupBox
        Me.grpCSSIndentSettings = New System.Windows.Forms.GroupBox
        Me.txtCSSIndenting = New System.Windows.Forms.TextBox
        Me.lblCSSIndentSize = New System.Windows.Forms.Label
        Me.lblCSSTabsize = New System.Windows.Forms.Label
        Me.optCSSIndentStyleNone = New System.Windows.Forms.RadioButton
        Me.optCSSIndentStyleBlock = New System.Windows.Forms.RadioButton
        Me.optCSSIndentStyleSmart = New System.Windows.Forms.RadioButton
        Me.txtCSSIndentSize = New System.Windows.Forms.NumericUpDown
        Me.txtCSSTabSize = New System.Windows.Forms.NumericUpDown
        Me.chkCSSFormatSourceCode = New System.Windows.Forms.CheckBox
        Me.tbMain_XML_Indenting = New System.Windows.Forms.TabPage
        Me.grpXMLIndenting = New System.Windows.Forms.GroupBox
        Me.grpXMLCurrentSettings = New System.Windows.Forms.GroupBox
        Me.txtXMLNotice = New System.Windows.Forms.TextBox
        Me.optXMLIndentStyleNone = New System.Windows.Forms.RadioButton
        Me.optXMLIndentStyleBlock = New System.Windows.Forms.RadioButton
        Me.optXMLIndentStyleSmart = New System.Windows.Forms.RadioButton
        Me.lblXMLIndentSize = New System.Windows.Forms.Label
        Me.txtXMLIndentSize = New System.Windows.Forms.NumericUpDown
        Me.txtXMLTabSize = New System.Windows.Forms.NumericUpDown
        Me.lblXMLTabSize = New System.Windows.Forms.Label
        Me.chkXMLFormatSourceCode = New System.Windows.Forms.CheckBox
        Me.tbMain_HTML_Indenting = New System.Windows.Forms.TabPage
        Me.grpHTMLIndenting = New System.Windows.Forms.GroupBox
        Me.grpHTMLIndentSettings = New System.Windows.Forms.GroupBox
        Me.txtHTMLNotice = New System.Windows.Forms.TextBox
        Me.optHTMLIndentStyleNone = New System.Windows.Forms.RadioButton
        Me.optHTMLIndentStyleBlock = New System.Windows.Forms.RadioButton
        Me.optHTMLIndentStyleSmart = New System.Windows.Forms.RadioButton
        Me.lblHTMLIndentSize = New System.Windows.Forms.Label
        Me.txtHTMLIndentSize = New System.Windows.Forms.NumericUpDown
        Me.txtHTMLTabSize = New System.Windows.Forms.NumericUpDown
        Me.lblHTMLTabsize = New System.Windows.Forms.Label
        Me.chkHTMLFormatSourceCode = New System.Windows.Forms.CheckBox
        Me.tbMain_HeaderFooter = New System.Windows.Forms.TabPage
        Me.fraHeader = New System.Windows.Forms.GroupBox
        Me.lblHeaderNotice = New System.Windows.Forms.Label
        Me.fraFooter = New System.Windows.Forms.GroupBox
        Me.cmbFooterCentre = New System.Windows.Forms.ComboBox
        Me.cmbFooterLeft = New System.Windows.Forms.ComboBox
        Me.cmbFooterRight = New System.Windows.Forms.ComboBox
        Me.lblCenterFooter = New System.Windows.Forms.Label
        Me.lblLeftFooter = New System.Windows.Forms.Label
        Me.lblRightFotter = New System.Windows.Forms.Label
        Me.cmbHeaderCentre = New System.Windows.Forms.ComboBox
        Me.cmbHeaderRight = New System.Windows.Forms.ComboBox
        Me.cmbHeaderLeft = New System.Windows.Forms.ComboBox
        Me.lblRightHeader = New System.Windows.Forms.Label
        Me.lblCenterHeader = New System.Windows.Forms.Label
        Me.lblLeftHeader = New System.Windows.Forms.Label
        Me.tbMain_Bitmaps = New System.Windows.Forms.TabPage
        Me.fraBitmaps = New System.Windows.Forms.GroupBox
        Me.lblAlignment = New System.Windows.Forms.Label
        Me.tbAlignment = New System.Windows.Forms.ToolBar
        Me.tbLeftAlignBitmap = New System.Windows.Forms.ToolBarButton
        Me.tbCenterAlignBitmap = New System.Windows.Forms.ToolBarButton
        Me.tbRightAlignBitmap = New System.Windows.Forms.ToolBarButton
        Me.imgToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.cboBmFileExtensions = New System.Windows.Forms.ComboBox
        Me.cmdbmFormBitmapDirectory = New System.Windows.Forms.Button
        Me.txtbmformbitmapsdirectory = New System.Windows.Forms.TextBox
        Me.chkbmIncludeFormBitmaps = New System.Windows.Forms.CheckBox
        Me.lblBitmapsExtension = New System.Windows.Forms.Label
        Me.lblBitmapsDirectory = New System.Windows.Forms.Label
        Me.tbMain_CSharp_Indenting = New System.Windows.Forms.TabPage
        Me.grpCSharpIndenting = New System.Windows.Forms.GroupBox
        Me.grpCSharpIndentSettings = New System.Windows.Forms.GroupBox
        Me.txtCSharpNotice = New System.Windows.Forms.TextBox
        Me.optCSharpIndentStyleNone = New System.Windows.Forms.RadioButton
        Me.optCSharpIndentStyleBlock = New System.Windows.Forms.RadioButton
        Me.optCSharpIndentStyleSmart = New System.Windows.Forms.RadioButton
        Me.lblCSharpIndentSize = New System.Windows.Forms.Label
        Me.txtCSharpIndentSize = New System.Windows.Forms.NumericUpDown
        Me.txtCSharpTabSize = New System.Windows.Forms.NumericUpDown
        Me.lblCSharpTabsize = New System.Windows.Forms.Label
        Me.chkCSharpFormatSourceCode = New System.Windows.Forms.CheckBox
        Me.tbMain_Dividers = New System.Windows.Forms.TabPage
        Me.grpDividers = New System.Windows.Forms.GroupBox
        Me.rbtnDividerPage = New System.Windows.Forms.RadioButton
        Me.lblDividerFor = New System.Windows.Forms.Label
        Me.rbtnDividerLine = New System.Windows.Forms.RadioButton
        Me.rbtnDividerNone = New System.Windows.Forms.RadioButton
        Me.lstDividerFor = New System.Windows.Forms.ListBox
        Me.grpDividerLineAttributes = New System.Windows.Forms.GroupBox
        Me.clrDividerLine = New Belvenex.ColorPicker.ColorPicker
        Me.lblDividerColor = New System.Windows.Forms.Label
        Me.lblLineThickness = New System.Windows.Forms.Label
        Me.cboDividerLines = New System.Windows.Forms.ComboBox
        Me.tbMain_Watermark = New System.Windows.Forms.TabPage
        Me.grpWatermarks = New System.Windows.Forms.GroupBox
        Me.chkRenderWatermark = New System.Windows.Forms.CheckBox
        Me.lblWatermarkBitmapFilename = New System.Windows.Forms.Label
        Me.txtWatermarkBitmapFile = New System.Windows.Forms.TextBox
        Me.cmdWatermarkBitmapFile = New System.Windows.Forms.Button
        Me.tbMain_Coversheet = New System.Windows.Forms.TabPage
        Me.grpCoversheet = New System.Windows.Forms.GroupBox
        Me.chkRenderCoversheet = New System.Windows.Forms.CheckBox
        Me.lblCoversheetFilename = New System.Windows.Forms.Label
        Me.cmdCoversheetFileName = New System.Windows.Forms.Button
        Me.txtCoversheetFileName = New System.Windows.Forms.TextBox
        Me.tbMain_Line_Spacing = New System.Windows.Forms.TabPage
        Me.fraLineSpacing = New System.Windows.Forms.GroupBox
        Me.optLineSpacingPoint5 = New System.Windows.Forms.RadioButton
        Me.optLineSpacingDouble = New System.Windows.Forms.RadioButton
        Me.optLineSpacing1Point5 = New System.Windows.Forms.RadioButton
        Me.optLineSpacingSingle = New System.Windows.Forms.RadioButton
        Me.tbMain_JSharp_Indenting = New System.Windows.Forms.TabPage
        Me.grpJSharpIndenting = New System.Windows.Forms.GroupBox
        Me.grpJSharpIndentingCurrentSettings = New System.Windows.Forms.GroupBox
        Me.txtJSharpNotice = New System.Windows.Forms.TextBox
        Me.txtJSharpTabSize = New System.Windows.Forms.NumericUpDown
        Me.txtJSharpIndentSize = New System.Windows.Forms.NumericUpDown
        Me.lblJSharpTabSize = New System.Windows.Forms.Label
        Me.lblJSharpIndentSize = New System.Windows.Forms.Label
        Me.optJSharpIndentStyleSmart = New System.Windows.Forms.RadioButton
        Me.optJSharpIndentStyleBlock = New System.Windows.Forms.RadioButton
        Me.optJSharpIndentStyleNone = New System.Windows.Forms.RadioButton
        Me.chkJSharpFormatSourceCode = New System.Windows.Forms.CheckBox
        Me.tbMain_Misc = New System.Windows.Forms.TabPage
        Me.grpProcedures = New System.Windows.Forms.GroupBox
        Me.chkOutputCodeInClosedOutlines = New System.Windows.Forms.CheckBox
        Me.grpProduceIndex = New System.Windows.Forms.GroupBox
        Me.optIndexEndofPrintout = New System.Windows.Forms.RadioButton
        Me.optIndexEndOfSolution = New System.Windows.Forms.RadioButton
        Me.optIndexEndOfProject = New System.Windows.Forms.RadioButton
        Me.optIndexEndOfProjectItem = New System.Windows.Forms.RadioButton
        Me.optIndexNone = New System.Windows.Forms.RadioButton
        Me.chkKeepProcLinesTogether = New System.Windows.Forms.CheckBox
        Me.chkPrintTOC = New System.Windows.Forms.CheckBox
        Me.chkPrintGeneratedCode = New System.Windows.Forms.CheckBox
        Me.tbMain_Basic_Indenting = New System.Windows.Forms.TabPage
        Me.grpBasicIndenting = New System.Windows.Forms.GroupBox
        Me.chkBasicFormatSourceCode = New System.Windows.Forms.CheckBox
        Me.grpBasicIndentingCurrentSettings = New System.Windows.Forms.GroupBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.lblBasicIndentSize = New System.Windows.Forms.Label
        Me.lblBasicTabSize = New System.Windows.Forms.Label
        Me.txtBasicIndentSize = New System.Windows.Forms.NumericUpDown
        Me.optBasicIndentStyleBlock = New System.Windows.Forms.RadioButton
        Me.txtBasicTabSize = New System.Windows.Forms.NumericUpDown
        Me.optBasicIndentStyleNone = New System.Windows.Forms.RadioButton
        Me.optBasicIndentStyleSmart = New System.Windows.Forms.RadioButton
        Me.tbMain_Fonts = New System.Windows.Forms.TabPage
        Me.fraFonts = New System.Windows.Forms.GroupBox
        Me.chkFontBold = New System.Windows.Forms.CheckBox
        Me.clrFonts = New Belvenex.ColorPicker.ColorPicker
        Me.chkHideASPNETFontItems = New System.Windows.Forms.CheckBox
        Me.chkUseEditorFonts = New System.Windows.Forms.CheckBox
        Me.lblColor = New System.Windows.Forms.Label
        Me.chkMonochromePrinting = New System.Windows.Forms.CheckBox
        Me.cboFontName = New System.Windows.Forms.ComboBox
        Me.cboFontSize = New System.Windows.Forms.ComboBox
        Me.lstFontFor = New System.Windows.Forms.ListBox
        Me.lblSize = New System.Windows.Forms.Label
        Me.lblFontsfor = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.tbMain_Line_Numbers = New System.Windows.Forms.TabPage
        Me.grpGeneral = New System.Windows.Forms.GroupBox
        Me.lblLineInterval = New System.Windows.Forms.Label
        Me.txtLineNumberStep = New ctrlDecimal.ctrlDecimal
        Me.chkPrintLineNumbers = New System.Windows.Forms.CheckBox
        Me.grpResetLineNumbers = New System.Windows.Forms.GroupBox
        Me.optResetLineNumbersStartOfProjectItem = New System.Windows.Forms.RadioButton
        Me.optResetLineNumbersStartOfProcedure = New System.Windows.Forms.RadioButton
        Me.optResetLineNumbersNever = New System.Windows.Forms.RadioButton
        Me.tbMain = New System.Windows.Forms.TabControl
        Me.grpOptions.SuspendLayout()
        Me.grpPrinter.SuspendLayout()
        CType(Me.progress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbMain_ExcludeFiles.SuspendLayout()
        Me.grpExcludeFiles.SuspendLayout()
        Me.tbMain_PageMargins.SuspendLayout()
        Me.grpPaperSize.SuspendLayout()
        Me.grpOrientation.SuspendLayout()
        CType(Me.imgPortraitOrientation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgLandscapeOrientation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMargins.SuspendLayout()
        Me.tbMain_Print_Quality.SuspendLayout()
        Me.fraQuality.SuspendLayout()
        Me.tbMain_Connecting_Lines.SuspendLayout()
        Me.grpLineAttributes.SuspendLayout()
        Me.tbMain_CSS_Indenting.SuspendLayout()
        Me.grpCSSIndenting.SuspendLayout()
        Me.grpCSSIndentSettings.SuspendLayout()
        CType(Me.txtCSSIndentSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCSSTabSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbMain_XML_Indenting.SuspendLayout()
        Me.grpXMLIndenting.SuspendLayout()
        Me.grpXMLCurrentSettings.SuspendLayout()
        CType(Me.txtXMLIndentSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtXMLTabSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbMain_HTML_Indenting.SuspendLayout()
        Me.grpHTMLIndenting.SuspendLayout()
        Me.grpHTMLIndentSettings.SuspendLayout()
        CType(Me.txtHTMLIndentSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHTMLTabSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbMain_HeaderFooter.SuspendLayout()
        Me.fraHeader.SuspendLayout()
        Me.fraFooter.SuspendLayout()
        Me.tbMain_Bitmaps.SuspendLayout()
        Me.fraBitmaps.SuspendLayout()
        Me.tbMain_CSharp_Indenting.SuspendLayout()
        Me.grpCSharpIndenting.SuspendLayout()
        Me.grpCSharpIndentSettings.SuspendLayout()
        CType(Me.txtCSharpIndentSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCSharpTabSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbMain_Dividers.SuspendLayout()
        Me.grpDividers.SuspendLayout()
        Me.grpDividerLineAttributes.SuspendLayout()
        Me.tbMain_Watermark.SuspendLayout()
        Me.grpWatermarks.SuspendLayout()
        Me.tbMain_Coversheet.SuspendLayout()
        Me.grpCoversheet.SuspendLayout()
        Me.tbMain_Line_Spacing.SuspendLayout()
        Me.fraLineSpacing.SuspendLayout()
        Me.tbMain_JSharp_Indenting.SuspendLayout()
        Me.grpJSharpIndenting.SuspendLayout()
        Me.grpJSharpIndentingCurrentSettings.SuspendLayout()
        CType(Me.txtJSharpTabSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtJSharpIndentSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbMain_Misc.SuspendLayout()
        Me.grpProcedures.SuspendLayout()
        Me.grpProduceIndex.SuspendLayout()
        Me.tbMain_Basic_Indenting.SuspendLayout()
        Me.grpBasicIndenting.SuspendLayout()
        Me.grpBasicIndentingCurrentSettings.SuspendLayout()
        CType(Me.txtBasicIndentSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBasicTabSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbMain_Fonts.SuspendLayout()
        Me.fraFonts.SuspendLayout()
        Me.tbMain_Line_Numbers.SuspendLayout()
        Me.grpGeneral.SuspendLayout()
        Me.grpResetLineNumbers.SuspendLayout()
        Me.tbMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'trwOptions
        '
        Me.trwOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.trwOptions.BackColor = System.Drawing.SystemColors.Window
        Me.trwOptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trwOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.trwOptions.HideSelection = False
        Me.trwOptions.ImageIndex = 0
        Me.trwOptions.ImageList = Me.imgOptions
        Me.trwOptions.Location = New System.Drawing.Point(3, 2)
        Me.trwOptions.Name = "trwOptions"
        Me.trwOptions.SelectedImageIndex = 0
        Me.trwOptions.ShowPlusMinus = False
        Me.trwOptions.ShowRootLines = False
        Me.trwOptions.Size = New System.Drawing.Size(250, 250)
        Me.trwOptions.TabIndex = 0
        '
        'imgOptions
        '
        Me.imgOptions.ImageStream = CType(resources.GetObject("imgOptions.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgOptions.TransparentColor = System.Drawing.Color.Transparent
        Me.imgOptions.Images.SetKeyName(0, "")
        Me.imgOptions.Images.SetKeyName(1, "")
        Me.imgOptions.Images.SetKeyName(2, "")
        Me.imgOptions.Images.SetKeyName(3, "")
        '
        'grpOptions
        '
        Me.grpOptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOptions.Controls.Add(Me.Label1)
        Me.grpOptions.Controls.Add(Me.cboPreviewLanguage)
        Me.grpOptions.Controls.Add(Me.S1PrintPreviewControl)
        Me.grpOptions.Location = New System.Drawing.Point(259, 56)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(622, 625)
        Me.grpOptions.TabIndex = 3
        Me.grpOptions.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(353, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Show Preview In:"
        '
        'cboPreviewLanguage
        '
        Me.cboPreviewLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPreviewLanguage.FormattingEnabled = True
        Me.cboPreviewLanguage.Location = New System.Drawing.Point(453, 14)
        Me.cboPreviewLanguage.Name = "cboPreviewLanguage"
        Me.cboPreviewLanguage.Size = New System.Drawing.Size(161, 21)
        Me.cboPreviewLanguage.TabIndex = 1
        '
        'S1PrintPreviewControl
        '
        Me.S1PrintPreviewControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.S1PrintPreviewControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.S1PrintPreviewControl.ExportFileName = Nothing
        Me.S1PrintPreviewControl.Location = New System.Drawing.Point(12, 41)
        Me.S1PrintPreviewControl.Name = "S1PrintPreviewControl"
        Me.S1PrintPreviewControl.NavigationPanel = True
        Me.S1PrintPreviewControl.ShowToolBars = True
        Me.S1PrintPreviewControl.Size = New System.Drawing.Size(602, 584)
        Me.S1PrintPreviewControl.TabIndex = 2
        Me.S1PrintPreviewControl.ZoomFactor = 0.42813257295935037
        Me.S1PrintPreviewControl.ZoomMode = C1.Win.C1Preview.ZoomModeEnum.WholePage
        '
        'grpPrinter
        '
        Me.grpPrinter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPrinter.Controls.Add(Me.cmbDevice)
        Me.grpPrinter.Location = New System.Drawing.Point(259, 2)
        Me.grpPrinter.Name = "grpPrinter"
        Me.grpPrinter.Size = New System.Drawing.Size(622, 48)
        Me.grpPrinter.TabIndex = 2
        Me.grpPrinter.TabStop = False
        Me.grpPrinter.Text = "Printer:"
        '
        'cmbDevice
        '
        Me.cmbDevice.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDevice.FormattingEnabled = True
        Me.cmbDevice.ItemHeight = 13
        Me.cmbDevice.Location = New System.Drawing.Point(12, 16)
        Me.cmbDevice.Name = "cmbDevice"
        Me.cmbDevice.Size = New System.Drawing.Size(606, 21)
        Me.cmbDevice.TabIndex = 0
        '
        'stMain
        '
        Me.stMain.Location = New System.Drawing.Point(0, 660)
        Me.stMain.Name = "stMain"
        Me.stMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.progress})
        Me.stMain.Size = New System.Drawing.Size(882, 33)
        Me.stMain.TabIndex = 4
        '
        'progress
        '
        Me.progress.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.progress.Name = "progress"
        Me.progress.Width = 10
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(811, 665)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(62, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdResetDefaults
        '
        Me.cmdResetDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdResetDefaults.Location = New System.Drawing.Point(3, 665)
        Me.cmdResetDefaults.Name = "cmdResetDefaults"
        Me.cmdResetDefaults.Size = New System.Drawing.Size(134, 26)
        Me.cmdResetDefaults.TabIndex = 5
        Me.cmdResetDefaults.Text = "Reset Default Settings"
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.FileName = "OpenFileDialog1"
        '
        'cmdCopyIDEEditorFonts
        '
        Me.cmdCopyIDEEditorFonts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCopyIDEEditorFonts.Location = New System.Drawing.Point(48, 182)
        Me.cmdCopyIDEEditorFonts.Name = "cmdCopyIDEEditorFonts"
        Me.cmdCopyIDEEditorFonts.Size = New System.Drawing.Size(182, 23)
        Me.cmdCopyIDEEditorFonts.TabIndex = 2
        Me.cmdCopyIDEEditorFonts.Text = "Copy IDE Editor Font settings"
        Me.ToolTips.SetToolTip(Me.cmdCopyIDEEditorFonts, "Copy the Font attributes from the IDE Editor")
        Me.cmdCopyIDEEditorFonts.UseVisualStyleBackColor = True
        '
        'tbMain_ExcludeFiles
        '
        Me.tbMain_ExcludeFiles.Controls.Add(Me.grpExcludeFiles)
        Me.tbMain_ExcludeFiles.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_ExcludeFiles.Name = "tbMain_ExcludeFiles"
        Me.tbMain_ExcludeFiles.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_ExcludeFiles.TabIndex = 18
        Me.tbMain_ExcludeFiles.Text = "Exclude Folders and Files"
        Me.tbMain_ExcludeFiles.UseVisualStyleBackColor = True
        '
        'grpExcludeFiles
        '
        Me.grpExcludeFiles.Controls.Add(Me.rtfExcludeFiles)
        Me.grpExcludeFiles.Controls.Add(Me.txtExcludeFiles)
        Me.grpExcludeFiles.Location = New System.Drawing.Point(0, 4)
        Me.grpExcludeFiles.Name = "grpExcludeFiles"
        Me.grpExcludeFiles.Size = New System.Drawing.Size(243, 366)
        Me.grpExcludeFiles.TabIndex = 0
        Me.grpExcludeFiles.TabStop = False
        Me.grpExcludeFiles.Text = "Patterns to exclude folders and files:"
        '
        'rtfExcludeFiles
        '
        Me.rtfExcludeFiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtfExcludeFiles.BackColor = System.Drawing.SystemColors.Window
        Me.rtfExcludeFiles.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfExcludeFiles.ForeColor = System.Drawing.Color.RoyalBlue
        Me.rtfExcludeFiles.Location = New System.Drawing.Point(6, 143)
        Me.rtfExcludeFiles.Name = "rtfExcludeFiles"
        Me.rtfExcludeFiles.Size = New System.Drawing.Size(230, 217)
        Me.rtfExcludeFiles.TabIndex = 1
        Me.rtfExcludeFiles.Text = resources.GetString("rtfExcludeFiles.Text")
        '
        'txtExcludeFiles
        '
        Me.txtExcludeFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtExcludeFiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExcludeFiles.Location = New System.Drawing.Point(9, 20)
        Me.txtExcludeFiles.Multiline = True
        Me.txtExcludeFiles.Name = "txtExcludeFiles"
        Me.txtExcludeFiles.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtExcludeFiles.Size = New System.Drawing.Size(228, 117)
        Me.txtExcludeFiles.TabIndex = 0
        '
        'tbMain_PageMargins
        '
        Me.tbMain_PageMargins.Controls.Add(Me.grpPaperSize)
        Me.tbMain_PageMargins.Controls.Add(Me.grpOrientation)
        Me.tbMain_PageMargins.Controls.Add(Me.grpMargins)
        Me.tbMain_PageMargins.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_PageMargins.Name = "tbMain_PageMargins"
        Me.tbMain_PageMargins.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_PageMargins.TabIndex = 17
        Me.tbMain_PageMargins.Text = "Page Layout"
        Me.tbMain_PageMargins.UseVisualStyleBackColor = True
        '
        'grpPaperSize
        '
        Me.grpPaperSize.Controls.Add(Me.cmbPaperSizes)
        Me.grpPaperSize.Location = New System.Drawing.Point(3, 3)
        Me.grpPaperSize.Name = "grpPaperSize"
        Me.grpPaperSize.Size = New System.Drawing.Size(246, 55)
        Me.grpPaperSize.TabIndex = 0
        Me.grpPaperSize.TabStop = False
        Me.grpPaperSize.Text = "Paper Size:"
        '
        'cmbPaperSizes
        '
        Me.cmbPaperSizes.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPaperSizes.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbPaperSizes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPaperSizes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbPaperSizes.FormattingEnabled = True
        Me.cmbPaperSizes.ItemHeight = 13
        Me.cmbPaperSizes.Location = New System.Drawing.Point(8, 23)
        Me.cmbPaperSizes.Name = "cmbPaperSizes"
        Me.cmbPaperSizes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbPaperSizes.Size = New System.Drawing.Size(216, 21)
        Me.cmbPaperSizes.TabIndex = 0
        '
        'grpOrientation
        '
        Me.grpOrientation.Controls.Add(Me.optPortraitOrientation)
        Me.grpOrientation.Controls.Add(Me.optLandscapeOrientation)
        Me.grpOrientation.Controls.Add(Me.imgPortraitOrientation)
        Me.grpOrientation.Controls.Add(Me.imgLandscapeOrientation)
        Me.grpOrientation.Location = New System.Drawing.Point(3, 64)
        Me.grpOrientation.Name = "grpOrientation"
        Me.grpOrientation.Size = New System.Drawing.Size(246, 66)
        Me.grpOrientation.TabIndex = 1
        Me.grpOrientation.TabStop = False
        Me.grpOrientation.Text = "Page Orientation:"
        '
        'optPortraitOrientation
        '
        Me.optPortraitOrientation.BackColor = System.Drawing.Color.Transparent
        Me.optPortraitOrientation.CausesValidation = False
        Me.optPortraitOrientation.Cursor = System.Windows.Forms.Cursors.Default
        Me.optPortraitOrientation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPortraitOrientation.Location = New System.Drawing.Point(16, 19)
        Me.optPortraitOrientation.Name = "optPortraitOrientation"
        Me.optPortraitOrientation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optPortraitOrientation.Size = New System.Drawing.Size(75, 21)
        Me.optPortraitOrientation.TabIndex = 0
        Me.optPortraitOrientation.Text = "P&ortrait"
        Me.optPortraitOrientation.UseVisualStyleBackColor = False
        '
        'optLandscapeOrientation
        '
        Me.optLandscapeOrientation.BackColor = System.Drawing.Color.Transparent
        Me.optLandscapeOrientation.CausesValidation = False
        Me.optLandscapeOrientation.Cursor = System.Windows.Forms.Cursors.Default
        Me.optLandscapeOrientation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLandscapeOrientation.Location = New System.Drawing.Point(97, 20)
        Me.optLandscapeOrientation.Name = "optLandscapeOrientation"
        Me.optLandscapeOrientation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optLandscapeOrientation.Size = New System.Drawing.Size(83, 18)
        Me.optLandscapeOrientation.TabIndex = 1
        Me.optLandscapeOrientation.Text = "&Landscape"
        Me.optLandscapeOrientation.UseVisualStyleBackColor = False
        '
        'imgPortraitOrientation
        '
        Me.imgPortraitOrientation.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgPortraitOrientation.Image = CType(resources.GetObject("imgPortraitOrientation.Image"), System.Drawing.Image)
        Me.imgPortraitOrientation.Location = New System.Drawing.Point(192, 19)
        Me.imgPortraitOrientation.Name = "imgPortraitOrientation"
        Me.imgPortraitOrientation.Size = New System.Drawing.Size(32, 36)
        Me.imgPortraitOrientation.TabIndex = 122
        Me.imgPortraitOrientation.TabStop = False
        '
        'imgLandscapeOrientation
        '
        Me.imgLandscapeOrientation.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgLandscapeOrientation.Image = CType(resources.GetObject("imgLandscapeOrientation.Image"), System.Drawing.Image)
        Me.imgLandscapeOrientation.Location = New System.Drawing.Point(192, 19)
        Me.imgLandscapeOrientation.Name = "imgLandscapeOrientation"
        Me.imgLandscapeOrientation.Size = New System.Drawing.Size(32, 32)
        Me.imgLandscapeOrientation.TabIndex = 123
        Me.imgLandscapeOrientation.TabStop = False
        Me.imgLandscapeOrientation.Visible = False
        '
        'grpMargins
        '
        Me.grpMargins.Controls.Add(Me.lblMeasureIn)
        Me.grpMargins.Controls.Add(Me.cboMeasuringSystem)
        Me.grpMargins.Controls.Add(Me.txtBottomMargin)
        Me.grpMargins.Controls.Add(Me.txtRightMargin)
        Me.grpMargins.Controls.Add(Me.txtLeftMargin)
        Me.grpMargins.Controls.Add(Me.txtTopMargin)
        Me.grpMargins.Controls.Add(Me.lblMarginBottom)
        Me.grpMargins.Controls.Add(Me.lblMarginLegt)
        Me.grpMargins.Controls.Add(Me.lblMarginRight)
        Me.grpMargins.Controls.Add(Me.lblMarginTop)
        Me.grpMargins.Location = New System.Drawing.Point(3, 136)
        Me.grpMargins.Name = "grpMargins"
        Me.grpMargins.Size = New System.Drawing.Size(246, 146)
        Me.grpMargins.TabIndex = 2
        Me.grpMargins.TabStop = False
        Me.grpMargins.Text = "Page Margins:"
        '
        'lblMeasureIn
        '
        Me.lblMeasureIn.AutoSize = True
        Me.lblMeasureIn.BackColor = System.Drawing.Color.Transparent
        Me.lblMeasureIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMeasureIn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMeasureIn.Location = New System.Drawing.Point(12, 26)
        Me.lblMeasureIn.Name = "lblMeasureIn"
        Me.lblMeasureIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMeasureIn.Size = New System.Drawing.Size(60, 13)
        Me.lblMeasureIn.TabIndex = 0
        Me.lblMeasureIn.Text = "Measure &In"
        Me.lblMeasureIn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboMeasuringSystem
        '
        Me.cboMeasuringSystem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMeasuringSystem.FormattingEnabled = True
        Me.cboMeasuringSystem.ItemHeight = 13
        Me.cboMeasuringSystem.Location = New System.Drawing.Point(73, 20)
        Me.cboMeasuringSystem.Name = "cboMeasuringSystem"
        Me.cboMeasuringSystem.Size = New System.Drawing.Size(149, 21)
        Me.cboMeasuringSystem.Sorted = True
        Me.cboMeasuringSystem.TabIndex = 1
        '
        'txtBottomMargin
        '
        Me.txtBottomMargin.DecimalPlaces = 2
        Me.txtBottomMargin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBottomMargin.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.txtBottomMargin.Location = New System.Drawing.Point(73, 68)
        Me.txtBottomMargin.Maximum = New Decimal(New Integer() {105, 0, 0, 65536})
        Me.txtBottomMargin.Minimum = New Decimal(New Integer() {3, 0, 0, 65536})
        Me.txtBottomMargin.Name = "txtBottomMargin"
        Me.txtBottomMargin.Size = New System.Drawing.Size(72, 24)
        Me.txtBottomMargin.TabIndex = 5
        Me.txtBottomMargin.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'txtRightMargin
        '
        Me.txtRightMargin.DecimalPlaces = 2
        Me.txtRightMargin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRightMargin.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.txtRightMargin.Location = New System.Drawing.Point(73, 116)
        Me.txtRightMargin.Maximum = New Decimal(New Integer() {105, 0, 0, 65536})
        Me.txtRightMargin.Minimum = New Decimal(New Integer() {3, 0, 0, 65536})
        Me.txtRightMargin.Name = "txtRightMargin"
        Me.txtRightMargin.Size = New System.Drawing.Size(72, 24)
        Me.txtRightMargin.TabIndex = 9
        Me.txtRightMargin.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'txtLeftMargin
        '
        Me.txtLeftMargin.DecimalPlaces = 2
        Me.txtLeftMargin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLeftMargin.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.txtLeftMargin.Location = New System.Drawing.Point(73, 92)
        Me.txtLeftMargin.Maximum = New Decimal(New Integer() {105, 0, 0, 65536})
        Me.txtLeftMargin.Minimum = New Decimal(New Integer() {3, 0, 0, 65536})
        Me.txtLeftMargin.Name = "txtLeftMargin"
        Me.txtLeftMargin.Size = New System.Drawing.Size(72, 24)
        Me.txtLeftMargin.TabIndex = 7
        Me.txtLeftMargin.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'txtTopMargin
        '
        Me.txtTopMargin.DecimalPlaces = 2
        Me.txtTopMargin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTopMargin.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.txtTopMargin.Location = New System.Drawing.Point(73, 44)
        Me.txtTopMargin.Maximum = New Decimal(New Integer() {105, 0, 0, 65536})
        Me.txtTopMargin.Minimum = New Decimal(New Integer() {3, 0, 0, 65536})
        Me.txtTopMargin.Name = "txtTopMargin"
        Me.txtTopMargin.Size = New System.Drawing.Size(72, 24)
        Me.txtTopMargin.TabIndex = 3
        Me.txtTopMargin.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'lblMarginBottom
        '
        Me.lblMarginBottom.BackColor = System.Drawing.Color.Transparent
        Me.lblMarginBottom.Location = New System.Drawing.Point(20, 72)
        Me.lblMarginBottom.Name = "lblMarginBottom"
        Me.lblMarginBottom.Size = New System.Drawing.Size(48, 14)
        Me.lblMarginBottom.TabIndex = 4
        Me.lblMarginBottom.Text = "B&ottom"
        Me.lblMarginBottom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMarginLegt
        '
        Me.lblMarginLegt.BackColor = System.Drawing.Color.Transparent
        Me.lblMarginLegt.Location = New System.Drawing.Point(30, 96)
        Me.lblMarginLegt.Name = "lblMarginLegt"
        Me.lblMarginLegt.Size = New System.Drawing.Size(37, 14)
        Me.lblMarginLegt.TabIndex = 6
        Me.lblMarginLegt.Text = "&Left"
        Me.lblMarginLegt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMarginRight
        '
        Me.lblMarginRight.BackColor = System.Drawing.Color.Transparent
        Me.lblMarginRight.Location = New System.Drawing.Point(30, 120)
        Me.lblMarginRight.Name = "lblMarginRight"
        Me.lblMarginRight.Size = New System.Drawing.Size(37, 16)
        Me.lblMarginRight.TabIndex = 8
        Me.lblMarginRight.Text = "&Right"
        Me.lblMarginRight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMarginTop
        '
        Me.lblMarginTop.BackColor = System.Drawing.Color.Transparent
        Me.lblMarginTop.Location = New System.Drawing.Point(30, 48)
        Me.lblMarginTop.Name = "lblMarginTop"
        Me.lblMarginTop.Size = New System.Drawing.Size(37, 14)
        Me.lblMarginTop.TabIndex = 2
        Me.lblMarginTop.Text = "&Top"
        Me.lblMarginTop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbMain_Print_Quality
        '
        Me.tbMain_Print_Quality.Controls.Add(Me.fraQuality)
        Me.tbMain_Print_Quality.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_Print_Quality.Name = "tbMain_Print_Quality"
        Me.tbMain_Print_Quality.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_Print_Quality.TabIndex = 16
        Me.tbMain_Print_Quality.Text = "Print Quality"
        Me.tbMain_Print_Quality.UseVisualStyleBackColor = True
        '
        'fraQuality
        '
        Me.fraQuality.BackColor = System.Drawing.SystemColors.Control
        Me.fraQuality.Controls.Add(Me.optPrintQualityHigh)
        Me.fraQuality.Controls.Add(Me.optPrintQualityMedium)
        Me.fraQuality.Controls.Add(Me.optPrintQualityLow)
        Me.fraQuality.Controls.Add(Me.optPrintQualityDraft)
        Me.fraQuality.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraQuality.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraQuality.Location = New System.Drawing.Point(0, 0)
        Me.fraQuality.Name = "fraQuality"
        Me.fraQuality.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraQuality.Size = New System.Drawing.Size(248, 373)
        Me.fraQuality.TabIndex = 0
        Me.fraQuality.TabStop = False
        Me.fraQuality.Text = "Print Quality:"
        '
        'optPrintQualityHigh
        '
        Me.optPrintQualityHigh.BackColor = System.Drawing.SystemColors.Control
        Me.optPrintQualityHigh.Cursor = System.Windows.Forms.Cursors.Default
        Me.optPrintQualityHigh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPrintQualityHigh.Location = New System.Drawing.Point(20, 94)
        Me.optPrintQualityHigh.Name = "optPrintQualityHigh"
        Me.optPrintQualityHigh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optPrintQualityHigh.Size = New System.Drawing.Size(73, 24)
        Me.optPrintQualityHigh.TabIndex = 3
        Me.optPrintQualityHigh.Text = "High"
        Me.optPrintQualityHigh.UseVisualStyleBackColor = False
        '
        'optPrintQualityMedium
        '
        Me.optPrintQualityMedium.BackColor = System.Drawing.SystemColors.Control
        Me.optPrintQualityMedium.Checked = True
        Me.optPrintQualityMedium.Cursor = System.Windows.Forms.Cursors.Default
        Me.optPrintQualityMedium.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPrintQualityMedium.Location = New System.Drawing.Point(20, 69)
        Me.optPrintQualityMedium.Name = "optPrintQualityMedium"
        Me.optPrintQualityMedium.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optPrintQualityMedium.Size = New System.Drawing.Size(73, 24)
        Me.optPrintQualityMedium.TabIndex = 2
        Me.optPrintQualityMedium.TabStop = True
        Me.optPrintQualityMedium.Text = "Meduim"
        Me.optPrintQualityMedium.UseVisualStyleBackColor = False
        '
        'optPrintQualityLow
        '
        Me.optPrintQualityLow.BackColor = System.Drawing.SystemColors.Control
        Me.optPrintQualityLow.Cursor = System.Windows.Forms.Cursors.Default
        Me.optPrintQualityLow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPrintQualityLow.Location = New System.Drawing.Point(20, 44)
        Me.optPrintQualityLow.Name = "optPrintQualityLow"
        Me.optPrintQualityLow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optPrintQualityLow.Size = New System.Drawing.Size(73, 24)
        Me.optPrintQualityLow.TabIndex = 1
        Me.optPrintQualityLow.Text = "Low"
        Me.optPrintQualityLow.UseVisualStyleBackColor = False
        '
        'optPrintQualityDraft
        '
        Me.optPrintQualityDraft.BackColor = System.Drawing.SystemColors.Control
        Me.optPrintQualityDraft.Cursor = System.Windows.Forms.Cursors.Default
        Me.optPrintQualityDraft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPrintQualityDraft.Location = New System.Drawing.Point(20, 19)
        Me.optPrintQualityDraft.Name = "optPrintQualityDraft"
        Me.optPrintQualityDraft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optPrintQualityDraft.Size = New System.Drawing.Size(73, 24)
        Me.optPrintQualityDraft.TabIndex = 0
        Me.optPrintQualityDraft.Text = "Draft"
        Me.optPrintQualityDraft.UseVisualStyleBackColor = False
        '
        'tbMain_Connecting_Lines
        '
        Me.tbMain_Connecting_Lines.Controls.Add(Me.grpLineAttributes)
        Me.tbMain_Connecting_Lines.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_Connecting_Lines.Name = "tbMain_Connecting_Lines"
        Me.tbMain_Connecting_Lines.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_Connecting_Lines.TabIndex = 15
        Me.tbMain_Connecting_Lines.Text = "Connecting Lines"
        Me.tbMain_Connecting_Lines.UseVisualStyleBackColor = True
        '
        'grpLineAttributes
        '
        Me.grpLineAttributes.Controls.Add(Me.clrLines)
        Me.grpLineAttributes.Controls.Add(Me.chkPrintConnections)
        Me.grpLineAttributes.Controls.Add(Me.lblLineColor)
        Me.grpLineAttributes.Controls.Add(Me.lblThickness)
        Me.grpLineAttributes.Controls.Add(Me.cboLines)
        Me.grpLineAttributes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpLineAttributes.Location = New System.Drawing.Point(0, 0)
        Me.grpLineAttributes.Name = "grpLineAttributes"
        Me.grpLineAttributes.Size = New System.Drawing.Size(248, 373)
        Me.grpLineAttributes.TabIndex = 0
        Me.grpLineAttributes.TabStop = False
        Me.grpLineAttributes.Text = "Connecting Lines:"
        '
        'clrLines
        '
        Me.clrLines.Location = New System.Drawing.Point(102, 70)
        Me.clrLines.Name = "clrLines"
        Me.clrLines.Size = New System.Drawing.Size(134, 24)
        Me.clrLines.TabIndex = 4
        '
        'chkPrintConnections
        '
        Me.chkPrintConnections.BackColor = System.Drawing.Color.Transparent
        Me.chkPrintConnections.Checked = True
        Me.chkPrintConnections.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPrintConnections.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPrintConnections.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPrintConnections.Location = New System.Drawing.Point(12, 22)
        Me.chkPrintConnections.Name = "chkPrintConnections"
        Me.chkPrintConnections.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPrintConnections.Size = New System.Drawing.Size(210, 17)
        Me.chkPrintConnections.TabIndex = 0
        Me.chkPrintConnections.Text = "Draw connecting lines"
        Me.chkPrintConnections.UseVisualStyleBackColor = False
        '
        'lblLineColor
        '
        Me.lblLineColor.AutoSize = True
        Me.lblLineColor.BackColor = System.Drawing.Color.Transparent
        Me.lblLineColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLineColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLineColor.Location = New System.Drawing.Point(49, 70)
        Me.lblLineColor.Name = "lblLineColor"
        Me.lblLineColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLineColor.Size = New System.Drawing.Size(53, 13)
        Me.lblLineColor.TabIndex = 3
        Me.lblLineColor.Text = "Line color"
        Me.lblLineColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblThickness
        '
        Me.lblThickness.AutoSize = True
        Me.lblThickness.BackColor = System.Drawing.Color.Transparent
        Me.lblThickness.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblThickness.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblThickness.Location = New System.Drawing.Point(27, 44)
        Me.lblThickness.Name = "lblThickness"
        Me.lblThickness.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblThickness.Size = New System.Drawing.Size(75, 13)
        Me.lblThickness.TabIndex = 1
        Me.lblThickness.Text = "Line thickness"
        Me.lblThickness.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboLines
        '
        Me.cboLines.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLines.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLines.FormattingEnabled = True
        Me.cboLines.Location = New System.Drawing.Point(102, 44)
        Me.cboLines.Name = "cboLines"
        Me.cboLines.Size = New System.Drawing.Size(134, 21)
        Me.cboLines.TabIndex = 2
        '
        'tbMain_CSS_Indenting
        '
        Me.tbMain_CSS_Indenting.Controls.Add(Me.grpCSSIndenting)
        Me.tbMain_CSS_Indenting.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_CSS_Indenting.Name = "tbMain_CSS_Indenting"
        Me.tbMain_CSS_Indenting.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_CSS_Indenting.TabIndex = 14
        Me.tbMain_CSS_Indenting.Text = "CSS Indenting"
        Me.tbMain_CSS_Indenting.UseVisualStyleBackColor = True
        '
        'grpCSSIndenting
        '
        Me.grpCSSIndenting.Controls.Add(Me.grpCSSIndentSettings)
        Me.grpCSSIndenting.Controls.Add(Me.chkCSSFormatSourceCode)
        Me.grpCSSIndenting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpCSSIndenting.Location = New System.Drawing.Point(0, 0)
        Me.grpCSSIndenting.Name = "grpCSSIndenting"
        Me.grpCSSIndenting.Size = New System.Drawing.Size(248, 373)
        Me.grpCSSIndenting.TabIndex = 0
        Me.grpCSSIndenting.TabStop = False
        Me.grpCSSIndenting.Text = "CSS Indenting:"
        '
        'grpCSSIndentSettings
        '
        Me.grpCSSIndentSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCSSIndentSettings.Controls.Add(Me.txtCSSIndenting)
        Me.grpCSSIndentSettings.Controls.Add(Me.lblCSSIndentSize)
        Me.grpCSSIndentSettings.Controls.Add(Me.lblCSSTabsize)
        Me.grpCSSIndentSettings.Controls.Add(Me.optCSSIndentStyleNone)
        Me.grpCSSIndentSettings.Controls.Add(Me.optCSSIndentStyleBlock)
        Me.grpCSSIndentSettings.Controls.Add(Me.optCSSIndentStyleSmart)
        Me.grpCSSIndentSettings.Controls.Add(Me.txtCSSIndentSize)
        Me.grpCSSIndentSettings.Controls.Add(Me.txtCSSTabSize)
        Me.grpCSSIndentSettings.Location = New System.Drawing.Point(12, 48)
        Me.grpCSSIndentSettings.Name = "grpCSSIndentSettings"
        Me.grpCSSIndentSettings.Size = New System.Drawing.Size(226, 315)
        Me.grpCSSIndentSettings.TabIndex = 1
        Me.grpCSSIndentSettings.TabStop = False
        Me.grpCSSIndentSettings.Text = "Current Settings:"
        '
        'txtCSSIndenting
        '
        Me.txtCSSIndenting.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtCSSIndenting.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCSSIndenting.Location = New System.Drawing.Point(14, 82)
        Me.txtCSSIndenting.Multiline = True
        Me.txtCSSIndenting.Name = "txtCSSIndenting"
        Me.txtCSSIndenting.ReadOnly = True
        Me.txtCSSIndenting.Size = New System.Drawing.Size(202, 95)
        Me.txtCSSIndenting.TabIndex = 7
        Me.txtCSSIndenting.Text = "These are some of your current indenting settings in the IDE for this language. I" & _
            "f you change these settings here they will also be changed in the IDE."
        '
        'lblCSSIndentSize
        '
        Me.lblCSSIndentSize.BackColor = System.Drawing.Color.Transparent
        Me.lblCSSIndentSize.Location = New System.Drawing.Point(94, 24)
        Me.lblCSSIndentSize.Name = "lblCSSIndentSize"
        Me.lblCSSIndentSize.Size = New System.Drawing.Size(62, 20)
        Me.lblCSSIndentSize.TabIndex = 1
        Me.lblCSSIndentSize.Text = "Indent size"
        Me.lblCSSIndentSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCSSTabsize
        '
        Me.lblCSSTabsize.BackColor = System.Drawing.Color.Transparent
        Me.lblCSSTabsize.Location = New System.Drawing.Point(94, 46)
        Me.lblCSSTabsize.Name = "lblCSSTabsize"
        Me.lblCSSTabsize.Size = New System.Drawing.Size(62, 20)
        Me.lblCSSTabsize.TabIndex = 4
        Me.lblCSSTabsize.Text = "Tab size"
        Me.lblCSSTabsize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optCSSIndentStyleNone
        '
        Me.optCSSIndentStyleNone.BackColor = System.Drawing.Color.Transparent
        Me.optCSSIndentStyleNone.Checked = True
        Me.optCSSIndentStyleNone.Location = New System.Drawing.Point(14, 24)
        Me.optCSSIndentStyleNone.Name = "optCSSIndentStyleNone"
        Me.optCSSIndentStyleNone.Size = New System.Drawing.Size(60, 16)
        Me.optCSSIndentStyleNone.TabIndex = 0
        Me.optCSSIndentStyleNone.TabStop = True
        Me.optCSSIndentStyleNone.Text = "None"
        Me.optCSSIndentStyleNone.UseVisualStyleBackColor = False
        '
        'optCSSIndentStyleBlock
        '
        Me.optCSSIndentStyleBlock.BackColor = System.Drawing.Color.Transparent
        Me.optCSSIndentStyleBlock.Location = New System.Drawing.Point(14, 42)
        Me.optCSSIndentStyleBlock.Name = "optCSSIndentStyleBlock"
        Me.optCSSIndentStyleBlock.Size = New System.Drawing.Size(60, 16)
        Me.optCSSIndentStyleBlock.TabIndex = 3
        Me.optCSSIndentStyleBlock.Text = "Block"
        Me.optCSSIndentStyleBlock.UseVisualStyleBackColor = False
        '
        'optCSSIndentStyleSmart
        '
        Me.optCSSIndentStyleSmart.BackColor = System.Drawing.Color.Transparent
        Me.optCSSIndentStyleSmart.Location = New System.Drawing.Point(14, 60)
        Me.optCSSIndentStyleSmart.Name = "optCSSIndentStyleSmart"
        Me.optCSSIndentStyleSmart.Size = New System.Drawing.Size(60, 16)
        Me.optCSSIndentStyleSmart.TabIndex = 6
        Me.optCSSIndentStyleSmart.Text = "Smart"
        Me.optCSSIndentStyleSmart.UseVisualStyleBackColor = False
        '
        'txtCSSIndentSize
        '
        Me.txtCSSIndentSize.Location = New System.Drawing.Point(160, 46)
        Me.txtCSSIndentSize.Name = "txtCSSIndentSize"
        Me.txtCSSIndentSize.Size = New System.Drawing.Size(46, 20)
        Me.txtCSSIndentSize.TabIndex = 5
        Me.txtCSSIndentSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCSSTabSize
        '
        Me.txtCSSTabSize.Location = New System.Drawing.Point(160, 24)
        Me.txtCSSTabSize.Name = "txtCSSTabSize"
        Me.txtCSSTabSize.Size = New System.Drawing.Size(46, 20)
        Me.txtCSSTabSize.TabIndex = 2
        Me.txtCSSTabSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkCSSFormatSourceCode
        '
        Me.chkCSSFormatSourceCode.BackColor = System.Drawing.Color.Transparent
        Me.chkCSSFormatSourceCode.Location = New System.Drawing.Point(12, 20)
        Me.chkCSSFormatSourceCode.Name = "chkCSSFormatSourceCode"
        Me.chkCSSFormatSourceCode.Size = New System.Drawing.Size(216, 20)
        Me.chkCSSFormatSourceCode.TabIndex = 0
        Me.chkCSSFormatSourceCode.Text = "Format source code"
        Me.chkCSSFormatSourceCode.UseVisualStyleBackColor = False
        '
        'tbMain_XML_Indenting
        '
        Me.tbMain_XML_Indenting.Controls.Add(Me.grpXMLIndenting)
        Me.tbMain_XML_Indenting.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_XML_Indenting.Name = "tbMain_XML_Indenting"
        Me.tbMain_XML_Indenting.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_XML_Indenting.TabIndex = 13
        Me.tbMain_XML_Indenting.Text = "XML Indenting:"
        Me.tbMain_XML_Indenting.UseVisualStyleBackColor = True
        '
        'grpXMLIndenting
        '
        Me.grpXMLIndenting.Controls.Add(Me.grpXMLCurrentSettings)
        Me.grpXMLIndenting.Controls.Add(Me.chkXMLFormatSourceCode)
        Me.grpXMLIndenting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpXMLIndenting.Location = New System.Drawing.Point(0, 0)
        Me.grpXMLIndenting.Name = "grpXMLIndenting"
        Me.grpXMLIndenting.Size = New System.Drawing.Size(248, 373)
        Me.grpXMLIndenting.TabIndex = 0
        Me.grpXMLIndenting.TabStop = False
        Me.grpXMLIndenting.Text = "XML Indenting:"
        '
        'grpXMLCurrentSettings
        '
        Me.grpXMLCurrentSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpXMLCurrentSettings.Controls.Add(Me.txtXMLNotice)
        Me.grpXMLCurrentSettings.Controls.Add(Me.optXMLIndentStyleNone)
        Me.grpXMLCurrentSettings.Controls.Add(Me.optXMLIndentStyleBlock)
        Me.grpXMLCurrentSettings.Controls.Add(Me.optXMLIndentStyleSmart)
        Me.grpXMLCurrentSettings.Controls.Add(Me.lblXMLIndentSize)
        Me.grpXMLCurrentSettings.Controls.Add(Me.txtXMLIndentSize)
        Me.grpXMLCurrentSettings.Controls.Add(Me.txtXMLTabSize)
        Me.grpXMLCurrentSettings.Controls.Add(Me.lblXMLTabSize)
        Me.grpXMLCurrentSettings.Location = New System.Drawing.Point(12, 48)
        Me.grpXMLCurrentSettings.Name = "grpXMLCurrentSettings"
        Me.grpXMLCurrentSettings.Size = New System.Drawing.Size(226, 315)
        Me.grpXMLCurrentSettings.TabIndex = 1
        Me.grpXMLCurrentSettings.TabStop = False
        Me.grpXMLCurrentSettings.Text = "Current Settings:"
        '
        'txtXMLNotice
        '
        Me.txtXMLNotice.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtXMLNotice.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtXMLNotice.Location = New System.Drawing.Point(14, 82)
        Me.txtXMLNotice.Multiline = True
        Me.txtXMLNotice.Name = "txtXMLNotice"
        Me.txtXMLNotice.ReadOnly = True
        Me.txtXMLNotice.Size = New System.Drawing.Size(202, 95)
        Me.txtXMLNotice.TabIndex = 7
        Me.txtXMLNotice.Text = "These are some of your current indenting settings in the IDE for this language. I" & _
            "f you change these settings here they will also be changed in the IDE."
        '
        'optXMLIndentStyleNone
        '
        Me.optXMLIndentStyleNone.BackColor = System.Drawing.Color.Transparent
        Me.optXMLIndentStyleNone.Checked = True
        Me.optXMLIndentStyleNone.Location = New System.Drawing.Point(14, 24)
        Me.optXMLIndentStyleNone.Name = "optXMLIndentStyleNone"
        Me.optXMLIndentStyleNone.Size = New System.Drawing.Size(60, 16)
        Me.optXMLIndentStyleNone.TabIndex = 0
        Me.optXMLIndentStyleNone.TabStop = True
        Me.optXMLIndentStyleNone.Text = "None"
        Me.optXMLIndentStyleNone.UseVisualStyleBackColor = False
        '
        'optXMLIndentStyleBlock
        '
        Me.optXMLIndentStyleBlock.BackColor = System.Drawing.Color.Transparent
        Me.optXMLIndentStyleBlock.Location = New System.Drawing.Point(14, 42)
        Me.optXMLIndentStyleBlock.Name = "optXMLIndentStyleBlock"
        Me.optXMLIndentStyleBlock.Size = New System.Drawing.Size(60, 16)
        Me.optXMLIndentStyleBlock.TabIndex = 3
        Me.optXMLIndentStyleBlock.Text = "Block"
        Me.optXMLIndentStyleBlock.UseVisualStyleBackColor = False
        '
        'optXMLIndentStyleSmart
        '
        Me.optXMLIndentStyleSmart.BackColor = System.Drawing.Color.Transparent
        Me.optXMLIndentStyleSmart.Location = New System.Drawing.Point(14, 60)
        Me.optXMLIndentStyleSmart.Name = "optXMLIndentStyleSmart"
        Me.optXMLIndentStyleSmart.Size = New System.Drawing.Size(60, 16)
        Me.optXMLIndentStyleSmart.TabIndex = 6
        Me.optXMLIndentStyleSmart.Text = "Smart"
        Me.optXMLIndentStyleSmart.UseVisualStyleBackColor = False
        '
        'lblXMLIndentSize
        '
        Me.lblXMLIndentSize.BackColor = System.Drawing.Color.Transparent
        Me.lblXMLIndentSize.Location = New System.Drawing.Point(94, 24)
        Me.lblXMLIndentSize.Name = "lblXMLIndentSize"
        Me.lblXMLIndentSize.Size = New System.Drawing.Size(62, 20)
        Me.lblXMLIndentSize.TabIndex = 1
        Me.lblXMLIndentSize.Text = "Indent size"
        Me.lblXMLIndentSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtXMLIndentSize
        '
        Me.txtXMLIndentSize.Location = New System.Drawing.Point(160, 46)
        Me.txtXMLIndentSize.Name = "txtXMLIndentSize"
        Me.txtXMLIndentSize.Size = New System.Drawing.Size(46, 20)
        Me.txtXMLIndentSize.TabIndex = 5
        Me.txtXMLIndentSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtXMLTabSize
        '
        Me.txtXMLTabSize.Location = New System.Drawing.Point(160, 24)
        Me.txtXMLTabSize.Name = "txtXMLTabSize"
        Me.txtXMLTabSize.Size = New System.Drawing.Size(46, 20)
        Me.txtXMLTabSize.TabIndex = 2
        Me.txtXMLTabSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblXMLTabSize
        '
        Me.lblXMLTabSize.BackColor = System.Drawing.Color.Transparent
        Me.lblXMLTabSize.Location = New System.Drawing.Point(94, 46)
        Me.lblXMLTabSize.Name = "lblXMLTabSize"
        Me.lblXMLTabSize.Size = New System.Drawing.Size(62, 20)
        Me.lblXMLTabSize.TabIndex = 4
        Me.lblXMLTabSize.Text = "Tab size"
        Me.lblXMLTabSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkXMLFormatSourceCode
        '
        Me.chkXMLFormatSourceCode.BackColor = System.Drawing.Color.Transparent
        Me.chkXMLFormatSourceCode.Location = New System.Drawing.Point(12, 20)
        Me.chkXMLFormatSourceCode.Name = "chkXMLFormatSourceCode"
        Me.chkXMLFormatSourceCode.Size = New System.Drawing.Size(216, 20)
        Me.chkXMLFormatSourceCode.TabIndex = 0
        Me.chkXMLFormatSourceCode.Text = "Format source code"
        Me.chkXMLFormatSourceCode.UseVisualStyleBackColor = False
        '
        'tbMain_HTML_Indenting
        '
        Me.tbMain_HTML_Indenting.Controls.Add(Me.grpHTMLIndenting)
        Me.tbMain_HTML_Indenting.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_HTML_Indenting.Name = "tbMain_HTML_Indenting"
        Me.tbMain_HTML_Indenting.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_HTML_Indenting.TabIndex = 12
        Me.tbMain_HTML_Indenting.Text = "HTML Indenting"
        Me.tbMain_HTML_Indenting.UseVisualStyleBackColor = True
        '
        'grpHTMLIndenting
        '
        Me.grpHTMLIndenting.Controls.Add(Me.grpHTMLIndentSettings)
        Me.grpHTMLIndenting.Controls.Add(Me.chkHTMLFormatSourceCode)
        Me.grpHTMLIndenting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpHTMLIndenting.Location = New System.Drawing.Point(0, 0)
        Me.grpHTMLIndenting.Name = "grpHTMLIndenting"
        Me.grpHTMLIndenting.Size = New System.Drawing.Size(248, 373)
        Me.grpHTMLIndenting.TabIndex = 0
        Me.grpHTMLIndenting.TabStop = False
        Me.grpHTMLIndenting.Text = "HTML Indenting:"
        '
        'grpHTMLIndentSettings
        '
        Me.grpHTMLIndentSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpHTMLIndentSettings.Controls.Add(Me.txtHTMLNotice)
        Me.grpHTMLIndentSettings.Controls.Add(Me.optHTMLIndentStyleNone)
        Me.grpHTMLIndentSettings.Controls.Add(Me.optHTMLIndentStyleBlock)
        Me.grpHTMLIndentSettings.Controls.Add(Me.optHTMLIndentStyleSmart)
        Me.grpHTMLIndentSettings.Controls.Add(Me.lblHTMLIndentSize)
        Me.grpHTMLIndentSettings.Controls.Add(Me.txtHTMLIndentSize)
        Me.grpHTMLIndentSettings.Controls.Add(Me.txtHTMLTabSize)
        Me.grpHTMLIndentSettings.Controls.Add(Me.lblHTMLTabsize)
        Me.grpHTMLIndentSettings.Location = New System.Drawing.Point(12, 48)
        Me.grpHTMLIndentSettings.Name = "grpHTMLIndentSettings"
        Me.grpHTMLIndentSettings.Size = New System.Drawing.Size(226, 315)
        Me.grpHTMLIndentSettings.TabIndex = 1
        Me.grpHTMLIndentSettings.TabStop = False
        Me.grpHTMLIndentSettings.Text = "Current Settings:"
        '
        'txtHTMLNotice
        '
        Me.txtHTMLNotice.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtHTMLNotice.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHTMLNotice.Location = New System.Drawing.Point(14, 82)
        Me.txtHTMLNotice.Multiline = True
        Me.txtHTMLNotice.Name = "txtHTMLNotice"
        Me.txtHTMLNotice.ReadOnly = True
        Me.txtHTMLNotice.Size = New System.Drawing.Size(202, 95)
        Me.txtHTMLNotice.TabIndex = 7
        Me.txtHTMLNotice.Text = "These are some of your current indenting settings in the IDE for this language. I" & _
            "f you change these settings here they will also be changed in the IDE."
        '
        'optHTMLIndentStyleNone
        '
        Me.optHTMLIndentStyleNone.BackColor = System.Drawing.Color.Transparent
        Me.optHTMLIndentStyleNone.Checked = True
        Me.optHTMLIndentStyleNone.Location = New System.Drawing.Point(14, 24)
        Me.optHTMLIndentStyleNone.Name = "optHTMLIndentStyleNone"
        Me.optHTMLIndentStyleNone.Size = New System.Drawing.Size(60, 16)
        Me.optHTMLIndentStyleNone.TabIndex = 0
        Me.optHTMLIndentStyleNone.TabStop = True
        Me.optHTMLIndentStyleNone.Text = "None"
        Me.optHTMLIndentStyleNone.UseVisualStyleBackColor = False
        '
        'optHTMLIndentStyleBlock
        '
        Me.optHTMLIndentStyleBlock.BackColor = System.Drawing.Color.Transparent
        Me.optHTMLIndentStyleBlock.Location = New System.Drawing.Point(14, 42)
        Me.optHTMLIndentStyleBlock.Name = "optHTMLIndentStyleBlock"
        Me.optHTMLIndentStyleBlock.Size = New System.Drawing.Size(60, 16)
        Me.optHTMLIndentStyleBlock.TabIndex = 3
        Me.optHTMLIndentStyleBlock.Text = "Block"
        Me.optHTMLIndentStyleBlock.UseVisualStyleBackColor = False
        '
        'optHTMLIndentStyleSmart
        '
        Me.optHTMLIndentStyleSmart.BackColor = System.Drawing.Color.Transparent
        Me.optHTMLIndentStyleSmart.Location = New System.Drawing.Point(14, 60)
        Me.optHTMLIndentStyleSmart.Name = "optHTMLIndentStyleSmart"
        Me.optHTMLIndentStyleSmart.Size = New System.Drawing.Size(60, 16)
        Me.optHTMLIndentStyleSmart.TabIndex = 6
        Me.optHTMLIndentStyleSmart.Text = "Smart"
        Me.optHTMLIndentStyleSmart.UseVisualStyleBackColor = False
        '
        'lblHTMLIndentSize
        '
        Me.lblHTMLIndentSize.BackColor = System.Drawing.Color.Transparent
        Me.lblHTMLIndentSize.Location = New System.Drawing.Point(94, 24)
        Me.lblHTMLIndentSize.Name = "lblHTMLIndentSize"
        Me.lblHTMLIndentSize.Size = New System.Drawing.Size(62, 20)
        Me.lblHTMLIndentSize.TabIndex = 1
        Me.lblHTMLIndentSize.Text = "Indent size"
        Me.lblHTMLIndentSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHTMLIndentSize
        '
        Me.txtHTMLIndentSize.Location = New System.Drawing.Point(160, 46)
        Me.txtHTMLIndentSize.Name = "txtHTMLIndentSize"
        Me.txtHTMLIndentSize.Size = New System.Drawing.Size(46, 20)
        Me.txtHTMLIndentSize.TabIndex = 5
        Me.txtHTMLIndentSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtHTMLTabSize
        '
        Me.txtHTMLTabSize.Location = New System.Drawing.Point(160, 24)
        Me.txtHTMLTabSize.Name = "txtHTMLTabSize"
        Me.txtHTMLTabSize.Size = New System.Drawing.Size(46, 20)
        Me.txtHTMLTabSize.TabIndex = 2
        Me.txtHTMLTabSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblHTMLTabsize
        '
        Me.lblHTMLTabsize.BackColor = System.Drawing.Color.Transparent
        Me.lblHTMLTabsize.Location = New System.Drawing.Point(94, 46)
        Me.lblHTMLTabsize.Name = "lblHTMLTabsize"
        Me.lblHTMLTabsize.Size = New System.Drawing.Size(62, 20)
        Me.lblHTMLTabsize.TabIndex = 4
        Me.lblHTMLTabsize.Text = "Tab size"
        Me.lblHTMLTabsize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkHTMLFormatSourceCode
        '
        Me.chkHTMLFormatSourceCode.BackColor = System.Drawing.Color.Transparent
        Me.chkHTMLFormatSourceCode.Location = New System.Drawing.Point(12, 20)
        Me.chkHTMLFormatSourceCode.Name = "chkHTMLFormatSourceCode"
        Me.chkHTMLFormatSourceCode.Size = New System.Drawing.Size(216, 20)
        Me.chkHTMLFormatSourceCode.TabIndex = 0
        Me.chkHTMLFormatSourceCode.Text = "Format source code"
        Me.chkHTMLFormatSourceCode.UseVisualStyleBackColor = False
        '
        'tbMain_HeaderFooter
        '
        Me.tbMain_HeaderFooter.Controls.Add(Me.fraHeader)
        Me.tbMain_HeaderFooter.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_HeaderFooter.Name = "tbMain_HeaderFooter"
        Me.tbMain_HeaderFooter.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_HeaderFooter.TabIndex = 11
        Me.tbMain_HeaderFooter.Text = "Header/Footer"
        Me.tbMain_HeaderFooter.UseVisualStyleBackColor = True
        '
        'fraHeader
        '
        Me.fraHeader.BackColor = System.Drawing.Color.Transparent
        Me.fraHeader.Controls.Add(Me.lblHeaderNotice)
        Me.fraHeader.Controls.Add(Me.fraFooter)
        Me.fraHeader.Controls.Add(Me.cmbHeaderCentre)
        Me.fraHeader.Controls.Add(Me.cmbHeaderRight)
        Me.fraHeader.Controls.Add(Me.cmbHeaderLeft)
        Me.fraHeader.Controls.Add(Me.lblRightHeader)
        Me.fraHeader.Controls.Add(Me.lblCenterHeader)
        Me.fraHeader.Controls.Add(Me.lblLeftHeader)
        Me.fraHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraHeader.Location = New System.Drawing.Point(0, 0)
        Me.fraHeader.Name = "fraHeader"
        Me.fraHeader.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraHeader.Size = New System.Drawing.Size(246, 282)
        Me.fraHeader.TabIndex = 0
        Me.fraHeader.TabStop = False
        Me.fraHeader.Text = "Header:"
        '
        'lblHeaderNotice
        '
        Me.lblHeaderNotice.BackColor = System.Drawing.Color.Transparent
        Me.lblHeaderNotice.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHeaderNotice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderNotice.ForeColor = System.Drawing.Color.Black
        Me.lblHeaderNotice.Location = New System.Drawing.Point(4, 233)
        Me.lblHeaderNotice.Name = "lblHeaderNotice"
        Me.lblHeaderNotice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHeaderNotice.Size = New System.Drawing.Size(236, 63)
        Me.lblHeaderNotice.TabIndex = 7
        Me.lblHeaderNotice.Text = "A header/footer is composed of three sections. The first section is left-justifie" & _
            "d, the second is centered, and the third is right justified."
        Me.lblHeaderNotice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fraFooter
        '
        Me.fraFooter.BackColor = System.Drawing.Color.Transparent
        Me.fraFooter.Controls.Add(Me.cmbFooterCentre)
        Me.fraFooter.Controls.Add(Me.cmbFooterLeft)
        Me.fraFooter.Controls.Add(Me.cmbFooterRight)
        Me.fraFooter.Controls.Add(Me.lblCenterFooter)
        Me.fraFooter.Controls.Add(Me.lblLeftFooter)
        Me.fraFooter.Controls.Add(Me.lblRightFotter)
        Me.fraFooter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraFooter.Location = New System.Drawing.Point(0, 110)
        Me.fraFooter.Name = "fraFooter"
        Me.fraFooter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraFooter.Size = New System.Drawing.Size(246, 106)
        Me.fraFooter.TabIndex = 6
        Me.fraFooter.TabStop = False
        Me.fraFooter.Text = "Footer:"
        '
        'cmbFooterCentre
        '
        Me.cmbFooterCentre.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFooterCentre.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFooterCentre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFooterCentre.FormattingEnabled = True
        Me.cmbFooterCentre.Location = New System.Drawing.Point(46, 44)
        Me.cmbFooterCentre.Name = "cmbFooterCentre"
        Me.cmbFooterCentre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFooterCentre.Size = New System.Drawing.Size(172, 21)
        Me.cmbFooterCentre.Sorted = True
        Me.cmbFooterCentre.TabIndex = 3
        Me.cmbFooterCentre.Text = "cmbFooterCentre"
        '
        'cmbFooterLeft
        '
        Me.cmbFooterLeft.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFooterLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFooterLeft.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFooterLeft.FormattingEnabled = True
        Me.cmbFooterLeft.Location = New System.Drawing.Point(46, 20)
        Me.cmbFooterLeft.Name = "cmbFooterLeft"
        Me.cmbFooterLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFooterLeft.Size = New System.Drawing.Size(172, 21)
        Me.cmbFooterLeft.Sorted = True
        Me.cmbFooterLeft.TabIndex = 1
        Me.cmbFooterLeft.Text = "cmbFooterLeft"
        '
        'cmbFooterRight
        '
        Me.cmbFooterRight.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFooterRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFooterRight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFooterRight.FormattingEnabled = True
        Me.cmbFooterRight.Location = New System.Drawing.Point(46, 68)
        Me.cmbFooterRight.Name = "cmbFooterRight"
        Me.cmbFooterRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFooterRight.Size = New System.Drawing.Size(172, 21)
        Me.cmbFooterRight.Sorted = True
        Me.cmbFooterRight.TabIndex = 5
        Me.cmbFooterRight.Text = "cmbFooterRight"
        '
        'lblCenterFooter
        '
        Me.lblCenterFooter.BackColor = System.Drawing.Color.Transparent
        Me.lblCenterFooter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCenterFooter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCenterFooter.Location = New System.Drawing.Point(2, 46)
        Me.lblCenterFooter.Name = "lblCenterFooter"
        Me.lblCenterFooter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCenterFooter.Size = New System.Drawing.Size(41, 15)
        Me.lblCenterFooter.TabIndex = 2
        Me.lblCenterFooter.Text = "Center"
        Me.lblCenterFooter.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLeftFooter
        '
        Me.lblLeftFooter.BackColor = System.Drawing.Color.Transparent
        Me.lblLeftFooter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLeftFooter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLeftFooter.Location = New System.Drawing.Point(2, 24)
        Me.lblLeftFooter.Name = "lblLeftFooter"
        Me.lblLeftFooter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLeftFooter.Size = New System.Drawing.Size(41, 15)
        Me.lblLeftFooter.TabIndex = 0
        Me.lblLeftFooter.Text = "Left"
        Me.lblLeftFooter.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblRightFotter
        '
        Me.lblRightFotter.BackColor = System.Drawing.Color.Transparent
        Me.lblRightFotter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRightFotter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRightFotter.Location = New System.Drawing.Point(10, 70)
        Me.lblRightFotter.Name = "lblRightFotter"
        Me.lblRightFotter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRightFotter.Size = New System.Drawing.Size(33, 15)
        Me.lblRightFotter.TabIndex = 4
        Me.lblRightFotter.Text = "Right"
        Me.lblRightFotter.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbHeaderCentre
        '
        Me.cmbHeaderCentre.BackColor = System.Drawing.SystemColors.Window
        Me.cmbHeaderCentre.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbHeaderCentre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbHeaderCentre.FormattingEnabled = True
        Me.cmbHeaderCentre.Location = New System.Drawing.Point(46, 44)
        Me.cmbHeaderCentre.Name = "cmbHeaderCentre"
        Me.cmbHeaderCentre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbHeaderCentre.Size = New System.Drawing.Size(172, 21)
        Me.cmbHeaderCentre.TabIndex = 3
        Me.cmbHeaderCentre.Text = "cmbHeaderCentre"
        '
        'cmbHeaderRight
        '
        Me.cmbHeaderRight.BackColor = System.Drawing.SystemColors.Window
        Me.cmbHeaderRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbHeaderRight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbHeaderRight.FormattingEnabled = True
        Me.cmbHeaderRight.Location = New System.Drawing.Point(46, 68)
        Me.cmbHeaderRight.Name = "cmbHeaderRight"
        Me.cmbHeaderRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbHeaderRight.Size = New System.Drawing.Size(172, 21)
        Me.cmbHeaderRight.Sorted = True
        Me.cmbHeaderRight.TabIndex = 5
        Me.cmbHeaderRight.Text = "cmbHeaderRight"
        '
        'cmbHeaderLeft
        '
        Me.cmbHeaderLeft.BackColor = System.Drawing.SystemColors.Window
        Me.cmbHeaderLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbHeaderLeft.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbHeaderLeft.FormattingEnabled = True
        Me.cmbHeaderLeft.Location = New System.Drawing.Point(46, 20)
        Me.cmbHeaderLeft.Name = "cmbHeaderLeft"
        Me.cmbHeaderLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbHeaderLeft.Size = New System.Drawing.Size(172, 21)
        Me.cmbHeaderLeft.Sorted = True
        Me.cmbHeaderLeft.TabIndex = 1
        '
        'lblRightHeader
        '
        Me.lblRightHeader.BackColor = System.Drawing.SystemColors.Control
        Me.lblRightHeader.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRightHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRightHeader.Location = New System.Drawing.Point(8, 70)
        Me.lblRightHeader.Name = "lblRightHeader"
        Me.lblRightHeader.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRightHeader.Size = New System.Drawing.Size(35, 15)
        Me.lblRightHeader.TabIndex = 4
        Me.lblRightHeader.Text = "Right"
        Me.lblRightHeader.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCenterHeader
        '
        Me.lblCenterHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblCenterHeader.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCenterHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCenterHeader.Location = New System.Drawing.Point(2, 46)
        Me.lblCenterHeader.Name = "lblCenterHeader"
        Me.lblCenterHeader.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCenterHeader.Size = New System.Drawing.Size(41, 15)
        Me.lblCenterHeader.TabIndex = 2
        Me.lblCenterHeader.Text = "Center"
        Me.lblCenterHeader.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLeftHeader
        '
        Me.lblLeftHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblLeftHeader.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLeftHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLeftHeader.Location = New System.Drawing.Point(8, 24)
        Me.lblLeftHeader.Name = "lblLeftHeader"
        Me.lblLeftHeader.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLeftHeader.Size = New System.Drawing.Size(35, 15)
        Me.lblLeftHeader.TabIndex = 0
        Me.lblLeftHeader.Text = "Left"
        Me.lblLeftHeader.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbMain_Bitmaps
        '
        Me.tbMain_Bitmaps.Controls.Add(Me.fraBitmaps)
        Me.tbMain_Bitmaps.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_Bitmaps.Name = "tbMain_Bitmaps"
        Me.tbMain_Bitmaps.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_Bitmaps.TabIndex = 10
        Me.tbMain_Bitmaps.Text = "Bitmaps"
        Me.tbMain_Bitmaps.UseVisualStyleBackColor = True
        '
        'fraBitmaps
        '
        Me.fraBitmaps.BackColor = System.Drawing.Color.Transparent
        Me.fraBitmaps.Controls.Add(Me.lblAlignment)
        Me.fraBitmaps.Controls.Add(Me.tbAlignment)
        Me.fraBitmaps.Controls.Add(Me.cboBmFileExtensions)
        Me.fraBitmaps.Controls.Add(Me.cmdbmFormBitmapDirectory)
        Me.fraBitmaps.Controls.Add(Me.txtbmformbitmapsdirectory)
        Me.fraBitmaps.Controls.Add(Me.chkbmIncludeFormBitmaps)
        Me.fraBitmaps.Controls.Add(Me.lblBitmapsExtension)
        Me.fraBitmaps.Controls.Add(Me.lblBitmapsDirectory)
        Me.fraBitmaps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraBitmaps.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraBitmaps.Location = New System.Drawing.Point(0, 0)
        Me.fraBitmaps.Name = "fraBitmaps"
        Me.fraBitmaps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraBitmaps.Size = New System.Drawing.Size(248, 373)
        Me.fraBitmaps.TabIndex = 0
        Me.fraBitmaps.TabStop = False
        Me.fraBitmaps.Text = "Bitmaps:"
        '
        'lblAlignment
        '
        Me.lblAlignment.BackColor = System.Drawing.Color.Transparent
        Me.lblAlignment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAlignment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlignment.Location = New System.Drawing.Point(6, 68)
        Me.lblAlignment.Name = "lblAlignment"
        Me.lblAlignment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAlignment.Size = New System.Drawing.Size(76, 15)
        Me.lblAlignment.TabIndex = 3
        Me.lblAlignment.Text = "Alignment:"
        Me.lblAlignment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbAlignment
        '
        Me.tbAlignment.AutoSize = False
        Me.tbAlignment.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbLeftAlignBitmap, Me.tbCenterAlignBitmap, Me.tbRightAlignBitmap})
        Me.tbAlignment.Dock = System.Windows.Forms.DockStyle.None
        Me.tbAlignment.DropDownArrows = True
        Me.tbAlignment.ImageList = Me.imgToolbar
        Me.tbAlignment.Location = New System.Drawing.Point(9, 84)
        Me.tbAlignment.Name = "tbAlignment"
        Me.tbAlignment.ShowToolTips = True
        Me.tbAlignment.Size = New System.Drawing.Size(148, 26)
        Me.tbAlignment.TabIndex = 4
        '
        'tbLeftAlignBitmap
        '
        Me.tbLeftAlignBitmap.ImageIndex = 4
        Me.tbLeftAlignBitmap.Name = "tbLeftAlignBitmap"
        Me.tbLeftAlignBitmap.Tag = "Left"
        '
        'tbCenterAlignBitmap
        '
        Me.tbCenterAlignBitmap.ImageIndex = 5
        Me.tbCenterAlignBitmap.Name = "tbCenterAlignBitmap"
        Me.tbCenterAlignBitmap.Tag = "Center"
        '
        'tbRightAlignBitmap
        '
        Me.tbRightAlignBitmap.ImageIndex = 6
        Me.tbRightAlignBitmap.Name = "tbRightAlignBitmap"
        Me.tbRightAlignBitmap.Tag = "Right"
        '
        'imgToolbar
        '
        Me.imgToolbar.ImageStream = CType(resources.GetObject("imgToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbar.TransparentColor = System.Drawing.Color.Transparent
        Me.imgToolbar.Images.SetKeyName(0, "")
        Me.imgToolbar.Images.SetKeyName(1, "")
        Me.imgToolbar.Images.SetKeyName(2, "")
        Me.imgToolbar.Images.SetKeyName(3, "")
        Me.imgToolbar.Images.SetKeyName(4, "")
        Me.imgToolbar.Images.SetKeyName(5, "")
        Me.imgToolbar.Images.SetKeyName(6, "")
        Me.imgToolbar.Images.SetKeyName(7, "")
        Me.imgToolbar.Images.SetKeyName(8, "")
        Me.imgToolbar.Images.SetKeyName(9, "")
        Me.imgToolbar.Images.SetKeyName(10, "")
        Me.imgToolbar.Images.SetKeyName(11, "")
        Me.imgToolbar.Images.SetKeyName(12, "")
        Me.imgToolbar.Images.SetKeyName(13, "")
        Me.imgToolbar.Images.SetKeyName(14, "")
        Me.imgToolbar.Images.SetKeyName(15, "")
        '
        'cboBmFileExtensions
        '
        Me.cboBmFileExtensions.BackColor = System.Drawing.SystemColors.Window
        Me.cboBmFileExtensions.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboBmFileExtensions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBmFileExtensions.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboBmFileExtensions.FormattingEnabled = True
        Me.cboBmFileExtensions.Location = New System.Drawing.Point(121, 148)
        Me.cboBmFileExtensions.Name = "cboBmFileExtensions"
        Me.cboBmFileExtensions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboBmFileExtensions.Size = New System.Drawing.Size(76, 21)
        Me.cboBmFileExtensions.Sorted = True
        Me.cboBmFileExtensions.TabIndex = 6
        Me.cboBmFileExtensions.Visible = False
        '
        'cmdbmFormBitmapDirectory
        '
        Me.cmdbmFormBitmapDirectory.BackColor = System.Drawing.SystemColors.Control
        Me.cmdbmFormBitmapDirectory.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdbmFormBitmapDirectory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdbmFormBitmapDirectory.Location = New System.Drawing.Point(208, 38)
        Me.cmdbmFormBitmapDirectory.Name = "cmdbmFormBitmapDirectory"
        Me.cmdbmFormBitmapDirectory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdbmFormBitmapDirectory.Size = New System.Drawing.Size(20, 20)
        Me.cmdbmFormBitmapDirectory.TabIndex = 1
        Me.cmdbmFormBitmapDirectory.Text = "..."
        Me.cmdbmFormBitmapDirectory.UseVisualStyleBackColor = False
        '
        'txtbmformbitmapsdirectory
        '
        Me.txtbmformbitmapsdirectory.AcceptsReturn = True
        Me.txtbmformbitmapsdirectory.BackColor = System.Drawing.SystemColors.Window
        Me.txtbmformbitmapsdirectory.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtbmformbitmapsdirectory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtbmformbitmapsdirectory.Location = New System.Drawing.Point(8, 39)
        Me.txtbmformbitmapsdirectory.MaxLength = 0
        Me.txtbmformbitmapsdirectory.Name = "txtbmformbitmapsdirectory"
        Me.txtbmformbitmapsdirectory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtbmformbitmapsdirectory.Size = New System.Drawing.Size(198, 20)
        Me.txtbmformbitmapsdirectory.TabIndex = 2
        '
        'chkbmIncludeFormBitmaps
        '
        Me.chkbmIncludeFormBitmaps.BackColor = System.Drawing.Color.Transparent
        Me.chkbmIncludeFormBitmaps.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkbmIncludeFormBitmaps.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkbmIncludeFormBitmaps.Location = New System.Drawing.Point(8, 116)
        Me.chkbmIncludeFormBitmaps.Name = "chkbmIncludeFormBitmaps"
        Me.chkbmIncludeFormBitmaps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkbmIncludeFormBitmaps.Size = New System.Drawing.Size(198, 21)
        Me.chkbmIncludeFormBitmaps.TabIndex = 5
        Me.chkbmIncludeFormBitmaps.Text = "Include Form bitmap files"
        Me.chkbmIncludeFormBitmaps.UseVisualStyleBackColor = False
        Me.chkbmIncludeFormBitmaps.Visible = False
        '
        'lblBitmapsExtension
        '
        Me.lblBitmapsExtension.BackColor = System.Drawing.Color.Transparent
        Me.lblBitmapsExtension.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBitmapsExtension.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBitmapsExtension.Location = New System.Drawing.Point(10, 151)
        Me.lblBitmapsExtension.Name = "lblBitmapsExtension"
        Me.lblBitmapsExtension.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBitmapsExtension.Size = New System.Drawing.Size(120, 15)
        Me.lblBitmapsExtension.TabIndex = 7
        Me.lblBitmapsExtension.Text = "Bitmap file extension:"
        Me.lblBitmapsExtension.Visible = False
        '
        'lblBitmapsDirectory
        '
        Me.lblBitmapsDirectory.BackColor = System.Drawing.Color.Transparent
        Me.lblBitmapsDirectory.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBitmapsDirectory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBitmapsDirectory.Location = New System.Drawing.Point(8, 23)
        Me.lblBitmapsDirectory.Name = "lblBitmapsDirectory"
        Me.lblBitmapsDirectory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBitmapsDirectory.Size = New System.Drawing.Size(119, 15)
        Me.lblBitmapsDirectory.TabIndex = 0
        Me.lblBitmapsDirectory.Text = "Bitmaps directory:"
        '
        'tbMain_CSharp_Indenting
        '
        Me.tbMain_CSharp_Indenting.Controls.Add(Me.grpCSharpIndenting)
        Me.tbMain_CSharp_Indenting.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_CSharp_Indenting.Name = "tbMain_CSharp_Indenting"
        Me.tbMain_CSharp_Indenting.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_CSharp_Indenting.TabIndex = 9
        Me.tbMain_CSharp_Indenting.Text = "CSharp Indenting"
        Me.tbMain_CSharp_Indenting.UseVisualStyleBackColor = True
        '
        'grpCSharpIndenting
        '
        Me.grpCSharpIndenting.Controls.Add(Me.grpCSharpIndentSettings)
        Me.grpCSharpIndenting.Controls.Add(Me.chkCSharpFormatSourceCode)
        Me.grpCSharpIndenting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpCSharpIndenting.Location = New System.Drawing.Point(0, 0)
        Me.grpCSharpIndenting.Name = "grpCSharpIndenting"
        Me.grpCSharpIndenting.Size = New System.Drawing.Size(248, 373)
        Me.grpCSharpIndenting.TabIndex = 0
        Me.grpCSharpIndenting.TabStop = False
        Me.grpCSharpIndenting.Text = "C# Indenting:"
        '
        'grpCSharpIndentSettings
        '
        Me.grpCSharpIndentSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCSharpIndentSettings.Controls.Add(Me.txtCSharpNotice)
        Me.grpCSharpIndentSettings.Controls.Add(Me.optCSharpIndentStyleNone)
        Me.grpCSharpIndentSettings.Controls.Add(Me.optCSharpIndentStyleBlock)
        Me.grpCSharpIndentSettings.Controls.Add(Me.optCSharpIndentStyleSmart)
        Me.grpCSharpIndentSettings.Controls.Add(Me.lblCSharpIndentSize)
        Me.grpCSharpIndentSettings.Controls.Add(Me.txtCSharpIndentSize)
        Me.grpCSharpIndentSettings.Controls.Add(Me.txtCSharpTabSize)
        Me.grpCSharpIndentSettings.Controls.Add(Me.lblCSharpTabsize)
        Me.grpCSharpIndentSettings.Location = New System.Drawing.Point(12, 48)
        Me.grpCSharpIndentSettings.Name = "grpCSharpIndentSettings"
        Me.grpCSharpIndentSettings.Size = New System.Drawing.Size(226, 315)
        Me.grpCSharpIndentSettings.TabIndex = 1
        Me.grpCSharpIndentSettings.TabStop = False
        Me.grpCSharpIndentSettings.Text = "Current Settings:"
        '
        'txtCSharpNotice
        '
        Me.txtCSharpNotice.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtCSharpNotice.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCSharpNotice.Location = New System.Drawing.Point(14, 82)
        Me.txtCSharpNotice.Multiline = True
        Me.txtCSharpNotice.Name = "txtCSharpNotice"
        Me.txtCSharpNotice.ReadOnly = True
        Me.txtCSharpNotice.Size = New System.Drawing.Size(202, 95)
        Me.txtCSharpNotice.TabIndex = 7
        Me.txtCSharpNotice.Text = "These are some of your current indenting settings in the IDE for this language. I" & _
            "f you change these settings here they will also be changed in the IDE."
        '
        'optCSharpIndentStyleNone
        '
        Me.optCSharpIndentStyleNone.BackColor = System.Drawing.Color.Transparent
        Me.optCSharpIndentStyleNone.Checked = True
        Me.optCSharpIndentStyleNone.Location = New System.Drawing.Point(14, 24)
        Me.optCSharpIndentStyleNone.Name = "optCSharpIndentStyleNone"
        Me.optCSharpIndentStyleNone.Size = New System.Drawing.Size(60, 16)
        Me.optCSharpIndentStyleNone.TabIndex = 0
        Me.optCSharpIndentStyleNone.TabStop = True
        Me.optCSharpIndentStyleNone.Text = "None"
        Me.optCSharpIndentStyleNone.UseVisualStyleBackColor = False
        '
        'optCSharpIndentStyleBlock
        '
        Me.optCSharpIndentStyleBlock.BackColor = System.Drawing.Color.Transparent
        Me.optCSharpIndentStyleBlock.Location = New System.Drawing.Point(14, 42)
        Me.optCSharpIndentStyleBlock.Name = "optCSharpIndentStyleBlock"
        Me.optCSharpIndentStyleBlock.Size = New System.Drawing.Size(60, 16)
        Me.optCSharpIndentStyleBlock.TabIndex = 3
        Me.optCSharpIndentStyleBlock.Text = "Block"
        Me.optCSharpIndentStyleBlock.UseVisualStyleBackColor = False
        '
        'optCSharpIndentStyleSmart
        '
        Me.optCSharpIndentStyleSmart.BackColor = System.Drawing.Color.Transparent
        Me.optCSharpIndentStyleSmart.Location = New System.Drawing.Point(14, 60)
        Me.optCSharpIndentStyleSmart.Name = "optCSharpIndentStyleSmart"
        Me.optCSharpIndentStyleSmart.Size = New System.Drawing.Size(60, 16)
        Me.optCSharpIndentStyleSmart.TabIndex = 6
        Me.optCSharpIndentStyleSmart.Text = "Smart"
        Me.optCSharpIndentStyleSmart.UseVisualStyleBackColor = False
        '
        'lblCSharpIndentSize
        '
        Me.lblCSharpIndentSize.BackColor = System.Drawing.Color.Transparent
        Me.lblCSharpIndentSize.Location = New System.Drawing.Point(94, 24)
        Me.lblCSharpIndentSize.Name = "lblCSharpIndentSize"
        Me.lblCSharpIndentSize.Size = New System.Drawing.Size(62, 20)
        Me.lblCSharpIndentSize.TabIndex = 1
        Me.lblCSharpIndentSize.Text = "Indent size"
        Me.lblCSharpIndentSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCSharpIndentSize
        '
        Me.txtCSharpIndentSize.Location = New System.Drawing.Point(160, 46)
        Me.txtCSharpIndentSize.Name = "txtCSharpIndentSize"
        Me.txtCSharpIndentSize.Size = New System.Drawing.Size(46, 20)
        Me.txtCSharpIndentSize.TabIndex = 5
        Me.txtCSharpIndentSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCSharpTabSize
        '
        Me.txtCSharpTabSize.Location = New System.Drawing.Point(160, 24)
        Me.txtCSharpTabSize.Name = "txtCSharpTabSize"
        Me.txtCSharpTabSize.Size = New System.Drawing.Size(46, 20)
        Me.txtCSharpTabSize.TabIndex = 2
        Me.txtCSharpTabSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblCSharpTabsize
        '
        Me.lblCSharpTabsize.BackColor = System.Drawing.Color.Transparent
        Me.lblCSharpTabsize.Location = New System.Drawing.Point(94, 46)
        Me.lblCSharpTabsize.Name = "lblCSharpTabsize"
        Me.lblCSharpTabsize.Size = New System.Drawing.Size(62, 20)
        Me.lblCSharpTabsize.TabIndex = 4
        Me.lblCSharpTabsize.Text = "Tab size"
        Me.lblCSharpTabsize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkCSharpFormatSourceCode
        '
        Me.chkCSharpFormatSourceCode.BackColor = System.Drawing.Color.Transparent
        Me.chkCSharpFormatSourceCode.Location = New System.Drawing.Point(12, 20)
        Me.chkCSharpFormatSourceCode.Name = "chkCSharpFormatSourceCode"
        Me.chkCSharpFormatSourceCode.Size = New System.Drawing.Size(216, 20)
        Me.chkCSharpFormatSourceCode.TabIndex = 0
        Me.chkCSharpFormatSourceCode.Text = "Format source code"
        Me.chkCSharpFormatSourceCode.UseVisualStyleBackColor = False
        '
        'tbMain_Dividers
        '
        Me.tbMain_Dividers.Controls.Add(Me.grpDividers)
        Me.tbMain_Dividers.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_Dividers.Name = "tbMain_Dividers"
        Me.tbMain_Dividers.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_Dividers.TabIndex = 8
        Me.tbMain_Dividers.Text = "Dividers"
        Me.tbMain_Dividers.UseVisualStyleBackColor = True
        '
        'grpDividers
        '
        Me.grpDividers.Controls.Add(Me.rbtnDividerPage)
        Me.grpDividers.Controls.Add(Me.lblDividerFor)
        Me.grpDividers.Controls.Add(Me.rbtnDividerLine)
        Me.grpDividers.Controls.Add(Me.rbtnDividerNone)
        Me.grpDividers.Controls.Add(Me.lstDividerFor)
        Me.grpDividers.Controls.Add(Me.grpDividerLineAttributes)
        Me.grpDividers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpDividers.Location = New System.Drawing.Point(0, 0)
        Me.grpDividers.Name = "grpDividers"
        Me.grpDividers.Size = New System.Drawing.Size(248, 373)
        Me.grpDividers.TabIndex = 0
        Me.grpDividers.TabStop = False
        Me.grpDividers.Text = "Dividers:"
        '
        'rbtnDividerPage
        '
        Me.rbtnDividerPage.BackColor = System.Drawing.Color.Transparent
        Me.rbtnDividerPage.Location = New System.Drawing.Point(35, 125)
        Me.rbtnDividerPage.Name = "rbtnDividerPage"
        Me.rbtnDividerPage.Size = New System.Drawing.Size(194, 22)
        Me.rbtnDividerPage.TabIndex = 3
        Me.rbtnDividerPage.Text = "New Page"
        Me.rbtnDividerPage.UseVisualStyleBackColor = False
        '
        'lblDividerFor
        '
        Me.lblDividerFor.BackColor = System.Drawing.Color.Transparent
        Me.lblDividerFor.Location = New System.Drawing.Point(4, 20)
        Me.lblDividerFor.Name = "lblDividerFor"
        Me.lblDividerFor.Size = New System.Drawing.Size(30, 16)
        Me.lblDividerFor.TabIndex = 0
        Me.lblDividerFor.Text = "For:"
        Me.lblDividerFor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rbtnDividerLine
        '
        Me.rbtnDividerLine.BackColor = System.Drawing.Color.Transparent
        Me.rbtnDividerLine.Location = New System.Drawing.Point(35, 148)
        Me.rbtnDividerLine.Name = "rbtnDividerLine"
        Me.rbtnDividerLine.Size = New System.Drawing.Size(194, 17)
        Me.rbtnDividerLine.TabIndex = 4
        Me.rbtnDividerLine.Text = "Line"
        Me.rbtnDividerLine.UseVisualStyleBackColor = False
        '
        'rbtnDividerNone
        '
        Me.rbtnDividerNone.BackColor = System.Drawing.Color.Transparent
        Me.rbtnDividerNone.Location = New System.Drawing.Point(35, 104)
        Me.rbtnDividerNone.Name = "rbtnDividerNone"
        Me.rbtnDividerNone.Size = New System.Drawing.Size(194, 16)
        Me.rbtnDividerNone.TabIndex = 2
        Me.rbtnDividerNone.Text = "None"
        Me.rbtnDividerNone.UseVisualStyleBackColor = False
        '
        'lstDividerFor
        '
        Me.lstDividerFor.FormattingEnabled = True
        Me.lstDividerFor.Location = New System.Drawing.Point(35, 20)
        Me.lstDividerFor.Name = "lstDividerFor"
        Me.lstDividerFor.Size = New System.Drawing.Size(205, 82)
        Me.lstDividerFor.TabIndex = 1
        '
        'grpDividerLineAttributes
        '
        Me.grpDividerLineAttributes.Controls.Add(Me.clrDividerLine)
        Me.grpDividerLineAttributes.Controls.Add(Me.lblDividerColor)
        Me.grpDividerLineAttributes.Controls.Add(Me.lblLineThickness)
        Me.grpDividerLineAttributes.Controls.Add(Me.cboDividerLines)
        Me.grpDividerLineAttributes.Location = New System.Drawing.Point(51, 165)
        Me.grpDividerLineAttributes.Name = "grpDividerLineAttributes"
        Me.grpDividerLineAttributes.Size = New System.Drawing.Size(189, 74)
        Me.grpDividerLineAttributes.TabIndex = 5
        Me.grpDividerLineAttributes.TabStop = False
        '
        'clrDividerLine
        '
        Me.clrDividerLine.Location = New System.Drawing.Point(69, 45)
        Me.clrDividerLine.Name = "clrDividerLine"
        Me.clrDividerLine.Size = New System.Drawing.Size(114, 23)
        Me.clrDividerLine.TabIndex = 3
        '
        'lblDividerColor
        '
        Me.lblDividerColor.AutoSize = True
        Me.lblDividerColor.BackColor = System.Drawing.Color.Transparent
        Me.lblDividerColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDividerColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDividerColor.Location = New System.Drawing.Point(32, 48)
        Me.lblDividerColor.Name = "lblDividerColor"
        Me.lblDividerColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDividerColor.Size = New System.Drawing.Size(31, 13)
        Me.lblDividerColor.TabIndex = 2
        Me.lblDividerColor.Text = "Color"
        Me.lblDividerColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLineThickness
        '
        Me.lblLineThickness.AutoSize = True
        Me.lblLineThickness.BackColor = System.Drawing.Color.Transparent
        Me.lblLineThickness.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLineThickness.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLineThickness.Location = New System.Drawing.Point(8, 23)
        Me.lblLineThickness.Name = "lblLineThickness"
        Me.lblLineThickness.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLineThickness.Size = New System.Drawing.Size(56, 13)
        Me.lblLineThickness.TabIndex = 0
        Me.lblLineThickness.Text = "Thickness"
        Me.lblLineThickness.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboDividerLines
        '
        Me.cboDividerLines.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboDividerLines.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDividerLines.FormattingEnabled = True
        Me.cboDividerLines.Location = New System.Drawing.Point(69, 23)
        Me.cboDividerLines.Name = "cboDividerLines"
        Me.cboDividerLines.Size = New System.Drawing.Size(114, 21)
        Me.cboDividerLines.TabIndex = 1
        '
        'tbMain_Watermark
        '
        Me.tbMain_Watermark.Controls.Add(Me.grpWatermarks)
        Me.tbMain_Watermark.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_Watermark.Name = "tbMain_Watermark"
        Me.tbMain_Watermark.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_Watermark.TabIndex = 7
        Me.tbMain_Watermark.Text = "Watermark"
        Me.tbMain_Watermark.UseVisualStyleBackColor = True
        '
        'grpWatermarks
        '
        Me.grpWatermarks.Controls.Add(Me.chkRenderWatermark)
        Me.grpWatermarks.Controls.Add(Me.lblWatermarkBitmapFilename)
        Me.grpWatermarks.Controls.Add(Me.txtWatermarkBitmapFile)
        Me.grpWatermarks.Controls.Add(Me.cmdWatermarkBitmapFile)
        Me.grpWatermarks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpWatermarks.Location = New System.Drawing.Point(0, 0)
        Me.grpWatermarks.Name = "grpWatermarks"
        Me.grpWatermarks.Size = New System.Drawing.Size(248, 373)
        Me.grpWatermarks.TabIndex = 0
        Me.grpWatermarks.TabStop = False
        Me.grpWatermarks.Text = "Watermark:"
        '
        'chkRenderWatermark
        '
        Me.chkRenderWatermark.AutoSize = True
        Me.chkRenderWatermark.Location = New System.Drawing.Point(11, 20)
        Me.chkRenderWatermark.Name = "chkRenderWatermark"
        Me.chkRenderWatermark.Size = New System.Drawing.Size(113, 17)
        Me.chkRenderWatermark.TabIndex = 0
        Me.chkRenderWatermark.Text = "Output Watermark"
        Me.chkRenderWatermark.UseVisualStyleBackColor = True
        '
        'lblWatermarkBitmapFilename
        '
        Me.lblWatermarkBitmapFilename.BackColor = System.Drawing.Color.Transparent
        Me.lblWatermarkBitmapFilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWatermarkBitmapFilename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWatermarkBitmapFilename.Location = New System.Drawing.Point(26, 40)
        Me.lblWatermarkBitmapFilename.Name = "lblWatermarkBitmapFilename"
        Me.lblWatermarkBitmapFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWatermarkBitmapFilename.Size = New System.Drawing.Size(192, 16)
        Me.lblWatermarkBitmapFilename.TabIndex = 1
        Me.lblWatermarkBitmapFilename.Text = "Watermark filename:"
        '
        'txtWatermarkBitmapFile
        '
        Me.txtWatermarkBitmapFile.AcceptsReturn = True
        Me.txtWatermarkBitmapFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtWatermarkBitmapFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWatermarkBitmapFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWatermarkBitmapFile.Location = New System.Drawing.Point(29, 56)
        Me.txtWatermarkBitmapFile.MaxLength = 0
        Me.txtWatermarkBitmapFile.Name = "txtWatermarkBitmapFile"
        Me.txtWatermarkBitmapFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWatermarkBitmapFile.Size = New System.Drawing.Size(171, 20)
        Me.txtWatermarkBitmapFile.TabIndex = 2
        '
        'cmdWatermarkBitmapFile
        '
        Me.cmdWatermarkBitmapFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdWatermarkBitmapFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdWatermarkBitmapFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdWatermarkBitmapFile.Location = New System.Drawing.Point(206, 55)
        Me.cmdWatermarkBitmapFile.Name = "cmdWatermarkBitmapFile"
        Me.cmdWatermarkBitmapFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdWatermarkBitmapFile.Size = New System.Drawing.Size(21, 21)
        Me.cmdWatermarkBitmapFile.TabIndex = 3
        Me.cmdWatermarkBitmapFile.Text = "..."
        Me.cmdWatermarkBitmapFile.UseVisualStyleBackColor = False
        '
        'tbMain_Coversheet
        '
        Me.tbMain_Coversheet.Controls.Add(Me.grpCoversheet)
        Me.tbMain_Coversheet.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_Coversheet.Name = "tbMain_Coversheet"
        Me.tbMain_Coversheet.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_Coversheet.TabIndex = 6
        Me.tbMain_Coversheet.Text = "Coversheet"
        Me.tbMain_Coversheet.UseVisualStyleBackColor = True
        '
        'grpCoversheet
        '
        Me.grpCoversheet.Controls.Add(Me.chkRenderCoversheet)
        Me.grpCoversheet.Controls.Add(Me.lblCoversheetFilename)
        Me.grpCoversheet.Controls.Add(Me.cmdCoversheetFileName)
        Me.grpCoversheet.Controls.Add(Me.txtCoversheetFileName)
        Me.grpCoversheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpCoversheet.Location = New System.Drawing.Point(0, 0)
        Me.grpCoversheet.Name = "grpCoversheet"
        Me.grpCoversheet.Size = New System.Drawing.Size(248, 373)
        Me.grpCoversheet.TabIndex = 0
        Me.grpCoversheet.TabStop = False
        Me.grpCoversheet.Text = "Coversheet:"
        '
        'chkRenderCoversheet
        '
        Me.chkRenderCoversheet.AutoSize = True
        Me.chkRenderCoversheet.Location = New System.Drawing.Point(6, 25)
        Me.chkRenderCoversheet.Name = "chkRenderCoversheet"
        Me.chkRenderCoversheet.Size = New System.Drawing.Size(115, 17)
        Me.chkRenderCoversheet.TabIndex = 0
        Me.chkRenderCoversheet.Text = "Output Coversheet"
        Me.chkRenderCoversheet.UseVisualStyleBackColor = True
        '
        'lblCoversheetFilename
        '
        Me.lblCoversheetFilename.BackColor = System.Drawing.Color.Transparent
        Me.lblCoversheetFilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCoversheetFilename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCoversheetFilename.Location = New System.Drawing.Point(27, 45)
        Me.lblCoversheetFilename.Name = "lblCoversheetFilename"
        Me.lblCoversheetFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCoversheetFilename.Size = New System.Drawing.Size(198, 16)
        Me.lblCoversheetFilename.TabIndex = 1
        Me.lblCoversheetFilename.Text = "Coversheet file name:"
        '
        'cmdCoversheetFileName
        '
        Me.cmdCoversheetFileName.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCoversheetFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCoversheetFileName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCoversheetFileName.Location = New System.Drawing.Point(204, 64)
        Me.cmdCoversheetFileName.Name = "cmdCoversheetFileName"
        Me.cmdCoversheetFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCoversheetFileName.Size = New System.Drawing.Size(21, 21)
        Me.cmdCoversheetFileName.TabIndex = 3
        Me.cmdCoversheetFileName.Text = "..."
        Me.cmdCoversheetFileName.UseVisualStyleBackColor = False
        '
        'txtCoversheetFileName
        '
        Me.txtCoversheetFileName.AcceptsReturn = True
        Me.txtCoversheetFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtCoversheetFileName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCoversheetFileName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCoversheetFileName.Location = New System.Drawing.Point(30, 64)
        Me.txtCoversheetFileName.MaxLength = 0
        Me.txtCoversheetFileName.Name = "txtCoversheetFileName"
        Me.txtCoversheetFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCoversheetFileName.Size = New System.Drawing.Size(168, 20)
        Me.txtCoversheetFileName.TabIndex = 2
        '
        'tbMain_Line_Spacing
        '
        Me.tbMain_Line_Spacing.Controls.Add(Me.fraLineSpacing)
        Me.tbMain_Line_Spacing.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_Line_Spacing.Name = "tbMain_Line_Spacing"
        Me.tbMain_Line_Spacing.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_Line_Spacing.TabIndex = 5
        Me.tbMain_Line_Spacing.Text = "Line Spacing"
        Me.tbMain_Line_Spacing.UseVisualStyleBackColor = True
        '
        'fraLineSpacing
        '
        Me.fraLineSpacing.BackColor = System.Drawing.Color.Transparent
        Me.fraLineSpacing.Controls.Add(Me.optLineSpacingPoint5)
        Me.fraLineSpacing.Controls.Add(Me.optLineSpacingDouble)
        Me.fraLineSpacing.Controls.Add(Me.optLineSpacing1Point5)
        Me.fraLineSpacing.Controls.Add(Me.optLineSpacingSingle)
        Me.fraLineSpacing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraLineSpacing.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLineSpacing.Location = New System.Drawing.Point(0, 0)
        Me.fraLineSpacing.Name = "fraLineSpacing"
        Me.fraLineSpacing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraLineSpacing.Size = New System.Drawing.Size(248, 373)
        Me.fraLineSpacing.TabIndex = 0
        Me.fraLineSpacing.TabStop = False
        Me.fraLineSpacing.Text = "Line Spacing:"
        '
        'optLineSpacingPoint5
        '
        Me.optLineSpacingPoint5.BackColor = System.Drawing.Color.Transparent
        Me.optLineSpacingPoint5.Cursor = System.Windows.Forms.Cursors.Default
        Me.optLineSpacingPoint5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLineSpacingPoint5.Location = New System.Drawing.Point(20, 26)
        Me.optLineSpacingPoint5.Name = "optLineSpacingPoint5"
        Me.optLineSpacingPoint5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optLineSpacingPoint5.Size = New System.Drawing.Size(128, 16)
        Me.optLineSpacingPoint5.TabIndex = 0
        Me.optLineSpacingPoint5.Text = ".5 line spacing"
        Me.optLineSpacingPoint5.UseVisualStyleBackColor = False
        '
        'optLineSpacingDouble
        '
        Me.optLineSpacingDouble.BackColor = System.Drawing.Color.Transparent
        Me.optLineSpacingDouble.Cursor = System.Windows.Forms.Cursors.Default
        Me.optLineSpacingDouble.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLineSpacingDouble.Location = New System.Drawing.Point(20, 80)
        Me.optLineSpacingDouble.Name = "optLineSpacingDouble"
        Me.optLineSpacingDouble.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optLineSpacingDouble.Size = New System.Drawing.Size(128, 16)
        Me.optLineSpacingDouble.TabIndex = 3
        Me.optLineSpacingDouble.Text = "Double line spacing"
        Me.optLineSpacingDouble.UseVisualStyleBackColor = False
        '
        'optLineSpacing1Point5
        '
        Me.optLineSpacing1Point5.BackColor = System.Drawing.Color.Transparent
        Me.optLineSpacing1Point5.Cursor = System.Windows.Forms.Cursors.Default
        Me.optLineSpacing1Point5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLineSpacing1Point5.Location = New System.Drawing.Point(20, 62)
        Me.optLineSpacing1Point5.Name = "optLineSpacing1Point5"
        Me.optLineSpacing1Point5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optLineSpacing1Point5.Size = New System.Drawing.Size(128, 16)
        Me.optLineSpacing1Point5.TabIndex = 2
        Me.optLineSpacing1Point5.Text = "1.5 line spacing"
        Me.optLineSpacing1Point5.UseVisualStyleBackColor = False
        '
        'optLineSpacingSingle
        '
        Me.optLineSpacingSingle.BackColor = System.Drawing.Color.Transparent
        Me.optLineSpacingSingle.Checked = True
        Me.optLineSpacingSingle.Cursor = System.Windows.Forms.Cursors.Default
        Me.optLineSpacingSingle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLineSpacingSingle.Location = New System.Drawing.Point(20, 44)
        Me.optLineSpacingSingle.Name = "optLineSpacingSingle"
        Me.optLineSpacingSingle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optLineSpacingSingle.Size = New System.Drawing.Size(128, 16)
        Me.optLineSpacingSingle.TabIndex = 1
        Me.optLineSpacingSingle.TabStop = True
        Me.optLineSpacingSingle.Text = "Single line spacing"
        Me.optLineSpacingSingle.UseVisualStyleBackColor = False
        '
        'tbMain_JSharp_Indenting
        '
        Me.tbMain_JSharp_Indenting.Controls.Add(Me.grpJSharpIndenting)
        Me.tbMain_JSharp_Indenting.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_JSharp_Indenting.Name = "tbMain_JSharp_Indenting"
        Me.tbMain_JSharp_Indenting.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_JSharp_Indenting.TabIndex = 4
        Me.tbMain_JSharp_Indenting.Text = "J# Indenting"
        Me.tbMain_JSharp_Indenting.UseVisualStyleBackColor = True
        '
        'grpJSharpIndenting
        '
        Me.grpJSharpIndenting.Controls.Add(Me.grpJSharpIndentingCurrentSettings)
        Me.grpJSharpIndenting.Controls.Add(Me.chkJSharpFormatSourceCode)
        Me.grpJSharpIndenting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpJSharpIndenting.Location = New System.Drawing.Point(0, 0)
        Me.grpJSharpIndenting.Name = "grpJSharpIndenting"
        Me.grpJSharpIndenting.Size = New System.Drawing.Size(248, 373)
        Me.grpJSharpIndenting.TabIndex = 0
        Me.grpJSharpIndenting.TabStop = False
        Me.grpJSharpIndenting.Text = "J# Indenting"
        '
        'grpJSharpIndentingCurrentSettings
        '
        Me.grpJSharpIndentingCurrentSettings.Controls.Add(Me.txtJSharpNotice)
        Me.grpJSharpIndentingCurrentSettings.Controls.Add(Me.txtJSharpTabSize)
        Me.grpJSharpIndentingCurrentSettings.Controls.Add(Me.txtJSharpIndentSize)
        Me.grpJSharpIndentingCurrentSettings.Controls.Add(Me.lblJSharpTabSize)
        Me.grpJSharpIndentingCurrentSettings.Controls.Add(Me.lblJSharpIndentSize)
        Me.grpJSharpIndentingCurrentSettings.Controls.Add(Me.optJSharpIndentStyleSmart)
        Me.grpJSharpIndentingCurrentSettings.Controls.Add(Me.optJSharpIndentStyleBlock)
        Me.grpJSharpIndentingCurrentSettings.Controls.Add(Me.optJSharpIndentStyleNone)
        Me.grpJSharpIndentingCurrentSettings.Location = New System.Drawing.Point(12, 48)
        Me.grpJSharpIndentingCurrentSettings.Name = "grpJSharpIndentingCurrentSettings"
        Me.grpJSharpIndentingCurrentSettings.Size = New System.Drawing.Size(222, 196)
        Me.grpJSharpIndentingCurrentSettings.TabIndex = 1
        Me.grpJSharpIndentingCurrentSettings.TabStop = False
        Me.grpJSharpIndentingCurrentSettings.Text = "Current Settings:"
        '
        'txtJSharpNotice
        '
        Me.txtJSharpNotice.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtJSharpNotice.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtJSharpNotice.Location = New System.Drawing.Point(14, 82)
        Me.txtJSharpNotice.Multiline = True
        Me.txtJSharpNotice.Name = "txtJSharpNotice"
        Me.txtJSharpNotice.ReadOnly = True
        Me.txtJSharpNotice.Size = New System.Drawing.Size(202, 95)
        Me.txtJSharpNotice.TabIndex = 7
        Me.txtJSharpNotice.Text = "These are some of your current indenting settings in the IDE for this language. I" & _
            "f you change these settings here they will also be changed in the IDE."
        '
        'txtJSharpTabSize
        '
        Me.txtJSharpTabSize.Location = New System.Drawing.Point(160, 46)
        Me.txtJSharpTabSize.Name = "txtJSharpTabSize"
        Me.txtJSharpTabSize.Size = New System.Drawing.Size(46, 20)
        Me.txtJSharpTabSize.TabIndex = 5
        Me.txtJSharpTabSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtJSharpIndentSize
        '
        Me.txtJSharpIndentSize.Location = New System.Drawing.Point(160, 24)
        Me.txtJSharpIndentSize.Name = "txtJSharpIndentSize"
        Me.txtJSharpIndentSize.Size = New System.Drawing.Size(46, 20)
        Me.txtJSharpIndentSize.TabIndex = 2
        Me.txtJSharpIndentSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblJSharpTabSize
        '
        Me.lblJSharpTabSize.BackColor = System.Drawing.Color.Transparent
        Me.lblJSharpTabSize.Location = New System.Drawing.Point(94, 46)
        Me.lblJSharpTabSize.Name = "lblJSharpTabSize"
        Me.lblJSharpTabSize.Size = New System.Drawing.Size(62, 20)
        Me.lblJSharpTabSize.TabIndex = 4
        Me.lblJSharpTabSize.Text = "Tab size"
        Me.lblJSharpTabSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblJSharpIndentSize
        '
        Me.lblJSharpIndentSize.BackColor = System.Drawing.Color.Transparent
        Me.lblJSharpIndentSize.Location = New System.Drawing.Point(94, 24)
        Me.lblJSharpIndentSize.Name = "lblJSharpIndentSize"
        Me.lblJSharpIndentSize.Size = New System.Drawing.Size(62, 20)
        Me.lblJSharpIndentSize.TabIndex = 1
        Me.lblJSharpIndentSize.Text = "Indent size"
        Me.lblJSharpIndentSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optJSharpIndentStyleSmart
        '
        Me.optJSharpIndentStyleSmart.BackColor = System.Drawing.Color.Transparent
        Me.optJSharpIndentStyleSmart.Location = New System.Drawing.Point(14, 60)
        Me.optJSharpIndentStyleSmart.Name = "optJSharpIndentStyleSmart"
        Me.optJSharpIndentStyleSmart.Size = New System.Drawing.Size(72, 16)
        Me.optJSharpIndentStyleSmart.TabIndex = 6
        Me.optJSharpIndentStyleSmart.Text = "Smart"
        Me.optJSharpIndentStyleSmart.UseVisualStyleBackColor = False
        '
        'optJSharpIndentStyleBlock
        '
        Me.optJSharpIndentStyleBlock.BackColor = System.Drawing.Color.Transparent
        Me.optJSharpIndentStyleBlock.Location = New System.Drawing.Point(14, 42)
        Me.optJSharpIndentStyleBlock.Name = "optJSharpIndentStyleBlock"
        Me.optJSharpIndentStyleBlock.Size = New System.Drawing.Size(72, 16)
        Me.optJSharpIndentStyleBlock.TabIndex = 3
        Me.optJSharpIndentStyleBlock.Text = "Block"
        Me.optJSharpIndentStyleBlock.UseVisualStyleBackColor = False
        '
        'optJSharpIndentStyleNone
        '
        Me.optJSharpIndentStyleNone.BackColor = System.Drawing.Color.Transparent
        Me.optJSharpIndentStyleNone.Location = New System.Drawing.Point(14, 24)
        Me.optJSharpIndentStyleNone.Name = "optJSharpIndentStyleNone"
        Me.optJSharpIndentStyleNone.Size = New System.Drawing.Size(60, 16)
        Me.optJSharpIndentStyleNone.TabIndex = 0
        Me.optJSharpIndentStyleNone.Text = "None"
        Me.optJSharpIndentStyleNone.UseVisualStyleBackColor = False
        '
        'chkJSharpFormatSourceCode
        '
        Me.chkJSharpFormatSourceCode.BackColor = System.Drawing.Color.Transparent
        Me.chkJSharpFormatSourceCode.Location = New System.Drawing.Point(12, 20)
        Me.chkJSharpFormatSourceCode.Name = "chkJSharpFormatSourceCode"
        Me.chkJSharpFormatSourceCode.Size = New System.Drawing.Size(220, 20)
        Me.chkJSharpFormatSourceCode.TabIndex = 0
        Me.chkJSharpFormatSourceCode.Text = "Format source code"
        Me.chkJSharpFormatSourceCode.UseVisualStyleBackColor = False
        '
        'tbMain_Misc
        '
        Me.tbMain_Misc.Controls.Add(Me.grpProcedures)
        Me.tbMain_Misc.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_Misc.Name = "tbMain_Misc"
        Me.tbMain_Misc.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_Misc.TabIndex = 3
        Me.tbMain_Misc.Text = "Misc"
        Me.tbMain_Misc.UseVisualStyleBackColor = True
        '
        'grpProcedures
        '
        Me.grpProcedures.Controls.Add(Me.chkOutputCodeInClosedOutlines)
        Me.grpProcedures.Controls.Add(Me.grpProduceIndex)
        Me.grpProcedures.Controls.Add(Me.chkKeepProcLinesTogether)
        Me.grpProcedures.Controls.Add(Me.chkPrintTOC)
        Me.grpProcedures.Controls.Add(Me.chkPrintGeneratedCode)
        Me.grpProcedures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpProcedures.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpProcedures.Location = New System.Drawing.Point(0, 0)
        Me.grpProcedures.Name = "grpProcedures"
        Me.grpProcedures.Size = New System.Drawing.Size(248, 373)
        Me.grpProcedures.TabIndex = 0
        Me.grpProcedures.TabStop = False
        Me.grpProcedures.Text = "Misc:"
        '
        'chkOutputCodeInClosedOutlines
        '
        Me.chkOutputCodeInClosedOutlines.BackColor = System.Drawing.Color.Transparent
        Me.chkOutputCodeInClosedOutlines.Location = New System.Drawing.Point(11, 194)
        Me.chkOutputCodeInClosedOutlines.Name = "chkOutputCodeInClosedOutlines"
        Me.chkOutputCodeInClosedOutlines.Size = New System.Drawing.Size(228, 20)
        Me.chkOutputCodeInClosedOutlines.TabIndex = 3
        Me.chkOutputCodeInClosedOutlines.Text = "Output code in closed Outlines"
        Me.chkOutputCodeInClosedOutlines.UseVisualStyleBackColor = False
        '
        'grpProduceIndex
        '
        Me.grpProduceIndex.Controls.Add(Me.optIndexEndofPrintout)
        Me.grpProduceIndex.Controls.Add(Me.optIndexEndOfSolution)
        Me.grpProduceIndex.Controls.Add(Me.optIndexEndOfProject)
        Me.grpProduceIndex.Controls.Add(Me.optIndexEndOfProjectItem)
        Me.grpProduceIndex.Controls.Add(Me.optIndexNone)
        Me.grpProduceIndex.Location = New System.Drawing.Point(5, 19)
        Me.grpProduceIndex.Name = "grpProduceIndex"
        Me.grpProduceIndex.Size = New System.Drawing.Size(238, 127)
        Me.grpProduceIndex.TabIndex = 0
        Me.grpProduceIndex.TabStop = False
        Me.grpProduceIndex.Text = "Produce Index:"
        '
        'optIndexEndofPrintout
        '
        Me.optIndexEndofPrintout.BackColor = System.Drawing.Color.Transparent
        Me.optIndexEndofPrintout.Location = New System.Drawing.Point(6, 90)
        Me.optIndexEndofPrintout.Name = "optIndexEndofPrintout"
        Me.optIndexEndofPrintout.Size = New System.Drawing.Size(182, 18)
        Me.optIndexEndofPrintout.TabIndex = 4
        Me.optIndexEndofPrintout.Text = "At the end of each Printout"
        Me.optIndexEndofPrintout.UseVisualStyleBackColor = False
        '
        'optIndexEndOfSolution
        '
        Me.optIndexEndOfSolution.BackColor = System.Drawing.Color.Transparent
        Me.optIndexEndOfSolution.Location = New System.Drawing.Point(6, 71)
        Me.optIndexEndOfSolution.Name = "optIndexEndOfSolution"
        Me.optIndexEndOfSolution.Size = New System.Drawing.Size(182, 18)
        Me.optIndexEndOfSolution.TabIndex = 3
        Me.optIndexEndOfSolution.Text = "At the end of Solution"
        Me.optIndexEndOfSolution.UseVisualStyleBackColor = False
        '
        'optIndexEndOfProject
        '
        Me.optIndexEndOfProject.BackColor = System.Drawing.Color.Transparent
        Me.optIndexEndOfProject.Location = New System.Drawing.Point(6, 52)
        Me.optIndexEndOfProject.Name = "optIndexEndOfProject"
        Me.optIndexEndOfProject.Size = New System.Drawing.Size(182, 18)
        Me.optIndexEndOfProject.TabIndex = 2
        Me.optIndexEndOfProject.Text = "At the end of each Project"
        Me.optIndexEndOfProject.UseVisualStyleBackColor = False
        '
        'optIndexEndOfProjectItem
        '
        Me.optIndexEndOfProjectItem.BackColor = System.Drawing.Color.Transparent
        Me.optIndexEndOfProjectItem.Location = New System.Drawing.Point(6, 33)
        Me.optIndexEndOfProjectItem.Name = "optIndexEndOfProjectItem"
        Me.optIndexEndOfProjectItem.Size = New System.Drawing.Size(182, 18)
        Me.optIndexEndOfProjectItem.TabIndex = 1
        Me.optIndexEndOfProjectItem.Text = "At the end of each Project Item"
        Me.optIndexEndOfProjectItem.UseVisualStyleBackColor = False
        '
        'optIndexNone
        '
        Me.optIndexNone.BackColor = System.Drawing.Color.Transparent
        Me.optIndexNone.Location = New System.Drawing.Point(6, 14)
        Me.optIndexNone.Name = "optIndexNone"
        Me.optIndexNone.Size = New System.Drawing.Size(182, 18)
        Me.optIndexNone.TabIndex = 0
        Me.optIndexNone.Text = "Never"
        Me.optIndexNone.UseVisualStyleBackColor = False
        '
        'chkKeepProcLinesTogether
        '
        Me.chkKeepProcLinesTogether.BackColor = System.Drawing.Color.Transparent
        Me.chkKeepProcLinesTogether.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkKeepProcLinesTogether.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkKeepProcLinesTogether.Location = New System.Drawing.Point(6, 250)
        Me.chkKeepProcLinesTogether.Name = "chkKeepProcLinesTogether"
        Me.chkKeepProcLinesTogether.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkKeepProcLinesTogether.Size = New System.Drawing.Size(228, 20)
        Me.chkKeepProcLinesTogether.TabIndex = 4
        Me.chkKeepProcLinesTogether.Text = "Keep procedure lines together"
        Me.chkKeepProcLinesTogether.UseVisualStyleBackColor = False
        Me.chkKeepProcLinesTogether.Visible = False
        '
        'chkPrintTOC
        '
        Me.chkPrintTOC.BackColor = System.Drawing.Color.Transparent
        Me.chkPrintTOC.Checked = True
        Me.chkPrintTOC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPrintTOC.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPrintTOC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPrintTOC.Location = New System.Drawing.Point(11, 152)
        Me.chkPrintTOC.Name = "chkPrintTOC"
        Me.chkPrintTOC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPrintTOC.Size = New System.Drawing.Size(228, 20)
        Me.chkPrintTOC.TabIndex = 1
        Me.chkPrintTOC.Text = "Output Table of Contents (TOC)"
        Me.chkPrintTOC.UseVisualStyleBackColor = False
        '
        'chkPrintGeneratedCode
        '
        Me.chkPrintGeneratedCode.BackColor = System.Drawing.Color.Transparent
        Me.chkPrintGeneratedCode.Location = New System.Drawing.Point(11, 173)
        Me.chkPrintGeneratedCode.Name = "chkPrintGeneratedCode"
        Me.chkPrintGeneratedCode.Size = New System.Drawing.Size(228, 20)
        Me.chkPrintGeneratedCode.TabIndex = 2
        Me.chkPrintGeneratedCode.Text = "Output Windows generated code"
        Me.chkPrintGeneratedCode.UseVisualStyleBackColor = False
        '
        'tbMain_Basic_Indenting
        '
        Me.tbMain_Basic_Indenting.Controls.Add(Me.grpBasicIndenting)
        Me.tbMain_Basic_Indenting.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_Basic_Indenting.Name = "tbMain_Basic_Indenting"
        Me.tbMain_Basic_Indenting.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_Basic_Indenting.TabIndex = 2
        Me.tbMain_Basic_Indenting.Text = "Basic Indenting"
        Me.tbMain_Basic_Indenting.UseVisualStyleBackColor = True
        '
        'grpBasicIndenting
        '
        Me.grpBasicIndenting.Controls.Add(Me.chkBasicFormatSourceCode)
        Me.grpBasicIndenting.Controls.Add(Me.grpBasicIndentingCurrentSettings)
        Me.grpBasicIndenting.Location = New System.Drawing.Point(0, 0)
        Me.grpBasicIndenting.Name = "grpBasicIndenting"
        Me.grpBasicIndenting.Size = New System.Drawing.Size(244, 252)
        Me.grpBasicIndenting.TabIndex = 0
        Me.grpBasicIndenting.TabStop = False
        Me.grpBasicIndenting.Text = "Basic Indenting:"
        '
        'chkBasicFormatSourceCode
        '
        Me.chkBasicFormatSourceCode.BackColor = System.Drawing.Color.Transparent
        Me.chkBasicFormatSourceCode.Location = New System.Drawing.Point(12, 20)
        Me.chkBasicFormatSourceCode.Name = "chkBasicFormatSourceCode"
        Me.chkBasicFormatSourceCode.Size = New System.Drawing.Size(210, 20)
        Me.chkBasicFormatSourceCode.TabIndex = 0
        Me.chkBasicFormatSourceCode.Text = "Format source code"
        Me.chkBasicFormatSourceCode.UseVisualStyleBackColor = False
        '
        'grpBasicIndentingCurrentSettings
        '
        Me.grpBasicIndentingCurrentSettings.Controls.Add(Me.TextBox2)
        Me.grpBasicIndentingCurrentSettings.Controls.Add(Me.lblBasicIndentSize)
        Me.grpBasicIndentingCurrentSettings.Controls.Add(Me.lblBasicTabSize)
        Me.grpBasicIndentingCurrentSettings.Controls.Add(Me.txtBasicIndentSize)
        Me.grpBasicIndentingCurrentSettings.Controls.Add(Me.optBasicIndentStyleBlock)
        Me.grpBasicIndentingCurrentSettings.Controls.Add(Me.txtBasicTabSize)
        Me.grpBasicIndentingCurrentSettings.Controls.Add(Me.optBasicIndentStyleNone)
        Me.grpBasicIndentingCurrentSettings.Controls.Add(Me.optBasicIndentStyleSmart)
        Me.grpBasicIndentingCurrentSettings.Location = New System.Drawing.Point(12, 48)
        Me.grpBasicIndentingCurrentSettings.Name = "grpBasicIndentingCurrentSettings"
        Me.grpBasicIndentingCurrentSettings.Size = New System.Drawing.Size(222, 186)
        Me.grpBasicIndentingCurrentSettings.TabIndex = 1
        Me.grpBasicIndentingCurrentSettings.TabStop = False
        Me.grpBasicIndentingCurrentSettings.Text = "Current Settings:"
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.Location = New System.Drawing.Point(14, 92)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(202, 85)
        Me.TextBox2.TabIndex = 7
        Me.TextBox2.Text = "These are some of your current indenting settings in the IDE for this language. I" & _
            "f you change these settings here they will also be changed in the IDE."
        '
        'lblBasicIndentSize
        '
        Me.lblBasicIndentSize.BackColor = System.Drawing.Color.Transparent
        Me.lblBasicIndentSize.Location = New System.Drawing.Point(94, 24)
        Me.lblBasicIndentSize.Name = "lblBasicIndentSize"
        Me.lblBasicIndentSize.Size = New System.Drawing.Size(62, 20)
        Me.lblBasicIndentSize.TabIndex = 1
        Me.lblBasicIndentSize.Text = "Indent size"
        Me.lblBasicIndentSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBasicTabSize
        '
        Me.lblBasicTabSize.BackColor = System.Drawing.Color.Transparent
        Me.lblBasicTabSize.Location = New System.Drawing.Point(94, 46)
        Me.lblBasicTabSize.Name = "lblBasicTabSize"
        Me.lblBasicTabSize.Size = New System.Drawing.Size(62, 20)
        Me.lblBasicTabSize.TabIndex = 4
        Me.lblBasicTabSize.Text = "Tab size"
        Me.lblBasicTabSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBasicIndentSize
        '
        Me.txtBasicIndentSize.Location = New System.Drawing.Point(160, 24)
        Me.txtBasicIndentSize.Name = "txtBasicIndentSize"
        Me.txtBasicIndentSize.Size = New System.Drawing.Size(46, 20)
        Me.txtBasicIndentSize.TabIndex = 2
        Me.txtBasicIndentSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'optBasicIndentStyleBlock
        '
        Me.optBasicIndentStyleBlock.BackColor = System.Drawing.Color.Transparent
        Me.optBasicIndentStyleBlock.Location = New System.Drawing.Point(14, 42)
        Me.optBasicIndentStyleBlock.Name = "optBasicIndentStyleBlock"
        Me.optBasicIndentStyleBlock.Size = New System.Drawing.Size(60, 16)
        Me.optBasicIndentStyleBlock.TabIndex = 3
        Me.optBasicIndentStyleBlock.Text = "Block"
        Me.optBasicIndentStyleBlock.UseVisualStyleBackColor = False
        '
        'txtBasicTabSize
        '
        Me.txtBasicTabSize.Location = New System.Drawing.Point(160, 46)
        Me.txtBasicTabSize.Name = "txtBasicTabSize"
        Me.txtBasicTabSize.Size = New System.Drawing.Size(46, 20)
        Me.txtBasicTabSize.TabIndex = 5
        Me.txtBasicTabSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'optBasicIndentStyleNone
        '
        Me.optBasicIndentStyleNone.BackColor = System.Drawing.Color.Transparent
        Me.optBasicIndentStyleNone.Checked = True
        Me.optBasicIndentStyleNone.Location = New System.Drawing.Point(14, 24)
        Me.optBasicIndentStyleNone.Name = "optBasicIndentStyleNone"
        Me.optBasicIndentStyleNone.Size = New System.Drawing.Size(60, 16)
        Me.optBasicIndentStyleNone.TabIndex = 0
        Me.optBasicIndentStyleNone.TabStop = True
        Me.optBasicIndentStyleNone.Text = "None"
        Me.optBasicIndentStyleNone.UseVisualStyleBackColor = False
        '
        'optBasicIndentStyleSmart
        '
        Me.optBasicIndentStyleSmart.BackColor = System.Drawing.Color.Transparent
        Me.optBasicIndentStyleSmart.Location = New System.Drawing.Point(14, 60)
        Me.optBasicIndentStyleSmart.Name = "optBasicIndentStyleSmart"
        Me.optBasicIndentStyleSmart.Size = New System.Drawing.Size(60, 16)
        Me.optBasicIndentStyleSmart.TabIndex = 6
        Me.optBasicIndentStyleSmart.Text = "Smart"
        Me.optBasicIndentStyleSmart.UseVisualStyleBackColor = False
        '
        'tbMain_Fonts
        '
        Me.tbMain_Fonts.Controls.Add(Me.fraFonts)
        Me.tbMain_Fonts.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_Fonts.Name = "tbMain_Fonts"
        Me.tbMain_Fonts.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_Fonts.TabIndex = 1
        Me.tbMain_Fonts.Text = "Fonts"
        Me.tbMain_Fonts.UseVisualStyleBackColor = True
        '
        'fraFonts
        '
        Me.fraFonts.BackColor = System.Drawing.Color.Transparent
        Me.fraFonts.Controls.Add(Me.chkFontBold)
        Me.fraFonts.Controls.Add(Me.cmdCopyIDEEditorFonts)
        Me.fraFonts.Controls.Add(Me.clrFonts)
        Me.fraFonts.Controls.Add(Me.chkHideASPNETFontItems)
        Me.fraFonts.Controls.Add(Me.chkUseEditorFonts)
        Me.fraFonts.Controls.Add(Me.lblColor)
        Me.fraFonts.Controls.Add(Me.chkMonochromePrinting)
        Me.fraFonts.Controls.Add(Me.cboFontName)
        Me.fraFonts.Controls.Add(Me.cboFontSize)
        Me.fraFonts.Controls.Add(Me.lstFontFor)
        Me.fraFonts.Controls.Add(Me.lblSize)
        Me.fraFonts.Controls.Add(Me.lblFontsfor)
        Me.fraFonts.Controls.Add(Me.lblName)
        Me.fraFonts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraFonts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraFonts.Location = New System.Drawing.Point(0, 0)
        Me.fraFonts.Name = "fraFonts"
        Me.fraFonts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraFonts.Size = New System.Drawing.Size(248, 373)
        Me.fraFonts.TabIndex = 0
        Me.fraFonts.TabStop = False
        Me.fraFonts.Text = "Fonts:"
        '
        'chkFontBold
        '
        Me.chkFontBold.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkFontBold.AutoSize = True
        Me.chkFontBold.Location = New System.Drawing.Point(135, 266)
        Me.chkFontBold.Name = "chkFontBold"
        Me.chkFontBold.Size = New System.Drawing.Size(47, 17)
        Me.chkFontBold.TabIndex = 8
        Me.chkFontBold.Text = "Bold"
        Me.chkFontBold.UseVisualStyleBackColor = True
        '
        'clrFonts
        '
        Me.clrFonts.Location = New System.Drawing.Point(46, 290)
        Me.clrFonts.Name = "clrFonts"
        Me.clrFonts.Size = New System.Drawing.Size(75, 23)
        Me.clrFonts.TabIndex = 10
        '
        'chkHideASPNETFontItems
        '
        Me.chkHideASPNETFontItems.BackColor = System.Drawing.Color.Transparent
        Me.chkHideASPNETFontItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkHideASPNETFontItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkHideASPNETFontItems.Location = New System.Drawing.Point(48, 211)
        Me.chkHideASPNETFontItems.Name = "chkHideASPNETFontItems"
        Me.chkHideASPNETFontItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkHideASPNETFontItems.Size = New System.Drawing.Size(196, 18)
        Me.chkHideASPNETFontItems.TabIndex = 3
        Me.chkHideASPNETFontItems.Text = "Do not show ASP.NET Font Items"
        Me.chkHideASPNETFontItems.UseVisualStyleBackColor = False
        '
        'chkUseEditorFonts
        '
        Me.chkUseEditorFonts.BackColor = System.Drawing.Color.Transparent
        Me.chkUseEditorFonts.Location = New System.Drawing.Point(46, 319)
        Me.chkUseEditorFonts.Name = "chkUseEditorFonts"
        Me.chkUseEditorFonts.Size = New System.Drawing.Size(194, 18)
        Me.chkUseEditorFonts.TabIndex = 11
        Me.chkUseEditorFonts.Text = "Use IDE Editor Font Settings"
        Me.chkUseEditorFonts.UseVisualStyleBackColor = False
        '
        'lblColor
        '
        Me.lblColor.BackColor = System.Drawing.Color.Transparent
        Me.lblColor.Location = New System.Drawing.Point(5, 290)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(38, 14)
        Me.lblColor.TabIndex = 9
        Me.lblColor.Text = "Color"
        Me.lblColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkMonochromePrinting
        '
        Me.chkMonochromePrinting.BackColor = System.Drawing.Color.Transparent
        Me.chkMonochromePrinting.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMonochromePrinting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonochromePrinting.Location = New System.Drawing.Point(46, 343)
        Me.chkMonochromePrinting.Name = "chkMonochromePrinting"
        Me.chkMonochromePrinting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMonochromePrinting.Size = New System.Drawing.Size(194, 18)
        Me.chkMonochromePrinting.TabIndex = 12
        Me.chkMonochromePrinting.Text = "Monochrome Printing"
        Me.chkMonochromePrinting.UseVisualStyleBackColor = False
        '
        'cboFontName
        '
        Me.cboFontName.BackColor = System.Drawing.SystemColors.Window
        Me.cboFontName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFontName.FormattingEnabled = True
        Me.cboFontName.Location = New System.Drawing.Point(46, 236)
        Me.cboFontName.Name = "cboFontName"
        Me.cboFontName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFontName.Size = New System.Drawing.Size(180, 21)
        Me.cboFontName.Sorted = True
        Me.cboFontName.TabIndex = 5
        '
        'cboFontSize
        '
        Me.cboFontSize.BackColor = System.Drawing.SystemColors.Window
        Me.cboFontSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFontSize.FormattingEnabled = True
        Me.cboFontSize.Location = New System.Drawing.Point(46, 263)
        Me.cboFontSize.Name = "cboFontSize"
        Me.cboFontSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFontSize.Size = New System.Drawing.Size(74, 21)
        Me.cboFontSize.TabIndex = 7
        '
        'lstFontFor
        '
        Me.lstFontFor.BackColor = System.Drawing.SystemColors.Window
        Me.lstFontFor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstFontFor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFontFor.FormattingEnabled = True
        Me.lstFontFor.Location = New System.Drawing.Point(48, 18)
        Me.lstFontFor.Name = "lstFontFor"
        Me.lstFontFor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstFontFor.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstFontFor.Size = New System.Drawing.Size(180, 160)
        Me.lstFontFor.TabIndex = 1
        '
        'lblSize
        '
        Me.lblSize.BackColor = System.Drawing.Color.Transparent
        Me.lblSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSize.Location = New System.Drawing.Point(5, 266)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSize.Size = New System.Drawing.Size(38, 13)
        Me.lblSize.TabIndex = 6
        Me.lblSize.Text = "Size"
        Me.lblSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFontsfor
        '
        Me.lblFontsfor.BackColor = System.Drawing.Color.Transparent
        Me.lblFontsfor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFontsfor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFontsfor.Location = New System.Drawing.Point(8, 20)
        Me.lblFontsfor.Name = "lblFontsfor"
        Me.lblFontsfor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFontsfor.Size = New System.Drawing.Size(38, 13)
        Me.lblFontsfor.TabIndex = 0
        Me.lblFontsfor.Text = "For"
        Me.lblFontsfor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblName.Location = New System.Drawing.Point(5, 236)
        Me.lblName.Name = "lblName"
        Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblName.Size = New System.Drawing.Size(38, 18)
        Me.lblName.TabIndex = 4
        Me.lblName.Text = "Name"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbMain_Line_Numbers
        '
        Me.tbMain_Line_Numbers.Controls.Add(Me.grpGeneral)
        Me.tbMain_Line_Numbers.Location = New System.Drawing.Point(4, 4)
        Me.tbMain_Line_Numbers.Name = "tbMain_Line_Numbers"
        Me.tbMain_Line_Numbers.Size = New System.Drawing.Size(248, 373)
        Me.tbMain_Line_Numbers.TabIndex = 0
        Me.tbMain_Line_Numbers.Text = "Line Numbers"
        Me.tbMain_Line_Numbers.UseVisualStyleBackColor = True
        '
        'grpGeneral
        '
        Me.grpGeneral.Controls.Add(Me.lblLineInterval)
        Me.grpGeneral.Controls.Add(Me.txtLineNumberStep)
        Me.grpGeneral.Controls.Add(Me.chkPrintLineNumbers)
        Me.grpGeneral.Controls.Add(Me.grpResetLineNumbers)
        Me.grpGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpGeneral.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpGeneral.Location = New System.Drawing.Point(0, 0)
        Me.grpGeneral.Name = "grpGeneral"
        Me.grpGeneral.Size = New System.Drawing.Size(248, 373)
        Me.grpGeneral.TabIndex = 0
        Me.grpGeneral.TabStop = False
        Me.grpGeneral.Text = "Line Numbers:"
        '
        'lblLineInterval
        '
        Me.lblLineInterval.BackColor = System.Drawing.Color.Transparent
        Me.lblLineInterval.Location = New System.Drawing.Point(28, 50)
        Me.lblLineInterval.Name = "lblLineInterval"
        Me.lblLineInterval.Size = New System.Drawing.Size(112, 16)
        Me.lblLineInterval.TabIndex = 1
        Me.lblLineInterval.Text = "Line number  interval"
        '
        'txtLineNumberStep
        '
        Me.txtLineNumberStep.DecimalPlaces = 0
        Me.txtLineNumberStep.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLineNumberStep.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtLineNumberStep.Location = New System.Drawing.Point(146, 46)
        Me.txtLineNumberStep.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.txtLineNumberStep.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtLineNumberStep.Name = "txtLineNumberStep"
        Me.txtLineNumberStep.Size = New System.Drawing.Size(64, 20)
        Me.txtLineNumberStep.TabIndex = 2
        Me.txtLineNumberStep.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkPrintLineNumbers
        '
        Me.chkPrintLineNumbers.BackColor = System.Drawing.Color.Transparent
        Me.chkPrintLineNumbers.Checked = True
        Me.chkPrintLineNumbers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPrintLineNumbers.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPrintLineNumbers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPrintLineNumbers.Location = New System.Drawing.Point(12, 23)
        Me.chkPrintLineNumbers.Name = "chkPrintLineNumbers"
        Me.chkPrintLineNumbers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPrintLineNumbers.Size = New System.Drawing.Size(214, 17)
        Me.chkPrintLineNumbers.TabIndex = 0
        Me.chkPrintLineNumbers.Text = "Output line numbers"
        Me.chkPrintLineNumbers.UseVisualStyleBackColor = False
        '
        'grpResetLineNumbers
        '
        Me.grpResetLineNumbers.Controls.Add(Me.optResetLineNumbersStartOfProjectItem)
        Me.grpResetLineNumbers.Controls.Add(Me.optResetLineNumbersStartOfProcedure)
        Me.grpResetLineNumbers.Controls.Add(Me.optResetLineNumbersNever)
        Me.grpResetLineNumbers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpResetLineNumbers.Location = New System.Drawing.Point(28, 85)
        Me.grpResetLineNumbers.Name = "grpResetLineNumbers"
        Me.grpResetLineNumbers.Size = New System.Drawing.Size(212, 105)
        Me.grpResetLineNumbers.TabIndex = 3
        Me.grpResetLineNumbers.TabStop = False
        Me.grpResetLineNumbers.Text = "Reset line numbers:"
        '
        'optResetLineNumbersStartOfProjectItem
        '
        Me.optResetLineNumbersStartOfProjectItem.BackColor = System.Drawing.Color.Transparent
        Me.optResetLineNumbersStartOfProjectItem.Location = New System.Drawing.Point(12, 76)
        Me.optResetLineNumbersStartOfProjectItem.Name = "optResetLineNumbersStartOfProjectItem"
        Me.optResetLineNumbersStartOfProjectItem.Size = New System.Drawing.Size(174, 19)
        Me.optResetLineNumbersStartOfProjectItem.TabIndex = 2
        Me.optResetLineNumbersStartOfProjectItem.Text = "Start of a Project Item"
        Me.optResetLineNumbersStartOfProjectItem.UseVisualStyleBackColor = False
        '
        'optResetLineNumbersStartOfProcedure
        '
        Me.optResetLineNumbersStartOfProcedure.BackColor = System.Drawing.Color.Transparent
        Me.optResetLineNumbersStartOfProcedure.Location = New System.Drawing.Point(12, 51)
        Me.optResetLineNumbersStartOfProcedure.Name = "optResetLineNumbersStartOfProcedure"
        Me.optResetLineNumbersStartOfProcedure.Size = New System.Drawing.Size(174, 19)
        Me.optResetLineNumbersStartOfProcedure.TabIndex = 1
        Me.optResetLineNumbersStartOfProcedure.Text = "Start of a Procedure"
        Me.optResetLineNumbersStartOfProcedure.UseVisualStyleBackColor = False
        '
        'optResetLineNumbersNever
        '
        Me.optResetLineNumbersNever.BackColor = System.Drawing.Color.Transparent
        Me.optResetLineNumbersNever.Location = New System.Drawing.Point(12, 26)
        Me.optResetLineNumbersNever.Name = "optResetLineNumbersNever"
        Me.optResetLineNumbersNever.Size = New System.Drawing.Size(174, 19)
        Me.optResetLineNumbersNever.TabIndex = 0
        Me.optResetLineNumbersNever.Text = "Never"
        Me.optResetLineNumbersNever.UseVisualStyleBackColor = False
        '
        'tbMain
        '
        Me.tbMain.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.tbMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbMain.Controls.Add(Me.tbMain_Line_Numbers)
        Me.tbMain.Controls.Add(Me.tbMain_Fonts)
        Me.tbMain.Controls.Add(Me.tbMain_Basic_Indenting)
        Me.tbMain.Controls.Add(Me.tbMain_Misc)
        Me.tbMain.Controls.Add(Me.tbMain_JSharp_Indenting)
        Me.tbMain.Controls.Add(Me.tbMain_Line_Spacing)
        Me.tbMain.Controls.Add(Me.tbMain_Coversheet)
        Me.tbMain.Controls.Add(Me.tbMain_Watermark)
        Me.tbMain.Controls.Add(Me.tbMain_Dividers)
        Me.tbMain.Controls.Add(Me.tbMain_CSharp_Indenting)
        Me.tbMain.Controls.Add(Me.tbMain_Bitmaps)
        Me.tbMain.Controls.Add(Me.tbMain_HeaderFooter)
        Me.tbMain.Controls.Add(Me.tbMain_HTML_Indenting)
        Me.tbMain.Controls.Add(Me.tbMain_XML_Indenting)
        Me.tbMain.Controls.Add(Me.tbMain_CSS_Indenting)
        Me.tbMain.Controls.Add(Me.tbMain_Connecting_Lines)
        Me.tbMain.Controls.Add(Me.tbMain_Print_Quality)
        Me.tbMain.Controls.Add(Me.tbMain_PageMargins)
        Me.tbMain.Controls.Add(Me.tbMain_ExcludeFiles)
        Me.tbMain.Location = New System.Drawing.Point(3, 255)
        Me.tbMain.Margin = New System.Windows.Forms.Padding(0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.Padding = New System.Drawing.Point(0, 0)
        Me.tbMain.SelectedIndex = 1
        Me.tbMain.Size = New System.Drawing.Size(256, 399)
        Me.tbMain.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tbMain.TabIndex = 1
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(882, 693)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdResetDefaults)
        Me.Controls.Add(Me.stMain)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.grpPrinter)
        Me.Controls.Add(Me.trwOptions)
        Me.Controls.Add(Me.tbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = COMPONENT_NAME
        Me.Text = COMPONENT_NAME
        Me.grpOptions.ResumeLayout(False)
        Me.grpPrinter.ResumeLayout(False)
        CType(Me.progress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbMain_ExcludeFiles.ResumeLayout(False)
        Me.grpExcludeFiles.ResumeLayout(False)
        Me.grpExcludeFiles.PerformLayout()
        Me.tbMain_PageMargins.ResumeLayout(False)
        Me.grpPaperSize.ResumeLayout(False)
        Me.grpOrientation.ResumeLayout(False)
        CType(Me.imgPortraitOrientation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgLandscapeOrientation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMargins.ResumeLayout(False)
        Me.grpMargins.PerformLayout()
        Me.tbMain_Print_Quality.ResumeLayout(False)
        Me.fraQuality.ResumeLayout(False)
        Me.tbMain_Connecting_Lines.ResumeLayout(False)
        Me.grpLineAttributes.ResumeLayout(False)
        Me.grpLineAttributes.PerformLayout()
        Me.tbMain_CSS_Indenting.ResumeLayout(False)
        Me.grpCSSIndenting.ResumeLayout(False)
        Me.grpCSSIndentSettings.ResumeLayout(False)
        Me.grpCSSIndentSettings.PerformLayout()
        CType(Me.txtCSSIndentSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCSSTabSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbMain_XML_Indenting.ResumeLayout(False)
        Me.grpXMLIndenting.ResumeLayout(False)
        Me.grpXMLCurrentSettings.ResumeLayout(False)
        Me.grpXMLCurrentSettings.PerformLayout()
        CType(Me.txtXMLIndentSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtXMLTabSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbMain_HTML_Indenting.ResumeLayout(False)
        Me.grpHTMLIndenting.ResumeLayout(False)
        Me.grpHTMLIndentSettings.ResumeLayout(False)
        Me.grpHTMLIndentSettings.PerformLayout()
        CType(Me.txtHTMLIndentSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHTMLTabSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbMain_HeaderFooter.ResumeLayout(False)
        Me.fraHeader.ResumeLayout(False)
        Me.fraFooter.ResumeLayout(False)
        Me.tbMain_Bitmaps.ResumeLayout(False)
        Me.fraBitmaps.ResumeLayout(False)
        Me.fraBitmaps.PerformLayout()
        Me.tbMain_CSharp_Indenting.ResumeLayout(False)
        Me.grpCSharpIndenting.ResumeLayout(False)
        Me.grpCSharpIndentSettings.ResumeLayout(False)
        Me.grpCSharpIndentSettings.PerformLayout()
        CType(Me.txtCSharpIndentSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCSharpTabSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbMain_Dividers.ResumeLayout(False)
        Me.grpDividers.ResumeLayout(False)
        Me.grpDividerLineAttributes.ResumeLayout(False)
        Me.grpDividerLineAttributes.PerformLayout()
        Me.tbMain_Watermark.ResumeLayout(False)
        Me.grpWatermarks.ResumeLayout(False)
        Me.grpWatermarks.PerformLayout()
        Me.tbMain_Coversheet.ResumeLayout(False)
        Me.grpCoversheet.ResumeLayout(False)
        Me.grpCoversheet.PerformLayout()
        Me.tbMain_Line_Spacing.ResumeLayout(False)
        Me.fraLineSpacing.ResumeLayout(False)
        Me.tbMain_JSharp_Indenting.ResumeLayout(False)
        Me.grpJSharpIndenting.ResumeLayout(False)
        Me.grpJSharpIndentingCurrentSettings.ResumeLayout(False)
        Me.grpJSharpIndentingCurrentSettings.PerformLayout()
        CType(Me.txtJSharpTabSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtJSharpIndentSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbMain_Misc.ResumeLayout(False)
        Me.grpProcedures.ResumeLayout(False)
        Me.grpProduceIndex.ResumeLayout(False)
        Me.tbMain_Basic_Indenting.ResumeLayout(False)
        Me.grpBasicIndenting.ResumeLayout(False)
        Me.grpBasicIndentingCurrentSettings.ResumeLayout(False)
        Me.grpBasicIndentingCurrentSettings.PerformLayout()
        CType(Me.txtBasicIndentSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBasicTabSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbMain_Fonts.ResumeLayout(False)
        Me.fraFonts.ResumeLayout(False)
        Me.fraFonts.PerformLayout()
        Me.tbMain_Line_Numbers.ResumeLayout(False)
        Me.grpGeneral.ResumeLayout(False)
        Me.grpResetLineNumbers.ResumeLayout(False)
        Me.tbMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
