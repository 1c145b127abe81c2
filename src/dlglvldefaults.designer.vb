<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlglvldefaults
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
	Public WithEvents txtCProbeHt As System.Windows.Forms.TextBox
	Public WithEvents txtObserver As System.Windows.Forms.TextBox
	Public WithEvents OptSunWind As System.Windows.Forms.RadioButton
	Public WithEvents OptWindSun As System.Windows.Forms.RadioButton
	Public WithEvents fraWeatherCode As System.Windows.Forms.GroupBox
	Public WithEvents cmdClrInst As System.Windows.Forms.Button
	Public WithEvents cboColApp As System.Windows.Forms.ComboBox
	Public WithEvents txtOrder As System.Windows.Forms.TextBox
	Public WithEvents txtClass As System.Windows.Forms.TextBox
	Public WithEvents cboRdOnMk As System.Windows.Forms.ComboBox
	Public WithEvents txtStadiaF As System.Windows.Forms.TextBox
	Public WithEvents cboStadiaCode As System.Windows.Forms.ComboBox
	Public WithEvents cboTimeZone As System.Windows.Forms.ComboBox
	Public WithEvents cboTempScale As System.Windows.Forms.ComboBox
	Public WithEvents txtLProbeHt As System.Windows.Forms.TextBox
	Public WithEvents txtUProbeHt As System.Windows.Forms.TextBox
	Public WithEvents cboUnits As System.Windows.Forms.ComboBox
	Public WithEvents txtRod2Const As System.Windows.Forms.TextBox
	Public WithEvents txtRod2Serial As System.Windows.Forms.TextBox
	Public WithEvents txtRod2Code As System.Windows.Forms.TextBox
	Public WithEvents txtRod1Const As System.Windows.Forms.TextBox
	Public WithEvents txtRod1Serial As System.Windows.Forms.TextBox
	Public WithEvents txtRod1Code As System.Windows.Forms.TextBox
	Public WithEvents txtInstSerial As System.Windows.Forms.TextBox
	Public WithEvents txtInstCode As System.Windows.Forms.TextBox
	Public WithEvents btnCancel As System.Windows.Forms.Button
	Public WithEvents OKButton As System.Windows.Forms.Button
	Public WithEvents Label1_14 As System.Windows.Forms.Label
	Public WithEvents Label1_11 As System.Windows.Forms.Label
	Public WithEvents Label1_22 As System.Windows.Forms.Label
	Public WithEvents Label1_21 As System.Windows.Forms.Label
	Public WithEvents Label1_20 As System.Windows.Forms.Label
	Public WithEvents Label1_19 As System.Windows.Forms.Label
	Public WithEvents Label1_18 As System.Windows.Forms.Label
	Public WithEvents Label1_17 As System.Windows.Forms.Label
	Public WithEvents Label1_13 As System.Windows.Forms.Label
	Public WithEvents Label1_12 As System.Windows.Forms.Label
	Public WithEvents Label1_10 As System.Windows.Forms.Label
	Public WithEvents Label1_9 As System.Windows.Forms.Label
	Public WithEvents Label1_8 As System.Windows.Forms.Label
	Public WithEvents Label1_7 As System.Windows.Forms.Label
	Public WithEvents Label1_6 As System.Windows.Forms.Label
	Public WithEvents Label1_5 As System.Windows.Forms.Label
	Public WithEvents Label1_4 As System.Windows.Forms.Label
	Public WithEvents Label1_3 As System.Windows.Forms.Label
	Public WithEvents Label1_2 As System.Windows.Forms.Label
	Public WithEvents Label1_1 As System.Windows.Forms.Label
	Public WithEvents Label1_0 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlglvldefaults))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtCProbeHt = New System.Windows.Forms.TextBox()
        Me.txtObserver = New System.Windows.Forms.TextBox()
        Me.cboColApp = New System.Windows.Forms.ComboBox()
        Me.txtOrder = New System.Windows.Forms.TextBox()
        Me.txtClass = New System.Windows.Forms.TextBox()
        Me.cboRdOnMk = New System.Windows.Forms.ComboBox()
        Me.txtStadiaF = New System.Windows.Forms.TextBox()
        Me.cboStadiaCode = New System.Windows.Forms.ComboBox()
        Me.cboTimeZone = New System.Windows.Forms.ComboBox()
        Me.cboTempScale = New System.Windows.Forms.ComboBox()
        Me.txtLProbeHt = New System.Windows.Forms.TextBox()
        Me.txtUProbeHt = New System.Windows.Forms.TextBox()
        Me.cboUnits = New System.Windows.Forms.ComboBox()
        Me.txtRod2Const = New System.Windows.Forms.TextBox()
        Me.txtRod2Serial = New System.Windows.Forms.TextBox()
        Me.txtRod2Code = New System.Windows.Forms.TextBox()
        Me.txtRod1Const = New System.Windows.Forms.TextBox()
        Me.txtRod1Serial = New System.Windows.Forms.TextBox()
        Me.txtRod1Code = New System.Windows.Forms.TextBox()
        Me.txtInstSerial = New System.Windows.Forms.TextBox()
        Me.txtInstCode = New System.Windows.Forms.TextBox()
        Me.Label1_14 = New System.Windows.Forms.Label()
        Me.Label1_18 = New System.Windows.Forms.Label()
        Me.Label1_17 = New System.Windows.Forms.Label()
        Me.fraWeatherCode = New System.Windows.Forms.GroupBox()
        Me.OptSunWind = New System.Windows.Forms.RadioButton()
        Me.OptWindSun = New System.Windows.Forms.RadioButton()
        Me.cmdClrInst = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.Label1_11 = New System.Windows.Forms.Label()
        Me.Label1_22 = New System.Windows.Forms.Label()
        Me.Label1_21 = New System.Windows.Forms.Label()
        Me.Label1_20 = New System.Windows.Forms.Label()
        Me.Label1_19 = New System.Windows.Forms.Label()
        Me.Label1_13 = New System.Windows.Forms.Label()
        Me.Label1_12 = New System.Windows.Forms.Label()
        Me.Label1_10 = New System.Windows.Forms.Label()
        Me.Label1_9 = New System.Windows.Forms.Label()
        Me.Label1_8 = New System.Windows.Forms.Label()
        Me.Label1_7 = New System.Windows.Forms.Label()
        Me.Label1_6 = New System.Windows.Forms.Label()
        Me.Label1_5 = New System.Windows.Forms.Label()
        Me.Label1_4 = New System.Windows.Forms.Label()
        Me.Label1_3 = New System.Windows.Forms.Label()
        Me.Label1_2 = New System.Windows.Forms.Label()
        Me.Label1_1 = New System.Windows.Forms.Label()
        Me.Label1_0 = New System.Windows.Forms.Label()
        Me.fraWeatherCode.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtCProbeHt
        '
        Me.txtCProbeHt.AcceptsReturn = True
        Me.txtCProbeHt.BackColor = System.Drawing.SystemColors.Window
        Me.txtCProbeHt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCProbeHt.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCProbeHt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCProbeHt.Location = New System.Drawing.Point(552, 128)
        Me.txtCProbeHt.MaxLength = 0
        Me.txtCProbeHt.Name = "txtCProbeHt"
        Me.txtCProbeHt.Size = New System.Drawing.Size(57, 26)
        Me.txtCProbeHt.TabIndex = 46
        Me.ToolTip1.SetToolTip(Me.txtCProbeHt, "Height of the lower temp probe above the ground in meters")
        '
        'txtObserver
        '
        Me.txtObserver.AcceptsReturn = True
        Me.txtObserver.BackColor = System.Drawing.SystemColors.Window
        Me.txtObserver.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtObserver.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtObserver.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtObserver.Location = New System.Drawing.Point(552, 248)
        Me.txtObserver.MaxLength = 0
        Me.txtObserver.Name = "txtObserver"
        Me.txtObserver.Size = New System.Drawing.Size(41, 26)
        Me.txtObserver.TabIndex = 45
        Me.ToolTip1.SetToolTip(Me.txtObserver, "Class of leveling")
        '
        'cboColApp
        '
        Me.cboColApp.BackColor = System.Drawing.SystemColors.Window
        Me.cboColApp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboColApp.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboColApp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboColApp.Location = New System.Drawing.Point(552, 8)
        Me.cboColApp.Name = "cboColApp"
        Me.cboColApp.Size = New System.Drawing.Size(41, 26)
        Me.cboColApp.TabIndex = 40
        Me.ToolTip1.SetToolTip(Me.cboColApp, "Was the collimation correction applied in the instrument?")
        '
        'txtOrder
        '
        Me.txtOrder.AcceptsReturn = True
        Me.txtOrder.BackColor = System.Drawing.SystemColors.Window
        Me.txtOrder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOrder.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOrder.Location = New System.Drawing.Point(552, 200)
        Me.txtOrder.MaxLength = 0
        Me.txtOrder.Name = "txtOrder"
        Me.txtOrder.Size = New System.Drawing.Size(25, 26)
        Me.txtOrder.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.txtOrder, "Order of Leveling")
        '
        'txtClass
        '
        Me.txtClass.AcceptsReturn = True
        Me.txtClass.BackColor = System.Drawing.SystemColors.Window
        Me.txtClass.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtClass.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClass.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtClass.Location = New System.Drawing.Point(552, 224)
        Me.txtClass.MaxLength = 0
        Me.txtClass.Name = "txtClass"
        Me.txtClass.Size = New System.Drawing.Size(25, 26)
        Me.txtClass.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.txtClass, "Class of leveling")
        '
        'cboRdOnMk
        '
        Me.cboRdOnMk.BackColor = System.Drawing.SystemColors.Window
        Me.cboRdOnMk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboRdOnMk.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboRdOnMk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboRdOnMk.Items.AddRange(New Object() {"1", "2"})
        Me.cboRdOnMk.Location = New System.Drawing.Point(552, 176)
        Me.cboRdOnMk.Name = "cboRdOnMk"
        Me.cboRdOnMk.Size = New System.Drawing.Size(48, 26)
        Me.cboRdOnMk.TabIndex = 15
        Me.cboRdOnMk.Text = "1"
        Me.ToolTip1.SetToolTip(Me.cboRdOnMk, "Rod used on the starting bench mark")
        '
        'txtStadiaF
        '
        Me.txtStadiaF.AcceptsReturn = True
        Me.txtStadiaF.BackColor = System.Drawing.SystemColors.Window
        Me.txtStadiaF.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStadiaF.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStadiaF.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStadiaF.Location = New System.Drawing.Point(200, 56)
        Me.txtStadiaF.MaxLength = 0
        Me.txtStadiaF.Name = "txtStadiaF"
        Me.txtStadiaF.Size = New System.Drawing.Size(41, 26)
        Me.txtStadiaF.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtStadiaF, "Usually 100")
        '
        'cboStadiaCode
        '
        Me.cboStadiaCode.BackColor = System.Drawing.SystemColors.Window
        Me.cboStadiaCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStadiaCode.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboStadiaCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStadiaCode.Items.AddRange(New Object() {"H", "F"})
        Me.cboStadiaCode.Location = New System.Drawing.Point(200, 80)
        Me.cboStadiaCode.Name = "cboStadiaCode"
        Me.cboStadiaCode.Size = New System.Drawing.Size(41, 26)
        Me.cboStadiaCode.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cboStadiaCode, "H-Half stadia F-Full stadia")
        '
        'cboTimeZone
        '
        Me.cboTimeZone.BackColor = System.Drawing.SystemColors.Window
        Me.cboTimeZone.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTimeZone.DropDownWidth = 250
        Me.cboTimeZone.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTimeZone.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTimeZone.Location = New System.Drawing.Point(552, 80)
        Me.cboTimeZone.Name = "cboTimeZone"
        Me.cboTimeZone.Size = New System.Drawing.Size(41, 26)
        Me.cboTimeZone.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.cboTimeZone, "Letter for time zone")
        '
        'cboTempScale
        '
        Me.cboTempScale.BackColor = System.Drawing.SystemColors.Window
        Me.cboTempScale.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTempScale.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTempScale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTempScale.Items.AddRange(New Object() {"F", "C"})
        Me.cboTempScale.Location = New System.Drawing.Point(552, 56)
        Me.cboTempScale.Name = "cboTempScale"
        Me.cboTempScale.Size = New System.Drawing.Size(41, 26)
        Me.cboTempScale.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.cboTempScale, "F-Farenheit C-Celsius")
        '
        'txtLProbeHt
        '
        Me.txtLProbeHt.AcceptsReturn = True
        Me.txtLProbeHt.BackColor = System.Drawing.SystemColors.Window
        Me.txtLProbeHt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLProbeHt.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLProbeHt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLProbeHt.Location = New System.Drawing.Point(552, 152)
        Me.txtLProbeHt.MaxLength = 0
        Me.txtLProbeHt.Name = "txtLProbeHt"
        Me.txtLProbeHt.Size = New System.Drawing.Size(57, 26)
        Me.txtLProbeHt.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.txtLProbeHt, "Height of the lower temp probe above the ground in meters")
        '
        'txtUProbeHt
        '
        Me.txtUProbeHt.AcceptsReturn = True
        Me.txtUProbeHt.BackColor = System.Drawing.SystemColors.Window
        Me.txtUProbeHt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUProbeHt.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUProbeHt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUProbeHt.Location = New System.Drawing.Point(552, 104)
        Me.txtUProbeHt.MaxLength = 0
        Me.txtUProbeHt.Name = "txtUProbeHt"
        Me.txtUProbeHt.Size = New System.Drawing.Size(57, 26)
        Me.txtUProbeHt.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.txtUProbeHt, "Height of upper temp probe above the ground in meters")
        '
        'cboUnits
        '
        Me.cboUnits.BackColor = System.Drawing.SystemColors.Window
        Me.cboUnits.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboUnits.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboUnits.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboUnits.Items.AddRange(New Object() {"CF", "CM", "CY", "HC", "MM"})
        Me.cboUnits.Location = New System.Drawing.Point(552, 32)
        Me.cboUnits.Name = "cboUnits"
        Me.cboUnits.Size = New System.Drawing.Size(56, 26)
        Me.cboUnits.TabIndex = 10
        Me.cboUnits.Text = "CM"
        Me.ToolTip1.SetToolTip(Me.cboUnits, "The unit of graduation")
        '
        'txtRod2Const
        '
        Me.txtRod2Const.AcceptsReturn = True
        Me.txtRod2Const.BackColor = System.Drawing.SystemColors.Window
        Me.txtRod2Const.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRod2Const.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRod2Const.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRod2Const.Location = New System.Drawing.Point(200, 224)
        Me.txtRod2Const.MaxLength = 0
        Me.txtRod2Const.Name = "txtRod2Const"
        Me.txtRod2Const.Size = New System.Drawing.Size(73, 26)
        Me.txtRod2Const.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtRod2Const, "Difference between high and low scales for double-scaled rods")
        '
        'txtRod2Serial
        '
        Me.txtRod2Serial.AcceptsReturn = True
        Me.txtRod2Serial.BackColor = System.Drawing.SystemColors.Window
        Me.txtRod2Serial.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRod2Serial.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRod2Serial.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRod2Serial.Location = New System.Drawing.Point(200, 200)
        Me.txtRod2Serial.MaxLength = 0
        Me.txtRod2Serial.Name = "txtRod2Serial"
        Me.txtRod2Serial.Size = New System.Drawing.Size(105, 26)
        Me.txtRod2Serial.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.txtRod2Serial, "Serial number for this particular rod")
        '
        'txtRod2Code
        '
        Me.txtRod2Code.AcceptsReturn = True
        Me.txtRod2Code.BackColor = System.Drawing.SystemColors.Window
        Me.txtRod2Code.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRod2Code.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRod2Code.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRod2Code.Location = New System.Drawing.Point(200, 176)
        Me.txtRod2Code.MaxLength = 0
        Me.txtRod2Code.Name = "txtRod2Code"
        Me.txtRod2Code.Size = New System.Drawing.Size(41, 26)
        Me.txtRod2Code.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.txtRod2Code, "3-digit code assigned by NGS for this type of rod")
        '
        'txtRod1Const
        '
        Me.txtRod1Const.AcceptsReturn = True
        Me.txtRod1Const.BackColor = System.Drawing.SystemColors.Window
        Me.txtRod1Const.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRod1Const.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRod1Const.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRod1Const.Location = New System.Drawing.Point(200, 152)
        Me.txtRod1Const.MaxLength = 0
        Me.txtRod1Const.Name = "txtRod1Const"
        Me.txtRod1Const.Size = New System.Drawing.Size(73, 26)
        Me.txtRod1Const.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.txtRod1Const, "The difference between high and low scales if double-scaled rod is used")
        '
        'txtRod1Serial
        '
        Me.txtRod1Serial.AcceptsReturn = True
        Me.txtRod1Serial.BackColor = System.Drawing.SystemColors.Window
        Me.txtRod1Serial.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRod1Serial.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRod1Serial.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRod1Serial.Location = New System.Drawing.Point(200, 128)
        Me.txtRod1Serial.MaxLength = 0
        Me.txtRod1Serial.Name = "txtRod1Serial"
        Me.txtRod1Serial.Size = New System.Drawing.Size(105, 26)
        Me.txtRod1Serial.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.txtRod1Serial, "Serial number for this particular rod")
        '
        'txtRod1Code
        '
        Me.txtRod1Code.AcceptsReturn = True
        Me.txtRod1Code.BackColor = System.Drawing.SystemColors.Window
        Me.txtRod1Code.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRod1Code.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRod1Code.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRod1Code.Location = New System.Drawing.Point(200, 104)
        Me.txtRod1Code.MaxLength = 0
        Me.txtRod1Code.Name = "txtRod1Code"
        Me.txtRod1Code.Size = New System.Drawing.Size(41, 26)
        Me.txtRod1Code.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.txtRod1Code, "3-digit code assigned by NGS for this type of rod")
        '
        'txtInstSerial
        '
        Me.txtInstSerial.AcceptsReturn = True
        Me.txtInstSerial.BackColor = System.Drawing.SystemColors.Window
        Me.txtInstSerial.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInstSerial.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInstSerial.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInstSerial.Location = New System.Drawing.Point(200, 32)
        Me.txtInstSerial.MaxLength = 0
        Me.txtInstSerial.Name = "txtInstSerial"
        Me.txtInstSerial.Size = New System.Drawing.Size(105, 26)
        Me.txtInstSerial.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtInstSerial, "Serial number for the level instrument")
        '
        'txtInstCode
        '
        Me.txtInstCode.AcceptsReturn = True
        Me.txtInstCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtInstCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInstCode.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInstCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInstCode.Location = New System.Drawing.Point(200, 7)
        Me.txtInstCode.MaxLength = 0
        Me.txtInstCode.Name = "txtInstCode"
        Me.txtInstCode.Size = New System.Drawing.Size(41, 26)
        Me.txtInstCode.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtInstCode, "Three digit number for this type of level")
        '
        'Label1_14
        '
        Me.Label1_14.BackColor = System.Drawing.Color.Transparent
        Me.Label1_14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_14.Location = New System.Drawing.Point(376, 136)
        Me.Label1_14.Name = "Label1_14"
        Me.Label1_14.Size = New System.Drawing.Size(169, 17)
        Me.Label1_14.TabIndex = 47
        Me.Label1_14.Text = "Middle Probe Ht"
        Me.Label1_14.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label1_14, "Height of probe in meters")
        '
        'Label1_18
        '
        Me.Label1_18.BackColor = System.Drawing.Color.Transparent
        Me.Label1_18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_18.Location = New System.Drawing.Point(376, 160)
        Me.Label1_18.Name = "Label1_18"
        Me.Label1_18.Size = New System.Drawing.Size(169, 17)
        Me.Label1_18.TabIndex = 35
        Me.Label1_18.Text = "Lower Probe Ht"
        Me.Label1_18.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label1_18, "Height of probe in meters")
        '
        'Label1_17
        '
        Me.Label1_17.BackColor = System.Drawing.Color.Transparent
        Me.Label1_17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_17.Location = New System.Drawing.Point(344, 112)
        Me.Label1_17.Name = "Label1_17"
        Me.Label1_17.Size = New System.Drawing.Size(201, 17)
        Me.Label1_17.TabIndex = 34
        Me.Label1_17.Text = "Upper Probe Ht"
        Me.Label1_17.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip1.SetToolTip(Me.Label1_17, "Height of probe in meters")
        '
        'fraWeatherCode
        '
        Me.fraWeatherCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.fraWeatherCode.Controls.Add(Me.OptSunWind)
        Me.fraWeatherCode.Controls.Add(Me.OptWindSun)
        Me.fraWeatherCode.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraWeatherCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraWeatherCode.Location = New System.Drawing.Point(8, 256)
        Me.fraWeatherCode.Name = "fraWeatherCode"
        Me.fraWeatherCode.Size = New System.Drawing.Size(200, 88)
        Me.fraWeatherCode.TabIndex = 41
        Me.fraWeatherCode.TabStop = False
        Me.fraWeatherCode.Text = "Weather Code Sequence"
        '
        'OptSunWind
        '
        Me.OptSunWind.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OptSunWind.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSunWind.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptSunWind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptSunWind.Location = New System.Drawing.Point(48, 48)
        Me.OptSunWind.Name = "OptSunWind"
        Me.OptSunWind.Size = New System.Drawing.Size(113, 25)
        Me.OptSunWind.TabIndex = 43
        Me.OptSunWind.TabStop = True
        Me.OptSunWind.Text = "Sun, Wind"
        Me.OptSunWind.UseVisualStyleBackColor = False
        '
        'OptWindSun
        '
        Me.OptWindSun.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OptWindSun.Checked = True
        Me.OptWindSun.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptWindSun.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptWindSun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptWindSun.Location = New System.Drawing.Point(48, 24)
        Me.OptWindSun.Name = "OptWindSun"
        Me.OptWindSun.Size = New System.Drawing.Size(113, 25)
        Me.OptWindSun.TabIndex = 42
        Me.OptWindSun.TabStop = True
        Me.OptWindSun.Text = "Wind, Sun"
        Me.OptWindSun.UseVisualStyleBackColor = False
        '
        'cmdClrInst
        '
        Me.cmdClrInst.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClrInst.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClrInst.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClrInst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClrInst.Location = New System.Drawing.Point(104, 352)
        Me.cmdClrInst.Name = "cmdClrInst"
        Me.cmdClrInst.Size = New System.Drawing.Size(193, 25)
        Me.cmdClrInst.TabIndex = 18
        Me.cmdClrInst.Text = "Clear Instruments"
        Me.cmdClrInst.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(456, 352)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(81, 24)
        Me.btnCancel.TabIndex = 20
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'OKButton
        '
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(336, 352)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(81, 24)
        Me.OKButton.TabIndex = 19
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = False
        '
        'Label1_11
        '
        Me.Label1_11.BackColor = System.Drawing.Color.Transparent
        Me.Label1_11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_11.Location = New System.Drawing.Point(456, 256)
        Me.Label1_11.Name = "Label1_11"
        Me.Label1_11.Size = New System.Drawing.Size(89, 17)
        Me.Label1_11.TabIndex = 44
        Me.Label1_11.Text = "Observer"
        Me.Label1_11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_22
        '
        Me.Label1_22.BackColor = System.Drawing.Color.Transparent
        Me.Label1_22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_22.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_22.Location = New System.Drawing.Point(344, 16)
        Me.Label1_22.Name = "Label1_22"
        Me.Label1_22.Size = New System.Drawing.Size(201, 17)
        Me.Label1_22.TabIndex = 39
        Me.Label1_22.Text = "Collimation Applied"
        Me.Label1_22.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_21
        '
        Me.Label1_21.BackColor = System.Drawing.Color.Transparent
        Me.Label1_21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_21.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_21.Location = New System.Drawing.Point(480, 208)
        Me.Label1_21.Name = "Label1_21"
        Me.Label1_21.Size = New System.Drawing.Size(65, 17)
        Me.Label1_21.TabIndex = 38
        Me.Label1_21.Text = "Order"
        Me.Label1_21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_20
        '
        Me.Label1_20.BackColor = System.Drawing.Color.Transparent
        Me.Label1_20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_20.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_20.Location = New System.Drawing.Point(472, 232)
        Me.Label1_20.Name = "Label1_20"
        Me.Label1_20.Size = New System.Drawing.Size(73, 17)
        Me.Label1_20.TabIndex = 37
        Me.Label1_20.Text = "Class"
        Me.Label1_20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_19
        '
        Me.Label1_19.BackColor = System.Drawing.Color.Transparent
        Me.Label1_19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_19.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_19.Location = New System.Drawing.Point(424, 184)
        Me.Label1_19.Name = "Label1_19"
        Me.Label1_19.Size = New System.Drawing.Size(121, 17)
        Me.Label1_19.TabIndex = 36
        Me.Label1_19.Text = "Rod on Mark"
        Me.Label1_19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_13
        '
        Me.Label1_13.BackColor = System.Drawing.Color.Transparent
        Me.Label1_13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_13.Location = New System.Drawing.Point(400, 88)
        Me.Label1_13.Name = "Label1_13"
        Me.Label1_13.Size = New System.Drawing.Size(145, 17)
        Me.Label1_13.TabIndex = 33
        Me.Label1_13.Text = "Time Zone"
        Me.Label1_13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_12
        '
        Me.Label1_12.BackColor = System.Drawing.Color.Transparent
        Me.Label1_12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_12.Location = New System.Drawing.Point(368, 64)
        Me.Label1_12.Name = "Label1_12"
        Me.Label1_12.Size = New System.Drawing.Size(177, 17)
        Me.Label1_12.TabIndex = 32
        Me.Label1_12.Text = "Temperature Scale"
        Me.Label1_12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_10
        '
        Me.Label1_10.BackColor = System.Drawing.Color.Transparent
        Me.Label1_10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_10.Location = New System.Drawing.Point(376, 40)
        Me.Label1_10.Name = "Label1_10"
        Me.Label1_10.Size = New System.Drawing.Size(169, 17)
        Me.Label1_10.TabIndex = 31
        Me.Label1_10.Text = "Rod Units"
        Me.Label1_10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_9
        '
        Me.Label1_9.BackColor = System.Drawing.Color.Transparent
        Me.Label1_9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_9.Location = New System.Drawing.Point(8, 232)
        Me.Label1_9.Name = "Label1_9"
        Me.Label1_9.Size = New System.Drawing.Size(185, 17)
        Me.Label1_9.TabIndex = 30
        Me.Label1_9.Text = "Rod 2 Constant"
        Me.Label1_9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_8
        '
        Me.Label1_8.BackColor = System.Drawing.Color.Transparent
        Me.Label1_8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_8.Location = New System.Drawing.Point(24, 208)
        Me.Label1_8.Name = "Label1_8"
        Me.Label1_8.Size = New System.Drawing.Size(169, 17)
        Me.Label1_8.TabIndex = 29
        Me.Label1_8.Text = "Rod 2 Serial Number"
        Me.Label1_8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_7
        '
        Me.Label1_7.BackColor = System.Drawing.Color.Transparent
        Me.Label1_7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_7.Location = New System.Drawing.Point(40, 184)
        Me.Label1_7.Name = "Label1_7"
        Me.Label1_7.Size = New System.Drawing.Size(153, 17)
        Me.Label1_7.TabIndex = 28
        Me.Label1_7.Text = "Rod 2 Code"
        Me.Label1_7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_6
        '
        Me.Label1_6.BackColor = System.Drawing.Color.Transparent
        Me.Label1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_6.Location = New System.Drawing.Point(24, 160)
        Me.Label1_6.Name = "Label1_6"
        Me.Label1_6.Size = New System.Drawing.Size(169, 17)
        Me.Label1_6.TabIndex = 27
        Me.Label1_6.Text = "Rod 1 Constant"
        Me.Label1_6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_5
        '
        Me.Label1_5.BackColor = System.Drawing.Color.Transparent
        Me.Label1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_5.Location = New System.Drawing.Point(24, 136)
        Me.Label1_5.Name = "Label1_5"
        Me.Label1_5.Size = New System.Drawing.Size(169, 17)
        Me.Label1_5.TabIndex = 26
        Me.Label1_5.Text = "Rod 1 Serial Number"
        Me.Label1_5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_4
        '
        Me.Label1_4.BackColor = System.Drawing.Color.Transparent
        Me.Label1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_4.Location = New System.Drawing.Point(24, 112)
        Me.Label1_4.Name = "Label1_4"
        Me.Label1_4.Size = New System.Drawing.Size(169, 17)
        Me.Label1_4.TabIndex = 25
        Me.Label1_4.Text = "Rod 1 Code"
        Me.Label1_4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_3
        '
        Me.Label1_3.BackColor = System.Drawing.Color.Transparent
        Me.Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_3.Location = New System.Drawing.Point(48, 88)
        Me.Label1_3.Name = "Label1_3"
        Me.Label1_3.Size = New System.Drawing.Size(145, 17)
        Me.Label1_3.TabIndex = 24
        Me.Label1_3.Text = "Inst Stadia Code"
        Me.Label1_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_2
        '
        Me.Label1_2.BackColor = System.Drawing.Color.Transparent
        Me.Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_2.Location = New System.Drawing.Point(40, 64)
        Me.Label1_2.Name = "Label1_2"
        Me.Label1_2.Size = New System.Drawing.Size(153, 17)
        Me.Label1_2.TabIndex = 23
        Me.Label1_2.Text = "Inst Stadia Factor"
        Me.Label1_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_1
        '
        Me.Label1_1.BackColor = System.Drawing.Color.Transparent
        Me.Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_1.Location = New System.Drawing.Point(40, 40)
        Me.Label1_1.Name = "Label1_1"
        Me.Label1_1.Size = New System.Drawing.Size(153, 17)
        Me.Label1_1.TabIndex = 22
        Me.Label1_1.Text = "Inst Serial Number"
        Me.Label1_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1_0
        '
        Me.Label1_0.BackColor = System.Drawing.Color.Transparent
        Me.Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1_0.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1_0.Location = New System.Drawing.Point(56, 16)
        Me.Label1_0.Name = "Label1_0"
        Me.Label1_0.Size = New System.Drawing.Size(137, 17)
        Me.Label1_0.TabIndex = 21
        Me.Label1_0.Text = "Instrument Code"
        Me.Label1_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dlglvldefaults
        '
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(640, 393)
        Me.Controls.Add(Me.txtCProbeHt)
        Me.Controls.Add(Me.txtObserver)
        Me.Controls.Add(Me.fraWeatherCode)
        Me.Controls.Add(Me.cmdClrInst)
        Me.Controls.Add(Me.cboColApp)
        Me.Controls.Add(Me.txtOrder)
        Me.Controls.Add(Me.txtClass)
        Me.Controls.Add(Me.cboRdOnMk)
        Me.Controls.Add(Me.txtStadiaF)
        Me.Controls.Add(Me.cboStadiaCode)
        Me.Controls.Add(Me.cboTimeZone)
        Me.Controls.Add(Me.cboTempScale)
        Me.Controls.Add(Me.txtLProbeHt)
        Me.Controls.Add(Me.txtUProbeHt)
        Me.Controls.Add(Me.cboUnits)
        Me.Controls.Add(Me.txtRod2Const)
        Me.Controls.Add(Me.txtRod2Serial)
        Me.Controls.Add(Me.txtRod2Code)
        Me.Controls.Add(Me.txtRod1Const)
        Me.Controls.Add(Me.txtRod1Serial)
        Me.Controls.Add(Me.txtRod1Code)
        Me.Controls.Add(Me.txtInstSerial)
        Me.Controls.Add(Me.txtInstCode)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.Label1_14)
        Me.Controls.Add(Me.Label1_11)
        Me.Controls.Add(Me.Label1_22)
        Me.Controls.Add(Me.Label1_21)
        Me.Controls.Add(Me.Label1_20)
        Me.Controls.Add(Me.Label1_19)
        Me.Controls.Add(Me.Label1_18)
        Me.Controls.Add(Me.Label1_17)
        Me.Controls.Add(Me.Label1_13)
        Me.Controls.Add(Me.Label1_12)
        Me.Controls.Add(Me.Label1_10)
        Me.Controls.Add(Me.Label1_9)
        Me.Controls.Add(Me.Label1_8)
        Me.Controls.Add(Me.Label1_7)
        Me.Controls.Add(Me.Label1_6)
        Me.Controls.Add(Me.Label1_5)
        Me.Controls.Add(Me.Label1_4)
        Me.Controls.Add(Me.Label1_3)
        Me.Controls.Add(Me.Label1_2)
        Me.Controls.Add(Me.Label1_1)
        Me.Controls.Add(Me.Label1_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlglvldefaults"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Edit Defaults"
        Me.fraWeatherCode.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
