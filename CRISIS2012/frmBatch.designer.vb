<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBatch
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBatch))
        Dim Label2 As System.Windows.Forms.Label
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ListLog = New System.Windows.Forms.ListBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.GroupRun = New System.Windows.Forms.GroupBox()
        Me.lblTimeRemaining = New System.Windows.Forms.Label()
        Me.pbsites = New System.Windows.Forms.ProgressBar()
        Me.lblSite = New System.Windows.Forms.Label()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.txtnom = New System.Windows.Forms.Label()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.AbrirToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.GuardarToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.PegarToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.CortarToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RunToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.OpenDial = New System.Windows.Forms.OpenFileDialog()
        Me.SaveDial = New System.Windows.Forms.SaveFileDialog()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DataFile = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Weight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Probability = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chkForce = New System.Windows.Forms.CheckBox()
        Label2 = New System.Windows.Forms.Label()
        Me.GroupRun.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.Location = New System.Drawing.Point(16, 229)
        Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(61, 17)
        Label2.TabIndex = 3
        Label2.Text = "Run log:"
        '
        'ListLog
        '
        Me.ListLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListLog.FormattingEnabled = True
        Me.ListLog.ItemHeight = 16
        Me.ListLog.Location = New System.Drawing.Point(16, 252)
        Me.ListLog.Margin = New System.Windows.Forms.Padding(4)
        Me.ListLog.Name = "ListLog"
        Me.ListLog.Size = New System.Drawing.Size(1241, 260)
        Me.ListLog.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.ListLog, "Run log of the execution of the given CRISIS input data files")
        '
        'cmdCancel
        '
        Me.cmdCancel.Enabled = False
        Me.cmdCancel.Location = New System.Drawing.Point(199, 94)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(77, 57)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.cmdCancel, "Cancel current run")
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.Location = New System.Drawing.Point(1172, 27)
        Me.cmdExit.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(86, 30)
        Me.cmdExit.TabIndex = 7
        Me.cmdExit.Text = "Exit"
        Me.ToolTip1.SetToolTip(Me.cmdExit, "Exit batch execution form")
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'GroupRun
        '
        Me.GroupRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupRun.Controls.Add(Me.lblTimeRemaining)
        Me.GroupRun.Controls.Add(Me.cmdCancel)
        Me.GroupRun.Controls.Add(Me.pbsites)
        Me.GroupRun.Controls.Add(Me.lblSite)
        Me.GroupRun.Controls.Add(Me.lblTime)
        Me.GroupRun.Controls.Add(Me.txtnom)
        Me.GroupRun.Location = New System.Drawing.Point(954, 56)
        Me.GroupRun.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupRun.Name = "GroupRun"
        Me.GroupRun.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupRun.Size = New System.Drawing.Size(304, 167)
        Me.GroupRun.TabIndex = 8
        Me.GroupRun.TabStop = False
        Me.GroupRun.Text = "Executing file:"
        Me.ToolTip1.SetToolTip(Me.GroupRun, "See the status of the current run")
        '
        'lblTimeRemaining
        '
        Me.lblTimeRemaining.AutoSize = True
        Me.lblTimeRemaining.BackColor = System.Drawing.SystemColors.Control
        Me.lblTimeRemaining.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTimeRemaining.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTimeRemaining.Location = New System.Drawing.Point(20, 134)
        Me.lblTimeRemaining.Name = "lblTimeRemaining"
        Me.lblTimeRemaining.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTimeRemaining.Size = New System.Drawing.Size(109, 17)
        Me.lblTimeRemaining.TabIndex = 20
        Me.lblTimeRemaining.Text = "Time remaining:"
        '
        'pbsites
        '
        Me.pbsites.BackColor = System.Drawing.SystemColors.Info
        Me.pbsites.Location = New System.Drawing.Point(20, 59)
        Me.pbsites.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.pbsites.Name = "pbsites"
        Me.pbsites.Size = New System.Drawing.Size(256, 14)
        Me.pbsites.Step = 1
        Me.pbsites.TabIndex = 18
        '
        'lblSite
        '
        Me.lblSite.AutoSize = True
        Me.lblSite.BackColor = System.Drawing.SystemColors.Control
        Me.lblSite.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSite.Location = New System.Drawing.Point(20, 86)
        Me.lblSite.Name = "lblSite"
        Me.lblSite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSite.Size = New System.Drawing.Size(112, 17)
        Me.lblSite.TabIndex = 17
        Me.lblSite.Text = "Sites completed:"
        '
        'lblTime
        '
        Me.lblTime.AutoSize = True
        Me.lblTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTime.Location = New System.Drawing.Point(20, 108)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTime.Size = New System.Drawing.Size(97, 17)
        Me.lblTime.TabIndex = 16
        Me.lblTime.Text = "Time elapsed:"
        '
        'txtnom
        '
        Me.txtnom.BackColor = System.Drawing.SystemColors.Info
        Me.txtnom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtnom.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtnom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtnom.Location = New System.Drawing.Point(20, 27)
        Me.txtnom.Name = "txtnom"
        Me.txtnom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtnom.Size = New System.Drawing.Size(256, 22)
        Me.txtnom.TabIndex = 12
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuevoToolStripButton, Me.AbrirToolStripButton, Me.GuardarToolStripButton, Me.toolStripSeparator, Me.PegarToolStripButton, Me.CortarToolStripButton, Me.toolStripSeparator1, Me.RunToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1281, 25)
        Me.ToolStrip1.TabIndex = 13
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'NuevoToolStripButton
        '
        Me.NuevoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NuevoToolStripButton.Image = CType(resources.GetObject("NuevoToolStripButton.Image"), System.Drawing.Image)
        Me.NuevoToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NuevoToolStripButton.Name = "NuevoToolStripButton"
        Me.NuevoToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.NuevoToolStripButton.Text = "&Nuevo"
        Me.NuevoToolStripButton.ToolTipText = "New logic tree"
        '
        'AbrirToolStripButton
        '
        Me.AbrirToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AbrirToolStripButton.Image = CType(resources.GetObject("AbrirToolStripButton.Image"), System.Drawing.Image)
        Me.AbrirToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AbrirToolStripButton.Name = "AbrirToolStripButton"
        Me.AbrirToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.AbrirToolStripButton.Text = "&Abrir"
        Me.AbrirToolStripButton.ToolTipText = "Open LTC file"
        '
        'GuardarToolStripButton
        '
        Me.GuardarToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GuardarToolStripButton.Image = CType(resources.GetObject("GuardarToolStripButton.Image"), System.Drawing.Image)
        Me.GuardarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GuardarToolStripButton.Name = "GuardarToolStripButton"
        Me.GuardarToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.GuardarToolStripButton.Text = "&Guardar"
        Me.GuardarToolStripButton.ToolTipText = "Save LTC file"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'PegarToolStripButton
        '
        Me.PegarToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PegarToolStripButton.Image = CType(resources.GetObject("PegarToolStripButton.Image"), System.Drawing.Image)
        Me.PegarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PegarToolStripButton.Name = "PegarToolStripButton"
        Me.PegarToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PegarToolStripButton.Text = "&Pegar"
        Me.PegarToolStripButton.ToolTipText = "Add branch"
        '
        'CortarToolStripButton
        '
        Me.CortarToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CortarToolStripButton.Image = CType(resources.GetObject("CortarToolStripButton.Image"), System.Drawing.Image)
        Me.CortarToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CortarToolStripButton.Name = "CortarToolStripButton"
        Me.CortarToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.CortarToolStripButton.Text = "Cort&ar"
        Me.CortarToolStripButton.ToolTipText = "Remove selected branch"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'RunToolStripButton
        '
        Me.RunToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RunToolStripButton.Image = Global.CRISIS2012.My.Resources.Resources.Image25
        Me.RunToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RunToolStripButton.Name = "RunToolStripButton"
        Me.RunToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.RunToolStripButton.Text = "ToolStripButton1"
        Me.RunToolStripButton.ToolTipText = "Compute LTC combination"
        '
        'OpenDial
        '
        Me.OpenDial.FileName = "OpenFileDialog1"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataFile, Me.Weight, Me.Probability})
        Me.DataGridView1.Location = New System.Drawing.Point(19, 31)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(915, 195)
        Me.DataGridView1.TabIndex = 18
        '
        'DataFile
        '
        Me.DataFile.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataFile.HeaderText = "Data file name"
        Me.DataFile.Name = "DataFile"
        Me.DataFile.ReadOnly = True
        '
        'Weight
        '
        Me.Weight.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Weight.DefaultCellStyle = DataGridViewCellStyle1
        Me.Weight.HeaderText = "Weight"
        Me.Weight.Name = "Weight"
        Me.Weight.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Weight.Width = 58
        '
        'Probability
        '
        Me.Probability.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Probability.DefaultCellStyle = DataGridViewCellStyle2
        Me.Probability.HeaderText = "Probability"
        Me.Probability.Name = "Probability"
        Me.Probability.ReadOnly = True
        Me.Probability.Width = 99
        '
        'chkForce
        '
        Me.chkForce.AutoSize = True
        Me.chkForce.Location = New System.Drawing.Point(957, 32)
        Me.chkForce.Name = "chkForce"
        Me.chkForce.Size = New System.Drawing.Size(208, 21)
        Me.chkForce.TabIndex = 19
        Me.chkForce.Text = "Force branch recomputation"
        Me.chkForce.UseVisualStyleBackColor = True
        '
        'frmBatch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1281, 537)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkForce)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.GroupRun)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Me.ListLog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBatch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Logic-tree calculations"
        Me.GroupRun.ResumeLayout(False)
        Me.GroupRun.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListLog As System.Windows.Forms.ListBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents GroupRun As System.Windows.Forms.GroupBox
    Public WithEvents lblTimeRemaining As System.Windows.Forms.Label
    Friend WithEvents pbsites As System.Windows.Forms.ProgressBar
    Public WithEvents lblSite As System.Windows.Forms.Label
    Public WithEvents lblTime As System.Windows.Forms.Label
    Public WithEvents txtnom As System.Windows.Forms.Label
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents NuevoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AbrirToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GuardarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PegarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CortarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RunToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenDial As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveDial As System.Windows.Forms.SaveFileDialog
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataFile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Weight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Probability As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkForce As System.Windows.Forms.CheckBox
End Class
