' Holds the application's shared globals and the file and text helpers the rest of the program
' calls. Main runs at startup: it sets the browser emulation mode, stops a second instance, builds
' the per-user data folder and log paths, and shows the splash screen. FTA reads a text file into
' a string array and detects its line endings. ATF writes such an array back, either as one file
' or as numbered parts that DeleteFileSeries can remove, and other routines convert between CR, LF
' and CRLF endings, parse paths, list files, fill combo boxes through FTA and open an editor
' window. Most routines report problems through a ByRef ErrMsg that is empty on success, and
' SaveErrorInfo records the details of the most recent error in the user settings.
Option Explicit On
Imports System.IO
Imports Microsoft.Win32

Module modFU
    ''' <summary>
    ''' Per-user data folder, always ending in a backslash, set by Main. DOSToUnix and UnixToDOS put
    ''' their Temp.$$$ file here, so Main must run before them.
    ''' </summary>
    Public gblAppDataFolder As String
    Public gblOutputFolder As String
    ''' <summary>
    ''' Number of screens attached when Main ran; it is not refreshed later.
    ''' </summary>
    Public gblMonitors As Short
    Public blnWorkOffline As Boolean
    Public blnCapsLockSet As Boolean
    Public gCErrMessage As String = ""   ' extra error text from LoadComboCat, shown by frmDataSet
    ''' <summary>
    ''' Log file paths filled by Main at indexes 1 to 16; index 0 is left unset.
    ''' </summary>
    Public gblArrLogFName(16) As String
    Public NM As NativeMethods = New NativeMethods

    Public Function GetBaseFName(ByVal strFileName As String) As String
        Dim I As Short = InStrRev(strFileName, ".")
        Dim P As Short = InStrRev(strFileName, "\")
        If P < I Then
            GetBaseFName = Left(strFileName, I - 1)
        Else
            GetBaseFName = strFileName
        End If
    End Function

    ''' <summary>
    ''' Writes a per-user FEATURE_BROWSER_EMULATION value for this executable and for its
    ''' .vshost.exe name, chosen from the installed Internet Explorer major version. Every failure,
    ''' including a missing Internet Explorer key or an unsupported version, is swallowed by the empty Catch and
    ''' leaves the registry untouched.
    ''' </summary>
    Public Sub EnsureBrowserEmulationEnabled()
        Dim strAppName As String = My.Application.Info.AssemblyName
        Dim strCurrent As String = ""
        Dim objVersion As Object
        Dim strKey As String = "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION"
        Dim strRoot As String = "HKEY_CURRENT_USER\"
        Dim strMajor As String = ""
        Try
            ' The svcUpdateVersion value is tried first, and Version is the fallback when it is
            ' absent.
            objVersion = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Internet Explorer").GetValue("svcUpdateVersion")
            If objVersion Is Nothing Then objVersion = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Internet Explorer").GetValue("Version")
            Dim intEmulation As Integer
            If objVersion IsNot Nothing Then
                ' The major version is the text before the first dot, so "11.0.9600" gives "11". A
                ' value with no dot makes IndexOf return -1, Substring then throws, and the Catch
                ' ends the routine.
                strMajor = objVersion.ToString().Substring(0, objVersion.ToString().IndexOf("."c))
                Select Case strMajor
                    Case "7"
                        intEmulation = 7000
                    Case "8"
                        intEmulation = 8888
                    Case "9"
                        intEmulation = 9999
                    Case "10"
                        intEmulation = 10001
                    Case Else
                        ' Any major version of 11 or above maps to 11001, while a non-numeric
                        ' major makes CInt throw into the empty Catch.
                        If Not (CInt(strMajor) < 11) Then
                            intEmulation = 11001
                        Else
                            Throw New Exception("IE Version no supported")
                        End If
                End Select
            Else
                Throw New Exception("Registry error")
            End If
            ' The stored value is read first so that the registry is written only when the entry
            ' is missing or holds a different number, and a repeat launch changes nothing.
            strCurrent = CStr(Registry.GetValue(strRoot & strKey, strAppName & ".exe", Nothing))
            If strCurrent Is Nothing OrElse Not (CInt(strCurrent) = intEmulation) Then
                Registry.SetValue(strRoot & strKey, strAppName & ".exe", intEmulation)
                ' The .vshost.exe entry is written together with the .exe entry, so both names get
                ' the same emulation value.
                Registry.SetValue(strRoot & strKey, strAppName & ".vshost.exe", intEmulation)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Startup routine; the browser emulation setup runs before the error mode below is set,
    ''' because that setup catches its own errors.
    ''' </summary>
    Public Sub Main()
        EnsureBrowserEmulationEnabled()
        ' From here on any runtime error moves on to the next statement, so a failed step such as
        ' creating the folder does not stop startup.
        On Error Resume Next

        ' Counts the processes that share this process's name; a count above one means another
        ' copy is already running.
        If Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
            MessageBox.Show("Already running! - Exiting")
            Application.Exit()
        End If
        gblMonitors = Screen.AllScreens.Length

        gblAppDataFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        If InStr(gblAppDataFolder, "Roaming") > 0 Then
            gblAppDataFolder = Left(gblAppDataFolder, InStr(gblAppDataFolder, "Roaming")) & "oaming\" & My.Application.Info.ProductName & "\"
        ElseIf InStr(gblAppDataFolder, "Local") > 0 Then
            gblAppDataFolder = Left(gblAppDataFolder, InStr(gblAppDataFolder, "Local")) & "ocal\" & My.Application.Info.ProductName & "\"
        ElseIf InStr(gblAppDataFolder, "LocalLow") > 0 Then
            gblAppDataFolder = Left(gblAppDataFolder, InStr(gblAppDataFolder, "LocalLow")) & "ocalLow\" & My.Application.Info.ProductName & "\"
        Else
            ' When no known segment is found, the executable's own folder is used as the data
            ' folder.
            gblAppDataFolder = My.Application.Info.DirectoryPath & "\"
        End If
        If Not Directory.Exists(gblAppDataFolder) Then MkDir(gblAppDataFolder)
        ' Each log has a fixed index that other code uses to pick its file, so the order of these
        ' lines must not change.
        gblArrLogFName(1) = gblAppDataFolder & "CountyCorr.log"
        gblArrLogFName(2) = gblAppDataFolder & "FTP.log"
        gblArrLogFName(3) = gblAppDataFolder & "GPXSubmit.log"
        gblArrLogFName(4) = gblAppDataFolder & "HHSubmit.log"
        gblArrLogFName(5) = gblAppDataFolder & "PhotoSubmit.log"
        gblArrLogFName(6) = gblAppDataFolder & "PhotoTrSubmit.log"
        gblArrLogFName(7) = gblAppDataFolder & "RecoverySubmit.log"
        gblArrLogFName(8) = gblAppDataFolder & "MkTypeCorrection.log"
        gblArrLogFName(9) = gblAppDataFolder & "LogoCorrection.log"
        gblArrLogFName(10) = gblAppDataFolder & "StampingCorrection.log"
        gblArrLogFName(11) = gblAppDataFolder & "SettingClass.log"
        gblArrLogFName(12) = gblAppDataFolder & "Designation.log"
        gblArrLogFName(13) = gblAppDataFolder & "TextProblem.log"
        gblArrLogFName(14) = gblAppDataFolder & "FPR.log"
        gblArrLogFName(15) = gblAppDataFolder & "UndergroundMkType.log"
        gblArrLogFName(16) = gblAppDataFolder & "UndergroundSet.log"
        If My.Application.Info.Title = "DSWorld" Then frmNGSSplash.Image1.Visible = False
        frmNGSSplash.lblProductName.Text = My.Application.Info.Title
        ' The major version has no padding and the minor version always has two digits, so Major 3
        ' and Minor 5 give "Version 3.05." followed by gblRevision.
        frmNGSSplash.lblVersion.Text = "Version " & My.Application.Info.Version.Major.ToString("#0") & "." & My.Application.Info.Version.Minor.ToString("00") & "." & gblRevision
        frmNGSSplash.Show()
        frmNGSSplash.Refresh()
        ' DoEvents lets the splash paint before the busy loop, which processes no messages and
        ' holds the splash for about four seconds.
        Application.DoEvents()
        Dim StopTime As DateTime = DateTime.Now.AddSeconds(4)
        Do While StopTime > DateTime.Now
        Loop
        ' The splash is hidden and disposed before Main returns, so it cannot be shown again.
        frmNGSSplash.Hide()
        frmNGSSplash.Dispose()
    End Sub

    ''' <summary>
    ''' Reads strFileName into arrFile, one element per line, and reports the detected ending in
    ''' strFileType as "DOS", "MAC" or "UNIX". When blnAddToArray is set, the file's lines are
    ''' appended after the array's current content. ErrMsg is cleared on success, holds a "file
    ''' empty!" or "file not found!" message otherwise, and runtime errors 53, 70 and 75 get their
    ''' own wording.
    ''' </summary>
    Public Sub FTA(ByRef strFileName As String, ByRef arrFile() As String, ByRef strFileType As String, ByRef ErrMsg As String, Optional ByVal blnAddToArray As Boolean = False)
        Dim strFiCon As String = ""
        Dim strJoinedText As String = ""
        On Error GoTo ErrorHandler

        ' Skips over the error handler block placed above the main code; the other routines in
        ' this module follow the same pattern.
        GoTo L0
ErrorHandler:
        ' FileClose with no argument closes every file number opened through the VB file
        ' functions, not only one opened here.
        FileClose()
        Select Case Err.Number
            Case 53
                ErrMsg = "File " & strFileName & " not found!"
            Case 70
                ErrMsg = "Permission to open " & strFileName & " denied."
            Case 75
                ErrMsg = "Unable to read from " & strFileName
            Case Else
                ErrMsg = Err.Description
        End Select

        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "FTA")
        Exit Sub

L0:
        ErrMsg = ""
        If File.Exists(strFileName) Then
            ' A zero-length file is reported as empty, and arrFile and strFileType keep their
            ' incoming values.
            If FileLen(strFileName) > 0 Then
                strFiCon = My.Computer.FileSystem.ReadAllText(strFileName)

                ' CR together with LF means DOS, CR alone means MAC, LF alone means UNIX, and
                ' content with neither is treated as a single line.
                If InStr(1, strFiCon, vbCr) > 0 Then
                    If InStr(1, strFiCon, vbLf) > 0 Then
                        strFileType = "DOS"
                        ' The CRs are removed so that the text can be split on LF alone.
                        ' "a\r\nb\r\n" becomes "a\nb\n", its trailing LF is dropped, and the split
                        ' gives {"a","b"}.
                        strFiCon = Replace(strFiCon, vbCr, "")
                        If blnAddToArray Then
                            ' The existing lines are joined and placed in front of the new
                            ' content. A join that comes out empty, as from the {""} that callers
                            ' start with, adds nothing.
                            strJoinedText = Join(arrFile, vbLf)
                            If strJoinedText <> "" Then strFiCon = strJoinedText & vbLf & strFiCon
                        End If
                        ' Only one trailing terminator is removed, so a file that ends in two
                        ' terminators yields a final empty element.
                        If Right(strFiCon, 1) = vbLf Then
                            strFiCon = Left(strFiCon, Len(strFiCon) - 1)
                        End If
                        arrFile = Split(strFiCon, vbLf)
                    Else
                        strFileType = "MAC"
                        If blnAddToArray Then
                            strJoinedText = Join(arrFile, vbCr)
                            If strJoinedText <> "" Then strFiCon = strJoinedText & vbCr & strFiCon
                        End If
                        If Right(strFiCon, 1) = vbCr Then
                            strFiCon = Left(strFiCon, Len(strFiCon) - 1)
                        End If
                        arrFile = Split(strFiCon, vbCr)
                    End If
                ElseIf InStr(1, strFiCon, vbLf) > 0 Then
                    strFileType = "UNIX"
                    If blnAddToArray Then
                        strJoinedText = Join(arrFile, vbLf)
                        If strJoinedText <> "" Then strFiCon = strJoinedText & vbLf & strFiCon
                    End If
                    If Right(strFiCon, 1) = vbLf Then
                        strFiCon = Left(strFiCon, Len(strFiCon) - 1)
                    End If
                    arrFile = Split(strFiCon, vbLf)
                Else
                    ' Content with no terminator is added as one extra element in append mode, and
                    ' strFileType then keeps the caller's value.
                    If blnAddToArray Then
                        ReDim Preserve arrFile(UBound(arrFile) + 1)
                        arrFile(UBound(arrFile)) = strFiCon
                    Else
                        strFileType = "DOS"
                        ' Outside append mode the array is replaced by a single element, and the
                        ' type is reported as DOS.
                        ReDim arrFile(0)
                        arrFile(0) = strFiCon
                    End If
                End If
            Else
                ErrMsg = strFileName & " file empty!"
            End If
        Else
            ErrMsg = strFileName & " file not found!"
        End If
    End Sub

    ''' <summary>
    ''' Loads the whole file into strFiCon. ErrMsg is empty on success and holds a not-found message
    ''' when the file is missing.
    ''' </summary>
    Public Sub FTS(ByRef strFileName As String, ByRef strFiCon As String, ByRef ErrMsg As String)
        Dim strTemp As String = ""

        On Error GoTo ErrorHandler

        If File.Exists(strFileName) Then
            strFiCon = My.Computer.FileSystem.ReadAllText(strFileName)
            strTemp = Replace(strTemp, vbCr, "")
            strTemp = Replace(strTemp, vbLf, " ")
            strTemp = Replace(strTemp, vbNullChar, "")
            ErrMsg = ""
        Else
            ErrMsg = strFileName & " file not found!"
            Exit Sub
        End If

        ' Jumps past the error handler to the end of the routine.
        GoTo L0
ErrorHandler:
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "FTS")
        Exit Sub

L0:
    End Sub

    ''' <summary>
    ''' Writes strFiCon to strFileName, creating the file or replacing its content. Print adds no
    ''' line terminator, so the file holds exactly the given text.
    ''' </summary>
    Public Sub STF(ByRef strFileName As String, ByRef strFiCon As String, ByRef ErrMsg As String)
        Dim intFileNumber As Short

        On Error GoTo ErrorHandler

        GoTo L0
ErrorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "STF")
        Exit Sub

L0:
        ErrMsg = ""
        ' An empty name is reported without touching the disk.
        If strFileName = "" Then
            ErrMsg = "Filename not specified!"
            Exit Sub
        Else
            intFileNumber = FreeFile()
            FileOpen(intFileNumber, strFileName, OpenMode.Output)
            Print(intFileNumber, strFiCon)
            FileClose(intFileNumber)
        End If
    End Sub

    Public Sub ATF(ByVal strFileName As String, ByRef arrFile() As String, ByVal strFileType As String, ByRef ErrMsg As String, Optional ByVal intMaxLines As Integer = 0)
        Dim intFileNumber As Short
        Dim intI As Integer
        Dim strEoL As String = ""
        Dim strFullFile As String = ""
        Dim strFilePath As String
        Dim strExt As String
        Dim strOrigName As String
        Dim intFix As Integer = InStrRev(strFileName, ".")
        Dim intCounter As Integer = 1

        On Error GoTo ErrorHandler

        GoTo L0
ErrorHandler:
        FileClose()
        Select Case Err.Number
            Case 53
                ErrMsg = "File " & strFileName & " not found!"
            Case 70
                ErrMsg = "Permission to open " & strFileName & " denied."
            Case 75
                ErrMsg = "Unable to write to " & strFileName
            Case Else
                ErrMsg = Err.Description
        End Select
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "ATF")
        Exit Sub

L0:
        ' A Nothing array or one whose first element is empty writes nothing and leaves ErrMsg
        ' unchanged.
        If arrFile Is Nothing Then
            Exit Sub
        ElseIf arrFile(0) = "" Then
            Exit Sub
        End If

        ErrMsg = ""
        intFileNumber = FreeFile()

        ' A limit of 0 means no limit. Otherwise a single file is written when the line count,
        ' UBound + 1, is at most intMaxLines.
        If intMaxLines = 0 Or UBound(arrFile) < intMaxLines Then
            Select Case UCase(strFileType)
                Case "UNIX"
                    strFullFile = Join(arrFile, vbLf)
                    ' Exactly one terminator is added when the joined text does not already end
                    ' with one.
                    If Right(strFullFile, 1) <> vbLf Then
                        strFullFile = strFullFile & vbLf
                    End If
                Case "MAC"
                    strFullFile = Join(arrFile, vbCr)
                    If Right(strFullFile, 1) <> vbCr Then
                        strFullFile = strFullFile & vbCr
                    End If
                ' "DOS", "WINDOWS", "PC" and the empty string all select CRLF; UCase makes the
                ' comparison ignore case.
                Case "DOS", "WINDOWS", "PC", ""
                    strFullFile = Join(arrFile, vbCrLf)
                    If Right(strFullFile, 2) <> vbCrLf Then
                        strFullFile = strFullFile & vbCrLf
                    End If
                ' An unknown type is reported and no file is written in single-file mode.
                Case Else
                    ErrMsg = "Invalid file type!"
                    Exit Sub
            End Select
            FileOpen(intFileNumber, strFileName, OpenMode.Output)
            Print(intFileNumber, strFullFile)
            FileClose(intFileNumber)
        Else
            Select Case UCase(strFileType)
                Case "UNIX"
                    strEoL = vbLf
                Case "MAC"
                    strEoL = vbCr
                Case "DOS", "WINDOWS", "PC", ""
                    strEoL = vbCrLf
            End Select
            ' A name without a dot gets the counter and ".txt" at its end, so "out" becomes
            ' "out1.txt". intFix is set to Len + 1 so that Left keeps the whole name.
            If intFix = 0 Then
                intFix = Len(strFileName) + 1
                strExt = ".txt"
            Else
                strExt = Mid(strFileName, intFix)
            End If
            strFilePath = Left(strFileName, intFix - 1)
            FileOpen(intFileNumber, strFilePath & intCounter.ToString & strExt, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
            For intI = LBound(arrFile) To UBound(arrFile)
                ' A new part starts at every index that is a multiple of the limit, apart from 0,
                ' which is already in the first file.
                If intI > 0 And intI Mod intMaxLines = 0 Then
                    FileClose(intFileNumber)
                    intCounter = intCounter + 1
                    FileOpen(intFileNumber, strFilePath & intCounter.ToString & strExt, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                End If
                ' Every line, the last included, is followed by the terminator.
                Print(intFileNumber, arrFile(intI) & strEoL)
            Next
            FileClose(intFileNumber)
        End If
    End Sub

    ''' <summary>
    ''' Deletes a base file and the numbered parts ATF makes from it, checking counters 1 to 200, so
    ''' "out.csv" removes out.csv and out1.csv through out200.csv. A name without an extension
    ''' returns at once and deletes nothing.
    ''' </summary>
    Public Sub DeleteFileSeries(ByVal strFileName As String)
        Dim intFileCount As Integer
        Dim strFPath As String = ""
        Dim intFix As Integer = InStrRev(strFileName, ".")
        Dim strExt As String = ""
        Dim strFName As String = ""

        If intFix = 0 Then Exit Sub
        strExt = Mid(strFileName, intFix)
        strFPath = Left(strFileName, intFix - 1)
        If File.Exists(strFileName) Then
            File.Delete(strFileName)
        End If
        For intFileCount = 1 To 200
            strFName = strFPath & intFileCount.ToString & strExt
            If File.Exists(strFName) Then
                Kill(strFName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Renames every file in strDirName whose name ends in strOldExt by putting strNewExt in place
    ''' of that text. Under On Error Resume Next, a move that fails is skipped and the loop goes on.
    ''' </summary>
    Public Sub FileChangeExt(strDirName As String, strOldExt As String, strNewExt As String)
        Dim strArr() As String
        Dim strOldFName As String = ""
        Dim strNewFName As String = ""
        On Error Resume Next
        strArr = Directory.GetFiles(strDirName, "*" & strOldExt)
        For Each strOldFName In strArr
            strNewFName = strOldFName.Replace(strOldExt, strNewExt)
            File.Move(strOldFName, strNewFName)
        Next
    End Sub

    ''' <summary>
    ''' Concatenates the text files in arrFileNames into strCombFileName, writing each kept line
    ''' with a CRLF. Missing files and the output file itself are skipped. Empty lines and lines
    ''' containing "@" are dropped, except in files whose names end in "-tx.txt" or
    ''' "Registration.txt", where every line is kept.
    ''' </summary>
    Public Sub CombineTextFiles(ByRef arrFileNames() As String, ByRef strCombFileName As String, ByRef ErrMsg As String)
        Dim intI As Short
        Dim intJ As Short
        Dim intCombFile As Short
        Dim strFileType As String = ""
        Dim strLine As String = ""
        Dim strText() As String = {""}

        On Error GoTo ErrorHandler

        GoTo L0
ErrorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "CombineTextFiles")
        Exit Sub

L0:
        frmMain.sbStatusBar.Items(0).Text = "Combining files"
        intCombFile = FreeFile()
        frmMain.PB.Visible = True
        ' The progress maximum comes from the count of frmMain.OFD1.FileNames, and each combined
        ' file advances it by one.
        frmMain.PB.Maximum = UBound(frmMain.OFD1.FileNames) + 1
        frmMain.PB.Value = 0
        ' Output mode truncates any existing combined file before the first source is copied in.
        FileOpen(intCombFile, strCombFileName, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)

        For intI = LBound(arrFileNames) To UBound(arrFileNames)
            If IO.File.Exists(arrFileNames(intI)) And arrFileNames(intI) <> strCombFileName Then
                ' The array is reset before each read. FTA leaves it unchanged for an empty file,
                ' and the single "" element that remains is then dropped as an empty line.
                strText = {""}
                ' An error reported by FTA stays in ErrMsg but does not stop the remaining files
                ' from being combined.
                FTA(arrFileNames(intI), strText, strFileType, ErrMsg, False)

                For intJ = LBound(strText) To UBound(strText)
                    If strText(intJ) <> "" And InStr(strText(intJ), "@") = 0 Then
                        PrintLine(intCombFile, strText(intJ))
                    Else

                        'Don't combine header lines
                        If Right(arrFileNames(intI), 7) = "-tx.txt" Then
                            PrintLine(intCombFile, strText(intJ))
                        ElseIf Right(arrFileNames(intI), 16) = "Registration.txt" Then
                            PrintLine(intCombFile, strText(intJ))
                        End If
                    End If
                Next

                frmMain.PB.Value += 1
            End If
        Next
        FileClose(intCombFile)
        frmMain.PB.Visible = False
    End Sub

    ''' <summary>
    ''' Converts a CR-only file to CRLF endings in place. Files that already contain an LF, or that
    ''' have no CR at all, are left untouched.
    ''' </summary>
    Public Sub MacToDOS(ByRef strFileName As String, ByRef ErrMsg As String)
        Dim intFileLength As Integer
        Dim intFNum As Short
        Dim strFiCon As String = ""

        ErrMsg = ""
        On Error GoTo ErrorHandler
        GoTo L0
ErrorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "MacToDOS")
        Exit Sub

