' These menu handlers on the main form rewrite fixed-column text files. PIDs from a restart file
' and stored positions are written into the observation file. A constraints list is turned into a
' KML file for Google Earth, and two dialogs handle elevations and program defaults. The
' observation rewrites all work the same way: read the file line by line, edit columns with Mid
' assignment, write every line to Bbk.tmp in the app-data folder, then delete the original and
' rename the temp file over it. Rows are matched by SSN against the shared Des array, and *30*
' rows whose designation disagrees are reported rather than changed. Errors go to a CancelPressed
' label that closes all files, shows the message and logs it with SaveErrorInfo.
Imports System.IO
Imports System.Net.Mail
Imports System.ComponentModel
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Management
Imports System.Threading.Thread

Imports VB = Microsoft.VisualBasic

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The handler makes two passes. First, restart lines set Pid(SSN) and, if the user agrees,
    ''' fill an empty PID in the .des record. Second, the observation file is rewritten with those
    ''' Pid values in its *30* rows.
    ''' </summary>
    Private Sub mnuAddPIDsRestart_Click(sender As System.Object, e As System.EventArgs) Handles mnuAddPIDsRestart.Click
        Dim Sup() As Short
        Dim counter As Short, temp As Short, cont As Boolean
        Dim CountHgz As Short
        Dim arrRestart() As String, strFileType As String = ""
        Dim File1 As Short, File2 As Short, Trans As String = "", Dir As String
        Dim Str As String = "", StrDesig As String = "", Mess As String = "", strPid As String = ""
        Dim strUID As String = ""
        Dim intSSN As Short, intCount As Short, intSeqNum As Short
        Dim DisplayMess As String = ""
        ReDim arrRestart(0) : Dir = ""
        On Error GoTo CancelPressed

        ' The last description directory seeds both dialogs, falling back to c:\ when that folder
        ' no longer exists.
        Dir = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", "")
        If DirectoryExists(Dir) = True Then
            OFD1.InitialDirectory = Dir
            SFD1.InitialDirectory = Dir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .Filter = "Load Restart Files (*.restart)|*.restart"
            .Title = "Open Restart File"
            .FileName = ""
            .DefaultExt = "restart"
            If .ShowDialog = DialogResult.Cancel Then Exit Sub
        End With

        Dim Response As Short
        Dim ReIndexed As Boolean

        ' MsgBox returns a MsgBoxResult, and it is compared with DialogResult.Yes by number, since
        ' both Yes values are 6.
        Response = MsgBox("Do you want to update .des file also?",
            vbYesNo, "Add PIDs from restart file")
        If Response = Windows.Forms.DialogResult.Yes Then
            ' ReIndex messages are shown but do not stop the run. ReIndexed alone decides whether
            ' .des records are written later.
            ReIndex(DesFile, Mess)
            If Mess <> "" Then MsgBox(Mess)
            ReIndexed = True
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Sup(0) is never filled, so mismatched SSNs start at index 1 and UBound(Sup) > 0 means at
        ' least one mismatch.
        ReDim Preserve Sup(0)
        Trans = OFD1.FileName
        ' A message from FTA jumps to the error label. Err.Description is empty there, so Mess
        ' carries the reason.
        FTA(Trans, arrRestart, strFileType, Mess, False)
        If Mess <> "" Then GoTo CancelPressed

        For counter = LBound(arrRestart) To UBound(arrRestart)
            Str = arrRestart(counter)
            ' A line is a station line only if columns 1-4 are nonblank, columns 5-6 are two
            ' spaces and columns 7-12 are nonblank. For example, "  12  AB1234 ..." gives SSN 12
            ' and PID "AB1234", with the designation in columns 15-54 and the UID in columns
            ' 67-74.
            If Trim$(VB.Left(Str, 4)) <> "" And Mid(Str, 5, 2) = "  " And Trim$(Mid(Str, 7, 6)) <> "" Then
                intSSN = Val(VB.Left(Str, 4))
                strPid = Mid(Str, 7, 6)
                StrDesig = Trim$(Mid(Str, 15, 40))
                strUID = Mid(Str, 67, 8)
                ' The PID is taken only when the restart designation equals the trimmed Des entry
                ' for that SSN, so a renumbered station does not receive another station's PID.
                If StrDesig = Trim$(Des(intSSN)) Then
                    Pid(intSSN) = strPid
                    If ReIndexed = True Then
                        ' ReadRecord loads the record into the shared Desc, and temp = 0 is
                        ' treated as success. The designation is checked again against the stored
                        ' record. An existing PID there is never overwritten, and intCount counts
                        ' only writes that returned no message.
                        ReadRecord(DesFile, temp, intSSN)
                        If temp = 0 And Trim$(VB.Left(Desc.Designation, 40)) = StrDesig Then
                            If Trim$(RemNull(Desc.Pid)) = "" Then
                                Desc.Pid = strPid
                                Desc.UID = strUID
                                WriteRecord(DesFile, intSSN, cont, Mess)
                                If Mess = "" Then intCount += 1
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' BbkObsFile is preferred and RstObsFile is the fallback. The same test is repeated after
        ' closing, so Bbk.tmp replaces whichever file was read.
        File1 = FreeFile()
        If FileExists(BbkObsFile) Then
            FileOpen(File1, BbkObsFile, OpenMode.Input)
        ElseIf FileExists(RstObsFile) Then
            FileOpen(File1, RstObsFile, OpenMode.Input)
        Else
            Mess = "File not found!"
            GoTo CancelPressed
        End If
        File2 = FreeFile()
        FileOpen(File2, gblAppDataFolder & "Bbk.tmp", OpenMode.Output)

        While Not EOF(File1)
            Str = LineInput(File1)
            ' Columns 7-10 hold the record type code.
            Select Case Mid(Str, 7, 4)
                Case "*30*"
                    intSSN = Val(Mid(Str, 11, 4))
                    If Trim$(Mid(Str, 15, 25)) = Trim$(VB.Left(Des(intSSN), 25)) Then
                        ' intSeqNum counts only rows whose PID columns were blank and now receive
                        ' a nonblank PID. Rows that already held a PID are overwritten without
                        ' being counted.
                        If Trim$(Pid(intSSN)) <> "" And Trim$(Mid(Str, 62, 6)) = "" Then
                            intSeqNum += 1
                        End If
                        ' Padding to 80 makes sure columns 62-67 exist before the Mid assignment
                        ' writes into them.
                        If Len(Str) < 80 Then Str = Str & Space(80 - Len(Str))
                        Mid$(Str, 62, 6) = Fmt3(Pid(intSSN), 6)
                    Else
                        ' A mismatched row is written out unchanged and its SSN is kept for the
                        ' report.
                        CountHgz += 1
                        ReDim Preserve Sup(CountHgz)
                        Sup(CountHgz) = intSSN
                    End If

                ' The designation in columns 24-53 is looked up with ReadRecDesig, which fills
                ' Desc. If a message comes back, the row passes through unchanged.
                Case "*90*", "*92*"
                    StrDesig = Trim$(Mid(Str, 24, 30))
                    ReadRecDesig(StrDesig, Mess)
                    If Mess = "" Then
                        ' The PID goes in columns 17-22, as in the .des path.
                        Mid(Str, 17, 6) = Fmt3(Desc.Pid, 6)
                    End If
            End Select
            ' Every line, edited or not, is copied, so the temp file is a complete replacement.
            PrintLine(File2, Str)
        End While

        ' Both files are closed before Kill and Rename, because open handles would block them.
        FileClose(File1, File2)
        If FileExists(BbkObsFile) Then
            Kill(BbkObsFile)
            Rename(gblAppDataFolder & "Bbk.tmp", BbkObsFile)
        ElseIf FileExists(RstObsFile) Then
            Kill(RstObsFile)
            Rename(gblAppDataFolder & "Bbk.tmp", RstObsFile)
        End If
        Cursor.Current = Cursors.Default

        If UBound(Sup) > 0 Then
            DisplayMess = "PIDs for the following SSNs were not inserted because" & vbCrLf &
                "the designations in the description file did not match" & vbCrLf &
                "those in the .hgz file: " & vbCrLf & vbCrLf
            For counter = 1 To UBound(Sup)
                DisplayMess = DisplayMess & Sup(counter) & "  " & Des(Sup(counter)) & vbCrLf
            Next
            MsgBox(DisplayMess, MsgBoxStyle.Critical, My.Application.Info.Title)
        End If

        ' The first count refers to observation-file rows and the second to .des records.
        MsgBox(intSeqNum.ToString & " PIDs added to file." & vbCrLf &
            intCount.ToString & " PIDs added to .des file.")

        Exit Sub

CancelPressed:
        ' FileClose with no arguments closes every file opened with FileOpen, including a
        ' half-written Bbk.tmp.
        FileClose()
        MsgBox(Err.Description & vbCrLf & Mess, MsgBoxStyle.Critical, "mnuAddPIDsRestart.Click")
        SaveErrorInfo(Err.Description, Mess, Me.Name, "mnuAddPIDsRestart.Click")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Each *30* row whose designation matches Des(Ssn) in its first 25 characters gets LatLon(Ssn)
    ''' in columns 68-80. Rows that do not match are listed in Supp.
    ''' </summary>
    Private Sub mnuAddPos_Click(sender As System.Object, e As System.EventArgs) Handles mnuAddPos.Click
        'Adds positions to the observation file
        Dim OldFile As Short, TempFile As Short
        Dim FName As String = "", Str As String = "", Ssn As Short
        Dim Dir As String = "", Mess As String = "", Mess2 As String = ""
        Dim CountSupp As Short
        Dim Supp() As Short
        ReDim Supp(0)

        On Error GoTo CancelPressed

        Dir = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", "")
        If Dir = "" Then Dir = "c:\"

        'Check if a descriptive file was opened
        If mnuEdit.Enabled = False Then
            GetDescripFname(Dir, FName, Mess)
            If Mess = "" Then Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Only BbkObsFile is read here. If it is missing, FileOpen raises an error that the label
        ' reports.
        OldFile = FreeFile()
        FileOpen(OldFile, BbkObsFile, OpenMode.Input)

        TempFile = FreeFile()
        FileOpen(TempFile, gblAppDataFolder & "Bbk.tmp", OpenMode.Output)

        Do Until EOF(OldFile)
            Str = LineInput(OldFile)
            If Mid(Str, 7, 4) = "*30*" Then
                Ssn = CShort(Val(Mid(Str, 11, 4)))
                If Trim$(Mid(Str, 15, 25)) = Trim$(VB.Left(Des(Ssn), 25)) Then 'Check to see if the SSNs and designations match
                    ' A Mid assignment never lengthens a string, so short lines are padded to 80.
                    If Len(Str) < 80 Then Str = Str & Space(80 - Len(Str))
                    ' A Mid assignment writes at most 13 characters, so a longer value is cut and
                    ' a padded line stays 80 wide.
                    Mid(Str, 68, 13) = LatLon(Ssn)
                Else
                    CountSupp += 1
                    ReDim Preserve Supp(CountSupp)
                    Supp(CountSupp) = Ssn
                End If
            End If
            PrintLine(TempFile, Str)
        Loop

        FileClose(OldFile, TempFile)
        Kill(BbkObsFile)
        Rename(gblAppDataFolder & "Bbk.tmp", BbkObsFile)
        Cursor.Current = Cursors.Default
        If CountSupp > 0 Then
            Mess2 = "Positions for the following SSNs were not inserted because" & vbCrLf &
                "the designations in the description file did not match" & vbCrLf &
                "those in the .hgz file: " & vbCrLf & vbCrLf
            ' CountSupp is reused as the loop counter once the mismatch test is done.
            For CountSupp = 1 To UBound(Supp)
                Mess2 = Mess2 & Supp(CountSupp) & "  " & Des(Supp(CountSupp)) & vbCrLf
            Next
            MsgBox(Mess2, MsgBoxStyle.Critical, My.Application.Info.Title)
        Else
            MsgBox("Positions added/changed!")
        End If

        Exit Sub

CancelPressed:
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuAddPos.Click")
        Exit Sub
    End Sub

    ''' <summary>
    ''' The constraints file is read into an array and the comparison file into one string. For each
    ''' line containing CONSTRAIN, the handler gathers residual, IDB and web tie data and writes a
    ''' placemark. The KML goes beside the constraints file and is then opened in Google Earth.
    ''' </summary>
    Private Sub mnuAViewConstraints_Click(sender As System.Object, e As System.EventArgs) Handles mnuAViewConstraints.Click

        Dim strComp As String = "", strCon As String = "", counter1 As Short
        Dim counter As Short, File As String = ""
        Dim File1 As Short, LatLon() As String, IdbDat() As String, HgzDat() As String, RowDat() As String
        Dim NewLine As String = "", Mess As String = ""
        Dim Dir As String = ""
        Dim strGpsSd As String = "", strGpsV As String = "", Designation As String = "", strCompDat As String = ""
        Dim strSd As String = "", strV As String = "", strRmsV As String = "", strSsn As String = "", strFileType As String = ""
        Dim strPosFix As String = "", strLastRecvr As String = "", strRemark As String = "", strKmlFile As String = ""
        Dim KmlDesc As String = "", strName As String = ""
        Dim Ltr As String = "", strRemarks As String = "", Url As String = ""
        Dim arrInfo(5) As String


        ReDim LatLon(0)
        ReDim IdbDat(0)
        On Error GoTo CancelPressed

        Dir = GetSetting(My.Application.Info.Title, "Settings", "LastDirectory", "")
        If DirectoryExists(Dir) = True Then
            OFD1.InitialDirectory = Dir
            SFD1.InitialDirectory = Dir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        'Prompt for file names
        With OFD1
            .Filter = "txt (*.txt)|*.txt|all files (*.*)|*.*"
            .FileName = ""
            .Title = "Open Constraints File"
            .DefaultExt = "txt"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With
        ' strComp holds the constraints file and strCon the comparison file.
        strComp = OFD1.FileName
        SaveSetting(My.Application.Info.Title, "Settings", "LastDirectory", OFD1.FileName)

        With OFD1
            .Filter = "txt (*.txt)|*.txt|all files (*.*)|*.*"
            .FileName = ""
            .Title = "Open Comparison File"
            .DefaultExt = "txt"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With
        strCon = OFD1.FileName

        'Load Constraint file in the LatLon() array
        FTA(strComp, LatLon, strFileType, Mess, False)
        If Mess <> "" Then GoTo CancelPressed

        'Load comparison file into a string
        FTS(strCon, strCompDat, Mess)
        If Mess <> "" Then GoTo CancelPressed

        ' The last four characters, the extension, are replaced, so C:\a\con.txt becomes
        ' C:\a\con.kml. KmlDesc is that folder with a trailing backslash.
        File = VB.Left(strComp, Len(strComp) - 4) & ".kml"
        KmlDesc = Path.GetDirectoryName(File) & "\"
        File1 = FreeFile()
        FileOpen(File1, File, OpenMode.Output)

        GoogleHdr(File1, "0.7")
        'Bulk of Kml code
        For counter = LBound(LatLon) To UBound(LatLon)
            If InStr(1, LatLon(counter), "CONSTRAIN") > 0 Then
                ' The line is cut to start at CONSTRAIN, so columns count from the keyword: SSN in
                ' 15-20, designation in 22-31, remark code in 42 and fix flag in 49.
                LatLon(counter) = Mid(LatLon(counter), InStr(1, LatLon(counter), "CONSTRAIN"))
                strSsn = Mid(LatLon(counter), 15, 6)
                Designation = Trim$(Mid(LatLon(counter), 22, 10))
                strRemark = Mid(LatLon(counter), 42, 1)
                ' Remark codes without a mapping keep their original letter.
                Select Case strRemark
                    Case "A"
                        strRemark = "Adjusted"
                    Case "P"
                        strRemark = "Posted"
                    Case "H"
                        strRemark = "GPS"
                End Select
                strPosFix = Mid(LatLon(counter), 49, 1)
                'Find Position Error in Comparison File
                If InStr(1, strCompDat, strSsn) > 0 Then
                    ' The first occurrence of the ID anywhere in the comparison text is used. The
                    ' RMS value starts 39 characters before it and the designation 28 characters
                    ' before it, so an ID at position 100 gives RMS from columns 61-68 and
                    ' designation from columns 72-81. The designation found this way replaces the
                    ' constraint file's one.
                    strRmsV = Trim$(Mid(strCompDat, InStr(1, strCompDat, strSsn) - 39, 8))
                    Designation = Trim$(Mid(strCompDat, InStr(1, strCompDat, strSsn) - 28, 10))
                Else
                    strRmsV = "0.00"
                End If

                Call GetIDBData(strSsn, IdbDat, gblTimeOut, Mess)
                If Mess <> "" Then GoTo CancelPressed
                strName = IdbDat(2)

                ' IdbDat(31) and IdbDat(32) each hold a one-character code followed by a value,
                ' split at the first character.
                strSd = VB.Left(IdbDat(31), 1)
                strV = Mid(IdbDat(31), 2)
                strGpsV = VB.Left(IdbDat(32), 1)
                strGpsSd = Mid(IdbDat(32), 2)
                strRemarks = ""
                Url = BaseUrl & "/retrieveMarkData/bmties?pid=" & strSsn
                Call GetIntData(Url, strLastRecvr, gblTimeOut, 3, Mess) 'Up to 3 attempts
                If Mess <> "" Then GoTo CancelPressed
                ' Uppercasing makes the tag test case-insensitive. A row such as
                ' "<TR><TD>a</TD><TD>b</TD><TD>c</TD></TR>" splits into "a", "b" and
                ' "c</TD></TR>", so its third cell "c" is appended as a remark line.
                strLastRecvr = UCase(strLastRecvr)
                HgzDat = Split(strLastRecvr, vbNewLine, -1, CompareMethod.Binary)
                For counter1 = LBound(HgzDat) To UBound(HgzDat)
                    'Echo the remarks
                    If VB.Left(HgzDat(counter1), 8) = "<TR><TD>" Then
                        HgzDat(counter1) = Mid(HgzDat(counter1), 9)
                        RowDat = Split(HgzDat(counter1), "</TD><TD>", -1, CompareMethod.Binary)
                        RowDat(2) = Trim$(Replace(RowDat(2), "</TD></TR>", "", 1, -1, CompareMethod.Binary))
                        strRemarks = strRemarks & " " & RowDat(2) & vbCrLf
                    End If
                Next
                ' The label is the name with the RMS value in parentheses, for example "NAME
                ' (0.00)".
                Ltr = strName & " (" & strRmsV & ")"
                GooglePlacePt(File1, Ltr, strSsn, "", strSd, strV, strGpsV, strGpsSd, Designation, "", strPosFix, strRemark, "Web", "", arrInfo, "", "", "", "", "", strRemarks, KmlDesc, "", Mess)
            End If
        Next

        'Write out final Google Earth stuff
        PrintLine(File1, "  </Document>")
        PrintLine(File1, "</kml>")
        FileClose(File1)

        Call StartGoogleEarth(File, Mess)

        Exit Sub

