' Backs the data-set form: it loads project header fields, checks what the user typed and looks up
' ellipsoid values. SetUpForm picks the source from an extension tag. That source is record 1 of
' the descriptive file, the first lines of a blue-book style text file, or saved settings. Form
' values are also copied into shared globals that other code reads. Leave, Enter and drop-down
' handlers trim and normalise entries as focus moves. CheckHData is the final gate before the data
' is used.
Option Strict Off
Option Explicit On
Partial Friend Class frmDataSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pads longitude text to a fixed width and then checks it. For example, "773015.2" has its
    ''' point at position 7, so it becomes "0773015.2". Input that is not valid still stays in the
    ''' box; the user only sees a warning.
    ''' </summary>
    Private Sub txtMinLon_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinLon.Leave
        'Called to validate longitude
        Dim inLen As Short
        Dim Lon As String

        Lon = Trim(txtMinLon.Text)

        ' inLen is the position of the decimal point. With no point it is the length plus one, so
        ' in both cases it counts the integer characters plus one.
        inLen = InStr(1, Lon, ".")
        If inLen = 0 Then inLen = Len(Lon) + 1
        If inLen = 7 Then Lon = "0" & Lon
        txtMinLon.Text = Lon

        If Not IsValidDMS(Lon, 360) Then
            MsgBox("Invalid minimum longitude!", MsgBoxStyle.Critical, My.Application.Info.Title)
        End If


    End Sub

    Private Sub txtProjTitle_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProjTitle.Enter
        'Select entire required field
        txtProjTitle.SelectionStart = 0
        ' Selecting the whole text lets typing replace the old title instead of adding to it.
        txtProjTitle.SelectionLength = Len(txtProjTitle.Text)
    End Sub

    ''' <summary>
    ''' Goes only one level deep. It clears text, combo and list boxes that sit on the form or
    ''' directly inside a GroupBox. Controls inside any other kind of container are left unchanged.
    ''' </summary>
    Sub Clearform()
        'Resets form before loading a new project
        Dim item As Control, item2 As Control

        For Each item In Me.Controls
            If TypeOf item Is GroupBox Then
                For Each item2 In item.Controls
                    If TypeOf item2 Is TextBox Or TypeOf item2 Is ComboBox Or TypeOf item2 Is ListBox Then
                        item2.Text = ""
                    End If
                Next
            ElseIf TypeOf item Is TextBox Or TypeOf item Is ComboBox Or TypeOf item Is ListBox Then
                item.Text = ""
            End If
        Next

    End Sub

    ''' <summary>
    ''' Ext chooses where the initial values come from. An Ext that matches no case leaves the form
    ''' unchanged. Any runtime error goes to ErrorHandler, which closes all open files, shows the
    ''' error and logs it.
    ''' </summary>
    Sub SetUpForm(ByRef Ext As String)
        'Sets displays when form loads
        Dim intError As Short, fn As Short, inline As String

        On Error GoTo ErrorHandler

        Select Case Ext

            Case ".des", "des"
                ClearDescVariable()
                ' An intError of zero after the read means the record fields are used. Any other
                ' value blanks the fields and falls back to the session globals.
                RecordNumber(0) = 1
                ' ReadRecord fills Desc from record 1 of DesFile. Most fields are then cut from
                ' Desc.DescriptiveText at fixed 1-based columns. For example, Mid(text, 35, 3) is
                ' characters 35 to 37.
                ReadRecord(DesFile, intError, 0)
                If intError = 0 Then
                    cboAccType.Text = Trim(Mid(Desc.DescriptiveText, 35, 3))
                    txtAccession.Text = Trim(Mid(Desc.DescriptiveText, 38, 8))
                    txtLine.Text = Mid(Desc.DescriptiveText, 46, 4)
                    txtJobCode.Text = Trim(Mid(Desc.DescriptiveText, 50, 2))
                    cboAgcyGrp.Text = Trim(Mid(Desc.DescriptiveText, 52, 1))
                    gblGroup = cboAgcyGrp.Text
                    cboAgency.Text = Trim(Mid(Desc.DescriptiveText, 53, 6))
                    gblAgency = cboAgency.Text
                    txtAgcyName.Text = Trim(Mid(Desc.DescriptiveText, 59, 80))
                    txtProjTitle.Text = Trim(Mid(Desc.DescriptiveText, 140, 280))
                    ' The global gets its own trimmed copy of the title and does not depend on the
                    ' text box.
                    gblProjTitle = Trim(Mid(Desc.DescriptiveText, 140, 280))
                    txtComment.Text = RTrim(Mid(Desc.DescriptiveText, 421, 770))
                    cboCountry.Text = Desc.Country
                    gblCountry = Desc.Country
                    cboState.Text = Desc.State
                    gblState = Desc.State
                    txtCOPInit.Text = Desc.RcvrCOP
                    gblCOP = Desc.RcvrCOP
                    cboMaxHemi1.Text = Trim(Mid(Desc.DescriptiveText, 1191, 1))
                    txtMaxLat.Text = Trim(Mid(Desc.DescriptiveText, 1192, 12))
                    cboMaxHemi2.Text = Trim(Mid(Desc.DescriptiveText, 1204, 1))
                    txtMaxLon.Text = Trim(Mid(Desc.DescriptiveText, 1205, 13))
                    txtMaxEl.Text = Trim(Desc.OHt)
                    txtCOPName.Text = Trim(Mid(Desc.DescriptiveText, 1218, 18))
                    txtShiftLat.Text = Mid(Desc.DescriptiveText, 1236, 5)
                    txtShiftLon.Text = Mid(Desc.DescriptiveText, 1241, 5)
                    gblLatShift = txtShiftLat.Text
                    gblLonShift = txtShiftLon.Text
                    txtMinLat.Text = Trim(Desc.Latitude)
                    cboMinHemi1.Text = Trim(Desc.Hemi1)
                    txtMinLon.Text = Trim(Desc.Longitude)
                    cboMinHemi2.Text = Trim(Desc.Hemi2)
                    cboVDatum.Text = Trim(Desc.VDatum)
                    cboHOrder.Text = Trim(Desc.HOrder)
                    cboHClass.Text = Trim(Desc.HClass)
                    cboVOrder.Text = Trim(Desc.VOrder)
                    cboVClass.Text = Trim(Desc.VClass)
                    cboHDatum.Text = Desc.HDat
                    gblHorzDatum = Desc.HDat
                    ' Only the code "66" selects CLARK 1866. Any other value, including blank,
                    ' falls back to GRS-80.
                    If Desc.EDatum = "66" Then
                        cboEllipsoid.Text = "CLARK 1866"
                    Else
                        cboEllipsoid.Text = "GRS-80"
                    End If
                    ' A blank date field shows a default value in the box. The globals set further
                    ' down still hold the raw, possibly blank, field.
                    If Trim(Desc.MonDate) = "" Then
                        txtDtStart.Text = "19000101"
                    Else
                        txtDtStart.Text = Trim(Desc.MonDate)
                    End If
                    If Trim(Desc.RcvrDate) = "" Then
                        txtDtComp.Text = "20200101"
                    Else
                        txtDtComp.Text = Trim(Desc.RcvrDate)
                    End If
                    txtGPSStart.Text = Trim(Desc.UdgSetDate)
                    txtGPSEnd.Text = Trim(Desc.SatRptDt)
                    gblProjStartDt = Desc.MonDate
                    gblProjCompDt = Desc.RcvrDate
                    gblPhotoDir = Trim(Desc.RecHistory)
                    ' Val returns 0 for text that does not start with a number, so a blank field
                    ' makes LastSSN 0.
                    LastSSN = CInt(Val(Desc.BoxScore))
                    txtPhotoDir.Text = gblPhotoDir
                    ' The stored e-mail uses "~" where "@" belongs, so it is swapped back for
                    ' display.
                    txtEmail.Text = Replace(Desc.SubmitEmail, "~", "@")
                Else
                    cboAccType.Text = ""
                    txtAccession.Text = ""
                    txtLine.Text = ""
                    txtJobCode.Text = ""
                    ' If the read fails, the agency group, agency and COP initials are restored
                    ' from the session globals. The agency name is looked up again from the agency
                    ' code. Fields that are not named here keep their current contents.
                    cboAgcyGrp.Text = gblGroup
                    cboAgency.Text = gblAgency
                    txtAgcyName.Text = GetAgcyName((cboAgency.Text))
                    txtProjTitle.Text = ""
                    txtComment.Text = ""
                    cboState.Text = ""
                    txtCOPInit.Text = gblCOP
                    cboMaxHemi1.Text = ""
                    txtMaxLat.Text = ""
                    cboMaxHemi2.Text = ""
                    txtMaxLon.Text = ""
                    txtCOPName.Text = ""
                    txtMinLat.Text = ""
                    cboMinHemi1.Text = ""
                    txtMinLon.Text = ""
                    cboMinHemi2.Text = ""
                    cboVDatum.Text = ""
                    cboHOrder.Text = ""
                    cboHClass.Text = ""
                    cboVOrder.Text = ""
                    cboVClass.Text = ""
                End If

            Case ".bbk", ".lst", ".ha", "bbk", "lst", "ha"
                ' A file number is taken before the empty-name check. Exiting early opens nothing,
                ' so there is nothing to close.
                fn = FreeFile()
                If BbkDesFile = "" Then Exit Sub
                FileOpen(fn, BbkDesFile, OpenMode.Input)
                'Read first line and initialize textbox controls.
                If Not EOF(fn) Then
                    ' The first line is a header. It gives the job code (columns 8-9), agency
                    ' (19-24) and agency name (25-66).
                    inline = LineInput(fn)

                    txtJobCode.Text = Mid(inline, 8, 2)
                    cboAgency.Text = Mid(inline, 19, 6)
                    txtAgcyName.Text = Mid(inline, 25, 42)
                End If
                Do While Not EOF(fn)
                    inline = LineInput(fn)

                    ' Each later line is routed by its two-character code in columns 8-9. Lines
                    ' with other codes are skipped. A second "01" line replaces the title. Each
                    ' "02" line is appended after a space. A later "05" line overwrites the
                    ' comment.
                    Select Case (Mid(inline, 8, 2))
                        Case "00"
                            ' GetAlphaNum receives the 8-character field that starts at column 11,
                            ' along with the accession and accession-type texts.
                            GetAlphaNum(Mid(inline, 11, 8), txtAccession.Text, cboAccType.Text)
                            txtLine.Text = Mid(inline, 19, 4)
                        Case "01"
                            txtProjTitle.Text = Trim(Mid(inline, 11))
                        Case "02"
                            txtProjTitle.Text = txtProjTitle.Text & " " & Trim(Mid(inline, 11))
                        Case "05"
                            txtComment.Text = Trim(Mid(inline, 11))
                    End Select
                Loop
                FileClose(fn)

                ' The vertical datum is not in the file, so it comes from saved settings, with
                ' "88" as the default.
                cboVDatum.Text = GetSetting(My.Application.Info.Title, "Settings", "VDatum", "88")

            Case "Registry", ".dsc", "dsc"
                ' All of these values are read from the application's "Settings" section. A key
                ' that was never saved gives the default shown in the call.
                txtAccession.Text = GetSetting(My.Application.Info.Title, "Settings", "Accession", "00000")
                txtJobCode.Text = GetSetting(My.Application.Info.Title, "Settings", "JobCode", "")
                cboAgency.Text = GetSetting(My.Application.Info.Title, "Settings", "Agency", "")
                txtAgcyName.Text = GetSetting(My.Application.Info.Title, "Settings", "AgencyFullName", "")
                cboVDatum.Text = GetSetting(My.Application.Info.Title, "Settings", "VDatum", "88")
                cboVOrder.Text = GetSetting(My.Application.Info.Title, "Settings", "Order", "")
                cboVClass.Text = GetSetting(My.Application.Info.Title, "Settings", "Class", "")

        End Select

        Exit Sub

