<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dlgRIRecType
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
	Public WithEvents optTX As System.Windows.Forms.RadioButton
	Public WithEvents optRO As System.Windows.Forms.RadioButton
	Public WithEvents optRC As System.Windows.Forms.RadioButton
	Public WithEvents optRI As System.Windows.Forms.RadioButton
	Public WithEvents optII As System.Windows.Forms.RadioButton
	Public WithEvents Cancel_Button As System.Windows.Forms.Button
	Public WithEvents OKButton As System.Windows.Forms.Button
	Public WithEvents lblRecType As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optTX = New System.Windows.Forms.RadioButton()
        Me.optRO = New System.Windows.Forms.RadioButton()
        Me.optRC = New System.Windows.Forms.RadioButton()
        Me.optRI = New System.Windows.Forms.RadioButton()
        Me.optII = New System.Windows.Forms.RadioButton()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.lblRecType = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'optTX
        '
        Me.optTX.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.optTX.Cursor = System.Windows.Forms.Cursors.Default
        Me.optTX.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optTX.Location = New System.Drawing.Point(8, 144)
        Me.optTX.Name = "optTX"
        Me.optTX.Size = New System.Drawing.Size(265, 17)
        Me.optTX.TabIndex = 7
        Me.optTX.TabStop = True
        Me.optTX.Text = "TX - Text"
        Me.optTX.UseVisualStyleBackColor = False
        '
        'optRO
        '
        Me.optRO.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.optRO.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRO.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRO.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRO.Location = New System.Drawing.Point(8, 120)
        Me.optRO.Name = "optRO"
        Me.optRO.Size = New System.Drawing.Size(265, 17)
        Me.optRO.TabIndex = 6
        Me.optRO.TabStop = True
        Me.optRO.Text = "RO - Rod Observation"
        Me.optRO.UseVisualStyleBackColor = False
        '
        'optRC
        '
        Me.optRC.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.optRC.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRC.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRC.Location = New System.Drawing.Point(8, 96)
        Me.optRC.Name = "optRC"
        Me.optRC.Size = New System.Drawing.Size(265, 17)
        Me.optRC.TabIndex = 5
        Me.optRC.TabStop = True
        Me.optRC.Text = "RC - Rod Calibration"
        Me.optRC.UseVisualStyleBackColor = False
        '
        'optRI
        '
        Me.optRI.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.optRI.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRI.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRI.Location = New System.Drawing.Point(8, 72)
        Me.optRI.Name = "optRI"
        Me.optRI.Size = New System.Drawing.Size(265, 17)
        Me.optRI.TabIndex = 4
        Me.optRI.TabStop = True
        Me.optRI.Text = "RI - Rod Information"
        Me.optRI.UseVisualStyleBackColor = False
        '
        'optII
        '
        Me.optII.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.optII.Cursor = System.Windows.Forms.Cursors.Default
        Me.optII.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optII.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optII.Location = New System.Drawing.Point(8, 48)
        Me.optII.Name = "optII"
        Me.optII.Size = New System.Drawing.Size(265, 17)
        Me.optII.TabIndex = 3
        Me.optII.TabStop = True
        Me.optII.Text = "II - Instrument Index and Calibration"
        Me.optII.UseVisualStyleBackColor = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel_Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel_Button.Location = New System.Drawing.Point(296, 96)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(81, 25)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'OKButton
        '
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(296, 64)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(81, 25)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = False
        '
        'lblRecType
        '
        Me.lblRecType.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblRecType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRecType.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRecType.Location = New System.Drawing.Point(64, 8)
        Me.lblRecType.Name = "lblRecType"
        Me.lblRecType.Size = New System.Drawing.Size(161, 17)
        Me.lblRecType.TabIndex = 2
        Me.lblRecType.Text = "Select Record Type:"
        '
        'dlgRIRecType
        '
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(385, 176)
        Me.Controls.Add(Me.optTX)
        Me.Controls.Add(Me.optRO)
        Me.Controls.Add(Me.optRC)
        Me.Controls.Add(Me.optRI)
        Me.Controls.Add(Me.optII)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.lblRecType)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgRIRecType"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RILoad Record Type"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
