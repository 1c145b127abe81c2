' Cleans up station description text and scans a fixed-column .dat file for records whose text at
' set positions matches a pattern, taking the six-character PID from columns 2 to 7 of each
' matching line. Each Find routine follows the same order. It rejects an empty file name, opens
' the file, shows frmMain.PB with its maximum sized from arrDsDataIndex, and reads every line. It
' then closes the file, hides the bar and passes the collected PIDs to RemDupsAndBlanksInArray
' before counting them or writing them out with ATF. FindSeeCondition also needs a web connection
' and uses gblTimeOut to fetch history text for the PIDs it finds.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.PowerPacks
Imports System.Management
Imports System.IO
Partial Module modDsdata


    ''' <summary>
    ''' Rewrites strText in place and returns True when any replacement branch ran. For example,
    ''' "usc&amp;gs mark" does not match the case-sensitive "USC&amp;GS", so the lone "&amp;"
    ''' becomes " AND ". The loop then upper-cases the result, giving "USC AND GS MARK".
    ''' </summary>
    Public Function FixBadChrInDescText(ByRef strText As String) As Boolean
        Dim i As Integer, z As Integer, y As Integer
        Dim Change As Boolean = False
        ' An empty string returns False untouched, and a lone "$" is emptied and returns True
        ' before any other rule runs.
        If strText = "" Then Return False
        If strText = "$" Then
            strText = ""
            Change = True
            Return True
        End If
        ' Only the first matching ampersand form is handled because of the ElseIf chain.
        If InStr(strText, "USC&GS") > 0 Then
            strText = Replace(strText, "USC&GS", "CGS")
            Change = True
        ElseIf InStr(strText, "USC & GS") > 0 Then
            strText = Replace(strText, "USC & GS", "CGS")
            Change = True
        ElseIf InStr(strText, " & ") > 0 Then
            strText = Replace(strText, " & ", " AND ")
            Change = True
        ElseIf InStr(strText, "&") > 0 Then
            strText = Replace(strText, "&", " AND ")
            Change = True
        End If
        ' The loop bound is taken once after the ampersand replacement, and each Mid assignment
        ' swaps exactly one character, so the length and the index z stay valid for the whole
        ' loop.
        For z = 1 To Len(strText)
            Select Case Asc(Mid(strText, z, 1))
                Case 32, 36 ' space $
                Case 39 To 47 ' special characters
                Case 48 To 58 ' Numbers
                Case 61 ' equal sign
                Case 65 To 90 'Capitals
                Case 34 '"
                    Mid(strText, z) = "'"
                    Change = True
                Case 59 ';  Semicolon is an ILLEGAL character in .dat files... replace 
                    Mid(strText, z) = ","
                    Change = True
                ' These three characters are turned into "@", and every "@" is then stripped after
                ' the loop, so "A<B" ends up as "AB".
                Case 60, 63, 64 'Less Than, Question Mark or At Sign?
                    Mid(strText, z) = "@"
                    Change = True
                Case 94 ' caret
                    Mid(strText, z) = " "
                    Change = True
                Case 95 ' underline
                    Mid(strText, z) = " "
                    Change = True
                Case 97 To 122 'small letters... change to capitals
                    ' Subtracting 32 maps a lower-case letter onto its capital, so "a" (97)
                    ' becomes "A" (65).
                    Mid(strText, z) = Chr(Asc(Mid(strText, z, 1)) - 32)
                    Change = True
                ' Characters outside the listed ranges, such as "!", "#", "%", "&", brackets and
                ' anything above 122, become spaces.
                Case Else ' not sure.. change to space
                    Mid(strText, z) = " "
                    Change = True
            End Select
        Next
        strText = Replace(strText, "@", "")
        ' If "$250" appears, every "$" is removed. Otherwise each "$" becomes a pair of
        ' line-feed-separated " TEXT=" lines, so "A$B" turns into "A", two line feeds, " TEXT=",
        ' two line feeds, " TEXT=B".
        If InStr(strText, "$250") > 0 Then
            strText = Replace(strText, "$", "")
            Change = True
        ElseIf InStr(strText, "$") > 0 Then
            strText = Replace(strText, "$", vbLf & vbLf & " TEXT=" & vbLf & vbLf & " TEXT=")
            Change = True
        End If

        Return Change
    End Function
    ''' <summary>
    ''' intNumPids is only assigned when the cleaned list has a non-blank first entry; otherwise it
    ''' keeps the caller's value. The report file is opened for output, which creates or empties it.
    ''' </summary>
    Public Sub FindUnkSetDate(ByVal strDatFilename As String, ByVal strUnkPidFName As String, ByVal strRptFName As String, ByRef intNumPids As Integer, ByRef ErrMsg As String)
        'This procedure finds all the stations that are currently unknown 
        'and creates a list in a file and an array of the PIDs.
        Dim z As Integer, y As Integer, TempArr(0) As String, b As Object = Nothing, FNum As Integer
        ErrMsg = ""
        If strDatFilename = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If
        FNum = FreeFile()
        FileOpen(FNum, strDatFilename, OpenMode.Input)
        Dim FRptNum As Integer
        FRptNum = FreeFile()
        FileOpen(FRptNum, strRptFName, OpenMode.Output)
        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        ' arrDsDataIndex must already be filled, because UBound is taken on it to size the bar.
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1
        Do While Not EOF(FNum)
            Dim s As String = LineInput(FNum)
            ' Characters 10 to 26 must equal the literal exactly, including its run of spaces.
            If Mid$(s, 10, 17) = "HISTORY     - UNK" Then
                ReDim Preserve TempArr(y)
                TempArr(y) = Mid$(s, 2, 6)
                y += 1
            End If
        Loop
        FileClose()
        frmMain.PB.Visible = False
        ' TempArr starts with one empty element, so it is never empty even when nothing matched,
        ' which is why the count below checks its first entry.
        Dim Removed As Boolean = RemDupsAndBlanksInArray(TempArr, True, False)
        If UBound(TempArr) >= 0 AndAlso TempArr(0) <> "" Then intNumPids = UBound(TempArr) + 1
        ATF(strUnkPidFName, TempArr, "UNIX", ErrMsg, 0)
    End Sub
    ''' <summary>
    ''' Keeps lines whose eighth character is an apostrophe and that contain strKeyWord anywhere,
    ''' with a case-sensitive match. An empty keyword matches every such line, because InStr then
    ''' returns 1.
    ''' </summary>
    Public Sub FindKeyWord(ByVal strDatFileName As String, ByVal strKeyWord As String, ByVal strPidFileName As String, ByRef intNumPids As Integer, ByRef Errmsg As String)
        'This procedure Finds all the pids with the Keyword in the description 
        'and creates a list in a file and an array of the PIDs.
        Dim z As Integer, y As Integer, TempArr(0) As String, b As Object = Nothing, FNum As Integer
        Errmsg = ""
        If strDatFileName = "" Then
            Errmsg = "No .dat file open!"
            Exit Sub
        End If
        FNum = FreeFile()
        FileOpen(FNum, strDatFileName, OpenMode.Input)
        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1
        Do While Not EOF(FNum)
            Dim s As String = LineInput(FNum)
            If Mid$(s, 8, 1) = "'" Then
                If InStr(s, strKeyWord) > 0 Then
                    ReDim Preserve TempArr(y)
                    TempArr(y) = Mid$(s, 2, 6)
                    y += 1
                End If
            End If
        Loop
        FileClose()
        frmMain.PB.Visible = False
        Dim Removed As Boolean = RemDupsAndBlanksInArray(TempArr, False, False)
        If UBound(TempArr) >= 0 AndAlso TempArr(0) <> "" Then intNumPids = UBound(TempArr) + 1
        ATF(strPidFileName, TempArr, "UNIX", Errmsg, 50)
    End Sub
    ''' <summary>
    ''' Compares Len(strSearch) characters starting at column 10, so an empty search string matches
    ''' every line.
    ''' </summary>
    Public Sub FindSuperSeded(ByVal strDatFileName As String, ByVal strSearch As String, ByRef intNumPids As Integer, ByRef arrPids() As String, ByRef ErrMsg As String)
        'This procedure Finds all the pids whose records start with the search text
        'and returns them in an array of the PIDs.
        Dim z As Integer, FNum As Integer, TempArr() As String, y As Integer
        Dim FoundAny As Boolean
        Dim intLeng As Integer = Len(strSearch)
        ErrMsg = ""
        If strDatFileName = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If
        FNum = FreeFile()
        FileOpen(FNum, strDatFileName, OpenMode.Input)
        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1
        Do While Not EOF(FNum)
            Dim s As String = LineInput(FNum)
            If Mid$(s, 10, intLeng) = strSearch Then
                ReDim Preserve arrPids(y)
                arrPids(y) = Mid$(s, 2, 6)
                y += 1
            End If
        Loop
        FileClose()
        frmMain.PB.Visible = False
        FoundAny = RemDupsAndBlanksInArray(arrPids, True, False)
        ' A False result from the cleanup is reported as a sort failure and leaves intNumPids
        ' unchanged.
        If FoundAny = False Then
            ErrMsg = "Unable to sort Pid array"
            Exit Sub
        End If
        ' The count is taken from the cleaned array rather than from y, so it can be smaller than
        ' the number of matching lines.
        If y > 0 Then intNumPids = UBound(arrPids) + 1 Else intNumPids = 0

    End Sub
    ''' <summary>
    ''' First collects PIDs whose HISTORY line has "SEE DESCRIPTION" at columns 33 to 47. It then
    ''' fetches their history text, keeps only PIDs whose returned line has "*" at column 17,
    ''' fetches again for those and writes the result to a file.
    ''' </summary>
    Public Sub FindSeeCondition(ByVal strDatFileName As String, ByRef intNumPids As Integer, ByRef arrPids() As String, ByRef ErrMsg As String)
        'This procedure Finds all the pids with a "See Description" history condition
        'and writes their history text to a file.
        Dim z As Integer, FNum As Integer, y As Integer
        Dim FoundAny As Boolean
        Dim IntData As String = ""
        Dim arrIDB() As String = {}
        ReDim arrIDB(0)
        ErrMsg = ""
        If strDatFileName = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If
        FNum = FreeFile()
        FileOpen(FNum, strDatFileName, OpenMode.Input)
        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1
        Do While Not EOF(FNum)
            Dim s As String = LineInput(FNum)
            If Mid$(s, 10, 7) = "HISTORY" Then
                If Mid$(s, 33, 15) = "SEE DESCRIPTION" Then
                    ReDim Preserve arrPids(y)
                    arrPids(y) = Mid$(s, 2, 6)
                    y += 1
                End If
            End If
        Loop
        FileClose()
        frmMain.PB.Visible = False
        FoundAny = RemDupsAndBlanksInArray(arrPids, True, False)
        If Not FoundAny Then
            ErrMsg = "Unable to sort Pid array"
            Exit Sub
        End If
        ' Connectivity is checked before any fetch so that a missing network gives one clear error
        ' message.
        If Not IsWebConnected("https://www.google.com") Then
            ErrMsg = "Unable to connect to NGS!"
            Exit Sub
        End If
        GetIntHistTextForAll(arrPids, arrIDB, gblTimeOut, ErrMsg, True)
        If ErrMsg <> "" Then Exit Sub

        'Now we have all the IDB files for all the See Description conditions
        'Let's see if any are in fact "See Description" pids by Searching for an *
        'and looking at the entire column for that pid
        Dim y2 As Integer = 0
        ' arrPids is rebuilt from index 0, and each ReDim Preserve sets its size to y2 + 1, so the
        ' first-pass PIDs are cut down to the new matches.
        For z = LBound(arrIDB) To UBound(arrIDB)
            If Mid(arrIDB(z), 17, 1) = "*" Then
                ReDim Preserve arrPids(y2)
                arrPids(y2) = Left(arrIDB(z), 6)
                y2 += 1
            End If
        Next
        ' When no line has the "*", arrPids still holds the first-pass PIDs and no file is
        ' written.
        If y2 = 0 Then
            Exit Sub
        End If
        RemDupsAndBlanksInArray(arrPids, True, False)
        GetIntHistTextForAll(arrPids, arrIDB, gblTimeOut, ErrMsg, True)
        If ErrMsg <> "" Then Exit Sub
        ' The file name is relative, so the file lands in the process's current directory.
        ATF("IDB_Text_Data.txt", arrIDB, "DOS", ErrMsg, 0)
        If ErrMsg <> "" Then Exit Sub

    End Sub
End Module
