' Edits the program's default settings, reading them from and writing them to the application
' settings store under the "Defaults" section of the application title. Load restores the window
' position, fills the time-zone and Y/N lists, and copies each stored value into its control. Most
' fields select all their text on entry and filter keystrokes, either inline or through the shared
' CheckKeyPress. OK runs ChkDefaults, and only if it returns no messages calls SaveDefaults, sets
' Tag to "Okay" and closes. Cancel and Escape leave Tag empty, and the caller reads Tag to tell
' the two outcomes apart.
Imports VB = Microsoft.VisualBasic

Friend Class dlglvldefaults
    Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' An empty Tag marks the dialog as cancelled, and nothing is written to the settings store on
    ''' this path.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.Tag = ""
		Me.Close()
	End Sub
	
    ''' <summary>
    ''' Keystroke filtering is passed to the shared CheckKeyPress, and the second argument chooses
    ''' which rule applies inside that routine.
    ''' </summary>
    Private Sub cboColApp_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboColApp.KeyPress
		CheckKeyPress(e, 6)
	End Sub
	
    ''' <summary>
    ''' Selecting the whole text on entry makes the first keystroke replace the shown value instead
    ''' of appending to it, and the other Enter handlers repeat this pattern.
    ''' </summary>
    Private Sub cboRdOnMk_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cboRdOnMk.Enter
		cboRdOnMk.SelectionStart = 0
		cboRdOnMk.SelectionLength = Len(cboRdOnMk.Text)
	End Sub
	
    Private Sub cboRdOnMk_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboRdOnMk.KeyPress
		CheckKeyPress(e, 0)
	End Sub
	
    Private Sub cboStadiaCode_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cboStadiaCode.Enter
		cboStadiaCode.SelectionStart = 0
		cboStadiaCode.SelectionLength = Len(cboStadiaCode.Text)
	End Sub
	
    ''' <summary>
    ''' Accepts only F and H, plus space, backspace and NUL. Lowercase f and h are folded to
    ''' uppercase by subtracting 32 (for example 'h' 104 becomes 'H' 72). Return is swapped for a
    ''' Tab so Enter moves to the next control, and any other key beeps and becomes NUL.
    ''' </summary>
    Private Sub cboStadiaCode_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboStadiaCode.KeyPress
		Select Case Asc(e.KeyChar)
			Case 0, 8 'ignore "DEL", "Back"
			Case 70, 72 'F,H
			Case 32 'SPACEBAR
			Case 13 'RETURN
				System.Windows.Forms.SendKeys.Send("{tab}")
				e.KeyChar = Chr(0)
			Case 102, 104 'f,h
				e.KeyChar = Chr(Asc(e.KeyChar) - 32)
			Case Else
				Beep()
				e.KeyChar = Chr(0)
		End Select
		' A NUL KeyChar marks a rejected or consumed key, and setting Handled keeps the combo from
		' inserting it.
		If Asc(e.KeyChar) = 0 Then
			e.Handled = True
		End If
	End Sub
	
    Private Sub cboTempScale_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cboTempScale.Enter
		cboTempScale.SelectionStart = 0
		cboTempScale.SelectionLength = Len(cboTempScale.Text)
	End Sub
	
    ''' <summary>
    ''' Same scheme as the stadia code handler, but only F and C are allowed and space is rejected;
    ''' for example 'c' 99 becomes 'C' 67.
    ''' </summary>
    Private Sub cboTempScale_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboTempScale.KeyPress
		Select Case Asc(e.KeyChar)
			Case 0, 8 'ignore "DEL", "Back"
			Case 70, 67 'F,C
			Case 13 'RETURN
				System.Windows.Forms.SendKeys.Send("{tab}")
				e.KeyChar = Chr(0)
			Case 102, 99 'f,c
				e.KeyChar = Chr(Asc(e.KeyChar) - 32)
			Case Else
				Beep()
				e.KeyChar = Chr(0)
		End Select
		If Asc(e.KeyChar) = 0 Then
			e.Handled = True
		End If
	End Sub
	
    ''' <summary>
    ''' Keeps only the leading zone letter, so a pick such as "R - GMT-5 (EST, CDT)" is left as "R"
    ''' before SaveDefaults stores it, while an empty text stays empty.
    ''' </summary>
    Private Sub cboTimeZone_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTimeZone.Leave
		cboTimeZone.Text = VB.Left(cboTimeZone.Text, 1)
	End Sub
	
    ''' <summary>
    ''' Applies the same one-letter trim as soon as an item is picked from the list, rather than
    ''' waiting for focus to leave.
    ''' </summary>
    Private Sub cboTimeZone_SelectedIndexChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cboTimeZone.SelectedIndexChanged
		cboTimeZone.Text = VB.Left(cboTimeZone.Text, 1)
	End Sub
	
    Private Sub cboUnits_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cboUnits.Enter
		cboUnits.SelectionStart = 0
		cboUnits.SelectionLength = Len(cboUnits.Text)
	End Sub
	
    ''' <summary>
    ''' Works on a Short copy of the key and writes it back once afterward, so every branch only has
    ''' to set KeyAscii. Allowed keys are M, H, Y, C, F and space, and lowercase m, h, y, c, f are
    ''' folded up (for example 'y' 121 becomes 'Y' 89).
    ''' </summary>
    Private Sub cboUnits_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cboUnits.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		
		Select Case KeyAscii
			Case 0, 8 'ignore "DEL", "Back"
			Case 77, 72, 89, 67, 70 'M, H, Y, C, F
			Case 32 'SPACEBAR
			Case 13 'RETURN
				System.Windows.Forms.SendKeys.Send("{tab}")
				KeyAscii = 0
			Case 109, 104, 99, 102, 121 'm,h,y,c,f
				KeyAscii = KeyAscii - 32
			Case Else
				Beep()
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
    ''' <summary>
    ''' Blanks the instrument and both rod fields on screen only. The store changes only if OK
    ''' follows, and blank codes pass ChkDefaults because each code check is skipped on empty text.
    ''' </summary>
    Private Sub cmdClrInst_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdClrInst.Click
		txtInstCode.Text = ""
		txtInstSerial.Text = ""
		txtStadiaF.Text = ""
		txtRod1Code.Text = ""
		txtRod1Serial.Text = ""
		txtRod1Const.Text = ""
		txtRod2Code.Text = ""
		txtRod2Serial.Text = ""
		txtRod2Const.Text = ""
	End Sub
	
	''' <summary>
	''' Runs for every close path, including OK, Cancel, Escape and the window's close box. On Error
	''' Resume Next keeps a failure while saving the position from blocking the close.
	''' </summary>
	Private Sub dlglvldefaults_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
		On Error Resume Next
		SaveFormLocationSize(Me)
	End Sub

    ''' <summary>
    ''' These keys reach the form while a child control has focus only if KeyPreview is set on the
    ''' form. Escape behaves like Cancel, and F1 opens the help file in the application folder at
    ''' the defaults topic.
    ''' </summary>
    Private Sub dlglvldefaults_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			Me.Tag = ""
			Me.Close()
		ElseIf e.KeyCode = System.Windows.Forms.Keys.F1 Then 
			System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", System.Windows.Forms.HelpNavigator.Topic, "defaults.htm")
		End If
	End Sub
	
	
    Private Sub dlglvldefaults_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' With Resume Next, a failing statement is skipped and loading goes on, so a failed
		' position restore or an unconvertible stored value does not stop the dialog from opening.
		On Error Resume Next
		LoadFormLocationSize(Me)
		
		' Load runs once per instance. Close on the modal dialog does not end the instance, so showing the dialog again
		' does not add the items twice.
		cboTimeZone.Items.Add("A - GMT+1")
		cboTimeZone.Items.Add("B - GMT+2")
		cboTimeZone.Items.Add("C - GMT+3")
		cboTimeZone.Items.Add("D - GMT+4")
		cboTimeZone.Items.Add("E - GMT+5")
		cboTimeZone.Items.Add("F - GMT+6")
		cboTimeZone.Items.Add("G - GMT+7")
		cboTimeZone.Items.Add("H - GMT+8")
		cboTimeZone.Items.Add("I - GMT+9")
		cboTimeZone.Items.Add("K - GMT+10 (ChST)")
		cboTimeZone.Items.Add("L - GMT+11")
		cboTimeZone.Items.Add("M - GMT+12 (WAKT)")
		cboTimeZone.Items.Add("Q - GMT-4 (AST, EDT)")
		cboTimeZone.Items.Add("R - GMT-5 (EST, CDT)")
		cboTimeZone.Items.Add("S - GMT-6 (CST, MDT)")
		cboTimeZone.Items.Add("T - GMT-7 (MST, PDT)")
		cboTimeZone.Items.Add("U - GMT-8 (PST, AKDT)")
		cboTimeZone.Items.Add("V - GMT-9 (AKST)")
		cboTimeZone.Items.Add("W - GMT-10 (HAST, HST)")
		cboTimeZone.Items.Add("X - GMT-11 (SST, HADT)")
		cboTimeZone.Items.Add("Z - GMT")
		
		' With no stored value, ColApp falls back to "Y".
		cboColApp.Items.Add("Y")
		cboColApp.Items.Add("N")
		
		' Each value is read with the fallback shown, so on a first run most fields come up blank.
		' These key names must match the ones written in SaveDefaults or the value will not
		' round-trip.
		txtInstCode.Text = GetSetting(My.Application.Info.Title, "Defaults", "InstCode", "")
		txtInstSerial.Text = GetSetting(My.Application.Info.Title, "Defaults", "InstSerial", "")
		txtStadiaF.Text = GetSetting(My.Application.Info.Title, "Defaults", "InstStadiaFactor", "")
		cboStadiaCode.Text = GetSetting(My.Application.Info.Title, "Defaults", "InstStadiaCode", "")
		cboColApp.Text = GetSetting(My.Application.Info.Title, "Defaults", "ColApp", "Y")
		txtRod1Code.Text = GetSetting(My.Application.Info.Title, "Defaults", "Rod1Code", "")
		txtRod1Serial.Text = GetSetting(My.Application.Info.Title, "Defaults", "Rod1Serial", "")
		txtRod1Const.Text = GetSetting(My.Application.Info.Title, "Defaults", "Rod1Const", "")
		txtRod2Code.Text = GetSetting(My.Application.Info.Title, "Defaults", "Rod2Code", "")
		txtRod2Serial.Text = GetSetting(My.Application.Info.Title, "Defaults", "Rod2Serial", "")
		txtRod2Const.Text = GetSetting(My.Application.Info.Title, "Defaults", "Rod2Const", "")
		cboUnits.Text = GetSetting(My.Application.Info.Title, "Defaults", "RodUnits", "")
		cboTempScale.Text = GetSetting(My.Application.Info.Title, "Defaults", "TempScale", "")
		cboTimeZone.Text = GetSetting(My.Application.Info.Title, "Defaults", "TimeZone", "")
		txtUProbeHt.Text = GetSetting(My.Application.Info.Title, "Defaults", "UpperProbeHt", "")
		txtCProbeHt.Text = GetSetting(My.Application.Info.Title, "Defaults", "CenterProbeHt", "")
		txtLProbeHt.Text = GetSetting(My.Application.Info.Title, "Defaults", "LowerProbeHt", "")
		' The two options are stored as Boolean text and read back with CBool. If the stored text
		' cannot be converted, the assignment is skipped under Resume Next. With nothing stored,
		' WindSun starts checked and SunWind unchecked.
		OptSunWind.Checked = CBool(GetSetting(My.Application.Info.Title, "Defaults", "SunWind", "False"))
		OptWindSun.Checked = CBool(GetSetting(My.Application.Info.Title, "Defaults", "WindSun", "True"))
		txtObserver.Text = GetSetting(My.Application.Info.Title, "Defaults", "Observer", "")
	End Sub
	
	
    ''' <summary>
    ''' Validation runs first; if it finds any problem, the list is shown and the dialog stays open
    ''' with nothing saved.
    ''' </summary>
    Private Sub OKButton_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
		Dim Errors As String
		
		On Error Resume Next
		
		Errors = ""
		' ChkDefaults fills Errors through its ByRef parameter, and an empty string means every
		' check passed.
		ChkDefaults(Errors)
		If Errors <> "" Then
			MsgBox(Errors)
			Exit Sub
		End If
		
		SaveDefaults()
		
		' The caller tells OK from Cancel by this Tag. Close on a modal form keeps the instance, so the fields and
		' Tag can still be read after it returns.
		Me.Tag = "Okay"
		Me.Close()
		' The position is saved under a section named after the form, and only in Normal window
		' state. A negative Top or Left is skipped so an off-screen coordinate is never stored,
		' but height and width are always written in this state.
		If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            If Me.Top < 0 Then
                'save only good values
            Else
                SaveSetting(My.Application.Info.Title, Me.Name, "Top", Me.Top.ToString)
            End If
            If Me.Left < 0 Then
                'save only good values
            Else
                SaveSetting(My.Application.Info.Title, Me.Name, "Left", Me.Left.ToString)
            End If
            SaveSetting(My.Application.Info.Title, Me.Name, "Height", Me.Height.ToString)
            SaveSetting(My.Application.Info.Title, Me.Name, "Width", Me.Width.ToString)
        End If
    End Sub
	
    Private Sub txtClass_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtClass.Enter
		txtClass.SelectionStart = 0
		txtClass.SelectionLength = Len(txtClass.Text)
	End Sub
	
    ''' <summary>
    ''' Accepts only digits 0 to 3 (codes 48 to 51), space, backspace and NUL, and Return moves on
    ''' as a Tab. Everything else beeps and is swallowed.
    ''' </summary>
    Private Sub txtClass_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtClass.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		
		Select Case KeyAscii
			Case 0, 8 'ignore "DEL", "Back"
			Case 48 To 51 '0,1,2,3
			Case 32 'SPACEBAR
			Case 13 'RETURN
				System.Windows.Forms.SendKeys.Send("{tab}")
				KeyAscii = 0
			Case Else
				Beep()
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
    Private Sub txtInstCode_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtInstCode.Enter
		txtInstCode.SelectionStart = 0
		txtInstCode.SelectionLength = Len(txtInstCode.Text)
	End Sub
	
    Private Sub txtInstSerial_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtInstSerial.Enter
		txtInstSerial.SelectionStart = 0
		txtInstSerial.SelectionLength = Len(txtInstSerial.Text)
	End Sub
	
    Private Sub txtInstSerial_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtInstSerial.KeyPress
		CheckKeyPress(eventArgs, 10)
	End Sub
	
    Private Sub txtLProbeHt_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtLProbeHt.Enter
		txtLProbeHt.SelectionStart = 0
		txtLProbeHt.SelectionLength = Len(txtLProbeHt.Text)
	End Sub
	
    Private Sub txtLProbeHt_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtLProbeHt.KeyPress
		CheckKeyPress(eventArgs, 9)
	End Sub
	
    Private Sub txtObserver_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtObserver.KeyPress
		CheckKeyPress(eventArgs, 3)
	End Sub
	
    Private Sub txtOrder_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtOrder.Enter
		txtOrder.SelectionStart = 0
		txtOrder.SelectionLength = Len(txtOrder.Text)
	End Sub
	
    ''' <summary>
    ''' Same filter as txtClass: digits 0 to 3, space and Return-as-Tab.
    ''' </summary>
    Private Sub txtOrder_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtOrder.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		
		Select Case KeyAscii
			Case 0, 8 'ignore "DEL", "Back"
			Case 48 To 51 '0,1,2,3
			Case 32 'SPACEBAR
			Case 13 'RETURN
				System.Windows.Forms.SendKeys.Send("{tab}")
				KeyAscii = 0
			Case Else
				Beep()
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
    ''' <summary>
    ''' Warns but does not block, and the value stays in the field. Only the exact text "3" triggers
    ''' it, so "3 " with a trailing space does not.
    ''' </summary>
    Private Sub txtOrder_Leave(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtOrder.Leave
		If txtOrder.Text = "3" Then
			MsgBox("*** Warning! ***" & vbCrLf & "NGS does not accept third order work!", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
		End If
	End Sub
	
    Private Sub txtRod1Code_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtRod1Code.Enter
		txtRod1Code.SelectionStart = 0
		txtRod1Code.SelectionLength = Len(txtRod1Code.Text)
	End Sub
	
    Private Sub txtRod1Code_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRod1Code.KeyPress
		CheckKeyPress(eventArgs, 1)
	End Sub
	
    Private Sub txtRod1Const_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtRod1Const.Enter
		txtRod1Const.SelectionStart = 0
		txtRod1Const.SelectionLength = Len(txtRod1Const.Text)
	End Sub
	
    Private Sub txtRod1Const_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRod1Const.KeyPress
		CheckKeyPress(eventArgs, 2)
	End Sub
	
    Private Sub txtRod1Serial_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtRod1Serial.Enter
		txtRod1Serial.SelectionStart = 0
		txtRod1Serial.SelectionLength = Len(txtRod1Serial.Text)
	End Sub
	
    Private Sub txtRod1Serial_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRod1Serial.KeyPress
		CheckKeyPress(eventArgs, 3)
	End Sub
	
    Private Sub txtRod2Code_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtRod2Code.Enter
		txtRod2Code.SelectionStart = 0
		txtRod2Code.SelectionLength = Len(txtRod2Code.Text)
	End Sub
	
    Private Sub txtRod2Code_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRod2Code.KeyPress
		CheckKeyPress(eventArgs, 1)
	End Sub
	
    Private Sub txtRod2Const_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtRod2Const.Enter
		txtRod2Const.SelectionStart = 0
		txtRod2Const.SelectionLength = Len(txtRod2Const.Text)
	End Sub
	
    Private Sub txtRod2Serial_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtRod2Serial.Enter
		txtRod2Serial.SelectionStart = 0
		txtRod2Serial.SelectionLength = Len(txtRod2Serial.Text)
	End Sub
	
    Private Sub txtStadiaF_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtStadiaF.Enter
		txtStadiaF.SelectionStart = 0
		txtStadiaF.SelectionLength = Len(txtStadiaF.Text)
	End Sub
	
    Private Sub txtStadiaF_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStadiaF.KeyPress
		CheckKeyPress(eventArgs, 1)
	End Sub
	
    Private Sub txtUProbeHt_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles txtUProbeHt.Enter
		txtUProbeHt.SelectionStart = 0
		txtUProbeHt.SelectionLength = Len(txtUProbeHt.Text)
	End Sub
		
    ''' <summary>
    ''' Sender is typed Object, so these property accesses are late-bound and resolved at run time.
    ''' This handler is wired only to cboTimeZone.Enter.
    ''' </summary>
    Private Sub cbo_Enter(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cboTimeZone.Enter
		'Select all text in this field
		Sender.selectionstart = 0
		Sender.SelectionLength = Len(Sender.Text)
	End Sub
	
    ''' <summary>
    ''' Builds a list of problems separated by new lines, and an empty result means valid. Codes are
    ''' optional, but when present they must be exactly 3 characters, starting with "2" for the
    ''' instrument and "3" for each rod. For example, "301" passes as a rod code, while "31" and
    ''' "201" both fail.
    ''' </summary>
    Private Sub ChkDefaults(ByRef ErrMsg As String)
		ErrMsg = ""
		If txtInstCode.Text <> "" Then
			If Len(txtInstCode.Text) <> 3 Or VB.Left(txtInstCode.Text, 1) <> "2" Then
				ErrMsg = "Invalid instrument code"
			End If
		End If
        ' Later messages are always prefixed with vbCrLf, so when the instrument code is fine and
        ' a rod code fails, the message starts with a blank line.
        If txtRod1Code.Text <> "" Then
            If Len(txtRod1Code.Text) <> 3 Or VB.Left(txtRod1Code.Text, 1) <> "3" Then
                ErrMsg = ErrMsg & vbCrLf & "Invalid rod 1 code"
            End If
        End If
        If txtRod2Code.Text <> "" Then
            If Len(txtRod2Code.Text) <> 3 Or VB.Left(txtRod2Code.Text, 1) <> "3" Then
                ErrMsg = ErrMsg & vbCrLf & "Invalid rod 2 code"
            End If
        End If
        ' Val reads the leading number and gives 0 for blank or non-numeric text. So a lower
        ' height of "1.2" with a blank upper height fails (1.2 > 0), while both blank passes. The
        ' center height is not compared.
        If Val(txtLProbeHt.Text) > Val(txtUProbeHt.Text) Then
            ErrMsg = ErrMsg & vbCrLf & "Lower probe height higher than upper probe height"
        End If
    End Sub
	
    Private Sub NumKeypress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
		CheckKeyPress(e, 1)
	End Sub

    ''' <summary>
    ''' The upper probe height uses filter rule 2, while the lower height uses rule 9 through its
    ''' own handler.
    ''' </summary>
    Private Sub DotNumKeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUProbeHt.KeyPress
        CheckKeyPress(e, 2)
    End Sub
    ''' <summary>
    ''' Keys typed into the time-zone combo go through rule 4; the Leave and SelectedIndexChanged
    ''' handlers then trim the text to one letter.
    ''' </summary>
    Private Sub LetKeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboTimeZone.KeyPress
        CheckKeyPress(e, 4)
    End Sub

    ''' <summary>
    ''' The rod 2 constant uses the same rule 2 as rod 1, through this separately named handler.
    ''' </summary>
    Private Sub DashDotNumKeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRod2Const.KeyPress
        CheckKeyPress(e, 2)
    End Sub

    ''' <summary>
    ''' Rod 2 serial uses rule 10, as the instrument serial does, whereas rod 1 serial uses rule 3.
    ''' </summary>
    Private Sub Rod2Serial_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRod2Serial.KeyPress
        CheckKeyPress(e, 10)
    End Sub
    ''' <summary>
    ''' Writes the current field texts without validating them, so a caller other than
    ''' OKButton_Click should run ChkDefaults first. Each key mirrors one read in Load, and the two
    ''' option states are stored as the text CStr gives for a Boolean.
    ''' </summary>
    Public Sub SaveDefaults()
        SaveSetting(My.Application.Info.Title, "Defaults", "InstCode", txtInstCode.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "InstSerial", txtInstSerial.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "InstStadiaFactor", txtStadiaF.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "InstStadiaCode", cboStadiaCode.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "ColApp", cboColApp.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "Rod1Code", txtRod1Code.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "Rod1Serial", txtRod1Serial.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "Rod1Const", txtRod1Const.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "Rod2Code", txtRod2Code.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "Rod2Serial", txtRod2Serial.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "Rod2Const", txtRod2Const.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "RodUnits", cboUnits.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "TempScale", cboTempScale.Text)
        ' The time zone is saved as whatever text the combo holds, which after the Leave trim is a
        ' single letter.
        SaveSetting(My.Application.Info.Title, "Defaults", "TimeZone", cboTimeZone.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "UpperProbeHt", txtUProbeHt.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "CenterProbeHt", txtCProbeHt.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "LowerProbeHt", txtLProbeHt.Text)
        SaveSetting(My.Application.Info.Title, "Defaults", "SunWind", CStr(OptSunWind.Checked))
        SaveSetting(My.Application.Info.Title, "Defaults", "WindSun", CStr(OptWindSun.Checked))
        SaveSetting(My.Application.Info.Title, "Defaults", "Observer", txtObserver.Text)
    End Sub
End Class
