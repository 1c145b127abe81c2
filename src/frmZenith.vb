''' <summary>
''' Collects zenith-angle observations from a total station over a serial link. A set is an upper
''' and a lower target, each read on both faces, and each reduced set is appended as a "Z" line to
''' the file named by strRiverLVL. For each set, btnShoot or typed entry (checked by the Leave
''' handlers) fills the four angle boxes. btnComp then checks each direct/reverse pair and writes
''' the means and spreads, and btnSave writes the line, advances the set number and switches between
''' backsight and foresight. txt_Gotfocus records the active box in intHadFocus and ctlHadFocus, and
''' btnShoot and btnKeybd depend on that. btnShoot keeps each reading in arrZenDMS and arrHorDMS so
''' that, for the one instrument model string it checks, later handlers can send commands that turn
''' the instrument back toward a stored target.
''' </summary>
Public Class frmZenith
    ''' <summary>
    ''' Tab index of the control that last had focus, starting at 0. btnShoot accepts only 6 to 9,
    ''' which its Select maps to txtUpD, txtUpR, txtLowR and txtLowD in that order.
    ''' </summary>
    Dim intHadFocus As Integer
    ''' <summary>
    ''' Zenith readings by target and sight: slot 1 is upper BS, 2 is lower BS, 3 is upper FS and 4
    ''' is lower FS; slot 0 is never used. Load must size it before btnShoot writes to it, and
    ''' values are never cleared between sets.
    ''' </summary>
    Dim arrZenDMS As String()
    ''' <summary>
    ''' Horizontal readings taken with each zenith reading, kept in the same slots as arrZenDMS.
    ''' </summary>
    Dim arrHorDMS As String()
    ''' <summary>
    ''' Last control to receive focus, set in txt_Gotfocus; btnKeybd writes the keyboard result back
    ''' into it.
    ''' </summary>
    Dim ctlHadFocus As Control

    Private Sub btnShoot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShoot.Click
        Dim strCommand(1) As String, strResult(1) As String, strDesc As String, shtTimeOut As Short
        Dim strHor As String, strZen As String, strDist As String, strUnits As String, strRxd As String, strMsg As String, intPtr As Integer
        On Error GoTo MyErrorHandler

        strComPort = cboComPort.Text
        ' strJSI is not cleared on this form, so the JSI prompt and the equipment lookup happen
        ' only while it is empty.
        If strJSI = "" Then
            strJSI = InputBox("Enter Total Station JSI")
            GetEquipData(Val(strJSI), strDesc, strMsg)
            ' A lookup failure jumps to the handler, which shows strMsg after Err.Description.
            If strMsg <> "" Then GoTo MyErrorHandler
            ' Make and model are fixed columns of the description: 8 characters from position 4
            ' and 8 characters from position 22, trimmed. strInstModel drives every model-specific
            ' branch in this form.
            strInstMake = Trim(Mid$(strDesc, 4, 8))
            strInstModel = Trim(Mid$(strDesc, 22, 8))
        End If
        ' Only the four zenith boxes qualify, so focus anywhere else stops before the instrument
        ' is queried. This includes the initial 0, when no box has had focus yet.
        If intHadFocus < 6 Or intHadFocus > 9 Then
            MsgBox("Select input box!")
            Exit Sub
        End If
        ' The grey background marks the form as busy while GetHVD runs with the timeout from
        ' txtTimeOut; it turns white again only when GetHVD returns.
        Me.BackColor = Color.Gray
        shtTimeOut = Val(txtTimeOut.Text)
        GetHVD(shtTimeOut, 0, strHor, strZen, strDist, strUnits, strRxd, strMsg, True)
        Me.BackColor = Color.White
        If strMsg <> "" Then GoTo MyErrorHandler
        ' The reading goes into the focused box, and BS/FS plus upper/lower choose the slot.
        ' Reverse-face readings (cases 7 and 8) are stored after Explement and Supplement, and
        ' direct ones are stored as read. For example, an FS reading taken in txtLowR lands in
        ' slot 4.
        Select Case intHadFocus
            Case 6
                txtUpD.Text = strZen
                If cboBSFS.Text = "BS" Then
                    intPtr = 1
                Else
                    intPtr = 3
                End If
                arrZenDMS(intPtr) = strZen
                arrHorDMS(intPtr) = strHor
            Case 7
                txtUpR.Text = strZen
                If cboBSFS.Text = "BS" Then
                    intPtr = 1
                Else
                    intPtr = 3
                End If
                arrZenDMS(intPtr) = Explement(strZen)
                arrHorDMS(intPtr) = Supplement(strHor)
            Case 8
                txtLowR.Text = strZen
                If cboBSFS.Text = "BS" Then
                    intPtr = 2
                Else
                    intPtr = 4
                End If
                arrZenDMS(intPtr) = Explement(strZen)
                arrHorDMS(intPtr) = Supplement(strHor)
            Case 9
                txtLowD.Text = strZen
                If cboBSFS.Text = "BS" Then
                    intPtr = 2
                Else
                    intPtr = 4
                End If
                arrZenDMS(intPtr) = strZen
                arrHorDMS(intPtr) = strHor

        End Select
        ' With all four boxes filled the set is ready for btnComp. The Exit Sub also skips the
        ' start-time update at the end.
        If txtUpD.Text <> "" And txtUpR.Text <> "" And txtLowD.Text <> "" And txtLowR.Text <> "" Then
            btnComp.Enabled = True
            btnComp.Focus()
            Exit Sub
        End If
        ' Focus moves on to the next empty box: UpD to UpR, UpR to LowR or else UpD, LowR to LowD
        ' or else UpR, and LowD to LowR. For the checked model, the move is followed by either a
        ' PASSWORD/CFACE command pair or a POSIT command aimed at a stored reading.
        Select Case intHadFocus
            Case 6
                If Trim(txtUpR.Text) = "" Then
                    txtUpR.Focus()
                    If strInstModel = "TDM5005" Then
                        strCommand(0) = "PASSWORD" & vbCrLf
                        strCommand(1) = "CFACE" & vbCrLf
                        WildTS(strComPort, "9600,E,7,1", shtTimeOut, strCommand, strResult, strMsg)
                        If strMsg <> "" Then
                            MsgBox(strMsg)
                        End If
                    End If
                End If
            Case 7
                If Trim(txtLowR.Text) = "" Then
                    txtLowR.Focus()
                    If cboBSFS.Text = "BS" Then
                        intPtr = 2
                    Else
                        intPtr = 4
                    End If
                    If strInstModel = "TDM5005" Then
                        ' The slot keeps its value across sets, so POSIT is skipped only before
                        ' the first lower reading of this sight.
                        If Trim(arrZenDMS(intPtr)) <> "" Then
                            ' The angle is stripped of dots, then rebuilt as its first three
                            ' characters, a dot, characters 5 and 6, and everything from character
                            ' 8. For a value laid out as "123 45 30.5", this gives "123 45 305"
                            ' and then "123.45305".
                            strHor = Replace(Supplement(arrHorDMS(intPtr)), ".", "")
                            strHor = Microsoft.VisualBasic.Left(strHor, 3) & "." & Mid$(strHor, 5, 2) & Mid$(strHor, 8)
                            strZen = Replace(Explement(arrZenDMS(intPtr)), ".", "")
                            strZen = Microsoft.VisualBasic.Left(strZen, 3) & "." & Mid$(strZen, 5, 2) & Mid$(strZen, 8)
                            strCommand(0) = "POSIT/A/" & strHor & "/" & strZen & vbCrLf
                            strCommand(1) = ""
                            WildTS(strComPort, "9600,E,7,1", shtTimeOut, strCommand, strResult, strMsg)
                            If strMsg <> "" Then
                                MsgBox(strMsg)
                            End If
                        End If
                    End If
                Else
                    If Trim(txtUpD.Text) = "" Then
                        txtUpD.Focus()
                        If strInstModel = "TDM5005" Then
                            strCommand(0) = "PASSWORD" & vbCrLf
                            strCommand(1) = "CFACE" & vbCrLf
                            WildTS(strComPort, "9600,E,7,1", shtTimeOut, strCommand, strResult, strMsg)
                            If strMsg <> "" Then
                                MsgBox(strMsg)
                            End If
                        End If
                    End If
                End If
            Case 8
                If Trim(txtLowD.Text) = "" Then
                    txtLowD.Focus()
                    If strInstModel = "TDM5005" Then
                        If cboBSFS.Text = "BS" Then
                            intPtr = 2
                        Else
                            intPtr = 4
                        End If
                        strCommand(0) = "PASSWORD" & vbCrLf
                        strCommand(1) = "CFACE" & vbCrLf
                        WildTS(strComPort, "9600,E,7,1", shtTimeOut, strCommand, strResult, strMsg)
                        If strMsg <> "" Then
                            MsgBox(strMsg)
                        End If
                    End If
                Else
                    If Trim(txtUpR.Text) = "" Then
                        txtUpR.Focus()
                        If strInstModel = "TDM5005" Then
                            If cboBSFS.Text = "BS" Then
                                intPtr = 1
                            Else
                                intPtr = 3
                            End If
                            ' Same rebuild as in case 7, here using the stored upper reading of
                            ' the current sight.
                            If Trim(arrZenDMS(intPtr)) <> "" Then
                                strHor = Supplement(arrHorDMS(intPtr))
                                strZen = Explement(arrZenDMS(intPtr))
                                strHor = Replace(strHor, ".", "")
                                strHor = Microsoft.VisualBasic.Left(strHor, 3) & "." & Mid$(strHor, 5, 2) & Mid$(strHor, 8)
                                strZen = Replace(strZen, ".", "")
                                strZen = Microsoft.VisualBasic.Left(strZen, 3) & "." & Mid$(strZen, 5, 2) & Mid$(strZen, 8)
                                strCommand(0) = "POSIT/A/" & strHor & "/" & strZen & vbCrLf
                                strCommand(1) = ""
                                WildTS(strComPort, "9600,E,7,1", shtTimeOut, strCommand, strResult, strMsg)
                                If strMsg <> "" Then
                                    MsgBox(strMsg)
                                End If
                            End If
                        End If
                    End If
                End If
            Case 9
                If Trim(txtLowR.Text) = "" Then
                    txtLowR.Focus()
                    If strInstModel = "TDM5005" Then
                        strCommand(0) = "PASSWORD" & vbCrLf
                        strCommand(1) = "CFACE" & vbCrLf
                        WildTS(strComPort, "9600,E,7,1", shtTimeOut, strCommand, strResult, strMsg)
                        If strMsg <> "" Then
                            MsgBox(strMsg)
                        End If
                    End If
                End If
        End Select

        ' The start time is refreshed as HHmm only when a box is still empty after this shot.
        txtStartTime.Text = Now().ToString("HHmm")

        Exit Sub
MyErrorHandler:
        ' FileClose with no arguments closes every file opened with FileOpen, so no file is left
        ' open after a failure.
        FileClose()
        MsgBox(Err.Description & vbCrLf & strMsg)
        SaveErrorInfo(Err.Description, strMsg, Me.Name, "btnShoot.Click")
    End Sub

    ''' <summary>
    ''' Shared GotFocus handler. It records the control for btnShoot and btnKeybd, copies its text
    ''' into dlgKeyBd, and passes a key face number through dlgKeyBd.Tag before setKeyFace runs.
    ''' </summary>
    Private Sub txt_Gotfocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
  Handles txtSetNum.GotFocus, txtTimeOut.GotFocus, txtLowD.GotFocus, txtUpR.GotFocus, txtTargSep.GotFocus,
  cboBSFS.GotFocus, txtStartTime.GotFocus, txtLowR.GotFocus,
  txtUpD.GotFocus, cboComPort.GotFocus
        Dim strCtlName As String

        strCtlName = sender.name
        ctlHadFocus = sender
        dlgKeyBd.ctlControlHadFocus = sender
        dlgKeyBd.txtEntry.Text = sender.text
        ' btnShoot tests this TabIndex, so changing the tab order of this form changes which box a
        ' shot fills.
        intHadFocus = sender.tabindex
        Select Case strCtlName
            Case "txtTimeOut", "txtSetNum", "txtStartTime"
                dlgKeyBd.Tag = 1
            ' txtTargSep is given face 2 here, while btnKeybd_Click gives it 4.
            Case "txtLowD", "txtLowR", "txtTargSep", "txtUpD", "txtUpR"
                dlgKeyBd.Tag = 2
            Case "cboBSFS"
                dlgKeyBd.Tag = 3
            Case "cboComPort"
                dlgKeyBd.Tag = 4
        End Select
        dlgKeyBd.setKeyFace()
    End Sub

    ''' <summary>
    ''' Writes the reduced set, then advances the observing sequence: BS sets 1 and 2, then FS sets
    ''' from 1 upward, then after FS set 8 or later an optional return to BS starting at set 3.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim strCommand(1) As String, strResult(1) As String, strMsg As String, FN As Integer, x As Integer
        Dim strHor As String, strZen As String, strOutStr As String
        On Error GoTo MyErrorHandler

        FN = FreeFile()
        FileOpen(FN, strRiverLVL, OpenMode.Append)
        ' Fields are the occupied side, BS/FS, target separation, set number, start time, upper
        ' mean and spread, and lower mean and spread. Each is fixed-width through Fmt3 or a Fmt
        ' mask.
        strOutStr = "Z " & Fmt3(txtOccSide.Text, 1) & " " & Fmt3(cboBSFS.Text, 2) & " " & Fmt(txtTargSep.Text, "0.00000") & " " & Fmt(txtSetNum.Text, "00") & " " & Fmt3(txtStartTime.Text, 4) & " " & Fmt3(txtUpMn.Text, 10) & " " & Fmt(txtUpSprd.Text, "00.0") & " " & Fmt3(txtLoMn.Text, 10) & " " & Fmt(txtLowSprd.Text, "00.0")
        ' Only the file copy is upper-cased; the two on-screen logs receive strOutStr as built.
        PrintLine(FN, UCase(strOutStr))
        frmRiver.txtComp.Text = frmRiver.txtComp.Text & strOutStr & vbCrLf
        txtComp.Text = txtComp.Text & strOutStr & vbCrLf
        txtComp.SelectionStart = Len(txtComp.Text)
        FileClose()
        ' After BS set 2 the sight flips to FS set 1 and the separation switches to the other
        ' side's value. For example, occupied side A takes strBTargSep.
        If Val(txtSetNum.Text) = 2 And cboBSFS.Text = "BS" Then
            txtSetNum.Text = "1"
            cboBSFS.Text = "FS"
            If txtOccSide.Text = "A" Then
                txtTargSep.Text = strBTargSep
            Else
                txtTargSep.Text = strATargSep
            End If
            txtStartTime.Text = Format(Now(), "HHmm")
        ElseIf Val(txtSetNum.Text) >= 8 And cboBSFS.Text = "FS" Then
            If MsgBox("Take more FS measurements?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
                txtSetNum.Text = "3"
                cboBSFS.Text = "BS"
                If txtOccSide.Text = "A" Then
                    txtTargSep.Text = strATargSep
                Else
                    txtTargSep.Text = strBTargSep
                End If
                txtStartTime.Text = Format(Now(), "HHmm")
                txtLowD.Focus()
                ' Aims at slot 1, the stored upper BS reading, using it as stored, without the
                ' Supplement/Explement step btnShoot applies before POSIT.
                If strInstModel = "TDM5005" Then
                    x = 1
                    strHor = Replace(arrHorDMS(x), ".", "")
                    strHor = Microsoft.VisualBasic.Left(strHor, 3) & "." & Mid$(strHor, 5, 2) & Mid$(strHor, 8)
                    strZen = Replace(arrZenDMS(x), ".", "")
                    strZen = Microsoft.VisualBasic.Left(strZen, 3) & "." & Mid$(strZen, 5, 2) & Mid$(strZen, 8)
                    strCommand(0) = "POSIT/A/" & strHor & "/" & strZen & vbCrLf
                    strCommand(1) = ""
                    WildTS(cboComPort.Text, "9600,E,7,1", Val(txtTimeOut.Text), strCommand, strResult, strMsg)
                    If strMsg <> "" Then
                        MsgBox(strMsg)
                    End If
                End If
            Else
                txtSetNum.Text = (Val(txtSetNum.Text) + 1).ToString
            End If
        Else
            ' Any other case just counts up. The instrument is turned to the upper slot of the
            ' current sight: 1 for BS, 3 for FS.
            txtSetNum.Text = (Val(txtSetNum.Text) + 1).ToString
            If strInstModel = "TDM5005" Then
                If cboBSFS.Text = "BS" Then
                    x = 1
                Else
                    x = 3
                End If
                strHor = Replace(arrHorDMS(x), ".", "")
                strHor = Microsoft.VisualBasic.Left(strHor, 3) & "." & Mid$(strHor, 5, 2) & Mid$(strHor, 8)
                strZen = Replace(arrZenDMS(x), ".", "")
                strZen = Microsoft.VisualBasic.Left(strZen, 3) & "." & Mid$(strZen, 5, 2) & Mid$(strZen, 8)
                strCommand(0) = "POSIT/A/" & strHor & "/" & strZen & vbCrLf
                strCommand(1) = ""
                WildTS(cboComPort.Text, "9600,E,7,1", Val(txtTimeOut.Text), strCommand, strResult, strMsg)
                If strMsg <> "" Then
                    MsgBox(strMsg)
                End If
            End If
        End If
        ' Clearing all eight result boxes readies the form for the next set; btnComp stays off
        ' until four new readings exist.
        txtUpD.Text = ""
        txtUpR.Text = ""
        txtUpMn.Text = ""
        txtLoMn.Text = ""
        txtLowD.Text = ""
        txtLowR.Text = ""
        txtUpSprd.Text = ""
        txtLowSprd.Text = ""
        txtUpD.Focus()
        btnShoot.Enabled = True
        btnComp.Enabled = False
        btnSave.Enabled = False

        Exit Sub
MyErrorHandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & strMsg)
        SaveErrorInfo(Err.Description, strMsg, Me.Name, "btnSave.Click")
    End Sub

    Private Sub frmZenith_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error GoTo MyErrorHandler

        ' Persists the COM port and timeout under the application title; Load reads them back, and
        ' the timeout defaults to "10".
        SaveSetting(My.Application.Info.Title, "Settings", "ComPort", cboComPort.Text)
        SaveSetting(My.Application.Info.Title, "Settings", "TimeOut", txtTimeOut.Text)
        SaveFormLocationSize(Me)
        Exit Sub
MyErrorHandler:
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "frmZenith.FormClosing")
    End Sub

    Private Sub frmZenith_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strInstParFile As String, strLine As String, arrInstPar(0) As String, strMsg As String

        strInstParFile = SupportFilePath & "Inst.par"
        ' Sizes both reading arrays to indices 0 to 4 before On Error, so they exist even if a
        ' later step of Load jumps to the handler.
        ReDim arrHorDMS(4), arrZenDMS(4)
        On Error GoTo MyErrorHandler

        LoadFormLocationSize(Me)
        ' The list holds the ports present now. The saved port name is then set as text even if it
        ' is not among them.
        For Each sp As String In My.Computer.Ports.SerialPortNames
            cboComPort.Items.Add(sp)
        Next

        cboComPort.Text = GetSetting(My.Application.Info.Title, "Settings", "ComPort")
        txtTimeOut.Text = GetSetting(My.Application.Info.Title, "Settings", "TimeOut", "10")
        txtOccSide.Text = strNearSide
        txtTargSep.Text = strATargSep
        ' Each session starts at BS set 1 with strATargSep, whatever the occupied side.
        txtSetNum.Text = "1"
        cboBSFS.Text = "BS"
        txtStartTime.Text = Format(Now(), "HHmm")

        txtTargSep.Focus()
        btnComp.Enabled = False
        btnSave.Enabled = False
        btnShoot.Enabled = True

        Exit Sub
MyErrorHandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & strMsg, MsgBoxStyle.Critical)
        SaveErrorInfo(Err.Description, strMsg, Me.Name, "frmZenith.Load")
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        If MsgBox("This will end zenith observations." & vbCrLf & "Continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
            Exit Sub
        End If
        ' Hiding keeps this instance, so its set number and stored readings remain if it is shown
        ' again, and Load does not run a second time.
        Me.Hide()
        frmRiver.Show()
    End Sub

    ''' <summary>
    ''' Reduces each direct/reverse pair: it checks that D + R is within 30 arc-seconds of 360°,
    ''' turns R into 360 − R, and reports the spread and mean. vt1 and vt2 hold the upper pair, and
    ''' hz1 and hz2 hold the lower pair.
    ''' </summary>
    Private Sub btnComp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnComp.Click
        Dim strMsg As String, hz1 As Double, hz2 As Double, vt1 As Double, vt2 As Double, sprd As Double
        On Error GoTo MyErrorHandler

        vt1 = DMSToDeg(txtUpD.Text)
        vt2 = DMSToDeg(txtUpR.Text)
        hz1 = DMSToDeg(txtLowD.Text)
        hz2 = DMSToDeg(txtLowR.Text)
        ' Answering No keeps the out-of-tolerance pair and reduces it anyway. Yes clears only that
        ' pair and re-enables btnShoot.
        If Math.Abs(vt1 + vt2 - 360) * 3600 > 30 Then
            strMsg = "Upper D/R spread exceeds 30 seconds!" & vbCrLf & "Reshoot?"
            If MsgBox(strMsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                btnShoot.Enabled = True
                txtUpD.Text = ""
                txtUpR.Text = ""
                Exit Sub
            End If
        End If
            vt2 = 360 - vt2
            ' After R is turned into 360 - R, the spread equals |D + R - 360| in seconds.
            sprd = Math.Abs(vt1 - vt2) * 3600
            txtUpSprd.Text = Fmt(sprd, "#0.0")
            ' Example: D = 45°00'10" and R = 315°00'00" sum to 10" over 360°, so the pair passes.
            ' R becomes 45°00'00", the spread is 10.0 and the mean is 45°00'05".
            vt1 = (vt1 + vt2) / 2
            DegToDMS(vt1, txtUpMn.Text, 2, 1, False, False)
            txtUpD.Text = ""
            txtUpR.Text = ""
        ' When this check leads to a reshoot, the upper result already written to txtUpMn and
        ' txtUpSprd stays, while txtUpD and txtUpR were cleared above.
        If Math.Abs(hz1 + hz2 - 360) * 3600 > 30 Then
            strMsg = "Lower D/R spread exceeds 30 seconds!" & vbCrLf & "Reshoot?"
            If MsgBox(strMsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                btnShoot.Enabled = True
                txtLowD.Text = ""
                txtLowR.Text = ""
                Exit Sub
            End If
        End If
            hz2 = 360 - hz2
            sprd = Math.Abs(hz1 - hz2) * 3600
            txtLowSprd.Text = Fmt(sprd, "#0.0")
            hz1 = (hz1 + hz2) / 2
            DegToDMS(hz1, txtLoMn.Text, 2, 1, False, False)
            txtLowD.Text = ""
            txtLowR.Text = ""
        ' btnSave becomes available only after both pairs are reduced, which is the state
        ' btnSave_Click writes from.
        btnSave.Enabled = True
        btnComp.Enabled = False
        btnSave.Focus()

        Exit Sub
MyErrorHandler:
        MsgBox(Err.Description & vbCrLf & strMsg)
        SaveErrorInfo(Err.Description, strMsg, Me.Name, "btnComp.Click")
    End Sub

    ''' <summary>
    ''' Reformats a typed lower direct reading and requires at least 90°. The leading space pads the
    ''' two-digit DD format to the width of the DDD reverse format.
    ''' </summary>
    Private Sub txtLowD_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLowD.Leave
        Dim dblVal As Double

        If Trim(txtLowD.Text) = "" Then Exit Sub
        txtLowD.Text = " " & FmtLatOrLon("N", txtLowD.Text, "DD MM SS.s", 1)
        dblVal = DMSToDeg(txtLowD.Text)
        ' Out of range only warns and returns: the value stays in the box, and this leave does not
        ' enable compute.
        If dblVal < 90 Then MsgBox("Lower direct < 90 deg!") : Exit Sub

        ' Every Leave handler runs the same all-four test, so whichever box is left last enables
        ' btnComp and blocks further shots.
        If Trim(txtUpD.Text) <> "" And Trim(txtUpR.Text) <> "" And Trim(txtLowD.Text) <> "" And Trim(txtLowR.Text) <> "" Then
            btnShoot.Enabled = False
            btnComp.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Upper direct must be at most 90°, padded the same way as lower direct.
    ''' </summary>
    Private Sub txtUpD_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUpD.Leave
        Dim dblVal As Double

        On Error GoTo MyErrorHandler
        If Trim(txtUpD.Text) = "" Then Exit Sub
        txtUpD.Text = " " & FmtLatOrLon("N", txtUpD.Text, "DD MM SS.s", 1)

        dblVal = DMSToDeg(txtUpD.Text)
        If dblVal > 90 Then MsgBox("Upper direct > 90 deg!") : Exit Sub

        If Trim(txtUpD.Text) <> "" And Trim(txtUpR.Text) <> "" And Trim(txtLowD.Text) <> "" And Trim(txtLowR.Text) <> "" Then
            btnShoot.Enabled = False
            btnComp.Enabled = True
        End If

        Exit Sub
MyErrorHandler:
        MsgBox(Err.Description, vbCritical)
        SaveErrorInfo(Err.Description, "", Me.Name, "txtUpD.Leave")
    End Sub

    ''' <summary>
    ''' Upper reverse must be at least 270°. Reverse values use the three-digit DDD format with no
    ''' padding.
    ''' </summary>
    Private Sub txtUpR_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUpR.Leave
        Dim dblVal As Double

        If Trim(txtUpR.Text) = "" Then Exit Sub
        txtUpR.Text = FmtLatOrLon("W", txtUpR.Text, "DDD MM SS.s", 1)
        dblVal = DMSToDeg(txtUpR.Text)
        If dblVal < 270 Then MsgBox("Upper reverse < 270 deg!") : Exit Sub

        If Trim(txtUpD.Text) <> "" And Trim(txtUpR.Text) <> "" And Trim(txtLowD.Text) <> "" And Trim(txtLowR.Text) <> "" Then
            btnShoot.Enabled = False
            btnComp.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Lower reverse must be at most 270°, the counterpart of the lower direct limit.
    ''' </summary>
    Private Sub txtLowR_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLowR.Leave
        Dim dblVal As Double

        If Trim(txtLowR.Text) = "" Then Exit Sub
        txtLowR.Text = FmtLatOrLon("W", txtLowR.Text, "DDD MM SS.s", 1)
        dblVal = DMSToDeg(txtLowR.Text)
        If dblVal > 270 Then MsgBox("Lower reverse > 270 deg!") : Exit Sub

        If Trim(txtUpD.Text) <> "" And Trim(txtUpR.Text) <> "" And Trim(txtLowD.Text) <> "" And Trim(txtLowR.Text) <> "" Then
            btnShoot.Enabled = False
            btnComp.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the separation consistent with btnSave: on side A, BS uses strATargSep and FS uses
    ''' strBTargSep, and side B is the reverse. Any other text in either box leaves txtTargSep
    ''' unchanged.
    ''' </summary>
    Private Sub cboBSFS_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBSFS.Leave
        If txtOccSide.Text = "A" Then
            If cboBSFS.Text = "BS" Then
                txtTargSep.Text = strATargSep
            ElseIf cboBSFS.Text = "FS" Then
                txtTargSep.Text = strBTargSep
            End If
        ElseIf txtOccSide.Text = "B" Then
            If cboBSFS.Text = "BS" Then
                txtTargSep.Text = strBTargSep
            ElseIf cboBSFS.Text = "FS" Then
                txtTargSep.Text = strATargSep
            End If
        End If
    End Sub

    Private Sub btnKeybd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKeybd.Click
        Dim strCtlName As String

        ' ctlHadFocus is set only by txt_Gotfocus, so KEYB does nothing until one of its boxes
        ' has had focus.
        If ctlHadFocus Is Nothing Then Exit Sub
        strCtlName = ctlHadFocus.Name
        ' Face numbers match txt_Gotfocus except for txtTargSep, which falls to Case Else and gets
        ' 4 here.
        Select Case strCtlName
            Case "txtTimeOut", "txtSetNum", "txtStartTime"
                dlgKeyBd.Tag = 1
            Case "txtLowD", "txtLowR", "txtUpD", "txtUpR"
                dlgKeyBd.Tag = 2
            Case "cboBSFS"
                dlgKeyBd.Tag = 3
            Case Else
                dlgKeyBd.Tag = 4
        End Select
        dlgKeyBd.txtEntry.Text = ctlHadFocus.Text
        dlgKeyBd.ShowDialog(Me)
        ' After the dialog closes, dlgKeyBd.Tag holds the entered value, and that value is copied
        ' back into the control.
        If TypeOf ctlHadFocus Is ComboBox Or TypeOf ctlHadFocus Is TextBox Then
            ctlHadFocus.Text = dlgKeyBd.Tag
            ctlHadFocus.Focus()
        End If
    End Sub

    Private Sub btnChkBatt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChkBatt.Click
        Dim strMsg As String = "", strCommand() As String, strResult() As String, intPower As Integer
        Dim strBatt As String = ""
        On Error GoTo MyErrorHandler

        ReDim strCommand(1), strResult(1)
        ' Only the checked model is queried; for any other model the button does nothing.
        If strInstModel = "TDM5005" Then
            strCommand(0) = "CONF/90" & vbCrLf
            strCommand(1) = ""
            WildTS(cboComPort.Text, "9600,E,7,1", gblTimeOut, strCommand, strResult, strMsg)
            ' The battery level is the single digit at position 9 of the first reply, shown times
            ' 10, so 7 gives "70%". Values below 3 only warn, and an empty reply gives Val 0 and
            ' so the warning. This query uses gblTimeOut, not txtTimeOut.
            intPower = Val(Mid$(strResult(0), 9, 1))
            If intPower < 3 Then
                MsgBox("Total station Battery Low!", MsgBoxStyle.Exclamation)
            Else
                Me.Text = "Zenith - Total Station Battery Level: " & Fmt(intPower * 10, "##0") & "%"
            End If
        End If

        Exit Sub
MyErrorHandler:
        MsgBox(Err.Description & vbCrLf & strMsg, MsgBoxStyle.Exclamation)
        SaveErrorInfo(Err.Description, strMsg, Me.Name, "btnChkBatt.Click")
    End Sub

    Private Sub btnDelLastLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelLastLine.Click
        Dim arrFile() As String, strMsg As String = "", strFileType As String = ""
        On Error GoTo MyErrorHandler

        If MsgBox("Are you sure?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Delete Last Line") = MsgBoxResult.No Then
            Exit Sub
        End If
        ReDim arrFile(0)
        FTA(strRiverLVL, arrFile, strFileType, strMsg, False)
        If strMsg <> "" Then
            GoTo MyErrorHandler
        End If
        ' With fewer than three elements nothing is removed. Otherwise the last two elements are
        ' dropped, so UBound 5 keeps elements 0 to 3.
        If UBound(arrFile) < 2 Then Exit Sub
        ReDim Preserve arrFile(UBound(arrFile) - 2)
        txtComp.Text = Join(arrFile, vbCrLf) & vbCrLf
        txtComp.SelectionStart = Len(txtComp.Text)
        ' The file is rewritten from the shortened array. txtComp shows the same lines, but
        ' frmRiver.txtComp is left as it was.
        ATF(strRiverLVL, arrFile, strFileType, strMsg, 0)
        If strMsg <> "" Then
            GoTo MyErrorHandler
        End If

        Exit Sub
MyErrorHandler:
        MsgBox(Err.Description & vbCrLf & strMsg, MsgBoxStyle.Exclamation)
        SaveErrorInfo(Err.Description, strMsg, Me.Name, "btnDelLastLine.Click")
    End Sub

    Private Sub txtZenith_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUpD.KeyPress, txtUpR.KeyPress, txtLowR.KeyPress, txtLowD.KeyPress
        On Error Resume Next

        ' Mode 2 is passed for the four angle boxes. On Error Resume Next means any error raised
        ' there is ignored.
        CheckKeyPress(e, 2)
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Shows the current time as HH:mm:ss on each tick.
        txtCurrentTime.Text = Now().ToString("HH:mm:ss")
    End Sub

    Private Sub frmZenith_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape goes through btnExit, so it asks the same confirmation. Ctrl+N shows
        ' GetUserName's result, and F1 opens the RiverCrossing topic of the help file in the
        ' application directory.
        If e.KeyCode = Keys.Escape Then
            btnExit.PerformClick()
        ElseIf e.KeyCode = Keys.N And e.Control = True Then
            MsgBox(GetUserName())
        ElseIf e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "RiverCrossing.htm")
        End If
    End Sub
End Class
