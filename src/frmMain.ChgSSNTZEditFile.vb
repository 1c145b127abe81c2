' Menu handlers on frmMain that rewrite or inspect working files: renumbering stations in the
' observation file named by BbkObsFile, setting its time-zone characters, deleting .err files,
' converting DOS files to UNIX line endings and opening a file in frmEdit. The two rewriting
' handlers read fixed-column records whose type is the four characters in columns 7-10, such as
' *30* or *40*. They rely on shared state: the Des array up to HighSSN, BbkObsFile, DesFile, Desc
' and gblAppDataFolder. Each handler uses On Error GoTo EH and sets a message variable before each
' risky step, so the error box and SaveErrorInfo name the stage that failed.
#Region "        ***     Imports   ***"

Option Strict Off
Option Explicit On

Imports System                  'Provides access to fundamental data types and base infrastructure
Imports System.ComponentModel
Imports System.Data             'Defines common data types and infrastructure for ADO.NET
Imports Microsoft.VisualBasic   'Provides access to features that are common to Visual Basic
Imports System.IO               'Provides access to types for reading from and writing to streams
Imports System.Runtime.InteropServices.Marshal
Imports Newtonsoft.Json
Imports System.Management
#End Region

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs two passes over the observation file: the first maps each old station number to the Des
    ''' index whose first 25 characters match the designation in its *30* record, and the second
    ''' rewrites every number reference through that map. For example, a *30* record numbered 0007
    ''' whose name matches Des(3) gives ssn(7) = 3, so each later 0007 becomes 0003.
    ''' </summary>
    Private Sub mnuChgSSN_Click(sender As Object, e As EventArgs) Handles mnuChgSSN.Click

        Dim numChgd As Short
        ' Indexed by the old number read from the file; a zero entry means no new number was
        ' found. A number above HighSSN raises an index error that lands in EH.
        Dim ssn(HighSSN) As Short
        Dim cnt As Short
        Dim wnum, vnum, fnum, tnum As Short
        Dim Msg, dline As String
        Dim i, j, obsOff As Short
        Dim rline, desDir, xline As String
        Dim wLen As Short
        Dim cntry, st, cnty As String
        cntry = ""
        st = ""
        cnty = ""
        desDir = ""

        On Error GoTo EH

        ' The last-used description directory comes from the saved application setting, with c:\
        ' when none is stored.
        desDir = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory")
        If desDir = "" Then desDir = "c:\"
        ' An empty st after this call ends the handler before any file is touched.
        Call GetDescripFname(desDir, cntry, st)
        If st = "" Then Exit Sub
        Cursor.Current = Cursors.WaitCursor

        'START WITH FIRST SSN AND GO 2 LEVELS DOWN IN DES ARRAY
        For i = 1 To HighSSN            'FIRST SSN LOOP
            If Des(i) <> "" Then        'IF BLANK PASS BY

                For j = i + 1 To HighSSN
                    ' Matching is by the first 25 characters only, so two descriptions sharing
                    ' that prefix would make the mapping ambiguous; every later entry is compared
                    ' with each non-blank one.
                    If Microsoft.VisualBasic.Left(Des(i), 25) = Microsoft.VisualBasic.Left(Des(j), 25) Then
                        Msg = "Multiple instances where the first 25 characters" &
                            vbNewLine & "of the designation in the description file match." &
                            vbNewLine & "Unable to perform SSN changes!"
                        ' Jumping to EH without a runtime error shows and logs only Msg, as
                        ' Err.Description is empty.
                        GoTo EH
                    End If
                Next j
            End If
        Next i

        ' Msg is reassigned before each file step so EH reports the step that failed.
        Msg = "Unable to open .hgz file!"
        wnum = FreeFile()
        FileOpen(wnum, BbkObsFile, OpenMode.Input)

        'BUILD A VECTOR FROM THE NEW SSNS
        Do Until EOF(wnum)
            dline = LineInput(wnum)
            ' A *30* record holds its number in columns 11-14 and its designation in columns
            ' 15-39.
            If Mid(dline, 7, 4) = "*30*" Then
                cnt = Val(Mid(dline, 11, 4))
                xline = Trim(Mid(dline, 15, 25))
                For i = 1 To HighSSN
                    If xline = Trim(Microsoft.VisualBasic.Left(Des(i), 25)) Then
                        ssn(cnt) = i
                        Exit For
                    Else
                        ' The warning appears only after the last index fails to match; ssn(cnt)
                        ' stays 0, so lines using that number are later copied unchanged.
                        If i = HighSSN Then
                            MsgBox("No match found for " & xline)
                        End If
                    End If
                Next i
            ElseIf Mid(dline, 7, 4) = "*40*" Then
                ' The first pass stops at the first *40* record, so only *30* records before it
                ' feed the map.
                Exit Do
            End If
        Loop

        'RE-OPEN 
        FileClose(wnum)
        ' Reopened so the second pass reads from the first line again.
        wnum = FreeFile()
        FileOpen(wnum, BbkObsFile, OpenMode.Input)

        Msg = "Unable to write to program directory!"
        vnum = FreeFile()
        ' Bbk.tmp receives every input line and later replaces the observation file; Temp.tmp
        ' holds the change report.
        FileOpen(vnum, gblAppDataFolder & "Bbk.tmp", OpenMode.Output)
        fnum = FreeFile()
        FileOpen(fnum, gblAppDataFolder & "Temp.tmp", OpenMode.Output)
        PrintLine(fnum, "-LINE-  TYPE  -COL-  FROM  -TO-  STATION_NAME")
        PrintLine(fnum, "")

        Do Until EOF(wnum)
            dline = LineInput(wnum)
            rline = Mid(dline, 7, 4)
            Select Case rline
                'work on ssns here
                Case "*30*"
                    cnt = Val(Mid(dline, 11, 4))

                    ' Only a mapped number is rewritten; an unmapped one leaves the line as read.
                    If ssn(cnt) <> 0 Then
                        ' Columns 11-14 are replaced by the new number, zero-padded to four
                        ' digits.
                        dline = Microsoft.VisualBasic.Left(dline, 10) & Format(ssn(cnt), "0000") &
                                Mid(dline, 15)
                        ' A report row is written only when the number actually changes, so
                        ' numChgd counts changed fields rather than lines.
                        If cnt <> ssn(cnt) Then
                            Print(fnum, Microsoft.VisualBasic.Left(dline, 6) & "  " & Mid(dline, 7, 4) & "  11-14  ")
                            Print(fnum, Format(cnt, "0000") & "  ")
                            Print(fnum, Format(ssn(cnt), "0000") & "  ")
                            PrintLine(fnum, Microsoft.VisualBasic.Left(Des(ssn(cnt)), 25))
                            numChgd += 1
                        End If
                    End If
                ' These records carry two numbers, in columns 17-20 and 21-24. Both must be mapped
                ' or the whole line is left as read, and one line can add two report rows.
                Case "*41*", "*42*"
                    cnt = Val(Mid(dline, 17, 4))
                    obsOff = Val(Mid(dline, 21, 4))
                    If ssn(cnt) <> 0 And ssn(obsOff) <> 0 Then
                        dline = Microsoft.VisualBasic.Left(dline, 16) &
                                Format(ssn(cnt), "0000") &
                                Format(ssn(obsOff), "0000") &
                                Mid(dline, 25)
                        If cnt <> ssn(cnt) Then
                            Print(fnum, Microsoft.VisualBasic.Left(dline, 6) & "  " & Mid(dline, 7, 4) & "  17-20  ")
                            Print(fnum, Format(cnt, "0000") & "  ")
                            Print(fnum, Format(ssn(cnt), "0000") & "  ")
                            PrintLine(fnum, Microsoft.VisualBasic.Left(Des(ssn(cnt)), 25))
                            numChgd += 1
                        End If
                        If obsOff <> ssn(obsOff) Then
                            Print(fnum, Microsoft.VisualBasic.Left(dline, 6) & "  " & Mid(dline, 7, 4) & "  21-24  ")
                            Print(fnum, Format(obsOff, "0000") & "  ")
                            Print(fnum, Format(ssn(obsOff), "0000") & "  ")
                            PrintLine(fnum, Microsoft.VisualBasic.Left(Des(ssn(obsOff)), 25))
                            numChgd += 1
                        End If
                    End If

                ' Handled exactly like *41* and *42* records.
                Case "*43*"
                    cnt = Val(Mid(dline, 17, 4))
                    obsOff = Val(Mid(dline, 21, 4))

                    If ssn(cnt) <> 0 And ssn(obsOff) <> 0 Then
                        dline = Microsoft.VisualBasic.Left(dline, 16) &
                                Format(ssn(cnt), "0000") &
                                Format(ssn(obsOff), "0000") &
                                Mid(dline, 25)

                        If cnt <> ssn(cnt) Then
                            Print(fnum, Microsoft.VisualBasic.Left(dline, 6) & "  " & Mid(dline, 7, 4) & "  17-20  ")
                            Print(fnum, Format(cnt, "0000") & "  ")
                            Print(fnum, Format(ssn(cnt), "0000") & "  ")
                            PrintLine(fnum, Microsoft.VisualBasic.Left(Des(ssn(cnt)), 25))
                            numChgd += 1
                        End If

                        If obsOff <> ssn(obsOff) Then
                            Print(fnum, Microsoft.VisualBasic.Left(dline, 6) & "  " & Mid(dline, 7, 4) & "  21-24  ")
                            Print(fnum, Format(obsOff, "0000") & "  ")
                            Print(fnum, Format(ssn(obsOff), "0000") & "  ")
                            PrintLine(fnum, Microsoft.VisualBasic.Left(Des(ssn(obsOff)), 25))
                            numChgd += 1
                        End If
                    End If

            End Select
            ' Every line, changed or not, is written in input order, so the rebuilt file keeps the
            ' original line count.
            PrintLine(vnum, dline)
        Loop
        FileClose(wnum, vnum, fnum)
        ' The original goes to the recycle bin first because Rename fails when the target name
        ' already exists.
        FileIO.FileSystem.DeleteFile(BbkObsFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        Rename(gblAppDataFolder & "Bbk.tmp", BbkObsFile)
        ' Reloads the descriptions after the rewrite.
        Call ReadDesFile(Msg)
        Cursor.Current = Cursors.Default
        MsgBox(numChgd.ToString & " SSNs changed!")
        ' Shows the change report written to Temp.tmp.
        Call ViewFile(gblAppDataFolder & "Temp.tmp", True, 0, "Change SSN Report", "P", False, False, False)
        Exit Sub
' FileClose with no arguments closes every open file number, including any left open by the failed
' step.
EH:     FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description & vbNewLine & Msg)
        Call SaveErrorInfo(Err.Description, Msg, Me.Name, "mnuChgSSN.Click")

    End Sub

    ''' <summary>
    ''' Kill with a wildcard removes matching files in the current directory and raises an error
    ''' when none match, which EH recognises by its description text.
    ''' </summary>
    Private Sub mnuDeleteErrFiles_Click(sender As Object, e As EventArgs) Handles mnuDeleteErrFiles.Click
        On Error GoTo EH
        Kill("*.err")
        MsgBox("Error files deleted.")
        Exit Sub