CancelPressed:
        FileClose()
        MsgBox(Mess & vbCrLf & Err.Description)
        SaveErrorInfo(Err.Description, Mess, Me.Name, "mnuAViewConstraints.Click")
        Exit Sub
    End Sub

    ''' <summary>
    ''' When FType reports Unix text, the observation file is first converted with UTD, and a failed
    ''' conversion stops the handler. strFunction is set before SetUpForm and ShowDialog open the
    ''' list in ChgElev mode.
    ''' </summary>
    Private Sub mnuChangeElev_Click(sender As System.Object, e As System.EventArgs) Handles mnuChangeElev.Click
        Dim strDesc As String = ""
        Dim ErrMsg As String = ""

        On Error GoTo CancelPressed

        If FType(BbkObsFile) = "TEXT - UNIX" Then
            Call UTD(BbkObsFile, ErrMsg)
            If ErrMsg <> "" Then
                MsgBox(ErrMsg)
                Exit Sub
            End If
        End If

        frmListView.strFunction = "ChgElev"
        frmListView.SetUpForm()
        frmListView.ShowDialog()

        Exit Sub

CancelPressed:
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation, "mnuChangeElev.Click")
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "mnuChangeElev.Click")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Defaults are loaded, the setup dialog is shown, and a Tag of "Okay" means the user accepted.
    ''' CreateIniFile and then CheckLoadFiles run next. Any message makes the nested Ifs fall
    ''' through into CancelPressed, which shows it, since no Exit Sub comes before the label on that
    ''' path.
    ''' </summary>
    Private Sub mnuChgProgDefaults_Click(sender As System.Object, e As System.EventArgs) Handles mnuChgProgDefaults.Click
        Dim Mess As String = ""

        On Error GoTo CancelPressed

        frmSetup.SetupDefaults(Mess)
        If Mess = vbNullString Then
            frmSetup.ShowDialog()
            ' Cancel closes the form, as CreateIniFile does, and leaves both files as they are.
            If frmSetup.Tag <> "Okay" Then frmSetup.Close() : Exit Sub
            frmSetup.CreateIniFile(Mess)
            If Mess = vbNullString Then
                Call CheckLoadFiles(Mess)
                If Mess = vbNullString Then
                    MsgBox("Files created/changed")
                    frmSetup.Close()
                    Exit Sub
                End If
            End If
        End If

CancelPressed:
        FileClose()
        MsgBox(Err.Description & vbCrLf & Mess)
        SaveErrorInfo(Err.Description, Mess, Me.Name, "mnuChgProgDefaults.Click")
        Exit Sub
    End Sub

End Class
