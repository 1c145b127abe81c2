' Three menu handlers on the main form: one builds a least-squares adjustment input file, one
' lists adjusted bench-mark elevations from an adjustment output file, and one produces a
' new-minus-old report from the abstract file. They share form-level state such as Des, DesEl,
' Elev, HighSSN, AdjFile, BmsFile, AbsFile and NmoFile, which other routines fill. Each handler
' uses On Error GoTo PadErr. Code that sets Msg and jumps to PadErr reuses the same path, so
' Err.Description may be empty there and only Msg explains the problem.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Instance Variables"
#End Region

#Region "Menu Events"

    ''' <summary>
    ''' Lets the user choose bench marks to hold fixed and writes their elevations to adj2.tmp. It
    ''' then builds AdjFile from a title line, the contents of adj2.tmp and then the contents of
    ''' adj.tmp, in that order, and opens the result for editing.
    ''' </summary>
    Private Sub mnuGAdjust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGAdjust.Click
        Dim i As Short
        Dim RO As String
        Dim PtStr As String
        Dim s As String = ""
        Dim fn, fn3 As Short
        Dim il As Object
        Dim DesStr As String = ""
        Dim SSN As Short
        Dim Msg As String = ""
        Dim ElevPrompt As String = ""
        Dim InputLine As String = ""
        Dim cnt As Short
        Dim NP2 As Short
        Dim LineStr As String = ""
        Dim PlainAdjLockFile As String = ""
        Dim FolderName As String = ""
        Dim Arr1(0) As String
        Dim AdjLockFile As String
        Dim ThisDes As String
        Dim ThisSSN As Short
        Dim ThisEl As Double
        Dim AdjFileRead As String
        Dim AdjFileWrite As String

        On Error GoTo PadErr

        'Set new BM elevation for fixed points
        Runnings = 0
        ' ReadBbkObs reports its outcome through i, and a value of 3 is treated as "no *41* or
        ' *42* records".
        ReadBbkObs(i, False)

        If i = 3 Then
            Msg = "No *41* or *42* records found!"
            GoTo PadErr
        End If

        cnt = 0
        ' Arr1 is filled from index 1, and slot 0 stays unused. Each entry is a zero-padded SSN, a
        ' space and the designation, so SSN 7 gives "0007 " followed by its designation.
        For i = 1 To HighSSN
            If Trim(Des(i)) <> "" Then
                cnt = cnt + 1
                ReDim Preserve Arr1(cnt)
                Arr1(cnt) = VB.Format(i, "0000") & " " & Des(i)
            End If
        Next

        If cnt = 0 Then
            MsgBox("No points found!", MsgBoxStyle.Critical, My.Application.Info.Title)
            GoTo PadExit1
        End If

        'Sort Arr1 by designations
        If mnuByDesig.Checked = True Then
            ' Sorting only reorders the entries, and each one keeps its four-digit SSN prefix, so
            ' a selection still maps back to the right point.
            Call SortStringList(Arr1, 6)
        End If

        frmSelectPoints.lstPoints.Items.Clear()
        frmSelectPoints.Text = "Select Bench Marks to Hold Fixed:"

        For i = 1 To UBound(Arr1)
            frmSelectPoints.lstPoints.Items.Add(Arr1(i))
        Next

        frmSelectPoints.ShowDialog()

        ' Any Tag but "Okay" (Cancel sets "Canceled") ends the command without writing any file.
        If frmSelectPoints.Tag <> "Okay" Then GoTo PadExit1

        fn = FreeFile()
        FileOpen(fn, gblAppDataFolder & "adj2.tmp", OpenMode.Output)
        ' Print adds no line end, so the selected count and Runnings share the first line of
        ' adj2.tmp.
        Print(fn, VB.Format(frmSelectPoints.lstPoints.SelectedItems.Count, "##0"))
        PrintLine(fn, Runnings)
        For Each il In frmSelectPoints.lstPoints.SelectedItems
            ' The first four characters are the SSN, and Mid from position 6 is the designation.
            SSN = Val(VB.Left(il.ToString, 4))
            DesStr = Trim(DesEl(SSN))
            If DesStr = "" Then
                ElevPrompt = "Enter elevation for" & vbCrLf & Mid(il.ToString, 6)
                ' If the input box is cancelled it returns an empty string, so the written line
                ' holds only the SSN and a space.
                InputLine = VB.Left(il.ToString, 4) & " " & InputBox(ElevPrompt, My.Application.Info.Title)
            Else
                InputLine = VB.Left(il.ToString, 4) & " " & DesStr
            End If
            PrintLine(fn, InputLine)
        Next
        FileClose(fn)

        ' AdjFile keeps its value between runs, so the name is asked for only once. If that prompt
        ' is cancelled, adj2.tmp has already been written but no adjustment file is produced.
        If AdjFile = "" Then
            AdjFile = InputBox("Enter name of adjustment file:", "Create Adj File", "Adj.dat")
            If AdjFile = "" Then GoTo PadExit
        End If

        FileOpen(fn, AdjFile, OpenMode.Output)
        If Trim(gblProjTitle) <> "" Then
            PrintLine(fn, gblProjTitle)
        Else
            PrintLine(fn, "LEAST-SQUARES ADJUSTMENT INPUT FILE")
        End If

        ' fn3 is taken while fn is still open, so the two channels differ. fn itself was closed
        ' and reopened on AdjFile.
        fn3 = FreeFile()
        FileOpen(fn3, gblAppDataFolder & "adj2.tmp", OpenMode.Input)
        Do While Not EOF(fn3)
            AdjFileRead = LineInput(fn3)
            PrintLine(fn, AdjFileRead)
        Loop
        FileClose(fn3)

        FileOpen(fn3, gblAppDataFolder & "adj.tmp", OpenMode.Input)
        Do While Not EOF(fn3)
            AdjFileRead = LineInput(fn3)
            PrintLine(fn, AdjFileRead)
        Loop
        FileClose(fn, fn3)

        EditFile(AdjFile, 80, "Edit")


PadExit1:
PadExit:
        Exit Sub
PadErr:
        ' FileClose with no arguments closes every open channel, so whichever file was open when
        ' the failure occurred is released.
        FileClose()
        MsgBox(Err.Description & vbCrLf & Msg, MsgBoxStyle.OkOnly, "Create Adjust File")
        SaveErrorInfo(Err.Description, Msg, Me.Name, "mnuGAdjust.click")

    End Sub

    ''' <summary>
    ''' Loads designations from a description file, then reads adjusted elevations from an .out file
    ''' and writes BmsFile as a table. The table holds SSN, designation, metres and feet, sorted by
    ''' designation under a header.
    ''' </summary>
    Private Sub mnuCreateBmList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateBmList.Click
        'External subroutines used:
        ' GetPathFileDir
        ' ReadDesFile
        ' ReadGEODDESC
        ' ReadDFile

        'Variables:
        Dim UsedElev As Boolean
        Dim CLine As Short
        Dim DF As String = ""
        Dim A As String = ""
        Dim DescriptionFile As String = ""
        Dim Msg As String = ""
        Dim i As Short
        Dim Dir1 As String = ""
        Dim Filename As String = ""
        Dim FileTitle As String = ""
        Dim Ext1 As String = ""
        Dim fn As Short
        ' This local AdjFile hides the AdjFile used by mnuGAdjust_Click, so picking an .out file
        ' here leaves that stored name unchanged.
        Dim AdjFile As String = ""
        Dim InputLine As String = ""
        Dim SSN As Short
        Dim NP2 As Short
        Dim MaxLine As Short
        Dim SwapLine As String = ""
        Dim j As Short
        Dim TempDir As String = ""

        Dim ArrayLines(0) As String

        On Error GoTo PadErr

        DF = GetSetting(My.Application.Info.Title, "Settings", "DesDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(DF) Then
            OFD1.InitialDirectory = DF
            SFD1.InitialDirectory = DF
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .Filter = "(Description Files)|*.ha;*.bbk;*.lst;*.des;*.dsc"
            .FileName = ""
            .Title = "Open Description File"
            .DefaultExt = "dsc"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                GoTo PadExit
            End If
        End With

        DescriptionFile = OFD1.FileName

        Call GetPathFileDir(DescriptionFile, Dir1, Filename, TempDir, FileTitle, Ext1)
        Call SaveSetting(My.Application.Info.Title, "Settings", "DesDirectory", TempDir)

        If Ext1 = "" Then Ext1 = "dsc"
        ' Des is cleared so that designations from a previously loaded file cannot appear against
        ' this listing.
        Array.Clear(Des, 0, Des.Length)

        ' The reader is chosen by extension, and an empty extension falls to the dsc branch. Only
        ' the dsc branch checks Msg before going on.
        If LCase(Ext1) = "des" Then
            DesFile = OFD1.FileName
            Call ReadDesFile(Msg)
        ElseIf LCase(Ext1) = "lst" Then
            BbkDesFile = OFD1.FileName
            Call ReadGEODDESC(Msg)
        ElseIf LCase(Ext1) = "bbk" Then
            BbkDesFile = OFD1.FileName
            Call ReadGEODDESC(Msg)
        ElseIf LCase(Ext1) = "ha" Then
            BbkDesFile = OFD1.FileName
            Call ReadGEODDESC(Msg)
        ElseIf LCase(Ext1) = "dsc" Then
            A = OFD1.FileName
            Call ReadDFile(A, Msg)
            If Msg <> "" Then
                MsgBox(Msg, (MsgBoxStyle.OkOnly))
                GoTo PadExit
            End If
        Else
            MsgBox("Invalid Filename!", MsgBoxStyle.OkOnly)
            GoTo PadExit
        End If

        ' Sized fresh on each run, after the description read that may raise HighSSN, so no
        ' elevation from an earlier file carries over.
        ReDim Elev(HighSSN)

        '*****************************************************************
        'Read Adjusted coordinates file
        DF = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(DF) Then
            OFD1.InitialDirectory = DF
            SFD1.InitialDirectory = DF
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .Filter = "Adjustment Files (*.out)|*.out"
            .Title = "Create Adjusted BM Listing File"
            .FileName = ""
            .DefaultExt = "out"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                ' Cancelling here returns at once, and BmsFile is left untouched.
                Exit Sub
            End If
        End With
        '*****************************************************************

        AdjFile = OFD1.FileName
        fn = FreeFile()
        FileOpen(fn, AdjFile, OpenMode.Input)
        Do While Not EOF(fn)
            InputLine = LineInput(fn)
            ' The flag never resets, so the header line and every line after it are parsed by
            ' fixed columns: SSN from 7–10 and elevation from 16–24. Lines that do not parse give
            ' SSN 0 and land in Elev(0), which is never listed. An SSN above HighSSN raises an
            ' error and goes to PadErr.
            If Trim(InputLine) = "Adjusted Elevations" Then UsedElev = True
            If UsedElev = True Then
                SSN = Val(Mid(InputLine, 7, 4))
                Elev(SSN) = Val(Mid(InputLine, 16, 9))
            End If
        Loop
        FileClose(fn)

        FileOpen(fn, BmsFile, OpenMode.Output)
        For SSN = 1 To HighSSN
            ' A zero elevation counts as "not adjusted", so a point whose true elevation is zero
            ' is left out.
            If Elev(SSN) <> 0 Then
                Print(fn, Format(SSN, "0000"))
                Print(fn, VB.TAB(7), VB.Left(Des(SSN), 40))
                Print(fn, VB.TAB(47), Fmt(Elev(SSN), "###0.000"))
                ' The factor is the US survey foot (3937/1200), so 100.000 m is printed as 328.083
                ' ft. The TAB stops at 7, 47 and 57 fix the column layout that the sort relies on.
                PrintLine(fn, VB.TAB(57), Fmt(Elev(SSN) * 3.28083333333333, "###0.000"))
            End If
        Next
        FileClose(fn)

        'SORT THE FILE
        FileOpen(fn, BmsFile, OpenMode.Input)
        ' The file just written is read back into ArrayLines from index 1 so that it can be sorted
        ' in memory.
        Do While Not EOF(fn)
            InputLine = LineInput(fn)
            NP2 = NP2 + 1
            ReDim Preserve ArrayLines(NP2)
            ArrayLines(NP2) = InputLine
        Loop
        FileClose(fn)

        MaxLine = NP2
        ' This insertion sort compares characters 7–46, the designation field. Lines were written
        ' in SSN order and the comparison is strict, so equal designations keep ascending SSN
        ' order. The exit at j = 0 stops the loop from comparing against unused slot 0.
        For CLine = 2 To MaxLine
            SwapLine = ArrayLines(CLine)
            j = CLine - 1
            Do While Mid(SwapLine, 7, 40) < Mid(ArrayLines(j), 7, 40)
                ArrayLines(j + 1) = ArrayLines(j)
                j = j - 1
                If j = 0 Then Exit Do
            Loop
            ArrayLines(j + 1) = SwapLine
        Next CLine

        'WRITE SORTED FILE TO BMS FILE
        FileOpen(fn, BmsFile, OpenMode.Output)
        ' The header's TAB stops match the data lines, so the column titles sit over their values.
        ' With no data lines, only the header is written.
        PrintLine(fn, gblProjTitle)
        PrintLine(fn, "")
        PrintLine(fn, "DATE: " & DateString)
        PrintLine(fn, "")
        Print(fn, "SSN", VB.TAB(7), "DESIGNATION")
        PrintLine(fn, VB.TAB(47), "  ELEV-M", VB.TAB(57), " ELEV-FT")
        PrintLine(fn, "")

        For NP2 = 1 To MaxLine
            PrintLine(fn, ArrayLines(NP2))
        Next
        FileClose(fn)

        MsgBox("Adjusted BM listing created!")

PadExit:
        Exit Sub
PadErr:
        FileClose()
        MsgBox("Error in mnuCreateBmList" & vbCrLf & Err.Description)
        SaveErrorInfo(Err.Description, Msg, Me.Name, "mnuCreateBmList.Click")

    End Sub

    ''' <summary>
    ''' Loads the abstract file, converts its lines with GetConLandScape, and passes them to
    ''' CreateNewMinusOld, with an optional lookup of L-numbers for existing bench marks. It then
    ''' shows NmoFile.
    ''' </summary>
    Private Sub mnuCreateNewMinOld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateNewMinOld.Click


        'Variables:
        Dim Msg As String = ""
        Dim Answer As Short
        Dim UseHistoricalData As Boolean
        Dim strFileType As String = ""
        Dim nLines1(0) As String
        Dim nLines2(0) As String


        On Error GoTo PadErr

        'External subroutines used:
        ' FTA
        ' CreateNewMinusOld
        ' ViewFile
        If My.Computer.FileSystem.FileExists(AbsFile) = False Then
            MsgBox("Abstract file not found!", MsgBoxStyle.Critical, "Create New Minus Old")
            Exit Sub
        End If

        ' FTA and GetConLandScape report problems only through Msg, so any non-empty Msg is sent
        ' to PadErr.
        Call FTA(AbsFile, nLines1, strFileType, Msg, False)
        If Msg <> "" Then GoTo PadErr

        Call GetConLandScape(nLines1, nLines2, Msg)
        If Msg <> "" Then GoTo PadErr

        Answer = MsgBox("Get L-numbers for existing BMs from the NGS IDB?", MsgBoxStyle.YesNo, "Create New Minus Old Report")
        If Answer = vbYes Then
            UseHistoricalData = True
        Else
            UseHistoricalData = False
        End If

        Call CreateNewMinusOld(nLines2, UseHistoricalData, Msg)
        ' "Canceled" is treated as a user stop and exits quietly. Any other text is reported as an
        ' error.
        If Msg = "Canceled" Then GoTo PadExit
        If Msg <> "" Then GoTo PadErr

        ' NmoFile is displayed only after CreateNewMinusOld returns with an empty Msg.
        Call ViewFile(NmoFile, True, 0, "New Minus Old", "P", False, False, False)

PadExit:
        Exit Sub
PadErr:
        FileClose()
        MsgBox(Err.Description & vbCrLf & Msg, MsgBoxStyle.Exclamation, "Create New-minus-old File")
        SaveErrorInfo(Err.Description, Msg, Me.Name, "mnuCreateNewMinOld.Click")

    End Sub

#End Region


End Class
