' Opens and converts leveling project files from the main form's menus. OpenFile takes a chosen
' blue book observation file and makes a backup copy of it. It sets the companion file names from
' the file's base name and reads its observation range. When no .des description file is in use,
' it can pull existing bench mark elevations and gravity from the NGS IDB through
' GetEBMAndGravData. The other menu handlers open .hgz88 files and edit their *91* records, scan
' text files for problem characters, translate .hgf files to .lvl, and convert the open file to
' Blue6 input. They share module-level names such as BbkObsFile, RstObsFile and ErrFile, and most
' send failures to a local handler that closes open files, shows the message and logs it.
Imports Melvolio.modFU
Imports Melvolio.modMelvolio
Imports Melvolio.modWriteDesc
Imports Melvolio.modChkVObs
Imports Melvolio.modApplication
Imports Melvolio.modIntegration
Imports Melvolio.modIntData
Imports Melvolio.modTransLate
Imports Melvolio.modCalcs

Imports System.ComponentModel
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads a blue book file as the current project. All the per-project file names and menu
    ''' states are set here, so the other menu handlers depend on this having run first.
    ''' </summary>
    Private Sub OpenFile(ByRef strFileName As String, ByRef strDName As String, ByRef ErrMsg As String)
        Dim strBackupName As String = ""
        Dim strDesName As String = ""
        Dim intObsRange As Short
        Dim strBaseName As String = ""
        Dim strDirName As String = ""
        Dim strMsg As String = ""
        Dim strResponse As String = ""

        'Reinitialize
        RedimPts(-1, False)

        'Save file name
        BbkObsFile = strFileName
        Text = My.Application.Info.Title & "     " & BbkObsFile

        ' A missing file ends the open either way. On Yes, the new-file handler runs instead, and
        ' none of the file names or menus below are set.
        If My.Computer.FileSystem.FileExists(BbkObsFile) = False Then
            strMsg = "BLUE BOOK FILE NOT FOUND." & vbLf
            strMsg = strMsg & "DO YOU WANT TO CREATE IT?"
            strResponse = MsgBox(strMsg, vbDefaultButton2 + vbQuestion + vbYesNo)
            If strResponse = vbYes Then
                mnuFileNewHgz_Click(mnuFileNewHgz, New System.EventArgs)
            End If
            Exit Sub
        End If

        'Make copy
        strBackupName = Strings.Left(BbkObsFile, Len(BbkObsFile) - 4) & ".bak"
        FileCopy(BbkObsFile, strBackupName)

        ' The original goes to the Recycle Bin and the copy is renamed back to the original name.
        ' The file on disk keeps the same contents, and a copy stays recoverable from the bin.
        FileIO.FileSystem.DeleteFile(BbkObsFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        Rename(strBackupName, BbkObsFile)

        If FType(BbkObsFile) = "TEXT - UNIX" Then
            UnixToDOS(BbkObsFile, ErrMsg)
            ' The conversion's message is cleared so that it does not reach the caller as an
            ' error.
            ErrMsg = ""
        End If

        'Save directory
        strDirName = Path.GetDirectoryName(strFileName) & "\"
        SaveSetting(My.Application.Info.Title, "Settings", "BbkDirectory", strDirName)
        ' Makes the file's directory current, so relative paths used later resolve there.
        ChDir(strDirName)

        'Base file name
        strBaseName = GetBaseFName(strFileName)

        'Filenames
        AbsFile = strBaseName & ".abs"
        AdjFile = strBaseName & ".dat"
        BmsFile = strBaseName & ".bms"
        RILoadFile = strBaseName & "RI.txt"
        ComLvlFile = strBaseName & ".bok"
        ListFile = strBaseName & ".rlst"
        SttFile = strBaseName & ".stt"
        NmoFile = strBaseName & ".nmo"
        TranFile = strDirName & "Transmit.txt"

        RptFile = strDirName & "ProjRpt.txt"
        ' KmlFile gets only the directory and the extension, unlike the base-name files above.
        KmlFile = strDirName & ".kml"

        'Get obs range of blue book file
        ReadBbkObs(intObsRange, False)

        frmDataSet.txtProjTitle.Text = gblProjTitle

        'Save .hgz file name
        GetDescripFname(strDirName, strDesName, strDName)

        mruMan.AddRecentFile(BbkObsFile)

        'If .des file doesn't exist, read NGS IDB
        If strDesName <> ".des" Then
            ' Seeds the station number range from the loaded points before GetEBMAndGravData,
            ' which can raise HighSSN for records beyond it.
            LowSSN = LowPt
            HighSSN = HighPt
            Dim Response2 As Short = MsgBox("You are not using a .des file." & Chr(13) & Chr(10) & "Shall I get existing BM and gravity data from the NGS IDB?", MsgBoxStyle.YesNo)
            If Response2 = vbYes Then
                GetEBMAndGravData(ErrMsg)
                If ErrMsg <> "" Then
                    MsgBox(ErrMsg)
                Else
                    MsgBox("Data retrieved from IDB.")
                End If
            End If
        End If

        ' These menus are enabled only after a file has been opened; the missing-file path above
        ' leaves them as they were.
        mnuEdit.Enabled = True
        mnuView.Enabled = True
        mnuTransDigiloop.Enabled = True
        mnuTransDigiloopDSD.Enabled = True
        mnuMelvoLio.Enabled = True
        mnuTransTDS.Enabled = True
        mnuTransZeiss.Enabled = True
        mnuTransRaw.Enabled = True
        mnuHgfToLvl.Enabled = True
        mnuCreate.Enabled = True
        mnuImportLvl.Enabled = True
        mnuPrint.Enabled = True
        mnuPlot.Enabled = True
        mnuCheck.Enabled = True
        mnuSortFile.Enabled = True
        mnuAddDesigToHgz.Enabled = True
        mnuAddPids.Enabled = True
        mnuAddPos.Enabled = True
        mnuChgTZ.Enabled = True
        mnuChangeElev.Enabled = True
        mnuToolsRiverXing.Enabled = True
        mnuViewLevelProj.Enabled = True

        Cursor.Current = Cursors.Default

        PB.Visible = False
    End Sub

    ''' <summary>
    ''' Collects the *30* records of the blue book file that carry a PID and fetches their vertical
    ''' data from the IDB. For each station whose IDB line is flagged "A", it marks the station as
    ''' an existing bench mark and fills its elevation and gravity arrays, indexed by station
    ''' number.
    ''' </summary>
    Private Sub GetEBMAndGravData(ByRef ErrMsg As String)
        Dim i As Integer
        Dim K As Integer
        Dim SSN As Short
        Dim strBM() As String
        Dim strD As String = ""
        Dim strFileType As String = ""
        Dim strIDBData() As String
        Dim strID As String = ""
        Dim strOutPut() As String
        Dim strTemp() As String

        ReDim strBM(0)
        ReDim strIDBData(0)
        ReDim strTemp(0)
        ReDim strOutPut(0)

        'Fill abs array
        FTA(BbkObsFile, strBM, strFileType, ErrMsg, False)
        ' On a read failure ErrMsg is passed back to OpenFile, which shows it.
        If ErrMsg <> "" Then Exit Sub

        frmSelectPoints.lstPoints.Items.Clear()
        frmSelectPoints.Text = "Select points to get elevations from IDB:"

        'Add each unique PID
        For i = LBound(strBM) To UBound(strBM)
            'If it is record type 30..
            If Mid(strBM(i), 7, 4) = "*30*" And Trim(Mid(strBM(i), 62, 6)) <> "" Then
                SSN = Val(Mid(strBM(i), 11, 4))
                If SSN > HighSSN Then HighSSN = SSN
                strID = Mid(strBM(i), 62, 6)
                strD = Mid(strBM(i), 15, 25)
                ReDim Preserve strTemp(K)
                ' The line is built so that the second loop can slice it back apart: station 12
                ' gives "0012", then a space, then the six-character PID starting at column 6,
                ' then a space and the description.
                strTemp(K) = Format(SSN, "0000") & " " & strID & " " & strD
                K = K + 1
            End If
        Next

        RemDupsAndBlanksInArray(strTemp, True, False)

        If ErrMsg <> "" Then Exit Sub

        GetVDataForAll(strTemp, strIDBData, gblTimeOut, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub

        'Redim arrays
        ReDim Preserve blnEBM(HighSSN)
        ReDim Preserve Elev(HighSSN)
        ReDim Preserve DesEl(HighSSN)
        ReDim Preserve Grav(HighSSN)

        'Fill array
        For K = LBound(strTemp) To UBound(strTemp)
            ' Reads back the PID and station number from the fixed positions written above.
            strID = Mid(strTemp(K), 6, 6)
            SSN = Val(Strings.Left(strTemp(K), 4))

            For i = LBound(strIDBData) To UBound(strIDBData)
                ' Only the first IDB line whose first six characters equal the PID is used. Exit
                ' For ends the search even when that line's field 3 is not "A".
                If Strings.Left(strIDBData(i), 6) = strID Then
                    strOutPut = Split(strIDBData(i), "|")
                    If strOutPut(3) = "A" Then
                        blnEBM(SSN) = True
                        Elev(SSN) = Val(strOutPut(2))
                        ' Elevation is kept as a number and as text with five decimals; 123.4
                        ' becomes "123.40000".
                        DesEl(SSN) = Format(Elev(SSN), "###0.00000")
                        ' Field 14 is scaled by 1000 and rounded to one decimal, so 9.80123456 is
                        ' stored as "9801.2".
                        Grav(SSN) = Format(Val(strOutPut(14)) * 1000, "#####0.0")
                    End If

                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Opens an .hgz88 file, remembers its directory, loads the description structure and, on
    ''' request, adds *90* series records through frmRstGenInfo and Make90Records.
    ''' </summary>
    Private Sub mnuFileOpenRst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenRst.Click

        On Error GoTo ErrHandler

        '***************************************************************
        'SET DEFAULT DIRECTORY WHERE .hgz88 FILES ARE
        'OpenFileDialog initial directory - RstDirectory
        'OpenFileDialog file name - RstFName
        '***************************************************************

        Dim strDirName As String = ""
        Dim strBaseName As String = ""
        Dim strData As String = ""
        Dim strDName As String = ""
        Dim strDesFile As String = ""
        Dim Response As Short

        strDirName = GetSetting(My.Application.Info.Title, "Settings", "RstDirectory", "")

        If My.Computer.FileSystem.DirectoryExists(strDirName) = True Then OFD1.InitialDirectory = strDirName Else OFD1.InitialDirectory = "c:\"
        With OFD1
            .Filter = "(*.hgz88)|*.hgz88"
            .FileName = ""
            .Title = "Open .hgz88 File - " & GetSetting(My.Application.Info.Title, "Settings", "RstDirectory", "c:\")
            .DefaultExt = ".hgz88"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With

        'Save .hgz88 file name
        RstObsFile = LCase(OFD1.FileName)

        If My.Computer.FileSystem.FileExists(OFD1.FileName) And OFD1.FileName <> RstObsFile Then
            Rename(OFD1.FileName, RstObsFile)
        End If

        strDirName = Path.GetDirectoryName(RstObsFile) & "\"
        SaveSetting(My.Application.Info.Title, "Settings", "RstDirectory", strDirName)

        mnuCheck.Enabled = True
        mnuEdit.Enabled = True
        mnuView.Enabled = True
        mnuAddPids.Enabled = True
        mnuAddPIDsRestart.Enabled = True

        '****************************************************
        'GET AND STORE DESCRIPTION STRUCTURE OF DES FILE
        '****************************************************
        strDesFile = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", "")

        If strDesFile = "" Then strDesFile = "c:\"
        ' The description file is looked up from the last .des directory, or from c:\ when none
        ' was saved.
        GetDescripFname(strDesFile, strBaseName, strDName)

        Response = MsgBox("Add new observations?", vbYesNo)
        If Response = vbYes Then
            With frmRstGenInfo
                .Tag = ""
                .ShowDialog()
                If .Tag = "Okay" Then
                    Make90Records(strData)
                    ' A non-empty strData goes to the shared handler, which passes strData to
                    ' SaveErrorInfo along with the error description.
                    If strData <> "" Then GoTo ErrHandler

                    MsgBox("Done!")
                End If
            End With
        Else
            ' Answering No leaves the file opened and the menus enabled, without adding records.
            Exit Sub
        End If

        Exit Sub

ErrHandler:
        ' FileClose with no arguments closes every file opened through the Visual Basic file
        ' functions, so a failure partway through leaves none of them open.
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description, vbOKOnly, "File Open")
        SaveErrorInfo(Err.Description, strData, Name, "mnuFileOpenRst.Click")
    End Sub

    ''' <summary>
    ''' After frmRstGenInfo is confirmed, it reads the .hgz88 file into lines, rewrites fields in
    ''' the matching *91* records and writes all lines back with ATF.
    ''' </summary>
    Public Sub EditTBMResetObs(ByRef ErrMsg As String)
        Dim blnFound As Boolean
        Dim dblTBM As Double
        Dim strArr() As String
        Dim strOutPut() As String
        Dim K As Short
        Dim dblForeRange(3) As Double
        Dim strTBMID As String = ""
        Dim strFileType As String = ""
        Dim strCertFlag As String = ""
        Dim dblBackRange(3) As Double

        ReDim strArr(0)
        ReDim strOutPut(0)

        On Error GoTo ErrHandler

        frmRstGenInfo.Tag = ""
        frmRstGenInfo.ShowDialog()
        ' An empty Tag after the dialog closes is taken as a cancel.
        If frmRstGenInfo.Tag = "" Then Exit Sub

        If MsgBox("Change *90* series records?",
           vbYesNo, "Edit Reset Observations") = vbYes Then

            FTA(RstObsFile, strArr, strFileType, ErrMsg, False)
            If ErrMsg <> "" Then GoTo ErrHandler

            For K = LBound(strArr) To UBound(strArr)
                ' A record is matched by "91" in columns 8 and 9 and by the TBM ID in columns 17
                ' to 22. The certification flag goes in column 73 and the TBM value in columns 74
                ' to 80.
                If Mid(strArr(K), 8, 2) = "91" Then
                    If Mid(strArr(K), 17, 6) = strTBMID Then
                        Mid(strArr(K), 73, 1) = strCertFlag
                        Mid(strArr(K), 74, 7) = Fmt(dblTBM, "###.000")

                        ' The fore range goes into columns 73 to 80 of the line after the matching
                        ' *91* record.
                        Mid(strArr(K + 1), 73, 8) = Fmt(dblForeRange(0), "###0.000")

                        blnFound = True
                    End If
                End If
            Next

            'Write to existing file.
            ATF(RstObsFile, strArr, strFileType, ErrMsg, 0)
            If ErrMsg <> "" Then GoTo ErrHandler

            If blnFound Then MsgBox("hgz88 file changed.")
        End If

        Exit Sub

ErrHandler:
        FileClose()
        MsgBox(Err.Description & vbNewLine & ErrMsg)
        SaveErrorInfo(Err.Description, ErrMsg, Name, "EditTBMResetObs")
    End Sub

    ''' <summary>
    ''' Lets the user pick a text or description file and runs FindProbChar on it. The result is
    ''' written beside the input as the base name plus "-rtp.txt" and then shown with ViewFile.
    ''' </summary>
    Private Sub mnuFindProbChar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFindProbChar.Click

        On Error GoTo ErrorHandler

        Dim strDir As String = ""
        Dim strInFile As String = ""
        Dim strOutFile As String = ""

        strDir = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", "")

        If My.Computer.FileSystem.DirectoryExists(strDir) = True Then
            OFD1.InitialDirectory = strDir
            SFD1.InitialDirectory = strDir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .Filter = "Text Files (*.txt;*.dat;*.rpt)|*.txt;*.dat;*.rpt|Unified Description Files (*.ha;*.lst)|*.ha;*.lst|All Files (*.*)|*.*"
            .Title = "Open Text File"
            .FileName = GetSetting(My.Application.Info.Title, "Settings", "LastDesFullName", "")
            .DefaultExt = "txt"
            .ShowDialog()
        End With

        strInFile = OFD1.FileName

        strOutFile = GetBaseFName(strInFile) & "-rtp.txt"

        modWriteDesc.FindProbChar(strInFile, strOutFile)

        'View, print, or plot generated file
        ViewFile(strOutFile, True, 0, strOutFile, "P", False, False, False)

        Exit Sub

ErrorHandler:
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description, vbOKOnly, "Find Problem Characters")
        SaveErrorInfo(Err.Description, "", Name, "mnuFindProbChar.Click")
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        frmAbout.Show()
    End Sub

    ''' <summary>
    ''' Translates a chosen .hgf file to a .lvl file with the same base name. Errors and warnings go
    ''' to the shared ErrFile, and the new file can then be checked and edited.
    ''' </summary>
    Private Sub mnuHgfToLvl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHgfToLvl.Click
        Dim lngErrors As Short
        Dim lngWarnings As Short

        Dim strErrMsg As String = ""
        Dim strLvlFile As String = ""
        Dim strBaseFName As String = ""
        Dim strDirName As String = ""
        Dim strMsg As String = ""
        Dim strHgfFile As String = ""
        Dim Response As Short
        Dim strFType As String = ""
        Dim strLastDir As String = ""

        On Error GoTo ErrorHandler

        strLastDir = GetSetting(My.Application.Info.Title, "Settings", "LastDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(strLastDir) = True Then
            OFD1.InitialDirectory = strLastDir
            SFD1.InitialDirectory = strLastDir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .FileName = ""
            .Filter = "Text Files (*.lst, *.txt, *.hgf)|*.lst;*.txt;*.hgf"
            .Title = "Open .hgf File"
            .ShowDialog()
        End With

        strHgfFile = OFD1.FileName

        strDirName = Path.GetDirectoryName(strHgfFile) & "\"

        ' The directory is saved under the fixed "Melvolio" key, while it is read above under the
        ' application title.
        SaveSetting("Melvolio", "Settings", "LastDirectory", strDirName)
        SaveSetting(My.Application.Info.Title, "Settings", "RawFileType", ".hgf")

        strBaseFName = GetBaseFName(strHgfFile)

        ' ErrFile is the shared field that receives messages from the translation and from the
        ' check, and ViewFile shows it further down.
        ErrFile = strBaseFName & "_hgf.err"

        strLvlFile = strBaseFName & ".lvl"

        If My.Computer.FileSystem.FileExists(strLvlFile) Then
            strMsg = "LVL FILE EXISTS." & vbLf
            strMsg = strMsg & "DO YOU WANT TO OVERWRITE IT?"
            Response = MsgBox(strMsg, vbDefaultButton2 + vbQuestion + vbYesNo)
            If Response = vbNo Then Exit Sub

            ' The old .lvl file is removed only after the user confirms; answering No keeps it and
            ' stops the translation.
            FileIO.FileSystem.DeleteFile(strLvlFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End If

        strFType = FType(strHgfFile)

        ' Unix text is converted in place before translation. Binary or undetermined files stop
        ' here, before the defaults dialog is shown.
        If strFType = "TEXT - UNIX" Then
            UnixToDOS(strHgfFile, strErrMsg)
        ElseIf strFType = "BINARY" Then
            MsgBox(".hgf file is in binary format." & vbNewLine & "Use READFILE to convert to ASCII first.")
            Exit Sub
        ElseIf strFType = "UNDETERMINED" Then
            MsgBox("File may be corrupted.", vbCritical + vbOKOnly)
            Exit Sub
        End If

        dlglvldefaults.ShowDialog()
        ' An empty Tag after the defaults dialog is taken as a cancel, so no .lvl file is
        ' produced.
        If dlglvldefaults.Tag = "" Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        HgfToLvl(strHgfFile, strLvlFile, ErrFile, strErrMsg)
        Cursor.Current = Cursors.Default

        If strErrMsg <> "" Then
            MsgBox(strErrMsg, vbOKOnly, "Translate .hgf File")
            Exit Sub
        Else
            Response = MsgBox(".lvl file created." & vbNewLine & "Would you like to check it now?", vbYesNo)
            If Response = vbYes Then
                ChkLvlFile(strLvlFile, gblVOrder, gblVClass, lngErrors, lngWarnings, strErrMsg)

                If strErrMsg <> "" Then
                    MsgBox(strErrMsg, vbOKOnly, "Check Lvl File")
                    FileClose()

                    Exit Sub
                ElseIf lngErrors > 0 Or lngWarnings > 0 Then
                    MsgBox(Str(lngErrors) & " Errors found." & vbCrLf & Str(lngWarnings) & " Warnings found.", vbOKOnly, "Check lvl File")
                    ViewFile(ErrFile, True, 1, "Errors and Warnings", "P", False, False, False)
                    Response = MsgBox("Edit the .lvl file?", vbYesNo, "Check .lvl file")
                    If Response = vbYes Then
                        EditLvlFile(strLvlFile)
                    End If
                Else
                    MsgBox("No errors found in .lvl file.", vbOKOnly, "Check .lvl file")
                End If
            End If
        End If

        Exit Sub

ErrorHandler:
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description & strErrMsg, vbOKOnly, "Translate .hgf File")
        SaveErrorInfo(Err.Description, strErrMsg, Name, "mnuHgfToLvl.Click")
    End Sub

    ''' <summary>
    ''' Converts the currently open blue book file to Blue6 input written beside it. It relies on
    ''' BbkObsFile having been set by OpenFile.
    ''' </summary>
    Private Sub mnuHgzToB6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHgzToB6.Click
        Dim strB6NoExtension As String = ""
        Dim strErrMsg As String = ""

        On Error GoTo ErrHandler

        'ASSUME OUTPUT FILES LOCATED IN SAME DIRECTORY AS INPUT FILES
        strB6NoExtension = Replace(BbkObsFile, ".hgz", ".r6in")

        If My.Computer.FileSystem.FileExists(strB6NoExtension) = True Then
            Dim Response As Short
            Response = MsgBox(strB6NoExtension & vbNewLine & "Exists.  Overwrite?", MsgBoxStyle.YesNo)
            If Response = MsgBoxResult.No Then Exit Sub
        End If

        HgzToB6(BbkObsFile, strB6NoExtension, strErrMsg)
        If strErrMsg <> "" Then
            ' A conversion message goes to the shared handler, which shows it after the error
            ' description and logs both.
            GoTo ErrHandler
        Else
            MsgBox("Done!")
        End If
        Exit Sub

ErrHandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & strErrMsg, vbExclamation, "Convert hgz to Blue6")
        SaveErrorInfo(Err.Description, strErrMsg, Name, "mnuHgzToB6.Click")
    End Sub
End Class
