' Fills the module-level Desc record for one station from a datasheet held as an array of
' fixed-column text lines. GetDsht scans forward from PidStart and acts only on lines whose
' characters 2–7 equal Pid. It dispatches first on the record-type character in column 8, then on
' an eight-character key in columns 9–16. The Pos, El, Hdr and Tx flags decide which groups of
' fields are written, so a caller can fill position, elevation, header and narrative data with
' different flag settings. Failures come back as text in ErrMsg rather than as raised errors.
Partial Module modWriteDesc

    ''' <summary>
    ''' Reads the block of lines for one station and writes its values into Desc, whose fields
    ''' persist between calls. Only the fields reset below are cleared, so anything else keeps
    ''' earlier values unless a matching line overwrites it. Most branches are gated by one flag:
    ''' Pos for position and ellipsoid data, El for vertical data, Hdr for mark and header data, and
    ''' Tx for narrative text and the recovery history string.
    ''' </summary>
    Public Sub GetDsht(ByRef Pid As String, ByRef arrDSht() As String,
                       ByRef PidStart As Integer, ByRef Pos As Boolean,
                       ByRef El As Boolean, ByRef Hdr As Boolean,
                       ByRef Tx As Boolean, ByRef ErrMsg As String)
        Dim SatRptDate As Date
        Dim Agcy As String = ""
        Dim AgcyGrp As String = ""
        Dim Found As Boolean
        Dim BoxScoreStr As String = ""
        Dim SpecSource As String = ""
        Dim j As Short
        Dim Date5 As String = ""
        Dim CoopAgChar As String = ""
        Dim RecYear As String = ""
        Dim CatCode As String = ""
        Dim StationName As String = ""
        Dim Zone As String = ""
        Dim Country As String = ""
        Dim Temp As String = ""
        Dim TempString As String = ""
        Dim TempString1 As String = ""
        Dim TempString2 As String = ""
        Dim Temp1 As String = ""
        Dim Temp2 As String = ""
        Dim RecDesc As String = ""
        Dim FoundDate As Date
        Dim Counter As Short
        Dim SetCode As Short
        Dim intPos As Short
        Dim i As Integer
        ' HistSub accumulates the narrative text and becomes HistoricalText after the loop.
        Dim HistSub As String = ""
        ' RecHist gets one 18-character record per HISTORY line, and the narrative branch later
        ' amends these records in place by their position.
        Dim RecHist As String = ""
        ' PrevRow and NextRow give one line of look-behind and look-ahead, because some sentences
        ' the code tests span two rows.
        Dim PrevRow As String = ""
        Dim NextRow As String = ""
        Dim dtDateAdjusted As Date
        ' ar holds the geoid model table that the GEOID H branch searches.
        Dim ar() As String

        ReDim ar(0)
        ' From here on, any runtime error jumps to ErrorHandler and leaves Desc with whatever
        ' fields were already written.
        On Error GoTo ErrorHandler
        ' FTA receives the GeoidModel.dat path under SupportFilePath along with ar. The lookup
        ' table has to be in place before the loop, because the GEOID H branch reads ar.
        If UBound(ar) = 0 Then FTA(SupportFilePath & "GeoidModel.dat", ar, Temp2, ErrMsg, False)
        ' These fields are reset on each call. Later branches either append to them (SpecCS,
        ' Application) or set them only under some conditions, so values from a previous station
        ' would otherwise remain.
        Desc.DRCode = "R"
        Desc.Epoch = ""
        Desc.HEpoch = ""
        ' Found turns True at the first line that carries Pid. After that, the first non-matching
        ' line ends the scan, so a station's lines must be contiguous in arrDSht.
        Found = False
        Desc.SpecCS = ""
        Desc.Application = ""
        Desc.AliasName = ""

        'loop through the document to get the data
        For i = PidStart To UBound(arrDSht)
            ' Rows before the station's block are read and skipped without ending the loop.
            TempString1 = arrDSht(i)
            ' On the last row NextRow is not updated, so it still holds that same row, assigned on
            ' the previous pass. When PidStart is already the last index, NextRow stays empty.
            If i < UBound(arrDSht) Then NextRow = arrDSht(i + 1)
            ' Hyperlink markup is stripped before any column is read, because every offset below
            ' assumes the plain fixed-column layout.
            If InStr(1, TempString1, "<a href") > 0 Then TempString1 = RemoveHyperlink(TempString1)
            TempString = Mid$(TempString1, 2, 6)

            If Mid$(TempString1, 2, 6) = Pid Then
                Found = True
                ' Column 8 selects the line type: a space for keyed header and history lines, '*'
                ' for datum values, '.' for sentences, ';' for zone lines, ':' for the station
                ' name, '|' for box-score rows, '_' for mark descriptors, '+' for the satellite
                ' report date, and an apostrophe for narrative text. Any other character is
                ' ignored.
                Select Case Mid(TempString1, 8, 1)

                    Case " "

                        ' The key includes its leading space and trailing padding, so each Case
                        ' string must match all eight characters exactly. For example, ' CBN    '
                        ' is a space, three letters and four spaces.
                        SpecSource = Mid$(TempString1, 9, 8)
                        Select Case SpecSource

                            Case " **This "
                                If InStr(TempString1, "subsidence") > 0 Then Desc.Subsidence = "Y"

                            Case " CBN    "
                                ' SpecCS gains one letter per matching header line, so a station
                                ' listed under two networks ends with both, e.g. 'B' then 'C'
                                ' gives 'BC'. The existing value is passed through RemNull and
                                ' Trim before the letter is appended.
                                If Hdr Then Desc.SpecCS = Trim(RemNull(Desc.SpecCS)) & "B"
                            Case " CORS   "
                                If Hdr Then Desc.SpecCS = Trim(RemNull(Desc.SpecCS)) & "C"

                            Case " FBN    "
                                If Hdr Then Desc.SpecCS = Trim(RemNull(Desc.SpecCS)) & "A"

                            Case " HT_MOD "
                                If Hdr Then Desc.SpecCS = Trim(RemNull(Desc.SpecCS)) & "H"

                            Case " PACS   "
                                If Hdr Then Desc.SpecCS = Trim(RemNull(Desc.SpecCS)) & "P"

                            Case " SACS   "
                                If Hdr Then Desc.SpecCS = Trim(RemNull(Desc.SpecCS)) & "S"

                            Case " TIDAL B"
                                If Hdr Then
                                    ' Application records whether T or W has already been added,
                                    ' so a second tidal or water-level line does not append the
                                    ' letter again. The network keys above have no such check.
                                    If InStr(1, Trim(RemNull(Desc.Application)), "T") = 0 Then
                                        Desc.SpecCS = Trim(RemNull(Desc.SpecCS)) & "T"
                                        Desc.Application = Trim(RemNull(Desc.Application)) & "T"
                                    End If
                                End If

                            Case " WATER L"
                                If Hdr Then
                                    If InStr(1, Trim(RemNull(Desc.Application)), "W") = 0 Then
                                        Desc.SpecCS = Trim(RemNull(Desc.SpecCS)) & "W"
                                        Desc.Application = Trim(RemNull(Desc.Application)) & "W"
                                    End If
                                End If

                            Case " DESIGNA"
                                If Hdr Then
                                    Desc.Designation = RemCrLfNull(Mid$(TempString1, 25, 40))
                                End If

                            Case " CORS_ID"
                                If Hdr Then Desc.CORSID = Mid(TempString1, 25, 4)

                            Case " PID    "
                                ' The PID line is read regardless of the flags, so Desc.Pid is
                                ' refreshed on every call that reaches it.
                                Desc.Pid = Mid$(TempString1, 25, 6)

                            Case " EPOCH D"
                                'Search Key search 4

                                If Pos Then Desc.Epoch = Mid(TempString1, 31, 9)

                            Case " LAPLACE"
                                ' Only lines with '-' in column 26 are taken. Other lines under
                                ' this key leave Laplace and DeflecYr unchanged.
                                If Pos And Mid(TempString1, 26, 1) = "-" Then
                                    Desc.Laplace = Mid(TempString1, 35, 6)
                                    Desc.DeflecYr = Mid(TempString1, 78, 2)
                                End If

                                'Search Key search 5

                            Case " GEOID H"
                                If Pos And Mid(TempString1, 26, 1) = "-" Then
                                    ' Characters 72–79 of the line are compared with characters
                                    ' 3–10 of each ar entry, and the first match's leading
                                    ' character becomes GModel. With no match, GModel keeps its
                                    ' prior value, while GHt and GSource are still set.
                                    For j = LBound(ar) To UBound(ar)

                                        If Mid(ar(j), 3, 8) = Mid(TempString1, 72, 8) Then
                                            Desc.GModel = Left(ar(j), 1)
                                            Exit For
                                        End If
                                    Next j
                                    Desc.GHt = Trim(Mid$(TempString1, 29, 13))

                                    'if it gets a geodetic geoid hgt it should
                                    'also get the agency code of this info
                                    '(It should always get NGS.  (A) should be
                                    'the agency code for NGS)
                                    Desc.GSource = "A"
                                End If

                            ' The three MEDIAN values are stored without checking any flag, so
                            ' each call that reaches a MEDIAN line overwrites them from columns
                            ' 56, 63 and 70.
                            Case " MEDIAN "
                                'Search Key search 6
                                Desc.LRAHorz = Mid(TempString1, 56, 4)
                                Desc.LRAEllip = Mid(TempString1, 63, 4)
                                Desc.LRADist = Mid(TempString1, 70, 7)

                            Case " DYNAMIC"
                                'only one is allowed to be stored so I am playing
                                'it safe with the (-)
                                If Pos And Mid(TempString1, 26, 1) = "-" Then Desc.DynHt = Mid(TempString1, 34, 8)
                                'Search Key search 4

                            Case " MODELED"
                                If Pos And Mid(TempString1, 26, 1) = "-" Then
                                    Temp2 = Mid(TempString1, 31, 9)
                                    ' Commas are removed so a value written with a thousands
                                    ' separator is stored as plain digits, e.g. '980,123.4'
                                    ' becomes '980123.4'.
                                    Desc.ModGrav = Replace(Temp2, ",", "")
                                End If

                            Case " OBS GRA"
                                If Pos And Mid(TempString1, 26, 1) = "-" Then
                                    Temp2 = Mid(TempString1, 31, 9)
                                    Desc.ObsGrav = Replace(Temp2, ",", "")
                                End If


                            Case " COUNTRY"
                                If Hdr Then
                                    Country = Trim(Mid$(TempString1, 25, 20))
                                    Desc.Country = Country
                                End If

                            Case " STATE/C"
                                If Hdr Then
                                    ' State is the two characters at columns 25–26 and County the
                                    ' 25 characters from column 28, leaving column 27 as a
                                    ' separator.
                                    Desc.State = Mid(TempString1, 25, 2)
                                    Desc.County = Mid(TempString1, 28, 25)
                                End If

                            Case " USGS QU"
                                If Hdr Then
                                    Temp1 = Trim(Mid$(TempString1, 25))
                                    ' When a '(' follows the quad name, the four characters after
                                    ' it become QuadMapYr and the trimmed text before it becomes
                                    ' Quad. For example, 'NORTH HILL (1985)' gives '1985' and
                                    ' 'NORTH HILL'. Without '(', the whole rest of the line is the
                                    ' name.
                                    intPos = InStr(1, Temp1, "(")
                                    If intPos > 0 Then
                                        Desc.QuadMapYr = Mid$(Temp1, intPos + 1, 4)
                                        Desc.Quad = Trim(Left$(Temp1, intPos - 1))
                                    Else
                                        Desc.Quad = Trim(Mid$(TempString1, 25))
                                    End If
                                End If

                            Case " HORZ OR"
                                If Pos Then
                                    ' Column 29 selects the order. The 'FI' and 'FO' tests use two
                                    ' characters because both begin with F, and only 'FO' also
                                    ' sets HClass. A line containing 'CORS' anywhere is then
                                    ' forced to 'A', whatever column 29 holds.
                                    If Mid$(TempString1, 29, 1) = "A" Then
                                        Desc.HOrder = "A"
                                    ElseIf Mid(TempString1, 29, 1) = "B" Then
                                        Desc.HOrder = "B"
                                    ElseIf Mid(TempString1, 29, 2) = "FI" Then
                                        Desc.HOrder = "1"
                                    ElseIf Mid(TempString1, 29, 1) = "S" Then
                                        Desc.HOrder = "2"
                                    ElseIf Mid(TempString1, 29, 1) = "T" Then
                                        Desc.HOrder = "3"
                                    ElseIf Mid(TempString1, 29, 2) = "FO" Then
                                        Desc.HOrder = "4"
                                        Desc.HClass = "0"
                                    End If
                                    If InStr(TempString1, "CORS") > 0 Then Desc.HOrder = "A"
                                End If

                                'Search Key search 4

                            Case " VERT OR"
                                If El Then
                                    ' Same letter-to-digit mapping as the horizontal order, but
                                    ' without the 'A' and 'B' cases. An unrecognised letter leaves
                                    ' VOrder unchanged.
                                    If Mid(TempString1, 29, 2) = "FI" Then
                                        Desc.VOrder = "1"
                                    ElseIf Mid(TempString1, 29, 1) = "S" Then
                                        Desc.VOrder = "2"
                                    ElseIf Mid(TempString1, 29, 1) = "T" Then
                                        Desc.VOrder = "3"
                                    ElseIf Mid(TempString1, 29, 2) = "FO" Then
                                        Desc.VOrder = "4"
                                    End If

                                    If Mid(TempString1, 45, 1) = "0" Then
                                        Desc.VClass = "0"
                                    ElseIf Mid(TempString1, 45, 2) = "II" Then
                                        Desc.VClass = "2"
                                    ElseIf Mid(TempString1, 45, 1) = "I" Then
                                        Desc.VClass = "1"
                                    ElseIf Mid(TempString1, 45, 1) = "?" Then
                                        Desc.VClass = "?"
                                    End If
                                End If

                                'Search Key search 4

                            Case " ELLP OR"
                                If Pos Then
                                    If Mid(TempString1, 29, 2) = "FI" Then
                                        Desc.EOrder = "1"
                                    ElseIf Mid(TempString1, 29, 1) = "S" Then
                                        Desc.EOrder = "2"
                                    ElseIf Mid(TempString1, 29, 1) = "T" Then
                                        Desc.EOrder = "3"
                                    ElseIf Mid(TempString1, 29, 2) = "FO" Then
                                        Desc.EOrder = "4"
                                    End If
                                    ' Ellipsoid class uses the same ordering as the vertical class
                                    ' but has no '?' case, so a '?' leaves EClass unchanged.
                                    If Mid(TempString1, 45, 1) = "0" Then
                                        Desc.EClass = "0"
                                    ElseIf Mid(TempString1, 45, 2) = "II" Then
                                        Desc.EClass = "2"
                                    ElseIf Mid(TempString1, 45, 1) = "I" Then
                                        Desc.EClass = "1"
                                    End If
                                End If

                                'Search Key search 4

                            Case " NETWORK"
                                'the database also holds the National Ref Adj
                                'info, horz and ellp scalars and correlations.

                                If Pos Then
                                    ' A NETWORK line sets HOrder to '0'. Because a HORZ OR line
                                    ' also writes HOrder, whichever of the two comes later in the
                                    ' sheet decides the final value.
                                    Desc.HOrder = "0"
                                    Desc.NRAHorz = Mid(TempString1, 19, 6)
                                    Desc.NRAEllip = Mid(TempString1, 26, 6)
                                    Desc.NRANorth = Mid(TempString1, 41, 6)
                                    Desc.NRAEast = Mid(TempString1, 48, 6)
                                    Desc.NRAh = Mid(TempString1, 55, 6)
                                    Desc.CorrSn = Mid(TempString1, 66, 1)
                                    Desc.CorrNE = Mid(TempString1, 67, 10)

                                End If
                            Case " HISTORY"
                                ' The column-heading line has 'Date' at column 24 and is skipped;
                                ' every other HISTORY line adds a record.
                                If Not Mid$(TempString1, 24, 4) = "Date" Then
                                    ' Date5 joins the eight-character date, the first character of
                                    ' the word at column 33, the six-character agency at column 50
                                    ' and three spaces, making 18 characters. Within a record, the
                                    ' year starts at offset 1, the agency at offset 10, and
                                    ' offsets 16–18 are left for the cooperating-agency code that
                                    ' the narrative branch fills in.
                                    Date5 = Mid$(TempString1, 24, 8) & Mid$(TempString1, 33, 1) & Mid$(TempString1, 50, 6) & Space(3)
                                    RecDesc = Fmt3(Date5, 18)
                                    RecHist = RecHist & RecDesc
                                    'WinDesc does not store the recovery data
                                    If Mid(TempString1, 33, 10) = "MONUMENTED" Or _
                                        Mid(TempString1, 33, 14) = "FIRST OBSERVED" Then
                                        ' Each MONUMENTED or FIRST OBSERVED line overwrites these
                                        ' two fields, so the last such line in the block wins.
                                        Desc.MonDate = Mid(TempString1, 24, 8)
                                        Desc.MonAgcySymbol = Mid(TempString1, 50, 6)
                                    ElseIf My.Application.Info.Title <> "WinDesc" Then
                                        ' Each remaining history line overwrites the recovery
                                        ' date, agency and condition, so they end up describing
                                        ' the last recovery listed.
                                        Desc.RcvrDate = Mid(TempString1, 24, 8)
                                        Desc.RcvrAgcySymbol = Mid(TempString1, 50, 6)

                                        TempString = Mid(TempString1, 33, 4)
                                        ' The first four characters at column 33 map to a
                                        ' condition letter, with 'MARK' and 'NOT ' both giving
                                        ' 'N'. Words not listed leave Condition unchanged.
                                        Select Case TempString

                                            Case "GOOD"
                                                Desc.Condition = "G"
                                            Case "POOR"
                                                Desc.Condition = "P"
                                            Case "MONU", "FIRS"
                                                Desc.Condition = "S"
                                            Case "MARK", "NOT "
                                                Desc.Condition = "N"
                                            Case "OTHE"
                                                Desc.Condition = "O"
                                        End Select
                                    End If
                                End If

                            Case Else
                        End Select

                        'Search Key search 8

                        If Pos And Mid(TempString1, 34, 25) = "SUPERSEDED SURVEY CONTROL" Then
                            ' This test runs after the key Select for every space-type line, so
                            ' the phrase at column 34 is detected whatever key the line carries.
                            Desc.Supersede = "Y"
                        End If


                        'populate text array with text
                        If Tx Then
                            ' A STATION RECOVERY phrase inserts a paragraph break, so each
                            ' recovery's narrative starts a new paragraph in HistoricalText.
                            If Mid(TempString1, 34, 16) = "STATION RECOVERY" Then
                                HistSub = HistSub & vbCrLf & vbCrLf

                            End If
                        End If

                    Case "*"
                        SpecSource = Mid$(TempString1, 9, 8)
                        Select Case SpecSource

                            ' The suffixed and plain datum keys share this branch, and the word at
                            ' columns 23–30 then selects position, ellipsoid height or epoch.
                            Case " NAD 83(", " NAD 83 "
                                If Pos Then

                                    Select Case Mid(TempString1, 23, 8)

                                        Case "POSITION"
                                            Desc.HDat = "83"
                                            If InStr(1, TempString1, "(") > 0 Then
                                                Temp1 = Mid$(TempString1, 17, 6)
                                                ' The suffix is cut at a ')' found after its first
                                                ' character: ' NAD 83(2011) POSITION' gives '2011) '
                                                ' at columns 17–22, which becomes '2011' before Fmt3
                                                ' sizes it to six characters.
                                                If InStr(1, Temp1, ")") > 1 Then Temp1 = Left(Temp1, InStr(1, Temp1, ")") - 1)
                                                Desc.HDatSuf = Fmt3(Temp1, 6)
                                            End If
                                            ' Three fields one column apart are joined without
                                            ' separators, e.g. '38 53 23.34567' at columns 33–46
                                            ' becomes '385323.34567'.
                                            Desc.Latitude = Mid$(TempString1, 33, 2) & Mid$(TempString1, 36, 2) & Mid$(TempString1, 39, 8)
                                            ' When the part after the sixth character is only a
                                            ' point followed by blanks, the point is blanked as
                                            ' well, so no bare decimal point is stored.
                                            If Mid$(Desc.Latitude, 7, 6) = ".     " Then Mid$(Desc.Latitude, 7, 6) = Space(6)
                                            Desc.Hemi1 = Mid$(TempString1, 48, 1)

                                            ' The longitude's first field is three characters
                                            ' wide, so its decimal part starts at position 8
                                            ' rather than 7.
                                            Desc.Longitude = Mid$(TempString1, 51, 3) & Mid$(TempString1, 55, 2) & Mid$(TempString1, 58, 8)
                                            If Mid$(Desc.Longitude, 8, 6) = ".     " Then Mid$(Desc.Longitude, 8, 6) = Space(6)
                                            Desc.Hemi2 = Mid$(TempString1, 67, 1)
                                            ' The tag later on the line decides HSource. ADJUSTED
                                            ' or NO CHECK gives 'A'. Each held tag sets order 4,
                                            ' class 0, its own technique letter and source 'O'.
                                            ' Any other text gives order 4, class 0 and source 'S'
                                            ' without touching HTech.
                                            If InStr(1, TempString1, "ADJUSTED") > 0 Or
                                                InStr(1, TempString1, "NO CHECK") > 0 Then
                                                Desc.HSource = "A"
                                            ElseIf InStr(1, TempString1, "HD_HELD1") > 0 Then
                                                Desc.HOrder = "4"
                                                Desc.HClass = "0"
                                                Desc.HTech = "X"
                                                Desc.HSource = "O"
                                            ElseIf InStr(1, TempString1, "HD_HELD2") > 0 Then
                                                Desc.HOrder = "4"
                                                Desc.HClass = "0"
                                                Desc.HTech = "W"
                                                Desc.HSource = "O"
                                            Else
                                                Desc.HOrder = "4"
                                                Desc.HClass = "0"
                                                Desc.HSource = "S"
                                            End If

                                        Case "ELLIP HT"
                                            Desc.EHt = Trim(Mid$(TempString1, 34, 8))
                                            ' The date at columns 60–67 is stored as yyyyMMdd,
                                            ' together with ESource 'A' and ETech 'G', only when
                                            ' IsDate accepts it. Otherwise all three keep their
                                            ' previous values.
                                            If Trim(Mid(TempString1, 59, 8)) <> "" _
                                            AndAlso IsDate(Mid(TempString1, 60, 8)) Then
                                                dtDateAdjusted = Mid(TempString1, 60, 8)
                                                Desc.EAdjDt = dtDateAdjusted.ToString("yyyyMMdd")

                                                Desc.ESource = "A"
                                                Desc.ETech = "G"
                                            End If
                                        Case "EPOCH   "
                                            Desc.Epoch = Trim(Mid(TempString1, 34, 8))

                                    End Select
                                End If

                            ' The key itself names the vertical datum and is mapped to a
                            ' two-character code. The label at columns 18–31 then decides whether
                            ' the line supplies a height, an epoch or neither.
                            Case " NGVD 29", " NAVD 88", " ASVD02 ", " PRVD02 ", " GUVD04 ", " LOCAL T"
                                If El Then
                                    If SpecSource = " NGVD 29" Then
                                        Desc.VDatum = "29"
                                    ElseIf SpecSource = " NAVD 88" Then
                                        Desc.VDatum = "88"
                                    ElseIf SpecSource = " ASVD02 " Then
                                        Desc.VDatum = "AS"
                                    ElseIf SpecSource = " PRVD02 " Then
                                        Desc.VDatum = "PR"
                                    ElseIf SpecSource = " GUVD04 " Then
                                        Desc.VDatum = "GU"
                                    ElseIf SpecSource = " LOCAL T" Then
                                        Desc.VDatum = "LT"
                                    End If
                                    'Search Key search 1 and 3
                                    If Mid(TempString1, 18, 14) = "ORTHO HEIGHT -" Then
                                        Desc.OHt = Trim(Mid(TempString1, 34, 8))
                                    End If
                                    If Mid(TempString1, 18, 14) = "EPOCH        -" Then
                                        Desc.OrthoEpoch = Trim(Mid(TempString1, 34, 9))
                                    End If

                                    'Search Key search 11

                                    If Mid(TempString1, 72, 8) = "ADJUSTED" Then
                                        ' The tag at column 72 is tested in order and the first
                                        ' match sets VSource and VTech. An unlisted tag leaves
                                        ' both unchanged, and 'SCALED' and 'VERTCON' store a blank
                                        ' technique.
                                        Desc.VSource = "A"
                                        Desc.VTech = "N"
                                    ElseIf Mid(TempString1, 72, 8) = "ADJ UNCH" Then
                                        Desc.VSource = "B"
                                        Desc.VTech = "N"
                                    ElseIf Mid(TempString1, 72, 6) = "POSTED" Then
                                        Desc.VSource = "P"
                                        Desc.VTech = "N"
                                    ElseIf Mid(TempString1, 72, 8) = "READJUST" Then
                                        Desc.VSource = "O"
                                        Desc.VTech = "N"
                                    ElseIf Mid(TempString1, 72, 8) = "N HEIGHT" Then
                                        Desc.VSource = "U"
                                        Desc.VTech = "N"
                                    ElseIf Mid(TempString1, 72, 5) = "RESET" Then
                                        Desc.VSource = "R"
                                        Desc.VTech = "N"
                                    ElseIf Mid(TempString1, 72, 8) = "COMPUTED" Then
                                        Desc.VSource = "O"
                                        Desc.VTech = "N"
                                    ElseIf Mid(TempString1, 72, 8) = "LEVELING" Then
                                        Desc.VSource = "H"
                                        Desc.VTech = "N"
                                    ElseIf Mid(TempString1, 72, 7) = "N LEVEL" Then
                                        Desc.VSource = "O"
                                        Desc.VTech = "N"
                                    ElseIf Mid(TempString1, 72, 7) = "GPS OBS" Then
                                        Desc.VSource = "H"
                                        Desc.VTech = "G"
                                    ElseIf Mid(TempString1, 72, 8) = "VERT ANG" Then
                                        Desc.VSource = "O"
                                        Desc.VTech = "T"
                                    ElseIf Mid(TempString1, 72, 6) = "SCALED" Then
                                        Desc.VSource = "S"
                                        Desc.VTech = " "
                                    ElseIf Mid(TempString1, 72, 8) = "U HEIGHT" Then
                                        Desc.VSource = "U"
                                        Desc.VTech = "N"
                                    ElseIf Mid(TempString1, 72, 7) = "VERTCON" Then
                                        Desc.VSource = "V"
                                        Desc.VTech = " "
                                    End If
                                End If
                            Case Else
                        End Select
                    Case "."
                        If Hdr Then
                            ' Up to four tidal bench mark numbers are kept, each taken from column
                            ' 51 into the first empty slot. Once all four are used, each further
                            ' line overwrites VMNum4.
                            If Mid$(TempString1, 9, 21) = "This Tidal Bench Mark" Then
                                If Trim(RemNull(Desc.VMNum)) = "" Then
                                    Desc.VMNum = Mid$(TempString1, 51)
                                ElseIf Trim(RemNull(Desc.VMNum2)) = "" Then
                                    Desc.VMNum2 = Mid$(TempString1, 51)
                                ElseIf Trim(RemNull(Desc.VMNum3)) = "" Then
                                    Desc.VMNum3 = Mid$(TempString1, 51)
                                Else
                                    Desc.VMNum4 = Mid$(TempString1, 51)
                                End If

                                'only allow one to be populated
                            End If

                            'Search Key search 6
                            If Mid$(TempString1, 9, 11) = "Photographs" Then Desc.Photo = "Y"
                        End If


                        ' These tests look for phrases with InStr from column 9 rather than fixed
                        ' offsets, and several pair the current row with PrevRow because the
                        ' sentence wraps onto the next line.
                        If Pos Then
                            If InStr(9, TempString1, "established by GPS") > 0 Then
                                Desc.HTech = "G"
                            ElseIf InStr(9, TempString1, "established by VLBI") > 0 Then
                                Desc.HTech = "V"   'Very Long Baseline Interferometry
                            End If
                            ' The agency is the text from column 29 up to the space before ' in ',
                            ' passed to GetAgcyGrpCode. The date is everything after the four
                            ' characters ' in ', with periods removed, stored as yyyyMMdd only
                            ' when IsDate accepts it.
                            If InStr(1, PrevRow, "horizontal coordinates") > 0 And InStr(1, TempString1, "and adjusted") > 0 Then
                                intPos = InStr(1, TempString1, " in ")
                                If intPos > 1 Then
                                    Temp1 = Left$(TempString1, intPos)
                                    TempString2 = Mid$(Temp1, 29)

                                    GetAgcyGrpCode(Agcy, AgcyGrp, TempString2)
                                    Desc.HAdjAgcy = Agcy

                                    Temp = Mid$(TempString1, intPos + 4)
                                    Temp = Replace(Temp, ".", "")
                                    If IsDate(Temp) Then
                                        FoundDate = Temp
                                        Desc.HAdjDate = FoundDate.ToString("yyyyMMdd")

                                    End If
                                End If
                            ElseIf Mid$(TempString1, 9, 33) = "No horizontal observational check" Then
                                Desc.HObsChk = "N"
                            ElseIf Mid(TempString1, 9, 33) = "This is a SPECIAL STATUS position" Then
                                Desc.SpecialStatus = "Y"

                            ElseIf InStr(9, PrevRow, "ellipsoidal height") > 0 And InStr(9, TempString1, "is referenced to") > 0 Then
                                ' The two characters taken start five past the end of the
                                ' 16-character phrase: for 'is referenced to NAD 83' this gives
                                ' '83'.
                                Desc.EDatum = Mid(TempString1, InStr(9, TempString1, "is referenced to") + 21, 2)

                            ElseIf Mid(TempString1, 9, 22) = "The orthometric height" And El Then

                                If InStr(9, TempString1, "differential leveling") > 0 Then
                                    Desc.VTech = "N"
                                End If
                            ElseIf InStr(9, PrevRow, "orthometric height") > 0 And El And InStr(9, TempString1, "adjusted") > 0 Then
                                ' Here the date comes from NextRow, after '.in ' and its four
                                ' characters. VObsDt is emptied first, and VAdjDt keeps its prior
                                ' value when no date is found.
                                intPos = InStr(1, NextRow, ".in ")
                                Desc.VObsDt = "" 'set date to blank but don't null
                                TempString2 = Mid$(TempString1, 25)
                                GetAgcyGrpCode(Agcy, AgcyGrp, TempString2)
                                Desc.VAdjAgcy = Agcy
                                If intPos > 0 Then
                                    Temp = Mid$(NextRow, intPos + 4)
                                    Temp = Replace(Temp, ".", "")
                                    If IsDate(Temp) Then
                                        FoundDate = Temp
                                        Desc.VAdjDt = FoundDate.ToString("yyyyMMdd")
                                    End If
                                End If

                            ElseIf Mid(TempString1, 9, 31) = "No vertical observational check" Then
                                Desc.VObsChk = "N"
                            End If
                        End If

                    Case ";"
                        If Pos Then
                            ' Zone codes come from columns 13–17. A zone is compared with the
                            ' filled slots in order and stored in the first empty one, so repeats
                            ' are skipped, up to five distinct zones are kept, and any further
                            ' ones are dropped.
                            If Mid(TempString1, 9, 3) = "SPC" Then
                                Zone = Mid(TempString1, 13, 5)
                                If Trim(RemNull(Desc.SPCSZone1)) = "" Then
                                    Desc.SPCSZone1 = Zone
                                ElseIf Desc.SPCSZone1 <> Zone Then
                                    If Trim(RemNull(Desc.SPCSZone2)) = "" Then
                                        Desc.SPCSZone2 = Zone
                                    ElseIf Desc.SPCSZone2 <> Zone Then
                                        If Trim(RemNull(Desc.SPCSZone3)) = "" Then
                                            Desc.SPCSZone3 = Zone
                                        ElseIf Desc.SPCSZone3 <> Zone Then
                                            If Trim(RemNull(Desc.SPCSZone4)) = "" Then
                                                Desc.SPCSZone4 = Zone
                                            ElseIf Desc.SPCSZone4 <> Zone Then
                                                If Trim(RemNull(Desc.SPCSZone5)) = "" Then
                                                    Desc.SPCSZone5 = Zone
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Case ":"
                        If Pos Then
                            ' StationName is remembered for the '|' rows, which compare against it
                            ' to mark the station's own row. A '|' row seen before this line
                            ' compares against an empty name.
                            StationName = Mid(TempString1, 25, 30)
                        End If

                    Case "|"
                        ' Each valid row appends one entry: the six-character identifier, then a
                        ' letter, a distance, the text at columns 68–76 and the 30-character name.
                        ' The letter is A when the name at columns 17–46 equals StationName, R or
                        ' Z when ' RM ' or ' AZ ' follows column 17, and N otherwise. BoxScore is
                        ' rewritten after each row, so it ends holding all entries concatenated.
                        If Pos And isValidPID(Mid(TempString1, 10, 6)) Then
                            BoxScoreStr = BoxScoreStr & Mid(TempString1, 10, 6)
                            If Mid(TempString1, 17, 30) = StationName Then
                                BoxScoreStr = BoxScoreStr & "A"
                            ElseIf InStr(17, TempString1, " RM ") > 0 Then
                                BoxScoreStr = BoxScoreStr & "R"
                            ElseIf InStr(17, TempString1, " AZ ") > 0 Then
                                BoxScoreStr = BoxScoreStr & "Z"
                            Else
                                BoxScoreStr = BoxScoreStr & "N"
                            End If
                            ' With APPROX at column 53, four characters from column 60 go through
                            ' Fmt and get 'KM' appended. Otherwise the eight characters at 52–59
                            ' get ' M' appended.
                            If Mid(TempString1, 53, 6) = "APPROX" Then
                                BoxScoreStr = BoxScoreStr & Fmt(Mid(TempString1, 60, 4), "####.###") & "KM"
                            Else
                                BoxScoreStr = BoxScoreStr & Mid(TempString1, 52, 8) & " M"
                            End If
                            BoxScoreStr = BoxScoreStr & Mid(TempString1, 68, 9) & Mid(TempString1, 17, 30)
                            Desc.BoxScore = BoxScoreStr
                        End If

                    Case "_"
                        SpecSource = Mid$(TempString1, 9, 8)
                        Select Case SpecSource

                            Case "MARKER: "
                                If Hdr Then
                                    ' An antenna reference point sets fixed marker, setting and
                                    ' phrase values. Otherwise the two-character marker code is
                                    ' stored and GetMonCatCode supplies its category in CatCode.
                                    If InStr(1, TempString1, "ANTENNA REFERENCE POINT") > 1 Then
                                        Desc.SurfMkr = "Z "
                                        Desc.SurfSet = "00"
                                        Desc.SurfSetPhrase = "ANTENNA REFERENCE POINT"
                                    Else
                                        Desc.SurfMkr = RTrim(Mid(TempString1, 17, 2))
                                        GetMonCatCode(RTrim(Mid(TempString1, 17, 2)), CatCode)
                                        Desc.SurfCat = CatCode
                                    End If
                                End If
                                If Pos Then
                                    ' HTech is derived from the marker only while it holds a
                                    ' single space, so a technique set by an earlier line is kept.
                                    ' Lines read later can still overwrite the derived value.
                                    If Desc.HTech = " " Then
                                        If Desc.SurfMkr = "DS" Then
                                            Desc.HTech = "F"
                                        ElseIf Desc.SurfMkr = "DE" Then
                                            Desc.HTech = "E"
                                        ElseIf Desc.SurfCat = "L" Then
                                            Desc.HTech = "I"
                                        End If
                                    End If
                                End If

                            Case "SETTING:"
                                If Hdr Then
                                    ' Val reads the number at columns 18–19 and the result is
                                    ' zero-padded, e.g. '7 ' becomes '07'; non-numeric text gives
                                    ' '00'.
                                    SetCode = CShort(Val(Mid(TempString1, 18, 2)))
                                    Desc.SurfSet = SetCode.ToString("00")
                                End If

                            Case "SP_SET: "
                                If Hdr Then
                                    ' The phrase is kept only for the listed setting codes, so the
                                    ' SETTING line must come before SP_SET. Because SurfSet is a
                                    ' two-digit string, the '30' To '41' text range matches the
                                    ' same codes as 30 to 41 numerically.
                                    Select Case Desc.SurfSet
                                        Case "00", "02", "04", "30" To "41", "45", "55", "65"
                                            Desc.SurfSetPhrase = Mid(TempString1, 17, 32)
                                    End Select
                                End If

                            Case "STAMPING"
                                If Hdr Then Desc.Stamping = Mid(TempString1, 19, 50)

                            Case "PROJECTI"
                                If Hdr Then
                                    ' The height columns differ because PROJECTING ends at column
                                    ' 30 and RECESSED at column 28, with one space before the
                                    ' height. The unit is CM when CENTIMETER appears anywhere on
                                    ' the line and FT otherwise. FLUSH sets only RFP.
                                    If Mid(TempString1, 21, 10) = "PROJECTING" Then
                                        Desc.RFP = "P"
                                        Desc.RFPHeight = Mid(TempString1, 32, 2)
                                        If InStr(1, TempString1, "CENTIMETER") > 0 Then
                                            Desc.RFPUnits = "CM"
                                        Else
                                            Desc.RFPUnits = "FT"
                                        End If
                                    ElseIf Mid(TempString1, 21, 8) = "RECESSED" Then
                                        Desc.RFP = "R"
                                        Desc.RFPHeight = Mid(TempString1, 30, 2)
                                        If InStr(1, TempString1, "CENTIMETER") > 0 Then
                                            Desc.RFPUnits = "CM"
                                        Else
                                            Desc.RFPUnits = "FT"
                                        End If
                                    ElseIf Mid(TempString1, 21, 5) = "FLUSH" Then
                                        Desc.RFP = "F"
                                    End If
                                End If

                            Case "MARK LOG"
                                If Hdr Then Desc.LogoAgcyCode = Mid(TempString1, 20)

                            Case "MAGNETIC"
                                If Hdr Then Desc.SurfMag = Mid(TempString1, 19, 1)

                            Case "STABILIT"
                                If Hdr Then Desc.StabOver = Mid(TempString1, 20, 1)

                            Case "SATELLIT"
                                If Hdr Then
                                    ' Anything other than the two phrases at column 54 stores a
                                    ' blank, so an earlier Satellite value is replaced.
                                    If Mid(TempString1, 54, 8) = "SUITABLE" Then
                                        Desc.Satellite = "Y"
                                    ElseIf Mid(TempString1, 54, 8) = "NOT SUIT" Then
                                        Desc.Satellite = "N"
                                    Else
                                        Desc.Satellite = " "
                                    End If
                                End If

                            Case Else
                        End Select

                    Case "+"
                        SpecSource = Mid$(TempString1, 9, 8)
                        Select Case SpecSource
                            Case "SATELLIT"
                                If Hdr Then
                                    Temp2 = Trim(Mid(TempString1, 45))
                                    ' The text from column 45 is parsed as written first. If that
                                    ' fails, it is read as yyyymmdd and reordered to
                                    ' month/day/year, e.g. '20050315' becomes '03/15/2005'. Both
                                    ' parses follow the current culture.
                                    If IsDate(Temp2) Then
                                        SatRptDate = CDate(Temp2)
                                    ElseIf IsDate(Mid(Temp2, 5, 2) & "/" & Mid(Temp2, 7, 2) & "/" & Left(Temp2, 4)) Then
                                        SatRptDate = CDate(Mid(Temp2, 5, 2) & "/" & Mid(Temp2, 7, 2) & "/" & Left(Temp2, 4))
                                    End If
                                    Desc.SatRptDt = SatRptDate.ToString("yyyyMMdd")
                                End If
                        End Select

                    Case "'"
                        If Tx Then
                            ' Blank narrative lines become paragraph breaks, and DESCRIBED BY and
                            ' RECOVERY NOTE BY headings stay on their own lines. Every other line
                            ' is trimmed and joined with one space, so wrapped sentences run
                            ' together.
                            If Trim(Mid(TempString1, 9, 72)) = "" Then
                                HistSub = HistSub & vbCrLf & vbCrLf
                            ElseIf Trim(Mid(TempString1, 9, 12)) = "DESCRIBED BY" Then
                                HistSub = HistSub & Mid(TempString1, 9, 72) & vbCrLf
                                GetAgcyCOPYr(Mid(TempString1, 9, 72), Agcy, RecYear, CoopAgChar)
                                ' DESCRIBED BY aligns with RecHist record 1, and each RECOVERY
                                ' NOTE BY moves to the next record. This assumes the notes follow
                                ' the same order as the HISTORY lines.
                                Counter = 1
                                ' Record n spans characters n*18-17 to n*18: its first four
                                ' characters are compared with RecYear and characters n*18-8 to
                                ' n*18-3 with Agcy. On a match, the last three characters are
                                ' replaced by CoopAgChar; for n = 1 that keeps characters 1–15 and
                                ' rewrites 16–18.
                                If Mid(RecHist, Counter * 18 - 8, 6) = Agcy And Mid(RecHist, Counter * 18 - 17, 4) = RecYear Then
                                    RecHist = Left(RecHist, 15) & Fmt3(CoopAgChar, 3) & Mid(RecHist, 19)
                                End If
                            ElseIf Trim(Mid(TempString1, 9, 16)) = "RECOVERY NOTE BY" Then
                                HistSub = HistSub & Mid(TempString1, 9, 72) & vbCrLf
                                GetAgcyCOPYr(Mid(TempString1, 9, 72), Agcy, RecYear, CoopAgChar)
                                ' Counter starts at zero, so a recovery note with no preceding
                                ' DESCRIBED BY line is matched against record 1. For Counter = 2,
                                ' characters 19–22 and 28–33 are compared and 34–36 rewritten.
                                Counter = Counter + 1
                                If Mid(RecHist, Counter * 18 - 8, 6) = Agcy And Mid(RecHist, Counter * 18 - 17, 4) = RecYear Then
                                    RecHist = Left(RecHist, Counter * 18 - 3) & Fmt3(CoopAgChar, 3) & Mid(RecHist, Counter * 18 + 1)
                                    If My.Application.Info.Title <> "WinDesc" Then
                                        ' Each matching recovery note overwrites RcvrCOP, so it
                                        ' ends with the code from the last match, and only when
                                        ' the application title differs from the name tested.
                                        Desc.RcvrCOP = Fmt3(CoopAgChar, 3)
                                    End If
                                End If
                            Else
                                HistSub = HistSub & Trim(Mid(TempString1, 9, 72)) & " "
                            End If
                        End If

                    Case Else
                End Select
            Else
                'not a part of reading this doc.
                If Found = True Then Exit For
            End If

            ' PrevRow is updated for every row, matching or not, and holds the hyperlink-stripped
            ' text that the '.' branch pairs with the next line.
            PrevRow = TempString1
        Next i


        If Tx Then
            'now process the text into paragraphs

            If My.Application.Info.Title = "DSWorld" Then
                ' Right$ keeps only the last 4900 characters, so for a long history the earliest
                ' narrative text is dropped.
                Desc.HistoricalText = Right$(HistSub, 4900)
            Else
                Desc.HistoricalText = Right$(HistSub, 4900)
                ' RecHistory is stored only in this branch, that is, when the application title is
                ' not the one tested above.
                Desc.RecHistory = RecHist
            End If

        End If

        ' Found stays False when no row from PidStart onward carries Pid. Desc then holds only the
        ' values reset at the start plus anything left from earlier calls.
        If Found = False Then ErrMsg = "Data not found!"
        Exit Sub
ErrorHandler:
        ' The error is not rethrown, so a caller detects a failed parse only by checking ErrMsg,
        ' and Desc may be partly filled.
        ErrMsg = Err.Description
    End Sub
End Module
