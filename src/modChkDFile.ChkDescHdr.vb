' Checks one fixed-width description header record, field by field, using the 1-based character
' positions shown in the field comments, and writes each finding as an ERROR or WARNING line to
' file number F2. The condition code, monument code and setting code are read first, and most
' later rules branch on them, so the order of the sections matters. Duplicate SSNs, PIDs and
' designations are found through the shared blnSSNused, Pids and Desig tables, which grow with
' every record in the file. Results go back to the caller through the ByRef arguments MCode,
' RptType, strTextStat, blnT and dtMon, and through CCode and Scode, which are not declared in
' this routine.
Partial Module modChkDFile
    'DescriptionRecordHeaderCheck
    Private Sub ChkDescHdr(ByRef DRec As String _
    , ByRef strTextStat As String, ByRef MCode As String, ByRef RptType As String _
    , ByRef blnT As Boolean, ByRef dtMon As Date, ByRef F2 As Short)

        ' GetSetting reads a registry-backed user setting whose default is the text of False, and
        ' the returned string converts to Boolean. Only a stored true value silences the warning
        ' that asks for a 9000-series SSN on not-recovered condition codes. The opposite warning,
        ' about reserved 9000-series SSNs, cannot be suppressed.
        Dim Suppress9000Msgs As Boolean = GetSetting(My.Application.Info.Title, "Settings", "Suppress9000Check", CStr(False))
        ' dtEndOfValidity starts at 1/1/1970 and is read only in the logo checks, where adding
        ' four years to it gives the cutoff. strA gets a value in this routine only by being
        ' passed to FindBadCharStamp. Val of an empty strA is 0, so the year tests that read strA
        ' do not fire while it is empty.
        Dim strT As String = "", dtR As Date, dtEndOfValidity As Date = #1/1/1970#, strA As String = ""
        Dim i As Short, strR As String = "", strStamp As String = "", strD As String, strS As String, strTmp As String
        Dim strPID As String = "", strCOP As String = "", dtDate As Date, strRC As String = ""
        Dim strM As String = "", blnBadText As Boolean = False
        Dim strStbC As String = "", strStbA As String = ""
        Dim strBadText As String = ""

        ' Now is captured once so that the setting-date and recovery-date future tests compare
        ' against the same instant. The extraction below assigns CCode and Scode, which are not
        ' locals, so those values remain set after this routine returns.
        dtDate = Now

        '(12) condition code
        CCode = Mid$(DRec, 12, 1)
        '(113-162) stamping
        strStamp = Trim$(Mid$(DRec, 113, 50))
        '(237-238) monument code
        MCode = Trim$(Mid$(DRec, 237, 2))
        '(239-240) setting code
        Scode = Trim$(Mid$(DRec, 239, 2))
        '(275) FPR code
        strStbC = Trim$(Mid$(DRec, 275, 1))
        '(211-235) locale
        strCOP = Trim$(Mid$(DRec, 211, 25))
        '(6-11) PID
        strPID = Trim$(Mid$(DRec, 6, 6))
        '(206-207) locale code
        strRC = Trim$(Mid$(DRec, 206, 2))

        '(579) report type
        RptType = Mid$(DRec, 579, 1)

        'check for duplicate ssn
        If blnSSNused(SSN) Then
            ' blnSSNused is indexed by the SSN value, which is not read from DRec in this routine.
            ' A second header with the same SSN is reported here. The flag is set right after this
            ' test, so the first record that uses a number is never reported.
            PrintLine(F2, "--(ERROR) Duplicate SSN.")
            ' Each error message block in this routine ends with one PrntSSNErr call, and each
            ' warning block with one PrntSSNWarn call, even when the message spans several lines.
            ' New checks should keep that pairing.
            PrntSSNErr(F2)
        End If
        ' The flag is set even when the record fails other checks, so a later duplicate is caught
        ' against any earlier header, valid or not.
        blnSSNused(SSN) = True

        ' The length check only reports a problem and does not stop processing. On a short record,
        ' Mid$ returns shortened or empty text for positions past the end, so later fields read as
        ' blank and can add further blank-field errors.
        If Len(DRec) <> 585 Then
            Print(F2, "--(ERROR) Invalid description header record length [")
            ' Print writes without a newline, and PrintLine finishes the same line. The "####"
            ' custom format pads nothing, so a length of 584 prints as [584] and a length of 0
            ' prints as [].
            PrintLine(F2, Len(DRec).ToString("####") & "].")
            PrntSSNErr(F2)
        End If
        '(2-5) SSN
        strS = Trim$(Mid$(DRec, 2, 4))
        ' strS is the trimmed text at positions 2-5 and is checked only for format here. The
        ' duplicate test and the 9000-series tests use the SSN value instead. A blank SSN gets its
        ' own message, which quotes the designation at positions 13-62 because there is no number
        ' to show.
        If strS = vbNullString Then
            PrintLine(F2, "--(ERROR) SSN for [" & Trim$(Mid$(DRec, 13, 50)) & "] cannot be blank.")
            PrntSSNErr(F2)
        ElseIf Len(strS) < 4 Then
            ' Trimming means a value such as "12" followed by spaces reaches this test as "12" and
            ' fails on length, before the numeric test is tried.
            PrintLine(F2, "--(ERROR) SSN [" & strS & "] must have a length of 4.")
            PrntSSNErr(F2)
        ElseIf IsNumeric(strS) = False Then
            PrintLine(F2, "--(ERROR) SSN [" & strS & "] must be a number from 0001 to 9999.")
            PrntSSNErr(F2)
        End If
        '(580) text status
        strTextStat = Mid$(DRec, 580, 1)

        ' PID rules depend on the condition code. The blank code " " is listed here, so a blank
        ' condition code still gets PID checks, but the next Select reports it as invalid. A blank
        ' PID is an error only when the text status at position 580 is "I".
        Select Case CCode
            Case "G", "N", "O", "P", "X", "Y", " "
                If strPID = vbNullString Then
                    If strTextStat = "I" Then
                        PrintLine(F2, "--(ERROR) PID required for marks in the NGS IDB.")
                        PrntSSNErr(F2)
                    End If
                ElseIf Len(strPID) < 6 Then
                    ' The ElseIf chain reports only the first rule broken. The PID must be six
                    ' characters long, the first two must pass IsAlpha, and characters 3-6 must
                    ' pass IsAlphaNum. For example, "1A2345" fails the alphabetic test, and the
                    ' alphanumeric test is never reached.
                    PrintLine(F2, "--(ERROR) PID [" & strPID & "] must be 6 characters in length.")
                    PrntSSNErr(F2)
                ElseIf IsAlpha(Left$(strPID, 2)) = False Then
                    PrintLine(F2, "--(ERROR) The first two characters of PID [" & strPID & "]")
                    PrintLine(F2, TAB(11), "must be in uppercase and alphabetic.")
                    PrntSSNErr(F2)
                ElseIf (IsAlphaNum(Mid$(strPID, 3, 4))) = False Then
                    PrintLine(F2, "--(ERROR) The last four characters of PID [" & strPID & "]")
                    PrintLine(F2, TAB(11), "must be in uppercase and alphanumeric.")
                    PrntSSNErr(F2)
                End If
            ' For condition "S", a PID is optional. When one is present, it is accepted only if
            ' blnInHse is True, and it must then meet the same six-character format. Otherwise any
            ' non-blank PID is an error.
            Case "S"
                If strPID <> vbNullString Then
                    If blnInHse = True Then
                        If Len(strPID) < 6 Then
                            PrintLine(F2, "--(ERROR) PID [" & strPID & "] must be 6 characters in length.")
                            PrntSSNErr(F2)
                        ElseIf IsAlpha(Left$(strPID, 2)) = False Then
                            PrintLine(F2, "--(ERROR) The first two characters of PID [" & strPID & "]")
                            PrintLine(F2, TAB(11), "must be in uppercase and alphabetic.")
                            PrntSSNErr(F2)
                        ElseIf (IsAlphaNum(Mid$(strPID, 3, 4))) = False Then
                            PrintLine(F2, "--(ERROR) The last four characters of PID [" & strPID & "]")
                            PrintLine(F2, TAB(11), "must be in uppercase and alphanumeric.")
                            PrntSSNErr(F2)
                        End If
                    Else
                        ' This branch is reached only when blnInHse is not True, whatever the PID
                        ' looks like.
                        PrintLine(F2, "--(ERROR) PID [" & strPID & "] must be blank for condition code [S].")
                        PrntSSNErr(F2)
                    End If
                End If
        End Select

        ' Every non-blank PID, valid or not, is appended to Pids after the scan. The first
        ' occurrence in the file is therefore never reported, and each later one is. ReDim
        ' Preserve grows the array by one slot per PID and copies the existing elements each time.
        If Trim(strPID) <> vbNullString Then
            For i = LBound(Pids) To UBound(Pids)
                If strPID = Pids(i) Then
                    PrintLine(F2, "--(ERROR) Duplicate PID [" & strPID & "] found within the file.")
                    PrntSSNErr(F2)
                    ' Exit For stops at the first match, so a record whose PID appears several
                    ' times earlier still produces a single message.
                    Exit For
                End If
            Next i
            ReDim Preserve Pids(UBound(Pids) + 1)
            Pids(UBound(Pids)) = strPID
        End If

        ' For G, O, P and S, an SSN of 9000 or more warns. For N, X and Y, an SSN below 9000 warns
        ' unless the stored setting suppresses it. For example, SSN 9012 with "N" passes silently,
        ' while the same SSN with "G" warns. Any other condition code, including blank, is
        ' reported as invalid here.
        Select Case CCode
            Case "G", "O", "P", "S"
                If SSN >= 9000 Then
                    PrintLine(F2, "--(WARNING) The 9000 series SSN is reserved for not recovered or destroyed marks.")
                    PrntSSNWarn(F2)
                End If
            Case "N", "X", "Y"
                If SSN < 9000 And Not Suppress9000Msgs Then
                    PrintLine(F2, "--(WARNING) Use a 9000 series SSN for not recovered or destroyed marks.")
                    PrntSSNWarn(F2)
                End If
            Case Else
                PrintLine(F2, "--(ERROR) Condition code [" & CCode & "] is invalid.")
                PrntSSNErr(F2)
        End Select

        'ck for duplicate designations
        strR = Mid$(DRec, 13, 50)
        ' The designation at positions 13-62 is required. A non-blank designation is screened by
        ' FindBadCharDesigAlias under the label "designation" and then compared, trimmed, against
        ' Desig. A repeated designation is only a warning, unlike a repeated PID.
        If Trim(strR) = vbNullString Then
            PrintLine(F2, "--(ERROR) Designation cannot be blank.")
            PrntSSNErr(F2)
        Else
            strTmp = "designation"
            ' The right-trimmed text is passed on, so leading spaces in the field reach the
            ' character check. The PID, locale, stamping and report type read above are passed
            ' along with it.
            FindBadCharDesigAlias(strTmp, RTrim(strR), strPID, F2, strCOP, strStamp, "", RptType)
            For i = LBound(Desig) To UBound(Desig)
                If Desig(i) = Trim(strR) Then
                    PrintLine(F2, "--(WARNING) Duplicate designation [" & Trim(strR) & "]")
                    PrintLine(F2, TAB(11), "is found within the file.")
                    PrntSSNWarn(F2)
                    Exit For
                End If
            Next i
            ' This uses the same append-after-scan pattern as Pids. The first record with a given
            ' name is never flagged, and every later record with that name is.
            ReDim Preserve Desig(UBound(Desig) + 1)
            Desig(UBound(Desig)) = Trim(strR)
        End If

        'ck for designation and alias identical
        strR = Mid$(DRec, 63, 50)
        ' The alias at positions 63-112 is optional. When present, it is screened by the same
        ' routine as the designation under the label "Alias". Both values are trimmed before
        ' comparing, so "ABC 1" and "ABC 1" followed by spaces count as identical.
        If Trim$(strR) <> vbNullString Then
            strTmp = "Alias"
            FindBadCharDesigAlias(strTmp, RTrim(strR), strPID, F2, strCOP, strStamp, "", RptType)
            If Trim(Mid$(DRec, 13, 50)) = Trim(strR) Then
                PrintLine(F2, "--(WARNING) Alias [" & Trim(strR) & "]")
                PrintLine(F2, TAB(11), "and designation [" & Trim(Mid$(DRec, 13, 50)) & "] are identical.")
                PrntSSNWarn(F2)
            End If
        End If

        '(113-162) stamping
        strR = RTrim(Mid$(DRec, 113, 50))
        ' Stamping is allowed only for the listed monument codes, and the ranges compare as
        ' strings. "0" To "5" therefore also admits two-digit codes such as "37", and "A" To "Z"
        ' admits any code starting with A through Y, which already covers the D codes listed after
        ' it. A code such as "96" or "50" matches no range, so a non-blank stamping with it is an
        ' error.
        If Trim$(strR) <> vbNullString Then
            Select Case MCode
                Case "0" To "5", "00" To "05", _
                "11" To "18", "21" To "28", _
                "41" To "45", "51" To "58", _
                "61" To "75", "81" To "95", _
                "A" To "Z", "DA", "DB", "DD", "DE", "DG", "DH", "DJ", "DK", "DM", "DO", "DP", "DQ", "DR", "DS", "DT", "DU", "DV", "DW", _
                "DZ"
                    ' This is the only place in the routine where strA is handed to another
                    ' routine. The rod-mark year test and the setting-date block read strA later.
                    FindBadCharStamp(strR, strA, F2)
                Case Else
                    PrintLine(F2, "--(Error) Stamping [" & Trim$(strR) & "] must be blank For")
                    PrintLine(F2, TAB(11), "monument code [" & MCode & "].")
                    PrntSSNErr(F2)
            End Select
        Else
            ' With a blank stamping, a warning is raised only for the listed disk codes and only
            ' when the condition code is not "X". All other codes accept a blank stamping
            ' silently.
            If CCode <> "X" Then
                Select Case MCode
                    Case "DA", "DB", "DD", "DE", "DG", "DH", "DJ", "DK", "DM", "DO", "DP", "DQ", "DR", "DS", "DT", "DU", "DV", "DW", "DZ"
                        PrintLine(F2, "--(WARNING) No stamping found For disk type monument.")
                        PrntSSNWarn(F2)
                End Select
            End If
        End If

        '(163-197) quad name
        strR = RTrim(Mid$(DRec, 163, 35))
        ' The quad name at positions 163-197 is right-trimmed only, so leading spaces are passed
        ' to FindBadCharQuad.
        If strR <> vbNullString Then
            FindBadCharQuad(strR, F2)
        End If
        '(198-202) specific application
        strR = Trim$(Mid$(DRec, 198, 5))
        ' blnT is assigned on every path and is returned to the caller. It is True when the
        ' trimmed specific application at positions 198-202 contains "T" or "W" anywhere, for
        ' example "AT" or "W". InStr without a compare argument follows the module's Option
        ' Compare setting.
        If strR <> vbNullString Then
            FindBadCharSpecApp(strR, MCode, F2)
            If InStr(1, strR, "T") > 0 Or InStr(1, strR, "W") > 0 Then
                blnT = True
            Else
                blnT = False
            End If
        Else
            blnT = False
        End If

        '(203) satellite usage code
        strR = Trim$(Mid$(DRec, 203, 1))
        ' The satellite usage code is at position 203. IsNumeric(MCode) is this routine's test for
        ' a landmark. A blank MCode is not numeric, so it is treated as a non-landmark, where only
        ' "Y" or "N" are accepted.
        If strR <> vbNullString Then
            If IsNumeric(MCode) = True Then
                'landmarks
                PrintLine(F2, "--(Error) Satellite usage code [" & strR & "] must be blank For landmarks.")
                PrntSSNErr(F2)
            Else
                'satellite usage code must be Y or N
                If strR <> "Y" And strR <> "N" Then
                    PrintLine(F2, "--(Error) Satellite usage code [" & strR & "] Is invalid.")
                    PrntSSNErr(F2)
                End If
            End If
        End If

        ' Locale checking is delegated: the untrimmed subfields at 204-205, 206-207 and 208-210
        ' are passed with the trimmed text at 211-235 and the SSN.
        ChkLocale(Mid$(DRec, 204, 2), Mid$(DRec, 206, 2), Mid$(DRec, 208, 3), Trim$(Mid$(DRec, 211, 25)), F2, SSN)

        '(236) monument category code
        strR = Trim$(Mid$(DRec, 236, 1))
        ' The monument category at position 236 must be blank for N, X and Y. For G, O, P and S it
        ' may be blank or one of D, L, O, R and U, and the monument code must be non-blank. An
        ' IsValidMonCode failure is reported only when the category is non-blank, so a blank
        ' category never produces the combination error.
        Select Case CCode
            Case "N", "X", "Y"
                If strR <> vbNullString Then
                    PrintLine(F2, "--(Error) Monument category code [" & strR & "] must be blank For condition code [" & CCode & "].")
                    PrntSSNErr(F2)
                End If
            Case "G", "O", "P", "S"
                Select Case strR
                    Case vbNullString
                    Case "D", "L", "O", "R", "U"
                    Case Else
                        PrintLine(F2, "--(Error) Monument category code [" & strR & "] Is invalid.")
                        PrntSSNErr(F2)
                End Select

                '(237-238) monument code
                If MCode = vbNullString Then
                    PrintLine(F2, "--(Error) Monument code cannot be blank For condition code [" & CCode & "].")
                    PrntSSNErr(F2)
                ElseIf IsValidMonCode(strR, MCode) = False Then
                    If strR <> vbNullString Then
                        PrintLine(F2, "--(Error) Monument code [" & MCode & "] Is invalid For condition code [" & CCode & "]")
                        PrintLine(F2, TAB(11), "And monument category code [" & strR & "]")
                        PrntSSNErr(F2)
                    End If
                End If

                ' For monument code "I" outside settings "02" and "50", a year after 1980 warns.
                ' Val of the first four characters of the setting date at position 468 gives the
                ' year number, and strA is tested the same way. Condition codes N, X and Y never
                ' reach this test.
                If MCode = "I" And Scode <> "02" And Scode <> "50" Then
                    'not offset bms, tbm, or hub
                    If Val(Mid$(DRec, 468, 4)) > 1980 Or Val(strA) > 1980 Then
                        PrintLine(F2, "--(WARNING) Most rod marks are now encased by a flange (logo cap).")
                        PrintLine(F2, TAB(11), "If so, use type 'F' (Flange-encased rod).")
                        PrntSSNWarn(F2)
                    End If
                End If
        End Select

        '(239-240) setting code
        '(241-272) specific setting text
        If Scode = vbNullString Then
            ' A blank setting code at positions 239-240 is an error only for G, O, P and S with a
            ' non-numeric monument code. N, X, Y, a blank condition code and landmarks all pass
            ' silently.
            Select Case CCode
                Case "N", "X", "Y" 'no need to check scode if N, X, or Y
                Case "G", "O", "P", "S"
                    If IsNumeric(MCode) = False Then
                        PrintLine(F2, "--(ERROR) Setting (class) code cannot be blank for condition code [" & CCode & "]")
                        PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                        PrntSSNErr(F2)
                    End If
            End Select
        Else
            ' A non-blank setting code on a landmark is an error for any condition code. Otherwise
            ' IsValidSetting decides. Only a code that passes IsValidSetting can reach the "30"
            ' test, so "30" is reported as no longer used rather than as invalid.
            If IsNumeric(MCode) = True Then 'landmark
                PrintLine(F2, "--(ERROR) Setting (class) code [" & Scode & "] must be blank for")
                PrintLine(F2, TAB(11), "condition code [" & CCode & "] and monument code [" & MCode & "].")
                PrntSSNErr(F2)
            Else
                If IsValidSetting(MCode, Scode) = False Then
                    PrintLine(F2, "--(ERROR) Setting (class) code [" & Scode & "] is invalid for condition code [" & CCode & "]")
                    PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                    PrntSSNErr(F2)
                ElseIf Scode = "30" Then
                    PrintLine(F2, "--(ERROR) Setting (class) code [" & Scode & "] no longer used.")
                    PrntSSNErr(F2)
                End If
            End If
        End If
        ' Setting text at positions 241-272 is judged by the setting code. strBadText and
        ' blnBadText are reset here and are given values only through FindBadCharText. Both are
        ' reported after the Select, whichever branch screened the text.
        strR = Trim$(Mid$(DRec, 241, 32))
        blnBadText = False
        strBadText = ""
        ' Landmarks must leave the text blank, and for them the setting code is not consulted at
        ' all.
        If IsNumeric(MCode) = True Then  'landmark
            If strR <> vbNullString Then
                PrintLine(F2, "--(ERROR) Specific setting text must be blank for landmarks.")
                PrntSSNErr(F2)
            End If
        Else
            Select Case Scode
                ' In the first group, text is optional but screened. In the second group it must
                ' be blank. For "30" through "41" it is required and screened. Setting codes in
                ' none of the groups, including blank, leave the text unchecked. For example,
                ' Scode "38" with text containing BRIDGE passes, while Scode "31" with the same
                ' text warns.
                Case "00", "02", "04", "45", "55", "65"
                    If strR <> vbNullString Then
                        FindBadCharText(strR, strBadText, blnBadText)
                    End If
                Case "07", "09", "15" To "17", "21", "46" To "50", "56" To "60", "66", "80"
                    If strR <> vbNullString Then
                        PrintLine(F2, "--(ERROR) Specific setting text must be blank for condition code [" & CCode & "],")
                        PrintLine(F2, TAB(11), "monument code [" & MCode & "], and setting code [" & Scode & "].")
                        PrntSSNErr(F2)
                    End If
                Case "30" To "41" ':special navigational aid and bridge.
                    If strR = vbNullString Then
                        PrintLine(F2, "--(ERROR) Specific setting text cannot be blank for condition code [" & CCode & "],")
                        PrintLine(F2, TAB(11), "monument code [" & MCode & "], and setting code [" & Scode & "].")
                        PrntSSNErr(F2)
                    Else
                        ' Only the bridge settings "36" and "38" skip the warning. The text is
                        ' still screened afterwards in either case.
                        If InStr(strR, "BRIDGE") > 0 Then
                            If Scode = "36" Or Scode = "38" Then
                            Else
                                PrintLine(F2, "--(WARNING) Spec setting text indicates a bridge setting (36 or 38).")
                                PrntSSNWarn(F2)
                            End If
                        End If
                        FindBadCharText(strR, strBadText, blnBadText)
                    End If
            End Select
        End If

        ' Neither value is set on the landmark path or for unlisted setting codes, so these two
        ' reports fire only after FindBadCharText has run on this record's text.
        If blnBadText = True Then
            PrintLine(F2, "--(ERROR) Specific setting [" & strR & "] contains double embedded spaces.")
            PrntSSNErr(F2)
        End If
        If strBadText <> "" Then
            PrintLine(F2, "--(ERROR) Specific setting text contains invalid character(s) [" & strBadText & "].")
            PrntSSNErr(F2)
        End If

        '(273) stability code
        '(274) magnetic property code
        strR = Trim$(Mid$(DRec, 273, 1))
        strM = Trim$(Mid$(DRec, 274, 1))
        ' Vertical stability is at position 273 and magnetic property at 274. The landmark ranges
        ' here start at "00", so unlike the stamping list, a single-digit code such as "3" matches
        ' none of them and falls through to Case Else.
        Select Case MCode
            Case "00" To "05", _
            "11" To "18", "21" To "28", _
            "41" To "45", "51" To "58", _
            "61" To "75", "81" To "95"
                If strR <> vbNullString Then
                    PrintLine(F2, "--(ERROR) Vertical stability code [" & strR & "] must be blank for condition code [" & CCode & "]")
                    PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                    PrntSSNErr(F2)
                End If
                If strM <> vbNullString Then
                    PrintLine(F2, "--(ERROR) Magnetic property code [" & strM & "] must be blank for condition code [" & CCode & "]")
                    PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                    PrntSSNErr(F2)
                End If
            ' For monument codes "F" and "I", both codes are required only for condition "S". When
            ' a value is present, stability must be A through D and magnetic must be one of the
            ' listed letters, for any condition code.
            Case "F", "I"
                If strR = vbNullString Then
                    If CCode = "S" Then
                        PrintLine(F2, "--(ERROR) Vertical stability code cannot be blank for condition code [S]")
                        PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                        PrntSSNErr(F2)
                    End If
                ElseIf strR <> vbNullString Then
                    Select Case strR
                        Case "A", "B", "C", "D"
                        Case Else
                            PrintLine(F2, "--(ERROR) Vertical stability code [" & strR & "] is invalid for condition code [" & CCode & "]")
                            PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                            PrntSSNErr(F2)
                    End Select
                End If
                If strM = vbNullString Then
                    If CCode = "S" Then
                        PrintLine(F2, "--(ERROR) Magnetic property code cannot be blank for condition code [S]")
                        PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                        PrntSSNErr(F2)
                    End If
                ElseIf strM <> vbNullString Then
                    Select Case strM
                        Case "A", "B", "H", "I", "M", "N", "O", "P", "R", "S", "T"
                        Case Else
                            PrintLine(F2, "--(ERROR) Magnetic property code [" & strM & "] is invalid for condition code [" & CCode & "]")
                            PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                            PrntSSNErr(F2)
                    End Select
                End If
            ' This branch covers all other monument codes, including blank. Stability is skipped
            ' entirely when the report type is "X". Otherwise a value other than blank or A
            ' through D is an error, and for conditions other than "N" the numeric setting code
            ' picks the usual stability and warns on a mismatch.
            Case Else
                If RptType <> "X" Then
                    'stability code, class 1 and 2
                    'A = very stable
                    'B = stable
                    'C = reasonably stable
                    'D = possibly unstable
                    Select Case strR
                        Case "", "A", "B", "C", "D"
                            If CCode <> "N" Then
                                ' Val of the setting code picks the group. A blank setting code
                                ' gives 0 and lands in the D group, so a blank setting with
                                ' stability "A" warns that D is usual. Codes in no group, such as
                                ' 6, 25 or 60, raise nothing, and a blank stability also warns for
                                ' every listed group.
                                Select Case Val(Scode)
                                    Case 40, 41, 66 To 78, 93 To 96, 99
                                        If strR <> "A" Then
                                            PrintLine(F2, "--(WARNING) Setting code [" & Scode & "] is usually A stability.")
                                            PrntSSNWarn(F2)
                                        End If
                                    Case 36 To 39, 46 To 54, 65
                                        If strR <> "B" Then
                                            PrintLine(F2, "--(WARNING) Setting code [" & Scode & "] is usually B stability.")
                                            PrntSSNWarn(F2)
                                        End If
                                    Case 7, 8, 11, 14, 20, 24, 32, 34, 35, 45, 80 To 92, 97, 98
                                        If strR <> "C" Then
                                            ' In the C group, stability "B" is accepted without a
                                            ' warning only when the locale code at positions
                                            ' 206-207 equals "MI". Any other locale with "B" gets
                                            ' the warning.
                                            If strR = "B" And strRC = "MI" Then
                                            Else
                                                PrintLine(F2, "--(WARNING) Setting code [" & Scode & "] is usually C stability.")
                                                PrntSSNWarn(F2)
                                            End If
                                        End If
                                    Case 0 To 5, 9, 10, 12, 13, 15, 16, 17 To 19, 21 To 23, 30, 31, 33
                                        If strR <> "D" Then
                                            PrintLine(F2, "--(WARNING) Setting code [" & Scode & "] is usually D stability.")
                                            PrntSSNWarn(F2)
                                        End If
                                End Select
                            End If
                        Case Else
                            PrintLine(F2, "--(ERROR) Vertical stability code [" & strR & "] is invalid for condition code [" & CCode & "]")
                            PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                            PrntSSNErr(F2)
                    End Select
                End If
                'magnetic property code 1 and 2
                'A = rock out croper, quartzite, etc (bedrock)
                'B = bottle dump (presumably stainless steel)
                'H = high manganese steel discs
                'I = low magnetic material (brass, bronze, copper, various alloys)
                Select Case strM
                    ' The accepted magnetic letters match the F/I branch, plus blank. Blank is
                    ' allowed here for every condition code, including "S". Any other letter, such
                    ' as "Z", is an error.
                    Case "", "A", "B", "H", "I", "M", "N", "O", "P", "R", "S", "T"
                        'ok
                    Case Else
                        'magnetic property code class 3
                        'M = probably pipe
                        'N = no nail marking (presumable magnetic)
                        'O = low magnetic material (brass, bronze, copper, various alloys)
                        'P = probably pipe or high manganese used
                        'Q = low magnetic material welded (taped) to column marker
                        'R = Possible high manganese steel
                        'S = iron, magnetic material - iron or steel shaft
                        'T = iron or steel disk
                        PrintLine(F2, "--(ERROR) Magnetic property code [" & strM & "] is invalid for condition code [" & CCode & "]")
                        PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                        PrntSSNErr(F2)
                End Select
        End Select

        '(276-279) FPR distance
        '(280-281) FPR distance unit
        strM = Trim$(Mid$(DRec, 276, 4))
        strR = Trim$(Mid$(DRec, 280, 2))
        ' The FPR code is at position 275, the distance at 276-279 and the unit at 280-281. With
        ' no FPR code, distance and unit must be blank. For G, O, P and S with the listed monument
        ' and setting codes, a warning asks for FPR data. As string ranges, "A" To "DZ" covers A,
        ' B, C and codes starting with those letters or with D up to "DZ".
        If strStbC = vbNullString Then
            If strM <> vbNullString Then
                PrintLine(F2, "--(ERROR) FPR distance [" & strM & "] must be blank when FPR code is blank.")
                PrntSSNErr(F2)
            End If
            If strR <> vbNullString Then
                PrintLine(F2, "--(ERROR) FPR distance units [" & strR & "] must be blank when FPR code is blank.")
                PrntSSNErr(F2)
            End If
            Select Case CCode
                Case "G", "O", "P", "S"
                    Select Case MCode
                        Case "A" To "DZ", "F", "H" To "I", "L" To "U", "W", "X", "Z"
                            Select Case Scode
                                Case "07", "09", "16" To "17", "45" To "50", "55" To "60"
                                    PrintLine(F2, "--(WARNING) Enter FPR code and data if they are available.")
                                    PrntSSNWarn(F2)
                            End Select
                    End Select
            End Select
        Else
            ' A non-blank FPR code is an error for N, X and Y, along with any distance or unit.
            ' For G, O, P and S the monument code decides: the first list forbids FPR data, and
            ' the second accepts "F" with no distance, or "P" and "R" with a distance and unit. A
            ' blank monument code, or one in neither list, skips these checks.
            Select Case CCode
                Case "N", "X", "Y"
                    PrintLine(F2, "--(ERROR) FPR code [" & strStbC & "] must be blank for condition code [" & CCode & "]")
                    PrntSSNErr(F2)
                    If strM <> vbNullString Then
                        PrintLine(F2, "--(ERROR) FPR distance [" & strM & "] must be blank for condition code [" & CCode & "].")
                        PrntSSNErr(F2)
                    End If
                    If strR <> vbNullString Then
                        PrintLine(F2, "--(ERROR) FPR distance units [" & strR & "] must be blank for condition code [" & CCode & "].")
                        PrntSSNErr(F2)
                    End If
                Case "G", "O", "P", "S"
                    Select Case MCode
                        Case "E", "G", "J", "K", "Y"
                            PrintLine(F2, "--(ERROR) FPR code [" & strStbC & "] must be blank for condition code [" & CCode & "],")
                            PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                            PrntSSNErr(F2)
                            If strM <> vbNullString Then
                                PrintLine(F2, "--(ERROR) FPR distance [" & strM & "] must be blank for condition code [" & CCode & "],")
                                PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                                PrntSSNErr(F2)
                            End If
                            If strR <> vbNullString Then
                                PrintLine(F2, "--(ERROR) FPR distance units [" & strR & "] must be blank for condition code [" & CCode & "],")
                                PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                                PrntSSNErr(F2)
                            End If
                        Case "A" To "C", "DA" To "DZ", "F", "H" To "I", "L" To "U", "W", "X", "Z"
                            Select Case strStbC
                                Case "F"
                                    If strM <> vbNullString Then
                                        PrintLine(F2, "--(ERROR) PR distance [" & strM & "] must be blank for FPR code [F]")
                                        PrntSSNErr(F2)
                                    End If
                                    If strR <> vbNullString Then
                                        PrintLine(F2, "--(ERROR) PR distance units [" & strR & "] must be blank for FPR code [F]")
                                        PrntSSNErr(F2)
                                    End If
                                Case "P", "R"
                                    ' A blank distance and a blank unit are reported separately,
                                    ' so both can appear for one record. The range tests below run
                                    ' only when a recognised unit is present.
                                    If strM = vbNullString Then
                                        PrintLine(F2, "--(ERROR) PR distance cannot be blank when FPR code is [" & strStbC & "].")
                                        PrintLine(F2, TAB(11), "If distance is unknown, put in 1 CM.")
                                        PrntSSNErr(F2)
                                    End If
                                    If strR = vbNullString Then
                                        PrintLine(F2, "--(ERROR) PR distance units cannot be blank when FPR code is [" & strStbC & "].")
                                        PrntSSNErr(F2)
                                    ElseIf strR = "CM" Then
                                        ' For CM, Val must be above 0 and at most 999, so "0" and
                                        ' "1000" fail and "1" passes. Val stops at the first
                                        ' non-numeric character, so "12X" is read as 12.
                                        If Val(strM) <= 0 Or Val(strM) > 999 Then
                                            PrintLine(F2, "--(ERROR) PR distance [" & strM & "] out of range.  Must be > 0 CM and <= to 999 CM.")
                                            PrntSSNErr(F2)
                                        End If
                                    ElseIf strR = "IN" Then
                                        ' Inches are converted with 2.54 and held to the same 999
                                        ' ceiling. 393 IN gives 998.22 and passes, while 394 IN
                                        ' gives 1000.76 and fails.
                                        If Val(strM) * 2.54 < 0 Or Val(strM) * 2.54 > 999 Then
                                            PrintLine(F2, "--(ERROR) PR distance [" & strM & "] out of range.  Must be > 0 IN and <= to 393 IN.")
                                            PrntSSNErr(F2)
                                        End If
                                    Else
                                        ' Only "CM" and "IN" are recognised units, so a unit such
                                        ' as "MM" is reported here.
                                        PrintLine(F2, "--(ERROR) PR distance unit [" & strR & "] is invalid.")
                                        PrntSSNErr(F2)
                                    End If
                                ' Any FPR letter other than F, P or R reaches this branch, but
                                ' only for monument codes in the second list.
                                Case Else
                                    PrintLine(F2, "--(ERROR) FPR code [" & strStbC & "] is invalid.")
                                    PrntSSNErr(F2)
                            End Select
                    End Select
            End Select
        End If
        '(282-285) rod/pipe depth
        '(286-287) rod/pipe depth unit
        '(288-291) sleeve depth
        '(292-293) sleeve depth unit
        strR = Trim$(Mid$(DRec, 282, 4))
        ' The depth fields reuse strR and strM, and strStamp now holds the sleeve depth unit. The
        ' stamping text read at the start of the routine is no longer available after this point.
        strM = Trim$(Mid$(DRec, 288, 4))
        strD = Trim$(Mid$(DRec, 286, 2)) 'rod/pipe depth unit code
        strStamp = Trim$(Mid$(DRec, 292, 2)) 'sleeve depth unit code
        ' Depth rules depend on the condition code. N, X and Y forbid both depth values, and their
        ' units are left to the pairing checks after this Select. G, O and P mostly warn about
        ' missing data, while S turns missing depths into errors. Settings "15"-"17" expect depths
        ' under 10 FT, while "45"-"50" and "55"-"60" expect at least 10 FT, and "55"-"60" also
        ' expect a sleeve depth.
        Select Case CCode
            Case "N", "X", "Y"
                If strR <> vbNullString Then
                    PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & "] must be blank for condition code [" & CCode & "]")
                    PrntSSNErr(F2)
                End If
                If strM <> vbNullString Then
                    PrintLine(F2, "--(ERROR) Sleeve depth [" & strM & "] must be blank for condition code [" & CCode & "].")
                    PrntSSNErr(F2)
                End If
            Case "G", "O", "P"
                Select Case MCode
                    Case "E", "G", "J", "K", "V", "Y"
                        If strR <> vbNullString Or strD <> vbNullString Then
                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & "] and rod/pipe depth units [" & strD & "]")
                            PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], and monument code [" & MCode & "].")
                            PrntSSNErr(F2)
                        End If
                        If strM <> vbNullString Or strStamp <> vbNullString Then
                            PrintLine(F2, "--(ERROR) Sleeve depth [" & strM & "] and sleeve depth units [" & strStamp & "]")
                            PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], and monument code [" & MCode & "].")
                            PrntSSNErr(F2)
                        End If
                    ' For this monument list, the setting code chooses among the range branches.
                    ' The first monument list, by contrast, forbids all depth data.
                    Case "A", "B", "C", "DA" To "DZ", "F", "H", "I", "L" To "U", "W", "X", "Z"
                        Select Case Scode
                            Case "15" To "17"
                                ' For G, O and P, a record with a PID must leave the depth blank.
                                ' Without a PID, a blank depth only warns, and a filled depth
                                ' requires an FPR code and is range-checked.
                                If strR = vbNullString Then
                                    If strPID = vbNullString Then
                                        PrintLine(F2, "--(WARNING) Rod/pipe depth is blank for condition code [" & CCode & "], monument")
                                        PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "], and PID [" & strPID & "].")
                                        PrntSSNWarn(F2)
                                    End If
                                Else
                                    If strPID <> vbNullString Then
                                        PrintLine(F2, "--(ERROR) Rod/pipe depth must be blank for condition code [" & CCode & "], monument")
                                        PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "], and PID [" & strPID & "].")
                                        PrntSSNErr(F2)
                                    Else
                                        If strStbC = vbNullString Then
                                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & "] must be blank for condition code [" & CCode & "],")
                                            PrintLine(F2, TAB(11), "monument code [" & MCode & "], setting code [" & Scode & "], and FPR code [" & strStbC & "]")
                                            PrintLine(F2, TAB(11), "--OR-- FPR code, rod/pipe depth, and rod/pipe depth units must be filled-in.")
                                            PrntSSNErr(F2)
                                        End If
                                        ' FT depths over 10 are too deep for these setting codes.
                                        ' Any other unit is compared with 3.048, which is 10 feet
                                        ' in metres. For example, "12" FT and "3.5" M both fail,
                                        ' and "9.5" FT passes.
                                        If strD = "FT" Then
                                            If Val(strR) > 10 Then
                                                PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a deep setting.")
                                                PrntSSNErr(F2)
                                            End If
                                        Else
                                            If Val(strR) > 3.048 Then
                                                PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a deep setting.")
                                                PrntSSNErr(F2)
                                            End If
                                        End If
                                    End If
                                End If
                            ' Settings 45-50 follow the same PID logic as 15-17, but the depth
                            ' bounds are reversed.
                            Case "45" To "50"
                                If strR = vbNullString Then
                                    If strPID = vbNullString Then
                                        PrintLine(F2, "--(WARNING) Rod/pipe depth is blank for condition code [" & CCode & "], monument")
                                        PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "], and PID [" & strPID & "].")
                                        PrntSSNWarn(F2)
                                    End If
                                Else
                                    If strPID <> vbNullString Then
                                        PrintLine(F2, "--(ERROR) Rod/pipe depth must be blank for condition code [" & CCode & "], monument")
                                        PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "], and PID [" & strPID & "].")
                                        PrntSSNErr(F2)
                                    Else
                                        If strStbC = vbNullString Then
                                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & "] must be blank for condition code [" & CCode & "],")
                                            PrintLine(F2, TAB(11), "monument code [" & MCode & "], setting code [" & Scode & "], and FPR code [" & strStbC & "]")
                                            PrintLine(F2, TAB(11), "--OR-- FPR code, rod/pipe depth, and rod/pipe depth units must be filled-in.")
                                            PrntSSNErr(F2)
                                        End If
                                        ' The depth must be at least 10 and at most 3277 in FT, or
                                        ' at least 3.04 and at most 999 in any other unit. For
                                        ' example, "8" FT is too shallow, "20" FT passes and
                                        ' "4000" FT is out of range.
                                        If strD = "FT" Then
                                            If Val(strR) < 10 Then
                                                PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
                                                PrntSSNErr(F2)
                                            ElseIf Val(strR) > 3277 Then
                                                PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & strD & "] is out of range.")
                                                PrntSSNErr(F2)
                                            End If
                                        Else
                                            If Val(strR) < 3.04 Then
                                                PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
                                                PrntSSNErr(F2)
                                            ElseIf Val(strR) > 999 Then
                                                PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & strD & "] is out of range.")
                                                PrntSSNErr(F2)
                                            End If
                                        End If
                                    End If
                                End If
                            ' Settings 55-60 apply the same depth bounds as 45-50 and add a sleeve
                            ' depth check after them.
                            Case "55" To "60"
                                If strR = vbNullString Then
                                    If strPID = vbNullString Then
                                        PrintLine(F2, "--(WARNING) Rod/pipe depth is blank for condition code [" & CCode & "], monument")
                                        PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "], and PID [" & strPID & "].")
                                        PrntSSNWarn(F2)
                                    End If
                                Else
                                    If strPID <> vbNullString Then
                                        PrintLine(F2, "--(ERROR) Rod/pipe depth must be blank for condition code [" & CCode & "], monument")
                                        PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "], and PID [" & strPID & "].")
                                        PrntSSNErr(F2)
                                    Else
                                        If strStbC = vbNullString Then
                                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & "] must be blank for condition code [" & CCode & "],")
                                            PrintLine(F2, TAB(11), "monument code [" & MCode & "], setting code [" & Scode & "], and FPR code [" & strStbC & "]")
                                            PrintLine(F2, TAB(11), "--OR-- FPR code, rod/pipe depth, and rod/pipe depth units must be filled-in.")
                                            PrntSSNErr(F2)
                                        End If
                                    ' These unit tests belong to the Else of the PID test above,
                                    ' so they run only when no PID is present, as in the other two
                                    ' branches.
                                    If strD = "FT" Then
                                        If Val(strR) < 10 Then
                                            PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
                                            PrntSSNErr(F2)
                                        ElseIf Val(strR) > 3277 Then
                                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & strD & "] is out of range.")
                                            PrntSSNErr(F2)
                                        End If
                                    Else
                                        If Val(strR) < 3.04 Then
                                            PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
                                            PrntSSNErr(F2)
                                        ElseIf Val(strR) > 999 Then
                                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & strD & "] is out of range.")
                                            PrntSSNErr(F2)
                                        End If
                                    End If
                                    End If
                                End If
                                ' Only settings 55-60 look at the sleeve depth. A blank sleeve
                                ' depth warns when no PID is present, and a filled one is not
                                ' range-checked.
                                If strM = vbNullString Then
                                    If strPID = vbNullString Then
                                        PrintLine(F2, "--(WARNING) Sleeve depth is blank for condition code [" & CCode & "], monument code [" & MCode & "],")
                                        PrintLine(F2, TAB(11), "setting code [" & Scode & "], and PID [" & strPID & "].")
                                        PrntSSNWarn(F2)
                                    End If
                                End If
                            Case Else
                                ' For any other setting code, including blank, both depths and
                                ' both units must be blank.
                                If strR <> vbNullString Or strD <> vbNullString Then
                                    PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & "] and rod/pipe depth units [" & strD & "]")
                                    PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], monument Code [" & MCode & "],")
                                    PrintLine(F2, TAB(11), "and setting code [" & Scode & "].")
                                    PrntSSNErr(F2)
                                End If
                                If strM <> vbNullString Or strStamp <> vbNullString Then
                                    PrintLine(F2, "--(ERROR) Sleeve depth [" & strM & "] and sleeve depth units [" & strStamp & "]")
                                    PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], monument Code [" & MCode & "],")
                                    PrintLine(F2, TAB(11), "and setting code [" & Scode & "].")
                                    PrntSSNErr(F2)
                                End If
                        End Select
                End Select
            ' Condition "S" uses the same monument lists. Missing depths are errors whatever the
            ' PID, and a filled depth always requires an FPR code.
            Case "S"
                Select Case MCode
                    Case "E", "G", "J", "K", "V", "Y"
                        If strR <> vbNullString Or strD <> vbNullString Then
                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & "] and rod/pipe depth units [" & strD & "]")
                            PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], and monument code [" & MCode & "].")
                            PrntSSNErr(F2)
                        End If
                        If strM <> vbNullString Or strStamp <> vbNullString Then
                            PrintLine(F2, "--(ERROR) Sleeve depth [" & strM & "] and sleeve depth units [" & strStamp & "]")
                            PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], and monument code [" & MCode & "].")
                            PrntSSNErr(F2)
                        End If
                    Case "A", "B", "C", "DA" To "DZ", "F", "H", "I", "L" To "U", "W", "X", "Z"
                        Select Case Scode
                            Case "15" To "17"
                                If strR = vbNullString Then
                                    PrintLine(F2, "--(ERROR) Rod/pipe depth cannot be blank for condition code [S], monument")
                                    PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
                                    PrntSSNErr(F2)
                                Else
                                    If strStbC = vbNullString Then
                                        PrintLine(F2, "--(ERROR) FPR code cannot be blank for condition code [S], monument")
                                        PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
                                        PrntSSNErr(F2)
                                    End If
                                    ' For "S" with settings 15-17, an FT depth of 10 or more is
                                    ' too deep, and one below 0.328083333333333 is out of range.
                                    ' For other units, 3.04 or more is too deep and below 0.1 is
                                    ' out of range. For example, "0.2" FT is out of range and "5"
                                    ' FT passes.
                                    If strD = "FT" Then
                                        If Val(strR) >= 10 Then
                                            PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a deep setting.")
                                            PrntSSNErr(F2)
                                        ElseIf Val(strR) < 0.328083333333333 Then
                                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & strD & "] is out of range.")
                                            PrntSSNErr(F2)
                                        End If
                                    Else
                                        If Val(strR) >= 3.04 Then
                                            PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a deep setting.")
                                            PrntSSNErr(F2)
                                        ElseIf Val(strR) < 0.1 Then
                                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & strD & "] is out of range.")
                                            PrntSSNErr(F2)
                                        End If
                                    End If
                                End If
                            Case "45" To "50"
                                If strR = vbNullString Then
                                    PrintLine(F2, "--(ERROR) Rod/pipe depth cannot be blank for condition code [S], monument")
                                    PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
                                    PrntSSNErr(F2)
                                Else
                                    If strStbC = vbNullString Then
                                        PrintLine(F2, "--(ERROR) FPR code cannot be blank for condition code [S], monument")
                                        PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
                                        PrntSSNErr(F2)
                                    End If
                                    If strD = "FT" Then
                                        If Val(strR) < 10 Then
                                            PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
                                            PrntSSNErr(F2)
                                        ElseIf Val(strR) > 3277 Then
                                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & strD & "] is out of range.")
                                            PrntSSNErr(F2)
                                        End If
                                    Else
                                        If Val(strR) < 3.04 Then
                                            PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
                                            PrntSSNErr(F2)
                                        ElseIf Val(strR) > 999 Then
                                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & strD & "] is out of range.")
                                            PrntSSNErr(F2)
                                        End If
                                    End If
                                End If
                            Case "55" To "60"
                                If strR = vbNullString Then
                                    PrintLine(F2, "--(ERROR) Rod/pipe depth cannot be blank for condition code [S], monument")
                                    PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
                                    PrntSSNErr(F2)
                                Else
                                    If strStbC = vbNullString Then
                                        PrintLine(F2, "--(ERROR) FPR code cannot be blank for condition code [S], monument")
                                        PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
                                        PrntSSNErr(F2)
                                    End If
                                    If strD = "FT" Then
                                        If Val(strR) < 10 Then
                                            PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
                                            PrntSSNErr(F2)
                                        ElseIf Val(strR) > 3277 Then
                                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & strD & "] is out of range.")
                                            PrntSSNErr(F2)
                                        End If
                                    Else
                                        If Val(strR) < 3.04 Then
                                            PrintLine(F2, "--(ERROR) Invalid setting code [" & Scode & "] for a shallow setting.")
                                            PrntSSNErr(F2)
                                        ElseIf Val(strR) > 999 Then
                                            PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & strD & "] is out of range.")
                                            PrntSSNErr(F2)
                                        End If
                                    End If
                                End If
                                ' For "S" with settings 55-60, a blank sleeve depth is an error
                                ' rather than the warning used for G, O and P.
                                If strM = vbNullString Then
                                    PrintLine(F2, "--(ERROR) Sleeve depth cannot be blank for condition code [S], monument")
                                    PrintLine(F2, TAB(11), "code [" & MCode & "], and setting code [" & Scode & "].")
                                    PrntSSNErr(F2)
                                End If
                            ' As for G, O and P, any other setting code, including blank, must
                            ' leave both depths and both units blank.
                            Case Else
                                If strR <> vbNullString Or strD <> vbNullString Then
                                    PrintLine(F2, "--(ERROR) Rod/pipe depth [" & strR & "] and rod/pipe depth units [" & strD & "]")
                                    PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], monument code [" & MCode & "],")
                                    PrintLine(F2, TAB(11), "and setting code [" & Scode & "].")
                                    PrntSSNErr(F2)
                                End If
                                If strM <> vbNullString Or strStamp <> vbNullString Then
                                    PrintLine(F2, "--(ERROR) Sleeve depth [" & strM & "] and sleeve depth units [" & strStamp & "]")
                                    PrintLine(F2, TAB(11), "must be blank for condition code [" & CCode & "], monument code [" & MCode & "],")
                                    PrintLine(F2, TAB(11), "and setting code [" & Scode & "].")
                                    PrntSSNErr(F2)
                                End If
                        End Select
                End Select
        End Select
        ' These pairing checks run for every condition code after the Select. A depth without a
        ' unit, or a unit without a depth, is reported even for N, X and Y, on top of any earlier
        ' message. They depend on strR, strD, strM and strStamp still holding the values read
        ' before the Select.
        If strR = vbNullString Then
            If strD <> vbNullString Then
                PrintLine(F2, "--(ERROR) Rod/pipe depth units [" & strD & "] must be blank when rod/pipe depth is blank.")
                PrntSSNErr(F2)
            End If
        Else
            If strD = vbNullString Then
                PrintLine(F2, "--(ERROR) Rod/pipe depth units cannot be blank when rod/pipe depth [" & strR & "] is non-blank.")
                PrntSSNErr(F2)
            End If
        End If
        ' Sleeve depth and sleeve unit are paired the same way: a value in either without the
        ' other is reported.
        If strM = vbNullString Then
            If strStamp <> vbNullString Then
                PrintLine(F2, "--(ERROR) Sleeve depth units [" & strStamp & "] must be blank when sleeve depth is blank.")
                PrntSSNErr(F2)
            End If
        Else
            If strStamp = vbNullString Then
                PrintLine(F2, "--(ERROR) Sleeve depth units cannot be blank when sleeve depth [" & strM & "] is non-blank.")
                PrntSSNErr(F2)
            End If
        End If

        '(294) org logo category code
        strR = Trim$(Mid$(DRec, 294, 1))
        ' The organization logo category at position 294 must be blank for N, X and Y. Otherwise
        ' it must be a single character from A through M by character code, so digits and
        ' lowercase letters fail.
        If strR <> vbNullString Then
            Select Case CCode
                Case "N", "X", "Y"
                    PrintLine(F2, "--(ERROR) Organization logo category code [" & strR & "] must be blank")
                    PrintLine(F2, TAB(11), "for condition code [" & CCode & "].")
                    PrntSSNErr(F2)
                Case Else
                    If Asc(strR) < Asc("A") Or Asc(strR) > Asc("M") Then
                        PrintLine(F2, "--(ERROR) Organization logo category code [" & strR & "] is invalid.")
                        PrntSSNErr(F2)
                    End If
            End Select
        End If

        '(295-300) org logo code
        '(301-380) org logo name / full agency definition
        strR = Trim$(Mid$(DRec, 295, 6))
        strM = Trim$(Mid$(DRec, 301, 80))
        ' The logo code at positions 295-300 and the logo name at 301-380 are both trimmed. A
        ' blank logo code only warns, and only for A, F, P and the D codes. A blank MCode, or one
        ' in none of the three lists below, passes with no logo check.
        If strR = vbNullString Then
            Select Case MCode
                Case "A", "F", "P", "DA" To "DZ"
                    PrintLine(F2, "--(WARNING) Organization logo code should not be blank for monument code [" & MCode & "].")
                    PrintLine(F2, TAB(11), "If the logo code is blank, place a note in the descriptive text")
                    PrintLine(F2, TAB(11), "stating that or include a photo of the disk.")
                    PrntSSNWarn(F2)
            End Select
        Else
            Select Case MCode
                ' Select Case takes the first match, so this list is tested before the landmark
                ' range below. "NEWAGY" needs a full name and is rejected when blnInHse is True.
                ' Four codes are refused outright. Any other code must pass ChkOrganCode and, if a
                ' name is given, match it through DoesONameMatchOCode.
                Case "A", "C", "F", "I", "P", "U", "V", "Z", "DA" To "DZ"
                    Select Case strR
                        Case "NEWAGY"
                            If blnInHse = True Then
                                PrintLine(F2, "--(ERROR) Organization logo code [NEWAGY] is invalid.")
                                PrntSSNErr(F2)
                            End If
                            If strM = vbNullString Then
                                PrintLine(F2, "--(ERROR) Organization logo full name/definition cannot be blank for organization logo code [NEWAGY].")
                                PrntSSNErr(F2)
                            Else
                                ' strM is trimmed, so the raw character at position 301 is read to
                                ' detect a leading blank.
                                If Mid$(DRec, 301, 1) = " " Then
                                    PrintLine(F2, "--(ERROR) The first character of agency full name/definition cannot be a blank.")
                                    PrntSSNErr(F2)
                                End If
                                FindBadCharOrganName(strM, strBadText)
                                If strBadText <> vbNullString Then
                                    PrintLine(F2, "--(ERROR) Invalid character(s) [" & strBadText & "] found in agency full name/definition.")
                                    PrntSSNErr(F2)
                                End If
                            End If
                        Case "GEOCAC"
                            PrintLine(F2, "--(ERROR) Organization logo code [" & strR & "] is invalid.")
                            PrntSSNErr(F2)
                        Case "USCG"
                            PrintLine(F2, "--(ERROR) Organization logo code [" & strR & "] is invalid.")
                            PrntSSNErr(F2)
                        Case "USPSQD"
                            PrintLine(F2, "--(ERROR) Organization logo code [" & strR & "] is invalid.")
                            PrntSSNErr(F2)
                        Case "USPS"
                            PrintLine(F2, "--(ERROR) Organization logo code [" & strR & "] is invalid.")
                            PrntSSNErr(F2)
                        Case Else
                            If ChkOrganCode(strR) = False Then
                                PrintLine(F2, "--(ERROR) Organization logo code [" & strR & "] is invalid for condition code [" & CCode & "]")
                                PrintLine(F2, TAB(11), "and monument code [" & MCode & "].")
                                PrntSSNErr(F2)
                            ElseIf strM <> vbNullString And DoesONameMatchOCode(strM, strR) = False Then
                                PrintLine(F2, "--(WARNING) Organization logo name [" & strM & "]")
                                PrintLine(F2, TAB(11), "does not match organization logo code [" & strR & "].")
                                PrntSSNWarn(F2)
                            End If
                    End Select
                    ' The setting date is parsed in its own section further down, so it is read
                    ' early here to give dtMon a value for the logo date tests. This happens only
                    ' when dtMon still holds the default Date and the text passes isValidDate, so
                    ' a value passed in by the caller is kept.
                    strTmp = Trim$(Mid$(DRec, 468, 8))
                    If dtMon = Nothing AndAlso strTmp <> vbNullString AndAlso isValidDate(strTmp) Then dtMon = CnvDt2(strTmp)
                    If Trim(strR) = "CGS" Then
                        If MCode = "DV" Then
                            PrintLine(F2, "--(WARNING) Organization logo [" & strR & "] is not used with disk type [DV].")
                            PrintLine(F2, TAB(11), "Check disk rubbing or photo to determine correct entry.")
                            PrntSSNWarn(F2)
                        ElseIf dtMon > DateAdd("yyyy", 4, dtEndOfValidity) Then '1/1/1974
                            PrintLine(F2, "--(WARNING) Organization logo [" & strR & "] not used after 1/1/1974.")
                            PrintLine(F2, TAB(11), "Check disk rubbing or photo to determine correct entry.")
                            PrntSSNWarn(F2)
                        End If
                    End If

                    If Trim(strR) = "NGS" Then
                        If MCode = "DB" Then
                            PrintLine(F2, "--(WARNING) Organization logo [" & strR & "] is not used with disk type [DB].")
                            PrintLine(F2, TAB(11), "Check disk rubbing or photo to determine correct entry.")
                            PrntSSNWarn(F2)
                        ElseIf dtMon <> Nothing AndAlso dtMon < #1/1/1970# Then
                            PrintLine(F2, "--(WARNING) Organization logo [" & strR & "] not used before 1/01/1970.")
                            PrintLine(F2, TAB(11), "Check disk rubbing or photo to determine correct entry.")
                            PrntSSNWarn(F2)
                        End If
                    End If
                    ' These two codes already received an invalid-code error in the Select above,
                    ' so such a record gets a second error line here.
                    If Trim(strR) = "USPS" Or Trim(strR) = "USPSQD" Then
                        PrintLine(F2, "--(Error) Organization logo code [" & strR & "] Not used On any mark.")
                        PrntSSNErr(F2)
                    End If
                    ' Both department codes are warnings only. They are reached after the code has
                    ' already passed or failed ChkOrganCode above.
                    If Trim(strR) = "DI" Then 'the department is entered below the agency logo (secondary organization listing)
                        PrintLine(F2, "--(WARNING) Use agency (USGS, USFS, USFWS, etc.) rather than department (DI).")
                        PrntSSNWarn(F2)
                    ElseIf Trim(strR) = "DOD" Then
                        PrintLine(F2, "--(WARNING) Use agency (USACE, DMA, USN, etc.) rather than department (DOD).")
                        PrntSSNWarn(F2)
                    End If
                ' Monument codes that do not carry a logo reject any logo code. Landmark codes in
                ' the string range "00" To "95", which also includes single digits such as "6",
                ' additionally reject a logo name.
                Case "B", "E", "G", "H", "J", "K", "L", "M", "N", "O", "Q", "R", "S", "T", "W", "X", "Y"
                    PrintLine(F2, "--(Error) Organization logo code [" & strR & "] Not allowed With monument code [" & MCode & "].")
                    PrntSSNErr(F2)
                Case "00" To "95"
                    PrintLine(F2, "--(Error) Organization logo code [" & strR & "] must be blank For landmarks.")
                    PrntSSNErr(F2)
                    If strM <> vbNullString Then
                        PrintLine(F2, "--(Error) Organization logo name [" & strM & "]")
                        PrintLine(F2, TAB(11), "must be blank For landmarks.")
                        PrntSSNErr(F2)
                    End If
            End Select
        End If

        '(381) setting organization category code
        strR = Trim$(Mid$(DRec, 381, 1))
        ' The setting organization category at position 381 is required only for "S". Otherwise it
        ' is optional, with the same A-M character test as the logo category.
        If strR = vbNullString Then
            If CCode = "S" Then
                PrintLine(F2, "--(Error) Setting/establishing organization category code cannot be blank For condition code [S].")
                PrntSSNErr(F2)
            End If
        Else
            If Asc(strR) < Asc("A") Or Asc(strR) > Asc("M") Then
                PrintLine(F2, "--(Error) Setting/establishing organization category code [" & strR & "] Is invalid.")
                PrntSSNErr(F2)
            End If
        End If

        '(382-387) setting organization code
        '(388-467) setting organization name / full agency definition
        'Within the NGS abbreviation code listing, we are to use 'NONE' for marks prior to adoption of the NGS agency and department codes.
        strR = Mid$(DRec, 382, 6)
        ' The code at positions 382-387 is kept untrimmed. The blank and "NONE" tests trim it, but
        ' the "NEWAGY" test and ChkOrganCode receive the padded six characters, for example "AB"
        ' followed by four spaces. "NONE" is rejected for any condition code.
        strM = Trim$(Mid$(DRec, 388, 80))
        If Trim(strR) = vbNullString Then
            If CCode = "S" Then
                PrintLine(F2, "--(Error) Setting/establishing organization code cannot be blank For condition code [S].")
                PrntSSNErr(F2)
            End If
        ElseIf Trim(strR) = "NONE" Then
            PrintLine(F2, "--(Error) Setting/establishing organization code [" & strR & "] Is invalid For condition code [" & CCode & "].")
            PrntSSNErr(F2)
        ElseIf strR = "NEWAGY" Then
            If blnInHse = True Then
                PrintLine(F2, "--(Error) Setting/establishing organization code [NEWAGY] Is invalid.")
                PrntSSNErr(F2)
            End If
            If strM = vbNullString Then
                PrintLine(F2, "--(Error) Setting/establishing organization full name/definition cannot be blank For organization code [NEWAGY].")
                PrntSSNErr(F2)
            Else
                ' strM is trimmed, so the raw character at position 388 shows whether the full
                ' name starts with a blank.
                If Mid$(DRec, 388, 1) = " " Then
                    PrintLine(F2, "--(Error) The first character Of setting/establishing agency full name/definition cannot be a blank.")
                    PrntSSNErr(F2)
                End If
                FindBadCharOrganName(strM, strBadText)
                If strBadText <> vbNullString Then
                    PrintLine(F2, "--(Error) Invalid character(s) [" & strBadText & "] found In setting/establishing agency full name/definition.")
                    PrntSSNErr(F2)
                End If
            End If
        ElseIf ChkOrganCode(strR) = False Then
            PrintLine(F2, "--(Error) Setting/establishing organization logo code [" & strR & "] Is invalid For condition code [" & CCode & "]")
            PrntSSNErr(F2)
        ElseIf strM <> vbNullString And DoesONameMatchOCode(strM, strR) = False Then
            PrintLine(F2, "--(WARNING) Setting/establishing organization name [" & strM & "]")
            PrintLine(F2, TAB(11), "does Not match setting/establishing organization code [" & strR & "].")
            PrntSSNWarn(F2)
        End If

        '(468-475) survey/establish date
        strR = Trim$(Mid$(DRec, 468, 8))
        If Trim(strR) = vbNullString Then
            If CCode = "S" Then
                PrintLine(F2, "--(Error) Setting Date cannot be blank For condition code [S].")
                PrntSSNErr(F2)
            End If
            ' A blank setting date sets dtMon to 1/1/1800 through CnvDt, so a later recovery date
            ' is compared against that value. This replaces any value set during the logo checks.
            dtMon = CnvDt("01/01/1800")
        Else
            ' A valid date becomes dtMon and is an error if it is later than the instant captured
            ' at the start. An invalid date leaves dtMon unchanged, holding either the caller's
            ' value or the one set in the logo section.
            If isValidDate(strR) Then
                dtMon = CnvDt2(strR)
                If dtMon > dtDate Then
                    PrintLine(F2, "--(Error) Setting Date [" & strR & "] Is invalid.")
                    PrntSSNErr(F2)
                End If
                ' The tidal test and the first-observation test both sit inside this test on strA.
                ' When strA is empty, neither runs, including the check for condition "S".
                If strA <> vbNullString Then
                    If Val(Left(strR, 4)) > 1976 Then
                        'a tidal water tag after 1976 is only for a water level gage - will use # for the sequence number if tbm,
                        If Mid$(DRec, 22, 5) = "TIDAL" Then
                            PrintLine(F2, "--(WARNING) Possible invalid designation [" & Trim(Mid$(DRec, 13, 50)) & "]")
                            PrintLine(F2, TAB(11), "Tidal stations Set after 1976 are designated In the format '### #### X'")
                            PrintLine(F2, TAB(11), "where '### ####' is the state and station number and 'X' is the letter.")
                            PrntSSNWarn(F2)
                        End If
                    End If
                    'condition code = S, but not more than one year prior to first observation
                    If CCode = "S" Then
                        ' DateDiff counts whole days from dtMon to dtFirstObs, which is not
                        ' assigned in this routine. A gap of 366 days warns, and a gap of 365 does
                        ' not.
                        If DateDiff(DateInterval.Day, dtMon, dtFirstObs) > 365 Then
                            PrintLine(F2, "--(WARNING) Setting date [" & strR & "] is more than one year before first observation.")
                            PrintLine(F2, TAB(11), "This should probably be a recovery description.")
                            PrntSSNWarn(F2)
                        End If
                    End If
                End If
            Else
                PrintLine(F2, "--(ERROR) Setting date [" & strR & "] is invalid.")
                PrntSSNErr(F2)
            End If
        End If
        '(476) recovering/reporting organization category code
        '(477-482) recovering/reporting organization code
        '(483-562) recovering/reporting organization name / full agency definition
        strR = Trim$(Mid$(DRec, 476, 1))
        ' The recovering organization category at position 476 must be blank for "S". Otherwise it
        ' is optional and must pass the same A-M character test.
        If strR <> vbNullString Then
            If CCode = "S" Then
                PrintLine(F2, "--(ERROR) Recovery/reporting organization category code [" & strR & "]")
                PrintLine(F2, TAB(11), "must be blank for condition code [S].")
                PrntSSNErr(F2)
            ElseIf Asc(strR) < Asc("A") Or Asc(strR) > Asc("M") Then
                PrintLine(F2, "--(ERROR) Recovery/reporting organization category code [" & strR & "] is invalid.")
                PrntSSNErr(F2)
            End If
        End If
        ' The recovering code at positions 477-482 is required except for "S", where it must be
        ' blank. A non-blank code on an "S" record is reported and then still validated. It is
        ' kept untrimmed, in the same way as the setting organization code.
        strR = Mid$(DRec, 477, 6)
        strM = Trim$(Mid$(DRec, 483, 80))
        If Trim(strR) = vbNullString Then
            If CCode <> "S" Then
                PrintLine(F2, "--(ERROR) Recovering/reporting organization code cannot be blank.")
                PrntSSNErr(F2)
            End If
        Else
            If CCode = "S" Then
                PrintLine(F2, "--(ERROR) Recovering/reporting organization code must be blank for condition code [S].")
                PrntSSNErr(F2)
            End If
            If Trim(strR) = "NONE" Then
                PrintLine(F2, "--(ERROR) Recovering/reporting organization code [" & strR & "] is invalid.")
                PrntSSNErr(F2)
            ElseIf strR = "NEWAGY" Then
                If blnInHse = True Then
                    PrintLine(F2, "--(ERROR) Recovering/reporting organization code [NEWAGY] is invalid.")
                    PrntSSNErr(F2)
                End If
                If Trim(strM) = vbNullString Then
                    PrintLine(F2, "--(ERROR) Recovering/reporting organization full name/definition cannot be blank for organization code [NEWAGY].")
                    PrntSSNErr(F2)
                Else
                    If Mid$(DRec, 483, 1) = " " Then
                        PrintLine(F2, "--(ERROR) The first character of recovering/reporting agency full name/definition cannot be a blank.")
                        PrntSSNErr(F2)
                    End If
                    FindBadCharOrganName(strM, strBadText)
                    If strBadText <> vbNullString Then
                        PrintLine(F2, "--(ERROR) Invalid character(s) [" & strBadText & "] found in recovering/reporting agency full name/definition.")
                        PrntSSNErr(F2)
                    End If
                End If
            ElseIf ChkOrganCode(strR) = False Then
                PrintLine(F2, "--(ERROR) Recovering/reporting organization logo code [" & strR & "] is invalid.")
                PrntSSNErr(F2)
            ElseIf Trim(strM) <> vbNullString And DoesONameMatchOCode(strM, strR) = False Then
                PrintLine(F2, "--(WARNING) Recovering/reporting organization name [" & strM & "]")
                PrintLine(F2, TAB(11), "does not match recovering/reporting organization code [" & strR & "].")
                PrntSSNWarn(F2)
            ElseIf Trim(strR) = "CGS" Then
                dtR = CnvDt2(Trim$(Mid$(DRec, 566, 8)))
                If dtR > CDate("01/01/1971") Then
                    PrintLine(F2, "--(ERROR) Recovering agency code [" & strR & "] is invalid for date [" & Mid$(DRec, 566, 8) & "]")
                    PrntSSNErr(F2)
                End If
            End If
        End If
        '(563-565) initials of cop that made the recovery
        strR = Mid$(DRec, 563, 3)
        ' COP initials at positions 563-565 are required except for "S". The first character must
        ' not be a space, the first two must be alphabetic, and the third must be a space or
        ' alphabetic. "XXX" is rejected. For example, "AB " and "ABC" pass, "A1C" fails the first
        ' character test and "AB1" fails the third.
        If Trim$(strR) = vbNullString Then
            If CCode <> "S" Then
                PrintLine(F2, "--(ERROR) Recovery COP initials cannot be blank.")
                PrntSSNErr(F2)
            End If
        Else
            If Left$(strR, 1) = " " Then
                PrintLine(F2, "--(ERROR) First character of COP initials cannot be a space.")
                PrntSSNErr(F2)
            ElseIf IsAlpha(Left$(strR, 1)) = False Or IsAlpha(Mid$(strR, 2, 1)) = False Then
                PrintLine(F2, "--(ERROR) Invalid character(s) found in COP initials [" & strR & "].")
                PrntSSNErr(F2)
            ElseIf Mid$(strR, 3, 1) <> " " And IsAlpha(Mid$(strR, 3, 1)) = False Then
                PrintLine(F2, "--(ERROR) Invalid character(s) found in COP initials [" & strR & "].")
                PrntSSNErr(F2)
            ElseIf strR = "XXX" Then
                PrintLine(F2, "--(ERROR) Invalid COP initials [" & strR & "].")
                PrntSSNErr(F2)
            End If
        End If
        '(566-573) date of recovery
        strR = Trim$(Mid$(DRec, 566, 8))
        ' The recovery date at positions 566-573 is required except for "S", where it must be
        ' blank. A valid date must not be after the captured instant or before dtMon. Because the
        ' setting-date section runs first, dtMon normally holds the parsed setting date or
        ' 1/1/1800 here.
        If Trim(strR) = vbNullString Then
            If CCode <> "S" Then
                PrintLine(F2, "--(ERROR) Recovery/report date cannot be blank for condition code [" & CCode & "].")
                PrntSSNErr(F2)
            End If
        Else
            If CCode = "S" Then
                PrintLine(F2, "--(ERROR) Recovery/report date must be blank for condition code [S].")
                PrntSSNErr(F2)
            ElseIf isValidDate(strR) = False Then
                PrintLine(F2, "--(ERROR) Invalid recovery/report date [" & strR & "].")
                PrntSSNErr(F2)
            Else
                dtR = CnvDt2(strR)
                If dtR > dtDate Then
                    PrintLine(F2, "--(ERROR) Invalid recovery/report date [" & strR & "].")
                    PrntSSNErr(F2)
                ElseIf dtR < dtMon Then
                    ' Format with "yyyyMMdd" prints dtMon in the same eight-digit layout as the
                    ' record fields.
                    PrintLine(F2, "--(ERROR) Invalid recovery date [" & strR & "] precedes setting date [" & Format(dtMon, "yyyyMMdd") & "].")
                    PrntSSNErr(F2)
                End If
            End If
        End If
        '(579) report type
        RptType = Mid$(DRec, 579, 1)
        ' RptType is read again and has the same value as at the start. The designation, alias and
        ' stability checks used it before it is validated here.
        Select Case RptType
            Case "N", "H", "U", "V", "X"
            Case Else
                PrintLine(F2, "--(ERROR) Report type [" & RptType & "] must be N, H, U, V or X.")
                PrntSSNErr(F2)
        End Select

        '(580) text status
        strTextStat = Mid$(DRec, 580, 1)
        '(581) description source
        strM = Mid$(DRec, 581, 1)
        ' The text status at position 580 and the description source at 581 are raw single
        ' characters, so a blank is " ". The allowed values depend on the condition code, and any
        ' other condition code, including blank, skips both checks.
        Select Case CCode
            Case "N", "X", "Y"
                If strTextStat <> "I" And strTextStat <> "N" And strTextStat <> " " Then
                    PrintLine(F2, "--(ERROR) Text status [" & strTextStat & "] is invalid for condition code [" & CCode & "].")
                    PrntSSNErr(F2)
                End If
                If strM <> "D" And strM <> "N" Then
                    PrintLine(F2, "--(ERROR) Description source [" & strM & "] is invalid for condition code [" & CCode & "].")
                    PrntSSNErr(F2)
                End If
            Case "G", "O", "P"
                ' G, O and P also accept "C", which N, X and Y do not. The description source must
                ' be "D" or "N" in both groups.
                If strTextStat <> "C" And strTextStat <> "I" And strTextStat <> "N" And strTextStat <> " " Then
                    PrintLine(F2, "--(ERROR) Text status [" & strTextStat & "] is invalid for condition code [" & CCode & "].")
                    PrntSSNErr(F2)
                End If
                If strM <> "D" And strM <> "N" Then
                    PrintLine(F2, "--(ERROR) Description source [" & strM & "] is invalid for condition code [" & CCode & "].")
                    PrntSSNErr(F2)
                End If
            Case "S"
                ' For "S", the text status must be "C" or blank and the description source must be
                ' exactly "N".
                If strTextStat <> "C" And strTextStat <> " " Then
                    PrintLine(F2, "--(ERROR) Text status [" & strTextStat & "] is invalid for condition code [" & CCode & "].")
                    PrntSSNErr(F2)
                End If
                If strM <> "N" Then
                    PrintLine(F2, "--(ERROR) Description source [" & strM & "] is invalid for condition code [" & CCode & "].")
                    PrntSSNErr(F2)
                End If
        End Select
    End Sub
End Module
