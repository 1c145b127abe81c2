' Shows one ListView window in one of three modes: comparing elevations from the observation file
' with description records, listing the fields that differ between the Desc and Desc2 structures,
' or renumbering SSN values in the random-access description file. The caller sets strFunction and
' then calls SetUpForm, which builds the columns and rows and sets NumCols, NumRows, NumBms and
' ColWidth for the other handlers to read. Clicking a row edits values in place, and clicking a
' column header either toggles all rows or sorts them. Okay commits the result: ChgElev rewrites
' the observation file through SaveToHgz, and RenumberSSN writes SSNs back and reindexes. CSV
' export and printing work from the same rows in every mode.
#Region "Option Statements"

Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

#End Region

''' <summary>
''' One list window serves three modes chosen by strFunction. The form is hidden, then closed,
''' and Tag carries "Okay" or "" back to the caller.
''' </summary>
Friend Class frmListView
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>
    ''' Discrepancy mode only: remembers whether the last header click set every USE IDB cell to
    ''' YES, so the next click sets them all back to NO.
    ''' </summary>
    Private blnAllYes As Boolean
    ''' <summary>
    ''' Set by a row click in ChgElev mode after the elevations are recalculated; Okay calls
    ''' SaveToHgz only when this is True.
    ''' </summary>
    Private blnChanged As Boolean

    ''' <summary>
    ''' Print widths for cmdPrint, 1-based: ColWidth(j) is the width of list column j-1. ReDim
    ''' ColWidth(NumCols) creates indexes 0..NumCols, and index 0 goes unused.
    ''' </summary>
    Private ColWidth() As Short
    ''' <summary>
    ''' Column count set by SetUpForm; it bounds the CSV and print loops, so it must match the
    ''' columns actually inserted.
    ''' </summary>
    Private NumCols As Short
    ''' <summary>
    ''' Count of ChgElev rows whose description record has VSource "A". It is the divisor for the
    ''' MEAN DIFFERENCE row, both in SetUpForm and after a row click.
    ''' </summary>
    Private NumBms As Short
    ''' <summary>
    ''' In ChgElev, SetUpForm leaves this at the data row count, excluding the MEAN DIFFERENCE row.
    ''' SaveToHgz resets it to the full item count.
    ''' </summary>
    Public NumRows As Short
    ''' <summary>
    ''' Must be "ChgElev", "Discrepancy" or "RenumberSSN" before SetUpForm runs. Any other value
    ''' builds no grid, makes header clicks sort, and lets Okay fall through to Tag "Okay".
    ''' </summary>
    Public strFunction As String = ""

#End Region

    ''' <summary>
    ''' Writes a header line of column captions and then one line per list item. On success ErrMsg
    ''' is left as passed in, so the caller starts it as "" and treats a non-empty value as failure.
    ''' Cell text is written as-is, with no quoting.
    ''' </summary>
    Private Sub MakeCSVFile(ByRef strFileName As String,
                         ByRef ErrMsg As String)
        ' Any runtime error jumps to Err_MakeCSV, which closes every open file number, not only
        ' iFile.
        On Error GoTo Err_MakeCSV

        Dim iFile As Short
        Dim strTemp As String = ""
        Dim i, j As Short

        ' Counts every item, so in ChgElev mode the MEAN DIFFERENCE row is exported too, unlike
        ' loops bounded by NumRows.
        Dim intRows As Short = ListView1.Items.Count

        ' Leaves without creating a file and without setting ErrMsg.
        If Me.Controls.Count < 1 Then Exit Sub

        iFile = FreeFile()

        ' Output mode creates the file or truncates an existing one.
        FileOpen(iFile, strFileName, OpenMode.Output)

        ' Example: in RenumberSSN mode the header line is "RECORD,DESIGNATION,OLD SSN,NEW SSN".
        ' ChgElev captions keep their leading space, as in " LINE".
        For j = 0 To NumCols - 1 'Print the column headings first so the name of the field can easily be seen in text mode...
            Print(iFile, ListView1.Columns(j).Text)

            'The comma should be printed unless it is the last item.  A trailing comma
            'was causing a trailing empty column on import which caused the field count to be off.  The lesson learned - don't
            'add trailing commas at the end of a line of CSV data.
            If j = NumCols - 1 Then
                PrintLine(iFile, "")
            Else
                Print(iFile, ",")
            End If
        Next

        For i = 0 To intRows - 1
            ' The first column comes from the item text. SubItems(0) is that same text, so the
            ' remaining columns start at index 1. A missing cell is written as an empty value.
            Print(iFile, ListView1.Items(i).Text & ",")
            ' Example: a RenumberSSN row with no new SSN entered has three sub-items, so j=3
            ' prints nothing and the line is "0002,NAME,0012,", where the last comma marks the
            ' empty fourth field.
            For j = 1 To NumCols - 1
                If j < ListView1.Items(i).SubItems.Count Then Print(iFile, ListView1.Items(i).SubItems(j).Text)
                If j = NumCols - 1 Then
                    PrintLine(iFile, "")
                Else
                    Print(iFile, ",")
                End If
            Next
        Next
        FileClose(iFile) 'CLOSE THE FILE

        Exit Sub
