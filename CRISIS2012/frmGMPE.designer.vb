<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGMPE
    Inherits System.Windows.Forms.Form

    'Form invalida a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Label13 As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim Label1 As System.Windows.Forms.Label
        Dim Label4 As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label6 As System.Windows.Forms.Label
        Dim Label7 As System.Windows.Forms.Label
        Dim Label8 As System.Windows.Forms.Label
        Dim Label9 As System.Windows.Forms.Label
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Nombre = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Distance = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Truncation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Draw = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.MiColor = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.numIt = New System.Windows.Forms.NumericUpDown
        Me.txtMag = New System.Windows.Forms.TextBox
        Me.txtPercentile = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ComboDistance = New System.Windows.Forms.ComboBox
        Me.btnCopiar = New System.Windows.Forms.Button
        Me.optMag = New System.Windows.Forms.RadioButton
        Me.optCurve = New System.Windows.Forms.RadioButton
        Me.optSpectrum = New System.Windows.Forms.RadioButton
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdDraw = New System.Windows.Forms.Button
        Me.chkLogY = New System.Windows.Forms.CheckBox
        Me.chkLogX = New System.Windows.Forms.CheckBox
        Me.picAtt = New System.Windows.Forms.PictureBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.txtUz = New System.Windows.Forms.TextBox
        Me.txtUy = New System.Windows.Forms.TextBox
        Me.txtUx = New System.Windows.Forms.TextBox
        Me.txtK1 = New System.Windows.Forms.TextBox
        Me.txtK2 = New System.Windows.Forms.TextBox
        Me.txtDepth = New System.Windows.Forms.TextBox
        Me.txtDistX = New System.Windows.Forms.TextBox
        Label13 = New System.Windows.Forms.Label
        Label2 = New System.Windows.Forms.Label
        Label3 = New System.Windows.Forms.Label
        Label1 = New System.Windows.Forms.Label
        Label4 = New System.Windows.Forms.Label
        Label5 = New System.Windows.Forms.Label
        Label6 = New System.Windows.Forms.Label
        Label7 = New System.Windows.Forms.Label
        Label8 = New System.Windows.Forms.Label
        Label9 = New System.Windows.Forms.Label
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numIt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picAtt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label13
        '
        Label13.AutoSize = True
        Label13.ForeColor = System.Drawing.Color.Black
        Label13.Location = New System.Drawing.Point(39, 59)
        Label13.Name = "Label13"
        Label13.Size = New System.Drawing.Size(97, 17)
        Label13.TabIndex = 81
        Label13.Text = "No. spect. ord"
        Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.ForeColor = System.Drawing.Color.Black
        Label2.Location = New System.Drawing.Point(39, 96)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(71, 17)
        Label2.TabIndex = 81
        Label2.Text = "Percentile"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Label3.AutoSize = True
        Label3.ForeColor = System.Drawing.Color.Black
        Label3.Location = New System.Drawing.Point(39, 25)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(74, 17)
        Label3.TabIndex = 80
        Label3.Text = "Magnitude"
        Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.ForeColor = System.Drawing.Color.Black
        Label1.Location = New System.Drawing.Point(17, 14)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(51, 17)
        Label1.TabIndex = 87
        Label1.Text = "Z (Km)"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Label4.AutoSize = True
        Label4.ForeColor = System.Drawing.Color.Black
        Label4.Location = New System.Drawing.Point(128, 14)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(49, 17)
        Label4.TabIndex = 86
        Label4.Text = "X (km)"
        Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Label5.AutoSize = True
        Label5.ForeColor = System.Drawing.Color.Black
        Label5.Location = New System.Drawing.Point(20, 48)
        Label5.Name = "Label5"
        Label5.Size = New System.Drawing.Size(25, 17)
        Label5.TabIndex = 91
        Label5.Text = "K1"
        Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Label6.AutoSize = True
        Label6.ForeColor = System.Drawing.Color.Black
        Label6.Location = New System.Drawing.Point(128, 48)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(25, 17)
        Label6.TabIndex = 90
        Label6.Text = "K2"
        Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Label7.AutoSize = True
        Label7.ForeColor = System.Drawing.Color.Black
        Label7.Location = New System.Drawing.Point(32, 79)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(118, 17)
        Label7.TabIndex = 94
        Label7.Text = "Rupture plane Ux"
        Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Label8.AutoSize = True
        Label8.ForeColor = System.Drawing.Color.Black
        Label8.Location = New System.Drawing.Point(32, 106)
        Label8.Name = "Label8"
        Label8.Size = New System.Drawing.Size(119, 17)
        Label8.TabIndex = 96
        Label8.Text = "Rupture plane Uy"
        Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Label9.AutoSize = True
        Label9.ForeColor = System.Drawing.Color.Black
        Label9.Location = New System.Drawing.Point(32, 133)
        Label9.Name = "Label9"
        Label9.Size = New System.Drawing.Size(119, 17)
        Label9.TabIndex = 98
        Label9.Text = "Rupture plane Uz"
        Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.Nombre, Me.Distance, Me.Truncation, Me.Draw, Me.MiColor})
        Me.DataGridView1.Location = New System.Drawing.Point(12, 47)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(1095, 142)
        Me.DataGridView1.TabIndex = 0
        '
        'ID
        '
        Me.ID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ID.Width = 46
        '
        'Nombre
        '
        Me.Nombre.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Nombre.HeaderText = "Name"
        Me.Nombre.Name = "Nombre"
        Me.Nombre.ReadOnly = True
        '
        'Distance
        '
        Me.Distance.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Distance.HeaderText = "Distance"
        Me.Distance.Name = "Distance"
        Me.Distance.ReadOnly = True
        Me.Distance.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Distance.Width = 88
        '
        'Truncation
        '
        Me.Truncation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Truncation.HeaderText = "Truncation"
        Me.Truncation.Name = "Truncation"
        Me.Truncation.ReadOnly = True
        Me.Truncation.Width = 101
        '
        'Draw
        '
        Me.Draw.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Draw.HeaderText = "Draw"
        Me.Draw.Name = "Draw"
        Me.Draw.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Draw.Width = 46
        '
        'MiColor
        '
        Me.MiColor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.MiColor.HeaderText = "C"
        Me.MiColor.Name = "MiColor"
        Me.MiColor.ReadOnly = True
        Me.MiColor.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.MiColor.Width = 42
        '
        'numIt
        '
        Me.numIt.BackColor = System.Drawing.SystemColors.Info
        Me.numIt.Enabled = False
        Me.numIt.Location = New System.Drawing.Point(142, 57)
        Me.numIt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.numIt.Name = "numIt"
        Me.numIt.ReadOnly = True
        Me.numIt.Size = New System.Drawing.Size(53, 22)
        Me.numIt.TabIndex = 84
        Me.numIt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMag
        '
        Me.txtMag.BackColor = System.Drawing.SystemColors.Info
        Me.txtMag.Location = New System.Drawing.Point(142, 22)
        Me.txtMag.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtMag.Name = "txtMag"
        Me.txtMag.Size = New System.Drawing.Size(53, 22)
        Me.txtMag.TabIndex = 83
        Me.txtMag.Text = "7"
        Me.txtMag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPercentile
        '
        Me.txtPercentile.BackColor = System.Drawing.SystemColors.Info
        Me.txtPercentile.Location = New System.Drawing.Point(142, 93)
        Me.txtPercentile.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtPercentile.Name = "txtPercentile"
        Me.txtPercentile.Size = New System.Drawing.Size(53, 22)
        Me.txtPercentile.TabIndex = 86
        Me.txtPercentile.Text = "50"
        Me.txtPercentile.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ComboDistance)
        Me.GroupBox1.Controls.Add(Me.btnCopiar)
        Me.GroupBox1.Controls.Add(Me.optMag)
        Me.GroupBox1.Controls.Add(Me.optCurve)
        Me.GroupBox1.Controls.Add(Me.optSpectrum)
        Me.GroupBox1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.GroupBox1.Location = New System.Drawing.Point(12, 415)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(250, 190)
        Me.GroupBox1.TabIndex = 81
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Type of graph"
        '
        'ComboDistance
        '
        Me.ComboDistance.FormattingEnabled = True
        Me.ComboDistance.Location = New System.Drawing.Point(112, 72)
        Me.ComboDistance.Name = "ComboDistance"
        Me.ComboDistance.Size = New System.Drawing.Size(129, 24)
        Me.ComboDistance.TabIndex = 87
        '
        'btnCopiar
        '
        Me.btnCopiar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCopiar.Location = New System.Drawing.Point(153, 148)
        Me.btnCopiar.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnCopiar.Name = "btnCopiar"
        Me.btnCopiar.Size = New System.Drawing.Size(85, 31)
        Me.btnCopiar.TabIndex = 87
        Me.btnCopiar.Text = "Copy"
        Me.ToolTip1.SetToolTip(Me.btnCopiar, "Copy curves to clipboard")
        Me.btnCopiar.UseVisualStyleBackColor = True
        '
        'optMag
        '
        Me.optMag.AutoSize = True
        Me.optMag.ForeColor = System.Drawing.Color.Black
        Me.optMag.Location = New System.Drawing.Point(17, 104)
        Me.optMag.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optMag.Name = "optMag"
        Me.optMag.Size = New System.Drawing.Size(88, 21)
        Me.optMag.TabIndex = 2
        Me.optMag.Text = "M scaling"
        Me.optMag.UseVisualStyleBackColor = True
        '
        'optCurve
        '
        Me.optCurve.AutoSize = True
        Me.optCurve.ForeColor = System.Drawing.Color.Black
        Me.optCurve.Location = New System.Drawing.Point(17, 72)
        Me.optCurve.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optCurve.Name = "optCurve"
        Me.optCurve.Size = New System.Drawing.Size(89, 21)
        Me.optCurve.TabIndex = 1
        Me.optCurve.Text = "Att. curve"
        Me.optCurve.UseVisualStyleBackColor = True
        '
        'optSpectrum
        '
        Me.optSpectrum.AutoSize = True
        Me.optSpectrum.Checked = True
        Me.optSpectrum.ForeColor = System.Drawing.Color.Black
        Me.optSpectrum.Location = New System.Drawing.Point(17, 39)
        Me.optSpectrum.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optSpectrum.Name = "optSpectrum"
        Me.optSpectrum.Size = New System.Drawing.Size(89, 21)
        Me.optSpectrum.TabIndex = 0
        Me.optSpectrum.TabStop = True
        Me.optSpectrum.Text = "Spectrum"
        Me.optSpectrum.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.Location = New System.Drawing.Point(1034, 12)
        Me.cmdExit.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(75, 28)
        Me.cmdExit.TabIndex = 83
        Me.cmdExit.Text = "Exit"
        Me.ToolTip1.SetToolTip(Me.cmdExit, "Exit this screen")
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'cmdDraw
        '
        Me.cmdDraw.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDraw.Location = New System.Drawing.Point(954, 11)
        Me.cmdDraw.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdDraw.Name = "cmdDraw"
        Me.cmdDraw.Size = New System.Drawing.Size(75, 28)
        Me.cmdDraw.TabIndex = 84
        Me.cmdDraw.Text = "Draw"
        Me.ToolTip1.SetToolTip(Me.cmdDraw, "Draw curves")
        Me.cmdDraw.UseVisualStyleBackColor = True
        '
        'chkLogY
        '
        Me.chkLogY.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkLogY.AutoSize = True
        Me.chkLogY.Location = New System.Drawing.Point(287, 201)
        Me.chkLogY.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkLogY.Name = "chkLogY"
        Me.chkLogY.Size = New System.Drawing.Size(18, 17)
        Me.chkLogY.TabIndex = 85
        Me.chkLogY.UseVisualStyleBackColor = True
        '
        'chkLogX
        '
        Me.chkLogX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkLogX.AutoSize = True
        Me.chkLogX.Location = New System.Drawing.Point(1089, 588)
        Me.chkLogX.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkLogX.Name = "chkLogX"
        Me.chkLogX.Size = New System.Drawing.Size(18, 17)
        Me.chkLogX.TabIndex = 86
        Me.chkLogX.UseVisualStyleBackColor = True
        '
        'picAtt
        '
        Me.picAtt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picAtt.Location = New System.Drawing.Point(286, 200)
        Me.picAtt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.picAtt.Name = "picAtt"
        Me.picAtt.Size = New System.Drawing.Size(822, 406)
        Me.picAtt.TabIndex = 1
        Me.picAtt.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 209)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(250, 193)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtMag)
        Me.TabPage1.Controls.Add(Label3)
        Me.TabPage1.Controls.Add(Me.txtPercentile)
        Me.TabPage1.Controls.Add(Me.numIt)
        Me.TabPage1.Controls.Add(Label13)
        Me.TabPage1.Controls.Add(Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(242, 164)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txtUz)
        Me.TabPage2.Controls.Add(Label9)
        Me.TabPage2.Controls.Add(Me.txtUy)
        Me.TabPage2.Controls.Add(Label8)
        Me.TabPage2.Controls.Add(Me.txtUx)
        Me.TabPage2.Controls.Add(Label7)
        Me.TabPage2.Controls.Add(Me.txtK1)
        Me.TabPage2.Controls.Add(Label5)
        Me.TabPage2.Controls.Add(Me.txtK2)
        Me.TabPage2.Controls.Add(Label6)
        Me.TabPage2.Controls.Add(Me.txtDepth)
        Me.TabPage2.Controls.Add(Label1)
        Me.TabPage2.Controls.Add(Me.txtDistX)
        Me.TabPage2.Controls.Add(Label4)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(242, 164)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Hypocenter"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'txtUz
        '
        Me.txtUz.BackColor = System.Drawing.SystemColors.Info
        Me.txtUz.Location = New System.Drawing.Point(158, 130)
        Me.txtUz.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtUz.Name = "txtUz"
        Me.txtUz.Size = New System.Drawing.Size(66, 22)
        Me.txtUz.TabIndex = 99
        Me.txtUz.Text = "1"
        Me.txtUz.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtUy
        '
        Me.txtUy.BackColor = System.Drawing.SystemColors.Info
        Me.txtUy.Location = New System.Drawing.Point(158, 103)
        Me.txtUy.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtUy.Name = "txtUy"
        Me.txtUy.Size = New System.Drawing.Size(66, 22)
        Me.txtUy.TabIndex = 97
        Me.txtUy.Text = "0"
        Me.txtUy.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtUx
        '
        Me.txtUx.BackColor = System.Drawing.SystemColors.Info
        Me.txtUx.Location = New System.Drawing.Point(158, 76)
        Me.txtUx.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtUx.Name = "txtUx"
        Me.txtUx.Size = New System.Drawing.Size(66, 22)
        Me.txtUx.TabIndex = 95
        Me.txtUx.Text = "0"
        Me.txtUx.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtK1
        '
        Me.txtK1.BackColor = System.Drawing.SystemColors.Info
        Me.txtK1.Location = New System.Drawing.Point(49, 45)
        Me.txtK1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtK1.Name = "txtK1"
        Me.txtK1.Size = New System.Drawing.Size(66, 22)
        Me.txtK1.TabIndex = 93
        Me.txtK1.Text = "0.0038"
        Me.txtK1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtK2
        '
        Me.txtK2.BackColor = System.Drawing.SystemColors.Info
        Me.txtK2.Location = New System.Drawing.Point(158, 45)
        Me.txtK2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtK2.Name = "txtK2"
        Me.txtK2.Size = New System.Drawing.Size(66, 22)
        Me.txtK2.TabIndex = 92
        Me.txtK2.Text = "1.15"
        Me.txtK2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDepth
        '
        Me.txtDepth.BackColor = System.Drawing.SystemColors.Info
        Me.txtDepth.Location = New System.Drawing.Point(71, 11)
        Me.txtDepth.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtDepth.Name = "txtDepth"
        Me.txtDepth.Size = New System.Drawing.Size(46, 22)
        Me.txtDepth.TabIndex = 89
        Me.txtDepth.Text = "15"
        Me.txtDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDistX
        '
        Me.txtDistX.BackColor = System.Drawing.SystemColors.Info
        Me.txtDistX.Location = New System.Drawing.Point(180, 11)
        Me.txtDistX.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtDistX.Name = "txtDistX"
        Me.txtDistX.Size = New System.Drawing.Size(45, 22)
        Me.txtDistX.TabIndex = 88
        Me.txtDistX.Text = "0"
        Me.txtDistX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmGMPE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1119, 617)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.chkLogX)
        Me.Controls.Add(Me.chkLogY)
        Me.Controls.Add(Me.cmdDraw)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.picAtt)
        Me.Controls.Add(Me.DataGridView1)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGMPE"
        Me.Text = "GMPE Viewer"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numIt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.picAtt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents picAtt As System.Windows.Forms.PictureBox
    Friend WithEvents numIt As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtMag As System.Windows.Forms.TextBox
    Friend WithEvents txtPercentile As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optSpectrum As System.Windows.Forms.RadioButton
    Friend WithEvents optMag As System.Windows.Forms.RadioButton
    Friend WithEvents optCurve As System.Windows.Forms.RadioButton
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdDraw As System.Windows.Forms.Button
    Friend WithEvents chkLogY As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogX As System.Windows.Forms.CheckBox
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Nombre As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Distance As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Truncation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Draw As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents MiColor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnCopiar As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtK1 As System.Windows.Forms.TextBox
    Friend WithEvents txtK2 As System.Windows.Forms.TextBox
    Friend WithEvents txtDepth As System.Windows.Forms.TextBox
    Friend WithEvents txtDistX As System.Windows.Forms.TextBox
    Friend WithEvents txtUz As System.Windows.Forms.TextBox
    Friend WithEvents txtUy As System.Windows.Forms.TextBox
    Friend WithEvents txtUx As System.Windows.Forms.TextBox
    Friend WithEvents ComboDistance As System.Windows.Forms.ComboBox
End Class
