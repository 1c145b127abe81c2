<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBrowser
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents tbBtnBack As System.Windows.Forms.ToolStripButton
    Public WithEvents tbBtnForward As System.Windows.Forms.ToolStripButton
    Public WithEvents tbBtnRefresh As System.Windows.Forms.ToolStripButton
    Public WithEvents tbBtnHome As System.Windows.Forms.ToolStripButton
    Public WithEvents tbBtnStop As System.Windows.Forms.ToolStripButton
    Public WithEvents tbBtnAdd As System.Windows.Forms.ToolStripButton
    Public WithEvents tbBtnSearch As System.Windows.Forms.ToolStripButton
    Public WithEvents tbToolBar As System.Windows.Forms.ToolStrip
    Public WithEvents brwWebBrowser As System.Windows.Forms.WebBrowser
    Public WithEvents timTimer As System.Windows.Forms.Timer
    Public WithEvents cboAddress As System.Windows.Forms.ComboBox
    Public WithEvents lblAddress As System.Windows.Forms.Label
    Public WithEvents picAddress As System.Windows.Forms.Panel
    Public WithEvents imlIcons As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBrowser))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cboAddress = New System.Windows.Forms.ComboBox()
        Me.btnPhoto = New System.Windows.Forms.Button()
        Me.btnNeighbor = New System.Windows.Forms.Button()
        Me.cmdGoogleView = New System.Windows.Forms.Button()
        Me.tbToolBar = New System.Windows.Forms.ToolStrip()
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.tbBtnAdd = New System.Windows.Forms.ToolStripButton()
        Me.tbBtnBack = New System.Windows.Forms.ToolStripButton()
        Me.tbBtnForward = New System.Windows.Forms.ToolStripButton()
        Me.tbBtnRefresh = New System.Windows.Forms.ToolStripButton()
        Me.tbBtnPrint = New System.Windows.Forms.ToolStripButton()
        Me.tbBtnHome = New System.Windows.Forms.ToolStripButton()
        Me.tbBtnSearch = New System.Windows.Forms.ToolStripButton()
        Me.tbBtnStop = New System.Windows.Forms.ToolStripButton()
        Me.brwWebBrowser = New System.Windows.Forms.WebBrowser()
        Me.timTimer = New System.Windows.Forms.Timer(Me.components)
        Me.picAddress = New System.Windows.Forms.Panel()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.btnF1 = New System.Windows.Forms.Button()
        Me.btnF2 = New System.Windows.Forms.Button()
        Me.btnF3 = New System.Windows.Forms.Button()
        Me.btnF4 = New System.Windows.Forms.Button()
        Me.txtPids = New System.Windows.Forms.TextBox()
        Me.btnF5 = New System.Windows.Forms.Button()
        Me.timRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.tbToolBar.SuspendLayout()
        Me.picAddress.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboAddress
        '
        Me.cboAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAddress.BackColor = System.Drawing.SystemColors.Window
        Me.cboAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAddress.Location = New System.Drawing.Point(62, 4)
        Me.cboAddress.Name = "cboAddress"
        Me.cboAddress.Size = New System.Drawing.Size(1303, 22)
        Me.cboAddress.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.cboAddress, "Web address")
        '
        'btnPhoto
        '
        Me.btnPhoto.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPhoto.Location = New System.Drawing.Point(811, 37)
        Me.btnPhoto.Name = "btnPhoto"
        Me.btnPhoto.Size = New System.Drawing.Size(27, 25)
        Me.btnPhoto.TabIndex = 11
        Me.btnPhoto.Text = "P"
        Me.ToolTip1.SetToolTip(Me.btnPhoto, "IDB Photo(s)")
        Me.btnPhoto.UseVisualStyleBackColor = True
        '
        'btnNeighbor
        '
        Me.btnNeighbor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNeighbor.Location = New System.Drawing.Point(877, 37)
        Me.btnNeighbor.Name = "btnNeighbor"
        Me.btnNeighbor.Size = New System.Drawing.Size(27, 25)
        Me.btnNeighbor.TabIndex = 13
        Me.btnNeighbor.Text = "N"
        Me.ToolTip1.SetToolTip(Me.btnNeighbor, "Neighbor List")
        Me.btnNeighbor.UseVisualStyleBackColor = True
        '
        'cmdGoogleView
        '
        Me.cmdGoogleView.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGoogleView.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdGoogleView.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGoogleView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGoogleView.Image = CType(resources.GetObject("cmdGoogleView.Image"), System.Drawing.Image)
        Me.cmdGoogleView.Location = New System.Drawing.Point(910, 34)
        Me.cmdGoogleView.Name = "cmdGoogleView"
        Me.cmdGoogleView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdGoogleView.Size = New System.Drawing.Size(33, 30)
        Me.cmdGoogleView.TabIndex = 14
        Me.cmdGoogleView.TabStop = False
        Me.cmdGoogleView.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdGoogleView, "Display in Google Earth")
        Me.cmdGoogleView.UseVisualStyleBackColor = False
        '
        'tbToolBar
        '
        Me.tbToolBar.Dock = System.Windows.Forms.DockStyle.None
        Me.tbToolBar.ImageList = Me.imlIcons
        Me.tbToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbBtnAdd, Me.tbBtnBack, Me.tbBtnForward, Me.tbBtnRefresh, Me.tbBtnPrint, Me.tbBtnHome, Me.tbBtnSearch, Me.tbBtnStop})
        Me.tbToolBar.Location = New System.Drawing.Point(0, 34)
        Me.tbToolBar.Name = "tbToolBar"
        Me.tbToolBar.Size = New System.Drawing.Size(252, 34)
        Me.tbToolBar.TabIndex = 3
        '
        'imlIcons
        '
        Me.imlIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlIcons.ImageSize = New System.Drawing.Size(24, 24)
        Me.imlIcons.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        '
        'tbBtnAdd
        '
        Me.tbBtnAdd.AutoSize = False
        Me.tbBtnAdd.Image = CType(resources.GetObject("tbBtnAdd.Image"), System.Drawing.Image)
        Me.tbBtnAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbBtnAdd.Name = "tbBtnAdd"
        Me.tbBtnAdd.Size = New System.Drawing.Size(31, 31)
        Me.tbBtnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbBtnAdd.ToolTipText = "Save URL"
        '
        'tbBtnBack
        '
        Me.tbBtnBack.AutoSize = False
        Me.tbBtnBack.Image = CType(resources.GetObject("tbBtnBack.Image"), System.Drawing.Image)
        Me.tbBtnBack.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbBtnBack.Name = "tbBtnBack"
        Me.tbBtnBack.Size = New System.Drawing.Size(31, 31)
        Me.tbBtnBack.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbBtnBack.ToolTipText = "Back"
        '
        'tbBtnForward
        '
        Me.tbBtnForward.AutoSize = False
        Me.tbBtnForward.Image = CType(resources.GetObject("tbBtnForward.Image"), System.Drawing.Image)
        Me.tbBtnForward.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbBtnForward.Name = "tbBtnForward"
        Me.tbBtnForward.Size = New System.Drawing.Size(31, 31)
        Me.tbBtnForward.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbBtnForward.ToolTipText = "Forward"
        '
        'tbBtnRefresh
        '
        Me.tbBtnRefresh.AutoSize = False
        Me.tbBtnRefresh.Image = CType(resources.GetObject("tbBtnRefresh.Image"), System.Drawing.Image)
        Me.tbBtnRefresh.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbBtnRefresh.Name = "tbBtnRefresh"
        Me.tbBtnRefresh.Size = New System.Drawing.Size(31, 31)
        Me.tbBtnRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbBtnRefresh.ToolTipText = "Stop"
        '
        'tbBtnPrint
        '
        Me.tbBtnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbBtnPrint.Image = CType(resources.GetObject("tbBtnPrint.Image"), System.Drawing.Image)
        Me.tbBtnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbBtnPrint.Name = "tbBtnPrint"
        Me.tbBtnPrint.Size = New System.Drawing.Size(23, 31)
        Me.tbBtnPrint.Text = "tbBtnPring"
        '
        'tbBtnHome
        '
        Me.tbBtnHome.AutoSize = False
        Me.tbBtnHome.Image = CType(resources.GetObject("tbBtnHome.Image"), System.Drawing.Image)
        Me.tbBtnHome.Name = "tbBtnHome"
        Me.tbBtnHome.Size = New System.Drawing.Size(31, 31)
        Me.tbBtnHome.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbBtnHome.ToolTipText = "Refresh"
        '
        'tbBtnSearch
        '
        Me.tbBtnSearch.AutoSize = False
        Me.tbBtnSearch.Image = CType(resources.GetObject("tbBtnSearch.Image"), System.Drawing.Image)
        Me.tbBtnSearch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbBtnSearch.Name = "tbBtnSearch"
        Me.tbBtnSearch.Size = New System.Drawing.Size(31, 31)
        Me.tbBtnSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbBtnSearch.ToolTipText = "Search"
        '
        'tbBtnStop
        '
        Me.tbBtnStop.AutoSize = False
        Me.tbBtnStop.Image = CType(resources.GetObject("tbBtnStop.Image"), System.Drawing.Image)
        Me.tbBtnStop.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbBtnStop.Name = "tbBtnStop"
        Me.tbBtnStop.Size = New System.Drawing.Size(31, 31)
        Me.tbBtnStop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbBtnStop.ToolTipText = "Stop"
        '
        'brwWebBrowser
        '
        Me.brwWebBrowser.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.brwWebBrowser.Location = New System.Drawing.Point(0, 68)
        Me.brwWebBrowser.Name = "brwWebBrowser"
        Me.brwWebBrowser.ScriptErrorsSuppressed = True
        Me.brwWebBrowser.Size = New System.Drawing.Size(1365, 817)
        Me.brwWebBrowser.TabIndex = 0
        '
        'timTimer
        '
        Me.timTimer.Interval = 5
        '
        'picAddress
        '
        Me.picAddress.BackColor = System.Drawing.SystemColors.Control
        Me.picAddress.Controls.Add(Me.cboAddress)
        Me.picAddress.Controls.Add(Me.lblAddress)
        Me.picAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.picAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAddress.Location = New System.Drawing.Point(0, 0)
        Me.picAddress.Name = "picAddress"
        Me.picAddress.Size = New System.Drawing.Size(1365, 31)
        Me.picAddress.TabIndex = 4
        '
        'lblAddress
        '
        Me.lblAddress.BackColor = System.Drawing.SystemColors.Control
        Me.lblAddress.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAddress.Location = New System.Drawing.Point(3, 4)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(53, 17)
        Me.lblAddress.TabIndex = 1
        Me.lblAddress.Tag = "&Address:"
        Me.lblAddress.Text = "&Address:"
        '
        'btnF1
        '
        Me.btnF1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF1.Location = New System.Drawing.Point(255, 37)
        Me.btnF1.Name = "btnF1"
        Me.btnF1.Size = New System.Drawing.Size(110, 25)
        Me.btnF1.TabIndex = 5
        Me.btnF1.Text = "Function 1"
        Me.btnF1.UseVisualStyleBackColor = True
        '
        'btnF2
        '
        Me.btnF2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF2.Location = New System.Drawing.Point(365, 37)
        Me.btnF2.Name = "btnF2"
        Me.btnF2.Size = New System.Drawing.Size(110, 25)
        Me.btnF2.TabIndex = 6
        Me.btnF2.Text = "Function 2"
        Me.btnF2.UseVisualStyleBackColor = True
        '
        'btnF3
        '
        Me.btnF3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF3.Location = New System.Drawing.Point(475, 37)
        Me.btnF3.Name = "btnF3"
        Me.btnF3.Size = New System.Drawing.Size(110, 25)
        Me.btnF3.TabIndex = 7
        Me.btnF3.Text = "Function 3"
        Me.btnF3.UseVisualStyleBackColor = True
        '
        'btnF4
        '
        Me.btnF4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF4.Location = New System.Drawing.Point(585, 37)
        Me.btnF4.Name = "btnF4"
        Me.btnF4.Size = New System.Drawing.Size(110, 25)
        Me.btnF4.TabIndex = 8
        Me.btnF4.Text = "Function 4"
        Me.btnF4.UseVisualStyleBackColor = True
        Me.btnF4.Visible = False
        '
        'txtPids
        '
        Me.txtPids.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPids.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPids.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPids.Location = New System.Drawing.Point(949, 36)
        Me.txtPids.Name = "txtPids"
        Me.txtPids.Size = New System.Drawing.Size(404, 26)
        Me.txtPids.TabIndex = 9
        '
        'btnF5
        '
        Me.btnF5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF5.Location = New System.Drawing.Point(695, 37)
        Me.btnF5.Name = "btnF5"
        Me.btnF5.Size = New System.Drawing.Size(110, 25)
        Me.btnF5.TabIndex = 10
        Me.btnF5.Text = "Function 5"
        Me.btnF5.UseVisualStyleBackColor = True
        '
        'timRefresh
        '
        Me.timRefresh.Interval = 880000
        '
        'frmBrowser
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1365, 885)
        Me.Controls.Add(Me.cmdGoogleView)
        Me.Controls.Add(Me.btnNeighbor)
        Me.Controls.Add(Me.btnPhoto)
        Me.Controls.Add(Me.btnF5)
        Me.Controls.Add(Me.txtPids)
        Me.Controls.Add(Me.btnF4)
        Me.Controls.Add(Me.btnF3)
        Me.Controls.Add(Me.btnF2)
        Me.Controls.Add(Me.btnF1)
        Me.Controls.Add(Me.tbToolBar)
        Me.Controls.Add(Me.brwWebBrowser)
        Me.Controls.Add(Me.picAddress)
        Me.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frmBrowser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.tbToolBar.ResumeLayout(False)
        Me.tbToolBar.PerformLayout()
        Me.picAddress.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbBtnPrint As ToolStripButton
    Friend WithEvents btnF1 As Button
    Friend WithEvents btnF2 As Button
    Friend WithEvents btnF3 As Button
    Friend WithEvents btnF4 As Button
    Friend WithEvents txtPids As TextBox
    Friend WithEvents btnF5 As Button
    Friend WithEvents timRefresh As Timer
    Friend WithEvents btnPhoto As Button
    Friend WithEvents btnNeighbor As Button
    Public WithEvents cmdGoogleView As Button
End Class
