' Converts station latitude/longitude records into UTM grid coordinates and writes them, with
' nearby towns, to UTMCoords.dat and UTMCities.dat in the application data folder. Records come
' from the file named by NdxFile or from an array passed in. Each routine first finds the
' stations' latitude/longitude bounding box. UTMConst picks one zone from the box's central
' longitude, and GPPCTM projects every station and town into that zone, so both output files share
' one grid. Towns are written only when they fall strictly inside the box, and DataSheetHdr
' separately writes an XHTML page header.
Partial Module modDsdata

    ''' <summary>
    ''' Path of the fixed-width station index; GetLatLonLimits2 and CreateUTMFile2 open it, so it
    ''' must be set before either runs.
    ''' </summary>
    Public NdxFile As String = ""
    Public arrDsDataIndex() As String
    Private GeoidModArr() As String   ' GeoidModel.dat lines, loaded on first use by ExportDsdata
    ''' <summary>
    ''' Writes the doctype and head to file number F, which the caller has already opened, and
    ''' leaves the html element open for the caller to continue with the body; on an I/O error the
    ''' message goes to ErrMsg instead of being raised.
    ''' </summary>
    Sub DataSheetHdr(ByRef F As Short, ByRef ErrMsg As String)
        On Error GoTo Err_
        PrintLine(F, "<!DOCTYPE html")
        PrintLine(F, "  PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN""")
        PrintLine(F, "   ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">")
        Print(F, "<html xmlns=""http://www.w3.org/1999/xhtml"" lang=""en-US")
        PrintLine(F, """ xml:lang=""en-US"">")
        PrintLine(F, "<head>")
        Print(F, "<meta http-equiv=""Content-Type"" content=""")
        PrintLine(F, "text/html; charset=iso-8859-1"" />")
        PrintLine(F, "</head>")
        Exit Sub
Err_:
        ErrMsg = Err.Description
    End Sub
    ''' <summary>
    ''' Limits start at sentinels (latitude 90/0, longitude 360/0) and shrink toward the data, so an
    ''' index with no usable lines returns MinLat greater than MaxLat. Values are unsigned
    ''' magnitudes, because the hemisphere letters sit in separate columns.
    ''' </summary>
    Sub GetLatLonLimits2(ByRef MinLat As Double, ByRef MinLon As Double, ByRef MaxLat As Double, ByRef MaxLon As Double)
        Dim InSt As String
        Dim LatDeg As Double
        Dim LonDeg As Double
        Dim F As Short
        MinLat = 90
        MaxLat = 0
        MinLon = 360
        MaxLon = 0
        F = FreeFile()
        FileOpen(F, NdxFile, OpenMode.Input)
        While Not EOF(F)
            InSt = LineInput(F)
            ' Degrees, minutes and seconds come from fixed columns, e.g. "40 30 36.0" gives 40 +
            ' 30/60 + 36/3600 = 40.51.
            LatDeg = Val(Mid(InSt, 12, 2)) + Val(Mid(InSt, 15, 2)) / 60 + Val(Mid(InSt, 18, 8)) / 3600
            LonDeg = Val(Mid(InSt, 27, 3)) + Val(Mid(InSt, 31, 2)) / 60 + Val(Mid(InSt, 34, 8)) / 3600
            ' A zero value means a blank or unparsable field and is skipped, so it cannot drag the
            ' minimum to zero.
            If LatDeg <> 0 Then
                If LatDeg < MinLat Then MinLat = LatDeg
                If LatDeg > MaxLat Then MaxLat = LatDeg
            End If
            If LonDeg <> 0 Then
                If LonDeg < MinLon Then MinLon = LonDeg
                If LonDeg > MaxLon Then MaxLon = LonDeg
            End If
        End While
        FileClose(F)
    End Sub

    Sub CreateUTMFile2(ByRef ErrMsg As String)
        Dim LatDeg As Double
        Dim LonDeg As Double
        Dim Lat As Double
        Dim Lon As Double
        Dim PCName As String = ""
        Dim InSt As String = ""
        Dim P8ClID As String
        Dim UTMNorthing As Double
        Dim UTMEasting As Double
        Dim F1 As Short
        Dim F2 As Short
        Dim ctr As Integer
        Dim UTMZone As String = ""
        Dim Zone As String = ""
        Dim Northing As Double
        Dim Easting As Double
        Dim strNS As String = ""
        Dim strEW As String = ""
        Dim strSC As String = ""
        Dim centralmeridian, meridianconvergence, pointscale, IsNorth, evalue, nvalue As Double
        Dim SelectedStateLine As String
        Dim CenLon, lon2, lat1, lon1 As Double
        Dim minlat, minlon, maxlat, maxlon As Double
        ' Must run before the zone is chosen, because the same limits later filter the towns.
        GetLatLonLimits2(minlat, minlon, maxlat, maxlon)
        ' Midpoint longitude, e.g. limits 100 and 104 give 102, from which UTMConst selects the
        ' single zone used for all points.
        CenLon = (minlon + maxlon) / 2
        Dim ZoneNumberIn As Short = 0
        Dim CenLonRad As Double = DegToRad(CenLon)
        Call UTMConst(UTMZone, CenLonRad, ZoneNumberIn)

        SelectedStateLine = " "

        F1 = FreeFile()
        FileOpen(F1, NdxFile, OpenMode.Input)
        ' FreeFile is called only after F1 is opened; calling it earlier would return the same
        ' number twice.
        F2 = FreeFile()
        ' If the output cannot be created, the already-open index is closed before the error
        ' propagates.
        Try
            FileOpen(F2, gblAppDataFolder & "UTMCoords.dat", OpenMode.Output)
        Catch
            FileClose(F1)
            Throw
        End Try
        While Not EOF(F1)
            InSt = LineInput(F1)
            If Trim(InSt) <> "" Then
                PCName = Left(InSt, 6)
                strNS = Mid(InSt, 8, 1)
                strEW = Mid(InSt, 10, 1)
                LatDeg = Val(Mid(InSt, 12, 2)) + Val(Mid(InSt, 15, 2)) / 60 + Val(Mid(InSt, 18, 8)) / 3600
                LonDeg = Val(Mid(InSt, 27, 3)) + Val(Mid(InSt, 31, 2)) / 60 + Val(Mid(InSt, 34, 8)) / 3600
                P8ClID = Mid(InSt, 43, 30)
                ' Records missing either coordinate are dropped, and ctr counts only the written
                ' records, so sequence numbers stay contiguous.
                If LatDeg <> 0 And LonDeg <> 0 Then
                    Lat = DegToRad(LatDeg)
                    Lon = DegToRad(LonDeg)
                    ctr = ctr + 1
                    GPPCTM(UTMZone, Lat, Lon,
                       UTMNorthing, UTMEasting, meridianconvergence, pointscale)
                    ' Each line holds a 5-digit sequence number, then northing and easting rounded
                    ' to whole units and zero-padded to 8 digits, then the ID, hemisphere letters
                    ' and name.
                    Print(F2, ctr.ToString("00000") & UTMNorthing.ToString("00000000") & " ")
                    Print(F2, UTMEasting.ToString("00000000") &
                       " " & P8ClID & " " & strNS & " " & strEW & " ")
                    PrintLine(F2, SelectedStateLine & " " & PCName)
                End If
            End If
        End While
        FileClose(F1, F2)

        'Writing the "Cities" file
        FileOpen(F1, SupportFilePath & "\Towns.txt", OpenMode.Input)
        Try
            FileOpen(F2, gblAppDataFolder & "UTMCities.dat", OpenMode.Output)
        Catch
            FileClose(F1)
            Throw
        End Try
        While Not EOF(F1)
            InSt = LineInput(F1)
            LatDeg = Val(Mid(InSt, 30, 2)) + Val(Mid(InSt, 32, 2)) / 60 + Val(Mid(InSt, 34, 2)) / 3600
            Lat = DegToRad(LatDeg)
            LonDeg = Val(Mid(InSt, 36, 3)) + Val(Mid(InSt, 39, 2)) / 60 + Val(Mid(InSt, 41, 2)) / 3600
            Lon = DegToRad(LonDeg)
            ' Strict comparisons exclude towns lying exactly on the bounding box edge.
            If LatDeg > minlat And LatDeg < maxlat And LonDeg > minlon And LonDeg < maxlon Then

                GPPCTM(UTMZone, Lat, Lon,
                        UTMNorthing, UTMEasting, meridianconvergence, pointscale)
                ' TAB(6) starts the northing in column 6, aligning it with the station lines after
                ' their 5-digit counter.
                Print(F2, TAB(6), UTMNorthing.ToString("00000000") & " ")
                PrintLine(F2, UTMEasting.ToString("00000000") & " " & Trim(Left(InSt, 28)))
            End If
        End While
        FileClose(F1, F2)

    End Sub


    ''' <summary>
    ''' Same output as CreateUTMFile2, but stations come from arrPidList records in a different
    ''' column layout, and towns come from the named country file in the support folder.
    ''' </summary>
    Sub CreateUTMFileFromPidList(ByRef arrPidList() As String, strCountryFile As String,
     ByRef ErrMsg As String)
        Dim PCName As String = ""
        Dim InSt As String = ""
        Dim P8ClID As String
        Dim F1 As Short
        Dim F2 As Short
        Dim PidNum As Long
        Dim UTMZone As String = ""
        Dim Zone As String = ""
        Dim Northing As Double
        Dim Easting As Double
        Dim strNS As String = ""
        Dim strEW As String = ""
        Dim strSC As String = ""
        Dim centralmeridian, meridianconvergence, pointscale, IsNorth, evalue, nvalue As Double
        Dim Lat, Lon, LatDeg, LonDeg, CenLon, lon2, lat1, lon1 As Double
        ' Sentinels as in GetLatLonLimits2; maxlat and maxlon start at zero by default.
        Dim minlat As Double = 90
        Dim maxlat As Double
        Dim minlon As Double = 360
        Dim maxlon As Double
        Dim ct As Short
        ' ct is a Short, so the array must stay within 32767 entries.
        For ct = LBound(arrPidList) To UBound(arrPidList)
            LatDeg = Val(Mid(arrPidList(ct), 43, 2)) _
                + Val(Mid(arrPidList(ct), 45, 2)) / 60 +
                Val(Mid(arrPidList(ct), 47, 8)) / 3600
            LonDeg = Val(Mid(arrPidList(ct), 57, 3)) _
                + Val(Mid(arrPidList(ct), 60, 2)) / 60 +
                Val(Mid(arrPidList(ct), 62, 8)) / 3600
            ' The box uses only strictly positive values, while the later write test only rejects
            ' zeros.
            If LatDeg > 0 And LonDeg > 0 Then
                If minlat > LatDeg Then minlat = LatDeg
                If maxlat < LatDeg Then maxlat = LatDeg
                If minlon > LonDeg Then minlon = LonDeg
                If maxlon < LonDeg Then maxlon = LonDeg
            End If
        Next
        CenLon = (minlon + maxlon) / 2
        Dim ZoneNumberIn As Short = 0
        Dim CenLonRad As Double = DegToRad(CenLon)
        Call UTMConst(UTMZone, CenLonRad, ZoneNumberIn)
        strSC = " "
        Dim StctrStr As String
        F2 = FreeFile()
        FileOpen(F2, gblAppDataFolder & "UTMCoords.dat", OpenMode.Output)
        For ct = LBound(arrPidList) To UBound(arrPidList)
            Zone = Mid(arrPidList(ct), 7, 6)
            strNS = Mid(arrPidList(ct), 26, 1)
            ' A "." in a hemisphere column is written as a blank.
            If strNS = "." Then strNS = " "
            strEW = Mid(arrPidList(ct), 28, 1)
            If strEW = "." Then strEW = " "
            strSC = Mid(arrPidList(ct), 76, 1)
            LatDeg = Val(Mid(arrPidList(ct), 43, 2)) _
                + Val(Mid(arrPidList(ct), 45, 2)) / 60 +
                Val(Mid(arrPidList(ct), 47, 8)) / 3600
            LonDeg = Val(Mid(arrPidList(ct), 57, 3)) _
                + Val(Mid(arrPidList(ct), 60, 2)) / 60 +
                Val(Mid(arrPidList(ct), 62, 8)) / 3600
            ' The ID field is forced to 30 characters so the columns after it stay fixed.
            P8ClID = Fmt3(Mid(arrPidList(ct), 78, 30), 30)
            If LatDeg <> 0 And LonDeg <> 0 Then
                Lat = DegToRad(LatDeg)
                Lon = DegToRad(LonDeg)
                PidNum += 1
                GPPCTM(UTMZone, Lat, Lon,
                   Northing, Easting, meridianconvergence, pointscale)
                ' Layout matches the CreateUTMFile2 output, with the record's zone field and the
                ' flag from column 76 appended.
                Print(F2, Fmt(PidNum, "00000") & Fmt(Northing, "00000000") & " ")
                Print(F2, Fmt(Easting, "00000000") &
                   " " & P8ClID & " ")
                Print(F2, strNS & " " & strEW & " ")
                PrintLine(F2, "  " & Zone & " " & strSC)
            End If
        Next
        FileClose(F2)

        'Writing the "Cities" file
        Dim InSt2 As String
        ' F1 is opened before F2's number is requested, which keeps the two numbers distinct.
        F1 = FreeFile()
        FileOpen(F1, SupportFilePath & "\" & strCountryFile, OpenMode.Input)
        F2 = FreeFile()
        Try
            FileOpen(F2, gblAppDataFolder & "UTMCities.dat", OpenMode.Output)
        Catch
            FileClose(F1)
            Throw
        End Try
        While Not EOF(F1)
            InSt2 = LineInput(F1)
            LatDeg = Val(Mid(InSt2, 30, 2)) + Val(Mid(InSt2, 32, 2)) / 60 + Val(Mid(InSt2, 34, 2)) / 3600
            Lat = DegToRad(LatDeg)
            LonDeg = Val(Mid(InSt2, 36, 3)) + Val(Mid(InSt2, 39, 2)) / 60 + Val(Mid(InSt2, 41, 2)) / 3600
            Lon = DegToRad(LonDeg)
            ' The box computed from the array filters towns exactly as in CreateUTMFile2.
            If LatDeg > minlat And LatDeg < maxlat And LonDeg > minlon And LonDeg < maxlon Then

                GPPCTM(UTMZone, Lat, Lon,
                        Northing, Easting, meridianconvergence, pointscale)
                Print(F2, TAB(6), Fmt(Northing, "00000000") & " ")
                PrintLine(F2, Fmt(Easting, "00000000") & " " & Trim(Left(InSt2, 28)))
            End If
        End While
        FileClose(F1, F2)

    End Sub

End Module
