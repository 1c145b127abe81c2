' A modal dialog that collects a starting elevation plus starting and ending bench mark numbers.
' Key handlers let only digits through (and a period for the elevation), and turn Enter into Tab
' so focus moves on. Leaving the starting mark fills the elevation from the shared DesEl array. OK
' checks the three fields and sets Tag to "Okay", while Cancel and Escape clear Tag. The caller
' reads Tag after the dialog closes to tell accept from cancel.
Option Strict Off
Option Explicit On
Friend Class frmAbstract
	Inherits System.Windows.Forms.Form
	
	Private Sub cboEndMk_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cboEndMk.KeyPress
		' A rejected key is set to 0, written back as Chr(0) and marked Handled, so the control
		' never sees it.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		Select Case KeyAscii
			Case 0, 8    'null, backspace
			Case System.Windows.Forms.Keys.Return     'enter
				' Enter is swallowed and replaced by a Tab, which moves focus to the next control
				' and fires its Leave handler.
				SendKeys.Send("{tab}")
				KeyAscii = 0                 'null
			Case 48 To 57 'numbers 0 through 9
			Case Else
				Beep()
				KeyAscii = 0                 'null
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
		
	End Sub
	
	Private Sub cboLevLineNumber_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cboLevLineNumber.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Any runtime error is logged through SaveErrorInfo and also shown to the user, so the
		' handler never raises past the event.
		On Error GoTo DataErr
		
		Select Case KeyAscii
			'Select either 0, 8-backspace, 13-enter, 48-57 numbers (0-9).
			'Set other accepted characters where appropriate.
			Case 0, 8    'null, backspace
			Case System.Windows.Forms.Keys.Return     'enter
				SendKeys.Send("{tab}")
				KeyAscii = 0                 'null
				
			Case 48 To 57 'numbers 0 through 9
			Case Else
				Beep()
				KeyAscii = 0                 'null
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
		
		Exit Sub
		
DataErr: 
		SaveErrorInfo(Err.Description, "", Me.Name, "cboLevLineNumber.KeyPress")
		MsgBox(Err.Description, MsgBoxStyle.Exclamation)
	End Sub
	
	Private Sub cboStartMk_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cboStartMk.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		On Error GoTo DataErr
		
		Select Case KeyAscii
			'Select either 0, 8-backspace, 13-enter, 48-57 numbers (0-9).
			'Set other accepted characters where appropriate.
			Case 0, 8    'null, backspace
			Case System.Windows.Forms.Keys.Return     'enter
				SendKeys.Send("{tab}")
				KeyAscii = 0                 'null
				
			Case 48 To 57 'numbers 0 through 9
			Case Else
				Beep()
				KeyAscii = 0                 'null
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
		
		Exit Sub
		
DataErr: 
		SaveErrorInfo(Err.Description, "", Me.Name, "cboStartMk.KeyPress")
		MsgBox(Err.Description, MsgBoxStyle.Exclamation)
	End Sub
	
	Private Sub cboStartMk_Leave(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cboStartMk.Leave
		Dim i As Short
		
		On Error GoTo DataErr
		
		' Val reads the leading number of the first four characters, so "12 North" gives 12 and
		' empty text gives 0. That value indexes DesEl. A value above UBound leaves the elevation
		' unchanged, and an overflow of the Short goes to DataErr.
		i = Val(Strings.Left(cboStartMk.Text, 4))
		If i <= UBound(DesEl) Then
			txtStartEl.Text = DesEl(i)
		End If
		
		Exit Sub
		
DataErr: 
		SaveErrorInfo(Err.Description, "", Me.Name, "cboStartMk.Leave")
		MsgBox(Err.Description, MsgBoxStyle.Exclamation)
	End Sub
	
	Private Sub cmdCancel_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		' An empty Tag marks the dialog as cancelled for the caller.
		Me.Tag = ""
		Me.Close()
	End Sub
	
	Private Sub cmdOkay_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cmdOkay.Click
		' The fields are checked in a fixed order, and only the first empty one is reported before
		' returning with the form still open.
		If Trim(txtStartEl.Text) = "" Then
			MsgBox("Starting elevation required!")
			Exit Sub
		End If
		If Trim(cboStartMk.Text) = "" Then
			MsgBox("Starting bench mark number required!")
			Exit Sub
		End If
		If Trim(cboEndMk.Text) = "" Then
			MsgBox("Ending bench mark number required!")
			Exit Sub
		End If
		
		Me.Tag = "Okay"
		' Close on a modal form only hides it, so the caller can still read the entered fields.
		Me.Close()
		
	End Sub
	
	Private Sub frmAbstract_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then 'Esc key
			Me.Tag = ""
			Me.Close()
		ElseIf e.KeyCode = System.Windows.Forms.Keys.F1 Then 
			' The help file is looked up next to the application executable, opened at the
			' Abstracts topic.
			System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", System.Windows.Forms.HelpNavigator.Topic, "Abstracts.htm")
		End If
	End Sub
	
	Private Sub txtStartEl_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStartEl.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		Select Case KeyAscii
			'Select either 0, 8-backspace, 13-enter, 46-period, 48-57 numbers (0-9).
			'Set other accepted characters where appropriate.
			Case 0, 8    'null, backspace
			Case System.Windows.Forms.Keys.Return     'enter
				SendKeys.Send("{tab}")
				KeyAscii = 0                 'null
				
			' The period allows a decimal elevation.
			Case 46 'period
			Case 48 To 57 'numbers 0 through 9
			Case Else
				Beep()
				KeyAscii = 0                 'null
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
End Class
