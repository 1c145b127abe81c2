' Collects the project-level data for a dataset, works out its coordinate limits and saves them as
' the header record of the des file. cmdCompute_Click reads the station extremes from DesFile
' through GetLatLonLimits. It widens them outward to whole arc-seconds and shows them as DMS text
' with hemisphere letters and the highest elevation. cmdOkay_Click validates the form, packs the
' fields into fixed-width strings in the shared Desc variable, writes them as record 0 with
' WriteRecord, then calls ReIndex and stores settings and globals. Load fills the combos from
' support files under SupportFilePath and from globals; Enter handlers select field text, and
' Leave handlers check DMS input.
Imports System.IO

Partial Class frmDataSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the limit fields from the stations already in DesFile. Maximum values are rounded
    ''' outward and minimum values truncated, so the displayed box encloses every point
    ''' GetLatLonLimits reports.
    ''' </summary>
    Private Sub cmdCompute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCompute.Click
        Dim MinLat, MinLon, MaxElv, MaxLat, MaxLon As Double
        ' These arrays hold indices 0 to 9999 and are passed to GetLatLonLimits with the limit
        ' variables.
        Dim arrLat(9999) As Double
        Dim arrLon(9999) As Double
        Dim NSHemi As String = ""
        Dim EWHemi As String = ""
        Dim TempRad As Double
        Dim Templat As String = ""
        Dim Templon As String = ""

        ' Any run-time error jumps to the handler, which closes all open files, shows the message
        ' and logs it under this handler's name.
        On Error GoTo SaveResultsError

        ' Get Min, Max Lat and Long
        GetLatLonLimits(DesFile, MinLat, MinLon, MaxLat, MaxLon, MaxElv, _
                        NSHemi, EWHemi, arrLat, arrLon)

        ' Max latitude rounds up to next largest arc-sec
        MaxLat = MaxLat * 3600
        ' Int drops the fraction before adding one, so the maximum always moves up by at least one
        ' arc-second. For example, 38.50001° gives 138600.036, then 138600, then 138601, then
        ' 38.500278°; an exact 45° (162000) still becomes 162001.
        MaxLat = Int(MaxLat)
        MaxLat = MaxLat + 1
        MaxLat = MaxLat / 3600
        TempRad = DegToRad(MaxLat)
        ' RadToDMS writes the formatted text into Templat; the latitude calls pass False as the
        ' last flag and the longitude calls pass True.
        RadToDMS(TempRad, Templat, 4, 0, False, False)
        txtMaxLat.Text = Templat

        ' Min latitude truncates to whole arc-sec
        MinLat = MinLat * 3600
        ' Truncation moves the minimum down to a whole arc-second. For example, 30.99999° gives
        ' 111599.964, then 111599, then 30.999722°.
        MinLat = Int(MinLat)
        MinLat = MinLat / 3600

        TempRad = DegToRad(MinLat)
        RadToDMS(TempRad, Templat, 4, 0, False, False)
        txtMinLat.Text = Templat

        ' Max longitude rounds up to next largest arc-sec
        MaxLon = MaxLon * 3600
        MaxLon = Int(MaxLon)
        MaxLon = MaxLon + 1
        MaxLon = MaxLon / 3600
        TempRad = DegToRad(MaxLon)
        RadToDMS(TempRad, Templon, 4, 0, False, True)
        txtMaxLon.Text = Templon
        ' A six-character longitude result gets a leading zero, so the degrees field lines up with
        ' three-digit longitudes.
        If Len(txtMaxLon.Text) = 6 Then txtMaxLon.Text = "0" & txtMaxLon.Text

        ' Min longitude truncates to whole arc-sec
        MinLon = MinLon * 3600
        MinLon = Int(MinLon)
        MinLon = MinLon / 3600
        TempRad = DegToRad(MinLon)
        RadToDMS(TempRad, Templon, 4, 0, False, True)
        txtMinLon.Text = Templon
        If Len(txtMinLon.Text) = 6 Then txtMinLon.Text = "0" & txtMinLon.Text


        ' The one hemisphere pair returned by GetLatLonLimits is put in both the minimum and
        ' maximum combos.
        cboMinHemi1.Text = NSHemi
        cboMaxHemi1.Text = NSHemi
        cboMinHemi2.Text = EWHemi
        cboMaxHemi2.Text = EWHemi
        ' Three fixed decimals, so 123.4567 shows as "123.457".
        txtMaxEl.Text = MaxElv.ToString("###0.000")

        Exit Sub

SaveResultsError:
        ' FileClose with no arguments closes every file opened with FileOpen, including any left
        ' open by GetLatLonLimits.
        FileClose()
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Compute Project Limits")
        SaveErrorInfo(Err.Description, "", Me.Name, "cmdCompute.Click")
    End Sub


    ''' <summary>
    ''' Saves the form as the project record. It validates first, builds Desc, writes it to DesFile
    ''' as record 0 and reindexes the file. When the product name matches, it also writes a
    ''' trajectory header, then stores settings and globals and closes with Tag set to "Okay".
    ''' </summary>
    Public Sub cmdOkay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOkay.Click
        Dim Index As Short
        Dim DatayrList As Boolean = False
        Dim InfMsg As String = ""
        Dim COPName, MaxHemLat, MaxHemLon As String
        Dim Line As String
        Dim TitleLine As String
        Dim CommentLine As String
        Dim Temp As String

        On Error GoTo SaveResultsError

        ' With no des file chosen, the record goes to TempDes.des in the application data folder.
        If DesFile = "" Then
            DesFile = gblAppDataFolder & "TempDes.des"
        End If

        ' Check mandatory data were provided
        CheckHData(DatayrList)
        If DatayrList Then
            Exit Sub
        End If

        If Trim$(txtJobCode.Text) = "" Then
            MsgBox("Two-letter job code required!")
            Exit Sub
        End If

        ' Leave out accession ID in first 34 columns to enter later, from file name.
        Line = Space(34) & Fmt3(cboAccType.Text, 3) & Fmt3(txtAccession.Text, 8) & _
            Fmt3(txtLine.Text, 4) & Fmt3(txtJobCode.Text, 2) & Fmt3(cboAgcyGrp.Text, 1) & _
            Fmt3(cboAgency.Text, 6) & Fmt3(txtAgcyName.Text, 80)
        ' The project title is stored after the marker "A" and the comment after the marker "B",
        ' with the widths passed to Fmt3.
        TitleLine = "A" & Fmt3(txtProjTitle.Text, 280)
        CommentLine = "B" & Fmt3(txtComment.Text, 770)

        ' Desc is cleared, then filled here, and then written by WriteRecord, which receives no
        ' record argument.
        ClearDescVariable()
        Desc.SSNum = "0000"
        Desc.Latitude = Fmt3(txtMinLat.Text, 12)
        Desc.Hemi1 = Fmt3(cboMinHemi1.Text, 1)
        Desc.Longitude = Fmt3(txtMinLon.Text, 13)
        Desc.Hemi2 = Fmt3(cboMinHemi2.Text, 1)
        Desc.OHt = Fmt3(txtMaxEl.Text, 10)
        Desc.RcvrCOP = Fmt3(txtCOPInit.Text, 3)
        ' gblCOP takes the new initials before the write, so it changes even if the save later
        ' fails.
        gblCOP = Desc.RcvrCOP
        Desc.Country = Fmt3(cboCountry.Text, 2)
        Desc.State = Fmt3(cboState.Text, 2)

        ' Update Email so the leading characters match Bin40.des file
        ' (Change @ to ~)
        Desc.SubmitEmail = Replace(txtEmail.Text, "@", "~")
        Desc.Laplace = RemNull(Desc.Laplace)

        ' Expanded Max Hemi lat, expanded Max Hemi lon
        MaxHemLat = Fmt3(cboMaxHemi1.Text, 1) & Fmt3(txtMaxLat.Text, 12)
        MaxHemLon = Fmt3(cboMaxHemi2.Text, 1) & Fmt3(txtMaxLon.Text, 13)
        COPName = Fmt3(txtCOPName.Text, 18)
        gblLatShift = Fmt(txtShiftLat.Text, "#0.00")
        gblLonShift = Fmt(txtShiftLon.Text, "#0.00")

        ' Readers of DescriptiveText depend on this order. If each Fmt3 piece has its requested
        ' width, the first line is 138 characters, the title part 281, the comment part 771, the
        ' maximum lat/lon parts 13 and 14, and the COP name 18, followed by the two shift strings.
        Desc.DescriptiveText = Line & TitleLine & CommentLine & MaxHemLat & MaxHemLon & COPName & gblLatShift & gblLonShift

        Desc.RcvrCOP = Fmt3(txtCOPInit.Text, 3)
        Desc.VDatum = Fmt3(cboVDatum.Text, 2)
        Desc.HOrder = cboHOrder.Text
        Desc.HClass = cboHClass.Text
        Desc.VOrder = cboVOrder.Text
        Desc.VClass = cboVClass.Text
        gblVOrder = cboVOrder.Text
        gblVClass = cboVClass.Text
        ' LastSSN is written with four digits, so 7 becomes "0007".
        Desc.BoxScore = LastSSN.ToString("0000")
        ' This one free file number is reused for the datum lookup and for the trajectory file.
        Index = FreeFile()

        ' A datum name longer than two characters is turned into its two-letter code. Each line of
        ' Horizontal_Datum.dat is uppercased, and the text from its fourth character on is
        ' compared with the combo text. The first two characters of the first matching line are
        ' kept. If nothing matches, HDat keeps what ClearDescVariable left.
        If Len(cboHDatum.Text) > 2 Then
            '  Write only the first 2 letters of Horizonatal datum to file
            FileOpen(Index, SupportFilePath & "Horizontal_Datum.dat", OpenMode.Input)
            While Not EOF(Index)
                Temp = LineInput(Index)
                Temp = UCase$(Temp)
                If Mid(Temp, 4) = cboHDatum.Text Then
                    Desc.HDat = Microsoft.VisualBasic.Left(Temp, 2)
                    Exit While
                End If
            End While
            FileClose(Index)
        Else
            ' Text of two characters or fewer is stored as the code itself.
            Desc.HDat = cboHDatum.Text
        End If

        ' Only the exact text "CLARK 1866" gives "66"; every other value, including empty, gives
        ' "80".
        If cboEllipsoid.Text = "CLARK 1866" Then
            Desc.EDatum = "66"
        Else
            Desc.EDatum = "80"
        End If

        ' Start, GPS start, GPS end and completion dates are each fitted to eight characters.
        Desc.MonDate = Fmt3(txtDtStart.Text, 8)
        Desc.UdgSetDate = Fmt3(txtGPSStart.Text, 8)
        Desc.SatRptDt = Fmt3(txtGPSEnd.Text, 8)
        Desc.RcvrDate = Fmt3(txtDtComp.Text, 8)
        Desc.RecHistory = Trim$(txtPhotoDir.Text)

        gblProjStartDt = Desc.MonDate
        gblProjCompDt = Desc.RcvrDate

        ' WriteRecord and ReIndex report problems through InfMsg rather than by raising errors, so
        ' any non-empty message is sent to the handler and shown there with Err.Description.
        Call WriteRecord(DesFile, 0, DatayrList, InfMsg)
        If Not InfMsg = "" Then GoTo SaveResultsError

        Call ReIndex(DesFile, InfMsg)
        If Not InfMsg = "" Then GoTo SaveResultsError

        ' Desc is cleared again after the write so later code starts from an empty record.
        ClearDescVariable()

        ' OpenMode.Output replaces any existing TraFileName. The "J" line holds the title padded
        ' to 38 characters, the word CALIBRATE and the version, with the date at column 61, the
        ' time at column 72 and tzCode at column 80; the "P" line holds the COP name.
        If Application.ProductName = "Calibrate" Then
            ' If used with Calibrate, create a trajectory file
            FileOpen(Index, TraFileName, OpenMode.Output)
            Print(Index, "J ")
            Print(Index, Fmt3(txtProjTitle.Text, 38))
            Print(Index, "CALIBRATE ")
            Print(Index, Application.ProductVersion)
            Print(Index, TAB(61), Format(Now, "MM-dd-yyyy"))
            Print(Index, TAB(72), Format(Now, "HH:mm:ss"))
            PrintLine(Index, TAB(80), tzCode)
            PrintLine(Index, "P     " + txtCOPName.Text)
            FileClose(Index)
        End If

        ' These values go to the registry under the application title only after the write and
        ' reindex have succeeded.
        SaveSetting(My.Application.Info.Title, "Settings", "RcvrAgcySymbol", cboAgency.Text)
        SaveSetting(My.Application.Info.Title, "Settings", "RecAgcy", txtAgcyName.Text)
        SaveSetting(My.Application.Info.Title, "Settings", "RcvrAgcyGrp", cboAgcyGrp.Text)
        SaveSetting(My.Application.Info.Title, "Settings", "RecCOP", txtCOPInit.Text)
        SaveSetting(My.Application.Info.Title, "Settings", "COP", txtCOPInit.Text)
        SaveSetting(My.Application.Info.Title, "Settings", "State", cboState.Text)
        SaveSetting(My.Application.Info.Title, "Settings", "VDatum", cboVDatum.Text)
        SaveSetting(My.Application.Info.Title, "Settings", "HDatum", cboHDatum.Text)
        SaveSetting(My.Application.Info.Title, "Settings", "Ellipsoid", Trim$(Microsoft.VisualBasic.Left(cboEllipsoid.Text, 16)))
        SaveSetting(My.Application.Info.Title, "Settings", "LastPhotoDir", txtPhotoDir.Text)

        gblVOrder = cboVOrder.Text
        gblVClass = cboVClass.Text
        gblProjTitle = txtProjTitle.Text
        gblVertDatum = cboVDatum.Text
        gblPhotoDir = txtPhotoDir.Text

        ' Tag is set to "Okay" only on this success path; the error path leaves it unchanged.
        Me.Close()
        Me.Tag = "Okay"

        Exit Sub

