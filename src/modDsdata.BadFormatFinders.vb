' Scans a station data (.dat) file or the module-level index array arrDsDataIndex and collects
' PIDs whose description text looks badly formatted, whose designation differs from the one
' ShortDesi builds, or whose description has consecutive blank lines. Each line-scanning routine
' has the same shape. Lines starting with "1" or "*" mark record boundaries, the PID comes from a
' fixed-column "  PID  " line, and description lines are those with an apostrophe in column 8.
' Results go to RemDupsAndBlanksInArray and then to ATF, and the frmMain progress bar and status
' bar show progress. arrDsDataIndex must already be filled, because it sets the progress bar
' maximum.
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem


Partial Module modDsdata


#Region "Stuff to read dsdata.txt (the idb file) and Dsdata.adj"

#Region "Variables needed by several Dsdata subs"
#End Region


    Public Sub FindBadFormat(ByVal strDatFilename As String, ByVal strBadFormatPidFName As String,
                    ByVal intMaxShortLines As Integer, ByRef intNumPids As Integer, ByRef ErrMsg As String,
                    Optional ByVal blnGPSOnly As Boolean = False)

        'Finds PIDs in .DAT file with more than intMaxShortLines description lines shorter than 50 characters
        'Outputs PIDs and returns a scalar (NumPids)

        Dim intSFN As Integer, strLine As String, intCount As Integer = 0
        Dim strPid As String = "", strPrevPid As String = ""
        Dim arrPids(0) As String
        Dim ArrPidsBadFormat(0) As String
        Dim intNumLines As Integer, strPrvLine As String
        Dim blnGPS As Boolean, intNumShortLines As Integer
        Dim blnRemDupsBlanks As Boolean, intBadFormat As Integer = 0
        ErrMsg = ""
        If strDatFilename = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If
        intSFN = FreeFile()
        ' The file is opened read-only with shared access. The position counters below are reset
        ' at each record boundary, and the record is judged just before the reset.
        FileOpen(intSFN, strDatFilename, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        With frmMain
            .PB.Visible = True
            .PB.Value = 0
            ' The progress bar is sized from the index entry count, one step per record boundary,
            ' and each step is capped at Maximum so that extra boundary lines cannot overflow it.
            .PB.Maximum = UBound(arrDsDataIndex) + 1
            .sbStatusBar.Items(0).Text = "Searching .dat file..."
            Application.DoEvents()

            While EOF(intSFN) = False
                strPrvLine = LineInput(intSFN)
                strLine = strPrvLine


                ' A record boundary is a "1" or "*" in column 1, or a STATION DESCRIPTION or
                ' STATION RECOVERY heading at column 34. The counts gathered since the previous
                ' boundary are judged here against strPrevPid, the last PID seen.
                If VB.Left(strLine, 1) = "1" Or VB.Left(strLine, 1) = "*" Or
                            Mid(strLine, 34, 19) = "STATION DESCRIPTION" Or
                            Mid(strLine, 34, 16) = "STATION RECOVERY" Then
                    ' In GPS-only mode, a record without a ") X " line has its count zeroed before
                    ' the threshold test, so it can never be flagged.
                    If blnGPSOnly And blnGPS = False Then
                        intNumShortLines = 0
                    End If
                    ' A record is flagged only when its short-line count strictly exceeds the
                    ' limit. For example, with intMaxShortLines = 3, four short lines flag the PID
                    ' and three do not.
                    If intNumShortLines > intMaxShortLines Then
                        ReDim Preserve ArrPidsBadFormat(intBadFormat)
                        ArrPidsBadFormat(intBadFormat) = strPrevPid
                        intBadFormat += 1
                    End If
                    intNumShortLines = 0
                    ' Only "1" lines clear the GPS flag. A ") X " line seen earlier therefore
                    ' still counts after a later STATION DESCRIPTION or STATION RECOVERY heading,
                    ' until the next "1" line.
                    If VB.Left(strLine, 1) = "1" Then blnGPS = False
                    If .PB.Value < .PB.Maximum Then .PB.Value += 1
                ElseIf VB.Mid(strLine, 8, 7) = "  PID  " Then
                    ' The PID is the six characters at columns 25 to 30 of the PID line.
                    strPrevPid = VB.Mid(strLine, 25, 6)
                ElseIf VB.Mid(strLine, 21, 4) = ") X " Then
                    blnGPS = True
                ElseIf VB.Mid(strLine, 8, 1) = "'" Then
                    ' Lines naming who described or recovered the mark, and blank description
                    ' lines, are skipped and do not count as short lines.
                    If VB.Mid(strLine, 9, 12) = "DESCRIBED BY" Then
                        GoTo GetNextLine
                    ElseIf VB.Mid(strLine, 9, 12) = "RECOVERED BY" Then
                        GoTo GetNextLine
                    ElseIf VB.Mid(strLine, 9, 16) = "RECOVERY NOTE BY" Then
                        GoTo GetNextLine
                    ElseIf VB.Trim(VB.Mid(strLine, 9)) = "" Then
                        GoTo GetNextLine

                    Else
                        'Now exclude the two or three possible versions of "not recovered" that should 
                        'be in Line2 without GPS data, or in Line9 with GPS data. 

                        Select Case VB.Trim(VB.Mid(strLine, 9))
                            ' The match is exact on the trimmed text, so a stock phrase with any
                            ' other spelling or punctuation falls to Case Else and is counted by
                            ' its length.
                            Case = "AS DESCRIBED", _
                            "RECOVERED AS DESCRIBED.", _
                            "RECOVERED AS DESCRIBED", _
                            "RECOVERED IN GOOD CONDITION.", _
                            "RECOVERED IN GOOD CONDITION", _
                            "RECOVERED IN POOR CONDITION.", _
                            "RECOVERED IN POOR CONDITION", _
                            "MARK RECOVERED IN POOR CONDITION", _
                            "STATION RECOVERED POOR.", _
                            "NOT RECOVERED.", _
                            "NOT RECOVERED", _
                            "MARK NOT FOUND.", _
                            "MARK NOT FOUND", _
                            "NOT FOUND.", _
                            "NOT FOUND", _
                            "BY ANONYMOUS FTP OR THE WORLDWIDE WEB."
                                GoTo getnextline
                            Case Else
                                ' Length is measured after trimming. A description of 49
                                ' characters counts as short, and one of 50 does not.
                                If VB.Len(VB.Trim(VB.Mid(strLine, 9))) < 50 Then intNumShortLines += 1
                        End Select
                    End If
getnextline:

                End If

            End While           'While not eof(intSFN)
            ' The last record has no boundary line after it, so the same GPS gating and threshold
            ' test run once more after the loop.
            If blnGPSOnly And blnGPS = False Then
                intNumShortLines = 0
            End If
            If intNumShortLines > intMaxShortLines Then
                ReDim Preserve ArrPidsBadFormat(intBadFormat)
                ArrPidsBadFormat(intBadFormat) = strPrevPid
            End If

            ' FileClose with no arguments closes every file opened through FileOpen, not only
            ' intSFN.
            FileClose()
            .PB.Visible = False
            .sbStatusBar.Items(0).Text = "Sorting PIDs..."
            .Refresh()
            blnRemDupsBlanks = RemDupsAndBlanksInArray(ArrPidsBadFormat, True, False)
            ' The array starts as one empty slot, so a single empty element means nothing was
            ' flagged and the count is zero. Otherwise the count is the element total.
            If UBound(ArrPidsBadFormat) > 0 OrElse (UBound(ArrPidsBadFormat) = 0 AndAlso ArrPidsBadFormat(0) <> "") Then
                intNumPids = UBound(ArrPidsBadFormat) + 1
            Else
                intNumPids = 0
            End If         '
        End With
        frmMain.sbStatusBar.Items(0).Text = "Creating PID files..."
        ' The flagged list goes to ATF with the output file name. Any message from ATF is returned
        ' through ErrMsg.
        ATF(strBadFormatPidFName, ArrPidsBadFormat, "UNIX", ErrMsg, 25)
        'Dec 2016: a file was corrupted after this step, possibly due to very large file
        'size.  It appears the problem occurred while creating a PID file.
        'Changed ATF function a bit to have it ask about adding line feeds
        frmMain.sbStatusBar.Items(0).Text = ""
        frmMain.Refresh()


    End Sub

    ''' <summary>
    ''' Works like FindBadFormat, but flags by proportion instead of a fixed limit. A record is
    ''' flagged when its description lines under 30 characters exceed its lines of 30 or more
    ''' characters by more than one.
    ''' </summary>
    Public Sub FindBadFormatPercent(ByVal strDatFilename As String, ByVal strBadFormatPidFName As String,
                        ByRef intNumPids As Integer, ByRef ErrMsg As String,
                        Optional ByVal blnGPSOnly As Boolean = False)

        'Finds PIDs in .DAT file whose description lines shorter than 30 characters outnumber
        'the longer lines by more than one
        'Outputs PIDs and returns a Integer (NumPids)


        Dim intSFN As Integer, strLine As String, intCount As Integer = 0
        Dim strPid As String = "", strPrevPid As String = ""
        Dim arrPids(0) As String
        Dim ArrPidsBadFormat(0) As String
        Dim intNumLines As Integer, strPrvLine As String
        Dim blnGPS As Boolean, intNumShortLines As Integer, intNumLongLines As Integer
        Dim blnRemDupsBlanks As Boolean, intBadFormat As Integer = 0
        ErrMsg = ""
        If strDatFilename = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If
        intSFN = FreeFile()
        FileOpen(intSFN, strDatFilename, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

        With frmMain
            .PB.Visible = True
            .PB.Value = 0
            .PB.Maximum = UBound(arrDsDataIndex) + 1
            .sbStatusBar.Items(0).Text = "Searching .dat file..."
            Application.DoEvents()

            While EOF(intSFN) = False
                strPrvLine = LineInput(intSFN)
                strLine = strPrvLine


                If VB.Left(strLine, 1) = "1" Or VB.Left(strLine, 1) = "*" Or
                            Mid(strLine, 34, 19) = "STATION DESCRIPTION" Or
                            Mid(strLine, 34, 16) = "STATION RECOVERY" Then
                    ' In GPS-only mode, both counts are zeroed for records without a ") X " line,
                    ' so the long-line test below fails and the record is skipped.
                    If blnGPSOnly And blnGPS = False Then
                        intNumLongLines = 0
                        intNumShortLines = 0
                    End If
                    ' Records with no long lines are never flagged, however many short lines they
                    ' have. With 2 long lines, 4 short lines flag the record (4 > 3) and 3 do not.
                    If intNumLongLines > 0 Then
                        If intNumShortLines > intNumLongLines + 1 Then
                            ReDim Preserve ArrPidsBadFormat(intBadFormat)
                            ArrPidsBadFormat(intBadFormat) = strPrevPid
                            intBadFormat += 1
                        End If
                    End If
                    intNumLongLines = 0
                    intNumShortLines = 0
                    ' As in FindBadFormat, the GPS flag is cleared only by a "1" line.
                    If VB.Left(strLine, 1) = "1" Then blnGPS = False
                    If .PB.Value < .PB.Maximum Then .PB.Value += 1
                ElseIf VB.Mid(strLine, 8, 7) = "  PID  " Then
                    strPrevPid = VB.Mid(strLine, 25, 6)
                ElseIf VB.Mid(strLine, 21, 4) = ") X " Then
                    blnGPS = True
                ElseIf VB.Mid(strLine, 8, 1) = "'" Then
                    If VB.Mid(strLine, 9, 12) = "DESCRIBED BY" Then
                        GoTo GetNextLine
                    ElseIf VB.Mid(strLine, 9, 12) = "RECOVERED BY" Then
                        GoTo GetNextLine
                    ElseIf VB.Mid(strLine, 9, 16) = "RECOVERY NOTE BY" Then
                        GoTo GetNextLine
                    ElseIf VB.Trim(VB.Mid(strLine, 9)) = "" Then
                        GoTo GetNextLine

                    Else
                        'Now exclude the two or three possible versions of "not recovered" that should 
                        'be in Line2 without GPS data, or in Line9 with GPS data. 

                        Select Case VB.Trim(VB.Mid(strLine, 9))
                            ' This list has three phrases that FindBadFormat's list lacks: STATION
                            ' DESTROYED., STATION NOT FOUND. and NOT RECOVERED THIS DATE. These
                            ' lines count as neither short nor long.
                            Case = "AS DESCRIBED", _
                            "RECOVERED AS DESCRIBED.", _
                            "RECOVERED AS DESCRIBED", _
                            "RECOVERED IN GOOD CONDITION.", _
                            "RECOVERED IN GOOD CONDITION", _
                            "RECOVERED IN POOR CONDITION.", _
                            "RECOVERED IN POOR CONDITION", _
                            "MARK RECOVERED IN POOR CONDITION", _
                            "STATION RECOVERED POOR.", _
                            "STATION DESTROYED.", _
                            "STATION NOT FOUND.", _
                            "NOT RECOVERED.", _
                            "NOT RECOVERED", _
                            "NOT RECOVERED THIS DATE", _
                            "MARK NOT FOUND.", _
                            "MARK NOT FOUND", _
                            "NOT FOUND.", _
                            "NOT FOUND", _
                            "BY ANONYMOUS FTP OR THE WORLDWIDE WEB."
                                GoTo getnextline
                            Case Else
                                ' Every description line that is not skipped adds to exactly one
                                ' of the two counts, split at 30 trimmed characters.
                                If VB.Len(VB.Trim(VB.Mid(strLine, 9))) < 30 Then
                                    intNumShortLines += 1
                                Else
                                    intNumLongLines += 1
                                End If
                        End Select
                    End If
getnextline:

                End If

            End While           'While not eof(intSFN)
            ' The final record is judged after the loop. Here GPS gating zeroes only the short
            ' count, which is enough to fail the strict comparison because the long count is never
            ' negative.
            If blnGPSOnly And blnGPS = False Then
                intNumShortLines = 0
            End If
            If intNumLongLines > 0 Then
                If intNumShortLines > intNumLongLines + 1 Then
                    ReDim Preserve ArrPidsBadFormat(intBadFormat)
                    ArrPidsBadFormat(intBadFormat) = strPrevPid
                End If
            End If

            FileClose()
            .PB.Visible = False
            .sbStatusBar.Items(0).Text = "Sorting PIDs..."
            .Refresh()
            blnRemDupsBlanks = RemDupsAndBlanksInArray(ArrPidsBadFormat, True, False)
            ' A lone empty element means nothing was flagged.
            If UBound(ArrPidsBadFormat) > 0 OrElse (UBound(ArrPidsBadFormat) = 0 AndAlso ArrPidsBadFormat(0) <> "") Then
                intNumPids = UBound(ArrPidsBadFormat) + 1
            Else
                intNumPids = 0
            End If         '

        End With
        frmMain.sbStatusBar.Items(0).Text = "Creating PID files..."
        ATF(strBadFormatPidFName, ArrPidsBadFormat, "UNIX", ErrMsg, 25)
        'Dec 2016: a file was corrupted after this step, possibly due to very large file
        'size.  It appears the problem occurred while creating a PID file.
        'Changed ATF function a bit to have it ask about adding line feeds
        frmMain.sbStatusBar.Items(0).Text = ""
        frmMain.Refresh()


    End Sub


    ''' <summary>
    ''' Works from the in-memory index rather than the file. For each entry it rebuilds the short
    ''' designation with ShortDesi and records "PID|shortdesig" whenever the result differs from the
    ''' stored designation.
    ''' </summary>
    Public Sub FindBadDesig(ByVal strDatFilename As String, ByVal strDNFName As String,
                ByRef intNumPids As Integer, ByRef ErrMsg As String)

        Dim intSFN As Integer, strLine As String, intCount As Integer = 0
        Dim strPid As String = "", strPrevPid As String = ""
        Dim arrPids(0) As String
        Dim arrBadDesig(0) As String
        Dim intNumLines As Integer, strPrvLine As String
        Dim intNumShortLines As Integer
        Dim blnRemDupsBlanks As Boolean, intBadCount As Integer = 0
        Dim strCurDesig As String = "", strCurShtDesig As String = ""
        Dim strOrigLine2 As String, strCurPrefix As String = ""
        Dim strPrefix As String = "", strNewDesig As String = ""
        Dim intIntegerRowsF As Integer = 50, strRowF As String = "00000 000000"
        Dim strSuffix As String = "", strDesig As String = "", strOrigDesig As String = ""
        Dim strShtDesig As String = ""


        If strDatFilename = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If
        ' This check is needed because the loop below reads every entry of arrDsDataIndex.
        If arrDsDataIndex Is Nothing Then
            ErrMsg = "No index found.  Please re-index."
            Exit Sub
        End If
        'Get arrays of all designations and short designations.
        'Then compare each designation with its short designation.
        For intCount = LBound(arrDsDataIndex) To UBound(arrDsDataIndex)
            ' Index entries are fixed-width: PID in columns 1 to 6, designation 43 to 72, short
            ' designation 74 to 96, prefix 116 to 119 and suffix 128 to 133, each trimmed.
            strPid = VB.Left(arrDsDataIndex(intCount), 6)

            strCurDesig = VB.Trim(VB.Mid(arrDsDataIndex(intCount), 43, 30))
            strCurShtDesig = VB.Trim(VB.Mid(arrDsDataIndex(intCount), 74, 23))
            strCurPrefix = VB.Trim(VB.Mid(arrDsDataIndex(intCount), 116, 4))
            strSuffix = VB.Trim(VB.Mid(arrDsDataIndex(intCount), 128, 6))
            strShtDesig = ShortDesi(strCurDesig, strCurPrefix, strCurShtDesig, strSuffix, strPrefix, "", False, False)
            ' The comparison is exact and case-sensitive, so any difference in spacing or case
            ' also flags the entry.
            If strCurDesig <> strShtDesig Then
                ReDim Preserve arrBadDesig(intBadCount)
                arrBadDesig(intBadCount) = strPid & "|" & strShtDesig
                intBadCount += 1
            End If
        Next intCount
        ' arrPids is filled by GetIDBDataForAllJson and is then read by position, alongside
        ' arrBadDesig, in the loop below.
        GetIDBDataForAllJson(arrBadDesig, arrPids, 30, ErrMsg, True)
        For intCount = LBound(arrBadDesig) To UBound(arrBadDesig)
            ' Each entry is rebuilt as the six-character PID, then the first 10 characters of the
            ' matching arrPids element, then the text after the "|" at column 7. For example,
            ' "ABC123|SMITH" becomes "ABC123", then those 10 characters, then "SMITH".
            arrBadDesig(intCount) = VB.Left(arrBadDesig(intCount), 6) &
            VB.Left(arrPids(intCount), 10) & VB.Mid(arrBadDesig(intCount), 8)
        Next intCount
        ' The count is the number of mismatches found. It is zero when the array still holds only
        ' its initial empty slot.
        intNumPids = intBadCount
        ATF(strDNFName, arrBadDesig, "DOS", ErrMsg, 0)
    End Sub

    ''' <summary>
    ''' Flags a PID each time a blank description line directly follows another blank description
    ''' line. The result is passed to ATF and then opened with ViewFile.
    ''' </summary>
    Public Sub FindWhiteSpace(ByRef strDatFilename As String, ByVal strWhtSpcPidFName As String,
        ByRef intNumPids As Integer, ByRef ErrMsg As String)

        'Finds PIDs in the .dat file with extra white space (blank description lines)
        'Outputs PIDs and returns a scalar (NumPids)

        Dim intSFN As Integer, strLine As String, intCount As Integer = 0
        Dim strPid As String = "", strPrevPid As String = ""
        Dim arrPids(0) As String
        Dim intNumLines As Integer, strPrvLine As String
        Dim blnGPS As Boolean, strCurDesig As String = "", strCurPrefix As String = ""
        Dim strCurShtDesig As String = "", strNewDesig As String = ""
        Dim blnRemDupsBlanks As Boolean, intBadCount As Integer = 0
        ' Starts non-empty, so a blank description line at the very start of the file is not
        ' flagged.
        Dim strPreviousLine As String = " "
        Dim strLine2 As String
        ErrMsg = ""
        If strDatFilename = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If

        intSFN = FreeFile()
        FileOpen(intSFN, strDatFilename, OpenMode.Input)
        With frmMain
            .PB.Visible = True
            .PB.Value = 0
            .PB.Maximum = UBound(arrDsDataIndex) + 1
            While EOF(intSFN) = False
                strLine = LineInput(intSFN)
                ' Only "1" and "*" lines mark boundaries here, not the STATION headings. Storing
                ' the boundary line, which is never empty, in strPreviousLine stops a run of
                ' blanks from carrying across records.
                If VB.Left(strLine, 1) = "1" Or VB.Left(strLine, 1) = "*" Then


                    strLine2 = strLine
                    strPreviousLine = strLine2
                    If .PB.Value < .PB.Maximum Then .PB.Value += 1
                ElseIf VB.Mid(strLine, 8, 7) = "  PID  " Then
                    strPid = VB.Mid(strLine, 25, 6)
                ElseIf VB.Mid(strLine, 8, 1) = "'" Then
                    strLine2 = VB.Trim(VB.Mid(strLine, 9))
                    ' Three blank lines in a row add the same PID twice. The list then goes to
                    ' RemDupsAndBlanksInArray before counting.
                    If strLine2 = "" And strPreviousLine = "" Then
                        ReDim Preserve arrPids(intBadCount)
                        arrPids(intBadCount) = strPid
                        intBadCount += 1
                    End If
                    ' Only apostrophe lines and "1" or "*" lines update strPreviousLine, so other
                    ' lines between two blank description lines do not break the run.
                    strPreviousLine = strLine2
                Else
                End If
            End While
            FileClose()
            .PB.Visible = False
            blnRemDupsBlanks = RemDupsAndBlanksInArray(arrPids, True, False)
            ' As above, a lone empty element means no PIDs were found.
            If UBound(arrPids) > 0 OrElse (UBound(arrPids) = 0 AndAlso arrPids(0) <> "") Then
                intNumPids = UBound(arrPids) + 1
            Else
                intNumPids = 0
            End If
        End With

        ' The PID list is passed to ATF, and then ViewFile opens strWhtSpcPidFName under the
        ' "Extra White Space PIDs" caption.
        ATF(strWhtSpcPidFName, arrPids, "UNIX", ErrMsg, 500)
        ViewFile(strWhtSpcPidFName, True, 2, "Extra White Space PIDs", "N", False, False, False)

    End Sub

#End Region
End Module
