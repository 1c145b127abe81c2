' Builds a leveling field abstract and rewrites the bluebook observation file for one line part.
' It loads observations and mark descriptions and lets the user choose start and end marks. It
' then builds a neighbor graph of the marks, finds the shortest path and splits the network into
' segments between junction points. Each segment is classed as main (M), spur (S) or other (P),
' and a running order is built from these codes and levels. Make30Recs is called for each segment
' in that order. The abstract is then put together from several temporary files, new *30* records
' are spliced into the bluebook, and *43* records are patched. Nbrs(p, 10) holds the neighbor
' count of point p and Nbrs(p, 1..9) hold the neighbor numbers; most steps below depend on that
' layout.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Point numbers, the Nbrs table and arrays such as Des, Elev and Pid are shared with the
    ''' helper routines. StartPt and EndPt keep their values from the last run, so they become the
    ''' defaults shown in the dialog.
    ''' </summary>
    Private Sub mnuCreateAbs_Click(sender As System.Object, e As System.EventArgs) Handles mnuCreateAbs.Click
        Dim PathCost As Double
        ' SegIdx is never set before the segment search, so it starts at 0 (the Short default).
        ' That is why the first segment found is stored in slot 1.
        Dim EndPt, NumLinks, MaxLevel, ErrCode, InPart, UniqueCount, RecCode, SpurCount, SegIdx As Short
        Dim ShortDist As Single
        Dim Recs43(0) As String
        Dim BbkLines(0) As String
        Dim ObsArray(HighSSN) As String
        Dim MainPts() As String
        Dim PtList(0) As String
        Dim MoreP As Boolean
        ' The segment arrays (SegPath, SegLen, SegEnd, SegUsed, SegCode, SegLevel, LoopCode) all
        ' share one index. The smallest of them holds index 250, and that bounds the number of
        ' segments that can be kept.
        Dim SegUsed(250) As Boolean
        Dim MoreS As Boolean
        Dim SegEnd(500) As Short
        Dim ErrMsg As String = ""
        Dim FNum, FNum2, FNum3 As Short
        Dim NextRec As String = ""
        Dim CurPt, MaxNbrLevel, i, RunCount, j As Short
        Dim PtFlags() As Short
        Dim n As Short
        Dim SpurStack As String = ""
        Dim PerfStack As String = ""
        Dim Cnt, LinkIdx, PrevPt, SavedPt, LineNum As Short
        ' RunOrder lists segment indices in the order they are to be run. The first 0 entry marks
        ' the end of the list, and every loop that reads it stops there or at 200 entries.
        Dim RunOrder(250) As Short
        Dim HdrRecs(4) As String
        Dim LoopCode(500) As Short
        Dim PtLoop() As Short
        Dim LoopNbrs, Guard1, Guard2 As Short
        Dim Nbrs(0, 0) As Short
        Dim SortIdx, PageNum As Short
        Dim Rec10 As String = ""
        Dim FromPt, ToPt As Short
        Dim SegPts() As String
        Dim Links(0) As String
        Dim Rec As String = ""
        Dim Answer, CurSta As Short
        Dim SegLen(500) As Single
        Dim SegPath(2000) As String
        Dim MainPt As Short
        Dim PtCode() As String
        Dim SegCode(250) As String
        Dim SpurNbrs As Short
        Dim PtLevel() As Short
        Dim SegLevel(250) As Short
        Dim Pt As Integer
        Dim strFileType As String = ""
        Dim LatStr As String = ""
        Dim LonStr As String = ""
        Dim EndPtMsg As String = ""
        Dim ShortPath As String = ""
        Dim Temp As String = ""
        Dim Temp2 As String = ""
        Dim TempLen As Single
        Dim NextPt As Short
        Dim SegCount As Short

        ' Any runtime error from here on jumps to outahere. That block closes every open file and
        ' reports either ErrMsg or Err.Description.
        On Error GoTo outahere
        ' These module-level values are filled during the run and then read by the legend and the
        ' instrument table at the end. They are reset so that nothing from an earlier run shows
        ' up. booRefCor starts True, and the refraction note prints only when the run sets it to
        ' False.
        arrERunDt = Nothing
        arrLRunDt = Nothing
        Array.Clear(IntSerial, 0, IntSerial.Length)
        Array.Clear(IntCode, 0, IntCode.Length)
        Array.Clear(RodOneCode, 0, RodOneCode.Length)
        Array.Clear(RodOneSerial, 0, RodOneSerial.Length)
        Array.Clear(RodTwoCode, 0, RodTwoCode.Length)
        Array.Clear(RodTwoSerial, 0, RodTwoSerial.Length)
        blnAccSecMis = False
        blnRej = False
        booRefCor = True
        ' The 43Records.tmp file is deleted so that FTA later reads only records written during
        ' this run. If the file is still missing at that point, outahere turns the message into
        ' "Not all segments appear to be connected!".
        If My.Computer.FileSystem.FileExists(gblAppDataFolder & "43Records.tmp") Then Kill(gblAppDataFolder & "43Records.tmp")
        FNum = FreeFile()
        ' The last four characters of BbkObsFile (the dot and extension) are replaced. For
        ' example, "job.hgz" becomes "job_abs.err".
        ErrFile = Strings.Left(BbkObsFile, Len(BbkObsFile) - 4) & "_abs.err"
        If My.Computer.FileSystem.FileExists(ErrFile) Then Kill(ErrFile)
        frmAbstract.cboStartMk.Items.Clear()
        frmAbstract.cboEndMk.Items.Clear()
        frmAbstract.cboLevLineNumber.Items.Clear()
        ReadBbkObs(ErrCode, False)
        If ErrCode = 1 Then
            Cursor.Current = Cursors.Default
            MsgBox("Error reading obs file")
            Exit Sub
        ElseIf ErrCode = 2 Then
            Cursor.Current = Cursors.Default
            MsgBox("Obs file contains non-digital leveling!")
            Exit Sub
        ElseIf ErrCode = 3 Then
            Cursor.Current = Cursors.Default
            MsgBox("No *41* or *42* records found in .hgz file!")
            Exit Sub
        End If
        ' For each point whose description record reads without error, this fills the designation
        ' (cut to 30 characters), elevation, gravity, position and PID. Points whose read fails
        ' keep whatever was already in the arrays.
        If File.Exists(DesFile) Then
            For Pt = LowPt To HighPt
                ReadRecord(DesFile, ErrCode, CShort(Pt))
                If ErrCode = 0 Then
                    Des(Pt) = Strings.Left(Trim(RemNull(Desc.Designation)), 30)
                    DesEl(Pt) = Val(Desc.OHt)
                    Grav(Pt) = Trim(RemNull(Desc.ModGrav))
                    LaR(Pt) = DMSToRad(Desc.Latitude)
                    RadToDMS(LaR(Pt), LatStr, 4, 0, False, False)
                    ' The latitude text is padded with leading zeros to six characters. This lets
                    ' LatLon be split later by position, with Left(,6) for latitude and Mid(,7,7)
                    ' for longitude.
                    If Len(LatStr) < 6 Then LatStr = New String("0", 6 - Len(LatStr)) & LatStr
                    LoR(Pt) = DMSToRad(Desc.Longitude)
                    RadToDMS(LoR(Pt), LonStr, 4, 0, False, True)
                    LatLon(Pt) = LatStr & LonStr
                    Pid(Pt) = Desc.Pid
                End If
            Next

        End If
        ' PtList collects only points that have a designation, as text such as "0007 NAME". Slot 0
        ' is left unused. Column 6 is where the designation starts and column 1 is the point
        ' number; these are the two sort keys used below.
        n = 0
        For Pt = LowPt To HighPt
            If Trim(Des(Pt)) <> "" Then
                n = n + 1
                ReDim Preserve PtList(n)
                PtList(n) = Format(Pt, "0000") & " " & Des(Pt)
            End If
        Next

        GetEndMarks(StartPt, EndPt)
        If ErrMsg <> "" Then GoTo outahere
        If mnuByDesig.Checked Then
            SortStringList(PtList, 6)
        Else
            SortStringList(PtList, 1)
        End If
        For i = 1 To n
            frmAbstract.cboStartMk.Items.Add(PtList(i))
            frmAbstract.cboEndMk.Items.Add(PtList(i))
        Next
        frmAbstract.cboStartMk.Text = Format(StartPt, "0000") & " " & Des(StartPt)
        frmAbstract.cboEndMk.Text = Format(EndPt, "0000") & " " & Des(EndPt)
        ' The dialog repeats until the start and end differ. An empty Tag means the user
        ' cancelled, which ends the handler. The point numbers are read back from the first four
        ' characters of each combo's text.
        Do
            frmAbstract.ShowDialog()
            If frmAbstract.Tag = "" Then
                frmAbstract.cboStartMk.Items.Clear()
                frmAbstract.cboEndMk.Items.Clear()
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            LineNum = Val(frmAbstract.cboLevLineNumber.Text)
            StartPt = Val(Strings.Left(frmAbstract.cboStartMk.Text, 4))
            EndPt = Val(Strings.Left(frmAbstract.cboEndMk.Text, 4))
            If StartPt = EndPt Then
                Cursor.Current = Cursors.Default
                PB.Visible = False
                MsgBox("Starting and ending points are the same!",, My.Application.Info.Title)
            End If
        Loop Until StartPt <> EndPt

        Answer = MsgBox("NGS DOES NOT WANT ROD CORRECTIONS" & vbNewLine _
                            & "IN THE ABSTRACT OR THE *43* RECORDS." & vbNewLine & " Include rod corrections?", vbQuestion + vbYesNo + vbDefaultButton2, "Rod Corrections")
        ' booRodCor decides whether a CheckForRodInst problem is fatal. It also decides whether
        ' the "*" rod-correction note appears in the legend.
        If Answer = vbYes Then booRodCor = True Else booRodCor = False
        sbStatusBar.Items(0).Text = "Building neighbor list"
        ' The order and class are asked for only when they are still blank, so an earlier answer
        ' is reused.
        If Trim(gblVOrder) = "" Then gblVOrder = InputBox("Order?", "Order of Leveling", "1")
        If Trim(gblVClass) = "" Then gblVClass = InputBox("class?", "Class of Leveling", "2")
        Cursor.Current = Cursors.WaitCursor
        CreateBbkArray(BbkLines, ObsArray, ErrMsg)
        CheckForRodInst(BbkLines, ErrMsg)
        ' When rod corrections were requested, a rod or instrument problem ends the run. Otherwise
        ' the user may choose to continue.
        If ErrMsg <> "" Then
            If Not booRodCor Then
                Answer = MsgBox(ErrMsg & "Continue?", vbYesNo, "Create Abstract")
            Else
                MsgBox(ErrMsg, vbCritical, "Create Abstract")
                Answer = vbNo
            End If
            If Answer = vbNo Then
                ' FileClose with no arguments closes every file opened through FreeFile numbers.
                FileClose()
                sbStatusBar.Items(0).Text = ""
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        End If
        ' BuildNeighbor fills Nbrs, the Links table and the point range for the chosen part. LowPt
        ' = 10000 or HighPt = 1 is treated here as "no leveling found for this part".
        BuildNeighbor(LineNum, Nbrs, LowPt, HighPt, Links, NumLinks, BbkLines)
        If LowPt = 10000 Or HighPt = 1 Then
            Cursor.Current = Cursors.Default
            sbStatusBar.Items(0).Text = ""
            MsgBox("No *41* or *42* records found for part " & LineNum.ToString & "!",, My.Application.Info.Title)
            Exit Sub
        End If
        If StartPt < LowPt Or StartPt > HighPt Then
            sbStatusBar.Items(0).Text = ""
            Cursor.Current = Cursors.Default
            MsgBox("Starting point number not found!")
            Exit Sub
        End If
        If EndPt < LowPt Or EndPt > HighPt Then
            sbStatusBar.Items(0).Text = ""
            Cursor.Current = Cursors.Default
            MsgBox("Ending point number not found!")
            Exit Sub
        End If

        sbStatusBar.Items(0).Text = "Determining connections"
        ' These arrays are sized to HighPt + 1. Index 0 and index HighPt + 1 leave room for the
        ' extra start and end points that may be added below.
        ReDim Elev(HighPt + 1)
        ReDim AccDist(HighPt + 1)
        ReDim AccFB(HighPt + 1)
        ReDim PtCode(HighPt + 1)
        ReDim PtLevel(HighPt + 1)
        ReDim PtLoop(HighPt + 1)
        ReDim PtFlags(HighPt + 1)
        Cnt = 0
        EndPtMsg = "The following points may be used:" & vbNewLine

        ' Neighbors.tmp lists each connected point followed by its neighbors, with the neighbor
        ' count at column 70. EndPtMsg gathers the points that have exactly one neighbor, four to
        ' a line.
        FileOpen(FNum, gblAppDataFolder & "Neighbors.tmp", OpenMode.Output)
        PrintLine(FNum, TAB(30), "Neighbor List")
        PrintLine(FNum)
        For i = LowPt To HighPt
            If Nbrs(i, 10) <> 0 Then
                Print(FNum, Format(i, "0000 "))
                For n = 1 To Nbrs(i, 10)
                    Print(FNum, Format(Nbrs(i, n), "0000 "))
                Next

                PrintLine(FNum, TAB(70), Format(Nbrs(i, 10), "0"))
            End If
            If Nbrs(i, 10) = 1 Then
                EndPtMsg = EndPtMsg & Format(i, "0000") & " "
                Cnt = Cnt + 1
                If Cnt Mod 4 = 0 Then EndPtMsg = EndPtMsg & vbNewLine
            End If
        Next

        FileClose(FNum)
        ' FromPt and ToPt keep the real mark numbers for FindPathTree, because StartPt and EndPt
        ' may be replaced by added points next.
        FromPt = StartPt
        ToPt = EndPt
        ' When the start is not a dead end, an extra point 0 is added. It copies the start's
        ' attributes and hangs off the start as one more neighbor, so the run begins at a point
        ' with one neighbor. Example: start 12 with neighbors 11 and 13 gets Nbrs(12,10)=3,
        ' Nbrs(12,3)=0 and Nbrs(0,1)=12, and StartPt becomes 0.
        If Nbrs(StartPt, 10) <> 1 Then
            Des(0) = Des(StartPt)
            DesEl(0) = DesEl(StartPt)
            blnEBM(0) = blnEBM(StartPt)
            Elev(0) = Elev(StartPt)
            Pid(0) = Pid(StartPt)
            Stab(0) = Stab(StartPt)
            n = Nbrs(StartPt, 10) + 1
            Nbrs(StartPt, 10) = n
            Nbrs(StartPt, n) = 0
            Nbrs(0, 10) = 1
            Nbrs(0, 1) = StartPt
            StartPt = 0
        End If
        ' The same is done at the other end, using point HighPt + 1. The description arrays are
        ' grown with Preserve so the copied attributes fit. Example: with HighPt 57 and end 40,
        ' point 58 becomes the only neighbor of 40 and EndPt becomes 58.
        If Nbrs(EndPt, 10) <> 1 Then
            ReDim Preserve Des(HighPt + 1)
            ReDim Preserve DesEl(HighPt + 1)
            ReDim Preserve blnEBM(HighPt + 1)
            ReDim Preserve Elev(HighPt + 1)
            ReDim Preserve Pid(HighPt + 1)
            ReDim Preserve Stab(HighPt + 1)
            Des(HighPt + 1) = Des(EndPt)
            DesEl(HighPt + 1) = DesEl(EndPt)
            blnEBM(HighPt + 1) = blnEBM(EndPt)
            Elev(HighPt + 1) = Elev(EndPt)
            Pid(HighPt + 1) = Pid(EndPt)
            Stab(HighPt + 1) = Stab(EndPt)
            n = Nbrs(EndPt, 10) + 1
            Nbrs(EndPt, 10) = n
            Nbrs(EndPt, n) = HighPt + 1
            Nbrs(HighPt + 1, 10) = 1
            Nbrs(HighPt + 1, 1) = EndPt
            EndPt = HighPt + 1
        End If
        NewNetwork()
        LoadNetwork(ErrMsg)
        If ErrMsg <> "" Then GoTo outahere
        ' FindPathTree uses the real marks. It returns ShortPath as point numbers separated by
        ' spaces, plus its length in ShortDist. An empty path means the two marks are not
        ' connected.
        FindPathTree(FromPt, ToPt, ShortPath, ShortDist, PathCost, ErrMsg)
        If ErrMsg <> "" Then
            MsgBox(Err.Description & vbNewLine & ErrMsg, vbCritical, "Create Abstract")
            Exit Sub
        End If
        If Trim(ShortPath) = "" Then
            MsgBox("Unable to determine path from starting to ending point." & vbNewLine & "Possible missing connection(s).",, "Create Abstract")
            FileClose()
            Exit Sub
        End If
        ' Every point on the shortest path gets code M. Later tests treat these points as
        ' main-line stations.
        MainPts = Split(ShortPath)
        For i = LBound(MainPts) To UBound(MainPts)
            PtCode(Val(MainPts(i))) = "M"
        Next
        ' MainPts is rebuilt to hold only the stops on the main line: the start (unless it is a
        ' junction), each junction on the path, and the end if it has fewer than three neighbors.
        ' Example: path 0005 0006 0007 0008, where only 7 has three neighbors, gives "0005 0007
        ' 0008 ". The trailing space leaves an empty last element, which Val reads as 0.
        If Nbrs(Val(StartPt), 10) > 2 Then
            Temp = ""
        Else
            Temp = Format(StartPt, "0000") & " "
        End If
        For i = LBound(MainPts) To UBound(MainPts)
            If Nbrs(Val(MainPts(i)), 10) > 2 Then Temp = Temp & MainPts(i) & " "
        Next
        If Nbrs(Val(EndPt), 10) < 3 Then Temp = Temp & Format(EndPt, "0000") & " "
        MainPts = Split(Temp)
        sbStatusBar.Items(0).Text = "Determining segments"
        ' Segments are traced from every junction, from nine neighbors down to three, with one
        ' segment per neighbor. A segment starts as "junction neighbor" and then follows points
        ' with exactly two neighbors until it reaches a point that has any other count. Each
        ' segment between two junctions is therefore found once from each end.
        For Cnt = 9 To 3 Step -1
            For i = LowPt To HighPt
                If Nbrs(i, 10) = Cnt Then
                    For n = 1 To Cnt
                        SegIdx = SegIdx + 1
                        SegPath(SegIdx) = Format(i, "0000 ") & Format(Nbrs(i, n), "0000 ")
                        For LinkIdx = 1 To NumLinks
                            ' A Links entry is fixed width: characters 1-4 and 5-8 are the two
                            ' points and 9-13 are the length. A link is counted when both of its
                            ' ends belong to the pair, in either order.
                            If Val(Strings.Left(Links(LinkIdx), 4)) = i Or Val(Strings.Left(Links(LinkIdx), 4)) = Nbrs(i, n) Then
                                If (Val(Mid(Links(LinkIdx), 5, 4))) = i Or Val(Mid(Links(LinkIdx), 5, 4)) = Nbrs(i, n) Then
                                    SegLen(SegIdx) += Val(Mid(Links(LinkIdx), 9, 5))
                                End If
                            End If
                        Next

                        ' On a pass-through point, the next point is whichever of its two
                        ' neighbors is not the previous one. Example: arriving at 9 from 7, where
                        ' 9's neighbors are 7 and 10, the walk moves on to 10.
                        If Nbrs(Nbrs(i, n), 10) = 2 Then
                            PrevPt = i
                            CurPt = Nbrs(i, n)
                            Do
                                If Nbrs(CurPt, 1) <> PrevPt Then
                                    NextPt = Nbrs(CurPt, 1)
                                Else
                                    NextPt = Nbrs(CurPt, 2)
                                End If
                                SegPath(SegIdx) = SegPath(SegIdx) & Format(NextPt, "0000 ")
                                For LinkIdx = 1 To NumLinks
                                    If Val(Strings.Left(Links(LinkIdx), 4)) = CurPt Or Val(Strings.Left(Links(LinkIdx), 4)) = NextPt Then
                                        If Val(Mid(Links(LinkIdx), 5, 4)) = CurPt Or Val(Mid(Links(LinkIdx), 5, 4)) = NextPt Then SegLen(SegIdx) += Val(Mid(Links(LinkIdx), 9, 5))
                                    End If
                                Next
                                PrevPt = CurPt
                                CurPt = NextPt
                            Loop While Nbrs(CurPt, 10) = 2
                        End If
                    Next
                End If
            Next
        Next
        ' This insertion sort puts segments in descending length order. Example: lengths 1.2, 3.5,
        ' 0.8 end up as 3.5, 1.2, 0.8. Stopping at j = 0 places the largest item in slot 1.
        SegCount = SegIdx
        If SegCount > 1 Then
            sbStatusBar.Items(0).Text = "Placing segments In order"
            For SortIdx = 2 To SegCount
                Temp = SegPath(SortIdx)
                TempLen = SegLen(SortIdx)
                j = SortIdx - 1
                Do While TempLen > SegLen(j)
                    SegPath(j + 1) = SegPath(j)
                    SegLen(j + 1) = SegLen(j)
                    j = j - 1
                    If j = 0 Then Exit Do
                Loop
                SegPath(j + 1) = Temp
                SegLen(j + 1) = TempLen
            Next
        End If

        ' A segment is kept only when neither of the next two entries is its reverse, and the kept
        ' entries are packed toward slot 1. This relies on the sort having placed both copies of a
        ' segment, which have equal lengths, within two slots of each other. The later copy is the
        ' one that survives.
        If SegCount > 1 Then
            For SegIdx = 1 To SegCount
                Temp = ReversePath(SegPath(SegIdx + 1))
                Temp2 = ReversePath(SegPath(SegIdx + 2))
                If SegPath(SegIdx) <> Temp And SegPath(SegIdx) <> Temp2 Then
                    UniqueCount += 1
                    SegPath(UniqueCount) = SegPath(SegIdx)
                    SegLen(UniqueCount) = SegLen(SegIdx)
                End If
            Next

            SegCount = UniqueCount
        End If
        CurPt = StartPt
        sbStatusBar.Items(0).Text = "Computing path"
        ' With no junctions no segment was traced, so the whole shortest path becomes the single
        ' main segment, already placed first in the running order.
        If SegCount = 0 Then
            SegIdx = 1
            SegCount = 1
            SegPath(1) = ShortPath
            SegLen(1) = ShortDist
            RunOrder(1) = 1
            SegUsed(1) = True
            SegCode(1) = "M"
            SegLevel(1) = 0
        ElseIf SegCount = 1 Then
            RunOrder(1) = 1
            SegUsed(1) = True
            SegCode(1) = "M"
            SegLevel(1) = 0
            SegPts = Split(Trim(SegPath(SegIdx)))
            For i = LBound(SegPts) To UBound(SegPts)
                FromPt = Val(SegPts(i))
                PtCode(FromPt) = "M"
                PtLevel(FromPt) = 0
            Next

            SegPts = Nothing
        Else
            ' A segment whose text, or whose reversed text, appears inside ShortPath is a main
            ' segment. Reversed matches are flipped so that they run in the direction of the path.
            For SegIdx = 1 To SegCount
                Temp = ReversePath(SegPath(SegIdx))
                If InStr(1, ShortPath, SegPath(SegIdx)) > 0 Then
                    SegCode(SegIdx) = "M"
                ElseIf InStr(1, ShortPath, Trim(Temp)) > 0 Then
                    SegCode(SegIdx) = "M"
                    SegPath(SegIdx) = Temp
                End If
            Next

            ' SegEnd is the last point, taken from the final five characters such as "0012 ". A
            ' non-main segment that ends at a dead end is a level-1 spur. A segment that starts
            ' and ends at the same junction is a level-1 loop: its LoopCode is counted and its
            ' pass-through points get a PtLoop flag. Junction points are left uncoded in both
            ' cases.
            For SegIdx = 1 To SegCount
                SegEnd(SegIdx) = Val(Strings.Right(SegPath(SegIdx), 5))
                If Nbrs(SegEnd(SegIdx), 10) = 1 And SegCode(SegIdx) = "" Then
                    SegCode(SegIdx) = "S"
                    SegLevel(SegIdx) = 1
                    MaxLevel = 1
                    SegPts = Split(Trim(SegPath(SegIdx)))
                    For i = LBound(SegPts) To UBound(SegPts)
                        FromPt = Val(SegPts(i))
                        If Nbrs(FromPt, 10) < 3 Then
                            PtCode(FromPt) = "S"
                            PtLevel(FromPt) = 1
                        End If
                    Next

                    SegPts = Nothing
                ElseIf SegEnd(SegIdx) = Val(Strings.Left(SegPath(SegIdx), 5)) Then
                    SegCode(SegIdx) = "S"
                    SegLevel(SegIdx) = 1
                    LoopCode(SegIdx) += 1
                    SegPts = Split(Trim(SegPath(SegIdx)))
                    For i = LBound(SegPts) To UBound(SegPts)
                        FromPt = Val(SegPts(i))
                        If Nbrs(FromPt, 10) < 3 Then
                            PtCode(FromPt) = "S"
                            PtLevel(FromPt) = 1
                            PtLoop(FromPt) = 1
                        End If
                    Next

                End If
            Next

            ' This repeats eight times so that spurs can be recognised one level further out on
            ' each pass. An unclassified segment becomes a spur when its end point has at most one
            ' neighbor that is not a spur, or when all of its neighbors are spur or loop points.
            ' Its level is one above the highest spur level among those neighbors.
            PB.Maximum = SegCount
            For n = 2 To 9
                For SegIdx = 1 To SegCount
                    PB.Value = SegIdx
                    If SegCode(SegIdx) = "" Then
                        SegEnd(SegIdx) = Val(Strings.Right(SegPath(SegIdx), 5))
                        SpurNbrs = 0
                        MaxNbrLevel = 0
                        LoopNbrs = 0
                        For i = 1 To Nbrs(SegEnd(SegIdx), 10)
                            If PtCode(Nbrs(SegEnd(SegIdx), i)) = "S" Then
                                SpurNbrs = SpurNbrs + 1
                                If PtLevel(Nbrs(SegEnd(SegIdx), i)) > MaxNbrLevel Then MaxNbrLevel = PtLevel(Nbrs(SegEnd(SegIdx), i))
                            ElseIf PtLoop(Nbrs(SegEnd(SegIdx), i)) > 0 Then
                                LoopNbrs = LoopNbrs + 1
                            End If
                        Next

                        ' Example: the end point 20 has neighbors 21 and 22 at spur level 1 and
                        ' neighbor 19 uncoded. The count 3 equals SpurNbrs + 1, so the segment
                        ' becomes a spur at level 2 and 20 is coded S at level 2.
                        If Nbrs(SegEnd(SegIdx), 10) = SpurNbrs + 1 Or Nbrs(SegEnd(SegIdx), 10) = SpurNbrs + LoopNbrs Then
                            SegLevel(SegIdx) = MaxNbrLevel + 1
                            If SegLevel(SegIdx) > MaxLevel Then MaxLevel = SegLevel(SegIdx)
                            SegCode(SegIdx) = "S"
                            PtCode(SegEnd(SegIdx)) = "S"
                            PtLevel(SegEnd(SegIdx)) = SegLevel(SegIdx)
                            SegPts = Split(Trim(SegPath(SegIdx)))
                            For i = LBound(SegPts) To UBound(SegPts)
                                FromPt = Val(SegPts(i))
                                If Nbrs(FromPt, 10) < 3 Then
                                    PtCode(FromPt) = "S"
                                    PtLevel(FromPt) = SegLevel(SegIdx)
                                End If
                            Next

                        End If
                    End If
                    ' If the segment is still unclassified, the same test is tried from its other
                    ' end. The reversal is kept in SegPath whether or not the test succeeds, so
                    ' the direction can change on every pass.
                    If SegCode(SegIdx) = "" Then
                        SegPath(SegIdx) = ReversePath(SegPath(SegIdx))
                        SegEnd(SegIdx) = Val(Strings.Right(SegPath(SegIdx), 5))
                        SpurNbrs = 0
                        MaxNbrLevel = 0
                        LoopNbrs = 0
                        For i = 1 To Nbrs(SegEnd(SegIdx), 10)
                            If PtCode(Nbrs(SegEnd(SegIdx), i)) = "S" Then
                                SpurNbrs = SpurNbrs + 1
                                If PtLevel(Nbrs(SegEnd(SegIdx), i)) > MaxNbrLevel Then MaxNbrLevel = PtLevel(Nbrs(SegEnd(SegIdx), i))
                            ElseIf PtLoop(Nbrs(SegEnd(SegIdx), i)) > 0 Then
                                LoopNbrs = LoopNbrs + 1
                            End If
                        Next

                        If Nbrs(SegEnd(SegIdx), 10) = SpurNbrs + 1 Or Nbrs(SegEnd(SegIdx), 10) = SpurNbrs + LoopNbrs Then
                            SegLevel(SegIdx) = MaxNbrLevel + 1
                            If SegLevel(SegIdx) > MaxLevel Then MaxLevel = SegLevel(SegIdx)
                            SegCode(SegIdx) = "S"
                            PtCode(SegEnd(SegIdx)) = "S"
                            PtLevel(SegEnd(SegIdx)) = SegLevel(SegIdx)
                            SegPts = Split(Trim(SegPath(SegIdx)))
                            For i = LBound(SegPts) To UBound(SegPts)
                                FromPt = Val(SegPts(i))
                                If Nbrs(FromPt, 10) < 3 Then
                                    PtCode(FromPt) = "S"
                                    PtLevel(FromPt) = SegLevel(SegIdx)
                                End If
                            Next

                        End If
                    End If
                Next
            Next
            ' Segments joining the same two end points, in either direction, are given the lower
            ' of their levels.
            For SegIdx = 1 To SegCount
                If SegIdx < SegCount Then
                    FromPt = Val(Strings.Left(SegPath(SegIdx), 5))
                    ToPt = Val(Strings.Right(SegPath(SegIdx), 5))
                    For i = SegCount To SegIdx + 1 Step -1
                        If Val(Strings.Left(SegPath(i), 5)) = FromPt And Val(Strings.Right(SegPath(i), 5)) = ToPt Or Val(Strings.Right(SegPath(i), 5)) = FromPt And Val(Strings.Left(SegPath(i), 5)) = ToPt Then
                            If SegLevel(i) < SegLevel(SegIdx) Then
                                SegLevel(SegIdx) = SegLevel(i)
                            ElseIf SegLevel(i) > SegLevel(SegIdx) Then
                                SegLevel(i) = SegLevel(SegIdx)
                            End If
                        End If
                    Next
                End If
            Next
            ' Any segment that is still unclassified gets code P at level 0. Its points are coded
            ' P only where they have no code yet, so M and S codes take precedence.
            For SegIdx = 1 To SegCount
                If SegCode(SegIdx) = "" Then
                    SegCode(SegIdx) = "P"
                    SegLevel(SegIdx) = 0
                    SegPts = Split(Trim(SegPath(SegIdx)))
                    For i = LBound(SegPts) To UBound(SegPts)
                        FromPt = Val(SegPts(i))
                        If PtCode(FromPt) = "" Then
                            PtCode(FromPt) = "P"
                            PtLevel(FromPt) = 0
                        End If
                    Next

                End If
            Next

            ' The running order is built one main-line stop at a time. At each stop the routine
            ' runs spurs from the highest level down, then loops at the station, then P segments
            ' through GetPerfLine. SpurStack and PerfStack hold the stations to return to after
            ' each branch. When no unused S or P segment touches the stop, the main segment to the
            ' next stop is added.
            ToPt = 0
            Cnt = 0
            RunCount = 0
            For i = LBound(MainPts) To UBound(MainPts)
                MainPt = Val(MainPts(i))
                CurSta = MainPt
                MoreS = True
                MoreP = True
                Guard2 = 0
                Do While MoreS = True Or MoreP = True
                    Guard1 = 0
                    Do While MoreS = True
                        For n = MaxLevel To 0 Step -1
                            FromPt = CurSta
                            ' GetLevelSpurs may add segments to RunOrder and move CurSta. If
                            ' CurSta changed, the walk left FromPt, so FromPt is pushed onto
                            ' SpurStack to be returned to later.
                            GetLevelSpurs(RunCount, SpurCount, CurSta, SegCount, n, LoopCode, RunOrder, SegUsed, SegCode, SegLevel, SegPath)
                            If FromPt <> CurSta Then
                                SpurStack = SpurStack & Format(FromPt, "0000 ")
                            End If
                        Next
                        ' Each stack entry is five characters, so the last five give the most
                        ' recent departure point and dropping them pops it.
                        If (SpurStack <> "") Then
                            CurSta = Val(Strings.Right(SpurStack, 5))
                            SpurStack = Strings.Left(SpurStack, Len(SpurStack) - 5)
                        End If
                        If ToPt > 0 Then CurSta = ToPt

                        ' Spur processing continues only while an unused spur segment still begins
                        ' or ends at the current station. Guard1 stops the loop after about a
                        ' thousand rounds.
                        FromPt = CurSta
                        MoreS = False
                        For SegIdx = 1 To SegCount
                            If SegUsed(SegIdx) = False And SegCode(SegIdx) = "S" Then
                                If Val(Strings.Left(SegPath(SegIdx), 5)) = FromPt Or Val(Strings.Right(SegPath(SegIdx), 5)) = FromPt Then
                                    MoreS = True
                                    Exit For
                                End If
                            End If
                        Next
                        If MoreS = False Or Guard1 > 1000 Then Exit Do
                        Guard1 = Guard1 + 1
                    Loop
                    For SegIdx = 1 To SegCount
                        ' Loop segments that begin and end at the current station are added
                        ' directly to the running order.
                        If SegUsed(SegIdx) = False And SegCode(SegIdx) = "S" And LoopCode(SegIdx) > 0 Then
                            ' Right(, 5) yields the last point number, since Val drops the
                            ' trailing space.
                            If Val(Strings.Left(SegPath(SegIdx), 5)) = FromPt And Val(Strings.Right(SegPath(SegIdx), 5)) = FromPt Then
                                RunCount = RunCount + 1
                                RunOrder(RunCount) = SegIdx
                                SegUsed(SegIdx) = True
                                CurSta = FromPt
                            End If
                        End If
                    Next
                    ' SavedPt records the station before GetPerfLine runs. If GetPerfLine ends on
                    ' a main point or does not move, P walking stops for this round. Otherwise the
                    ' new station is pushed onto PerfStack and checked again for spurs.
                    SavedPt = CurSta
                    If CurSta = MainPt And CurSta > 0 Then
                        PerfStack = Format(CurSta, "0000 ")
                    End If
                    GetPerfLine(RunCount, CurSta, SegCount, LoopCode, RunOrder, SegUsed, SegCode, SegPath)
                    If PtCode(Val(CurSta)) = "M" Then CurSta = SavedPt
                    If CurSta = SavedPt Then
                        MoreS = False
                    Else
                        If CurSta > 0 Then
                            PerfStack = PerfStack & Format(CurSta, "0000 ")
                            MoreS = True
                        End If
                    End If
                    ' Once no spurs remain, the code looks for unused P segments at the station.
                    ' If none are found, PerfStack is popped. Example: "0012 0015 0018 " becomes
                    ' "0012 0015 " and CurSta becomes 15. The walk carries on until the stack is
                    ' empty.
                    If MoreS = False Then
                        MoreP = False
                        For SegIdx = 1 To SegCount
                            If SegUsed(SegIdx) = False And SegCode(SegIdx) = "P" Then
                                If Val(Strings.Left(SegPath(SegIdx), 5)) = CurSta Or Val(Strings.Right(SegPath(SegIdx), 5)) = CurSta Then
                                    MoreP = True
                                    Exit For
                                End If
                            End If
                        Next
                        If MoreP = False And PerfStack <> "" Then
                            PerfStack = Strings.Left(PerfStack, Len(PerfStack) - 5)
                            CurSta = Val(Strings.Right(PerfStack, 5))
                            If PerfStack <> "" Then
                                MoreP = True
                            End If
                        End If
                    End If

                    If Guard2 > 1000 Then Exit Do

                    Guard2 = Guard2 + 1
                Loop

                ' The main segment is added only after all P backtracking is finished. It must run
                ' from MainPt to the next stop, and it is reversed when stored the other way
                ' round. The last stop has no next stop, so nothing is added for it.
                If PerfStack = "" Then
                    For SegIdx = 1 To SegCount
                        If SegUsed(SegIdx) = False And SegCode(SegIdx) = "M" Then
                            If i = UBound(MainPts) Then
                                ' do nothing
                            ElseIf Val(Strings.Left(SegPath(SegIdx), 5)) = MainPt And Val(Strings.Right(SegPath(SegIdx), 5)) = Val(MainPts(i + 1)) Then
                                RunCount = RunCount + 1
                                RunOrder(RunCount) = SegIdx
                                SegUsed(SegIdx) = True
                            ElseIf Val(Strings.Right(SegPath(SegIdx), 5)) = MainPt And Val(Strings.Left(SegPath(SegIdx), 5)) = Val(MainPts(i + 1)) Then
                                SegPath(SegIdx) = ReversePath(SegPath(SegIdx))
                                RunCount = RunCount + 1
                                RunOrder(RunCount) = SegIdx
                                SegUsed(SegIdx) = True
                            End If
                        End If
                    Next
                End If
            Next

            ' segments2.tmp is a diagnostic report. It shows every segment with its code, level
            ' and loop count, then each described point's codes, then the running order with
            ' lengths.
            FileOpen(FNum, gblAppDataFolder & "segments2.tmp", OpenMode.Output)
            PrintLine(FNum, New String("-", 38) & " Segment data " & New String("-", 37))
            PrintLine(FNum, "Seg                      Path")
            PrintLine(FNum, TAB(75), "C L  L")
            For i = 1 To SegCount
                Print(FNum, Format(i, "000") & "  ")
                Print(FNum, SegPath(i), TAB(75), SegCode(i))
                PrintLine(FNum, " " & CStr(SegLevel(i)) & "  " & CStr(LoopCode(i)))
            Next

            PrintLine(FNum)
            PrintLine(FNum, New String("-", 38) & " Point data " & New String("-", 38))
            PrintLine(FNum, "Point SpurCode SpurLevel LoopCode")
            For i = LowPt To UBound(PtCode)
                If Des(i) <> "" Then
                    Print(FNum, Format(i, "0000"), TAB(10), PtCode(i))
                    PrintLine(FNum, TAB(20), PtLevel(i), TAB(29), PtLoop(i))
                End If
            Next

            PrintLine(FNum)
            PrintLine(FNum, New String("-", 36) & " Running order " & New String("-", 37))
            i = 1
            Do While RunOrder(i) <> 0
                ' Paths of 67 characters or more are split at the last space before column 68, and
                ' the remainder is indented on the next line.
                If Len(SegPath(RunOrder(i))) < 67 Then
                    Print(FNum, SegPath(RunOrder(i)))
                Else
                    Print(FNum, Strings.Left(SegPath(RunOrder(i)), InStrRev(SegPath(RunOrder(i)), " ", 68)))
                    Print(FNum, TAB(3), Mid(SegPath(RunOrder(i)), InStrRev(SegPath(RunOrder(i)), " ", 68) + 1))
                End If
                Print(FNum, TAB(68), Fmt(SegLen(RunOrder(i)), "#0.000"), TAB(75))
                PrintLine(FNum, SegCode(RunOrder(i)) & CStr(SegLevel(RunOrder(i))))
                i = i + 1
                If i > 200 Then Exit Do
            Loop
            FileClose(FNum)
        End If

        ' Segments.tmp holds the shortest path in lines of 120 characters, up to fourteen lines
        ' (1680 characters), then the running-order table. It is copied into the abstract later.
        FileOpen(FNum, gblAppDataFolder & "Segments.tmp", OpenMode.Output)
        If ShortPath <> "" Then
            PrintLine(FNum)
            PrintLine(FNum, "The shortest path between starting and ending points is:")
            PrintLine(FNum, " " & Strings.Left(ShortPath, 120))
            If Len(ShortPath) > 120 Then PrintLine(FNum, "  " & Mid(ShortPath, 121, 120))
            If Len(ShortPath) > 240 Then PrintLine(FNum, "  " & Mid(ShortPath, 241, 120))
            If Len(ShortPath) > 360 Then PrintLine(FNum, "  " & Mid(ShortPath, 361, 120))
            If Len(ShortPath) > 480 Then PrintLine(FNum, "  " & Mid(ShortPath, 481, 120))
            If Len(ShortPath) > 600 Then PrintLine(FNum, "  " & Mid(ShortPath, 601, 120))
            If Len(ShortPath) > 720 Then PrintLine(FNum, "  " & Mid(ShortPath, 721, 120))
            If Len(ShortPath) > 840 Then PrintLine(FNum, "  " & Mid(ShortPath, 841, 120))
            If Len(ShortPath) > 960 Then PrintLine(FNum, "  " & Mid(ShortPath, 961, 120))
            If Len(ShortPath) > 1080 Then PrintLine(FNum, "  " & Mid(ShortPath, 1081, 120))
            If Len(ShortPath) > 1200 Then PrintLine(FNum, "  " & Mid(ShortPath, 1201, 120))
            If Len(ShortPath) > 1320 Then PrintLine(FNum, "  " & Mid(ShortPath, 1321, 120))
            If Len(ShortPath) > 1440 Then PrintLine(FNum, "  " & Mid(ShortPath, 1441, 120))
            If Len(ShortPath) > 1560 Then PrintLine(FNum, "  " & Mid(ShortPath, 1561, 120))
            PrintLine(FNum)
            PrintLine(FNum, "The shortest distance between starting and ending points is:")
            PrintLine(FNum, " " & ShortDist.ToString & " km.")
            PrintLine(FNum)
        End If

        PrintLine(FNum, TAB(48), "SEGMENT(S) & RUNNING ORDER")
        PrintLine(FNum)
        Print(FNum, TAB(47), "--- Survey point numbers ---")
        PrintLine(FNum, TAB(112), "length", TAB(120), "S L")
        PrintLine(FNum)
        i = 1
        Do
            ' Segments that begin at added point 0 or end at added point HighPt + 1 (formatted
            ' like " 0058 ") are left out, because those points are copies of real marks. An empty
            ' slot passes this filter and stops the loop through the RunOrder = 0 test.
            If Strings.Left(SegPath(RunOrder(i)), 4) <> "0000" And Strings.Right(SegPath(RunOrder(i)), 6) <> "-0001 " And Strings.Right(SegPath(RunOrder(i)), 6) <> Fmt(HighPt + 1, " 0000 ") Then
                If RunOrder(i) = 0 Then Exit Do
                ' Paths are printed in pieces of 110 characters, with continuation lines indented
                ' to column 3. Example: a 250-character path prints as pieces n = 0, 1 and 2. The
                ' level column is filled only for spur segments.
                For n = 0 To Len(SegPath(RunOrder(i))) \ 110
                    If n > 0 Then
                        Print(FNum, TAB(3))
                    End If
                    Print(FNum, Mid(SegPath(RunOrder(i)), (n * 110) + 1, 110))
                    If n < Len(SegPath(RunOrder(i))) \ 110 Then
                        PrintLine(FNum)
                    End If
                Next
                Print(FNum, TAB(112), Fmt(SegLen(RunOrder(i)), "#0.000"), TAB(120))
                Print(FNum, SegCode(RunOrder(i)))
                If SegCode(RunOrder(i)) = "S" Then
                    PrintLine(FNum, SegLevel(RunOrder(i)))
                Else
                    PrintLine(FNum)
                End If
            End If
            i = i + 1
        Loop Until i > 200
        FileClose(FNum)

        FileOpen(FNum, gblAppDataFolder & "points.tmp", OpenMode.Output)
        PrintLine(FNum, TAB(30), "Point List")
        PrintLine(FNum)
        For i = LowPt To HighPt
            ' points.tmp lists every point that received a code or a level, written as number,
            ' code and level run together.
            If Trim(PtCode(i)) <> "" Or PtLevel(i) <> 0 Then
                PrintLine(FNum, CStr(i) & PtCode(i) & CStr(PtLevel(i)))
            End If
        Next
        FileClose(FNum)

        sbStatusBar.Items(0).Text = "Generating bluebook *30* records and abstract"

        ' This finds the *10* header for the chosen part, where columns 19-22 hold the part number
        ' or are blank, and keeps it. It also keeps the *11* to *14* lines that follow it in that
        ' part, for the abstract heading.
        FileOpen(FNum, BbkObsFile, OpenMode.Input)
        Do While Not EOF(FNum)
            Rec = LineInput(FNum)
            If Mid(Rec, 7, 4) = "*10*" Then
                If Val(Mid(Rec, 19, 4)) = LineNum Or Mid(Rec, 19, 4) = "    " Then
                    Rec10 = Rec
                    InPart = 1
                Else
                    InPart = 0
                End If
            End If
            If Mid(Rec, 7, 4) = "*11*" And InPart = 1 Then HdrRecs(1) = Rec
            If Mid(Rec, 7, 4) = "*12*" And InPart = 1 Then HdrRecs(2) = Rec
            If Mid(Rec, 7, 4) = "*13*" And InPart = 1 Then HdrRecs(3) = Rec
            If Mid(Rec, 7, 4) = "*14*" And InPart = 1 Then HdrRecs(4) = Rec
        Loop
        FileClose(FNum)
        ' The starting elevation typed in the dialog is stored at StartPt. That index may be added
        ' point 0.
        Elev(StartPt) = Val(frmAbstract.txtStartEl.Text)
        PageNum = 1
        FileOpen(FNum, AbsFile, OpenMode.Output)
        Rec = Rec10
        Print(FNum, TAB(2), "MELVOLIO Version " & Format(My.Application.Info.Version.Major, "#0") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & gblRevision)
        Print(FNum, TAB(41), Format(Now, "hh:mm:ss "))
        Print(FNum, Format(Today, "dd "))
        Print(FNum, Format(Today, "MMM "))
        PrintLine(FNum, Format(Today, "yyyy"))
        PrintLine(FNum)
        PrintLine(FNum)
        PrintLine(FNum, TAB(52), "-*- FIELD ABSTRACT -*-")
        ' The heading fields are cut from fixed columns of the *10* record. The order and class
        ' text come from columns 40-47 of the same record.
        Print(FNum, Mid(Rec10, 26, 6) & "-" & Mid(Rec10, 34, 6))
        Print(FNum, TAB(28), Trim(Mid(Rec10, 11, 8)))
        If Trim(Mid(Rec10, 19, 4)) <> "" Then Print(FNum, "/" & Trim(Mid(Rec10, 19, 4)))
        Print(FNum, TAB(42), Mid(Rec, 42, 4) & Mid(Rec, 40, 2) & " ORDER ")
        Print(FNum, Mid(Rec, 46, 1) & " CLASS " & Mid(Rec, 47, 1))
        PrintLine(FNum, TAB(69), "PAGE " & CStr(PageNum))
        ' Up to four header lines are printed from column 11 on. The loop stops after the first
        ' empty one, which prints as a blank line.
        For i = 1 To 4
            PrintLine(FNum, Mid(HdrRecs(i), 11))
            If HdrRecs(i) = "" Then Exit For
        Next

        PrintLine(FNum, TAB(44), "STARTING START   START  DIST   ELEV DIFF      -(F+B) FIELD ELEV  PUB ELEV")
        Print(FNum, "SSN  PID    MARK DESIGNATION")
        PrintLine(FNum, TAB(46), "DATE    TIME    TEMP   (KM)   (METERS) CODE  (MM)   (METERS)   (METERS)   I S L")
        PrintLine(FNum)
        ' When point 0 was added, the row shows the real start mark, Nbrs(0,1), while the other
        ' values come from the copies stored at index 0.
        If StartPt = 0 Then
            Print(FNum, Format(Nbrs(0, 1), "0000 "))
        Else
            Print(FNum, Format(StartPt, "0000 "))
        End If
        Print(FNum, Pid(StartPt) & " ")
        Print(FNum, Strings.Left(Des(StartPt), 30))
        Print(FNum, TAB(97), Fmt(Elev(StartPt), "###0.00000"))
        If blnEBM(StartPt) Then
            PrintLine(FNum, TAB(108), Fmt(Val(DesEl(StartPt)), "###0.0000 "))
        Else
            PrintLine(FNum)
        End If
        FileClose(FNum)
        ' Distances.tmp is created empty here so that it exists when it is read back near the end.
        FileOpen(FNum, gblAppDataFolder & "Distances.tmp", OpenMode.Output)
        FileClose(FNum)
        FNum2 = FreeFile()
        ' 30Rec.tmp begins with the *30* record for the starting mark, numbered with Ln + 10. The
        ' elevation always comes from Elev(StartPt), which holds the dialog value.
        FileOpen(FNum2, gblAppDataFolder & "30Rec.tmp", OpenMode.Output)
        Ln = Ln + 10
        Print(FNum2, Format(Ln, "000000"))
        Print(FNum2, "*30*")
        If StartPt = 0 Then
            Print(FNum2, Format(Nbrs(0, 1), "0000"))
            Print(FNum2, Strings.Left(Des(Nbrs(0, 1)), 25))
            Print(FNum2, TAB(40), "KM")
            Print(FNum2, Format(AccDist(Nbrs(0, 1)), "#0.000"))
            Print(FNum2, TAB(50), "MT")
            Print(FNum2, Format(Elev(StartPt), "###0.00000"))
            Print(FNum2, TAB(62), Fmt3(Pid(Nbrs(0, 1)), 6))
            PrintLine(FNum2, TAB(68), LatLon(Nbrs(0, 1)))
        Else
            Print(FNum2, Format(StartPt, "0000"))
            Print(FNum2, Strings.Left(Des(StartPt), 25))
            Print(FNum2, TAB(40), "KM")
            Print(FNum2, Format(AccDist(StartPt), "#0.000"))
            Print(FNum2, TAB(50), "MT")
            Print(FNum2, Format(Elev(StartPt), "###0.00000"))
            Print(FNum2, TAB(62), Fmt3(Pid(StartPt), 6))
            PrintLine(FNum2, TAB(68), LatLon(StartPt))
        End If
        FileClose(FNum2)

        ErrMsg = ""
        PB.Maximum = 200
        PB.Visible = True
        ' When the mark next to added point 0 is the end point itself, it is given the starting
        ' elevation.
        If Nbrs(0, 1) = EndPt Then Elev(Nbrs(0, 1)) = Elev(StartPt)
        i = 1
        ' Make30Recs is called for each entry of the running order. It is called before the zero
        ' test, so it also receives index 0 once when the list ends. Any ErrMsg it returns aborts
        ' the run.
        Do
            PB.Value = i
            SegIdx = RunOrder(i)
            Make30Recs(Ln, LineNum, SegIdx, ErrMsg, RecCode, PtFlags, BbkLines, ObsArray, SegPath, SegLevel, SegCode)
            If ErrMsg <> "" Then GoTo outahere
            If RunOrder(i) = 0 Then Exit Do
            i = i + 1
        Loop Until i > 200

        FNum = FreeFile()
        FileOpen(FNum, gblAppDataFolder & "Segments.tmp", OpenMode.Input)
        FNum2 = FreeFile()
        FileOpen(FNum2, AbsFile, OpenMode.Append)
        FNum3 = FreeFile()
        FileOpen(FNum3, gblAppDataFolder & "Distances.tmp", OpenMode.Input)

        ' This appends the second page of the abstract. It prints the legend lines the flags call
        ' for and the instrument/rod sets 1-20 that have a serial. It then copies the segment
        ' report and the distance lines.
        PrintLine(FNum2, ControlChars.FormFeed)
        PrintLine(FNum2)
        Print(FNum2, TAB(43))
        PrintLine(FNum2, "ELEVATION REJECTION AND ERROR CODES")
        PrintLine(FNum2)
        If blnRej = True Then
            PrintLine(FNum2, "R - The section elevation difference was rejected by the Halpern rejection algorithm.")
        End If
        If Not booRodCor Then
            PrintLine(FNum2, "* - The section elevation difference does not include rod corrections.")
        End If
        If Not booRefCor Then
            PrintLine(FNum2, "@ - The section elevation difference does not include a refraction correction or the refraction correction is zero.")
        End If
        If blnAccSecMis = True Then
            Print(FNum2, "!! - The accumulated section misclosure '-(F+B)' exceeds limit!")
            PrintLine(FNum2, "  Large negative values indicate settlement of the rods")
            PrintLine(FNum2, "     and/or instrument.  DO NOT SET EQUIPMENT ON BLACKTOP DURING THE LEVELING OPERATION!")
            PrintLine(FNum2, "     Perform tripod hinge-tension test before resumption of leveling and daily thereafter.")
        End If
        PrintLine(FNum2)
        PrintLine(FNum2)
        PrintLine(FNum2, "  INSTRUMENT/RODSET    INSTRUMENT               RODS")
        For i = 1 To 20
            If IntSerial(i) <> "" Then
                Print(FNum2, TAB(12), Format(i, "0"))
                Print(FNum2, TAB(23), IntCode(i) & " - ")
                Print(FNum2, IntSerial(i))
                Print(FNum2, TAB(39), RodOneCode(i) & " - ")
                Print(FNum2, RodOneSerial(i))
                Print(FNum2, TAB(55), RodTwoCode(i) & " - ")
                PrintLine(FNum2, RodTwoSerial(i))
            End If
        Next
        PrintLine(FNum2)
        PrintLine(FNum2)
        Do While Not EOF(FNum)
            Rec = LineInput(FNum)
            PrintLine(FNum2, Rec)
        Loop
        PrintLine(FNum2)
        PrintLine(FNum2)
        PrintLine(FNum2, "  FROM   TO        N. LATITUDE   W. LONGITUDE   FIELD DISTANCE VS. COMPUTED")
        PrintLine(FNum2)
        ' When the start is a real mark, its position row is printed with zero distances ahead of
        ' the distance lines. When point 0 was added, this row is skipped.
        If StartPt <> 0 Then
            Print(FNum2, TAB(9), Format(StartPt, "0000"), TAB(24), Strings.Left(LatLon(StartPt), 6))
            PrintLine(FNum2, TAB(38), Mid(LatLon(StartPt), 7, 7), TAB(56), " 0.00", TAB(68), " 0.00")
        End If
        Do While Not EOF(FNum3)
            Rec = LineInput(FNum3)
            PrintLine(FNum2, Rec)
        Loop
        PrintLine(FNum2)
        PrintLine(FNum2, "* - The observed vs. computed difference exceeds 200 meters")
        FileClose(FNum, FNum2, FNum3)

        If PB.Value < PB.Maximum Then PB.Value += 1
        ' BBk.tmp is built from BbkLines. Outside the chosen part every non-blank line is copied.
        ' Inside the part, lines are copied up to the first record whose type (characters 8-9,
        ' e.g. "41" in "*41*") is 30 or more, and the loop stops with i on that record.
        InPart = 0

        FNum2 = FreeFile()
        FileOpen(FNum2, gblAppDataFolder & "BBk.tmp", OpenMode.Output)
        FNum3 = FreeFile()
        FileOpen(FNum3, gblAppDataFolder & "30Rec.tmp", OpenMode.Input)
        For i = LBound(BbkLines) To UBound(BbkLines)
            Rec = BbkLines(i)
            If Mid(Rec, 7, 4) = "*10*" Then
                If Mid(Rec, 19, 4) = "    " Or Val(Mid(Rec, 19, 4)) = LineNum Then
                    InPart = 1
                Else
                    InPart = 0
                End If
            End If
            If InPart = 0 Then
                If Trim(Rec) <> "" Then
                    PrintLine(FNum2, Rec)
                End If
            Else
                If Val(Mid(Rec, 8, 2)) < 30 Then
                    PrintLine(FNum2, Rec)
                Else
                    If Val(Mid(Rec, 8, 2)) <> 30 Then NextRec = Rec
                    Exit For
                End If
            End If
        Next

        If PB.Value < PB.Maximum Then PB.Value += 1
        ' The new *30* records are inserted at the point where the first loop stopped.
        Do While Not EOF(FNum3)
            Rec = LineInput(FNum3)
            PrintLine(FNum2, Rec)
        Loop
        If PB.Value < PB.Maximum Then PB.Value += 1
        ' The rest of the lines, from i on, are copied without their old *30* records when the
        ' part was in effect. InPart is not updated in this loop, so the value it had at the break
        ' applies to every remaining line. Ln follows the last line number read.
        For i = i To UBound(BbkLines)
            Rec = BbkLines(i)
            Ln = Val(Strings.Left(Rec, 6))
            If InPart = 0 Then
                PrintLine(FNum2, Rec)
            ElseIf Mid(Rec, 7, 4) <> "*30*" Then
                PrintLine(FNum2, Rec)
            End If
        Next
        ' When the last line has content beyond a bare ten-character number and code, a job-code
        ' trailer record numbered Ln + 10 is added.
        If Rec <> "" And Len(Rec) <> 10 Then
            Ln = Ln + 10
            Print(FNum2, Format(Ln, "000000"))
            PrintLine(FNum2, "*" & Trim(frmDataSet.txtJobCode.Text) & "*")
        End If
        If PB.Value < PB.Maximum Then PB.Value += 1
        FileClose(FNum2, FNum3)
        n = 0
        FNum = FreeFile()
        ' FTA loads the *43* records written during this run. Copying BBk.tmp back to the
        ' observation file, each *43* line whose characters 11-28 match an entry gets that entry's
        ' characters 29-43. Everything else is kept, and empty lines are dropped.
        FTA(gblAppDataFolder & "43Records.tmp", Recs43, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then GoTo outahere
        FileOpen(FNum, gblAppDataFolder & "BBk.tmp", OpenMode.Input)
        FNum2 = FreeFile()
        FileOpen(FNum2, BbkObsFile, OpenMode.Output)
        Do While Not EOF(FNum)
            Rec = LineInput(FNum)
            n = n + 1
            If n Mod 50 = 0 Then
                If PB.Value < PB.Maximum Then PB.Value += 1
            End If
            If Mid(Rec, 7, 4) = "*43*" Then
                For i = LBound(Recs43) To UBound(Recs43)
                    If Mid(Rec, 11, 18) = Mid(Recs43(i), 11, 18) Then
                        Rec = Strings.Left(Rec, 28) & Mid(Recs43(i), 29, 15) & Mid(Rec, 44)
                        Exit For
                    End If
                Next
            End If
            If Rec <> "" Then PrintLine(FNum2, Rec)
        Loop
        FileClose(FNum, FNum2)
        PB.Visible = False
        sbStatusBar.Items(0).Text = ""
        ' Any segment that never reached the running order is listed as an error, both in a
        ' message box and at the end of the abstract. ErrMsg is empty at this point, because an
        ' FTA error would already have jumped away.
        For SegIdx = 1 To SegCount
            If SegUsed(SegIdx) = False Then
                ErrMsg = ErrMsg & "  " & SegPath(SegIdx) & vbNewLine
            End If
        Next
        If ErrMsg <> "" Then
            ErrMsg = "-- Error creating abstract! --" & vbNewLine & "-- The following segments were missed: --" & vbNewLine _
                    & ErrMsg & "-- Check for discontinuity (missing sections) or try using different starting or ending points. --"
            MsgBox(ErrMsg, vbCritical, "Create Abstract")
            FileOpen(FNum, AbsFile, OpenMode.Append)
            PrintLine(FNum)
            PrintLine(FNum, ErrMsg)
            FileClose(FNum)
        End If
        ' After renumbering the observation file, the error file is shown only if it has content,
        ' and then the abstract is shown.
        Renumber(BbkObsFile)
        Cursor.Current = Cursors.Default
        If FileLen(ErrFile) > 0 Then ViewFile(ErrFile, True, 1, "Errors", "P", False, False, False)
        ViewFile(AbsFile, True, 0, "Abstract", "L", False, False, False)
        Exit Sub

' The error exit closes every open file and resets the progress bar and status bar. Two known
' messages are reworded for the user. With no ErrMsg, the runtime error text is shown and saved
' through SaveErrorInfo.
outahere:
        FileClose()
        Cursor.Current = Cursors.Default
        PB.Visible = False
        sbStatusBar.Items(0).Text = ""
        If ErrMsg <> "" Then
            If InStr(1, ErrMsg, "invalid angle") > 0 Then
                ErrMsg = "Invalid Lat/Lon on a point or points!"
            ElseIf InStr(1, ErrMsg, "43Records.tmp file not found!") > 0 Then
                ErrMsg = "Not all segments appear to be connected!"
            End If
            MsgBox(ErrMsg, vbCritical)
        Else
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Create Abstract")
            SaveErrorInfo(Err.Description, ErrMsg, Name, "mnuCreateAbs.Click")
        End If
    End Sub

End Class
