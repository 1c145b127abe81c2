' Builds description records from three pipe-delimited string arrays and writes one record per
' PID, and also cleans recovery text by stripping stock phrases. For each entry of arrPids,
' CreateDescFromArrayData resets the shared Desc structure. It then fills Desc from the matching
' IDB row (mark and position fields), the first IDBV row for that PID (elevation fields) and every
' IDBText row for it (history), and passes it to WriteRecord while frmMain's progress bar and
' status bar track the loop. Desc, gblCountry and gblState are module-wide state, so
' ClearDescVariable must run before each record is filled. RemoveStockPhrases edits its argument
' in place and can also set Desc.RcvrAgcySymbol.
Imports VB = Microsoft.VisualBasic

Partial Module modWriteDesc

    Public Sub CreateDescFromArrayData(strDesFName As String, ByRef arrPids() As String, ByRef arrIDBData() As String, ByRef arrIDBVData() As String, ByRef arrIDBText() As String, ByRef ErrMsg As String)
        Dim blnNewDesc As Boolean
        Dim i As Integer, j As Integer
        Dim strText As String = ""
        Dim strPid As String = ""
        Dim arrTempData(0) As String

        ' The bar's Value is set to the loop index, so it reaches Maximum on the last PID when
        ' arrPids starts at index 0.
        frmMain.PB.Maximum = UBound(arrPids)
        frmMain.PB.Visible = True
        frmMain.sbStatusBar.Items(0).Text = "Inserting data into new .des file..."
        Application.DoEvents()

        For i = LBound(arrPids) To UBound(arrPids)
            frmMain.PB.Value = i
            ClearDescVariable()
            ' For an entry whose characters 8 to 11 are "0012", SS is 12; a non-numeric slice
            ' gives 0 through Val.
            Dim SS% = CInt(Val(Mid(arrPids(i), 8, 4)))
            strPid = Left(arrPids(i), 6)
            ' Entries whose first six characters fail the PID check produce no record at all.
            If Not isValidPID(strPid) Then Continue For
            ' This is a linear search; each IDB row must split into at least five fields, or
            ' reading element 4 throws. If nothing matches, arrTempData is left holding the last
            ' row scanned.
            For j = LBound(arrIDBData) To UBound(arrIDBData)
                arrTempData = Split(arrIDBData(j), "|")
                If arrTempData(4) = strPid Then Exit For
            Next
            If UBound(arrTempData) >= 37 Then  'Make sure record has all its data fields whether they have values or not.
                ' Because a failed search leaves the last row in arrTempData, this comparison
                ' keeps another PID's fields out of the record.
                If arrTempData(4) = strPid Then 'Make sure PID is there
                    ' SS is padded back to four digits, so 12 becomes "0012".
                    Desc.SSNum = Format(SS, "0000")
                    Desc.DRCode = "R"
                    Desc.RecCode = "M"
                    Desc.Designation = arrTempData(2)
                    Desc.VMNum = arrTempData(3)
                    Desc.Pid = arrTempData(4)
                    Desc.AliasName = arrTempData(5)
                    Desc.Country = arrTempData(6)
                    ' The globals keep the last record's country and state after the loop ends.
                    gblCountry = Desc.Country
                    Desc.State = arrTempData(7)
                    gblState = Desc.State
                    Desc.County = arrTempData(8)
                    Desc.MonAgcySymbol = arrTempData(9)
                    Desc.MonDate = arrTempData(10)
                    Desc.RcvrDate = arrTempData(11)
                    Desc.RcvrAgcySymbol = arrTempData(12)
                    Desc.RcvrCOP = ""
                    Desc.Condition = arrTempData(13)
                    Desc.Satellite = arrTempData(14)
                    Desc.SurfMkr = arrTempData(15)
                    GetMonCatCode(Desc.SurfMkr, Desc.SurfCat)
                    Desc.SurfMag = arrTempData(16)
                    Desc.StabOver = arrTempData(17)
                    ' Val plus Format normalises the setting code to two digits, e.g. "7" becomes
                    ' "07" and an empty field becomes "00".
                    Desc.SurfSet = Format(Val(arrTempData(18)), "00")
                    ' The setting phrase is kept only for codes 30 through 41; "35" keeps field
                    ' 19, while "29" or "42" clears it.
                    If Val(Desc.SurfSet) > 29 And Val(Desc.SurfSet) < 42 Then
                        Desc.SurfSetPhrase = arrTempData(19)
                    Else
                        Desc.SurfSetPhrase = ""
                    End If
                    Desc.LogoAgcyCode = arrTempData(20)
                    Desc.Stamping = arrTempData(21)
                    Desc.UdgMkr = arrTempData(22)
                    Desc.UdgMag = arrTempData(23)
                    Desc.UdgStab = arrTempData(24)
                    Desc.UdgSet = arrTempData(25)
                    Desc.UdgSetDate = arrTempData(26)
                    Desc.RPDepth = arrTempData(27)
                    Desc.SleeveDepth = arrTempData(28)
                    ' Mid from position 2 drops the first character of the NAD27 values, while
                    ' lines below keep that character as the hemisphere for the current
                    ' coordinates.
                    Desc.Lat27 = Mid(arrTempData(29), 2)
                    Desc.Lon27 = Mid(arrTempData(30), 2)
                    Desc.Hemi1 = Left(arrTempData(31), 1)
                    Desc.Latitude = Mid(arrTempData(31), 2)
                    Desc.Hemi2 = Left(arrTempData(32), 1)
                    Desc.Longitude = Mid(arrTempData(32), 2)
                    ' The horizontal datum is fixed at "83" whatever the input row holds.
                    Desc.HDat = "83"
                    Desc.HSource = arrTempData(33)
                    Desc.HOrder = arrTempData(34)
                    Desc.HTech = arrTempData(35)
                    Desc.RFP = arrTempData(36)
                    Desc.RFPHeight = arrTempData(37)
                    ' An empty height gives two spaces rather than an empty string, so the units
                    ' field keeps its width.
                    If arrTempData(37) <> "" Then Desc.RFPUnits = "CM" Else Desc.RFPUnits = "  "
                End If


            End If

            'Pull Elevation section of record from IDBV data
            For j = LBound(arrIDBVData) To UBound(arrIDBVData)
                ' The prefix test avoids splitting unrelated rows. Only the first row starting
                ' with this PID is used, because Exit For runs even when that row fails the
                ' field-count test.
                If Left(arrIDBVData(j), 6) = strPid Then
                    arrTempData = Split(arrIDBVData(j), "|")
                    ' Exactly 15 fields are required; a row with more or fewer leaves the
                    ' elevation fields as ClearDescVariable set them.
                    If UBound(arrTempData) = 14 Then
                        If arrTempData(0) = strPid Then
                            Desc.OHt = arrTempData(2)
                            Desc.VSource = arrTempData(3)
                            Desc.VDatum = arrTempData(5)
                            Desc.VOrder = arrTempData(12)
                            Desc.VClass = arrTempData(13)
                            ' The gravity value is multiplied by 1000 before formatting, e.g.
                            ' "0.0123" becomes 12.3 and is passed to Fmt with one decimal place.
                            If arrTempData(14) <> "" Then
                                Dim dGrav As Double
                                dGrav = Val(arrTempData(14))
                                dGrav = dGrav * 1000
                                Desc.ModGrav = Fmt(dGrav, "#####0.0")
                            End If
                        End If
                    End If
                    Exit For
                End If
            Next

            ' The history text is rebuilt from empty for each PID, so nothing carries over from
            ' the previous record.
            strText = ""
            For j = LBound(arrIDBText) To UBound(arrIDBText)
                If Left(arrIDBText(j), 6) = strPid Then
                    arrTempData = Split(arrIDBText(j), "|")
                    ' Every matching text row is appended in array order as a dashed header with
                    ' date, condition, agency and COP, followed by a blank line. Each such row
                    ' must split into at least six fields.
                    strText = strText & "---------- Report Date: " & arrTempData(1) & "  Cond: " & arrTempData(2)
                    strText = strText & "  Agency: " & arrTempData(3) & "  COP: " & arrTempData(4) & " ----------" & vbCrLf & vbCrLf
                    ' The body text and its two trailing blank lines are added only when the body
                    ' is non-empty, so a header-only report stays compact.
                    If arrTempData(5) <> "" Then
                        strText = strText & arrTempData(5) & vbCrLf & vbCrLf & vbCrLf
                    End If
                End If
            Next
            ' Right keeps the last 4900 characters, so the earliest-appended reports are cut
            ' first; a 5000-character history loses its first 100 characters.
            If Len(strText) <= 4900 Then
                Desc.HistoricalText = strText
            Else
                Desc.HistoricalText = Right(strText, 4900)
            End If

            ' A non-empty ErrMsg from WriteRecord ends the whole run, leaving the remaining PIDs
            ' unwritten and the progress bar still visible.
            WriteRecord(strDesFName, SS, blnNewDesc, ErrMsg)
            If ErrMsg <> "" Then
                Exit Sub
            End If
            frmMain.PB.Value = i
        Next

    End Sub

    ''' <summary>
    ''' Normalises a recovery text in place. It trims it, drops one trailing line break and ensures
    ''' a final period, then blanks texts that consist only of a stock phrase and removes stock
    ''' phrases embedded in longer text.
    ''' </summary>
    Public Sub RemoveStockPhrases(ByRef strDescText As String)
        strDescText = Trim(RemNull(strDescText))
        If Right(strDescText, 2) = vbCrLf Then
            strDescText = Left(strDescText, Len(strDescText) - 2)
        End If

        ' The added period lets the Select Case list match on the full sentence, e.g. "RAD"
        ' becomes "RAD." and is then blanked.
        If strDescText <> "" And Right(strDescText, 1) <> "." Then strDescText = strDescText & "."

        ' Matching is on the whole string only; the misspellings listed match texts that use those
        ' spellings exactly.
        Select Case strDescText
            Case "AS DESCRIBED."
                strDescText = ""
            Case "DESCRIPTION ADEQUATE."
                strDescText = ""
            Case "DESCRIPTION ADEQUATE FOR RECOVERY."
                strDescText = ""
            Case "DIRECTIONS ARE GOOD."
                strDescText = ""
            Case "THE STATION WAS RECOVERED AS DESCRIBED IN GOOD CONDTION."
                strDescText = ""
            Case "THE SURVEY MARK WAS RECOVERED AS DESCRIBED."
                strDescText = ""
            Case "STATION RECOVERED AS DESCRIBED IN GOOD CONDTION."
                strDescText = ""
            Case "STATION RECOVERED IN GOOD CONDITION."
                strDescText = ""
            Case "RECOVERED AS DESCRIBED IN GOOD CONDTION."
                strDescText = ""
            Case "RECOVERED AS DESCRIBED.", "RAD.", "RECOVERED AS DESCRIBED IN GOOD CONDITION."
                strDescText = ""
            Case "RECOVERED IN GOOD CONDITION.", "RECOVERED IN GOOD CONDITION AS DESCRIBED.", "RECOVERD GOOD CONDITION.", "RECOVERED IN GOOD CONDITION AND AS DESCRIBED."
                strDescText = ""
            Case "RECOVED IN GOOD CONDITION AND AS DESCRIBED."
                strDescText = ""
            Case "THE STATION WAS RECOVERED AS DESCRIBED."
                strDescText = ""
            Case "STATION RECOVERED AS DESCRIBED.", "RECOVERED UNDISTURBED."
                strDescText = ""
            Case "THE MARK WAS RECOVERED AS DESCRIBED.", "MARK WAS RECOVERED AS DESCRIBED."
                strDescText = ""
            Case "THE MARK WAS RECOVERED AS DESCRIBED IN GOOD CONDITION."
                strDescText = ""
            Case "INFORMATION WAS SUFFICIENT FOR RECOVERY."
                strDescText = ""
            Case "MARK FOUND IN GOOD CONDITION.", "THE MARK WAS FOUND IN GOOD CONDITION."
                strDescText = ""
            Case "MARK FOUND AS DESCRIBED IN GOOD CONDITION.", "MARK FOUND AS DESCRIBED."
                strDescText = ""
            Case "MARK RECOVERED AS DESCRIBED IN GOOD CONDTION."
                strDescText = ""
            Case "MARK RECOVERED IN GOOD CONDTION.", "MARK WAS RECOVERED IN GOOD CONDITION AS DESCRIBED."
                strDescText = ""
            Case "MARK RECOVERED AS DESCRIBED."
                strDescText = ""
            Case "THE STATION WAS RECOVERED IN POOR CONDTION."
                strDescText = ""
            Case "STATION RECOVERED IN POOR CONDTION.", "STATION WAS RECOVERED IN GOOD CONDITION AS DESCRIBED."
                strDescText = ""
            Case "RECOVERED IN POOR CONDITION."
                strDescText = ""
            Case "FOUND AS DESCRIBED."
                strDescText = ""
            Case "FOUND STATION IN GOOD CONDITION AS DESCRIBED.", "FOUND MONUMENT IN GOOD CONDITION AS DESCRIBED."
                strDescText = ""
            Case "FOUND STATION IN GOOD CONDITION.", "FOUND IN POOR CONDITION."
                strDescText = ""
            Case "FOUND IN GOOD CONDITION.", "FOUND IN GOOD CONDITION AS DESCRIBED."
                strDescText = ""
        End Select

        ' From here on, phrases are cut from inside longer text and the surrounding text is kept.
        strDescText = Replace(strDescText, "RECOVERED AS DESCRIBED WITH THE FOLLOWING ADDITIONS.", "")
        strDescText = Replace(strDescText, "RECOVERED AS DESCRIBED WITH THE FOLLOWING ADDITION.", "")
        strDescText = Replace(strDescText, "RECOVERED AS DESCRIBED WITH THE FOLLOWING UPDATES.", "")
        strDescText = Replace(strDescText, "RECOVERED AS DESCRIBED WITH THE FOLLOWING UPDATE.", "")
        strDescText = Replace(strDescText, "RECOVERED AS DESCRIBED WITH THE FOLLOWING UPDATES.", "")
        strDescText = Replace(strDescText, "ADD TO THE DESCRIPTION,", "")
        strDescText = Replace(strDescText, "ADD TO DESCRIPTION,", "")
        strDescText = Replace(strDescText, "PHOTOS ARE AVAILABLE.", "")
        ' The form without a period runs after the one with it, so a phrase ending in a period is
        ' removed together with that period.
        strDescText = Replace(strDescText, "PHOTOS ARE AVAILABLE", "")
        ' The lead-in to new directions is replaced by a blank line, so what follows starts a new
        ' paragraph.
        strDescText = Replace(strDescText, "A NEW TO REACH FOLLOWS.", vbCrLf & vbCrLf)
        strDescText = Replace(strDescText, "AN ADDITIONAL TO REACH FOLLOWS.", vbCrLf & vbCrLf)
        strDescText = Replace(strDescText, "AN ALTERNATIVE TO REACH FOLLOWS.  ", vbCrLf & vbCrLf)
        strDescText = Replace(strDescText, "RECOVERY NOTE DESCRIPTION SHOULD READ", "")

        ' Longer dash runs are removed first; taking "ADD-" first would turn "ADD---" into a
        ' leftover "--".
        strDescText = Replace(strDescText, "ADD---", "")
        strDescText = Replace(strDescText, "ADD--", "")
        strDescText = Replace(strDescText, "ADD-", "")
        ' This exact text is blanked, and it also marks the shared record's recovering agency as a
        ' geocacher.
        If strDescText = "REPORT SUBMITTED BY GEOCACHER." Then
            strDescText = ""
            Desc.RcvrAgcySymbol = "GEOCAC"
        End If

        ' The prefixes include two trailing spaces, and each Mid start is the literal's length
        ' plus one, so only the text after the stock sentence is kept.
        If Left(strDescText, 30) = "RECOVERED IN GOOD CONDITION.  " Then
            strDescText = Mid(strDescText, 31)
        ElseIf Left(strDescText, 30) = "RECOVERED IN POOR CONDITION.  " Then
            strDescText = Mid(strDescText, 31)
        ElseIf Left(strDescText, 21) = "MARK WAS DESTROYED.  " Then
            strDescText = Mid(strDescText, 22)
        End If
        If Left(strDescText, 1) = "," Then strDescText = Mid(strDescText, 2)
        ' A lone period arises when the removals leave only the period added earlier, e.g.
        ' "ADD---" becomes "ADD---." and then ".".
        If strDescText = "." Then strDescText = ""
        ' Periods left at the start of a line after a removed phrase are dropped together with the
        ' line break before them.
        strDescText = Replace(strDescText, vbCrLf & ".", "")

    End Sub

End Module
