' Validates one vertical observation file that CreateBbkArray loads into bbk, writes every error
' and warning to a listing file, and then stamps the result into a *15* record and writes bbk back
' through ATF. A pre-pass over all records first gathers flags and the earliest and latest running
' dates. The header checks need them because the *10* record comes before the records it is
' compared with. The main pass dispatches on the two-digit record type in columns 8-9. State
' carries from record to record: the section flags, the *10* field dates, the *40* equipment,
' collimation and observer, and the last *41* or *42* running that a *43* must match. Fields are
' also checked against the shared description arrays (Des, Pid, LatLon, dtSet, Country, State,
' County) and against the instrument and rod lookups. After the pass come file-level checks:
' equipment database lookups, running-time overlaps from the sorted lstMainCorr, records lacking a
' *43*, per-point coverage and the totals.
Partial Module modChkVObs
  ''' <summary>
  ''' NumErrs and NumWarn are added to, not reset, so counts already in them are carried into the
  ''' totals and the stamped result. FileError is cleared at the start, set to 1 when the first
  ''' record lacks the "VERTOBS " tag, and set from Err.Number in the handler. blnHQEmp turns on the
  ''' PID comparison in *30* records and the equipment database lookups after the main pass.
  ''' </summary>
  Sub ChkVertObs(ByRef NumErrs As Integer, ByRef NumWarn As Integer, ByRef FileError As Integer, ByRef blnHQEmp As Boolean)
    ' ------------------------- CONSTANTS ------------------------- 
    Const HiDesig = 9999
    ' ------------------------- VARIABLES ------------------------- 
    Dim bbk(0) As String                       ' Holds lines of an entire bbk file
    Dim AllDescs(HighSSN) As String            ' Array containing descriptions (to check for duplicates)
    ' lstSeq(n) holds record n from column 7 onward, so record column c sits at position c - 6
    ' here. For example, the observer initials in record columns 78-80 are read back as lstSeq
    ' positions 72-74.
    Dim lstSeq() As String                     ' Array of the records read so far (from column 7)
    ' Entries start at index 1. The overlap pass prints the first 80 characters of an entry as the
    ' record and reads characters 81-88 as the instrument serial, so the Fmt3 part of each entry
    ' must fill exactly 80 characters.
    Dim lstMainCorr() As String                ' Array of *41* records with instrument, date and time
    ' SetupErr is indexed by RecNum, which is PtNum + 1, so the listing after the loop prints the
    ' record number of bbk(lin - 1) for a flag at lin.
    Dim SetupErr() As Boolean                  ' Records not followed by a *43* record
    Dim arrRods() As String                    ' Array of rod codes and serial numbers used
    ' Both equipment lists keep an empty element 0 from the ReDim(0) seed, and an entry is
    ' appended only when no element matches it. For that reason the database lookup loops after
    ' the main pass start at index 1.
    Dim arrInstruments() As String             ' Array of instrument codes and serial numbers
    Dim blnEnd30 As Boolean
    ' AllInDesc marks point numbers seen in *30* records. AllInRunning and AllInRunning2 mark
    ' point numbers seen as the starting and ending point of *41* and *42* records. The per-point
    ' pass after the loop compares these arrays to report points found in only one kind of record.
    Dim AllInDesc(HighSSN) As Boolean
    Dim AllInRunning2(HighSSN) As Boolean
    Dim AllInRunning(HighSSN) As Boolean
    ' AllLeveled is set by *30* and *41* records but not by *42*. It drives the runnings-count
    ' warning, the missing-description warning and the described-but-not-leveled list.
    Dim AllLeveled(HighSSN) As Boolean
    ' strCollValue keeps the *40* collimation value. The stadia branch of the following *41* warns
    ' when this value is non-zero while blnCorrApp is set.
    Dim strCollValue As String = ""
    Dim strCollCorr As String = ""
    Dim OtherRunDist As Double
    ' DSA holds the distance units of the current *41* or *42*. ConvToMt uses it both for this
    ' record's distance and for the earlier runnings it is compared with.
    Dim DSA As String = ""
    Dim SStad As Single
    ' RunDist carries the current running or crossing distance in metres, as the 5 km message
    ' implies. The *43* refraction check divides by it, so it reflects whichever *41* or *42* came
    ' last.
    Dim RunDist As Double
    ' ------------------------------------------------------------- 
    Dim BBKTime As DateTime, TStartField As DateTime
    ' TEndField starts as today. It becomes the *10* completion date at 23:59, so runnings on the
    ' last field day still fall inside the field-work range.
    Dim TEndField As DateTime, TempDate As DateTime
    Dim TCDate2402 As DateTime
    ' DtNow starts at today and MinDate at 1 January 1900, and the pre-pass narrows them to the
    ' earliest and latest *40* and *91* dates. MinDate is later reset and reused as the time of
    ' the last running within the current *40* group.
    Dim DtNow As DateTime, MinDate As DateTime
    ' LastDate holds the date and time of the previous *40*, for the chronology check between *40*
    ' records. RunDate holds the last *41* or *42* running date and time, which the following *43*
    ' must match.
    Dim LastDate As DateTime, RunDate As DateTime
    ' dtRunStart and dtLastRunEnd are used only in the overlap pass, which compares each sorted
    ' running's start time with the previous running's end time.
    Dim dtLastRunEnd As DateTime, dtRunStart As DateTime
    Dim RefCalDate As DateTime
    ' PreTempUpper and PreTempLower hold the *41* starting and ending temperatures in degrees C,
    ' whichever scale the record used. The *43* mean probe temperatures are compared with them.
    Dim PreTempLower As Single, PreTempUpper As Single
    Dim errtxt As String = ""
    Dim errFN As Short
    ' MinSSN and MaxSSN bound the point-number range that the per-point pass walks after the loop.
    ' MinSSN starts at HiDesig so that the first accepted point number lowers it.
    Dim MinSSN As Short, MaxSSN As Short
    Dim LowerProbeHeight As Single, MiddleProbeHeight As Single, UpperProbeHeight As Single
    Dim PtNum As Integer, lin As Integer
    Dim InstMfg As String = ""
    Dim SMStadiaIntercept As Single
    Dim UnitsPt40 As String = ""
    Dim lastLine As String = ""
    Dim SAz As Double, rdist As Double, BkAz As Double
    Dim SLat As Double, SLon As Double
    Dim ELat As Double, ELon As Double
    Dim PartNum As Short
    ' PrevRecNum holds the Val of the previous record's columns 1-6, so a decrease in record
    ' numbering can be reported.
    Dim PrevRecNum As Integer
    Dim RecNum As Integer
    ' TotalNum41 counts the *41* and *42* records that get a slot in lstMainCorr and is therefore
    ' that array's upper index.
    Dim TotalNum41 As Integer
    Dim NumRecs As Integer
    ' lstLNI is filled by BuildNeighbor after the main pass. The runnings-count check reads
    ' lstLNI(point, 10) for each point.
    Dim lstLNI(0, 0) As Short                  ' Array of adjacent lines of the same L-N interval in the same order in which they were observed
    Dim arrSTN(0) As String
    Dim arcc As Short
    Dim NextLine As String = ""
    ' LastOINIT holds the observer initials expected in the current *40* group, taken from columns
    ' 78-80 of the record that follows the *40*.
    Dim LastOINIT As String = ""
    ' OrderSurv is the *10* order of survey. A value of "3" relaxes several later checks: a blank
    ' class, the *40* collimation, time zone and time fields, the odd set-up warning, blank probe
    ' temperatures and the runnings count.
    Dim OrderSurv As String = ""
    Dim KeyLine As String = ""
    Dim CoStr As String = ""
    Dim strTemp As String = ""
    ' RecInd is the Val of columns 8-9. Val returns 0 for letters, so records whose type field
    ' holds letters, such as the job code in the first and ending records, fall into Case 0.
    Dim RecInd As Short
    Dim strRodOneMfg As String = ""
    Dim strRodTwoMfg As String = ""
    ' CountALL counts how often each point appears as the start or end of *41* and *42* records.
    ' The runnings-count check compares this count with lstLNI.
    Dim CountALL(HighSSN) As Short
    Dim strDate As String = ""
    Dim strBeginingTime As String = ""
    Dim strOrgName As String = ""
    Dim strFileType As String = ""
    ' LastChx holds columns 17-27 of the last *40*, the instrument code and serial. Chronology
    ' checks therefore only compare records taken with the same instrument.
    Dim LastChx As String = ""
    Dim strJobCode As String = ""
    Dim tTemp As Single
    Dim strTmp As String = ""
    Dim strGrpCode As String = ""
    Dim strRodOneCalDate As String = ""
    Dim strRodTwoCalDate As String = ""
    Dim BegTime As Double
    ' TCdec is the *40* collimation time in decimal hours; for example, 0730 gives 7 + 30/60 =
    ' 7.5. *41* start times must not fall before it.
    Dim TCdec As Double
    Dim TDec2402 As Double
    Dim EndTime As Double
    Dim SPSN As Short, NextSPSN As Short
    ' TempScale remembers the last temperature scale letter, so a switch between F and C in *41*
    ' or *43* records draws a warning.
    Dim TempScale As String = ""
    Dim RESTZ As String = ""
    Dim ChangeZone As String = ""
    Dim datum As String = ""
    Dim LS As String = ""
    Dim WindCode As String
    Dim SunCode As String
    Dim StadiaCode As String
    Dim rejection As String
    ' blnR10, blnRodRec, blnR41, blnR42 and blnR43 record which kinds of record have appeared
    ' since the last *10*. The *10* record clears them, and a *30* that follows any of the later
    ' kinds is reported out of order.
    Dim blnR10 As Boolean, blnRodRec As Boolean
    Dim blnR41 As Boolean, blnR42 As Boolean, blnR43 As Boolean
    Dim blnCmtDesOK As Boolean
    Dim blnDL As Boolean
    ' blnCorrApp is set when a *15* record contains "AND STORED INTERNALLY". A non-zero *40*
    ' collimation used with stadia intercepts then draws a warning.
    Dim blnCorrApp As Boolean
    Dim Daylight As Boolean
    ' blnHasLatLon is set in the pre-pass when any *30* has columns 68-80 filled. The *10*
    ' position code in column 80 must agree with it.
    Dim blnHasLatLon As Boolean
    ' blnR11 and blnR12 are set in the pre-pass when any *11* or *12* exists anywhere. The
    ' missing-record checks set them True after the first report, so each missing title is
    ' reported once.
    Dim blnR11 As Boolean, blnR12 As Boolean
    ' blnLab is set in the pre-pass when any line contains "RELEVELING". The *10* record then
    ' warns if its releveling code is blank.
    Dim blnLab As Boolean
    ' blnRiverCrossing is set when a *40* is followed by a *42*, and nothing clears it. Once it is
    ' set, the *42* start-time checks against collimation and 0500 are skipped for the rest of the
    ' file.
    Dim blnRiverCrossing As Boolean
    ' blnTC is set in the pre-pass when any *91* record exists. It waives many blank-field errors
    ' in the header and *10* records, as well as the end-of-file termination and job code checks.
    Dim blnTC As Boolean
    ' --------------------------------------------------------- 
    On Error GoTo ErrHandler
    ' With MinSSN at HiDesig and MaxSSN at 0, the per-point loop after the main pass runs no
    ' iterations if no point number is ever accepted.
    MinSSN = HiDesig
    MaxSSN = 0
    FileError = 0
    DtNow = Today
    MinDate = CDate("1/01/1900")
    TEndField = Today
    ReDim arrRods(0)
    ReDim arrInstruments(0)
    ' 
    ' --------------------------------------------------------------- 
    '                           START OF PROGRAM 
    ' --------------------------------------------------------------- 
    ' 
    CreateBbkArray(bbk, AllDescs, errtxt)
    With frmMain
      .PB.Maximum = UBound(bbk)
      .PB.Value = 0
      .PB.Visible = True
      .sbStatusBar.Items(0).Text = "Checking bbk file"
    End With
    ' A non-empty errtxt from CreateBbkArray jumps straight to the handler. No exception was
    ' raised, so Err.Number is 0 and FileError ends as 0, while errtxt carries the reason to
    ' SaveErrorInfo.
    If errtxt <> "" Then
      GoTo ErrHandler
    End If
    ' In the pre-pass, the *10* record comes before the *30*, *40* and *91* records it is checked
    ' against, so the flags and date range its checks need are gathered from the whole file before
    ' any checking starts.
    For PtNum = LBound(bbk) To UBound(bbk)
      strTemp = bbk(PtNum)
      If InStr(1, strTemp, "RELEVELING") > 0 Then
        blnLab = True
      End If
      If Mid(strTemp, 8, 2) = "11" Then
        blnR11 = True
      End If
      If Mid(strTemp, 8, 2) = "12" Then
        blnR12 = True
      End If
      If Mid(strTemp, 8, 2) = "15" Then
        blnCmtDesOK = True
      End If
      If Mid(strTemp, 8, 2) = "30" Then
        If Trim(Mid(strTemp, 68, 13)) <> "" Then
          blnHasLatLon = True
        End If
      End If
      If Mid(strTemp, 8, 2) = "40" Then
        ' *40* dates are YYMMDD in columns 11-16 and are rearranged month/day/year for CDate; for
        ' example, "230415" becomes "04/15/23". Valid dates raise MinDate to the latest and lower
        ' DtNow to the earliest.
        strDate = Mid(strTemp, 13, 2) & "/" & Mid(strTemp, 15, 2) & "/" & Mid(strTemp, 11, 2)
        If IsDate(strDate) Then
          If CDate(strDate) > MinDate Then
            MinDate = CDate(strDate)
          End If
          If CDate(strDate) < DtNow Then
            DtNow = CDate(strDate)
          End If
        End If
      End If
      If Mid(strTemp, 8, 2) = "91" Then
        blnTC = True
        ' *91* dates are read from columns 65-70 with the same YYMMDD rearrangement, so they widen
        ' the same date range as *40* dates.
        strDate = Mid(strTemp, 67, 2) & "/" & Mid(strTemp, 69, 2) & "/" & Mid(strTemp, 65, 2)
        If IsDate(strDate) Then
          If CDate(strDate) > MinDate Then
            MinDate = CDate(strDate)
          End If
          If CDate(strDate) < DtNow Then
            DtNow = CDate(strDate)
          End If
        End If
      End If
    Next PtNum
    ' The listing is named after the input file. BbkObsFile loses its last four characters, so
    ' "job.bbk" becomes "job_hgz.err"; RstObsFile loses its last six.
    If Trim(BbkObsFile) <> "" Then
      ErrFile = Left(BbkObsFile, Len(BbkObsFile) - 4) & "_hgz.err"
    Else
      ErrFile = Left(RstObsFile, Len(RstObsFile) - 6) & "_hgz.err"
    End If
    ' Print leaves the first header line open, so the PrintLine below completes "(Version
    ' Major.Minor.revision)". For example, major 3 and minor 7 print as "3.07" before
    ' ".revision)".
    errFN = CShort(FreeFile())
    FileOpen(errFN, ErrFile, OpenMode.Output)
    Print(errFN, "MELVOLIO CHECK (Version " & Format(My.Application.Info.Version.Major, "#0") & "." & Format(My.Application.Info.Version.Minor, "00"))
    PrintLine(errFN, "." & gblRevision & ")")
    PrintLine(errFN, "LISTING FILE for: " & BbkObsFile)
    PrintLine(errFN, "STARTED: " & Format(Now, "HH:mm:ss") & " " & Format(Today, "dddd, dd MMMM yyyy"))
    PrintLine(errFN, New String("-"c, 80))
    ' Both arrays restart with a single unused element 0. They are then grown per record so that
    ' data sits at index RecNum.
    ReDim lstMainCorr(0)
    ReDim SetupErr(0)
    ' In the main pass, each record is checked on its own and against state left by earlier
    ' records. lastLine keeps the previous record; on the first iteration it holds the last line
    ' left by the pre-pass. NextLine holds the following record and is empty at the end.
    For PtNum = LBound(bbk) To UBound(bbk)
      lastLine = strTemp
      strTemp = bbk(PtNum)
      If PtNum < UBound(bbk) Then
        NextLine = bbk(PtNum + 1)
      Else
        NextLine = ""
      End If
      RecNum = PtNum + 1
      ' Record numbers in columns 1-6 must not decrease. A zero or non-numeric number is skipped,
      ' and because PrevRecNum then takes 0, the next record passes this check.
      If Val(Left(bbk(PtNum), 6)) > 0 And Val(Left(bbk(PtNum), 6)) < PrevRecNum Then
        errtxt = "Record number not sequential."
        Call PrntErr(errFN, strTemp, 1, 6, RecNum, errtxt, NumErrs)
      End If
      PrevRecNum = CInt(Val(Left(bbk(PtNum), 6)))
      ' RecNum runs to one past the last index, which is the Maximum set above, so this guard
      ' keeps Value within Maximum.
      If RecNum < frmMain.PB.Maximum Then
        frmMain.PB.Value = RecNum
      End If
      ' For an over-long record, the error marks the excess text starting at column 81.
      If Len(strTemp) > 80 Then
        errtxt = "Record length exceeds 80 characters"
        Call PrntErr(errFN, strTemp, 81, Len(strTemp) - 80, RecNum, errtxt, NumErrs)
      End If
      ReDim Preserve lstSeq(RecNum)
      ReDim Preserve SetupErr(RecNum)
      lstSeq(RecNum) = Mid(strTemp, 7)
      If Trim(strTemp) = "" Then
        errtxt = "Line " & Str(RecNum) & " blank"
      Else
        ' Columns 7 and 10 must both hold "*", framing the two-digit record type in columns 8-9.
        If Mid(strTemp, 7, 1) <> "*" Then
          errtxt = "'*' Expected"
          Call PrntErr(errFN, strTemp, 7, 1, RecNum, errtxt, NumErrs)
        End If
        If Mid(strTemp, 10, 1) <> "*" Then
          errtxt = "'*' Expected"
          Call PrntErr(errFN, strTemp, 10, 1, RecNum, errtxt, NumErrs)
        End If
      End If
      ' The observer initials expected for a *40* group are read from columns 78-80 of the line
      ' after the *40*.
      If Mid(strTemp, 7, 4) = "*40*" And PtNum < UBound(bbk) Then
        LastOINIT = Mid(bbk(PtNum + 1), 78, 3)
      End If
      ' The current record from column 7 onward is compared with every earlier record; UBound - 1
      ' excludes the current record itself. UnitsPt40 follows the initials of the latest *41*
      ' passed in the scan. A match is reported only when those initials equal LastOINIT, the
      ' record is not *90*, and the next record is not *42*.
      If RecNum > 1 Then
        For lin = 1 To UBound(lstSeq) - 1
          If Mid(lstSeq(lin), 1, 4) = "*41*" Then UnitsPt40 = Mid(lstSeq(lin), 72, 3)
          If lstSeq(lin) = Mid(strTemp, 7) And LastOINIT = UnitsPt40 Then
            If Mid(strTemp, 7, 4) <> "*90*" And Mid(strTemp, 7, 4) <> "" And Mid(NextLine, 7, 4) <> "*42*" Then
              errtxt = " Duplicate record"
              Call PrntErr(errFN, strTemp, 7, 74, RecNum, errtxt, NumErrs)
            End If
          End If
        Next lin
      End If
      ' The first record must carry "VERTOBS " in columns 11-18. Otherwise FileClose with no
      ' arguments closes every open file, including the new listing, the input path is cleared,
      ' FileError becomes 1, and the routine returns before any other check.
      If RecNum = 1 Then
        If Mid(strTemp, 11, 8) <> "VERTOBS " Then
          FileClose()
          MsgBox("Invalid Vertical Observation File Or" & vbCrLf & "Dataset Identification record missing", MsgBoxStyle.OkOnly, My.Application.Info.Title)
          BbkObsFile = ""
          FileError = 1
          Exit Sub
        End If
        ' strJobCode is later compared with the ending record and with any letter-coded record
        ' found mid-file in Case 0.
        strJobCode = Mid(strTemp, 8, 2)
        LS = Mid(strTemp, 8, 1)
        If Not IsAlpha(LS) Then
          errtxt = "Must be A-Z"
          Call PrntErr(errFN, strTemp, 8, 1, RecNum, errtxt, NumErrs)
        End If
        LS = Mid(strTemp, 9, 1)
        If Not IsAlphaNum(LS) Then
          errtxt = "Must be A-Z, 0-9"
          Call PrntErr(errFN, strTemp, 9, 1, RecNum, errtxt, NumErrs)
        End If
        If Trim(Mid(strTemp, 19, 6)) = "" Then
          errtxt = "Agency abbreviation blank"
          Call PrntErr(errFN, strTemp, 19, 6, RecNum, errtxt, NumErrs)
          strDate = Mid(strTemp, 19, 6)
        Else
          If Not ChkOrganCode(Mid(strTemp, 19, 6)) Then
            errtxt = "Invalid submission agency abbreviation"
            Call PrntErr(errFN, strTemp, 19, 6, RecNum, errtxt, NumErrs)
          End If
        End If
        If Trim(Mid(strTemp, 25, 40)) <> "" Then
          strOrgName = Mid(strTemp, 25, 40)
          LS = Mid(strTemp, 19, 6)
          ' When the name in columns 25-64 does not match the code, GetAgcyGrpCode supplies the
          ' expected name, and its first 42 characters are quoted in the warning.
          If Not DoesONameMatchOCode(strOrgName, LS) Then
            LS = Mid(strTemp, 19, 6)
            Call GetAgcyGrpCode(LS, strGrpCode, strTmp)
            errtxt = "Submitting agency name does Not match abbreviation" & vbCrLf & Space(23) & "'" & Left(strTmp, 42) & "' expected"
            Call PrntWarn(errFN, strTemp, 25, 42, RecNum, errtxt, NumWarn)
          End If
        End If
        ' The datum in columns 67-68 must be one of the listed codes, or blank when blnTC is set.
        ' datum is reused for the *10* state checks and the *30* latitude and longitude checks.
        datum = Trim(Mid(strTemp, 67, 2))
        Select Case datum
          Case "29", "55", "85", "88", "LT", "PR", "AS", "GU", "VI", "NM"
          Case "  ", ""
            If Not blnTC Then
              errtxt = "Vertical datum expected"
              Call PrntErr(errFN, strTemp, 67, 2, RecNum, errtxt, NumErrs)
            End If
          Case Else
            errtxt = "Invalid starting height datum"
            Call PrntErr(errFN, strTemp, 67, 2, RecNum, errtxt, NumErrs)
        End Select
        If Trim(Mid(strTemp, 73, 8)) = "" Then
          errtxt = "Data set creation date blank"
          Call PrntErr(errFN, strTemp, 73, 8, RecNum, errtxt, NumErrs)
        Else
          LS = Mid(strTemp, 73, 8)
          ' The creation date is YYYYMMDD in columns 73-80, and an embedded space is rejected even
          ' when isValidDate accepts it. It is rearranged for CDate, so "20230415" becomes
          ' "04/15/2023".
          If Not isValidDate(LS) Or InStr(1, Mid(strTemp, 73, 8), " ") > 0 Then
            errtxt = "Invalid data set creation date"
            Call PrntErr(errFN, strTemp, 73, 8, RecNum, errtxt, NumErrs)
          Else
            BBKTime = CDate(Mid(strTemp, 77, 2) & "/" & Mid(strTemp, 79, 2) & "/" & Mid(strTemp, 73, 4))
            ' Here MinDate still holds the latest running date from the pre-pass, so a dataset
            ' created before its last running draws a warning. DateDiff with Year counts
            ' calendar-year boundaries, so a December creation date checked in January already
            ' counts as one year; a future year is an error.
            If BBKTime < MinDate Then
              errtxt = "Dataset creation date before date of last running (" & Format(MinDate, "yyyyMMdd") & ")"
              Call PrntWarn(errFN, strTemp, 73, 8, RecNum, errtxt, NumWarn)
            ElseIf DateDiff(DateInterval.Year, BBKTime, Today) > 30 Then
              errtxt = "Dataset creation date more than 30 years ago"
              Call PrntWarn(errFN, strTemp, 73, 8, RecNum, errtxt, NumWarn)
            ElseIf DateDiff(DateInterval.Year, BBKTime, Today) < 0 Then
              errtxt = "Invalid data set creation date"
              Call PrntErr(errFN, strTemp, 73, 8, RecNum, errtxt, NumErrs)
            End If
          End If
        End If
      End If
      RecInd = CShort(Val(Mid(strTemp, 8, 2)))
      Select Case RecInd
        Case 0
          ' A letter-coded record equal to the job code is an ending record. It is reported unless
          ' it is the first line or one of the last two lines.
          If Mid(strTemp, 8, 2) = strJobCode And PtNum > LBound(bbk) And PtNum < UBound(bbk) - 1 Then
            errtxt = "Ending record out of order or ending line is blank"
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
        ' *10* opens a section. Clearing the section flags lets the following *30* and *40*
        ' records check that they come after this *10* and in the right order.
        Case 10
          blnR10 = True
          blnEnd30 = False
          blnRodRec = False
          blnR41 = False
          blnR42 = False
          blnR43 = False
          ' The type of the previous record must not be higher than this one, so header records
          ' must appear in ascending type order.
          If Val(Mid(bbk(PtNum - 1), 8, 2)) > RecInd Then
            errtxt = "Record out of order."
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
          ' The accession field is columns 11-18: the letter L or W in column 11, then a numeric
          ' value in columns 12-18.
          If Trim(Mid(strTemp, 11, 8)) = "" Then
            errtxt = "Accession number blank"
            Call PrntErr(errFN, strTemp, 11, 1, RecNum, errtxt, NumErrs)
          Else
            If Mid(strTemp, 11, 1) <> "L" And Mid(strTemp, 11, 1) <> "W" Then
              errtxt = "Accession type <> 'L' or 'W'"
              Call PrntErr(errFN, strTemp, 11, 1, RecNum, errtxt, NumErrs)
            End If
            If Not IsNumeric(Trim(Mid(strTemp, 12, 7))) Then
              errtxt = "Invalid accession number"
              Call PrntErr(errFN, strTemp, 12, 7, RecNum, errtxt, NumErrs)
            End If
          End If
          ' The part number in columns 19-22 must be numeric without a leading zero, and "1" draws
          ' a warning. PartNum keeps its earlier value when the field is blank or rejected, and a
          ' later *30* requires a *12* whenever PartNum exceeds 1.
          strTmp = Trim(Mid(strTemp, 19, 4))
          If strTmp <> "" Then
            If Not IsNumeric(strTmp) Then
              errtxt = "Invalid part number"
              Call PrntErr(errFN, strTemp, 19, 4, RecNum, errtxt, NumErrs)
            Else
              If Left(strTmp, 1) = "0" Then
                errtxt = "Part number cannot begin with '0'"
                Call PrntErr(errFN, strTemp, 19, 4, RecNum, errtxt, NumErrs)
              Else
                PartNum = CShort(Val(Mid(strTemp, 19, 4)))
              End If
            End If
            If PartNum = 1 Then
              errtxt = "Leave the part number blank if there is only one part to " & vbCrLf & Space(6) & "the project."
              Call PrntWarn(errFN, strTemp, 19, 4, RecNum, errtxt, NumWarn)
            End If
          End If
          ' A blank releveling code in column 23 only warns, and only when the pre-pass saw
          ' "RELEVELING". Any value other than blank or "R" is an error.
          If Mid(strTemp, 23, 1) = " " And blnLab Then
            errtxt = "Releveling code blank and 'releveling' found in comment"
            Call PrntWarn(errFN, strTemp, 23, 1, RecNum, errtxt, NumWarn)
          ElseIf Mid(strTemp, 23, 1) <> " " And Mid(strTemp, 23, 1) <> "R" Then
            errtxt = "Invalid releveling code"
            Call PrntErr(errFN, strTemp, 23, 1, RecNum, errtxt, NumErrs)
          End If
          ' The field work start date is YYYYMMDD in columns 24-31. It draws a warning when it
          ' falls after the earliest running date DtNow or differs from it by more than one day,
          ' and another warning when it falls after the dataset creation date.
          If Trim(Mid(strTemp, 24, 8)) = "" Then
            errtxt = "Field work start date blank"
            Call PrntErr(errFN, strTemp, 24, 8, RecNum, errtxt, NumErrs)
          Else
            LS = Mid(strTemp, 24, 8)
            If Not isValidDate(LS) Then
              errtxt = "Invalid field work start date"
              Call PrntErr(errFN, strTemp, 24, 8, RecNum, errtxt, NumErrs)
            Else
              TStartField = CDate(Mid(strTemp, 28, 2) & "/" & Mid(strTemp, 30, 2) & "/" & Mid(strTemp, 24, 4))
              If TStartField > DtNow Then
                errtxt = "Start of field work after date of first running" & vbCrLf & "     (" & Format(DtNow, "yyyyMMdd") & ")"
                Call PrntWarn(errFN, strTemp, 24, 8, RecNum, errtxt, NumWarn)
              ElseIf Math.Abs(DateDiff(DateInterval.DayOfYear, DtNow, TStartField)) > 1 Then
                errtxt = "Start of field work different from date of first running" & vbCrLf & "      (" & Format(DtNow, "yyyyMMdd") & ")"
                Call PrntWarn(errFN, strTemp, 24, 8, RecNum, errtxt, NumWarn)
              End If
              If TStartField > BBKTime Then
                errtxt = "Start of field work after dataset creation date"
                Call PrntWarn(errFN, strTemp, 24, 8, RecNum, errtxt, NumWarn)
              End If
            End If
          End If
          If Trim(Mid(strTemp, 32, 8)) = "" Then
            errtxt = "Field work completion date blank"
            Call PrntErr(errFN, strTemp, 32, 8, RecNum, errtxt, NumErrs)
          ElseIf Len(Trim(Mid(strTemp, 32, 8))) = 4 Then
            errtxt = "Invalid field work completion date"
            Call PrntErr(errFN, strTemp, 32, 8, RecNum, errtxt, NumErrs)
            strTmp = Mid(strTemp, 32, 4) & "1230"
            If isValidDate(strTmp) Then
              TEndField = CDate(Mid(strTmp, 5, 2) & "/" & Mid(strTmp, 7, 2) & "/" & Left(strTmp, 4) & " 23:59")
            End If
          Else
            LS = Mid(strTemp, 32, 8)
            If Not isValidDate(LS) Then
              errtxt = "Invalid field work completion date"
              Call PrntErr(errFN, strTemp, 32, 8, RecNum, errtxt, NumErrs)
            Else
              ' The completion date in columns 32-39 gets the time 23:59, so runnings at any time
              ' on that day pass the later TEndField comparison.
              TEndField = CDate(Mid(strTemp, 36, 2) & "/" & Mid(strTemp, 38, 2) & "/" & Mid(strTemp, 32, 4) & " 23:59")
            End If
          End If
          ' Only the first failing comparison is reported: start after completion, then completion
          ' before the last running from the pre-pass, then completion more than 9 years from the
          ' creation date.
          If TStartField > TEndField Then
            errtxt = "Field work completion date comes before start date"
            Call PrntErr(errFN, strTemp, 24, 16, RecNum, errtxt, NumErrs)
          ElseIf TEndField < MinDate Then
            errtxt = "Field work completion date before date of last running (" & Format(MinDate, "yyyyMMdd") & ")"
            Call PrntErr(errFN, strTemp, 32, 8, RecNum, errtxt, NumErrs)
          ElseIf Math.Abs(DateDiff(DateInterval.Year, TEndField, BBKTime)) > 9 Then
            errtxt = "Field work completion date more than 9 years different from dataset creation"
            Call PrntWarn(errFN, strTemp, 32, 8, RecNum, errtxt, NumWarn)
          End If
          ' MinDate has served its header checks by this point. It is reset so that it can hold
          ' the time of the last running in each *40* group from here on.
          MinDate = CDate("1/01/1900")
          ' Tolerance units in columns 40-41 must be "MM" or "FT". A blank is allowed only when
          ' blnTC is set, and the tolerance value in columns 42-45 may likewise be blank only
          ' then.
          If Mid(strTemp, 40, 2) = "  " Then
            If Not blnTC Then
              errtxt = "Tolerance factor units blank"
              Call PrntErr(errFN, strTemp, 40, 2, RecNum, errtxt, NumErrs)
            End If
          ElseIf Mid(strTemp, 40, 2) <> "MM" And Mid(strTemp, 40, 2) <> "FT" Then
            errtxt = "Invalid tolerance factor units"
            Call PrntErr(errFN, strTemp, 40, 2, RecNum, errtxt, NumErrs)
          End If
          If Trim(Mid(strTemp, 42, 4)) = "" And blnTC = False Then
            errtxt = "Tolerance factor blank"
            Call PrntErr(errFN, strTemp, 42, 4, RecNum, errtxt, NumErrs)
          End If
          ' The order of survey is in column 46. With blnTC set, a blank order becomes "3", which
          ' also lets the class in column 47 stay blank.
          If Trim(Mid(strTemp, 46, 1)) = "" Then
            If Not blnTC Then
              errtxt = "Order of survey blank"
              Call PrntErr(errFN, strTemp, 46, 1, RecNum, errtxt, NumErrs)
            Else
              OrderSurv = "3"
            End If
          Else
            OrderSurv = Mid(strTemp, 46, 1)
          End If
          If Trim(Mid(strTemp, 47, 1)) = "" And OrderSurv <> "3" Then
            errtxt = "Class of survey blank"
            Call PrntErr(errFN, strTemp, 47, 1, RecNum, errtxt, NumErrs)
          Else
            errtxt = ""
            ' An FT tolerance is divided by 3.28083333333333 so that it is compared on the same
            ' scale as an MM value. The comparisons below are exact equality tests on that Single.
            tTemp = CSng(Val(Mid(strTemp, 42, 4)))
            If Mid(strTemp, 40, 2) = "FT" Then tTemp = CSng(Val(Mid(strTemp, 42, 4)) / 3.28083333333333)
            ' The order and class pair in columns 46-47 selects one required tolerance; for
            ' example, "11" requires 3, so "   3" in MM passes while "   4" sets errtxt to "X".
            ' "X" is only a marker that is turned into the real message below. An unlisted pair is
            ' an error unless blnTC is set.
            Select Case Mid(strTemp, 46, 2)
              Case "10"
                If tTemp <> 2 Then errtxt = "X"
              Case "11"
                If tTemp <> 3 Then errtxt = "X"
              Case "12"
                If tTemp <> 4 Then errtxt = "X"
              Case "20"
                If tTemp <> 8.4 Then errtxt = "X"
              Case "21"
                If tTemp <> 6 Then errtxt = "X"
              Case "22"
                If tTemp <> 8 Then errtxt = "X"
              Case "30", "3 "
                If tTemp <> 12 Then errtxt = "X"
              Case Else
                If blnTC = False Then
                  errtxt = "Invalid order/class of survey"
                  Call PrntErr(errFN, strTemp, 46, 2, RecNum, errtxt, NumErrs)
                End If
            End Select
            ' When blnTC is set, neither a tolerance mismatch nor an unknown order and class pair
            ' is reported.
            If errtxt = "X" And blnTC = False Then
              errtxt = "Invalid tolerance for order and class of survey"
              Call PrntErr(errFN, strTemp, 42, 4, RecNum, errtxt, NumErrs)
            End If
          End If
          ' The primary state or country code in columns 48-49 must be valid and, when a datum is
          ' given, must fit it. The optional codes in columns 50-51 and 52-53 are each checked
          ' with IsValidState, and when valid, IsValidVDatum is called again with columns 48-49.
          If Trim(Mid(strTemp, 48, 2)) = "" Then
            errtxt = "State/Country code blank"
            Call PrntErr(errFN, strTemp, 48, 2, RecNum, errtxt, NumErrs)
          Else
            LS = Mid(strTemp, 48, 2)
            If Not IsValidState(LS) Then
              errtxt = "Invalid state or country code"
              Call PrntErr(errFN, strTemp, 48, 2, RecNum, errtxt, NumErrs)
            End If
            If datum <> "" Then
              LS = Mid(strTemp, 48, 2)
              If Not IsValidVDatum(LS, datum) Then
                errtxt = "Invalid state for " & datum & " datum"
                Call PrntErr(errFN, strTemp, 48, 2, RecNum, errtxt, NumErrs)
              End If
            End If
          End If
          If Trim(Mid(strTemp, 50, 2)) <> "" Then
            LS = Mid(strTemp, 50, 2)
            If Not IsValidState(LS) Then
              errtxt = "Invalid state or country code"
              Call PrntErr(errFN, strTemp, 50, 2, RecNum, errtxt, NumErrs)
            Else
              LS = Mid(strTemp, 48, 2)
              If Not IsValidVDatum(LS, datum) Then
                errtxt = "Invalid state for " & datum & " datum"
                Call PrntErr(errFN, strTemp, 48, 2, RecNum, errtxt, NumErrs)
              End If
            End If
          End If
          If Trim(Mid(strTemp, 52, 2)) <> "" Then
            LS = Mid(strTemp, 52, 2)
            If Not IsValidState(LS) Then
              errtxt = "Invalid state or country code"
              Call PrntErr(errFN, strTemp, 52, 2, RecNum, errtxt, NumErrs)
            Else
              LS = Mid(strTemp, 48, 2)
              If Not IsValidVDatum(LS, datum) Then
                errtxt = "Invalid state for " & datum & " datum"
                Call PrntErr(errFN, strTemp, 48, 2, RecNum, errtxt, NumErrs)
              End If
            End If
          End If
          ' The party chief initials in columns 54-56 are optional but must be letters when
          ' present.
          If Trim(Mid(strTemp, 54, 3)) <> "" Then
            LS = Trim(Mid(strTemp, 54, 3))
            If Not IsAlpha(LS) Then
              errtxt = "Invalid party chief initials"
              Call PrntErr(errFN, strTemp, 54, 3, RecNum, errtxt, NumErrs)
            End If
          End If
          ' The blank test covers columns 57-76, while the agency code check reads only columns
          ' 57-62.
          If Trim(Mid(strTemp, 57, 20)) = "" Then
            errtxt = "Observation agency blank"
            Call PrntErr(errFN, strTemp, 57, 6, RecNum, errtxt, NumErrs)
          ElseIf Not ChkOrganCode(Mid(strTemp, 57, 6)) Then
            errtxt = "Invalid observation agency abbreviation"
            Call PrntErr(errFN, strTemp, 57, 6, RecNum, errtxt, NumErrs)
          End If
          If Trim(Mid(strTemp, 77, 1)) <> "" Then
            errtxt = "Non-blank"
            Call PrntErr(errFN, strTemp, 77, 1, RecNum, errtxt, NumErrs)
          End If
          ' The running code in column 78 must be "1" or "2" and the rejection code in column 79
          ' "A" or "B". Either may be blank only when blnTC is set.
          Select Case Trim(Mid(strTemp, 78, 1))
            Case ""
              If Not blnTC Then
                errtxt = "Running code blank"
                Call PrntErr(errFN, strTemp, 78, 1, RecNum, errtxt, NumErrs)
              End If
            Case "1", "2"
            Case Else
              errtxt = "Invalid running code"
              Call PrntErr(errFN, strTemp, 78, 1, RecNum, errtxt, NumErrs)
          End Select
          Select Case Trim(Mid(strTemp, 79, 1))
            Case "A", "B"
            Case " ", ""
              If Not blnTC Then
                errtxt = "Rejection code missing"
                Call PrntErr(errFN, strTemp, 79, 1, RecNum, errtxt, NumErrs)
              End If
            Case Else
              errtxt = "Invalid rejection code"
              Call PrntErr(errFN, strTemp, 79, 1, RecNum, errtxt, NumErrs)
          End Select
          ' The position code in column 80 must agree with blnHasLatLon from the pre-pass: "1"
          ' requires positions in the *30* records, and a blank forbids them.
          Select Case Mid(strTemp, 80, 1)
            Case "1"
              If blnHasLatLon = False Then
                errtxt = "No geographic positions were found in the *30* records." & vbCrLf & "      Remove the '1' in col 80."
                Call PrntErr(errFN, strTemp, 80, 1, RecNum, errtxt, NumErrs)
              End If
            Case "", " "
              If blnHasLatLon = True Then
                errtxt = "Geographic positions are in the *30* records.  Insert a '1' in col 80."
                Call PrntErr(errFN, strTemp, 80, 1, RecNum, errtxt, NumErrs)
              End If
            Case Else
              errtxt = "Invalid position code"
              Call PrntErr(errFN, strTemp, 80, 1, RecNum, errtxt, NumErrs)
          End Select
        ' A *11* is checked for order, lower case and the word "LEVELING", and is reported when it
        ' directly follows another *11*.
        Case 11
          If Val(Mid(bbk(PtNum - 1), 8, 2)) > RecInd Then
            errtxt = "Record out of order."
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
          If isLowerCase(strTemp) Then
            errtxt = "Record contains lower-case characters"
            Call PrntErr(errFN, strTemp, 11, 70, RecNum, errtxt, NumErrs)
          End If
          If InStr(1, strTemp, "LEVELING") > 0 Then
            errtxt = "Remove the word 'LEVELING' from main title"
            Call PrntWarn(errFN, strTemp, 11, 70, RecNum, errtxt, NumWarn)
          End If
          If Mid(lastLine, 8, 2) = "11" Then
            errtxt = "Multiple *11* record(s) found - use *12*, *13*, *14* instead"
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
        Case 12
          If Val(Mid(bbk(PtNum - 1), 8, 2)) > RecInd Then
            errtxt = "Record out of order."
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
          ' blnR11 comes from the pre-pass, so this reports that no *11* exists anywhere in the
          ' file. Setting it True afterwards keeps the report to one.
          If blnR11 = False Then
            errtxt = "*11* (line title) record missing"
            Call PrntErr(errFN, "", 1, 80, RecNum, errtxt, NumErrs)
            blnR11 = True
          End If
          If isLowerCase(strTemp) Then
            errtxt = "Record contains lower-case characters"
            Call PrntErr(errFN, strTemp, 11, 70, RecNum, errtxt, NumErrs)
          End If
          If Mid(lastLine, 8, 2) = "12" Then
            errtxt = "Multiple *12* record(s) found - use *12*, *13*, *14* instead"
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
        Case 13
          If Val(Mid(bbk(PtNum - 1), 8, 2)) > RecInd Then
            errtxt = "Record out of order."
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
          If blnR11 = False Then
            errtxt = "*11* (line title) record missing"
            Call PrntErr(errFN, "", 1, 80, RecNum, errtxt, NumErrs)
            blnR11 = True
          End If
          If isLowerCase(strTemp) Then
            errtxt = "Record contains lower-case characters"
            Call PrntErr(errFN, strTemp, 11, 70, RecNum, errtxt, NumErrs)
          End If
          If Mid(lastLine, 8, 2) = "13" Then
            errtxt = "Multiple *13* record(s) found - use *12*, *13*, *14* instead"
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
        Case 14
          If Val(Mid(bbk(PtNum - 1), 8, 2)) > RecInd Then
            errtxt = "Record out of order."
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
          If blnR11 = False Then
            errtxt = "*11* (line title) record missing"
            Call PrntErr(errFN, "", 1, 80, RecNum, errtxt, NumErrs)
            blnR11 = True
          End If
          If isLowerCase(strTemp) Then
            errtxt = "Record contains lower-case characters"
            Call PrntErr(errFN, strTemp, 11, 70, RecNum, errtxt, NumErrs)
          End If
          If Mid(lastLine, 8, 2) = "14" Then
            errtxt = "Multiple *14* record(s) not allowed"
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
        Case 15
          If Val(Mid(bbk(PtNum - 1), 8, 2)) > RecInd Then
            errtxt = "Record out of order."
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
          If blnR11 = False Then
            errtxt = "*11* (line title) record missing"
            Call PrntErr(errFN, "", 1, 80, RecNum, errtxt, NumErrs)
            blnR11 = True
          End If
          If isLowerCase(strTemp) Then
            errtxt = "Record contains lower-case characters"
            Call PrntErr(errFN, strTemp, 11, 70, RecNum, errtxt, NumErrs)
          End If
          ' This phrase sets blnCorrApp, which the *41* stadia branch reads.
          If InStr(1, strTemp, "AND STORED INTERNALLY") > 0 Then blnCorrApp = True
        ' *20* to *23* records are reported as errors wherever they appear.
        Case 20, 21, 22, 23
          errtxt = "*20* series record no longer used"
          Call PrntErr(errFN, strTemp, 1, 80, RecNum, errtxt, NumErrs)
        Case 30
          ' A *30* must not follow a higher record type, and a *15* must exist somewhere in the
          ' file (blnCmtDesOK from the pre-pass). In its section, a *10* must have been seen with
          ' no *40*, *41*, *42* or *43* since.
          If Val(Mid(bbk(PtNum - 1), 8, 2)) > RecInd Then
            errtxt = "Record out of order."
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          ElseIf blnCmtDesOK = False Then
            errtxt = "No *15* (comment) record found."
            Call PrntErr(errFN, strTemp, 1, 80, RecNum, errtxt, NumErrs)
            blnCmtDesOK = True
          End If
          If Not blnR10 Or blnRodRec Or blnR41 Or blnR42 Or blnR43 Then
            errtxt = "*10* (line information) record missing or record out of order"
            Call PrntErr(errFN, strTemp, 1, 80, RecNum, errtxt, NumErrs)
          End If
          If blnR11 = False Then
            errtxt = "*11* (line title) record missing"
            Call PrntErr(errFN, "", 1, 80, RecNum, errtxt, NumErrs)
            blnR11 = True
          End If
          ' A project with a part number above 1 must contain a *12* subtitle record.
          If PartNum > 1 And blnR12 = False Then
            errtxt = "*12* (line subtitle) record missing"
            Call PrntErr(errFN, strTemp, 1, 80, RecNum, errtxt, NumErrs)
            blnR12 = True
          End If
          blnEnd30 = True
          ' The point number in columns 11-14 must be a non-zero number. It indexes AllLeveled and
          ' AllInDesc and widens the MinSSN to MaxSSN range. When it is rejected, NextSPSN keeps
          ' the previous point and the lookups below use that one.
          If Val(Mid(strTemp, 11, 4)) = 0 Or Not IsNumeric(Mid(strTemp, 11, 4)) Then
            errtxt = "Invalid SPSN."
            Call PrntErr(errFN, strTemp, 11, 4, RecNum, errtxt, NumErrs)
          Else
            NextSPSN = CShort(Val(Mid(strTemp, 11, 4)))
            AllLeveled(NextSPSN) = True
            AllInDesc(NextSPSN) = True
            If NextSPSN < MinSSN Then
              MinSSN = NextSPSN
            ElseIf NextSPSN > MaxSSN Then
              MaxSSN = NextSPSN
            End If
          End If
          FindBadCharDesig(strTemp, RecNum, NumErrs, errFN)
          ' The designation in columns 15-39 must not be blank. Names starting "BM", "PBM" or
          ' "BENCH MARK" draw a warning; any other name is compared with the first 25 characters
          ' of Des for the point.
          If Trim(Mid(strTemp, 15, 25)) = "" Then
            errtxt = "No designation found"
            Call PrntErr(errFN, strTemp, 15, 25, RecNum, errtxt, NumErrs)
          ElseIf Mid(strTemp, 15, 2) = "BM" Then
            errtxt = "Mark designation may be invalid"
            Call PrntWarn(errFN, strTemp, 15, 2, RecNum, errtxt, NumWarn)
          ElseIf Mid(strTemp, 15, 3) = "PBM" Then
            errtxt = "Mark designation may be invalid"
            Call PrntWarn(errFN, strTemp, 15, 3, RecNum, errtxt, NumWarn)
          ElseIf Mid(strTemp, 15, 10) = "BENCH MARK" Then
            errtxt = "Mark designation may be invalid"
            Call PrntWarn(errFN, strTemp, 15, 10, RecNum, errtxt, NumWarn)
          Else
            If RTrim(Mid(strTemp, 15, 25)) <> RTrim(Left(Des(NextSPSN), 25)) Then
              errtxt = "Desig in description file (" & Trim(Des(NextSPSN)) & ") does not match"
              Call PrntWarn(errFN, strTemp, 15, 25, RecNum, errtxt, NumWarn)
            End If
          End If
          ' Distance units are in columns 40-41, the accumulated distance in 42-49, elevation
          ' units in 50-51 and the field elevation in 52-61.
          Select Case Mid(strTemp, 40, 2)
            Case "MT", "KM", "FT", "KF", "YD", "SM"
            Case Else
              errtxt = "Invalid distance units"
              Call PrntErr(errFN, strTemp, 40, 2, RecNum, errtxt, NumErrs)
          End Select
          If Trim(Mid(strTemp, 42, 8)) = "" Then
            errtxt = "Accumulated distance blank"
            Call PrntErr(errFN, strTemp, 42, 8, RecNum, errtxt, NumErrs)
          End If
          Select Case Mid(strTemp, 50, 2)
            Case "MT", "FT", "YD"
            Case Else
              errtxt = "Invalid field elevation units"
              Call PrntErr(errFN, strTemp, 50, 2, RecNum, errtxt, NumErrs)
          End Select
          If Trim(Mid(strTemp, 52, 10)) = "" Then
            errtxt = "Field elevation blank"
            Call PrntErr(errFN, strTemp, 52, 10, RecNum, errtxt, NumErrs)
          End If
          ' The PID in columns 62-67 is checked only when blnHQEmp is set. A blank PID only warns,
          ' while a mismatch with Pid for the point is an error.
          If blnHQEmp = True Then
            If Trim(Mid(strTemp, 62, 6)) = "" Then
              errtxt = "Enter PID if available"
              Call PrntWarn(errFN, strTemp, 62, 6, RecNum, errtxt, NumWarn)
            ElseIf Pid(NextSPSN) <> Mid(strTemp, 62, 6) Then
              errtxt = "PID does not match description file [" & Pid(NextSPSN) & "]."
              Call PrntErr(errFN, strTemp, 62, 6, RecNum, errtxt, NumErrs)
            End If
          End If
          ' Latitude in columns 68-73 is checked with IsValidDMS against a limit of 90 and then
          ' against the first six characters of LatLon. Longitude in columns 74-80 is checked
          ' against a limit of 360 and then against LatLon characters 7-13.
          If Trim(Mid(strTemp, 68, 6)) = "" Then
            errtxt = "Latitude of point blank"
            Call PrntErr(errFN, strTemp, 68, 6, RecNum, errtxt, NumErrs)
          Else
            LS = Mid(strTemp, 68, 6)
            If Not IsValidDMS(LS, 90) Then
              errtxt = "Invalid latitude of point"
              Call PrntErr(errFN, strTemp, 68, 6, RecNum, errtxt, NumErrs)
            ElseIf Left(LatLon(NextSPSN), 6) <> Mid(strTemp, 68, 6) Then
              errtxt = "Latitude does not check description file [" & Left(LatLon(NextSPSN), 6) & "]"
              Call PrntErr(errFN, strTemp, 68, 6, RecNum, errtxt, NumErrs)
            End If
          End If
          If Trim(Mid(strTemp, 74, 7)) = "" Then
            errtxt = "Longitude of point blank"
            Call PrntErr(errFN, strTemp, 74, 7, RecNum, errtxt, NumErrs)
          Else
            LS = Mid(strTemp, 74, 7)
            If Not IsValidDMS(LS, 360) Then
              errtxt = "Invalid longitude of point"
              Call PrntErr(errFN, strTemp, 74, 7, RecNum, errtxt, NumErrs)
            ElseIf Mid(LatLon(NextSPSN), 7, 7) <> Mid(strTemp, 74, 7) Then
              errtxt = "Longitude does not check description file [" & Mid(LatLon(NextSPSN), 7, 7) & "]"
              Call PrntErr(errFN, strTemp, 74, 7, RecNum, errtxt, NumErrs)
            End If
          End If
          ' When a position and a datum are both present, IsValidLatLonVDatum checks that the
          ' 13-character position fits the datum.
          If Trim(Mid(strTemp, 68, 13)) <> "" And datum <> "" Then
            LS = Mid(strTemp, 68, 13)
            If Not IsValidLatLonVDatum(LS, datum) Then
              errtxt = "Lat/Lon not valid for " & datum & " datum"
              Call PrntErr(errFN, strTemp, 68, 13, RecNum, errtxt, NumErrs)
            End If
          End If
        ' Each *40* resets MinDate so that the chronology of its own *41*, *42* and *43* records
        ' starts fresh. Two *40* records in a row are an error.
        Case 40
          MinDate = CDate("1/01/1900")
          If Val(Mid(bbk(PtNum - 1), 8, 2)) = RecInd Then
            errtxt = "Two equipment records in a row."
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
          ' SPSN is taken early from columns 17-20 of the following *41* or *42*, because the time
          ' zone lookup below needs that point's country, state and county before the *41* itself
          ' is read.
          If PtNum < UBound(bbk) Then
            If Mid(NextLine, 7, 4) = "*41*" Or Mid(NextLine, 7, 4) = "*42*" Then
              SPSN = CShort(Val(Mid(NextLine, 17, 4)))
            End If
            If Mid(NextLine, 7, 4) = "*42*" Then
              blnRiverCrossing = True
            End If
          End If
          If Not blnR10 Then
            errtxt = "*10* record missing or record out of order"
            Call PrntErr(errFN, strTemp, 1, 80, RecNum, errtxt, NumErrs)
          End If
          blnRodRec = True
          LowerProbeHeight = 0
          MiddleProbeHeight = 0
          UpperProbeHeight = 0
          ' The date is in columns 11-16. The start time comes from columns 26-29 of a following
          ' *42* when a crossing follows, or from this record's columns 71-74 otherwise. TempDate
          ' combines them, or uses the date alone when the time does not parse, and the following
          ' *41*, *42* and rod checks compare against it.
          If Trim(Mid(strTemp, 11, 6)) = "" Then
            errtxt = "Date blank"
            Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
          Else
            strDate = Mid(strTemp, 13, 2) & "/" & Mid(strTemp, 15, 2) & "/" & Mid(strTemp, 11, 2)
            If Mid(bbk(PtNum + 1), 7, 4) = "*42*" Then
              strBeginingTime = Mid(bbk(PtNum + 1), 26, 2) & ":" & Mid(bbk(PtNum + 1), 28, 2)
            Else
              strBeginingTime = Mid(strTemp, 71, 2) & ":" & Mid(strTemp, 73, 2)
            End If
            If IsDate(strDate) Then
              If IsDate(strBeginingTime) Then
                TempDate = CDate(strDate & " " & strBeginingTime)
              Else
                TempDate = CDate(strDate)
              End If
              ' TempDate must not fall after TEndField, and it must not fall before the previous
              ' *40* when LastChx shows the same instrument. LastDate then moves to this record.
              If TempDate > TEndField Then
                errtxt = "Collimation date after project completion date (" & Format(TEndField, "yyyyMMdd") & ")"
                Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
              End If
              If TempDate < LastDate And Mid(strTemp, 17, 11) = LastChx Then
                errtxt = "Record(s) not in chronological order"
                Call PrntErr(errFN, strTemp, 71, 4, RecNum, errtxt, NumErrs)
              End If
              LastDate = TempDate
            Else
              errtxt = "Invalid date"
              Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
            End If
          End If
          ' A *40* that precedes a *42* must be blank past column 16. All equipment checks below
          ' apply only when a *42* does not follow.
          If Mid(NextLine, 7, 4) = "*42*" Then
            If Len(Trim(strTemp)) > 16 Then
              errtxt = "Remove data in col 17-80 for river crossings"
              Call PrntErr(errFN, strTemp, 17, 64, RecNum, errtxt, NumErrs)
            End If
          Else
            ' The instrument code in columns 17-19 must be 200-299. blnDL is False only for codes
            ' 242-249, and it gates the micrometer and manufacturer checks below and the *43*
            ' columns 37-43 check.
            If Val(Mid(strTemp, 17, 3)) < 200 Or Val(Mid(strTemp, 17, 3)) > 299 Then
              errtxt = "Invalid instrument code"
              Call PrntErr(errFN, strTemp, 17, 3, RecNum, errtxt, NumErrs)
            End If
            If Val(Mid(strTemp, 17, 3)) < 242 Or Val(Mid(strTemp, 17, 3)) > 249 Then
              blnDL = True
            Else
              blnDL = False
            End If
            If Trim(Mid(strTemp, 20, 8)) = "" Then
              errtxt = "Instrument serial number blank"
              Call PrntErr(errFN, strTemp, 20, 8, RecNum, errtxt, NumErrs)
            Else
              ' GetInstData looks up the serial from columns 20-27 for TempDate. On failure, a
              ' calibration-date problem is placed at the date field and anything else at the
              ' serial, and StadiaFactor(0) falls back to 100. On success, the returned record
              ' supplies the code in columns 11-13, the manufacturer in 22-37 and the stadia
              ' factor in 78-80.
              IntSerial(0) = Mid(strTemp, 20, 8)
              GetInstData(IntSerial(0), strTmp, TempDate, errtxt)
              If errtxt <> "" Then
                If errtxt = "Date of observation before date of instrument calibration" Then
                  Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
                Else
                  Call PrntErr(errFN, strTemp, 20, 8, RecNum, errtxt, NumErrs)
                End If
                StadiaFactor(0) = 100
              Else
                IntCode(0) = Mid(strTmp, 11, 3)
                InstMfg = Trim(Mid(strTmp, 22, 16))
                ' Two manufacturer names are folded into two others. The same mapping is applied
                ' to both rods below, so instrument and rod manufacturers compare as equal.
                If InStr(1, InstMfg, "WILD") > 0 Then
                  InstMfg = "LEICA"
                End If
                If InStr(1, InstMfg, "TRIMBLE") > 0 Then
                  InstMfg = "ZEISS"
                End If
                StadiaFactor(0) = CSng(Val(Mid(strTmp, 78, 3)))
                If IntCode(0) <> Mid(strTemp, 17, 3) Then
                  errtxt = "Instrument code (" & Mid(strTemp, 17, 3) & ") does not match instrument code in inst.dat file (" & IntCode(0) & ")"
                  Call PrntErr(errFN, strTemp, 17, 3, RecNum, errtxt, NumErrs)
                End If
              End If
              ' The loop searches arrInstruments linearly. If no element matches, lin ends at
              ' UBound + 1, which is exactly where ReDim Preserve appends the code and serial.
              LastChx = Mid(strTemp, 17, 11)
              For lin = LBound(arrInstruments) To UBound(arrInstruments)
                If arrInstruments(lin) = Mid(strTemp, 17, 11) Then
                  Exit For
                End If
              Next lin
              If lin > UBound(arrInstruments) Then
                ReDim Preserve arrInstruments(lin)
                arrInstruments(lin) = Mid(strTemp, 17, 11)
              End If
            End If
            ' The micrometer flag in column 28 must be blank or "M". "M" is an error when blnDL is
            ' False, and rod code "316" without "M" draws a warning.
            If Mid(strTemp, 28, 1) <> " " And Mid(strTemp, 28, 1) <> "M" Then
              errtxt = "Invalid micrometer flag"
              Call PrntErr(errFN, strTemp, 28, 1, RecNum, errtxt, NumErrs)
            End If
            If blnDL = False And Mid(strTemp, 28, 1) = "M" Then
              errtxt = "Micrometer flag 'M' not allowed with digital levels"
              Call PrntErr(errFN, strTemp, 28, 1, RecNum, errtxt, NumErrs)
            ElseIf Mid(strTemp, 29, 3) = "316" And Mid(strTemp, 28, 1) <> "M" Then
              errtxt = "Micrometer flag 'M' expected with this equipment"
              Call PrntWarn(errFN, strTemp, 28, 1, RecNum, errtxt, NumWarn)
            End If
            ' Rod 1 code in columns 29-31 must be 300-399. GetRodData looks up the serial from
            ' columns 32-39 in slot 1, leaving RodCode(1) and the rod record in strTmp for the
            ' checks below.
            If Val(Mid(strTemp, 29, 3)) < 300 Or Val(Mid(strTemp, 29, 3)) > 399 Then
              errtxt = "Invalid rod 1 code"
              Call PrntErr(errFN, strTemp, 29, 3, RecNum, errtxt, NumErrs)
            End If
            If Trim(Mid(strTemp, 32, 8)) = "" Then
              errtxt = "Rod 1 serial number blank"
              Call PrntErr(errFN, strTemp, 32, 8, RecNum, errtxt, NumErrs)
            Else
              RodOneSerial(0) = Mid(strTemp, 32, 8)
              GetRodData(RodOneSerial(0), 1, strTmp, errtxt)
              If errtxt <> "" Then
                Call PrntErr(errFN, strTemp, 32, 8, RecNum, errtxt, NumErrs)
              End If
              If RodCode(1) <> "" And RodCode(1) <> Mid(strTemp, 29, 3) Then
                errtxt = "Rod 1 code (" & RodCode(1) & ") does not match rod 1 serial number in rods.dat file"
                Call PrntErr(errFN, strTemp, 29, 3, RecNum, errtxt, NumErrs)
              End If
              ' The rod calibration date is YYMMDD in columns 102-107 of the rod record. Mid
              ' returns "" when the record is shorter than 102 characters, so the check is
              ' skipped. A calibration later than TempDate draws a warning.
              If Mid(strTmp, 102, 6) <> "" Then
                strRodOneCalDate = Mid(strTmp, 104, 2) & "/" & Mid(strTmp, 106, 2) & "/" & Mid(strTmp, 102, 2)
                If IsDate(strRodOneCalDate) Then
                  RefCalDate = CDate(strRodOneCalDate)
                  If TempDate < RefCalDate Then
                    errtxt = "No calibration for rod 1 prior to run date"
                    Call PrntWarn(errFN, strTemp, 11, 6, RecNum, errtxt, NumWarn)
                  End If
                End If
              End If
              ' Rod and instrument manufacturers are compared only when blnDL is False. The rod
              ' manufacturer is read from columns 73-88 of the rod record, and a blank rod
              ' manufacturer is not compared.
              If blnDL = False Then
                strRodOneMfg = Trim(Mid(strTmp, 73, 16))
                If InStr(1, strRodOneMfg, "WILD") > 0 Then
                  strRodOneMfg = "LEICA"
                End If
                If InStr(1, strRodOneMfg, "TRIMBLE") > 0 Then
                  strRodOneMfg = "ZEISS"
                End If
                If InstMfg <> strRodOneMfg And strRodOneMfg <> "" Then
                  errtxt = "Rod 1 manufacturer (" & strRodOneMfg & ") does not match instrument manufacturer (" & InstMfg & ")"
                  Call PrntErr(errFN, strTemp, 29, 3, RecNum, errtxt, NumErrs)
                End If
              End If
              ' The rod code and serial in columns 29-39 are appended to arrRods only when not
              ' already listed, by the same search-then-append pattern as the instrument list.
              For lin = LBound(arrRods) To UBound(arrRods)
                If arrRods(lin) = Mid(strTemp, 29, 11) Then
                  Exit For
                End If
              Next lin
              If lin > UBound(arrRods) Then
                ReDim Preserve arrRods(lin)
                arrRods(lin) = Mid(strTemp, 29, 11)
              End If
            End If
            ' Rod 2 uses columns 40-42 for the code and 43-50 for the serial. A blank rod 2 serial
            ' is only a warning, unlike rod 1.
            If Trim(Mid(strTemp, 40, 3)) = "" Then
              errtxt = "Rod 2 code blank"
              Call PrntErr(errFN, strTemp, 40, 3, RecNum, errtxt, NumErrs)
            ElseIf Val(Mid(strTemp, 40, 3)) < 300 Or Val(Mid(strTemp, 40, 3)) > 399 Then
              errtxt = "Invalid rod 2 code"
              Call PrntErr(errFN, strTemp, 40, 3, RecNum, errtxt, NumErrs)
            End If
            If Trim(Mid(strTemp, 43, 8)) = "" Then
              errtxt = "Rod 2 serial number blank"
              Call PrntWarn(errFN, strTemp, 43, 8, RecNum, errtxt, NumWarn)
            Else
              RodTwoSerial(0) = Mid(strTemp, 43, 8)
              GetRodData(RodTwoSerial(0), 2, strTmp, errtxt)
              If errtxt <> "" Then
                Call PrntErr(errFN, strTemp, 43, 8, RecNum, errtxt, NumErrs)
              End If
              If RodCode(2) <> "" And RodCode(2) <> Mid(strTemp, 40, 3) Then
                errtxt = "Rod 2 code (" & RodCode(2) & ") does not match rod 2 serial number in rods.dat file"
                Call PrntErr(errFN, strTemp, 40, 3, RecNum, errtxt, NumErrs)
              End If
              If Mid(strTmp, 102, 6) <> "" Then
                strRodTwoCalDate = Mid(strTmp, 104, 2) & "/" & Mid(strTmp, 106, 2) & "/" & Mid(strTmp, 102, 2)
                If IsDate(strRodTwoCalDate) Then
                  RefCalDate = CDate(Mid(strTmp, 104, 2) & "/" & Mid(strTmp, 106, 2) & "/" & Mid(strTmp, 102, 2))
                  If TempDate < RefCalDate Then
                    errtxt = "No calibration for rod 2 prior to run date"
                    Call PrntWarn(errFN, strTemp, 11, 6, RecNum, errtxt, NumWarn)
                  End If
                End If
              End If
              If blnDL = False Then
                strRodTwoMfg = Trim(Mid(strTmp, 73, 16))
                If InStr(1, strRodTwoMfg, "WILD") > 0 Then
                  strRodTwoMfg = "LEICA"
                End If
                If InStr(1, strRodTwoMfg, "TRIMBLE") > 0 Then
                  strRodTwoMfg = "ZEISS"
                End If
                If InstMfg <> strRodTwoMfg And strRodTwoMfg <> "" Then
                  errtxt = "Rod 2 manufacturer (" & strRodTwoMfg & ") does not match instrument manufacturer (" & InstMfg & ")"
                  Call PrntErr(errFN, strTemp, 40, 3, RecNum, errtxt, NumErrs)
                End If
              End If
              For lin = LBound(arrRods) To UBound(arrRods)
                If arrRods(lin) = Mid(strTemp, 40, 11) Then
                  Exit For
                End If
              Next lin
              If lin > UBound(arrRods) Then
                ReDim Preserve arrRods(lin)
                arrRods(lin) = Mid(strTemp, 40, 11)
              End If
            End If
            ' The height of instrument in columns 51-53 must be 100-220.
            If Val(Mid(strTemp, 51, 3)) < 100 Or Val(Mid(strTemp, 51, 3)) > 220 Then
              errtxt = "Invalid height of instrument"
              Call PrntErr(errFN, strTemp, 51, 3, RecNum, errtxt, NumErrs)
            End If
            ' The upper probe height in columns 54-56 is optional and draws a warning below 120 or
            ' above 400.
            If Trim(Mid(strTemp, 54, 3)) <> "" Then
              If Not IsNumeric(Mid(strTemp, 54, 3)) Then
                errtxt = "Invalid upper probe height"
                Call PrntErr(errFN, strTemp, 54, 3, RecNum, errtxt, NumErrs)
              Else
                UpperProbeHeight = CSng(Val(Mid(strTemp, 54, 3)))
                If UpperProbeHeight < 120 Then
                  errtxt = "Upper probe height is below expected min of 120 cm"
                  Call PrntWarn(errFN, strTemp, 54, 3, RecNum, errtxt, NumWarn)
                ElseIf UpperProbeHeight > 400 Then
                  errtxt = "Upper probe height is above expected max of 400 cm"
                  Call PrntWarn(errFN, strTemp, 54, 3, RecNum, errtxt, NumWarn)
                End If
              End If
            End If
            ' A lower probe height of "  0" counts as absent; otherwise it must be non-zero and at
            ' most 400. Heights were reset to 0 at the start of this *40*, so an absent probe
            ' counts as 0 in the comparison below.
            If Trim(Mid(strTemp, 57, 3)) <> "" And Mid(strTemp, 57, 3) <> "  0" Then
              If Not IsNumeric(Mid(strTemp, 57, 3)) Then
                errtxt = "Invalid lower probe height"
                Call PrntErr(errFN, strTemp, 57, 3, RecNum, errtxt, NumErrs)
              Else
                LowerProbeHeight = CSng(Val(Mid(strTemp, 57, 3)))
                If LowerProbeHeight = 0 Or LowerProbeHeight > 400 Then
                  errtxt = "Invalid lower probe height"
                  Call PrntErr(errFN, strTemp, 57, 3, RecNum, errtxt, NumErrs)
                End If
              End If
            End If
            If Trim(Mid(strTemp, 60, 3)) <> "" Then
              If Not IsNumeric(Mid(strTemp, 60, 3)) Then
                errtxt = "Invalid middle probe height"
                Call PrntErr(errFN, strTemp, 60, 3, RecNum, errtxt, NumErrs)
              Else
                MiddleProbeHeight = CSng(Val(Mid(strTemp, 60, 3)))
                If MiddleProbeHeight > 400 Then
                  errtxt = "Invalid middle probe height"
                  Call PrntErr(errFN, strTemp, 60, 3, RecNum, errtxt, NumErrs)
                End If
              End If
            End If
            If LowerProbeHeight > UpperProbeHeight Then
              errtxt = "Lower probe height > upper probe height"
              Call PrntErr(errFN, strTemp, 54, 6, RecNum, errtxt, NumErrs)
            End If
            ' Columns 63-64 must be blank.
            If Trim(Mid(strTemp, 63, 2)) <> "" Then
              errtxt = "Non-blank"
              Call PrntErr(errFN, strTemp, 63, 2, RecNum, errtxt, NumErrs)
            End If
            ' When the order is not "3", the collimation value in columns 65-69 must be present
            ' and within 0.05, and the time zone and collimation time are required. Problems with
            ' the collimation value are only warnings.
            strCollValue = Trim(Mid(strTemp, 65, 5))
            If OrderSurv <> "3" Then
              If strCollValue = "" Then
                errtxt = "Collimation value blank"
                Call PrntWarn(errFN, strTemp, 65, 5, RecNum, errtxt, NumWarn)
              ElseIf Math.Abs(Val(strCollValue)) > 0.05 Then
                errtxt = "Collimation value exceeds allowable"
                Call PrntWarn(errFN, strTemp, 65, 5, RecNum, errtxt, NumWarn)
              End If
              If Trim(Mid(strTemp, 70, 1)) = "" Then
                errtxt = "Time zone blank"
                Call PrntErr(errFN, strTemp, 70, 1, RecNum, errtxt, NumErrs)
              Else
                LS = Mid(strTemp, 70, 1)
                If Not IsAlpha(LS) Then
                  errtxt = "Invalid time zone"
                  Call PrntErr(errFN, strTemp, 70, 1, RecNum, errtxt, NumErrs)
                Else
                  ' The time zone in column 70 is compared with RESTZ and ChangeZone after GetTZ
                  ' runs for the country, state and county of SPSN at TempDate. The UBound check
                  ' skips this when SPSN lies beyond the description arrays.
                  If UBound(Country) >= SPSN Then
                    GetTZ(Country(SPSN), State(SPSN), County(SPSN), TempDate, RESTZ, ChangeZone, Daylight, errtxt)
                    If RESTZ <> "" Then
                      If errtxt = "" And Mid(strTemp, 70, 1) <> RESTZ And Mid(strTemp, 70, 1) <> ChangeZone Then
                        errtxt = "Time zone may be in error"
                        Call PrntWarn(errFN, strTemp, 70, 1, RecNum, errtxt, NumWarn)
                      End If
                    End If
                  End If
                End If
              End If
              ' The collimation time in columns 71-74 becomes TCdec. A time before 5.00 draws a
              ' warning that a 12-hour time may have been entered.
              strDate = Trim(Mid(strTemp, 71, 4))
              If strDate = "" Then
                errtxt = "Time blank"
                Call PrntErr(errFN, strTemp, 71, 4, RecNum, errtxt, NumErrs)
              ElseIf Not IsValidTime(strDate) Then
                errtxt = "Invalid time"
                Call PrntErr(errFN, strTemp, 71, 4, RecNum, errtxt, NumErrs)
              Else
                TCdec = Val(Mid(strTemp, 71, 2)) + Val(Mid(strTemp, 73, 2)) / 60
                If TCdec < 5 Then
                  errtxt = "Time of collimation < 0500 - may be PM rather than 24-hour time"
                  Call PrntWarn(errFN, strTemp, 71, 4, RecNum, errtxt, NumWarn)
                End If
              End If
            End If
            ' The collimation correction in columns 75-80 is checked against 0.05 whatever the
            ' order of survey.
            strCollCorr = Trim(Mid(strTemp, 75, 6))
            If Math.Abs(Val(strCollCorr)) > 0.05 Then
              errtxt = "Collimation correction value exceeds allowable"
              Call PrntWarn(errFN, strTemp, 75, 6, RecNum, errtxt, NumWarn)
            End If
          End If
          ' LastOINIT is refreshed from the *41* that follows, so the first *41* of the group sets
          ' the expected observer.
          If PtNum < UBound(bbk) Then
            If Mid(bbk(PtNum + 1), 7, 4) = "*41*" Then
              LastOINIT = Mid(bbk(PtNum + 1), 78, 3)
            End If
          End If
          blnR41 = False
          blnR43 = False
        Case 41
          ' A *41* whose following *43* has a code in column 36 is skipped together with that
          ' *43*. Advancing PtNum inside the For loop makes the next iteration land after the
          ' *43*, so neither record is checked or counted.
          If Mid(bbk(PtNum + 1), 8, 2) = "43" And Trim(Mid(bbk(PtNum + 1), 36, 1)) <> "" Then
            PtNum = PtNum + 1
          Else
            blnR41 = True
            TotalNum41 = TotalNum41 + 1
            ReDim Preserve lstMainCorr(TotalNum41)
            ' Each accepted *41* gets a lstMainCorr entry: the record, the current instrument
            ' serial, the date in columns 11-16 and the start time in columns 26-29. The overlap
            ' pass after the loop reads these back.
            lstMainCorr(TotalNum41) = Fmt3(strTemp, 80) & IntSerial(0) & Mid(strTemp, 11, 6) & Mid(strTemp, 26, 4) & KeyLine & CoStr
            If Trim(Mid(strTemp, 11, 6)) = "" Then
              errtxt = "Running date blank"
              Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
            Else
              ' The running date in columns 11-16 and the start time in columns 26-29 form
              ' RunDate, built the same way as the *40* TempDate.
              strDate = Mid(strTemp, 13, 2) & "/" & Mid(strTemp, 15, 2) & "/" & Mid(strTemp, 11, 2)
              strBeginingTime = Mid(strTemp, 26, 2) & ":" & Mid(strTemp, 28, 2)
              If IsDate(strDate) Then
                If IsDate(strBeginingTime) Then
                  RunDate = CDate(strDate & " " & strBeginingTime)
                Else
                  RunDate = CDate(strDate)
                End If
                ' Only the calendar day is compared with the *40*. blnRodRec decides whether the
                ' message is a date mismatch or a missing *40* in this section.
                If Format(RunDate, "yyMMdd") <> Format(TempDate, "yyMMdd") Then
                  If blnRodRec Then
                    errtxt = "Running date does not match date in *40* record"
                    Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
                  Else
                    errtxt = "*40* record not found"
                    Call PrntErr(errFN, strTemp, 1, 80, RecNum, errtxt, NumErrs)
                  End If
                End If
                If IsDate(strBeginingTime) Then RunDate = CDate(strDate & " " & strBeginingTime)
                ' RunDate must fall within the *10* field work dates. TEndField carries 23:59, so
                ' a running late on the final day passes.
                If RunDate < TStartField Then
                  errtxt = "Running date precedes start of field work date in *10* record (" & Format(TStartField, "yyyyMMdd") & ")"
                  Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
                ElseIf RunDate > TEndField Then
                  errtxt = "Running date after completion of field work date in *10* record (" & Format(TEndField, "yyyyMMdd") & ")"
                  Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
                End If
                If Format(RunDate, "yyMMdd") <> Format(TempDate, "yyMMdd") Then
                  errtxt = "Date of collimation different from date of running or *40* record missing for this date"
                  Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
                End If
                ' MinDate holds the previous running in this *40* group, having been reset at the
                ' *40*. An earlier start is therefore out of order, and MinDate then advances to
                ' this running for the next *41*, *42* or *43*.
                If RunDate < MinDate Then
                  errtxt = "Record(s) not in chronological order"
                  Call PrntErr(errFN, strTemp, 26, 4, RecNum, errtxt, NumErrs)
                End If
                MinDate = RunDate
              Else
                errtxt = "Invalid running date"
                Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
              End If
            End If
            ' The starting point is in columns 17-20 and the ending point in 21-24. Each accepted
            ' point increments CountALL and marks AllLeveled, and the start and end points mark
            ' AllInRunning and AllInRunning2 respectively.
            If Val(Mid(strTemp, 17, 4)) = 0 Or Not IsNumeric(Mid(strTemp, 17, 4)) Then
              errtxt = "Invalid SPSN."
              Call PrntErr(errFN, strTemp, 17, 4, RecNum, errtxt, NumErrs)
            Else
              SPSN = CShort(Val(Mid(strTemp, 17, 4)))
              CountALL(SPSN) = CountALL(SPSN) + 1
              AllLeveled(SPSN) = True
              AllInRunning(SPSN) = True
              If SPSN < MinSSN Then
                MinSSN = SPSN
              ElseIf SPSN > MaxSSN Then
                MaxSSN = SPSN
              End If
            End If
            If Val(Mid(strTemp, 21, 4)) = 0 Or Not IsNumeric(Mid(strTemp, 21, 4)) Then
              errtxt = "Invalid SPSN"
              Call PrntErr(errFN, strTemp, 21, 4, RecNum, errtxt, NumErrs)
            Else
              NextSPSN = CShort(Val(Mid(strTemp, 21, 4)))
              CountALL(NextSPSN) = CountALL(NextSPSN) + 1
              AllLeveled(NextSPSN) = True
              AllInRunning2(NextSPSN) = True
              If NextSPSN < MinSSN Then
                MinSSN = NextSPSN
              ElseIf NextSPSN > MaxSSN Then
                MaxSSN = NextSPSN
              End If
            End If
            If Val(Mid(strTemp, 17, 4)) = Val(Mid(strTemp, 21, 4)) Then
              errtxt = "Starting and ending SPSN are the same"
              Call PrntErr(errFN, strTemp, 17, 8, RecNum, errtxt, NumErrs)
            End If
            ' A time-only CDate carries the date 1 January 0001, so this comparison asks whether
            ' dtSet holds a real set date for the starting point. The ending point's year is
            ' checked only inside this test.
            If dtSet(SPSN) <> CDate("12:00:00 AM") Then
              If RunDate < dtSet(SPSN) Then
                errtxt = "Running date precedes year point " & Format(SPSN, "0000") & " set (" & Format(dtSet(SPSN), "yyyy") & ")"
                Call PrntWarn(errFN, strTemp, 11, 6, RecNum, errtxt, NumWarn)
              End If
              If RunDate < dtSet(NextSPSN) Then
                errtxt = "Running date precedes year point " & Format(NextSPSN, "0000") & " set (" & Format(dtSet(NextSPSN), "yyyy") & ")"
                Call PrntWarn(errFN, strTemp, 11, 6, RecNum, errtxt, NumWarn)
              End If
            End If
            ' errtxt is cleared so that only this block's problems are reported. Time zone
            ' problems on a *41* are warnings, unlike the *40* blank time zone, which is an error.
            errtxt = ""
            If Trim(Mid(strTemp, 25, 1)) = "" Then
              errtxt = "Time zone blank."
            Else
              GetTZ(Country(SPSN), State(SPSN), County(SPSN), RunDate, RESTZ, ChangeZone, Daylight, errtxt)
              If RESTZ <> "" Then
                If errtxt = "" And Mid(strTemp, 25, 1) <> RESTZ And Mid(strTemp, 25, 1) <> ChangeZone Then
                  errtxt = "Time zone may be in error"
                End If
              End If
            End If
            If errtxt <> "" Then
              Call PrntWarn(errFN, strTemp, 25, 1, RecNum, errtxt, NumWarn)
            End If
            strDate = Trim(Mid(strTemp, 26, 4))
            If strDate = "" Then
              errtxt = "Time blank"
              Call PrntErr(errFN, strTemp, 26, 4, RecNum, errtxt, NumErrs)
            ElseIf Not IsValidTime(strDate) Then
              errtxt = "Invalid time"
              Call PrntErr(errFN, strTemp, 26, 4, RecNum, errtxt, NumErrs)
            Else
              ' The start time in columns 26-29 in decimal hours must not fall before the
              ' collimation time TCdec, and a time before 5.00 draws a warning.
              BegTime = Val(Mid(strTemp, 26, 2)) + Val(Mid(strTemp, 28, 2)) / 60
              If BegTime < TCdec Then
                errtxt = "Starting time of running before time of collimation"
                Call PrntErr(errFN, strTemp, 26, 4, RecNum, errtxt, NumErrs)
              End If
              If BegTime < 5 Then
                errtxt = "Starting time < 0500 - may be PM rather than 24-hour time"
                Call PrntWarn(errFN, strTemp, 26, 4, RecNum, errtxt, NumWarn)
              End If
            End If
            strDate = Trim(Mid(strTemp, 30, 4))
            If strDate = "" Then
              errtxt = "Time blank"
              Call PrntErr(errFN, strTemp, 30, 4, RecNum, errtxt, NumErrs)
            ElseIf Not IsValidTime(strDate) Then
              errtxt = "Invalid time"
              Call PrntErr(errFN, strTemp, 30, 4, RecNum, errtxt, NumErrs)
            Else
              ' The end time in columns 30-33 must be later than the start, so a running that
              ' crosses midnight is reported as ending before it started.
              EndTime = Val(Mid(strTemp, 30, 2)) + Val(Mid(strTemp, 32, 2)) / 60
              If BegTime = EndTime Then
                errtxt = "Ending time of running same as starting time of running"
                Call PrntErr(errFN, strTemp, 30, 4, RecNum, errtxt, NumErrs)
              ElseIf BegTime > EndTime Then
                errtxt = "Ending time of running before starting time of running"
                Call PrntErr(errFN, strTemp, 30, 4, RecNum, errtxt, NumErrs)
              End If
              If EndTime < 5 Then
                errtxt = "Ending time < 0500 - may be PM rather than 24-hour time"
                Call PrntWarn(errFN, strTemp, 30, 4, RecNum, errtxt, NumWarn)
              End If
            End If
            ' The temperature scale is in column 34, the starting temperature in 35-38 and the
            ' ending temperature in 39-42. A scale switch from the previous record draws a
            ' warning.
            If Mid(strTemp, 34, 1) = " " Then
              errtxt = "Temperature scale blank"
              Call PrntErr(errFN, strTemp, 34, 1, RecNum, errtxt, NumErrs)
            ElseIf Mid(strTemp, 34, 1) = "F" Then
              If TempScale = "C" Then
                errtxt = "Temperature units have changed"
                Call PrntWarn(errFN, strTemp, 34, 1, RecNum, errtxt, NumWarn)
              End If
              TempScale = "F"
              ' Fahrenheit readings pass through FtoC, both for the stored values and for the -40
              ' to 60 bounds, so both scales are tested against the same Celsius limits.
              PreTempUpper = FtoC(CSng(Val(Mid(strTemp, 35, 4))))
              PreTempLower = FtoC(CSng(Val(Mid(strTemp, 39, 4))))
              If FtoC(CSng(Val(Mid(strTemp, 35, 4)))) < -40 Or FtoC(CSng(Val(Mid(strTemp, 35, 4)))) > 60 Then
                errtxt = "Starting temperature out of range"
                Call PrntErr(errFN, strTemp, 35, 4, RecNum, errtxt, NumErrs)
              ElseIf Val(Mid(strTemp, 35, 4)) = 0 Then
                errtxt = "Starting temperature exactly zero"
                Call PrntWarn(errFN, strTemp, 35, 4, RecNum, errtxt, NumWarn)
              End If
              If FtoC(CSng(Val(Mid(strTemp, 39, 4)))) < -40 Or FtoC(CSng(Val(Mid(strTemp, 39, 4)))) > 60 Then
                errtxt = "Ending temperature out of range"
                Call PrntErr(errFN, strTemp, 39, 4, RecNum, errtxt, NumErrs)
              ElseIf Val(Mid(strTemp, 39, 4)) = 0 Then
                errtxt = "Ending temperature exactly zero"
                Call PrntWarn(errFN, strTemp, 39, 4, RecNum, errtxt, NumWarn)
              End If
            ElseIf Mid(strTemp, 34, 1) = "C" Then
              If TempScale = "F" Then
                errtxt = "Temperature units have changed"
                Call PrntWarn(errFN, strTemp, 34, 1, RecNum, errtxt, NumWarn)
              End If
              TempScale = "C"
              PreTempUpper = CSng(Val(Mid(strTemp, 35, 4)))
              PreTempLower = CSng(Val(Mid(strTemp, 39, 4)))
              If Val(Mid(strTemp, 35, 4)) < -40 Or Val(Mid(strTemp, 35, 4)) > 60 Then
                errtxt = "Starting temperature out of range"
                Call PrntErr(errFN, strTemp, 35, 4, RecNum, errtxt, NumErrs)
              ElseIf Val(Mid(strTemp, 35, 4)) = 0 Then
                errtxt = "Starting temperature exactly zero"
                Call PrntWarn(errFN, strTemp, 35, 4, RecNum, errtxt, NumWarn)
              End If
              If Val(Mid(strTemp, 39, 4)) < -40 Or Val(Mid(strTemp, 39, 4)) > 60 Then
                errtxt = "Ending temperature out of range"
                Call PrntErr(errFN, strTemp, 39, 4, RecNum, errtxt, NumErrs)
              ElseIf Val(Mid(strTemp, 39, 4)) = 0 Then
                errtxt = "Ending temperature exactly zero"
                Call PrntWarn(errFN, strTemp, 39, 4, RecNum, errtxt, NumWarn)
              End If
            Else
              errtxt = "Invalid temperature scale"
              Call PrntErr(errFN, strTemp, 34, 1, RecNum, errtxt, NumErrs)
            End If
            ' The stored starting and ending temperatures, both in degrees C, must be within 20 of
            ' each other.
            If Math.Abs(PreTempUpper - PreTempLower) > 20 Then
              errtxt = "Difference between starting and ending temps exceeds 20 deg C"
              Call PrntErr(errFN, strTemp, 35, 8, RecNum, errtxt, NumErrs)
            End If
            If Trim(Mid(strTemp, 35, 4)) = "" Then
              errtxt = "Temperature at starting time blank"
              Call PrntErr(errFN, strTemp, 35, 4, RecNum, errtxt, NumErrs)
            End If
            If Trim(Mid(strTemp, 39, 4)) = "" Then
              errtxt = "Temperature at ending time blank"
              Call PrntErr(errFN, strTemp, 39, 4, RecNum, errtxt, NumErrs)
            End If
            ' Wind code in column 43 and sun code in column 44 must each be 0, 1 or 2; a blank is
            ' an error.
            WindCode = Mid(strTemp, 43, 1)
            Select Case WindCode
              Case " "
                errtxt = "Wind code blank"
              Case "0", "1", "2"
                errtxt = ""
              Case Else
                errtxt = "Invalid wind code"
            End Select
            If errtxt <> "" Then
              Call PrntErr(errFN, strTemp, 43, 1, RecNum, errtxt, NumErrs)
            End If
            SunCode = Mid(strTemp, 44, 1)
            Select Case SunCode
              Case " "
                errtxt = "Sun code blank"
              Case "0", "1", "2"
                errtxt = ""
              Case Else
                errtxt = "Invalid sun code"
            End Select
            If errtxt <> "" Then
              Call PrntErr(errFN, strTemp, 44, 1, RecNum, errtxt, NumErrs)
            End If
            ' The set-up count in columns 45-47 is tested in order. For example, "  7" with two
            ' different rod serials, rod 1 code not "316" and order not "3" only warns, because
            ' errtxt is then cleared. "  0" passes the odd test and reaches the zero error, and "
            ' 42" passes and then warns for exceeding 40.
            If Trim(Mid(strTemp, 45, 3)) = "" Then
              errtxt = "Number of set-ups is blank"
            ElseIf Not IsNumeric(Trim(Mid(strTemp, 45, 3))) Then
              errtxt = "Invalid number of set-ups"
            ElseIf Val(Trim(Mid(strTemp, 45, 3))) Mod 2 <> 0 And RodOneSerial(0) <> RodTwoSerial(0) And RodCode(1) <> "316" And OrderSurv <> "3" Then
              errtxt = "Even number of set-ups required with two rods"
              Call PrntWarn(errFN, strTemp, 45, 3, RecNum, errtxt, NumWarn)
              errtxt = ""
            ElseIf Val(Trim(Mid(strTemp, 45, 3))) = 0 Then
              errtxt = "Number of set-ups cannot be zero"
            Else
              errtxt = ""
            End If
            If errtxt <> "" Then
              Call PrntErr(errFN, strTemp, 45, 3, RecNum, errtxt, NumErrs)
            End If
            If Val(Trim(Mid(strTemp, 45, 3))) > 40 Then
              errtxt = "Number of set-ups exceeds 40"
              Call PrntWarn(errFN, strTemp, 45, 3, RecNum, errtxt, NumWarn)
            End If
            ' The stadia code in column 48 must be F, H or blank. The intercept fields in columns
            ' 49-53 and 54-58 must be numeric when filled.
            StadiaCode = Mid(strTemp, 48, 1)
            Select Case StadiaCode
              Case "F", "H", " "
              Case Else
                errtxt = "Invalid stadia code"
                Call PrntErr(errFN, strTemp, 48, 1, RecNum, errtxt, NumErrs)
            End Select
            If Trim(Mid(strTemp, 49, 5)) <> "" Then
              If Not IsNumeric(Trim(Mid(strTemp, 49, 5))) Then
                errtxt = "Invalid stadia intercepts"
                Call PrntErr(errFN, strTemp, 49, 5, RecNum, errtxt, NumErrs)
              End If
            End If
            If Trim(Mid(strTemp, 54, 5)) <> "" Then
              If Not IsNumeric(Trim(Mid(strTemp, 54, 5))) Then
                errtxt = "Invalid stadia intercepts"
                Call PrntErr(errFN, strTemp, 54, 5, RecNum, errtxt, NumErrs)
              End If
            End If
            ' Each intercept field is four digits plus a tenths digit; for example, "01234" and
            ' "05678" give 123 + 0.4 + 567 + 0.8 = 691.2.
            SMStadiaIntercept = CSng(Val(Mid(strTemp, 49, 4)) + Val(Mid(strTemp, 53, 1)) / 10 + Val(Mid(strTemp, 54, 4)) + Val(Mid(strTemp, 58, 1)) / 10) ' Stadia mid intervals
            If SMStadiaIntercept > 0 Then
              If Mid(strTemp, 48, 1) = "F" Then
                ' Code F uses the sum and code H doubles it; both are scaled by StadiaFactor(0)
                ' over RodFactor and divided by 1000. The multiplication by 1000 further down
                ' undoes that division when no distance field is given.
                RunDist = SMStadiaIntercept * StadiaFactor(0) / RodFactor / 1000
              ElseIf Mid(strTemp, 48, 1) = "H" Then
                RunDist = SMStadiaIntercept * 2 * StadiaFactor(0) / RodFactor / 1000
              End If
              ' Stadia intercepts used with blnCorrApp set and a non-zero *40* collimation draw a
              ' warning.
              If blnCorrApp = True And Val(strCollValue) <> 0 Then
                errtxt = "CollimatiOn Error must be removed in *40* record if" & vbCrLf & Space(16) & "collimation was stored in instrument and stadia values used"
                Call PrntWarn(errFN, strTemp, 49, 10, RecNum, errtxt, NumWarn)
              End If
            End If
            ' The distance units in columns 59-60 may be blank here, unlike on a *42*.
            DSA = Mid(strTemp, 59, 2)
            Select Case DSA
              Case "MT", "KM", "FT", "KF", "YD", "SM", "  "
              Case Else
                errtxt = "Invalid distance units"
                Call PrntErr(errFN, strTemp, 59, 2, RecNum, errtxt, NumErrs)
            End Select
            ' Either intercepts or a distance must be given. When blnDL is True, giving both is
            ' also reported.
            If Trim(Mid(strTemp, 49, 5)) = "" Then
              If Trim(Mid(strTemp, 61, 5)) = "" Then
                errtxt = "Either stadia intercepts or distance must be shown"
                Call PrntErr(errFN, strTemp, 49, 17, RecNum, errtxt, NumErrs)
              End If
            ElseIf Trim(Mid(strTemp, 61, 5)) <> "" And blnDL = True Then
              errtxt = "Either stadia intercepts or distance must be shown"
              Call PrntErr(errFN, strTemp, 49, 17, RecNum, errtxt, NumErrs)
            End If
            ' A distance in columns 61-65, converted by ConvToMt with the record's units,
            ' overrides the stadia value. Otherwise the stadia result is scaled back by 1000.
            If Trim(Mid(strTemp, 61, 5)) <> "" Then
              RunDist = ConvToMt(Val(Mid(strTemp, 61, 5)), DSA)
            Else
              RunDist = RunDist * 1000
            End If
            ' A zero distance is an error, and more than 5000 metres draws a warning.
            If RunDist = 0 Then
              errtxt = "Running distance cannot be zero"
              Call PrntErr(errFN, strTemp, 49, 17, RecNum, errtxt, NumErrs)
            ElseIf RunDist > 5000 Then
              errtxt = "Running distance exceeds 5 km"
              Call PrntWarn(errFN, strTemp, 49, 17, RecNum, errtxt, NumWarn)
            End If
            ' GeoInv computes the distance rdist between the two points' description-file
            ' positions, which is compared with the field distance. A warning is given when the
            ' computed distance exceeds the field distance by more than 350, when the field
            ' distance exceeds it by more than 500, or when it is under 100 while the field
            ' distance is over 200. Only the first matching case warns.
            SLat = DMSToRad(Left(LatLon(SPSN), 6))
            SLon = DMSToRad(Mid(LatLon(SPSN), 7, 7))
            ELat = DMSToRad(Left(LatLon(NextSPSN), 6))
            ELon = DMSToRad(Mid(LatLon(NextSPSN), 7, 7))
            GeoInv(SLat, SLon, ELat, ELon, SAz, BkAz, rdist)
            If rdist - RunDist > 350 Then
              errtxt = "Distance computed from Lat/Lon (" & Format(rdist / 1000, "##0.00") & " km) exceeds field" & vbCrLf & "      distance (" & Format(RunDist / 1000, "##0.00") & " km) by more than 0.35 km"
              Call PrntWarn(errFN, strTemp, 49, 17, RecNum, errtxt, NumWarn)
            ElseIf RunDist - rdist > 500 Then
              errtxt = "Field distance (" & Format(RunDist / 1000, "##0.00") & " km) exceeds distance computed" & vbCrLf & "      from Lat/Lon (" & Format(rdist / 1000, "##0.00") & " km) by more than 0.50 km"
              Call PrntWarn(errFN, strTemp, 49, 17, RecNum, errtxt, NumWarn)
            ElseIf rdist < 100 And RunDist > 200 Then
              errtxt = "Distance computed from Lat/Lon is less than 0.10 km and" & vbCrLf & "      field distance is more than 0.20 km"
              Call PrntWarn(errFN, strTemp, 49, 17, RecNum, errtxt, NumWarn)
            End If
            ' Earlier *41* records for the same section, in either direction, are found through
            ' the lstSeq offsets: points at positions 11-14 and 15-18, distance at 55-59, stadia
            ' code at 42 and intercepts at 43-52. Their distance is converted with this record's
            ' DSA, and one warning at most is given when any differs by more than 100 metres.
            If RecNum > 1 Then
              For lin = 1 To UBound(lstSeq) - 1
                If Mid(lstSeq(lin), 1, 4) = "*41*" Then
                  If (Val(Mid(lstSeq(lin), 11, 4)) = SPSN And Val(Mid(lstSeq(lin), 15, 4)) = NextSPSN) Or
                     (Val(Mid(lstSeq(lin), 11, 4)) = NextSPSN And Val(Mid(lstSeq(lin), 15, 4)) = SPSN) Then
                    OtherRunDist = ConvToMt(Val(Mid(lstSeq(lin), 55, 5)), DSA)
                    If OtherRunDist = 0 Then
                      SStad = CSng(Val(Mid(lstSeq(lin), 43, 4)) + Val(Mid(lstSeq(lin), 47, 1)) / 10 + Val(Mid(lstSeq(lin), 48, 4)) + Val(Mid(lstSeq(lin), 52, 1)) / 10)
                      If Mid(lstSeq(lin), 42, 1) = "F" Then
                        OtherRunDist = SStad * StadiaFactor(0) / RodFactor
                      ElseIf Mid(lstSeq(lin), 42, 1) = "H" Then
                        OtherRunDist = SStad * 2 * StadiaFactor(0) / RodFactor
                      End If
                    End If
                    If Math.Abs(RunDist - OtherRunDist) / 1000 > 0.1 Then
                      errtxt = "Distance > 0.10 km from other runnings"
                      Call PrntWarn(errFN, strTemp, 49, 17, RecNum, errtxt, NumWarn)
                      Exit For
                    End If
                  End If
                End If
              Next lin
            End If
            ' The elevation difference units are in columns 66-67 and the value in 68-77. The
            ' value must be numeric; zero draws a warning, and an absolute value over 1000 is an
            ' error.
            Select Case Mid(strTemp, 66, 2)
              Case "MT", "FT", "YD"
              Case Else
                errtxt = "Invalid elevation difference units"
                Call PrntErr(errFN, strTemp, 66, 2, RecNum, errtxt, NumErrs)
            End Select
            If Trim(Mid(strTemp, 68, 10)) = "" Then
              errtxt = "Field elevation difference blank"
              Call PrntErr(errFN, strTemp, 68, 10, RecNum, errtxt, NumErrs)
            ElseIf Not IsNumeric(Trim(Mid(strTemp, 68, 10))) Then
              errtxt = "Field elevation difference invalid"
              Call PrntErr(errFN, strTemp, 68, 10, RecNum, errtxt, NumErrs)
            ElseIf Val(Mid(strTemp, 68, 10)) = 0 Then
              errtxt = "Field elevation difference should not be zero"
              Call PrntWarn(errFN, strTemp, 68, 10, RecNum, errtxt, NumWarn)
            ElseIf Math.Abs(Val(Mid(strTemp, 68, 10))) > 1000 Then
              errtxt = "Field elevation difference exceeds 1000"
              Call PrntErr(errFN, strTemp, 68, 10, RecNum, errtxt, NumErrs)
            End If
            If Trim(Mid(strTemp, 78, 3)) = "" Then
              errtxt = "Observer initials blank"
              Call PrntErr(errFN, strTemp, 78, 3, RecNum, errtxt, NumErrs)
            Else
              LS = Trim(Mid(strTemp, 78, 3))
              If Not IsAlpha(LS) Then
                errtxt = "Invalid observer initials"
                Call PrntErr(errFN, strTemp, 78, 3, RecNum, errtxt, NumErrs)
              ElseIf Mid(strTemp, 78, 3) <> LastOINIT Then
                errtxt = "Change in observer without new *40* record"
                Call PrntErr(errFN, strTemp, 78, 3, RecNum, errtxt, NumErrs)
                LastOINIT = Mid(strTemp, 78, 3)
              End If
            End If
            ' A *41* not followed by a *43* is flagged in SetupErr for the listing after the loop.
            ' A following *42* with the same columns 11-24 (date and points) is reported, with
            ' both records printed together.
            If PtNum < UBound(bbk) Then
              If Mid(bbk(PtNum + 1), 7, 4) <> "*43*" Then
                SetupErr(RecNum) = True
              End If
              If Mid(bbk(PtNum + 1), 7, 4) = "*42*" Then
                If Mid(bbk(PtNum), 11, 14) = Mid(bbk(PtNum + 1), 11, 14) Then
                  errtxt = "River/valley crossing for same section found"
                  strTemp = strTemp & vbCrLf & bbk(PtNum + 1)
                  Call PrntErr(errFN, strTemp, 11, 14, RecNum, errtxt, NumErrs)
                End If
              End If
            End If
          End If
        Case 42
          ' A *42* whose next record is a *43* with "R" in column 36 is skipped together with that
          ' *43*, by the same PtNum advance as for *41*.
          If Mid(NextLine, 8, 2) = "43" And Mid(NextLine, 36, 1) = "R" Then
            PtNum = PtNum + 1
          Else
            ' Here NumErrs rises with no message. The record is named later in the listing built
            ' from SetupErr, which is set at the end of this branch.
            If Mid(NextLine, 7, 4) <> "*43*" Then
              NumErrs = NumErrs + 1
            End If
            blnR42 = True
            ' The lstMainCorr slot for a *42* is reserved, but no text is stored in it.
            TotalNum41 = TotalNum41 + 1
            ReDim Preserve lstMainCorr(TotalNum41)
            If Trim(Mid(strTemp, 11, 6)) = "" Then
              errtxt = "Crossing date blank."
              Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
            Else
              strDate = Mid(strTemp, 13, 2) & "/" & Mid(strTemp, 15, 2) & "/" & Mid(strTemp, 11, 2)
              strBeginingTime = Mid(strTemp, 26, 2) & ":" & Mid(strTemp, 28, 2)
              If IsDate(strDate) Then
                If IsDate(strBeginingTime) Then
                  RunDate = CDate(strDate & " " & strBeginingTime)
                Else
                  RunDate = CDate(strDate)
                End If
                ' Unlike *41*, the crossing date is compared with the *40* TempDate using the full
                ' four-digit year.
                If Format(RunDate, "yyyyMMdd") <> Format(TempDate, "yyyyMMdd") Then
                  errtxt = "Date of crossing does Not match date of *40* record"
                  Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
                End If
                If RunDate < TStartField Then
                  errtxt = "Crossing date precedes start of field work date in *10* record (" & Format(TStartField, "yyyyMMdd") & ")"
                  Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
                ElseIf RunDate > TEndField Then
                  errtxt = "Crossing date after completion of field work date in *10* record (" & Format(TEndField, "yyyyMMdd") & ")"
                  Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
                End If
                If RunDate < MinDate And Mid(strTemp, 17, 11) = LastChx Then
                  errtxt = "Record(s) Not in chronological order"
                  Call PrntErr(errFN, strTemp, 26, 4, RecNum, errtxt, NumErrs)
                End If
                MinDate = RunDate
              Else
                errtxt = "Invalid crossing date"
                Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
              End If
            End If
            ' Crossing points increment CountALL and mark AllInRunning and AllInRunning2, but they
            ' do not mark AllLeveled.
            If Val(Mid(strTemp, 17, 4)) = 0 Or Not IsNumeric(Mid(strTemp, 17, 4)) Then
              errtxt = "Invalid SPSN"
              Call PrntErr(errFN, strTemp, 17, 4, RecNum, errtxt, NumErrs)
            Else
              SPSN = CShort(Val(Mid(strTemp, 17, 4)))
              CountALL(SPSN) = CountALL(SPSN) + 1
              AllInRunning(SPSN) = True
              If SPSN < MinSSN Then
                MinSSN = SPSN
              ElseIf SPSN > MaxSSN Then
                MaxSSN = SPSN
              End If
            End If
            If Val(Mid(strTemp, 21, 4)) = 0 Or Not IsNumeric(Mid(strTemp, 21, 4)) Then
              errtxt = "Invalid SPSN"
              Call PrntErr(errFN, strTemp, 21, 4, RecNum, errtxt, NumErrs)
            Else
              NextSPSN = CShort(Val(Mid(strTemp, 21, 4)))
              CountALL(NextSPSN) += 1
              AllInRunning2(NextSPSN) = True
              If NextSPSN < MinSSN Then
                MinSSN = NextSPSN
              ElseIf NextSPSN > MaxSSN Then
                MaxSSN = NextSPSN
              End If
            End If
            If Val(Mid(strTemp, 17, 4)) = Val(Mid(strTemp, 21, 4)) Then
              errtxt = "Starting And ending SPSN are the same"
              Call PrntErr(errFN, strTemp, 17, 8, RecNum, errtxt, NumErrs)
            End If
            If Trim(Mid(strTemp, 25, 1)) = "" Then
              errtxt = "Time zone blank"
            Else
              GetTZ(Country(SPSN), State(SPSN), County(SPSN), RunDate, RESTZ, ChangeZone, Daylight, errtxt)
              If RESTZ <> "" Then
                If errtxt = "" And Mid(strTemp, 25, 1) <> RESTZ And Mid(strTemp, 25, 1) <> ChangeZone Then
                  errtxt = "Time zone may be in error"
                End If
              End If
            End If
            If errtxt <> "" Then
              Call PrntWarn(errFN, strTemp, 25, 1, RecNum, errtxt, NumWarn)
            End If
            strDate = Trim(Mid(strTemp, 26, 4))
            ' BegTime is computed before the time is validated, so the *43* comparison uses this
            ' value even when the time field is blank or invalid.
            BegTime = Val(Mid(strTemp, 26, 2)) + Val(Mid(strTemp, 28, 2)) / 60
            If strDate = "" Then
              errtxt = "Time blank"
              Call PrntErr(errFN, strTemp, 26, 4, RecNum, errtxt, NumErrs)
            ElseIf Not IsValidTime(strDate) Then
              errtxt = "Invalid time"
              Call PrntErr(errFN, strTemp, 26, 4, RecNum, errtxt, NumErrs)
            Else
              ' These checks run only while no *40* has yet been followed by a *42*, because
              ' blnRiverCrossing stays True once set.
              If blnRiverCrossing = False Then
                If BegTime < TCdec Then
                  errtxt = "Starting time of crossing before time of collimation"
                  Call PrntErr(errFN, strTemp, 26, 4, RecNum, errtxt, NumErrs)
                End If
                If BegTime < 5 Then
                  errtxt = "Starting time < 0500 - may be PM rather than 24-hour time."
                  Call PrntWarn(errFN, strTemp, 26, 4, RecNum, errtxt, NumWarn)
                End If
              End If
            End If
            ' A crossing end time equal to the start passes; only an earlier end time is reported,
            ' unlike *41*.
            strDate = Trim(Mid(strTemp, 30, 4))
            If strDate = "" Then
              errtxt = "Time blank"
              Call PrntErr(errFN, strTemp, 30, 4, RecNum, errtxt, NumErrs)
            ElseIf Not IsValidTime(strDate) Then
              errtxt = "Invalid ending time of crossing"
              Call PrntErr(errFN, strTemp, 30, 4, RecNum, errtxt, NumErrs)
            Else
              EndTime = Val(Mid(strTemp, 30, 2)) + Val(Mid(strTemp, 32, 2)) / 60
              If BegTime > EndTime Then
                errtxt = "Ending time of crossing before starting time of crossing"
                Call PrntErr(errFN, strTemp, 30, 4, RecNum, errtxt, NumErrs)
              End If
              If EndTime < 5 Then
                errtxt = "Ending time < 0500 - may be PM rather than 24-hour time"
                Call PrntWarn(errFN, strTemp, 30, 4, RecNum, errtxt, NumWarn)
              End If
            End If
            ' Columns 34-58 of a crossing must be blank.
            If Trim(Mid(strTemp, 34, 25)) <> "" Then
              errtxt = "Non-blank"
              Call PrntErr(errFN, strTemp, 34, 25, RecNum, errtxt, NumErrs)
            End If
            ' A crossing must give distance units in columns 59-60 and a numeric distance in
            ' 61-65.
            DSA = Mid(strTemp, 59, 2)
            Select Case DSA
              Case "MT", "KM", "FT", "KF", "YD", "SM"
              Case "  "
                errtxt = "Distance units blank"
                Call PrntErr(errFN, strTemp, 59, 2, RecNum, errtxt, NumErrs)
              Case Else
                errtxt = "Invalid distance units"
                Call PrntErr(errFN, strTemp, 59, 2, RecNum, errtxt, NumErrs)
            End Select
            If Trim(Mid(strTemp, 61, 5)) = "" Then
              errtxt = "Distance blank"
              Call PrntErr(errFN, strTemp, 61, 5, RecNum, errtxt, NumErrs)
            ElseIf Not IsNumeric(Trim(Mid(strTemp, 61, 5))) Then
              errtxt = "Distance invalid"
              Call PrntErr(errFN, strTemp, 61, 5, RecNum, errtxt, NumErrs)
            End If
            If Trim(Mid(strTemp, 61, 5)) <> "" Then
              RunDist = ConvToMt(Val(Mid(strTemp, 61, 5)), DSA)
            Else
              RunDist = RunDist * 1000
            End If
            ' Only a distance given in KM is checked against the inverse between the
            ' description-file positions, and it must agree within 200 metres.
            If Mid(strTemp, 59, 2) = "KM" And Trim(Mid(strTemp, 61, 5)) <> "" Then
              SLat = DMSToRad(Left(LatLon(SPSN), 6))
              SLon = DMSToRad(Mid(LatLon(SPSN), 7, 7))
              ELat = DMSToRad(Left(LatLon(NextSPSN), 6))
              ELon = DMSToRad(Mid(LatLon(NextSPSN), 7, 7))
              GeoInv(SLat, SLon, ELat, ELon, SAz, BkAz, rdist)
              If Math.Abs(rdist - RunDist) > 200 Then
                errtxt = "Distance does Not check inverse from lat/lon in description file by more than 200 M"
                Call PrntErr(errFN, strTemp, 61, 5, RecNum, errtxt, NumErrs)
              End If
            End If
            Select Case Mid(strTemp, 66, 2)
              Case "MT", "FT", "YD"
              Case Else
                errtxt = "Invalid elevation difference units"
                Call PrntErr(errFN, strTemp, 66, 2, RecNum, errtxt, NumErrs)
            End Select
            If Trim(Mid(strTemp, 68, 10)) = "" Then
              errtxt = "Field elevation difference blank"
              Call PrntErr(errFN, strTemp, 68, 10, RecNum, errtxt, NumErrs)
            ElseIf Not IsNumeric(Trim(Mid(strTemp, 68, 10))) Then
              errtxt = "Field elevation difference invalid"
              Call PrntErr(errFN, strTemp, 68, 10, RecNum, errtxt, NumErrs)
            ElseIf Val(Mid(strTemp, 68, 10)) = 0 Then
              errtxt = "Field elevation difference should Not be zero"
              Call PrntWarn(errFN, strTemp, 68, 10, RecNum, errtxt, NumWarn)
            End If
            ' Columns 78-80 of a crossing must be blank.
            If Trim(Mid(strTemp, 78, 3)) <> "" Then
              errtxt = "Non-blank"
              Call PrntErr(errFN, strTemp, 78, 3, RecNum, errtxt, NumErrs)
            End If
            blnR43 = False
            If PtNum < UBound(bbk) Then
              If Mid(bbk(PtNum + 1), 7, 4) <> "*43*" Then
                SetupErr(RecNum) = True
              End If
            End If
          End If
        ' A *43* must not follow another *43*. It is compared with the *41* or *42* just before it
        ' through RunDate, MinDate, SPSN, NextSPSN and BegTime.
        Case 43
          blnR43 = True
          If Val(Mid(bbk(PtNum - 1), 8, 2)) = RecInd Then
            errtxt = "Two correction records in a row."
            Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
          End If
          ' The date in columns 11-16 and the time in columns 25-28 form TCDate2402. The date
          ' alone is kept when the time is not valid.
          If Trim(Mid(strTemp, 11, 6)) = "" Then
            errtxt = "Date blank"
            Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
          Else
            strDate = Mid(strTemp, 13, 2) & "/" & Mid(strTemp, 15, 2) & "/" & Mid(strTemp, 11, 2)
            strBeginingTime = Mid(strTemp, 25, 2) & ":" & Mid(strTemp, 27, 2)
            If IsDate(strDate) Then
              TCDate2402 = CDate(strDate)
            Else
              errtxt = "Invalid date"
              Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
            End If
            If Trim(strBeginingTime) = "" Then
              errtxt = "Time blank"
              Call PrntErr(errFN, strTemp, 25, 4, RecNum, errtxt, NumErrs)
            ElseIf IsDate(strDate) And IsDate(strBeginingTime) Then
              TCDate2402 = CDate(strDate & " " & strBeginingTime)
            Else
              errtxt = "Invalid time"
              Call PrntErr(errFN, strTemp, 25, 4, RecNum, errtxt, NumErrs)
            End If
            ' The day must match RunDate. MinDate was set to RunDate by the preceding *41* or
            ' *42*, so an earlier time is out of order and any other different time is a mismatch.
            If Format(RunDate, "yyyyMMdd") <> Format(TCDate2402, "yyyyMMdd") Then
              errtxt = "Date of running/river crossing does not match date of correction/rejection"
              Call PrntErr(errFN, strTemp, 11, 6, RecNum, errtxt, NumErrs)
            End If
            If TCDate2402 < MinDate Then
              errtxt = "Record(s) Not in chronological order"
              Call PrntErr(errFN, strTemp, 25, 4, RecNum, errtxt, NumErrs)
            ElseIf TCDate2402 <> MinDate Then
              errtxt = "Time of running/river crossing does not match time of correction/rejection"
              Call PrntErr(errFN, strTemp, 25, 4, RecNum, errtxt, NumErrs)
            End If
          End If
          ' The points in columns 17-20 and 21-24 must equal the SPSN and NextSPSN left by the
          ' preceding *41* or *42*.
          If Val(Mid(strTemp, 17, 4)) = 0 Or Not IsNumeric(Mid(strTemp, 17, 4)) Then
            errtxt = "Invalid SPSN"
            Call PrntErr(errFN, strTemp, 17, 4, RecNum, errtxt, NumErrs)
          ElseIf Val(Mid(strTemp, 17, 4)) <> SPSN Then
            errtxt = "SPSN does Not match *41* Or *42* record"
            Call PrntErr(errFN, strTemp, 17, 4, RecNum, errtxt, NumErrs)
          Else
            SPSN = CShort(Val(Mid(strTemp, 17, 4)))
            If SPSN < MinSSN Then
              MinSSN = SPSN
            ElseIf SPSN > MaxSSN Then
              MaxSSN = SPSN
            End If
          End If
          If Val(Mid(strTemp, 21, 4)) = 0 Or Not IsNumeric(Mid(strTemp, 21, 4)) Then
            errtxt = "Invalid SPSN"
            Call PrntErr(errFN, strTemp, 21, 4, RecNum, errtxt, NumErrs)
          Else
            If Val(Mid(strTemp, 21, 4)) <> NextSPSN Then
              errtxt = "SPSN does Not match *41* Or *42* record"
              Call PrntErr(errFN, strTemp, 21, 4, RecNum, errtxt, NumErrs)
            Else
              NextSPSN = CShort(Val(Mid(strTemp, 21, 4)))
              If NextSPSN < MinSSN Then
                MinSSN = NextSPSN
              ElseIf SPSN > MaxSSN Then
                MaxSSN = NextSPSN
              End If
            End If
          End If
          If Val(Mid(strTemp, 17, 4)) = Val(Mid(strTemp, 21, 4)) Then
            errtxt = "Starting And ending SPSN are the same"
            Call PrntErr(errFN, strTemp, 17, 8, RecNum, errtxt, NumErrs)
          End If
          ' When columns 25-28 parse, the time in decimal hours must equal BegTime from the
          ' preceding running, and a time before 5.00 draws a warning.
          strDate = Trim(Mid(strTemp, 25, 4))
          If IsDate(strDate) Then
            TDec2402 = Val(Mid(strTemp, 25, 2)) + Val(Mid(strTemp, 27, 2)) / 60
            If BegTime <> TDec2402 Then
              errtxt = "Starting time of running/river crossing different from time of correction/rejection"
              Call PrntErr(errFN, strTemp, 25, 4, RecNum, errtxt, NumErrs)
            End If
            If TDec2402 < 5 Then
              errtxt = "Time < 0500 - may be PM rather than 24-hour time."
              Call PrntWarn(errFN, strTemp, 25, 4, RecNum, errtxt, NumWarn)
            End If
          End If
          ' A *43* after a *42* must be blank in columns 29-79.
          If Mid(lastLine, 7, 4) = "*42*" And Trim(Mid(strTemp, 29, 51)) <> "" Then
            errtxt = "Columns 29-80 must be blank for river crossings"
            Call PrntErr(errFN, strTemp, 29, 51, RecNum, errtxt, NumErrs)
          End If
          errtxt = ""
          ' After a *41* with a non-zero distance, a blank refraction correction in columns 29-35
          ' (with column 36 blank) or one over 2 per km draws a warning. For example, 1.5 over 500
          ' metres gives 1.5 × 1000 / 500 = 3, which warns.
          If Mid(lastLine, 7, 4) <> "*42*" Then
            If RunDist > 0 Then
              If Trim(Mid(strTemp, 29, 7)) = "" And Trim(Mid(strTemp, 36, 1)) = "" Then
                errtxt = "The refraction correction Is blank on line " & Format(RecNum, "")
              ElseIf Math.Abs(Val(Trim(Mid(strTemp, 29, 7)))) * 1000 / RunDist > 2 Then
                errtxt = "The refraction correction exceeds +-2 millimeters per km."
              End If
            End If
          End If
          If errtxt <> "" Then
            Call PrntWarn(errFN, strTemp, 29, 7, RecNum, errtxt, NumWarn)
          End If
          ' The rejection code in column 36 may be F, O or blank.
          rejection = Mid(strTemp, 36, 1)
          Select Case rejection
            Case "F", "O", " ", ""
            Case Else
              errtxt = "Invalid rejection code"
              Call PrntErr(errFN, strTemp, 36, 1, RecNum, errtxt, NumErrs)
          End Select
          ' Columns 37-43 are reported when filled while blnDL is False.
          If Trim(Mid(strTemp, 37, 7)) <> "" Then
            If Not blnDL Then
              errtxt = "Leave blank for digital leveling"
              Call PrntErr(errFN, strTemp, 37, 7, RecNum, errtxt, NumErrs)
            End If
          End If
          errtxt = ""
          ' The temperature checks in columns 44-60 apply only when the previous record was not a
          ' *42*.
          If Mid(lastLine, 7, 4) <> "*42*" Then
            Select Case Mid(strTemp, 44, 1)
              Case " ", ""
                errtxt = "Temperature scale blank"
              Case "F"
                If TempScale = "C" Then
                  errtxt = "Temperature units have changed"
                  Call PrntWarn(errFN, strTemp, 44, 1, RecNum, errtxt, NumWarn)
                End If
                TempScale = "F"
                ' The mean upper probe temperature in columns 45-49, passed through FtoC when the
                ' scale is F, must be within 10 of the *41* starting temperature PreTempUpper.
                If Math.Abs(FtoC(CSng(Val(Mid(strTemp, 45, 5)))) - PreTempUpper) > 10 Then
                  errtxt = "Mean upper probe temp > than 10 deg C different than starting temp"
                  Call PrntErr(errFN, strTemp, 45, 5, RecNum, errtxt, NumErrs)
                End If
              Case "C"
                If TempScale = "F" Then
                  errtxt = "Temperature units have changed"
                  Call PrntWarn(errFN, strTemp, 44, 1, RecNum, errtxt, NumWarn)
                End If
                TempScale = "C"
                If Math.Abs(Val(Mid(strTemp, 45, 5)) - PreTempUpper) > 10 Then
                  errtxt = "Mean upper probe temp > than 10 deg C different than starting temp"
                  Call PrntErr(errFN, strTemp, 45, 5, RecNum, errtxt, NumErrs)
                End If
              Case Else
                errtxt = "Invalid temperature scale"
            End Select
            If errtxt <> "" Then
              Call PrntErr(errFN, strTemp, 44, 1, RecNum, errtxt, NumErrs)
            End If
            ' Blank mean probe temperatures only warn, and not at all when the order is "3".
            If Trim(Mid(strTemp, 45, 5)) = "" And OrderSurv <> "3" Then
              errtxt = "Mean upper probe temperature blank"
              Call PrntWarn(errFN, strTemp, 45, 5, RecNum, errtxt, NumWarn)
            End If
            If Trim(Mid(strTemp, 50, 5)) = "" And OrderSurv <> "3" Then
              errtxt = "Mean lower probe temperature blank"
              Call PrntWarn(errFN, strTemp, 50, 5, RecNum, errtxt, NumWarn)
            End If
            ' The difference between the upper (45-49) and lower (50-54) means uses the raw
            ' values, without FtoC, and must not exceed 3.
            If Math.Abs(Val(Mid(strTemp, 45, 5)) - Val(Mid(strTemp, 50, 5))) > 3 Then
              errtxt = "Difference in mean probe temperatures exceeds 3 degrees"
              Call PrntErr(errFN, strTemp, 45, 10, RecNum, errtxt, NumErrs)
            End If
            errtxt = ""
            ' The temperature code in column 60 must be O or P. Columns 61-71 must be blank.
            Select Case Mid(strTemp, 60, 1)
              Case " ", ""
                errtxt = "Temperature code blank"
              Case "O", "P"
              Case Else
                errtxt = "Invalid temperature code"
            End Select
            If errtxt <> "" Then
              Call PrntErr(errFN, strTemp, 60, 1, RecNum, errtxt, NumErrs)
            End If
          End If
          If Trim(Mid(strTemp, 61, 11)) <> "" Then
            errtxt = "Non-blank"
            Call PrntErr(errFN, strTemp, 61, 11, RecNum, errtxt, NumErrs)
          End If
        ' A *90* carries the state in columns 11-12, the PID in 17-22, the designation in 24-48,
        ' the quad identifier in 49-54, the year in 68-71 and the units (M or F) in column 72.
        Case 90
          LS = Mid(strTemp, 11, 2)
          If Not IsValidState(LS) Then
            errtxt = "Invalid state code"
            Call PrntErr(errFN, strTemp, 11, 2, RecNum, errtxt, NumErrs)
          End If
          LS = Mid(strTemp, 17, 6)
          If Not isValidPID(LS) Then
            errtxt = "Invalid PID"
            Call PrntErr(errFN, strTemp, 17, 6, RecNum, errtxt, NumErrs)
          End If
          If Trim(Mid(strTemp, 24, 25)) = "" Then
            errtxt = "Designation missing"
            Call PrntErr(errFN, strTemp, 24, 25, RecNum, errtxt, NumErrs)
          End If
          If Trim(Mid(strTemp, 49, 6)) = "" Then
            errtxt = "Quad identifier missing"
            Call PrntErr(errFN, strTemp, 49, 6, RecNum, errtxt, NumErrs)
          Else
            ' The quad identifier must be six numeric characters, with columns 49-50 at most 90,
            ' columns 51-53 at most 360 and column 54 from 1 to 4.
            errtxt = "Invalid quad identifier"
            If Not (Val(Mid(strTemp, 54, 1)) >= 1 And Val(Mid(strTemp, 54, 1)) <= 4 And
               IsNumeric(Mid(strTemp, 49, 6)) And Val(Mid(strTemp, 49, 2)) <= 90 And
               Val(Mid(strTemp, 51, 3)) <= 360) Then
              errtxt = "Invalid quad identifier"
              Call PrntErr(errFN, strTemp, 49, 6, RecNum, errtxt, NumErrs)
            End If
          End If
          If Trim(Mid(strTemp, 68, 4)) = "" Then
            errtxt = "Year missing"
            Call PrntErr(errFN, strTemp, 68, 4, RecNum, errtxt, NumErrs)
          Else
            LS = Mid(strTemp, 68, 4)
            If Not isValidDate(LS) Then
              errtxt = "Invalid year"
              Call PrntErr(errFN, strTemp, 68, 4, RecNum, errtxt, NumErrs)
            End If
          End If
          If Trim(Mid(strTemp, 72, 1)) = "" Then
            errtxt = "Units missing"
            Call PrntErr(errFN, strTemp, 72, 1, RecNum, errtxt, NumErrs)
          Else
            If Mid(strTemp, 72, 1) <> "M" And Mid(strTemp, 72, 1) <> "F" Then
              errtxt = "Invalid units"
              Call PrntErr(errFN, strTemp, 72, 1, RecNum, errtxt, NumErrs)
            End If
          End If
        ' A *91* carries the state in columns 11-12, the PID in 17-22, the agency symbol in 31-36,
        ' a YYYYMMDD date in 63-70 and the units in column 72.
        Case 91
          LS = Mid(strTemp, 11, 2)
          If Not IsValidState(LS) Then
            errtxt = "Invalid state code"
            Call PrntErr(errFN, strTemp, 11, 2, RecNum, errtxt, NumErrs)
          End If
          LS = Mid(strTemp, 17, 6)
          If Not isValidPID(LS) Then
            errtxt = "Invalid PID"
            Call PrntErr(errFN, strTemp, 17, 6, RecNum, errtxt, NumErrs)
          End If
          If Trim(Mid(strTemp, 31, 6)) = "" Then
            errtxt = "Agency symbol missing"
            Call PrntErr(errFN, strTemp, 31, 6, RecNum, errtxt, NumErrs)
          End If
          If Trim(Mid(strTemp, 63, 8)) = "" Then
            errtxt = "Date missing"
            Call PrntErr(errFN, strTemp, 63, 8, RecNum, errtxt, NumErrs)
          Else
            LS = Mid(strTemp, 63, 8)
            If Not isValidDate(LS) Then
              errtxt = "Invalid date"
              Call PrntErr(errFN, strTemp, 63, 8, RecNum, errtxt, NumErrs)
            End If
          End If
          If Trim(Mid(strTemp, 72, 1)) = "" Then
            errtxt = "Units missing"
            Call PrntErr(errFN, strTemp, 72, 1, RecNum, errtxt, NumErrs)
          Else
            If Mid(strTemp, 72, 1) <> "M" And Mid(strTemp, 72, 1) <> "F" Then
              errtxt = "Invalid units"
              Call PrntErr(errFN, strTemp, 72, 1, RecNum, errtxt, NumErrs)
            End If
          End If
        ' A *92* carries the state in columns 11-12, the designation in 24-48, the year in 68-71
        ' and the units in column 72, and has no PID check.
        Case 92
          LS = Mid(strTemp, 11, 2)
          If Not IsValidState(LS) Then
            errtxt = "Invalid state code"
            Call PrntErr(errFN, strTemp, 11, 2, RecNum, errtxt, NumErrs)
          End If
          If Trim(Mid(strTemp, 24, 25)) = "" Then
            errtxt = "Designation missing"
            Call PrntErr(errFN, strTemp, 24, 25, RecNum, errtxt, NumErrs)
          End If
          If Trim(Mid(strTemp, 68, 4)) = "" Then
            errtxt = "Year missing"
            Call PrntErr(errFN, strTemp, 68, 4, RecNum, errtxt, NumErrs)
          Else
            LS = Mid(strTemp, 68, 4)
            If Not isValidDate(LS) Then
              errtxt = "Invalid year"
              Call PrntErr(errFN, strTemp, 68, 4, RecNum, errtxt, NumErrs)
            End If
          End If
          If Trim(Mid(strTemp, 72, 1)) = "" Then
            errtxt = "Units missing"
            Call PrntErr(errFN, strTemp, 72, 1, RecNum, errtxt, NumErrs)
          Else
            If Mid(strTemp, 72, 1) <> "M" And Mid(strTemp, 72, 1) <> "F" Then
              errtxt = "Invalid units"
              Call PrntErr(errFN, strTemp, 72, 1, RecNum, errtxt, NumErrs)
            End If
          End If
        ' Any other numeric type on a non-empty line is an invalid record type.
        Case Else
          If strTemp <> "" Then
            errtxt = "Invalid record type"
            Call PrntErr(errFN, strTemp, 11, 2, RecNum, errtxt, NumErrs)
          End If
      End Select
    Next PtNum
    ' After the loop, strTemp holds the last line and lastLine the one before. Identical text from
    ' column 11 onward is reported as a duplicated ending record.
    If Trim(Mid(strTemp, 11)) <> "" And Mid(strTemp, 11) = Mid(lastLine, 11) Then
      errtxt = "Ending record duplicated"
      Call PrntErr(errFN, "", 0, 0, RecNum - 1, errtxt, NumErrs)
    End If
    ' The final record is expected to carry nothing after column 10. The check is skipped when
    ' blnTC is set.
    If blnTC = False And Trim(Mid(strTemp, 11, 70)) <> "" Then
      errtxt = "Data set termination record Or EOL character(s) Not found"
      Call PrntErr(errFN, "", 0, 0, RecNum, errtxt, NumErrs)
    End If
    ' A blank final line falls back to the line before it, so the job code comparison sees the
    ' last real record.
    If strTemp = "" Then strTemp = lastLine
    If blnTC = False And Mid(strTemp, 8, 2) <> strJobCode Then
      errtxt = "Ending job code does Not match beginning job code"
      Call PrntErr(errFN, strTemp, 8, 2, RecNum, errtxt, NumErrs)
    End If
    frmMain.PB.Visible = False

    ' Each listed instrument and rod is looked up through IsEquipInEDB only when the network check
    ' succeeds and blnHQEmp is set. Index 0 is the empty seed and is skipped, and Mid from column
    ' 4 drops the three-character code, leaving the serial for the message.
    If IsWebConnected("https://www.google.com") And blnHQEmp = True Then
      For lin = 1 To UBound(arrInstruments)
        If Not IsEquipInEDB(arrInstruments(lin), gblTimeOut) Then
          Print(errFN, "    --(ERROR) ")
          Print(errFN, "Instrument serial number " & Trim(Mid(arrInstruments(lin), 4)))
          PrintLine(errFN, " Not in Contoso leveling equipment database!")
          NumErrs += 1
        End If
      Next lin
      For lin = 1 To UBound(arrRods)
        If Not IsEquipInEDB(arrRods(lin), gblTimeOut) Then
          Print(errFN, "    --(ERROR) ")
          Print(errFN, "Rod serial number " & Trim(Mid(arrRods(lin), 4)))
          PrintLine(errFN, " Not in Contoso leveling equipment database!")
          NumErrs += 1
        End If
      Next lin
    End If

    ' SortStringList receives lstMainCorr and 81, the position where the serial starts. The
    ' overlap loop then compares each entry only with the entry just before it.
    Call SortStringList(lstMainCorr, 81)
    ' IntSerial(0) is cleared so that the first entry cannot match a serial left from the main
    ' pass; it then holds the previous entry's serial.
    IntSerial(0) = ""
    For lin = 1 To UBound(lstMainCorr)
      strDate = Mid(lstMainCorr(lin), 11, 6)
      strBeginingTime = Mid(lstMainCorr(lin), 26, 4)
      If isValidDate(strDate) And IsValidTime(strBeginingTime) Then
        ' Start and end come from the entry's date in columns 11-16, start time in 26-29 and end
        ' time in 30-33. For example, a previous running on 230415 ending at 0915 and the next
        ' one, with the same serial, starting at 0900 are printed as overlapping.
        dtRunStart = CDate(Mid(lstMainCorr(lin), 13, 2) & "/" & Mid(lstMainCorr(lin), 15, 2) & "/" & Mid(lstMainCorr(lin), 11, 2) & " " & Mid(lstMainCorr(lin), 26, 2) & ":" & Mid(lstMainCorr(lin), 28, 2))
        If dtRunStart < dtLastRunEnd And IntSerial(0) = Mid(lstMainCorr(lin), 81, 8) Then
          PrintLine(errFN, "")
          PrintLine(errFN, "Running time overlaps")
          PrintLine(errFN, Left(lstMainCorr(lin - 1), 80))
          PrintLine(errFN, Left(lstMainCorr(lin), 80))
          NumErrs += 1
        End If
      End If
      strDate = Mid(lstMainCorr(lin), 11, 6)
      strBeginingTime = Mid(lstMainCorr(lin), 26, 4)
      If isValidDate(strDate) And IsValidTime(strBeginingTime) Then
        ' The previous end and serial are updated only for entries with a valid date and start
        ' time, so an entry without them leaves the comparison pointing at the last valid entry.
        dtLastRunEnd = CDate(Mid(lstMainCorr(lin), 13, 2) & "/" & Mid(lstMainCorr(lin), 15, 2) & "/" & Mid(lstMainCorr(lin), 11, 2) & " " & Mid(lstMainCorr(lin), 30, 2) & ":" & Mid(lstMainCorr(lin), 32, 2))
        IntSerial(0) = Mid(lstMainCorr(lin), 81, 8)
      End If
    Next lin
    ' ChkDateDiscontinuity returns its text in strTmp, which is printed when not blank. strTmp is
    ' then reused as a marker that the heading below has been printed.
    ChkDateDiscontinuity(bbk, strTmp, NumWarn, errtxt)
    If Trim(strTmp) <> "" Then PrintLine(errFN, strTmp)
    strTmp = ""
    errtxt = ""
    ' Flagged records are listed under one heading, seven characters each (record number plus a
    ' space). A line is flushed once it passes 72 characters, that is, after 11 entries, since 77
    ' > 72.
    For lin = 1 To UBound(bbk)
      If SetupErr(lin) = True Then
        If strTmp = "" Then
          PrintLine(errFN, "")
          PrintLine(errFN, "No correction (*43*) records followed these records - *43* records are required after *42* records!")
          PrintLine(errFN, "")
          strTmp = "X"
        End If
        errtxt = errtxt & Mid(bbk(lin - 1), 1, 6) & " "
        If Len(errtxt) > 72 Then
          PrintLine(errFN, errtxt)
          errtxt = ""
        End If
      End If
    Next lin
    If errtxt <> "" Then
      PrintLine(errFN, errtxt)
    End If
    PrintLine(errFN, "")

    ' BuildNeighbor fills lstLNI from the point range and bbk before the per-point checks read it.
    Call BuildNeighbor(PartNum, lstLNI, MinSSN, MaxSSN, arrSTN, arcc, bbk)

    ' Each point in the range is checked for a *30* record without any running, or a running
    ' without a *30* record.
    For PtNum = MinSSN To MaxSSN
      If Not AllInDesc(PtNum) Then
        If AllInRunning(PtNum) Or AllInRunning2(PtNum) Then
          Print(errFN, TAB(5), "--(ERROR) ")
          PrintLine(errFN, "No abstract record found for point " & Format(PtNum, "0000"))
          NumErrs = NumErrs + 1
        End If
      Else
        If AllInDesc(PtNum) And Not AllInRunning(PtNum) And Not AllInRunning2(PtNum) Then
          Print(errFN, TAB(5), "--(ERROR) ")
          PrintLine(errFN, "No running record found for point " & Format(PtNum, "0000"))
          NumErrs = NumErrs + 1
        End If
      End If
      ' Points flagged in blnEBM are exempt. Other leveled points need at least twice
      ' lstLNI(point, 10) appearances in CountALL, unless the order is "3".
      If AllLeveled(PtNum) And Not blnEBM(PtNum) Then
        If CountALL(PtNum) < lstLNI(PtNum, 10) * 2 And OrderSurv <> "3" Then
          Print(errFN, TAB(5), "--(WARNING) ")
          PrintLine(errFN, "Insufficient runnings to New bench mark " & Format(PtNum, "0000"))
          NumWarn = NumWarn + 1
        End If
      End If
      If AllLeveled(PtNum) And Des(PtNum) = "" Then
        Print(errFN, TAB(5), "--(WARNING) ")
        PrintLine(errFN, "No description found for point " & Format(PtNum, "0000"))
        NumWarn = NumWarn + 1
      End If
    Next PtNum
    ' Marks with a description that were never leveled are listed 13 to a line, except when blnTC
    ' is set.
    If Not blnTC Then
      PrintLine(errFN, "MARKS DESCRIBED BUT NOT LEVELED TO:")
      lin = 0
      For PtNum = 1 To HighSSN
        If Des(PtNum) <> "" And Not AllLeveled(PtNum) Then
          lin += 1
          Print(errFN, Format(PtNum, "0000") & "  ")
          If lin = 13 Then
            PrintLine(errFN, "")
            lin = 0
          End If
        End If
      Next PtNum
      PrintLine(errFN, "")
    End If

    ' The footer prints the accumulated totals, which include any counts passed in by the caller.
    PrintLine(errFN, New String("-"c, 80))
    PrintLine(errFN, "END OF ERROR LISTING")
    PrintLine(errFN, "ERRORS:" & NumErrs)
    PrintLine(errFN, "WARNINGS:" & NumWarn)
    PrintLine(errFN, "COMPLETED: " & Format(Now, "HH:mm:ss") & " " & Format(Today, "dddd, dd MMMM yyyy"))
    FileClose(errFN)

    ' FTA is called on the same input path with bbk and strFileType before the stamping loop,
    ' which reads strFileType to choose line endings.
    If Trim(BbkObsFile) <> "" Then
      FTA(BbkObsFile, bbk, strFileType, errtxt, False)
    Else
      FTA(RstObsFile, bbk, strFileType, errtxt, False)
    End If

    ' The result is stamped into the *15* records: an existing stamp is rewritten, and otherwise a
    ' new stamp is added after the last *15* that precedes a *30*.
    For PtNum = LBound(bbk) To UBound(bbk)
      If Mid(bbk(PtNum), 7, 4) = "*15*" Then
        ' When the line after a *15* is already a stamp, it is rewritten in place. Each version
        ' part is formatted as two digits, so major 3, minor 7 and revision 12 give "03.07.12".
        If Mid(bbk(PtNum + 1), 7, 32) = "*15*CHECKED BY MELVOLIO VERSION " Then
          ' Left 38 keeps the six-digit record number and the 32-character prefix "*15*CHECKED BY
          ' MELVOLIO VERSION ".
          bbk(PtNum + 1) = Left(bbk(PtNum + 1), 38) & Fmt(My.Application.Info.Version.Major, "00") & "." & Fmt(My.Application.Info.Version.Minor, "00") & "." & Fmt(gblRevision, "00") & " "
          ' The stamp ends with today's eight-digit date and either " - OKAY" or the error count
          ' followed by " ERROR(S) FOUND".
          If NumErrs = 0 Then
            bbk(PtNum + 1) = bbk(PtNum + 1) & Format(Today, "yyyyMMdd") & " - OKAY"
          Else
            bbk(PtNum + 1) = bbk(PtNum + 1) & Format(Today, "yyyyMMdd") & " " & NumErrs.ToString & " ERROR(S) FOUND"
          End If
        ElseIf Mid(bbk(PtNum), 7, 32) = "*15*CHECKED BY MELVOLIO VERSION " Then
          ' The stamp record itself is a *15*. Skipping it keeps it from being treated as the *15*
          ' that gets a new stamp after it.
          Continue For
        ElseIf Mid(bbk(PtNum + 1), 7, 4) = "*30*" Then
          ' The new stamp is appended to this same element after a line break, so bbk keeps its
          ' length. It is numbered as this record's number plus 5, in six digits; for example,
          ' "000012" gives "000017".
          NumRecs = CInt(Val(Left(bbk(PtNum), 6)) + 5)
          ' A strFileType value of "DOS" gets CR LF; any other value gets LF.
          If strFileType = "DOS" Then
            bbk(PtNum) = bbk(PtNum) & vbCrLf
          Else
            bbk(PtNum) = bbk(PtNum) & vbLf
          End If
          bbk(PtNum) = bbk(PtNum) & Fmt(NumRecs, "000000") & "*15*CHECKED BY MELVOLIO VERSION " _
                   & Fmt(My.Application.Info.Version.Major, "00") & "." & Fmt(My.Application.Info.Version.Minor, "00") & "." & Fmt(gblRevision, "00") & " "
          ' The new stamp ends with the same date and result text as a rewritten one.
          If NumErrs = 0 Then
            bbk(PtNum) = bbk(PtNum) & Format(Today, "yyyyMMdd") & " - OKAY"
          Else
            bbk(PtNum) = bbk(PtNum) & Format(Today, "yyyyMMdd") & " " & NumErrs.ToString & " ERROR(S) FOUND"
          End If
        End If
      End If
    Next PtNum
    ' bbk is written back to whichever input path was set. The RstObsFile path is passed "UNIX"
    ' instead of strFileType.
    If BbkObsFile <> "" Then
      ATF(BbkObsFile, bbk, strFileType, errtxt, 0)
    ElseIf RstObsFile <> "" Then
      ATF(RstObsFile, bbk, "UNIX", errtxt, 0)
    End If
    ' A non-empty errtxt from ATF sends control to the handler, with Err.Number at 0.
    If errtxt <> "" Then
      GoTo ErrHandler
    End If
    frmMain.PB.Visible = False
    frmMain.sbStatusBar.Items(0).Text = ""
    ' Exit Sub keeps a normal run from falling through into the handler.
    Exit Sub
' The handler is reached both by raised errors and by GoTo. FileClose with no arguments closes
' every open file, including the listing. On GoTo paths Err.Number is 0, so FileError ends as 0,
' and errtxt carries the reason to SaveErrorInfo.
ErrHandler:
    FileClose()
    frmMain.PB.Visible = False
    frmMain.sbStatusBar.Items(0).Text = ""
    FileError = Err.Number
    SaveErrorInfo(Err.Description, errtxt, "modChkVObs", "ChkVertObs")
  End Sub
End Module
