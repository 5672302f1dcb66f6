<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCAPRA
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtMmin = New System.Windows.Forms.TextBox()
        Me.cmdComputeEQSingle = New System.Windows.Forms.Button()
        Me.List1 = New System.Windows.Forms.ListBox()
        Me.txtNM = New System.Windows.Forms.TextBox()
        Me.txtTamMin = New System.Windows.Forms.TextBox()
        Me.dial1 = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Uni = New System.Windows.Forms.TabPage()
        Me.listSources = New System.Windows.Forms.ListBox()
        Me.txtMag = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblMinMax = New System.Windows.Forms.Label()
        Me.cmdComputeEQSingleScenario = New System.Windows.Forms.Button()
        Me.cmdLocate = New System.Windows.Forms.Button()
        Me.txtLat = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtLong = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.picMapa = New System.Windows.Forms.PictureBox()
        Me.Multi = New System.Windows.Forms.TabPage()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.SingleModel = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.EQLtc = New System.Windows.Forms.TabPage()
        Me.btnLTC = New System.Windows.Forms.Button()
        Me.txtLogicTree = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.listDataFiles = New System.Windows.Forms.ListBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtCAPRADataFile = New System.Windows.Forms.TextBox()
        Me.cmdSaveFile = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtAME = New System.Windows.Forms.TextBox()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        Dim Label4 As System.Windows.Forms.Label
        Dim Label1 As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label11 As System.Windows.Forms.Label
        Label4 = New System.Windows.Forms.Label()
        Label1 = New System.Windows.Forms.Label()
        Label5 = New System.Windows.Forms.Label()
        Label11 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.Uni.SuspendLayout()
        CType(Me.picMapa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Multi.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.SingleModel.SuspendLayout()
        Me.EQLtc.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        Label4.AutoSize = True
        Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Label4.Location = New System.Drawing.Point(25, 32)
        Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(133, 17)
        Label4.TabIndex = 4
        Label4.Text = "Minimum magnitude"
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Label1.Location = New System.Drawing.Point(25, 65)
        Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(151, 17)
        Label1.TabIndex = 8
        Label1.Text = "Number of magnitudes"
        '
        'Label5
        '
        Label5.AutoSize = True
        Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Label5.Location = New System.Drawing.Point(25, 97)
        Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New System.Drawing.Size(142, 17)
        Label5.TabIndex = 10
        Label5.Text = "Sub-source size (km)"
        '
        'Label11
        '
        Label11.AutoSize = True
        Label11.Location = New System.Drawing.Point(132, 554)
        Label11.Name = "Label11"
        Label11.Size = New System.Drawing.Size(152, 17)
        Label11.TabIndex = 19
        Label11.Text = "Name of resulting AME"
        '
        'txtMmin
        '
        Me.txtMmin.Location = New System.Drawing.Point(175, 30)
        Me.txtMmin.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtMmin.Name = "txtMmin"
        Me.txtMmin.Size = New System.Drawing.Size(51, 22)
        Me.txtMmin.TabIndex = 3
        Me.txtMmin.Text = "5"
        '
        'cmdComputeEQSingle
        '
        Me.cmdComputeEQSingle.Location = New System.Drawing.Point(391, 290)
        Me.cmdComputeEQSingle.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdComputeEQSingle.Name = "cmdComputeEQSingle"
        Me.cmdComputeEQSingle.Size = New System.Drawing.Size(119, 31)
        Me.cmdComputeEQSingle.TabIndex = 5
        Me.cmdComputeEQSingle.Text = "Compute AME"
        Me.cmdComputeEQSingle.UseVisualStyleBackColor = True
        '
        'List1
        '
        Me.List1.FormattingEnabled = True
        Me.List1.ItemHeight = 16
        Me.List1.Location = New System.Drawing.Point(907, 42)
        Me.List1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.List1.Name = "List1"
        Me.List1.Size = New System.Drawing.Size(379, 500)
        Me.List1.TabIndex = 6
        '
        'txtNM
        '
        Me.txtNM.Location = New System.Drawing.Point(176, 63)
        Me.txtNM.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtNM.Name = "txtNM"
        Me.txtNM.Size = New System.Drawing.Size(51, 22)
        Me.txtNM.TabIndex = 7
        Me.txtNM.Text = "6"
        '
        'txtTamMin
        '
        Me.txtTamMin.Location = New System.Drawing.Point(176, 95)
        Me.txtTamMin.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtTamMin.Name = "txtTamMin"
        Me.txtTamMin.Size = New System.Drawing.Size(51, 22)
        Me.txtTamMin.TabIndex = 9
        Me.txtTamMin.Text = "30"
        '
        'dial1
        '
        Me.dial1.FileName = "OpenFileDialog1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Uni)
        Me.TabControl1.Controls.Add(Me.Multi)
        Me.TabControl1.Location = New System.Drawing.Point(13, 15)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(885, 530)
        Me.TabControl1.TabIndex = 18
        '
        'Uni
        '
        Me.Uni.Controls.Add(Me.listSources)
        Me.Uni.Controls.Add(Me.txtMag)
        Me.Uni.Controls.Add(Me.Label10)
        Me.Uni.Controls.Add(Me.lblMinMax)
        Me.Uni.Controls.Add(Me.cmdComputeEQSingleScenario)
        Me.Uni.Controls.Add(Me.cmdLocate)
        Me.Uni.Controls.Add(Me.txtLat)
        Me.Uni.Controls.Add(Me.Label9)
        Me.Uni.Controls.Add(Me.txtLong)
        Me.Uni.Controls.Add(Me.Label8)
        Me.Uni.Controls.Add(Me.picMapa)
        Me.Uni.Location = New System.Drawing.Point(4, 25)
        Me.Uni.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Uni.Name = "Uni"
        Me.Uni.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Uni.Size = New System.Drawing.Size(877, 501)
        Me.Uni.TabIndex = 1
        Me.Uni.Text = "Single EQ scenario"
        Me.Uni.UseVisualStyleBackColor = True
        '
        'listSources
        '
        Me.listSources.FormattingEnabled = True
        Me.listSources.ItemHeight = 16
        Me.listSources.Location = New System.Drawing.Point(23, 33)
        Me.listSources.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.listSources.Name = "listSources"
        Me.listSources.Size = New System.Drawing.Size(280, 36)
        Me.listSources.TabIndex = 11
        '
        'txtMag
        '
        Me.txtMag.Location = New System.Drawing.Point(159, 182)
        Me.txtMag.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtMag.Name = "txtMag"
        Me.txtMag.Size = New System.Drawing.Size(144, 22)
        Me.txtMag.TabIndex = 10
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(45, 187)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(74, 17)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Magnitude"
        '
        'lblMinMax
        '
        Me.lblMinMax.AutoSize = True
        Me.lblMinMax.Location = New System.Drawing.Point(45, 228)
        Me.lblMinMax.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMinMax.Name = "lblMinMax"
        Me.lblMinMax.Size = New System.Drawing.Size(81, 17)
        Me.lblMinMax.TabIndex = 8
        Me.lblMinMax.Text = "Mmin,Mmax"
        '
        'cmdComputeEQSingleScenario
        '
        Me.cmdComputeEQSingleScenario.Enabled = False
        Me.cmdComputeEQSingleScenario.Location = New System.Drawing.Point(185, 279)
        Me.cmdComputeEQSingleScenario.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdComputeEQSingleScenario.Name = "cmdComputeEQSingleScenario"
        Me.cmdComputeEQSingleScenario.Size = New System.Drawing.Size(119, 28)
        Me.cmdComputeEQSingleScenario.TabIndex = 7
        Me.cmdComputeEQSingleScenario.Text = "Generate AME"
        Me.cmdComputeEQSingleScenario.UseVisualStyleBackColor = True
        '
        'cmdLocate
        '
        Me.cmdLocate.Location = New System.Drawing.Point(49, 279)
        Me.cmdLocate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdLocate.Name = "cmdLocate"
        Me.cmdLocate.Size = New System.Drawing.Size(119, 28)
        Me.cmdLocate.TabIndex = 6
        Me.cmdLocate.Text = "Locate"
        Me.cmdLocate.UseVisualStyleBackColor = True
        '
        'txtLat
        '
        Me.txtLat.Location = New System.Drawing.Point(159, 135)
        Me.txtLat.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtLat.Name = "txtLat"
        Me.txtLat.Size = New System.Drawing.Size(144, 22)
        Me.txtLat.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(45, 140)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 17)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Latitude"
        '
        'txtLong
        '
        Me.txtLong.Location = New System.Drawing.Point(159, 87)
        Me.txtLong.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtLong.Name = "txtLong"
        Me.txtLong.Size = New System.Drawing.Size(144, 22)
        Me.txtLong.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(45, 92)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 17)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Longitude"
        '
        'picMapa
        '
        Me.picMapa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picMapa.Location = New System.Drawing.Point(349, 37)
        Me.picMapa.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picMapa.Name = "picMapa"
        Me.picMapa.Size = New System.Drawing.Size(383, 449)
        Me.picMapa.TabIndex = 0
        Me.picMapa.TabStop = False
        '
        'Multi
        '
        Me.Multi.Controls.Add(Me.TabControl2)
        Me.Multi.Controls.Add(Me.GroupBox3)
        Me.Multi.Controls.Add(Me.GroupBox2)
        Me.Multi.Location = New System.Drawing.Point(4, 25)
        Me.Multi.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Multi.Name = "Multi"
        Me.Multi.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Multi.Size = New System.Drawing.Size(877, 501)
        Me.Multi.TabIndex = 0
        Me.Multi.Text = "Multiple EQ scenarios"
        Me.Multi.UseVisualStyleBackColor = True
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.SingleModel)
        Me.TabControl2.Controls.Add(Me.EQLtc)
        Me.TabControl2.Location = New System.Drawing.Point(292, 36)
        Me.TabControl2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(528, 359)
        Me.TabControl2.TabIndex = 26
        '
        'SingleModel
        '
        Me.SingleModel.Controls.Add(Me.Label2)
        Me.SingleModel.Controls.Add(Me.cmdComputeEQSingle)
        Me.SingleModel.Location = New System.Drawing.Point(4, 25)
        Me.SingleModel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SingleModel.Name = "SingleModel"
        Me.SingleModel.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SingleModel.Size = New System.Drawing.Size(520, 330)
        Me.SingleModel.TabIndex = 0
        Me.SingleModel.Text = "EQ (single model)"
        Me.SingleModel.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(53, 121)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(428, 17)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "No additional data are required. You can proceed to compute AME"
        '
        'EQLtc
        '
        Me.EQLtc.Controls.Add(Me.btnLTC)
        Me.EQLtc.Controls.Add(Me.txtLogicTree)
        Me.EQLtc.Controls.Add(Me.Label13)
        Me.EQLtc.Controls.Add(Me.listDataFiles)
        Me.EQLtc.Location = New System.Drawing.Point(4, 25)
        Me.EQLtc.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.EQLtc.Name = "EQLtc"
        Me.EQLtc.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.EQLtc.Size = New System.Drawing.Size(520, 330)
        Me.EQLtc.TabIndex = 1
        Me.EQLtc.Text = "EQ (Logic tree)"
        Me.EQLtc.UseVisualStyleBackColor = True
        '
        'btnLTC
        '
        Me.btnLTC.Location = New System.Drawing.Point(391, 290)
        Me.btnLTC.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnLTC.Name = "btnLTC"
        Me.btnLTC.Size = New System.Drawing.Size(119, 31)
        Me.btnLTC.TabIndex = 23
        Me.btnLTC.Text = "Compute AME"
        Me.btnLTC.UseVisualStyleBackColor = True
        '
        'txtLogicTree
        '
        Me.txtLogicTree.Location = New System.Drawing.Point(111, 23)
        Me.txtLogicTree.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtLogicTree.Name = "txtLogicTree"
        Me.txtLogicTree.Size = New System.Drawing.Size(377, 22)
        Me.txtLogicTree.TabIndex = 20
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(13, 27)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(94, 17)
        Me.Label13.TabIndex = 21
        Me.Label13.Text = "Logic-tree file"
        '
        'listDataFiles
        '
        Me.listDataFiles.FormattingEnabled = True
        Me.listDataFiles.ItemHeight = 16
        Me.listDataFiles.Location = New System.Drawing.Point(111, 68)
        Me.listDataFiles.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.listDataFiles.Name = "listDataFiles"
        Me.listDataFiles.Size = New System.Drawing.Size(377, 196)
        Me.listDataFiles.TabIndex = 22
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Label4)
        Me.GroupBox3.Controls.Add(Me.txtTamMin)
        Me.GroupBox3.Controls.Add(Label1)
        Me.GroupBox3.Controls.Add(Me.txtNM)
        Me.GroupBox3.Controls.Add(Me.txtMmin)
        Me.GroupBox3.Controls.Add(Label5)
        Me.GroupBox3.ForeColor = System.Drawing.Color.RoyalBlue
        Me.GroupBox3.Location = New System.Drawing.Point(24, 36)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(260, 143)
        Me.GroupBox3.TabIndex = 24
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Event density"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtCAPRADataFile)
        Me.GroupBox2.Controls.Add(Me.cmdSaveFile)
        Me.GroupBox2.Location = New System.Drawing.Point(292, 402)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(528, 74)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "CAPRA extra data"
        '
        'txtCAPRADataFile
        '
        Me.txtCAPRADataFile.Location = New System.Drawing.Point(23, 32)
        Me.txtCAPRADataFile.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCAPRADataFile.Name = "txtCAPRADataFile"
        Me.txtCAPRADataFile.Size = New System.Drawing.Size(417, 22)
        Me.txtCAPRADataFile.TabIndex = 19
        '
        'cmdSaveFile
        '
        Me.cmdSaveFile.Location = New System.Drawing.Point(449, 32)
        Me.cmdSaveFile.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdSaveFile.Name = "cmdSaveFile"
        Me.cmdSaveFile.Size = New System.Drawing.Size(65, 26)
        Me.cmdSaveFile.TabIndex = 18
        Me.cmdSaveFile.Text = "Save"
        Me.cmdSaveFile.UseVisualStyleBackColor = True
        '
        'txtAME
        '
        Me.txtAME.Location = New System.Drawing.Point(291, 551)
        Me.txtAME.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtAME.Name = "txtAME"
        Me.txtAME.Size = New System.Drawing.Size(588, 22)
        Me.txtAME.TabIndex = 20
        '
        'frmCAPRA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1303, 583)
        Me.Controls.Add(Me.txtAME)
        Me.Controls.Add(Label11)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.List1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCAPRA"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Computation of seismic scenarios"
        Me.TabControl1.ResumeLayout(False)
        Me.Uni.ResumeLayout(False)
        Me.Uni.PerformLayout()
        CType(Me.picMapa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Multi.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.SingleModel.ResumeLayout(False)
        Me.SingleModel.PerformLayout()
        Me.EQLtc.ResumeLayout(False)
        Me.EQLtc.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtMmin As System.Windows.Forms.TextBox
    Friend WithEvents cmdComputeEQSingle As System.Windows.Forms.Button
    Friend WithEvents List1 As System.Windows.Forms.ListBox
    Friend WithEvents txtNM As System.Windows.Forms.TextBox
    Friend WithEvents txtTamMin As System.Windows.Forms.TextBox
    Friend WithEvents dial1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Multi As System.Windows.Forms.TabPage
    Friend WithEvents Uni As System.Windows.Forms.TabPage
    Friend WithEvents picMapa As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtLat As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtLong As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdLocate As System.Windows.Forms.Button
    Friend WithEvents cmdComputeEQSingleScenario As System.Windows.Forms.Button
    Friend WithEvents lblMinMax As System.Windows.Forms.Label
    Friend WithEvents txtMag As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents listSources As System.Windows.Forms.ListBox
    Friend WithEvents txtAME As System.Windows.Forms.TextBox
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Friend WithEvents cmdSaveFile As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCAPRADataFile As System.Windows.Forms.TextBox
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents SingleModel As System.Windows.Forms.TabPage
    Friend WithEvents EQLtc As System.Windows.Forms.TabPage
    Friend WithEvents btnLTC As System.Windows.Forms.Button
    Friend WithEvents txtLogicTree As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents listDataFiles As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
