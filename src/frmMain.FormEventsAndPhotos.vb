Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents sbStatusBar As System.Windows.Forms.StatusStrip


    Private Sub frmMain_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        ' Date and time are refreshed only when the window is activated, not while it stays
        ' active.
        Me.sbStatusBar.Items(0).Text = "                   "
        Me.sbStatusBar.Items(1).Text = Today.ToString("ddd")
        Me.sbStatusBar.Items(2).Text = Today.ToString("MM/dd/yyyy")
        Me.sbStatusBar.Items(3).Text = Now.ToString("hh:mm tt")

    End Sub
    Public Sub RefreshDescTextForm()
    End Sub
    ''' <summary>
    ''' Shows the photo an editor link points at (get_image.prl or OPUS getimage, PID in Desc.Pid),
    ''' downloaded to the app data folder; a link to a PID's photo list shows all its photos.
    ''' </summary>
    Public Sub ShowPhoto(e As LinkClickedEventArgs, ByRef ErrMsg As String)
        Dim strPhotoFile As String = e.LinkText

        On Error GoTo L0
        ErrMsg = ""
        If InStr(1, e.LinkText, "PROCESSING=list", CompareMethod.Text) > 0 Then
            ViewWPhoto(Desc.Pid, ErrMsg)
        Else
            ' GetIntPhotoFile cuts the file name from the link after "&filename=".
            GetIntPhotoFile(Desc.Pid, e.LinkText, gblAppDataFolder, strPhotoFile, ErrMsg)
            If ErrMsg = "" Then ShowPhotoFile(Desc.Pid & "  " & strPhotoFile, gblAppDataFolder & strPhotoFile)
        End If
        ' The editor does not read ErrMsg back, so it is shown here.
        If ErrMsg <> "" Then MsgBox(ErrMsg)
        Exit Sub
