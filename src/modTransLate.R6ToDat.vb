' Converts a leveling observation file into a text adjustment input: lines are read, dispatched on
' their three-character record code, and collected into four string sections that are joined and
' saved at the end. Station records fill arrays indexed by station serial number, which later
' passes reuse for elevation lookup and grid projection. A 43* record emits a line using the
' from/to stations, length and elevation difference left by the 41* or 42* record before it, so
' record order matters. Stations are written as zero-padded serial numbers in mode 0 or as PIDs in
' mode 1.
Partial Module modTransLate


    ''' <summary>
    ''' Any non-empty ErrMsg set by a helper ends the method before the output file is written, so
    ''' callers should test ErrMsg rather than the file.
    ''' </summary>
    Sub R6toDat(ByVal inFile As String, ByVal OutFile As String, ByVal intMode As Integer, ByRef ErrMsg As String)
        'intMode 0=SSN, 1=PID, 2=GPS
        Dim inp_file() As String
        Dim PIDb() As String
        Dim VData() As String
        Dim VDataElements() As String
        Dim LineStr As String = ""
        Dim CntrlStr As String = ""
        Dim OutLL As String = ""
        Dim OutCmnt As String = ""
        Dim OutLines As String = ""
        Dim OutLine As String = ""
        Dim DistUnits As String = ""
        Dim Dir As String = ""
        Dim CurInst As String = ""
        Dim CurRod As String = ""
        Dim CurRod2 As String = ""
        Dim strFileType As String = ""
        Dim InstDat As String = ""
        Dim RodDat As String = ""
        Dim Lambda As String = ""

        Dim Len1 As Double
        Dim FromSSN As Integer
        Dim ElevDiff As Double
        Dim LonRad As Double
        Dim LatRad As Double
        Dim ToSSN As Integer
        Dim Grh As Double
        Dim Northing As Double
        Dim Easting As Double
        Dim hK As Double
        Dim ZoneNo As Short
        Dim ZonStr As String = ""
        ' Extents start at opposite ends so the first station record overwrites both low and high;
        ' only the longitude extents are used later.
        Dim LowLat As Double = 90
        Dim HighLat As Double = 0
        Dim LowLong As Double = 360
        Dim HighLong As Double = 0
        Dim MidLonRad As Double
        Dim MidLon As Double
        Dim strField As String
        Dim VDate As Date
        Dim ElevAdj As Double
        Dim LonDeg As Double
        Dim LatDeg As Double
        Dim i As Integer

        ReDim inp_file(0)
        ReDim PIDb(0)
        ReDim VData(0)
        ReDim VDataElements(0)

        ErrMsg = ""

        ' SSN, LowSSN, HighSSN and the PID, Des, DesEl and LatLon arrays are not declared in this
        ' method, so they are reset here to avoid carrying stations over from an earlier run.
        SSN = 0
        ReDim DesEl(0), Des(0), PID(0), LatLon(0)
        ' Mode 2 is refused before the input file is read, leaving no output.
        If intMode = 2 Then ErrMsg = "GPS ID mode not supported!" : Exit Sub
        FTA(inFile, inp_file, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub
        HighSSN = 0
        LowSSN = 9999
        For i = LBound(inp_file) To UBound(inp_file)
            Select Case Left$(inp_file(i), 3)
                Case "10*"
                    OutCmnt = OutCmnt & "# " & Mid$(inp_file(i), 4, 15) & vbCrLf
                Case "11*"
                    OutCmnt = OutCmnt & "# " & Mid$(inp_file(i), 4) & vbCrLf
                Case "12*"
                    OutCmnt = OutCmnt & "# " & Mid$(inp_file(i), 4) & vbCrLf
                Case "13*"
                    OutCmnt = OutCmnt & "# " & Mid$(inp_file(i), 4) & vbCrLf
                Case "14*"
                    OutCmnt = OutCmnt & "# " & Mid$(inp_file(i), 4) & vbCrLf
                Case "15*"
                    OutCmnt = OutCmnt & "# " & Mid$(inp_file(i), 4) & vbCrLf
                Case "16*"
                Case "17*"
                Case "25*"
                Case "30*"
                    ' Station record columns: serial number at 10-13, PID at 4-9, latitude at
                    ' 15-20, longitude at 22-28, designation at 30-79.
                    SSN = Val(Mid$(inp_file(i), 10, 4))
                    If SSN < LowSSN Then LowSSN = SSN
                    If SSN > HighSSN Then
                        HighSSN = SSN
                        ' Arrays grow only when a higher serial number appears, and Preserve keeps
                        ' earlier stations; skipped serial numbers hold no PID and are passed over
                        ' by the later empty-string tests.
                        ReDim Preserve PID(HighSSN), Des(HighSSN), DesEl(HighSSN), LatLon(HighSSN)
                    End If
                    PID(SSN) = Mid$(inp_file(i), 4, 6)
                    Des(SSN) = Mid$(inp_file(i), 30, 50)
                    ' Latitude (6 characters) and longitude (7 characters) are stored joined,
                    ' which is why the projection loop splits them at character 6.
                    LatLon(SSN) = Mid$(inp_file(i), 15, 6) & Mid$(inp_file(i), 22, 7)
                    strField = Mid$(inp_file(i), 15, 6)
                    LatDeg = DMSToDeg(strField)
                    strField = Mid$(inp_file(i), 22, 7)
                    LonDeg = DMSToDeg(strField)
                    If LatDeg < LowLat Then LowLat = LatDeg
                    If LatDeg > HighLat Then HighLat = LatDeg
                    If LonDeg < LowLong Then LowLong = LonDeg
                    If LonDeg > HighLong Then HighLong = LonDeg
                Case "31*"
                Case "40*"
                    strField = Mid$(inp_file(i), 4, 8)
                    VDate = CnvDt2(strField)
                    ' Instrument and rod lookups are repeated only when the ID in the record
                    ' changes from the previous 40* record.
                    If CurInst <> Trim$(Mid$(inp_file(i), 15, 8)) Then
                        CurInst = Mid$(inp_file(i), 15, 8)
                        GetInstData(CurInst, InstDat, VDate, ErrMsg)
                        If ErrMsg <> "" Then Exit Sub
                        ElevAdj = Val(Mid$(InstDat, 78, 3))
                    End If
                    If CurRod <> Trim$(Mid$(inp_file(i), 27, 8)) Then
                        CurRod = Trim$(Mid$(inp_file(i), 27, 8))
                        GetRodData(CurRod, 1, RodDat, ErrMsg)
                        If ErrMsg <> "" Then Exit Sub
                        Lambda = Mid$(RodDat, 70, 2)
                    End If
                    If CurRod2 <> Trim$(Mid$(inp_file(i), 38, 8)) Then
                        CurRod2 = Trim$(Mid$(inp_file(i), 38, 8))
                        GetRodData(CurRod, 1, RodDat, ErrMsg)
                        If ErrMsg <> "" Then Exit Sub
                    End If

                Case "41*"
                    ' 41* and 42* records are parsed identically; their values stay in place until
                    ' the next 43* record uses them.
                    FromSSN = Val(Mid$(inp_file(i), 12, 4))
                    ToSSN = Val(Mid$(inp_file(i), 16, 4))
                    DistUnits = Mid$(inp_file(i), 57, 2)
                    Len1 = Val(Mid$(inp_file(i), 59, 5))
                    Len1 = ConvToMt(Len1, DistUnits)
                    Dir = Mid$(inp_file(i), 64, 2)
                    ElevDiff = Val(Mid$(inp_file(i), 66, 10))
                Case "42*"
                    FromSSN = Val(Mid$(inp_file(i), 12, 4))
                    ToSSN = Val(Mid$(inp_file(i), 16, 4))
                    DistUnits = Mid$(inp_file(i), 57, 2)
                    Len1 = Val(Mid$(inp_file(i), 59, 5))
                    Len1 = ConvToMt(Len1, DistUnits)
                    Dir = Mid$(inp_file(i), 64, 2)
                    ElevDiff = Val(Mid$(inp_file(i), 66, 10))
                Case "43*"
                    If Mid$(inp_file(i), 42, 1) = " " Then
                        ' Only records with a blank at column 42 are used; six correction fields
                        ' are added in thousandths, e.g. ElevDiff 1.23456 with fields 12 and -5
                        ' and the rest zero gives 1.24156.
                        ElevDiff = ElevDiff + Val(Mid$(inp_file(i), 43, 7)) / 1000# + Val(Mid$(inp_file(i), 51, 7)) / 1000# + Val(Mid$(inp_file(i), 59, 6)) / 1000# + Val(Mid$(inp_file(i), 65, 6)) / 1000# + Val(Mid$(inp_file(i), 71, 6)) / 1000# + Val(Mid$(inp_file(i), 77, 6)) / 1000#
                        If intMode = 0 Then
                            OutLine = "L " & Fmt(FromSSN, "0000") & "-" & Fmt(ToSSN, "0000") & " "
                        ElseIf intMode = 1 Then
                            OutLine = "L " & PID(FromSSN) & "-" & PID(ToSSN) & " "
                        End If
                        OutLine = OutLine & Fmt(ElevDiff, "###0.00000") & " "
                        OutLine = OutLine & Fmt(Len1, "###0") & " "
                        OutLine = OutLine & "'" & Des(ToSSN)
                        LineStr = LineStr & OutLine & vbCrLf
                    End If
                Case "44*"
                Case "65*"
                Case "AD$"
                'do nothing
                Case Else
                    ' An unrecognized record is kept as a comment only when it is the first line
                    ' of the file.
                    If i = LBound(inp_file) Then
                        OutCmnt = OutCmnt & "# " & Mid$(inp_file(i), 4) & vbCrLf
                    End If
            End Select
        Next
        ' ReDim without Preserve clears any earlier elevations before they are refilled from the
        ' lookup below.
        ReDim DesEl(HighSSN)
        i = 0
        For SSN = LowSSN To HighSSN
            If PID(SSN) <> "" Then
                ' PIDb is a gap-free list of PIDs in ascending serial order, which is what the
                ' bulk lookup receives.
                ReDim Preserve PIDb(i)
                PIDb(i) = PID(SSN)
                i = i + 1
            End If
        Next
        GetVDataForAll(PIDb, VData, gblTimeOut, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub
        For SSN = LowSSN To HighSSN
            If PID(SSN) <> "" Then
                ' VData(i) is read as belonging to PIDb(i), so the loop finds the PIDb position of
                ' each station; if a PID appears more than once, the last match wins.
                For i = LBound(PIDb) To UBound(PIDb)
                    If PID(SSN) = PIDb(i) Then
                        VDataElements = Split(VData(i), "|")
                        ' The third "|" field of the returned record is taken as the station
                        ' elevation.
                        DesEl(SSN) = Fmt(VDataElements(2), "###0.00000")
                    End If
                Next
            End If
        Next
        ' Elevation lines are written commented out, so no station is held fixed until a user
        ' removes the "#".
        OutCmnt = OutCmnt & "# REMOVE '#' TO CONSTRAIN - ADJ ELEVATIONS ARE FROM IDB" & vbCrLf
        For SSN = LowSSN To HighSSN
            If PID(SSN) <> "" Then
                If intMode = 0 Then
                    CntrlStr = CntrlStr & "# E " & Fmt(SSN, "0000") & " " & DesEl(SSN) & " !" & vbCrLf
                ElseIf intMode = 1 Then
                    CntrlStr = CntrlStr & "# E " & PID(SSN) & " " & DesEl(SSN) & " !" & vbCrLf
                End If
            End If
        Next
        ' One zone is chosen from the middle of the longitude range, e.g. 80.5 and 81.5 give 81.0,
        ' so every station is projected into that same zone.
        MidLon = (LowLong + HighLong) / 2
        MidLonRad = DegToRad(MidLon)
        UTMConst(ZonStr, MidLonRad, ZoneNo)
        For SSN = LowSSN To HighSSN
            ' Only stations that had a 30* record have LatLon set; each gets one "C" line with
            ' northing and easting.
            If LatLon(SSN) <> "" Then
                strField = Left$(LatLon(SSN), 6)
                LatRad = DMSToRad(strField)
                strField = Mid$(LatLon(SSN), 7)
                LonRad = DMSToRad(strField)
                GPPCTM(ZonStr, LatRad, LonRad, Northing, Easting, Grh, hK)
                If intMode = 0 Then
                    OutLL = OutLL & "C " & Fmt(SSN, "0000") & " " & Fmt(Northing, "########") & " " & Fmt(Easting, "########") & vbCrLf
                ElseIf intMode = 1 Then
                    OutLL = OutLL & "C " & PID(SSN) & " " & Fmt(Northing, "########") & " " & Fmt(Easting, "########") & vbCrLf
                End If
            End If
        Next
        ' Sections are written in a fixed order: comments, elevation control, observed lines, then
        ' coordinates.
        OutLines = OutCmnt & CntrlStr & LineStr & OutLL
        STF(OutFile, OutLines, ErrMsg)
    End Sub
End Module
