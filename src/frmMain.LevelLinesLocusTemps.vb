' Handles the main form's level-line and temperature menu work: starting a new line in the
' observation book, cutting the book back at its first blank record, opening the locus web page,
' and predicting temperatures for a chosen .lvl or .bok file. NewLevelLine reads the line details
' from frmLineInfo and appends header, title, collimation and creator records to BbkObsFile. Each
' record is numbered with the shared counter Ln in steps of 10. If the com file exists,
' NewLevelLine then rewrites it through a temporary file. mnuPredictTemps_Click gets its file from
' GetlvlName and passes it to PredictTemps, then shows or deletes the error file.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Private Procedures"

    ''' <summary>
    ''' Writes the records that open a new line in the observation book, reading the fields from
    ''' frmLineInfo and the agency from frmDataSet. Each record starts with the six-digit number Ln,
    ''' so Ln must hold the last number used in the book; for example, Ln 120 gives a header
    ''' numbered 000130.
    ''' </summary>
    Private Sub NewLevelLine(ByRef LevLineNumber As Short)

        Dim value As String = ""
        Dim blnFirstLine As Boolean
        Dim ErrMsg As String = ""
        Dim fn As Short
        Dim tmp As String = ""
        Dim TimeNow As Date = Now
        Dim fntmp As Short
        Const ModName As String = "NewLevelLine"

        On Error GoTo ErrHandler

        ' These globals are set before GetTolDistLimit is called with order and class, and tol is
        ' written into the header only after that call.
        Accession = frmLineInfo.txtAccession.Text
        gblVOrder = frmLineInfo.txtOrder.Text
        gblVClass = frmLineInfo.txtClass.Text

        'Get tolerance distance
        Call GetTolDistLimit(gblVOrder, gblVClass)

        fn = FreeFile()
        ' Append mode keeps the existing records, and this file is closed before the com file is
        ' opened.
        FileOpen(fn, BbkObsFile, OpenMode.Append)

        Ln += 10
        ' Print without a line end keeps the whole header on one line. TAB(n) moves to column n so
        ' each field sits in a fixed column, and only PrintLine ends the record.
        Print(fn, Format(Ln, "000000"))
        Print(fn, "*10*L" & Trim(frmLineInfo.txtAccession.Text))
        Print(fn, TAB(19), Trim(frmLineInfo.txtPart.Text))
        ' Column 23 always gets exactly one character, R for a releveling or a blank, so the
        ' columns after it keep their place.
        If frmLineInfo.chkReleveling.CheckState = System.Windows.Forms.CheckState.Checked Then
            Print(fn, TAB(23), "R")
        Else
            Print(fn, TAB(23), " ")
        End If
        Print(fn, TAB(24), frmLineInfo.txtStartYear.Text)
        Print(fn, frmLineInfo.txtStartMonth.Text)
        Print(fn, frmLineInfo.txtStartDay.Text)
        Print(fn, frmLineInfo.txtEndYear.Text)
        Print(fn, frmLineInfo.txtEndMonth.Text)
        Print(fn, frmLineInfo.txtEndDay.Text)
        Print(fn, TAB(40), "MM" & tol)
        Print(fn, TAB(46), Fmt3(frmLineInfo.txtOrder.Text, 1))
        Print(fn, Fmt3(frmLineInfo.txtClass.Text, 1))
        Print(fn, Fmt3(frmLineInfo.txtState.Text, 2))
        Print(fn, TAB(54), Fmt3(frmLineInfo.txtChief.Text, 3))
        Print(fn, TAB(57), Trim(frmDataSet.cboAgency.Text))
        Print(fn, TAB(78), frmLineInfo.txtRunning.Text)
        Print(fn, "B")
        PrintLine(fn, "1")

        'Line title
        If Trim(frmLineInfo.txtLineTitle_1.Text) <> "" Then
            ' Each title line gets its own number and a tag from *11* to *14* that matches its
            ' text box. Empty boxes are skipped and use no number.
            Ln += 10
            Print(fn, Format(Ln, "000000"))
            PrintLine(fn, "*11*" & frmLineInfo.txtLineTitle_1.Text)
        End If
        If Trim(frmLineInfo.txtLineTitle_2.Text) <> "" Then
            Ln += 10
            Print(fn, Format(Ln, "000000"))
            PrintLine(fn, "*12*" & frmLineInfo.txtLineTitle_2.Text)
        End If
        If Trim(frmLineInfo.txtLineTitle_3.Text) <> "" Then
            Ln += 10
            Print(fn, Format(Ln, "000000"))
            PrintLine(fn, "*13*" & frmLineInfo.txtLineTitle_3.Text)
        End If
        If Trim(frmLineInfo.txtLineTitle_4.Text) <> "" Then
            Ln += 10
            Print(fn, Format(Ln, "000000"))
            PrintLine(fn, "*14*" & frmLineInfo.txtLineTitle_4.Text)
        End If

        'Include collim record only if the collimation record is included in the program
        Ln += 10
        ' The number is raised once before this branch because both branches start with a *15*
        ' record. The applied branch then adds a second *15* record with a further step.
        If blnColApp Then
            Print(fn, Format(Ln, "000000"))
            Print(fn, "*15*COLLIMATION CHECK TAKEN DAILY AND STORED INTERNALLY IN ")
            'Print internal instrument name
            If IntSerial(0) <> "" Then
                Call GetInstData(IntSerial(0), tmp, TimeNow, ErrMsg)
                If ErrMsg <> "" Then
                    PrintLine(fn, "")
                    ' The error handler closes the book with an empty *15* line. Err.Description
                    ' is empty here, so only ErrMsg is shown. The com file is not updated.
                    GoTo ErrHandler
                Else
                    ' Characters 38 to 45 of the text returned by GetInstData are printed as the
                    ' instrument name.
                    PrintLine(fn, Mid(tmp, 38, 8))
                End If
            Else
                PrintLine(fn, "LEVEL")
            End If
            Ln += 10
            Print(fn, Format(Ln, "000000"))
            PrintLine(fn, "*15*AND USED TO CORRECT EACH ROD READING")
        Else
            Print(fn, Format(Ln, "000000"))
            PrintLine(fn, "*15*COLLIMATION CHECK TAKEN DAILY BUT NOT APPLIED")
        End If
        Ln += 10
        Print(fn, Format(Ln, "000000"))
        ' The version is written as major and minor padded to two digits plus gblRevision, so 3, 1
        ' and revision 5 give 03.01.5, followed by today's date as yyyyMMdd.
        Print(fn, "*15*CREATED BY MELVOLIO VERSION " & Format(My.Application.Info.Version.Major, "00"))
        Print(fn, "." & Format(My.Application.Info.Version.Minor, "00") & "." & gblRevision)
        PrintLine(fn, " " & Fmt(Today, "yyyyMMdd"))

        FileClose(fn)

        'Also add to com file, if it exists
        If My.Computer.FileSystem.FileExists(ComLvlFile) Then
            ' The com file is copied line by line into bok.tmp, which then replaces it. fn was
            ' closed above, so its number is free again, and fntmp is taken after fn is open, so
            ' the two numbers differ.
            blnFirstLine = True
            value = GetSetting(My.Application.Info.Title, "Settings", "AgencyFullName", "")
            ' Accession is overwritten here with the stored setting, so after this routine the
            ' global holds that value rather than the text on the form.
            Accession = GetSetting(My.Application.Info.Title, "Settings", "Accession", "")

            FileOpen(fn, ComLvlFile, OpenMode.Input)
            fntmp = FreeFile()
            FileOpen(fntmp, gblAppDataFolder & "bok.tmp", OpenMode.Output)

            While Not EOF(fn)
                tmp = LineInput(fn)
                ' blnFirstLine is cleared after the first line, so the agency and line header is added only
                ' when the very first line of the file does not start with "A". An empty file gets
                ' nothing.
                If Strings.Left(tmp, 1) <> "A" And blnFirstLine Then
                    PrintLine(fntmp, "A " & Trim(value))
                    Print(fntmp, "P L" & Trim(Accession))
                    PrintLine(fntmp, TAB(12), frmLineInfo.txtLineTitle_1.Text)
                    If Trim(frmLineInfo.txtComment_1.Text) <> "" Then
                        PrintLine(fntmp, "L " & frmLineInfo.txtComment_1.Text)
                    End If
                End If
                blnFirstLine = False
                PrintLine(fntmp, tmp)
            End While

            FileClose(fn, fntmp)
            Kill(ComLvlFile)
            Rename(gblAppDataFolder & "bok.tmp", ComLvlFile)
        End If

        Exit Sub

