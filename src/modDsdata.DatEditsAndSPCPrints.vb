' Edits a DSDATA .dat file and writes state plane coordinate lines to an already open print file.
' DeletePid finds a PID's byte range through the shared arrDsDataIndex array and blanks it in
' place. CompressDsdataFile later removes such blank lines by copying to a temp file that then
' replaces the original. CondenseDatFile filters an in-memory line array by the marker in column 8
' before passing it to RemDupsAndBlanksInArray. The private Print routines take radians, choose a
' projection from the zone parameters and write fixed columns. Failures come back to the caller
' through ErrMsg.
Option Strict Off
Option Explicit On

Partial Module modDsdata

    ''' <summary>
    ''' Overwrites the record's bytes with spaces instead of removing them, so the file length and
    ''' the offsets stored in the index stay valid; the resulting all-space line is dropped by
    ''' CompressDsdataFile.
    ''' </summary>
    Public Sub DeletePid(ByRef DatFile As String, ByRef strPID As String, ByRef ErrMsg As String)
        'Deletes the selected PID from the DSDATA file
        Dim JoinedStr As String = ""
        Dim Pos As Integer = Nothing
        Dim BegPos As Integer = Nothing
        Dim TextLength As Integer = Nothing
        Dim Blanks As String = ""

        On Error GoTo ErrHandler

        ErrMsg = ""

        JoinedStr = ""
        ' Joined with single spaces so that record positions in JoinedStr can be computed from the
        ' record lengths in the loop below.
        JoinedStr = Join(arrDsDataIndex, " ")

        Pos = 0
        Dim RecStart As Integer = 1
        ' RecStart is the 1-based position of each record in JoinedStr, advancing by the record
        ' length plus one for the separator; records of 340 characters start at 1, 342, 683.
        ' Matching is by prefix only, so the first record beginning with strPID wins.
        For Each IndexRec As String In arrDsDataIndex
            If Left(IndexRec, Len(strPID)) = strPID Then
                Pos = RecStart
                Exit For
            End If
            RecStart = RecStart + Len(IndexRec) + 1
        Next

        ErrMsg = "Unable to open .dat file for writing."
        If Pos > 0 Then
            ' Offsets are fixed distances from the start of the index record that begins with
            ' strPID in the space-joined index. Binary file positions
            ' are 1-based, hence 0 becomes 1.
            BegPos = Val(Mid(JoinedStr, Pos + 134, 9))
            If BegPos = 0 Then BegPos = 1
            ' TextLength is the offset stored at Pos+322 minus the start offset. With a start of
            ' 1000 and 1250 stored there, 248 spaces plus CR LF make up the 250 bytes written over
            ' the record.
            TextLength = Val(Mid(JoinedStr, Pos + 322, 9)) - BegPos

            ' Records of two bytes or fewer are left as they are, but ErrMsg is still cleared.
            If TextLength > 2 Then
                Blanks = Space(TextLength - 2) & vbCrLf
                Dim fn As Short = CShort(FreeFile())

                FileOpen(fn, DatFile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
                FilePut(fn, Blanks, BegPos)
                FileClose(fn)
            End If

            ErrMsg = ""
        Else
            ErrMsg = "PID not found!"
        End If

        Exit Sub

ErrHandler:
        ErrMsg = Err.Description
        ' FileClose with no argument closes every file opened with FileOpen, so an error after
        ' opening leaves no handle open.
        FileClose()
    End Sub

    ''' <summary>
    ''' PrintLine adds a line terminator after strData. On failure ErrMsg keeps its preset text for
    ''' the caller, because it is cleared only after a successful close.
    ''' </summary>
    Public Sub AddDsData(ByRef DatFile As String, ByRef strData As String, ByRef ErrMsg As String)
        'Appends a single string to the end of the DSDATA file
        ErrMsg = "Unable to open .dat file for writing."
        '*******************************************************

        On Error GoTo ErrHandler
        '*******************************************************
        Dim fn As Short = CShort(FreeFile())
        FileOpen(fn, DatFile, OpenMode.Append, OpenAccess.Default, OpenShare.Default)
        PrintLine(fn, strData)
        FileClose(fn)
        '*******************************************************
        ErrMsg = ""
        Exit Sub

ErrHandler:
        FileClose()
        MsgBox(ErrMsg & vbCrLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Non-blank lines are copied to Temp.dat in the app data folder, then the original is deleted
    ''' and the copy renamed to its name.
    ''' </summary>
    Public Sub CompressDsdataFile(ByRef DatFile As String, ByRef ErrMsg As String)
        'Removes blank lines and trailing spaces from the DSDATA file
        Dim NumLines As Integer
        Dim InFn As Short = Nothing
        Dim OutFn As Short
        Dim oneLine As String = ""

        On Error GoTo ErrHandler

        ErrMsg = "Unable to open .dat file for reading."
        InFn = CShort(FreeFile())
        FileOpen(InFn, DatFile, OpenMode.Input, OpenAccess.Default, OpenShare.Default)

        OutFn = CShort(FreeFile())
        ErrMsg = "Unable to open a file in the product directory for writing."
        FileOpen(OutFn, gblAppDataFolder & "Temp.dat", OpenMode.Output, OpenAccess.Default, OpenShare.Default)

        ' The bar gets one step per 8000 bytes, but the loop steps once per 100 lines, so the
        ' value is capped at Maximum. An 80,000-byte file gives Maximum 10, and files of 8000
        ' bytes or less keep the bar hidden.
        If LOF(InFn) > 8000 Then
            With frmMain
                .PB.Maximum = CInt(LOF(InFn) \ 8000)
                .PB.Value = 0
                .PB.Visible = True
            End With
        End If

        Do While Not EOF(InFn)
            oneLine = LineInput(InFn)
            NumLines = NumLines + 1
            If NumLines Mod 100 = 0 Then
                'update progressbar every 100 lines read
                'On Error resume next so as not to leave on error screen after first error
                On Error Resume Next
                If frmMain.PB.Value < frmMain.PB.Maximum Then
                    frmMain.PB.Value += 1
                End If
                On Error GoTo ErrHandler
            End If

            ' Strips any line-break characters left in the text so each kept line is written as
            ' exactly one output line.
            oneLine = Replace(oneLine, vbCrLf, "")
            oneLine = Replace(oneLine, vbLf, "")

            ' Lines of only spaces, such as those blanked by DeletePid, are dropped; kept lines
            ' lose trailing spaces only.
            If Trim(oneLine) <> "" Then PrintLine(OutFn, RTrim(oneLine))
        Loop

        FileClose(InFn)   '* Close the input file. *
        FileClose(OutFn)  '* Close the output file. *
        frmMain.PB.Visible = False

        ErrMsg = "Unable to write to .dat file."
        ' The original must be deleted before Rename, which cannot replace an existing file.
        Kill(DatFile)
        Rename(gblAppDataFolder & "temp.dat", DatFile)

        ErrMsg = ""

        Exit Sub

ErrHandler:
        FileClose()
        frmMain.PB.Visible = False
        frmMain.ToolStripStatusLabel1.Text = ""
        MsgBox(ErrMsg & vbCrLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Column 8 of each line marks its type. Lines to drop are set to "" in place, and the whole
    ''' array is then passed to RemDupsAndBlanksInArray. A Nothing array returns at once, leaving
    ''' ErrMsg as the caller set it.
    ''' </summary>
    Public Sub CondenseDatFile(ByRef arrDatFile() As String, ByRef ErrMsg As String)
        'Condenses lines of dsdata to helmert output size and records size

        If arrDatFile Is Nothing Then
            Exit Sub
        Else
            ErrMsg = ""
        End If

        Dim s As Integer = Nothing

        Dim LB As Integer = LBound(arrDatFile)
        Dim UB As Integer = UBound(arrDatFile)

        For s = LB To UB
            Dim firstChar As String = Mid(arrDatFile(s), 8, 1) 'check first character of the text

            Select Case firstChar
                Case " " 'check blank
                    Dim FirstBlocks As String = Mid(arrDatFile(s), 8, 7)
                    ' Lines with a blank in column 8 survive only when columns 8 to 14 read "
                    ' ******", "  DESIG" or "  STATE".
                    If FirstBlocks <> " ******" AndAlso FirstBlocks <> "  DESIG" AndAlso FirstBlocks <> "  STATE" Then
                        arrDatFile(s) = ""
                    End If
                Case "*" 'check *
                    If Not (Mid(arrDatFile(s), 8, 6) = "* NAD ") Then arrDatFile(s) = ""

                Case "."
                    ' "." lines are kept only when "Photographs" starts in column 9, and are then
                    ' upper-cased.
                    If Mid(arrDatFile(s), 9, 11) = "Photographs" Then
                        arrDatFile(s) = UCase(arrDatFile(s))
                    Else
                        arrDatFile(s) = ""
                    End If

                Case "_" 'check underscore
                    If Mid(arrDatFile(s), 8, 6) = "_U.S. " Then
                        arrDatFile(s) = ""
                    ElseIf Mid(arrDatFile(s), 8, 6) = "_ROD/P" Then
                        arrDatFile(s) = ""
                    ElseIf Mid(arrDatFile(s), 8, 6) = "_SLEEV" Then
                        arrDatFile(s) = ""
                    ElseIf Mid(arrDatFile(s), 8, 58) = "_SATELLITE: THE SITE LOCATION WAS REPORTED AS SUITABLE FOR" Then
                        arrDatFile(s) = RTrim(arrDatFile(s)) & " GPS OBS."
                    ElseIf Mid(arrDatFile(s), 8, 62) = "_SATELLITE: THE SITE LOCATION WAS REPORTED AS NOT SUITABLE FOR" Then
                        arrDatFile(s) = RTrim(arrDatFile(s)) & " GPS OBS."
                    End If

                Case "+" 'delete plus
                    arrDatFile(s) = ""

                Case "'" 'dsdata record begin
                    ' The comparison uses the previous entry as already processed. Of three
                    ' identical lines, the second is blanked, and the third is then compared with
                    ' "" and kept.
                    If s > LB AndAlso arrDatFile(s) = arrDatFile(s - 1) Then
                        arrDatFile(s) = ""
                    ElseIf RTrim(Mid(arrDatFile(s), 9, 28)) = "RECOVERED IN GOOD CONDITION." Then
                        arrDatFile(s) = ""
                    ElseIf RTrim(Mid(arrDatFile(s), 9, 23)) = "RECOVERED AS DESCRIBED." Then
                        arrDatFile(s) = ""
                    End If

                ' Record-end lines are kept unchanged.
                Case "|"  'dsdata record end

                ' Any other marker is dropped, including lines shorter than 8 characters, where
                ' Mid returns "".
                Case Else
                    arrDatFile(s) = ""

            End Select
            'Show we are doing something
            frmMain.PB.Value = s 'Increment progress bar
        Next

        ' A False result leaves the blanked entries in place and reports the failure through
        ' ErrMsg.
        If RemDupsAndBlanksInArray(arrDatFile, False, False) = False Then
            ErrMsg = "Unable to remove blanks from file!"
            Exit Sub
        End If


    End Sub


    ''' <summary>
    ''' Prefixing jStr with "| " lets the first record match. A later record matches only where the
    ''' record before it ends in "|", since Join supplies the space.
    ''' </summary>
    Public Sub GetHVOrder(ByRef strPID As String, ByRef HO As String, ByRef Vo As String,
                ByRef ErrMsg As String)
        'Find and return the horizontal and vertical order of a PID from dsdata
        Dim jStr As String = ""
        Dim Pos As Integer = Nothing

        ' A single space in each is returned when the PID is missing or an error occurs.
        HO = " "
        Vo = " "

        On Error GoTo ErrHandler

        jStr = Join(arrDsDataIndex, " ")
        Pos = InStr(1, "| " & jStr, "| " & strPID, CompareMethod.Binary)

        ' The two added characters make Pos the PID's own position in jStr. A match on the first
        ' record gives Pos 1, so HO is character 8 and Vo character 10.
        If Pos > 0 Then
            HO = Mid(jStr, Pos + 7, 1)
            Vo = Mid(jStr, Pos + 9, 1)
            ErrMsg = ""
        Else
            ErrMsg = "Pid Not Found!"
        End If

        Exit Sub