ErrorHandler:

        ' FileClose with no argument closes every file opened through FileOpen. This covers the
        ' blue-book file if the error happened while reading it.
        FileClose()
        MsgBox(Err.Description, , "Set Up DataSet Form")
        SaveErrorInfo(Err.Description, "", Name, "SetUpForm")

    End Sub

    ''' <summary>
    ''' Looks up the chosen ellipsoid's parameters. The name is cut to 40 characters. Ellipsoid.dat
    ''' is scanned for the first line that contains that name anywhere in it. Characters 41-50,
    ''' 51-60 and 61-70 of the trimmed line go to the three labels. If nothing matches, the labels
    ''' keep their old values.
    ''' </summary>
    Private Sub cboEllipsoid_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEllipsoid.SelectedIndexChanged

        Dim inline As String = ""
        Dim Ellipsoid As Short
        Dim e1 As String = ""
        cboEllipsoid.Text = Trim(Microsoft.VisualBasic.Left(cboEllipsoid.Text, 40))
        e1 = Trim(cboEllipsoid.Text)
        On Error GoTo ErrHandler
        Ellipsoid = FreeFile()
        FileOpen(Ellipsoid, SupportFilePath & "Ellipsoid.dat", OpenMode.Input)
        Do While Not EOF(Ellipsoid)
            inline = LineInput(Ellipsoid)
            inline = Trim(inline)
            ' InStr returns 1 when e1 is empty, so an empty selection matches the first line of
            ' the file.
            If InStr(1, inline, e1) > 0 Then
                lblSM.Text = Mid(inline, 41, 10)
                lblFlat.Text = Mid(inline, 51, 10)
                lblSMn.Text = Mid(inline, 61, 10)
                Exit Do
            End If
        Loop
        FileClose(Ellipsoid)
        Refresh()
        Exit Sub

