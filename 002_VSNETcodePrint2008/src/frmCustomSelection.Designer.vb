Partial Class frmCustomSelection
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomSelection))
        Me.imgToolbars = New System.Windows.Forms.ImageList(Me.components)
        Me.imgCustomSelection = New System.Windows.Forms.ImageList(Me.components)
        Me.dlgSaveFile = New System.Windows.Forms.SaveFileDialog
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnRestore = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.btnExport = New System.Windows.Forms.ToolBarButton
        Me.btnRefresh = New System.Windows.Forms.ToolBarButton
        Me.tbrBottom = New System.Windows.Forms.ToolBar
        Me.btnPreview = New System.Windows.Forms.ToolBarButton
        Me.tbrTop = New System.Windows.Forms.ToolBar
        Me.btnPrint = New System.Windows.Forms.ToolBarButton
        Me.trwSolution = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'imgToolbars
        '
        Me.imgToolbars.ImageStream = CType(resources.GetObject("imgToolbars.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbars.TransparentColor = System.Drawing.Color.Transparent
        Me.imgToolbars.Images.SetKeyName(0, "")
        Me.imgToolbars.Images.SetKeyName(1, "")
        Me.imgToolbars.Images.SetKeyName(2, "")
        Me.imgToolbars.Images.SetKeyName(3, "")
        Me.imgToolbars.Images.SetKeyName(4, "")
        Me.imgToolbars.Images.SetKeyName(5, "")
        '
        'imgCustomSelection
        '
        Me.imgCustomSelection.ImageStream = CType(resources.GetObject("imgCustomSelection.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgCustomSelection.TransparentColor = System.Drawing.Color.Transparent
        Me.imgCustomSelection.Images.SetKeyName(0, "")
        Me.imgCustomSelection.Images.SetKeyName(1, "")
        Me.imgCustomSelection.Images.SetKeyName(2, "")
        Me.imgCustomSelection.Images.SetKeyName(3, "")
        Me.imgCustomSelection.Images.SetKeyName(4, "")
        Me.imgCustomSelection.Images.SetKeyName(5, "")
        Me.imgCustomSelection.Images.SetKeyName(6, "")
        Me.imgCustomSelection.Images.SetKeyName(7, "")
        Me.imgCustomSelection.Images.SetKeyName(8, "")
        Me.imgCustomSelection.Images.SetKeyName(9, "")
        Me.imgCustomSelection.Images.SetKeyName(10, "imgOpenFolder.gif")
        Me.imgCustomSelection.Images.SetKeyName(11, "imgClosedFolder.gif")
        Me.imgCustomSelection.Images.SetKeyName(12, "imgProjectItemCsharp.png")
        Me.imgCustomSelection.Images.SetKeyName(13, "imgProjectItemResource.png")
        Me.imgCustomSelection.Images.SetKeyName(14, "imgProjectItemXML.png")
        Me.imgCustomSelection.Images.SetKeyName(15, "imgProjectCSharp.gif")
        Me.imgCustomSelection.Images.SetKeyName(16, "imgProjectJSharp.gif")
        Me.imgCustomSelection.Images.SetKeyName(17, "imgProjectItemJSharp.gif")
        Me.imgCustomSelection.Images.SetKeyName(18, "imgFormJSharp.gif")
        Me.imgCustomSelection.Images.SetKeyName(19, "imgASPXProjectItem.gif")
        Me.imgCustomSelection.Images.SetKeyName(20, "imgCSSProjectItem.gif")
        '
        'dlgSaveFile
        '
        Me.dlgSaveFile.FileName = "doc1"
        '
        'btnRestore
        '
        Me.btnRestore.ImageIndex = 2
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Tag = "Restore"
        Me.btnRestore.Text = "Restore"
        Me.btnRestore.ToolTipText = "Restore the nodes selection above from a file"
        '
        'btnSave
        '
        Me.btnSave.ImageIndex = 3
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Tag = "Save"
        Me.btnSave.Text = "Save"
        Me.btnSave.ToolTipText = "Save the nodes selection above to a file"
        '
        'btnExport
        '
        Me.btnExport.ImageIndex = 1
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Tag = "Export"
        Me.btnExport.Text = "Export"
        Me.btnExport.ToolTipText = "Export selected nodes"
        '
        'btnRefresh
        '
        Me.btnRefresh.ImageIndex = 4
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Tag = "Refresh"
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.ToolTipText = "Refresh the Solution explorer above"
        '
        'tbrBottom
        '
        Me.tbrBottom.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbrBottom.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnRefresh, Me.btnSave, Me.btnRestore})
        Me.tbrBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbrBottom.DropDownArrows = True
        Me.tbrBottom.ImageList = Me.imgToolbars
        Me.tbrBottom.Location = New System.Drawing.Point(0, 456)
        Me.tbrBottom.Name = "tbrBottom"
        Me.tbrBottom.ShowToolTips = True
        Me.tbrBottom.Size = New System.Drawing.Size(472, 43)
        Me.tbrBottom.TabIndex = 2
        '
        'btnPreview
        '
        Me.btnPreview.ImageIndex = 5
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Tag = "Preview"
        Me.btnPreview.Text = "Preview"
        Me.btnPreview.ToolTipText = "Preview selected nodes"
        '
        'tbrTop
        '
        Me.tbrTop.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbrTop.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnPreview, Me.btnPrint, Me.btnExport})
        Me.tbrTop.DropDownArrows = True
        Me.tbrTop.ImageList = Me.imgToolbars
        Me.tbrTop.Location = New System.Drawing.Point(0, 0)
        Me.tbrTop.Name = "tbrTop"
        Me.tbrTop.ShowToolTips = True
        Me.tbrTop.Size = New System.Drawing.Size(472, 43)
        Me.tbrTop.TabIndex = 0
        '
        'btnPrint
        '
        Me.btnPrint.ImageIndex = 0
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Tag = "Print"
        Me.btnPrint.Text = "Print"
        Me.btnPrint.ToolTipText = "Print selected nodes"
        '
        'trwSolution
        '
        Me.trwSolution.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.trwSolution.CheckBoxes = True
        Me.trwSolution.ImageIndex = 0
        Me.trwSolution.ImageList = Me.imgCustomSelection
        Me.trwSolution.Indent = 20
        Me.trwSolution.Location = New System.Drawing.Point(0, 40)
        Me.trwSolution.Name = "trwSolution"
        Me.trwSolution.SelectedImageIndex = 0
        Me.trwSolution.Size = New System.Drawing.Size(472, 416)
        Me.trwSolution.TabIndex = 1
        '
        'frmCustomSelection
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 499)
        Me.Controls.Add(Me.tbrBottom)
        Me.Controls.Add(Me.tbrTop)
        Me.Controls.Add(Me.trwSolution)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCustomSelection"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VS.NETcodePrint - Custom Selection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Form Control Declarations"

    Friend WithEvents imgToolbars As System.Windows.Forms.ImageList
    Friend WithEvents imgCustomSelection As System.Windows.Forms.ImageList
    Friend WithEvents dlgSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnRestore As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnExport As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrBottom As System.Windows.Forms.ToolBar
    Friend WithEvents btnPreview As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrTop As System.Windows.Forms.ToolBar
    Friend WithEvents btnPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents trwSolution As System.Windows.Forms.TreeView

#End Region

End Class
