' Reads the random-access description records in a designation file and turns them into coordinate
' extents, a station list, a fixed-width mark index written to InxFile, and a photo coverage table
' shown through ViewFile. Every routine reads through the shared module record Desc, so each
' FileGet overwrites the previous record and no routine keeps Desc between calls. Loops over the
' whole file start at record 2, so record 1 never contributes. ExportInx and ListAllPhotos first
' call ReIndex and stop on a non-empty ErrMsg. They then walk SSNs from LowSSN to HighSSN and read
' the record that RecordNumber gives for each positive entry.
Imports System.Management.Instrumentation
Imports System.Math
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports VB = Microsoft.VisualBasic
Imports System.Data.Odbc


Partial Module modWriteDesc
    ' Date: 9/27/2012

    Public Sub GetLatLonLimits(ByRef strDesFName As String, _
        ByRef MinLat As Double, ByRef MinLon As Double, _
        ByRef MaxLat As Double, ByRef MaxLon As Double, _
        ByRef MaxEl As Double, ByRef Hemi1 As String, _
        ByRef Hemi2 As String, _
        ByRef arrLat() As Double, _
        ByRef arrLon() As Double)
        ' Converts each record's packed degree-minute-second text to decimal degrees and stores it
        ' in arrLat/arrLon at the index Val(SSNum). The caller must size both arrays to hold the
        ' largest SSN, and index 0 receives the midpoint. Hemi1 and Hemi2 end up holding the
        ' values from the last qualifying record.
        Dim RecLen, NumRecords, i As Integer
        Dim H As Double
        Dim FileNum As Short
        Dim DescIndex As Short

        ' Check input file
        If Not File.Exists(strDesFName) Then Exit Sub
        If strDesFName = "" Then Exit Sub
        RecLen = Len(Desc)
        ' CInt rounds the quotient to the nearest integer, so a trailing partial record can still
        ' be counted or dropped depending on its size.
        NumRecords = CInt(FileLen(strDesFName) / RecLen)
        FileNum = CShort(FreeFile())

        ' Minimums start high and maximums start at zero, so the first nonzero coordinate replaces
        ' them; coordinates are unsigned magnitudes with the hemisphere kept apart. If no record
        ' qualifies, these values remain and the midpoint becomes 45 and 180.
        MinLat = 90.0#
        MaxLat = 0.0#
        MinLon = 360.0#
        MaxLon = 0.0#
        MaxEl = 0.0#
        FileOpen(FileNum, strDesFName, OpenMode.Random, , OpenShare.Shared, RecLen)
        For i = 2 To NumRecords
            FileGet(FileNum, Desc, i)
            If (Desc.SSNum <> "") And (Trim(Desc.Latitude) <> "") _
                    And (Trim(Desc.Longitude) <> "") Then
                DescIndex = CShort(Val(Desc.SSNum))
                ' Latitude text is DDMMSS.sssss; for example "384512.34567" gives 38 + 45/60 +
                ' 12.34567/3600 ≈ 38.753429.
                arrLat(DescIndex) = Val(VB.Left(Desc.Latitude, 2)) + _
                    (Val(Mid(Desc.Latitude, 3, 2)) / 60#) + _
                    (Val(Mid(Desc.Latitude, 5, 5)) / 3600#)
                Hemi1 = Desc.Hemi1
                ' Longitude uses three degree digits; for example "0771530.12345" gives 77 + 15/60
                ' + 30.12345/3600 ≈ 77.258368.
                arrLon(DescIndex) = Val(VB.Left(Desc.Longitude, 3)) + _
                    (Val(Mid(Desc.Longitude, 4, 2)) / 60#) + _
                    (Val(Mid(Desc.Longitude, 6, 5)) / 3600#)
                Hemi2 = Desc.Hemi2
                ' Val returns 0 for non-numeric height text, so such records never raise MaxEl.
                H = Val(Desc.OHt)

                ' Seclude RESET mark locations!
                If arrLat(DescIndex) <> 0.0# Then
                    If arrLat(DescIndex) < MinLat Then MinLat = arrLat(DescIndex)
                    If arrLat(DescIndex) > MaxLat Then MaxLat = arrLat(DescIndex)
                End If

                If arrLon(DescIndex) <> 0.0# Then
                    If arrLon(DescIndex) < MinLon Then MinLon = arrLon(DescIndex)
                    If arrLon(DescIndex) > MaxLon Then MaxLon = arrLon(DescIndex)
                End If

                ' MaxEl starts at 0, so negative heights never lower it.
                If H > MaxEl Then MaxEl = H
            End If
        Next i
        FileClose(FileNum)

        ' Save mid-location
        arrLat(0) = (MinLat + MaxLat) / 2
        arrLon(0) = (MinLon + MaxLon) / 2
        ' Empty or unexpected hemisphere codes, including the case where no record qualified, fall
        ' back to N and W.
        If (Hemi1 <> "N") And (Hemi1 <> "S") Then Hemi1 = "N"
        If (Hemi2 <> "W") And (Hemi2 <> "E") Then Hemi2 = "W"

    End Sub

    ''' <summary>
    ''' Builds a list starting at index 1; index 0 is never assigned. Each entry is the PID, the
    ''' trimmed designation padded by Fmt3 to 50, and the condition code. ErrMsg is set only when
    ''' the file holds at most one record.
    ''' </summary>
    Public Sub GetStationList(ByRef DesFile As String, _
        ByRef arrStaList() As String, ByRef ErrMsg As String)
        'Reads a Designation file and returns a list of station
        'names.
        Dim DesIndex As Short
        Dim RecLen As Integer
        Dim NumRecords As Integer
        Dim FileNum As Short
        Dim Temp As String
        Dim i As Integer

        RecLen = Len(Desc)
        NumRecords = CInt(FileLen(DesFile) / RecLen)
        If NumRecords > 1 Then
            FileNum = CShort(FreeFile())
            FileOpen(FileNum, DesFile, OpenMode.Random, , OpenShare.Shared, RecLen)
            For i = 2 To NumRecords
                FileGet(FileNum, Desc, i)
                ' DesIndex starts at 0, so the first entry lands at 1 and the array grows by one
                ' slot per record read.
                DesIndex = DesIndex + CShort(1)
                ReDim Preserve arrStaList(DesIndex)
                Temp = Trim(Desc.Designation)
                arrStaList(DesIndex) = Desc.Pid & " " & _
                    Fmt3(Temp, 50) & " " & _
                    Desc.Condition
            Next i
            FileClose(FileNum)
            ErrMsg = ""
        Else
            ErrMsg = "No stations found!"
        End If
    End Sub

    ''' <summary>
    ''' Writes a 132-column mark index to InxFile with one fixed-width row per indexed SSN, followed
    ''' by summary counts. The flag fixes made to Desc here shape only the printed row; they are not
    ''' written back to DesFile.
    ''' </summary>
    Public Sub ExportInx(ByRef ErrMsg As String, ByRef blnQuad As Boolean, _
            ByRef blnSortBySSN As Boolean)
        Dim DesSeq(0) As String
        Dim InxHead As String
        Dim ColHead As String
        Dim TotalMarks As Short
        Dim i As Short
        Dim DesIndex As Short
        Dim NewRecs As Short
        Dim RecoveredRecs As Short
        Dim PIDRecs As Short
        Dim NoPIDRecs As Short
        Dim Des1 As Short
        Dim InxUnit As Short


        ' Make an INDEX listing of all
        ' descriptions in DesFile.

        InxHead = "MARK LISTING FOR:  " _
            & Path.GetFileNameWithoutExtension(DesFile) _
            & "  " & Today.ToString("dd MMMM yyyy")
        ' Centers the title within 132 columns; a 52-character title gets (132-52)\2 = 40 leading
        ' spaces.
        If VB.Len(InxHead) < 132 Then
            InxHead = Space((132 - VB.Len(InxHead)) \ 2) & InxHead
        End If

        ' The first three header lines stack one-letter captions vertically above the
        ' single-character flag columns. Any change to the field widths in the row builder below
        ' must keep these offsets aligned.
        ColHead = Space(95) & _
            "S              C H H H V V V V V   P S   D L" & vbCrLf & _
            Space(88) & _
            "D R    T              O S O T S O C T C G H P N I O" & vbCrLf & _
            Space(88) & _
            "/ E    A              N R R E R R L E O P O E B S A" & vbCrLf & _
            "SSN  PID    DESIGNATION                   GPSID "
        If blnQuad Then
            ColHead = ColHead & "USGS QUADRANGLE NAME                    "
        Else
            ColHead = ColHead & "LATITUDE      LONGITUDE       ELEVATION "
        End If
        ColHead = ColHead & "R C SC B RPT DATE COP D C D C C D S C D S T L R C D"

        ReIndex(DesFile, ErrMsg)
        ' FileClose with no arguments closes every open file before returning.
        If ErrMsg <> "" Then
            FileClose()
            Exit Sub
        End If
        ' With no output path the routine returns before opening anything.
        If InxFile = "" Then Exit Sub

        Des1 = CShort(FreeFile())
        FileOpen(Des1, DesFile, OpenMode.Random, , OpenShare.Shared, Len(Desc))
        InxUnit = CShort(FreeFile())
        FileOpen(InxUnit, InxFile, OpenMode.Output)

        PrintLine(InxUnit, InxHead)
        PrintLine(InxUnit, "")
        PrintLine(InxUnit, ColHead)
        PrintLine(InxUnit, "")

        ' Loop through all SSN records and add new
        ' descriptions
        For i = LowSSN To HighSSN
            ' A zero entry means the SSN has no record and produces no row.
            If RecordNumber(i) > 0 Then
                DesIndex = DesIndex + CShort(1)
                ' DesSeq(0) is declared but never filled, so rows occupy indices 1 to DesIndex.
                ReDim Preserve DesSeq(DesIndex)
                FileGet(Des1, Desc, RecordNumber(i))
                'Check if SpellCheck, NeighborRun and
                'LoadThisDesc are Y or N.
                If Desc.SpellCheck <> "Y" Then Desc.SpellCheck = "N"
                If Desc.NeighborRun <> "Y" Then Desc.NeighborRun = "N"
                If Desc.LoadThisDesc <> "N" Then Desc.LoadThisDesc = "Y"
                ' 09/27/2012:
                ' Always write out condition SPACE (not letter S)
                If Desc.Condition = "S" Then Desc.Condition = " "
                ' A null character marks an unwritten fixed-length field; it prints as a space,
                ' like the S condition.
                If Desc.Condition = vbNullChar Then Desc.Condition = " "

                ' Fixed row prefix: SSN, PID padded to 6, designation padded to 30, GPS ID padded
                ' to 4.
                DesSeq(DesIndex) = Desc.SSNum & " " & _
                    Fmt3(Desc.Pid, 6) & " " & _
                    Fmt3(Desc.Designation, 30) & " " & _
                    Fmt3(Desc.CORSID, 4) & " "
                ' Quad mode prints a 38-character quadrangle name in place of the latitude,
                ' longitude and height, which keep the remaining columns aligned under the same
                ' header tail.
                If blnQuad Then
                    DesSeq(DesIndex) = DesSeq(DesIndex) & _
                        Fmt3(Desc.Quad, 38) & "  "
                Else
                    DesSeq(DesIndex) = DesSeq(DesIndex) & _
                        Desc.Hemi1 & Fmt3(Desc.Latitude, 12) & " " & _
                        Desc.Hemi2 & Fmt3(Desc.Longitude, 13) & " " & _
                        modCalcs.Fmt4(Desc.OHt, "####.#####") & " "
                End If
                'Fix record code
                If (Desc.RecCode = vbNullChar) Or (Desc.RecCode = "") Then
                    Desc.RecCode = " "
                End If
                'Fix surface setting
                If Desc.SurfSet = (vbNullChar & vbNullChar) Then
                    Desc.SurfSet = "  "
                End If
                'Fix stability and overstab
                If Desc.StabOver = vbNullChar Then
                    Desc.StabOver = " "
                End If
                DesSeq(DesIndex) = DesSeq(DesIndex) & _
                    Desc.DRCode & " " & Desc.RecCode & " " & _
                    Desc.SurfSet & " " & _
                    RemNull(Desc.StabOver) & " "
                'If DRCode = D then add monument construction
                '  date, places COP
                'else add receiver installation date, receiver
                '   information verification date
                If Desc.DRCode = "D" Then
                    DesSeq(DesIndex) = DesSeq(DesIndex) & _
                        RemNull(Desc.MonDate) & " " & _
                        RemNull(Desc.MonCOP) & " "
                Else
                    DesSeq(DesIndex) = DesSeq(DesIndex) & _
                        RemNull(Desc.RcvrDate) & " " & _
                        RemNull(Desc.RcvrCOP) & " "
                End If

                ' Check has PID (used for station name)
                If Trim(Desc.Pid) <> "" Then
                    PIDRecs = PIDRecs + CShort(1)
                Else
                    NoPIDRecs = NoPIDRecs + CShort(1)
                End If

                'Add horizontal and vertical markings, OHC, satellite
                'and BM disc stamping
                DesSeq(DesIndex) = DesSeq(DesIndex) & _
                    RemNull(Desc.Condition) & " " & _
                    RemNull(Desc.HSource) & " " & _
                    RemNull(Desc.HOrder) & " " & _
                    RemNull(Desc.HTech) & " " & _
                    RemNull(Desc.VSource) & " " & _
                    RemNull(Desc.VOrder) & " " & _
                    RemNull(Desc.VClass) & " " & _
                    RemNull(Desc.VTech) & " " & _
                    RemNull(Desc.OHC) & " " & _
                    RemNull(Desc.Satellite) & " " & _
                    RemNull(Desc.Photo) & " " & _
                    RemNull(Desc.SpellCheck) & " " & _
                    RemNull(Desc.NeighborRun) & " " & _
                    RemNull(Desc.DiscrepRun) & " " & _
                    RemNull(Desc.LoadThisDesc)
                ' TotalMarks counts rows after normalization, so a blank LoadThisDesc flag is
                ' counted as Y.
                If Desc.LoadThisDesc = "Y" Then TotalMarks = TotalMarks + CShort(1)
                ' Any DR code other than D counts as recovered, so the new and recovered totals
                ' also sum to the row count.
                If Desc.DRCode = "D" Then
                    NewRecs = NewRecs + CShort(1)
                Else
                    RecoveredRecs = RecoveredRecs + CShort(1)
                End If
            End If
        Next i
        ' Without the sort, rows stay in ascending SSN order because the loop walks SSNs upward.
        If (Not blnSortBySSN) And (DesIndex > 0) Then
            SortStringList(DesSeq, CShort(13))
        End If
        If DesIndex > 0 Then
            For i = LBound(DesSeq) To UBound(DesSeq)
                PrintLine(InxUnit, DesSeq(i))
            Next i
        End If
        PrintLine(InxUnit, "")
        ' Each Print and PrintLine pair puts two summary figures on one line, at columns 30 and
        ' 70.
        Print(InxUnit, TAB(30), "Marks without PIDs: " & _
            Fmt(NoPIDRecs, "###0"))
        PrintLine(InxUnit, TAB(70), "New marks set:   " & _
            Fmt(NewRecs, "###0"))
        Print(InxUnit, TAB(30), "Marks with PIDs:    " & _
            Fmt(PIDRecs, "###0"))
        PrintLine(InxUnit, TAB(70), "Recovered marks: " & _
            Fmt(RecoveredRecs, "###0"))
        Print(InxUnit, TAB(30), "                    ----")
        PrintLine(InxUnit, TAB(70), "                 ----")
        Print(InxUnit, TAB(30), "Total marks:        " & _
            Fmt(NoPIDRecs + PIDRecs, "###0"))
        PrintLine(InxUnit, TAB(70), "Total marks:     " & _
            Fmt(NewRecs + RecoveredRecs, "###0"))
        PrintLine(InxUnit, "")
        PrintLine(InxUnit, TAB(70), "Marks to load:   " & _
            Fmt(TotalMarks, "###0"))

        FileClose(Des1, InxUnit)

    End Sub

    ''' <summary>
    ''' For each SSN whose condition is neither N nor X, prints a row with a Y in the slot of each
    ''' matching JPG in gblPhotoDir. Slots 1 and 2 are followed by 16 compass slots from N clockwise
    ''' to NNW. The table goes to TEMP.TXT in the app data folder and is then opened in ViewFile.
    ''' </summary>
    Public Sub ListAllPhotos(ByRef blnSortBySSN As Boolean, ByRef ErrMsg As String)
        ' Only indices 1 to 18 are set, so Join emits an empty first element and each row gets an
        ' extra space before slot 1.
        Dim PhotoLandMark(18) As String
        Dim ArrPht() As String
        Dim arrFiles() As String
        Dim DesSeq(0) As String
        Dim InxHead As String
        Dim ColHead As String
        Dim i As Short
        Dim DesIndex, InxUnit, Des1 As Short
        Dim Key As Short
        Dim Temp As String

        ' Make an INDEX listing of all
        ' descriptions in DesFile.

        InxHead = "PHOTO LISTING FOR:  " _
            & Path.GetFileNameWithoutExtension(DesFile) _
            & "  " & Today.ToString("dd MMMM yyyy")
        If VB.Len(InxHead) < 132 Then
            InxHead = Space((132 - VB.Len(InxHead)) \ 2) & InxHead
        End If

        ColHead = "SSN  PID    DESIGNATION                           1   2  -N- NNE NE- ENE -E- ESE SE- SSE -S- SSW SW- WSW -W- WNW NW- NNW"

        ReIndex(DesFile, ErrMsg)
        If ErrMsg <> "" Then
            FileClose()
            Exit Sub
        End If

        ReDim arrFiles(0)
        If Directory.Exists(gblPhotoDir) Then
            ' File names are lowercased and underscores become spaces, so a designation containing
            ' spaces can match a name written with underscores.
            arrFiles = Directory.GetFiles(gblPhotoDir, "*.jpg")
            RemPathFromFileArray(arrFiles)
            For i = LBound(arrFiles) To UBound(arrFiles)
                arrFiles(i) = Replace(LCase(arrFiles(i)), "_", " ")
            Next i
        End If

        ' Even though the table goes to TEMP.TXT, the routine still returns here when InxFile is
        ' empty.
        If InxFile = "" Then Exit Sub

        Des1 = CShort(FreeFile())
        FileOpen(Des1, DesFile, OpenMode.Random, , OpenShare.Shared, Len(Desc))
        InxUnit = CShort(FreeFile())
        FileOpen(InxUnit, gblAppDataFolder & "TEMP.TXT", OpenMode.Output)

        PrintLine(InxUnit, InxHead)
        PrintLine(InxUnit, "")
        PrintLine(InxUnit, ColHead)
        PrintLine(InxUnit, "")

        ' Loop through all SSN records and add new
        ' descriptions
        DesIndex = 0
        For i = LowSSN To HighSSN
            If RecordNumber(i) > 0 Then
                ' The array is resized before the condition test, and DesIndex only advances when
                ' a row is filled. A skipped record therefore leaves an empty slot that the next
                ' row overwrites, or that stays blank at the end.
                ReDim Preserve DesSeq(DesIndex)
                FileGet(Des1, Desc, RecordNumber(i))

                'Only records that are not condemned or destroyed
                If (Desc.Condition <> "N") And (Desc.Condition <> "X") Then
                    For Key = 1 To 18
                        PhotoLandMark(Key) = Space(3)
                    Next Key

                    DesSeq(DesIndex) = Desc.SSNum & " " & _
                        Fmt3(Desc.Pid, 6) & " " & _
                        Fmt3(Desc.Designation, 35) & " "

                    ' Photos are matched on the PID when one exists, otherwise on the trimmed
                    ' designation.
                    If Trim(RemNull(Desc.Pid)) = "" Then
                        Temp = Trim(RemNull(Desc.Designation))
                    Else
                        Temp = Desc.Pid
                    End If

                    For Key = CShort(LBound(arrFiles)) To CShort(UBound(arrFiles))
                        ArrPht = Split(arrFiles(Key), "-", -1, vbBinaryCompare)
                        ' The text before the first hyphen is uppercased and compared exactly. For
                        ' example, "ab1234-3ne-x.jpg" yields "AB1234" and matches PID AB1234,
                        ' which sets slot 5 (NE).
                        If UCase(ArrPht(0)) = Temp Then

                            ' Tags are searched in lowercase because the names were lowercased.
                            ' The ElseIf chain lets each file mark at most one slot, with the
                            ' earliest tag in this list winning.
                            If InStr(2, arrFiles(Key), "-1-") > 0 Then
                                PhotoLandMark(1) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-2-") > 0 Then
                                PhotoLandMark(2) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3n-") > 0 Then
                                PhotoLandMark(3) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3nne-") > 0 Then
                                PhotoLandMark(4) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3ne-") > 0 Then
                                PhotoLandMark(5) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3ene-") > 0 Then
                                PhotoLandMark(6) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3e-") > 0 Then
                                PhotoLandMark(7) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3ese-") > 0 Then
                                PhotoLandMark(8) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3se-") > 0 Then
                                PhotoLandMark(9) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3sse-") > 0 Then
                                PhotoLandMark(10) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3s-") > 0 Then
                                PhotoLandMark(11) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3ssw-") > 0 Then
                                PhotoLandMark(12) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3sw-") > 0 Then
                                PhotoLandMark(13) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3wsw-") > 0 Then
                                PhotoLandMark(14) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3w-") > 0 Then
                                PhotoLandMark(15) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3wnw-") > 0 Then
                                PhotoLandMark(16) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3nw-") > 0 Then
                                PhotoLandMark(17) = " Y "
                            ElseIf InStr(2, arrFiles(Key), "-3nnw-") > 0 Then
                                PhotoLandMark(18) = " Y "
                            End If
                        End If
                    Next Key
                    ' The prefix is rebuilt here so the joined slot marks follow SSN, PID padded
                    ' to 6 and designation padded to 35.
                    DesSeq(DesIndex) = Desc.SSNum & " " & _
                        Fmt3(Desc.Pid, 6) & " " & _
                        Fmt3(Desc.Designation, 35) & " "
                    DesSeq(DesIndex) = DesSeq(DesIndex) & Join(PhotoLandMark, " ")

                    DesIndex = DesIndex + CShort(1)
                End If
            End If
        Next i
        If (Not blnSortBySSN) And (DesIndex > 0) Then
            SortStringList(DesSeq, CShort(13))
        End If
        If DesIndex > 0 Then
            For i = LBound(DesSeq) To UBound(DesSeq)
                ' Blank entries left by skipped condemned or destroyed records are not printed.
                If Trim(DesSeq(i)) <> "" Then
                    PrintLine(InxUnit, DesSeq(i))
                End If
            Next i
        End If
        PrintLine(InxUnit, "")

        FileClose(Des1, InxUnit)
        ViewFile(gblAppDataFolder & "Temp.txt", True, 0, "Photo List", "P", False, False, False)

    End Sub

End Module
