<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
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
        Me.cboSupportFilePath = New System.Windows.Forms.ComboBox()
        Me.lblSupportFilePath = New System.Windows.Forms.Label()
        Me.cboHelpFilePath = New System.Windows.Forms.ComboBox()
        Me.lblHelpFilePath = New System.Windows.Forms.Label()
        Me.cboEllipsoid = New System.Windows.Forms.ComboBox()
        Me.lblEllipsoid = New System.Windows.Forms.Label()
        Me.cboE2 = New System.Windows.Forms.ComboBox()
        Me.lblE2 = New System.Windows.Forms.Label()
        Me.cboZone1 = New System.Windows.Forms.ComboBox()
        Me.lblZone1 = New System.Windows.Forms.Label()
        Me.cboZone2 = New System.Windows.Forms.ComboBox()
        Me.lblZone2 = New System.Windows.Forms.Label()
        Me.cboZone3 = New System.Windows.Forms.ComboBox()
        Me.lblZone3 = New System.Windows.Forms.Label()
        Me.cboZone4 = New System.Windows.Forms.ComboBox()
        Me.lblZone4 = New System.Windows.Forms.Label()
        Me.cboZone5 = New System.Windows.Forms.ComboBox()
        Me.lblZone5 = New System.Windows.Forms.Label()
        Me.cboCountry = New System.Windows.Forms.ComboBox()
        Me.lblCountry = New System.Windows.Forms.Label()
        Me.cboState = New System.Windows.Forms.ComboBox()
        Me.lblState = New System.Windows.Forms.Label()
        Me.cboGroup = New System.Windows.Forms.ComboBox()
        Me.lblGroup = New System.Windows.Forms.Label()
        Me.cboAgency = New System.Windows.Forms.ComboBox()
        Me.lblAgency = New System.Windows.Forms.Label()
        Me.cboCOP = New System.Windows.Forms.ComboBox()
        Me.lblCOP = New System.Windows.Forms.Label()
        Me.cboDistUnits = New System.Windows.Forms.ComboBox()
        Me.lblDistUnits = New System.Windows.Forms.Label()
        Me.cboHemi1 = New System.Windows.Forms.ComboBox()
        Me.lblHemi1 = New System.Windows.Forms.Label()
        Me.cboHemi2 = New System.Windows.Forms.ComboBox()
        Me.lblHemi2 = New System.Windows.Forms.Label()
        Me.cboHorzDatum = New System.Windows.Forms.ComboBox()
        Me.lblHorzDatum = New System.Windows.Forms.Label()
        Me.cboVertDatum = New System.Windows.Forms.ComboBox()
        Me.lblVertDatum = New System.Windows.Forms.Label()
        Me.cboNewMkCat = New System.Windows.Forms.ComboBox()
        Me.lblNewMkCat = New System.Windows.Forms.Label()
        Me.cboNewMkType = New System.Windows.Forms.ComboBox()
        Me.lblNewMkType = New System.Windows.Forms.Label()
        Me.cboNewMkMag = New System.Windows.Forms.ComboBox()
        Me.lblNewMkMag = New System.Windows.Forms.Label()
        Me.cboNewMkSet = New System.Windows.Forms.ComboBox()
        Me.lblNewMkSet = New System.Windows.Forms.Label()
        Me.cboNewMkStab = New System.Windows.Forms.ComboBox()
        Me.lblNewMkStab = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblSupportFilePath
        '
        Me.lblSupportFilePath.AutoSize = True
        Me.lblSupportFilePath.Location = New System.Drawing.Point(12, 15)
        Me.lblSupportFilePath.Name = "lblSupportFilePath"
        Me.lblSupportFilePath.TabIndex = 0
        Me.lblSupportFilePath.Text = "Support File Path"
        '
        'cboSupportFilePath
        '
        Me.cboSupportFilePath.Location = New System.Drawing.Point(140, 12)
        Me.cboSupportFilePath.Name = "cboSupportFilePath"
        Me.cboSupportFilePath.Size = New System.Drawing.Size(460, 21)
        Me.cboSupportFilePath.TabIndex = 1
        '
        'lblHelpFilePath
        '
        Me.lblHelpFilePath.AutoSize = True
        Me.lblHelpFilePath.Location = New System.Drawing.Point(12, 42)
        Me.lblHelpFilePath.Name = "lblHelpFilePath"
        Me.lblHelpFilePath.TabIndex = 2
        Me.lblHelpFilePath.Text = "Help File"
        '
        'cboHelpFilePath
        '
        Me.cboHelpFilePath.Location = New System.Drawing.Point(140, 39)
        Me.cboHelpFilePath.Name = "cboHelpFilePath"
        Me.cboHelpFilePath.Size = New System.Drawing.Size(460, 21)
        Me.cboHelpFilePath.TabIndex = 3
        '
        'lblEllipsoid
        '
        Me.lblEllipsoid.AutoSize = True
        Me.lblEllipsoid.Location = New System.Drawing.Point(12, 69)
        Me.lblEllipsoid.Name = "lblEllipsoid"
        Me.lblEllipsoid.TabIndex = 4
        Me.lblEllipsoid.Text = "Ellipsoid a"
        '
        'cboEllipsoid
        '
        Me.cboEllipsoid.Location = New System.Drawing.Point(140, 66)
        Me.cboEllipsoid.Name = "cboEllipsoid"
        Me.cboEllipsoid.Size = New System.Drawing.Size(160, 21)
        Me.cboEllipsoid.TabIndex = 5
        '
        'lblE2
        '
        Me.lblE2.AutoSize = True
        Me.lblE2.Location = New System.Drawing.Point(12, 96)
        Me.lblE2.Name = "lblE2"
        Me.lblE2.TabIndex = 6
        Me.lblE2.Text = "Ellipsoid e2"
        '
        'cboE2
        '
        Me.cboE2.Location = New System.Drawing.Point(140, 93)
        Me.cboE2.Name = "cboE2"
        Me.cboE2.Size = New System.Drawing.Size(160, 21)
        Me.cboE2.TabIndex = 7
        '
        'lblZone1
        '
        Me.lblZone1.AutoSize = True
        Me.lblZone1.Location = New System.Drawing.Point(12, 123)
        Me.lblZone1.Name = "lblZone1"
        Me.lblZone1.TabIndex = 8
        Me.lblZone1.Text = "SPC Zone 1"
        '
        'cboZone1
        '
        Me.cboZone1.Location = New System.Drawing.Point(140, 120)
        Me.cboZone1.Name = "cboZone1"
        Me.cboZone1.Size = New System.Drawing.Size(160, 21)
        Me.cboZone1.TabIndex = 9
        '
        'lblZone2
        '
        Me.lblZone2.AutoSize = True
        Me.lblZone2.Location = New System.Drawing.Point(12, 150)
        Me.lblZone2.Name = "lblZone2"
        Me.lblZone2.TabIndex = 10
        Me.lblZone2.Text = "SPC Zone 2"
        '
        'cboZone2
        '
        Me.cboZone2.Location = New System.Drawing.Point(140, 147)
        Me.cboZone2.Name = "cboZone2"
        Me.cboZone2.Size = New System.Drawing.Size(160, 21)
        Me.cboZone2.TabIndex = 11
        '
        'lblZone3
        '
        Me.lblZone3.AutoSize = True
        Me.lblZone3.Location = New System.Drawing.Point(12, 177)
        Me.lblZone3.Name = "lblZone3"
        Me.lblZone3.TabIndex = 12
        Me.lblZone3.Text = "SPC Zone 3"
        '
        'cboZone3
        '
        Me.cboZone3.Location = New System.Drawing.Point(140, 174)
        Me.cboZone3.Name = "cboZone3"
        Me.cboZone3.Size = New System.Drawing.Size(160, 21)
        Me.cboZone3.TabIndex = 13
        '
        'lblZone4
        '
        Me.lblZone4.AutoSize = True
        Me.lblZone4.Location = New System.Drawing.Point(12, 204)
        Me.lblZone4.Name = "lblZone4"
        Me.lblZone4.TabIndex = 14
        Me.lblZone4.Text = "SPC Zone 4"
        '
        'cboZone4
        '
        Me.cboZone4.Location = New System.Drawing.Point(140, 201)
        Me.cboZone4.Name = "cboZone4"
        Me.cboZone4.Size = New System.Drawing.Size(160, 21)
        Me.cboZone4.TabIndex = 15
        '
        'lblZone5
        '
        Me.lblZone5.AutoSize = True
        Me.lblZone5.Location = New System.Drawing.Point(12, 231)
        Me.lblZone5.Name = "lblZone5"
        Me.lblZone5.TabIndex = 16
        Me.lblZone5.Text = "SPC Zone 5"
        '
        'cboZone5
        '
        Me.cboZone5.Location = New System.Drawing.Point(140, 228)
        Me.cboZone5.Name = "cboZone5"
        Me.cboZone5.Size = New System.Drawing.Size(160, 21)
        Me.cboZone5.TabIndex = 17
        '
        'lblCountry
        '
        Me.lblCountry.AutoSize = True
        Me.lblCountry.Location = New System.Drawing.Point(12, 258)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.TabIndex = 18
        Me.lblCountry.Text = "Country"
        '
        'cboCountry
        '
        Me.cboCountry.Location = New System.Drawing.Point(140, 255)
        Me.cboCountry.Name = "cboCountry"
        Me.cboCountry.Size = New System.Drawing.Size(160, 21)
        Me.cboCountry.TabIndex = 19
        '
        'lblState
        '
        Me.lblState.AutoSize = True
        Me.lblState.Location = New System.Drawing.Point(12, 285)
        Me.lblState.Name = "lblState"
        Me.lblState.TabIndex = 20
        Me.lblState.Text = "State"
        '
        'cboState
        '
        Me.cboState.Location = New System.Drawing.Point(140, 282)
        Me.cboState.Name = "cboState"
        Me.cboState.Size = New System.Drawing.Size(160, 21)
        Me.cboState.TabIndex = 21
        '
        'lblGroup
        '
        Me.lblGroup.AutoSize = True
        Me.lblGroup.Location = New System.Drawing.Point(12, 312)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.TabIndex = 22
        Me.lblGroup.Text = "Group"
        '
        'cboGroup
        '
        Me.cboGroup.Location = New System.Drawing.Point(140, 309)
        Me.cboGroup.Name = "cboGroup"
        Me.cboGroup.Size = New System.Drawing.Size(160, 21)
        Me.cboGroup.TabIndex = 23
        '
        'lblAgency
        '
        Me.lblAgency.AutoSize = True
        Me.lblAgency.Location = New System.Drawing.Point(12, 339)
        Me.lblAgency.Name = "lblAgency"
        Me.lblAgency.TabIndex = 24
        Me.lblAgency.Text = "Agency"
        '
        'cboAgency
        '
        Me.cboAgency.Location = New System.Drawing.Point(140, 336)
        Me.cboAgency.Name = "cboAgency"
        Me.cboAgency.Size = New System.Drawing.Size(160, 21)
        Me.cboAgency.TabIndex = 25
        '
        'lblCOP
        '
        Me.lblCOP.AutoSize = True
        Me.lblCOP.Location = New System.Drawing.Point(316, 69)
        Me.lblCOP.Name = "lblCOP"
        Me.lblCOP.TabIndex = 26
        Me.lblCOP.Text = "COP"
        '
        'cboCOP
        '
        Me.cboCOP.Location = New System.Drawing.Point(440, 66)
        Me.cboCOP.Name = "cboCOP"
        Me.cboCOP.Size = New System.Drawing.Size(160, 21)
        Me.cboCOP.TabIndex = 27
        '
        'lblDistUnits
        '
        Me.lblDistUnits.AutoSize = True
        Me.lblDistUnits.Location = New System.Drawing.Point(316, 96)
        Me.lblDistUnits.Name = "lblDistUnits"
        Me.lblDistUnits.TabIndex = 28
        Me.lblDistUnits.Text = "Distance Units"
        '
        'cboDistUnits
        '
        Me.cboDistUnits.Location = New System.Drawing.Point(440, 93)
        Me.cboDistUnits.Name = "cboDistUnits"
        Me.cboDistUnits.Size = New System.Drawing.Size(160, 21)
        Me.cboDistUnits.TabIndex = 29
        '
        'lblHemi1
        '
        Me.lblHemi1.AutoSize = True
        Me.lblHemi1.Location = New System.Drawing.Point(316, 123)
        Me.lblHemi1.Name = "lblHemi1"
        Me.lblHemi1.TabIndex = 30
        Me.lblHemi1.Text = "Lat Hemisphere"
        '
        'cboHemi1
        '
        Me.cboHemi1.Location = New System.Drawing.Point(440, 120)
        Me.cboHemi1.Name = "cboHemi1"
        Me.cboHemi1.Size = New System.Drawing.Size(160, 21)
        Me.cboHemi1.TabIndex = 31
        '
        'lblHemi2
        '
        Me.lblHemi2.AutoSize = True
        Me.lblHemi2.Location = New System.Drawing.Point(316, 150)
        Me.lblHemi2.Name = "lblHemi2"
        Me.lblHemi2.TabIndex = 32
        Me.lblHemi2.Text = "Lon Hemisphere"
        '
        'cboHemi2
        '
        Me.cboHemi2.Location = New System.Drawing.Point(440, 147)
        Me.cboHemi2.Name = "cboHemi2"
        Me.cboHemi2.Size = New System.Drawing.Size(160, 21)
        Me.cboHemi2.TabIndex = 33
        '
        'lblHorzDatum
        '
        Me.lblHorzDatum.AutoSize = True
        Me.lblHorzDatum.Location = New System.Drawing.Point(316, 177)
        Me.lblHorzDatum.Name = "lblHorzDatum"
        Me.lblHorzDatum.TabIndex = 34
        Me.lblHorzDatum.Text = "Horizontal Datum"
        '
        'cboHorzDatum
        '
        Me.cboHorzDatum.Location = New System.Drawing.Point(440, 174)
        Me.cboHorzDatum.Name = "cboHorzDatum"
        Me.cboHorzDatum.Size = New System.Drawing.Size(160, 21)
        Me.cboHorzDatum.TabIndex = 35
        '
        'lblVertDatum
        '
        Me.lblVertDatum.AutoSize = True
        Me.lblVertDatum.Location = New System.Drawing.Point(316, 204)
        Me.lblVertDatum.Name = "lblVertDatum"
        Me.lblVertDatum.TabIndex = 36
        Me.lblVertDatum.Text = "Vertical Datum"
        '
        'cboVertDatum
        '
        Me.cboVertDatum.Location = New System.Drawing.Point(440, 201)
        Me.cboVertDatum.Name = "cboVertDatum"
        Me.cboVertDatum.Size = New System.Drawing.Size(160, 21)
        Me.cboVertDatum.TabIndex = 37
        '
        'lblNewMkCat
        '
        Me.lblNewMkCat.AutoSize = True
        Me.lblNewMkCat.Location = New System.Drawing.Point(316, 231)
        Me.lblNewMkCat.Name = "lblNewMkCat"
        Me.lblNewMkCat.TabIndex = 38
        Me.lblNewMkCat.Text = "New Mark Category"
        '
        'cboNewMkCat
        '
        Me.cboNewMkCat.Location = New System.Drawing.Point(440, 228)
        Me.cboNewMkCat.Name = "cboNewMkCat"
        Me.cboNewMkCat.Size = New System.Drawing.Size(160, 21)
        Me.cboNewMkCat.TabIndex = 39
        '
        'lblNewMkType
        '
        Me.lblNewMkType.AutoSize = True
        Me.lblNewMkType.Location = New System.Drawing.Point(316, 258)
        Me.lblNewMkType.Name = "lblNewMkType"
        Me.lblNewMkType.TabIndex = 40
        Me.lblNewMkType.Text = "New Mark Type"
        '
        'cboNewMkType
        '
        Me.cboNewMkType.Location = New System.Drawing.Point(440, 255)
        Me.cboNewMkType.Name = "cboNewMkType"
        Me.cboNewMkType.Size = New System.Drawing.Size(160, 21)
        Me.cboNewMkType.TabIndex = 41
        '
        'lblNewMkMag
        '
        Me.lblNewMkMag.AutoSize = True
        Me.lblNewMkMag.Location = New System.Drawing.Point(316, 285)
        Me.lblNewMkMag.Name = "lblNewMkMag"
        Me.lblNewMkMag.TabIndex = 42
        Me.lblNewMkMag.Text = "New Mark Magnetic"
        '
        'cboNewMkMag
        '
        Me.cboNewMkMag.Location = New System.Drawing.Point(440, 282)
        Me.cboNewMkMag.Name = "cboNewMkMag"
        Me.cboNewMkMag.Size = New System.Drawing.Size(160, 21)
        Me.cboNewMkMag.TabIndex = 43
        '
        'lblNewMkSet
        '
        Me.lblNewMkSet.AutoSize = True
        Me.lblNewMkSet.Location = New System.Drawing.Point(316, 312)
        Me.lblNewMkSet.Name = "lblNewMkSet"
        Me.lblNewMkSet.TabIndex = 44
        Me.lblNewMkSet.Text = "New Mark Setting"
        '
        'cboNewMkSet
        '
        Me.cboNewMkSet.Location = New System.Drawing.Point(440, 309)
        Me.cboNewMkSet.Name = "cboNewMkSet"
        Me.cboNewMkSet.Size = New System.Drawing.Size(160, 21)
        Me.cboNewMkSet.TabIndex = 45
        '
        'lblNewMkStab
        '
        Me.lblNewMkStab.AutoSize = True
        Me.lblNewMkStab.Location = New System.Drawing.Point(316, 339)
        Me.lblNewMkStab.Name = "lblNewMkStab"
        Me.lblNewMkStab.TabIndex = 46
        Me.lblNewMkStab.Text = "New Mark Stability"
        '
        'cboNewMkStab
        '
        Me.cboNewMkStab.Location = New System.Drawing.Point(440, 336)
        Me.cboNewMkStab.Name = "cboNewMkStab"
        Me.cboNewMkStab.Size = New System.Drawing.Size(160, 21)
        Me.cboNewMkStab.TabIndex = 47
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(440, 373)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 48
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(525, 373)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 49
        Me.cmdCancel.Text = "Cancel"
        '
        'frmSetup
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(614, 408)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSupportFilePath, Me.cboSupportFilePath, Me.lblHelpFilePath, Me.cboHelpFilePath, Me.lblEllipsoid, Me.cboEllipsoid, Me.lblE2, Me.cboE2, Me.lblZone1, Me.cboZone1, Me.lblZone2, Me.cboZone2, Me.lblZone3, Me.cboZone3, Me.lblZone4, Me.cboZone4, Me.lblZone5, Me.cboZone5, Me.lblCountry, Me.cboCountry, Me.lblState, Me.cboState, Me.lblGroup, Me.cboGroup, Me.lblAgency, Me.cboAgency, Me.lblCOP, Me.cboCOP, Me.lblDistUnits, Me.cboDistUnits, Me.lblHemi1, Me.cboHemi1, Me.lblHemi2, Me.cboHemi2, Me.lblHorzDatum, Me.cboHorzDatum, Me.lblVertDatum, Me.cboVertDatum, Me.lblNewMkCat, Me.cboNewMkCat, Me.lblNewMkType, Me.cboNewMkType, Me.lblNewMkMag, Me.cboNewMkMag, Me.lblNewMkSet, Me.cboNewMkSet, Me.lblNewMkStab, Me.cboNewMkStab, Me.cmdOK, Me.cmdCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Program Defaults"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSupportFilePath As System.Windows.Forms.Label
    Friend WithEvents cboSupportFilePath As System.Windows.Forms.ComboBox
    Friend WithEvents lblHelpFilePath As System.Windows.Forms.Label
    Friend WithEvents cboHelpFilePath As System.Windows.Forms.ComboBox
    Friend WithEvents lblEllipsoid As System.Windows.Forms.Label
    Friend WithEvents cboEllipsoid As System.Windows.Forms.ComboBox
    Friend WithEvents lblE2 As System.Windows.Forms.Label
    Friend WithEvents cboE2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblZone1 As System.Windows.Forms.Label
    Friend WithEvents cboZone1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblZone2 As System.Windows.Forms.Label
    Friend WithEvents cboZone2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblZone3 As System.Windows.Forms.Label
    Friend WithEvents cboZone3 As System.Windows.Forms.ComboBox
    Friend WithEvents lblZone4 As System.Windows.Forms.Label
    Friend WithEvents cboZone4 As System.Windows.Forms.ComboBox
    Friend WithEvents lblZone5 As System.Windows.Forms.Label
    Friend WithEvents cboZone5 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCountry As System.Windows.Forms.Label
    Friend WithEvents cboCountry As System.Windows.Forms.ComboBox
    Friend WithEvents lblState As System.Windows.Forms.Label
    Friend WithEvents cboState As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents cboGroup As System.Windows.Forms.ComboBox
    Friend WithEvents lblAgency As System.Windows.Forms.Label
    Friend WithEvents cboAgency As System.Windows.Forms.ComboBox
    Friend WithEvents lblCOP As System.Windows.Forms.Label
    Friend WithEvents cboCOP As System.Windows.Forms.ComboBox
    Friend WithEvents lblDistUnits As System.Windows.Forms.Label
    Friend WithEvents cboDistUnits As System.Windows.Forms.ComboBox
    Friend WithEvents lblHemi1 As System.Windows.Forms.Label
    Friend WithEvents cboHemi1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblHemi2 As System.Windows.Forms.Label
    Friend WithEvents cboHemi2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblHorzDatum As System.Windows.Forms.Label
    Friend WithEvents cboHorzDatum As System.Windows.Forms.ComboBox
    Friend WithEvents lblVertDatum As System.Windows.Forms.Label
    Friend WithEvents cboVertDatum As System.Windows.Forms.ComboBox
    Friend WithEvents lblNewMkCat As System.Windows.Forms.Label
    Friend WithEvents cboNewMkCat As System.Windows.Forms.ComboBox
    Friend WithEvents lblNewMkType As System.Windows.Forms.Label
    Friend WithEvents cboNewMkType As System.Windows.Forms.ComboBox
    Friend WithEvents lblNewMkMag As System.Windows.Forms.Label
    Friend WithEvents cboNewMkMag As System.Windows.Forms.ComboBox
    Friend WithEvents lblNewMkSet As System.Windows.Forms.Label
    Friend WithEvents cboNewMkSet As System.Windows.Forms.ComboBox
    Friend WithEvents lblNewMkStab As System.Windows.Forms.Label
    Friend WithEvents cboNewMkStab As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
