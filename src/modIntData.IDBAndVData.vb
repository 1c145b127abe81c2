' Downloads survey mark data for a list of pids from the web service at BaseUrl, 100 pids per
' request, and turns each reply into pipe-delimited rows. GetIDBDataForAllJson deserializes JSON
' into clsMarkData records, fills a missing NAD 83 position from the NAD 27 one, and writes the
' rows and the pids with shortened designations to files in gblAppDataFolder. GetVDataForAll
' strips the tags from an HTML table of vertical data, keeps one ranked row per pid unless all
' rows are wanted, and puts the rows back in input order. GetVDataForOne wraps it for one pid.
' Errors come back through ErrMsg, and progress is shown on frmMain.
Imports Newtonsoft.Json

Partial Module modIntData


    ''' <summary>
    ''' Each entry of arrPids may hold its six-character pid at column 1, 2, 6 or 7. The first entry
    ''' that matches one of these columns sets the column for every entry. A row is stored at index
    ''' k+j: the block offset plus the record's place in that block's reply. Rows line up with
    ''' arrPids only as far as the service returns one record per pid, in order.
    ''' </summary>
    Public Sub GetIDBDataForAllJson(ByRef arrPids() As String, ByRef arrIDBData() As String, intTimeOut As Integer, ByRef ErrMsg As String, Optional blnChangePB As Boolean = False)

        ' Starts with one empty slot, so the array exists for the file write even when no
        ' designation was shortened.
        Dim arrDesigSingleton() As String
        Dim objData As clsMarkData
        Dim i As Integer
        Dim j, k As Integer
        Dim intDesigCount As Integer
        Dim intPidPosition As Integer
        Dim strPid As String = ""
        Dim strURL As String = ""
        Dim strBaseURL As String = ""
        Dim strJson As String = ""
        Dim strLat As String = ""
        Dim strLon As String = ""
        Dim dblLatRad As Double
        Dim dblLonRad As Double

        'The pid list is sent to the service in blocks of 100 until all pids are done.
        'Data is saved to file here.

        ReDim arrDesigSingleton(0)
        ' One step per entry, e.g. UBound 249 gives a maximum of 250.
        If blnChangePB Then frmMain.PB.Maximum = UBound(arrPids) + 1

        'Json download.
        strBaseURL = BaseUrl + "/neighbors41/discreps?PIDS="

        'Parse through pids array till the first pid is found.
        ' we see what pid position we are dealing with.
        For i% = 0 To UBound(arrPids)
            ' Column 1 is tested first, so an entry that starts with a valid pid is read at
            ' position 1. If no entry matches any column, intPidPosition stays 0.
            If isValidPID(Left(arrPids(i%), 6)) Then
                intPidPosition% = 1
                Exit For
            ElseIf isValidPID(Mid(arrPids(i%), 2, 6)) Then
                intPidPosition% = 2
                Exit For
            ElseIf isValidPID(Mid(arrPids(i%), 6, 6)) Then
                intPidPosition% = 6
                Exit For
            ElseIf isValidPID(Mid(arrPids(i%), 7, 6)) Then
                intPidPosition% = 7
                Exit For
            End If
        Next

        If intPidPosition% = 0 Then
            ErrMsg = "Location Of pids Not found In array."
            Exit Sub
        End If

        For i% = LBound(arrPids) To UBound(arrPids)
            strPid$ = Mid(arrPids(i%), intPidPosition%, 6)
            If strPid$ <> "" Then
                If isValidPID(strPid$) = False Then
                    ErrMsg = "Invalid Pid (" & strPid$ & ") - line " & (i% + 1).ToString & "!"
                    Exit Sub
                End If
            End If
        Next


        'We will do the whole pid list in hundreds until we are done.
        'These changes done to enable long pid lists.
        '*****************************************************************

        frmMain.sbStatusBar.Items.Item(0).Text = "Downloading Mark Data..."
        ' Covers at most 500 blocks of 100, i.e. 50,000 entries. k is the index of the block's
        ' first entry and starts at 0.
        For i% = 1 To 500

            strURL = strBaseURL

            '****************************
            'At most 100 pids per request.
            For j% = 0 To 99

                ' A blank entry is left out of the URL but still uses one of the block's 100
                ' slots. The exit test below keeps j+k from passing UBound.
                If Trim(arrPids(j% + k%)) <> vbNullString Then
                    strURL = strURL & Mid(arrPids(j% + k%), intPidPosition%, 6) & "+"
                End If

                If j% + k% = UBound(arrPids) Then Exit For

            Next j

            ' Drops the trailing "+" separator.
            strURL = Left(strURL, Len(strURL) - 1)
            strURL = strURL + "&output=json"


            '****************************

            GetIntData(strURL, strJson, gblTimeOut, 3, ErrMsg)

            ' Both failure branches end the download loop. A reply that is empty with no error
            ' leaves ErrMsg empty, so the rows gathered so far are still written to file. Any
            ' error message stops the sub before the files are written.
            If ErrMsg = vbNullString And strJson <> vbNullString Then
                'Data received.
            Else
                If InStr(1, ErrMsg, "null") > 0 Or InStr(ErrMsg, "Unable to connect") > 0 Then
                    'null (empty) pid list.
                    Exit For
                Else
                    'GetIntData has already alerted the operator while downloading data.
                    frmMain.sbStatusBar.Items.Item(0).Text = ""
                    Exit For
                End If
            End If

            ' From here j counts the records placed from this block, so each row lands at index
            ' k+j.
            j% = 0

            Dim response As Object
            response = JsonConvert.DeserializeObject(Of List(Of clsMarkData))(strJson)

            For Each objData In response

                'Collect pids whose designation is shortened.
                If Trim(objData.DESIGNATION) <> ShortDesi(objData.DESIGNATION, objData.SETTING_DATE, objData.COUNTY_NAME, objData.SETTING_AGENCY, objData.STAMPING, objData.LOGO, False, True) Then
                    ReDim Preserve arrDesigSingleton(intDesigCount)
                    arrDesigSingleton(intDesigCount) = objData.PID
                    intDesigCount = intDesigCount + 1
                End If

                'No NAD 83 position: convert the NAD 27 position.
                If objData.NAD_83_LAT = vbNullString And objData.NAD_27_LAT <> vbNullString Then
                    ' The converted values go to radians and back through RadToDMS to take its
                    ' formatting before the fixed N and W prefixes are added. An error message set
                    ' here is not cleared, so it also stops the file writes at the end.
                    NCAT2783ForOne(objData.NAD_27_LAT, objData.NAD_27_LON, strLat, strLon, ErrMsg)
                    dblLatRad = DMSToRad(strLat)
                    dblLonRad = DMSToRad(strLon)
                    RadToDMS(dblLatRad, strLat, 4, 0, False, False)
                    RadToDMS(dblLonRad, strLon, 4, 0, False, True)
                    objData.NAD_83_LAT = "N" + strLat
                    objData.NAD_83_LON = "W" + strLon
                End If


                ' Grows the array just enough to hold the current index, and Preserve keeps
                ' earlier rows.
                ReDim Preserve arrIDBData(j% + k%)
                'This is the IDB single-station report, so not all fields
                'are as on original IDB web site page.
                If objData.CONDITION = "Z" Then
                    'More or less what IDB web site does.
                    'Otherwise, these fields can show as empty.
                    If Trim(modCalcs.RemNull(objData.SETTING_DATE)) = vbNullString Then objData.SETTING_DATE = objData.RECOVERY_DATE
                    ' RemNull is applied before the blank test, so a setting field that holds only
                    ' a null marker also takes the recovery value.
                    If Trim(modCalcs.RemNull(objData.SETTING_AGENCY)) = vbNullString Then objData.SETTING_AGENCY = objData.RECOVERY_AGENCY
                End If


                ' The row has 37 fields, each preceded by "|". Split therefore gives an empty
                ' element 0, and UID is at index 1.
                If isValidPID(objData.PID) Then
                    arrIDBData(j% + k%) = "|" & objData.UID & "|" _
                    & objData.DESIGNATION & "|" & objData.VM_NO & "|" _
                    & objData.PID & "|" & objData.ALIAS & "|" _
                    & objData.COUNTRY & "|" & objData.STATE & "|" _
                    & objData.COUNTY_NAME & "|" _
                    & objData.SETTING_AGENCY & "|" _
                    & objData.SETTING_DATE & "|" _
                    & objData.RECOVERY_DATE & "|" _
                    & objData.RECOVERY_AGENCY & "|" _
                    & objData.CONDITION & "|" & objData.SAT_USE & "|" _
                    & objData.MARKER_TYPE & "|" _
                    & objData.MAGNETIC_CODE & "|" _
                    & objData.STABILITY & "|" _
                    & objData.SETTING_CODE & "|" _
                    & objData.SPEC_SET_PHRASE & "|" _
                    & objData.LOGO & "|" _
                    & objData.STAMPING & "|" _
                    & objData.UDG_MARK_TYPE & "|" _
                    & objData.UDG_MAG_CODE & "|" _
                    & objData.UDG_STABILITY & "|" _
                    & objData.UDG_SET_CODE & "|" _
                    & objData.UDG_SET_DATE & "|" _
                    & objData.ROD_PIPE_DEPTH & "|" _
                    & objData.SLEEVE_DEPTH & "|" _
                    & objData.NAD_27_LAT & "|" _
                    & objData.NAD_27_LON & "|" _
                    & objData.NAD_83_LAT & "|" _
                    & objData.NAD_83_LON & "|" _
                    & objData.POS_SOURCE & "|" _
                    & objData.POS_QUALITY & "|" _
                    & objData.POS_TECH & "|" & objData.FPR_CODE & "|" & objData.FPR_DIST
                Else
                    ' The same 37 separators give a row of empty fields with the same field count
                    ' as a real row, so the slot keeps its place.
                    arrIDBData(j% + k%) = New String("|"c, 37)
                End If
                j% = j% + 1
            Next

            ' The block covered indices k to k+99, whatever number of records came back, so the
            ' list is done when the block reached its last entry.
            If k% + 99 >= UBound(arrPids) Then Exit For
            'For empty data file with set of pids, the next block's first entry returns "".
            If arrPids(k% + 100) = vbNullString Then Exit For

            ' The value is the number of rows placed so far, e.g. k=100 and j=100 gives 200. It is
            ' set only while below the maximum.
            If blnChangePB Then If k% + j% < frmMain.PB.Maximum Then frmMain.PB.Value = k% + j%
            ' Reports k+100 even when the block returned fewer records.
            frmMain.sbStatusBar.Items.Item(0).Text = Str$(k% + 100) & " downloaded so far..."

            k% = k% + 100
        Next i%
        frmMain.sbStatusBar.Items.Item(0).Text = ""

        ' Any error left in ErrMsg skips all file writes.
        If ErrMsg$ <> vbNullString Then Exit Sub

        If UBound(arrPids) = 0 Then
            ' strPid still holds the last slice taken in the validation loop, which for a single
            ' entry is its pid.
            ATF(gblAppDataFolder & "NGS_IDB_Data-" & strPid & ".txt", arrIDBData, "DOS", ErrMsg, 0)
        Else
            ATF(gblAppDataFolder & "NGS_IDB_Data.txt", arrIDBData, "DOS", ErrMsg, 0)
            ATF(gblAppDataFolder & "Bad_Desig.txt", arrDesigSingleton, "DOS", ErrMsg, 0)
        End If

    End Sub

    ''' <summary>
    ''' Wraps the pid in a one-element array, asks GetVDataForAll for its best-ranked row, and
    ''' splits that row on "|". Element 0 is then the pid, or the entry as passed when the
    ''' placeholder row was used.
    ''' </summary>
    Public Sub GetVDataForOne(strPid As String, ByRef arrVData() As String, intTimeOut As Integer, ByRef ErrMsg As String)

        Dim arrPids() As String = New String(0) {}
        Dim arrIDBVData() As String = New String(0) {}

        arrPids(0) = strPid

        GetVDataForAll(arrPids, arrIDBVData, intTimeOut, ErrMsg, False)

        If ErrMsg <> vbNullString Then Exit Sub

        arrVData = Split(arrIDBVData(0), "|")

    End Sub

    ''' <summary>
    ''' Unlike the JSON version, the column search here skips blank entries. With blnAllVData set,
    ''' the rows come back in reply order with several rows per pid, and without ranking or
    ''' realignment.
    ''' </summary>
    Public Sub GetVDataForAll(ByRef arrPids() As String, ByRef arrIDBVData() As String, intTimeOut As Integer, ByRef ErrMsg As String, Optional ByVal blnAllVData As Boolean = False)

        Dim l As Integer, m As Integer
        Dim j() As Integer
        Dim J1() As String
        Dim arrTemp() As String
        Dim g As Boolean, j2 As Integer, l2 As Integer, m2 As Integer
        Dim intOffset As Integer
        Dim intBestPos As Integer
        Dim strURL As String = ""
        Dim strVOut As String = ""
        Dim strHTML As String = ""
        Dim strPidByOrderType As String = ""
        Dim intPidPosition As Integer
        Dim intTempPosition As Integer

        ReDim arrTemp(0)

        'Parse through pids array till the first pid is found.
        ' we see what pid position we are dealing with.
        For intTempPosition = 0 To UBound(arrPids)

            If Trim(arrPids(intTempPosition)) <> vbNullString Then

                If isValidPID(Left(arrPids(intTempPosition), 6)) Then
                    intPidPosition% = 1
                    Exit For
                ElseIf isValidPID(Mid(arrPids(intTempPosition), 2, 6)) Then
                    intPidPosition% = 2
                    Exit For
                ElseIf isValidPID(Mid(arrPids(intTempPosition), 6, 6)) Then
                    intPidPosition% = 6
                    Exit For
                ElseIf isValidPID(Mid(arrPids(intTempPosition), 7, 6)) Then
                    intPidPosition% = 7
                    Exit For
                End If

            End If

        Next

        If intPidPosition% = 0 Then
            ErrMsg = "Location of pids not found in array."
            Exit Sub
        End If

        frmMain.sbStatusBar.Items.Item(0).Text = "Downloading Vertical Data..."
        ' Covers at most 100 blocks of 100, i.e. 10,000 entries. intOffset starts at 0.
        For l% = 1 To 100

            strURL = BaseUrl + "/retrieveMarkData/elev?pid="

            '****************************
            For m% = 0 To 99

                If Trim(arrPids(m% + intOffset)) <> vbNullString Then strURL = strURL & Mid(arrPids(m% + intOffset), intPidPosition%, 6) & "+"

                '****************************
                If m% + intOffset = UBound(arrPids) Then Exit For

            Next m%

            ' Drops the trailing "+". No output format is requested, and the reply is parsed as an
            ' HTML table.
            strURL = Left(strURL, Len(strURL) - 1)

            'Extract mark data from HTML.
            GetIntData(strURL, strHTML, gblTimeOut, 4, ErrMsg)

            If ErrMsg = vbNullString Then
                ' The reply is uppercased so the tag searches match, which also uppercases the
                ' data. Reading starts 11 characters after the start of the header row's
                ' "</TH></TR>", one character past the tag.
                strHTML = UCase(strHTML)
                strHTML = Mid(strHTML, InStr(1, strHTML, "</TH></TR>") + 11)
                ' A body that starts at "</TABLE>" has no rows. Otherwise Left keeps everything up
                ' to two characters before the tag: with "</TABLE>" at 40, Left(..., 38) drops
                ' character 39, the separator before it.
                If Left(strHTML, 8) = "</TABLE>" Then
                    strHTML = ""
                ElseIf InStr(1, strHTML, "</TABLE>") > 2 Then
                    strHTML = Left(strHTML, InStr(1, strHTML, "</TABLE>") - 2)
                    strVOut = strVOut & strHTML & vbLf
                End If
            Else
                ' Either branch ends the loop, and any message left in ErrMsg ends the sub below.
                If InStr(1, ErrMsg, "null") > 0 Or InStr(ErrMsg, "Unable to connect") > 0 Then
                    'null (empty) pid list.
                    Exit For
                Else
                    'Other errors alerted to operator by NGS html page.
                    frmMain.sbStatusBar.Items.Item(0).Text = ""
                    Exit For
                End If
            End If

            ' The inner loop stops below 100 only when it reaches the last entry. For example,
            ' with 150 pids (UBound 149) the second block stops at m=49 with offset 100.
            If m% < 100 AndAlso m% + intOffset = UBound(arrPids) Then Exit For

            ' This progress update does not depend on a flag. After a full block m is 100, so the
            ' value is intOffset+100.
            If m% + intOffset < frmMain.PB.Maximum Then frmMain.PB.Value = m% + intOffset
            frmMain.sbStatusBar.Items.Item(0).Text = Str$(intOffset + 100) & " downloaded so far..."

            intOffset = intOffset + 100
        Next l%

        If ErrMsg <> vbNullString Then Exit Sub

        ' Removes carriage returns so rows split on line feeds alone.
        strVOut = Replace(strVOut, vbCr, "")
        If Left(strVOut, 8) = "</TABLE>" Then
            strVOut = ""
            Exit Sub
        End If

        ' A NULL cell becomes empty, and the cell tags are removed:
        ' "<TR><TD>AB1234</TD><TD>X</TD></TR>" becomes "AB1234|X". The pid is therefore the first
        ' six characters of each row.
        strVOut = Replace(strVOut, ">NULL<", "><")
        strVOut = Replace(strVOut, "<TR><TD>", "")
        strVOut = Replace(strVOut, "</TD></TR>", "")
        strVOut = Replace(strVOut, "</TD><TD>", "|")

        arrIDBVData = Split(strVOut, vbLf)

        'Return all rows, including multiple rows per pid.
        If blnAllVData Then
            Exit Sub
        End If

        'Otherwise keep only the best ranked row for each pid.
        For l% = LBound(arrIDBVData) To UBound(arrIDBVData)

            ' Rows that share a pid are taken to be next to each other. The Do loop moves l to the
            ' last row of the run, so j2..l2 is the group and the outer loop carries on after it.
            strPidByOrderType = Left(arrIDBVData(l%), 6)

            j2% = l%
            l2% = l%


            Do
                If l% < UBound(arrIDBVData) Then
                    If Left(arrIDBVData(l% + 1), 6) = strPidByOrderType Then
                        l% = l% + 1
                        l2% = l%
                    Else
                        Exit Do
                    End If
                Else
                    l2% = l%
                    Exit Do
                End If
            Loop

            ' j is sized so that indices j2..l2 exist. A row without "|" keeps the default rank 0.
            ReDim j(l2%)
            For m% = j2% To l2%
                If InStr(1, arrIDBVData(m%), "|") > 0 Then
                    '(5) type, (9) BM code, (3) first element
                    J1 = Split(arrIDBVData(m%), "|")
                    ' A lower rank is better. J1(5) picks the band, 0–11 or 12–22, and any other
                    ' type gets 23. Within a band J1(3) orders A, B, P, R, H, C, S, and for H
                    ' J1(9) decides. For example, "29","H","F" ranks 17 and "88","R" ranks 3, so
                    ' the second row wins.
                    Select Case J1(5)
                        Case "88", "VI", "GU"

                            Select Case J1(3)
                                Case "A"
                                    j(m%) = 0
                                Case "B"
                                    j(m%) = 1
                                Case "P"
                                    j(m%) = 2
                                Case "R"
                                    j(m%) = 3
                                Case "H"
                                    Select Case J1(9)
                                        Case "B"
                                            j(m%) = 4
                                        Case "F"
                                            j(m%) = 5
                                        Case "T"
                                            j(m%) = 6
                                        Case "G"
                                            j(m%) = 7
                                        Case Else
                                            j(m%) = 8
                                    End Select
                                Case "C"
                                    j(m%) = 9
                                Case "S"
                                    j(m%) = 10
                                Case Else
                                    j(m%) = 11
                            End Select

                        Case "29", "LT", "PR", "AS", "G1", "NM"

                            Select Case J1(3)
                                Case "A"
                                    j(m%) = 12
                                Case "B"
                                    j(m%) = 13
                                Case "P"
                                    j(m%) = 14
                                Case "R"
                                    j(m%) = 15
                                Case "H"
                                    Select Case J1(9)
                                        Case "B"
                                            j(m%) = 16
                                        Case "F"
                                            j(m%) = 17
                                        Case "T"
                                            j(m%) = 18
                                        Case Else
                                            j(m%) = 19
                                    End Select
                                Case "C"
                                    j(m%) = 20
                                Case "S"
                                    j(m%) = 21
                                Case Else
                                    j(m%) = 22
                            End Select
                        Case Else
                            j(m%) = 23
                    End Select
                End If
            Next

            ' Because the test is <=, the later of two tied rows wins, and a group whose rows all
            ' rank 23 keeps its last row.
            m2% = 23
            For m% = j2% To l2%

                If j(m%) <= m2% Then
                    m2% = j(m%)
                    intBestPos = m%
                End If

            Next

            ' Blanks every row of the group except the best one.
            For m% = j2% To l2%
                If m% <> intBestPos Then
                    arrIDBVData(m%) = ""
                End If
            Next
        Next

        ' Removes the blanked rows and packs the array. The file is written only when this returns
        ' True, and ErrMsg is then cleared, so a failed write does not reach the caller.
        g = RemDupsAndBlanksInArray(arrIDBVData, False, False)

        If g Then
            ATF(gblAppDataFolder & "NGSIDBVData.txt", arrIDBVData, "DOS", ErrMsg, 0)
            ErrMsg = ""
        End If

        ' Resizes the array to one slot per input entry, which truncates it if there are more
        ' rows. The rows are copied to arrTemp so the search reads them unchanged while
        ' arrIDBVData is refilled in input order.
        ReDim Preserve arrIDBVData(UBound(arrPids))
        ReDim arrTemp(UBound(arrPids))
        Array.Copy(arrIDBVData, arrTemp, UBound(arrPids) + 1)

        For m% = LBound(arrPids) To UBound(arrPids)

            For j2% = LBound(arrTemp) To UBound(arrTemp)

                ' Takes the first row whose pid matches the slice at the pid column.
                If Left(arrTemp(j2%), 6) = Mid(arrPids(m%), intPidPosition%, 6) Then
                    arrIDBVData(m%) = arrTemp(j2%)
                    Exit For
                End If

            Next

            ' When no row matched, a placeholder row is used. It starts with the whole input
            ' entry, not just its pid, followed by blank fields so callers that split it still get
            ' fields.
            If Left(arrIDBVData(m%), 6) <> Mid(arrPids(m%), intPidPosition%, 6) Then
                arrIDBVData(m%) = arrPids(m%) & "|        |          | | |  | | | | | |     | | | "
            End If

        Next

    End Sub


End Module