' FileClose with no arguments closes all files opened through FileOpen, including any that other
' code left open.
Err_MakeCSV:
        FileClose() 'CLOSE ALL FILES - SOMETHING IS WRONG
        ErrMsg = Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "MakeCSVFile")
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Hiding before closing skips the unsaved-changes prompt in FormClosing.
        Me.Hide()
        Me.Close()
        ' Cancel writes nothing, so any edits made in the list are dropped and the caller sees an
        ' empty Tag.
        Me.Tag = ""
    End Sub

    Private Sub cmdCSVFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCSVFile.Click
        Dim strErrMsg As String = ""
        Dim strFileName As String = ""

        '7/29/2014 CHANGED TO COMMON OUTPUT FILE FOR ALL PROGRAMS FOR EASE OF USE...
        If My.Application.Info.Title = "Melvolio" Then
            ' Data.csv lands beside the observation file in Melvolio, beside the description file
            ' in WinDesc, and otherwise in the current directory. An existing Data.csv is
            ' replaced.
            strFileName = IO.Path.GetDirectoryName(BbkObsFile) & "\Data.csv"
        ElseIf My.Application.Info.Title = "WinDesc" Then
            strFileName = IO.Path.GetDirectoryName(DesFile) & "\Data.csv"
        Else
            strFileName = "Data.csv"
        End If

        ' strErrMsg comes back empty unless MakeCSVFile hit an error.
        MakeCSVFile(strFileName, strErrMsg)

        If strErrMsg = "" Then
            ' Opens the new file in the viewer only when the export reported no error; otherwise
            ' the error text is shown instead.
            ViewFile(strFileName, True, 0, "Comma Separated Values", "P", False, False, False)
        Else
            MsgBox(strErrMsg)
        End If

    End Sub

    ''' <summary>
    ''' Commits the current mode's edits and reports the outcome through Tag. Errors go to
    ''' Err_CmdOkay, which closes all files and leaves the form open with Tag unchanged.
    ''' </summary>
    Private Sub cmdOkay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOkay.Click
        Dim iFile As Short
        Dim T As Integer
        Dim strErrMsg As String = ""
        Dim DescTotLen As Integer
        Dim intSetMark As Short
        Dim NumRecs As Integer
        On Error GoTo Err_CmdOkay

        Select Case strFunction
            Case "ChgElev"
                '08-25-2010 REMOVED THE WRITETOVRT ROUTINE, SAVED BACK TO THE VERTOBS (.hgz) FILE
                If NumRows > 0 And blnChanged Then
                    Me.Tag = "Okay"
                    ' Tag is set before the call, and SaveToHgz traps its own errors and shows
                    ' them itself, so Tag stays "Okay" even when that message reports a failure.
                    SaveToHgz()
                Else
                    Me.Tag = ""
                End If

                cmdOkay.Text = "Okay"

                Me.Hide()
                Me.Close()
                Exit Sub

            Case "Discrepancy"
                If strErrMsg <> "" Then
                    MsgBox(strErrMsg, MsgBoxStyle.Critical, My.Application.Info.Title)
                    Me.Tag = ""

                    Exit Sub
                Else
                    ' Tag is "Okay" only when the comparison produced at least one differing
                    ' field.
                    If NumRows > 0 Then
                        Me.Tag = "Okay"
                    Else
                        Me.Tag = ""
                    End If

                    Me.Hide()
                    Me.Close()
                    Exit Sub
                End If

            Case "RenumberSSN"
                'sort list by SSN
                'save to desc file
                'reindex desc file
                '--------------------------
                ListView1.Sort()
                ListView1.Sorting = SortOrder.Ascending

                DescTotLen = Len(Desc)
                iFile = FreeFile()
                'Open the file
                FileOpen(iFile, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Default, DescTotLen)

                ' Integer division gives the whole-record count; a trailing partial record is
                ' ignored.
                T = FileSystem.LOF(iFile) \ DescTotLen

                ' Record 1 is never listed, matching SetUpForm. A row is rewritten only if a NEW
                ' SSN cell exists (SubItems.Count > 3); rows the user did not renumber keep their
                ' record untouched. A record count larger than the list raises an index error that
                ' the handler reports.
                For NumRecs = 2 To T
                    If ListView1.Items(NumRecs - 2).SubItems.Count > 3 Then
                        ' The whole record is read first so that every field except SSNum is
                        ' written back unchanged.
                        FileGet(iFile, Desc, NumRecs)

                        Desc.SSNum = ListView1.Items(NumRecs - 2).SubItems(3).Text
                        FilePut(iFile, Desc, NumRecs)

                        intSetMark += 1
                    End If
                Next

                ' The file is closed here so it is released before ReIndex works on the same file.
                FileClose(iFile)

                If strErrMsg <> "" Then
                    MsgBox(strErrMsg, MsgBoxStyle.Critical, My.Application.Info.Title)
                End If

                ReIndex(DesFile, strErrMsg) 'RENUMBER THE DESC FILE

                If strErrMsg <> "" Then
                    MsgBox(strErrMsg, MsgBoxStyle.Critical, My.Application.Info.Title)
                    Me.Tag = ""
                    Exit Sub
                End If

                'LET ME KNOW HOW THE ROUTINE WENT...
                MsgBox(intSetMark.ToString & " mark(s) renumbered.", , My.Application.Info.Title)

        End Select

        ' Reached by RenumberSSN after a successful reindex, and by any strFunction value the
        ' Select does not match.
        Me.Tag = "Okay"
        Me.Hide()
        Me.Close()
        Exit Sub

