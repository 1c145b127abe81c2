Partial Class frmDataSet
	Inherits System.Windows.Forms.Form

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataSet))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCompShift = New System.Windows.Forms.Button
        Me.txtShiftLon = New System.Windows.Forms.TextBox
        Me.txtShiftLat = New System.Windows.Forms.TextBox
        Me.txtPhotoDir = New System.Windows.Forms.TextBox
        Me.txtMaxEl = New System.Windows.Forms.TextBox
        Me.txtCOPName = New System.Windows.Forms.TextBox
        Me.cboState = New System.Windows.Forms.ComboBox
        Me.cboAgency = New System.Windows.Forms.ComboBox
        Me.cmdCompute = New System.Windows.Forms.Button
        Me.txtMaxLon = New System.Windows.Forms.TextBox
        Me.txtMinLon = New System.Windows.Forms.TextBox
        Me.txtMaxLat = New System.Windows.Forms.TextBox
        Me.txtMinLat = New System.Windows.Forms.TextBox
        Me.txtAgcyName = New System.Windows.Forms.TextBox
        Me.cboAgcyGrp = New System.Windows.Forms.ComboBox
        Me.cboAccType = New System.Windows.Forms.ComboBox
        Me.cmdOkay = New System.Windows.Forms.Button
        Me.txtProjTitle = New System.Windows.Forms.TextBox
        Me.txtLine = New System.Windows.Forms.TextBox
        Me.txtAccession = New System.Windows.Forms.TextBox
        Me.txtJobCode = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.txtDtComp = New System.Windows.Forms.TextBox
        Me.txtDtStart = New System.Windows.Forms.TextBox
        Me.cboHOrder = New System.Windows.Forms.ComboBox
        Me.cboHClass = New System.Windows.Forms.ComboBox
        Me.cboVClass = New System.Windows.Forms.ComboBox
        Me.cboVOrder = New System.Windows.Forms.ComboBox
        Me.cboVDatum = New System.Windows.Forms.ComboBox
        Me.txtGPSStart = New System.Windows.Forms.TextBox
        Me.txtGPSEnd = New System.Windows.Forms.TextBox
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.cboCountry = New System.Windows.Forms.ComboBox
        Me.cmdPhotoDir = New System.Windows.Forms.Button
        Me.txtCOPInit = New System.Windows.Forms.TextBox
        Me.cboMinHemi2 = New System.Windows.Forms.ComboBox
        Me.cboMaxHemi2 = New System.Windows.Forms.ComboBox
        Me.cboMaxHemi1 = New System.Windows.Forms.ComboBox
        Me.cboMinHemi1 = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblCOPInit = New System.Windows.Forms.Label
        Me.lblCOPName = New System.Windows.Forms.Label
        Me.lblState = New System.Windows.Forms.Label
        Me.lblLon = New System.Windows.Forms.Label
        Me.lblLat = New System.Windows.Forms.Label
        Me.lblMax = New System.Windows.Forms.Label
        Me.lblMin = New System.Windows.Forms.Label
        Me.Line2 = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me.lblProjLimits = New System.Windows.Forms.Label
        Me.lblCatCode = New System.Windows.Forms.Label
        Me.lblAccCode = New System.Windows.Forms.Label
        Me.lblAgcyName = New System.Windows.Forms.Label
        Me.lblComment = New System.Windows.Forms.Label
        Me.lblProjTitle = New System.Windows.Forms.Label
        Me.lblLine = New System.Windows.Forms.Label
        Me.lblAccession = New System.Windows.Forms.Label
        Me.lblAgency = New System.Windows.Forms.Label
        Me.lblJobCode = New System.Windows.Forms.Label
        Me.cboEllipsoid = New System.Windows.Forms.ComboBox
        Me.lblSMn = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblFlat = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblSM = New System.Windows.Forms.Label
        Me.lblSemiMajor = New System.Windows.Forms.Label
        Me.lblDtComp = New System.Windows.Forms.Label
        Me.lblDtStart = New System.Windows.Forms.Label
        Me.lblEllipsoid = New System.Windows.Forms.Label
        Me.GBH = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboHDatum = New System.Windows.Forms.ComboBox
        Me.lblHDatum = New System.Windows.Forms.Label
        Me.GBV = New System.Windows.Forms.GroupBox
        Me.lblVDatum = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblClass = New System.Windows.Forms.Label
        Me.lblGPSStart = New System.Windows.Forms.Label
        Me.lblGPSComp = New System.Windows.Forms.Label
        Me.lblEmail = New System.Windows.Forms.Label
        Me.lblCountry = New System.Windows.Forms.Label
        Me.GBH.SuspendLayout()
        Me.GBV.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCompShift
        '
        Me.cmdCompShift.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCompShift.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCompShift.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCompShift.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCompShift.Location = New System.Drawing.Point(430, 552)
        Me.cmdCompShift.Name = "cmdCompShift"
        Me.cmdCompShift.Size = New System.Drawing.Size(94, 25)
        Me.cmdCompShift.TabIndex = 41
        Me.cmdCompShift.Text = "Compute"
        Me.ToolTip1.SetToolTip(Me.cmdCompShift, "This will compute the shift for Google Earth Plotting")
        Me.cmdCompShift.UseVisualStyleBackColor = False
        '
        'txtShiftLon
        '
        Me.txtShiftLon.AcceptsReturn = True
        Me.txtShiftLon.BackColor = System.Drawing.SystemColors.Window
        Me.txtShiftLon.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtShiftLon.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtShiftLon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtShiftLon.Location = New System.Drawing.Point(439, 520)
        Me.txtShiftLon.MaxLength = 0
        Me.txtShiftLon.Name = "txtShiftLon"
        Me.txtShiftLon.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtShiftLon.Size = New System.Drawing.Size(65, 22)
        Me.txtShiftLon.TabIndex = 34
        Me.ToolTip1.SetToolTip(Me.txtShiftLon, "Plotting Shift for Google Earth")
        Me.txtShiftLon.WordWrap = False
        '
        'txtShiftLat
        '
        Me.txtShiftLat.AcceptsReturn = True
        Me.txtShiftLat.BackColor = System.Drawing.SystemColors.Window
        Me.txtShiftLat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtShiftLat.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtShiftLat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtShiftLat.Location = New System.Drawing.Point(439, 488)
        Me.txtShiftLat.MaxLength = 0
        Me.txtShiftLat.Name = "txtShiftLat"
        Me.txtShiftLat.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtShiftLat.Size = New System.Drawing.Size(65, 22)
        Me.txtShiftLat.TabIndex = 29
        Me.ToolTip1.SetToolTip(Me.txtShiftLat, "Plotting Shift for Google Earth")
        Me.txtShiftLat.WordWrap = False
        '
        'txtPhotoDir
        '
        Me.txtPhotoDir.AcceptsReturn = True
        Me.txtPhotoDir.BackColor = System.Drawing.SystemColors.Window
        Me.txtPhotoDir.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPhotoDir.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhotoDir.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPhotoDir.Location = New System.Drawing.Point(122, 288)
        Me.txtPhotoDir.MaxLength = 0
        Me.txtPhotoDir.Name = "txtPhotoDir"
        Me.txtPhotoDir.Size = New System.Drawing.Size(555, 22)
        Me.txtPhotoDir.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.txtPhotoDir, "Directory containing digital photographs")
        '
        'txtMaxEl
        '
        Me.txtMaxEl.AcceptsReturn = True
        Me.txtMaxEl.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxEl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxEl.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxEl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxEl.Location = New System.Drawing.Point(91, 552)
        Me.txtMaxEl.MaxLength = 0
        Me.txtMaxEl.Name = "txtMaxEl"
        Me.txtMaxEl.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtMaxEl.Size = New System.Drawing.Size(110, 22)
        Me.txtMaxEl.TabIndex = 35
        Me.ToolTip1.SetToolTip(Me.txtMaxEl, "NNNN.nnnnn")
        Me.txtMaxEl.WordWrap = False
        '
        'txtCOPName
        '
        Me.txtCOPName.AcceptsReturn = True
        Me.txtCOPName.BackColor = System.Drawing.SystemColors.Window
        Me.txtCOPName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCOPName.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCOPName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCOPName.Location = New System.Drawing.Point(119, 104)
        Me.txtCOPName.MaxLength = 0
        Me.txtCOPName.Name = "txtCOPName"
        Me.txtCOPName.Size = New System.Drawing.Size(421, 22)
        Me.txtCOPName.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtCOPName, "Last name, First initial, Middle initial")
        '
        'cboState
        '
        Me.cboState.BackColor = System.Drawing.SystemColors.Window
        Me.cboState.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboState.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboState.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboState.Location = New System.Drawing.Point(329, 6)
        Me.cboState.Name = "cboState"
        Me.cboState.Size = New System.Drawing.Size(55, 24)
        Me.cboState.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.cboState, "Two-letter state abbreviation")
        '
        'cboAgency
        '
        Me.cboAgency.BackColor = System.Drawing.SystemColors.Window
        Me.cboAgency.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboAgency.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAgency.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAgency.Location = New System.Drawing.Point(594, 8)
        Me.cboAgency.Name = "cboAgency"
        Me.cboAgency.Size = New System.Drawing.Size(119, 24)
        Me.cboAgency.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.cboAgency, "Official Agency Symbol assigned by NGS")
        '
        'cmdCompute
        '
        Me.cmdCompute.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCompute.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCompute.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCompute.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCompute.Location = New System.Drawing.Point(265, 552)
        Me.cmdCompute.Name = "cmdCompute"
        Me.cmdCompute.Size = New System.Drawing.Size(95, 25)
        Me.cmdCompute.TabIndex = 40
        Me.cmdCompute.Text = "Compute"
        Me.ToolTip1.SetToolTip(Me.cmdCompute, "This will compute the rectangle that all descriptions will fit inside")
        Me.cmdCompute.UseVisualStyleBackColor = False
        '
        'txtMaxLon
        '
        Me.txtMaxLon.AcceptsReturn = True
        Me.txtMaxLon.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxLon.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxLon.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxLon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxLon.Location = New System.Drawing.Point(256, 520)
        Me.txtMaxLon.MaxLength = 0
        Me.txtMaxLon.Name = "txtMaxLon"
        Me.txtMaxLon.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtMaxLon.Size = New System.Drawing.Size(110, 22)
        Me.txtMaxLon.TabIndex = 32
        Me.ToolTip1.SetToolTip(Me.txtMaxLon, "DDDMMSS")
        Me.txtMaxLon.WordWrap = False
        '
        'txtMinLon
        '
        Me.txtMinLon.AcceptsReturn = True
        Me.txtMinLon.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinLon.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinLon.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinLon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinLon.Location = New System.Drawing.Point(91, 520)
        Me.txtMinLon.MaxLength = 0
        Me.txtMinLon.Name = "txtMinLon"
        Me.txtMinLon.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtMinLon.Size = New System.Drawing.Size(110, 22)
        Me.txtMinLon.TabIndex = 30
        Me.ToolTip1.SetToolTip(Me.txtMinLon, "DDDMMSS")
        Me.txtMinLon.WordWrap = False
        '
        'txtMaxLat
        '
        Me.txtMaxLat.AcceptsReturn = True
        Me.txtMaxLat.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxLat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxLat.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxLat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxLat.Location = New System.Drawing.Point(256, 488)
        Me.txtMaxLat.MaxLength = 0
        Me.txtMaxLat.Name = "txtMaxLat"
        Me.txtMaxLat.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtMaxLat.Size = New System.Drawing.Size(110, 22)
        Me.txtMaxLat.TabIndex = 27
        Me.ToolTip1.SetToolTip(Me.txtMaxLat, "DDMMSS")
        Me.txtMaxLat.WordWrap = False
        '
        'txtMinLat
        '
        Me.txtMinLat.AcceptsReturn = True
        Me.txtMinLat.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinLat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinLat.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinLat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinLat.Location = New System.Drawing.Point(91, 488)
        Me.txtMinLat.MaxLength = 0
        Me.txtMinLat.Name = "txtMinLat"
        Me.txtMinLat.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtMinLat.Size = New System.Drawing.Size(110, 22)
        Me.txtMinLat.TabIndex = 25
        Me.ToolTip1.SetToolTip(Me.txtMinLat, "DDMMSS")
        Me.txtMinLat.WordWrap = False
        '
        'txtAgcyName
        '
        Me.txtAgcyName.AcceptsReturn = True
        Me.txtAgcyName.BackColor = System.Drawing.SystemColors.Window
        Me.txtAgcyName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAgcyName.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAgcyName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAgcyName.Location = New System.Drawing.Point(128, 40)
        Me.txtAgcyName.MaxLength = 0
        Me.txtAgcyName.Name = "txtAgcyName"
        Me.txtAgcyName.Size = New System.Drawing.Size(586, 22)
        Me.txtAgcyName.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.txtAgcyName, "Official agency name")
        '
        'cboAgcyGrp
        '
        Me.cboAgcyGrp.BackColor = System.Drawing.SystemColors.Window
        Me.cboAgcyGrp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboAgcyGrp.DropDownWidth = 500
        Me.cboAgcyGrp.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAgcyGrp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAgcyGrp.Location = New System.Drawing.Point(470, 8)
        Me.cboAgcyGrp.Name = "cboAgcyGrp"
        Me.cboAgcyGrp.Size = New System.Drawing.Size(46, 24)
        Me.cboAgcyGrp.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cboAgcyGrp, "Agency group letter")
        '
        'cboAccType
        '
        Me.cboAccType.BackColor = System.Drawing.SystemColors.Window
        Me.cboAccType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboAccType.DropDownWidth = 400
        Me.cboAccType.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAccType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAccType.Location = New System.Drawing.Point(137, 72)
        Me.cboAccType.Name = "cboAccType"
        Me.cboAccType.Size = New System.Drawing.Size(65, 24)
        Me.cboAccType.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.cboAccType, "Type of project")
        '
        'cmdOkay
        '
        Me.cmdOkay.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOkay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOkay.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOkay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOkay.Location = New System.Drawing.Point(201, 593)
        Me.cmdOkay.Name = "cmdOkay"
        Me.cmdOkay.Size = New System.Drawing.Size(83, 25)
        Me.cmdOkay.TabIndex = 38
        Me.cmdOkay.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.cmdOkay, "Exit and save changes")
        Me.cmdOkay.UseVisualStyleBackColor = False
        '
        'txtProjTitle
        '
        Me.txtProjTitle.AcceptsReturn = True
        Me.txtProjTitle.BackColor = System.Drawing.SystemColors.Window
        Me.txtProjTitle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtProjTitle.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProjTitle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProjTitle.Location = New System.Drawing.Point(82, 136)
        Me.txtProjTitle.MaxLength = 0
        Me.txtProjTitle.Multiline = True
        Me.txtProjTitle.Name = "txtProjTitle"
        Me.txtProjTitle.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtProjTitle.Size = New System.Drawing.Size(631, 33)
        Me.txtProjTitle.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.txtProjTitle, "Title of the project")
        '
        'txtLine
        '
        Me.txtLine.AcceptsReturn = True
        Me.txtLine.BackColor = System.Drawing.SystemColors.Window
        Me.txtLine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLine.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLine.Location = New System.Drawing.Point(485, 72)
        Me.txtLine.MaxLength = 0
        Me.txtLine.Name = "txtLine"
        Me.txtLine.Size = New System.Drawing.Size(55, 22)
        Me.txtLine.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.txtLine, "Project part if multi-part project")
        '
        'txtAccession
        '
        Me.txtAccession.AcceptsReturn = True
        Me.txtAccession.BackColor = System.Drawing.SystemColors.Window
        Me.txtAccession.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAccession.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAccession.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAccession.Location = New System.Drawing.Point(283, 72)
        Me.txtAccession.MaxLength = 0
        Me.txtAccession.Name = "txtAccession"
        Me.txtAccession.Size = New System.Drawing.Size(83, 22)
        Me.txtAccession.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.txtAccession, "Official acession number assigned by NGS")
        '
        'txtJobCode
        '
        Me.txtJobCode.AcceptsReturn = True
        Me.txtJobCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtJobCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtJobCode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtJobCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtJobCode.Location = New System.Drawing.Point(82, 8)
        Me.txtJobCode.MaxLength = 0
        Me.txtJobCode.Name = "txtJobCode"
        Me.txtJobCode.Size = New System.Drawing.Size(37, 22)
        Me.txtJobCode.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtJobCode, "Two character code for project")
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(439, 593)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(93, 25)
        Me.cmdCancel.TabIndex = 39
        Me.cmdCancel.Text = "&Cancel"
        Me.ToolTip1.SetToolTip(Me.cmdCancel, "Exit without saving changes")
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'txtDtComp
        '
        Me.txtDtComp.AcceptsReturn = True
        Me.txtDtComp.BackColor = System.Drawing.SystemColors.Window
        Me.txtDtComp.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDtComp.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtComp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDtComp.Location = New System.Drawing.Point(625, 532)
        Me.txtDtComp.MaxLength = 0
        Me.txtDtComp.Name = "txtDtComp"
        Me.txtDtComp.Size = New System.Drawing.Size(92, 22)
        Me.txtDtComp.TabIndex = 39
        Me.ToolTip1.SetToolTip(Me.txtDtComp, "YYYYMMDD")
        '
        'txtDtStart
        '
        Me.txtDtStart.AcceptsReturn = True
        Me.txtDtStart.BackColor = System.Drawing.SystemColors.Window
        Me.txtDtStart.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDtStart.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtStart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDtStart.Location = New System.Drawing.Point(625, 448)
        Me.txtDtStart.MaxLength = 0
        Me.txtDtStart.Name = "txtDtStart"
        Me.txtDtStart.Size = New System.Drawing.Size(92, 22)
        Me.txtDtStart.TabIndex = 36
        Me.ToolTip1.SetToolTip(Me.txtDtStart, "YYYYMMDD")
        '
        'cboHOrder
        '
        Me.cboHOrder.BackColor = System.Drawing.SystemColors.Window
        Me.cboHOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboHOrder.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboHOrder.Location = New System.Drawing.Point(179, 21)
        Me.cboHOrder.Name = "cboHOrder"
        Me.cboHOrder.Size = New System.Drawing.Size(55, 24)
        Me.cboHOrder.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.cboHOrder, "Intended order of accuracy for the survey")
        '
        'cboHClass
        '
        Me.cboHClass.BackColor = System.Drawing.SystemColors.Window
        Me.cboHClass.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboHClass.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHClass.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboHClass.Location = New System.Drawing.Point(293, 21)
        Me.cboHClass.Name = "cboHClass"
        Me.cboHClass.Size = New System.Drawing.Size(55, 24)
        Me.cboHClass.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.cboHClass, "Class of survey")
        '
        'cboVClass
        '
        Me.cboVClass.BackColor = System.Drawing.SystemColors.Window
        Me.cboVClass.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboVClass.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboVClass.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboVClass.Location = New System.Drawing.Point(291, 21)
        Me.cboVClass.Name = "cboVClass"
        Me.cboVClass.Size = New System.Drawing.Size(55, 24)
        Me.cboVClass.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.cboVClass, "Class of survey")
        '
        'cboVOrder
        '
        Me.cboVOrder.BackColor = System.Drawing.SystemColors.Window
        Me.cboVOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboVOrder.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboVOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboVOrder.Location = New System.Drawing.Point(178, 18)
        Me.cboVOrder.Name = "cboVOrder"
        Me.cboVOrder.Size = New System.Drawing.Size(55, 24)
        Me.cboVOrder.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.cboVOrder, "Intended order of accuracy for the survey")
        '
        'cboVDatum
        '
        Me.cboVDatum.BackColor = System.Drawing.SystemColors.Window
        Me.cboVDatum.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboVDatum.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboVDatum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboVDatum.Location = New System.Drawing.Point(54, 18)
        Me.cboVDatum.Name = "cboVDatum"
        Me.cboVDatum.Size = New System.Drawing.Size(61, 24)
        Me.cboVDatum.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.cboVDatum, "Vertical datum elevations are referenced to")
        '
        'txtGPSStart
        '
        Me.txtGPSStart.AcceptsReturn = True
        Me.txtGPSStart.BackColor = System.Drawing.SystemColors.Window
        Me.txtGPSStart.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGPSStart.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGPSStart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGPSStart.Location = New System.Drawing.Point(625, 476)
        Me.txtGPSStart.MaxLength = 0
        Me.txtGPSStart.Name = "txtGPSStart"
        Me.txtGPSStart.Size = New System.Drawing.Size(92, 22)
        Me.txtGPSStart.TabIndex = 37
        Me.ToolTip1.SetToolTip(Me.txtGPSStart, "YYYYMMDD")
        '
        'txtGPSEnd
        '
        Me.txtGPSEnd.AcceptsReturn = True
        Me.txtGPSEnd.BackColor = System.Drawing.SystemColors.Window
        Me.txtGPSEnd.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGPSEnd.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGPSEnd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGPSEnd.Location = New System.Drawing.Point(625, 504)
        Me.txtGPSEnd.MaxLength = 0
        Me.txtGPSEnd.Name = "txtGPSEnd"
        Me.txtGPSEnd.Size = New System.Drawing.Size(92, 22)
        Me.txtGPSEnd.TabIndex = 38
        Me.ToolTip1.SetToolTip(Me.txtGPSEnd, "YYYYMMDD")
        '
        'txtComment
        '
        Me.txtComment.AcceptsReturn = True
        Me.txtComment.BackColor = System.Drawing.SystemColors.Window
        Me.txtComment.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtComment.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtComment.Location = New System.Drawing.Point(82, 175)
        Me.txtComment.MaxLength = 0
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComment.Size = New System.Drawing.Size(631, 81)
        Me.txtComment.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.txtComment, "Title of the project")
        '
        'txtEmail
        '
        Me.txtEmail.AcceptsReturn = True
        Me.txtEmail.BackColor = System.Drawing.SystemColors.Window
        Me.txtEmail.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEmail.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEmail.Location = New System.Drawing.Point(82, 261)
        Me.txtEmail.MaxLength = 0
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEmail.Size = New System.Drawing.Size(516, 22)
        Me.txtEmail.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.txtEmail, "Submitters email address")
        '
        'cboCountry
        '
        Me.cboCountry.BackColor = System.Drawing.SystemColors.Window
        Me.cboCountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboCountry.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCountry.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboCountry.Location = New System.Drawing.Point(203, 8)
        Me.cboCountry.Name = "cboCountry"
        Me.cboCountry.Size = New System.Drawing.Size(55, 24)
        Me.cboCountry.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cboCountry, "Two-letter state abbreviation")
        '
        'cmdPhotoDir
        '
        Me.cmdPhotoDir.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPhotoDir.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPhotoDir.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPhotoDir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPhotoDir.Image = CType(resources.GetObject("cmdPhotoDir.Image"), System.Drawing.Image)
        Me.cmdPhotoDir.Location = New System.Drawing.Point(686, 288)
        Me.cmdPhotoDir.Name = "cmdPhotoDir"
        Me.cmdPhotoDir.Size = New System.Drawing.Size(29, 25)
        Me.cmdPhotoDir.TabIndex = 53
        Me.cmdPhotoDir.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPhotoDir.UseVisualStyleBackColor = False
        '
        'txtCOPInit
        '
        Me.txtCOPInit.AcceptsReturn = True
        Me.txtCOPInit.BackColor = System.Drawing.SystemColors.Window
        Me.txtCOPInit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCOPInit.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCOPInit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCOPInit.Location = New System.Drawing.Point(658, 104)
        Me.txtCOPInit.MaxLength = 0
        Me.txtCOPInit.Name = "txtCOPInit"
        Me.txtCOPInit.Size = New System.Drawing.Size(55, 22)
        Me.txtCOPInit.TabIndex = 10
        '
        'cboMinHemi2
        '
        Me.cboMinHemi2.BackColor = System.Drawing.SystemColors.Window
        Me.cboMinHemi2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboMinHemi2.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMinHemi2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboMinHemi2.Location = New System.Drawing.Point(201, 520)
        Me.cboMinHemi2.Name = "cboMinHemi2"
        Me.cboMinHemi2.Size = New System.Drawing.Size(46, 24)
        Me.cboMinHemi2.TabIndex = 31
        '
        'cboMaxHemi2
        '
        Me.cboMaxHemi2.BackColor = System.Drawing.SystemColors.Window
        Me.cboMaxHemi2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboMaxHemi2.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMaxHemi2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboMaxHemi2.Location = New System.Drawing.Point(366, 520)
        Me.cboMaxHemi2.Name = "cboMaxHemi2"
        Me.cboMaxHemi2.Size = New System.Drawing.Size(46, 24)
        Me.cboMaxHemi2.TabIndex = 33
        '
        'cboMaxHemi1
        '
        Me.cboMaxHemi1.BackColor = System.Drawing.SystemColors.Window
        Me.cboMaxHemi1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboMaxHemi1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMaxHemi1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboMaxHemi1.Location = New System.Drawing.Point(366, 488)
        Me.cboMaxHemi1.Name = "cboMaxHemi1"
        Me.cboMaxHemi1.Size = New System.Drawing.Size(46, 24)
        Me.cboMaxHemi1.TabIndex = 28
        '
        'cboMinHemi1
        '
        Me.cboMinHemi1.BackColor = System.Drawing.SystemColors.Window
        Me.cboMinHemi1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboMinHemi1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMinHemi1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboMinHemi1.Location = New System.Drawing.Point(201, 488)
        Me.cboMinHemi1.Name = "cboMinHemi1"
        Me.cboMinHemi1.Size = New System.Drawing.Size(46, 24)
        Me.cboMinHemi1.TabIndex = 26
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(403, 464)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(129, 17)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "Plotting Shift (Sec)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(3, 293)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(114, 17)
        Me.Label5.TabIndex = 51
        Me.Label5.Text = "Photo Directory:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(9, 560)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 17)
        Me.Label3.TabIndex = 49
        Me.Label3.Text = "Elevation:"
        '
        'lblCOPInit
        '
        Me.lblCOPInit.BackColor = System.Drawing.Color.Transparent
        Me.lblCOPInit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCOPInit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCOPInit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCOPInit.Location = New System.Drawing.Point(576, 112)
        Me.lblCOPInit.Name = "lblCOPInit"
        Me.lblCOPInit.Size = New System.Drawing.Size(76, 17)
        Me.lblCOPInit.TabIndex = 44
        Me.lblCOPInit.Text = "Initials:"
        Me.lblCOPInit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCOPName
        '
        Me.lblCOPName.BackColor = System.Drawing.Color.Transparent
        Me.lblCOPName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCOPName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCOPName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCOPName.Location = New System.Drawing.Point(0, 112)
        Me.lblCOPName.Name = "lblCOPName"
        Me.lblCOPName.Size = New System.Drawing.Size(113, 17)
        Me.lblCOPName.TabIndex = 43
        Me.lblCOPName.Text = "C.O.P. Name:"
        Me.lblCOPName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblState
        '
        Me.lblState.BackColor = System.Drawing.Color.Transparent
        Me.lblState.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblState.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblState.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblState.Location = New System.Drawing.Point(277, 16)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(46, 17)
        Me.lblState.TabIndex = 42
        Me.lblState.Text = "State:"
        Me.lblState.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLon
        '
        Me.lblLon.BackColor = System.Drawing.Color.Transparent
        Me.lblLon.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLon.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLon.Location = New System.Drawing.Point(9, 528)
        Me.lblLon.Name = "lblLon"
        Me.lblLon.Size = New System.Drawing.Size(83, 17)
        Me.lblLon.TabIndex = 41
        Me.lblLon.Text = "Longitude:"
        '
        'lblLat
        '
        Me.lblLat.BackColor = System.Drawing.Color.Transparent
        Me.lblLat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLat.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLat.Location = New System.Drawing.Point(9, 496)
        Me.lblLat.Name = "lblLat"
        Me.lblLat.Size = New System.Drawing.Size(74, 17)
        Me.lblLat.TabIndex = 40
        Me.lblLat.Text = "Latitude:"
        '
        'lblMax
        '
        Me.lblMax.BackColor = System.Drawing.Color.Transparent
        Me.lblMax.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMax.Location = New System.Drawing.Point(283, 464)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(111, 17)
        Me.lblMax.TabIndex = 39
        Me.lblMax.Text = "Maximum:"
        Me.lblMax.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMin
        '
        Me.lblMin.BackColor = System.Drawing.Color.Transparent
        Me.lblMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMin.Location = New System.Drawing.Point(119, 464)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(111, 17)
        Me.lblMin.TabIndex = 38
        Me.lblMin.Text = "Minumum"
        Me.lblMin.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line2.Location = New System.Drawing.Point(274, 456)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(137, 1)
        Me.Line2.TabIndex = 58
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(9, 456)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(146, 1)
        Me.Line1.TabIndex = 59
        '
        'lblProjLimits
        '
        Me.lblProjLimits.BackColor = System.Drawing.Color.Transparent
        Me.lblProjLimits.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProjLimits.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjLimits.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProjLimits.Location = New System.Drawing.Point(165, 448)
        Me.lblProjLimits.Name = "lblProjLimits"
        Me.lblProjLimits.Size = New System.Drawing.Size(102, 17)
        Me.lblProjLimits.TabIndex = 37
        Me.lblProjLimits.Text = "Project Limits"
        Me.lblProjLimits.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblCatCode
        '
        Me.lblCatCode.BackColor = System.Drawing.Color.Transparent
        Me.lblCatCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCatCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCatCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCatCode.Location = New System.Drawing.Point(390, 16)
        Me.lblCatCode.Name = "lblCatCode"
        Me.lblCatCode.Size = New System.Drawing.Size(75, 17)
        Me.lblCatCode.TabIndex = 36
        Me.lblCatCode.Text = "Agcy Cat:"
        Me.lblCatCode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAccCode
        '
        Me.lblAccCode.BackColor = System.Drawing.Color.Transparent
        Me.lblAccCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAccCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAccCode.Location = New System.Drawing.Point(3, 80)
        Me.lblAccCode.Name = "lblAccCode"
        Me.lblAccCode.Size = New System.Drawing.Size(126, 17)
        Me.lblAccCode.TabIndex = 35
        Me.lblAccCode.Text = "Accession Code:"
        Me.lblAccCode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAgcyName
        '
        Me.lblAgcyName.BackColor = System.Drawing.Color.Transparent
        Me.lblAgcyName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAgcyName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAgcyName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAgcyName.Location = New System.Drawing.Point(3, 48)
        Me.lblAgcyName.Name = "lblAgcyName"
        Me.lblAgcyName.Size = New System.Drawing.Size(117, 17)
        Me.lblAgcyName.TabIndex = 34
        Me.lblAgcyName.Text = "Agency Name:"
        Me.lblAgcyName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblComment
        '
        Me.lblComment.BackColor = System.Drawing.Color.Transparent
        Me.lblComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment.Location = New System.Drawing.Point(7, 186)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(76, 17)
        Me.lblComment.TabIndex = 33
        Me.lblComment.Text = "Com:"
        Me.lblComment.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblProjTitle
        '
        Me.lblProjTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblProjTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProjTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProjTitle.Location = New System.Drawing.Point(0, 152)
        Me.lblProjTitle.Name = "lblProjTitle"
        Me.lblProjTitle.Size = New System.Drawing.Size(83, 17)
        Me.lblProjTitle.TabIndex = 32
        Me.lblProjTitle.Text = "Proj Title:"
        Me.lblProjTitle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLine
        '
        Me.lblLine.BackColor = System.Drawing.Color.Transparent
        Me.lblLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLine.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLine.Location = New System.Drawing.Point(372, 80)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(104, 17)
        Me.lblLine.TabIndex = 31
        Me.lblLine.Text = "Line/Part:"
        Me.lblLine.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAccession
        '
        Me.lblAccession.BackColor = System.Drawing.Color.Transparent
        Me.lblAccession.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAccession.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccession.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAccession.Location = New System.Drawing.Point(238, 80)
        Me.lblAccession.Name = "lblAccession"
        Me.lblAccession.Size = New System.Drawing.Size(38, 17)
        Me.lblAccession.TabIndex = 30
        Me.lblAccession.Text = "No.:"
        Me.lblAccession.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAgency
        '
        Me.lblAgency.BackColor = System.Drawing.Color.Transparent
        Me.lblAgency.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAgency.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAgency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAgency.Location = New System.Drawing.Point(522, 16)
        Me.lblAgency.Name = "lblAgency"
        Me.lblAgency.Size = New System.Drawing.Size(64, 17)
        Me.lblAgency.TabIndex = 29
        Me.lblAgency.Text = "Agency:"
        Me.lblAgency.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblJobCode
        '
        Me.lblJobCode.BackColor = System.Drawing.Color.Transparent
        Me.lblJobCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblJobCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJobCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblJobCode.Location = New System.Drawing.Point(6, 16)
        Me.lblJobCode.Name = "lblJobCode"
        Me.lblJobCode.Size = New System.Drawing.Size(74, 17)
        Me.lblJobCode.TabIndex = 28
        Me.lblJobCode.Text = "Job Code:"
        Me.lblJobCode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboEllipsoid
        '
        Me.cboEllipsoid.BackColor = System.Drawing.SystemColors.Window
        Me.cboEllipsoid.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboEllipsoid.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboEllipsoid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboEllipsoid.Location = New System.Drawing.Point(506, 318)
        Me.cboEllipsoid.Name = "cboEllipsoid"
        Me.cboEllipsoid.Size = New System.Drawing.Size(156, 24)
        Me.cboEllipsoid.TabIndex = 21
        '
        'lblSMn
        '
        Me.lblSMn.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblSMn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSMn.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSMn.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSMn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSMn.Location = New System.Drawing.Point(506, 415)
        Me.lblSMn.Name = "lblSMn"
        Me.lblSMn.Size = New System.Drawing.Size(211, 25)
        Me.lblSMn.TabIndex = 24
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(400, 423)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(99, 17)
        Me.Label7.TabIndex = 75
        Me.Label7.Text = "Semi-Minor Axis"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFlat
        '
        Me.lblFlat.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblFlat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFlat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFlat.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFlat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFlat.Location = New System.Drawing.Point(506, 383)
        Me.lblFlat.Name = "lblFlat"
        Me.lblFlat.Size = New System.Drawing.Size(211, 25)
        Me.lblFlat.TabIndex = 23
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(391, 391)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(109, 17)
        Me.Label8.TabIndex = 74
        Me.Label8.Text = "Inverse Flattening"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSM
        '
        Me.lblSM.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblSM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSM.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSM.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSM.Location = New System.Drawing.Point(506, 351)
        Me.lblSM.Name = "lblSM"
        Me.lblSM.Size = New System.Drawing.Size(211, 25)
        Me.lblSM.TabIndex = 22
        '
        'lblSemiMajor
        '
        Me.lblSemiMajor.BackColor = System.Drawing.Color.Transparent
        Me.lblSemiMajor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSemiMajor.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSemiMajor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSemiMajor.Location = New System.Drawing.Point(403, 359)
        Me.lblSemiMajor.Name = "lblSemiMajor"
        Me.lblSemiMajor.Size = New System.Drawing.Size(96, 17)
        Me.lblSemiMajor.TabIndex = 73
        Me.lblSemiMajor.Text = "Semi-Major Axis"
        Me.lblSemiMajor.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDtComp
        '
        Me.lblDtComp.BackColor = System.Drawing.Color.Transparent
        Me.lblDtComp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDtComp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDtComp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDtComp.Location = New System.Drawing.Point(519, 537)
        Me.lblDtComp.Name = "lblDtComp"
        Me.lblDtComp.Size = New System.Drawing.Size(99, 17)
        Me.lblDtComp.TabIndex = 72
        Me.lblDtComp.Text = "Proj Comp:"
        Me.lblDtComp.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDtStart
        '
        Me.lblDtStart.BackColor = System.Drawing.Color.Transparent
        Me.lblDtStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDtStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDtStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDtStart.Location = New System.Drawing.Point(532, 452)
        Me.lblDtStart.Name = "lblDtStart"
        Me.lblDtStart.Size = New System.Drawing.Size(86, 17)
        Me.lblDtStart.TabIndex = 71
        Me.lblDtStart.Text = "Proj Start:"
        Me.lblDtStart.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblEllipsoid
        '
        Me.lblEllipsoid.BackColor = System.Drawing.Color.Transparent
        Me.lblEllipsoid.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEllipsoid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEllipsoid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEllipsoid.Location = New System.Drawing.Point(425, 322)
        Me.lblEllipsoid.Name = "lblEllipsoid"
        Me.lblEllipsoid.Size = New System.Drawing.Size(74, 17)
        Me.lblEllipsoid.TabIndex = 70
        Me.lblEllipsoid.Text = "Ellipsoid:"
        Me.lblEllipsoid.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GBH
        '
        Me.GBH.Controls.Add(Me.cboHClass)
        Me.GBH.Controls.Add(Me.Label4)
        Me.GBH.Controls.Add(Me.cboHOrder)
        Me.GBH.Controls.Add(Me.Label1)
        Me.GBH.Controls.Add(Me.cboHDatum)
        Me.GBH.Controls.Add(Me.lblHDatum)
        Me.GBH.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBH.Location = New System.Drawing.Point(13, 316)
        Me.GBH.Name = "GBH"
        Me.GBH.Size = New System.Drawing.Size(362, 61)
        Me.GBH.TabIndex = 76
        Me.GBH.TabStop = False
        Me.GBH.Text = "Horizontal"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(240, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 17)
        Me.Label4.TabIndex = 72
        Me.Label4.Text = "Class:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(123, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 17)
        Me.Label1.TabIndex = 70
        Me.Label1.Text = " Order:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboHDatum
        '
        Me.cboHDatum.BackColor = System.Drawing.SystemColors.Window
        Me.cboHDatum.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboHDatum.DropDownWidth = 250
        Me.cboHDatum.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHDatum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboHDatum.Location = New System.Drawing.Point(55, 21)
        Me.cboHDatum.Name = "cboHDatum"
        Me.cboHDatum.Size = New System.Drawing.Size(61, 24)
        Me.cboHDatum.TabIndex = 15
        '
        'lblHDatum
        '
        Me.lblHDatum.BackColor = System.Drawing.Color.Transparent
        Me.lblHDatum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHDatum.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHDatum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHDatum.Location = New System.Drawing.Point(6, 25)
        Me.lblHDatum.Name = "lblHDatum"
        Me.lblHDatum.Size = New System.Drawing.Size(48, 17)
        Me.lblHDatum.TabIndex = 68
        Me.lblHDatum.Text = "Datum:"
        Me.lblHDatum.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GBV
        '
        Me.GBV.Controls.Add(Me.cboVDatum)
        Me.GBV.Controls.Add(Me.lblVDatum)
        Me.GBV.Controls.Add(Me.cboVClass)
        Me.GBV.Controls.Add(Me.cboVOrder)
        Me.GBV.Controls.Add(Me.Label2)
        Me.GBV.Controls.Add(Me.lblClass)
        Me.GBV.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBV.Location = New System.Drawing.Point(14, 383)
        Me.GBV.Name = "GBV"
        Me.GBV.Size = New System.Drawing.Size(361, 55)
        Me.GBV.TabIndex = 77
        Me.GBV.TabStop = False
        Me.GBV.Text = "Vertical"
        '
        'lblVDatum
        '
        Me.lblVDatum.BackColor = System.Drawing.Color.Transparent
        Me.lblVDatum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVDatum.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVDatum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVDatum.Location = New System.Drawing.Point(0, 25)
        Me.lblVDatum.Name = "lblVDatum"
        Me.lblVDatum.Size = New System.Drawing.Size(53, 17)
        Me.lblVDatum.TabIndex = 54
        Me.lblVDatum.Text = "Datum:"
        Me.lblVDatum.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(121, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 17)
        Me.Label2.TabIndex = 52
        Me.Label2.Text = "Order:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblClass
        '
        Me.lblClass.BackColor = System.Drawing.Color.Transparent
        Me.lblClass.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClass.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClass.Location = New System.Drawing.Point(239, 25)
        Me.lblClass.Name = "lblClass"
        Me.lblClass.Size = New System.Drawing.Size(48, 17)
        Me.lblClass.TabIndex = 51
        Me.lblClass.Text = "Class:"
        Me.lblClass.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGPSStart
        '
        Me.lblGPSStart.BackColor = System.Drawing.Color.Transparent
        Me.lblGPSStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGPSStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblGPSStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGPSStart.Location = New System.Drawing.Point(524, 480)
        Me.lblGPSStart.Name = "lblGPSStart"
        Me.lblGPSStart.Size = New System.Drawing.Size(94, 17)
        Me.lblGPSStart.TabIndex = 79
        Me.lblGPSStart.Text = "GPS Start:"
        Me.lblGPSStart.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGPSComp
        '
        Me.lblGPSComp.BackColor = System.Drawing.Color.Transparent
        Me.lblGPSComp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGPSComp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGPSComp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGPSComp.Location = New System.Drawing.Point(527, 509)
        Me.lblGPSComp.Name = "lblGPSComp"
        Me.lblGPSComp.Size = New System.Drawing.Size(91, 17)
        Me.lblGPSComp.TabIndex = 81
        Me.lblGPSComp.Text = "GPS Comp:"
        Me.lblGPSComp.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblEmail
        '
        Me.lblEmail.BackColor = System.Drawing.Color.Transparent
        Me.lblEmail.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEmail.Location = New System.Drawing.Point(14, 262)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEmail.Size = New System.Drawing.Size(61, 17)
        Me.lblEmail.TabIndex = 84
        Me.lblEmail.Text = "email:"
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCountry
        '
        Me.lblCountry.BackColor = System.Drawing.Color.Transparent
        Me.lblCountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCountry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCountry.Location = New System.Drawing.Point(134, 16)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(63, 17)
        Me.lblCountry.TabIndex = 86
        Me.lblCountry.Text = "Country:"
        Me.lblCountry.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmDataSet
        '
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(724, 622)
        Me.Controls.Add(Me.cboCountry)
        Me.Controls.Add(Me.lblCountry)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.txtGPSEnd)
        Me.Controls.Add(Me.lblGPSComp)
        Me.Controls.Add(Me.txtGPSStart)
        Me.Controls.Add(Me.lblGPSStart)
        Me.Controls.Add(Me.GBV)
        Me.Controls.Add(Me.GBH)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtDtComp)
        Me.Controls.Add(Me.txtDtStart)
        Me.Controls.Add(Me.cboEllipsoid)
        Me.Controls.Add(Me.lblSMn)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblFlat)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblSM)
        Me.Controls.Add(Me.lblSemiMajor)
        Me.Controls.Add(Me.lblDtComp)
        Me.Controls.Add(Me.lblDtStart)
        Me.Controls.Add(Me.lblEllipsoid)
        Me.Controls.Add(Me.cmdCompShift)
        Me.Controls.Add(Me.txtShiftLon)
        Me.Controls.Add(Me.txtShiftLat)
        Me.Controls.Add(Me.cmdPhotoDir)
        Me.Controls.Add(Me.txtPhotoDir)
        Me.Controls.Add(Me.txtMaxEl)
        Me.Controls.Add(Me.txtCOPInit)
        Me.Controls.Add(Me.txtCOPName)
        Me.Controls.Add(Me.cboState)
        Me.Controls.Add(Me.cboAgency)
        Me.Controls.Add(Me.cmdCompute)
        Me.Controls.Add(Me.cboMinHemi2)
        Me.Controls.Add(Me.cboMaxHemi2)
        Me.Controls.Add(Me.cboMaxHemi1)
        Me.Controls.Add(Me.cboMinHemi1)
        Me.Controls.Add(Me.txtMaxLon)
        Me.Controls.Add(Me.txtMinLon)
        Me.Controls.Add(Me.txtMaxLat)
        Me.Controls.Add(Me.txtMinLat)
        Me.Controls.Add(Me.txtAgcyName)
        Me.Controls.Add(Me.cboAgcyGrp)
        Me.Controls.Add(Me.cboAccType)
        Me.Controls.Add(Me.cmdOkay)
        Me.Controls.Add(Me.txtProjTitle)
        Me.Controls.Add(Me.txtLine)
        Me.Controls.Add(Me.txtAccession)
        Me.Controls.Add(Me.txtJobCode)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblCOPInit)
        Me.Controls.Add(Me.lblCOPName)
        Me.Controls.Add(Me.lblState)
        Me.Controls.Add(Me.lblLon)
        Me.Controls.Add(Me.lblLat)
        Me.Controls.Add(Me.lblMax)
        Me.Controls.Add(Me.lblMin)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.lblProjLimits)
        Me.Controls.Add(Me.lblCatCode)
        Me.Controls.Add(Me.lblAccCode)
        Me.Controls.Add(Me.lblAgcyName)
        Me.Controls.Add(Me.lblComment)
        Me.Controls.Add(Me.lblProjTitle)
        Me.Controls.Add(Me.lblLine)
        Me.Controls.Add(Me.lblAccession)
        Me.Controls.Add(Me.lblAgency)
        Me.Controls.Add(Me.lblJobCode)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataSet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Data Set Information"
        Me.GBH.ResumeLayout(False)
        Me.GBV.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
