' Checks individual fields of observation records against fixed code tables and against support
' files under SupportFilePath, and builds a sorted running-list report. The datum, state, time and
' observer checks each return a Boolean; the state list is read from Country.dat once and kept in
' static storage for later calls, while Contrib.dat is reread on every observer check. The two
' character scanners walk a string column by column: one collects disallowed title characters and
' flags phone numbers and line breaks, the other reports each designation error through PrntErr
' with its column. The report routine reads one file, formats selected columns into fixed-width
' lines, sorts them on the column picked in dlgSortOpt and writes them to another file.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modChkVObs

    Public Function IsValidVDatum(ByRef strState As String, ByRef strVDatum As String) As Boolean

        Dim strList As String = ""
        IsValidVDatum = False

        ' Both codes must be exactly two characters; anything else returns False before any table
        ' is consulted.
        If Len(strState) <> 2 Or Len(strVDatum) <> 2 Then Exit Function

        ' Each datum code has its own list of allowed state codes, searched as a substring of a
        ' blank-separated list, so a two-character code with no blank can only match a whole
        ' entry. Datum "00" and any code not listed leave the result False.
        Select Case strVDatum
            Case "00"
            Case "29"
                strList = "AK AL AR AZ CA CO CT DC DE FL GA IA ID IL IN KS KY LA MA MD ME MI MN MO MS" & _
                          " MT NC ND NE NH NJ NM NV NY OH OK OR PA RI SC SD TN TX UT VA VT WA WI WV WY"
                If InStr(1, strList, strState, CompareMethod.Binary) > 0 Then IsValidVDatum = True
            Case "55", "85"
                strList = "CD ON MI MN WI IL PA IN OH NY"
                If InStr(1, strList, strState, CompareMethod.Binary) > 0 Then IsValidVDatum = True
            Case "88"
                '--This is a valid vdatum for all 50 states, DC, and Canada Provinces
                strList = "AK AL AR AZ CA CO CT DC DE FL GA IA ID IL IN KS KY LA MA MD ME MI MN MO MS" & _
                          " MT NC ND NE NH NJ NM NV NY OH OK OR PA RI SC SD TN TX UT VA VT WA WI WV WY" & _
                          " AB BC CD MB NB NF NN NS NW ON PE PQ SK YK" & _
                          " AG BN BS CC CH CL CM CZ DF DU GP GR HD JL MC MF MJ MX NA NL" & _
                          " OX PU QA QR SB SI SL TB TL TM VL YU ZC"
                If InStr(1, strList, strState, CompareMethod.Binary) > 0 Then IsValidVDatum = True
            Case "As"
                If strState = "As" Then IsValidVDatum = True
            Case "G1", "GU"
                If strState = "GU" Then IsValidVDatum = True
            ' This datum works the other way from the rest: it is valid everywhere except the
            ' states in the list, so "CA" returns True and "CO" returns False.
            Case "LT"
                IsValidVDatum = True
                strList = "AB AR AZ CO IA ID KA KY MO MT ND NE NM NV OK SD SK TN UT VT WV WY"
                If InStr(1, strList, strState, CompareMethod.Binary) > 0 Then IsValidVDatum = False
            Case "NM"
                If strState = "CQ" Then IsValidVDatum = True
            Case "PR"
                If strState = "PR" Then IsValidVDatum = True
            Case "VI"
                If strState = "VQ" Then IsValidVDatum = True
        End Select
    End Function

    Public Function IsValidState(ByRef strState As String) As Boolean
        ' Both statics persist across calls, so Country.dat is read only on the first successful
        ' call. If the read fails, the flag stays False and the next call tries the file again.
        Static blnStatesChecked As Boolean
        Static StateArray() As String
        Dim StateCount As Short
        Dim j As Short
        Dim strInString As String
        Dim StateName As String = ""
        Dim LastStateName As String = ""
        Dim InFileNum As Short

        On Error GoTo ErrHandler

        IsValidState = False

        If Not blnStatesChecked Then
            InFileNum = FreeFile()
            FileOpen(InFileNum, SupportFilePath & "Country.dat", VB.OpenMode.Input)
            Do While Not EOF(InFileNum)
                strInString = LineInput(InFileNum)
                ' Only lines starting with "RA*" or "RB*" carry a state code, taken from columns 5
                ' and 6. A code is compared only with the one just added, so repeats are dropped
                ' only when they sit on adjacent lines.
                If Left(strInString, 3) = "RA*" Or Left(strInString, 3) = "RB*" Then
                    StateName = Mid(strInString, 5, 2)
                    If StateName <> LastStateName Then
                        StateCount = StateCount + 1
                        ' Entries start at index 1, and slot 0 stays unused, which is why the
                        ' search loop below starts at 1.
                        ReDim Preserve StateArray(StateCount)
                        StateArray(StateCount) = StateName
                        LastStateName = StateName
                    End If
                End If
            Loop
            FileClose(InFileNum)
            blnStatesChecked = True
        End If
        '--Now, check for a match of State name
        For j = 1 To UBound(StateArray)
            If strState = StateArray(j) Then
                IsValidState = True
                Exit Function
            End If
        Next j

        Exit Function