L0:
        ErrMsg = Err.Description
        MsgBox(ErrMsg)
        SaveErrorInfo(Err.Description, e.LinkText, Me.Name, "ShowPhoto")
    End Sub

    ''' <summary>
    ''' Lists the photos of one PID on the web, downloads each to the app data folder and shows it.
    ''' ErrMsg says why none was shown.
    ''' </summary>
    Public Sub ViewWPhoto(strPid As String, ByRef ErrMsg As String)
        Dim arrPids(0) As String
        Dim arrPhotoData() As String = Nothing
        Dim arrItems() As String
        Dim strPhotoFile As String
        Dim i As Integer

        On Error GoTo L0
        ErrMsg = ""
        arrPids(0) = strPid
        GetIntPhotoListForAll(arrPids, arrPhotoData, gblTimeOut, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub
        If arrPhotoData.Length = 0 Then
            ErrMsg = "No photos found for " & strPid
            Exit Sub
        End If

        For i = 0 To UBound(arrPhotoData)
            ' Each entry is "pid||date||filename".
            arrItems = Split(arrPhotoData(i), "||")
            strPhotoFile = arrItems(2)
            GetIntPhotoFile(arrItems(0), "", gblAppDataFolder, strPhotoFile, ErrMsg)
            If ErrMsg <> "" Then Exit Sub
            ShowPhotoFile(arrItems(0) & "  " & arrItems(1) & "  " & strPhotoFile, gblAppDataFolder & strPhotoFile)
        Next
        Exit Sub
L0:
        ErrMsg = Err.Description
    End Sub

    ''' <summary>
    ''' Shows a downloaded photo in a window of its own.
    ''' </summary>
    Private Sub ShowPhotoFile(strTitle As String, strFile As String)
        Dim frmPhoto As New Form With {.Name = "frmPhoto", .Text = strTitle, .ClientSize = New Size(640, 480)}
        Dim picPhoto As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom}

        ' Read through a stream (GDI+ opens a file name itself, without the path mapping) and
        ' copied, so the file is not kept locked.
        Using stmFile As New IO.MemoryStream(IO.File.ReadAllBytes(strFile)), imgFile As Image = Image.FromStream(stmFile)
            picPhoto.Image = New Bitmap(imgFile)
        End Using
        frmPhoto.Controls.Add(picPhoto)
        frmPhoto.Show()
    End Sub
    Public Sub mnuFormatUpdateGoText()
    End Sub
    Public Sub FormatUpdateGo(ByRef ErrMsg As String)
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = e.Cancel
        Dim Unload As CloseReason = e.CloseReason
        Dim frm As Form
        Dim ans As Short

        ' Errors from closing forms, saving the layout or deleting files are skipped, so the
        ' window still closes.
        On Error Resume Next
        Call modFormUtil.CloseAllForms()
        Call modFormUtil.SaveFormLocationSize(Me)
        '--------------Erase *.err------------------------------------
        If errorFilesExist(CurDir()) Then
            ans = MsgBox("Do you wish to delete *.err files in the current directory?", vbYesNo, "File Cleanup")
            If ans = vbYes Then
                ' Kill resolves the pattern against the current directory, the same one CurDir
                ' returned for the check.
                Kill("*.err")
            End If
        End If
        ' The incoming Cancel value is written back unchanged, so this handler never cancels the
        ' close.
        e.Cancel = Cancel
    End Sub

    Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape uses the Exit menu's own handler, so both paths close the same way.
            mnuExit.PerformClick()
        ElseIf e.KeyCode = Keys.N And e.Control Then
            MsgBox(GetUserName)
        ElseIf e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "Welcome.htm")
        End If
    End Sub
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ErrMsg As String = ""
        Dim strFont As String = ""
        Dim intFontSize As Integer
        Dim s As System.Drawing.Font
        Dim response As Short
        Dim strRes As String = ""
        Dim strPleasantry As String = ""
        Dim strUpdates As String = ""
        Dim tod As String = ""
        Dim timeOfDay As String = ""
        Dim cuser As String = ""
        Dim l As Double
        Dim dteNow As Date
        Dim dteLastUpdate As Date

        strFont = GetSetting(My.Application.Info.Title, "Settings", "Font Name", "Courier New")
        ' Val returns 0 for non-numeric text, and a font size of 0 makes New Font throw. A decimal
        ' size is rounded when stored in the Integer.
        intFontSize = Val(GetSetting(My.Application.Info.Title, "Settings", "Font Size", "10"))
        s = New Font(strFont, intFontSize, FontStyle.Regular)
        Me.Font = s

        mruMan = New MRUManager(mnuRecent, My.Application.Info.Title, m_Recent)

        gblRevision = "06"
        Call Main()
        PB.Visible = False
        mnuEdit.Enabled = False
        mnuView.Enabled = False
        mnuTransDigiloop.Enabled = False
        mnuTransDigiloopDSD.Enabled = False
        mnuMelvoLio.Enabled = False
        mnuTransTDS.Enabled = False
        mnuTransZeiss.Enabled = False
        mnuTransRaw.Enabled = False
        mnuHgfToLvl.Enabled = False
        mnuCreate.Enabled = False
        mnuImportLvl.Enabled = False
        mnuPrint.Enabled = False
        mnuPlot.Enabled = False
        mnuCheck.Enabled = False
        mnuSortFile.Enabled = False
        mnuAddDesigToHgz.Enabled = False
        mnuAddPids.Enabled = False
        mnuAddPos.Enabled = False
        mnuChgTZ.Enabled = False
        mnuChangeElev.Enabled = False
        mnuToolsRiverXing.Enabled = False
        mnuViewLevelProj.Enabled = False

        LoadFormLocationSize(Me)
        ' The saved size is restored first so the bar spans the restored client width.
        PB.Width = Me.ClientRectangle.Width

        ' End stops the process at once, so none of the setup below runs when a required file is
        ' missing.
        Call CheckLoadFiles(ErrMsg)
        If ErrMsg <> "" Then
            ErrMsg = "File(s) not found:" & vbCrLf & ErrMsg
            MsgBox(ErrMsg)
            End
        End If

        ' The string setting is converted to Boolean implicitly. "True" and "False" convert, but
        ' other text throws. With no setting, SSN listing is checked.
        mnuBySSN.Checked = GetSetting(My.Application.Info.Title, "Settings", "ListbySSN", True)
        If mnuBySSN.Checked Then
            mnuByDesig.Checked = False
        Else
            mnuByDesig.Checked = True
        End If

        cuser = GetUserName()
        dteNow = Now()
        ' ToShortDateString follows the current culture, and CDate reads it back under the culture
        ' in force at the next load.
        tod = dteNow.ToShortDateString
        ' Timer counts seconds since midnight, so this gives hours. For example, 13:30 is 48600 /
        ' 3600 = 13.5, which is "afternoon".
        l = DateAndTime.Timer / 3600
        If l < 12 Then
            timeOfDay = "morning"
        ElseIf l < 18 Then
            timeOfDay = "afternoon"
        Else
            timeOfDay = "evening"
        End If

        strRes = GetSetting(My.Application.Info.Title, "Settings", "LastUpdate", tod)

        If IsDate(strRes) Then
            dteLastUpdate = CDate(strRes)
        End If
        ' A stored value that is not a date leaves dteLastUpdate at the Date default (1 January 0001),
        ' so the prompt always appears. With no stored value, the default is today's date, so the
        ' first run gives 0 days and no prompt.
        If DateDiff(DateInterval.Day, dteLastUpdate, dteNow) >= 7 Then
            strPleasantry = "Good " & timeOfDay & " " & cuser & "." & vbCrLf
            strUpdates = strPleasantry & "It has been a week or more since you last checked for updates." & vbCrLf & "Would you like to check now?"
            response = MsgBox(strUpdates, vbYesNo, My.Application.Info.Title)
            If response = vbYes Then
                'It is at least a week since you last checked for and completed latest updates.
                mnuUpdateProgram.PerformClick()
            Else
                ' The date is saved here only when the user declines. Choosing Yes saves nothing
                ' in this method.
                strRes = dteNow.ToShortDateString
                'put new update date in registry
                SaveSetting(My.Application.Info.Title, "Settings", "LastUpdate", strRes)
            End If
        End If
        gblTimeOut = 120

        strRes = GetSetting(My.Application.Info.Title, "Settings", "Registered", "")
        ' The prompt repeats at every load until a Registered setting is stored.
        If strRes = "" Then
            response = MsgBox("If you register this product, you will be notified of" & vbCrLf & _
                              "  any important updates and announcements." & vbCrLf & _
                              "Your info will be kept confidential." & vbCrLf & _
                              "Would you Like to register Melvolio?", vbYesNo, "Product Registration")
            If response = vbYes Then
                mnuHelpRegister.PerformClick()
            End If
        End If

    End Sub
End Class
