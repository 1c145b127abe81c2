<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZenith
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
        Me.components = New System.ComponentModel.Container
        Me.lblSetNum = New System.Windows.Forms.Label
        Me.txtSetNum = New System.Windows.Forms.TextBox
        Me.lblLowerD = New System.Windows.Forms.Label
        Me.txtLowR = New System.Windows.Forms.TextBox
        Me.lblSide = New System.Windows.Forms.Label
        Me.lblLowerR = New System.Windows.Forms.Label
        Me.txtLowD = New System.Windows.Forms.TextBox
        Me.txtUpR = New System.Windows.Forms.TextBox
        Me.UpperD = New System.Windows.Forms.Label
        Me.btnShoot = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.txtTimeOut = New System.Windows.Forms.TextBox
        Me.lblTimeOut = New System.Windows.Forms.Label
        Me.cboComPort = New System.Windows.Forms.ComboBox
        Me.lblComPort = New System.Windows.Forms.Label
        Me.cboBSFS = New System.Windows.Forms.ComboBox
        Me.lblFSBS = New System.Windows.Forms.Label
        Me.lblUpperR = New System.Windows.Forms.Label
        Me.lblTime = New System.Windows.Forms.Label
        Me.txtStartTime = New System.Windows.Forms.TextBox
        Me.lblUTarget = New System.Windows.Forms.Label
        Me.lblLTarget = New System.Windows.Forms.Label
        Me.txtUpD = New System.Windows.Forms.TextBox
        Me.btnComp = New System.Windows.Forms.Button
        Me.txtTargSep = New System.Windows.Forms.TextBox
        Me.lblTargSep = New System.Windows.Forms.Label
        Me.txtUpSprd = New System.Windows.Forms.TextBox
        Me.txtLowSprd = New System.Windows.Forms.TextBox
        Me.lblSprd = New System.Windows.Forms.Label
        Me.txtUpMn = New System.Windows.Forms.TextBox
        Me.txtLoMn = New System.Windows.Forms.TextBox
        Me.txtComp = New System.Windows.Forms.TextBox
        Me.btnKeybd = New System.Windows.Forms.Button
        Me.btnChkBatt = New System.Windows.Forms.Button
        Me.txtOccSide = New System.Windows.Forms.TextBox
        Me.btnDelLastLine = New System.Windows.Forms.Button
        Me.txtCurrentTime = New System.Windows.Forms.TextBox
        Me.lblCurrentTime = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lblSetNum
        '
        Me.lblSetNum.AutoSize = True
        Me.lblSetNum.Location = New System.Drawing.Point(62, 55)
        Me.lblSetNum.Name = "lblSetNum"
        Me.lblSetNum.Size = New System.Drawing.Size(43, 21)
        Me.lblSetNum.TabIndex = 17
        Me.lblSetNum.Text = "SET"
        '
        'txtSetNum
        '
        Me.txtSetNum.BackColor = System.Drawing.Color.White
        Me.txtSetNum.ForeColor = System.Drawing.Color.Black
        Me.txtSetNum.Location = New System.Drawing.Point(113, 49)
        Me.txtSetNum.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtSetNum.Name = "txtSetNum"
        Me.txtSetNum.Size = New System.Drawing.Size(50, 29)
        Me.txtSetNum.TabIndex = 4
        '
        'lblLowerD
        '
        Me.lblLowerD.AutoSize = True
        Me.lblLowerD.Location = New System.Drawing.Point(331, 251)
        Me.lblLowerD.Name = "lblLowerD"
        Me.lblLowerD.Size = New System.Drawing.Size(21, 21)
        Me.lblLowerD.TabIndex = 24
        Me.lblLowerD.Text = "D"
        '
        'txtLowR
        '
        Me.txtLowR.Location = New System.Drawing.Point(361, 188)
        Me.txtLowR.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtLowR.Name = "txtLowR"
        Me.txtLowR.Size = New System.Drawing.Size(227, 29)
        Me.txtLowR.TabIndex = 8
        '
        'lblSide
        '
        Me.lblSide.AutoSize = True
        Me.lblSide.Location = New System.Drawing.Point(439, 15)
        Me.lblSide.Name = "lblSide"
        Me.lblSide.Size = New System.Drawing.Size(98, 21)
        Me.lblSide.TabIndex = 15
        Me.lblSide.Text = "OCC SIDE"
        '
        'lblLowerR
        '
        Me.lblLowerR.AutoSize = True
        Me.lblLowerR.Location = New System.Drawing.Point(331, 191)
        Me.lblLowerR.Name = "lblLowerR"
        Me.lblLowerR.Size = New System.Drawing.Size(21, 21)
        Me.lblLowerR.TabIndex = 23
        Me.lblLowerR.Text = "R"
        '
        'txtLowD
        '
        Me.txtLowD.Location = New System.Drawing.Point(361, 248)
        Me.txtLowD.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtLowD.Name = "txtLowD"
        Me.txtLowD.Size = New System.Drawing.Size(227, 29)
        Me.txtLowD.TabIndex = 9
        '
        'txtUpR
        '
        Me.txtUpR.Location = New System.Drawing.Point(361, 149)
        Me.txtUpR.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtUpR.Name = "txtUpR"
        Me.txtUpR.Size = New System.Drawing.Size(227, 29)
        Me.txtUpR.TabIndex = 7
        '
        'UpperD
        '
        Me.UpperD.AutoSize = True
        Me.UpperD.Location = New System.Drawing.Point(331, 92)
        Me.UpperD.Name = "UpperD"
        Me.UpperD.Size = New System.Drawing.Size(21, 21)
        Me.UpperD.TabIndex = 20
        Me.UpperD.Text = "D"
        '
        'btnShoot
        '
        Me.btnShoot.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnShoot.BackColor = System.Drawing.Color.White
        Me.btnShoot.ForeColor = System.Drawing.Color.Black
        Me.btnShoot.Location = New System.Drawing.Point(301, 453)
        Me.btnShoot.Name = "btnShoot"
        Me.btnShoot.Size = New System.Drawing.Size(75, 33)
        Me.btnShoot.TabIndex = 10
        Me.btnShoot.Text = "SHOOT"
        Me.btnShoot.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.ForeColor = System.Drawing.Color.Black
        Me.btnSave.Location = New System.Drawing.Point(494, 453)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 33)
        Me.btnSave.TabIndex = 11
        Me.btnSave.Text = "SAVE"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnExit
        '
        Me.btnExit.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnExit.BackColor = System.Drawing.Color.White
        Me.btnExit.ForeColor = System.Drawing.Color.Black
        Me.btnExit.Location = New System.Drawing.Point(588, 453)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 33)
        Me.btnExit.TabIndex = 12
        Me.btnExit.Text = "EXIT"
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'txtTimeOut
        '
        Me.txtTimeOut.Location = New System.Drawing.Point(346, 12)
        Me.txtTimeOut.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTimeOut.Name = "txtTimeOut"
        Me.txtTimeOut.Size = New System.Drawing.Size(42, 29)
        Me.txtTimeOut.TabIndex = 1
        '
        'lblTimeOut
        '
        Me.lblTimeOut.AutoSize = True
        Me.lblTimeOut.Location = New System.Drawing.Point(250, 15)
        Me.lblTimeOut.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTimeOut.Name = "lblTimeOut"
        Me.lblTimeOut.Size = New System.Drawing.Size(87, 21)
        Me.lblTimeOut.TabIndex = 14
        Me.lblTimeOut.Text = "TIMEOUT"
        '
        'cboComPort
        '
        Me.cboComPort.BackColor = System.Drawing.SystemColors.Window
        Me.cboComPort.DropDownWidth = 600
        Me.cboComPort.FormattingEnabled = True
        Me.cboComPort.Location = New System.Drawing.Point(113, 12)
        Me.cboComPort.Name = "cboComPort"
        Me.cboComPort.Size = New System.Drawing.Size(78, 29)
        Me.cboComPort.TabIndex = 0
        '
        'lblComPort
        '
        Me.lblComPort.AutoSize = True
        Me.lblComPort.Location = New System.Drawing.Point(8, 15)
        Me.lblComPort.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblComPort.Name = "lblComPort"
        Me.lblComPort.Size = New System.Drawing.Size(98, 21)
        Me.lblComPort.TabIndex = 13
        Me.lblComPort.Text = "COM PORT"
        '
        'cboBSFS
        '
        Me.cboBSFS.FormattingEnabled = True
        Me.cboBSFS.Items.AddRange(New Object() {"BS", "FS"})
        Me.cboBSFS.Location = New System.Drawing.Point(312, 52)
        Me.cboBSFS.Name = "cboBSFS"
        Me.cboBSFS.Size = New System.Drawing.Size(76, 29)
        Me.cboBSFS.TabIndex = 3
        '
        'lblFSBS
        '
        Me.lblFSBS.AutoSize = True
        Me.lblFSBS.Location = New System.Drawing.Point(238, 55)
        Me.lblFSBS.Name = "lblFSBS"
        Me.lblFSBS.Size = New System.Drawing.Size(65, 21)
        Me.lblFSBS.TabIndex = 16
        Me.lblFSBS.Text = "BS/FS"
        '
        'lblUpperR
        '
        Me.lblUpperR.AutoSize = True
        Me.lblUpperR.Location = New System.Drawing.Point(331, 152)
        Me.lblUpperR.Name = "lblUpperR"
        Me.lblUpperR.Size = New System.Drawing.Size(21, 21)
        Me.lblUpperR.TabIndex = 21
        Me.lblUpperR.Text = "R"
        '
        'lblTime
        '
        Me.lblTime.AutoSize = True
        Me.lblTime.Location = New System.Drawing.Point(440, 55)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(54, 21)
        Me.lblTime.TabIndex = 18
        Me.lblTime.Text = "TIME"
        '
        'txtStartTime
        '
        Me.txtStartTime.BackColor = System.Drawing.Color.White
        Me.txtStartTime.ForeColor = System.Drawing.Color.Black
        Me.txtStartTime.Location = New System.Drawing.Point(503, 52)
        Me.txtStartTime.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtStartTime.Name = "txtStartTime"
        Me.txtStartTime.Size = New System.Drawing.Size(86, 29)
        Me.txtStartTime.TabIndex = 5
        '
        'lblUTarget
        '
        Me.lblUTarget.AutoSize = True
        Me.lblUTarget.Location = New System.Drawing.Point(183, 122)
        Me.lblUTarget.Name = "lblUTarget"
        Me.lblUTarget.Size = New System.Drawing.Size(142, 21)
        Me.lblUTarget.TabIndex = 19
        Me.lblUTarget.Text = "UPPER TARGET"
        '
        'lblLTarget
        '
        Me.lblLTarget.AutoSize = True
        Me.lblLTarget.Location = New System.Drawing.Point(183, 221)
        Me.lblLTarget.Name = "lblLTarget"
        Me.lblLTarget.Size = New System.Drawing.Size(142, 21)
        Me.lblLTarget.TabIndex = 22
        Me.lblLTarget.Text = "LOWER TARGET"
        '
        'txtUpD
        '
        Me.txtUpD.Location = New System.Drawing.Point(361, 89)
        Me.txtUpD.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtUpD.Name = "txtUpD"
        Me.txtUpD.Size = New System.Drawing.Size(227, 29)
        Me.txtUpD.TabIndex = 6
        '
        'btnComp
        '
        Me.btnComp.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnComp.BackColor = System.Drawing.Color.White
        Me.btnComp.ForeColor = System.Drawing.Color.Black
        Me.btnComp.Location = New System.Drawing.Point(396, 453)
        Me.btnComp.Name = "btnComp"
        Me.btnComp.Size = New System.Drawing.Size(75, 33)
        Me.btnComp.TabIndex = 25
        Me.btnComp.Text = "COMP"
        Me.btnComp.UseVisualStyleBackColor = False
        '
        'txtTargSep
        '
        Me.txtTargSep.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtTargSep.ForeColor = System.Drawing.Color.Black
        Me.txtTargSep.Location = New System.Drawing.Point(209, 168)
        Me.txtTargSep.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtTargSep.Name = "txtTargSep"
        Me.txtTargSep.ReadOnly = True
        Me.txtTargSep.Size = New System.Drawing.Size(113, 29)
        Me.txtTargSep.TabIndex = 26
        Me.txtTargSep.TabStop = False
        '
        'lblTargSep
        '
        Me.lblTargSep.AutoSize = True
        Me.lblTargSep.Location = New System.Drawing.Point(7, 171)
        Me.lblTargSep.Name = "lblTargSep"
        Me.lblTargSep.Size = New System.Drawing.Size(197, 21)
        Me.lblTargSep.TabIndex = 27
        Me.lblTargSep.Text = "TARGET SEPARATION"
        '
        'txtUpSprd
        '
        Me.txtUpSprd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtUpSprd.Enabled = False
        Me.txtUpSprd.ForeColor = System.Drawing.Color.Black
        Me.txtUpSprd.Location = New System.Drawing.Point(608, 119)
        Me.txtUpSprd.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtUpSprd.Name = "txtUpSprd"
        Me.txtUpSprd.Size = New System.Drawing.Size(55, 29)
        Me.txtUpSprd.TabIndex = 28
        '
        'txtLowSprd
        '
        Me.txtLowSprd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtLowSprd.Enabled = False
        Me.txtLowSprd.ForeColor = System.Drawing.Color.Black
        Me.txtLowSprd.Location = New System.Drawing.Point(608, 218)
        Me.txtLowSprd.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtLowSprd.Name = "txtLowSprd"
        Me.txtLowSprd.Size = New System.Drawing.Size(55, 29)
        Me.txtLowSprd.TabIndex = 29
        '
        'lblSprd
        '
        Me.lblSprd.AutoSize = True
        Me.lblSprd.Location = New System.Drawing.Point(604, 60)
        Me.lblSprd.Name = "lblSprd"
        Me.lblSprd.Size = New System.Drawing.Size(76, 21)
        Me.lblSprd.TabIndex = 30
        Me.lblSprd.Text = "SPREAD"
        '
        'txtUpMn
        '
        Me.txtUpMn.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtUpMn.Location = New System.Drawing.Point(361, 119)
        Me.txtUpMn.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtUpMn.Name = "txtUpMn"
        Me.txtUpMn.ReadOnly = True
        Me.txtUpMn.Size = New System.Drawing.Size(227, 29)
        Me.txtUpMn.TabIndex = 31
        Me.txtUpMn.TabStop = False
        '
        'txtLoMn
        '
        Me.txtLoMn.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtLoMn.Location = New System.Drawing.Point(361, 218)
        Me.txtLoMn.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtLoMn.Name = "txtLoMn"
        Me.txtLoMn.ReadOnly = True
        Me.txtLoMn.Size = New System.Drawing.Size(227, 29)
        Me.txtLoMn.TabIndex = 32
        Me.txtLoMn.TabStop = False
        '
        'txtComp
        '
        Me.txtComp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtComp.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtComp.Enabled = False
        Me.txtComp.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComp.Location = New System.Drawing.Point(0, 285)
        Me.txtComp.Margin = New System.Windows.Forms.Padding(4)
        Me.txtComp.Multiline = True
        Me.txtComp.Name = "txtComp"
        Me.txtComp.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtComp.Size = New System.Drawing.Size(686, 161)
        Me.txtComp.TabIndex = 57
        Me.txtComp.WordWrap = False
        '
        'btnKeybd
        '
        Me.btnKeybd.Location = New System.Drawing.Point(49, 110)
        Me.btnKeybd.Name = "btnKeybd"
        Me.btnKeybd.Size = New System.Drawing.Size(75, 33)
        Me.btnKeybd.TabIndex = 60
        Me.btnKeybd.Text = "KEYB"
        Me.btnKeybd.UseVisualStyleBackColor = True
        '
        'btnChkBatt
        '
        Me.btnChkBatt.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnChkBatt.BackColor = System.Drawing.Color.White
        Me.btnChkBatt.ForeColor = System.Drawing.Color.Black
        Me.btnChkBatt.Location = New System.Drawing.Point(209, 453)
        Me.btnChkBatt.Name = "btnChkBatt"
        Me.btnChkBatt.Size = New System.Drawing.Size(75, 33)
        Me.btnChkBatt.TabIndex = 61
        Me.btnChkBatt.Text = "BATT"
        Me.btnChkBatt.UseVisualStyleBackColor = False
        '
        'txtOccSide
        '
        Me.txtOccSide.BackColor = System.Drawing.Color.White
        Me.txtOccSide.Enabled = False
        Me.txtOccSide.ForeColor = System.Drawing.Color.Black
        Me.txtOccSide.Location = New System.Drawing.Point(559, 12)
        Me.txtOccSide.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtOccSide.Name = "txtOccSide"
        Me.txtOccSide.Size = New System.Drawing.Size(30, 29)
        Me.txtOccSide.TabIndex = 62
        '
        'btnDelLastLine
        '
        Me.btnDelLastLine.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnDelLastLine.BackColor = System.Drawing.Color.White
        Me.btnDelLastLine.ForeColor = System.Drawing.Color.Black
        Me.btnDelLastLine.Location = New System.Drawing.Point(14, 453)
        Me.btnDelLastLine.Name = "btnDelLastLine"
        Me.btnDelLastLine.Size = New System.Drawing.Size(177, 33)
        Me.btnDelLastLine.TabIndex = 63
        Me.btnDelLastLine.Text = "DEL LAST LINE"
        Me.btnDelLastLine.UseVisualStyleBackColor = False
        '
        'txtCurrentTime
        '
        Me.txtCurrentTime.BackColor = System.Drawing.Color.White
        Me.txtCurrentTime.ForeColor = System.Drawing.Color.Black
        Me.txtCurrentTime.Location = New System.Drawing.Point(158, 248)
        Me.txtCurrentTime.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtCurrentTime.Name = "txtCurrentTime"
        Me.txtCurrentTime.Size = New System.Drawing.Size(110, 29)
        Me.txtCurrentTime.TabIndex = 64
        '
        'lblCurrentTime
        '
        Me.lblCurrentTime.AutoSize = True
        Me.lblCurrentTime.Location = New System.Drawing.Point(7, 251)
        Me.lblCurrentTime.Name = "lblCurrentTime"
        Me.lblCurrentTime.Size = New System.Drawing.Size(142, 21)
        Me.lblCurrentTime.TabIndex = 65
        Me.lblCurrentTime.Text = "CURRENT TIME"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'frmZenith
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(687, 492)
        Me.Controls.Add(Me.txtCurrentTime)
        Me.Controls.Add(Me.lblCurrentTime)
        Me.Controls.Add(Me.btnDelLastLine)
        Me.Controls.Add(Me.txtOccSide)
        Me.Controls.Add(Me.btnChkBatt)
        Me.Controls.Add(Me.btnKeybd)
        Me.Controls.Add(Me.txtComp)
        Me.Controls.Add(Me.txtLoMn)
        Me.Controls.Add(Me.txtUpMn)
        Me.Controls.Add(Me.lblSprd)
        Me.Controls.Add(Me.txtLowSprd)
        Me.Controls.Add(Me.txtUpSprd)
        Me.Controls.Add(Me.txtTargSep)
        Me.Controls.Add(Me.lblTargSep)
        Me.Controls.Add(Me.btnComp)
        Me.Controls.Add(Me.lblLTarget)
        Me.Controls.Add(Me.lblUTarget)
        Me.Controls.Add(Me.txtStartTime)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.cboBSFS)
        Me.Controls.Add(Me.lblFSBS)
        Me.Controls.Add(Me.txtTimeOut)
        Me.Controls.Add(Me.lblTimeOut)
        Me.Controls.Add(Me.cboComPort)
        Me.Controls.Add(Me.lblComPort)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnShoot)
        Me.Controls.Add(Me.lblUpperR)
        Me.Controls.Add(Me.txtUpR)
        Me.Controls.Add(Me.UpperD)
        Me.Controls.Add(Me.txtUpD)
        Me.Controls.Add(Me.lblLowerR)
        Me.Controls.Add(Me.txtLowD)
        Me.Controls.Add(Me.lblSide)
        Me.Controls.Add(Me.lblLowerD)
        Me.Controls.Add(Me.txtLowR)
        Me.Controls.Add(Me.lblSetNum)
        Me.Controls.Add(Me.txtSetNum)
        Me.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.Name = "frmZenith"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Zenith"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSetNum As System.Windows.Forms.Label
    Friend WithEvents txtSetNum As System.Windows.Forms.TextBox
    Friend WithEvents lblLowerD As System.Windows.Forms.Label
    Friend WithEvents txtLowR As System.Windows.Forms.TextBox
    Friend WithEvents lblSide As System.Windows.Forms.Label
    Friend WithEvents lblLowerR As System.Windows.Forms.Label
    Friend WithEvents txtLowD As System.Windows.Forms.TextBox
    Friend WithEvents txtUpR As System.Windows.Forms.TextBox
    Friend WithEvents UpperD As System.Windows.Forms.Label
    Friend WithEvents btnShoot As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents txtTimeOut As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeOut As System.Windows.Forms.Label
    Friend WithEvents cboComPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblComPort As System.Windows.Forms.Label
    Friend WithEvents cboBSFS As System.Windows.Forms.ComboBox
    Friend WithEvents lblFSBS As System.Windows.Forms.Label
    Friend WithEvents lblUpperR As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents txtStartTime As System.Windows.Forms.TextBox
    Friend WithEvents lblUTarget As System.Windows.Forms.Label
    Friend WithEvents lblLTarget As System.Windows.Forms.Label
    Friend WithEvents txtUpD As System.Windows.Forms.TextBox
    Friend WithEvents btnComp As System.Windows.Forms.Button
    Friend WithEvents txtTargSep As System.Windows.Forms.TextBox
    Friend WithEvents lblTargSep As System.Windows.Forms.Label
    Friend WithEvents txtUpSprd As System.Windows.Forms.TextBox
    Friend WithEvents txtLowSprd As System.Windows.Forms.TextBox
    Friend WithEvents lblSprd As System.Windows.Forms.Label
    Friend WithEvents txtUpMn As System.Windows.Forms.TextBox
    Friend WithEvents txtLoMn As System.Windows.Forms.TextBox
    Friend WithEvents txtComp As System.Windows.Forms.TextBox
    Friend WithEvents btnKeybd As System.Windows.Forms.Button
    Friend WithEvents btnChkBatt As System.Windows.Forms.Button
    Friend WithEvents txtOccSide As System.Windows.Forms.TextBox
    Friend WithEvents btnDelLastLine As System.Windows.Forms.Button
    Friend WithEvents txtCurrentTime As System.Windows.Forms.TextBox
    Friend WithEvents lblCurrentTime As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
