Partial Module modTransLate

    ''' <summary>
    ''' Converts one raw Zeiss/Trimble file into leveling records in two passes over the same
    ''' array. The first pass collects each line's start temperature and weather codes. The second
    ''' pass writes the P, I, C, B, S and E records. "For M5" records keep their fields from column
    ''' 22 and older records from column 9, so every field is read at two sets of columns.
    ''' ErrMsg is empty on success. A non-empty ErrMsg means the sub stopped early; LvlFile then
    ''' keeps whatever records were already written.
    ''' </summary>
    Public Sub ZeissToLvl(ByRef RawFile As String, ByRef LvlFile As String, ByRef ErrFile As String, ByRef blnTemp As Boolean, ByRef ErrMsg As String)
        'Arrays to match observer numbers from Observers.txt to observer heights and initials.
        '   arrObsHt contains observers' heights.
        '   initials contains the first letters of observers' names.

        Dim blnObsWritten As Short
        ' Backsight values of the current setup: the first reading, its distance, its count and
        ' its standard deviation (scaled by 1000 when read). The matching fs variables hold the
        ' foresight. The variables ending in 2 hold the second reading that the BFFB and aBFFB
        ' methods take of each sight; the BF branch sets them to 0.
        Dim bsDist1 As Single
        Dim bsSDev1 As Single
        Dim bsCount1 As Short
        Dim bsRead1 As Double
        Dim bsRead2 As Double
        Dim checkDist3 As Boolean
        Dim blnFieldRej As Boolean
        Dim flagColAppl As Short
        Dim flagWriteColl As Short
        ' Tangent of the collimation angle times 1000. It is taken either from an "Adjustment"
        ' line in the raw data or from a value in seconds that the user types, and it is handed to
        ' PrintCRec.
        Dim tanColErr As Double
        ' Running elevation difference of the current line of levels. Each Start-Line resets it to
        ' 0, each setup adds backsight minus foresight, and a "Z" reading line can replace it
        ' outright. PrintERec receives its final value.
        Dim elevDiff As Double
        Dim endTemp As Single
        Dim fsDist1 As Single
        Dim fsSDev1 As Single
        Dim fsCount1 As Short
        Dim fsRead2 As Double
        Dim fsRead1 As Double
        Dim intIPointCntr As Integer
        ' Height of the instrument relative to the start of the line: elevDiff plus the backsight.
        ' Subtracting the foresight from it gives the new elevDiff.
        Dim instElev As Double
        Dim flagWriteInst As Short
        Dim flagMultStadBS As Short
        Dim countLowerTemp As Short
        Dim countUpperTemp As Short
        ' Rod-on-mark code of the current line. It is read from the lines after Start-Line or
        ' End-Line and passed to PrintERec.
        Dim intRodOnMk As Short
        Dim intRodNum As Short
        Dim flagWriteINote As Short
        ' Point number of the latest reading or Start-Line. The E record receives whatever value
        ' it holds when the line ends.
        Dim intTRNumNow As Short
        Dim sumLowerTemp As Double
        Dim sumUpperTemp As Double
        ' Sums of the first backsight and first foresight distances over the current line. The E
        ' record receives their difference and their total, and every E record resets them.
        Dim bsDistSum As Single
        Dim fsDistSum As Single
        ' Temperatures from the most recent "33." line; both are written into every S record.
        Dim upperTemp As Single
        Dim lowerTemp As Single
        Dim b As Double
        Dim arrFile() As String
        Dim arrKD() As String
        ' Both arrays are indexed by the three-digit observer number from Observers.txt, so slots
        ' 0 to 999 exist. Slots with no matching line hold Nothing, and a lookup of such a slot
        ' yields an empty height or initials.
        Dim initials(999) As String
        Dim arrObsHt(999) As String
        Dim bsSDev2 As Single
        Dim bsCount2 As Short
        Dim strRbTime As String = ""
        Dim strBSTime As String = ""
        Dim strNextLine As String = ""
        Dim strStation As String = ""
        ' Passed to GetInstData together with the instrument serial, and set from the run date by
        ' CnvDt2 on date lines.
        Dim dtRun As Date = Today
        Dim intObsFile As Short
        Dim tRecNumb As Short
        Dim intTapeRec As Short
        Dim fsSDev2 As Single
        Dim fsCount2 As Short
        Dim strRfTime As String = ""
        Dim blnCheckF2 As Short
        Dim strFSTime As String = ""
        Dim intObs As Integer
        Dim iPoints As Integer
        Dim strInst As String = ""
        Dim strDate0 As String = ""
        Dim strLOrder As String = ""
        Dim strObsInit As String = ""
        Dim strObsHt As String = ""
        Dim strRunDate As String = ""
        Dim strMethod As String = ""
        Dim strLineTime As String = ""
        Dim strSetupDesc As String = ""
        Dim strRawLine As String = ""
        Dim strRod As String = ""
        ' Setup counter within the current line of levels. In the "For M5" branch it starts at 1
        ' and counts up after each S record, and its odd or even value fixes the sighting order in
        ' aBF and aBFFB. In the older layout it starts at 0 and counts up before each S record.
        Dim intRodIntv As Short
        Dim flagMultBS As Short
        ' Only a file with more than 1000 Start-Line records pushes intRodNum past the upper
        ' bound. Such an index raises an out-of-range error, which On Error sends to trap_err.
        Dim sglStartTemp(1000) As Single
        Dim strWeather(1000) As String
        Dim strFileType As String = ""
        Dim intSunCode As Short
        Dim strTempScale As String = ""
        Dim strSkip As String = ""
        Dim strSkipBS As String = ""
        Dim intWindCode As Short

        ' Both arrays start with a single element before FTA and RemBlanksInArray receive them.
        ReDim arrFile(0)
        ReDim arrKD(0)

        ' From here on, any runtime error jumps to trap_err. Examples are an index past the end of
        ' arrKD, an observer number that Val turns negative, or a collimation entry that CDbl
        ' cannot convert.
        On Error GoTo trap_err
        ErrMsg = ""

        ' FreeFile returns a file number not in use, so Observers.txt does not clash with the
        ' output files opened later.
        intObsFile = FreeFile()

        ' A copy of Observers.txt in the current directory takes precedence over the one in
        ' SupportFilePath.
        If My.Computer.FileSystem.FileExists("Observers.txt") Then
            FileOpen(intObsFile, "Observers.txt", OpenMode.Input)
        Else
            FileOpen(intObsFile, SupportFilePath & "Observers.txt", OpenMode.Input)
        End If

        ' Each line fills the slot named by its number. A later line with the same number
        ' overwrites the earlier one.
        Do Until EOF(intObsFile)
            strRawLine = LineInput(intObsFile)
            ' Columns 1 to 3 hold the observer number, 5 to 8 the height and from 10 the
            ' name. A three-digit number indexes the 0 to 999 slots. A non-numeric number
            ' gives 0, so that line lands in slot 0.
            intObs = CInt(Val(Left(strRawLine, 3)))
            arrObsHt(intObs) = Mid(strRawLine, 5, 4)
            ' The initials are built from the name with GetFirstLetters. The header branches
            ' compare typed abbreviations against them to find the observer's height.
            initials(intObs) = GetFirstLetters(Mid(strRawLine, 10))
        Loop

        ' The observer file is closed before the raw file is read, so a failure in FTA leaves no
        ' file open.
        FileClose(intObsFile)

        ' FTA reads RawFile into arrFile. An error message from it ends the sub before either
        ' output file is opened, so LvlFile and ErrFile stay untouched.
        FTA(RawFile, arrFile, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub

        ' arrKD receives the lines of arrFile with blank lines removed. Both passes and every
        ' look-ahead index work on arrKD.
        RemBlanksInArray(arrFile, arrKD, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        'Blank lines at end of simple levels.
        iPoints = UBound(arrKD)
        ReDim Preserve arrKD(iPoints + 4)

        'Rewrite "For M5" lines without leading zero on instrument height
        '  as required for looping with subs.
        For iPoints = LBound(arrKD) To UBound(arrKD)
            ' Inserting a space after column 10 moves everything from column 11 one place to the
            ' right. The "|" at 16 goes to 17, so these lines share the columns that the rest of
            ' the "For M5" code reads, such as the record type at 18 to 19.
            If Left(arrKD(iPoints), 6) = "For M5" _
            And Mid(arrKD(iPoints), 16, 1) = "|" Then
                arrKD(iPoints) = Left(arrKD(iPoints), 10) & " " & Mid(arrKD(iPoints), 11)
            End If

            ' The first pass works on a copy of the line. strRawLine may later be pointed at the
            ' fourth line after Start-Line while arrKD stays as it is.
            strRawLine = arrKD(iPoints)

            If InStr(1, strRawLine, "Start-Line") > 1 Then

                ' At least one Start-Line is needed. Without one, the check after this loop shows
                ' a message and leaves before any output file is created.
                checkDist3 = True

                'Is it a "For M5" record or an older record?
                If Left(strRawLine, 3) = "For" Then
                    ' The method code decides how the second pass pairs backsight and foresight
                    ' lines: BF, BFFB, aBF or aBFFB. After this pass it holds the method of the
                    ' last line, and the second pass sets it again at each Start-Line.
                    strMethod = Trim(Mid(strRawLine, 38, 5))
                Else
                    strMethod = Trim(Mid(strRawLine, 25, 5))
                End If

                'Initialize start temperature.
                intRodNum = intRodNum + 1
                ' intRodNum counts lines of levels from 1, and sglStartTemp and strWeather are
                ' indexed by it. The second pass resets it to 0 and increments it at each
                ' Start-Line, so both passes use the same index for the same line. -99 marks a
                ' line with no start temperature found yet. Both arrays hold indexes 0 to 1000.
                sglStartTemp(intRodNum) = -99

                'Get start temperature if entered.
                If Trim(Mid(arrKD(iPoints + 4), 22, 4)) <> "" Then
                    ' The start temperature sits four lines after Start-Line. A blank or
                    ' zero value leaves the -99 marker.
                    strRawLine = arrKD(iPoints + 4)
                    ' Columns 22 to 26 are read as a number. "0" is rejected as well as blank, so
                    ' the -99 marker stays when the instrument stored no temperature.
                    If Trim(Mid(strRawLine, 22, 5)) <> "" _
                    And Trim(Mid(strRawLine, 22, 5)) <> "0" Then
                        sglStartTemp(intRodNum) = Val(Mid(strRawLine, 22, 5))
                    End If
                Else
                    ' This is the older layout, with the start temperature at column 9 of the
                    ' same fourth line.
                    If Trim(Mid(arrKD(iPoints + 4), 9, 4)) <> "" Then
                        strRawLine = arrKD(iPoints + 4)
                        ' In the older layout the value is rejected when Val gives 0, not only
                        ' when the text is "0". "0.0" therefore also keeps the -99 marker.
                        If Trim(Mid(strRawLine, 9, 5)) <> "" _
                        And Val(Trim(Mid(strRawLine, 9, 5))) <> 0 Then
                            sglStartTemp(intRodNum) = Val(Mid(strRawLine, 9, 5))
                        End If
                    End If
                End If

            ElseIf Mid(strRawLine, 9, 4) = "33.." Then
                ' A start temperature from the Start-Line block wins; the 33.. upper temperature is
                ' used only when none was found or it was 0. Val stops at a second dot, so leading
                ' dots are stripped first: Val("..15") is 0, but "15" gives 15.
                If sglStartTemp(intRodNum) = -99 Or sglStartTemp(intRodNum) = 0 Then
                    ' Columns 18 to 22 of an older-layout "33.." line hold the upper temperature.
                    ' Up to three leading dots are dropped before Val; for "..18.", the result is
                    ' "18." and Val gives 18.
                    strSkip = Mid(strRawLine, 18, 5)
                    If Left(strSkip, 1) = "." Then
                        strSkip = Mid(strSkip, 2)
                    End If
                    If Left(strSkip, 1) = "." Then
                        strSkip = Mid(strSkip, 2)
                    End If
                    If Left(strSkip, 1) = "." Then
                        strSkip = Mid(strSkip, 2)
                    End If
                    sglStartTemp(intRodNum) = Val(strSkip)
                End If
                ' blnTemp is ByRef and is never set back to False here. Once any "33.." line is
                ' seen, the caller and every later B and E record get True.
                blnTemp = True

            ElseIf Mid(strRawLine, 22, 4) = "33.." Then
                If sglStartTemp(intRodNum) = -99 Or sglStartTemp(intRodNum) = 0 Then
                    ' "For M5" form of the same line: the marker is at column 22 and the upper
                    ' temperature at 31 to 35, with the same dot stripping.
                    strSkip = Mid(strRawLine, 31, 5)
                    If Left(strSkip, 1) = "." Then
                        strSkip = Mid(strSkip, 2)
                    End If
                    If Left(strSkip, 1) = "." Then
                        strSkip = Mid(strSkip, 2)
                    End If
                    If Left(strSkip, 1) = "." Then
                        strSkip = Mid(strSkip, 2)
                    End If
                    sglStartTemp(intRodNum) = Val(strSkip)
                End If
                blnTemp = True

            ElseIf InStr(1, strRawLine, "End-Line") > 1 _
            And UBound(arrKD) > (iPoints + 3) Then

                'Get weather codes from the lines following End-Line.
                If Left(strRawLine, 6) = "For M5" Then
                    ' A ":" at column 24 of the second line after End-Line means that line
                    ' holds a time, so the two weather-code characters come from the line after
                    ' it.
                    If Mid(arrKD(iPoints + 2), 24, 1) = ":" Then
                        strWeather(intRodNum) = Mid(arrKD(iPoints + 3), 22, 2)
                    Else
                        strWeather(intRodNum) = Mid(arrKD(iPoints + 2), 22, 2)
                    End If
                Else
                    ' Older layout: the weather pair always sits at columns 9 and 10 of the second
                    ' line after End-Line.
                    strWeather(intRodNum) = Mid(arrKD(iPoints + 2), 9, 2)
                End If
            End If

        Next iPoints
        'End of loop to get line info.

        If checkDist3 = False Then
            ' This exit leaves ErrMsg empty and opens neither output file.
            MsgBox("Not a valid raw Zeiss file." & vbCrLf & "'Start-Line' expected within file.", vbCritical, "Translate Raw Zeiss/Trimble File")
            Exit Sub
        End If

        ' The accession number from the data-set form, with "L" in front. Fmt3 fits it to eight
        ' characters in the P record.
        strLOrder = "L" & frmDataSet.txtAccession.Text

        tRecNumb = FreeFile()
        ' Output mode creates LvlFile or empties an existing one, so a failed run can leave it
        ' holding only part of the records.
        FileOpen(tRecNumb, LvlFile, OpenMode.Output) '<--Create file for output!

        'Open error file.
        intTapeRec = FreeFile()
        ' The error file collects notes such as missing initials, invalid temperature codes and
        ' multiple backsights. It is opened alongside LvlFile, and FileClose() closes both
        ' together.
        FileOpen(intTapeRec, ErrFile, OpenMode.Output) '<--Create file for output!

        ' -1 means the weather codes of the current line are not known yet. They are filled from
        ' strWeather at the first backsight of the line.
        intWindCode = -1
        intSunCode = -1
        ' The second pass increments intRodNum at each Start-Line just as the first pass did. Line
        ' n of the file therefore reads sglStartTemp(n) and strWeather(n).
        intRodNum = 0
        ' The first line of the file starts with setup 1, matching the reset that each E record
        ' makes.
        intRodIntv = 1

        For iPoints = LBound(arrKD) To UBound(arrKD)
            strRawLine = arrKD(iPoints)

            ' intIPointCntr counts the lines handled. Branches that consume extra lines add to it,
            ' but several skips do not, so it only roughly follows the array index. The
            ' multiple-backsight note in the error file quotes it.
            intIPointCntr = intIPointCntr + 1

            If Left(strRawLine, 6) = "For M5" Then

                ' Columns 18 to 19 name the record type of a "For M5" line. KD holds readings, TO
                ' holds text such as headers, dates and notes, and PI and TI are ignored.
                Select Case Mid(strRawLine, 18, 2)

                    Case "KD"

                        ' When aBFFB data holds "Station repeated" four lines ahead, the whole
                        ' four-line setup is skipped. The loop's Next then moves past it, so its
                        ' readings are neither summed nor written.
                        If strMethod = "aBFFB" _
                        And Mid(arrKD(iPoints + 4), 22, 16) = "Station repeated" Then
                            'Skip to the next four lines of input record
                            '   if the station was repeated.
                            iPoints = iPoints + 4
                        Else
                            'Ignore lines with no measurement.
                            If Mid(strRawLine, 30, 5) = "#####" Then
                                ' A line of "#####" carries no reading. The jump lands at the end
                                ' of the "For M5" branch, so nothing else is done with this line.
                                GoTo checkIfEndLine
                            End If

                            ' The point number comes from columns 26 to 29, or from 22 to 29 when
                            ' "CP" is at column 33. When "STN" is at column 33, the station name
                            ' is kept and the point number becomes 0.
                            If Mid(strRawLine, 20, 1) = "1" Then
                                'Get point number.
                                intTRNumNow = Val(Trim(Mid(strRawLine, 26, 4)))
                                If Mid(strRawLine, 33, 2) = "CP" Then
                                    intTRNumNow = Val(Mid(strRawLine, 22, 8))
                                ElseIf Mid(strRawLine, 33, 3) = "STN" Then
                                    strStation = Trim(Mid(strRawLine, 22, 8))
                                    intTRNumNow = 0
                                End If

                                ' Before the B record of a line is written, the first reading line
                                ' restarts the setup counter at 1. This keeps odd and even setups
                                ' aligned with the start of each line.
                                If blnObsWritten = 0 And Mid(arrKD(iPoints), 50, 1) = "R" Then
                                    intRodIntv = 1
                                End If

                                ' A reading line still marked "R " has not been assigned yet. The
                                ' code rewrites columns 50 to 51 of the lines ahead to "Rb" or
                                ' "Rf", so later passes of the loop and the offset reads below see
                                ' the roles. For aBFFB, setup 2 (even) gives Rf, Rb, Rb, Rf, while
                                ' setup 3 (odd) gives Rb, Rf, Rf, Rb.
                                If Mid(arrKD(iPoints), 50, 2) = "R " Then
                                    'Mark backsight and foresight lines of the measurement.
                                    If strMethod = "aBFFB" Then
                                        If intRodIntv Mod 2 = 1 Then
                                            Mid(arrKD(iPoints), 50, 2) = "Rb"
                                            Mid(arrKD(iPoints + 1), 50, 2) = "Rf"
                                            Mid(arrKD(iPoints + 2), 50, 2) = "Rf"
                                            Mid(arrKD(iPoints + 3), 50, 2) = "Rb"
                                        Else
                                            Mid(arrKD(iPoints), 50, 2) = "Rf"
                                            Mid(arrKD(iPoints + 1), 50, 2) = "Rb"
                                            Mid(arrKD(iPoints + 2), 50, 2) = "Rb"
                                            Mid(arrKD(iPoints + 3), 50, 2) = "Rf"
                                        End If

                                    ElseIf strMethod = "BFFB" Then
                                        Mid(arrKD(iPoints), 50, 2) = "Rb"
                                        Mid(arrKD(iPoints + 1), 50, 2) = "Rf"
                                        Mid(arrKD(iPoints + 2), 50, 2) = "Rf"
                                        Mid(arrKD(iPoints + 3), 50, 2) = "Rb"
                                    ElseIf strMethod = "BF" Then
                                        Mid(arrKD(iPoints), 50, 2) = "Rb"
                                        Mid(arrKD(iPoints + 1), 50, 2) = "Rf"
                                    End If
                                    ' The Mid statements changed arrKD itself. strRawLine is
                                    ' refreshed so the Rb test below sees the new marker.
                                    strRawLine = arrKD(iPoints)

                                End If

                                ' Only lines marked Rb start a setup. Rf lines are read through
                                ' offsets from the Rb line and are otherwise passed over.
                                If Mid(strRawLine, 50, 2) = "Rb" Then
                                    'A backsight line.
                                    If strMethod = "aBFFB" Then

                                        ' Each "Measurement repeated" check moves the index two
                                        ' lines on, so that the fixed offsets used afterwards
                                        ' address the lines beyond the note. bsRead1 still comes
                                        ' from strRawLine, the line at the original index.
                                        If Mid(arrKD(iPoints + 1), 22, 20) = "Measurement repeated" Then
                                            iPoints = iPoints + 2
                                        End If

                                        'Get first backsight reading.
                                        bsRead1 = Val(Mid(strRawLine, 53, 14))
                                        ' Reading-line layout: the reading is at columns 53 to 66,
                                        ' the distance at 76 to 89, the count at 44 and the
                                        ' standard deviation at 106 to 112. The factor 1000 turns
                                        ' a deviation of 0.00012 into 0.12.
                                        bsDist1 = Val(Mid(strRawLine, 76, 14))
                                        bsCount1 = Val(Mid(strRawLine, 44, 1))
                                        bsSDev1 = Val(Mid(strRawLine, 106, 7)) * 1000
                                        ' A time with colons at columns 38 and 41 is taken from 36
                                        ' to 43 without its colons, so "10:15:30" becomes
                                        ' "101530". Without that pattern, the previous setup's
                                        ' time stays.
                                        If Mid(strRawLine, 38, 1) = ":" And Mid(strRawLine, 41, 1) = ":" Then
                                            strBSTime = Mid(strRawLine, 36, 8)
                                            strBSTime = Replace(strBSTime, ":", "")
                                        End If

                                        ' In an odd setup the order is B F F B: the foresights sit
                                        ' one and two lines on and the second backsight three
                                        ' lines on. Afterwards the index is moved to the last of
                                        ' the four lines.
                                        If intRodIntv Mod 2 = 1 Then

                                            If Mid(arrKD(iPoints + 2), 22, 20) = "Measurement repeated" Then
                                                iPoints = iPoints + 2
                                            End If

                                            'Get two foresights from second and third lines.
                                            fsRead1 = Val(Mid(arrKD(iPoints + 1), 53, 14))
                                            ' The foresight time is taken only in this pattern.
                                            ' fsRead2 reuses fsDist1 as the distance, because only
                                            ' first distances are summed.
                                            fsDist1 = Val(Mid(arrKD(iPoints + 1), 76, 14))
                                            fsCount1 = Val(Mid(arrKD(iPoints + 1), 44, 1))
                                            fsSDev1 = Val(Mid(arrKD(iPoints + 1), 106, 7)) * 1000

                                            If Mid(arrKD(iPoints + 1), 38, 1) = ":" And Mid(arrKD(iPoints + 1), 41, 1) = ":" Then
                                                strFSTime = Mid(arrKD(iPoints + 1), 36, 8)
                                                strFSTime = Replace(strFSTime, ":", "")
                                            End If

                                            If Mid(arrKD(iPoints + 3), 22, 20) = "Measurement repeated" Then
                                                iPoints = iPoints + 2
                                            End If

                                            ' After any skip above, offset +2 is the second
                                            ' foresight line of the setup.
                                            fsRead2 = Val(Mid(arrKD(iPoints + 2), 53, 14))
                                            fsCount2 = Val(Mid(arrKD(iPoints + 2), 44, 1))
                                            fsSDev2 = Val(Mid(arrKD(iPoints + 2), 106, 7)) * 1000

                                            'Get second backsight reading.
                                            If Mid(arrKD(iPoints + 4), 22, 20) = "Measurement repeated" Then
                                                iPoints = iPoints + 2
                                            End If
                                            ' The second backsight closes the odd setup. The +3
                                            ' step below leaves the index on it, so the
                                            ' temperature search starts there.
                                            bsRead2 = Val(Mid(arrKD(iPoints + 3), 53, 14))
                                            bsCount2 = Val(Mid(arrKD(iPoints + 3), 44, 1))
                                            bsSDev2 = Val(Mid(arrKD(iPoints + 3), 106, 7)) * 1000
                                            iPoints = iPoints + 3

                                        Else
                                            'Foresight is on the previous line
                                            'or on the third previous line if the measurement was repeated.
                                            If Mid(arrKD(iPoints - 1), 22, 20) = "Measurement repeated" Then
                                                ' In an even setup the order is F B B F. The current
                                                ' Rb is the second line, so the first foresight is
                                                ' the line before it, or three lines back when that
                                                ' line is a repeat note.
                                                fsRead1 = Val(Mid(arrKD(iPoints - 3), 53, 14))
                                                fsDist1 = Val(Mid(arrKD(iPoints - 3), 76, 14))
                                                fsCount1 = Val(Mid(arrKD(iPoints - 3), 44, 1))
                                                fsSDev1 = Val(Mid(arrKD(iPoints - 3), 106, 7)) * 1000
                                            Else
                                                fsRead1 = Val(Mid(arrKD(iPoints - 1), 53, 14))
                                                fsDist1 = Val(Mid(arrKD(iPoints - 1), 76, 14))
                                                fsCount1 = Val(Mid(arrKD(iPoints - 1), 44, 1))
                                                fsSDev1 = Val(Mid(arrKD(iPoints - 1), 106, 7)) * 1000
                                            End If

                                            If Mid(arrKD(iPoints - 1), 38, 1) = ":" And Mid(arrKD(iPoints - 1), 41, 1) = ":" Then
                                                strFSTime = Mid(arrKD(iPoints - 1), 36, 8)
                                                strFSTime = Replace(strFSTime, ":", "")
                                            End If

                                            If Mid(arrKD(iPoints + 2), 22, 20) = "Measurement repeated" Then
                                                iPoints = iPoints + 2
                                            End If

                                            ' Even setup: the second backsight follows directly,
                                            ' and the second foresight is one line later.
                                            bsRead2 = Val(Mid(arrKD(iPoints + 1), 53, 14))
                                            bsCount2 = Val(Mid(arrKD(iPoints + 1), 44, 1))
                                            bsSDev2 = Val(Mid(arrKD(iPoints + 1), 106, 7)) * 1000

                                            If Mid(arrKD(iPoints + 3), 22, 20) = "Measurement repeated" Then
                                                iPoints = iPoints + 2
                                            End If

                                            fsRead2 = Val(Mid(arrKD(iPoints + 2), 53, 14))
                                            fsCount2 = Val(Mid(arrKD(iPoints + 2), 44, 1))
                                            fsSDev2 = Val(Mid(arrKD(iPoints + 2), 106, 7)) * 1000
                                            ' The index ends on the closing foresight of the even
                                            ' setup, ready for the temperature search.
                                            iPoints = iPoints + 2
                                        End If

                                        If Mid(arrKD(iPoints + 1), 22, 16) = "Station repeated" Then
                                            'Station is repeated; totals are not changed.
                                        Else
                                            'Average the two readings of each sight.
                                            instElev = elevDiff + (bsRead1 + bsRead2) / 2
                                            ' Example of the averaging: with elevDiff 0 and
                                            ' backsights 1.5000 and 1.5002, instElev is 1.5001;
                                            ' foresights 0.8000 and 0.8004 then make elevDiff
                                            ' 0.6999.
                                            elevDiff = instElev - (fsRead1 + fsRead2) / 2
                                            ' Only the first distance of each sight is added to
                                            ' the sums.
                                            bsDistSum = bsDistSum + bsDist1
                                            fsDistSum = fsDistSum + fsDist1
                                            ' SDev2 receives both deviations with their counts,
                                            ' and its result replaces the first deviation. The
                                            ' counts are then added, so the S record carries the
                                            ' combined count.
                                            bsSDev1 = SDev2(bsSDev1, bsCount1, bsSDev2, bsCount2)
                                            fsSDev1 = SDev2(fsSDev1, fsCount1, fsSDev2, fsCount2)
                                            bsCount1 = bsCount1 + bsCount2
                                            fsCount1 = fsCount1 + fsCount2
                                        End If

                                    Else

                                        If strMethod = "aBF" Then

                                            ' In aBF each sight is read once. Whether the
                                            ' foresight comes after or before this backsight
                                            ' depends on whether the setup number is odd or even.
                                            If Mid(arrKD(iPoints + 1), 22, 20) = "Measurement repeated" Then
                                                iPoints = iPoints + 2
                                            End If

                                            bsRead1 = Val(Mid(strRawLine, 53, 14))
                                            bsDist1 = Val(Mid(strRawLine, 76, 14))
                                            bsCount1 = Val(Mid(strRawLine, 44, 1))
                                            bsSDev1 = Val(Mid(strRawLine, 106, 7)) * 1000
                                            If Mid(strRawLine, 38, 1) = ":" And Mid(strRawLine, 41, 1) = ":" Then
                                                strBSTime = Mid(strRawLine, 36, 8)
                                                strBSTime = Replace(strBSTime, ":", "")
                                            End If

                                            ' An odd setup reads B then F. The repeat check looks
                                            ' two lines ahead because the foresight follows the
                                            ' current line.
                                            If intRodIntv Mod 2 = 1 Then
                                                'Foresight is on the next line.

                                                If Mid(arrKD(iPoints + 2), 22, 20) = "Measurement repeated" Then
                                                    iPoints = iPoints + 2
                                                End If

                                                fsRead1 = Val(Mid(arrKD(iPoints + 1), 53, 14))
                                                fsDist1 = Val(Mid(arrKD(iPoints + 1), 76, 14))
                                                fsCount1 = Val(Mid(arrKD(iPoints + 1), 44, 1))
                                                fsSDev1 = Val(Mid(arrKD(iPoints + 1), 106, 7)) * 1000
                                                If Mid(arrKD(iPoints + 1), 38, 1) = ":" And Mid(arrKD(iPoints + 1), 41, 1) = ":" Then
                                                    strFSTime = Mid(arrKD(iPoints + 1), 36, 8)
                                                    strFSTime = Replace(strFSTime, ":", "")
                                                End If

                                            Else
                                                'Foresight is on the previous line.

                                                If Mid(arrKD(iPoints - 1), 22, 20) = "Measurement repeated" Then
                                                    ' An even setup reads F then B. The foresight is the
                                                    ' previous line, or three lines back when the
                                                    ' previous line is a repeat note.
                                                    fsRead1 = Val(Mid(arrKD(iPoints - 3), 53, 14))
                                                    fsDist1 = Val(Mid(arrKD(iPoints - 3), 76, 14))
                                                    fsCount1 = Val(Mid(arrKD(iPoints - 3), 44, 1))
                                                    fsSDev1 = Val(Mid(arrKD(iPoints - 3), 106, 7)) * 1000
                                                Else
                                                    fsRead1 = Val(Mid(arrKD(iPoints - 1), 53, 14))
                                                    fsDist1 = Val(Mid(arrKD(iPoints - 1), 76, 14))
                                                    fsCount1 = Val(Mid(arrKD(iPoints - 1), 44, 1))
                                                    fsSDev1 = Val(Mid(arrKD(iPoints - 1), 106, 7)) * 1000
                                                End If
                                                If Mid(arrKD(iPoints - 1), 38, 1) = ":" And Mid(arrKD(iPoints - 1), 41, 1) = ":" Then
                                                    strFSTime = Mid(arrKD(iPoints - 1), 36, 8)
                                                    strFSTime = Replace(strFSTime, ":", "")
                                                End If
                                            End If

                                            ' Single readings are used directly, with no
                                            ' averaging.
                                            instElev = elevDiff + bsRead1
                                            elevDiff = instElev - fsRead1

                                            bsDistSum = bsDistSum + bsDist1
                                            fsDistSum = fsDistSum + fsDist1
                                        Else

                                            Select Case strMethod
                                                Case "BF"
                                                    'Regular backsights.

                                                    Do
                                                        ' Starting at the current line, readings are taken
                                                        ' until a line without "#####" at column 30 is
                                                        ' reached. A count of 0 is raised to 1, so the S
                                                        ' record never shows a zero count for a single
                                                        ' reading.
                                                        bsRead1 = Val(Mid(arrKD(iPoints), 53, 14))
                                                        bsDist1 = Val(Mid(arrKD(iPoints), 76, 14))
                                                        bsCount1 = Val(Mid(arrKD(iPoints), 44, 1))
                                                        If bsCount1 = 0 Then
                                                            bsCount1 = 1
                                                        End If
                                                        bsSDev1 = Val(Mid(arrKD(iPoints), 106, 7)) * 1000
                                                        ' BF takes no second reading, and the S record
                                                        ' receives 0 for it.
                                                        bsRead2 = 0
                                                        If Mid(arrKD(iPoints), 38, 1) = ":" And Mid(arrKD(iPoints), 41, 1) = ":" Then
                                                            strBSTime = Mid(arrKD(iPoints), 36, 8)
                                                            strBSTime = Replace(strBSTime, ":", "")
                                                        End If

                                                        If Mid(arrKD(iPoints), 30, 5) <> "#####" Then Exit Do
                                                        iPoints = iPoints + 1
                                                    Loop

                                                    ' The loop scans forward for the next line marked Rf
                                                    ' that carries a measurement. If none is found
                                                    ' before the end, the index leaves the array and the
                                                    ' error handler ends the sub.
                                                    Do
                                                        iPoints = iPoints + 1
                                                        If Mid(arrKD(iPoints), 50, 2) = "Rf" Then
                                                            fsRead1 = Val(Mid(arrKD(iPoints), 53, 14))
                                                            fsDist1 = Val(Mid(arrKD(iPoints), 76, 14))
                                                            fsCount1 = Val(Mid(arrKD(iPoints), 44, 1))
                                                            If fsCount1 = 0 Then
                                                                fsCount1 = 1
                                                            End If
                                                            fsSDev1 = Val(Mid(arrKD(iPoints), 106, 7)) * 1000
                                                            fsRead2 = 0
                                                            If Mid(arrKD(iPoints), 38, 1) = ":" And Mid(arrKD(iPoints), 41, 1) = ":" Then
                                                                strFSTime = Mid(arrKD(iPoints), 36, 8)
                                                                strFSTime = Replace(strFSTime, ":", "")
                                                            End If
                                                            If Mid(arrKD(iPoints), 30, 5) <> "#####" Then Exit Do
                                                        End If
                                                    Loop

                                                    ' The index is left on the foresight line, so the
                                                    ' temperature search below starts from there.
                                                    instElev = elevDiff + bsRead1
                                                    elevDiff = instElev - fsRead1
                                                    bsDistSum = bsDistSum + bsDist1
                                                    fsDistSum = fsDistSum + fsDist1

                                                ' BFFB always uses the B F F B order, like an odd
                                                ' aBFFB setup, whatever the setup number.
                                                Case "BFFB"
                                                    'Regular backsight with two foresights.

                                                    If Mid(arrKD(iPoints + 1), 22, 20) = "Measurement repeated" Then
                                                        iPoints = iPoints + 2
                                                    End If

                                                    ' The first backsight comes from the original line.
                                                    ' The repeat skip above only shifts where the
                                                    ' following offsets point.
                                                    bsRead1 = Val(Mid(strRawLine, 53, 14))
                                                    bsDist1 = Val(Mid(strRawLine, 76, 14))
                                                    bsCount1 = Val(Mid(strRawLine, 44, 1))
                                                    bsSDev1 = Val(Mid(strRawLine, 106, 7)) * 1000

                                                    If Mid(strRawLine, 38, 1) = ":" And Mid(strRawLine, 41, 1) = ":" Then
                                                        strBSTime = Mid(strRawLine, 36, 8)
                                                        strBSTime = Replace(strBSTime, ":", "")
                                                    End If

                                                    'Get first foresight.
                                                    If Mid(arrKD(iPoints + 2), 22, 20) = "Measurement repeated" Then
                                                        iPoints = iPoints + 2
                                                    End If
                                                    fsRead1 = Val(Mid(arrKD(iPoints + 1), 53, 14))
                                                    fsDist1 = Val(Mid(arrKD(iPoints + 1), 76, 14))
                                                    fsCount1 = Val(Mid(arrKD(iPoints + 1), 44, 1))
                                                    fsSDev1 = Val(Mid(arrKD(iPoints + 1), 106, 7)) * 1000

                                                    If Mid(arrKD(iPoints + 1), 38, 1) = ":" And Mid(arrKD(iPoints + 1), 41, 1) = ":" Then
                                                        strFSTime = Mid(arrKD(iPoints + 1), 36, 8)
                                                        strFSTime = Replace(strFSTime, ":", "")
                                                    End If

                                                    'Get second foresight.
                                                    If Mid(arrKD(iPoints + 3), 22, 20) = "Measurement repeated" Then
                                                        iPoints = iPoints + 2
                                                    End If
                                                    ' Offset +2 after any skips is the second foresight;
                                                    ' it keeps fsDist1 as the distance.
                                                    fsRead2 = Val(Mid(arrKD(iPoints + 2), 53, 14))
                                                    fsCount2 = Val(Mid(arrKD(iPoints + 2), 44, 1))
                                                    fsSDev2 = Val(Mid(arrKD(iPoints + 2), 106, 7)) * 1000

                                                    'Get second backsight.
                                                    If Mid(arrKD(iPoints + 4), 22, 20) = "Measurement repeated" Then
                                                        iPoints = iPoints + 2
                                                    End If
                                                    bsRead2 = Val(Mid(arrKD(iPoints + 3), 53, 14))
                                                    bsCount2 = Val(Mid(arrKD(iPoints + 3), 44, 1))
                                                    bsSDev2 = Val(Mid(arrKD(iPoints + 3), 106, 7)) * 1000
                                                    ' The index ends on the second backsight, the last
                                                    ' line of the setup.
                                                    iPoints = iPoints + 3

                                                    'Average the two readings of each sight.
                                                    instElev = elevDiff + (bsRead1 + bsRead2) / 2
                                                    elevDiff = instElev - (fsRead1 + fsRead2) / 2

                                                    bsDistSum = bsDistSum + bsDist1
                                                    fsDistSum = fsDistSum + fsDist1
                                                    bsSDev1 = SDev2(bsSDev1, bsCount1, bsSDev2, bsCount2)
                                                    fsSDev1 = SDev2(fsSDev1, fsCount1, fsSDev2, fsCount2)
                                                    bsCount1 = bsCount1 + bsCount2
                                                    fsCount1 = fsCount1 + fsCount2
                                            End Select
                                        End If

                                    End If

                                    'Move to the temperature line of the measurement.
                                    If Mid(arrKD(iPoints), 22, 3) = "33." Then
                                        'Already on the temperature line.
                                    ElseIf Mid(arrKD(iPoints + 1), 22, 3) = "33." Then
                                        ' The search looks at the current line and up to four
                                        ' lines ahead for a "33." temperature line and moves the
                                        ' index onto it. If none is found, the index stays put and
                                        ' the temperatures of the previous setup remain.
                                        iPoints = iPoints + 1
                                    ElseIf Mid(arrKD(iPoints + 2), 22, 3) = "33." Then
                                        iPoints = iPoints + 2
                                    ElseIf Mid(arrKD(iPoints + 3), 22, 3) = "33." Then
                                        iPoints = iPoints + 3
                                    ElseIf Mid(arrKD(iPoints + 4), 22, 3) = "33." Then
                                        iPoints = iPoints + 4
                                    End If

                                    'Get lower and upper temperatures.
                                    If Mid(arrKD(iPoints), 22, 3) = "33." Then
                                        ' The lower temperature is at columns 25 to 30 and the
                                        ' upper at 31 to 36. Up to three leading dots are removed
                                        ' so Val can read the number; "..18.5" becomes "18.5".
                                        strSkipBS = Mid(arrKD(iPoints), 25, 6)
                                        If Left(strSkipBS, 1) = "." Then
                                            strSkipBS = Mid(strSkipBS, 2)
                                        End If
                                        If Left(strSkipBS, 1) = "." Then
                                            strSkipBS = Mid(strSkipBS, 2)
                                        End If
                                        If Left(strSkipBS, 1) = "." Then
                                            strSkipBS = Mid(strSkipBS, 2)
                                        End If
                                        lowerTemp = Val(strSkipBS)

                                        strSkip = Mid(arrKD(iPoints), 31, 6)
                                        If Left(strSkip, 1) = "." Then
                                            strSkip = Mid(strSkip, 2)
                                        End If
                                        If Left(strSkip, 1) = "." Then
                                            strSkip = Mid(strSkip, 2)
                                        End If
                                        If Left(strSkip, 1) = "." Then
                                            strSkip = Mid(strSkip, 2)
                                        End If
                                        upperTemp = Val(strSkip)
                                        ' endTemp keeps the upper temperature of the last
                                        ' setup. The E record uses it unless the End-Line
                                        ' block supplies a value.
                                        endTemp = upperTemp
                                        ' These sums and counts feed the average temperatures in
                                        ' the E record.
                                        sumLowerTemp = sumLowerTemp + lowerTemp
                                        sumUpperTemp = sumUpperTemp + upperTemp
                                        countLowerTemp = countLowerTemp + 1
                                        countUpperTemp = countUpperTemp + 1
                                    End If

                                    'Print instrument header record.
                                    If flagWriteINote = 1 Then
                                        ' When no date line has been seen, the user is asked for
                                        ' the running date. Cancelling the box returns "", so the
                                        ' records are then written with an empty date.
                                        If strRunDate = "" Then
                                            strRunDate = InputBox("Enter date of running YYMMDD", "Translate Zeiss/Trimble Raw File")
                                            strDate0 = strRunDate
                                        End If
                                        If flagWriteInst = 0 Then
                                            If strTempScale = "" Then strTempScale = dlglvldefaults.cboTempScale.Text
                                            PrintIRec(tRecNumb, strObsHt, strTempScale)
                                            flagWriteInst = 1
                                        End If
                                        ' A C record is still pending and no Adjustment line
                                        ' supplied a value, so the user is asked for the
                                        ' collimation in seconds.
                                        If flagWriteColl = 0 Then
                                            'No collimation value stored in the raw data.
                                            strSetupDesc = "Enter collimation value in seconds" & vbCrLf & "for running date " & strRunDate & ":"

                                            ' CDbl fails on an empty or non-numeric entry, and the
                                            ' error handler then ends the sub. Example: 3.6
                                            ' seconds is 0.001 degrees, about 1.745E-05 radians,
                                            ' and its tangent times 1000 is about 0.01745.
                                            tanColErr = CDbl(InputBox(strSetupDesc, "Translate Zeiss/Trimble Raw File"))
                                            tanColErr = Deg2Rad(tanColErr / 3600)
                                            tanColErr = Math.Tan(tanColErr) * 1000
                                            If strTempScale = "" Then strTempScale = dlglvldefaults.cboTempScale.Text
                                            ' The C record takes the start temperature stored for
                                            ' the current line by the first pass, or -99 if none
                                            ' was found.
                                            PrintCRec(tRecNumb, strLineTime, strRunDate, tanColErr, sglStartTemp(intRodNum), strTempScale)
                                            flagWriteColl = 1
                                        End If
                                    End If

                                    'Print beginning record of the line.
                                    If blnObsWritten = 0 Then
                                        ' With OptSunWind checked, the first weather character
                                        ' is the sun code and the second the wind code;
                                        ' otherwise they swap. For "12": checked gives sun 1
                                        ' and wind 2, unchecked gives wind 1 and sun 2.
                                        If intWindCode = -1 Or intSunCode = -1 Then
                                            If dlglvldefaults.OptSunWind.Checked = True Then
                                                intSunCode = Val(Left(strWeather(intRodNum), 1))
                                                intWindCode = Val(Mid(strWeather(intRodNum), 2, 1))
                                            Else
                                                intWindCode = Val(Left(strWeather(intRodNum), 1))
                                                intSunCode = Val(Mid(strWeather(intRodNum), 2, 1))
                                            End If
                                        End If

                                        ' Without initials from a header, the observer typed in
                                        ' the defaults dialog is used.
                                        If strObsInit = "" Then
                                            strObsInit = dlglvldefaults.txtObserver.Text
                                        End If

                                        ' If no line time is known yet, the time of the first
                                        ' backsight is used. That time is six digits, while the
                                        ' other line times are four.
                                        If strLineTime = "" Then strLineTime = strBSTime

                                        ' The initials are passed twice, and the start temperature
                                        ' may be the -99 marker. blnObsWritten is set after the
                                        ' call, so each line gets one B record until an E record
                                        ' or Start-Line clears it.
                                        PrintBRec(tRecNumb, strObsInit, strObsInit, intTRNumNow, sglStartTemp(intRodNum), _
                                                  intWindCode, intSunCode, strLineTime, strRunDate, 1, strObsHt, blnTemp)

                                        blnObsWritten = 1
                                    End If

                                    ' flagColAppl is changed only by the older-layout Rb and Rf
                                    ' branches. Here it keeps whatever those branches last left.
                                    If flagColAppl = 1 Then
                                        PrintLine(intTapeRec, "R" & intIPointCntr & "MULTIPLE BACKSIGHT RECORD")
                                        flagMultStadBS = flagMultStadBS + 1
                                    End If

                                    ' The line time follows the latest setup, taking the "hh:mm"
                                    ' at columns 36 to 40 without the colon. The E record
                                    ' therefore gets the last setup's time unless the End-Line
                                    ' lines give one.
                                    If Mid(strRawLine, 38, 1) = ":" And Mid(strRawLine, 41, 1) = ":" Then
                                        strLineTime = Mid(strRawLine, 36, 5)
                                        strLineTime = Replace(strLineTime, ":", "")
                                    End If

                                    ' lowerTemp and upperTemp are not reset per setup. When no
                                    ' 33. line was found, they still hold the previous setup's
                                    ' temperatures.
                                    PrintSRec(tRecNumb, intRodIntv, bsRead1, bsCount1, bsSDev1, bsDist1, fsRead1, fsCount1, fsSDev1, fsDist1, lowerTemp, upperTemp, bsRead2, fsRead2, strBSTime, strFSTime)

                                    'Flag large standard deviations for first order levels.
                                    If gblVOrder = "1" Then
                                        ' blnFieldRej stays set until the next end record is
                                        ' written; PrintERec then clears it through ByRef.
                                        ' After the factor of 1000, 0.15 corresponds to a raw
                                        ' deviation of 0.00015.
                                        If bsSDev1 > 0.15 Or fsSDev1 > 0.15 Then
                                            ' The threshold is applied after the factor of 1000,
                                            ' and it is checked against the combined deviation for
                                            ' two-reading methods.
                                            blnFieldRej = True
                                        End If
                                    End If
                                    ' The counter moves on after the S record. The "For M5" E
                                    ' records pass intRodIntv - 1; after three setups it is 4, so
                                    ' 3 is written.
                                    intRodIntv = intRodIntv + 1

                                Else
                                    ' A reading line without an Rb mark sets the running
                                    ' difference only when it has "Z" at column 96 and no "dz" at
                                    ' 73. The value at columns 99 to 112 then replaces elevDiff.
                                    If Mid(strRawLine, 96, 1) = "Z" And Mid(strRawLine, 73, 2) <> "dz" Then
                                        elevDiff = Val(Mid(strRawLine, 99, 14))
                                    End If
                                End If
                            End If
                        End If

                    ' PI and TI lines carry nothing this translation uses.
                    Case "PI"

                    Case "TI"

                    Case "TO"
                        'Text lines of the line of levels.

                        If Mid(strRawLine, 22, 10) = "Adjustment" Then
                            'Collimation error from the calibration line.

                            If Mid(strRawLine, 50, 2) = "c_" Then

                                ' A dot at column 65 means the value is decimal seconds at 62 to
                                ' 66, converted to radians through degrees. Otherwise columns 59
                                ' to 66 go to DMSToRad.
                                If Mid(strRawLine, 65, 1) = "." Then
                                    b = DegToRad(Val(Mid(strRawLine, 62, 5)) / 3600)
                                Else
                                    b = DMSToRad(Mid(strRawLine, 59, 8))
                                End If

                                ' Scaled like a typed value: the tangent of the angle times 1000.
                                tanColErr = Math.Tan(b) * 1000

                                ' Resetting flagWriteColl after this makes the next header or
                                ' backsight write a C record with the new value.
                                blnColApp = True

                                'Write collimation record again.
                                flagWriteColl = 0

                            End If
                        ElseIf Mid(strRawLine, 22, 21) = "Curva OFF/Refract OFF" _
                        Or Mid(strRawLine, 22, 4) = "9999" Then
                            'Line header.

                            'Reinitialize weather codes.
                            intWindCode = -1
                            intSunCode = -1

                            'Reinitialize variable for writing instrument record.
                            flagWriteInst = 0

                            ' A header needs at least six following lines for initials,
                            ' temperature code, instrument and rods. Closer to the end, the second
                            ' pass stops and the files are closed normally.
                            If iPoints + 6 > UBound(arrKD) Then
                                Exit For
                            End If

                            'Get observer's initials.
                            If Len(Trim(Mid(arrKD(iPoints + 1), 22, 10))) > 0 _
                            And Len(Trim(Mid(arrKD(iPoints + 1), 22, 10))) < 4 Then
                                ' The observer block is read only when the next line holds one to
                                ' three characters at columns 22 to 31. Otherwise the header lines
                                ' are not consumed here, and later passes of the loop handle them
                                ' as ordinary TO lines.
                                iPoints = iPoints + 1
                                strRawLine = arrKD(iPoints)
                                intIPointCntr = intIPointCntr + 1
                                ' Up to three characters at columns 22 to 24 name the observer,
                                ' either as a number or as an abbreviation.
                                strObsInit = Trim(Mid(strRawLine, 22, 3))
                                ' A numeric code indexes the Observers.txt arrays directly. An
                                ' abbreviation with no match leaves strObsHt unchanged from
                                ' the previous header.
                                If IsNumeric(strObsInit) Then
                                    ' "12" indexes slot 12 of both arrays. The initials then come
                                    ' from the observer's name, replacing the number.
                                    strObsHt = arrObsHt(Val(strObsInit))
                                    strObsInit = initials(Val(strObsInit))
                                Else
                                    'Match the abbreviation to the first letters of observers' names.
                                    If Trim(strObsInit) <> "" Then
                                        For intObs = LBound(initials) To UBound(initials)
                                            If initials(intObs) = strObsInit Then
                                                strObsHt = arrObsHt(intObs)
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        ' The missing initials are noted in the error file, and
                                        ' translation continues with the previous height.
                                        PrintLine(intTapeRec, "Observers initials not found.")
                                    End If
                                End If

                                ' The line after the initials holds a one-character temperature
                                ' code at column 22.
                                iPoints = iPoints + 1
                                strRawLine = arrKD(iPoints)
                                intIPointCntr = intIPointCntr + 1

                                'Temperature.
                                If Mid(strRawLine, 22, 1) = "1" Then
                                    ' Code 1 selects Fahrenheit, and codes 0 or 2 select Celsius.
                                    ' Any other character uses the default scale from the dialog.
                                    strTempScale = "F"
                                ElseIf Mid(strRawLine, 22, 1) = "0" _
                                Or Mid(strRawLine, 22, 1) = "2" Then
                                    strTempScale = "C"
                                Else
                                    strTempScale = dlglvldefaults.cboTempScale.Text
                                End If
                                ' The code must be the only non-blank character in columns 22 to
                                ' 33. Anything else is copied to the error file with a note, but
                                ' the scale chosen above is kept.
                                If Len(Trim(Mid(strRawLine, 22, 12))) <> 1 Then
                                    PrintLine(intTapeRec, strRawLine)
                                    PrintLine(intTapeRec, "Invalid temperature code.  One character expected.")
                                End If

                                'Read line for instrument.
                                iPoints = iPoints + 1
                                ' One line between the temperature code and the instrument is
                                ' skipped without being read.
                                intIPointCntr = intIPointCntr + 1
                                iPoints = iPoints + 1
                                strRawLine = arrKD(iPoints)
                                intIPointCntr = intIPointCntr + 1

                                'Validate instrument serial number.
                                If Len(Trim(Mid(strRawLine, 22, 12))) < 6 _
                                Or Len(Trim(Mid(strRawLine, 22, 12))) > 8 Then
                                    ' A serial outside six to eight characters stops the whole
                                    ' translation: ErrMsg is set and the error handler closes the
                                    ' files.
                                    ErrMsg = "Invalid instrument serial number (" & Trim(Mid(strRawLine, 22, 12)) & ").  Six to eight digits expected."
                                    GoTo trap_err
                                Else

                                    ' The first eight characters from column 22 are stored in the
                                    ' first element of IntSerial. GetInstData looks the serial up,
                                    ' fills strInst and dtRun, and reports failure through ErrMsg.
                                    IntSerial(0) = Mid(strRawLine, 22, 8)

                                    GetInstData(IntSerial(0), strInst, dtRun, ErrMsg)

                                    If ErrMsg <> "" Then GoTo trap_err

                                    ' After a successful lookup the defaults dialog shows the
                                    ' serial, plus the characters at 11 to 13 and 78 to 80 of
                                    ' strInst.
                                    dlglvldefaults.txtInstSerial.Text = IntSerial(0)
                                    dlglvldefaults.txtInstCode.Text = Mid(strInst, 11, 3)
                                    dlglvldefaults.txtStadiaF.Text = Mid(strInst, 78, 3)
                                End If

                                'Rod 1 inf.
                                iPoints = iPoints + 1
                                strRawLine = arrKD(iPoints)
                                intIPointCntr = intIPointCntr + 1

                                'Validate rod serial number.
                                If Len(Trim(Mid(strRawLine, 22, 12))) <> 5 Then
                                    ' Each rod serial must be exactly five characters after
                                    ' trimming. Otherwise the translation stops through the error
                                    ' handler.
                                    ErrMsg = "Invalid rod 1 serial number (" & Trim(Mid(strRawLine, 22, 12)) & " )." & _
                                             "  Five digits expected."
                                    GoTo trap_err
                                Else

                                    RodOneSerial(0) = Mid(strRawLine, 22, 8)

                                    ' GetRodData is told which rod (1 or 2) the serial belongs to,
                                    ' and returns its data in strRod. The characters at 11 to 13
                                    ' of strRod fill the rod code field.
                                    GetRodData(RodOneSerial(0), 1, strRod, ErrMsg)

                                    If ErrMsg <> "" Then GoTo trap_err

                                    dlglvldefaults.txtRod1Serial.Text = RodOneSerial(0)
                                    dlglvldefaults.txtRod1Code.Text = Mid(strRod, 11, 3)
                                End If

                                'Rod 2 inf.
                                iPoints = iPoints + 1
                                strRawLine = arrKD(iPoints)
                                intIPointCntr = intIPointCntr + 1

                                'Validate rod serial number.
                                If Len(Trim(Mid(strRawLine, 22, 12))) <> 5 Then
                                    ErrMsg = "Invalid rod 2 serial number (" & Trim(Mid(strRawLine, 22, 12)) & ").  Five digits expected."
                                    GoTo trap_err
                                Else

                                    ' The second rod is validated and looked up exactly as the
                                    ' first.
                                    RodTwoSerial(0) = Mid(strRawLine, 22, 8)

                                    GetRodData(RodTwoSerial(0), 2, strRod, ErrMsg)

                                    If ErrMsg <> "" Then GoTo trap_err

                                    dlglvldefaults.txtRod2Serial.Text = RodTwoSerial(0)
                                    dlglvldefaults.txtRod2Code.Text = Mid(strRod, 11, 3)

                                End If

                                'Print project title if first line in file.
                                If iPoints < 12 Then
                                    ' Only a header near the top of the array writes the P record,
                                    ' so later headers in the same file do not repeat it.
                                    PrintLine(tRecNumb, "P " & Fmt3(strLOrder, 8) & " " & frmDataSet.txtProjTitle.Text)
                                End If

                                If flagWriteInst = 0 Then
                                    PrintIRec(tRecNumb, strObsHt, strTempScale)
                                    flagWriteInst = 1
                                End If

                                If flagWriteColl = 0 Then
                                    ' The header comes before the Start-Line that increments
                                    ' intRodNum, so intRodNum + 1 selects the start temperature
                                    ' the first pass stored for the line about to begin. The
                                    ' value is -99 when that line had none.
                                    PrintCRec(tRecNumb, strLineTime, strRunDate, tanColErr, sglStartTemp(intRodNum + 1), strTempScale)
                                    flagWriteColl = 1
                                End If
                            End If

                        ElseIf Mid(strRawLine, 26, 1) = "." And Mid(strRawLine, 29, 1) = "." _
                        And Mid(strRawLine, 37, 1) = ":" And Mid(strRawLine, 40, 1) = ":" Then
                            'Date and time line.
                            strRunDate = Mid(strRawLine, 24, 2) & Mid(strRawLine, 27, 2) & Mid(strRawLine, 30, 2)
                            ' This form has dots at 26 and 29. Columns 24 to 25, 27 to 28 and 30
                            ' to 31 are joined in file order, and columns 24 to 25 are the last
                            ' two characters of a first field that starts at 22. The time is the
                            ' "hh:mm" at 35 to 39.
                            dtRun = CnvDt2(strRunDate)
                            strLineTime = Mid(strRawLine, 35, 5)
                            strLineTime = Replace(strLineTime, ":", "")

                            If strRunDate <> strDate0 Then
                                flagWriteInst = 0
                                flagWriteColl = 0
                                strDate0 = strRunDate
                            End If

                        ElseIf Mid(strRawLine, 24, 1) = "." And Mid(strRawLine, 27, 1) = "." _
                        And Mid(strRawLine, 37, 1) = ":" And Mid(strRawLine, 40, 1) = ":" Then
                            'Date and time line.
                            strRunDate = Mid(strRawLine, 30, 2) & Mid(strRawLine, 25, 2) _
                            & Mid(strRawLine, 22, 2)
                            ' This form has dots at 24 and 27. It takes columns 30 to 31, then 25
                            ' to 26, then 22 to 23, reversing the field order, and columns 30 to
                            ' 31 are the last two characters of a third field that starts at 28.
                            dtRun = CnvDt2(strRunDate)
                            strLineTime = Mid(strRawLine, 35, 5)
                            strLineTime = Replace(strLineTime, ":", "")

                            If strRunDate <> strDate0 Then
                                flagWriteInst = 0
                                flagWriteColl = 0
                                strDate0 = strRunDate
                            End If
                        ElseIf Mid(strRawLine, 22, 10) = "Start-Line" Then
                            'Beginning of a line of levels.

                            'Print end record of the previous line.
                            If intRodIntv > 1 Then

                                ' Forcing a zero count to 1 makes the average temperatures 0
                                ' instead of a division by zero.
                                If countLowerTemp = 0 Then countLowerTemp = 1
                                If countUpperTemp = 0 Then countUpperTemp = 1

                                ' Example of the distance arguments: backsights 30.1 and 29.8
                                ' against foresights 30.0 and 30.2 give 59.9 - 60.2 = -0.3 as the
                                ' difference and 120.1 as the total.
                                PrintERec(tRecNumb, intTRNumNow, endTemp, intWindCode, intSunCode, _
                                          strLineTime, intRodIntv - 1, bsDistSum - fsDistSum, bsDistSum + fsDistSum, _
                                          elevDiff, blnTemp, sumLowerTemp / countLowerTemp, sumUpperTemp / countUpperTemp, intRodOnMk, blnFieldRej)

                                ' This E record closes a line that had setups but ended without
                                ' its own End-Line record. The per-line state is then cleared for
                                ' the line that starts here.
                                flagWriteINote = 0
                                flagMultBS = 1
                                blnObsWritten = 0
                                countLowerTemp = 0
                                countUpperTemp = 0
                                sumLowerTemp = 0
                                sumUpperTemp = 0
                                bsDistSum = 0
                                fsDistSum = 0
                                intRodIntv = 1
                            Else
                                ' With no setups pending, the point number is taken from columns
                                ' 26 to 29 of the next line.
                                intTRNumNow = Val(Mid(arrKD(iPoints + 1), 26, 4))
                            End If

                            'Get method of the line.
                            strMethod = Trim(Mid(strRawLine, 38, 5))

                            ' This increment must match the first pass so that sglStartTemp and
                            ' strWeather refer to this line.
                            intRodNum = intRodNum + 1

                            ' Each new line of levels starts counting setups from 1.
                            intRodIntv = 1

                            'Get time of the line.
                            If Mid(arrKD(iPoints + 2), 24, 1) = ":" Then
                                ' The line time is looked for in three places: "hh:mm" at column
                                ' 22 of the second line, then at column 36 of that line, then at
                                ' column 36 of the third line.
                                strLineTime = Mid(arrKD(iPoints + 2), 22, 5)
                                strLineTime = Replace(strLineTime, ":", "")
                            ElseIf Mid(arrKD(iPoints + 2), 38, 1) = ":" Then
                                strLineTime = Mid(arrKD(iPoints + 2), 36, 5)
                                strLineTime = Replace(strLineTime, ":", "")
                            ElseIf Mid(arrKD(iPoints + 3), 38, 1) = ":" Then
                                strLineTime = Mid(arrKD(iPoints + 3), 36, 5)
                                strLineTime = Replace(strLineTime, ":", "")
                            End If

                            ' Without a TO line three lines below, the rod-on-mark code defaults
                            ' to 1.
                            If Mid(arrKD(iPoints + 3), 18, 2) = "TO" Then
                                ' The rod-on-mark code is the single character at column 22 of
                                ' that TO line.
                                intRodOnMk = Val(Mid(arrKD(iPoints + 3), 22, 1))
                            Else
                                intRodOnMk = 1
                            End If

                            If Mid(arrKD(iPoints + 4), 18, 2) = "TO" Then
                                If Trim(Mid(arrKD(iPoints + 4), 22, 4)) <> "" Then
                                    ' A TO line four lines on replaces the stored start
                                    ' temperature only when the stored value is 0. A -99 marker
                                    ' from the first pass is left as it is.
                                    If sglStartTemp(intRodNum) = 0 Then
                                        sglStartTemp(intRodNum) = Val(Mid(arrKD(iPoints + 4), 22, 5))
                                    End If
                                End If
                            End If

                            ' These resets start the new line from elevation difference 0 with no
                            ' second readings carried over, and make its first backsight write a B
                            ' record.
                            blnObsWritten = 0
                            flagMultBS = 0
                            elevDiff = 0
                            bsRead2 = 0
                            fsRead2 = 0

                        ElseIf Mid(strRawLine, 22, 20) = "Measurement repeated" Then
                            ' Repeat notes only advance the line counter; the reading branches
                            ' already skip past them by offset.
                            intIPointCntr = intIPointCntr + 1

                        ElseIf Mid(strRawLine, 22, 16) = "Station repeated" Then
                            intIPointCntr = intIPointCntr + 1

                        ElseIf Mid(strRawLine, 22, 8) = "End-Line" Then
                            'Print end record of the line.

                            If UBound(arrKD) > iPoints + 1 Then
                                ' A Cont-Line after End-Line continues the same line of levels. No
                                ' E record is written, and the sums and counters carry on.
                                If Mid(arrKD(iPoints + 1), 22, 9) = "Cont-Line" Then
                                    'Continuation of the line; no end record.
                                Else
                                    ' The line after End-Line supplies the end time when it has a
                                    ' colon at column 24.
                                    If Mid(arrKD(iPoints + 1), 24, 1) = ":" Then
                                        strLineTime = Mid(arrKD(iPoints + 1), 22, 5)
                                        strLineTime = Replace(strLineTime, ":", "")
                                    End If

                                    ' Weather codes are taken only from a TO line whose columns
                                    ' 24 to 43 are blank.
                                    If Mid(arrKD(iPoints + 2), 18, 2) = "TO" _
                                    And Mid(arrKD(iPoints + 2), 24, 20) = Space(20) Then
                                        'Weather codes.
                                        If dlglvldefaults.OptSunWind.Checked = True Then
                                            intSunCode = Val(Mid(arrKD(iPoints + 2), 22, 1))
                                            intWindCode = Val(Mid(arrKD(iPoints + 2), 23, 1))
                                        Else
                                            intWindCode = Val(Mid(arrKD(iPoints + 2), 22, 1))
                                            intSunCode = Val(Mid(arrKD(iPoints + 2), 23, 1))
                                        End If

                                    End If

                                    ' Each look-ahead is guarded by the array's upper bound, so an
                                    ' End-Line near the end reads only the lines that exist.
                                    If UBound(arrKD) > iPoints + 2 Then
                                        If Mid(arrKD(iPoints + 3), 18, 2) = "TO" _
                                        And Mid(arrKD(iPoints + 3), 24, 20) = Space(20) Then
                                            intRodOnMk = Val(Mid(arrKD(iPoints + 3), 22, 1))
                                        End If
                                    End If

                                    If UBound(arrKD) > iPoints + 3 Then
                                        If Mid(arrKD(iPoints + 4), 18, 2) = "TO" _
                                        And Mid(arrKD(iPoints + 4), 27, 20) = Space(20) Then
                                            ' An end temperature is taken only when IsValidTemp
                                            ' accepts it for the current scale. Otherwise the
                                            ' upper temperature of the last setup stays as
                                            ' endTemp.
                                            If IsValidTemp(Val(Mid(arrKD(iPoints + 4), 22, 5)), strTempScale) = True Then
                                                endTemp = Val(Mid(arrKD(iPoints + 4), 22, 5))
                                            End If
                                        End If
                                    End If

                                    ' This avoids a division by zero in the average temperatures.
                                    If countLowerTemp = 0 Then countLowerTemp = 1
                                    If countUpperTemp = 0 Then countUpperTemp = 1

                                    PrintERec(tRecNumb, intTRNumNow, endTemp, intWindCode, intSunCode, _
                                              strLineTime, intRodIntv - 1, bsDistSum - fsDistSum, bsDistSum + fsDistSum, _
                                              elevDiff, blnTemp, sumLowerTemp / countLowerTemp, sumUpperTemp / countUpperTemp, intRodOnMk, blnFieldRej)

                                    ' The per-line state is cleared so the next line of levels
                                    ' starts its own sums, counts and B record.
                                    flagWriteINote = 0
                                    flagMultBS = 1
                                    blnObsWritten = 0
                                    bsDistSum = 0
                                    fsDistSum = 0
                                    countLowerTemp = 0
                                    countUpperTemp = 0
                                    sumLowerTemp = 0
                                    sumUpperTemp = 0
                                    intRodIntv = 1
                                End If
                            Else

                                ' This branch is reached only when End-Line is one of the last two
                                ' elements of the array.
                                If countLowerTemp = 0 Then countLowerTemp = 1
                                If countUpperTemp = 0 Then countUpperTemp = 1

                                ' Unlike the other "For M5" E records, the setup count here is
                                ' passed as intRodIntv without subtracting one.
                                PrintERec(tRecNumb, intTRNumNow, endTemp, intWindCode, intSunCode, _
                                          strLineTime, intRodIntv, bsDistSum - fsDistSum, bsDistSum + fsDistSum, _
                                          elevDiff, blnTemp, sumLowerTemp / countLowerTemp, sumUpperTemp / countUpperTemp, intRodOnMk, blnFieldRej)
                            End If

                        ElseIf Mid(strRawLine, 24, 1) = ":" And Mid(strRawLine, 27, 1) = ":" Then
                            ' A TO line with colons at columns 24 and 27 is a time stamp, and its
                            ' "hh:mm" becomes the line time.
                            strLineTime = Mid(strRawLine, 22, 5)
                            strLineTime = Replace(strLineTime, ":", "")

                        End If
                End Select
' The "#####" jump lands here, which ends the "For M5" branch for that line without running any of
' the older-layout tests below.
checkIfEndLine:
            ElseIf Mid(strRawLine, 9, 10) = "Adjustment" Then
                'Collimation error from the calibration line.

                If Mid(strRawLine, 37, 2) = "c_" Then
                    ' Older-layout columns: a dot at 49 means decimal seconds at 46 to 50, and
                    ' otherwise columns 43 to 50 go to DMSToRad.
                    If Mid(strRawLine, 49, 1) = "." Then
                        b = DegToRad(Val(Mid(strRawLine, 46, 5)) / 3600)
                    Else
                        b = DMSToRad(Mid(strRawLine, 43, 8))
                    End If

                    ' The result is scaled like the "For M5" value, and the next header or
                    ' backsight writes it in a C record.
                    tanColErr = Math.Tan(b) * 1000

                    blnColApp = True

                    'Write collimation record again.
                    flagWriteColl = 0

                End If
            ElseIf Mid(strRawLine, 9, 21) = "Curva OFF/Refract OFF" _
            Or Mid(strRawLine, 9, 4) = "9999" Then
                'Line header.

                'Reinitialize weather codes.
                intWindCode = -1
                ' New weather codes are then taken at the next End-Line or first backsight.
                intSunCode = -1

                'Reinitialize variable for writing instrument record.
                flagWriteInst = 0

                ' The same six-line bound as in the "For M5" header applies: near the end of the
                ' array the second pass stops.
                If iPoints + 6 > UBound(arrKD) Then
                    Exit For
                End If

                ' When the header is followed directly by a Start-Line, an Adjustment line or
                ' "NONAME.DAT", there is no observer block to read and nothing more is done here.
                If Mid(arrKD(iPoints + 1), 9, 10) <> "Start-Line" _
                And Mid(arrKD(iPoints + 1), 9, 10) <> "Adjustment" _
                And Mid(arrKD(iPoints + 1), 9, 10) <> "NONAME.DAT" Then

                    ' From here the header consumes six lines in a fixed order: initials,
                    ' temperature code, one skipped line, instrument, rod 1 and rod 2.
                    iPoints = iPoints + 1
                    strRawLine = arrKD(iPoints)
                    ' The initials are at columns 9 to 11 of the older layout and are resolved as
                    ' in the "For M5" header.
                    strObsInit = Trim(Mid(strRawLine, 9, 3))

                    If IsNumeric(strObsInit) Then
                        strObsHt = arrObsHt(Val(strObsInit))
                        strObsInit = initials(Val(strObsInit))
                    Else
                        'Match the abbreviation to the first letters of observers' names.
                        If Trim(strObsInit) <> "" Then
                            For intObs = LBound(initials) To UBound(initials)
                                If initials(intObs) = strObsInit Then
                                    strObsHt = arrObsHt(intObs)
                                    Exit For
                                End If
                            Next
                        Else
                            PrintLine(intTapeRec, "Observers initials not found.")
                        End If
                    End If

                    'Temperature.
                    iPoints = iPoints + 1
                    ' The temperature code is at column 9, with the same 1 for Fahrenheit and 0 or
                    ' 2 for Celsius.
                    strRawLine = arrKD(iPoints)

                    If Mid(strRawLine, 9, 1) = "1" Then
                        strTempScale = "F"
                    ElseIf Mid(strRawLine, 9, 1) = "0" _
                    Or Mid(strRawLine, 9, 1) = "2" Then
                        strTempScale = "C"
                    Else
                        strTempScale = dlglvldefaults.cboTempScale.Text
                    End If

                    ' This line is read but not used.
                    iPoints = iPoints + 1
                    strRawLine = arrKD(iPoints)

                    'Skip to instrument line.
                    iPoints = iPoints + 1
                    strRawLine = arrKD(iPoints)

                    ' The older layout does no length check on the serial. Any failure comes from
                    ' the lookup itself.
                    IntSerial(0) = Mid(strRawLine, 9, 8)

                    GetInstData(IntSerial(0), strInst, dtRun, ErrMsg)

                    ' The dialog shows the serial even when the lookup fails; the instrument code
                    ' and the factor field are filled only on success.
                    dlglvldefaults.txtInstSerial.Text = IntSerial(0)

                    If ErrMsg = "" Then
                        dlglvldefaults.txtInstCode.Text = Mid(strInst, 11, 3)
                        dlglvldefaults.txtStadiaF.Text = Mid(strInst, 78, 3)
                    Else
                        GoTo trap_err
                    End If

                    'Skip to first rod.
                    iPoints = iPoints + 1
                    strRawLine = arrKD(iPoints)

                    ' The rod serials at column 9 are handled like the instrument: stored, looked
                    ' up, shown, and then checked for an error message.
                    RodOneSerial(0) = Mid(strRawLine, 9, 8)

                    GetRodData(RodOneSerial(0), 1, strRod, ErrMsg)

                    dlglvldefaults.txtRod1Serial.Text = RodOneSerial(0)

                    If ErrMsg = "" Then
                        dlglvldefaults.txtRod1Code.Text = Mid(strRod, 11, 3)
                    Else
                        GoTo trap_err
                    End If

                    'Skip to second rod.
                    iPoints = iPoints + 1
                    strRawLine = arrKD(iPoints)

                    RodTwoSerial(0) = Mid(strRawLine, 9, 8)
                    GetRodData(RodTwoSerial(0), 2, strRod, ErrMsg)

                    dlglvldefaults.txtRod2Serial.Text = RodTwoSerial(0)

                    If ErrMsg = "" Then
                        dlglvldefaults.txtRod2Code.Text = Mid(strRod, 11, 3)
                    Else
                        GoTo trap_err
                    End If

                    ' Unlike the "For M5" header, every older-layout header with an observer block
                    ' writes a P record.
                    PrintLine(tRecNumb, "P " & Fmt3(strLOrder, 8) & " " & frmDataSet.txtProjTitle.Text)

                    If flagWriteInst = 0 Then
                        PrintIRec(tRecNumb, strObsHt, strTempScale)
                        flagWriteInst = 1
                    End If

                    ' As in the "For M5" header, intRodNum + 1 selects the start temperature of
                    ' the line that the next Start-Line opens.
                    If flagWriteColl = 0 Then
                        PrintCRec(tRecNumb, strLineTime, strRunDate, tanColErr, sglStartTemp(intRodNum + 1), strTempScale)
                        flagWriteColl = 1
                    End If

                End If

            ElseIf Mid(strRawLine, 13, 1) = "." And Mid(strRawLine, 16, 1) = "." _
            And Mid(strRawLine, 24, 1) = ":" And Mid(strRawLine, 27, 1) = ":" Then
                'Date and time line.

                strRunDate = Mid(strRawLine, 11, 8)
                ' Dots at 13 and 16 mark the date at columns 11 to 18, and removing the dots turns
                ' "aa.bb.cc" into "aabbcc".
                strRunDate = Replace(strRunDate, ".", "")
                If strRunDate <> strDate0 Then
                    flagWriteInst = 0
                    flagWriteColl = 0
                    strDate0 = strRunDate
                End If

                ' The time "hh:mm" at 22 to 26 becomes four digits.
                strLineTime = Mid(strRawLine, 22, 5)
                strLineTime = Replace(strLineTime, ":", "")

            ElseIf InStr(3, strRawLine, "Start-Line") > 0 Then
                'Beginning of a line of levels.

                strMethod = Trim(Mid(strRawLine, 25, 5))

                ' Incremented in step with the first pass, so sglStartTemp and strWeather refer to
                ' this line.
                intRodNum = intRodNum + 1

                ' Older-layout Start-Line blocks are consumed here rather than in later loop
                ' passes.
                iPoints = iPoints + 1
                strRawLine = arrKD(iPoints)
                intIPointCntr = intIPointCntr + 1

                ' The fixed lines after Start-Line are: +1 point number at columns 13 to 16,
                ' +2 time at columns 9 to 13, and +3 rod-on-mark code at column 9.
                intTRNumNow = Val(Mid(strRawLine, 13, 4))
                ' Each line starts from elevation difference 0.
                elevDiff = 0
                iPoints = iPoints + 1
                strRawLine = arrKD(iPoints)
                intIPointCntr = intIPointCntr + 1
                strLineTime = Mid(strRawLine, 9, 5)
                strLineTime = Replace(strLineTime, ":", "")
                iPoints = iPoints + 1
                strRawLine = arrKD(iPoints)
                intIPointCntr = intIPointCntr + 1

                ' A fourth line with a non-blank, non-zero value is read as the start
                ' temperature and consumed.
                intRodOnMk = Val(Mid(strRawLine, 9, 1))
                ' The same test as in the first pass, so the line consumed here holds the value
                ' already stored for this line.
                If Trim(Mid(arrKD(iPoints + 1), 9, 4)) <> "" _
                And Trim(Mid(arrKD(iPoints + 1), 9, 4)) <> "0" Then
                    'Start temperature on next line.
                    iPoints = iPoints + 1
                    strRawLine = arrKD(iPoints)
                    intIPointCntr = intIPointCntr + 1
                    sglStartTemp(intRodNum) = Val(Mid(strRawLine, 9, 5))
                End If

                ' With flagWriteINote set, the first Rb of the line writes the pending I, C and B
                ' records. Starting intRodIntv at 0 works because the Rf branch increments it
                ' before each S record, so the first setup is numbered 1.
                flagWriteINote = 1
                flagMultBS = 0
                bsDistSum = 0
                fsDistSum = 0
                elevDiff = 0
                intRodIntv = 0

            ElseIf Mid(strRawLine, 9, 8) = "End-Line" Then

                ' The line after End-Line is always consumed. It holds either Cont-Line or the end
                ' time.
                iPoints = iPoints + 1
                strRawLine = arrKD(iPoints)

                ' The Cont-Line is not a new line of levels and has no end record.
                If Mid(strRawLine, 9, 9) = "Cont-Line" Then
                    'Lines with "Cont-Line" continue the line of levels on another page.
                    '  They are not a new line and have no end record.
                Else
                    strLineTime = Mid(strRawLine, 9, 5)
                    strLineTime = Replace(strLineTime, ":", "")

                    'Get weather codes.
                    iPoints = iPoints + 1
                    strRawLine = arrKD(iPoints)
                    ' The weather codes sit at columns 9 and 10, with the same OptSunWind swap as
                    ' elsewhere.
                    If dlglvldefaults.OptSunWind.Checked = True Then
                        intSunCode = Val(Mid(strRawLine, 9, 1))
                        intWindCode = Val(Mid(strRawLine, 10, 1))
                    Else
                        intWindCode = Val(Mid(strRawLine, 9, 1))
                        intSunCode = Val(Mid(strRawLine, 10, 1))
                    End If

                    ' The third line holds the rod-on-mark code at column 9.
                    iPoints = iPoints + 1
                    strRawLine = arrKD(iPoints)
                    intRodOnMk = Val(Mid(strRawLine, 9, 1))

                    ' The fourth line is read as the end temperature only when it is not the
                    ' next header or Start-Line. A blank or 0 keeps the last setup's temperature.
                    If Mid(arrKD(iPoints + 1), 9, 4) <> "9999" _
                    And Mid(arrKD(iPoints + 1), 9, 10) <> "Start-Line" Then
                        iPoints = iPoints + 1
                        strRawLine = arrKD(iPoints)
                        If Trim(Mid(strRawLine, 9, 5)) <> "" _
                        And Trim(Mid(strRawLine, 9, 5)) <> "0" Then
                            endTemp = Val(Mid(strRawLine, 9, 5))
                        End If
                    End If

                    'Print end record of the line.
                    If countLowerTemp = 0 Then countLowerTemp = 1
                    If countUpperTemp = 0 Then countUpperTemp = 1

                    ' In the older layout, intRodIntv already equals the number of S records
                    ' written, so it is passed as the setup count without subtraction.
                    PrintERec(tRecNumb, intTRNumNow, endTemp, intWindCode, intSunCode, _
                              strLineTime, intRodIntv, bsDistSum - fsDistSum, bsDistSum + fsDistSum, _
                              elevDiff, blnTemp, sumLowerTemp / countLowerTemp, sumUpperTemp / countUpperTemp, intRodOnMk, blnFieldRej)

                    ' elevDiff is not cleared here; the next Start-Line does that.
                    flagWriteINote = 0
                    flagMultBS = 1
                    bsDistSum = 0
                    fsDistSum = 0
                    countLowerTemp = 0
                    countUpperTemp = 0
                    sumLowerTemp = 0
                    sumUpperTemp = 0
                End If

            ElseIf Mid(strRawLine, 37, 2) = "Rb" Then
                'A backsight.

                strNextLine = arrKD(iPoints + 1)

                ' A reading followed by a repeat note is discarded. The note is skipped, and the
                ' loop continues at the repeated reading, which is handled as the backsight.
                If InStr(1, strNextLine, "Measurement repeated") > 0 Then
                    'Skip line.
                    strNextLine = ""
                    iPoints = iPoints + 1
                Else

                    ' Older reading layout: the point number is at 13 to 16 and the reading at 43
                    ' to 50.
                    intTRNumNow = Val(Mid(strRawLine, 13, 4))
                    bsRead1 = Val(Mid(strRawLine, 43, 8))

                    ' The distance at 60 to 66 is read only when "HD" marks column 52. Otherwise
                    ' bsDist1 keeps the last value, but nothing is added to the sum.
                    If Mid(strRawLine, 52, 2) = "HD" Then
                        bsDist1 = Val(Mid(strRawLine, 60, 7))
                        bsDistSum = bsDistSum + bsDist1
                    End If

                    ' The deviation at 72 to 78, marked by "sR" at 68, is scaled by 1000 like the
                    ' "For M5" values.
                    If Mid(strRawLine, 68, 2) = "sR" Then
                        bsSDev1 = Val(Mid(strRawLine, 72, 7)) * 1000
                    End If

                    ' instElev carries the running difference plus this backsight forward to
                    ' the Rf line, which may come several loop passes later. It must not be
                    ' overwritten in between, or elevDiff at the foresight is computed from
                    ' the wrong base.
                    instElev = elevDiff + bsRead1

                    ' With a time at columns 23 to 30, the count is read from 31 to 32; without
                    ' one, from 30 to 31. The one-column read before the time is replaced by the
                    ' two-column read after it.
                    If Mid(strRawLine, 25, 1) = ":" And Mid(strRawLine, 28, 1) = ":" Then
                        bsCount1 = Val(Mid(strRawLine, 31, 1))
                        strRbTime = Mid(strRawLine, 23, 8)
                        strRbTime = Replace(strRbTime, ":", "")
                        bsCount1 = Val(Mid(strRawLine, 31, 2))
                    Else
                        bsCount1 = Val(Mid(strRawLine, 30, 2))
                    End If

                    ' flagColAppl is 1 after a backsight and 0 after a foresight, marking whether
                    ' a backsight is open.
                    flagColAppl = 1
                    blnCheckF2 = 0

                    ' Only the first backsight after an older-layout Start-Line writes the pending
                    ' records.
                    If flagWriteINote = 1 Then
                        If strRunDate = "" Then
                            strRunDate = InputBox("Enter date of running YYMMDD", "Translate Zeiss/Trimble Raw File")
                            strDate0 = strRunDate
                        End If

                        If flagWriteInst = 0 Then
                            If strTempScale = "" Then strTempScale = dlglvldefaults.cboTempScale.Text
                            PrintIRec(tRecNumb, strObsHt, strTempScale)
                            flagWriteInst = 1
                        End If

                        If flagWriteColl = 0 Then
                            'No collimation value stored in the raw data.
                            strSetupDesc = "Enter collimation value in seconds" & vbCrLf & "for running date " & strRunDate & ":"

                            ' The collimation prompt and conversion are the same as in the "For
                            ' M5" branch, and a non-numeric entry ends the sub through the error
                            ' handler.
                            tanColErr = CDbl(InputBox(strSetupDesc, "Translate Zeiss/Trimble Raw File"))
                            tanColErr = Deg2Rad(tanColErr / 3600)
                            tanColErr = Math.Tan(tanColErr) * 1000
                            If strTempScale = "" Then strTempScale = dlglvldefaults.cboTempScale.Text
                            PrintCRec(tRecNumb, strLineTime, strRunDate, tanColErr, sglStartTemp(intRodNum), strTempScale)
                            flagWriteColl = 1
                        End If

                        ' Codes still at -1 take the pair the first pass stored for this line,
                        ' swapped according to the OptSunWind option.
                        If intWindCode = -1 Or intSunCode = -1 Then
                            'Get weather codes for new line.
                            If dlglvldefaults.OptSunWind.Checked = True Then
                                intSunCode = Val(Left(strWeather(intRodNum), 1))
                                intWindCode = Val(Mid(strWeather(intRodNum), 2, 1))
                            Else
                                intWindCode = Val(Left(strWeather(intRodNum), 1))
                                intSunCode = Val(Mid(strWeather(intRodNum), 2, 1))
                            End If
                        End If

                        PrintBRec(tRecNumb, strObsInit, strObsInit, intTRNumNow, sglStartTemp(intRodNum), intWindCode, intSunCode, strLineTime, strRunDate, 1, strObsHt, blnTemp)
                        flagWriteINote = 0
                        ' The setup count restarts at 0 after the B record, so the first foresight
                        ' numbers the first S record as 1.
                        intRodIntv = 0
                    End If
                End If

            ElseIf Mid(strRawLine, 37, 2) = "Rf" Then
                'A foresight.

                strNextLine = arrKD(iPoints + 1)

                ' As with backsights, a foresight followed by a repeat note is dropped, and the
                ' repeated reading is used.
                If InStr(1, strNextLine, "Measurement repeated") > 0 Then
                    'Skip line.
                    iPoints = iPoints + 1
                    strNextLine = ""
                Else
                    ' The temperatures on the line after the foresight are at columns 12
                    ' to 17 (lower) and 18 to 23 (upper).
                    If Mid(strNextLine, 9, 3) = "33." Then

                        'Extract temperatures.
                        strSkipBS = Mid(strNextLine, 12, 6)
                        If Left(strSkipBS, 1) = "." Then
                            strSkipBS = Mid(strSkipBS, 2)
                        End If
                        If Left(strSkipBS, 1) = "." Then
                            strSkipBS = Mid(strSkipBS, 2)
                        End If
                        If Left(strSkipBS, 1) = "." Then
                            strSkipBS = Mid(strSkipBS, 2)
                        End If
                        lowerTemp = Val(strSkipBS)

                        strSkip = Mid(strNextLine, 18, 6)
                        If Left(strSkip, 1) = "." Then
                            strSkip = Mid(strSkip, 2)
                        End If
                        If Left(strSkip, 1) = "." Then
                            strSkip = Mid(strSkip, 2)
                        End If
                        If Left(strSkip, 1) = "." Then
                            strSkip = Mid(strSkip, 2)
                        End If
                        upperTemp = Val(strSkip)
                        endTemp = upperTemp

                        sumLowerTemp = sumLowerTemp + lowerTemp
                        sumUpperTemp = sumUpperTemp + upperTemp

                        countLowerTemp = countLowerTemp + 1
                        countUpperTemp = countUpperTemp + 1
                        strNextLine = ""

                    End If

                    ' The foresight is read from the same columns as the backsight in the older
                    ' layout.
                    intTRNumNow = Val(Mid(strRawLine, 13, 4))
                    fsRead1 = Val(Mid(strRawLine, 43, 8))

                    ' Only foresights with "HD" at column 52 add to the foresight distance sum.
                    If Mid(strRawLine, 52, 2) = "HD" Then
                        fsDist1 = Val(Mid(strRawLine, 60, 7))
                        fsDistSum = fsDistSum + fsDist1
                    End If

                    If Mid(strRawLine, 68, 2) = "sR" Then
                        fsSDev1 = Val(Mid(strRawLine, 72, 7)) * 1000
                    End If

                    ' Example: with elevDiff 0.5 and backsight 1.2, instElev is 1.7; a
                    ' foresight of 0.9 makes elevDiff 0.8.
                    elevDiff = instElev - fsRead1

                    ' The count and time columns follow the same rule as for the backsight.
                    If Mid(strRawLine, 25, 1) = ":" And Mid(strRawLine, 28, 1) = ":" Then
                        fsCount1 = Val(Mid(strRawLine, 31, 1))
                        strRfTime = Mid(strRawLine, 23, 8)
                        strRfTime = Replace(strRfTime, ":", "")
                        fsCount1 = Val(Mid(strRawLine, 31, 2))
                    Else
                        fsCount1 = Val(Mid(strRawLine, 30, 2))
                    End If

                    ' One setup ends with each accepted foresight, so the counter moves on before
                    ' the S record is written.
                    intRodIntv = intRodIntv + 1
                    ' The older layout has no second readings. bsRead2 and fsRead2 hold whatever
                    ' values they last had, and the last Start-Line in the "For M5" branch set
                    ' them to 0.
                    PrintSRec(tRecNumb, intRodIntv, bsRead1, bsCount1, bsSDev1, bsDist1, fsRead1, fsCount1, fsSDev1, fsDist1, lowerTemp, upperTemp, bsRead2, fsRead2, strRbTime, strRfTime)

                    If gblVOrder = "1" Then
                        If bsSDev1 > 0.15 Or fsSDev1 > 0.15 Then
                            blnFieldRej = True
                        End If
                    End If

                    ' Closing the backsight-foresight pair clears flagColAppl.
                    flagColAppl = 0
                    blnCheckF2 = 1
                End If

            ElseIf Mid(strRawLine, 52, 2) = "dz" Then
                'A digitized distance.
                intTRNumNow = Val(Mid(strRawLine, 13, 4))

            ElseIf Mid(strRawLine, 11, 1) = ":" And Mid(strRawLine, 14, 1) = ":" Then

                ' A line with colons at columns 11 and 14 is a time stamp, and its "hh:mm" from
                ' column 9 becomes the line time.
                strLineTime = Mid(strRawLine, 9, 5)
                strLineTime = Replace(strLineTime, ":", "")
            End If
        Next iPoints

        ' FileClose() with no argument closes every file opened with FileOpen, here LvlFile and
        ' ErrFile. The sub then returns with ErrMsg empty.
        FileClose()
        Exit Sub

' Reached by runtime errors and by the GoTo statements after failed serial checks or lookups. It
' closes all open files, so LvlFile keeps the records written so far.
trap_err:
        'Clean up if an error occurs.

        FileClose()
        ' Errors reached without ErrMsg set take the error description as ErrMsg.
        If ErrMsg = "" Then ErrMsg = Err.Description
        ' ErrMsg stays set for the caller, after the message box shows the error and SaveErrorInfo
        ' records it together with the module and sub names.
        If ErrMsg <> "" Then
            MsgBox(Err.Description & vbCrLf & ErrMsg, , "Translate Trimble File")
            SaveErrorInfo(Err.Description, ErrMsg, "modTransLate", "ZeissToLvl")
        End If
    End Sub

End Module
