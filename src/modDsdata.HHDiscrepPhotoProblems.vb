' Checks two kinds of survey-mark text files against validation rules and database records, writes
' a fixed-layout problem report for each and rewrites the input file in place. HHDiscrep loads the
' HH file and fetches database records in one batch for the first six characters of every line. It
' then checks each pipe-delimited line's fields and compares position and status with the matching
' record, blanks rejected lines and writes the rest back. ChkPhotoProblemFile lets the user pick a
' photo problem file, removes lines with invalid PIDs or repeated IID fields, and rewrites it.
' Both drive frmMain's progress bar and status label and return errors through ErrMsg, while
' GetLatLonFromArray pulls fixed-column coordinates for a PID out of arrDsDataIndex.
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Module modDsdata
    ' ###### GLOBAL VARIABLES ######
    ''' <summary>
    ''' Checks an HH file against the database. Problems go to strRptFName, and the file is
    ''' rewritten in place without the removed lines. Errors are returned through ErrMsg, not
    ''' raised.
    ''' </summary>
    Sub HHDiscrep(ByRef strHHFName As String,
                   ByRef strRptFName As String,
                   ByRef ErrMsg As String)

        ' Gets rid of duplicates and lines with invalid info.

        Dim arrDb() As String
        Dim arrIDB() As String
        Dim arrHH() As String
        Dim arrNewHH() As String
        Dim arrPIDS() As String
        Dim arrTst() As String
        Dim strPID As String
        Dim strLat83 As String
        Dim strLon83 As String
        Dim strSQL As String
        Dim strOrgCd As String
        Dim fnum As Short
        Dim intArrayIndex As Integer
        Dim intFirstArrayIndex As Integer
        Dim i, k As Integer
        Dim blnBadFile As Boolean
        Dim dblHHLat As Double
        Dim dblDBLat As Double
        Dim dblHHLon As Double
        Dim dblDBLon As Double
        Dim strTmp As String
        Dim intIDBIndex As Integer
        Dim dblDif As Double
        Dim strHPID As String = ""
        Dim strDesig As String = ""
        Dim strAgency As String = ""
        Dim strGPSLat As String = ""
        Dim strGPSLon As String = ""
        Dim strHHLat As String = ""
        Dim strHHLon As String = ""
        Dim strCode As String = ""
        Dim strPIDs As String = ""
        Dim strHorzProject As String = ""

        ReDim arrDb(0)
        ReDim arrIDB(0)
        ReDim arrHH(0)
        ReDim arrNewHH(0)

        On Error GoTo ErrorHandler

        ' FTA loads the file into arrHH, one element per line; a load error is left in ErrMsg and
        ' the routine returns before the report file is created.
        FTA(strHHFName, arrHH, "", ErrMsg)
        If ErrMsg <> "" Then
            Exit Sub
        End If

        With frmMain
            ' The bar's maximum is the last array index because the loop below sets PB.Value to
            ' the current index i.
            .PB.Maximum = UBound(arrHH)
            .PB.Value = 0
            .PB.Visible = True
            .ToolStripStatusLabel1.Text = "Checking HH file..."
        End With

        ' Set arrTst to contain only the PIDs.
        ReDim arrTst(UBound(arrHH))
        ' Column 0 of an HH line is the six-character PID, so the first six characters of each
        ' line are gathered for the single batch database lookup.
        For i = 0 To UBound(arrHH)
            arrTst(i) = Left(arrHH(i), 6)
        Next

        ' arrIDB comes back holding pipe-delimited database records; the loop below reads
        ' arrIDB(i) for HH line i, treating the two arrays as parallel by index.
        Call GetIDBDataForAllJson(arrTst, arrIDB, gblTimeOut, ErrMsg)
        If ErrMsg <> "" Then
            ' On a lookup failure FindProblemPid is handed the same PID list, and its findings in
            ' ErrMsg are returned under a heading; no report is written in this case.
            Call FindProblemPid(arrTst, ErrMsg)
            ErrMsg = "Problem Pids" & vbCrLf & ErrMsg
            Exit Sub
        End If
        ' arrTst is reused from here as the list of PIDs already seen; element 0 stays empty and
        ' the duplicate test skips it through the intFirstArrayIndex > 0 condition.
        ReDim arrTst(0)

        fnum = FreeFile()

        ' The report is opened for output, so an existing report of the same name is replaced.
        FileOpen(fnum, strRptFName, OpenMode.Output)
        PrintLine(fnum, "PID              PROBLEM")
        PrintLine(fnum, "")

        For i = LBound(arrHH) To UBound(arrHH)
            If Trim(arrHH(i)) <> "" Then
                frmMain.PB.Value = i
                ' Repeats are caught only when they sit next to each other or two lines apart;
                ' blanking the line here means the Split below yields an empty PID, so the line
                ' then goes through the PID check with that empty value.
                If i > 1 Then
                    If arrHH(i) = arrHH(i - 1) Then
                        arrHH(i) = ""
                        PrintLine(fnum, TAB(8), "Duplicate line found & removed.")
                    End If
                End If

                If i > 2 Then
                    If arrHH(i) = arrHH(i - 2) Then
                        arrHH(i) = ""
                        PrintLine(fnum, TAB(8), "Triplicate line found & removed.")
                    End If
                End If

                ' A line is PID|designation|latitude|longitude|code with an optional sixth agency
                ' field; the guard keeps arrPIDS(0) readable when Split returns no elements.
                arrPIDS = Split(arrHH(i), "|")
                If UBound(arrPIDS) = -1 Then
                    ReDim arrPIDS(1)
                End If
                ' strHPID keeps the PID as read, because the checks below blank arrPIDS(0) to mark
                ' a failure; later report lines for the same HH line then print an empty PID
                ' column, while the database comparison guarded by strHPID still runs.
                strHPID = arrPIDS(0)

                ' Lines with fewer than five fields never reach the field checks and are removed
                ' in the Else branch. Within this branch a failed check only reports and blanks
                ' arrPIDS(0); the HH line itself is dropped only where arrHH(i) is set to empty.
                If isValidPID(arrPIDS(0)) And UBound(arrPIDS) > 3 Then

                    For intFirstArrayIndex = LBound(arrTst) To UBound(arrTst)
                        If arrPIDS(0) = arrTst(intFirstArrayIndex) And intFirstArrayIndex > 0 Then
                            PrintLine(fnum, arrPIDS(0), TAB(8), "Duplicate PID found.")
                            arrPIDS(0) = ""
                        End If
                    Next

                    ' The PID is recorded even if the duplicate test just blanked it, so arrTst
                    ' grows by one entry for every line that reaches this point.
                    intArrayIndex = intArrayIndex + 1
                    ReDim Preserve arrTst(intArrayIndex)
                    arrTst(intArrayIndex) = arrPIDS(0)

                    If UBound(arrPIDS) < 4 Or UBound(arrPIDS) > 5 Then
                        PrintLine(fnum, arrPIDS(0), TAB(8), "Invalid format.")
                    End If

                    strTmp = arrPIDS(2)
                    ' Field 2 must start with N or S; Mid(strTmp, 2) strips that letter so
                    ' IsValidDMS sees only the DMS value, checked with a limit of 90 here and 360
                    ' for longitude below.
                    If Left(strTmp, 1) <> "N" And Left(strTmp, 1) <> "S" Then
                        PrintLine(fnum, arrPIDS(0), TAB(8), "N/S expected.  " & "(" & strTmp & ")")
                        arrPIDS(0) = ""
                    Else
                        If Not IsValidDMS(Mid(strTmp, 2), 90) Then
                            PrintLine(fnum, arrPIDS(0), TAB(8), "Invalid latitude. (" & strTmp & ")")
                            arrPIDS(0) = ""
                        End If
                    End If

                    strTmp = arrPIDS(3)
                    If Left(strTmp, 1) <> "E" And Left(strTmp, 1) <> "W" Then
                        PrintLine(fnum, arrPIDS(0), TAB(8), "E/W expected.  " & "(" & strTmp & ")")
                        arrPIDS(0) = ""
                    Else
                        If Not IsValidDMS(Mid(strTmp, 2), 360) Then
                            PrintLine(fnum, arrPIDS(0), TAB(8), "Invalid longitude. (" & strTmp & ")")
                            arrPIDS(0) = ""
                        End If
                    End If

                    strTmp = arrPIDS(4)
                    If strTmp <> "HH1" And strTmp <> "HH2" Then
                        PrintLine(fnum, arrPIDS(0), TAB(8), "Invalid HH code. (" & strTmp & ")  HH1 or HH2 expected.")
                        arrPIDS(0) = ""
                    End If

                    ' The hemisphere letter is removed and spaces trimmed before the NumDec
                    ' checks: HH1 positions need two decimal places and HH2 one, as the report
                    ' messages state.
                    strHHLat = Trim(Mid(arrPIDS(2), 2))
                    strHHLon = Trim(Mid(arrPIDS(3), 2))

                    If arrPIDS(4) = "HH1" Then
                        If Not NumDec(strHHLat, True) = 2 Then
                            PrintLine(fnum, arrPIDS(0), TAB(8), "Invalid Latitude. (" & strHHLat & ")  Two decimal places expected.")
                            arrPIDS(0) = ""
                        End If
                        If Not NumDec(strHHLon, True) = 2 Then
                            PrintLine(fnum, arrPIDS(0), TAB(8), "Invalid Longitude. (" & strHHLon & ")  Two decimal places expected.")
                            arrPIDS(0) = ""
                        End If
                    Else
                        If arrPIDS(4) = "HH2" Then
                            If Not NumDec(strHHLat, True) = 1 Then
                                PrintLine(fnum, arrPIDS(0), TAB(8), "Invalid Latitude. (" & strHHLat & ")  One decimal place expected.")
                                arrPIDS(0) = ""
                            End If
                            If Not NumDec(strHHLon, True) = 1 Then
                                PrintLine(fnum, arrPIDS(0), TAB(8), "Invalid Longitude. (" & strHHLon & ")  One decimal place expected.")
                                arrPIDS(0) = ""
                            End If
                        End If
                    End If

                    ' The agency field exists only on six-field lines, so five-field lines skip
                    ' the ChkOrganCode test.
                    If UBound(arrPIDS) = 5 Then
                        strTmp = Trim(arrPIDS(5))
                        If Not ChkOrganCode(strTmp) Then
                            PrintLine(fnum, arrPIDS(0), TAB(8), "Invalid agency code. (" & strTmp & ")")
                            arrPIDS(0) = ""
                        End If
                    End If
                    ' The database checks run only when a record exists at the same index. Field 2
                    ' is compared with the HH designation, 4 is passed to GetHORZProjects, 13, 15,
                    ' 33 and 35 are compared with single codes, 31 and 32 give the preferred
                    ' latitude and longitude and 29 and 30 their fallbacks.
                    If strHPID <> "" And i <= UBound(arrIDB) Then
                        arrDb = Split(arrIDB(i), "|")

                        If arrDb(4) = "" Then
                            PrintLine(fnum, arrPIDS(0), TAB(8), "No data returned from IDB")
                        End If

                        ' Only one of the CORS and RUNWAY removals can fire, since RUNWAY is
                        ' tested only when the designation lacks " CORS " with its surrounding
                        ' spaces.
                        If InStr(1, arrDb(2), " CORS ") > 0 Then
                            arrHH(i) = ""
                            PrintLine(fnum, arrPIDS(0), TAB(8), "CORS station - Removed.")
                        Else
                            If InStr(1, arrDb(2), "RUNWAY") > 0 Then
                                arrHH(i) = ""
                                PrintLine(fnum, arrPIDS(0), TAB(8), "RUNWAY station - Removed.")
                            End If
                        End If

                        If arrDb(2) <> arrPIDS(1) Then
                            Print(fnum, arrPIDS(0), TAB(8), "HH designation (" & arrPIDS(1))
                            PrintLine(fnum, ") does not match DB value (" & arrDb(2) & ")")
                            arrPIDS(0) = ""
                        End If

                        ' For a designation containing RESET with code DE, DS, DH or DO and NumDec
                        ' of field 31 below 5, GetHORZProjects fills strHorzProject using a
                        ' timeout of 30, and a non-blank result is reported.
                        If InStr(arrDb(2), "RESET") > 0 Then
                            If arrDb(15) = "DE" Or arrDb(15) = "DS" Or arrDb(15) = "DH" Or arrDb(15) = "DO" Then
                                If NumDec(arrDb(31), True) < 5 Then
                                    Call GetHORZProjects(arrDb(4), strHorzProject, 30, ErrMsg)
                                    If Trim(strHorzProject) <> "" Then
                                        PrintLine(fnum, arrPIDS(0), TAB(8), "Reset horiz mark has no associated obs")
                                    End If
                                End If
                            End If
                        End If

                        ' Three cases drop the line: field 33 is A; field 33 is O with field 35 X
                        ' and the HH code HH2; or NumDec of field 31 returns 5.
                        If arrDb(33) = "A" Then
                            arrHH(i) = ""
                            PrintLine(fnum, arrPIDS(0), TAB(8), "HH quality less than DB quality - Removed.")
                            arrPIDS(0) = ""
                        Else
                            If arrDb(33) = "O" And arrDb(35) = "X" And arrPIDS(4) = "HH2" Then
                                arrHH(i) = ""
                                PrintLine(fnum, arrPIDS(0), TAB(8), "HH quality less than DB quality - Removed.")
                                arrPIDS(0) = ""
                            Else
                                If NumDec(arrDb(31), True) = 5 Then
                                    arrHH(i) = ""
                                    PrintLine(fnum, arrPIDS(0), TAB(8), "HH quality less than DB quality - Removed.")
                                    arrPIDS(0) = ""
                                End If
                            End If
                        End If

                        ' Both positions are converted with DMSToRad; a DB value that converts to
                        ' zero counts as missing, so field 29 stands in for 31 and, further down,
                        ' field 30 for 32.
                        strTmp = Mid(arrPIDS(2), 2)
                        dblHHLat = DMSToRad(strTmp)
                        strTmp = Mid(arrDb(31), 2)
                        dblDBLat = DMSToRad(strTmp)
                        If dblDBLat = 0 Then
                            strTmp = Mid(arrDb(29), 2)
                            dblDBLat = DMSToRad(strTmp)
                        End If
                        If dblDBLat = 0 Then
                            PrintLine(fnum, arrPIDS(0), TAB(8), "Latitude not found in IDB")
                            arrPIDS(0) = ""
                        Else
                            dblDif = Math.Abs(dblDBLat - dblHHLat)
                            ' The tolerance is 10 arc-seconds: 10/3600 degree, about 0.00278
                            ' degree, passed through DegToRad so it is in the same unit as the
                            ' DMSToRad results.
                            If dblDif > DegToRad(10 / 3600) Then
                                Print(fnum, arrPIDS(0), TAB(8), "Latitude (" & arrPIDS(2))
                                PrintLine(fnum, ") is more than 10 seconds different from DB (" & arrDb(31) & ")")
                                arrPIDS(0) = ""
                            End If
                        End If

                        strTmp = Mid(arrPIDS(3), 2)
                        dblHHLon = DMSToRad(strTmp)
                        strTmp = Mid(arrDb(32), 2)
                        dblDBLon = DMSToRad(strTmp)
                        If dblDBLon = 0 Then
                            strTmp = Mid(arrDb(30), 2)
                            dblDBLon = DMSToRad(strTmp)
                        End If
                        If dblDBLon = 0 Then
                            PrintLine(fnum, arrPIDS(0), TAB(8), "Longitude not found in IDB")
                            arrPIDS(0) = ""
                        Else
                            dblDif = Math.Abs(dblDBLon - dblHHLon)
                            If dblDif > DegToRad(10 / 3600) Then
                                Print(fnum, arrPIDS(0), TAB(8), "Longitude (" & arrPIDS(3))
                                PrintLine(fnum, ") is more than 10 seconds different from DB (" & arrDb(32) & ")")
                                arrPIDS(0) = ""
                            End If
                        End If

                        ' 1/36000000 degree is 0.0001 arc-second, so the line is removed when both
                        ' latitude and longitude match the database to within that amount.
                        If (Math.Abs(dblDBLat - dblHHLat) < DegToRad(1 / 36000000)) And (Math.Abs(dblDBLon - dblHHLon) < DegToRad(1 / 36000000)) Then
                            arrHH(i) = ""
                            PrintLine(fnum, arrPIDS(0), TAB(8), "HH 83 Position same as IDB - Removed.")
                            arrPIDS(0) = ""
                        End If

                        ' For codes DE, DS, DH, H or B, field 13 equal to X removes the line; any
                        ' other value only adds an advisory report line and keeps it.
                        If arrDb(15) = "DE" Or arrDb(15) = "DS" Or arrDb(15) = "DH" Or Trim(arrDb(15)) = "H" Or Trim(arrDb(15)) = "B" Then
                            If arrDb(13) = "X" Then
                                arrHH(i) = ""
                                PrintLine(fnum, arrPIDS(0), TAB(8), "Horiz mark reported destroyed - Removed.")
                                arrPIDS(0) = ""
                            Else
                                PrintLine(fnum, arrPIDS(0), TAB(8), "Horiz mark - check to see if it was reset.")
                            End If
                        End If

                        ' RTrim strips all trailing spaces from a kept line before it is written
                        ' back.
                        If Right(arrHH(i), 1) = " " Then
                            arrHH(i) = RTrim(arrHH(i))
                        End If
                    End If
                Else
                    arrHH(i) = ""
                    ' Lines without a valid PID or with fewer than five fields land here and are
                    ' removed whatever their other fields hold.
                    PrintLine(fnum, Fmt3((arrPIDS(0)), 7) & "Invalid PID - Removed.")
                End If
            End If
        Next i

        FileClose(fnum)
        frmMain.PB.Visible = False
        frmMain.ToolStripStatusLabel1.Text = ""
        ' The original file goes to the Recycle Bin before RemBlanksInArray drops the blanked
        ' entries and ATF writes the remaining lines back under the same name with the DOS option.
        FileIO.FileSystem.DeleteFile(strHHFName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)

        RemBlanksInArray(arrHH, arrNewHH, ErrMsg)

        ATF(strHHFName, arrNewHH, "DOS", ErrMsg)

        Exit Sub

ErrorHandler:
        ' FileClose with no argument closes every file opened with FileOpen, including the report;
        ' Err.Description is put ahead of any message already in ErrMsg.
        FileClose()
        frmMain.PB.Value = 0
        frmMain.ToolStripStatusLabel1.Text = ""
        ErrMsg = Err.Description & vbCrLf & ErrMsg
        Exit Sub

    End Sub
    ''' <summary>
    ''' Lets the user pick a *pr.txt file, strips lines whose PID is invalid or whose IID repeats an
    ''' earlier kept line, writes a report beside it and rewrites the file; strRptFName is set here
    ''' and returned to the caller.
    ''' </summary>
    Sub ChkPhotoProblemFile(ByRef strRptFName As String,
                                   intTimeOut As Integer,
                                   ByRef ErrMsg As String)

        ' Gets rid of duplicates and lines with invalid info.

        Dim strIngFName As String
        Dim strCorFName As String
        Dim arrIng() As String
        Dim arrIDB() As String
        Dim arrTst() As String
        Dim arrSQL() As String
        Dim strPID As String
        Dim strLat83 As String
        Dim strLon83 As String
        Dim strSQL As String
        Dim strOrgCd As String
        Dim fnum As Short
        Dim intArrayIndex As Integer
        Dim intFirstArrayIndex As Integer
        Dim i, k As Integer
        Dim blnBadFile As Boolean
        Dim dblHHLat As Double
        Dim dblDBLat As Double
        Dim dblHHLon As Double
        Dim dblDBLon As Double
        Dim dblDif As Double
        Dim strHPID As String = ""
        Dim strIID As String = ""
        Dim strDesig As String = ""
        Dim strAgency As String = ""
        Dim strGPSLat As String = ""
        Dim strGPSLon As String = ""
        Dim strHHLat As String = ""
        Dim strHHLon As String = ""
        Dim strCode As String = ""
        Dim strPIDs As String = ""
        Dim arrPIDS() As String
        Dim strLastHHDirectory As String = ""
        Dim strAns As String

        ReDim arrIng(0)
        ReDim arrSQL(0)
        ReDim arrTst(0)

        On Error GoTo ErrorHandler

        'Get the file to check
        strLastHHDirectory = GetSetting(My.Application.Info.Title, "Settings", "LastHHDirectory", "")
        ErrMsg = ""

        With frmMain.OFD1
            .Filter = "Text Files (*pr.txt)|*pr.txt"
            .Title = "Check Photo Problem File"
            ' The last folder used comes from the application's saved settings, with c:\ used when
            ' that folder no longer exists.
            If Directory.Exists(strLastHHDirectory) Then
                .InitialDirectory = strLastHHDirectory
            Else
                .InitialDirectory = "c:\"
            End If
            .FileName = ""
            .DefaultExt = "txt"
            .ShowDialog()
            strIngFName = .FileName
        End With

        ' The chosen file's folder is saved as the starting folder for the next run.
        SaveSetting(My.Application.Info.Title, "Settings", "LastHHDirectory", System.IO.Path.GetDirectoryName(frmMain.OFD1.FileName))

        ' Both output names replace the last four characters, the .txt extension: abcpr.txt gives
        ' abcpr.rpt and abcpr.sql, with the whole SQL path lowercased.
        strRptFName = Left(strIngFName, (Len(strIngFName) - 4)) & ".rpt"
        strCorFName = LCase(Left(strIngFName, (Len(strIngFName) - 4))) & ".sql"

        FTA(strIngFName, arrIng, "", ErrMsg)

        If ErrMsg <> "" Then
            Exit Sub
        End If

        With frmMain
            .PB.Maximum = UBound(arrIng)
            .PB.Value = 0
            .PB.Visible = True
            .ToolStripStatusLabel1.Text = "Checking file..."
        End With

        ReDim arrTst(0)
        ReDim arrSQL(0)

        fnum = FreeFile()

        FileOpen(fnum, strRptFName, OpenMode.Output)
        PrintLine(fnum, "PID              PROBLEM")
        PrintLine(fnum, "")

        For i = LBound(arrIng) To UBound(arrIng)
            ' A file loaded as a single element is passed over entirely by the UBound(arrIng) <> 0
            ' test, and blank lines are skipped.
            If Trim(arrIng(i)) <> "" And UBound(arrIng) <> 0 Then
                frmMain.PB.Value = i
                ' Only a line identical to the one just before it, from the third element on, is
                ' caught here; the blanked line still goes through the PID test below.
                If i > 1 Then
                    If arrIng(i) = arrIng(i - 1) Then
                        arrIng(i) = ""
                        PrintLine(fnum, TAB(8), "Duplicate line found & removed.")
                    End If
                End If

                arrPIDS = Split(arrIng(i), "|")
                If UBound(arrPIDS) = -1 Then
                    ReDim arrPIDS(1)
                End If
                strHPID = arrPIDS(0)
                ' Five-field lines also fill the IID, designation, agency and code variables; the
                ' duplicate test itself reads arrPIDS(1) directly.
                If UBound(arrPIDS) = 4 Then
                    strIID = arrPIDS(1)
                    strDesig = arrPIDS(2)
                    strAgency = arrPIDS(3)
                    strCode = arrPIDS(4)
                End If

                If isValidPID(arrPIDS(0)) Then
                    ' Element 0 is never compared, and a line with no pipe has no IID to compare
                    ' or record.
                    If i > 0 And UBound(arrPIDS) > 0 Then

                        For intFirstArrayIndex = LBound(arrTst) To UBound(arrTst)
                            ' Duplicates are judged on field 1, the IID, so the line needs at least
                            ' two fields. arrTst(0) starts empty, which means a line with an empty
                            ' field 1 is always removed.
                            If arrPIDS(1) = arrTst(intFirstArrayIndex) Then
                                PrintLine(fnum, arrPIDS(1), TAB(8), "Duplicate IID found and removed.")
                                arrIng(i) = ""
                            End If
                        Next

                    End If
                    ' Only lines still present are added to arrTst, so a removed duplicate does
                    ' not become a reference for later lines.
                    If arrIng(i) <> "" And UBound(arrPIDS) > 0 Then
                        intArrayIndex = intArrayIndex + 1
                        ReDim Preserve arrTst(intArrayIndex)
                        arrTst(intArrayIndex) = arrPIDS(1)
                    End If
                Else
                    arrIng(i) = ""
                    ' A line with an invalid PID is removed whatever its other fields hold.
                    PrintLine(fnum, Fmt3((arrPIDS(0)), 6) & "Invalid PID - Removed.")
                End If
            End If
        Next i

        FileClose(fnum)
        frmMain.PB.Visible = False
        frmMain.ToolStripStatusLabel1.Text = ""
        ' The .sql file built from the chosen name is sent to the Recycle Bin; blanked lines are
        ' then handed to ATF as they are, without the RemBlanksInArray step HHDiscrep uses.
        FileIO.FileSystem.DeleteFile(strCorFName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)

        ATF(strIngFName, arrIng, "DOS", ErrMsg)

        Exit Sub

