<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSiteEffects
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.comboGrids = New System.Windows.Forms.ComboBox
        Me.Dial1 = New System.Windows.Forms.OpenFileDialog
        Me.listGrids = New System.Windows.Forms.CheckedListBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.picTs = New System.Windows.Forms.PictureBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cmdDraw = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkCities = New System.Windows.Forms.CheckBox
        Me.chkSources = New System.Windows.Forms.CheckBox
        Me.chkMap = New System.Windows.Forms.CheckBox
        Me.chkGrid = New System.Windows.Forms.CheckBox
        Me.hlp = New System.Windows.Forms.HelpProvider
        Me.GroupBox1.SuspendLayout()
        CType(Me.picTs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(230, 78)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(90, 32)
        Me.cmdAdd.TabIndex = 0
        Me.cmdAdd.Text = "Add grid"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(338, 78)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(90, 32)
        Me.cmdRemove.TabIndex = 1
        Me.cmdRemove.Text = "Remove grid"
        Me.cmdRemove.UseVisualStyleBackColor = True
        '
        'comboGrids
        '
        Me.comboGrids.FormattingEnabled = True
        Me.comboGrids.Location = New System.Drawing.Point(22, 34)
        Me.comboGrids.Name = "comboGrids"
        Me.comboGrids.Size = New System.Drawing.Size(613, 21)
        Me.comboGrids.TabIndex = 2
        '
        'Dial1
        '
        Me.Dial1.FileName = "OpenFileDialog1"
        '
        'listGrids
        '
        Me.listGrids.FormattingEnabled = True
        Me.listGrids.Location = New System.Drawing.Point(6, 154)
        Me.listGrids.Name = "listGrids"
        Me.listGrids.Size = New System.Drawing.Size(203, 169)
        Me.listGrids.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.comboGrids)
        Me.GroupBox1.Controls.Add(Me.cmdAdd)
        Me.GroupBox1.Controls.Add(Me.cmdRemove)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(659, 125)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Available site-effects grids"
        '
        'picTs
        '
        Me.picTs.Location = New System.Drawing.Point(242, 153)
        Me.picTs.Name = "picTs"
        Me.picTs.Size = New System.Drawing.Size(429, 367)
        Me.picTs.TabIndex = 6
        Me.picTs.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdDraw)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.listGrids)
        Me.GroupBox3.Controls.Add(Me.chkCities)
        Me.GroupBox3.Controls.Add(Me.chkSources)
        Me.GroupBox3.Controls.Add(Me.chkMap)
        Me.GroupBox3.Controls.Add(Me.chkGrid)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 153)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(216, 367)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Draw options"
        '
        'cmdDraw
        '
        Me.cmdDraw.Location = New System.Drawing.Point(76, 338)
        Me.cmdDraw.Name = "cmdDraw"
        Me.cmdDraw.Size = New System.Drawing.Size(62, 23)
        Me.cmdDraw.TabIndex = 11
        Me.cmdDraw.Text = "Draw"
        Me.cmdDraw.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 129)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(203, 22)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Site-effects grids"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkCities
        '
        Me.chkCities.AutoSize = True
        Me.chkCities.Checked = True
        Me.chkCities.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCities.Location = New System.Drawing.Point(16, 107)
        Me.chkCities.Name = "chkCities"
        Me.chkCities.Size = New System.Drawing.Size(51, 17)
        Me.chkCities.TabIndex = 12
        Me.chkCities.Text = "Cities"
        Me.chkCities.UseVisualStyleBackColor = True
        '
        'chkSources
        '
        Me.chkSources.AutoSize = True
        Me.chkSources.Checked = True
        Me.chkSources.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSources.Location = New System.Drawing.Point(16, 80)
        Me.chkSources.Name = "chkSources"
        Me.chkSources.Size = New System.Drawing.Size(65, 17)
        Me.chkSources.TabIndex = 11
        Me.chkSources.Text = "Sources"
        Me.chkSources.UseVisualStyleBackColor = True
        '
        'chkMap
        '
        Me.chkMap.AutoSize = True
        Me.chkMap.Checked = True
        Me.chkMap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMap.Location = New System.Drawing.Point(16, 53)
        Me.chkMap.Name = "chkMap"
        Me.chkMap.Size = New System.Drawing.Size(47, 17)
        Me.chkMap.TabIndex = 10
        Me.chkMap.Text = "Map"
        Me.chkMap.UseVisualStyleBackColor = True
        '
        'chkGrid
        '
        Me.chkGrid.AutoSize = True
        Me.chkGrid.Checked = True
        Me.chkGrid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGrid.Location = New System.Drawing.Point(16, 26)
        Me.chkGrid.Name = "chkGrid"
        Me.chkGrid.Size = New System.Drawing.Size(45, 17)
        Me.chkGrid.TabIndex = 9
        Me.chkGrid.Text = "Grid"
        Me.chkGrid.UseVisualStyleBackColor = True
        '
        'frmSiteEffects
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(690, 538)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.picTs)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSiteEffects"
        Me.Text = "frmSiteEffects"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.picTs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents comboGrids As System.Windows.Forms.ComboBox
    Friend WithEvents Dial1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents listGrids As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents picTs As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkCities As System.Windows.Forms.CheckBox
    Friend WithEvents chkSources As System.Windows.Forms.CheckBox
    Friend WithEvents chkMap As System.Windows.Forms.CheckBox
    Friend WithEvents chkGrid As System.Windows.Forms.CheckBox
    Friend WithEvents cmdDraw As System.Windows.Forms.Button
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
End Class
