Partial Class frmGeom
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Label2 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Optselection = New System.Windows.Forms.RadioButton
        Me.Optrange = New System.Windows.Forms.RadioButton
        Me.Optregactiva = New System.Windows.Forms.RadioButton
        Me.TxtNRF = New System.Windows.Forms.TextBox
        Me.TxtNRI = New System.Windows.Forms.TextBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Checkcity = New System.Windows.Forms.CheckBox
        Me.Checkmap = New System.Windows.Forms.CheckBox
        Me.Checkgrid = New System.Windows.Forms.CheckBox
        Me.checkTrian = New System.Windows.Forms.CheckBox
        Me.Combonom = New System.Windows.Forms.ComboBox
        Me.chkViva = New System.Windows.Forms.CheckBox
        Me.cmdDel = New System.Windows.Forms.Button
        Me.cmdRename = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.btnAddSource = New System.Windows.Forms.Button
        Me.comboSourceTypes = New System.Windows.Forms.ComboBox
        Me.btnActivas = New System.Windows.Forms.Button
        Me.Pichy = New System.Windows.Forms.PictureBox
        Me.Picactual = New System.Windows.Forms.PictureBox
        Me.Pichx = New System.Windows.Forms.PictureBox
        Me.GA_Vertex = New System.Windows.Forms.DataGridView
        Me.GL_Vertex = New System.Windows.Forms.DataGridView
        Me.GAP_Vertex = New System.Windows.Forms.DataGridView
        Me.txtNV = New System.Windows.Forms.Label
        Me.btnAreaChoose = New System.Windows.Forms.Button
        Me.GA_K2 = New System.Windows.Forms.TextBox
        Me.GA_K1 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.btnLineChoose = New System.Windows.Forms.Button
        Me.GL_K2 = New System.Windows.Forms.TextBox
        Me.GL_K1 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.btnSSGChoose = New System.Windows.Forms.Button
        Me.SS_K2 = New System.Windows.Forms.TextBox
        Me.SS_K1 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.btnGridChoose = New System.Windows.Forms.Button
        Me.GG_K2 = New System.Windows.Forms.TextBox
        Me.GG_K1 = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Rangeframe = New System.Windows.Forms.GroupBox
        Me.Newdraw = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.TxtNreg = New System.Windows.Forms.Label
        Me.Txtregactiva = New System.Windows.Forms.Label
        Me.mnuEditar = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InsertRow = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteRow = New System.Windows.Forms.ToolStripMenuItem
        Me.tabPlanes = New System.Windows.Forms.TabControl
        Me.tpLonLat = New System.Windows.Forms.TabPage
        Me.Txtxs = New System.Windows.Forms.Label
        Me.Txtxi = New System.Windows.Forms.Label
        Me.txtyi = New System.Windows.Forms.Label
        Me.txtys = New System.Windows.Forms.Label
        Me.PicFuente = New System.Windows.Forms.PictureBox
        Me.tpSeveral = New System.Windows.Forms.TabPage
        Me.Picglobal = New System.Windows.Forms.PictureBox
        Me.hlp = New System.Windows.Forms.HelpProvider
        Me.Dial1 = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.TabGeometry = New System.Windows.Forms.TabControl
        Me.Area = New System.Windows.Forms.TabPage
        Me.lbl28 = New System.Windows.Forms.Label
        Me.GA_Behavior = New System.Windows.Forms.ComboBox
        Me.Line = New System.Windows.Forms.TabPage
        Me.GL_BreaksAlways = New System.Windows.Forms.CheckBox
        Me.SSG = New System.Windows.Forms.TabPage
        Me.Label26 = New System.Windows.Forms.Label
        Me.SS_Description = New System.Windows.Forms.Label
        Me.SS_FileName = New System.Windows.Forms.TextBox
        Me.Grid = New System.Windows.Forms.TabPage
        Me.btnDelGridZ = New System.Windows.Forms.Button
        Me.Label30 = New System.Windows.Forms.Label
        Me.GG_AnglePathZ = New System.Windows.Forms.TextBox
        Me.btnDelGridY = New System.Windows.Forms.Button
        Me.Label29 = New System.Windows.Forms.Label
        Me.GG_AnglePathY = New System.Windows.Forms.TextBox
        Me.GG_Ymin = New System.Windows.Forms.TextBox
        Me.btnDelGridX = New System.Windows.Forms.Button
        Me.GG_Xmin = New System.Windows.Forms.TextBox
        Me.GG_Ymax = New System.Windows.Forms.TextBox
        Me.GG_Xmax = New System.Windows.Forms.TextBox
        Me.GG_Ny = New System.Windows.Forms.TextBox
        Me.btnDelShape = New System.Windows.Forms.Button
        Me.GG_Nx = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.GG_Depth = New System.Windows.Forms.TextBox
        Me.GG_ShapeFile = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.GG_AnglePathX = New System.Windows.Forms.TextBox
        Me.AreaPlanes = New System.Windows.Forms.TabPage
        Me.GAP_Nz = New System.Windows.Forms.TextBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.GAP_Ny = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.GAP_Nx = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.btnGAPChoose = New System.Windows.Forms.Button
        Me.GAP_K2 = New System.Windows.Forms.TextBox
        Me.GAP_K1 = New System.Windows.Forms.TextBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.lblCiudad = New System.Windows.Forms.Label
        Me.chkEventSet = New System.Windows.Forms.CheckBox
        Me.Area_Long = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Area_Lat = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Area_Prof = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Line_Long = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Line_Lat = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Line_Depth = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Dim Label8 As System.Windows.Forms.Label
        Dim Label1 As System.Windows.Forms.Label
        Dim lblpgx As System.Windows.Forms.Label
        Dim lblpax As System.Windows.Forms.Label
        Dim lblyt As System.Windows.Forms.Label
        Dim lblxt As System.Windows.Forms.Label
        Dim lblzp2t As System.Windows.Forms.Label
        Dim lblzp1t As System.Windows.Forms.Label
        Dim lblpgy As System.Windows.Forms.Label
        Dim lblpay As System.Windows.Forms.Label
        Dim lblend As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim lblstart As System.Windows.Forms.Label
        Dim Label4 As System.Windows.Forms.Label
        Dim Label16 As System.Windows.Forms.Label
        Dim Label17 As System.Windows.Forms.Label
        Dim Label18 As System.Windows.Forms.Label
        Dim Label19 As System.Windows.Forms.Label
        Dim Label20 As System.Windows.Forms.Label
        Dim Label21 As System.Windows.Forms.Label
        Label8 = New System.Windows.Forms.Label
        Label1 = New System.Windows.Forms.Label
        lblpgx = New System.Windows.Forms.Label
        lblpax = New System.Windows.Forms.Label
        lblyt = New System.Windows.Forms.Label
        lblxt = New System.Windows.Forms.Label
        lblzp2t = New System.Windows.Forms.Label
        lblzp1t = New System.Windows.Forms.Label
        lblpgy = New System.Windows.Forms.Label
        lblpay = New System.Windows.Forms.Label
        lblend = New System.Windows.Forms.Label
        Label5 = New System.Windows.Forms.Label
        Label3 = New System.Windows.Forms.Label
        lblstart = New System.Windows.Forms.Label
        Label4 = New System.Windows.Forms.Label
        Label16 = New System.Windows.Forms.Label
        Label17 = New System.Windows.Forms.Label
        Label18 = New System.Windows.Forms.Label
        Label19 = New System.Windows.Forms.Label
        Label20 = New System.Windows.Forms.Label
        Label21 = New System.Windows.Forms.Label
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.Pichy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picactual, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pichx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GA_Vertex, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GL_Vertex, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GAP_Vertex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Rangeframe.SuspendLayout()
        Me.mnuEditar.SuspendLayout()
        Me.tabPlanes.SuspendLayout()
        Me.tpLonLat.SuspendLayout()
        CType(Me.PicFuente, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSeveral.SuspendLayout()
        CType(Me.Picglobal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabGeometry.SuspendLayout()
        Me.Area.SuspendLayout()
        Me.Line.SuspendLayout()
        Me.SSG.SuspendLayout()
        Me.Grid.SuspendLayout()
        Me.AreaPlanes.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label8
        '
        Label8.AutoSize = True
        Label8.BackColor = System.Drawing.Color.Transparent
        Label8.Cursor = System.Windows.Forms.Cursors.Default
        Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Label8.Location = New System.Drawing.Point(309, 438)
        Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Label8.Name = "Label8"
        Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label8.Size = New System.Drawing.Size(54, 13)
        Label8.TabIndex = 71
        Label8.Text = "Longitude"
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.BackColor = System.Drawing.Color.Transparent
        Label1.Cursor = System.Windows.Forms.Cursors.Default
        Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Label1.Location = New System.Drawing.Point(9, 198)
        Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Label1.Name = "Label1"
        Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label1.Size = New System.Drawing.Size(45, 13)
        Label1.TabIndex = 72
        Label1.Text = "Latitude"
        '
        'lblpgx
        '
        lblpgx.AutoSize = True
        lblpgx.BackColor = System.Drawing.Color.Transparent
        lblpgx.Cursor = System.Windows.Forms.Cursors.Default
        lblpgx.ForeColor = System.Drawing.SystemColors.WindowText
        lblpgx.Location = New System.Drawing.Point(133, 4)
        lblpgx.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        lblpgx.Name = "lblpgx"
        lblpgx.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblpgx.Size = New System.Drawing.Size(64, 13)
        lblpgx.TabIndex = 70
        lblpgx.Text = "Longitude(°)"
        '
        'lblpax
        '
        lblpax.AutoSize = True
        lblpax.BackColor = System.Drawing.Color.Transparent
        lblpax.Cursor = System.Windows.Forms.Cursors.Default
        lblpax.ForeColor = System.Drawing.SystemColors.WindowText
        lblpax.Location = New System.Drawing.Point(131, 430)
        lblpax.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        lblpax.Name = "lblpax"
        lblpax.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblpax.Size = New System.Drawing.Size(67, 13)
        lblpax.TabIndex = 69
        lblpax.Text = "Longitude (°)"
        '
        'lblyt
        '
        lblyt.AutoSize = True
        lblyt.BackColor = System.Drawing.Color.Transparent
        lblyt.Cursor = System.Windows.Forms.Cursors.Default
        lblyt.ForeColor = System.Drawing.SystemColors.ControlText
        lblyt.Location = New System.Drawing.Point(434, 430)
        lblyt.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        lblyt.Name = "lblyt"
        lblyt.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblyt.Size = New System.Drawing.Size(58, 13)
        lblyt.TabIndex = 68
        lblyt.Text = "Latitude (°)"
        '
        'lblxt
        '
        lblxt.AutoSize = True
        lblxt.BackColor = System.Drawing.Color.Transparent
        lblxt.Cursor = System.Windows.Forms.Cursors.Default
        lblxt.ForeColor = System.Drawing.SystemColors.WindowText
        lblxt.Location = New System.Drawing.Point(428, 3)
        lblxt.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        lblxt.Name = "lblxt"
        lblxt.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblxt.Size = New System.Drawing.Size(67, 13)
        lblxt.TabIndex = 67
        lblxt.Text = "Longitude (°)"
        '
        'lblzp2t
        '
        lblzp2t.BackColor = System.Drawing.Color.Transparent
        lblzp2t.Cursor = System.Windows.Forms.Cursors.Default
        lblzp2t.ForeColor = System.Drawing.SystemColors.ControlText
        lblzp2t.Location = New System.Drawing.Point(302, 297)
        lblzp2t.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        lblzp2t.Name = "lblzp2t"
        lblzp2t.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblzp2t.Size = New System.Drawing.Size(47, 53)
        lblzp2t.TabIndex = 72
        lblzp2t.Text = "Depth (km)"
        lblzp2t.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblzp1t
        '
        lblzp1t.BackColor = System.Drawing.Color.Transparent
        lblzp1t.Cursor = System.Windows.Forms.Cursors.Default
        lblzp1t.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblzp1t.ForeColor = System.Drawing.SystemColors.ControlText
        lblzp1t.Location = New System.Drawing.Point(302, 90)
        lblzp1t.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        lblzp1t.Name = "lblzp1t"
        lblzp1t.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblzp1t.Size = New System.Drawing.Size(47, 53)
        lblzp1t.TabIndex = 71
        lblzp1t.Text = "Depth (km)"
        lblzp1t.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblpgy
        '
        lblpgy.AutoSize = True
        lblpgy.BackColor = System.Drawing.Color.Transparent
        lblpgy.Cursor = System.Windows.Forms.Cursors.Default
        lblpgy.ForeColor = System.Drawing.SystemColors.WindowText
        lblpgy.Location = New System.Drawing.Point(5, 317)
        lblpgy.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        lblpgy.Name = "lblpgy"
        lblpgy.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblpgy.Size = New System.Drawing.Size(32, 13)
        lblpgy.TabIndex = 74
        lblpgy.Text = "Lat(°)"
        '
        'lblpay
        '
        lblpay.AutoSize = True
        lblpay.BackColor = System.Drawing.Color.Transparent
        lblpay.Cursor = System.Windows.Forms.Cursors.Default
        lblpay.ForeColor = System.Drawing.SystemColors.WindowText
        lblpay.Location = New System.Drawing.Point(5, 112)
        lblpay.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        lblpay.Name = "lblpay"
        lblpay.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblpay.Size = New System.Drawing.Size(32, 13)
        lblpay.TabIndex = 73
        lblpay.Text = "Lat(°)"
        '
        'lblend
        '
        lblend.AutoSize = True
        lblend.BackColor = System.Drawing.SystemColors.Control
        lblend.Cursor = System.Windows.Forms.Cursors.Default
        lblend.ForeColor = System.Drawing.SystemColors.ControlText
        lblend.Location = New System.Drawing.Point(153, 46)
        lblend.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        lblend.Name = "lblend"
        lblend.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblend.Size = New System.Drawing.Size(26, 13)
        lblend.TabIndex = 55
        lblend.Text = "End"
        '
        'Label5
        '
        Label5.AutoSize = True
        Label5.BackColor = System.Drawing.SystemColors.Control
        Label5.Cursor = System.Windows.Forms.Cursors.Default
        Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Label5.Location = New System.Drawing.Point(394, 52)
        Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Label5.Name = "Label5"
        Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label5.Size = New System.Drawing.Size(71, 13)
        Label5.TabIndex = 52
        Label5.Text = "Total sources"
        '
        'Label3
        '
        Label3.AutoSize = True
        Label3.BackColor = System.Drawing.SystemColors.Control
        Label3.Cursor = System.Windows.Forms.Cursors.Default
        Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Label3.Location = New System.Drawing.Point(6, 10)
        Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Label3.Name = "Label3"
        Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label3.Size = New System.Drawing.Size(35, 13)
        Label3.TabIndex = 25
        Label3.Text = "Name"
        '
        'lblstart
        '
        lblstart.AutoSize = True
        lblstart.BackColor = System.Drawing.SystemColors.Control
        lblstart.Cursor = System.Windows.Forms.Cursors.Default
        lblstart.ForeColor = System.Drawing.SystemColors.ControlText
        lblstart.Location = New System.Drawing.Point(78, 46)
        lblstart.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        lblstart.Name = "lblstart"
        lblstart.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblstart.Size = New System.Drawing.Size(29, 13)
        lblstart.TabIndex = 54
        lblstart.Text = "Start"
        '
        'Label4
        '
        Label4.AutoSize = True
        Label4.BackColor = System.Drawing.SystemColors.Control
        Label4.Cursor = System.Windows.Forms.Cursors.Default
        Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Label4.Location = New System.Drawing.Point(393, 21)
        Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Label4.Name = "Label4"
        Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label4.Size = New System.Drawing.Size(72, 13)
        Label4.TabIndex = 78
        Label4.Text = "Active source"
        '
        'Label16
        '
        Label16.AutoSize = True
        Label16.BackColor = System.Drawing.Color.Transparent
        Label16.Cursor = System.Windows.Forms.Cursors.Default
        Label16.ForeColor = System.Drawing.Color.Red
        Label16.Location = New System.Drawing.Point(58, 38)
        Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Label16.Name = "Label16"
        Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label16.Size = New System.Drawing.Size(164, 13)
        Label16.TabIndex = 72
        Label16.Text = "Vertex in counter-clockwise order"
        Me.ToolTip1.SetToolTip(Label16, "Red circle = first vertex. Blue circle = second vertex.")
        '
        'Label17
        '
        Label17.AutoSize = True
        Label17.ForeColor = System.Drawing.SystemColors.WindowText
        Label17.Location = New System.Drawing.Point(240, 15)
        Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label17.Name = "Label17"
        Label17.Size = New System.Drawing.Size(45, 13)
        Label17.TabIndex = 33
        Label17.Text = "Latitude"
        '
        'Label18
        '
        Label18.AutoSize = True
        Label18.ForeColor = System.Drawing.SystemColors.WindowText
        Label18.Location = New System.Drawing.Point(127, 15)
        Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label18.Name = "Label18"
        Label18.Size = New System.Drawing.Size(54, 13)
        Label18.TabIndex = 31
        Label18.Text = "Longitude"
        '
        'Label19
        '
        Label19.AutoSize = True
        Label19.BackColor = System.Drawing.Color.Transparent
        Label19.Cursor = System.Windows.Forms.Cursors.Default
        Label19.ForeColor = System.Drawing.SystemColors.WindowText
        Label19.Location = New System.Drawing.Point(23, 41)
        Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label19.Name = "Label19"
        Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label19.Size = New System.Drawing.Size(34, 13)
        Label19.TabIndex = 30
        Label19.Text = "Origin"
        '
        'Label20
        '
        Label20.AutoSize = True
        Label20.BackColor = System.Drawing.Color.Transparent
        Label20.Cursor = System.Windows.Forms.Cursors.Default
        Label20.ForeColor = System.Drawing.SystemColors.WindowText
        Label20.Location = New System.Drawing.Point(27, 69)
        Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label20.Name = "Label20"
        Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label20.Size = New System.Drawing.Size(26, 13)
        Label20.TabIndex = 29
        Label20.Text = "End"
        '
        'Label21
        '
        Label21.AutoSize = True
        Label21.BackColor = System.Drawing.Color.Transparent
        Label21.Cursor = System.Windows.Forms.Cursors.Default
        Label21.ForeColor = System.Drawing.SystemColors.WindowText
        Label21.Location = New System.Drawing.Point(23, 99)
        Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label21.Name = "Label21"
        Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label21.Size = New System.Drawing.Size(57, 13)
        Label21.TabIndex = 28
        Label21.Text = "No of lines"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(26, 148)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Vertex"
        '
        'Optselection
        '
        Me.Optselection.AutoSize = True
        Me.Optselection.BackColor = System.Drawing.SystemColors.Control
        Me.Optselection.Cursor = System.Windows.Forms.Cursors.Default
        Me.Optselection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Optselection.Location = New System.Drawing.Point(92, 18)
        Me.Optselection.Margin = New System.Windows.Forms.Padding(2)
        Me.Optselection.Name = "Optselection"
        Me.Optselection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Optselection.Size = New System.Drawing.Size(69, 17)
        Me.Optselection.TabIndex = 18
        Me.Optselection.Text = "Selection"
        Me.ToolTip1.SetToolTip(Me.Optselection, "Only the selected sources will be drawn")
        Me.Optselection.UseVisualStyleBackColor = False
        '
        'Optrange
        '
        Me.Optrange.AutoSize = True
        Me.Optrange.BackColor = System.Drawing.SystemColors.Control
        Me.Optrange.Cursor = System.Windows.Forms.Cursors.Default
        Me.Optrange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Optrange.Location = New System.Drawing.Point(4, 44)
        Me.Optrange.Margin = New System.Windows.Forms.Padding(2)
        Me.Optrange.Name = "Optrange"
        Me.Optrange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Optrange.Size = New System.Drawing.Size(57, 17)
        Me.Optrange.TabIndex = 19
        Me.Optrange.Text = "Range"
        Me.ToolTip1.SetToolTip(Me.Optrange, "Only the written range will be drawn")
        Me.Optrange.UseVisualStyleBackColor = False
        '
        'Optregactiva
        '
        Me.Optregactiva.AutoSize = True
        Me.Optregactiva.BackColor = System.Drawing.SystemColors.Control
        Me.Optregactiva.Checked = True
        Me.Optregactiva.Cursor = System.Windows.Forms.Cursors.Default
        Me.Optregactiva.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Optregactiva.Location = New System.Drawing.Point(4, 18)
        Me.Optregactiva.Margin = New System.Windows.Forms.Padding(2)
        Me.Optregactiva.Name = "Optregactiva"
        Me.Optregactiva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Optregactiva.Size = New System.Drawing.Size(55, 17)
        Me.Optregactiva.TabIndex = 17
        Me.Optregactiva.TabStop = True
        Me.Optregactiva.Text = "Active"
        Me.ToolTip1.SetToolTip(Me.Optregactiva, "Only the active source will be drawn")
        Me.Optregactiva.UseVisualStyleBackColor = False
        '
        'TxtNRF
        '
        Me.TxtNRF.AcceptsReturn = True
        Me.TxtNRF.BackColor = System.Drawing.SystemColors.Window
        Me.TxtNRF.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtNRF.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtNRF.Location = New System.Drawing.Point(185, 43)
        Me.TxtNRF.Margin = New System.Windows.Forms.Padding(2)
        Me.TxtNRF.MaxLength = 0
        Me.TxtNRF.Name = "TxtNRF"
        Me.TxtNRF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtNRF.Size = New System.Drawing.Size(29, 20)
        Me.TxtNRF.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.TxtNRF, "Last source of the range to draw")
        '
        'TxtNRI
        '
        Me.TxtNRI.AcceptsReturn = True
        Me.TxtNRI.BackColor = System.Drawing.SystemColors.Window
        Me.TxtNRI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtNRI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtNRI.Location = New System.Drawing.Point(116, 43)
        Me.TxtNRI.Margin = New System.Windows.Forms.Padding(2)
        Me.TxtNRI.MaxLength = 0
        Me.TxtNRI.Name = "TxtNRI"
        Me.TxtNRI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtNRI.Size = New System.Drawing.Size(28, 20)
        Me.TxtNRI.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.TxtNRI, "First source of the range to draw")
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Checkcity)
        Me.Frame2.Controls.Add(Me.Checkmap)
        Me.Frame2.Controls.Add(Me.Checkgrid)
        Me.Frame2.Controls.Add(Me.checkTrian)
        Me.Frame2.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Frame2.Location = New System.Drawing.Point(528, 8)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(2)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(2)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(177, 70)
        Me.Frame2.TabIndex = 51
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Draw options"
        Me.ToolTip1.SetToolTip(Me.Frame2, "Item will be drawn if checked")
        '
        'Checkcity
        '
        Me.Checkcity.AutoSize = True
        Me.Checkcity.BackColor = System.Drawing.SystemColors.Control
        Me.Checkcity.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checkcity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checkcity.Location = New System.Drawing.Point(21, 41)
        Me.Checkcity.Margin = New System.Windows.Forms.Padding(2)
        Me.Checkcity.Name = "Checkcity"
        Me.Checkcity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checkcity.Size = New System.Drawing.Size(51, 17)
        Me.Checkcity.TabIndex = 14
        Me.Checkcity.Text = "Cities"
        Me.Checkcity.UseVisualStyleBackColor = False
        '
        'Checkmap
        '
        Me.Checkmap.AutoSize = True
        Me.Checkmap.BackColor = System.Drawing.SystemColors.Control
        Me.Checkmap.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checkmap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checkmap.Location = New System.Drawing.Point(98, 41)
        Me.Checkmap.Margin = New System.Windows.Forms.Padding(2)
        Me.Checkmap.Name = "Checkmap"
        Me.Checkmap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checkmap.Size = New System.Drawing.Size(47, 17)
        Me.Checkmap.TabIndex = 13
        Me.Checkmap.Text = "Map"
        Me.Checkmap.UseVisualStyleBackColor = False
        '
        'Checkgrid
        '
        Me.Checkgrid.AutoSize = True
        Me.Checkgrid.BackColor = System.Drawing.SystemColors.Control
        Me.Checkgrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checkgrid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checkgrid.Location = New System.Drawing.Point(98, 19)
        Me.Checkgrid.Margin = New System.Windows.Forms.Padding(2)
        Me.Checkgrid.Name = "Checkgrid"
        Me.Checkgrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checkgrid.Size = New System.Drawing.Size(45, 17)
        Me.Checkgrid.TabIndex = 12
        Me.Checkgrid.Text = "Grid"
        Me.ToolTip1.SetToolTip(Me.Checkgrid, "Grid of points")
        Me.Checkgrid.UseVisualStyleBackColor = False
        '
        'checkTrian
        '
        Me.checkTrian.AutoSize = True
        Me.checkTrian.BackColor = System.Drawing.SystemColors.Control
        Me.checkTrian.Cursor = System.Windows.Forms.Cursors.Default
        Me.checkTrian.ForeColor = System.Drawing.SystemColors.ControlText
        Me.checkTrian.Location = New System.Drawing.Point(21, 19)
        Me.checkTrian.Margin = New System.Windows.Forms.Padding(2)
        Me.checkTrian.Name = "checkTrian"
        Me.checkTrian.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.checkTrian.Size = New System.Drawing.Size(50, 17)
        Me.checkTrian.TabIndex = 11
        Me.checkTrian.Text = "Trian"
        Me.ToolTip1.SetToolTip(Me.checkTrian, "Triangulation (only area sources)")
        Me.checkTrian.UseVisualStyleBackColor = False
        '
        'Combonom
        '
        Me.Combonom.BackColor = System.Drawing.SystemColors.Window
        Me.Combonom.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combonom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combonom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combonom.Location = New System.Drawing.Point(51, 6)
        Me.Combonom.Margin = New System.Windows.Forms.Padding(2)
        Me.Combonom.Name = "Combonom"
        Me.Combonom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combonom.Size = New System.Drawing.Size(259, 21)
        Me.Combonom.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.Combonom, "Select active source")
        '
        'chkViva
        '
        Me.chkViva.AutoSize = True
        Me.chkViva.BackColor = System.Drawing.SystemColors.Control
        Me.chkViva.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkViva.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkViva.Location = New System.Drawing.Point(243, 147)
        Me.chkViva.Margin = New System.Windows.Forms.Padding(2)
        Me.chkViva.Name = "chkViva"
        Me.chkViva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkViva.Size = New System.Drawing.Size(95, 17)
        Me.chkViva.TabIndex = 68
        Me.chkViva.Text = "Source is alive"
        Me.ToolTip1.SetToolTip(Me.chkViva, "If source is not alive, it will be ignored in the hazard computations")
        Me.chkViva.UseVisualStyleBackColor = False
        '
        'cmdDel
        '
        Me.cmdDel.AutoSize = True
        Me.cmdDel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDel.Location = New System.Drawing.Point(95, 54)
        Me.cmdDel.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDel.Size = New System.Drawing.Size(77, 27)
        Me.cmdDel.TabIndex = 25
        Me.cmdDel.Text = "Delete"
        Me.ToolTip1.SetToolTip(Me.cmdDel, "Delete active source")
        Me.cmdDel.UseVisualStyleBackColor = True
        '
        'cmdRename
        '
        Me.cmdRename.AutoSize = True
        Me.cmdRename.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRename.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRename.Location = New System.Drawing.Point(13, 55)
        Me.cmdRename.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdRename.Name = "cmdRename"
        Me.cmdRename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRename.Size = New System.Drawing.Size(77, 27)
        Me.cmdRename.TabIndex = 26
        Me.cmdRename.Text = "Rename"
        Me.ToolTip1.SetToolTip(Me.cmdRename, "Rename active source. The comma sign is not allowed")
        Me.cmdRename.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.btnAddSource)
        Me.Frame1.Controls.Add(Me.comboSourceTypes)
        Me.Frame1.Controls.Add(Me.cmdRename)
        Me.Frame1.Controls.Add(Me.cmdDel)
        Me.Frame1.Controls.Add(Me.btnActivas)
        Me.Frame1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Frame1.Location = New System.Drawing.Point(23, 39)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(2)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(2)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(346, 94)
        Me.Frame1.TabIndex = 24
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Source operations"
        Me.ToolTip1.SetToolTip(Me.Frame1, "Select source type")
        '
        'btnAddSource
        '
        Me.btnAddSource.AutoSize = True
        Me.btnAddSource.BackColor = System.Drawing.SystemColors.Control
        Me.btnAddSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAddSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAddSource.Location = New System.Drawing.Point(177, 22)
        Me.btnAddSource.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddSource.Name = "btnAddSource"
        Me.btnAddSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAddSource.Size = New System.Drawing.Size(156, 27)
        Me.btnAddSource.TabIndex = 85
        Me.btnAddSource.Text = "Add new source"
        Me.ToolTip1.SetToolTip(Me.btnAddSource, "Add new area source")
        Me.btnAddSource.UseVisualStyleBackColor = True
        '
        'comboSourceTypes
        '
        Me.comboSourceTypes.FormattingEnabled = True
        Me.comboSourceTypes.Location = New System.Drawing.Point(13, 23)
        Me.comboSourceTypes.Name = "comboSourceTypes"
        Me.comboSourceTypes.Size = New System.Drawing.Size(158, 21)
        Me.comboSourceTypes.TabIndex = 84
        '
        'btnActivas
        '
        Me.btnActivas.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnActivas.Location = New System.Drawing.Point(177, 56)
        Me.btnActivas.Name = "btnActivas"
        Me.btnActivas.Size = New System.Drawing.Size(156, 27)
        Me.btnActivas.TabIndex = 83
        Me.btnActivas.Text = "Set Alive"
        Me.ToolTip1.SetToolTip(Me.btnActivas, "Set the ""alive"" property to all sources")
        Me.btnActivas.UseVisualStyleBackColor = True
        '
        'Pichy
        '
        Me.Pichy.BackColor = System.Drawing.SystemColors.Info
        Me.Pichy.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pichy.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pichy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Pichy.Location = New System.Drawing.Point(350, 232)
        Me.Pichy.Margin = New System.Windows.Forms.Padding(2)
        Me.Pichy.Name = "Pichy"
        Me.Pichy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pichy.Size = New System.Drawing.Size(246, 195)
        Me.Pichy.TabIndex = 66
        Me.Pichy.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Pichy, "Latitude-depth plane")
        '
        'Picactual
        '
        Me.Picactual.BackColor = System.Drawing.SystemColors.Info
        Me.Picactual.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picactual.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picactual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picactual.Location = New System.Drawing.Point(53, 22)
        Me.Picactual.Margin = New System.Windows.Forms.Padding(2)
        Me.Picactual.Name = "Picactual"
        Me.Picactual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picactual.Size = New System.Drawing.Size(246, 195)
        Me.Picactual.TabIndex = 64
        Me.Picactual.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Picactual, "Active source")
        '
        'Pichx
        '
        Me.Pichx.BackColor = System.Drawing.SystemColors.Info
        Me.Pichx.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pichx.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pichx.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Pichx.Location = New System.Drawing.Point(350, 21)
        Me.Pichx.Margin = New System.Windows.Forms.Padding(2)
        Me.Pichx.Name = "Pichx"
        Me.Pichx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pichx.Size = New System.Drawing.Size(246, 195)
        Me.Pichx.TabIndex = 63
        Me.Pichx.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Pichx, "Longitude-depth plane")
        '
        'GA_Vertex
        '
        Me.GA_Vertex.AllowUserToAddRows = False
        Me.GA_Vertex.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GA_Vertex.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.GA_Vertex.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GA_Vertex.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Area_Long, Me.Area_Lat, Me.Area_Prof})
        Me.GA_Vertex.Location = New System.Drawing.Point(15, 57)
        Me.GA_Vertex.Margin = New System.Windows.Forms.Padding(2)
        Me.GA_Vertex.Name = "GA_Vertex"
        Me.GA_Vertex.RowHeadersVisible = False
        Me.GA_Vertex.RowTemplate.Height = 24
        Me.GA_Vertex.Size = New System.Drawing.Size(309, 236)
        Me.GA_Vertex.TabIndex = 71
        Me.ToolTip1.SetToolTip(Me.GA_Vertex, "Click with the right button to insert and delete columns")
        '
        'GL_Vertex
        '
        Me.GL_Vertex.AllowUserToAddRows = False
        Me.GL_Vertex.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GL_Vertex.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.GL_Vertex.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GL_Vertex.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Line_Long, Me.Line_Lat, Me.Line_Depth})
        Me.GL_Vertex.Location = New System.Drawing.Point(13, 42)
        Me.GL_Vertex.Margin = New System.Windows.Forms.Padding(2)
        Me.GL_Vertex.Name = "GL_Vertex"
        Me.GL_Vertex.RowHeadersVisible = False
        Me.GL_Vertex.RowTemplate.Height = 24
        Me.GL_Vertex.Size = New System.Drawing.Size(312, 242)
        Me.GL_Vertex.TabIndex = 71
        Me.ToolTip1.SetToolTip(Me.GL_Vertex, "Click with the right button to insert and delete columns")
        '
        'GAP_Vertex
        '
        Me.GAP_Vertex.AllowUserToAddRows = False
        Me.GAP_Vertex.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GAP_Vertex.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.GAP_Vertex.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GAP_Vertex.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3})
        Me.GAP_Vertex.Location = New System.Drawing.Point(15, 22)
        Me.GAP_Vertex.Margin = New System.Windows.Forms.Padding(2)
        Me.GAP_Vertex.Name = "GAP_Vertex"
        Me.GAP_Vertex.RowHeadersVisible = False
        Me.GAP_Vertex.RowTemplate.Height = 24
        Me.GAP_Vertex.Size = New System.Drawing.Size(309, 274)
        Me.GAP_Vertex.TabIndex = 92
        Me.ToolTip1.SetToolTip(Me.GAP_Vertex, "Click with the right button to insert and delete columns")
        '
        'txtNV
        '
        Me.txtNV.BackColor = System.Drawing.SystemColors.Info
        Me.txtNV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtNV.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtNV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtNV.Location = New System.Drawing.Point(78, 147)
        Me.txtNV.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.txtNV.Name = "txtNV"
        Me.txtNV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNV.Size = New System.Drawing.Size(50, 18)
        Me.txtNV.TabIndex = 31
        Me.txtNV.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnAreaChoose
        '
        Me.btnAreaChoose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAreaChoose.Location = New System.Drawing.Point(222, 362)
        Me.btnAreaChoose.Name = "btnAreaChoose"
        Me.btnAreaChoose.Size = New System.Drawing.Size(65, 27)
        Me.btnAreaChoose.TabIndex = 32
        Me.btnAreaChoose.Text = "Choose"
        Me.btnAreaChoose.UseVisualStyleBackColor = True
        '
        'GA_K2
        '
        Me.GA_K2.AcceptsReturn = True
        Me.GA_K2.BackColor = System.Drawing.SystemColors.Info
        Me.GA_K2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GA_K2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GA_K2.Location = New System.Drawing.Point(112, 367)
        Me.GA_K2.Margin = New System.Windows.Forms.Padding(2)
        Me.GA_K2.MaxLength = 0
        Me.GA_K2.Name = "GA_K2"
        Me.GA_K2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GA_K2.Size = New System.Drawing.Size(88, 20)
        Me.GA_K2.TabIndex = 30
        Me.GA_K2.Text = "0"
        '
        'GA_K1
        '
        Me.GA_K1.AcceptsReturn = True
        Me.GA_K1.BackColor = System.Drawing.SystemColors.Info
        Me.GA_K1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GA_K1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GA_K1.Location = New System.Drawing.Point(112, 342)
        Me.GA_K1.Margin = New System.Windows.Forms.Padding(2)
        Me.GA_K1.MaxLength = 0
        Me.GA_K1.Name = "GA_K1"
        Me.GA_K1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GA_K1.Size = New System.Drawing.Size(88, 20)
        Me.GA_K1.TabIndex = 28
        Me.GA_K1.Text = "0"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(87, 370)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(20, 13)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "K2"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(87, 344)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(20, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "K1"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(88, 313)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(114, 13)
        Me.Label9.TabIndex = 27
        Me.Label9.Text = "R = K1 * exp ( K2 * M )"
        '
        'btnLineChoose
        '
        Me.btnLineChoose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnLineChoose.Location = New System.Drawing.Point(218, 351)
        Me.btnLineChoose.Name = "btnLineChoose"
        Me.btnLineChoose.Size = New System.Drawing.Size(65, 27)
        Me.btnLineChoose.TabIndex = 32
        Me.btnLineChoose.Text = "Choose"
        Me.btnLineChoose.UseVisualStyleBackColor = True
        '
        'GL_K2
        '
        Me.GL_K2.AcceptsReturn = True
        Me.GL_K2.BackColor = System.Drawing.SystemColors.Info
        Me.GL_K2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GL_K2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GL_K2.Location = New System.Drawing.Point(108, 356)
        Me.GL_K2.Margin = New System.Windows.Forms.Padding(2)
        Me.GL_K2.MaxLength = 0
        Me.GL_K2.Name = "GL_K2"
        Me.GL_K2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GL_K2.Size = New System.Drawing.Size(88, 20)
        Me.GL_K2.TabIndex = 30
        Me.GL_K2.Text = "0"
        '
        'GL_K1
        '
        Me.GL_K1.AcceptsReturn = True
        Me.GL_K1.BackColor = System.Drawing.SystemColors.Info
        Me.GL_K1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GL_K1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GL_K1.Location = New System.Drawing.Point(108, 331)
        Me.GL_K1.Margin = New System.Windows.Forms.Padding(2)
        Me.GL_K1.MaxLength = 0
        Me.GL_K1.Name = "GL_K1"
        Me.GL_K1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GL_K1.Size = New System.Drawing.Size(88, 20)
        Me.GL_K1.TabIndex = 28
        Me.GL_K1.Text = "0"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(83, 359)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(20, 13)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "K2"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(83, 333)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(20, 13)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "K1"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(84, 302)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(114, 13)
        Me.Label12.TabIndex = 27
        Me.Label12.Text = "R = K1 * exp ( K2 * M )"
        '
        'btnSSGChoose
        '
        Me.btnSSGChoose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSSGChoose.Location = New System.Drawing.Point(212, 349)
        Me.btnSSGChoose.Name = "btnSSGChoose"
        Me.btnSSGChoose.Size = New System.Drawing.Size(65, 27)
        Me.btnSSGChoose.TabIndex = 32
        Me.btnSSGChoose.Text = "Choose"
        Me.btnSSGChoose.UseVisualStyleBackColor = True
        '
        'SS_K2
        '
        Me.SS_K2.AcceptsReturn = True
        Me.SS_K2.BackColor = System.Drawing.SystemColors.Info
        Me.SS_K2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SS_K2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SS_K2.Location = New System.Drawing.Point(102, 354)
        Me.SS_K2.Margin = New System.Windows.Forms.Padding(2)
        Me.SS_K2.MaxLength = 0
        Me.SS_K2.Name = "SS_K2"
        Me.SS_K2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SS_K2.Size = New System.Drawing.Size(88, 20)
        Me.SS_K2.TabIndex = 30
        Me.SS_K2.Text = "0"
        '
        'SS_K1
        '
        Me.SS_K1.AcceptsReturn = True
        Me.SS_K1.BackColor = System.Drawing.SystemColors.Info
        Me.SS_K1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SS_K1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SS_K1.Location = New System.Drawing.Point(102, 329)
        Me.SS_K1.Margin = New System.Windows.Forms.Padding(2)
        Me.SS_K1.MaxLength = 0
        Me.SS_K1.Name = "SS_K1"
        Me.SS_K1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SS_K1.Size = New System.Drawing.Size(88, 20)
        Me.SS_K1.TabIndex = 28
        Me.SS_K1.Text = "0"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(77, 357)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(20, 13)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "K2"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(77, 331)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(20, 13)
        Me.Label14.TabIndex = 29
        Me.Label14.Text = "K1"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(78, 300)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(114, 13)
        Me.Label15.TabIndex = 27
        Me.Label15.Text = "R = K1 * exp ( K2 * M )"
        '
        'btnGridChoose
        '
        Me.btnGridChoose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnGridChoose.Location = New System.Drawing.Point(228, 364)
        Me.btnGridChoose.Name = "btnGridChoose"
        Me.btnGridChoose.Size = New System.Drawing.Size(65, 27)
        Me.btnGridChoose.TabIndex = 32
        Me.btnGridChoose.Text = "Choose"
        Me.btnGridChoose.UseVisualStyleBackColor = True
        '
        'GG_K2
        '
        Me.GG_K2.AcceptsReturn = True
        Me.GG_K2.BackColor = System.Drawing.SystemColors.Info
        Me.GG_K2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GG_K2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GG_K2.Location = New System.Drawing.Point(118, 369)
        Me.GG_K2.Margin = New System.Windows.Forms.Padding(2)
        Me.GG_K2.MaxLength = 0
        Me.GG_K2.Name = "GG_K2"
        Me.GG_K2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GG_K2.Size = New System.Drawing.Size(88, 20)
        Me.GG_K2.TabIndex = 30
        Me.GG_K2.Text = "0"
        '
        'GG_K1
        '
        Me.GG_K1.AcceptsReturn = True
        Me.GG_K1.BackColor = System.Drawing.SystemColors.Info
        Me.GG_K1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GG_K1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GG_K1.Location = New System.Drawing.Point(118, 344)
        Me.GG_K1.Margin = New System.Windows.Forms.Padding(2)
        Me.GG_K1.MaxLength = 0
        Me.GG_K1.Name = "GG_K1"
        Me.GG_K1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GG_K1.Size = New System.Drawing.Size(88, 20)
        Me.GG_K1.TabIndex = 28
        Me.GG_K1.Text = "0"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label25.Location = New System.Drawing.Point(93, 372)
        Me.Label25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(20, 13)
        Me.Label25.TabIndex = 31
        Me.Label25.Text = "K2"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(93, 346)
        Me.Label27.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(20, 13)
        Me.Label27.TabIndex = 29
        Me.Label27.Text = "K1"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label28.Location = New System.Drawing.Point(94, 323)
        Me.Label28.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(114, 13)
        Me.Label28.TabIndex = 27
        Me.Label28.Text = "R = K1 * exp ( K2 * M )"
        '
        'Rangeframe
        '
        Me.Rangeframe.BackColor = System.Drawing.SystemColors.Control
        Me.Rangeframe.Controls.Add(Me.Optselection)
        Me.Rangeframe.Controls.Add(Me.Optrange)
        Me.Rangeframe.Controls.Add(Me.Optregactiva)
        Me.Rangeframe.Controls.Add(Me.TxtNRF)
        Me.Rangeframe.Controls.Add(Me.TxtNRI)
        Me.Rangeframe.Controls.Add(lblend)
        Me.Rangeframe.Controls.Add(lblstart)
        Me.Rangeframe.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Rangeframe.Location = New System.Drawing.Point(711, 8)
        Me.Rangeframe.Margin = New System.Windows.Forms.Padding(2)
        Me.Rangeframe.Name = "Rangeframe"
        Me.Rangeframe.Padding = New System.Windows.Forms.Padding(2)
        Me.Rangeframe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Rangeframe.Size = New System.Drawing.Size(228, 70)
        Me.Rangeframe.TabIndex = 53
        Me.Rangeframe.TabStop = False
        Me.Rangeframe.Text = "Sources to draw"
        '
        'Newdraw
        '
        Me.Newdraw.AutoSize = True
        Me.Newdraw.BackColor = System.Drawing.SystemColors.Control
        Me.Newdraw.Cursor = System.Windows.Forms.Cursors.Default
        Me.Newdraw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Newdraw.Location = New System.Drawing.Point(948, 51)
        Me.Newdraw.Margin = New System.Windows.Forms.Padding(2)
        Me.Newdraw.Name = "Newdraw"
        Me.Newdraw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Newdraw.Size = New System.Drawing.Size(50, 27)
        Me.Newdraw.TabIndex = 15
        Me.Newdraw.Text = "Draw"
        Me.Newdraw.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.AutoSize = True
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(948, 16)
        Me.cmdExit.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(50, 27)
        Me.cmdExit.TabIndex = 16
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'TxtNreg
        '
        Me.TxtNreg.BackColor = System.Drawing.SystemColors.Info
        Me.TxtNreg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TxtNreg.Cursor = System.Windows.Forms.Cursors.Default
        Me.TxtNreg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TxtNreg.Location = New System.Drawing.Point(489, 48)
        Me.TxtNreg.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TxtNreg.Name = "TxtNreg"
        Me.TxtNreg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtNreg.Size = New System.Drawing.Size(28, 22)
        Me.TxtNreg.TabIndex = 56
        Me.TxtNreg.Text = "46"
        Me.TxtNreg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Txtregactiva
        '
        Me.Txtregactiva.BackColor = System.Drawing.SystemColors.Info
        Me.Txtregactiva.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Txtregactiva.Cursor = System.Windows.Forms.Cursors.Default
        Me.Txtregactiva.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Txtregactiva.Location = New System.Drawing.Point(488, 16)
        Me.Txtregactiva.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Txtregactiva.Name = "Txtregactiva"
        Me.Txtregactiva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtregactiva.Size = New System.Drawing.Size(28, 22)
        Me.Txtregactiva.TabIndex = 30
        Me.Txtregactiva.Text = "4"
        Me.Txtregactiva.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mnuEditar
        '
        Me.mnuEditar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertRow, Me.DeleteRow})
        Me.mnuEditar.Name = "ContextMenuStrip1"
        Me.mnuEditar.Size = New System.Drawing.Size(156, 74)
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
        'tabPlanes
        '
        Me.tabPlanes.Controls.Add(Me.tpLonLat)
        Me.tabPlanes.Controls.Add(Me.tpSeveral)
        Me.tabPlanes.Location = New System.Drawing.Point(385, 94)
        Me.tabPlanes.Name = "tabPlanes"
        Me.tabPlanes.SelectedIndex = 0
        Me.tabPlanes.Size = New System.Drawing.Size(617, 493)
        Me.tabPlanes.TabIndex = 72
        '
        'tpLonLat
        '
        Me.tpLonLat.BackColor = System.Drawing.Color.Transparent
        Me.tpLonLat.Controls.Add(Label1)
        Me.tpLonLat.Controls.Add(Label8)
        Me.tpLonLat.Controls.Add(Me.Txtxs)
        Me.tpLonLat.Controls.Add(Me.Txtxi)
        Me.tpLonLat.Controls.Add(Me.txtyi)
        Me.tpLonLat.Controls.Add(Me.txtys)
        Me.tpLonLat.Controls.Add(Me.PicFuente)
        Me.tpLonLat.Location = New System.Drawing.Point(4, 22)
        Me.tpLonLat.Name = "tpLonLat"
        Me.tpLonLat.Padding = New System.Windows.Forms.Padding(3)
        Me.tpLonLat.Size = New System.Drawing.Size(609, 467)
        Me.tpLonLat.TabIndex = 0
        Me.tpLonLat.Text = "Long-Lat plane"
        Me.tpLonLat.UseVisualStyleBackColor = True
        '
        'Txtxs
        '
        Me.Txtxs.AutoSize = True
        Me.Txtxs.BackColor = System.Drawing.Color.Transparent
        Me.Txtxs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Txtxs.Cursor = System.Windows.Forms.Cursors.Default
        Me.Txtxs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Txtxs.Location = New System.Drawing.Point(521, 437)
        Me.Txtxs.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Txtxs.Name = "Txtxs"
        Me.Txtxs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtxs.Size = New System.Drawing.Size(51, 15)
        Me.Txtxs.TabIndex = 70
        Me.Txtxs.Text = "-103.998"
        Me.Txtxs.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Txtxi
        '
        Me.Txtxi.AutoSize = True
        Me.Txtxi.BackColor = System.Drawing.Color.Transparent
        Me.Txtxi.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Txtxi.Cursor = System.Windows.Forms.Cursors.Default
        Me.Txtxi.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Txtxi.Location = New System.Drawing.Point(77, 437)
        Me.Txtxi.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Txtxi.Name = "Txtxi"
        Me.Txtxi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtxi.Size = New System.Drawing.Size(51, 15)
        Me.Txtxi.TabIndex = 69
        Me.Txtxi.Text = "-103.998"
        Me.Txtxi.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtyi
        '
        Me.txtyi.AutoSize = True
        Me.txtyi.BackColor = System.Drawing.Color.Transparent
        Me.txtyi.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtyi.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtyi.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtyi.Location = New System.Drawing.Point(5, 378)
        Me.txtyi.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.txtyi.Name = "txtyi"
        Me.txtyi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtyi.Size = New System.Drawing.Size(51, 15)
        Me.txtyi.TabIndex = 68
        Me.txtyi.Text = "-103.998"
        Me.txtyi.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtys
        '
        Me.txtys.AutoSize = True
        Me.txtys.BackColor = System.Drawing.Color.Transparent
        Me.txtys.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtys.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtys.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtys.Location = New System.Drawing.Point(5, 7)
        Me.txtys.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.txtys.Name = "txtys"
        Me.txtys.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtys.Size = New System.Drawing.Size(51, 15)
        Me.txtys.TabIndex = 67
        Me.txtys.Text = "-103.998"
        Me.txtys.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PicFuente
        '
        Me.PicFuente.BackColor = System.Drawing.SystemColors.Info
        Me.PicFuente.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicFuente.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicFuente.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicFuente.Location = New System.Drawing.Point(77, 7)
        Me.PicFuente.Margin = New System.Windows.Forms.Padding(2)
        Me.PicFuente.Name = "PicFuente"
        Me.PicFuente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicFuente.Size = New System.Drawing.Size(515, 428)
        Me.PicFuente.TabIndex = 65
        Me.PicFuente.TabStop = False
        '
        'tpSeveral
        '
        Me.tpSeveral.BackColor = System.Drawing.Color.Transparent
        Me.tpSeveral.Controls.Add(lblpgy)
        Me.tpSeveral.Controls.Add(lblpay)
        Me.tpSeveral.Controls.Add(lblzp2t)
        Me.tpSeveral.Controls.Add(lblzp1t)
        Me.tpSeveral.Controls.Add(lblpgx)
        Me.tpSeveral.Controls.Add(lblpax)
        Me.tpSeveral.Controls.Add(lblyt)
        Me.tpSeveral.Controls.Add(lblxt)
        Me.tpSeveral.Controls.Add(Me.Pichy)
        Me.tpSeveral.Controls.Add(Me.Picglobal)
        Me.tpSeveral.Controls.Add(Me.Picactual)
        Me.tpSeveral.Controls.Add(Me.Pichx)
        Me.tpSeveral.Location = New System.Drawing.Point(4, 22)
        Me.tpSeveral.Name = "tpSeveral"
        Me.tpSeveral.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSeveral.Size = New System.Drawing.Size(609, 467)
        Me.tpSeveral.TabIndex = 1
        Me.tpSeveral.Text = "Several planes"
        Me.tpSeveral.UseVisualStyleBackColor = True
        '
        'Picglobal
        '
        Me.Picglobal.BackColor = System.Drawing.SystemColors.Info
        Me.Picglobal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picglobal.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picglobal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picglobal.Location = New System.Drawing.Point(53, 233)
        Me.Picglobal.Margin = New System.Windows.Forms.Padding(2)
        Me.Picglobal.Name = "Picglobal"
        Me.Picglobal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picglobal.Size = New System.Drawing.Size(246, 195)
        Me.Picglobal.TabIndex = 65
        Me.Picglobal.TabStop = False
        '
        'Dial1
        '
        Me.Dial1.FileName = "OpenFileDialog1"
        '
        'TabGeometry
        '
        Me.TabGeometry.Controls.Add(Me.Area)
        Me.TabGeometry.Controls.Add(Me.Line)
        Me.TabGeometry.Controls.Add(Me.SSG)
        Me.TabGeometry.Controls.Add(Me.Grid)
        Me.TabGeometry.Controls.Add(Me.AreaPlanes)
        Me.TabGeometry.Location = New System.Drawing.Point(23, 173)
        Me.TabGeometry.Name = "TabGeometry"
        Me.TabGeometry.SelectedIndex = 0
        Me.TabGeometry.Size = New System.Drawing.Size(346, 436)
        Me.TabGeometry.TabIndex = 84
        '
        'Area
        '
        Me.Area.Controls.Add(Me.lbl28)
        Me.Area.Controls.Add(Me.GA_Behavior)
        Me.Area.Controls.Add(Me.btnAreaChoose)
        Me.Area.Controls.Add(Me.GA_K2)
        Me.Area.Controls.Add(Me.GA_K1)
        Me.Area.Controls.Add(Me.Label6)
        Me.Area.Controls.Add(Label16)
        Me.Area.Controls.Add(Me.Label7)
        Me.Area.Controls.Add(Me.GA_Vertex)
        Me.Area.Controls.Add(Me.Label9)
        Me.Area.Location = New System.Drawing.Point(4, 22)
        Me.Area.Name = "Area"
        Me.Area.Padding = New System.Windows.Forms.Padding(3)
        Me.Area.Size = New System.Drawing.Size(338, 410)
        Me.Area.TabIndex = 0
        Me.Area.Text = "Area"
        Me.Area.UseVisualStyleBackColor = True
        '
        'lbl28
        '
        Me.lbl28.AutoSize = True
        Me.lbl28.ForeColor = System.Drawing.Color.Black
        Me.lbl28.Location = New System.Drawing.Point(31, 16)
        Me.lbl28.Name = "lbl28"
        Me.lbl28.Size = New System.Drawing.Size(49, 13)
        Me.lbl28.TabIndex = 87
        Me.lbl28.Text = "Behavior"
        '
        'GA_Behavior
        '
        Me.GA_Behavior.BackColor = System.Drawing.SystemColors.Info
        Me.GA_Behavior.FormattingEnabled = True
        Me.GA_Behavior.Location = New System.Drawing.Point(107, 12)
        Me.GA_Behavior.Name = "GA_Behavior"
        Me.GA_Behavior.Size = New System.Drawing.Size(212, 21)
        Me.GA_Behavior.TabIndex = 87
        '
        'Line
        '
        Me.Line.Controls.Add(Me.btnLineChoose)
        Me.Line.Controls.Add(Me.GL_K2)
        Me.Line.Controls.Add(Me.GL_BreaksAlways)
        Me.Line.Controls.Add(Me.GL_K1)
        Me.Line.Controls.Add(Me.GL_Vertex)
        Me.Line.Controls.Add(Me.Label10)
        Me.Line.Controls.Add(Me.Label12)
        Me.Line.Controls.Add(Me.Label11)
        Me.Line.Location = New System.Drawing.Point(4, 22)
        Me.Line.Name = "Line"
        Me.Line.Padding = New System.Windows.Forms.Padding(3)
        Me.Line.Size = New System.Drawing.Size(338, 410)
        Me.Line.TabIndex = 1
        Me.Line.Text = "Line"
        Me.Line.UseVisualStyleBackColor = True
        '
        'GL_BreaksAlways
        '
        Me.GL_BreaksAlways.AutoSize = True
        Me.GL_BreaksAlways.ForeColor = System.Drawing.Color.Black
        Me.GL_BreaksAlways.Location = New System.Drawing.Point(19, 13)
        Me.GL_BreaksAlways.Name = "GL_BreaksAlways"
        Me.GL_BreaksAlways.Size = New System.Drawing.Size(94, 17)
        Me.GL_BreaksAlways.TabIndex = 85
        Me.GL_BreaksAlways.Text = "Breaks always"
        Me.GL_BreaksAlways.UseVisualStyleBackColor = True
        '
        'SSG
        '
        Me.SSG.Controls.Add(Me.btnSSGChoose)
        Me.SSG.Controls.Add(Me.SS_K2)
        Me.SSG.Controls.Add(Me.Label26)
        Me.SSG.Controls.Add(Me.SS_K1)
        Me.SSG.Controls.Add(Me.SS_Description)
        Me.SSG.Controls.Add(Me.Label13)
        Me.SSG.Controls.Add(Me.SS_FileName)
        Me.SSG.Controls.Add(Me.Label14)
        Me.SSG.Controls.Add(Me.Label15)
        Me.SSG.Location = New System.Drawing.Point(4, 22)
        Me.SSG.Name = "SSG"
        Me.SSG.Size = New System.Drawing.Size(338, 410)
        Me.SSG.TabIndex = 2
        Me.SSG.Text = "SSG"
        Me.SSG.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.ForeColor = System.Drawing.Color.Black
        Me.Label26.Location = New System.Drawing.Point(14, 11)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(45, 13)
        Me.Label26.TabIndex = 82
        Me.Label26.Text = "SSG file"
        '
        'SS_Description
        '
        Me.SS_Description.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SS_Description.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SS_Description.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SS_Description.Location = New System.Drawing.Point(17, 65)
        Me.SS_Description.Name = "SS_Description"
        Me.SS_Description.Size = New System.Drawing.Size(305, 188)
        Me.SS_Description.TabIndex = 81
        Me.SS_Description.Text = "Label7"
        '
        'SS_FileName
        '
        Me.SS_FileName.BackColor = System.Drawing.SystemColors.Info
        Me.SS_FileName.Location = New System.Drawing.Point(17, 31)
        Me.SS_FileName.Name = "SS_FileName"
        Me.SS_FileName.Size = New System.Drawing.Size(305, 20)
        Me.SS_FileName.TabIndex = 80
        '
        'Grid
        '
        Me.Grid.Controls.Add(Me.btnDelGridZ)
        Me.Grid.Controls.Add(Me.Label30)
        Me.Grid.Controls.Add(Me.GG_AnglePathZ)
        Me.Grid.Controls.Add(Me.btnDelGridY)
        Me.Grid.Controls.Add(Me.Label29)
        Me.Grid.Controls.Add(Me.GG_AnglePathY)
        Me.Grid.Controls.Add(Label17)
        Me.Grid.Controls.Add(Me.btnGridChoose)
        Me.Grid.Controls.Add(Label18)
        Me.Grid.Controls.Add(Me.GG_K2)
        Me.Grid.Controls.Add(Me.GG_Ymin)
        Me.Grid.Controls.Add(Me.btnDelGridX)
        Me.Grid.Controls.Add(Me.GG_Xmin)
        Me.Grid.Controls.Add(Me.GG_Ymax)
        Me.Grid.Controls.Add(Me.GG_K1)
        Me.Grid.Controls.Add(Me.GG_Xmax)
        Me.Grid.Controls.Add(Me.Label25)
        Me.Grid.Controls.Add(Me.GG_Ny)
        Me.Grid.Controls.Add(Me.btnDelShape)
        Me.Grid.Controls.Add(Me.GG_Nx)
        Me.Grid.Controls.Add(Me.Label27)
        Me.Grid.Controls.Add(Label19)
        Me.Grid.Controls.Add(Me.Label24)
        Me.Grid.Controls.Add(Label20)
        Me.Grid.Controls.Add(Me.Label28)
        Me.Grid.Controls.Add(Label21)
        Me.Grid.Controls.Add(Me.Label23)
        Me.Grid.Controls.Add(Me.GG_Depth)
        Me.Grid.Controls.Add(Me.GG_ShapeFile)
        Me.Grid.Controls.Add(Me.Label22)
        Me.Grid.Controls.Add(Me.GG_AnglePathX)
        Me.Grid.Location = New System.Drawing.Point(4, 22)
        Me.Grid.Name = "Grid"
        Me.Grid.Size = New System.Drawing.Size(338, 410)
        Me.Grid.TabIndex = 3
        Me.Grid.Text = "Grid"
        Me.Grid.UseVisualStyleBackColor = True
        '
        'btnDelGridZ
        '
        Me.btnDelGridZ.AutoSize = True
        Me.btnDelGridZ.ForeColor = System.Drawing.Color.Black
        Me.btnDelGridZ.Location = New System.Drawing.Point(290, 279)
        Me.btnDelGridZ.Name = "btnDelGridZ"
        Me.btnDelGridZ.Size = New System.Drawing.Size(39, 27)
        Me.btnDelGridZ.TabIndex = 39
        Me.btnDelGridZ.Text = "Del"
        Me.btnDelGridZ.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.ForeColor = System.Drawing.Color.Black
        Me.Label30.Location = New System.Drawing.Point(10, 284)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(64, 13)
        Me.Label30.TabIndex = 37
        Me.Label30.Text = "Angle grid Z"
        '
        'GG_AnglePathZ
        '
        Me.GG_AnglePathZ.BackColor = System.Drawing.SystemColors.Info
        Me.GG_AnglePathZ.Location = New System.Drawing.Point(95, 281)
        Me.GG_AnglePathZ.Name = "GG_AnglePathZ"
        Me.GG_AnglePathZ.Size = New System.Drawing.Size(185, 20)
        Me.GG_AnglePathZ.TabIndex = 38
        '
        'btnDelGridY
        '
        Me.btnDelGridY.AutoSize = True
        Me.btnDelGridY.ForeColor = System.Drawing.Color.Black
        Me.btnDelGridY.Location = New System.Drawing.Point(290, 245)
        Me.btnDelGridY.Name = "btnDelGridY"
        Me.btnDelGridY.Size = New System.Drawing.Size(39, 27)
        Me.btnDelGridY.TabIndex = 36
        Me.btnDelGridY.Text = "Del"
        Me.btnDelGridY.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.ForeColor = System.Drawing.Color.Black
        Me.Label29.Location = New System.Drawing.Point(10, 250)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(64, 13)
        Me.Label29.TabIndex = 34
        Me.Label29.Text = "Angle grid Y"
        '
        'GG_AnglePathY
        '
        Me.GG_AnglePathY.BackColor = System.Drawing.SystemColors.Info
        Me.GG_AnglePathY.Location = New System.Drawing.Point(95, 247)
        Me.GG_AnglePathY.Name = "GG_AnglePathY"
        Me.GG_AnglePathY.Size = New System.Drawing.Size(185, 20)
        Me.GG_AnglePathY.TabIndex = 35
        '
        'GG_Ymin
        '
        Me.GG_Ymin.AcceptsReturn = True
        Me.GG_Ymin.BackColor = System.Drawing.SystemColors.Info
        Me.GG_Ymin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GG_Ymin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GG_Ymin.Location = New System.Drawing.Point(220, 42)
        Me.GG_Ymin.Margin = New System.Windows.Forms.Padding(4)
        Me.GG_Ymin.MaxLength = 0
        Me.GG_Ymin.Name = "GG_Ymin"
        Me.GG_Ymin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GG_Ymin.Size = New System.Drawing.Size(96, 20)
        Me.GG_Ymin.TabIndex = 25
        '
        'btnDelGridX
        '
        Me.btnDelGridX.AutoSize = True
        Me.btnDelGridX.ForeColor = System.Drawing.Color.Black
        Me.btnDelGridX.Location = New System.Drawing.Point(291, 211)
        Me.btnDelGridX.Name = "btnDelGridX"
        Me.btnDelGridX.Size = New System.Drawing.Size(39, 27)
        Me.btnDelGridX.TabIndex = 22
        Me.btnDelGridX.Text = "Del"
        Me.btnDelGridX.UseVisualStyleBackColor = True
        '
        'GG_Xmin
        '
        Me.GG_Xmin.AcceptsReturn = True
        Me.GG_Xmin.BackColor = System.Drawing.SystemColors.Info
        Me.GG_Xmin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GG_Xmin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GG_Xmin.Location = New System.Drawing.Point(113, 42)
        Me.GG_Xmin.Margin = New System.Windows.Forms.Padding(4)
        Me.GG_Xmin.MaxLength = 0
        Me.GG_Xmin.Name = "GG_Xmin"
        Me.GG_Xmin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GG_Xmin.Size = New System.Drawing.Size(96, 20)
        Me.GG_Xmin.TabIndex = 24
        '
        'GG_Ymax
        '
        Me.GG_Ymax.AcceptsReturn = True
        Me.GG_Ymax.BackColor = System.Drawing.SystemColors.Info
        Me.GG_Ymax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GG_Ymax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GG_Ymax.Location = New System.Drawing.Point(220, 71)
        Me.GG_Ymax.Margin = New System.Windows.Forms.Padding(4)
        Me.GG_Ymax.MaxLength = 0
        Me.GG_Ymax.Name = "GG_Ymax"
        Me.GG_Ymax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GG_Ymax.Size = New System.Drawing.Size(96, 20)
        Me.GG_Ymax.TabIndex = 23
        '
        'GG_Xmax
        '
        Me.GG_Xmax.AcceptsReturn = True
        Me.GG_Xmax.BackColor = System.Drawing.SystemColors.Info
        Me.GG_Xmax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GG_Xmax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GG_Xmax.Location = New System.Drawing.Point(113, 71)
        Me.GG_Xmax.Margin = New System.Windows.Forms.Padding(4)
        Me.GG_Xmax.MaxLength = 0
        Me.GG_Xmax.Name = "GG_Xmax"
        Me.GG_Xmax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GG_Xmax.Size = New System.Drawing.Size(96, 20)
        Me.GG_Xmax.TabIndex = 22
        '
        'GG_Ny
        '
        Me.GG_Ny.AcceptsReturn = True
        Me.GG_Ny.BackColor = System.Drawing.SystemColors.Info
        Me.GG_Ny.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GG_Ny.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GG_Ny.Location = New System.Drawing.Point(220, 101)
        Me.GG_Ny.Margin = New System.Windows.Forms.Padding(4)
        Me.GG_Ny.MaxLength = 0
        Me.GG_Ny.Name = "GG_Ny"
        Me.GG_Ny.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GG_Ny.Size = New System.Drawing.Size(32, 20)
        Me.GG_Ny.TabIndex = 21
        '
        'btnDelShape
        '
        Me.btnDelShape.AutoSize = True
        Me.btnDelShape.ForeColor = System.Drawing.Color.Black
        Me.btnDelShape.Location = New System.Drawing.Point(291, 171)
        Me.btnDelShape.Name = "btnDelShape"
        Me.btnDelShape.Size = New System.Drawing.Size(39, 27)
        Me.btnDelShape.TabIndex = 21
        Me.btnDelShape.Text = "Del"
        Me.btnDelShape.UseVisualStyleBackColor = True
        '
        'GG_Nx
        '
        Me.GG_Nx.AcceptsReturn = True
        Me.GG_Nx.BackColor = System.Drawing.SystemColors.Info
        Me.GG_Nx.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GG_Nx.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GG_Nx.Location = New System.Drawing.Point(113, 101)
        Me.GG_Nx.Margin = New System.Windows.Forms.Padding(4)
        Me.GG_Nx.MaxLength = 0
        Me.GG_Nx.Name = "GG_Nx"
        Me.GG_Nx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GG_Nx.Size = New System.Drawing.Size(32, 20)
        Me.GG_Nx.TabIndex = 20
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.Color.Black
        Me.Label24.Location = New System.Drawing.Point(11, 176)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(51, 13)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "Shapefile"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.ForeColor = System.Drawing.Color.Black
        Me.Label23.Location = New System.Drawing.Point(11, 216)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(64, 13)
        Me.Label23.TabIndex = 2
        Me.Label23.Text = "Angle grid X"
        '
        'GG_Depth
        '
        Me.GG_Depth.BackColor = System.Drawing.SystemColors.Info
        Me.GG_Depth.Location = New System.Drawing.Point(144, 133)
        Me.GG_Depth.Name = "GG_Depth"
        Me.GG_Depth.Size = New System.Drawing.Size(179, 20)
        Me.GG_Depth.TabIndex = 6
        Me.GG_Depth.Text = "15"
        '
        'GG_ShapeFile
        '
        Me.GG_ShapeFile.BackColor = System.Drawing.SystemColors.Info
        Me.GG_ShapeFile.Location = New System.Drawing.Point(96, 173)
        Me.GG_ShapeFile.Name = "GG_ShapeFile"
        Me.GG_ShapeFile.Size = New System.Drawing.Size(185, 20)
        Me.GG_ShapeFile.TabIndex = 3
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.ForeColor = System.Drawing.Color.Black
        Me.Label22.Location = New System.Drawing.Point(11, 136)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(95, 13)
        Me.Label22.TabIndex = 5
        Me.Label22.Text = "Source depth (Km)"
        '
        'GG_AnglePathX
        '
        Me.GG_AnglePathX.BackColor = System.Drawing.SystemColors.Info
        Me.GG_AnglePathX.Location = New System.Drawing.Point(96, 213)
        Me.GG_AnglePathX.Name = "GG_AnglePathX"
        Me.GG_AnglePathX.Size = New System.Drawing.Size(185, 20)
        Me.GG_AnglePathX.TabIndex = 4
        '
        'AreaPlanes
        '
        Me.AreaPlanes.Controls.Add(Me.GAP_Nz)
        Me.AreaPlanes.Controls.Add(Me.Label35)
        Me.AreaPlanes.Controls.Add(Me.GAP_Ny)
        Me.AreaPlanes.Controls.Add(Me.Label34)
        Me.AreaPlanes.Controls.Add(Me.GAP_Nx)
        Me.AreaPlanes.Controls.Add(Me.Label33)
        Me.AreaPlanes.Controls.Add(Me.btnGAPChoose)
        Me.AreaPlanes.Controls.Add(Me.GAP_K2)
        Me.AreaPlanes.Controls.Add(Me.GAP_K1)
        Me.AreaPlanes.Controls.Add(Me.GAP_Vertex)
        Me.AreaPlanes.Controls.Add(Me.Label32)
        Me.AreaPlanes.Location = New System.Drawing.Point(4, 22)
        Me.AreaPlanes.Name = "AreaPlanes"
        Me.AreaPlanes.Padding = New System.Windows.Forms.Padding(3)
        Me.AreaPlanes.Size = New System.Drawing.Size(338, 410)
        Me.AreaPlanes.TabIndex = 4
        Me.AreaPlanes.Text = "Area Planes"
        Me.AreaPlanes.UseVisualStyleBackColor = True
        '
        'GAP_Nz
        '
        Me.GAP_Nz.AcceptsReturn = True
        Me.GAP_Nz.BackColor = System.Drawing.SystemColors.Info
        Me.GAP_Nz.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GAP_Nz.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GAP_Nz.Location = New System.Drawing.Point(259, 373)
        Me.GAP_Nz.Margin = New System.Windows.Forms.Padding(2)
        Me.GAP_Nz.MaxLength = 0
        Me.GAP_Nz.Name = "GAP_Nz"
        Me.GAP_Nz.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GAP_Nz.Size = New System.Drawing.Size(65, 20)
        Me.GAP_Nz.TabIndex = 100
        Me.GAP_Nz.Text = "1"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.ForeColor = System.Drawing.Color.Black
        Me.Label35.Location = New System.Drawing.Point(228, 376)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(20, 13)
        Me.Label35.TabIndex = 99
        Me.Label35.Text = "Nz"
        '
        'GAP_Ny
        '
        Me.GAP_Ny.AcceptsReturn = True
        Me.GAP_Ny.BackColor = System.Drawing.SystemColors.Info
        Me.GAP_Ny.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GAP_Ny.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GAP_Ny.Location = New System.Drawing.Point(259, 343)
        Me.GAP_Ny.Margin = New System.Windows.Forms.Padding(2)
        Me.GAP_Ny.MaxLength = 0
        Me.GAP_Ny.Name = "GAP_Ny"
        Me.GAP_Ny.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GAP_Ny.Size = New System.Drawing.Size(65, 20)
        Me.GAP_Ny.TabIndex = 98
        Me.GAP_Ny.Text = "0"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.ForeColor = System.Drawing.Color.Black
        Me.Label34.Location = New System.Drawing.Point(228, 346)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(20, 13)
        Me.Label34.TabIndex = 97
        Me.Label34.Text = "Ny"
        '
        'GAP_Nx
        '
        Me.GAP_Nx.AcceptsReturn = True
        Me.GAP_Nx.BackColor = System.Drawing.SystemColors.Info
        Me.GAP_Nx.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GAP_Nx.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GAP_Nx.Location = New System.Drawing.Point(259, 313)
        Me.GAP_Nx.Margin = New System.Windows.Forms.Padding(2)
        Me.GAP_Nx.MaxLength = 0
        Me.GAP_Nx.Name = "GAP_Nx"
        Me.GAP_Nx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GAP_Nx.Size = New System.Drawing.Size(65, 20)
        Me.GAP_Nx.TabIndex = 96
        Me.GAP_Nx.Text = "0"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.ForeColor = System.Drawing.Color.Black
        Me.Label33.Location = New System.Drawing.Point(228, 316)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(20, 13)
        Me.Label33.TabIndex = 95
        Me.Label33.Text = "Nx"
        '
        'btnGAPChoose
        '
        Me.btnGAPChoose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnGAPChoose.Location = New System.Drawing.Point(91, 368)
        Me.btnGAPChoose.Name = "btnGAPChoose"
        Me.btnGAPChoose.Size = New System.Drawing.Size(76, 27)
        Me.btnGAPChoose.TabIndex = 91
        Me.btnGAPChoose.Text = "Choose"
        Me.btnGAPChoose.UseVisualStyleBackColor = True
        '
        'GAP_K2
        '
        Me.GAP_K2.AcceptsReturn = True
        Me.GAP_K2.BackColor = System.Drawing.SystemColors.Info
        Me.GAP_K2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GAP_K2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GAP_K2.Location = New System.Drawing.Point(21, 373)
        Me.GAP_K2.Margin = New System.Windows.Forms.Padding(2)
        Me.GAP_K2.MaxLength = 0
        Me.GAP_K2.Name = "GAP_K2"
        Me.GAP_K2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GAP_K2.Size = New System.Drawing.Size(65, 20)
        Me.GAP_K2.TabIndex = 90
        Me.GAP_K2.Text = "0"
        '
        'GAP_K1
        '
        Me.GAP_K1.AcceptsReturn = True
        Me.GAP_K1.BackColor = System.Drawing.SystemColors.Info
        Me.GAP_K1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GAP_K1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GAP_K1.Location = New System.Drawing.Point(21, 345)
        Me.GAP_K1.Margin = New System.Windows.Forms.Padding(2)
        Me.GAP_K1.MaxLength = 0
        Me.GAP_K1.Name = "GAP_K1"
        Me.GAP_K1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GAP_K1.Size = New System.Drawing.Size(65, 20)
        Me.GAP_K1.TabIndex = 89
        Me.GAP_K1.Text = "0"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label32.Location = New System.Drawing.Point(21, 316)
        Me.Label32.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(114, 13)
        Me.Label32.TabIndex = 88
        Me.Label32.Text = "R = K1 * exp ( K2 * M )"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'lblCiudad
        '
        Me.lblCiudad.BackColor = System.Drawing.SystemColors.Info
        Me.lblCiudad.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCiudad.ForeColor = System.Drawing.Color.Black
        Me.lblCiudad.Location = New System.Drawing.Point(825, 591)
        Me.lblCiudad.Name = "lblCiudad"
        Me.lblCiudad.Size = New System.Drawing.Size(172, 20)
        Me.lblCiudad.TabIndex = 85
        '
        'chkEventSet
        '
        Me.chkEventSet.AutoSize = True
        Me.chkEventSet.Checked = True
        Me.chkEventSet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEventSet.ForeColor = System.Drawing.Color.Black
        Me.chkEventSet.Location = New System.Drawing.Point(390, 592)
        Me.chkEventSet.Name = "chkEventSet"
        Me.chkEventSet.Size = New System.Drawing.Size(140, 17)
        Me.chkEventSet.TabIndex = 86
        Me.chkEventSet.Text = "Show event set on click"
        Me.chkEventSet.UseVisualStyleBackColor = True
        '
        'Area_Long
        '
        Me.Area_Long.HeaderText = "Longitude"
        Me.Area_Long.Name = "Area_Long"
        Me.Area_Long.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Area_Lat
        '
        Me.Area_Lat.HeaderText = "Latitude"
        Me.Area_Lat.Name = "Area_Lat"
        Me.Area_Lat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Area_Prof
        '
        Me.Area_Prof.HeaderText = "Depth"
        Me.Area_Prof.Name = "Area_Prof"
        Me.Area_Prof.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Line_Long
        '
        Me.Line_Long.HeaderText = "Longitude"
        Me.Line_Long.Name = "Line_Long"
        Me.Line_Long.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Line_Lat
        '
        Me.Line_Lat.HeaderText = "Latitude"
        Me.Line_Lat.Name = "Line_Lat"
        Me.Line_Lat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Line_Depth
        '
        Me.Line_Depth.HeaderText = "Depth"
        Me.Line_Depth.Name = "Line_Depth"
        Me.Line_Depth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Longitude"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Latitude"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Depth"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'frmGeom
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1026, 621)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkEventSet)
        Me.Controls.Add(Me.lblCiudad)
        Me.Controls.Add(Me.TabGeometry)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Label4)
        Me.Controls.Add(Me.txtNV)
        Me.Controls.Add(Me.tabPlanes)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Rangeframe)
        Me.Controls.Add(Me.chkViva)
        Me.Controls.Add(Me.Combonom)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.Newdraw)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.TxtNreg)
        Me.Controls.Add(Label5)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Me.Txtregactiva)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(66, 51)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmGeom"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GEOMETRY OF THE SEISMIC SOURCES -  CRISIS98.1"
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.Pichy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picactual, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pichx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GA_Vertex, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GL_Vertex, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GAP_Vertex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Rangeframe.ResumeLayout(False)
        Me.Rangeframe.PerformLayout()
        Me.mnuEditar.ResumeLayout(False)
        Me.tabPlanes.ResumeLayout(False)
        Me.tpLonLat.ResumeLayout(False)
        Me.tpLonLat.PerformLayout()
        CType(Me.PicFuente, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSeveral.ResumeLayout(False)
        Me.tpSeveral.PerformLayout()
        CType(Me.Picglobal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabGeometry.ResumeLayout(False)
        Me.Area.ResumeLayout(False)
        Me.Area.PerformLayout()
        Me.Line.ResumeLayout(False)
        Me.Line.PerformLayout()
        Me.SSG.ResumeLayout(False)
        Me.SSG.PerformLayout()
        Me.Grid.ResumeLayout(False)
        Me.Grid.PerformLayout()
        Me.AreaPlanes.ResumeLayout(False)
        Me.AreaPlanes.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
