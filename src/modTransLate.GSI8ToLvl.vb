Imports VB = Microsoft.VisualBasic
Imports System.String
Imports System.IO

Partial Module modTransLate
    ''' <summary>
    ''' Converts a raw file of fixed-column records into a level file made of P, I, C, B, S and E
    ''' records. ErrMsg is both the result and a staged message: it is set before each step that can
    ''' fail, so ErrHandler can say which step failed. It is cleared only on success. blnTemp is set
    ''' True when a 33 record is found.
    ''' </summary>
    Public Sub GSI8ToLvl(ByRef RawFile As String, ByRef LvlFile As String, ByRef ErrFile As String, ByRef blnTemp As Boolean, ByRef ErrMsg As String)
        Dim NewStadiaIntvl As Single
        Dim NewFracttm2 As Single
        Dim NewFracttm1 As Single
        Dim NewFractBS As Short
        Dim NewFullBSft As Double
        Dim NewStrBS As Short
        Dim BSRead2 As Double
        Dim blnFieldRej As Boolean
        Dim CRecFlag As Short
        Dim CodePointNum As Short
        Dim NewBrecV As Double
        Dim NewStadiaIntvlFS As Single
        Dim NewFracttm11 As Single
        Dim NewFracttmFS As Single
        Dim NewStrFS As Short
        Dim NewStrFS2 As Short
        Dim FSRead2 As Double
        Dim NewFullFSft As Double
        Dim IRecFlag As Short
        Dim LowTemp As Single
        Dim SumLowTemp As Double
        Dim SumUpTemp As Double
        Dim NewTally As Short
        Dim NewTally2 As Short
        Dim TempKnt As Integer
        Dim RodOnMk As Short
        Dim SetUpCount As Short
        Dim IntShotKnt As Short
        Dim FirstRecord As Short
        Dim PointNum As Short
        Dim BSum As Single
        Dim FSum As Single
        Dim UpTemp As Single
        Dim InFileA(0) As String
        Dim InFileB(0) As String
        Dim arrObsInit(999) As String
        Dim arrObsHt(999) As String
        Dim HasSunWind As Boolean
        Dim CodePointName As String = ""
        Dim NewCollim As Double
        Dim ArcTanVal As Double
        Dim SumDist As Single
        Dim TransDate As Date = Today
        Dim IntTemp As Single
        Dim EndTime As String = ""
        Dim intObsFile As Short
        Dim LvlFileNum As Short
        Dim ErrFileNum As Short
        Dim ObsIndex As Short
        Dim FirstFileReadJ As Integer
        Dim FirstFileReadK As Integer
        Dim strLineCode As String = ""
        Dim NewInstDOM As String = ""
        Dim NewDateRun As String = ""
        Dim strLineC As String = ""
        Dim strAccession As String = ""
        Dim MeanLowTemp As Double
        Dim MeanUpTemp As Double
        Dim NewInst1Collim As String = ""
        Dim ObserverInitials As String = ""
        Dim DateRun As String = ""
        Dim ObserverHt As String = ""
        Dim CollimPrompt As String
        Dim strLine As String = ""
        Dim strLineA As String = ""
        Dim strLineB As String = ""
        Dim FromObsFile As String = ""
        Dim NewRodDisp As String = ""
        Dim StartTemps(1000) As Single
        Dim StartTimes(1000) As String
        Dim strFileType As String = ""
        Dim SunCodes(1000) As Short
        Dim TempScale As String = ""
        Dim SumImb As Single
        Dim WindCodes(1000) As Short

        ' Each ErrMsg set below names the step under way. ErrHandler puts the error text before
        ' it.
        On Error GoTo ErrHandler
        ErrMsg = "Unable to open Observers.txt file!"
        intObsFile = FreeFile()
        ' Looks in the current folder first, then SupportFilePath. If neither has the file, the
        ' routine returns with ErrMsg still set, so the caller sees a failure.
        If File.Exists("Observers.txt") = True Then
            FileOpen(intObsFile, "Observers.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)
        ElseIf File.Exists(SupportFilePath & "Observers.txt") = True Then
            FileOpen(intObsFile, SupportFilePath & "Observers.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)
        Else
            Exit Sub
        End If

        Do While Not EOF(intObsFile)
            FromObsFile = LineInput(intObsFile)
            ' Columns 1-3 give the slot, columns 5-8 the observer's height and column 10 onward the
            ' name, kept as its initials. Non-numeric text gives slot 0, a repeated slot keeps the
            ' last line, and a slot over 999 raises an error handled by ErrHandler.
            ObsIndex = Val(Microsoft.VisualBasic.Left(FromObsFile, 3))
            arrObsHt(ObsIndex) = Microsoft.VisualBasic.Mid(FromObsFile, 5, 4)
            arrObsInit(ObsIndex) = GetFirstLetters(Microsoft.VisualBasic.Mid(FromObsFile, 10))
        Loop
        FileClose(intObsFile)

        ErrMsg = ""
        HasSunWind = False
        ' ErrMsg is cleared first, so any text left by this call or the next one means the
        ' conversion stops.
        FTA(RawFile, InFileA, strFileType, ErrMsg, False)

        If ErrMsg <> "" Then
            Exit Sub
        End If

        RemBlanksInArray(InFileA, InFileB, ErrMsg)

        If ErrMsg <> "" Then
            Exit Sub
        End If
        ' The first pass checks that every non-blank line has '+' in column 7. It also sets
        ' HasSunWind when a 9999 record has non-zero values in both columns 24-31 and 40-47. The
        ' number reported is the index into the array with blanks removed.
        SetUpCount = 0
        For FirstFileReadJ = LBound(InFileB) To UBound(InFileB)
            strLine = InFileB(FirstFileReadJ)
            If VB.Trim(strLine) <> "" And Microsoft.VisualBasic.Mid(strLine, 7, 1) <> "+" Then
                ErrMsg = "Not a valid raw Leica file / file record." & vbCrLf & _
                "'+' expected in col 7 (line number " & Str(FirstFileReadJ) & " )"
                Exit Sub
            ElseIf Microsoft.VisualBasic.Left(strLine, 2) = "41" Then
                If Microsoft.VisualBasic.Mid(strLine, 8, 1) = "?" Then
                    SetUpCount = SetUpCount + 1
                    IntShotKnt = 0
                ElseIf Microsoft.VisualBasic.Mid(strLine, 12, 4) = "9999" Then
                    If Len(strLine) > 16 Then
                        If Microsoft.VisualBasic.Mid(strLine, 24, 8) <> StrDup(8, "0") And Microsoft.VisualBasic.Mid(strLine, 40, 8) <> StrDup(8, "0") Then
                            HasSunWind = True
                        End If
                    End If
                End If
            End If
        Next FirstFileReadJ
        ' This pass fills the per-setup tables (start times, start temperatures, wind and sun codes)
        ' before anything is written. The C and B records for a setup are written at its first
        ' reading and need them. SetUpCount is rebuilt the same way in the main loop, so the
        ' indexes match.
        SetUpCount = 0
        For FirstFileReadK = LBound(InFileB) To UBound(InFileB)
            strLine = InFileB(FirstFileReadK)
            If FirstFileReadK < UBound(InFileB) Then
                strLineA = InFileB(FirstFileReadK + 1)
            End If
            If Microsoft.VisualBasic.Left(strLine, 2) = "41" Then
                If Microsoft.VisualBasic.Mid(strLine, 8, 1) = "?" Then
                    SetUpCount = SetUpCount + 1
                    IntShotKnt = 1
                ElseIf Microsoft.VisualBasic.Mid(strLine, 14, 2) = "11" Then

                    ' With sun/wind data the 11 record belongs to the next setup, so it is stored
                    ' one slot ahead. The C record at 741 reads from that slot too. OptSunWind
                    ' decides whether column 46 or 47 holds the sun code.
                    If HasSunWind Then
                        StartTimes(SetUpCount + 1) = Microsoft.VisualBasic.Mid(strLine, 28, 4)
                        If dlglvldefaults.OptSunWind.Checked Then
                            SunCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 46, 1))
                            WindCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                        Else
                            WindCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 46, 1))
                            SunCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                        End If
                    Else
                        If SetUpCount = 0 Then
                            SetUpCount = 1
                        End If
                        StartTimes(SetUpCount) = Microsoft.VisualBasic.Mid(strLine, 28, 4)
                        If Microsoft.VisualBasic.Mid(strLine, 55, 9) <> "+00000000" Then
                            ' "+00000000" means no value. Otherwise the value is divided by 10, so
                            ' "+00001234" gives 123.4. The tables hold 1000 setups; more raises an
                            ' error handled by ErrHandler.
                            StartTemps(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 55, 9)) / 10
                        End If
                    End If

                ElseIf Mid(InFileB(FirstFileReadK), 14, 2) = "33" And IntShotKnt = 1 Then
                    ' Fills in the start temperature only when the 11 record left it zero. A '.' in
                    ' columns 24-31 means the value is used as read instead of divided by 10.
                    If StartTemps(SetUpCount) = 0 Then
                        If InStr(Microsoft.VisualBasic.Mid(InFileB(FirstFileReadK), 24, 8), ".") > 0 Then
                            StartTemps(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 39, 9))
                        Else
                            StartTemps(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 39, 9)) / 10
                        End If
                    End If
                    blnTemp = True
                ElseIf Microsoft.VisualBasic.Mid(strLine, 12, 4) = "0099" Then
                    If HasSunWind Then
                        If dlglvldefaults.OptSunWind.Checked Then
                            SunCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 46, 1))
                            WindCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                        Else
                            WindCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 46, 1))
                            SunCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                        End If
                    Else
                        If Mid(InFileB(FirstFileReadK), 65, 2) = "45" Then
                            If dlglvldefaults.OptSunWind.Checked Then
                                SunCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 78, 1))
                                WindCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 79, 1))
                            Else
                                WindCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 78, 1))
                                SunCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 79, 1))
                            End If
                        End If
                    End If
                ElseIf Mid(InFileB(FirstFileReadK), 12, 4) = "9999" Then
                    ' A 9999 record starts a new setup unless the next line begins with
                    ' "+?......1" or "+?......2". That line starts the setup itself, so the count
                    ' is not raised twice.
                    If Mid(strLineA, 7, 9) <> "+?......1" And Mid(strLineA, 7, 9) <> "+?......2" Then
                        SetUpCount = SetUpCount + 1
                        IntShotKnt = 1
                    End If
                End If

            End If
        Next FirstFileReadK

        LvlFileNum = FreeFile()
        ErrMsg = "Unable to create " & LvlFile & "!"
        ' Output mode replaces any existing file of this name.
        FileOpen(LvlFileNum, LvlFile, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)

        ErrFileNum = FreeFile()
        ErrMsg = "Unable to create " & ErrFile & "!"
        FileOpen(ErrFileNum, ErrFile, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)

        ' Counters restart for the output pass. IntTemp stays -99 until a 33 or 99 record supplies
        ' a value.
        IntShotKnt = 0
        NewDateRun = ""
        FirstRecord = 1
        SetUpCount = 0
        IntTemp = -99
        strAccession = "L" & frmDataSet.txtAccession.Text
        ' The header takes "L" plus the accession, formatted by Fmt3 to 8 characters, then the
        ' project title.
        PrintLine(LvlFileNum, "P " & Fmt3(strAccession, 8) & " " & frmDataSet.txtProjTitle.Text)
        ' Each line is read with one line of look-behind (strLineC) and two of look-ahead
        ' (strLineA, strLineB). Near the end of the array these are blank, so their Mid tests
        ' fail. Some branches move FirstFileReadJ forward to use up records they have already
        ' read; the loop bound is fixed when the loop starts.
        For FirstFileReadJ = LBound(InFileB) To UBound(InFileB)
            If FirstFileReadJ > LBound(InFileB) Then
                strLineC = InFileB(FirstFileReadJ - 1)
            End If
            strLine = InFileB(FirstFileReadJ)
            If FirstFileReadJ < UBound(InFileB) Then
                strLineA = InFileB(FirstFileReadJ + 1)
            Else : strLineA = ""
            End If
            If FirstFileReadJ + 1 < UBound(InFileB) Then
                strLineB = InFileB(FirstFileReadJ + 2)
            Else : strLineB = ""
            End If

            ' 11 lines are reading records. They are skipped when the next line has A1, B1, A2 or
            ' B2 in columns 14-15.
            If Microsoft.VisualBasic.Left(strLine, 2) = "11" And Microsoft.VisualBasic.Mid(strLineA, 14, 2) <> "A1" And _
            Microsoft.VisualBasic.Mid(strLineA, 14, 2) <> "B1" And _
            Microsoft.VisualBasic.Mid(strLineA, 14, 2) <> "A2" And _
            Microsoft.VisualBasic.Mid(strLineA, 14, 2) <> "B2" Then

                PointNum = Val(Microsoft.VisualBasic.Mid(strLine, 12, 4))
                ' An 83 code in columns 17-18 starts a fresh block. Second readings and their counts
                ' and errors are cleared so values from the previous block do not carry over.
                If Microsoft.VisualBasic.Mid(strLine, 17, 2) = "83" Then
                    IntShotKnt = 0
                    FirstRecord = 1
                    BSRead2 = 0
                    FSRead2 = 0
                    NewStrBS = 0
                    NewStrFS = 0
                    NewFracttm1 = 0
                    NewFracttmFS = 0
                End If

                Select Case Microsoft.VisualBasic.Mid(strLine, 33, 3)
                    Case "331"
                        If FirstRecord = 1 Then
                            If DateRun = "" Then
                                ' Asked only when no "1" record gave a date. An empty answer
                                ' leaves DateRun blank, so the prompt returns at the next block.
                                DateRun = InputBox("Enter date of running YYMMDD", "Translate Wild/Leica Raw File", "", -1, -1)
                            End If
                            If IRecFlag = 0 Then
                                If TempScale = "" Then
                                    TempScale = dlglvldefaults.cboTempScale.Text
                                End If
                                PrintIRec(LvlFileNum, ObserverHt, TempScale)
                                IRecFlag = 1
                            End If
                            If CRecFlag = 0 Then
                                CollimPrompt = "Enter collimation value in seconds" & vbCrLf & "for running date " & DateRun & ":"
                                ' Turns the collimation from seconds into a slope times 1000. For
                                ' example, 10" is 10/3600 degrees, tan of which is 0.00004848, so
                                ' the result is 0.04848. Non-numeric input gives Val 0 and so 0.
                                NewCollim = Val(InputBox(CollimPrompt, "Translate Wild/Leica Raw File", "", -1, -1))
                                ArcTanVal = Deg2Rad(NewCollim / 3600)
                                NewCollim = Math.Tan(ArcTanVal) * 1000
                                If TempScale = "" Then
                                    TempScale = dlglvldefaults.cboTempScale.Text
                                End If
                                ' The smallest slot is 1, matching the second pass, which also
                                ' stores the first setup's start data in slot 1.
                                If SetUpCount = 0 Then
                                    SetUpCount = 1
                                End If
                                PrintCRec(LvlFileNum, StartTimes(SetUpCount), DateRun, NewCollim, StartTemps(SetUpCount), TempScale)
                                CRecFlag = 1
                            End If
                            If SetUpCount = 0 Then
                                SetUpCount = 1
                            End If
                            PrintBRec(LvlFileNum, ObserverInitials, ObserverInitials, PointNum, StartTemps(SetUpCount), WindCodes(SetUpCount), SunCodes(SetUpCount), StartTimes(SetUpCount), DateRun, RodOnMk, ObserverHt, blnTemp)
                            If ObserverInitials = "" Then
                                PrintLine(ErrFileNum, "Observer initials not found.")
                            End If
                            FirstRecord = 0
                        End If
                        ' When the next line is another 331, this reading is not parsed and only
                        ' the later one is used.
                        If Microsoft.VisualBasic.Mid(strLineA, 8, 8) <> "!" & StrDup(4, ".") & "331" Then
                            ' The raw value is divided by 1000, then scaled by the unit code in
                            ' column 22. For example, "001234567" with code 8 gives 1234.567 / 100
                            ' = 12.34567. Code 1 divides by 3.28083333333333, the US survey feet
                            ' in a metre.
                            NewStadiaIntvl = Val(Microsoft.VisualBasic.Mid(strLine, 23, 9)) / 1000
                            Select Case Microsoft.VisualBasic.Mid(strLine, 22, 1)
                                Case "1"
                                    NewStadiaIntvl = NewStadiaIntvl / 3.28083333333333
                                Case "6"
                                    NewStadiaIntvl = NewStadiaIntvl / 10
                                Case "7"
                                    NewStadiaIntvl = NewStadiaIntvl / 32.8083333333333
                                Case "8"
                                    NewStadiaIntvl = NewStadiaIntvl / 100
                            End Select
                            NewFullBSft = Val(Microsoft.VisualBasic.Mid(strLine, 39, 9)) / 1000
                            Select Case Microsoft.VisualBasic.Mid(strLine, 38, 1)
                                Case "1"
                                    NewFullBSft = NewFullBSft / 3.28083333333333
                                Case "6"
                                    NewFullBSft = NewFullBSft / 10
                                Case "7"
                                    NewFullBSft = NewFullBSft / 32.8083333333333
                                Case "8"
                                    NewFullBSft = NewFullBSft / 100
                            End Select

                            ' Columns 49-51 choose the layout. "52." or "521" put a count in
                            ' columns 55-59 and a value in 60-63 with its unit code in 54. "390"
                            ' puts a count in 55-63. A "391" word at 65-67 then replaces the value
                            ' with columns 71-79, unit code in 70.
                            Select Case Microsoft.VisualBasic.Mid(strLine, 49, 3)
                                Case "52.", "521"
                                    NewFractBS = Val(Microsoft.VisualBasic.Mid(strLine, 55, 5))
                                    NewFracttm2 = Val(Microsoft.VisualBasic.Mid(strLine, 60, 4))
                                    Select Case Microsoft.VisualBasic.Mid(strLine, 54, 1)
                                        Case "1"
                                            NewFracttm2 = NewFracttm2 / 3.28083333333333
                                        Case "6"
                                            NewFracttm2 = NewFracttm2 / 10
                                        Case "7"
                                            NewFracttm2 = NewFracttm2 / 32.8083333333333
                                        Case "8"
                                            NewFracttm2 = NewFracttm2 / 100
                                    End Select
                                Case "390"
                                    NewFractBS = Val(Microsoft.VisualBasic.Mid(strLine, 55, 9))
                            End Select

                            If Microsoft.VisualBasic.Mid(strLine, 65, 3) = "391" Then
                                NewFracttm2 = Val(Microsoft.VisualBasic.Mid(strLine, 71, 9))
                                Select Case Microsoft.VisualBasic.Mid(strLine, 70, 1)
                                    Case "1"
                                        NewFracttm2 = NewFracttm2 / 3.28083333333333
                                    Case "6"
                                        NewFracttm2 = NewFracttm2 / 10
                                    Case "7"
                                        NewFracttm2 = NewFracttm2 / 32.8083333333333
                                    Case "8"
                                        NewFracttm2 = NewFracttm2 / 100
                                End Select
                            End If
                        End If
                    Case "332"

                        ' The loop index moves two here and Next adds one more, so this line, the
                        ' next line and the repeated 332 two lines on are all passed over. Only
                        ' the readings after the repeat are used.
                        If Mid(strLineB, 8, 8) = "!" & StrDup(4, ".") & "332" Then
                            FirstFileReadJ = FirstFileReadJ + 2
                            strLine = ""
                            strLineA = ""
                            strLineB = ""
                        Else
                            NewStadiaIntvlFS = Val(Microsoft.VisualBasic.Mid(strLine, 23, 9)) / 1000
                            Select Case Microsoft.VisualBasic.Mid(strLine, 22, 1)
                                Case "1"
                                    NewStadiaIntvlFS = NewStadiaIntvlFS / 3.28083333333333
                                Case "6"
                                    NewStadiaIntvlFS = NewStadiaIntvlFS / 10
                                Case "7"
                                    NewStadiaIntvlFS = NewStadiaIntvlFS / 32.8083333333333
                                Case "8"
                                    NewStadiaIntvlFS = NewStadiaIntvlFS / 100
                            End Select
                            NewFullFSft = Val(Microsoft.VisualBasic.Mid(strLine, 39, 9)) / 1000
                            Select Case Microsoft.VisualBasic.Mid(strLine, 38, 1)
                                Case "1"
                                    NewFullFSft = NewFullFSft / 3.28083333333333
                                Case "6"
                                    NewFullFSft = NewFullFSft / 10
                                Case "7"
                                    NewFullFSft = NewFullFSft / 32.8083333333333
                                Case "8"
                                    NewFullFSft = NewFullFSft / 100
                            End Select
                            Select Case Microsoft.VisualBasic.Mid(strLine, 49, 3)
                                Case "52.", "521"
                                    NewStrFS2 = Val(Microsoft.VisualBasic.Mid(strLine, 55, 5))
                                    NewFracttm11 = Val(Microsoft.VisualBasic.Mid(strLine, 60, 4))
                                    Select Case Microsoft.VisualBasic.Mid(strLine, 54, 1)
                                        Case "1"
                                            NewFracttm11 = NewFracttm11 / 3.28083333333333
                                        Case "6"
                                            NewFracttm11 = NewFracttm11 / 10
                                        Case "7"
                                            NewFracttm11 = NewFracttm11 / 32.8083333333333
                                        Case "8"
                                            NewFracttm11 = NewFracttm11 / 100
                                    End Select
                                Case "390"
                                    NewStrFS2 = Val(Microsoft.VisualBasic.Mid(strLine, 55, 9))
                            End Select

                            If Microsoft.VisualBasic.Mid(strLine, 65, 3) = "391" Then
                                NewFracttm11 = Val(Microsoft.VisualBasic.Mid(strLine, 71, 9))
                                Select Case Microsoft.VisualBasic.Mid(strLine, 70, 1)
                                    Case "1"
                                        NewFracttm11 = NewFracttm11 / 3.28083333333333
                                    Case "6"
                                        NewFracttm11 = NewFracttm11 / 10
                                    Case "7"
                                        NewFracttm11 = NewFracttm11 / 32.8083333333333
                                    Case "8"
                                        NewFracttm11 = NewFracttm11 / 100
                                End Select
                            End If
                        End If
                        ' A "71." word at columns 81-83 gives a point number in 92-95. When it is
                        ' non-zero it replaces PointNum in the next E record.
                        If Microsoft.VisualBasic.Mid(strLine, 81, 3) = "71." Then
                            CodePointNum = Val(Microsoft.VisualBasic.Mid(strLine, 92, 4))
                            If CodePointNum = 0 Then
                                CodePointName = RemLeadZeros(VB.Trim(Microsoft.VisualBasic.Mid(strLine, 88)))
                            End If
                        End If

                    Case "335"
                        If Microsoft.VisualBasic.Mid(strLineA, 8, 8) <> "!" & StrDup(4, ".") & "331" Then

                            BSRead2 = Val(Microsoft.VisualBasic.Mid(strLine, 39, 9)) / 1000
                            Select Case Microsoft.VisualBasic.Mid(strLine, 38, 1)
                                Case "1"
                                    BSRead2 = BSRead2 / 3.28083333333333
                                Case "6"
                                    BSRead2 = BSRead2 / 10
                                Case "7"
                                    BSRead2 = BSRead2 / 32.8083333333333
                                Case "8"
                                    BSRead2 = BSRead2 / 100
                            End Select
                            Select Case Microsoft.VisualBasic.Mid(strLine, 49, 3)
                                Case "52.", "521"
                                    ' This count adds to the one stored by the 331 record.
                                    ' NewFractBS is a Short, so a total above 32767 raises an
                                    ' overflow that goes to ErrHandler.
                                    NewFractBS = NewFractBS + Val(Microsoft.VisualBasic.Mid(strLine, 55, 5))
                                    NewFracttm1 = Val(Microsoft.VisualBasic.Mid(strLine, 60, 4))
                                    Select Case Microsoft.VisualBasic.Mid(strLine, 54, 1)
                                        Case "1"
                                            NewFracttm1 = NewFracttm1 / 3.28083333333333
                                        Case "6"
                                            NewFracttm1 = NewFracttm1 / 10
                                        Case "7"
                                            NewFracttm1 = NewFracttm1 / 32.8083333333333
                                        Case "8"
                                            NewFracttm1 = NewFracttm1 / 100
                                    End Select
                                Case "390"
                                    NewStrBS = Val(Microsoft.VisualBasic.Mid(strLine, 55, 9))
                            End Select

                            If Microsoft.VisualBasic.Mid(strLine, 65, 3) = "391" Then 'Need stadia data & bs data for reporting.
                                NewFracttm1 = Val(Microsoft.VisualBasic.Mid(strLine, 71, 9))
                                Select Case Microsoft.VisualBasic.Mid(strLine, 70, 1)
                                    Case "1"
                                        NewFracttm1 = NewFracttm1 / 3.28083333333333
                                    Case "6"
                                        NewFracttm1 = NewFracttm1 / 10
                                    Case "7"
                                        NewFracttm1 = NewFracttm1 / 32.8083333333333
                                    Case "8"
                                        NewFracttm1 = NewFracttm1 / 100
                                End Select
                            End If
                        End If

                    Case "336"
                        ' When the next line is a 331, this line and that 331 are both passed
                        ' over: the index moves one here and Next adds one more.
                        If Mid(strLineA, 8, 8) = "!" & StrDup(4, ".") & "331" Then
                            strLine = ""
                            strLineA = ""
                            FirstFileReadJ = FirstFileReadJ + 1
                        Else
                            FSRead2 = Val(Microsoft.VisualBasic.Mid(strLine, 39, 9)) / 1000
                            Select Case Microsoft.VisualBasic.Mid(strLine, 38, 1)
                                Case "1"
                                    FSRead2 = FSRead2 / 3.28083333333333
                                Case "6"
                                    FSRead2 = FSRead2 / 10
                                Case "7"
                                    FSRead2 = FSRead2 / 32.8083333333333
                                Case "8"
                                    FSRead2 = FSRead2 / 100
                            End Select
                            Select Case Microsoft.VisualBasic.Mid(strLine, 49, 3)
                                Case "52.", "521"
                                    NewFracttmFS = Val(Microsoft.VisualBasic.Mid(strLine, 60, 4))
                                    Select Case Microsoft.VisualBasic.Mid(strLine, 54, 1)
                                        Case "1"
                                            NewFracttmFS = NewFracttmFS / 3.28083333333333
                                        Case "6"
                                            NewFracttmFS = NewFracttmFS / 10
                                        Case "7"
                                            NewFracttmFS = NewFracttmFS / 32.8083333333333
                                        Case "8"
                                            NewFracttmFS = NewFracttmFS / 100
                                    End Select
                                Case "390"
                                    NewStrFS = Val(Microsoft.VisualBasic.Mid(strLine, 55, 9))
                            End Select

                            If Microsoft.VisualBasic.Mid(strLine, 65, 3) = "391" Then
                                NewFracttmFS = Val(Microsoft.VisualBasic.Mid(strLine, 71, 9))
                                Select Case Microsoft.VisualBasic.Mid(strLine, 70, 1)
                                    Case "1"
                                        NewFracttmFS = NewFracttmFS / 3.28083333333333
                                    Case "6"
                                        NewFracttmFS = NewFracttmFS / 10
                                    Case "7"
                                        NewFracttmFS = NewFracttmFS / 32.8083333333333
                                    Case "8"
                                        NewFracttmFS = NewFracttmFS / 100
                                End Select
                            End If
                        End If

                    ' Closes one sight. With a second reading pair (BSRead2 > 0) the height
                    ' difference is the mean of the two differences. For example, BS 1.500, BSRead2
                    ' 1.502, FS 1.200 and FSRead2 1.204 give (1.500 + 1.502 - 1.200 - 1.204) / 2
                    ' = 0.299. Otherwise it is the single difference BS - FS.
                    Case "572", "573", "574"
                        IntShotKnt = IntShotKnt + 1
                        BSum = BSum + NewStadiaIntvl
                        FSum = FSum + NewStadiaIntvlFS
                        If BSRead2 > 0 Then
                            NewBrecV = NewBrecV + ((NewFullBSft + BSRead2 - NewFullFSft - FSRead2) / 2)
                        Else
                            NewBrecV = NewBrecV + NewFullBSft - NewFullFSft
                        End If
                        ' A 41 record with 33 in columns 14-15 after the sight carries two values
                        ' (columns 23-31 and 39-47, divided by 10). Both are summed for the E
                        ' record averages. The index is advanced so that record is not read again.
                        If Microsoft.VisualBasic.Left(strLineA, 2) = "41" And Microsoft.VisualBasic.Mid(strLineA, 14, 2) = "33" Then
                            LowTemp = Val(Microsoft.VisualBasic.Mid(InFileB(FirstFileReadJ + 1), 23, 9)) / 10
                            SumLowTemp = SumLowTemp + LowTemp
                            NewTally = NewTally + 1
                            UpTemp = Val(Microsoft.VisualBasic.Mid(InFileB(FirstFileReadJ + 1), 39, 9)) / 10
                            IntTemp = UpTemp
                            SumUpTemp = SumUpTemp + UpTemp
                            NewTally2 = NewTally2 + 1
                            FirstFileReadJ = FirstFileReadJ + 1
                            strLine = ""
                            If Microsoft.VisualBasic.Mid(strLineA, 14, 2) = "99" Then 'Sun/wind found
                                EndTime = Microsoft.VisualBasic.Mid(strLineA, 28, 4)
                                If HasSunWind Then
                                    RodOnMk = Val(Microsoft.VisualBasic.Mid(strLineA, 79, 1))
                                    If dlglvldefaults.OptSunWind.Checked Then
                                        SunCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 78, 1))
                                        WindCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 79, 1))
                                    Else
                                        WindCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLineA, 46, 1))
                                        SunCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLineA, 47, 1))
                                    End If
                                Else
                                    RodOnMk = Val(Microsoft.VisualBasic.Mid(strLineA, 47, 1))
                                    If Val(Microsoft.VisualBasic.Mid(strLineA, 56, 8)) <> 0 Then
                                        IntTemp = Val(Microsoft.VisualBasic.Mid(strLineA, 56, 8)) / 10
                                    End If
                                    If Microsoft.VisualBasic.Mid(strLine, 65, 2) = "45" Then
                                        If dlglvldefaults.OptSunWind.Checked Then
                                            SunCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLineA, 78, 1))
                                            WindCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLineA, 79, 1))
                                        Else
                                            WindCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLineA, 78, 1))
                                            SunCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLineA, 79, 1))

                                        End If
                                    End If

                                End If
                                FirstFileReadJ = FirstFileReadJ + 1
                                strLine = ""
                            End If
                        End If
                        ' And binds tighter than Or, so this is true when either of the next two
                        ' lines is a 41 record with 22 in columns 14-15. The block is then backed
                        ' out: every total added above is subtracted again and no S record is
                        ' written.
                        If Microsoft.VisualBasic.Left(strLineA, 2) = "41" And Microsoft.VisualBasic.Mid(strLineA, 14, 2) = "22" Or _
                            Microsoft.VisualBasic.Left(strLineB, 2) = "41" And Microsoft.VisualBasic.Mid(strLineB, 14, 2) = "22" Then
                            IntShotKnt = IntShotKnt - 1
                            BSum = BSum - NewStadiaIntvl
                            FSum = FSum - NewStadiaIntvlFS
                            If strLine = "" Then
                                SumLowTemp = SumLowTemp - LowTemp
                                SumUpTemp = SumUpTemp - UpTemp
                                NewTally = NewTally - 1
                                NewTally2 = NewTally2 - 1
                            End If
                            If BSRead2 > 0 Then
                                NewBrecV = NewBrecV - ((NewFullBSft + BSRead2 - NewFullFSft - FSRead2) / 2)
                            Else
                                NewBrecV = NewBrecV - NewFullBSft + NewFullFSft
                            End If
                        Else
                            ' With a second reading pair, each side's two values and counts are
                            ' combined by SDev2 before printing.
                            If BSRead2 > 0 Then
                                NewFracttm2 = SDev2(NewFracttm2, NewFractBS, NewFracttm1, NewStrBS)
                                NewFracttm11 = SDev2(NewFracttm11, NewStrFS2, NewFracttmFS, NewStrFS)
                            End If
                            PrintSRec(LvlFileNum, IntShotKnt, NewFullBSft, NewFractBS + NewStrBS, NewFracttm2, NewStadiaIntvl, NewFullFSft, NewStrFS2 + NewStrFS, NewFracttm11, NewStadiaIntvlFS, LowTemp, UpTemp, BSRead2, FSRead2, "", "")

                            ' blnFieldRej stays set until the next E record is written; PrintERec
                            ' then clears it through ByRef.
                            If gblVOrder = "1" Then
                                If NewFracttm2 > 0.15 Or NewFracttm11 > 0.15 Then
                                    blnFieldRej = True
                                End If
                            End If
                            ' Clears the second-reading parts so the next sight uses the
                            ' single-difference formula unless it has its own 335/336 records.
                            BSRead2 = 0
                            FSRead2 = 0
                            NewStrBS = 0
                            NewStrFS = 0
                            NewFracttm1 = 0
                            NewFracttmFS = 0
                        End If
                End Select
            Else

                ' For other 41 records, column 8 decides: '?' starts a setup, '!' is only counted,
                ' and anything else is a code from columns 8-15 with leading zeros removed.
                If Microsoft.VisualBasic.Left(strLine, 2) = "41" Then
                    Select Case Microsoft.VisualBasic.Mid(strLine, 8, 1)

                        Case "?"
                            ' A setup start with digit 1-4 in column 15 closes the previous setup.
                            ' An E record is written only when the height difference is non-zero.
                            ' Both tallies are raised to at least 1 so the averages never divide
                            ' by zero.
                            If Val(Microsoft.VisualBasic.Mid(strLine, 15, 1)) >= 1 And Val(Microsoft.VisualBasic.Mid(strLine, 15, 1)) <= 4 Then
                                If Math.Abs(NewBrecV) > 0 Then
                                    If NewTally = 0 Then
                                        NewTally = 1
                                    End If
                                    If NewTally2 = 0 Then
                                        NewTally2 = 1
                                    End If
                                    If CodePointNum > 0 Then
                                        PointNum = CodePointNum
                                    End If
                                    SumImb = BSum - FSum
                                    SumDist = BSum + FSum
                                    MeanLowTemp = SumLowTemp / NewTally
                                    MeanUpTemp = SumUpTemp / NewTally2
                                    PrintERec(LvlFileNum, PointNum, IntTemp, WindCodes(SetUpCount), SunCodes(SetUpCount), EndTime, IntShotKnt, SumImb, SumDist, NewBrecV, blnTemp, MeanLowTemp, MeanUpTemp, RodOnMk, blnFieldRej)
                                    NewBrecV = 0
                                    BSum = 0
                                    FSum = 0
                                    IntShotKnt = 0
                                    NewTally = 0
                                    NewTally2 = 0
                                    SumLowTemp = 0
                                    SumUpTemp = 0
                                    RodOnMk = 1
                                    CodePointNum = 0
                                    BSRead2 = 0
                                    FSRead2 = 0
                                End If
                                ' Moves to the next setup's table slot even when no E record was
                                ' written.
                                SetUpCount = SetUpCount + 1
                            End If
                        Case "!"
                            TempKnt = TempKnt + 1
                        Case Else
                            strLineCode = RemLeadZeros(Microsoft.VisualBasic.Mid(strLine, 8, 8))
                            Select Case strLineCode
                                Case "1"
                                    DateRun = Microsoft.VisualBasic.Mid(strLine, 30, 2) & Microsoft.VisualBasic.Mid(strLine, 26, 4)
                                    If DateRun <> NewDateRun Then
                                        IRecFlag = 0
                                        CRecFlag = 0
                                        NewDateRun = DateRun
                                    End If
                                    ' Sun/wind files hold the initials at columns 77-79 and always
                                    ' use "C". Other files hold them at 45-47, and a '1' in column
                                    ' 79 gives "F".
                                    If HasSunWind Then
                                        ObserverInitials = Microsoft.VisualBasic.Mid(strLine, 77, 3)
                                        TempScale = "C"
                                    Else
                                        ObserverInitials = Microsoft.VisualBasic.Mid(strLine, 45, 3)
                                        NewInst1Collim = RemLeadZeros(Microsoft.VisualBasic.Mid(strLine, 56, 8))
                                        If Microsoft.VisualBasic.Mid(strLine, 79, 1) = "1" Then
                                            TempScale = "F"
                                        Else
                                            TempScale = "C"
                                        End If

                                    End If
                                    ' Numeric initials index the Observers tables directly and
                                    ' must be 0-999. Text initials use the first matching code.
                                    ' With no match, ObserverHt keeps its earlier value.
                                    If IsNumeric(ObserverInitials) Then
                                        ObserverHt = arrObsHt(CInt(Val(ObserverInitials)))
                                        ObserverInitials = arrObsInit(CInt(Val(ObserverInitials)))
                                    Else
                                        If VB.Trim(ObserverInitials) <> "" Then
                                            For ObsIndex = LBound(arrObsInit) To UBound(arrObsInit)
                                                If arrObsInit(ObsIndex) = ObserverInitials Then
                                                    ObserverHt = arrObsHt(ObsIndex)
                                                    Exit For
                                                End If
                                            Next ObsIndex
                                        Else
                                            If dlglvldefaults.txtObserver.Text <> "" Then
                                                ObserverInitials = dlglvldefaults.txtObserver.Text
                                                For ObsIndex = LBound(arrObsInit) To UBound(arrObsInit)
                                                    If arrObsInit(ObsIndex) = ObserverInitials Then
                                                        ObserverHt = arrObsHt(ObsIndex)
                                                        Exit For
                                                    End If
                                                Next ObsIndex

                                            Else
                                                PrintLine(ErrFileNum, "Observers initials not found.")
                                            End If
                                        End If
                                    End If
                                    ' Written back so the dialog's scale follows the file.
                                    dlglvldefaults.cboTempScale.Text = TempScale
                                Case "2"
                                    ' The "2" record holds the instrument serial (columns 24-31)
                                    ' and the rod serials (56-63 and 72-79). Any blank serial
                                    ' falls back to the dialog's default.
                                    IntSerial(0) = RemLeadZeros(Microsoft.VisualBasic.Mid(strLine, 24, 8))
                                    If IntSerial(0) = "" Then
                                        IntSerial(0) = dlglvldefaults.txtInstSerial.Text
                                    End If
                                    GetInstData(IntSerial(0), NewInstDOM, TransDate, ErrMsg)
                                    dlglvldefaults.txtInstSerial.Text = IntSerial(0)
                                    ' The code and stadia factor are taken from fixed positions
                                    ' (11-13 and 78-80) in the returned description.
                                    dlglvldefaults.txtInstCode.Text = Microsoft.VisualBasic.Mid(NewInstDOM, 11, 3)
                                    dlglvldefaults.txtStadiaF.Text = Microsoft.VisualBasic.Mid(NewInstDOM, 78, 3)
                                    ' Columns 40-47 are used as read when column 39-47 holds a
                                    ' '.', and divided by 10 otherwise. Then they are converted as
                                    ' at 270.
                                    If InStr(Microsoft.VisualBasic.Mid(strLine, 39, 9), ".") > 0 Then
                                        NewCollim = Val(RemLeadZeros(Microsoft.VisualBasic.Mid(strLine, 40, 8)))
                                    Else
                                        NewCollim = Val(RemLeadZeros(Microsoft.VisualBasic.Mid(strLine, 40, 8))) / 10
                                    End If
                                    ArcTanVal = Deg2Rad(NewCollim / 3600)
                                    NewCollim = Math.Tan(ArcTanVal) * 1000

                                    RodOneSerial(0) = RemLeadZeros(Microsoft.VisualBasic.Mid(strLine, 56, 8))
                                    If RodOneSerial(0) = "" Then
                                        RodOneSerial(0) = dlglvldefaults.txtRod1Serial.Text
                                    End If
                                    GetRodData(RodOneSerial(0), 1, NewRodDisp, ErrMsg)
                                    dlglvldefaults.txtRod1Serial.Text = RodOneSerial(0)
                                    dlglvldefaults.txtRod1Code.Text = Microsoft.VisualBasic.Mid(NewRodDisp, 11, 3)

                                    RodTwoSerial(0) = RemLeadZeros(Microsoft.VisualBasic.Mid(strLine, 72, 8))
                                    If RodTwoSerial(0) = "" Then
                                        RodTwoSerial(0) = dlglvldefaults.txtRod2Serial.Text
                                    End If
                                    GetRodData(RodTwoSerial(0), 2, NewRodDisp, ErrMsg)
                                    dlglvldefaults.txtRod2Serial.Text = RodTwoSerial(0)
                                    dlglvldefaults.txtRod2Code.Text = Microsoft.VisualBasic.Mid(NewRodDisp, 11, 3)
                                    ' Saves the serials so they become the defaults next time.
                                    dlglvldefaults.SaveDefaults()
                                    PrintIRec(LvlFileNum, ObserverHt, TempScale)
                                    IRecFlag = 1
                                    ' When the next line is an 11 record, its start data is read
                                    ' now so the C record below has it.
                                    If Microsoft.VisualBasic.Left(strLineA, 2) = "41" And RemLeadZeros(Microsoft.VisualBasic.Mid(strLineA, 8, 8)) = "11" Then
                                        If HasSunWind Then
                                            StartTimes(SetUpCount + 1) = Microsoft.VisualBasic.Mid(strLineA, 28, 4)
                                            RodOnMk = Val(Microsoft.VisualBasic.Mid(strLineA, 79, 1))
                                            If dlglvldefaults.OptSunWind.Checked Then
                                                SunCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 46, 1))
                                                WindCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                                            Else
                                                WindCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 46, 1))
                                                SunCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                                            End If
                                        Else
                                            StartTimes(SetUpCount) = Microsoft.VisualBasic.Mid(strLineA, 28, 4)
                                            RodOnMk = Val(Microsoft.VisualBasic.Mid(strLineA, 47, 1))
                                            If Val(Microsoft.VisualBasic.Mid(strLineA, 56, 8)) <> 0 Then
                                                StartTemps(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLineA, 55, 9)) / 10
                                            End If
                                        End If
                                    End If

                                    If HasSunWind Then
                                        PrintCRec(LvlFileNum, StartTimes(SetUpCount + 1), DateRun, NewCollim, StartTemps(SetUpCount + 1), TempScale)
                                    Else
                                        PrintCRec(LvlFileNum, StartTimes(SetUpCount), DateRun, NewCollim, StartTemps(SetUpCount), TempScale)
                                    End If

                                    CRecFlag = 1
                                Case "11"
                                    If HasSunWind Then
                                        StartTimes(SetUpCount + 1) = Microsoft.VisualBasic.Mid(strLine, 28, 4)
                                        WindCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 46, 1))
                                        SunCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                                        RodOnMk = Val(Microsoft.VisualBasic.Mid(strLine, 79, 1))
                                    Else
                                        StartTimes(SetUpCount) = Microsoft.VisualBasic.Mid(strLine, 28, 4)
                                        RodOnMk = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                                        If Microsoft.VisualBasic.Mid(strLine, 55, 9) <> "+00000000" Then
                                            StartTemps(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 55, 9)) / 10
                                        End If
                                    End If
                                ' 22 records are handled by the look-ahead at 563.
                                Case "22"

                                Case "33"
                                    LowTemp = Val(Microsoft.VisualBasic.Mid(strLine, 23, 9)) / 10
                                    UpTemp = Val(Microsoft.VisualBasic.Mid(strLine, 39, 9)) / 10
                                    IntTemp = UpTemp
                                    TempKnt = TempKnt + 1

                                Case "99"
                                    EndTime = Microsoft.VisualBasic.Mid(strLine, 28, 4)
                                    If HasSunWind Then
                                        RodOnMk = Val(Microsoft.VisualBasic.Mid(strLine, 79, 1))
                                        If dlglvldefaults.OptSunWind.Checked Then
                                            SunCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 46, 1))
                                            WindCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                                        Else
                                            WindCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 46, 1))
                                            SunCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                                        End If
                                        PointNum = Val(Microsoft.VisualBasic.Mid(strLine, 60, 4))
                                    Else

                                        RodOnMk = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                                        If Microsoft.VisualBasic.Mid(strLine, 55, 9) <> "+00000000" Then
                                            IntTemp = Val(Microsoft.VisualBasic.Mid(strLine, 55, 9)) / 10
                                        End If
                                        If dlglvldefaults.OptSunWind.Checked Then
                                            SunCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 46, 1))
                                            WindCodes(SetUpCount + 1) = Val(Microsoft.VisualBasic.Mid(strLine, 47, 1))
                                        Else
                                            WindCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 78, 1))
                                            SunCodes(SetUpCount) = Val(Microsoft.VisualBasic.Mid(strLine, 79, 1))
                                        End If
                                    End If

                                Case "9999"

                                    ' Same close-out as the '?' branch. It is skipped when the
                                    ' next line starts a setup, so the E record and the count are
                                    ' not repeated.
                                    If Mid(strLineA, 7, 9) <> "+?......1" And Mid(strLineA, 7, 9) <> "+?......2" Then
                                        If Math.Abs(NewBrecV) > 0 Then 'This accommodates extra reading for sun/wind
                                            If NewTally = 0 Then
                                                NewTally = 1
                                            End If
                                            If NewTally2 = 0 Then
                                                NewTally2 = 1
                                            End If
                                            If CodePointNum > 0 Then
                                                PointNum = CodePointNum
                                            End If
                                            SumImb = BSum - FSum
                                            SumDist = BSum + FSum
                                            MeanLowTemp = SumLowTemp / NewTally
                                            MeanUpTemp = SumUpTemp / NewTally2
                                            PrintERec(LvlFileNum, PointNum, IntTemp, WindCodes(SetUpCount), SunCodes(SetUpCount), EndTime, IntShotKnt, SumImb, SumDist, NewBrecV, blnTemp, MeanLowTemp, MeanUpTemp, RodOnMk, blnFieldRej)
                                            NewBrecV = 0
                                            BSum = 0
                                            FSum = 0
                                            IntShotKnt = 0
                                            NewTally = 0
                                            NewTally2 = 0
                                            SumLowTemp = 0
                                            SumUpTemp = 0
                                            RodOnMk = 1
                                            CodePointNum = 0
                                        End If
                                        SetUpCount = SetUpCount + 1
                                    End If
                            End Select

                    End Select
                End If
            End If
        Next FirstFileReadJ

        ' The last setup has no following setup record to close it, so it is written here once the
        ' loop ends.
        If Math.Abs(NewBrecV) > 0 Then
            If NewTally = 0 Then
                NewTally = 1
            End If
            If NewTally2 = 0 Then
                NewTally2 = 1
            End If
            If CodePointNum > 0 Then
                PointNum = CodePointNum
            End If
            SumImb = BSum - FSum
            SumDist = BSum + FSum
            MeanLowTemp = SumLowTemp / NewTally
            MeanUpTemp = SumUpTemp / NewTally2
            PrintERec(LvlFileNum, PointNum, IntTemp, WindCodes(SetUpCount), SunCodes(SetUpCount), EndTime, IntShotKnt, SumImb, SumDist, NewBrecV, blnTemp, MeanLowTemp, MeanUpTemp, RodOnMk, blnFieldRej)
            BSum = 0
            FSum = 0
            NewTally = 0
            NewTally2 = 0
            SumLowTemp = 0
            SumUpTemp = 0
            CodePointNum = 0
        End If
        FileClose(LvlFileNum, ErrFileNum) 'Close output files
        ErrMsg = ""
        Exit Sub
ErrHandler:
        ' FileClose with no arguments closes every open file, including Observers.txt if reading
        ' it failed.
        FileClose()
        ErrMsg = Err.Description & vbCrLf & ErrMsg
        SaveErrorInfo(Err.Description, ErrMsg, "modTranslate", "GSI8ToLvl")
    End Sub


End Module