L0:
        intFileLength = FileLen(strFileName)
        intFNum = FreeFile()
        FileOpen(intFNum, strFileName, OpenMode.Binary)
        ' The buffer is sized to the file length so that FileGet in Binary mode reads the whole
        ' file in one call.
        strFiCon = Space(intFileLength)
        FileGet(intFNum, strFiCon)
        FileClose(intFNum)

        If (InStr(1, strFiCon, vbLf) = 0) And (InStr(1, strFiCon, vbCr) > 0) Then
            If Left(strFiCon, 1) = "D" And Mid(strFiCon, 5, 1) = "." And Mid(strFiCon, 8, 1) = "." Then
                'Don't change date garbage!
            Else
                strFiCon = Replace(strFiCon, vbCr, vbCrLf)
                ' After the line endings change, character code 161 is replaced with 248 before
                ' the file is rewritten.
                strFiCon = Replace(strFiCon, Chr(161), Chr(248))
                FileOpen(intFNum, strFileName, OpenMode.Output)
                ' Print adds no terminator of its own, so the file grows only by the inserted LFs.
                Print(intFNum, strFiCon)
                FileClose(intFNum)
            End If
        End If
    End Sub

    'Delete carriage returns from file (convert to UNIX file type)
    Public Sub DTU(ByRef strFileName As String, ByRef ErrMsg As String)
        Dim intFileLength As Integer
        Dim intFNum As Short
        Dim strFiCon As String = ""

        On Error GoTo ErrorHandler
        ErrMsg = ""

        GoTo L0
ErrorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "DTU")
        Exit Sub

L0:
        ' The file is read raw in Binary mode so that every CR survives the read and can be
        ' removed.
        intFileLength = FileLen(strFileName)
        intFNum = FreeFile()
        FileOpen(intFNum, strFileName, OpenMode.Binary)
        strFiCon = Space(intFileLength)
        FileGet(intFNum, strFiCon)
        FileClose(intFNum)
        ' Every CR is removed, including one that stands alone, so CR-only content ends up on a
        ' single line.
        strFiCon = Replace(strFiCon, vbCr, "")
        FileOpen(intFNum, strFileName, OpenMode.Output)
        Print(intFNum, strFiCon)
        FileClose(intFNum)
    End Sub

    ''' <summary>
    ''' Removes the CR characters from a file in place. Files ending in "dsc" are copied one
    ''' character at a time through a temporary file, and others are converted in memory.
    ''' </summary>
    Public Sub DOSToUnix(ByRef strFileName As String, ByRef ErrMsg As String)
        Dim s As String = ""
        Dim intFNum1 As Short
        Dim intFNum2 As Short
        Dim strFiCon As String = ""
        Dim strTempName As String = ""
        Dim sngTimer As Single
        Dim passes As Integer
        Dim changes As Integer
        ErrMsg = ""

        On Error GoTo ErrorHandler
        Dim FName As String = "c:\test.xml"

        ' An existing file whose attribute value is ReadOnly is reported and left unconverted.
        If My.Computer.FileSystem.FileExists(strFileName) Then
            Dim FileAtt As IO.FileAttributes
            FileAtt = System.IO.File.GetAttributes(strFileName)
            If FileAtt = FileAttributes.ReadOnly Then
                ErrMsg = strFileName & " is read-only!"
                Exit Sub
            End If
        End If
        ' The temporary file is placed in gblAppDataFolder, and any copy left from an earlier run
        ' is deleted first.
        strTempName = gblAppDataFolder & "Temp.$$$"
        If File.Exists(strTempName) Then Kill(strTempName)
        intFNum1 = FreeFile()

        ' The check looks only at the last three characters, case-insensitively, so any name
        ' ending in "dsc" takes the character-by-character path.
        If LCase(Right(strFileName, 3)) = "dsc" Then
            sngTimer = DateAndTime.Timer
            FileOpen(intFNum1, strFileName, OpenMode.Binary)
            intFNum2 = FreeFile()
            FileOpen(intFNum2, strTempName, OpenMode.Binary)
            Do While Not EOF(intFNum1)
                s = " "
                FileGet(intFNum1, s)
                If EOF(intFNum1) Then Exit Do
                If s <> vbCr Then
                    FilePut(intFNum2, s)
                Else
                    changes += 1
                End If

                If passes Mod 100 = 0 Then
                    ' The progress bar is advanced but never past its Maximum, which avoids an
                    ' out-of-range error.
                    If frmMain.PB.Value < frmMain.PB.Maximum Then frmMain.PB.Value += 1
                End If
            Loop
            FileClose(intFNum1, intFNum2)
            ' The original is deleted before the rename because Rename fails when the target name
            ' exists.
            Kill(strFileName)
            Rename(strTempName, strFileName)
            sngTimer = DateAndTime.Timer - sngTimer
        Else
            sngTimer = DateAndTime.Timer
            If strFileName <> "" Then
                FileOpen(intFNum1, strFileName, OpenMode.Input)
                strFiCon = InputString(intFNum1, LOF(intFNum1))
                FileClose(intFNum1)
                strFiCon = Replace(strFiCon, vbCr, "")
                ' The original is deleted first because opening in Binary mode does not truncate.
                ' Writing shorter content into the old file would leave its last bytes in place.
                Kill(strFileName)
                FileOpen(intFNum1, strFileName, OpenMode.Binary)
                FilePut(intFNum1, strFiCon)
                FileClose(intFNum1)
            End If
            sngTimer = DateAndTime.Timer - sngTimer
        End If
        ' Ends the success path here so that control does not fall into the handler below.
        Exit Sub

ErrorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "DOSToUnix")
        Exit Sub
    End Sub

    'Add carriage returns to file (convert to DOS file type)
    Public Sub UTD(ByRef strFileName As String, ByRef ErrMsg As String)
        Dim intFileLength As Integer
        Dim intFNum As Short
        Dim strFiCon As String = ""

        ErrMsg = ""
        On Error GoTo ErrorHandler
        GoTo L0
ErrorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "ModFU", "UTD")
        Exit Sub