ErrHandler:
        FileClose(Ellipsoid)
        MsgBox("Error opening Ellipsoid.dat file")
        SaveErrorInfo(Err.Description, "Error opening Ellipsoid.dat file", Name, "cboEllipsoid.SelectedIndexChanged")
    End Sub

    Private Sub cboEllipsoid_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEllipsoid.Enter
        cboEllipsoid.SelectionStart = 0
        cboEllipsoid.SelectionLength = Len(cboEllipsoid.Text)
    End Sub

    ''' <summary>
    ''' Repeats the ellipsoid lookup when focus leaves, so typed entries are handled as well as list
    ''' picks. This version does not cut the text to 40 characters first.
    ''' </summary>
    Private Sub cboEllipsoid_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEllipsoid.Leave
        Dim inline As String = ""
        Dim Ellipsoid As Short
        Dim e1 As String = ""

        e1 = Trim(cboEllipsoid.Text)

        On Error GoTo ErrHandler

        Ellipsoid = FreeFile()
        FileOpen(Ellipsoid, SupportFilePath & "Ellipsoid.dat", OpenMode.Input)

        Do While Not EOF(Ellipsoid)
            inline = LineInput(Ellipsoid)
            inline = Trim(inline)
            If InStr(1, inline, e1) > 0 Then
                lblSM.Text = Mid(inline, 41, 10)
                lblFlat.Text = Mid(inline, 51, 10)
                lblSMn.Text = Mid(inline, 61, 10)
                Exit Do
            End If
        Loop

        FileClose(Ellipsoid)
        Refresh()

        Exit Sub

