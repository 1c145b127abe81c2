<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRstGenInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtProjTitle As System.Windows.Forms.TextBox
    Public WithEvents fraProjTitle As System.Windows.Forms.GroupBox
    Public WithEvents txtCOP As System.Windows.Forms.TextBox
    Public WithEvents txtAgcyName As System.Windows.Forms.TextBox
    Public WithEvents cboAgency As System.Windows.Forms.ComboBox
    Public WithEvents lblCOP As System.Windows.Forms.Label
    Public WithEvents lblAgency As System.Windows.Forms.Label
    Public WithEvents lblAgcyName As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents txtPart As System.Windows.Forms.TextBox
    Public WithEvents txtAccession As System.Windows.Forms.TextBox
    Public WithEvents txtQuad As System.Windows.Forms.TextBox
    Public WithEvents txtStFipsCode As System.Windows.Forms.TextBox
    Public WithEvents cboHemi2 As System.Windows.Forms.ComboBox
    Public WithEvents cboHemi1 As System.Windows.Forms.ComboBox
    Public WithEvents txtLongitude As System.Windows.Forms.TextBox
    Public WithEvents txtLatitude As System.Windows.Forms.TextBox
    Public WithEvents cboCounty As System.Windows.Forms.ComboBox
    Public WithEvents cboState As System.Windows.Forms.ComboBox
    Public WithEvents lblPart As System.Windows.Forms.Label
    Public WithEvents lblAccession As System.Windows.Forms.Label
    Public WithEvents lblStateCode As System.Windows.Forms.Label
    Public WithEvents lblQuad As System.Windows.Forms.Label
    Public WithEvents lblLongitude As System.Windows.Forms.Label
    Public WithEvents lblLatitude As System.Windows.Forms.Label
    Public WithEvents lblCounty As System.Windows.Forms.Label
    Public WithEvents lblState As System.Windows.Forms.Label
    Public WithEvents fraLocation As System.Windows.Forms.GroupBox
    Public WithEvents txtRstPid As System.Windows.Forms.TextBox
    Public WithEvents txtNewYrSet As System.Windows.Forms.TextBox
    Public WithEvents lblRstPid As System.Windows.Forms.Label
    Public WithEvents lblNewYrSet As System.Windows.Forms.Label
    Public WithEvents lblDesig As System.Windows.Forms.Label
    Public WithEvents fraNewMark As System.Windows.Forms.GroupBox
    Public WithEvents cboDestroyed As System.Windows.Forms.ComboBox
    Public WithEvents txtYrSet As System.Windows.Forms.TextBox
    Public WithEvents txtOrigElev As System.Windows.Forms.TextBox
    Public WithEvents lblDestroyed As System.Windows.Forms.Label
    Public WithEvents lblYrSet As System.Windows.Forms.Label
    Public WithEvents lblVDatum As System.Windows.Forms.Label
    Public WithEvents lblOrigElev As System.Windows.Forms.Label
    Public WithEvents lblOrigDesig As System.Windows.Forms.Label
    Public WithEvents fraOriginal As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOkay As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtProjTitle = New System.Windows.Forms.TextBox()
        Me.txtCOP = New System.Windows.Forms.TextBox()
        Me.txtAgcyName = New System.Windows.Forms.TextBox()
        Me.cboAgency = New System.Windows.Forms.ComboBox()
        Me.txtPart = New System.Windows.Forms.TextBox()
        Me.txtAccession = New System.Windows.Forms.TextBox()
        Me.txtQuad = New System.Windows.Forms.TextBox()
        Me.txtStFipsCode = New System.Windows.Forms.TextBox()
        Me.txtLongitude = New System.Windows.Forms.TextBox()
        Me.txtLatitude = New System.Windows.Forms.TextBox()
        Me.cboCounty = New System.Windows.Forms.ComboBox()
        Me.cboState = New System.Windows.Forms.ComboBox()
        Me.txtRstPid = New System.Windows.Forms.TextBox()
        Me.txtNewYrSet = New System.Windows.Forms.TextBox()
        Me.cboDestroyed = New System.Windows.Forms.ComboBox()
        Me.txtYrSet = New System.Windows.Forms.TextBox()
        Me.txtOrigElev = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOkay = New System.Windows.Forms.Button()
        Me.txtOrigMk = New System.Windows.Forms.TextBox()
        Me.txtNewMk = New System.Windows.Forms.TextBox()
        Me.txtOrigEl = New System.Windows.Forms.TextBox()
        Me.txtElevationDiff = New System.Windows.Forms.TextBox()
        Me.txtNewMkEl = New System.Windows.Forms.TextBox()
        Me.txtOrigPID = New System.Windows.Forms.TextBox()
        Me.txtOrigDesignation = New System.Windows.Forms.TextBox()
        Me.txtNewMkDesig = New System.Windows.Forms.TextBox()
        Me.cboVDatum = New System.Windows.Forms.ComboBox()
        Me.fraProjTitle = New System.Windows.Forms.GroupBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.DTP1 = New System.Windows.Forms.DateTimePicker()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblCOP = New System.Windows.Forms.Label()
        Me.lblAgency = New System.Windows.Forms.Label()
        Me.lblAgcyName = New System.Windows.Forms.Label()
        Me.fraLocation = New System.Windows.Forms.GroupBox()
        Me.cboHemi2 = New System.Windows.Forms.ComboBox()
        Me.cboHemi1 = New System.Windows.Forms.ComboBox()
        Me.lblPart = New System.Windows.Forms.Label()
        Me.lblAccession = New System.Windows.Forms.Label()
        Me.lblStateCode = New System.Windows.Forms.Label()
        Me.lblQuad = New System.Windows.Forms.Label()
        Me.lblLongitude = New System.Windows.Forms.Label()
        Me.lblLatitude = New System.Windows.Forms.Label()
        Me.lblCounty = New System.Windows.Forms.Label()
        Me.lblState = New System.Windows.Forms.Label()
        Me.fraNewMark = New System.Windows.Forms.GroupBox()
        Me.lblIfAvailble = New System.Windows.Forms.Label()
        Me.lblRstPid = New System.Windows.Forms.Label()
        Me.lblNewYrSet = New System.Windows.Forms.Label()
        Me.lblDesig = New System.Windows.Forms.Label()
        Me.fraOriginal = New System.Windows.Forms.GroupBox()
        Me.lblMeters = New System.Windows.Forms.Label()
        Me.lblPID = New System.Windows.Forms.Label()
        Me.lblDestroyed = New System.Windows.Forms.Label()
        Me.lblYrSet = New System.Windows.Forms.Label()
        Me.lblVDatum = New System.Windows.Forms.Label()
        Me.lblOrigElev = New System.Windows.Forms.Label()
        Me.lblOrigDesig = New System.Windows.Forms.Label()
        Me.gbxObs = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblM1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblHeightDiff = New System.Windows.Forms.Label()
        Me.lblOrigMk = New System.Windows.Forms.Label()
        Me.fraProjTitle.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.fraLocation.SuspendLayout()
        Me.fraNewMark.SuspendLayout()
        Me.fraOriginal.SuspendLayout()
        Me.gbxObs.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtProjTitle
        '
        Me.txtProjTitle.AcceptsReturn = True
        Me.txtProjTitle.BackColor = System.Drawing.SystemColors.Window
        Me.txtProjTitle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtProjTitle.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProjTitle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProjTitle.Location = New System.Drawing.Point(8, 24)
        Me.txtProjTitle.MaxLength = 0
        Me.txtProjTitle.Name = "txtProjTitle"
        Me.txtProjTitle.Size = New System.Drawing.Size(601, 22)
        Me.txtProjTitle.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.txtProjTitle, "Project Title - (70 char max)")
        '
        'txtCOP
        '
        Me.txtCOP.AcceptsReturn = True
        Me.txtCOP.BackColor = System.Drawing.SystemColors.Window
        Me.txtCOP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCOP.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCOP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCOP.Location = New System.Drawing.Point(310, 16)
        Me.txtCOP.MaxLength = 0
        Me.txtCOP.Name = "txtCOP"
        Me.txtCOP.Size = New System.Drawing.Size(41, 22)
        Me.txtCOP.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtCOP, "Party Chief initials")
        '
        'txtAgcyName
        '
        Me.txtAgcyName.AcceptsReturn = True
        Me.txtAgcyName.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.txtAgcyName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAgcyName.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAgcyName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAgcyName.Location = New System.Drawing.Point(104, 48)
        Me.txtAgcyName.MaxLength = 0
        Me.txtAgcyName.Name = "txtAgcyName"
        Me.txtAgcyName.ReadOnly = True
        Me.txtAgcyName.Size = New System.Drawing.Size(505, 22)
        Me.txtAgcyName.TabIndex = 4
        Me.txtAgcyName.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtAgcyName, "Official agency name")
        '
        'cboAgency
        '
        Me.cboAgency.BackColor = System.Drawing.SystemColors.Window
        Me.cboAgency.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboAgency.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAgency.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAgency.Location = New System.Drawing.Point(104, 16)
        Me.cboAgency.Name = "cboAgency"
        Me.cboAgency.Size = New System.Drawing.Size(97, 24)
        Me.cboAgency.Sorted = True
        Me.cboAgency.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cboAgency, "Official Agency Symbol assigned by ELVIVEX")
        '
        'txtPart
        '
        Me.txtPart.AcceptsReturn = True
        Me.txtPart.BackColor = System.Drawing.SystemColors.Window
        Me.txtPart.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPart.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPart.Location = New System.Drawing.Point(392, 80)
        Me.txtPart.MaxLength = 0
        Me.txtPart.Name = "txtPart"
        Me.txtPart.Size = New System.Drawing.Size(49, 22)
        Me.txtPart.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.txtPart, "L-Number Part.  Leave blank if 1.")
        '
        'txtAccession
        '
        Me.txtAccession.AcceptsReturn = True
        Me.txtAccession.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.txtAccession.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAccession.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAccession.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAccession.Location = New System.Drawing.Point(264, 80)
        Me.txtAccession.MaxLength = 0
        Me.txtAccession.Name = "txtAccession"
        Me.txtAccession.ReadOnly = True
        Me.txtAccession.Size = New System.Drawing.Size(65, 22)
        Me.txtAccession.TabIndex = 15
        Me.txtAccession.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtAccession, "L-Number")
        '
        'txtQuad
        '
        Me.txtQuad.AcceptsReturn = True
        Me.txtQuad.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.txtQuad.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtQuad.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQuad.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtQuad.Location = New System.Drawing.Point(504, 80)
        Me.txtQuad.MaxLength = 0
        Me.txtQuad.Name = "txtQuad"
        Me.txtQuad.ReadOnly = True
        Me.txtQuad.Size = New System.Drawing.Size(73, 22)
        Me.txtQuad.TabIndex = 17
        Me.txtQuad.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtQuad, "30-minute quadrangle")
        '
        'txtStFipsCode
        '
        Me.txtStFipsCode.AcceptsReturn = True
        Me.txtStFipsCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.txtStFipsCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStFipsCode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStFipsCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStFipsCode.Location = New System.Drawing.Point(136, 80)
        Me.txtStFipsCode.MaxLength = 0
        Me.txtStFipsCode.Name = "txtStFipsCode"
        Me.txtStFipsCode.ReadOnly = True
        Me.txtStFipsCode.Size = New System.Drawing.Size(41, 22)
        Me.txtStFipsCode.TabIndex = 14
        Me.txtStFipsCode.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtStFipsCode, "3-digit county code")
        '
        'txtLongitude
        '
        Me.txtLongitude.AcceptsReturn = True
        Me.txtLongitude.BackColor = System.Drawing.SystemColors.Window
        Me.txtLongitude.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLongitude.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLongitude.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLongitude.Location = New System.Drawing.Point(447, 48)
        Me.txtLongitude.MaxLength = 0
        Me.txtLongitude.Name = "txtLongitude"
        Me.txtLongitude.Size = New System.Drawing.Size(130, 22)
        Me.txtLongitude.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.txtLongitude, "DDDMMSS")
        '
        'txtLatitude
        '
        Me.txtLatitude.AcceptsReturn = True
        Me.txtLatitude.BackColor = System.Drawing.SystemColors.Window
        Me.txtLatitude.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLatitude.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLatitude.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLatitude.Location = New System.Drawing.Point(452, 16)
        Me.txtLatitude.MaxLength = 0
        Me.txtLatitude.Name = "txtLatitude"
        Me.txtLatitude.Size = New System.Drawing.Size(125, 22)
        Me.txtLatitude.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtLatitude, "DDMMSS")
        '
        'cboCounty
        '
        Me.cboCounty.BackColor = System.Drawing.SystemColors.Window
        Me.cboCounty.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboCounty.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCounty.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboCounty.Location = New System.Drawing.Point(70, 48)
        Me.cboCounty.Name = "cboCounty"
        Me.cboCounty.Size = New System.Drawing.Size(281, 24)
        Me.cboCounty.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.cboCounty, "County name")
        '
        'cboState
        '
        Me.cboState.BackColor = System.Drawing.SystemColors.Window
        Me.cboState.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboState.DropDownWidth = 300
        Me.cboState.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboState.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboState.Location = New System.Drawing.Point(112, 16)
        Me.cboState.Name = "cboState"
        Me.cboState.Size = New System.Drawing.Size(49, 24)
        Me.cboState.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.cboState, "2-Letter state code")
        '
        'txtRstPid
        '
        Me.txtRstPid.AcceptsReturn = True
        Me.txtRstPid.BackColor = System.Drawing.SystemColors.Window
        Me.txtRstPid.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRstPid.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRstPid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRstPid.Location = New System.Drawing.Point(96, 48)
        Me.txtRstPid.MaxLength = 0
        Me.txtRstPid.Name = "txtRstPid"
        Me.txtRstPid.Size = New System.Drawing.Size(65, 22)
        Me.txtRstPid.TabIndex = 28
        Me.ToolTip1.SetToolTip(Me.txtRstPid, "Leave blank if unknown")
        '
        'txtNewYrSet
        '
        Me.txtNewYrSet.AcceptsReturn = True
        Me.txtNewYrSet.BackColor = System.Drawing.SystemColors.Window
        Me.txtNewYrSet.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewYrSet.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewYrSet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNewYrSet.Location = New System.Drawing.Point(547, 16)
        Me.txtNewYrSet.MaxLength = 0
        Me.txtNewYrSet.Name = "txtNewYrSet"
        Me.txtNewYrSet.Size = New System.Drawing.Size(49, 22)
        Me.txtNewYrSet.TabIndex = 27
        Me.ToolTip1.SetToolTip(Me.txtNewYrSet, "CCYY")
        '
        'cboDestroyed
        '
        Me.cboDestroyed.BackColor = System.Drawing.SystemColors.Window
        Me.cboDestroyed.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboDestroyed.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDestroyed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboDestroyed.Items.AddRange(New Object() {"Y", "N"})
        Me.cboDestroyed.Location = New System.Drawing.Point(568, 48)
        Me.cboDestroyed.Name = "cboDestroyed"
        Me.cboDestroyed.Size = New System.Drawing.Size(41, 24)
        Me.cboDestroyed.TabIndex = 24
        Me.ToolTip1.SetToolTip(Me.cboDestroyed, "Was the original mark then destroyed?")
        '
        'txtYrSet
        '
        Me.txtYrSet.AcceptsReturn = True
        Me.txtYrSet.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.txtYrSet.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtYrSet.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtYrSet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtYrSet.Location = New System.Drawing.Point(560, 16)
        Me.txtYrSet.MaxLength = 0
        Me.txtYrSet.Name = "txtYrSet"
        Me.txtYrSet.Size = New System.Drawing.Size(49, 22)
        Me.txtYrSet.TabIndex = 21
        Me.txtYrSet.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtYrSet, "CCYY")
        '
        'txtOrigElev
        '
        Me.txtOrigElev.AcceptsReturn = True
        Me.txtOrigElev.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.txtOrigElev.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOrigElev.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOrigElev.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOrigElev.Location = New System.Drawing.Point(96, 48)
        Me.txtOrigElev.MaxLength = 0
        Me.txtOrigElev.Name = "txtOrigElev"
        Me.txtOrigElev.Size = New System.Drawing.Size(121, 22)
        Me.txtOrigElev.TabIndex = 22
        Me.ToolTip1.SetToolTip(Me.txtOrigElev, "Published elevation")
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(341, 583)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 25)
        Me.cmdCancel.TabIndex = 36
        Me.cmdCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.cmdCancel, "Do not save entries")
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOkay
        '
        Me.cmdOkay.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOkay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOkay.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOkay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOkay.Location = New System.Drawing.Point(235, 583)
        Me.cmdOkay.Name = "cmdOkay"
        Me.cmdOkay.Size = New System.Drawing.Size(64, 25)
        Me.cmdOkay.TabIndex = 35
        Me.cmdOkay.Text = "&Okay"
        Me.ToolTip1.SetToolTip(Me.cmdOkay, "Save and exit")
        Me.cmdOkay.UseVisualStyleBackColor = False
        '
        'txtOrigMk
        '
        Me.txtOrigMk.AcceptsReturn = True
        Me.txtOrigMk.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.txtOrigMk.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOrigMk.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOrigMk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOrigMk.Location = New System.Drawing.Point(127, 23)
        Me.txtOrigMk.MaxLength = 0
        Me.txtOrigMk.Name = "txtOrigMk"
        Me.txtOrigMk.ReadOnly = True
        Me.txtOrigMk.Size = New System.Drawing.Size(290, 22)
        Me.txtOrigMk.TabIndex = 30
        Me.txtOrigMk.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtOrigMk, "Measurement units")
        '
        'txtNewMk
        '
        Me.txtNewMk.AcceptsReturn = True
        Me.txtNewMk.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.txtNewMk.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewMk.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewMk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNewMk.Location = New System.Drawing.Point(127, 79)
        Me.txtNewMk.MaxLength = 0
        Me.txtNewMk.Name = "txtNewMk"
        Me.txtNewMk.ReadOnly = True
        Me.txtNewMk.Size = New System.Drawing.Size(290, 22)
        Me.txtNewMk.TabIndex = 33
        Me.txtNewMk.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtNewMk, "Measurement units")
        '
        'txtOrigEl
        '
        Me.txtOrigEl.AcceptsReturn = True
        Me.txtOrigEl.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.txtOrigEl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOrigEl.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOrigEl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOrigEl.Location = New System.Drawing.Point(435, 23)
        Me.txtOrigEl.MaxLength = 0
        Me.txtOrigEl.Name = "txtOrigEl"
        Me.txtOrigEl.ReadOnly = True
        Me.txtOrigEl.Size = New System.Drawing.Size(126, 22)
        Me.txtOrigEl.TabIndex = 31
        Me.txtOrigEl.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtOrigEl, "Elevation of original mark")
        '
        'txtElevationDiff
        '
        Me.txtElevationDiff.AcceptsReturn = True
        Me.txtElevationDiff.BackColor = System.Drawing.Color.White
        Me.txtElevationDiff.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtElevationDiff.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtElevationDiff.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtElevationDiff.Location = New System.Drawing.Point(452, 51)
        Me.txtElevationDiff.MaxLength = 0
        Me.txtElevationDiff.Name = "txtElevationDiff"
        Me.txtElevationDiff.Size = New System.Drawing.Size(110, 22)
        Me.txtElevationDiff.TabIndex = 32
        Me.ToolTip1.SetToolTip(Me.txtElevationDiff, "Elevation difference")
        '
        'txtNewMkEl
        '
        Me.txtNewMkEl.AcceptsReturn = True
        Me.txtNewMkEl.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.txtNewMkEl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewMkEl.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewMkEl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNewMkEl.Location = New System.Drawing.Point(435, 79)
        Me.txtNewMkEl.MaxLength = 0
        Me.txtNewMkEl.Name = "txtNewMkEl"
        Me.txtNewMkEl.ReadOnly = True
        Me.txtNewMkEl.Size = New System.Drawing.Size(126, 22)
        Me.txtNewMkEl.TabIndex = 34
        Me.txtNewMkEl.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtNewMkEl, "New mark elevation")
        '
        'txtOrigPID
        '
        Me.txtOrigPID.AcceptsReturn = True
        Me.txtOrigPID.BackColor = System.Drawing.SystemColors.Window
        Me.txtOrigPID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOrigPID.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOrigPID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOrigPID.Location = New System.Drawing.Point(56, 19)
        Me.txtOrigPID.MaxLength = 0
        Me.txtOrigPID.Name = "txtOrigPID"
        Me.txtOrigPID.Size = New System.Drawing.Size(65, 22)
        Me.txtOrigPID.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.txtOrigPID, "6-character identifier")
        '
        'txtOrigDesignation
        '
        Me.txtOrigDesignation.AcceptsReturn = True
        Me.txtOrigDesignation.AllowDrop = True
        Me.txtOrigDesignation.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.txtOrigDesignation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOrigDesignation.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOrigDesignation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOrigDesignation.Location = New System.Drawing.Point(223, 16)
        Me.txtOrigDesignation.MaxLength = 0
        Me.txtOrigDesignation.Name = "txtOrigDesignation"
        Me.txtOrigDesignation.Size = New System.Drawing.Size(246, 22)
        Me.txtOrigDesignation.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.txtOrigDesignation, "Measurement units")
        '
        'txtNewMkDesig
        '
        Me.txtNewMkDesig.AcceptsReturn = True
        Me.txtNewMkDesig.AllowDrop = True
        Me.txtNewMkDesig.BackColor = System.Drawing.SystemColors.Window
        Me.txtNewMkDesig.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewMkDesig.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewMkDesig.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNewMkDesig.Location = New System.Drawing.Point(95, 16)
        Me.txtNewMkDesig.MaxLength = 0
        Me.txtNewMkDesig.Name = "txtNewMkDesig"
        Me.txtNewMkDesig.Size = New System.Drawing.Size(337, 22)
        Me.txtNewMkDesig.TabIndex = 26
        Me.ToolTip1.SetToolTip(Me.txtNewMkDesig, "New mark designation")
        '
        'cboVDatum
        '
        Me.cboVDatum.BackColor = System.Drawing.SystemColors.Window
        Me.cboVDatum.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboVDatum.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboVDatum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboVDatum.Location = New System.Drawing.Point(408, 48)
        Me.cboVDatum.Name = "cboVDatum"
        Me.cboVDatum.Size = New System.Drawing.Size(61, 24)
        Me.cboVDatum.TabIndex = 57
        Me.ToolTip1.SetToolTip(Me.cboVDatum, "Vertical datum elevations are referenced to")
        '
        'fraProjTitle
        '
        Me.fraProjTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.fraProjTitle.Controls.Add(Me.txtProjTitle)
        Me.fraProjTitle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraProjTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraProjTitle.Location = New System.Drawing.Point(8, 88)
        Me.fraProjTitle.Name = "fraProjTitle"
        Me.fraProjTitle.Size = New System.Drawing.Size(617, 57)
        Me.fraProjTitle.TabIndex = 5
        Me.fraProjTitle.TabStop = False
        Me.fraProjTitle.Text = "Project Title"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Frame1.Controls.Add(Me.DTP1)
        Me.Frame1.Controls.Add(Me.lblDate)
        Me.Frame1.Controls.Add(Me.txtCOP)
        Me.Frame1.Controls.Add(Me.txtAgcyName)
        Me.Frame1.Controls.Add(Me.cboAgency)
        Me.Frame1.Controls.Add(Me.lblCOP)
        Me.Frame1.Controls.Add(Me.lblAgency)
        Me.Frame1.Controls.Add(Me.lblAgcyName)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 0)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(617, 81)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Agency"
        '
        'DTP1
        '
        Me.DTP1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTP1.Location = New System.Drawing.Point(469, 16)
        Me.DTP1.Name = "DTP1"
        Me.DTP1.Size = New System.Drawing.Size(121, 22)
        Me.DTP1.TabIndex = 3
        '
        'lblDate
        '
        Me.lblDate.BackColor = System.Drawing.Color.Transparent
        Me.lblDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDate.Location = New System.Drawing.Point(370, 18)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(93, 17)
        Me.lblDate.TabIndex = 51
        Me.lblDate.Text = "Date of Obs:"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCOP
        '
        Me.lblCOP.BackColor = System.Drawing.Color.Transparent
        Me.lblCOP.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCOP.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCOP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCOP.Location = New System.Drawing.Point(263, 21)
        Me.lblCOP.Name = "lblCOP"
        Me.lblCOP.Size = New System.Drawing.Size(41, 17)
        Me.lblCOP.TabIndex = 50
        Me.lblCOP.Text = "COP:"
        Me.lblCOP.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAgency
        '
        Me.lblAgency.BackColor = System.Drawing.Color.Transparent
        Me.lblAgency.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAgency.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAgency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAgency.Location = New System.Drawing.Point(8, 24)
        Me.lblAgency.Name = "lblAgency"
        Me.lblAgency.Size = New System.Drawing.Size(89, 17)
        Me.lblAgency.TabIndex = 49
        Me.lblAgency.Text = "Agcy symb:"
        Me.lblAgency.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAgcyName
        '
        Me.lblAgcyName.BackColor = System.Drawing.Color.Transparent
        Me.lblAgcyName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAgcyName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAgcyName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAgcyName.Location = New System.Drawing.Point(8, 56)
        Me.lblAgcyName.Name = "lblAgcyName"
        Me.lblAgcyName.Size = New System.Drawing.Size(97, 17)
        Me.lblAgcyName.TabIndex = 44
        Me.lblAgcyName.Text = "Agency Name:"
        '
        'fraLocation
        '
        Me.fraLocation.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.fraLocation.Controls.Add(Me.txtPart)
        Me.fraLocation.Controls.Add(Me.txtAccession)
        Me.fraLocation.Controls.Add(Me.txtQuad)
        Me.fraLocation.Controls.Add(Me.txtStFipsCode)
        Me.fraLocation.Controls.Add(Me.cboHemi2)
        Me.fraLocation.Controls.Add(Me.cboHemi1)
        Me.fraLocation.Controls.Add(Me.txtLongitude)
        Me.fraLocation.Controls.Add(Me.txtLatitude)
        Me.fraLocation.Controls.Add(Me.cboCounty)
        Me.fraLocation.Controls.Add(Me.cboState)
        Me.fraLocation.Controls.Add(Me.lblPart)
        Me.fraLocation.Controls.Add(Me.lblAccession)
        Me.fraLocation.Controls.Add(Me.lblStateCode)
        Me.fraLocation.Controls.Add(Me.lblQuad)
        Me.fraLocation.Controls.Add(Me.lblLongitude)
        Me.fraLocation.Controls.Add(Me.lblLatitude)
        Me.fraLocation.Controls.Add(Me.lblCounty)
        Me.fraLocation.Controls.Add(Me.lblState)
        Me.fraLocation.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLocation.Location = New System.Drawing.Point(8, 152)
        Me.fraLocation.Name = "fraLocation"
        Me.fraLocation.Size = New System.Drawing.Size(617, 113)
        Me.fraLocation.TabIndex = 7
        Me.fraLocation.TabStop = False
        Me.fraLocation.Text = "Location"
        '
        'cboHemi2
        '
        Me.cboHemi2.BackColor = System.Drawing.SystemColors.Window
        Me.cboHemi2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboHemi2.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHemi2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboHemi2.Items.AddRange(New Object() {"E", "W"})
        Me.cboHemi2.Location = New System.Drawing.Point(575, 48)
        Me.cboHemi2.Name = "cboHemi2"
        Me.cboHemi2.Size = New System.Drawing.Size(34, 24)
        Me.cboHemi2.TabIndex = 13
        Me.cboHemi2.Text = "W"
        '
        'cboHemi1
        '
        Me.cboHemi1.BackColor = System.Drawing.SystemColors.Window
        Me.cboHemi1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboHemi1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHemi1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboHemi1.Items.AddRange(New Object() {"N", "S"})
        Me.cboHemi1.Location = New System.Drawing.Point(575, 16)
        Me.cboHemi1.Name = "cboHemi1"
        Me.cboHemi1.Size = New System.Drawing.Size(34, 24)
        Me.cboHemi1.TabIndex = 10
        Me.cboHemi1.Text = "N"
        '
        'lblPart
        '
        Me.lblPart.BackColor = System.Drawing.Color.Transparent
        Me.lblPart.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPart.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPart.Location = New System.Drawing.Point(352, 88)
        Me.lblPart.Name = "lblPart"
        Me.lblPart.Size = New System.Drawing.Size(33, 17)
        Me.lblPart.TabIndex = 54
        Me.lblPart.Text = "Part:"
        Me.lblPart.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAccession
        '
        Me.lblAccession.BackColor = System.Drawing.Color.Transparent
        Me.lblAccession.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAccession.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccession.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAccession.Location = New System.Drawing.Point(184, 88)
        Me.lblAccession.Name = "lblAccession"
        Me.lblAccession.Size = New System.Drawing.Size(73, 17)
        Me.lblAccession.TabIndex = 48
        Me.lblAccession.Text = "Accession:"
        Me.lblAccession.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStateCode
        '
        Me.lblStateCode.BackColor = System.Drawing.Color.Transparent
        Me.lblStateCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStateCode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStateCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStateCode.Location = New System.Drawing.Point(8, 88)
        Me.lblStateCode.Name = "lblStateCode"
        Me.lblStateCode.Size = New System.Drawing.Size(128, 17)
        Me.lblStateCode.TabIndex = 46
        Me.lblStateCode.Text = "3-Digit State Code:"
        Me.lblStateCode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblQuad
        '
        Me.lblQuad.BackColor = System.Drawing.Color.Transparent
        Me.lblQuad.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblQuad.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuad.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblQuad.Location = New System.Drawing.Point(456, 88)
        Me.lblQuad.Name = "lblQuad"
        Me.lblQuad.Size = New System.Drawing.Size(41, 17)
        Me.lblQuad.TabIndex = 45
        Me.lblQuad.Text = "Quad:"
        Me.lblQuad.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLongitude
        '
        Me.lblLongitude.BackColor = System.Drawing.Color.Transparent
        Me.lblLongitude.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLongitude.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLongitude.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLongitude.Location = New System.Drawing.Point(376, 55)
        Me.lblLongitude.Name = "lblLongitude"
        Me.lblLongitude.Size = New System.Drawing.Size(65, 17)
        Me.lblLongitude.TabIndex = 42
        Me.lblLongitude.Text = "Longitude:"
        Me.lblLongitude.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLatitude
        '
        Me.lblLatitude.BackColor = System.Drawing.Color.Transparent
        Me.lblLatitude.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLatitude.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLatitude.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLatitude.Location = New System.Drawing.Point(376, 24)
        Me.lblLatitude.Name = "lblLatitude"
        Me.lblLatitude.Size = New System.Drawing.Size(65, 17)
        Me.lblLatitude.TabIndex = 41
        Me.lblLatitude.Text = "Latitude:"
        Me.lblLatitude.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCounty
        '
        Me.lblCounty.BackColor = System.Drawing.Color.Transparent
        Me.lblCounty.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCounty.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCounty.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCounty.Location = New System.Drawing.Point(6, 56)
        Me.lblCounty.Name = "lblCounty"
        Me.lblCounty.Size = New System.Drawing.Size(62, 17)
        Me.lblCounty.TabIndex = 40
        Me.lblCounty.Text = "County:"
        Me.lblCounty.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblState
        '
        Me.lblState.BackColor = System.Drawing.Color.Transparent
        Me.lblState.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblState.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblState.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblState.Location = New System.Drawing.Point(-3, 24)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(117, 17)
        Me.lblState.TabIndex = 39
        Me.lblState.Text = "State or Territory:"
        Me.lblState.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fraNewMark
        '
        Me.fraNewMark.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.fraNewMark.Controls.Add(Me.txtNewMkDesig)
        Me.fraNewMark.Controls.Add(Me.lblIfAvailble)
        Me.fraNewMark.Controls.Add(Me.txtRstPid)
        Me.fraNewMark.Controls.Add(Me.txtNewYrSet)
        Me.fraNewMark.Controls.Add(Me.lblRstPid)
        Me.fraNewMark.Controls.Add(Me.lblNewYrSet)
        Me.fraNewMark.Controls.Add(Me.lblDesig)
        Me.fraNewMark.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraNewMark.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraNewMark.Location = New System.Drawing.Point(8, 360)
        Me.fraNewMark.Name = "fraNewMark"
        Me.fraNewMark.Size = New System.Drawing.Size(617, 81)
        Me.fraNewMark.TabIndex = 25
        Me.fraNewMark.TabStop = False
        Me.fraNewMark.Text = "Reset Mark"
        '
        'lblIfAvailble
        '
        Me.lblIfAvailble.BackColor = System.Drawing.Color.Transparent
        Me.lblIfAvailble.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIfAvailble.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIfAvailble.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIfAvailble.Location = New System.Drawing.Point(171, 50)
        Me.lblIfAvailble.Name = "lblIfAvailble"
        Me.lblIfAvailble.Size = New System.Drawing.Size(86, 17)
        Me.lblIfAvailble.TabIndex = 56
        Me.lblIfAvailble.Text = "(If Available)"
        Me.lblIfAvailble.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblRstPid
        '
        Me.lblRstPid.BackColor = System.Drawing.Color.Transparent
        Me.lblRstPid.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRstPid.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRstPid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRstPid.Location = New System.Drawing.Point(48, 50)
        Me.lblRstPid.Name = "lblRstPid"
        Me.lblRstPid.Size = New System.Drawing.Size(41, 17)
        Me.lblRstPid.TabIndex = 55
        Me.lblRstPid.Text = "PID:"
        Me.lblRstPid.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblNewYrSet
        '
        Me.lblNewYrSet.BackColor = System.Drawing.Color.Transparent
        Me.lblNewYrSet.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNewYrSet.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNewYrSet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNewYrSet.Location = New System.Drawing.Point(466, 21)
        Me.lblNewYrSet.Name = "lblNewYrSet"
        Me.lblNewYrSet.Size = New System.Drawing.Size(65, 17)
        Me.lblNewYrSet.TabIndex = 47
        Me.lblNewYrSet.Text = "Year Set:"
        Me.lblNewYrSet.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDesig
        '
        Me.lblDesig.BackColor = System.Drawing.Color.Transparent
        Me.lblDesig.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDesig.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDesig.Location = New System.Drawing.Point(6, 18)
        Me.lblDesig.Name = "lblDesig"
        Me.lblDesig.Size = New System.Drawing.Size(81, 17)
        Me.lblDesig.TabIndex = 38
        Me.lblDesig.Text = "Designation:"
        Me.lblDesig.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fraOriginal
        '
        Me.fraOriginal.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.fraOriginal.Controls.Add(Me.cboVDatum)
        Me.fraOriginal.Controls.Add(Me.lblMeters)
        Me.fraOriginal.Controls.Add(Me.txtOrigDesignation)
        Me.fraOriginal.Controls.Add(Me.txtOrigPID)
        Me.fraOriginal.Controls.Add(Me.lblPID)
        Me.fraOriginal.Controls.Add(Me.cboDestroyed)
        Me.fraOriginal.Controls.Add(Me.txtYrSet)
        Me.fraOriginal.Controls.Add(Me.txtOrigElev)
        Me.fraOriginal.Controls.Add(Me.lblDestroyed)
        Me.fraOriginal.Controls.Add(Me.lblYrSet)
        Me.fraOriginal.Controls.Add(Me.lblVDatum)
        Me.fraOriginal.Controls.Add(Me.lblOrigElev)
        Me.fraOriginal.Controls.Add(Me.lblOrigDesig)
        Me.fraOriginal.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraOriginal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOriginal.Location = New System.Drawing.Point(8, 272)
        Me.fraOriginal.Name = "fraOriginal"
        Me.fraOriginal.Size = New System.Drawing.Size(617, 81)
        Me.fraOriginal.TabIndex = 18
        Me.fraOriginal.TabStop = False
        Me.fraOriginal.Text = "Original Mark"
        '
        'lblMeters
        '
        Me.lblMeters.BackColor = System.Drawing.Color.Transparent
        Me.lblMeters.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMeters.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMeters.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMeters.Location = New System.Drawing.Point(225, 50)
        Me.lblMeters.Name = "lblMeters"
        Me.lblMeters.Size = New System.Drawing.Size(53, 17)
        Me.lblMeters.TabIndex = 56
        Me.lblMeters.Text = "Meters"
        Me.lblMeters.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPID
        '
        Me.lblPID.BackColor = System.Drawing.Color.Transparent
        Me.lblPID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPID.Location = New System.Drawing.Point(8, 21)
        Me.lblPID.Name = "lblPID"
        Me.lblPID.Size = New System.Drawing.Size(41, 17)
        Me.lblPID.TabIndex = 55
        Me.lblPID.Text = "PID:"
        Me.lblPID.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDestroyed
        '
        Me.lblDestroyed.BackColor = System.Drawing.Color.Transparent
        Me.lblDestroyed.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDestroyed.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDestroyed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDestroyed.Location = New System.Drawing.Point(489, 53)
        Me.lblDestroyed.Name = "lblDestroyed"
        Me.lblDestroyed.Size = New System.Drawing.Size(73, 17)
        Me.lblDestroyed.TabIndex = 53
        Me.lblDestroyed.Text = "Destroyed:"
        Me.lblDestroyed.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblYrSet
        '
        Me.lblYrSet.BackColor = System.Drawing.Color.Transparent
        Me.lblYrSet.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblYrSet.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYrSet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblYrSet.Location = New System.Drawing.Point(490, 21)
        Me.lblYrSet.Name = "lblYrSet"
        Me.lblYrSet.Size = New System.Drawing.Size(64, 17)
        Me.lblYrSet.TabIndex = 43
        Me.lblYrSet.Text = "Year Set:"
        Me.lblYrSet.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblVDatum
        '
        Me.lblVDatum.BackColor = System.Drawing.Color.Transparent
        Me.lblVDatum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVDatum.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVDatum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVDatum.Location = New System.Drawing.Point(292, 50)
        Me.lblVDatum.Name = "lblVDatum"
        Me.lblVDatum.Size = New System.Drawing.Size(105, 17)
        Me.lblVDatum.TabIndex = 36
        Me.lblVDatum.Text = "Vertical Datum:"
        Me.lblVDatum.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblOrigElev
        '
        Me.lblOrigElev.BackColor = System.Drawing.Color.Transparent
        Me.lblOrigElev.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOrigElev.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrigElev.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOrigElev.Location = New System.Drawing.Point(8, 50)
        Me.lblOrigElev.Name = "lblOrigElev"
        Me.lblOrigElev.Size = New System.Drawing.Size(81, 17)
        Me.lblOrigElev.TabIndex = 35
        Me.lblOrigElev.Text = "Elevation:"
        Me.lblOrigElev.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblOrigDesig
        '
        Me.lblOrigDesig.BackColor = System.Drawing.Color.Transparent
        Me.lblOrigDesig.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOrigDesig.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrigDesig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOrigDesig.Location = New System.Drawing.Point(136, 21)
        Me.lblOrigDesig.Name = "lblOrigDesig"
        Me.lblOrigDesig.Size = New System.Drawing.Size(81, 17)
        Me.lblOrigDesig.TabIndex = 33
        Me.lblOrigDesig.Text = "Designation:"
        Me.lblOrigDesig.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'gbxObs
        '
        Me.gbxObs.Controls.Add(Me.Label3)
        Me.gbxObs.Controls.Add(Me.Label1)
        Me.gbxObs.Controls.Add(Me.lblM1)
        Me.gbxObs.Controls.Add(Me.txtNewMkEl)
        Me.gbxObs.Controls.Add(Me.txtElevationDiff)
        Me.gbxObs.Controls.Add(Me.txtOrigEl)
        Me.gbxObs.Controls.Add(Me.txtNewMk)
        Me.gbxObs.Controls.Add(Me.Label2)
        Me.gbxObs.Controls.Add(Me.lblHeightDiff)
        Me.gbxObs.Controls.Add(Me.txtOrigMk)
        Me.gbxObs.Controls.Add(Me.lblOrigMk)
        Me.gbxObs.Location = New System.Drawing.Point(8, 450)
        Me.gbxObs.Name = "gbxObs"
        Me.gbxObs.Size = New System.Drawing.Size(617, 115)
        Me.gbxObs.TabIndex = 29
        Me.gbxObs.TabStop = False
        Me.gbxObs.Text = "Height Difference"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(568, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 17)
        Me.Label3.TabIndex = 59
        Me.Label3.Text = "M"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(568, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 17)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "M"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblM1
        '
        Me.lblM1.BackColor = System.Drawing.Color.Transparent
        Me.lblM1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblM1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblM1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblM1.Location = New System.Drawing.Point(567, 25)
        Me.lblM1.Name = "lblM1"
        Me.lblM1.Size = New System.Drawing.Size(29, 17)
        Me.lblM1.TabIndex = 57
        Me.lblM1.Text = "M"
        Me.lblM1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(25, 84)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 17)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "New Mark:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblHeightDiff
        '
        Me.lblHeightDiff.BackColor = System.Drawing.Color.Transparent
        Me.lblHeightDiff.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHeightDiff.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeightDiff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHeightDiff.Location = New System.Drawing.Point(307, 53)
        Me.lblHeightDiff.Name = "lblHeightDiff"
        Me.lblHeightDiff.Size = New System.Drawing.Size(110, 17)
        Me.lblHeightDiff.TabIndex = 41
        Me.lblHeightDiff.Text = "Height Difference:"
        Me.lblHeightDiff.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblOrigMk
        '
        Me.lblOrigMk.BackColor = System.Drawing.Color.Transparent
        Me.lblOrigMk.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOrigMk.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrigMk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOrigMk.Location = New System.Drawing.Point(6, 25)
        Me.lblOrigMk.Name = "lblOrigMk"
        Me.lblOrigMk.Size = New System.Drawing.Size(97, 17)
        Me.lblOrigMk.TabIndex = 39
        Me.lblOrigMk.Text = "Original Mark:"
        Me.lblOrigMk.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmRstGenInfo
        '
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(634, 624)
        Me.Controls.Add(Me.gbxObs)
        Me.Controls.Add(Me.fraProjTitle)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.fraLocation)
        Me.Controls.Add(Me.fraNewMark)
        Me.Controls.Add(Me.fraOriginal)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOkay)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRstGenInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Reset Leveling - General Information"
        Me.fraProjTitle.ResumeLayout(False)
        Me.fraProjTitle.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.fraLocation.ResumeLayout(False)
        Me.fraLocation.PerformLayout()
        Me.fraNewMark.ResumeLayout(False)
        Me.fraNewMark.PerformLayout()
        Me.fraOriginal.ResumeLayout(False)
        Me.fraOriginal.PerformLayout()
        Me.gbxObs.ResumeLayout(False)
        Me.gbxObs.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbxObs As System.Windows.Forms.GroupBox
    Public WithEvents lblOrigMk As System.Windows.Forms.Label
    Public WithEvents txtNewMkEl As System.Windows.Forms.TextBox
    Public WithEvents txtElevationDiff As System.Windows.Forms.TextBox
    Public WithEvents txtOrigEl As System.Windows.Forms.TextBox
    Public WithEvents txtNewMk As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblHeightDiff As System.Windows.Forms.Label
    Public WithEvents txtOrigMk As System.Windows.Forms.TextBox
    Public WithEvents lblIfAvailble As System.Windows.Forms.Label
    Public WithEvents txtOrigDesignation As System.Windows.Forms.TextBox
    Public WithEvents txtOrigPID As System.Windows.Forms.TextBox
    Public WithEvents lblPID As System.Windows.Forms.Label
    Public WithEvents txtNewMkDesig As System.Windows.Forms.TextBox
    Public WithEvents lblMeters As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblM1 As System.Windows.Forms.Label
    Public WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents DTP1 As DateTimePicker
    Public WithEvents cboVDatum As ComboBox
End Class
