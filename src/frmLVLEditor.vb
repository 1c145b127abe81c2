' Shows one fixed-width leveling record as a two-column grid of labelled fields, lets the user
' edit it, then rebuilds the record text from the edited cells. A caller passes the line and its
' number to SetUpForm, which takes the first character as the record type, slices each field into
' its own row and chooses a per-row key set string; the form is then shown and the caller reads
' the result from Tag. Row 0 holds the record number and type, and both cmdSave_Click and
' DGV1_CellEndEdit recover the type from the last character of that row's second cell. While a
' value is typed, each key press is checked against its row's key set character, and finishing
' certain cells fills or converts neighbouring ones. Saving trims every field, reassembles the
' line in the column layout SetUpForm reads, and puts it right-trimmed into Tag; Exit, Escape and
' a failed save leave Tag empty.
Imports System.Windows.Forms.DataGridViewCell
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Results go back through the form's own Tag, which is set just before Close: the rebuilt record
''' after a save, or an empty string otherwise, so Tag must be read from this instance after it
''' closes.
''' </summary>
Friend Class frmlvlEditor

    ' Add error box to grid display - Rev 3.6.8564
    ' Prevent user from moving focus in grid then leaving form - Rev 3.6.8576
    ' Edit bench mark on TSIF lines - Rev 4.3.8701
    'Edit entry for double scale heights
    Private blnDoubleScale As Boolean
    ''' <summary>
    ''' Set when the grid's text box sees a Space key-down; the KeyPress that follows copies it into
    ''' Handled, then clears it.
    ''' </summary>
    Private blnFlag As Boolean
    ''' <summary>
    ''' True when an S record carries observation times; SetUpForm decides it from the loaded text,
    ''' and cmdSave_Click can also switch it on. It chooses between writing the two times and
    ''' writing 16 blanks.
    ''' </summary>
    Private blnObsTime As Boolean
    Private intLastCol As Integer
    ''' <summary>
    ''' Row of the cell most recently left, recorded in DGV1_CellLeave so btnKeybd_Click still knows
    ''' which field to edit after the button has taken focus.
    ''' </summary>
    Private intLastRow As Integer
    Private ReadOnly intStringLength As Integer
    ''' <summary>
    ''' Count of field rows for the current record type, not counting the header row; SetUpForm uses
    ''' it only to size the form.
    ''' </summary>
    Private NumItems As Short

    Private ReadOnly ctlControlHadFocus As Control
    Private ReadOnly comboBoxCell As DataGridViewComboBoxCell = New DataGridViewComboBoxCell() 'Rev 5.0
    Private ReadOnly comboBoxCell2 As DataGridViewComboBoxCell = New DataGridViewComboBoxCell() 'Rev 5.0
    Public strFileName As String 'Rev 5.0
    ''' <summary>
    ''' One character per field row, read by TextBox_KeyPress with the row index as a 1-based
    ''' position: digits give a key set number directly, and T, E, W, H and F map to 10 through 14.
    ''' </summary>
    Public strKeySet As String 'Rev 5.0
    Public intEditRow As Integer 'Rev 5.0

    ''' <summary>
    ''' Must run before the form is shown, since it builds every grid row and sets strKeySet,
    ''' blnDoubleScale and blnObsTime. Fields are fixed columns, 1-based as Mid expects; for example
    ''' the B record's designation is characters 16-40 and its temperature 42-46.
    ''' </summary>
    Public Sub SetUpForm(ByRef Record As String, ByRef RecNum As Integer)

        'CR14867 BBK-If recordtype is blank ask user for record type.
        Dim strMessage As String = ""
        Dim strRecType As String = ""
        ' The current date and time are captured once as fallbacks: an R record with a blank date
        ' gets the date, an X record with a blank ending time gets the time.
        Dim strTimeStamp As String = Format((Now), "yyMMdd")
        Dim strTime As String = Format((Now), "HHmm")
        Const ROW1 As Integer = 1

On Error GoTo Vert_Err

        ' A record starting with a space prompts for a type; an empty or blank answer exits before
        ' the grid is touched or the form resized.
        strRecType = UCase(Strings.Left(Record, 1))
        If strRecType = " " Then
        strRecType = UCase(InputBox("Record type blank." & vbNewLine & "Enter record type:", My.Application.Info.Title, ""))
            If Trim(strRecType) = "" Then Exit Sub
        End If
    'Determine number of decimal places in state plane coordinates
    If Mid(Record, 63, 1) = "." And Mid(Record, 71, 1) = "." Then
        blnDoubleScale = True
    ElseIf Mid(Record, 79, 1) = "." And Mid(Record, 87, 1) = "." Then
        blnDoubleScale = True
    Else
        blnDoubleScale = False
    End If
    'Determine if observed time is populated
    If IsNumeric(Mid(Record, 62, 4)) And IsNumeric(Mid(Record, 71, 4)) Then
        blnObsTime = True
    Else
        blnObsTime = False
    End If
        ' The grid is rebuilt from scratch so rows from an earlier record never remain; the
        ' header's second cell ends in the type letter that the save and cell-edit code read back.
        DGV1.Rows.Clear()
        DGV1.Rows.Add("Record Number = " & RecNum.ToString, "Record Type = " & strRecType)
    Select Case strRecType
            Case "A" 'Agency Record
        Me.Text = "Agency Record"
            NumItems = 1
        DGV1.Rows.Add("Agency Name", Mid(Record, 3, 78))
        ' ROW1 is the first field row, just below the header, and only the A record's field gets a
        ' tooltip.
        DGV1.Rows(ROW1).Cells(1).ToolTipText = "Name of the agency doing the work"
        strKeySet = "30000000000000000"
            Case "B" 'Begin Section Record
        Me.Text = "Begin Section Record"
            NumItems = 15 '15 Rev 5.0
        ' Each B field follows the one before with a single separator column between, the same
        ' spacing cmdSave_Click writes back: observer 3-5, blank 6, recorder 7-9.
        DGV1.Rows.Add("Observer's Initials (aaa)", Mid(Record, 3, 3))
        DGV1.Rows.Add("Recorder's Initials (aaa)", Mid(Record, 7, 3))
        DGV1.Rows.Add("Survey Point Number (nnnn)", Mid(Record, 11, 4))
        DGV1.Rows.Add("Designation", Mid(Record, 16, 25))
        DGV1.Rows.Add("Temperature (nnn.n)", Mid(Record, 42, 5))
        DGV1.Rows.Add("Wind Indicator (0,1,2)", Mid(Record, 48, 1))
        DGV1.Rows.Add("Sun Indicator (0,1,2)", Mid(Record, 50, 1))
        DGV1.Rows.Add("Time (hhmm)", Mid(Record, 52, 4))
        DGV1.Rows.Add("Date (yymmdd)", Mid(Record, 57, 6))
        DGV1.Rows.Add("Rod On Mark (1, 2)", Mid(Record, 64, 1))
        DGV1.Rows.Add("Inst Ht-meters (n.nn)", Mid(Record, 66, 4))
        DGV1.Rows.Add("Lower Probe Ht-meters (n.n)", Mid(Record, 71, 3))
        DGV1.Rows.Add("Upper Probe Ht-meters (n.n)", Mid(Record, 75, 3))
        DGV1.Rows.Add("Source of Temps (P,O)", Mid(Record, 79, 1))
        DGV1.Rows.Add("Middle Probe Ht-meters (n.n)", Mid(Record, 81, 3))
        strKeySet = "4418200110999490"
            Case "C" 'Collimation Record
        Me.Text = "Collimation Record"
        NumItems = 9
        DGV1.Rows.Add("Inst Code (nnn)", Mid(Record, 3, 3))
        DGV1.Rows.Add("Instrument Serial No.", Mid(Record, 7, 8))
        DGV1.Rows.Add("Time (hhmm)", Mid(Record, 16, 4))
        DGV1.Rows.Add("Date (yymmdd)", Mid(Record, 21, 6))
        DGV1.Rows.Add("Collimation mm/m (sn.nnn) or Sec (0.0S)", Mid(Record, 28, 6))
        DGV1.Rows.Add("Coll Applied? (Y/N)", Mid(Record, 35, 1))
        DGV1.Rows.Add("Temperature (nnn.n)", Mid(Record, 37, 5))
        DGV1.Rows.Add("Temp Scale (F/C)", Mid(Record, 43, 1))
        ' The comment field is the last C field and is written back after trimming without any
        ' width applied.
        DGV1.Rows.Add("Comments", Mid(Record, 45, 35))
        strKeySet = "1311T62W80000000"
        Case "E" 'End Section Record
        Me.Text = "End Section Record"
        NumItems = 15
        DGV1.Rows.Add("Survey Point No. (nnnn)", Mid(Record, 3, 4))
        DGV1.Rows.Add("Designation", Mid(Record, 8, 25))
        DGV1.Rows.Add("Temperature (nn.n)", Mid(Record, 34, 5))
        DGV1.Rows.Add("Wind Indicator (0,1,2)", Mid(Record, 40, 1))
        DGV1.Rows.Add("Sun Indicator (0,1,2)", Mid(Record, 42, 1))
        DGV1.Rows.Add("Time (hhmm)", Mid(Record, 44, 4))
        DGV1.Rows.Add("Number of Setups (nnn)", Mid(Record, 49, 3))
        DGV1.Rows.Add("Stadia Imbalance (nn.nn)", Mid(Record, 53, 5))
        DGV1.Rows.Add("Stadia Distance (nnnn.n)", Mid(Record, 59, 6))
        DGV1.Rows.Add("Elev Diff (snnn.nnnnn)", Mid(Record, 66, 10))
        DGV1.Rows.Add("Mean L Probe Temp (nnn.n)", Mid(Record, 77, 5))
        DGV1.Rows.Add("Mean U Probe Temp (nnn.n)", Mid(Record, 83, 5))
        DGV1.Rows.Add("Field Rejection Code (F)", Mid(Record, 89, 1))
        DGV1.Rows.Add("Ending Rod On Mark (1 or 2)", Mid(Record, 91, 1))
        DGV1.Rows.Add("Mean M Probe Temp (nnn.n)", Mid(Record, 93, 5))
        strKeySet = "182001129222E0200"
        Case "I" 'Instrument
        Me.Text = "Instrument Record"
        NumItems = 16
        DGV1.Rows.Add("Inst BBk Code (nnn)", Mid(Record, 3, 3))
        DGV1.Rows.Add("Inst Serial No. (8 char)", Mid(Record, 7, 8))
        DGV1.Rows.Add("Inst Stadia Factor (nnn)", Mid(Record, 16, 3))
        DGV1.Rows.Add("Inst Stadia Code (F/H)", Mid(Record, 20, 1))
        DGV1.Rows.Add("Rod 1 BBk Code (nnn)", Mid(Record, 22, 3))
        DGV1.Rows.Add("Rod 1 Serial No. (8 char)", Mid(Record, 26, 8))
        DGV1.Rows.Add("Rod 1 Constant (nnn.nn)", Mid(Record, 35, 6))
        DGV1.Rows.Add("Rod 2 BBk Code (nnn)", Mid(Record, 42, 3))
        DGV1.Rows.Add("Rod 2 Serial No. (8 char)", Mid(Record, 46, 8))
        DGV1.Rows.Add("Rod 2 Constant (nnn.nn)", Mid(Record, 55, 6))
        DGV1.Rows.Add("Rod Units (CM, FT, YD) ", Mid(Record, 62, 2))
        DGV1.Rows.Add("Ht Probe (n.nn)", Mid(Record, 65, 4))
        DGV1.Rows.Add("Temperature Scale (F, C)", Mid(Record, 70, 1))
        DGV1.Rows.Add("Time Zone (a)", Mid(Record, 72, 1))
        DGV1.Rows.Add("Order (n)", Mid(Record, 74, 1))
        DGV1.Rows.Add("Class (n)", Mid(Record, 76, 1))
        strKeySet = "131413913949W410"
        Case "L" 'Line Title Information
        NumItems = 1
        Me.Text = "Line Title Information"
        DGV1.Rows.Add("Line Title (78 Char)", Mid(Record, 3, 78))
        strKeySet = "T"
        Case "N" 'Note
        NumItems = 1
        Me.Text = "Note"
        DGV1.Rows.Add("Note (78 Char)", Mid(Record, 3, 78))
        strKeySet = "8"
        Case "O" 'Offsets
        NumItems = 11
        Me.Text = "Offset(s)"
        DGV1.Rows.Add("Backsight Point Number (nnnn)", Mid(Record, 3, 4))
        DGV1.Rows.Add("Backsight Offset (nn.nnnnn)", Mid(Record, 8, 8))
        DGV1.Rows.Add("Number of measurements (nn)", Mid(Record, 17, 2))
        DGV1.Rows.Add("Standard Error mm (n.nn)", Mid(Record, 20, 4))
        DGV1.Rows.Add("(A)bove or (B)elow Datum Pt (a)", Mid(Record, 25, 1))
        DGV1.Rows.Add("Foresight Point Number (nnnn)", Mid(Record, 27, 4))
        DGV1.Rows.Add("Foresight Offset (nn.nnnnn)", Mid(Record, 32, 8))
        DGV1.Rows.Add("Number of Measurements (nn)", Mid(Record, 41, 2))
        DGV1.Rows.Add("Standard Error mm (n.nn)", Mid(Record, 44, 4))
        DGV1.Rows.Add("(A)bove or (B)elow Datum Pt (a)", Mid(Record, 49, 1))
        DGV1.Rows.Add("Comments (29 Char)", Mid(Record, 51, 29))
        strKeySet = "12194191948"

        Case "P" 'Project
        NumItems = 2
        Me.Text = "Project Record"
        DGV1.Rows.Add("Accession Number (Lnnnnn)", Mid(Record, 3, 6))
        DGV1.Rows.Add("Project Title (68 Char)", Mid(Record, 12, 68))
        strKeySet = "38"

        Case "R" 'River Crossing
        NumItems = 8
        Me.Text = "River Crossing"
        DGV1.Rows.Add("Observer's Initials (aaa)", Mid(Record, 3, 3))
        DGV1.Rows.Add("Recorder's Initials (aaa)", Mid(Record, 7, 3))
        DGV1.Rows.Add("SSN Near BM (nnnn)", Mid(Record, 11, 4))
        DGV1.Rows.Add("Designation", Mid(Record, 16, 25))
        DGV1.Rows.Add("SSN Far BM (nnnn)", Mid(Record, 42, 4))
        DGV1.Rows.Add("Designation", Mid(Record, 47, 25))
        DGV1.Rows.Add("Near Side (A or B)", Mid(Record, 73, 1))
        ' A blank R date is replaced by today's date in yyMMdd form, so saving such a record
        ' stamps it with the day of the edit.
        If Trim(Mid(Record, 75, 6)) = "" Then
            DGV1.Rows.Add("Date (YYMMDD)", strTimeStamp)
        Else
            DGV1.Rows.Add("Date (YYMMDD)", Mid(Record, 75, 6))
        End If
        strKeySet = "441T1T41"


        Case "S" 'Setup
        NumItems = 17
        Me.Text = "Setup Record"
        ' S records have no separator after the type letter: the setup number starts at column 2
        ' and the backsight reading follows directly at column 5.
        DGV1.Rows.Add("Setup Number (nnn)", Mid(Record, 2, 3))
        DGV1.Rows.Add("Backsight Rod Reading (nn.nnnnn)", Mid(Record, 5, 8))
        DGV1.Rows.Add("Number of Measurements (nn)", Mid(Record, 14, 2))
        DGV1.Rows.Add("Standard Error mm (n.nn)", Mid(Record, 17, 4))
        DGV1.Rows.Add("Backsight Distance (nn.nn)", Mid(Record, 22, 5))
        DGV1.Rows.Add("Foresight Rod Reading (n.nnnnn)", Mid(Record, 27, 8))
        DGV1.Rows.Add("Number of Measurements (nn)", Mid(Record, 36, 2))
        DGV1.Rows.Add("Standard Error mm (n.nn)", Mid(Record, 39, 4))
        DGV1.Rows.Add("Foresight Distance (nn.nn)", Mid(Record, 44, 5))
        DGV1.Rows.Add("Lower Temperature (nnn.n)", Mid(Record, 50, 5))
        DGV1.Rows.Add("Upper Temperature (nnn.n)", Mid(Record, 56, 5))
        ' The BS and FS times sit at 62 and 71 with three blank columns between them.
        DGV1.Rows.Add("Time of BS Obs (hhmmss)", Mid(Record, 62, 6))
        DGV1.Rows.Add("Time of FS Obs (hhmmss)", Mid(Record, 71, 6))
        ' High-scale readings are 7 characters at 78 and 86, which puts a single-digit reading's
        ' decimal point at 79 and 87, the second pair tested for blnDoubleScale.
        DGV1.Rows.Add("Backsight High Scale (nn.nnnnn)", Mid(Record, 78, 7))
        DGV1.Rows.Add("Foresight High Scale (nn.nnnnn)", Mid(Record, 86, 7))
        DGV1.Rows.Add("Rod Scale Correction (n.nnn)", Mid(Record, 94, 5))
        DGV1.Rows.Add("Middle Probe Temperature (nnn.n)", Mid(Record, 100, 5))
        strKeySet = "19199919999119992"

        Case "T" 'Theodolite
        NumItems = 10
        Me.Text = "Theodolite Record"
        DGV1.Rows.Add("Side (A or B)", Mid(Record, 3, 1))
        DGV1.Rows.Add("JSI (nnn)", Mid(Record, 5, 3))
        DGV1.Rows.Add("NGS Equip Code (nnn)", Mid(Record, 9, 3))
        DGV1.Rows.Add("Serial (xxxxxxxx)", Mid(Record, 13, 8))
        DGV1.Rows.Add("Make (16a)", Mid(Record, 22, 16))
        DGV1.Rows.Add("Model (16x)", Mid(Record, 39, 16))
        DGV1.Rows.Add("Target Sep A (n.nnnnn)", Mid(Record, 56, 7))
        DGV1.Rows.Add("Target Sep B (n.nnnnn)", Mid(Record, 64, 7))
        DGV1.Rows.Add("Near BM to Lower Target El Diff (M)", Mid(Record, 72, 9))
        DGV1.Rows.Add("Near BM to Lower Target Dist (KM)", Mid(Record, 82, 5))
        strKeySet = "4113889922"

        Case "X" 'End River crossing
        NumItems = 7
        Me.Text = "End River crossing"
        ' A blank X ending time is filled with the current time as HHmm.
        If Trim(Mid(Record, 3, 4)) = "" Then
            DGV1.Rows.Add("Ending Time (nnnn)", strTime)
        Else
            DGV1.Rows.Add("Ending Time (nnnn)", Mid(Record, 3, 4))
        End If
        DGV1.Rows.Add("Ending Temp (nnn.n)", Mid(Record, 8, 5))
        DGV1.Rows.Add("Temp Units (C or F)", Mid(Record, 14, 1))
        DGV1.Rows.Add("Wind Code (0-2)", Mid(Record, 16, 1))
        DGV1.Rows.Add("Sun Code (0-2)", Mid(Record, 18, 1))
        DGV1.Rows.Add("Lower Target to near BM El Diff (M)", Mid(Record, 20, 9))
        DGV1.Rows.Add("Lower Target to near BM Dist (KM)", Mid(Record, 30, 5))
        strKeySet = "12W0022"
        Case "Z" 'Zenith Record
        NumItems = 9
        Me.Text = "Zenith Record"
        DGV1.Rows.Add("Instrument Side (A/B)", Mid(Record, 3, 1))
        DGV1.Rows.Add("Sight (BS/FS)", Mid(Record, 5, 2))
        DGV1.Rows.Add("Target Separation (0.00000)", Mid(Record, 8, 7))
        DGV1.Rows.Add("Set (nn)", Mid(Record, 16, 2))
        DGV1.Rows.Add("Time (HHMM)", Mid(Record, 19, 4))
        DGV1.Rows.Add("Upper Mean Zen (DD MM SS.s)", Mid(Record, 24, 10))
        DGV1.Rows.Add("Spread (SS.s)", Mid(Record, 35, 4))
        DGV1.Rows.Add("Lower Mean Zen (DD MM SS.s)", Mid(Record, 40, 10))
        DGV1.Rows.Add("Spread (SS.s)", Mid(Record, 51, 4))
        strKeySet = "449119999"
    End Select

        ' Height grows 22 pixels per field row over a fixed 233; a 15-field B record gives 15 * 22
        ' + 233 = 563.
        Me.Height = (NumItems * 22) + 233

Exit Sub
' A failure while loading is shown and logged; FileClose with no arguments closes every file
' opened through FileOpen.
Vert_Err: 
    FileClose()
    MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    SaveErrorInfo((Err.Description), strMessage, Me.Name, "SetUpForm")
End Sub

    Private Sub cmdExit_Click(ByVal Sender As Object, ByVal e As EventArgs) _
        Handles cmdExit.Click

        Tag = ""    'Return Value
        ' Close on a modal form only hides it, so the instance and its Tag stay for the caller to read.
        Close()      'Hide the form
    End Sub

    ''' <summary>
    ''' Rebuilds the record line from the grid. Each branch first trims every field cell in place,
    ''' so the grid also shows the trimmed text, then joins the fields with single spaces, passing
    ''' text fields to Fmt3 with their column width and numbers to Fmt with a pattern, so the output
    ''' follows the layout SetUpForm reads.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal Sender As Object, ByVal e As EventArgs) _
        Handles cmdSave.Click

    Dim intI As Short
    Dim strRecord As String = ""
    Dim strMessage = ""
    Dim strRecType As String = ""

