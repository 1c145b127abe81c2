Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modChkVObs

    '
    ' *************************************************************************************************************************************
    ' *  Verifies all equipment serial numbers referenced in the *.vOBS file exist in either the Rods.dat or Inst.dat files
    ' *************************************************************************************************************************************
    Public Sub CheckInstRods(ByRef ErrMsg As String)

        On Error GoTo Err_Routine

        Dim arrBbk(modWriteDesc.HighSSN) As String
        Dim frNum As Short
        Dim LastDTime As Date = Today
        Dim NumBbk As Integer

        Dim TempInstErr As String = ""
        Dim TempRodErr1 As String = ""
        Dim TempRodErr2 As String = ""

        Dim arrCurrentLine As String = ""
        Dim vErrFile As String = ""
        Dim sInst As String = ""
        Dim arrFiles(0) As String

        If modWriteDesc.BbkObsFile = "" Then Exit Sub

        ' Drops the last four characters of the observation file name, so "Job1.obs" gives
        ' "Job1_Cal.err". A name shorter than four characters raises an error and goes to
        ' Err_Routine.
        vErrFile = Left(modWriteDesc.BbkObsFile, Len(modWriteDesc.BbkObsFile) - 4) & "_Cal.err"
        frNum = FreeFile()
        ' Output mode empties any error file left from an earlier run.
        FileOpen(frNum, vErrFile, OpenMode.Output)

        CreateBbkArray(arrFiles, arrBbk, ErrMsg)
        ' Jumping to Err_Routine closes the error file that is already open.
        If ErrMsg <> "" Then GoTo Err_Routine

        ' Element 0 of arrFiles is never read.
        For NumBbk = 1 To UBound(arrFiles)
            arrCurrentLine = arrFiles(NumBbk)
            ' Only "*40*" records carry serial numbers, in 8-character fields at columns 20, 32
            ' and 43.
            If Mid(arrCurrentLine, 7, 4) = "*40*" Then

                '
                ' -- Verify Instrument Number
                '
                If Trim(Mid(arrCurrentLine, 20, 8)) <> "" Then
                    IntSerial(0) = Mid(arrCurrentLine, 20, 8)
                    ' The sInst from this call is passed to both rod lookups, so the instrument
                    ' must be read first.
                    GetInstData(IntSerial(0), sInst, LastDTime, ErrMsg) 'get the raw values and compensate for today (or LastDTime)
                    ' Each of the three fields keeps its own last message. A serial missing on
                    ' consecutive records is written once, and is written again only after a
                    ' different message for that field comes between.
                    If ErrMsg <> "" And ErrMsg <> TempInstErr Then
                        TempInstErr = ErrMsg
                        PrintLine(frNum, CStr(TempInstErr))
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
                        PrintLine(frNum, CStr(TempRodErr1))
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
                        PrintLine(frNum, CStr(TempRodErr2))
                    End If
                End If
            End If
        Next

        ' The file is closed before FileLen so the size counts every line written.
        FileClose(frNum)

        ' -- Check to see if any errors are in the file
        ErrMsg = ""
        ' An empty file means every serial was found, so it is deleted rather than shown.
        If FileLen(vErrFile) > 0 Then
            ViewFile(vErrFile, True, 0, "Missing Equipment Information", "P", False, False, False)
        Else
            Kill(vErrFile)
            MsgBox("All equipment in Rods.dat and Inst.dat files.")
        End If

        Exit Sub

