Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPreview
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	Friend WithEvents imgToolbar As System.Windows.Forms.ImageList
	Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents imgOutlines As System.Windows.Forms.ImageList
	Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents S1PrintPreviewControl As Global.S1PrintPreviewControl.S1PrintPreviewControl

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPreview))
        Me.S1PrintPreviewControl = New Global.S1PrintPreviewControl.S1PrintPreviewControl()
        Me.SuspendLayout()
        '
        'S1PrintPreviewControl
        '
        Me.S1PrintPreviewControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.S1PrintPreviewControl.ExportFileName = Nothing
        Me.S1PrintPreviewControl.Location = New System.Drawing.Point(0, 0)
        Me.S1PrintPreviewControl.Name = "S1PrintPreviewControl"
        Me.S1PrintPreviewControl.NavigationPanel = True
        Me.S1PrintPreviewControl.ShowToolBars = True
        Me.S1PrintPreviewControl.Size = New System.Drawing.Size(896, 602)
        Me.S1PrintPreviewControl.TabIndex = 0
        Me.S1PrintPreviewControl.ZoomFactor = 0.445396F
        Me.S1PrintPreviewControl.ZoomMode = C1.Win.C1Preview.ZoomModeEnum.WholePage
        '
        'frmPreview
        '
        Me.ClientSize = New System.Drawing.Size(896, 602)
        Me.Controls.Add(Me.S1PrintPreviewControl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPreview"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class