EH:     FileClose()
        If Err.Description = "File not found" Then
            MsgBox("No error files found.")
        Else
            MsgBox(Err.Description)
        End If
        Call SaveErrorInfo(Err.Description, "", Me.Name, "mnuDeleteErrFiles.Click")
    End Sub

    ''' <summary>
    ''' Lets the user pick several files and passes each to DOSToUnix; a file counts as converted
    ''' only when asciiError is empty after its call.
    ''' </summary>
    Private Sub mnuDosToUnix_Click(sender As Object, e As EventArgs) Handles mnuDosToUnix.Click
        On Error GoTo EH
        Dim cnt As Short
        Dim aryFilenames() As String
        Dim s As Short
        Dim asciiError As String = ""

        With OFD1
            .Filter = "Ascii Files (*.*)|*.*"
            .Multiselect = True
            .Title = "Select Files to Convert From DOS to UNIX"
            If .ShowDialog = DialogResult.Cancel Then Exit Sub
        End With

        'LOOP THROUGH ALL SELECTED FILES
        aryFilenames = OFD1.FileNames
        For s = 0 To UBound(aryFilenames)
            ' DOSToUnix reports a problem through asciiError, which is shown immediately rather
            ' than stopping the loop.
            Call DOSToUnix(aryFilenames(s), asciiError)

            If asciiError <> "" Then
                MsgBox(asciiError)
            Else
                cnt += 1
            End If
        Next

        MsgBox(cnt.ToString & " file(s) converted to UNIX.")
        Exit Sub

