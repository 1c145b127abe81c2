' Edit-menu commands for the main form: each one opens, creates or trims a text file and passes it
' to an editor form by filling its text box and setting its mode, file name and unsaved-changes
' flag before showing it. Handlers that browse for a file read the stored "BbkDirectory" setting
' for the dialogs' start folder and fall back to c:\ when that folder is missing. Errors go
' through On Error to a handler that closes every open file number, shows the message and logs it
' with SaveErrorInfo. OrderText word-wraps a description into an output file the caller has
' already opened.
Imports Microsoft.VisualBasic.FileIO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Wraps DescText into lines shorter than LineWidth, each printed at column LtCol of open file
    ''' F1; a CR forces a break and an LF is dropped. Because DescText is ByRef, the Trim below also
    ''' trims the caller's variable.
    ''' </summary>
    Private Sub OrderText(ByRef DescText As String, ByRef F1 As Short, ByRef LtCol As Short, ByRef LineWidth As Short)
        Dim I As Short
        Dim strNextWord As String
        Dim strThisLine As String
        Dim strThisChar As String

        strNextWord = "" : strThisLine = ""
        If Trim(DescText) <> "" Then
            DescText = Trim(DescText)
            For I = 1 To Len(DescText)
                strThisChar = Mid(DescText, I, 1)
                If strThisChar = vbCr Then
                    strThisLine = strThisLine & " " & strNextWord
                    PrintLine(F1, TAB(LtCol), strThisLine)
                    ' Clearing strThisChar marks the CR as used, so the later tests append nothing
                    ' to the new word.
                    strThisChar = "" : strNextWord = "" : strThisLine = ""
                End If
                ' Dropping the LF of a CRLF pair keeps it out of the next word.
                If strThisChar = vbLf Then
                    strThisChar = ""
                End If
                If strThisChar <> " " Then
                    strNextWord = strNextWord & strThisChar
                Else
                    ' The test counts the joining space and is strict. With LineWidth 10 and "aa
                    ' bbb cccc dd", "aa bbb" (6) is kept, "aa bbb cccc" (11) fails, so "aa bbb" is
                    ' printed and "cccc" starts the next line.
                    If Len(strThisLine & " " & strNextWord) < LineWidth Then
                        strThisLine = LTrim(strThisLine & " " & strNextWord)
                        strNextWord = ""
                    Else
                        PrintLine(F1, TAB(LtCol), strThisLine)
                        ' The word that did not fit becomes the start of the next line.
                        strThisLine = strNextWord : strNextWord = ""
                    End If
                End If
            Next I
            ' The last word is never followed by a space, so it is joined to the current line here
            ' without a width check.
            PrintLine(F1, TAB(LtCol), strThisLine & " " & strNextWord)
        End If
    End Sub
    ''' <summary>
    ''' Builds a new one-record RILoad script: it confirms before overwriting, asks for a record
    ''' type, fills the editor with an empty record of that type, writes the result and reopens it
    ''' for editing.
    ''' </summary>
    Private Sub mnuCreateRIScript_Click(sender As System.Object, _
                                        e As System.EventArgs) Handles mnuCreateRIScript.Click
        Dim RIFile As Short
        Dim msgboxreturn As Short
        On Error GoTo ErrHandler
        If My.Computer.FileSystem.FileExists(RILoadFile) Then
            msgboxreturn = MsgBox("RILoad file exists." & vbCrLf _
                                  & "Overwrite?", MsgBoxStyle.YesNo, "Create RILoad Script")
            If msgboxreturn = vbNo Then
                Exit Sub
            End If
        End If
        dlgRIRecType.ShowDialog()
        ' The dialog leaves Tag empty on cancel.
        If dlgRIRecType.Tag = "" Then Exit Sub

        ' Each template is the record type followed by commas, one per empty field. "TX,,," gives
        ' TX plus three empty fields. A Tag not listed here skips SetUpForm.
        Select Case dlgRIRecType.Tag
            Case "II" : frmRIEdit.SetUpForm("II,,,,,,,")
            Case "RI" : frmRIEdit.SetUpForm("RI,,,,,,")
            Case "RC" : frmRIEdit.SetUpForm("RC,,,,,,,,,,,,,,,,")
            Case "RO" : frmRIEdit.SetUpForm("RO,,,,,,,,,,,,,,,,,,,,")
            Case "TX" : frmRIEdit.SetUpForm("TX,,,")
        End Select
        frmRIEdit.ShowDialog()
        ' The editor returns the finished record in its Tag. An empty Tag or "Canceled" means
        ' nothing is written.
        If frmRIEdit.Tag = "" Or frmRIEdit.Tag = "Canceled" Then Exit Sub
        RIFile = FreeFile()
        FileOpen(RIFile, RILoadFile, OpenMode.Output)
        ' Writes the saved record as a single line.
        PrintLine(RIFile, frmRIEdit.Tag)
        FileClose(RIFile)
        ' Opens the file just written in the editor. mnuEditRILoad_Click skips its file dialog
        ' because RILoadFile now exists.
        mnuEditRILoad.PerformClick()
        Exit Sub

