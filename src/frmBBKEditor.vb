''' <summary>
''' Edits one fixed-column record of a level-survey observation file in a two-column grid of labels
''' and values. SetUpForm takes the two-character type at columns 8-9 and cuts the record into
''' labelled rows, and cmdSave rebuilds the line column by column in the same layout, so the two
''' Select Case blocks must stay in step. Row 0 always carries the record number and type, and field
''' rows start at index 1, so row n is the nth field of the layout. The result goes back through
''' Tag: the rebuilt line after Save, or an empty string after Exit, Escape or a save error. While a
''' value cell is edited, each keystroke is screened by CheckKeyPress with a key class taken from
''' the row's character in strKeySet, which SetUpForm sets per layout.
''' </summary>
Friend Class frmBBKEditor
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Set when Space goes down in the value editor, and cleared after each key press has been
	''' screened.
	''' </summary>
	Private blnFlag As Boolean
	''' <summary>
	''' Count of field rows in the current layout, not counting row 0. SetUpForm uses it to size the
	''' form, and 0 means no fields were laid out.
	''' </summary>
	Private NumItems As Short
	''' <summary>
	''' Path of the file being edited. When it equals SupportFilePath followed by rods.dat, type 22
	''' records use the longer rods layout on both load and save, so it must be set before SetUpForm
	''' runs.
	''' </summary>
	Public strFileName As String
	''' <summary>
	''' Holds one character per field row, starting with row 1, that names the key class
	''' CheckKeyPress applies to that row. Digits give their own value, and the letters T, E, W, H
	''' and F give 10 to 14.
	''' </summary>
	Private strKeySet As String

	''' <summary>
	''' Rebuilds the grid from one record line. Every layout assumes the same frame that cmdSave
	''' writes: columns 1-6 hold the record number, 8-9 hold the type, and fields begin at column
	''' 11. Each field row is a label plus Mid(Record, start, width), so a short record gives short
	''' or empty cells rather than an error.
	''' </summary>
	Public Sub SetUpForm(ByRef Record As String)

		Dim strRecTyp As String
		strRecTyp = ""
		On Error GoTo ErrorHandler
		' Mid is 1-based, so this takes characters 8 and 9. UCase lets a lower-case type match the
		' Case labels.
		strRecTyp = UCase(Mid(Record, 8, 2))
		If strRecTyp = "  " Then
			' Two blanks mean the type was never filled in. The typed reply is used as the type
			' for this display only, and a blank or cancelled reply returns before the grid is
			' cleared, so the previous contents stay.
			strRecTyp = UCase(InputBox("Record type blank." & vbCrLf & "Enter record type:", My.Application.Info.Title))
			If Trim(strRecTyp) = "" Then Exit Sub
		End If

		' Row 0 is the header row. cmdSave reads the number back from column 0 after its
		' 16-character label, and the type from the last two characters of column 1.
		DGV1.Rows.Clear()
		DGV1.Rows.Add("Record Number = " & Microsoft.VisualBasic.Left(Record, 6), "Record Type = " & strRecTyp)
		Select Case strRecTyp
			' For type 10 the fields cover columns 11-76 and 78-80. Column 77 is not shown, and
			' cmdSave writes a blank there.
			Case "10"
				Me.Text = "Line Information"
				NumItems = 16
				DGV1.Rows.Add("Accession Number (Lnnnnn)", Mid(Record, 11, 8))
				' Tooltips are set by row index right after each Add, so each index must match the
				' row just added. Inserting a field earlier in a layout shifts every later index.
				DGV1.Rows(1).Cells(1).ToolTipText = "Project number assigned by NGS"
				DGV1.Rows.Add("Part Number nnnn", Mid(Record, 19, 4))
				DGV1.Rows(2).Cells(1).ToolTipText = "Part number assigned by submitter"
				DGV1.Rows.Add("Relevel Code (R)", Mid(Record, 23, 1))
				DGV1.Rows.Add("Field Obs Start (yyyymmdd)", Mid(Record, 24, 8))
				DGV1.Rows.Add("Field Obs Comp (yyyymmdd)", Mid(Record, 32, 8))
				DGV1.Rows.Add("Units (aa)", Mid(Record, 40, 2))
				DGV1.Rows(6).Cells(1).ToolTipText = "MM-Millimeters"
				DGV1.Rows.Add("Tolerance Factor (n.n)", Mid(Record, 42, 4))
				DGV1.Rows(7).Cells(1).ToolTipText = "MM per sq rt of km dist one way"
				DGV1.Rows.Add("Order/Class of survey (nn)", Mid(Record, 46, 2))
				DGV1.Rows.Add("State or Country (aa)", Mid(Record, 48, 2))
				DGV1.Rows.Add("State or Country2 (aa)", Mid(Record, 50, 2))
				DGV1.Rows.Add("State or Country3 (aa)", Mid(Record, 52, 2))
				DGV1.Rows.Add("Responsible Person (aaa)", Mid(Record, 54, 3))
				DGV1.Rows.Add("Agency observing (aaaaaa)", Mid(Record, 57, 20))
				DGV1.Rows(13).Cells(1).ToolTipText = "Official agency symbol"
				DGV1.Rows.Add("Single/Double Run (n)", Mid(Record, 78, 1))
				DGV1.Rows(14).Cells(1).ToolTipText = "1-single run, 2-Double run"
				DGV1.Rows.Add("Rejection Method (A or B)", Mid(Record, 79, 1))
				DGV1.Rows(15).Cells(1).ToolTipText = "B-Halperin rejection algorithm used"
				DGV1.Rows.Add("Position Code (n)", Mid(Record, 80, 1))
				DGV1.Rows(16).Cells(1).ToolTipText = "1-Geographic positions in *30* records"

				' Character n belongs to row n, so this string has 16 characters, one for each
				' field row above.
				strKeySet = "31H1149144443040"


			Case "11"
				Me.Text = "Line Title"
				NumItems = 1
				DGV1.Rows.Add("Line Title", Mid(Record, 11, 70))
				strKeySet = "8"

			' Types 12, 13 and 14 share one layout. cmdSave writes types 11 to 15 the same way, as
			' a single 70-column text field.
			Case "12", "13", "14"
				Me.Text = "Line Title Continuation"
				NumItems = 1
				DGV1.Rows.Add("Line Title Continuation", Mid(Record, 11, 70))
				strKeySet = "8"

			Case "15"
				NumItems = 1
				Me.Text = "Comments"
				DGV1.Rows.Add("Comments", Mid(Record, 11, 70))
				strKeySet = "8"

			Case "20"
				NumItems = 7
				Me.Text = "Instrument Information"
				DGV1.Rows.Add("NGS Equipment Code (nnn)", Mid(Record, 11, 3))
				DGV1.Rows.Add("Inst Serial No. (aaaaaaaa)", Mid(Record, 14, 8))
				DGV1.Rows.Add("Manufacturer", Mid(Record, 22, 16))
				DGV1.Rows.Add("Model", Mid(Record, 38, 12))
				DGV1.Rows.Add("Agency (aaaaaa)", Mid(Record, 50, 20))
				DGV1.Rows.Add("Date Determined (ccyymmdd)", Mid(Record, 70, 8))
				DGV1.Rows.Add("Stadia Factor (nnn)", Mid(Record, 78, 3))
				strKeySet = "1388311"

			Case "21"
				NumItems = 7
				Me.Text = "Rod Information"
				DGV1.Rows.Add("NGS Equipment Code (nnn)", Mid(Record, 11, 3))
				DGV1.Rows.Add("Rod Serial Number", Mid(Record, 14, 8))
				DGV1.Rows.Add("Manufacturer", Mid(Record, 22, 16))
				DGV1.Rows.Add("Model or Type", Mid(Record, 38, 12))
				DGV1.Rows.Add("Agency (aaaaaa)", Mid(Record, 50, 20))
				DGV1.Rows.Add("Rod Units (aa)", Mid(Record, 70, 2))
				DGV1.Rows.Add("Graduation Code (n)", Mid(Record, 72, 1))
				strKeySet = "1343341"

			Case "22"
				NumItems = 10
				Me.Text = "Rod Standardization"
				DGV1.Rows.Add("NGS Equipment Code (nnn)", Mid(Record, 11, 3))
				DGV1.Rows.Add("Rod Serial Number (aaaaaaaa)", Mid(Record, 14, 8))
				DGV1.Rows.Add("Laboratory (aaaaaa)", Mid(Record, 22, 6))
				DGV1.Rows.Add("Date of Standard. (yymmdd)", Mid(Record, 28, 6))
				DGV1.Rows.Add("Temperature Scale (C or F)", Mid(Record, 34, 1))
				DGV1.Rows.Add("Standardization Temp (nn.n)", Mid(Record, 35, 4))
				DGV1.Rows.Add("Coef of Exp X 10000 (nnnnnn)", Mid(Record, 39, 6))
				DGV1.Rows.Add("A-Flag (A if assumed)", Mid(Record, 45, 1))
				DGV1.Rows.Add("Rod Excess X 1000 (nnnnnn)", Mid(Record, 46, 6))
				DGV1.Rows.Add("Index Error (nnnnnn)", Mid(Record, 53, 6))
				' For the rods file, six more fields are read from columns 59 to 107, so these
				' records run past column 80. The same comparison in cmdSave picks the matching
				' write path.
				If strFileName = SupportFilePath & "rods.dat" Then
					NumItems = 16
					Me.Text = "Rods.dat Editor"
					DGV1.Rows.Add("Owner (aaaaaa)", Mid(Record, 59, 6))
					DGV1.Rows.Add("Rod Units (aa)", Mid(Record, 70, 2))
					DGV1.Rows.Add("Graduation Code (n)", Mid(Record, 72, 1))
					DGV1.Rows.Add("Manufacturer (16a)", Mid(Record, 73, 16))
					DGV1.Rows.Add("Type (12a)", Mid(Record, 89, 12))
					DGV1.Rows.Add("Date of first Stand. (yymmdd)", Mid(Record, 102, 6))
				End If
				strKeySet = "1341W29422341431"

			Case "23"
				NumItems = 16
				Me.Text = "Rod Calibration"
				DGV1.Rows.Add("NGS Equipment Code (nnn)", Mid(Record, 11, 3))
				DGV1.Rows.Add("Rod Serial Number (aaaaaaaa)", Mid(Record, 14, 8))
				DGV1.Rows.Add("Laboratory (aaaaaa)", Mid(Record, 22, 6))
				DGV1.Rows.Add("Date of Calibration (yymmdd)", Mid(Record, 28, 6))
				DGV1.Rows.Add("Temperature Scale (C or F)", Mid(Record, 34, 1))
				DGV1.Rows.Add("Calibration Temp (nn.n)", Mid(Record, 35, 4))
				DGV1.Rows.Add("Units of Meas Length (FT, MT, YD)", Mid(Record, 39, 2))
				DGV1.Rows.Add("Interval 1 St. Pt. (nnn)", Mid(Record, 41, 3))
				DGV1.Rows.Add("Interval 1 End Pt. (nnn)", Mid(Record, 44, 3))
				DGV1.Rows.Add("Measured Length (nnnnnnn)", Mid(Record, 47, 7))
				DGV1.Rows.Add("Interval 2 St. Pt. (nnn)", Mid(Record, 54, 3))
				DGV1.Rows.Add("Interval 2 End Pt. (nnn)", Mid(Record, 57, 3))
				DGV1.Rows.Add("Measured Length (nnnnnnn)", Mid(Record, 60, 7))
				DGV1.Rows.Add("Interval 3 St. Pt. (nnn)", Mid(Record, 67, 3))
				DGV1.Rows.Add("Interval 3 End Pt. (nnn)", Mid(Record, 70, 3))
				DGV1.Rows.Add("Measured Length (nnnnnnn)", Mid(Record, 73, 7))
				strKeySet = "19918781111111110000"

			Case "30"
				NumItems = 9
				Me.Text = "Field Abstract"
				DGV1.Rows.Add("Survey Pt Number (nnnn)", Mid(Record, 11, 4))
				DGV1.Rows.Add("Designation", Mid(Record, 15, 25))
				DGV1.Rows.Add("Distance Units", Mid(Record, 40, 2))
				DGV1.Rows.Add("Accumulated Distance", Mid(Record, 42, 8))
				DGV1.Rows.Add("Elevation Units", Mid(Record, 50, 2))
				DGV1.Rows.Add("Field Elevation", Mid(Record, 52, 10))
				DGV1.Rows.Add("PID", Mid(Record, 62, 6))
				DGV1.Rows.Add("Lat (DDMMSS)", Mid(Record, 68, 6))
				DGV1.Rows.Add("Lon (DDDMMSS)", Mid(Record, 74, 7))
				strKeySet = "184942311"

			Case "40"
				NumItems = 16
				Me.Text = "Survey Equipment"
				DGV1.Rows.Add("Date of Running (yymmdd)", Mid(Record, 11, 6))
				DGV1.Rows.Add("Instrument Code (nnn)", Mid(Record, 17, 3))
				DGV1.Rows.Add("Instrument Serial Number", Mid(Record, 20, 8))
				DGV1.Rows.Add("Micrometer Flag (M or blank)", Mid(Record, 28, 1))
				DGV1.Rows.Add("Rod 1 Code (nnn)", Mid(Record, 29, 3))
				DGV1.Rows.Add("Rod 1 Serial Number", Mid(Record, 32, 8))
				DGV1.Rows.Add("Rod 2 Code (nnn)", Mid(Record, 40, 3))
				DGV1.Rows.Add("Rod 2 Serial Number", Mid(Record, 43, 8))
				DGV1.Rows.Add("Avg Ht of Inst in CM (nnn)", Mid(Record, 51, 3))
				DGV1.Rows.Add("Upper Probe Ht in CM (nnn)", Mid(Record, 54, 3))
				DGV1.Rows.Add("Lower Probe Ht in CM (nnn)", Mid(Record, 57, 3))
				DGV1.Rows.Add("Middle Probe Ht in CM (nnn)", Mid(Record, 60, 3))
				DGV1.Rows.Add("Tan of Coll Error X 1000", Mid(Record, 65, 5))
				DGV1.Rows.Add("Time Zone Indicator (a)", Mid(Record, 70, 1))
				DGV1.Rows.Add("Time of Coll. (hhmm)", Mid(Record, 71, 4))
				DGV1.Rows.Add("Coll Corr Factor", Mid(Record, 75, 6))
				strKeySet = "1184181811112412"

			Case "41"
				NumItems = 20
				Me.Text = "Section Running"
				DGV1.Rows.Add("Date of Running (yymmdd)", Mid(Record, 11, 6))
				DGV1.Rows.Add("Survey Pt Number (nnnn)", Mid(Record, 17, 4))
				DGV1.Rows.Add("Ending Pt Number (nnnn)", Mid(Record, 21, 4))
				DGV1.Rows.Add("Time Zone Indicator (a)", Mid(Record, 25, 1))
				DGV1.Rows(4).Cells(1).ToolTipText = "Letter assigned to time zone"
				DGV1.Rows.Add("Starting Time (hhmm)", Mid(Record, 26, 4))
				DGV1.Rows.Add("Ending Time (hhmm)", Mid(Record, 30, 4))
				DGV1.Rows.Add("Temperature Scale (C or F)", Mid(Record, 34, 1))
				DGV1.Rows.Add("Starting Temp (nnnn)", Mid(Record, 35, 4))
				DGV1.Rows.Add("Ending Temp (nnnn)", Mid(Record, 39, 4))
				DGV1.Rows.Add("Wind Indicator (0,1,2)", Mid(Record, 43, 1))
				DGV1.Rows(10).Cells(1).ToolTipText = "0-Calm, 1-Lt wind, 2-Strong wind"
				DGV1.Rows.Add("Sun Indicator (0,1,2)", Mid(Record, 44, 1))
				DGV1.Rows(11).Cells(1).ToolTipText = "0-Overcast, 1-Partly cloudy, 2-Clear"
				DGV1.Rows.Add("Number of Setups (nnn)", Mid(Record, 45, 3))
				DGV1.Rows.Add("Stadia Int. Code (H,F)", Mid(Record, 48, 1))
				DGV1.Rows(13).Cells(1).ToolTipText = "H-Half stadia, F-Full stadia"
				DGV1.Rows.Add("Sum of BS Stadia Inter.", Mid(Record, 49, 5))
				DGV1.Rows.Add("Sum of FS Stadia Inter.", Mid(Record, 54, 5))
				DGV1.Rows.Add("Distance Units", Mid(Record, 59, 2))
				DGV1.Rows.Add("Length of Running (n.nnn)", Mid(Record, 61, 5))
				DGV1.Rows.Add("Elev Units (MT,FT,YD)", Mid(Record, 66, 2))
				DGV1.Rows.Add("Elevation Difference", Mid(Record, 68, 10))
				DGV1.Rows.Add("Obs Initials (aaa)", Mid(Record, 78, 3))
				strKeySet = "111411W2200149949424"

			Case "42"
				NumItems = 10
				Me.Text = "River/Valley Crossing"
				DGV1.Rows.Add("Date of Crossing (yymmdd)", Mid(Record, 11, 6))
				DGV1.Rows.Add("Starting Pt Number (nnnn)", Mid(Record, 17, 4))
				DGV1.Rows.Add("Ending Pt Number (nnnn)", Mid(Record, 21, 4))
				DGV1.Rows.Add("Time Zone Indicator (a)", Mid(Record, 25, 1))
				DGV1.Rows.Add("Starting Time (hhmm)", Mid(Record, 26, 4))
				DGV1.Rows.Add("Ending Time (hhmm)", Mid(Record, 30, 4))
				DGV1.Rows.Add("Units of Length (aa)", Mid(Record, 59, 2))
				DGV1.Rows.Add("Crossing Length (nnnnn)", Mid(Record, 61, 5))
				DGV1.Rows.Add("Elev Diff Units (MT,FT,YD)", Mid(Record, 66, 2))
				DGV1.Rows.Add("Elevation Difference", Mid(Record, 68, 10))
				strKeySet = "1114114942"

			Case "43"
				NumItems = 13
				Me.Text = "Correction/Rejection"
				DGV1.Rows.Add("Date of Running (yymmdd)", Mid(Record, 11, 6))
				DGV1.Rows.Add("Starting Pt Number (nnnn)", Mid(Record, 17, 4))
				DGV1.Rows.Add("Ending Pt Number (nnnn)", Mid(Record, 21, 4))
				DGV1.Rows.Add("Starting Time (hhmm)", Mid(Record, 25, 4))
				DGV1.Rows.Add("Refraction Correction in mm", Mid(Record, 29, 7))
				DGV1.Rows.Add("Field/Office Rejection", Mid(Record, 36, 1))
				DGV1.Rows.Add("Rod Correction in mm", Mid(Record, 37, 7))
				DGV1.Rows.Add("Temp Scale (C or F)", Mid(Record, 44, 1))
				DGV1.Rows.Add("Mean Temp of Upper Probe", Mid(Record, 45, 5))
				DGV1.Rows.Add("Mean Temp of Lower Probe", Mid(Record, 50, 5))
				DGV1.Rows.Add("Mean Temp of Middle Probe", Mid(Record, 55, 5))
				DGV1.Rows.Add("Temperature Code (O or P)", Mid(Record, 60, 1))
				DGV1.Rows.Add("Partial Refraction Corr.", Mid(Record, 71, 10))
				strKeySet = "1111242W22242"

			Case "90"
				NumItems = 10
				Me.Text = "Original Bench Mark"
				DGV1.Rows.Add("State (aa)", Mid(Record, 11, 2))
				' This placeholder row stands for the hyphen at column 13 so that the rows after
				' it keep their indexes. cmdSave skips row 2 and writes the hyphen itself, so
				' editing this row changes nothing.
				DGV1.Rows.Add("-", "-")
				DGV1.Rows.Add("3-Digit State Code (nnn)", Mid(Record, 14, 3))
				DGV1.Rows.Add("PID of Original BM", Mid(Record, 17, 6))
				DGV1.Rows.Add("Desig of Original BM", Mid(Record, 24, 25))
				DGV1.Rows.Add("30-Minute Quad", Mid(Record, 49, 6))
				DGV1.Rows.Add("Quad Line Number", Mid(Record, 56, 4))
				DGV1.Rows.Add("Yr Original BM set", Mid(Record, 68, 4))
				DGV1.Rows.Add("Units F-feet, M-meters", Mid(Record, 72, 1))
				DGV1.Rows.Add("Elev of Orig BM", Mid(Record, 73, 8))
				strKeySet = "42138111E2"

			Case "91"
				NumItems = 11
				Me.Text = "Reset Running"
				DGV1.Rows.Add("State code (aa)", Mid(Record, 11, 2))
				DGV1.Rows.Add("-", "-")
				DGV1.Rows.Add("3-Digit State Code", Mid(Record, 14, 3))
				DGV1.Rows.Add("PID of Original BM", Mid(Record, 17, 6))
				DGV1.Rows.Add("PID of Replacement BM", Mid(Record, 24, 6))
				DGV1.Rows(5).Cells(1).ToolTipText = "Optional"
				DGV1.Rows.Add("Observing Agency", Mid(Record, 31, 32))
				DGV1.Rows.Add("Date of Obs (yyyymmdd)", Mid(Record, 63, 8))
				DGV1.Rows.Add("Destroyed? (Y)", Mid(Record, 71, 1))
				DGV1.Rows.Add("Units of El Diff (F, M)", Mid(Record, 72, 1))
				DGV1.Rows.Add("Sign of El Diff (+, -)", Mid(Record, 73, 1))
				DGV1.Rows.Add("El Diff", Mid(Record, 74, 7))
				strKeySet = "42133316E22"

			Case "92"
				NumItems = 8
				Me.Text = "Reset Bench Mark"
				DGV1.Rows.Add("State (aa)", Mid(Record, 11, 2))
				DGV1.Rows.Add("-", "-")
				DGV1.Rows.Add("3-Digit State Code (nnn)", Mid(Record, 14, 3))
				DGV1.Rows.Add("PID of Replacement BM", Mid(Record, 17, 6))
				DGV1.Rows.Add("Desig of Replacement BM", Mid(Record, 24, 25))
				DGV1.Rows.Add("Yr Replacement BM set", Mid(Record, 68, 4))
				DGV1.Rows.Add("Units F-feet, M-meters", Mid(Record, 72, 1))
				DGV1.Rows.Add("Elev of Replacement BM", Mid(Record, 73, 8))
				strKeySet = "421381E2"

			Case Else
				' Unknown types keep the bare type code in row 0 instead of the labelled text.
				' cmdSave's Case Else writes this cell back as the type.
				DGV1.Rows.Item(0).Cells(1).Value = strRecTyp
				' Any other record longer than 11 characters is treated as the project title
				' record. Data Class and Data Type are fixed texts, not read from the record, and
				' cmdSave writes them back as VERTOBS.
				If Len(Record) > 11 Then
					Me.Text = "Project Title Record"
					NumItems = 6
					DGV1.Rows.Add("Data Class", "VERT")
					DGV1.Rows.Add("Data Type", "OBS ")
					DGV1.Rows.Add("Organization Code", Mid(Record, 19, 6))
					DGV1.Rows.Add("Organization Name", Mid(Record, 25, 42))
					DGV1.Rows.Add("Datum (29, 88, LT, PR)", Mid(Record, 67, 6))
					DGV1.Rows.Add("Date Created (ccyymmdd)", Mid(Record, 73, 8))
					strKeySet = "443831"
				Else
					' A record of 11 or fewer characters shows only row 0.
					NumItems = 0
				End If

		End Select
		' Height grows by 25 pixels per field. For example, 16 fields give (16 + 6) * 25 = 550,
		' and 0 fields give 150.
		Me.Height = (NumItems + 6) * 25
		Exit Sub

