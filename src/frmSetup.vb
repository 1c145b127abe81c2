Option Strict Off
Option Explicit On

''' <summary>
''' The program-defaults dialog (Options > Change Program Defaults, and the first start). Its
''' caller runs SetupDefaults, ShowDialog and CreateIniFile in turn on the default instance.
''' OK and Cancel hand back "Okay" or "Canceled" in Tag.
''' </summary>
Friend Class frmSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the combo boxes with their lists (from the program folder) and default values. Mess
    ''' is empty on success.
    ''' </summary>
    Public Sub SetupDefaults(ByRef Mess As String)
        'Checks for application settings ini file and if it does not exist
        'prompt for support/data files and create settings ini file
        'Also if help file
        'is not in program folder, prompt for location if not found in program folder.
        'Updates program SupportFilePath variable and settings file with location.
        On Error GoTo SetupDefaults_Error

        Dim strBuffer As String, strTemp As String
        Dim strErrors As String, intSupportF As Short, strSettings() As String
        Dim Response As String, strDir As String, strHelp As String
        Dim strProgSettings() As String

        strErrors = ""
        strDir = ""
        strHelp = ""
        strTemp = ""
        ReDim strSettings(0)
        With Me
            .cboSupportFilePath.Text = My.Application.Info.DirectoryPath & "\"
            .cboHelpFilePath.Text = My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".chm"
            .cboEllipsoid.Text = "6378137"
            .cboE2.Text = "0.006694380022903416"
            'Load dropdown zones or datum combos
            If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\Zones.txt") = True Then
                strBuffer = My.Application.Info.DirectoryPath & "\Zones.txt"
                FTA(strBuffer, strSettings, strTemp, strErrors, False)
                ' On an error no combo is filled and no settings file is written.
                If strErrors <> "" Then GoTo SetupDefaults_Error
                For intSupportF = LBound(strSettings) To UBound(strSettings)
                    ' Each zone combo gets the first five characters of every line, so a longer
                    ' zone code is cut short.
                    .cboZone1.Items.Add(Strings.Left(strSettings(intSupportF), 5))
                    .cboZone2.Items.Add(Strings.Left(strSettings(intSupportF), 5))
                    .cboZone3.Items.Add(Strings.Left(strSettings(intSupportF), 5))
                    .cboZone4.Items.Add(Strings.Left(strSettings(intSupportF), 5))
                    .cboZone5.Items.Add(Strings.Left(strSettings(intSupportF), 5))
                Next intSupportF
            End If

            ' The defaults in force (read from Defaults.txt by CheckLoadFiles), or these values
            ' where none is set yet, as at the first start.
            .cboZone1.Text = gblZone1
            .cboZone2.Text = gblZone2
            .cboZone3.Text = gblZone3
            .cboZone4.Text = gblZone4

            .cboZone5.Text = gblZone5
            LoadComboRegion(.cboCountry, "Country", "")
            LoadComboRegion(.cboState, "State", "US")
            .cboCountry.Text = If(gblCountry = "", "US", gblCountry)
            .cboState.Text = gblState
            LoadCombo(My.Application.Info.DirectoryPath & "\Groups.dat", .cboGroup, 1, strErrors)
            .cboGroup.Text = gblGroup
            ' The match column is 1, not 0: LoadComboCat calls Mid on it even when nothing is matched.
            LoadComboCat(My.Application.Info.DirectoryPath & "\Contrib.dat", .cboAgency, "", 1, 0, 2, 6, 8, 65, strErrors)
            .cboAgency.Text = gblAgency
            .cboCOP.Text = gblCOP
            .cboDistUnits.Items.Add("FEET")
            .cboDistUnits.Items.Add("METERS")
            .cboDistUnits.Text = If(gblUnits = "", "FEET", gblUnits)
            .cboHemi1.Items.Add("N")
            .cboHemi1.Items.Add("S")
            .cboHemi1.Text = If(gblHemi1 = "", "N", gblHemi1)
            .cboHemi2.Items.Add("E")
            .cboHemi2.Items.Add("W")
            .cboHemi2.Text = If(gblHemi2 = "", "W", gblHemi2)
            LoadCombo(My.Application.Info.DirectoryPath & "\Horizontal_Datum.dat", .cboHorzDatum, 2, strErrors)
            .cboHorzDatum.Text = "83"
            LoadCombo(My.Application.Info.DirectoryPath & "\Vertical_Datum.dat", .cboVertDatum, 2, strErrors)
            .cboVertDatum.Text = "88"
            .cboNewMkCat.Items.Add("D - Disk")
            .cboNewMkCat.Items.Add("R - Rod")
            .cboNewMkCat.Items.Add("L - Landmark")
            .cboNewMkCat.Items.Add("O - Other")
            .cboNewMkCat.Text = gblMkCat
            .cboNewMkType.Items.Add("DD")
            .cboNewMkType.Items.Add("DB")
            .cboNewMkType.Items.Add("DG")
            .cboNewMkType.Items.Add("DH")
            .cboNewMkType.Items.Add("DJ")
            .cboNewMkType.Items.Add("F")
            .cboNewMkType.Items.Add("I")
            .cboNewMkType.Text = gblMkType
            LoadCombo(My.Application.Info.DirectoryPath & "\Magnetism.dat", .cboNewMkMag, 1, strErrors)
            .cboNewMkMag.Text = If(gblMkMagCode = "", "N", gblMkMagCode)
            LoadCombo(My.Application.Info.DirectoryPath & "\Setting.dat", .cboNewMkSet, 2, strErrors)
            .cboNewMkSet.Text = gblMkSetCode
            .cboNewMkStab.Text = gblMkStab
        End With
        Exit Sub

SetupDefaults_Error:
        FileClose()
        Mess = Err.Description & vbCrLf & strErrors
        SaveErrorInfo(Err.Description, strErrors, Me.Name, "SetupDefaults")
    End Sub

    ''' <summary>
    ''' Writes Melvolio.ini in the program folder (with the current Base URL and Base FTP) and
    ''' Defaults.txt in the chosen support path, then closes the form. Mess is empty on success.
    ''' </summary>
    Public Sub CreateIniFile(ByRef Mess As String)
        On Error GoTo SetupDefaults_Error

        Dim strErrors As String = "", strProgSettings() As String
        ' The dialog is modal. Both files below are written from whatever the combos hold when
        ' it closes.
        ReDim strProgSettings(8)
        strProgSettings(0) = "[settings]"
        strProgSettings(1) = "rem Do not change setting name (before '=')."
        strProgSettings(2) = "rem Change the 'Support File Path' if you wish to keep program"
        strProgSettings(3) = "rem defaults and support files in a common directory on a file server."
        strProgSettings(4) = "rem Then move all .txt and .dat files to that location."
        ' The path is stored with the trailing backslash set above, and Defaults.txt is appended
        ' to it below with no separator, so it must keep ending in a backslash.
        strProgSettings(5) = "Support File Path=" & Me.cboSupportFilePath.Text
        strProgSettings(6) = "Help File=" & Me.cboHelpFilePath.Text
        strProgSettings(7) = "Base URL=" & BaseUrl
        strProgSettings(8) = "Base FTP=" & BaseFtp
        ATF(My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini", strProgSettings, "DOS", strErrors, 0)
        If strErrors <> "" Then
            GoTo SetupDefaults_Error
        End If

        ReDim strProgSettings(35)
        strProgSettings(0) = "[settings]"
        strProgSettings(1) = "rem Do not change setting name (before '=')."
        strProgSettings(2) = "rem The following items are for several programs:"
        strProgSettings(3) = "Ellipsoid a=" & Me.cboEllipsoid.Text
        strProgSettings(4) = "Ellipsoid e2=" & Me.cboE2.Text
        strProgSettings(5) = "SPC Zone1=" & Me.cboZone1.Text
        strProgSettings(6) = "SPC Zone2=" & Me.cboZone2.Text
        strProgSettings(7) = "SPC Zone3=" & Me.cboZone3.Text
        strProgSettings(8) = "SPC Zone4=" & Me.cboZone4.Text
        strProgSettings(9) = "SPC Zone5=" & Me.cboZone5.Text
        ' These Left calls keep only the code from "code - description" entries. For example, "D -
        ' Disk" is saved as NewMarkCat=D. Agency keeps the first six characters.
        strProgSettings(10) = "Country=" & Strings.Left(Me.cboCountry.Text, 2)
        strProgSettings(11) = "State=" & Strings.Left(Me.cboState.Text, 2)
        strProgSettings(12) = "Group=" & Strings.Left(Me.cboGroup.Text, 1)
        strProgSettings(13) = "Agency=" & Strings.Left(Me.cboAgency.Text, 6)
        strProgSettings(14) = "COP=" & Me.cboCOP.Text
        strProgSettings(15) = "Units=" & Me.cboDistUnits.Text
        strProgSettings(16) = "Hemi1=" & Me.cboHemi1.Text
        strProgSettings(17) = "Hemi2=" & Me.cboHemi2.Text
        strProgSettings(18) = "Horizontal Datum=" & Strings.Left(Me.cboHorzDatum.Text, 2)
        strProgSettings(19) = "Vertical Datum=" & Strings.Left(Me.cboVertDatum.Text,
                                                           2)
        strProgSettings(20) = "NewMarkCat=" & Strings.Left(Me.cboNewMkCat.Text, 1)
        strProgSettings(21) = "NewMarkType=" & Strings.Left(Me.cboNewMkType.Text, 2)
        strProgSettings(22) = "NewMarkMagCode=" & Strings.Left(Me.cboNewMkMag.Text, 1)
        strProgSettings(23) = "NewMarkSetCode=" & Strings.Left(Me.cboNewMkSet.Text, 2)
        strProgSettings(24) = "NewMarkStability=" & Me.cboNewMkStab.Text
        strProgSettings(25) = "rem The following items are for the Melvolio program:"
        ' Each key below holds five comma-separated values in this class order. For example, the
        ' third maxsight value, 60, applies to class 21. Keep the count and order in step.
        strProgSettings(26) = "rem data items are by order/class 11,12,21,22,30"
        strProgSettings(27) = "maxcoll=0.050,0.050,0.050,0.050,0.050"
        strProgSettings(28) = "minnumread=3,3,3,3,3"
        strProgSettings(29) = "maxreaderr=0.10,0.10,0.30,0.30,0.50"
        strProgSettings(30) = "setupimbalance=2,5,5,10,10"
        strProgSettings(31) = "runimbalance=4,10,10,10,10"
        strProgSettings(32) = "maxsight=50,60,60,70,90"
        strProgSettings(33) = "mdsh1-h2=0.30,0.30,0.60,0.70,1.30"
        strProgSettings(34) = "sectionmisclosure=3,4,6,8,12"
        ATF(Me.cboSupportFilePath.Text & "Defaults.txt", strProgSettings, "DOS", strErrors, 0)
        ' The form is closed only after both files are built, because their values are read from
        ' its controls.
        Me.Close()
        If strErrors <> "" Then
            GoTo SetupDefaults_Error
        End If
GoTo_Exit:
        Exit Sub

SetupDefaults_Error:
        ' FileClose with no arguments closes every file opened with FileOpen, whichever one was
        ' open when the error hit.
        FileClose()

        Mess = Err.Description & vbCrLf & strErrors

        SaveErrorInfo(Err.Description, strErrors, Me.Name, "CreateIniFile")
    End Sub

    ' DialogResult ends ShowDialog and hides the form; under Mono a plain Hide during frmMain's Load
    ' left the main window disabled.
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Tag = "Okay"
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Tag = "Canceled"
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
