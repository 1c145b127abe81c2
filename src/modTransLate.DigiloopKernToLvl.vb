Partial Module modTransLate

    ''' <summary>
    ''' The LVL and error files are created fresh. Problems are reported through ErrMsg, which stays
    ''' empty when the conversion finishes.
    ''' </summary>
    Public Sub DigiloopKernToLvl(ByRef EquipFile As String, ByRef SumFile As String, ByRef RunFile As String, ByRef LvlFile As String, ByRef ErrFile As String, ByRef ErrMsg As String)

        ' Holds one fixed-column summary record per run, starting at index 1; the run pass reads
        ' fields back out of it by column position.
        Dim FcnDesig() As String       'super array
        Dim DesigArray() As String
        Dim sngDistFt As Single
        Dim sngDistFt2 As Single
        Dim strNoteVal As String = ""

        Dim sngStationElev As Double
        Dim sngSideShot As Double
        Dim sngRO As Double
        Dim sngTotalOpen As Double
        Dim sngClos As Double
        Dim dblObsElev As Double
        Dim sngOldRB1 As Single
        Dim sngOldRB2 As Single
        Dim sngDistFtOldRB1 As Single
        Dim sngDistFtOldRB2 As Single
        Dim sngTotalPreviousBSToRB1 As Single
        Dim sngTotalPreviousBSToRB2 As Single
        Dim intRodNo1 As Short
        Dim intRodNo2 As Short
        Dim dblRodA, dblRodB As Double

        Dim fInFile As Short
        Dim fErrFile As Short
        Dim fDataFile As Short
        Dim i As Short
        Dim J1 As Short
        Dim Ndx As Short
        Dim DateToday As Date = Today
        ' Both arrays are indexed by observer number, so observer numbers outside 0-999 raise an
        ' error and end the conversion.
        Dim arrObsHt(999) As String
        Dim arrInitials(999) As String
        Dim InstInfo As String = ""
        Dim strRodRecord As String = ""
        Dim sngRodConst1, sngRodConst2 As Double
        Dim intGetIBench As Short
        Dim strIBench As String = ""
        Dim sngMed As Double
        Dim blnFieldRej As Boolean
        Dim TextEdit As String = ""
        Dim strTempScale As String = ""
        Dim cntr As Short
        Dim intStaNo As Short
        Dim intCirNdx As Short
        Dim intFirstID As Short
        Dim intSecondID As Short
        Dim dblBInt As Double
        Dim strStationFrom As String = ""
        Dim strStationTo As String = ""
        Dim strComment As String = ""
        Dim strObsHt As String = ""
        Dim dataIn As String = ""
        ReDim DesigArray(0)

        ' Any runtime error, including a token index past the end of a parsed array, jumps to the
        ' handler below.
        On Error GoTo ErrorHandler
        ErrMsg = ""

        ' The same handle number is used first for the observer table and then, from the output
        ' open below, for the LVL file that every Print*Rec call writes to.
        fInFile = FreeFile()
        If My.Computer.FileSystem.FileExists("Observers.txt") Then
            FileOpen(fInFile, "Observers.txt", OpenMode.Input)
        Else
            FileOpen(fInFile, SupportFilePath & "Observers.txt", OpenMode.Input)
        End If
        ' Each line holds the index in columns 1-3, which must be 0-999, then the height in
        ' 5-8 and the name from column 10.
        Do Until EOF(fInFile)
            TextEdit = LineInput(fInFile)
            ' For example, a line starting "012 1.55" stores height "1.55" at index 12.
            J1 = Val(Left(TextEdit, 3))
            arrObsHt(J1) = Mid(TextEdit, 5, 4)
            arrInitials(J1) = GetFirstLetters(Mid(TextEdit, 10))
        Loop
        FileClose(fInFile)

        FileOpen(fInFile, LvlFile, OpenMode.Output)     'open new LVL file

        fErrFile = FreeFile()
        FileOpen(fErrFile, ErrFile, OpenMode.Output)

        Dim EquipArray() As String = Nothing
        fDataFile = FreeFile()
        FileOpen(fDataFile, EquipFile, OpenMode.Input)
        dataIn = InputString(fDataFile, LOF(fDataFile))
        FileClose(fDataFile)
        ' CR is dropped and LF becomes a space, so a multi-line file turns into one
        ' space-separated token stream for ParseData; the same cleanup is repeated for each input
        ' file.
        dataIn = Replace(dataIn, vbCr, "")
        dataIn = Replace(dataIn, vbLf, " ")
        ' Keep only the text between the first "{" and "}".
        If InStr(1, dataIn, "{") > 0 Then
            dataIn = Mid(dataIn, InStr(1, dataIn, "{") + 1)
        End If
        If InStr(1, dataIn, "}") > 0 Then
            dataIn = Left(dataIn, InStr(1, dataIn, "}") - 1)
        End If
        ParseData(dataIn, EquipArray, DesigArray)
        ' Only an equipment file with exactly six tokens is applied; otherwise the dialog keeps
        ' its current serials and codes, and sngMed and strIBench stay empty.
        If UBound(EquipArray) = 6 Then
            IntSerial(0) = EquipArray(2)
            dlglvldefaults.txtInstSerial.Text = EquipArray(2)
            ' GetInstData and GetRodData may set ErrMsg; the error handler keeps such a message
            ' instead of replacing it.
            Call GetInstData(IntSerial(0), InstInfo, DateToday, ErrMsg)
            If InstInfo <> "" Then
                ' InstInfo is a fixed-column record: the instrument code sits at 11-13 and
                ' the stadia factor at 78-80.
                dlglvldefaults.txtInstCode.Text = Mid(InstInfo, 11, 3)
                dlglvldefaults.txtStadiaF.Text = Mid(InstInfo, 78, 3)
            End If
            strTempScale = dlglvldefaults.cboTempScale.Text
            RodOneSerial(0) = EquipArray(3)
            dlglvldefaults.txtRod1Serial.Text = EquipArray(3)
            Call GetRodData(RodOneSerial(0), 0, strRodRecord, ErrMsg)
            dlglvldefaults.txtRod1Code.Text = Mid(strRodRecord, 11, 3)
            RodTwoSerial(0) = EquipArray(4)
            dlglvldefaults.txtRod2Serial.Text = EquipArray(4)
            Call GetRodData(RodTwoSerial(0), 0, strRodRecord, ErrMsg)
            dlglvldefaults.txtRod2Code.Text = Mid(strRodRecord, 11, 3)
            sngMed = Val(EquipArray(5))
            strIBench = EquipArray(6)
            ' A three-character bench value is left-padded with a zero to four characters.
            If Len(strIBench) = 3 Then strIBench = "0" & strIBench
        End If
        ' Rod constants are always taken from the dialog, whether or not the equipment file was
        ' applied.
        sngRodConst1 = Val(dlglvldefaults.txtRod1Const.Text)
        sngRodConst2 = Val(dlglvldefaults.txtRod2Const.Text)
        Erase EquipArray
        Erase FcnDesig

        fDataFile = FreeFile()
        FileOpen(fDataFile, SumFile, OpenMode.Input)      'open sum file from digiloop
        dataIn = InputString(fDataFile, LOF(fDataFile))
        FileClose(fDataFile)
        dataIn = Replace(dataIn, vbCr, "")
        dataIn = Replace(dataIn, vbLf, " ")
        If InStr(1, dataIn, "{") > 0 Then
            dataIn = Mid(dataIn, InStr(1, dataIn, "{") + 1)
        End If
        If InStr(1, dataIn, "}") > 0 Then
            dataIn = Left(dataIn, InStr(1, dataIn, "}") - 1)
        End If
        ParseData(dataIn, EquipArray, DesigArray)
        If Left(EquipArray(1), 11) = "ORDER/CLASS" Then
            dlglvldefaults.txtOrder.Text = Mid(EquipArray(1), 13, 1)
            dlglvldefaults.txtClass.Text = Mid(EquipArray(1), 13, 1)
            ' Each summary group is 15 tokens: the J1 + 14 jump plus the loop's own step gives J1
            ' = 2, 17, 32 and so on.
            For J1 = 2 To UBound(EquipArray)
                cntr = cntr + 1
                ReDim Preserve FcnDesig(cntr)
                strNoteVal = EquipArray(J1)
                ' A five-digit date token such as "12345" is padded to "012345" before CnvDt2
                ' converts it.
                If Len(strNoteVal) = 5 Then strNoteVal = "0" & strNoteVal
                DateToday = CnvDt2(strNoteVal)
                intStaNo = Val(EquipArray(J1 + 1))
                strStationTo = Format(Val(EquipArray(J1 + 3)), "0000")
                strStationFrom = Format(Val(EquipArray(J1 + 4)), "0000")
                sngDistFt = Val(EquipArray(J1 + 5))
                sngDistFt2 = Val(EquipArray(J1 + 6))
                intFirstID = Val(EquipArray(J1 + 7))
                intSecondID = Val(EquipArray(J1 + 8))
                sngTotalPreviousBSToRB1 = Val(EquipArray(J1 + 12))
                dblBInt = Val(EquipArray(J1 + 13))
                strComment = EquipArray(J1 + 14)
                ' A numeric comment is an observer number used directly as an index. Initials are
                ' matched against the table instead. A blank comment leaves strObsHt as it was for
                ' the previous group.
                If IsNumeric(strComment) Then
                    strObsHt = arrObsHt(Val(strComment))
                    strComment = arrInitials(Val(strComment))
                Else
                    If Trim(strComment) = "" Then
                        'comment is blank
                    Else
                        For Ndx = LBound(arrInitials) To UBound(arrInitials)
                            If arrInitials(Ndx) = strComment Then
                                strObsHt = arrObsHt(Ndx)
                                Exit For
                            End If
                        Next
                    End If
                End If
                ' The run pass reads this record back at columns 42 (distance), 48 and 50 (IDs),
                ' 57 (from station), 62 (second distance) and 75 (BInt), so field widths and order
                ' here must stay fixed.
                FcnDesig(cntr) = "X " & Fmt3(strComment, 3) & " " & Fmt3(strComment, 3) & " " & Format(intStaNo, "0000") & Space(27) & Fmt(sngDistFt, "##0.0") & " " & Format(intFirstID, "0") & " " & Format(intSecondID, "0") & " " & strStationTo & " " & strStationFrom & " " & Fmt(sngDistFt2, "##0.0") & " " & Fmt(sngTotalPreviousBSToRB1, "###0.0") & " " & Fmt(dblBInt, "###0.00000")
                J1 = J1 + 14
            Next
        End If
        dlglvldefaults.cboColApp.Text = "N"

        ' Both records use the observer height, date and distance left by the last summary group.
        Call PrintIRec(fInFile, strObsHt, strTempScale)
        Call PrintCRec(fInFile, strIBench, strNoteVal, sngMed, sngDistFt, strTempScale)

        Erase EquipArray

        cntr = 0
        fDataFile = FreeFile()
        FileOpen(fDataFile, RunFile, OpenMode.Input)
        dataIn = InputString(fDataFile, LOF(fDataFile))
        FileClose(fDataFile)
        dataIn = Replace(dataIn, vbCr, "")
        dataIn = Replace(dataIn, vbLf, " ")
        If InStr(1, dataIn, "{") > 0 Then
            dataIn = Mid(dataIn, InStr(1, dataIn, "{") + 1)
        End If
        If InStr(1, dataIn, "}") > 0 Then
            dataIn = Left(dataIn, InStr(1, dataIn, "}") - 1)
        End If
        ParseData(dataIn, EquipArray, DesigArray)
        ' i holds the parser state: 0 expects a run header, and 1 is inside a run, reading setups
        ' until the closing record.
        For J1 = 1 To UBound(EquipArray)
            ' A header takes 4 tokens (the J1 + 3 jump plus the loop step), and the nth header is
            ' paired with the nth summary record through cntr.
            If i = 0 Then
                dblBInt = 0
                sngTotalPreviousBSToRB2 = 0!
                sngTotalPreviousBSToRB1 = 0!
                blnFieldRej = False
                cntr = cntr + 1
                strNoteVal = EquipArray(J1)
                If Len(strNoteVal) = 5 Then strNoteVal = "0" & strNoteVal
                intStaNo = Val(EquipArray(J1 + 1))
                strStationTo = Format(Val(EquipArray(J1 + 3)), "0000")
                ' This value sets the starting parity for the rod-constant swap below.
                intGetIBench = Val(dlglvldefaults.cboRdOnMk.Text)
                intFirstID = Val(Mid(FcnDesig(cntr), 48, 1))
                intSecondID = Val(Mid(FcnDesig(cntr), 50, 1))
                sngDistFt = Val(Mid(FcnDesig(cntr), 42, 5))
                Call PrintBRec(fInFile, strComment, strComment, intStaNo, sngDistFt, intFirstID, intSecondID, strStationTo, strNoteVal, intGetIBench, strObsHt, False)
                i = 1
                J1 = J1 + 3
            Else
                ' ParseData copies only quoted tokens into DesigArray, so a quoted second token
                ' makes the two match and marks the run's closing record; otherwise seven setup
                ' tokens are read.
                If EquipArray(J1 + 1) <> DesigArray(J1 + 1) Then
                    intCirNdx = Val(EquipArray(J1))
                    sngStationElev = Val(EquipArray(J1 + 1))
                    sngSideShot = Val(EquipArray(J1 + 2))
                    sngRO = Val(EquipArray(J1 + 3))
                    sngTotalOpen = Val(EquipArray(J1 + 4))
                    sngClos = Val(EquipArray(J1 + 5))
                    dblObsElev = Val(EquipArray(J1 + 6))
                    ' Sight distances come from the raw readings before scaling; Int drops the
                    ' fraction of the first reading only.
                    sngDistFtOldRB1 = Math.Abs(Int(sngStationElev) - sngSideShot)
                    sngDistFtOldRB2 = Math.Abs(Int(sngTotalOpen) - sngClos)
                    ' Readings are stored scaled by 200, so they are divided down here; for
                    ' example, 30000 becomes 150.0.
                    sngStationElev = sngStationElev / 200.0#
                    sngTotalOpen = sngTotalOpen / 200.0#
                    sngRO = sngRO / 200.0#
                    dblObsElev = dblObsElev / 200.0#
                    intRodNo1 = 2 'rod # for old Ro
                    intRodNo2 = 2 'rod # for Sum of heights
                    ' Rod constants swap between setups of alternating parity; with intGetIBench
                    ' 0, setup 1 applies constant 2 to the first difference and constant 1 to the
                    ' second.
                    If (intCirNdx + intGetIBench) Mod 2 = 0 Then
                        ' Example: readings 150.0 and 149.95 with a zero constant give |0.05| *
                        ' 1000 / 1.4142, about 35.36.
                        sngOldRB1 = Math.Abs(sngStationElev - sngRO + sngRodConst1 / 200.0#) * 1000.0# / Math.Sqrt(2)
                        sngOldRB2 = Math.Abs(sngTotalOpen - dblObsElev + sngRodConst2 / 200.0#) * 1000.0# / Math.Sqrt(2)
                    Else
                        sngOldRB1 = Math.Abs(sngStationElev - sngRO + sngRodConst2 / 200.0#) * 1000.0# / Math.Sqrt(2)
                        sngOldRB2 = Math.Abs(sngTotalOpen - dblObsElev + sngRodConst1 / 200.0#) * 1000.0# / Math.Sqrt(2)
                    End If

                    ' Raw distance differences are scaled by the stadia factor as a percentage;
                    ' with a difference of 120 and a factor of 100 the result stays 120.
                    sngDistFtOldRB1 = (sngDistFtOldRB1 * Val(dlglvldefaults.txtStadiaF.Text)) / 100.0#
                    sngDistFtOldRB2 = (sngDistFtOldRB2 * Val(dlglvldefaults.txtStadiaF.Text)) / 100.0#
                    ' The RB1 total accumulates the sum of both sight distances, and the RB2 total
                    ' accumulates their difference, across all setups of the run.
                    sngTotalPreviousBSToRB1 = sngTotalPreviousBSToRB1 + sngDistFtOldRB1 + sngDistFtOldRB2
                    sngTotalPreviousBSToRB2 = sngTotalPreviousBSToRB2 + sngDistFtOldRB1 - sngDistFtOldRB2
                    Call PrintSRec(fInFile, intCirNdx, sngStationElev, intRodNo1, sngOldRB1, sngDistFtOldRB1, sngTotalOpen, intRodNo2, sngOldRB2, sngDistFtOldRB2, -99, -99, sngRO, dblObsElev, "", "")

                    ' For first-order work, either half-difference above 0.15 flags the whole run
                    ' as a field reject when its closing record is written.
                    If gblVOrder = "1" Then
                        If sngOldRB1 > 0.15 Or sngOldRB2 > 0.15 Then blnFieldRej = True
                    End If
                    ' A setup consumes 7 tokens, counting the loop's own step.
                    J1 = J1 + 6
                Else
                    If i = 1 Then
                        intStaNo = Val(EquipArray(J1))
                        ' The from station, second distance and BInt come from the run's summary
                        ' record, not from the run file.
                        strStationFrom = Format(Val(Mid(FcnDesig(cntr), 57, 4)), "0000")
                        sngDistFt2 = Val(Mid(FcnDesig(cntr), 62, 5))
                        dblBInt = Val(Mid(FcnDesig(cntr), 75, 10))
                        ' The running difference is passed before the running sum.
                        Call PrintERec(fInFile, intStaNo, sngDistFt2, intFirstID, intSecondID, strStationFrom, intCirNdx, sngTotalPreviousBSToRB2, sngTotalPreviousBSToRB1, dblBInt, False, dblRodA, dblRodB, 1, blnFieldRej)
                        i = 0
                        ' A closing record consumes 2 tokens: the station number and the quoted
                        ' token.
                        J1 = J1 + 1
                    End If
                End If
            End If
        Next J1

        FileClose(fInFile, fErrFile)
        Exit Sub
ErrorHandler:    ' Error-handling routine.
        ' FileClose with no arguments closes every open file, including the partly written LVL
        ' file.
        FileClose()
        If ErrMsg = "" Then ErrMsg = Err.Description
        Call SaveErrorInfo(Err.Description, ErrMsg, "modTranslate", "DigiloopKernToLvl")
    End Sub

    ''' <summary>
    ''' Tokens are stored from index 1, with index 0 unused. A quoted token loses its quotes and may
    ''' contain spaces; for example, 12 "AB C" 7 gives "12", "AB C" and "7".
    ''' </summary>
    Public Sub ParseData(ByRef strInput As String, ByRef arrData() As String, ByRef arrDesig() As String)

        Dim i As Short
        Dim Temp As String = ""
        Dim midX As Short
        ' Only arrData is cleared; arrDesig is resized with Preserve, so at unquoted positions it
        ' keeps values from earlier calls.
        Erase arrData
        Temp = LTrim(strInput)
        i = 0
        Do Until Len(Temp) <= 0
            If Left(Temp, 1) = """" Then    'quoted text
                ' The closing quote must be present; with none, midX is 0 and the Mid length goes
                ' negative, which raises an error.
                midX = InStr(2, Temp, """")
                i = i + 1
                ReDim Preserve arrData(i)
                ReDim Preserve arrDesig(i)
                arrData(i) = Mid(Temp, 2, midX - 2)
                Temp = LTrim(Mid(Temp, midX + 1))
                arrDesig(i) = arrData(i)
            Else    'not quoted text
                ' The search starts at position 2 because position 1 holds the token's first
                ' character, never a space after LTrim.
                midX = InStr(2, Temp, " ")
                i = i + 1
                ReDim Preserve arrData(i)
                ReDim Preserve arrDesig(i)
                If midX > 1 Then    'space found
                    arrData(i) = Left(Temp, midX - 1)
                Else    'no space; last string is a variable
                    ' When no space remains, the rest of the text is the last token; midX is then
                    ' 0, and the Mid below yields an empty string, which ends the loop.
                    arrData(i) = Temp
                    Temp = ""
                End If
                Temp = LTrim(Mid(Temp, midX + 1))
            End If
        Loop

    End Sub
End Module
