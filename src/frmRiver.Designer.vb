<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRiver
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
        Me.btnStart = New System.Windows.Forms.Button()
        Me.lblComp = New System.Windows.Forms.Label()
        Me.txtComp = New System.Windows.Forms.TextBox()
        Me.btnLevelInst = New System.Windows.Forms.Button()
        Me.btnCollimation = New System.Windows.Forms.Button()
        Me.btnTheo = New System.Windows.Forms.Button()
        Me.btnZenith = New System.Windows.Forms.Button()
        Me.btnEndXing = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.OFD1 = New System.Windows.Forms.OpenFileDialog()
        Me.SFD1 = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewLvl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenLvl = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnDelLastLine = New System.Windows.Forms.Button()
        Me.btnNote = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnStart
        '
        Me.btnStart.BackColor = System.Drawing.Color.White
        Me.btnStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStart.Location = New System.Drawing.Point(0, 56)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(142, 32)
        Me.btnStart.TabIndex = 0
        Me.btnStart.Text = "Start (&R)"
        Me.btnStart.UseVisualStyleBackColor = False
        '
        'lblComp
        '
        Me.lblComp.AutoSize = True
        Me.lblComp.Font = New System.Drawing.Font("Courier New", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComp.Location = New System.Drawing.Point(419, 29)
        Me.lblComp.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblComp.Name = "lblComp"
        Me.lblComp.Size = New System.Drawing.Size(127, 23)
        Me.lblComp.TabIndex = 57
        Me.lblComp.Text = "Completed"
        Me.lblComp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtComp
        '
        Me.txtComp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtComp.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtComp.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComp.Location = New System.Drawing.Point(148, 56)
        Me.txtComp.Margin = New System.Windows.Forms.Padding(4)
        Me.txtComp.Multiline = True
        Me.txtComp.Name = "txtComp"
        Me.txtComp.ReadOnly = True
        Me.txtComp.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtComp.Size = New System.Drawing.Size(695, 310)
        Me.txtComp.TabIndex = 8
        Me.txtComp.WordWrap = False
        '
        'btnLevelInst
        '
        Me.btnLevelInst.BackColor = System.Drawing.Color.White
        Me.btnLevelInst.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLevelInst.Location = New System.Drawing.Point(0, 94)
        Me.btnLevelInst.Name = "btnLevelInst"
        Me.btnLevelInst.Size = New System.Drawing.Size(142, 32)
        Me.btnLevelInst.TabIndex = 1
        Me.btnLevelInst.Text = "&Instrument (I)"
        Me.btnLevelInst.UseVisualStyleBackColor = False
        '
        'btnCollimation
        '
        Me.btnCollimation.BackColor = System.Drawing.Color.White
        Me.btnCollimation.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCollimation.Location = New System.Drawing.Point(0, 132)
        Me.btnCollimation.Name = "btnCollimation"
        Me.btnCollimation.Size = New System.Drawing.Size(142, 32)
        Me.btnCollimation.TabIndex = 2
        Me.btnCollimation.Text = "&Collimation (C)"
        Me.btnCollimation.UseVisualStyleBackColor = False
        '
        'btnTheo
        '
        Me.btnTheo.BackColor = System.Drawing.Color.White
        Me.btnTheo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTheo.Location = New System.Drawing.Point(0, 171)
        Me.btnTheo.Name = "btnTheo"
        Me.btnTheo.Size = New System.Drawing.Size(142, 32)
        Me.btnTheo.TabIndex = 4
        Me.btnTheo.Text = "&Theodolite (T)"
        Me.btnTheo.UseVisualStyleBackColor = False
        '
        'btnZenith
        '
        Me.btnZenith.BackColor = System.Drawing.Color.White
        Me.btnZenith.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZenith.Location = New System.Drawing.Point(0, 209)
        Me.btnZenith.Name = "btnZenith"
        Me.btnZenith.Size = New System.Drawing.Size(142, 32)
        Me.btnZenith.TabIndex = 5
        Me.btnZenith.Text = "&Zenith (Z)"
        Me.btnZenith.UseVisualStyleBackColor = False
        '
        'btnEndXing
        '
        Me.btnEndXing.BackColor = System.Drawing.Color.White
        Me.btnEndXing.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEndXing.Location = New System.Drawing.Point(0, 247)
        Me.btnEndXing.Name = "btnEndXing"
        Me.btnEndXing.Size = New System.Drawing.Size(142, 32)
        Me.btnEndXing.TabIndex = 6
        Me.btnEndXing.Text = "&End Cross (X)"
        Me.btnEndXing.UseVisualStyleBackColor = False
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.White
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(0, 286)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(142, 32)
        Me.btnExit.TabIndex = 7
        Me.btnExit.Text = "E&xit"
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(849, 29)
        Me.MenuStrip1.TabIndex = 66
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewLvl, Me.mnuOpenLvl})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(46, 25)
        Me.mnuFile.Text = "File"
        '
        'mnuNewLvl
        '
        Me.mnuNewLvl.Name = "mnuNewLvl"
        Me.mnuNewLvl.Size = New System.Drawing.Size(138, 26)
        Me.mnuNewLvl.Text = "New lvl"
        '
        'mnuOpenLvl
        '
        Me.mnuOpenLvl.Name = "mnuOpenLvl"
        Me.mnuOpenLvl.Size = New System.Drawing.Size(138, 26)
        Me.mnuOpenLvl.Text = "Open lvl"
        '
        'btnDelLastLine
        '
        Me.btnDelLastLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelLastLine.BackColor = System.Drawing.Color.White
        Me.btnDelLastLine.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelLastLine.Location = New System.Drawing.Point(400, 373)
        Me.btnDelLastLine.Name = "btnDelLastLine"
        Me.btnDelLastLine.Size = New System.Drawing.Size(162, 33)
        Me.btnDelLastLine.TabIndex = 67
        Me.btnDelLastLine.Text = "Delete Last Line"
        Me.btnDelLastLine.UseVisualStyleBackColor = False
        '
        'btnNote
        '
        Me.btnNote.BackColor = System.Drawing.Color.White
        Me.btnNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNote.Location = New System.Drawing.Point(0, 324)
        Me.btnNote.Name = "btnNote"
        Me.btnNote.Size = New System.Drawing.Size(142, 32)
        Me.btnNote.TabIndex = 68
        Me.btnNote.Text = "&Note"
        Me.btnNote.UseVisualStyleBackColor = False
        '
        'frmRiver
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.DodgerBlue
        Me.ClientSize = New System.Drawing.Size(849, 411)
        Me.Controls.Add(Me.btnNote)
        Me.Controls.Add(Me.btnDelLastLine)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnEndXing)
        Me.Controls.Add(Me.btnZenith)
        Me.Controls.Add(Me.btnTheo)
        Me.Controls.Add(Me.btnCollimation)
        Me.Controls.Add(Me.btnLevelInst)
        Me.Controls.Add(Me.lblComp)
        Me.Controls.Add(Me.txtComp)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmRiver"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "River Crossing"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents lblComp As System.Windows.Forms.Label
    Friend WithEvents txtComp As System.Windows.Forms.TextBox
    Friend WithEvents btnLevelInst As System.Windows.Forms.Button
    Friend WithEvents btnCollimation As System.Windows.Forms.Button
    Friend WithEvents btnTheo As System.Windows.Forms.Button
    Friend WithEvents btnZenith As System.Windows.Forms.Button
    Friend WithEvents btnEndXing As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents OFD1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SFD1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents mnuFile As ToolStripMenuItem
    Friend WithEvents mnuNewLvl As ToolStripMenuItem
    Friend WithEvents mnuOpenLvl As ToolStripMenuItem
    Friend WithEvents btnDelLastLine As System.Windows.Forms.Button
    Friend WithEvents btnNote As System.Windows.Forms.Button
End Class
