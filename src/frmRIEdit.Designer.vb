<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRIEdit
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRIEdit))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.cmdExit = New System.Windows.Forms.Button()
    Me.cmdSave = New System.Windows.Forms.Button()
    Me.DGV1 = New System.Windows.Forms.DataGridView()
    Me.colLabel = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.colText = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.StatusBar1 = New System.Windows.Forms.StatusStrip()
    Me.StatusBar1_Panel1 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.StatusBar1_Panel2 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.lblItem_22 = New System.Windows.Forms.Label()
    CType(Me.DGV1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.StatusBar1.SuspendLayout()
    Me.SuspendLayout()
    '
    'cmdExit
    '
    Me.cmdExit.Anchor = System.Windows.Forms.AnchorStyles.Bottom
    Me.cmdExit.Location = New System.Drawing.Point(591, 600)
    Me.cmdExit.Name = "cmdExit"
    Me.cmdExit.Size = New System.Drawing.Size(120, 31)
    Me.cmdExit.TabIndex = 55
    Me.cmdExit.Text = "Cancel"
    Me.cmdExit.UseVisualStyleBackColor = True
    '
    'cmdSave
    '
    Me.cmdSave.Anchor = System.Windows.Forms.AnchorStyles.Bottom
    Me.cmdSave.Location = New System.Drawing.Point(368, 600)
    Me.cmdSave.Name = "cmdSave"
    Me.cmdSave.Size = New System.Drawing.Size(120, 31)
    Me.cmdSave.TabIndex = 54
    Me.cmdSave.Text = "Okay"
    Me.cmdSave.UseVisualStyleBackColor = True
    '
    'DGV1
    '
    Me.DGV1.AllowDrop = True
    Me.DGV1.AllowUserToAddRows = False
    Me.DGV1.AllowUserToDeleteRows = False
    Me.DGV1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
    Me.DGV1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.DGV1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.DGV1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colLabel, Me.colText})
    Me.DGV1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.DGV1.Location = New System.Drawing.Point(0, 0)
    Me.DGV1.Name = "DGV1"
    Me.DGV1.Size = New System.Drawing.Size(1087, 645)
    Me.DGV1.TabIndex = 53
    '
    'colLabel
    '
    Me.colLabel.HeaderText = ""
    Me.colLabel.Name = "colLabel"
    Me.colLabel.ReadOnly = True
    Me.colLabel.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'colText
    '
    Me.colText.HeaderText = "Item"
    Me.colText.MaxInputLength = 50
    Me.colText.Name = "colText"
    Me.colText.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'StatusBar1
    '
    Me.StatusBar1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.StatusBar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusBar1_Panel1, Me.StatusBar1_Panel2})
    Me.StatusBar1.Location = New System.Drawing.Point(0, 645)
    Me.StatusBar1.Name = "StatusBar1"
    Me.StatusBar1.Size = New System.Drawing.Size(1087, 22)
    Me.StatusBar1.TabIndex = 51
    '
    'StatusBar1_Panel1
    '
    Me.StatusBar1_Panel1.AutoSize = False
    Me.StatusBar1_Panel1.BackColor = System.Drawing.Color.White
    Me.StatusBar1_Panel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
    Me.StatusBar1_Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
    Me.StatusBar1_Panel1.Margin = New System.Windows.Forms.Padding(0)
    Me.StatusBar1_Panel1.Name = "StatusBar1_Panel1"
    Me.StatusBar1_Panel1.Size = New System.Drawing.Size(101, 22)
    Me.StatusBar1_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'StatusBar1_Panel2
    '
    Me.StatusBar1_Panel2.AutoSize = False
    Me.StatusBar1_Panel2.BackColor = System.Drawing.Color.White
    Me.StatusBar1_Panel2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
    Me.StatusBar1_Panel2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
    Me.StatusBar1_Panel2.Margin = New System.Windows.Forms.Padding(0)
    Me.StatusBar1_Panel2.Name = "StatusBar1_Panel2"
    Me.StatusBar1_Panel2.Size = New System.Drawing.Size(101, 22)
    Me.StatusBar1_Panel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblItem_22
    '
    Me.lblItem_22.BackColor = System.Drawing.Color.Transparent
    Me.lblItem_22.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblItem_22.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblItem_22.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblItem_22.Location = New System.Drawing.Point(304, 0)
    Me.lblItem_22.Name = "lblItem_22"
    Me.lblItem_22.Size = New System.Drawing.Size(9, 21)
    Me.lblItem_22.TabIndex = 52
    Me.lblItem_22.Text = "*"
    '
    'frmRIEdit
    '
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(1087, 667)
    Me.Controls.Add(Me.cmdExit)
    Me.Controls.Add(Me.cmdSave)
    Me.Controls.Add(Me.DGV1)
    Me.Controls.Add(Me.StatusBar1)
    Me.Controls.Add(Me.lblItem_22)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.KeyPreview = True
    Me.Name = "frmRIEdit"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = " RI Load Script Editor"
    CType(Me.DGV1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.StatusBar1.ResumeLayout(False)
    Me.StatusBar1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
#End Region
	Friend WithEvents cmdExit As System.Windows.Forms.Button
	Friend WithEvents cmdSave As System.Windows.Forms.Button
	Friend WithEvents DGV1 As System.Windows.Forms.DataGridView
	Friend WithEvents colLabel As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents colText As System.Windows.Forms.DataGridViewTextBoxColumn
  Public WithEvents StatusBar1 As System.Windows.Forms.StatusStrip
    Public WithEvents StatusBar1_Panel1 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents StatusBar1_Panel2 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents lblItem_22 As System.Windows.Forms.Label
End Class
