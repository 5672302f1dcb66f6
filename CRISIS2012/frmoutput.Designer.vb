<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmoutput
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Cmdexit As System.Windows.Forms.Button
	Public WithEvents Checkfilefue As System.Windows.Forms.CheckBox
	Public WithEvents Checkfilegra As System.Windows.Forms.CheckBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.CheckFileMap = New System.Windows.Forms.CheckBox
		Me.cmbHazardMeasure = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.CheckFileSmx = New System.Windows.Forms.CheckBox
		Me.Checkfilefue = New System.Windows.Forms.CheckBox
		Me.Checkfilegra = New System.Windows.Forms.CheckBox
		Me.Cmdexit = New System.Windows.Forms.Button
		Me.hlp = New System.Windows.Forms.HelpProvider
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.CheckFileMap)
		Me.Frame1.Controls.Add(Me.cmbHazardMeasure)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Controls.Add(Me.CheckFileSmx)
		Me.Frame1.Controls.Add(Me.Checkfilefue)
		Me.Frame1.Controls.Add(Me.Checkfilegra)
		Me.Frame1.ForeColor = System.Drawing.Color.RoyalBlue
		Me.Frame1.Location = New System.Drawing.Point(13, 13)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(4)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(673, 217)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Choose output files to print"
		Me.ToolTip1.SetToolTip(Me.Frame1, "Check the box if you want this file to be generated")
		'
		'CheckFileMap
		'
		Me.CheckFileMap.AutoSize = True
		Me.CheckFileMap.BackColor = System.Drawing.SystemColors.Control
		Me.CheckFileMap.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckFileMap.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckFileMap.Location = New System.Drawing.Point(22, 132)
		Me.CheckFileMap.Margin = New System.Windows.Forms.Padding(4)
		Me.CheckFileMap.Name = "CheckFileMap"
		Me.CheckFileMap.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckFileMap.Size = New System.Drawing.Size(500, 21)
		Me.CheckFileMap.TabIndex = 11
		Me.CheckFileMap.Text = "*.map.  This file contains uniform hazard spectra for selected hazard levels"
		Me.CheckFileMap.UseVisualStyleBackColor = False
		'
		'cmbHazardMeasure
		'
		Me.cmbHazardMeasure.FormattingEnabled = True
		Me.cmbHazardMeasure.Items.AddRange(New Object() {"Exceedance probability", "Non-exceedance probability", "Equivalent exceedance rate"})
		Me.cmbHazardMeasure.Location = New System.Drawing.Point(172, 25)
		Me.cmbHazardMeasure.Name = "cmbHazardMeasure"
		Me.cmbHazardMeasure.Size = New System.Drawing.Size(263, 24)
		Me.cmbHazardMeasure.TabIndex = 10
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(18, 29)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(148, 17)
		Me.Label1.TabIndex = 8
		Me.Label1.Text = "Hazard measure type:"
		'
		'CheckFileSmx
		'
		Me.CheckFileSmx.AutoSize = True
		Me.CheckFileSmx.BackColor = System.Drawing.SystemColors.Control
		Me.CheckFileSmx.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckFileSmx.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckFileSmx.Location = New System.Drawing.Point(21, 161)
		Me.CheckFileSmx.Margin = New System.Windows.Forms.Padding(4)
		Me.CheckFileSmx.Name = "CheckFileSmx"
		Me.CheckFileSmx.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckFileSmx.Size = New System.Drawing.Size(384, 21)
		Me.CheckFileSmx.TabIndex = 9
		Me.CheckFileSmx.Text = "*.smx.  This file contains tables of maximum earthquakes"
		Me.CheckFileSmx.UseVisualStyleBackColor = False
		'
		'Checkfilefue
		'
		Me.Checkfilefue.AutoSize = True
		Me.Checkfilefue.BackColor = System.Drawing.SystemColors.Control
		Me.Checkfilefue.Cursor = System.Windows.Forms.Cursors.Default
		Me.Checkfilefue.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Checkfilefue.Location = New System.Drawing.Point(21, 90)
		Me.Checkfilefue.Margin = New System.Windows.Forms.Padding(4)
		Me.Checkfilefue.Name = "Checkfilefue"
		Me.Checkfilefue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Checkfilefue.Size = New System.Drawing.Size(607, 21)
		Me.Checkfilefue.TabIndex = 3
		Me.Checkfilefue.Text = "*.fue.  This file contains exceedance rates by source, corresponding to each sit" & _
			"e of the grid."
		Me.Checkfilefue.UseVisualStyleBackColor = False
		'
		'Checkfilegra
		'
		Me.Checkfilegra.AutoSize = True
		Me.Checkfilegra.BackColor = System.Drawing.SystemColors.Control
		Me.Checkfilegra.Checked = True
		Me.Checkfilegra.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Checkfilegra.Cursor = System.Windows.Forms.Cursors.Default
		Me.Checkfilegra.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Checkfilegra.Location = New System.Drawing.Point(21, 61)
		Me.Checkfilegra.Margin = New System.Windows.Forms.Padding(4)
		Me.Checkfilegra.Name = "Checkfilegra"
		Me.Checkfilegra.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Checkfilegra.Size = New System.Drawing.Size(459, 21)
		Me.Checkfilegra.TabIndex = 1
		Me.Checkfilegra.Text = "*.gra.  This file contains exceedance rates from each site of the grid."
		Me.Checkfilegra.UseVisualStyleBackColor = False
		'
		'Cmdexit
		'
		Me.Cmdexit.BackColor = System.Drawing.SystemColors.Control
		Me.Cmdexit.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmdexit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmdexit.Location = New System.Drawing.Point(297, 248)
		Me.Cmdexit.Margin = New System.Windows.Forms.Padding(4)
		Me.Cmdexit.Name = "Cmdexit"
		Me.Cmdexit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmdexit.Size = New System.Drawing.Size(87, 41)
		Me.Cmdexit.TabIndex = 7
		Me.Cmdexit.Text = "Exit"
		Me.Cmdexit.UseVisualStyleBackColor = False
		'
		'frmoutput
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoScroll = True
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(703, 308)
		Me.ControlBox = False
		Me.Controls.Add(Me.Cmdexit)
		Me.Controls.Add(Me.Frame1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.Name = "frmoutput"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Output files"
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents CheckFileSmx As System.Windows.Forms.CheckBox
	Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
	Friend WithEvents hlp As System.Windows.Forms.HelpProvider
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents cmbHazardMeasure As System.Windows.Forms.ComboBox
    Public WithEvents CheckFileMap As System.Windows.Forms.CheckBox
End Class