ErrHandler:
        ' FileClose with no arguments closes every FileOpen number, so RIFile is released even
        ' when writing fails partway.
        FileClose()
        MsgBox(Err.Description, , "Create RILoad File")
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuCreateRIScript_Click")
    End Sub

    Private Sub mnuCreateRunList_Click(sender As System.Object, _
                                       e As System.EventArgs) _
    Handles mnuCreateRunList.Click
        Dim strDirectory As String = ""
        Dim strFile As String = ""
        On Error GoTo ErrHandler
        Call CreateListofVariables()     'Initialize variables used in listing
        ' Reads the last working folder from the settings stored under the application title. An
        ' empty or missing folder falls back to c:\.
        strDirectory = GetSetting _
                        (My.Application.Info.Title, _
                         "Settings", _
                         "BbkDirectory", _
                         "")
        If My.Computer.FileSystem.DirectoryExists(strDirectory) Then
            OFD1.InitialDirectory = strDirectory
            SFD1.InitialDirectory = strDirectory
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If
        With OFD1
            .Filter = "lvl, bok, hgz|*.lvl;*.bok;*.hgz"
            .FileName = ""
            .Title = "Open .lvl/.bok/hgz File"
            .DefaultExt = "lvl"
            If .ShowDialog() = DialogResult.Cancel Then Exit Sub
        End With
        '
        ' Else read .lvl file and write running list
        '
        dlgSortOpt.ShowDialog()
        If dlgSortOpt.Tag = "" Then Exit Sub
        ' Only the last three characters choose the .hgz lister. .lvl and .bok files go to
        ' ListSections.
        If Strings.Right(OFD1.FileName, 3) = "hgz" Then
            ListSectionsHgz(OFD1.FileName, ListFile)
        Else
            ' ListSections fills strFile; a non-empty value stops before the list is shown.
            ListSections(OFD1.FileName, ListFile, strFile)
            If strFile <> "" Then Exit Sub
        End If
        ViewFile(ListFile, True, 0, "Running List", "P")
        Exit Sub

ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Create Run List")
        SaveErrorInfo(Err.Description, strFile, Me.Name, "mnuCreateRunList_Click")
    End Sub

    Private Sub mnuCreTrans_Click(sender As System.Object, _
                                  e As System.EventArgs) _
    Handles mnuCreTrans.Click

        frmTrans.ShowDialog()
    End Sub

    Private Sub mnuDel2N_Click(sender As System.Object, _
                               e As System.EventArgs) Handles mnuDel2N.Click
        Dim strFileOut() As String
        Dim ErrMsg As String = ""
        Dim strObsFile As String = "", strMessage As String = ""
        Dim DateToday As Date
        Dim strFirstLine As String
        ReDim strFileOut(0)
        On Error GoTo ErrHandler
        DateToday = Today
        ' Loads the observation file one line per element. If it reports an error in ErrMsg, the
        ' handler returns and the file is left as it was.
        FTA(BbkObsFile, strFileOut, strMessage, ErrMsg, False)   'File to array
        If ErrMsg <> "" Then Exit Sub

        ' The file goes to the recycle bin before its replacement is written, so if STF fails the
        ' old content exists only there.
        FileIO.FileSystem.DeleteFile(BbkObsFile, _
                                          UIOption.OnlyErrorDialogs, _
                                          RecycleOption.SendToRecycleBin)
        ' LSet pads a short header with spaces to 72 characters and Left cuts a longer one, so the
        ' date always starts at column 73 and the line is 80 characters long.
        strFirstLine = LSet(strFileOut(0), 72)
        strFirstLine = Strings.Left(strFirstLine, 72) & Format(DateToday, "yyyyMMdd")

        STF(BbkObsFile, strFirstLine, strMessage)
        If strMessage <> "" Then Exit Sub
        MsgBox("Second through last lines deleted!", , "Delete Second Through Last Lines of HGZ File")
        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & strMessage)
        SaveErrorInfo(Err.Description, strMessage, Me.Name, "mnuDel2N_Click")
    End Sub

    Private Sub mnuEditInstDat_Click(sender As System.Object, _
                                     e As System.EventArgs) Handles mnuEditInstDat.Click

        On Error GoTo ErrHandler
        Dim fileobj As String = ""
        frmBBKEditor.strFileName = SupportFilePath & "inst.dat"
        frmEdit.Text = SupportFilePath & "inst.dat"
        EditHgzFile(SupportFilePath & "inst.dat")

        Exit Sub

ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Edit Inst.dat File")
        SaveErrorInfo(Err.Description, "", Me.Name, "EditInstDat_Click")
    End Sub

    ''' <summary>
    ''' Loads a file as lines, rejoins them with CRLF into the editor and sets line-by-line mode. A
    ''' missing file is ignored without a message.
    ''' </summary>
    Private Sub EditHgzFile(ByRef strFileName As String)
        Dim TextAr(0) As String, strFileType As String = "", ErrMsg As String = ""
        Dim FF As Short

        If My.Computer.FileSystem.FileExists(strFileName) Then
            Call FTA(strFileName, TextAr, strFileType, ErrMsg, False)
            frmEdit.txtEdit.Text = Join(TextAr, vbCrLf)
            With frmEdit
                .ChangesNotSaved = False
                .EditFileMode = "Linebyline"
                .EditFileName = strFileName
            End With
            ' rods.dat gets 108 columns and everything else gets 80.
            If InStr(strFileName, "rods.dat") > 0 Then
                FF = 108                          'Set text box width
            Else
                FF = 80                           'Default
            End If
            ' Form width is (columns + 5) * 8: 680 for 80 columns and 904 for 108. A maximized or
            ' minimized editor keeps its size.
            If (frmEdit.WindowState = FormWindowState.Normal) Then
                frmEdit.Width = (FF + 5) * 8                    'Set text box width
            End If
            frmEdit.Show()
        End If
    End Sub

    Private Sub mnuEditLbyL_Click(sender As System.Object, _
                                  e As System.EventArgs) Handles mnuEditLbyL.Click

        On Error GoTo ErrHandler
        frmBBKEditor.strFileName = BbkObsFile
        frmEdit.intColumns = 80
        frmEdit.Text = BbkObsFile
        EditHgzFile(BbkObsFile)

        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Edit .hgz File")
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuEditLbyL_Click")
    End Sub

    Private Sub mnuEditLvl_Click(sender As System.Object, _
                                 e As System.EventArgs) Handles mnuEditLvl.Click
        Dim strFile As String = ""
        Dim strDirectory As String = ""

        On Error GoTo ErrHandler
        strDirectory = GetSetting _
                        (My.Application.Info.Title, _
                         "Settings", _
                         "BbkDirectory", _
                         "")
        If My.Computer.FileSystem.DirectoryExists(strDirectory) Then
            OFD1.InitialDirectory = strDirectory
            SFD1.InitialDirectory = strDirectory
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If
        With OFD1
            .Filter = "lvl (*.lvl)|*.lvl|bok (*.bok)|*.bok"
            .FileName = ""
            .Title = "Open lvl File"
            .DefaultExt = "lvl"
            If .ShowDialog() = DialogResult.Cancel Then Exit Sub
        End With
        ' Stores the chosen file's full path under "LastDirectory", a different key from the
        ' "BbkDirectory" read above.
        SaveSetting _
            (My.Application.Info.Title, _
             "Settings", _
             "LastDirectory", _
             OFD1.FileName)
        strFile = OFD1.FileName
        frmEdit.intColumns = 90
        frmEdit.ChangesNotSaved = False
        frmEdit.Text = strFile
        ' The editor's Tools menu is enabled for this path before EditLvlFile loads the file.
        frmEdit.mnuTools.Enabled = True
        EditLvlFile(strFile)
        Exit Sub

ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Edit .lvl File")
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuEditLvl_Click")
    End Sub

    Private Sub mnuEditMult_Click(sender As System.Object, _
                                   e As System.EventArgs) Handles mnuEditMult.Click
        Dim FF As Short

        On Error GoTo ErrHandler
        If My.Computer.FileSystem.FileExists(BbkObsFile) Then
            FF = FreeFile()
            FileOpen(FF, BbkObsFile, OpenMode.Input)
            ' LOF gives the byte length, so the whole file is read as one string, not as an array
            ' of lines. The editor opens it in "Edit" mode instead of "Linebyline".
            frmEdit.txtEdit.Text = InputString(FF, LOF(FF))
            FileClose(FF)

            With frmEdit
                .ChangesNotSaved = False
                .EditFileMode = "Edit"
                .EditFileName = BbkObsFile
                .Show()
            End With
        End If

        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuEditMult.Click")
    End Sub

    Private Sub mnuEditRILoad_Click(sender As System.Object, _
                                    e As System.EventArgs) Handles mnuEditRILoad.Click
        Dim strText As String = "", strMessage As String = ""
        Dim strDirectory As String = ""

        On Error GoTo ErrHandler
        ' The user is asked to pick a file only when the current RILoadFile path does not exist.
        ' The choice is saved in RILoadFile, so later calls and mnuCreateRIScript_Click use it.
        If Not My.Computer.FileSystem.FileExists(RILoadFile) Then
            strDirectory = GetSetting _
                            (My.Application.Info.Title, _
                             "Settings", _
                             "BbkDirectory", _
                             "")
            If My.Computer.FileSystem.DirectoryExists(strDirectory) Then
                OFD1.InitialDirectory = strDirectory
            Else
                OFD1.InitialDirectory = "c:\"
            End If
            With OFD1
                .Filter = "txt|*.txt"
                .FileName = ""
                .Title = "Open RILOAD File "
                .DefaultExt = "txt"
                If .ShowDialog() = DialogResult.Cancel Then Exit Sub
            End With
            RILoadFile = OFD1.FileName
        End If
        FTS(RILoadFile, strText, strMessage)
        ' FTS reports failure in strMessage. In that case the editor is not opened.
        If strMessage <> "" Then Exit Sub
        frmEdit.txtEdit.Text = strText
        With frmEdit
            .ChangesNotSaved = False
            .EditFileMode = "Linebyline"
            .EditFileName = RILoadFile
        End With
        frmEdit.Show()
        Exit Sub

ErrHandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & strMessage, , "Edit RILoad File")
        SaveErrorInfo(Err.Description, strMessage, Me.Name, "mnuEditRILoad.Click")
    End Sub

    Private Sub mnuEditRods_Click(sender As System.Object, _
                                  e As System.EventArgs) Handles mnuEditRods.Click

        On Error GoTo ErrHandler
        frmEdit.Text = SupportFilePath & "rods.dat"
        frmBBKEditor.strFileName = SupportFilePath & "rods.dat"
        EditHgzFile(SupportFilePath & "rods.dat")

        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Edit Rods.dat File")
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuEditRods.Click")
    End Sub

    Private Sub mnuEditRpt_Click(sender As System.Object, _
                                 e As System.EventArgs) Handles mnuEditRpt.Click

        On Error GoTo ErrHandler
        ' When no report path has been set, this menu item does nothing.
        If RptFile <> "" Then
            EditFile(RptFile, 80, "AllChar")
        End If
        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Edit Report")
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuEditRpt.Click")
    End Sub

    Private Sub mnuEditRstFile_Click(sender As System.Object, _
                                     e As System.EventArgs) Handles mnuEditRstFile.Click

        On Error GoTo ErrHandler

        frmBBKEditor.strFileName = RstObsFile
        frmEdit.Text = RstObsFile
        EditHgzFile(RstObsFile)
        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Edit Reset File")
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuEditRstFile.Click")
    End Sub

    Private Sub mnuEditTransmittal_Click(sender As System.Object, _
                                         e As System.EventArgs) Handles mnuEditTransmittal.Click

        On Error GoTo ErrHandler
        ' Unlike the report handler, this does not check whether TranFile is empty.
        EditFile(TranFile, 80, "AllChar")
        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Edit Transmittal")
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuEditTransmittal.Click")
    End Sub

    Private Sub mnuExit_Click(sender As System.Object, e As System.EventArgs) Handles mnuExit.Click
        ' Errors raised while the form closes are ignored.
        On Error Resume Next
        Me.Close()
    End Sub
End Class
