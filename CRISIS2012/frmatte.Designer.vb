<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmatte
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public cmdialog2Open As System.Windows.Forms.OpenFileDialog
    Public WithEvents TxtNMOD As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnuEditar As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents InsertRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteRow As System.Windows.Forms.ToolStripMenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle4 = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblIntensity = New System.Windows.Forms.Label()
        Me.cmdEditModel = New System.Windows.Forms.Button()
        Me.cmdDeleteModel = New System.Windows.Forms.Button()
        Me.cmdAddModel = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdialog2Open = New System.Windows.Forms.OpenFileDialog()
        Me.TxtNMOD = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblNREG = New System.Windows.Forms.Label()
        Me.Grid = New System.Windows.Forms.DataGridView()
        Me.Longitude = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Latitude = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Drawing = New System.Windows.Forms.TabPage()
        Me.grpParametric = New System.Windows.Forms.GroupBox()
        Me.optSpectrum = New System.Windows.Forms.RadioButton()
        Me.optAtt = New System.Windows.Forms.RadioButton()
        Me.txtDistance = New System.Windows.Forms.TextBox()
        Me.txtDepth = New System.Windows.Forms.TextBox()
        Me.txtMag = New System.Windows.Forms.TextBox()
        Me.numIt = New System.Windows.Forms.NumericUpDown()
        Me.cmdDrawAttenuation = New System.Windows.Forms.Button()
        Me.PicAtt = New System.Windows.Forms.PictureBox()
        Me.Source = New System.Windows.Forms.TabPage()
        Me.Draw = New System.Windows.Forms.Button()
        Me.lblciudad = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.CheckSE = New System.Windows.Forms.CheckBox()
        Me.OptActive = New System.Windows.Forms.RadioButton()
        Me.optAll = New System.Windows.Forms.RadioButton()
        Me.Checkmap = New System.Windows.Forms.CheckBox()
        Me.Checkcity = New System.Windows.Forms.CheckBox()
        Me.Checkgrid = New System.Windows.Forms.CheckBox()
        Me.numRegActiva = New System.Windows.Forms.NumericUpDown()
        Me.TxtRegActiva = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PicFuente = New System.Windows.Forms.PictureBox()
        Me.General = New System.Windows.Forms.TabPage()
        Me.lblGeneralModel = New System.Windows.Forms.Label()
        Me.comboGeneralModel = New System.Windows.Forms.ComboBox()
        Me.Particular = New System.Windows.Forms.TabPage()
        Me.cmdSHP = New System.Windows.Forms.Button()
        Me.lblNoSpecialRegions = New System.Windows.Forms.Label()
        Me.lblAssignedSpecialModel = New System.Windows.Forms.Label()
        Me.comboParticularModel = New System.Windows.Forms.ComboBox()
        Me.lblNV = New System.Windows.Forms.Label()
        Me.Comnewname = New System.Windows.Forms.Button()
        Me.cmdAddPol = New System.Windows.Forms.Button()
        Me.cmdDelPol = New System.Windows.Forms.Button()
        Me.Combonom = New System.Windows.Forms.ComboBox()
        Me.lblPolActivo = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.comboAvailable = New System.Windows.Forms.ComboBox()
        Me.mnuEditar = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InsertRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblNT = New System.Windows.Forms.Label()
        Me.tab1 = New System.Windows.Forms.TabControl()
        Me.Description = New System.Windows.Forms.TabPage()
        Me.dgDescription = New System.Windows.Forms.DataGridView()
        Me.Topic = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Info = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabModelos = New System.Windows.Forms.TabControl()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        Me.lblCurrentModel = New System.Windows.Forms.Label()
        Dim Label18 As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim Label17 As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim Label5 As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim lblallregions As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim Label14 As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim Label7 As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim lblNpolaten As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim Label10 As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim Label5_REGION As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim Label4_REGION As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim Label16_REGION As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Drawing.SuspendLayout()
        Me.grpParametric.SuspendLayout()
        CType(Me.numIt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicAtt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Source.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.numRegActiva, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicFuente, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.General.SuspendLayout()
        Me.Particular.SuspendLayout()
        Me.mnuEditar.SuspendLayout()
        Me.tab1.SuspendLayout()
        Me.Description.SuspendLayout()
        CType(Me.dgDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabModelos.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label18
        '
        Label18.AutoSize = True
        Label18.BackColor = System.Drawing.SystemColors.Control
        Label18.Cursor = System.Windows.Forms.Cursors.Default
        Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Label18.Location = New System.Drawing.Point(315, 9)
        Label18.Name = "Label2"
        Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label18.Size = New System.Drawing.Size(122, 17)
        Label18.TabIndex = 39
        Label18.Text = "Attenuation tables"
        '
        'Label17
        '
        Label17.AutoSize = True
        Label17.BackColor = System.Drawing.SystemColors.Control
        Label17.Cursor = System.Windows.Forms.Cursors.Default
        Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Label17.Location = New System.Drawing.Point(13, 74)
        Label17.Name = "Label1"
        Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label17.Size = New System.Drawing.Size(115, 17)
        Label17.TabIndex = 38
        Label17.Text = "Attenuation table"
        '
        'Label5
        '
        Label5.AutoSize = True
        Label5.Location = New System.Drawing.Point(196, 20)
        Label5.Name = "Label13"
        Label5.Size = New System.Drawing.Size(80, 17)
        Label5.TabIndex = 74
        Label5.Text = "Spect. Ord."
        Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblallregions
        '
        lblallregions.AutoSize = True
        lblallregions.BackColor = System.Drawing.Color.Transparent
        lblallregions.Cursor = System.Windows.Forms.Cursors.Default
        lblallregions.ForeColor = System.Drawing.SystemColors.WindowText
        lblallregions.Location = New System.Drawing.Point(22, 68)
        lblallregions.Name = "lblallregions"
        lblallregions.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblallregions.Size = New System.Drawing.Size(345, 17)
        lblallregions.TabIndex = 34
        lblallregions.Text = "General attenuation model assigned to active source:"
        '
        'Label14
        '
        Label14.AutoSize = True
        Label14.BackColor = System.Drawing.Color.Transparent
        Label14.Cursor = System.Windows.Forms.Cursors.Default
        Label14.ForeColor = System.Drawing.Color.Red
        Label14.Location = New System.Drawing.Point(53, 393)
        Label14.Name = "Label14"
        Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label14.Size = New System.Drawing.Size(217, 17)
        Label14.TabIndex = 78
        Label14.Text = "Vertex in counter-clockwise order"
        Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Label7.AutoSize = True
        Label7.BackColor = System.Drawing.Color.Transparent
        Label7.Cursor = System.Windows.Forms.Cursors.Default
        Label7.ForeColor = System.Drawing.SystemColors.WindowText
        Label7.Location = New System.Drawing.Point(22, 14)
        Label7.Name = "Label7"
        Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label7.Size = New System.Drawing.Size(138, 17)
        Label7.TabIndex = 77
        Label7.Text = "Active special region"
        '
        'lblNpolaten
        '
        lblNpolaten.AutoSize = True
        lblNpolaten.BackColor = System.Drawing.Color.Transparent
        lblNpolaten.Cursor = System.Windows.Forms.Cursors.Default
        lblNpolaten.ForeColor = System.Drawing.SystemColors.ControlText
        lblNpolaten.Location = New System.Drawing.Point(211, 14)
        lblNpolaten.Name = "lblNpolaten"
        lblNpolaten.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblNpolaten.Size = New System.Drawing.Size(173, 17)
        lblNpolaten.TabIndex = 76
        lblNpolaten.Text = "Number of special regions"
        '
        'Label10
        '
        Label10.AutoSize = True
        Label10.BackColor = System.Drawing.Color.Transparent
        Label10.Cursor = System.Windows.Forms.Cursors.Default
        Label10.ForeColor = System.Drawing.SystemColors.WindowText
        Label10.Location = New System.Drawing.Point(22, 68)
        Label10.Name = "Label10"
        Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label10.Size = New System.Drawing.Size(273, 17)
        Label10.TabIndex = 82
        Label10.Text = "Attenuation model assigned to this region:"
        '
        'Label5_REGION
        '
        Label5_REGION.AutoSize = True
        Label5_REGION.Location = New System.Drawing.Point(198, 45)
        Label5_REGION.Name = "Label5"
        Label5_REGION.Size = New System.Drawing.Size(80, 17)
        Label5_REGION.TabIndex = 81
        Label5_REGION.Text = "Depth (Km)"
        Label5_REGION.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4_REGION
        '
        Label4_REGION.AutoSize = True
        Label4_REGION.Location = New System.Drawing.Point(54, 20)
        Label4_REGION.Name = "Label4"
        Label4_REGION.Size = New System.Drawing.Size(74, 17)
        Label4_REGION.TabIndex = 80
        Label4_REGION.Text = "Magnitude"
        Label4_REGION.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16_REGION
        '
        Label16_REGION.AutoSize = True
        Label16_REGION.Location = New System.Drawing.Point(7, 45)
        Label16_REGION.Name = "Label16"
        Label16_REGION.Size = New System.Drawing.Size(132, 17)
        Label16_REGION.TabIndex = 84
        Label16_REGION.Text = "Epic. Distance (Km)"
        Label16_REGION.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblIntensity
        '
        Me.lblIntensity.Location = New System.Drawing.Point(21, 94)
        Me.lblIntensity.Name = "lblIntensity"
        Me.lblIntensity.Size = New System.Drawing.Size(490, 19)
        Me.lblIntensity.TabIndex = 82
        Me.lblIntensity.Text = "Intensity for T=1.000 (cm/s/s)"
        Me.lblIntensity.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdEditModel
        '
        Me.cmdEditModel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEditModel.ForeColor = System.Drawing.Color.Black
        Me.cmdEditModel.Location = New System.Drawing.Point(261, 39)
        Me.cmdEditModel.Name = "cmdEditModel"
        Me.cmdEditModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEditModel.Size = New System.Drawing.Size(113, 25)
        Me.cmdEditModel.TabIndex = 55
        Me.cmdEditModel.Text = "Edit model"
        Me.cmdEditModel.UseVisualStyleBackColor = True
        '
        'cmdDeleteModel
        '
        Me.cmdDeleteModel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeleteModel.ForeColor = System.Drawing.Color.Black
        Me.cmdDeleteModel.Location = New System.Drawing.Point(381, 39)
        Me.cmdDeleteModel.Name = "cmdDeleteModel"
        Me.cmdDeleteModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteModel.Size = New System.Drawing.Size(113, 25)
        Me.cmdDeleteModel.TabIndex = 2
        Me.cmdDeleteModel.Text = "Delete model"
        Me.ToolTip1.SetToolTip(Me.cmdDeleteModel, "Delete the selected attenuation model")
        Me.cmdDeleteModel.UseVisualStyleBackColor = True
        '
        'cmdAddModel
        '
        Me.cmdAddModel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddModel.ForeColor = System.Drawing.Color.Black
        Me.cmdAddModel.Location = New System.Drawing.Point(141, 39)
        Me.cmdAddModel.Name = "cmdAddModel"
        Me.cmdAddModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddModel.Size = New System.Drawing.Size(113, 25)
        Me.cmdAddModel.TabIndex = 1
        Me.cmdAddModel.Text = "Add model"
        Me.cmdAddModel.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.AutoSize = True
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(898, 39)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(70, 27)
        Me.cmdExit.TabIndex = 3
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'TxtNMOD
        '
        Me.TxtNMOD.BackColor = System.Drawing.SystemColors.Info
        Me.TxtNMOD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TxtNMOD.Cursor = System.Windows.Forms.Cursors.Default
        Me.TxtNMOD.Enabled = False
        Me.TxtNMOD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TxtNMOD.Location = New System.Drawing.Point(452, 5)
        Me.TxtNMOD.Name = "TxtNMOD"
        Me.TxtNMOD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtNMOD.Size = New System.Drawing.Size(43, 20)
        Me.TxtNMOD.TabIndex = 41
        Me.TxtNMOD.Text = "1"
        Me.TxtNMOD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.TxtNMOD, "Number of attenuation models available")
        '
        'lblNREG
        '
        Me.lblNREG.BackColor = System.Drawing.SystemColors.Info
        Me.lblNREG.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNREG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNREG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNREG.Location = New System.Drawing.Point(205, 40)
        Me.lblNREG.Name = "lblNREG"
        Me.lblNREG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNREG.Size = New System.Drawing.Size(26, 17)
        Me.lblNREG.TabIndex = 56
        Me.lblNREG.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.lblNREG, "Total number of sources")
        '
        'Grid
        '
        Me.Grid.AllowUserToAddRows = False
        Me.Grid.AllowUserToDeleteRows = False
        Me.Grid.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.Grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Longitude, Me.Latitude})
        Me.Grid.Location = New System.Drawing.Point(22, 152)
        Me.Grid.Name = "Grid"
        Me.Grid.RowHeadersVisible = False
        Me.Grid.RowTemplate.Height = 24
        Me.Grid.Size = New System.Drawing.Size(272, 233)
        Me.Grid.TabIndex = 79
        Me.ToolTip1.SetToolTip(Me.Grid, "Use this control to define the special attenuation region to which a special atte" & _
                "nuation model will be assigned. Use right mouse button to insert or delete rows")
        '
        'Longitude
        '
        Me.Longitude.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Longitude.DefaultCellStyle = DataGridViewCellStyle2
        Me.Longitude.HeaderText = "Long"
        Me.Longitude.Name = "Longitude"
        Me.Longitude.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Latitude
        '
        Me.Latitude.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Latitude.DefaultCellStyle = DataGridViewCellStyle3
        Me.Latitude.HeaderText = "Lat"
        Me.Latitude.Name = "Latitude"
        Me.Latitude.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Drawing
        '
        Me.Drawing.BackColor = System.Drawing.Color.Transparent
        Me.Drawing.Controls.Add(Me.grpParametric)
        Me.Drawing.Controls.Add(Me.cmdDrawAttenuation)
        Me.Drawing.Controls.Add(Me.lblIntensity)
        Me.Drawing.Controls.Add(Me.PicAtt)
        Me.Drawing.Location = New System.Drawing.Point(4, 25)
        Me.Drawing.Name = "Drawing"
        Me.Drawing.Padding = New System.Windows.Forms.Padding(3)
        Me.Drawing.Size = New System.Drawing.Size(525, 420)
        Me.Drawing.TabIndex = 1
        Me.Drawing.Text = "Plot of attenuation relation"
        Me.ToolTip1.SetToolTip(Me.Drawing, "See a plot of the selected attenuation model")
        Me.Drawing.UseVisualStyleBackColor = True
        '
        'grpParametric
        '
        Me.grpParametric.Controls.Add(Me.optSpectrum)
        Me.grpParametric.Controls.Add(Me.optAtt)
        Me.grpParametric.Controls.Add(Me.txtDistance)
        Me.grpParametric.Controls.Add(Label16_REGION)
        Me.grpParametric.Controls.Add(Me.txtDepth)
        Me.grpParametric.Controls.Add(Me.txtMag)
        Me.grpParametric.Controls.Add(Label5_REGION)
        Me.grpParametric.Controls.Add(Label4_REGION)
        Me.grpParametric.Controls.Add(Me.numIt)
        Me.grpParametric.Controls.Add(Label5)
        Me.grpParametric.Location = New System.Drawing.Point(6, 9)
        Me.grpParametric.Name = "grpParametric"
        Me.grpParametric.Size = New System.Drawing.Size(449, 70)
        Me.grpParametric.TabIndex = 87
        Me.grpParametric.TabStop = False
        Me.grpParametric.Text = "Parameters"
        '
        'optSpectrum
        '
        Me.optSpectrum.AutoSize = True
        Me.optSpectrum.Location = New System.Drawing.Point(347, 43)
        Me.optSpectrum.Name = "optSpectrum"
        Me.optSpectrum.Size = New System.Drawing.Size(89, 21)
        Me.optSpectrum.TabIndex = 87
        Me.optSpectrum.Text = "Spectrum"
        Me.optSpectrum.UseVisualStyleBackColor = True
        '
        'optAtt
        '
        Me.optAtt.AutoSize = True
        Me.optAtt.Checked = True
        Me.optAtt.Location = New System.Drawing.Point(347, 18)
        Me.optAtt.Name = "optAtt"
        Me.optAtt.Size = New System.Drawing.Size(89, 21)
        Me.optAtt.TabIndex = 86
        Me.optAtt.TabStop = True
        Me.optAtt.Text = "Att. curve"
        Me.optAtt.UseVisualStyleBackColor = True
        '
        'txtDistance
        '
        Me.txtDistance.BackColor = System.Drawing.SystemColors.Info
        Me.txtDistance.Location = New System.Drawing.Point(139, 42)
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(53, 22)
        Me.txtDistance.TabIndex = 85
        Me.txtDistance.Text = "20"
        Me.txtDistance.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDepth
        '
        Me.txtDepth.BackColor = System.Drawing.SystemColors.Info
        Me.txtDepth.Location = New System.Drawing.Point(282, 42)
        Me.txtDepth.Name = "txtDepth"
        Me.txtDepth.Size = New System.Drawing.Size(53, 22)
        Me.txtDepth.TabIndex = 83
        Me.txtDepth.Text = "10"
        Me.txtDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMag
        '
        Me.txtMag.BackColor = System.Drawing.SystemColors.Info
        Me.txtMag.Location = New System.Drawing.Point(138, 17)
        Me.txtMag.Name = "txtMag"
        Me.txtMag.Size = New System.Drawing.Size(53, 22)
        Me.txtMag.TabIndex = 82
        Me.txtMag.Text = "7"
        Me.txtMag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'numIt
        '
        Me.numIt.BackColor = System.Drawing.SystemColors.Info
        Me.numIt.Location = New System.Drawing.Point(282, 17)
        Me.numIt.Name = "numIt"
        Me.numIt.ReadOnly = True
        Me.numIt.Size = New System.Drawing.Size(53, 22)
        Me.numIt.TabIndex = 78
        Me.numIt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdDrawAttenuation
        '
        Me.cmdDrawAttenuation.AutoSize = True
        Me.cmdDrawAttenuation.ForeColor = System.Drawing.Color.Black
        Me.cmdDrawAttenuation.Location = New System.Drawing.Point(461, 16)
        Me.cmdDrawAttenuation.Name = "cmdDrawAttenuation"
        Me.cmdDrawAttenuation.Size = New System.Drawing.Size(50, 27)
        Me.cmdDrawAttenuation.TabIndex = 85
        Me.cmdDrawAttenuation.Text = "Draw"
        Me.cmdDrawAttenuation.UseVisualStyleBackColor = True
        '
        'PicAtt
        '
        Me.PicAtt.BackColor = System.Drawing.SystemColors.Info
        Me.PicAtt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicAtt.Location = New System.Drawing.Point(21, 116)
        Me.PicAtt.Name = "PicAtt"
        Me.PicAtt.Size = New System.Drawing.Size(490, 295)
        Me.PicAtt.TabIndex = 80
        Me.PicAtt.TabStop = False
        '
        'Source
        '
        Me.Source.BackColor = System.Drawing.Color.Transparent
        Me.Source.Controls.Add(Me.Draw)
        Me.Source.Controls.Add(Me.lblciudad)
        Me.Source.Controls.Add(Me.Frame1)
        Me.Source.Controls.Add(Me.numRegActiva)
        Me.Source.Controls.Add(Me.TxtRegActiva)
        Me.Source.Controls.Add(Me.Label11)
        Me.Source.Controls.Add(Me.lblNREG)
        Me.Source.Controls.Add(Me.Label9)
        Me.Source.Controls.Add(Me.Label6)
        Me.Source.Controls.Add(Me.Label3)
        Me.Source.Controls.Add(Me.PicFuente)
        Me.Source.Location = New System.Drawing.Point(4, 25)
        Me.Source.Name = "Source"
        Me.Source.Padding = New System.Windows.Forms.Padding(3)
        Me.Source.Size = New System.Drawing.Size(525, 420)
        Me.Source.TabIndex = 0
        Me.Source.Text = "Source for model assignment"
        Me.ToolTip1.SetToolTip(Me.Source, "Choose a source to assign it an attenuation model")
        Me.Source.UseVisualStyleBackColor = True
        '
        'Draw
        '
        Me.Draw.BackColor = System.Drawing.SystemColors.Control
        Me.Draw.Cursor = System.Windows.Forms.Cursors.Default
        Me.Draw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Draw.Location = New System.Drawing.Point(33, 366)
        Me.Draw.Name = "Draw"
        Me.Draw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Draw.Size = New System.Drawing.Size(70, 27)
        Me.Draw.TabIndex = 62
        Me.Draw.Text = "Draw"
        Me.Draw.UseVisualStyleBackColor = True
        '
        'lblciudad
        '
        Me.lblciudad.AutoEllipsis = True
        Me.lblciudad.BackColor = System.Drawing.SystemColors.Info
        Me.lblciudad.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblciudad.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblciudad.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblciudad.Location = New System.Drawing.Point(133, 396)
        Me.lblciudad.Name = "lblciudad"
        Me.lblciudad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblciudad.Size = New System.Drawing.Size(326, 18)
        Me.lblciudad.TabIndex = 61
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.Color.Transparent
        Me.Frame1.Controls.Add(Me.CheckSE)
        Me.Frame1.Controls.Add(Me.OptActive)
        Me.Frame1.Controls.Add(Me.optAll)
        Me.Frame1.Controls.Add(Me.Checkmap)
        Me.Frame1.Controls.Add(Me.Checkcity)
        Me.Frame1.Controls.Add(Me.Checkgrid)
        Me.Frame1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Frame1.Location = New System.Drawing.Point(6, 72)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(120, 175)
        Me.Frame1.TabIndex = 60
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Draw options"
        '
        'CheckSE
        '
        Me.CheckSE.AutoSize = True
        Me.CheckSE.BackColor = System.Drawing.Color.Transparent
        Me.CheckSE.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckSE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckSE.Location = New System.Drawing.Point(23, 145)
        Me.CheckSE.Name = "CheckSE"
        Me.CheckSE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckSE.Size = New System.Drawing.Size(100, 21)
        Me.CheckSE.TabIndex = 20
        Me.CheckSE.Text = "Site effects"
        Me.ToolTip1.SetToolTip(Me.CheckSE, "Display site-effects grids")
        Me.CheckSE.UseVisualStyleBackColor = False
        '
        'OptActive
        '
        Me.OptActive.AutoSize = True
        Me.OptActive.BackColor = System.Drawing.Color.Transparent
        Me.OptActive.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptActive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptActive.Location = New System.Drawing.Point(23, 25)
        Me.OptActive.Name = "OptActive"
        Me.OptActive.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptActive.Size = New System.Drawing.Size(67, 21)
        Me.OptActive.TabIndex = 15
        Me.OptActive.TabStop = True
        Me.OptActive.Text = "Active"
        Me.OptActive.UseVisualStyleBackColor = False
        '
        'optAll
        '
        Me.optAll.AutoSize = True
        Me.optAll.BackColor = System.Drawing.Color.Transparent
        Me.optAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAll.Location = New System.Drawing.Point(23, 49)
        Me.optAll.Name = "optAll"
        Me.optAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAll.Size = New System.Drawing.Size(44, 21)
        Me.optAll.TabIndex = 16
        Me.optAll.TabStop = True
        Me.optAll.Text = "All"
        Me.optAll.UseVisualStyleBackColor = False
        '
        'Checkmap
        '
        Me.Checkmap.AutoSize = True
        Me.Checkmap.BackColor = System.Drawing.Color.Transparent
        Me.Checkmap.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checkmap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checkmap.Location = New System.Drawing.Point(23, 121)
        Me.Checkmap.Name = "Checkmap"
        Me.Checkmap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checkmap.Size = New System.Drawing.Size(57, 21)
        Me.Checkmap.TabIndex = 19
        Me.Checkmap.Text = "Map"
        Me.Checkmap.UseVisualStyleBackColor = False
        '
        'Checkcity
        '
        Me.Checkcity.AutoSize = True
        Me.Checkcity.BackColor = System.Drawing.Color.Transparent
        Me.Checkcity.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checkcity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checkcity.Location = New System.Drawing.Point(23, 97)
        Me.Checkcity.Name = "Checkcity"
        Me.Checkcity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checkcity.Size = New System.Drawing.Size(64, 21)
        Me.Checkcity.TabIndex = 18
        Me.Checkcity.Text = "Cities"
        Me.Checkcity.UseVisualStyleBackColor = False
        '
        'Checkgrid
        '
        Me.Checkgrid.AutoSize = True
        Me.Checkgrid.BackColor = System.Drawing.Color.Transparent
        Me.Checkgrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checkgrid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checkgrid.Location = New System.Drawing.Point(23, 73)
        Me.Checkgrid.Name = "Checkgrid"
        Me.Checkgrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checkgrid.Size = New System.Drawing.Size(57, 21)
        Me.Checkgrid.TabIndex = 17
        Me.Checkgrid.Text = "Grid"
        Me.Checkgrid.UseVisualStyleBackColor = False
        '
        'numRegActiva
        '
        Me.numRegActiva.BackColor = System.Drawing.SystemColors.Info
        Me.numRegActiva.Location = New System.Drawing.Point(133, 38)
        Me.numRegActiva.Name = "numRegActiva"
        Me.numRegActiva.ReadOnly = True
        Me.numRegActiva.Size = New System.Drawing.Size(42, 22)
        Me.numRegActiva.TabIndex = 59
        Me.numRegActiva.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TxtRegActiva
        '
        Me.TxtRegActiva.BackColor = System.Drawing.SystemColors.Info
        Me.TxtRegActiva.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TxtRegActiva.Cursor = System.Windows.Forms.Cursors.Default
        Me.TxtRegActiva.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TxtRegActiva.Location = New System.Drawing.Point(133, 12)
        Me.TxtRegActiva.Name = "TxtRegActiva"
        Me.TxtRegActiva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtRegActiva.Size = New System.Drawing.Size(326, 19)
        Me.TxtRegActiva.TabIndex = 58
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label11.Location = New System.Drawing.Point(239, 42)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(58, 17)
        Me.Label11.TabIndex = 57
        Me.Label11.Text = "sources"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label9.Location = New System.Drawing.Point(182, 42)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(20, 17)
        Me.Label9.TabIndex = 55
        Me.Label9.Text = "of"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label6.Location = New System.Drawing.Point(33, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(92, 17)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "Source name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(33, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(93, 17)
        Me.Label3.TabIndex = 53
        Me.Label3.Text = "Active source"
        '
        'PicFuente
        '
        Me.PicFuente.BackColor = System.Drawing.SystemColors.Info
        Me.PicFuente.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicFuente.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicFuente.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicFuente.Location = New System.Drawing.Point(133, 74)
        Me.PicFuente.Name = "PicFuente"
        Me.PicFuente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicFuente.Size = New System.Drawing.Size(326, 319)
        Me.PicFuente.TabIndex = 33
        Me.PicFuente.TabStop = False
        '
        'General
        '
        Me.General.BackColor = System.Drawing.Color.Transparent
        Me.General.Controls.Add(Me.lblGeneralModel)
        Me.General.Controls.Add(Me.comboGeneralModel)
        Me.General.Controls.Add(lblallregions)
        Me.General.Location = New System.Drawing.Point(4, 25)
        Me.General.Name = "General"
        Me.General.Padding = New System.Windows.Forms.Padding(3)
        Me.General.Size = New System.Drawing.Size(441, 420)
        Me.General.TabIndex = 0
        Me.General.Text = "General model"
        Me.ToolTip1.SetToolTip(Me.General, "Select an attenuation model an assign it to the active source")
        Me.General.UseVisualStyleBackColor = True
        '
        'lblGeneralModel
        '
        Me.lblGeneralModel.BackColor = System.Drawing.SystemColors.Info
        Me.lblGeneralModel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblGeneralModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGeneralModel.Enabled = False
        Me.lblGeneralModel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGeneralModel.Location = New System.Drawing.Point(396, 66)
        Me.lblGeneralModel.Name = "lblGeneralModel"
        Me.lblGeneralModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGeneralModel.Size = New System.Drawing.Size(26, 17)
        Me.lblGeneralModel.TabIndex = 84
        Me.lblGeneralModel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'comboGeneralModel
        '
        Me.comboGeneralModel.BackColor = System.Drawing.SystemColors.Info
        Me.comboGeneralModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboGeneralModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboGeneralModel.ForeColor = System.Drawing.Color.Black
        Me.comboGeneralModel.Location = New System.Drawing.Point(22, 88)
        Me.comboGeneralModel.Name = "comboGeneralModel"
        Me.comboGeneralModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboGeneralModel.Size = New System.Drawing.Size(400, 24)
        Me.comboGeneralModel.TabIndex = 33
        Me.ToolTip1.SetToolTip(Me.comboGeneralModel, "Chhose an attenuation model, which will be assigned to the active source")
        '
        'Particular
        '
        Me.Particular.BackColor = System.Drawing.Color.Transparent
        Me.Particular.Controls.Add(Me.cmdSHP)
        Me.Particular.Controls.Add(Me.lblNoSpecialRegions)
        Me.Particular.Controls.Add(Me.lblAssignedSpecialModel)
        Me.Particular.Controls.Add(Me.comboParticularModel)
        Me.Particular.Controls.Add(Label10)
        Me.Particular.Controls.Add(Me.lblNV)
        Me.Particular.Controls.Add(Me.Grid)
        Me.Particular.Controls.Add(Me.Comnewname)
        Me.Particular.Controls.Add(Me.cmdAddPol)
        Me.Particular.Controls.Add(Me.cmdDelPol)
        Me.Particular.Controls.Add(Me.Combonom)
        Me.Particular.Controls.Add(Label14)
        Me.Particular.Controls.Add(Label7)
        Me.Particular.Controls.Add(Me.lblPolActivo)
        Me.Particular.Controls.Add(Me.Label15)
        Me.Particular.Controls.Add(lblNpolaten)
        Me.Particular.Location = New System.Drawing.Point(4, 25)
        Me.Particular.Name = "Particular"
        Me.Particular.Padding = New System.Windows.Forms.Padding(3)
        Me.Particular.Size = New System.Drawing.Size(441, 420)
        Me.Particular.TabIndex = 1
        Me.Particular.Text = "Special regions and attenuation models"
        Me.ToolTip1.SetToolTip(Me.Particular, "Define particular attenuation regions and assign them an attenuation model")
        Me.Particular.UseVisualStyleBackColor = True
        '
        'cmdSHP
        '
        Me.cmdSHP.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSHP.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSHP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSHP.Location = New System.Drawing.Point(311, 188)
        Me.cmdSHP.Name = "cmdSHP"
        Me.cmdSHP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSHP.Size = New System.Drawing.Size(115, 27)
        Me.cmdSHP.TabIndex = 85
        Me.cmdSHP.Text = "Import SHP"
        Me.ToolTip1.SetToolTip(Me.cmdSHP, "Add a special attenuation region")
        Me.cmdSHP.UseVisualStyleBackColor = True
        '
        'lblNoSpecialRegions
        '
        Me.lblNoSpecialRegions.BackColor = System.Drawing.SystemColors.Info
        Me.lblNoSpecialRegions.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNoSpecialRegions.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNoSpecialRegions.Enabled = False
        Me.lblNoSpecialRegions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNoSpecialRegions.Location = New System.Drawing.Point(396, 14)
        Me.lblNoSpecialRegions.Name = "lblNoSpecialRegions"
        Me.lblNoSpecialRegions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNoSpecialRegions.Size = New System.Drawing.Size(26, 17)
        Me.lblNoSpecialRegions.TabIndex = 84
        Me.lblNoSpecialRegions.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAssignedSpecialModel
        '
        Me.lblAssignedSpecialModel.BackColor = System.Drawing.SystemColors.Info
        Me.lblAssignedSpecialModel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAssignedSpecialModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAssignedSpecialModel.Enabled = False
        Me.lblAssignedSpecialModel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAssignedSpecialModel.Location = New System.Drawing.Point(396, 66)
        Me.lblAssignedSpecialModel.Name = "lblAssignedSpecialModel"
        Me.lblAssignedSpecialModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAssignedSpecialModel.Size = New System.Drawing.Size(26, 17)
        Me.lblAssignedSpecialModel.TabIndex = 83
        Me.lblAssignedSpecialModel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'comboParticularModel
        '
        Me.comboParticularModel.BackColor = System.Drawing.SystemColors.Info
        Me.comboParticularModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboParticularModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboParticularModel.ForeColor = System.Drawing.Color.Black
        Me.comboParticularModel.Location = New System.Drawing.Point(22, 88)
        Me.comboParticularModel.Name = "comboParticularModel"
        Me.comboParticularModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboParticularModel.Size = New System.Drawing.Size(400, 24)
        Me.comboParticularModel.TabIndex = 81
        '
        'lblNV
        '
        Me.lblNV.BackColor = System.Drawing.SystemColors.Info
        Me.lblNV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNV.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNV.Enabled = False
        Me.lblNV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNV.Location = New System.Drawing.Point(74, 126)
        Me.lblNV.Name = "lblNV"
        Me.lblNV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNV.Size = New System.Drawing.Size(26, 17)
        Me.lblNV.TabIndex = 80
        Me.lblNV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Comnewname
        '
        Me.Comnewname.AutoSize = True
        Me.Comnewname.BackColor = System.Drawing.SystemColors.Control
        Me.Comnewname.Cursor = System.Windows.Forms.Cursors.Default
        Me.Comnewname.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Comnewname.Location = New System.Drawing.Point(311, 254)
        Me.Comnewname.Name = "Comnewname"
        Me.Comnewname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Comnewname.Size = New System.Drawing.Size(115, 27)
        Me.Comnewname.TabIndex = 72
        Me.Comnewname.Text = "Rename region"
        Me.ToolTip1.SetToolTip(Me.Comnewname, "Rename a special attenuation region")
        Me.Comnewname.UseVisualStyleBackColor = True
        '
        'cmdAddPol
        '
        Me.cmdAddPol.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddPol.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddPol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddPol.Location = New System.Drawing.Point(311, 154)
        Me.cmdAddPol.Name = "cmdAddPol"
        Me.cmdAddPol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddPol.Size = New System.Drawing.Size(115, 27)
        Me.cmdAddPol.TabIndex = 69
        Me.cmdAddPol.Text = "Add region"
        Me.ToolTip1.SetToolTip(Me.cmdAddPol, "Add a special attenuation region")
        Me.cmdAddPol.UseVisualStyleBackColor = True
        '
        'cmdDelPol
        '
        Me.cmdDelPol.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelPol.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelPol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelPol.Location = New System.Drawing.Point(311, 220)
        Me.cmdDelPol.Name = "cmdDelPol"
        Me.cmdDelPol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelPol.Size = New System.Drawing.Size(115, 27)
        Me.cmdDelPol.TabIndex = 70
        Me.cmdDelPol.Text = "Del region"
        Me.ToolTip1.SetToolTip(Me.cmdDelPol, "Delete a special attenuation region")
        Me.cmdDelPol.UseVisualStyleBackColor = True
        '
        'Combonom
        '
        Me.Combonom.BackColor = System.Drawing.SystemColors.Info
        Me.Combonom.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combonom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combonom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combonom.Location = New System.Drawing.Point(22, 38)
        Me.Combonom.Name = "Combonom"
        Me.Combonom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combonom.Size = New System.Drawing.Size(400, 24)
        Me.Combonom.TabIndex = 71
        '
        'lblPolActivo
        '
        Me.lblPolActivo.BackColor = System.Drawing.SystemColors.Info
        Me.lblPolActivo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPolActivo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPolActivo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPolActivo.Location = New System.Drawing.Point(161, 14)
        Me.lblPolActivo.Name = "lblPolActivo"
        Me.lblPolActivo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPolActivo.Size = New System.Drawing.Size(26, 17)
        Me.lblPolActivo.TabIndex = 75
        Me.lblPolActivo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label15.Location = New System.Drawing.Point(25, 128)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(48, 17)
        Me.Label15.TabIndex = 74
        Me.Label15.Text = "Vertex"
        '
        'comboAvailable
        '
        Me.comboAvailable.BackColor = System.Drawing.SystemColors.Info
        Me.comboAvailable.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboAvailable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboAvailable.ForeColor = System.Drawing.Color.Black
        Me.comboAvailable.Location = New System.Drawing.Point(190, 69)
        Me.comboAvailable.Name = "comboAvailable"
        Me.comboAvailable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboAvailable.Size = New System.Drawing.Size(305, 24)
        Me.comboAvailable.TabIndex = 79
        Me.ToolTip1.SetToolTip(Me.comboAvailable, "Chhose an attenuation model, which will be assigned to the active source")
        '
        'mnuEditar
        '
        Me.mnuEditar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertRow, Me.DeleteRow})
        Me.mnuEditar.Name = "mnuEditar"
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
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(9, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(195, 17)
        Me.Label8.TabIndex = 40
        Me.Label8.Text = "Number of spectral ordinates "
        '
        'lblNT
        '
        Me.lblNT.BackColor = System.Drawing.SystemColors.Info
        Me.lblNT.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNT.Enabled = False
        Me.lblNT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNT.Location = New System.Drawing.Point(228, 7)
        Me.lblNT.Name = "lblNT"
        Me.lblNT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNT.Size = New System.Drawing.Size(26, 17)
        Me.lblNT.TabIndex = 67
        Me.lblNT.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tab1
        '
        Me.tab1.Controls.Add(Me.Drawing)
        Me.tab1.Controls.Add(Me.Source)
        Me.tab1.Controls.Add(Me.Description)
        Me.tab1.Location = New System.Drawing.Point(12, 108)
        Me.tab1.Name = "tab1"
        Me.tab1.SelectedIndex = 0
        Me.tab1.Size = New System.Drawing.Size(533, 449)
        Me.tab1.TabIndex = 76
        '
        'Description
        '
        Me.Description.Controls.Add(Me.dgDescription)
        Me.Description.Location = New System.Drawing.Point(4, 25)
        Me.Description.Name = "Description"
        Me.Description.Size = New System.Drawing.Size(525, 420)
        Me.Description.TabIndex = 2
        Me.Description.Text = "GMPE description"
        Me.Description.UseVisualStyleBackColor = True
        '
        'dgDescription
        '
        Me.dgDescription.AllowUserToAddRows = False
        Me.dgDescription.AllowUserToDeleteRows = False
        Me.dgDescription.AllowUserToOrderColumns = True
        Me.dgDescription.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.dgDescription.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgDescription.ColumnHeadersVisible = False
        Me.dgDescription.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Topic, Me.Info})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgDescription.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgDescription.Location = New System.Drawing.Point(0, 0)
        Me.dgDescription.Name = "dgDescription"
        Me.dgDescription.RowHeadersVisible = False
        Me.dgDescription.RowTemplate.Height = 24
        Me.dgDescription.Size = New System.Drawing.Size(525, 420)
        Me.dgDescription.TabIndex = 0
        '
        'Topic
        '
        Me.Topic.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Topic.DefaultCellStyle = DataGridViewCellStyle5
        Me.Topic.FillWeight = 50.0!
        Me.Topic.HeaderText = "Topic"
        Me.Topic.Name = "Topic"
        Me.Topic.ReadOnly = True
        '
        'Info
        '
        Me.Info.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Info.FillWeight = 50.0!
        Me.Info.HeaderText = "Info"
        Me.Info.Name = "Info"
        Me.Info.ReadOnly = True
        '
        'tabModelos
        '
        Me.tabModelos.Controls.Add(Me.Particular)
        Me.tabModelos.Controls.Add(Me.General)
        Me.tabModelos.Location = New System.Drawing.Point(574, 108)
        Me.tabModelos.Name = "tabModelos"
        Me.tabModelos.SelectedIndex = 0
        Me.tabModelos.Size = New System.Drawing.Size(449, 449)
        Me.tabModelos.TabIndex = 77
        '
        'hlp
        '
        '
        'lblCurrentModel
        '
        Me.lblCurrentModel.BackColor = System.Drawing.SystemColors.Info
        Me.lblCurrentModel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCurrentModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCurrentModel.Enabled = False
        Me.lblCurrentModel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCurrentModel.Location = New System.Drawing.Point(141, 70)
        Me.lblCurrentModel.Name = "lblCurrentModel"
        Me.lblCurrentModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCurrentModel.Size = New System.Drawing.Size(43, 20)
        Me.lblCurrentModel.TabIndex = 78
        Me.lblCurrentModel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmatte
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1035, 567)
        Me.ControlBox = False
        Me.Controls.Add(Me.comboAvailable)
        Me.Controls.Add(Me.lblCurrentModel)
        Me.Controls.Add(Me.tab1)
        Me.Controls.Add(Me.lblNT)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmdEditModel)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.TxtNMOD)
        Me.Controls.Add(Label18)
        Me.Controls.Add(Me.cmdAddModel)
        Me.Controls.Add(Me.cmdDeleteModel)
        Me.Controls.Add(Label17)
        Me.Controls.Add(Me.tabModelos)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(66, 53)
        Me.Name = "frmatte"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ATTENUATION  DATA"
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Drawing.ResumeLayout(False)
        Me.Drawing.PerformLayout()
        Me.grpParametric.ResumeLayout(False)
        Me.grpParametric.PerformLayout()
        CType(Me.numIt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicAtt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Source.ResumeLayout(False)
        Me.Source.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.numRegActiva, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicFuente, System.ComponentModel.ISupportInitialize).EndInit()
        Me.General.ResumeLayout(False)
        Me.General.PerformLayout()
        Me.Particular.ResumeLayout(False)
        Me.Particular.PerformLayout()
        Me.mnuEditar.ResumeLayout(False)
        Me.tab1.ResumeLayout(False)
        Me.Description.ResumeLayout(False)
        CType(Me.dgDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabModelos.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdEditModel As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteModel As System.Windows.Forms.Button
    Friend WithEvents cmdAddModel As System.Windows.Forms.Button
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents lblNT As System.Windows.Forms.Label
    Friend WithEvents tab1 As System.Windows.Forms.TabControl
    Friend WithEvents Source As System.Windows.Forms.TabPage
    Friend WithEvents numRegActiva As System.Windows.Forms.NumericUpDown
    Public WithEvents TxtRegActiva As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents lblNREG As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents PicFuente As System.Windows.Forms.PictureBox
    Friend WithEvents Drawing As System.Windows.Forms.TabPage
    Friend WithEvents PicAtt As System.Windows.Forms.PictureBox
    Friend WithEvents numIt As System.Windows.Forms.NumericUpDown
    Public WithEvents lblciudad As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents OptActive As System.Windows.Forms.RadioButton
    Public WithEvents optAll As System.Windows.Forms.RadioButton
    Public WithEvents Checkmap As System.Windows.Forms.CheckBox
    Public WithEvents Checkcity As System.Windows.Forms.CheckBox
    Public WithEvents Checkgrid As System.Windows.Forms.CheckBox
    Friend WithEvents cmdDrawAttenuation As System.Windows.Forms.Button
    Public WithEvents Draw As System.Windows.Forms.Button
    Friend WithEvents tabModelos As System.Windows.Forms.TabControl
    Friend WithEvents General As System.Windows.Forms.TabPage
    Public WithEvents comboGeneralModel As System.Windows.Forms.ComboBox
    Friend WithEvents Particular As System.Windows.Forms.TabPage
    Public WithEvents lblNV As System.Windows.Forms.Label
    Friend WithEvents Grid As System.Windows.Forms.DataGridView
    Public WithEvents Comnewname As System.Windows.Forms.Button
    Public WithEvents cmdAddPol As System.Windows.Forms.Button
    Public WithEvents cmdDelPol As System.Windows.Forms.Button
    Public WithEvents Combonom As System.Windows.Forms.ComboBox
    Public WithEvents lblPolActivo As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents comboParticularModel As System.Windows.Forms.ComboBox
    Public WithEvents lblGeneralModel As System.Windows.Forms.Label
    Public WithEvents lblAssignedSpecialModel As System.Windows.Forms.Label
    Public WithEvents lblNoSpecialRegions As System.Windows.Forms.Label
    Friend WithEvents Longitude As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Latitude As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblIntensity As System.Windows.Forms.Label
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Public WithEvents cmdSHP As System.Windows.Forms.Button
    Public WithEvents lblCurrentModel As System.Windows.Forms.Label
    Public WithEvents comboAvailable As System.Windows.Forms.ComboBox
    Friend WithEvents grpParametric As System.Windows.Forms.GroupBox
    Friend WithEvents txtDepth As System.Windows.Forms.TextBox
    Friend WithEvents txtMag As System.Windows.Forms.TextBox
    Public WithEvents CheckSE As System.Windows.Forms.CheckBox
    Friend WithEvents optAtt As System.Windows.Forms.RadioButton
    Friend WithEvents txtDistance As System.Windows.Forms.TextBox
    Friend WithEvents optSpectrum As System.Windows.Forms.RadioButton
    Friend WithEvents Description As System.Windows.Forms.TabPage
    Friend WithEvents dgDescription As System.Windows.Forms.DataGridView
    Friend WithEvents Topic As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Info As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