EH:     FileClose()
        MsgBox(Err.Description & vbNewLine & asciiError, vbOKOnly, "DOS to Unix")
        Call SaveErrorInfo(Err.Description, asciiError, Me.Name, "mnuDosToUnix.Click")
    End Sub

    ''' <summary>
    ''' Opens AdjFile in the editor sized for 80 character columns.
    ''' </summary>
    Private Sub mnuEditAdj_Click(sender As Object, e As EventArgs) Handles mnuEditAdj.Click
        Call EditFile(AdjFile, 80)
    End Sub

    ''' <summary>
    ''' Loads the whole file into frmEdit, sets its mode, file name and unsaved flag, sizes the form
    ''' from intWidth and the line count, then shows it modally. EditFileMode defaults to Edit when
    ''' empty.
    ''' </summary>
    Sub EditFile(ByRef FName As String, ByRef intWidth As Short, Optional ByRef EditFileMode As String = "")
        On Error GoTo EH
        Dim fnum, x As Short
        Dim intLastLine As Integer
        Dim TextFile() As String
        If My.Computer.FileSystem.FileExists(FName) Then '    IF FILE DOESN'T EXIST THEN '              EXIT
            fnum = FreeFile() '                           OPEN THE NEXT FREE FILENUMBER
            FileOpen(fnum, FName, OpenMode.Input) '                   OPEN FILE
            ' InputString with LOF reads the entire file in one call.
            frmEdit.txtEdit.Text = InputString(fnum, LOF(fnum)) '   FILL TEXTBOX WITH FILE
            FileClose(fnum) '                                                   CLOSE FILE
            If EditFileMode = "" Then '                                     IF NO MODE SPECIFIED
                frmEdit.EditFileMode = "Edit" '                   THEN SET MODE AS EDIT MODE
            Else
                frmEdit.EditFileMode = EditFileMode '     OTHERWISE SET IT TO SPECIFIED MODE
            End If
            frmEdit.Text = "File Editor" '                                  SET TITLE ON FORM
            frmEdit.ChangesNotSaved = False '                            RESET NOT SAVED FLAG
            frmEdit.EditFileName = FName '                                RECORD FILENAME HERE
            ' Splitting on vbNewLine counts CR-LF lines, so a file with bare LF endings counts as
            ' one line when sizing.
            TextFile = Split(frmEdit.txtEdit.Text, vbNewLine) '      SPLIT FILE INTO A VECTOR
            intLastLine = UBound(TextFile) '                                   FIND HOW MANY LINES ARE IN IT ON SCREEN
            If frmEdit.WindowState = FormWindowState.Normal Then '                THE NORMAL SIZE STATE
                ' For example, for an 80-column file of 20 lines (intLastLine = 19), the size requested
                ' is (85 * 8) by (24 * 17), or 680 by 408. A maximized or minimized editor keeps
                ' its state.
                frmEdit.SizeForm((intWidth + 5) * 8, (intLastLine + 5) * 17, False, True, False) '                               SIZE IT BASED ON THE CHARACTER WIDTH OF FILE
            End If
            ' ShowDialog blocks until the editor is closed.
            frmEdit.ShowDialog() '                                         THEN SHOW THE FORM
        Else
            MsgBox("File not found!")
        End If
        Exit Sub

