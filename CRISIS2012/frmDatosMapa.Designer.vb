<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatosMapa
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents picMapa As System.Windows.Forms.PictureBox
    Public WithEvents Draw As System.Windows.Forms.Button
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public cmdialog3Open As System.Windows.Forms.OpenFileDialog
    Public WithEvents Txtcityfile As System.Windows.Forms.TextBox
    Public WithEvents txtmapafile As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblciudad As System.Windows.Forms.Label
    Public WithEvents lblxmax As System.Windows.Forms.Label
    Public WithEvents lblxmin As System.Windows.Forms.Label
    Public WithEvents lblymin As System.Windows.Forms.Label
    Public WithEvents lblymax As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Txtcityfile = New System.Windows.Forms.TextBox()
        Me.txtmapafile = New System.Windows.Forms.TextBox()
        Me.lblciudad = New System.Windows.Forms.Label()
        Me.picMapa = New System.Windows.Forms.PictureBox()
        Me.Draw = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdialog3Open = New System.Windows.Forms.OpenFileDialog()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblxmax = New System.Windows.Forms.Label()
        Me.lblxmin = New System.Windows.Forms.Label()
        Me.lblymin = New System.Windows.Forms.Label()
        Me.lblymax = New System.Windows.Forms.Label()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        CType(Me.picMapa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Txtcityfile
        '
        Me.Txtcityfile.AcceptsReturn = True
        Me.Txtcityfile.BackColor = System.Drawing.SystemColors.Window
        Me.Txtcityfile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Txtcityfile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Txtcityfile.Location = New System.Drawing.Point(68, 39)
        Me.Txtcityfile.MaxLength = 0
        Me.Txtcityfile.Name = "Txtcityfile"
        Me.Txtcityfile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txtcityfile.Size = New System.Drawing.Size(406, 20)
        Me.Txtcityfile.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.Txtcityfile, "Double-click to choose the file of cities, previously created")
        '
        'txtmapafile
        '
        Me.txtmapafile.AcceptsReturn = True
        Me.txtmapafile.BackColor = System.Drawing.SystemColors.Window
        Me.txtmapafile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtmapafile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtmapafile.Location = New System.Drawing.Point(68, 16)
        Me.txtmapafile.MaxLength = 0
        Me.txtmapafile.Name = "txtmapafile"
        Me.txtmapafile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtmapafile.Size = New System.Drawing.Size(406, 20)
        Me.txtmapafile.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtmapafile, "Double-click to choose a map file, previously created")
        '
        'lblciudad
        '
        Me.lblciudad.BackColor = System.Drawing.SystemColors.Info
        Me.lblciudad.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblciudad.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblciudad.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblciudad.Location = New System.Drawing.Point(85, 82)
        Me.lblciudad.Name = "lblciudad"
        Me.lblciudad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblciudad.Size = New System.Drawing.Size(214, 17)
        Me.lblciudad.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.lblciudad, "Selected city")
        '
        'picMapa
        '
        Me.picMapa.BackColor = System.Drawing.SystemColors.Info
        Me.picMapa.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picMapa.Cursor = System.Windows.Forms.Cursors.Default
        Me.picMapa.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picMapa.Location = New System.Drawing.Point(84, 102)
        Me.picMapa.Name = "picMapa"
        Me.picMapa.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picMapa.Size = New System.Drawing.Size(490, 289)
        Me.picMapa.TabIndex = 16
        Me.picMapa.TabStop = False
        '
        'Draw
        '
        Me.Draw.BackColor = System.Drawing.SystemColors.Control
        Me.Draw.Cursor = System.Windows.Forms.Cursors.Default
        Me.Draw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Draw.Location = New System.Drawing.Point(503, 44)
        Me.Draw.Name = "Draw"
        Me.Draw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Draw.Size = New System.Drawing.Size(70, 25)
        Me.Draw.TabIndex = 4
        Me.Draw.Text = "Draw"
        Me.Draw.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(503, 16)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(70, 25)
        Me.cmdExit.TabIndex = 3
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Txtcityfile)
        Me.Frame1.Controls.Add(Me.txtmapafile)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(17, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(480, 64)
        Me.Frame1.TabIndex = 10
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Optional files"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(17, 39)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(52, 17)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Cities file"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(17, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(44, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Map file"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(289, 398)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Longitude"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(26, 235)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Latitude"
        '
        'lblxmax
        '
        Me.lblxmax.BackColor = System.Drawing.SystemColors.Control
        Me.lblxmax.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblxmax.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblxmax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblxmax.Location = New System.Drawing.Point(512, 394)
        Me.lblxmax.Name = "lblxmax"
        Me.lblxmax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblxmax.Size = New System.Drawing.Size(61, 17)
        Me.lblxmax.TabIndex = 9
        Me.lblxmax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblxmin
        '
        Me.lblxmin.BackColor = System.Drawing.SystemColors.Control
        Me.lblxmin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblxmin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblxmin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblxmin.Location = New System.Drawing.Point(85, 394)
        Me.lblxmin.Name = "lblxmin"
        Me.lblxmin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblxmin.Size = New System.Drawing.Size(61, 17)
        Me.lblxmin.TabIndex = 8
        Me.lblxmin.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblymin
        '
        Me.lblymin.BackColor = System.Drawing.SystemColors.Control
        Me.lblymin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblymin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblymin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblymin.Location = New System.Drawing.Point(17, 374)
        Me.lblymin.Name = "lblymin"
        Me.lblymin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblymin.Size = New System.Drawing.Size(61, 17)
        Me.lblymin.TabIndex = 7
        Me.lblymin.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblymax
        '
        Me.lblymax.BackColor = System.Drawing.SystemColors.Control
        Me.lblymax.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblymax.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblymax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblymax.Location = New System.Drawing.Point(17, 102)
        Me.lblymax.Name = "lblymax"
        Me.lblymax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblymax.Size = New System.Drawing.Size(61, 17)
        Me.lblymax.TabIndex = 6
        Me.lblymax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmDatosMapa
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(591, 428)
        Me.ControlBox = False
        Me.Controls.Add(Me.picMapa)
        Me.Controls.Add(Me.Draw)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblciudad)
        Me.Controls.Add(Me.lblxmax)
        Me.Controls.Add(Me.lblxmin)
        Me.Controls.Add(Me.lblymin)
        Me.Controls.Add(Me.lblymax)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(91, 96)
        Me.Name = "frmDatosMapa"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MAPS                                                                                                                             CRISIS 98.1"
        CType(Me.picMapa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
End Class