SaveResultsError:
        FileClose()
        MsgBox(InfMsg & vbCrLf & Err.Description, MsgBoxStyle.Critical, "Save Dataset Data")
        SaveErrorInfo(Err.Description, InfMsg, Me.Name, "cmdOkay.Click")
    End Sub

    ''' <summary>
    ''' ErrMsg starts empty and is passed only so GetPhotoDirectory can include it when it logs an
    ''' error.
    ''' </summary>
    Private Sub cmdPhotoDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPhotoDir.Click
        Dim ErrMsg As String = ""

        GetPhotoDirectory(ErrMsg)
    End Sub

    ''' <summary>
    ''' Picks the dialog's starting folder in order. With no photo directory, it uses the stored
    ''' last des directory (default c:\). Otherwise it uses gblPhotoDir if that folder exists,
    ''' adding a trailing backslash. If gblPhotoDir is set but missing, MyFolder stays empty and the
    ''' dialog opens at c:\.
    ''' </summary>
    Public Sub GetPhotoDirectory(ByRef ErrMsg As String)
        Dim MyFolder As String = ""
        Dim file As String = CurDir()

        On Error GoTo SaveResultsError

        If Trim$(RemNull(gblPhotoDir)) = "" Then
            MyFolder = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", "c:\")
            If Microsoft.VisualBasic.Right(MyFolder, 1) <> "\" Then MyFolder = MyFolder & "\"
        Else
            If My.Computer.FileSystem.DirectoryExists(gblPhotoDir) Then
                If Microsoft.VisualBasic.Right(gblPhotoDir, 1) <> "\" Then
                    gblPhotoDir = gblPhotoDir & "\"
                End If
                MyFolder = gblPhotoDir
            End If
        End If

        Dim dr As DialogResult
        ' The folder dialog belongs to frmMain, so its SelectedPath is shared with any other user
        ' of FBD1.
        With frmMain.FBD1
            If Directory.Exists(MyFolder) Then
                .SelectedPath = MyFolder
            Else
                .SelectedPath = "c:\"
            End If
            dr = .ShowDialog()
        End With

        ' Only OK changes the field and gblPhotoDir; Cancel leaves both as they were.
        If dr = DialogResult.OK Then
            txtPhotoDir.Text = frmMain.FBD1.SelectedPath & "\"
            gblPhotoDir = txtPhotoDir.Text
            ' FileChangeExt is called on the chosen folder with the extensions ".JPG" and ".jpg".
            FileChangeExt(gblPhotoDir, ".JPG", ".jpg")
        End If

