Imports System.IO
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'MRU File Handling - Implements MRUManager class

    '***********************************************************
    Private Sub mnuFileNewHgz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNewHgz.Click
        Dim ErrMsg As String = ""
        Dim NewObsFile As String = ""
        Dim strPath As String = ""
        Dim JobFileFullFname As String = ""
        Dim sDate As String = ""
        Dim CurrentDirectory As String = ""
        Dim sMo As String = ""
        Dim sDay As String = ""
        Dim sYr As String = ""
        Dim sJobCode As String = ""
        Dim sAgencyLine As String = ""
        Dim sAgcyName As String = ""
        Dim BbkDir As String = ""

        Dim Fl As Short
        ' The handler closes every FileOpen file, so a failure part-way through the header write
        ' does not leave the file open.
        On Error GoTo ErrHandler
        'Must have command line parameters or .ini file to specify rod LF & HF.
        If (My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\Melvolio.ini") = False) Then
            MsgBox("Melvolio.ini file not found", MsgBoxStyle.Critical)
            Return
        End If

        ' The last .hgz folder is stored in the registry; a missing or stale folder makes the
        ' dialog start at c:\.
        BbkDir = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(BbkDir) Then SFD1.InitialDirectory = BbkDir Else SFD1.InitialDirectory = "c:\"

        With SFD1
            .Filter = "(*.hgz)|*.hgz"
            .FileName = ""
            .Title = "Create Bluebook Observation File (VERTOBS)"
            .DefaultExt = "hgz"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Return
        End With

        BbkObsFile = LCase(SFD1.FileName)
        ' An existing file with the chosen name goes to the recycle bin, so the header below is
        ' written to a fresh file.
        If File.Exists(BbkObsFile) Then
            FileIO.FileSystem.DeleteFile(BbkObsFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End If

        Me.Text = My.Application.Info.Title & "     " & BbkObsFile

        RedimPts(-1, False)
        gblProjTitle = ""

        ' The trailing backslash lets Transmit.txt and ProjRpt.txt be joined onto the folder
        ' directly.
        strPath = Path.GetDirectoryName(BbkObsFile) & "\"
        NewObsFile = modFU.GetBaseFName(BbkObsFile)

        SaveSetting(My.Application.Info.Title, "Settings", "BbkDirectory", strPath)

        ' Companion files share the base name from GetBaseFName and differ only in suffix, so they
        ' stay paired with this observation file.
        AbsFile = NewObsFile & ".abs"
        AdjFile = NewObsFile & ".dat"
        BmsFile = NewObsFile & ".bms"
        ComLvlFile = NewObsFile & ".bok"
        NmoFile = NewObsFile & ".nmo"
        SttFile = NewObsFile & ".stt"
        TranFile = strPath & "Transmit.txt"
        RptFile = strPath & "ProjRpt.txt"
        RILoadFile = NewObsFile & "RI.txt"

        ' CurrentDirectory and JobFileFullFname are filled here; the first seeds the dataset
        ' dialog and the second is stored with the recent-file entry.
        GetDescripFname(strPath, CurrentDirectory, JobFileFullFname)

        Call frmDataSet.SetUpForm(CurrentDirectory)
        frmDataSet.Tag = ""
        frmDataSet.ShowDialog()
        ' Only OK sets Tag to "Okay"; a cancelled or closed dialog writes no header.
        If frmDataSet.Tag <> "Okay" Then Return

        ' DateString is mm-dd-yyyy, so Right 4 is the year, Left 2 the month and Mid(4,2) the day;
        ' they are written as yyyymmdd.
        sDate = DateString
        sYr = Microsoft.VisualBasic.Right(sDate, 4)
        sMo = Microsoft.VisualBasic.Left(sDate, 2)
        sDay = Microsoft.VisualBasic.Mid(sDate, 4, 2)

        Fl = FreeFile()
        ' This is set before FileOpen so any failure from here on reports which file could not be
        ' written.
        ErrMsg = "Unable to write to " & BbkObsFile & "!"

        FileOpen(Fl, BbkObsFile, OpenMode.Output)
        ' The header is sequence 10, printed as "000010"; after it Ln is 20, the number for the
        ' next line.
        Ln = 10
        ' Print adds no line break, so every piece up to the PrintLine lands on the same 80-column
        ' line.
        Print(Fl, Format(Ln, "000000"))

        sJobCode = frmDataSet.txtJobCode.Text
        Print(Fl, "*" & Fmt3(sJobCode, 2) & "*")
        Print(Fl, "VERTOBS ")

        sJobCode = frmDataSet.cboAgency.Text
        Print(Fl, Fmt3(sJobCode, 6))
        sAgcyName = Trim(frmDataSet.txtAgcyName.Text)
        sAgcyName = Microsoft.VisualBasic.Left(sAgcyName, 42)
        ' TAB positions match the columns Make90Records uses for the same header: agency name at
        ' 25, datum at 67, date at 73. The name is cut to 42 characters so it ends before the
        ' datum column.
        Print(Fl, TAB(25), sAgcyName)
        Print(Fl, TAB(67), frmDataSet.cboVDatum.Text)
        PrintLine(Fl, TAB(73), sYr & sMo & sDay)

        Ln += 10
        FileClose(Fl)
        ' The recent-file entry holds two paths joined by " | ", as RecentFileClick splits it.
        mruMan.AddRecentFile(BbkObsFile & " | " & JobFileFullFname)
        ' These menus act on an open observation file, so they are enabled only after the header
        ' has been written.
        mnuEdit.Enabled = True
        mnuView.Enabled = True
        mnuTranslate.Enabled = True
        mnuTransDigiloop.Enabled = True
        mnuTransDigiloopDSD.Enabled = True
        mnuMelvoLio.Enabled = True
        mnuTransTDS.Enabled = True
        mnuTransZeiss.Enabled = True
        mnuTransRaw.Enabled = True
        mnuCreate.Enabled = True
        mnuImportLvl.Enabled = True
        mnuPrint.Enabled = True
        mnuPlot.Enabled = True
        mnuCheck.Enabled = True
        mnuSortFile.Enabled = True
        mnuHgfToLvl.Enabled = True
        mnuAddDesigToHgz.Enabled = True
        mnuAddPids.Enabled = True
        mnuAddPos.Enabled = True
        mnuChgTZ.Enabled = True
        mnuChangeElev.Enabled = True
        mnuToolsRiverXing.Enabled = True
        mnuViewLevelProj.Enabled = True
        Return
ErrHandler:
        FileClose()
        MsgBox(Err.Description & vbNewLine & ErrMsg, MsgBoxStyle.OkOnly, "File New")
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "mnuFileNewHgz.Click")
    End Sub

    '**********************************************************************************
    Private Sub mnuFileNewRst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNewRst.Click
        Dim ErrMsg As String = ""
        Dim NewObsFile As String = ""
        Dim strPath As String = ""
        Dim tmpStr As String = ""

        Dim CurrentDirectory As String = ""


        On Error GoTo ErrHandler

        ' Reset files remember their folder under LastDirectory, separate from the BbkDirectory
        ' used for .hgz files.
        CurrentDirectory = GetSetting(My.Application.Info.Title, "Settings", "LastDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(CurrentDirectory) Then SFD1.InitialDirectory = CurrentDirectory Else SFD1.InitialDirectory = "c:\"

        With SFD1
            .Filter = "(*.hgz88)|*.hgz88"
            .FileName = ""
            .Title = "Create Reset Observation File"
            .DefaultExt = "hgz88"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Return
        End With

        ' These menus are enabled as soon as a path is chosen, before the reset dialog and before
        ' anything is written.
        mnuCheck.Enabled = True
        mnuEdit.Enabled = True
        mnuView.Enabled = True
        mnuAddPids.Enabled = True
        mnuAddPIDsRestart.Enabled = True
        RstObsFile = LCase(SFD1.FileName)
        strPath = Path.GetDirectoryName(RstObsFile) & "\"
        SaveSetting(My.Application.Info.Title, "Settings", "LastDirectory", strPath)
        Me.Text = My.Application.Info.Title & "     " & RstObsFile

        ' Only OK sets Tag to "Okay"; closing with the window button leaves it as it was.
        frmRstGenInfo.Tag = ""
        frmRstGenInfo.ShowDialog()

        If frmRstGenInfo.Tag = "Okay" Then
            ' Make90Records reports failure through ErrMsg rather than by raising an error, so a
            ' non-empty message is routed to the handler by hand.
            Call Make90Records(ErrMsg)
            If ErrMsg = "" Then
                MsgBox("Done!", MsgBoxStyle.OkOnly)
            Else
                GoTo ErrHandler  'general error handler
            End If
        End If

        Return

ErrHandler:
        FileClose()
        MsgBox(Err.Description & vbNewLine & ErrMsg, MsgBoxStyle.OkOnly)
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "mnuFileNewRst.Click")

    End Sub
    '***************************************************************************
    Public Sub Make90Records(ByRef ErrMsg As String)

        Dim sDate As String = ""
        Dim sMo As String = ""
        Dim sDay As String = ""
        Dim sYr As String = ""
        Dim tmpStr As String = ""

        Dim UBd As Integer
        Dim ObFile() As String
        Dim DiffSign As String = ""
        Dim strFileType As String = ""

        ' Val reads only a leading number, so blank or non-numeric text gives zero.
        Dim ElevDiff As Single = CSng(Val(frmRstGenInfo.txtElevationDiff.Text))

        '2)  Need to create HGZ88 observations (file name has to be RstObsFile).
        '    a)  For each reset PID/span, there need to be at least 3 records:

        '	  90 Control.
        '	  90 Origination
        '	  90 Mark elevation in the current datum.

        '    b) The 4th control (a 90 record) is optional.

        ReDim ObFile(0)

        sDate = DateString
        sYr = Microsoft.VisualBasic.Right(sDate, 4)
        sMo = Microsoft.VisualBasic.Left(sDate, 2)
        sDay = Microsoft.VisualBasic.Mid(sDate, 4, 2)

        ' Zero counts as not positive, so a zero difference is written with a minus sign.
        If ElevDiff > 0 Then DiffSign = "+" Else DiffSign = "-"

        ' Records are appended to an existing file; otherwise a new header line is built first.
        If My.Computer.FileSystem.FileExists(RstObsFile) Then
            '          Check for duplicate existing PID data:
            FTA(RstObsFile, ObFile, strFileType, ErrMsg, False)
            If ErrMsg <> "" Then Exit Sub
            UBd = UBound(ObFile)
            ' A trailing empty entry is stepped back over, so the next record reuses that slot and
            ' numbering continues from the last real line.
            If ObFile(UBd) = "" Then UBd = UBd - 1
        Else
            UBd = 0
            ' Index 0 receives the header. The extra slot is overwritten when the next record is
            ' added.
            ReDim Preserve ObFile(UBd + 1)
            ObFile(UBd) = Space(80)
            tmpStr = frmRstGenInfo.cboState.Text
            ' The sequence is (index+1)*10, so index 0 gives "000010". The 18-character text is
            ' cut to 17, which drops the trailing space of "VERTOBS ".
            Mid(ObFile(UBd), 1, 17) = Format((UBd + 1) * 10, "000000") & "*" & Fmt3(tmpStr, 2) & "*VERTOBS "
            tmpStr = frmRstGenInfo.cboAgency.Text
            ' A blank agency in the dialog falls back to gblAgency.
            If Trim(tmpStr) = "" Then tmpStr = gblAgency
            Mid(ObFile(UBd), 19, 6) = Fmt3(tmpStr, 6)
            tmpStr = frmRstGenInfo.txtAgcyName.Text
            tmpStr = Fmt3(tmpStr, 42)
            Mid(ObFile(UBd), 25, 42) = tmpStr
            tmpStr = Fmt3(frmRstGenInfo.cboVDatum.Text, 2)
            Mid(ObFile(UBd), 67, 2) = tmpStr
            Mid(ObFile(UBd), 73, 8) = sYr & sMo & sDay  'file date
        End If

        ' With a new file UBd is 0, so the *10* and *11* lines go at indexes 1 and 2 (sequences 20
        ' and 30). An existing file with four or more lines already has them and skips this block.
        If UBd < 3 Then
            UBd = UBd + 1
            ReDim Preserve ObFile(UBd)
            ObFile(UBd) = Space(80)
            Mid(ObFile(UBd), 1, 10) = Format((UBd + 1) * 10, "000000") & "*10*"
            ' The length comes from the trimmed accession text itself, so the text is written in
            ' full with no padding or cut.
            Mid(ObFile(UBd), 11, Len(Trim(frmRstGenInfo.txtAccession.Text))) = Trim(frmRstGenInfo.txtAccession.Text)
            Mid(ObFile(UBd), 19, 4) = Fmt3(frmRstGenInfo.txtPart.Text, 4)
            ' Both date fields take the same picker date, so the span starts and ends on one day.
            Mid(ObFile(UBd), 24, 8) = Format(frmRstGenInfo.DTP1.Value, "yyyyMMdd")
            Mid(ObFile(UBd), 32, 8) = Format(frmRstGenInfo.DTP1.Value, "yyyyMMdd")
            Mid(ObFile(UBd), 40, 2) = "MM"
            Mid(ObFile(UBd), 42, 4) = "12.0"
            Mid(ObFile(UBd), 46, 2) = "30"
            Mid(ObFile(UBd), 48, 2) = Fmt3(frmRstGenInfo.cboState.Text, 2)
            Mid(ObFile(UBd), 54, 3) = Fmt3(frmRstGenInfo.txtCOP.Text, 3)
            Mid(ObFile(UBd), 57, 6) = Fmt3(frmRstGenInfo.cboAgency.Text, 6)

            ' remove these lines to  remove the optional fourth 90 record which is the common name
            UBd = UBd + 1
            ReDim Preserve ObFile(UBd)
            ObFile(UBd) = Space(80)
            Mid(ObFile(UBd), 1, 10) = Format((UBd + 1) * 10, "000000") & "*11*"
            Mid(ObFile(UBd), 11, 62) = Fmt3(frmRstGenInfo.txtProjTitle.Text, 62)
            ' Only datum codes 88 and 29 get a name; any other code leaves columns 75–80 blank.
            If frmRstGenInfo.cboVDatum.Text = "88" Then
                Mid(ObFile(UBd), 75, 6) = "NAVD88"
            ElseIf frmRstGenInfo.cboVDatum.Text = "29" Then
                Mid(ObFile(UBd), 75, 6) = "NGVD29"
            End If
        End If

        'mark point control info
        UBd = UBd + 1
        ReDim Preserve ObFile(UBd)
        ObFile(UBd) = Space(80)
        Mid(ObFile(UBd), 1, 10) = Format((UBd + 1) * 10, "000000") & "*90*"
        Mid(ObFile(UBd), 11, 3) = Fmt3(frmRstGenInfo.cboState.Text, 2) & "-"
        Mid(ObFile(UBd), 14, 3) = Fmt3(frmRstGenInfo.txtStFipsCode.Text, 3)
        Mid(ObFile(UBd), 17, 6) = Fmt3(frmRstGenInfo.txtOrigPID.Text, 6)
        Mid(ObFile(UBd), 24, 25) = Fmt3(frmRstGenInfo.txtOrigDesignation.Text, 25)
        Mid(ObFile(UBd), 49, 6) = Fmt3(frmRstGenInfo.txtQuad.Text, 6)
        Mid(ObFile(UBd), 68, 4) = Fmt3(frmRstGenInfo.txtYrSet.Text, 4)
        Mid(ObFile(UBd), 72, 1) = "M"  'meters
        ' Elevations above 999.999 use three decimals and smaller ones four, so both fill the 8
        ' columns 73–80: 1234.567 and 123.4567.
        If Val(frmRstGenInfo.txtOrigElev.Text) > 999.999 Then
            Mid(ObFile(UBd), 73, 8) = Fmt((frmRstGenInfo.txtOrigElev.Text), "###0.000")
        Else
            Mid(ObFile(UBd), 73, 8) = Fmt((frmRstGenInfo.txtOrigElev.Text), "##0.0000")
        End If

        'origination control info
        UBd = UBd + 1
        ReDim Preserve ObFile(UBd)
        ObFile(UBd) = Space(80)
        ' The 91 line links the original PID to the reset PID and carries the signed difference:
        ' the sign goes in column 73 and the absolute value in 74–80. For -0.1234 that is "-" and
        ' 0.1234.
        Mid(ObFile(UBd), 1, 10) = Format((UBd + 1) * 10, "000000") & "*91*"
        Mid(ObFile(UBd), 11, 3) = Fmt3(frmRstGenInfo.cboState.Text, 2) & "-" 'State Code
        Mid(ObFile(UBd), 14, 3) = Fmt3(frmRstGenInfo.txtStFipsCode.Text, 3)
        Mid(ObFile(UBd), 17, 6) = Fmt3(frmRstGenInfo.txtOrigPID.Text, 6)
        Mid(ObFile(UBd), 24, 6) = Fmt3(frmRstGenInfo.txtRstPid.Text, 6)
        Mid(ObFile(UBd), 31, 6) = Fmt3(frmRstGenInfo.cboAgency.Text, 6)
        Mid(ObFile(UBd), 63, 8) = Format(frmRstGenInfo.DTP1.Value, "yyyyMMdd")
        ' Column 71 stays blank unless the destroyed box is "Y".
        If frmRstGenInfo.cboDestroyed.Text = "Y" Then Mid(ObFile(UBd), 71, 1) = "Y"
        Mid(ObFile(UBd), 72, 1) = "M"
        Mid(ObFile(UBd), 73, 1) = Fmt3(DiffSign, 1)
        Mid(ObFile(UBd), 74, 7) = Fmt(System.Math.Abs(ElevDiff), "##.0000")

        'new mark point control info
        UBd = UBd + 1
        ReDim Preserve ObFile(UBd)
        ObFile(UBd) = Space(80)
        ' The same layout as the other records, written in separate pieces.
        Mid(ObFile(UBd), 1, 6) = Format((UBd + 1) * 10, "000000")
        Mid(ObFile(UBd), 7, 4) = "*92*"
        Mid(ObFile(UBd), 11, 2) = Fmt3(frmRstGenInfo.cboState.Text, 2)
        Mid(ObFile(UBd), 13, 1) = "-"
        Mid(ObFile(UBd), 14, 3) = Fmt3(frmRstGenInfo.txtStFipsCode.Text, 3)
        Mid(ObFile(UBd), 17, 6) = Fmt3(frmRstGenInfo.txtRstPid.Text, 6)
        Mid(ObFile(UBd), 24, 25) = Fmt3(frmRstGenInfo.txtNewMkDesig.Text, 25)
        Mid(ObFile(UBd), 68, 4) = Fmt3(frmRstGenInfo.txtNewYrSet.Text, 4)
        Mid(ObFile(UBd), 72, 1) = "M"  'meters
        ' New elevation is original plus difference, e.g. 100.5 + (-0.25) = 100.25, written with
        ' four decimals. The branch tests the original elevation, not the sum.
        If Val(frmRstGenInfo.txtOrigElev.Text) > 999.999 Then
            Mid(ObFile(UBd), 73, 8) = Fmt(Val(frmRstGenInfo.txtOrigElev.Text) + ElevDiff, "####.000")
        Else
            Mid(ObFile(UBd), 73, 8) = Fmt(Val(frmRstGenInfo.txtOrigElev.Text) + ElevDiff, "###.0000")
        End If

        ' ErrMsg is cleared so it reflects only the result of the write.
        ErrMsg = ""
        ' The whole array, existing lines plus the new records, is passed to ATF with the "UNIX"
        ' argument.
        ATF(RstObsFile, ObFile, "UNIX", ErrMsg, 0)

    End Sub
    '******************************************************
    Private Sub mnuFileOpenHgz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenHgz.Click
        Dim ErrMsg As String = ""
        Dim tmpStr As String = ""
        Dim JobFileFullFname As String = ""

        On Error GoTo ErrHandler
        ' Refresh repaints the form before the dialog opens.
        Me.Refresh()
        '  Must have command line parameters or .ini file to specify rod LF & HF.
        If (My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\Melvolio.ini") = False) Then
            MsgBox("Melvolio.ini file not found", MsgBoxStyle.Critical)
            Exit Sub
        End If

        tmpStr = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(tmpStr) = True Then OFD1.InitialDirectory = tmpStr Else OFD1.InitialDirectory = "c:\"

        With OFD1
            .Filter = "hgz|*.hgz|bbk|*.bbk|txt|*.txt"
            .FileName = ""
            ' The title shows the stored .hgz folder, or c:\ if none is stored.
            .Title = "Open .hgz File - " & GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "c:\")
            .DefaultExt = "hgz"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With
        ' OpenFile reports failure through ErrMsg, which is routed to the handler here. The
        ' handler also hides PB and restores the cursor.
        OpenFile(OFD1.FileName, JobFileFullFname, ErrMsg)
        If ErrMsg <> "" Then GoTo ErrHandler
        PB.Visible = False

        Exit Sub

ErrHandler:
        FileClose()

        PB.Visible = False
        Cursor.Current = Cursors.Default

        MsgBox(Err.Description & vbNewLine & ErrMsg, , "File Open")
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "mnuFileOpenHgz.Click")
    End Sub
End Class
