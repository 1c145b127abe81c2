' Converts assorted date strings (full, year-month, year-only, two-digit-year, ISO-style
' timestamps and day-month-year text) into Date values or display text, and also reads numbered
' phrases from Setting.dat, PIDs from a random-access record file, agency/year/code parts from a
' text line and a state code from an OLE DB database. Most date routines run under On Error Resume
' Next, so bad input leaves a default result (Nothing, Date.MinValue or a fixed filler) rather
' than raising. GetAllPids reads each record into the module-level Desc buffer, so that buffer
' holds the last record read afterwards.
Imports System.Data.DataTable
Imports System.Data.OleDb
Imports System.Exception
Imports System.IO

Partial Module modWriteDesc

    Function SetPhrase(ByRef intSetCode As Short) As String
        ' *** RETURNS CHARACTER STRING CORRESPONDING TO SET INDEX NUMBER ***
        ' *** MAX INDEX NUMBER = 99 AND IS CONTAINED IN Setting.dat FILE ***
        Static arrSet(99) As String
        ' No line in this function sets this flag, so the If block below runs and reads
        ' Setting.dat on every call.
        Static blnReadSetFile As Boolean
        Dim strInput As String, intFile As Short, intIndex As Short
        strInput = ""
        On Error GoTo errbox
        If blnReadSetFile = False Then
            intFile = FreeFile()
            FileOpen(intFile, SupportFilePath & "Setting.dat", OpenMode.Input)
            Do While EOF(intFile) = False
                strInput = LineInput(intFile)
                strInput = Trim(strInput)
                ' The first two characters give the slot and the text starts at column 4, so a
                ' line "07 Text" stores "Text" in arrSet(7). An index outside 0-99 raises an error
                ' and jumps to errbox.
                intIndex = Val(Left(strInput, 2))
                arrSet(intIndex) = Mid(strInput, 4)
            Loop
            FileClose(intFile)
        End If
        SetPhrase = arrSet(intSetCode)
        Exit Function
