Imports System.Drawing.Imaging
Imports System.IO
Imports wrd = Microsoft.Office.Interop.Word

''' <summary>
''' Collects a problem report from the user and uploads it, along with any attached files, to an FTP
''' location under a Trouble folder. The user enters a name, an email and a description, and can
''' attach files with a file picker or by capturing every screen to PNG. The description can be run
''' through Word's spell checker. Attached paths build up in txtFiles as entries that each end with
''' vbLf. On OK the handler checks connectivity and uploads each listed file, then writes
''' trouble.txt with user, version, system, form and last-error details, uploads it and deletes the
''' local copy. Name and email are kept with SaveSetting and reloaded on Load, and failures end at
''' one shared label that records the error through SaveErrorInfo.
''' </summary>
Public Class DlgTrouble
#Region " Send Trouble Report "
    ''' <summary>
    ''' Files are sent first and the report last, and every non-empty ErrMsg jumps to the error
    ''' label, so the report goes out only when all file uploads succeeded. DialogResult is set to
    ''' OK before any work, so it stays OK even when sending fails.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = DialogResult.OK
        Dim arFiles() As String
        Dim ErrMsg As String = ""
        Dim ndxFile As Integer
        Dim strFName As String = ""
        Dim strEmail As String = txtEmail.Text
        Dim strFormsLoaded As String = GetFormsLoaded()
        Dim strFormsVisible As String = GetFormsVisible()
        Dim strLastError As String = ""
        Dim strSubmitterName As String = txtSubmitterName.Text
        Dim strResponse As String = ""
        Dim dblTimer As Double
        Dim strProbDesc As String = ""

        ' Starting with an empty array makes UBound return -1 when no files are listed, which
        ' skips the whole upload block.
        arFiles = New String() {}

        On Error GoTo Err_OKButtonclick

        ' A failed probe of a public site is treated as offline; the jump carries no runtime
        ' error, so the message box shows only ErrMsg.
        If Not (IsWebConnected("https://www.google.com")) Then
            'Not able to continue in Offline Mode
            ErrMsg = "Unable to connect to NGS!"
            GoTo Err_OKButtonclick
        End If

        'Process report items
        strFormsLoaded = Replace(strFormsLoaded, vbCrLf, " ")
        ' Line breaks are flattened so each form list takes a single line of the report.
        strFormsVisible = Replace(strFormsVisible, vbCrLf, " ")

        'Collect the system info
        frmAbout.cmdSysInfo_Click(Nothing, EventArgs.Empty)
        'Collect the other info from the user
        strSubmitterName = txtSubmitterName.Text
        ' Saved so dlgTrouble_Load can prefill the name next time.
        SaveSetting(My.Application.Info.Title, "Settings", "SubmitterName", txtSubmitterName.Text)

        strEmail = txtEmail.Text
        ' The placeholder address is not saved, so an empty entry leaves the previously stored
        ' email in place.
        If strEmail = "" Then
            strEmail = "default.user@mail.example"
        Else
            SaveSetting(My.Application.Info.Title, "Settings", "Email", txtEmail.Text)
        End If

        If Not (txtFiles.Text = "") Then
            'Parse txtFiles.Text into the array
            arFiles = Split(txtFiles.Text, vbLf)
        End If
        Dim strSFTPDir As String
        If UBound(arFiles) > -1 Then

            SB.Items(0).Text = "Sending files..."

            'Sending the files first, skipping the nulls
            For ndxFile = LBound(arFiles) To UBound(arFiles)
                If Not (arFiles(ndxFile) = "") Then
                    'Change to the directory where the file is located
                    My.Computer.FileSystem.CurrentDirectory = Path.GetDirectoryName(arFiles(ndxFile)) & "\"
                    strFName = Path.GetFileName(arFiles(ndxFile))
                    Cursor.Current = Cursors.WaitCursor
                    Application.DoEvents()
                    'Upload the file as Trouble/MMDD-HHMMSS-FileName
                    strSFTPDir = BaseFtp & "/Trouble/" & Format(Now, "MMdd-HHmmss") & "-" & strFName
                    FtpUpldFile("reporter@uploads.example", "<FTP_PASSWORD>",
                        strSFTPDir, strFName, strResponse, ErrMsg)
                    ' A non-empty ErrMsg after the call counts as a failed upload.
                    If ErrMsg <> "" Then
                        'An error occurred; skip through to exit
                        GoTo Err_OKButtonclick
                    End If

                    Application.DoEvents()
                    ' Timer counts seconds since midnight, so this loop polls for about 0.2
                    ' seconds between uploads.
                    dblTimer = DateAndTime.Timer
                    While DateAndTime.Timer - dblTimer < 0.2
                    End While

                End If
            Next
            SB.Items(0).Text = "Files sent."
        End If
        'When all the files have been sent, then send the report
        If ErrMsg <> "" Then
            'An error occurred; skip through to exit
            GoTo Err_OKButtonclick
        End If

        ' GetSetting with no default returns an empty string for a missing key, so each of these
        ' five lines still appears with a blank value when no error has been stored.
        strLastError = "Last error description: " & GetSetting(My.Application.Info.Title, "ErrorInfo", "LastErrDesc") & vbCrLf
        strLastError = strLastError & "Last error message: " & GetSetting(My.Application.Info.Title, "ErrorInfo", "LastErrMsg") & vbCrLf
        strLastError = strLastError & "Last error date: " & GetSetting(My.Application.Info.Title, "ErrorInfo", "LastErrDt") & vbCrLf
        strLastError = strLastError & "Last error form: " & GetSetting(My.Application.Info.Title, "ErrorInfo", "LastErrForm") & vbCrLf
        strLastError = strLastError & "Last error procedure: " & GetSetting(My.Application.Info.Title, "ErrorInfo", "LastErrProc") & vbCrLf

        SB.Items(0).Text = "Sending trouble report..."
        'Put the info in form Name, email, program, version, build, & revision
        'Then program description
        strFName = "trouble.txt"
        ' The version is Major, then Minor padded to two digits, then gblRevision; Major 3, Minor
        ' 4 and gblRevision "7" give "3.04.7".
        strProbDesc = "Name: " & strSubmitterName & vbNewLine &
                    "Email: " & strEmail & vbNewLine &
                    "Program: " & My.Application.Info.Title & vbNewLine &
                    "Version: " & My.Application.Info.Version.Major.ToString("#0") & "." & My.Application.Info.Version.Minor.ToString("00") & "." & gblRevision & vbNewLine &
                    "Build: " & My.Application.Info.Version.Build.ToString() & vbNewLine &
                    "Revision: " & My.Application.Info.Version.Revision.ToString() & vbNewLine &
                    frmAbout.strSysInfo & vbNewLine &
                    "Forms loaded: " & strFormsLoaded & vbNewLine &
                    "Forms visible: " & strFormsVisible & vbNewLine &
                    strLastError & vbNewLine &
                    "Description of problem: " & txtProblem.Text & vbNewLine & vbNewLine &
                    "Files included: " & vbNewLine & txtFiles.Text
        STF(strFName, strProbDesc, ErrMsg)
        ' Same 0.2-second polling pause before the report upload.
        dblTimer = DateAndTime.Timer
        While DateAndTime.Timer - dblTimer < 0.2
        End While

        'Upload the trouble report
        FtpUpldFile("reporter@uploads.example", "<FTP_PASSWORD>",
                    BaseFtp & "/Trouble/" & Format(Now, "MMdd-HHmmss") & "-" & strFName, strFName, strResponse, ErrMsg)
        If ErrMsg <> "" Then
            'An error occurred; skip through to exit
            GoTo Err_OKButtonclick
        End If
        ' The relative name resolves against the current directory, which the file loop may have
        ' changed.
        If My.Computer.FileSystem.FileExists(strFName) Then
            Kill(strFName)
        End If
        Cursor.Current = Cursors.Default
        SB.Items(0).Text = "Trouble report sent."
        MsgBox("Trouble report sent.")
        'Clear the form
        Call ClearAform(Me, False, True)

        frmMain.Show()
        Me.Close()

        Exit Sub

