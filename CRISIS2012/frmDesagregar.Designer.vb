<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDesagregar
    Inherits System.Windows.Forms.Form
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
	Public WithEvents txtInt As System.Windows.Forms.TextBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents cmdExit As System.Windows.Forms.Button
	Public WithEvents picGra As System.Windows.Forms.PictureBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents txtCiudad As System.Windows.Forms.TextBox
	Public WithEvents txtY As System.Windows.Forms.TextBox
	Public WithEvents txtX As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents frameSite As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Label8 As System.Windows.Forms.Label
        Dim Label7 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim Label11 As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label9 As System.Windows.Forms.Label
        Dim Label10 As System.Windows.Forms.Label
        Dim Label12 As System.Windows.Forms.Label
        Dim Label13 As System.Windows.Forms.Label
        Dim Label14 As System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.txtRP = New System.Windows.Forms.TextBox
        Me.optRP = New System.Windows.Forms.RadioButton
        Me.optIntensity = New System.Windows.Forms.RadioButton
        Me.txtInt = New System.Windows.Forms.TextBox
        Me.picGra = New System.Windows.Forms.PictureBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.txtEps = New System.Windows.Forms.TextBox
        Me.ComboTimeFrames = New System.Windows.Forms.ComboBox
        Me.ComboPeriodos = New System.Windows.Forms.ComboBox
        Me.picMap = New System.Windows.Forms.PictureBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.frameSite = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCiudad = New System.Windows.Forms.TextBox
        Me.txtY = New System.Windows.Forms.TextBox
        Me.txtX = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.grpMap = New System.Windows.Forms.GroupBox
        Me.chkSources = New System.Windows.Forms.CheckBox
        Me.chkCities = New System.Windows.Forms.CheckBox
        Me.chkMap = New System.Windows.Forms.CheckBox
        Me.lblYmax = New System.Windows.Forms.Label
        Me.lblYmin = New System.Windows.Forms.Label
        Me.lblXmin = New System.Windows.Forms.Label
        Me.lblXmax = New System.Windows.Forms.Label
        Me.lblMensaje = New System.Windows.Forms.Label
        Me.DialSave = New System.Windows.Forms.SaveFileDialog
        Me.hlp = New System.Windows.Forms.HelpProvider
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.grpMalla = New System.Windows.Forms.GroupBox
        Me.txtRmax = New System.Windows.Forms.TextBox
        Me.txtRmin = New System.Windows.Forms.TextBox
        Me.txtMmax = New System.Windows.Forms.TextBox
        Me.txtMmin = New System.Windows.Forms.TextBox
        Me.NumDist = New System.Windows.Forms.NumericUpDown
        Me.NumMag = New System.Windows.Forms.NumericUpDown
        Me.picScale = New System.Windows.Forms.PictureBox
        Me.chkAutoScale = New System.Windows.Forms.CheckBox
        Me.txtPmin = New System.Windows.Forms.TextBox
        Me.txtPmax = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.comboDistance = New System.Windows.Forms.ComboBox
        Label8 = New System.Windows.Forms.Label
        Label7 = New System.Windows.Forms.Label
        Label3 = New System.Windows.Forms.Label
        Label11 = New System.Windows.Forms.Label
        Label5 = New System.Windows.Forms.Label
        Label9 = New System.Windows.Forms.Label
        Label10 = New System.Windows.Forms.Label
        Label12 = New System.Windows.Forms.Label
        Label13 = New System.Windows.Forms.Label
        Label14 = New System.Windows.Forms.Label
        Me.Frame2.SuspendLayout()
        CType(Me.picGra, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frameSite.SuspendLayout()
        Me.grpMap.SuspendLayout()
        Me.grpMalla.SuspendLayout()
        CType(Me.NumDist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumMag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label8
        '
        Label8.AutoSize = True
        Label8.BackColor = System.Drawing.SystemColors.Control
        Label8.Cursor = System.Windows.Forms.Cursors.Default
        Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Label8.Location = New System.Drawing.Point(9, 21)
        Label8.Name = "Label8"
        Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label8.Size = New System.Drawing.Size(49, 17)
        Label8.TabIndex = 16
        Label8.Text = "Period"
        '
        'Label7
        '
        Label7.AutoSize = True
        Label7.BackColor = System.Drawing.SystemColors.Control
        Label7.Cursor = System.Windows.Forms.Cursors.Default
        Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Label7.Location = New System.Drawing.Point(9, 53)
        Label7.Name = "Label7"
        Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label7.Size = New System.Drawing.Size(48, 17)
        Label7.TabIndex = 15
        Label7.Text = "Frame"
        '
        'Label3
        '
        Label3.AutoSize = True
        Label3.BackColor = System.Drawing.SystemColors.Control
        Label3.Cursor = System.Windows.Forms.Cursors.Default
        Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Label3.Location = New System.Drawing.Point(959, 566)
        Label3.Name = "Label3"
        Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label3.Size = New System.Drawing.Size(71, 17)
        Label3.TabIndex = 31
        Label3.Text = "Longitude"
        '
        'Label11
        '
        Label11.AutoSize = True
        Label11.BackColor = System.Drawing.SystemColors.Control
        Label11.Cursor = System.Windows.Forms.Cursors.Default
        Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Label11.Location = New System.Drawing.Point(711, 350)
        Label11.Name = "Label11"
        Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label11.Size = New System.Drawing.Size(59, 17)
        Label11.TabIndex = 32
        Label11.Text = "Latitude"
        '
        'Label5
        '
        Label5.AutoSize = True
        Label5.BackColor = System.Drawing.SystemColors.Control
        Label5.Cursor = System.Windows.Forms.Cursors.Default
        Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Label5.Location = New System.Drawing.Point(11, 85)
        Label5.Name = "Label5"
        Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label5.Size = New System.Drawing.Size(53, 17)
        Label5.TabIndex = 19
        Label5.Text = "epsilon"
        '
        'Label9
        '
        Label9.AutoSize = True
        Label9.ForeColor = System.Drawing.Color.Black
        Label9.Location = New System.Drawing.Point(12, 46)
        Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.Size = New System.Drawing.Size(19, 17)
        Label9.TabIndex = 6
        Label9.Text = "M"
        '
        'Label10
        '
        Label10.AutoSize = True
        Label10.ForeColor = System.Drawing.Color.Black
        Label10.Location = New System.Drawing.Point(12, 82)
        Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label10.Name = "Label10"
        Label10.Size = New System.Drawing.Size(18, 17)
        Label10.TabIndex = 7
        Label10.Text = "R"
        '
        'Label12
        '
        Label12.AutoSize = True
        Label12.ForeColor = System.Drawing.Color.Black
        Label12.Location = New System.Drawing.Point(53, 20)
        Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label12.Name = "Label12"
        Label12.Size = New System.Drawing.Size(18, 17)
        Label12.TabIndex = 8
        Label12.Text = "N"
        '
        'Label13
        '
        Label13.AutoSize = True
        Label13.ForeColor = System.Drawing.Color.Black
        Label13.Location = New System.Drawing.Point(117, 18)
        Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label13.Name = "Label13"
        Label13.Size = New System.Drawing.Size(30, 17)
        Label13.TabIndex = 9
        Label13.Text = "Min"
        '
        'Label14
        '
        Label14.AutoSize = True
        Label14.ForeColor = System.Drawing.Color.Black
        Label14.Location = New System.Drawing.Point(180, 18)
        Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label14.Name = "Label14"
        Label14.Size = New System.Drawing.Size(33, 17)
        Label14.TabIndex = 10
        Label14.Text = "Max"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.txtRP)
        Me.Frame2.Controls.Add(Me.optRP)
        Me.Frame2.Controls.Add(Me.optIntensity)
        Me.Frame2.Controls.Add(Me.txtInt)
        Me.Frame2.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Frame2.Location = New System.Drawing.Point(477, 7)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(227, 114)
        Me.Frame2.TabIndex = 24
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Intensity/Exceedance Prob"
        Me.ToolTip1.SetToolTip(Me.Frame2, "Give the desired intensity or return period for which disaggregation will be made")
        '
        'txtRP
        '
        Me.txtRP.AcceptsReturn = True
        Me.txtRP.BackColor = System.Drawing.SystemColors.Window
        Me.txtRP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRP.Location = New System.Drawing.Point(97, 68)
        Me.txtRP.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtRP.MaxLength = 0
        Me.txtRP.Name = "txtRP"
        Me.txtRP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRP.Size = New System.Drawing.Size(116, 22)
        Me.txtRP.TabIndex = 30
        Me.txtRP.Text = "0.1"
        Me.txtRP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'optRP
        '
        Me.optRP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRP.Location = New System.Drawing.Point(9, 55)
        Me.optRP.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.optRP.Name = "optRP"
        Me.optRP.Size = New System.Drawing.Size(81, 46)
        Me.optRP.TabIndex = 29
        Me.optRP.Text = "Exc. prob"
        Me.optRP.UseVisualStyleBackColor = True
        '
        'optIntensity
        '
        Me.optIntensity.AutoSize = True
        Me.optIntensity.Checked = True
        Me.optIntensity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optIntensity.Location = New System.Drawing.Point(9, 30)
        Me.optIntensity.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.optIntensity.Name = "optIntensity"
        Me.optIntensity.Size = New System.Drawing.Size(108, 26)
        Me.optIntensity.TabIndex = 28
        Me.optIntensity.TabStop = True
        Me.optIntensity.Text = "Intensity"
        Me.optIntensity.UseVisualStyleBackColor = True
        '
        'txtInt
        '
        Me.txtInt.AcceptsReturn = True
        Me.txtInt.BackColor = System.Drawing.SystemColors.Window
        Me.txtInt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInt.Location = New System.Drawing.Point(97, 30)
        Me.txtInt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtInt.MaxLength = 0
        Me.txtInt.Name = "txtInt"
        Me.txtInt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInt.Size = New System.Drawing.Size(116, 22)
        Me.txtInt.TabIndex = 27
        Me.txtInt.Text = "100"
        Me.txtInt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'picGra
        '
        Me.picGra.BackColor = System.Drawing.SystemColors.Window
        Me.picGra.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picGra.Cursor = System.Windows.Forms.Cursors.Default
        Me.picGra.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picGra.Location = New System.Drawing.Point(12, 158)
        Me.picGra.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.picGra.Name = "picGra"
        Me.picGra.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picGra.Size = New System.Drawing.Size(590, 424)
        Me.picGra.TabIndex = 17
        Me.picGra.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picGra, "Disaggregation chart")
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txtEps)
        Me.Frame1.Controls.Add(Label5)
        Me.Frame1.Controls.Add(Me.ComboTimeFrames)
        Me.Frame1.Controls.Add(Me.ComboPeriodos)
        Me.Frame1.Controls.Add(Label8)
        Me.Frame1.Controls.Add(Label7)
        Me.Frame1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Frame1.Location = New System.Drawing.Point(292, 7)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(177, 114)
        Me.Frame1.TabIndex = 11
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Options"
        Me.ToolTip1.SetToolTip(Me.Frame1, "Select an intensity measure")
        '
        'txtEps
        '
        Me.txtEps.AcceptsReturn = True
        Me.txtEps.BackColor = System.Drawing.SystemColors.Window
        Me.txtEps.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEps.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEps.Location = New System.Drawing.Point(67, 82)
        Me.txtEps.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtEps.MaxLength = 0
        Me.txtEps.Name = "txtEps"
        Me.txtEps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEps.Size = New System.Drawing.Size(93, 22)
        Me.txtEps.TabIndex = 31
        Me.txtEps.Text = "5"
        Me.txtEps.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ComboTimeFrames
        '
        Me.ComboTimeFrames.FormattingEnabled = True
        Me.ComboTimeFrames.Location = New System.Drawing.Point(67, 48)
        Me.ComboTimeFrames.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboTimeFrames.Name = "ComboTimeFrames"
        Me.ComboTimeFrames.Size = New System.Drawing.Size(93, 24)
        Me.ComboTimeFrames.TabIndex = 18
        '
        'ComboPeriodos
        '
        Me.ComboPeriodos.FormattingEnabled = True
        Me.ComboPeriodos.Location = New System.Drawing.Point(67, 16)
        Me.ComboPeriodos.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboPeriodos.Name = "ComboPeriodos"
        Me.ComboPeriodos.Size = New System.Drawing.Size(93, 24)
        Me.ComboPeriodos.TabIndex = 17
        '
        'picMap
        '
        Me.picMap.BackColor = System.Drawing.SystemColors.Info
        Me.picMap.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picMap.Location = New System.Drawing.Point(779, 158)
        Me.picMap.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picMap.Name = "picMap"
        Me.picMap.Size = New System.Drawing.Size(432, 400)
        Me.picMap.TabIndex = 25
        Me.picMap.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picMap, "Select a site by pointing with the mouse")
        '
        'cmdSave
        '
        Me.cmdSave.AutoSize = True
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(1264, 55)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(75, 28)
        Me.cmdSave.TabIndex = 34
        Me.cmdSave.Text = "Save"
        Me.ToolTip1.SetToolTip(Me.cmdSave, "Save currently displayed chart")
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.AutoSize = True
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(1264, 17)
        Me.cmdExit.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(75, 28)
        Me.cmdExit.TabIndex = 21
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'frameSite
        '
        Me.frameSite.BackColor = System.Drawing.SystemColors.Control
        Me.frameSite.Controls.Add(Me.Label1)
        Me.frameSite.Controls.Add(Me.txtCiudad)
        Me.frameSite.Controls.Add(Me.txtY)
        Me.frameSite.Controls.Add(Me.txtX)
        Me.frameSite.Controls.Add(Me.Label4)
        Me.frameSite.Controls.Add(Me.Label2)
        Me.frameSite.ForeColor = System.Drawing.Color.RoyalBlue
        Me.frameSite.Location = New System.Drawing.Point(28, 7)
        Me.frameSite.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.frameSite.Name = "frameSite"
        Me.frameSite.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.frameSite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameSite.Size = New System.Drawing.Size(251, 114)
        Me.frameSite.TabIndex = 0
        Me.frameSite.TabStop = False
        Me.frameSite.Text = "Site location"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(11, 78)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 17)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Site"
        '
        'txtCiudad
        '
        Me.txtCiudad.AcceptsReturn = True
        Me.txtCiudad.BackColor = System.Drawing.SystemColors.Window
        Me.txtCiudad.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCiudad.Enabled = False
        Me.txtCiudad.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCiudad.Location = New System.Drawing.Point(51, 73)
        Me.txtCiudad.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtCiudad.MaxLength = 0
        Me.txtCiudad.Name = "txtCiudad"
        Me.txtCiudad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCiudad.Size = New System.Drawing.Size(189, 22)
        Me.txtCiudad.TabIndex = 30
        Me.txtCiudad.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtY
        '
        Me.txtY.AcceptsReturn = True
        Me.txtY.BackColor = System.Drawing.SystemColors.Window
        Me.txtY.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtY.Enabled = False
        Me.txtY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtY.Location = New System.Drawing.Point(139, 43)
        Me.txtY.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtY.MaxLength = 0
        Me.txtY.Name = "txtY"
        Me.txtY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtY.Size = New System.Drawing.Size(101, 22)
        Me.txtY.TabIndex = 9
        Me.txtY.Text = "Text1"
        Me.txtY.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtX
        '
        Me.txtX.AcceptsReturn = True
        Me.txtX.BackColor = System.Drawing.SystemColors.Window
        Me.txtX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtX.Enabled = False
        Me.txtX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtX.Location = New System.Drawing.Point(11, 43)
        Me.txtX.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtX.MaxLength = 0
        Me.txtX.Name = "txtX"
        Me.txtX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtX.Size = New System.Drawing.Size(101, 22)
        Me.txtX.TabIndex = 4
        Me.txtX.Text = "Text1"
        Me.txtX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(164, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(59, 17)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Latitude"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(29, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(71, 17)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Longitude"
        '
        'grpMap
        '
        Me.grpMap.Controls.Add(Me.chkSources)
        Me.grpMap.Controls.Add(Me.chkCities)
        Me.grpMap.Controls.Add(Me.chkMap)
        Me.grpMap.ForeColor = System.Drawing.Color.RoyalBlue
        Me.grpMap.Location = New System.Drawing.Point(1220, 158)
        Me.grpMap.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpMap.Name = "grpMap"
        Me.grpMap.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpMap.Size = New System.Drawing.Size(119, 142)
        Me.grpMap.TabIndex = 26
        Me.grpMap.TabStop = False
        Me.grpMap.Text = "Map options"
        '
        'chkSources
        '
        Me.chkSources.AutoSize = True
        Me.chkSources.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSources.Location = New System.Drawing.Point(15, 71)
        Me.chkSources.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkSources.Name = "chkSources"
        Me.chkSources.Size = New System.Drawing.Size(109, 26)
        Me.chkSources.TabIndex = 2
        Me.chkSources.Text = "Sources"
        Me.chkSources.UseVisualStyleBackColor = True
        '
        'chkCities
        '
        Me.chkCities.AutoSize = True
        Me.chkCities.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCities.Location = New System.Drawing.Point(15, 103)
        Me.chkCities.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkCities.Name = "chkCities"
        Me.chkCities.Size = New System.Drawing.Size(85, 26)
        Me.chkCities.TabIndex = 1
        Me.chkCities.Text = "Cities"
        Me.chkCities.UseVisualStyleBackColor = True
        '
        'chkMap
        '
        Me.chkMap.AutoSize = True
        Me.chkMap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMap.Location = New System.Drawing.Point(15, 39)
        Me.chkMap.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkMap.Name = "chkMap"
        Me.chkMap.Size = New System.Drawing.Size(76, 26)
        Me.chkMap.TabIndex = 0
        Me.chkMap.Text = "Map"
        Me.chkMap.UseVisualStyleBackColor = True
        '
        'lblYmax
        '
        Me.lblYmax.BackColor = System.Drawing.SystemColors.Control
        Me.lblYmax.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblYmax.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblYmax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblYmax.Location = New System.Drawing.Point(708, 158)
        Me.lblYmax.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblYmax.Name = "lblYmax"
        Me.lblYmax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblYmax.Size = New System.Drawing.Size(65, 21)
        Me.lblYmax.TabIndex = 27
        Me.lblYmax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblYmin
        '
        Me.lblYmin.BackColor = System.Drawing.SystemColors.Control
        Me.lblYmin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblYmin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblYmin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblYmin.Location = New System.Drawing.Point(708, 537)
        Me.lblYmin.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblYmin.Name = "lblYmin"
        Me.lblYmin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblYmin.Size = New System.Drawing.Size(65, 21)
        Me.lblYmin.TabIndex = 28
        Me.lblYmin.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblXmin
        '
        Me.lblXmin.BackColor = System.Drawing.SystemColors.Control
        Me.lblXmin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblXmin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXmin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXmin.Location = New System.Drawing.Point(779, 564)
        Me.lblXmin.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblXmin.Name = "lblXmin"
        Me.lblXmin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXmin.Size = New System.Drawing.Size(65, 21)
        Me.lblXmin.TabIndex = 29
        Me.lblXmin.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblXmax
        '
        Me.lblXmax.BackColor = System.Drawing.SystemColors.Control
        Me.lblXmax.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblXmax.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXmax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXmax.Location = New System.Drawing.Point(1145, 564)
        Me.lblXmax.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblXmax.Name = "lblXmax"
        Me.lblXmax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXmax.Size = New System.Drawing.Size(65, 21)
        Me.lblXmax.TabIndex = 30
        Me.lblXmax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMensaje
        '
        Me.lblMensaje.AutoSize = True
        Me.lblMensaje.Location = New System.Drawing.Point(95, 133)
        Me.lblMensaje.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMensaje.Name = "lblMensaje"
        Me.lblMensaje.Size = New System.Drawing.Size(51, 17)
        Me.lblMensaje.TabIndex = 33
        Me.lblMensaje.Text = "Label9"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(779, 139)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(433, 16)
        Me.ProgressBar1.TabIndex = 36
        '
        'grpMalla
        '
        Me.grpMalla.Controls.Add(Label14)
        Me.grpMalla.Controls.Add(Label13)
        Me.grpMalla.Controls.Add(Label12)
        Me.grpMalla.Controls.Add(Label10)
        Me.grpMalla.Controls.Add(Label9)
        Me.grpMalla.Controls.Add(Me.txtRmax)
        Me.grpMalla.Controls.Add(Me.txtRmin)
        Me.grpMalla.Controls.Add(Me.txtMmax)
        Me.grpMalla.Controls.Add(Me.txtMmin)
        Me.grpMalla.Controls.Add(Me.NumDist)
        Me.grpMalla.Controls.Add(Me.NumMag)
        Me.grpMalla.ForeColor = System.Drawing.Color.RoyalBlue
        Me.grpMalla.Location = New System.Drawing.Point(715, 7)
        Me.grpMalla.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpMalla.Name = "grpMalla"
        Me.grpMalla.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpMalla.Size = New System.Drawing.Size(236, 114)
        Me.grpMalla.TabIndex = 37
        Me.grpMalla.TabStop = False
        Me.grpMalla.Text = "Grid options"
        '
        'txtRmax
        '
        Me.txtRmax.Location = New System.Drawing.Point(171, 78)
        Me.txtRmax.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtRmax.Name = "txtRmax"
        Me.txtRmax.Size = New System.Drawing.Size(53, 22)
        Me.txtRmax.TabIndex = 5
        Me.txtRmax.Text = "4.00"
        '
        'txtRmin
        '
        Me.txtRmin.Location = New System.Drawing.Point(107, 78)
        Me.txtRmin.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtRmin.Name = "txtRmin"
        Me.txtRmin.Size = New System.Drawing.Size(53, 22)
        Me.txtRmin.TabIndex = 4
        Me.txtRmin.Text = "4.00"
        '
        'txtMmax
        '
        Me.txtMmax.Location = New System.Drawing.Point(171, 41)
        Me.txtMmax.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtMmax.Name = "txtMmax"
        Me.txtMmax.Size = New System.Drawing.Size(53, 22)
        Me.txtMmax.TabIndex = 3
        Me.txtMmax.Text = "8.00"
        '
        'txtMmin
        '
        Me.txtMmin.Location = New System.Drawing.Point(107, 41)
        Me.txtMmin.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtMmin.Name = "txtMmin"
        Me.txtMmin.Size = New System.Drawing.Size(53, 22)
        Me.txtMmin.TabIndex = 2
        Me.txtMmin.Text = "4.00"
        '
        'NumDist
        '
        Me.NumDist.Location = New System.Drawing.Point(41, 78)
        Me.NumDist.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.NumDist.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NumDist.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumDist.Name = "NumDist"
        Me.NumDist.Size = New System.Drawing.Size(52, 22)
        Me.NumDist.TabIndex = 1
        Me.NumDist.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'NumMag
        '
        Me.NumMag.Location = New System.Drawing.Point(41, 41)
        Me.NumMag.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.NumMag.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NumMag.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumMag.Name = "NumMag"
        Me.NumMag.Size = New System.Drawing.Size(52, 22)
        Me.NumMag.TabIndex = 0
        Me.NumMag.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'picScale
        '
        Me.picScale.Location = New System.Drawing.Point(608, 183)
        Me.picScale.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picScale.Name = "picScale"
        Me.picScale.Size = New System.Drawing.Size(91, 374)
        Me.picScale.TabIndex = 38
        Me.picScale.TabStop = False
        '
        'chkAutoScale
        '
        Me.chkAutoScale.AutoSize = True
        Me.chkAutoScale.Checked = True
        Me.chkAutoScale.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoScale.Location = New System.Drawing.Point(608, 133)
        Me.chkAutoScale.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkAutoScale.Name = "chkAutoScale"
        Me.chkAutoScale.Size = New System.Drawing.Size(92, 21)
        Me.chkAutoScale.TabIndex = 39
        Me.chkAutoScale.Text = "Autoscale"
        Me.chkAutoScale.UseVisualStyleBackColor = True
        '
        'txtPmin
        '
        Me.txtPmin.Enabled = False
        Me.txtPmin.Location = New System.Drawing.Point(608, 558)
        Me.txtPmin.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtPmin.Name = "txtPmin"
        Me.txtPmin.Size = New System.Drawing.Size(89, 22)
        Me.txtPmin.TabIndex = 40
        Me.txtPmin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPmax
        '
        Me.txtPmax.Enabled = False
        Me.txtPmax.Location = New System.Drawing.Point(608, 158)
        Me.txtPmax.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtPmax.Name = "txtPmax"
        Me.txtPmax.Size = New System.Drawing.Size(89, 22)
        Me.txtPmax.TabIndex = 41
        Me.txtPmax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.comboDistance)
        Me.GroupBox1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.GroupBox1.Location = New System.Drawing.Point(973, 7)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(236, 114)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Disaggregation distance"
        '
        'comboDistance
        '
        Me.comboDistance.FormattingEnabled = True
        Me.comboDistance.Location = New System.Drawing.Point(21, 47)
        Me.comboDistance.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.comboDistance.Name = "comboDistance"
        Me.comboDistance.Size = New System.Drawing.Size(185, 24)
        Me.comboDistance.TabIndex = 0
        '
        'frmDesagregar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1353, 604)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtPmax)
        Me.Controls.Add(Me.txtPmin)
        Me.Controls.Add(Me.chkAutoScale)
        Me.Controls.Add(Me.picScale)
        Me.Controls.Add(Me.grpMalla)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.lblMensaje)
        Me.Controls.Add(Label11)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Me.lblXmax)
        Me.Controls.Add(Me.lblXmin)
        Me.Controls.Add(Me.lblYmin)
        Me.Controls.Add(Me.lblYmax)
        Me.Controls.Add(Me.grpMap)
        Me.Controls.Add(Me.picMap)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.picGra)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.frameSite)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 29)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDesagregar"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Disaggregation Tables"
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me.picGra, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frameSite.ResumeLayout(False)
        Me.frameSite.PerformLayout()
        Me.grpMap.ResumeLayout(False)
        Me.grpMap.PerformLayout()
        Me.grpMalla.ResumeLayout(False)
        Me.grpMalla.PerformLayout()
        CType(Me.NumDist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumMag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picMap As System.Windows.Forms.PictureBox
    Friend WithEvents grpMap As System.Windows.Forms.GroupBox
    Friend WithEvents chkSources As System.Windows.Forms.CheckBox
    Friend WithEvents chkCities As System.Windows.Forms.CheckBox
    Friend WithEvents chkMap As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblYmax As System.Windows.Forms.Label
    Public WithEvents lblYmin As System.Windows.Forms.Label
    Public WithEvents lblXmin As System.Windows.Forms.Label
    Public WithEvents lblXmax As System.Windows.Forms.Label
    Friend WithEvents optRP As System.Windows.Forms.RadioButton
    Friend WithEvents optIntensity As System.Windows.Forms.RadioButton
    Public WithEvents txtRP As System.Windows.Forms.TextBox
    Friend WithEvents lblMensaje As System.Windows.Forms.Label
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents DialSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ComboTimeFrames As System.Windows.Forms.ComboBox
    Friend WithEvents ComboPeriodos As System.Windows.Forms.ComboBox
    Friend WithEvents grpMalla As System.Windows.Forms.GroupBox
    Friend WithEvents NumMag As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtRmax As System.Windows.Forms.TextBox
    Friend WithEvents txtRmin As System.Windows.Forms.TextBox
    Friend WithEvents txtMmax As System.Windows.Forms.TextBox
    Friend WithEvents txtMmin As System.Windows.Forms.TextBox
    Friend WithEvents NumDist As System.Windows.Forms.NumericUpDown
    Friend WithEvents picScale As System.Windows.Forms.PictureBox
    Friend WithEvents chkAutoScale As System.Windows.Forms.CheckBox
    Friend WithEvents txtPmin As System.Windows.Forms.TextBox
    Friend WithEvents txtPmax As System.Windows.Forms.TextBox
    Public WithEvents txtEps As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents comboDistance As System.Windows.Forms.ComboBox
#End Region
End Class
