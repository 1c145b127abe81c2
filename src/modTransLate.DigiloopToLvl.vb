Option Strict Off
Option Explicit On

Partial Module modTransLate
    ''' <summary>
    ''' Builds the level file from a loop data file, using Observers.txt and the rod and instrument
    ''' lookups. Any runtime error goes to GotError, which closes every open file.
    ''' </summary>
    Public Sub DigiloopToLvl(ByRef RawFile As String, ByRef LvlFile As String, ByRef ErrFile As String, ByRef blnTemp As Boolean, ByRef ErrMsg As String)
        Dim ECULlist(999) As String
        Dim ECULwithht(999) As String

        Dim CDate2 As Date = Today

        Dim FileNum As Short
        Dim IDate As String = ""
        Dim TBSNO As String = ""
        Dim RecNo As Short
        Dim TotRec As Short
        Dim errorflg As Boolean
        Dim ROD1 As String = ""
        Dim Order As String = ""
        Dim OHts As String
        Dim ASRs As Short
        Dim SumBSDs As Double
        Dim SumInts As Single
        Dim SumDiffs As Single
        Dim ASRoHt As Single
        Dim EndASR As Single
        Dim ASR As Double
        Dim IntCode As String = ""
        Dim ObsZen As String = ""
        Dim ObsZ As Double
        Dim ObsZHr As Short
        Dim ObsHt As Single
        Dim Shot As Single
        Dim RodShot As Double
        Dim RodCrtn As Single
        Dim TempObsZhr As Short
        Dim TempObsHt As Single
        Dim RodTemp As Single
        Dim RodTempend1 As Single
        Dim InRecNo As Short
        Dim RodNum12 As Short
        Dim EculRecNo As Short
        Dim TempSumBSDs As Double
        Dim TempAvgInts As Double
        Dim TempSumInts As Double
        Dim TempELev As Double
        Dim TempIntNums As Short
        Dim TempMsBSDs As Short
        Dim UProbeHt As Short
        Dim LProbeHt As Short
        Dim CodeInfo As String = ""
        Dim ECUL As String = ""
        Dim RawContents As String = ""
        Dim RawArray(0) As String
        Dim RefArray(0) As String

        On Error GoTo GotError
        ErrMsg = ""

        ' One file number is reused for Observers.txt, the raw file and the level file, so each is
        ' closed before the next is opened.
        FileNum = FreeFile()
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
            ' Observer lines hold the number in characters 1-3, the height in 5-8 and the name
            ' from 10. A repeated number overwrites the earlier entry, and a number over 999
            ' raises an error.
            EculRecNo = CShort(Val(Left(CodeInfo, 3)))
            ECULwithht(EculRecNo) = Mid(CodeInfo, 5, 4)
            ECULlist(EculRecNo) = GetFirstLetters(Mid(CodeInfo, 10))
        End While
        FileClose(FileNum)
        If RawFile = "" Then
            ErrMsg = "File not found!"
            Exit Sub
        End If

        FileOpen(FileNum, RawFile, OpenMode.Input)
        RawContents = InputString(FileNum, LOF(FileNum))
        FileClose(FileNum)

        ' Dropping CR and turning LF into a space makes the file one space-separated string for
        ' ParseData.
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

        ' Index 11 is the highest field read before the user is prompted.
        If UBound(RawArray) > 10 Then
            ' Field 2 holds the order in character 3, the class in 4 and the order code in 5-6.
            Dlglvldefaults.txtOrder.Text = Mid(RawArray(2), 3, 1)
            Dlglvldefaults.txtClass.Text = Mid(RawArray(2), 4, 1)

            Order = Mid(RawArray(2), 5, 2)
            ''// get the job info and d/m/y
            IDate = RawArray(4)
            ' A five-digit date gets a leading zero, e.g. "10523" becomes "010523".
            If Len(IDate) = 5 Then IDate = "0" & IDate
            CDate2 = CnvDt2(IDate)
            OHts = RawArray(5)
            If Len(OHts) = 3 Then OHts = "0" & OHts

            ASRoHt = CSng(Val(RawArray(6)))
            ASRs = CShort(Val(RawArray(8)))
            ''// get the Rod Codes and Calibration Dates
            RodOneSerial(0) = RawArray(9)
            GetRodData(RodOneSerial(0), 0, ROD1, ErrMsg)
            Dlglvldefaults.txtRod1Serial.Text = RodOneSerial(0)
            ' Saves the RodOnecode as code number maynot be valid
            Dlglvldefaults.txtRod1Code.Text = Mid$(ROD1, 11, 3)

            RodTwoSerial(0) = RawArray(10)

            ' A blank second rod serial falls back to the first rod's serial.
            If RodTwoSerial(0) = "" Then RodTwoSerial(0) = RodOneSerial(0)
            ' ROD1 is reused to hold the second rod's record.
            GetRodData(RodTwoSerial(0), 0, ROD1, ErrMsg)

            Dlglvldefaults.txtRod2Serial.Text = RodTwoSerial(0)

            ' Saves the RodONecode as code number may not be valid
            Dlglvldefaults.txtRod2Code.Text = Mid$(ROD1, 11, 3)


            IntSerial(0) = RawArray(11)

            GetInstData(IntSerial(0), IntCode, CDate2, ErrMsg)
            Dlglvldefaults.txtInstSerial.Text = IntSerial(0)

            If IntCode <> "" Then
                Dlglvldefaults.txtInstCode.Text = Mid(IntCode, 11, 3)
                Dlglvldefaults.txtStadiaF.Text = Mid(IntCode, 78, 3)
            End If


            TBSNO = RawArray(UBound(RawArray))
            For EculRecNo = 1 To UBound(ECULlist)
                If TBSNO = ECULlist(EculRecNo) Then
                    InRecNo = EculRecNo
                    Exit For
                End If
            Next EculRecNo


            ' The typed number picks the observer height. Non-numeric input gives 0.
            InRecNo = CShort(Val(InputBox("Enter observers number:", "Translate Digiloop File", "001")))

            ' A stored height of "0.00" is replaced for this run by the typed value.
            If ECULwithht(InRecNo) = "0.00" Then

                ECULwithht(InRecNo) = InputBox("Enter observer height:", "Translate Digiloop File", "0.00")

            End If

            Dim blnTempScale As String = GetSetting(My.Application.Info.Title, "Defaults", "TempScale", "C")
            ' A decimal point in field 29 means the shots carry rod temperatures. blnTemp is
            ' ByRef, so the caller sees it.
            If InStr(1, RawArray(29), ".") > 0 Then
                If Val(Dlglvldefaults.txtLProbeHt.Text) = 0 Then Dlglvldefaults.txtLProbeHt.Text = "0.30"
                If Val(Dlglvldefaults.txtUProbeHt.Text) = 0 Then Dlglvldefaults.txtUProbeHt.Text = "1.30"
                blnTemp = True

            End If
            PrintIRec(FileNum, ECULwithht(InRecNo), blnTempScale)

            '//'get coniditions
            IDate = RawArray(13)
            If Len(IDate) = 5 Then IDate = "0" & IDate
            ObsZen = RawArray(14)
            If Len(ObsZen) = 3 Then ObsZen = "0" & ObsZen
            ASR = CDbl(Val(RawArray(15)))
            ' Arc seconds become degrees, then radians, then tan × 1000, e.g. 206.265" gives about
            ' 1.000.
            ASR = Deg2Rad(ASR / 3600)
            ASR = Math.Tan(ASR) * 1000
            ' The dialog's scale replaces the saved setting for the condition record.
            blnTempScale = Dlglvldefaults.cboTempScale.Text

            PrintCRec(FileNum, ObsZen, IDate, ASR, ASRoHt, blnTempScale)

            ' The option decides which of the last two probe fields is the upper height.
            If Dlglvldefaults.OptSunWind.Checked Then
                UProbeHt = CShort(Val(RawArray(UBound(RawArray) - 2)))
                LProbeHt = CShort(Val(RawArray(UBound(RawArray) - 1)))
            Else
                LProbeHt = CShort(Val(RawArray(UBound(RawArray) - 2)))
                UProbeHt = CShort(Val(RawArray(UBound(RawArray) - 1)))


            End If

            RodNum12 = 1
            PrintBRec(FileNum, TBSNO, TBSNO, ASRs, ASRoHt, LProbeHt, UProbeHt, OHts, IDate, RodNum12, ECULwithht(InRecNo), blnTemp)
            If InStr(1, RawArray(29), ".") > 0 Then
                blnTemp = True
            End If

            ' Shots start at field 24. Each takes 5 fields, or 8 with temperatures. The extra 4
            ' (+3) steps plus the loop step move to the next shot.
            For EculRecNo = 24 To UBound(RawArray) '// read all the rest of data line

                ' These guards keep every index read below within the array.
                If blnTemp And (EculRecNo + 7 > UBound(RawArray)) Then Exit For
                '// need at least this many. 
                If EculRecNo + 4 > UBound(RawArray) Then Exit For


                ''//get observation data
                RecNo = CShort(Val(RawArray(EculRecNo)))
                TotRec += 1
                ObsZ = Val(RawArray(EculRecNo + 1))
                Shot = CSng(Val(RawArray(EculRecNo + 2)))
                RodShot = Val(RawArray(EculRecNo + 3))
                RodCrtn = CSng(Val(RawArray(EculRecNo + 4)))
                If blnTemp Then
                    RodTempend1 = CSng(Val(RawArray(EculRecNo + 5)))
                    RodTemp = CSng(Val(RawArray(EculRecNo + 7)))
                    TempELev += RodTemp
                    TempSumInts += RodTempend1
                    TempMsBSDs += 1

                    TempIntNums += 1
                    EculRecNo += 3
                Else
                    RodTemp = -99.0
                    RodTempend1 = -99.0

                End If
                ObsHt = 10
                TempObsHt = 10
                ObsZHr = 3

                TempObsZhr = 3
                ' For example, Shot 1.5 and RodCrtn 1.2 add 2.7 to SumInts and 0.3 to SumDiffs.
                SumBSDs = SumBSDs + ObsZ - RodShot
                SumInts = SumInts + Shot + RodCrtn
                SumDiffs = SumDiffs + Shot - RodCrtn

                PrintSRec(FileNum, RecNo, ObsZ, ObsZHr, ObsHt, Shot, RodShot, TempObsZhr, TempObsHt, RodCrtn, RodTemp, RodTempend1, 0, 0, "", "")


                If gblVOrder = "1" Then
                    If ObsHt > 0.15 Or TempObsHt > 0.15 Then errorflg = True
                End If
                ''# get Stations
                EculRecNo = EculRecNo + 4
                ' "E_" after a shot ends the shots. Exit For leaves EculRecNo on the shot's last
                ' field.
                If RawArray(EculRecNo + 1) = "E_" Then Exit For


            Next EculRecNo


            ' EculRecNo now points at "E_". The end fields sit at +2 and +4 to +7 from it.
            EculRecNo = EculRecNo + 1
            ' The end record is written only when all its fields exist.
            If Not (EculRecNo + 7 > UBound(RawArray)) Then
                ECUL = RawArray(EculRecNo + 2)
                If Len(ECUL) < 4 Then ECUL = "0" & ECUL
                ASRs = CShort(Val(RawArray(EculRecNo + 4)))
                EndASR = CSng(Val(RawArray(EculRecNo + 5)))

                If Dlglvldefaults.OptSunWind.Checked Then
                    UProbeHt = CShort(Val(RawArray(EculRecNo + 6)))
                    LProbeHt = CShort(Val(RawArray(EculRecNo + 7)))
                Else
                    LProbeHt = CShort(Val(RawArray(EculRecNo + 6)))
                    UProbeHt = CShort(Val(RawArray(EculRecNo + 7)))
                End If
                'Temp averages

                If TempMsBSDs = 0 Then TempMsBSDs = 1
                If TempIntNums = 0 Then TempIntNums = 1
                TempSumBSDs = TempELev / TempMsBSDs
                TempAvgInts = TempSumInts / TempMsBSDs

                PrintERec(FileNum, ASRs, EndASR, LProbeHt, UProbeHt, ECUL, TotRec, SumDiffs, SumInts, SumBSDs, blnTemp, TempSumBSDs, TempAvgInts, RodNum12, errorflg)
            End If
        End If
        FileClose(FileNum, ErrFileNum)
        Exit Sub

GotError:
        ' With no arguments, FileClose shuts every open file, including the log.
        FileClose()
        If ErrMsg = "" Then ErrMsg = Err.Description

        SaveErrorInfo(Err.Description, ErrMsg, "modTranslate", "DigiLoopToLvl")
    End Sub

End Module
