Option Strict Off
Option Explicit On

Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Drawing.Printing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Sub SetupDefaults()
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
        With frmSetup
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

            .cboZone1.Text = ""
            .cboZone2.Text = ""
            .cboZone3.Text = ""
            .cboZone4.Text = ""

            .cboZone5.Text = ""
            LoadComboRegion(.cboCountry, "Country", "")
            LoadComboRegion(.cboState, "State", "US")
            .cboCountry.Text = "US"
            .cboState.Text = ""
            LoadCombo(My.Application.Info.DirectoryPath & "\Groups.dat", .cboGroup, 1, strErrors)
            .cboGroup.Text = ""
            LoadComboCat(My.Application.Info.DirectoryPath & "\Contrib.dat", .cboAgency, "", 0, 0, 2, 6, 8, 65, strErrors)
            .cboAgency.Text = ""
            .cboCOP.Text = ""
            .cboDistUnits.Items.Add("FEET")
            .cboDistUnits.Items.Add("METERS")
            .cboDistUnits.Text = "FEET"
            .cboHemi1.Items.Add("N")
            .cboHemi1.Items.Add("S")
            .cboHemi1.Text = "N"
            .cboHemi2.Items.Add("E")
            .cboHemi2.Items.Add("W")
            .cboHemi2.Text = "W"
            LoadCombo(My.Application.Info.DirectoryPath & "\Horizontal_Datum.dat", .cboHorzDatum, 2, strErrors)
            .cboHorzDatum.Text = "83"
            LoadCombo(My.Application.Info.DirectoryPath & "\Vertical_Datum.dat", .cboVertDatum, 2, strErrors)
            .cboVertDatum.Text = "88"
            .cboNewMkCat.Items.Add("D - Disk")
            .cboNewMkCat.Items.Add("R - Rod")
            .cboNewMkCat.Items.Add("L - Landmark")
            .cboNewMkCat.Items.Add("O - Other")
            .cboNewMkCat.Text = ""
            .cboNewMkType.Items.Add("DD")
            .cboNewMkType.Items.Add("DB")
            .cboNewMkType.Items.Add("DG")
            .cboNewMkType.Items.Add("DH")
            .cboNewMkType.Items.Add("DJ")
            .cboNewMkType.Items.Add("F")
            .cboNewMkType.Items.Add("I")
            .cboNewMkType.Text = ""
            LoadCombo(My.Application.Info.DirectoryPath & "\Magnetism.dat", .cboNewMkMag, 1, strErrors)
            .cboNewMkMag.Text = "N"
            LoadCombo(My.Application.Info.DirectoryPath & "\Setting.dat", .cboNewMkSet, 2, strErrors)
            .cboNewMkSet.Text = ""
            .cboNewMkStab.Text = ""
            ' The dialog is modal. Both files below are written from whatever the combos hold when
            ' it closes.
            .ShowDialog()
        End With
        ReDim strProgSettings(7)
        strProgSettings(0) = "[settings]"
        strProgSettings(1) = "rem Do not change setting name (before '=')."
        strProgSettings(2) = "rem Change the 'Support File Path' if you wish to keep program"
        strProgSettings(3) = "rem defaults and support files in a common directory on a file server."
        strProgSettings(4) = "rem Then move all .txt and .dat files to that location."
        ' The path is stored with the trailing backslash set above, and Defaults.txt is appended
        ' to it below with no separator, so it must keep ending in a backslash.
        strProgSettings(5) = "Support File Path=" & frmSetup.cboSupportFilePath.Text
        strProgSettings(6) = "Help File=" & frmSetup.cboHelpFilePath.Text
        ATF(My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini", strProgSettings, "DOS", strErrors, 0)
        If strErrors <> "" Then
            GoTo SetupDefaults_Error
        End If

        ReDim strProgSettings(35)
        strProgSettings(0) = "[settings]"
        strProgSettings(1) = "rem Do not change setting name (before '=')."
        strProgSettings(2) = "rem The following items are for several programs:"
        strProgSettings(3) = "Ellipsoid a=" & frmSetup.cboEllipsoid.Text
        strProgSettings(4) = "Ellipsoid e2=" & frmSetup.cboE2.Text
        strProgSettings(5) = "SPC Zone1=" & frmSetup.cboZone1.Text
        strProgSettings(6) = "SPC Zone2=" & frmSetup.cboZone2.Text
        strProgSettings(7) = "SPC Zone3=" & frmSetup.cboZone3.Text
        strProgSettings(8) = "SPC Zone4=" & frmSetup.cboZone4.Text
        strProgSettings(9) = "SPC Zone5=" & frmSetup.cboZone5.Text
        ' These Left calls keep only the code from "code - description" entries. For example, "D -
        ' Disk" is saved as NewMarkCat=D. Agency keeps the first six characters.
        strProgSettings(10) = "Country=" & Strings.Left(frmSetup.cboCountry.Text, 2)
        strProgSettings(11) = "State=" & Strings.Left(frmSetup.cboState.Text, 2)
        strProgSettings(12) = "Group=" & Strings.Left(frmSetup.cboGroup.Text, 1)
        strProgSettings(13) = "Agency=" & Strings.Left(frmSetup.cboAgency.Text, 6)
        strProgSettings(14) = "COP=" & frmSetup.cboCOP.Text
        strProgSettings(15) = "Units=" & frmSetup.cboDistUnits.Text
        strProgSettings(16) = "Hemi1=" & frmSetup.cboHemi1.Text
        strProgSettings(17) = "Hemi2=" & frmSetup.cboHemi2.Text
        strProgSettings(18) = "Horizontal Datum=" & Strings.Left(frmSetup.cboHorzDatum.Text, 2)
        strProgSettings(19) = "Vertical Datum=" & Strings.Left(frmSetup.cboVertDatum.Text,
                                                           2)
        strProgSettings(20) = "NewMarkCat=" & Strings.Left(frmSetup.cboNewMkCat.Text, 1)
        strProgSettings(21) = "NewMarkType=" & Strings.Left(frmSetup.cboNewMkType.Text, 2)
        strProgSettings(22) = "NewMarkMagCode=" & Strings.Left(frmSetup.cboNewMkMag.Text, 1)
        strProgSettings(23) = "NewMarkSetCode=" & Strings.Left(frmSetup.cboNewMkSet.Text, 2)
        strProgSettings(24) = "NewMarkStability=" & frmSetup.cboNewMkStab.Text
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
        ATF(frmSetup.cboSupportFilePath.Text & "Defaults.txt", strProgSettings, "DOS", strErrors, 0)
        ' The form is closed only after both files are built, because their values are read from
        ' its controls.
        frmSetup.Close()
        If strErrors <> "" Then
            GoTo SetupDefaults_Error
        End If
GoTo_Exit:
        Exit Sub

SetupDefaults_Error:
        ' FileClose with no arguments closes every file opened with FileOpen, whichever one was
        ' open when the error hit.
        FileClose()

        MsgBox(Err.Description & vbCrLf & strErrors)

        SaveErrorInfo(Err.Description, strErrors, Me.Name, "SetupDefaults")
    End Sub

    ''' <summary>
    ''' Opens the record editor that matches the file type for the selected text in frmEdit. .afl
    ''' and .bfl selections do nothing.
    ''' </summary>
    Public Sub SetupEditor(ByRef strFileType As String)
        Dim varTemp As Integer, strText As String, strBefore As String

        On Error GoTo SetupEditor_Error
        Select Case strFileType
            Case ".afl"
            Case ".bfl"
            Case ".hgz", ".hgz88", ".dat", ".lst", ".rst", ".z88", ".z29"
                If frmEdit.txtEdit.SelectionLength > 0 Then
                    varTemp = Val(Mid(frmEdit.sb.Items(0).Text, 7))
                    ' Line breaks are removed so the editor gets one record. The replacement
                    ' always ends in a single vbCrLf, so it fits a selection that covers whole
                    ' lines including the final line break.
                    strText = Replace(frmEdit.txtEdit.SelectedText, vbCrLf, "")
                    frmBBKEditor.SetUpForm(strText)
                    strBefore = Strings.Left(frmEdit.txtEdit.Text, frmEdit.txtEdit.SelectionStart)
                    frmBBKEditor.ShowDialog(frmEdit)
                    ' The editor returns the edited record in Tag. An empty Tag or "Canceled"
                    ' leaves the text unchanged.
                    If frmBBKEditor.Tag <> "" And frmBBKEditor.Tag <> "Canceled" Then
                        strText = frmBBKEditor.Tag & vbCrLf
                        frmEdit.txtEdit.SelectedText = strText
                        frmEdit.ChangesNotSaved = True
                    End If
                End If
            Case ".lvl", ".bok"
                If frmEdit.txtEdit.SelectionLength > 0 Then
                    ' Columns 93 to 97 of the record are used when they hold a positive number.
                    ' Otherwise the number after the sixth character of the status bar text is
                    ' used.
                    If Val(Mid(frmEdit.txtEdit.SelectedText, 93, 5)) > 0 Then
                        varTemp = Val(Mid(frmEdit.txtEdit.SelectedText, 93, 5))
                    Else
                        varTemp = Val(Mid(frmEdit.sb.Items(0).Text, 7))
                    End If
                    strText = Replace(frmEdit.txtEdit.SelectedText, vbCrLf, "")
                    frmlvlEditor.SetUpForm(strText, varTemp)
                    frmlvlEditor.ShowDialog()
                    If frmlvlEditor.Tag <> "" And frmlvlEditor.Tag <> "Canceled" Then
                        strText = frmlvlEditor.Tag & vbCrLf
                        frmEdit.txtEdit.SelectedText = strText
                        frmEdit.ChangesNotSaved = True
                    End If
                End If
            Case ".txt"
                ' Only .txt files whose name ends in ri.txt or riload.txt, in any case, open the
                ' RI editor. Other .txt files are left alone.
                If (frmEdit.txtEdit.SelectionLength > 0) And (LCase(Strings.Right(frmEdit.EditFileName, 6)) = "ri.txt" Or
                                                              LCase(Strings.Right(frmEdit.EditFileName, 10)) =
                                                              "riload.txt") _
                    Then
                    strText = Replace(frmEdit.txtEdit.SelectedText, vbCrLf, "")
                    frmRIEdit.SetUpForm(strText)
                    strBefore = Strings.Left(frmEdit.txtEdit.Text, frmEdit.txtEdit.SelectionStart)
                    frmRIEdit.ShowDialog()
                    If frmRIEdit.Tag <> "" And frmRIEdit.Tag <> "Canceled" Then
                        strText = frmRIEdit.Tag & vbCrLf
                        frmEdit.txtEdit.SelectedText = strText
                        frmEdit.ChangesNotSaved = True
                    End If
                End If
        End Select

GoTo_Exit:
        Exit Sub

SetupEditor_Error:
        MsgBox(Err.Description, , "Setup File Type")
        SaveErrorInfo(Err.Description, "", Me.Name, "SetupEditor")
    End Sub


    Private Sub mnuAddDesigToHgz_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAddDesigToHgz.Click
        Dim intFF1 As Short
        Dim intFF2 As Short
        Dim strLine As String = ""
        Dim shtChanged As Short
        Dim intPtr As Short
        Dim strExt As String = ""
        Dim strDescFile As String = ""
        Dim strFolder As String = ""

        On Error GoTo AddDesigToHgzError
        strFolder = GetSetting(My.Application.Info.Title, "Settings", "LastDirectory", "")
        ' The description file is loaded only while mnuEdit is disabled; otherwise the Des entries
        ' already loaded are used. strDescFile is empty, so GetDescripFname always shows the open
        ' dialog here.
        If mnuEdit.Enabled = False Then GetDescripFname(strFolder, strExt, strDescFile)
        Cursor.Current = Cursors.WaitCursor
        intFF1 = FreeFile()
        FileOpen(intFF1, BbkObsFile, OpenMode.Input)
        intFF2 = FreeFile()
        ' gblAppDataFolder must end with a path separator for this name to land inside it.
        FileOpen(intFF2, gblAppDataFolder & "Bbk.tmp", OpenMode.Output)
        Do Until EOF(intFF1)
            strLine = LineInput(intFF1)
            ' Only records with "*30*" in columns 7 to 10 are touched. Columns 11 to 14 give the
            ' Des index, and columns 15 to 39 hold the 25-character designation.
            If Mid(strLine, 7, 4) = "*30*" Then
                intPtr = Val(Mid(strLine, 11, 4))
                ' Trimmed text is compared so padding alone does not count as a change. An empty
                ' description never overwrites an existing designation.
                If Trim(Mid(strLine, 15, 25)) <> Trim(Strings.Left(Des(intPtr), 25)) And Trim(Des(intPtr)) <> "" Then
                    ' The Mid statement overwrites in place and never changes the line length, so
                    ' a record shorter than 39 characters gets only part of the designation.
                    Mid(strLine, 15, 25) = Fmt3(Des(intPtr), 25)
                    shtChanged = shtChanged + 1
                End If
            End If
            ' Every line is written, changed or not, so the temp file is a full copy of the
            ' observation file.
            PrintLine(intFF2, strLine)
        Loop
        ' Both files must be closed before the original is deleted and the temp file renamed.
        FileClose(intFF1, intFF2)
        ' The original goes to the Recycle Bin before the rename. If the rename fails, the new
        ' content remains only in Bbk.tmp.
        My.Computer.FileSystem.DeleteFile(BbkObsFile, FileIO.UIOption.OnlyErrorDialogs,
                                          FileIO.RecycleOption.SendToRecycleBin)
        Rename(gblAppDataFolder & "Bbk.tmp", BbkObsFile)
        Cursor.Current = Cursors.Default
        MsgBox(shtChanged.ToString & " designations changed!")
        Exit Sub

AddDesigToHgzError:
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuAddDesigToHgz.Click")
    End Sub

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Sub GetDescripFname(ByRef strLastFolder As String, ByRef Ext As String, ByRef DFile As String)
        Dim strErrors As String = "", strLine As String = "", intListFile As Short, strListFile As String = "",
            strDir As String = ""
        Dim Response As String, strNHData() As String, strTitles() As String

        On Error GoTo GetDescripFname_Error
        If My.Computer.FileSystem.DirectoryExists(strLastFolder) Then
            OFD1.InitialDirectory = strLastFolder
        Else
            OFD1.InitialDirectory = "c:\"
        End If

        ' The dialog opens only when DFile does not name an existing file.
        If Not My.Computer.FileSystem.FileExists(DFile) Then
            With OFD1
                .Filter = "(Description Files)|*.ha;*.bbk;*.lst;*.des;*.dsc"
                .Title = "Open Description File"
                .FileName = ""
                .DefaultExt = ".dsc"
                .ShowDialog()
            End With
            DFile = OFD1.FileName
        End If
        ' A cancelled dialog leaves FileName empty, which ends here. This exit skips the PB reset
        ' at GetDescripFname_Exit.
        If DFile = "" Then Exit Sub
        Ext = LCase(IO.Path.GetExtension(DFile))
        ' A file with no extension is read as a .dsc file.
        If Ext = "" Then
            Ext = ".dsc"
        End If
        Select Case Ext
            Case ".des"
                DesFile = DFile
                ReadFile(DesFile, strErrors)
                If strErrors <> "" Then
                    MsgBox(strErrors)
                    Exit Sub
                End If
                ReadDesFile(strErrors)
                If strErrors <> "" Then
                    MsgBox(strErrors)
                    Exit Sub
                End If
                frmDataSet.SetUpForm("des")
                strDir = Path.GetDirectoryName(DesFile) & "\"
                ' The last .des file and its folder are saved only after both reads succeed.
                SaveSetting(My.Application.Info.Title, "Settings", "LastDesFullName", DesFile)
                SaveSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", strDir)
            Case ".lst"
                BbkDesFile = DFile
                ReadGEODDESC(strErrors)
            Case ".bbk"
                BbkDesFile = DFile
                ReadGEODDESC(strErrors)
            Case ".ha"
                BbkDesFile = DFile
                ReadGEODDESC(strErrors)
                If strErrors <> "" Then
                    MsgBox(strErrors)
                    Exit Sub
                End If
            Case ".dsc"
                ReadDFile(DFile, strErrors)
                If strErrors <> "" Then
                    MsgBox(strErrors)
                    Exit Sub
                End If
        End Select

GetDescripFname_Exit:
        PB.Visible = False
        Exit Sub
GetDescripFname_Error:
        FileClose()
        PB.Visible = False
        MsgBox(Err.Description & vbCrLf & strErrors, MsgBoxStyle.Exclamation, "GetDescripFname")
        SaveErrorInfo(Err.Description, strErrors, Me.Name, "GetDescripFname")
    End Sub

End Class
