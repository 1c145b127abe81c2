' Fetches station records for an array of PIDs from online services and presents them in one of
' three ways: as datasheet text shown in a viewer or split into one file per station, as a KML
' file opened in Google Earth, or as a report of neighbouring stations within a radius. Each
' routine reports failure through the ByRef ErrMsg and stops as soon as a helper sets it. Records
' come back as pipe-delimited or fixed-column text and are read by field index or column position,
' so those positions must match what the Get helpers return. The progress bar and status bar on
' frmMain are shown or cleared around the work.
Partial Module modDsdata


    ''' <summary>
    ''' Asks for the output mode first, then checks the PID count and the connection, so a folder
    ''' may be chosen before the request is rejected. All datasheets are fetched in one call with a
    ''' 240 timeout; the combined text is then either shown once or cut into per-station files.
    ''' </summary>
    Public Sub DownloadDatasheets(ByVal arrpids() As String, ByRef ErrMsg As String)
        Dim Oneperfile As Boolean = False
        Dim Resp As System.Windows.Forms.DialogResult
        Dim i As Integer
        ' The stored directory keeps the trailing backslash added when it is saved, because the
        ' combined file name is appended to it directly.
        Dim LastDir = GetSetting(My.Application.Info.Title, "Settings", "LastDatDirectory", "c:\")
        Dim t As String = ""
        Dim strPID As String = ""
        Dim strDBVersion As String = ""
        Dim strDesig As String = ""
        Dim strOut As String = ""
        Dim arrToutput() As String

        Dim strWarn As String = "You have selected more that 100 datasheets." + vbCrLf +
                                "It will take about 3.5 minutes to download each block of 100 stations." + vbCrLf +
                                "If you don't need real-time data, you should work with an archived datasheet file offline instead." + vbCrLf +
                                "Do you still wish to Continue?"

        ' vbDefaultButton2 makes No the default, so pressing Enter gives the single combined view.
        If MsgBox("Output to individual files?", vbYesNo + vbDefaultButton2, "Download Datasheets") = vbYes Then
            Oneperfile = True
            With frmMain.FBD1
                .Description = "Select output directory:"
                If IO.Directory.Exists(LastDir) Then .SelectedPath = LastDir Else .SelectedPath = "c:\"
                Resp = .ShowDialog()
            End With
            ' Cancelling leaves ErrMsg empty, so the caller sees a silent exit rather than an
            ' error.
            If Resp <> DialogResult.OK Then Exit Sub
            LastDir = frmMain.FBD1.SelectedPath + "\"
            SaveSetting(My.Application.Info.Title, "Settings", "LastDatDirectory", LastDir)
        End If

        If UBound(arrpids) > 1000 Then
            ErrMsg = "Maximum of 1000 allowed!"
            Exit Sub
        End If
        If UBound(arrpids) > 100 Then
            If MsgBox(strWarn, vbYesNo, "View Datasheets") = vbNo Then
                Exit Sub
            End If
        End If

        ' Connectivity is probed before the long download so the failure is reported at once with
        ' a clear message.
        If IsWebConnected("https://www.google.com") = False Then
            ErrMsg = "Not connected to the internet"
            Exit Sub
        End If

        GetIntDsdata1(arrpids, t, strDBVersion, 240, ErrMsg)
        ' Strips the retrieval banner line from t if it is there, so neither the viewer nor the
        ' split logic treats it as station data.
        t = Replace(t, "Starting Datasheet Retrieval..." + vbCrLf, "")
        ' The combined file is written in both modes, to the last chosen directory. A write error
        ' stops before any splitting, and in the combined view it is returned after viewing.
        STF(LastDir + "Datasheets.dat", t, ErrMsg)
        If ErrMsg <> "" And Oneperfile Then Exit Sub

        If Oneperfile Then
            ' In split mode each line whose first character is "1" starts a new station. When such
            ' a line arrives and t already holds a station, that earlier station is written out
            ' first. For example, with lines "1…A", " …DESIGNATION…", "1…B", the second "1" line
            ' flushes station A to its own file.
            arrToutput = Split(t, vbCrLf)
            t = ""
            For i = LBound(arrToutput) To UBound(arrToutput)
                ' A station's first line never reaches the DESIGNATION and PID checks below, and
                ' each file begins with strDBVersion.
                If Left(arrToutput(i), 1) = "1" Then
                    If t = "" Then
                        t = strDBVersion + arrToutput(i) + vbCrLf
                    Else
                        ' strDesig and strPID still hold the values parsed from the station
                        ' already in t, because the new "1" line has not been read for them.
                        strOut = frmMain.FBD1.SelectedPath + "\" + Replace(strDesig, " ", "_") + "-" + strPID + ".dat"
                        STF(strOut, t, ErrMsg)
                        If ErrMsg <> "" Then Exit Sub
                        t = strDBVersion + arrToutput(i) + vbCrLf
                    End If
                Else
                    t = t + arrToutput(i) + vbCrLf
                    ' Columns 10 to 20 must read "DESIGNATION"; the name is taken from column 25
                    ' onward, trimmed, and any character invalid in a file name becomes "_". For
                    ' example, "AB/CD" gives "AB_CD".
                    If Mid(arrToutput(i), 10, 11) = "DESIGNATION" Then
                        strDesig = String.Join("_", Trim(Mid(arrToutput(i), 25)).Split(IO.Path.GetInvalidFileNameChars()))
                    ElseIf Mid(arrToutput(i), 8, 5) = "  PID" Then
                        ' The PID is the six characters starting at column 25 of a line with "
                        ' PID" in columns 8 to 12.
                        strPID = Mid(arrToutput(i), 25, 6)
                    End If
                End If
            Next

            ' The last station has no following "1" line, so it is written after the loop. If no
            ' designation or PID line was seen, the name is just "-.dat".
            strOut = frmMain.FBD1.SelectedPath + "\" + Replace(strDesig, " ", "_") + "-" + strPID + ".dat"
            STF(strOut, t, ErrMsg)
            If ErrMsg <> "" Then Exit Sub
            Cursor.Current = Cursors.Default
            frmMain.PB.Visible = False
            frmMain.sbStatusBar.Items.Item(0).Text = ""
            MsgBox("Files created.", MsgBoxStyle.OkOnly)
        Else
            ' In the combined view, strDBVersion appears once at the top.
            t = strDBVersion + t
            Cursor.Current = Cursors.Default
            frmMain.PB.Visible = False
            frmMain.sbStatusBar.Items.Item(0).Text = ""
            ViewFile(t, False, 0, "Datasheet(s)", "P", False, False, False)
        End If

    End Sub

    ''' <summary>
    ''' Builds one record per PID from datum ID data and vertical data, writes them to AllByPids.kml
    ''' and opens it in Google Earth. The records are built in a copy of the PID array, so the
    ''' caller's array keeps its PIDs.
    ''' </summary>
    Public Sub PlotByPids(ByRef arrPids() As String, ByRef ErrMsg As String)
        Dim sdIn() As String
        Dim vdataAry() As String
        Dim resParts() As String
        Dim resParts2() As String
        Dim i As Integer
        Dim j As Integer
        Dim strKmlFile As String = ""
        Dim strPid As String = ""
        Dim strTownFil1 As String = "Towns.txt"
        Dim VMark27 As String = ""
        Dim VMark83 As String = ""
        Dim OutDir As String = GetSetting(My.Application.Info.Title, "Settings", "OutputDirectory", gblAppDataFolder)
        Dim vmdatum As String = ""
        Dim htdatum As String = ""
        Dim htsc As String = ""
        Dim ohsc As String = ""
        Dim vdSrc As String = ""
        Dim arrPids2() As String

        ReDim sdIn(0)
        ReDim vdataAry(0)

        ' The KML name is appended to OutDir without a separator, so the stored directory is
        ' expected to end with one.
        If OutDir = "" Or Not IO.Directory.Exists(OutDir) Then OutDir = gblAppDataFolder
        strKmlFile = OutDir + "AllByPids.kml"

        ReDim arrPids2(UBound(arrPids))
        arrPids.CopyTo(arrPids2, 0)

        frmMain.PB.Visible = True
        ' The maximum is the PID count, and the value below is the loop index, so the bar fills as
        ' PIDs are processed.
        frmMain.PB.Maximum = UBound(arrPids) + 1
        ' **** Get Datum ID Data
        GetIDBDataForAllJson(arrPids2, sdIn, gblTimeOut, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub

        GetVDataForAll(arrPids2, vdataAry, gblTimeOut, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub

        For i = LBound(arrPids2) To UBound(arrPids2)
            ' Stops early if the datum ID results are fewer than the PIDs.
            If i > UBound(sdIn) Then Exit For
            frmMain.PB.Value = i

            ' Entries that are not valid PIDs or have no data stay as the bare PID in arrPids2 and
            ' are passed on that way to CreateGEFiles.
            If isValidPID(arrPids2(i)) And sdIn(i) <> "" Then
                resParts = Split(sdIn(i), "|")
                Desc.Pid = arrPids2(i)
                Desc.VMNum = resParts(3)
                Desc.State = resParts(7)
                Desc.MonDate = resParts(10)
                Desc.RcvrDate = resParts(11)
                Desc.Designation = Fmt3(resParts(2), 50)
                Desc.Condition = Fmt3(resParts(13), 1)
                Desc.SurfMkr = Fmt3(resParts(15), 2)
                Desc.StabOver = resParts(17)
                Desc.SurfSet = Fmt(resParts(18), "00")
                Desc.Stamping = Fmt3(resParts(21), 50)
                Desc.Lat27 = Fmt3(Mid(resParts(29), 2), 12)
                Desc.Lon27 = Fmt3(Mid(resParts(30), 2), 13)
                Desc.Hemi1 = Left(resParts(31), 1)
                Desc.Latitude = Fmt3(Mid(resParts(31), 2), 12)
                Desc.Hemi2 = Left(resParts(32), 1)
                Desc.Longitude = Fmt3(Mid(resParts(32), 2), 13)
                Desc.HSource = resParts(33)
                Desc.HOrder = resParts(34)
                ' A blank order becomes a space. Order "4" becomes "3" for an adjusted ("A")
                ' source, otherwise a space, so the later "4" test never matches and the space
                ' later becomes ".".
                If Desc.HOrder = "" Then Desc.HOrder = " "
                If Desc.HOrder = "4" Then
                    If Desc.HSource = "A" Then
                        Desc.HOrder = "3"
                    Else
                        Desc.HOrder = " "
                    End If
                End If
                ' When the NAD83 latitude is empty, the hemispheres are taken from the NAD27
                ' fields and Nadcon2783 fills in the latitude and longitude. If it fails, ErrMsg
                ' is set and the ErrMsg check further down skips building the record.
                If Trim(RemNull(Desc.Latitude)) = "" Then
                    Desc.Hemi1 = Left(resParts(29), 1)
                    Desc.Hemi2 = Left(resParts(30), 1)
                    Nadcon2783(Desc.Lat27, Desc.Lon27, Desc.Latitude, Desc.Longitude, Desc.State, gblTimeOut, ErrMsg)
                End If
                ' Desc is shared outside this routine, so the vertical fields are cleared for each
                ' PID; a PID with no vertical match must not carry over the previous PID's values.
                Desc.HTech = resParts(35)
                Desc.HDat = "83"
                Desc.OHt = ""
                Desc.VSource = ""
                Desc.VDatum = ""
                Desc.VObsDt = ""
                Desc.VTech = ""
                Desc.VOrder = ""
                Desc.VClass = ""
                Desc.ModGrav = ""
                For j = LBound(vdataAry) To UBound(vdataAry)
                    ' Vertical rows are matched on their first six characters, and only the first
                    ' match is used. Its fields are read only if it has exactly 15 fields, and the
                    ' height is kept only when the source is "A".
                    If Left(vdataAry(j), 6) = Desc.Pid Then
                        resParts2 = Split(vdataAry(j), "|")
                        If UBound(resParts2) = 14 Then
                            Desc.OHt = Fmt3(resParts2(2), 8)
                            Desc.VSource = resParts2(3)
                            Desc.VDatum = resParts2(5)
                            Desc.VObsDt = resParts2(7)
                            Desc.VTech = resParts2(9)
                            Desc.VOrder = resParts2(12)
                            Desc.VClass = resParts2(13)
                            Desc.ModGrav = resParts2(14)
                            If resParts2(3) <> "A" Then
                                Desc.OHt = ""
                            Else
                                Desc.OHt = Fmt(Desc.OHt, "###0.000")
                            End If
                        End If
                        Exit For
                    End If
                Next
                ' These codes fill fixed slots in the record. For example, VOrder "2" with HOrder
                ' "3" gives "3.2"; an unknown source gives the dotted ".........|" filler.
                Select Case Desc.VOrder
                    Case "1", "2", "3"
                        vmdatum = Desc.VOrder
                    Case Else
                        vmdatum = "."
                End Select
                If Trim(Desc.VDatum) = "" Then Desc.VDatum = ".."
                Select Case Desc.VSource
                    Case "A" : vdSrc = "/ADJUSTED|"
                    Case "S" : vdSrc = "/SCALED..|"
                    Case Else : vdSrc = ".........|"
                End Select

                VMark27 = Trim(Desc.VDatum)

                If Trim(VMark27) = "" Then VMark27 = ".."

                If ErrMsg = "" Then
                    If Desc.HOrder = "4" Then
                        If Desc.HSource = "A" Then
                            Desc.HOrder = "3"
                        Else
                            Desc.HOrder = "."
                        End If
                    ElseIf Desc.HOrder = " " Then
                        Desc.HOrder = "."
                    End If
                    If Trim(Desc.StabOver) = "" Then Desc.StabOver = "."
                    ' Overwrites the PID entry with a pipe-separated, fixed-width record that
                    ' CreateGEFiles reads; "...." segments are fillers that keep the field
                    ' positions.
                    arrPids2(i) = "|....|" + Desc.Pid + "|....|......|" + Desc.HOrder + "." + vmdatum + "|" +
                        Fmt3(Desc.VDatum, 2) + vdSrc + Desc.Hemi1 +
                        Desc.Latitude + "|" + Desc.Hemi2 + Desc.Longitude +
                        "|" + Desc.StabOver + "...|" + Desc.Condition + "|" +
                        Desc.Designation + "|" + Desc.SurfMkr + "|" + Desc.SurfSet + "|" + Desc.Stamping + "|" +
                        Fmt3(Desc.OHt, 10) + "|" + Fmt3(Desc.VMNum, 6) + "|"
                End If
            End If
        Next
        frmMain.PB.Visible = False
        frmMain.sbStatusBar.Items(0).Text = "Creating .kml file"
        CreateGEFiles(arrPids2, OutDir, strKmlFile, ErrMsg, True)
        If ErrMsg <> "" Then Exit Sub
        Cursor.Current = Cursors.Default
        frmMain.sbStatusBar.Items(0).Text = "Starting Google Earth"
        StartGoogleEarth(strKmlFile, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        Cursor.Current = Cursors.Default
        frmMain.PB.Visible = False
        frmMain.sbStatusBar.Items(0).Text = ""
    End Sub

    ''' <summary>
    ''' For each PID, gets its position, fetches nearby stations, and computes distance and azimuth
    ''' with GeoInv2. Neighbours within the radius are sorted and listed in fixed-width columns, one
    ''' block per PID. The dblMaxDist argument is replaced by what the user enters.
    ''' </summary>
    Public Sub NeighborList(ByRef arrPids() As String, dblMaxDist As Double, ByRef ErrMsg As String)
        Dim s As String = ""
        Dim sdAry() As String
        Dim dblAz As Double
        Dim DublDist As Double
        Dim dblBkAz As Double
        Dim blnRemoved As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim TmpLat As String = ""
        Dim TmpLon As String = ""
        Dim sOut As String = ""
        Dim resParts() As String
        Dim strLat1 As String = ""
        Dim strLon1 As String = ""
        Dim dblLat1 As Double
        Dim dblLon1 As Double
        Dim lat2 As Double
        Dim lon2 As Double
        Dim msg As String = ""
        Dim tbDat(0) As String
        Dim arrLat(0) As String
        Dim arrLon(0) As String
        Dim arrNeighb(0) As String
        Dim arrNbrRows() As String
        Dim avDist(0) As String

        ' An empty first PID exits without setting ErrMsg.
        If arrPids(0) = "" Then Exit Sub
        ' With a single PID the arrays keep the size of one slot given in their declarations.
        If UBound(arrPids) > 0 Then
            ReDim arrLat(UBound(arrPids))
            ReDim arrLon(UBound(arrPids))
            ReDim arrNeighb(UBound(arrPids))
        End If

        ' Val turns a cancelled or non-numeric entry into 0, which the check below replaces with
        ' 3000 metres.
        dblMaxDist = Val(InputBox("Enter radius in meters:", "Neighbor List by PID", "400"))

        ' **** Get Datum ID Data
        GetIDBDataForAllJson(arrPids, tbDat, gblTimeOut, ErrMsg, True)
        If ErrMsg <> "" Then Exit Sub
        For i = LBound(tbDat) To UBound(tbDat)
            If tbDat(i) <> "" Then
                resParts = Split(tbDat(i), "|")
                ' The hemisphere letter is dropped here, so the stored coordinates carry no sign;
                ' southern latitudes are negated again in the loop below.
                If UBound(resParts) > 31 Then
                    arrLat(i) = Mid(resParts(31), 2)
                    arrLon(i) = Mid(resParts(32), 2)
                End If
            End If
        Next

        If dblMaxDist <= 0 Then dblMaxDist = 3000
        GetNeighborsForAllJSON(arrLat, arrLon, arrNeighb, ErrMsg, True)
        If ErrMsg <> "" Then Exit Sub

        For i = LBound(arrLat) To UBound(arrLat)
            dblLat1 = DMSToRad(arrLat(i))
            If i <= UBound(tbDat) AndAlso tbDat(i) <> "" AndAlso UBound(Split(tbDat(i), "|")) > 31 AndAlso Left(Split(tbDat(i), "|")(31), 1) = "S" Then dblLat1 = -dblLat1
            dblLon1 = DMSToRad(arrLon(i))
            ' A header row is written for every PID, and each block ends with the "=" rule below.
            sOut += "PID   | KM  |DIRECTION|" + Fmt3("DESIGNATION", 30) + "|SET BY|DATE SET|M |S |C|REC_BY|DATE REC|ST|CNT|           STAMPING           |  LATITUDE   |   LONGITUDE  " + vbCrLf +
                New String("-"c, 160) + vbCrLf
            arrNbrRows = Split(arrNeighb(i), vbCrLf)

            For j = LBound(arrNbrRows) To UBound(arrNbrRows)
                sdAry = Split(arrNbrRows(j), "|")
                ' Only rows with exactly 17 fields are measured; others, such as the empty piece
                ' after a final line break, are left as they came.
                If UBound(sdAry) <> 16 Then Continue For

                TmpLat = Mid(sdAry(15), 2)
                ' A neighbour with "S" gets a leading minus before conversion, matching the sign
                ' applied to the origin latitude.
                If Left(sdAry(15), 1) = "S" Then TmpLat = "-" + TmpLat
                TmpLon = Mid(sdAry(16), 2)
                lat2 = DMSToRad(TmpLat)
                lon2 = DMSToRad(TmpLon)

                ' Both longitudes are negated alike, so the two points use the same sign
                ' convention.
                GeoInv2(dblLat1, -dblLon1, lat2, -lon2, dblAz, dblBkAz, DublDist, ErrMsg)
                RadToDMS(dblAz, s, 3, 0, False, True)
                ' The azimuth between nearly coincident points is not meaningful, so distances
                ' under one metre show zeros.
                If DublDist < 1 Then s = "000-00-00"
                ' The radius and the distance are both in metres; the column shows kilometres to
                ' three places, so 1500 m prints "1.500". Rows outside the radius are blanked and
                ' removed below.
                If dblMaxDist >= DublDist Then
                    arrNbrRows(j) = Fmt3(sdAry(1), 6) + "|" + (DublDist / 1000).ToString("0.000") + "|" + Fmt3(s, 9) + "|" +
                        Fmt3(sdAry(4), 30) + "|" + Fmt3(sdAry(5), 6) + "|" + Fmt3(sdAry(6), 8) + "|" + Fmt3(sdAry(7), 2) + "|" +
                        Fmt3(sdAry(8), 2) + "|" + Fmt3(sdAry(9), 1) + "|" + Fmt3(sdAry(10), 6) + "|" + Fmt3(sdAry(11), 8) + "|" +
                        Fmt3(sdAry(12), 2) + "|" + Fmt3(sdAry(13), 3) + "|" +
                        Fmt3(sdAry(14), 30) + "|" + Fmt3(sdAry(15), 13) + "|" + Fmt3(sdAry(16), 14)
                Else
                    arrNbrRows(j) = ""
                End If
            Next
            ' Blank rows, including those outside the radius, are removed before sorting so they
            ' do not reach the report.
            blnRemoved = RemDupsAndBlanksInArray(arrNbrRows, True, False)
            SortStringList(arrNbrRows, 8)
            For j = LBound(arrNbrRows) To UBound(arrNbrRows)
                If arrNbrRows(j) <> "" Then
                    sOut += arrNbrRows(j) + vbCrLf
                    sdAry = Split(arrNbrRows(j), "|")
                End If
            Next
            sOut += New String("="c, 160) + vbCrLf
        Next
        ViewFile(sOut, False, 0, "Neighbor Report", "N", False, False, False)

    End Sub


End Module
