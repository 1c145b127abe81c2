' Three menu handlers translate raw levelling files of different formats into a .lvl file, and
' each follows the same sequence. The user picks the raw file and its folder becomes current. The
' .lvl and _raw.err names are derived from the file's base name, the user confirms any overwrite,
' dlglvldefaults supplies the defaults, and then a format-specific translator runs. Translators
' and helpers report failure by filling sErrMsg, which each handler tests after the call. After
' translation the user may add temperature data and run ChkLvlFile, whose error and warning counts
' decide whether ErrFile, a form-level field set here, is shown and the .lvl file offered for
' editing.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the .lev/.raw format and, unlike the other two handlers, can merge heights from a
    ''' separate temperature file into the new .lvl file column by column. Every failure, raised or
    ''' reported through sErrMsg, ends at MelvoLioError.
    ''' </summary>
    Private Sub mnuMelvoLio_Click(sender As System.Object, e As System.EventArgs) Handles mnuMelvoLio.Click
        Dim ChkAll As Boolean
        Dim nErr, nWarn As Short
        Dim sRawFile, sLvlFile As String
        Dim sErrMsg As String = ""
        Dim sFileType As String = ""
        Dim x, y, z As Short
        Dim sBBKDir As String = ""
        Dim sCurDir As String = ""
        Dim sHI As String = ""
        Dim sMsgBoxText As String = ""
        Dim nMsgBoxResult As Short
        Dim sRawDir As String = ""
        Dim lvln(0) As String, rawn(0) As String
        Dim SetupHt, HS, HI As Single
        Dim BSNo, FSNo As Short
        Dim TMPFILE As String = ""
        Dim TmpHt As Single
        Dim SetupExists As String = ""
        Dim sTempFile As String = ""
        Dim End_Line As String = ""

        ReDim lvln(0)
        ReDim rawn(0)

        On Error GoTo MelvoLioError

        ' The saved BbkDirectory only seeds both dialogs; a missing or empty setting falls back to
        ' the root of C:.
        sRawDir = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(sRawDir) Then
            OFD1.InitialDirectory = sRawDir
            SFD1.InitialDirectory = sRawDir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .FileName = ""
            .Filter = "(*.lev;*.raw)|*.lev;*.raw"
            .Title = "Open Raw Topcon Level File"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

        End With
        TMPFILE = OFD1.FileName
        sRawDir = Path.GetDirectoryName(TMPFILE) & "\"

        ' Making the raw file's folder current means any relative file name used afterwards
        ' resolves beside the raw file.
        My.Computer.FileSystem.CurrentDirectory = sRawDir

        SaveSetting(My.Application.Info.Title, "Settings", "RawFileType", ".lev")

        ' The base name feeds both outputs: for a base of job1 the error file is job1_raw.err and
        ' the level file job1.lvl.
        sLvlFile = GetBaseFName(TMPFILE)
        ErrFile = sLvlFile & "_raw.err"

        sLvlFile = sLvlFile & ".lvl"


        ' An existing .lvl is sent to the recycle bin only after a Yes; the default button is No,
        ' so pressing Enter keeps it and ends the command.
        If My.Computer.FileSystem.FileExists(sLvlFile) Then
            sMsgBoxText = "LVL FILE EXISTS." & vbLf
            sMsgBoxText = sMsgBoxText & "DO YOU WANT TO OVERWRITE IT?"
            nMsgBoxResult = MsgBox(sMsgBoxText, vbYesNo + vbQuestion + vbDefaultButton2)
            If nMsgBoxResult = vbNo Then Exit Sub
            FileIO.FileSystem.DeleteFile(sLvlFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End If


        dlglvldefaults.ShowDialog()
        ' An empty Tag after the defaults dialog closes stops the command before any translation
        ' runs.
        If dlglvldefaults.Tag = "" Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        TopconToLvl(TMPFILE, sLvlFile, ErrFile, ChkAll, sErrMsg)

        Cursor.Current = Cursors.Default

        ' The translators report failure only through a non-empty sErrMsg. Err.Description may
        ' then be empty in the handler.
        If sErrMsg <> "" Then GoTo MelvoLioError

        ChkAll = False
        If Not ChkAll Then
            nMsgBoxResult = MsgBox(".lvl file created." & vbCrLf & "Would you like to predict temperatures?", MsgBoxStyle.YesNo)
            If nMsgBoxResult = vbYes Then
                PredictTemps(sLvlFile, nErr, sErrMsg)
                If sErrMsg <> "" Then GoTo MelvoLioError
            Else
                nMsgBoxResult = MsgBox("Get temperatures from a temperature file?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "")
                If nMsgBoxResult = vbYes Then

                    ' OFD1 is reused with a catch-all filter; cancelling here leaves the .lvl file
                    ' already written and skips the check step.
                    With OFD1
                        .FileName = ""
                        .Filter = "(*.*)|*.*"
                        .Title = "Open Probe Temperature File"
                        If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        End If
                    End With
                    sTempFile = OFD1.FileName
                    ' The temperature file is loaded into rawn and the new .lvl file into lvln, so
                    ' the merge below works on lines in memory.
                    FTA(sTempFile, rawn, End_Line, sErrMsg, False)
                    If sErrMsg <> "" Then GoTo MelvoLioError
                    FTA(sLvlFile, lvln, End_Line, sErrMsg, False)
                    If sErrMsg <> "" Then GoTo MelvoLioError
                    'the loop between each B and N or each B and B.....

                    z = 0
                    ' z is the read position in rawn and is set once before the loop, never reset,
                    ' so each search continues where the previous one stopped and matches must
                    ' appear in rawn in the same order as their lines in lvln. A matched line is
                    ' not stepped past, so the next search starts on it.
                    For y = LBound(lvln) To UBound(lvln)
                        ' A line starting with B opens a setup; scanning forward to the next raw
                        ' line containing Setup decides how the following foresights are filled.
                        If VB.Left(lvln(y), 1) = "B" Then
                            BSNo = Val(Mid(lvln(y), 11, 4))
                            'back sight and setup
                            Do
                                ' Running past the end of rawn leaves z beyond UBound, so every
                                ' later B and S search ends at once and the remaining lines stay
                                ' unchanged.
                                If z > UBound(rawn) Then
                                    GoTo CheckNextB
                                End If
                                If InStr(1, rawn(z), "Setup") > 0 Then
                                    ' Columns 16-20 of the Setup line choose the mode: all blanks
                                    ' give 2, anything else 3, which also writes the setup height.
                                    ' Before any Setup line is found SetupExists is empty and
                                    ' neither Case matches, so foresights are left as they are.
                                    If Mid(rawn(z), 16, 5) = Space(5) Then
                                        SetupExists = "2"
                                    Else
                                        SetupExists = "3"
                                    End If
                                    Exit Do
                                End If
                                z = z + 1
                            Loop
CheckNextB:
                        ElseIf VB.Left(lvln(y), 1) = "S" Then
                            'foresight
                            FSNo = Val(Mid(lvln(y), 2, 3))
                            ' A Mid assignment never lengthens a string, so the line is padded
                            ' with spaces to 104 characters to make room for the write at columns
                            ' 100-104; a 90-character line gets 14 spaces.
                            If Len(lvln(y)) < 104 Then
                                lvln(y) = lvln(y) & Space(104 - Len(lvln(y)))
                            End If
                            'find the foresight # in rawn(z) array
                            Do
                                If z > UBound(rawn) Then
                                    GoTo NextLvlLine
                                End If
                                ' Raw lines match on columns 3-4 read as a number: 12 there
                                ' matches a foresight line beginning S012, since Val of 012 is 12.
                                ' Val gives 0 for blank or non-numeric text, so such lines match a
                                ' foresight numbered 0.
                                If Val(Mid(rawn(z), 3, 2)) = FSNo Then
                                    ' Columns 9-13, 16-20 and 23-27 give the values written back;
                                    ' each is formatted with ##0.0 into a 5-character slot at
                                    ' column 50, 56 or, in mode 3, 100.
                                    HS = Val(Mid(rawn(z), 9, 5))
                                    SetupHt = Val(Mid(rawn(z), 16, 5))
                                    TmpHt = Val(Mid(rawn(z), 23, 5))
                                    Select Case SetupExists
                                        Case "2"
                                            Mid(lvln(y), 50, 5) = Fmt(HS, "##0.0")
                                            Mid(lvln(y), 56, 5) = Fmt(TmpHt, "##0.0")
                                        Case "3"
                                            Mid(lvln(y), 50, 5) = Fmt(HS, "##0.0")
                                            Mid(lvln(y), 56, 5) = Fmt(TmpHt, "##0.0")
                                            Mid(lvln(y), 100, 5) = Fmt(SetupHt, "##0.0")
                                    End Select

                                    Exit Do
                                End If
                                z = z + 1
                            Loop
NextLvlLine:
                        End If
                    Next

                    ' The merged lines are written back to the .lvl file through ATF before the
                    ' check prompt.
                    ATF(sLvlFile, lvln, "DOS", sErrMsg, 0)
                    If sErrMsg <> "" Then GoTo MelvoLioError

                End If
            End If
        End If

        nMsgBoxResult = MsgBox(".lvl file created." & vbCrLf & "Would you like to check it now?", MsgBoxStyle.YesNo)
        If nMsgBoxResult = vbYes Then

            ' ChkLvlFile returns counts in nErr and nWarn; the report viewed afterwards is
            ' ErrFile, the form-level name set above.
            ChkLvlFile(sLvlFile, gblVOrder, gblVClass, nErr, nWarn, sErrMsg)
            If sErrMsg <> "" Then GoTo MelvoLioError

            If nErr > 0 Or nWarn > 0 Then
                MsgBox(Str(nErr) & " Errors found." & vbCrLf & Str(nWarn) & " Warnings found.", vbOKOnly, "Check lvl File")
                ViewFile(ErrFile, True, 1, "Errors and Warnings", "P", False, False, False)
                nMsgBoxResult = MsgBox("Edit the .lvl file?", vbYesNo, "Check .lvl file")
                If nMsgBoxResult = vbYes Then
                    EditLvlFile(sLvlFile)
                End If
            Else
                MsgBox("No errors found in .lvl file.", vbOKOnly, "Check .lvl file")
            End If
        End If

        Exit Sub

MelvoLioError:
        ' FileClose with no arguments closes every file opened through FileOpen, so a failure
        ' partway through a translator does not leave its handles open.
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description & vbCrLf & sErrMsg, MsgBoxStyle.Exclamation, "Translate .lvl File")
        ' The failure is both shown and recorded through SaveErrorInfo with the form and handler
        ' names.
        SaveErrorInfo(Err.Description, sErrMsg, Me.Name, "mnuMelvoLio.Click")
    End Sub

    ''' <summary>
    ''' Handles the .gre/.raw/.gsi format; unlike the first handler it stores the chosen folder as
    ''' BbkDirectory under the Melvolio settings key and saves the extension without its dot as the
    ''' raw file type.
    ''' </summary>
    Private Sub mnuTransRaw_Click(sender As System.Object, e As System.EventArgs) Handles mnuTransRaw.Click
        Dim ChkAll As Boolean
        Dim nErr, nWarn As Short
        Dim sErrMsg As String = ""
        Dim sRawFile, sLvlFile As String
        Dim nFile As Short
        Dim sFileType As String = ""
        Dim x, y, z As Short
        Dim sBBKDir As String = ""
        Dim sIn As String
        Dim sCurDir As String = ""
        Dim sHI As String = ""
        Dim sMsgBoxText As String = ""
        Dim nMsgBoxResult As Short
        Dim TmpFile As String = ""
        Dim sRwDir As String = ""

        On Error GoTo TransBBKErr

        sRwDir = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "c:\")
        If My.Computer.FileSystem.DirectoryExists(sRwDir) Then
            OFD1.InitialDirectory = sRwDir
            SFD1.InitialDirectory = sRwDir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .FileName = ""
            .Filter = "(*.gre;*.raw;*.gsi)|*.gre;*.raw;*.gsi"
            .Title = "Open Raw Wild Level File"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End With
        sRawFile = OFD1.FileName

        ' For C:\data\run1.gsi the saved type is gsi.
        sFileType = Replace(Path.GetExtension(sRawFile), ".", "")

        sRwDir = Path.GetDirectoryName(sRawFile) & "\"

        My.Computer.FileSystem.CurrentDirectory = sRwDir

        SaveSetting("Melvolio", "Settings", "BbkDirectory", sRwDir)
        SaveSetting(My.Application.Info.Title, "Settings", "RawFileType", sFileType)

        sLvlFile = GetBaseFName(sRawFile)

        ' TmpFile holds the name of an intermediate file, the base name plus a fixed suffix, used
        ' only on the two-step path below.
        TmpFile = sLvlFile & "GSI8.gsi"

        ErrFile = sLvlFile & "_raw.err"
        sLvlFile = sLvlFile & ".lvl"


        If My.Computer.FileSystem.FileExists(sLvlFile) Then
            sMsgBoxText = "LVL FILE EXISTS." & vbCrLf
            sMsgBoxText = sMsgBoxText & "DO YOU WANT TO OVERWRITE IT?"
            nMsgBoxResult = MsgBox(sMsgBoxText, vbYesNo + vbQuestion + vbDefaultButton2)
            If nMsgBoxResult = vbNo Then Exit Sub

            FileIO.FileSystem.DeleteFile(sLvlFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)

        End If


        dlglvldefaults.ShowDialog()
        If dlglvldefaults.Tag = "" Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        Refresh()

        ' Only the first line is read, to choose the path; an empty file makes LineInput raise and
        ' lands in TransBBKErr.
        nFile = FreeFile()
        FileOpen(nFile, sRawFile, OpenMode.Input)
        sIn = LineInput(nFile)
        FileClose(nFile)
        ' A leading asterisk sends the file through an extra conversion into TmpFile first, and
        ' the second translator then reads TmpFile instead of the chosen file.
        If VB.Left(sIn, 1) = "*" Then
            'don't save the GSI-8 file as anything other than the input filename, but add "Gsi8"
            GSI16ToLvl(sRawFile, TmpFile, sErrMsg)  'module modTransLate

            If sErrMsg <> "" Then GoTo TransBBKErr
            sRawFile = TmpFile

        End If

        GSI8ToLvl(sRawFile, sLvlFile, ErrFile, ChkAll, sErrMsg)  'module modTransLate
        If sErrMsg <> "" Then GoTo TransBBKErr

        ' Defaults are saved only after translation succeeded, since any earlier failure jumps
        ' past this line.
        dlglvldefaults.SaveDefaults()

        Cursor.Current = Cursors.Default

        If sErrMsg <> "" Then
            MsgBox(sErrMsg, MsgBoxStyle.OkOnly, "Translate Raw Wild File")
            Exit Sub
        End If

        ' ChkAll, passed to the translator above, decides whether the temperature prompt appears.
        If Not ChkAll Then
            nMsgBoxResult = MsgBox(".lvl file created." & vbCrLf & "Would you like to predict temperatures?", MsgBoxStyle.YesNo)
            If nMsgBoxResult = vbYes Then
                ' Here y and z are reused as the error and warning counts; a PredictTemps failure
                ' is only shown, and the check step still follows.
                PredictTemps(sLvlFile, y, sErrMsg)
                If sErrMsg <> "" Then MsgBox(sErrMsg)
            End If
        End If

        nMsgBoxResult = MsgBox("Would you like to check it now?", MsgBoxStyle.YesNo)
        If nMsgBoxResult = vbYes Then

            ChkLvlFile(sLvlFile, gblVOrder, gblVClass, y, z, sErrMsg)
            ' A check failure is shown and ends the command directly, without reaching
            ' SaveErrorInfo.
            If sErrMsg <> "" Then
                MsgBox(sErrMsg, MsgBoxStyle.OkOnly, "Check Lvl File")
                FileClose()
                Exit Sub
            End If

            If y > 0 Or z > 0 Then
                MsgBox(Str(y) & " Errors found." & vbCrLf & Str(z) & " Warnings found.", vbOKOnly, "Check lvl File")
                ViewFile(ErrFile, True, 0, "Errors and Warnings", "P", False, False, False)
                nMsgBoxResult = MsgBox("Edit the .lvl file?", vbYesNo, "Check .lvl file")
                If nMsgBoxResult = vbYes Then
                    EditLvlFile(sLvlFile)
                End If
            Else
                MsgBox("No errors found in .lvl file.", vbOKOnly, "Check .lvl file")
            End If
        End If

        Exit Sub

