' Turns geographic positions into UTM and state plane outputs, and checks datasheet text against
' the project. The Des random-access file is read through the shared Desc record buffer, so each
' FileGet overwrites what the previous read left there. CreateUTMFile must fix one central
' meridian through UTMConst before any GPPCTM call, and it clips the towns list to the project's
' extent. FindAzMk expects Desc to hold the station record on entry. HHFromBoxScore and CheckSPC
' walk arrDsDataIndex, fetch each point's datasheet text with GetDsData, parse it by fixed
' columns, and drive the frmMain progress bar.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Module modDsdata
	
	''' <summary>
	''' Writes UTMCoords.dat from Des records and UTMCities.dat from Towns.txt, using a single UTM
	''' setup based on the project's longitude midpoint; ErrMsg is set only when no positions are
	''' found.
	''' </summary>
	Sub CreateUTMFile(ByRef ErrMsg As String)

        Dim utmy As Double,
        utmx As Double,
        utmscale As Double,
        utmconv As Double,
        utmn As Double

        Dim utmcm As Double

        Dim LatitudeRad As Double
        Dim LongitudeRad As Double

        Dim PtIdx As Short

        Dim outfile1, outfile2 As Short

        Dim NoOfPidRecords As Integer
        Dim NoOfTownRecords As Integer

        Dim pid As String
        Dim tline As String
        Dim LatD As Double
        Dim LongD As Double

        Dim x As Integer
        Dim lenPnt As Integer

        Dim maxlat As Double
        Dim minlat As Double
        Dim maxlon As Double
        Dim minlon As Double

        Dim maxlatx As String
        Dim ewhemi As String
        Dim maxlonx As String
        Dim nshemi As String

        Dim maxel As Double

        Dim VarArr1(9999) As Double 'arrays to hold min and max coord values
        Dim VarArr2(9999) As Double

        Dim utmnn As String
        Dim l As Double

        Dim nhp As Short

        Dim lonStr As String
        Dim latStr As String
        Dim phi As Double
        Dim lam As Double
        Dim latDStr As String
        Dim lonDStr As String
        Dim latDR As Double
        Dim lonDR As Double

        Dim i As Short
        Dim k As Short
        Dim err As Short

        ' Finds the bounding box of all positions, which both the UTM setup and the town filter
        ' below rely on.
        GetLatLonLimits(DesFile, minlat, minlon, maxlat, maxlon, maxel,
                        nshemi, ewhemi, VarArr1, VarArr2) 'try to find some geo positions

        ' A zero in either maximum counts as no positions at all, and nothing is written in that
        ' case.
        If maxlat = 0 Or maxlon = 0 Then
            ErrMsg = "No geographic positions found!"
            Return
        End If

        ' Uses the midpoint of the longitude range as the meridian, for example 104 and 106 give
        ' 105; UTMConst fills utmnn, which every later GPPCTM call reads.
        l = (minlon + maxlon) / 2.0

        nhp = 0
        UTMConst(utmnn, DegToRad(l), nhp)

        'Open Des file for random reads
        outfile1 = FreeFile()
        ' The record length must equal Len(Desc) so each random read lines up with one record.
        lenPnt = Len(Desc)
        FileOpen(outfile1, DesFile, OpenMode.Random, , , lenPnt)

        'Open output file
        outfile2 = FreeFile()
        ' A file shorter than one record leaves the count at 0, so the loop below writes nothing;
        ' otherwise the quotient is rounded when stored.
        If LOF(outfile1) >= lenPnt Then
            NoOfPidRecords = LOF(outfile1) / lenPnt
        End If
        FileOpen(outfile2, gblAppDataFolder + "UTMCoords.dat", OpenMode.Output)

        'read through the des file and convert the lats/lons to utms and write to out file
        For x = 2 To NoOfPidRecords
            FileGet(outfile1, Desc, x)
            ' Skips records with no SSNum and those whose Condition is "N".
            If Desc.SSNum <> "" And Desc.Condition <> "N" Then
                pid = Desc.Pid

                'Convert latitude to DDs
                LatD = Val(Microsoft.VisualBasic.Left(Desc.Latitude, 2)) + Val(Mid(Desc.Latitude, 3, 2)) / 60 + Val(Mid(Desc.Latitude, 5, 5)) / 3600

                'convert to radians
                LatitudeRad = DegToRad(LatD)

                'Convert longitude to DDs
                LongD = Val(Microsoft.VisualBasic.Left(Desc.Longitude, 3)) + Val(Mid(Desc.Longitude, 4, 2)) / 60 + Val(Mid(Desc.Longitude, 6, 5)) / 3600

                'convert to radians
                LongitudeRad = DegToRad(LongD)

                ' convert to UTM Meters
                GPPCTM(utmnn, LatitudeRad, LongitudeRad, utmy, utmx, utmconv, utmscale)

                ' Only records flagged "S" in Hemi1 get their northing replaced by 10000000 minus
                ' the computed value.
                If Desc.Hemi1 = "S" Then
                    'negative utm y's have problems on moving maps
                    utmy = 10000000 - utmy
                End If

                'Print to UTM file
                Print(outfile2, Desc.SSNum & " " & utmy.ToString("00000000") & " ")
                Print(outfile2, utmx.ToString("00000000") & " " & Microsoft.VisualBasic.Left(Desc.Designation, 30) & " ")
                Print(outfile2, Desc.HOrder & " " & Desc.VOrder & " ")
                PrintLine(outfile2, Desc.SurfCat & " " & pid)
            End If
        Next x

        'Close  Des file and UTM out file
        FileClose(outfile1, outfile2)

        '''''now write out town/cities file

        ' Open town / city file for reading
        FileOpen(outfile1, SupportFilePath & "\Towns.txt", OpenMode.Input)

        'Open UTM towns file for output
        FileOpen(outfile2, gblAppDataFolder & "UTMCities.dat", OpenMode.Output)

        ' Each town line is fixed-column: name in columns 1 to 28, latitude DDMMSS at 30,
        ' longitude DDDMMSS at 36.
        Do While Not EOF(outfile1)
            tline = LineInput(outfile1)

            LatD = Val(Mid(tline, 30, 2)) + Val(Mid(tline, 32, 2)) / 60 + Val(Mid(tline, 34, 2)) / 3600

            LatitudeRad = DegToRad(LatD)

            LongD = Val(Mid(tline, 36, 3)) + Val(Mid(tline, 39, 2)) / 60 + Val(Mid(tline, 41, 2)) / 3600

            LongitudeRad = DegToRad(LongD)

            ' Keeps only towns within 0.2 degrees outside the project box, using the same UTM
            ' setup as the points.
            If LatD > minlat - 0.2 And LatD < maxlat + 0.2 And LongD > minlon - 0.2 And LongD < maxlon + 0.2 Then

                GPPCTM(utmnn, LatitudeRad, LongitudeRad, utmy, utmx, utmconv, utmscale)

                Print(outfile2, TAB(6), utmy.ToString("00000000") & " ")
                PrintLine(outfile2, utmx.ToString("00000000") & " " & Trim(Microsoft.VisualBasic.Left(tline, 28)))
            End If

        Loop
        FileClose(outfile1, outfile2)


    End Sub

    ''' <summary>
    ''' Prints a header, SPC grid azimuths and a UTM azimuth for every point with HSource "A" lying
    ''' between 100 and 1000 from the station in Desc. If F1 is 0 it opens DesFile itself, otherwise
    ''' it reads through F1.
    ''' </summary>
    Sub FindAzMk(ByRef PointID As String, ByRef UTMZone As String, ByRef UTMThetaRad As Double, ByVal F1 As Short, ByRef PFileNum As Short)

        Dim Slat, Slon As Double
        Dim slaz, sloz As Double
        Dim dpid As String
        Dim NeedHeader As Boolean
        Dim HA As Double
        Dim BackAz As Double
        Dim Rcode As Short
        Dim azimuth, s, distance As Double

        Dim DFileNum As Short
        Dim SSNum1, SSNum2 As Short

        Dim cz, sz As String

        Dim N, NumOfRecords As Short
        Dim x As Short

        Dim ErrMsg As String = ""

        NeedHeader = True

        ' The station's number must be taken before any read, because every FileGet replaces Desc.
        SSNum1 = Val(Desc.SSNum)

        Dim strAzMkDesig As String

        Dim intRecLen As Integer
        intRecLen = Len(Desc)
        ' The loop runs only when the file holds more than two records.
        NumOfRecords = FileLen(DesFile) / intRecLen

        If NumOfRecords > 2 Then
            'Open Des file for random reads
            If F1 = 0 Then
                DFileNum = FreeFile()
                FileOpen(DFileNum, DesFile, OpenMode.Random, , OpenShare.Shared, intRecLen)
                FileGet(DFileNum, Desc, RecordNumber(SSNum1))
            Else
                FileGet(F1, Desc, RecordNumber(SSNum1))
            End If

            sz = Trim(Desc.Latitude)
            Slat = DMSToRad(sz)
            cz = Trim(Desc.Longitude)
            Slon = DMSToRad(cz)

            'If F1 is zero the des file is opened here, otherwise the already open file F1 is used
            For x = 2 To NumOfRecords
                If F1 = 0 Then
                    FileGet(DFileNum, Desc, x)
                Else
                    FileGet(F1, Desc, x)
                End If

                SSNum2 = Val(Desc.SSNum)

                ' Skips the station itself and any point whose HSource is not "A".
                If SSNum2 <> SSNum1 And Desc.HSource = "A" Then
                    strAzMkDesig = Trim(RemNull(Desc.Designation))

                    sz = Trim(Desc.Latitude)
                    slaz = DMSToRad(sz)
                    cz = Trim(Desc.Longitude)
                    sloz = DMSToRad(cz)
                    ' A non-"E" Hemi2 on the candidate record negates both longitudes before the
                    ' inverse, giving the horizontal azimuth HA and distance s.
                    If Desc.Hemi2 = "E" Then
                        GeoInv2(Slat, Slon, slaz, sloz, HA, BackAz, s, ErrMsg)
                    Else
                        GeoInv2(Slat, -Slon, slaz, -sloz, HA, BackAz, s, ErrMsg)
                    End If

                    If s > 100 And s < 1000 Then
                        ' The header is printed only once, before the first qualifying mark.
                        If NeedHeader Then
                            'Print point id header
                            PrintLine(PFileNum, " " & PointID)
                            Print(PFileNum, " " & PointID & ":", TAB(33), "Azimuth Mark(s)")
                            PrintLine(PFileNum, TAB(66), "Grid Az")
                            NeedHeader = False
                        End If
                        'reload the station record and print azimuths for its SPC zones

                        If F1 = 0 Then
                            FileGet(DFileNum, Desc, RecordNumber(SSNum1))
                        Else
                            FileGet(F1, Desc, RecordNumber(SSNum1))
                        End If

                        ' One line is printed for each non-blank zone, up to five, followed by the
                        ' UTM azimuth.
                        If Trim(RemNull(Desc.SPCSZone1)) <> "" Then
                            PrintAzimuths(PointID, Desc.SPCSZone1, Slat, Slon, HA, strAzMkDesig, PFileNum)
                        End If

                        If Trim(RemNull(Desc.SPCSZone2)) <> "" Then
                            PrintAzimuths(PointID, Desc.SPCSZone2, Slat, Slon, HA, strAzMkDesig, PFileNum)
                        End If

                        If Trim(RemNull(Desc.SPCSZone3)) <> "" Then
                            PrintAzimuths(PointID, Desc.SPCSZone3, Slat, Slon, HA, strAzMkDesig, PFileNum)
                        End If

                        If Trim(RemNull(Desc.SPCSZone4)) <> "" Then
                            PrintAzimuths(PointID, Desc.SPCSZone4, Slat, Slon, HA, strAzMkDesig, PFileNum)
                        End If

                        If Trim(RemNull(Desc.SPCSZone5)) <> "" Then
                            PrintAzimuths(PointID, Desc.SPCSZone5, Slat, Slon, HA, strAzMkDesig, PFileNum)
                        End If

                        'Write UTM Az
                        PrintUTMAz(PointID, UTMZone, UTMThetaRad, HA, strAzMkDesig, PFileNum)
                    End If
                End If
            Next x

            'Close desc file
            If F1 = 0 Then
                FileClose(DFileNum)
            End If

            ' Ends by calling ReadRecord for the station's number.
            ReadRecord(DesFile, Rcode, SSNum1)
        End If
    End Sub

    ''' <summary>
    ''' Appends one HH1 line per metre-measured box-score row to strHH, placing each mark by a
    ''' forward computation from the point's position; on a GetDsData error it exits, keeping the
    ''' lines already built.
    ''' </summary>
    Sub HHFromBoxScore(ByRef strHH As String, ByRef ErrMsg As String)

        Dim arr() As String

        Dim x, y As Short
        Dim dblBkAz, hh1Easting As Double
        Dim pid As String = ""
        Dim h2 As String = ""
        Dim h2Desig As String = ""
        Dim lat, lon As Double
        Dim geoLat, geoLon As Double
        Dim h2Lat As String = ""
        Dim h2Lon As String = ""
        Dim distance As Double
        Dim az As Double
        Dim strLat As String = ""
        Dim strLon As String = ""
        Dim dblDist As Double
        Dim strAzSec As String = ""
        Dim strAzMin As String = ""
        Dim strAzDeg As String = ""
        Dim strH2Cn As String = ""
        Dim arrDsData As String = ""


        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1

        frmMain.PB.Visible = True

        For x = LBound(arrDsDataIndex) To UBound(arrDsDataIndex)
            frmMain.PB.Value = x + 1
            'process each pid in the des file
            If Mid(arrDsDataIndex(x), 8, 1) <> " " Then

                pid = Left(arrDsDataIndex(x), 6)

                'extract Ds data for each pid
                GetDsData(frmMain.DatFile, pid, arrDsData, ErrMsg, False)

                If ErrMsg <> "" Then
                    Exit Sub
                End If

                arr = Split(arrDsData, vbCrLf)

                For y = LBound(arr) To UBound(arr)
                    'get lat lon
                    If Mid(arr(y), 23, 8) = "POSITION" Then
                        strLat = Replace(Mid(arr(y), 33, 14), " ", "")
                        strLon = Replace(Mid(arr(y), 51, 15), " ", "")

                        lat = DMSToRad(strLat)
                        lon = DMSToRad(strLon)

                        'Get lat long H&H code
                        h2Lat = Mid(arr(y), 48, 1)

                        'Get hh lon h+h code
                        h2Lon = Mid(arr(y), 67, 1)

                        'parse Horiz meters fields
                    ElseIf Mid(arr(y), 8, 2) = "| " Then

                        'convert meters to feet.  Convert dms az to radians.
                        If Mid(arr(y), 61, 6) = "METERS" And Mid(arr(y), 73, 2) = "  " Then
                            strH2Cn = Mid(arr(y), 10, 6)
                            h2Desig = Trim(Mid(arr(y), 17, 30))
                            dblDist = Val(Mid(arr(y), 52, 8))
                            strAzDeg = Mid(arr(y), 68, 3)
                            strAzMin = Mid(arr(y), 71, 2)
                            strAzSec = Mid(arr(y), 73, 2)

                            If strAzSec = "  " Then
                                strAzSec = "00"
                            End If

                            az = DMSToRad(strAzDeg & " " & strAzMin & " " & strAzSec)

                            'get the position of the mark
                            GeoFwd2(lat, -lon, geoLat, geoLon, az, dblBkAz, dblDist)

                            geoLon = -geoLon

                            'convert the results to dms
                            RadToDMS(geoLat, strLat, 4, 2, False, False)
                            RadToDMS(geoLon, strLon, 4, 2, False, True)

                            ' Line layout is
                            ' number|designation|code+latitude|code+longitude|HH1|NGS.
                            strHH = strHH & strH2Cn & "|" & h2Desig & "|" & h2Lat & strLat & "|" & h2Lon & strLon & "|HH1|NGS" & vbCrLf
                        End If

                    End If
                Next y
            End If
        Next x
    End Sub
	
	''' <summary>
	''' Builds a report listing each point whose two datasheet SPC zone entries both differ from the
	''' zone GetSPCZone derives from its state and county.
	''' </summary>
	Sub CheckSPC(ByRef strRpt As String, ByRef ErrMsg As String)

        Dim arr() As String

        Dim SSNum As Integer
        Dim y As Short

        Dim pid As String = ""
        Dim dsSPCdk As String = ""
        Dim dbSPCdk As String = ""
        Dim dbSPCz As String = ""
        Dim dbState As String = ""
        Dim dbCounty As String = ""
        Dim arrDsData As String = ""
        Dim dbZoneNum As String = ""
        Dim dbZoneAlt As String = ""

        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1

        frmMain.PB.Visible = True

        ' The header line is written first, so a run with no mismatches returns only the header.
        strRpt = "PID     DSZone DBZone" & vbCrLf & vbCrLf

        Dim err As Boolean

        For SSNum = LBound(arrDsDataIndex) To UBound(arrDsDataIndex)
            frmMain.PB.Value = SSNum + 1
            'process each pid in the des file
            If Mid(arrDsDataIndex(SSNum), 8, 1) <> " " Then

                pid = Left(arrDsDataIndex(SSNum), 6)

                'extract Ds data for each pid
                GetDsData(frmMain.DatFile, pid, arrDsData, ErrMsg, False)

                If ErrMsg <> "" Then
                    Exit Sub
                End If

                arr = Split(arrDsData, vbCrLf)

                For y = LBound(arr) To UBound(arr)
                    'get state and county
                    If Mid(arr(y), 10, 12) = "STATE/COUNTY" Then
                        dbState = Mid(arr(y), 25, 2)
                        dbCounty = Trim(Mid(arr(y), 28))
                        'get SPCS
                    ElseIf Mid(arr(y), 8, 5) = "!SPC " Then
                        dbSPCdk = Trim(Mid(arr(y), 13, 5))
                        ' The second zone entry is read from the line right after "!SPC ".
                        dsSPCdk = Trim(Mid(arr(y + 1), 13, 5))

                        GetSPCZone(dbState, dbCounty, dbSPCz, dbZoneNum, dbZoneAlt, err, ErrMsg)

                        If ErrMsg <> "" Then
                            Exit Sub
                        End If

                        ' Any zone string GetSPCZone returned is replaced by the state code, a
                        ' space and the zone number, which is the form compared below.
                        dbSPCz = dbState & " " & dbZoneNum

                        'Diagnostic report
                        If dbSPCdk <> dbSPCz And dsSPCdk <> dbSPCz Then
                            strRpt = strRpt & pid & "  " & dbSPCdk & "   " & dbSPCz & vbCrLf
                        End If

                        ' Only the first !SPC line of each point is checked.
                        Exit For
                    End If
                Next y
            End If
        Next SSNum
    End Sub

End Module