' On any error the file is closed, the message is shown and the function returns Nothing.
errbox:
        FileClose(intFile)
        MsgBox(Err.Description, , "Instrument Set Function")
    End Function

    Function CnvDt(ByRef strDate As String) As String
        Dim strDate2 As String = "", strDate3 As String = ""
        On Error Resume Next
        strDate2 = Trim(Replace(strDate, ChrW(0), ""))
        ' This fallback reorders a packed YYYYMMDD string into MM/DD/YYYY. It is only used if the
        ' text is not already a date, a bare year or six characters long.
        strDate3 = Mid(strDate2, 5, 2) & "/" & Mid(strDate2, 7, 2) & "/" & Left(strDate2, 4)
        If IsDate(strDate2) Then
            CnvDt = CDate(strDate2).ToString("MMMM dd, yyyy")
        ElseIf Len(strDate2) = 4 Then
            CnvDt = strDate2
        ElseIf Len(strDate2) = 6 Then
            ' A six-character value is taken as YYYYMM and rebuilt as MM/YYYY. If CDate fails
            ' here, Resume Next skips the assignment and the result stays Nothing.
            strDate2 = Mid(strDate2, 5, 2) & "/" & Left(strDate2, 4)
            CnvDt = CDate(strDate2).ToString("MMMM yyyy")
        ElseIf IsDate(strDate3) Then
            CnvDt = CDate(strDate3).ToString("MMMM dd, yyyy")
        Else
            ' This fixed text is returned when no form matches.
            CnvDt = "1/1/0001"
        End If
    End Function
    Function CnvDt2(ByRef strDate As String) As Date
        Dim strDate2 As String = "", strDate3 As String = ""
        On Error Resume Next
        strDate2 = Trim(Replace(strDate, ChrW(0), ""))
        ' Slashes are removed so that slashed and packed inputs go through the same length checks.
        strDate2 = Replace(strDate2, "/", "")
        If Len(strDate2) = 4 Then
            ' A bare year becomes January 1 of that year.
            strDate2 = strDate2 & "0101"
        ElseIf Len(strDate2) = 6 Then
            ' Six digits are read as YYMMDD with a pivot: a leading "51" becomes 1951, but "50"
            ' becomes 2050.
            If Val(Left(strDate2, 2)) > 50 Then
                strDate2 = "19" & strDate2
            Else
                strDate2 = "20" & strDate2
            End If
        End If
        strDate3 = Mid(strDate2, 5, 2) & "/" & Mid(strDate2, 7, 2) & "/" & Left(strDate2, 4)
        ' If neither form parses, nothing is assigned and the function returns Date's default
        ' value, 1/1/0001.
        If IsDate(strDate2) Then
            CnvDt2 = CDate(strDate2)
        ElseIf IsDate(strDate3) Then
            CnvDt2 = CDate(strDate3)
        End If
    End Function
    Function CnvDt3(ByRef strDate As String) As String
        Dim strDate2 As String, strDate3 As String
        strDate2 = ""
        strDate3 = ""
        On Error Resume Next
        strDate2 = Trim(Replace(strDate, ChrW(0), ""))
        strDate3 = Mid(strDate2, 5, 2) & "/" & Mid(strDate2, 7, 2) & "/" & Left(strDate2, 4)
        If IsDate(strDate2) Then
            CnvDt3 = CDate(strDate2).ToString("MMMM yyyy")
        ElseIf Len(strDate2) = 4 Then
            CnvDt3 = strDate2
        ElseIf Len(strDate2) = 6 Then
            strDate2 = Mid(strDate2, 5, 2) & "/" & Left(strDate2, 4)
            CnvDt3 = CDate(strDate2).ToString("MMMM yyyy")
        ElseIf IsDate(strDate3) Then
            CnvDt3 = CDate(strDate3).ToString("MMMM yyyy")
        Else
            ' This variant formats every result as month and year only, and falls back to nine
            ' spaces instead of a date text.
            CnvDt3 = Space(9)
        End If
    End Function
    Function TimeStampToDate(ByRef strTimeStamp As String) As Date
        Dim strDate As String = "", strDate2 As String = ""
        On Error Resume Next
        strDate = Trim(Replace(strTimeStamp, ChrW(0), ""))
        strDate = Replace(strDate, "T", " ")
        ' This expects the layout YYYY-MM-DD HH:MM:SS (the T has already been replaced). It picks
        ' month, day, year and an eight-character time by position and rebuilds them as MM/DD/YYYY
        ' HH:MM:SS.
        strDate = Mid(strDate, 6, 2) & "/" & Mid(strDate, 9, 2) & "/" & Left(strDate, 4) & " " & Mid(strDate, 12, 8)
        If IsDate(strDate) Then
            TimeStampToDate = CDate(strDate)
        Else
            ' Text that cannot be parsed yields the current time, not an error value.
            TimeStampToDate = Now
        End If
    End Function
    Function CnvDtToMil(ByRef dtInput As Date) As String
        On Error Resume Next
        ' The output is a two-digit day, the abbreviated month name and a four-digit year. The
        ' month name follows the current culture.
        CnvDtToMil = dtInput.ToString("ddMMMyyyy")
    End Function

    Function IsMilDate(strDate As String) As Boolean
        On Error Resume Next
        ' strDate is ByVal, so upper-casing it and stripping ".JPG" do not change the caller's
        ' string.
        strDate = UCase(strDate)
        strDate = Replace(strDate, ".JPG", "")
        ' A match needs a leading digit, two trailing digits and a month abbreviation at position
        ' 2 or later. Otherwise the result is the Boolean default, False.
        If IsNumeric(Left(strDate, 1)) And IsNumeric(Right(strDate, 2)) Then
            If InStr(2, UCase(strDate), "JAN") > 1 Then IsMilDate = True
            If InStr(2, UCase(strDate), "FEB") > 1 Then IsMilDate = True
            If InStr(2, UCase(strDate), "MAR") > 1 Then IsMilDate = True
            If InStr(2, UCase(strDate), "APR") > 1 Then IsMilDate = True
            If InStr(2, UCase(strDate), "MAY") > 1 Then IsMilDate = True
            If InStr(2, UCase(strDate), "JUN") > 1 Then IsMilDate = True
            If InStr(2, UCase(strDate), "JUL") > 1 Then IsMilDate = True
            If InStr(2, UCase(strDate), "AUG") > 1 Then IsMilDate = True
            If InStr(2, UCase(strDate), "SEP") > 1 Then IsMilDate = True
            If InStr(2, UCase(strDate), "OCT") > 1 Then IsMilDate = True
            If InStr(2, UCase(strDate), "NOV") > 1 Then IsMilDate = True
            If InStr(2, UCase(strDate), "DEC") > 1 Then IsMilDate = True
        End If
    End Function

    Function CnvMilDtToDate(ByVal strMilDate As String) As Date
        Dim j As Short, strDay As String = "", strMonth As String = "", strYear As String = ""
        On Error Resume Next
        strMilDate = UCase(strMilDate)
        strMilDate = Replace(strMilDate, ".JPG", "")
        ' Digits in positions 1-2 form the day, digits after that form the year, spaces are
        ' dropped and every other character joins the month. For example, "5MAR01" gives day "5",
        ' month "MAR" and year "01".
        For j = 1 To Len(strMilDate)
            If Asc(Mid(strMilDate, j, 1)) > 47 And Asc(Mid(strMilDate, j, 1)) < 58 Then
                If j < 3 Then
                    strDay = strDay & Mid(strMilDate, j, 1)
                Else
                    strYear = strYear & Mid(strMilDate, j, 1)
                End If
            ElseIf Mid(strMilDate, j, 1) = " " Then
            Else
                strMonth = strMonth & Mid(strMilDate, j, 1)
            End If
        Next j
        ' The day is padded to two digits. An unrecognised month name is left as letters, so the
        ' parse below fails and the Date default is returned.
        If Len(strDay) = 1 Then strDay = "0" & strDay
        Select Case strMonth
            Case "JAN", "JANUARY"
                strMonth = "01"
            Case "FEB", "FEBRUARY"
                strMonth = "02"
            Case "MAR", "MARCH"
                strMonth = "03"
            Case "APR", "APRIL"
                strMonth = "04"
            Case "MAY"
                strMonth = "05"
            Case "JUN", "JUNE"
                strMonth = "06"
            Case "JUL", "JULY"
                strMonth = "07"
            Case "AUG", "AUGUST"
                strMonth = "08"
            Case "SEP", "SEPTEMBER"
                strMonth = "09"
            Case "OCT", "OCTOBER"
                strMonth = "10"
            Case "NOV", "NOVEMBER"
                strMonth = "11"
            Case "DEC", "DECEMBER"
                strMonth = "12"
        End Select
        ' Two-digit years use the same pivot as CnvDt2: above 50 means 19xx, otherwise 20xx.
        If Len(strYear) = 2 Then
            If Val(strYear) > 50 Then
                strYear = "19" & strYear
            Else
                strYear = "20" & strYear
            End If
        End If
        ' The invariant culture makes the parse read month/day/year whatever the machine's
        ' regional settings are.
        CnvMilDtToDate = DateTime.Parse(strMonth & "/" & strDay & "/" & strYear, System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Sub GetAllPids(ByRef DesFile As String, ByRef arrSSN() As String, ByRef arrPids() As String, ByRef strPids As String, ByRef ErrMsg As String, Optional ByVal blnNoHist As Boolean = False)
        ' *** Gets all valid PIDS from DesFile, puts
        '     them into arrPids() and one long string named strPids ***
        Dim fileno As Short, Reclen As Short, NumRecs As Short, j As Short, k As Short
        ' Both arrays start with one empty slot. arrPids(0) stays "" when no PID is collected, and
        ' the check after the loop relies on that.
        ReDim arrPids(0), arrSSN(0)
        Reclen = Len(Desc)
        NumRecs = FileLen(DesFile) / Reclen
        ' Record 1 is never read, so a file needs at least two records to contain data.
        If NumRecs < 2 Then
            ErrMsg = "File is empty!"
            Exit Sub
        End If
        fileno = FreeFile()
        ' strPids starts with a six-space slot, and each record after that adds either its PID or
        ' six spaces. With six-character PIDs, record j's slot then starts at character (j-1)*6+1.
        strPids = Space(6)
        FileOpen(fileno, DesFile, OpenMode.Random, , , Reclen)
        For j = 2 To NumRecs
            FileGet(fileno, Desc, j)
            If isValidPID(Desc.Pid) Then
                If blnNoHist Then
                    ' With blnNoHist, records that have any historical text are left out of the
                    ' arrays but still keep their blank slot in strPids.
                    If Trim(RemNull(Desc.HistoricalText)) = "" Then
                        ReDim Preserve arrPids(k), arrSSN(k)
                        arrPids(k) = Desc.Pid
                        arrSSN(k) = Desc.SSNum
                        strPids = strPids & Desc.Pid
                        k = k + 1
                    Else
                        strPids = strPids & Space(6)
                    End If
                Else
                    ReDim Preserve arrPids(k), arrSSN(k)
                    arrPids(k) = Desc.Pid
                    arrSSN(k) = Desc.SSNum
                    strPids = strPids & Desc.Pid
                    k = k + 1
                End If  ' noHist
            Else
                strPids = strPids & Space(6)
            End If
        Next j
        FileClose(fileno)
        If arrPids(0) = "" Then
            ' When blnNoHist is set, finding no PIDs is not reported as an error, because every
            ' record may simply have history.
            If Not blnNoHist Then ErrMsg = "No Pids in file." Else ErrMsg = ""
        Else
            ErrMsg = ""
        End If

    End Sub
    Sub GetAgcyCOPYr(ByRef strText As String, ByRef strAgcy As String, ByRef strYr As String, ByRef strCOP As String)
        Dim strWord() As String, j As Short
        Dim strAgcyName As String = "", strGrpCode As String = ""
        strAgcy = ""
        strYr = ""
        strCOP = ""
        ' Words are split on single spaces, so doubled spaces produce empty words. These fall
        ' through to the agency name.
        strWord = Split(strText, " ")
        For j = LBound(strWord) To UBound(strWord)
            If strWord(j) = "DESCRIBED" Then
            ElseIf strWord(j) = "BY" Then
            ElseIf strWord(j) = "RECOVERY" Then
            ElseIf strWord(j) = "NOTE" Then
            ElseIf IsNumeric(strWord(j)) And Len(strWord(j)) = 4 Then
                ' Any four-digit numeric word is taken as the year. If there are several, the last
                ' one wins.
                strYr = strWord(j)
            ElseIf Left(strWord(j), 1) = "(" Then
                ' A word starting with "(" supplies the next three characters, with ")" turned
                ' into a space. For example, "(AB)" gives "AB ".
                strCOP = Mid(strWord(j), 2, 3)
                strCOP = Replace(strCOP, ")", " ")
            Else
                strAgcyName = strAgcyName & strWord(j) & " "
            End If
        Next j
        strAgcyName = RTrim(strAgcyName)
        ' This alias is applied before the lookup so both spellings resolve to the same agency.
        If strAgcyName = "COAST AND GEODETIC SURVEY" Then strAgcyName = "US COAST AND GEODETIC SURVEY"
        ' GetAgcyGrpCode fills strAgcy from the assembled name. The group code it returns is
        ' discarded.
        GetAgcyGrpCode(strAgcy, strGrpCode, strAgcyName)
    End Sub
    Function StateCode(ByRef StateName As String) As String
        ' The function returns an empty string without querying when the database file is absent
        ' or the name is blank.
        If File.Exists(My.Application.Info.DirectoryPath & "\CountyBdy.mdb") = False Or Trim(StateName) = "" Then
            StateCode = ""
        Else
            Dim ConnectionString As String = DataAccess.GetConnectionString("")
            Dim sql As String
            ' The state name is passed as a parameter, not joined into the SQL text.
            sql = "SELECT * FROM tblStateFips WHERE StateName = ?"
            Using SqlConnection1 As New OleDbConnection(ConnectionString)
                Dim Commandx As New OleDbCommand(sql, SqlConnection1)
                Commandx.Parameters.AddWithValue("StateName", StateName)

                Try
                    SqlConnection1.Open()

                    Dim Reader As OleDbDataReader = Commandx.ExecuteReader
                    Reader.Read()
                    ' This takes the second column of the first matching row. If no row matches,
                    ' reading it throws, and the Catch shows the message and returns "".
                    StateCode = Reader(1)
                    Reader.Close()
                Catch ex As Exception
                    MsgBox(ex.Message)
                    StateCode = ""
                End Try
            End Using
        End If
    End Function

End Module
