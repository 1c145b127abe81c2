' Writes description records out as text in three formats: a comma-separated table, a
' point-of-interest list of longitude, latitude and name, and pipe-delimited rows whose columns
' are picked by a flag array. ExportCSV and ExportPOI follow the same path: run ReIndex, open the
' description file in random mode with a record length of Len(Desc), then walk serial numbers
' LowSSN to HighSSN and read each one with a positive RecordNumber entry into the shared Desc.
' ExportDelim opens nothing; it writes whatever record is already in Desc to a file number the
' caller has opened. GetAlphaNum is a standalone string splitter.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module modWriteDesc

    '---------------------------------------------------------------------------------------
    ' Procedure : ExportCSV
    ' Date      : 3/9/2007
    ' Purpose   : Exports everything in the current GEOID09.DES file to the designated CSV file.
    '---------------------------------------------------------------------------------------
    '
    Public Sub ExportCSV(ByRef ErrMsg As String, ByRef blnQuad As Boolean, ByRef blnIncDDeg As Boolean)
        ' D builds the header row, and its column order must match the Print sequence in the loop,
        ' since both flags change which columns appear.
        Dim D As String
        Dim F1 As Short
        Dim F2 As Short
        Dim I As Short
        Dim Lat As Double
        Dim Lon As Double

        D = "SSN,PID,DESIGNATION,"
        ' With blnQuad set, the latitude, longitude and elevation columns are replaced by one
        ' quadrangle column.
        If blnQuad Then
            D = D & "USGS QUADRANGLE NAME,"
        Else
            D = D & "LATITUDE,LONGITUDE,ELEVATION,"
        End If
        ' blnIncDDeg adds four columns (NAME, DDLAT, DDLON, ELLIPSOID) ahead of D/R, which match
        ' the four fields printed in the blnIncDDeg block of the loop.
        If blnIncDDeg Then
            D = D & "NAME,DDLAT,DDLON,ELLIPSOID (M),D/R,REC,SC,STAB,RPT DATE,COP,COND,HSRC,HORD,HTEC,VSRC,VORD,VCLASS,VTECK,GPS,PHOTO,SPELL,NBR,DISC,LOAD"
        Else
            D = D & "D/R,REC,SC,STAB,RPT DATE,COP,COND,HSRC,HORD,HTEC,VSRC,VORD,VCLASS,VTECK,GPS,PHOTO,SPELL,NBR,DISC,LOAD"
        End If

        ' ReIndex runs before RecordNumber is read below; on any error message nothing is
        ' exported.
        ReIndex((DesFile), ErrMsg)
        If ErrMsg <> "" Then
            ' FileClose with no arguments closes every file opened through FileOpen, not only this
            ' routine's.
            FileClose()
            Exit Sub
        End If

        F1 = FreeFile()
        ' Record length is Len(Desc), so each FileGet fills the whole structure from one record.
        FileOpen(F1, DesFile, OpenMode.Random, , OpenShare.Shared, Len(Desc))

        F2 = FreeFile()
        FileOpen(F2, CSVFile, OpenMode.Output)
        PrintLine(F2, D)

        ' Serial numbers whose RecordNumber is zero or negative are skipped, so gaps in the range
        ' produce no blank rows.
        For I = LowSSN To HighSSN
            If RecordNumber(I) > 0 Then
                FileGet(F1, Desc, RecordNumber(I))
                ' The three flags are forced to two values: SpellCheck and NeighborRun become "N"
                ' unless exactly "Y", while LoadThisDesc becomes "Y" unless exactly "N", so a
                ' blank load flag is exported as Y.
                If Desc.SpellCheck <> "Y" Then Desc.SpellCheck = "N"
                If Desc.NeighborRun <> "Y" Then Desc.NeighborRun = "N"
                If Desc.LoadThisDesc <> "N" Then Desc.LoadThisDesc = "Y"

                Print(F2, Desc.SSNum & ",")
                Print(F2, Fmt3(Desc.Pid, 6) & ",")
                Print(F2, Trim$(Desc.Designation) & ",")

                If blnQuad Then
                    Print(F2, Fmt3(Desc.Quad, 38) & ",")
                Else
                    ' The hemisphere letter is prefixed to the trimmed DMS text in the same field.
                    Print(F2, Desc.Hemi1 & Trim(Desc.Latitude) & ",")
                    Print(F2, Desc.Hemi2 & Trim(Desc.Longitude) & ",")
                    Print(F2, Trim(Desc.OHt) & ",")
                End If

                If blnIncDDeg Then
                    ' Only a "W" longitude is negated; Hemi1 is not consulted, so latitude keeps
                    ' whatever sign DMSToDeg returns.
                    Lat = DMSToDeg(Desc.Latitude)
                    Lon = DMSToDeg(Desc.Longitude)
                    If Desc.Hemi2 = "W" Then Lon = -Lon
                    ' The NAME column joins designation and serial number in one field, as
                    ' designation, a space, then the serial in parentheses.
                    Print(F2, Trim$(Desc.Designation))
                    Print(F2, " (" & Desc.SSNum & "),")
                    ' The "#" pattern prints no leading zero, so a value under one degree appears
                    ' as ".5…" rather than "0.5…".
                    Print(F2, Lat.ToString("##.########") & ",")
                    Print(F2, Lon.ToString("####.########") & ",")
                    Print(F2, Desc.EHt & ",")
                End If

                Print(F2, Desc.DRCode & ",")
                Print(F2, Desc.RecCode & ",")
                Print(F2, Desc.SurfSet & ",")
                Print(F2, Desc.StabOver & ",")
                'D/R,REC,SC,STAB,RPT DATE,COP,COND,HSRC,HORD,HTEC,VSRC,VORD,VCLASS,VTECK,GPS,PHOTO,SPELL,NBR,DISC,LOAD
                If Desc.DRCode = "D" Then
                    Print(F2, Desc.MonDate & ",")
                    Print(F2, Fmt3(Desc.MonCOP, 3) & ",")
                Else
                    Print(F2, Fmt3(Desc.RcvrDate, 8) & ",")
                    Print(F2, Fmt3(Desc.RcvrCOP, 3) & ",")
                End If
                Print(F2, Desc.Condition & ",")
                Print(F2, Desc.HSource & ",")
                Print(F2, Desc.HOrder & ",")
                Print(F2, Desc.HTech & ",")
                Print(F2, Desc.VSource & ",")
                Print(F2, Desc.VOrder & ",")
                Print(F2, Desc.VClass & ",")
                Print(F2, Desc.VTech & ",")
                Print(F2, Desc.Satellite & ",")
                Print(F2, Desc.Photo & ",")
                Print(F2, Desc.SpellCheck & ",")
                Print(F2, Desc.NeighborRun & ",")
                Print(F2, Desc.DiscrepRun & ",")
                ' PrintLine on the last field ends the row; every earlier field uses Print with a
                ' trailing comma.
                PrintLine(F2, Desc.LoadThisDesc)
            End If
        Next  'we read in the next Desc and do the loop around again.

        FileClose(F1, F2)
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : ExportPOI
    ' Date      : 2/8/2002
    ' Purpose   : Exports everything in the current GEOID09.DES file to the designated POI file.
    '---------------------------------------------------------------------------------------
    '
    Public Sub ExportPOI(ByRef ErrMsg As String)
        Dim F1 As Short
        Dim F2 As Short
        Dim Lat As Double
        Dim Lon As Double
        Dim I As Short

        ReIndex((DesFile), ErrMsg)
        If ErrMsg <> "" Then
            FileClose()
            Exit Sub
        End If

        ' The handler is armed only after ReIndex, so a ReIndex failure returns through the
        ' earlier check instead.
        On Error GoTo ErrHandler

        F1 = FreeFile()
        FileOpen(F1, DesFile, OpenMode.Random, , OpenShare.Shared, Len(Desc))

        F2 = FreeFile()
        FileOpen(F2, POIFile, OpenMode.Output)

        For I = LowSSN To HighSSN
            If RecordNumber(I) > 0 Then
                FileGet(F1, Desc, RecordNumber(I))
                ' Each coordinate goes from DMS to radians and back to degrees; ErrMsg is checked
                ' after each pair and a nonempty value jumps to ErrHandler.
                Lat = DMSToRad(Desc.Latitude)
                If ErrMsg <> "" Then GoTo ErrHandler
                Lat = RadToDeg(Lat)
                Lon = DMSToRad(Desc.Longitude)
                Lon = RadToDeg(Lon)
                ' Any hemisphere other than "E", including blank, makes longitude negative,
                ' whereas ExportCSV negates only on "W".
                If Desc.Hemi2 <> "E" Then Lon = -Lon
                If ErrMsg <> "" Then GoTo ErrHandler
                ' Each line is longitude, latitude, name. The "#0" latitude pattern keeps one
                ' integer digit, while "####" drops it for longitudes under one degree.
                PrintLine(F2, Lon.ToString("####.00000") & "," & Lat.ToString("#0.00000") & "," & Trim$(RemNull(Desc.Designation)))
            End If
        Next
        FileClose(F1, F2)
        Exit Sub

