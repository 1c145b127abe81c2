' Computes a river-crossing levelling section from two selected .lvl files and appends the result
' to the hgz line array passed in. It first reads the job code and the last line number from the
' end of arrHGZFile. It then loads the chosen files through FTA into arrLevFile and walks those
' records once, dispatching on the first character: instrument lines load calibration and rod
' data, T and X lines give the land-side ties, and Z lines collect vertical angles per set. The
' averaged angles go through CompDistHtDiff into distances and height differences, which are
' written to an rx.rpt report. Forward, backward and mean differences then become four new hgz
' lines, ending with the job line.
Imports System.IO
Imports Microsoft.VisualBasic.Interaction
Imports Microsoft.VisualBasic.Conversion


Partial Module modTransLate

    ''' <summary>
    ''' On success arrHGZFile gains four lines and ErrMsg is returned empty; any check that fails or
    ''' any raised error after line setup leaves a message in ErrMsg. If the dialog is cancelled, it
    ''' returns without touching the array or writing a report.
    ''' </summary>
    Public Sub RiverCrossing(ByRef arrHGZFile() As String, ByRef ErrMsg As String)

        'IMPORTANT!!!!: Dimensions should be defined in order they are encountered in the code
        '           This is the only way to ensure that Arrays are resized in the correct order
        '           which is EXTREMELY important in order to preserve the data they contain

        Dim SepA, SepB As Double
        ' Benchmark numbers from the last R record; which one is first depends on column 73 of
        ' that record.
        Dim intBS1 As Integer
        ' Digit just before "a.lvl" or "b.lvl" in the last file name read; its parity sets the
        ' direction written to the hgz record.
        Dim intFileNo As Integer
        Dim intBS2 As Integer
        Dim arrLevFile() As String
        Dim DHA(5) As Double 'Instrument target distances
        Dim dblElevDiffs(5) As Double 'Elevation differences
        ' Backsight height angles per set, in radians; element 0 is later read back as the mean,
        ' so sets are indexed from 1.
        Dim ToA(4), FrA(4), FrB(4), ToB(4) As Double 'Height angles
        ' Foresight angles (A, B), height differences (C) and distances (D) per set; suffix 1 is
        ' the instrument A side and suffix 2 the instrument B side.
        Dim dblA1(), dblA2(), dblB1(), dblB2(), dblC1(), dblC2(), dblD1(), dblD2() As Double
        Dim bln1stBS As Boolean
        Dim strFromLine As String = ""
        Dim Partyp As Double
        Dim ForwardDiff As Double
        Dim BackwardDiff As Double
        Dim diff As Double
        Dim DepLevelDif As Double
        Dim intLevFile As Integer
        Dim intFreeFile As Integer
        Dim strPrevLine As String = ""
        Dim strFileType As String = ""
        Dim strLevFilePath As String = ""
        Dim i As Integer
        Dim intN As Integer
        Dim strPrevInst As String = ""
        Dim intExtn As Integer
        Dim TL As Integer
        Dim intMaxSets As Integer = 8
        Dim strInstExt As String = ""
        Dim SectDist As Single
        Dim strLine As String = ""
        Dim strRod1 As String = ""
        Dim strRod2 As String = ""
        Dim strCol As String = ""
        Dim strBbkDir As String = ""
        Dim strAmp As String = ""
        Dim JobCode As String = ""
        Dim strFilePath As String = ""
        Dim AppCode As String = ""
        Dim SubSect As String = ""
        Dim strRodBeingRead As String = ""
        Dim strLastRod As String = ""
        Dim Telescope As String = ""
        Dim RiverCrossingRes As String = ""
        Dim RiverCrossingResB As String = ""
        Dim strRodRec As String = ""
        Dim RodSide As Short

        '------------------------------------ Setup -------------------------------------

        ReDim arrLevFile(0)
        ' Sets start with room for 1 to 8 and only grow, so the per-set loops below always cover
        ' at least eight sets.
        ReDim dblA1(8), dblA2(8), dblB1(8), dblB2(8), dblC1(8), dblC2(8), dblD1(8), dblD2(8)

        ' end of setup

        ' --------------------------- Find Job code -------------------------------------------- 

        intN = UBound(arrHGZFile, 1)

        ' Find job code 

        If arrHGZFile(intN) = "" Then intN = intN - 1
        ' A 10-character last line is a bare job trailer; stepping intN back lets the new records
        ' overwrite its slot and re-append the job line at the end.
        If Len(arrHGZFile(intN)) = 10 Then
            JobCode = Mid(arrHGZFile(intN), 7, 4)
            intN = intN - 1
        Else
            ' A VERTOBS line also carries the job code in columns 7-10 but is kept, so new records
            ' follow it.
            If Mid(arrHGZFile(intN), 11, 7) = "VERTOBS" Then
                JobCode = Mid(arrHGZFile(intN), 7, 4)
            Else
                ' ErrMsg is set before the error handler is armed, so this exit neither logs nor
                ' closes files.
                ErrMsg = "Job code not found in hgz file!"
                Exit Sub
            End If
        End If

        ' end of find Job code

        '-------------------------------------------------------------------------------

        TL = Val(Left(arrHGZFile(intN), 6))

        ' From here on, runtime errors and explicit jumps both reach RiverCrossingErr, which
        ' closes every open file and logs the message.
        On Error GoTo RiverCrossingErr

        '-------------------------------------------------------------------------------

        ' --------------------------- Select files --------------------------------------

        strBbkDir = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "c:\") 'Get bbkdata directory in settings file

        'Select lev files to process

        With frmMain.OFD1
            .FileName = ""
            .InitialDirectory = strBbkDir
            .Filter = "Lvl Files (*.lvl)|*.lvl"
            .Multiselect = True
            ' Exactly two files are expected, one per bank, named with an a/b suffix before .lvl.
            .Title = "Select River Crossing .lvl Files(2):"

            If .ShowDialog() = DialogResult.Cancel Then Exit Sub   'If Cancel chosen then exit sub

        End With

        ' ------------------- Get output csv file path -------------------------------------

        ' Get the corresponding output file name (change filename to rx.rpt)

        If UBound(frmMain.OFD1.FileNames, 1) = 0 Then
            ' FileNames is zero-based, so an upper bound of 0 means a single file was picked.
            ErrMsg = "Two files required!"
            Exit Sub
        ElseIf UBound(frmMain.OFD1.FileNames, 1) > 1 Then
            ErrMsg = "Too many files selected!"
            Exit Sub
        End If

        ' Uses the first selected name, matched case-insensitively, e.g. "sect3a.lvl" becomes
        ' "sect3arx.rpt".
        strFilePath = Replace(frmMain.OFD1.FileName, ".lvl", "rx.rpt", 1, -1, CompareMethod.Text)

        ' end of get output file path

        i = 0
        ' Both files pass through FTA with the same arrLevFile, and the record walk below uses
        ' whatever that array holds after the second call.
        For Each strLevFilePath In frmMain.OFD1.FileNames

            ' ------------------------- Go through the files line by line --------------------------

            FTA(strLevFilePath, arrLevFile, strFileType, ErrMsg, True)

            If InStr(1, strLevFilePath, "a.lvl", CompareMethod.Text) > 0 Then
                ' Takes the character before the suffix, e.g. "sect3a.lvl" gives 3; a non-digit
                ' gives 0 through Val, and a name matching neither pattern keeps the previous
                ' value.
                intFileNo = Val(Mid(strLevFilePath, InStr(1, strLevFilePath, "a.lvl", CompareMethod.Text) - 1, 1))
            ElseIf InStr(1, strLevFilePath, "b.lvl", CompareMethod.Text) > 0 Then
                intFileNo = Val(Mid(strLevFilePath, InStr(1, strLevFilePath, "b.lvl", CompareMethod.Text) - 1, 1))
            End If

            ' FTA reports failure only through ErrMsg, so it is checked after each file.
            If ErrMsg <> "" Then GoTo RiverCrossingErr

            ' end of file going through

        Next


        ' ------------- Open output file -------------------------

        intLevFile = FreeFile()
        FileOpen(intLevFile, strFilePath, OpenMode.Output)
        PrintLine(intLevFile, "River crossing computations ")
        PrintLine(intLevFile, "")

        ' end open output file
        ' Read through the file line by line

        For i = LBound(arrLevFile) To UBound(arrLevFile)

            strLine = arrLevFile(i)
            Select Case Left(strLine, 1)
                ' Left of an empty line is "", so blank records fall here and are skipped.
                Case ""
                Case "C"
                    ' Columns 16-26 identify the section; strPrevLine is updated only on a change,
                    ' so repeated C lines of the same section are ignored.
                    If Mid(strLine, 16, 11) <> Mid(strPrevLine, 16, 11) Then ' New bks -> Next section
                        strFromLine = strLine
                        Partyp = Val(Mid(strFromLine, 28, 6)) 'Distance between targets A and B
                        bln1stBS = True ' first BS for backsight average variables
                        ' The module flag blnColApp is cleared only by an "N" in column 35.
                        If Mid(strLine, 35, 1) = "N" Then
                            blnColApp = False
                        Else
                            blnColApp = True
                        End If
                        strPrevLine = strLine
                    End If

                Case "I"
                    strInstExt = strLine
                    ' The inst.dat scan runs only when the instrument number changes; otherwise
                    ' the previous calibration stays in force.
                    If strPrevInst <> Mid(strLine, 7, 8) Then 'New instrument Number(to prevent unnecessary file operations)

                        bln1stBS = True
                        strPrevInst = Mid(strInstExt, 7, 8) ' Used to compare lines for new instruments
                        intFreeFile = FreeFile()
                        ' ErrMsg is preset to the not-found message and cleared only on a match,
                        ' so a non-empty ErrMsg after the scan means no line of inst.dat matched.
                        ErrMsg = "Instrument data for " & Trim(strPrevInst) & " not found in inst.dat file!"

                        FileOpen(intFreeFile, SupportFilePath & "inst.dat", OpenMode.Input)

                        Do Until EOF(intFreeFile) = True

                            ' This overwrites strLine, which is why the instrument record is read
                            ' afterwards from strInstExt.
                            strLine = LineInput(intFreeFile)

                            If Mid(strLine, 14, 8) = strPrevInst Then

                                ErrMsg = ""
                                Exit Do

                            End If

                        Loop

                        FileClose(intFreeFile)
                    End If

                    If ErrMsg <> "" Then GoTo RiverCrossingErr

                    StadiaFactor(0) = Val(Mid(strInstExt, 16, 3))
                    ' The rod factor changes only for HC or CM codes; any other code leaves the
                    ' value from an earlier record.
                    If Mid(strInstExt, 62, 2) = "HC" Then RodFactor = 200
                    If Mid(strInstExt, 62, 2) = "CM" Then RodFactor = 100

                    'Get rod data if new rod name encountered (prevent unnecessary file operations)
                    If strRod1 <> Mid(strInstExt, 26, 8) Then 'New rod name encountered

                        bln1stBS = True
                        strRod1 = Mid(strInstExt, 26, 8)

                        RodSide = 1

                        ' A change of either rod name forces a new first backsight through
                        ' bln1stBS.
                        Call GetRodData(strRod1, RodSide, strRodRec, ErrMsg)

                        If ErrMsg <> "" Then GoTo RiverCrossingErr
                    End If


                    'Check for another rod data
                    If Trim(strRod2) <> Trim(Mid(strInstExt, 46, 8)) Then 'Check against preceding second rod name

                        bln1stBS = True
                        strRod2 = Mid(strInstExt, 46, 8)

                        If Trim(strRod2) <> "" Then

                            RodSide = 2
                            Call GetRodData(strRod2, RodSide, strRodRec, ErrMsg)

                        End If

                        If ErrMsg <> "" Then GoTo RiverCrossingErr

                    End If

                    Telescope = Mid(strInstExt, 72, 1) 'Telescope Code encountered

                Case "N"

                    ' -- Invar tapes / coincident coded data : ignored in calculations 
                    ' Put out as comments

                    PrintLine(intLevFile, (Mid(strLine, 3)))


                Case "R"
                    ' An "A" in column 73 puts the benchmark from columns 11-14 first; otherwise
                    ' the two swap. CInt on a non-numeric field raises an error, which reaches the
                    ' handler.
                    If Mid(strLine, 73, 1) = "A" Then
                        intBS1 = CInt(Mid(strLine, 11, 4))
                        intBS2 = CInt(Mid(strLine, 42, 4))
                    Else
                        intBS2 = CInt(Mid(strLine, 11, 4))
                        intBS1 = CInt(Mid(strLine, 42, 4))
                    End If
                    strCol = Mid(strLine, 75, 6)

                Case "T"

                    ' Side A fills slot 0 and any other side letter fills slot 1 of the
                    ' elevation-difference and distance arrays, both later used in the section
                    ' sums.
                    If Mid(strLine, 3, 1) = "A" Then

                        RiverCrossingRes = strLine
                        dblElevDiffs(0) = Val(Mid(strLine, 72, 9))
                        DHA(0) = Val(Mid(strLine, 82, 5))
                        Print(intLevFile, "From BM A to Lower Target A: ")
                        Print(intLevFile, Fmt(dblElevDiffs(0), "#0.00000") & " M")
                        PrintLine(intLevFile, "  Distance = " & DHA(0) & " KM")
                        PrintLine(intLevFile, "")

                    Else

                        RiverCrossingResB = strLine

                        dblElevDiffs(1) = Val(Mid(strLine, 72, 9))
                        DHA(1) = Val(Mid(strLine, 82, 5))
                        Print(intLevFile, "From BM B to Lower Target B: ")
                        Print(intLevFile, Fmt(dblElevDiffs(1), "#0.00000") & " M")
                        PrintLine(intLevFile, "  Distance = " & DHA(1) & " KM")
                        PrintLine(intLevFile, "")

                    End If


                    If strPrevInst <> Mid(strLine, 13, 8) Then

                        bln1stBS = True
                        strPrevInst = Mid(strLine, 13, 8)

                        intFreeFile = FreeFile()

                        ErrMsg = "Instrument data for " & Trim(strPrevInst) & " not found in inst.dat file!"

                        FileOpen(intFreeFile, SupportFilePath & "inst.dat", OpenMode.Input)

                        Do Until EOF(intFreeFile) = True

                            strLine = LineInput(intFreeFile)

                            If Mid(strLine, 14, 8) = strPrevInst Then

                                ErrMsg = ""
                                Exit Do

                            End If

                        Loop

                        FileClose(intFreeFile)
                    End If

                    If ErrMsg <> "" Then GoTo RiverCrossingErr

                    StadiaFactor(0) = Val(Mid(strInstExt, 16, 3))

                Case "X"

                    ' The X tie is only printed; its value does not enter the section sums.
                    Print(intLevFile, "From Lower Target to near BM: ")
                    Print(intLevFile, Fmt(Mid(strLine, 20, 9), "##0.00000") & " M")
                    PrintLine(intLevFile, "  Distance = " & Trim(Mid(strLine, 30, 5)) & " KM")
                    PrintLine(intLevFile, "")

                Case "Z"

                    AppCode = Mid(strLine, 3, 1)
                    SubSect = Mid(strLine, 5, 2)
                    ' Columns 16-17 give the set number; all eight set arrays grow together so
                    ' that a set index is valid in each of them.
                    intExtn = Val(Mid((arrLevFile(i)), 16, 2))
                    If intExtn > UBound(dblA1) Then

                        ReDim Preserve dblA1(intExtn), dblA2(intExtn), dblB1(intExtn), dblB2(intExtn), dblC1(intExtn), dblC2(intExtn), dblD1(intExtn), dblD2(intExtn)

                    End If

                    ' The first rod code read is kept for the whole run, while strLastRod follows
                    ' the last non-blank code; both go into the *42* record.
                    If strRodBeingRead = "" Then strRodBeingRead = Mid(strLine, 19, 4)

                    If Trim(Mid(strLine, 19, 4)) <> "" Then


                        strLastRod = Mid(strLine, 19, 4)


                    End If


                    If AppCode = "A" Then
                        ' Only A-side lines set the target separations: BS gives SepA and FS gives
                        ' SepB, since A-side foresights aim at the B targets.
                        If SubSect = "BS" Then

                            SepA = Val(Mid(strLine, 8, 7)) 'Field separation
                            ' Like the set arrays above, the backsight arrays grow to the
                            ' highest set number read.
                            If intExtn > UBound(ToA) Then ReDim Preserve ToA(intExtn), FrA(intExtn)
                            ' On both sides columns 24-33 hold the angle reported as upper and
                            ' columns 40-49 the lower one, so the A and B backsight fields map to
                            ' To and Fr in opposite order.
                            strAmp = Mid(strLine, 24, 10)
                            FrA(intExtn) = DMSToRad(strAmp)
                            strAmp = Mid(strLine, 40, 10)
                            ToA(intExtn) = DMSToRad(strAmp)

                        ElseIf SubSect = "FS" Then

                            SepB = Val(Mid(strLine, 8, 7))
                            strAmp = Mid(strLine, 24, 10)
                            dblA2(intExtn) = DMSToRad(strAmp)
                            strAmp = Mid(strLine, 40, 10)
                            dblA1(intExtn) = DMSToRad(strAmp)

                        End If
                    Else ' Height angles advancing and receding
                        ' Z lines with an application code other than A or B only affect array
                        ' sizes and rod codes.
                        If Mid(strLine, 3, 1) = "B" Then
                            If Mid(strLine, 5, 2) = "BS" Then
                                If intExtn > UBound(ToB) Then ReDim Preserve ToB(intExtn), FrB(intExtn)
                                strAmp = Mid(strLine, 24, 10)
                                ToB(intExtn) = DMSToRad(strAmp)
                                strAmp = Mid(strLine, 40, 10)
                                FrB(intExtn) = DMSToRad(strAmp)
                            ElseIf Mid(strLine, 5, 2) = "FS" Then
                                strAmp = Mid(strLine, 24, 10)
                                dblB2(intExtn) = DMSToRad(strAmp)
                                strAmp = Mid(strLine, 40, 10)
                                dblB1(intExtn) = DMSToRad(strAmp)
                            End If
                        End If
                    End If
                Case Else
            End Select

        Next

        ' end read through file 

        ' Means for height angles 

        MeanDblArray(ToA)
        ' The mean is read from element 0, which MeanDblArray is relied on to fill; RadToDMS
        ' writes the text back into strAmp.
        RadToDMS(ToA(0), strAmp, 2, 1, False, False)
        PrintLine(intLevFile, "Mean lower BS A side: " & strAmp)
        MeanDblArray(FrA)
        RadToDMS(FrA(0), strAmp, 2, 1, False, False)
        PrintLine(intLevFile, "Mean upper BS A side: " & strAmp)
        MeanDblArray(FrB)
        RadToDMS(FrB(0), strAmp, 2, 1, False, False)
        PrintLine(intLevFile, "Mean lower BS B side: " & strAmp)
        MeanDblArray(ToB)
        RadToDMS(ToB(0), strAmp, 2, 1, False, False)
        PrintLine(intLevFile, "Mean upper BS B side: " & strAmp)

        ' CompDistHtDiff takes the lower angle, then the upper angle and the target separation,
        ' and returns distance and height difference; every call here keeps that order.
        CompDistHtDiff(ToA(0), FrA(0), SepA, DHA(2), dblElevDiffs(2), ErrMsg)

        If ErrMsg <> "" Then GoTo RiverCrossingErr

        PrintLine(intLevFile, "")
        PrintLine(intLevFile, "Target Sep A: " & (SepA.ToString & " M"))
        PrintLine(intLevFile, "Dist from inst A to Target A: " & Fmt(DHA(2), "0.000") & " KM")
        PrintLine(intLevFile, "Elev diff inst A to Lower Target A: " & Fmt(dblElevDiffs(2), "#0.00000") & " M")

        CompDistHtDiff(FrB(0), ToB(0), SepB, DHA(3), dblElevDiffs(3), ErrMsg)

        If ErrMsg <> "" Then GoTo RiverCrossingErr

        PrintLine(intLevFile, "Target Sep B " & (SepB.ToString & " M"))
        PrintLine(intLevFile, "Dist from inst B to Target B: " & Fmt(DHA(3), "0.000") & " KM")
        PrintLine(intLevFile, "Elev diff inst B to Lower Target B: " & Fmt(dblElevDiffs(3), "#0.00000") & " M")
        PrintLine(intLevFile, "")

        ' Compute distances and differences for each set 

        For i = 1 To UBound(dblA1)
            ' Instrument A's foresights to the far targets use SepB, and instrument B's use SepA.
            CompDistHtDiff(dblA1(i), dblA2(i), SepB, dblD1(i), dblC1(i), ErrMsg)
            If ErrMsg <> "" Then GoTo RiverCrossingErr
            CompDistHtDiff(dblB1(i), dblB2(i), SepA, dblD2(i), dblC2(i), ErrMsg)
            If ErrMsg <> "" Then GoTo RiverCrossingErr
        Next i

        ' Means 

        MeanDblArray(dblC1)
        MeanDblArray(dblC2)

        ' Results

        For i = 1 To UBound(dblA1)

            PrintLine(intLevFile, "Set: " & i.ToString)
            Print(intLevFile, "Elev diff inst A to Lower Target B: " & Fmt(dblC1(i), "#0.00000") & " M  ")
            ' Residual of each set from the mean, in millimetres, e.g. 0.25120 against a mean of
            ' 0.25000 prints 1.20 MM.
            DepLevelDif = Math.Abs(dblC1(i) - dblC1(0))
            PrintLine(intLevFile, "Res: " & Fmt(DepLevelDif * 1000, "#0.00") & " MM")
            Print(intLevFile, "Elev diff inst B to Lower Target A: " & Fmt(dblC2(i), "#0.00000") & " M  ")
            DepLevelDif = Math.Abs(dblC2(i) - dblC2(0))
            PrintLine(intLevFile, "Res: " & Fmt(DepLevelDif * 1000, "#0.00") & " MM")
            PrintLine(intLevFile, "")

        Next i

        PrintLine(intLevFile, "")
        PrintLine(intLevFile, "Mean elevation difference from inst A to target B: " & Fmt(dblC1(0), "#0.00000") & " M")
        MeanDblArray(dblD1)
        PrintLine(intLevFile, "Mean distance from inst A to target B: " & Fmt(dblD1(0), "0.000") & " KM")
        PrintLine(intLevFile, "Mean elevation difference from inst B to target A: " & Fmt(dblC2(0), "#0.00000") & " M")
        MeanDblArray(dblD2)
        PrintLine(intLevFile, "Mean distance from inst B to target A: " & Fmt(dblD2(0), "0.000") & " KM")
        ' Slots 4 and 5 keep the two crossing means alongside the land-side values.
        dblElevDiffs(4) = dblC1(0) 'Retained Value 
        dblElevDiffs(5) = dblC2(0) 'Retained Value 

        ' The sum runs from BM A to target A, from target A to instrument A, the mean crossing and
        ' from target B to BM B; e.g. 0.5+0.1+(0.80+0.82)/2+0.4 = 1.81 KM.
        SectDist = DHA(0) + DHA(2) + (dblD1(0) + dblD2(0)) / 2 + DHA(1)
        PrintLine(intLevFile, "Section mean distance: " & Fmt(SectDist, "#0.000 KM"))

        ' Forwards and backwards differences

        ForwardDiff = dblElevDiffs(0) - dblElevDiffs(2) + dblC1(0) - dblElevDiffs(1)
        ' The forward chain from BM A runs down to target A, across from instrument A and back
        ' from target B, e.g. 1.2-0.45+0.25-0.8 = 0.20000 M with dblElevDiffs(0)=1.2, (2)=0.45,
        ' (1)=0.8 and dblC1(0)=0.25.
        PrintLine(intLevFile, "Elevation difference forward: " & Fmt(ForwardDiff, "#0.00000"))

        ' With the same values, dblElevDiffs(3)=0.35000 and dblC2(0)=0.55000 give -0.8+0.35-0.55+1.2 =
        ' 0.20000 M, which agrees with the forward value.
        BackwardDiff = (-dblElevDiffs(1)) + dblElevDiffs(3) - dblC2(0) + dblElevDiffs(0)
        PrintLine(intLevFile, "Elevation difference backward: " & Fmt(BackwardDiff, "#0.00000"))

        ' Residuals and corrections 

        diff = (ForwardDiff + BackwardDiff) / 2
        ' The mean of the two chains, e.g. (0.20000+0.20000)/2 = 0.20000 M, is the value written
        ' to the hgz record.
        PrintLine(intLevFile, "Mean elevation difference BM A to BM B: " & Fmt(diff, "#0.00000"))

        PrintLine(intLevFile, "")
        PrintLine(intLevFile, "Computations Completed: " & Now.ToString("HH:mm:ss") & " " & Today.ToString("ddd dd MMMM yyyy"))

        ' The report is closed before the array is extended, so a later error cannot leave it
        ' open.
        FileClose(intLevFile)

        ' end of closing 

        ' Write to output hgz file 

        ReDim Preserve arrHGZFile(intN + 4)
        ' Line numbers step by 10 from the last kept line, e.g. TL 120 gives 130, 140, 150 and 160
        ' for the four new records.
        intN = intN + 1
        TL = TL + 10

        arrHGZFile(intN) = Fmt(TL, "000000") & "*40*" & strCol

        intN = intN + 1
        TL = TL + 10

        ' Odd file numbers write the benchmarks as BS1, BS2 with diff as is; even ones reverse
        ' both the order and the sign.
        If intFileNo Mod 2 = 1 Then

            arrHGZFile(intN) = Fmt(TL, "000000") & "*42*" & strCol & Fmt(intBS1, "0000") & Fmt(intBS2, "0000")
            arrHGZFile(intN) = arrHGZFile(intN) & Fmt3(Telescope, 1) & strRodBeingRead & strLastRod & Space(25)
            arrHGZFile(intN) = arrHGZFile(intN) & "KM" & Fmt(SectDist, "0.000") & "MT"
            arrHGZFile(intN) = arrHGZFile(intN) & Trim(Fmt(diff, "#0.00000"))

        Else

            arrHGZFile(intN) = Fmt(TL, "000000") & "*42*" & strCol & Fmt(intBS2, "0000") & Fmt(intBS1, "0000")
            arrHGZFile(intN) = arrHGZFile(intN) & Fmt3(Telescope, 1) & strRodBeingRead & strLastRod & Space(25)
            arrHGZFile(intN) = arrHGZFile(intN) & "KM" & Fmt(SectDist, "0.000") & "MT"
            arrHGZFile(intN) = arrHGZFile(intN) & Trim(Fmt(-diff, "#0.00000"))

        End If

        intN = intN + 1
        TL = TL + 10

        ' The *43* record always uses the BS1, BS2 order, whatever the parity.
        arrHGZFile(intN) = Fmt(TL, "000000") & "*43*" & strCol & Fmt(intBS1, "0000") & Fmt(intBS2, "0000") & strRodBeingRead

        intN = intN + 1
        TL = TL + 10

        ' The job line is re-appended last, so the array again ends with the job code.
        arrHGZFile(intN) = Fmt(TL, "000000") & JobCode


        ' Clearing ErrMsg here is how the caller tells success from failure.
        ErrMsg = ""
        Exit Sub

        '-------------------------------------------------------------------------------

RiverCrossingErr:

        ' FileClose with no arguments closes every open file, including an inst.dat left open
        ' mid-scan.
        FileClose()
        ' A GoTo jump with no raised error leaves Err.Description empty, so only the preset
        ' message then remains.
        ErrMsg = "" & Err.Description & vbNewLine & ErrMsg
        Call SaveErrorInfo(Err.Description, ErrMsg, "modTranslate", "RiverCrossing")

    End Sub

End Module
