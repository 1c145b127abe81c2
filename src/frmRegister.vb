''' <summary>
''' Registers the user by taking a name and email, saving them as application settings, writing them
''' to a timestamped text file in the app data folder and uploading that file by FTP. On success it
''' deletes the local file, sets the Registered setting and reports on the main form's status bar;
''' every failure jumps to one handler that restores the cursor and shows the error. The form also
''' closes on Escape, and Ctrl+C, Ctrl+V and Ctrl+X act on the whole text of the active text, combo
''' or list box.
''' </summary>
Public Class frmRegister

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim sMailTo As String = "", snName As String = "", sEmail As String = "", strMsg As String = "", N As Integer
        Dim sWork As Double
        Dim sfn As String = ""

        On Error GoTo ErrHand

        ' Connectivity is checked first, so nothing is saved or written when offline.
        If Not IsWebConnected("https://www.google.com") Then
            strMsg = "Unable to connect to NGS!"
            GoTo ErrHand
        End If

        '### Get user's name and check that it's not blank
        sMailTo = Me.txtSubmitterName.Text
        If sMailTo = "" Then
            MsgBox("Name is blank!")
            Exit Sub
        End If

        SaveSetting(My.Application.Info.Title, "Settings", "SubmitterName", Me.txtSubmitterName.Text)

        '### Get user's email address
        snName = Me.txtEmail.Text

        If InStr(snName, "@") < 2 Or InStrRev(snName, ".") < 4 Then
            MsgBox("Invalid email address")
            Exit Sub
        End If

        SaveSetting(My.Application.Info.Title, "Settings", "Email", Me.txtEmail.Text)
        frmMain.sbStatusBar.Items(0).Text = "Registering..."

        ChDir(gblAppDataFolder)
        ' The name is relative to the folder set just above; at 14:05:09 on 3 March it is
        ' "0303-140509-Registration.txt".
        sfn = Format(Now, "MMdd-HHmmss") & "-Registration.txt"

        N = FreeFile
        FileOpen(N, sfn, OpenMode.Output)
        PrintLine(N, My.Application.Info.Title & "|" & sMailTo & "|" & snName)
        FileClose(N)

        Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        Call FtpUpldFile("uploader@upload.example", "YOUR_FTP_PASSWORD", BaseFtp & "/Register/" + sfn, sfn, sEmail, strMsg)

        ' A nonempty strMsg means the upload failed, so the settings flag is not set and the file
        ' is left in place.
        If strMsg <> "" Then
            GoTo ErrHand
        End If

        System.Windows.Forms.Application.DoEvents()

        sWork = DateAndTime.Timer
        ' Spins for about 0.2 seconds of Timer time.
        Do Until DateAndTime.Timer - sWork >= 0.2
        Loop

        Me.Close()

        '### Remove temp file ###
        Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(sfn)

        SaveSetting(My.Application.Info.Title, "Settings", "Registered", "True")

        Cursor.Current = Cursors.Default
        frmMain.sbStatusBar.Items(0).Text = "You're registered!"
        Exit Sub

ErrHand:
        Cursor.Current = Cursors.Default
        frmMain.sbStatusBar.Items(0).Text = "Error encountered!"
        MsgBox(Err.Description & ControlChars.CrLf & strMsg)
    End Sub

    Private Sub frmRegister_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim ctl As Control, bControlDown As Boolean

        ctl = Me.ActiveControl
        ' Only Ctrl on its own counts, because Ctrl+Shift fails this equality.
        If e.Modifiers = Keys.Control Then bControlDown = True Else bControlDown = False

        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()

            Case Keys.C
                If bControlDown Then
                    If TypeOf ctl Is TextBox Or TypeOf ctl Is ComboBox Or TypeOf ctl Is ListBox Then
                        My.Computer.Clipboard.SetText(ctl.Text)
                        e.SuppressKeyPress = True
                    End If
                End If

            Case Keys.V
                If bControlDown Then
                    If TypeOf ctl Is TextBox Or TypeOf ctl Is ComboBox Or TypeOf ctl Is ListBox Then
                        ' Pasting replaces the whole text rather than inserting at the caret.
                        ctl.Text = My.Computer.Clipboard.GetText
                        e.SuppressKeyPress = True
                    End If
                End If

            Case Keys.X
                If bControlDown Then
                    If TypeOf ctl Is TextBox Or TypeOf ctl Is ComboBox Or TypeOf ctl Is ListBox Then
                        My.Computer.Clipboard.SetText(ctl.Text)
                        ctl.Text = ""
                        e.SuppressKeyPress = True
                    End If
                End If
        End Select
    End Sub

End Class