ErrHandler:
        ErrMsg = Err.Description
    End Sub

    ''' <summary>
    ''' Computes grid coordinates, convergence (AzimN) and scale factor for one point and writes
    ''' them in fixed columns. KSPC is passed back to the caller. The projection is chosen by two
    ''' characters at position 225 of ZonePar; with any other code CarMU stays 0 and nothing is
    ''' printed.
    ''' </summary>
    Private Sub PrintSPC(ByRef PointID As String, ByRef ZoneTx As String, ByRef PhiRad As Double, ByRef LamRad As Double, ByRef FileNum As Short, ByRef KSPC As Double)

        Dim CarMV As Double
        Dim CarMU As Double
        Dim AzimN As Double
        Dim UnitCon As Double
        Dim UnitTx As String = ""
        Dim DmsGam As String = ""
        Dim ZoneIn As String = ""
        Dim ZonePar As String = ""

        'Stores the SPC values (CarMU, CarMV and AzimN) of a single point in the printr ready format.
        'Calls GetZonePar, GPPCLC, GPPCTM, GPPCOM, RadToDMS

        GetZonePar(ZoneTx, ZoneIn, ZonePar)

        Select Case Mid(ZonePar, 225, 2)
            Case "LC"
                GPPCLC(ZonePar, PhiRad, LamRad, CarMU, CarMV, AzimN, KSPC)
            Case "TM"
                GPPCTM(ZonePar, PhiRad, LamRad, CarMU, CarMV, AzimN, KSPC)
            Case "OM"
                GPPCOM(ZonePar, PhiRad, LamRad, CarMU, CarMV, AzimN, KSPC)
        End Select

        UnitTx = Mid(ZonePar, 221, 3)

        ' Converts meters to feet: 1000 m gives 3,280.840 international feet or 3,280.833 US
        ' survey feet.
        If UnitTx = "iFT" Then
            UnitCon = 3.280839895013124 'iFT
        Else
            'US survey feet
            UnitCon = 3.2808333333333333 'sFT
        End If

        RadToDMS(AzimN, DmsGam, 2, 1, False, False)

        'Print SPC values for MT units.
        If CarMU <> 0.0# Then
            ' Source "A" prints meters to three decimals with scale and convergence, plus a foot
            ' line when the zone has a unit code. Other sources print whole meters and an accuracy
            ' note chosen by HTech.
            Select Case Desc.HSource
                Case "A"
                    Print(FileNum, " " & PointID + ";SPC " & ZoneTx, TAB(22), "-")
                    Print(FileNum, TAB(24), Fmt(CarMU, "#,###,##0.000"))
                    Print(FileNum, TAB(38), Fmt(CarMV, "#,###,##0.000"))
                    Print(FileNum, TAB(53), " MT")
                    Print(FileNum, TAB(58), Fmt(KSPC, "0.00000000"))
                    ' Gives the convergence an explicit "+" when RadToDMS returns no sign.
                    If Left(DmsGam, 1) <> "-" And Left(DmsGam, 1) <> "+" Then DmsGam = "+" & DmsGam
                    PrintLine(FileNum, TAB(71), DmsGam)
                    'Print values for foot units
                    If UnitTx <> "   " Then
                        Print(FileNum, " " & PointID + ";SPC " & ZoneTx, TAB(22), "-")
                        Print(FileNum, TAB(24), Fmt(CarMU * UnitCon, "#,###,##0.000"))
                        Print(FileNum, TAB(38), Fmt(CarMV * UnitCon, "#,###,##0.000"))
                        Print(FileNum, TAB(53), UnitTx)
                        Print(FileNum, TAB(58), Fmt(KSPC, "0.00000000"))
                        If Left(DmsGam, 1) <> "-" And Left(DmsGam, 1) <> "+" Then DmsGam = "+" & DmsGam
                        PrintLine(FileNum, TAB(71), DmsGam)
                    End If
                Case Else
                    Print(FileNum, " " & PointID + ";SPC " & ZoneTx, TAB(22), "-")
                    Print(FileNum, TAB(24), Fmt(CarMU, "#,###,##0."))
                    Print(FileNum, TAB(38), Fmt(CarMV, "#,###,##0."))
                    Print(FileNum, TAB(54), "MT", TAB(58))
                    If Desc.HTech = "X" Then
                        PrintLine(FileNum, "(+/- 3 meters HH1 GPS)")
                    ElseIf Desc.HTech = "W" Then
                        PrintLine(FileNum, "(+/- 10 meters HH2 GPS)")
                    Else
                        PrintLine(FileNum, "(+/- 180 meters Scaled)")
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Builds an ellipsoid height in meters for x_combined_factor, then prints the factor, KSPC and
    ''' their product. Without an ellipsoid height it uses orthometric plus geoid height, taking
    ''' -33.34 when the geoid height is zero, so OHt 100 gives 66.66.
    ''' </summary>
    Private Sub PrintComGriFac(ByRef PointID As String, ByRef ZoneTx As String, ByRef PhiRad As Double, ByRef FileNum As Short, ByRef KSPC As Double)
        'Stores the combined grid factor in the print ready format
        Dim ZoneOHt As Single
        Dim ZoneEHt As Double
        Dim ZGeoidHt As Single
        Dim zKSPC As Double
        Dim ComGriFac As Double

        ZoneOHt = CSng(Val(Desc.OHt))
        ZoneEHt = Val(Desc.EHt)
        If Desc.EhtUnit = "FT" Then ZoneEHt = ZoneEHt / 3.28083333333333
        ZGeoidHt = CSng(Val(Desc.GHt))
        If ZGeoidHt = 0 Then ZGeoidHt = -33.34
        If ZoneEHt = 0 Then ZoneEHt = ZoneOHt + ZGeoidHt

        x_combined_factor(PhiRad, ZoneEHt, ComGriFac, KSPC, zKSPC)

        ' Two-character zones are labelled UTM, all others SPC.
        If Len(ZoneTx) <> 2 Then
            Print(FileNum, " " & PointID + "!" + "SPC " & ZoneTx, TAB(22), "-")
        Else
            Print(FileNum, " " & PointID & "!" & "UTM  " & ZoneTx, TAB(22), "-")
        End If
        Print(FileNum, TAB(26), ComGriFac.ToString("0.00000000"))
        Print(FileNum, TAB(38), "x", TAB(42), KSPC.ToString("0.00000000"))
        PrintLine(FileNum, TAB(54), "=", TAB(58), (ComGriFac * KSPC).ToString("0.00000000"))

    End Sub


    ''' <summary>
    ''' Grid azimuth is the geodetic azimuth minus the convergence from the projection routine. The
    ''' computed coordinates and scale factor are not printed.
    ''' </summary>
    Private Sub PrintAzimuths(ByRef PointID As String, ByRef ZoneTx As String, ByRef PhiRad As Double, ByRef LamRad As Double, ByRef GeoAzRad As Double, ByRef AzMk As String, ByRef FileNum As Short)
        'Store the azimuth mark information in the print ready format.
        'Calls GetZonePar, GPPCLC, GPPCTM, GPPCOM, RadToDMS
        Dim KSPC As Double
        Dim zcMU As Double
        Dim zcMV As Double
        Dim zAzimN As Double
        Dim GNDegTx As String = ""
        Dim GNRad As Double
        Dim ZoneIn As String = ""
        Dim ZonePar As String = ""

        GetZonePar(ZoneTx, ZoneIn, ZonePar)

        ' With an unknown projection code zAzimN stays 0, so the grid azimuth equals the geodetic
        ' azimuth.
        Select Case Mid(ZonePar, 225, 2)
            Case "LC"
                GPPCLC(ZonePar, PhiRad, LamRad, zcMU, zcMV, zAzimN, KSPC)
            Case "TM"
                GPPCTM(ZonePar, PhiRad, LamRad, zcMU, zcMV, zAzimN, KSPC)
            Case "OM"
                GPPCOM(ZonePar, PhiRad, LamRad, zcMU, zcMV, zAzimN, KSPC)
        End Select

        ' Grid azimuth is the geodetic azimuth minus convergence. A single wrap by 2π keeps it
        ' within 0 to 2π; e.g. 0.1 − 0.3 = −0.2 becomes 6.083 rad.
        GNRad = GeoAzRad - zAzimN
        If GNRad < 0.0# Then GNRad = 6.283185307179586 + GNRad
        If GNRad >= 6.283185307179586 Then GNRad = GNRad - 6.283185307179586
        RadToDMS(GNRad, GNDegTx, 2, 1, True, False)
        Print(FileNum, " " & PointID + ":" + "SPC " & ZoneTx, TAB(22), "-")
        ' The mark text is cut to 40 characters so it ends before the azimuth at column 66.
        Print(FileNum, TAB(25), Left(AzMk, 40))
        PrintLine(FileNum, TAB(66), GNDegTx)

    End Sub

End Module
