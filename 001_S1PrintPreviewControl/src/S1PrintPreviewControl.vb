' Wraps a C1PrintPreviewControl that shows an S1PrintDocument, prints it through a PrintDialog and
' a C1PrintManager, and saves it as PDF, RTF or HTML through C1 exporters. The constructor runs
' Initialise, which creates the document, applies page defaults and hooks the outline view.
' ShowDocument then puts that document in the preview and attaches the toolbar Print and Save
' handlers. LongOperation events from the document and the exporters are re-raised to the host,
' with DoEvents between steps. Selecting an outline node stores its render object in
' m_roTargetCell and repaints the pane, and the Paint handler draws a green arrow beside that
' object.
Imports System.Drawing.Printing
Imports C1.C1Preview
Imports C1.C1Preview.Export
Imports C1.Win.C1Preview
Imports System.ComponentModel

Public Class S1PrintPreviewControl

    ''' <summary>
    ''' The exporters are declared WithEvents so their LongOperation events reach the handlers
    ''' below; Save assigns a fresh exporter to the matching field on each export.
    ''' </summary>
    Private WithEvents m_htmlExporter As HtmlExporter
    Private WithEvents m_pdfExporter As PdfExporter
    ''' <summary>
    ''' Created by Initialise and shown by ShowDocument; Print sends this document to the printer,
    ''' and its Reserved flag limits the print range and switches on PDF security.
    ''' </summary>
    Private WithEvents m_PrintDocument As S1PrintDocument
    Private WithEvents m_rtfExporter As RtfExporter
    ''' <summary>
    ''' Default file name offered by the Save dialog; set through ExportFileName.
    ''' </summary>
    Private m_sExportFileName As String
    ''' <summary>
    ''' Render object picked in the outline view; while it is Nothing the Paint handler draws no
    ''' marker.
    ''' </summary>
    Private m_roTargetCell As RenderObject = Nothing
    Private m_pen As Pen = Nothing

#Region "Event Handlers"
    Public Event BusyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Re-raises the document's event with the document as sender, so the host sees the original
    ''' source.
    ''' </summary>
    Private Sub m_PrintDocument_BusyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_PrintDocument.BusyStateChanged
        RaiseEvent BusyStateChanged(sender, e)
    End Sub

    Public Event LongOperation(ByVal sender As Object, ByVal e As LongOperationEventArgs)
    <Description("An event raised to indicate long HTML exporting operation.")> _
    Private Sub m_htmlExporter_LongOperation(ByVal sender As Object, ByVal e As LongOperationEventArgs) Handles m_htmlExporter.LongOperation
        ' The wait cursor is set again on every progress notification; Save puts the default
        ' cursor back when the export ends or fails.
        Me.C1PrintPreviewControl.PreviewPane.Cursor = Cursors.WaitCursor
        RaiseEvent LongOperation(sender, e)
        ' Lets pending window messages, such as repaints, be processed while the operation
        ' continues.
        Application.DoEvents()
    End Sub
    <Description("An event raised to indicate long PDF exporting operation.")> _
    Private Sub m_pdfExporter_LongOperation(ByVal sender As Object, ByVal e As LongOperationEventArgs) Handles m_pdfExporter.LongOperation
        Me.C1PrintPreviewControl.PreviewPane.Cursor = Cursors.WaitCursor
        RaiseEvent LongOperation(sender, e)
        Application.DoEvents()
    End Sub
    <Description("An event raised to indicate long RTF exporting operation.")> _
    Private Sub m_rtfExporter_LongOperation(ByVal sender As Object, ByVal e As LongOperationEventArgs) Handles m_rtfExporter.LongOperation
        Me.C1PrintPreviewControl.PreviewPane.Cursor = Cursors.WaitCursor
        RaiseEvent LongOperation(sender, e)
        Application.DoEvents()
    End Sub
    <Description("Toolbar Print button click handler.")> _
    Public Sub Print_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The name passed here is only used to label any error that Print reports.
        Print("Print", True)
    End Sub
    <Description("Toolbar Save button click handler.")> _
    Public Sub Save_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Save("Save")
    End Sub
#End Region

#Region "Methods"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.Initialise()
    End Sub

#Region "Printing and Saving"
    <Description("Prints the dpocument in the preview.")> _
    Public Sub Print(ByVal Name As String, ByVal ShowPrintSetupDialog As Boolean)
        Try
            Dim ps As New System.Drawing.Printing.PrinterSettings
            Dim pd As New System.Windows.Forms.PrintDialog
            Dim printManager As New C1.C1Preview.C1PrintManager

            ' These start values are replaced from the dialog before use, and they are only read
            ' after the user presses OK.
            Dim nFromPage As Integer = 0
            Dim nToPage As Integer = 3

            ' The page limits come from the previewed document.
            pd.PrinterSettings.MinimumPage = 1
            pd.PrinterSettings.MaximumPage = m_PrintDocument.Pages.Count

            ' A new PrinterSettings has FromPage and ToPage at 0, so the dialog opens on the full
            ' range; for a 12-page document it shows 1 to 12, and any other values are clamped
            ' into 1..12.
            If pd.PrinterSettings.FromPage = 0 Then
                pd.PrinterSettings.FromPage = pd.PrinterSettings.MinimumPage
            Else
                pd.PrinterSettings.FromPage = Math.Max(pd.PrinterSettings.FromPage, pd.PrinterSettings.MinimumPage)
            End If

            If pd.PrinterSettings.ToPage = 0 Then
                pd.PrinterSettings.ToPage = pd.PrinterSettings.MaximumPage
            Else
                pd.PrinterSettings.ToPage = Math.Min(pd.PrinterSettings.ToPage, pd.PrinterSettings.MaximumPage)
            End If

            pd.AllowPrintToFile = True
            pd.AllowSelection = True
            pd.AllowSomePages = True
            ' For a Reserved document the user cannot choose pages or a selection, so FromPage
            ' stays at its start value and the range is fixed further down.
            If m_PrintDocument.Reserved = True Then
                'we have Page scaled print, take only one page
                pd.AllowSomePages = False
                pd.AllowSelection = False
            End If
            ' The extended dialog is requested in both 32-bit and 64-bit processes.
            pd.UseEXDialog = True
            ' Nothing is printed if the dialog is cancelled.
            If pd.ShowDialog = Windows.Forms.DialogResult.OK Then
                nFromPage = pd.PrinterSettings.FromPage
                nToPage = pd.PrinterSettings.ToPage

                printManager.Document = m_PrintDocument
                If m_PrintDocument.Reserved = True Then
                    ' Reserved documents always end at page 3; for example, a 10-page document
                    ' with FromPage 1 prints pages 1 to 3.
                    printManager.Range = New OutputRange(nFromPage, 3)
                Else
                    printManager.Range = New OutputRange(nFromPage, nToPage)
                End If
                ' Pages are not rotated automatically to suit the paper.
                printManager.PrintOptions.AutoRotate = False
                ' Prints with the printer and page settings the user picked in the dialog.
                C1.C1Preview.Forms.ProgressForm.DoPrint(printManager, _
                                           pd.PrinterSettings, pd.PrinterSettings.DefaultPageSettings)
            End If
        Catch ex As Exception
            ShowError(ex, Name)
        End Try
    End Sub

    <Description("Save the document in the preview to a foprmat selected by the user.")> _
    Public Sub Save(ByVal Name As String)
        ' Errors are reported under this fixed name rather than the Name argument.
        Dim sName As String = "Save"
        Try
            TraceLog.Log("S1PrintPreviewControl", "CustomProperties", "Entered Save function")

            'Show the formating dialog here
            Dim oSFD As New SaveFileDialog
            With oSFD
                ' The dialog starts in a "Save" subfolder of the user's documents folder.
                .InitialDirectory = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Save")
                .FileName = Me.m_sExportFileName
                .Title = "Save document"
                .Filter = "Acrobat Files (*.pdf)|*.pdf|RTF Files (*.rtf)|*.rtf|HTML Files (*.html;*.htm)|*.html;*.htm"
            End With
            If oSFD.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

            Me.C1PrintPreviewControl.PreviewPane.Cursor = Cursors.WaitCursor

            ' FilterIndex is 1-based and follows the order of the Filter string: 1 is PDF, 2 is
            ' RTF and 3 is HTML.
            Select Case oSFD.FilterIndex
                Case 1
                    m_pdfExporter = ExportProviders.PdfExportProvider.NewExporter

                    With m_pdfExporter
                        ' Each exporter takes the document the preview currently shows, not the
                        ' m_PrintDocument field.
                        .Document = Me.C1PrintPreviewControl.Document
                        .ShowOptions = True
                        .UseCompression = False
                        .Preview = False
                        .EmbedTrueTypeFonts = True
                        Dim prDocument As S1PrintDocument
                        ' The exporter's document is converted to S1PrintDocument to read
                        ' Reserved; a document of any other type raises an exception, which the
                        ' Catch handles.
                        prDocument = .Document
                        ' Reserved documents get an owner password and have copying, editing and
                        ' printing turned off; other documents have all three allowed and get no
                        ' password here.
                        If prDocument.Reserved = True Then
                            'Encrypt the document.
                            .Security.AllowCopyContent = False
                            .Security.AllowEditContent = False
                            .Security.AllowPrint = False
                            .Security.OwnerPassword = GetResourceString("PrintPreviewPassword")
                        Else
                            'Do not encrypt the document.
                            .Security.AllowCopyContent = True
                            .Security.AllowEditContent = True
                            .Security.AllowPrint = True
                        End If
                    End With

                    ' The PDF and RTF exports run through the C1 progress form; the HTML export
                    ' below calls Export directly and reports progress only through LongOperation.
                    C1.C1Preview.Forms.ProgressForm.DoExport(m_pdfExporter, oSFD.FileName)
                Case 2
                    m_rtfExporter = ExportProviders.RtfExportProvider.NewExporter

                    With m_rtfExporter
                        .Document = Me.C1PrintPreviewControl.Document
                        .ShowOptions = True
                        .Paginated = True
                        .UseDrawingCanvas = True
                        .Preview = False
                        .FixedPositioning = True
                        .OpenXmlDocument = False
                    End With

                    C1.C1Preview.Forms.ProgressForm.DoExport(m_rtfExporter, oSFD.FileName)
                Case 3
                    m_htmlExporter = ExportProviders.HtmlExportProvider.NewExporter
                    With m_htmlExporter
                        .Document = Me.C1PrintPreviewControl.Document
                        .ShowOptions = True
                        .Paginated = True
                        .Preview = True
                        .FixedPositioning = True ' must by True
                        ' The export writes to the path chosen in the dialog, using the options
                        ' set just above.
                        .Export(oSFD.FileName)
                    End With
            End Select

            ' The cursor is reset both here and in the Catch, so the wait cursor set earlier never
            ' stays after an export.
            Me.C1PrintPreviewControl.PreviewPane.Cursor = Cursors.Default
        Catch ex As Exception
            Me.C1PrintPreviewControl.PreviewPane.Cursor = Cursors.Default
            ShowError(ex, sName)
        End Try
    End Sub

    Public Sub HideOPagesTab()
        ' Removes whatever control is first in the navigation panel, which shifts the others down
        ' one index.
        Me.C1PrintPreviewControl.PreviewNavigationPanel.Controls.RemoveAt(0)
    End Sub
    Public Sub HideOutlineTab()
        ' After HideOPagesTab has run, index 1 holds what was originally the third control; a
        ' panel with fewer than two controls makes RemoveAt throw.
        Me.C1PrintPreviewControl.PreviewNavigationPanel.Controls.RemoveAt(1)
    End Sub

#End Region

#Region "Initializing"

    'Initialises the PrintPreview control 
    <Description("Initialise the printer.")> _
    Public Sub Initialise()
        Dim Name As String = "Initialise"
        Try
            TraceLog.Log("S1PrintPreviewControl", "CustomProperties", "Entered initialise function")
            'Initialises the common control
            App_Graphics = Me.C1PrintPreviewControl.CreateGraphics
            App_Graphics.PageUnit = GraphicsUnit.Document
            ' Assigning the WithEvents field connects its BusyStateChanged and LongOperation
            ' handlers.
            m_PrintDocument = New S1PrintDocument

            'Sets the print preview object
            With Me.C1PrintPreviewControl
                .NavigationPanelVisible = True
                .Document = m_PrintDocument
                .PreviewPane.ZoomMode = CType(3, C1.Win.C1Preview.ZoomModeEnum)
                .PreviewPane.MouseMode = CType(1, C1.Win.C1Preview.MouseModeEnum)
                .PreviewPane.ShowPrintableArea = True

            End With

            With m_PrintDocument
                'Default page setup
                With .PageLayouts.Default.PageSettings
                    .Color = True
                    .Landscape = False
                    .PaperKind = PaperKind.A4
                    .BottomMargin = New Unit(2, CType(10, C1.C1Preview.UnitTypeEnum))
                    .LeftMargin = New Unit(2, CType(10, C1.C1Preview.UnitTypeEnum))
                    .RightMargin = New Unit(2, CType(10, C1.C1Preview.UnitTypeEnum))
                    .TopMargin = New Unit(2, CType(10, C1.C1Preview.UnitTypeEnum))
                End With
                .AllowNonReflowableDocs = True
                .PageLayouts.PrintFooterOnFirstPage = True
                .PageLayouts.PrintHeaderOnFirstPage = True
                .ResolvedUnit = CType(7, C1.C1Preview.UnitTypeEnum)
                .DefaultUnit = CType(7, C1.C1Preview.UnitTypeEnum)
            End With

            ' The outline view is found by type among the preview's child controls; if none is
            ' found, outline selection never moves the marker.
            Dim oOV As C1.Win.C1Preview.C1PreviewOutlineView = CType(C1FindControlOfType(Me.C1PrintPreviewControl, GetType(C1.Win.C1Preview.C1PreviewOutlineView)), C1.Win.C1Preview.C1PreviewOutlineView)
            If Not oOV Is Nothing Then
                AddHandler oOV.AfterSelect, AddressOf C1PrintPreviewControl_AfterSelect
            End If


        Catch ex As Exception
            C1Log(ex, Name)
        End Try
    End Sub

    ' select Location of node in ContentsPanel of C1PrintPreviewControl
    Private Sub C1PrintPreviewControl_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        ' Each outline tree node carries its OutlineNode in Tag; nodes with no tag or no location
        ' leave the current marker in place.
        Dim nodeObject As C1.C1Preview.OutlineNode
        Dim locationObject As C1.C1Preview.RenderObject

        nodeObject = e.Node.Tag
        If Not nodeObject Is Nothing Then
            locationObject = nodeObject.Location
            If Not locationObject Is Nothing Then
                Show_TargetCell(locationObject)
            End If
        End If
    End Sub

    Private Sub Show_TargetCell(ByVal roTargetCell As RenderObject)
        ' Invalidate makes the pane repaint, and its Paint handler draws the arrow at the new
        ' target.
        m_roTargetCell = roTargetCell
        Me.C1PrintPreviewControl.PreviewPane.Invalidate()
    End Sub

    <Description("An event raised to indicate long printing operation.")> _
    Private Sub m_PrintDocument_LongOperation(ByVal sender As Object, ByVal e As LongOperationEventArgs) Handles m_PrintDocument.LongOperation
        ' Forwards document progress the same way as the exporters do, but leaves the cursor as it
        ' is.
        RaiseEvent LongOperation(sender, e)
        Application.DoEvents()
    End Sub

    <Description("Flushes the contents of the current line and generates the document.")> _
    Public Sub ShowDocument()
        Me.C1PrintPreviewControl.Document = Document
        AddHandler Me.C1PrintPreviewControl.ToolBars.File.Print.Click, AddressOf Print_Clicked
        AddHandler Me.C1PrintPreviewControl.ToolBars.File.Save.Click, AddressOf Save_Clicked
        ' The following lines to prevent the toolbar to add a Print button click handler on itsown
        ' This will prevent Printing a document twice and
        ' Printing to a wrong Printer
        Me.C1PrintPreviewControl.ToolBars.File.Print.Tag = Nothing
        Me.C1PrintPreviewControl.ToolBars.File.Save.Tag = Nothing

    End Sub


#End Region

#End Region

#Region "Properties"


    Public Property ZoomFactor() As Double
        Get
            Return Me.C1PrintPreviewControl.PreviewPane.ZoomFactor
        End Get
        Set(ByVal Value As Double)
            Me.C1PrintPreviewControl.PreviewPane.ZoomFactor = Value
        End Set
    End Property

    Public Property ZoomMode() As C1.Win.C1Preview.ZoomModeEnum
        Get
            Return Me.C1PrintPreviewControl.PreviewPane.ZoomMode
        End Get
        Set(ByVal Value As C1.Win.C1Preview.ZoomModeEnum)
            Me.C1PrintPreviewControl.PreviewPane.ZoomMode = Value
        End Set
    End Property
    Public ReadOnly Property Images() As System.Windows.Forms.ImageList.ImageCollection
        Get
            Return Me.imgPrinter.Images
        End Get
    End Property
    Public Property NavigationPanel() As Boolean
        Get
            Return Me.C1PrintPreviewControl.NavigationPanelVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.C1PrintPreviewControl.NavigationPanelVisible = Value
        End Set
    End Property
    Public Property ExportFileName() As String
        Get
            Return m_sExportFileName
        End Get
        Set(ByVal Value As String)
            m_sExportFileName = Value
        End Set
    End Property

    <Description("Returns PrintDocument object.")> _
    Public Property Document() As S1PrintDocument
        Get
            Return m_PrintDocument
        End Get
        Set(ByVal Value As S1PrintDocument)
            Me.C1PrintPreviewControl.Document = Value
        End Set
    End Property

    <Description("Show or hide the navigation panel "), _
    DefaultValue(True), _
    Browsable(False)> _
    Public Property ShowNavigationPanel() As Boolean
        Get
            Return Me.C1PrintPreviewControl.NavigationPanelVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.C1PrintPreviewControl.NavigationPanelVisible = Value
        End Set
    End Property
    ''' <summary>
    ''' Only changes whether the toolbar Save button is visible.
    ''' </summary>
    Public WriteOnly Property ShowSave() As Boolean
        Set(ByVal Value As Boolean)
            Me.C1PrintPreviewControl.ToolBars.File.Save.Visible = Value
        End Set
    End Property
    <Description("Returns or set if Top ToolStrip Panel is visble.")> _
    Public Property ShowToolBars() As Boolean
        Get
            Return Me.C1PrintPreviewControl.TopToolStripPanelVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.C1PrintPreviewControl.TopToolStripPanelVisible = Value
        End Set
    End Property
    <Description("Returns true if Top ToolStrip Panel is visble.")> _
    Public ReadOnly Property ToolBars() As C1.Win.C1Preview.C1PrintPreviewControl.PreviewToolBars
        Get
            Return Me.C1PrintPreviewControl.ToolBars
        End Get
    End Property