Bye:
        Exit Sub

SaveResultsError:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "GetPhotoDirectory")
    End Sub

    Private Sub frmDataSet_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The caption is refreshed on every activation, so it follows any change to DesFile.
        Me.Text = "Data Set Information - " & DesFile
    End Sub

    ''' <summary>
    ''' Esc closes the form, and F1 opens the help file chosen by the application title. Ctrl+V,
    ''' Ctrl+X and Ctrl+C act on the whole Text of an active text box, combo box or list box, not
    ''' just on the selection. Paste replaces all the text and cut empties the control.
    ''' SuppressKeyPress stops the control from also handling the key.
    ''' </summary>
    Private Sub frmDataSet_KeyDown(ByVal sender As System.Object,
                                   ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim Ctrl As Boolean = e.Control
        Dim objControl As Control

        objControl = Me.ActiveControl

        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.F1
                Select Case My.Application.Info.Title
                    Case Is = "WinDesc", "Calibrate"
                        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Windesc.chm", HelpNavigator.Topic, "ProjectData.htm")
                    Case Is = "Melvolio"
                        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "welcome.htm")
                End Select
            Case Keys.V 'Paste
                If Ctrl Then
                    If TypeOf objControl Is TextBox _
                            Or TypeOf objControl Is ComboBox Or TypeOf objControl Is ListBox Then
                        objControl.Text = My.Computer.Clipboard.GetText
                        e.SuppressKeyPress = True
                    End If
                End If

            Case Keys.X
                If Ctrl Then
                    If TypeOf objControl Is TextBox _
                            Or TypeOf objControl Is ComboBox Or TypeOf objControl Is ListBox Then
                        ' SetText is skipped for empty text, so cutting an empty field leaves the
                        ' clipboard unchanged.
                        If objControl.Text <> "" Then My.Computer.Clipboard.SetText(objControl.Text)
                        objControl.Text = ""
                        e.SuppressKeyPress = True
                    End If
                End If

            Case Keys.C 'Copy
                If Ctrl Then
                    If TypeOf objControl Is TextBox _
                            Or TypeOf objControl Is ComboBox Or TypeOf objControl Is ListBox Then
                        If objControl.Text <> "" Then My.Computer.Clipboard.SetText(objControl.Text)
                        e.SuppressKeyPress = True
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Country is loaded and set before State, because the state list is loaded for gblCountry.
    ''' </summary>
    Private Sub frmDataSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim infMsg As String = ""
        Dim Temp As String
        Dim FileName As String

        LoadFormLocationSize(Me)

        LoadComboRegion(cboCountry, "Country", "Country")
        cboCountry.Text = gblCountry
        LoadComboRegion(cboState, "State", gblCountry)
        cboState.Text = gblState

        FileName = SupportFilePath & "Accession.dat"
        LoadCombo(FileName, cboAccType, 3, infMsg)

        FileName = SupportFilePath & "Horizontal_Datum.dat"
        LoadCombo(FileName, cboHDatum, 2, infMsg)
        cboHDatum.Text = gblHorzDatum

        FileName = SupportFilePath & "Ellipsoid.dat"
        LoadCombo(FileName, cboEllipsoid, 0, infMsg)
        LoadComboPart(FileName, cboEllipsoid, 1, 10, infMsg)

        lblSM.Text = "6378137000"
        lblFlat.Text = "2982572221"
        lblSMn.Text = ""

        ' The vertical datum text is saved before LoadCombo and put back afterwards, with "88"
        ' used when it was empty.
        Temp = cboVDatum.Text
        FileName = SupportFilePath & "Vertical_Datum.dat"
        LoadCombo(FileName, cboVDatum, 2, infMsg)
        If Temp = "" Then
            cboVDatum.Text = "88"
        Else
            cboVDatum.Text = Temp
        End If

        FileName = SupportFilePath & "Groups.dat"
        LoadCombo(FileName, cboAgcyGrp, 1, infMsg)
        cboAgcyGrp.Text = gblGroup

        cboAgency.Text = gblAgency

        ' The hemisphere combos keep their items between loads, so the item count check stops N/S
        ' and E/W from being added twice.
        If cboMaxHemi1.Items.Count = 0 Then
            ' Only load NSEW combos first time through
            cboMaxHemi1.Items.Add("N")
            cboMaxHemi1.Items.Add("S")
            cboMaxHemi1.Text = gblHemi1
            cboMaxHemi2.Items.Add("E")
            cboMaxHemi2.Items.Add("W")
            cboMaxHemi2.Text = gblHemi2
            cboMinHemi1.Items.Add("N")
            cboMinHemi1.Items.Add("S")
            cboMinHemi1.Text = gblHemi1
            cboMinHemi2.Items.Add("E")
            cboMinHemi2.Items.Add("W")
            cboMinHemi2.Text = gblHemi2
        End If

        txtCOPInit.Text = gblCOP

        ' The order and class lists are cleared and refilled on each load; cboHClass is left
        ' empty.
        cboHOrder.Items.Clear()
        cboHOrder.Items.Add("A")
        cboHOrder.Items.Add("B")
        cboHOrder.Items.Add("1")
        cboHClass.Items.Clear()
        cboVOrder.Items.Clear()
        cboVOrder.Items.Add("1")
        cboVOrder.Items.Add("2")
        cboVOrder.Items.Add("3")
        cboVClass.Items.Clear()
        cboVClass.Items.Add(" ")
        cboVClass.Items.Add("0")
        cboVClass.Items.Add("1")
        cboVClass.Items.Add("2")

    End Sub

    ''' <summary>
    ''' The window position and size are saved even when the close is then cancelled. The
    ''' confirmation prompt appears only when CloseReason is None, and answering No keeps the form
    ''' open.
    ''' </summary>
    Private Sub frmDataSet_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = e.Cancel
        Dim UnloadMode As CloseReason = e.CloseReason

        SaveFormLocationSize(Me)

        If UnloadMode = CloseReason.None Then
            Dim ans As Short
            Const msg1 As String = "Any changes made to project data will not be saved." & _
                vbCrLf & "Continue?"
            Const MB_Style As Short = vbQuestion + vbYesNo
            ans = MsgBox(msg1, MB_Style, "Unload Project Data Form")
            If ans = vbNo Then
                Cancel = True
            End If
        End If

        e.Cancel = Cancel
    End Sub
    ''' <summary>
    ''' The accession type must be filled in first; an empty type sends focus back to cboAccType,
    ''' and On Error Resume Next ignores errors from the focus change.
    ''' </summary>
    Private Sub txtAccession_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccession.Enter
        On Error Resume Next
        If Trim$(cboAccType.Text) = "" Then
            cboAccType.Focus()
            Exit Sub
        End If

        txtAccession.SelectionStart = 0
        txtAccession.SelectionLength = Len(txtAccession.Text)
    End Sub

    Private Sub cboAgcyGrp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAgcyGrp.Enter
        cboAgcyGrp.SelectionStart = 0
        cboAgcyGrp.SelectionLength = Len(cboAgcyGrp.Text)
    End Sub

    ''' <summary>
    ''' Filters agency-name typing. Null, backspace and space pass through; Enter moves to the next
    ''' control and becomes character 0. The characters ( ) + , - / and digits and capitals are
    ''' kept. Lowercase letters are uppercased by subtracting 32, so 'a' (97) becomes 'A' (65).
    ''' Anything else beeps and is replaced with character 0.
    ''' </summary>
    Private Sub txtAgcyName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAgcyName.KeyPress
        Dim KeyAsc As Integer = Asc(e.KeyChar)
        Select Case KeyAsc
            Case 0, 8, 32
                '   backspace, null, Space
            Case 13
                SendKeys.Send("{tab}")
                KeyAsc = 0
            Case 40, 41, 43, 44, 45, 47 'between open parentheses and slash's ACII values
            Case 48 To 57
                ' 0 thru 9
            Case 65 To 90
                ' A...Z
            Case 97 To 122
                ' a...z      ... make uppercase
                KeyAsc = KeyAsc - 32
            Case Else
                ' The pressed key is something else, leave and don't echo
                Beep()
                KeyAsc = 0
        End Select
        e.KeyChar = Chr(KeyAsc)
    End Sub

    ''' <summary>
    ''' The agency group must be filled in before the agency; an empty group sends focus back to
    ''' cboAgcyGrp.
    ''' </summary>
    Private Sub cboAgency_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAgency.Enter
        On Error Resume Next
        If Trim$(cboAgcyGrp.Text) = "" Then
            cboAgcyGrp.Focus()
            Exit Sub
        End If
        cboAgency.SelectionStart = 0
        cboAgency.SelectionLength = Len(cboAgency.Text)
    End Sub

    ''' <summary>
    ''' The symbol is cut to six characters, the same width used for cboAgency in the record line,
    ''' and the matching name from GetAgcyName replaces txtAgcyName.
    ''' </summary>
    Private Sub cboAgency_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAgency.Leave
        Dim TempName As String = ""

        On Error Resume Next    ' Scroll through list box or type in new name.
        cboAgency.Text = Microsoft.VisualBasic.Left(cboAgency.Text, 6)
        TempName = cboAgency.Text
        txtAgcyName.Text = GetAgcyName(TempName)
    End Sub

    Private Sub txtComment_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.Enter
        txtComment.SelectionStart = 0
        txtComment.SelectionLength = Len(txtComment.Text)
    End Sub
    Private Sub txtCOPInit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCOPInit.Enter
        txtCOPInit.SelectionStart = 0
        txtCOPInit.SelectionLength = Len(txtCOPInit.Text)
    End Sub

    Private Sub txtJobCode_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJobCode.Enter
        txtJobCode.SelectionStart = 0
        txtJobCode.SelectionLength = Len(txtJobCode.Text)
    End Sub

    Private Sub txtLine_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLine.Enter
        txtLine.SelectionStart = 0
        txtLine.SelectionLength = Len(txtLine.Text)
    End Sub

    Private Sub txtMaxLat_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxLat.Enter
        txtMaxLat.SelectionStart = 0
        txtMaxLat.SelectionLength = Len(txtMaxLat.Text)
    End Sub

    ''' <summary>
    ''' Checks the text against a 90° limit with IsValidDMS. An invalid value only gives a warning;
    ''' the text stays and focus still moves on.
    ''' </summary>
    Private Sub txtMaxLat_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxLat.Leave
        ' Find out if value entered is valid
        Dim DegStr As String
        Dim j As Short

        DegStr = txtMaxLat.Text
        j = 90
        If Not IsValidDMS(DegStr, j) Then
            MsgBox("Invalid maximum latitude!", MsgBoxStyle.Critical, My.Application.Info.Title)
        End If
    End Sub

    Private Sub txtMaxLon_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxLon.Enter
        txtMaxLon.SelectionStart = 0
        txtMaxLon.SelectionLength = Len(txtMaxLon.Text)
    End Sub

    ''' <summary>
    ''' j is the position of the decimal point, or the length plus one when there is none. When it
    ''' is 7 (six characters before the point), a zero is added in front, so "983015.5" becomes
    ''' "0983015.5". The padded text is written back and then checked against a 360° limit.
    ''' </summary>
    Private Sub txtMaxLon_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxLon.Leave
        ' Find out if value entered is valid
        Dim DegStr As String
        Dim j, L As Short

        DegStr = Trim$(txtMaxLon.Text)
        j = InStr(1, DegStr, ".")
        If j = 0 Then
            j = Len(DegStr) + 1
        End If
        If j = 7 Then DegStr = "0" & DegStr

        txtMaxLon.Text = DegStr

        L = 360
        If Not IsValidDMS(DegStr, L) Then
            MsgBox("Invalid maximum longitude!", MsgBoxStyle.Critical, My.Application.Info.Title)
        End If
    End Sub

    Private Sub txtMinLat_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinLat.Enter
        txtMinLat.SelectionStart = 0
        txtMinLat.SelectionLength = Len(txtMinLat.Text)
    End Sub

    ''' <summary>
    ''' Same check as the maximum latitude, with a 90° limit; an invalid value gives only a warning.
    ''' </summary>
    Private Sub txtMinLat_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinLat.Leave
        ' Find out if value entered is valid
        Dim DegStr As String
        Dim L As Short

        DegStr = txtMinLat.Text
        L = 90
        If Not IsValidDMS(DegStr, L) Then
            MsgBox("Invalid minimum latitude!", MsgBoxStyle.Critical, My.Application.Info.Title)
        End If
    End Sub

    ''' <summary>
    ''' Selects all of the minimum longitude on entry, as the other fields do, so typing replaces
    ''' it.
    ''' </summary>
    Private Sub txtMinLon_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinLon.Enter
        txtMinLon.SelectionStart = 0
        txtMinLon.SelectionLength = Len(txtMinLon.Text)
    End Sub
End Class