'CR 20178 - Melvolio shows all zeros after saving an edited elevation record
On Error GoTo Vert_Err

        ' The type comes from the header row's last character, not from a field; a letter that
        ' matches no branch leaves strRecord empty, so Tag becomes an empty string.
        strRecType = Strings.Right(DGV1.Rows.Item(0).Cells(1).Value, 1)
        Select Case strRecType
            Case "A"
            DGV1.Rows.Item(1).Cells(1).Value = Trim(CType(DGV1.Rows(1).Cells(1).Value, String))
            strRecord = strRecType & " " & Fmt3(DGV1.Rows.Item(1).Cells(1).Value, 78)
            Case "B"
            For intI = 1 To 15
                DGV1.Rows.Item(intI).Cells(1).Value = Trim(CType(DGV1.Rows(intI).Cells(1).Value, String))
            Next
            ' The widths and patterns here mirror the B slices in SetUpForm: Fmt3 widths 3, 3, 25,
            ' 1, 1, 4, 6, 1 and 1 match the Mid lengths there, and the numeric fields take their
            ' patterns from the row labels.
            strRecord = strRecType & " " & Fmt3(DGV1.Rows.Item(1).Cells(1).Value, 3) & " " & Fmt3(DGV1.Rows.Item(2).Cells(1).Value, 3) & " " &
                        Fmt(DGV1.Rows.Item(3).Cells(1).Value, "###0") & " " & Fmt3(DGV1.Rows.Item(4).Cells(1).Value, 25) & " " &
                        Fmt(DGV1.Rows.Item(5).Cells(1).Value, "##0.0") & " " & Fmt3(DGV1.Rows.Item(6).Cells(1).Value, 1) & " " &
                        Fmt3(DGV1.Rows.Item(7).Cells(1).Value, 1) & " " & Fmt3(DGV1.Rows.Item(8).Cells(1).Value, 4) & " " &
                        Fmt3(DGV1.Rows.Item(9).Cells(1).Value, 6) & " " & Fmt3(DGV1.Rows.Item(10).Cells(1).Value, 1) & " " &
                        Fmt(DGV1.Rows.Item(11).Cells(1).Value, "0.00") & " " & Fmt(DGV1.Rows.Item(12).Cells(1).Value, "0.0") & " " &
                        Fmt(DGV1.Rows.Item(13).Cells(1).Value, "0.0") & " " & Fmt3(DGV1.Rows.Item(14).Cells(1).Value, 1) & " " &
                        Fmt(DGV1.Rows.Item(15).Cells(1).Value, "0.0")

            Case "C"
            For intI = 1 To 9
                    DGV1.Rows.Item(intI).Cells(1).Value = Trim(CType(DGV1.Rows(intI).Cells(1).Value, String))
            Next

                ' Comments, the last C field, are appended as typed after trimming, without Fmt3.
                strRecord = strRecType & " " & Fmt3(DGV1.Rows.Item(1).Cells(1).Value, 3) & " " & Fmt3(DGV1.Rows.Item(2).Cells(1).Value, 8) & " " &
                        Fmt3(DGV1.Rows.Item(3).Cells(1).Value, 4) & " " & Fmt3(DGV1.Rows.Item(4).Cells(1).Value, 6) & " " &
                        Fmt(DGV1.Rows.Item(5).Cells(1).Value, "#0.000") & " " & Fmt3(DGV1.Rows.Item(6).Cells(1).Value, 1) & " " &
                        Fmt(DGV1.Rows.Item(7).Cells(1).Value, "##0.0") & " " & Fmt3(DGV1.Rows.Item(8).Cells(1).Value, 1) & " " & DGV1.Rows.Item(9).Cells(1).Value
        Case "E"
            For intI = 1 To 15
                    DGV1.Rows.Item(intI).Cells(1).Value = Trim(CType(DGV1.Rows(intI).Cells(1).Value, String))
            Next
        ' The elevation difference uses ###0.00000, matching the five decimals in its (snnn.nnnnn)
        ' label.
        strRecord = strRecType & " " & Fmt(DGV1.Rows.Item(1).Cells(1).Value, "###0") & " " & Fmt3(DGV1.Rows.Item(2).Cells(1).Value, 25) & " " &
                    Fmt(DGV1.Rows.Item(3).Cells(1).Value, "##0.0") & " " & Fmt3(DGV1.Rows.Item(4).Cells(1).Value, 1) & " " &
                    Fmt3(DGV1.Rows.Item(5).Cells(1).Value, 1) & " " & Fmt3(DGV1.Rows.Item(6).Cells(1).Value, 4) & " " &
                    Fmt(DGV1.Rows.Item(7).Cells(1).Value, "##0") & " " & Fmt(DGV1.Rows.Item(8).Cells(1).Value, "##0.0") & " " &
                    Fmt(DGV1.Rows.Item(9).Cells(1).Value, "###0.0") & " " & Fmt(DGV1.Rows.Item(10).Cells(1).Value, "###0.00000") & " " &
                    Fmt(DGV1.Rows.Item(11).Cells(1).Value, "##0.0") & " " & Fmt(DGV1.Rows.Item(12).Cells(1).Value, "##0.0") & " " &
                    Fmt3(DGV1.Rows.Item(13).Cells(1).Value, 1) & " " & Fmt(DGV1.Rows.Item(14).Cells(1).Value, "0") & " " &
                    Fmt(DGV1.Rows.Item(15).Cells(1).Value, "##0.0")
        Case "I"
            For intI = 1 To 16
                    DGV1.Rows.Item(intI).Cells(1).Value = Trim(CType(DGV1.Rows(intI).Cells(1).Value, String))
            Next
            strRecord = strRecType & " " & Fmt3(DGV1.Rows.Item(1).Cells(1).Value, 3) & " " & Fmt3(DGV1.Rows.Item(2).Cells(1).Value, 8) & " " & Fmt3(DGV1.Rows.Item(3).Cells(1).Value, 3) & " " &
                        Fmt3(DGV1.Rows.Item(4).Cells(1).Value, 1) & " " & Fmt3(DGV1.Rows.Item(5).Cells(1).Value, 3) & " " & Fmt3(DGV1.Rows.Item(6).Cells(1).Value, 8) & " " &
                        Fmt3(DGV1.Rows.Item(7).Cells(1).Value, 6) & " " & Fmt3(DGV1.Rows.Item(8).Cells(1).Value, 3) & " " & Fmt3(DGV1.Rows.Item(9).Cells(1).Value, 8) & " " &
                        Fmt3(DGV1.Rows.Item(10).Cells(1).Value, 6) & " " & Fmt3(DGV1.Rows.Item(11).Cells(1).Value, 2) & " " & Fmt(DGV1.Rows.Item(12).Cells(1).Value, "0.00") & " " &
                        Fmt3(DGV1.Rows.Item(13).Cells(1).Value, 1) & " " & Fmt3(DGV1.Rows.Item(14).Cells(1).Value, 1) & " " & Fmt3(DGV1.Rows.Item(15).Cells(1).Value, 1) & " " &
                        Fmt3(DGV1.Rows.Item(16).Cells(1).Value, 1)
        ' Line titles and notes go out as the trimmed text with no width applied.
        Case "L"
            DGV1.Rows.Item(1).Cells(1).Value = Trim(CType(DGV1.Rows(1).Cells(1).Value, String))
            strRecord = strRecType & " " & DGV1.Rows.Item(1).Cells(1).Value
        Case "N"
            DGV1.Rows.Item(1).Cells(1).Value = Trim(CType(DGV1.Rows(1).Cells(1).Value, String))
            strRecord = strRecType & " " & DGV1.Rows.Item(1).Cells(1).Value
        Case "O"
            For intI = 1 To 11
                DGV1.Rows.Item(intI).Cells(1).Value = Trim(CType(DGV1.Rows(intI).Cells(1).Value, String))
            Next
            strRecord = strRecType & " " & Fmt(DGV1.Rows.Item(1).Cells(1).Value, "###0") & " " & Fmt(DGV1.Rows.Item(2).Cells(1).Value, "#0.00000") & " " &
            Fmt(DGV1.Rows.Item(3).Cells(1).Value, "#0") & " " & Fmt(DGV1.Rows.Item(4).Cells(1).Value, "0.00") & " " & Fmt3(DGV1.Rows.Item(5).Cells(1).Value, 1) & " " &
            Fmt(DGV1.Rows.Item(6).Cells(1).Value, "###0") & " " & Fmt(DGV1.Rows.Item(7).Cells(1).Value, "#0.00000") & " " &
            Fmt(DGV1.Rows.Item(8).Cells(1).Value, "#0") & " " & Fmt(DGV1.Rows.Item(9).Cells(1).Value, "0.00") & " " &
            Fmt3(DGV1.Rows.Item(10).Cells(1).Value, 1) & " " & Fmt3(DGV1.Rows.Item(11).Cells(1).Value, 29)       'Update string to match new format
        Case "P"
            For intI = 1 To 2
                DGV1.Rows.Item(intI).Cells(1).Value = Trim(CType(DGV1.Rows(intI).Cells(1).Value, String))
            Next

            ' The accession number is written 8 wide although it was read 6 wide from column 3, so
            ' the title still starts at column 12 where SetUpForm reads it: type 1, blank 2,
            ' accession 3-10, blank 11.
            strRecord = strRecType & " " & Fmt3(DGV1.Rows.Item(1).Cells(1).Value, 8) & " " & Fmt3(DGV1.Rows.Item(2).Cells(1).Value, 68)

        Case "R"
            For intI = 1 To 8

                DGV1.Rows.Item(intI).Cells(1).Value = Trim(CType(DGV1.Rows(intI).Cells(1).Value, String))
            Next
            strRecord = strRecType & " " & Fmt3(DGV1.Rows.Item(1).Cells(1).Value, 3) & " " & Fmt3(DGV1.Rows.Item(2).Cells(1).Value, 3) & " " & Fmt(DGV1.Rows.Item(3).Cells(1).Value, "###0") & " " & Fmt3(DGV1.Rows.Item(4).Cells(1).Value, 25) & " " &
                        Fmt(DGV1.Rows.Item(5).Cells(1).Value, "###0") & " " & Fmt3(DGV1.Rows.Item(6).Cells(1).Value, 25) & " " & Fmt3(DGV1.Rows.Item(7).Cells(1).Value, 1) & " " & Fmt3(DGV1.Rows.Item(8).Cells(1).Value, 6)

        Case "S"
            'Check to see if obstime is populated
            If Trim(DGV1.Rows.Item(12).Cells(1).Value) <> "" Then blnObsTime = True
            For intI = 1 To 17
                DGV1.Rows.Item(intI).Cells(1).Value = Trim(CType(DGV1.Rows(intI).Cells(1).Value, String))
            Next
        ' No space follows the type, the setup number or the backsight distance, mirroring the S
        ' columns SetUpForm reads: type 1, setup 2, backsight 5, foresight 27 right after the
        ' distance at 22.
        strRecord = strRecType & Fmt(DGV1.Rows.Item(1).Cells(1).Value, "##0") & Fmt(DGV1.Rows.Item(2).Cells(1).Value, "#0.00000") & " " &
                    Fmt(DGV1.Rows.Item(3).Cells(1).Value, "#0") & " " & Fmt(DGV1.Rows.Item(4).Cells(1).Value, "0.00") & " " &
                    Fmt(DGV1.Rows.Item(5).Cells(1).Value, "#0.00") & Fmt(DGV1.Rows.Item(6).Cells(1).Value, "#0.00000") & " " &
                    Fmt(DGV1.Rows.Item(7).Cells(1).Value, "#0") & " " & Fmt(DGV1.Rows.Item(8).Cells(1).Value, "0.00") & " " &
                    Fmt(DGV1.Rows.Item(9).Cells(1).Value, "#0.00") & " " & Fmt(DGV1.Rows.Item(10).Cells(1).Value, "##0.0") & " " &
                    Fmt(DGV1.Rows.Item(11).Cells(1).Value, "##0.0")
            ' Both branches add 16 columns so the later fields keep their place: 1 space, a
            ' 6-character BS time, 3 spaces and a 6-character FS time put the times at 62 and 71
            ' when the fields before them fill columns 1-60.
            If blnObsTime Then
            strRecord = strRecord & " " & Fmt3(DGV1.Rows.Item(12).Cells(1).Value, 6) & "   " &
                        Fmt3(DGV1.Rows.Item(13).Cells(1).Value, 6)
            Else
                strRecord = strRecord & Space(16)
            End If
            ' The high-scale pair also fills 16 columns, a space and a 0.00000 reading twice, so
            ' single-digit readings land at 78 and 86.
            If blnDoubleScale Then
            strRecord = strRecord & " " & Fmt(DGV1.Rows.Item(14).Cells(1).Value, "0.00000") & " " & Fmt(DGV1.Rows.Item(15).Cells(1).Value, "0.00000")
            Else
                strRecord = strRecord & Space(16)
            End If
            ' Rod scale correction and middle probe temperature close the line; the RTrim below
            ' drops any trailing blanks.
            strRecord = strRecord & " " & Fmt(DGV1.Rows.Item(16).Cells(1).Value, "#.###") & " " & Fmt(DGV1.Rows.Item(17).Cells(1).Value, "###.#")

        Case "T"

            For intI = 1 To 10
                DGV1.Rows.Item(intI).Cells(1).Value = Trim(CType(DGV1.Rows(intI).Cells(1).Value, String))
            Next
            ' The JSI and both target separations, formatted to five decimals, are also copied
            ' into strJSI, strATargSep and strBTargSep, which this class does not declare, so
            ' those values outlive the form.
            strJSI = DGV1.Rows.Item(2).Cells(1).Value
            strATargSep = Fmt(DGV1.Rows.Item(7).Cells(1).Value, "0.00000")   'NOV 99
            strBTargSep = Fmt(DGV1.Rows.Item(8).Cells(1).Value, "0.00000")
            strRecord = strRecType & " " & Fmt3(DGV1.Rows.Item(1).Cells(1).Value, 1) & " " & Fmt(DGV1.Rows.Item(2).Cells(1).Value, "000") & " " & Fmt(DGV1.Rows.Item(3).Cells(1).Value, "000") & " " & Fmt3(DGV1.Rows.Item(4).Cells(1).Value, 8) & " " &
                            Fmt3(DGV1.Rows.Item(5).Cells(1).Value, 16) & " " & Fmt3(DGV1.Rows.Item(6).Cells(1).Value, 16) & " " & Fmt(DGV1.Rows.Item(7).Cells(1).Value, "0.00000") & " " & Fmt(DGV1.Rows.Item(8).Cells(1).Value, "0.00000") & " " &
                            Fmt(DGV1.Rows.Item(9).Cells(1).Value, "##0.00000") & " " & Fmt(DGV1.Rows.Item(10).Cells(1).Value, "0.000")

        Case "X"
            For intI = 1 To 7
                    DGV1.Rows.Item(intI).Cells(1).Value = Trim(CType(DGV1.Rows(intI).Cells(1).Value, String))
            Next
            ' Ending time takes the zero-filled pattern 0000 and the elevation difference
            ' ##0.00000, matching the X labels.
            strRecord = strRecType & " " & Fmt(DGV1.Rows.Item(1).Cells(1).Value, "0000") & " " & Fmt(DGV1.Rows.Item(2).Cells(1).Value, "##0.0") &
                        " " & Fmt3(DGV1.Rows.Item(3).Cells(1).Value, 1) & " " & Fmt3(DGV1.Rows.Item(4).Cells(1).Value, 1) & " " &
                        Fmt3(DGV1.Rows.Item(5).Cells(1).Value, 1) & " " & Fmt(DGV1.Rows.Item(6).Cells(1).Value, "##0.00000") & " " & Fmt(DGV1.Rows.Item(7).Cells(1).Value, "0.000")

        Case "Z"
            For intI = 1 To 9
                    DGV1.Rows.Item(intI).Cells(1).Value = Trim(CType(DGV1.Rows(intI).Cells(1).Value, String))
            Next
            ' Zenith means go through Fmt3 at 10 columns as text, since they are DD MM SS.s
            ' strings; set and time use the zero-filled patterns 00 and 0000.
            strRecord = strRecType & " " & Fmt3(DGV1.Rows.Item(1).Cells(1).Value, 1) & " " & Fmt3(DGV1.Rows.Item(2).Cells(1).Value, 2) & " " &
                        Fmt(DGV1.Rows.Item(3).Cells(1).Value, "0.00000") & " " & Fmt(DGV1.Rows.Item(4).Cells(1).Value, "00") & " " &
                        Fmt(DGV1.Rows.Item(5).Cells(1).Value, "0000") & " " & Fmt3(DGV1.Rows.Item(6).Cells(1).Value, 10) & " " &
                        Fmt(DGV1.Rows.Item(7).Cells(1).Value, "00.0") & " " & Fmt3(DGV1.Rows.Item(8).Cells(1).Value, 10) & " " &
                        Fmt(DGV1.Rows.Item(9).Cells(1).Value, "00.0")
        End Select
        'Send strRecord back to calling routine
        Tag = RTrim(strRecord) 'Return string
        Close()      'Hide the form

