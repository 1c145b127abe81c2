' Converts a pipe-delimited hand-held position file into a fixed-width DSC file, checking each
' record against IDB data fetched for all of its PIDs. FTA reads the HH file into Data,
' GetIDBDataForAllJson fills IDBData, and that data is saved beside the HH file before anything
' else is written. A first pass over Data finds the latitude/longitude bounding box for the DSC
' header. A second pass validates each record, compares it with its IDB row and writes one DSC
' group per kept record. The HH file is then rewritten from the edited Data, and a ".dis" list of
' IDB and HH positions is saved.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Module modWriteDesc

    ''' <summary>
    ''' Validation messages are appended to strErrors, never cleared here; ErrMsg is set by the
    ''' helpers, and a non-empty value after the read, the IDB fetch or the IDB file write ends the
    ''' method before the DSC file is opened. intTimeOut is passed on to the IDB fetch and to
    ''' Nadcon2783.
    ''' </summary>
    Public Sub ConvertHHToDsc(ByRef HHFile As String, ByRef DSCFile As String, ByRef strErrors As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim SplitData() As String
        Dim Data() As String
        Dim IDBData() As String
        Dim GData() As String
        Dim rec As Short
        Dim i As Short
        Dim seq As Short
        Dim intFile As Short
        Dim Skip As Boolean
        Dim DidRemove As Boolean
        Dim AGC As String = ""
        Dim Agency As String = ""
        Dim Org As String = ""
        Dim GrpHdr As String = ""
        Dim PID As String = ""
        Dim desig As String = ""
        Dim LAT As String = ""
        Dim lon As String = ""
        Dim typ As String = ""
        Dim OrgCode As String = ""
        Dim Cop As String = ""
        Dim CollectionDate As String = ""
        Dim Condition As String = ""
        Dim DateYear As String = ""
        Dim SLAT As String = ""
        Dim SLon As String = ""
        Dim LatLonStr As String = ""
        Dim Output As String = ""
        Dim L2 As Double
        Dim G2 As Double
        Dim L3 As Double
        Dim G3 As Double
        Dim xLat1 As Double
        Dim xLon1 As Double
        Dim Latmin As Double
        Dim Latmax As Double
        Dim LatMaxTemp As Double
        Dim Lonmin As Double
        Dim Lonmax As Double
        Dim LonMaxTemp As Double
        Dim strFileType As String = ""
        Dim IDBHHType As String = ""
        Dim PIDListFile As String = ""
        ' Header row of the ".dis" list; one row is added at the PIDListData line below for each
        ' record that found a matching IDB row.
        Dim PIDListData As String = "PID       IDB Latitude  IDB Longitude  HH Latitude    HH Longitude" & vbNewLine
        Dim IDBFile As String = ""
        Dim HHLat As String = ""
        Dim HHLon As String = ""

        ' Gives each array a valid bound so the UBound checks below work before the arrays are
        ' first filled.
        ReDim SplitData(1)
        ReDim Data(0)
        ReDim IDBData(0)
        ReDim GData(0)

        'Read the hand held file into Data
        FTA(HHFile, Data, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then
            Exit Sub
        End If

        'Populate DSC from the IDB

        GetIDBDataForAllJson(Data, IDBData, intTimeOut, ErrMsg, False)
        If ErrMsg <> "" Then
            Exit Sub
        End If

        'Since this project launched Write Description and this is unique to that project,
        'we are not using the common function of IDMParms.GetIDBFileName(gblIDBDir, HHFile)
        IDBFile = Path.ChangeExtension(HHFile, Nothing) & "-idb.txt"

        'Since this project launched Write Description and this is unique to that project,
        'we are not using the common function of IDMParms.GetPIDListFileName(gblIDBDir, HHFile)
        PIDListFile = Path.ChangeExtension(HHFile, ".dis")

        'Write the idbdata to the idb file for DSC
        ATF(IDBFile, IDBData, strFileType, ErrMsg, 0)
        If ErrMsg <> "" Then Exit Sub

        ' The progress bar is set up only when Data has more than two elements; the second loop
        ' sets its value to rec + 1 for each record.
        If UBound(Data) > 1 Then
            frmMain.PB.Maximum = UBound(Data) + 1
            frmMain.PB.Value = 0
            frmMain.PB.Visible = True
            frmMain.sbStatusBar.Items(0).Text = "Checking NGS IDB"
            frmMain.Refresh()
        End If

        ' Minima start above any possible value and maxima at zero so the first parsed record
        ' replaces them. Only magnitudes are compared because the hemisphere letter is stripped
        ' first, and SLAT/SLon keep the letters of the last parsed record for the whole header.
        Latmin = 90
        Latmax = 0
        Lonmin = 360
        Lonmax = 0
        For rec = LBound(Data) To UBound(Data)
            If InStr(Data(rec), "|") > 0 Then
                SplitData = Split(Data(rec), "|")
                ' Only a field count of five or more is required here, so records later rejected
                ' by validation still widen the box.
                If UBound(SplitData) > 3 Then
                    SLAT = Left(SplitData(2), 1)
                    LAT = Mid$(SplitData(2), 2)
                    L2 = DMSToDeg(LAT)
                    If L2 < Latmin Then Latmin = L2
                    If L2 > Latmax Then Latmax = L2
                    SLon = Left(SplitData(3), 1)
                    lon = Mid$(SplitData(3), 2)
                    G2 = DMSToDeg(lon)
                    If G2 < Lonmin Then Lonmin = G2
                    If G2 > Lonmax Then Lonmax = G2
                End If
            End If
        Next rec
        ' Now we have set the largest lat and lon, get the combined decimals 
        Latmax = Latmax * 3600 'convert this to seconds
        ' Worked example: 32.914617 degrees times 3600 is 118492.62 seconds; Int gives 118492,
        ' adding 1 gives 118493, so the maximum is rounded up to the next whole second and the box
        ' still encloses every point. An exact whole second is also raised by one.
        Latmax = Int(Latmax) 'take the integer part
        Latmax = Latmax + 1  'add 1; this accounts for any decimal value
        Latmax = Latmax / 3600 'convert back to degrees
        LatMaxTemp = DegToRad(Latmax) 'Keep the degrees, so convert to radians
        RadToDMS(LatMaxTemp, LAT, 4, 0, False, False)
        ' Val reads the leading number from the RadToDMS text and the format forces six
        ' zero-padded digits for latitude; longitude uses seven digits.
        LAT = Val(LAT).ToString("000000")
        ' LatLonStr holds, in order, max latitude, min latitude, max longitude and min longitude,
        ' each led by its hemisphere letter and followed by six spaces.
        LatLonStr = SLAT & LAT & Space(6)

        ' Same thing for the min, but without adding 1
        Latmin = Latmin * 3600
        ' The minimum is floored to a whole second with no extra second, so the box edge is never
        ' above the smallest point.
        Latmin = Int(Latmin)
        Latmin = Latmin / 3600
        LatMaxTemp = DegToRad(Latmin)
        RadToDMS(LatMaxTemp, LAT, 4, 0, False, False)
        LAT = Val(LAT).ToString("000000")
        LatLonStr = LatLonStr & SLAT & LAT & Space(6)

        Lonmax = Lonmax * 3600
        Lonmax = Int(Lonmax)
        Lonmax = Lonmax + 1
        Lonmax = Lonmax / 3600
        LonMaxTemp = DegToRad(Lonmax)
        RadToDMS(LonMaxTemp, lon, 4, 0, False, True)
        lon = Val(lon).ToString("0000000")
        LatLonStr = LatLonStr & SLon & lon & Space(6)

        Lonmin = Lonmin * 3600
        Lonmin = Int(Lonmin)
        Lonmin = Lonmin / 3600
        LonMaxTemp = DegToRad(Lonmin)
        RadToDMS(LonMaxTemp, lon, 4, 0, False, True)
        lon = Val(lon).ToString("0000000")
        LatLonStr = LatLonStr & SLon & lon & Space(6)

        intFile = CShort(FreeFile())
        FileOpen(intFile, DSCFile, OpenMode.Binary)
        ' Finally closes the DSC file even if an exception escapes; such an exception still skips
        ' the HH rewrite and the ".dis" write after the block.
        Try

        '  Write the header
        Output = "DN02.01.02" & "HANDHELD" + Fmt(My.Application.Info.Version.Major, "00") + "." + Fmt(My.Application.Info.Version.Minor, "00") + "." + Fmt(gblRevision, "00") + Today.ToString("yyyyMMdd")
        FilePut(intFile, Output)

        '  Write TX1 group ..
        Output = Fmt3("GPS1909", 11) & Space(6) & "ANGS   NATIONAL GEODETIC SURVEY" & Space(56) & LatLonStr & "A" & Fmt3("HAND HELD GPS POSITIONS", 280) & "B" & Space(770) & vbLf
        FilePut(intFile, Output)

        For rec = LBound(Data) To UBound(Data)
            frmMain.PB.Value = rec + 1
            ' Blank lines are skipped without an error message and stay in Data until the blank
            ' removal at the end.
            If Trim(Data(rec)) = "" Then
                Skip = True
                SplitData = Nothing
            ElseIf InStr(Data(rec), "|") > 0 Then
                ' Uppercasing is stored back into Data, so the rewritten HH file is upper case and
                ' lowercase input still matches "HH1", "N", "W" and the condition codes.
                Data(rec) = UCase(Data(rec))
                SplitData = Split(Data(rec), "|")
                PID = ""
                desig = ""
                LAT = ""
                lon = ""
                typ = ""
                IDBHHType = ""
                ' Optional fields default to spaces of their DSC width; those exact blank values
                ' are what the date, condition and agency checks below test for.
                OrgCode = Space(6)
                CollectionDate = Space(8)
                Cop = Space(3)
                Condition = Space(1)
                Skip = False
                ReDim GData(0)

                ' UBound is the field count minus one, so five to nine fields are accepted and
                ' each extra field fills one more optional value. Example:
                ' "AB1234|NAME|N325452.624|W0884309.085|HH1" splits to UBound 4. Zero cannot occur
                ' because the line contains a pipe.
                Select Case UBound(SplitData)
                    'Tier checking on SplitData
                    Case 1 To 3
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Not a valid HH record <<" & vbNewLine
                        Skip = True
                    Case 4
                        'This is correct. Set the variables
                        PID = SplitData(0)
                        desig = SplitData(1)
                        LAT = SplitData(2)
                        lon = SplitData(3)
                        typ = SplitData(4)
                    Case 5
                        'This is correct. Set the variables
                        PID = SplitData(0)
                        desig = SplitData(1)
                        LAT = SplitData(2)
                        lon = SplitData(3)
                        typ = SplitData(4)
                        OrgCode = SplitData(5)
                    Case 6
                        'This is correct. Set the variables
                        PID = SplitData(0)
                        desig = SplitData(1)
                        LAT = SplitData(2)
                        lon = SplitData(3)
                        typ = SplitData(4)
                        OrgCode = SplitData(5)
                        CollectionDate = SplitData(6)
                    Case 7
                        'This is correct. Set the variables
                        PID = SplitData(0)
                        desig = SplitData(1)
                        LAT = SplitData(2)
                        lon = SplitData(3)
                        typ = SplitData(4)
                        OrgCode = SplitData(5)
                        CollectionDate = SplitData(6)
                        Cop = SplitData(7)
                    Case 8
                        'This is correct. Set the variables
                        PID = SplitData(0)
                        desig = SplitData(1)
                        LAT = SplitData(2)
                        lon = SplitData(3)
                        typ = SplitData(4)
                        OrgCode = SplitData(5)
                        CollectionDate = SplitData(6)
                        Cop = SplitData(7)
                        Condition = SplitData(8)
                        Skip = False
                    Case Else
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Not a valid HH record <<" & vbNewLine
                        Skip = True
                End Select

                If Not Skip Then
                    If Not isValidPID(PID) Then
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Not a valid PID <<" & vbNewLine
                        Skip = True
                    End If
                End If

                ' Checks from here on run whether or not Skip is already set, so one record can
                ' add several lines to strErrors; a record with a bad field count also reports
                ' latitude, longitude and type errors because those stay empty.
                If Not IsValidDMS(Mid(LAT, 2), 90) Then
                    strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid latitude <<" & vbNewLine
                    Skip = True
                ElseIf InStr(1, LAT, ".") <> 8 Then
                    strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid latitude <<" & vbNewLine
                    Skip = True
                End If
                If Left(LAT, 1) <> "N" And Left(LAT, 1) <> "S" Then
                    strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid latitude <<" & vbNewLine
                    Skip = True
                End If

                If Not IsValidDMS(Mid(lon, 2), 360) Then
                    strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid longitude <<" & vbNewLine
                    Skip = True
                ElseIf InStr(1, lon, ".") <> 9 Then
                    strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid longitude <<" & vbNewLine
                    Skip = True
                End If

                If Left(lon, 1) <> "E" And Left(lon, 1) <> "W" Then
                    strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid longitude <<" & vbNewLine
                    Skip = True
                End If

                If typ <> "HH1" And typ <> "HH2" Then
                    strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid hand held type <<" & vbNewLine
                    Skip = True
                End If

                ' Called even when no agency field was given, with the six-space default.
                If Not ChkOrganCode(OrgCode) Then
                    strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid agency code <<" & vbNewLine
                    Skip = True
                End If

                ' The date is validated only when the record supplied one.
                If CollectionDate <> Space(8) Then
                    If Not isValidDate(CollectionDate) Then
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid date <<" & vbNewLine
                        Skip = True
                    End If
                End If

                ' A given COP must start with two letters; its third character may be a letter or
                ' a space.
                If Trim(Cop) <> "" Then
                    If Left(Cop, 1) = " " Then
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid COP <<" & vbNewLine
                        Skip = True
                    ElseIf Not IsAlpha(Left(Cop, 1)) Or Not IsAlpha(Mid(Cop, 2, 1)) Then
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid COP <<" & vbNewLine
                        Skip = True
                    ElseIf Mid(Cop, 3, 1) <> " " And Not IsAlpha(Mid(Cop, 3, 1)) Then
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid COP <<" & vbNewLine
                        Skip = True
                    End If
                End If
                ' The condition must be exactly one of these characters; a longer value fails.
                Select Case Condition
                    Case "G", "N", "O", "P", " "
                        'Condition codes are valid
                    Case Else
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Invalid condition code <<" & vbNewLine
                        Skip = True
                End Select
                If Not Skip Then
                    ' Linear search for the IDB row whose fifth field is the PID; after the loop
                    ' GData holds either the match or the split of the last row, which the next
                    ' test tells apart.
                    For i = LBound(IDBData) To UBound(IDBData)
                        GData = Split(IDBData(i), "|")
                        If UBound(GData) > 3 Then
                            If GData(4) = PID Then Exit For
                        End If
                    Next i
                    ' Without an IDB row the record is blanked in Data, so the final blank removal
                    ' drops it from the rewritten HH file.
                    If UBound(GData) < 4 OrElse GData(4) <> PID Then
                        strErrors = strErrors & Fmt3(Data(rec), 60) & ">>No data returned from IDB for this pid<<" & vbNewLine
                        Data(rec) = ""
                        blnErrFormActive = True
                        Skip = True
                        ReDim GData(0)
                    End If
                    If Not Skip Then

                    ' A designation mismatch rejects the record, but the position comparison and
                    ' the ".dis" row still follow.
                    If desig <> Trim(GData(2)) Then
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> IDB designation - " & Trim(GData(2)) & " <<" & vbNewLine
                        Skip = True
                    End If
                    'Create values for comparing IDB and HH data if desired
                    L3 = DMSToDeg(Mid(LAT, 2)) * 3600
                    G3 = DMSToDeg(Mid(lon, 2)) * 3600

                    '2783 is the NGS designator for a BM and MM position. DSC defines these as NAD83 (2007)
                    'Overlay the NAD83(1986) coordinates with the NAD83(2007) coordinates (only for 2783 positions)
                    'which will be extracted as  e.g. GData(31) = "O+32 54 52.6240" and GData(32) = "O-88 43 09.0854"
                    HHLat = Trim(Mid$(GData(31), 2))
                    HHLon = Trim(Mid$(GData(32), 2))

                    'Now convert to seconds and compare
                    xLat1 = DMSToDeg(HHLat) * 3600
                    xLon1 = DMSToDeg(HHLon) * 3600

                    ' Maps the IDB type code to the input type names: W to HH2, X to HH1. "S" can
                    ' never equal typ, which by now is HH1 or HH2.
                    If GData(35) = "W" Then
                        IDBHHType = "HH2"
                    ElseIf GData(35) = "X" Then
                        IDBHHType = "HH1"
                    ElseIf GData(35) = "S" Then
                        IDBHHType = "S"
                    End If

                    ' When the 2007 latitude gives zero and a 1986 latitude exists, Nadcon2783
                    ' replaces HHLat and HHLon, and the seconds are recomputed from them.
                    If xLat1 = 0 And GData(29) <> "" Then
                        'Try using the 1986 positions which are NADCON'ed to 1983
                        Nadcon2783(Trim(Mid$(GData(29), 2)), Trim(Mid$(GData(30), 2)), HHLat, HHLon, GData(7), intTimeOut, ErrMsg)
                        xLat1 = DMSToDeg(HHLat) * 3600
                        xLon1 = DMSToDeg(HHLon) * 3600
                    End If

                    ' The IDB columns always get "N" and "W" prefixes; the HH columns show the
                    ' input values with their own letters.
                    PIDListData += (PID & "    " & Fmt3(("N" + HHLat), 12) & "  " & Fmt3(("W" + HHLon), 13) & "  " & Fmt3(LAT, 13) & "  " & Fmt3(lon, 14) & vbNewLine)

                    ' Only a warning: Skip is not set, so the record is still written. Example:
                    ' 118492.62 against 118480.00 differs by 12.62 seconds and is reported.
                    If Math.Abs(L3 - xLat1) > 10 Then
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> More than 10 sec from IDB Latitude -" & " " & HHLat & " <<" & vbNewLine
                    End If

                    If Math.Abs(G3 - xLon1) > 10 Then
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> More than 10 sec from IDB Longitude -" & " " & HHLon & " <<" & vbNewLine
                    End If
                    End If

                End If

                ' IDBHHType is reset for every record and set only after an IDB match, so this
                ' removal applies only to matched records of the same type lying within 0.01 arc
                ' second in both coordinates.
                If typ = IDBHHType Then
                    If (Math.Abs(L3 - xLat1) < 0.01) And (Math.Abs(G3 - xLon1) < 0.01) Then
                        strErrors = strErrors & Fmt3(Data(rec), 60) & " >> Position same as IDB - Removed <<" & vbNewLine
                        Data(rec) = ""
                        Skip = True
                    End If
                End If

                ' GData is reset to one element for every record and after a failed lookup, so
                ' this test applies only to matched rows. Code "A" always removes the record; "O"
                ' removes it only when the IDB type is X and the input is HH2.
                If UBound(GData) > 34 Then
                    Select Case GData(33)
                        Case "A"
                            strErrors = strErrors & Fmt3(Data(rec), 60) & " >> IDB has a better position - Removed <<" & vbNewLine
                            Data(rec) = ""
                            Skip = True
                        Case "O"
                            If GData(35) = "X" And typ = "HH2" Then
                                strErrors = strErrors & Fmt3(Data(rec), 60) & " >> IDB has a better position - Removed <<" & vbNewLine
                                Data(rec) = ""
                                Skip = True
                            End If
                        Case "S", "", vbNullChar
                        Case Else

                    End Select
                End If

            Else
                ' Lines without a pipe are not added to strErrors; the message replaces the line
                ' text in Data and so goes into the rewritten HH file.
                Data(rec) = Fmt3(Data(rec), 60) & " >> Not a valid HH record <<"
                Skip = True
            End If

            If Not Skip Then
                ' seq counts only written groups, starting from zero so the first is 0001; past
                ' 9999 the format yields five digits and widens the fixed-width lines.
                seq = CShort(seq + 1)
                ' An agency code looks up its group header and agency text; without one the agency
                ' field is 80 blanks and the group header is empty.
                If OrgCode <> Space(6) Then
                    AGC = ""
                    GetAgcyGrpCode(OrgCode, GrpHdr, AGC)
                Else
                    AGC = Space(80)
                    GrpHdr = ""
                End If
                ' Each kept record writes, in order: the "@" line with sequence, PID, condition
                ' and designation, 413 blanks, the agency line, the "L" position line, a NUL, then
                ' "T", a NUL and a line feed.
                Output = "@" & seq.ToString("0000") & Fmt3(PID, 6) & Fmt3(Condition, 1) & Fmt3(desig, 50)
                FilePut(intFile, Output)

                Output = Space(413)
                FilePut(intFile, Output)

                Output = Fmt3(GrpHdr, 1) & Fmt3(OrgCode, 6) & Fmt3(AGC, 80) & Fmt3(Cop, 3) & Fmt3(CollectionDate, 8) & Space(5) & "NNN" & seq.ToString("0000")
                FilePut(intFile, Output)

                Output = "L" & Fmt3(LAT, 13) & Fmt3(lon, 14) & "O83" & Space(12) & "4"
                ' The trailing code mirrors the IDB mapping above: X for HH1, W for HH2.
                If typ = "HH1" Then Output += "X" Else Output += "W"
                FilePut(intFile, Output)
                FilePut(intFile, ChrW(0))

                FilePut(intFile, "T")
                FilePut(intFile, ChrW(0))
                FilePut(intFile, vbLf)
            End If
        Next rec
        Finally
            FileClose(intFile)
        End Try

        'Remove duplicate entries and blank entries before writing to the original HH file
        DidRemove = RemDupsAndBlanksInArray(Data, True, False)

        'Rewrite the HHFilename with the regenerated Data
        ATF(HHFile, Data, "DOS", ErrMsg, 0)

        'Write the PIDListData to the pid list file
        STF(PIDListFile, PIDListData, ErrMsg)
    End Sub

End Module
