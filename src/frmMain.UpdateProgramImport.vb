Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fields in each manifest line are taken by position after the split: 0 is the file name, 1
    ''' the expected date, 2 the expected size in bytes and 3 a version. A file is fetched when it
    ''' is missing locally or its last-write time is older than field 1. Other files are renamed
    ''' into place as soon as they pass the size check. The main executable is downloaded under a
    ''' side name and swapped in only after the loop.
    ''' </summary>
    Private Sub mnuUpdateProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUpdateProgram.Click
        Dim booOCX As Boolean, booExe As Boolean
        Dim strTemp(0) As String, strTemp2() As String
        Dim idxT As Short
        Dim expFileLen As Int32
        Dim expDate As Date, crDate As Date, dteLastUpdate As Date
        Dim strError As String = ""
        Dim intPart As Integer
        Dim strAccession As String = "", strFileType As String = "", strLastUpdate As String = ""

        ' Deliberate GoTo jumps below set strError and leave Err.Description empty. A runtime
        ' error, such as a short manifest line or a date CDate cannot parse, fills Err.Description
        ' instead.
        On Error GoTo ErrHandler

        'first, check to see if there is an internet connection
        If IsWebConnected("https://www.google.com") = False Then
            MsgBox("No internet connection detected", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' Every file name that follows is relative, so this makes them all resolve inside the
        ' application folder.
        ChDir(My.Application.Info.DirectoryPath)

        ' Leftovers from an earlier run are cleared so the existence checks later reflect only
        ' what this run downloads.
        If (File.Exists("update.txt")) Then File.Delete("update.txt")
        If (File.Exists("MelvolioX.exe")) Then File.Delete("MelvolioX.exe")
        If (File.Exists("MelvolioOld.exe")) Then FileIO.FileSystem.DeleteFile("MelvolioOld.exe", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        If (File.Exists("Temp")) Then File.Delete("Temp")

        ' A two-digit minor makes the string compare as a decimal through Val: version 5.3 gives
        ' "5.03", so a manifest version of 5.10 is greater and stops the update.
        strAccession = My.Application.Info.Version.Major.ToString("0") & "." &
                        My.Application.Info.Version.Minor.ToString("00")

        'download update.txt from the update server.
        'update.txt contains file names and expected dates.
        Cursor.Current = Cursors.WaitCursor
        ' The dialog is centred over this form; the download is saved under strHttpFile, which the
        ' File.Exists check below looks for.
        With dlgHttp
            .Top = Me.Top + (Me.Height - dlgHttp.Height) \ 2
            .Left = Me.Left + (Me.Width - dlgHttp.Width) \ 2
            .Text = "Update Program"
            .strHttpFile = "update.txt"
            .strURL = BaseUrl & "/web/tools/updates/melvolio5/update.txt"
            .Label1.Text = "Downloading update.txt"
            .StartHttpDownload()
        End With

        If (File.Exists("update.txt")) Then
            ' The loop treats each element of strTemp as one manifest line; blank elements are
            ' skipped.
            FTA("update.txt", strTemp, strFileType, strError, False)
            If strError <> "" Then GoTo ErrHandler
        Else
            strError = "Failed to download update.txt file!"
            GoTo ErrHandler
        End If

        For idxT = LBound(strTemp) To UBound(strTemp)
            If strTemp(idxT) <> "" Then
                ' The separator is a comma followed by a space; a line with fewer than four fields
                ' raises an index error that lands in ErrHandler.
                strTemp2 = Split(strTemp(idxT), ", ")
                ' The manifest can require a newer installed version than this one, and then
                ' nothing is downloaded.
                If Val(strTemp2(3)) > Val(strAccession) Then
                    strError = "Your current Melvolio installation is out of date." & vbCrLf &
                        "Obtain and install the latest version from the GEOSURV website."
                    GoTo ErrHandler
                End If
                ' Names from the manifest are checked before any download, delete or rename uses
                ' them, so an entry such as "..\x.dll" is refused.
                If Not IsInAppFolder(strTemp2(0)) Then
                    strError = "Invalid file name in update.txt: " & strTemp2(0)
                    GoTo ErrHandler
                End If
                If File.Exists(strTemp2(0)) Then
                    ' An equal or newer local file is left untouched.
                    expDate = CDate(strTemp2(1))
                    crDate = File.GetLastWriteTime(strTemp2(0))
                    If crDate < expDate Then
                        'the local program file is out of date.
                        'download the most recent version.
                        With dlgHttp
                            .Top = Me.Top + (Me.Height - dlgHttp.Height) \ 2
                            .Left = Me.Left + (Me.Width - dlgHttp.Width) \ 2
                            .Text = "Update Program"
                            ' The maximum is in kilobytes plus one, so even a file under 1024
                            ' bytes gets a nonzero bar; for example 2,500 bytes gives 2500/1024+1,
                            ' which becomes 3.
                            .pbrPercent.Maximum = Val(strTemp2(2)) / 1024 + 1

                            ' The running executable is not written over directly: it goes to a
                            ' side name and is swapped after the loop, while every other file goes
                            ' to Temp.
                            If strTemp2(0) = "Melvolio.exe" Then
                                .strHttpFile = "MelvolioX.exe"
                                booExe = True
                            Else
                                booOCX = True
                                .strHttpFile = "Temp"
                            End If
                            .strURL = BaseUrl & "/web/tools/updates/melvolio5/" & strTemp2(0)
                            .Label1.Text = "Downloading " & strTemp2(0)
                            If .StartHttpDownload() = False Then Exit Sub
                        End With
                        ' A size mismatch leaves the old file in place; the stray Temp is
                        ' overwritten by the next download or deleted at the start of the next
                        ' update.
                        If strTemp2(0) <> "Melvolio.exe" Then
                            expFileLen = FileLen("Temp")
                            If expFileLen <> Val(strTemp2(2)) Then
                                MsgBox("File size check failed for " & strTemp2(0) & "." & vbCrLf &
                                       "The file was not updated." & vbCrLf &
                                       "Please send email to: helpdesk@survey.example", vbExclamation, "Update files")

                            Else
                                ' Rename fails when the target exists, so the old file is sent to
                                ' the recycle bin, removed outright if still present, and only
                                ' then replaced by Temp.
                                FileIO.FileSystem.DeleteFile(strTemp2(0), Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                                If File.Exists(strTemp2(0)) Then Kill(strTemp2(0))
                                Rename("Temp", strTemp2(0))
                            End If
                        Else
                            ' On a size mismatch the side file is deleted, which stops the swap
                            ' after the loop from happening.
                            If File.Exists("MelvolioX.exe") Then
                                expFileLen = FileLen("MelvolioX.exe")
                                If expFileLen <> Val(strTemp2(2)) Then
                                    MsgBox("File size check failed for " & strTemp2(0) & "." & vbCrLf &
                                       "The file was not updated." & vbCrLf &
                                       "Please send email to: helpdesk@survey.example", vbExclamation, "Update files")
                                    If (File.Exists("MelvolioX.exe")) Then Kill("MelvolioX.exe")
                                End If
                            Else
                                strError = "Problem downloading Melvolio.exe"
                                GoTo ErrHandler
                            End If
                        End If
                    End If
                Else
                    ' A listed file that does not exist locally is downloaded without any date
                    ' check.
                    With dlgHttp
                        .Top = Me.Top + (Me.Height - dlgHttp.Height) \ 2
                        .Left = Me.Left + (Me.Width - dlgHttp.Width) \ 2
                        .Text = "Update Program"
                        ' Integer division gives the same kilobyte maximum: 2,500 bytes gives
                        ' 2500\1024+1 = 3.
                        .pbrPercent.Maximum = CLng(Val(strTemp2(2))) \ 1024 + 1

                        If strTemp2(0) = "Melvolio.exe" Then
                            .strHttpFile = "MelvolioX.exe"
                            booExe = True
                        Else
                            .strHttpFile = "Temp"
                            booOCX = True
                        End If
                        .strURL = BaseUrl & "/web/tools/updates/melvolio5/" & strTemp2(0)
                        .Label1.Text = "Downloading " & strTemp2(0)
                        If .StartHttpDownload() = False Then
                            strError = "Problem downloading " & strTemp2(0)
                            GoTo ErrHandler
                        End If
                    End With
                    ' Temp is renamed into place only when its length matches field 2; otherwise
                    ' it is deleted.
                    If strTemp2(0) <> "Melvolio.exe" And File.Exists("Temp") Then
                        expFileLen = FileLen("Temp")
                        If expFileLen <> strTemp2(2) Then
                            MsgBox("File size check failed for " & strTemp2(0) & "." & vbCrLf &
                                   "The file was not updated." & vbCrLf &
                                   "Please send email to: helpdesk@survey.example", vbExclamation, "Update files")
                            If (File.Exists("Temp")) Then Kill("Temp")
                        Else
                            Rename("Temp", strTemp2(0))
                        End If
                    End If
                End If
                intPart = 0
            End If
        Next

        If File.Exists("update.txt") Then File.Delete("update.txt")
        If File.Exists("MelvolioOld.exe") Then Kill("MelvolioOld.exe")

        ' The executable that was replaced is kept under the backup name, which the next update
        ' run sends to the recycle bin.
        If File.Exists("MelvolioX.exe") Then
            Rename("Melvolio.exe", "MelvolioOld.exe")
            Rename("MelvolioX.exe", "Melvolio.exe")
            booExe = True
        End If

        If File.Exists("update.txt") Then Kill("update.txt")

        Cursor.Current = Cursors.Default
        ' An executable update takes priority in the message, since it needs a restart.
        If booExe Then
            MsgBox("Melvolio.exe updated.  Please exit and restart program.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Update Program")
        Else
            If booOCX Then
                MsgBox("Supporting files updated.")
            Else
                MsgBox("No files needed updating.")
            End If
        End If

        ' The last-update time is saved only on this success path; any jump to ErrHandler skips
        ' it.
        dteLastUpdate = Now
        strLastUpdate = dteLastUpdate.ToString
        SaveSetting(My.Application.Info.Title, "Settings", "LastUpdate", strLastUpdate)
        Exit Sub

' Both runtime errors and deliberate jumps end here, and the details are logged through
' SaveErrorInfo.
ErrHandler:
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description & vbCrLf & strError)
        SaveErrorInfo(Err.Description, strError, Me.Name, "mnuUpdateProgram.Click")
        Exit Sub

    End Sub

    ''' <summary>
    ''' The base gets exactly one trailing separator, and GetFullPath collapses any ".." segments.
    ''' With base C:\App\, "sub\a.dll" resolves to C:\App\sub\a.dll and passes, while "..\a.dll"
    ''' resolves to C:\a.dll and fails. A rooted name replaces the base in Path.Combine and fails
    ''' unless it lies inside the folder. The length test rejects a name that resolves to the folder
    ''' itself, and a name GetFullPath cannot parse returns False.
    ''' </summary>
    Private Shared Function IsInAppFolder(ByVal strName As String) As Boolean
        If String.IsNullOrEmpty(strName) Then Return False
        Dim strBase As String = Path.GetFullPath(My.Application.Info.DirectoryPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim strFull As String
        Try
            strFull = Path.GetFullPath(Path.Combine(strBase, strName))
        Catch
            Return False
        End Try
        Return strFull.Length > strBase.Length AndAlso strFull.StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The main form is hidden rather than closed while the other form is shown.
    ''' </summary>
    Private Sub mnuToolsRiverXing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsRiverXing.Click
        Me.Hide()
        frmRiver.Show()
    End Sub

    ''' <summary>
    ''' The selected .lvl files are joined into ComLvlFile. Part and title details are then
    ''' gathered, and the observations are either started as a new level line or merged into an
    ''' existing part by splitting the observation file at that part's stop run.
    ''' </summary>
    Private Sub mnuImportNormalLvl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportNormalLvl.Click
        Dim idx As Integer
        Dim strData As String = ""
        Dim strCurrentPath As String = ""
        Dim idxFile3 As Short, idxFile2 As Short, idxFile1 As Short
        Dim intPart As Short
        Dim Answer As Short
        Dim strFileName As String = ""
        Dim strError As String = "", strAccession As String = ""
        Dim strLineTitle1 As String = "", strLineTitle2 As String = ""

        On Error GoTo ErrHandler

        ' With no saved directory the dialog starts at c:\.
        strCurrentPath = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "c:\")
        With OFD1
            .FileName = ""
            .InitialDirectory = strCurrentPath
            .Filter = "Lvl Files (*.lvl)|*.lvl"
            .Multiselect = True
            .Title = "Select Field Files to Load and Combine"
        End With

        If OFD1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

        ' FreeFile returns the next unused number, so each file must be opened before FreeFile is
        ' called again for the next.
        idxFile3 = FreeFile()
        FileOpen(idxFile3, gblAppDataFolder & "tempcomlvl.tmp", OpenMode.Output)

        idxFile2 = FreeFile()
        For Each strFileName In OFD1.FileNames
            FileOpen(idxFile2, strFileName, OpenMode.Input)
            While Not EOF(idxFile2)
                strData = LineInput(idxFile2)

                ' A "P" record supplies the accession from columns 4-10 and a title from 12-81,
                ' and an "L" record a title from columns 3-72. With several files selected, the
                ' last record of each kind read is the one kept.
                If Strings.Left(strData, 1) = "P" Then
                    strAccession = Mid(strData, 4, 7)
                    strLineTitle2 = Mid(strData, 12, 70)
                ElseIf Strings.Left(strData, 1) = "L" Then
                    strLineTitle1 = Mid(strData, 3, 70)
                End If
                ' Every line is copied unchanged, whatever its type.
                PrintLine(idxFile3, strData)
            End While
            FileClose(idxFile2)
        Next
        FileClose(idxFile3)

        ' Rename cannot overwrite, so the previous combined file is removed first.
        If My.Computer.FileSystem.FileExists(ComLvlFile) Then Kill(ComLvlFile)
        Rename(gblAppDataFolder & "tempcomlvl.tmp", ComLvlFile)
        Answer = MsgBox("GEOSURV DOES NOT WANT ROD CORRECTIONS" & vbCrLf &
                     "IN THE ABSTRACT OR THE *43* RECORDS." & vbCrLf &
                     " Include rod corrections?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Rod Corrections")

        ' The answer is kept in booRodCor for the processing that follows.
        If Answer = MsgBoxResult.Yes Then
            booRodCor = True
        Else
            booRodCor = False
        End If

        Cursor.Current = Cursors.WaitCursor

        ReadBbkObs(0, False)
        DelLastLine()

        ' Non-numeric or cancelled input gives 0 through Val, and part 0 shows a blank part box.
        intPart = Val(InputBox("Level Part Number?", My.Application.Info.Title))
        If intPart = 0 Then
            frmLineInfo.txtPart.Text = ""
        Else
            frmLineInfo.txtPart.Text = Str(intPart)
        End If

        ' Both arrays are grown together so intPart is a valid index in each; Preserve keeps the
        ' existing entries.
        If UBound(LevLineExists) < intPart Then
            ReDim Preserve LevLineExists(intPart), StopRunning(intPart)
        End If
        ' A part with no existing line gets a new one, described through the line-info dialog.
        If LevLineExists(intPart) = False Then
            ' Without a title from the files, the project title from the description file is used,
            ' cut to 70 characters.
            If strLineTitle2 = "" Then
                If My.Computer.FileSystem.FileExists(DesFile) Then
                    modWriteDesc.GetProjTitle(strLineTitle2, strError)
                    strLineTitle2 = Strings.Left(strLineTitle2, 70)
                End If
            End If
            frmLineInfo.txtLineTitle_1.Text = strLineTitle2
            frmLineInfo.txtLineTitle_2.Text = strLineTitle1
            frmLineInfo.txtAccession.Text = strAccession
            frmLineInfo.ShowDialog()

            ' An empty Tag ends the import without creating the line.
            If frmLineInfo.Tag = "" Then Exit Sub
            ' The part is read back from the dialog, since it may have been edited there.
            intPart = Val(frmLineInfo.txtPart.Text)
            NewLevelLine(intPart)
            LevLineExists(intPart) = True
            WriteRunRec(0, strError)
        Else
            DelLastLine()

            idxFile1 = FreeFile()
            FileOpen(idxFile1, BbkObsFile, OpenMode.Input)
            idxFile2 = FreeFile()
            FileOpen(idxFile2, gblAppDataFolder & "bbktemp1.tmp", OpenMode.Output)
            idxFile3 = FreeFile()
            FileOpen(idxFile3, gblAppDataFolder & "bbktemp2.tmp", OpenMode.Output)

            ' Blank lines are dropped. Lines whose first six columns hold a run number up to
            ' StopRunning(intPart) stay in bbktemp1, and later ones go to bbktemp2; with a stop of
            ' 120, run 118 stays and run 130 is set aside.
            While Not EOF(idxFile1)
                strData = LineInput(idxFile1)
                idx = idx + 1
                ' The header line is recognised by VERTOBS in columns 11-17, and everything from
                ' column 73 on is replaced with today's date as yyyyMMdd.
                If idx = 1 Then
                    If Mid(strData, 11, 7) = "VERTOBS" Then
                        strData = Strings.Left(strData, 72) & Format(Today, "yyyyMMdd")
                    End If
                End If
                If Trim(strData) <> "" Then
                    If Val(Strings.Left(strData, 6)) <= StopRunning(intPart) Then
                        PrintLine(idxFile2, strData)
                    Else
                        PrintLine(idxFile3, strData)
                    End If
                End If
            End While
            FileClose(idxFile1, idxFile2, idxFile3)
            ' WriteRunRec runs while the file holds only the runs up to the stop run, before the
            ' later lines are appended back.
            Kill(BbkObsFile)
            Rename(gblAppDataFolder & "bbktemp1.tmp", BbkObsFile)
            WriteRunRec(0, strError)
            ' The file number can be reused because all three files were closed above.
            FileOpen(idxFile1, BbkObsFile, OpenMode.Append)
            'print to bbkobs file - bbktemp2.tmp
            FileOpen(idxFile2, gblAppDataFolder & "bbktemp2.tmp", OpenMode.Input)
            While Not EOF(idxFile2)
                strData = LineInput(idxFile2)
                ' Ln ends holding the run number of the last line copied back.
                Ln = Val(Strings.Left(strData, 6))
                PrintLine(idxFile1, strData)
            End While

            ' FileClose with no arguments closes every file still open.
            FileClose()
            Kill(gblAppDataFolder & "bbktemp2.tmp")
        End If
        ' Renumbered once the rest of the file is back, which also adds the one end line.
        Renumber(BbkObsFile)
        UpdateRunDate(strError)

        ' The View menu is enabled once data has been imported.
        mnuView.Enabled = True
        Cursor.Current = Cursors.Default
        ' The completion message is shown only when no step reported an error.
        If strError = "" Then
            MsgBox("Processing Complete!")
        End If
        Exit Sub

' Files left open by the jump are closed before the error is shown and logged.
ErrHandler:
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description, , "Import .lvl File(s)")
        SaveErrorInfo(Err.Description, strError, Me.Name, "mnuImportNormalLvl.Click")
        Exit Sub
    End Sub
End Class
