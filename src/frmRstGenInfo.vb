' Collects the general information for a reset leveling job: the original mark, the new mark, the
' state, the agency and the elevations, with per-key input checks and lookups that fill fields
' from support files and the database. Leaving the state combo reads StateResetCodes.dat through
' LoadStateCodes to fill the FIPS code, accession and project title, and leaving the agency combo
' reads the agency's full name from Contrib.dat. Leaving the original PID fetches its designation,
' setting year and elevation, and several Leave handlers copy entered values into mirror fields or
' recompute the new mark elevation. Okay runs CheckFormData, sets Tag to "Okay" and closes only
' when no error was found; the caller reads Tag afterwards.
Imports VB = Microsoft.VisualBasic

Friend Class frmRstGenInfo

    Private Sub cboAgency_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboAgency.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_CharacterSpace)
    End Sub

    Private Sub cboCounty_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboCounty.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_CharacterSpace)
    End Sub


    Private Sub cboHemi1_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboHemi1.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_Alphabetic)
    End Sub

    Private Sub cboHemi2_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboHemi2.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_Alphabetic)
    End Sub

    Private Sub cboState_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboState.SelectedIndexChanged
        ' Choosing a state by mouse or keyboard moves focus on at once, which raises the Leave
        ' handler below.
        SendKeys.Send("{tab}")
    End Sub

    Private Sub cboState_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboState.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_CharacterSpace)
    End Sub

    Private Sub cboState_Leave(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cboState.Leave
        ' Entries are listed as a two-letter code followed by more text, so only the code is kept.
        ' The extra parentheses on the next call pass a copy, so the ByRef parameter cannot change
        ' the combo's text.
        cboState.Text = VB.Left(cboState.Text, 2)
        LoadStateCodes((cboState.Text))
        ' The county list is reloaded for each state left, keyed by the same two-letter code.
        modWriteDesc.LoadComboRegion(cboCounty, "County", VB.Left(cboState.Text, 2))
    End Sub

    Private Sub cmdCancel_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' An empty Tag tells the caller that nothing is to be saved. Close, not Hide: the
        ' dialog instance is kept either way, and Mono leaves the main window disabled after a
        ' hidden dialog.
        Me.Tag = ""
        Me.Close()
    End Sub


    Private Sub cmdOkay_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdOkay.Click
        Dim ErrMsg As String = ""

        On Error GoTo ErrHandler

        ' An empty accession means no state lookup has filled the fields yet, so it is retried
        ' with the current state text before validating.
        If Trim(txtAccession.Text) = "" Then
            LoadStateCodes((cboState.Text))
        End If
        ' Every failed rule appends one line to ErrMsg, so an empty string means the form passed.
        CheckFormData(ErrMsg)
        If ErrMsg = "" Then
            ' The caller reads Tag to tell Okay from Cancel. Closing a modal dialog keeps the
            ' entered values readable after return.
            Me.Tag = "Okay"
            Me.Close()
            Exit Sub
        End If
        '
ErrHandler:
        ' A validation failure falls through to here as well as a runtime error, so one message
        ' box shows the runtime text, if any, and the list of missing fields, and both are logged.
        MsgBox(Err.Description & vbCrLf & ErrMsg)
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "cmedOkay.Click")

    End Sub

    ''' <summary>
    ''' Builds a newline-separated list of problems in ErrMsg and leaves it empty when all required
    ''' fields are filled. Years are read with Val, so leading digits count and trailing text is
    ''' ignored. For example, parent year 1990 with reset year 1985 adds "Reset year before parent
    ''' year", while equal years pass. When the parent year is blank, ParentYrSet stays 0, so the
    ''' order check cannot fail.
    ''' </summary>
    Private Sub CheckFormData(ByRef ErrMsg As String)
        Dim ParentYrSet As Integer
        Dim ResetYrSet As Integer

        ErrMsg = ""
        If Trim(txtYrSet.Text) = "" Then
            ErrMsg = ErrMsg & vbCrLf & "Parent year set required"
        Else
            ParentYrSet = CInt(Val(txtYrSet.Text))
        End If

        If Trim(txtOrigDesignation.Text) = "" Then
            ErrMsg = ErrMsg & vbCrLf & "Orig designation required"
        End If
        '
        If Trim(txtOrigElev.Text) = "" Then
            ErrMsg = ErrMsg & vbCrLf & "Orig mark elevation required"
        End If
        '
        If Trim(cboVDatum.Text) = "" Then
            ErrMsg = ErrMsg & vbCrLf & "Vertical datum required"
        End If
        '
        If Trim(txtNewMkDesig.Text) = "" Then
            ErrMsg = ErrMsg & vbCrLf & "New mark designation required"
        End If
        '
        If Trim(txtNewYrSet.Text) = "" Then
            ErrMsg = ErrMsg & vbCrLf & "New mark setting year required"
        Else
            ResetYrSet = CInt(Val(txtNewYrSet.Text))
            If ParentYrSet > ResetYrSet Then
                ErrMsg = ErrMsg & vbCrLf & "Reset year before parent year"
            End If
        End If
    End Sub

    Private Sub frmRstGenInfo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the window position and size, which the Load handler restores through
        ' LoadFormLocationSize.
        SaveFormLocationSize(Me)
    End Sub

    Private Sub frmRstGenInfo_KeyDown(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                ' Escape goes through the Cancel button so Tag is cleared exactly as a click would
                ' clear it.
                cmdCancel.PerformClick()
            Case Keys.F1
                Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "ResetLeveling.htm")
        End Select
    End Sub

    Private Sub frmRstGenInfo_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_NoQuotes)
    End Sub

    Private Sub frmRstGenInfo_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim AgcySym As String = ""
        Dim ErrMsg As String = ""
        Dim FileNum As Short
        Dim County As String = ""
        Dim OldYrSet As String = ""
        Dim VDatum As String = ""

        On Error GoTo ErrHandler

        LoadFormLocationSize(Me)

        FileNum = FreeFile()
        'get the list of states
        modWriteDesc.LoadComboRegion(cboState, "State", "US")
        '
        'get the acgency codes
        modFU.LoadComboPart(SupportFilePath & "Contrib.dat", cboAgency, 2, 6, ErrMsg)

        ' Any datum already in the box is kept across the list reload. Otherwise the default code
        ' "88" is shown.
        VDatum = cboVDatum.Text
        modFU.LoadCombo(SupportFilePath & "Vertical_Datum.dat", cboVDatum, 2, ErrMsg)
        If VDatum = "" Then
            cboVDatum.Text = "88"
        Else
            cboVDatum.Text = VDatum
        End If
        '
        lblCounty.Visible = False
        cboCounty.Visible = False
        If County <> "" Then
            modWriteDesc.LoadComboRegion(cboCounty, "County", County)
            LoadStateCodes(County)
        End If
        cboState.Text = VB.Left(cboState.Text, 2)
        '
        Exit Sub
ErrHandler:
        ' FileClose with no argument closes every file this program has open.
        FileClose()
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "frmRstGenInfo.Load")
    End Sub

    ''' <summary>
    ''' Looks up the entered agency code in Contrib.dat and shows the rest of the matching line as
    ''' the agency name. Each line is trimmed, then characters 2 to 7 are compared with the trimmed
    ''' code. The first match wins, and with no match the name stays blank.
    ''' </summary>
    Private Sub cboAgency_Leave(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cboAgency.Leave
        Dim InBuf As String
        Dim FileNum As Short
        Dim AgencySave As String

        AgencySave = cboAgency.Text

        txtAgcyName.Text = ""

        On Error GoTo ErrHandler
        '
        'use the input code to extract and show the full agency name
        FileNum = FreeFile()
        FileOpen(FileNum, SupportFilePath & "Contrib.dat", OpenMode.Input)
        Do While Not EOF(FileNum)
            InBuf = LineInput(FileNum)
            InBuf = Trim(InBuf)
            If Trim(Mid(InBuf, 2, 6)) = Trim(cboAgency.Text) Then
                txtAgcyName.Text = Mid(InBuf, 8)
                Exit Do
            End If
        Loop
        FileClose(FileNum)
        ' The combo text is put back to the value captured on entry, after the name lookup.
        cboAgency.Text = AgencySave
        Me.Refresh()
        Exit Sub
ErrHandler:
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "cboAgency.Leave")
    End Sub

    Private Sub txtCOP_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCOP.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_CharacterSpace)
    End Sub

    Private Sub txtLatitude_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLongitude.KeyPress, txtLatitude.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_Numeric_Decimal)
    End Sub

    ''' <summary>
    ''' Runs only when longitude is left, so latitude must already be entered. Both DMS strings go
    ''' to radians, then to decimal degrees, and QuadNum derives the quad text from that pair.
    ''' </summary>
    Private Sub txtLongitude_Leave(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles txtLongitude.Leave
        Dim Latitude As Double
        Dim Longitude As Double
        Dim Quad As String

        Latitude = DMSToRad((txtLatitude.Text))
        Latitude = RadToDeg(Latitude)
        Longitude = DMSToRad((txtLongitude.Text))
        Longitude = RadToDeg(Longitude)
        Quad = QuadNum(Latitude, Longitude)
        txtQuad.Text = Quad
    End Sub

    Private Sub txtNewYrSet_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNewYrSet.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_Integer_Positive)
    End Sub

    Private Sub txtOrigElev_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOrigElev.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_Numeric_Decimal)
    End Sub

    Private Sub txtPID_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOrigPID.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_NumberUpper)
    End Sub

    Private Sub txtProjTitle_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProjTitle.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_Any)
    End Sub

    Private Sub txtYrSet_KeyPress(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYrSet.KeyPress
        modWriteDesc.CheckKeyPress(e, ValidationType.V_Integer_Positive)
    End Sub

    ''' <summary>
    ''' Scans the fixed-width StateResetCodes.dat for the first line whose columns 17 to 18 equal
    ''' State. It takes the FIPS code from columns 22 to 24 and the accession from columns 27 to 32,
    ''' and builds the title from the name in columns 1 to 16. If no line matches, the three fields
    ''' keep their old values. A missing file gives a message and no change.
    ''' </summary>
    Public Sub LoadStateCodes(ByRef State As String)
        Dim InBuf As String = ""
        Dim FileNum As Short

        On Error GoTo ErrHandler

        If System.IO.File.Exists(SupportFilePath & "StateResetCodes.dat") Then
            'get the list of reset state/county codes
            FileNum = FreeFile()
            FileOpen(FileNum, SupportFilePath & "StateResetCodes.dat", OpenMode.Input)
            Do While Not EOF(FileNum)
                InBuf = LineInput(FileNum)
                If Mid(InBuf, 17, 2) = State Then
                    txtStFipsCode.Text = Mid(InBuf, 22, 3)
                    txtAccession.Text = Mid(InBuf, 27, 6)
                    txtProjTitle.Text = "VARIOUS RESETS IN " & Trim(VB.Left(InBuf, 16))
                    Exit Do
                End If
            Loop
            FileClose(FileNum)
        Else
            MsgBox("StateResetCodes.dat not found!")
        End If
        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "LoadStateCodes")
    End Sub


    Private Sub txtOrigPID_Leave(sender As Object, e As EventArgs) Handles txtOrigPID.Leave
        Dim Msg As String = ""
        Dim PIDInfo(0) As String
        Dim VertData(0) As String

        On Error GoTo ErrHandler

        If isValidPID(txtOrigPID.Text) Then
            ' A non-empty Msg means the lookup failed or the mark is not in the database.
            GetIDBData(txtOrigPID.Text, PIDInfo, gblTimeOut, Msg)
            If Msg <> "" Then   'monumentation not in OPUS database or an error occurred
                txtOrigDesignation.BackColor = System.Drawing.Color.White
                ' The manual-entry fields are opened so the user can type what the lookup could
                ' not supply. The jump below then reports Msg.
                txtOrigDesignation.Enabled = True
                txtOrigDesignation.Focus()
                '
                txtOrigElev.BackColor = System.Drawing.Color.White
                txtOrigElev.Enabled = True
                '
                cboVDatum.BackColor = System.Drawing.Color.White
                cboVDatum.Enabled = True
                txtYrSet.BackColor = System.Drawing.Color.White
                txtYrSet.Enabled = True
                GoTo ErrHandler
            Else                'monumentation found in OPUS database
                txtOrigDesignation.Text = PIDInfo(2)
                txtOrigMk.Text = PIDInfo(2)
                ' PIDInfo(10) begins with a four-digit year, which becomes the parent setting
                ' year.
                txtYrSet.Text = VB.Left(PIDInfo(10), 4)
                If PIDInfo(13) = "X" Then       'not destroyed
                    cboDestroyed.Text = ""
                    cboDestroyed.BackColor = System.Drawing.Color.LightGray
                    cboDestroyed.Enabled = False
                Else                            'destroyed...or maybe
                    cboDestroyed.BackColor = System.Drawing.Color.White
                    cboDestroyed.Enabled = True
                End If
                GetVDataForOne(txtOrigPID.Text, VertData, gblTimeOut, Msg)
                If Msg <> "" Then   'vertical information for valid PID not found...must be coastal at this time
                    GoTo ErrHandler
                End If
                ' Element 2 holds the elevation and element 5 holds the datum code, so at least
                ' six elements are required.
                If UBound(VertData) >= 5 Then
                    ' Values above 999.999 get three decimals and smaller ones get four. For
                    ' example, 1234.56789 shows as 1234.568 and 123.45678 shows as 123.4568.
                    If Val(VertData(2)) > 999.999 Then
                        txtOrigElev.Text = Fmt(VertData(2), "###0.000")
                        txtOrigEl.Text = Fmt(VertData(2), "###0.000")
                        ' The new mark elevation is refreshed only when a height difference has
                        ' already been entered. For example, 100.1234 plus 0.5 gives 100.6234.
                        If Val(txtElevationDiff.Text) <> 0 Then
                            txtNewMkEl.Text = Fmt(Val(txtOrigEl.Text) + Val(txtElevationDiff.Text), "###0.000")
                        End If
                    Else
                        txtOrigElev.Text = Fmt(VertData(2), "###0.0000")
                        txtOrigEl.Text = Fmt(VertData(2), "###0.0000")
                        If Val(txtElevationDiff.Text) <> 0 Then
                            txtNewMkEl.Text = Fmt(Val(txtOrigEl.Text) + Val(txtElevationDiff.Text), "##0.0000")
                        End If
                    End If
                    cboVDatum.Text = VertData(5)
                Else
                    GoTo ErrHandler
                End If
            End If
        End If
        '
        Exit Sub
