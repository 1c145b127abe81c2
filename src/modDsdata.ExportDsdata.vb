' Writes one station's description as fixed-column text to a file the caller has already opened,
' reading every value from the shared Desc record and prefixing most output lines with the point
' ID followed by a section mark character. The stored latitude and longitude are turned into
' radians once, and those values are reused for the ellipsoid XYZ rows, the State Plane and UTM
' rows, azimuths and the US National Grid address, with helper routines doing the projections and
' per-zone printing. A list of geoid models is read from the support folder on the first call and
' kept in GeoidModArr for later calls. When that load or a grid-address conversion reports an
' error, ErrMsg carries the message back and output stops at that point, without the closing form
' feed. Besides writing, the routine can also fill Desc.SatRptDt when it is blank.
Partial Module modDsdata

    ''' <summary>
    ''' PointID is written at the start of nearly every row and also picks the
    ''' preliminary-description warning text. F1 is used only as an argument to FindAzMk. FileNum
    ''' must already be open for output. ErrMsg is cleared once the geoid list is available, and any
    ''' non-empty value after a loader or UTM2USNG call jumps to the end label. Many Desc fields are
    ''' fixed-width text, so comparisons such as "03  ", "12A " or a single space depend on exact
    ''' padding.
    ''' </summary>
    Public Sub ExportDsdata(ByRef PointID As String, ByRef F1 As Short, ByRef FileNum As Short, ByRef ErrMsg As String)
        'exports station data in DSDATA format (i.e., for input into WinDesc)

        Dim AgcyName, CondCode, MonCode, MonLine As String
        Dim MonFile, Pos As Short

        Dim Obs(), SupC As String

        Dim IsCORS As Boolean
        Dim j, k6 As Short
        ' Elements 1 to 5 pair with SPCSZone1 to SPCSZone5, and each element goes to both PrintSPC
        ' and PrintComGriFac for the same zone; element 0 is never used.
        Dim SclFctr(5), tNHT, PtDist As Double
        Dim Azim, DD, ss As String

        Dim UTMZne, dt, dc, db, RefPt, IPt, Date1, JPt, JDay, USNGAddr As String
        Dim Latitude, Longitude As String
        Dim tStr As String
        ' tLat and tLon hold the position in radians and feed every later projection call. tX, tY
        ' and tZ receive the geocentric coordinates.
        Dim tLat As Double, tLon As Double, tX As Double, tY As Double, tZ As Double
        ' tUTME, tUTMN, tConvRad and tScale are filled by GPPCTM, either in the adjusted-position
        ' UTM block or again just before the grid address for unadjusted positions.
        Dim tUTME As Double, tUTMN As Double, tConvRad As Double, tScale As Double


        ' The geoid model list is read only when the module-level array has not been loaded yet,
        ' so later stations reuse the same array. A load error returns right away, before anything
        ' has been written to FileNum.
        If GeoidModArr Is Nothing Then
            tStr = modWriteDesc.SupportFilePath & "GeoidModel.dat"
            Call FTA(tStr, GeoidModArr, IPt, ErrMsg, False)
            If ErrMsg <> "" Then GoTo 17
        End If

        ' Cleared after the geoid load so that later checks only react to errors raised while this
        ' record is being written.
        ErrMsg = ""

        ' The first row is a bare page number. The next rows open the station block with the ID, a
        ' 70-asterisk rule and the SSN line.
        PrintLine(FileNum, "1")                                                         '1 - Page number
        Print(FileNum, " " & PointID)                                                     '2
        PrintLine(FileNum, TAB(9), New String("*", 70))                                   '3a
        PrintLine(FileNum, " " & PointID, TAB(10), "SSN         -  " & Desc.SSNum)        '3b

        ' Each character of SpecCS produces its own line, so a value with two known flags prints
        ' two station-type lines. An unknown character prints only an empty line. Seeing "C" sets
        ' IsCORS, which decides whether CORS_ID is printed further down.
        IPt = Trim(RemNull(Desc.SpecCS))
        If IPt <> "" Then
            For j = 1 To Len(IPt)
                Select Case Mid(IPt, j, 1)
                    Case "A" 'bench mark is a fbn control station
                        Print(FileNum, " " & PointID, TAB(10), "FBN", TAB(22), "-  This is a ")
                        PrintLine(FileNum, "Federal Base Network Control Station.")
                    Case "B" 'bench mark is a cbn control station in a CBN area
                        Print(FileNum, " " & PointID, TAB(10), "CBN", TAB(22), "-  This is a ")
                        PrintLine(FileNum, "Cooperative Base Network Control Station.")
                    Case "C" 'bench mark is a CORS
                        Print(FileNum, " " & PointID, TAB(10), "CORS", TAB(22), "-  This is a ")
                        PrintLine(FileNum, "GPS Continuously Operating Reference Station.")
                        IsCORS = True
                    Case "H" 'bench mark is a height modernization monument
                        Print(FileNum, " " & PointID, TAB(10), "HT_MOD", TAB(22), "-  This is a ")
                        PrintLine(FileNum, "Height Modernization Survey Station.")
                    Case "P" 'bench mark is a PACs station
                        Print(FileNum, " " & PointID, TAB(10), "PACS", TAB(22), "-  This is a ")
                        PrintLine(FileNum, "Primary Airport Control Station.")
                    Case "S" 'bench mark is a sacs station
                        Print(FileNum, " " & PointID, TAB(10), "SACS", TAB(22), "-  This is a ")
                        PrintLine(FileNum, "Secondary Airport Control Station.")
                    Case "T" 'bench mark is a tidal bench mark
                        Print(FileNum, " " & PointID, TAB(10), "TIDAL BM", TAB(22), "-  This is a ")
                        PrintLine(FileNum, "Tidal Bench Mark.")
                    Case "W" 'bench mark is a water level mark
                        Print(FileNum, " " & PointID, TAB(10), "WATER LEVEL", TAB(22), "- This is a ")
                        PrintLine(FileNum, "Water Level Mark.")
                    Case Else
                        PrintLine(FileNum, "")
                End Select
            Next j
        End If

        ' Only "F" characters in Application produce output, one fault-monitoring line per "F";
        ' all other characters are ignored.
        IPt = Trim(RemNull(Desc.Application))
        If IPt <> "" Then
            For j = 1 To Len(IPt)
                If Mid(IPt, j, 1) = "F" Then
                    Print(FileNum, " " & PointID, TAB(10), "FAULT MON", TAB(22), "-  This is a ")
                    PrintLine(FileNum, "Fault Monitoring Site.")
                End If
            Next j
        End If

        PrintLine(FileNum, " " & PointID, TAB(10), "DESIGNATION -  " & Desc.Designation)

        ' CORS_ID is printed only when SpecCS contained "C" and the ID is not blank.
        If IsCORS And Trim(RemNull(Desc.CORSID)) <> "" Then
            PrintLine(FileNum, " " & PointID, TAB(10), "CORS_ID     -  " & Desc.CORSID)
        End If

        PrintLine(FileNum, " " & PointID, TAB(10), "PID         -  " & Desc.Pid)            '3c

        PrintLine(FileNum, " " & PointID, TAB(10), "STATE/COUNTY-  " & Desc.State & "/" & Desc.County)      '3d

        PrintLine(FileNum, " " & PointID, TAB(10), "COUNTRY     -  " & Desc.Country)        '3e

        ' Print leaves the line open so that the map year, when present, is added in parentheses
        ' on the same row; otherwise PrintLine("") just ends the row.
        Print(FileNum, " " & PointID, TAB(10), "USGS QUAD   -  " & Trim(RemNull(Desc.Quad)))

        If Trim(RemNull(Desc.QuadMapYr)) <> "" Then
            PrintLine(FileNum, " (" & Desc.QuadMapYr & ")") ' 3f - Q37 - 06/17/08
        Else
            PrintLine(FileNum, "")
        End If

        PrintLine(FileNum, " " & PointID)                                                            '3g

        PrintLine(FileNum, " " & PointID, TAB(33), "*CURRENT SURVEY CONTROL")             '4
        PrintLine(FileNum, " " & PointID, TAB(10), New String("_", 70))                               '5

        ' The stored values are packed digits with no separators. A latitude such as "384530.12"
        ' becomes "38 45 30.12" (2-digit degrees), and a longitude such as "0771530.5" becomes
        ' "077 15 30.5" (3-digit degrees), which is the text DMSToRad parses.
        Latitude = Left(Desc.Latitude, 2) & " " & Mid(Desc.Latitude, 3, 2) & " " & Mid(Desc.Latitude, 5)     '7a
        Longitude = Left(Desc.Longitude, 3) & " " & Mid(Desc.Longitude, 4, 2) & " " & Mid(Desc.Longitude, 6)     '7b
        tLat = DMSToRad(Latitude)
        tLon = DMSToRad(Longitude)

        Print(FileNum, " " & PointID & "*", TAB(10))
        ' The datum label dt is reused as a prefix on the ellipsoid height, epoch and XYZ rows.
        ' "83" gives "NAD 83", "00" gives "UNK   ", and any other code is followed by four spaces
        ' to keep the columns aligned.
        Select Case Desc.HDat
            Case "00"
                dt = "UNK   "
            Case "83", "27"
                dt = "NAD " & Desc.HDat
            Case Else
                dt = Desc.HDat & "    "
        End Select

        ' Parentheses are removed from the suffix before it is passed through Fmt3 with width 4
        ' and wrapped again, so the suffix is always shown in exactly one pair of parentheses
        ' whether or not the stored value had them.
        IPt = Replace(Desc.HDatSuf, "(", "")
        IPt = Replace(IPt, ")", "")
        dt = dt & "(" & Fmt3(IPt, 4) & ")"

        ' The position row is built from pieces at fixed columns: datum label, "POSITION",
        ' latitude with hemisphere letter, longitude with hemisphere letter. The status word after
        ' column 72 is added by the HOrder test below.
        Print(FileNum, dt)                                                      '7c
        Print(FileNum, TAB(23), "POSITION")                                          '7d
        Print(FileNum, TAB(31), "- " & Latitude)  '7e
        Print(FileNum, TAB(47), "(" & Desc.Hemi1 & ")")                                                    '7f
        Print(FileNum, TAB(51), Longitude)   '7g
        Print(FileNum, TAB(66), "(" & Desc.Hemi2 & ")")                                                    '7h
        Print(FileNum, TAB(72))                                                      '7i

        ' Orders A, B and 0 to 3 count as adjusted. For order 4 or a blank order, the horizontal
        ' technique decides between the two hand-held labels and SCALED. Any other order leaves
        ' the status column empty.
        Select Case Desc.HOrder
            Case "A", "B", "0", "1", "2", "3"
                PrintLine(FileNum, "ADJUSTED")                                             '7k - Q39 - 06/17/08
            Case "4", " "
                Select Case Desc.HTech
                    Case "X"
                        PrintLine(FileNum, "HD_HELD1")
                    Case "W"
                        PrintLine(FileNum, "HD_HELD2")
                    Case Else
                        PrintLine(FileNum, "SCALED")
                End Select
            Case Else
                PrintLine(FileNum, "")
        End Select

        ' The ellipsoid-height row is printed only for adjusted ellipsoid heights. EHt is
        ' formatted with thousands separators and three decimals.
        If Desc.ESource = "A" Then
            Print(FileNum, " " & PointID & "*", TAB(10))
            Print(FileNum, dt)
            Print(FileNum, TAB(23), "ELLIP HT-", TAB(33))
            Print(FileNum, Fmt(Val(Desc.EHt), "#,##0.000"), TAB(43), "(meters)")
            IPt = Trim(RemNull(Desc.EAdjDt))
            If IPt <> "" Then
                ' The adjustment date is read by position: characters 3-4 are the year, 5-6 the
                ' month and 7-8 the day, printed as MM/DD/YY. For example, a value laid out as
                ' CCYYMMDD appears as (MM/DD/YY).
                Date1 = Mid(IPt, 3, 2)      'year
                JPt = Mid(IPt, 5, 2)        'month
                JDay = Mid(IPt, 7, 2)       'day
                Print(FileNum, TAB(59), "(" & JPt & "/" & JDay & "/" & Date1 & ")")
            End If

            If Desc.ESource = "A" Then
                PrintLine(FileNum, TAB(72), "ADJUSTED")            '9f - Q41 - 06/17/08
            ElseIf Desc.ESource = "S" Then
                PrintLine(FileNum, TAB(72), "SCALED")                    '9e - Q40 - 06/17/08
            Else
                PrintLine(FileNum, "")
            End If
        End If

        ' The epoch row appears only when the formatted field is not blank. The "0000.00##" format
        ' always shows four integer digits and at least two decimals, up to four.
        If Trim(Fmt3(Desc.Epoch, 4)) <> "" Then
            Print(FileNum, " " & PointID & "*", TAB(10))
            Print(FileNum, dt)
            Print(FileNum, TAB(23), "EPOCH   -")
            PrintLine(FileNum, TAB(34), (Val(Desc.Epoch)).ToString("0000.00##"))
        End If

        Print(FileNum, " " & PointID & "*", TAB(10))                             '11a

        ' A two-space VDatum is labelled NAVD 88 in the same way as "88". Codes not listed here
        ' print no label, but the dash and value columns that follow are still written.
        Select Case Desc.VDatum
            Case "29"
                Print(FileNum, "NGVD 29 ORTHO HEIGHT")                             '11c & d - Q44 - 06/17/08
            Case "88", "  "
                Print(FileNum, "NAVD 88 ORTHO HEIGHT")                             '11c & d - Q44 - 06/17/08
            Case "LT"
                Print(FileNum, "LOCAL TIDAL HEIGHT")                             '11c & d - Q44 - 06/17/08
                ' 03.05.2015
            Case "PR"
                Print(FileNum, "PRVD02  ORTHO HEIGHT")                             '11c & d - Q44 - 06/17/08
            Case "AS"
                Print(FileNum, "ASVD02  ORTHO HEIGHT")                             '11c & d - Q44 - 06/17/08
            Case "GU"
                Print(FileNum, "GUVD04  ORTHO HEIGHT")                             '11c & d - Q44 - 06/17/08
        End Select
        Print(FileNum, TAB(31), "-", TAB(34))

        ' Heights in feet are meters times 39.37/12. For example, 100 m gives 328.0833, shown as
        ' 328.08 for adjusted or posted heights and 328.1 for GPS, leveled or VERTCON heights.
        ' Unlisted sources are rounded to whole units, and a blank source prints only the unit
        ' labels.
        Select Case Desc.VSource                             '11e
            Case "A"
                Print(FileNum, Fmt(Val(Desc.OHt), "###0.000"))
                Print(FileNum, TAB(44), "(meters)")
                Print(FileNum, TAB(55), Fmt(Val(Desc.OHt) * 39.37 / 12, "####0.00"))
                PrintLine(FileNum, TAB(65), "(feet)", TAB(72), "ADJUSTED")
            Case "G"
                Print(FileNum, Fmt(Val(Desc.OHt), "###0.00"))
                Print(FileNum, TAB(44), "(meters)")                           '11e'f'g - Q41 - 06/17/08
                Print(FileNum, TAB(55), Fmt(Val(Desc.OHt) * 39.37 / 12, "####0.0"))
                PrintLine(FileNum, TAB(65), "(feet)", TAB(72), "GPS OBS")
            Case "H"
                Print(FileNum, Fmt(Desc.OHt, "###0.00"))
                Print(FileNum, TAB(44), "(meters)")
                Print(FileNum, TAB(55), Fmt(Val(Desc.OHt) * 39.37 / 12, "####0.0"))
                PrintLine(FileNum, TAB(65), "(feet)", TAB(72), "LEVELING")      '11e'f'g - Q41 - 06/17/08
            Case "P"
                Print(FileNum, Fmt(Desc.OHt, "###0.000"))
                Print(FileNum, TAB(44), "(meters)")
                Print(FileNum, TAB(55), Fmt(Val(Desc.OHt) * 39.37 / 12, "####0.00"))
                PrintLine(FileNum, TAB(65), "(feet)", TAB(72), "POSTED")        '11e'f'g - Q41 - 06/17/08
            Case "V"
                Print(FileNum, Fmt(Desc.OHt, "###0.00"))
                Print(FileNum, TAB(44), "(+/-2cm)")
                Print(FileNum, TAB(55), Fmt(Val(Desc.OHt) * 39.37 / 12, "####0.0"))
                PrintLine(FileNum, TAB(65), "(feet)", TAB(72), "VERTCON")       '11e'f'g - Q41 - 06/17/08
            ' A blank vertical source prints no height value at all, only the meters and feet
            ' labels with SCALED as the status.
            Case " "
                Print(FileNum, TAB(44), "(meters)")                             '11e - Q41 - 06/17/08
                PrintLine(FileNum, TAB(65), "(feet)", TAB(72), "SCALED")        '11f - Q40 - 06/17/08
            Case Else
                Print(FileNum, Fmt(Desc.OHt, "###0."))
                Print(FileNum, TAB(44), "(meters)")                             '11e - Q41 - 06/17/08
                Print(FileNum, TAB(55), Fmt(Val(Desc.OHt) * 39.37 / 12, "####0."))
                PrintLine(FileNum, TAB(65), "(feet)", TAB(72), "SCALED")        '11f - Q40 - 06/17/08
        End Select

        ' The ortho-height epoch row is printed only when the vertical datum is "88"; epochs for
        ' any other datum are ignored.
        If Trim(RemNull(Desc.OrthoEpoch)) <> "" Then
            Select Case Desc.VDatum
                Case "88"
                    Print(FileNum, " " & PointID & "*", TAB(10))
                    Print(FileNum, "NAVD 88 EPOCH")
                    Print(FileNum, TAB(31), "-", TAB(34))
                    PrintLine(FileNum, Desc.OrthoEpoch)
            End Select
        End If

        ' This short pointer row uses the trimmed field. The longer disclaimer later in the record
        ' tests the field without trimming.
        If Trim(RemNull(Desc.Subsidence)) = "Y" Then
            Print(FileNum, " " & PointID & "*", TAB(10))
            PrintLine(FileNum, "**This station Is located in a suspected subsidence area (see below).")
        End If

        PrintLine(FileNum, " " & PointID, TAB(10), New String("_", 70))                       '11g

        ' The geoid height is printed for sources A and S. The model line is the first entry in
        ' GeoidModArr whose first character equals Desc.GModel, printed from its third character
        ' on; when no entry matches, the row gets no status text.
        If Desc.GSource = "A" Or Desc.GSource = "S" Then
            Print(FileNum, " " & PointID, TAB(10), "GEOID HEIGHT    -", TAB(33))
            Print(FileNum, Fmt(Desc.GHt, "####0.000"), TAB(43), "(meters)")             '12b,c - Q41 - 06/17/08

            'Print list of adopted confidence interval models
            If GeoidModArr.Length > 0 Then
                For j = LBound(GeoidModArr) To UBound(GeoidModArr)
                    If Left(GeoidModArr(j), 1) = Desc.GModel Then
                        PrintLine(FileNum, TAB(72), Mid(GeoidModArr(j), 3))              '12g - Q40 - 06/17/08
                        Exit For
                    End If
                Next j
            End If
        End If

        ' Geocentric coordinates are computed only for adjusted ellipsoid heights. GeoToXYZ's
        ' outputs go into tY, tX, tZ in that order; the row labelled X prints tY and the row
        ' labelled Y prints tX. Because the longitude text has no sign, tX is negated here when
        ' Hemi2 is not "E".
        If Desc.ESource = "A" Then
            Call GeoToXYZ(tLat, tLon, Val(Desc.EHt), tY, tX, tZ)
            If Desc.Hemi2 <> "E" Then tX = -1 * tX
            Print(FileNum, " " & PointID, TAB(10), dt & " X  -", TAB(28))
            Print(FileNum, Fmt(tY, "#0,000,000.000"), TAB(43), "(meters)")
            PrintLine(FileNum, TAB(72), "COMP")
            Print(FileNum, " " & PointID, TAB(10), dt & " Y  -", TAB(28))
            Print(FileNum, Fmt(tX, "#0,000,000.000"), TAB(43), "(meters)")
            PrintLine(FileNum, TAB(72), "COMP")
            Print(FileNum, " " & PointID, TAB(10), dt & " Z  -", TAB(28))
            Print(FileNum, Fmt(tZ, "#0,000,000.000"), TAB(43), "(meters)")
            PrintLine(FileNum, TAB(72), "COMP")
        End If

        ' The Laplace row appears only when the field has text; its status column joins "DEFLEC"
        ' with the geoid model code.
        If Trim(RemNull(Desc.Laplace)) <> "" Then
            Print(FileNum, " " & PointID, TAB(10), "LAPLACE CORR    -", TAB(35))
            Print(FileNum, Fmt(Val(Desc.Laplace), "##0.00"), TAB(43), "(seconds)")
            PrintLine(FileNum, TAB(72), "DEFLEC" & Desc.GModel)
        End If

        ' A dynamic height that Val reads as 0, including a blank field, prints nothing. Otherwise
        ' meters are shown with three decimals and feet with two, using the same 39.37/12 factor
        ' as the ortho height.
        If Val(Desc.DynHt) = 0 Then
        Else
            Print(FileNum, " " & PointID, TAB(10), "DYNAMIC HEIGHT  -")
            Print(FileNum, TAB(33), Fmt(Desc.DynHt, "#,##0.000"))
            Print(FileNum, TAB(43), "(meters)")
            Print(FileNum, TAB(54), Fmt(Val(Desc.DynHt) * 3.28083333333333, "##,##0.00"))
            Print(FileNum, TAB(65), "(feet)")
            PrintLine(FileNum, TAB(72), "COMP")
        End If

        ' Gravity values are printed with "000,000.0", which pads to six integer digits. For
        ' example, 980123.45 becomes "980,123.5". A zero or blank value skips the row.
        If Val(Desc.ModGrav) = 0 Then
        Else
            Print(FileNum, " " & PointID, TAB(10), "MODELED GRAVITY -")
            Print(FileNum, TAB(31), Val(Desc.ModGrav).ToString("000,000.0"))
            Print(FileNum, TAB(43), "(mgal)")
            PrintLine(FileNum, TAB(72), "NAVD 88")
            PrintLine(FileNum, " " & PointID)
        End If

        If Val(Desc.ObsGrav) = 0 Then
        Else
            Print(FileNum, " " & PointID, TAB(10), "OBS GRAVITY -")
            Print(FileNum, TAB(31), Val(Desc.ObsGrav).ToString("000,000.0"))
            Print(FileNum, TAB(43), "(mgal)")
            PrintLine(FileNum, TAB(72), "GRAV_OBS")
            PrintLine(FileNum, " " & PointID)
        End If

        ' -----
        If Desc.HSource = "A" Then
            ' dc is set only for orders 1 to 3. For any other order it stays unassigned, and an
            ' unassigned String compares equal to "" in Visual Basic, so the HORZ ORDER row is
            ' skipped unless the CORS override below applies.
            Select Case Desc.HOrder
                Case "1"
                    dc = "FIRST"
                Case "2"
                    dc = "SECOND"
                Case "3"
                    dc = "THIRD"
            End Select
            ' A "C" anywhere in SpecCS replaces the order name, so CORS stations always show the
            ' special order when their horizontal source is adjusted.
            If InStr(1, Desc.SpecCS, "C") > 0 Then dc = "SPECIAL (CORS)"
            If dc <> "" Then
                PrintLine(FileNum, " " & PointID, TAB(10), "HORZ ORDER      -  " & dc)
            End If
        End If
        ' Scaled or blank vertical sources get no VERT ORDER block. For all other sources, an
        ' order outside 1 to 3 is printed as its raw code.
        If Desc.VSource <> "S" And Desc.VSource <> " " Then

            Select Case Desc.VOrder
                Case "1"
                    dc = "FIRST"
                Case "2"
                    dc = "SECOND"
                Case "3"
                    dc = "THIRD"
                Case Else
                    dc = Desc.VOrder
            End Select
            ' Class codes 1 and 2 become Roman numerals. A "?" class is printed as a lone "?" at
            ' column 35 instead of a CLASS label, and any other class shows as CLASS 0.
            Select Case Desc.VClass
                Case "1"
                    db = "I"
                Case "2"
                    db = "II"
                Case "?"
                    db = "?"
                Case Else
                    db = "0"
            End Select

            ' The order row is written only when dc is non-blank, but the blank separator row
            ' after it is always written for this source.
            If Trim(dc) <> "" Then
                Print(FileNum, " " & PointID, TAB(10), "VERT ORDER      -  " & dc)
                If Desc.VClass = "?" Then
                    PrintLine(FileNum, TAB(35), "?")
                Else
                    PrintLine(FileNum, TAB(39), "CLASS " & db)
                End If
            End If
            PrintLine(FileNum, " " & PointID)
        End If

        ' The network accuracy table appears only for order "0". Each value is passed through Val
        ' and printed with two decimals at fixed columns. CorrSn is written immediately before the
        ' eight-decimal CorrNE value, with no column of its own.
        If Desc.HOrder = "0" Then
            Print(FileNum, " " & PointID, TAB(10))
            PrintLine(FileNum, "Network accuracy estimates per FGDC Geospatial Positioning Accuracy")
            Print(FileNum, " " & PointID, TAB(10))
            PrintLine(FileNum, "Standards:")
            Print(FileNum, " " & PointID, TAB(17))
            PrintLine(FileNum, "FGDC (95% conf, cm)     Standard deviation (cm)     CorrNE")
            Print(FileNum, " " & PointID, TAB(20))
            PrintLine(FileNum, "Horiz  Ellip           SD_N   SD_E   SD_h      (unitless)")
            PrintLine(FileNum, " " & PointID, TAB(10), New String("-", 67))
            Print(FileNum, " " & PointID, TAB(10), "NETWORK ")
            Print(FileNum, TAB(21), Val(Desc.NRAHorz).ToString("0.00"))
            Print(FileNum, TAB(28), Val(Desc.NRAEllip).ToString("0.00"))
            Print(FileNum, TAB(43), Val(Desc.NRANorth).ToString("0.00"))
            Print(FileNum, TAB(50), Val(Desc.NRAEast).ToString("0.00"))
            Print(FileNum, TAB(57), Val(Desc.NRAh).ToString("0.00"))
            Print(FileNum, TAB(66), Desc.CorrSn)
            PrintLine(FileNum, Val(Desc.CorrNE).ToString("0.00000000"))
            PrintLine(FileNum, " " & PointID, TAB(10), New String("-", 67))
            PrintLine(FileNum, " " & PointID, TAB(10), "Click here for local accuracies and other accuracy information.")
            PrintLine(FileNum, " " & PointID, TAB(10))
            PrintLine(FileNum, " " & PointID)
        End If


        '       Warnings come here - annually ckd for prelim wngs and v.v.
        If Trim(PointID) = "" Then                            '14 - Q41 - 06/17/08
            ' A blank PointID picks the not-in-database wording; any non-blank ID picks the
            ' created-by-this-program wording. In both cases a separator row follows.
            PrintLine(FileNum, " " & PointID & ".Warning - This is a preliminary description not yet in the National")
            PrintLine(FileNum, " " & PointID & ".          Geodetic Survey data base!")
            PrintLine(FileNum, " " & PointID)               '15
        Else
            PrintLine(FileNum, " " & PointID & ".Warning - This is a preliminary description created by Windesc!")
            PrintLine(FileNum, " " & PointID)               '15
        End If

        'Horizontal, orthometric height and ellipsoidal height comments
        Select Case Desc.HTech
            ' GPS-established coordinates get text only for orders A, B, 1, N and 0. The agency
            ' sentence is added only when an adjustment date exists.
            Case "G"                                        '16,17 - Q43 - 06/17/08
                Select Case Desc.HOrder
                    Case "A", "B", "1", "N", "0"
                        PrintLine(FileNum, " " & PointID & ".The horizontal coordinates were established by GPS observations")
                        If Trim(RemNull(Desc.HAdjDate)) <> "" Then
                            AgcyName = ""
                            ' AgcyName is reset before each lookup so the name from an earlier
                            ' lookup cannot appear in this sentence. ProperCase capitalises the
                            ' first letter of each word, and only the first six characters of the
                            ' date are passed to CnvDt.
                            GetAgcyGrpCode(Desc.HAdjAgcy, IPt, AgcyName)                        '18 - 06/17/08
                            AgcyName = StrConv(AgcyName, VbStrConv.ProperCase)
                            PrintLine(FileNum, " " & PointID & ".and adjusted by the " & AgcyName & " in " & CnvDt(Left(Desc.HAdjDate, 6)) & ".")
                        End If
                        PrintLine(FileNum, " " & PointID)
                        ' The first four characters of the datum suffix select an extra datum
                        ' note. "2007" and "2011" each have their own text, and other suffixes add
                        ' nothing.
                        If Left(Desc.HDatSuf, 4) = "2007" Then
                            PrintLine(FileNum, " " & PointID & ".The datum tag of NAD 83(2007) is equivalent to NAD 83(NSRS2007).")
                            PrintLine(FileNum, " " & PointID & ".The horizontal coordinates are valid at the epoch date displayed above")
                            PrintLine(FileNum, " " & PointID & ".which is a decimal equivalence of Year/Month/Day.")
                            PrintLine(FileNum, " " & PointID)
                        ElseIf Left(Desc.HDatSuf, 4) = "2011" Then
                            PrintLine(FileNum, " " & PointID & ".NAD 83(2011) refers to NAD 83 coordinates where the reference")
                            PrintLine(FileNum, " " & PointID & ".frame has been affixed to the stable North American tectonic plate. See")
                            PrintLine(FileNum, " " & PointID & ".NA2011 for more information.")
                            PrintLine(FileNum, " " & PointID)
                            PrintLine(FileNum, " " & PointID & ".The horizontal coordinates are valid at the epoch date displayed above")
                            PrintLine(FileNum, " " & PointID & ".which is a decimal equivalence of Year/Month/Day.")
                            PrintLine(FileNum, " " & PointID)
                        End If

                End Select
            ' Classical techniques always print the method line. The adjustment sentence depends
            ' on HAdjDate, and the no-check sentence appears only when HObsChk is "N".
            Case "A", "E", "F", "I", "J"                    '19 - Q44 - 06/17/08 - only add text is adjustment date exists
                PrintLine(FileNum, " " & PointID & ".The horizontal coordinates were established by classical geodetic methods")
                If Trim(RemNull(Desc.HAdjDate)) <> "" Then
                    AgcyName = ""
                    GetAgcyGrpCode(Desc.HAdjAgcy, IPt, AgcyName)                            '18 - 06/17/08
                    AgcyName = StrConv(AgcyName, VbStrConv.ProperCase)
                    PrintLine(FileNum, " " & PointID & ".and adjusted by the " & AgcyName & " in " & CnvDt(Left(Desc.HAdjDate, 6)) & ".")
                End If
                If Desc.HObsChk = "N" Then
                    PrintLine(FileNum, " " & PointID & ".No horizontal observational check was made to the station.")
                End If
                PrintLine(FileNum, " " & PointID)
            ' Hand-held techniques X and W each print a fixed accuracy statement (3 m and 10 m),
            ' and code 5 prints the map-scaled statement. Any other technique adds no horizontal
            ' comment.
            Case "X"
                PrintLine(FileNum, " " & PointID & ".The horizontal coordinates were established by differentially corrected")
                PrintLine(FileNum, " " & PointID & ".hand held GPS obs and have an estimated accuracy of +/- 3 meters.")
                PrintLine(FileNum, " " & PointID)
            Case "W"                                    'added new "W" item 05/21/08
                PrintLine(FileNum, " " & PointID & ".The horizontal coordinates were established by autonomous hand held GPS")
                PrintLine(FileNum, " " & PointID & ".observations and have an estimated accuracy of +/- 10 meters.")
                PrintLine(FileNum, " " & PointID)
            Case "5"                                    '16,17 - Q44 - 06/17/08
                PrintLine(FileNum, " " & PointID & ".The horizontal coordinates were scaled from a topographic map and have")
                PrintLine(FileNum, " " & PointID & ".an estimated accuracy of +/- 6 seconds.")
                PrintLine(FileNum, " " & PointID)
            Case Else
                'do nothing if code is something else

        End Select

        ' The special-status note depends only on the flag being exactly "Y"; it is independent of
        ' the datum notes above.
        If Desc.SpecialStatus = "Y" Then                                           '24 - Q45 - 06/17/08
            PrintLine(FileNum, " " & PointID & ".This is a SPECIAL STATUS position.  See SPECIAL STATUS under the")
            PrintLine(FileNum, " " & PointID & ".DATUM ITEM on the data sheet items page.")
            PrintLine(FileNum, " " & PointID & ".The horizontal coordinates are valid at the epoch date displayed above.")
            PrintLine(FileNum, " " & PointID & ".The epoch date for horizontal control is a decimal equivalence")
            PrintLine(FileNum, " " & PointID & ".of Year/Month/Day.")
            PrintLine(FileNum, " " & PointID)
        End If

        ' This comparison uses the raw field, so a padded value such as "Y " prints the short
        ' pointer row above but not this disclaimer.
        If Desc.Subsidence = "Y" Then                                           'Added Subsidence Disclaimer - 01-07-2010
            PrintLine(FileNum, " " & PointID & " ** This station is in an area of known vertical motion.  Due to the")
            PrintLine(FileNum, " " & PointID & " ** variability of land subsidence, uplift, and crustal motion, NGS has,")
            PrintLine(FileNum, " " & PointID & " ** determined the orthometric heights for marks in these suspect")
            PrintLine(FileNum, " " & PointID & " ** subsidence areas should be considered valid only at the epoch date")
            PrintLine(FileNum, " " & PointID & " ** associated with the orthometric height.  These heights must always")
            PrintLine(FileNum, " " & PointID & " ** be validated when used as control.  All previously superseded")
            PrintLine(FileNum, " " & PointID & " ** orthometric heights are now considered suspect and are available")
            PrintLine(FileNum, " " & PointID & " ** in the superseded section.  NGS does not recommend using suspect")
            PrintLine(FileNum, " " & PointID & " ** or superseded heights as control.")
            PrintLine(FileNum, " " & PointID)
        End If

        ' For GPS-derived heights the wording depends on SpecCS first: an "H" flag selects the
        ' precise-processing sentence. Otherwise only GModel "03  " (with its two trailing spaces)
        ' adds the geoid-model phrase.
        Select Case Desc.VTech                                                      '31,32 - 06/17/08
            Case "G"
                If InStr(1, Desc.SpecCS, "H") > 0 Then
                    PrintLine(FileNum, " " & PointID & ".The orthometric height was determined by GPS observations And a")
                    PrintLine(FileNum, " " & PointID & ".high-resolution geoid model Using precise GPS observation And")
                    PrintLine(FileNum, " " & PointID & ".processing techniques.")
                ElseIf Desc.GModel = "03  " Then
                    PrintLine(FileNum, " " & PointID & ".The orthometric height was determined by GPS observations And a")
                    PrintLine(FileNum, " " & PointID & ".high-resolution geoid model.")
                Else
                    PrintLine(FileNum, " " & PointID & ".The orthometric height was determined by GPS observations.")     'Updated to no longer specify whether Geoid was OPUS-derived
                End If
                PrintLine(FileNum, " " & PointID)
            ' For leveled heights the opening sentence ends with "and", and the rest depends on
            ' whether a vertical adjustment date exists. Without one, only a leveling source of
            ' "H" continues the sentence; other sources just get a blank row.
            Case "N"
                PrintLine(FileNum, " " & PointID & ".The orthometric height was determined by differential leveling And")
                If Trim(RemNull(Desc.VAdjDt)) = "" Then
                    If Desc.VSource = "H" Then
                        PrintLine(FileNum, " " & PointID & ".The vertical network tie was performed by a horz. field party For horz.")
                        PrintLine(FileNum, " " & PointID & ".obs reductions. Reset procedures were used To establish the elevation.")
                    Else
                        PrintLine(FileNum, " " & PointID)
                    End If
                Else
                    ' The agency and date sentences mirror the horizontal case: a fresh AgcyName,
                    ' ProperCase conversion, and the first six date characters passed to CnvDt.
                    AgcyName = ""
                    GetAgcyGrpCode(Desc.VAdjAgcy, IPt, AgcyName)                            '30 - 06/17/08
                    AgcyName = StrConv(AgcyName, VbStrConv.ProperCase)
                    PrintLine(FileNum, " " & PointID & ".adjusted by the " & AgcyName)
                    PrintLine(FileNum, " " & PointID & ".In " & CnvDt(Left(Desc.VAdjDt, 6)) & ".")
                End If
                If Desc.VObsChk = "N" Then
                    PrintLine(FileNum, " " & PointID & ".No vertical observational check was made To the station.")
                End If
                PrintLine(FileNum, " " & PointID)
            Case Else
                ' When the technique is neither G nor N, only the scaled and VERTCON sources get
                ' explanatory text; every other source prints nothing here.
                If Desc.VSource = "S" Then
                    PrintLine(FileNum, " " & PointID & ".The orthometric height was scaled from a topographic map.")                        '32 - Q44 - 06/17/08
                    PrintLine(FileNum, " " & PointID)              '33
                ElseIf Desc.VSource = "V" Then
                    PrintLine(FileNum, " " & PointID & ".The NAVD 88 height was computed by applying the VERTCON shift value To")
                    PrintLine(FileNum, " " & PointID & ".the NGVD 29 height (displayed under SUPERSEDED SURVEY CONTROL.)")
                    PrintLine(FileNum, " " & PointID & ".The vertical order pertains To the NGVD 29 superseded value.")
                    PrintLine(FileNum, " " & PointID)      '33
                End If
        End Select

        ' These two geoid notes are written for every station, whether or not a geoid height was
        ' printed above.
        PrintLine(FileNum, " " & PointID & ".Significant digits In the geoid height Do Not necessarily reflect accuracy.")
        PrintLine(FileNum, " " & PointID & ".GEOID12B height accuracy estimate available here.")       '20140127
        PrintLine(FileNum, " " & PointID)

        ' Up to four tidal VM numbers are checked in order, and each non-blank one prints its own
        ' three-row block.
        If Trim(RemNull(Desc.VMNum)) <> "" Then
            PrintLine(FileNum, " " & PointID & ".This Tidal Bench Mark Is designated As VM " & Desc.VMNum)
            PrintLine(FileNum, " " & PointID & ".by the Center For Operational Oceanographic Products And Services.")
            PrintLine(FileNum, " " & PointID)
        End If
        If Trim(RemNull(Desc.VMNum2)) <> "" Then
            PrintLine(FileNum, " " & PointID & ".This Tidal Bench Mark Is designated As VM " & Desc.VMNum2)
            PrintLine(FileNum, " " & PointID & ".by the Center For Operational Oceanographic Products And Services.")
            PrintLine(FileNum, " " & PointID)
        End If
        If Trim(RemNull(Desc.VMNum3)) <> "" Then
            PrintLine(FileNum, " " & PointID & ".This Tidal Bench Mark Is designated As VM " & Desc.VMNum3)
            PrintLine(FileNum, " " & PointID & ".by the Center For Operational Oceanographic Products And Services.")
            PrintLine(FileNum, " " & PointID)
        End If
        If Trim(RemNull(Desc.VMNum4)) <> "" Then
            PrintLine(FileNum, " " & PointID & ".This Tidal Bench Mark Is designated As VM " & Desc.VMNum4)
            PrintLine(FileNum, " " & PointID & ".by the Center For Operational Oceanographic Products And Services.")
            PrintLine(FileNum, " " & PointID)
        End If

        'Added section for Photo existence here - 4/28/2010
        If Trim(RemNull(Desc.Photo)) = "Y" Then
            ' The photograph note requires the trimmed flag to be exactly "Y".
            PrintLine(FileNum, " " & PointID & ".Photographs are available For this station.")
            PrintLine(FileNum, " " & PointID)
        End If

        If Desc.ESource = "A" Then
            PrintLine(FileNum, " " & PointID & ".The X, Y, And Z were computed from the position And the ellipsoidal ht.")
            PrintLine(FileNum, " " & PointID)
        End If

        '04-11-2008 added. displayed when laplace correction is supplied by the user
        If Trim(RemNull(Desc.Laplace)) <> "" Then
            ' DeflecYr is printed immediately followed by an "A" or "B" suffix, chosen only for
            ' the padded model codes "12A " and "12B "; all other models get no suffix. The three
            ' Print calls build one line that " derived deflections." then completes.
            Print(FileNum, " " & PointID & ".The Laplace correction was computed from DEFLEC")
            Print(FileNum, Desc.DeflecYr)
            If Desc.GModel = "12A " Then
                Print(FileNum, "A")
            ElseIf Desc.GModel = "12B " Then
                Print(FileNum, "B")
            End If
            PrintLine(FileNum, " derived deflections.")
            PrintLine(FileNum, " " & PointID)
        End If

        ' The GPS ellipsoid note needs both an adjusted ellipsoid source and GPS technique, and
        ' names the datum with "NAD " in front of the raw HDat code.
        If Desc.ESource = "A" Then
            If Desc.ETech = "G" Then
                PrintLine(FileNum, " " & PointID & ".The ellipsoidal height was determined by GPS observations")
                PrintLine(FileNum, " " & PointID & ".And Is referenced To NAD " & Desc.HDat & ".")
                PrintLine(FileNum, " " & PointID)
            End If
        End If
        ' The dynamic-height explanation is printed whenever the field is anything other than
        ' exactly eight spaces.
        If Desc.DynHt <> Space(8) Then
            PrintLine(FileNum, " " & PointID & ".The dynamic height Is computed by dividing the NAVD 88")
            PrintLine(FileNum, " " & PointID & ".geopotential number by the normal gravity value computed On the")
            PrintLine(FileNum, " " & PointID & ".Geodetic Reference System Of 1980 (GRS 80) ellipsoid at 45")
            PrintLine(FileNum, " " & PointID & ".degrees latitude (g = 980.6199 gals.).")
            PrintLine(FileNum, " " & PointID)
        End If
        If Trim(RemNull(Desc.ModGrav)) <> "" Then
            PrintLine(FileNum, " " & PointID & ".The modeled gravity was interpolated from observed gravity values.")
            PrintLine(FileNum, " " & PointID)
        End If

        If Trim(RemNull(Desc.ObsGrav)) <> "" Then
            PrintLine(FileNum, " " & PointID & ".The observed gravity was obtained from relative gravimeter ties")
            PrintLine(FileNum, " " & PointID & ".To the IGSN71 gravity network.")
            PrintLine(FileNum, " " & PointID)
        End If

        '  Print Grid on page 1  ---------------------------------------------
        If Desc.HSource = "A" Then
            ' Adjusted positions get the header with scale factor and convergence columns that the
            ' UTM row fills. Unadjusted positions get an estimated-accuracy header instead.
            Print(FileNum, " " & PointID & ";", TAB(29), "North")
            PrintLine(FileNum, TAB(43), "East", TAB(52), "Units Scale Factor Converg.")
        Else
            Print(FileNum, " " & PointID & ";", TAB(29), "North", TAB(43), "East")
            PrintLine(FileNum, TAB(51), "Units", TAB(58), "Estimated Accuracy")
        End If
        ' PrintSPC is called once for each non-blank zone field, always with the same radian
        ' position. The matching SclFctr element is handed to PrintComGriFac for that zone further
        ' down.
        If Trim(RemNull(Desc.SPCSZone1)) <> "" Then
            Call PrintSPC(PointID, Desc.SPCSZone1, tLat, tLon, FileNum, SclFctr(1))
        End If
        If Trim(RemNull(Desc.SPCSZone2)) <> "" Then
            Call PrintSPC(PointID, Desc.SPCSZone2, tLat, tLon, FileNum, SclFctr(2))
        End If
        If Trim(RemNull(Desc.SPCSZone3)) <> "" Then
            Call PrintSPC(PointID, Desc.SPCSZone3, tLat, tLon, FileNum, SclFctr(3))
        End If
        If Trim(RemNull(Desc.SPCSZone4)) <> "" Then
            Call PrintSPC(PointID, Desc.SPCSZone4, tLat, tLon, FileNum, SclFctr(4))
        End If
        If Trim(RemNull(Desc.SPCSZone5)) <> "" Then
            Call PrintSPC(PointID, Desc.SPCSZone5, tLat, tLon, FileNum, SclFctr(5))
        End If
        ' UTMConst builds the zone description string from the longitude, and characters 9-10 of
        ' it are used everywhere as the printed zone number. GPPCTM then returns northing,
        ' easting, convergence and scale for that zone.
        If Desc.HSource = "A" Then ' start of UTM
            Call UTMConst(UTMZne, tLon, 0)
            ' tScale is printed under "Scale Factor" and passed to PrintComGriFac in the slot where
            ' the State Plane calls pass SclFctr. tConvRad, converted to DMS text in DD, fills the
            ' "Converg." column and also feeds FindAzMk and PrintUTMAz.
            Call GPPCTM(UTMZne, tLat, tLon, tUTMN, tUTME, tConvRad, tScale)
            ' For southern positions the printed northing is 10,000,000 minus the computed value.
            If Desc.Hemi1 = "S" Then tUTMN = 10000000 - tUTMN
            Call RadToDMS(tConvRad, DD, 2, 1, False, False)
            Print(FileNum, " " & PointID & ";UTM  " & Mid(UTMZne, 9, 2), TAB(22), "-")
            Print(FileNum, TAB(24), Fmt(tUTMN, "#,###,##0.000"))
            Print(FileNum, TAB(38), Fmt(tUTME, "#,###,##0.000"))
            Print(FileNum, TAB(53), " MT")
            Print(FileNum, TAB(58), Fmt(tScale, "0.00000000"))
            ' A convergence value with no leading sign gets "+", so positive and negative values
            ' look alike in the Converg. column.
            If Left(DD, 1) <> "-" And Left(DD, 1) <> "+" Then DD = "+" & DD
            PrintLine(FileNum, TAB(71), DD)
            PrintLine(FileNum, " " & PointID)
            ' The combined-factor table is printed only for a positive ortho height. It lists each
            ' State Plane zone in the same order as above, followed by the UTM zone using tScale.
            If Val(Desc.OHt) > 0 Then
                PrintLine(FileNum, " " & PointID)
                Print(FileNum, " " & PointID & "!", TAB(22))
                PrintLine(FileNum, "-  Elev Factor  x  Scale Factor =   Combined Factor")
                If Trim(RemNull(Desc.SPCSZone1)) <> "" Then
                    Call PrintComGriFac(PointID, Desc.SPCSZone1, tLat, FileNum, SclFctr(1))
                End If
                If Trim(RemNull(Desc.SPCSZone2)) <> "" Then
                    Call PrintComGriFac(PointID, Desc.SPCSZone2, tLat, FileNum, SclFctr(2))
                End If
                If Trim(RemNull(Desc.SPCSZone3)) <> "" Then
                    Call PrintComGriFac(PointID, Desc.SPCSZone3, tLat, FileNum, SclFctr(3))
                End If
                If Trim(RemNull(Desc.SPCSZone4)) <> "" Then
                    Call PrintComGriFac(PointID, Desc.SPCSZone4, tLat, FileNum, SclFctr(4))
                End If
                If Trim(RemNull(Desc.SPCSZone5)) <> "" Then
                    Call PrintComGriFac(PointID, Desc.SPCSZone5, tLat, FileNum, SclFctr(5))
                End If
                Call PrintComGriFac(PointID, Mid(UTMZne, 9, 2), tLat, FileNum, tScale)
                PrintLine(FileNum, " " & PointID)
            End If
            ' Azimuth-mark lookup is skipped for stations whose surface category is "L".
            If Desc.SurfCat <> "L" Then
                Call FindAzMk(PointID, Mid(UTMZne, 9, 2), tConvRad, F1, FileNum)
            End If
        Else
            PrintLine(FileNum, " " & PointID)
        End If                      ' end of utm

        ' The grid address is printed on the same line as its label. UTM2USNG reports failure
        ' through ErrMsg, and a failure jumps to the end label so the rest of the record and the
        ' form feed are not written.
        Print(FileNum, " " & PointID & "_U.S. NATIONAL GRID SPATIAL ADDRESS: ")
        If Desc.HSource = "A" Then
            Call UTM2USNG(Desc.Hemi1, tLat, Mid(UTMZne, 9, 2), tUTME, tUTMN, 1, USNGAddr, ErrMsg)
            If ErrMsg <> "" Then GoTo 17
            PrintLine(FileNum, USNGAddr & "(NAD " & Desc.HDat & ")")
        Else
            ' Unadjusted positions skipped the UTM block, so zone, northing and easting are
            ' computed here before the address is built.
            Call UTMConst(UTMZne, tLon, 0)                      '20120423
            Call GPPCTM(UTMZne, tLat, tLon, tUTMN, tUTME, tConvRad, tScale)
            If Desc.Hemi1 = "S" Then tUTMN = 10000000 - tUTMN
            ' The sixth argument to UTM2USNG is 1 for technique X, 10 for W and 100 for any other
            ' technique; adjusted positions above always pass 1.
            Select Case Desc.HTech
                Case "X"
                    Call UTM2USNG(Desc.Hemi1, tLat, Mid(UTMZne, 9, 2), tUTME, tUTMN, 1, USNGAddr, ErrMsg)
                Case "W"
                    Call UTM2USNG(Desc.Hemi1, tLat, Mid(UTMZne, 9, 2), tUTME, tUTMN, 10, USNGAddr, ErrMsg)
                Case Else
                    Call UTM2USNG(Desc.Hemi1, tLat, Mid(UTMZne, 9, 2), tUTME, tUTMN, 100, USNGAddr, ErrMsg)
            End Select
            If ErrMsg <> "" Then GoTo 17
            PrintLine(FileNum, USNGAddr & "(NAD " & Desc.HDat & ")")
        End If
        PrintLine(FileNum, " " & PointID)


        'Print Azimuth Information only if Horizontal Adjusted and Azimuth Marks exist
        'print azimuths to the primary azimuth mark -- Q50 - 06/17/08
        If Desc.HSource = "A" And Desc.SurfCat <> "L" Then 'no azimuth if lost station
            ' Obs starts with a single empty slot. CreateBoxScr may add entries, and records from
            ' BoxScore are appended after whatever it returns. Index 0 is never printed, because
            ' the output loop starts at 1.
            ReDim Obs(0)
            SupC = ""
            Call CreateBoxScr(Obs)
            k6 = UBound(Obs)
            IPt = Trim(RemNull(Desc.BoxScore))   'now points to desc.boxscr. "IPt" was PartIItext
            If IPt <> "" Then
                ' BoxScore is read as 56-character records, at most 20. Record j starts at
                ' character 56*(j-1)+1. Its 7th character flags the record, with a space ending
                ' the list and "A" marking the primary azimuth mark. Characters 18-26 hold the
                ' azimuth angle and characters 27-56 the object text. For example, j=2 reads the
                ' flag at position 63.
                For j = 1 To 20
                    If Mid(IPt, j * 56 - 49, 1) = " " Then Exit For
                    If Mid(IPt, j * 56 - 49, 1) = "A" Then
                        ' The angle is converted to radians for every primary-mark record and
                        ' passed, together with the object text in Azim, to the azimuth printers
                        ' for each State Plane zone and for UTM.
                        tNHT = DMSToRad(Mid(IPt, j * 56 - 38, 9))      'true nhrz dist is computed always
                        Print(FileNum, " " & PointID & ":", TAB(25))
                        Print(FileNum, "Primary Azimuth Mark")
                        PrintLine(FileNum, TAB(66), "Grid Az")
                        Azim = Mid(IPt, j * 56 - 29, 30)
                        If Trim(RemNull(Desc.SPCSZone1)) <> "" Then Call PrintAzimuths(PointID, Desc.SPCSZone1, tLat, tLon, tNHT, Azim, FileNum)
                        If Trim(RemNull(Desc.SPCSZone2)) <> "" Then Call PrintAzimuths(PointID, Desc.SPCSZone2, tLat, tLon, tNHT, Azim, FileNum)
                        If Trim(RemNull(Desc.SPCSZone3)) <> "" Then Call PrintAzimuths(PointID, Desc.SPCSZone3, tLat, tLon, tNHT, Azim, FileNum)
                        If Trim(RemNull(Desc.SPCSZone4)) <> "" Then Call PrintAzimuths(PointID, Desc.SPCSZone4, tLat, tLon, tNHT, Azim, FileNum)
                        If Trim(RemNull(Desc.SPCSZone5)) <> "" Then Call PrintAzimuths(PointID, Desc.SPCSZone5, tLat, tLon, tNHT, Azim, FileNum)
                        Call PrintUTMAz(PointID, Mid(UTMZne, 9, 2), tConvRad, tNHT, Azim, FileNum)
                        PrintLine(FileNum, " " & PointID)
                    End If
                    ' Every record up to the terminator is appended to Obs, whether or not it is
                    ' the primary mark, so the table below lists all reference objects.
                    k6 = k6 + 1                                               'more than one reference obj to an az mk
                    ReDim Preserve Obs(k6)
                    Obs(k6) = Mid(IPt, j * 56 - 55, 56)
                Next j                                                      'amnt in pt i
            End If
            'output scrbrd items to az marks if any exist  --- Q51 - 06/17/08
            If UBound(Obs) > 0 Then
                ' The table is printed only when Obs holds at least one entry past index 0.
                Call SortStringList(Obs, 18)
                PrintLine(FileNum, " " & PointID & "|" & New String("-", 69) & "|")
                Print(FileNum, " " & PointID & "| PID", TAB(17), "Reference Object")
                PrintLine(FileNum, TAB(54), "Distance", TAB(68), "Geod. Az  |")
                PrintLine(FileNum, " " & PointID & "|", TAB(68), "dddmmss.s |")

                For j = 1 To UBound(Obs) 'cycle thru obs arr
                    ' SupC holds the 6-character PID of the last row printed. A row is skipped
                    ' only when its PID equals that one, so duplicates are removed only when they
                    ' sit next to each other after sorting.
                    If Left(Obs(j), 6) <> SupC Then    'unless seen already
                        ' Characters 8-15 give the distance and characters 16-17 its unit. A "KM"
                        ' unit prints the value as stored with one decimal after APPROX. Other
                        ' distances are read as meters.
                        PtDist = Val(Mid(Obs(j), 8, 8))
                        If Mid(Obs(j), 16, 2) = "KM" Then                                                               'reset to feet/meters
                            Print(FileNum, " " & PointID & "| " & Left(Obs(j), 6))
                            Print(FileNum, TAB(17), Mid(Obs(j), 27, 30))
                            If PtDist > 0 Then
                                Print(FileNum, TAB(53), "APPROX." & Fmt(PtDist, "#0.0") & " KM ")
                            Else
                                Print(FileNum, TAB(68))
                            End If
                            PrintLine(FileNum, Mid(Obs(j), 18, 9) & " |")
                            SupC = Left(Obs(j), 6)                                                              'Do not print this supp center again
                        ElseIf PtDist >= 2000 Then                                                                       'Print distances to azimuth marks exceeding 2 km-- 06/17/08
                            If Mid(Obs(j), 7, 1) = "L" Then
                                Print(FileNum, " " & PointID & "| " & Left(Obs(j), 6))
                                Print(FileNum, TAB(17), Mid(Obs(j), 27, 30))
                                Print(FileNum, TAB(53), "APPROX. " & (PtDist / 1000).ToString("0.0") & " KM ")
                                PrintLine(FileNum, Mid(Obs(j), 18, 9) & " |")
                                SupC = Left(Obs(j), 6)                                                              'Do not print this supp center again
                            End If
                        ElseIf PtDist > 0 Then
                            ' Distances between 0 and 2000 m are printed in meters with three
                            ' decimals. A zero or unreadable distance falls through to the
                            ' azimuth-only row below.
                            Print(FileNum, " " & PointID & "| " & Left(Obs(j), 6))
                            Print(FileNum, TAB(17), Mid(Obs(j), 27, 30))
                            Print(FileNum, TAB(52), Fmt(PtDist, "###0.000") & " METERS ")
                            PrintLine(FileNum, Mid(Obs(j), 18, 9) & " |")
                            SupC = Left(Obs(j), 6)                                                              'Do not print this supp center again
                        Else                                                        'print zt(text az)
                            ' With no distance, only the PID, object text and geodetic azimuth
                            ' (characters 18-26) are written, with the azimuth aligned at column
                            ' 68.
                            Print(FileNum, " " & PointID & "| " & Left(Obs(j), 6))
                            Print(FileNum, TAB(17), Mid(Obs(j), 27, 30))
                            PrintLine(FileNum, TAB(68), Mid(Obs(j), 18, 9) & " |")
                            SupC = Left(Obs(j), 6)                                                              'Do not print this supp center again
                        End If
                    End If
                Next j                                   'next array item
                PrintLine(FileNum, " " & PointID & "|" & New String("-", 69) & "|")
                PrintLine(FileNum, " " & PointID)
            End If
        End If 'Printing of azimuths complete -- Q51 - 06/17/08

        ' Superseded values are never listed; a "Y" flag only prints this heading and a note
        ' saying they exist.
        If Desc.Supersede = "Y" Then        '41 - Q49 - 06/17/08
            PrintLine(FileNum, " " & PointID, TAB(34), "SUPERSEDED SURVEY CONTROL")
            PrintLine(FileNum, " " & PointID)
            PrintLine(FileNum, " " & PointID & ".Superseded survey control exists for this station but is not shown.")       '42 - Q49 - 06/17/08
            PrintLine(FileNum, " " & PointID)
        End If

        'print explanation of superseded data      '43 - Q54 - 06/17/08
        PrintLine(FileNum, " " & PointID)
        ' This datum note and the pointer to the explanation file are written for every station.
        PrintLine(FileNum, " " & PointID & ".NGS no longer adjusts projects to the NAD 27 or NGVD 29 datums.")
        PrintLine(FileNum, " " & PointID & ".See file dsdata.txt to determine how the superseded data were derived.")       '46 - Q54 - 06/17/08
        PrintLine(FileNum, " " & PointID)
        ' The file number is taken whether or not Monument.dat is opened below.
        MonFile = FreeFile()

        '       Print Marker & Setting Stuff             '47 - 06/17/08
        If Trim(RemNull(Desc.SurfMkr)) <> "" Then
            ' The marker code is formatted to two characters and trimmed before being compared
            ' with the code part of each Monument.dat line.
            IPt = Trim(Fmt3(Desc.SurfMkr, 2))
            FileOpen(MonFile, modWriteDesc.SupportFilePath & "Monument.dat", OpenMode.Input)
            ' Each line of Monument.dat is read as code;text. A line without ";" gives Pos = 0,
            ' and Left(MonLine, -1) then throws. If no code matches, the loop stops at end of file
            ' and no marker text is printed.
            Do Until EOF(MonFile)
                MonLine = LineInput(MonFile)
                Pos = InStr(1, MonLine, ";")
                MonCode = Left(MonLine, Pos - 1)
                If MonCode = IPt Then Exit Do
            Loop
            If MonCode <> IPt Then MonLine = ""
            FileClose(MonFile)
            ' The marker row shows the raw code and the upper-cased text after the first ";" of
            ' the matching line. When no line matched, MonLine was cleared, so only "code = " is
            ' printed.
            Print(FileNum, " " & PointID & "_MARKER: " & Desc.SurfMkr & " = ")
            PrintLine(FileNum, UCase(Mid(MonLine, Pos + 1)))
        End If
        ' "##" shows the setting number without leading zeros, so "07" prints as "7". Because a
        ' zero value formats to an empty string, a zero or blank setting prints nothing before " =
        ' ".
        Print(FileNum, " " & PointID & "_SETTING: " & Val(Desc.SurfSet).ToString("##") & " = ")

        ' Only the text before the first ":" of the setting phrase is printed. Setting "15"
        ' ignores the phrase and prints a fixed rod sentence followed by a continuation row.
        IPt = SetPhrase(CShort(Val(Desc.SurfSet)))
        If InStr(IPt, ":") > 0 Then
            IPt = Left(IPt, InStr(IPt, ":") - 1)
        End If
        If Desc.SurfSet = "15" Then
            PrintLine(FileNum, "A METAL ROD DRIVEN INTO GROUND.")
            PrintLine(FileNum, " " & PointID & "+SETTING: SEE TEXT FOR ADDITIONAL INFORMATION.")
        Else
            PrintLine(FileNum, IPt)
        End If


        'Added Surface Mark Comment and Stamping - 4/29/2009
        If Trim(RemNull(Desc.SurfSetPhrase)) <> "" Then
            PrintLine(FileNum, " " & PointID & "_SP_SET: " & Trim(RemNull(Desc.SurfSetPhrase)))
        End If

        If Trim(RemNull(Desc.Stamping)) <> "" Then
            PrintLine(FileNum, " " & PointID & "_STAMPING: " & Desc.Stamping)
        End If

        If Trim(RemNull(Desc.LogoAgcyCode)) <> "" Then
            PrintLine(FileNum, " " & PointID & "_MARK LOGO: " & Desc.LogoAgcyCode)
        End If

        'Print Reference Mark Projection - 20160414
        If Desc.RFP = "P" Then
            ' Projecting and recessed marks print the trimmed height followed by CENTIMETERS only
            ' for the "CM" unit and INCHES for any other unit. A flush mark has no height, and any
            ' other code prints no projection row.
            Print(FileNum, " " & PointID & "_PROJECTION: PROJECTING ")
            Print(FileNum, Trim(RemNull(Desc.RFPHeight)) & " ")
            If Desc.RFPUnits = "CM" Then
                PrintLine(FileNum, "CENTIMETERS")
            Else
                PrintLine(FileNum, "INCHES")
            End If
        ElseIf Desc.RFP = "R" Then
            Print(FileNum, " " & PointID & "_PROJECTION: RECESSED ")
            Print(FileNum, Trim(RemNull(Desc.RFPHeight)) & " ")
            If Desc.RFPUnits = "CM" Then
                PrintLine(FileNum, "CENTIMETERS")
            Else
                PrintLine(FileNum, "INCHES")
            End If
        ElseIf Desc.RFP = "F" Then
            PrintLine(FileNum, " " & PointID & "_PROJECTION: FLUSH")
        End If

        ' Each known magnetic code prints one fixed explanation row; unknown or blank codes print
        ' nothing.
        Select Case Desc.SurfMag
            Case "A"
                PrintLine(FileNum, " " & PointID & "_MAGNETIC: A = STEEL ROD ADJACENT TO MONUMENT")
            Case "B"
                PrintLine(FileNum, " " & PointID & "_MAGNETIC: B = BAR MAGNET IMBEDDED IN MONUMENT")
            Case "H"
                PrintLine(FileNum, " " & PointID & "_MAGNETIC: H = BAR MAGNET SET IN DRILL HOLE")
            Case "I"
                PrintLine(FileNum, " " & PointID & "_MAGNETIC: I = MARKER IS A STEEL ROD")
            Case "M"
                PrintLine(FileNum, " " & PointID & "_MAGNETIC: M = MARKER EQUIPPED WITH BAR MAGNET")
            Case "N"
                PrintLine(FileNum, " " & PointID & "_MAGNETIC: N = NO MAGNETIC MATERIAL")
            Case "O"
                PrintLine(FileNum, " " & PointID & "_MAGNETIC: O = OTHER; SEE DESCRIPTION")
            Case "P"
                PrintLine(FileNum, " " & PointID & "_MAGNETIC: P = MARKER IS A STEEL PIPE")
            Case "R"
                PrintLine(FileNum, " " & PointID & "_MAGNETIC: R = STEEL ROD INBEDDED IN MONUMENT")
            Case "S"
                PrintLine(FileNum, " " & PointID & "_MAGNETIC: S = STEEL SPIKE IMBEDDED IN MONUMENT")
            Case "T"
                PrintLine(FileNum, " " & PointID & "_MAGNETIC: T = STEEL SPIKE ADJACENT TO MONUMENT")
        End Select

        ' The stability row starts with the raw code. Codes A and C continue on a second
        ' "+STABILITY" row, and any code other than A to D leaves the row without a description.
        If Trim(RemNull(Desc.StabOver)) <> "" Then
            Print(FileNum, " " & PointID & "_STABILITY: " & Desc.StabOver & " = ")
            Select Case Desc.StabOver
                Case "A"
                    PrintLine(FileNum, "MOST RELIABLE AND EXPECTED TO HOLD")
                    PrintLine(FileNum, " " & PointID & "+STABILITY: POSITION/ELEVATION WELL")
                Case "B"
                    PrintLine(FileNum, "PROBABLY HOLD POSTION/ELEVATION WELL")
                Case "C"
                    PrintLine(FileNum, "MAY HOLD, BUT OF TYPE COMMONLY SUBJECT TO")
                    PrintLine(FileNum, " " & PointID & "+STABILITY: SURFACE MOTION")
                Case "D"
                    PrintLine(FileNum, "MARK OF QUESTIONABLE OR UNKNOWN STABILITY")
            End Select
        End If
        ' When the report date is blank, this writes a fallback into the shared Desc record (the
        ' recovery date if present, otherwise the monument date), so the change remains after this
        ' call.
        If Desc.Satellite = "Y" Or Desc.Satellite = "N" Then
            If Trim(Desc.SatRptDt) = "" Then                            '55 - 06/17/08
                If Trim(Desc.RcvrDate) <> "" Then       'Change section to write the receiver date if the station is photocontrol and no sat report date is entered. 06-03-2011
                    Desc.SatRptDt = Desc.RcvrDate
                Else
                    Desc.SatRptDt = Desc.MonDate
                End If
            End If
        End If
        ' Y and N differ only in the word NOT. Both print the date through CnvDt, after the
        ' fallback above has been applied.
        If Desc.Satellite = "Y" Then                                    '55 - 06/17/08
            Print(FileNum, " " & PointID & "_SATELLITE: THE SITE LOCATION WAS")
            PrintLine(FileNum, " REPORTED AS SUITABLE FOR")
            PrintLine(FileNum, " " & PointID & "+SATELLITE: SATELLITE OBSERVATIONS - " & CnvDt(Desc.SatRptDt))
        End If
        If Desc.Satellite = "N" Then                                    '55 - Q61 - 06/17/08
            Print(FileNum, " " & PointID & "_SATELLITE: THE SITE LOCATION WAS")
            PrintLine(FileNum, " REPORTED AS NOT SUITABLE FOR")
            PrintLine(FileNum, " " & PointID & "+SATELLITE: SATELLITE OBSERVATIONS - " & CnvDt(Desc.SatRptDt))
        End If
        ' Depths in "FT" are labelled feet, and any other unit is labelled meters; the sleeve
        ' depth below follows the same rule.
        If Trim(RemNull(Desc.RPDepth)) <> "" Then
            Print(FileNum, " " & PointID & "_ROD/PIPE-DEPTH: " & Trim(RemNull(Desc.RPDepth)))
            If Desc.RPUnits = "FT" Then
                PrintLine(FileNum, " feet")
            Else
                PrintLine(FileNum, " meters")
            End If
        End If
        If Trim(RemNull(Desc.SleeveDepth)) <> "" Then                   '58 - Q63 - 06/17/08
            Print(FileNum, " " & PointID & "_SLEEVE-DEPTH  : " & Trim(RemNull(Desc.SleeveDepth)))
            If Desc.SlDepthUnits = "FT" Then
                PrintLine(FileNum, " feet")
            Else
                PrintLine(FileNum, " meters")
            End If
        End If
        PrintLine(FileNum, " " & PointID)                     ' 0'60

        'Print recomendary  --- 06/17/08
        Print(FileNum, " " & PointID & "  HISTORY", TAB(22), "- Date")
        ' RecHistory is read as 18-character records, at most 50. Record j starts at 18*(j-1)+1:
        ' characters 1-8 are the date, character 9 the condition and characters 10-15 the
        ' reporter. The first record whose first character is a space ends the list.
        PrintLine(FileNum, TAB(33), "Condition", TAB(50), "Report By")
        IPt = RemNull(Desc.RecHistory)
        For j = 1 To 50
            If Mid(IPt, j * 18 - 17, 1) = " " Then Exit For
            Print(FileNum, " " & PointID & "  HISTORY", TAB(22), "- ")
            Print(FileNum, Mid(IPt, j * 18 - 17, 8))                           'date
            CondCode = Mid(IPt, j * 18 - 9, 1)                           'condition
            Select Case CondCode
                Case "F"
                    Print(FileNum, TAB(33), "FIRST OBSERVED")
                Case "M", "S"
                    ' M or S prints MONUMENTED only for the first record. In later records, and
                    ' for unknown codes, the condition column is left blank while the date and
                    ' reporter are still printed.
                    If j = 1 Then Print(FileNum, TAB(33), "MONUMENTED")
                Case "G"
                    Print(FileNum, TAB(33), "GOOD")
                Case "O"
                    Print(FileNum, TAB(33), "SEE DESCRIPTION")
                Case "P"
                    Print(FileNum, TAB(33), "POOR")
                Case "N"
                    Print(FileNum, TAB(33), "MARK NOT FOUND")
                Case "X"
                    Print(FileNum, TAB(33), "DESTROYED")
            End Select
            PrintLine(FileNum, TAB(50), Mid(IPt, j * 18 - 8, 6))
        Next j  '     L PAGE

        ' After the stored history, the current condition adds one more row: monumented or
        ' first-observed for M and S, depending on whether the surface category is "L". A "G"
        ' condition adds the monument row first when RecCode is "F", then the GOOD recovery row.
        ' Unlisted conditions add nothing.
        Select Case Desc.Condition
            Case "M", "S"
                Print(FileNum, " " & PointID & "  HISTORY", TAB(22), "- ")
                Print(FileNum, Desc.MonDate)
                If Desc.SurfCat = "L" Then                                      'Print "First observed" if Marker type is lost. - 11/12/2009
                    Print(FileNum, TAB(33), "FIRST OBSERVED")
                Else
                    Print(FileNum, TAB(33), "MONUMENTED")
                End If
                PrintLine(FileNum, TAB(50), Desc.MonAgcySymbol)
            Case "G"
                If Desc.RecCode = "F" Then
                    Print(FileNum, " " & PointID & "  HISTORY", TAB(22), "- ")
                    Print(FileNum, Desc.MonDate)
                    If Desc.SurfCat = "L" Then                                      'Print "First observed" if Marker type is lost. - 11/12/2009
                        Print(FileNum, TAB(33), "FIRST OBSERVED")
                    Else
                        Print(FileNum, TAB(33), "MONUMENTED")
                    End If
                    PrintLine(FileNum, TAB(50), Desc.MonAgcySymbol)
                End If
                Print(FileNum, " " & PointID & "  HISTORY", TAB(22), "- ")
                Print(FileNum, Desc.RcvrDate)
                Print(FileNum, TAB(33), "GOOD")
                PrintLine(FileNum, TAB(50), Desc.RcvrAgcySymbol)
            Case "O"
                Print(FileNum, " " & PointID & "  HISTORY", TAB(22), "- ")
                Print(FileNum, Desc.RcvrDate)
                Print(FileNum, TAB(33), "SEE DESCRIPTION")
                PrintLine(FileNum, TAB(50), Desc.RcvrAgcySymbol)
            Case "P"
                Print(FileNum, " " & PointID & "  HISTORY", TAB(22), "- ")
                Print(FileNum, Desc.RcvrDate)
                Print(FileNum, TAB(33), "POOR")
                PrintLine(FileNum, TAB(50), Desc.RcvrAgcySymbol)
            Case "N"
                Print(FileNum, " " & PointID & "  HISTORY", TAB(22), "- ")
                Print(FileNum, Desc.RcvrDate)
                Print(FileNum, TAB(33), "NOT RECOVERED")
                PrintLine(FileNum, TAB(50), Desc.RcvrAgcySymbol)
            Case "X", "Y"
                Print(FileNum, " " & PointID & "  HISTORY", TAB(22), "- ")
                Print(FileNum, Desc.RcvrDate)
                Print(FileNum, TAB(33), "DESTROYED")
                PrintLine(FileNum, TAB(50), Desc.RcvrAgcySymbol)
        End Select

        PrintLine(FileNum, " " & PointID)                               '64c down 1 line


        ' print historical control text    ----- # 34
        Azim = Trim(RemNull(Desc.HistoricalText))
        ' Azim is reused here as the buffer for the historical text. A space is appended so the
        ' last word is flushed by the same space-handling branch as every other word.
        If Azim <> "" Then
            ' dt still holds the datum label from the top of the routine. It is reset because it
            ' now tracks the previous character, and its first character feeds Asc.
            dt = " "
            ss = ""
            DD = ""
            Azim = Azim & " "                                               'to process final piece of ht text when control istd

            ' The text is reflowed into rows of under 69 characters. ss collects the current word,
            ' DD the current row, and dt the last non-empty character. Null characters are skipped
            ' and line feeds are dropped.
            For Pos = 1 To Len(Azim)
                dc = Mid(Azim, Pos, 1)
                If Not dc = vbNullChar Then
                    ' A carriage return forces the row out, together with its pending word. A row
                    ' starting with "DESCRIBED BY" or "RECOVERY NOTE" first prints the matching
                    ' section heading, and the recovery heading uses the most recent 4-digit
                    ' numeric word seen, stored in RefPt.
                    If dc = vbCr Then
                        ' Any 4-digit numeric word, for example "1234", replaces RefPt, so the
                        ' recovery heading shows the last such word seen before its row is
                        ' flushed.
                        If Len(ss) = 4 And IsNumeric(ss) Then RefPt = ss  'get ref date
                        DD = DD & " " & ss
                        If Left(DD, 12) = "DESCRIBED BY" Then
                            PrintLine(FileNum, " " & PointID, TAB(34), "STATION DESCRIPTION")
                            PrintLine(FileNum, " " & PointID)
                        ElseIf Left(DD, 13) = "RECOVERY NOTE" Then
                            PrintLine(FileNum, " " & PointID, TAB(34), "STATION RECOVERY (" & RefPt & ")")
                            PrintLine(FileNum, " " & PointID)
                        End If
                        PrintLine(FileNum, " " & PointID & "'" & DD)
                        dc = ""
                        ss = ""
                        DD = ""
                    End If
                    ' Blanking the line feed, like blanking the carriage return above, keeps both
                    ' out of the words and stops them from updating dt.
                    If dc = vbLf Then dc = ""
                    If dc <> " " And dc <> vbCr Then
                        ss = ss & dc                                            'this text fits in a line
                        If Len(ss) = 4 And IsNumeric(ss) Then RefPt = ss      'get ref date
                    Else
                        ' A space right after a digit is kept inside the current word, so a number
                        ' stays on the same row as the word that follows it.
                        If Asc(dt) > 47 And Asc(dt) < 58 Then     'digit right before a blank-dont cut word
                            ss = ss & dc
                            If Len(ss) = 4 And IsNumeric(ss) Then RefPt = ss
                        ElseIf Len(DD & " " & ss) < 69 Then
                            ' A word joins the row only while row + space + word stays under 69
                            ' characters. For example, a 60-character row and a 10-character word
                            ' total 71, so the row is printed and the word starts the next row.
                            DD = LTrim(DD & " " & ss)
                            ss = ""
                        Else
                            PrintLine(FileNum, " " & PointID & "'" & DD)
                            DD = ss
                            ss = ""
                        End If
                    End If
                    ' dt is not updated for blanked characters, which keeps it non-empty; Asc
                    ' raises an error on an empty string.
                    If dc <> "" Then dt = dc
                End If
            Next Pos
            ' Any text still held in DD after the last character is flushed as a final row.
            If DD <> "" Then
                PrintLine(FileNum, " " & PointID & "'" & DD)
            End If
        End If    '# 64E

        PrintLine(FileNum, " " & PointID)
        ' Reset again because dt holds the last character of the historical text, which must not
        ' affect the first space test of the descriptive text.
        dt = " "
        If Trim(RemNull(Desc.DescriptiveText)) <> "" Then           '66  - Q67 - 06/17/08
            'Print STATION DESCRIPTION or RECOVERY note header on new page
            AgcyName = ""
            ' A "D" code prints a description heading credited to the monumenting agency. A
            ' RecCode of "F" prints a description heading credited to the recovering agency. Any
            ' other case prints a recovery heading whose year is the first four characters of
            ' RcvrDate.
            If Desc.DRCode = "D" Then
                GetAgcyGrpCode(Desc.MonAgcySymbol, IPt, AgcyName)                '68 - 06/17/08
                PrintLine(FileNum, " " & PointID, TAB(34), "STATION DESCRIPTION")
                PrintLine(FileNum, " " & PointID)
                PrintLine(FileNum, " " & PointID & "'DESCRIBED BY " & AgcyName & " (" & Desc.MonCOP & ")")
            ElseIf Desc.RecCode = "F" Then
                GetAgcyGrpCode(Desc.RcvrAgcySymbol, IPt, AgcyName)
                PrintLine(FileNum, " " & PointID, TAB(34), "STATION DESCRIPTION")
                PrintLine(FileNum, " " & PointID)
                PrintLine(FileNum, " " & PointID & "'DESCRIBED BY " & AgcyName & " (" & Desc.RcvrCOP & ")")
            Else
                GetAgcyGrpCode(Desc.RcvrAgcySymbol, IPt, AgcyName)
                PrintLine(FileNum, " " & PointID, TAB(34), "STATION RECOVERY (" & Left(Desc.RcvrDate, 4) & ")")
                PrintLine(FileNum, " " & PointID)
                PrintLine(FileNum, " " & PointID & "'RECOVERY NOTE BY " & AgcyName & " (" & Desc.RcvrCOP & ")")
            End If
            ss = ""
            DD = ""
            ' The descriptive text is reflowed by the same rules as the historical text, except
            ' that carriage returns do not trigger headings and 4-digit words are not tracked.
            Azim = Trim(RemNull(Desc.DescriptiveText)) & " "      '<- processes final piece of text
            For Pos = 1 To Len(Azim)
                dc = Mid(Azim, Pos, 1)
                If Not dc = vbNullChar Then
                    ' A carriage return prints the current row with the pending word appended and
                    ' starts a fresh row.
                    If dc = vbCr Then
                        DD = DD & " " & ss
                        PrintLine(FileNum, " " & PointID & "'" & DD)
                        dc = ""
                        ss = ""
                        DD = ""
                    End If
                    If dc = vbLf Then dc = ""
                    If dc <> " " And dc <> vbCr Then
                        ss = ss & dc
                    Else
                        ' As in the historical text, a space after a digit stays inside the word,
                        ' and otherwise the word joins the row only while the row stays under 69
                        ' characters.
                        If Asc(dt) > 47 And Asc(dt) < 58 Then
                            ss = ss & dc
                        Else
                            If Len(DD & " " & ss) < 69 Then
                                DD = LTrim(DD & " " & ss)
                                ss = ""
                            Else
                                PrintLine(FileNum, " " & PointID & "'" & DD)
                                DD = ss
                                ss = ""
                            End If
                        End If
                    End If
                    If dc <> "" Then dt = dc
                End If
            Next Pos
            ' DD is trimmed before the test so that a row holding only spaces is not printed.
            If Trim(DD) <> "" Then PrintLine(FileNum, " " & PointID & "'" & DD)
        End If

        ' A form feed ends the station record. The error jumps skip it, so a record cut short by
        ' an error ends without a page break.
        PrintLine(FileNum, Chr(12))                                                                   ' 70

17:
    End Sub


End Module