ErrHandler:
        'Close any open files
        FileClose()

        'Display error message
        If ErrMsg = "" Then ErrMsg = "Error in mnuLevelLine procedure."
        MsgBox(ErrMsg & vbCrLf & Err.Description, MsgBoxStyle.OkOnly, "New Level Line")

        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, ModName)

    End Sub

    ''' <summary>
    ''' Rewrites the observation book, keeping only the lines before the first one whose columns 11
    ''' to 80 are blank; that line and every line after it are dropped. A line of ten characters or
    ''' fewer counts as blank, because Mid returns an empty string past the end of the text.
    ''' </summary>
    Private Sub DelLastLine()

        Dim fn, fntmp As Short
        Dim value As String = ""
        Const ModName As String = "DelLastLine"

        On Error GoTo ErrHandler

        fn = FreeFile()
        FileOpen(fn, BbkObsFile, OpenMode.Input)

        fntmp = FreeFile()
        FileOpen(fntmp, gblAppDataFolder & "Tempfile.tmp", OpenMode.Output)

        While Not EOF(fn)
            value = LineInput(fn)

            'Check for empty line
            If Trim(Mid(value, 11, 70)) = "" Then Exit While

            PrintLine(fntmp, value)
        End While

        FileClose(fn, fntmp)
        ' The original is deleted only after both files are closed, and then the copy takes its
        ' name.
        Kill(BbkObsFile)
        Rename(gblAppDataFolder & "Tempfile.tmp", BbkObsFile)

        Exit Sub

ErrHandler:
        'Close any open files
        FileClose()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Delete Last Line")
        SaveErrorInfo(Err.Description, "", Me.Name, ModName)

    End Sub

#End Region

#Region "Private Events"
    Private Sub mnuLocus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLocus.Click

        On Error Resume Next
        ' The browser goes to its start address only when it loads, so one left open is closed.
        If Application.OpenForms.OfType(Of frmBrowser)().Any() Then frmBrowser.Close()
        ' The address is set before Show so the newly loaded form starts there, and the window is
        ' set back to Normal after it is shown.
        frmBrowser.StartingAddress = BaseUrl & "/locus/"
        frmBrowser.Show()
        frmBrowser.WindowState = System.Windows.Forms.FormWindowState.Normal

    End Sub

    Private Sub mnuPredictTemps_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPredictTemps.Click

        Dim ErrMsg As String = ""
        Const ModName As String = "mnuPredictTemps.Click"
        On Error GoTo ErrHandler

        Dim strLvlName As String = ""
        Dim BaseFName As String = ""
        Dim DirName As String = ""
        Dim ErrCtr As Short

        'Get the name of the .lvl or .bok file
        Call GetlvlName(strLvlName)
        ' GetlvlName leaves the name unchanged on Cancel, so an empty name here means no file was
        ' chosen.
        If strLvlName = "" Then
            Exit Sub
        End If

        Dim Response As Short = MsgBox("Warning!" & vbCrLf & "If temperatures were observed, they will be overwritten!" & vbCrLf & "Continue?", MsgBoxStyle.YesNo, My.Application.Info.Title)
        If Response = MsgBoxResult.No Then Exit Sub

        BaseFName = GetBaseFName(strLvlName)
        ' ErrFile is a shared value formed from the base name plus _lvl.err, and it is read again
        ' below after PredictTemps returns.
        ErrFile = BaseFName & "_lvl.err"

        ' The directory of the base name, with a trailing backslash, is stored as LastDirectory.
        DirName = Path.GetDirectoryName(BaseFName) & "\"
        SaveSetting(My.Application.Info.Title, "Settings", "LastDirectory", DirName)

        Call PredictTemps(strLvlName, ErrCtr, ErrMsg)
        ' When PredictTemps reports a problem through ErrMsg, no runtime error is raised, so the
        ' handler shows ErrMsg with an empty description.
        If ErrMsg <> "" Then GoTo ErrHandler
        MsgBox("Processing complete." & vbCrLf & Str(ErrCtr) & " Errors found.")

        ' When errors were counted, the error file is shown in the viewer; otherwise it is
        ' deleted.
        If ErrCtr > 0 Then
            ViewFile(ErrFile, True, 0, "Errors", "P", False, False, False)
        Else
            Kill(ErrFile)
        End If

        Exit Sub

ErrHandler:
        'Close any open files
        FileClose()
        MsgBox(ErrMsg & vbCrLf & Err.Description, MsgBoxStyle.Exclamation, "Predict Temperatures")

        SaveErrorInfo(Err.Description, ErrMsg, Name, ModName)

    End Sub

    ''' <summary>
    ''' Asks for a .lvl or .bok file. Both the open and save dialogs start in the stored book
    ''' folder, or in c:\ when that folder does not exist. On Cancel, strLvlName keeps its value,
    ''' which is why the caller passes it in empty.
    ''' </summary>
    Private Sub GetlvlName(ByRef strLvlName As String)

        'Gets the name of the observation book
        Dim DirName As String = ""
        DirName = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")

        If My.Computer.FileSystem.DirectoryExists(DirName) Then
            OFD1.InitialDirectory = DirName
            SFD1.InitialDirectory = DirName
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .Filter = "Lvl Files (*.lvl)|*.lvl|Bok Files (*.bok)|*.bok"
            .FileName = ""
            .Title = "Open lvl File"
            .DefaultExt = "lvl"
            If .ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End With

        strLvlName = OFD1.FileName

    End Sub


#End Region
End Class