ErrHandler:
        MsgBox(Err.Description & vbCrLf & Msg, MsgBoxStyle.Exclamation)
        SaveErrorInfo(Err.Description, Msg, Me.Name, "txtOrigPID.Leave")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Enforces the designation syntax one key at a time. At most 50 characters are allowed and
    ''' backspace always passes. A hyphen may only come first. There are no double spaces and no
    ''' space after a period. A period must follow a digit, and only a digit may follow a period.
    ''' Lowercase letters become uppercase. A rejected key shows a message and is swallowed by
    ''' setting the character to 0 and marking it handled.
    ''' </summary>
    Private Sub txtNewMkDesig_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNewMkDesig.KeyPress
        Dim KeyEntered As Integer
        Dim ErrMsg As String = ""
        Dim LastChar As String = ""

        KeyEntered = Asc(e.KeyChar)

        LastChar = VB.Right(txtNewMkDesig.Text, 1)
        ' The length message can be kept by later branches that set no message of their own, so at
        ' 50 characters, letters and digits are still refused.
        If VB.Len(txtNewMkDesig.Text) = 50 And KeyEntered <> 8 Then
            ErrMsg = "Maximum 50 characters allowed!"
        End If
        '
        'Allow any of these codes
        Select Case KeyEntered
            Case 0, 8      '0,8
                'ok
            Case 13                                 'enter key
                ' Enter is turned into a Tab to move to the next field, then dropped.
                SendKeys.Send("{tab}")
                KeyEntered = 0
            Case 32                                 'blank space
                If LastChar = " " Then
                    ErrMsg = "Double blanks not allowed!"
                ElseIf LastChar = "." Then
                    ErrMsg = "Space not allowed after a decimal!"
                End If
            Case 45     'hyphen
                If VB.Len(txtNewMkDesig.Text) > 0 Then
                    ErrMsg = "Not allowed except as first character!"
                End If
            Case 43, 47, 61     'plus, forward slash, equal
                If LastChar = " " Then
                    ErrMsg = "This character cannot follow a space!"
                End If
                If LastChar = "." Then
                    ErrMsg = "A digit must follow a decimal!"
                End If
            Case 46     'period
                If LastChar = "" OrElse Asc(LastChar) < 48 OrElse Asc(LastChar) > 57 Then
                    ErrMsg = "A digit must precede a decimal!"
                End If
                If LastChar = "." Then
                    ErrMsg = "A digit must follow a decimal!"
                End If
            ' Select Case takes the first matching branch, so slash and equals are caught by the
            ' branch above and only digits reach this one.
            Case Asc("/"), 48 To 57, Asc("=")     '0 through 9, equal
                'ok
            Case 65 To 90       'A through Z
                If LastChar = "." Then
                    ErrMsg = "A digit must follow a decimal!"
                End If
            Case 97 To 122      'force uppercase
                ' ASCII lowercase sits 32 above uppercase, so 'a' (97) becomes 'A' (65).
                KeyEntered = KeyEntered - 32
                If LastChar = "." Then
                    ErrMsg = "A digit must follow a decimal!"
                End If
            Case Else
                ErrMsg = "Invalid character!"
        End Select
        If ErrMsg <> "" Then
            MsgBox(ErrMsg)
            KeyEntered = 0
        End If
        '
        e.KeyChar = Chr(KeyEntered)
        If KeyEntered = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtNewMkDesig_Leave(sender As Object, e As EventArgs) Handles txtNewMkDesig.Leave
        ' Keeps the new mark mirror field in step with what was typed.
        txtNewMk.Text = txtNewMkDesig.Text
    End Sub

    Private Sub txtElevationDiff_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtElevationDiff.KeyPress
        CheckKeyPress(e, ValidationType.V_Numeric_Decimal)
    End Sub

    ''' <summary>
    ''' Recomputes the new mark elevation as the original plus the difference, even when the
    ''' difference is 0. The switch to three decimals above 999.999 matches the PID lookup.
    ''' </summary>
    Private Sub txtElevationDiff_Leave(sender As Object, e As EventArgs) Handles txtElevationDiff.Leave
        If Val(txtOrigEl.Text) > 999.999 Then
            txtNewMkEl.Text = Fmt(Val(txtOrigEl.Text) + Val(txtElevationDiff.Text), "###0.000")
        Else
            txtNewMkEl.Text = Fmt(Val(txtOrigEl.Text) + Val(txtElevationDiff.Text), "##0.0000")
        End If
    End Sub

    Private Sub txtOrigDesignation_Leave(sender As Object, e As EventArgs) Handles txtOrigDesignation.Leave
        ' Keeps the original mark mirror field in step with the typed designation.
        txtOrigMk.Text = txtOrigDesignation.Text
    End Sub

    Private Sub txtOrigDesignation_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtOrigDesignation.KeyPress
        CheckKeyPress(e, ValidationType.V_NoQuotes)
    End Sub

    Private Sub txtOrigElev_Leave(sender As Object, e As EventArgs) Handles txtOrigElev.Leave
        ' Keeps the mirror elevation in step with the typed value, then refreshes the new mark
        ' elevation only when a difference is set.
        txtOrigEl.Text = txtOrigElev.Text
        If Val(txtElevationDiff.Text) <> 0 Then
            If Val(txtOrigEl.Text) > 999.999 Then
                txtNewMkEl.Text = Fmt(Val(txtOrigEl.Text) + Val(txtElevationDiff.Text), "###0.000")
            Else
                txtNewMkEl.Text = Fmt(Val(txtOrigEl.Text) + Val(txtElevationDiff.Text), "##0.0000")
            End If
        End If
    End Sub

    Private Sub cboVDatum_Leave(sender As Object, e As EventArgs) Handles cboVDatum.Leave
        On Error Resume Next
        ' Keeps only the two-character datum code. Sender is late-bound here, and Resume Next
        ' ignores any failure.
        sender.text = VB.Left(sender.text, 2)
    End Sub

    ''' <summary>
    ''' Shared by all seven combos: closing a drop-down list moves focus to the next control, which
    ''' raises that combo's Leave handler.
    ''' </summary>
    Private Sub cboVDatum_DropDownClosed(sender As Object, e As EventArgs) Handles cboCounty.DropDownClosed, cboState.DropDownClosed, cboAgency.DropDownClosed, cboHemi2.DropDownClosed, cboHemi1.DropDownClosed, cboDestroyed.DropDownClosed, cboVDatum.DropDownClosed

        On Error Resume Next

        SendKeys.Send("{tab}")

    End Sub
End Class