L0:
        intFileLength = FileLen(strFileName)
        intFNum = FreeFile()
        FileOpen(intFNum, strFileName, OpenMode.Binary)
        strFiCon = Space(intFileLength)
        FileGet(intFNum, strFiCon)
        FileClose(intFNum)
        ' Only files that contain an LF and no CR at all are converted, so a file that is already
        ' DOS or mixed stays as it is. "a\nb\n" becomes "a\r\nb\r\n".
        If InStr(1, strFiCon, vbLf) > 0 And InStr(1, strFiCon, vbCr) = 0 Then
            If Left(strFiCon, 1) = "D" And Mid(strFiCon, 5, 1) = "." And Mid(strFiCon, 8, 1) = "." Then
                'Don't change date garbage!
            Else
                strFiCon = Replace(strFiCon, vbLf, vbCrLf)
                FileOpen(intFNum, strFileName, OpenMode.Output)
                Print(intFNum, strFiCon)
                FileClose(intFNum)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts a file to CRLF endings in place, reporting problems through Msg. Files ending in
    ''' "dsc" are converted one character at a time, files over 10,000,000 bytes line by line, and
    ''' other files in memory.
    ''' </summary>
    Public Sub UnixToDOS(ByRef strFilename As String, ByRef Msg As String)
        Dim s As String = ""
        Dim erMsg As String = ""
        Dim intFNum1 As Short
        Dim intFNum2 As Short
        Dim strFiCon As String = ""
        Dim strTempName As String = ""
        Dim sngTimer As Single
        Dim passes As Integer
        Dim changes As Integer

        On Error GoTo ErrorHandler

        If My.Computer.FileSystem.FileExists(strFilename) Then
            Dim FileAtt As IO.FileAttributes
            FileAtt = System.IO.File.GetAttributes(strFilename)
            If FileAtt = FileAttributes.ReadOnly Then
                erMsg = strFilename & " is read-only!"
                Msg = erMsg
                Exit Sub
            End If
        End If
        ' Same temporary file as DOSToUnix in gblAppDataFolder, so the two routines must not run
        ' at the same time.
        strTempName = gblAppDataFolder & "Temp.$$$"
        If File.Exists(strTempName) Then Kill(strTempName)
        intFNum1 = FreeFile()

        If LCase(Right(strFilename, 3)) = "dsc" Then
            FileOpen(intFNum1, strFilename, OpenMode.Binary)
            intFNum2 = FreeFile()
            FileOpen(intFNum2, strTempName, OpenMode.Binary)
            Do While Not EOF(intFNum1)
                s = " "
                FileGet(intFNum1, s)
                If EOF(intFNum1) Then Exit Do
                ' Each LF is written as CRLF and existing CRs are dropped, so "a\r\nb" comes out
                ' as "a\r\nb" with no doubled CR.
                If s = vbLf Then
                    s = vbCr & s
                    FilePut(intFNum2, s)
                    changes += 1
                ElseIf s = vbCr Then
                    GoTo Cont
                Else
                    FilePut(intFNum2, s)
                End If
Cont:
                If passes Mod 100 = 0 Then
                    If frmMain.PB.Value < frmMain.PB.Maximum Then frmMain.PB.Value += 1
                End If
            Loop
            FileClose(intFNum1, intFNum2)
            Kill(strFilename)
            Rename(strTempName, strFilename)
        Else
            ' Large files are streamed. ReadLine accepts CR, LF or CRLF endings, and PrintLine
            ' writes each line with a CRLF, so the result always ends with a CRLF.
            If FileLen(strFilename) > 10000000 Then
                Dim objReader As New System.IO.StreamReader(strFilename)
                Dim sLine As String
                FileOpen(intFNum1, strTempName, OpenMode.Output)
                Do While Not objReader.EndOfStream
                    sLine = objReader.ReadLine()
                    PrintLine(intFNum1, sLine)
                Loop
                FileClose(intFNum1)
                objReader.Close()
                objReader = Nothing
                Kill(strFilename)
                Rename(strTempName, strFilename)
            Else
                Dim strText As String = ""
                strText = My.Computer.FileSystem.ReadAllText(strFilename)
                ' Files without an LF, such as CR-only files, are left unchanged. Otherwise all
                ' CRs are removed before LF becomes CRLF, so mixed endings come out uniform.
                If InStr(1, strText, vbLf) > 0 Then
                    strText = Replace(strText, vbCr, "")
                    strText = Replace(strText, vbLf, vbCrLf)
                    ' Deleted first for the same reason as in DOSToUnix: a Binary-mode write over
                    ' the old file would keep its trailing bytes.
                    Kill(strFilename)
                    FileOpen(intFNum1, strFilename, OpenMode.Binary)
                    FilePut(intFNum1, strText)
                    FileClose(intFNum1)
                End If
            End If
        End If
        Exit Sub

ErrorHandler:
        FileClose()
        Msg = Err.Description
        SaveErrorInfo(Err.Description, erMsg, "ModFU", "UnixToDOS")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Classifies a file by extension first (.dsc, .jpg, .bmp) and then by content. Text containing
    ''' "Panasonic" is PHOTO, a null character means BINARY, any CR means "TEXT - DOS" even without
    ''' an LF, an LF alone means "TEXT - UNIX", and anything else is BINARY. An empty file is
    ''' "UNDETERMINED".
    ''' </summary>
    Public Function FType(ByRef strFileName As String) As String
        Dim strTemp As String = ""

        On Error GoTo ErrorHandler
        Dim intNum As Short = FreeFile()
        ' The file is opened before the extension test, so a file that cannot be opened returns
        ' "Error checking file!" even when its extension would decide the type.
        FileOpen(intNum, strFileName, OpenMode.Binary)
        Dim intLen As Integer = LOF(intNum)
        If LCase(Right(strFileName, 4)) = ".dsc" Then
            FType = "BINARY"
        ElseIf LCase(Right(strFileName, 4)) = ".jpg" Then
            FType = "PHOTO"
        ElseIf LCase(Right(strFileName, 4)) = ".bmp" Then
            FType = "BITMAP"
        ElseIf intLen > 0 Then
            strTemp = Space(intLen)
            FileGet(intNum, strTemp)
            If InStr(1, strTemp, "Panasonic") > 0 Then
                FType = "PHOTO"
            ElseIf InStr(1, strTemp, vbNullChar) > 0 Then
                FType = "BINARY"
            ElseIf InStr(1, strTemp, vbCr) > 0 Then
                FType = "TEXT - DOS"
            ElseIf InStr(1, strTemp, vbLf) > 0 Then
                FType = "TEXT - UNIX"
            Else
                FType = "BINARY"
            End If
        Else
            FType = "UNDETERMINED"
        End If
        ' Closes every open VB file number, not only this one.
        FileClose()
        Exit Function

ErrorHandler:
        FileClose()
        FType = "Error checking file!"
        SaveErrorInfo(Err.Description, "Error checking file!", "ModFU", "FType")
        Exit Function
    End Function

    ''' <summary>
    ''' Splits FullName into server, drive letter, folder with its trailing backslash, base name and
    ''' extension without the dot. "C:\data\run.01.txt" gives Dletter "C", PName "C:\data\", FName
    ''' "run.01" and Ext "txt". For "\\srv\share\f.txt" Server is "\\srv" and Dletter keeps the
    ''' caller's value.
    ''' </summary>
    Public Sub GetPathFileDir(ByRef FullName As String, ByRef Server As String, ByRef Dletter As String, ByRef PName As String, ByRef FName As String, ByRef Ext As String)
        Dim intI As Short
        Dim t As Short
        Dim u As Short
        Dim h As String = ""
        Dim v As Short

        If Left(FullName, 2) = "\\" Then
            v = Len(FullName)
            ' The scan starts after the leading "\\" and stops at the next backslash, which ends
            ' the server name.
            For intI = 3 To v
                If Mid(FullName, intI, 1) = "\" Then
                    Server = Left(FullName, intI - 1)
                    Exit For
                End If
            Next
        Else
            Server = ""
        End If
        If Server = "" Then
            If InStr(FullName, ":") <> 0 Then
                Dletter = Mid(FullName, InStr(FullName, ":") - 1, 1)
            Else
                ' A path with no colon is assumed to be on drive C.
                Dletter = "C"
            End If
        End If

        For intI = 1 To Len(FullName)
            h = Mid(FullName, intI, 1)
            If h = "\" Then t = intI
            If h = "." Then u = intI
        Next
        ' A dot that comes before the last backslash is part of a folder name. In that case u
        ' moves past the end, FName takes the rest and Ext is empty: "C:\a.b\file" gives "file"
        ' and "".
        If u = 0 Or u < t Then u = Len(FullName) + 1
        PName = Left(FullName, t)
        FName = Mid(FullName, t + 1, u - t - 1)
        Ext = Mid(FullName, u + 1)
    End Sub

    ''' <summary>
    ''' Joins the folder and the name without its extension, so "C:\d\f.txt" gives "C:\d\f". An
    ''' empty input returns "" without calling Path.
    ''' </summary>
    Public Function GetPathFNameWOExt(ByRef Fullname As String) As String
        If Fullname = "" Then Return ""
        Return Path.GetDirectoryName(Fullname) & "\" & Path.GetFileNameWithoutExtension(Fullname)
    End Function

    ''' <summary>
    ''' Returns the character just before the first colon, or "C" when the path has no colon.
    ''' </summary>
    Public Function DriveLetter(ByRef strPath As String) As String
        If InStr(strPath, ":") > 0 Then
            Return Mid(strPath, InStr(strPath, ":") - 1, 1)
        Else
            Return "C"
        End If
    End Function

    ''' <summary>
    ''' Fills arrFiles with the file names, without paths, that have extension strFileExt in
    ''' strDirectory, and sets intFi to the index of the file the user picked. An empty strDirectory
    ''' opens a folder dialog that starts from the saved OutputDirectory setting. Cancelling it
    ''' returns with ErrMsg empty and arrFiles untouched.
    ''' </summary>
    Public Sub GetFileList(ByRef strDirectory As String, ByVal strFileExt As String, ByRef arrFiles() As String, ByRef intFi As Integer, ByVal blnPromptForFile As Boolean, ByRef ErrMsg As String)
        Dim intI As Integer
        Dim strFileName As String = ""

        On Error GoTo ErrorHandler

        GoTo L0
ErrorHandler:
        FileClose()
        frmMain.ToolStripStatusLabel1.Text = ""
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modFU", "GetFileList")
        Exit Sub

