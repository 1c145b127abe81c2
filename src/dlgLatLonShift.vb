' A modal dialog takes a reference latitude and longitude and a second "photo" pair, and on
' leaving each photo box it fills in the difference as a shift. The caller reads Tag after Close
' to tell OK from Cancel or Escape, then reads the text boxes. Load restores the saved window
' position and FormClosing stores it. KeyDown adds Escape, F1 help, and Ctrl+C, V and X handling
' for text-holding controls.
Imports VB = Microsoft.VisualBasic
Friend Class dlgLatLonShift
	Inherits System.Windows.Forms.Form
	
	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		' An empty Tag is the cancel signal; Escape in KeyDown sets the same value.
		Me.Tag = ""
		Me.Close()
	End Sub
	
	''' <summary>
	''' Runs each time the dialog ends, since the OK, Cancel and Escape paths close it, so the
	''' position is saved then.
	''' </summary>
	Private Sub dlgLatLonShift_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Call modFormUtil.SaveFormLocationSize(Me)
	End Sub
	
    Private Sub dlgLatLonShift_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim CtrlPressed As Boolean
        Dim ctl_GotFocus As System.Windows.Forms.Control 'get last active control
        ' ActiveControl is read before the Select so the clipboard cases act on the focused
        ' control rather than on the form.
        ctl_GotFocus = Me.ActiveControl
        ' Modifiers must equal Control alone, so Ctrl+Shift+C falls through and is not treated as
        ' a copy.
        If eventArgs.Modifiers = Keys.Control Then
            CtrlPressed = True
        Else
            CtrlPressed = False
        End If
        Select Case eventArgs.KeyCode

            Case Keys.Escape
                Me.Tag = ""
                Me.Close()

            Case Keys.F1
                Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Windesc.chm", HelpNavigator.Topic, "GeoFwdInv.htm")

            Case Keys.C
                If CtrlPressed Then
                    ' Only these control types are handled; for any other control SuppressKeyPress
                    ' stays False and the key keeps its normal behaviour.
                    If (TypeOf ctl_GotFocus Is TextBox) Or (TypeOf ctl_GotFocus Is ComboBox) Or (TypeOf ctl_GotFocus Is ListBox) Then
                        If ctl_GotFocus.Text <> "" Then My.Computer.Clipboard.SetText(ctl_GotFocus.Text)
                        eventArgs.SuppressKeyPress = True
                    End If
                End If

            Case Keys.V
                If CtrlPressed Then
                    If (TypeOf ctl_GotFocus Is TextBox) Or (TypeOf ctl_GotFocus Is ComboBox) Or (TypeOf ctl_GotFocus Is ListBox) Then
                        ' Paste replaces the control's whole text rather than inserting at the
                        ' caret.
                        ctl_GotFocus.Text = My.Computer.Clipboard.GetText
                        eventArgs.SuppressKeyPress = True
                    End If
                End If

            Case Keys.X
                If CtrlPressed Then
                    If (TypeOf ctl_GotFocus Is TextBox) Or (TypeOf ctl_GotFocus Is ComboBox) Or (TypeOf ctl_GotFocus Is ListBox) Then
                        If ctl_GotFocus.Text <> "" Then My.Computer.Clipboard.SetText(ctl_GotFocus.Text)
                        ' Cut copies first, then clears the entire text, not just a selection.
                        ctl_GotFocus.Text = ""
                        eventArgs.SuppressKeyPress = True
                    End If
                End If

        End Select
    End Sub
	
	Private Sub dlgLatLonShift_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Call modWriteDesc.CheckKeyPress(eventArgs, 2)
	End Sub
	
	Private Sub dlgLatLonShift_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Call modFormUtil.LoadFormLocationSize(Me)
	End Sub
	
	Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
		' The caller reads Tag to tell OK ("Okay") from cancel (""). Close on a modal form only
		' hides it, so the text boxes stay readable afterwards.
		Me.Tag = "Okay"
		Me.Close()
	End Sub
	
    Private Sub txtPhotoLat_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPhotoLat.Leave
        Dim ShiftLat As Single
        Dim LatRad As Double
        Dim PhotoLatRad As Double
        ' Both boxes must hold text; if one is blank nothing is recomputed and the previous shift
        ' value stays.
        If Trim(txtLat.Text) <> "" And Trim(txtPhotoLat.Text) <> "" Then
            LatRad = modCalcs.DMSToRad((txtLat.Text))
            PhotoLatRad = modCalcs.DMSToRad((txtPhotoLat.Text))
            ' The difference is photo minus reference, so a photo latitude north of the reference
            ' gives a positive shift.
            ShiftLat = CSng(modCalcs.RadToSec(PhotoLatRad - LatRad))
            ' Any shift whose magnitude exceeds 3 is refused and the old shift text is left as it
            ' was. For example, 2.456 is shown as "2.46", while -3.2 raises the message.
            If System.Math.Abs(ShiftLat) > 3 Then
                MsgBox("Invalid shift!" & vbCrLf & "Check entry.")
            Else
                txtShiftLat.Text = ShiftLat.ToString("######0.00")
            End If
        End If
    End Sub

    Private Sub txtPhotoLon_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPhotoLon.Leave
        Dim ShiftLon As Single
        Dim LonRad As Double
        Dim PhotoLonRad As Double

        ' Longitude follows the same steps as latitude, with the same limit of 3 and the same
        ' format.
        If Trim(txtLon.Text) <> "" And Trim(txtPhotoLon.Text) <> "" Then
            LonRad = modCalcs.DMSToRad((txtLon.Text))
            PhotoLonRad = modCalcs.DMSToRad((txtPhotoLon.Text))
            ShiftLon = CSng(modCalcs.RadToSec(PhotoLonRad - LonRad))
            If System.Math.Abs(ShiftLon) > 3 Then
                MsgBox("Invalid shift!" & vbCrLf & "Check entry.")
            Else
                txtShiftLon.Text = ShiftLon.ToString("######0.00")
            End If
        End If

    End Sub
	
End Class
