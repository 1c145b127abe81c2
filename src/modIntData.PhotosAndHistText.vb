Imports Newtonsoft.Json
Partial Module modIntData


    Public Sub GetIntPhotoListForAll(ByRef arrPIDList() As String, ByRef arrPhotoData() As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String, Optional ByRef blnChangPB As Boolean = True, Optional ByVal blnPhotoNamesOnly As Boolean = False)
        Dim intLocOfPIDs As Integer = 0
        Dim intCtr As Short
        Dim intPhotoCtr As Short
        Dim intRecCtr As Short
        Dim arrTempPIDs() As String
        Dim intPBValue As Integer = 0
        Dim strUrl As String = ""
        Dim strJson As String = ""
        Dim strURLPID As String = ""
        Dim clsImageData As clsImageData

        ' Starts empty, so Length is 0 when no batch returns photos and the file is not written.
        ReDim arrPhotoData(-1)

        ReDim arrTempPIDs(UBound(arrPIDList))
        ' The batch loop below sends at most 50 requests of 100 PIDs each.
        If UBound(arrPIDList) >= 5000 Then
            ErrMsg = "Request exceeds 5000 PIDs"
            Exit Sub
        End If

        If blnChangPB = True Then
            frmMain.PB.Maximum = UBound(arrPIDList) + 1
            frmMain.PB.Visible = True
        End If

        ' The first entry that gives a valid PID at column 1, 2, 6 or 7 decides the column, and
        ' that same column is then used for every entry.
        For intCtr = 0 To UBound(arrPIDList)
            If isValidPID(Left(arrPIDList(intCtr), 6)) = True Then intLocOfPIDs = 1 : Exit For
            If isValidPID(Mid(arrPIDList(intCtr), 2, 6)) = True Then intLocOfPIDs = 2 : Exit For
            If isValidPID(Mid(arrPIDList(intCtr), 6, 6)) = True Then intLocOfPIDs = 6 : Exit For
            If isValidPID(Mid(arrPIDList(intCtr), 7, 6)) = True Then intLocOfPIDs = 7 : Exit For
        Next

        If intLocOfPIDs = 0 Then
            ErrMsg = "Location Of pids Not found In array."
            Exit Sub
        End If

        For intCtr = LBound(arrPIDList) To UBound(arrPIDList)
            arrTempPIDs(intCtr) = Mid(arrPIDList(intCtr), intLocOfPIDs, 6)
        Next

        ' The batch loop reads UBound(arrTempPIDs) after this call, so the number of requests
        ' follows the array as this call leaves it.
        RemDupsAndBlanksInArray(arrTempPIDs, True, False)

        'Here is an example of what PhotoNumFromNGS looks like:
        'https://www.ngs.noaa.gov/cgi-bin/get_image.prl?PROCESSING=get_image&PID=#######&filename=#######_1.JPG
        'PHOTO FILE NAME MUST BE PUT ON THE END of the PhotoNumFromNGS string after the &filename= tag.

        For intRecCtr = 1 To 50
            strURLPID = BaseUrl & "/get_image/ListImages?p="
            For intCtr = 0 To 99
                ' intPBValue is the offset of the current batch: 0, 100, 200 and so on. Blank
                ' entries are left out of the request.
                If Trim(arrTempPIDs(intCtr + intPBValue)) <> "" Then strURLPID = strURLPID & arrTempPIDs(intCtr + intPBValue) & "+"
                If intCtr + intPBValue = UBound(arrTempPIDs) Then Exit For
            Next
            ' Drops the trailing "+"; for example "p=AB1234+CD5678+" becomes "p=AB1234+CD5678".
            strURLPID = Left(strURLPID, Len(strURLPID) - 1)

            GetIntData(strURLPID, strJson, intTimeOut, 2, ErrMsg)
            ' A connection failure ends the whole run before the sort and the save. Other errors
            ' only skip this batch.
            If InStr(1, ErrMsg, "null") > 0 Or InStr(ErrMsg, "Unable To connect") > 0 Then Exit Sub
            If strJson = "[]" Then GoTo NextRec
            If ErrMsg <> "" Then GoTo NextRec

            'First, open connection to the NGS web site.
            'Second, convert the JSON to a list of objects we declared called lstPhotoData
            Dim lstPhotoData As Object = JsonConvert.DeserializeObject(Of List(Of clsImageData))(strJson)

            'Third, cycle through the lstPhotoData list moving the values to PhotoData string array
            For Each clsImageData In lstPhotoData
                ' intPhotoCtr carries on across batches, so each batch appends after the previous
                ' one.
                ReDim Preserve arrPhotoData(intPhotoCtr)
                If blnPhotoNamesOnly = True Then
                    arrPhotoData(intPhotoCtr) = clsImageData.filename
                Else
                    arrPhotoData(intPhotoCtr) = clsImageData.pid & "||" & clsImageData.date & "||" & clsImageData.filename
                End If
                intPhotoCtr += 1
            Next
