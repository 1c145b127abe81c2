Partial Friend Class frmDataSet
    Inherits Form

    Public WithEvents txtCOPInit As TextBox
    Public WithEvents txtCOPName As TextBox
    Public WithEvents cboState As ComboBox
    Public WithEvents cboAgency As ComboBox
    Public WithEvents cmdCompute As Button
    Public WithEvents cboMinHemi2 As ComboBox
    Public WithEvents cboMaxHemi2 As ComboBox
    Public WithEvents cboMaxHemi1 As ComboBox
    Public WithEvents cboMinHemi1 As ComboBox
    Public WithEvents txtMaxLon As TextBox
    Public WithEvents txtMinLon As TextBox
    Public WithEvents txtMaxLat As TextBox
    Public WithEvents txtMinLat As TextBox
    Public WithEvents txtAgcyName As TextBox
    Public WithEvents cboAgcyGrp As ComboBox
    Public WithEvents cboAccType As ComboBox
    Public WithEvents cmdOkay As Button
    Public WithEvents txtProjTitle As TextBox
    Public WithEvents txtLine As TextBox
    Public WithEvents txtAccession As TextBox
    Public WithEvents txtJobCode As TextBox
    Public WithEvents Label6 As Label
    Public WithEvents Label5 As Label
    Public WithEvents Label3 As Label
    Public WithEvents lblCOPInit As Label
    Public WithEvents lblCOPName As Label
    Public WithEvents lblState As Label
    Public WithEvents lblLon As Label
    Public WithEvents lblLat As Label
    Public WithEvents lblMax As Label
    Public WithEvents lblMin As Label
    Public WithEvents Line2 As Label
    Public WithEvents Line1 As Label
    Public WithEvents lblProjLimits As Label
    Public WithEvents lblCatCode As Label
    Public WithEvents lblAccCode As Label
    Public WithEvents lblAgcyName As Label
    Public WithEvents lblComment As Label
    Public WithEvents lblProjTitle As Label
    Public WithEvents lblLine As Label
    Public WithEvents lblAccession As Label
    Public WithEvents lblAgency As Label
    Public WithEvents lblJobCode As Label
End Class
