' Menu handlers on the main form for three file jobs: checking a .lvl/.bok file and optionally
' opening it for editing, sorting the currently open .hgz file by date, and splitting a .lvl/.bok
' file into one output file per day. The two open-file handlers start their dialog in the folder
' saved under the "BbkDirectory" setting, or c:\ when that folder does not exist. Each routine
' uses On Error GoTo with a label at its end that closes all open files, shows the error text and
' logs it through SaveErrorInfo. The check handler can pass the checked file on to EditLvlFile,
' which fills frmEdit and frmlvlEditor.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
#End Region
	''' <summary>
	''' ChkLvlFile reports through its ByRef arguments: Errors and Warnings hold the counts, and
	''' Err1 holds any failure text. When Err1 comes back non-empty, the Exit Sub is skipped and
	''' control falls through into the chkLvlError block, which shows and logs that text.
	''' </summary>
	Private Sub mnuChkLvl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChkLvl.Click
		Dim Filen, Err1 As String
        Dim Errors, Warnings As Short
        Filen = ""
        Err1 = ""
        Dim resp As Short       'user response
        Dim LvlDir As String = ""   'starting directory
        On Error GoTo chkLvlError
        ' An empty or missing setting fails the DirectoryExists test, so both dialogs fall back to
        ' c:\.
        LvlDir = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(LvlDir) = True Then
            OFD1.InitialDirectory = LvlDir
            SFD1.InitialDirectory = LvlDir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If
        With OFD1
            .Filter = "lvl (*.lvl)|*.lvl|bok (*.bok)|*.bok"
            .FileName = ""
            .Title = "Open lvl File"
            .DefaultExt = "lvl"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With
        Filen = OFD1.FileName
        ' The folder is stored with a trailing backslash under the "LastDirectory" key, not the
        ' "BbkDirectory" key read above.
        LvlDir = System.IO.Path.GetDirectoryName(OFD1.FileName) + "\"       'save last directory
        SaveSetting(My.Application.Info.Title, "Settings", "LastDirectory", LvlDir)
        ChkLvlFile(Filen, gblVOrder, gblVClass, Errors, Warnings, Err1)
        If Err1 = "" Then
            ' The report and the edit prompt appear only when at least one error or warning was
            ' counted.
            If Errors > 0 Or Warnings > 0 Then
                MsgBox(Str(Errors) & " Errors found." & vbCrLf & Str(Warnings) & " Warnings found.", , "Check lvl File")
                ViewFile(ErrFile, True, 0, "Errors and Warnings", "P", False, False, False)
                resp = MsgBox("Edit the .lvl file?", MsgBoxStyle.YesNo, "Check .lvl file")
                If resp = MsgBoxResult.Yes Then
                    EditLvlFile(Filen)
                End If
            Else
                MsgBox("No errors or warnings found in .lvl file.", MsgBoxStyle.OkOnly, "Check .lvl file")
            End If
            Exit Sub
        End If
chkLvlError: 'there was error
        FileClose()
        MsgBox(Err.Description & vbCrLf & Err1, MsgBoxStyle.Critical)
        SaveErrorInfo(Err.Description, Err1, Me.Name, "mnuChkLvl.Click")
    End Sub
    'open a .lvl file in the editor
    Sub EditLvlFile(ByRef LvlFile As String)
        ' Loads the whole file into frmEdit's text box and, when a matching error file exists,
        ' loads it into frmlvlEditor so the errors can be viewed beside the text.
        Dim filenum As Short    'file number
        Dim ErrLvlFile As String = ""
        On Error GoTo EditLvlFileError

        ' A missing file returns quietly, with no message.
        If My.Computer.FileSystem.FileExists(LvlFile) = False Then Exit Sub
        filenum = FreeFile()
        FileOpen(filenum, LvlFile, OpenMode.Input)
        frmEdit.intColumns = 90    'maximum number of columns or charactes per line in frmEdit
        ' LOF gives the file length in bytes, so the whole file is read into one string in a
        ' single call.
        frmEdit.txtEdit.Text = InputString(filenum, LOF(filenum))
        FileClose(filenum)
        frmEdit.ChangesNotSaved = False    'are there any unsaved changes to be saved?
        frmEdit.EditFileMode = "Linebyline"    'edit mode 
        frmEdit.EditFileName = LvlFile    'file being edited
        ' frmEdit is moved, sized to the full screen height and shown only when its window state
        ' is Normal; if it is minimized or maximized, its fields are still set but Show is not
        ' called here.
        If frmEdit.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            frmEdit.Top = 0
            frmEdit.Height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
            frmEdit.Show()
        End If
        ' The name of the error file is built by dropping the last four characters (the dot and
        ' extension) and adding "_lvl.err". For example, C:\data\run1.lvl gives
        ' C:\data\run1_lvl.err, and run1.bok also gives run1_lvl.err.
        ErrLvlFile = VB.Left(LvlFile, Len(LvlFile) - 4) + "_lvl.err"
        If My.Computer.FileSystem.FileExists(ErrLvlFile) = True Then
            filenum = FreeFile()
            ' The error file is opened read-only and shared, so reading it here does not block
            ' another process that has it open.
            FileOpen(filenum, ErrLvlFile, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
            frmlvlEditor.txtViewError.Text = InputString(filenum, LOF(filenum))
            FileClose(filenum)
        End If


        Exit Sub
EditLvlFileError:
        FileClose()
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "EditLvlFile")
    End Sub
    'sort a file by date
    Private Sub mnuSortFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSortFile.Click
        Dim ObsFileBak, ObsFileTmp, ErrMsg, Err1 As String
        ErrMsg = ""
        ObsFileBak = ""
        ObsFileTmp = ""
        Err1 = ""
        On Error GoTo SortHgzError
        ' An empty BbkObsFile means no .hgz file is open yet.
        If BbkObsFile = "" Then
            MsgBox("Open a .hgz file first!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If My.Computer.FileSystem.FileExists(BbkObsFile) = False Then
            MsgBox("File not found!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        'save a backup of the hgz
        ObsFileBak = VB.Left(BbkObsFile, Len(BbkObsFile) - 4) + ".bak"
        ' Copying to .bak, sending the original to the Recycle Bin and renaming the .bak back
        ' leaves the same content at the original path while a copy of the unsorted file stays in
        ' the Recycle Bin. For example, obs.hgz is copied to obs.bak.
        FileCopy(BbkObsFile, ObsFileBak)
        FileIO.FileSystem.DeleteFile(BbkObsFile, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
        Rename(ObsFileBak, BbkObsFile)
        ' gblAppDataFolder is joined to the name without a separator, so it must already end with
        ' one for the temp file to land inside that folder.
        ObsFileTmp = gblAppDataFolder + "Tempfle.tmp"
        ' SortHgzByDate writes the sorted result to the temp file and leaves ErrMsg empty on
        ' success. On failure, the .hgz is left as it was and the temp file is not moved.
        SortHgzByDate(BbkObsFile, ObsFileTmp, ErrMsg)
        If ErrMsg = "" Then
            ' Kill deletes for good.
            Kill(BbkObsFile)
            ' The temp file takes the .hgz name and is then renumbered in place.
            Rename(ObsFileTmp, BbkObsFile)
            Renumber(BbkObsFile)
            MsgBox("Sorting complete!")
        Else
            MsgBox(ErrMsg)
        End If
        Exit Sub
SortHgzError:
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation, "Sort Hgz File")
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "mnuSortFile.Click")
    End Sub
    'split a .lvl or .bok file into different files by date
    'each file will contain all records for one day only
    Private Sub mnuSplitLvlFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSplitLvlFile.Click
        Dim FileNum, i As Short
        Dim tmpS() As String
        Dim Prev As String = ""      'B line
        Dim strFileType As String = ""
        Dim Err1 As String = ""   'error messages
        Dim ILine As String = ""    'I line
        Dim CLine As String = ""    'C line
        Dim DLine As String = ""
        Dim LLine As String = ""    'L line
        Dim PLine As String = ""    'P line
        Dim ZLine As String = ""
        Dim ALine As String = ""    'contains code to tell MELVOLIO what program created this lvl/bok file
        Dim resp As Short       'user response
        Dim stmp As String = ""
        Dim InFile As String = ""
        Dim DateStr As String = ""     'output file currently open
        Dim OutDir As String = ""     'output directory
        Dim PrevOutFile As String = ""
        Dim BkdDir As String = ""   'starting directory
        ReDim tmpS(0)
        On Error GoTo InFileError
        BkdDir = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(BkdDir) = True Then
            OFD1.InitialDirectory = BkdDir
            SFD1.InitialDirectory = BkdDir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If
        With OFD1
            .Filter = "lvl|*.lvl|bok|*.bok"
            .FileName = ""
            .Title = "Open .lvl/.bok File - " + BkdDir
            .DefaultExt = "lvl"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With
        InFile = OFD1.FileName
        ' Output files are written into the same folder as the input file.
        OutDir = System.IO.Path.GetDirectoryName(InFile) + "\"       'save last bkd directory
        ' FTA fills tmpS with the lines of the file. Err1 is shown only if an error later jumps to
        ' InFileError.
        FTA(InFile, tmpS, strFileType, Err1, False)
        ' InFile is reused from here on as the path of the output file for each dated line.
        InFile = ""
        'Split file by date
        For i = LBound(tmpS) To UBound(tmpS)
            Select Case VB.Left(tmpS(i), 1)
                Case "I"   'I line
                    ILine = tmpS(i)
                Case "L"   'L line
                    LLine = tmpS(i)
                Case "P"   'P line
                    PLine = tmpS(i)
                Case "A"   'A line
                    ALine = tmpS(i)

                Case "B"    'Observation group ID
                    Prev = tmpS(i)

                    ' The year gets a century prefix from its first digit: below 5 gives "20",
                    ' otherwise "19". So six characters starting with 3 name the file OutDir +
                    ' "20" + those characters + ".lvl", and ones starting with 7 get "19". A line
                    ' too short to reach column 57 yields an empty string, Val gives 0, and "20"
                    ' is used.
                    stmp = Mid(Prev, 57, 6)
                    If Val(VB.Left(stmp, 1)) < 5 Then
                        stmp = "20" + stmp
                    Else
                        stmp = "19" + stmp
                    End If
                    InFile = OutDir + stmp + ".lvl"

                    ' DateStr holds the dated path (before any letter suffix) of the output file
                    ' that is open now, so a record for the same day goes straight into it
                    ' without reopening it.
                    If InFile = DateStr Then      'file names are the same
                        'write the record to the open file (FileNum)
                        PrintLine(FileNum, Prev)
                    Else  'file names are different
                        'check if file exists
                        If My.Computer.FileSystem.FileExists(InFile) = True Then
                            ' A B line whose dated file already exists, and is not the one open
                            ' now, goes into a new file with a letter suffix, as in ...\NNNN.lvl
                            ' becoming ...\NNNNa.lvl. The suffix steps through b to h while each
                            ' name exists. Output mode replaces any content already in the chosen
                            ' file.
                            FileClose(FileNum)
                            'create a separate file
                            PrevOutFile = InFile
                            InFile = Replace(InFile, ".lvl", "a.lvl", 1, , CompareMethod.Binary)
                            If My.Computer.FileSystem.FileExists(InFile) = True Then InFile = Replace(InFile, "a.lvl", "b.lvl", 1, , CompareMethod.Binary)
                            If My.Computer.FileSystem.FileExists(InFile) = True Then InFile = Replace(InFile, "b.lvl", "c.lvl", 1, , CompareMethod.Binary)
                            If My.Computer.FileSystem.FileExists(InFile) = True Then InFile = Replace(InFile, "c.lvl", "d.lvl", 1, , CompareMethod.Binary)
                            If My.Computer.FileSystem.FileExists(InFile) = True Then InFile = Replace(InFile, "d.lvl", "e.lvl", 1, , CompareMethod.Binary)
                            If My.Computer.FileSystem.FileExists(InFile) = True Then InFile = Replace(InFile, "e.lvl", "f.lvl", 1, , CompareMethod.Binary)
                            If My.Computer.FileSystem.FileExists(InFile) = True Then InFile = Replace(InFile, "f.lvl", "g.lvl", 1, , CompareMethod.Binary)
                            If My.Computer.FileSystem.FileExists(InFile) = True Then InFile = Replace(InFile, "g.lvl", "h.lvl", 1, , CompareMethod.Binary)
                            FileNum = FreeFile()
                            FileOpen(FileNum, InFile, OpenMode.Output)
                            If PLine <> "" Then PrintLine(FileNum, PLine)
                            PrintLine(FileNum, "I")
                            PrintLine(FileNum, "C")
                            PLine = ""
                            ILine = ""
                            CLine = ""
                            ' DateStr keeps the unsuffixed name, so later lines with the same date
                            ' still match it and are appended to the suffixed file.
                            DateStr = PrevOutFile
                        Else  'file doesn't exist
                            FileClose(FileNum)
                            'open a new file
                            FileNum = FreeFile()
                            FileOpen(FileNum, InFile, OpenMode.Output)
                            If ALine <> "" Then PrintLine(FileNum, ALine)
                            If PLine <> "" Then PrintLine(FileNum, PLine)
                            If LLine <> "" Then PrintLine(FileNum, LLine)
                            If ILine <> "" Then
                                PrintLine(FileNum, ILine)
                            Else
                                PrintLine(FileNum, "I")
                            End If
                            If CLine <> "" Then
                                PrintLine(FileNum, CLine)
                            Else
                                PrintLine(FileNum, "C")
                            End If
                            ALine = ""
                            PLine = ""
                            LLine = ""
                            ILine = ""
                            CLine = ""
                            DateStr = InFile
                        End If
                        ' In both branches the B record follows the header lines just written.
                        PrintLine(FileNum, Prev)
                    End If

                Case "C"       'C line
                    CLine = tmpS(i)
                    stmp = Mid(CLine, 21, 6)
                    If Val(VB.Left(stmp, 1)) < 5 Then
                        stmp = "20" + stmp
                    Else
                        stmp = "19" + stmp
                    End If
                    InFile = OutDir + stmp + ".lvl"

                    If InFile = DateStr Then      'file names are the same
                        'write the record to the open file (FileNum)
                        PrintLine(FileNum, ILine)
                        PrintLine(FileNum, CLine)
                        PLine = ""
                        ILine = ""
                        CLine = ""
                    Else  'file names are different
                        'check if file exists
                        If My.Computer.FileSystem.FileExists(InFile) = True Then
                            ' For C lines an existing dated file is not given a suffix. The user
                            ' is asked instead: No closes the current output and ends the whole
                            ' split, keeping the files already written, while Yes truncates the
                            ' file and rewrites it with the buffered headers.
                            resp = MsgBox("File " + InFile + " exists." + vbCrLf + "Overwrite?", MsgBoxStyle.YesNo, "Split lvl/bok File")
                            If resp = MsgBoxResult.No Then    'do not overwrite
                                FileClose(FileNum)
                                Exit Sub
                            End If
                            FileClose(FileNum)

                            FileNum = FreeFile()
                            FileOpen(FileNum, InFile, OpenMode.Output)
                            If ALine <> "" Then PrintLine(FileNum, ALine)
                            If PLine <> "" Then PrintLine(FileNum, PLine)
                            If LLine <> "" Then PrintLine(FileNum, LLine)
                            PrintLine(FileNum, ILine)
                            PrintLine(FileNum, CLine)
                            ALine = ""
                            PLine = ""
                            LLine = ""
                            ILine = ""
                            CLine = ""
                            DateStr = InFile
                        Else  'file doesn't exist
                            FileClose(FileNum)
                            'open a new file
                            FileNum = FreeFile()
                            FileOpen(FileNum, InFile, OpenMode.Output)
                            If ALine <> "" Then PrintLine(FileNum, ALine)
                            If PLine <> "" Then PrintLine(FileNum, PLine)
                            If LLine <> "" Then PrintLine(FileNum, LLine)
                            PrintLine(FileNum, ILine)
                            PrintLine(FileNum, CLine)
                            ALine = ""
                            PLine = ""
                            ILine = ""
                            LLine = ""
                            CLine = ""
                            DateStr = InFile
                        End If
                    End If
                ' Every other non-empty line, whatever its first character, is written as it
                ' stands. Empty lines match the next case and are dropped.
                Case Is <> ""       'S, E, D and other lines
                    ' These lines go to whichever output file is open at the time.
                    PrintLine(FileNum, tmpS(i))
                Case ""
            End Select
        Next i
        ' Closes the last output file, which stays open after the loop ends.
        FileClose(FileNum)
        MsgBox("Done!")
        Exit Sub
InFileError:
        'there was an error
        FileClose()
        MsgBox(Err.Description & vbCrLf & Err1, MsgBoxStyle.Exclamation, "Split Lvl File")
        SaveErrorInfo(Err.Description, Err1, Me.Name, "mnuSplitLvlFile.Click")
    End Sub
End Class
