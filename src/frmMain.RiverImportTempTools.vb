' Menu handlers on the main form that edit leveling observation files and application settings.
' The river-level import appends or reopens a numbered level part in BbkObsFile, then passes the
' file through FTA, RiverCrossing and ATF, so the file is read into an array of lines, changed in
' memory and written back. The temperature insert and the upper-probe correction follow the same
' FTA-then-ATF pattern on a chosen lvl or bok file, picking records by their first letter and
' fixed character columns. Handlers share the OFD1 open dialog, so the Multiselect set by the R6
' conversion carries into later uses. Errors end in a message box, and some handlers also log them
' through SaveErrorInfo.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
#End Region
    ''' <summary>
    ''' Adds river-crossing level readings to the observation file under a level part number. A new
    ''' part gets a title dialog and a fresh job-code marker line, while an existing part is
    ''' reopened by splitting and rejoining the file. Either way the whole file then goes through
    ''' FTA, RiverCrossing and ATF, and the run date is updated.
    ''' </summary>
    Private Sub mnuImportRiverLvl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportRiverLvl.Click

        ' prompt user for info, e.g. lvl ht, part number, date, time, see if crossing occurs at same lvl, if level already recorded, and calc river elevt

        Dim STG As Short
        On Error GoTo ErrHandler

        Dim errText As String = ""
        Dim strFileType As String = ""
        Dim arrLines(0) As String
        Dim I As Short
        Dim J As Short
        Dim K As Short
        Dim LevLineStr As String = ""
        Dim Part As Short

        Dim Accession As String = ""
        Dim S1 As String = ""
        Dim S2 As String = ""
        Dim LnCtr As Integer

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ReadBbkObs(STG, False)
        DelLastLine()
        ' Val turns a cancelled or non-numeric reply into 0, which leaves the part box blank in
        ' the line-info dialog.
        Part = CShort(Val(InputBox("Level Part Number?", My.Application.Info.Title)))
        If Part = 0 Then
            frmLineInfo.txtPart.Text = ""
        Else
            frmLineInfo.txtPart.Text = Str(Part)
        End If

        ' LevLineExists and StopRunning are indexed by part number, so both grow to cover a higher
        ' part; Preserve keeps the entries already set for lower parts.
        If UBound(LevLineExists) < Part Then
            ReDim Preserve LevLineExists(Part)
            ReDim Preserve StopRunning(Part)
        End If

        If Not LevLineExists(Part) Then
            If S1 = "" Then
                If My.Computer.FileSystem.FileExists(DesFile) Then
                    ' The project title is read only when DesFile exists, and is cut to 70
                    ' characters for the title box.
                    GetProjTitle(S1, errText)
                    S1 = VB.Left(S1, 70)
                End If
            End If

            frmLineInfo.txtLineTitle_1.Text = S1
            frmLineInfo.txtLineTitle_2.Text = S2
            frmLineInfo.txtAccession.Text = Accession
            frmLineInfo.ShowDialog()

            ' An empty Tag means the dialog was closed without accepting, so nothing is written.
            If frmLineInfo.Tag = "" Then Exit Sub

            ' The part number is read again because it may have been edited in the dialog.
            Part = CShort(Val(frmLineInfo.txtPart.Text))

            blnColApp = True
            Ln = Ln + 10
            NewLevelLine(Part)
            I = CShort(FreeFile())
            FileOpen(I, BbkObsFile, OpenMode.Append)

            Ln = Ln + 10
            ' The marker is the record number as six zero-padded digits followed by the job code
            ' between asterisks, so Ln 140 with job code AB gives 000140*AB*.
            Print(I, Format(Ln, "000000"))
            PrintLine(I, "*" & Trim(frmDataSet.txtJobCode.Text) & "*")
            FileClose(I)

            LevLineExists(Part) = True
        Else

            ' For an existing part, the file is split after the record numbered StopRunning(Part).
            ' It is then rebuilt from the two pieces so that the line numbering can continue from
            ' the last line.
            DelLastLine()

            I = CShort(FreeFile())
            FileOpen(I, BbkObsFile, OpenMode.Input)

            J = CShort(FreeFile())
            FileOpen(J, gblAppDataFolder & "bbktemp1.tmp", OpenMode.Output)

            K = CShort(FreeFile())
            FileOpen(K, gblAppDataFolder & "bbktemp2.tmp", OpenMode.Output)

            ' Records numbered up to StopRunning(Part) go to bbktemp1 and the rest to bbktemp2,
            ' judged by the value of their first six characters.
            Do While Not EOF(I)
                LevLineStr = LineInput(I)

                LnCtr = LnCtr + 1
                ' When the first line has VERTOBS at column 11, everything from column 73 on is
                ' replaced with today's date as yyyyMMdd.
                If LnCtr = 1 Then 'check date
                    If Mid(LevLineStr, 11, 7) = "VERTOBS" Then
                        LevLineStr = VB.Left(LevLineStr, 72) & Format(Today(), "yyyyMMdd")
                    End If
                End If


                If Val(VB.Left(LevLineStr, 6)) <= StopRunning(Part) Then
                    PrintLine(J, LevLineStr)
                Else
                    PrintLine(K, LevLineStr)
                End If
            Loop

            FileClose(I, J, K)
            ' The original is deleted first because Rename raises an error when the target name
            ' already exists.
            Kill(BbkObsFile)

            VB.Rename(gblAppDataFolder & "bbktemp1.tmp", BbkObsFile)

            FileOpen(I, BbkObsFile, OpenMode.Append)

            FileOpen(J, gblAppDataFolder & "bbktemp2.tmp", OpenMode.Input)

            ' Ln follows each copied record, so it ends at the last record's number; if bbktemp2
            ' is empty, Ln and LevLineStr keep the values they had before this loop.
            Do While Not EOF(J)
                LevLineStr = LineInput(J)
                Ln = CInt(Val(VB.Left(LevLineStr, 6)))
                PrintLine(I, LevLineStr)
            Loop

            ' A new job-code marker is appended unless the last record, trimmed, is exactly 10
            ' characters long.
            If Len(Trim(LevLineStr)) <> 10 Then
                Ln = Ln + 10
                Print(I, Format(Ln, "000000"))
                PrintLine(I, "*" & Trim(frmDataSet.txtJobCode.Text) & "*")
            End If

            FileClose()

            Kill(gblAppDataFolder & "bbktemp2.tmp")

        End If



        MsgBox("Import each occasion pair separately")

        ' Each step reports failure through errText, which is checked before the next step runs.
        FTA(BbkObsFile, arrLines, strFileType, errText, False)
        If errText <> "" Then GoTo ErrHandler

        RiverCrossing(arrLines, errText)
        If errText <> "" Then GoTo ErrHandler

        ATF(BbkObsFile, arrLines, strFileType, errText, 0)
        If errText <> "" Then GoTo ErrHandler

        UpdateRunDate(errText)
        MsgBox("Done!")
        Exit Sub

