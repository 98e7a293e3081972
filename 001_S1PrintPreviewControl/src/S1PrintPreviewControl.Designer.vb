<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class S1PrintPreviewControl
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
        m_PrintDocument.Dispose()
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(S1PrintPreviewControl))
        Me.imgPrinter = New System.Windows.Forms.ImageList(Me.components)
        Me.C1PrintPreviewControl = New C1.Win.C1Preview.C1PrintPreviewControl
        CType(Me.C1PrintPreviewControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1PrintPreviewControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'imgPrinter
        '
        Me.imgPrinter.ImageStream = CType(resources.GetObject("imgPrinter.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgPrinter.TransparentColor = System.Drawing.Color.Transparent
        Me.imgPrinter.Images.SetKeyName(0, "")
        Me.imgPrinter.Images.SetKeyName(1, "")
        '
        'C1PrintPreviewControl
        '
        Me.C1PrintPreviewControl.AvailablePreviewActions = CType(1400373002, C1.Win.C1Preview.C1PreviewActionFlags)
        Me.C1PrintPreviewControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1PrintPreviewControl.Location = New System.Drawing.Point(0, 0)
        Me.C1PrintPreviewControl.Name = "C1PrintPreviewControl"
        Me.C1PrintPreviewControl.PreviewOutlineView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1PrintPreviewControl.PreviewOutlineView.Location = New System.Drawing.Point(0, 0)
        Me.C1PrintPreviewControl.PreviewOutlineView.Name = "PreviewOutlineView"
        Me.C1PrintPreviewControl.PreviewOutlineView.Size = New System.Drawing.Size(165, 427)
        Me.C1PrintPreviewControl.PreviewOutlineView.TabIndex = 0
        Me.C1PrintPreviewControl.PreviewPane.IntegrateExternalTools = True
        Me.C1PrintPreviewControl.PreviewPane.TabIndex = 0
        Me.C1PrintPreviewControl.PreviewPane.ZoomFactor = 0.31678357716951901
        Me.C1PrintPreviewControl.PreviewPane.ZoomMode = CType(4, C1.Win.C1Preview.ZoomModeEnum)
        Me.C1PrintPreviewControl.PreviewTextSearchPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.C1PrintPreviewControl.PreviewTextSearchPanel.Location = New System.Drawing.Point(530, 0)
        Me.C1PrintPreviewControl.PreviewTextSearchPanel.MinimumSize = New System.Drawing.Size(200, 240)
        Me.C1PrintPreviewControl.PreviewTextSearchPanel.Name = "PreviewTextSearchPanel"
        Me.C1PrintPreviewControl.PreviewTextSearchPanel.Size = New System.Drawing.Size(200, 453)
        Me.C1PrintPreviewControl.PreviewTextSearchPanel.TabIndex = 0
        Me.C1PrintPreviewControl.PreviewTextSearchPanel.Visible = False
        Me.C1PrintPreviewControl.PreviewThumbnailView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1PrintPreviewControl.PreviewThumbnailView.Location = New System.Drawing.Point(0, 0)
        Me.C1PrintPreviewControl.PreviewThumbnailView.Name = "PreviewThumbnailView"
        Me.C1PrintPreviewControl.PreviewThumbnailView.Size = New System.Drawing.Size(165, 380)
        Me.C1PrintPreviewControl.PreviewThumbnailView.TabIndex = 0
        Me.C1PrintPreviewControl.PreviewThumbnailView.UseImageAsThumbnail = False
        Me.C1PrintPreviewControl.Size = New System.Drawing.Size(777, 453)
        Me.C1PrintPreviewControl.TabIndex = 0
        Me.C1PrintPreviewControl.Text = "C1PrintPreviewControl"
        Me.C1PrintPreviewControl.ToolBars.File.Open.Image = CType(resources.GetObject("resource.Image"), System.Drawing.Image)
        Me.C1PrintPreviewControl.ToolBars.File.Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreviewControl.ToolBars.File.Open.Name = "Open"
        Me.C1PrintPreviewControl.ToolBars.File.Open.Size = New System.Drawing.Size(32, 22)
        Me.C1PrintPreviewControl.ToolBars.File.Open.Tag = "BtnOpen"
        Me.C1PrintPreviewControl.ToolBars.File.Open.ToolTipText = "Open"
        Me.C1PrintPreviewControl.ToolBars.File.Open.Visible = False
        Me.C1PrintPreviewControl.ToolBars.File.PageSetup.Image = CType(resources.GetObject("resource.Image1"), System.Drawing.Image)
        Me.C1PrintPreviewControl.ToolBars.File.PageSetup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreviewControl.ToolBars.File.PageSetup.Name = "PageSetup"
        Me.C1PrintPreviewControl.ToolBars.File.PageSetup.Size = New System.Drawing.Size(23, 22)
        Me.C1PrintPreviewControl.ToolBars.File.PageSetup.Tag = "BtnPageSetup"
        Me.C1PrintPreviewControl.ToolBars.File.PageSetup.ToolTipText = "Page Setup"
        Me.C1PrintPreviewControl.ToolBars.File.PageSetup.Visible = False
        Me.C1PrintPreviewControl.ToolBars.File.Reflow.Image = CType(resources.GetObject("resource.Image2"), System.Drawing.Image)
        Me.C1PrintPreviewControl.ToolBars.File.Reflow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreviewControl.ToolBars.File.Reflow.Name = "Reflow"
        Me.C1PrintPreviewControl.ToolBars.File.Reflow.Size = New System.Drawing.Size(23, 22)
        Me.C1PrintPreviewControl.ToolBars.File.Reflow.Tag = "BtnReflow"
        Me.C1PrintPreviewControl.ToolBars.File.Reflow.ToolTipText = "Reflow"
        Me.C1PrintPreviewControl.ToolBars.File.Reflow.Visible = False
        Me.C1PrintPreviewControl.ToolBars.Text.SelectText.Image = CType(resources.GetObject("resource.Image3"), System.Drawing.Image)
        Me.C1PrintPreviewControl.ToolBars.Text.SelectText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreviewControl.ToolBars.Text.SelectText.Name = "SelectText"
        Me.C1PrintPreviewControl.ToolBars.Text.SelectText.Size = New System.Drawing.Size(23, 22)
        Me.C1PrintPreviewControl.ToolBars.Text.SelectText.Tag = "BtnSelectText"
        Me.C1PrintPreviewControl.ToolBars.Text.SelectText.ToolTipText = "Select Text"
        Me.C1PrintPreviewControl.ToolBars.Text.SelectText.Visible = False
        '
        'S1PrintPreviewControl
        '
        Me.Controls.Add(Me.C1PrintPreviewControl)
        Me.Name = "S1PrintPreviewControl"
        Me.Size = New System.Drawing.Size(777, 453)
        CType(Me.C1PrintPreviewControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1PrintPreviewControl.ResumeLayout(False)
        Me.C1PrintPreviewControl.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PageSetupDialog As System.Windows.Forms.PageSetupDialog
    Friend WithEvents imgPrinter As System.Windows.Forms.ImageList
    Friend WithEvents C1PrintPreviewControl As C1.Win.C1Preview.C1PrintPreviewControl

End Class
