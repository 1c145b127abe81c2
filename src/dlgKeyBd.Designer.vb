<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgKeyBd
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
        Me.txtEntry = New System.Windows.Forms.TextBox()
        Me.btn65 = New System.Windows.Forms.Button()
        Me.btn1 = New System.Windows.Forms.Button()
        Me.btn66 = New System.Windows.Forms.Button()
        Me.btn0 = New System.Windows.Forms.Button()
        Me.btn67 = New System.Windows.Forms.Button()
        Me.btn68 = New System.Windows.Forms.Button()
        Me.btn69 = New System.Windows.Forms.Button()
        Me.btn74 = New System.Windows.Forms.Button()
        Me.btn73 = New System.Windows.Forms.Button()
        Me.btn72 = New System.Windows.Forms.Button()
        Me.btn71 = New System.Windows.Forms.Button()
        Me.btn70 = New System.Windows.Forms.Button()
        Me.btn79 = New System.Windows.Forms.Button()
        Me.btn78 = New System.Windows.Forms.Button()
        Me.btn77 = New System.Windows.Forms.Button()
        Me.btn76 = New System.Windows.Forms.Button()
        Me.btn75 = New System.Windows.Forms.Button()
        Me.btn84 = New System.Windows.Forms.Button()
        Me.btn83 = New System.Windows.Forms.Button()
        Me.btn82 = New System.Windows.Forms.Button()
        Me.btn81 = New System.Windows.Forms.Button()
        Me.btn80 = New System.Windows.Forms.Button()
        Me.btn89 = New System.Windows.Forms.Button()
        Me.btn88 = New System.Windows.Forms.Button()
        Me.btn87 = New System.Windows.Forms.Button()
        Me.btn86 = New System.Windows.Forms.Button()
        Me.btn85 = New System.Windows.Forms.Button()
        Me.btn58 = New System.Windows.Forms.Button()
        Me.btn32 = New System.Windows.Forms.Button()
        Me.btn8 = New System.Windows.Forms.Button()
        Me.btn90 = New System.Windows.Forms.Button()
        Me.btn57 = New System.Windows.Forms.Button()
        Me.btn56 = New System.Windows.Forms.Button()
        Me.btn55 = New System.Windows.Forms.Button()
        Me.btn54 = New System.Windows.Forms.Button()
        Me.btn53 = New System.Windows.Forms.Button()
        Me.btn52 = New System.Windows.Forms.Button()
        Me.btn51 = New System.Windows.Forms.Button()
        Me.btn50 = New System.Windows.Forms.Button()
        Me.btn49 = New System.Windows.Forms.Button()
        Me.btn46 = New System.Windows.Forms.Button()
        Me.btn48 = New System.Windows.Forms.Button()
        Me.btn44 = New System.Windows.Forms.Button()
        Me.btn47 = New System.Windows.Forms.Button()
        Me.btn42 = New System.Windows.Forms.Button()
        Me.btn92 = New System.Windows.Forms.Button()
        Me.btn63 = New System.Windows.Forms.Button()
        Me.btn13 = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtEntry
        '
        Me.txtEntry.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtEntry.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEntry.Location = New System.Drawing.Point(0, 0)
        Me.txtEntry.Name = "txtEntry"
        Me.txtEntry.Size = New System.Drawing.Size(344, 29)
        Me.txtEntry.TabIndex = 0
        '
        'btn65
        '
        Me.btn65.BackColor = System.Drawing.Color.White
        Me.btn65.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn65.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn65.Location = New System.Drawing.Point(8, 72)
        Me.btn65.Name = "btn65"
        Me.btn65.Size = New System.Drawing.Size(40, 40)
        Me.btn65.TabIndex = 4
        Me.btn65.Tag = "65"
        Me.btn65.Text = "A"
        Me.btn65.UseVisualStyleBackColor = False
        '
        'btn1
        '
        Me.btn1.BackColor = System.Drawing.Color.White
        Me.btn1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn1.Location = New System.Drawing.Point(8, 32)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(80, 40)
        Me.btn1.TabIndex = 1
        Me.btn1.Tag = "1"
        Me.btn1.Text = "SHIFT"
        Me.btn1.UseVisualStyleBackColor = False
        '
        'btn66
        '
        Me.btn66.BackColor = System.Drawing.Color.White
        Me.btn66.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn66.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn66.Location = New System.Drawing.Point(48, 72)
        Me.btn66.Name = "btn66"
        Me.btn66.Size = New System.Drawing.Size(40, 40)
        Me.btn66.TabIndex = 5
        Me.btn66.Tag = "66"
        Me.btn66.Text = "B"
        Me.btn66.UseVisualStyleBackColor = False
        '
        'btn0
        '
        Me.btn0.BackColor = System.Drawing.Color.White
        Me.btn0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn0.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn0.Location = New System.Drawing.Point(88, 32)
        Me.btn0.Name = "btn0"
        Me.btn0.Size = New System.Drawing.Size(80, 40)
        Me.btn0.TabIndex = 2
        Me.btn0.Tag = "0"
        Me.btn0.Text = "FUNCT"
        Me.btn0.UseVisualStyleBackColor = False
        '
        'btn67
        '
        Me.btn67.BackColor = System.Drawing.Color.White
        Me.btn67.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn67.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn67.Location = New System.Drawing.Point(88, 72)
        Me.btn67.Name = "btn67"
        Me.btn67.Size = New System.Drawing.Size(40, 40)
        Me.btn67.TabIndex = 6
        Me.btn67.Tag = "67"
        Me.btn67.Text = "C"
        Me.btn67.UseVisualStyleBackColor = False
        '
        'btn68
        '
        Me.btn68.BackColor = System.Drawing.Color.White
        Me.btn68.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn68.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn68.Location = New System.Drawing.Point(128, 72)
        Me.btn68.Name = "btn68"
        Me.btn68.Size = New System.Drawing.Size(40, 40)
        Me.btn68.TabIndex = 7
        Me.btn68.Tag = "68"
        Me.btn68.Text = "D"
        Me.btn68.UseVisualStyleBackColor = False
        '
        'btn69
        '
        Me.btn69.BackColor = System.Drawing.Color.White
        Me.btn69.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn69.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn69.Location = New System.Drawing.Point(168, 72)
        Me.btn69.Name = "btn69"
        Me.btn69.Size = New System.Drawing.Size(40, 40)
        Me.btn69.TabIndex = 8
        Me.btn69.Tag = "69"
        Me.btn69.Text = "E"
        Me.btn69.UseVisualStyleBackColor = False
        '
        'btn74
        '
        Me.btn74.BackColor = System.Drawing.Color.White
        Me.btn74.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn74.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn74.Location = New System.Drawing.Point(168, 112)
        Me.btn74.Name = "btn74"
        Me.btn74.Size = New System.Drawing.Size(40, 40)
        Me.btn74.TabIndex = 16
        Me.btn74.Tag = "74"
        Me.btn74.Text = "J"
        Me.btn74.UseVisualStyleBackColor = False
        '
        'btn73
        '
        Me.btn73.BackColor = System.Drawing.Color.White
        Me.btn73.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn73.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn73.Location = New System.Drawing.Point(128, 112)
        Me.btn73.Name = "btn73"
        Me.btn73.Size = New System.Drawing.Size(40, 40)
        Me.btn73.TabIndex = 15
        Me.btn73.Tag = "73"
        Me.btn73.Text = "I"
        Me.btn73.UseVisualStyleBackColor = False
        '
        'btn72
        '
        Me.btn72.BackColor = System.Drawing.Color.White
        Me.btn72.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn72.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn72.Location = New System.Drawing.Point(88, 112)
        Me.btn72.Name = "btn72"
        Me.btn72.Size = New System.Drawing.Size(40, 40)
        Me.btn72.TabIndex = 14
        Me.btn72.Tag = "72"
        Me.btn72.Text = "H"
        Me.btn72.UseVisualStyleBackColor = False
        '
        'btn71
        '
        Me.btn71.BackColor = System.Drawing.Color.White
        Me.btn71.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn71.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn71.Location = New System.Drawing.Point(48, 112)
        Me.btn71.Name = "btn71"
        Me.btn71.Size = New System.Drawing.Size(40, 40)
        Me.btn71.TabIndex = 13
        Me.btn71.Tag = "71"
        Me.btn71.Text = "G"
        Me.btn71.UseVisualStyleBackColor = False
        '
        'btn70
        '
        Me.btn70.BackColor = System.Drawing.Color.White
        Me.btn70.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn70.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn70.Location = New System.Drawing.Point(8, 112)
        Me.btn70.Name = "btn70"
        Me.btn70.Size = New System.Drawing.Size(40, 40)
        Me.btn70.TabIndex = 12
        Me.btn70.Tag = "70"
        Me.btn70.Text = "F"
        Me.btn70.UseVisualStyleBackColor = False
        '
        'btn79
        '
        Me.btn79.BackColor = System.Drawing.Color.White
        Me.btn79.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn79.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn79.Location = New System.Drawing.Point(168, 152)
        Me.btn79.Name = "btn79"
        Me.btn79.Size = New System.Drawing.Size(40, 40)
        Me.btn79.TabIndex = 24
        Me.btn79.Tag = "79"
        Me.btn79.Text = "O"
        Me.btn79.UseVisualStyleBackColor = False
        '
        'btn78
        '
        Me.btn78.BackColor = System.Drawing.Color.White
        Me.btn78.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn78.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn78.Location = New System.Drawing.Point(128, 152)
        Me.btn78.Name = "btn78"
        Me.btn78.Size = New System.Drawing.Size(40, 40)
        Me.btn78.TabIndex = 23
        Me.btn78.Tag = "78"
        Me.btn78.Text = "N"
        Me.btn78.UseVisualStyleBackColor = False
        '
        'btn77
        '
        Me.btn77.BackColor = System.Drawing.Color.White
        Me.btn77.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn77.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn77.Location = New System.Drawing.Point(88, 152)
        Me.btn77.Name = "btn77"
        Me.btn77.Size = New System.Drawing.Size(40, 40)
        Me.btn77.TabIndex = 22
        Me.btn77.Tag = "77"
        Me.btn77.Text = "M"
        Me.btn77.UseVisualStyleBackColor = False
        '
        'btn76
        '
        Me.btn76.BackColor = System.Drawing.Color.White
        Me.btn76.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn76.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn76.Location = New System.Drawing.Point(48, 152)
        Me.btn76.Name = "btn76"
        Me.btn76.Size = New System.Drawing.Size(40, 40)
        Me.btn76.TabIndex = 21
        Me.btn76.Tag = "76"
        Me.btn76.Text = "L"
        Me.btn76.UseVisualStyleBackColor = False
        '
        'btn75
        '
        Me.btn75.BackColor = System.Drawing.Color.White
        Me.btn75.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn75.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn75.Location = New System.Drawing.Point(8, 152)
        Me.btn75.Name = "btn75"
        Me.btn75.Size = New System.Drawing.Size(40, 40)
        Me.btn75.TabIndex = 20
        Me.btn75.Tag = "75"
        Me.btn75.Text = "K"
        Me.btn75.UseVisualStyleBackColor = False
        '
        'btn84
        '
        Me.btn84.BackColor = System.Drawing.Color.White
        Me.btn84.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn84.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn84.Location = New System.Drawing.Point(168, 192)
        Me.btn84.Name = "btn84"
        Me.btn84.Size = New System.Drawing.Size(40, 40)
        Me.btn84.TabIndex = 32
        Me.btn84.Tag = "84"
        Me.btn84.Text = "T"
        Me.btn84.UseVisualStyleBackColor = False
        '
        'btn83
        '
        Me.btn83.BackColor = System.Drawing.Color.White
        Me.btn83.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn83.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn83.Location = New System.Drawing.Point(128, 192)
        Me.btn83.Name = "btn83"
        Me.btn83.Size = New System.Drawing.Size(40, 40)
        Me.btn83.TabIndex = 31
        Me.btn83.Tag = "83"
        Me.btn83.Text = "S"
        Me.btn83.UseVisualStyleBackColor = False
        '
        'btn82
        '
        Me.btn82.BackColor = System.Drawing.Color.White
        Me.btn82.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn82.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn82.Location = New System.Drawing.Point(88, 192)
        Me.btn82.Name = "btn82"
        Me.btn82.Size = New System.Drawing.Size(40, 40)
        Me.btn82.TabIndex = 30
        Me.btn82.Tag = "82"
        Me.btn82.Text = "R"
        Me.btn82.UseVisualStyleBackColor = False
        '
        'btn81
        '
        Me.btn81.BackColor = System.Drawing.Color.White
        Me.btn81.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn81.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn81.Location = New System.Drawing.Point(48, 192)
        Me.btn81.Name = "btn81"
        Me.btn81.Size = New System.Drawing.Size(40, 40)
        Me.btn81.TabIndex = 29
        Me.btn81.Tag = "81"
        Me.btn81.Text = "Q"
        Me.btn81.UseVisualStyleBackColor = False
        '
        'btn80
        '
        Me.btn80.BackColor = System.Drawing.Color.White
        Me.btn80.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn80.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn80.Location = New System.Drawing.Point(8, 192)
        Me.btn80.Name = "btn80"
        Me.btn80.Size = New System.Drawing.Size(40, 40)
        Me.btn80.TabIndex = 28
        Me.btn80.Tag = "80"
        Me.btn80.Text = "P"
        Me.btn80.UseVisualStyleBackColor = False
        '
        'btn89
        '
        Me.btn89.BackColor = System.Drawing.Color.White
        Me.btn89.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn89.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn89.Location = New System.Drawing.Point(168, 232)
        Me.btn89.Name = "btn89"
        Me.btn89.Size = New System.Drawing.Size(40, 40)
        Me.btn89.TabIndex = 40
        Me.btn89.Tag = "89"
        Me.btn89.Text = "Y"
        Me.btn89.UseVisualStyleBackColor = False
        '
        'btn88
        '
        Me.btn88.BackColor = System.Drawing.Color.White
        Me.btn88.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn88.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn88.Location = New System.Drawing.Point(128, 232)
        Me.btn88.Name = "btn88"
        Me.btn88.Size = New System.Drawing.Size(40, 40)
        Me.btn88.TabIndex = 39
        Me.btn88.Tag = "88"
        Me.btn88.Text = "X"
        Me.btn88.UseVisualStyleBackColor = False
        '
        'btn87
        '
        Me.btn87.BackColor = System.Drawing.Color.White
        Me.btn87.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn87.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn87.Location = New System.Drawing.Point(88, 232)
        Me.btn87.Name = "btn87"
        Me.btn87.Size = New System.Drawing.Size(40, 40)
        Me.btn87.TabIndex = 38
        Me.btn87.Tag = "87"
        Me.btn87.Text = "W"
        Me.btn87.UseVisualStyleBackColor = False
        '
        'btn86
        '
        Me.btn86.BackColor = System.Drawing.Color.White
        Me.btn86.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn86.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn86.Location = New System.Drawing.Point(48, 232)
        Me.btn86.Name = "btn86"
        Me.btn86.Size = New System.Drawing.Size(40, 40)
        Me.btn86.TabIndex = 37
        Me.btn86.Tag = "86"
        Me.btn86.Text = "V"
        Me.btn86.UseVisualStyleBackColor = False
        '
        'btn85
        '
        Me.btn85.BackColor = System.Drawing.Color.White
        Me.btn85.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn85.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn85.Location = New System.Drawing.Point(8, 232)
        Me.btn85.Name = "btn85"
        Me.btn85.Size = New System.Drawing.Size(40, 40)
        Me.btn85.TabIndex = 36
        Me.btn85.Tag = "85"
        Me.btn85.Text = "U"
        Me.btn85.UseVisualStyleBackColor = False
        '
        'btn58
        '
        Me.btn58.BackColor = System.Drawing.Color.White
        Me.btn58.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn58.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn58.Location = New System.Drawing.Point(8, 272)
        Me.btn58.Name = "btn58"
        Me.btn58.Size = New System.Drawing.Size(40, 40)
        Me.btn58.TabIndex = 43
        Me.btn58.Tag = "58"
        Me.btn58.Text = ":"
        Me.btn58.UseVisualStyleBackColor = False
        '
        'btn32
        '
        Me.btn32.BackColor = System.Drawing.Color.White
        Me.btn32.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn32.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn32.Location = New System.Drawing.Point(48, 272)
        Me.btn32.Name = "btn32"
        Me.btn32.Size = New System.Drawing.Size(120, 40)
        Me.btn32.TabIndex = 44
        Me.btn32.Tag = "32"
        Me.btn32.Text = "SPACE"
        Me.btn32.UseVisualStyleBackColor = False
        '
        'btn8
        '
        Me.btn8.BackColor = System.Drawing.Color.White
        Me.btn8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn8.Location = New System.Drawing.Point(256, 32)
        Me.btn8.Name = "btn8"
        Me.btn8.Size = New System.Drawing.Size(80, 40)
        Me.btn8.TabIndex = 3
        Me.btn8.Tag = "8"
        Me.btn8.Text = "<BACK"
        Me.btn8.UseVisualStyleBackColor = False
        '
        'btn90
        '
        Me.btn90.BackColor = System.Drawing.Color.White
        Me.btn90.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn90.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn90.Location = New System.Drawing.Point(168, 272)
        Me.btn90.Name = "btn90"
        Me.btn90.Size = New System.Drawing.Size(40, 40)
        Me.btn90.TabIndex = 46
        Me.btn90.Tag = "90"
        Me.btn90.Text = "Z"
        Me.btn90.UseVisualStyleBackColor = False
        '
        'btn57
        '
        Me.btn57.BackColor = System.Drawing.Color.White
        Me.btn57.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn57.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn57.Location = New System.Drawing.Point(296, 72)
        Me.btn57.Name = "btn57"
        Me.btn57.Size = New System.Drawing.Size(40, 40)
        Me.btn57.TabIndex = 11
        Me.btn57.Tag = "57"
        Me.btn57.Text = "9"
        Me.btn57.UseVisualStyleBackColor = False
        '
        'btn56
        '
        Me.btn56.BackColor = System.Drawing.Color.White
        Me.btn56.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn56.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn56.Location = New System.Drawing.Point(256, 72)
        Me.btn56.Name = "btn56"
        Me.btn56.Size = New System.Drawing.Size(40, 40)
        Me.btn56.TabIndex = 10
        Me.btn56.Tag = "56"
        Me.btn56.Text = "8"
        Me.btn56.UseVisualStyleBackColor = False
        '
        'btn55
        '
        Me.btn55.BackColor = System.Drawing.Color.White
        Me.btn55.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn55.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn55.Location = New System.Drawing.Point(216, 72)
        Me.btn55.Name = "btn55"
        Me.btn55.Size = New System.Drawing.Size(40, 40)
        Me.btn55.TabIndex = 9
        Me.btn55.Tag = "55"
        Me.btn55.Text = "7"
        Me.btn55.UseVisualStyleBackColor = False
        '
        'btn54
        '
        Me.btn54.BackColor = System.Drawing.Color.White
        Me.btn54.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn54.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn54.Location = New System.Drawing.Point(296, 112)
        Me.btn54.Name = "btn54"
        Me.btn54.Size = New System.Drawing.Size(40, 40)
        Me.btn54.TabIndex = 19
        Me.btn54.Tag = "54"
        Me.btn54.Text = "6"
        Me.btn54.UseVisualStyleBackColor = False
        '
        'btn53
        '
        Me.btn53.BackColor = System.Drawing.Color.White
        Me.btn53.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn53.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn53.Location = New System.Drawing.Point(256, 112)
        Me.btn53.Name = "btn53"
        Me.btn53.Size = New System.Drawing.Size(40, 40)
        Me.btn53.TabIndex = 18
        Me.btn53.Tag = "53"
        Me.btn53.Text = "5"
        Me.btn53.UseVisualStyleBackColor = False
        '
        'btn52
        '
        Me.btn52.BackColor = System.Drawing.Color.White
        Me.btn52.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn52.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn52.Location = New System.Drawing.Point(216, 112)
        Me.btn52.Name = "btn52"
        Me.btn52.Size = New System.Drawing.Size(40, 40)
        Me.btn52.TabIndex = 17
        Me.btn52.Tag = "52"
        Me.btn52.Text = "4"
        Me.btn52.UseVisualStyleBackColor = False
        '
        'btn51
        '
        Me.btn51.BackColor = System.Drawing.Color.White
        Me.btn51.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn51.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn51.Location = New System.Drawing.Point(296, 152)
        Me.btn51.Name = "btn51"
        Me.btn51.Size = New System.Drawing.Size(40, 40)
        Me.btn51.TabIndex = 27
        Me.btn51.Tag = "51"
        Me.btn51.Text = "3"
        Me.btn51.UseVisualStyleBackColor = False
        '
        'btn50
        '
        Me.btn50.BackColor = System.Drawing.Color.White
        Me.btn50.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn50.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn50.Location = New System.Drawing.Point(256, 152)
        Me.btn50.Name = "btn50"
        Me.btn50.Size = New System.Drawing.Size(40, 40)
        Me.btn50.TabIndex = 26
        Me.btn50.Tag = "50"
        Me.btn50.Text = "2"
        Me.btn50.UseVisualStyleBackColor = False
        '
        'btn49
        '
        Me.btn49.BackColor = System.Drawing.Color.White
        Me.btn49.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn49.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn49.Location = New System.Drawing.Point(216, 152)
        Me.btn49.Name = "btn49"
        Me.btn49.Size = New System.Drawing.Size(40, 40)
        Me.btn49.TabIndex = 25
        Me.btn49.Tag = "49"
        Me.btn49.Text = "1"
        Me.btn49.UseVisualStyleBackColor = False
        '
        'btn46
        '
        Me.btn46.BackColor = System.Drawing.Color.White
        Me.btn46.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn46.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn46.Location = New System.Drawing.Point(216, 192)
        Me.btn46.Name = "btn46"
        Me.btn46.Size = New System.Drawing.Size(40, 40)
        Me.btn46.TabIndex = 33
        Me.btn46.Tag = "46"
        Me.btn46.Text = "."
        Me.btn46.UseVisualStyleBackColor = False
        '
        'btn48
        '
        Me.btn48.BackColor = System.Drawing.Color.White
        Me.btn48.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn48.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn48.Location = New System.Drawing.Point(256, 192)
        Me.btn48.Name = "btn48"
        Me.btn48.Size = New System.Drawing.Size(40, 40)
        Me.btn48.TabIndex = 34
        Me.btn48.Tag = "48"
        Me.btn48.Text = "0"
        Me.btn48.UseVisualStyleBackColor = False
        '
        'btn44
        '
        Me.btn44.BackColor = System.Drawing.Color.White
        Me.btn44.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn44.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn44.Location = New System.Drawing.Point(216, 232)
        Me.btn44.Name = "btn44"
        Me.btn44.Size = New System.Drawing.Size(40, 40)
        Me.btn44.TabIndex = 41
        Me.btn44.Tag = "44"
        Me.btn44.Text = ","
        Me.btn44.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn44.UseVisualStyleBackColor = False
        '
        'btn47
        '
        Me.btn47.BackColor = System.Drawing.Color.White
        Me.btn47.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn47.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn47.Location = New System.Drawing.Point(256, 232)
        Me.btn47.Name = "btn47"
        Me.btn47.Size = New System.Drawing.Size(40, 40)
        Me.btn47.TabIndex = 42
        Me.btn47.Tag = "47"
        Me.btn47.Text = "/"
        Me.btn47.UseVisualStyleBackColor = False
        '
        'btn42
        '
        Me.btn42.BackColor = System.Drawing.Color.White
        Me.btn42.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn42.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn42.Location = New System.Drawing.Point(216, 272)
        Me.btn42.Name = "btn42"
        Me.btn42.Size = New System.Drawing.Size(40, 40)
        Me.btn42.TabIndex = 47
        Me.btn42.Tag = "42"
        Me.btn42.Text = "*"
        Me.btn42.UseVisualStyleBackColor = False
        '
        'btn92
        '
        Me.btn92.BackColor = System.Drawing.Color.White
        Me.btn92.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn92.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn92.Location = New System.Drawing.Point(256, 272)
        Me.btn92.Name = "btn92"
        Me.btn92.Size = New System.Drawing.Size(40, 40)
        Me.btn92.TabIndex = 48
        Me.btn92.Tag = "92"
        Me.btn92.Text = "\"
        Me.btn92.UseVisualStyleBackColor = False
        '
        'btn63
        '
        Me.btn63.BackColor = System.Drawing.Color.White
        Me.btn63.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn63.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn63.Location = New System.Drawing.Point(296, 272)
        Me.btn63.Name = "btn63"
        Me.btn63.Size = New System.Drawing.Size(40, 40)
        Me.btn63.TabIndex = 49
        Me.btn63.Tag = "63"
        Me.btn63.Text = "?"
        Me.btn63.UseVisualStyleBackColor = False
        '
        'btn13
        '
        Me.btn13.BackColor = System.Drawing.Color.White
        Me.btn13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn13.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn13.Location = New System.Drawing.Point(296, 192)
        Me.btn13.Name = "btn13"
        Me.btn13.Size = New System.Drawing.Size(40, 80)
        Me.btn13.TabIndex = 35
        Me.btn13.Tag = "13"
        Me.btn13.Text = "<"
        Me.btn13.UseVisualStyleBackColor = False
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(168, 32)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(88, 40)
        Me.lblStatus.TabIndex = 49
        Me.lblStatus.Text = "Status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dlgKeyBd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(344, 320)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btn13)
        Me.Controls.Add(Me.btn63)
        Me.Controls.Add(Me.btn92)
        Me.Controls.Add(Me.btn42)
        Me.Controls.Add(Me.btn47)
        Me.Controls.Add(Me.btn44)
        Me.Controls.Add(Me.btn48)
        Me.Controls.Add(Me.btn46)
        Me.Controls.Add(Me.btn51)
        Me.Controls.Add(Me.btn50)
        Me.Controls.Add(Me.btn49)
        Me.Controls.Add(Me.btn54)
        Me.Controls.Add(Me.btn53)
        Me.Controls.Add(Me.btn52)
        Me.Controls.Add(Me.btn57)
        Me.Controls.Add(Me.btn56)
        Me.Controls.Add(Me.btn55)
        Me.Controls.Add(Me.btn90)
        Me.Controls.Add(Me.btn8)
        Me.Controls.Add(Me.btn32)
        Me.Controls.Add(Me.btn58)
        Me.Controls.Add(Me.btn89)
        Me.Controls.Add(Me.btn88)
        Me.Controls.Add(Me.btn87)
        Me.Controls.Add(Me.btn86)
        Me.Controls.Add(Me.btn85)
        Me.Controls.Add(Me.btn84)
        Me.Controls.Add(Me.btn83)
        Me.Controls.Add(Me.btn82)
        Me.Controls.Add(Me.btn81)
        Me.Controls.Add(Me.btn80)
        Me.Controls.Add(Me.btn79)
        Me.Controls.Add(Me.btn78)
        Me.Controls.Add(Me.btn77)
        Me.Controls.Add(Me.btn76)
        Me.Controls.Add(Me.btn75)
        Me.Controls.Add(Me.btn74)
        Me.Controls.Add(Me.btn73)
        Me.Controls.Add(Me.btn72)
        Me.Controls.Add(Me.btn71)
        Me.Controls.Add(Me.btn70)
        Me.Controls.Add(Me.btn69)
        Me.Controls.Add(Me.btn68)
        Me.Controls.Add(Me.btn67)
        Me.Controls.Add(Me.btn0)
        Me.Controls.Add(Me.btn66)
        Me.Controls.Add(Me.btn1)
        Me.Controls.Add(Me.btn65)
        Me.Controls.Add(Me.txtEntry)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgKeyBd"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PopUp Keyboard"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtEntry As System.Windows.Forms.TextBox
    Friend WithEvents btn65 As System.Windows.Forms.Button
    Friend WithEvents btn1 As System.Windows.Forms.Button
    Friend WithEvents btn66 As System.Windows.Forms.Button
    Friend WithEvents btn0 As System.Windows.Forms.Button
    Friend WithEvents btn67 As System.Windows.Forms.Button
    Friend WithEvents btn68 As System.Windows.Forms.Button
    Friend WithEvents btn69 As System.Windows.Forms.Button
    Friend WithEvents btn74 As System.Windows.Forms.Button
    Friend WithEvents btn73 As System.Windows.Forms.Button
    Friend WithEvents btn72 As System.Windows.Forms.Button
    Friend WithEvents btn71 As System.Windows.Forms.Button
    Friend WithEvents btn70 As System.Windows.Forms.Button
    Friend WithEvents btn79 As System.Windows.Forms.Button
    Friend WithEvents btn78 As System.Windows.Forms.Button
    Friend WithEvents btn77 As System.Windows.Forms.Button
    Friend WithEvents btn76 As System.Windows.Forms.Button
    Friend WithEvents btn75 As System.Windows.Forms.Button
    Friend WithEvents btn84 As System.Windows.Forms.Button
    Friend WithEvents btn83 As System.Windows.Forms.Button
    Friend WithEvents btn82 As System.Windows.Forms.Button
    Friend WithEvents btn81 As System.Windows.Forms.Button
    Friend WithEvents btn80 As System.Windows.Forms.Button
    Friend WithEvents btn89 As System.Windows.Forms.Button
    Friend WithEvents btn88 As System.Windows.Forms.Button
    Friend WithEvents btn87 As System.Windows.Forms.Button
    Friend WithEvents btn86 As System.Windows.Forms.Button
    Friend WithEvents btn85 As System.Windows.Forms.Button
    Friend WithEvents btn58 As System.Windows.Forms.Button
    Friend WithEvents btn32 As System.Windows.Forms.Button
    Friend WithEvents btn8 As System.Windows.Forms.Button
    Friend WithEvents btn90 As System.Windows.Forms.Button
    Friend WithEvents btn57 As System.Windows.Forms.Button
    Friend WithEvents btn56 As System.Windows.Forms.Button
    Friend WithEvents btn55 As System.Windows.Forms.Button
    Friend WithEvents btn54 As System.Windows.Forms.Button
    Friend WithEvents btn53 As System.Windows.Forms.Button
    Friend WithEvents btn52 As System.Windows.Forms.Button
    Friend WithEvents btn51 As System.Windows.Forms.Button
    Friend WithEvents btn50 As System.Windows.Forms.Button
    Friend WithEvents btn49 As System.Windows.Forms.Button
    Friend WithEvents btn46 As System.Windows.Forms.Button
    Friend WithEvents btn48 As System.Windows.Forms.Button
    Friend WithEvents btn44 As System.Windows.Forms.Button
    Friend WithEvents btn47 As System.Windows.Forms.Button
    Friend WithEvents btn42 As System.Windows.Forms.Button
    Friend WithEvents btn92 As System.Windows.Forms.Button
    Friend WithEvents btn63 As System.Windows.Forms.Button
    Friend WithEvents btn13 As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