' Errors here are shown but not passed to SaveErrorInfo.
EH:     FileClose()
        MsgBox("Error in EditFile procedure." & vbNewLine & Err.Description)
    End Sub

    Private Sub mnuEditDefaults_Click(sender As Object, e As EventArgs) Handles mnuEditDefaults.Click
        ' The second dialog opens only after the first closes.
        frmDataSet.ShowDialog()
        dlglvldefaults.ShowDialog()
    End Sub

    ''' <summary>
    ''' Loads the observation records into recs, works out a time zone for each *40* record from its
    ''' date and location, writes it to column 70, and copies it to column 25 of the *41* and *42*
    ''' records that follow. The records are then written back with the file's original DOS or UNIX
    ''' line endings.
    ''' </summary>
    Private Sub mnuChgTZ_Click(sender As Object, e As EventArgs) Handles mnuChgTZ.Click
        Dim blnDST As Boolean
        Dim recnum As Short
        Dim recs() As String
        Dim ssn(HighSSN) As String
        Dim Title As String
        Title = ""
        Dim formDate As Date
        Dim msg As String
        msg = ""
        Dim readErr As Short
        Dim SSNNum As Short
        Dim bbkLine As String
        bbkLine = ""
        Dim cntry, st, cnty As String
        cntry = ""
        st = ""
        cnty = ""
        Dim bbk, bbkType As String
        bbk = ""
        bbkType = ""
        Dim tz, DST As String
        tz = ""
        DST = ""
        Dim numChgd As Short

        ReDim recs(0)

        On Error GoTo EH

        'RE-INITIALIZE COUNTRY, STATE AND COUNTY
        If DesFile = "" Then
            cntry = UCase(InputBox("ENTER TWO-LETTER COUNTRY CODE:", "Change Time Zone", gblCountry))
            If Trim(cntry) = "" Then Exit Sub
            st = UCase(InputBox("ENTER TWO-LETTER STATE CODE:", "Change Time Zone", gblState))
            If Trim(st) = "" Then Exit Sub
            If cntry = "US" Then
                Do
                    cnty = UCase(InputBox("ENTER COUNTY:", "Change Time Zone", ""))
                    cnty = Trim(cnty)
                    If cnty = "" Then Exit Sub
                Loop Until isValidCounty(st, cnty)
            End If
        Else
            Call ReIndex(DesFile, msg)
        End If

        ' A country left empty, as happens when a description file is loaded, defaults to US.
        If cntry = "" Then cntry = "US"
        Call CreateBbkArray(recs, ssn, msg)

        If msg <> "" Then GoTo EH
        For recnum = LBound(recs) To UBound(recs) '     LOOP THROUGH EACH RECORD
            If Trim(recs(recnum)) <> "" Then '                               IF RECORD NOT BLANK
                bbkLine = Mid(recs(recnum), 7, 4) '      THEN GET THE BBK LINE TYPE
                Select Case bbkLine '                         SELECT CASE ON THE LINE TYPE
                    Case "*40*"
                        ' Columns 11-16 hold a six-digit date with a two-digit year; years above
                        ' 50 go to the 1900s. For example 990315 becomes 19990315 and 050315
                        ' becomes 20050315; a non-numeric year raises an error that lands in EH.
                        If CDbl(Mid(recs(recnum), 11, 2)) > 50 Then
                            formDate = CnvDt2("19" & Mid(recs(recnum), 11, 6))
                        Else
                            formDate = CnvDt2("20" & Mid(recs(recnum), 11, 6))
                        End If

                        'look forward one or two lines for *41* or 
                        '*42* recs and find an SSN to reference
                        If recnum < UBound(recs) And DesFile <> "" Then
                            If Mid(recs(recnum + 1), 7, 4) = "*41*" Or
                               Mid(recs(recnum + 1), 7, 4) = "*42*" Then
                                SSNNum = Val(Mid(recs(recnum + 1), 17, 4))
                                ' ReadRecord fills Desc when readErr comes back 0.
                                Call ReadRecord(DesFile, readErr, SSNNum)
                                If readErr = 0 Then
                                    'READ THE COUNTRY, STATE AND COUNTY
                                    cntry = Trim(Desc.Country)
                                    st = Trim(Desc.State)
                                    cnty = Trim(Desc.County)
                                Else
                                    msg = "SSN " & Format(SSNNum, "0000") & " not found in .des file!"
                                    GoTo EH
                                End If
                            ElseIf recnum + 2 <= UBound(recs) AndAlso (Mid(recs(recnum + 2), 7, 4) = "*41*" Or
                                   Mid(recs(recnum + 2), 7, 4) = "*42*") Then
                                SSNNum = Val(Mid(recs(recnum + 2), 17, 4))
                                Call ReadRecord(DesFile, readErr, SSNNum)
                                If readErr = 0 Then
                                    'READ THE COUNTRY, STATE AND COUNTY
                                    cntry = Trim(Desc.Country)
                                    st = Trim(Desc.State)
                                    cnty = Trim(Desc.County)
                                Else
                                    msg = "SSN " & Format(SSNNum, "0000") & " not found in .des file!"
                                    GoTo EH
                                End If
                            End If
                        End If
                        ' GetTZ fills tz and DST for this location and date.
                        Call GetTZ(cntry, st, cnty, formDate, tz, DST, blnDST, msg)

                        'CHANGE FIELD AND ADD TO COUNTER
                        If tz <> "" And Mid(recs(recnum), 70, 1) <> tz Then numChgd += 1
                        Mid(recs(recnum), 70, 1) = tz

                    ' These records take the tz of the most recent *40* record, which is empty
                    ' before the first one.
                    Case "*41*", "*42*"
                        If tz <> "" And Mid(recs(recnum), 25, 1) <> tz Then numChgd += 1
                        Mid(recs(recnum), 25, 1) = tz
                End Select
            End If
        Next
        ' The file's line-ending style is read before deleting it so ATF can write it back the
        ' same way.
        bbkType = FType(BbkObsFile)
        If InStr(1, bbkType, "UNIX") Then bbkType = "UNIX" Else bbkType = "DOS"

        'DELETE THE FILE AND RE-BUILD
        FileIO.FileSystem.DeleteFile(BbkObsFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        ' ATF writes recs to the file again and reports failure through msg.
        Call ATF(BbkObsFile, recs, bbkType, msg, 0)
        If msg <> "" Then GoTo EH

        MsgBox(numChgd.ToString & " Time zone characters changed.")
        Exit Sub
EH:     FileClose()
        MsgBox(Err.Description & vbNewLine & msg)
        Call SaveErrorInfo(Err.Description, msg, Me.Name, "mnuChgTZ.Click")
    End Sub

    Private Sub mnuChkCalRec_Click(sender As Object, e As EventArgs) Handles mnuChkCalRec.Click
        Dim msg As String
        msg = ""
        ' CheckInstRods reports through msg, which is shown only when it is not empty.
        Call CheckInstRods(msg)
        If msg <> "" Then MsgBox(msg)
    End Sub
End Class