L0:
        ErrMsg = ""
        ' An empty extension or "*.*" becomes "*", so the search pattern below becomes "*.*".
        If strFileExt = "" Or strFileExt = "*.*" Then strFileExt = "*"
        If strDirectory = "" Then
            With frmMain.FBD1
                strDirectory = GetSetting(My.Application.Info.Title, "Settings", "OutputDirectory", "c:\")
                .Description = "Select directory:"
                If Directory.Exists(strDirectory) Then .SelectedPath = strDirectory
                If .ShowDialog() = DialogResult.Cancel Then Exit Sub
            End With
            ' The chosen folder is stored with a trailing backslash and saved as the next starting
            ' folder.
            strDirectory = frmMain.FBD1.SelectedPath & "\"
            SaveSetting(My.Application.Info.Title, "Settings", "OutputDirectory", strDirectory)
        End If
        If Not Directory.Exists(strDirectory) Then strDirectory = "c:\"

        If blnPromptForFile Then
            With frmMain.OFD1
                .Filter = "*." & strFileExt & "| *." & strFileExt
                .Title = "Open File"
                .FileName = ""
                .InitialDirectory = strDirectory
                .DefaultExt = strFileExt
                .ShowDialog()
            End With
            ' Closing the open dialog without a choice leaves FileName empty, which is reported as
            ' "No file selected!".
            If frmMain.OFD1.FileName = "" Then
                ErrMsg = "No file selected!"
                Exit Sub
            Else
                ' The picked file's folder replaces strDirectory, and its name is kept so that its
                ' index can be found in the list.
                strDirectory = Path.GetDirectoryName(frmMain.OFD1.FileName) & "\"
                strFileName = Path.GetFileName(frmMain.OFD1.FileName)
            End If
        Else
            If Not Directory.Exists(strDirectory) Then
                ErrMsg = "Directory does not exist"
                Exit Sub
            End If
        End If

        frmMain.ToolStripStatusLabel1.Text = "Getting file list ..."
        Application.DoEvents()

        ' ChDir changes the process-wide current directory, which affects relative paths used
        ' anywhere else afterwards.
        ChDir(strDirectory)

        arrFiles = Directory.GetFiles(strDirectory, "*." & strFileExt)
        SortStringList(arrFiles, 1)

        For intI = LBound(arrFiles) To UBound(arrFiles)
            arrFiles(intI) = Path.GetFileName(arrFiles(intI))
            ' intFi keeps its incoming value when no listed name equals the picked file, as in the
            ' no-prompt case where strFileName stays empty.
            If arrFiles(intI) = strFileName Then intFi = intI
        Next

        frmMain.ToolStripStatusLabel1.Text = ""
    End Sub

    ''' <summary>
    ''' Lists the .jpg files whose names start with strPID, passes them through SortStringList, and
    ''' then strips the paths.
    ''' </summary>
    Public Sub GetPhotoFileListByPID(ByRef strDirectory As String, ByVal strPID As String, ByRef arrFiles() As String)
        arrFiles = Directory.GetFiles(strDirectory, strPID & "*.jpg")
        SortStringList(arrFiles, 1)
        For intI As Integer = LBound(arrFiles) To UBound(arrFiles)
            arrFiles(intI) = Path.GetFileName(arrFiles(intI))
        Next
        frmMain.ToolStripStatusLabel1.Text = ""
    End Sub

    ''' <summary>
    ''' Replaces spaces with underscores in the file name part only, leaving the folder unchanged. A
    ''' forward slash, when present, sets the split point instead of a backslash. "C:\My Docs\a
    ''' b.txt" becomes "C:\My Docs\a_b.txt".
    ''' </summary>
    Public Function FixFName(ByRef strFileName As String) As String
        Dim intSlash As Short
        Dim strFName As String
        Dim strFPath As String = ""
        If InStr(1, strFileName, "/") > 0 Then
            intSlash = InStrRev(strFileName, "/")
        Else
            intSlash = InStrRev(strFileName, "\")
        End If
        If intSlash > 0 Then
            strFPath = Left(strFileName, intSlash)
            strFName = Mid(strFileName, intSlash + 1)
            strFName = Replace(strFName, " ", "_")
            Return strFPath & strFName
        Else
            strFName = strFileName
            strFName = Replace(strFName, " ", "_")
            Return strFName
        End If
    End Function

    ''' <summary>
    ''' Turns a string into a single file name. Path separators, the characters Windows forbids in
    ''' names, and "=" become "_", while "+" and "&amp;" are removed, so "a/b+c" becomes "a_bc".
    ''' </summary>
    Public Function FixFName2(ByRef strFileName As String) As String
        Dim fName As String = ""
        fName = Replace(strFileName, "\", "_")
        fName = Replace(fName, "/", "_")
        fName = Replace(fName, "<", "_")
        fName = Replace(fName, ">", "_")
        fName = Replace(fName, ":", "_")
        fName = Replace(fName, """", "_")
        fName = Replace(fName, "|", "_")
        fName = Replace(fName, "?", "_")
        fName = Replace(fName, "*", "_")
        fName = Replace(fName, "=", "_")
        fName = Replace(fName, "+", "")
        fName = Replace(fName, "&", "")
        Return fName
    End Function

    ''' <summary>
    ''' Upper-cases the base name, turns its spaces into underscores and lower-cases the extension.
    ''' "dir\My Pic.JPG" becomes "dir\MY_PIC.jpg". strFileName is ByRef, so the caller's variable is
    ''' trimmed as well.
    ''' </summary>
    Public Function FixPicName(ByRef strFileName As String) As String
        Dim intExt, intSlash As Short
        Dim strExt As String = ""
        Dim strName As String = ""
        Dim strPath As String = ""

        strFileName = Trim(strFileName)
        If InStr(1, strFileName, "/") > 0 Then
            intSlash = InStrRev(strFileName, "/")
            strPath = Left(strFileName, intSlash)
            strName = Mid(strFileName, intSlash + 1)
        ElseIf InStr(1, strFileName, "\") > 0 Then
            intSlash = InStrRev(strFileName, "\")
            strPath = Left(strFileName, intSlash)
            strName = Mid(strFileName, intSlash + 1)
        Else
            strName = strFileName
            strPath = ""
        End If

        intExt = InStrRev(strName, ".")
        If intExt > 0 Then
            strName = UCase(Left(strName, intExt - 1))
            strName = Replace(strName, " ", "_")
            ' The extension is taken from the full string at the path length plus the dot
            ' position, which is the same place as the dot in strName.
            strExt = LCase(Mid(strFileName, Len(strPath) + intExt + 1))
            Return strPath & strName & "." & strExt
        Else
            ' A name without a dot comes back upper-cased without its path, and its spaces are
            ' kept.
            Return UCase(strName)
        End If
    End Function

    ''' <summary>
    ''' Returns everything after the last slash, forward or back, or the whole string when there is
    ''' none.
    ''' </summary>
    Public Function GetFNameExt(ByRef strFileName As String) As String
        Dim intSlash As Short
        If InStr(1, strFileName, "/") > 0 Then
            intSlash = InStrRev(strFileName, "/")
        Else
            intSlash = InStrRev(strFileName, "\")
        End If
        Return Mid(strFileName, intSlash + 1)
    End Function

    'Sort the lines of a text file or any file with lines terminated by a line feed
    Public Sub SortFile(ByRef strFileName As String, ByRef ErrMsg As String)
        Dim intFNum1 As Short
        Dim intK As Integer
        Dim strFiCon As String = ""
        Dim strFileArr() As String
        Dim strLastLine As String = ""
        Dim blnUnix As Boolean

        ErrMsg = ""
        On Error GoTo ErrorHandler

        GoTo L0
ErrorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modFU", "SortFile")
        Exit Sub

L0:
        intFNum1 = FreeFile()
        FileOpen(intFNum1, strFileName, OpenMode.Input)
        strFiCon = InputString(intFNum1, LOF(intFNum1))
        FileClose(intFNum1)
        ' Any CRLF makes the file count as DOS. Otherwise it is split on LF, and a CR-only file
        ' becomes a single line.
        If InStr(strFiCon, vbCrLf) > 0 Then
            strFileArr = Split(strFiCon, vbCrLf)
            blnUnix = False
        Else
            strFileArr = Split(strFiCon, vbLf)
            blnUnix = True
        End If
        SortStringList(strFileArr, 1)
        FileOpen(intFNum1, strFileName, OpenMode.Output)
        For intK = LBound(strFileArr) To UBound(strFileArr)
            ' Blank lines and any line equal to the one written just before it are left out, so
            ' duplicates disappear only when they end up next to each other.
            If strFileArr(intK) <> strLastLine Then
                If Trim(strFileArr(intK)) <> "" Then
                    ' The original line ending is kept: LF for Unix files, and PrintLine's CRLF
                    ' otherwise.
                    If blnUnix Then
                        Print(intFNum1, strFileArr(intK) & vbLf)
                    Else
                        PrintLine(intFNum1, strFileArr(intK))
                    End If
                    strLastLine = strFileArr(intK)
                End If
            End If
        Next
        FileClose(intFNum1)
    End Sub

    ''' <summary>
    ''' Collects the lower-cased names in strDirName whose last three characters match strExt,
    ''' ignoring case, with any "~" removed. strExt should be three characters without a dot. The
    ''' array always ends with one extra empty element: two matches give {"a.txt","b.txt",""}, and
    ''' no match gives {""}.
    ''' </summary>
    Public Sub GetFileNameArray(ByRef strDirName As String, ByRef strExt As String, ByRef arrFileNames() As String, ByRef ErrMsg As String)
        Dim strFName As String = ""
        Dim intI As Short

        If Trim(strDirName) = "" Then
            ErrMsg = "Folder not found!"
            Exit Sub
        End If

        On Error GoTo ErrorHandler

        GoTo L0
ErrorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modFU", "GetFileNameArray")
        Exit Sub

L0:
        ErrMsg = ""
        ReDim arrFileNames(0)
        If Not Directory.Exists(strDirName) Then
            ErrMsg = "Folder not found!"
            Exit Sub
        End If
        ' Changes the process-wide current directory, as GetFileList does.
        ChDir(strDirName)
        strFName = Dir(strDirName)
        strFName = Replace(strFName, "~", "")
        While strFName <> ""
            If LCase(Right(strFName, 3)) = LCase(strExt) Then
                intI = intI + 1
                ' The array grows to index intI while the name goes to intI - 1, which leaves the
                ' last slot empty.
                ReDim Preserve arrFileNames(intI)
                arrFileNames(intI - 1) = LCase(strFName)
            End If
            strFName = Dir()
            strFName = Replace(strFName, "~", "")
        End While
    End Sub

    ''' <summary>
    ''' Copies the elements of arrInput that are not blank once their CR and LF characters are
    ''' removed, starting at arrInput's lower bound. The stored text has CR and LF removed but keeps
    ''' its other spaces, so {"a\r"," ","b"} gives {"a","b"}. All-blank input leaves a single empty
    ''' element.
    ''' </summary>
    Public Sub RemBlanksInArray(ByRef arrInput() As String, ByRef arrOutput() As String, ByRef ErrMsg As String)
        Dim intI As Integer
        Dim intJ As Integer
        Dim strTempText As String

        On Error GoTo ErrorHandler

        GoTo L0
ErrorHandler:
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modFU", "RemBlanksInArray")
        Exit Sub

L0:
        ReDim arrOutput(0)
        intJ = LBound(arrInput) - 1
        For intI = LBound(arrInput) To UBound(arrInput)
            strTempText = arrInput(intI)
            strTempText = Replace(strTempText, vbCr, "")
            strTempText = Replace(strTempText, vbLf, "")
            If Trim(strTempText) <> "" Then
                intJ = intJ + 1
                ReDim Preserve arrOutput(intJ)
                arrOutput(intJ) = strTempText
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends one line ending in CRLF to the log file and creates the file when it is missing. No
    ''' error handler is set, so a failure goes to the caller.
    ''' </summary>
    Public Sub WriteToLog(ByVal strLogFileName As String, ByVal strData As String)
        Dim intFileNumber As Short

        intFileNumber = FreeFile()
        FileOpen(intFileNumber, strLogFileName, OpenMode.Append, OpenAccess.Write)
        PrintLine(intFileNumber, strData)
        FileClose(intFileNumber)
    End Sub

    ''' <summary>
    ''' True when the top level of strDirectory holds at least one *.err file, and False otherwise.
    ''' Subfolders are not searched.
    ''' </summary>
    Public Function errorFilesExist(ByRef strDirectory As String) As Boolean
        errorFilesExist = False
        For Each strFile As String In My.Computer.FileSystem.GetFiles(strDirectory, FileIO.SearchOption.SearchTopLevelOnly, "*.err")
            If My.Computer.FileSystem.FileExists(strFile) Then
                errorFilesExist = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Deletes every zero-length file at the top level of strDirectory and returns True. The first
    ''' error stops the loop and returns False, while files already deleted stay deleted.
    ''' </summary>
    Public Function KillEmptyFile(ByRef strDirectory As String) As Boolean
        On Error GoTo ErrorHandler
        For Each strFile As String In My.Computer.FileSystem.GetFiles(strDirectory, FileIO.SearchOption.SearchTopLevelOnly)
            If FileLen(strFile) = 0 Then My.Computer.FileSystem.DeleteFile(strFile)
        Next
        ' Returns before the handler label, so a successful run never reaches SaveErrorInfo.
        Return True

ErrorHandler:
        SaveErrorInfo(Err.Description, "", "modFU", "KillEmptyFile")
        Return False
    End Function

    ''' <summary>
    ''' Free bytes on the drive named by sDriveLetter. TotalFreeSpace ignores per-user disk quotas.
    ''' </summary>
    Public Function FreeDiskSpace(sDriveLetter As String) As Double
        Dim diDriveInfo As DriveInfo = My.Computer.FileSystem.GetDriveInfo(sDriveLetter)
        Return diDriveInfo.TotalFreeSpace
    End Function

    'Returns path to special folders
    Public Function GetSpecFolder(strFolderType As String) As String
        ' Only "SpecAppDir" is recognised; any other key returns an empty string.
        Select Case strFolderType
            Case "SpecAppDir"
                Return My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Fills cbo from the lines of a text file, with semicolons turned into spaces, trailing spaces
    ''' trimmed and blank lines skipped. When FTA reports an error the combo is left empty and
    ''' ErrMsg holds the message.
    ''' </summary>
    Public Sub LoadCombo(ByVal strSrcFileName As String, ByRef cbo As ComboBox, intChar As Integer, ByRef ErrMsg As String)
        Dim strFileType As String = ""
        Dim strText() As String = {""}
        Dim intI As Integer
        Dim intMaxLen As Short
        Dim intWidth As Short
        ' The font size becomes a Short, so 8.25 becomes 8, and with a longest line of 30
        ' characters the drop-down width is 240.
        intWidth = Val(cbo.Font.Size)
        cbo.Items.Clear()
        FTA(strSrcFileName, strText, strFileType, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        For intI = LBound(strText) To UBound(strText)
            strText(intI) = Replace(strText(intI), ";", " ")
            If Trim(strText(intI)) <> "" Then cbo.Items.Add(RTrim(strText(intI)))
            If Len(RTrim(strText(intI))) > intMaxLen Then intMaxLen = Len(RTrim(strText(intI)))
        Next

        If intMaxLen > 0 Then cbo.DropDownWidth = intMaxLen * intWidth
        ' A positive intChar cuts the current text to that many characters and removes its
        ' semicolons.
        If intChar > 0 Then
            cbo.Text = Trim(Left(cbo.Text, intChar))
            cbo.Text = Replace(cbo.Text, ";", "")
        End If
    End Sub

    ''' <summary>
    ''' Fills cbo with a fixed column slice of each line that is not blank, starting at the 1-based
    ''' intStartCol. An intLength of 0 means 80 characters, and the drop-down width allows 9 pixels
    ''' per character.
    ''' </summary>
    Public Sub LoadComboPart(ByVal strSrcFileName As String, ByRef cbo As ComboBox, intStartCol As Short, intLength As Short, ByRef ErrMsg As String)
        Dim intI As Integer
        Dim strFileType As String = ""
        Dim strText() As String = {""}

        If intLength = 0 Then intLength = 80
        cbo.Items.Clear()
        FTA(strSrcFileName, strText, strFileType, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        For intI = LBound(strText) To UBound(strText)
            If Trim(strText(intI)) <> "" Then
                cbo.Items.Add(Mid(strText(intI), intStartCol, intLength))
            End If
        Next
        cbo.DropDownWidth = intLength * 9
    End Sub

    ''' <summary>
    ''' Fills cbo from the lines whose field at intMatchCol, intMatchColWidth characters wide,
    ''' equals strMatch, or from every line when strMatch is empty. Each item is the column 1 slice
    ''' with semicolons turned into spaces, followed by a space and the column 2 slice when intCol2
    ''' is above zero. With strMatch "AB" at column 1 and width 2, the line "ABxyz" is used.
    ''' </summary>
    Public Sub LoadComboCat(ByVal strSrcFileName As String, ByRef cbo As ComboBox, ByVal strMatch As String, ByVal intMatchCol As Integer, intMatchColWidth As Integer, ByVal intCol1 As Integer, intCol1Width As Integer, ByVal intCol2 As Integer, intCol2Width As Integer, ByRef ErrMsg As String)
        Dim intLongest As Short
        Dim strFileType As String = ""
        Dim strText() As String = {""}
        Dim intI As Integer
        Dim strCol1 As String
        Dim strOldText As String
        ' The current text is saved before the clear and restored after the reload, so the user's
        ' entry survives a refresh.
        strOldText = Trim(cbo.Text)
        cbo.Items.Clear()
        FTA(strSrcFileName, strText, strFileType, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        For intI = LBound(strText) To UBound(strText)
            If Mid(strText(intI), intMatchCol, intMatchColWidth) = strMatch Or strMatch = "" Then
                strCol1 = Mid(strText(intI), intCol1, intCol1Width)
                strCol1 = Replace(strCol1, ";", " ")
                If intCol2 > 0 Then
                    strCol1 = strCol1 & " " & Mid(strText(intI), intCol2, intCol2Width)
                    ' The width is measured only when a second column is used, from the longest
                    ' trimmed whole line at 9 pixels per character. Without a second column the
                    ' drop-down width stays unchanged.
                    If intLongest < Len(Trim(strText(intI))) Then intLongest = Len(Trim(strText(intI)))
                End If
                If Trim(strCol1) <> "" Then cbo.Items.Add(strCol1)
            End If
        Next

        cbo.Text = strOldText

        If intLongest > 0 Then
            cbo.DropDownWidth = intLongest * 9
        End If
    End Sub

    ''' <summary>
    ''' Removes everything up to the last backslash in each element, in place, and leaves elements
    ''' without a backslash as they are.
    ''' </summary>
    Public Sub RemPathFromFileArray(ByRef arrFile() As String)
        Dim intI As Short
        Dim intFix As Short
        For intI = LBound(arrFile) To UBound(arrFile)
            intFix = InStrRev(arrFile(intI), "\")
            If intFix > 0 Then
                arrFile(intI) = Mid(arrFile(intI), intFix + 1)
            End If
        Next
    End Sub

    'Returns the current windows user name
    Public Function GetUserName() As String
        Dim strTempName As String = ""
        Dim L As Short

        strTempName = My.User.Name
        L = InStr(strTempName, "\")
        If L > 0 Then strTempName = Mid(strTempName, L + 1)
        Return strTempName
    End Function

    ''' <summary>
    ''' Kills every process with the given name and waits up to one second for each to exit. It
    ''' returns True once the loop completes, and an exception from Kill goes to the caller.
    ''' </summary>
    Public Function KillProcess(ByVal strProcName As String) As Boolean
        For Each proc As Process In Process.GetProcessesByName(strProcName)
            proc.Kill()
            proc.WaitForExit(1000)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Replaces every character whose code is below 32 or above 126 with strReplacement, so "a"
    ''' &amp; vbTab &amp; "b" with "_" gives "a_b". An empty replacement deletes those characters.
    ''' </summary>
    Public Function DelBadCharInString(ByRef strInput As String, ByVal strReplacement As String) As String
        Dim i As Integer
        Dim strTemp As String
        Dim strNew As String = ""

        For i = 1 To Len(strInput)
            strTemp = Mid(strInput, i, 1)
            Select Case Asc(strTemp)
                Case Is < 32
                    strNew = strNew & strReplacement
                Case Is > 126
                    strNew = strNew & strReplacement
                Case Else
                    strNew = strNew & strTemp
            End Select
        Next

        Return strNew
    End Function

    ''' <summary>
    ''' Writes a report with one row per character of InFile, giving its 1-based position, a name
    ''' and its code, followed by a total. The file is read one character at a time by passing
    ''' FileGet a one-character string.
    ''' </summary>
    Public Sub AnalyzeFile(ByRef InFile As String, ByRef OutFile As String)
        Dim strCharName As String
        Dim lngIn As Integer

        Dim intFN1 As Short
        intFN1 = FreeFile()
        FileOpen(intFN1, InFile, OpenMode.Binary)

        Dim intFN2 As Short
        intFN2 = FreeFile()
        FileOpen(intFN2, OutFile, OpenMode.Output)

        PrintLine(intFN2, "Position", TAB(14), "Char", TAB(40), "Ascii Code")

        While Not EOF(intFN1)
            Dim s As String
            s = " "
            FileGet(intFN1, s)
            lngIn = lngIn + 1
            ' Every 1000 characters the progress bar is set to the count divided by 1000. The
            ' caller must set Maximum at least that high, because a Value above Maximum throws.
            If lngIn Mod 1000 = 0 Then frmMain.PB.Value = lngIn \ 1000
            Dim intAsciiVal As Short = Asc(s)
            Select Case intAsciiVal
                Case 0 : strCharName = "Null"
                Case 1 : strCharName = "SOH"
                Case 2 : strCharName = "SOT"
                Case 3 : strCharName = "EOT"
                Case 6 : strCharName = "ACK"
                Case 7 : strCharName = "Bell"
                Case 8 : strCharName = "Bsp"
                Case 9 : strCharName = "H Tab"
                Case 10 : strCharName = "LF"
                Case 11 : strCharName = "V Tab"
                Case 12 : strCharName = "FF"
                Case 13 : strCharName = "CR"
                Case 14 : strCharName = "Shift out"
                Case 15 : strCharName = "Shift in"
                Case 16 : strCharName = "Data link escape"
                Case 17 : strCharName = "Device control 1"
                Case 18 : strCharName = "Device control 2"
                Case 19 : strCharName = "Device control 3"
                Case 20 : strCharName = "Device control 4"
                Case 21 : strCharName = "NAC"
                Case 22 : strCharName = "Synchronous idic"
                Case 23 : strCharName = "End of transmission block"
                Case 24 : strCharName = "Cancel"
                Case 25 : strCharName = "End of medium"
                Case 26 : strCharName = "Substitute"
                Case 27 : strCharName = "Escape"
                Case 28 : strCharName = "File separator"
                Case 29 : strCharName = "Group separator"
                Case 30 : strCharName = "Record separator"
                Case 31 : strCharName = "Unit separator"
                Case 32 To 125 : strCharName = s
                Case 127 : strCharName = "Delete"
                Case 128 To 175 : strCharName = "Extended ASCII character"
                Case 176 : strCharName = "Degree symbol"
                Case 177 To 255 : strCharName = "Extended ASCII character"
                Case Else : strCharName = "Other"
            End Select

            If strCharName <> "" Then
                Print(intFN2, lngIn)
                Print(intFN2, TAB(14), strCharName)
                PrintLine(intFN2, TAB(40), intAsciiVal)
            End If
        End While

        PrintLine(intFN2, "")
        ' The total uses thousands separators, so 12345 characters print as "12,345".
        PrintLine(intFN2, lngIn.ToString("###,###,##0"), TAB(13), "Characters checked.")
        FileClose(intFN1, intFN2)
    End Sub

    ''' <summary>
    ''' Appends the user's email address as one line, ending in CRLF when blnDos is set and in LF
    ''' otherwise. The address comes from the saved Email setting, or from a prompt when none is
    ''' saved.
    ''' </summary>
    Public Sub AddEmailToFile(ByVal strFileName As String, ByVal blnDos As Boolean, ByRef ErrMsg As String)
        Dim strTempEmail As String = GetSetting(My.Application.Info.Title, "Settings", "Email", "")
        Dim intFileNum As Integer = FreeFile()

        On Error GoTo ErrorHandler
        GoTo L0

ErrorHandler:
        FileClose()
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, "modFU", "AddEmailToFile")
        Exit Sub

L0:
        strTempEmail = GetSetting(My.Application.Info.Title, "Settings", "Email", "")
        If strTempEmail = "" Then
            strTempEmail = InputBox("Please enter your email address:")
            ' Only an answer containing "@" is saved. Any other answer is replaced by
            ' user@computer name and not saved, so the next call prompts again.
            If InStr(strTempEmail, "@") > 0 Then
                SaveSetting(My.Application.Info.Title, "Settings", "Email", strTempEmail)
            Else
                strTempEmail = GetUserName() & "@" & My.Computer.Name
            End If
        End If
        FileOpen(intFileNum, strFileName, OpenMode.Append)
        If blnDos Then
            PrintLine(intFileNum, strTempEmail)
        Else
            Print(intFileNum, strTempEmail & vbLf)
        End If
        FileClose(intFileNum)
    End Sub

    ''' <summary>
    ''' Removes the final line by reading the file with FTA, shrinking the array by one and writing
    ''' it back with the same line-ending type. FTA has already dropped a trailing terminator, so
    ''' the removed element is the last real line.
    ''' </summary>
    Public Sub RemoveLastLine(ByVal strFileName As String, ByRef ErrMsg As String)
        Dim strText() As String = {""}
        Dim strFileType As String = ""
        Dim intLastLine As Integer
        FTA(strFileName, strText, strFileType, ErrMsg, blnAddToArray:=False)
        intLastLine = UBound(strText) - 1
        ReDim Preserve strText(intLastLine)
        ATF(strFileName, strText, strFileType, ErrMsg)
    End Sub

    ''' <summary>
    ''' Upper-cases every element in place.
    ''' </summary>
    Public Sub CapAllText(ByRef arrOfText() As String)
        Dim intI As Integer
        For intI = LBound(arrOfText) To UBound(arrOfText)
            arrOfText(intI) = UCase(arrOfText(intI))
        Next
    End Sub

    ''' <summary>
    ''' Opens an frmEdit window on a file, when blnFile is set, or on the text passed in FName. CRLF
    ''' is changed to LF for display, and blnUnix records whether the source was LF-only. The window
    ''' is sized from the line count and the longest line according to strOrient. intMode picks
    ''' View, Edit or AllChar, with even values opening a modeless window and odd values a modal,
    ''' topmost one.
    ''' </summary>
    Public Sub ViewFile(ByRef FName As String, ByVal blnFile As Boolean, ByVal intMode As Short, ByVal strCaption As String, Optional ByVal strOrient As String = "P", Optional ByVal blnWordWrap As Boolean = False, Optional ByVal blnSort As Boolean = False, Optional ByVal blnHighlightO As Boolean = False)
        Dim intI As Integer
        Dim intNumRows As Integer
        Dim strLines() As String
        Dim intMaxLen As Short
        Dim strErrMsg As String = ""
        Dim frmViewer As New frmEdit
        Dim intFontSize As Integer = Val(GetSetting(My.Application.Info.Title, "Settings", "Font Size", "10"))
        Dim intWidth As Integer
        Dim intWidthChars As Short
        Dim scr As Rectangle = Screen.PrimaryScreen.WorkingArea
        Dim strTempText As String = ""
        ' The per-character width is the saved font size times 0.9, converted to Integer, so the
        ' default of 10 gives 9 pixels.
        intWidth = intFontSize * 0.9

        On Error GoTo ErrorHandler

        GoTo L0
ErrorHandler:
        FileClose()
        MsgBox(strErrMsg & vbCrLf & Err.Description, Title:="View File")
        SaveErrorInfo(Err.Description, strErrMsg, "modFU", "ViewFile")
        Exit Sub

L0:
        frmViewer.txtEdit.WordWrap = blnWordWrap
        If blnWordWrap Then
            frmViewer.mnuWrapText.Text = "Scroll Text"
        Else
            frmViewer.mnuWrapText.Text = "Wrap Text"
        End If
        If blnFile Then
            If File.Exists(FName) Then
                frmViewer.EditFileName = FName
                frmViewer.Tag = FName
                frmViewer.Text = strCaption
                FTS(FName, strTempText, ErrMsg:=strErrMsg)
                If strErrMsg = "" Then
                    If InStr(strTempText, vbCrLf) > 0 Then
                        frmViewer.txtEdit.Text = Replace(strTempText, vbCrLf, vbLf)
                        frmViewer.blnUnix = False
                    Else
                        frmViewer.txtEdit.Text = strTempText
                        frmViewer.blnUnix = True
                    End If
                Else
                    ' A read error jumps to the handler, which shows strErrMsg in a message box
                    ' and records it.
                    GoTo ErrorHandler
                End If
            Else
                strErrMsg = "File not found!"
                GoTo ErrorHandler
            End If
        Else
            ' Text with CRLF is shown with LF and marked as not Unix. LF-only text is marked as
            ' Unix, and single-line text as not Unix.
            If InStr(FName, vbCrLf) > 0 Then
                frmViewer.txtEdit.Text = Replace(FName, vbCrLf, vbLf)
                frmViewer.blnUnix = False
            ElseIf InStr(FName, vbLf) > 0 Then
                frmViewer.txtEdit.Text = FName
                frmViewer.blnUnix = True
            Else
                frmViewer.txtEdit.Text = FName
                frmViewer.blnUnix = False
            End If
            frmViewer.Tag = "Text"
            frmViewer.txtEdit.DetectUrls = True
        End If

        frmViewer.Text = strCaption

        If InStr(frmViewer.txtEdit.Text, vbLf) > 0 Then
            strLines = Split(frmViewer.txtEdit.Text, vbLf)
            ' The row count is the split's UBound, one less than the number of lines, and it stays
            ' 0 for text without an LF.
            intNumRows = UBound(strLines)
            For intI = LBound(strLines) To UBound(strLines)
                If Len(strLines(intI)) > intMaxLen Then intMaxLen = Len(strLines(intI))
                ' Only the first 1001 lines are measured, which keeps the scan short on large
                ' files.
                If intI = 1000 Then Exit For
            Next
            If blnSort Then
                ' With blnSort set, the lines are passed through SortStringList and the text box
                ' is rebuilt from them joined with LF.
                SortStringList(strLines, 1)
                frmViewer.txtEdit.Text = Join(strLines, vbLf)
            End If
        Else
            intMaxLen = Len(frmViewer.txtEdit.Text)
        End If

        intWidthChars = scr.Width \ 8
        If strCaption = "Mark Data" Then intWidthChars = 80

        ' The longest line is capped at 150 characters so that the "N" and "D" sizes stay bounded.
        If intMaxLen > 150 Then intMaxLen = 150

        frmViewer.intColumns = 80

        If frmViewer.WindowState <> FormWindowState.Minimized Then
            Select Case strOrient
                Case "P"
                    ' The height allows 16 pixels per row plus seven extra rows, so 20 lines
                    ' (UBound 19) give 416. "P" uses 85 character widths and "L" uses 137.
                    frmViewer.SizeForm(85 * intWidth, (intNumRows + 7) * 16, False, True, blnWordWrap)
                    frmViewer.intColumns = 80
                    frmViewer.intRows = intNumRows
                Case "L"
                    frmViewer.SizeForm(137 * intWidth, (intNumRows + 7) * 16, False, True, blnWordWrap)
                    frmViewer.intColumns = 132
                    frmViewer.intRows = intNumRows
                Case "N"
                    frmViewer.SizeForm(intMaxLen * intWidth, (intNumRows + 7) * 16, False, True, blnWordWrap)
                    frmViewer.intColumns = intMaxLen
                    frmViewer.intRows = intNumRows
                Case "D"
                    frmViewer.SizeForm((intMaxLen + 5) * intWidth, (intNumRows + 7) * 16, True, True, True)
                    frmViewer.intColumns = intMaxLen + 1
                    frmViewer.intRows = intNumRows
            End Select
        End If

        With frmViewer
            .ChangesNotSaved = False
            .Name = "frmViewIt"
        End With

        LoadFormLocationSize(frmViewer)

        ' Values outside 0 to 5 set no mode and never show the window.
        Select Case intMode
            Case 0
                With frmViewer
                    .EditFileMode = "View"
                    .Show()
                End With
            Case 1
                With frmViewer
                    .EditFileMode = "View"
                    .TopMost = True
                    .ShowDialog()
                    .TopMost = False
                End With
            Case 2
                With frmViewer
                    .EditFileMode = "Edit"
                    .Show()
                End With
            Case 3
                With frmViewer
                    .EditFileMode = "Edit"
                    .TopMost = True
                    .ShowDialog()
                    .TopMost = False
                End With
            Case 4
                With frmViewer
                    .EditFileMode = "AllChar"
                    .Show()
                End With
            Case 5
                With frmViewer
                    .EditFileMode = "AllChar"
                    .TopMost = True
                    .ShowDialog()
                    .TopMost = False
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Stores the description, message, time (as yyyyMMdd-HHmm), form and procedure of an error in
    ''' the ErrorInfo settings section. Each call overwrites the previous values, so only the latest
    ''' error is kept.
    ''' </summary>
    Public Sub SaveErrorInfo(ByVal strErrorDescription As String, ByVal strErrMsg As String, ByVal strFormName As String, ByVal strAction As String)
        Try
            SaveSetting(My.Application.Info.Title, "ErrorInfo", "LastErrDesc", strErrorDescription)
            SaveSetting(My.Application.Info.Title, "ErrorInfo", "LastErrMsg", strErrMsg)
            SaveSetting(My.Application.Info.Title, "ErrorInfo", "LastErrDt", Format(Now, "yyyyMMdd-HHmm"))
            SaveSetting(My.Application.Info.Title, "ErrorInfo", "LastErrForm", strFormName)
            SaveSetting(My.Application.Info.Title, "ErrorInfo", "LastErrProc", strAction)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the full paths of the files under strDirectory, searched recursively, that match
    ''' the pattern strExt. More than 1001 matches (UBound &gt; 1000) are refused with a message.
    ''' arrFiles starts as a single empty element, so callers detect no match by testing arrFiles(0)
    ''' = "". Errors raised by the search itself are not caught here and go to the caller.
    ''' </summary>
    Public Sub DirSearch(ByVal strDirectory As String, ByVal strExt As String, ByRef arrFiles() As String, ByRef ErrMsg As String)
        ReDim arrFiles(0)
        Dim intFileCounter As Integer
        Dim rootDirInfo As New System.IO.DirectoryInfo(strDirectory)
        Dim fileInfoArray() As System.IO.FileInfo = rootDirInfo.GetFiles(strExt, System.IO.SearchOption.AllDirectories)
        If UBound(fileInfoArray) > 1000 Then
            ErrMsg = "Number of files exceeds 1000"
            Exit Sub
        End If
        Try
            For Each fileInfo As System.IO.FileInfo In fileInfoArray
                ReDim Preserve arrFiles(intFileCounter)
                arrFiles(intFileCounter) = fileInfo.FullName
                intFileCounter = intFileCounter + 1
            Next
        Catch ex As Exception
            ErrMsg = ex.Message
        End Try
    End Sub

    'Copy the selected file to a .bak file, delete the original file and then rename the .bak file to the original file name
    Public Sub BackUpFile(ByVal strFileName As String)
        ' The last four characters are taken to be a dot and a three-letter extension, so
        ' "data.txt" uses "data.bak".
        Dim strBakFileName As String = Left(strFileName, Len(strFileName) - 4) & ".bak"
        FileCopy(strFileName, strBakFileName)
        FileIO.FileSystem.DeleteFile(strFileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        Rename(strBakFileName, strFileName)
    End Sub

    ''' <summary>
    ''' Deletes the contents of a fixed list of browser cache, crash dump, error report, recent-item
    ''' and temp folders for the current user and the machine. Every folder and file removed is
    ''' appended to strDelFoldersAndFiles.
    ''' </summary>
    Public Sub DeleteTempWindowsFiles(ByRef strDelFoldersAndFiles As String)
        Dim strCommonAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Dim strLocalAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' WINDIR is read from the machine-level environment variables, not from this process's
        ' copy.
        Dim strWinDir As String = Environment.GetEnvironmentVariable("WINDIR", EnvironmentVariableTarget.Machine)
        Dim strAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        ' Appending "Low" to the local application data path gives its sibling folder, so
        ' "...\AppData\Local" becomes "...\AppData\LocalLow".
        Dim strLocalLow As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "Low"
        Dim strPaths As List(Of String) = New List(Of String) From {
            strLocalAppData & "\Google\Chrome\User Data\Default\Cache",
            strLocalAppData & "\Google\Chrome\User Data\Default\Code Cache\js",
            strLocalAppData & "\Google\Chrome\User Data\ShaderCache\GPUCache",
            strLocalAppData & "\CrashDumps",
            strLocalAppData & "\Microsoft\Windows\INetCache\IE",
            strLocalAppData & "\Microsoft\Windows\Temporary Internet Files",
            strLocalAppData & "\Microsoft\Windows\History",
            strLocalAppData & "\Microsoft\Windows\Explorer",
            strLocalAppData & "\Microsoft\Windows\WER\ReportArchive",
            strLocalAppData & "\Microsoft\Windows\WER\ReportQueue",
            strLocalAppData & "\Microsoft\Media Player",
            strAppData & "\Microsoft\Windows\Cookies",
            strAppData & "\Microsoft\Windows\Recent",
            strLocalLow & "\Microsoft\Internet Explorer\DOMStore",
            strWinDir & "\Temp",
            strWinDir & "\MiniDump",
            strCommonAppData & "\Microsoft\Windows\WER\ReportArchive",
            strCommonAppData & "\Microsoft\Windows\WER\ReportQueue"
        }
        For Each strPath As String In strPaths
            DeleteFilesRecursive(strPath, strDelFoldersAndFiles)
        Next
    End Sub

    ''' <summary>
    ''' Deletes every top-level file in strFolder and leaves its subfolders. Deletion errors are not
    ''' caught and go to the caller.
    ''' </summary>
    Public Sub DeleteFiles(ByVal strFolder As String, ByRef ErrMsg As String)
        ErrMsg = ""
        If Directory.Exists(strFolder) Then
            For Each sFile As String In Directory.GetFiles(strFolder)
                IO.File.Delete(sFile)
            Next
        Else
            ErrMsg = "Folder does not exist!"
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Deletes the top-level files matching the pattern strFileExt, such as "*.tmp". A missing
    ''' folder is ignored, and ErrMsg is never set.
    ''' </summary>
    Public Sub DeleteType(ByVal strFolder As String, ByVal strFileExt As String, ByRef ErrMsg As String)
        If Directory.Exists(strFolder) Then
            For Each sFile As String In Directory.GetFiles(strFolder, strFileExt)
                IO.File.Delete(sFile)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes every subfolder of strFolder with all its contents, then every file directly inside
    ''' it, and keeps strFolder itself. Each entry removed is added to strDelFoldersAndFiles on its
    ''' own line, with a file's size in bytes after two spaces.
    ''' </summary>
    Private Sub DeleteFilesRecursive(ByVal strFolder As String, ByRef strDelFoldersAndFiles As String)
        Dim strDir As String = ""
        Dim strFile As String = ""
        Dim S As String = ""

        ' A missing folder ends the work on that folder, and an entry that cannot be deleted is
        ' skipped.
        Try
            For Each sub_Dir As String In Directory.GetDirectories(strFolder)
                strDir = sub_Dir
                If strDir <> "" Then
                    Try
                        Directory.Delete(sub_Dir, True)
                        strDelFoldersAndFiles = strDelFoldersAndFiles & vbCrLf & strDir
                    Catch
                    End Try
                    strDir = ""
                End If
            Next

            For Each foundFile As String In Directory.GetFiles(strFolder)
                strFile = foundFile
                If strFile <> "" Then
                    Try
                        Dim file As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(foundFile)
                        S = file.Length.ToString
                        System.IO.File.Delete(foundFile)
                        strDelFoldersAndFiles = strDelFoldersAndFiles & vbCrLf & strFile & "  " & S & " bytes"
                    Catch
                    End Try
                End If
            Next

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Moves every file under strParentFolder that matches strFileType into strDestinationFolder,
    ''' leaving the subfolders behind. Files that fail to move are listed in ErrMsg, which is empty
    ''' when every move succeeds.
    ''' </summary>
    Public Sub MoveFiles(ByVal strParentFolder As String, ByVal strFileType As String, ByVal strDestinationFolder As String, ByRef ErrMsg As String)
        Dim intI As Integer
        Dim strSorceFPath As String
        Dim strDestFullPath As String
        Dim strMsg As String = ""
        Dim strFiles() As String = {""}

        DirSearch(strParentFolder, strFileType, strFiles, ErrMsg)
        ' The progress maximum is set before the error check, and each moved index then becomes
        ' the bar's value.
        frmMain.PB.Maximum = UBound(strFiles)

        If ErrMsg <> "" Then
            Exit Sub
        ElseIf strFiles(0) = "" Then
            ErrMsg = "No " & strFileType & " files found!"
            Exit Sub
        Else
            For intI = LBound(strFiles) To UBound(strFiles)
                strSorceFPath = Path.GetDirectoryName(strFiles(intI))
                ' The source folder text in the path is replaced by the destination, so
                ' "C:\in\sub\a.txt" moved to "D:\out" becomes "D:\out\a.txt". Files with the same
                ' name from different subfolders therefore collide, and the second one is reported
                ' as not moved.
                strDestFullPath = Replace(strFiles(intI), strSorceFPath, strDestinationFolder)
                Try
                    File.Move(strFiles(intI), strDestFullPath)
                Catch ex As Exception
                    ' A failed move onto the same path is reported as already existing, and other
                    ' failures are reported with their message.
                    If strFiles(intI) = strDestFullPath Then
                        strMsg = strMsg & "File (" & strDestFullPath & ") not moved.  File already exists." & vbCrLf
                    Else
                        strMsg = strMsg & "File (" & strFiles(intI) & ") not moved.  " & ex.Message & vbCrLf
                    End If
                End Try
                frmMain.PB.Value = intI
            Next
            ErrMsg = strMsg
        End If
    End Sub
End Module
