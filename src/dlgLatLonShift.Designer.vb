<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLatLonShift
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
	Public WithEvents txtShiftLon As System.Windows.Forms.TextBox
	Public WithEvents txtShiftLat As System.Windows.Forms.TextBox
    Public WithEvents txtPhotoLon As System.Windows.Forms.TextBox
    Public WithEvents txtPhotoLat As System.Windows.Forms.TextBox
	Public WithEvents txtLon As System.Windows.Forms.TextBox
	Public WithEvents txtLat As System.Windows.Forms.TextBox
	Public WithEvents btnCancel As System.Windows.Forms.Button
	Public WithEvents OKButton As System.Windows.Forms.Button
	Public WithEvents lblShift As System.Windows.Forms.Label
	Public WithEvents lblLon As System.Windows.Forms.Label
	Public WithEvents lblLat As System.Windows.Forms.Label
	Public WithEvents lblPhoto As System.Windows.Forms.Label
	Public WithEvents lblActual As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgLatLonShift))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.txtPhotoLon = New System.Windows.Forms.TextBox
		Me.txtPhotoLat = New System.Windows.Forms.TextBox
		Me.txtLon = New System.Windows.Forms.TextBox
		Me.txtLat = New System.Windows.Forms.TextBox
		Me.txtShiftLon = New System.Windows.Forms.TextBox
		Me.txtShiftLat = New System.Windows.Forms.TextBox
		Me.btnCancel = New System.Windows.Forms.Button
		Me.OKButton = New System.Windows.Forms.Button
		Me.lblShift = New System.Windows.Forms.Label
		Me.lblLon = New System.Windows.Forms.Label
		Me.lblLat = New System.Windows.Forms.Label
		Me.lblPhoto = New System.Windows.Forms.Label
		Me.lblActual = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.txtPhotoLon.AcceptsReturn = True
		Me.txtPhotoLon.BackColor = System.Drawing.SystemColors.Window
		Me.txtPhotoLon.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPhotoLon.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPhotoLon.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPhotoLon.Location = New System.Drawing.Point(276, 74)
		Me.txtPhotoLon.Margin = New System.Windows.Forms.Padding(4)
		Me.txtPhotoLon.MaxLength = 0
		Me.txtPhotoLon.Name = "txtPhotoLon"
		Me.txtPhotoLon.Size = New System.Drawing.Size(196, 26)
		Me.txtPhotoLon.TabIndex = 3
		Me.ToolTip1.SetToolTip(Me.txtPhotoLon, "DDDMMSS.s")
		Me.txtPhotoLat.AcceptsReturn = True
		Me.txtPhotoLat.BackColor = System.Drawing.SystemColors.Window
		Me.txtPhotoLat.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPhotoLat.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPhotoLat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPhotoLat.Location = New System.Drawing.Point(278, 40)
		Me.txtPhotoLat.Margin = New System.Windows.Forms.Padding(4)
		Me.txtPhotoLat.MaxLength = 0
		Me.txtPhotoLat.Name = "txtPhotoLat"
		Me.txtPhotoLat.Size = New System.Drawing.Size(196, 26)
		Me.txtPhotoLat.TabIndex = 2
		Me.ToolTip1.SetToolTip(Me.txtPhotoLat, "DDMMSS.s")
		Me.txtLon.AcceptsReturn = True
		Me.txtLon.BackColor = System.Drawing.SystemColors.Window
		Me.txtLon.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLon.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLon.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLon.Location = New System.Drawing.Point(72, 74)
		Me.txtLon.Margin = New System.Windows.Forms.Padding(4)
		Me.txtLon.MaxLength = 0
		Me.txtLon.Name = "txtLon"
		Me.txtLon.Size = New System.Drawing.Size(196, 26)
		Me.txtLon.TabIndex = 1
		Me.ToolTip1.SetToolTip(Me.txtLon, "DDDMMSS.s")
		Me.txtLat.AcceptsReturn = True
		Me.txtLat.BackColor = System.Drawing.SystemColors.Window
		Me.txtLat.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLat.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLat.Location = New System.Drawing.Point(72, 40)
		Me.txtLat.Margin = New System.Windows.Forms.Padding(4)
		Me.txtLat.MaxLength = 0
		Me.txtLat.Name = "txtLat"
		Me.txtLat.Size = New System.Drawing.Size(196, 26)
		Me.txtLat.TabIndex = 0
		Me.ToolTip1.SetToolTip(Me.txtLat, "DDMMSS.s")
		Me.txtShiftLon.AcceptsReturn = True
		Me.txtShiftLon.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
		Me.txtShiftLon.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtShiftLon.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtShiftLon.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtShiftLon.Location = New System.Drawing.Point(483, 74)
		Me.txtShiftLon.Margin = New System.Windows.Forms.Padding(4)
		Me.txtShiftLon.MaxLength = 0
		Me.txtShiftLon.Name = "txtShiftLon"
		Me.txtShiftLon.ReadOnly = True
		Me.txtShiftLon.Size = New System.Drawing.Size(103, 26)
		Me.txtShiftLon.TabIndex = 6
		Me.txtShiftLon.TabStop = False
		Me.txtShiftLat.AcceptsReturn = True
		Me.txtShiftLat.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
		Me.txtShiftLat.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtShiftLat.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtShiftLat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtShiftLat.Location = New System.Drawing.Point(483, 40)
		Me.txtShiftLat.Margin = New System.Windows.Forms.Padding(4)
		Me.txtShiftLat.MaxLength = 0
		Me.txtShiftLat.Name = "txtShiftLat"
		Me.txtShiftLat.ReadOnly = True
		Me.txtShiftLat.Size = New System.Drawing.Size(103, 26)
		Me.txtShiftLat.TabIndex = 5
		Me.txtShiftLat.TabStop = False
		Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
		Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnCancel.Location = New System.Drawing.Point(321, 108)
		Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(104, 31)
		Me.btnCancel.TabIndex = 7
		Me.btnCancel.Text = "Cancel"
		Me.btnCancel.UseVisualStyleBackColor = False
		Me.OKButton.BackColor = System.Drawing.SystemColors.Control
		Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.OKButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OKButton.Location = New System.Drawing.Point(187, 108)
		Me.OKButton.Margin = New System.Windows.Forms.Padding(4)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.Size = New System.Drawing.Size(104, 31)
		Me.OKButton.TabIndex = 4
		Me.OKButton.Text = "OK"
		Me.OKButton.UseVisualStyleBackColor = False
		Me.lblShift.BackColor = System.Drawing.Color.Transparent
		Me.lblShift.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblShift.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblShift.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblShift.Location = New System.Drawing.Point(483, 10)
		Me.lblShift.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblShift.Name = "lblShift"
		Me.lblShift.Size = New System.Drawing.Size(104, 21)
		Me.lblShift.TabIndex = 12
		Me.lblShift.Text = "SHIFT"
		Me.lblShift.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblLon.BackColor = System.Drawing.Color.Transparent
		Me.lblLon.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLon.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLon.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLon.Location = New System.Drawing.Point(22, 79)
		Me.lblLon.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLon.Name = "lblLon"
		Me.lblLon.Size = New System.Drawing.Size(42, 21)
		Me.lblLon.TabIndex = 11
		Me.lblLon.Text = "LON"
		Me.lblLon.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblLat.BackColor = System.Drawing.Color.Transparent
		Me.lblLat.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLat.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLat.Location = New System.Drawing.Point(21, 45)
		Me.lblLat.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLat.Name = "lblLat"
		Me.lblLat.Size = New System.Drawing.Size(42, 21)
		Me.lblLat.TabIndex = 10
		Me.lblLat.Text = "LAT"
		Me.lblLat.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblPhoto.BackColor = System.Drawing.Color.Transparent
		Me.lblPhoto.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPhoto.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPhoto.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPhoto.Location = New System.Drawing.Point(288, 10)
		Me.lblPhoto.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblPhoto.Name = "lblPhoto"
		Me.lblPhoto.Size = New System.Drawing.Size(176, 21)
		Me.lblPhoto.TabIndex = 9
		Me.lblPhoto.Text = "Photo"
		Me.lblPhoto.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblActual.BackColor = System.Drawing.Color.Transparent
		Me.lblActual.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblActual.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblActual.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblActual.Location = New System.Drawing.Point(82, 10)
		Me.lblActual.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblActual.Name = "lblActual"
		Me.lblActual.Size = New System.Drawing.Size(176, 21)
		Me.lblActual.TabIndex = 8
		Me.lblActual.Text = "Actual"
		Me.lblActual.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.AutoSize = True
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(607, 147)
		Me.Controls.Add(Me.txtShiftLon)
		Me.Controls.Add(Me.txtShiftLat)
		Me.Controls.Add(Me.txtPhotoLon)
		Me.Controls.Add(Me.txtPhotoLat)
		Me.Controls.Add(Me.txtLon)
		Me.Controls.Add(Me.txtLat)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.OKButton)
		Me.Controls.Add(Me.lblShift)
		Me.Controls.Add(Me.lblLon)
		Me.Controls.Add(Me.lblLat)
		Me.Controls.Add(Me.lblPhoto)
		Me.Controls.Add(Me.lblActual)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgLatLonShift"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "PLOTTING SHIFT"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
