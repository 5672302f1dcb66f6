<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDS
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
	Public WithEvents vSCROLL1 As System.Windows.Forms.HScrollBar
	Public WithEvents PicPois As System.Windows.Forms.PictureBox
	Public WithEvents cmdDraw As System.Windows.Forms.Button
	Public WithEvents Checkmap As System.Windows.Forms.CheckBox
	Public WithEvents Optall As System.Windows.Forms.RadioButton
	Public WithEvents Optactual As System.Windows.Forms.RadioButton
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents cmdExit As System.Windows.Forms.Button
	Public WithEvents CE_T0 As System.Windows.Forms.TextBox
	Public WithEvents CE_MU As System.Windows.Forms.TextBox
	Public WithEvents CE_M0 As System.Windows.Forms.TextBox
	Public WithEvents CE_SMT As System.Windows.Forms.TextBox
	Public WithEvents CE_F As System.Windows.Forms.TextBox
	Public WithEvents CE_D As System.Windows.Forms.TextBox
	Public WithEvents CE_EMT As System.Windows.Forms.TextBox
	Public WithEvents _Label8_1 As System.Windows.Forms.Label
	Public WithEvents _Label7_1 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents _Label2_1 As System.Windows.Forms.Label
	Public WithEvents _Label4_1 As System.Windows.Forms.Label
	Public WithEvents _Label6_1 As System.Windows.Forms.Label
	Public WithEvents _Label9_1 As System.Windows.Forms.Label
	Public WithEvents _Label10_1 As System.Windows.Forms.Label
	Public WithEvents _Label11_1 As System.Windows.Forms.Label
	Public WithEvents _Line2_1 As System.Windows.Forms.Label
	Public WithEvents GR_M0 As System.Windows.Forms.TextBox
	Public WithEvents GR_DMU As System.Windows.Forms.TextBox
	Public WithEvents GR_EMU As System.Windows.Forms.TextBox
	Public WithEvents GR_CB As System.Windows.Forms.TextBox
	Public WithEvents GR_EB As System.Windows.Forms.TextBox
	Public WithEvents GR_L0 As System.Windows.Forms.TextBox
	Public WithEvents lbllat As System.Windows.Forms.Label
	Public WithEvents lbllong As System.Windows.Forms.Label
	Public WithEvents lblym As System.Windows.Forms.Label
	Public WithEvents lblxm As System.Windows.Forms.Label
	Public WithEvents Txtname As System.Windows.Forms.Label
	Public WithEvents Txtregactiva As System.Windows.Forms.Label
	Public WithEvents lbltotal As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Friend WithEvents tbcProceso As System.Windows.Forms.TabControl
    Friend WithEvents ModifiedGR As System.Windows.Forms.TabPage
    Friend WithEvents CharacteristicEarthquake As System.Windows.Forms.TabPage
    Friend WithEvents GeneralizedNP As System.Windows.Forms.TabPage
    Friend WithEvents Dial1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents NP_Description As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents dgMomRate As System.Windows.Forms.DataGridView
    Friend WithEvents FrmPeligroBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TimeFrame As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MomRate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SlipRate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GriddedSeismicity As System.Windows.Forms.TabPage
    Public WithEvents GS_M0 As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents GeneralizedPoisson As System.Windows.Forms.TabPage
    Friend WithEvents GP_Description As System.Windows.Forms.Label
    Friend WithEvents NP_FileName As System.Windows.Forms.TextBox
    Friend WithEvents btnNP_FileName As System.Windows.Forms.Button
    Friend WithEvents GS_L0Path As System.Windows.Forms.TextBox
    Friend WithEvents btnGSL0Path As System.Windows.Forms.Button
    Friend WithEvents btnGPFileName As System.Windows.Forms.Button
    Friend WithEvents GP_FileName As System.Windows.Forms.TextBox
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnGSMUPath As System.Windows.Forms.Button
    Friend WithEvents GS_MUPath As System.Windows.Forms.TextBox
    Friend WithEvents btnGSEBPath As System.Windows.Forms.Button
    Friend WithEvents GS_EBPath As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim _Label17_1 As System.Windows.Forms.Label
        Dim _Label16_1 As System.Windows.Forms.Label
        Dim _Label6_0 As System.Windows.Forms.Label
        Dim _Label8_0 As System.Windows.Forms.Label
        Dim _Label9_0 As System.Windows.Forms.Label
        Dim _Label11_0 As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim Label20 As System.Windows.Forms.Label
        Dim lblLoGrid As System.Windows.Forms.Label
        Dim Label11 As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label7 As System.Windows.Forms.Label
        Dim Label8 As System.Windows.Forms.Label
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnNP_FileName = New System.Windows.Forms.Button
        Me.btnGSL0Path = New System.Windows.Forms.Button
        Me.btnGPFileName = New System.Windows.Forms.Button
        Me.btnGSEBPath = New System.Windows.Forms.Button
        Me.btnGSMUPath = New System.Windows.Forms.Button
        Me.vSCROLL1 = New System.Windows.Forms.HScrollBar
        Me.PicPois = New System.Windows.Forms.PictureBox
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me.cmdDraw = New System.Windows.Forms.Button
        Me.Checkmap = New System.Windows.Forms.CheckBox
        Me.Optall = New System.Windows.Forms.RadioButton
        Me.Optactual = New System.Windows.Forms.RadioButton
        Me.cmdExit = New System.Windows.Forms.Button
        Me.CE_T0 = New System.Windows.Forms.TextBox
        Me.CE_MU = New System.Windows.Forms.TextBox
        Me.CE_M0 = New System.Windows.Forms.TextBox
        Me.CE_SMT = New System.Windows.Forms.TextBox
        Me.CE_F = New System.Windows.Forms.TextBox
        Me.CE_D = New System.Windows.Forms.TextBox
        Me.CE_EMT = New System.Windows.Forms.TextBox
        Me._Label8_1 = New System.Windows.Forms.Label
        Me._Label7_1 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me._Label2_1 = New System.Windows.Forms.Label
        Me._Label4_1 = New System.Windows.Forms.Label
        Me._Label6_1 = New System.Windows.Forms.Label
        Me._Label10_1 = New System.Windows.Forms.Label
        Me._Label11_1 = New System.Windows.Forms.Label
        Me._Line2_1 = New System.Windows.Forms.Label
        Me._Label9_1 = New System.Windows.Forms.Label
        Me.GR_M0 = New System.Windows.Forms.TextBox
        Me.GR_DMU = New System.Windows.Forms.TextBox
        Me.GR_EMU = New System.Windows.Forms.TextBox
        Me.GR_CB = New System.Windows.Forms.TextBox
        Me.GR_EB = New System.Windows.Forms.TextBox
        Me.GR_L0 = New System.Windows.Forms.TextBox
        Me.NP_Description = New System.Windows.Forms.Label
        Me.lbllat = New System.Windows.Forms.Label
        Me.lbllong = New System.Windows.Forms.Label
        Me.lblym = New System.Windows.Forms.Label
        Me.lblxm = New System.Windows.Forms.Label
        Me.Txtname = New System.Windows.Forms.Label
        Me.Txtregactiva = New System.Windows.Forms.Label
        Me.lbltotal = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.hlp = New System.Windows.Forms.HelpProvider
        Me.tbcProceso = New System.Windows.Forms.TabControl
        Me.ModifiedGR = New System.Windows.Forms.TabPage
        Me.CharacteristicEarthquake = New System.Windows.Forms.TabPage
        Me.GeneralizedNP = New System.Windows.Forms.TabPage
        Me.NP_FileName = New System.Windows.Forms.TextBox
        Me.GriddedSeismicity = New System.Windows.Forms.TabPage
        Me.GS_MUPath = New System.Windows.Forms.TextBox
        Me.GS_EBPath = New System.Windows.Forms.TextBox
        Me.GS_L0Path = New System.Windows.Forms.TextBox
        Me.GS_M0 = New System.Windows.Forms.TextBox
        Me.GeneralizedPoisson = New System.Windows.Forms.TabPage
        Me.GP_FileName = New System.Windows.Forms.TextBox
        Me.GP_Description = New System.Windows.Forms.Label
        Me.Dial1 = New System.Windows.Forms.OpenFileDialog
        Me.Button1 = New System.Windows.Forms.Button
        Me.dgMomRate = New System.Windows.Forms.DataGridView
        Me.TimeFrame = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MomRate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SlipRate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.btnChange = New System.Windows.Forms.Button
        Me.picImage = New System.Windows.Forms.PictureBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.FrmPeligroBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        _Label17_1 = New System.Windows.Forms.Label
        _Label16_1 = New System.Windows.Forms.Label
        _Label6_0 = New System.Windows.Forms.Label
        _Label8_0 = New System.Windows.Forms.Label
        _Label9_0 = New System.Windows.Forms.Label
        _Label11_0 = New System.Windows.Forms.Label
        Label2 = New System.Windows.Forms.Label
        Label20 = New System.Windows.Forms.Label
        lblLoGrid = New System.Windows.Forms.Label
        Label11 = New System.Windows.Forms.Label
        Label5 = New System.Windows.Forms.Label
        Label7 = New System.Windows.Forms.Label
        Label8 = New System.Windows.Forms.Label
        CType(Me.PicPois, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame4.SuspendLayout()
        Me.tbcProceso.SuspendLayout()
        Me.ModifiedGR.SuspendLayout()
        Me.CharacteristicEarthquake.SuspendLayout()
        Me.GeneralizedNP.SuspendLayout()
        Me.GriddedSeismicity.SuspendLayout()
        Me.GeneralizedPoisson.SuspendLayout()
        CType(Me.dgMomRate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FrmPeligroBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '_Label17_1
        '
        _Label17_1.AutoSize = True
        _Label17_1.BackColor = System.Drawing.Color.Transparent
        _Label17_1.ForeColor = System.Drawing.SystemColors.ControlText
        _Label17_1.Location = New System.Drawing.Point(28, 108)
        _Label17_1.Name = "Label17"
        _Label17_1.Size = New System.Drawing.Size(153, 17)
        _Label17_1.TabIndex = 47
        _Label17_1.Text = "Expected value of Beta"
        '
        '_Label16_1
        '
        _Label16_1.AutoSize = True
        _Label16_1.BackColor = System.Drawing.Color.Transparent
        _Label16_1.Cursor = System.Windows.Forms.Cursors.Default
        _Label16_1.ForeColor = System.Drawing.SystemColors.ControlText
        _Label16_1.Location = New System.Drawing.Point(28, 61)
        _Label16_1.Name = "Label16"
        _Label16_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        _Label16_1.Size = New System.Drawing.Size(88, 17)
        _Label16_1.TabIndex = 46
        _Label16_1.Text = "Lambda(M0)"
        '
        '_Label6_0
        '
        _Label6_0.AutoSize = True
        _Label6_0.BackColor = System.Drawing.SystemColors.Control
        _Label6_0.Cursor = System.Windows.Forms.Cursors.Default
        _Label6_0.ForeColor = System.Drawing.SystemColors.ControlText
        _Label6_0.Location = New System.Drawing.Point(28, 155)
        _Label6_0.Name = "_Label6_0"
        _Label6_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        _Label6_0.Size = New System.Drawing.Size(197, 17)
        _Label6_0.TabIndex = 32
        _Label6_0.Text = "Coefficient of variation of Beta"
        '
        '_Label8_0
        '
        _Label8_0.AutoSize = True
        _Label8_0.BackColor = System.Drawing.Color.Transparent
        _Label8_0.Cursor = System.Windows.Forms.Cursors.Default
        _Label8_0.ForeColor = System.Drawing.SystemColors.ControlText
        _Label8_0.Location = New System.Drawing.Point(28, 251)
        _Label8_0.Name = "_Label8_0"
        _Label8_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        _Label8_0.Size = New System.Drawing.Size(104, 17)
        _Label8_0.TabIndex = 33
        _Label8_0.Text = "Expected value"
        '
        '_Label9_0
        '
        _Label9_0.AutoSize = True
        _Label9_0.BackColor = System.Drawing.Color.Transparent
        _Label9_0.Cursor = System.Windows.Forms.Cursors.Default
        _Label9_0.ForeColor = System.Drawing.SystemColors.ControlText
        _Label9_0.Location = New System.Drawing.Point(28, 288)
        _Label9_0.Name = "_Label9_0"
        _Label9_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        _Label9_0.Size = New System.Drawing.Size(152, 17)
        _Label9_0.TabIndex = 34
        _Label9_0.Text = "Uncertainty range (+/-)"
        '
        '_Label11_0
        '
        _Label11_0.BackColor = System.Drawing.Color.Transparent
        _Label11_0.Cursor = System.Windows.Forms.Cursors.Default
        _Label11_0.ForeColor = System.Drawing.SystemColors.ControlText
        _Label11_0.Location = New System.Drawing.Point(28, 21)
        _Label11_0.Name = "_Label11_0"
        _Label11_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        _Label11_0.Size = New System.Drawing.Size(197, 19)
        _Label11_0.TabIndex = 36
        _Label11_0.Text = "Threshold magnitude (M0)"
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.BackColor = System.Drawing.Color.Transparent
        Label2.ForeColor = System.Drawing.Color.RoyalBlue
        Label2.Location = New System.Drawing.Point(28, 212)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(162, 17)
        Label2.TabIndex = 48
        Label2.Text = "Parameters defining Mu:"
        '
        'Label20
        '
        Label20.BackColor = System.Drawing.Color.Transparent
        Label20.Cursor = System.Windows.Forms.Cursors.Default
        Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Label20.Location = New System.Drawing.Point(19, 33)
        Label20.Name = "Label20"
        Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label20.Size = New System.Drawing.Size(319, 15)
        Label20.TabIndex = 36
        Label20.Text = "Seismicity parameters stored in file:"
        '
        'lblLoGrid
        '
        lblLoGrid.AutoSize = True
        lblLoGrid.BackColor = System.Drawing.Color.Transparent
        lblLoGrid.Cursor = System.Windows.Forms.Cursors.Default
        lblLoGrid.ForeColor = System.Drawing.SystemColors.ControlText
        lblLoGrid.Location = New System.Drawing.Point(32, 74)
        lblLoGrid.Name = "lblLoGrid"
        lblLoGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblLoGrid.Size = New System.Drawing.Size(55, 17)
        lblLoGrid.TabIndex = 46
        lblLoGrid.Text = "L0 Grid"
        '
        'Label11
        '
        Label11.BackColor = System.Drawing.Color.Transparent
        Label11.Cursor = System.Windows.Forms.Cursors.Default
        Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Label11.Location = New System.Drawing.Point(54, 32)
        Label11.Name = "Label11"
        Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label11.Size = New System.Drawing.Size(192, 19)
        Label11.TabIndex = 36
        Label11.Text = "Threshold magnitude (M0)"
        '
        'Label5
        '
        Label5.BackColor = System.Drawing.Color.Transparent
        Label5.Cursor = System.Windows.Forms.Cursors.Default
        Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Label5.Location = New System.Drawing.Point(15, 58)
        Label5.Name = "Label5"
        Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label5.Size = New System.Drawing.Size(300, 15)
        Label5.TabIndex = 39
        Label5.Text = "Seismicity parameters stored in file:"
        '
        'Label7
        '
        Label7.AutoSize = True
        Label7.BackColor = System.Drawing.Color.Transparent
        Label7.Cursor = System.Windows.Forms.Cursors.Default
        Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Label7.Location = New System.Drawing.Point(32, 130)
        Label7.Name = "Label7"
        Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label7.Size = New System.Drawing.Size(57, 17)
        Label7.TabIndex = 49
        Label7.Text = "EB Grid"
        '
        'Label8
        '
        Label8.AutoSize = True
        Label8.BackColor = System.Drawing.Color.Transparent
        Label8.Cursor = System.Windows.Forms.Cursors.Default
        Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Label8.Location = New System.Drawing.Point(32, 184)
        Label8.Name = "Label8"
        Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label8.Size = New System.Drawing.Size(60, 17)
        Label8.TabIndex = 52
        Label8.Text = "MU Grid"
        '
        'btnNP_FileName
        '
        Me.btnNP_FileName.Location = New System.Drawing.Point(314, 60)
        Me.btnNP_FileName.Name = "btnNP_FileName"
        Me.btnNP_FileName.Size = New System.Drawing.Size(34, 22)
        Me.btnNP_FileName.TabIndex = 40
        Me.btnNP_FileName.Text = "..."
        Me.ToolTip1.SetToolTip(Me.btnNP_FileName, "Click to change file name")
        Me.btnNP_FileName.UseVisualStyleBackColor = True
        '
        'btnGSL0Path
        '
        Me.btnGSL0Path.Location = New System.Drawing.Point(302, 98)
        Me.btnGSL0Path.Name = "btnGSL0Path"
        Me.btnGSL0Path.Size = New System.Drawing.Size(34, 22)
        Me.btnGSL0Path.TabIndex = 48
        Me.btnGSL0Path.Text = "..."
        Me.ToolTip1.SetToolTip(Me.btnGSL0Path, "Click to change grid path")
        Me.btnGSL0Path.UseVisualStyleBackColor = True
        '
        'btnGPFileName
        '
        Me.btnGPFileName.Location = New System.Drawing.Point(309, 79)
        Me.btnGPFileName.Name = "btnGPFileName"
        Me.btnGPFileName.Size = New System.Drawing.Size(34, 22)
        Me.btnGPFileName.TabIndex = 44
        Me.btnGPFileName.Text = "..."
        Me.ToolTip1.SetToolTip(Me.btnGPFileName, "Click to change file name")
        Me.btnGPFileName.UseVisualStyleBackColor = True
        '
        'btnGSEBPath
        '
        Me.btnGSEBPath.Location = New System.Drawing.Point(302, 154)
        Me.btnGSEBPath.Name = "btnGSEBPath"
        Me.btnGSEBPath.Size = New System.Drawing.Size(34, 22)
        Me.btnGSEBPath.TabIndex = 51
        Me.btnGSEBPath.Text = "..."
        Me.ToolTip1.SetToolTip(Me.btnGSEBPath, "Click to change grid path")
        Me.btnGSEBPath.UseVisualStyleBackColor = True
        '
        'btnGSMUPath
        '
        Me.btnGSMUPath.Location = New System.Drawing.Point(302, 208)
        Me.btnGSMUPath.Name = "btnGSMUPath"
        Me.btnGSMUPath.Size = New System.Drawing.Size(34, 22)
        Me.btnGSMUPath.TabIndex = 54
        Me.btnGSMUPath.Text = "..."
        Me.ToolTip1.SetToolTip(Me.btnGSMUPath, "Click to change grid path")
        Me.btnGSMUPath.UseVisualStyleBackColor = True
        '
        'vSCROLL1
        '
        Me.vSCROLL1.Cursor = System.Windows.Forms.Cursors.Default
        Me.vSCROLL1.LargeChange = 1
        Me.vSCROLL1.Location = New System.Drawing.Point(163, 16)
        Me.vSCROLL1.Maximum = 32771
        Me.vSCROLL1.Name = "vSCROLL1"
        Me.vSCROLL1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.vSCROLL1.Size = New System.Drawing.Size(185, 17)
        Me.vSCROLL1.TabIndex = 1
        Me.vSCROLL1.TabStop = True
        '
        'PicPois
        '
        Me.PicPois.BackColor = System.Drawing.SystemColors.Info
        Me.PicPois.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicPois.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicPois.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicPois.Location = New System.Drawing.Point(388, 141)
        Me.PicPois.Name = "PicPois"
        Me.PicPois.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicPois.Size = New System.Drawing.Size(330, 237)
        Me.PicPois.TabIndex = 51
        Me.PicPois.TabStop = False
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.cmdDraw)
        Me.Frame4.Controls.Add(Me.Checkmap)
        Me.Frame4.Controls.Add(Me.Optall)
        Me.Frame4.Controls.Add(Me.Optactual)
        Me.Frame4.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Frame4.Location = New System.Drawing.Point(563, 16)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(155, 90)
        Me.Frame4.TabIndex = 45
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Draw options"
        '
        'cmdDraw
        '
        Me.cmdDraw.AutoSize = True
        Me.cmdDraw.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDraw.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDraw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDraw.Location = New System.Drawing.Point(85, 52)
        Me.cmdDraw.Name = "cmdDraw"
        Me.cmdDraw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDraw.Size = New System.Drawing.Size(52, 27)
        Me.cmdDraw.TabIndex = 21
        Me.cmdDraw.Text = "Draw"
        Me.cmdDraw.UseVisualStyleBackColor = False
        '
        'Checkmap
        '
        Me.Checkmap.AutoSize = True
        Me.Checkmap.BackColor = System.Drawing.SystemColors.Control
        Me.Checkmap.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checkmap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checkmap.Location = New System.Drawing.Point(85, 22)
        Me.Checkmap.Name = "Checkmap"
        Me.Checkmap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checkmap.Size = New System.Drawing.Size(57, 21)
        Me.Checkmap.TabIndex = 20
        Me.Checkmap.Text = "Map"
        Me.Checkmap.UseVisualStyleBackColor = False
        '
        'Optall
        '
        Me.Optall.AutoSize = True
        Me.Optall.BackColor = System.Drawing.SystemColors.Control
        Me.Optall.Cursor = System.Windows.Forms.Cursors.Default
        Me.Optall.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Optall.Location = New System.Drawing.Point(9, 55)
        Me.Optall.Name = "Optall"
        Me.Optall.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Optall.Size = New System.Drawing.Size(44, 21)
        Me.Optall.TabIndex = 19
        Me.Optall.TabStop = True
        Me.Optall.Text = "All"
        Me.Optall.UseVisualStyleBackColor = False
        '
        'Optactual
        '
        Me.Optactual.AutoSize = True
        Me.Optactual.BackColor = System.Drawing.SystemColors.Control
        Me.Optactual.Cursor = System.Windows.Forms.Cursors.Default
        Me.Optactual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Optactual.Location = New System.Drawing.Point(9, 22)
        Me.Optactual.Name = "Optactual"
        Me.Optactual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Optactual.Size = New System.Drawing.Size(67, 21)
        Me.Optactual.TabIndex = 18
        Me.Optactual.TabStop = True
        Me.Optactual.Text = "Active"
        Me.Optactual.UseVisualStyleBackColor = False
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(1021, 494)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(52, 25)
        Me.cmdExit.TabIndex = 23
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'CE_T0
        '
        Me.CE_T0.AcceptsReturn = True
        Me.CE_T0.BackColor = System.Drawing.SystemColors.Window
        Me.CE_T0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CE_T0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CE_T0.Location = New System.Drawing.Point(263, 301)
        Me.CE_T0.MaxLength = 0
        Me.CE_T0.Name = "CE_T0"
        Me.CE_T0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CE_T0.Size = New System.Drawing.Size(61, 22)
        Me.CE_T0.TabIndex = 17
        Me.CE_T0.Text = "Text2"
        '
        'CE_MU
        '
        Me.CE_MU.AcceptsReturn = True
        Me.CE_MU.BackColor = System.Drawing.SystemColors.Window
        Me.CE_MU.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CE_MU.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CE_MU.Location = New System.Drawing.Point(277, 150)
        Me.CE_MU.MaxLength = 0
        Me.CE_MU.Name = "CE_MU"
        Me.CE_MU.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CE_MU.Size = New System.Drawing.Size(61, 22)
        Me.CE_MU.TabIndex = 14
        Me.CE_MU.Text = "Text2"
        '
        'CE_M0
        '
        Me.CE_M0.AcceptsReturn = True
        Me.CE_M0.BackColor = System.Drawing.SystemColors.Window
        Me.CE_M0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CE_M0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CE_M0.Location = New System.Drawing.Point(277, 112)
        Me.CE_M0.MaxLength = 0
        Me.CE_M0.Name = "CE_M0"
        Me.CE_M0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CE_M0.Size = New System.Drawing.Size(61, 22)
        Me.CE_M0.TabIndex = 13
        Me.CE_M0.Text = "Text2"
        '
        'CE_SMT
        '
        Me.CE_SMT.AcceptsReturn = True
        Me.CE_SMT.BackColor = System.Drawing.SystemColors.Window
        Me.CE_SMT.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CE_SMT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CE_SMT.Location = New System.Drawing.Point(277, 73)
        Me.CE_SMT.MaxLength = 0
        Me.CE_SMT.Name = "CE_SMT"
        Me.CE_SMT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CE_SMT.Size = New System.Drawing.Size(61, 22)
        Me.CE_SMT.TabIndex = 12
        Me.CE_SMT.Text = "Text2"
        '
        'CE_F
        '
        Me.CE_F.AcceptsReturn = True
        Me.CE_F.BackColor = System.Drawing.SystemColors.Window
        Me.CE_F.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CE_F.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CE_F.Location = New System.Drawing.Point(152, 301)
        Me.CE_F.MaxLength = 0
        Me.CE_F.Name = "CE_F"
        Me.CE_F.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CE_F.Size = New System.Drawing.Size(61, 22)
        Me.CE_F.TabIndex = 16
        Me.CE_F.Text = "Text2"
        '
        'CE_D
        '
        Me.CE_D.AcceptsReturn = True
        Me.CE_D.BackColor = System.Drawing.SystemColors.Window
        Me.CE_D.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CE_D.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CE_D.Location = New System.Drawing.Point(58, 301)
        Me.CE_D.MaxLength = 0
        Me.CE_D.Name = "CE_D"
        Me.CE_D.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CE_D.Size = New System.Drawing.Size(61, 22)
        Me.CE_D.TabIndex = 15
        Me.CE_D.Text = "Text2"
        '
        'CE_EMT
        '
        Me.CE_EMT.AcceptsReturn = True
        Me.CE_EMT.BackColor = System.Drawing.SystemColors.Window
        Me.CE_EMT.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CE_EMT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CE_EMT.Location = New System.Drawing.Point(277, 29)
        Me.CE_EMT.MaxLength = 0
        Me.CE_EMT.Name = "CE_EMT"
        Me.CE_EMT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CE_EMT.Size = New System.Drawing.Size(61, 22)
        Me.CE_EMT.TabIndex = 11
        Me.CE_EMT.Text = "Text2"
        '
        '_Label8_1
        '
        Me._Label8_1.AutoSize = True
        Me._Label8_1.BackColor = System.Drawing.Color.Transparent
        Me._Label8_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label8_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label8_1.Location = New System.Drawing.Point(135, 303)
        Me._Label8_1.Name = "_Label8_1"
        Me._Label8_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label8_1.Size = New System.Drawing.Size(16, 17)
        Me._Label8_1.TabIndex = 59
        Me._Label8_1.Text = "F"
        '
        '_Label7_1
        '
        Me._Label7_1.AutoSize = True
        Me._Label7_1.BackColor = System.Drawing.Color.Transparent
        Me._Label7_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label7_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label7_1.Location = New System.Drawing.Point(41, 303)
        Me._Label7_1.Name = "_Label7_1"
        Me._Label7_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label7_1.Size = New System.Drawing.Size(18, 17)
        Me._Label7_1.TabIndex = 58
        Me._Label7_1.Text = "D"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(229, 303)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(33, 17)
        Me.Label15.TabIndex = 57
        Me.Label15.Text = "T00"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(56, 276)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(252, 17)
        Me.Label3.TabIndex = 49
        Me.Label3.Text = "E(M|T00) = max ( M0 , D + F*LN(T00) )"
        '
        '_Label2_1
        '
        Me._Label2_1.BackColor = System.Drawing.Color.Transparent
        Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label2_1.Location = New System.Drawing.Point(6, 20)
        Me._Label2_1.Name = "_Label2_1"
        Me._Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_1.Size = New System.Drawing.Size(265, 41)
        Me._Label2_1.TabIndex = 24
        Me._Label2_1.Text = "Median value of the time between characteristic earthquakes"
        '
        '_Label4_1
        '
        Me._Label4_1.BackColor = System.Drawing.Color.Transparent
        Me._Label4_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label4_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label4_1.Location = New System.Drawing.Point(49, 232)
        Me._Label4_1.Name = "_Label4_1"
        Me._Label4_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label4_1.Size = New System.Drawing.Size(274, 42)
        Me._Label4_1.TabIndex = 25
        Me._Label4_1.Text = "T00=Time elapsed since the last occurrence of a characteristic earthquake"
        '
        '_Label6_1
        '
        Me._Label6_1.BackColor = System.Drawing.Color.Transparent
        Me._Label6_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label6_1.ForeColor = System.Drawing.Color.RoyalBlue
        Me._Label6_1.Location = New System.Drawing.Point(17, 188)
        Me._Label6_1.Name = "_Label6_1"
        Me._Label6_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label6_1.Size = New System.Drawing.Size(328, 38)
        Me._Label6_1.TabIndex = 26
        Me._Label6_1.Text = "Parameters defining the expected magnitude as a function of time."
        '
        '_Label10_1
        '
        Me._Label10_1.BackColor = System.Drawing.Color.Transparent
        Me._Label10_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label10_1.Location = New System.Drawing.Point(6, 105)
        Me._Label10_1.Name = "_Label10_1"
        Me._Label10_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label10_1.Size = New System.Drawing.Size(265, 42)
        Me._Label10_1.TabIndex = 28
        Me._Label10_1.Text = "Minimum possible magnitude of a characteristic earthquake (M0)"
        '
        '_Label11_1
        '
        Me._Label11_1.BackColor = System.Drawing.Color.Transparent
        Me._Label11_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label11_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label11_1.Location = New System.Drawing.Point(6, 147)
        Me._Label11_1.Name = "_Label11_1"
        Me._Label11_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label11_1.Size = New System.Drawing.Size(240, 40)
        Me._Label11_1.TabIndex = 29
        Me._Label11_1.Text = "Maximum magnitude of the characteristic earthquake to be used in the integration " & _
            "process"
        '
        '_Line2_1
        '
        Me._Line2_1.BackColor = System.Drawing.SystemColors.WindowText
        Me._Line2_1.Location = New System.Drawing.Point(28, 224)
        Me._Line2_1.Name = "_Line2_1"
        Me._Line2_1.Size = New System.Drawing.Size(316, 1)
        Me._Line2_1.TabIndex = 60
        '
        '_Label9_1
        '
        Me._Label9_1.BackColor = System.Drawing.Color.Transparent
        Me._Label9_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label9_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label9_1.Location = New System.Drawing.Point(6, 61)
        Me._Label9_1.Name = "_Label9_1"
        Me._Label9_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label9_1.Size = New System.Drawing.Size(265, 44)
        Me._Label9_1.TabIndex = 27
        Me._Label9_1.Text = "Standard deviation of the magnitude of the characteristic earthquakes"
        '
        'GR_M0
        '
        Me.GR_M0.AcceptsReturn = True
        Me.GR_M0.BackColor = System.Drawing.SystemColors.Window
        Me.GR_M0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GR_M0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GR_M0.Location = New System.Drawing.Point(266, 18)
        Me.GR_M0.MaxLength = 0
        Me.GR_M0.Name = "GR_M0"
        Me.GR_M0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GR_M0.Size = New System.Drawing.Size(61, 22)
        Me.GR_M0.TabIndex = 10
        Me.GR_M0.Text = "Text1"
        '
        'GR_DMU
        '
        Me.GR_DMU.AcceptsReturn = True
        Me.GR_DMU.BackColor = System.Drawing.SystemColors.Window
        Me.GR_DMU.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GR_DMU.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GR_DMU.Location = New System.Drawing.Point(266, 278)
        Me.GR_DMU.MaxLength = 0
        Me.GR_DMU.Name = "GR_DMU"
        Me.GR_DMU.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GR_DMU.Size = New System.Drawing.Size(61, 22)
        Me.GR_DMU.TabIndex = 8
        Me.GR_DMU.Text = "Text1"
        '
        'GR_EMU
        '
        Me.GR_EMU.AcceptsReturn = True
        Me.GR_EMU.BackColor = System.Drawing.SystemColors.Window
        Me.GR_EMU.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GR_EMU.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GR_EMU.Location = New System.Drawing.Point(266, 241)
        Me.GR_EMU.MaxLength = 0
        Me.GR_EMU.Name = "GR_EMU"
        Me.GR_EMU.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GR_EMU.Size = New System.Drawing.Size(61, 22)
        Me.GR_EMU.TabIndex = 7
        Me.GR_EMU.Text = "Text1"
        '
        'GR_CB
        '
        Me.GR_CB.AcceptsReturn = True
        Me.GR_CB.BackColor = System.Drawing.SystemColors.Window
        Me.GR_CB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GR_CB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GR_CB.Location = New System.Drawing.Point(266, 152)
        Me.GR_CB.MaxLength = 0
        Me.GR_CB.Name = "GR_CB"
        Me.GR_CB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GR_CB.Size = New System.Drawing.Size(61, 22)
        Me.GR_CB.TabIndex = 6
        Me.GR_CB.Text = "Text1"
        '
        'GR_EB
        '
        Me.GR_EB.AcceptsReturn = True
        Me.GR_EB.BackColor = System.Drawing.SystemColors.Window
        Me.GR_EB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GR_EB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GR_EB.Location = New System.Drawing.Point(266, 105)
        Me.GR_EB.MaxLength = 0
        Me.GR_EB.Name = "GR_EB"
        Me.GR_EB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GR_EB.Size = New System.Drawing.Size(61, 22)
        Me.GR_EB.TabIndex = 5
        Me.GR_EB.Text = "Text1"
        '
        'GR_L0
        '
        Me.GR_L0.AcceptsReturn = True
        Me.GR_L0.BackColor = System.Drawing.SystemColors.Window
        Me.GR_L0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GR_L0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GR_L0.Location = New System.Drawing.Point(266, 58)
        Me.GR_L0.MaxLength = 0
        Me.GR_L0.Name = "GR_L0"
        Me.GR_L0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GR_L0.Size = New System.Drawing.Size(61, 22)
        Me.GR_L0.TabIndex = 4
        Me.GR_L0.Text = "Text1"
        '
        'NP_Description
        '
        Me.NP_Description.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NP_Description.Location = New System.Drawing.Point(19, 101)
        Me.NP_Description.Name = "NP_Description"
        Me.NP_Description.Size = New System.Drawing.Size(319, 134)
        Me.NP_Description.TabIndex = 38
        Me.NP_Description.Text = "Label5"
        '
        'lbllat
        '
        Me.lbllat.AutoSize = True
        Me.lbllat.BackColor = System.Drawing.SystemColors.Control
        Me.lbllat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbllat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbllat.Location = New System.Drawing.Point(581, 118)
        Me.lbllat.Name = "lbllat"
        Me.lbllat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbllat.Size = New System.Drawing.Size(59, 17)
        Me.lbllat.TabIndex = 55
        Me.lbllat.Text = "Latitude"
        '
        'lbllong
        '
        Me.lbllong.AutoSize = True
        Me.lbllong.BackColor = System.Drawing.SystemColors.Control
        Me.lbllong.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbllong.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbllong.Location = New System.Drawing.Point(394, 118)
        Me.lbllong.Name = "lbllong"
        Me.lbllong.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbllong.Size = New System.Drawing.Size(71, 17)
        Me.lbllong.TabIndex = 54
        Me.lbllong.Text = "Longitude"
        '
        'lblym
        '
        Me.lblym.BackColor = System.Drawing.SystemColors.Control
        Me.lblym.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblym.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblym.Location = New System.Drawing.Point(650, 118)
        Me.lblym.Name = "lblym"
        Me.lblym.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblym.Size = New System.Drawing.Size(61, 17)
        Me.lblym.TabIndex = 53
        '
        'lblxm
        '
        Me.lblxm.BackColor = System.Drawing.SystemColors.Control
        Me.lblxm.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblxm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblxm.Location = New System.Drawing.Point(480, 118)
        Me.lblxm.Name = "lblxm"
        Me.lblxm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblxm.Size = New System.Drawing.Size(52, 17)
        Me.lblxm.TabIndex = 52
        '
        'Txtname
        '
        Me.Txtname.BackColor = System.Drawing.SystemColors.Info
        Me.Txtname.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Txtname.Cursor = System.Windows.Forms.Cursors.Default
        Me.Txtname.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Txtname.Location = New System.Drawing.Point(94, 55)
        Me.Txtname.Name = "Txtname"
        Me.Txtname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtname.Size = New System.Drawing.Size(413, 17)
        Me.Txtname.TabIndex = 44
        '
        'Txtregactiva
        '
        Me.Txtregactiva.BackColor = System.Drawing.SystemColors.Info
        Me.Txtregactiva.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Txtregactiva.Cursor = System.Windows.Forms.Cursors.Default
        Me.Txtregactiva.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Txtregactiva.Location = New System.Drawing.Point(123, 16)
        Me.Txtregactiva.Name = "Txtregactiva"
        Me.Txtregactiva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtregactiva.Size = New System.Drawing.Size(35, 17)
        Me.Txtregactiva.TabIndex = 43
        Me.Txtregactiva.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbltotal
        '
        Me.lbltotal.BackColor = System.Drawing.SystemColors.Info
        Me.lbltotal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbltotal.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltotal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbltotal.Location = New System.Drawing.Point(377, 16)
        Me.lbltotal.Name = "lbltotal"
        Me.lbltotal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltotal.Size = New System.Drawing.Size(35, 17)
        Me.lbltotal.TabIndex = 42
        Me.lbltotal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label14.Location = New System.Drawing.Point(418, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(89, 17)
        Me.Label14.TabIndex = 41
        Me.Label14.Text = "total sources"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label13.Location = New System.Drawing.Point(351, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(20, 17)
        Me.Label13.TabIndex = 40
        Me.Label13.Text = "of"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label12.Location = New System.Drawing.Point(17, 55)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(78, 17)
        Me.Label12.TabIndex = 39
        Me.Label12.Text = "Source name"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(17, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(105, 17)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "Source number"
        '
        'tbcProceso
        '
        Me.tbcProceso.Controls.Add(Me.ModifiedGR)
        Me.tbcProceso.Controls.Add(Me.CharacteristicEarthquake)
        Me.tbcProceso.Controls.Add(Me.GeneralizedNP)
        Me.tbcProceso.Controls.Add(Me.GriddedSeismicity)
        Me.tbcProceso.Controls.Add(Me.GeneralizedPoisson)
        Me.tbcProceso.Location = New System.Drawing.Point(19, 118)
        Me.tbcProceso.Multiline = True
        Me.tbcProceso.Name = "tbcProceso"
        Me.tbcProceso.SelectedIndex = 0
        Me.tbcProceso.Size = New System.Drawing.Size(365, 400)
        Me.tbcProceso.TabIndex = 57
        '
        'ModifiedGR
        '
        Me.ModifiedGR.BackColor = System.Drawing.Color.Transparent
        Me.ModifiedGR.Controls.Add(Label2)
        Me.ModifiedGR.Controls.Add(_Label17_1)
        Me.ModifiedGR.Controls.Add(_Label11_0)
        Me.ModifiedGR.Controls.Add(Me.GR_M0)
        Me.ModifiedGR.Controls.Add(_Label9_0)
        Me.ModifiedGR.Controls.Add(Me.GR_DMU)
        Me.ModifiedGR.Controls.Add(_Label8_0)
        Me.ModifiedGR.Controls.Add(Me.GR_EMU)
        Me.ModifiedGR.Controls.Add(_Label6_0)
        Me.ModifiedGR.Controls.Add(Me.GR_CB)
        Me.ModifiedGR.Controls.Add(_Label16_1)
        Me.ModifiedGR.Controls.Add(Me.GR_EB)
        Me.ModifiedGR.Controls.Add(Me.GR_L0)
        Me.ModifiedGR.Location = New System.Drawing.Point(4, 46)
        Me.ModifiedGR.Name = "ModifiedGR"
        Me.ModifiedGR.Padding = New System.Windows.Forms.Padding(3)
        Me.ModifiedGR.Size = New System.Drawing.Size(357, 350)
        Me.ModifiedGR.TabIndex = 0
        Me.ModifiedGR.Text = "G-R"
        '
        'CharacteristicEarthquake
        '
        Me.CharacteristicEarthquake.Controls.Add(Me.CE_T0)
        Me.CharacteristicEarthquake.Controls.Add(Me._Label2_1)
        Me.CharacteristicEarthquake.Controls.Add(Me.CE_MU)
        Me.CharacteristicEarthquake.Controls.Add(Me._Label9_1)
        Me.CharacteristicEarthquake.Controls.Add(Me.CE_M0)
        Me.CharacteristicEarthquake.Controls.Add(Me._Line2_1)
        Me.CharacteristicEarthquake.Controls.Add(Me.CE_SMT)
        Me.CharacteristicEarthquake.Controls.Add(Me._Label11_1)
        Me.CharacteristicEarthquake.Controls.Add(Me.CE_F)
        Me.CharacteristicEarthquake.Controls.Add(Me._Label10_1)
        Me.CharacteristicEarthquake.Controls.Add(Me.CE_D)
        Me.CharacteristicEarthquake.Controls.Add(Me._Label6_1)
        Me.CharacteristicEarthquake.Controls.Add(Me.CE_EMT)
        Me.CharacteristicEarthquake.Controls.Add(Me._Label4_1)
        Me.CharacteristicEarthquake.Controls.Add(Me._Label8_1)
        Me.CharacteristicEarthquake.Controls.Add(Me.Label3)
        Me.CharacteristicEarthquake.Controls.Add(Me._Label7_1)
        Me.CharacteristicEarthquake.Controls.Add(Me.Label15)
        Me.CharacteristicEarthquake.Location = New System.Drawing.Point(4, 25)
        Me.CharacteristicEarthquake.Name = "CharacteristicEarthquake"
        Me.CharacteristicEarthquake.Padding = New System.Windows.Forms.Padding(3)
        Me.CharacteristicEarthquake.Size = New System.Drawing.Size(357, 371)
        Me.CharacteristicEarthquake.TabIndex = 1
        Me.CharacteristicEarthquake.Text = "Characteristic"
        Me.CharacteristicEarthquake.UseVisualStyleBackColor = True
        '
        'GeneralizedNP
        '
        Me.GeneralizedNP.Controls.Add(Me.btnNP_FileName)
        Me.GeneralizedNP.Controls.Add(Me.NP_FileName)
        Me.GeneralizedNP.Controls.Add(Me.NP_Description)
        Me.GeneralizedNP.Controls.Add(Label20)
        Me.GeneralizedNP.Location = New System.Drawing.Point(4, 25)
        Me.GeneralizedNP.Name = "GeneralizedNP"
        Me.GeneralizedNP.Size = New System.Drawing.Size(357, 371)
        Me.GeneralizedNP.TabIndex = 2
        Me.GeneralizedNP.Text = "Non-Poisson"
        Me.GeneralizedNP.UseVisualStyleBackColor = True
        '
        'NP_FileName
        '
        Me.NP_FileName.BackColor = System.Drawing.SystemColors.Info
        Me.NP_FileName.Location = New System.Drawing.Point(19, 61)
        Me.NP_FileName.Name = "NP_FileName"
        Me.NP_FileName.Size = New System.Drawing.Size(289, 22)
        Me.NP_FileName.TabIndex = 39
        '
        'GriddedSeismicity
        '
        Me.GriddedSeismicity.Controls.Add(Me.btnGSMUPath)
        Me.GriddedSeismicity.Controls.Add(Me.GS_MUPath)
        Me.GriddedSeismicity.Controls.Add(Label8)
        Me.GriddedSeismicity.Controls.Add(Me.btnGSEBPath)
        Me.GriddedSeismicity.Controls.Add(Me.GS_EBPath)
        Me.GriddedSeismicity.Controls.Add(Label7)
        Me.GriddedSeismicity.Controls.Add(Me.btnGSL0Path)
        Me.GriddedSeismicity.Controls.Add(Me.GS_L0Path)
        Me.GriddedSeismicity.Controls.Add(Me.GS_M0)
        Me.GriddedSeismicity.Controls.Add(Label11)
        Me.GriddedSeismicity.Controls.Add(lblLoGrid)
        Me.GriddedSeismicity.Location = New System.Drawing.Point(4, 46)
        Me.GriddedSeismicity.Name = "GriddedSeismicity"
        Me.GriddedSeismicity.Padding = New System.Windows.Forms.Padding(3)
        Me.GriddedSeismicity.Size = New System.Drawing.Size(357, 350)
        Me.GriddedSeismicity.TabIndex = 3
        Me.GriddedSeismicity.Text = "Gridded"
        Me.GriddedSeismicity.UseVisualStyleBackColor = True
        '
        'GS_MUPath
        '
        Me.GS_MUPath.BackColor = System.Drawing.SystemColors.Info
        Me.GS_MUPath.Location = New System.Drawing.Point(32, 208)
        Me.GS_MUPath.Name = "GS_MUPath"
        Me.GS_MUPath.Size = New System.Drawing.Size(262, 22)
        Me.GS_MUPath.TabIndex = 53
        '
        'GS_EBPath
        '
        Me.GS_EBPath.BackColor = System.Drawing.SystemColors.Info
        Me.GS_EBPath.Location = New System.Drawing.Point(32, 154)
        Me.GS_EBPath.Name = "GS_EBPath"
        Me.GS_EBPath.Size = New System.Drawing.Size(262, 22)
        Me.GS_EBPath.TabIndex = 50
        '
        'GS_L0Path
        '
        Me.GS_L0Path.BackColor = System.Drawing.SystemColors.Info
        Me.GS_L0Path.Location = New System.Drawing.Point(32, 98)
        Me.GS_L0Path.Name = "GS_L0Path"
        Me.GS_L0Path.Size = New System.Drawing.Size(262, 22)
        Me.GS_L0Path.TabIndex = 47
        '
        'GS_M0
        '
        Me.GS_M0.AcceptsReturn = True
        Me.GS_M0.BackColor = System.Drawing.SystemColors.Info
        Me.GS_M0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GS_M0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GS_M0.Location = New System.Drawing.Point(262, 31)
        Me.GS_M0.MaxLength = 0
        Me.GS_M0.Name = "GS_M0"
        Me.GS_M0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GS_M0.Size = New System.Drawing.Size(61, 22)
        Me.GS_M0.TabIndex = 10
        '
        'GeneralizedPoisson
        '
        Me.GeneralizedPoisson.Controls.Add(Me.btnGPFileName)
        Me.GeneralizedPoisson.Controls.Add(Me.GP_FileName)
        Me.GeneralizedPoisson.Controls.Add(Me.GP_Description)
        Me.GeneralizedPoisson.Controls.Add(Label5)
        Me.GeneralizedPoisson.Location = New System.Drawing.Point(4, 46)
        Me.GeneralizedPoisson.Name = "GeneralizedPoisson"
        Me.GeneralizedPoisson.Size = New System.Drawing.Size(357, 350)
        Me.GeneralizedPoisson.TabIndex = 4
        Me.GeneralizedPoisson.Text = "Generalized Poisson"
        Me.GeneralizedPoisson.UseVisualStyleBackColor = True
        '
        'GP_FileName
        '
        Me.GP_FileName.BackColor = System.Drawing.SystemColors.Info
        Me.GP_FileName.Location = New System.Drawing.Point(14, 80)
        Me.GP_FileName.Name = "GP_FileName"
        Me.GP_FileName.Size = New System.Drawing.Size(289, 22)
        Me.GP_FileName.TabIndex = 43
        '
        'GP_Description
        '
        Me.GP_Description.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GP_Description.Location = New System.Drawing.Point(26, 126)
        Me.GP_Description.Name = "GP_Description"
        Me.GP_Description.Size = New System.Drawing.Size(305, 134)
        Me.GP_Description.TabIndex = 41
        Me.GP_Description.Text = "Label5"
        '
        'Dial1
        '
        Me.Dial1.FileName = "OpenFileDialog1"
        '
        'Button1
        '
        Me.Button1.AutoSize = True
        Me.Button1.Location = New System.Drawing.Point(388, 491)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(170, 27)
        Me.Button1.TabIndex = 62
        Me.Button1.Text = "Compute Moment rate"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'dgMomRate
        '
        Me.dgMomRate.AllowUserToAddRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgMomRate.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgMomRate.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgMomRate.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TimeFrame, Me.MomRate, Me.SlipRate})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgMomRate.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgMomRate.Location = New System.Drawing.Point(388, 384)
        Me.dgMomRate.Name = "dgMomRate"
        Me.dgMomRate.RowHeadersVisible = False
        Me.dgMomRate.RowTemplate.Height = 24
        Me.dgMomRate.Size = New System.Drawing.Size(328, 103)
        Me.dgMomRate.TabIndex = 63
        '
        'TimeFrame
        '
        Me.TimeFrame.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.TimeFrame.HeaderText = "TFrame"
        Me.TimeFrame.Name = "TimeFrame"
        Me.TimeFrame.ReadOnly = True
        Me.TimeFrame.Width = 83
        '
        'MomRate
        '
        Me.MomRate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.MomRate.FillWeight = 50.0!
        Me.MomRate.HeaderText = "M rate (dyne cm/yr)"
        Me.MomRate.Name = "MomRate"
        Me.MomRate.ReadOnly = True
        '
        'SlipRate
        '
        Me.SlipRate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.SlipRate.FillWeight = 50.0!
        Me.SlipRate.HeaderText = "S rate (mm/yr)"
        Me.SlipRate.Name = "SlipRate"
        Me.SlipRate.ReadOnly = True
        '
        'btnChange
        '
        Me.btnChange.AutoSize = True
        Me.btnChange.Location = New System.Drawing.Point(123, 83)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(167, 27)
        Me.btnChange.TabIndex = 64
        Me.btnChange.Text = "Change seismicity class"
        Me.btnChange.UseVisualStyleBackColor = True
        '
        'picImage
        '
        Me.picImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picImage.Location = New System.Drawing.Point(728, 141)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(345, 345)
        Me.picImage.TabIndex = 65
        Me.picImage.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(817, 113)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(166, 17)
        Me.Label4.TabIndex = 66
        Me.Label4.Text = "Seismicity representation"
        '
        'FrmPeligroBindingSource
        '
        Me.FrmPeligroBindingSource.DataSource = GetType(CRISIS2012.frmPeligro)
        '
        'frmDS
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1081, 531)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.picImage)
        Me.Controls.Add(Me.btnChange)
        Me.Controls.Add(Me.dgMomRate)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.tbcProceso)
        Me.Controls.Add(Me.vSCROLL1)
        Me.Controls.Add(Me.PicPois)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.lbllat)
        Me.Controls.Add(Me.lbllong)
        Me.Controls.Add(Me.lblym)
        Me.Controls.Add(Me.lblxm)
        Me.Controls.Add(Me.Txtname)
        Me.Controls.Add(Me.Txtregactiva)
        Me.Controls.Add(Me.lbltotal)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(79, 33)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDS"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SEISMICITY                                                               " & _
            "                                                                   CRISIS 98.1"
        CType(Me.PicPois, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.tbcProceso.ResumeLayout(False)
        Me.ModifiedGR.ResumeLayout(False)
        Me.ModifiedGR.PerformLayout()
        Me.CharacteristicEarthquake.ResumeLayout(False)
        Me.CharacteristicEarthquake.PerformLayout()
        Me.GeneralizedNP.ResumeLayout(False)
        Me.GeneralizedNP.PerformLayout()
        Me.GriddedSeismicity.ResumeLayout(False)
        Me.GriddedSeismicity.PerformLayout()
        Me.GeneralizedPoisson.ResumeLayout(False)
        Me.GeneralizedPoisson.PerformLayout()
        CType(Me.dgMomRate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FrmPeligroBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
