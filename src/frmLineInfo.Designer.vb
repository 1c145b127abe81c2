<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLineInfo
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
	Public WithEvents txtComment_4 As System.Windows.Forms.TextBox
	Public WithEvents txtComment_3 As System.Windows.Forms.TextBox
	Public WithEvents txtComment_2 As System.Windows.Forms.TextBox
	Public WithEvents txtLineTitle_4 As System.Windows.Forms.TextBox
	Public WithEvents txtLineTitle_3 As System.Windows.Forms.TextBox
	Public WithEvents txtLineTitle_2 As System.Windows.Forms.TextBox
	Public WithEvents txtComment_1 As System.Windows.Forms.TextBox
	Public WithEvents chkReleveling As System.Windows.Forms.CheckBox
	Public WithEvents txtPart As System.Windows.Forms.TextBox
	Public WithEvents txtOrder As System.Windows.Forms.TextBox
	Public WithEvents txtClass As System.Windows.Forms.TextBox
	Public WithEvents txtAccession As System.Windows.Forms.TextBox
	Public WithEvents txtRunning As System.Windows.Forms.TextBox
	Public WithEvents txtStartYear As System.Windows.Forms.TextBox
	Public WithEvents txtStartMonth As System.Windows.Forms.TextBox
	Public WithEvents txtStartDay As System.Windows.Forms.TextBox
	Public WithEvents txtEndYear As System.Windows.Forms.TextBox
	Public WithEvents txtEndMonth As System.Windows.Forms.TextBox
	Public WithEvents txtEndDay As System.Windows.Forms.TextBox
	Public WithEvents txtChief As System.Windows.Forms.TextBox
	Public WithEvents txtState As System.Windows.Forms.TextBox
    Public WithEvents txtLineTitle_1 As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOkay As System.Windows.Forms.Button
	Public WithEvents lblComment_2 As System.Windows.Forms.Label
	Public WithEvents Line5_2 As System.Windows.Forms.Label
	Public WithEvents Line6_2 As System.Windows.Forms.Label
	Public WithEvents lblComment_1 As System.Windows.Forms.Label
	Public WithEvents Line5_1 As System.Windows.Forms.Label
	Public WithEvents Line6_1 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Line8 As System.Windows.Forms.Label
    Public WithEvents Line7 As System.Windows.Forms.Label
    Public WithEvents Line6_0 As System.Windows.Forms.Label
    Public WithEvents Line5_0 As System.Windows.Forms.Label
    Public WithEvents Line4 As System.Windows.Forms.Label
    Public WithEvents Line3_0 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Line2 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents lblPart As System.Windows.Forms.Label
    Public WithEvents lblOrder As System.Windows.Forms.Label
    Public WithEvents lblAcession As System.Windows.Forms.Label
    Public WithEvents lblRunning As System.Windows.Forms.Label
    Public WithEvents lblStart As System.Windows.Forms.Label
    Public WithEvents lblYear As System.Windows.Forms.Label
    Public WithEvents lblStMonth As System.Windows.Forms.Label
    Public WithEvents lblStartDay As System.Windows.Forms.Label
    Public WithEvents lblEndDate As System.Windows.Forms.Label
    Public WithEvents lblEndYear As System.Windows.Forms.Label
    Public WithEvents lblEndMonth As System.Windows.Forms.Label
    Public WithEvents lblEndDay As System.Windows.Forms.Label
    Public WithEvents lblChief As System.Windows.Forms.Label
    Public WithEvents lblState As System.Windows.Forms.Label
    Public WithEvents lblComment_0 As System.Windows.Forms.Label
    Public WithEvents lblTitleInfo As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtComment_4 = New System.Windows.Forms.TextBox()
        Me.txtComment_3 = New System.Windows.Forms.TextBox()
        Me.txtComment_2 = New System.Windows.Forms.TextBox()
        Me.txtLineTitle_4 = New System.Windows.Forms.TextBox()
        Me.txtLineTitle_3 = New System.Windows.Forms.TextBox()
        Me.txtLineTitle_2 = New System.Windows.Forms.TextBox()
        Me.txtComment_1 = New System.Windows.Forms.TextBox()
        Me.txtLineTitle_1 = New System.Windows.Forms.TextBox()
        Me.chkReleveling = New System.Windows.Forms.CheckBox()
        Me.txtPart = New System.Windows.Forms.TextBox()
        Me.txtOrder = New System.Windows.Forms.TextBox()
        Me.txtClass = New System.Windows.Forms.TextBox()
        Me.txtAccession = New System.Windows.Forms.TextBox()
        Me.txtRunning = New System.Windows.Forms.TextBox()
        Me.txtStartYear = New System.Windows.Forms.TextBox()
        Me.txtStartMonth = New System.Windows.Forms.TextBox()
        Me.txtStartDay = New System.Windows.Forms.TextBox()
        Me.txtEndYear = New System.Windows.Forms.TextBox()
        Me.txtEndMonth = New System.Windows.Forms.TextBox()
        Me.txtEndDay = New System.Windows.Forms.TextBox()
        Me.txtChief = New System.Windows.Forms.TextBox()
        Me.txtState = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOkay = New System.Windows.Forms.Button()
        Me.lblComment_2 = New System.Windows.Forms.Label()
        Me.Line5_2 = New System.Windows.Forms.Label()
        Me.Line6_2 = New System.Windows.Forms.Label()
        Me.lblComment_1 = New System.Windows.Forms.Label()
        Me.Line5_1 = New System.Windows.Forms.Label()
        Me.Line6_1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Line8 = New System.Windows.Forms.Label()
        Me.Line7 = New System.Windows.Forms.Label()
        Me.Line6_0 = New System.Windows.Forms.Label()
        Me.Line5_0 = New System.Windows.Forms.Label()
        Me.Line4 = New System.Windows.Forms.Label()
        Me.Line3_0 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Line2 = New System.Windows.Forms.Label()
        Me.Line1 = New System.Windows.Forms.Label()
        Me.lblPart = New System.Windows.Forms.Label()
        Me.lblOrder = New System.Windows.Forms.Label()
        Me.lblAcession = New System.Windows.Forms.Label()
        Me.lblRunning = New System.Windows.Forms.Label()
        Me.lblStart = New System.Windows.Forms.Label()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.lblStMonth = New System.Windows.Forms.Label()
        Me.lblStartDay = New System.Windows.Forms.Label()
        Me.lblEndDate = New System.Windows.Forms.Label()
        Me.lblEndYear = New System.Windows.Forms.Label()
        Me.lblEndMonth = New System.Windows.Forms.Label()
        Me.lblEndDay = New System.Windows.Forms.Label()
        Me.lblChief = New System.Windows.Forms.Label()
        Me.lblState = New System.Windows.Forms.Label()
        Me.lblComment_0 = New System.Windows.Forms.Label()
        Me.lblTitleInfo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtComment_4
        '
        Me.txtComment_4.AcceptsReturn = True
        Me.txtComment_4.BackColor = System.Drawing.SystemColors.Window
        Me.txtComment_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtComment_4.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComment_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtComment_4.Location = New System.Drawing.Point(8, 440)
        Me.txtComment_4.MaxLength = 0
        Me.txtComment_4.Name = "txtComment_4"
        Me.txtComment_4.Size = New System.Drawing.Size(617, 22)
        Me.txtComment_4.TabIndex = 43
        Me.ToolTip1.SetToolTip(Me.txtComment_4, "70 Characters maxl")
        '
        'txtComment_3
        '
        Me.txtComment_3.AcceptsReturn = True
        Me.txtComment_3.BackColor = System.Drawing.SystemColors.Window
        Me.txtComment_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtComment_3.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComment_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtComment_3.Location = New System.Drawing.Point(8, 416)
        Me.txtComment_3.MaxLength = 0
        Me.txtComment_3.Name = "txtComment_3"
        Me.txtComment_3.Size = New System.Drawing.Size(617, 22)
        Me.txtComment_3.TabIndex = 42
        Me.ToolTip1.SetToolTip(Me.txtComment_3, "70 Characters max")
        '
        'txtComment_2
        '
        Me.txtComment_2.AcceptsReturn = True
        Me.txtComment_2.BackColor = System.Drawing.SystemColors.Window
        Me.txtComment_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtComment_2.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComment_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtComment_2.Location = New System.Drawing.Point(8, 392)
        Me.txtComment_2.MaxLength = 0
        Me.txtComment_2.Name = "txtComment_2"
        Me.txtComment_2.Size = New System.Drawing.Size(617, 22)
        Me.txtComment_2.TabIndex = 41
        Me.ToolTip1.SetToolTip(Me.txtComment_2, "70 Characters max")
        '
        'txtLineTitle_4
        '
        Me.txtLineTitle_4.AcceptsReturn = True
        Me.txtLineTitle_4.BackColor = System.Drawing.SystemColors.Window
        Me.txtLineTitle_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLineTitle_4.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLineTitle_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLineTitle_4.Location = New System.Drawing.Point(8, 312)
        Me.txtLineTitle_4.MaxLength = 0
        Me.txtLineTitle_4.Name = "txtLineTitle_4"
        Me.txtLineTitle_4.Size = New System.Drawing.Size(617, 22)
        Me.txtLineTitle_4.TabIndex = 40
        Me.ToolTip1.SetToolTip(Me.txtLineTitle_4, "Continuation - 70 Characters Max")
        '
        'txtLineTitle_3
        '
        Me.txtLineTitle_3.AcceptsReturn = True
        Me.txtLineTitle_3.BackColor = System.Drawing.SystemColors.Window
        Me.txtLineTitle_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLineTitle_3.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLineTitle_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLineTitle_3.Location = New System.Drawing.Point(8, 256)
        Me.txtLineTitle_3.MaxLength = 0
        Me.txtLineTitle_3.Name = "txtLineTitle_3"
        Me.txtLineTitle_3.Size = New System.Drawing.Size(617, 22)
        Me.txtLineTitle_3.TabIndex = 39
        Me.ToolTip1.SetToolTip(Me.txtLineTitle_3, "Continuation - 70 Characters Max")
        '
        'txtLineTitle_2
        '
        Me.txtLineTitle_2.AcceptsReturn = True
        Me.txtLineTitle_2.BackColor = System.Drawing.SystemColors.Window
        Me.txtLineTitle_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLineTitle_2.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLineTitle_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLineTitle_2.Location = New System.Drawing.Point(8, 200)
        Me.txtLineTitle_2.MaxLength = 0
        Me.txtLineTitle_2.Name = "txtLineTitle_2"
        Me.txtLineTitle_2.Size = New System.Drawing.Size(617, 22)
        Me.txtLineTitle_2.TabIndex = 38
        Me.ToolTip1.SetToolTip(Me.txtLineTitle_2, "Continuation - 70 Characters Max")
        '
        'txtComment_1
        '
        Me.txtComment_1.AcceptsReturn = True
        Me.txtComment_1.BackColor = System.Drawing.SystemColors.Window
        Me.txtComment_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtComment_1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComment_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtComment_1.Location = New System.Drawing.Point(8, 368)
        Me.txtComment_1.MaxLength = 0
        Me.txtComment_1.Name = "txtComment_1"
        Me.txtComment_1.Size = New System.Drawing.Size(617, 22)
        Me.txtComment_1.TabIndex = 34
        Me.ToolTip1.SetToolTip(Me.txtComment_1, "70 Characters max")
        '
        'txtLineTitle_1
        '
        Me.txtLineTitle_1.AcceptsReturn = True
        Me.txtLineTitle_1.BackColor = System.Drawing.SystemColors.Window
        Me.txtLineTitle_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLineTitle_1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLineTitle_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLineTitle_1.Location = New System.Drawing.Point(8, 144)
        Me.txtLineTitle_1.MaxLength = 0
        Me.txtLineTitle_1.Name = "txtLineTitle_1"
        Me.txtLineTitle_1.Size = New System.Drawing.Size(617, 22)
        Me.txtLineTitle_1.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.txtLineTitle_1, "70 Characters max")
        '
        'chkReleveling
        '
        Me.chkReleveling.BackColor = System.Drawing.SystemColors.Control
        Me.chkReleveling.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkReleveling.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReleveling.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkReleveling.Location = New System.Drawing.Point(360, 24)
        Me.chkReleveling.Name = "chkReleveling"
        Me.chkReleveling.Size = New System.Drawing.Size(121, 25)
        Me.chkReleveling.TabIndex = 33
        Me.chkReleveling.Text = "Releveling"
        Me.chkReleveling.UseVisualStyleBackColor = False
        '
        'txtPart
        '
        Me.txtPart.AcceptsReturn = True
        Me.txtPart.BackColor = System.Drawing.SystemColors.Window
        Me.txtPart.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPart.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPart.Location = New System.Drawing.Point(288, 24)
        Me.txtPart.MaxLength = 0
        Me.txtPart.Name = "txtPart"
        Me.txtPart.Size = New System.Drawing.Size(33, 20)
        Me.txtPart.TabIndex = 1
        '
        'txtOrder
        '
        Me.txtOrder.AcceptsReturn = True
        Me.txtOrder.BackColor = System.Drawing.SystemColors.Window
        Me.txtOrder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOrder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOrder.Location = New System.Drawing.Point(592, 24)
        Me.txtOrder.MaxLength = 0
        Me.txtOrder.Name = "txtOrder"
        Me.txtOrder.Size = New System.Drawing.Size(17, 20)
        Me.txtOrder.TabIndex = 2
        '
        'txtClass
        '
        Me.txtClass.AcceptsReturn = True
        Me.txtClass.BackColor = System.Drawing.SystemColors.Window
        Me.txtClass.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtClass.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClass.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtClass.Location = New System.Drawing.Point(608, 24)
        Me.txtClass.MaxLength = 0
        Me.txtClass.Name = "txtClass"
        Me.txtClass.Size = New System.Drawing.Size(17, 20)
        Me.txtClass.TabIndex = 3
        '
        'txtAccession
        '
        Me.txtAccession.AcceptsReturn = True
        Me.txtAccession.BackColor = System.Drawing.SystemColors.Window
        Me.txtAccession.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAccession.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAccession.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAccession.Location = New System.Drawing.Point(136, 24)
        Me.txtAccession.MaxLength = 0
        Me.txtAccession.Name = "txtAccession"
        Me.txtAccession.Size = New System.Drawing.Size(57, 20)
        Me.txtAccession.TabIndex = 0
        '
        'txtRunning
        '
        Me.txtRunning.AcceptsReturn = True
        Me.txtRunning.BackColor = System.Drawing.SystemColors.Window
        Me.txtRunning.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRunning.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRunning.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRunning.Location = New System.Drawing.Point(512, 56)
        Me.txtRunning.MaxLength = 0
        Me.txtRunning.Name = "txtRunning"
        Me.txtRunning.Size = New System.Drawing.Size(17, 20)
        Me.txtRunning.TabIndex = 7
        '
        'txtStartYear
        '
        Me.txtStartYear.AcceptsReturn = True
        Me.txtStartYear.BackColor = System.Drawing.SystemColors.Window
        Me.txtStartYear.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStartYear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartYear.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStartYear.Location = New System.Drawing.Point(152, 56)
        Me.txtStartYear.MaxLength = 0
        Me.txtStartYear.Name = "txtStartYear"
        Me.txtStartYear.Size = New System.Drawing.Size(57, 20)
        Me.txtStartYear.TabIndex = 4
        '
        'txtStartMonth
        '
        Me.txtStartMonth.AcceptsReturn = True
        Me.txtStartMonth.BackColor = System.Drawing.SystemColors.Window
        Me.txtStartMonth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStartMonth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartMonth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStartMonth.Location = New System.Drawing.Point(288, 56)
        Me.txtStartMonth.MaxLength = 0
        Me.txtStartMonth.Name = "txtStartMonth"
        Me.txtStartMonth.Size = New System.Drawing.Size(33, 20)
        Me.txtStartMonth.TabIndex = 5
        '
        'txtStartDay
        '
        Me.txtStartDay.AcceptsReturn = True
        Me.txtStartDay.BackColor = System.Drawing.SystemColors.Window
        Me.txtStartDay.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStartDay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartDay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStartDay.Location = New System.Drawing.Point(384, 56)
        Me.txtStartDay.MaxLength = 0
        Me.txtStartDay.Name = "txtStartDay"
        Me.txtStartDay.Size = New System.Drawing.Size(33, 20)
        Me.txtStartDay.TabIndex = 6
        '
        'txtEndYear
        '
        Me.txtEndYear.AcceptsReturn = True
        Me.txtEndYear.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndYear.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEndYear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEndYear.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEndYear.Location = New System.Drawing.Point(152, 88)
        Me.txtEndYear.MaxLength = 0
        Me.txtEndYear.Name = "txtEndYear"
        Me.txtEndYear.Size = New System.Drawing.Size(57, 20)
        Me.txtEndYear.TabIndex = 9
        '
        'txtEndMonth
        '
        Me.txtEndMonth.AcceptsReturn = True
        Me.txtEndMonth.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndMonth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEndMonth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEndMonth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEndMonth.Location = New System.Drawing.Point(288, 88)
        Me.txtEndMonth.MaxLength = 0
        Me.txtEndMonth.Name = "txtEndMonth"
        Me.txtEndMonth.Size = New System.Drawing.Size(33, 20)
        Me.txtEndMonth.TabIndex = 10
        '
        'txtEndDay
        '
        Me.txtEndDay.AcceptsReturn = True
        Me.txtEndDay.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndDay.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEndDay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEndDay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEndDay.Location = New System.Drawing.Point(384, 88)
        Me.txtEndDay.MaxLength = 0
        Me.txtEndDay.Name = "txtEndDay"
        Me.txtEndDay.Size = New System.Drawing.Size(33, 20)
        Me.txtEndDay.TabIndex = 11
        '
        'txtChief
        '
        Me.txtChief.AcceptsReturn = True
        Me.txtChief.BackColor = System.Drawing.SystemColors.Window
        Me.txtChief.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtChief.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtChief.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtChief.Location = New System.Drawing.Point(576, 88)
        Me.txtChief.MaxLength = 0
        Me.txtChief.Name = "txtChief"
        Me.txtChief.Size = New System.Drawing.Size(49, 20)
        Me.txtChief.TabIndex = 12
        '
        'txtState
        '
        Me.txtState.AcceptsReturn = True
        Me.txtState.BackColor = System.Drawing.SystemColors.Window
        Me.txtState.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtState.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtState.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtState.Location = New System.Drawing.Point(592, 56)
        Me.txtState.MaxLength = 0
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(33, 20)
        Me.txtState.TabIndex = 8
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(352, 472)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOkay
        '
        Me.cmdOkay.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOkay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOkay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOkay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOkay.Location = New System.Drawing.Point(200, 472)
        Me.cmdOkay.Name = "cmdOkay"
        Me.cmdOkay.Size = New System.Drawing.Size(81, 25)
        Me.cmdOkay.TabIndex = 14
        Me.cmdOkay.Text = "O&kay"
        Me.cmdOkay.UseVisualStyleBackColor = False
        '
        'lblComment_2
        '
        Me.lblComment_2.BackColor = System.Drawing.SystemColors.Control
        Me.lblComment_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment_2.Location = New System.Drawing.Point(240, 288)
        Me.lblComment_2.Name = "lblComment_2"
        Me.lblComment_2.Size = New System.Drawing.Size(169, 17)
        Me.lblComment_2.TabIndex = 37
        Me.lblComment_2.Text = "*14* - Part Sub Title:"
        Me.lblComment_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Line5_2
        '
        Me.Line5_2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line5_2.Location = New System.Drawing.Point(8, 296)
        Me.Line5_2.Name = "Line5_2"
        Me.Line5_2.Size = New System.Drawing.Size(224, 1)
        Me.Line5_2.TabIndex = 44
        '
        'Line6_2
        '
        Me.Line6_2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line6_2.Location = New System.Drawing.Point(416, 296)
        Me.Line6_2.Name = "Line6_2"
        Me.Line6_2.Size = New System.Drawing.Size(208, 1)
        Me.Line6_2.TabIndex = 45
        '
        'lblComment_1
        '
        Me.lblComment_1.BackColor = System.Drawing.SystemColors.Control
        Me.lblComment_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment_1.Location = New System.Drawing.Point(240, 232)
        Me.lblComment_1.Name = "lblComment_1"
        Me.lblComment_1.Size = New System.Drawing.Size(169, 17)
        Me.lblComment_1.TabIndex = 36
        Me.lblComment_1.Text = "*13* - Part Sub Title:"
        Me.lblComment_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Line5_1
        '
        Me.Line5_1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line5_1.Location = New System.Drawing.Point(8, 240)
        Me.Line5_1.Name = "Line5_1"
        Me.Line5_1.Size = New System.Drawing.Size(224, 1)
        Me.Line5_1.TabIndex = 46
        '
        'Line6_1
        '
        Me.Line6_1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line6_1.Location = New System.Drawing.Point(416, 240)
        Me.Line6_1.Name = "Line6_1"
        Me.Line6_1.Size = New System.Drawing.Size(208, 1)
        Me.Line6_1.TabIndex = 47
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(240, 344)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(169, 17)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "*15* - Comment:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Line8
        '
        Me.Line8.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line8.Location = New System.Drawing.Point(8, 352)
        Me.Line8.Name = "Line8"
        Me.Line8.Size = New System.Drawing.Size(224, 1)
        Me.Line8.TabIndex = 48
        '
        'Line7
        '
        Me.Line7.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line7.Location = New System.Drawing.Point(416, 352)
        Me.Line7.Name = "Line7"
        Me.Line7.Size = New System.Drawing.Size(208, 1)
        Me.Line7.TabIndex = 49
        '
        'Line6_0
        '
        Me.Line6_0.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line6_0.Location = New System.Drawing.Point(416, 184)
        Me.Line6_0.Name = "Line6_0"
        Me.Line6_0.Size = New System.Drawing.Size(208, 1)
        Me.Line6_0.TabIndex = 50
        '
        'Line5_0
        '
        Me.Line5_0.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line5_0.Location = New System.Drawing.Point(8, 184)
        Me.Line5_0.Name = "Line5_0"
        Me.Line5_0.Size = New System.Drawing.Size(224, 1)
        Me.Line5_0.TabIndex = 51
        '
        'Line4
        '
        Me.Line4.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line4.Location = New System.Drawing.Point(416, 128)
        Me.Line4.Name = "Line4"
        Me.Line4.Size = New System.Drawing.Size(208, 1)
        Me.Line4.TabIndex = 52
        '
        'Line3_0
        '
        Me.Line3_0.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line3_0.Location = New System.Drawing.Point(8, 128)
        Me.Line3_0.Name = "Line3_0"
        Me.Line3_0.Size = New System.Drawing.Size(224, 1)
        Me.Line3_0.TabIndex = 53
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(216, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(217, 17)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "*10* - Line/Part Information"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line2.Location = New System.Drawing.Point(440, 8)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(184, 1)
        Me.Line2.TabIndex = 54
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(8, 8)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(200, 1)
        Me.Line1.TabIndex = 55
        '
        'lblPart
        '
        Me.lblPart.BackColor = System.Drawing.SystemColors.Control
        Me.lblPart.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPart.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPart.Location = New System.Drawing.Point(216, 24)
        Me.lblPart.Name = "lblPart"
        Me.lblPart.Size = New System.Drawing.Size(73, 25)
        Me.lblPart.TabIndex = 31
        Me.lblPart.Text = "Part No.:"
        '
        'lblOrder
        '
        Me.lblOrder.BackColor = System.Drawing.SystemColors.Control
        Me.lblOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOrder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOrder.Location = New System.Drawing.Point(496, 24)
        Me.lblOrder.Name = "lblOrder"
        Me.lblOrder.Size = New System.Drawing.Size(89, 25)
        Me.lblOrder.TabIndex = 30
        Me.lblOrder.Text = "Order/Class:"
        '
        'lblAcession
        '
        Me.lblAcession.BackColor = System.Drawing.SystemColors.Control
        Me.lblAcession.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAcession.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAcession.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAcession.Location = New System.Drawing.Point(8, 24)
        Me.lblAcession.Name = "lblAcession"
        Me.lblAcession.Size = New System.Drawing.Size(129, 25)
        Me.lblAcession.TabIndex = 29
        Me.lblAcession.Text = "Accession No.:  L"
        '
        'lblRunning
        '
        Me.lblRunning.BackColor = System.Drawing.SystemColors.Control
        Me.lblRunning.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRunning.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRunning.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRunning.Location = New System.Drawing.Point(432, 56)
        Me.lblRunning.Name = "lblRunning"
        Me.lblRunning.Size = New System.Drawing.Size(73, 25)
        Me.lblRunning.TabIndex = 28
        Me.lblRunning.Text = "Running:"
        '
        'lblStart
        '
        Me.lblStart.BackColor = System.Drawing.SystemColors.Control
        Me.lblStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStart.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStart.Location = New System.Drawing.Point(8, 56)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(81, 25)
        Me.lblStart.TabIndex = 27
        Me.lblStart.Text = "Line Start:"
        '
        'lblYear
        '
        Me.lblYear.BackColor = System.Drawing.SystemColors.Control
        Me.lblYear.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblYear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblYear.Location = New System.Drawing.Point(104, 56)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(41, 25)
        Me.lblYear.TabIndex = 26
        Me.lblYear.Text = "Year:"
        '
        'lblStMonth
        '
        Me.lblStMonth.BackColor = System.Drawing.SystemColors.Control
        Me.lblStMonth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStMonth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStMonth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStMonth.Location = New System.Drawing.Point(224, 56)
        Me.lblStMonth.Name = "lblStMonth"
        Me.lblStMonth.Size = New System.Drawing.Size(57, 25)
        Me.lblStMonth.TabIndex = 25
        Me.lblStMonth.Text = "Month:"
        '
        'lblStartDay
        '
        Me.lblStartDay.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartDay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartDay.Location = New System.Drawing.Point(336, 56)
        Me.lblStartDay.Name = "lblStartDay"
        Me.lblStartDay.Size = New System.Drawing.Size(41, 25)
        Me.lblStartDay.TabIndex = 24
        Me.lblStartDay.Text = "Day:"
        '
        'lblEndDate
        '
        Me.lblEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDate.Location = New System.Drawing.Point(8, 88)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.Size = New System.Drawing.Size(81, 25)
        Me.lblEndDate.TabIndex = 23
        Me.lblEndDate.Text = "Line End:"
        '
        'lblEndYear
        '
        Me.lblEndYear.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndYear.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndYear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndYear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndYear.Location = New System.Drawing.Point(104, 88)
        Me.lblEndYear.Name = "lblEndYear"
        Me.lblEndYear.Size = New System.Drawing.Size(41, 25)
        Me.lblEndYear.TabIndex = 22
        Me.lblEndYear.Text = "Year:"
        '
        'lblEndMonth
        '
        Me.lblEndMonth.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndMonth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndMonth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndMonth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndMonth.Location = New System.Drawing.Point(224, 88)
        Me.lblEndMonth.Name = "lblEndMonth"
        Me.lblEndMonth.Size = New System.Drawing.Size(57, 25)
        Me.lblEndMonth.TabIndex = 21
        Me.lblEndMonth.Text = "Month:"
        '
        'lblEndDay
        '
        Me.lblEndDay.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndDay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDay.Location = New System.Drawing.Point(336, 88)
        Me.lblEndDay.Name = "lblEndDay"
        Me.lblEndDay.Size = New System.Drawing.Size(41, 25)
        Me.lblEndDay.TabIndex = 20
        Me.lblEndDay.Text = "Day:"
        '
        'lblChief
        '
        Me.lblChief.BackColor = System.Drawing.SystemColors.Control
        Me.lblChief.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblChief.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChief.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblChief.Location = New System.Drawing.Point(456, 88)
        Me.lblChief.Name = "lblChief"
        Me.lblChief.Size = New System.Drawing.Size(113, 25)
        Me.lblChief.TabIndex = 19
        Me.lblChief.Text = "Chief of Party:"
        '
        'lblState
        '
        Me.lblState.BackColor = System.Drawing.SystemColors.Control
        Me.lblState.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblState.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblState.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblState.Location = New System.Drawing.Point(544, 56)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(49, 25)
        Me.lblState.TabIndex = 18
        Me.lblState.Text = "State:"
        '
        'lblComment_0
        '
        Me.lblComment_0.BackColor = System.Drawing.SystemColors.Control
        Me.lblComment_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment_0.Location = New System.Drawing.Point(240, 176)
        Me.lblComment_0.Name = "lblComment_0"
        Me.lblComment_0.Size = New System.Drawing.Size(169, 17)
        Me.lblComment_0.TabIndex = 17
        Me.lblComment_0.Text = "*12* - Part Sub Title:"
        Me.lblComment_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTitleInfo
        '
        Me.lblTitleInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitleInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitleInfo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitleInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitleInfo.Location = New System.Drawing.Point(240, 120)
        Me.lblTitleInfo.Name = "lblTitleInfo"
        Me.lblTitleInfo.Size = New System.Drawing.Size(169, 17)
        Me.lblTitleInfo.TabIndex = 16
        Me.lblTitleInfo.Text = "*11* - Line Title:"
        Me.lblTitleInfo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmLineInfo
        '
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(634, 504)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtComment_4)
        Me.Controls.Add(Me.txtComment_3)
        Me.Controls.Add(Me.txtComment_2)
        Me.Controls.Add(Me.txtLineTitle_4)
        Me.Controls.Add(Me.txtLineTitle_3)
        Me.Controls.Add(Me.txtLineTitle_2)
        Me.Controls.Add(Me.txtComment_1)
        Me.Controls.Add(Me.chkReleveling)
        Me.Controls.Add(Me.txtPart)
        Me.Controls.Add(Me.txtOrder)
        Me.Controls.Add(Me.txtClass)
        Me.Controls.Add(Me.txtAccession)
        Me.Controls.Add(Me.txtRunning)
        Me.Controls.Add(Me.txtStartYear)
        Me.Controls.Add(Me.txtStartMonth)
        Me.Controls.Add(Me.txtStartDay)
        Me.Controls.Add(Me.txtEndYear)
        Me.Controls.Add(Me.txtEndMonth)
        Me.Controls.Add(Me.txtEndDay)
        Me.Controls.Add(Me.txtChief)
        Me.Controls.Add(Me.txtState)
        Me.Controls.Add(Me.txtLineTitle_1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOkay)
        Me.Controls.Add(Me.lblComment_2)
        Me.Controls.Add(Me.Line5_2)
        Me.Controls.Add(Me.Line6_2)
        Me.Controls.Add(Me.lblComment_1)
        Me.Controls.Add(Me.Line5_1)
        Me.Controls.Add(Me.Line6_1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Line8)
        Me.Controls.Add(Me.Line7)
        Me.Controls.Add(Me.Line6_0)
        Me.Controls.Add(Me.Line5_0)
        Me.Controls.Add(Me.Line4)
        Me.Controls.Add(Me.Line3_0)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.lblPart)
        Me.Controls.Add(Me.lblOrder)
        Me.Controls.Add(Me.lblAcession)
        Me.Controls.Add(Me.lblRunning)
        Me.Controls.Add(Me.lblStart)
        Me.Controls.Add(Me.lblYear)
        Me.Controls.Add(Me.lblStMonth)
        Me.Controls.Add(Me.lblStartDay)
        Me.Controls.Add(Me.lblEndDate)
        Me.Controls.Add(Me.lblEndYear)
        Me.Controls.Add(Me.lblEndMonth)
        Me.Controls.Add(Me.lblEndDay)
        Me.Controls.Add(Me.lblChief)
        Me.Controls.Add(Me.lblState)
        Me.Controls.Add(Me.lblComment_0)
        Me.Controls.Add(Me.lblTitleInfo)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLineInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Level Line Information"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
