<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTimeZoneInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtPCTime = New System.Windows.Forms.TextBox()
        Me.lblPCTime = New System.Windows.Forms.Label()
        Me.lblUTC = New System.Windows.Forms.Label()
        Me.txtUTCTime = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblPCTimeZone = New System.Windows.Forms.Label()
        Me.txtPCTimeZone = New System.Windows.Forms.TextBox()
        Me.lblTimeZoneLetter = New System.Windows.Forms.Label()
        Me.txtTimeZoneLetter = New System.Windows.Forms.TextBox()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.DTP = New System.Windows.Forms.DateTimePicker()
        Me.lblZone = New System.Windows.Forms.Label()
        Me.txtTZName = New System.Windows.Forms.TextBox()
        Me.lblTZLetter = New System.Windows.Forms.Label()
        Me.txtTZLetter = New System.Windows.Forms.TextBox()
        Me.cboCountry = New System.Windows.Forms.ComboBox()
        Me.lblCountry = New System.Windows.Forms.Label()
        Me.lblState = New System.Windows.Forms.Label()
        Me.cboState = New System.Windows.Forms.ComboBox()
        Me.lblCounty = New System.Windows.Forms.Label()
        Me.cboCounty = New System.Windows.Forms.ComboBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnViewTZones = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtPCTime
        '
        Me.txtPCTime.Location = New System.Drawing.Point(288, 16)
        Me.txtPCTime.Name = "txtPCTime"
        Me.txtPCTime.Size = New System.Drawing.Size(101, 26)
        Me.txtPCTime.TabIndex = 0
        '
        'lblPCTime
        '
        Me.lblPCTime.AutoSize = True
        Me.lblPCTime.Location = New System.Drawing.Point(216, 24)
        Me.lblPCTime.Name = "lblPCTime"
        Me.lblPCTime.Size = New System.Drawing.Size(68, 20)
        Me.lblPCTime.TabIndex = 1
        Me.lblPCTime.Text = "PC Time"
        '
        'lblUTC
        '
        Me.lblUTC.AutoSize = True
        Me.lblUTC.Location = New System.Drawing.Point(8, 24)
        Me.lblUTC.Name = "lblUTC"
        Me.lblUTC.Size = New System.Drawing.Size(41, 20)
        Me.lblUTC.TabIndex = 3
        Me.lblUTC.Text = "UTC"
        '
        'txtUTCTime
        '
        Me.txtUTCTime.Location = New System.Drawing.Point(56, 16)
        Me.txtUTCTime.Name = "txtUTCTime"
        Me.txtUTCTime.Size = New System.Drawing.Size(101, 26)
        Me.txtUTCTime.TabIndex = 1
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'lblPCTimeZone
        '
        Me.lblPCTimeZone.AutoSize = True
        Me.lblPCTimeZone.Location = New System.Drawing.Point(8, 64)
        Me.lblPCTimeZone.Name = "lblPCTimeZone"
        Me.lblPCTimeZone.Size = New System.Drawing.Size(109, 20)
        Me.lblPCTimeZone.TabIndex = 5
        Me.lblPCTimeZone.Text = "PC Time Zone"
        '
        'txtPCTimeZone
        '
        Me.txtPCTimeZone.Location = New System.Drawing.Point(128, 56)
        Me.txtPCTimeZone.Name = "txtPCTimeZone"
        Me.txtPCTimeZone.Size = New System.Drawing.Size(480, 26)
        Me.txtPCTimeZone.TabIndex = 4
        '
        'lblTimeZoneLetter
        '
        Me.lblTimeZoneLetter.AutoSize = True
        Me.lblTimeZoneLetter.Location = New System.Drawing.Point(440, 24)
        Me.lblTimeZoneLetter.Name = "lblTimeZoneLetter"
        Me.lblTimeZoneLetter.Size = New System.Drawing.Size(130, 20)
        Me.lblTimeZoneLetter.TabIndex = 7
        Me.lblTimeZoneLetter.Text = "Time Zone Letter"
        '
        'txtTimeZoneLetter
        '
        Me.txtTimeZoneLetter.Location = New System.Drawing.Point(576, 16)
        Me.txtTimeZoneLetter.Name = "txtTimeZoneLetter"
        Me.txtTimeZoneLetter.Size = New System.Drawing.Size(33, 26)
        Me.txtTimeZoneLetter.TabIndex = 6
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(624, 442)
        Me.ShapeContainer1.TabIndex = 8
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 18
        Me.LineShape1.X2 = 598
        Me.LineShape1.Y1 = 113
        Me.LineShape1.Y2 = 113
        '
        'DTP
        '
        Me.DTP.Format = System.Windows.Forms.DateTimePickerFormat.[Custom]
        Me.DTP.Location = New System.Drawing.Point(80, 128)
        Me.DTP.Name = "DTP"
        Me.DTP.Size = New System.Drawing.Size(121, 26)
        Me.DTP.TabIndex = 9
        '
        'lblZone
        '
        Me.lblZone.AutoSize = True
        Me.lblZone.Location = New System.Drawing.Point(296, 280)
        Me.lblZone.Name = "lblZone"
        Me.lblZone.Size = New System.Drawing.Size(46, 20)
        Me.lblZone.TabIndex = 11
        Me.lblZone.Text = "Zone"
        '
        'txtTZName
        '
        Me.txtTZName.Location = New System.Drawing.Point(360, 272)
        Me.txtTZName.Name = "txtTZName"
        Me.txtTZName.Size = New System.Drawing.Size(248, 26)
        Me.txtTZName.TabIndex = 10
        '
        'lblTZLetter
        '
        Me.lblTZLetter.AutoSize = True
        Me.lblTZLetter.Location = New System.Drawing.Point(328, 328)
        Me.lblTZLetter.Name = "lblTZLetter"
        Me.lblTZLetter.Size = New System.Drawing.Size(130, 20)
        Me.lblTZLetter.TabIndex = 13
        Me.lblTZLetter.Text = "Time Zone Letter"
        '
        'txtTZLetter
        '
        Me.txtTZLetter.Location = New System.Drawing.Point(472, 320)
        Me.txtTZLetter.Name = "txtTZLetter"
        Me.txtTZLetter.Size = New System.Drawing.Size(33, 26)
        Me.txtTZLetter.TabIndex = 12
        '
        'cboCountry
        '
        Me.cboCountry.FormattingEnabled = True
        Me.cboCountry.Location = New System.Drawing.Point(360, 128)
        Me.cboCountry.Name = "cboCountry"
        Me.cboCountry.Size = New System.Drawing.Size(248, 28)
        Me.cboCountry.TabIndex = 14
        '
        'lblCountry
        '
        Me.lblCountry.AutoSize = True
        Me.lblCountry.Location = New System.Drawing.Point(284, 133)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(64, 20)
        Me.lblCountry.TabIndex = 15
        Me.lblCountry.Text = "Country"
        '
        'lblState
        '
        Me.lblState.AutoSize = True
        Me.lblState.Location = New System.Drawing.Point(296, 184)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(48, 20)
        Me.lblState.TabIndex = 17
        Me.lblState.Text = "State"
        '
        'cboState
        '
        Me.cboState.FormattingEnabled = True
        Me.cboState.Location = New System.Drawing.Point(360, 176)
        Me.cboState.Name = "cboState"
        Me.cboState.Size = New System.Drawing.Size(248, 28)
        Me.cboState.TabIndex = 16
        '
        'lblCounty
        '
        Me.lblCounty.AutoSize = True
        Me.lblCounty.Location = New System.Drawing.Point(288, 232)
        Me.lblCounty.Name = "lblCounty"
        Me.lblCounty.Size = New System.Drawing.Size(59, 20)
        Me.lblCounty.TabIndex = 19
        Me.lblCounty.Text = "County"
        '
        'cboCounty
        '
        Me.cboCounty.FormattingEnabled = True
        Me.cboCounty.Location = New System.Drawing.Point(360, 224)
        Me.cboCounty.Name = "cboCounty"
        Me.cboCounty.Size = New System.Drawing.Size(248, 28)
        Me.cboCounty.TabIndex = 18
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(272, 400)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 28)
        Me.btnExit.TabIndex = 20
        Me.btnExit.Text = "E&xit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnViewTZones
        '
        Me.btnViewTZones.Location = New System.Drawing.Point(360, 360)
        Me.btnViewTZones.Name = "btnViewTZones"
        Me.btnViewTZones.Size = New System.Drawing.Size(248, 28)
        Me.btnViewTZones.TabIndex = 21
        Me.btnViewTZones.Text = "View Time Zone Info"
        Me.btnViewTZones.UseVisualStyleBackColor = False
        '
        'frmTimeZoneInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(624, 442)
        Me.Controls.Add(Me.btnViewTZones)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.lblCounty)
        Me.Controls.Add(Me.cboCounty)
        Me.Controls.Add(Me.lblState)
        Me.Controls.Add(Me.cboState)
        Me.Controls.Add(Me.lblCountry)
        Me.Controls.Add(Me.cboCountry)
        Me.Controls.Add(Me.lblTZLetter)
        Me.Controls.Add(Me.txtTZLetter)
        Me.Controls.Add(Me.lblZone)
        Me.Controls.Add(Me.txtTZName)
        Me.Controls.Add(Me.DTP)
        Me.Controls.Add(Me.lblTimeZoneLetter)
        Me.Controls.Add(Me.txtTimeZoneLetter)
        Me.Controls.Add(Me.lblPCTimeZone)
        Me.Controls.Add(Me.txtPCTimeZone)
        Me.Controls.Add(Me.lblUTC)
        Me.Controls.Add(Me.txtUTCTime)
        Me.Controls.Add(Me.lblPCTime)
        Me.Controls.Add(Me.txtPCTime)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmTimeZoneInfo"
        Me.Text = "Time Zone Information"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPCTime As System.Windows.Forms.TextBox
    Friend WithEvents lblPCTime As System.Windows.Forms.Label
    Friend WithEvents lblUTC As System.Windows.Forms.Label
    Friend WithEvents txtUTCTime As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblPCTimeZone As System.Windows.Forms.Label
    Friend WithEvents txtPCTimeZone As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeZoneLetter As System.Windows.Forms.Label
    Friend WithEvents txtTimeZoneLetter As System.Windows.Forms.TextBox
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents DTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblZone As System.Windows.Forms.Label
    Friend WithEvents txtTZName As System.Windows.Forms.TextBox
    Friend WithEvents lblTZLetter As System.Windows.Forms.Label
    Friend WithEvents txtTZLetter As System.Windows.Forms.TextBox
    Friend WithEvents cboCountry As System.Windows.Forms.ComboBox
    Friend WithEvents lblCountry As System.Windows.Forms.Label
    Friend WithEvents lblState As System.Windows.Forms.Label
    Friend WithEvents cboState As System.Windows.Forms.ComboBox
    Friend WithEvents lblCounty As System.Windows.Forms.Label
    Friend WithEvents cboCounty As System.Windows.Forms.ComboBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnViewTZones As System.Windows.Forms.Button
End Class