' Reached by runtime errors and by a non-empty errText; in the second case Err.Description can be
' empty, leaving errText as the message.
ErrHandler:
        FileClose()
        MsgBox(Err.Description & vbNewLine & errText, MsgBoxStyle.Exclamation, "Import river crossing lvl")
        SaveErrorInfo(Err.Description, errText, Name, "mnuImportRiverLvl.Click")
    End Sub
    ''' <summary>
    ''' Keeps the timeout in seconds under Settings\Timeout, with 100 used when nothing is saved.
    ''' </summary>
    Private Sub mnuChgTimeout_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuChgTimeout.Click
        Dim X As String = ""

        Try
            X = GetSetting(My.Application.Info.Title, "Settings", "Timeout", "100")
            X = InputBox("Enter timeout time in seconds:", "Change Timeout Setting", X)

            ' An empty reply, which is also what a cancelled InputBox returns, keeps the current
            ' setting.
            If X = "" Then Exit Sub

            ' Accepted values are above 0 and at most 180 seconds. The text is saved as typed
            ' while CInt rounds it for gblTimeOut, so 90.6 is saved as typed and used as 91; text
            ' Val accepts but CInt cannot convert lands in the Catch.
            If Val(X) > 0 And Val(X) <= (4.5 * 40) Then
                SaveSetting(My.Application.Info.Title, "Settings", "Timeout", X)
                gblTimeOut = CInt(X)

                MsgBox("Timeout changed.")
            Else
                MsgBox("Invalid setting, try again!")
            End If
        Catch
            MsgBox(Err.Description)
        End Try


    End Sub

    Private Sub mnuSendTroubleRpt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSendTroubleRpt.Click
        DlgTrouble.ShowDialog()
    End Sub

    Private Sub mnuHelpRegister_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpRegister.Click

        Dim errText As String = ""

        On Error GoTo ErrHandler

        frmRegister.ShowDialog()

        Exit Sub

ErrHandler:
        FileClose()
        Cursor.Current = System.Windows.Forms.Cursors.Default

        MsgBox(Err.Description & vbNewLine & errText, MsgBoxStyle.Exclamation)
        SaveErrorInfo(Err.Description, errText, Name, "mnuHelpRegister.Click")
    End Sub
    ''' <summary>
    ''' Fills probe temperatures into S records of a chosen lvl or bok file from a tab-separated
    ''' temperature log. Each S record's start and end time, on the date of the preceding B record,
    ''' selects log rows whose values are averaged into two temperature columns. The edited lines
    ''' are recomputed by frmEdit and written back over the same file.
    ''' </summary>
    Private Sub mnuInsertTempsFromHH306A_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuInsertTempsFromHH306A.Click
        Dim errText As String = ""
        Dim I As Integer
        Dim A As Integer
        Dim B As Integer
        Dim C As Integer
        Dim Ss As Boolean
        Dim AvgHt As Single
        Dim TM As DateTime
        Dim AvgTemp As Single
        Dim arrLines() As String
        Dim Cols() As String
        Dim SlaveFile As String = ""
        Dim MasterFile As String = ""
        Dim CrSt As DateTime
        Dim CrEn As DateTime
        Dim UpperT As Single
        Dim LowerT As Single
        Dim strFileType As String = ""
        Dim ObsDate As String = ""
        Dim HHMM As String = ""
        Dim arrLogLines() As String

        ReDim arrLogLines(0)
        ReDim arrLines(0)

        On Error GoTo ErrHandler

        With OFD1
            .Filter = "lvl (*.lvl)|*.lvl|bok (*.bok)|*.bok"
            .FileName = ""
            .Title = "Open lvl File"
            .DefaultExt = "lvl"
            .ShowDialog()
        End With
        MasterFile = OFD1.FileName

        With OFD1
            .Filter = "text files (*.txt)|*.txt"
            .FileName = ""
            .Title = "Open txt File"
            .DefaultExt = "txt"
            .ShowDialog()
        End With
        SlaveFile = OFD1.FileName

        FTA(MasterFile, arrLines, strFileType, errText, False)
        If errText <> "" Then GoTo ErrHandler

        FTA(SlaveFile, arrLogLines, strFileType, errText, False)
        If errText <> "" Then GoTo ErrHandler

        'get high and low probe heights
        For I = LBound(arrLines) To UBound(arrLines)
            ' Only the first B record supplies the probe heights: columns 71-73 for the lower and
            ' 75-77 for the upper, with a prompt when either is blank.
            If VB.Left(arrLines(I), 1) = "B" Then
                If Trim(Mid(arrLines(I), 71, 3)) <> "" Then
                    dlglvldefaults.txtLProbeHt.Text = Mid(arrLines(I), 71, 3)
                Else
                    dlglvldefaults.txtLProbeHt.Text = InputBox("Enter lower probe ht in meters:", "Default probe heights", "0.3")
                End If

                If Trim(Mid(arrLines(I), 75, 3)) <> "" Then
                    dlglvldefaults.txtUProbeHt.Text = Mid(arrLines(I), 75, 3)
                Else
                    dlglvldefaults.txtUProbeHt.Text = InputBox("Enter upper probe ht in meters:", "Default probe heights", "1.3")
                End If
                Exit For
            End If
        Next I

        For I = LBound(arrLines) To UBound(arrLines)
            If VB.Left(arrLines(I), 1) = "B" Then
                ' The date comes from columns 59-60, 61-62 and 57-58 with 20 prefixed, so 240315
                ' starting at column 57 gives 03/15/2024; later S records use it until the next B
                ' record.
                ObsDate = Mid(arrLines(I), 59, 2) & "/" & Mid(arrLines(I), 61, 2) & "/20" & Mid(arrLines(I), 57, 2)

                Mid(arrLines(I), 79, 1) = "O"

                If Trim(Mid(arrLines(I), 71, 3)) = "" Then
                    ' Blank heights on any B record are filled from the values gathered above,
                    ' with one decimal.
                    Mid(arrLines(I), 71, 3) = Fmt(dlglvldefaults.txtLProbeHt.Text, "0.0")
                End If

                If Trim(Mid(arrLines(I), 75, 3)) = "" Then
                    Mid(arrLines(I), 75, 3) = Fmt(dlglvldefaults.txtUProbeHt.Text, "0.0")
                End If

            ElseIf VB.Left(arrLines(I), 1) = "S" Then

                ' Start time is read from columns 62-65 and end time from 71-74, each as HHMM.
                HHMM = Mid(arrLines(I), 62, 2) & ":" & Mid(arrLines(I), 64, 2) & ":00"
                CrSt = CDate(ObsDate & " " & HHMM)
                HHMM = Mid(arrLines(I), 71, 2) & ":" & Mid(arrLines(I), 73, 2) & ":00"
                CrEn = CDate(ObsDate & " " & HHMM)
                ' A zero-length window is widened by moving the start 30 seconds earlier, so a
                ' reading up to 30 seconds before still counts.
                If CrSt = CrEn Then
                    CrSt = DateAdd("s", -30, CrSt)
                End If

                ' A is not reset between S records, so the log is read in time order and each scan
                ' resumes where the last stopped. The row that ends a scan by being later than
                ' CrEn is not stepped past, so the next S record checks it again.
                Do
                    If InStr(arrLogLines(A), vbTab) > 0 Then
                        Ss = True
                        Cols = Split(arrLogLines(A), vbTab)
                        ' A row whose first two columns are not dates keeps the TM of the row
                        ' before it.
                        If IsDate(Cols(0)) And IsDate(Cols(1)) Then TM = CDate(Cols(0) & " " & Cols(1))
                        If TM >= CrSt And TM <= CrEn Then
                            B = B + 1

                            ' Five-column rows take the upper value from column 3 and the lower
                            ' from column 4; other rows take them from columns 4 and 2. The sums
                            ' are divided by the count after each row, so rows of 20.1 and 20.4
                            ' give 20.25.
                            If UBound(Cols) = 4 Then
                                AvgTemp = CSng(AvgTemp + Val(Cols(3)))
                                AvgHt = CSng(AvgHt + Val(Cols(4)))
                            Else
                                AvgTemp = CSng(AvgTemp + Val(Cols(4)))
                                AvgHt = CSng(AvgHt + Val(Cols(2)))
                            End If

                            UpperT = AvgTemp / B
                            LowerT = AvgHt / B
                        End If

                        If TM > CrEn Then Exit Do
                    End If

                    If A = UBound(arrLogLines) Then Exit Do
                    A = A + 1
                Loop

            End If

            'INSERT TEMPS INTO BBKFILE
            If B > 0 Then
                ' Columns 50-54 get the lower value and 56-60 the upper, rounded to one decimal,
                ' so 23.46 becomes "23.5". The sums are cleared so the next S record starts fresh.
                Mid(arrLines(I), 50, 5) = Fmt(LowerT, "##0.0")
                Mid(arrLines(I), 56, 5) = Fmt(UpperT, "##0.0")
                C = C + 1
                AvgTemp = 0
                AvgHt = 0
                B = 0
            End If

        Next I


        ' Ss records whether any log line held a tab; without one the file is rejected before
        ' anything is written.
        If Ss = False Then
            errText = "No tab characters were found in temperature file!"
            GoTo ErrHandler
        End If

        frmEdit.Recompute(MasterFile, arrLines)

        ATF(MasterFile, arrLines, strFileType, errText, 0)
        If errText <> "" Then GoTo ErrHandler

        ' C counts the S records that received temperatures.
        MsgBox(C.ToString & " Temperatures inserted!")
        Exit Sub

ErrHandler:
        FileClose()
        Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox(Err.Description & vbNewLine & errText, MsgBoxStyle.Exclamation)
        SaveErrorInfo(Err.Description, errText, Name, "mnuInsertTempsFromHH306A.Click")
    End Sub
    ''' <summary>
    ''' Adds a fixed bias to the upper probe temperature in columns 56-60 of each S record that has
    ''' one, then saves the file in place.
    ''' </summary>
    Private Sub CorrectUpperProbeTempsToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCorrUpperT.Click
        Dim arrLines() As String
        Dim M As Double
        Dim N As Double
        Dim ErrMsg As String = ""
        Dim I As Integer
        Dim strFileType As String = ""
        Dim strBbkDir As String = ""
        Dim strFileName As String = ""

        ReDim arrLines(0)

        On Error GoTo ErrHandler

        ' A cancelled prompt gives 0, which passes the check; biases beyond plus or minus 1 are
        ' refused.
        M = Val(InputBox("Enter temperature bias correction for upper probe:", "Correct Upper Probe Temps", "0.0"))
        If Math.Abs(M) > 1 Then
            ErrMsg = "Invalid bias!"
            GoTo ErrHandler
        End If

        strBbkDir = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")

        ' Dialogs start in the saved BbkDirectory when it exists, otherwise at c:\.
        If My.Computer.FileSystem.DirectoryExists(strBbkDir) Then
            OFD1.InitialDirectory = strBbkDir
            SFD1.InitialDirectory = strBbkDir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .Filter = "lvl (*.lvl)|*.lvl|bok (*.bok)|*.bok"
            .FileName = ""
            .Title = "Open lvl File"
            .DefaultExt = "lvl"
            If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With

        ' LastDirectory receives the full path of the chosen file, not only its folder.
        SaveSetting(My.Application.Info.Title, "Settings", "LastDirectory", OFD1.FileName)

        strFileName = OFD1.FileName
        FTA(strFileName, arrLines, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then GoTo ErrHandler

        For I = LBound(arrLines) To UBound(arrLines)
            If VB.Left(arrLines(I), 1) = "S" Then
                ' Blank upper temperatures stay blank; 20.3 with a bias of -0.2 becomes 20.1.
                If Trim(Mid(arrLines(I), 56, 5)) <> "" Then
                    N = Val(Mid(arrLines(I), 56, 5))
                    N = N + M
                    Mid(arrLines(I), 56, 5) = Fmt4(CStr(N), "###.#")
                End If
            End If
        Next

        ATF(strFileName, arrLines, strFileType, ErrMsg, 0)
        If ErrMsg <> "" Then GoTo ErrHandler

        MsgBox("Done!")
        Exit Sub

ErrHandler:
        MsgBox(ErrMsg)
        Exit Sub

    End Sub
    ''' <summary>
    ''' Converts each selected file with R6toDat, writing the output beside it with .dat added to
    ''' the full name, so run1.r6 becomes run1.r6.dat.
    ''' </summary>
    Private Sub mnuConvertR6ToDat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuConvertR6ToDat.Click

        Dim Opt As Integer
        Dim PathName As String
        Dim R6FileName As String = ""
        Dim DatFileName As String = ""
        Dim ErrMsg As String = ""
        Dim X As String = ""

        On Error GoTo ErrHandler

        X = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "c:\")

        With OFD1
            .FileName = ""
            .Filter = "All Files (*.*)|*.*"
            .InitialDirectory = X
            ' Multiselect stays on for OFD1 after this handler returns.
            .Multiselect = True
            .Title = "Select R6 Files to convert"
            If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With

        ' The folder of the first selected file is saved, with a trailing backslash, as the start
        ' folder for next time.
        X = System.IO.Path.GetDirectoryName(OFD1.FileName) & "\"
        SaveSetting(My.Application.Info.Title, "Settings", "BbkDirectory", X)

        With dlgOptions
            .Option_0.Text = "SSNs"
            .Option_1.Text = "PIDs"
            .Option_2.Visible = False
            .Option_3.Visible = False
            .Option_4.Visible = False
            .Option_5.Visible = False
            .Option_6.Visible = False
            .ShowDialog()
        End With

        If dlgOptions.Tag = "" Then Exit Sub

        ' Only the first two choices are visible; Opt is 0 for SSNs, 1 for PIDs, and 2 when
        ' neither is checked.
        If dlgOptions.Option_0.Checked = True Then
            Opt = 0
        Else
            If dlgOptions.Option_1.Checked = True Then
                Opt = 1
            Else
                Opt = 2
            End If
        End If

        ' The progress bar advances one step per converted file.
        PB.Maximum = OFD1.FileNames.Length
        PB.Value = 0
        PB.Visible = True

        For Each PathName In OFD1.FileNames
            R6FileName = PathName
            DatFileName = PathName & ".dat"

            R6toDat(R6FileName, DatFileName, Opt, ErrMsg)
            ' A non-empty ErrMsg is treated as an error message. It stops the batch, but
            ' files converted before it keep their .dat output.
            If ErrMsg <> "" Then GoTo ErrHandler

            PB.Value = PB.Value + 1
        Next

        PB.Visible = False
        sbStatusBar.Items(0).Text = ""
        MsgBox("Done!")
        Exit Sub

ErrHandler:
        PB.Visible = False
        MsgBox(ErrMsg, MsgBoxStyle.Exclamation)

    End Sub

    ''' <summary>
    ''' Left empty, so clicking the File menu runs no code of its own.
    ''' </summary>
    Private Sub mnuFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFile.Click

    End Sub
End Class
