<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTrans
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
	Public WithEvents txtAddress_4 As System.Windows.Forms.TextBox
	Public WithEvents txtAddress_3 As System.Windows.Forms.TextBox
	Public WithEvents txtAddress_2 As System.Windows.Forms.TextBox
	Public WithEvents txtAddress_1 As System.Windows.Forms.TextBox
	Public WithEvents txtDiskItems_5 As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOkay As System.Windows.Forms.Button
	Public WithEvents txtDiskItems_4 As System.Windows.Forms.TextBox
	Public WithEvents txtDiskItems_6 As System.Windows.Forms.TextBox
	Public WithEvents txtDiskItems_3 As System.Windows.Forms.TextBox
	Public WithEvents txtDiskItems_2 As System.Windows.Forms.TextBox
	Public WithEvents txtDiskItems_1 As System.Windows.Forms.TextBox
	Public WithEvents txtCompDisk As System.Windows.Forms.TextBox
	Public WithEvents txtCahierItems_4 As System.Windows.Forms.TextBox
	Public WithEvents txtCahierItems_2 As System.Windows.Forms.TextBox
	Public WithEvents txtCahierItems_3 As System.Windows.Forms.TextBox
	Public WithEvents txtCahierItems_1 As System.Windows.Forms.TextBox
	Public WithEvents txtCahier As System.Windows.Forms.TextBox
	Public WithEvents lblAddress_4 As System.Windows.Forms.Label
	Public WithEvents lblAddress_3 As System.Windows.Forms.Label
	Public WithEvents lblAddress_2 As System.Windows.Forms.Label
	Public WithEvents lblAddress_1 As System.Windows.Forms.Label
	Public WithEvents lblDiskItems_5 As System.Windows.Forms.Label
	Public WithEvents lblDiskItems_4 As System.Windows.Forms.Label
	Public WithEvents lblDiskItems_6 As System.Windows.Forms.Label
	Public WithEvents lblDiskItems_3 As System.Windows.Forms.Label
	Public WithEvents lblDiskItems_2 As System.Windows.Forms.Label
	Public WithEvents lblDiskItems_1 As System.Windows.Forms.Label
	Public WithEvents lblCompDisk As System.Windows.Forms.Label
	Public WithEvents lblCahierItems_4 As System.Windows.Forms.Label
	Public WithEvents lblCahierItems_2 As System.Windows.Forms.Label
	Public WithEvents lblCahierItems_3 As System.Windows.Forms.Label
	Public WithEvents lblCahierItems_1 As System.Windows.Forms.Label
	Public WithEvents lblCahier As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTrans))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtAddress_4 = New System.Windows.Forms.TextBox
		Me.txtAddress_3 = New System.Windows.Forms.TextBox
		Me.txtAddress_2 = New System.Windows.Forms.TextBox
		Me.txtAddress_1 = New System.Windows.Forms.TextBox
		Me.txtDiskItems_5 = New System.Windows.Forms.TextBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOkay = New System.Windows.Forms.Button
		Me.txtDiskItems_4 = New System.Windows.Forms.TextBox
		Me.txtDiskItems_6 = New System.Windows.Forms.TextBox
		Me.txtDiskItems_3 = New System.Windows.Forms.TextBox
		Me.txtDiskItems_2 = New System.Windows.Forms.TextBox
		Me.txtDiskItems_1 = New System.Windows.Forms.TextBox
		Me.txtCompDisk = New System.Windows.Forms.TextBox
		Me.txtCahierItems_4 = New System.Windows.Forms.TextBox
		Me.txtCahierItems_2 = New System.Windows.Forms.TextBox
		Me.txtCahierItems_3 = New System.Windows.Forms.TextBox
		Me.txtCahierItems_1 = New System.Windows.Forms.TextBox
		Me.txtCahier = New System.Windows.Forms.TextBox
		Me.lblAddress_4 = New System.Windows.Forms.Label
		Me.lblAddress_3 = New System.Windows.Forms.Label
		Me.lblAddress_2 = New System.Windows.Forms.Label
		Me.lblAddress_1 = New System.Windows.Forms.Label
		Me.lblDiskItems_5 = New System.Windows.Forms.Label
		Me.lblDiskItems_4 = New System.Windows.Forms.Label
		Me.lblDiskItems_6 = New System.Windows.Forms.Label
		Me.lblDiskItems_3 = New System.Windows.Forms.Label
		Me.lblDiskItems_2 = New System.Windows.Forms.Label
		Me.lblDiskItems_1 = New System.Windows.Forms.Label
		Me.lblCompDisk = New System.Windows.Forms.Label
		Me.lblCahierItems_4 = New System.Windows.Forms.Label
		Me.lblCahierItems_2 = New System.Windows.Forms.Label
		Me.lblCahierItems_3 = New System.Windows.Forms.Label
		Me.lblCahierItems_1 = New System.Windows.Forms.Label
		Me.lblCahier = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.txtAddress_4.AcceptsReturn = True
		Me.txtAddress_4.BackColor = System.Drawing.SystemColors.Window
		Me.txtAddress_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtAddress_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAddress_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAddress_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAddress_4.Location = New System.Drawing.Point(168, 352)
		Me.txtAddress_4.MaxLength = 0
		Me.txtAddress_4.Name = "txtAddress_4"
		Me.txtAddress_4.Size = New System.Drawing.Size(417, 20)
		Me.txtAddress_4.TabIndex = 15
		Me.txtAddress_3.AcceptsReturn = True
		Me.txtAddress_3.BackColor = System.Drawing.SystemColors.Window
		Me.txtAddress_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtAddress_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAddress_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAddress_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAddress_3.Location = New System.Drawing.Point(168, 328)
		Me.txtAddress_3.MaxLength = 0
		Me.txtAddress_3.Name = "txtAddress_3"
		Me.txtAddress_3.Size = New System.Drawing.Size(417, 20)
		Me.txtAddress_3.TabIndex = 14
		Me.txtAddress_2.AcceptsReturn = True
		Me.txtAddress_2.BackColor = System.Drawing.SystemColors.Window
		Me.txtAddress_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtAddress_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAddress_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAddress_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAddress_2.Location = New System.Drawing.Point(168, 304)
		Me.txtAddress_2.MaxLength = 0
		Me.txtAddress_2.Name = "txtAddress_2"
		Me.txtAddress_2.Size = New System.Drawing.Size(417, 20)
		Me.txtAddress_2.TabIndex = 13
		Me.txtAddress_1.AcceptsReturn = True
		Me.txtAddress_1.BackColor = System.Drawing.SystemColors.Window
		Me.txtAddress_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtAddress_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAddress_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAddress_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAddress_1.Location = New System.Drawing.Point(168, 280)
		Me.txtAddress_1.MaxLength = 0
		Me.txtAddress_1.Name = "txtAddress_1"
		Me.txtAddress_1.Size = New System.Drawing.Size(417, 20)
		Me.txtAddress_1.TabIndex = 12
		Me.txtDiskItems_5.AcceptsReturn = True
		Me.txtDiskItems_5.BackColor = System.Drawing.SystemColors.Window
		Me.txtDiskItems_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDiskItems_5.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDiskItems_5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDiskItems_5.Location = New System.Drawing.Point(312, 200)
		Me.txtDiskItems_5.MaxLength = 0
		Me.txtDiskItems_5.Name = "txtDiskItems_5"
		Me.txtDiskItems_5.Size = New System.Drawing.Size(25, 26)
		Me.txtDiskItems_5.TabIndex = 10
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(336, 400)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(81, 33)
		Me.cmdCancel.TabIndex = 28
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.cmdOkay.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOkay.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOkay.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOkay.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOkay.Location = New System.Drawing.Point(208, 400)
		Me.cmdOkay.Name = "cmdOkay"
		Me.cmdOkay.Size = New System.Drawing.Size(81, 33)
		Me.cmdOkay.TabIndex = 27
		Me.cmdOkay.Text = "O&kay"
		Me.cmdOkay.UseVisualStyleBackColor = False
		Me.txtDiskItems_4.AcceptsReturn = True
		Me.txtDiskItems_4.BackColor = System.Drawing.SystemColors.Window
		Me.txtDiskItems_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDiskItems_4.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDiskItems_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDiskItems_4.Location = New System.Drawing.Point(312, 168)
		Me.txtDiskItems_4.MaxLength = 0
		Me.txtDiskItems_4.Name = "txtDiskItems_4"
		Me.txtDiskItems_4.Size = New System.Drawing.Size(25, 26)
		Me.txtDiskItems_4.TabIndex = 9
		Me.txtDiskItems_6.AcceptsReturn = True
		Me.txtDiskItems_6.BackColor = System.Drawing.SystemColors.Window
		Me.txtDiskItems_6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDiskItems_6.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDiskItems_6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDiskItems_6.Location = New System.Drawing.Point(312, 232)
		Me.txtDiskItems_6.MaxLength = 0
		Me.txtDiskItems_6.Name = "txtDiskItems_6"
		Me.txtDiskItems_6.Size = New System.Drawing.Size(25, 26)
		Me.txtDiskItems_6.TabIndex = 11
		Me.txtDiskItems_3.AcceptsReturn = True
		Me.txtDiskItems_3.BackColor = System.Drawing.SystemColors.Window
		Me.txtDiskItems_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDiskItems_3.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDiskItems_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDiskItems_3.Location = New System.Drawing.Point(32, 232)
		Me.txtDiskItems_3.MaxLength = 0
		Me.txtDiskItems_3.Name = "txtDiskItems_3"
		Me.txtDiskItems_3.Size = New System.Drawing.Size(25, 26)
		Me.txtDiskItems_3.TabIndex = 8
		Me.txtDiskItems_2.AcceptsReturn = True
		Me.txtDiskItems_2.BackColor = System.Drawing.SystemColors.Window
		Me.txtDiskItems_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDiskItems_2.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDiskItems_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDiskItems_2.Location = New System.Drawing.Point(32, 200)
		Me.txtDiskItems_2.MaxLength = 0
		Me.txtDiskItems_2.Name = "txtDiskItems_2"
		Me.txtDiskItems_2.Size = New System.Drawing.Size(25, 26)
		Me.txtDiskItems_2.TabIndex = 7
		Me.txtDiskItems_2.Text = "1"
		Me.txtDiskItems_1.AcceptsReturn = True
		Me.txtDiskItems_1.BackColor = System.Drawing.SystemColors.Window
		Me.txtDiskItems_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDiskItems_1.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDiskItems_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDiskItems_1.Location = New System.Drawing.Point(32, 168)
		Me.txtDiskItems_1.MaxLength = 0
		Me.txtDiskItems_1.Name = "txtDiskItems_1"
		Me.txtDiskItems_1.Size = New System.Drawing.Size(25, 26)
		Me.txtDiskItems_1.TabIndex = 6
		Me.txtDiskItems_1.Text = "1"
		Me.txtCompDisk.AcceptsReturn = True
		Me.txtCompDisk.BackColor = System.Drawing.SystemColors.Window
		Me.txtCompDisk.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCompDisk.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCompDisk.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCompDisk.Location = New System.Drawing.Point(8, 136)
		Me.txtCompDisk.MaxLength = 0
		Me.txtCompDisk.Name = "txtCompDisk"
		Me.txtCompDisk.Size = New System.Drawing.Size(25, 26)
		Me.txtCompDisk.TabIndex = 5
		Me.txtCompDisk.Text = "1"
		Me.txtCahierItems_4.AcceptsReturn = True
		Me.txtCahierItems_4.BackColor = System.Drawing.SystemColors.Window
		Me.txtCahierItems_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCahierItems_4.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCahierItems_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCahierItems_4.Location = New System.Drawing.Point(320, 80)
		Me.txtCahierItems_4.MaxLength = 0
		Me.txtCahierItems_4.Name = "txtCahierItems_4"
		Me.txtCahierItems_4.Size = New System.Drawing.Size(25, 26)
		Me.txtCahierItems_4.TabIndex = 4
		Me.txtCahierItems_2.AcceptsReturn = True
		Me.txtCahierItems_2.BackColor = System.Drawing.SystemColors.Window
		Me.txtCahierItems_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCahierItems_2.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCahierItems_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCahierItems_2.Location = New System.Drawing.Point(32, 80)
		Me.txtCahierItems_2.MaxLength = 0
		Me.txtCahierItems_2.Name = "txtCahierItems_2"
		Me.txtCahierItems_2.Size = New System.Drawing.Size(25, 26)
		Me.txtCahierItems_2.TabIndex = 2
		Me.txtCahierItems_3.AcceptsReturn = True
		Me.txtCahierItems_3.BackColor = System.Drawing.SystemColors.Window
		Me.txtCahierItems_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCahierItems_3.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCahierItems_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCahierItems_3.Location = New System.Drawing.Point(320, 48)
		Me.txtCahierItems_3.MaxLength = 0
		Me.txtCahierItems_3.Name = "txtCahierItems_3"
		Me.txtCahierItems_3.Size = New System.Drawing.Size(25, 26)
		Me.txtCahierItems_3.TabIndex = 3
		Me.txtCahierItems_1.AcceptsReturn = True
		Me.txtCahierItems_1.BackColor = System.Drawing.SystemColors.Window
		Me.txtCahierItems_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCahierItems_1.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCahierItems_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCahierItems_1.Location = New System.Drawing.Point(32, 48)
		Me.txtCahierItems_1.MaxLength = 0
		Me.txtCahierItems_1.Name = "txtCahierItems_1"
		Me.txtCahierItems_1.Size = New System.Drawing.Size(25, 26)
		Me.txtCahierItems_1.TabIndex = 1
		Me.txtCahier.AcceptsReturn = True
		Me.txtCahier.BackColor = System.Drawing.SystemColors.Window
		Me.txtCahier.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCahier.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCahier.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCahier.Location = New System.Drawing.Point(8, 16)
		Me.txtCahier.MaxLength = 0
		Me.txtCahier.Name = "txtCahier"
		Me.txtCahier.Size = New System.Drawing.Size(25, 26)
		Me.txtCahier.TabIndex = 0
		Me.txtCahier.Text = "0"
		Me.lblAddress_4.BackColor = System.Drawing.Color.Transparent
		Me.lblAddress_4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAddress_4.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAddress_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAddress_4.Location = New System.Drawing.Point(16, 352)
		Me.lblAddress_4.Name = "lblAddress_4"
		Me.lblAddress_4.Size = New System.Drawing.Size(145, 25)
		Me.lblAddress_4.TabIndex = 33
		Me.lblAddress_4.Text = "City, State, Zip"
		Me.lblAddress_4.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblAddress_3.BackColor = System.Drawing.Color.Transparent
		Me.lblAddress_3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAddress_3.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAddress_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAddress_3.Location = New System.Drawing.Point(16, 328)
		Me.lblAddress_3.Name = "lblAddress_3"
		Me.lblAddress_3.Size = New System.Drawing.Size(145, 25)
		Me.lblAddress_3.TabIndex = 32
		Me.lblAddress_3.Text = "Street:"
		Me.lblAddress_3.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblAddress_2.BackColor = System.Drawing.Color.Transparent
		Me.lblAddress_2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAddress_2.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAddress_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAddress_2.Location = New System.Drawing.Point(16, 304)
		Me.lblAddress_2.Name = "lblAddress_2"
		Me.lblAddress_2.Size = New System.Drawing.Size(145, 25)
		Me.lblAddress_2.TabIndex = 31
		Me.lblAddress_2.Text = "Organization:"
		Me.lblAddress_2.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblAddress_1.BackColor = System.Drawing.Color.Transparent
		Me.lblAddress_1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAddress_1.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAddress_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAddress_1.Location = New System.Drawing.Point(16, 280)
		Me.lblAddress_1.Name = "lblAddress_1"
		Me.lblAddress_1.Size = New System.Drawing.Size(145, 25)
		Me.lblAddress_1.TabIndex = 30
		Me.lblAddress_1.Text = "Your Name:"
		Me.lblAddress_1.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblDiskItems_5.BackColor = System.Drawing.Color.Transparent
		Me.lblDiskItems_5.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDiskItems_5.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDiskItems_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDiskItems_5.Location = New System.Drawing.Point(352, 208)
		Me.lblDiskItems_5.Name = "lblDiskItems_5"
		Me.lblDiskItems_5.Size = New System.Drawing.Size(169, 17)
		Me.lblDiskItems_5.TabIndex = 29
		Me.lblDiskItems_5.Text = "Digital Photos (.jpg)"
		Me.lblDiskItems_4.BackColor = System.Drawing.Color.Transparent
		Me.lblDiskItems_4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDiskItems_4.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDiskItems_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDiskItems_4.Location = New System.Drawing.Point(352, 176)
		Me.lblDiskItems_4.Name = "lblDiskItems_4"
		Me.lblDiskItems_4.Size = New System.Drawing.Size(145, 17)
		Me.lblDiskItems_4.TabIndex = 26
		Me.lblDiskItems_4.Text = "bok File(s) (.bok)"
		Me.lblDiskItems_6.BackColor = System.Drawing.Color.Transparent
		Me.lblDiskItems_6.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDiskItems_6.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDiskItems_6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDiskItems_6.Location = New System.Drawing.Point(352, 240)
		Me.lblDiskItems_6.Name = "lblDiskItems_6"
		Me.lblDiskItems_6.Size = New System.Drawing.Size(153, 25)
		Me.lblDiskItems_6.TabIndex = 25
		Me.lblDiskItems_6.Text = "Project Report (.doc)"
		Me.lblDiskItems_3.BackColor = System.Drawing.Color.Transparent
		Me.lblDiskItems_3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDiskItems_3.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDiskItems_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDiskItems_3.Location = New System.Drawing.Point(64, 240)
		Me.lblDiskItems_3.Name = "lblDiskItems_3"
		Me.lblDiskItems_3.Size = New System.Drawing.Size(201, 25)
		Me.lblDiskItems_3.TabIndex = 24
		Me.lblDiskItems_3.Text = "Field Abstract(s) (.abs)"
		Me.lblDiskItems_2.BackColor = System.Drawing.Color.Transparent
		Me.lblDiskItems_2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDiskItems_2.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDiskItems_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDiskItems_2.Location = New System.Drawing.Point(64, 200)
		Me.lblDiskItems_2.Name = "lblDiskItems_2"
		Me.lblDiskItems_2.Size = New System.Drawing.Size(249, 17)
		Me.lblDiskItems_2.TabIndex = 23
		Me.lblDiskItems_2.Text = "D-File (.dsc)"
		Me.lblDiskItems_1.BackColor = System.Drawing.Color.Transparent
		Me.lblDiskItems_1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDiskItems_1.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDiskItems_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDiskItems_1.Location = New System.Drawing.Point(64, 168)
		Me.lblDiskItems_1.Name = "lblDiskItems_1"
		Me.lblDiskItems_1.Size = New System.Drawing.Size(249, 25)
		Me.lblDiskItems_1.TabIndex = 22
		Me.lblDiskItems_1.Text = "Bluebook Observation File (.hgz)"
		Me.lblCompDisk.BackColor = System.Drawing.Color.Transparent
		Me.lblCompDisk.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompDisk.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompDisk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCompDisk.Location = New System.Drawing.Point(40, 136)
		Me.lblCompDisk.Name = "lblCompDisk"
		Me.lblCompDisk.Size = New System.Drawing.Size(233, 25)
		Me.lblCompDisk.TabIndex = 21
		Me.lblCompDisk.Text = "Computer Disk(s) Containing:"
		Me.lblCahierItems_4.BackColor = System.Drawing.Color.Transparent
		Me.lblCahierItems_4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCahierItems_4.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCahierItems_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCahierItems_4.Location = New System.Drawing.Point(352, 88)
		Me.lblCahierItems_4.Name = "lblCahierItems_4"
		Me.lblCahierItems_4.Size = New System.Drawing.Size(137, 17)
		Me.lblCahierItems_4.TabIndex = 20
		Me.lblCahierItems_4.Text = "Quadrangle Maps"
		Me.lblCahierItems_2.BackColor = System.Drawing.Color.Transparent
		Me.lblCahierItems_2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCahierItems_2.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCahierItems_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCahierItems_2.Location = New System.Drawing.Point(64, 88)
		Me.lblCahierItems_2.Name = "lblCahierItems_2"
		Me.lblCahierItems_2.Size = New System.Drawing.Size(201, 17)
		Me.lblCahierItems_2.TabIndex = 19
		Me.lblCahierItems_2.Text = "Bench Mark Location Plot"
		Me.lblCahierItems_3.BackColor = System.Drawing.Color.Transparent
		Me.lblCahierItems_3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCahierItems_3.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCahierItems_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCahierItems_3.Location = New System.Drawing.Point(352, 48)
		Me.lblCahierItems_3.Name = "lblCahierItems_3"
		Me.lblCahierItems_3.Size = New System.Drawing.Size(249, 17)
		Me.lblCahierItems_3.TabIndex = 18
		Me.lblCahierItems_3.Text = "Diskette File List"
		Me.lblCahierItems_1.BackColor = System.Drawing.Color.Transparent
		Me.lblCahierItems_1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCahierItems_1.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCahierItems_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCahierItems_1.Location = New System.Drawing.Point(64, 56)
		Me.lblCahierItems_1.Name = "lblCahierItems_1"
		Me.lblCahierItems_1.Size = New System.Drawing.Size(129, 17)
		Me.lblCahierItems_1.TabIndex = 17
		Me.lblCahierItems_1.Text = "Project Report"
		Me.lblCahier.BackColor = System.Drawing.Color.Transparent
		Me.lblCahier.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCahier.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCahier.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCahier.Location = New System.Drawing.Point(40, 16)
		Me.lblCahier.Name = "lblCahier"
		Me.lblCahier.Size = New System.Drawing.Size(137, 25)
		Me.lblCahier.TabIndex = 16
		Me.lblCahier.Text = "Cahier Containing:"
		Me.AutoSize = True
		Me.BackColor = System.Drawing.Color.FromARGB(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(624, 442)
		Me.Controls.Add(txtAddress_4)
		Me.Controls.Add(txtAddress_3)
		Me.Controls.Add(txtAddress_2)
		Me.Controls.Add(txtAddress_1)
		Me.Controls.Add(txtDiskItems_5)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOkay)
		Me.Controls.Add(txtDiskItems_4)
		Me.Controls.Add(txtDiskItems_6)
		Me.Controls.Add(txtDiskItems_3)
		Me.Controls.Add(txtDiskItems_2)
		Me.Controls.Add(txtDiskItems_1)
		Me.Controls.Add(txtCompDisk)
		Me.Controls.Add(txtCahierItems_4)
		Me.Controls.Add(txtCahierItems_2)
		Me.Controls.Add(txtCahierItems_3)
		Me.Controls.Add(txtCahierItems_1)
		Me.Controls.Add(txtCahier)
		Me.Controls.Add(lblAddress_4)
		Me.Controls.Add(lblAddress_3)
		Me.Controls.Add(lblAddress_2)
		Me.Controls.Add(lblAddress_1)
		Me.Controls.Add(lblDiskItems_5)
		Me.Controls.Add(lblDiskItems_4)
		Me.Controls.Add(lblDiskItems_6)
		Me.Controls.Add(lblDiskItems_3)
		Me.Controls.Add(lblDiskItems_2)
		Me.Controls.Add(lblDiskItems_1)
		Me.Controls.Add(lblCompDisk)
		Me.Controls.Add(lblCahierItems_4)
		Me.Controls.Add(lblCahierItems_2)
		Me.Controls.Add(lblCahierItems_3)
		Me.Controls.Add(lblCahierItems_1)
		Me.Controls.Add(lblCahier)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Name = "frmTrans"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
