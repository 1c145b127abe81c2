<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSunPos
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdNow = New System.Windows.Forms.Button()
        Me.txtGMTOffset = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOkay = New System.Windows.Forms.Button()
        Me.txtElev = New System.Windows.Forms.TextBox()
        Me.txtLon = New System.Windows.Forms.TextBox()
        Me.txtLat = New System.Windows.Forms.TextBox()
        Me.txtTime = New System.Windows.Forms.TextBox()
        Me.lblSun = New System.Windows.Forms.Label()
        Me.lblSunAz = New System.Windows.Forms.Label()
        Me.lblSunAlt = New System.Windows.Forms.Label()
        Me.lblMoon = New System.Windows.Forms.Label()
        Me.lblMoonAz = New System.Windows.Forms.Label()
        Me.lblMoonAlt = New System.Windows.Forms.Label()
        Me.lblBody = New System.Windows.Forms.Label()
        Me.lblTimeOffset = New System.Windows.Forms.Label()
        Me.lblAltitude = New System.Windows.Forms.Label()
        Me.lblAzimuth = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbltimeofobs = New System.Windows.Forms.Label()
        Me.lblSelDate = New System.Windows.Forms.Label()
        Me.DTP1 = New System.Windows.Forms.DateTimePicker()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.lblJulianDay = New System.Windows.Forms.Label()
        Me.lblJDay = New System.Windows.Forms.Label()
        Me.lblGPSCalLink = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdNow
        '
        Me.cmdNow.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNow.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNow.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNow.Location = New System.Drawing.Point(528, 199)
        Me.cmdNow.Name = "cmdNow"
        Me.cmdNow.Size = New System.Drawing.Size(57, 34)
        Me.cmdNow.TabIndex = 16
        Me.cmdNow.Text = "Now"
        Me.cmdNow.UseVisualStyleBackColor = False
        '
        'txtGMTOffset
        '
        Me.txtGMTOffset.AcceptsReturn = True
        Me.txtGMTOffset.BackColor = System.Drawing.SystemColors.Window
        Me.txtGMTOffset.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGMTOffset.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGMTOffset.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGMTOffset.Location = New System.Drawing.Point(368, 168)
        Me.txtGMTOffset.MaxLength = 0
        Me.txtGMTOffset.Name = "txtGMTOffset"
        Me.txtGMTOffset.Size = New System.Drawing.Size(25, 29)
        Me.txtGMTOffset.TabIndex = 14
        Me.txtGMTOffset.Text = "5"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(512, 392)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(105, 41)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOkay
        '
        Me.cmdOkay.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOkay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOkay.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOkay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOkay.Location = New System.Drawing.Point(512, 296)
        Me.cmdOkay.Name = "cmdOkay"
        Me.cmdOkay.Size = New System.Drawing.Size(105, 41)
        Me.cmdOkay.TabIndex = 4
        Me.cmdOkay.Text = "Compute"
        Me.cmdOkay.UseVisualStyleBackColor = False
        '
        'txtElev
        '
        Me.txtElev.AcceptsReturn = True
        Me.txtElev.BackColor = System.Drawing.SystemColors.Window
        Me.txtElev.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtElev.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtElev.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtElev.Location = New System.Drawing.Point(368, 304)
        Me.txtElev.MaxLength = 0
        Me.txtElev.Name = "txtElev"
        Me.txtElev.Size = New System.Drawing.Size(129, 29)
        Me.txtElev.TabIndex = 3
        '
        'txtLon
        '
        Me.txtLon.AcceptsReturn = True
        Me.txtLon.BackColor = System.Drawing.SystemColors.Window
        Me.txtLon.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLon.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLon.Location = New System.Drawing.Point(368, 272)
        Me.txtLon.MaxLength = 0
        Me.txtLon.Name = "txtLon"
        Me.txtLon.Size = New System.Drawing.Size(129, 29)
        Me.txtLon.TabIndex = 2
        '
        'txtLat
        '
        Me.txtLat.AcceptsReturn = True
        Me.txtLat.BackColor = System.Drawing.SystemColors.Window
        Me.txtLat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLat.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLat.Location = New System.Drawing.Point(368, 240)
        Me.txtLat.MaxLength = 0
        Me.txtLat.Name = "txtLat"
        Me.txtLat.Size = New System.Drawing.Size(129, 29)
        Me.txtLat.TabIndex = 1
        '
        'txtTime
        '
        Me.txtTime.AcceptsReturn = True
        Me.txtTime.BackColor = System.Drawing.SystemColors.Window
        Me.txtTime.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTime.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTime.Location = New System.Drawing.Point(368, 208)
        Me.txtTime.MaxLength = 0
        Me.txtTime.Name = "txtTime"
        Me.txtTime.Size = New System.Drawing.Size(129, 29)
        Me.txtTime.TabIndex = 0
        '
        'lblSun
        '
        Me.lblSun.BackColor = System.Drawing.Color.Transparent
        Me.lblSun.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSun.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSun.Location = New System.Drawing.Point(40, 376)
        Me.lblSun.Name = "lblSun"
        Me.lblSun.Size = New System.Drawing.Size(57, 25)
        Me.lblSun.TabIndex = 15
        Me.lblSun.Text = "Sun"
        '
        'lblSunAz
        '
        Me.lblSunAz.BackColor = System.Drawing.Color.Transparent
        Me.lblSunAz.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSunAz.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSunAz.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSunAz.Location = New System.Drawing.Point(160, 376)
        Me.lblSunAz.Name = "lblSunAz"
        Me.lblSunAz.Size = New System.Drawing.Size(113, 25)
        Me.lblSunAz.TabIndex = 22
        Me.lblSunAz.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSunAlt
        '
        Me.lblSunAlt.BackColor = System.Drawing.Color.Transparent
        Me.lblSunAlt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSunAlt.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSunAlt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSunAlt.Location = New System.Drawing.Point(352, 376)
        Me.lblSunAlt.Name = "lblSunAlt"
        Me.lblSunAlt.Size = New System.Drawing.Size(113, 25)
        Me.lblSunAlt.TabIndex = 21
        Me.lblSunAlt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMoon
        '
        Me.lblMoon.BackColor = System.Drawing.Color.Transparent
        Me.lblMoon.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMoon.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMoon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMoon.Location = New System.Drawing.Point(32, 408)
        Me.lblMoon.Name = "lblMoon"
        Me.lblMoon.Size = New System.Drawing.Size(57, 25)
        Me.lblMoon.TabIndex = 20
        Me.lblMoon.Text = "Moon"
        '
        'lblMoonAz
        '
        Me.lblMoonAz.BackColor = System.Drawing.Color.Transparent
        Me.lblMoonAz.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMoonAz.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMoonAz.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMoonAz.Location = New System.Drawing.Point(160, 408)
        Me.lblMoonAz.Name = "lblMoonAz"
        Me.lblMoonAz.Size = New System.Drawing.Size(113, 25)
        Me.lblMoonAz.TabIndex = 19
        Me.lblMoonAz.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMoonAlt
        '
        Me.lblMoonAlt.BackColor = System.Drawing.Color.Transparent
        Me.lblMoonAlt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMoonAlt.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMoonAlt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMoonAlt.Location = New System.Drawing.Point(352, 408)
        Me.lblMoonAlt.Name = "lblMoonAlt"
        Me.lblMoonAlt.Size = New System.Drawing.Size(113, 25)
        Me.lblMoonAlt.TabIndex = 18
        Me.lblMoonAlt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBody
        '
        Me.lblBody.BackColor = System.Drawing.Color.Transparent
        Me.lblBody.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBody.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBody.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBody.Location = New System.Drawing.Point(40, 344)
        Me.lblBody.Name = "lblBody"
        Me.lblBody.Size = New System.Drawing.Size(57, 25)
        Me.lblBody.TabIndex = 17
        Me.lblBody.Text = "Body"
        '
        'lblTimeOffset
        '
        Me.lblTimeOffset.BackColor = System.Drawing.Color.Transparent
        Me.lblTimeOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTimeOffset.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeOffset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTimeOffset.Location = New System.Drawing.Point(136, 168)
        Me.lblTimeOffset.Name = "lblTimeOffset"
        Me.lblTimeOffset.Size = New System.Drawing.Size(225, 25)
        Me.lblTimeOffset.TabIndex = 13
        Me.lblTimeOffset.Text = "GMT - Local (Hours):"
        Me.lblTimeOffset.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAltitude
        '
        Me.lblAltitude.BackColor = System.Drawing.Color.Transparent
        Me.lblAltitude.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAltitude.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltitude.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAltitude.Location = New System.Drawing.Point(368, 344)
        Me.lblAltitude.Name = "lblAltitude"
        Me.lblAltitude.Size = New System.Drawing.Size(97, 25)
        Me.lblAltitude.TabIndex = 12
        Me.lblAltitude.Text = "Altitude"
        '
        'lblAzimuth
        '
        Me.lblAzimuth.BackColor = System.Drawing.Color.Transparent
        Me.lblAzimuth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAzimuth.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAzimuth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAzimuth.Location = New System.Drawing.Point(184, 344)
        Me.lblAzimuth.Name = "lblAzimuth"
        Me.lblAzimuth.Size = New System.Drawing.Size(89, 25)
        Me.lblAzimuth.TabIndex = 11
        Me.lblAzimuth.Text = "Azimuth"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(8, 304)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(353, 25)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Enter Elevation (Meters):"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(24, 272)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(337, 25)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Enter Longitude (DDD-MM-SS):"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 240)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(353, 25)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Enter Latitude (DD-MM-SS):"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lbltimeofobs
        '
        Me.lbltimeofobs.BackColor = System.Drawing.Color.Transparent
        Me.lbltimeofobs.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltimeofobs.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltimeofobs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbltimeofobs.Location = New System.Drawing.Point(8, 208)
        Me.lbltimeofobs.Name = "lbltimeofobs"
        Me.lbltimeofobs.Size = New System.Drawing.Size(353, 25)
        Me.lbltimeofobs.TabIndex = 7
        Me.lbltimeofobs.Text = "Enter Local Time (HH:MM:00):"
        Me.lbltimeofobs.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSelDate
        '
        Me.lblSelDate.BackColor = System.Drawing.Color.Transparent
        Me.lblSelDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSelDate.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelDate.Location = New System.Drawing.Point(24, 72)
        Me.lblSelDate.Name = "lblSelDate"
        Me.lblSelDate.Size = New System.Drawing.Size(289, 25)
        Me.lblSelDate.TabIndex = 6
        Me.lblSelDate.Text = "Pick date of observation:"
        Me.lblSelDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DTP1
        '
        Me.DTP1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTP1.Location = New System.Drawing.Point(384, 62)
        Me.DTP1.Name = "DTP1"
        Me.DTP1.Size = New System.Drawing.Size(158, 29)
        Me.DTP1.TabIndex = 23
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnPrint.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnPrint.Location = New System.Drawing.Point(512, 344)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(105, 41)
        Me.btnPrint.TabIndex = 24
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'lblJulianDay
        '
        Me.lblJulianDay.BackColor = System.Drawing.Color.Transparent
        Me.lblJulianDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblJulianDay.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJulianDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblJulianDay.Location = New System.Drawing.Point(232, 136)
        Me.lblJulianDay.Name = "lblJulianDay"
        Me.lblJulianDay.Size = New System.Drawing.Size(129, 25)
        Me.lblJulianDay.TabIndex = 25
        Me.lblJulianDay.Text = "Julian day:"
        Me.lblJulianDay.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblJDay
        '
        Me.lblJDay.BackColor = System.Drawing.Color.Transparent
        Me.lblJDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblJDay.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblJDay.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJDay.Location = New System.Drawing.Point(368, 136)
        Me.lblJDay.Name = "lblJDay"
        Me.lblJDay.Size = New System.Drawing.Size(128, 25)
        Me.lblJDay.TabIndex = 26
        Me.lblJDay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGPSCalLink
        '
        Me.lblGPSCalLink.BackColor = System.Drawing.Color.Transparent
        Me.lblGPSCalLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGPSCalLink.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGPSCalLink.ForeColor = System.Drawing.Color.Blue
        Me.lblGPSCalLink.Location = New System.Drawing.Point(245, 20)
        Me.lblGPSCalLink.Name = "lblGPSCalLink"
        Me.lblGPSCalLink.Size = New System.Drawing.Size(137, 25)
        Me.lblGPSCalLink.TabIndex = 27
        Me.lblGPSCalLink.Text = "GPS Calendar"
        Me.lblGPSCalLink.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmSunPos
        '
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.ClientSize = New System.Drawing.Size(624, 442)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblGPSCalLink)
        Me.Controls.Add(Me.lblJDay)
        Me.Controls.Add(Me.lblJulianDay)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.DTP1)
        Me.Controls.Add(Me.cmdNow)
        Me.Controls.Add(Me.txtGMTOffset)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOkay)
        Me.Controls.Add(Me.txtElev)
        Me.Controls.Add(Me.txtLon)
        Me.Controls.Add(Me.txtLat)
        Me.Controls.Add(Me.txtTime)
        Me.Controls.Add(Me.lblSun)
        Me.Controls.Add(Me.lblSunAz)
        Me.Controls.Add(Me.lblSunAlt)
        Me.Controls.Add(Me.lblMoon)
        Me.Controls.Add(Me.lblMoonAz)
        Me.Controls.Add(Me.lblMoonAlt)
        Me.Controls.Add(Me.lblBody)
        Me.Controls.Add(Me.lblTimeOffset)
        Me.Controls.Add(Me.lblAltitude)
        Me.Controls.Add(Me.lblAzimuth)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbltimeofobs)
        Me.Controls.Add(Me.lblSelDate)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frmSunPos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Compute Position of the Sun and Moon"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdNow As System.Windows.Forms.Button
    Public WithEvents txtGMTOffset As System.Windows.Forms.TextBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOkay As System.Windows.Forms.Button
    Public WithEvents txtElev As System.Windows.Forms.TextBox
    Public WithEvents txtLon As System.Windows.Forms.TextBox
    Public WithEvents txtLat As System.Windows.Forms.TextBox
    Public WithEvents txtTime As System.Windows.Forms.TextBox
    Public WithEvents lblSun As System.Windows.Forms.Label
    Public WithEvents lblSunAz As System.Windows.Forms.Label
    Public WithEvents lblSunAlt As System.Windows.Forms.Label
    Public WithEvents lblMoon As System.Windows.Forms.Label
    Public WithEvents lblMoonAz As System.Windows.Forms.Label
    Public WithEvents lblMoonAlt As System.Windows.Forms.Label
    Public WithEvents lblBody As System.Windows.Forms.Label
    Public WithEvents lblTimeOffset As System.Windows.Forms.Label
    Public WithEvents lblAltitude As System.Windows.Forms.Label
    Public WithEvents lblAzimuth As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lbltimeofobs As System.Windows.Forms.Label
    Public WithEvents lblSelDate As System.Windows.Forms.Label
    Friend WithEvents DTP1 As DateTimePicker
    Public WithEvents btnPrint As Button
    Public WithEvents lblJulianDay As Label
    Public WithEvents lblJDay As Label
    Public WithEvents lblGPSCalLink As Label
End Class
