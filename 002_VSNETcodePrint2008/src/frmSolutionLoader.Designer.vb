<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSolutionLoader
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSolutionLoader))
        Me.pnlProgress = New System.Windows.Forms.Panel()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.picProgressTitle = New System.Windows.Forms.PictureBox()
        Me.txtMember = New System.Windows.Forms.TextBox()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.trwSolution = New System.Windows.Forms.TreeView()
        Me.pnlProgress.SuspendLayout()
        CType(Me.picProgressTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlProgress
        '
        Me.pnlProgress.BackColor = System.Drawing.Color.Transparent
        Me.pnlProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProgress.Controls.Add(Me.lblWarning)
        Me.pnlProgress.Controls.Add(Me.picProgressTitle)
        Me.pnlProgress.Controls.Add(Me.txtMember)
        Me.pnlProgress.Controls.Add(Me.txtMessage)
        Me.pnlProgress.Controls.Add(Me.trwSolution)
        Me.pnlProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProgress.ForeColor = System.Drawing.Color.LightGray
        Me.pnlProgress.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Size = New System.Drawing.Size(344, 159)
        Me.pnlProgress.TabIndex = 0
        Me.pnlProgress.UseWaitCursor = True
        '
        'lblWarning
        '
        Me.lblWarning.BackColor = System.Drawing.Color.Transparent
        Me.lblWarning.ForeColor = System.Drawing.Color.SteelBlue
        Me.lblWarning.Location = New System.Drawing.Point(12, 104)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(319, 45)
        Me.lblWarning.TabIndex = 0
        Me.lblWarning.Text = "aaa "
        Me.lblWarning.UseWaitCursor = True
        '
        'picProgressTitle
        '
        Me.picProgressTitle.BackColor = System.Drawing.Color.Transparent
        Me.picProgressTitle.BackgroundImage = CType(resources.GetObject("picProgressTitle.BackgroundImage"), System.Drawing.Image)
        Me.picProgressTitle.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picProgressTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.picProgressTitle.ErrorImage = Nothing
        Me.picProgressTitle.InitialImage = Nothing
        Me.picProgressTitle.Location = New System.Drawing.Point(0, 0)
        Me.picProgressTitle.Name = "picProgressTitle"
        Me.picProgressTitle.Size = New System.Drawing.Size(342, 49)
        Me.picProgressTitle.TabIndex = 27
        Me.picProgressTitle.TabStop = False
        Me.picProgressTitle.UseWaitCursor = True
        '
        'txtMember
        '
        Me.txtMember.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMember.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtMember.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMember.ForeColor = System.Drawing.Color.Navy
        Me.txtMember.Location = New System.Drawing.Point(99, 122)
        Me.txtMember.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.txtMember.Name = "txtMember"
        Me.txtMember.Size = New System.Drawing.Size(234, 13)
        Me.txtMember.TabIndex = 1
        Me.txtMember.TabStop = False
        Me.txtMember.UseWaitCursor = True
        '
        'txtMessage
        '
        Me.txtMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMessage.BackColor = System.Drawing.Color.White
        Me.txtMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMessage.ForeColor = System.Drawing.Color.Navy
        Me.txtMessage.Location = New System.Drawing.Point(15, 79)
        Me.txtMessage.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.Size = New System.Drawing.Size(318, 13)
        Me.txtMessage.TabIndex = 2
        Me.txtMessage.TabStop = False
        Me.txtMessage.UseWaitCursor = True
        '
        'trwSolution
        '
        Me.trwSolution.Location = New System.Drawing.Point(274, 0)
        Me.trwSolution.Name = "trwSolution"
        Me.trwSolution.Size = New System.Drawing.Size(59, 49)
        Me.trwSolution.TabIndex = 3
        Me.trwSolution.UseWaitCursor = True
        Me.trwSolution.Visible = False
        '
        'frmSolutionLoader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(344, 159)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSolutionLoader"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlProgress.ResumeLayout(False)
        Me.pnlProgress.PerformLayout()
        CType(Me.picProgressTitle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlProgress As System.Windows.Forms.Panel
    Friend WithEvents picProgressTitle As System.Windows.Forms.PictureBox
    Friend WithEvents txtMember As System.Windows.Forms.TextBox
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents trwSolution As System.Windows.Forms.TreeView
End Class
