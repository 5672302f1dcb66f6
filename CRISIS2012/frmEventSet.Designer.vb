<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEventSet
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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Checkcity = New System.Windows.Forms.CheckBox
        Me.Checkmap = New System.Windows.Forms.CheckBox
        Me.Checkgrid = New System.Windows.Forms.CheckBox
        Me.txtY = New System.Windows.Forms.TextBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.dialSave = New System.Windows.Forms.SaveFileDialog
        Me.txtX = New System.Windows.Forms.TextBox
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(213, 20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(792, 483)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Checkcity)
        Me.Frame2.Controls.Add(Me.Checkmap)
        Me.Frame2.Controls.Add(Me.Checkgrid)
        Me.Frame2.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Frame2.Location = New System.Drawing.Point(23, 20)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(2)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(2)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(177, 70)
        Me.Frame2.TabIndex = 52
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Draw options"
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
        Me.Checkcity.Size = New System.Drawing.Size(64, 21)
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
        Me.Checkmap.Size = New System.Drawing.Size(57, 21)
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
        Me.Checkgrid.Size = New System.Drawing.Size(57, 21)
        Me.Checkgrid.TabIndex = 12
        Me.Checkgrid.Text = "Grid"
        Me.Checkgrid.UseVisualStyleBackColor = False
        '
        'txtY
        '
        Me.txtY.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtY.Location = New System.Drawing.Point(881, 509)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(124, 22)
        Me.txtY.TabIndex = 54
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(23, 95)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(177, 35)
        Me.cmdSave.TabIndex = 55
        Me.cmdSave.Text = "Save Event Set"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'dialSave
        '
        Me.dialSave.CheckFileExists = True
        Me.dialSave.DefaultExt = "evs"
        '
        'txtX
        '
        Me.txtX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtX.Location = New System.Drawing.Point(762, 509)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(113, 22)
        Me.txtX.TabIndex = 53
        '
        'frmEventSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1015, 557)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.txtY)
        Me.Controls.Add(Me.txtX)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "frmEventSet"
        Me.Text = "Event Set"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Checkcity As System.Windows.Forms.CheckBox
    Public WithEvents Checkmap As System.Windows.Forms.CheckBox
    Public WithEvents Checkgrid As System.Windows.Forms.CheckBox
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents dialSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents txtX As System.Windows.Forms.TextBox
End Class
