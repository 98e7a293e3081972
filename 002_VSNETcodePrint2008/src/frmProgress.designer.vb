<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProgress))
        Me.pnlProgress = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.pnlFeedback = New System.Windows.Forms.Panel
        Me.pbrGenerate = New System.Windows.Forms.ProgressBar
        Me.lblFeedbackSubTitle = New System.Windows.Forms.Label
        Me.trwTOC = New System.Windows.Forms.TreeView
        Me.lblFeedbackTitle = New System.Windows.Forms.Label
        Me.picProgressTitle = New System.Windows.Forms.PictureBox
        Me.txtMember = New System.Windows.Forms.TextBox
        Me.txtProjectItem = New System.Windows.Forms.TextBox
        Me.txtProject = New System.Windows.Forms.TextBox
        Me.lblMember = New System.Windows.Forms.Label
        Me.pbrMember = New System.Windows.Forms.ProgressBar
        Me.lblProjectItem = New System.Windows.Forms.Label
        Me.pbrProjectItem = New System.Windows.Forms.ProgressBar
        Me.lblProject = New System.Windows.Forms.Label
        Me.pbrProject = New System.Windows.Forms.ProgressBar
        Me.pnlProgress.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlFeedback.SuspendLayout()
        CType(Me.picProgressTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlProgress
        '
        Me.pnlProgress.BackColor = System.Drawing.Color.Transparent
        Me.pnlProgress.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProgress.Controls.Add(Me.GroupBox1)
        Me.pnlProgress.Controls.Add(Me.pnlFeedback)
        Me.pnlProgress.Controls.Add(Me.picProgressTitle)
        Me.pnlProgress.Controls.Add(Me.txtMember)
        Me.pnlProgress.Controls.Add(Me.txtProjectItem)
        Me.pnlProgress.Controls.Add(Me.txtProject)
        Me.pnlProgress.Controls.Add(Me.lblMember)
        Me.pnlProgress.Controls.Add(Me.pbrMember)
        Me.pnlProgress.Controls.Add(Me.lblProjectItem)
        Me.pnlProgress.Controls.Add(Me.pbrProjectItem)
        Me.pnlProgress.Controls.Add(Me.lblProject)
        Me.pnlProgress.Controls.Add(Me.pbrProject)
        Me.pnlProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProgress.ForeColor = System.Drawing.Color.LightGray
        Me.pnlProgress.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Size = New System.Drawing.Size(340, 232)
        Me.pnlProgress.TabIndex = 9
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdCancel)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 180)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(335, 51)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdCancel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.Color.Black
        Me.cmdCancel.Location = New System.Drawing.Point(279, 16)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(50, 23)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'pnlFeedback
        '
        Me.pnlFeedback.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFeedback.BackColor = System.Drawing.Color.Transparent
        Me.pnlFeedback.Controls.Add(Me.pbrGenerate)
        Me.pnlFeedback.Controls.Add(Me.lblFeedbackSubTitle)
        Me.pnlFeedback.Controls.Add(Me.trwTOC)
        Me.pnlFeedback.Controls.Add(Me.lblFeedbackTitle)
        Me.pnlFeedback.Location = New System.Drawing.Point(3, 59)
        Me.pnlFeedback.Name = "pnlFeedback"
        Me.pnlFeedback.Size = New System.Drawing.Size(332, 118)
        Me.pnlFeedback.TabIndex = 12
        '
        'pbrGenerate
        '
        Me.pbrGenerate.Location = New System.Drawing.Point(8, 79)
        Me.pbrGenerate.Name = "pbrGenerate"
        Me.pbrGenerate.Size = New System.Drawing.Size(315, 15)
        Me.pbrGenerate.Step = 1
        Me.pbrGenerate.TabIndex = 11
        '
        'lblFeedbackSubTitle
        '
        Me.lblFeedbackSubTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFeedbackSubTitle.ForeColor = System.Drawing.Color.Black
        Me.lblFeedbackSubTitle.Location = New System.Drawing.Point(8, 48)
        Me.lblFeedbackSubTitle.Name = "lblFeedbackSubTitle"
        Me.lblFeedbackSubTitle.Size = New System.Drawing.Size(309, 15)
        Me.lblFeedbackSubTitle.TabIndex = 10
        Me.lblFeedbackSubTitle.Text = "subTitle"
        Me.lblFeedbackSubTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'trwTOC
        '
        Me.trwTOC.Location = New System.Drawing.Point(-30, 157)
        Me.trwTOC.Name = "trwTOC"
        Me.trwTOC.Size = New System.Drawing.Size(179, 126)
        Me.trwTOC.TabIndex = 9
        Me.trwTOC.Visible = False
        '
        'lblFeedbackTitle
        '
        Me.lblFeedbackTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFeedbackTitle.ForeColor = System.Drawing.Color.Black
        Me.lblFeedbackTitle.Location = New System.Drawing.Point(5, 21)
        Me.lblFeedbackTitle.Name = "lblFeedbackTitle"
        Me.lblFeedbackTitle.Size = New System.Drawing.Size(321, 17)
        Me.lblFeedbackTitle.TabIndex = 1
        Me.lblFeedbackTitle.Text = "Generating index. Please wait...."
        Me.lblFeedbackTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picProgressTitle
        '
        Me.picProgressTitle.BackColor = System.Drawing.Color.Transparent
        Me.picProgressTitle.BackgroundImage = My.Resources.Resources.FormTitle
        Me.picProgressTitle.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picProgressTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.picProgressTitle.ErrorImage = Nothing
        Me.picProgressTitle.InitialImage = Nothing
        Me.picProgressTitle.Location = New System.Drawing.Point(0, 0)
        Me.picProgressTitle.Name = "picProgressTitle"
        Me.picProgressTitle.Size = New System.Drawing.Size(338, 53)
        Me.picProgressTitle.TabIndex = 27
        Me.picProgressTitle.TabStop = False
        '
        'txtMember
        '
        Me.txtMember.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMember.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtMember.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMember.ForeColor = System.Drawing.Color.Navy
        Me.txtMember.Location = New System.Drawing.Point(94, 141)
        Me.txtMember.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.txtMember.Name = "txtMember"
        Me.txtMember.Size = New System.Drawing.Size(232, 13)
        Me.txtMember.TabIndex = 1
        Me.txtMember.TabStop = False
        '
        'txtProjectItem
        '
        Me.txtProjectItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProjectItem.BackColor = System.Drawing.Color.White
        Me.txtProjectItem.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtProjectItem.ForeColor = System.Drawing.Color.Navy
        Me.txtProjectItem.Location = New System.Drawing.Point(95, 101)
        Me.txtProjectItem.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.txtProjectItem.Name = "txtProjectItem"
        Me.txtProjectItem.Size = New System.Drawing.Size(232, 13)
        Me.txtProjectItem.TabIndex = 4
        Me.txtProjectItem.TabStop = False
        '
        'txtProject
        '
        Me.txtProject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProject.BackColor = System.Drawing.Color.White
        Me.txtProject.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtProject.ForeColor = System.Drawing.Color.Navy
        Me.txtProject.Location = New System.Drawing.Point(95, 60)
        Me.txtProject.Name = "txtProject"
        Me.txtProject.Size = New System.Drawing.Size(232, 13)
        Me.txtProject.TabIndex = 5
        Me.txtProject.TabStop = False
        '
        'lblMember
        '
        Me.lblMember.BackColor = System.Drawing.Color.Transparent
        Me.lblMember.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMember.ForeColor = System.Drawing.Color.Black
        Me.lblMember.Location = New System.Drawing.Point(17, 136)
        Me.lblMember.Name = "lblMember"
        Me.lblMember.Size = New System.Drawing.Size(71, 18)
        Me.lblMember.TabIndex = 6
        Me.lblMember.Text = "Member:"
        Me.lblMember.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbrMember
        '
        Me.pbrMember.Location = New System.Drawing.Point(94, 157)
        Me.pbrMember.Name = "pbrMember"
        Me.pbrMember.Size = New System.Drawing.Size(232, 15)
        Me.pbrMember.Step = 1
        Me.pbrMember.TabIndex = 7
        '
        'lblProjectItem
        '
        Me.lblProjectItem.BackColor = System.Drawing.Color.Transparent
        Me.lblProjectItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjectItem.ForeColor = System.Drawing.Color.Black
        Me.lblProjectItem.Location = New System.Drawing.Point(7, 96)
        Me.lblProjectItem.Name = "lblProjectItem"
        Me.lblProjectItem.Size = New System.Drawing.Size(81, 18)
        Me.lblProjectItem.TabIndex = 8
        Me.lblProjectItem.Text = "Project Item:"
        Me.lblProjectItem.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbrProjectItem
        '
        Me.pbrProjectItem.Location = New System.Drawing.Point(95, 114)
        Me.pbrProjectItem.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.pbrProjectItem.Name = "pbrProjectItem"
        Me.pbrProjectItem.Size = New System.Drawing.Size(231, 15)
        Me.pbrProjectItem.Step = 1
        Me.pbrProjectItem.TabIndex = 9
        '
        'lblProject
        '
        Me.lblProject.BackColor = System.Drawing.Color.Transparent
        Me.lblProject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProject.ForeColor = System.Drawing.Color.Black
        Me.lblProject.Location = New System.Drawing.Point(17, 57)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.Size = New System.Drawing.Size(71, 18)
        Me.lblProject.TabIndex = 10
        Me.lblProject.Text = "Project:"
        Me.lblProject.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbrProject
        '
        Me.pbrProject.Location = New System.Drawing.Point(94, 74)
        Me.pbrProject.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.pbrProject.Name = "pbrProject"
        Me.pbrProject.Size = New System.Drawing.Size(232, 15)
        Me.pbrProject.Step = 1
        Me.pbrProject.TabIndex = 11
        '
        'frmProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.formBackground
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(340, 232)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlProgress)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProgress"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlProgress.ResumeLayout(False)
        Me.pnlProgress.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlFeedback.ResumeLayout(False)
        CType(Me.picProgressTitle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlProgress As System.Windows.Forms.Panel
    Friend WithEvents pnlFeedback As System.Windows.Forms.Panel
    Friend WithEvents lblFeedbackSubTitle As System.Windows.Forms.Label
    Friend WithEvents trwTOC As System.Windows.Forms.TreeView
    Friend WithEvents lblFeedbackTitle As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents picProgressTitle As System.Windows.Forms.PictureBox
    Friend WithEvents txtMember As System.Windows.Forms.TextBox
    Friend WithEvents txtProjectItem As System.Windows.Forms.TextBox
    Friend WithEvents txtProject As System.Windows.Forms.TextBox
    Friend WithEvents lblMember As System.Windows.Forms.Label
    Friend WithEvents pbrMember As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProjectItem As System.Windows.Forms.Label
    Friend WithEvents pbrProjectItem As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProject As System.Windows.Forms.Label
    Friend WithEvents pbrProject As System.Windows.Forms.ProgressBar
    Friend WithEvents pbrGenerate As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
