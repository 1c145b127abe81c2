' Checks one description record, Desc, against a fixed series of rules and writes a report line to
' file number F4 for each rule it breaks. The checks run in order: county, designation, PID, mark
' type and category, setting class and depths, setting phrase, stamping, underground mark, logo,
' destroyed-station fill-in, reset, position and history. Each finding is written as an identifier
' followed by a message. The identifier is Pid or SSNum, chosen by blnUsePid. Desc is read from
' outside the routine rather than passed in, and a record can produce many lines. Apart from the
' report, the routine's only effect is the Condition "Z" fill-in, which changes Desc.
Partial Module modWriteDesc

    ''' <summary>
    ''' F4 is the VB file number that Print and PrintLine write to. Print writes the identifier
    ''' without ending the line, and PrintLine then appends a message that starts with two blanks
    ''' and ends the line. So each finding becomes a single line, for example the Pid followed by "
    ''' Designation is blank!". Nothing is returned or raised, and a failed check never stops the
    ''' later ones.
    ''' </summary>
    Sub CheckMarkAttributes(ByVal F4 As Integer, ByVal blnUsePid As Boolean)

        Dim tWrd() As String
        Dim jj As Integer
        Dim tstamp As String
        Dim Marker As String
        Dim tempstr As String
        Dim badchars As String
        Dim intStampLen As Integer
        Dim k As Integer
        Dim LogoAgcyCode As String
        Dim DsgnStr As String

        Marker = ""
        ' The separator is a dash followed by two CR/LF pairs. It is used only in the final
        ' history check, to find a paragraph that begins with "IN " right after such a dash line.
        DsgnStr = "-" & vbCrLf & vbCrLf

        ' County should correspond to the state
        If Trim(RemNull(Desc.County)) <> "" Then
            ' The county is validated only when it is non-blank. State is passed to isValidCounty
            ' as stored, and the report shows the trimmed county.
            If Not isValidCounty(Desc.State, Desc.County) Then
                If blnUsePid Then
                    Print(F4, Desc.Pid)
                Else
                    Print(F4, Desc.SSNum)
                End If
                PrintLine(F4, "  Invalid state/county combination (" & Desc.State & "/" & Trim(RemNull(Desc.County)) & ")")
            End If
        End If

        ' Designation phrase Not allowed to be blank
        If Trim(RemNull(Desc.Designation)) = "" Then
            If blnUsePid Then
                Print(F4, Desc.Pid)
            Else
                Print(F4, Desc.SSNum)
            End If
            PrintLine(F4, "  Designation is blank!")
        Else
            ' The word-level checks run only when the trimmed designation contains a blank. A
            ' one-word designation skips the year, agency, county, city and double-blank checks.
            If InStr(Trim$(Desc.Designation), " ") > 0 Then
                ' Splitting on single blanks means a double blank produces an empty element, which
                ' matches neither the year test nor any agency case.
                tWrd = Split(Desc.Designation, " ")
                ' Remove year from the designation if other than TIDAL BM
                For jj = LBound(tWrd) To UBound(tWrd)
                    ' A word counts as a year when it is not the first word, is exactly four
                    ' characters long, and its Val is above 1850 and no later than the current
                    ' year. "TIDAL" anywhere in the designation suppresses this test. Example: in
                    ' "SMITH 1934", tWrd(1) is "1934", so it is reported; in "1934 SMITH", jj is 0
                    ' and nothing is reported. Each year-like word gives its own line.
                    If (jj > 0 And Len(tWrd(jj)) = 4 And Val(tWrd(jj)) > 1850 And Val(tWrd(jj)) <= Now.Year And InStr(Desc.Designation, "TIDAL") = 0) Then
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Remove year from designation")
                    Else
                        ' A word is only tested against the agency list when it was not taken as a
                        ' year. The whole word must match, so "USGS" is reported but "USGS-1" is
                        ' not.
                        Select Case tWrd(jj)
                            Case "USGS", "USE", "CGS", "USCGS", "MBCS", "USBR", "PBPP", "PRR", "MWDSC", "MSFC", "VSFC"
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Remove agency (" & tWrd(jj) & ") from designation")
                            Case "DWR"
                                ' "DWR" is reported only when the logo code (compared untrimmed)
                                ' or the trimmed monument agency is "CADWR". For any other agency
                                ' the word stays silently.
                                If Desc.LogoAgcyCode = "CADWR" Or Trim(RemNull(Desc.MonAgcySymbol)) = "CADWR" Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Remove agency (" & tWrd(jj) & ") from designation")
                                End If
                            Case Else
                        End Select
                    End If
                Next
                ' Remove " CO" from the designation if suffix indicates county record
                If Microsoft.VisualBasic.Right(RTrim(Desc.Designation), 3) = " CO" Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Remove county from designation")
                Else
                    ' Remove " C OF..." from designation if record was turned over by city
                    If InStr(Desc.Designation, " C OF ") Then
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Remove city from designation")
                    Else
                        ' Designation phrase must not contain double blanks
                        If InStr(Trim$(Desc.Designation), "  ") > 0 Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Remove double blanks from designation")
                        End If
                    End If
                End If
            End If
        End If
        ' The PID presence check runs whichever identifier is used as the line prefix.
        If Trim(RemNull(Desc.Pid)) = "" Then
            If blnUsePid Then
                Print(F4, Desc.Pid)
            Else
                Print(F4, Desc.SSNum)
            End If
            PrintLine(F4, "  No PID found!")
        End If

        ' If the DU setting is used for a category control mark,
        '  the designation phrase must be of the form:  "A 1234 1931"
        If Desc.SurfMkr = "DU" Then
            ' For a "DU" mark, the designation is reported when IsAlpha accepts its first
            ' character, its second character is a blank, and everything from position 3 passes
            ' IsNumeric. Example: "A 1234" gives Left "A", Mid(2,1) " " and Mid(3) "1234", so
            ' "Check disk type" is written. "DU" records bypass the blank-type and IsValidMonCode
            ' checks in the Else branch.
            If IsAlpha(Microsoft.VisualBasic.Left(Desc.Designation, 1)) And Mid$(Desc.Designation, 2, 1) = " " And IsNumeric(Mid$(Desc.Designation, 3)) Then
                If blnUsePid Then
                    Print(F4, Desc.Pid)
                Else
                    Print(F4, Desc.SSNum)
                End If
                PrintLine(F4, "  Check disk type")
            End If
        Else
            ' Mark type must be non-blank
            If Trim(RemNull(Desc.SurfMkr)) = "" Then
                If blnUsePid Then
                    Print(F4, Desc.Pid)
                Else
                    Print(F4, Desc.SSNum)
                End If
                PrintLine(F4, "  Mark type blank!")
            Else
                ' Cat and MkCode must be valid
                If Not IsValidMonCode(Desc.SurfCat, Desc.SurfMkr) Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    ' Category and mark type are validated together by IsValidMonCode. A blank
                    ' mark type is caught first and never reaches the call, so at most one of the
                    ' two messages appears.
                    PrintLine(F4, "  Invalid monument category (" & Desc.SurfCat & ") or mark type (" & Desc.SurfMkr & ")")
                End If
            End If
        End If
        ' Any of the three phrases anywhere in the history text, on an "I" mark, leads to the "F"
        ' suggestion.
        If Trim(RemNull(Desc.SurfMkr)) = "I" Then
            If InStr(Desc.HistoricalText, "LOGO CAP") > 0 Or InStr(Desc.HistoricalText, "LOGO FLANGE") > 0 Or InStr(Desc.HistoricalText, "ACCESS COVER") > 0 Then
                If blnUsePid Then
                    Print(F4, Desc.Pid)
                Else
                    Print(F4, Desc.SSNum)
                End If
                PrintLine(F4, "  Mark type F?")
            End If
        End If
        ' The logo code is compared untrimmed against a value padded with three blanks, so only a
        ' field stored with exactly that padding qualifies. Val of a blank MonDate is 0, so an
        ' undated mark never passes the 1980 test below.
        If Desc.LogoAgcyCode = "NOS   " Then
            If Desc.SurfMkr <> "DJ" And Desc.SurfMkr <> "F" And Val(Desc.MonDate) > 1980 Then
                ' The designation shape is three numeric characters, a blank, then four numeric
                ' characters from position 5. Example: "123 4567" is reported. "12 34567" is not,
                ' because position 4 is not a blank.
                If IsNumeric(Microsoft.VisualBasic.Left(Desc.Designation, 3)) And Mid(Desc.Designation, 4, 1) = " " And IsNumeric(Mid(Desc.Designation, 5, 4)) Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Check disk type")
                End If
            End If
        End If
        ' Val is above zero only for codes that start with a non-zero number, such as "12" or
        ' "05". Letter codes give 0 and skip this rule.
        If Val(Desc.SurfMkr) > 0 Then
            If Trim(RemNull(Desc.SurfSet)) <> "" Then
                If blnUsePid Then
                    Print(F4, Desc.Pid)
                Else
                    Print(F4, Desc.SSNum)
                End If
                PrintLine(F4, "  Setting class must be blank for landmark stations")
            End If
        End If
        If Trim(RemNull(Desc.SurfMkr)) <> "" Then
            ' Setting class should be within range and/or non-blank depending on mark class
            If Val(Desc.SurfMkr) = 0 And Desc.SurfMkr <> "00" Then
                ' IsValidSetting receives trimmed values. The three tests form a chain, so a blank
                ' "W" setting is reported only when IsValidSetting accepted the pair. The
                ' class-"30" note appears only when neither earlier message did.
                If Not IsValidSetting(Trim(Desc.SurfMkr), Trim(Desc.SurfSet)) Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Invalid setting class (" & Desc.SurfSet & ") for monument code (" & Desc.SurfMkr & ")")
                ElseIf Desc.SurfMkr = "W" And Trim(RemNull(Desc.SurfSet)) = "" Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Setting class blank")
                Else
                    If Desc.SurfSet = "30" Then
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Setting class 30")
                    End If
                End If
                ' The depth rules below key on the untrimmed SurfSet and run whatever the chain
                ' above reported. Depth is checked only when RPDepth is non-blank. Units must
                ' equal "FT" exactly; any other value, including blank, uses the metre limits.
                Select Case Desc.SurfSet
                    ' Class 15 takes a shallow rod, which must be under 10 FT (or 3 M) and at
                    ' least 0.5 in the recorded units. Example: "12" in FT gives the ">= 10 FT"
                    ' line, "2.5" in metres gives nothing, and "0.3" gives "< 0.5".
                    Case "15"
                        If Trim(RemNull(Desc.RPDepth)) <> "" Then
                            If Desc.RPUnits = "FT" Then
                                If Val(Desc.RPDepth) >= 10 Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Rod depth >= 10 FT - use different SC")
                                End If
                            Else
                                If Val(Desc.RPDepth) >= 3 Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Rod depth >= 3.0 M - use different SC")
                                End If
                            End If
                            If Val(Desc.RPDepth) < 0.5 Then
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Rod depth < 0.5")
                            End If
                        End If
                    ' Class 17 applies the same limits as class 15, but for a pipe, and also
                    ' requires magnetic code "P".
                    Case "17"
                        If Trim(RemNull(Desc.SurfMag)) <> "P" Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Magnetic code should be 'P'")
                        End If
                        If Trim(RemNull(Desc.RPDepth)) <> "" Then
                            If Desc.RPUnits = "FT" Then
                                If Val(Desc.RPDepth) >= 10 Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Pipe depth >= 10 FT - use different SC")
                                End If
                            Else
                                If Val(Desc.RPDepth) >= 3 Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Pipe depth >= 3.0 M - use different SC")
                                End If
                            End If
                            If Val(Desc.RPDepth) < 0.5 Then
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Pipe depth < 0.5")
                            End If
                        End If
                    ' These deep-rod classes reverse the limits: a depth under 10 FT (or 3 M)
                    ' points back to class 15. They also require magnetic code "I". A depth under
                    ' 0.5 is also under 10, so "0.2" in FT yields both the "less than 10 FT" line
                    ' and the "< 0.5" line.
                    Case "48", "56", "58"
                        If Trim(RemNull(Desc.SurfMag)) <> "I" Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Magnetic code should be 'I'")
                        End If
                        If Trim(RemNull(Desc.RPDepth)) <> "" Then
                            If Desc.RPUnits = "FT" Then
                                If Val(Trim(RemNull(Desc.RPDepth))) < 10 Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Rod depth less than 10 FT - use SC 15")
                                End If
                            Else
                                If Val(Trim(RemNull(Desc.RPDepth))) < 3 Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Rod depth less than 3.0 M - use SC 15")
                                End If
                            End If
                            If Val(Desc.RPDepth) < 0.5 Then
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Rod depth < 0.5")
                            End If
                        End If
                    ' The three classes share the deep-rod depth limits, but only "46" also
                    ' requires magnetic code "I".
                    Case "46", "49", "59"
                        If Desc.SurfSet = "46" And Trim(RemNull(Desc.SurfMag)) <> "I" Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Magnetic code should be 'I'")
                        End If
                        If Trim(RemNull(Desc.RPDepth)) <> "" Then
                            If Desc.RPUnits = "FT" Then
                                If Val(Desc.RPDepth) < 10 Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Rod depth less than 10 FT - use SC 15")
                                End If
                            Else
                                If Val(Desc.RPDepth) < 3 Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Rod depth less than 3.0 M - use SC 15")
                                End If
                            End If
                            If Val(Desc.RPDepth) < 0.5 Then
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Rod depth < 0.5")
                            End If
                        End If
                    ' The deep-pipe classes require magnetic code "P", and depths below the limits
                    ' point back to class 17.
                    Case "47", "57"
                        If Trim(RemNull(Desc.SurfMag)) <> "P" Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Magnetic code should be 'P'")
                        End If
                        If Trim(RemNull(Desc.RPDepth)) <> "" Then
                            If Desc.RPUnits = "FT" Then
                                If Val(Desc.RPDepth) < 10 Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Pipe depth less than 10 FT - use SC 17")
                                End If
                            Else
                                If Val(Desc.RPDepth) < 3 Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Pipe depth less than 3.0 M - use SC 17")
                                End If
                            End If
                            If Val(Desc.RPDepth) < 0.5 Then
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Pipe depth < 0.5")
                            End If
                        End If
                End Select
            End If
        End If
        ' SettingPhrase must be non-blank for set clas > 29
        Select Case Trim(RemNull(Desc.SurfSet))
            ' The Select uses the trimmed class, and the first matching Case wins, so "4" is
            ' handled here and never reaches the string range below. For these classes, an RFP of
            ' "P" or "R" needs a height above 0 and no more than 60. A blank or non-numeric height
            ' gives Val 0 and is reported, as is "75"; "12" passes.
            Case "4", "04", "7", "9", "07", "09", "15", "66", "80"
                If Trim(RemNull(Desc.SurfSetPhrase)) = "!" Then
                    tempstr = "!"
                Else
                    tempstr = Space(32)
                End If
                If Desc.RFP = "P" Then
                    If Val(Desc.RFPHeight) > 60 Or Val(Desc.RFPHeight) = 0 Then
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Check fpr height")
                    End If
                End If
                If Desc.RFP = "R" Then
                    If Val(Desc.RFPHeight) > 60 Or Val(Desc.RFPHeight) = 0 Then
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Check fpr height")
                    End If
                End If

            ' This Case is a string range. "30", "35" and "41" fall inside it, but "3" sorts
            ' before "30" and "5" sorts after "41", so both fall outside. The phrase checks below
            ' form a chain, and only the first that matches is reported.
            Case "30" To "41"
                tempstr = Trim(RemNull(Desc.SurfSetPhrase))
                If tempstr = "" Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Setting phrase required!")
                Else
                    ' "CONC " needs a following blank, so a word such as "CONCORD" is not caught
                    ' by it.
                    If InStr(tempstr, "CONCRETE") > 0 Or InStr(tempstr, "CONC ") > 0 Then
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Remove the word 'CONCRETE' or 'CONC'")
                    Else
                        ' "BRIDGE" can appear anywhere in the phrase. SurfSet is trimmed before
                        ' comparing it with "36" and "38".
                        If InStr(tempstr, "BRIDGE") > 0 And (Trim(Desc.SurfSet) <> "36" And Trim(Desc.SurfSet) <> "38") Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Use SET CLASS 36 or 38 for bridges")
                        Else
                            If InStr(tempstr, "DOUBLE BOX CULVERT") > 0 Or InStr(tempstr, "TRIPLE BOX CULVERT") > 0 Then
                                ' A double or triple box culvert is flagged only when SurfSet is
                                ' exactly "32" untrimmed.
                                If Desc.SurfSet = "32" Then
                                    If blnUsePid Then
                                        Print(F4, Desc.Pid)
                                    Else
                                        Print(F4, Desc.SSNum)
                                    End If
                                    PrintLine(F4, "  Use SET CLASS 34")
                                End If
                            End If
                        End If
                    End If
                End If

            ' A blank setting class is an error only for categories "D" and "R".
            Case ""

                If Desc.SurfCat = "D" Or Desc.SurfCat = "R" Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Setting class required!")
                End If
        End Select
        ' A positive sleeve depth combined with class "49" is reported.
        If Val(Desc.SleeveDepth) > 0 And Desc.SurfSet = "49" Then
            If blnUsePid Then
                Print(F4, Desc.Pid)
            Else
                Print(F4, Desc.SSNum)
            End If
            PrintLine(F4, "  Setting class should be 59")
        End If
        ' Any setting class with a positive Val needs a stability code. A blank or non-numeric
        ' class gives 0 and skips this rule.
        If (Val(Desc.SurfSet)) > 0 And Trim(RemNull(Desc.StabOver)) = "" Then
            If blnUsePid Then
                Print(F4, Desc.Pid)
            Else
                Print(F4, Desc.SSNum)
            End If
            PrintLine(F4, "  Stability code required!")
        End If

        ' TSTAMP must not have embedded blanks unless it is a double date
        tstamp = Trim(RemNull(Desc.Stamping))
        ' Marker takes the last five characters of the stamping. If they are a blank followed by
        ' four characters that isValidDate accepts, Marker keeps those four; otherwise it becomes
        ' empty. Example: "SMITH 1934" gives " 1934", so Marker is "1934" if isValidDate accepts
        ' it, while "SMITH1934" gives "H1934" and an empty Marker.
        Marker = Microsoft.VisualBasic.Right(tstamp, 5)
        If (Microsoft.VisualBasic.Left(Marker, 1) = " ") And isValidDate(Mid(Marker, 2)) Then
            Marker = Mid(Marker, 2)
        Else
            Marker = ""
        End If
        ' A missing stamping is reported only when the history mentions "STAMP" and the mark is
        ' category "D" or type "F". Every other case takes the Else branch, including a blank
        ' stamping with no "STAMP" in the history, where neither inner test applies.
        If tstamp = "" And InStr(Desc.HistoricalText, "STAMP") > 0 Then
            If Desc.SurfCat = "D" Or Desc.SurfMkr = "F" Then
                If blnUsePid Then
                    Print(F4, Desc.Pid)
                Else
                    Print(F4, Desc.SSNum)
                End If
                PrintLine(F4, "  No stamping")
            End If
        Else
            If tstamp = "!" Then
                ' A stamping of "!" jumps straight to the underground checks. This skips the
                ' character, mark-type and reset checks for the stamping.
                GoTo CheckHdr
            ElseIf tstamp <> "" Then
                badchars = ""
                intStampLen = Len(tstamp)
                ' Each character's code comes from Asc, and any code not in the allowed list is
                ' appended to badchars in order. Example: "AB-1 #2" collects "#" (35), so the
                ' message ends in "#". Lowercase letters (97 to 122) are collected too.
                For jj = 1 To intStampLen
                    k = Asc(Mid(tstamp, jj, 1))
                    Select Case k
                        ' allowed chars: ascii 32 (blank), 38 (&), 40 ((), 41 ()), 43 (+) to 47 (/), 48 (0) to 57 (9), 61 (=), 65 (A) to 90 (Z), 95 (_)
                        Case 32, 38, 40, 41, 43 To 47, 48 To 57, 61, 65 To 90, 95
                        Case Else
                            badchars = badchars & Mid(tstamp, jj, 1)
                    End Select
                Next jj
                ' Only the first matching branch of this chain is reported. For a "CGS" or "NGS"
                ' logo, the logo branch is entered whether or not its dash rule fires, so the
                ' double-blank and VERT/HORZ checks never run for those logos.
                If badchars <> "" Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Bad characters found In stamping! - " & badchars)
                ElseIf InStr(tstamp, "STAMPED") > 0 Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  STAMPED found In stamping")
                ElseIf Trim(RemNull(Desc.LogoAgcyCode)) = "CGS" Or Trim(RemNull(Desc.LogoAgcyCode)) = "NGS" Then
                    If Desc.SurfMkr = "DB" Or Desc.SurfMkr = "DV" Then
                        If InStr(tstamp, "-") > 0 Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  BM stamping usually does Not contain a dash")
                        End If
                    End If
                    ' Stamping must contain no more than one embedded blank
                ElseIf InStr(tstamp, "  ") > 0 Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Stamping contains embedded Double blanks")
                ElseIf InStr(tstamp, "VERT ") > 0 Or InStr(tstamp, "HORZ ") > 0 Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Check disk type")
                End If
                ' This check runs for every non-blank stamping that is not "!", regardless of the
                ' chain above. "A" To "Z" is a string range, so single letters and codes sorting
                ' between them pass. A numeric code such as "12" sorts before "A" and is reported.
                Select Case Desc.SurfMkr
                    Case "A" To "Z", "DA", "DB", "DD", "DE", "DG", "DH", "DJ", "DK", "DM", "DO", "DP", "DQ",
                         "DR", "DS", "DT", "DU", "DV", "DW"
                    Case "DZ" ' Datum points
                    Case Else
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Stamping not allowed for mark type " & Desc.SurfMkr)
                End Select
                ' When isTwoDates accepts the stamping, the designation is expected to contain
                ' "RESET". Without it, the line asks whether the mark was reset.
                If isTwoDates(tstamp) Then
                    If InStr(Desc.Designation, "RESET") = 0 Then
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Is mark reset? ")
                    End If
                End If
            End If
        End If
        ' Underground mark
CheckHdr:
        ' The label is reached both by the jump and by falling through, so these checks run for
        ' every record. All of them require a non-blank underground mark.
        If Trim(RemNull(Desc.UdgMkr)) <> "" Then
            ' If the underground mark is not blank, the underground setting class should be non-blank
            Select Case Desc.SurfSet
                ' These surface setting classes, matched untrimmed, do not allow a sub-surface
                ' mark at all.
                Case "36", "38", "41", "46", "49", "59"
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Sub-surface mk not allowed with setting class " & Desc.SurfSet)
            End Select
            ' A blank underground setting gives only the "required" message. The pairing checks
            ' below need a setting class to test.
            If Trim(RemNull(Desc.UdgSet)) = "" Then
                If blnUsePid Then
                    Print(F4, Desc.Pid)
                Else
                    Print(F4, Desc.SSNum)
                End If
                PrintLine(F4, "  Sub-surface setting Class required.")
            Else
                ' The allowed underground pairings depend on the trimmed surface mark code.
                Select Case Trim(RemNull(Desc.SurfMkr))
                    Case "DD"
                        ' MarkDD's cannot have underground marks with MkCode of Z or setting class of 0 because of PDGS code (1/19/22)
                        ' MarkDD's can have women markers (MkCode DO) in inscribed X's
                        If Trim(RemNull(Desc.UdgMkr)) = "Z" Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Sub-surface mk type (" & Desc.UdgMkr & ")")
                        End If
                        ' "0" is compared after trimming, while "00" is compared untrimmed.
                        If Trim(RemNull(Desc.UdgSet)) = "0" Or Desc.UdgSet = "00" Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Sub-surface mk Set Class (" & Desc.UdgSet & ")")
                        End If
                    Case "DS", "DH", "DB"
                        If Trim(RemNull(Desc.UdgMkr)) = "Z" Or Desc.UdgMkr = "DD" Or Desc.UdgMkr = "DO" Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Sub-surface mk type (" & Desc.UdgMkr & ")")
                        End If
                        If Trim(RemNull(Desc.UdgSet)) = "0" Or Desc.UdgSet = "00" Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Sub-surface mk Set Class (" & Desc.UdgSet & ")")
                        End If
                    ' "00" To "95" is a string range covering two-digit numeric codes such as
                    ' "12". The outer test already guarantees a non-blank underground mark, so
                    ' every "I", "F" or numeric surface code reaching here is reported.
                    Case "I", "F", "00" To "95"
                        If Trim(RemNull(Desc.UdgMkr)) <> "" Then
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Sub-surface mk Not allowed With (" & Desc.SurfMkr & ")")
                        End If
                End Select
                ' The "M" To "P" string range admits "N" and "O". A blank underground magnetic
                ' code is accepted.
                Select Case Trim(RemNull(Desc.UdgMag))
                    Case "A", "B", "H", "I", "M" To "P", "R", "S", "T", ""
                    Case Else
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Underground magnetic code [" & Desc.UdgMag & "] is invalid.")
                End Select
                ' Each underground mark type has its own list of allowed Val(UdgSet) values. A
                ' non-numeric setting gives 0 and passes wherever 0 is listed. Example: "C" with
                ' "15" is reported, while "C" with "65" passes. An underground code not listed in
                ' any Case is reported as an invalid type.
                Select Case Trim(RemNull(Desc.UdgMkr))
                    Case "A", "B", "DD", "DH", "DO", "P", "W", "Z"  ' special grav mks
                        Select Case Val(Desc.UdgSet)
                            Case 0, 2, 4, 15, 16, 17, 65, 66, 80
                            Case Else
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Invalid sub-surface setting (" & Desc.UdgSet & ") with (" & Desc.UdgMkr & ")")
                        End Select
                    Case "C", "N", "Q", "R", "S", "X"
                        Select Case Val(Desc.UdgSet)
                            Case 0, 2, 4, 65, 66, 80
                            Case Else
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Invalid sub-surface setting (" & Desc.UdgSet & ") with (" & Desc.UdgMkr & ")")
                        End Select
                    Case "DB", "DE", "DR", "DS", "DZ"
                        Select Case Val(Desc.UdgSet)
                            Case 0, 4, 15, 16, 17, 65, 66, 80
                            Case Else
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Invalid sub-surface setting (" & Desc.UdgSet & ") with (" & Desc.UdgMkr & ")")
                        End Select
                    Case "E", "G", "J", "K", "V", "Y"
                        Select Case Val(Desc.UdgSet)
                            Case 0, 2, 4
                            Case Else
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Invalid sub-surface setting (" & Desc.UdgSet & ") with (" & Desc.UdgMkr & ")")
                        End Select
                    Case "H", "O"
                        Select Case Val(Desc.UdgSet)
                            Case 0, 4, 65, 66, 80
                            Case Else
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Invalid sub-surface setting (" & Desc.UdgSet & ") with (" & Desc.UdgMkr & ")")
                        End Select
                    ' Type "I" omits 0 from its list, so a setting of "0", or one that is
                    ' non-numeric, is reported.
                    Case "I"
                        Select Case Val(Desc.UdgSet)
                            Case 2, 4, 15, 16, 17, 65, 66, 80
                            Case Else
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Invalid sub-surface setting (" & Desc.UdgSet & ") with (" & Desc.UdgMkr & ")")
                        End Select
                    ' Type "L" accepts 0, 65 and 66, split across two Case arms that both write
                    ' nothing.
                    Case "L"
                        Select Case Val(Desc.UdgSet)
                            Case 0, 65
                            Case 66
                            Case Else
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Invalid sub-surface setting (" & Desc.UdgSet & ") with (" & Desc.UdgMkr & ")")
                        End Select
                    Case "M"
                        Select Case Val(Desc.UdgSet)
                            Case 0, 2, 4, 66, 80
                            Case Else
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Invalid sub-surface setting (" & Desc.UdgSet & ") with (" & Desc.UdgMkr & ")")
                        End Select
                    Case "T"
                        Select Case Val(Desc.UdgSet)
                            Case 0, 65, 66, 80
                            Case Else
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Invalid sub-surface setting (" & Desc.UdgSet & ") with (" & Desc.UdgMkr & ")")
                        End Select
                    Case "U"
                        Select Case Val(Desc.UdgSet)
                            Case 0, 2, 4, 65, 66
                            Case Else
                                If blnUsePid Then
                                    Print(F4, Desc.Pid)
                                Else
                                    Print(F4, Desc.SSNum)
                                End If
                                PrintLine(F4, "  Invalid sub-surface setting (" & Desc.UdgSet & ") with (" & Desc.UdgMkr & ")")
                        End Select
                    Case Else
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Invalid sub-surface mark type")
                End Select
            End If
        End If

        ' Logo
        If Desc.SurfCat = "L" Then
            ' For landmark category "L", any non-blank logo is reported.
            If Trim(RemNull(Desc.LogoAgcyCode)) <> "" Then
                If blnUsePid Then
                    Print(F4, Desc.Pid)
                Else
                    Print(F4, Desc.SSNum)
                End If
                PrintLine(F4, "  Logo Not allowed For landmark")
            End If
        ElseIf Desc.SurfCat = "D" Then
            ' For category "D", the trimmed logo is checked by ChkOrganCode. The result then goes
            ' through a chain of three tests: invalid logo, "CGS" origin mismatch, and "NGS"
            ' origin mismatch. Only the first that matches is reported.
            LogoAgcyCode = Trim(RemNull(Desc.LogoAgcyCode))
            ' Logo must be valid
            If Not ChkOrganCode(LogoAgcyCode) Then
                If blnUsePid Then
                    Print(F4, Desc.Pid)
                Else
                    Print(F4, Desc.SSNum)
                End If
                PrintLine(F4, "  Invalid logo (" & Desc.LogoAgcyCode & ")")
            ElseIf Trim(Desc.MonAgcySymbol) = "CGS" And LogoAgcyCode <> "CGS" Then
                ' Logo does Not match originating agency
                If blnUsePid Then
                    Print(F4, Desc.Pid)
                Else
                    Print(F4, Desc.SSNum)
                End If
                PrintLine(F4, "  Check logo (" & Desc.LogoAgcyCode & ")")
            ElseIf Trim(Desc.MonAgcySymbol) = "NGS" And LogoAgcyCode <> "NGS" Then
                ' Logo does Not match originating agency
                If blnUsePid Then
                    Print(F4, Desc.Pid)
                Else
                    Print(F4, Desc.SSNum)
                End If
                PrintLine(F4, "  Check logo (" & Desc.LogoAgcyCode & ")")
            End If
            ' This test is separate from the chain above. A blank logo with a "CGS" or "NGS"
            ' origin asks for a logo check. A non-blank logo on one of the listed mark types is
            ' reported as not allowed.
            If LogoAgcyCode = "" Then
                ' Logo required with mark cat D and
                ' originating agency in (CGS, NGS)
                If Trim(Desc.MonAgcySymbol) = "CGS" Or Trim(Desc.MonAgcySymbol) = "NGS" Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Check logo")
                End If
                ' Logo not allowed on specific mark classes
            Else
                Select Case Desc.SurfMkr
                    Case "B", "E", "G", "H", "J", "Q", "R", "S", "T", "W"
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Logo not allowed with mark type " & Desc.SurfMkr)
                End Select
            End If
        ElseIf Desc.SurfCat = "O" Then
            ' For category "O", a logo of "!" skips all checks. A forbidden mark type is reported
            ' first, and ChkOrganCode is consulted only when the mark type allows a logo.
            If Trim(RemNull(Desc.LogoAgcyCode)) = "!" Then
            ElseIf Trim(RemNull(Desc.LogoAgcyCode)) <> "" Then
                Select Case Trim(RemNull(Desc.SurfMkr))
                    Case "B", "G", "H", "L", "M", "N", "O", "Q", "R", "S", "T", "W", "X", "Y", "Z"
                        If blnUsePid Then
                            Print(F4, Desc.Pid)
                        Else
                            Print(F4, Desc.SSNum)
                        End If
                        PrintLine(F4, "  Logo Not allowed with mark type " & Desc.SurfMkr)
                    Case Else
                        LogoAgcyCode = Trim(RemNull(Desc.LogoAgcyCode))
                        If Not ChkOrganCode(LogoAgcyCode) Then
                            ' Invalid logo
                            If blnUsePid Then
                                Print(F4, Desc.Pid)
                            Else
                                Print(F4, Desc.SSNum)
                            End If
                            PrintLine(F4, "  Invalid logo (" & Desc.LogoAgcyCode & ")")
                        End If
                End Select
            End If
        End If
        ' This is the only place where the routine modifies Desc. For a destroyed station, a blank
        ' MonDate or MonAgcySymbol is filled from the recovery values. The earlier date and agency
        ' checks have already read the unfilled fields; callers see the filled ones.
        If Desc.Condition = "Z" Then
            ' MonDate and MonAgcySymbol must be non blank when Station Condition is Z (station destroyed)
            If Trim(RemNull(Desc.MonDate)) = "" Then Desc.MonDate = Desc.RcvrDate
            If Trim(RemNull(Desc.MonAgcySymbol)) = "" Then Desc.MonAgcySymbol = Desc.RcvrAgcySymbol
        End If
        ' A reset designation on a "DH" or "DS" mark whose HSource is "S" or "O" raises the
        ' observation question.
        If InStr(Desc.Designation, "RESET") > 0 Then
            If Desc.SurfMkr = "DH" Or Desc.SurfMkr = "DS" Then
                If Desc.HSource = "S" Or Desc.HSource = "O" Then   ' uncorrected data
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Move obs?")
                End If
            End If
        End If

        ' Position must be present
        If Trim(RemNull(Desc.Latitude)) = "" Or Trim(RemNull(Desc.Longitude)) = "" Then
            ' The position is reported missing when either coordinate is blank after trimming.
            If blnUsePid Then
                Print(F4, Desc.Pid)
            Else
                Print(F4, Desc.SSNum)
            End If
            PrintLine(F4, "  No NAD 83 position")
        End If
        ' HistoricalText cannot be blank
        If Trim$(RemNull(Desc.HistoricalText)) = "" Then
            If blnUsePid Then
                Print(F4, Desc.Pid)
            Else
                Print(F4, Desc.SSNum)
            End If
            PrintLine(F4, "  No history found")
        Else
            ' Two conditions are needed: the dash, blank line and "IN " sequence must appear, and
            ' the history must contain ". AT" or ".  AT" anywhere. The two forms are tested
            ' separately because ".  AT" does not contain ". AT". Example: a dash line, then "IN
            ' THE WALL", plus "MARK.  AT THE" elsewhere in the text, gives "Check historical
            ' text".
            If InStr(Desc.HistoricalText, DsgnStr & "IN ") > 0 Then
                ' check for proper allowed preposition following Reference Mark, Witness Post, etc.
                If InStr(Desc.HistoricalText, ".  AT") > 0 Or
                    InStr(Desc.HistoricalText, ". AT") > 0 Then
                    If blnUsePid Then
                        Print(F4, Desc.Pid)
                    Else
                        Print(F4, Desc.SSNum)
                    End If
                    PrintLine(F4, "  Check historical text")
                End If
            End If
        End If
    End Sub

End Module
