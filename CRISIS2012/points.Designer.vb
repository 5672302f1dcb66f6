<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class points
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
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
    Public WithEvents optList As System.Windows.Forms.RadioButton
    Public WithEvents optGrid As System.Windows.Forms.RadioButton
    Public WithEvents txtAddSites As System.Windows.Forms.TextBox
    Public WithEvents frmList As System.Windows.Forms.GroupBox
    Public WithEvents TxtLAI As System.Windows.Forms.TextBox
    Public WithEvents TxtLOI As System.Windows.Forms.TextBox
    Public WithEvents TxtDLA As System.Windows.Forms.TextBox
    Public WithEvents TxtDLO As System.Windows.Forms.TextBox
    Public WithEvents TxtNLA As System.Windows.Forms.TextBox
    Public WithEvents TxtNLO As System.Windows.Forms.TextBox
    Public DialPointsOpen As System.Windows.Forms.OpenFileDialog
    Public WithEvents TxtTITLE As System.Windows.Forms.TextBox
    Public WithEvents cmdStartPoligon As System.Windows.Forms.Button
    Public WithEvents cmdEndPolygon As System.Windows.Forms.Button
    Public WithEvents cmdDeletePol As System.Windows.Forms.Button
    Public WithEvents comboPoligonos As System.Windows.Forms.ComboBox
    Public WithEvents Cutgrid As System.Windows.Forms.GroupBox
    Public WithEvents Checksources As System.Windows.Forms.CheckBox
    Public WithEvents Checkcity As System.Windows.Forms.CheckBox
    Public WithEvents Checkmap As System.Windows.Forms.CheckBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Draw As System.Windows.Forms.Button
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public WithEvents lblciudad As System.Windows.Forms.Label
    Public WithEvents Txtymin As System.Windows.Forms.Label
    Public WithEvents Txtymax As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Label4 As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label7 As System.Windows.Forms.Label
        Dim Label9 As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim Label11 As System.Windows.Forms.Label
        Dim lblorder As System.Windows.Forms.Label
        Dim Label1 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim Label6 As System.Windows.Forms.Label
        Dim Label8 As System.Windows.Forms.Label
        Dim Label10 As System.Windows.Forms.Label
        Dim Label12 As System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdEndPolygon = New System.Windows.Forms.Button
        Me.lblciudad = New System.Windows.Forms.Label
        Me.optList = New System.Windows.Forms.RadioButton
        Me.optGrid = New System.Windows.Forms.RadioButton
        Me.TxtTITLE = New System.Windows.Forms.TextBox
        Me.Cutgrid = New System.Windows.Forms.GroupBox
        Me.cmdStartPoligon = New System.Windows.Forms.Button
        Me.cmdDeletePol = New System.Windows.Forms.Button
        Me.comboPoligonos = New System.Windows.Forms.ComboBox
        Me.Checksources = New System.Windows.Forms.CheckBox
        Me.Checkcity = New System.Windows.Forms.CheckBox
        Me.Checkmap = New System.Windows.Forms.CheckBox
        Me.chkSE = New System.Windows.Forms.CheckBox
        Me.frmList = New System.Windows.Forms.GroupBox
        Me.txtAddSites = New System.Windows.Forms.TextBox
        Me.frmGrid = New System.Windows.Forms.GroupBox
        Me.TxtLAI = New System.Windows.Forms.TextBox
        Me.TxtLOI = New System.Windows.Forms.TextBox
        Me.TxtDLA = New System.Windows.Forms.TextBox
        Me.TxtDLO = New System.Windows.Forms.TextBox
        Me.TxtNLA = New System.Windows.Forms.TextBox
        Me.TxtNLO = New System.Windows.Forms.TextBox
        Me.DialPointsOpen = New System.Windows.Forms.OpenFileDialog
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Draw = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.Txtxmax = New System.Windows.Forms.Label
        Me.Txtxmin = New System.Windows.Forms.Label
        Me.Txtymin = New System.Windows.Forms.Label
        Me.Txtymax = New System.Windows.Forms.Label
        Me.PicGrid = New System.Windows.Forms.PictureBox
        Me.hlp = New System.Windows.Forms.HelpProvider
        Label4 = New System.Windows.Forms.Label
        Label5 = New System.Windows.Forms.Label
        Label7 = New System.Windows.Forms.Label
        Label9 = New System.Windows.Forms.Label
        Label2 = New System.Windows.Forms.Label
        Label11 = New System.Windows.Forms.Label
        lblorder = New System.Windows.Forms.Label
        Label1 = New System.Windows.Forms.Label
        Label3 = New System.Windows.Forms.Label
        Label6 = New System.Windows.Forms.Label
        Label8 = New System.Windows.Forms.Label
        Label10 = New System.Windows.Forms.Label
        Label12 = New System.Windows.Forms.Label
        Me.Cutgrid.SuspendLayout()
        Me.frmList.SuspendLayout()
        Me.frmGrid.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.PicGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label4
        '
        Label4.BackColor = System.Drawing.SystemColors.Control
        Label4.Cursor = System.Windows.Forms.Cursors.Default
        Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Label4.Location = New System.Drawing.Point(9, 49)
        Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label4.Size = New System.Drawing.Size(376, 22)
        Label4.TabIndex = 35
        Label4.Text = "File of list of computation sites (doubleclick to read)"
        Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Label5.AutoSize = True
        Label5.BackColor = System.Drawing.SystemColors.Control
        Label5.Cursor = System.Windows.Forms.Cursors.Default
        Label5.ForeColor = System.Drawing.SystemColors.WindowText
        Label5.Location = New System.Drawing.Point(13, 48)
        Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label5.Size = New System.Drawing.Size(46, 17)
        Label5.TabIndex = 30
        Label5.Text = "Origin"
        '
        'Label7
        '
        Label7.AutoSize = True
        Label7.BackColor = System.Drawing.SystemColors.Control
        Label7.Cursor = System.Windows.Forms.Cursors.Default
        Label7.ForeColor = System.Drawing.SystemColors.WindowText
        Label7.Location = New System.Drawing.Point(13, 76)
        Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label7.Size = New System.Drawing.Size(70, 17)
        Label7.TabIndex = 29
        Label7.Text = "Increment"
        '
        'Label9
        '
        Label9.AutoSize = True
        Label9.BackColor = System.Drawing.SystemColors.Control
        Label9.Cursor = System.Windows.Forms.Cursors.Default
        Label9.ForeColor = System.Drawing.SystemColors.WindowText
        Label9.Location = New System.Drawing.Point(13, 106)
        Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label9.Size = New System.Drawing.Size(75, 17)
        Label9.TabIndex = 28
        Label9.Text = "No of lines"
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.BackColor = System.Drawing.SystemColors.Control
        Label2.Cursor = System.Windows.Forms.Cursors.Default
        Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Label2.Location = New System.Drawing.Point(316, 50)
        Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label2.Size = New System.Drawing.Size(70, 17)
        Label2.TabIndex = 27
        Label2.Text = "[Degrees]"
        '
        'Label11
        '
        Label11.AutoSize = True
        Label11.BackColor = System.Drawing.SystemColors.Control
        Label11.Cursor = System.Windows.Forms.Cursors.Default
        Label11.ForeColor = System.Drawing.SystemColors.WindowText
        Label11.Location = New System.Drawing.Point(316, 79)
        Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label11.Size = New System.Drawing.Size(70, 17)
        Label11.TabIndex = 26
        Label11.Text = "[Degrees]"
        '
        'lblorder
        '
        lblorder.AutoSize = True
        lblorder.BackColor = System.Drawing.SystemColors.Control
        lblorder.Cursor = System.Windows.Forms.Cursors.Default
        lblorder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        lblorder.Location = New System.Drawing.Point(24, 64)
        lblorder.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        lblorder.Name = "lblorder"
        lblorder.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblorder.Size = New System.Drawing.Size(221, 17)
        lblorder.TabIndex = 7
        lblorder.Text = "Vertex in counter- clockwise order"
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.BackColor = System.Drawing.SystemColors.Control
        Label1.Cursor = System.Windows.Forms.Cursors.Default
        Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Label1.Location = New System.Drawing.Point(136, 93)
        Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label1.Size = New System.Drawing.Size(121, 17)
        Label1.TabIndex = 18
        Label1.Text = "Selected polygon:"
        '
        'Label3
        '
        Label3.BackColor = System.Drawing.SystemColors.Control
        Label3.Cursor = System.Windows.Forms.Cursors.Default
        Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Label3.Location = New System.Drawing.Point(11, 10)
        Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label3.Size = New System.Drawing.Size(98, 21)
        Label3.TabIndex = 17
        Label3.Text = "Title of the run"
        '
        'Label6
        '
        Label6.AutoSize = True
        Label6.ForeColor = System.Drawing.SystemColors.WindowText
        Label6.Location = New System.Drawing.Point(117, 22)
        Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(71, 17)
        Label6.TabIndex = 31
        Label6.Text = "Longitude"
        '
        'Label8
        '
        Label8.AutoSize = True
        Label8.ForeColor = System.Drawing.SystemColors.WindowText
        Label8.Location = New System.Drawing.Point(230, 22)
        Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.Size = New System.Drawing.Size(59, 17)
        Label8.TabIndex = 33
        Label8.Text = "Latitude"
        '
        'Label10
        '
        Label10.AutoSize = True
        Label10.Location = New System.Drawing.Point(744, 406)
        Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Label10.Name = "Label10"
        Label10.Size = New System.Drawing.Size(71, 17)
        Label10.TabIndex = 39
        Label10.Text = "Longitude"
        '
        'Label12
        '
        Label12.AutoSize = True
        Label12.Location = New System.Drawing.Point(451, 218)
        Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Label12.Name = "Label12"
        Label12.Size = New System.Drawing.Size(59, 17)
        Label12.TabIndex = 40
        Label12.Text = "Latitude"
        '
        'cmdEndPolygon
        '
        Me.cmdEndPolygon.AutoSize = True
        Me.cmdEndPolygon.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEndPolygon.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEndPolygon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEndPolygon.Location = New System.Drawing.Point(136, 30)
        Me.cmdEndPolygon.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdEndPolygon.Name = "cmdEndPolygon"
        Me.cmdEndPolygon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEndPolygon.Size = New System.Drawing.Size(100, 31)
        Me.cmdEndPolygon.TabIndex = 8
        Me.cmdEndPolygon.Text = "End polygon"
        Me.ToolTip1.SetToolTip(Me.cmdEndPolygon, "Close polygon, joining the first vertex and the last one")
        Me.cmdEndPolygon.UseVisualStyleBackColor = True
        '
        'lblciudad
        '
        Me.lblciudad.BackColor = System.Drawing.SystemColors.Info
        Me.lblciudad.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblciudad.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblciudad.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblciudad.Location = New System.Drawing.Point(739, 12)
        Me.lblciudad.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblciudad.Name = "lblciudad"
        Me.lblciudad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblciudad.Size = New System.Drawing.Size(225, 21)
        Me.lblciudad.TabIndex = 32
        Me.ToolTip1.SetToolTip(Me.lblciudad, "Selected city")
        '
        'optList
        '
        Me.optList.AutoSize = True
        Me.optList.BackColor = System.Drawing.SystemColors.Control
        Me.optList.Cursor = System.Windows.Forms.Cursors.Default
        Me.optList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optList.Location = New System.Drawing.Point(154, 49)
        Me.optList.Margin = New System.Windows.Forms.Padding(4)
        Me.optList.Name = "optList"
        Me.optList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optList.Size = New System.Drawing.Size(100, 21)
        Me.optList.TabIndex = 37
        Me.optList.TabStop = True
        Me.optList.Text = "List of sites"
        Me.ToolTip1.SetToolTip(Me.optList, "Compute hazard for a list of sites")
        Me.optList.UseVisualStyleBackColor = True
        '
        'optGrid
        '
        Me.optGrid.AutoSize = True
        Me.optGrid.BackColor = System.Drawing.SystemColors.Control
        Me.optGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.optGrid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optGrid.Location = New System.Drawing.Point(32, 49)
        Me.optGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.optGrid.Name = "optGrid"
        Me.optGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optGrid.Size = New System.Drawing.Size(105, 21)
        Me.optGrid.TabIndex = 36
        Me.optGrid.TabStop = True
        Me.optGrid.Text = "Grid of sites"
        Me.ToolTip1.SetToolTip(Me.optGrid, "Compute hazard for a grid of points")
        Me.optGrid.UseVisualStyleBackColor = True
        '
        'TxtTITLE
        '
        Me.TxtTITLE.AcceptsReturn = True
        Me.TxtTITLE.BackColor = System.Drawing.SystemColors.Info
        Me.TxtTITLE.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtTITLE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtTITLE.Location = New System.Drawing.Point(118, 10)
        Me.TxtTITLE.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtTITLE.MaxLength = 0
        Me.TxtTITLE.Name = "TxtTITLE"
        Me.TxtTITLE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtTITLE.Size = New System.Drawing.Size(309, 22)
        Me.TxtTITLE.TabIndex = 0
        Me.TxtTITLE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TxtTITLE, "Give a general title of this run")
        '
        'Cutgrid
        '
        Me.Cutgrid.BackColor = System.Drawing.SystemColors.Control
        Me.Cutgrid.Controls.Add(Me.cmdStartPoligon)
        Me.Cutgrid.Controls.Add(Me.cmdEndPolygon)
        Me.Cutgrid.Controls.Add(Me.cmdDeletePol)
        Me.Cutgrid.Controls.Add(Me.comboPoligonos)
        Me.Cutgrid.Controls.Add(lblorder)
        Me.Cutgrid.Controls.Add(Label1)
        Me.Cutgrid.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Cutgrid.Location = New System.Drawing.Point(32, 256)
        Me.Cutgrid.Margin = New System.Windows.Forms.Padding(4)
        Me.Cutgrid.Name = "Cutgrid"
        Me.Cutgrid.Padding = New System.Windows.Forms.Padding(4)
        Me.Cutgrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cutgrid.Size = New System.Drawing.Size(395, 139)
        Me.Cutgrid.TabIndex = 16
        Me.Cutgrid.TabStop = False
        Me.Cutgrid.Text = "Grid reduction"
        Me.ToolTip1.SetToolTip(Me.Cutgrid, "Hazard will be computed only for points inside at least one of the polygons defi" & _
                "ned here")
        '
        'cmdStartPoligon
        '
        Me.cmdStartPoligon.AutoSize = True
        Me.cmdStartPoligon.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStartPoligon.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStartPoligon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStartPoligon.Location = New System.Drawing.Point(21, 30)
        Me.cmdStartPoligon.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdStartPoligon.Name = "cmdStartPoligon"
        Me.cmdStartPoligon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStartPoligon.Size = New System.Drawing.Size(102, 31)
        Me.cmdStartPoligon.TabIndex = 6
        Me.cmdStartPoligon.Text = "Start polygon"
        Me.cmdStartPoligon.UseVisualStyleBackColor = True
        '
        'cmdDeletePol
        '
        Me.cmdDeletePol.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeletePol.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeletePol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeletePol.Location = New System.Drawing.Point(259, 21)
        Me.cmdDeletePol.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdDeletePol.Name = "cmdDeletePol"
        Me.cmdDeletePol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeletePol.Size = New System.Drawing.Size(118, 59)
        Me.cmdDeletePol.TabIndex = 9
        Me.cmdDeletePol.Text = "Delete selected polygon"
        Me.cmdDeletePol.UseVisualStyleBackColor = True
        '
        'comboPoligonos
        '
        Me.comboPoligonos.BackColor = System.Drawing.SystemColors.Info
        Me.comboPoligonos.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboPoligonos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboPoligonos.ForeColor = System.Drawing.SystemColors.MenuText
        Me.comboPoligonos.Location = New System.Drawing.Point(260, 89)
        Me.comboPoligonos.Margin = New System.Windows.Forms.Padding(4)
        Me.comboPoligonos.Name = "comboPoligonos"
        Me.comboPoligonos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboPoligonos.Size = New System.Drawing.Size(116, 24)
        Me.comboPoligonos.TabIndex = 10
        '
        'Checksources
        '
        Me.Checksources.AutoSize = True
        Me.Checksources.BackColor = System.Drawing.SystemColors.Control
        Me.Checksources.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checksources.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checksources.Location = New System.Drawing.Point(15, 26)
        Me.Checksources.Margin = New System.Windows.Forms.Padding(4)
        Me.Checksources.Name = "Checksources"
        Me.Checksources.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checksources.Size = New System.Drawing.Size(82, 21)
        Me.Checksources.TabIndex = 1
        Me.Checksources.Text = "Sources"
        Me.ToolTip1.SetToolTip(Me.Checksources, "Draw sources")
        Me.Checksources.UseVisualStyleBackColor = True
        '
        'Checkcity
        '
        Me.Checkcity.AutoSize = True
        Me.Checkcity.BackColor = System.Drawing.SystemColors.Control
        Me.Checkcity.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checkcity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checkcity.Location = New System.Drawing.Point(15, 88)
        Me.Checkcity.Margin = New System.Windows.Forms.Padding(4)
        Me.Checkcity.Name = "Checkcity"
        Me.Checkcity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checkcity.Size = New System.Drawing.Size(64, 21)
        Me.Checkcity.TabIndex = 3
        Me.Checkcity.Text = "Cities"
        Me.ToolTip1.SetToolTip(Me.Checkcity, "Draw cities")
        Me.Checkcity.UseVisualStyleBackColor = True
        '
        'Checkmap
        '
        Me.Checkmap.AutoSize = True
        Me.Checkmap.BackColor = System.Drawing.SystemColors.Control
        Me.Checkmap.Cursor = System.Windows.Forms.Cursors.Default
        Me.Checkmap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Checkmap.Location = New System.Drawing.Point(15, 57)
        Me.Checkmap.Margin = New System.Windows.Forms.Padding(4)
        Me.Checkmap.Name = "Checkmap"
        Me.Checkmap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Checkmap.Size = New System.Drawing.Size(57, 21)
        Me.Checkmap.TabIndex = 2
        Me.Checkmap.Text = "Map"
        Me.ToolTip1.SetToolTip(Me.Checkmap, "Draw map")
        Me.Checkmap.UseVisualStyleBackColor = True
        '
        'chkSE
        '
        Me.chkSE.AutoSize = True
        Me.chkSE.BackColor = System.Drawing.SystemColors.Control
        Me.chkSE.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSE.Location = New System.Drawing.Point(15, 119)
        Me.chkSE.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSE.Name = "chkSE"
        Me.chkSE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSE.Size = New System.Drawing.Size(48, 21)
        Me.chkSE.TabIndex = 4
        Me.chkSE.Text = "SE"
        Me.ToolTip1.SetToolTip(Me.chkSE, "Draw site-effects grids")
        Me.chkSE.UseVisualStyleBackColor = True
        '
        'frmList
        '
        Me.frmList.BackColor = System.Drawing.SystemColors.Control
        Me.frmList.Controls.Add(Me.txtAddSites)
        Me.frmList.Controls.Add(Label4)
        Me.frmList.ForeColor = System.Drawing.Color.RoyalBlue
        Me.frmList.Location = New System.Drawing.Point(535, 165)
        Me.frmList.Margin = New System.Windows.Forms.Padding(4)
        Me.frmList.Name = "frmList"
        Me.frmList.Padding = New System.Windows.Forms.Padding(4)
        Me.frmList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmList.Size = New System.Drawing.Size(395, 139)
        Me.frmList.TabIndex = 33
        Me.frmList.TabStop = False
        Me.frmList.Text = "List of sites"
        '
        'txtAddSites
        '
        Me.txtAddSites.AcceptsReturn = True
        Me.txtAddSites.BackColor = System.Drawing.SystemColors.Info
        Me.txtAddSites.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAddSites.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAddSites.Location = New System.Drawing.Point(9, 79)
        Me.txtAddSites.Margin = New System.Windows.Forms.Padding(4)
        Me.txtAddSites.MaxLength = 0
        Me.txtAddSites.Name = "txtAddSites"
        Me.txtAddSites.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAddSites.Size = New System.Drawing.Size(376, 22)
        Me.txtAddSites.TabIndex = 34
        '
        'frmGrid
        '
        Me.frmGrid.BackColor = System.Drawing.SystemColors.Control
        Me.frmGrid.Controls.Add(Label8)
        Me.frmGrid.Controls.Add(Label6)
        Me.frmGrid.Controls.Add(Me.TxtLAI)
        Me.frmGrid.Controls.Add(Me.TxtLOI)
        Me.frmGrid.Controls.Add(Me.TxtDLA)
        Me.frmGrid.Controls.Add(Me.TxtDLO)
        Me.frmGrid.Controls.Add(Me.TxtNLA)
        Me.frmGrid.Controls.Add(Me.TxtNLO)
        Me.frmGrid.Controls.Add(Label5)
        Me.frmGrid.Controls.Add(Label7)
        Me.frmGrid.Controls.Add(Label9)
        Me.frmGrid.Controls.Add(Label2)
        Me.frmGrid.Controls.Add(Label11)
        Me.frmGrid.ForeColor = System.Drawing.Color.RoyalBlue
        Me.frmGrid.Location = New System.Drawing.Point(32, 89)
        Me.frmGrid.Margin = New System.Windows.Forms.Padding(2)
        Me.frmGrid.Name = "frmGrid"
        Me.frmGrid.Padding = New System.Windows.Forms.Padding(2)
        Me.frmGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmGrid.Size = New System.Drawing.Size(395, 139)
        Me.frmGrid.TabIndex = 19
        Me.frmGrid.TabStop = False
        Me.frmGrid.Text = "Grid of sites"
        '
        'TxtLAI
        '
        Me.TxtLAI.AcceptsReturn = True
        Me.TxtLAI.BackColor = System.Drawing.SystemColors.Info
        Me.TxtLAI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtLAI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtLAI.Location = New System.Drawing.Point(210, 49)
        Me.TxtLAI.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtLAI.MaxLength = 0
        Me.TxtLAI.Name = "TxtLAI"
        Me.TxtLAI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtLAI.Size = New System.Drawing.Size(96, 22)
        Me.TxtLAI.TabIndex = 25
        '
        'TxtLOI
        '
        Me.TxtLOI.AcceptsReturn = True
        Me.TxtLOI.BackColor = System.Drawing.SystemColors.Info
        Me.TxtLOI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtLOI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtLOI.Location = New System.Drawing.Point(103, 49)
        Me.TxtLOI.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtLOI.MaxLength = 0
        Me.TxtLOI.Name = "TxtLOI"
        Me.TxtLOI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtLOI.Size = New System.Drawing.Size(96, 22)
        Me.TxtLOI.TabIndex = 24
        '
        'TxtDLA
        '
        Me.TxtDLA.AcceptsReturn = True
        Me.TxtDLA.BackColor = System.Drawing.SystemColors.Info
        Me.TxtDLA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtDLA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtDLA.Location = New System.Drawing.Point(210, 78)
        Me.TxtDLA.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtDLA.MaxLength = 0
        Me.TxtDLA.Name = "TxtDLA"
        Me.TxtDLA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtDLA.Size = New System.Drawing.Size(96, 22)
        Me.TxtDLA.TabIndex = 23
        '
        'TxtDLO
        '
        Me.TxtDLO.AcceptsReturn = True
        Me.TxtDLO.BackColor = System.Drawing.SystemColors.Info
        Me.TxtDLO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtDLO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtDLO.Location = New System.Drawing.Point(103, 78)
        Me.TxtDLO.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtDLO.MaxLength = 0
        Me.TxtDLO.Name = "TxtDLO"
        Me.TxtDLO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtDLO.Size = New System.Drawing.Size(96, 22)
        Me.TxtDLO.TabIndex = 22
        '
        'TxtNLA
        '
        Me.TxtNLA.AcceptsReturn = True
        Me.TxtNLA.BackColor = System.Drawing.SystemColors.Info
        Me.TxtNLA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtNLA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtNLA.Location = New System.Drawing.Point(210, 108)
        Me.TxtNLA.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtNLA.MaxLength = 0
        Me.TxtNLA.Name = "TxtNLA"
        Me.TxtNLA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtNLA.Size = New System.Drawing.Size(32, 22)
        Me.TxtNLA.TabIndex = 21
        '
        'TxtNLO
        '
        Me.TxtNLO.AcceptsReturn = True
        Me.TxtNLO.BackColor = System.Drawing.SystemColors.Info
        Me.TxtNLO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtNLO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtNLO.Location = New System.Drawing.Point(103, 108)
        Me.TxtNLO.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtNLO.MaxLength = 0
        Me.TxtNLO.Name = "TxtNLO"
        Me.TxtNLO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtNLO.Size = New System.Drawing.Size(32, 22)
        Me.TxtNLO.TabIndex = 20
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.chkSE)
        Me.Frame1.Controls.Add(Me.Checksources)
        Me.Frame1.Controls.Add(Me.Checkcity)
        Me.Frame1.Controls.Add(Me.Checkmap)
        Me.Frame1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Frame1.Location = New System.Drawing.Point(972, 50)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(4)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(118, 147)
        Me.Frame1.TabIndex = 11
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Draw options"
        '
        'Draw
        '
        Me.Draw.BackColor = System.Drawing.SystemColors.Control
        Me.Draw.Cursor = System.Windows.Forms.Cursors.Default
        Me.Draw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Draw.Location = New System.Drawing.Point(996, 320)
        Me.Draw.Margin = New System.Windows.Forms.Padding(4)
        Me.Draw.Name = "Draw"
        Me.Draw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Draw.Size = New System.Drawing.Size(76, 31)
        Me.Draw.TabIndex = 4
        Me.Draw.Text = "Draw"
        Me.Draw.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(996, 364)
        Me.cmdExit.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(76, 31)
        Me.cmdExit.TabIndex = 5
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'Txtxmax
        '
        Me.Txtxmax.BackColor = System.Drawing.SystemColors.Control
        Me.Txtxmax.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Txtxmax.Cursor = System.Windows.Forms.Cursors.Default
        Me.Txtxmax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Txtxmax.Location = New System.Drawing.Point(899, 404)
        Me.Txtxmax.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Txtxmax.Name = "Txtxmax"
        Me.Txtxmax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtxmax.Size = New System.Drawing.Size(65, 21)
        Me.Txtxmax.TabIndex = 12
        Me.Txtxmax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Txtxmin
        '
        Me.Txtxmin.BackColor = System.Drawing.SystemColors.Control
        Me.Txtxmin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Txtxmin.Cursor = System.Windows.Forms.Cursors.Default
        Me.Txtxmin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Txtxmin.Location = New System.Drawing.Point(521, 404)
        Me.Txtxmin.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Txtxmin.Name = "Txtxmin"
        Me.Txtxmin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtxmin.Size = New System.Drawing.Size(65, 21)
        Me.Txtxmin.TabIndex = 13
        Me.Txtxmin.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Txtymin
        '
        Me.Txtymin.BackColor = System.Drawing.SystemColors.Control
        Me.Txtymin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Txtymin.Cursor = System.Windows.Forms.Cursors.Default
        Me.Txtymin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Txtymin.Location = New System.Drawing.Point(448, 376)
        Me.Txtymin.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Txtymin.Name = "Txtymin"
        Me.Txtymin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtymin.Size = New System.Drawing.Size(65, 21)
        Me.Txtymin.TabIndex = 14
        Me.Txtymin.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Txtymax
        '
        Me.Txtymax.BackColor = System.Drawing.SystemColors.Control
        Me.Txtymax.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Txtymax.Cursor = System.Windows.Forms.Cursors.Default
        Me.Txtymax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Txtymax.Location = New System.Drawing.Point(454, 50)
        Me.Txtymax.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Txtymax.Name = "Txtymax"
        Me.Txtymax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtymax.Size = New System.Drawing.Size(65, 21)
        Me.Txtymax.TabIndex = 15
        Me.Txtymax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PicGrid
        '
        Me.PicGrid.BackColor = System.Drawing.SystemColors.Info
        Me.PicGrid.Location = New System.Drawing.Point(521, 49)
        Me.PicGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.PicGrid.Name = "PicGrid"
        Me.PicGrid.Size = New System.Drawing.Size(443, 348)
        Me.PicGrid.TabIndex = 38
        Me.PicGrid.TabStop = False
        '
        'hlp
        '
        Me.hlp.HelpNamespace = "C:\CRISIS 2007\CRISIS2007_Help\!SSL!\Microsoft_HTML_Help\CRISIS2007-Help.chm"
        '
        'points
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1103, 442)
        Me.ControlBox = False
        Me.Controls.Add(Label12)
        Me.Controls.Add(Label10)
        Me.Controls.Add(Me.optList)
        Me.Controls.Add(Me.optGrid)
        Me.Controls.Add(Me.frmGrid)
        Me.Controls.Add(Me.TxtTITLE)
        Me.Controls.Add(Me.Cutgrid)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Draw)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.lblciudad)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Me.Txtxmax)
        Me.Controls.Add(Me.Txtxmin)
        Me.Controls.Add(Me.Txtymin)
        Me.Controls.Add(Me.Txtymax)
        Me.Controls.Add(Me.frmList)
        Me.Controls.Add(Me.PicGrid)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.hlp.SetHelpKeyword(Me, "")
        Me.hlp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.hlp.SetHelpString(Me, "")
        Me.Location = New System.Drawing.Point(8, 26)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "points"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hlp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sites of computation of hazard"
        Me.Cutgrid.ResumeLayout(False)
        Me.Cutgrid.PerformLayout()
        Me.frmList.ResumeLayout(False)
        Me.frmList.PerformLayout()
        Me.frmGrid.ResumeLayout(False)
        Me.frmGrid.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.PicGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PicGrid As System.Windows.Forms.PictureBox
    Public WithEvents Txtxmax As System.Windows.Forms.Label
    Public WithEvents Txtxmin As System.Windows.Forms.Label
    Friend WithEvents frmGrid As System.Windows.Forms.GroupBox
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Public WithEvents chkSE As System.Windows.Forms.CheckBox
#End Region 
End Class
