' Turns each "B"/"E" record pair read from the input file into one fixed-width row. It sorts the
' rows by the column picked in dlgSortOpt and writes them under a column header to the output
' file. The B-record fields are held in locals and carried forward to each later E record.
Partial Module modChkVObs

    Public Sub ListSections(ByRef InFileSpec As String, ByRef OutFileSpec As String, ByRef ErrMsg As String)

        Dim LineData As String = "", BTowerName As String = ""
        Dim ETowerName As String = "", BTime As String = "", ETime As String = ""
        Dim BStaNum As String = "", EStaNum As String = "", strFileType As String = ""
        Dim BCode As String = ""
        Dim MaxArrDim As Short, Arr1() As String, Arr2() As String
        Dim FileNum As Short, SortCol As Short
        Dim n As Integer

        ReDim Arr1(0)
        ReDim Arr2(0)
        ' FTA fills Arr1 with the input lines. A non-empty ErrMsg stops the routine before the
        ' output file is opened.
        FTA(InFileSpec, Arr1, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub

        FileNum = FreeFile()

        FileOpen(FileNum, OutFileSpec, OpenMode.Output)

        PrintLine(FileNum, TAB(33), "RUNNING LIST")
        PrintLine(FileNum, "")
        Print(FileNum, "FROM")
        Print(FileNum, TAB(32), "TO")
        Print(FileNum, TAB(63), "DATE")
        Print(FileNum, TAB(70), "START")
        Print(FileNum, TAB(76), " END")
        Print(FileNum, TAB(82), "  DIST")
        PrintLine(FileNum, TAB(94), "EL DIFF")
        PrintLine(FileNum, "")

        For n = LBound(Arr1) To UBound(Arr1)
            LineData = Arr1(n)
            ' These B fields persist until the next "B" line, so consecutive E records reuse them.
            If Left(LineData, 1) = "B" Then
                BStaNum = Fmt(Mid(LineData, 11, 4), "0000")
                BTowerName = Mid(LineData, 16, 25)
                BCode = Mid(LineData, 57, 6)
                BTime = Mid(LineData, 52, 2) & ":" & Mid(LineData, 54, 2)
            End If
            If Left(LineData, 1) = "E" Then
                ' MaxArrDim starts at 0, so rows occupy Arr2(1) upward and Arr2(0) stays empty.
                MaxArrDim = MaxArrDim + 1
                ReDim Preserve Arr2(MaxArrDim)
                EStaNum = Fmt(Mid(LineData, 3, 4), "0000")
                ETowerName = Mid(LineData, 8, 25)
                ETime = Mid(LineData, 44, 2) & ":" & Mid(LineData, 46, 2)
                ' The field widths set the start columns: BStaNum at 1, BTowerName at 6, EStaNum
                ' at 32, ETowerName at 37, BCode at 63, the distance at 82 and the last field at
                ' 91. These match the sort columns below.
                Arr2(MaxArrDim) = BStaNum & " " & BTowerName & " " & EStaNum & " " & ETowerName & " " & BCode & " " & BTime & " " & ETime & " " & Mid(LineData, 59, 6) & " M " & Mid(LineData, 66, 10)
            End If
        Next
        ' If none of options 1 to 6 is checked, the loop leaves MaxArrDim at 7, which selects
        ' column 91.
        For MaxArrDim = 1 To 6
            If dlgSortOpt.Option1(MaxArrDim).Checked = True Then Exit For
        Next
        Select Case MaxArrDim
            Case 1
                SortCol = 1
            Case 2
                SortCol = 6
            Case 3
                SortCol = 32
            Case 4
                SortCol = 37
            Case 5
                SortCol = 63
            Case 6
                SortCol = 82
            Case 7
                SortCol = 91
        End Select
        If SortCol = 91 Then
            SortByAbsValue(Arr2, SortCol)
        Else
            SortStringList(Arr2, SortCol)
        End If
        ' Starts at 1 to skip the empty Arr2(0).
        For MaxArrDim = 1 To UBound(Arr2)
            PrintLine(FileNum, Arr2(MaxArrDim))
        Next
        FileClose(FileNum)

    End Sub

End Module