' The form stays open, so the user can retry or cancel.
Err_CmdOkay:
        FileClose()
        MsgBox(Err.Description, MsgBoxStyle.Critical, My.Application.Info.Title)
        SaveErrorInfo(Err.Description, strErrMsg, Me.Name, "cmdOkay.Click")
        Exit Sub

    End Sub

    ''' <summary>
    ''' Builds a fixed-width text report of the visible columns in a temp file and sends it to the
    ''' printer.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object,
                          ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click

        Dim strErrMsg As String = ""
        Dim i, j As Short
        Dim strHeading As String = ""
        Dim strLine As String = ""
        Dim intLineLen As Short

        On Error GoTo Err_cmdPrint_Click

        ' The project title heading is added only for the three known modes.
        If strFunction = "RenumberSSN" Or strFunction = "ChgElev" Or strFunction = "Discrepancy" Then
            strHeading = gblProjTitle & vbNewLine
        End If

        For j = 1 To NumCols
            ' Column j-1 is paired with ColWidth(j), matching the 1-based layout of ColWidth.
            strLine = strLine & Fmt3(ListView1.Columns(j - 1).Text, ColWidth(j)) & " "
        Next j

        strLine = strLine & vbNewLine

        ' Len(strLine) includes the two newline characters, so the dash rule is two longer than
        ' the captions, and it is capped at 132.
        If Len(strLine) < 132 Then
            intLineLen = Len(strLine)
        Else
            intLineLen = 132
        End If

        strLine = strHeading & strLine & New String("-", intLineLen) & vbNewLine

        ' NumRows bounds the rows printed, so in ChgElev mode, right after SetUpForm, the MEAN
        ' DIFFERENCE row is left out.
        For i = 1 To NumRows
            For j = 1 To NumCols
                ' j=1 reads SubItems(0), which holds the item text. A row with fewer sub-items
                ' than columns prints an empty padded cell, such as NEW SSN before any
                ' renumbering.
                strLine = strLine & Fmt3(If(ListView1.Items(i - 1).SubItems.Count >= j, ListView1.Items(i - 1).SubItems(j - 1).Text, ""), ColWidth(j)) & " "
            Next j
            strLine = strLine & vbNewLine
        Next 'irows

        STF(gblAppDataFolder & "temp.$$$", strLine, strErrMsg)

        ' On failure there is no Exit Sub, so control falls into the error block, which shows
        ' strErrMsg beneath an empty Err.Description.
        If strErrMsg <> "" Then
            'FAILURE
        Else

            ' The Exit Sub after printing keeps the error block from running on success.
            PrintFile(gblAppDataFolder & "temp.$$$")
            Exit Sub
        End If

Err_cmdPrint_Click:
        FileClose() 'CLOSE ALL FILES - SOMETHING IS WRONG
        MsgBox(Err.Description & vbNewLine & strErrMsg)
        SaveErrorInfo(Err.Description, strErrMsg, Me.Name, "cmdPrint.Click")

        Exit Sub
    End Sub

    'Optional UI - KeyDown is the most general event and allows to trap all control characters.
    'http://www.vbforums.com/showthread.php?133171-Keyboard-shortcuts-(KeyDown-KeyUp-and-KeyPress-Events)
    Private Sub frmListView_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Handles Escape, F1 help topics and clipboard shortcuts. Every key is then marked
        ' handled, whether or not a case matched.
        Dim ctrl As Boolean
        Dim tb As Windows.Forms.Control = Me.ActiveControl

        ' Modifiers must equal Control exactly, so Ctrl+Shift+C and similar combinations do not
        ' count as a shortcut.
        If eventArgs.Modifiers = Keys.Control Then
            ctrl = True
        Else
            ctrl = False
        End If

        Select Case eventArgs.KeyCode
            Case Keys.Escape

                ' Hiding first means FormClosing asks nothing. Tag is not set here, so it keeps
                ' whatever value it held before.
                Me.Hide()
                Me.Close()

            Case Keys.F1
                ' The help topic follows the mode; other strFunction values open no help.
                If strFunction = "ChgElev" Then
                    Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Windesc.chm", HelpNavigator.Topic, "Tools.htm")
                ElseIf strFunction = "Discrepancy" Then
                    Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Windesc.chm", HelpNavigator.Topic, "Discrep.htm")
                ElseIf strFunction = "RenumberSSN" Then
                    Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Windesc.chm", HelpNavigator.Topic, "Renumber.htm")
                End If

            Case Keys.C 'CONTROL C
                If ctrl Then
                    ' The clipboard keys act only on a focused TextBox, ComboBox or ListBox. A
                    ' ListView has focus most of the time and is not one of these, so the keys
                    ' usually do nothing.
                    If TypeOf tb Is TextBox Or
                        TypeOf tb Is ComboBox Or
                        TypeOf tb Is ListBox Then
                        ' Clipboard.SetText throws on an empty string, which is why empty text is
                        ' skipped. The whole Text is copied, not just the selection.
                        If tb.Text <> "" Then My.Computer.Clipboard.SetText(tb.Text)
                        eventArgs.SuppressKeyPress = True
                    End If
                End If

            Case Keys.V 'CONTROL V
                If ctrl Then
                    If TypeOf tb Is TextBox Or
                        TypeOf tb Is ComboBox Or
                        TypeOf tb Is ListBox Then
                        ' Paste replaces the control's entire text rather than inserting at the
                        ' caret.
                        tb.Text = My.Computer.Clipboard.GetText()
                        eventArgs.SuppressKeyPress = True
                    End If
                End If

            Case Keys.X 'CONTROL X
                If ctrl Then
                    If TypeOf tb Is TextBox Or
                        TypeOf tb Is ComboBox Or
                        TypeOf tb Is ListBox Then
                        If tb.Text <> "" Then My.Computer.Clipboard.SetText(tb.Text)
                        ' Cut copies the whole text and then clears the control.
                        tb.Text = ""
                        eventArgs.SuppressKeyPress = True
                    End If
                End If

        End Select

        eventArgs.Handled = True

    End Sub

    Private Sub frmListView_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Restores the saved position and size; FormClosing stores them again.
        LoadFormLocationSize(Me)
    End Sub

    Private Sub frmListView_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Dim intAns As Short

        ' Saved on every close attempt, including one the user then cancels.
        SaveFormLocationSize(Me)

        ' The form is still visible only when it is closed without first being hidden, for example
        ' from the title bar. The buttons and Escape hide it first, so they skip this prompt.
        If Me.Visible Then
            intAns = MsgBox("Changes will not be saved!" & vbNewLine &
                            "Continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Renumber")

            ' Answering No keeps the form open. Yes closes it with Tag unchanged and nothing
            ' written.
            If intAns = vbNo Then
                Cancel = True
            End If
        End If

        eventArgs.Cancel = Cancel

    End Sub

    Private Sub frmListView_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        With ListView1
            ' The list fills the client area except for a 40-pixel strip at the bottom.
            .Top = 0
            .Left = 0
            .Width = Me.ClientRectangle.Width
            .Height = Me.ClientRectangle.Height - 40
        End With
    End Sub

    ''' <summary>
    ''' Copies the observation file line by line into Bbk.tmp, putting each matching row's NEW
    ''' elevation into columns 52-61. It then sends the original to the recycle bin and moves the
    ''' temp file into its place.
    ''' </summary>
    Public Sub SaveToHgz() 'VERSION 4 ONLY
        '08-25-2010 CHANGED THIS SUB TO SAVE CHANGES BACK TO THE VERTOBS (.HGZ) FILE
        On Error GoTo Err_SaveToHGZ

        Dim strErrMsg As String = ""
        Dim iFile, ijFile As Short
        Dim i As Short
        Dim strPID As String = ""
        Dim strNewEl As String = ""
        Dim dbNewEl As Double
        Dim strLine As String = ""

        ' Resets NumRows to include the MEAN DIFFERENCE row; its empty item text can never equal a
        ' six-character PID, so it matches nothing.
        NumRows = ListView1.Items.Count

        If Me.Controls.Count < 1 Then Exit Sub

        '08-08-2010 GET THE LINES FROM THE CURRENT BBK FILE AND ADD PROPAGATED ELEVATION FROM THE NEW FILE...
        iFile = FreeFile()
        FileOpen(iFile, BbkObsFile, OpenMode.Input)

        '10-04-2010 CHANGED TO AVOID WRITING TO THE BOOK BACK FILE DIRECTLY...
        ijFile = FreeFile()
        ' FreeFile is called again only after iFile is open, so the two file numbers differ.
        FileOpen(ijFile, gblAppDataFolder & "Bbk.tmp", OpenMode.Output)

        Do While Not EOF(iFile)
            strLine = LineInput(iFile)

            ' Only lines whose first six characters are not blank and that carry "*30*" in columns
            ' 7-10 are candidates for an elevation change.
            If VB.Left(strLine, 6) <> Space(6) And Mid(strLine, 7, 4) = "*30*" Then
                ' The first row whose item text equals the line's first six characters wins; a
                ' duplicate PID later in the list is never used.
                For i = 0 To NumRows - 1 'GET THE LINES AND CHANGE THE ELEVATION IF NEEDED...
                    'IF THE PID'S ARE THE SAME, ADD THE NEW VALUE AND EXIT THE LOOP...
                    strPID = ListView1.Items(i).Text
                    If VB.Left(strLine, 6) = strPID Then
                        'GET THE NEW ELEV...
                        dbNewEl = Val(ListView1.Items(i).SubItems(5).Text)
                        ' Example: 123.4 becomes "123.40000", nine characters, and is padded to
                        ' ten as "123.40000 ". A longer result such as "12345.12345" loses its
                        ' last digit, because the Mid statement replaces at most ten characters.
                        strNewEl = dbNewEl.ToString("###0.00000")

                        If Len(strNewEl) < 10 Then
                            strNewEl = strNewEl & Space(10 - Len(strNewEl))
                        End If
                        Mid(strLine, 52, 10) = strNewEl

                        Exit For
                    End If
                Next
            End If

            'SAVE TO THE NEW BBK FILE...
            PrintLine(ijFile, strLine)
        Loop

        ' Both files must be closed before the original can be deleted and replaced.
        FileClose(iFile, ijFile) 'CLOSE ALL FILES

        ' The original goes to the recycle bin rather than being deleted outright, and only error
        ' dialogs are shown.
        FileIO.FileSystem.DeleteFile(BbkObsFile, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                                          Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)

        Rename(gblAppDataFolder & "Bbk.tmp", BbkObsFile)

        MsgBox("Changes saved to VERTOBS (.hgz) file.")


        Exit Sub