TransBBKErr:
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description & vbCrLf & sErrMsg, MsgBoxStyle.Exclamation, "Translate Leica File")
        SaveErrorInfo(Err.Description, sErrMsg, Me.Name, "mnuTransRaw.Click")

    End Sub

    ''' <summary>
    ''' Handles the .raw/.rw5 format through its own translator; translator failures are shown in a
    ''' message box and end the command without reaching TransTDSError, so only raised errors are
    ''' recorded.
    ''' </summary>
    Private Sub mnuTransTDS_Click(sender As System.Object, e As System.EventArgs) Handles mnuTransTDS.Click
        Dim ChkAll As Boolean
        Dim nErr, nWarn As Short
        Dim sErrMsg As String = ""
        Dim sRawFile, sLvlFile As String
        Dim nFile As Short
        Dim sFileType As String = ""
        Dim x, y, ix, jx, z As Short
        Dim sBBKDir As String = ""
        Dim sIn As String
        Dim sCurDir As String = ""
        Dim sMsgBoxText As String = ""
        Dim nMsgBoxResult As Short
        Dim TmpFile As String = ""
        Dim strBBKInput(), strBBKOutput() As String
        Dim sTDSDir As String = ""

        On Error GoTo TransTDSError

        sTDSDir = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(sTDSDir) Then
            OFD1.InitialDirectory = sTDSDir
            SFD1.InitialDirectory = sTDSDir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .FileName = ""
            .Filter = "TDS *.raw;*.rw5|*.raw;*.rw5"
            .Title = "Open Raw TDS File"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End With

        sRawFile = OFD1.FileName
        sTDSDir = Path.GetDirectoryName(sRawFile) & "\"

        My.Computer.FileSystem.CurrentDirectory = sTDSDir

        SaveSetting(My.Application.Info.Title, "Settings", "RawFileType", ".raw")
        ' TmpFile here is just the base name; ErrFile and sLvlFile both derive from it.
        TmpFile = GetBaseFName(sRawFile)

        ErrFile = TmpFile & "_raw.err"
        sLvlFile = TmpFile & ".lvl"


        If My.Computer.FileSystem.FileExists(sLvlFile) Then
            sMsgBoxText = "LVL FILE EXISTS." & vbLf
            sMsgBoxText = sMsgBoxText & "DO YOU WANT TO OVERWRITE IT?"
            nMsgBoxResult = MsgBox(sMsgBoxText, vbYesNo + vbQuestion + vbDefaultButton2)
            If nMsgBoxResult = vbNo Then Exit Sub
            FileIO.FileSystem.DeleteFile(sLvlFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End If


        dlglvldefaults.ShowDialog()
        If dlglvldefaults.Tag = "" Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        TDSToLvl(sRawFile, sLvlFile, ErrFile, ChkAll, sErrMsg)

        Cursor.Current = Cursors.Default

        If sErrMsg <> "" Then
            MsgBox(sErrMsg, MsgBoxStyle.OkOnly, "Translate Raw TDS File")
            Exit Sub
        End If

        If Not ChkAll Then
            nMsgBoxResult = MsgBox(".lvl file created." & vbCrLf & "Would you like to predict temperatures?", MsgBoxStyle.YesNo)
            If nMsgBoxResult = vbYes Then
                ' x and y carry the error and warning counts here, as y and z do in the previous
                ' handler.
                PredictTemps(sLvlFile, x, sErrMsg)
                If sErrMsg <> "" Then MsgBox(sErrMsg)
            End If
        End If

        nMsgBoxResult = MsgBox("Would you like to check it now?", MsgBoxStyle.YesNo)
        If nMsgBoxResult = vbYes Then

            ChkLvlFile(sLvlFile, gblVOrder, gblVClass, x, y, sErrMsg)
            If sErrMsg <> "" Then
                MsgBox(sErrMsg, MsgBoxStyle.OkOnly, "Check Lvl File")
                FileClose()
                Exit Sub
            End If


            If x > 0 Or y > 0 Then
                MsgBox(Str(x) & " Errors found." & vbCrLf & Str(y) & " Warnings found.", vbOKOnly, "Check lvl File")
                ViewFile(ErrFile, True, 1, "Errors and Warnings", "P", False, False, False)
                nMsgBoxResult = MsgBox("Edit the .lvl file?", vbYesNo, "Check .lvl file")
                If nMsgBoxResult = vbYes Then
                    EditLvlFile(sLvlFile)
                End If
            Else
                MsgBox("No errors found in .lvl file.", vbOKOnly, "Check .lvl file")
            End If
        End If

        Exit Sub

TransTDSError:
        FileClose()
        Cursor.Current = Cursors.Default
        ' This handler puts sErrMsg before the error description, the reverse of the other two.
        MsgBox(sErrMsg & vbCrLf & Err.Description, VB.MsgBoxStyle.Exclamation, "Translate TDS File")
        SaveErrorInfo(Err.Description, sErrMsg, Name, "mnuTransTDS.Click")

    End Sub

End Class
