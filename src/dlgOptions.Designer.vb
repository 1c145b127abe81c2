<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgOptions
	Inherits System.Windows.Forms.Form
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
    Public WithEvents Option_6 As System.Windows.Forms.RadioButton
    Public WithEvents Option_5 As System.Windows.Forms.RadioButton
    Public WithEvents Option_4 As System.Windows.Forms.RadioButton
    Public WithEvents Option_3 As System.Windows.Forms.RadioButton
    Public WithEvents Option_2 As System.Windows.Forms.RadioButton
    Public WithEvents Option_1 As System.Windows.Forms.RadioButton
    Public WithEvents Option_0 As System.Windows.Forms.RadioButton
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents lblQuestion As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Option_6 = New System.Windows.Forms.RadioButton()
        Me.Option_5 = New System.Windows.Forms.RadioButton()
        Me.Option_4 = New System.Windows.Forms.RadioButton()
        Me.Option_3 = New System.Windows.Forms.RadioButton()
        Me.Option_2 = New System.Windows.Forms.RadioButton()
        Me.Option_1 = New System.Windows.Forms.RadioButton()
        Me.Option_0 = New System.Windows.Forms.RadioButton()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.lblQuestion = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Option_6
        '
        Me.Option_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option_6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option_6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option_6.Location = New System.Drawing.Point(10, 198)
        Me.Option_6.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Option_6.Name = "Option_6"
        Me.Option_6.Size = New System.Drawing.Size(423, 19)
        Me.Option_6.TabIndex = 9
        Me.Option_6.TabStop = True
        Me.Option_6.Tag = "6"
        Me.Option_6.Text = "Option"
        Me.Option_6.UseVisualStyleBackColor = False
        '
        'Option_5
        '
        Me.Option_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option_5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option_5.Location = New System.Drawing.Point(10, 171)
        Me.Option_5.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Option_5.Name = "Option_5"
        Me.Option_5.Size = New System.Drawing.Size(423, 19)
        Me.Option_5.TabIndex = 8
        Me.Option_5.TabStop = True
        Me.Option_5.Tag = "5"
        Me.Option_5.Text = "Option"
        Me.Option_5.UseVisualStyleBackColor = False
        '
        'Option_4
        '
        Me.Option_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option_4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option_4.Location = New System.Drawing.Point(10, 144)
        Me.Option_4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Option_4.Name = "Option_4"
        Me.Option_4.Size = New System.Drawing.Size(423, 19)
        Me.Option_4.TabIndex = 7
        Me.Option_4.TabStop = True
        Me.Option_4.Tag = "4"
        Me.Option_4.Text = "Option"
        Me.Option_4.UseVisualStyleBackColor = False
        '
        'Option_3
        '
        Me.Option_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option_3.Location = New System.Drawing.Point(10, 117)
        Me.Option_3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Option_3.Name = "Option_3"
        Me.Option_3.Size = New System.Drawing.Size(423, 19)
        Me.Option_3.TabIndex = 6
        Me.Option_3.TabStop = True
        Me.Option_3.Tag = "3"
        Me.Option_3.Text = "Option"
        Me.Option_3.UseVisualStyleBackColor = False
        '
        'Option_2
        '
        Me.Option_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option_2.Location = New System.Drawing.Point(10, 90)
        Me.Option_2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Option_2.Name = "Option_2"
        Me.Option_2.Size = New System.Drawing.Size(423, 19)
        Me.Option_2.TabIndex = 5
        Me.Option_2.TabStop = True
        Me.Option_2.Tag = "2"
        Me.Option_2.Text = "Option"
        Me.Option_2.UseVisualStyleBackColor = False
        '
        'Option_1
        '
        Me.Option_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option_1.Location = New System.Drawing.Point(10, 63)
        Me.Option_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Option_1.Name = "Option_1"
        Me.Option_1.Size = New System.Drawing.Size(423, 19)
        Me.Option_1.TabIndex = 4
        Me.Option_1.TabStop = True
        Me.Option_1.Tag = "1"
        Me.Option_1.Text = "Option"
        Me.Option_1.UseVisualStyleBackColor = False
        '
        'Option_0
        '
        Me.Option_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option_0.Location = New System.Drawing.Point(10, 36)
        Me.Option_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Option_0.Name = "Option_0"
        Me.Option_0.Size = New System.Drawing.Size(423, 19)
        Me.Option_0.TabIndex = 0
        Me.Option_0.TabStop = True
        Me.Option_0.Tag = "0"
        Me.Option_0.Text = "Option"
        Me.Option_0.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(442, 135)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 28)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'OKButton
        '
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(442, 99)
        Me.OKButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(73, 28)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = False
        '
        'lblQuestion
        '
        Me.lblQuestion.BackColor = System.Drawing.Color.Transparent
        Me.lblQuestion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblQuestion.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuestion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblQuestion.Location = New System.Drawing.Point(51, 9)
        Me.lblQuestion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(351, 19)
        Me.lblQuestion.TabIndex = 3
        Me.lblQuestion.Text = "Select Choice:"
        Me.lblQuestion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'dlgOptions
        '
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(535, 243)
        Me.Controls.Add(Me.Option_6)
        Me.Controls.Add(Me.Option_5)
        Me.Controls.Add(Me.Option_4)
        Me.Controls.Add(Me.Option_3)
        Me.Controls.Add(Me.Option_2)
        Me.Controls.Add(Me.Option_1)
        Me.Controls.Add(Me.Option_0)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.lblQuestion)
        Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Caption"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