' Any file or lookup error closes the file, logs through SaveErrorInfo and returns False, so
' callers cannot tell a bad state from an unreadable file.
ErrHandler:
        FileClose(InFileNum)
        SaveErrorInfo(Err.Description, "", "modChkVObs", "IsValidState")
        Exit Function
    End Function

    Public Function IsValidTime(ByRef strTime As String) As Boolean
        '-----------------------------------------------------------------------------
        ' Determine if time is in proper format:  4 numbers hhmm,
        ' where hh<=24 and mm<=59.
        ' strTime passed in.  T/F is passed back as function value.
        '-----------------------------------------------------------------------------
        Dim iHr As Short, iMn As Short

        IsValidTime = False
        ' Length is tested on the trimmed text, while the hour and minute are cut from the
        ' untrimmed string. For "0930" the hour is 9 and the minute 30, giving True; "1260" fails
        ' on minutes and "2500" on hours, while "2400" passes.
        If Len(Trim(strTime)) = 4 And IsNumeric(strTime) Then
            iHr = Val(Left(strTime, 2))
            iMn = Val(Mid(strTime, 3))
            If (iHr < 25 And iMn < 60) Then IsValidTime = True
        End If

    End Function

    Private Function DoesONameMatchOCode(ByRef strOName As String, ByRef strOCode As String) As Boolean
        '-----------------------------------------------------------------------------
        ' Check to see if observer code matches observer name.
        '-----------------------------------------------------------------------------
        Dim intOName As Short, intFile As Short
        Dim strObser As String
        Dim blnMatch As Boolean = False

        ' Only as many characters as the trimmed name holds are compared, so the name must match
        ' the start of the file's name field. For example "SMITH" matches a field holding "SMITH
        ' J".
        intOName = Len(RTrim(strOName))
        intFile = FreeFile()
        FileOpen(intFile, SupportFilePath & "Contrib.dat", VB.OpenMode.Input)
        Do Until EOF(intFile)
            strObser = LineInput(intFile)
            ' Columns 2 to 7 of each Contrib.dat line hold the observer code, and the name starts
            ' at column 8. The first line matching both ends the search.
            If Trim(Mid(strObser, 2, 6)) = Trim(strOCode) Then
                If RTrim(Mid(strObser, 8, intOName)) = RTrim(strOName) Then
                    blnMatch = True
                    Exit Do
                End If
            End If
        Loop
        FileClose(intFile)

        Return blnMatch

    End Function

    Private Sub FindBadCharTitle(ByRef strTitle As String, ByRef strBadChar As String, ByRef blnPhone As Boolean, ByRef blnXCRLF As Boolean)
        '-----------------------------------------------------------------------------
        ' Search for bad characters in title string.
        ' Telephone numbers are recognized but not error flagged.
        '-----------------------------------------------------------------------------
        Dim ii As Short
        Dim LastChar As String
        ' strTemp is a pattern of the title: each digit becomes "d", while blanks, ")" and "-" are
        ' kept and other characters are dropped. This lets phone numbers be found regardless of
        ' their digits.
        Dim strTemp As String = ""
        ' blnPeriod records whether the last non-blank, non-line-break character was a period, so
        ' a CR right after a sentence-ending period is not flagged.
        Dim blnPeriod As Boolean

        '--Initialize parameters 
        blnPhone = False : blnXCRLF = False : strBadChar = ""

        For ii = 1 To Len(strTitle)
            Select Case Asc(Mid(strTitle, ii, 1))
                Case 10
                    '--Do nothing with LF
                Case 13
                    ' Blanks and LF leave blnPeriod alone, so ". " followed by CR still counts as
                    ' ending with a period.
                    If Not blnPeriod Then blnXCRLF = True
                Case 32
                    strTemp = strTemp & " "
                Case 39, 40
                    blnPeriod = False
                Case 41
                    blnPeriod = False
                    strTemp = strTemp & ")"
                Case 42 To 44
                    blnPeriod = False
                Case 45
                    strTemp = strTemp & "-" : blnPeriod = False
                Case 46
                    blnPeriod = True
                Case 47
                    blnPeriod = False
                Case 48 To 57
                    blnPeriod = False
                    strTemp = strTemp & "d"
                Case 61
                    blnPeriod = False
                Case 65 To 90
                    blnPeriod = False
                ' Everything outside the allowed set, including lowercase letters, is appended to
                ' strBadChar in order of appearance, repeats included.
                Case Else
                    strBadChar = strBadChar & Mid(strTitle, ii, 1)
            End Select
            LastChar = Mid(strTitle, ii, 1)
        Next

        ' For "(301)555-1234" the "(" is dropped and the pattern becomes "ddd)ddd-dddd", which the
        ' second test matches. For "CALL 301-555-1234" the pattern " ddd-ddd-dddd" matches the
        ' first test.
        If InStr(1, strTemp, "ddd-ddd-dddd", CompareMethod.Binary) > 0 Then blnPhone = True
        If InStr(1, strTemp, ")ddd-dddd", CompareMethod.Binary) > 0 Then blnPhone = True
        If InStr(1, strTemp, ") ddd-dddd", CompareMethod.Binary) > 0 Then blnPhone = True
    End Sub

    Private Sub FindBadCharDesig(ByRef Rec As String, ByRef RecNum As Integer, ByRef NumErrs As Integer, ByRef F2 As Short)
        Dim Msg As String = ""
        Dim Iter As Short
        Dim LastChar As String = ""
        Dim ThisChar As String
        Dim NextChar As String

        '--Desig error checks:
        '--1)the first character of designation cannot be a blank.
        '--2)the first character of designation cannot be a plus sign.
        '--3)first char of designation cannot be an equal sign.
        '--4)first char of designation cannot be a decimal point.
        ThisChar = Mid(Rec, 15, 1)
        Select Case ThisChar
            Case " "
                Msg = "The first character Of designation cannot be a blank."
            Case "+"
                Msg = "The first character Of designation cannot be a plus sign. "
            Case "="
                Msg = "The first character Of designation cannot be an equal sign."
            Case "."
                Msg = "The first character Of designation cannot be a Decimal point."
        End Select
        If Msg <> "" Then
            ' PrntErr receives the column and a width of one, and NumErrs is passed by reference
            ' so the caller's error count goes up with each report.
            Call PrntErr(F2, Rec, 15, 1, RecNum, Msg, NumErrs)
        End If

        '--Check remainder of designation
        For Iter = 16 To 39
            ' The character after the current column is read ahead of time for the plus, minus,
            ' decimal and equal rules. At column 39 it is column 40, the first character past the
            ' designation.
            NextChar = Mid(Rec, Iter + 1, 1)
            Select Case Asc(Mid(Rec, Iter, 1))
                Case 32 '--Blank
                Case 43 '--Plus sign
                    If Iter <= 1 Then Exit Select
                    ' A plus sign needs a digit on both sides, read straight from the record, so
                    ' "1+2" passes and "A+2" is reported.
                    If Asc(Mid(Rec, Iter - 1, 1)) < 48 Or Asc(Mid(Rec, Iter - 1, 1)) > 57 Or Asc(NextChar) < 48 Or Asc(NextChar) > 57 Then
                        Msg = "A plus sign In designation must be preceded And followed by a digit [0-9]."
                        Call PrntErr(F2, Rec, Iter, 1, RecNum, Msg, NumErrs)
                    End If
                Case 45 '--Minus sign
                    If Asc(NextChar) < 48 Or Asc(NextChar) > 57 Then
                        Msg = "A minus sign In designation must be followed by a digit [0-9]."
                        Call PrntErr(F2, Rec, Iter, 1, RecNum, Msg, NumErrs)
                    End If
                    If Iter > 1 Then
                        Msg = "A minus sign Is only allowed As the first character Of a designation."
                        Call PrntErr(F2, Rec, Iter, 1, RecNum, Msg, NumErrs)
                    End If
                Case 46 '--Decimal point
                    ' LastChar holds the previous designation character, and it starts empty, so
                    ' the preceding-character rule is skipped when nothing has been stored yet.
                    If LastChar <> "" Then
                        Select Case Asc(LastChar)
                            Case 32, 48 To 57
                            Case Else
                                Msg = "A Decimal point In designation must be preceded by 0-9 Or blank And followed by 0-9."
                                Call PrntErr(F2, Rec, Iter, 1, RecNum, Msg, NumErrs)
                        End Select
                    End If
                    Select Case Asc(NextChar)
                        Case 48 To 57
                        Case Else
                            PrintLine(F2, "--(Error) A Decimal point In designation must be preceded by")
                            PrintLine(F2, TAB(11), "[0-9, blank] And followed by [0-9].")
                            Call PrntErr(F2, Rec, Iter, 1, RecNum, Msg, NumErrs)

                    End Select
                Case 47 '--Slash mark
                    '--Accepted character
                Case 48 To 57 '--Digit
                    '--Accepted character
                Case 61 '--Equal sign
                    If LastChar <> "" Then
                        Select Case Asc(LastChar)
                            Case 48 To 57, 65 To 90
                            Case Else
                                Msg = "An equal sign In designation must be preceded And followed by an alphanumeric [0-9, A-Z]."
                                Call PrntErr(F2, Rec, Iter, 1, RecNum, Msg, NumErrs)
                        End Select
                    End If
                    Select Case Asc(NextChar)
                        Case 48 To 57, 65 To 90
                        Case Else
                            Msg = "An equal sign In designation must be preceded And followed by an alphanumeric [0-9, A-Z]."
                            Call PrntErr(F2, Rec, Iter, 1, RecNum, Msg, NumErrs)
                    End Select
                Case 65 To 90  '--Capital letters
                Case Else
                    Msg = "Invalid character In designation."
                    Call PrntErr(F2, Rec, Iter, 1, RecNum, Msg, NumErrs)
            End Select
            ' LastChar is updated after every column, blanks included, so a decimal point after a
            ' blank satisfies the preceding-character rule.
            LastChar = Mid(Rec, Iter, 1)
        Next

        ' Leading and trailing blanks are trimmed first, so only a double blank between words is
        ' reported. That message goes out with the whole designation and column and width of zero
        ' rather than a single column.
        If InStr(1, Trim(Mid(Rec, 15, 25)), "  ", CompareMethod.Binary) > 0 Then
            Msg = "The designation contains embedded Double spaces."
            Call PrntErr(F2, Mid(Rec, 15, 25), 0, 0, RecNum, Msg, NumErrs)
        End If

    End Sub

    Public Sub ListSectionsHgz(ByRef InFileSpec As String, ByRef OutFileSpec As String)
        Dim At11to16 As String         '--station ID's
        Dim AtDesc1 As String
        Dim AtDesc2 As String          '--station description, length 12
        Dim AtDate As String
        Dim AtStTime As String
        Dim AtEndTime As String

        Dim At17to20 As String

        Dim NumActStns As Short
        Dim outfilenum As Short
        Dim infilenum As Short
        Dim j As Short
        Dim arrStns() As String        '--Array to hold station info
        Dim ii As Short
        Dim strInRec As String = ""
        Dim intSortField As Short

        ReDim arrStns(0)
        infilenum = FreeFile()
        ' The input and output files are both opened shared. The header uses TAB positions that
        ' roughly line up with the fields of the built lines.
        FileOpen(infilenum, InFileSpec, VB.OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        outfilenum = FreeFile()
        FileOpen(outfilenum, OutFileSpec, VB.OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        PrintLine(outfilenum, TAB(33), "RUNNING LIST")
        PrintLine(outfilenum, "")                        ' Double-spaced
        Print(outfilenum, "FROM")
        Print(outfilenum, TAB(32), "To")
        Print(outfilenum, TAB(63), "Date")
        Print(outfilenum, TAB(70), "START")
        Print(outfilenum, TAB(76), " End")
        Print(outfilenum, TAB(82), "  DIST")
        PrintLine(outfilenum, TAB(94), "EL DIFF")
        PrintLine(outfilenum, "")

        '---------------- Process File -------------------------------------

        Do While Not EOF(infilenum)
            strInRec = LineInput(infilenum)
            ' Only records with "*41*" or "*42*" in columns 7 to 10 go into the list. Each of
            ' these becomes one fixed-layout line in arrStns, starting at index 1.
            If Mid(strInRec, 7, 4) = "*41*" Or Mid(strInRec, 7, 4) = "*42*" Then
                ' The from code comes from columns 17 to 20 and the to code from columns 21 to 24,
                ' each formatted to four digits. Each code is then looked up in Des for its
                ' description.
                At11to16 = Fmt(Mid(strInRec, 17, 4), "0000")    ' Legacy station code
                AtDesc1 = Fmt3(Des(Val(At11to16)), 25)        '--Desc1
                AtDate = Mid(strInRec, 11, 6)
                AtStTime = Mid(strInRec, 26, 2) & ":" & Mid(strInRec, 28, 2)
                NumActStns = NumActStns + 1
                ReDim Preserve arrStns(NumActStns)
                At17to20 = Fmt(Mid(strInRec, 21, 4), "0000")    ' Legacy stn to code
                AtDesc2 = Fmt3(Des(Val(At17to20)), 25)      '--Desc2
                AtEndTime = Mid(strInRec, 30, 2) & ":" & Mid(strInRec, 32, 2)
                ' With four-character codes and 25-character descriptions, the from code starts at
                ' position 1, its description at 6, the to code at 32, its description at 37 and
                ' the date at 63. The distance from columns 68 to 77 starts at 92, which matches
                ' the sort offsets below.
                arrStns(NumActStns) = At11to16 & " " & _
                          AtDesc1 & " " & At17to20 & " " & AtDesc2 & " " & _
                          AtDate & " " & AtStTime & " " & AtEndTime & " " & _
                          Mid(strInRec, 59, 7) & " " & Mid(strInRec, 66, 2) & _
                          Fmt(Mid(strInRec, 68, 10), "###0.00000")    '--Obs distance value
            End If
        Loop
        FileClose(infilenum)

        '------Get selected sort option
        For ii = 1 To 6
            If dlgSortOpt.Option1(ii).Checked = True Then Exit For
        Next ii
        Select Case ii
            Case 1
                intSortField = 1
            Case 2
                intSortField = 6
            Case 3
                intSortField = 32
            Case 4
                intSortField = 37
            Case 5
                intSortField = 63
            Case 6
                intSortField = 84
            Case 7
                intSortField = 92
        End Select

        '------ Sort  Array
        If intSortField = 92 Then
            SortByAbsValue(arrStns, intSortField)
        Else
            SortStringList(arrStns, intSortField)
        End If

        ' Slot 0 is never filled, so printing starts at 1. When no record matched, UBound is 0 and
        ' only the header is written.
        For j = 1 To UBound(arrStns)
            PrintLine(outfilenum, arrStns(j))
        Next j

        FileClose(outfilenum)

    End Sub
End Module
