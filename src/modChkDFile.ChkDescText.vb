' Checks a mark's descriptive text and its text status, writing one "--(Error)" or "--(WARNING)"
' line per problem to file number F2. Each message is followed by a call to PrntSSNErr or
' PrntSSNWarn for that file. ChkDescText gets bad characters and the phone, GPS-position and
' extra-carriage-return flags from FindBadCharTitle. It then runs its own keyword and punctuation
' searches on the text and checks the status against the module-level CCode. MatchesHistText is a
' separate substring test for spotting text copied from a history block.
Option Strict Off
Option Explicit On

Partial Module modChkDFile

    Dim n As String

    ''' <summary>
    ''' Builds strBadChar from every character outside the allowed set of space, "+", ",", "-", "/",
    ''' digits and uppercase A-Z, in input order. Lowercase letters count as bad, so "AB-1/c" gives
    ''' "c". Empty input leaves strBadChar as "".
    ''' </summary>
    Private Sub FindBadCharOrganName(ByRef strInput As String, ByRef strBadChar As String)
        Dim i As Short
        Dim intAsc As Integer

        strBadChar = ""

        For i = 1 To Len(strInput)
            intAsc = Asc(Mid(strInput, i, 1))
            If intAsc = 32 Then 'space
            ElseIf intAsc >= 43 And intAsc <= 45 Then  'plus sign, comma, minus sign
            ElseIf intAsc = 47 Then  'slash
            ElseIf intAsc >= 48 And intAsc <= 57 Then  '0-9
            ElseIf intAsc >= 65 And intAsc <= 90 Then  'A-Z
            Else
                strBadChar = strBadChar & Mid(strInput, i, 1)
            End If
        Next i
    End Sub

    Private Sub ChkDescText(ByRef strText As String, ByRef strTxtStat As String, ByRef MCode As String, ByRef F2 As Short, ByVal blnSupThreeChk As Boolean)
        ' All four variables are Boolean and start False. They stay False unless FindBadCharTitle
        ' or the keyword searches below set them.
        Dim blnLocPhone, blnGenLoc, blnGPSPos, blnExtraCR As Boolean
        Dim strBadChar, strBadText As String
        Dim intDistRef As Integer
        Dim blnHasHist As Boolean

        strBadChar = ""
        strBadText = ""

        ' FindBadCharTitle is only called for text of 4900 characters or fewer. For longer text,
        ' strBadChar stays "" and the phone, GPS and extra-CR flags stay False, so those checks
        ' below report nothing.
        If Len(strText) <= 4900 Then
            If Left(strText, 1) = " " Then
                PrintLine(F2, "--(Error) The first character In the text cannot be blank.")
                PrntSSNErr(F2)
            End If
            FindBadCharTitle(strText, strBadChar, blnLocPhone, blnExtraCR, blnGPSPos)
        Else
            PrintLine(F2, "--(Error) Descriptive text record exceeds allowable length.")
            PrntSSNErr(F2)
        End If

        If strBadChar <> "" Then
            PrintLine(F2, "--(Error) Invalid character(s) [" & strBadChar & "] found In descriptive text.")
            PrntSSNErr(F2)
        End If

        If blnLocPhone Then
            PrintLine(F2, "--(WARNING) Possible phone number(s) found In descriptive text.")
            PrintLine(F2, TAB(11), "Remove any personal Or Private phone numbers.")
            PrntSSNWarn((F2))
        End If

        If blnGPSPos Then
            PrintLine(F2, "--(WARNING) Possible geographic position found In descriptive text.")
            PrintLine(F2, TAB(11), "Use position form For geographic position Of mark.")
            PrntSSNWarn((F2))
        End If

        If InStr(1, strText, " .") > 0 Then
            PrintLine(F2, "--(WARNING) No spaces should precede a period In descriptive text.")
            PrntSSNWarn((F2))
        End If

        If InStr(1, strText, ",  ") > 0 Then
            PrintLine(F2, "--(WARNING) One space should follow a comma In descriptive text.")
            PrntSSNWarn((F2))
        End If

        If InStr(1, strText, vbCrLf & vbCrLf & vbCrLf) > 0 Then
            PrintLine(F2, "--(WARNING) Only one blank line allowed between paragraphs In descriptive text.")
            PrntSSNWarn((F2))
        End If

        If blnExtraCR Then
            PrintLine(F2, "--(WARNING) Extra carriage Return(s) found In descriptive text.")
            PrntSSNWarn((F2))
        End If

        ' A plain " DEGREES " triggers the bearing warning only when the text has no " DEGREES
        ' ABOVE ".
        If InStr(1, strText, " DEGREES ") > 0 And InStr(1, strText, " DEGREES ABOVE ") = 0 Then
            PrintLine(F2, "--(WARNING) Do Not use bearings In descriptive text.")
            PrintLine(F2, TAB(11), "Use general compass headings instead, such As 'NORTH-NORTHEAST'.")
            PrntSSNWarn((F2))
        End If

        ' The counts are not added together. Each later pattern is tried only while the current
        ' result is under 2, and it replaces that result. Example: one " FT " and one " METER"
        ' gives 1 after " METER", then 0 after " M " and " YD", so the final value is 0.
        intDistRef = StringCount(strText, " FT ")
        If intDistRef < 2 Then intDistRef = StringCount(strText, " FT)")
        If intDistRef < 2 Then intDistRef = StringCount(strText, " FEET")
        If intDistRef < 2 Then intDistRef = StringCount(strText, " METER")
        If intDistRef < 2 Then intDistRef = StringCount(strText, " M ")
        If intDistRef < 2 Then intDistRef = StringCount(strText, " YD")

        ' Any one of these substrings counts as a general location. "AT " also matches inside
        ' words that end in "AT", such as "FLAT ".
        If InStr(1, strText, "LOCATED") > 0 Then blnGenLoc = True
        If InStr(1, strText, "ABOUT") > 0 Then blnGenLoc = True
        If InStr(1, strText, "AT ") > 0 Then blnGenLoc = True
        If InStr(1, strText, " IS ") > 0 Then blnGenLoc = True
        If InStr(2, strText, " MI ") > 0 Then blnGenLoc = True
        If InStr(2, strText, " MILE") > 0 Then blnGenLoc = True
        If InStr(2, strText, " KM ") > 0 Then blnGenLoc = True

        If Left(strText, 2) = "IN" Then blnGenLoc = True

        ' Status "C" warns on empty text. For non-empty text it warns on too few distances, a
        ' missing location or paragraph format, and recovery notes. "I" and "N" warn according to
        ' CCode, a single space is an error, and any other value is reported as invalid.
        Select Case strTxtStat
            Case "C"
                If Len(Trim(strText)) = 0 Then
                    PrintLine(F2, "--(WARNING) No descriptive text found for text status [C]omplete.")
                    PrntSSNWarn((F2))
                Else
                    ' The reference-distance warning is skipped whenever MCode is numeric.
                    If intDistRef < 2 And IsNumeric(MCode) = False Then
                        PrintLine(F2, "--(WARNING) Two or more reference distances not found in descriptive text")
                        PrintLine(F2, TAB(11), "for text status [C]omplete.  Five reference distances are recommended.")
                        PrntSSNWarn((F2))
                    End If
                    ' The three-paragraph check runs only when a general location was found. It
                    ' warns when the text has fewer than two carriage returns, unless
                    ' blnSupThreeChk is True.
                    If blnGenLoc = False Then
                        PrintLine(F2, "--(WARNING) No general location found in descriptive text")
                        PrintLine(F2, TAB(11), "for text status [C]omplete.")
                        PrntSSNWarn((F2))
                    ElseIf CharacterCount(strText, vbCr) < 2 And blnSupThreeChk = False Then
                        PrintLine(F2, "--(WARNING) Three-paragraph format expected for text status [C]omplete.")
                        PrntSSNWarn((F2))
                    End If
                    If InStr(1, strText, "RECOVERED AS DESCRIBED") > 0 Then
                        PrintLine(F2, "--(WARNING) Recovery note(s) found in descriptive text for text status")
                        PrintLine(F2, TAB(11), "[C]omplete.  Use Rec code 'M'odify instead.")
                        PrntSSNWarn((F2))
                    End If
                End If
            Case "I"
                Select Case CCode
                    ' Condition code "G" with status "I" produces no message, even for empty text.
                    Case "G"
                    Case "N"
                        If Len(Trim(strText)) = 0 Then
                            PrintLine(F2, "--(WARNING) No descriptive text found for a non-recovered mark.")
                            PrntSSNWarn((F2))
                        End If
                    Case "X"
                        If Len(Trim(strText)) = 0 Then
                            PrintLine(F2, "--(WARNING) No descriptive text found for a destroyed mark.")
                            PrntSSNWarn((F2))
                        End If
                    Case Else
                        If Len(Trim(strText)) = 0 Then
                            PrintLine(F2, "--(WARNING) No descriptive text found for text status [I]ncomplete.")
                            PrntSSNWarn((F2))
                        End If
                End Select

            Case "N"
                If Trim(strText) <> "" Then
                    PrintLine(F2, "--(WARNING) Descriptive text found for text status [N].")
                    PrntSSNWarn((F2))
                Else
                    ' Empty text with status "N" still warns when CCode is "N" or "X". Other
                    ' condition codes give no message.
                    If CCode = "N" Then
                        If Len(Trim(strText)) = 0 Then
                            PrintLine(F2, "--(WARNING) No descriptive text found for a non-recovered mark.")
                            PrntSSNWarn((F2))
                        End If
                    ElseIf CCode = "X" Then
                        If Len(Trim(strText)) = 0 Then
                            PrintLine(F2, "--(WARNING) No descriptive text found for a destroyed mark.")
                            PrntSSNWarn((F2))
                        End If
                    End If
                End If

            ' Only a single space reaches this case. An empty status falls to Case Else and prints
            ' "[]".
            Case " "
                PrintLine(F2, "--(ERROR) Text status cannot be blank.")
                PrintLine(F2, TAB(11), "Valid values are: (C)omplete, (I)ncomplete, (N)o text.")
                PrntSSNErr(F2)
            Case Else
                PrintLine(F2, "--(ERROR) Text status [" & strTxtStat & "] is invalid.")
                PrintLine(F2, TAB(11), "Valid values are: (C)omplete, (I)ncomplete, (N)o text.")
                PrntSSNErr(F2)
        End Select

        blnHasHist = False

        ' The ElseIf chain stops at the first marker it finds, so at most one historical-text
        ' warning is printed.
        If InStr(1, strText, "DESCRIBED BY NATIONAL GEODETIC SURVEY ") > 0 Then
            blnHasHist = True
        ElseIf InStr(1, strText, "DESCRIBED BY COAST AND GEODETIC SURVEY ") > 0 Then
            blnHasHist = True
        ElseIf InStr(1, strText, "STATION RECOVERY (") > 0 Then
            blnHasHist = True
        ElseIf InStr(1, strText, "        STATION DESCRIPTION         ") > 0 Then
            blnHasHist = True
        ElseIf InStr(1, strText, "RECOVERY NOTE BY") > 0 Then
            blnHasHist = True
        End If

        If blnHasHist Then
            PrintLine(F2, "--(WARNING) Text may contain historical text.")
            PrintLine(F2, TAB(11), "Please remove any historical text from description.")
            PrntSSNWarn((F2))
        End If

        If InStr(1, strText, "GENERAL STATION LOCATION-") > 0 Then
            PrintLine(F2, "--(WARNING) Superfluous text found [GENERAL STATION LOCATION-].")
            PrntSSNWarn((F2))
        End If

        If InStr(1, strText, "TO REACH NARRATIVE-") > 0 Then
            PrintLine(F2, "--(WARNING) Superfluous text found [TO REACH NARRATIVE-].")
            PrntSSNWarn((F2))
        End If

        If InStr(1, strText, "MONUMENT DESCRIPTION AND MEASUREMENTS-") > 0 Then
            PrintLine(F2, "--(WARNING) Superfluous text found [MONUMENT DESCRIPTION AND MEASUREMENTS-].")
            PrntSSNWarn((F2))
        End If

        If InStr(1, strText, "DISK STAMPED") > 0 Then
            PrintLine(F2, "--(WARNING) Disk stamping not needed in descriptive text.")
            PrntSSNWarn((F2))
        End If

        If InStr(1, strText, "AND LEVELED TO") > 0 Then
            PrintLine(F2, "--(WARNING) Do not put observation information in descriptive text.")
            PrntSSNWarn((F2))
        End If

        If InStr(1, strText, "A STANDARD DISK") > 0 Then
            PrintLine(F2, "--(WARNING) Superfluous text found [A STANDARD DISK].")
            PrintLine(F2, TAB(11), "Disk attributes are generally covered in the description header.")
            PrntSSNWarn((F2))
        End If

        ' "NOT FOUND" is matched only at the very start of the text. The other two phrases are
        ' matched anywhere in it.
        If Left(strText, 9) = "NOT FOUND" Or InStr(1, strText, "MARK NOT FOUND") > 0 Or InStr(1, strText, "STATION NOT FOUND") > 0 Then
            If CCode <> "N" Then
                PrintLine(F2, "--(WARNING) Text indicates mark not found with condition code [" & CCode & "].")
                PrntSSNWarn((F2))
            End If
        End If

        If InStr(1, strText, "SUITABLE FOR GPS") > 0 Then
            PrintLine(F2, "--(WARNING) Do not put GPS suitability in descriptive text.")
            PrntSSNWarn((F2))
        End If

        ' Trailing spaces are trimmed before the last character is checked. Empty or all-blank
        ' text never gets this warning.
        If Trim(strText) <> "" And Right(Trim(strText), 1) <> "." Then
            PrintLine(F2, "--(WARNING) Ending period expected.")
            PrntSSNWarn((F2))
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when strText is longer than 30 characters and appears somewhere inside
    ''' strHistText. For example, a 31-character line found in the history gives True, while text of
    ''' 30 characters or fewer, including empty text, always gives False.
    ''' </summary>
    Function MatchesHistText(ByRef strText As String, ByVal strHistText As String) As Boolean
        If Len(strText) > 30 Then
            If InStr(strHistText, strText) > 0 Then
                MatchesHistText = True
                Exit Function
            End If
        End If
        MatchesHistText = False
    End Function

End Module
