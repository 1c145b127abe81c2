<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlotTrans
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

    Public WithEvents mnuPlot As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuGPPC As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuInverse As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuGoto As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuZoomIn As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuZoomOut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFind As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPrintView As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPrintProj As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPltNum As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPltPID As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPltDes As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPlotGridTks As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPltTitle As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPlotOptions As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public Cdl1Font As System.Windows.Forms.FontDialog
    Friend WithEvents PrintForm1 As Microsoft.VisualBasic.PowerPacks.Printing.PrintForm
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents GPPC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Inverse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Closeup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Eyelevel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Horizontal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Web As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPtData As System.Windows.Forms.ToolStripMenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPlotTrans))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cdl1Font = New System.Windows.Forms.FontDialog()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnuPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGPPC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInverse = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFind = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintProj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPlotOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPltNum = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPltPID = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPltDes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPlotGridTks = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPltTitle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintForm1 = New Microsoft.VisualBasic.PowerPacks.Printing.PrintForm(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GPPC = New System.Windows.Forms.ToolStripMenuItem()
        Me.Inverse = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPtData = New System.Windows.Forms.ToolStripMenuItem()
        Me.Closeup = New System.Windows.Forms.ToolStripMenuItem()
        Me.Eyelevel = New System.Windows.Forms.ToolStripMenuItem()
        Me.Horizontal = New System.Windows.Forms.ToolStripMenuItem()
        Me.Web = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPlot, Me.mnuZoomIn, Me.mnuGoto, Me.mnuZoomOut, Me.mnuFind, Me.mnuPrint, Me.mnuOptions, Me.mnuHelp, Me.mnuExit})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(710, 24)
        Me.MainMenu1.TabIndex = 1
        '
        'mnuPlot
        '
        Me.mnuPlot.Name = "mnuPlot"
        Me.mnuPlot.Size = New System.Drawing.Size(40, 20)
        Me.mnuPlot.Text = "Plot"
        '
        'mnuZoomIn
        '
        Me.mnuZoomIn.Name = "mnuZoomIn"
        Me.mnuZoomIn.Size = New System.Drawing.Size(64, 20)
        Me.mnuZoomIn.Text = "Zoom In"
        '
        'mnuGoto
        '
        Me.mnuGoto.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEdit, Me.mnuGPPC, Me.mnuInverse, Me.mnuSep1, Me.mnuDelete})
        Me.mnuGoto.Name = "mnuGoto"
        Me.mnuGoto.Size = New System.Drawing.Size(45, 20)
        Me.mnuGoto.Text = "Goto"
        Me.mnuGoto.Visible = False
        '
        'mnuEdit
        '
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(111, 22)
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuGPPC
        '
        Me.mnuGPPC.Name = "mnuGPPC"
        Me.mnuGPPC.Size = New System.Drawing.Size(111, 22)
        Me.mnuGPPC.Text = "&GPPC"
        '
        'mnuInverse
        '
        Me.mnuInverse.Name = "mnuInverse"
        Me.mnuInverse.Size = New System.Drawing.Size(111, 22)
        Me.mnuInverse.Text = "&Inverse"
        '
        'mnuSep1
        '
        Me.mnuSep1.Name = "mnuSep1"
        Me.mnuSep1.Size = New System.Drawing.Size(108, 6)
        '
        'mnuDelete
        '
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(111, 22)
        Me.mnuDelete.Text = "Delete"
        '
        'mnuZoomOut
        '
        Me.mnuZoomOut.Name = "mnuZoomOut"
        Me.mnuZoomOut.Size = New System.Drawing.Size(74, 20)
        Me.mnuZoomOut.Text = "Zoom Out"
        '
        'mnuFind
        '
        Me.mnuFind.Name = "mnuFind"
        Me.mnuFind.Size = New System.Drawing.Size(42, 20)
        Me.mnuFind.Text = "&Find"
        '
        'mnuPrint
        '
        Me.mnuPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrintView, Me.mnuPrintProj})
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(44, 20)
        Me.mnuPrint.Text = "Print"
        '
        'mnuPrintView
        '
        Me.mnuPrintView.Name = "mnuPrintView"
        Me.mnuPrintView.Size = New System.Drawing.Size(111, 22)
        Me.mnuPrintView.Text = "&View"
        '
        'mnuPrintProj
        '
        Me.mnuPrintProj.Name = "mnuPrintProj"
        Me.mnuPrintProj.Size = New System.Drawing.Size(111, 22)
        Me.mnuPrintProj.Text = "&Project"
        '
        'mnuOptions
        '
        Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPlotOptions})
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(61, 20)
        Me.mnuOptions.Text = "&Options"
        '
        'mnuPlotOptions
        '
        Me.mnuPlotOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPltNum, Me.mnuPltPID, Me.mnuPltDes, Me.mnuPlotGridTks, Me.mnuPltTitle})
        Me.mnuPlotOptions.Name = "mnuPlotOptions"
        Me.mnuPlotOptions.Size = New System.Drawing.Size(95, 22)
        Me.mnuPlotOptions.Text = "Plot"
        '
        'mnuPltNum
        '
        Me.mnuPltNum.Name = "mnuPltNum"
        Me.mnuPltNum.Size = New System.Drawing.Size(154, 22)
        Me.mnuPltNum.Text = "Point Numbers"
        '
        'mnuPltPID
        '
        Me.mnuPltPID.Name = "mnuPltPID"
        Me.mnuPltPID.Size = New System.Drawing.Size(154, 22)
        Me.mnuPltPID.Text = "PID's"
        '
        'mnuPltDes
        '
        Me.mnuPltDes.Name = "mnuPltDes"
        Me.mnuPltDes.Size = New System.Drawing.Size(154, 22)
        Me.mnuPltDes.Text = "Designations"
        '
        'mnuPlotGridTks
        '
        Me.mnuPlotGridTks.Name = "mnuPlotGridTks"
        Me.mnuPlotGridTks.Size = New System.Drawing.Size(154, 22)
        Me.mnuPlotGridTks.Text = "&Grid Ticks"
        '
        'mnuPltTitle
        '
        Me.mnuPltTitle.Name = "mnuPltTitle"
        Me.mnuPltTitle.Size = New System.Drawing.Size(154, 22)
        Me.mnuPltTitle.Text = "&Title"
        '
        'mnuHelp
        '
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(37, 20)
        Me.mnuExit.Text = "E&xit"
        '
        'PrintForm1
        '
        Me.PrintForm1.DocumentName = "document"
        Me.PrintForm1.Form = Me
        Me.PrintForm1.PrintAction = System.Drawing.Printing.PrintAction.PrintToPrinter
        Me.PrintForm1.PrinterSettings = CType(resources.GetObject("PrintForm1.PrinterSettings"), System.Drawing.Printing.PrinterSettings)
        Me.PrintForm1.PrintFileName = Nothing
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GPPC, Me.Inverse, Me.mnuPtData})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(130, 70)
        '
        'GPPC
        '
        Me.GPPC.Name = "GPPC"
        Me.GPPC.Size = New System.Drawing.Size(129, 22)
        Me.GPPC.Text = "GPPC"
        '
        'Inverse
        '
        Me.Inverse.Name = "Inverse"
        Me.Inverse.Size = New System.Drawing.Size(129, 22)
        Me.Inverse.Text = "Inverse"
        '
        'mnuPtData
        '
        Me.mnuPtData.Name = "mnuPtData"
        Me.mnuPtData.Size = New System.Drawing.Size(129, 22)
        Me.mnuPtData.Text = "Point Data"
        '
        'Closeup
        '
        Me.Closeup.Name = "Closeup"
        Me.Closeup.Size = New System.Drawing.Size(129, 22)
        Me.Closeup.Text = "Closeup"
        '
        'Eyelevel
        '
        Me.Eyelevel.Name = "Eyelevel"
        Me.Eyelevel.Size = New System.Drawing.Size(129, 22)
        Me.Eyelevel.Text = "Eye Level"
        '
        'Horizontal
        '
        Me.Horizontal.Name = "Horizontal"
        Me.Horizontal.Size = New System.Drawing.Size(129, 22)
        Me.Horizontal.Text = "Horizontal"
        '
        'Web
        '
        Me.Web.Name = "Web"
        Me.Web.Size = New System.Drawing.Size(129, 22)
        Me.Web.Text = "Web"
        '
        'frmPlotTrans
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(710, 546)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmPlotTrans"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Plot"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
