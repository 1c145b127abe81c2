Partial Module modWriteDesc

    Public Sub CreateDesFromHgz(strHgzFName As String, strDesFName As String, intTimeOut As Integer, ByRef ErrMsg As String)
        Dim bTextHead As String = "", strFileType As String = ""
        Dim fnum As Integer
        Dim HGZRecords() As String, PIDS() As String
        Dim NAVD() As String, IDBData() As String, AllHist() As String
        Dim VDATA1() As String, VDATA() As String, Hist() As String
        Dim VerObsPos As Short = 0, First30Pos As Short = 0, Last30Pos As Short = 0, ThirtyPos As Short = 0
        Dim RecNum As Integer
        Dim SSNum30 As Short
        Dim Designation30 As String = "", F30LatDeg As String = "", F30LongDeg As String = ""
        Dim LineHemi As String = ""
        Dim InfoBuffer As String = ""
        ' Byte length of the Desc structure, used as the fixed record length in Random mode, so
        ' FilePut at RecNum n writes at offset (n-1)*recordsize.
        Dim recordsize As Integer = Len(Desc)
        Dim x As Double
        Dim PID As String = ""
        Dim PidList As String = ""
        Dim GrpCode As String = ""
        Dim AgcyName As String = ""
        Dim AgencySymbol As String = ""

        Dim ATextPart As String = ""

        Dim I As Integer, J As Integer

        ' Starting indexes for the forward scans of the lookup arrays; each search resumes after
        ' the previous match, so it expects the lookup rows in the same PID order as the *30*
        ' lines.
        Dim PrevNAVDRec As Integer = 0
        Dim PrevVDataRec As Integer = 0
        Dim PrevHistRec As Integer = 0

        Dim strUrl As String = ""
        Dim strResponse As String = ""

        ReDim NAVD(0), HGZRecords(0), IDBData(0), VDATA1(0), AllHist(0)
        ' PIDS starts empty (upper bound -1) and is replaced by the Split result after the scan.
        ReDim PIDS(-1)
        ReDim VDATA(0)

        ' RecordNumber maps a station serial number to the .des record that holds it; zero means
        ' not yet written, which is what lets repeated *30* lines for one serial be skipped later.
        Array.Clear(RecordNumber, 0, RecordNumber.Length)
        HighSSN = 0
        LowSSN = 9999

        ' Empty file names end the routine at once, leaving ErrMsg unchanged and creating no
        ' files.
        If strHgzFName = "" Then Exit Sub
        If strDesFName = "" Then Exit Sub


        'load hgz file into array for processing
        modFU.FTA(strHgzFName, HGZRecords, strFileType, ErrMsg, False)
        ' FTA has loaded the hgz lines into HGZRecords; any error stops the routine before a
        ' progress bar or file is touched.
        If ErrMsg <> "" Then Exit Sub


        '*************************************************************************
        frmMain.PB.Maximum = UBound(HGZRecords)
        frmMain.PB.Value = 0
        frmMain.PB.Visible = True
        frmMain.sbStatusBar.Items(0).Text = "Searching .hgz file..."

        'Create the Connection File
        Dim fFile As Integer
        fFile = FreeFile()
        ' Output mode recreates Connections.tmp, so each run replaces the connection list of the
        ' previous one.
        FileOpen(fFile, gblAppDataFolder & "Connections.tmp", OpenMode.Output, OpenAccess.Write, OpenShare.Shared, -1)

        ' Positions are overwritten on each match, so if a tag repeats, the last VERTOBS, *10*,
        ' *11* or *12* line wins.
        For I = LBound(HGZRecords) To UBound(HGZRecords)
            frmMain.PB.Value = I
            If Mid(HGZRecords(I), 11, 7) = "VERTOBS" Then
                VerObsPos = I
                ' Agency symbol comes from columns 19-24 of the VERTOBS line; GetAgcyGrpCode fills
                ' the group code and agency name used in the header.
                AgencySymbol = Mid(HGZRecords(I), 19, 6)
                GetAgcyGrpCode(AgencySymbol, GrpCode, AgcyName)
            End If

            Select Case Mid(HGZRecords(I), 7, 4)
                Case "*10*"
                    First30Pos = I


                Case "*11*"
                    Last30Pos = I


                Case "*12*"
                    ThirtyPos = I


                Case "*13*", "*14*", "*15*"
                    ' Text from column 11 onward of each *13*-*15* line is appended with a
                    ' trailing space; it later becomes the B part of the header text.
                    LineHemi = LineHemi & Mid(HGZRecords(I), 11) & " "


                Case "*30*"
                    ' PID is read from columns 62-67; a valid PID is added once, in the order
                    ' first seen, to a space-separated list.
                    PID = Mid(HGZRecords(I), 62, 6)
                    If isValidPID(PID) Then
                        If InStr(PidList, PID) = 0 Then
                            PidList = PidList & " " & PID
                        End If
                    End If

                Case "*41*", "*42*"
                    ' The smaller of the two four-character numbers is written first, with F if it
                    ' was already first and B if swapped; e.g. "0012" and "0005" give "0005 0012
                    ' B".
                    If Val(Mid(HGZRecords(I), 17, 4)) < Val(Mid(HGZRecords(I), 21, 4)) Then
                        PrintLine(fFile, Mid(HGZRecords(I), 17, 4) & " " & Mid(HGZRecords(I), 21, 4) & " " & "F")
                    Else
                        PrintLine(fFile, Mid(HGZRecords(I), 21, 4) & " " & Mid(HGZRecords(I), 17, 4) & " " & "B")
                    End If

            End Select

        Next I
        FileClose(fFile)

        '*******************
        PidList = Trim(PidList)
        ' Trim removes the leading space that each append adds, so Split on single spaces yields
        ' just the PIDs.
        PIDS = Split(PidList, " ")


        If Trim(Mid(HGZRecords(VerObsPos), 11, 7)) <> "VERTOBS" Then
            ErrMsg = "Invalid file type." & vbNewLine & "VERTOBS expected."
        Else

            'Get Data
            If UBound(PIDS) >= 0 Then
                frmMain.PB.Value = 0
                frmMain.PB.Maximum = UBound(PIDS) + 1
                ' The three lookups run in order, and any ErrMsg stops the routine before the .des
                ' file is opened.
                GetIDBDataForAllJson(PIDS, IDBData, intTimeOut, ErrMsg, True)
                If ErrMsg <> "" Then Exit Sub

                frmMain.PB.Value = 0

                GetIntHistTextForAll(PIDS, AllHist, intTimeOut, ErrMsg, True)

                If ErrMsg <> "" Then Exit Sub
                frmMain.PB.Value = 0

                GetVDataForAll(PIDS, VDATA1, intTimeOut, ErrMsg, False)

                If ErrMsg <> "" Then Exit Sub
            Else
                ErrMsg = "No pids found in hgz file!"
                Exit Sub
            End If

            frmMain.sbStatusBar.Items(0).Text = "Creating header..."

            'Create Descriptive Text Portion of Header Record
            bTextHead = Space(34) & "L  " & _
                           Fmt3(Mid(HGZRecords(First30Pos), 12, 7), 8) & _
                           Fmt3(Mid(HGZRecords(VerObsPos), 19, 4), 4) & _
                           Fmt3(Mid(HGZRecords(VerObsPos), 8, 2), 2) & _
                           Fmt3(GrpCode, 1) & _
                           Fmt3(AgencySymbol, 6) & _
                           Fmt3(AgcyName, 80)


            ' A part is "A", the text of the *11* line and of the *12* line from column 11, each
            ' at width 70, then 140 spaces.
            ATextPart = "A" & Fmt3(Mid(HGZRecords(Last30Pos), 11, 70), 70) & _
                        Fmt3(Mid(HGZRecords(ThirtyPos), 11, 70), 70) & _
                        Space(140)

            ' B part is "B" plus the collected *13*-*15* text at width 770.
            LineHemi = "B" & Fmt3(LineHemi, 770)


            ClearDescVariable()
            ' SSNum "0000" marks the header record; dates, COP, state and vertical order/class
            ' come from fixed columns of the *10* line, and the position fields are blanked.
            Desc.SSNum = "0000"
            Desc.MonAgcySymbol = AgencySymbol
            Desc.RcvrAgcySymbol = AgencySymbol
            ' These gbl values keep the agency, COP and vertical order/class of the header for use
            ' elsewhere; gblAgency also fills RcvrAgcySymbol of records built from *30* lines.
            gblAgency = AgencySymbol
            Desc.MonDate = Mid(HGZRecords(First30Pos), 24, 8)
            Desc.RcvrDate = Mid(HGZRecords(First30Pos), 32, 8)
            Desc.Latitude = Space(12)
            Desc.Hemi1 = " "
            Desc.Longitude = Space(13)
            Desc.Hemi2 = " "
            Desc.OHt = Space(10)
            Desc.RcvrCOP = Fmt3(Mid(HGZRecords(First30Pos), 54, 3), 3)
            gblCOP = Desc.RcvrCOP
            Desc.State = Fmt3(Mid(HGZRecords(First30Pos), 48, 2), 2)
            Desc.Laplace = ""
            Desc.VDatum = Mid(HGZRecords(VerObsPos), 67, 2)
            Desc.HDat = "83"
            Desc.HOrder = " "
            Desc.HClass = " "
            Desc.VOrder = Mid(HGZRecords(First30Pos), 46, 1)
            Desc.VClass = Mid(HGZRecords(First30Pos), 47, 1)
            gblVOrder = Desc.VOrder
            gblVClass = Desc.VClass


            ' LastSSN is written as four digits, e.g. 27 becomes "0027".
            Desc.BoxScore = LastSSN.ToString("0000")

            '---------

            Desc.DescriptiveText = bTextHead & ATextPart & LineHemi
            ' Version major and minor, two digits each; e.g. version 3.7 gives "03.07".
            Desc.FileVersion = Fmt(My.Application.Info.Version.Major, "00") & "." & Fmt(My.Application.Info.Version.Minor, "00")
            Desc.EndOfRecMkr = "@"


            '******************
            'Create or Open exist .des file
            fnum = FreeFile()
            ' Random mode creates the file if needed and does not truncate an existing one.
            FileOpen(fnum, strDesFName, OpenMode.Random, , OpenShare.Shared, recordsize)

            ' The header is record 1 and RecordNumber(0) points to it; station records start at 2.
            RecordNumber(0) = 1
            RecNum = 1
            FilePut(fnum, Desc, RecNum)
            ClearDescVariable()


            '**********************************
            'Insert records into the new .des file
            frmMain.sbStatusBar.Items(0).Text = "Inserting data into new .des file..."
            ' Progress runs up to the value from Getlast30Rec; the guard near the end of the loop
            ' keeps Value below that maximum.
            frmMain.PB.Maximum = Getlast30Rec(HGZRecords)
            frmMain.PB.Value = 0

            Application.DoEvents()

            For I = LBound(HGZRecords) To UBound(HGZRecords)
                If Mid(HGZRecords(I), 7, 4) = "*30*" Then
                    PID = Mid(HGZRecords(I), 62, 6)
                    ' Serial number from columns 11-14 through Val; it indexes RecordNumber, so a
                    ' serial that already has a record is skipped.
                    SSNum30 = Val(Mid(HGZRecords(I), 11, 4))
                    Designation30 = Trim(Mid(HGZRecords(I), 15, 25))
                    F30LatDeg = Trim(Mid(HGZRecords(I), 68, 6))
                    F30LongDeg = Trim(Mid(HGZRecords(I), 74, 7))

                    If RecordNumber(SSNum30) = 0 Then
                        If isValidPID(PID) Then
                            ClearDescVariable()

                            ' Looks for the next IDB row with more than 37 fields whose field 4
                            ' equals the PID; if none matches, the record still gets the vertical
                            ' and history data but no IDB fields.
                            For J = PrevNAVDRec To UBound(IDBData)
                                NAVD = Split(IDBData(J), "|")
                                If UBound(NAVD) > 36 Then
                                    If NAVD(4) = PID Then

                                        Desc.SSNum = Format(SSNum30, "0000")
                                        Desc.DRCode = "R"
                                        Desc.RecCode = "M"
                                        Desc.UID = NAVD(1)
                                        ' A blank database designation falls back to the name in
                                        ' columns 15-39 of the *30* line.
                                        If Trim(RemNull(NAVD(2))) <> "" Then
                                            Desc.Designation = NAVD(2)
                                        Else
                                            Desc.Designation = Designation30
                                        End If
                                        Desc.VMNum = NAVD(3)
                                        Desc.Pid = NAVD(4)
                                        Desc.AliasName = NAVD(5)

                                        'Country
                                        'If we have a value in the database use it
                                        If Trim(RemNull(NAVD(6))) <> "" Then
                                            Desc.Country = NAVD(6)
                                            gblCountry = NAVD(6)
                                        Else
                                            Desc.Country = gblCountry
                                        End If

                                        'State
                                        'if the state is present in the database record use it
                                        If Trim(RemNull(NAVD(7))) <> "" Then
                                            Desc.State = NAVD(7)
                                            gblState = NAVD(7)
                                        Else
                                            Desc.State = gblState
                                        End If

                                        'County
                                        If Trim(RemNull(NAVD(8))) <> "" Then
                                            Desc.County = NAVD(8)
                                            gblCounty = NAVD(8)
                                        Else
                                            Desc.County = gblCounty
                                        End If

                                        Desc.MonAgcySymbol = NAVD(9)
                                        Desc.MonDate = NAVD(10)
                                        Desc.RcvrDate = NAVD(11)
                                        Desc.RcvrAgcySymbol = NAVD(12)
                                        Desc.RcvrCOP = ""
                                        Desc.Condition = NAVD(13)
                                        Desc.Satellite = NAVD(14)
                                        Desc.SurfMkr = NAVD(15)
                                        GetMonCatCode(Desc.SurfMkr, Desc.SurfCat)
                                        Desc.SurfMag = NAVD(16)
                                        Desc.StabOver = NAVD(17)
                                        ' Surface setting is forced to two digits, and its phrase
                                        ' is kept only for codes 30 to 41; e.g. "35" keeps field
                                        ' 19, "42" clears it.
                                        Desc.SurfSet = Format(Val(NAVD(18)), "00")
                                        If Val(Desc.SurfSet) > 29 And Val(Desc.SurfSet) < 42 Then
                                            Desc.SurfSetPhrase = NAVD(19)
                                        Else
                                            Desc.SurfSetPhrase = ""
                                        End If
                                        Desc.LogoAgcyCode = NAVD(20)
                                        Desc.Stamping = NAVD(21)
                                        Desc.UdgMkr = NAVD(22)
                                        Desc.UdgMag = NAVD(23)
                                        Desc.UdgStab = NAVD(24)
                                        Desc.UdgSet = NAVD(25)
                                        Desc.UdgSetDate = NAVD(26)
                                        Desc.RPDepth = NAVD(27)
                                        Desc.SleeveDepth = NAVD(28)

                                        ' The NAD 27 fields drop their first character.
                                        Desc.Lat27 = Mid(NAVD(29), 2)
                                        Desc.Lon27 = Mid(NAVD(30), 2)

                                        'If we have a position in the database use it
                                        If Trim(RemNull(Mid(NAVD(31), 1))) <> "" Then

                                            ' The first character of the position field is stored
                                            ' as the hemisphere and remembered; the rest is the
                                            ' coordinate text.
                                            Desc.Hemi1 = Left(NAVD(31), 1)
                                            gblHemi1 = Left(NAVD(31), 1)
                                            Desc.Latitude = Mid(NAVD(31), 2)

                                            Desc.Hemi2 = Left(NAVD(32), 1)
                                            gblHemi2 = Left(NAVD(32), 1)
                                            Desc.Longitude = Mid(NAVD(32), 2)

                                        Else
                                            ' With no database position, the last remembered
                                            ' hemispheres are paired with the *30* line's latitude
                                            ' (columns 68-73) and longitude (columns 74-80).
                                            Desc.Hemi1 = gblHemi1
                                            Desc.Latitude = F30LatDeg
                                            Desc.Hemi2 = gblHemi2
                                            Desc.Longitude = F30LongDeg
                                        End If

                                        Desc.HDat = "83"
                                        Desc.HSource = NAVD(33)
                                        Desc.HOrder = NAVD(34)
                                        Desc.HTech = NAVD(35)
                                        Desc.RFP = NAVD(36)
                                        Desc.RFPHeight = NAVD(37)

                                        ' Units are "CM" whenever a reference height string is
                                        ' present, two spaces otherwise.
                                        If NAVD(37) <> "" Then
                                            Desc.RFPUnits = "CM"
                                        Else
                                            Desc.RFPUnits = "  "
                                        End If

                                        PrevNAVDRec = (J + 1)
                                        Exit For

                                    End If
                                End If
                            Next J

                            For J = PrevVDataRec To UBound(VDATA1)
                                ' Vertical rows are matched on their first six characters; only
                                ' rows with exactly 15 fields fill Desc, but the scan position
                                ' moves past the matched row either way.
                                If Left(VDATA1(J), 6) = PID Then
                                    VDATA = Split(VDATA1(J), "|")
                                    If UBound(VDATA) = 14 Then
                                        Desc.OHt = VDATA(2)
                                        Desc.VSource = VDATA(3)
                                        Desc.VDatum = VDATA(5)
                                        Desc.VOrder = VDATA(12)
                                        Desc.VClass = VDATA(13)

                                        'If we have a value, scale it by 1000
                                        If VDATA(14) <> "" Then
                                            ' Gravity is scaled by 1000, e.g. 0.9801 becomes
                                            ' 980.1, before Fmt with pattern "#####0.0".
                                            x = Val(VDATA(14))
                                            x = x * 1000
                                            Desc.ModGrav = Fmt(x, "#####0.0")
                                        End If
                                    End If
                                    PrevVDataRec = (J + 1)
                                    Exit For
                                End If
                            Next J

                            '*******************
                            InfoBuffer = ""

                            For J = PrevHistRec To UBound(AllHist)
                                ' Every history row whose first six characters equal the PID adds
                                ' a heading of date, condition, agency and COP, then its text if
                                ' any, separated by blank lines.
                                If Left(AllHist(J), 6) = PID Then
                                    Hist = Split(AllHist(J), "|")
                                    InfoBuffer = InfoBuffer & "---------- Report Date: " & Hist(1) & "  Cond: " & Hist(2)
                                    InfoBuffer = InfoBuffer & "  Agency: " & Hist(3) & "  COP: " & Hist(4) & " ----------" & vbNewLine & vbNewLine
                                    If Hist(5) <> "" Then
                                        InfoBuffer = InfoBuffer & Hist(5) & vbNewLine & vbNewLine & vbNewLine
                                    End If

                                    If InfoBuffer <> "" And Not Left(AllHist(J), 6) = PID Then
                                        PrevHistRec = J
                                        Exit For
                                    End If
                                End If

                            Next J

                            ' Only the last 4900 characters are kept; e.g. a 6000-character buffer
                            ' loses its first 1100, so the end of the combined history survives.
                            If Len(InfoBuffer) <= 4900 Then
                                Desc.HistoricalText = InfoBuffer
                            Else
                                Desc.HistoricalText = Right(InfoBuffer, 4900)
                            End If

                            'Put the record into the file
                            RecNum = RecNum + 1
                            RecordNumber(SSNum30) = RecNum
                            FilePut(fnum, Desc, RecNum)
                            ClearDescVariable()
                        Else
                            '****************************************************
                            'Create a record from the *30* line for PIDs without database data
                            Desc.SSNum = SSNum30.ToString("0000")
                            ' Record code F with coordinates and designation taken straight from
                            ' the *30* line, horizontal source "S" and order "4".
                            Desc.DRCode = "R"
                            Desc.RecCode = "F"
                            Desc.Designation = Mid(HGZRecords(I), 15, 25)
                            Desc.Latitude = Mid(HGZRecords(I), 68, 6)
                            Desc.Longitude = Mid(HGZRecords(I), 74, 7)
                            Desc.HSource = "S"
                            Desc.HOrder = "4"
                            '*******************************************
                            'get state and county info for NGS when missing
                            strUrl = BaseUrl & "/get_counties/getcounties?1=" & Left(Desc.Latitude, 2) & "-" & Mid(Desc.Latitude, 3, 2) & "-" & Mid(Desc.Latitude, 5, 2) & ".0" & "_" &
                                Left(Desc.Longitude, 3) & "-" & Mid(Desc.Longitude, 4, 2) & "-" & Mid(Desc.Longitude, 6, 2) & ".0"

                            ' On success, state and county are cut from fixed offsets after the
                            ' first "<p>" in the response; on failure they keep their cleared
                            ' values and the record is still written.
                            GetIntData(strUrl, strResponse, intTimeOut, QueryType.Ngs, ErrMsg)
                            If ErrMsg = "" Then
                                Desc.State = Mid(strResponse, InStr(1, strResponse, "<p>") + 32, 2)
                                Desc.County = Mid(strResponse, InStr(1, strResponse, "<p>") + 35, 25)
                            End If


                            '*******************************************
                            Desc.Country = gblCountry

                            Desc.Hemi1 = gblHemi1
                            Desc.Hemi2 = gblHemi2
                            Desc.RcvrAgcySymbol = gblAgency


                            Desc.SurfCat = "O"
                            Desc.SurfMkr = "Z"
                            Desc.SurfSet = "00"
                            Desc.DescriptiveText = "NO DESCRIPTIVE TEXT"
                            Dim rlon As Double
                            Dim rlat As Double

                            ' Latitude and longitude text is converted to radians so GetQuad can
                            ' compute the quad for this record.
                            rlat = DMSToRad(Desc.Latitude)
                            rlon = DMSToRad(Desc.Longitude)
                            Desc.Quad = GetQuad(rlat, rlon)

                            RecNum = RecNum + 1
                            RecordNumber(SSNum30) = RecNum


                            FilePut(fnum, Desc, RecNum)
                            ClearDescVariable()

                        End If
                    End If
                End If

                ' The loop stops at the first *40* line, so *30* lines after it produce no
                ' records.
                If Mid(HGZRecords(I), 7, 4) = "*40*" Then
                    Exit For
                Else
                    If I < frmMain.PB.Maximum Then
                        frmMain.PB.Value = I
                    End If
                End If

            Next I
            '*****************
            FileClose()
            ' FileClose with no arguments has closed every file opened with FileOpen, including
            ' the .des file, before ReIndex runs on it.
            frmMain.PB.Visible = False
            frmMain.sbStatusBar.Items(0).Text = "Reindexing..."

            ReIndex(strDesFName, ErrMsg)

        End If
    End Sub

End Module
