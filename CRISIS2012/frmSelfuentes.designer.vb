<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelfuentes
#Region "Windows Form "
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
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
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        Public WithEvents Cmdexit As System.Windows.Forms.Button
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Grid = New System.Windows.Forms.DataGridView()
        Me.SourceNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Selected = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cmdexit = New System.Windows.Forms.Button()
        Me.cmdClearAll = New System.Windows.Forms.Button()
        Me.cmdMarkAll = New System.Windows.Forms.Button()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grid
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Grid.AllowUserToAddRows = False
        Me.Grid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.Grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SourceNumber, Me.SourceName, Me.Selected})
        Me.Grid.Location = New System.Drawing.Point(12, 52)
        Me.Grid.Name = "Grid"
        Me.Grid.RowHeadersVisible = False
        Me.Grid.Size = New System.Drawing.Size(471, 358)
        Me.Grid.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.Grid, "Choose a selection of sources to display")
        '
        'SourceNumber
        '
        Me.SourceNumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.SourceNumber.DefaultCellStyle = DataGridViewCellStyle2
        Me.SourceNumber.HeaderText = "Number"
        Me.SourceNumber.Name = "SourceNumber"
        Me.SourceNumber.ReadOnly = True
        Me.SourceNumber.Width = 69
        '
        'SourceName
        '
        Me.SourceName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.SourceName.DefaultCellStyle = DataGridViewCellStyle3
        Me.SourceName.HeaderText = "Name"
        Me.SourceName.Name = "SourceName"
        Me.SourceName.ReadOnly = True
        '
        'Selected
        '
        Me.Selected.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Selected.DefaultCellStyle = DataGridViewCellStyle4
        Me.Selected.HeaderText = "Selected"
        Me.Selected.Name = "Selected"
        Me.Selected.Width = 74
        '
        'Cmdexit
        '
        Me.Cmdexit.BackColor = System.Drawing.SystemColors.Control
        Me.Cmdexit.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmdexit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmdexit.Location = New System.Drawing.Point(416, 9)
        Me.Cmdexit.Name = "Cmdexit"
        Me.Cmdexit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmdexit.Size = New System.Drawing.Size(67, 25)
        Me.Cmdexit.TabIndex = 1
        Me.Cmdexit.Text = "Exit"
        Me.Cmdexit.UseVisualStyleBackColor = True
        '
        'cmdClearAll
        '
        Me.cmdClearAll.Location = New System.Drawing.Point(162, 19)
        Me.cmdClearAll.Name = "cmdClearAll"
        Me.cmdClearAll.Size = New System.Drawing.Size(67, 25)
        Me.cmdClearAll.TabIndex = 3
        Me.cmdClearAll.Text = "Clear All"
        Me.cmdClearAll.UseVisualStyleBackColor = True
        '
        'cmdMarkAll
        '
        Me.cmdMarkAll.Location = New System.Drawing.Point(244, 19)
        Me.cmdMarkAll.Name = "cmdMarkAll"
        Me.cmdMarkAll.Size = New System.Drawing.Size(67, 25)
        Me.cmdMarkAll.TabIndex = 4
        Me.cmdMarkAll.Text = "Select All"
        Me.cmdMarkAll.UseVisualStyleBackColor = True
        '
        'frmSelfuentes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(499, 422)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdMarkAll)
        Me.Controls.Add(Me.cmdClearAll)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.Cmdexit)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmselfuentes"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Choosing the sources to draw"
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Grid As System.Windows.Forms.DataGridView
    Friend WithEvents SourceNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Selected As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdClearAll As System.Windows.Forms.Button
    Friend WithEvents cmdMarkAll As System.Windows.Forms.Button
#End Region
End Class
