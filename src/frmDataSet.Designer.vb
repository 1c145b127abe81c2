<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataSet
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
	Public WithEvents cmdCompShift As System.Windows.Forms.Button
	Public WithEvents txtShiftLon As System.Windows.Forms.TextBox
	Public WithEvents txtShiftLat As System.Windows.Forms.TextBox
	Public WithEvents cmdPhotoDir As System.Windows.Forms.Button
	Public WithEvents txtPhotoDir As System.Windows.Forms.TextBox
	Public WithEvents txtMaxEl As System.Windows.Forms.TextBox
	Friend WithEvents GBH As System.Windows.Forms.GroupBox
	Friend WithEvents GBV As System.Windows.Forms.GroupBox
#End Region
End Class
