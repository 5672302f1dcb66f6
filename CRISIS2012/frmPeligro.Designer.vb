<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPeligro
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.picMap = New System.Windows.Forms.PictureBox()
        Me.picScale = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboPeriodos = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboTF = New System.Windows.Forms.ComboBox()
        Me.grpLevel = New System.Windows.Forms.GroupBox()
        Me.optProbability = New System.Windows.Forms.RadioButton()
        Me.optIntensity = New System.Windows.Forms.RadioButton()
        Me.txtLevel = New System.Windows.Forms.TextBox()
        Me.grpMap = New System.Windows.Forms.GroupBox()
        Me.chkMap = New System.Windows.Forms.CheckBox()
        Me.chkCities = New System.Windows.Forms.CheckBox()
        Me.chkSources = New System.Windows.Forms.CheckBox()
        Me.chkGrid = New System.Windows.Forms.CheckBox()
        Me.picUHS = New System.Windows.Forms.PictureBox()
        Me.picCurve = New System.Windows.Forms.PictureBox()
        Me.lblSite = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.hlp = New System.Windows.Forms.HelpProvider()
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLevel.SuspendLayout()
        Me.grpMap.SuspendLayout()
        CType(Me.picUHS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCurve, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picMap
        '
        Me.picMap.BackColor = System.Drawing.Color.White
        Me.picMap.Cursor = System.Windows.Forms.Cursors.Cross
        Me.picMap.Location = New System.Drawing.Point(12, 12)
        Me.picMap.Name = "picMap"
        Me.picMap.Size = New System.Drawing.Size(550, 560)
        Me.picMap.TabIndex = 0
        Me.picMap.TabStop = False
        '
        'picScale
        '
        Me.picScale.BackColor = System.Drawing.Color.White
        Me.picScale.Location = New System.Drawing.Point(568, 12)
        Me.picScale.Name = "picScale"
        Me.picScale.Size = New System.Drawing.Size(72, 560)
        Me.picScale.TabIndex = 1
        Me.picScale.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(650, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Spectral ordinate:"
        '
        'ComboPeriodos
        '
        Me.ComboPeriodos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPeriodos.FormattingEnabled = True
        Me.ComboPeriodos.Location = New System.Drawing.Point(650, 28)
        Me.ComboPeriodos.Name = "ComboPeriodos"
        Me.ComboPeriodos.Size = New System.Drawing.Size(150, 21)
        Me.ComboPeriodos.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(820, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Time frame:"
        '
        'ComboTF
        '
        Me.ComboTF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboTF.FormattingEnabled = True
        Me.ComboTF.Location = New System.Drawing.Point(820, 28)
        Me.ComboTF.Name = "ComboTF"
        Me.ComboTF.Size = New System.Drawing.Size(150, 21)
        Me.ComboTF.TabIndex = 5
        '
        'grpLevel
        '
        Me.grpLevel.Controls.Add(Me.optProbability)
        Me.grpLevel.Controls.Add(Me.optIntensity)
        Me.grpLevel.Controls.Add(Me.txtLevel)
        Me.grpLevel.Location = New System.Drawing.Point(650, 60)
        Me.grpLevel.Name = "grpLevel"
        Me.grpLevel.Size = New System.Drawing.Size(330, 75)
        Me.grpLevel.TabIndex = 6
        Me.grpLevel.TabStop = False
        Me.grpLevel.Text = "Map for a fixed:"
        '
        'optProbability
        '
        Me.optProbability.AutoSize = True
        Me.optProbability.Checked = True
        Me.optProbability.Location = New System.Drawing.Point(10, 20)
        Me.optProbability.Name = "optProbability"
        Me.optProbability.Size = New System.Drawing.Size(136, 17)
        Me.optProbability.TabIndex = 0
        Me.optProbability.TabStop = True
        Me.optProbability.Text = "Exceedance probability"
        Me.optProbability.UseVisualStyleBackColor = True
        '
        'optIntensity
        '
        Me.optIntensity.AutoSize = True
        Me.optIntensity.Location = New System.Drawing.Point(10, 45)
        Me.optIntensity.Name = "optIntensity"
        Me.optIntensity.Size = New System.Drawing.Size(64, 17)
        Me.optIntensity.TabIndex = 1
        Me.optIntensity.Text = "Intensity"
        Me.optIntensity.UseVisualStyleBackColor = True
        '
        'txtLevel
        '
        Me.txtLevel.Location = New System.Drawing.Point(200, 32)
        Me.txtLevel.Name = "txtLevel"
        Me.txtLevel.Size = New System.Drawing.Size(110, 20)
        Me.txtLevel.TabIndex = 2
        Me.txtLevel.Text = "0.1"
        '
        'grpMap
        '
        Me.grpMap.Controls.Add(Me.chkMap)
        Me.grpMap.Controls.Add(Me.chkCities)
        Me.grpMap.Controls.Add(Me.chkSources)
        Me.grpMap.Controls.Add(Me.chkGrid)
        Me.grpMap.Location = New System.Drawing.Point(650, 140)
        Me.grpMap.Name = "grpMap"
        Me.grpMap.Size = New System.Drawing.Size(330, 45)
        Me.grpMap.TabIndex = 7
        Me.grpMap.TabStop = False
        Me.grpMap.Text = "Draw:"
        '
        'chkMap
        '
        Me.chkMap.AutoSize = True
        Me.chkMap.Checked = True
        Me.chkMap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMap.Location = New System.Drawing.Point(10, 19)
        Me.chkMap.Name = "chkMap"
        Me.chkMap.Size = New System.Drawing.Size(47, 17)
        Me.chkMap.TabIndex = 0
        Me.chkMap.Text = "Map"
        Me.chkMap.UseVisualStyleBackColor = True
        '
        'chkCities
        '
        Me.chkCities.AutoSize = True
        Me.chkCities.Checked = True
        Me.chkCities.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCities.Location = New System.Drawing.Point(85, 19)
        Me.chkCities.Name = "chkCities"
        Me.chkCities.Size = New System.Drawing.Size(51, 17)
        Me.chkCities.TabIndex = 1
        Me.chkCities.Text = "Cities"
        Me.chkCities.UseVisualStyleBackColor = True
        '
        'chkSources
        '
        Me.chkSources.AutoSize = True
        Me.chkSources.Checked = True
        Me.chkSources.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSources.Location = New System.Drawing.Point(165, 19)
        Me.chkSources.Name = "chkSources"
        Me.chkSources.Size = New System.Drawing.Size(65, 17)
        Me.chkSources.TabIndex = 2
        Me.chkSources.Text = "Sources"
        Me.chkSources.UseVisualStyleBackColor = True
        '
        'chkGrid
        '
        Me.chkGrid.AutoSize = True
        Me.chkGrid.Checked = True
        Me.chkGrid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGrid.Location = New System.Drawing.Point(255, 19)
        Me.chkGrid.Name = "chkGrid"
        Me.chkGrid.Size = New System.Drawing.Size(45, 17)
        Me.chkGrid.TabIndex = 3
        Me.chkGrid.Text = "Grid"
        Me.chkGrid.UseVisualStyleBackColor = True
        '
        'picUHS
        '
        Me.picUHS.BackColor = System.Drawing.Color.White
        Me.picUHS.Location = New System.Drawing.Point(650, 195)
        Me.picUHS.Name = "picUHS"
        Me.picUHS.Size = New System.Drawing.Size(330, 175)
        Me.picUHS.TabIndex = 8
        Me.picUHS.TabStop = False
        '
        'picCurve
        '
        Me.picCurve.BackColor = System.Drawing.Color.White
        Me.picCurve.Location = New System.Drawing.Point(650, 375)
        Me.picCurve.Name = "picCurve"
        Me.picCurve.Size = New System.Drawing.Size(330, 175)
        Me.picCurve.TabIndex = 9
        Me.picCurve.TabStop = False
        '
        'lblSite
        '
        Me.lblSite.AutoSize = True
        Me.lblSite.Location = New System.Drawing.Point(650, 556)
        Me.lblSite.Name = "lblSite"
        Me.lblSite.Size = New System.Drawing.Size(199, 13)
        Me.lblSite.TabIndex = 10
        Me.lblSite.Text = "Click a site on the map for its hazard curves"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(790, 580)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(90, 27)
        Me.cmdSave.TabIndex = 11
        Me.cmdSave.Text = "Save..."
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(890, 580)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(90, 27)
        Me.cmdExit.TabIndex = 12
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'frmPeligro
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(994, 619)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.lblSite)
        Me.Controls.Add(Me.picCurve)
        Me.Controls.Add(Me.picUHS)
        Me.Controls.Add(Me.grpMap)
        Me.Controls.Add(Me.grpLevel)
        Me.Controls.Add(Me.ComboTF)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboPeriodos)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.picScale)
        Me.Controls.Add(Me.picMap)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPeligro"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Hazard maps"
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLevel.ResumeLayout(False)
        Me.grpLevel.PerformLayout()
        Me.grpMap.ResumeLayout(False)
        Me.grpMap.PerformLayout()
        CType(Me.picUHS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCurve, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picMap As System.Windows.Forms.PictureBox
    Friend WithEvents picScale As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboPeriodos As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboTF As System.Windows.Forms.ComboBox
    Friend WithEvents grpLevel As System.Windows.Forms.GroupBox
    Friend WithEvents optProbability As System.Windows.Forms.RadioButton
    Friend WithEvents optIntensity As System.Windows.Forms.RadioButton
    Friend WithEvents txtLevel As System.Windows.Forms.TextBox
    Friend WithEvents grpMap As System.Windows.Forms.GroupBox
    Friend WithEvents chkMap As System.Windows.Forms.CheckBox
    Friend WithEvents chkCities As System.Windows.Forms.CheckBox
    Friend WithEvents chkSources As System.Windows.Forms.CheckBox
    Friend WithEvents chkGrid As System.Windows.Forms.CheckBox
    Friend WithEvents picUHS As System.Windows.Forms.PictureBox
    Friend WithEvents picCurve As System.Windows.Forms.PictureBox
    Friend WithEvents lblSite As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
End Class
