' A dialog that gathers details of a leveling line and saves some of them as application settings.
' Load restores the window and five saved fields. The first Activated after each showing fills
' fields again from settings and then from the leveling file, keyed on the first character of each
' record. Okay, Cancel and Escape set Tag before closing, and the caller reads Tag to tell
' acceptance from cancellation. KeyPress handlers filter what each field accepts, and
' blnFieldsFilled is cleared when the form is hidden so the next showing reloads.
Option Strict Off
Option Explicit On
Friend Class frmLineInfo
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set on the first Activated of a showing and cleared by VisibleChanged, so switching focus
	''' back to the dialog does not wipe the user's edits.
	''' </summary>
	Private blnFieldsFilled As Boolean
	
	Private Sub cmdCancel_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		' An empty Tag means the entries were not accepted. Nothing is saved. Close, not Hide:
		' the dialog instance is kept either way, and Mono leaves the main window disabled after
		' a hidden dialog.
		Me.Tag = ""
		Me.Close()
	End Sub
	
	Private Sub cmdOkay_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdOkay.Click
		
		' Only the first character of the trimmed text is checked, so an empty part number passes.
		' Exit Sub leaves the dialog open with nothing saved.
		If Microsoft.VisualBasic.Left(Trim(txtPart.Text), 1) = "0" Then
			MsgBox("Error-Part number cannot begin with '0'", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
			Exit Sub
		End If
		' Only these six fields are saved. Part, dates, titles and comments stay on the form for
		' the caller.
		SaveSetting(My.Application.Info.Title, "Settings", "Order", Trim(txtOrder.Text))
		SaveSetting(My.Application.Info.Title, "Settings", "Class", Trim(txtClass.Text))
		SaveSetting(My.Application.Info.Title, "Settings", "State", Trim(txtState.Text))
		SaveSetting(My.Application.Info.Title, "Settings", "COP", Trim(txtChief.Text))
		SaveSetting(My.Application.Info.Title, "Settings", "Running", Trim(txtRunning.Text))
		SaveSetting(My.Application.Info.Title, "Settings", "Accession", Trim(txtAccession.Text))
		' The caller reads Tag to tell Okay from Cancel. Closing a modal dialog keeps the instance,
		' so its fields can still be read.
		Me.Tag = "Okay"
		Me.Close()
		
	End Sub
	
	Private Sub frmLineInfo_Activated(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
		
		Dim datLevelingDate As DateTime
		Dim strFirstChrL As String
		Dim strLevLine As String	'Each leveling line as read from file
		Dim LevelLineDate As String
		Dim dateMin As DateTime
		Dim dateMax As DateTime
		Dim filenum As Short
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		' Activated runs each time the form regains focus. These fields are filled from saved
		' settings, and then from the file, once each time the form is shown.
		If blnFieldsFilled Then Exit Sub
		blnFieldsFilled = True
		txtState.Text = GetSetting(My.Application.Info.Title, "Settings", "State", "  ")
		txtChief.Text = GetSetting(My.Application.Info.Title, "Settings", "COP", "   ")
		txtRunning.Text = GetSetting(My.Application.Info.Title, "Settings", "Running", "2")
		txtAccession.Text = GetSetting(My.Application.Info.Title, "Settings", "Accession", "00000")
		' Any failure while reading jumps to ErrorHandler. Because the flag is already set, the
		' fields are not retried until the form is hidden and shown again.
		On Error GoTo ErrorHandler
		' Both ends start outside any real date, so only B record dates set the range. With no file
		' or no B records, start and end are both today.
		dateMin = Date.MaxValue
		dateMax = Date.MinValue
		filenum = FreeFile()
		' Open leveling file
		If My.Computer.FileSystem.FileExists(ComLvlFile) Then
			FileOpen(filenum, ComLvlFile, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
			' Read every record in file
			Do While Not EOF(filenum)
				strLevLine = LineInput(filenum)
				strFirstChrL = Microsoft.VisualBasic.Left(strLevLine, 1)
				' Check for comments and captures starting date
				Select Case strFirstChrL
					Case "B"	 ' Beginning record of leveling line
						' Columns 57–62 hold the date as yymmdd and are reordered to MM/dd/yy. For
						' example, "240315" becomes "03/15/24" and parses as 15 March. Invariant
						' culture keeps local date settings out of the parse.
						LevelLineDate = Mid(strLevLine, 59, 2) & "/" & Mid(strLevLine, 61, 2) & "/" & Mid(strLevLine, 57, 2)
						If Date.TryParseExact(LevelLineDate, "MM/dd/yy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, datLevelingDate) Then
							If datLevelingDate < dateMin Then dateMin = datLevelingDate
							If datLevelingDate > dateMax Then dateMax = datLevelingDate
						Else
							' A bad date is reported with its whole line, and reading continues.
							' That record does not affect the range.
							MsgBox("Invalid date in .lvl file!" & vbCrLf & strLevLine)
						End If
					Case "C"	' Comment record
						' Only "N" in column 35 means not applied. A blank or short line counts as
						' applied. The last C record in the file decides both blnColApp and the
						' text.
						If Mid(strLevLine, 35, 1) = "N" Then
							blnColApp = False
							txtComment_1.Text = "COLLIMATION CORRECTION NOT APPLIED IN INSTRUMENT"
						Else
							blnColApp = True
							txtComment_1.Text = "COLLIMATION CORRECTION APPLIED IN INSTRUMENT"
						End If
					Case "I"	' Instrument record
						' Don't overwrite because original settings may have more digits
						If Trim(Mid(strLevLine, 7, 8)) <> "" Then
							IntSerial(0) = Mid(strLevLine, 7, 8)
						End If
						If Trim(Mid(strLevLine, 74, 1)) <> "" Then
							txtOrder.Text = Mid(strLevLine, 74, 1)
						End If
						If Trim(Mid(strLevLine, 76, 1)) <> "" Then
							txtClass.Text = Mid(strLevLine, 76, 1)
						End If
					Case "L"	' Line identification record
						' The title is everything from column 3 onward, trimmed. A later L record
						' replaces an earlier one.
						txtLineTitle_1.Text = Trim(Mid(strLevLine, 3))
					Case "P"	' "Part Info" record
						' Columns 4–10 replace the accession number that was just loaded from
						' settings.
						txtAccession.Text = Trim(Mid(strLevLine, 4, 7))
				End Select
			Loop 
			FileClose(filenum)
		End If
		' True only when no B record gave a valid date. A single valid date makes start and end
		' equal.
		If dateMax < dateMin Then
			dateMin = Today
			dateMax = Today
		End If
		
		' The year is written with four digits, and the month and day with two, for example 2024,
		' 03, 15.
		txtStartYear.Text = Format(dateMin, "yyyy")
		txtStartMonth.Text = Format(dateMin, "MM")
		txtStartDay.Text = Format(dateMin, "dd")
		
		txtEndYear.Text = Format(dateMax, "yyyy")
		txtEndMonth.Text = Format(dateMax, "MM")
		txtEndDay.Text = Format(dateMax, "dd")
		
		Exit Sub
		
		
' The message is shown to the user and logged under this form's name. Date fields not yet filled
' keep their previous text.
ErrorHandler: 
		MsgBox(Err.Description)
		SaveErrorInfo(Err.Description, "", Me.Name, "frmLineInfo.Activated")
		
		Exit Sub
	End Sub
	
	Private Sub frmLineInfo_KeyDown(ByVal Sender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		' Escape does the same as Cancel. F1 opens the help file in the program's folder at its
		' welcome topic.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then
			Me.Tag = ""
			Me.Close()
		ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.F1 Then 
			System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", System.Windows.Forms.HelpNavigator.Topic, "welcome.htm")
		End If
	End Sub
	
	Private Sub frmLineInfo_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		' Runs once per instance, before Activated. The saved window position is restored here,
		' and SaveFormLocationSize stores it again when the form closes.
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        LoadFormLocationSize(Me)
		txtAccession.Text = GetSetting(My.Application.Info.Title, "Settings", "Accession", "")
        txtChief.Text = GetSetting(My.Application.Info.Title, "Settings", "COP", "")
        txtClass.Text = GetSetting(My.Application.Info.Title, "Settings", "Class", "")
        txtOrder.Text = GetSetting(My.Application.Info.Title, "Settings", "Order", "")
        txtState.Text = GetSetting(My.Application.Info.Title, "Settings", "State", "")
    End Sub
	
	Private Sub txtAccession_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtAccession.KeyPress
		' Setting KeyAscii to 0 marks the key Handled, which discards it. Enter is turned into a
		' Tab press so focus moves to the next field. This field accepts digits, space, backspace
		' and '.'.
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		Select Case KeyAscii
			Case 13 ' Enter
				System.Windows.Forms.SendKeys.Send("{tab}")
				KeyAscii = 0
			Case 32, 8, 46 ' Space, Backspace, decimal point
			Case 48 To 57 ' Numbers
			Case Else
				Beep()
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	Private Sub txtChief_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtChief.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		' Backspace and space pass unchanged. Lower-case letters are shifted up by 32, for example
		' 'a' (97) becomes 'A' (65), so the field holds only capitals.
		Select Case KeyAscii
			Case 0, 8
			Case 32, 8
			Case 13 ' Carriage Return
				System.Windows.Forms.SendKeys.Send("{tab}")
				KeyAscii = 0
			Case 65 To 90 ' Upper Case Letters
			Case 97 To 122 ' Lower Case Letters
				KeyAscii = KeyAscii - 32
			Case Else
				Beep()
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	Private Sub txtClass_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtClass.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		' Only the digits 0 through 2 are accepted here, besides space, backspace and Enter.
		Select Case KeyAscii
			Case 0, 8
			Case 32, 8
			Case 13 ' Carriage Return
				System.Windows.Forms.SendKeys.Send("{tab}")
				KeyAscii = 0
			Case 48 To 50 ' Digits 0 to 2
			Case Else
				Beep()
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
	Private Sub txtComment_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtComment_1.KeyPress, txtComment_2.KeyPress, txtComment_3.KeyPress, txtComment_4.KeyPress
		' Comment fields, the date fields and the fields below share CheckKeyPress. Its second
		' argument picks the filtering rule, so fields with the same number behave alike.
		CheckKeyPress(e, 3)
	End Sub
	
	Private Sub txtEndDay_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEndDay.KeyPress
		CheckKeyPress(e, 1)
	End Sub
	
	Private Sub txtEndMonth_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEndMonth.KeyPress
		CheckKeyPress(e, 1)
	End Sub
	
	Private Sub txtEndYear_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEndYear.KeyPress
		CheckKeyPress(e, 1)
	End Sub
	
	Private Sub txtLineTitle_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLineTitle_1.KeyPress, txtLineTitle_2.KeyPress, txtLineTitle_3.KeyPress, txtLineTitle_4.KeyPress
		CheckKeyPress(e, 8)
	End Sub
	
	Private Sub txtOrder_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOrder.KeyPress
		Dim KeyAscii As Integer = Asc(e.KeyChar)
		' Only the digits 0 through 3 are accepted for the order, besides space, backspace and
		' Enter.
		Select Case KeyAscii
			Case 0, 8
			Case 32, 8
			Case 13 ' Carriage Return
				System.Windows.Forms.SendKeys.Send("{tab}")
				KeyAscii = 0
			Case 48 To 51
			Case Else
				Beep()
				KeyAscii = 0
		End Select
		e.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then e.Handled = True
	End Sub
	
    Private Sub NumberKeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtPart.KeyPress, txtRunning.KeyPress, txtStartDay.KeyPress, txtStartMonth.KeyPress, txtStartYear.KeyPress
        ' Part, running number and start date fields use the same rule 1 as the end date fields.
        CheckKeyPress(e, 1)
    End Sub
	
	Private Sub txtState_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtState.KeyPress
		CheckKeyPress(e, 4)
	End Sub
	
	Private Sub frmLineInfo_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleCreated
		' Only a normal window is recorded, not a minimized or maximized one. With two monitors
		' the values go under keys ending in "2", so each layout keeps its own position. A
		' negative Top or Left is not stored.
		Select Case Me.WindowState
			Case System.Windows.Forms.FormWindowState.Normal
				With My.Application.Info
					If gblMonitors = 2 Then
						If Me.Top >= 0 Then SaveSetting(.Title, Me.Name, "Top2", CStr(Me.Top))
						If Me.Left >= 0 Then SaveSetting(.Title, Me.Name, "Left2", CStr(Me.Left))
						SaveSetting(.Title, Me.Name, "Height2", CStr(Me.Height))
						SaveSetting(.Title, Me.Name, "Width2", CStr(Me.Width))
					Else
						If Me.Top >= 0 Then SaveSetting(.Title, Me.Name, "Top", CStr(Me.Top))
						If Me.Left >= 0 Then SaveSetting(.Title, Me.Name, "Left", CStr(Me.Left))
						SaveSetting(.Title, Me.Name, "Height", CStr(Me.Height))
						SaveSetting(.Title, Me.Name, "Width", CStr(Me.Width))
					End If
				End With
		End Select
	End Sub
	
	Private Sub frmLineInfo_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
		' Hiding the dialog, which includes closing it modally, re-arms the fill in Activated for
		' the next showing.
		If Not Me.Visible Then blnFieldsFilled = False
	End Sub
	
	Private Sub frmLineInfo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		SaveFormLocationSize(Me)
	End Sub
End Class
