' Converts a Digiloop raw levelling file into a level file and an error file, with observer
' numbers, heights and initials loaded from Observers.txt. The raw text between braces is split
' into fields by ParseData. Header fields at fixed indexes fill the defaults dialog and feed the
' I, C and B records. Shot groups from index 24 run up to an "E_" marker, and their totals go into
' the closing E record. Runtime errors jump to GotError, which closes every open file and reports
' the problem through ErrMsg.
Option Strict Off
Option Explicit On

Partial Module modTransLate
    Public Sub DigiloopToLvl(ByRef RawFile As String, ByRef LvlFile As String, ByRef ErrFile As String, ByRef blnTemp As Boolean, ByRef ErrMsg As String)
        ' Both arrays are indexed by the observer number taken from the first three characters of
        ' each Observers.txt line, so a number above 999 raises an error that lands in GotError.
        Dim arrInitials(999) As String
        Dim arrObsHt(999) As String

        Dim CDate2 As Date = Today

        Dim FileNum As Short
        Dim IDate As String = ""
        Dim ObsInit As String = ""
        Dim RecNo As Short
        Dim TotRec As Short
        Dim errorflg As Boolean
        Dim ROD1 As String = ""
        Dim Order As String = ""
        Dim StartTime As String
        Dim StaSSN As Short
        Dim SumElDif As Double
        Dim SumDist As Single
        Dim SumImb As Single
        Dim StartTemp As Single
        Dim EndTemp As Single
        Dim ASR As Double
        Dim InstInfo As String = ""
        Dim CollTime As String = ""
        Dim BSRead As Double
        Dim BSNum As Short
        Dim BSErr As Single
        Dim BSDist As Single
        Dim FSRead As Double
        Dim FSDist As Single
        Dim FSNum As Short
        Dim FSErr As Single
        Dim LowTemp As Single
        Dim UpTemp As Single
        Dim InRecNo As Short
        Dim RodNum12 As Short
        Dim Ndx As Short
        Dim MeanLowTemp As Double
        Dim MeanUpTemp As Double
        Dim SumUpTemp As Double
        Dim SumLowTemp As Double
        Dim UpTempCount As Short
        Dim LowTempCount As Short
        Dim Sun As Short
        Dim Wind As Short
        Dim CodeInfo As String = ""
        Dim EndTime As String = ""
        Dim RawContents As String = ""
        Dim RawArray(0) As String
        Dim RefArray(0) As String

        On Error GoTo GotError
        ErrMsg = ""

        FileNum = FreeFile()
        ' Observers.txt is looked for in the current directory first, then under SupportFilePath.
        ' If neither exists, the sub exits before the raw file is opened.
        If My.Computer.FileSystem.FileExists("Observers.txt") Then
            FileOpen(FileNum, "Observers.txt", OpenMode.Input)
        ElseIf My.Computer.FileSystem.FileExists(SupportFilePath & "Observers.txt") Then
            FileOpen(FileNum, SupportFilePath & "Observers.txt", OpenMode.Input)
        Else
            ErrMsg = ("Observers.txt file not found!")
            Exit Sub

        End If

        While Not EOF(FileNum)
            CodeInfo = LineInput(FileNum)
            ' Each observer line holds the number in columns 1-3, the height in columns 5-8 and a
            ' name from column 10. GetFirstLetters turns that name into initials.
            Ndx = CShort(Val(Left(CodeInfo, 3)))
            arrObsHt(Ndx) = Mid(CodeInfo, 5, 4)
            arrInitials(Ndx) = GetFirstLetters(Mid(CodeInfo, 10))
        End While
        FileClose(FileNum)
        ' Only an empty name gets this message; a nonexistent path fails in FileOpen and goes to
        ' GotError.
        If RawFile = "" Then
            ErrMsg = "File not found!"
            Exit Sub
        End If

        FileOpen(FileNum, RawFile, OpenMode.Input)
        RawContents = InputString(FileNum, LOF(FileNum))
        FileClose(FileNum)

        ' Carriage returns are dropped and line feeds become spaces, so "a CR LF b" becomes "a b"
        ' and the whole file parses as one line.
        RawContents = Replace(RawContents, ChrW(13), "")
        RawContents = Replace(RawContents, vbLf, " ")
        ' Only text after the first "{" and before "}" is parsed.
        If InStr(1, RawContents, "{") > 0 Then

            RawContents = Mid(RawContents, InStr(1, RawContents, "{") + 1)
        End If
        If InStr(1, RawContents, "}") > 0 Then
            RawContents = Left(RawContents, InStr(1, RawContents, "}") - 1)
        End If

        ParseData(RawContents, RawArray, RefArray)
        FileOpen(FileNum, LvlFile, OpenMode.Output)

        Dim ErrFileNum As Short = FreeFile()
        FileOpen(ErrFileNum, ErrFile, OpenMode.Output)

        ' With 11 or fewer fields the header indexes are not there, so both output files are
        ' created but left empty.
        If UBound(RawArray) > 10 Then
            ' Characters 3 and 4 of field 2 give order and class, and characters 5-6 are kept in
            ' Order.
            Dlglvldefaults.txtOrder.Text = Mid(RawArray(2), 3, 1)
            Dlglvldefaults.txtClass.Text = Mid(RawArray(2), 4, 1)

            Order = Mid(RawArray(2), 5, 2)
            ''// get the job info and d/m/y
            IDate = RawArray(4)
            ' A five-digit date such as "51023" becomes "051023" so CnvDt2 gets six digits.
            If Len(IDate) = 5 Then IDate = "0" & IDate
            CDate2 = CnvDt2(IDate)
            StartTime = RawArray(5)
            If Len(StartTime) = 3 Then StartTime = "0" & StartTime

            StartTemp = CSng(Val(RawArray(6)))
            StaSSN = CShort(Val(RawArray(8)))
            ''// get the Rod Codes and Calibration Dates
            RodOneSerial(0) = RawArray(9)
            ' GetRodData returns the rod record in ROD1, and characters 11-13 of it are shown as
            ' the rod code. A blank second serial falls back to rod one.
            GetRodData(RodOneSerial(0), 0, ROD1, ErrMsg)
            Dlglvldefaults.txtRod1Serial.Text = RodOneSerial(0)
            ' Saves the RodOnecode as code number maynot be valid
            Dlglvldefaults.txtRod1Code.Text = Mid$(ROD1, 11, 3)

            RodTwoSerial(0) = RawArray(10)

            If RodTwoSerial(0) = "" Then RodTwoSerial(0) = RodOneSerial(0)
            GetRodData(RodTwoSerial(0), 0, ROD1, ErrMsg)

            Dlglvldefaults.txtRod2Serial.Text = RodTwoSerial(0)

            ' Saves the RodONecode as code number may not be valid
            Dlglvldefaults.txtRod2Code.Text = Mid$(ROD1, 11, 3)


            IntSerial(0) = RawArray(11)

            ' The instrument lookup is given the header date in CDate2. Characters 11-13 of the
            ' record are the instrument code and 78-80 the stadia factor.
            GetInstData(IntSerial(0), InstInfo, CDate2, ErrMsg)
            Dlglvldefaults.txtInstSerial.Text = IntSerial(0)

            If InstInfo <> "" Then
                Dlglvldefaults.txtInstCode.Text = Mid(InstInfo, 11, 3)
                Dlglvldefaults.txtStadiaF.Text = Mid(InstInfo, 78, 3)
            End If


            ObsInit = RawArray(UBound(RawArray))
            For Ndx = 1 To UBound(arrInitials)
                If ObsInit = arrInitials(Ndx) Then
                    InRecNo = Ndx
                    Exit For
                End If
            Next Ndx


            ' Whatever is typed indexes arrObsHt; non-numeric input gives observer 0.
            InRecNo = CShort(Val(InputBox("Enter observers number:", "Translate Digiloop File", "001")))

            If arrObsHt(InRecNo) = "0.00" Then

                arrObsHt(InRecNo) = InputBox("Enter observer height:", "Translate Digiloop File", "0.00")

            End If

            Dim strTempScale As String = GetSetting(My.Application.Info.Title, "Defaults", "TempScale", "C")
            ' A decimal point in field 29 marks a file carrying temperatures. The probe heights
            ' are set only when blank or zero, and blnTemp widens each shot group.
            If InStr(1, RawArray(29), ".") > 0 Then
                If Val(Dlglvldefaults.txtLProbeHt.Text) = 0 Then Dlglvldefaults.txtLProbeHt.Text = "0.30"
                If Val(Dlglvldefaults.txtUProbeHt.Text) = 0 Then Dlglvldefaults.txtUProbeHt.Text = "1.30"
                blnTemp = True

            End If
            PrintIRec(FileNum, arrObsHt(InRecNo), strTempScale)

            '//'get coniditions
            IDate = RawArray(13)
            If Len(IDate) = 5 Then IDate = "0" & IDate
            CollTime = RawArray(14)
            If Len(CollTime) = 3 Then CollTime = "0" & CollTime
            ' ASR arrives in arc seconds: divided by 3600 for degrees, then converted to radians,
            ' with tan times 1000. For example, 3600 gives tan(1°) × 1000 ≈ 17.455.
            ASR = CDbl(Val(RawArray(15)))
            ASR = Deg2Rad(ASR / 3600)
            ASR = Math.Tan(ASR) * 1000
            strTempScale = Dlglvldefaults.cboTempScale.Text

            PrintCRec(FileNum, CollTime, IDate, ASR, StartTemp, strTempScale)

            ' The option decides which of the last two fields is the sun code.
            If Dlglvldefaults.OptSunWind.Checked Then
                ' At the start, sun and wind are the second- and third-from-last fields.
                Sun = CShort(Val(RawArray(UBound(RawArray) - 2)))
                Wind = CShort(Val(RawArray(UBound(RawArray) - 1)))
            Else
                Wind = CShort(Val(RawArray(UBound(RawArray) - 2)))
                Sun = CShort(Val(RawArray(UBound(RawArray) - 1)))


            End If

            RodNum12 = 1
            PrintBRec(FileNum, ObsInit, ObsInit, StaSSN, StartTemp, Wind, Sun, StartTime, IDate, RodNum12, arrObsHt(InRecNo), blnTemp)
            If InStr(1, RawArray(29), ".") > 0 Then
                blnTemp = True
            End If

            ' A shot is record number, BS reading, BS distance, FS reading and FS distance; with
            ' temperatures the upper value sits at +5 and the lower at +7. Ndx moves by 4, plus 3
            ' with temperatures, plus the loop's 1, so shots are 5 or 8 fields apart.
            For Ndx = 24 To UBound(RawArray) '// read all the rest of data line

                ' These guards keep every index read below within RawArray.
                If blnTemp And (Ndx + 7 > UBound(RawArray)) Then Exit For
                '// need at least this many. 
                If Ndx + 4 > UBound(RawArray) Then Exit For


                ''//get observation data
                RecNo = CShort(Val(RawArray(Ndx)))
                ' TotRec counts shots for the E record.
                TotRec += 1
                BSRead = Val(RawArray(Ndx + 1))
                BSDist = CSng(Val(RawArray(Ndx + 2)))
                FSRead = Val(RawArray(Ndx + 3))
                FSDist = CSng(Val(RawArray(Ndx + 4)))
                If blnTemp Then
                    UpTemp = CSng(Val(RawArray(Ndx + 5)))
                    LowTemp = CSng(Val(RawArray(Ndx + 7)))
                    SumLowTemp += LowTemp
                    SumUpTemp += UpTemp
                    LowTempCount += 1

                    UpTempCount += 1
                    Ndx += 3
                Else
                    LowTemp = -99.0
                    UpTemp = -99.0

                End If
                ' Fixed errors and counts are used because each shot supplies a single reading.
                ' With 10 here, the check below sets errorflg whenever gblVOrder is "1".
                BSErr = 10
                FSErr = 10
                BSNum = 3

                FSNum = 3
                ' For example, BSDist 1.5 and FSDist 1.2 add 2.7 to SumDist and 0.3 to SumImb.
                SumElDif = SumElDif + BSRead - FSRead
                SumDist = SumDist + BSDist + FSDist
                SumImb = SumImb + BSDist - FSDist

                ' The trailing zeros and empty strings fill the S record fields this format does
                ' not supply.
                PrintSRec(FileNum, RecNo, BSRead, BSNum, BSErr, BSDist, FSRead, FSNum, FSErr, FSDist, LowTemp, UpTemp, 0, 0, "", "")


                If gblVOrder = "1" Then
                    If BSErr > 0.15 Or FSErr > 0.15 Then errorflg = True
                End If
                ''# get Stations
                Ndx = Ndx + 4
                ' "E_" after a shot ends the shots. Exit For leaves Ndx on the shot's last
                ' field.
                If RawArray(Ndx + 1) = "E_" Then Exit For


            Next Ndx


            ' Ndx now points at "E_". The end fields sit at +2 and +4 to +7 from it.
            Ndx = Ndx + 1
            ' The end fields are read only if enough remain; otherwise no E record is written.
            If Not (Ndx + 7 > UBound(RawArray)) Then
                EndTime = RawArray(Ndx + 2)
                ' A short end time such as "945" becomes "0945".
                If Len(EndTime) < 4 Then EndTime = "0" & EndTime
                StaSSN = CShort(Val(RawArray(Ndx + 4)))
                EndTemp = CSng(Val(RawArray(Ndx + 5)))

                If Dlglvldefaults.OptSunWind.Checked Then
                    Sun = CShort(Val(RawArray(Ndx + 6)))
                    Wind = CShort(Val(RawArray(Ndx + 7)))
                Else
                    Wind = CShort(Val(RawArray(Ndx + 6)))
                    Sun = CShort(Val(RawArray(Ndx + 7)))
                End If
                'Temp averages

                If LowTempCount = 0 Then LowTempCount = 1
                ' Forcing a zero count to 1 makes the means come out 0 when no temperatures were
                ' read, instead of dividing by zero.
                If UpTempCount = 0 Then UpTempCount = 1
                MeanLowTemp = SumLowTemp / LowTempCount
                MeanUpTemp = SumUpTemp / LowTempCount

                PrintERec(FileNum, StaSSN, EndTemp, Wind, Sun, EndTime, TotRec, SumImb, SumDist, SumElDif, blnTemp, MeanLowTemp, MeanUpTemp, RodNum12, errorflg)
            End If
        End If
        ' The normal path closes only the level and error files it opened.
        FileClose(FileNum, ErrFileNum)
        Exit Sub

GotError:
        ' FileClose with no arguments closes every open file. ErrMsg keeps any message set
        ' earlier, such as one from the lookups, and otherwise takes the runtime description.
        FileClose()
        If ErrMsg = "" Then ErrMsg = Err.Description

        SaveErrorInfo(Err.Description, ErrMsg, "modTranslate", "DigiLoopToLvl")
    End Sub

End Module
