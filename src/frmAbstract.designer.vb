<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbstract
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
	Public WithEvents cboLevLineNumber As System.Windows.Forms.ComboBox
	Public WithEvents cboEndMk As System.Windows.Forms.ComboBox
	Public WithEvents cboStartMk As System.Windows.Forms.ComboBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOkay As System.Windows.Forms.Button
	Public WithEvents txtStartEl As System.Windows.Forms.TextBox
	Public WithEvents lblLineNumber As System.Windows.Forms.Label
	Public WithEvents lblEndMk As System.Windows.Forms.Label
	Public WithEvents lblStartEl As System.Windows.Forms.Label
	Public WithEvents lblStartMk As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbstract))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cboLevLineNumber = New System.Windows.Forms.ComboBox
		Me.cboEndMk = New System.Windows.Forms.ComboBox
		Me.cboStartMk = New System.Windows.Forms.ComboBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOkay = New System.Windows.Forms.Button
		Me.txtStartEl = New System.Windows.Forms.TextBox
		Me.lblLineNumber = New System.Windows.Forms.Label
		Me.lblEndMk = New System.Windows.Forms.Label
		Me.lblStartEl = New System.Windows.Forms.Label
		Me.lblStartMk = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.cboLevLineNumber.BackColor = System.Drawing.SystemColors.Window
		Me.cboLevLineNumber.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboLevLineNumber.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboLevLineNumber.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboLevLineNumber.Location = New System.Drawing.Point(168, 16)
		Me.cboLevLineNumber.Name = "cboLevLineNumber"
		Me.cboLevLineNumber.Size = New System.Drawing.Size(57, 26)
		Me.cboLevLineNumber.TabIndex = 0
		Me.cboEndMk.BackColor = System.Drawing.SystemColors.Window
		Me.cboEndMk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboEndMk.DropDownWidth = 300
		Me.cboEndMk.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboEndMk.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboEndMk.Location = New System.Drawing.Point(168, 160)
		Me.cboEndMk.Name = "cboEndMk"
		Me.cboEndMk.Size = New System.Drawing.Size(265, 26)
		Me.cboEndMk.TabIndex = 3
		Me.cboStartMk.BackColor = System.Drawing.SystemColors.Window
		Me.cboStartMk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboStartMk.DropDownWidth = 300
		Me.cboStartMk.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboStartMk.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboStartMk.Location = New System.Drawing.Point(168, 64)
		Me.cboStartMk.Name = "cboStartMk"
		Me.cboStartMk.Size = New System.Drawing.Size(265, 26)
		Me.cboStartMk.TabIndex = 1
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(256, 208)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(65, 33)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.cmdOkay.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOkay.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOkay.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOkay.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOkay.Location = New System.Drawing.Point(112, 208)
		Me.cmdOkay.Name = "cmdOkay"
		Me.cmdOkay.Size = New System.Drawing.Size(73, 33)
		Me.cmdOkay.TabIndex = 4
		Me.cmdOkay.Text = "O&kay"
		Me.cmdOkay.UseVisualStyleBackColor = False
		Me.txtStartEl.AcceptsReturn = True
		Me.txtStartEl.BackColor = System.Drawing.SystemColors.Window
		Me.txtStartEl.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtStartEl.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtStartEl.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtStartEl.Location = New System.Drawing.Point(168, 112)
		Me.txtStartEl.MaxLength = 0
		Me.txtStartEl.Name = "txtStartEl"
		Me.txtStartEl.Size = New System.Drawing.Size(113, 26)
		Me.txtStartEl.TabIndex = 2
		Me.lblLineNumber.BackColor = System.Drawing.Color.Transparent
		Me.lblLineNumber.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLineNumber.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLineNumber.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLineNumber.Location = New System.Drawing.Point(8, 16)
		Me.lblLineNumber.Name = "lblLineNumber"
		Me.lblLineNumber.Size = New System.Drawing.Size(145, 17)
		Me.lblLineNumber.TabIndex = 9
		Me.lblLineNumber.Text = "Part Number:"
		Me.lblLineNumber.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblEndMk.BackColor = System.Drawing.Color.Transparent
		Me.lblEndMk.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEndMk.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEndMk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEndMk.Location = New System.Drawing.Point(8, 160)
		Me.lblEndMk.Name = "lblEndMk"
		Me.lblEndMk.Size = New System.Drawing.Size(153, 20)
		Me.lblEndMk.TabIndex = 8
		Me.lblEndMk.Text = "Ending Bench Mark:"
		Me.lblStartEl.BackColor = System.Drawing.Color.Transparent
		Me.lblStartEl.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStartEl.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStartEl.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStartEl.Location = New System.Drawing.Point(8, 112)
		Me.lblStartEl.Name = "lblStartEl"
		Me.lblStartEl.Size = New System.Drawing.Size(137, 20)
		Me.lblStartEl.TabIndex = 7
		Me.lblStartEl.Text = "Starting Elevation:"
		Me.lblStartMk.BackColor = System.Drawing.Color.Transparent
		Me.lblStartMk.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStartMk.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStartMk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStartMk.Location = New System.Drawing.Point(8, 64)
		Me.lblStartMk.Name = "lblStartMk"
		Me.lblStartMk.Size = New System.Drawing.Size(161, 20)
		Me.lblStartMk.TabIndex = 6
		Me.lblStartMk.Text = "Starting Bench Mark:"
		Me.AutoSize = True
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(441, 257)
		Me.Controls.Add(cboLevLineNumber)
		Me.Controls.Add(cboEndMk)
		Me.Controls.Add(cboStartMk)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOkay)
		Me.Controls.Add(txtStartEl)
		Me.Controls.Add(lblLineNumber)
		Me.Controls.Add(lblEndMk)
		Me.Controls.Add(lblStartEl)
		Me.Controls.Add(lblStartMk)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Name = "frmAbstract"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Abstract"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
