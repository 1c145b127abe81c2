<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSortOpt
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Option1_6 As System.Windows.Forms.RadioButton
    Public WithEvents Option1_5 As System.Windows.Forms.RadioButton
    Public WithEvents Option1_4 As System.Windows.Forms.RadioButton
    Public WithEvents Option1_3 As System.Windows.Forms.RadioButton
    Public WithEvents Option1_2 As System.Windows.Forms.RadioButton
    Public WithEvents Option1_1 As System.Windows.Forms.RadioButton
    Public WithEvents Option1_0 As System.Windows.Forms.RadioButton
    Public WithEvents Cancel_Button As System.Windows.Forms.Button
    Public WithEvents OKButton As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Option1_6 = New System.Windows.Forms.RadioButton()
        Me.Option1_5 = New System.Windows.Forms.RadioButton()
        Me.Option1_4 = New System.Windows.Forms.RadioButton()
        Me.Option1_3 = New System.Windows.Forms.RadioButton()
        Me.Option1_2 = New System.Windows.Forms.RadioButton()
        Me.Option1_1 = New System.Windows.Forms.RadioButton()
        Me.Option1_0 = New System.Windows.Forms.RadioButton()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Option1_6
        '
        Me.Option1_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1_6.Location = New System.Drawing.Point(8, 176)
        Me.Option1_6.Name = "Option1_6"
        Me.Option1_6.Size = New System.Drawing.Size(145, 17)
        Me.Option1_6.TabIndex = 9
        Me.Option1_6.TabStop = True
        Me.Option1_6.Text = "Elevation Difference"
        Me.Option1_6.UseVisualStyleBackColor = False
        '
        'Option1_5
        '
        Me.Option1_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1_5.Location = New System.Drawing.Point(8, 152)
        Me.Option1_5.Name = "Option1_5"
        Me.Option1_5.Size = New System.Drawing.Size(145, 17)
        Me.Option1_5.TabIndex = 8
        Me.Option1_5.TabStop = True
        Me.Option1_5.Text = "Distance"
        Me.Option1_5.UseVisualStyleBackColor = False
        '
        'Option1_4
        '
        Me.Option1_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1_4.Location = New System.Drawing.Point(8, 128)
        Me.Option1_4.Name = "Option1_4"
        Me.Option1_4.Size = New System.Drawing.Size(153, 17)
        Me.Option1_4.TabIndex = 7
        Me.Option1_4.TabStop = True
        Me.Option1_4.Text = "Date && Time"
        Me.Option1_4.UseVisualStyleBackColor = False
        '
        'Option1_3
        '
        Me.Option1_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1_3.Location = New System.Drawing.Point(8, 104)
        Me.Option1_3.Name = "Option1_3"
        Me.Option1_3.Size = New System.Drawing.Size(153, 17)
        Me.Option1_3.TabIndex = 6
        Me.Option1_3.TabStop = True
        Me.Option1_3.Text = "To Designation"
        Me.Option1_3.UseVisualStyleBackColor = False
        '
        'Option1_2
        '
        Me.Option1_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1_2.Location = New System.Drawing.Point(8, 80)
        Me.Option1_2.Name = "Option1_2"
        Me.Option1_2.Size = New System.Drawing.Size(161, 17)
        Me.Option1_2.TabIndex = 2
        Me.Option1_2.TabStop = True
        Me.Option1_2.Text = "To SPSN"
        Me.Option1_2.UseVisualStyleBackColor = False
        '
        'Option1_1
        '
        Me.Option1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1_1.Location = New System.Drawing.Point(8, 56)
        Me.Option1_1.Name = "Option1_1"
        Me.Option1_1.Size = New System.Drawing.Size(161, 17)
        Me.Option1_1.TabIndex = 1
        Me.Option1_1.TabStop = True
        Me.Option1_1.Text = "From Designation"
        Me.Option1_1.UseVisualStyleBackColor = False
        '
        'Option1_0
        '
        Me.Option1_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Option1_0.Checked = True
        Me.Option1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1_0.Location = New System.Drawing.Point(8, 32)
        Me.Option1_0.Name = "Option1_0"
        Me.Option1_0.Size = New System.Drawing.Size(153, 17)
        Me.Option1_0.TabIndex = 0
        Me.Option1_0.TabStop = True
        Me.Option1_0.Text = "From SPSN"
        Me.Option1_0.UseVisualStyleBackColor = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel_Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel_Button.Location = New System.Drawing.Point(192, 120)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(81, 25)
        Me.Cancel_Button.TabIndex = 4
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = False
        '
        'OKButton
        '
        Me.OKButton.BackColor = System.Drawing.SystemColors.Control
        Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKButton.Location = New System.Drawing.Point(192, 88)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(81, 25)
        Me.OKButton.TabIndex = 3
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(48, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 17)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Sort By:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'dlgSortOpt
        '
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(289, 216)
        Me.Controls.Add(Me.Option1_6)
        Me.Controls.Add(Me.Option1_5)
        Me.Controls.Add(Me.Option1_4)
        Me.Controls.Add(Me.Option1_3)
        Me.Controls.Add(Me.Option1_2)
        Me.Controls.Add(Me.Option1_1)
        Me.Controls.Add(Me.Option1_0)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSortOpt"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create Run List"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
