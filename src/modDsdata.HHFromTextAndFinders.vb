Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO.FileSystem
Partial Module modDsdata

    Public Sub HHFromText(ByRef DatFile As String, ByRef HHFile As String, ByRef arrPidList() As String)

        'Converts text info in .dat file into HH data file 

        Dim PID As String = ""
        Dim ErrFlag As Boolean
        Dim arrStartEndNos() As String
        Dim VAccMeths() As String
        Dim NGSDesig As String = ""
        Dim LatLonMsg As String = ""
        Dim CurHRTag As Integer
        Dim PNum As Integer
        Dim HHLatsec As Double
        Dim EssLatsec As Double
        Dim HHLonsec As Double
        Dim EssLonsec As Double
        Dim MaxTagHCnt As Short
        Dim CurHCnt As Short
        Dim NGSLat As String = ""
        Dim NGSLon As String = ""
        Dim HHLat As String = ""
        Dim HHLon As String = ""
        Dim HHAccToWrite As String = ""
        Dim strText As String = ""
        Dim TextRecord As String = ""
        Dim Fnum As Short
        Dim Ofnum As Short

        ReDim VAccMeths(0)
        ReDim arrStartEndNos(0)

        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1
        Fnum = FreeFile()
        FileOpen(Fnum, DatFile, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        ' FreeFile must be called after the first FileOpen, or it returns the same number again.
        Ofnum = FreeFile()
        FileOpen(Ofnum, HHFile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        Do Until EOF(Fnum)
            TextRecord = LineInput(Fnum)
            ' On the last line EOF is already true, so the branch below flushes the station and
            ' the continuation test further down never runs; the final quoted line is appended
            ' here first so it is not lost.
            If EOF(Fnum) Then
                If Mid(TextRecord, 8, 1) = "'" Then
                    strText = strText & " " & Mid(TextRecord, 9)
                End If
            End If
            If Left(TextRecord, 1) = "1" Or Left(TextRecord, 1) = "*" Or EOF(Fnum) Then
                'Found start of next station record
                If strText <> "" Then
                    'Full pass through start to end of HT such as FR, then on to next ST
                    GetLatLonFromText(strText, HHLat, HHLon, ErrFlag, LatLonMsg)
                    If HHLat <> "" And HHLon <> "" And NGSDesig <> "" Then
                        'get GEOD or USPSQD coords from previous station
                        EssLatsec = DMSToRad(NGSLat)
                        EssLonsec = DMSToRad(NGSLon)
                        ' The first character is dropped before conversion, while NGSLat and
                        ' NGSLon are converted whole.
                        HHLatsec = DMSToRad(Mid(HHLat, 2))
                        HHLonsec = DMSToRad(Mid(HHLon, 2))
                        If VAccMeths(CurHRTag) = "GEOCAC" Or VAccMeths(CurHRTag) = "USPSQD" Then
                            ' InStr gives the position of the point, so adding 1 keeps one decimal
                            ' of seconds; a point at position 8 keeps 9 characters.
                            HHLat = Left(HHLat, InStr(1, HHLat, ".", CompareMethod.Binary) + 1)
                            HHLon = Left(HHLon, InStr(1, HHLon, ".", CompareMethod.Binary) + 1)
                            HHAccToWrite = "HH2"
                        ElseIf NumDec(HHLat, True) > 1 Then
                            'sub-mm accuracy
                            HHLat = Left(HHLat, InStr(1, HHLat, ".", CompareMethod.Binary) + 2)
                            HHLon = Left(HHLon, InStr(1, HHLon, ".", CompareMethod.Binary) + 2)
                            HHAccToWrite = "HH1"
                        Else
                            'We have cm or higher accuracy
                            HHAccToWrite = "HH2"
                        End If
                        ' An empty or NONE method is written as GEOCAC.
                        If VAccMeths(CurHRTag) = "" Or VAccMeths(CurHRTag) = "NONE" Then
                            VAccMeths(CurHRTag) = "GEOCAC"
                        End If
                        ' The difference is converted back to degrees and multiplied by 3600, so
                        ' both latitude and longitude must be within 15 arc-seconds of the listed
                        ' position before a record is written.
                        If Math.Abs(RadToDeg(EssLatsec) - RadToDeg(HHLatsec)) * 3600 < 15 And Math.Abs(RadToDeg(EssLonsec) - RadToDeg(HHLonsec)) * 3600 < 15 Then
                            PrintLine(Ofnum, PID & "|" & NGSDesig & "|" & HHLat & "|" & HHLon & "|" & HHAccToWrite & "|" & VAccMeths(CurHRTag))
                        End If
                        ' The PID is listed whenever coordinates were found, even when the 15
                        ' arc-second check above kept the record out of the file.
                        ReDim Preserve arrPidList(PNum)
                        arrPidList(PNum) = PID
                        PNum = PNum + 1
                    ElseIf ErrFlag Then
                        ReDim Preserve arrPidList(PNum)
                        arrPidList(PNum) = PID
                        PNum = PNum + 1
                    End If
                End If
                Erase VAccMeths
                ' Starts at -1 so the first HISTORY line of the next station lands in slot 0.
                CurHRTag = -1
                NGSDesig = ""
                HHLat = ""
                HHLon = ""
                MaxTagHCnt = 0
                CurHCnt = 0
                strText = ""
                ' The maximum is the index count plus one; this guard keeps Value from going past
                ' it.
                If frmMain.PB.Value < frmMain.PB.Maximum Then frmMain.PB.Value = frmMain.PB.Value + 1
            ElseIf Mid(TextRecord, 10, 11) = "DESIGNATION" Then
                NGSDesig = Trim(Mid(TextRecord, 25, 30))
            ElseIf Mid(TextRecord, 8, 7) = "  PID  " Then
                PID = Mid(TextRecord, 25, 6)
            ElseIf Mid(TextRecord, 10, 6) = "NAD 83" And Mid(TextRecord, 23, 8) = "POSITION" Then
                'Get best lat, lon from data file
                NGSLat = Mid(TextRecord, 33, 14)
                ' Spaces are removed so the value is a run of digits that DMSToRad can read.
                NGSLat = Replace(NGSLat, " ", "", 1, -1, CompareMethod.Binary)
                NGSLon = Mid(TextRecord, 51, 15)
                NGSLon = Replace(NGSLon, " ", "", 1, -1, CompareMethod.Binary)
            ElseIf Mid(TextRecord, 10, 7) = "HISTORY" Then
                ' Each HISTORY line gets one slot, holding the method from column 50 and the
                ' number from column 24.
                CurHRTag = CurHRTag + 1
                ReDim Preserve VAccMeths(CurHRTag)
                ReDim Preserve arrStartEndNos(CurHRTag)
                VAccMeths(CurHRTag) = Mid(TextRecord, 50, 6)
                arrStartEndNos(CurHRTag) = Mid(TextRecord, 24, 4)
            ElseIf Mid(TextRecord, 34, 19) = "STATION DESCRIPTION" Then
                CurHRTag = 1
            ElseIf Mid(TextRecord, 34, 16) = "STATION RECOVERY" Then
                CurHRTag = CurHRTag + 1
                ' If this recovery's number does not match the HISTORY entry at the current slot,
                ' one more slot is skipped.
                If arrStartEndNos(CurHRTag) <> Mid(TextRecord, 52, 4) Then
                    CurHRTag = CurHRTag + 1
                End If
            ElseIf Mid(TextRecord, 8, 1) = "'" Then
                strText = strText & " " & Mid(TextRecord, 9)
            End If
        Loop
        ' With no arguments FileClose closes every open file, both the input and the output.
        FileClose()
        ' Sorting is skipped when nothing was collected, so arrPidList stays as passed in.
        If PNum > 0 Then SortStringList(arrPidList, 1)
        frmMain.PB.Visible = False

    End Sub

    Public Sub DupRecReports(ByRef strDatFileName As String, ByRef strDupRecPidFname As String, ByRef intNumPids As Integer, ByRef ErrMsg As String)

        'Designed specifically for data sheet files fresh from the survey office ("dsdata.txt")
        '(Also OK for runing on FGCS printout "newdat.txt" BUT do not run on a blank-filled dat file
        'or checked dat file becuase they have large groups of sequential same datasheet dates )

        Dim Fnum As Integer
        Dim CurrentPID As String = ""
        Dim CurrentDsDate As String = ""
        Dim CurrentHstoryDate As String = ""
        Dim TextRecord As String = ""
        Dim PIDList(0) As String
        Dim NumProbPids As Integer
        Dim ErrorsChecked As Boolean

        ErrMsg = ""
        ' This guard checks the form's DatFile, not strDatFileName.
        If frmMain.DatFile = "" Then
            ErrMsg = "No dat file open!"
            Exit Sub
        End If

        Fnum = FreeFile()
        FileOpen(Fnum, strDatFileName, OpenMode.Input)

        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1

        Do Until EOF(Fnum)           ' Loop until end of file.
            TextRecord = LineInput(Fnum)
            If Left(TextRecord, 1) = "1" Or Left(TextRecord, 1) = "*" Then
                ' Clearing the date at each station start keeps a date from one station from
                ' matching the first HISTORY date of the next.
                CurrentDsDate = ""
                If frmMain.PB.Value < frmMain.PB.Maximum Then frmMain.PB.Value = frmMain.PB.Value + 1
                'Just searching for start of station record

            ElseIf Mid(TextRecord, 8, 7) = "  PID  " Then
                CurrentPID = Mid(TextRecord, 25, 6)

            ElseIf Mid(TextRecord, 10, 7) = "HISTORY" Then

                CurrentHstoryDate = Trim(Mid(TextRecord, 24, 8))
                ' Only full 8-character dates are compared, and shorter ones do not replace the
                ' previous date.
                If Len(CurrentHstoryDate) = 8 Then
                    ' Only back-to-back HISTORY lines with the same date count; a date that
                    ' repeats with another date in between is not caught.
                    If CurrentHstoryDate = CurrentDsDate Then
                        ReDim Preserve PIDList(NumProbPids)
                        PIDList(NumProbPids) = CurrentPID
                        NumProbPids = NumProbPids + 1
                    End If
                    CurrentDsDate = CurrentHstoryDate
                End If
            End If

        Loop

        FileClose()
        frmMain.PB.Visible = False

        ' A station with several repeated dates is added once per repeat, so duplicates are
        ' removed here.
        ErrorsChecked = RemDupsAndBlanksInArray(PIDList, True, False)
        ' intNumPids is set only when the list has at least one entry; otherwise it keeps its
        ' incoming value.
        If UBound(PIDList) > 0 Then
            intNumPids = UBound(PIDList) + 1
        ElseIf UBound(PIDList) = 0 AndAlso PIDList(0) <> "" Then
            intNumPids = 1
        End If

        ATF(strDupRecPidFname, PIDList, "UNIX", ErrMsg, 50)

    End Sub
    Public Sub FindBadChar(ByVal strDatFilename As String, ByVal strBadCharPidFName As String, ByVal strRptFName As String, _
                           ByRef intNumPids As Integer, ByRef ErrMsg As String)

        Dim BadCharPIDList(0) As String
        Dim NumBadCharPIDs As Integer
        Dim Flag_CORS_Occurrence As Boolean
        Dim Num As Integer
        Dim strDatLine As String = ""
        Dim intDatFnum As Integer
        Dim ErrorsChecked As Boolean
        Dim strTmp As String = ""
        Dim CurrentPID As String = ""
        Dim OutFnum As Integer
        Dim LinToCheck As String = ""
        Dim LastLin As String = ""

        ErrMsg = ""
        strTmp = ""
        If strDatFilename = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If

        intDatFnum = FreeFile()
        FileOpen(intDatFnum, strDatFilename, OpenMode.Input)

        ' The report file is created even when no station is found.
        OutFnum = FreeFile()
        FileOpen(OutFnum, strRptFName, OpenMode.Output)

        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1

        Do Until EOF(intDatFnum) 'Loop through entire dat file to find any bad chars
            strDatLine = LineInput(intDatFnum)
            If EOF(intDatFnum) Then
                If Mid(strDatLine, 8, 1) = "'" Then
                    LinToCheck = LinToCheck & Mid(strDatLine, 9)
                End If
            End If
            If Left(strDatLine, 1) = "1" Or Left(strDatLine, 1) = "*" Or EOF(intDatFnum) Then
                ' just for the start of record
                'Note that desc for the final pid in dat file may only show up when EOF comes up
                If LinToCheck <> "" Then
                    'Need above if condtion for last pid in file because only have LinToCheck
                    'when EOF and this gets done
                    For Num = 1 To Len(LinToCheck)
                        ' Allowed characters are space, the listed punctuation, digits 0-9, colon,
                        ' semicolon, equals and A-Z; lowercase letters and all other characters
                        ' are collected, each followed by a space.
                        Select Case Asc(Mid(LinToCheck, Num, 1))
                            Case 32 'ASCII 32 is Space
                            Case 34 'ASCII 34 is "
                            Case 35 'ASCII 35 is #
                            Case 38 'ASCII 38 is &
                            Case 39 To 47 'ASCII 39 to 47 are ' ( ) * + , - . /
                            Case 48 To 59  'ASCII 48 to 57 are numbers 0-9, (58 - :,59 - ;
                            Case 61 'ASCII 61 is =
                            Case 65 To 90  'ASCII 65-90 are A-Z
                            Case Else
                                strTmp = strTmp & Mid(LinToCheck, Num, 1) & " "
                        End Select
                    Next Num
                    ' A station with a CORS line is never listed, but its collected characters and
                    ' flag are still cleared below.
                    If strTmp <> "" And Flag_CORS_Occurrence = False Then
                        ReDim Preserve BadCharPIDList(NumBadCharPIDs)
                        BadCharPIDList(NumBadCharPIDs) = CurrentPID
                        NumBadCharPIDs = NumBadCharPIDs + 1
                        ' A report line reads as the PID, two spaces, then each flagged character
                        ' followed by a space.
                        PrintLine(OutFnum, CurrentPID & "  " & strTmp)  'Could keep description header...
                    End If
                    strTmp = ""
                    Flag_CORS_Occurrence = False
                    LinToCheck = ""
                End If
                Flag_CORS_Occurrence = False
                If frmMain.PB.Value < frmMain.PB.Maximum Then frmMain.PB.Value = frmMain.PB.Value + 1

            ElseIf Mid(strDatLine, 8, 7) = "  PID  " Then
                CurrentPID = Mid(strDatLine, 25, 6)

            ElseIf Mid(strDatLine, 8, 14) = "'DESCRIBED BY " And LastLin = "" Then
                'Do nothing

            ElseIf Mid(strDatLine, 8, 18) = "'RECOVERY NOTE BY " And LastLin = "" Then
                'Do nothing

            ElseIf Mid(strDatLine, 8, 1) = "'" Then

                'Stick this line on to the end of other ones for this pid
                LinToCheck = LinToCheck & Mid(strDatLine, 9)
            Else
                ' Any line that is not a quoted text line and has CORS at column 10 marks the
                ' whole station.
                If Mid(strDatLine, 10, 4) = "CORS" Then Flag_CORS_Occurrence = True
            End If
            ' Updated after every line, including station starts, so the header test above always
            ' looks at the line just before.
            LastLin = Trim(Mid(strDatLine, 8))

        Loop

        FileClose()
        frmMain.PB.Visible = False

        ErrorsChecked = RemDupsAndBlanksInArray(BadCharPIDList, True, False)
        If UBound(BadCharPIDList) > 0 Then
            intNumPids = UBound(BadCharPIDList) + 1
        ElseIf UBound(BadCharPIDList) = 0 AndAlso BadCharPIDList(0) <> "" Then
            intNumPids = 1
        End If

        ATF(strBadCharPidFName, BadCharPIDList, "UNIX", ErrMsg, 50)

    End Sub
    Public Sub FindOPUS(strDatFilename As String, strOPUSPidFName As String, _
                         ByRef intNumPids As Integer, ByRef ErrMsg As String)

        ' This counter holds OPUS PIDs despite its name.
        Dim NumBadCharPIDs As Integer
        Dim CurrentPID As String = ""
        Dim strTextLine As String = ""
        Dim intDatFnum As Integer
        Dim OPUSPIDList(0) As String
        Dim ErrorsChecked As Boolean
        Dim LastLin As String = ""
        Dim LinToCheck As String = ""

        ErrMsg = ""
        If strDatFilename = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If

        intDatFnum = FreeFile()
        FileOpen(intDatFnum, strDatFilename, OpenMode.Input)

        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1

        Do Until EOF(intDatFnum) 'Loop through entire dat file to find OPUS mentions
            strTextLine = LineInput(intDatFnum)
            If EOF(intDatFnum) Then
                If Mid(strTextLine, 8, 1) = "'" Then
                    LinToCheck = LinToCheck & Mid(strTextLine, 9)
                End If
            End If
            If Left(strTextLine, 1) = "1" Or Left(strTextLine, 1) = "*" Or EOF(intDatFnum) Then
                ' just for the start of record
                'Note that desc for the final pid in dat file may only show up when EOF comes up
                If LinToCheck <> "" Then
                    'Need above if condtion for last pid in file because only have LinToCheck
                    'when EOF and this gets done
                    If InStr(LinToCheck, "OPUS") > 0 Then
                        ReDim Preserve OPUSPIDList(NumBadCharPIDs)
                        OPUSPIDList(NumBadCharPIDs) = CurrentPID
                        NumBadCharPIDs = NumBadCharPIDs + 1
                    End If
                    LinToCheck = ""
                End If
                If frmMain.PB.Value < frmMain.PB.Maximum Then frmMain.PB.Value = frmMain.PB.Value + 1

            ElseIf Mid(strTextLine, 8, 7) = "  PID  " Then
                CurrentPID = Mid(strTextLine, 25, 6)

            ElseIf Mid(strTextLine, 8, 14) = "'DESCRIBED BY " And LastLin = "" Then
                'Do nothing

            ElseIf Mid(strTextLine, 8, 18) = "'RECOVERY NOTE BY " And LastLin = "" Then
                'Do nothing

            ElseIf Mid(strTextLine, 8, 1) = "'" Then

                'Stick this line on to the end of other ones for this pid
                LinToCheck = LinToCheck & Mid(strTextLine, 9)

            End If
            LastLin = Trim(Mid(strTextLine, 8))

        Loop

        FileClose()
        frmMain.PB.Visible = False

        ErrorsChecked = RemDupsAndBlanksInArray(OPUSPIDList, True, False)
        If UBound(OPUSPIDList) > 0 Then
            intNumPids = UBound(OPUSPIDList) + 1
        ElseIf UBound(OPUSPIDList) = 0 AndAlso OPUSPIDList(0) <> "" Then
            intNumPids = 1
        End If

        ATF(strOPUSPidFName, OPUSPIDList, "UNIX", ErrMsg, 50)

    End Sub

End Module