' When reached by GoTo rather than a runtime error, Err.Description is empty, so ErrMsg only gains
' a leading line break.
ErrHandler:
        FileClose()
        ErrMsg = Err.Description & vbCrLf & ErrMsg
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : ExportDelim
    ' Date      : 12/21/2004
    ' Purpose   : Exports the current descriptions in GEOID09.DES file to the designated txt file with a "|" delimeter.
    '---------------------------------------------------------------------------------------
    '
    Public Sub ExportDelim(ByVal F2 As Short, ByRef arrItem() As Short, ByVal ZRecSPC As String, ByVal ZRecUTM As String, ByVal blnFt As Boolean, ByRef ErrMsg As String)
        ' Each arrItem index set to 1 adds its column or columns in index order, except item 39
        ' (texts), which is written last. Every column ends with "|".
        Dim Ax As Double
        Dim Ay As Double
        Dim E As Double
        Dim ElevationFeet As Double
        Dim EllipHt As Double
        Dim K As Double
        Dim UtmConv As Double
        Dim Lat As Double
        Dim Lon As Double
        Dim ConvDMS As String = ""
        Dim Num As Short
        Dim OldUSNG As String = ""
        'OldUSNGex is a character variable in the form GZD digraph easting northing such as 18SUJ23490210.
        Dim Scale As Double
        Dim X As Double
        Dim Y As Double
        Dim UtmX As Double
        Dim UtmY As Double
        Dim Z As Double
        Dim DDLat As Double
        Dim DDLon As Double
        Dim Conv As Double
        Dim CombFactor As Double

        ' A leading delimiter makes every row begin with "|".
        Print(F2, "|")
        ' Items 0 to 4 test for letters in SpecCS; when the letter is absent, a blank of equal
        ' width is printed so the columns stay aligned, e.g. "    |" against "CORS|".
        If arrItem(0) = 1 Then
            If InStr(1, Desc.SpecCS, "C") > 0 Then
                Print(F2, "CORS|")
            Else
                Print(F2, "    |")
            End If
        End If
        If arrItem(1) = 1 Then
            If InStr(1, Desc.SpecCS, "A") > 0 Then
                Print(F2, "FBN|")
            ElseIf InStr(1, Desc.SpecCS, "B") > 0 Then
                Print(F2, "CBN|")
            Else
                Print(F2, "   |")
            End If
        End If
        If arrItem(2) = 1 Then
            If InStr(1, Desc.SpecCS, "P") > 0 Then
                Print(F2, "PACS|")
            ElseIf InStr(1, Desc.SpecCS, "S") > 0 Then
                Print(F2, "SACS|")
            Else
                Print(F2, "    |")
            End If
        End If
        If arrItem(3) = 1 Then
            If InStr(1, Desc.SpecCS, "H") > 0 Then
                Print(F2, "H|")
            Else
                Print(F2, " |")
            End If
        End If
        If arrItem(4) = 1 Then
            If InStr(1, Desc.SpecCS, "T") > 0 Then
                Print(F2, "T|")
            ElseIf InStr(1, Desc.SpecCS, "W") > 0 Then
                Print(F2, "W|")
            Else
                Print(F2, " |")
            End If
        End If
        If arrItem(5) = 1 Then Print(F2, Fmt3(Desc.Designation, 30) & "|")
        If arrItem(6) = 1 Then Print(F2, Desc.Pid & "|")
        If arrItem(7) = 1 Then Print(F2, Desc.State & "|")
        If arrItem(8) = 1 Then Print(F2, Desc.County & "|")
        If arrItem(9) = 1 Then Print(F2, Desc.Country & "|")
        If arrItem(10) = 1 Then Print(F2, Desc.Quad & "|")
        If arrItem(11) = 1 Then Print(F2, Desc.Latitude & "|" & Desc.Longitude & "|")
        If arrItem(12) = 1 Then
            DDLat = DMSToDeg(Desc.Latitude)
            DDLon = DMSToDeg(Desc.Longitude)
            Print(F2, DDLat.ToString("00.000000000") & "|" & DDLon.ToString("000.000000000") & "|")
        End If
        If arrItem(13) = 1 Then Print(F2, Fmt3(Desc.EHt, 8) & "|")
        If arrItem(14) = 1 Then Print(F2, Fmt3(Desc.OHt, 8) & "|")
        If arrItem(15) = 1 Then
            ' Converts metres to US survey feet, e.g. OHt "100" gives 328.08. Val yields 0 for
            ' non-numeric text.
            ElevationFeet = Val(Desc.OHt) * 3.28083333333333
            Print(F2, Fmt(ElevationFeet, "###0.00") & "|")
        End If
        ' Radian latitude and longitude are computed once here for items 16, 27, 40 and 44; for
        ' any other selection Lat and Lon stay 0.
        If (arrItem(16) = 1 Or arrItem(27) = 1) Or (arrItem(40) = 1 Or arrItem(44) = 1) Then
            Lat = DMSToRad(Desc.Latitude)
            Lon = DMSToRad(Desc.Longitude)
        End If
        '"X coordinate|Y coordinate|Z coordinate|
        If arrItem(16) = 1 Then
            E = Val(Desc.EHt) 'Ellipsoid height (m)
            ' GeoToXYZ returns X, Y and Z through its ByRef arguments from radians and ellipsoid
            ' height.
            GeoToXYZ(Lat, Lon, E, X, Y, Z)
            Print(F2, Fmt(X, "#0000000.000") & "|")
            Print(F2, Fmt(Y, "#0000000.000") & "|")
            Print(F2, Fmt(Z, "#0000000.000") & "|")
        End If
        If arrItem(17) = 1 Then Print(F2, Fmt3(Desc.Laplace, 5) & "|")
        If arrItem(18) = 1 Then Print(F2, Desc.GHt & "|") 'Geoidal height
        If arrItem(19) = 1 Then Print(F2, Fmt3(Desc.DynHt, 8) & "|")
        If arrItem(20) = 1 Then Print(F2, Fmt3(Desc.ModGrav, 8) & "|")
        If arrItem(21) = 1 Then Print(F2, Fmt3(Desc.ObsGrav, 8) & "|")
        If arrItem(22) = 1 Then Print(F2, Fmt3(Desc.HOrder, 1) & "|")
        If arrItem(23) = 1 Then Print(F2, Fmt3(Desc.VOrder, 1) & "|")
        If arrItem(24) = 1 Then Print(F2, Fmt3(Desc.NRAHorz, 4) & "|")
        If arrItem(25) = 1 Then Print(F2, Fmt3(Desc.EOrder, 1) & "|")
        'Photogrammetry 0=No, 1=Available
        If arrItem(26) = 1 Then Print(F2, Fmt3(Desc.Photo, 1) & "|")
        ' UTM grid values are computed once and shared by the USNG column (27) and the UTM columns
        ' (44).
        If arrItem(27) = 1 Or arrItem(44) = 1 Then
            UTMConst(ZRecUTM, Lon, Num)
            GPPCTM(ZRecUTM, Lat, Lon, UtmY, UtmX, UtmConv, Scale)
        End If
        If arrItem(27) = 1 Then
            UTM2USNG(Desc.Hemi1, Lat, Mid(ZRecUTM, 9, 2), UtmX, UtmY, 1, OldUSNG, ErrMsg)
            ' On a USNG error the routine returns at once with ErrMsg set, and no further columns
            ' are written.
            If ErrMsg <> "" Then Exit Sub
            Print(F2, OldUSNG & "|")
        End If
        If arrItem(28) = 1 Then Print(F2, Fmt3(Desc.SurfMkr, 2) & "|")
        If arrItem(29) = 1 Then Print(F2, Fmt3(Desc.SurfSet, 2) & "|")
        If arrItem(30) = 1 Then Print(F2, Fmt3(Desc.SurfSetPhrase, 32) & "|")
        If arrItem(31) = 1 Then Print(F2, Fmt3(Desc.Stamping, 30) & "|")
        If arrItem(32) = 1 Then Print(F2, Fmt3(Desc.LogoAgcyCode, 6) & "|")
        If arrItem(33) = 1 Then Print(F2, Fmt3(Desc.SurfMag, 1) & "|")
        If arrItem(34) = 1 Then Print(F2, Fmt3(Desc.StabOver, 1) & "|")
        If arrItem(35) = 1 Then Print(F2, Fmt3(Desc.Satellite, 1) & "|")
        If arrItem(36) = 1 Then Print(F2, Fmt3(Desc.RcvrDate, 8) & "|")
        If arrItem(37) = 1 Then Print(F2, Fmt3(Desc.Condition, 1) & "|")
        If arrItem(38) = 1 Then Print(F2, Fmt3(Desc.RcvrAgcySymbol, 6) & "|")
        ' Items 41 to 43 are written only when 40 is selected, just as 45 to 47 depend on 44.
        If arrItem(40) = 1 Then
            GPPCLC(ZRecSPC, Lat, Lon, Ax, Ay, Conv, K)
            If blnFt Then
                ' Characters 221 to 223 of ZRecSPC select the foot: "sFT" uses the US survey foot
                ' factor, and anything else divides by 0.3048. For example, 1000 m gives 3280.833
                ' against 3280.840.
                If Mid$(ZRecSPC, 221, 3) = "sFT" Then
                    Ax = Ax * 3.2808333333333333
                    Ay = Ay * 3.2808333333333333
                Else
                    Ax = Ax / 0.3048
                    Ay = Ay / 0.3048
                End If
            End If
            Print(F2, Ax.ToString("#######0.000") & "|" & Ay.ToString("#######0.000") & "|")
            If arrItem(41) = 1 Then Print(F2, K.ToString("0.00000000") & "|")
            If arrItem(42) = 1 Then
                E = Val(Desc.EHt)
                ' When EHt is zero, ellipsoid height is approximated as geoid height plus
                ' orthometric height, e.g. GHt -30 and OHt 100 give 70.
                If E = 0.0# Then E = Val(Desc.GHt) + Val(Desc.OHt)
                ' The combined factor is built from the state plane point scale K returned by
                ' GPPCLC.
                x_combined_factor(Lat, E, EllipHt, K, CombFactor)
                Print(F2, CombFactor.ToString("0.00000000") & "|")
            End If
            If arrItem(43) = 1 Then
                ' The convergence angle from GPPCLC is in radians and is turned into DMS text for
                ' output.
                RadToDMS(Conv, ConvDMS, 2, 1, False, False)
                Print(F2, ConvDMS & "|")
            End If
        End If
        If arrItem(44) = 1 Then
            Print(F2, UtmY.ToString("######0.000") & "|" & UtmX.ToString("#####0.000") & "|")
            If arrItem(45) = 1 Then Print(F2, Scale.ToString("0.00000000") & "|")
            If arrItem(46) = 1 Then
                E = Val(Desc.EHt)
                If E = 0.0# Then E = Val(Desc.GHt) + Val(Desc.OHt)
                ' Same height fallback as the state plane block, but it uses the UTM scale.
                x_combined_factor(Lat, E, EllipHt, Scale, CombFactor)
                Print(F2, CombFactor.ToString("0.00000000") & "|")
            End If
            If arrItem(47) = 1 Then
                RadToDMS(UtmConv, ConvDMS, 2, 1, False, False)
                Print(F2, ConvDMS & "|")
            End If
        End If
        'N.AM. Land Datum 1927 Latitude N.AM. Land Datum 1927 Longitude
        If arrItem(48) = 1 Then Print(F2, Desc.Lat27 & "|" & Desc.Lon27 & "|")
        If arrItem(49) = 1 Then Print(F2, Fmt(Desc.NGVD29HtM, "####.###") & "|")
        ' Converts the NGVD 29 metre height to US survey feet; item 49 prints the same value in
        ' metres.
        If arrItem(50) = 1 Then Print(F2, Fmt(Val(Desc.NGVD29HtM) * 3.2808333333333333, "####.###") & "|")
        'Descriptive Text Historical Text
        If arrItem(39) = 1 Then
            ' Line breaks in both texts become two spaces so the record stays on one line; no
            ' delimiter separates the descriptive text from the historical text.
            Print(F2, Trim(Replace(Desc.DescriptiveText, vbCrLf, Space(2))))
            Print(F2, Trim(Replace(Desc.HistoricalText, vbCrLf, Space(2))) & "|")
        End If
        ' Ends the record, so each call writes exactly one line unless the USNG step fails.
        PrintLine(F2, "") 'ends the record
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : GetAlphaNum
    ' Date      : 10/23/2015
    ' Purpose   : Separate String into String Text and Number Text
    '---------------------------------------------------------------------------------------
    '
    Public Sub GetAlphaNum(ByRef strIn As String, ByRef strNum As String, ByRef strText As String)
        ' Walks strIn one character at a time: periods (code 46) and digits (codes 48 to 57) go to
        ' strNum in order, and everything else goes to strText, which is then trimmed and
        ' uppercased. For example, "12.5 ft" gives "12.5" and "FT". An empty input leaves both
        ' outputs empty.
        Dim strHold As String
        Dim shtHold As Short
        strNum = ""
        strText = ""
        For shtHold = 1 To Len(strIn)
            strHold = Mid(strIn, shtHold, 1)
            If Asc(strHold) = 46 Or (Asc(strHold) > 47 And Asc(strHold) < 58) Then
                strNum = strNum & strHold
            Else
                strText = strText & strHold
            End If
        Next
        strText = UCase(Trim(strText))
    End Sub


End Module
