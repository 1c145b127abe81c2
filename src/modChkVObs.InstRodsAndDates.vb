' Checks an observation file two ways. CheckInstRods loads the file's lines through CreateBbkArray
' and runs instrument and rod lookups for the serials on each "*40*" line. It writes each distinct
' failure to an error file and shows that file, or deletes it and reports success when it is
' empty. ChkDateDiscontinuity works on a line array passed in by its caller. It merges the "*41*"
' lines into one start-end span per station pair and warns when spans that share a station are
' more than 14 days apart. Both routines report runtime errors through ErrMsg and SaveErrorInfo.
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modChkVObs

    '
    ' *************************************************************************************************************************************
    ' *  Verifies all equipment serial numbers referenced in the *.vOBS file exist in either the Rods.dat or Inst.dat files
    ' *************************************************************************************************************************************
    Public Sub CheckInstRods(ByRef ErrMsg As String)

        ' Any runtime error jumps to Err_Routine, where FileClose with no argument closes every
        ' open file, so the error file is not left open.
        On Error GoTo Err_Routine

        Dim arrBbk(modWriteDesc.HighSSN) As String
        Dim frNum As Short
        Dim LastDTime As Date = Today
        Dim NumBbk As Integer

        ' These three hold the last message written for each slot, so a message repeated on
        ' consecutive failing lines is written only once; a different message in between lets it
        ' be written again.
        Dim TempInstErr As String = ""
        Dim TempRodErr1 As String = ""
        Dim TempRodErr2 As String = ""

        Dim arrCurrentLine As String = ""
        Dim vErrFile As String = ""
        Dim sInst As String = ""
        Dim arrFiles(0) As String

        If modWriteDesc.BbkObsFile = "" Then Exit Sub

        ' Drops the last four characters of the observation file name and appends "_Cal.err", so
        ' "Job1.obs" gives "Job1_Cal.err".
        vErrFile = Left(modWriteDesc.BbkObsFile, Len(modWriteDesc.BbkObsFile) - 4) & "_Cal.err"
        frNum = FreeFile()
        FileOpen(frNum, vErrFile, OpenMode.Output)

        ' CreateBbkArray fills arrFiles with the file's lines; a non-empty ErrMsg skips the scan
        ' and goes straight to Err_Routine.
        CreateBbkArray(arrFiles, arrBbk, ErrMsg)
        If ErrMsg <> "" Then GoTo Err_Routine

        ' The loop starts at index 1, so arrFiles(0) is never examined.
        For NumBbk = 1 To UBound(arrFiles)
            arrCurrentLine = arrFiles(NumBbk)
            ' Only lines with "*40*" in columns 7-10 carry equipment serials: instrument in
            ' columns 20-27, rod 1 in 32-39, rod 2 in 43-50; blank fields are skipped.
            If Mid(arrCurrentLine, 7, 4) = "*40*" Then

                '
                ' -- Verify Instrument Number
                '
                If Trim(Mid(arrCurrentLine, 20, 8)) <> "" Then
                    IntSerial(0) = Mid(arrCurrentLine, 20, 8)
                    ' GetInstData fills sInst, which the rod lookups below receive; when a line's
                    ' instrument field is blank, sInst keeps the value from an earlier line.
                    GetInstData(IntSerial(0), sInst, LastDTime, ErrMsg) 'get the raw values and compensate for today (or LastDTime)
                    If ErrMsg <> "" And ErrMsg <> TempInstErr Then
                        TempInstErr = ErrMsg
                        PrintLine(frNum, TempInstErr)
                    End If
                End If

                '
                ' -- Verify the Rod 1 serial number
                '
                If Trim(Mid(arrCurrentLine, 32, 8)) <> "" Then
                    RodOneSerial(0) = Mid(arrCurrentLine, 32, 8)
                    GetRodData(RodOneSerial(0), 1, sInst, ErrMsg) 'get the rod 1 data
                    If ErrMsg <> "" And ErrMsg <> TempRodErr1 Then
                        TempRodErr1 = ErrMsg
                        PrintLine(frNum, TempRodErr1)
                    End If
                End If

                '
                ' -- Verify the Rod 2 serial number
                '
                If Trim(Mid(arrCurrentLine, 43, 8)) <> "" Then
                    RodTwoSerial(0) = Mid(arrCurrentLine, 43, 8)
                    GetRodData(RodTwoSerial(0), 2, sInst, ErrMsg) 'get the rod 2 data
                    If ErrMsg <> "" And ErrMsg <> TempRodErr2 Then
                        TempRodErr2 = ErrMsg
                        PrintLine(frNum, TempRodErr2)
                    End If
                End If
            End If
        Next

        FileClose(frNum)

        ' -- Check to see if any errors are in the file
        ErrMsg = ""
        ' An empty error file means no lookup wrote a message, so it is deleted and a confirmation
        ' shown; otherwise it is opened for viewing. ErrMsg is cleared first so the caller sees
        ' success either way.
        If FileLen(vErrFile) > 0 Then
            ViewFile(vErrFile, True, 0, "Missing Equipment Information", "P", False, False, False)
        Else
            Kill(vErrFile)
            MsgBox("All equipment in Rods.dat and Inst.dat files.")
        End If

        Exit Sub

