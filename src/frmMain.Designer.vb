Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MS = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNewHgz = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNewRst = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenHgz = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenRst = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecent = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImportLvl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportNormalLvl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportRiverLvl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintAbs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintAdjBms = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintChkLst = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintErr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintLvl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintNMO = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintRstRpt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintRstFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintRunList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintStt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintTrans = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintTxt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPlot = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSortFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteErrFiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCreate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCreateAbs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCreateAdj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGAdjust = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSAdjust = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCreateBmList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCreateNewMinOld = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCreateProjRpt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCreateRunList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCreateStats = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCreTrans = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCreateRIScript = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditAdj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditLvl = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditRpt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditTransmittal = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditRstFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditHgz = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditLbyL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditMult = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDel2N = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditDefaults = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditInstDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditRILoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditRods = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewAbs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewBms = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewBok = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewErr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewNeighbors = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewNMO = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewRILD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewRunList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewSegments = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewStats = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranslate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransDigiloop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransDigiloopDSD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransXML = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransTDS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMelvoLio = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransRaw = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransZeiss = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDosToUnix = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUnixToDos = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHgzToB6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuR5ToHgz = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransB6ToHgz = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHgfToLvl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCheck = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChkLvl = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuChkVObs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChkCalRec = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddDummyDesc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddDesigToHgz = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddPids = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddPidsdes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddPIDsRestart = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddPos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChangeElev = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChgTZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChgSSN = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCorrUpperT = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCombine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSplitLvlFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsRiverXing = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCompSun = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCompLvlDh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConvertR6ToDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConvertTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConvTimeLVL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConvTimeHGZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInsertTempsFromHH306A = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPredictTemps = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenum = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenumInstDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenumRodsDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFindProbChar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTZCalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBySSN = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuByDesig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChgProgDefaults = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChgTimeout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWebTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAerial = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAViewProj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAViewConstraints = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewLevelProj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLocus = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProjProp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpDtContrib = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpDtCountry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdtInst = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpDtRods = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdateProgram = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSendTroubleRpt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTransHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpRegister = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuNewHgz = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewHgz88 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OFD1 = New System.Windows.Forms.OpenFileDialog()
        Me.SFD1 = New System.Windows.Forms.SaveFileDialog()
        Me.PD1 = New System.Windows.Forms.PrintDialog()
        Me.PB = New System.Windows.Forms.ProgressBar()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FBD1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.FtD1 = New System.Windows.Forms.FontDialog()
        Me.sbStatusBar = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MS.SuspendLayout()
        Me.sbStatusBar.SuspendLayout()
        Me.SuspendLayout()
        'MS
        Me.MS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuCreate, Me.mnuEdit, Me.mnuView, Me.mnuTranslate, Me.mnuCheck, Me.mnuTools, Me.mnuWebTools, Me.mnuHelp})
        Me.MS.Location = New System.Drawing.Point(0, 0)
        Me.MS.Name = "MS"
        Me.MS.Size = New System.Drawing.Size(544, 24)
        Me.MS.TabIndex = 0
        Me.MS.Text = "MenuStrip1"
        'mnuFile
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.mnuFileOpen, Me.mnuRecent, Me.ToolStripMenuItem3, Me.mnuImportLvl, Me.mnuPrint, Me.mnuPlot, Me.mnuSortFile, Me.mnuDeleteErrFiles, Me.ToolStripMenuItem4, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        'mnuFileNew
        Me.mnuFileNew.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNewHgz, Me.mnuFileNewRst})
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.Size = New System.Drawing.Size(189, 22)
        Me.mnuFileNew.Text = "New"
        'mnuFileNewHgz
        Me.mnuFileNewHgz.Name = "mnuFileNewHgz"
        Me.mnuFileNewHgz.Size = New System.Drawing.Size(147, 22)
        Me.mnuFileNewHgz.Text = ".hgz"
        'mnuFileNewRst
        Me.mnuFileNewRst.Name = "mnuFileNewRst"
        Me.mnuFileNewRst.Size = New System.Drawing.Size(147, 22)
        Me.mnuFileNewRst.Text = ".hgz88 (Reset)"
        'mnuFileOpen
        Me.mnuFileOpen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileOpenHgz, Me.mnuFileOpenRst})
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.Size = New System.Drawing.Size(189, 22)
        Me.mnuFileOpen.Text = "Open"
        'mnuFileOpenHgz
        Me.mnuFileOpenHgz.Name = "mnuFileOpenHgz"
        Me.mnuFileOpenHgz.Size = New System.Drawing.Size(147, 22)
        Me.mnuFileOpenHgz.Text = ".hgz"
        'mnuFileOpenRst
        Me.mnuFileOpenRst.Name = "mnuFileOpenRst"
        Me.mnuFileOpenRst.Size = New System.Drawing.Size(147, 22)
        Me.mnuFileOpenRst.Text = ".hgz88 (Reset)"
        'mnuRecent
        Me.mnuRecent.Name = "mnuRecent"
        Me.mnuRecent.Size = New System.Drawing.Size(189, 22)
        Me.mnuRecent.Text = "Recent"
        'ToolStripMenuItem3
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(186, 6)
        'mnuImportLvl
        Me.mnuImportLvl.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportNormalLvl, Me.mnuImportRiverLvl})
        Me.mnuImportLvl.Name = "mnuImportLvl"
        Me.mnuImportLvl.Size = New System.Drawing.Size(189, 22)
        Me.mnuImportLvl.Text = "Import .lvl Files"
        'mnuImportNormalLvl
        Me.mnuImportNormalLvl.Name = "mnuImportNormalLvl"
        Me.mnuImportNormalLvl.Size = New System.Drawing.Size(149, 22)
        Me.mnuImportNormalLvl.Text = "Normal"
        'mnuImportRiverLvl
        Me.mnuImportRiverLvl.Name = "mnuImportRiverLvl"
        Me.mnuImportRiverLvl.Size = New System.Drawing.Size(149, 22)
        Me.mnuImportRiverLvl.Text = "River Crossing"
        'mnuPrint
        Me.mnuPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrintAbs, Me.mnuPrintAdjBms, Me.mnuPrintChkLst, Me.mnuPrintErr, Me.mnuPrintLvl, Me.mnuPrintNMO, Me.mnuPrintReport, Me.mnuPrintRstRpt, Me.mnuPrintRstFile, Me.mnuPrintRunList, Me.mnuPrintStt, Me.mnuPrintTrans, Me.mnuPrintTxt})
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(189, 22)
        Me.mnuPrint.Text = "Print"
        'mnuPrintAbs
        Me.mnuPrintAbs.Name = "mnuPrintAbs"
        Me.mnuPrintAbs.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintAbs.Text = "Abstract (.abs) File"
        'mnuPrintAdjBms
        Me.mnuPrintAdjBms.Name = "mnuPrintAdjBms"
        Me.mnuPrintAdjBms.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintAdjBms.Text = "Adj Bms (.out) File"
        'mnuPrintChkLst
        Me.mnuPrintChkLst.Name = "mnuPrintChkLst"
        Me.mnuPrintChkLst.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintChkLst.Text = "Check List"
        'mnuPrintErr
        Me.mnuPrintErr.Name = "mnuPrintErr"
        Me.mnuPrintErr.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintErr.Text = "Error (.err) File"
        'mnuPrintLvl
        Me.mnuPrintLvl.Name = "mnuPrintLvl"
        Me.mnuPrintLvl.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintLvl.Text = "Lvl / Bok File"
        'mnuPrintNMO
        Me.mnuPrintNMO.Name = "mnuPrintNMO"
        Me.mnuPrintNMO.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintNMO.Text = "New-minus-old (.nmo) File"
        'mnuPrintReport
        Me.mnuPrintReport.Name = "mnuPrintReport"
        Me.mnuPrintReport.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintReport.Text = "Proj Report (ProjRpt.txt) File"
        'mnuPrintRstRpt
        Me.mnuPrintRstRpt.Name = "mnuPrintRstRpt"
        Me.mnuPrintRstRpt.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintRstRpt.Text = "Reset Report (.rpt) File"
        'mnuPrintRstFile
        Me.mnuPrintRstFile.Name = "mnuPrintRstFile"
        Me.mnuPrintRstFile.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintRstFile.Text = "Reset (.hgz88) File"
        'mnuPrintRunList
        Me.mnuPrintRunList.Name = "mnuPrintRunList"
        Me.mnuPrintRunList.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintRunList.Text = "Run List (.rlst) File"
        'mnuPrintStt
        Me.mnuPrintStt.Name = "mnuPrintStt"
        Me.mnuPrintStt.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintStt.Text = "Statistics (.stt) File"
        'mnuPrintTrans
        Me.mnuPrintTrans.Name = "mnuPrintTrans"
        Me.mnuPrintTrans.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintTrans.Text = "Transmittal (Transmit.txt) File"
        'mnuPrintTxt
        Me.mnuPrintTxt.Name = "mnuPrintTxt"
        Me.mnuPrintTxt.Size = New System.Drawing.Size(226, 22)
        Me.mnuPrintTxt.Text = "VertObs (.hgz) File"
        'mnuPlot
        Me.mnuPlot.Name = "mnuPlot"
        Me.mnuPlot.Size = New System.Drawing.Size(189, 22)
        Me.mnuPlot.Text = "Plot"
        'mnuSortFile
        Me.mnuSortFile.Name = "mnuSortFile"
        Me.mnuSortFile.Size = New System.Drawing.Size(189, 22)
        Me.mnuSortFile.Text = "Sort Chronologically"
        'mnuDeleteErrFiles
        Me.mnuDeleteErrFiles.Name = "mnuDeleteErrFiles"
        Me.mnuDeleteErrFiles.Size = New System.Drawing.Size(189, 22)
        Me.mnuDeleteErrFiles.Text = "Delete Error (.err) Files"
        'ToolStripMenuItem4
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(186, 6)
        'mnuExit
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(189, 22)
        Me.mnuExit.Text = "Exit"
        'mnuCreate
        Me.mnuCreate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCreateAbs, Me.mnuCreateAdj, Me.mnuCreateBmList, Me.mnuCreateNewMinOld, Me.mnuCreateProjRpt, Me.mnuCreateRunList, Me.mnuCreateStats, Me.mnuCreTrans, Me.ToolStripMenuItem5, Me.mnuCreateRIScript})
        Me.mnuCreate.Name = "mnuCreate"
        Me.mnuCreate.Size = New System.Drawing.Size(53, 20)
        Me.mnuCreate.Text = "&Create"
        'mnuCreateAbs
        Me.mnuCreateAbs.Name = "mnuCreateAbs"
        Me.mnuCreateAbs.Size = New System.Drawing.Size(238, 22)
        Me.mnuCreateAbs.Text = "Abstract (.abs) File"
        'mnuCreateAdj
        Me.mnuCreateAdj.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGAdjust, Me.mnuSAdjust})
        Me.mnuCreateAdj.Name = "mnuCreateAdj"
        Me.mnuCreateAdj.Size = New System.Drawing.Size(238, 22)
        Me.mnuCreateAdj.Text = "Adjust (.adj) File"
        'mnuGAdjust
        Me.mnuGAdjust.Name = "mnuGAdjust"
        Me.mnuGAdjust.Size = New System.Drawing.Size(196, 22)
        Me.mnuGAdjust.Text = "Ghilani adjust input file"
        'mnuSAdjust
        Me.mnuSAdjust.Name = "mnuSAdjust"
        Me.mnuSAdjust.Size = New System.Drawing.Size(196, 22)
        Me.mnuSAdjust.Text = "Starnet adjust input file"
        'mnuCreateBmList
        Me.mnuCreateBmList.Name = "mnuCreateBmList"
        Me.mnuCreateBmList.Size = New System.Drawing.Size(238, 22)
        Me.mnuCreateBmList.Text = "Listing of Adj Bms"
        'mnuCreateNewMinOld
        Me.mnuCreateNewMinOld.Name = "mnuCreateNewMinOld"
        Me.mnuCreateNewMinOld.Size = New System.Drawing.Size(238, 22)
        Me.mnuCreateNewMinOld.Text = "New-minus-old (.nmo) File"
        'mnuCreateProjRpt
        Me.mnuCreateProjRpt.Name = "mnuCreateProjRpt"
        Me.mnuCreateProjRpt.Size = New System.Drawing.Size(238, 22)
        Me.mnuCreateProjRpt.Text = "Project Report (ProjRpt.rpt) File"
        'mnuCreateRunList
        Me.mnuCreateRunList.Name = "mnuCreateRunList"
        Me.mnuCreateRunList.Size = New System.Drawing.Size(238, 22)
        Me.mnuCreateRunList.Text = "Running List (.rlst) File"
        'mnuCreateStats
        Me.mnuCreateStats.Name = "mnuCreateStats"
        Me.mnuCreateStats.Size = New System.Drawing.Size(238, 22)
        Me.mnuCreateStats.Text = "Statistics (.stt) File"
        'mnuCreTrans
        Me.mnuCreTrans.Name = "mnuCreTrans"
        Me.mnuCreTrans.Size = New System.Drawing.Size(238, 22)
        Me.mnuCreTrans.Text = "Transmittal (Transmit.txt) File"
        'ToolStripMenuItem5
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(235, 6)
        'mnuCreateRIScript
        Me.mnuCreateRIScript.Name = "mnuCreateRIScript"
        Me.mnuCreateRIScript.Size = New System.Drawing.Size(238, 22)
        Me.mnuCreateRIScript.Text = "RILoad Script"
        'mnuEdit
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditAdj, Me.mnuEditLvl, Me.ToolStripMenuItem6, Me.mnuEditRpt, Me.mnuEditTransmittal, Me.ToolStripMenuItem7, Me.mnuEditRstFile, Me.mnuEditHgz, Me.ToolStripMenuItem8, Me.mnuEditDefaults, Me.mnuEditInstDat, Me.mnuEditRILoad, Me.mnuEditRods})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(39, 20)
        Me.mnuEdit.Text = "E&dit"
        'mnuEditAdj
        Me.mnuEditAdj.Name = "mnuEditAdj"
        Me.mnuEditAdj.Size = New System.Drawing.Size(168, 22)
        Me.mnuEditAdj.Text = "Adj"
        'mnuEditLvl
        Me.mnuEditLvl.Name = "mnuEditLvl"
        Me.mnuEditLvl.Size = New System.Drawing.Size(168, 22)
        Me.mnuEditLvl.Text = "Lvl File"
        'ToolStripMenuItem6
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(165, 6)
        'mnuEditRpt
        Me.mnuEditRpt.Name = "mnuEditRpt"
        Me.mnuEditRpt.Size = New System.Drawing.Size(168, 22)
        Me.mnuEditRpt.Text = "Project Report"
        'mnuEditTransmittal
        Me.mnuEditTransmittal.Name = "mnuEditTransmittal"
        Me.mnuEditTransmittal.Size = New System.Drawing.Size(168, 22)
        Me.mnuEditTransmittal.Text = "Transmittal"
        'ToolStripMenuItem7
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(165, 6)
        'mnuEditRstFile
        Me.mnuEditRstFile.Name = "mnuEditRstFile"
        Me.mnuEditRstFile.Size = New System.Drawing.Size(168, 22)
        Me.mnuEditRstFile.Text = "Reset (.hgz88) File"
        'mnuEditHgz
        Me.mnuEditHgz.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditLbyL, Me.mnuEditMult, Me.mnuDel2N})
        Me.mnuEditHgz.Name = "mnuEditHgz"
        Me.mnuEditHgz.Size = New System.Drawing.Size(168, 22)
        Me.mnuEditHgz.Text = "VertObs"
        'mnuEditLbyL
        Me.mnuEditLbyL.Name = "mnuEditLbyL"
        Me.mnuEditLbyL.Size = New System.Drawing.Size(158, 22)
        Me.mnuEditLbyL.Text = "Line-by-line"
        'mnuEditMult
        Me.mnuEditMult.Name = "mnuEditMult"
        Me.mnuEditMult.Size = New System.Drawing.Size(158, 22)
        Me.mnuEditMult.Text = "Multiple Lines"
        'mnuDel2N
        Me.mnuDel2N.Name = "mnuDel2N"
        Me.mnuDel2N.Size = New System.Drawing.Size(158, 22)
        Me.mnuDel2N.Text = "Delete 2-n Lines"
        'ToolStripMenuItem8
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(165, 6)
        'mnuEditDefaults
        Me.mnuEditDefaults.Name = "mnuEditDefaults"
        Me.mnuEditDefaults.Size = New System.Drawing.Size(168, 22)
        Me.mnuEditDefaults.Text = "Defaults"
        'mnuEditInstDat
        Me.mnuEditInstDat.Name = "mnuEditInstDat"
        Me.mnuEditInstDat.Size = New System.Drawing.Size(168, 22)
        Me.mnuEditInstDat.Text = "Inst.dat File"
        'mnuEditRILoad
        Me.mnuEditRILoad.Name = "mnuEditRILoad"
        Me.mnuEditRILoad.Size = New System.Drawing.Size(168, 22)
        Me.mnuEditRILoad.Text = "RI Load Script"
        'mnuEditRods
        Me.mnuEditRods.Name = "mnuEditRods"
        Me.mnuEditRods.Size = New System.Drawing.Size(168, 22)
        Me.mnuEditRods.Text = "Rods.dat File"
        'mnuView
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewAbs, Me.mnuViewBms, Me.mnuViewBok, Me.mnuViewErr, Me.mnuViewNeighbors, Me.mnuViewNMO, Me.mnuViewRILD, Me.mnuViewRunList, Me.mnuViewSegments, Me.mnuViewStats})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(44, 20)
        Me.mnuView.Text = "&View"
        'mnuViewAbs
        Me.mnuViewAbs.Name = "mnuViewAbs"
        Me.mnuViewAbs.Size = New System.Drawing.Size(218, 22)
        Me.mnuViewAbs.Text = "Abstract"
        'mnuViewBms
        Me.mnuViewBms.Name = "mnuViewBms"
        Me.mnuViewBms.Size = New System.Drawing.Size(218, 22)
        Me.mnuViewBms.Text = "Adj Bms (.out) File"
        'mnuViewBok
        Me.mnuViewBok.Name = "mnuViewBok"
        Me.mnuViewBok.Size = New System.Drawing.Size(218, 22)
        Me.mnuViewBok.Text = "Bok"
        'mnuViewErr
        Me.mnuViewErr.Name = "mnuViewErr"
        Me.mnuViewErr.Size = New System.Drawing.Size(218, 22)
        Me.mnuViewErr.Text = "Error (.err) File"
        'mnuViewNeighbors
        Me.mnuViewNeighbors.Name = "mnuViewNeighbors"
        Me.mnuViewNeighbors.Size = New System.Drawing.Size(218, 22)
        Me.mnuViewNeighbors.Text = "Neighbors"
        'mnuViewNMO
        Me.mnuViewNMO.Name = "mnuViewNMO"
        Me.mnuViewNMO.Size = New System.Drawing.Size(218, 22)
        Me.mnuViewNMO.Text = "New-minus-old (.nmo) File"
        'mnuViewRILD
        Me.mnuViewRILD.Name = "mnuViewRILD"
        Me.mnuViewRILD.Size = New System.Drawing.Size(218, 22)
        Me.mnuViewRILD.Text = "RI Load Script"
        'mnuViewRunList
        Me.mnuViewRunList.Name = "mnuViewRunList"
        Me.mnuViewRunList.Size = New System.Drawing.Size(218, 22)
        Me.mnuViewRunList.Text = "Running List (.rlst) File"
        'mnuViewSegments
        Me.mnuViewSegments.Name = "mnuViewSegments"
        Me.mnuViewSegments.Size = New System.Drawing.Size(218, 22)
        Me.mnuViewSegments.Text = "Segments"
        'mnuViewStats
        Me.mnuViewStats.Name = "mnuViewStats"
        Me.mnuViewStats.Size = New System.Drawing.Size(218, 22)
        Me.mnuViewStats.Text = "Statistics (.stt) File"
        'mnuTranslate
        Me.mnuTranslate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTransDigiloop, Me.mnuTransDigiloopDSD, Me.mnuTransXML, Me.mnuTransTDS, Me.mnuMelvoLio, Me.mnuTransRaw, Me.mnuTransZeiss, Me.ToolStripMenuItem9, Me.mnuDosToUnix, Me.mnuUnixToDos, Me.ToolStripMenuItem10, Me.mnuHgzToB6, Me.mnuR5ToHgz, Me.mnuTransB6ToHgz, Me.ToolStripMenuItem11, Me.mnuHgfToLvl})
        Me.mnuTranslate.Name = "mnuTranslate"
        Me.mnuTranslate.Size = New System.Drawing.Size(65, 20)
        Me.mnuTranslate.Text = "&Translate"
        'mnuTransDigiloop
        Me.mnuTransDigiloop.Name = "mnuTransDigiloop"
        Me.mnuTransDigiloop.Size = New System.Drawing.Size(188, 22)
        Me.mnuTransDigiloop.Text = "Digiloop File"
        'mnuTransDigiloopDSD
        Me.mnuTransDigiloopDSD.Name = "mnuTransDigiloopDSD"
        Me.mnuTransDigiloopDSD.Size = New System.Drawing.Size(188, 22)
        Me.mnuTransDigiloopDSD.Text = "Digiloop DS File"
        'mnuTransXML
        Me.mnuTransXML.Name = "mnuTransXML"
        Me.mnuTransXML.Size = New System.Drawing.Size(188, 22)
        Me.mnuTransXML.Text = "XML File"
        'mnuTransTDS
        Me.mnuTransTDS.Name = "mnuTransTDS"
        Me.mnuTransTDS.Size = New System.Drawing.Size(188, 22)
        Me.mnuTransTDS.Text = "TDS Raw File"
        'mnuMelvoLio
        Me.mnuMelvoLio.Name = "mnuMelvoLio"
        Me.mnuMelvoLio.Size = New System.Drawing.Size(188, 22)
        Me.mnuMelvoLio.Text = "Topcon .lev File"
        'mnuTransRaw
        Me.mnuTransRaw.Name = "mnuTransRaw"
        Me.mnuTransRaw.Size = New System.Drawing.Size(188, 22)
        Me.mnuTransRaw.Text = "Wild/Leica .gsi File"
        'mnuTransZeiss
        Me.mnuTransZeiss.Name = "mnuTransZeiss"
        Me.mnuTransZeiss.Size = New System.Drawing.Size(188, 22)
        Me.mnuTransZeiss.Text = "Zeiss/Trimble .dat File"
        'ToolStripMenuItem9
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(185, 6)
        'mnuDosToUnix
        Me.mnuDosToUnix.Name = "mnuDosToUnix"
        Me.mnuDosToUnix.Size = New System.Drawing.Size(188, 22)
        Me.mnuDosToUnix.Text = "Dos to Unix"
        'mnuUnixToDos
        Me.mnuUnixToDos.Name = "mnuUnixToDos"
        Me.mnuUnixToDos.Size = New System.Drawing.Size(188, 22)
        Me.mnuUnixToDos.Text = "Unix to Dos"
        'ToolStripMenuItem10
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(185, 6)
        'mnuHgzToB6
        Me.mnuHgzToB6.Name = "mnuHgzToB6"
        Me.mnuHgzToB6.Size = New System.Drawing.Size(188, 22)
        Me.mnuHgzToB6.Text = ".hgz to Blue6"
        'mnuR5ToHgz
        Me.mnuR5ToHgz.Name = "mnuR5ToHgz"
        Me.mnuR5ToHgz.Size = New System.Drawing.Size(188, 22)
        Me.mnuR5ToHgz.Text = "R5 to .hgz"
        'mnuTransB6ToHgz
        Me.mnuTransB6ToHgz.Name = "mnuTransB6ToHgz"
        Me.mnuTransB6ToHgz.Size = New System.Drawing.Size(188, 22)
        Me.mnuTransB6ToHgz.Text = "Blue6 to .hgz"
        'ToolStripMenuItem11
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(185, 6)
        'mnuHgfToLvl
        Me.mnuHgfToLvl.Name = "mnuHgfToLvl"
        Me.mnuHgfToLvl.Size = New System.Drawing.Size(188, 22)
        Me.mnuHgfToLvl.Text = ".hgf to .lvl"
        'mnuCheck
        Me.mnuCheck.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuChkLvl, Me.ToolStripMenuItem12, Me.mnuChkVObs, Me.mnuChkCalRec})
        Me.mnuCheck.Name = "mnuCheck"
        Me.mnuCheck.Size = New System.Drawing.Size(52, 20)
        Me.mnuCheck.Text = "Check"
        'mnuChkLvl
        Me.mnuChkLvl.Name = "mnuChkLvl"
        Me.mnuChkLvl.Size = New System.Drawing.Size(205, 22)
        Me.mnuChkLvl.Text = "Lvl File"
        'ToolStripMenuItem12
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(202, 6)
        'mnuChkVObs
        Me.mnuChkVObs.Name = "mnuChkVObs"
        Me.mnuChkVObs.Size = New System.Drawing.Size(205, 22)
        Me.mnuChkVObs.Text = "VertObs (.hgz/hgz88) File"
        'mnuChkCalRec
        Me.mnuChkCalRec.Name = "mnuChkCalRec"
        Me.mnuChkCalRec.Size = New System.Drawing.Size(205, 22)
        Me.mnuChkCalRec.Text = "Instr/Rods in .hgz File"
        'mnuTools
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddDummyDesc, Me.mnuAddDesigToHgz, Me.mnuAddPids, Me.mnuAddPos, Me.mnuChangeElev, Me.mnuChgTZ, Me.mnuChgSSN, Me.mnuCorrUpperT, Me.ToolStripMenuItem13, Me.mnuCombine, Me.mnuSplitLvlFile, Me.mnuToolsRiverXing, Me.ToolStripMenuItem14, Me.mnuCompSun, Me.mnuCompLvlDh, Me.mnuConvertR6ToDat, Me.mnuConvertTime, Me.mnuInsertTempsFromHH306A, Me.mnuPredictTemps, Me.mnuRenum, Me.ToolStripMenuItem15, Me.mnuFindProbChar, Me.mnuTZCalc, Me.ToolStripMenuItem16, Me.mnuOptions})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(46, 20)
        Me.mnuTools.Text = "Tools"
        'mnuAddDummyDesc
        Me.mnuAddDummyDesc.Name = "mnuAddDummyDesc"
        Me.mnuAddDummyDesc.Size = New System.Drawing.Size(324, 22)
        Me.mnuAddDummyDesc.Text = "Add Dummy Descriptions to D-File"
        'mnuAddDesigToHgz
        Me.mnuAddDesigToHgz.Name = "mnuAddDesigToHgz"
        Me.mnuAddDesigToHgz.Size = New System.Drawing.Size(324, 22)
        Me.mnuAddDesigToHgz.Text = "Add/Change Designations in VertObs (.hgz) File"
        'mnuAddPids
        Me.mnuAddPids.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddPidsdes, Me.mnuAddPIDsRestart})
        Me.mnuAddPids.Name = "mnuAddPids"
        Me.mnuAddPids.Size = New System.Drawing.Size(324, 22)
        Me.mnuAddPids.Text = "Add Pids to VertObs (.hgz) or hgz88 File"
        'mnuAddPidsdes
        Me.mnuAddPidsdes.Name = "mnuAddPidsdes"
        Me.mnuAddPidsdes.Size = New System.Drawing.Size(162, 22)
        Me.mnuAddPidsdes.Text = "From .des File"
        'mnuAddPIDsRestart
        Me.mnuAddPIDsRestart.Name = "mnuAddPIDsRestart"
        Me.mnuAddPIDsRestart.Size = New System.Drawing.Size(162, 22)
        Me.mnuAddPIDsRestart.Text = "From .restart File"
        'mnuAddPos
        Me.mnuAddPos.Name = "mnuAddPos"
        Me.mnuAddPos.Size = New System.Drawing.Size(324, 22)
        Me.mnuAddPos.Text = "Add/Change Pos in VertObs (.hgz) File"
        'mnuChangeElev
        Me.mnuChangeElev.Name = "mnuChangeElev"
        Me.mnuChangeElev.Size = New System.Drawing.Size(324, 22)
        Me.mnuChangeElev.Text = "Compare Elevations in VertObs (.hgz) File"
        'mnuChgTZ
        Me.mnuChgTZ.Name = "mnuChgTZ"
        Me.mnuChgTZ.Size = New System.Drawing.Size(324, 22)
        Me.mnuChgTZ.Text = "Change Time Zone in VertObs (.hgz) File"
        'mnuChgSSN
        Me.mnuChgSSN.Name = "mnuChgSSN"
        Me.mnuChgSSN.Size = New System.Drawing.Size(324, 22)
        Me.mnuChgSSN.Text = "Change SSNs in VertObs (.hgz) File"
        'mnuCorrUpperT
        Me.mnuCorrUpperT.Name = "mnuCorrUpperT"
        Me.mnuCorrUpperT.Size = New System.Drawing.Size(324, 22)
        Me.mnuCorrUpperT.Text = "Correct Upper Probe Temps"
        'ToolStripMenuItem13
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(321, 6)
        'mnuCombine
        Me.mnuCombine.Name = "mnuCombine"
        Me.mnuCombine.Size = New System.Drawing.Size(324, 22)
        Me.mnuCombine.Text = "Combine Raw Files"
        'mnuSplitLvlFile
        Me.mnuSplitLvlFile.Name = "mnuSplitLvlFile"
        Me.mnuSplitLvlFile.Size = New System.Drawing.Size(324, 22)
        Me.mnuSplitLvlFile.Text = "Split lvl/bok File"
        'mnuToolsRiverXing
        Me.mnuToolsRiverXing.Name = "mnuToolsRiverXing"
        Me.mnuToolsRiverXing.Size = New System.Drawing.Size(324, 22)
        Me.mnuToolsRiverXing.Text = "River Crossing"
        'ToolStripMenuItem14
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(321, 6)
        'mnuCompSun
        Me.mnuCompSun.Name = "mnuCompSun"
        Me.mnuCompSun.Size = New System.Drawing.Size(324, 22)
        Me.mnuCompSun.Text = "Comp Sun/Moon Position"
        'mnuCompLvlDh
        Me.mnuCompLvlDh.Name = "mnuCompLvlDh"
        Me.mnuCompLvlDh.Size = New System.Drawing.Size(324, 22)
        Me.mnuCompLvlDh.Text = "Comp Lvl_Dh"
        'mnuConvertR6ToDat
        Me.mnuConvertR6ToDat.Name = "mnuConvertR6ToDat"
        Me.mnuConvertR6ToDat.Size = New System.Drawing.Size(324, 22)
        Me.mnuConvertR6ToDat.Text = "Convert R6 to Dat"
        'mnuConvertTime
        Me.mnuConvertTime.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuConvTimeLVL, Me.mnuConvTimeHGZ})
        Me.mnuConvertTime.Name = "mnuConvertTime"
        Me.mnuConvertTime.Size = New System.Drawing.Size(324, 22)
        Me.mnuConvertTime.Text = "Convert 12 Hr to 24 Hr Format"
        'mnuConvTimeLVL
        Me.mnuConvTimeLVL.Name = "mnuConvTimeLVL"
        Me.mnuConvTimeLVL.Size = New System.Drawing.Size(138, 22)
        Me.mnuConvTimeLVL.Text = ".lvl/.bok File"
        'mnuConvTimeHGZ
        Me.mnuConvTimeHGZ.Name = "mnuConvTimeHGZ"
        Me.mnuConvTimeHGZ.Size = New System.Drawing.Size(138, 22)
        Me.mnuConvTimeHGZ.Text = ".hgz File"
        'mnuInsertTempsFromHH306A
        Me.mnuInsertTempsFromHH306A.Name = "mnuInsertTempsFromHH306A"
        Me.mnuInsertTempsFromHH306A.Size = New System.Drawing.Size(324, 22)
        Me.mnuInsertTempsFromHH306A.Text = "Insert Temps From HH306A/HH806AW File"
        'mnuPredictTemps
        Me.mnuPredictTemps.Name = "mnuPredictTemps"
        Me.mnuPredictTemps.Size = New System.Drawing.Size(324, 22)
        Me.mnuPredictTemps.Text = "Predict Temps"
        'mnuRenum
        Me.mnuRenum.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRenumber, Me.mnuRenumInstDat, Me.mnuRenumRodsDat})
        Me.mnuRenum.Name = "mnuRenum"
        Me.mnuRenum.Size = New System.Drawing.Size(324, 22)
        Me.mnuRenum.Text = "Renumber"
        'mnuRenumber
        Me.mnuRenumber.Name = "mnuRenumber"
        Me.mnuRenumber.Size = New System.Drawing.Size(163, 22)
        Me.mnuRenumber.Text = "Lines in .hgz"
        'mnuRenumInstDat
        Me.mnuRenumInstDat.Name = "mnuRenumInstDat"
        Me.mnuRenumInstDat.Size = New System.Drawing.Size(163, 22)
        Me.mnuRenumInstDat.Text = "Lines in Inst.dat"
        'mnuRenumRodsDat
        Me.mnuRenumRodsDat.Name = "mnuRenumRodsDat"
        Me.mnuRenumRodsDat.Size = New System.Drawing.Size(163, 22)
        Me.mnuRenumRodsDat.Text = "Lines in Rods.dat"
        'ToolStripMenuItem15
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(321, 6)
        'mnuFindProbChar
        Me.mnuFindProbChar.Name = "mnuFindProbChar"
        Me.mnuFindProbChar.Size = New System.Drawing.Size(324, 22)
        Me.mnuFindProbChar.Text = "Find Problem Characters in a Text File"
        'mnuTZCalc
        Me.mnuTZCalc.Name = "mnuTZCalc"
        Me.mnuTZCalc.Size = New System.Drawing.Size(324, 22)
        Me.mnuTZCalc.Text = "Time Zone Calculator"
        'ToolStripMenuItem16
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(321, 6)
        'mnuOptions
        Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBySSN, Me.mnuByDesig, Me.mnuChgProgDefaults, Me.mnuChgTimeout})
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(324, 22)
        Me.mnuOptions.Text = "Options"
        'mnuBySSN
        Me.mnuBySSN.Name = "mnuBySSN"
        Me.mnuBySSN.Size = New System.Drawing.Size(210, 22)
        Me.mnuBySSN.Text = "List by SSN"
        'mnuByDesig
        Me.mnuByDesig.Name = "mnuByDesig"
        Me.mnuByDesig.Size = New System.Drawing.Size(210, 22)
        Me.mnuByDesig.Text = "List by Designation"
        'mnuChgProgDefaults
        Me.mnuChgProgDefaults.Name = "mnuChgProgDefaults"
        Me.mnuChgProgDefaults.Size = New System.Drawing.Size(210, 22)
        Me.mnuChgProgDefaults.Text = "Change Program Defaults"
        'mnuChgTimeout
        Me.mnuChgTimeout.Name = "mnuChgTimeout"
        Me.mnuChgTimeout.Size = New System.Drawing.Size(210, 22)
        Me.mnuChgTimeout.Text = "Change Timeout Time"
        'mnuWebTools
        Me.mnuWebTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAerial, Me.mnuViewLevelProj, Me.mnuLocus, Me.mnuProjProp, Me.mnuUpdate, Me.mnuSendTroubleRpt})
        Me.mnuWebTools.Name = "mnuWebTools"
        Me.mnuWebTools.Size = New System.Drawing.Size(70, 20)
        Me.mnuWebTools.Text = "WebTools"
        'mnuAerial
        Me.mnuAerial.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAViewProj, Me.mnuAViewConstraints})
        Me.mnuAerial.Name = "mnuAerial"
        Me.mnuAerial.Size = New System.Drawing.Size(191, 22)
        Me.mnuAerial.Text = "Aerial View"
        'mnuAViewProj
        Me.mnuAViewProj.Name = "mnuAViewProj"
        Me.mnuAViewProj.Size = New System.Drawing.Size(170, 22)
        Me.mnuAViewProj.Text = "Project"
        'mnuAViewConstraints
        Me.mnuAViewConstraints.Name = "mnuAViewConstraints"
        Me.mnuAViewConstraints.Size = New System.Drawing.Size(170, 22)
        Me.mnuAViewConstraints.Text = "Constraints/Floats"
        'mnuViewLevelProj
        Me.mnuViewLevelProj.Name = "mnuViewLevelProj"
        Me.mnuViewLevelProj.Size = New System.Drawing.Size(191, 22)
        Me.mnuViewLevelProj.Text = "Level Projects"
        'mnuLocus
        Me.mnuLocus.Name = "mnuLocus"
        Me.mnuLocus.Size = New System.Drawing.Size(191, 22)
        Me.mnuLocus.Text = "LOCUS"
        'mnuProjProp
        Me.mnuProjProp.Name = "mnuProjProp"
        Me.mnuProjProp.Size = New System.Drawing.Size(191, 22)
        Me.mnuProjProp.Text = "Project Proposal Form"
        'mnuUpdate
        Me.mnuUpdate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUpDtContrib, Me.mnuUpDtCountry, Me.mnuUpdtInst, Me.mnuUpDtRods, Me.mnuUpdateProgram})
        Me.mnuUpdate.Name = "mnuUpdate"
        Me.mnuUpdate.Size = New System.Drawing.Size(191, 22)
        Me.mnuUpdate.Text = "Update"
        'mnuUpDtContrib
        Me.mnuUpDtContrib.Name = "mnuUpDtContrib"
        Me.mnuUpDtContrib.Size = New System.Drawing.Size(158, 22)
        Me.mnuUpDtContrib.Text = "Contrib.dat File"
        'mnuUpDtCountry
        Me.mnuUpDtCountry.Name = "mnuUpDtCountry"
        Me.mnuUpDtCountry.Size = New System.Drawing.Size(158, 22)
        Me.mnuUpDtCountry.Text = "Country.dat File"
        'mnuUpdtInst
        Me.mnuUpdtInst.Name = "mnuUpdtInst"
        Me.mnuUpdtInst.Size = New System.Drawing.Size(158, 22)
        Me.mnuUpdtInst.Text = "Inst.dat File"
        'mnuUpDtRods
        Me.mnuUpDtRods.Name = "mnuUpDtRods"
        Me.mnuUpDtRods.Size = New System.Drawing.Size(158, 22)
        Me.mnuUpDtRods.Text = "Rods.dat File"
        'mnuUpdateProgram
        Me.mnuUpdateProgram.Name = "mnuUpdateProgram"
        Me.mnuUpdateProgram.Size = New System.Drawing.Size(158, 22)
        Me.mnuUpdateProgram.Text = "Program"
        'mnuSendTroubleRpt
        Me.mnuSendTroubleRpt.Name = "mnuSendTroubleRpt"
        Me.mnuSendTroubleRpt.Size = New System.Drawing.Size(191, 22)
        Me.mnuSendTroubleRpt.Text = "Send Trouble Report"
        'mnuHelp
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTransHelp, Me.ToolStripMenuItem17, Me.mnuHelpAbout, Me.mnuHelpRegister})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "Help"
        'mnuTransHelp
        Me.mnuTransHelp.Name = "mnuTransHelp"
        Me.mnuTransHelp.Size = New System.Drawing.Size(152, 22)
        Me.mnuTransHelp.Text = "Melvolio Help"
        'ToolStripMenuItem17
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(149, 6)
        'mnuHelpAbout
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(152, 22)
        Me.mnuHelpAbout.Text = "About Melvolio"
        'mnuHelpRegister
        Me.mnuHelpRegister.Name = "mnuHelpRegister"
        Me.mnuHelpRegister.Size = New System.Drawing.Size(152, 22)
        Me.mnuHelpRegister.Text = "Register"
        'ToolStripMenuItem1
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(186, 6)
        'ToolStripMenuItem2
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(186, 6)
        'mnuNewHgz
        Me.mnuNewHgz.Name = "mnuNewHgz"
        Me.mnuNewHgz.Size = New System.Drawing.Size(152, 22)
        Me.mnuNewHgz.Text = ".hgz"
        'mnuNewHgz88
        Me.mnuNewHgz88.Name = "mnuNewHgz88"
        Me.mnuNewHgz88.Size = New System.Drawing.Size(152, 22)
        Me.mnuNewHgz88.Text = ".hgz88"
        'PB
        Me.PB.Dock = System.Windows.Forms.DockStyle.Top
        Me.PB.Location = New System.Drawing.Point(0, 24)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(544, 23)
        Me.PB.TabIndex = 2
        'sbStatusBar
        Me.sbStatusBar.AutoSize = False
        Me.sbStatusBar.BackColor = System.Drawing.SystemColors.Control
        Me.sbStatusBar.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel4})
        Me.sbStatusBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.sbStatusBar.Location = New System.Drawing.Point(0, 74)
        Me.sbStatusBar.Name = "sbStatusBar"
        Me.sbStatusBar.Size = New System.Drawing.Size(544, 22)
        Me.sbStatusBar.SizingGrip = False
        Me.sbStatusBar.TabIndex = 3
        'ToolStripStatusLabel1
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(250, 17)
        Me.ToolStripStatusLabel1.Spring = True
        'ToolStripStatusLabel2
        Me.ToolStripStatusLabel2.AutoSize = False
        Me.ToolStripStatusLabel2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabel2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(50, 17)
        'ToolStripStatusLabel3
        Me.ToolStripStatusLabel3.AutoSize = False
        Me.ToolStripStatusLabel3.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabel3.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(100, 17)
        'ToolStripStatusLabel4
        Me.ToolStripStatusLabel4.AutoSize = False
        Me.ToolStripStatusLabel4.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabel4.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(80, 17)
        'frmMain
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Cyan
        Me.ClientSize = New System.Drawing.Size(544, 96)
        Me.Controls.Add(Me.sbStatusBar)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.MS)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MS
        Me.Name = "frmMain"
        Me.MS.ResumeLayout(False)
        Me.MS.PerformLayout()
        Me.sbStatusBar.ResumeLayout(False)
        Me.sbStatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
