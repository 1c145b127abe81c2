' Menu handlers on the main form that build a least-squares level-network input file, open a point
' plot, convert UNIX text files, switch the list sort order and refresh reference data files. The
' adjustment handler chains several steps. It reads the observations, lets the user pick fixed
' marks in frmSelectPoints and an ID style in dlgOptions, then writes E, L and C records from the
' shared arrays Des, DesEl, Pid and GPSID and from work files in gblAppDataFolder. The handlers
' use On Error GoTo, and their error blocks close every open file, show a message and call
' SaveErrorInfo. Each helper fills a result string and an error string, and a non-empty error
' string is routed to that same block.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.VisualBasic
Imports System

Imports System.Drawing
Imports Microsoft.Win32

Imports Newtonsoft.Json

Imports System.Management

Imports System.Runtime.InteropServices
Imports System.Linq

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Menu Functions"
    Private Sub mnuSAdjust_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSAdjust.Click
        Dim JSLoop As Integer
        Dim x As Integer
        Dim tstr() As String
        Dim RefHt, s As String
        Dim f As Integer
        Dim errstr As String = ""
        Dim ToF As Integer
        Dim FinF As Integer
        Dim ToBS As Integer
        Dim FinBS As Integer
        Dim i, jj, j As Integer
        Dim Sta As Object
        Dim Itm As String = ""
        Dim OutStr As String = ""
        Dim desig As String
        Dim Totstat, FinStat As Double
        ReDim tstr(0)
        On Error GoTo errhandler
        ' Runnings is cleared here and later printed in the file header, so the count it holds by
        ' then comes from the calls in between.
        Runnings = 0
        errstr = "Unable to open vertobs file."
        ReadBbkObs(JSLoop, False)
        ' A positive JSLoop from ReadBbkObs is treated as failure with no runtime error, so the
        ' message shows only errstr.
        If JSLoop > 0 Then
            GoTo errhandler
        End If
        Call frmSelectPoints.lstPoints.Items.Clear()
        frmSelectPoints.Text = "Select Bench Marks to Hold Fixed:"
        ' Builds a 1-based list (slot 0 unused) of "index designation" entries, e.g. jj=12 with
        ' Des "MARK A" gives "0012 MARK A"; the designation starts at column 6 and the first four
        ' characters are parsed back into the array index below. FinBS serves as the counter here
        ' and is later reused as a station index.
        For jj = LBound(Des) To UBound(Des)
            s = Trim(Des(jj))
            If s <> "" Then
                FinBS += 1
                ReDim Preserve tstr(FinBS)
                tstr(FinBS) = Format(jj, "0000") & " " & Des(jj)
            End If
        Next
        If FinBS = 0 Then
            MsgBox("No points found!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If mnuByDesig.Checked = True Then
            ' The 6 passed here is the column where the designation starts in each entry; without
            ' this call the list stays in index order.
            SortStringList(tstr, 6)
        End If
        For x = 1 To UBound(tstr)
            Call frmSelectPoints.lstPoints.Items.Add(tstr(x))
        Next
        frmSelectPoints.ShowDialog(Me)

        ' Any Tag but "Okay" (Cancel sets "Canceled") means the selection was not confirmed,
        ' so nothing is written.
        If frmSelectPoints.Tag <> "Okay" Then
            Exit Sub
        End If


        ' The shared options dialog is relabelled for this use and its unused options are hidden.
        With dlgOptions
            .Option_0.Text = "SSNs"
            .Option_1.Text = "PIDs"
            .Option_2.Text = "4-Char IDs"
            .Option_3.Visible = False
            .Option_4.Visible = False
            .Option_5.Visible = False
            .Option_6.Visible = False
            .ShowDialog()

        End With
        ' An empty Tag means the dialog was closed without confirming, so nothing is written.
        If dlgOptions.Tag = "" Then
            Exit Sub
        End If
        ' j selects the ID style for every record: 0 = the four-digit index, 1 = Pid, 2 = GPSID;
        ' option 2 is also the fallback when neither of the others is checked.
        If dlgOptions.Option_0.Checked = True Then
            j = 0
        ElseIf dlgOptions.Option_1.Checked = True Then
            j = 1
        Else
            j = 2
        End If
        'get name of starnet adjustment file
        If AdjFile = "" Then
            ' AdjFile keeps its value between runs, so the prompt appears only the first time, and
            ' later runs open the same file for output and replace its contents.
            AdjFile = InputBox("Enter name of adjustment file:", "Create Adj File", "Adj.dat")
            If AdjFile = "" Then
                Exit Sub
            End If
        End If
        'Write starnet adjustment file
        ToF = FreeFile()
        errstr = "Unable to open " & AdjFile & " for output."
        FileOpen(ToF, AdjFile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        If Trim(gblProjTitle) <> "" Then
            PrintLine(ToF, "# " & gblProjTitle)
        Else
            PrintLine(ToF, "# LEAST-SQUARES ADJUSTMENT INPUT FILE")
        End If
        Print(ToF, "# Simple Level Network With ")
        PrintLine(ToF, Format(frmSelectPoints.lstPoints.SelectedItems.Count, "##0") & " Constrained Bench Marks")
        PrintLine(ToF, "# There were a total of " & Format(Runnings, "###0") & " Runnings")
        PrintLine(ToF, "")
        PrintLine(ToF, "# Fixed Elevations")
        ' Each selected mark becomes one E record: the ID at column 5, the elevation at column 13
        ' and "!" at column 24.
        For Each Sta In frmSelectPoints.lstPoints.SelectedItems
            i = Val(Microsoft.VisualBasic.Left(Sta, 4))
            RefHt = Trim(DesEl(i))
            ' A mark with no stored elevation is prompted for; an empty answer closes the output
            ' and stops, leaving the records written so far in the file.
            If RefHt = "" Then
                Itm = "Enter elevation for" & vbCrLf & Mid(Sta, 6)
                RefHt = InputBox(Itm)
                If RefHt = "" Then
                    FileClose(ToF)
                    Exit Sub
                End If
            End If
            RefHt = Fmt(RefHt, "###0.000")
            If j = 0 Then
                Print(ToF, "E", TAB(5), Microsoft.VisualBasic.Left(Sta, 4))
            ElseIf j = 1 Then
                Print(ToF, "E", TAB(5), Pid(i))
            Else
                Print(ToF, "E", TAB(5), GPSID(i))
            End If
            Print(ToF, TAB(13), RefHt)
            PrintLine(ToF, TAB(24), "!")
        Next
        'read Elevation file in order to copy set-ups to Starnet file
        FinF = FreeFile()
        errstr = "Unable to open " & gblAppDataFolder & "adj.tmp for input."
        FileOpen(FinF, gblAppDataFolder & "adj.tmp", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        errstr = gblAppDataFolder & "adj.tmp file in wrong format."
        ' Only adj.tmp lines that split into exactly four fields after RemSpaces are used:
        ' from-index, to-index, difference and a fourth value scaled by 1000. For example "12 15
        ' 1.23456 0.0021" with j=0 gives an L record "12-15", the formatted difference,
        ' 0.0021*1000 = 2.1 formatted, and then the designation of mark 15.
        Do Until EOF(FinF)
            s = LineInput(FinF)
            RemSpaces(s)
            tstr = Split(s, " ")
            If UBound(tstr) = 3 Then
                ToBS = Val(tstr(0))
                FinBS = Val(tstr(1))
                If j = 0 Then
                    Print(ToF, "L", TAB(5), tstr(0) & "-" & tstr(1) & " ")
                ElseIf j = 1 Then
                    Print(ToF, "L", TAB(5), Pid(ToBS) & "-" & Pid(FinBS) & " ")
                Else
                    Print(ToF, "L", TAB(5), GPSID(ToBS) & "-" & GPSID(FinBS) & " ")
                End If
                Print(ToF, Fmt(tstr(2), "###0.00000") & " ")
                Print(ToF, Fmt(Val(tstr(3)) * 1000, "###0") & " ")
                PrintLine(ToF, "'" & Des(FinBS))
            End If
        Loop
        FileClose(FinF)
        ' errstr is cleared before the call so that any text it holds afterwards signals a failure
        ' from CreateUTMFile3.
        f = False
        errstr = ""
        CreateUTMFile3(errstr, f)
        If errstr <> "" Then GoTo errhandler
        ' UTMCoords.dat is read in fixed columns: index in 1-4, first coordinate in 6-13, second
        ' in 15-22 and designation in 24-53.
        FileOpen(FinF, gblAppDataFolder & "UTMCoords.dat", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        Do Until EOF(FinF)
            s = LineInput(FinF)
            ToBS = Val(Microsoft.VisualBasic.Left(s, 4))
            Totstat = Val(Mid(s, 6, 8))
            FinStat = Val(Mid(s, 15, 8))
            ' Points with either coordinate equal to zero are skipped, so only located points get
            ' a C record.
            If Val(Mid(s, 6, 8)) <> 0 And Val(Mid(s, 15, 8)) <> 0 Then
                desig = Trim(Mid(s, 24, 30))
                desig = Replace(desig, " ", "_")
                If j = 0 Then
                    PrintLine(ToF, "C", TAB(4), Microsoft.VisualBasic.Left(s, 4) & "  " & Fmt(Totstat, "#######0") & "  " & Fmt(FinStat, "#######0"))
                ElseIf j = 1 Then
                    PrintLine(ToF, "C", TAB(4), Pid(ToBS) & "  " & Fmt(Totstat, "#######0") & "  " & Fmt(FinStat, "#######0"))
                Else
                    PrintLine(ToF, "C", TAB(4), GPSID(ToBS) & "  " & Fmt(Totstat, "#######0") & "  " & Fmt(FinStat, "#######0"))
                End If
            End If
        Loop
        FileClose(FinF)
        FileClose(ToF)
        ' The finished file is opened in the editor only after both handles are closed.
        EditFile(AdjFile, 80, "Edit")
        Exit Sub
' FileClose with no arguments closes every open file, so both handles are released whichever step
' failed.
errhandler:
        FileClose()
        MsgBox(errstr & vbCrLf & Err.Description, , "Create Starnet Adjust File")
        SaveErrorInfo(Err.Description, errstr, Me.Name, "mnuSAdjust.Click")
    End Sub
    Private Sub mnuPlot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPlot.Click
        Dim s As String
        Dim Proceed As Boolean
        s = ""
        On Error GoTo errhandler
        Me.Cursor = Cursors.WaitCursor
        Proceed = True
        ' A non-empty s after CreateUTMFile3 signals a failure; the plot form opens only when it
        ' stays empty.
        CreateUTMFile3(s, Proceed)
        If s <> "" Then
            MsgBox(s, MsgBoxStyle.Critical, "Plot Points")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' Show is non-modal, so the cursor is reset right after the plot form opens.
        frmPlotTrans.Show()
        Me.Cursor = Cursors.Default
        Exit Sub
errhandler:
        FileClose()
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, "File>Plot")
        SaveErrorInfo(Err.Description, s, Me.Name, "mnuPlot.Click")
    End Sub

    Private Sub mnuUnixToDos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUnixToDos.Click
        Dim s, Filnm As String
        Dim n As Short
        Dim t As String
        s = ""
        On Error GoTo errhandler
        With OFD1
            .Multiselect = True
            .Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
            .Title = "Select Files to Convert From UNIX to DOS"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End With
        t = OFD1.FileName
        t = System.IO.Path.GetDirectoryName(t)
        ' Any path containing ".des" or ".dsc" is refused; the other files go to UnixToDOS, and
        ' only those that return no error text are counted.
        For Each Filnm In OFD1.FileNames
            s = ""
            If InStr(1, Filnm, ".des") > 0 Then
                s = "Cannot convert .des file!"
            ElseIf InStr(1, Filnm, ".dsc") > 0 Then
                s = "Cannot convert .dsc file!"
            Else
                UnixToDOS(Filnm, s)
                If s = "" Then
                    n = n + 1
                End If
            End If
            If s <> "" Then
                MsgBox(s)
            End If
        Next
        MsgBox(n.ToString & " file(s) converted to DOS.")
        ' s holds only the last file's result, so a failure on that file is shown again after the
        ' count.
        If s <> "" Then
            MsgBox(s)
        End If
        Exit Sub
errhandler:
        FileClose()
        Cursor.Current = Cursors.Default
        Me.Refresh()
        MsgBox(Err.Description, MsgBoxStyle.Critical, "Convert Unix to DOS")
        SaveErrorInfo(Err.Description, s, Me.Name, "mnuUnixToDos.Click")
    End Sub

    ''' <summary>
    ''' The two sort items are kept opposite each other, and ListbySSN always stores the state of
    ''' mnuBySSN.
    ''' </summary>
    Private Sub mnuBySSN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBySSN.Click

        If mnuBySSN.Checked = True Then
            mnuBySSN.Checked = False
            mnuByDesig.Checked = True
        Else
            mnuBySSN.Checked = True
            mnuByDesig.Checked = False
        End If
        SaveSetting(My.Application.Info.Title, "Settings", "ListbySSN", mnuBySSN.Checked)

    End Sub

    ''' <summary>
    ''' This mirrors mnuBySSN_Click, so the saved setting means the same whichever item was clicked.
    ''' </summary>
    Private Sub mnuByDesig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuByDesig.Click
        If mnuByDesig.Checked = True Then
            mnuByDesig.Checked = False
            mnuBySSN.Checked = True
        Else
            mnuByDesig.Checked = True
            mnuBySSN.Checked = False
        End If
        SaveSetting(My.Application.Info.Title, "Settings", "ListbySSN", mnuBySSN.Checked)
    End Sub

    Private Sub mnuViewLevelProj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewLevelProj.Click
        Dim MyErrString As String = ""
        Dim iPID() As Integer
        Dim s As Integer
        Dim t As Integer
        Dim s2 As String
        Dim OutStr As String = ""
        s2 = ""

        On Error GoTo errhandler
        ' s starts at -1 so that ReDim gives an empty array; if it is still -1 after the scan, no
        ' mark in LowSSN..HighSSN has a PID.
        s = -1
        ReDim iPID(s)
        For t = LowSSN To HighSSN
            If Trim(Pid(t)) <> "" Then
                s += 1
                ReDim Preserve iPID(s)
                iPID(s) = t
            End If
        Next
        If s = -1 Then
            MyErrString = "No existing marks with PIDs found!"
            ' This jump happens without a runtime error, so the message shows only MyErrString.
            GoTo errhandler
        End If
        ' The bar maximum equals the number of PIDs found, and the bar advances by one per lookup.
        PB.Maximum = s + 1
        PB.Value = 0
        PB.Visible = True
        OutStr = "PID     DESIGNATION                    ACCESSION" & vbCrLf
        For s = LBound(iPID) To UBound(iPID)
            t = iPID(s)
            Me.sbStatusBar.Items(0).Text = "Getting Projects..."
            s2 = ""
            MyErrString = ""
            ' Each lookup uses gblTimeOut, and error text takes the place of the result in that
            ' row, so one failed PID does not stop the report.
            GetLevelLines(Pid(t), s2, gblTimeOut, MyErrString)
            If MyErrString <> "" Then s2 = MyErrString
            OutStr = OutStr & Pid(t) & "  " & Fmt3(Des(t), 30) & "  " & s2 & vbCrLf
            PB.Value = s + 1
        Next
        PB.Visible = False
        Me.sbStatusBar.Items(0).Text = ""
        ViewFile(OutStr, False, 0, "Leveling Projects", "P", False, False, False)

        Exit Sub
errhandler:
        FileClose()
        PB.Visible = False
        Me.sbStatusBar.Items(0).Text = ""
        MsgBox(Err.Description & MyErrString, vbExclamation, "View Leveling Projects")
        SaveErrorInfo(Err.Description, MyErrString, Me.Name, "mnuViewLevelProj.Click")
    End Sub
    Private Sub mnuUpDtContrib_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUpDtContrib.Click
        Dim MyErrStr, j As String
        MyErrStr = ""
        j = ""
        On Error GoTo errhandler
        ' j receives the success message and MyErrStr the error text; any error text goes to the
        ' shared error block.
        UpdateContribDatFile(j, gblTimeOut, MyErrStr)
        If MyErrStr <> "" Then
            GoTo errhandler
        Else
            MsgBox(j)
        End If
        Exit Sub
errhandler:
        FileClose()
        MsgBox(MyErrStr & vbCrLf & Err.Description, MsgBoxStyle.Critical)
        sbStatusBar.Items(0).Text = ""
        SaveErrorInfo(Err.Description, MyErrStr, Me.Name, "mnuUpDtContrib.Click")

    End Sub

    Private Sub mnuUpDtCountry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUpDtCountry.Click
        Dim s, t As String
        s = ""
        t = ""
        On Error GoTo errhandler
        ' s carries the result message and t the error text, the same pattern as the contributor
        ' update.
        UpdateCountryDatFile(s, gblTimeOut, t)
        If t <> "" Then
            GoTo errhandler
        Else
            MsgBox(s)
        End If
        Exit Sub
errhandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & t, MsgBoxStyle.Critical)
        SaveErrorInfo(Err.Description, t, Me.Name, "mnuUpDtCountry.Click")

    End Sub

    Private Sub mnuUpDtRods_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUpDtRods.Click
        Dim NonDig As Boolean = False
        Dim s, t As String
        s = ""
        t = ""
        On Error GoTo errhandler
        ' The answer to the prompt is passed to UpdateRodsDat as the NonDig flag.
        If MsgBox("Include non-digital rods?", MsgBoxStyle.YesNo, "Update rods.dat file") = MsgBoxResult.Yes Then
            NonDig = True
        End If
        UpdateRodsDat(NonDig, s, gblTimeOut, t)
        If t <> "" Then
            GoTo errhandler
        Else
            MsgBox(s)
        End If
        Exit Sub
errhandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & t, MsgBoxStyle.Critical)
        SaveErrorInfo(Err.Description, t, Me.Name, "mnuUpDtRods.Click")
    End Sub
    Private Sub mnuUpdtInst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUpdtInst.Click

        Dim Optical As Boolean = False
        Dim s, t As String
        s = ""
        t = ""
        On Error GoTo errhandler
        ' The answer to the prompt is passed to UpdateInstDat as the Optical flag; error handling
        ' matches the other update handlers.
        If MsgBox("Do you want optical levels also?", MsgBoxStyle.YesNo, "Update Inst.dat File") = MsgBoxResult.Yes Then
            Optical = True
        End If
        UpdateInstDat(Optical, s, gblTimeOut, t)
        If t <> "" Then
            GoTo errhandler
        Else
            MsgBox(s)
        End If
        Exit Sub
errhandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & t, MsgBoxStyle.Critical)
        SaveErrorInfo(Err.Description, t, Me.Name, "mnuUpdtInst.Click")

    End Sub
#End Region
End Class
