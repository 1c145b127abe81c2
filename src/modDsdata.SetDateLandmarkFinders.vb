Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modDsdata

	'Taken over from modCalcs in v5.3.25
	'=========================================================================================
    Public Sub FindBadSetDate(ByVal strDatFileName As String, ByRef intNumPids As Integer, ByRef arrPids() As String, ByRef ErrMsg As String)
        '=========================================================================================
        'Checks for historical SET dates below the MONUMENTED date for each PID,
        '  i.e., where someone who took the data in a former year put in an
        '  erroneous historical SET.
        '  Modified v5.3.5: 'Revised (elab) category names
        Dim N As Integer
        Dim y As Integer, intHistSet As Integer
        Dim intUnit As Integer         'A file number
        Dim strLine As String          'A general string varaible
        Dim strSearchPid As String
        'arrPids is a variable length array
        ErrMsg = ""
        intHistSet = 0
        strSearchPid = ""    'Initialize as empty string

        If strDatFileName = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If

        intUnit = FreeFile()
        Call FileOpen(intUnit, strDatFileName, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        ' One header line is expected per index record, so the record count serves as the bar
        ' maximum.
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1
        Do While Not EOF(intUnit)
            strLine = LineInput(intUnit)
            If Left(strLine, 1) = "1" Then          '---If/Then for header lines
                ' The bar maximum comes from the index count, so this guard keeps Value within
                ' range when the file has more header lines than index records.
                If frmMain.PB.Value < frmMain.PB.Maximum Then
                    frmMain.PB.Value = frmMain.PB.Value + 1
                End If
                ' Per-mark state is cleared on each header line so a PID or year cannot carry into
                ' the next mark.
                strSearchPid = ""
                intHistSet = 0
            ElseIf Mid(strLine, 10, 11) = "PID        " Then    '---If/Then for PID lines
                strSearchPid = Mid(strLine, 25, 6)
            ElseIf Mid(strLine, 10, 11) = "HISTORY    " Then    '---If/Then for HISTORY lines
                If Mid(strLine, 33, 10) = "MONUMENTED" Then
                    ' The MONUMENTED year becomes the threshold for later HISTORY lines of this
                    ' mark; lines before it compare against 0 and never flag. For example,
                    ' MONUMENTED 1985 followed by a 1972 line flags the PID.
                    intHistSet = Val(Mid(strLine, 24, 4))
                Else                                            '---Put in Else
                    ' Val returns 0 for a blank or non-numeric year, so such a line is flagged
                    ' once a MONUMENTED year is known.
                    y = (Val(Mid(strLine, 24, 4)))
                    If y < intHistSet Then
                        ReDim Preserve arrPids(N)
                        arrPids(N) = strSearchPid        'At first, N = 0
                        N = N + 1
                        ' Resetting the threshold stops further lines of the same mark from adding
                        ' the PID again.
                        intHistSet = 0
                    End If
                End If
            End If
        Loop
        ' FileClose with no arguments closes every file opened with FileOpen, not just this unit.
        Call FileClose()
        frmMain.PB.Visible = False
        'Remove duplicates and blanks from the list of marks to be replaced
        Dim blnRemoved As Boolean
        blnRemoved = modCalcs.RemDupsAndBlanksInArray(arrPids, True, False)
        'Only redim below if blank and actual are left
        If UBound(arrPids) > 0 Then intNumPids = UBound(arrPids)
        frmMain.PB.Visible = False

    End Sub

    'Taken over from modCalcs in v5.3.25
    '=======================================================================================
    Public Sub FindLandMarkNR(ByVal strDatFileName As String, ByVal strNoMkPidFName As String, ByRef intNumPids As Integer, ByRef ErrMsg As String)
        '=======================================================================================
        'Finds points with designations that resemble SET landmarks (Tank, Tower, Mast, etc.),
        '   that have an NR (MARK NOT FOUND) history attached.
        '   Writes Pids to arrPids().
        Dim arrPids(0) As String     'Variable length array of pids
        Dim blnHasTheWord As Boolean 'Designation includes Tank, Mast, etc. (also set by a marker type)
        Dim blnHasNR As Boolean      'Has NR observation (but it's not enough to say point isn't monumented)
        Dim intUnit As Integer
        Dim strPid As String = ""         'Holds a pid
        Dim strDataLine As String = ""    'A record read from the SDR file
        Dim strDesignation As String = "" 'Part of a units record
        Dim intPtr As Integer
        Dim blnRemoved As Boolean    'True if actual values have been removed from array of marks to replace
        ErrMsg = ""
        If strDatFileName = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If

        intUnit = FreeFile()
        Call FileOpen(intUnit, strDatFileName, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        'Start the progress bar and figure its maximum
        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1
        Do While Not EOF(intUnit)
            strDataLine = LineInput(intUnit)
            ' Header lines begin with "1" or "*"; each one starts a new mark and advances the bar.
            If Left(strDataLine, 1) = "1" Or Left(strDataLine, 1) = "*" Then
                blnHasTheWord = False
                blnHasNR = False
                If frmMain.PB.Value < frmMain.PB.Maximum Then frmMain.PB.Value = frmMain.PB.Value + 1
            ElseIf Mid(strDataLine, 8, 15) = "  DESIGNATION  " Then
                strDesignation = Trim(Mid(strDataLine, 25, 30))
                If InStr(strDesignation, "TANK") > 0 Then blnHasTheWord = True
                If InStr(strDesignation, " TK") > 0 Then blnHasTheWord = True
                If InStr(strDesignation, "MAST") > 0 Then blnHasTheWord = True
                If InStr(strDesignation, "TOWER") > 0 Then blnHasTheWord = True
                If InStr(strDesignation, "LOT") > 0 Then blnHasTheWord = True
            ElseIf Mid(strDataLine, 8, 7) = "  PID  " Then
                strPid = Mid(strDataLine, 25, 6)
            ElseIf Mid(strDataLine, 8, 7) = "_MARKER" Then        '---Takes precedence 
                If Val(Mid(strDataLine, 17, 2)) > 0 Then blnHasTheWord = True
            ElseIf Mid(strDataLine, 8, 8) = "_SETTING" Then
                ' Setting code 71 clears the flag only if this line follows the designation and
                ' marker lines; a later marker line sets it again.
                If Val(Mid(strDataLine, 18, 2)) = 71 Then   'Setting code for 1ST ORDER ALL
                    blnHasTheWord = False      'Lets the person decide to get rid of the NR if appropriate.
                End If
            ElseIf Mid(strDataLine, 10, 7) = "HISTORY" Then
                If Mid(strDataLine, 33, 14) = "MARK NOT FOUND" Then blnHasNR = True
            ElseIf Mid(strDataLine, 8, 1) = "'" Then     'Conclusion of a points units

                If blnHasTheWord And blnHasNR Then
                    ReDim Preserve arrPids(intPtr)
                    arrPids(intPtr) = strPid
                    intPtr = intPtr + 1
                    blnHasTheWord = False
                    blnHasNR = False
                End If
            End If
        Loop
        Call FileClose()
        frmMain.PB.Visible = False
        'Remove duplicates and blanks from the list of marks to be replaced
        blnRemoved = modCalcs.RemDupsAndBlanksInArray(arrPids, True, False)
        'Only redim below if blank and actual are left
        If UBound(arrPids) > 0 Then intNumPids = UBound(arrPids)
        ' The file is written even when no PIDs were found, and any write error comes back through
        ' ErrMsg.
        Call modFU.ATF(strNoMkPidFName, arrPids, "UNIX", ErrMsg, 100)

    End Sub

    '=======================================================================================
    Public Sub FindLandMarkNR2(ByVal strDatFileName As String, ByVal strNoMkPidFName As String, ByRef intNumPids As Integer, ByRef ErrMsg As String)
        '=======================================================================================
        Dim arrPids(0) As String     'Variable length array of pids
        Dim blnRemoved As Boolean    'True if actual values have been removed from array of marks to replace
        Dim y As Integer

        If strDatFileName = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If
        Call LoadNdxFile(NdxFile)
        ' The next-to-last index record holds a file length in columns 135-143; if it differs from
        ' the current length of frmMain.DatFile, the index is rebuilt before use.
        If Val(Mid(arrDsDataIndex(UBound(arrDsDataIndex) - 1), 135, 9)) <> FileLen(frmMain.DatFile) Then
            Call CreateMarkIndex(frmMain.DatFile, NdxFile, ErrMsg)
            ' A failed rebuild stops the search so a stale index is not scanned.
            If ErrMsg <> "" Then Exit Sub
        End If

        'Find index records flagged "L" (column 110) and "N" (column 126)
        Dim x As Integer
        For x = LBound(arrDsDataIndex) To UBound(arrDsDataIndex)
            If Mid(arrDsDataIndex(x), 110, 1) = "L" And Mid(arrDsDataIndex(x), 126, 1) = "N" Then
                ReDim Preserve arrPids(y)
                ' The first 6 characters of an index record are the PID.
                arrPids(y) = VB.Left(arrDsDataIndex(x), 6)
                y = y + 1
                ' This adds to the caller's value rather than starting from zero, and it counts
                ' before duplicates are removed.
                intNumPids = intNumPids + 1
            End If
        Next x

        ' The output file is written only when at least one record matched.
        If intNumPids > 0 Then
            blnRemoved = modCalcs.RemDupsAndBlanksInArray(arrPids, True, False)
            Call modFU.ATF(strNoMkPidFName, arrPids, "UNIX", ErrMsg, 100)
        End If

    End Sub
    '========================================================================================================
    Public Sub FindNoMkType(ByVal strDatFileName As String, ByVal strNoMkPidFName As String, ByRef intNumPids As Integer, ByRef ErrMsg As String)
        '========================================================================================================
        Dim arrPids(0) As String     'Variable length array of pids
        Dim blnRemoved As Boolean    'True if actual values have been removed from array of marks to replace
        Dim blnIsMonument As Boolean   'True if monumented
        Dim intUnit As Integer
        Dim strDataLine As String = ""    'A record read from the SDR file
        Dim y As Integer
        ErrMsg = ""
        Dim sReadPid As String = ""

        If strDatFileName = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If

        intUnit = FreeFile()
        Call FileOpen(intUnit, strDatFileName, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
        'Start the progress bar and figure its maximum
        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1
        Do While Not EOF(intUnit)
            strDataLine = LineInput(intUnit)
            If Left(strDataLine, 1) = "1" Or Left(strDataLine, 1) = "*" Then
                blnIsMonument = False
                If frmMain.PB.Value < frmMain.PB.Maximum Then
                    frmMain.PB.Value = frmMain.PB.Value + 1
                End If
            ElseIf Mid(strDataLine, 8, 7) = "  PID  " Then
                sReadPid = Mid(strDataLine, 25, 6)
            ElseIf Mid(strDataLine, 8, 7) = "_MARKER" Then
                ' Any marker line, whatever its code, counts the mark as monumented.
                blnIsMonument = True
            ElseIf Mid(strDataLine, 8, 1) = "'" Then
                If blnIsMonument = False Then
                    ReDim Preserve arrPids(y)
                    arrPids(y) = sReadPid
                    y = y + 1
                    ' Setting the flag back stops a second apostrophe line in the same mark from
                    ' adding the PID twice.
                    blnIsMonument = True
                End If
            End If
        Loop
        Call FileClose()
        frmMain.PB.Visible = False
        'Remove duplicates and blanks from the list of marks to be replaced
        blnRemoved = modCalcs.RemDupsAndBlanksInArray(arrPids, True, False)
        'Only redim below if blank and actual are left
        If UBound(arrPids) > 0 Then intNumPids = UBound(arrPids)
        Call modFU.ATF(strNoMkPidFName, arrPids, "UNIX", ErrMsg, 100)

    End Sub
    '
    '================================================================================================
    Public Sub FindZeroSetClass(ByVal strDatFilename As String, ByVal strZeroPidFName As String, ByRef intNumPids As Integer, ByRef ErrMsg As String)
        '================================================================================================
        Dim arrPids(0) As String     'Variable length array of pids
        Dim blnRemoved As Boolean    'True if actual values have been removed from array of marks to replace
        Dim intUnit As Integer       'A file number
        Dim strErrMsg As String = ""
        Dim strPid As String = ""    'Holds a pid 
        Dim strReadLn As String = ""       'A general string variable
        Dim strCheckMe As String = ""
        Dim intMarker As Integer
        Dim y As Integer
        ErrMsg = ""

        If strDatFilename = "" Then
            ErrMsg = "No .dat file open!"
            Exit Sub
        End If

        intUnit = FreeFile()
        Call FileOpen(intUnit, strDatFilename, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
        'Start the progress bar and figure its maximum
        frmMain.PB.Visible = True
        frmMain.PB.Value = 0
        frmMain.PB.Maximum = UBound(arrDsDataIndex) + 1
        Do While Not EOF(intUnit)
            strReadLn = LineInput(intUnit)
            If Left(strReadLn, 1) = "1" Or Left(strReadLn, 1) = "*" Then
                strCheckMe = strReadLn
                intMarker = 0
                If frmMain.PB.Value < frmMain.PB.Maximum Then
                    frmMain.PB.Value = frmMain.PB.Value + 1
                End If
            ElseIf Mid(strReadLn, 8, 7) = "  PID  " Then
                strPid = Mid(strReadLn, 25, 6)
            ElseIf Mid(strReadLn, 8, 7) = "_MARKER" Then
                intMarker = Val(Mid(strReadLn, 17, 2))
            ElseIf Mid(strReadLn, 8, 11) = "_SETTING: 0" Then
                ' Only marks whose marker code was read earlier in the same mark and is above 0
                ' are added; a marker line after the setting line is not seen.
                If intMarker > 0 Then
                    ReDim Preserve arrPids(y)
                    arrPids(y) = strPid
                    y = y + 1
                End If
            End If
        Loop
        Call FileClose()
        frmMain.PB.Visible = False
        'Remove duplicates and blanks from the list of marks to be replaced
        blnRemoved = modCalcs.RemDupsAndBlanksInArray(arrPids, True, False)
        ' Here the count is UBound + 1, so a single remaining entry counts as 1.
        intNumPids = UBound(arrPids) + 1
        Call modFU.ATF(strZeroPidFName, arrPids, "DOS", ErrMsg, 100)
    End Sub

End Module