' Runtime errors and the explicit jumps both land here. FileClose with no arguments closes every
' file opened through the VB file functions, and Err.Description is empty after an explicit jump.
Err_OKButtonclick:
        FileClose()
        SB.Items(0).Text = "Problem sending report!"
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation)
        'Save description of error
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "OK_Button_Click")
    End Sub

    ''' <summary>
    ''' Only the text boxes are cleared; the stored name and email stay, so Load restores them next
    ''' time.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        txtEmail.Text = ""
        txtFiles.Text = ""
        txtProblem.Text = ""
        txtSubmitterName.Text = ""
        frmMain.Show()
        Me.Close()
    End Sub

    Private Sub cmdProbFiles_Click(sender As Object, e As EventArgs) Handles cmdProbFiles.Click
        Dim strLastFolder As String
        ' Falls back to the current directory when no LastFolder has been stored.
        strLastFolder = GetSetting(My.Application.Info.Title, "Settings", "LastFolder", My.Computer.FileSystem.CurrentDirectory)
        On Error GoTo DialogError

        With OFD1
            .InitialDirectory = strLastFolder
            .Multiselect = True
            .Title = "Select Files"
            If (.ShowDialog() = System.Windows.Forms.DialogResult.Cancel) Then
                Exit Sub
            End If
        End With

        If OFD1.FileNames Is Nothing Then
            Exit Sub
        End If

        Dim strFileNames As String()

        strFileNames = OFD1.FileNames
        ' Only the first selected file's folder is remembered for the next dialog.
        strLastFolder = Path.GetDirectoryName(strFileNames(0)) & "\"
        SaveSetting(My.Application.Info.Title, "Settings", "LastFolder", strLastFolder)
        ' Appends rather than replaces, so picks from several folders add up; each path ends with
        ' vbLf to match the Split in the OK handler.
        txtFiles.Text = txtFiles.Text & Join(OFD1.FileNames, vbLf) & vbLf

        Exit Sub
DialogError:
        SaveErrorInfo(Err.Description, "", Me.Name, "cmdProbFiles_Click")
    End Sub

    ''' <summary>
    ''' Prefills name and email from settings saved by earlier successful submissions.
    ''' </summary>
    Private Sub dlgTrouble_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtEmail.Text = GetSetting(My.Application.Info.Title, "Settings", "Email", "")
        txtSubmitterName.Text = GetSetting(My.Application.Info.Title, "Settings", "SubmitterName", "")
    End Sub

    Private Sub txtSubmitterName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSubmitterName.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            ' Enter is turned into Tab and the key press is suppressed, so the box never receives
            ' the Enter itself.
            SendKeys.Send("{tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub txtEmail_KeyDown(sender As Object, e As KeyEventArgs) Handles txtEmail.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Same effect as the name box, moving to the next tab stop without simulated
            ' keystrokes.
            SelectNextControl(txtEmail, True, True, True, True)
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Uses Word automation on a hidden document. CheckSpelling shows Word's own dialog, and the
    ''' corrected text is read back afterwards. With On Error Resume Next, a failing step is skipped
    ''' and execution goes on to the next line.
    ''' </summary>
    Private Sub btnChkSpell_Click(sender As Object, e As EventArgs) Handles btnChkSpell.Click
        On Error Resume Next
        If txtProblem.Text.Length > 0 Then
            Dim wrdApp As New wrd.Application()
            wrdApp.Visible = False
            Dim wrdDocs As wrd.Documents = wrdApp.Documents
            Dim wrdDoc As wrd.Document = wrdDocs.Add()
            Dim rng As wrd.Range = wrdDoc.Range
            rng.Text = txtProblem.Text
            wrdDoc.Activate()
            wrdDoc.CheckSpelling()
            Dim ch() As Char = {Chr(13), Chr(10)}
            ' A Word range ends with a paragraph mark, so CR and LF are trimmed from both ends
            ' before the text is written back.
            txtProblem.Text = wrdDoc.Range().Text.Trim(ch)
            wrdDoc.Close(SaveChanges:=False)
            wrdApp.Quit()
        End If
    End Sub

    ''' <summary>
    ''' Captures each connected screen to gblAppDataFolder as Screenshot0.png, Screenshot1.png and
    ''' so on, deleting any earlier file of the same name, and adds each path to txtFiles.
    ''' </summary>
    Private Sub btnScreenShot_Click(sender As Object, e As EventArgs) Handles btnScreenShot.Click
        Dim SaveFileDialog1 As New SaveFileDialog()
        Dim fileName As String = ""
        Dim bmp As Bitmap = Nothing
        Dim g As Graphics = Nothing

        On Error GoTo Err_ScreenShot
        For i = 0 To Screen.AllScreens.Length - 1

            fileName = gblAppDataFolder & "Screenshot" & i.ToString() & ".png"

            If File.Exists(fileName) Then
                Kill(fileName)
            End If

            'Get the screen's resolution
            Dim ssSize = Screen.AllScreens(i).Bounds

            'Create a bitmap to hold the screenshot
            bmp = New Bitmap(ssSize.Width, ssSize.Height)

            'Create the Graphics object to perform the screen capture
            g = Graphics.FromImage(bmp)
            'Smooth graphics is nice.
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            ' Bounds are in desktop coordinates; a second monitor at Left 1920 with size 1280x1024
            ' gives a 1280x1024 bitmap copied from (1920,0) to its origin.
            g.CopyFromScreen(ssSize.Left, ssSize.Top, 0, 0, ssSize.Size)
            ' Saved through a stream: GDI+ opens a file name itself, without the path mapping.
            Using stmShot As New FileStream(fileName, FileMode.Create)
                bmp.Save(stmShot, ImageFormat.Png)
            End Using
            txtFiles.Text = txtFiles.Text & fileName & vbLf
            g.Dispose()
            bmp.Dispose()
        Next
        SaveFileDialog1.Dispose()
        Exit Sub
Err_ScreenShot:
        ' Objects from the failing iteration are disposed here; earlier iterations already
        ' disposed their own.
        If g IsNot Nothing Then g.Dispose()
        If bmp IsNot Nothing Then bmp.Dispose()
        SaveFileDialog1.Dispose()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary>
    ''' Esc cancels, F1 opens a help file chosen by application title, and Ctrl+C/V/X act on the
    ''' whole text of the active box rather than its selection.
    ''' </summary>
    Private Sub dlgTrouble_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        On Error Resume Next
        Dim ctrlKey As Boolean
        Dim activecontrol As System.Windows.Forms.Control
        activecontrol = Me.ActiveControl

        ' Only Ctrl with no other modifier counts; Ctrl+Shift+C leaves ctrlKey False.
        If e.Modifiers = Keys.Control Then
            ctrlKey = True
        Else
            ctrlKey = False
        End If

        Select Case e.KeyCode
            Case Keys.Escape
                Call Cancel_Button_Click(Cancel_Button, New System.EventArgs())
                e.Handled = True
            Case Keys.F1
                ' Titles not listed open no help, but F1 is still marked handled.
                Select Case My.Application.Info.Title
                    Case "Calibrate"
                        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Calibrate.chm", HelpNavigator.Topic, "ReportingProblems.html")
                    Case "DSWorld"
                        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Dsworld.chm")
                    Case "Melvolio"
                        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm")
                    Case "WinDesc"
                        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Windesc.chm")
                End Select
                e.Handled = True
            Case Keys.C
                If ctrlKey Then
                    If TypeOf activecontrol Is TextBox Or TypeOf activecontrol Is ComboBox Or TypeOf activecontrol Is ListBox Then
                        My.Computer.Clipboard.SetText(activecontrol.Text)
                        e.SuppressKeyPress = True
                    End If
                End If
            Case Keys.V
                If ctrlKey Then
                    If TypeOf activecontrol Is TextBox Or TypeOf activecontrol Is ComboBox Or TypeOf activecontrol Is ListBox Then
                        ' Paste replaces the control's entire text with the clipboard text.
                        activecontrol.Text = My.Computer.Clipboard.GetText()
                        e.SuppressKeyPress = True
                    End If
                End If
            Case Keys.X
                If ctrlKey Then
                    If TypeOf activecontrol Is TextBox Or TypeOf activecontrol Is ComboBox Or TypeOf activecontrol Is ListBox Then
                        My.Computer.Clipboard.SetText(activecontrol.Text)
                        activecontrol.Text = ""
                        e.SuppressKeyPress = True
                    End If
                End If
        End Select
    End Sub

#End Region

End Class
