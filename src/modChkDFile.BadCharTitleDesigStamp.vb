' Checks the text fields of a mark record: title, designation or alias, stamping, and USGS
' quadrangle name. Each field is scanned one character at a time by its ASCII code, and characters
' outside that field's allowed set are gathered into a string and reported once at the end. The
' title and stamping checks also build a shape string, one symbol per character, and match
' patterns against it to spot phone numbers, geographic positions or a trailing year. The title
' check only returns flags through ByRef arguments. The others write ERROR or WARNING lines to
' file number F2, each followed by PrntSSNErr or PrntSSNWarn.
Partial Module modChkDFile
    ''' <summary>
    ''' Only spaces, ")", "-", ".", "/" and a "d" per digit are added to strPrevChar, and letters
    ''' add nothing, so the patterns match through words. For example "(555) 123-4567" gives "ddd)
    ''' ddd-dddd", which sets blnPhone. Lowercase letters and other unlisted codes go to strBadChar.
    ''' </summary>
    Private Sub FindBadCharTitle(ByRef strTitle As String, ByRef strBadChar As String, ByRef blnPhone As Boolean, ByRef blnXCRLF As Boolean, ByRef blnGeoPos As Boolean)
        Dim i As Short
        Dim strCharTmp As String, intAsc As Integer
        Dim strPrevChar As String = "", blnCROk As Boolean

        ' All outputs are reset first so the flags reflect only this title, whatever the caller
        ' passed in.
        blnGeoPos = False
        blnPhone = False
        blnXCRLF = False
        strBadChar = ""

        For i = 1 To Len(strTitle)
            intAsc = Asc(Mid(strTitle, i, 1))
            Select Case intAsc
                Case 10 ' Line Feed
                ' A carriage return is accepted only when the last character that set blnCROk was
                ' a period. Spaces, line feeds and other carriage returns leave the flag alone, so
                ' ". " followed by CR is fine, but a CR at the very start sets blnXCRLF.
                Case 13 ' Carriage return
                    If blnCROk = False Then blnXCRLF = True
                Case 32 ' Space
                    strPrevChar = strPrevChar & " "
                Case 34 ' "
                    blnCROk = False
                Case 35 ' #
                    blnCROk = False
                Case 38 ' &
                    blnCROk = False
                Case 39 ' '
                    blnCROk = False
                Case 40 ' (
                    blnCROk = False
                Case 41 ' )
                    blnCROk = False
                    strPrevChar = strPrevChar & ")"
                Case 42, 43, 44 ' *+,
                    blnCROk = False
                Case 45 ' -
                    strPrevChar = strPrevChar & "-"
                    blnCROk = False
                Case 46 ' .
                    strPrevChar = strPrevChar & "."
                    blnCROk = True
                Case 47 ' /
                    strPrevChar = strPrevChar & "/"
                    blnCROk = False
                Case 48 To 57 ' 0-9
                    blnCROk = False
                    strPrevChar = strPrevChar & "d" ' decimal-digit
                Case 58, 59 ' :;
                    blnCROk = False
                Case 61 ' =
                    blnCROk = False
                Case 65 To 90 ' A-Z
                    blnCROk = False
                Case 95 ' _
                    blnCROk = False
                Case Else
                    strBadChar = strBadChar & Mid(strTitle, i, 1)
            End Select
            strCharTmp = Mid(strTitle, i, 1) ' Saves the character for next iteration.
        Next

        If InStr(1, strPrevChar, "ddd-ddd-dddd") > 0 Then blnPhone = True
        If InStr(1, strPrevChar, ")ddd-dddd") > 0 Then blnPhone = True
        If InStr(1, strPrevChar, ") ddd-dddd") > 0 Then blnPhone = True
        ' Positions are matched as dashed "12-34-56.7" or spaced " 12 34 56.7". The spaced form
        ' needs a leading space.
        If InStr(1, strPrevChar, "dd-dd-dd.d") > 0 Then blnGeoPos = True
        If InStr(1, strPrevChar, " dd dd dd.d") > 0 Then blnGeoPos = True

    End Sub
    ''' <summary>
    ''' strType is the field label used in every message. The value "designation" also turns on the
    ''' word checks. Because strInput is ByRef, a non-empty strRepChar changes the caller's string.
    ''' </summary>
    Public Sub FindBadCharDesigAlias(ByRef strType As String, ByRef strInput As String, ByRef strPid As String, ByRef F2 As Short, strCounty As String, strStamping As String, Optional ByVal strRepChar As String = "", Optional ByVal strRptType As String = "N")
        Dim i As Short, f() As String
        Dim strCharTmp As String = "", intAsc As Integer = 0, strBadChar As String = ""
        Dim strDate As String = ""
        ' The early return also keeps Asc(Left(...)) below from getting an empty string, which Asc
        ' does not accept.
        If Trim(strInput) = "" Then Exit Sub 'If the reference name is empty, no errors presented.

        ' A leading space or one of these specials is also reported by the loop further down, so
        ' such input gets two error lines.
        Select Case Asc(Left(strInput, 1))
            Case 32 ' Space
                PrintLine(F2, "--(ERROR) The first character of " & strType & " cannot be a blank.")
                PrntSSNErr(F2)
            Case 38, 39, 40, 41, 43, 45, 47, 61 ' &'()+-/=
                PrintLine(F2, "--(ERROR) The first character of " & strType & " cannot be a special character. ")
                PrntSSNErr(F2)
            Case 42 ' *
            Case 44 ' ,
            Case 46 ' .
        End Select

        If strType = "designation" Then
            ' TIDAL is only warned about for marks with an empty PID. Each word test checks the
            ' start, the middle and the end, so only whole words match, for example "BMX" does
            ' not.
            If strPid = "" Then
                If Left(strInput, 6) = "TIDAL " Or InStr(1, strInput, " TIDAL ") > 0 Or Right(strInput, 6) = " TIDAL" Then
                    PrintLine(F2, "--(WARNING) The word 'TIDAL' should not appear in the designation for marks without PIDs.")
                    PrntSSNWarn(F2)
                End If
            End If
            If Left(strInput, 3) = "BM " Or InStr(1, strInput, " BM ") > 0 Or Right(strInput, 3) = " BM" Then
                PrintLine(F2, "--(WARNING) The letters 'BM' should not appear in designation.")
                PrntSSNWarn(F2)
            End If
            If Left(strInput, 11) = "BENCH MARK " Or InStr(1, strInput, " BENCH MARK ") > 0 Or Right(strInput, 11) = " BENCH MARK" Then
                PrintLine(F2, "--(WARNING) The words 'BENCH MARK' should not appear in designation.")
                PrntSSNWarn(F2)
            End If
            ' Splitting on single spaces gives empty elements where there are double spaces. A
            ' word equal to the county name is warned about unless the stamping contains it.
            If InStr(strInput, " ") > 0 Then ' Same thing occurs when data is in a variable and not a db value.
                f = Split(strInput, " ")

                For i = LBound(f) To UBound(f)
                    If f(i) = strCounty And InStr(strStamping, strCounty) = 0 Then
                        Print(F2, "--(WARNING) Designation should not contain county name unless part of the stamping")
                        PrntSSNWarn(F2)
                    End If
                    ' The first word is never checked as an organization code. Later words of
                    ' three or more characters that are not in the exception lists are formatted
                    ' with Fmt3 to width 6, which replaces the element, and then looked up with
                    ' ChkOrganCode.
                    If i > 0 Then
                        If Len(f(i)) > 2 Then
                            Select Case f(i)
                                Case "ANDREW", "ATT", "BAILEY", "BANKS", "BEACON", "BELL", "BOUND", "BRICK", "CAP", "CITY", "COAST", "CONSUL", "CONSOL", "CORNER", "COUNTY", "CREEK", "EMS", "FRAME", "FRONT"
                                Case "GPS", "HOLE", "MILES", "MON", "PATRIC", "PRIME", "RICE", "SEC", "SCOTT", "SOUTH", "STATE", "SUMMIT", "THOMAS", "TRANS", "WATER", "WHITE"
                                Case Else
                                    f(i) = Fmt3(f(i), 6)
                                    If ChkOrganCode(f(i)) Then
                                        Print(F2, "--(WARNING) Possible organization code [" & Trim(f(i)))
                                        PrintLine(F2, "] found within designation.")
                                        PrntSSNWarn(F2)
                                    End If
                            End Select
                        End If
                    End If
                Next
            End If

            ' A designation ending in a space and four characters that isValidDate accepts, such
            ' as "SMITH 1934", is flagged with "1934".
            strDate = Right(strInput, 5)
            If Left(strDate, 1) = " " And isValidDate(Mid(strDate, 2)) Then
                PrintLine(F2, "--(WARNING) Possible setting year [" & Mid(strDate, 2) & "] found within designation.")
                PrntSSNWarn(F2)
            End If
        End If

        strBadChar = ""

        ' strCharTmp holds the next character, or a space past the end, so a special character at
        ' the end counts as not followed by a character.
        For i = 1 To Len(strInput)
            If i < Len(strInput) Then
                strCharTmp = Mid(strInput, i + 1, 1)
            Else
                strCharTmp = " "
            End If

            intAsc = Asc(Mid(strInput, i, 1))

            Select Case intAsc
                Case 32 ' Space
                    If i = 1 Then
                        PrintLine(F2, "--(ERROR) A space cannot be the first character of a " & strType & ".)")
                        PrntSSNErr(F2)
                    End If
                Case 38, 39, 40, 41, 43, 44, 45, 46, 47, 61 ' &'()+,-./=
                    If i = 1 Then
                        PrintLine(F2, "--(ERROR) A special character cannot be the first character of a " & strType & ".)")
                        PrntSSNErr(F2)
                    ElseIf i > 1 Then
                        ' Chars is zero-based while i is one-based, so Chars(i - 2) is the
                        ' previous character. For "A -B", i = 3 looks at the space.
                        If Mid((strInput.Chars(i - 2)), 1) = " " Then
                            PrintLine(F2, "--(ERROR) A special character cannot follow a space of a " & strType & ".)")
                            PrntSSNErr(F2)
                        End If
                    End If
                    ' "A-" and "A- B" both report this error, because the special character is
                    ' followed by a space or by the end.
                    If strCharTmp = " " Then
                        PrintLine(F2, "--(ERROR) A special character must be followed by a character of a " & strType & ".)")
                        PrntSSNErr(F2)
                    End If
                Case 48 To 57 ' 0-9
                Case 65 To 90 ' A-Z
                Case 95 ' _
                Case Else
                    ' With a replacement character, invalid characters, including lowercase
                    ' letters, are overwritten in place. They are then not reported as invalid.
                    If strRepChar = "" Then
                        strBadChar = strBadChar & Mid(strInput, i, 1)
                    Else
                        Mid(strInput, i, 1) = strRepChar
                    End If
            End Select
            strCharTmp = Mid(strInput, i, 1) ' Saves the character for next iteration.
        Next

        If strBadChar <> "" Then
            PrintLine(F2, "--(Error) Invalid character(s) [" & strBadChar & "] found In " & strType & ".")
            PrntSSNErr(F2)
        End If
        ' The double-space check runs after any replacement, on the text the caller will get back.
        If InStr(1, strInput, "  ", vbBinaryCompare) > 0 Then
            PrintLine(F2, "--(Error) The " & strType & " contains embedded Double spaces.")
            PrntSSNErr(F2)
        End If

        ' The CORS ARP warning is raised only for report type "N", which is the default.
        If InStr(1, strInput, "CORS ARP", vbBinaryCompare) > 0 And strRptType = "N" Then
            PrintLine(F2, "--(WARNING) [" & strInput & "] must be no-load If Not physically recovered")
            PrntSSNWarn(F2)
        End If
    End Sub
    Private Sub FindBadCharStamp(ByRef strStamp As String, ByRef strSetDate As String, ByRef F2 As Short)
        Dim i As Short, strBadChar As String = ""
        Dim strTypeChar As String = "", strTdy As String = ""
        ' The current four-digit year is the upper bound for an accepted setting year.
        strTdy = (Now).ToString("yyyy")

        If Left(strStamp, 1) = " " Then
            PrintLine(F2, "--(Error) The first character Of stamping cannot be a blank.")
            PrntSSNErr(F2)
        End If

        ' Only an exact, whole-string match is an error. Stamping that merely contains these words
        ' passes.
        Select Case strStamp
            Case "NONE", "NO STAMPING", "Not STAMPED", "SEE DESCRIPTION", "UNKNOWN", "UNSTAMPED"
                PrintLine(F2, "--(Error) Invalid word(s) In STAMPING")
                PrntSSNErr(F2)
            Case Else
        End Select


        If InStr(1, strStamp, "  ", vbBinaryCompare) > 0 Then
            PrintLine(F2, "--(Error) Stamping contains embedded Double spaces.")
            PrntSSNErr(F2)
        End If

        ' Every character, including invalid ones, adds one symbol, so strTypeChar stays aligned
        ' with strStamp: a space, "D" for a digit, "C" for anything else.
        For i = 1 To Len(strStamp)
            Select Case Asc(Mid(strStamp, i, 1))
                Case 32 ' Space
                    strTypeChar = strTypeChar & " "
                Case 38, 39, 40, 41, 43 ' &'()+
                    strTypeChar = strTypeChar & "C" ' Letter C
                Case 45, 46, 47 ' -./
                    strTypeChar = strTypeChar & "C" ' Letter C
                Case 48 To 57 ' 0-9
                    strTypeChar = strTypeChar & "D" ' Decimal
                Case 61 ' =
                    strTypeChar = strTypeChar & "C" ' Letter C
                Case 65 To 90 ' A-Z
                    strTypeChar = strTypeChar & "C" ' Letter C
                Case 95 ' _
                    strTypeChar = strTypeChar & "C" ' Letter C
                Case Else
                    strBadChar = strBadChar & Mid(strStamp, i, 1)
                    strTypeChar = strTypeChar & "C" ' Letter C
            End Select
        Next

        ' "SMITH 1934" gives "CCCCC DDDD" and strSetDate "1934". "SMITH 1750" fails the 1800
        ' floor, and a bare "1934" has no leading space, so both return "".
        If Right(strTypeChar, 5) = " DDDD" Then
            strSetDate = Right(strStamp, 4)
            If Val(strSetDate) < 1800 Or Val(strSetDate) > Val(strTdy) Then strSetDate = ""
        Else
            strSetDate = ""
        End If

        If strBadChar <> "" Then
            PrintLine(F2, "--(Error) Invalid character(s) [" & strBadChar & "] found In stamping.")
            PrntSSNErr(F2)
        End If
    End Sub

    ''' <summary>
    ''' The allowed set is space, "&amp;", parentheses, "-", digits and uppercase letters.
    ''' Everything else, including periods and lowercase letters, is collected and reported in one
    ''' error line.
    ''' </summary>
    Private Sub FindBadCharQuad(ByRef strQuad As String, ByRef F2 As Short)
        Dim i As Short
        Dim strBadChar As String
        strBadChar = ""

        If Left(strQuad, 1) = " " Then
            PrintLine(F2, "--(Error) The first character In Of the USGS quadrangle name cannot be a blank.")
            PrntSSNErr(F2)
        End If
        For i = 1 To Len(strQuad)
            Select Case Asc(Mid(strQuad, i, 1))
                Case 32 ' Space
                Case 38 ' &
                Case 40, 41 ' ()
                Case 45 ' -
                Case 48 To 57 ' 0-9
                Case 65 To 90 ' A-Z
                Case Else
                    strBadChar = strBadChar & Mid(strQuad, i, 1)
            End Select
        Next

        If strBadChar <> "" Then
            PrintLine(F2, "--(Error) Invalid character(s) [" & strBadChar & "] found In USGS quadrangle name.")
            PrntSSNErr(F2)
        End If
    End Sub
End Module