ErrHandler:

        FileClose(Ellipsoid)
        MsgBox("Error opening Ellipsoid.dat file")
        SaveErrorInfo(Err.Description, "Error opening Ellipsoid.dat file", Name, "cboElliplsoid.Leave")

    End Sub

    Private Sub cboHDatum_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboHDatum.SelectedIndexChanged
        ' Only the first two characters are kept, so a list entry with a description is reduced to
        ' its code.
        cboHDatum.Text = Microsoft.VisualBasic.Left(cboHDatum.Text, 2)
    End Sub
    Private Sub cboHDatum_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboHDatum.Enter
        cboHDatum.SelectionStart = 0
        cboHDatum.SelectionLength = Len(cboHDatum.Text)
    End Sub

    ''' <summary>
    ''' Reduces the entry to its two-character code. The codes "27" and "83" set the ellipsoid name
    ''' and fixed label values directly, without reading Ellipsoid.dat. Any other code leaves the
    ''' ellipsoid fields unchanged.
    ''' </summary>
    Private Sub cboHDatum_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboHDatum.Leave
        cboHDatum.Text = Microsoft.VisualBasic.Left(cboHDatum.Text, 2)
        If cboHDatum.Text = "27" Then
            cboEllipsoid.Text = "CLARK 1866"
            lblSM.Text = "6378206400"
            lblFlat.Text = ""
            lblSMn.Text = "6356583800"
        ElseIf cboHDatum.Text = "83" Then
            cboEllipsoid.Text = "GRS-80"
            lblSM.Text = "6378137000"
            lblFlat.Text = "2982572221"
            lblSMn.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Reports failure through blnError rather than a return value. All messages are gathered into
    ''' one box. Dates are checked only when they are filled in, while the agency name and project
    ''' title are required.
    ''' </summary>
    Public Sub CheckHData(ByRef blnError As Boolean)

        Dim item As Control, s As String = ""

        blnError = False
        ' Resets the colour only on text and combo boxes that sit directly on the form. Controls
        ' inside a GroupBox keep any highlight from an earlier check.
        For Each item In Me.Controls
            If TypeOf item Is TextBox Or TypeOf item Is ComboBox Then
                item.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            End If
        Next

        If Trim(txtDtStart.Text) <> "" Then 'check start date
            If Not isValidDate((txtDtStart.Text)) Then
                ' Failed fields get a distinct back colour so the user can find them. The reset
                ' loop above undoes it on the next check.
                txtDtStart.BackColor = System.Drawing.ColorTranslator.FromOle(&H80FFFF)
                s = "Invalid starting date!"
                blnError = True
            End If
        End If

        If Trim(txtDtComp.Text) <> "" Then 'check completion date
            If Not isValidDate((txtDtComp.Text)) Then
                txtDtComp.BackColor = System.Drawing.ColorTranslator.FromOle(&H80FFFF)
                ' Each later message starts on a new line. If the start date passed, the first
                ' message shown begins with a blank line.
                s = s & vbCrLf & "Invalid completion date!"
                blnError = True
            End If
        End If

        If txtAgcyName.Text = "" Then
            txtAgcyName.BackColor = System.Drawing.ColorTranslator.FromOle(&H80FFFF)
            s = s & vbCrLf & "Agency name required!"
            blnError = True
        End If

        If txtProjTitle.Text = "" Then
            txtProjTitle.BackColor = System.Drawing.ColorTranslator.FromOle(&H80FFFF)
            s = s & vbCrLf & "Project title required!"
            blnError = True
        End If

        If blnError Then
            MsgBox(s)
        End If

    End Sub

    ''' <summary>
    ''' Moves focus to the next control once a list choice is made, so each pick runs that combo's
    ''' Leave handler. Errors from SendKeys are ignored.
    ''' </summary>
    Private Sub cboDropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEllipsoid.DropDownClosed, cboHDatum.DropDownClosed, cboVDatum.DropDownClosed, cboHClass.DropDownClosed, cboVClass.DropDownClosed, cboHOrder.DropDownClosed, cboVOrder.DropDownClosed, cboAccType.DropDownClosed, cboAgcyGrp.DropDownClosed, cboAgency.DropDownClosed, cboState.DropDownClosed, cboMaxHemi1.DropDownClosed, cboMaxHemi2.DropDownClosed, cboMinHemi1.DropDownClosed, cboMinHemi2.DropDownClosed, cboCountry.DropDownClosed

        On Error Resume Next
        SendKeys.Send("{tab}")

    End Sub

    Private Sub cboDropDownLeave2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtJobCode.Leave, cboState.Leave, cboVDatum.Leave, cboCountry.Leave

        ' Relies on late binding, which Option Strict Off allows, to trim any of these controls to
        ' two characters.
        sender.text = Microsoft.VisualBasic.Left(sender.text, 2)
        ' A new country changes the list of states, so the state combo is reloaded for that
        ' country.
        If sender Is cboCountry Then LoadComboRegion(cboState, "State", cboCountry.Text)

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub txtProjTitle_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProjTitle.KeyPress, txtComment.KeyPress
        ' Filters title and comment typing. Lower-case letters become upper-case: 'a' (97) minus
        ' 32 gives 'A' (65). Digits, '=', upper-case letters, backspace, space and the characters
        ' from apostrophe (39) to slash (47) pass through. Any other key beeps and is replaced by
        ' Chr(0).
        Dim KeyAscii As Integer = Asc(e.KeyChar)


        Select Case KeyAscii
            Case 0, Is = Keys.Back, Is = Keys.Space 'ignore
            ' Enter moves to the next control instead of being typed.
            Case Is = Keys.Return       'Enter key was pressed
                SendKeys.Send("{tab}")
                KeyAscii = 0
            Case 39, 40, 41, 42, 43, 44, 45, 46, 47         'allow chars
            Case 48 To 57, 61   'numbers and =
            Case 65 To 90   'letters
            Case 97 To 122 : KeyAscii -= 32
            Case Else           'dump characters
                Beep()
                KeyAscii = 0
        End Select
        e.KeyChar = Chr(KeyAscii)
    End Sub

    Private Sub cboAccType_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAccType.Leave
        ' Keeps only the three-character accession type code.
        cboAccType.Text = Trim(Microsoft.VisualBasic.Left(cboAccType.Text, 3))
    End Sub

    Private Sub cboVDatum_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboVDatum.SelectedIndexChanged

    End Sub
End Class
