' Reads a fixed-column vertical observation file into point arrays, project settings and two temp
' files, and later writes code 30 point records for one path segment. ReadBbkObs loads the file's
' lines through FTA and makes two passes. The first pass finds the lowest and highest point
' numbers so the point arrays can be sized. The second pass decodes each line by the two-digit
' code in columns 8-9, writing backsight/foresight pairs to Connection.tmp and adjustment lines to
' adj.tmp. Make30Recs reads the Elev, Des, Pid and LatLon arrays this reader fills, adds section
' differences to them and appends records to 30Rec.tmp.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports VB = Microsoft.VisualBasic

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Read Bbk Obs File"
    ''' <summary>
    ''' intError comes back 0 on success, 3 when no positive point number is found, and 1 when the
    ''' error handler runs.
    ''' </summary>
    Public Sub ReadBbkObs(ByRef intError As Short, Optional ByVal blnGetMkData As Boolean = False)
        'Read data from the Bbkobs file for possible insertion into the Input File

        Dim cfFile As Short
        Dim sngElev As Single
        Dim BBK() As String
        Dim strError As String = ""
        Dim dtObs As Date
        Dim intFile As Short
        Dim intFile1 As Short
        Dim RecLine As String = ""
        Dim intPart As Integer
        Dim strInst As String = ""

        Dim RecCode As Short
        Dim intPrevPointNum As Short
        Dim strPreviousObs As String = ""
        Dim intTmp As Short
        Dim intNextPointNum As Short
        Dim sngObsElev As Single
        Dim strSpace As String = ""
        Dim strFileType As String = ""
        ReDim BBK(0)
        ReDim Elev(0)
        intError = 0
        ' Any runtime error from here on, including a bad date at the code 41 parse, jumps to the
        ' handler, which closes every open file and reports.
        On Error GoTo ReadBbKObsError
        ReDim LevLineExists(0)
        ReDim StopRunning(0)

        FTA(BbkObsFile, BBK, strFileType, strError, False)
        If strError <> "" Then GoTo ReadBbKObsError
        Dim intPointer As Integer
        ' LowPt starts high so the first positive point lowers it; point 0 never sets LowPt. For
        ' example, points 12, 0 and 305 give LowPt 12 and HighPt 305.
        HighPt = 0
        LowPt = 9999
        For intPointer = LBound(BBK) To UBound(BBK)
            ' Code 30 lines carry the point in columns 11-14; codes 41 and 42 carry the back point
            ' in 17-20 and the foresight point in 21-24.
            intTmp = Val(Mid(BBK(intPointer), 8, 2))
            Select Case intTmp
                Case 30
                    intNextPointNum = Val(Mid(BBK(intPointer), 11, 4))
                    If intNextPointNum < LowPt And intNextPointNum > 0 Then LowPt = intNextPointNum
                    If intNextPointNum > HighPt Then HighPt = intNextPointNum
                Case 41, 42
                    intNextPointNum = Val(Mid(BBK(intPointer), 17, 4)) 'Back Point
                    If intNextPointNum < LowPt And intNextPointNum > 0 Then LowPt = intNextPointNum
                    If intNextPointNum > HighPt Then HighPt = intNextPointNum
                    intNextPointNum = Val(Mid(BBK(intPointer), 21, 4))   'Foresight point
                    If intNextPointNum < LowPt And intNextPointNum > 0 Then LowPt = intNextPointNum
                    If intNextPointNum > HighPt Then HighPt = intNextPointNum
            End Select
        Next intPointer
        ' With no positive point there is nothing to size, so the method returns before any temp
        ' file is opened.
        If HighPt = 0 Then
            intError = 3
            Exit Sub
        End If
        ' Sized to HighPt + 1 so every point read in pass one is a valid index; Make30Recs also
        ' treats HighPt + 1 as an end marker. Only arrOrder and blnEBM keep their earlier
        ' contents.
        ReDim Preserve arrOrder(HighPt + 1)
        ReDim Preserve blnEBM(HighPt + 1)
        ReDim blnLeveledTo(HighPt + 1)
        ReDim Des(HighPt + 1)
        ReDim Elev(HighPt + 1)
        ReDim Grav(HighPt + 1)
        ReDim LaR(HighPt + 1)
        ReDim LatLon(HighPt + 1)
        ReDim LoR(HighPt + 1)
        ReDim Pid(HighPt + 1)
        ' These arrays grow only when too small, and growing clears them; otherwise their existing
        ' values stay.
        If UBound(Country) < HighPt Then
            ReDim Country(HighPt + 1)
            ReDim State(HighPt + 1)
            ReDim County(HighPt + 1)
            ReDim dtSet(HighPt + 1)
            ReDim blnJct(HighPt + 1)
        End If
        ' Output mode truncates both temp files on every call.
        intFile = FreeFile()
        FileOpen(intFile, gblAppDataFolder & "Connection.tmp", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        intFile1 = FreeFile()
        FileOpen(intFile1, gblAppDataFolder & "adj.tmp", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)

        For intPointer = LBound(BBK) To UBound(BBK)
            RecLine = BBK(intPointer)
            If intPointer = 0 Then
                ' verify that this may be used.  1st record is DATASET IDENTIFICATRION" "VERTOBS"
                If Mid(RecLine, 11, 8) <> "VERTOBS " Then
                    strError = "Invalid Vertical Observation File or" & vbCrLf & "Dataset Identification record missing!"
                    GoTo ReadBbKObsError
                End If
                Organ = Trim(Mid(RecLine, 25, 40))
                ' The header holds the project's job code in columns 8-9; the end lines read it
                ' from frmDataSet.
                frmDataSet.txtJobCode.Text = Mid(RecLine, 8, 2)
            End If
            ' Ln is the six-digit sequence number and is kept per line in StopRunning as the last
            ' observation line read.
            Ln = Val(VB.Left(RecLine, 6))
            RecCode = Val(Mid(RecLine, 8, 2))
            Select Case RecCode
                Case 10
                    intPart = Val(Mid(RecLine, 19, 4))
                    'If Line Number is Greater Than the Current Array
                    frmLineInfo.txtPart.Text = Trim(Mid(RecLine, 19, 4))
                    ' Preserve keeps the flags of line parts seen earlier when a higher part
                    ' number arrives.
                    If UBound(LevLineExists) < intPart Then
                        ReDim Preserve LevLineExists(intPart)
                        ReDim Preserve StopRunning(intPart)
                    End If
                    LevLineExists(intPart) = True
                    Accession = Mid(RecLine, 12, 7)
                    frmLineInfo.txtAccession.Text = Trim(Accession)
                    strCentury = Mid(RecLine, 24, 2)
                    gblVOrder = Mid(RecLine, 46, 1)
                    gblVClass = Mid(RecLine, 47, 1)
                    gblState = Mid(RecLine, 48, 2)
                    frmAbstract.cboLevLineNumber.Items.Add(CStr(intPart))
                    ' Dates are stored month/day/year; for example, columns 24-31 holding 19850312
                    ' give "03/12/1985".
                    StartDt = Mid(RecLine, 28, 2) & "/" & Mid(RecLine, 30, 2) & "/" & Mid(RecLine, 24, 4)
                    ' Only part 0 or 1 sets the project start date.
                    If intPart = 0 Or intPart = 1 Then ProjStartDt = StartDt
                    EndDt = Mid(RecLine, 36, 2) & "/" & Mid(RecLine, 38, 2) & "/" & Mid(RecLine, 32, 4)
                    GetTolDistLimit(gblVOrder, gblVClass)
                Case 11
                    gblProjTitle = Trim(Mid(RecLine, 11))
                Case 12
                    gblProjTitle &= " " & Trim(Mid(RecLine, 11))
                Case 15
                    SaveSetting(My.Application.Info.Title, "Settings", "ProjComment", Trim(Mid(RecLine, 11)))
                    ' Collimation is treated as applied unless the comment matches this exact
                    ' phrase.
                    If Mid(RecLine, 11, 45) = "COLLIMATION CHECK TAKEN DAILY BUT NOT APPLIED" Then
                        blnColApp = False
                    Else
                        blnColApp = True
                    End If
                Case 20
                    StadiaFactor(0) = Val(Mid(RecLine, 78, 3))
                Case 21
                    ' Any unit other than HC or CM leaves RodFactor unchanged.
                    If Mid(RecLine, 70, 2) = "HC" Then RodFactor = 200
                    If Mid(RecLine, 70, 2) = "CM" Then RodFactor = 100
                Case 30
                    With Desc
                        .SSNum = Mid(RecLine, 11, 4)
                        .Designation = Mid(RecLine, 15, 25)
                        .Latitude = Mid(RecLine, 68, 6)
                        .Longitude = Mid(RecLine, 74, 7)
                        .OHt = Mid(RecLine, 42, 5)
                        .Pid = Mid(RecLine, 62, 6)
                    End With
                    ' Designation, position and PID are taken from the first code 30 record for a
                    ' point and kept when already set, while Elev is overwritten by each later
                    ' record.
                    intNextPointNum = Val(Desc.SSNum)
                    If Trim(Des(intNextPointNum)) = "" Then Des(intNextPointNum) = Fmt3(Desc.Designation, 25)
                    If Trim(LatLon(intNextPointNum)) = "" Then LatLon(intNextPointNum) = VB.Left(Desc.Latitude, 6) & VB.Left(Desc.Longitude, 7)
                    If Trim(Pid(intNextPointNum)) = "" Then Pid(intNextPointNum) = Desc.Pid
                    If LaR(intNextPointNum) = 0 Then LaR(intNextPointNum) = DMSToRad(Desc.Latitude)
                    If LoR(intNextPointNum) = 0 Then LoR(intNextPointNum) = DMSToRad(Desc.Longitude)
                    Elev(intNextPointNum) = Val(Mid(RecLine, 52, 10))
                    If Pid(intNextPointNum) = "" Then
                        Pid(intNextPointNum) = Desc.Pid
                    End If
                    If Des(intNextPointNum) = "" Then
                        Des(intNextPointNum) = Desc.Designation
                    End If
                Case 40
                    ' The last code 40 record is kept because the following backsight reads
                    ' instrument and rod serials from it; strSpace also feeds the stadia fallback
                    ' after the loop.
                    strSpace = Mid(RecLine, 17, 3)
                    strPreviousObs = RecLine
                Case 41
                    'backsight
                    dtObs = DateTime.Parse(Mid(RecLine, 13, 2) & "/" & Mid(RecLine, 15, 2) & "/" & Mid(RecLine, 11, 2), System.Globalization.CultureInfo.InvariantCulture)
                    ' cfFile is 2 when column 48 is H and 1 otherwise, scaling the stadia
                    ' rise/fall below.
                    If Mid(RecLine, 48, 1) = "H" Then cfFile = 2 Else cfFile = 1
                    StopRunning(intPart) = Ln
                    ' Connection.tmp receives every pair, including those with point 0, while
                    ' adj.tmp below only receives pairs with a positive back point.
                    PrintLine(intFile, Mid(RecLine, 17, 4) & " " & Mid(RecLine, 21, 4))
                    Runnings += 1
                    intPrevPointNum = Val(Mid(RecLine, 17, 4))
                    blnLeveledTo(intPrevPointNum) = True
                    'NOTE.  This is a very important validation, without checking for the zero code, the file will contain every possible value from Point Id zero to Point Id 9999 which makes the output file unusable.
                    If intPrevPointNum > 0 Then
                        strInst = Format$(intPrevPointNum, "0000")
                        Print(intFile1, strInst & " ") 'Backsight
                        intPrevPointNum = Val(Mid(RecLine, 21, 4)) 'foresight
                        blnLeveledTo(intPrevPointNum) = True
                        strInst = Format$(intPrevPointNum, "0000")
                        Print(intFile1, strInst & " ")
                        'NOTE No Stadia Constant or Rod Factor in e Code 42 backsight records
                        If Mid(RecLine, 49, 10) <> Space(10) Then
                            If StadiaFactor(0) = 0 Then
                                ' Instrument data is looked up only while no stadia factor is
                                ' known; the factor is read from columns 78-80 of the returned
                                ' record.
                                Call GetInstData(Mid(strPreviousObs, 20, 8), strInst, dtObs, strError)
                                StadiaFactor(0) = Val(Mid(strInst, 78, 3))
                            End If
                            If RodFactor = 0 And Mid(RecLine, 49, 10) <> Space(10) Then
                                Call GetRodData(Mid(strPreviousObs, 32, 8), 1, strInst, strError)
                            End If
                        End If
                        'RiseFall for e Code 41
                        If Mid(RecLine, 59, 2) = "KM" Then
                            sngElev = Val(Mid(RecLine, 61, 5))
                        Else
                            If RodFactor <> 0 Then
                                ' Worked example: stadia readings 1234 and 1266 sum to 2500, with
                                ' StadiaFactor 100, cfFile 1 and RodFactor 100, giving
                                ' 2500*100*1/(100*10000) = 0.25. With RodFactor 0, sngElev keeps
                                ' its previous value.
                                sngElev = (Val(Mid(RecLine, 49, 5)) + Val(Mid(RecLine, 54, 5))) * StadiaFactor(0) * cfFile / (RodFactor * 10000)
                            End If
                        End If
                        'For error checking
                        sngObsElev = Val(Mid(RecLine, 68, 10))
                    End If
                ' Code 42 has no stadia reading, so the rise/fall comes straight from columns
                ' 61-65.
                Case 42
                    If Mid(RecLine, 48, 1) = "H" Then cfFile = 2 Else cfFile = 1
                    StopRunning(intPart) = Ln
                    PrintLine(intFile, Mid(RecLine, 17, 4) & " " & Mid(RecLine, 21, 4))
                    Runnings += 1
                    intPrevPointNum = Val(Mid(RecLine, 17, 4))
                    blnLeveledTo(intPrevPointNum) = True
                    strInst = Format$(intPrevPointNum, "0000")
                    If intPrevPointNum > 0 Then Print(intFile1, strInst & " ") 'Backsight
                    intPrevPointNum = Val(Mid(RecLine, 21, 4)) 'foresight
                    blnLeveledTo(intPrevPointNum) = True
                    strInst = Format$(intPrevPointNum, "0000")
                    If Val(Mid(RecLine, 17, 4)) > 0 Then Print(intFile1, strInst & " ")
                    sngElev = Val(Mid(RecLine, 61, 5))
                    sngObsElev = Val(Mid(RecLine, 68, 10))
                Case 43
                    ' Both corrections are divided by 1000; for example, 1250 and 750 add 1.25 +
                    ' 0.75 = 2.0 to the observed difference.
                    sngObsElev += (Val(Mid(RecLine, 29, 7)) / 1000)  'MEASUREMENT FROM BACKSIGHT TO DEPARTURE POINT 7 2AC
                    sngObsElev += (Val(Mid(RecLine, 37, 7)) / 1000)  'MEASUREMENT FROM DEPARTURE POINT TO FORESIGHT  29 6AC
                    ' This completes the adj.tmp line begun by the 41 or 42 record: back point,
                    ' foresight point, observed difference, rise/fall.
                    Print(intFile1, Format$(sngObsElev, "###0.00000") & " ")
                    PrintLine(intFile1, Format$(sngElev, "####0.000"))
                    StopRunning(intPart) = Ln
            End Select
        Next intPointer
        ' EndOfFile is one past the last line index.
        EndOfFile = UBound(BBK) + 1
        'Verify that stadia and rod factors were present
        If StadiaFactor(0) = 0 Then
            ' When neither the file nor the instrument lookup gave a stadia factor, the code in
            ' columns 17-19 of the last code 40 record picks 200 for 244 or 100 for 232; other
            ' codes leave it 0.
            If strSpace = "244" Then StadiaFactor(0) = 200
            If strSpace = "232" Then StadiaFactor(0) = 100
        End If
        FileClose(intFile, intFile1)
        Exit Sub
ReadBbKObsError:
        ' FileClose with no arguments closes both temp files, whichever one was open when the
        ' error struck.
        FileClose()
        intError = 1
        MsgBox(Err.Description & vbCrLf & strError, , "Read BbkObs File")
        SaveErrorInfo(Err.Description, strError, Name, "ReadBbkObs")
    End Sub
#End Region
#Region "Write Bbk Record - Not used for Melvolio et al"

    ''' <summary>
    ''' Walks consecutive point pairs of the segment path, numbering each step as a section through
    ''' SectNum and recording the section that reaches each point in InSectNum. For example, path "0
    ''' 5 7" makes steps 0 to 5 and 5 to 7, raising SectNum twice but writing only the record for
    ''' point 7, with Ln advanced by 10.
    ''' </summary>
    Private Sub Make30Recs(ByRef Ln As Integer, ByRef LevLineNum As Short, ByRef Segment As Short, ByRef ErrMsg As String, ByRef SectNum As Short, ByRef InSectNum() As Short, ByRef arrBbkRecs() As String, ByRef arrBbkNdx() As String, ByRef SegPath() As String, ByRef SpurLevel() As Short, ByRef SpurCode() As String)
        'Make 30 Point Data Records for connecting sections between PCs (landscape area)
        On Error GoTo Make30RecsErr
        Dim FromPt As Short
        Dim ToPt As Short
        Dim intFile As Integer
        Dim intStep As Short
        Dim Delta As Single
        Dim ElevDif As Single
        ' Trimming keeps Split from producing empty leading or trailing elements, which Val would
        ' read as point 0.
        SegPath(Segment) = Trim(SegPath(Segment))
        Dim PathPts() As String = Split(SegPath(Segment), " ")
        intFile = FreeFile()
        ' Append mode keeps records already written for earlier segments.
        FileOpen(intFile, gblAppDataFolder & "30Rec.tmp", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        For intStep = 1 To UBound(PathPts)
            FromPt = Val(PathPts(intStep - 1))
            ToPt = Val(PathPts(intStep))
            SectNum = SectNum + 1
            ReDim Preserve arrERunDt(SectNum)
            ReDim Preserve arrLRunDt(SectNum)
            ' A ToPt of -1 skips both the index and the section lookup; HighPt + 1 gets an
            ' InSectNum entry but no lookup.
            If ToPt <> -1 Then InSectNum(ToPt) = SectNum
            If ToPt <> -1 And ToPt <> HighPt + 1 Then
                GetSectionInfoLandscape(LevLineNum, FromPt, ToPt, ElevDif, Delta, Segment, ErrMsg, SectNum, InSectNum, arrBbkRecs, arrBbkNdx, SpurLevel, SpurCode)
                ' When the lookup reports a problem, the file is closed and the method returns,
                ' leaving records from earlier steps in place.
                If ErrMsg <> "" Then
                    FileClose(intFile)
                    Exit Sub
                End If
                ' Values carry forward along the path; for example, Elev(5) = 100.0 and ElevDif =
                ' -1.234 give Elev(7) = 98.766.
                Elev(ToPt) = Elev(FromPt) + ElevDif
                AccDist(ToPt) = AccDist(FromPt) + Delta
                ' Point 0 still passes on its values, but it gets no record of its own. A step from
                ' point 0 ends at the real start, whose record the caller has already written.
                If FromPt > 0 And ToPt > 0 Then
                    ' Columns match what ReadBbkObs reads for code 30: code in 8-9, point in
                    ' 11-14, designation from 15, elevation from 52, PID from 62, latitude and
                    ' longitude from 68.
                    Ln = Ln + 10
                    Print(intFile, Format$(Ln, "000000"))
                    Print(intFile, "*30*")
                    Print(intFile, Format$(ToPt, "0000"))  'melvolio 1
                    Print(intFile, VB.Left(Des(ToPt), 25))
                    Print(intFile, TAB(40), "KM")
                    Print(intFile, Format$(AccDist(ToPt), "#0.000"))
                    Print(intFile, TAB(50), "MT")
                    Print(intFile, Format$(Elev(ToPt), "###0.00000"))
                    Print(intFile, TAB(62), Fmt3(Pid(ToPt), 6))
                    PrintLine(intFile, TAB(68), LatLon(ToPt))
                End If
            End If
        Next intStep
        FileClose(intFile)
        Exit Sub
Make30RecsErr:
        FileClose()
        MsgBox(ErrMsg & vbCrLf & Err.Description, , "Make *30* Records")
        SaveErrorInfo(Err.Description, ErrMsg, Name, "Make30Recs")
    End Sub
#End Region

End Class
