' Rewrites the SSNum field of designation records in the random-access file DesFile, reading and
' writing each record through the shared Desc variable, and logs each change to a text report with
' old and new values. Record 1 is read but never renumbered, and every loop starts at record 2.
' New numbers come from file order, from "*80*" box-file lines matched by position, from serfil
' lines keyed on CORSID, or from PID order through a temporary file that replaces DesFile and is
' then reindexed. HighSSN and the RecordNumber lookup from SSN to record are updated along the
' way; CreateBoxScr and PrintUTMAz format station and azimuth output from the same records.
Imports System.IO

Partial Module modWriteDesc

    ''' <summary>
    ''' Numbers records 2..RecCount as 0001, 0002, … in file order; with 4 records, records 2, 3 and
    ''' 4 get 0001, 0002 and 0003, and HighSSN ends at 3. Any runtime error closes both files and
    ''' returns its text in ErrMsg.
    ''' </summary>
    Sub RenumberdesSSNs(ByRef strRptFName As String, ByRef ErrMsg As String)
        Dim NewSSNum As Short
        Dim RptFNum As Short
        Dim DesFNum As Short
        Dim strLine As String = ""
        Dim CatFNum As Short
        Dim RecLen As Integer
        Dim RecCount As Integer
        Dim OldSSN As Short
        Dim i As Integer

        On Error GoTo errhand

        ErrMsg = ""
        HighSSN = 0
        RecLen = Len(Desc)

        DesFNum = FreeFile()
        FileOpen(DesFNum, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, RecLen)
        ' The record count is the file length divided by the fixed record length, with CInt
        ' rounding any partial record.
        RecCount = CInt(LOF(DesFNum) / RecLen)

        RptFNum = FreeFile()
        FileOpen(RptFNum, strRptFName, OpenMode.Output)
        PrintLine(RptFNum, "REC NUM", TAB(12), "DESIGNATION", TAB(53), "OLD SSN", TAB(65), "New SSN")

        FileGet(DesFNum, Desc, 1)

        If RecCount > 1 Then
            For i = 2 To RecCount
                FileGet(DesFNum, Desc, i)
                ' Val turns a blank or non-numeric SSN into 0, so such records report an old SSN
                ' of 0000.
                OldSSN = CShort(Val(Desc.SSNum))
                NewSSNum += 1
                ' Short limits the count to 32767, and the "0000" format pads smaller values to
                ' four digits.
                Desc.SSNum = NewSSNum.ToString("0000")
                FilePut(DesFNum, Desc, i)
                Print(RptFNum, i.ToString, TAB(12), Left$(Desc.Designation, 40))
                Print(RptFNum, TAB(53), OldSSN.ToString("0000"))
                PrintLine(RptFNum, TAB(65), NewSSNum.ToString("0000"))
                HighSSN = NewSSNum
            Next
        End If

        FileClose(DesFNum, RptFNum)
        Exit Sub
errhand:
        FileClose(DesFNum, RptFNum)
        ErrMsg = Err.Description

    End Sub

    ''' <summary>
    ''' For each record, scans arrBFile for lines with "*80*" in columns 7-10 and takes the new SSN
    ''' from columns 11-14 of the first line whose position lies within distance 5 of the record.
    ''' HighSSN is reset here but not raised.
    ''' </summary>
    Sub RenumberSSNbyBFile(ByRef arrBFile() As String, ByRef strRptFName As String, ByRef ErrMsg As String)
        Dim i As Integer
        Dim RptFNum As Short
        Dim DesFNum As Short
        Dim RecLen As Integer
        Dim RecCount As Integer
        Dim j As Integer
        Dim cSSNum As String
        Dim Lat As Double
        Dim Lng As Double
        Dim BLat As Double
        Dim BLong As Double
        Dim Az21 As Double
        Dim Az12 As Double
        Dim Distance As Double
        Dim blnMatched() As Boolean

        On Error GoTo errhand
        ErrMsg = ""
        HighSSN = 0

        RecLen = Len(Desc)
        DesFNum = FreeFile()
        FileOpen(DesFNum, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, RecLen)
        RecCount = CInt(LOF(DesFNum) / RecLen)

        ' Indexed directly by record number, so indices 0..RecCount are allocated and 0 and 1 stay
        ' unused.
        ReDim blnMatched(RecCount)

        RptFNum = FreeFile()
        FileOpen(RptFNum, strRptFName, OpenMode.Output)
        PrintLine(RptFNum, "REC NUM", TAB(12), "DESIGNATION", TAB(53), "OLD SSN", TAB(65), "New SSN")

        If RecCount > 1 Then
            For i = 2 To RecCount
                FileGet(DesFNum, Desc, i)
                Lat = DMSToRad(Desc.Latitude)
                Lng = DMSToRad(Desc.Longitude)
                ' match with 80 record on Box file
                For j = LBound(arrBFile) To UBound(arrBFile)
                    If Mid(arrBFile(j), 7, 4) = "*80*" Then
                        ' Latitude is rebuilt from columns 45-50 and 51-55 with a decimal point
                        ' between them, and longitude below from columns 57-63 and 64-68, then
                        ' both are converted with DMSToRad.
                        cSSNum = Mid$(arrBFile(j), 45, 6) & "." & Mid(arrBFile(j), 51, 5)
                        BLat = modCalcs.DMSToRad(cSSNum)
                        cSSNum = Mid$(arrBFile(j), 57, 7) & "." & Mid$(arrBFile(j), 64, 5)
                        BLong = modCalcs.DMSToRad(cSSNum)
                        GeoInv(Lat, Lng, BLat, BLong, Az12, Az21, Distance)
                        If Distance < 5 Then
                            blnMatched(i) = True
                            cSSNum = Desc.SSNum
                            Desc.SSNum = Mid$(arrBFile(j), 11, 4)
                            FilePut(DesFNum, Desc, i)
                            Print(RptFNum, i.ToString, TAB(12), Left$(Desc.Designation, 40))
                            Print(RptFNum, TAB(53), cSSNum)
                            PrintLine(RptFNum, TAB(65), Desc.SSNum)
                            ' Val of the four new SSN characters indexes RecordNumber, so later
                            ' lookups by SSN find this record.
                            RecordNumber(CInt(Val(Desc.SSNum))) = CShort(i)
                            Exit For
                        End If
                    End If
                Next
            Next

            ' Second pass lists every record that no "*80*" line matched, so the report shows
            ' which SSNs were left unchanged.
            For i = 2 To RecCount
                If blnMatched(i) = False Then
                    FileGet(DesFNum, Desc, i)
                    PrintLine(RptFNum, "Could not match record number " & i.ToString & " SSN " & Desc.SSNum & " " & Desc.Designation)
                End If
            Next
        End If

        FileClose(DesFNum, RptFNum)
        frmMain.PB.Visible = False