Exit Sub
Vert_Err:
    ' An empty Tag on this path leaves the caller's line as it was.
    Tag = ""
    MsgBox(Err.Description, , "Save")
        ' The failure is logged under the handler's name after the message is shown.
        SaveErrorInfo(Err.Description, "", Me.Name, "cmdSave.Click")
        Me.Close()
    End Sub

    Private Sub frmLVLEditor_Activated(ByVal Sender As Object, ByVal e As EventArgs) _
        Handles Me.Activated

        ' Refreshed on activation because Insert or Num Lock may have been toggled in another
        ' window.
        ' Where the platform can't report the Insert state (Mono) the error is passed by and
        ' that panel shows "Insert".
        On Error Resume Next
        If Control.IsKeyLocked(Keys.Insert) Then
            ' Panel 1 shows the Insert or Overwrite state and panel 0 Num Lock; frmLVLEditor_KeyUp
            ' repeats the same update after every key.
            StatusBar1.Items(1).Text = "Insert"
        Else
            StatusBar1.Items(1).Text = "Overwrite"
        End If
        If Control.IsKeyLocked(Keys.NumLock) Then
            StatusBar1.Items(0).Text = "Num Lock"
        Else
            StatusBar1.Items(0).Text = ""
        End If
    End Sub

    Private Sub frmLVLEditor_KeyDown(ByVal Sender As Object, ByVal e As KeyEventArgs) _
        Handles Me.KeyDown

        ' Escape cancels exactly like Exit, with an empty Tag; F1 opens the help file in the
        ' application folder at the editing topic.
        If e.KeyCode = Keys.Escape Then
            Tag = "" 'Return Value
            Me.Close()
        ElseIf e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "VertObs.htm#editing_the_bluebook_file")
        ElseIf e.KeyCode = Keys.Enter Then
            ' On the last row Enter sends Tab, moving focus on instead of leaving the user stuck
            ' at the bottom row.
            If DGV1.CurrentRow.Index = DGV1.Rows.Count - 1 Then
                SendKeys.Send("{tab}")
            End If
        End If
    End Sub

    Private Sub frmLVLEditor_Load(ByVal Sender As Object, ByVal e As EventArgs) _
        Handles MyBase.Load
        ' Restores the stored position and size; frmlvlEditor_FormClosing stores them again on
        ' every close, whether the form closes after a save or a cancel.
        LoadFormLocationSize(Me)

    End Sub

    ''' <summary>
    ''' Reacts to a finished edit by filling or converting related cells, chosen by the header's
    ''' type letter and the edited row; Des and GetEquipData supply the looked-up text.
    ''' </summary>
    Private Sub DGV1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DGV1.CellEndEdit
        '* Purpose: Checks for levelogic code conversion and range values
        '-------------------------------------------------------------------
        ' Std levels require RodRead & Height of inst to be recorded in yds
        '  Also Measured Height of inst needs to be recorded in yds
        '-------------------------------------------------------------------

        Dim strRecType As String = ""
        Dim shtCodeNo As Short
        Dim strEquipDesc As String = ""
        Dim intRow As Integer = DGV1.CurrentCell.RowIndex
        Dim intLen As Integer = Len(DGV1.Rows.Item(intRow).Cells(1).Value)
        ' Resume Next takes effect only from here, so a failure reading the row or length above
        ' still raises; below it, a value that won't convert to Short leaves shtCodeNo at 0 and
        ' Des(0) is still called.
        On Error Resume Next ' VB.net does not fail to find the error w/o this
        Dim v As Double
    Select Case Strings.Right(DGV1.Rows.Item(0).Cells(1).Value, 1)
        Case "B"
            ' Editing the survey point number in row 3 writes Des of that number into the
            ' designation row below it.
            If intRow = 3 Then
                shtCodeNo = CType(DGV1.Rows.Item(intRow).Cells(1).Value, Short)
                ' Standard Height of Inst
                DGV1.Rows.Item(4).Cells(1).Value = Des(shtCodeNo)
            End If
        Case "C"
            If intRow = 5 Then
                ' A collimation value ending in S is in arcseconds: Val reads the leading number,
                ' dividing by 206265 seconds per radian gives the angle, and its tangent times
                ' 1000 is mm per metre. Example: 10S gives tan(0.0000485) * 1000, about 0.0485,
                ' formatted with 0.000 as 0.048.
                If Strings.Right(CType(DGV1.Rows.Item(5).Cells(1).Value, String), 1) = "S" Then
                    v = Val(CType(DGV1.Rows.Item(5).Cells(1).Value, String))
                    DGV1.Rows.Item(5).Cells(1).Value = Fmt(Math.Tan(v / 206265) * 1000, "0.000")
                End If
            End If
        Case "E"
            ' In an E record the survey point number is row 1, so its designation goes to row 2.
            If intRow = 1 Then
                'Convert Type of Scale
                shtCodeNo = CType(DGV1.Rows.Item(intRow).Cells(1).Value, Short)
                DGV1.Rows.Item(2).Cells(1).Value = Des(shtCodeNo)
            End If
        Case "R"
            ' R records have two benchmarks: row 3 fills the near designation in row 4, and row 5
            ' fills the far designation in row 6.
            If intRow = 3 Then
                ' Standard Height of Inst
                shtCodeNo = CType(DGV1.Rows.Item(intRow).Cells(1).Value, Short)
                DGV1.Rows.Item(4).Cells(1).Value = Des(shtCodeNo)
            ElseIf intRow = 5 Then
                shtCodeNo = CType(DGV1.Rows.Item(intRow).Cells(1).Value, Short)
                DGV1.Rows.Item(6).Cells(1).Value = Des(shtCodeNo)
            End If
        Case "S"
            ' Edit datafields (Instead of a keyset)
            Dim astrEdit() As String = {"1", "3", "8", "2", "4", "5", "8", "2", "4", "5", "5", "5", "6", "6", "7", "7", "5", "5"}
            If intLen > CType(astrEdit(intRow), Integer) Then Beep()
        Case "T"
            ' Entering the JSI in row 2 looks up its equipment text and fills the code, serial,
            ' make and model rows from it.
            If intRow = 2 Then
                Dim JSI = CInt(Val(CType(DGV1.Rows.Item(2).Cells(1).Value, String)))
                GetEquipData(CShort(JSI), strEquipDesc, strRecType)
                ' Slices of strEquipDesc: columns 67-69 go to the equipment code, 52-59 to the
                ' serial, 4-19 to the make and 22-29 to the model, the model thus 8 characters
                ' wide.
                DGV1.Rows.Item(3).Cells(1).Value = Mid(strEquipDesc, 67, 3)
                DGV1.Rows.Item(4).Cells(1).Value = Mid(strEquipDesc, 52, 8)
                DGV1.Rows.Item(5).Cells(1).Value = Mid(strEquipDesc, 4, 16)
                DGV1.Rows.Item(6).Cells(1).Value = Mid(strEquipDesc, 22, 8)
            End If

    End Select

    End Sub

    Private Sub frmLVLEditor_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        On Error Resume Next
        If Control.IsKeyLocked(Keys.Insert) Then
            StatusBar1.Items(1).Text = "Insert"
        Else
            StatusBar1.Items(1).Text = "Overwrite"
        End If
        If Control.IsKeyLocked(Keys.NumLock) Then
            StatusBar1.Items(0).Text = "Num Lock"
        Else
            StatusBar1.Items(0).Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The column and row are kept because clicking btnKeybd moves focus off the grid before its
    ''' handler runs.
    ''' </summary>
    Private Sub DGV1_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DGV1.CellLeave
        intLastCol = DGV1.CurrentCell.ColumnIndex
        intLastRow = DGV1.CurrentCell.RowIndex
    End Sub
    Private Sub DataGridView1_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DGV1.EditingControlShowing

        ' Only value-column text boxes get the key filters; combo box editors are left alone.
        If DGV1.CurrentCell.ColumnIndex = 1 And (Not e.Control Is Nothing) Then
            If TypeOf e.Control Is ComboBox Then
            Else
                Dim tb As TextBox = CType(e.Control, TextBox)
                ' The grid reuses one TextBox editing control across cells, so the handlers are
                ' removed before being added; without that each edit would attach another copy and
                ' every key would be handled several times.
                RemoveHandler tb.KeyDown, AddressOf TextBox_KeyDown
                RemoveHandler tb.KeyPress, AddressOf TextBox_KeyPress
                AddHandler tb.KeyDown, New KeyEventHandler(AddressOf TextBox_KeyDown)
                AddHandler tb.KeyPress, New KeyPressEventHandler(AddressOf TextBox_KeyPress)
            End If
        End If
    End Sub
    Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs)
        ' KeyDown arrives before KeyPress for the same key, so this flag is ready when
        ' TextBox_KeyPress runs.
        If e.KeyCode = Keys.Space Then
            blnFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Looks up the current row's key set character and passes its number to CheckKeyPress; a
    ''' character other than a digit or T, E, W, H, F gives 0 through Val. Example: a B record's row
    ''' 5 (temperature) reads the 5th character of 4418200110999490, which is 2.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim intRow As Integer = DGV1.CurrentRow.Index
        Dim intKeySet As Integer = CInt(Val(Mid(strKeySet, intRow, 1)))
        If Mid(strKeySet, intRow, 1) = "T" Then intKeySet = 10
        If Mid(strKeySet, intRow, 1) = "E" Then intKeySet = 11
        If Mid(strKeySet, intRow, 1) = "W" Then intKeySet = 12
        If Mid(strKeySet, intRow, 1) = "H" Then intKeySet = 13
        If Mid(strKeySet, intRow, 1) = "F" Then intKeySet = 14
        CheckKeyPress(e, CShort(intKeySet))
        ' Handled ends up equal to blnFlag, true after a Space key-down, and the flag is then
        ' cleared for the next key.
        e.Handled = blnFlag
        blnFlag = False
    End Sub

    Private Sub frmlvlEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormLocationSize(Me)

    End Sub

    ''' <summary>
    ''' Edits the last-left value cell in the keyboard dialog: the cell text is loaded into
    ''' txtEntry, the dialog is shown modally, and whatever dlgKeyBd leaves in its Tag becomes the
    ''' cell's new value.
    ''' </summary>
    Private Sub btnKeybd_Click(sender As Object, e As EventArgs) Handles btnKeybd.Click
        dlgKeyBd.Tag = 4
        dlgKeyBd.txtEntry.Text = CType(DGV1.Rows.Item(intLastRow).Cells(1).Value, String)
        dlgKeyBd.ShowDialog(Me)
        ' Selecting the cell puts the grid's highlight back on the field being written before its
        ' value changes.
        DGV1.Rows.Item(intLastRow).Cells(1).Selected = True
        DGV1.Rows.Item(intLastRow).Cells(1).Value = dlgKeyBd.Tag
    End Sub
End Class
