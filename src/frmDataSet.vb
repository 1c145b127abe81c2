' Partial form code that filters keystrokes in its entry boxes, fills the agency list from a
' support file based on the chosen agency group, and copies latitude/longitude shift values from a
' dialog. Each box is tied through Handles to a handler that passes the key event to CheckKeyPress
' with a character class, or rejects the key itself. The agency group is cut to a single character
' on both selection and leave, and that character is the key used to reload cboAgency. The
' hemisphere boxes accept only N/S or E/W and force them to upper case.
Partial Friend Class frmDataSet
    Inherits System.Windows.Forms.Form

    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtDtComp As System.Windows.Forms.TextBox
    Public WithEvents txtDtStart As System.Windows.Forms.TextBox
    Public WithEvents cboEllipsoid As System.Windows.Forms.ComboBox
    Public WithEvents lblSMn As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents lblFlat As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents lblSM As System.Windows.Forms.Label
    Public WithEvents lblSemiMajor As System.Windows.Forms.Label
    Public WithEvents lblDtComp As System.Windows.Forms.Label
    Public WithEvents lblDtStart As System.Windows.Forms.Label
    Public WithEvents lblEllipsoid As System.Windows.Forms.Label
    Public WithEvents cboHClass As System.Windows.Forms.ComboBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents cboHOrder As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cboHDatum As System.Windows.Forms.ComboBox
    Public WithEvents lblHDatum As System.Windows.Forms.Label
    Public WithEvents cboVDatum As System.Windows.Forms.ComboBox
    Public WithEvents lblVDatum As System.Windows.Forms.Label
    Public WithEvents cboVClass As System.Windows.Forms.ComboBox
    Public WithEvents cboVOrder As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblClass As System.Windows.Forms.Label
    Public WithEvents txtGPSStart As System.Windows.Forms.TextBox
    Public WithEvents lblGPSStart As System.Windows.Forms.Label
    Public WithEvents txtGPSEnd As System.Windows.Forms.TextBox
    Public WithEvents lblGPSComp As System.Windows.Forms.Label
    Public WithEvents txtComment As System.Windows.Forms.TextBox
    Public WithEvents txtEmail As System.Windows.Forms.TextBox
    Public WithEvents lblEmail As System.Windows.Forms.Label
    Public WithEvents cboCountry As System.Windows.Forms.ComboBox
    Public WithEvents lblCountry As System.Windows.Forms.Label

    Private Sub cboAccType_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAccType.Enter
        ' Selects the whole current text on entry so that typing replaces it rather than adding to
        ' it.
        cboAccType.SelectionStart = 0
        cboAccType.SelectionLength = Len(cboAccType.Text)
    End Sub
    ''' <summary>
    ''' The key check is done by the shared CheckKeyPress routine, which receives the event
    ''' arguments and a CheckType value.
    ''' </summary>
    Private Sub Box_KeyPressDigitsOnly(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDtStart.KeyPress, txtDtComp.KeyPress, cboHOrder.KeyPress, cboVOrder.KeyPress, txtGPSStart.KeyPress, txtGPSEnd.KeyPress
        Call CheckKeyPress(e, CheckType.DigitsOnly)
    End Sub

    Private Sub Box_KeyPressDigitsDecSign(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxLon.KeyPress, txtMinLon.KeyPress, txtMaxLat.KeyPress, txtMinLat.KeyPress, txtMaxEl.KeyPress
        Call CheckKeyPress(e, CheckType.DigitsWDecimalSign)
    End Sub
    Private Sub Box_KeyPressLettersAndDigits(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtJobCode.KeyPress, txtAccession.KeyPress, cboAgency.KeyPress, txtLine.KeyPress, cboEllipsoid.KeyPress, cboHOrder.KeyPress, cboHDatum.KeyPress, cboVDatum.KeyPress, cboVOrder.KeyPress
        Call CheckKeyPress(e, CheckType.LettersAndDigits)
    End Sub

    Private Sub Box_KeyPressLettersOnly(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCOPInit.KeyPress, cboState.KeyPress, cboAgcyGrp.KeyPress, cboAccType.KeyPress, cboCountry.KeyPress
        Call CheckKeyPress(e, CheckType.LettersOnly)
    End Sub
    Private Sub Box_KeyPressAllChar(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCOPName.KeyPress
        Call CheckKeyPress(e, CheckType.AllChar)
    End Sub

    Private Sub cboAgcyGrp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAgcyGrp.SelectedIndexChanged
        ' Keeps only the first character of the chosen entry, so a list item such as "ABC" is
        ' reduced to "A".
        cboAgcyGrp.Text = Strings.Left(cboAgcyGrp.Text, 1)
    End Sub

    Private Sub cboAgcyGrp_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAgcyGrp.Leave
        Dim Temp As String, AgcyKey As String, Agc As String
        On Error GoTo Err_cmd_Leave
        ' This repeats the trim from SelectedIndexChanged because typed text never raises that
        ' event.
        cboAgcyGrp.Text = Strings.Left(cboAgcyGrp.Text, 1)
        AgcyKey = cboAgcyGrp.Text
        Temp = SupportFilePath & "Contrib.dat"
        ' Reloads the agency combo from Contrib.dat in the support folder, using the one-character
        ' group as the key.
        modFU.LoadComboCat(Temp, cboAgency, AgcyKey, 1, 1, 2, 6, 8, 60, gCErrMessage)

        Agc = cboAgency.Text

        cboAgency.Text = Agc

Exit_cmd_Leave:
        Exit Sub
Err_cmd_Leave:

        ' FileClose with no arguments closes every file opened through FileOpen, so a failed load
        ' leaves no file open.
        FileClose()

        ' Shows the runtime error together with any extra text held in gCErrMessage, then logs
        ' both under this form and event name.
        MsgBox(Err.Description & vbCrLf & gCErrMessage, MsgBoxStyle.OkOnly, "Agency Group Box Lost Focus")

        Call SaveErrorInfo(Err.Description, gCErrMessage, Me.Name, "cboAgcyGrp.Leave")


    End Sub

    Private Sub cboMaxHemi1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboMaxHemi1.KeyPress

        Dim NewKey As Integer

        ' Works on the character code: 0 and 8 (backspace) pass unchanged, and 13 (Enter) becomes
        ' a Tab so focus moves to the next control.
        NewKey = Asc(e.KeyChar)
        On Error Resume Next

        Select Case NewKey
            Case 0, 8
            Case 13
                System.Windows.Forms.SendKeys.Send("{tab}")
                NewKey = 0
            ' Only N (78) and S (83) are accepted for this hemisphere box.
            Case 78, 83
            Case 110, 115
                ' Lower-case n or s is raised to upper case by subtracting 32, so 110 ('n')
                ' becomes 78 ('N').
                NewKey = NewKey - 32
            Case Else
                Beep()
                NewKey = 0
        End Select

        ' A rejected key is replaced by Chr(0), and setting Handled keeps it out of the box.
        e.KeyChar = Chr(NewKey)

        If NewKey = 0 Then e.Handled = True
    End Sub
    Private Sub cboMaxHemi2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboMaxHemi2.KeyPress

        Dim KeyCode As Integer

        KeyCode = Asc(e.KeyChar)
        On Error Resume Next

        ' Same filter as cboMaxHemi1, but for the east/west letters: E (69) and W (87), with e
        ' (101) and w (119) raised to upper case.
        Select Case KeyCode
            Case 0, 8
            Case 13
                System.Windows.Forms.SendKeys.Send("{tab}")
                KeyCode = 0
            Case 69, 87
            Case 101, 119
                KeyCode = KeyCode - 32
            Case Else
                Beep()
                KeyCode = 0
        End Select

        e.KeyChar = Chr(KeyCode)

        If KeyCode = 0 Then e.Handled = True
    End Sub

    Private Sub cboMinHemi1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboMinHemi1.KeyPress
        Dim KeyCode As Integer

        KeyCode = Asc(e.KeyChar)

        ' Same north/south filter as cboMaxHemi1, applied to the minimum hemisphere box.
        Select Case KeyCode
            Case 0, 8
            Case 13
                System.Windows.Forms.SendKeys.Send("{tab}")
                KeyCode = 0
            Case 78, 83
            Case 110, 115
                KeyCode = KeyCode - 32
            Case Else
                Beep()
                KeyCode = 0
        End Select

        e.KeyChar = Chr(KeyCode)

        If KeyCode = 0 Then e.Handled = True
    End Sub

    Private Sub cboMinHemi2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboMinHemi2.KeyPress
        Dim KeyCode As Integer

        KeyCode = Asc(e.KeyChar)

        ' Same east/west filter as cboMaxHemi2, applied to the minimum hemisphere box.
        Select Case KeyCode
            Case 0, 8
            Case 13
                System.Windows.Forms.SendKeys.Send("{tab}")
                KeyCode = 0
            Case 69, 87
            Case 101, 119
                KeyCode = KeyCode - 32
            Case Else
                Beep()
                KeyCode = 0
        End Select

        e.KeyChar = Chr(KeyCode)

        If KeyCode = 0 Then e.Handled = True
    End Sub

    Private Sub cboVOrder_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboVOrder.Leave

        ' Only warns and does not block: the value "3" is kept and focus still moves on.
        If cboVOrder.Text = "3" Then
            MsgBox("*** Warning! ***" & vbNewLine & "NGS Does not accept third order work! ***", MsgBoxStyle.Exclamation)
        End If

    End Sub
    Private Sub cmdCompShift_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCompShift.Click
        ' Shown modally, so the lines below run only after the dialog is dismissed.
        dlgLatLonShift.ShowDialog(Me)
        ' The shift values are copied only when the dialog's Tag is non-empty; an empty Tag leaves
        ' the form's current values unchanged.
        If dlgLatLonShift.Tag <> "" Then
            txtShiftLat.Text = dlgLatLonShift.txtShiftLat.Text
            txtShiftLon.Text = dlgLatLonShift.txtShiftLon.Text
        End If
        ' The dialog is closed here after its text boxes have been read, because the values cannot
        ' be read from it once it is closed.
        dlgLatLonShift.Close()
    End Sub
End Class