ErrorHandler:
        ' Closes all FileOpen files and hides the progress bar; the error text is put ahead of any
        ' message already in ErrMsg.
        FileClose()
        frmMain.PB.Visible = False
        frmMain.ToolStripStatusLabel1.Text = ""
        ErrMsg = Err.Description & vbCrLf & ErrMsg
        Exit Sub

    End Sub
    ''' <summary>
    ''' Scans arrDsDataIndex from the start and uses the first entry whose first six characters
    ''' equal strPID. Latitude is taken from 14 characters starting at position 12 and longitude
    ''' from 15 starting at 27, both 1-based, with every space removed; with no match strLat and
    ''' strLon keep the values they came in with.
    ''' </summary>
    Public Sub GetLatLonFromArray(ByRef strPID As String,
                                  ByRef strLat As String,
                                  ByRef strLon As String)

        Dim i As Integer

        For i = LBound(arrDsDataIndex) To UBound(arrDsDataIndex)
            If Left(arrDsDataIndex(i), 6) = strPID Then
                strLat = Mid(arrDsDataIndex(i), 12, 14)
                strLat = Replace(strLat, " ", "")
                strLon = Mid(arrDsDataIndex(i), 27, 15)
                strLon = Replace(strLon, " ", "")
                Exit For
            End If
        Next

    End Sub
End Module
