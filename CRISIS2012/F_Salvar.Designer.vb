<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_Salvar
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
    Public WithEvents optXYZ As System.Windows.Forms.RadioButton
	Public WithEvents optSurfer As System.Windows.Forms.RadioButton
	Public WithEvents optBMP As System.Windows.Forms.RadioButton
    Public WithEvents txtArchivo As System.Windows.Forms.TextBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optXYZ = New System.Windows.Forms.RadioButton
        Me.optSurfer = New System.Windows.Forms.RadioButton
        Me.optBMP = New System.Windows.Forms.RadioButton
        Me.txtArchivo = New System.Windows.Forms.TextBox
        Me.optBing = New System.Windows.Forms.RadioButton
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me._Label1_0 = New System.Windows.Forms.Label
        Me.DialSave = New System.Windows.Forms.SaveFileDialog
        Me.hlp = New System.Windows.Forms.HelpProvider
        Me.GroupBoxEP = New System.Windows.Forms.GroupBox
        Me.DGridPE = New System.Windows.Forms.DataGridView
        Me.PE = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Tr = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.GroupBoxSP = New System.Windows.Forms.GroupBox
        Me.DGridTe = New System.Windows.Forms.DataGridView
        Me.Te = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Seleccion = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.GroupBoxFT = New System.Windows.Forms.GroupBox
        Me.mnuEditar = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InsertRow = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteRow = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBoxEP.SuspendLayout()
        CType(Me.DGridPE, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxSP.SuspendLayout()
        CType(Me.DGridTe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxFT.SuspendLayout()
        Me.mnuEditar.SuspendLayout()
        Me.SuspendLayout()
        '
        'optXYZ
        '
        Me.optXYZ.AutoSize = True
        Me.optXYZ.BackColor = System.Drawing.SystemColors.Control
        Me.optXYZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.optXYZ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optXYZ.Location = New System.Drawing.Point(25, 60)
        Me.optXYZ.Margin = New System.Windows.Forms.Padding(2)
        Me.optXYZ.Name = "optXYZ"
        Me.optXYZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optXYZ.Size = New System.Drawing.Size(62, 17)
        Me.optXYZ.TabIndex = 8
        Me.optXYZ.TabStop = True
        Me.optXYZ.Text = "XYZ file"
        Me.ToolTip1.SetToolTip(Me.optXYZ, "Press F1 to see details of this format")
        Me.optXYZ.UseVisualStyleBackColor = False
        '
        'optSurfer
        '
        Me.optSurfer.AutoSize = True
        Me.optSurfer.BackColor = System.Drawing.SystemColors.Control
        Me.optSurfer.Checked = True
        Me.optSurfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSurfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSurfer.Location = New System.Drawing.Point(25, 130)
        Me.optSurfer.Margin = New System.Windows.Forms.Padding(2)
        Me.optSurfer.Name = "optSurfer"
        Me.optSurfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSurfer.Size = New System.Drawing.Size(85, 17)
        Me.optSurfer.TabIndex = 7
        Me.optSurfer.TabStop = True
        Me.optSurfer.Text = "Surfer DSAA"
        Me.ToolTip1.SetToolTip(Me.optSurfer, "Press F1 to see details of this format")
        Me.optSurfer.UseVisualStyleBackColor = False
        '
        'optBMP
        '
        Me.optBMP.AutoSize = True
        Me.optBMP.BackColor = System.Drawing.SystemColors.Control
        Me.optBMP.Cursor = System.Windows.Forms.Cursors.Default
        Me.optBMP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optBMP.Location = New System.Drawing.Point(25, 25)
        Me.optBMP.Margin = New System.Windows.Forms.Padding(2)
        Me.optBMP.Name = "optBMP"
        Me.optBMP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optBMP.Size = New System.Drawing.Size(57, 17)
        Me.optBMP.TabIndex = 6
        Me.optBMP.TabStop = True
        Me.optBMP.Text = "Bitmap"
        Me.ToolTip1.SetToolTip(Me.optBMP, "Press F1 to see details of this format")
        Me.optBMP.UseVisualStyleBackColor = False
        '
        'txtArchivo
        '
        Me.txtArchivo.AcceptsReturn = True
        Me.txtArchivo.BackColor = System.Drawing.SystemColors.Window
        Me.txtArchivo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtArchivo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtArchivo.Location = New System.Drawing.Point(43, 17)
        Me.txtArchivo.Margin = New System.Windows.Forms.Padding(2)
        Me.txtArchivo.MaxLength = 0
        Me.txtArchivo.Name = "txtArchivo"
        Me.txtArchivo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtArchivo.Size = New System.Drawing.Size(489, 20)
        Me.txtArchivo.TabIndex = 4
        Me.txtArchivo.Text = "Text1"
        Me.ToolTip1.SetToolTip(Me.txtArchivo, "Name of the file to which hazard map will be saved")
        '
        'optBing
        '
        Me.optBing.AutoSize = True
        Me.optBing.BackColor = System.Drawing.SystemColors.Control
        Me.optBing.Cursor = System.Windows.Forms.Cursors.Default
        Me.optBing.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optBing.Location = New System.Drawing.Point(25, 95)
        Me.optBing.Margin = New System.Windows.Forms.Padding(2)
        Me.optBing.Name = "optBing"
        Me.optBing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optBing.Size = New System.Drawing.Size(74, 17)
        Me.optBing.TabIndex = 9
        Me.optBing.TabStop = True
        Me.optBing.Text = "Bing maps"
        Me.ToolTip1.SetToolTip(Me.optBing, "Press F1 to see details of this format")
        Me.optBing.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.Location = New System.Drawing.Point(627, 235)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(70, 30)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.AutoSize = True
        Me.cmdOK.Location = New System.Drawing.Point(547, 235)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(70, 30)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        '_Label1_0
        '
        Me._Label1_0.AutoSize = True
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label1_0.Location = New System.Drawing.Point(13, 20)
        Me._Label1_0.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(26, 13)
        Me._Label1_0.TabIndex = 0
        Me._Label1_0.Text = "File:"
        '
        'GroupBoxEP
        '
        Me.GroupBoxEP.Controls.Add(Me.DGridPE)
        Me.GroupBoxEP.ForeColor = System.Drawing.Color.RoyalBlue
        Me.GroupBoxEP.Location = New System.Drawing.Point(16, 60)
        Me.GroupBoxEP.Name = "GroupBoxEP"
        Me.GroupBoxEP.Size = New System.Drawing.Size(250, 205)
        Me.GroupBoxEP.TabIndex = 10
        Me.GroupBoxEP.TabStop = False
        Me.GroupBoxEP.Text = "Exceedance Probabilities:"
        '
        'DGridPE
        '
        Me.DGridPE.AllowUserToAddRows = False
        Me.DGridPE.AllowUserToDeleteRows = False
        Me.DGridPE.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGridPE.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DGridPE.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGridPE.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PE, Me.Tr})
        Me.DGridPE.Location = New System.Drawing.Point(15, 26)
        Me.DGridPE.Name = "DGridPE"
        Me.DGridPE.RowHeadersVisible = False
        Me.DGridPE.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGridPE.Size = New System.Drawing.Size(220, 160)
        Me.DGridPE.TabIndex = 0
        '
        'PE
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        Me.PE.DefaultCellStyle = DataGridViewCellStyle4
        Me.PE.HeaderText = "Exceed. Probability"
        Me.PE.Name = "PE"
        Me.PE.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Tr
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        Me.Tr.DefaultCellStyle = DataGridViewCellStyle5
        Me.Tr.HeaderText = "Return Period"
        Me.Tr.Name = "Tr"
        Me.Tr.ReadOnly = True
        Me.Tr.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Tr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GroupBoxSP
        '
        Me.GroupBoxSP.Controls.Add(Me.DGridTe)
        Me.GroupBoxSP.ForeColor = System.Drawing.Color.RoyalBlue
        Me.GroupBoxSP.Location = New System.Drawing.Point(282, 60)
        Me.GroupBoxSP.Name = "GroupBoxSP"
        Me.GroupBoxSP.Size = New System.Drawing.Size(250, 205)
        Me.GroupBoxSP.TabIndex = 11
        Me.GroupBoxSP.TabStop = False
        Me.GroupBoxSP.Text = "Structural Periods:"
        '
        'DGridTe
        '
        Me.DGridTe.AllowUserToAddRows = False
        Me.DGridTe.AllowUserToDeleteRows = False
        Me.DGridTe.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGridTe.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGridTe.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGridTe.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Te, Me.Seleccion})
        Me.DGridTe.Location = New System.Drawing.Point(15, 26)
        Me.DGridTe.Name = "DGridTe"
        Me.DGridTe.RowHeadersVisible = False
        Me.DGridTe.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGridTe.Size = New System.Drawing.Size(220, 160)
        Me.DGridTe.TabIndex = 0
        '
        'Te
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        Me.Te.DefaultCellStyle = DataGridViewCellStyle3
        Me.Te.FillWeight = 121.0!
        Me.Te.HeaderText = "Structural Period"
        Me.Te.Name = "Te"
        Me.Te.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Te.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Seleccion
        '
        Me.Seleccion.FalseValue = "False"
        Me.Seleccion.FillWeight = 78.0!
        Me.Seleccion.HeaderText = "Select"
        Me.Seleccion.Name = "Seleccion"
        Me.Seleccion.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Seleccion.ToolTipText = "Select Period"
        Me.Seleccion.TrueValue = "True"
        '
        'GroupBoxFT
        '
        Me.GroupBoxFT.Controls.Add(Me.optBMP)
        Me.GroupBoxFT.Controls.Add(Me.optSurfer)
        Me.GroupBoxFT.Controls.Add(Me.optXYZ)
        Me.GroupBoxFT.Controls.Add(Me.optBing)
        Me.GroupBoxFT.ForeColor = System.Drawing.Color.RoyalBlue
        Me.GroupBoxFT.Location = New System.Drawing.Point(547, 60)
        Me.GroupBoxFT.Name = "GroupBoxFT"
        Me.GroupBoxFT.Size = New System.Drawing.Size(150, 163)
        Me.GroupBoxFT.TabIndex = 12
        Me.GroupBoxFT.TabStop = False
        Me.GroupBoxFT.Text = "File Format:"
        Me.ToolTip1.SetToolTip(Me.GroupBoxFT, "Select a file format")
        '
        'mnuEditar
        '
        Me.mnuEditar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertRow, Me.DeleteRow})
        Me.mnuEditar.Name = "mnuEditar"
        Me.mnuEditar.Size = New System.Drawing.Size(134, 48)
        '
        'InsertRow
        '
        Me.InsertRow.Name = "InsertRow"
        Me.InsertRow.Size = New System.Drawing.Size(133, 22)
        Me.InsertRow.Text = "Insert Row"
        '
        'DeleteRow
        '
        Me.DeleteRow.Name = "DeleteRow"
        Me.DeleteRow.Size = New System.Drawing.Size(133, 22)
        Me.DeleteRow.Text = "Delete Row"
        '
        'F_Salvar
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(714, 282)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBoxFT)
        Me.Controls.Add(Me.GroupBoxSP)
        Me.Controls.Add(Me.GroupBoxEP)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtArchivo)
        Me.Controls.Add(Me._Label1_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(211, 120)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "F_Salvar"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Save map image"
        Me.GroupBoxEP.ResumeLayout(False)
        CType(Me.DGridPE, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxSP.ResumeLayout(False)
        CType(Me.DGridTe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxFT.ResumeLayout(False)
        Me.GroupBoxFT.PerformLayout()
        Me.mnuEditar.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DialSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
	Public WithEvents optBing As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxEP As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxSP As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxFT As System.Windows.Forms.GroupBox
    Friend WithEvents DGridPE As System.Windows.Forms.DataGridView
    Friend WithEvents DGridTe As System.Windows.Forms.DataGridView
    Friend WithEvents mnuEditar As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents InsertRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Tr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Te As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Seleccion As System.Windows.Forms.DataGridViewCheckBoxColumn
#End Region
End Class