NextRec:
            ' intCtr still holds the index where the inner loop stopped, so this ends the batches
            ' once the last PID has gone into a request.
            If intCtr < 100 AndAlso intCtr + intPBValue = UBound(arrTempPIDs) Then Exit For
            If blnChangPB = True Then
                ' Maximum was set from the list before duplicates and blanks were removed. The
                ' guard keeps Value below it.
                If intCtr + intPBValue < frmMain.PB.Maximum Then frmMain.PB.Value = intCtr + intPBValue
            End If
            ' Str puts a leading space before a positive number.
            frmMain.sbStatusBar.Items(0).Text = Str(intCtr + intPBValue) & " downloaded so far..."
            frmMain.Refresh()

            intPBValue += 100
        Next

        'Do one last downloading msg and then blank the status bar
        frmMain.sbStatusBar.Items(0).Text = "Sorting data..."
        SortStringList(arrPhotoData, 1) 'Sort the array in the end
        frmMain.sbStatusBar.Items(0).Text = ""

        If arrPhotoData.Length > 0 Then
            ATF(gblAppDataFolder & "NGS_Photo_Data.txt", arrPhotoData, "DOS", ErrMsg, 0) 'Save the array so don't have to download anytime soon.
        End If

    End Sub


    Public Sub GetIntPhotoFile(ByVal strPid As String, ByVal strPhotoNum As String, ByVal strFolder As String, ByRef PhotoFile As String, ByRef ErrMsg As String)

        Dim intFN As Integer
        Dim arrBytes(0) As Byte
        Dim strURL As String
        Dim intpos0 As Integer


        ' Shows the caller's PhotoFile, before the branches below replace it.
        frmMain.sbStatusBar.Text = "Downloading " & PhotoFile & "..."

        ' The OPUS test must come before the general test, because an OPUS address also starts
        ' with the site prefix (BaseUrl, which is upper case).
        If UCase(Left(strPhotoNum, Len(BaseUrl) + 6)) = BaseUrl & "/OPUS/" Then
            GetIntBinaryData(strPhotoNum, arrBytes, 1, ErrMsg)
            If ErrMsg <> "" Then Exit Sub
            PhotoFile = "OPUS.jpg"
        ElseIf UCase(Left(strPhotoNum, Len(BaseUrl))) = BaseUrl Then
            GetIntBinaryData(strPhotoNum, arrBytes, 1, ErrMsg)
            If ErrMsg <> "" Then Exit Sub
            ' Here the name is cut from PhotoFile, not from strPhotoNum. The 10 is the length of
            ' "&filename=". If the tag is absent, InStr gives 0 and the name starts at the 10th
            ' character.
            intpos0 = InStr(PhotoFile, "&filename=") + 10
            PhotoFile = Mid(PhotoFile, intpos0)
        ElseIf strPid = "" Then
            GetIntBinaryData(strPhotoNum, arrBytes, 1, ErrMsg)
            PhotoFile = Mid(strPhotoNum, InStrRev(strPhotoNum, "/") + 1)
        Else
            strURL = BaseUrl & "/cgi-bin/get_image.prl?PROCESSING=get_image&PID=" & strPid & "&filename=" & PhotoFile
            GetIntBinaryData(strURL, arrBytes, 1, ErrMsg)
        End If

        ' This covers the last two branches, which do not check ErrMsg themselves.
        If ErrMsg <> "" Then Exit Sub

        ' GetInvalidFileNameChars includes the directory separators, so a name that passes cannot
        ' name another folder. "." and ".." are refused on their own.
        If Not HasNoPathParts(PhotoFile) Then
            ErrMsg = "Invalid photo file name: " & PhotoFile
            Exit Sub
        End If

        intFN = FreeFile()

        ' strFolder is joined by plain concatenation, so it must end with a path separator.
        FileOpen(intFN, strFolder & PhotoFile, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
        FilePut(intFN, arrBytes)
        FileClose(intFN)
        ErrMsg = ""
    End Sub

    Private Function HasNoPathParts(ByVal strName As String) As Boolean
        ' An empty name counts as having no path parts.
        If String.IsNullOrEmpty(strName) Then Return True
        If strName = "." Or strName = ".." Then Return False
        Return strName.IndexOfAny(IO.Path.GetInvalidFileNameChars()) < 0
    End Function

    Public Sub GetIntHistTextForOne(ByVal strPID As String, ByRef strHistText As String, ByVal intTimeOut As Integer, ByRef blnZ As Boolean, ByRef strDtDest As String, ByRef ErrMsg As String)
        Dim arrPIDs(0) As String
        Dim arrDTMDescs(0) As String
        Dim Recs() As String
        Dim intCtr As Integer
        'Red Zs come out first followed by Told X's then the regular Ss
        blnZ = False

        strHistText = ""

        arrPIDs(0) = strPID
        GetIntHistTextForAll(arrPIDs, arrDTMDescs, intTimeOut, ErrMsg, False)

        ' arrDTMDescs starts with one empty slot, so an empty first entry means no record came
        ' back. This check runs before the ErrMsg test.
        If arrDTMDescs(0) = "" Then
            strHistText = ""
            Exit Sub
        End If

        If ErrMsg <> "" Then Exit Sub

        For intCtr = LBound(arrDTMDescs) To UBound(arrDTMDescs)
            ' Fields by position: 0 PID, 1 date, 2 condition, 3 and 4 as labelled below, 5 the
            ' text. This is the order GetIntHistTextForAll writes them in.
            Recs = Split(arrDTMDescs(intCtr), "|")
            Select Case Recs(2)
                ' Each S record overwrites Desc, so Desc ends up with the values of the last S
                ' record.
                Case "S"
                    Desc.MonDate = Recs(1)
                    Desc.SetCond = Recs(2)
                    Desc.MonCOP = Recs(4)
                    Desc.MonAgcySymbol = Recs(3)
                Case "X"
                    ' The last X or Z record sets strDtDest. blnZ stays True once any Z has been
                    ' seen.
                    strDtDest = Recs(1)
                Case "Z"
                    blnZ = True
                    strDtDest = Recs(1)
            End Select
            strHistText = strHistText & "------ Report Date: " & Recs(1) & "  Cond: " & Recs(2)
            strHistText = strHistText & "  Agency: " & Recs(3) & "  COP: " & Recs(4) & " ------" & vbCrLf & vbCrLf
            If Recs(5) <> "" Then strHistText = strHistText & Recs(5) & vbCrLf & vbCrLf & vbCrLf
        Next
    End Sub

    Public Sub GetIntHistTextForAll(ByRef arrPIDs() As String, ByRef arrHistText() As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String, Optional ByVal blnChgPB As Boolean = False)

        Dim arrTemp() As String
        Dim blnGotNormalRecd As Boolean
        Dim intTmpRec As Integer
        Dim intDest As Integer
        Dim intLoc As Integer
        Dim intLoei As Integer
        Dim intLocOfPIDs As Integer
        Dim intCtr As Integer
        Dim intx As Short
        Dim strText As String = ""
        Dim strText1 As String = ""
        Dim strHtml As String = ""
        Dim strMon As String = ""
        Dim strDate As String = ""
        Dim strCond As String = ""
        Dim strCop As String = ""
        Dim strUrl As String = ""
        Dim strResult As String = ""
        Dim strMonPrefix As String = ""
        Dim arrCond1(0) As String

        Dim strApiQuerySegment As String = ""

        strApiQuerySegment = BaseUrl & "/piddesc/getdesc?PID="

        strText1 = ""
        ErrMsg = ""

        If blnChgPB = True Then
            frmMain.PB.Maximum = UBound(arrPIDs) + 1
            frmMain.PB.Value = 0
        End If

        For intCtr = 0 To UBound(arrPIDs)
            If isValidPID(Left(arrPIDs(intCtr), 6)) = True Then intLocOfPIDs = 1 : Exit For
            If isValidPID(Mid(arrPIDs(intCtr), 2, 6)) = True Then intLocOfPIDs = 2 : Exit For
            If isValidPID(Mid(arrPIDs(intCtr), 6, 6)) = True Then intLocOfPIDs = 6 : Exit For
            If isValidPID(Mid(arrPIDs(intCtr), 7, 6)) = True Then intLocOfPIDs = 7 : Exit For
        Next

        If intLocOfPIDs = 0 Then
            ErrMsg = "Location of pids not found in array."
            Exit Sub
        End If


        'Note that for a PID, you can add as many as you reasonably can into the query.
        '   The more you put in the higher the chance the query will time out. So I have set the loop for
        '   100 because in my trials I found that that number seemed to work 9 times out of 10
        frmMain.sbStatusBar.Items(0).Text = "Downloading Historical Text..."
        strUrl = strApiQuerySegment
        ' Up to 100 requests of 100 PIDs each. intx is the offset of the current batch.
        For intCtr = 1 To 100
            For intDest = 0 To 99
                If Trim(arrPIDs(intDest + intx)) <> "" Then strUrl &= Mid(arrPIDs(intDest + intx), intLocOfPIDs, 6) & "+"
                If intDest + intx = UBound(arrPIDs) Then Exit For
            Next

            'Once the loop has gotten to 100 pids or 1 short of the last one,  remove the last plus and do the query
            strUrl = Left(strUrl, Len(strUrl) - 1)
            GetIntData(strUrl, strResult, intTimeOut, 3, ErrMsg)

            If blnChgPB = True Then
                If intDest + intx <= frmMain.PB.Maximum Then frmMain.PB.Value = intDest + intx
            End If

            ' Upper-casing lets the tag searches below match in one case. It upper-cases the
            ' description text as well.
            strResult = UCase(strResult)
            ' Only CR is removed, so the split on LF below gives one entry per line.
            strHtml = Replace(strResult, vbCr, "")

            'Look for </TH></TR> and then strip that part off to keep the data only
            intLoc = InStr(strHtml, "</TH></TR>")
            ' The 12 skips the 10-character tag and the two characters after it. If the tag is
            ' missing, InStr gives 0 and the first 11 characters are dropped.
            strHtml = Mid(strHtml, intLoc + 12)

            'Look for the last </TABLE> and strip everything after that
            intLoei = InStrRev(strHtml, "</TABLE>") - 2
            ' When "</TABLE>" is missing, intLoei is -2 and the text is kept whole. Otherwise the
            ' tag and the character before it are dropped.
            If intLoei > 0 Then strHtml = Left(strHtml, intLoei)
            strText1 &= strHtml

            If intDest < 100 AndAlso intDest + intx >= UBound(arrPIDs) Then
                frmMain.sbStatusBar.Items(0).Text = "Download complete"
                Exit For
            End If

            intx += 100
            frmMain.sbStatusBar.Items(0).Text = Str(intx) & " downloaded so far..."
            frmMain.Refresh()

            strUrl = strApiQuerySegment

            ' This is checked after the text is appended, so parsing still runs on the batches
            ' received so far.
            If ErrMsg <> "" Then Exit For
        Next

        'Do one last downloading msg and then blank the status bar
        frmMain.sbStatusBar.Items(0).Text = ""

        'This section gets the data structured into the arrHistText array
        intDest = 0

        'Put the text variable strText1 into an array called arrTemp for easier reading
        arrTemp = Split(strText1, vbLf)

        For intCtr = LBound(arrTemp) To UBound(arrTemp)
            arrTemp(intCtr) = LTrim(arrTemp(intCtr))
            Select Case Left(arrTemp(intCtr), 4)
                Case "<TR>"
                    'Descriptions rows always begin with the <TR> tag. Here is and example.
                    '       LOOK OUT THE TABLE ROWS BEGIN WITH <TR> ON ONE LINE FOLLOWED BY
                    '       TWO SPACES ON THE NEXT LINE AND THEN A PCODE ON THE THIRD LINE
                    '       AND THEN TWO SPACES AGAIN ON THE FOURTH LINE THEN A MONUMENT DATE
                    '       LINE, TWO SPACES AGAIN AND THEN A CONDITION LINE, SPACES AND AGENCY
                    '       LIN, SPACES AND COP LION AND THEN AFTER THE COP LINE THE TEXT START
                    '       AND CONTINUES FOR SOME UNKNOWN NUMBER OF LINES AND WHEN THE FIRST
                    '       CHARACTER ON THE NEXT LINE IS A LEFT ANGLE BRACKET, I KNOW THE
                    '       DESCRIPTION IS OVER; NOTE YES, I KNOW THE LAST LINE HAS THE [/TABLE>] TAG
                    '       SO THAT U CAN FIGURE OUT EXACTLY WHERE THE TABLE IS ENDING
                    '<TR>
                    '  RP6932</TD></FONT>     <-Note that this tag first appears in the pid line and then appears again in the last line of the descriptions.
                    '<TD BGCOLOR="#F3F7F0" NOWRAP ><FONT size="2" face="arial"> F 1948</TD></FONT><FONT face="Arial" size="2">
                    '<TD BGCOLOR="#F3F7F0" NOWRAP ><FONT size="2" face="arial"> M</TD></FONT>
                    '<TD BGCOLOR="#F3F7F0" NOWRAP ><FONT size="2" face="arial"> AO </TD></FONT>
                    'Here is a different one that is missing the mon prefix.
                    '<TR>
                    '  AA5812</TD></FONT><FONT face="Arial" size="2">
                    '        </TD></FONT><FONT face="Arial" size="2">
                    '<TD BGCOLOR="#F3F7F0" NOWRAP ><FONT size="2" face="arial"> M</TD></FONT><FONT face="Arial" size="2">
                    '<TD BGCOLOR="#F3F7F0" NOWRAP ><FONT size="2" face="arial"> CGS </TD></FONT><FONT face="Arial" size="2">
                    '<TD BGCOLOR="#F3F7F0"><FONT size="2" face="arial">SURVEY DEPARTMENT LOCATED IN EXPOSED ROCK OUTCROP IN THE CENTER OF THE</FONT></TD></TR>

                    intCtr += 1
                    ' Each <TR> must be followed by the five field lines read here. A response
                    ' that ends inside a row runs past the array and raises an error.
                    arrTemp(intCtr) = LTrim(arrTemp(intCtr))
                    strMon = Mid(arrTemp(intCtr), 6, 6)

                    intCtr += 1
                    arrTemp(intCtr) = LTrim(arrTemp(intCtr))
                    strDate = Mid(arrTemp(intCtr), 5)
                    strDate = Replace(strDate, "</TD>", "")

                    intCtr += 1
                    arrTemp(intCtr) = LTrim(arrTemp(intCtr))
                    strCond = Mid(arrTemp(intCtr), 5, 1)

                    intCtr += 1
                    arrTemp(intCtr) = LTrim(arrTemp(intCtr))
                    strCop = Mid(arrTemp(intCtr), 5)
                    strCop = Replace(strCop, "</TD>", "")

                    intCtr += 1
                    arrTemp(intCtr) = LTrim(arrTemp(intCtr))
                    strMonPrefix = Mid(arrTemp(intCtr), 5)
                    strMonPrefix = Replace(strMonPrefix, "</TD>", "")
                    'The above code puts the pcode, date cond and cop into varibles

                    'Incase there is an HTML comment with nothing in it. this loop will crawl thru it
                    intCtr += 1
                    arrTemp(intCtr) = LTrim(arrTemp(intCtr))
                    If Left(arrTemp(intCtr), 4) = "<!--" Then
                        ' Steps to the line ending in "-->", then one past it. A comment that
                        ' closes on its opening line is skipped in one step.
                        Do Until Right(arrTemp(intCtr), 3) = "-->"
                            intCtr += 1
                        Loop
                        intCtr += 1
                    End If

                    Do Until Trim(arrTemp(intCtr)) <> ""
                        intCtr += 1
                    Loop
                    If InStr(arrTemp(intCtr), ">") > 0 Then
                        strText = Mid(arrTemp(intCtr), InStr(arrTemp(intCtr), ">") + 1)
                    End If

                    ' With "</TD>" on the same line, the whole description is here. Otherwise
                    ' blnGotNormalRecd becomes False and the following lines are gathered under
                    ' Case Else.
                    If InStr(arrTemp(intCtr), "</TD>") > 0 Then
                        strText = Replace(strText, "</TD>", "")
                        strText = Replace(strText, " <BR /> ", vbCrLf & vbCrLf)
                        ' "*" marks an empty field: the text becomes empty, the date "UNK", and
                        ' the prefix and COP become blanks of width 3 and 6.
                        If strText = "*" Then strText = ""
                        If strDate = "*" Then strDate = "UNK"
                        If strMonPrefix = "*" Then strMonPrefix = Space(3)
                        If strCop = "*" Then strCop = Space(6)
                        ' arrCond1 starts with one empty slot, so the first PID with condition "*"
                        ' fills index 0.
                        If strCond = "*" Then
                            ReDim Preserve arrCond1(intTmpRec)
                            arrCond1(intTmpRec) = strMon
                            intTmpRec += 1
                        End If

                        ReDim Preserve arrHistText(intDest)
                        ' CheckIfAlreadyDestroyed reads the condition at column 17. A 6-character
                        ' PID, "|", the 8-wide date and another "|" come before it (6+1+8+1=16),
                        ' so changing a field width or the field order here moves that column.
                        arrHistText(intDest) = strMon & "|" & Fmt3(strDate, 8) & "|" & strCond
                        arrHistText(intDest) &= "|" & Fmt3(strCop, 6) & "|" & Fmt3(strMonPrefix, 3) & "|" & strText
                        ' Reset so the next row does not inherit these values.
                        strMon = ""
                        strDate = ""
                        strCond = ""
                        strCop = ""
                        strMonPrefix = ""
                        strText = ""
                        intDest += 1
                        blnGotNormalRecd = True
                    Else
                        blnGotNormalRecd = False
                    End If
                Case "</TR"
                    blnGotNormalRecd = True
                Case ""
                    ' A blank line inside a description becomes a paragraph break.
                    strText = strText & vbCrLf & vbCrLf
                    blnGotNormalRecd = True
                Case Else
                    'arrResult(intLoei) will have the text for all but the last line of the history text.
                    'It starts with the first line of history text and includes all lines until the first
                    'character is a less-than bracket. arrTemp(intLoei) will represent the last line of the
                    'description which alway has a 'Less-than' bracket in the first character.
                    If InStr(arrTemp(intCtr), "</TD>") > 0 Then
                        ' After a finished record or a blank line, the line is appended as is. In
                        ' mid-description it is joined with one space, or two after a period.
                        If blnGotNormalRecd = True Then
                            strText = strText & arrTemp(intCtr)
                        Else
                            If Right(strText, 1) = "." Then
                                strText = strText & "  " & arrTemp(intCtr)
                            Else
                                strText = strText & " " & arrTemp(intCtr)
                            End If
                        End If
                        strText = Replace(strText, "</TD>", "")
                        If strText = "*" Then strText = ""
                        If strDate = "*" Then strDate = "UNK"
                        If strMonPrefix = "*" Then strMonPrefix = Space(3)
                        If strCop = "*" Then strCop = Space(6)
                        If strCond = "*" Then
                            ReDim Preserve arrCond1(intTmpRec)
                            arrCond1(intTmpRec) = strMon
                            intTmpRec += 1
                        End If

                        ReDim Preserve arrHistText(intDest)
                        arrHistText(intDest) = strMon & "|" & Fmt3(strDate, 8) & "|" & strCond
                        arrHistText(intDest) &= "|" & Fmt3(strCop, 6) & "|" & Fmt3(strMonPrefix, 3) & "|" & strText
                        strMon = ""
                        strDate = ""
                        strCond = ""
                        strCop = ""
                        strMonPrefix = ""
                        strText = ""
                        intDest += 1
                        blnGotNormalRecd = True
                    Else
                        If blnGotNormalRecd = True Then
                            strText = strText & arrTemp(intCtr)
                        Else
                            If Right(strText, 1) = "." Then
                                strText = strText & "  " & arrTemp(intCtr)
                            Else
                                strText = strText & " " & arrTemp(intCtr)
                            End If
                        End If
                        ' Marks a description as still open, so the next line gets a separating
                        ' space.
                        blnGotNormalRecd = False
                    End If
            End Select
        Next

        '    Code above this line is really cool.Don' change any of this unless there is a change to the web site!

        'Keep this original section of the code intact.
        If UBound(arrPIDs) > 0 Then
            ATF(gblAppDataFolder & "NGS_IDB_Text_Data.txt", arrHistText, "DOS", ErrMsg, 0)
            RemDupsAndBlanksInArray(arrCond1, True, False)
            ATF(gblAppDataFolder & "Blank_Cond.txt", arrCond1, "DOS", ErrMsg, 0)
        End If

    End Sub

    Public Sub CheckIfAlreadyDestroyed(ByRef arrHistText() As String, ByRef strRpt As String)
        Dim intCtr As Integer
        Dim strCond As String = ""
        Dim strPrevCond As String = ""
        Dim strPid As String = ""
        Dim strPrevPid As String = ""

        ' Records for one PID must sit next to each other. A PID is reported when the record just
        ' before it has the same PID and condition X. strRpt is only appended to, never cleared.
        For intCtr = LBound(arrHistText) To UBound(arrHistText)
            strPid = Left(arrHistText(intCtr), 6)
            ' Column 17 is the condition field in records built by GetIntHistTextForAll, when a
            ' 6-character PID and an 8-wide date come ahead of it.
            strCond = Mid(arrHistText(intCtr), 17, 1)
            If strPid = strPrevPid And strPrevCond = "X" Then
                strRpt = strRpt & strPid & " Previous destroyed report" & vbCrLf
            End If
            strPrevCond = strCond
            strPrevPid = strPid
        Next
    End Sub

    Public Sub GetStateAndCounty(ByRef PhiRad As Double, ByRef LamRad As Double, ByRef strState As String, ByRef strCounty As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim Phi As String = ""
        Dim Lam As String = ""
        Dim strResult As String = ""
        Dim strUrl As String = ""


        RadToDMS(PhiRad, Phi, 3, 5, False, False)
        RadToDMS(LamRad, Lam, 3, 5, False, True)

        strUrl = BaseUrl & "/get_counties/getcounties?1=" & Phi & "_" & Lam
        GetIntData(strUrl, strResult, intTimeOut, 3, ErrMsg)
        ' On failure, strState and strCounty keep their previous values.
        If ErrMsg <> "" Then Exit Sub
        ' The state is the two characters 32 after "<p>", and the county is up to 25 characters
        ' from 35 after it. With no "<p>", InStr gives 0 and the offsets count from the start of
        ' the response.
        strState = Mid(strResult, InStr(1, strResult, "<p>") + 32, 2)
        strCounty = Trim(Mid(strResult, InStr(1, strResult, "<p>") + 35, 25))
        If Trim(strState) = "" Or Left(strCounty, 4) = "</p>" Then
            strState = ""
            strCounty = ""
        End If

    End Sub

    Public Sub GetTidalStationNum(ByRef strPID As String, ByRef strVMNum As String, ByRef strTidalStaNum As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim strResult As String = ""

        ' Both values are checked before they go into the URL.
        If isValidPID(strPID) = False Then 'Just in case
            ErrMsg = "Invalid PID"
            Exit Sub
        End If

        If isValidVMNum(strVMNum) = False Then
            ErrMsg = "Invalid VMNumber"
            Exit Sub
        End If

        Dim strUrl As String = BaseUrl & "/COOPS_Station/main.jsp?PID=" & strPID & "&VM=" & strVMNum

        GetIntData(strUrl, strResult, intTimeOut, 3, ErrMsg)

        If ErrMsg <> "" Then Exit Sub

        If InStr(1, strResult, "belongs to tide station") > 0 Then
            Dim intPos0 As Short = InStr(1, strResult, "belongs to tide station")
            ' "belongs to tide station" is 23 characters, so +24 also skips the character after
            ' it. The next 7 characters are taken as the number.
            strTidalStaNum = Mid(strResult, intPos0 + 24, 7)
        Else
            ' strTidalStaNum is left unchanged.
            ErrMsg = "Tidal station number not found"
        End If

    End Sub

    Public Sub GetIDBData(ByRef strPID As String, ByRef arrDBData() As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim arrPids(0) As String
        Dim arrResult(0) As String

        arrPids(0) = strPID
        GetIDBDataForAllJson(arrPids, arrResult, intTimeOut, ErrMsg, False)

        If ErrMsg = "" Then
            arrDBData = Split(arrResult(0), "|")
        Else
            ' On failure, callers still get 38 empty fields, indices 0 to 37.
            ReDim arrDBData(37)
        End If

    End Sub

End Module