Err_SaveToHGZ:
        FileClose() 'Close all
        MsgBox(Err.Description & vbNewLine & strErrMsg)
        SaveErrorInfo(Err.Description, strErrMsg, Me.Name, "SaveToHgz")

        Exit Sub

    End Sub

    '9/26/12 ADDED THIS SUBROUTINE TO SET UP THE FORM
    Public Sub SetUpForm()
        ' Builds the grid for the current strFunction, fills NumCols, NumRows, NumBms and
        ' ColWidth, then sizes the window from the row count. On error it closes all files and
        ' logs the last observation line read.
        On Error GoTo Err_SetUpForm

        Dim i, j, iFile As Short, DescTotLen, T As Integer
        ' These are Single here, while the row-click recalculation uses Double, so the first mean
        ' and later means can differ in the last digits.
        Dim NewVal, SumNewEl As Single ' New Elev minus Old el and Sum of New Els
        Dim strErrMsg As String = ""
        Dim line As String = ""

        Dim intNewEl As Integer
        Dim WindowWidth As Integer

        Select Case strFunction
            Case "ChgElev" 'Make form to show the discrepancy between HGZ file elevations and desc file elevations.

                Me.Text = "Compare Elevations"
                cmdOkay.Text = "Save"
                NumRows = 0
                NumBms = 0 'THE NUMBER OF SETMARKS FOR CALCULATING THE MEAN DIFFERENCE AT THE END OF THE LIST

                'Initialize the grid
                With Me.ListView1
                    .View = View.Details
                    .FullRowSelect = True
                    .Items.Clear()
                    .Columns.Clear()

                    ' Inserted widths are screen pixels; ColWidth below holds separate character
                    ' widths for printing.
                    .Columns.Insert(0, " LINE", 75)
                    .Columns.Insert(1, " SSN", 65)
                    .Columns.Insert(2, " PID", 75)
                    .Columns.Insert(3, " DESIGNATION", 225)
                    .Columns.Insert(4, " HGZ FILE", 110, HorizontalAlignment.Right)
                    .Columns.Insert(5, " NEW", 110, HorizontalAlignment.Right)
                    .Columns.Insert(6, " DES FILE", 110, HorizontalAlignment.Right)
                    .Columns.Insert(7, " NEW-DES", 95, HorizontalAlignment.Right)

                End With

                NumCols = 8

                '11-13-2010 INCREASED THE HGZ FILE ELEV COLUMN WIDTH TO ACCOMMODATE UP TO 99999999.00000
                ReDim ColWidth(NumCols)
                ColWidth(1) = 8
                ColWidth(2) = 8
                ColWidth(3) = 8
                ColWidth(4) = 22
                ColWidth(5) = 12
                ColWidth(6) = 8
                ColWidth(7) = 11
                ColWidth(8) = 12

                ' Starting at -1 makes the first increment yield index 0. Example: three "*30*"
                ' lines take NumRows to 0, 1 and 2; the +1 after the loop gives 3, the count,
                ' which is also where the mean row goes.
                NumRows = -1

                iFile = FreeFile()
                'Open the file: BbkObs
                FileOpen(iFile, BbkObsFile, OpenMode.Input)

                '12-07-2012 ADDED THE PROCESS OF IMPORTING THE EL'S INTO THE FORM FROM DESC FILE AND FOR DESCREPANCIES
                Dim sD As Short

                Do While Not EOF(iFile)
                    line = LineInput(iFile)

                    ' Only "*30*" lines in columns 7-10 become rows; every other line is skipped.
                    If Mid(line, 7, 4) = "*30*" Then
                        ' The four characters at columns 11-14 become the SSN column and the
                        ' description record number passed to ReadRecord.
                        sD = Val(Mid(line, 11, 4))

                        NumRows = NumRows + 1 '* GRID ROW COUNT STARTS AT ZERO (IN VB4)

                        ListView1.Items.Insert(NumRows, VB.Left(line, 6))

                        ' A newly inserted item holds only SubItems(0), so the Insert branch is
                        ' the one that runs here. The same pattern repeats for each column below.
                        If ListView1.Items(NumRows).SubItems.Count > 1 Then
                            ListView1.Items(NumRows).SubItems(1).Text = sD.ToString("0000")
                        Else
                            ListView1.Items(NumRows).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, sD.ToString("0000")))
                        End If

                        If ListView1.Items(NumRows).SubItems.Count > 2 Then
                            ListView1.Items(NumRows).SubItems(2).Text = Mid(line, 62, 6)
                        Else
                            ListView1.Items(NumRows).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, Mid(line, 62, 6)))
                        End If

                        If ListView1.Items(NumRows).SubItems.Count > 3 Then
                            ListView1.Items(NumRows).SubItems(3).Text = Mid(line, 15, 25)
                        Else
                            ListView1.Items(NumRows).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, Mid(line, 15, 25)))
                        End If

                        If ListView1.Items(NumRows).SubItems.Count > 4 Then
                            ' HGZ FILE and NEW both start as the file elevation from columns
                            ' 52-61; a row click later rewrites only NEW.
                            ListView1.Items(NumRows).SubItems(4).Text = Fmt(Mid(line, 52, 10), "###0.00000")
                        Else
                            ListView1.Items(NumRows).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, Fmt(Mid(line, 52, 10), "###0.00000")))
                        End If

                        If ListView1.Items(NumRows).SubItems.Count > 5 Then
                            ListView1.Items(NumRows).SubItems(5).Text = Fmt(Mid(line, 52, 10), "###0.00000")
                        Else
                            ListView1.Items(NumRows).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, Fmt(Mid(line, 52, 10), "###0.00000")))
                        End If

                        ReadRecord(DesFile, j, sD)

                        ' The Desc fields read here are those filled by the ReadRecord call just
                        ' above. Only VSource "A" records supply a DES FILE elevation and count
                        ' toward the mean; other rows get blank DES FILE and NEW-DES cells.
                        If Desc.VSource = "A" Then

                            If ListView1.Items(NumRows).SubItems.Count > 6 Then
                                ListView1.Items(NumRows).SubItems(6).Text = Fmt(Desc.OHt, "###0.00000")
                            Else
                                ListView1.Items(NumRows).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, Fmt(Desc.OHt, "###0.00000")))
                            End If

                            ' Example: a file value of 100.12345 and an OHt of 100.10000 give
                            ' 0.02345, which is shown as NEW-DES and added to the sum.
                            NewVal = Val(Mid(line, 52, 10)) - Val(Desc.OHt) 'NEW VAL IS HGZ FILE - DESC FILE 

                            If ListView1.Items(NumRows).SubItems.Count > 7 Then
                                ListView1.Items(NumRows).SubItems(7).Text = Fmt(NewVal, "###0.00000")
                            Else
                                ListView1.Items(NumRows).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, Fmt(NewVal, "###0.00000")))
                            End If

                            NumBms += 1
                            SumNewEl = SumNewEl + NewVal

                        Else
                            ' The item has exactly six sub-items at this point, so inserting at 6
                            ' appends.
                            ListView1.Items(NumRows).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, ""))

                            If ListView1.Items(NumRows).SubItems.Count > 7 Then
                                ListView1.Items(NumRows).SubItems(7).Text = ""
                            Else
                                ListView1.Items(NumRows).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, ""))
                            End If
                        End If
                    End If
                Loop

                FileClose(iFile)
                NumRows += 1

                ' With no counted rows the sum stays 0, and the mean row shows 0.00000.
                If NumBms > 0 Then
                    SumNewEl = SumNewEl / NumBms  'CALC MEAN DIFFERENCE IF THERE ARE SETMARKS IN THE FILE
                End If

                ' The MEAN DIFFERENCE row is inserted after the data rows and is not counted in
                ' NumRows.
                ListView1.Items.Insert(NumRows, "")

                If ListView1.Items(NumRows).SubItems.Count > 1 Then
                    ListView1.Items(NumRows).SubItems(1).Text = ""
                Else
                    ListView1.Items(NumRows).SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, ""))
                End If

                If ListView1.Items(NumRows).SubItems.Count > 2 Then
                    ListView1.Items(NumRows).SubItems(2).Text = ""
                Else
                    ListView1.Items(NumRows).SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, ""))
                End If

                If ListView1.Items(NumRows).SubItems.Count > 3 Then
                    ListView1.Items(NumRows).SubItems(3).Text = "MEAN DIFFERENCE"
                Else
                    ListView1.Items(NumRows).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, "MEAN DIFFERENCE"))
                End If

                If ListView1.Items(NumRows).SubItems.Count > 4 Then
                    ListView1.Items(NumRows).SubItems(4).Text = ""
                Else
                    ListView1.Items(NumRows).SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, ""))
                End If

                If ListView1.Items(NumRows).SubItems.Count > 5 Then
                    ListView1.Items(NumRows).SubItems(5).Text = ""
                Else
                    ListView1.Items(NumRows).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, ""))
                End If

                If ListView1.Items(NumRows).SubItems.Count > 6 Then
                    ListView1.Items(NumRows).SubItems(6).Text = ""
                Else
                    ListView1.Items(NumRows).SubItems.Insert(6, New ListViewItem.ListViewSubItem(Nothing, ""))
                End If

                If ListView1.Items(NumRows).SubItems.Count > 7 Then
                    ListView1.Items(NumRows).SubItems(7).Text = Fmt(SumNewEl, "###0.00000")
                Else
                    ListView1.Items(NumRows).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, Fmt(SumNewEl, "###0.00000")))
                End If

                WindowWidth = 900

            Case "Discrepancy" 'Show the comparison of the various fields from both files and the option for the field to be updated from VERT to W/DESC NEW PROJECT FILE

                Me.Text = "Discrepancies"
                cmdOkay.Text = "Okay"
                NumRows = 0
                '4/6/98 FIX A KNOWN PROBLEM WHERE SETTING MARK MIGHT BE MISSING LEADING ZEROS...
                If Val(Desc.SurfSet) > 0 And Val(Desc.SurfSet) < 10 Then 'Possible missing leading zero?
                    Desc2.SurfSet = Fmt(Desc2.SurfSet, "00") 'Add it.
                End If

                'Initialize the grid
                With Me.ListView1
                    .View = View.Details
                    .Items.Clear()
                    .Columns.Clear()

                    ' This overload is (index, key, text, width); the key is empty and the second
                    ' string is the caption.
                    .Columns.Insert(0, "", "ITEM", 150)
                    .Columns.Insert(1, "", "FILE", 150)
                    .Columns.Insert(2, "", "NGSIDB", 150)
                    .Columns.Insert(3, "", "USE IDB", 75)

                End With

                NumCols = 4
                ReDim ColWidth(NumCols)
                ColWidth(1) = 18
                ColWidth(2) = 18
                ColWidth(3) = 18
                ColWidth(4) = 9

                'Compares the two files...
                Dim NGSID(), VERT() As String

                ' NGSID, VERT and VERT2 are parallel, with 35 entries each, matched by index.
                ' Adding a field means adding it at the same position in all three.
                NGSID = {"UID", "DESIGNATION", "PID", "ALIAS", "COUNTRY", "STATE", "COUNTY NAME", "SAT USE",
                         "SETTING AGENCY", "SETTING DATE", "VM NO.", "RECOVERING AGENCY", "RECOVERY DATE",
                         "CONDITION", "MARKER TYPE", "MAGNETIC CODE", "STABILITY", "SETTING CODE",
                         "SPEC SET PHRASE", "LOGO", "STAMPING", "UDG MARK TYPE", "UDG MAG CODE", "UDG STABILITY",
                         "UDG SET CODE", "UDG SET DATE", "ROD/PIPE DEPTH", "SLEEVE DEPTH", "NAD 83 LAT",
                         "NAD 83 LON", "HORIZ POS SOURCE", "HORIZ POS ORDER", "HORIZ POS TECH", "FPR", "FPR DIST"}

                ' 0 FOOT PRINT ON GROUND
                '1   DISTANCE FROM FPT ON GROUND TO REFERENCE PT OR MARK (SEE SURFACE SPEC. 525)
                ' BLANK  WITHIN REGULATIONS
                ' BLANK  UNDERGROUND WITHIN REGULATIONS

                VERT = {Desc.UID, Desc.Designation, Desc.Pid,
                        Desc.AliasName, Desc.Country, Desc.State,
                        Desc.County, Desc.Satellite, Desc.MonAgcySymbol, Desc.MonDate,
                        Desc.VMNum, Desc.RcvrAgcySymbol, Desc.RcvrDate, Desc.Condition, Desc.SurfMkr, Desc.SurfMag,
                        Desc.StabOver, Desc.SurfSet, Desc.SurfSetPhrase, Desc.LogoAgcyCode, Desc.Stamping, Desc.UdgMkr,
                        Desc.UdgMag, Desc.UdgStab, Desc.UdgSet, Desc.UdgSetDate, Desc.RPDepth, Desc.SleeveDepth, Desc.Latitude,
                        Desc.Longitude, Desc.HSource, Desc.HOrder, Desc.HTech, Desc.RFP, Desc.RFPHeight}

                Dim VERT2() As String

                VERT2 = {Desc2.UID, Desc2.Designation, Desc2.Pid,
                        Desc2.AliasName, Desc2.Country, Desc2.State,
                        Desc2.County, Desc2.Satellite, Desc2.MonAgcySymbol, Desc2.MonDate,
                        Desc2.VMNum, Desc2.RcvrAgcySymbol, Desc2.RcvrDate, Desc2.Condition, Desc2.SurfMkr, Desc2.SurfMag,
                        Desc2.StabOver, Desc2.SurfSet, Desc2.SurfSetPhrase, Desc2.LogoAgcyCode, Desc2.Stamping, Desc2.UdgMkr,
                        Desc2.UdgMag, Desc2.UdgStab, Desc2.UdgSet, Desc2.UdgSetDate, Desc2.RPDepth, Desc2.SleeveDepth, Desc2.Latitude,
                        Desc2.Longitude, Desc2.HSource, Desc2.HOrder, Desc2.HTech, Desc2.RFP, Desc2.RFPHeight}

                ' Values are compared after RemNull and Trim, but displayed only trimmed. Each
                ' differing field adds a row with USE IDB defaulting to "NO".
                For j = LBound(VERT) To UBound(VERT)
                    '1/14/2014 CHANGED TO REMNULL FUNCTION TO DEAL WITH MISSING NULL AT END OF RECORD
                    If Trim(RemNull(VERT(j))) <> Trim(RemNull(VERT2(j))) Then
                        ' Inserting at NumRows appends, because NumRows equals the rows added so
                        ' far.
                        ListView1.Items.Insert(NumRows, NGSID(j))

                        If ListView1.Items(NumRows).SubItems.Count > 1 Then
                            ListView1.Items(NumRows).SubItems(1).Text = Trim(VERT(j))
                        Else
                            ListView1.Items(NumRows).SubItems.Add(Trim(VERT(j)))
                        End If

                        If ListView1.Items(NumRows).SubItems.Count > 2 Then
                            ListView1.Items(NumRows).SubItems(2).Text = Trim(VERT2(j))
                        Else
                            ListView1.Items(NumRows).SubItems.Add(Trim(VERT2(j)))
                        End If

                        If ListView1.Items(NumRows).SubItems.Count > 3 Then
                            ListView1.Items(NumRows).SubItems(3).Text = "NO"
                        Else
                            ListView1.Items(NumRows).SubItems.Add("NO")
                        End If

                        NumRows = NumRows + 1
                    End If
                Next j

                WindowWidth = 573

            Case "RenumberSSN" 'Change the SSNum in the desc file to match the 'new' value

                Me.Text = "Renumber SSN"
                cmdOkay.Text = "Save"
                ' The record length for random access is the size of the Desc structure, so it
                ' must match the file's record layout.
                DescTotLen = Len(Desc)
                iFile = FreeFile()

                NumRows = 0

                'Open the file
                FileOpen(iFile, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Default, DescTotLen)

                ' If the file is shorter than one record, T stays 0 and the loop below adds no
                ' rows.
                If LOF(iFile) >= DescTotLen Then
                    T = FileSystem.LOF(iFile) \ DescTotLen
                End If

                'Initialize the grid

                With Me.ListView1
                    .View = View.Details
                    .Items.Clear()
                    .Columns.Clear()
                    .Columns.Add("RECORD", 60)
                    .Columns.Add("DESIGNATION", 300)
                    .Columns.Add("OLD SSN", 70)
                    .Columns.Add("NEW SSN", 70)
                End With

                NumCols = 4

                ReDim ColWidth(NumCols)
                ColWidth(1) = 10
                ColWidth(2) = 40
                ColWidth(3) = 11
                ColWidth(4) = 11

                ' Record 1 is skipped, so record i lands at row i-2, the same mapping cmdOkay uses
                ' when writing back.
                For i = 2 To T
                    FileGet(iFile, Desc, i)

                    ' The record number is padded to four digits so text sorting keeps numeric
                    ' order, for example "0002" before "0010".
                    ListView1.Items.Add(i.ToString("0000"))
                    ListView1.Items(i - 2).SubItems.Add(Trim(Desc.Designation))
                    ' Each row gets only two sub-items, so the NEW SSN column stays absent until a
                    ' value is entered; cmdOkay relies on that to find renumbered rows.
                    ListView1.Items(i - 2).SubItems.Add(Desc.SSNum)

                    NumRows += 1

                Next i

                FileClose(iFile)

                WindowWidth = 590

        End Select

        ' Example: 10 rows give (10+4)*25 = 350 pixels of height; the result is capped at the
        ' primary screen height.
        intNewEl = (NumRows + 4) * 25 'SET SIZE OF WINDOW

        If intNewEl < Screen.PrimaryScreen.Bounds.Height Then
            Me.Height = intNewEl
        Else
            Me.Height = Screen.PrimaryScreen.Bounds.Height
        End If

        ' The width comes from the mode's fixed WindowWidth and is capped at the primary screen
        ' width.
        If WindowWidth < Screen.PrimaryScreen.Bounds.Width Then
            Me.Width = WindowWidth
        Else
            Me.Width = Screen.PrimaryScreen.Bounds.Width
        End If

        Exit Sub