Err_Routine:
        ' With no argument, FileClose closes every file opened with FileOpen.
        FileClose()
        If Err.Number <> 0 Then ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modChkVObs", "CheckInstRods")

    End Sub

    ''' <summary>
    ''' NumWarn is not reset here; each warning adds one to the count the caller passes in.
    ''' </summary>
    Public Sub ChkDateDiscontinuity(ByRef arrBbk() As String, ByRef strErrorMsgs As String, ByRef NumWarn As Integer, ByRef ErrMsg As String)

        On Error GoTo Err_Routine

        Dim StomB As Short
        Dim BurnDatesCount As Integer
        Dim arr As Integer
        Dim arrbDates(0) As String
        Dim toplevl1, endlevl1 As Date
        Dim StomC As Short
        Dim burnup As Short
        Dim bdate, adate As Date

        ErrMsg = ""
        strErrorMsgs = ""

        '*************************************************************************************************************
        ' - Create a string array of each backsight burn start & end date from the raw data in the Bbk() array
        '*************************************************************************************************************
        For arr = LBound(arrBbk) To UBound(arrBbk)

            'determine whether it is a TBM assignment line
            If Mid(arrBbk(arr), 7, 4) = "*41*" Then

                'add one more backsight burn date to string array
                BurnDatesCount = BurnDatesCount + 1

                ' Index 0 is left empty and is dropped when the list is compacted below.
                ReDim Preserve arrbDates(BurnDatesCount)

                'move the src and des stomach numbers into the string array
                If Val(VB.Mid(arrBbk(arr), 17, 4)) < Val(VB.Mid(arrBbk(arr), 21, 4)) Then
                    ' The lower number goes first, so a line run in either direction gets the same
                    ' key. For example, "0012" at column 17 and "0005" at column 21 give "0005
                    ' 0012 " followed by the date.
                    arrbDates(BurnDatesCount) = Mid(arrBbk(arr), 17, 4) & " " & Mid(arrBbk(arr), 21, 4) & " " & Mid(arrBbk(arr), 11, 6)
                Else
                    arrbDates(BurnDatesCount) = Mid(arrBbk(arr), 21, 4) & " " & Mid(arrBbk(arr), 17, 4) & " " & Mid(arrBbk(arr), 11, 6)
                End If

            End If

        Next
        '*************************************************************************************************************

        If BurnDatesCount < 2 Then Exit Sub

        'Sort stom stem and stem stom assigns together
        SortStringList(arrbDates, 1)

        'If TBMs are listed low then high (such as BC01 FM01 010101) they were compressed to low then high (such as BC01 FM01 010101 121212)
        For arr = LBound(arrbDates) + 1 To UBound(arrbDates)
            ' Equal first 9 characters means the same pair of numbers, and the sort has made such
            ' entries adjacent.
            If Left$(arrbDates(arr - 1), 9) = Left$(arrbDates(arr), 9) Then
                ' Keeps the pair and first date from the previous entry and adds this entry's
                ' date, giving "low high first last". A third repeat still takes only the first 16
                ' characters, so the first date survives.
                arrbDates(arr) = VB.Left$(arrbDates(arr - 1), 16) & " " & Mid$(arrbDates(arr), 11, 6)
                arrbDates(arr - 1) = ""
            Else
                ' A pair seen once gets its own date twice. Every entry then ends up 23 characters
                ' long, with the start date at 11 and the end date at 18.
                arrbDates(arr) = arrbDates(arr) & " " & Mid$(arrbDates(arr), 11, 6)
            End If
        Next

        'shift the remaining entries up over the emptied ones
        BurnDatesCount = LBound(arrbDates) - 1
        ' Starting at LBound-1 lets the first non-empty entry land at index 0, dropping the empty
        ' slot.
        For arr = LBound(arrbDates) To UBound(arrbDates)
            If arrbDates(arr) <> "" Then
                BurnDatesCount = BurnDatesCount + 1
                arrbDates(BurnDatesCount) = arrbDates(arr)
            End If
        Next
        ReDim Preserve arrbDates(BurnDatesCount)

        ' First pass compares each line with later lines that share its lower number.
        For arr = LBound(arrbDates) To UBound(arrbDates)

            StomC = Val(Left(arrbDates(arr), 4))
            StomB = Val(Mid(arrbDates(arr), 6, 4))
            bdate = CnvDt2(Mid(arrbDates(arr), 11, 6))
            adate = CnvDt2(Mid(arrbDates(arr), 18, 6))

            If arr < UBound(arrbDates) Then
                ' BurnDatesCount is reused as the inner index; the count is not needed past this
                ' point.
                For BurnDatesCount = arr + 1 To UBound(arrbDates)

                    If Val(Left(arrbDates(BurnDatesCount), 4)) = StomC Then

                        burnup = Val(Mid(arrbDates(BurnDatesCount), 6, 4))
                        toplevl1 = CnvDt2(Mid(arrbDates(BurnDatesCount), 11, 6))
                        endlevl1 = CnvDt2(Mid(arrbDates(BurnDatesCount), 18, 6))

                        ' Warns when the later line starts more than 14 days after this one ends,
                        ' or ends more than 14 days before this one starts. For example, an end on
                        ' day 1 and a start on day 16 is 15 days and is reported as "(15 Days)".
                        If toplevl1 > DateAdd(DateInterval.Day, 14, adate) Then
                            strErrorMsgs = strErrorMsgs & "    --(WARNING) Leveling date discontinuity " & Format(StomB, "0000") & "-" & Format(StomC, "0000") & "-" & Format(burnup, "0000") & _
                                " (" & Format(Math.Abs((DateDiff(DateInterval.Day, toplevl1, adate))), "") & " Days)" & vbCrLf
                            NumWarn = NumWarn + 1
                        ElseIf DateAdd(DateInterval.Day, 14, endlevl1) < bdate Then
                            strErrorMsgs = strErrorMsgs & "    --(WARNING) Leveling date discontinuity " & Format(StomB, "0000") & "-" & Format(StomC, "0000") & "-" & Format(burnup, "0000") & _
                                " (" & Format(Math.Abs((DateDiff(DateInterval.Day, endlevl1, bdate))), "") & " Days)" & vbCrLf
                            NumWarn = NumWarn + 1
                        End If

                    End If

                Next BurnDatesCount
            End If

        Next arr

        ' Second pass applies the same test to later lines whose lower number equals this line's
        ' higher number, so the labels swap.
        For arr = LBound(arrbDates) To UBound(arrbDates)

            StomB = Val(Left(arrbDates(arr), 4))
            StomC = Val(Mid(arrbDates(arr), 6, 4))
            bdate = CnvDt2(Mid(arrbDates(arr), 11, 6))
            adate = CnvDt2(Mid(arrbDates(arr), 18, 6))

            If arr < UBound(arrbDates) Then
                For BurnDatesCount = arr + 1 To UBound(arrbDates)

                    If Val(Left(arrbDates(BurnDatesCount), 4)) = StomC Then

                        burnup = Val(Mid(arrbDates(BurnDatesCount), 6, 4))
                        toplevl1 = CnvDt2(Mid(arrbDates(BurnDatesCount), 11, 6))
                        endlevl1 = CnvDt2(Mid(arrbDates(BurnDatesCount), 18, 6))

                        If toplevl1 > DateAdd(DateInterval.Day, 14, adate) Then
                            strErrorMsgs = strErrorMsgs & "    --(WARNING) Leveling date discontinuity " & Format(StomB, "0000") & "-" & Format(StomC, "0000") & "-" & Format(burnup, "0000") & _
                                " (" & Format(Math.Abs((DateDiff(DateInterval.Day, toplevl1, adate))), "") & " Days)" & vbCrLf
                            NumWarn = NumWarn + 1
                        ElseIf DateAdd(DateInterval.Day, 14, endlevl1) < bdate Then
                            strErrorMsgs = strErrorMsgs & "    --(WARNING) Leveling date discontinuity " & Format(StomB, "0000") & "-" & Format(StomC, "0000") & "-" & Format(burnup, "0000") & _
                                " (" & Format(Math.Abs((DateDiff(DateInterval.Day, endlevl1, bdate))), "") & " Days)" & vbCrLf
                            NumWarn = NumWarn + 1
                        End If

                    End If

                Next BurnDatesCount
            End If

        Next arr

        Exit Sub

Err_Routine:
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modChkVObs", "ChkDateDiscontinuity")
    End Sub

End Module
