<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmRptData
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
	Public WithEvents OldtxtData As System.Windows.Forms.RichTextBox
	Public WithEvents mnuOkay As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuCancel As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRptData))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OldtxtData = New System.Windows.Forms.RichTextBox
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.mnuOkay = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCancel = New System.Windows.Forms.ToolStripMenuItem
        Me.txtData = New System.Windows.Forms.TextBox
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OldtxtData
        '
        Me.OldtxtData.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OldtxtData.Location = New System.Drawing.Point(0, 24)
        Me.OldtxtData.Name = "OldtxtData"
        Me.OldtxtData.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.OldtxtData.Size = New System.Drawing.Size(40, 32)
        Me.OldtxtData.TabIndex = 0
        Me.OldtxtData.Text = ""
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOkay, Me.mnuCancel})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(624, 24)
        Me.MainMenu1.TabIndex = 1
        '
        'mnuOkay
        '
        Me.mnuOkay.Name = "mnuOkay"
        Me.mnuOkay.Size = New System.Drawing.Size(46, 20)
        Me.mnuOkay.Text = "&Okay"
        '
        'mnuCancel
        '
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Size = New System.Drawing.Size(55, 20)
        Me.mnuCancel.Text = "&Cancel"
        '
        'txtData
        '
        Me.txtData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtData.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtData.Location = New System.Drawing.Point(0, 24)
        Me.txtData.Multiline = True
        Me.txtData.Name = "txtData"
        Me.txtData.Size = New System.Drawing.Size(624, 418)
        Me.txtData.TabIndex = 2
        '
        'frmRptData
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(624, 442)
        Me.Controls.Add(Me.txtData)
        Me.Controls.Add(Me.OldtxtData)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRptData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Project Report Editor"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtData As System.Windows.Forms.TextBox
#End Region
End Class