Err_SetUpForm:
        FileClose()
        MsgBox(Err.Description, MsgBoxStyle.Critical, My.Application.Info.Title)
        SaveErrorInfo(Err.Description, line, Me.Name, "SetUpForm")
    End Sub

    Private Sub listview1_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Dim sender As ColumnHeader = ListView1.Columns.Item(eventArgs.Column)
        Dim i As Short

        '10/10/10 ADDED THIS ROUTINE TO SELECT ALL THE VALUES SO THEY CAN BE RENUMBERED IN LARGE BLOCKS...
        On Error Resume Next

        ' Errors are ignored throughout this handler. The clicked column index is not used, so
        ' every header behaves the same.
        Select Case strFunction
            Case "ChgElev"
                'LEAVE BLANK FOR NOW...

            Case "Discrepancy"
                ' The first click sets every row to YES and the next sets them all to NO.
                ' Individual row toggles do not update blnAllYes.
                If blnAllYes = False Then
                    For i = 0 To NumRows - 1

                        If ListView1.Items(i).SubItems.Count > 3 Then
                            ListView1.Items(i).SubItems(3).Text = "YES"
                        Else
                            ListView1.Items(i).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, "YES"))
                        End If
                    Next

                    blnAllYes = True
                Else
                    For i = 0 To NumRows - 1

                        If ListView1.Items(i).SubItems.Count > 3 Then
                            ListView1.Items(i).SubItems(3).Text = "NO"
                        Else
                            ListView1.Items(i).SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, "NO"))
                        End If
                    Next

                    blnAllYes = False
                End If

            Case Else
                'SORT:

                ListView1.Sort()

                If ListView1.Sorting = SortOrder.Descending Then
                    ListView1.Sorting = SortOrder.Ascending
                Else
                    ListView1.Sorting = SortOrder.Descending
                End If

        End Select

    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Dim PID As String = ""
        Dim NewEl As Double
        ' Keeps its value across calls, so choosing the same row again does nothing until another
        ' row has been selected.
        Static intLastItem As Short = -1
        Dim dbNewEl, Diff, SumNewEl, TempEl As Double
        Dim i As Short
        Dim shtNewSSN As Short
        Dim shtLineItem As Short

        ' Errors are skipped line by line, for example a missing sub-item or an out-of-range
        ' InputBox value.
        On Error Resume Next

        ' Changing the selection first fires this event with nothing selected; that call returns
        ' here.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        shtLineItem = ListView1.SelectedIndices(0)

        If shtLineItem = intLastItem Then Exit Sub '8-21-2018 REMOVE DUPLICATE EVENT...

        intLastItem = shtLineItem


        Select Case strFunction
            Case "ChgElev"
                '8-12-13 ADDED CODE THAT CHANGES ALL ELEVATIONS IF A BM EL IS CHANGED IN THE LISTVIEW...
                If Trim(ListView1.Items(shtLineItem).SubItems(6).Text) = "" Then Exit Sub
                ' Diff shifts every NEW elevation so that the clicked row's NEW equals its DES
                ' FILE value. Example: HGZ 100.00000 and DES 100.05000 give Diff 0.05, and a row
                ' with HGZ 120.00000 becomes 120.05000.
                Diff = Val(ListView1.Items(shtLineItem).SubItems(6).Text) - Val(ListView1.Items(shtLineItem).SubItems(4).Text)

                'FIGURE OUT THE ADJUSTMENT AND CHANGE ALL ELEVATIONS, ESPECIALLY USEFUL FOR LINES WITH MULTIPLE SETMARKS...

                For i = 0 To NumRows - 1

                    TempEl = Val(ListView1.Items(i).SubItems(4).Text)
                    NewEl = TempEl + Diff

                    'UPDATE THE VALUES IN THE LISTVIEW...
                    If ListView1.Items(i).SubItems.Count > 5 Then
                        ListView1.Items(i).SubItems(5).Text = Fmt(NewEl, "###0.00000")
                    Else
                        ListView1.Items(i).SubItems.Insert(5, New ListViewItem.ListViewSubItem(Nothing, Fmt(NewEl, "###0.00000")))
                    End If

                    ' A DES FILE value that is blank or exactly 0 is treated as absent and left
                    ' out of the sum.
                    If Val(ListView1.Items(i).SubItems(6).Text) <> 0 Then 'CHECK THAT THE DESCRIPTION HAS A VALUE.
                        dbNewEl = NewEl - Val(ListView1.Items(i).SubItems(6).Text)

                        'SAVE DIFFERENCE BETWEEN CORRECTED ELEV AND ORIGINAL DESC ELEV 
                        If ListView1.Items(i).SubItems.Count > 7 Then
                            ListView1.Items(i).SubItems(7).Text = Fmt(dbNewEl, "###0.00000")
                        Else
                            ListView1.Items(i).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, Fmt(dbNewEl, "###0.00000")))
                        End If

                        SumNewEl = SumNewEl + dbNewEl
                    Else
                        If ListView1.Items(i).SubItems.Count > 7 Then
                            ListView1.Items(i).SubItems(7).Text = ""
                        Else
                            ListView1.Items(i).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, ""))
                        End If
                    End If
                Next i

                If ListView1.Items(i).SubItems.Count > 7 Then
                    ' A DES FILE value can only come from a row counted in NumBms, so the divisor
                    ' is at least 1 whenever this line is reached.
                    ListView1.Items(i).SubItems(7).Text = Fmt(SumNewEl / NumBms, "###0.00000")
                Else
                    ListView1.Items(i).SubItems.Insert(7, New ListViewItem.ListViewSubItem(Nothing, Fmt(SumNewEl / NumBms, "###0.00000")))
                End If

                blnChanged = True
                Exit Sub

            Case "Discrepancy"
                ' Each row click flips that row's USE IDB cell between NO and YES.
                If ListView1.SelectedItems(0).SubItems(3).Text = "NO" Then
                    ListView1.SelectedItems(0).SubItems(3).Text = "YES"
                Else
                    ListView1.SelectedItems(0).SubItems(3).Text = "NO"
                End If

            Case "RenumberSSN"
                ' SubItems(1) is the designation, which is used only in the prompt text.
                PID = ListView1.SelectedItems(0).SubItems(1).Text
                ' Blank or non-numeric input gives 0, which leaves the row unchanged. Values over
                ' 32767 overflow, and the error is skipped, so nothing changes.
                shtNewSSN = CShort(Val(InputBox("Enter new SSN for " & PID & " :", My.Application.Info.Title)))

                If shtNewSSN > 0 Then
                    If ListView1.SelectedItems(0).SubItems.Count > 3 Then
                        ' Example: an entry of 7 is stored as "0007".
                        ListView1.SelectedItems(0).SubItems(3).Text = shtNewSSN.ToString("0000")
                    Else
                        ListView1.SelectedItems(0).SubItems.Add(Fmt(shtNewSSN, "0000"))
                    End If
                End If

        End Select

    End Sub
End Class
