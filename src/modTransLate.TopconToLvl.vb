' Converts a raw Topcon leveling download into a level file of I, C, B, S and E records plus an
' error listing, in two passes over the records that FTA loads. The first pass only gathers one
' start and one end temperature per section, so a temperature recorded late in a section is
' already known when that section's header is written. The second pass walks the same records
' again and keeps running state that each record type reads or updates: the section counter, the
' observing order, the backsight and foresight readings, and the rod, distance and temperature
' sums. A setup line is written once all readings for that setup are in, and an end line closes
' each section. Missing values are asked for with input boxes, and instrument, rod and observer
' details are copied into the dlglvldefaults form along the way; any run-time error goes to one
' handler that closes all files.
Partial Module modTransLate
    ''' <summary>
    ''' RawFile is read; LvlFile and ErrFile are created or emptied and rewritten. blnTemp is only
    ''' ever set to True here, when the raw file itself carries temperatures. ErrMsg comes back
    ''' empty on success and holds the error description otherwise.
    ''' </summary>
    Public Sub TopconToLvl(ByRef RawFile As String, ByRef LvlFile As String, ByRef ErrFile As String, ByRef blnTemp As Boolean, ByRef ErrMsg As String)
        Dim bsRod1 As Single, bsSd1 As Single, bsRod2 As Single, bsSd2 As Single
        Dim bsCnt2 As Short
        Dim bsDist2 As Double
        Dim bsCnt1 As Short
        Dim bsDist1 As Double
        Dim blnSdExceeded As Boolean
        ' bsPending is 1 from a first backsight reading until the setup line that uses it has been
        ' written.
        Dim bsPending As Short
        Dim blnGFound As Boolean
        Dim cRecDone As Short
        Dim sumRods As Single
        ' totImbalance runs over the whole file and is never reset. secImbalance holds only the
        ' current section's share and is reset by each b or c record.
        Dim totImbalance As Double, secImbalance As Double
        Dim fsRod1 As Single, fsSd1 As Single, fsRod2 As Single, fsSd2 As Single
        Dim fsCnt2 As Short
        Dim fsDist2 As Double
        Dim fsCnt1 As Short
        Dim fsDist1 As Double
        Dim errCnt As Short, tempCnt1 As Short, tempCnt2 As Short
        ' Rcnt is the 1-based count of records read so far, including records consumed by
        ' look-ahead, and it tags the lines written to the error file.
        Dim Rcnt As Integer
        Dim rodOnMk As Short, secIdx As Short, setupCnt As Short, bmNum As Short
        Dim sumTemp1 As Double, sumTemp2 As Double
        Dim sumElevDiff As Single
        Dim pos As Short
        Dim rawRecs() As String
        ' Observer tables are indexed by the number in columns 1–3 of Observers.txt, which is the
        ' range 0 to 999.
        Dim obsInitials(0 To 999) As String
        Dim obsIds(0 To 999) As String
        Dim yFields() As String
        Dim bsPtName As String = ""
        Dim collim As Double
        Dim fields() As String
        ' instDate starts as today and is passed to GetInstData. Only a c record with an extended
        ' header replaces it, through CnvDt2.
        Dim instDate As Date = Today
        ' endTemps and startTemps hold one value per section, indexed by secIdx from 1; -99 means
        ' the value is not known yet.
        Dim endTemps() As Single
        Dim lvlNum As Short, obsNum As Short, errNum As Short
        Dim fsPtName As String = ""
        Dim setupDone As Short
        Dim newImbalance As Double
        Dim recIdx As Short, idx As Short, offset As Short, iRecDone As Short
        Dim instData As String = ""
        Dim fieldCnt As Short
        Dim lineId As String = ""
        Dim tempText1 As String = ""
        Dim temp1 As Single, temp2 As Single
        Dim avgTemp1 As Double, avgTemp2 As Double
        Dim observer As String = ""
        Dim runDate As String = ""
        Dim observerId As String = ""
        ' obsOrder is "BF", "BFFB" or "BBFF", and it decides which reading record completes a
        ' setup.
        Dim obsOrder As String = ""
        Dim runTime As String = ""
        Dim prompt As String = ""
        Dim rec As String = ""
        Dim rodData As String = ""
        Dim startTemps() As Single
        Dim strFileType As String = ""
        Dim sunCode As Short, windCode As Short
        Dim tempScale As String = ""
        Dim endTempText As String = ""
        Dim tempParts() As String
        Dim tempText2 As String = ""

        ' Every array starts with index 0, so a temperature record that comes before any b or c
        ' record still has a slot; sections themselves are numbered from 1.
        ReDim rawRecs(0 To 0)
        ReDim endTemps(0 To 0)
        ReDim startTemps(0 To 0)
        ' From here on, any run-time error jumps to ERR_HANDLER, which closes every open file and
        ' leaves the error text in ErrMsg.
        On Error GoTo ERR_HANDLER
        ErrMsg = ""
        obsNum = CShort(FreeFile())
        ' A relative "Observers.txt" is resolved against the current directory first; only when it
        ' is not found there is the copy under SupportFilePath opened.
        If My.Computer.FileSystem.FileExists("Observers.txt") = True Then
            FileOpen(obsNum, "Observers.txt", OpenMode.Input)
        Else
            FileOpen(obsNum, SupportFilePath & "Observers.txt", OpenMode.Input)
        End If
        ' Each observer line is read by column: characters 1–3 give the table slot, characters 5–8
        ' the observer id, and everything from character 10 is reduced by GetFirstLetters to the
        ' initials matched later. For example, a line starting "012" fills slot 12.
        Do Until EOF(obsNum)
            rec = LineInput(obsNum)
            idx = CShort(Val(Left(rec, 3)))
            obsIds(idx) = Mid(rec, 5, 4)
            obsInitials(idx) = GetFirstLetters(Mid(rec, 10))
        Loop
        FileClose(obsNum)
        tempScale = GetSetting(My.Application.Info.Title, "Defaults", "TempScale", "C")
        ' FTA fills rawRecs from the raw file. If it reports an error, the sub returns before any
        ' output file is created.
        FTA(RawFile, rawRecs, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub
        ' The values -1 and -99 mark sun/wind codes and temperatures that are not known yet. Later
        ' steps prompt the user for any value that still holds its marker.
        windCode = -1
        sunCode = -1
        temp1 = -99
        temp2 = -99
        iRecDone = 0
        ' First pass: only temperatures are gathered here, one start and one end value per
        ' section, with secIdx counting b and c records in file order. Records are used as stored,
        ' so the space-separated values in y records are still intact.
        For recIdx = LBound(rawRecs) To UBound(rawRecs)
            rec = rawRecs(recIdx)
            fields = Split(rec, ",")
            Select Case Left(rec, 1)
                ' One g record anywhere in the file is all the validity check after this loop
                ' needs.
                Case "g"
                    'Process record g1.
                    blnGFound = True
                ' Each b or c record opens a new section, so both arrays grow by one slot and the
                ' new section's start temperature is read from a field whose position depends on
                ' the record layout.
                Case "b", "c"
                    'Process record b1 or c1.
                    secIdx = secIdx + 1
                    ' Preserve keeps the temperatures already stored for earlier sections while
                    ' the slot for this section is added.
                    ReDim Preserve startTemps(0 To secIdx)
                    ReDim Preserve endTemps(0 To secIdx)
                    ' The b layout carries the start temperature in field 7. In c layouts it is in
                    ' field 9 when there are at most 11 fields, and in field 22 when there are
                    ' more than 21.
                    If Left(rec, 1) = "b" Then
                        'SUKI
                        tempText2 = fields(7)
                    Else
                        'GTS10 & 30
                        If UBound(fields) < 11 Then
                            tempText2 = fields(9)
                        ElseIf UBound(fields) > 20 Then
                            'GTS500
                            tempText2 = fields(22)
                        End If
                    End If
                    If tempText2 <> "" Then
                        ' The stored value is in tenths, so "215" becomes 21.5. A blank text
                        ' stores -99, so the second pass asks for it.
                        startTemps(secIdx) = CSng(Val(tempText2) / 10)
                    Else
                        startTemps(secIdx) = -99
                    End If
                    ' The end temperature always starts unknown here and is filled by a later w or
                    ' y record.
                    endTemps(secIdx) = -99
                ' A w record supplies the end temperature of the current section. With 11 fields
                ' it is the three characters before an underscore at position 4 of field 10, so
                ' "215_12" gives 21.5.
                Case "w"
                    'Process record w1.
                    If UBound(fields) = 10 Then
                        'GTS300
                        If Mid(fields(10), 4, 1) = "_" Then endTemps(secIdx) = CSng(Val(Left(fields(10), 3)) / 10)
                    ElseIf UBound(fields) = 11 Then
                        'GTS100, 100A & 500
                        tempText2 = fields(11)
                        ' In the 12-field layout, the temperature is the text before the first
                        ' space or underscore found from character 2 on. The underscore wins when
                        ' both occur, because it is tested last. For "215_12", pos is 4 and the
                        ' end temperature is 21.5.
                        If InStr(2, tempText2, " ", CompareMethod.Binary) > 0 Then pos = CShort(InStr(2, tempText2, " ", CompareMethod.Binary))
                        If InStr(2, tempText2, "_", CompareMethod.Binary) > 0 Then pos = CShort(InStr(2, tempText2, "_", CompareMethod.Binary))
                        ' InStr from position 2 returns 0 or at least 2, so the value is taken
                        ' only when a separator was actually found after the first character.
                        If pos > 1 And tempText2 <> "" Then
                            endTemps(secIdx) = CSng(Val(Left(tempText2, pos - 1)) / 10)
                        End If
                    End If
                ' A y record fills the section's start temperature if that is still unknown, and
                ' otherwise its end temperature.
                Case "y"
                    'Process record y1.
                    fields = Split(rec, ",")
                    If UBound(fields) > 0 Then
                        ' First form: field 1 holds a space and the text after it is the
                        ' temperature, used without scaling.
                        tempParts = Split(fields(1), " ")
                        If UBound(tempParts) > 0 Then
                            tempText2 = tempParts(1)
                            If tempText2 <> "" Then
                                If startTemps(secIdx) = -99 Then
                                    startTemps(secIdx) = CSng(Val(tempText2))
                                Else
                                    endTemps(secIdx) = CSng(Val(tempText2))
                                End If
                                ' blnTemp records that the raw file itself carried temperatures.
                                ' It is returned to the caller and passed to every B and E record.
                                blnTemp = True
                            End If
                        Else
                            ' Second form: an eight-digit numeric field 1 whose last four digits
                            ' are hundredths, so "12342150" gives "2150", which is 21.5.
                            If IsNumeric(fields(1)) And Len(fields(1)) = 8 Then
                                tempText2 = Mid(fields(1), 5, 4)
                                If tempText2 <> "" Then
                                    If startTemps(secIdx) = -99 Then
                                        startTemps(secIdx) = CSng(Val(tempText2) / 100)
                                    Else
                                        endTemps(secIdx) = CSng(Val(tempText2) / 100)
                                    End If
                                    blnTemp = True
                                End If
                            End If
                        End If
                    End If
            End Select
        Next recIdx
        ' Without any record starting with g, the file is rejected with a message box. No output
        ' file has been opened yet, and ErrMsg is still empty as FTA left it.
        If blnGFound = False Then
            MsgBox("Not a valid raw Topcon file." & vbCrLf & "'g' expected in col 1 of at least one record.", MsgBoxStyle.Critical, "Translate Raw Topcon File")
            Exit Sub
        End If
        ' Second pass: secIdx is reset, so each b or c record maps again to the section slot the
        ' first pass filled for it.
        secIdx = 0
        lvlNum = CShort(FreeFile())
        ' While each output file is opened, ErrMsg holds a description of that step; it is cleared
        ' only after every record has been written.
        ErrMsg = "Unable to create " & LvlFile & "!"
        ' OpenMode.Output creates the file, or empties it if it already exists.
        FileOpen(lvlNum, LvlFile, OpenMode.Output)
        errNum = CShort(FreeFile())
        ErrMsg = "Unable to create " & ErrFile & "!"
        FileOpen(errNum, ErrFile, OpenMode.Output)
        For recIdx = LBound(rawRecs) To UBound(rawRecs)
            'Make sure there are no leading or trailing blanks on the record.
            rec = Trim(rawRecs(recIdx))
            ' The count is taken before the comma test, so records that are skipped still advance
            ' the record numbers shown in the error file.
            Rcnt = Rcnt + 1
            'Remove any embedded spaces. These occur in GTS100 and 100A files for field data.
            rec = Replace(rec, " ", "")
            ' Only comma-separated records are translated. Spaces were already stripped above, so
            ' fields from the current record never contain blanks.
            If InStr(1, rec, ",", CompareMethod.Binary) > 0 Then
                'Parse csv record into array.
                fields = Split(rec, ",")
                'Get the number of data fields in the record.
                fieldCnt = CShort(UBound(fields) + 1)
                ' fields(0) must equal the record letter exactly. Several case blocks below also
                ' change recIdx and fields to consume the records that follow.
                Select Case fields(0)
                    ' An a record carries line, instrument, observer and rod identifiers and needs
                    ' more than eight fields; it writes nothing to the level file.
                    Case "a"
                        '   Process new occupy point data.
                        If UBound(fields) > 7 Then
                            ' Field 2 is kept as the line id only when it contains an uppercase L.
                            If InStr(1, fields(2), "L", CompareMethod.Binary) > 0 Then lineId = fields(2)
                            ' Field 6 holds the serial and the observer separated by an
                            ' underscore: "123456_7" gives serial "123456" and observer "7".
                            ' Without an underscore, none of the instrument or observer data is
                            ' read.
                            pos = CShort(InStr(1, fields(6), "_", CompareMethod.Binary))
                            If pos > 0 Then
                                'Get serial number and instrument data.
                                IntSerial(0) = Left(fields(6), pos - 1)
                                ' GetInstData fills instData for this serial and date. Characters
                                ' 11–13 and 78–80 of the result are copied into the form's
                                ' instrument code and stadia factor boxes.
                                GetInstData(IntSerial(0), instData, instDate, ErrMsg)
                                If Trim(IntSerial(0)) <> "" Then dlglvldefaults.txtInstSerial.Text = IntSerial(0)
                                If Trim(instData) <> "" Then
                                    dlglvldefaults.txtInstCode.Text = Mid(instData, 11, 3)
                                    dlglvldefaults.txtStadiaF.Text = Mid(instData, 78, 3)
                                End If
                                If Trim(fields(6)) <> "" Then
                                    If pos = 0 And Trim(dlglvldefaults.txtObserver.Text) <> "" Then
                                        observer = dlglvldefaults.txtObserver.Text
                                    Else
                                        observer = Mid(fields(6), pos + 1)
                                    End If
                                    ' A numeric observer is used as the slot in the tables from
                                    ' Observers.txt and gives both id and initials. Any other text
                                    ' is taken as initials and searched for slot by slot;
                                    ' observerId is left unchanged if nothing matches.
                                    If IsNumeric(observer) Then
                                        observerId = obsIds(CInt(Val(observer)))
                                        observer = obsInitials(CInt(Val(observer)))
                                    Else
                                        If Trim(observer) <> "" Then
                                            'Get observer id.
                                            For idx = LBound(obsInitials) To UBound(obsInitials)
                                                If obsInitials(idx) = observer Then
                                                    observerId = obsIds(idx)
                                                    Exit For
                                                End If
                                            Next idx
                                        Else
                                            ' An empty observer after the underscore is only
                                            ' logged. Translation carries on, and the form's
                                            ' observer is used when the section header is written.
                                            PrintLine(errNum, "Observers initials not found.")
                                        End If
                                    End If
                                Else
                                    If Trim(dlglvldefaults.txtObserver.Text) <> "" Then
                                        observer = dlglvldefaults.txtObserver.Text
                                        'Get observer id.
                                        For idx = LBound(obsInitials) To UBound(obsInitials)
                                            If obsInitials(idx) = observer Then
                                                observerId = obsIds(idx)
                                                Exit For
                                            End If
                                        Next idx
                                    End If
                                End If
                            End If
                            ' Fields 7 and 8 are the serials of rod one and rod two. GetRodData
                            ' fills rodData for each, and characters 11–13 become that rod's code
                            ' on the form.
                            If Trim(fields(7)) <> "" Then
                                RodOneSerial(0) = fields(7)
                                GetRodData(RodOneSerial(0), 0, rodData, ErrMsg)
                                dlglvldefaults.txtRod1Serial.Text = RodOneSerial(0)
                                dlglvldefaults.txtRod1Code.Text = Mid(rodData, 11, 3)
                            End If
                            If Trim(fields(8)) <> "" Then
                                RodTwoSerial(0) = fields(8)
                                GetRodData(RodTwoSerial(0), 0, rodData, ErrMsg)
                                dlglvldefaults.txtRod2Serial.Text = RodTwoSerial(0)
                                dlglvldefaults.txtRod2Code.Text = Mid(rodData, 11, 3)
                            End If
                        End If
                    ' A b record starts a section observed in order "BF", with one backsight and
                    ' one foresight per setup. Every per-section sum, reading and marker is reset,
                    ' so nothing from the previous section leaks into this one; totImbalance is
                    ' not reset.
                    Case "b"
                        '   Process backsight data.
                        obsOrder = "BF"
                        secIdx = secIdx + 1
                        setupCnt = 0
                        sumElevDiff = 0
                        sumRods = 0
                        secImbalance = 0
                        bsRod1 = 0
                        bsDist1 = 0
                        bsRod2 = 0
                        bsDist2 = 0
                        fsRod1 = 0
                        fsDist1 = 0
                        fsRod2 = 0
                        fsDist2 = 0
                        windCode = -1
                        sunCode = -1
                        temp1 = -99
                        temp2 = -99
                        ' A benchmark number of 10000 or more keeps only its last four characters,
                        ' so "123456" becomes 3456.
                        If Val(fields(3)) < 10000 Then
                            bmNum = CShort(Val(fields(3)))
                        Else
                            bmNum = CShort(Val(Right(fields(3), 4)))
                        End If
                        ' With eight fields, the sun and wind codes follow a dash or underscore at
                        ' position 4 or later of field 7, as character 5 (wind) and character 6
                        ' (sun). For example, "123_12" gives wind 1 and sun 2.
                        If UBound(fields) = 7 Then
                            'Process sun wind code.
                            If InStr(4, fields(7), "-", CompareMethod.Binary) > 0 Or InStr(4, fields(7), "_", CompareMethod.Binary) > 0 Then
                                windCode = CShort(Val(Mid(fields(7), 5, 1)))
                                sunCode = CShort(Val(Mid(fields(7), 6, 1)))
                            End If
                        ElseIf UBound(fields) > 7 Then
                            'Process new field fields.
                            'Process temp & prism constant.
                            If fields(7) <> "" Then startTemps(secIdx) = CSng(Val(fields(7)) / 10)
                            ' With more fields, field 7 also gives the start temperature in
                            ' tenths, replacing the first-pass value. When field 8 is empty and
                            ' field 7 has a dash at position 4 or later, the sun/wind pair is
                            ' taken from character 5 of field 7 onward.
                            If InStr(4, fields(7), "-", CompareMethod.Binary) > 0 And fields(8) = "" Then
                                'Process additional field data.
                                fields(8) = Mid(fields(7), 5)
                            End If
                            'Process sun wind code.
                            If fields(8) <> "" Then
                                ' OptSunWind sets the digit order: checked reads sun then wind,
                                ' unchecked reads wind then sun. For "12", checked gives sun 1 and
                                ' wind 2, and unchecked gives wind 1 and sun 2. Mid from character
                                ' 2 takes all the remaining characters.
                                If dlglvldefaults.OptSunWind.Checked Then
                                    sunCode = CShort(Val(Left(fields(8), 1)))
                                    windCode = CShort(Val(Mid(fields(8), 2)))
                                Else
                                    windCode = CShort(Val(Left(fields(8), 1)))
                                    sunCode = CShort(Val(Mid(fields(8), 2)))
                                End If
                            End If
                        End If
                        ' Field 5 packs the date and the time: the first six characters become
                        ' runDate and characters 7–10 become runTime, so "1234567890" gives
                        ' "123456" and "7890".
                        runTime = Mid(fields(5), 7, 4)
                        runDate = Left(fields(5), 6)
                        ' Field 6 is the rod-on-mark number. A blank or non-numeric value gives 0,
                        ' which is replaced further down by the form's default.
                        rodOnMk = CShort(Val(fields(6)))
                        ' A start temperature still at -99 after both passes is asked for.
                        ' Cancelling the box returns an empty string, and Val turns that into 0.
                        If startTemps(secIdx) = -99 Then
                            prompt = "Enter starting temperature" & vbCrLf & "for running date/time " & runDate & " " & runTime & ":"
                            startTemps(secIdx) = CSng(Val(InputBox(prompt, "Translate Topcon Raw File")))
                        End If
                        If iRecDone = 0 Then
                            If tempScale = "" Then tempScale = dlglvldefaults.cboTempScale.Text
                            PrintIRec(lvlNum, observerId, tempScale)
                            iRecDone = 1
                        End If
                        ' The C record is also written only once. The collimation in seconds
                        ' becomes a tangent scaled by 1000: 10 seconds is 10/3600 = 0.0027778
                        ' degrees, about 0.00004848 radians, and its tangent times 1000 is about
                        ' 0.0485.
                        If cRecDone = 0 Then
                            'Prompt for instrument collimation error.
                            prompt = "Enter collimation value in seconds" & vbCrLf & "for running date " & runDate & ":"
                            collim = Val(InputBox(prompt, "Translate Topcon Raw File"))
                            collim = Deg2Rad(collim / 3600)
                            collim = Math.Tan(collim) * 1000
                            If tempScale = "" Then tempScale = dlglvldefaults.cboTempScale.Text
                            PrintCRec(lvlNum, runTime, runDate, collim, startTemps(secIdx), tempScale)
                            cRecDone = 1
                        End If
                        ' Form defaults and prompts fill whatever the record left blank, so the
                        ' header always gets a rod-on-mark number and definite wind and sun codes.
                        If rodOnMk = 0 Then rodOnMk = CShort(Val(dlglvldefaults.cboRdOnMk.Text))
                        If windCode = -1 Then
                            prompt = "Enter starting wind code" & vbCrLf & "for running date/time " & runDate & " " & runTime & ":"
                            windCode = CShort(Val(InputBox(prompt, "Translate Raw Topcon File")))
                        End If
                        If sunCode = -1 Then
                            prompt = "Enter starting sun code" & vbCrLf & "for running date/time " & runDate & " " & runTime & ":"
                            sunCode = CShort(Val(InputBox(prompt, "Translate Raw Topcon File")))
                        End If
                        If Trim(observer) = "" Then observer = dlglvldefaults.txtObserver.Text
                        ' The section header carries the start temperature from the first pass,
                        ' unless this record or a prompt replaced it.
                        PrintBRec(lvlNum, observer, observer, bmNum, startTemps(secIdx), windCode, sunCode, runTime, runDate, rodOnMk, observerId, blnTemp)
                    ' A c record also opens a section, but its field positions depend on the
                    ' layout: with 26 fields, the positions used from 5 to 10 are shifted by 13,
                    ' so the benchmark number is read from field 18 instead of field 5.
                    Case "c"
                        'Process gts-30 backsight distance/elevation.
                        If fieldCnt = 26 Then
                            offset = 13
                        Else
                            offset = 0
                        End If
                        ' Field 3 equal to "1" selects the order B F F B, where the h record
                        ' completes a setup; anything else selects B B F F, where the j record
                        ' does.
                        If fields(3) = "1" Then
                            'Expected order of data fields determined by syntax of y2 record.
                            obsOrder = "BFFB"
                        Else
                            obsOrder = "BBFF"
                        End If
                        ' This is the same per-section reset as for b records, so the sums written
                        ' by the end record cover only this section.
                        secIdx = secIdx + 1
                        setupCnt = 0
                        sumElevDiff = 0
                        sumRods = 0
                        secImbalance = 0
                        bsRod1 = 0
                        bsDist1 = 0
                        bsRod2 = 0
                        bsDist2 = 0
                        fsRod1 = 0
                        fsRod2 = 0
                        fsDist1 = 0
                        fsDist2 = 0
                        windCode = -1
                        sunCode = -1
                        temp1 = -99
                        temp2 = -99
                        If Val(fields(5 + offset)) < 10000 Then
                            bmNum = CShort(Val(fields(5 + offset)))
                        Else
                            bmNum = CShort(Val(Right(fields(5 + offset), 4)))
                        End If
                        runTime = Mid(fields(7 + offset), 7, 4)
                        runDate = Left(fields(7 + offset), 6)
                        rodOnMk = CShort(Val(fields(8 + offset)))
                        ' A rod-on-mark of 0 becomes 1 here, so the form default checked further
                        ' down never applies to c records.
                        If rodOnMk = 0 Then rodOnMk = 1
                        ' The first and last characters of field 10 (plus offset) are the wind and
                        ' sun codes. A code above 2 on either side sets both back to -1, so both
                        ' are asked for: "12" gives wind 1 and sun 2, while "13" prompts for both.
                        windCode = CShort(Val(Left(fields(10 + offset), 1)))
                        sunCode = CShort(Val(Right(fields(10 + offset), 1)))
                        If sunCode > 2 Or windCode > 2 Then
                            sunCode = -1
                            windCode = -1
                        End If
                        ' More than 24 fields carry extra header data. Field 20 replaces the date
                        ' and time and sets instDate through CnvDt2 before the instrument lookup,
                        ' and the last six characters of field 21 are the instrument serial.
                        If UBound(fields) > 23 Then
                            runDate = Left(fields(20), 6)
                            instDate = CnvDt2(runDate)
                            runTime = Mid(fields(20), 7, 4)
                            If Trim(fields(21)) <> "" Then
                                IntSerial(0) = Right(fields(21), 6)
                                GetInstData(IntSerial(0), instData, instDate, ErrMsg)
                                If Trim(IntSerial(0)) <> "" Then dlglvldefaults.txtInstSerial.Text = IntSerial(0)
                                If Trim(instData) <> "" Then
                                    dlglvldefaults.txtInstCode.Text = Mid(instData, 11, 3)
                                    dlglvldefaults.txtStadiaF.Text = Mid(instData, 78, 3)
                                End If
                            End If
                            If Trim(fields(22)) <> "" Then
                                'Parse rod and target data.
                                If Left(fields(22), 1) = "A" Then
                                    RodOneSerial(0) = Mid(fields(22), 2, 5)
                                    GetRodData(RodOneSerial(0), 0, rodData, ErrMsg)
                                    dlglvldefaults.txtRod1Serial.Text = RodOneSerial(0)
                                    dlglvldefaults.txtRod1Code.Text = Mid(rodData, 11, 3)
                                End If
                                If Mid(fields(22), 7, 1) = "B" Then
                                    RodTwoSerial(0) = Mid(fields(22), 8, 5)
                                    GetRodData(RodTwoSerial(0), 0, rodData, ErrMsg)
                                    dlglvldefaults.txtRod2Serial.Text = RodTwoSerial(0)
                                    dlglvldefaults.txtRod2Code.Text = Mid(rodData, 11, 3)
                                End If
                            End If
                            pos = CShort(InStr(1, fields(23), "C", CompareMethod.Binary))
                            If pos > 0 Then
                                collim = Val(Left(fields(23), pos - 1))
                                collim = collim / 30
                                tempScale = "C"
                                startTemps(secIdx) = CSng(Val(Mid(fields(23), pos + 1)))
                                PrintIRec(lvlNum, observerId, tempScale)
                                iRecDone = 1
                                PrintCRec(lvlNum, runTime, runDate, collim, startTemps(secIdx), tempScale)
                                cRecDone = 1
                            End If
                        End If
                        ' The remaining prompts and the header follow the same steps as for b
                        ' records.
                        If startTemps(secIdx) = -99 Then
                            prompt = "Enter starting temperature" & vbCrLf & "for running date/time " & runDate & " " & runTime & ":"
                            startTemps(secIdx) = CSng(Val(InputBox(prompt, "Translate Topcon Raw File")))
                        End If
                        If iRecDone = 0 Then
                            If tempScale = "" Then tempScale = dlglvldefaults.cboTempScale.Text
                            PrintIRec(lvlNum, observerId, tempScale)
                            iRecDone = 1
                        End If
                        If cRecDone = 0 Then
                            'Prompt for instrument collimation error.
                            prompt = "Enter collimation value in seconds" & vbCrLf & "for running date " & runDate & ":"
                            collim = Val(InputBox(prompt, "Translate Topcon Raw File"))
                            collim = Deg2Rad(collim / 3600)
                            collim = Math.Tan(collim) * 1000
                            If tempScale = "" Then tempScale = dlglvldefaults.cboTempScale.Text
                            PrintCRec(lvlNum, runTime, runDate, collim, startTemps(secIdx), tempScale)
                            cRecDone = 1
                        End If
                        If rodOnMk = 0 Then rodOnMk = CShort(Val(dlglvldefaults.cboRdOnMk.Text))
                        If windCode = -1 Then
                            prompt = "Enter starting wind code" & vbCrLf & "for running date/time " & runDate & " " & runTime & ":"
                            windCode = CShort(Val(InputBox(prompt, "Translate Raw Topcon File")))
                        End If
                        If sunCode = -1 Then
                            prompt = "Enter starting sun code" & vbCrLf & "for running date/time " & runDate & " " & runTime & ":"
                            sunCode = CShort(Val(InputBox(prompt, "Translate Raw Topcon File")))
                        End If
                        If observer = "" Then observer = dlglvldefaults.txtObserver.Text
                        PrintBRec(lvlNum, observer, observer, bmNum, startTemps(secIdx), windCode, sunCode, runTime, runDate, rodOnMk, observerId, blnTemp)
                    ' A d record with more than 23 fields only refreshes the instrument and rod
                    ' serials from fields 21–23 and the matching form boxes; it writes nothing to
                    ' the level file.
                    Case "d"
                        '   Process backsight instrument header.
                        If UBound(fields) > 22 Then
                            If Trim(fields(21)) <> "" Then
                                'Get serial number and instrument data.
                                IntSerial(0) = fields(21)
                                GetInstData(IntSerial(0), instData, instDate, ErrMsg)
                                If Trim(IntSerial(0)) <> "" Then dlglvldefaults.txtInstSerial.Text = IntSerial(0)
                                If Trim(instData) <> "" Then
                                    dlglvldefaults.txtInstCode.Text = Mid(instData, 11, 3)
                                    dlglvldefaults.txtStadiaF.Text = Mid(instData, 78, 3)
                                End If
                            End If
                            If Trim(fields(22)) <> "" Then
                                RodOneSerial(0) = fields(22)
                                GetRodData(RodOneSerial(0), 0, rodData, ErrMsg)
                                dlglvldefaults.txtRod1Serial.Text = RodOneSerial(0)
                                dlglvldefaults.txtRod1Code.Text = Mid(rodData, 11, 3)
                            End If
                            If Trim(fields(23)) <> "" Then
                                RodTwoSerial(0) = fields(23)
                                GetRodData(RodTwoSerial(0), 0, rodData, ErrMsg)
                                dlglvldefaults.txtRod2Serial.Text = RodTwoSerial(0)
                                dlglvldefaults.txtRod2Code.Text = Mid(rodData, 11, 3)
                            End If
                        End If
                    ' The loop consumes every g record that directly follows, so only the last g
                    ' supplies the first backsight reading. A y record in between is parsed for
                    ' its two temperatures. The loop stops at the first record of any other type
                    ' or at the end of rawRecs; these look-ahead records are split as stored,
                    ' without the trimming and space removal done at the top of the loop.
                    Case "g"
                        '   Process first backsight rod reading.
                        '       y1 record is always before or after the g1 & y2 records.
                        Do
                            If recIdx < UBound(rawRecs) Then
                                If Left(rawRecs(recIdx + 1), 1) = "g" Then
                                    'Read next record.
                                    recIdx = recIdx + 1
                                    fields = Split(rawRecs(recIdx), ",")
                                    fieldCnt = CShort(UBound(fields) + 1)
                                    Rcnt = Rcnt + 1
                                ElseIf Left(rawRecs(recIdx + 1), 1) = "y" Then
                                    recIdx = recIdx + 1
                                    Rcnt = Rcnt + 1
                                    yFields = Split(rawRecs(recIdx), ",")
                                    ' ParseTemps splits field 1 of the y record into two
                                    ' temperature texts. A pair counts only when both parts are
                                    ' present; otherwise temp1 and temp2 keep their previous
                                    ' values.
                                    ParseTemps(yFields(1), tempText1, tempText2, ErrMsg)
                                    If tempText1 <> "" And tempText2 <> "" Then
                                        temp1 = CSng(Val(tempText1))
                                        temp2 = CSng(Val(tempText2))
                                        sumTemp1 = sumTemp1 + temp1
                                        sumTemp2 = sumTemp2 + temp2
                                        tempCnt1 = tempCnt1 + 1
                                        tempCnt2 = tempCnt2 + 1
                                        'Temp data exists in the raw file.
                                        blnTemp = True
                                    End If
                                Else
                                    'No more records until next g.
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Loop
                        ' A reading needs at least ten fields; a shorter one is logged in the
                        ' error file with its record number.
                        If fieldCnt < 10 Then
                            'Insufficient data items.
                            PrintLine(errNum, "R" & CStr(Rcnt) & "MISSING DATA ITEMS - 10 EXPECTED")
                            errCnt = errCnt + 1
                        End If
                        ' When field 1 starts with 1, the reading count is 1; otherwise field 5
                        ' gives the count that SDev2 later uses to weight this reading.
                        If Left(fields(1), 1) = "1" Then
                            bsCnt1 = 1
                        Else
                            bsCnt1 = CShort(Val(fields(5)))
                        End If
                        'Determine record type.
                        Select Case Right(fields(1), 1)
                            ' The last character of field 1 selects how distance (field 2), rod
                            ' reading (field 3) and standard deviation (field 6) are scaled. For
                            ' code 1, "123456" gives a distance of 12.3456, "15023" a rod of
                            ' 150.23 and "3" an sd of 0.3. Codes 3 and 8 add one more decimal to
                            ' distance and rod.
                            Case "1", "7"
                                '   Process recip dist/va rec.
                                bsDist1 = Val(fields(2)) / 10000
                                bsRod1 = CSng(Val(fields(3)) / 100)
                                bsSd1 = CSng(Val(fields(6)) / 10)
                            Case "2"
                                '   Process recip dist/hd/va rec.
                                bsDist1 = Val(fields(2)) / 10000
                                bsRod1 = CSng(Val(fields(3)) / 100)
                                bsSd1 = CSng(Val(fields(6)) / 10)
                            Case "3", "8"
                                '   Process recip dist/hd/va rec.
                                bsDist1 = Val(fields(2)) / 100000
                                bsRod1 = CSng(Val(fields(3)) / 1000)
                                bsSd1 = CSng(Val(fields(6)) / 10)
                            Case "4"
                                '   Process meters dist/va rec.
                                bsDist1 = Val(fields(2)) / 328.083333333333
                                bsRod1 = CSng(Val(fields(3)) / 164.041666666666)
                                bsSd1 = CSng(Val(fields(6)) / 32.8083333333333)
                            Case "5"
                                '   Process meters dist/hd/va rec.
                                bsDist1 = Val(fields(2)) / 3280.83333333333
                                bsRod1 = CSng(Val(fields(3)) / 164.041666666666)
                                bsSd1 = CSng(Val(fields(6)) / 32.8083333333333)
                            Case "6", "A"
                                '   Process meters dist/hd/va rec.
                                bsDist1 = Val(fields(2)) / 32808.3333333333
                                bsRod1 = CSng(Val(fields(3)) / 164.041666666666)
                                bsSd1 = CSng(Val(fields(6)) / 32.8083333333333)
                        End Select
                        'Save prism pt name.
                        bsPtName = fields(9)
                        ' bsPending is still 1 when a second g arrives before its setup was
                        ' written. This is logged, but the new reading replaces the old one.
                        If bsPending = 1 Then
                            PrintLine(errNum, "R" & CStr(Rcnt) & "MULTIPLE BACKSIGHT RECORD")
                            errCnt = errCnt + 1
                        End If
                        'Check for associated y1 record.
                        If Left(rawRecs(recIdx + 1), 1) = "y" Then
                            recIdx = recIdx + 1
                            fields = Split(rawRecs(recIdx), ",")
                            fieldCnt = CShort(UBound(fields) + 1)
                            Rcnt = Rcnt + 1
                            ParseTemps(fields(1), tempText1, tempText2, ErrMsg)
                            If tempText1 <> "" And tempText2 <> "" Then
                                temp1 = CSng(Val(tempText1))
                                temp2 = CSng(Val(tempText2))
                                sumTemp1 = sumTemp1 + temp1
                                sumTemp2 = sumTemp2 + temp2
                                tempCnt1 = tempCnt1 + 1
                                tempCnt2 = tempCnt2 + 1
                                'Temp data exists in the raw file.
                                blnTemp = True
                            End If
                        End If
                        ' The backsight now waits for the reading that completes the setup;
                        ' writing the setup clears bsPending again.
                        bsPending = 1
                        setupDone = 0
                    ' This is the second backsight reading, read into the bs…2 variables; only the
                    ' last of several consecutive h records is kept. Unlike the g loop, any y
                    ' record ends the loop and is handled after the reading.
                    Case "h"
                        '   Process second backsight rod reading.
                        Do
                            If recIdx < UBound(rawRecs) Then
                                If Left(rawRecs(recIdx + 1), 1) = "h" Then
                                    'Process multiple consecutive h records.
                                    recIdx = recIdx + 1
                                    fields = Split(rawRecs(recIdx), ",")
                                    fieldCnt = CShort(UBound(fields) + 1)
                                    Rcnt = Rcnt + 1
                                Else
                                    'No more records until next g.
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Loop
                        If fieldCnt < 10 Then
                            'Insufficient data items.
                            PrintLine(errNum, "R" & CStr(Rcnt) & "MISSING DATA ITEMS - 10 EXPECTED")
                            errCnt = errCnt + 1
                        End If
                        If Left(fields(1), 1) = "1" Then
                            bsCnt2 = 1
                        Else
                            bsCnt2 = CShort(Val(fields(5)))
                        End If
                        'Determine record type.
                        Select Case Right(fields(1), 1)
                            ' The scaling codes are the same as for the first backsight reading.
                            Case "1", "7"
                                '   Process recip dist/va rec.
                                bsDist2 = Val(fields(2)) / 10000
                                bsRod2 = CSng(Val(fields(3)) / 100)
                                bsSd2 = CSng(Val(fields(6)) / 10)
                            Case "2"
                                '   Process recip dist/hd/va rec.
                                bsDist2 = Val(fields(2)) / 10000
                                bsRod2 = CSng(Val(fields(3)) / 100)
                                bsSd2 = CSng(Val(fields(6)) / 10)
                            Case "3", "8"
                                '   Process recip dist/hd/va rec.
                                bsDist2 = Val(fields(2)) / 100000
                                bsRod2 = CSng(Val(fields(3)) / 1000)
                                bsSd2 = CSng(Val(fields(6)) / 10)
                            Case "4"
                                '   Process meters dist/va rec.
                                bsDist2 = Val(fields(2)) / 328.083333333333
                                bsRod2 = CSng(Val(fields(3)) / 164.041666666666)
                                bsSd2 = CSng(Val(fields(6)) / 32.8083333333333)
                            Case "5"
                                '   Process meters dist/hd/va rec.
                                bsDist2 = Val(fields(2)) / 3280.83333333333
                                bsRod2 = CSng(Val(fields(3)) / 164.041666666666)
                                bsSd2 = CSng(Val(fields(6)) / 32.8083333333333)
                            Case "6", "A"
                                '   Process meters dist/hd/va rec.
                                bsDist2 = Val(fields(2)) / 32808.3333333333
                                bsRod2 = CSng(Val(fields(3)) / 164.041666666666)
                                bsSd2 = CSng(Val(fields(6)) / 32.8083333333333)
                        End Select
                        'Check for associated y1 record.
                        If Left(rawRecs(recIdx + 1), 1) = "y" Then
                            recIdx = recIdx + 1
                            fields = Split(rawRecs(recIdx), ",")
                            fieldCnt = CShort(UBound(fields) + 1)
                            Rcnt = Rcnt + 1
                            ParseTemps(fields(1), tempText1, tempText2, ErrMsg)
                            If tempText1 <> "" And tempText2 <> "" Then
                                temp1 = CSng(Val(tempText1))
                                temp2 = CSng(Val(tempText2))
                                sumTemp1 = sumTemp1 + temp1
                                sumTemp2 = sumTemp2 + temp2
                                tempCnt1 = tempCnt1 + 1
                                tempCnt2 = tempCnt2 + 1
                                'Temp data exists in the raw file.
                                blnTemp = True
                            End If
                        End If
                        ' In order B F F B, the second backsight is the last reading of a setup,
                        ' so the setup is completed here unless the third character of the next
                        ' record is J.
                        If obsOrder = "BFFB" And Mid(rawRecs(recIdx + 1), 3, 1) <> "J" Then
                            setupCnt = setupCnt + 1
                            ' Each pair of readings is averaged first, the backsight mean being
                            ' added before the foresight mean is taken off. For example, backsight
                            ' distances 30.2 and 30.4 with foresights 29.8 and 30.0 add 0.4 to
                            ' secImbalance and to totImbalance.
                            newImbalance = totImbalance + (bsDist1 + bsDist2) / 2
                            ' For example, backsight rods 1.500 and 1.502 with foresights 1.200
                            ' and 1.204 add 2.703 to sumRods and 0.299 to sumElevDiff.
                            sumRods += (bsRod1 + bsRod2 + fsRod1 + fsRod2) / 2
                            sumElevDiff += (bsRod1 + bsRod2 - fsRod1 - fsRod2) / 2
                            secImbalance = secImbalance + (bsDist1 + bsDist2) / 2 - (fsDist1 + fsDist2) / 2
                            totImbalance = newImbalance - (fsDist1 + fsDist2) / 2
                            ' SDev2 merges each pair of deviations using the counts, so it runs
                            ' before the counts are summed. The rod averages replace the first rod
                            ' values only after the sums above have used the raw readings. The …1
                            ' variables then carry the merged sd, the total count and the average
                            ' rod to the setup line.
                            bsSd1 = modCalcs.SDev2(bsSd1, bsCnt1, bsSd2, bsCnt2)
                            fsSd1 = modCalcs.SDev2(fsSd1, fsCnt1, fsSd2, fsCnt2)
                            bsCnt1 = bsCnt1 + bsCnt2
                            fsCnt1 = fsCnt1 + fsCnt2
                            bsRod1 = (bsRod1 + bsRod2) / 2
                            fsRod1 = (fsRod1 + fsRod2) / 2
                            PrintSRec(lvlNum, setupCnt, bsDist1, bsCnt1, bsSd1, bsRod1, fsDist1, fsCnt1, fsSd1, fsRod1, temp1, temp2, bsDist2, fsDist2, bsPtName, fsPtName)
                            ' In gblVOrder "1", a merged sd above 0.15 on either side sets
                            ' blnSdExceeded. It is never cleared here, so this and every later end
                            ' record get the flag.
                            If gblVOrder = "1" Then
                                If bsSd1 > 0.15 Or fsSd1 > 0.15 Then blnSdExceeded = True
                            End If
                            ' bsPending is cleared so that a later g record is not reported as a
                            ' multiple backsight; setupDone is set alongside it.
                            bsPending = 0
                            setupDone = 1
                        End If
                    ' This is the first foresight reading, read like the backsight readings. Its
                    ' scaling codes also accept 9, which is handled like 5.
                    Case "i"
                        '   Process foresight data record (always after g1 & b1 or c1, y1 & b1 or c1, or y2).
                        Do
                            If recIdx < UBound(rawRecs) Then
                                If Left(rawRecs(recIdx + 1), 1) = "i" Then
                                    'Process multiple consecutive i records.
                                    recIdx = recIdx + 1
                                    fields = Split(rawRecs(recIdx), ",")
                                    fieldCnt = CShort(UBound(fields) + 1)
                                    Rcnt = Rcnt + 1
                                Else
                                    'No more records until next g.
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Loop
                        If fieldCnt < 10 Then
                            'Insufficient data items.
                            PrintLine(errNum, "R" & CStr(Rcnt) & "MISSING DATA ITEMS - 10 EXPECTED")
                            errCnt = errCnt + 1
                        End If
                        If Left(fields(1), 1) = "1" Then
                            fsCnt1 = 1
                        Else
                            fsCnt1 = CShort(Val(fields(5)))
                        End If
                        'Determine record type.
                        Select Case Right(fields(1), 1)
                            Case "1", "7"
                                '   Process recip dist/va rec.
                                fsDist1 = Val(fields(2)) / 10000
                                fsRod1 = CSng(Val(fields(3)) / 100)
                                fsSd1 = CSng(Val(fields(6)) / 10)
                            Case "2"
                                '   Process recip dist/hd/va rec.
                                fsDist1 = Val(fields(2)) / 10000
                                fsRod1 = CSng(Val(fields(3)) / 100)
                                fsSd1 = CSng(Val(fields(6)) / 10)
                            Case "3", "8"
                                '   Process recip dist/hd/va rec.
                                fsDist1 = Val(fields(2)) / 100000
                                fsRod1 = CSng(Val(fields(3)) / 1000)
                                fsSd1 = CSng(Val(fields(6)) / 10)
                            Case "4"
                                '   Process meters dist/va rec.
                                fsDist1 = Val(fields(2)) / 328.083333333333
                                fsRod1 = CSng(Val(fields(3)) / 164.041666666666)
                                fsSd1 = CSng(Val(fields(6)) / 32.8083333333333)
                            Case "5", "9"
                                '   Process meters dist/hd/va rec.
                                fsDist1 = Val(fields(2)) / 3280.83333333333
                                fsRod1 = CSng(Val(fields(3)) / 164.041666666666)
                                fsSd1 = CSng(Val(fields(6)) / 32.8083333333333)
                            Case "6", "A"
                                '   Process meters dist/hd/va rec.
                                fsDist1 = Val(fields(2)) / 32808.3333333333
                                fsRod1 = CSng(Val(fields(3)) / 164.041666666666)
                                fsSd1 = CSng(Val(fields(6)) / 32.8083333333333)
                        End Select
                        'Save prism pt name.
                        fsPtName = fields(9)
                        'Check for associated y1 record.
                        If Left(rawRecs(recIdx + 1), 1) = "y" Then
                            recIdx = recIdx + 1
                            fields = Split(rawRecs(recIdx), ",")
                            fieldCnt = CShort(UBound(fields) + 1)
                            Rcnt = Rcnt + 1
                            ParseTemps(fields(1), tempText1, tempText2, ErrMsg)
                            If tempText1 <> "" And tempText2 <> "" Then
                                temp1 = CSng(Val(tempText1))
                                temp2 = CSng(Val(tempText2))
                                sumTemp1 = sumTemp1 + temp1
                                sumTemp2 = sumTemp2 + temp2
                                tempCnt1 = tempCnt1 + 1
                                tempCnt2 = tempCnt2 + 1
                                'Temp data exists in the raw file.
                                blnTemp = True
                            End If
                        End If
                        ' In order BF, the single foresight completes the setup, so no averaging
                        ' or SDev2 step is needed. For example, backsight 1.5 at 30.2 and
                        ' foresight 1.2 at 29.8 add 2.7 to sumRods, 0.3 to sumElevDiff and 0.4 to
                        ' both imbalances. bsDist2 and fsDist2 stay at the 0 the b record set,
                        ' unless h or j records replaced them.
                        If obsOrder = "BF" Then
                            setupCnt = setupCnt + 1
                            newImbalance = totImbalance + bsDist1
                            sumRods = sumRods + bsRod1 + fsRod1
                            sumElevDiff = sumElevDiff + bsRod1 - fsRod1
                            secImbalance = secImbalance + bsDist1 - fsDist1
                            totImbalance = newImbalance - fsDist1
                            PrintSRec(lvlNum, setupCnt, bsDist1, bsCnt1, bsSd1, bsRod1, fsDist1, fsCnt1, fsSd1, fsRod1, temp1, temp2, bsDist2, fsDist2, bsPtName, fsPtName)
                            If gblVOrder = "1" Then
                                If bsSd1 > 0.15 Or fsSd1 > 0.15 Then blnSdExceeded = True
                            End If
                            bsPending = 0
                            setupDone = 1
                        End If
                    ' This is the second foresight reading; in order B B F F it is the last one,
                    ' so it completes the setup.
                    Case "j"
                        '   Process second foresight rod reading.
                        Do
                            If recIdx < UBound(rawRecs) Then
                                If Left(rawRecs(recIdx + 1), 1) = "j" Then
                                    'Process multiple consecutive j records.
                                    recIdx = recIdx + 1
                                    fields = Split(rawRecs(recIdx), ",")
                                    fieldCnt = CShort(UBound(fields) + 1)
                                    Rcnt = Rcnt + 1
                                Else
                                    'No more records until next g.
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Loop
                        If fieldCnt < 10 Then
                            'Insufficient data items.
                            PrintLine(errNum, "R" & CStr(Rcnt) & "MISSING DATA ITEMS - 10 EXPECTED")
                            errCnt = errCnt + 1
                        End If
                        If Left(fields(1), 1) = "1" Then
                            fsCnt2 = 1
                        Else
                            fsCnt2 = CShort(Val(fields(5)))
                        End If
                        'Determine record type.
                        Select Case Right(fields(1), 1)
                            Case "1", "7"
                                '   Process recip dist/va rec.
                                fsDist2 = Val(fields(2)) / 10000
                                fsRod2 = CSng(Val(fields(3)) / 100)
                                fsSd2 = CSng(Val(fields(6)) / 10)
                            Case "2"
                                '   Process recip dist/hd/va rec.
                                fsDist2 = Val(fields(2)) / 10000
                                fsRod2 = CSng(Val(fields(3)) / 100)
                                fsSd2 = CSng(Val(fields(6)) / 10)
                            Case "3", "8"
                                '   Process recip dist/hd/va rec.
                                fsDist2 = Val(fields(2)) / 100000
                                fsRod2 = CSng(Val(fields(3)) / 1000)
                                fsSd2 = CSng(Val(fields(6)) / 10)
                            Case "4"
                                '   Process meters dist/va rec.
                                fsDist2 = Val(fields(2)) / 328.083333333333
                                fsRod2 = CSng(Val(fields(3)) / 164.041666666666)
                                fsSd2 = CSng(Val(fields(6)) / 32.8083333333333)
                            Case "5", "9"
                                '   Process meters dist/hd/va rec.
                                fsDist2 = Val(fields(2)) / 3280.83333333333
                                fsRod2 = CSng(Val(fields(3)) / 164.041666666666)
                                fsSd2 = CSng(Val(fields(6)) / 32.8083333333333)
                            Case "6", "A"
                                '   Process meters dist/hd/va rec.
                                fsDist2 = Val(fields(2)) / 32808.3333333333
                                fsRod2 = CSng(Val(fields(3)) / 164.041666666666)
                                fsSd2 = CSng(Val(fields(6)) / 32.8083333333333)
                        End Select
                        'Check for associated y1 record.
                        If Left(rawRecs(recIdx + 1), 1) = "y" Then
                            recIdx = recIdx + 1
                            fields = Split(rawRecs(recIdx), ",")
                            fieldCnt = CShort(UBound(fields) + 1)
                            Rcnt = Rcnt + 1
                            ParseTemps(fields(1), tempText1, tempText2, ErrMsg)
                            If tempText1 <> "" And tempText2 <> "" Then
                                temp1 = CSng(Val(tempText1))
                                temp2 = CSng(Val(tempText2))
                                sumTemp1 = sumTemp1 + temp1
                                sumTemp2 = sumTemp2 + temp2
                                tempCnt1 = tempCnt1 + 1
                                tempCnt2 = tempCnt2 + 1
                                'Temp data exists in the raw file.
                                blnTemp = True
                            End If
                        End If
                        ' The calculation is the same as in the B F F B case: the mean of each
                        ' side's pair enters the sums, and the merged sd and summed count go to
                        ' the setup line.
                        If obsOrder = "BBFF" Then
                            setupCnt = setupCnt + 1
                            newImbalance = totImbalance + (bsDist1 + bsDist2) / 2
                            sumRods += (bsRod1 + bsRod2 + fsRod1 + fsRod2) / 2
                            sumElevDiff += (bsRod1 + bsRod2 - fsRod1 - fsRod2) / 2
                            secImbalance = secImbalance + (bsDist1 + bsDist2) / 2 - (fsDist1 + fsDist2) / 2
                            totImbalance = newImbalance - (fsDist1 + fsDist2) / 2
                            bsSd1 = modCalcs.SDev2(bsSd1, bsCnt1, bsSd2, bsCnt2)
                            fsSd1 = modCalcs.SDev2(fsSd1, fsCnt1, fsSd2, fsCnt2)
                            bsCnt1 = bsCnt1 + bsCnt2
                            fsCnt1 = fsCnt1 + fsCnt2
                            bsRod1 = (bsRod1 + bsRod2) / 2
                            fsRod1 = (fsRod1 + fsRod2) / 2
                            PrintSRec(lvlNum, setupCnt, bsDist1, bsCnt1, bsSd1, bsRod1, fsDist1, fsCnt1, fsSd1, fsRod1, temp1, temp2, bsDist2, fsDist2, bsPtName, fsPtName)
                            If gblVOrder = "1" Then
                                If bsSd1 > 0.15 Or fsSd1 > 0.15 Then blnSdExceeded = True
                            End If
                            bsPending = 0
                            setupDone = 1
                        End If
                    Case "n"
                        '   Process new field instrument header.
                        PrintIRec(lvlNum, observerId, tempScale)
                        iRecDone = 1
                        collim = Val(fields(4)) * 10 / Val(fields(3))
                        If Mid(fields(7), 1, 1) = "1" Then
                            dlglvldefaults.cboColApp.Text = "Y"
                        Else
                            dlglvldefaults.cboColApp.Text = "N"
                        End If
                        runTime = Mid(fields(9), 7, 4)
                        runDate = Mid(fields(9), 1, 6)
                        ' secIdx + 1 is the section that the next b or c record will open, so the
                        ' C record gets that section's first-pass start temperature.
                        PrintCRec(lvlNum, runTime, runDate, collim, startTemps(secIdx + 1), tempScale)
                        cRecDone = 1
                    Case "t"
                        '   Point notes are not processed.
                    Case "w"
                        '   Process end of section data.
                        windCode = -1
                        ' A w record closes the section. The sun and wind codes are reset and read
                        ' again from this record, the end temperature may replace the first-pass
                        ' value, missing values are asked for, and PrintERec writes the section
                        ' totals.
                        sunCode = -1
                        ' With eleven fields, wind and sun are characters 5 and 6 of field 10,
                        ' when a dash or underscore sits at position 4 or later.
                        If UBound(fields) = 10 Then
                            If InStr(4, fields(10), "-", CompareMethod.Binary) > 0 Or InStr(4, fields(10), "_", CompareMethod.Binary) > 0 Then
                                windCode = CShort(Val(Mid(fields(10), 5, 1)))
                                sunCode = CShort(Val(Mid(fields(10), 6, 1)))
                            End If
                        ElseIf UBound(fields) > 10 Then
                            ' With more fields, the benchmark number is read as in b records, and
                            ' field 11 carries the end temperature and the sun/wind pair.
                            If Val(fields(3)) < 10000 Then
                                bmNum = CShort(Val(fields(3)))
                            Else
                                bmNum = CShort(Val(Right(fields(3), 4)))
                            End If
                            ' The GTS300 and 500 data records may contain wind and sun codes.
                            If Len(fields(11)) > 2 Then
                                ' Everything except the last three characters of field 11 is the
                                ' end temperature in tenths, and the last two characters are the
                                ' code pair. For "215_12", that gives "215", which is 21.5, and
                                ' the pair "12", ordered by OptSunWind as in b records.
                                endTempText = Left(fields(11), Len(fields(11)) - 3)
                                endTemps(secIdx) = CSng(Val(endTempText) / 10)
                                If dlglvldefaults.OptSunWind.Checked Then
                                    sunCode = CShort(Val(Mid(fields(11), Len(fields(11)) - 1, 1)))
                                    windCode = CShort(Val(Right(fields(11), 1)))
                                Else
                                    windCode = CShort(Val(Mid(fields(11), Len(fields(11)) - 1, 1)))
                                    sunCode = CShort(Val(Right(fields(11), 1)))
                                End If
                            End If
                        End If
                        ' A value still at -99 means neither pass found an end temperature for
                        ' this section.
                        If endTemps(secIdx) = -99 Then
                            prompt = "Enter ending temperature" & vbCrLf & "for running date/time " & runDate & " " & runTime & ":"
                            endTemps(secIdx) = CSng(Val(InputBox(prompt, "Translate Topcon Raw File")))
                        End If
                        If windCode = -1 Then
                            prompt = "Enter ending wind code" & vbCrLf & "for running date/time " & runDate & " " & runTime & ":"
                            windCode = CShort(Val(InputBox(prompt, "Translate Raw Topcon File")))
                        End If
                        If sunCode = -1 Then
                            prompt = "Enter ending sun code" & vbCrLf & "for running date/time " & runDate & " " & runTime & ":"
                            sunCode = CShort(Val(InputBox(prompt, "Translate Raw Topcon File")))
                        End If
                        ' Zero counts become 1 so the averages below never divide by zero; with no
                        ' temperature pairs, the sums are 0 and so are the averages. For example,
                        ' pairs 20/21 and 22/23 average to 21 and 22.
                        If tempCnt1 = 0 Then tempCnt1 = 1
                        If tempCnt2 = 0 Then tempCnt2 = 1
                        avgTemp1 = sumTemp1 / tempCnt1
                        avgTemp2 = sumTemp2 / tempCnt2
                        ' Characters 7–10 of field 4 are passed as the end time. The setup count,
                        ' sums and section imbalance cover only the setups written since this
                        ' section's b or c record.
                        PrintERec(lvlNum, bmNum, endTemps(secIdx), windCode, sunCode, Mid(fields(4), 7, 4), setupCnt, sumElevDiff, sumRods, secImbalance, blnTemp, avgTemp1, avgTemp2, rodOnMk, blnSdExceeded)
                        ' The temperature sums restart here for the next section; the other
                        ' section totals are cleared by the next b or c record.
                        tempCnt1 = 0
                        tempCnt2 = 0
                        sumTemp1 = 0
                        sumTemp2 = 0
                End Select
            End If
        Next recIdx
        ' On the normal path both output files are closed, and the cleared ErrMsg tells the caller
        ' that translation succeeded.
        FileClose(lvlNum, errNum)
        ErrMsg = ""
        Exit Sub
' FileClose with no arguments closes every file opened with FileOpen, including Observers.txt if
' the error happened while it was being read.
ERR_HANDLER:
        ErrMsg = Err.Description
        FileClose()
        ' The error description is returned in ErrMsg and also passed to SaveErrorInfo along with
        ' the module and routine names.
        SaveErrorInfo(Err.Description, ErrMsg, "modTranslate", "TopconToLvl")
    End Sub
End Module
