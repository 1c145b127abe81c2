' Declares the main window's form class with its menu items, status-bar labels and the private
' arrays, flags and counters its methods share.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets procedures attach to these controls' events through Handles clauses, and
    ''' assigning a new control to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents mnuByDesig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuToolsRiverXing As ToolStripMenuItem
    Friend WithEvents mnuImportNormalLvl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportRiverLvl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuChgTimeout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSendTroubleRpt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddDesigToHgz As ToolStripMenuItem
    Friend WithEvents mnuHelpRegister As ToolStripMenuItem
    Friend WithEvents mnuInsertTempsFromHH306A As ToolStripMenuItem
    Friend WithEvents mnuCorrUpperT As ToolStripMenuItem
    Friend WithEvents mnuConvertR6ToDat As ToolStripMenuItem

    Private mruMan As MRUManager
    ''' <summary>
    ''' ReadOnly, so it can be assigned only here or in a constructor; with no initializer it starts
    ''' as Nothing.
    ''' </summary>
    Private ReadOnly m_Recent As EventHandler

    ''' <summary>
    ''' Class-level Dim gives private access, the same as the Private fields around it.
    ''' </summary>
    Dim arrERunDt() As Date 'earliest and latest run or section dates
    Dim arrLRunDt() As Date

    ''' <summary>
    ''' These arrays have no bounds until ReDim, so indexing them before that throws
    ''' NullReferenceException.
    ''' </summary>
    Private LevLineExists() As Boolean
    Private StopRunning() As Integer

    Private AccDist() As Single
    Private AccFB() As Single

    Private arrPrint() As String

    Private booRodCor As Boolean
    Dim booRefCor As Boolean

    Private blnAccSecMis As Boolean
    Private blnRej As Boolean
    Private ReadOnly blnJctPt As Boolean

    Private Elev() As Double

    Private PF As Font

    Private HighPt As Integer
    Private intArrayIndex As Integer
    Private intMaxLines As Integer
    Private intPgNum As Integer
    Private LowPt As Integer

    Private StartPt As Short

    ''' <summary>
    ''' Like blnJctPt, it is ReadOnly and keeps its default, 0, unless a constructor assigns it.
    ''' </summary>
    Private ReadOnly StdErrTol As Single

End Class
