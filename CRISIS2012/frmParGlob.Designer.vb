<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParGlob
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents txtFacMin As System.Windows.Forms.TextBox
	Public WithEvents txtRmin As System.Windows.Forms.TextBox
    Public WithEvents TxtRMAX As System.Windows.Forms.TextBox
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents cmdExit As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtFacMin = New System.Windows.Forms.TextBox
        Me.txtRmin = New System.Windows.Forms.TextBox
        Me.TxtRMAX = New System.Windows.Forms.TextBox
        Me.gridTF = New System.Windows.Forms.DataGridView
        Me.Tf = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmdExit = New System.Windows.Forms.Button
        Me.hlp = New System.Windows.Forms.HelpProvider
        Me.mnuEditar = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InsertRow = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteRow = New System.Windows.Forms.ToolStripMenuItem
        Me.gridRP = New System.Windows.Forms.DataGridView
        Me.MapReturnPeriod = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.gridTF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        Me.mnuEditar.SuspendLayout()
        CType(Me.gridRP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtFacMin
        '
        Me.txtFacMin.AcceptsReturn = True
        Me.txtFacMin.BackColor = System.Drawing.SystemColors.Window
        Me.txtFacMin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFacMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFacMin.Location = New System.Drawing.Point(258, 69)
        Me.txtFacMin.MaxLength = 0
        Me.txtFacMin.Name = "txtFacMin"
        Me.txtFacMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFacMin.Size = New System.Drawing.Size(61, 22)
        Me.txtFacMin.TabIndex = 24
        Me.ToolTip1.SetToolTip(Me.txtFacMin, "Sources will be subdivided until the ratio between source-site distance and chara" & _
                "cteristic size of the sub-source is larger than this number")
        '
        'txtRmin
        '
        Me.txtRmin.AcceptsReturn = True
        Me.txtRmin.BackColor = System.Drawing.SystemColors.Window
        Me.txtRmin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRmin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRmin.Location = New System.Drawing.Point(258, 45)
        Me.txtRmin.MaxLength = 0
        Me.txtRmin.Name = "txtRmin"
        Me.txtRmin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRmin.Size = New System.Drawing.Size(61, 22)
        Me.txtRmin.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.txtRmin, "Subsources smaller than this size will not be subdivided")
        '
        'TxtRMAX
        '
        Me.TxtRMAX.AcceptsReturn = True
        Me.TxtRMAX.BackColor = System.Drawing.SystemColors.Window
        Me.TxtRMAX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtRMAX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtRMAX.Location = New System.Drawing.Point(258, 21)
        Me.TxtRMAX.MaxLength = 0
        Me.TxtRMAX.Name = "TxtRMAX"
        Me.TxtRMAX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtRMAX.Size = New System.Drawing.Size(61, 22)
        Me.TxtRMAX.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.TxtRMAX, "All sources or sub-sources farther away than this distance will be ignored in the" & _
                " spatial integration process.")
        '
        'gridTF
        '
        Me.gridTF.AllowUserToAddRows = False
        Me.gridTF.AllowUserToDeleteRows = False
        Me.gridTF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gridTF.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridTF.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.gridTF.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridTF.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Tf})
        Me.gridTF.Location = New System.Drawing.Point(40, 158)
        Me.gridTF.Name = "gridTF"
        Me.gridTF.RowHeadersVisible = False
        Me.gridTF.RowTemplate.Height = 24
        Me.gridTF.Size = New System.Drawing.Size(168, 196)
        Me.gridTF.TabIndex = 0
        '
        'Tf
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Tf.DefaultCellStyle = DataGridViewCellStyle2
        Me.Tf.HeaderText = "Time frame"
        Me.Tf.Name = "Tf"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.txtFacMin)
        Me.Frame2.Controls.Add(Me.txtRmin)
        Me.Frame2.Controls.Add(Me.TxtRMAX)
        Me.Frame2.Controls.Add(Me.Label11)
        Me.Frame2.Controls.Add(Me.Label7)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.Controls.Add(Me.Label3)
        Me.Frame2.Controls.Add(Me.Label4)
        Me.Frame2.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Frame2.Location = New System.Drawing.Point(64, 12)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(367, 104)
        Me.Frame2.TabIndex = 0
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Integration parameters"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label11.Location = New System.Drawing.Point(14, 72)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(241, 17)
        Me.Label11.TabIndex = 25
        Me.Label11.Text = "Minimum Distance/Triangle Size ratio"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label7.Location = New System.Drawing.Point(14, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(143, 17)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Minimum triangle size"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(327, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(26, 17)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "km"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(14, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(191, 17)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Maximun integration distance"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(327, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(26, 17)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "km"
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(520, 363)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(61, 25)
        Me.cmdExit.TabIndex = 7
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'mnuEditar
        '
        Me.mnuEditar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertRow, Me.DeleteRow})
        Me.mnuEditar.Name = "ContextMenuStrip1"
        Me.mnuEditar.Size = New System.Drawing.Size(156, 52)
        '
        'InsertRow
        '
        Me.InsertRow.Name = "InsertRow"
        Me.InsertRow.Size = New System.Drawing.Size(155, 24)
        Me.InsertRow.Text = "Insert Row"
        '
        'DeleteRow
        '
        Me.DeleteRow.Name = "DeleteRow"
        Me.DeleteRow.Size = New System.Drawing.Size(155, 24)
        Me.DeleteRow.Text = "Delete Row"
        '
        'gridRP
        '
        Me.gridRP.AllowUserToAddRows = False
        Me.gridRP.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridRP.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.gridRP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridRP.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.MapReturnPeriod})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridRP.DefaultCellStyle = DataGridViewCellStyle4
        Me.gridRP.Location = New System.Drawing.Point(229, 159)
        Me.gridRP.Name = "gridRP"
        Me.gridRP.RowHeadersVisible = False
        Me.gridRP.RowTemplate.Height = 24
        Me.gridRP.Size = New System.Drawing.Size(350, 195)
        Me.gridRP.TabIndex = 20
        '
        'MapReturnPeriod
        '
        Me.MapReturnPeriod.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.MapReturnPeriod.HeaderText = "Map return period (years)"
        Me.MapReturnPeriod.Name = "MapReturnPeriod"
        '
        'frmParGlob
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(616, 400)
        Me.ControlBox = False
        Me.Controls.Add(Me.gridRP)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.gridTF)
        Me.Controls.Add(Me.cmdExit)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Location = New System.Drawing.Point(31, 45)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParGlob"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " GLOBAL PARAMETERS                                              CRISIS 98.1"
        CType(Me.gridTF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.mnuEditar.ResumeLayout(False)
        CType(Me.gridRP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Friend WithEvents gridTF As System.Windows.Forms.DataGridView
    Friend WithEvents mnuEditar As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents InsertRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tf As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents gridRP As System.Windows.Forms.DataGridView
    Friend WithEvents MapReturnPeriod As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region
End Class