Err_Routine:
        FileClose()
        ' Err.Number is zero when this is reached by GoTo from the CreateBbkArray check, so ErrMsg
        ' then keeps that routine's message for logging.
        If Err.Number <> 0 Then ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modChkVObs", "CheckInstRods")

    End Sub

    ''' <summary>
    ''' Builds one date span per station pair from the "*41*" lines and warns about gaps between
    ''' spans sharing a station; strErrorMsgs is replaced, but NumWarn is added to, not reset.
    ''' </summary>
    Public Sub ChkDateDiscontinuity(ByRef arrBbk() As String, ByRef strErrorMsgs As String, ByRef NumWarn As Integer, ByRef ErrMsg As String)

        On Error GoTo Err_Routine

        Dim OtherSSN As Short
        Dim LineDatesCount As Integer
        Dim arr As Integer
        Dim arrLineDates(0) As String
        Dim dtNextStart, dtNextEnd As Date
        Dim SharedSSN As Short
        Dim NextSSN As Short
        Dim dtStart, dtEnd As Date

        ErrMsg = ""
        strErrorMsgs = ""

        '*************************************************************************************************************
        ' - Create a string array of each line's start & end date from the raw data in the Bbk() array
        '*************************************************************************************************************
        For arr = LBound(arrBbk) To UBound(arrBbk)

            'determine whether it is a TBM assignment line
            If Mid(arrBbk(arr), 7, 4) = "*41*" Then

                'add one more line date to string array
                LineDatesCount = LineDatesCount + 1

                ' Counting starts at 1, so index 0 stays empty; the compaction below drops it.
                ReDim Preserve arrLineDates(LineDatesCount)

                'move the src and des station numbers into the string array
                If Val(VB.Mid(arrBbk(arr), 17, 4)) < Val(VB.Mid(arrBbk(arr), 21, 4)) Then
                    ' Puts the station with the smaller Val first so both directions of a pair get
                    ' the same 9-character key; stations 0020 and 0010 give "0010 0020 " followed
                    ' by the six-character date from columns 11-16.
                    arrLineDates(LineDatesCount) = Mid(arrBbk(arr), 17, 4) & " " & Mid(arrBbk(arr), 21, 4) & " " & Mid(arrBbk(arr), 11, 6)
                Else
                    arrLineDates(LineDatesCount) = Mid(arrBbk(arr), 21, 4) & " " & Mid(arrBbk(arr), 17, 4) & " " & Mid(arrBbk(arr), 11, 6)
                End If

            End If

        Next
        '*************************************************************************************************************

        If LineDatesCount < 2 Then Exit Sub

        'Sort from-to and to-from assigns together
        SortStringList(arrLineDates, 1)

        'If TBMs are listed low then high (such as BC01 FM01 010101) they were compressed to low then high (such as BC01 FM01 010101 121212)
        For arr = LBound(arrLineDates) + 1 To UBound(arrLineDates)
            ' Entries match on their first 9 characters (both stations). Within a run of equal
            ' keys, each entry takes the earlier entry's first 16 characters, which carry the
            ' run's first date, adds its own date, and blanks the earlier entry. Three sorted
            ' lines with dates d1, d2, d3 therefore leave one 23-character entry, "key d1 d3",
            ' with the start date at column 11 and the end date at column 18.
            If Left$(arrLineDates(arr - 1), 9) = Left$(arrLineDates(arr), 9) Then
                arrLineDates(arr) = VB.Left$(arrLineDates(arr - 1), 16) & " " & Mid$(arrLineDates(arr), 11, 6)
                arrLineDates(arr - 1) = ""
            Else
                ' A first or lone entry uses its own date as both start and end; a later entry in
                ' the same run overwrites it as above.
                arrLineDates(arr) = arrLineDates(arr) & " " & Mid$(arrLineDates(arr), 11, 6)
            End If
        Next

        'shift the remaining entries up over the emptied ones
        LineDatesCount = LBound(arrLineDates) - 1
        ' The write index starts at LBound-1, so surviving entries move down to index 0 in order
        ' before ReDim Preserve trims the array.
        For arr = LBound(arrLineDates) To UBound(arrLineDates)
            If arrLineDates(arr) <> "" Then
                LineDatesCount = LineDatesCount + 1
                arrLineDates(LineDatesCount) = arrLineDates(arr)
            End If
        Next
        ReDim Preserve arrLineDates(LineDatesCount)

        For arr = LBound(arrLineDates) To UBound(arrLineDates)

            ' The first pass treats this span's first station as shared and compares it with every
            ' later span whose first station matches.
            SharedSSN = Val(Left(arrLineDates(arr), 4))
            OtherSSN = Val(Mid(arrLineDates(arr), 6, 4))
            dtStart = CnvDt2(Mid(arrLineDates(arr), 11, 6))
            dtEnd = CnvDt2(Mid(arrLineDates(arr), 18, 6))

            If arr < UBound(arrLineDates) Then
                ' LineDatesCount is reused as the inner index; the count is not needed past this
                ' point.
                For LineDatesCount = arr + 1 To UBound(arrLineDates)

                    If Val(Left(arrLineDates(LineDatesCount), 4)) = SharedSSN Then

                        NextSSN = Val(Mid(arrLineDates(LineDatesCount), 6, 4))
                        dtNextStart = CnvDt2(Mid(arrLineDates(LineDatesCount), 11, 6))
                        dtNextEnd = CnvDt2(Mid(arrLineDates(LineDatesCount), 18, 6))

                        ' A warning is raised when the later span starts more than 14 days after
                        ' this one ends, or ends more than 14 days before it starts. For example,
                        ' an end on 1 Jan and a next start on 20 Jan exceeds 15 Jan and reports
                        ' "(19 Days)". Overlapping spans, or gaps of up to 14 days, pass.
                        If dtNextStart > DateAdd(DateInterval.Day, 14, dtEnd) Then
                            strErrorMsgs = strErrorMsgs & "    --(WARNING) Leveling date discontinuity " & Format(OtherSSN, "0000") & "-" & Format(SharedSSN, "0000") & "-" & Format(NextSSN, "0000") & _
                                " (" & Format(Math.Abs((DateDiff(DateInterval.Day, dtNextStart, dtEnd))), "") & " Days)" & vbCrLf
                            NumWarn = NumWarn + 1
                        ElseIf DateAdd(DateInterval.Day, 14, dtNextEnd) < dtStart Then
                            strErrorMsgs = strErrorMsgs & "    --(WARNING) Leveling date discontinuity " & Format(OtherSSN, "0000") & "-" & Format(SharedSSN, "0000") & "-" & Format(NextSSN, "0000") & _
                                " (" & Format(Math.Abs((DateDiff(DateInterval.Day, dtNextEnd, dtStart))), "") & " Days)" & vbCrLf
                            NumWarn = NumWarn + 1
                        End If

                    End If

                Next LineDatesCount
            End If

        Next arr

        ' The second pass treats this span's second station as shared and matches it against the
        ' first station of later spans, catching chains such as 0010-0020 then 0020-0030 that the
        ' first pass misses.
        For arr = LBound(arrLineDates) To UBound(arrLineDates)

            OtherSSN = Val(Left(arrLineDates(arr), 4))
            SharedSSN = Val(Mid(arrLineDates(arr), 6, 4))
            dtStart = CnvDt2(Mid(arrLineDates(arr), 11, 6))
            dtEnd = CnvDt2(Mid(arrLineDates(arr), 18, 6))

            If arr < UBound(arrLineDates) Then
                For LineDatesCount = arr + 1 To UBound(arrLineDates)

                    If Val(Left(arrLineDates(LineDatesCount), 4)) = SharedSSN Then

                        NextSSN = Val(Mid(arrLineDates(LineDatesCount), 6, 4))
                        dtNextStart = CnvDt2(Mid(arrLineDates(LineDatesCount), 11, 6))
                        dtNextEnd = CnvDt2(Mid(arrLineDates(LineDatesCount), 18, 6))

                        If dtNextStart > DateAdd(DateInterval.Day, 14, dtEnd) Then
                            strErrorMsgs = strErrorMsgs & "    --(WARNING) Leveling date discontinuity " & Format(OtherSSN, "0000") & "-" & Format(SharedSSN, "0000") & "-" & Format(NextSSN, "0000") & _
                                " (" & Format(Math.Abs((DateDiff(DateInterval.Day, dtNextStart, dtEnd))), "") & " Days)" & vbCrLf
                            NumWarn = NumWarn + 1
                        ElseIf DateAdd(DateInterval.Day, 14, dtNextEnd) < dtStart Then
                            strErrorMsgs = strErrorMsgs & "    --(WARNING) Leveling date discontinuity " & Format(OtherSSN, "0000") & "-" & Format(SharedSSN, "0000") & "-" & Format(NextSSN, "0000") & _
                                " (" & Format(Math.Abs((DateDiff(DateInterval.Day, dtNextEnd, dtStart))), "") & " Days)" & vbCrLf
                            NumWarn = NumWarn + 1
                        End If

                    End If

                Next LineDatesCount
            End If

        Next arr

        Exit Sub

Err_Routine:
        ' Warnings gathered before the error stay in strErrorMsgs and NumWarn; ErrMsg carries the
        ' description to the caller.
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modChkVObs", "ChkDateDiscontinuity")
    End Sub

End Module