errhand:
        FileClose(DesFNum, RptFNum)
        ErrMsg = Err.Description
        frmMain.PB.Visible = False
    End Sub

    ''' <summary>
    ''' Works in three passes over records 2..RecCount, so nothing is written unless every record
    ''' passes the first two. Pass one aborts on a blank CORSID. Pass two aborts when no serfil line
    ''' starts with that CORSID. Pass three copies characters 8-11 of the matching line into SSNum.
    ''' </summary>
    Sub RenumberSSNbySerfil(ByRef arrSerFil() As String, ByRef strRptFName As String, ByRef ErrMsg As String)
        Dim strNewSSNum As String
        Dim strOldSSNum As String
        Dim RptFNum As Short
        Dim DesFNum As Short
        Dim RecLen As Integer
        Dim RecCount As Integer
        Dim i As Integer
        Dim j As Integer
        On Error GoTo errhand
        ErrMsg = ""
        HighSSN = 0

        RecLen = Len(Desc)

        DesFNum = FreeFile()
        FileOpen(DesFNum, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, RecLen)
        RecCount = CInt(LOF(DesFNum) / RecLen)

        RptFNum = FreeFile()
        FileOpen(RptFNum, strRptFName, OpenMode.Output)
        PrintLine(RptFNum, "REC NUM", TAB(12), "DESIGNATION", TAB(53), "OLD SSN", TAB(65), "New SSN")

        FileGet(DesFNum, Desc, 1)

        If RecCount > 1 Then
            For i = 2 To RecCount
                FileGet(DesFNum, Desc, i)
                If Trim(RemNull(Desc.CORSID)) = "" Then
                    ErrMsg = "No 4-char ID found for station " & Trim(Desc.Designation) & "!" & vbNewLine & "No stations renumbered."
                    ' FileClose with no arguments closes every file opened through FileOpen,
                    ' including the report.
                    FileClose()
                    Exit Sub
                End If
            Next

            For i = 2 To RecCount       'check if all records are on serfil first
                FileGet(DesFNum, Desc, i)
                ' ErrMsg is cleared on a hit and set on each miss; because Exit For follows a hit,
                ' ErrMsg is left set only when the whole array is scanned without one.
                For j = LBound(arrSerFil) To UBound(arrSerFil)
                    ' The serfil ID is upper-cased before comparison but the stored CORSID is
                    ' compared as it is.
                    If Desc.CORSID = UCase(Left$(arrSerFil(j), 4)) Then
                        ErrMsg = ""
                        Exit For
                    Else
                        ErrMsg = "No match found for " & Trim(Desc.Designation) & vbNewLine & "No stations renumbered"
                    End If
                Next
                If ErrMsg <> "" Then
                    FileClose()
                    Exit Sub
                End If
            Next

            For i = 2 To RecCount
                FileGet(DesFNum, Desc, i)
                For j = LBound(arrSerFil) To UBound(arrSerFil)
                    If Desc.CORSID = UCase(Left$(arrSerFil(j), 4)) Then
                        strOldSSNum = Desc.SSNum
                        strNewSSNum = Mid$(arrSerFil(j), 8, 4)
                        Desc.SSNum = strNewSSNum
                        FilePut(DesFNum, Desc, i)
                        Print(RptFNum, i.ToString, TAB(12), Left$(Desc.Designation, 40))
                        Print(RptFNum, TAB(53), strOldSSNum)
                        PrintLine(RptFNum, TAB(65), strNewSSNum)
                        RecordNumber(CInt(Val(Desc.SSNum))) = CShort(i)
                        Exit For
                    End If
                Next j
            Next
        End If

        FileClose(DesFNum, RptFNum)
        Exit Sub
errhand:
        FileClose(DesFNum, RptFNum)
        ErrMsg = Err.Description
    End Sub

    ''' <summary>
    ''' Builds one "PID record" string per record, sorts the list, and copies the records in that
    ''' order into Temp.des with sequential SSNs. Record 1 is copied unchanged. The temporary file
    ''' then replaces DesFile and ReIndex rebuilds the index.
    ''' </summary>
    Sub RenumberByPid(ByRef strRptFName As String, ByRef ErrMsg As String)
        Dim i As Integer
        Dim RptFNum As Short
        Dim DesFNum As Short
        Dim TempDesFNum As Short
        Dim RecLen As Integer
        Dim RecCount As Integer
        Dim strPidRecList(0) As String
        Dim j As Integer
        Dim NewSSNum As Short
        Dim OldSSNum As Short
        Dim NewRecNum As Integer       'record number in new TempDES file
        Dim strTempDesFName As String

        strTempDesFName = Path.GetDirectoryName(DesFile) & "\" & "Temp.des"

        On Error GoTo errhand
        ErrMsg = ""
        HighSSN = 0

        RecLen = Len(Desc)

        DesFNum = FreeFile()
        FileOpen(DesFNum, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, RecLen)
        RecCount = CInt(LOF(DesFNum) / RecLen)

        RptFNum = FreeFile()
        FileOpen(RptFNum, strRptFName, OpenMode.Output)

        ' Deleting a leftover Temp.des first keeps stale records from an earlier run from
        ' remaining past the new end.
        If File.Exists(strTempDesFName) Then Kill(strTempDesFName)
        TempDesFNum = FreeFile()
        FileOpen(TempDesFNum, strTempDesFName, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, RecLen)

        PrintLine(RptFNum, "DESIGNATION", TAB(42), "OLD SSN", TAB(50), "New SSN")

        FileGet(DesFNum, Desc, 1)
        FilePut(TempDesFNum, Desc, 1)

        NewRecNum = 2

        If RecCount > 1 Then
            For i = 2 To RecCount
                FileGet(DesFNum, Desc, i)
                ' A blank PID becomes six spaces so every list entry keeps the same layout.
                If Trim(RemNull(Desc.Pid)) = "" Then Desc.Pid = Space(6)
                ReDim Preserve strPidRecList(i - 2)
                ' With PID "AB1234" at record 17 the entry is "AB1234 0017"; the parse below reads
                ' from column 8, which holds the record number only when the PID is six
                ' characters.
                strPidRecList(i - 2) = Desc.Pid & " " & Fmt(i, "0000")
            Next

            'sort the array on PID
            SortStringList(strPidRecList, 1)
            'now renumber in PID order
            frmMain.PB.Maximum = UBound(strPidRecList)
            ' The bar's maximum is the last list index, matching the j values assigned inside the
            ' loop.
            frmMain.PB.Visible = True
            For j = LBound(strPidRecList) To UBound(strPidRecList)
                i = CInt(Val(Mid$(strPidRecList(j), 8)))
                FileGet(DesFNum, Desc, i)
                OldSSNum = CShort(Val(Desc.SSNum))
                NewSSNum += 1
                Desc.SSNum = NewSSNum.ToString("0000")
                FilePut(TempDesFNum, Desc, NewRecNum)
                NewRecNum += 1
                Print(RptFNum, Left$(Desc.Designation, 40))
                Print(RptFNum, TAB(42), OldSSNum.ToString("0000"))
                PrintLine(RptFNum, TAB(50), NewSSNum.ToString("0000"))
                HighSSN = NewSSNum
                frmMain.PB.Value = j
            Next j
        End If

        FileClose(DesFNum, RptFNum, TempDesFNum)

        ' The original file is replaced by Temp.des before the index is rebuilt from it.
        Kill(DesFile)
        Rename(strTempDesFName, DesFile)

        ' ReIndex reports failure through ErrMsg, and the routine returns at once when it is
        ' non-empty.
        ReIndex(DesFile, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        frmMain.PB.Visible = False
        Exit Sub
errhand:
        FileClose(DesFNum, RptFNum, TempDesFNum)
        ErrMsg = Err.Description

    End Sub

    ''' <summary>
    ''' Treats the SSN already in Desc as the hub, finds its record through RecordNumber and
    ''' measures from it to each other record whose HSource is "A". Each kept station adds one line
    ''' after the existing upper bound of arrBoxScr. At the end, ReadRecord reloads the hub so Desc
    ''' holds it again.
    ''' </summary>
    Sub CreateBoxScr(ByRef arrBoxScr() As String)
        Dim HubSSNum As Short
        Dim SSNum As Short
        Dim k As Short
        Dim HubLat As Double
        Dim HubLong As Double
        Dim strHubLat As String = ""
        Dim strHubLong As String = ""
        Dim Lat As Double
        Dim Lng As Double
        Dim Az21 As Double
        Dim Az12 As Double
        Dim Distance As Double
        Dim ErrMsg As String = ""
        Dim strAz12 As String = ""
        Dim strSurfCat As String = ""
        Dim intError As Short
        Dim CurRecNum As Short
        Dim RecCount As Short
        Dim Reclen As Integer
        Dim j As Short


        HubSSNum = CShort(Val(Desc.SSNum))
        k = UBound(arrBoxScr)

        Reclen = Len(Desc)
        ' Nothing is produced unless the file has more than two records, that is the header record
        ' plus at least two others.
        RecCount = CShort(FileLen(DesFile) / Reclen)
        If RecCount > 2 Then
            CurRecNum = FreeFile()
            FileOpen(CurRecNum, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, Reclen)
            'read the hub record
            FileGet(CurRecNum, Desc, RecordNumber(HubSSNum))
            strHubLat = Trim(Desc.Latitude)
            HubLat = DMSToRad(strHubLat)
            strHubLong = Trim(Desc.Longitude)
            HubLong = DMSToRad(strHubLong)

            For j = 2 To RecCount
                FileGet(CurRecNum, Desc, j)
                SSNum = CShort(Val(Desc.SSNum))
                If SSNum <> HubSSNum And Desc.HSource = "A" Then
                    strHubLat = Trim(Desc.Latitude)
                    Lat = DMSToRad(strHubLat)
                    strHubLong = Trim(Desc.Longitude)
                    Lng = DMSToRad(strHubLong)
                    ' When Hemi2 is "E" the longitudes are passed as stored; otherwise both are
                    ' negated before GeoInv2.
                    If Desc.Hemi2 = "E" Then
                        GeoInv2(HubLat, HubLong, Lat, Lng, Az12, Az21, Distance, ErrMsg)
                    Else
                        GeoInv2(HubLat, -HubLong, Lat, -Lng, Az12, Az21, Distance, ErrMsg)
                    End If
                    ' The forward azimuth from the hub is formatted once here and reused in the
                    ' output line.
                    RadToDMS(Az12, strAz12, 4, 1, True, True)
                    If Distance > 1 And Distance < 10000 Then
                        ' Category precedence is " AZ " in the designation (Z), then " RM " (R),
                        ' then SurfCat "L", else N.
                        If InStr(1, Desc.Designation, " AZ ") > 0 Then
                            strSurfCat = "Z"
                        ElseIf InStr(1, Desc.Designation, " RM ") > 0 Then
                            strSurfCat = "R"
                        ElseIf Desc.SurfCat = "L" Then
                            strSurfCat = "L"
                        Else
                            strSurfCat = "N"
                        End If
                        ' Stations between 1 and 2000 are always kept; "L" stations are kept out
                        ' to 10000.
                        If Distance < 2000 Or strSurfCat = "L" Then
                            k += 1
                            ReDim Preserve arrBoxScr(k)
                            ' Distance 850.25 gives "850.250MT"; 1234.5678 is divided by 1000 and
                            ' gives "1.235KM".
                            If Distance < 1000 Then
                                arrBoxScr(k) = Desc.Pid & strSurfCat & Fmt(Distance, "###0.000") & "MT"
                            Else
                                arrBoxScr(k) = Desc.Pid & strSurfCat & Fmt(Distance / 1000, "###0.000") & "KM"
                            End If
                            arrBoxScr(k) = arrBoxScr(k) & strAz12 & Left$(Desc.Designation, 30)
                        End If
                    End If
                End If
            Next j

            FileClose(CurRecNum)
            ReadRecord(DesFile, intError, HubSSNum)
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Derives the map azimuth by subtracting the UTM angle theta from the geodetic azimuth and
    ''' wrapping into 0..2π. With a geodetic azimuth of 0.1 and theta of 0.3 the difference is -0.2,
    ''' and adding 2π gives about 6.083. It then writes two lines to PFileNum: the point, zone, AzMk
    ''' text and azimuth, then the point ID alone.
    ''' </summary>
    Sub PrintUTMAz(ByRef PointID As String, ByRef UTMZone As String, ByRef UTMThetaRad As Double, ByRef GeoAzRad As Double, ByRef AzMk As String, ByRef PFileNum As Short)
        Dim MapAzD_MS As String
        Dim MapAzRad As Double

        MapAzD_MS = ""

        MapAzRad = GeoAzRad - UTMThetaRad
        ' Each wrap shifts by one full turn, which is enough when both inputs already lie within
        ' one turn.
        If MapAzRad < 0 Then MapAzRad += Math.PI * 2
        If MapAzRad >= Math.PI * 2 Then MapAzRad -= Math.PI * 2
        RadToDMS(MapAzRad, MapAzD_MS, 2, 1, True, False)
        Print(PFileNum, " " & PointID & ":UTM  " & UTMZone, TAB(22), "-")
        Print(PFileNum, TAB(25), Fmt3(AzMk, 40))
        PrintLine(PFileNum, TAB(66), MapAzD_MS)
        PrintLine(PFileNum, " " & PointID)

    End Sub


End Module
