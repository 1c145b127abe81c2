' Converts a Topcon digital-level XML export into a level file of begin, setup and end records.
' After loading the observer table and reading the raw file through FTA and RemBlanksInArray, it
' joins the lines, splits them on "<DLRun>" and "<DLMeasurement>", and pulls each value out by
' searching for its opening and closing tags. Point names are matched against, and appended to,
' the shared Des list between LowSSN and HighSSN. Readings are converted to meters, and paired
' back and fore readings are summed per run before PrintBRec, PrintSRec and PrintERec write them.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient
Partial Module modTransLate

    Public Sub TopconXMLTolvl(ByRef RawFile As String, ByRef LvlFile As String, ByRef ErrFile As String, ByRef ErrMsg As String)
        Dim Temp() As String, FrontDefault As Boolean

        Dim Desc As String = ""
        Dim DescAry() As String
        Dim BS As Single, BD As Double
        Dim FS As Single, FD As Double, H As Double, HS As Single
        Dim ErrAry As Single, H3 As Double, H4 As Single
        Dim EndMeas As Boolean, M1 As Boolean
        Dim Ac As Single, dist As Double, Tok As Object
        Dim H1 As Single, H6 As Double, IntPt As Short
        Dim RawLine As Short
        Dim ErrOutLine As Short
        Dim TopDate As Date, AngBS As String = ""
        Dim AngFS As String = ""
        ' Sized 0 to 999 so the three-digit index at the start of each Observers.txt line can
        ' address them; a larger index raises an error and jumps to Err_Hand.
        Dim ITStations(999) As String
        Dim ITHts(999) As String
        Dim LevelFile As Short
        Dim ObsLine As String = ""
        Dim tempfilenum As Short, Msg$
        Dim ClassLine As String = ""
        Dim SetupNo As Short, Obs As Short, ProjNo As Short, DL As Short
        Dim ThisSetup As String = ""
        Dim LastBS As String = ""
        Dim TempDist As String = ""
        Dim TempLen As String = ""
        Dim Units As String = ""
        Dim ToPoint As String = ""
        Dim strFileType As String = ""
        Dim ptType As String = ""
        Dim Back As Boolean = False
        Dim Angle As Boolean = False

        ReDim Temp(0)
        ReDim DescAry(0)

        On Error GoTo Err_Hand
        RawLine = FreeFile()
        ErrMsg = ""
        ' The copy of Observers.txt in the working folder is preferred; otherwise the one under
        ' SupportFilePath is read.
        If My.Computer.FileSystem.FileExists("Observers.txt") Then
            FileOpen(RawLine, "Observers.txt", OpenMode.Input)
        Else
            FileOpen(RawLine, SupportFilePath & "Observers.txt", OpenMode.Input)
        End If
        Do Until EOF(RawLine)
            ObsLine = LineInput(RawLine)
            ' Each line holds a three-digit index, a four-character station in columns 5-8 and,
            ' from column 10, text reduced by GetFirstLetters.
            DL = Val(Left(ObsLine, 3))
            ITStations(DL) = Mid(ObsLine, 5, 4)
            ITHts(DL) = GetFirstLetters(Mid(ObsLine, 10))
        Loop
        FileClose(RawLine)

        FTA(RawFile, Temp, strFileType, ErrMsg, False)
        ' Errors from reading or cleaning the raw file return before any output file is opened.
        If Not ErrMsg = "" Then Exit Sub
        RemBlanksInArray(Temp, DescAry, ErrMsg)
        If Not ErrMsg = "" Then Exit Sub

        LevelFile = FreeFile()
        ' Preset so a failed open has a message, though Err_Hand replaces ErrMsg with
        ' Err.Description.
        ErrMsg = "Unable to create " & LvlFile & "!"
        FileOpen(LevelFile, LvlFile, OpenMode.Output)

        ErrOutLine = FreeFile()

        FileOpen(ErrOutLine, ErrFile, OpenMode.Output)

        Dim xmlstring As String
        xmlstring = Join(Temp, "")
        Dim RawData() As String
        RawData = Split(xmlstring, "<DLRun>")
        Dim DLRun() As String, DLMeasurement() As String, dl2 As Short, i As Short, dateofdata As String
        Dim Point() As String, ptai As Short

        Dim StartIndex As Int16, EndIndex As Int16

        ' Adding the tag length (23 here, 6 for "<Note>", 11 for "<PointName>", and so on) steps
        ' past the opening tag, so Mid returns only the text between the tags.
        StartIndex = InStr(1, RawData(0), "<DistanceUnitIndicator>") + 23
        EndIndex = InStr(1, RawData(0), "</DistanceUnitIndicator>")
        Units = Mid(RawData(0), StartIndex, EndIndex - StartIndex)

        ' Any indicator other than "USFeet" is treated as meters.
        If Units = "USFeet" Then
            Units = "FT"
        Else
            Units = "MT"
        End If
        For DL = LBound(RawData) To UBound(RawData)
            If DL > 0 Then 'First DLRun is a header with no data - just process the data after the header
                StartIndex = InStr(1, RawData(DL), "<Note>") + 6
                EndIndex = InStr(1, RawData(DL), "</Note>")
                Desc = Mid(RawData(DL), StartIndex, EndIndex - StartIndex)
                ' The search starts at 2 so a leading underscore is not taken as the separator; a
                ' note "BM1_BM7" gives ThisSetup "BM1" and LastBS "BM7". Without an underscore,
                ' both keep the previous run's values.
                If InStr(2, Desc, "_") > 0 Then
                    ThisSetup = Left(Desc, InStr(2, Desc, "_") - 1)
                    LastBS = Mid(Desc, InStr(2, Desc, "_") + 1)
                End If
            End If
            ' Element 0 is the text before the first measurement; it has no "<Type>" and is
            ' skipped below. Totals and the setup count restart for each run.
            DLMeasurement = Split(RawData(DL), "<DLMeasurement>")
            SetupNo = 0
            FS = 0
            ErrAry = 0
            FD = 0
            For dl2 = LBound(DLMeasurement) To UBound(DLMeasurement)
                If InStr(1, DLMeasurement(dl2), "<Type>") > 0 Then
                    StartIndex = InStr(1, DLMeasurement(dl2), "<Type>") + 6
                    EndIndex = InStr(1, DLMeasurement(dl2), "</Type>")
                    ptType = Mid(DLMeasurement(dl2), StartIndex, EndIndex - StartIndex)
                    StartIndex = InStr(1, DLMeasurement(dl2), "<PointName>") + 11
                    EndIndex = InStr(1, DLMeasurement(dl2), "</PointName>")
                    ToPoint = Mid(DLMeasurement(dl2), StartIndex, EndIndex - StartIndex)
                    'Make the ToPoint match what we're using as a design point code
                    For ProjNo = LowSSN To HighSSN
                        ' A trailing A, B or C is dropped when the rest matches a designation, so
                        ' "BM12B" becomes "BM12" if Des holds "BM12".
                        If Right(ToPoint, 1) = "A" Or Right(ToPoint, 1) = "B" Or Right(ToPoint, 1) = "C" Then
                            If Des(ProjNo) = Left(ToPoint, Len(ToPoint) - 1) Then
                                ToPoint = Des(ProjNo)
                                Exit For
                            End If
                        End If
                        If Des(ProjNo) = ToPoint Then Exit For
                    Next
                    ' When nothing matched, the For loop leaves ProjNo at HighSSN + 1, so raising
                    ' HighSSN makes ProjNo index the newly added name. Turning points ("TP...")
                    ' are never added.
                    If Not Left(ToPoint, 2) = "TP" And Des(ProjNo) = "" Then 'Add designation if we've made it to this point
                        HighSSN = HighSSN + 1
                        Des(HighSSN) = ToPoint
                    End If
                    StartIndex = InStr(1, DLMeasurement(dl2), "<Time>") + 6
                    EndIndex = InStr(1, DLMeasurement(dl2), "</Time>")
                    dateofdata = Mid(DLMeasurement(dl2), StartIndex, EndIndex - StartIndex)
                    StartIndex = InStr(1, DLMeasurement(dl2), "<MeasuredValue>") + 15
                    EndIndex = InStr(1, DLMeasurement(dl2), "</MeasuredValue>")
                    TempDist = Mid(DLMeasurement(dl2), StartIndex, EndIndex - StartIndex)
                    StartIndex = InStr(1, DLMeasurement(dl2), "<Distance>") + 10
                    EndIndex = InStr(1, DLMeasurement(dl2), "</Distance>")
                    TempLen = Mid(DLMeasurement(dl2), StartIndex, EndIndex - StartIndex)

                    ' The begin record is written once before the first measurement of each loop;
                    ' Back is cleared again after each end record.
                    If Not Back Then
                        PrintBRec(LevelFile, "", "", ProjNo, -99, -1, -1, "", ClassLine, 0, "", False)  'Print header only
                        Back = True
                    End If

                    If ptType = "BS" Then
                        ' The measured value goes into BD or H6 and the distance into BS or H4.
                        BD = Val(TempDist)
                        BS = Val(TempLen)
                        If Units = "FT" Then
                            ' Dividing by 3.28083333333333, the US survey feet per meter, converts
                            ' to meters: 3.2808333 ft gives 1.0 m.
                            BD = BD / 3.28083333333333
                            BS = BS / 3.28083333333333
                        End If
                        If IsDate(dateofdata) Then
                            TopDate = CDate(dateofdata)
                            ' Only hours and minutes are kept, so 14:05 becomes "1405"; an
                            ' unparsable time leaves it blank.
                            AngBS = Format(TopDate, "HHmm")
                        Else
                            AngBS = ""
                        End If
                    Else
                        H6 = Val(TempDist)
                        H4 = Val(TempLen)
                        If Units = "FT" Then
                            H6 = H6 / 3.28083333333333
                            H4 = H4 / 3.28083333333333
                        End If
                        If IsDate(dateofdata) Then
                            TopDate = CDate(dateofdata)
                            AngFS = Format(TopDate, "HHmm")
                        Else
                            AngFS = ""
                        End If
                    End If

                    If ptType = "FS" Then   'Shots taken in the Backsight or Backsight-Shot-Foresight line are called 'Backsights', but are actually foresights (FS)
                        If dl2 < UBound(DLMeasurement) Then
                            ' Position 7 is just past a leading "<Type>" tag, so this reads the
                            ' next measurement's type; when another FS follows, this one is
                            ' skipped and only the last foresight in a row completes a setup.
                            If Mid(DLMeasurement(dl2 + 1), 7, 2) = "FS" Then
                            Else
                                SetupNo = SetupNo + 1
                                ' FS sums back plus fore distances, ErrAry the distance imbalance
                                ' and FD the height difference; with BD 1.5, H6 0.9, BS 30 and H4
                                ' 28, FS grows by 58, ErrAry by 2 and FD by 0.6.
                                FS = FS + BS + H4
                                ErrAry = ErrAry + BS - H4
                                FD = FD + BD - H6
                                PrintSRec(LevelFile, SetupNo, BD, 1, 0, BS, H6, 1, 0, H4, -99, -99, 0, 0, AngBS, AngFS)
                            End If
                        Else        'Last Shot in Run is a Foresight
                            SetupNo = SetupNo + 1
                            FS = FS + BS + H4
                            ErrAry = ErrAry + BS - H4
                            FD = FD + BD - H6
                            PrintSRec(LevelFile, SetupNo, BD, 1, 0, BS, H6, 1, 0, H4, -99, -99, 0, 0, AngBS, AngFS)
                            ClassLine = ""
                        End If
                    End If

                    'Check for end of Level Loop
                    If ToPoint = LastBS And SetupNo > 0 Then
                        ' Reaching the run's LastBS point after at least one setup closes the loop
                        ' with an end record whose second-last flag is False.
                        PrintERec(LevelFile, ProjNo, -99, -1, -1, "", SetupNo, ErrAry, FS, FD, False, -99, -99, False, Angle)
                        Back = False
                    End If

                End If 'Skip DLMeasurement: Occurs before first DLMeasurement
            Next

            If SetupNo > 0 Then
                ' Any run with setups gets a closing end record with that flag True; the totals
                ' are reset only when the next run starts.
                PrintERec(LevelFile, ProjNo, -99, -1, -1, "", SetupNo, ErrAry, FS, FD, False, -99, -99, True, Angle)
                Back = False
            End If
        Next

        FileClose()

' Also reached when processing finishes without error; Err.Description is then empty, so ErrMsg
' comes back blank instead of the "Unable to create" preset.
Err_Hand:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modTransLate", "TopconXMLToLvl")
    End Sub
End Module
