<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frminte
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
	Public WithEvents TxtNA As System.Windows.Forms.TextBox
	Public WithEvents txtT As System.Windows.Forms.TextBox
	Public WithEvents txtUnidades As System.Windows.Forms.TextBox
	Public WithEvents TxtAU As System.Windows.Forms.TextBox
	Public WithEvents TxtAO As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdExit As System.Windows.Forms.Button
	Public WithEvents Label12 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TxtNA = New System.Windows.Forms.TextBox
        Me.txtUnidades = New System.Windows.Forms.TextBox
        Me.numRegActiva = New System.Windows.Forms.NumericUpDown
        Me.txtNT = New System.Windows.Forms.TextBox
        Me.txtT = New System.Windows.Forms.TextBox
        Me.TxtAU = New System.Windows.Forms.TextBox
        Me.TxtAO = New System.Windows.Forms.TextBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdExit = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.hlp = New System.Windows.Forms.HelpProvider
        CType(Me.numRegActiva, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxtNA
        '
        Me.TxtNA.AcceptsReturn = True
        Me.TxtNA.BackColor = System.Drawing.SystemColors.Window
        Me.TxtNA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtNA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtNA.Location = New System.Drawing.Point(301, 211)
        Me.TxtNA.Margin = New System.Windows.Forms.Padding(2)
        Me.TxtNA.MaxLength = 0
        Me.TxtNA.Name = "TxtNA"
        Me.TxtNA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtNA.Size = New System.Drawing.Size(55, 22)
        Me.TxtNA.TabIndex = 4
        Me.TxtNA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TxtNA, "This number of points will be used to construct the exccedance rate curve")
        '
        'txtUnidades
        '
        Me.txtUnidades.AcceptsReturn = True
        Me.txtUnidades.BackColor = System.Drawing.SystemColors.Window
        Me.txtUnidades.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUnidades.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUnidades.Location = New System.Drawing.Point(301, 178)
        Me.txtUnidades.Margin = New System.Windows.Forms.Padding(2)
        Me.txtUnidades.MaxLength = 0
        Me.txtUnidades.Name = "txtUnidades"
        Me.txtUnidades.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUnidades.Size = New System.Drawing.Size(55, 22)
        Me.txtUnidades.TabIndex = 3
        Me.txtUnidades.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtUnidades, "Units of the intensity (for reference)")
        '
        'numRegActiva
        '
        Me.numRegActiva.BackColor = System.Drawing.SystemColors.Info
        Me.numRegActiva.Location = New System.Drawing.Point(293, 47)
        Me.numRegActiva.Name = "numRegActiva"
        Me.numRegActiva.Size = New System.Drawing.Size(55, 22)
        Me.numRegActiva.TabIndex = 18
        Me.numRegActiva.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.numRegActiva, "Move from one intenisty mesaure to other")
        '
        'txtNT
        '
        Me.txtNT.AcceptsReturn = True
        Me.txtNT.BackColor = System.Drawing.SystemColors.Window
        Me.txtNT.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNT.Location = New System.Drawing.Point(293, 21)
        Me.txtNT.Margin = New System.Windows.Forms.Padding(2)
        Me.txtNT.MaxLength = 0
        Me.txtNT.Name = "txtNT"
        Me.txtNT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNT.Size = New System.Drawing.Size(55, 22)
        Me.txtNT.TabIndex = 17
        Me.txtNT.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtNT, "Give the number of intensity measures for which hazard will be computed")
        '
        'txtT
        '
        Me.txtT.AcceptsReturn = True
        Me.txtT.BackColor = System.Drawing.SystemColors.Window
        Me.txtT.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtT.Location = New System.Drawing.Point(293, 73)
        Me.txtT.Margin = New System.Windows.Forms.Padding(2)
        Me.txtT.MaxLength = 0
        Me.txtT.Name = "txtT"
        Me.txtT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtT.Size = New System.Drawing.Size(55, 22)
        Me.txtT.TabIndex = 16
        Me.txtT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtT, "This value must be coherent with that given in the attenuation tables")
        '
        'TxtAU
        '
        Me.TxtAU.AcceptsReturn = True
        Me.TxtAU.BackColor = System.Drawing.SystemColors.Window
        Me.TxtAU.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtAU.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtAU.Location = New System.Drawing.Point(293, 125)
        Me.TxtAU.Margin = New System.Windows.Forms.Padding(2)
        Me.TxtAU.MaxLength = 0
        Me.TxtAU.Name = "TxtAU"
        Me.TxtAU.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtAU.Size = New System.Drawing.Size(55, 22)
        Me.TxtAU.TabIndex = 2
        Me.TxtAU.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TxtAU, "Last intenisty in the hazard curve")
        '
        'TxtAO
        '
        Me.TxtAO.AcceptsReturn = True
        Me.TxtAO.BackColor = System.Drawing.SystemColors.Window
        Me.TxtAO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtAO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtAO.Location = New System.Drawing.Point(293, 99)
        Me.TxtAO.Margin = New System.Windows.Forms.Padding(2)
        Me.TxtAO.MaxLength = 0
        Me.TxtAO.Name = "TxtAO"
        Me.TxtAO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtAO.Size = New System.Drawing.Size(55, 22)
        Me.TxtAO.TabIndex = 1
        Me.TxtAO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TxtAO, "First intensity in the hazard curve")
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.numRegActiva)
        Me.Frame1.Controls.Add(Me.txtNT)
        Me.Frame1.Controls.Add(Me.txtT)
        Me.Frame1.Controls.Add(Me.TxtAU)
        Me.Frame1.Controls.Add(Me.TxtAO)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Frame1.Location = New System.Drawing.Point(8, 6)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(2)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(2)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(362, 159)
        Me.Frame1.TabIndex = 5
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Spectral ordinates"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label6.Location = New System.Drawing.Point(9, 51)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(157, 17)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Actual spectral ordinate"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(9, 25)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(225, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Total number of spectral ordinates"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label5.Location = New System.Drawing.Point(9, 129)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(180, 17)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Upper limit of intensity level"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(9, 103)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(179, 17)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Lower limit of intensity level"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(9, 77)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(281, 17)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Structural period of actual spectral ordinate"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(9, 183)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(40, 17)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Units"
        '
        'cmdExit
        '
        Me.cmdExit.AutoSize = True
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(301, 249)
        Me.cmdExit.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(55, 27)
        Me.cmdExit.TabIndex = 6
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label12.Location = New System.Drawing.Point(9, 201)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(281, 39)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "Number of levels of intensity for which seismic hazard will be computed"
        '
        'Frminte
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(379, 287)
        Me.ControlBox = False
        Me.Controls.Add(Me.TxtNA)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.txtUnidades)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(1083, -13)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frminte"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "INTENSITIES FOR EACH SPECTRAL ORDINATE "
        CType(Me.numRegActiva, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents txtNT As System.Windows.Forms.TextBox
    Friend WithEvents numRegActiva As System.Windows.Forms.NumericUpDown
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
#End Region
End Class