#End Region

#Region " Target Cell "
    ''' <summary>
    ''' Example of the triangle: a line-number fragment at x 120 with height 16 and a target at y
    ''' 200 give points (110,200), (118,208) and (110,216), an arrow pointing right.
    ''' </summary>
    Private Sub C1PrintPreviewControl_PreviewPane_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles C1PrintPreviewControl.PreviewPane.Paint
        ' draw small arrow next to target object displayed in preview pane to mark this object
        ' if target object is line number cell then draw marker in text cell
        Dim fragment As C1.C1Preview.RenderFragment
        Dim fragmentLineNumber As C1.C1Preview.RenderFragment

        If Not m_roTargetCell Is Nothing Then
            ' Only the first fragment is used, so the marker follows the first place the target is
            ' rendered.
            fragment = m_roTargetCell.Fragments(0)
            ' The document's line-number object always sets the arrow's X position and its height,
            ' whatever object is targeted.
            fragmentLineNumber = m_PrintDocument.roLineNumber.Fragments(0)

            Dim paneTargetPrev As C1.Win.C1Preview.C1PreviewPane = Me.C1PrintPreviewControl.PreviewPane
            Dim ruFragmentBounds As RectangleD = fragment.BoundsOnPage
            Dim ruLNFragmentBounds As RectangleD = fragmentLineNumber.BoundsOnPage

            ' Both rectangles are converted from resolved units to pixels at the pane's DPI and
            ' then placed in client space on the target fragment's page.
            Dim pxFragmentBounds As RectangleF = paneTargetPrev.DocumentToClient(fragment.PageIndex, m_roTargetCell.Document.FromRU(ruFragmentBounds, CType(5, C1.C1Preview.UnitTypeEnum), paneTargetPrev.DpiX, paneTargetPrev.DpiY).ToRectangleF())
            Dim pxLNFragmentBounds As RectangleF = paneTargetPrev.DocumentToClient(fragment.PageIndex, fragmentLineNumber.Document.FromRU(ruLNFragmentBounds, CType(5, C1.C1Preview.UnitTypeEnum), paneTargetPrev.DpiX, paneTargetPrev.DpiY).ToRectangleF())

            ' The tip sits 10 pixels to the left of the line-number cell, level with the top of
            ' the target.
            Dim arrowTipX As Double = pxLNFragmentBounds.X - 10
            Dim arrowTipY As Double = pxFragmentBounds.Y
            Dim arrowHeight As Double = pxLNFragmentBounds.Height
            Dim arrow(2) As Point
            arrow(0) = New Point(CInt(arrowTipX), CInt(arrowTipY))
            arrow(1) = New Point(CInt(arrowTipX + arrowHeight / 2), CInt(arrowTipY + arrowHeight / 2))
            arrow(2) = New Point(CInt(arrowTipX), CInt(arrowTipY + arrowHeight))

            Dim arrowFillBrush As SolidBrush = New SolidBrush(Color.Green)
            Dim arrowFillMode As Drawing2D.FillMode = Drawing2D.FillMode.Winding

            e.Graphics.FillPolygon(arrowFillBrush, arrow, arrowFillMode)
            ' The brush is created and disposed on every paint, so no GDI object outlives the
            ' call.
            arrowFillBrush.Dispose()
        End If

    End Sub
#End Region

End Class
