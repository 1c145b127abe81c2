<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgTrouble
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgTrouble))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.RichTextBox()
        Me.txtProblem = New System.Windows.Forms.RichTextBox()
        Me.lblProblem = New System.Windows.Forms.Label()
        Me.lblFiles = New System.Windows.Forms.Label()
        Me.txtFiles = New System.Windows.Forms.RichTextBox()
        Me.OFD1 = New System.Windows.Forms.OpenFileDialog()
        Me.cmdProbFiles = New System.Windows.Forms.Button()
        Me.txtSubmitterName = New System.Windows.Forms.RichTextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SB = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnChkSpell = New System.Windows.Forms.Button()
        Me.btnScreenShot = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SB.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(437, 631)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(219, 45)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(4, 5)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(100, 35)
        Me.OK_Button.TabIndex = 6
        Me.OK_Button.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.OK_Button, "Send trouble report")
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(114, 5)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(100, 35)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.Cancel_Button, "Close (do not send)")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Email Address:"
        '
        'txtEmail
        '
        Me.txtEmail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEmail.Location = New System.Drawing.Point(147, 52)
        Me.txtEmail.Multiline = False
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(509, 29)
        Me.txtEmail.TabIndex = 1
        Me.txtEmail.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtEmail, "Enter a valid email address")
        '
        'txtProblem
        '
        Me.txtProblem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProblem.Location = New System.Drawing.Point(30, 113)
        Me.txtProblem.Name = "txtProblem"
        Me.txtProblem.Size = New System.Drawing.Size(626, 217)
        Me.txtProblem.TabIndex = 2
        Me.txtProblem.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtProblem, "Please describe the problem in detail")
        '
        'lblProblem
        '
        Me.lblProblem.AutoSize = True
        Me.lblProblem.Location = New System.Drawing.Point(26, 90)
        Me.lblProblem.Name = "lblProblem"
        Me.lblProblem.Size = New System.Drawing.Size(232, 20)
        Me.lblProblem.TabIndex = 3
        Me.lblProblem.Text = "Detailed description of problem:"
        '
        'lblFiles
        '
        Me.lblFiles.AutoSize = True
        Me.lblFiles.Location = New System.Drawing.Point(271, 374)
        Me.lblFiles.Name = "lblFiles"
        Me.lblFiles.Size = New System.Drawing.Size(140, 20)
        Me.lblFiles.TabIndex = 5
        Me.lblFiles.Text = "Input/Output Files:"
        '
        'txtFiles
        '
        Me.txtFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFiles.Location = New System.Drawing.Point(25, 404)
        Me.txtFiles.Name = "txtFiles"
        Me.txtFiles.ReadOnly = True
        Me.txtFiles.Size = New System.Drawing.Size(626, 197)
        Me.txtFiles.TabIndex = 4
        Me.txtFiles.TabStop = False
        Me.txtFiles.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtFiles, "Files to be sent")
        '
        'cmdProbFiles
        '
        Me.cmdProbFiles.BackColor = System.Drawing.SystemColors.Control
        Me.cmdProbFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdProbFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProbFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdProbFiles.Image = CType(resources.GetObject("cmdProbFiles.Image"), System.Drawing.Image)
        Me.cmdProbFiles.Location = New System.Drawing.Point(417, 372)
        Me.cmdProbFiles.Name = "cmdProbFiles"
        Me.cmdProbFiles.Size = New System.Drawing.Size(29, 25)
        Me.cmdProbFiles.TabIndex = 3
        Me.cmdProbFiles.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdProbFiles, "Files to include with your report")
        Me.cmdProbFiles.UseVisualStyleBackColor = False
        '
        'txtSubmitterName
        '
        Me.txtSubmitterName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSubmitterName.Location = New System.Drawing.Point(147, 12)
        Me.txtSubmitterName.Multiline = False
        Me.txtSubmitterName.Name = "txtSubmitterName"
        Me.txtSubmitterName.Size = New System.Drawing.Size(509, 29)
        Me.txtSubmitterName.TabIndex = 0
        Me.txtSubmitterName.Text = ""
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(26, 15)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(93, 20)
        Me.lblName.TabIndex = 55
        Me.lblName.Text = "Your Name:"
        '
        'SB
        '
        Me.SB.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.SB.Location = New System.Drawing.Point(0, 681)
        Me.SB.Name = "SB"
        Me.SB.Size = New System.Drawing.Size(674, 22)
        Me.SB.TabIndex = 56
        Me.SB.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'btnChkSpell
        '
        Me.btnChkSpell.Location = New System.Drawing.Point(30, 336)
        Me.btnChkSpell.Name = "btnChkSpell"
        Me.btnChkSpell.Size = New System.Drawing.Size(142, 32)
        Me.btnChkSpell.TabIndex = 57
        Me.btnChkSpell.Text = "Check Spelling"
        Me.btnChkSpell.UseVisualStyleBackColor = True
        '
        'btnScreenShot
        '
        Me.btnScreenShot.Location = New System.Drawing.Point(237, 336)
        Me.btnScreenShot.Name = "btnScreenShot"
        Me.btnScreenShot.Size = New System.Drawing.Size(164, 32)
        Me.btnScreenShot.TabIndex = 58
        Me.btnScreenShot.Text = "Capture Screen(s)"
        Me.btnScreenShot.UseVisualStyleBackColor = True
        '
        'DlgTrouble
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(674, 703)
        Me.Controls.Add(Me.btnScreenShot)
        Me.Controls.Add(Me.btnChkSpell)
        Me.Controls.Add(Me.SB)
        Me.Controls.Add(Me.txtSubmitterName)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.cmdProbFiles)
        Me.Controls.Add(Me.txtFiles)
        Me.Controls.Add(Me.lblFiles)
        Me.Controls.Add(Me.txtProblem)
        Me.Controls.Add(Me.lblProblem)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgTrouble"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Trouble Report"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.SB.ResumeLayout(False)
        Me.SB.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.RichTextBox
    Friend WithEvents txtProblem As System.Windows.Forms.RichTextBox
    Friend WithEvents lblProblem As System.Windows.Forms.Label
    Friend WithEvents lblFiles As System.Windows.Forms.Label
    Friend WithEvents txtFiles As System.Windows.Forms.RichTextBox
    Friend WithEvents OFD1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents cmdProbFiles As System.Windows.Forms.Button
    Friend WithEvents txtSubmitterName As System.Windows.Forms.RichTextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents SB As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnChkSpell As System.Windows.Forms.Button
    Friend WithEvents btnScreenShot As Button
End Class
