Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MS As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuNewHgz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewHgz88 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileNewHgz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileNewRst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenHgz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenRst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuImportLvl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintAbs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintAdjBms As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintChkLst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintErr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintLvl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintNMO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintRstRpt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintRstFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintRunList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintStt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintTrans As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintTxt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPlot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSortFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteErrFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateAbs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateAdj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGAdjust As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSAdjust As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateBmList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateNewMinOld As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateProjRpt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateRunList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateStats As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreTrans As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCreateRIScript As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditAdj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditLvl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditRpt As System.Windows.Forms.ToolStripMenuItem

End Class