ErrorHandler:
		' FileClose with no arguments closes every file opened through the VB file functions, so
		' none stays open when loading fails. The error is then shown and passed to SaveErrorInfo
		' with the form and method names.
		FileClose()
		MsgBox(Err.Description, MsgBoxStyle.Exclamation)
		SaveErrorInfo(Err.Description, "", Me.Name, "SetUpForm")
		Exit Sub

	End Sub

	Private Sub cmdExit_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
		' An empty Tag tells the caller nothing was saved, the same as Escape or a failed save.
		Me.Tag = ""
		Me.Close()
	End Sub

	''' <summary>
	''' Rebuilds the record from the grid by joining fixed-width pieces in column order. Each width
	''' here must match the width SetUpForm reads, and the pieces must add up to the record's
	''' columns. Values are trimmed back into the grid first, so the widths apply to text without
	''' outer blanks. Literal blanks and Space calls fill the columns that have no grid row.
	''' </summary>
	Private Sub cmdSave_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
		Dim I As Short
		Dim strRecord As String
		Dim intRecNum As Integer
		Dim strRecType As String
		strRecord = ""
		strRecType = ""
		On Error GoTo ErrorHandler
		' Row 0 column 1 holds "Record Type = nn", so its last two characters are the type. For an
		' unknown type the cell holds only the bare code.
		strRecType = Microsoft.VisualBasic.Right(DGV1.Rows(0).Cells(1).Value, 2)
		' "Record Number = " is 16 characters, so the number starts at position 17. For example,
		' "Record Number = 000123" gives 123, which is written back as "000123". An Integer holds
		' any six-digit number.
		intRecNum = Val(Mid(DGV1.Rows(0).Cells(0).Value, 17))
		' Six digits, an asterisk, the type and another asterisk make ten characters, so the first
		' field starts at column 11, as in SetUpForm.
		strRecord = Fmt(intRecNum, "000000") & "*" & strRecType & "*"

		Select Case strRecType
			Case "10"
				For I = 1 To 16
					DGV1.Rows(I).Cells(1).Value = Trim(DGV1.Rows(I).Cells(1).Value)
				Next

				' Worked widths for type 10: 8+4+1+8+8+2+4+2+2+2+2+3+20 = 66 columns fill 11-76.
				' The blank is column 77, and the last three one-character fields fill 78-80.
				strRecord = strRecord & Fmt3(DGV1.Rows(1).Cells(1).Value, 8) & Fmt3(DGV1.Rows(2).Cells(1).Value, 4) & _
				Fmt3(DGV1.Rows(3).Cells(1).Value, 1) & Fmt3(DGV1.Rows(4).Cells(1).Value, 8) & _
				Fmt3(DGV1.Rows(5).Cells(1).Value, 8) & Fmt3(DGV1.Rows(6).Cells(1).Value, 2) & _
				Fmt3(DGV1.Rows(7).Cells(1).Value, 4) & Fmt3(DGV1.Rows(8).Cells(1).Value, 2) & _
				Fmt3(DGV1.Rows(9).Cells(1).Value, 2) & Fmt3(DGV1.Rows(10).Cells(1).Value, 2) & _
				Fmt3(DGV1.Rows(11).Cells(1).Value, 2) & Fmt3(DGV1.Rows(12).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(13).Cells(1).Value, 20) & " " & Fmt3(DGV1.Rows(14).Cells(1).Value, 1) & _
				Fmt3(DGV1.Rows(15).Cells(1).Value, 1) & Fmt3(DGV1.Rows(16).Cells(1).Value, 1)

			Case "11", "12", "13", "14", "15"
				DGV1.Rows(1).Cells(1).Value = Trim(DGV1.Rows(1).Cells(1).Value)
				strRecord = strRecord & Fmt3(DGV1.Rows(1).Cells(1).Value, 70)
				' NAVD88 anywhere in the text is blanked out and written again at columns 65-70.
				' For example, a title that begins with NAVD88 ends up with six blanks at its
				' start and the word near the end of the field.
				If InStr(1, strRecord, "NAVD88") > 0 Then
					strRecord = Replace(strRecord, "NAVD88", Space(6))
					Mid(strRecord, 65, 6) = "NAVD88"
				End If

			Case "20"
				For I = 1 To 7
					DGV1.Rows(I).Cells(1).Value = Trim(DGV1.Rows(I).Cells(1).Value)
				Next

				strRecord = strRecord & Fmt3(DGV1.Rows(1).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(2).Cells(1).Value, 8) & _
				Fmt3(DGV1.Rows(3).Cells(1).Value, 16) & _
				Fmt3(DGV1.Rows(4).Cells(1).Value, 12) & _
				Fmt3(DGV1.Rows(5).Cells(1).Value, 20) & _
				Fmt3(DGV1.Rows(6).Cells(1).Value, 8) & _
				Fmt3(DGV1.Rows(7).Cells(1).Value, 3)

			Case "21"
				For I = 1 To 7
					DGV1.Rows(I).Cells(1).Value = Trim(DGV1.Rows(I).Cells(1).Value)
				Next

				' The equipment code gets the pattern 000 rather than a width, so a code such as 7
				' becomes 007. The closing eight blanks fill columns 73-80.
				strRecord = strRecord & Fmt(DGV1.Rows(1).Cells(1).Value, "000") & _
				Fmt3(DGV1.Rows(2).Cells(1).Value, 8) & _
				Fmt3(DGV1.Rows(3).Cells(1).Value, 16) & _
				Fmt3(DGV1.Rows(4).Cells(1).Value, 12) & _
				Fmt3(DGV1.Rows(5).Cells(1).Value, 20) & _
				Fmt3(DGV1.Rows(6).Cells(1).Value, 2) & _
				Fmt3(DGV1.Rows(7).Cells(1).Value, 1) & Space(8)

			Case "22"
				For I = 1 To 10
					DGV1.Rows(I).Cells(1).Value = Trim(DGV1.Rows(I).Cells(1).Value)
				Next

				' The blank before the index error is column 52, which SetUpForm does not read.
				strRecord = strRecord & Fmt(DGV1.Rows(1).Cells(1).Value, "000") & _
				Fmt3(DGV1.Rows(2).Cells(1).Value, 8) & _
				Fmt3(DGV1.Rows(3).Cells(1).Value, 6) & _
				Fmt3(DGV1.Rows(4).Cells(1).Value, 6) & _
				Fmt3(DGV1.Rows(5).Cells(1).Value, 1) & _
				Fmt3(DGV1.Rows(6).Cells(1).Value, 4) & _
				Fmt3(DGV1.Rows(7).Cells(1).Value, 6) & _
				Fmt3(DGV1.Rows(8).Cells(1).Value, 1) & _
				Fmt3(DGV1.Rows(9).Cells(1).Value, 6) & " " & _
				Fmt3(DGV1.Rows(10).Cells(1).Value, 6)

				' The rods file layout puts the owner at 59-64 and five blanks at 65-69. Units,
				' graduation code, manufacturer and type then run through column 100, followed by
				' a blank at 101 and the first date at 102-107, matching the extra rows SetUpForm
				' adds. Other files get blanks in columns 59-80 instead.
				If strFileName = SupportFilePath & "rods.dat" Then
					strRecord = strRecord & Fmt3(DGV1.Rows(11).Cells(1).Value, 6) & _
					Space(5) & Fmt3(DGV1.Rows(12).Cells(1).Value, 2) & _
					Fmt3(DGV1.Rows(13).Cells(1).Value, 1) & Fmt3(DGV1.Rows(14).Cells(1).Value, 16) & _
					Fmt3(DGV1.Rows(15).Cells(1).Value, 12) & " " & Fmt3(DGV1.Rows(16).Cells(1).Value, 6)
				Else
					strRecord = strRecord & Space(22)
				End If

			Case "23"
				For I = 1 To 16
					DGV1.Rows(I).Cells(1).Value = Trim(DGV1.Rows(I).Cells(1).Value)
				Next

				' The sixteen fields fill columns 11-79, and the trailing blank is column 80.
				strRecord = strRecord & Fmt(DGV1.Rows(1).Cells(1).Value, "000") & _
				Fmt3(DGV1.Rows(2).Cells(1).Value, 8) & _
				Fmt3(DGV1.Rows(3).Cells(1).Value, 6) & _
				Fmt3(DGV1.Rows(4).Cells(1).Value, 6) & _
				Fmt3(DGV1.Rows(5).Cells(1).Value, 1) & _
				Fmt3(DGV1.Rows(6).Cells(1).Value, 4) & _
				Fmt3(DGV1.Rows(7).Cells(1).Value, 2) & _
				Fmt3(DGV1.Rows(8).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(9).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(10).Cells(1).Value, 7) & _
				Fmt3(DGV1.Rows(11).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(12).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(13).Cells(1).Value, 7) & _
				Fmt3(DGV1.Rows(14).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(15).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(16).Cells(1).Value, 7) & " "

			Case "30"

				For I = 1 To 6
					DGV1.Rows(I).Cells(1).Value = Trim(DGV1.Rows(I).Cells(1).Value)
				Next

				strRecord = strRecord & Fmt(DGV1.Rows(1).Cells(1).Value, "0000") & _
				Fmt3(DGV1.Rows(2).Cells(1).Value, 25) & _
				Fmt3(DGV1.Rows(3).Cells(1).Value, 2) & _
				Fmt3(DGV1.Rows(4).Cells(1).Value, 8) & _
				Fmt3(DGV1.Rows(5).Cells(1).Value, 2) & _
				Fmt3(DGV1.Rows(6).Cells(1).Value, 10) & _
				Fmt3(DGV1.Rows(7).Cells(1).Value, 6) & _
				Fmt3(DGV1.Rows(8).Cells(1).Value, 6) & _
				Fmt3(DGV1.Rows(9).Cells(1).Value, 7)

			Case "40"
				For I = 1 To 16
					DGV1.Rows(I).Cells(1).Value = Trim(DGV1.Rows(I).Cells(1).Value)
				Next

				' The two blanks after the middle probe height are columns 63-64, which SetUpForm
				' skips. The codes use the pattern 000, and the collimation time uses 0000.
				strRecord = strRecord & Fmt3(DGV1.Rows(1).Cells(1).Value, 6) & _
				Fmt(DGV1.Rows(2).Cells(1).Value, "000") & _
				Fmt3(DGV1.Rows(3).Cells(1).Value, 8) & _
				Fmt3(DGV1.Rows(4).Cells(1).Value, 1) & _
				Fmt(DGV1.Rows(5).Cells(1).Value, "000") & _
				Fmt3(DGV1.Rows(6).Cells(1).Value, 8) & _
				Fmt(DGV1.Rows(7).Cells(1).Value, "000") & _
				Fmt3(DGV1.Rows(8).Cells(1).Value, 8) & _
				Fmt3(DGV1.Rows(9).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(10).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(11).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(12).Cells(1).Value, 3) & "  " & _
				Fmt3(DGV1.Rows(13).Cells(1).Value, 5) & _
				Fmt3(DGV1.Rows(14).Cells(1).Value, 1) & _
				Fmt(DGV1.Rows(15).Cells(1).Value, "0000") & _
				Fmt3(DGV1.Rows(16).Cells(1).Value, 6)

			Case "41"
				For I = 1 To 20
					DGV1.Rows(I).Cells(1).Value = Trim(DGV1.Rows(I).Cells(1).Value)
				Next

				' The fields run without gaps from column 11 to 80. The two stadia sums use the
				' pattern ##### for their columns 49-53 and 54-58.
				strRecord = strRecord & Fmt3(DGV1.Rows(1).Cells(1).Value, 6) & _
				Fmt(DGV1.Rows(2).Cells(1).Value, "0000") & _
				Fmt(DGV1.Rows(3).Cells(1).Value, "0000") & _
				Fmt3(DGV1.Rows(4).Cells(1).Value, 1) & _
				Fmt(DGV1.Rows(5).Cells(1).Value, "0000") & _
				Fmt(DGV1.Rows(6).Cells(1).Value, "0000") & _
				Fmt3(DGV1.Rows(7).Cells(1).Value, 1) & _
				Fmt3(DGV1.Rows(8).Cells(1).Value, 4) & _
				Fmt3(DGV1.Rows(9).Cells(1).Value, 4) & _
				Fmt3(DGV1.Rows(10).Cells(1).Value, 1) & _
				Fmt3(DGV1.Rows(11).Cells(1).Value, 1) & _
				Fmt3(DGV1.Rows(12).Cells(1).Value, 3) & _
				Fmt3(DGV1.Rows(13).Cells(1).Value, 1) & _
				Fmt(DGV1.Rows(14).Cells(1).Value, "#####") & _
				Fmt(DGV1.Rows(15).Cells(1).Value, "#####") & _
				Fmt3(DGV1.Rows(16).Cells(1).Value, 2) & _
				Fmt3(DGV1.Rows(17).Cells(1).Value, 5) & _
				Fmt3(DGV1.Rows(18).Cells(1).Value, 2) & _
				Fmt3(DGV1.Rows(19).Cells(1).Value, 10) & _
				Fmt3(DGV1.Rows(20).Cells(1).Value, 3)

			Case "42"
				For I = 1 To 10
					DGV1.Rows(I).Cells(1).Value = Trim(DGV1.Rows(I).Cells(1).Value)
				Next

				' Space(25) covers columns 34-58, which this type does not show, and Space(3)
				' fills 78-80.
				strRecord = strRecord & Fmt3(DGV1.Rows(1).Cells(1).Value, 6) & _
				Fmt(DGV1.Rows(2).Cells(1).Value, "0000") & _
				Fmt(DGV1.Rows(3).Cells(1).Value, "0000") & _
				Fmt3(DGV1.Rows(4).Cells(1).Value, 1) & _
				Fmt(DGV1.Rows(5).Cells(1).Value, "0000") & _
				Fmt(DGV1.Rows(6).Cells(1).Value, "0000") & Space(25) & _
				Fmt3(DGV1.Rows(7).Cells(1).Value, 2) & _
				Fmt3(DGV1.Rows(8).Cells(1).Value, 5) & _
				Fmt3(DGV1.Rows(9).Cells(1).Value, 2) & _
				Fmt3(DGV1.Rows(10).Cells(1).Value, 10) & Space(3)

			Case "43"
				For I = 1 To 12
					DGV1.Rows(I).Cells(1).Value = Trim(DGV1.Rows(I).Cells(1).Value)
				Next

				' Space(10) covers columns 61-70, between the temperature code and the partial
				' refraction correction at 71-80.
				strRecord = strRecord & Fmt3(DGV1.Rows(1).Cells(1).Value, 6) & _
				Fmt(DGV1.Rows(2).Cells(1).Value, "0000") & _
				Fmt(DGV1.Rows(3).Cells(1).Value, "0000") & _
				Fmt(DGV1.Rows(4).Cells(1).Value, "0000") & _
				Fmt3(DGV1.Rows(5).Cells(1).Value, 7) & _
				Fmt3(DGV1.Rows(6).Cells(1).Value, 1) & _
				Fmt3(DGV1.Rows(7).Cells(1).Value, 7) & _
				Fmt3(DGV1.Rows(8).Cells(1).Value, 1) & _
				Fmt3(DGV1.Rows(9).Cells(1).Value, 5) & _
				Fmt3(DGV1.Rows(10).Cells(1).Value, 5) & _
				Fmt3(DGV1.Rows(11).Cells(1).Value, 5) & _
				Fmt3(DGV1.Rows(12).Cells(1).Value, 1) & Space(10) & _
				Fmt(DGV1.Rows(13).Cells(1).Value, "######.###")

			Case "90"
				' Row 2 is the hyphen placeholder and is skipped. The fixed hyphen at 13, the
				' blanks at 23 and 55 and the eight blanks at 60-67 fill the columns SetUpForm
				' does not read, so every field lands where SetUpForm looks for it.
				strRecord = strRecord & Fmt3(DGV1.Rows(1).Cells(1).Value, 2) & "-" & _
				Fmt(DGV1.Rows(3).Cells(1).Value, "000") & _
				Fmt3(DGV1.Rows(4).Cells(1).Value, 6) & " " & _
				Fmt3(DGV1.Rows(5).Cells(1).Value, 25) & _
				Fmt(DGV1.Rows(6).Cells(1).Value, "000000") & " " & _
				Fmt3(DGV1.Rows(7).Cells(1).Value, 4) & Space(8) & _
				Fmt(DGV1.Rows(8).Cells(1).Value, "0000") & _
				Fmt3(DGV1.Rows(9).Cells(1).Value, 1)
				' The comparison converts the cell to a number, so a non-numeric entry raises an
				' error and goes to the handler. Above 999.999 the pattern keeps three decimals,
				' otherwise four: 1234.5 uses ###0.000 and 12.5 uses ##0.0000.
				If DGV1.Rows(10).Cells(1).Value > 999.999 Then
					strRecord = strRecord & Fmt(DGV1.Rows(10).Cells(1).Value, "###0.000")
				Else
					strRecord = strRecord & Fmt(DGV1.Rows(10).Cells(1).Value, "##0.0000")
				End If

			Case "91"
				' Only the first six characters of the observing agency are written. The 26 blanks
				' after them complete columns 31-62, the span SetUpForm reads, and the blank at 30
				' separates the two PIDs.
				strRecord = strRecord & Fmt3(DGV1.Rows(1).Cells(1).Value, 2) & "-" & _
				Fmt(DGV1.Rows(3).Cells(1).Value, "000") & _
				Fmt3(DGV1.Rows(4).Cells(1).Value, 6) & " " & _
				Fmt3(DGV1.Rows(5).Cells(1).Value, 6) & " " & _
				Fmt3(DGV1.Rows(6).Cells(1).Value, 6) & _
				Space(26) & _
				Fmt(DGV1.Rows(7).Cells(1).Value, "00000000") & _
				Fmt3(DGV1.Rows(8).Cells(1).Value, 1) & _
				Fmt3(DGV1.Rows(9).Cells(1).Value, 1) & _
				Fmt3(DGV1.Rows(10).Cells(1).Value, 1) & _
				Fmt(DGV1.Rows(11).Cells(1).Value, "##.0000")

			Case "92"
				' Space(19) fills columns 49-67, between the designation and the year set at
				' 68-71.
				strRecord = strRecord & Fmt3(DGV1.Rows(1).Cells(1).Value, 2) & "-" & _
				Fmt(DGV1.Rows(3).Cells(1).Value, "000") & _
				Fmt3(DGV1.Rows(4).Cells(1).Value, 6) & " " & _
				Fmt3(DGV1.Rows(5).Cells(1).Value, 25) & _
				Space(19) & Fmt(DGV1.Rows(6).Cells(1).Value, "0000") & _
				Fmt3(DGV1.Rows(7).Cells(1).Value, 1)
				' This uses the same threshold as type 90 for the elevation that starts at column
				' 73.
				If DGV1.Rows(8).Cells(1).Value > 999.999 Then
					strRecord = strRecord & Fmt(DGV1.Rows(8).Cells(1).Value, "###0.000")
				Else
					strRecord = strRecord & Fmt(DGV1.Rows(8).Cells(1).Value, "##0.0000")
				End If


			Case Else

				' Here the whole prefix is rebuilt from the bare type code held in row 0.
				strRecord = Fmt(intRecNum, "000000") & "*" & Fmt3(DGV1.Rows(0).Cells(1).Value, 2) & "*"
				' The title layout has seven rows, rows 0 to 6. When only row 0 was shown, the
				' saved record is just its ten-character prefix.
				If DGV1.Rows.Count > 5 Then
					For I = 0 To 6
						DGV1.Rows(I).Cells(1).Value = Trim(DGV1.Rows(I).Cells(1).Value)
					Next

					' VERTOBS and its trailing blank fill 11-18 for the two fixed rows. The datum
					' cell is cut to two characters and four blanks complete its columns 67-72,
					' then the date fills 73-80.
					strRecord = strRecord & "VERTOBS " & Fmt3(DGV1.Rows(3).Cells(1).Value, 6) & _
					Fmt3(DGV1.Rows(4).Cells(1).Value, 42) & Fmt3(DGV1.Rows(5).Cells(1).Value, 2) & _
					Space(4) & Fmt3(DGV1.Rows(6).Cells(1).Value, 8)

				End If

		End Select

		' The rebuilt line is returned through Tag. Closing the modal form keeps it alive so the caller can
		' still read it.
		Me.Tag = strRecord
		Me.Close()
		Exit Sub

