<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Validar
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
        Me.ListLog = New System.Windows.Forms.ListBox()
        Me.pbsites = New System.Windows.Forms.ProgressBar()
        Me.lblSite = New System.Windows.Forms.Label()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.lblTimeRemaining = New System.Windows.Forms.Label()
        Me.lblEstimatedTotal = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListLog
        '
        Me.ListLog.FormattingEnabled = True
        Me.ListLog.HorizontalScrollbar = True
        Me.ListLog.Location = New System.Drawing.Point(12, 12)
        Me.ListLog.Name = "ListLog"
        Me.ListLog.Size = New System.Drawing.Size(560, 108)
        Me.ListLog.TabIndex = 0
        '
        'pbsites
        '
        Me.pbsites.Location = New System.Drawing.Point(12, 130)
        Me.pbsites.Name = "pbsites"
        Me.pbsites.Size = New System.Drawing.Size(560, 14)
        Me.pbsites.Step = 1
        Me.pbsites.TabIndex = 1
        '
        'lblSite
        '
        Me.lblSite.AutoSize = True
        Me.lblSite.Location = New System.Drawing.Point(12, 154)
        Me.lblSite.Name = "lblSite"
        Me.lblSite.Size = New System.Drawing.Size(86, 13)
        Me.lblSite.TabIndex = 2
        Me.lblSite.Text = "Sites computed:"
        '
        'lblTime
        '
        Me.lblTime.AutoSize = True
        Me.lblTime.Location = New System.Drawing.Point(12, 176)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(74, 13)
        Me.lblTime.TabIndex = 3
        Me.lblTime.Text = "Time Elapsed:"
        '
        'lblTimeRemaining
        '
        Me.lblTimeRemaining.AutoSize = True
        Me.lblTimeRemaining.Location = New System.Drawing.Point(12, 198)
        Me.lblTimeRemaining.Name = "lblTimeRemaining"
        Me.lblTimeRemaining.Size = New System.Drawing.Size(83, 13)
        Me.lblTimeRemaining.TabIndex = 4
        Me.lblTimeRemaining.Text = "Time remaining:"
        '
        'lblEstimatedTotal
        '
        Me.lblEstimatedTotal.AutoSize = True
        Me.lblEstimatedTotal.Location = New System.Drawing.Point(12, 220)
        Me.lblEstimatedTotal.Name = "lblEstimatedTotal"
        Me.lblEstimatedTotal.Size = New System.Drawing.Size(81, 13)
        Me.lblEstimatedTotal.TabIndex = 5
        Me.lblEstimatedTotal.Text = "Estimated total:"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Location = New System.Drawing.Point(232, 154)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(340, 220)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Enabled = False
        Me.cmdCancel.Location = New System.Drawing.Point(12, 314)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 27)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Enabled = False
        Me.cmdExit.Location = New System.Drawing.Point(12, 347)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(90, 27)
        Me.cmdExit.TabIndex = 8
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'Validar
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(584, 386)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblEstimatedTotal)
        Me.Controls.Add(Me.lblTimeRemaining)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.lblSite)
        Me.Controls.Add(Me.pbsites)
        Me.Controls.Add(Me.ListLog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Validar"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Validate and run"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListLog As System.Windows.Forms.ListBox
    Friend WithEvents pbsites As System.Windows.Forms.ProgressBar
    Friend WithEvents lblSite As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents lblTimeRemaining As System.Windows.Forms.Label
    Friend WithEvents lblEstimatedTotal As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
End Class