ErrorHandler:
		' The error is shown and logged before Tag is cleared, so a half-built line is never
		' handed back.
		MsgBox(Err.Description, , "Save")
		SaveErrorInfo(Err.Description, "", Me.Name, "cmdSave.Click")
		' On failure an empty Tag leaves the caller's line as it was.
		Me.Tag = ""
		Me.Close()
		Exit Sub

	End Sub

	Private Sub frmBBKEditor_Activated(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		' Items(1) shows the Insert state and Items(0) shows Num Lock.
		' Where the platform can't report the Insert state (Mono) the error is passed by and
		' that panel shows "Insert".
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

	Private Sub frmBBKEditor_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			' Escape discards edits the same way Exit does.
			Me.Tag = ""
			Me.Close()
		ElseIf e.KeyCode = System.Windows.Forms.Keys.F1 Then
			' F1 opens the compiled help file from the application folder at the topic on editing
			' the bluebook file.
			System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", System.Windows.Forms.HelpNavigator.Topic, "VertObs.htm#editing_the_bluebook_file")
		End If

	End Sub

	Private Sub frmBBKEditor_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Hands the form to LoadFormLocationSize while it loads; this pairs with the call made on
		' closing.
		LoadFormLocationSize(Me)
	End Sub


	Private Sub frmBBKEditor_Resize(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
	End Sub

	''' <summary>
	''' Runs the same status refresh as the KeyUp handler, but without an event.
	''' </summary>
	Private Sub TBKeyUp()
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

	Private Sub frmBBKEditor_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
		' Re-reads both lock states after every key, so toggling Insert or Num Lock shows at once.
		' Errors are passed over as in the Activated handler.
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

	Private Sub DataGridView1_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles DGV1.EditingControlShowing
		' Only the value column gets key screening.
		If DGV1.CurrentCell.ColumnIndex = 1 And Not e.Control Is Nothing Then
			Dim tb As TextBox = DirectCast(e.Control, TextBox)
			' The grid can hand back the same editing TextBox, so handlers are removed before they
			' are added. Without this, each edit would attach another copy and every key would be
			' checked several times.
			RemoveHandler tb.KeyDown, AddressOf TextBox_KeyDown
			RemoveHandler tb.KeyPress, AddressOf TextBox_KeyPress
			AddHandler tb.KeyDown, AddressOf TextBox_KeyDown
			AddHandler tb.KeyPress, AddressOf TextBox_KeyPress
		End If

	End Sub

	Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
		' Space is noted at KeyDown, before its KeyPress arrives.
		If e.KeyCode = Keys.Space Then blnFlag = True

	End Sub

	Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

		Dim intKeyPress As Integer
		Dim intRow As Integer
		' The current row picks the key class: row n uses character n of strKeySet.
		intRow = DGV1.CurrentRow.Index
		On Error Resume Next

		' Val turns a digit into its class number. A letter gives 0 from Val and is replaced by
		' the checks below, and a row past the end of the string also gives 0.
		intKeyPress = Val(Mid(strKeySet, intRow, 1))
		If Mid(strKeySet, intRow, 1) = "T" Then intKeyPress = 10
		If Mid(strKeySet, intRow, 1) = "E" Then intKeyPress = 11
		If Mid(strKeySet, intRow, 1) = "W" Then intKeyPress = 12
		If Mid(strKeySet, intRow, 1) = "H" Then intKeyPress = 13
		If Mid(strKeySet, intRow, 1) = "F" Then intKeyPress = 14
		' Row 0, the record number row, always uses class 3.
		If intRow = 0 Then intKeyPress = 3

		CheckKeyPress(e, intKeyPress)
		' CheckKeyPress alone decides whether the key is accepted. The flag set by Space's
		' KeyDown is cleared for the next key.
		blnFlag = False
	End Sub

	Private Sub frmBBKEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' FormClosing fires on every way of closing, whether Save, Exit, Escape or the close box,
		' so this call runs with the final position and size.
		SaveFormLocationSize(Me)
	End Sub

End Class
