Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modChkVObs
	
	'Checks a level observation file
	Public Sub ChkLvlFile(ByRef LvlFileName As String, ByRef Order As String, ByRef strClass As String, ByRef NumErr As Short, ByRef NumWarn As Short, ByRef ErrMsg As String)

		' True from the B, R or S record that opens a section until the E or X record that closes
		' it. A B arriving while it is still set, or the end of the file, reports a missing ending
		' record.
		Dim blnSectionOpen As Boolean
		Dim SumDistBk, BackEnd As Double
		Dim BackSideFirst, Warn As Boolean
		' Collimation temperature from the last valid C record, kept in that record's own scale.
		' The B-record start temperature is compared with it before any Celsius conversion.
		Dim CollTemp As Single
		Dim GenElev, ForeEnd As Double
		Dim inst1 As Boolean
		' Temperature gradient (upper minus lower probe) of the previous setup with probe
		' readings, used to flag a change of more than 3 degrees between consecutive setups.
		Dim LastLoPrTemp As Single
		' Per-section accumulators, all in Celsius or rod units. LoProbeTemp, MeanUpPrRdg and
		' MeanMiddlePrRdg are sums over setups despite their names; the E record divides them by
		' SetupCount to get means.
		Dim MeanMiddlePrRdg, MeanUpPrRdg, LoProbeTemp, SumDistFs, BackExtElev, ForeExtElev As Double
		' BSNo is the starting point number from the B record, which O records must match.
		' LastTime is the B start time as an hhmm integer, compared with the E ending time.
		Dim SetupCount, BSNo, LastTime As Short
		Dim ObsFields(0) As String
		Dim DSD As Double
		Dim inst2, warning As Boolean
		' Holds the whole current B record. Its column 64 (rod on mark) later sets which rod
		' extension value each setup subtracts when rod 1 code is 316.
		Dim lastComment As String = ""
		' Running date (yymmdd) that a B record must carry. It is set by each valid C record, and
		' also after a mismatch so the same date is reported only once.
		Dim LastColldate As String = ""
		Dim CollYear As Short
		Dim ColDate As Date = Today
		Dim EndPtNo As Short
		Dim SetupTemp As Single
		Dim EndTime, FreeNum, FreeNum2 As Short
		Dim DDD As Double
		Dim i, v As Integer
		Dim Fld5 As String = ""
		Dim InstRdg As String = ""
		Dim intText As String = ""
		Dim LineLen As Short
		Dim LowTemp, MidTemp, SetupMidPrTemp As Single
		Dim strLine As String = ""
		Dim RecType As String = ""
		Dim LastRodSetup As String = ""
		Dim LastInst As String = ""
		' FD(v) holds the 1-based file line number of setup v, so the E-record per-setup
		' temperature warning can point at the setup's own line. An entry stays 0 for a setup
		' without probe readings.
		Dim FD(0) As Integer
		' Temp(0) is the section's starting temperature in Celsius. Temp(1..SetupCount) are each
		' setup's upper probe temperature, also in Celsius.
		Dim Temp(0) As Single
		Dim strFileType As String = ""
		Dim SS1 As String = ""
		Dim SS2 As String = ""
		Dim TempScale As String = ""
		Dim GrPrTemp, UpPrTemp As Single
		Dim rodEntry As String = ""
		Dim DegValue As Double

		CollYear = CShort(Val(VB.Right(Format(Today, "yyyy"), 2)))

		' Suppresses the "Predict Temps" hint only for sections whose gradient indicator is "O";
		' each B record sets it again.
		warning = True
		Call GetTolDistLimit(Order, strClass)
		' Only the error count is cleared; warnings are added to whatever NumWarn already holds.
		NumErr = 0

		' FTA reads the file into ObsFields. If it reports a problem through ErrMsg, the routine
		' returns before any error file is created.
		Call FTA(LvlFileName, ObsFields, strFileType, ErrMsg, False)
		If ErrMsg <> "" Then
			Exit Sub
		End If

		FreeNum = CShort(FreeFile())

		'open error file
		ErrFile = Left(LvlFileName, Len(LvlFileName) - 4) & "_lvl.err"
		' The report goes beside the input file: the last four characters (the extension) are cut
		' and "_lvl.err" appended, so "run1.dat" becomes "run1_lvl.err". ErrFile is not declared
		' here, so the path stays available outside this routine.
		FileOpen(FreeNum, ErrFile, OpenMode.Output)

		'write header line to error file
		PrintLine(FreeNum, New Object() {"LINE  COL   ERROR/WARNING"})

		' Each report line is the 1-based file line number formatted five wide, then a column
		' range such as " 42-46 " or seven spaces, then the message.
		For i = LBound(ObsFields) To UBound(ObsFields)

			'make all lines same length
			LineLen = CShort(Len(ObsFields(i)))
			' A zero-length line goes to the Else branch and stays empty, so its record type is ""
			' and it falls into the do-nothing case. Lines longer than 104 characters lose
			' everything past column 104.
			If LineLen > 0 And LineLen < 104 Then
				ObsFields(i) = ObsFields(i) & Space(104 - LineLen)
			Else
				ObsFields(i) = Left(ObsFields(i), 104)
			End If

			'check for duplicate lines
			If Trim(Left(ObsFields(i), 104)) = Trim(Left(intText, 104)) Then
				' Each line is compared with the one before it, so only adjacent repeats are
				' caught. Two blank lines in a row, or a blank first line, also compare equal and
				' are reported as duplicates.
				Print(FreeNum, Fmt(i + 1, "####0") & Space(7))
				PrintLine(FreeNum, "Error-Duplicate Record")
				' Left(...,104) drops any number an earlier check already appended, so a line
				' flagged several times ends with exactly one five-character line-number tag past
				' column 104.
				ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
				NumErr = NumErr + 1
			End If

			' Stored after any tag is appended; the duplicate test cuts back to 104 columns, so
			' the tag never affects the next comparison.
			intText = ObsFields(i)

			'validate record type
			RecType = UCase(Left(ObsFields(i), 1))

			' RecType is upper-cased, so lower-case record letters reach the same checks.
			Select Case RecType

				Case "A"    'agency record

					' A blank agency name is only a warning; no other agency field is checked.
					If Trim(Mid(ObsFields(i), 3, 78)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03-80 ")
						PrintLine(FreeNum, "Warning-Agency full name blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumWarn = NumWarn + 1
					End If

				Case "B"    'beginning record

					' Starts the section assuming upper and lower probe temperatures match
					' exactly. Any S record with a nonzero gradient or blank probe readings clears
					' it, so the E-record warning appears only when every setup had identical
					' readings.
					Warn = True
					' Saved for the rod-316 elevation parity test in later S records of this
					' section.
					lastComment = ObsFields(i)

					' blnSectionOpen is True while a section opened by a B, R or S record has not yet been
					' closed by an E or X record.
					If blnSectionOpen Then
						'previous section has no ending record
						Print(FreeNum, Fmt(i + 1, "####0") & Space(7))
						PrintLine(FreeNum, "Error-No ending record found")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					' After the error is counted, inst1 is set so each following B record does not
					' repeat it.
					If Not inst1 Then
						Print(FreeNum, Fmt(i + 1, "####0") & Space(7))
						PrintLine(FreeNum, "Error-No instrument record found")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
						inst1 = True
					End If

					' Initials are three characters in columns 3-5. Blanks are allowed inside, but
					' every other character must be an upper-case letter A to Z (codes 65 to 90).
					SS1 = Mid(ObsFields(i), 3, 3)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03-05 ")
						PrintLine(FreeNum, "Error-Observer's initials blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else

						' The literal "DXD" is rejected outright, before the per-character test.
						If SS1 = "DXD" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 03-05 ")
							PrintLine(FreeNum, "Error-Invalid observer's initials")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							' Exit For stops at the first bad character, so a field with several
							' bad characters still adds just one error.
							For v = 1 To 3
								If Mid(SS1, v, 1) <> " " Then
									If Asc(Mid(SS1, v, 1)) < 65 Or Asc(Mid(SS1, v, 1)) > 90 Then
										Print(FreeNum, Fmt(i + 1, "####0") & " 03-05 ")
										PrintLine(FreeNum, "Error-Invalid character(s) in observer's initials")
										ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
										NumErr = NumErr + 1
										Exit For
									End If
								End If
							Next v
						End If
					End If

					SS1 = Mid(ObsFields(i), 7, 3)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 07-09 ")
						PrintLine(FreeNum, "Error-Recorder's initials blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else

						If SS1 = "DXD" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 07-09 ")
							PrintLine(FreeNum, "Error-Invalid recorder's initials")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							For v = 1 To 3
								If Mid(SS1, v, 1) <> " " Then
									If Asc(Mid(SS1, v, 1)) < 65 Or Asc(Mid(SS1, v, 1)) > 90 Then
										Print(FreeNum, Fmt(i + 1, "####0") & " 07-09 ")
										PrintLine(FreeNum, "Error-Invalid character(s) in recorder's initials")
										ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
										NumErr = NumErr + 1
										Exit For
									End If
								End If
							Next v
						End If
					End If
					' Taken before the blank and zero checks, so a blank field leaves BSNo at 0. O
					' records and the E record compare against that value.
					BSNo = CShort(Val(Mid(ObsFields(i), 11, 4)))
					EndPtNo = 0
					If Trim(Mid(ObsFields(i), 11, 4)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 11-14 ")
						PrintLine(FreeNum, "Error-Starting point number blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Val(Mid(ObsFields(i), 11, 4)) = 0 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 11-14 ")
							PrintLine(FreeNum, "Error-Starting point number zero")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					' The message names the point by the trimmed number from columns 11-14.
					If Trim(Mid(ObsFields(i), 16, 25)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 16-40 ")
						Print(FreeNum, "Error-Starting mark designation for point ")
						PrintLine(FreeNum, Trim(Mid(ObsFields(i), 11, 4)) & " blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If
					' Per-setup arrays are reset to one element. Slot 0 is filled just below, and
					' S records grow them with ReDim Preserve.
					ReDim Temp(0)
					ReDim FD(0)
					SS1 = Mid(ObsFields(i), 42, 5)

					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 42-46 ")
						PrintLine(FreeNum, "Error-Starting temperature blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Not IsValidTemp(SS1, TempScale) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 42-46 ")
							PrintLine(FreeNum, "Error-Invalid starting temperature")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							'don't convert colTemp here
							If TempScale = "F" Then
								' Both values are still in Fahrenheit here, so the 20 degree
								' Celsius limit becomes 36 (20 x 9/5). For example, a collimation
								' temperature of 50 and a start temperature of 90 differ by 40 and
								' get the warning.
								If Math.Abs(CollTemp - Val(SS1)) > 36 Then
									Print(FreeNum, Fmt(i + 1, "####0") & " 42-46 ")
									PrintLine(FreeNum, "Warning-Start temp > 20 deg C different from collimation temp")
									ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
									NumWarn = NumWarn + 1
								End If
								' Temp(0) is always stored in Celsius, because the E record
								' compares it with the ending temperature after its own
								' conversion.
								Temp(0) = FtoC(Val(SS1))
							Else
								If Math.Abs(CollTemp - Val(SS1)) > 20 Then
									Print(FreeNum, Fmt(i + 1, "####0") & " 42-46 ")
									PrintLine(FreeNum, "Warning-Start temp > 20 deg C different from collimation temp")
									ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
									NumWarn = NumWarn + 1
								End If
								Temp(0) = CSng(Val(SS1))
							End If

						End If
					End If

					' Wind (column 48) and sun (column 50) codes share one validator,
					' IsValidWindSun.
					SS1 = Mid(ObsFields(i), 48, 1)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 48    ")
						PrintLine(FreeNum, "Error-Wind code blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Not IsValidWindSun(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 48    ")
							PrintLine(FreeNum, "Error-Invalid wind code")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					SS1 = Mid(ObsFields(i), 50, 1)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 50    ")
						PrintLine(FreeNum, "Error-Sun code blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Not IsValidWindSun(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 50    ")
							PrintLine(FreeNum, "Error-Invalid sun code")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If
					SS1 = Mid(ObsFields(i), 52, 4)
					' Val turns "0830" into 830, so the later end-time comparison works on hhmm
					' integers.
					LastTime = CShort(Val(SS1))
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 52-55 ")
						PrintLine(FreeNum, "Error-Start time blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Not IsValidTime(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 52-55 ")
							PrintLine(FreeNum, "Error-Invalid starting time")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							' A valid time whose hour is below 05 gets only a warning, since it
							' may be a 12-hour afternoon time.
							If Val(Left(SS1, 2)) < 5 Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 52-55 ")
								PrintLine(FreeNum, "Warning-Starting time < 0500.  May be PM rather than 24-hr time")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumWarn = NumWarn + 1
							End If
						End If
					End If

					'check COLLIMATION DATE

					SS1 = Mid(ObsFields(i), 57, 6)
					' Compares the raw yymmdd text with the date from the last valid C record. If
					' no C record has set a date yet, LastColldate is empty and any nonblank
					' running date is reported.
					If SS1 <> LastColldate Then
						Print(FreeNum, Fmt(i + 1, "####0") & Space(7))
						PrintLine(FreeNum, "Error-No collimation record found for " & SS1 & " or col date invalid")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
						LastColldate = SS1
					End If

					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 57-62 ")
						PrintLine(FreeNum, "Error-Running date blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1

					Else
						' A module-level century of 18 to 20 is used as given. Otherwise a
						' two-digit year of 51 or more gets "19" and 50 or less gets "20", giving
						' an eight-character yyyymmdd string for isValidDate.
						If Val(strCentury) >= 18 And Val(strCentury) <= 20 Then
							SS1 = strCentury & SS1
						Else
							If Val(Left(SS1, 2)) > 50 Then
								SS1 = "19" & SS1
							Else
								SS1 = "20" & SS1
							End If
						End If

						If Not isValidDate(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 57-62 ")
							PrintLine(FreeNum, "Error-Invalid running date")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					SS1 = Mid(ObsFields(i), 64, 1)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 64    ")
						PrintLine(FreeNum, "Error-Rod on mark number blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' Only 1 or 2 is accepted. Non-numeric text has a Val of 0 and fails as
						' well.
						If Val(SS1) = 0 Or Val(SS1) > 2 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 64    ")
							PrintLine(FreeNum, "Error-Invalid rod on mark number")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					If Trim(Mid(ObsFields(i), 66, 4)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 66-69 ")
						PrintLine(FreeNum, "Error-Height of instrument blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Val(Mid(ObsFields(i), 66, 4)) = 0 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 66-69 ")
							PrintLine(FreeNum, "Error-Height of instrument zero")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							' A nonzero height outside 1 to 3 (meters, per the message) is only a
							' warning.
							If Val(Mid(ObsFields(i), 66, 4)) < 1 Or Val(Mid(ObsFields(i), 66, 4)) > 3 Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 66-69 ")
								PrintLine(FreeNum, "Warning-Unusual instrument height.  Should be 1-3 meters.")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumWarn = NumWarn + 1
							End If
						End If
					End If

					' Probe heights are required only when the gradient indicator in column 79 is
					' "O".
					If Trim(Mid(ObsFields(i), 71, 3)) = "" And Mid(ObsFields(i), 79, 1) = "O" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 71-73 ")
						PrintLine(FreeNum, "Error-Lower probe height missing")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Trim(Mid(ObsFields(i), 75, 3)) = "" And Mid(ObsFields(i), 79, 1) = "O" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 75-77 ")
						PrintLine(FreeNum, "Error-Upper probe height missing")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					' Heights are compared numerically, so a blank lower height (0) never exceeds
					' the upper one.
					If Val(Mid(ObsFields(i), 71, 3)) > Val(Mid(ObsFields(i), 75, 3)) Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 71-77 ")
						PrintLine(FreeNum, "Error-Lower probe height higher than upper probe height")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					' A blank middle height is 0 and passes this test.
					If Val(Mid(ObsFields(i), 81, 3)) > Val(Mid(ObsFields(i), 75, 3)) Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 81-83 ")
						PrintLine(FreeNum, "Error-Middle probe height higher than upper probe height")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Mid(ObsFields(i), 79, 1)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 79    ")
						PrintLine(FreeNum, "Error-Temperature gradient indicator blank")
						NumErr = NumErr + 1
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						warning = True
					Else
						' Only "O" or "P" is accepted. The warning flag set here is replaced a few
						' lines below, once the indicator's value is known.
						If SS1 <> "O" And SS1 <> "P" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 79    ")
							PrintLine(FreeNum, "Error-Invalid temperature gradient indicator")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
							warning = True
						End If

					End If

					'initialize variables
					SetupCount = 0    'no setups encountered yet
					' Section totals start from zero at each B record. The E record also clears
					' them, so this matters when the previous section had no E record.
					SumDistBk = 0
					SumDistFs = 0
					GrPrTemp = 0

					' The "Predict Temps" hint on blank probe readings is printed only when the
					' indicator is not "O".
					If Mid(ObsFields(i), 79, 1) = "O" Then
						warning = False
					Else
						warning = True
					End If
					' Set even if the record had errors, so following S and O records are not also
					' reported as out of order.
					blnSectionOpen = True
					Warn = True

				Case "C"    'collimation record

					If Not inst1 Then
						Print(FreeNum, Fmt(i + 1, "####0") & Space(7))
						PrintLine(FreeNum, "Error-Instrument record must precede a collimation record")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Mid(ObsFields(i), 3, 3)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03-05 ")
						PrintLine(FreeNum, "Error-Instrument code blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Val(SS1) < 200 Or Val(SS1) > 299 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 03-05 ")
							PrintLine(FreeNum, "Error-Invalid instrument code")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					If Trim(Mid(ObsFields(i), 7, 8)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 07-14 ")
						PrintLine(FreeNum, "Error-instrument serial number blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Mid(ObsFields(i), 16, 4)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 16-19 ")
						PrintLine(FreeNum, "Error-Time of collimation determination blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Not IsValidTime(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 16-19 ")
							PrintLine(FreeNum, "Error-Invalid collimation time")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							If Val(Left(SS1, 2)) < 5 Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 16-19 ")
								PrintLine(FreeNum, "Warning-Collimation time < 0500.  May be PM rather than 24-hr time")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumWarn = NumWarn + 1
							End If
						End If
					End If

					SS1 = Mid(ObsFields(i), 21, 6)
					' Columns 21-26 are yymmdd; they are rearranged into mm/dd/yy for IsDate.
					SS2 = Mid(SS1, 3, 2) & "/" & Mid(SS1, 5, 2) & "/" & Left(SS1, 2)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 21-26 ")
						PrintLine(FreeNum, "Error-Date of collimation determination blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' Only a date IsDate accepts updates LastColldate and ColDate; an invalid
						' one leaves the previous collimation date in force for later B records.
						If IsDate(SS2) Then
							LastColldate = SS1
							ColDate = CDate(SS2)
						Else
							Print(FreeNum, Fmt(i + 1, "####0") & " 21-26 ")
							PrintLine(FreeNum, "Error-Invalid collimation date")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					SS1 = Mid(ObsFields(i), 28, 6)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 28-33 ")
						PrintLine(FreeNum, "Error-Collimation value blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' The absolute value is compared with MaxCol, so both signs share the
						' limit. The report shows the value with three decimals and the limit as
						' plus or minus MaxCol.
						If Math.Abs(Val(SS1)) > MaxCol Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 28-33 ")
							Print(FreeNum, "Warning-Collimation value (")
							Print(FreeNum, Fmt(SS1, "#0.000"))
							Print(FreeNum, ") exceeds limit (" & Chr(177))
							PrintLine(FreeNum, Format(MaxCol, "0.000") & ")")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumWarn = NumWarn + 1
						End If
					End If

					SS1 = Mid(ObsFields(i), 35, 1)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 35-35 ")
						PrintLine(FreeNum, "Error-Collimation applied indicator blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Trim(SS1) <> "Y" And Trim(SS1) <> "N" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 35-35 ")
							PrintLine(FreeNum, "Error-Invalid collimation applied indicator")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					SS1 = Mid(ObsFields(i), 37, 5)
					' A blank field, or one holding just a decimal point, is only a warning, and
					' CollTemp then keeps its previous value.
					If Trim(SS1) = "" Or Trim(SS1) = "." Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 37-41 ")
						PrintLine(FreeNum, "Warning-Collimation temperature blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumWarn = NumWarn + 1
					Else
						If Not IsValidTemp(SS1, TempScale) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 37-41 ")
							PrintLine(FreeNum, "Error-Invalid collimation temperature")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							' Kept unconverted; the B record compares it in the same scale as its
							' start temperature.
							CollTemp = CSng(Val(SS1))
						End If
					End If

					If Mid(ObsFields(i), 43, 1) <> "F" And Mid(ObsFields(i), 43, 1) <> "C" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 43    ")
						PrintLine(FreeNum, "Error-Invalid temperature scale indicator")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Mid(ObsFields(i), 43, 1) <> Mid(InstRdg, 70, 1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 43    ")
							PrintLine(FreeNum, "Error-Temperature scale in C-record does not match I-record.")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							TempScale = Mid(ObsFields(i), 43, 1)
						End If
					End If

				' "D" is listed on its own but gets the same kind of error as any unknown record
				' type.
				Case "D"
					Print(FreeNum, Fmt((i + 1), "####0") & "       ")
					PrintLine(FreeNum, "Error-Invlaid record type")
					ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
					NumErr = NumErr + 1


				Case "E"    'ending record
					If SetupCount = 0 Then
						' When no S records were counted, the routine seeds the accumulators from
						' the E record's own setup count and means. Each Temp slot takes the
						' record's mean upper probe value, and the sums are mean times count, so
						' the later mean checks compare the E record with its own fields.
						SetupCount = CShort(Val(Mid(ObsFields(i), 49, 3)))
						ReDim Temp(SetupCount)
						ReDim FD(SetupCount)
						For v = 1 To SetupCount
							Temp(v) = CSng(Val(Mid(ObsFields(i), 83, 5)))
							If TempScale = "F" Then Temp(v) = FtoC(Temp(v))
						Next v
						If TempScale = "F" Then
							SS1 = Str(FtoC(Val(Mid(ObsFields(i), 77, 5))))
						Else
							SS1 = Mid(ObsFields(i), 77, 5)
						End If
						LoProbeTemp = Val(SS1) * SetupCount
						If TempScale = "F" Then
							SS1 = Str(FtoC(Val(Mid(ObsFields(i), 83, 5))))
						Else
							SS1 = Mid(ObsFields(i), 83, 5)
						End If
						MeanUpPrRdg = Val(SS1) * SetupCount
					End If

					' Ending point number sits in columns 3-6; blank and zero are separate errors.
					If Trim(Mid(ObsFields(i), 3, 4)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03-06 ")
						PrintLine(FreeNum, "Error-Ending point number blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Val(Mid(ObsFields(i), 3, 4)) = 0 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 03-06 ")
							PrintLine(FreeNum, "Error-Ending point number zero")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					' Because BSNo is reset to 0 at each E or X record, an E whose ending number
					' is blank or zero also matches it and adds this error.
					EndPtNo = CShort(Val(Mid(ObsFields(i), 3, 4)))
					If BSNo = EndPtNo Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03-06 ")
						PrintLine(FreeNum, "Error-Ending point = starting point")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Mid(ObsFields(i), 8, 25)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 08-32 ")
						Print(FreeNum, "Error-Ending mark designation for point ")
						PrintLine(FreeNum, Trim(Mid(ObsFields(i), 3, 4)) & " blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					' The value is trimmed before IsValidTemp, unlike the B record's start
					' temperature.
					SS1 = Trim(Mid(ObsFields(i), 34, 5))
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 34-38 ")
						PrintLine(FreeNum, "Error-Ending temperature blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Not IsValidTemp(SS1, TempScale) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 34-38 ")
							PrintLine(FreeNum, "Error-Invalid ending temperature")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							If TempScale = "F" Then
								' The ending temperature is converted to Celsius to match Temp(0)
								' and the probe sums.
								SetupTemp = FtoC(Val(SS1))
							Else
								SetupTemp = CSng(Val(SS1))
							End If

							' Mean upper probe temperature of the section. For example, sums of
							' 62.0 over 4 setups give 15.5.
							SetupMidPrTemp = CSng(MeanUpPrRdg / SetupCount)
							' ElseIf means at most one of the two temperature errors is reported.
							' A start-to-end difference over 20 degrees hides the check against
							' the mean.
							If Math.Abs(SetupTemp - Temp(0)) > 20 Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 34-38 ")
								PrintLine(FreeNum, "Error-Difference between starting and ending temps exceeds 20 deg C")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							ElseIf Math.Abs(SetupTemp - SetupMidPrTemp) > 10 Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 34-38 ")
								PrintLine(FreeNum, "Error-Difference between mean temperature and ending temperaturee > 10 deg C")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						End If
					End If

					SS1 = Mid(ObsFields(i), 40, 1)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 40    ")
						PrintLine(FreeNum, "Error-Wind code blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Not IsValidWindSun(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 40    ")
							PrintLine(FreeNum, "Error-Invalid wind code")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					SS1 = Mid(ObsFields(i), 42, 1)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 42    ")
						PrintLine(FreeNum, "Error-Sun code blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Not IsValidWindSun(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 42    ")
							PrintLine(FreeNum, "Error-Invalid sun code")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					SS1 = Mid(ObsFields(i), 44, 4)
					' Val on the raw text gives the hhmm integer even when the field is blank (0),
					' so the comparison below always runs.
					EndTime = CShort(Val(SS1))
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 44-47 ")
						PrintLine(FreeNum, "Error-Ending time blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Not IsValidTime(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 44-47 ")
							PrintLine(FreeNum, "Error-Invalid ending time")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							If Val(Left(SS1, 2)) < 5 Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 44-47 ")
								PrintLine(FreeNum, "Warning-Ending time < 0500.  May be PM rather than 24-hr time")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumWarn = NumWarn + 1
							End If

						End If
					End If

					' Compares hhmm integers, so 1015 against a start of 830 passes. A blank end
					' time (0) is reported as earlier than any nonzero start.
					If EndTime < LastTime Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 44-47 ")
						PrintLine(FreeNum, "Error-Ending time before starting time")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					ElseIf EndTime = LastTime Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 44-47 ")
						PrintLine(FreeNum, "Error-Ending time same as starting time")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Mid(ObsFields(i), 49, 3)
					If Val(SS1) = 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 49-51 ")
						PrintLine(FreeNum, "Error-Invalid number of setups")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' The even-count warning applies only when the count is odd, rod 1 code is
						' not 316, the two rod serials differ and the order is not 3.
						If Val(SS1) Mod 2 <> 0 And Val(Mid(InstRdg, 22, 3)) <> "316" And Trim(LastInst) <> Trim(LastRodSetup) And Order <> "3" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 49-51 ")
							PrintLine(FreeNum, "Warning-Even number of setups required with two rods")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumWarn = NumWarn + 1
						End If
					End If

					' Uses the same setup-count text as above, so a count over 40 can get both
					' this warning and the odd-count warning.
					If Val(SS1) > 40 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 49-51 ")
						PrintLine(FreeNum, "Warning-Number of setups exceeds 40")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumWarn = NumWarn + 1
					End If

					SS1 = Mid(ObsFields(i), 53, 5)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 53-57 ")
						PrintLine(FreeNum, "Error-Running imbalance blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' The running imbalance must agree with total backsight minus total
						' foresight within 0.2. For example, sums of 120.4 and 119.8 give 0.6: a
						' field of 0.5 passes, but 0.9 (off by 0.3) is an error.
						If Math.Abs(Val(SS1) - (SumDistBk - SumDistFs)) > 0.2 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 53-57 ")
							Print(FreeNum, "Error-Running imbalance (" & Trim(SS1))
							Print(FreeNum, ") does not check setup data (")
							PrintLine(FreeNum, Format(SumDistBk - SumDistFs, "##0.0") & ")")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							' The limit test runs only after the field agrees with the setup data,
							' so one bad field never gets both messages.
							If Math.Abs(Val(SS1)) > RunImbLimit Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 53-57 ")
								Print(FreeNum, "Warning-Running imbalance limit (" & Chr(177))
								PrintLine(FreeNum, Format(RunImbLimit, "##") & ") Exceeded")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumWarn = NumWarn + 1
							End If
						End If
					End If

					SS1 = Mid(ObsFields(i), 59, 6)
					If Val(SS1) <= 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 59-64 ")
						PrintLine(FreeNum, "Error-Invalid section length")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' Section length must equal the sum of backsight and foresight distances
						' within 0.2.
						If Math.Abs(Val(SS1) - (SumDistBk + SumDistFs)) > 0.2 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 59-64 ")
							Print(FreeNum, "Error-Running distance (" & Trim(SS1))
							Print(FreeNum, ") does not check setup data (")
							PrintLine(FreeNum, Format(SumDistBk + SumDistFs, "###0.00") & ")")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					SS1 = Mid(ObsFields(i), 66, 10)
					If Val(SS1) = 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 66-75 ")
						PrintLine(FreeNum, "Error-Elevation difference exactly zero or blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' GenElev is the section's accumulated elevation difference from S and O
						' records. The field must match it within 0.0002, and the report prints
						' the computed value with five decimals.
						If Math.Abs(Val(SS1) - GenElev) > 0.0002 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 66-75 ")
							Print(FreeNum, "Error-Elevation difference (" & Trim(SS1))
							Print(FreeNum, ") does not check setup data (")
							PrintLine(FreeNum, Format(GenElev, "###0.00000") & ")")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					' Lines are padded to 104 columns, so column 89 is never empty. Only a blank
					' or "F" is accepted.
					If Mid(ObsFields(i), 89, 1) <> "" And Mid(ObsFields(i), 89, 1) <> " " And Mid(ObsFields(i), 89, 1) <> "F" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 89    ")
						PrintLine(FreeNum, "Error-Invalid field rejection code")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					' The ending rod on mark must be 1 or 2, checked as text rather than by Val.
					If Mid(ObsFields(i), 91, 1) = "" Or Mid(ObsFields(i), 91, 1) = " " Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 91    ")
						PrintLine(FreeNum, "Error-Ending rod-on-mk missing")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Mid(ObsFields(i), 91, 1) <> "1" And Mid(ObsFields(i), 91, 1) <> "2" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 91    ")
							PrintLine(FreeNum, "Error-Invalid rod-on-mk number")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If


					SS1 = Mid(ObsFields(i), 77, 5)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 77-81 ")
						PrintLine(FreeNum, "Error-Mean lower probe temperature blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' Converting to Celsius keeps the comparison in the same units as
						' LoProbeTemp.
						If TempScale = "F" Then
							SS1 = Format(FtoC(Val(SS1)), "")
						End If
						' The mean lower probe temperature must be within 0.1 of the section
						' average. For example, a sum of 62.0 over 4 setups gives 15.5, so a field
						' of 15.8 is reported with the expected value 15.5, shown in Fahrenheit
						' again for Fahrenheit files.
						If Math.Abs(LoProbeTemp / SetupCount - Val(SS1)) > 0.1 Then
							If TempScale = "F" Then
								SS2 = Format(CtoF(LoProbeTemp / SetupCount), "##0.0")
							Else
								SS2 = Format(LoProbeTemp / SetupCount, "##0.0")
							End If
							Print(FreeNum, Fmt(i + 1, "####0") & " 77-81 ")
							Print(FreeNum, "Error-Mean lower probe temperature (" & Trim(Mid(ObsFields(i), 77, 5)))
							PrintLine(FreeNum, ") does not check setup data (" & SS2 & ")")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					' Mean middle probe temperature is optional; it is checked only when present,
					' and blank middle readings in S records added 0 to its sum.
					SS1 = Mid(ObsFields(i), 93, 5)
					If Trim(SS1) <> "" Then
						If TempScale = "F" Then
							SS1 = Format(FtoC(Val(SS1)), "")
						End If
						If Math.Abs(MeanMiddlePrRdg / SetupCount - Val(SS1)) > 0.1 Then
							If TempScale = "F" Then
								SS2 = Format(CtoF(MeanMiddlePrRdg / SetupCount), "##0.0")
							Else
								SS2 = Format(MeanMiddlePrRdg / SetupCount, "##0.0")
							End If
							Print(FreeNum, Fmt(i + 1, "####0") & " 93-97 ")
							Print(FreeNum, "Error-Mean middle probe temperature (" & Trim(Mid(ObsFields(i), 93, 5)))
							PrintLine(FreeNum, ") does not check setup data (" & SS2 & ")")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					' Same 0.1 check as the lower probe, against the section's upper probe sum.
					SS1 = Mid(ObsFields(i), 83, 5)
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 83-87 ")
						PrintLine(FreeNum, "Error-Mean upper probe temperature blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If TempScale = "F" Then
							SS1 = Format(FtoC(Val(SS1)), "")
						End If
						If Math.Abs(MeanUpPrRdg / SetupCount - Val(SS1)) > 0.1 Then
							If TempScale = "F" Then
								SS2 = Format(CtoF(MeanUpPrRdg / SetupCount), "##0.0")
							Else
								SS2 = Format(MeanUpPrRdg / SetupCount, "##0.0")
							End If
							Print(FreeNum, Fmt(i + 1, "####0") & " 83-87 ")
							Print(FreeNum, "Error-Mean upper probe temperature (" & Trim(Mid(ObsFields(i), 83, 5)))
							PrintLine(FreeNum, ") does not check setup data (" & SS2 & ")")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					' Slot 0 holds the starting temperature and is skipped. Each setup's upper
					' probe temperature more than 3 degrees from the section mean gets a warning
					' against that setup's own file line, from FD.
					For v = 0 To SetupCount
						If v > 0 Then
							If Math.Abs(MeanUpPrRdg / SetupCount - Temp(v)) > 3 Then
								Print(FreeNum, Fmt(FD(v), "####0") & " 83-87 ")
								Print(FreeNum, TAB(13), "Warning-Setup " & Format(v, ""))
								PrintLine(FreeNum, " temperature > 3 deg C different from mean")
								' The tag goes on the setup's line (array index FD - 1). Setups
								' without probe readings have FD 0 and are not tagged, though
								' their 0 temperature can still cause a warning.
								If FD(v) > 1 Then ObsFields(FD(v) - 1) = Left(ObsFields(FD(v) - 1), 104) & Fmt(FD(v), "####0")
								NumWarn = NumWarn + 1
							End If
						End If
					Next v

					' Still True only if every setup in the section had upper and lower probe
					' readings exactly equal.
					If Warn Then
						Print(FreeNum, Fmt(i + 1, "####0") & "       ")
						PrintLine(FreeNum, "Warning! - Upper and lower probe temps match exactly!")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumWarn = NumWarn + 1
					End If

					' Clears the section state so the next B record starts fresh; X records do the
					' same.
					SumDistBk = 0
					GenElev = 0
					EndPtNo = 0
					SumDistFs = 0
					BSNo = 0
					SetupCount = 0
					LoProbeTemp = 0
					MeanUpPrRdg = 0
					MeanMiddlePrRdg = 0
					blnSectionOpen = False

				Case "I"    'instrument record
					InstRdg = ObsFields(i)
					inst1 = True
					If Val(Mid(ObsFields(i), 3, 3)) < 200 Or Val(Mid(ObsFields(i), 3, 3)) > 299 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03-05 ")
						PrintLine(FreeNum, "Error-Invalid instrument code")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Trim(Mid(ObsFields(i), 7, 8)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 07-14 ")
						PrintLine(FreeNum, "Error-Instrument serial number blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' When a C record follows directly, its yymmdd date is rearranged to
						' mm/dd/yy and passed to GetInstData. AndAlso prevents reading past the
						' last line.
						If i < UBound(ObsFields) AndAlso Left(ObsFields(i + 1), 1) = "C" Then
							SS2 = Mid(ObsFields(i + 1), 23, 2) & "/" & Mid(ObsFields(i + 1), 25, 2) & "/" & Mid(ObsFields(i + 1), 21, 2)

							If IsDate(SS2) Then
								ColDate = CDate(SS2)
								GetInstData(Trim(Mid(ObsFields(i), 7, 8)), SS1, ColDate, ErrMsg)
							Else
								Print(FreeNum, Fmt(i + 1, "####0") & " 21-26 ")
								PrintLine(FreeNum, "Error-Invalid observation date")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						Else
							GetInstData(Trim(Mid(ObsFields(i), 7, 8)), SS1, ColDate, ErrMsg)
						End If

						' GetInstData returns an entry in SS1 whose characters 11-13 must equal
						' the instrument code in columns 3-5.
						If Mid(ObsFields(i), 3, 3) <> Mid(SS1, 11, 3) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 03-14 ")
							PrintLine(FreeNum, "Error-Instrument code does not match instrument serial number")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					If Trim(Mid(ObsFields(i), 16, 3)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 16-18 ")
						PrintLine(FreeNum, "Error-Stadia factor blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Mid(ObsFields(i), 20, 1) <> "H" And Mid(ObsFields(i), 20, 1) <> "F" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 20    ")
						PrintLine(FreeNum, "Error-Invalid stadia code")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Trim(Mid(ObsFields(i), 22, 3)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 22-24 ")
						PrintLine(FreeNum, "Error-Rod 1 code blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' Rod codes are the 300 series, 300 to 399, for both rods.
						If Val(Mid(ObsFields(i), 22, 3)) < 300 Or Val(Mid(ObsFields(i), 22, 3)) > 399 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 22-24 ")
							PrintLine(FreeNum, "Error-Invalid rod 1 code")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					If Trim(Mid(ObsFields(i), 26, 8)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 26-33 ")
						PrintLine(FreeNum, "Error-Rod 1 serial number blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' GetRodData fills SS1 with the entry for the serial; characters 11-13
						' must repeat the rod code from the record.
						Call GetRodData(Trim(Mid(ObsFields(i), 26, 8)), 1, SS1, ErrMsg)
						If Mid(ObsFields(i), 22, 3) <> Mid(SS1, 11, 3) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 22-33 ")
							PrintLine(FreeNum, "Error-Rod 1 code does not match rod serial number")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					If Trim(Mid(ObsFields(i), 42, 3)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 42-44 ")
						PrintLine(FreeNum, "Error-Rod 2 code blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Val(Mid(ObsFields(i), 42, 3)) < 300 Or Val(Mid(ObsFields(i), 42, 3)) > 399 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 42-44 ")
							PrintLine(FreeNum, "Error-Invalid rod 2 code")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					If Trim(Mid(ObsFields(i), 46, 8)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 46-53 ")
						PrintLine(FreeNum, "Error-Rod 2 serial number blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						Call GetRodData(Trim(Mid(ObsFields(i), 46, 8)), 2, SS1, ErrMsg)
						If Mid(ObsFields(i), 42, 3) <> Mid(SS1, 11, 3) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 42-53 ")
							PrintLine(FreeNum, "Error-Rod 2 code does not match rod serial number")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					If Trim(Mid(ObsFields(i), 62, 2)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 62-63 ")
						PrintLine(FreeNum, "Error-Rod units blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Mid(ObsFields(i), 70, 1) <> "F" And Mid(ObsFields(i), 70, 1) <> "C" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 70    ")
						PrintLine(FreeNum, "Error-Invalid temperature scale indicator")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' Only a valid F or C replaces TempScale; otherwise the previous scale
						' stays in use.
						TempScale = Mid(ObsFields(i), 70, 1)
					End If

					If Trim(Mid(ObsFields(i), 72, 1)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 72    ")
						PrintLine(FreeNum, "Error-Time zone blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Trim(Mid(ObsFields(i), 74, 1)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 74    ")
						PrintLine(FreeNum, "Error-Order of leveling blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' Order is ByRef, so the caller sees the order read from the file.
						Order = Mid(ObsFields(i), 74, 1)
					End If

					If Trim(Mid(ObsFields(i), 76, 1)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 76    ")
						PrintLine(FreeNum, "Error-Class of leveling blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						strClass = Mid(ObsFields(i), 76, 1)
						' Tolerances are recomputed with the file's order and class. With rod 1
						' code 316, MinReads is then forced to 2.
						Call GetTolDistLimit(Order, strClass)
						If Mid(InstRdg, 22, 3) = "316" Then MinReads = 2
					End If

					' The inst.dat scan runs only when the serial differs from the last one
					' scanned. The message is preset and cleared when a line whose columns 14-21
					' match the serial is found.
					If Trim(Fld5) <> Trim(Mid(ObsFields(i), 7, 8)) Then
						inst2 = True
						Fld5 = Mid(InstRdg, 7, 8)
						ErrMsg = "Error-Instrument data for " & Trim(Fld5) & " not found in Inst.dat file"
						FreeNum2 = CShort(FreeFile())
						' inst.dat is read from SupportFilePath with its own file number, so the
						' open report file is unaffected.
						FileOpen(FreeNum2, SupportFilePath & "inst.dat", OpenMode.Input)
						While Not EOF(FreeNum2)
							strLine = LineInput(FreeNum2)
							If Trim(Mid(strLine, 14, 8)) = Trim(Fld5) Then
								ErrMsg = ""
								Exit While
							End If
						End While
						FileClose(FreeNum2)
					End If

					' Prints whatever ErrMsg holds at this point, including a message left by
					' GetInstData or GetRodData. The line is tagged but NumErr is not increased
					' here.
					If ErrMsg <> "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & "       ")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						PrintLine(FreeNum, ErrMsg)
					End If

					' Rod 1 is looked up again only when its serial changes; failures are reported
					' and counted.
					If LastRodSetup <> Mid(InstRdg, 26, 8) Then
						'rod 1 serial number
						inst2 = True
						LastRodSetup = Mid(InstRdg, 26, 8)
						Call GetRodData(LastRodSetup, 1, rodEntry, ErrMsg)
						If ErrMsg <> "" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 07-09 ")
							PrintLine(FreeNum, ErrMsg)
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					BackExtElev = Val(Mid(InstRdg, 35, 6)) / 200
					ForeExtElev = Val(Mid(InstRdg, 55, 6)) / 200

					' Rod 2 gets the same change-only lookup, keyed on the trimmed serial.
					If Trim(LastInst) <> Trim(Mid(InstRdg, 46, 8)) Then
						'rod 2 serial number
						inst2 = True
						LastInst = Mid(InstRdg, 46, 8)
						Call GetRodData(LastInst, 2, rodEntry, ErrMsg)
						If ErrMsg <> "" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 07-09 ")
							PrintLine(FreeNum, ErrMsg)
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

				Case "L"    'title record (line title)

					' Line title text in columns 3-80 must not be blank.
					If Trim(Mid(ObsFields(i), 3, 78)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03-80 ")
						PrintLine(FreeNum, "Error-Line title blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

				Case "N"    'note record

					' A blank note is only a warning.
					If Trim(Mid(ObsFields(i), 3, 78)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & "  3    ")
						PrintLine(FreeNum, "Warning-Note record blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumWarn = NumWarn + 1
					End If

				Case "O"    'offset record

					' O records belong inside a section opened by a B, R or S record. Unlike the S
					' record, this check does not open one.
					If Not blnSectionOpen Then
						Print(FreeNum, Fmt(i + 1, "####0") & Space(7))
						PrintLine(FreeNum, "Error-No B record found or offset record out of order")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Trim(Mid(ObsFields(i), 3, 4))

					If SS1 = "" Then
						If Trim(Mid(ObsFields(i), 8, 8)) <> "" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 03-06 ")
							PrintLine(FreeNum, "Error-Backsight point number blank")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					Else
						If Not IsNumeric(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 03-06 ")
							PrintLine(FreeNum, "Error-Invalid backsight point number")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							' The backsight point must be the section's starting point, BSNo, from
							' the B record.
							If Val(SS1) <> BSNo Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 03-06 ")
								PrintLine(FreeNum, "Error-Backsight point number <> starting point number")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						End If
					End If

					SS1 = Trim(Mid(ObsFields(i), 8, 8))
					If SS1 <> "" Then
						If Not IsNumeric(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 08-15 ")
							PrintLine(FreeNum, "Error-Invalid backsight offset")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							' Offsets must be numeric and not negative; their sign comes from the
							' direction code in column 25 or 49.
							If Val(SS1) < 0 Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 08-15 ")
								PrintLine(FreeNum, "Error-Invalid backsight offset")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						End If

						If Trim(Mid(ObsFields(i), 17, 2)) = "" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 17-18 ")
							PrintLine(FreeNum, "Warning-Number of backsight measurements blank")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumWarn = NumWarn + 1
						Else
							If Not IsNumeric(Mid(ObsFields(i), 17, 2)) Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 17-18 ")
								PrintLine(FreeNum, "Error-Invalid number of backsight measurements")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						End If
						If Trim(Mid(ObsFields(i), 20, 4)) <> "" Then
							If Not IsNumeric(Mid(ObsFields(i), 20, 4)) Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 20-23 ")
								PrintLine(FreeNum, "Error-Invalid standard error")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						End If
						If Trim(Mid(ObsFields(i), 25, 1)) = "" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 25    ")
							PrintLine(FreeNum, "Error-Offset direction blank")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							If Trim(Mid(ObsFields(i), 25, 1)) <> "A" And Trim(Mid(ObsFields(i), 25, 1)) <> "B" Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 25    ")
								PrintLine(FreeNum, "Error-Invalid offset direction")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						End If
					End If

					SS1 = Trim(Mid(ObsFields(i), 27, 4))
					If SS1 = "" Then
						If Trim(Mid(ObsFields(i), 32, 8)) <> "" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 27-30 ")
							PrintLine(FreeNum, "Error-Foresight point number blank")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					Else
						If Not IsNumeric(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 27-30 ")
							PrintLine(FreeNum, "Error-Invalid foresight point number")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							If Val(SS1) = BSNo Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 27-30 ")
								PrintLine(FreeNum, "Error-Foresight point number = starting point number")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						End If
					End If

					SS1 = Trim(Mid(ObsFields(i), 32, 8))
					If SS1 <> "" Then
						If Not IsNumeric(SS1) Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 32-39 ")
							PrintLine(FreeNum, "Error-Invalid foresight offset")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							If Val(SS1) < 0 Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 32-39 ")
								PrintLine(FreeNum, "Error-Invalid foresight offset")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						End If
						If Trim(Mid(ObsFields(i), 41, 2)) = "" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 41-42 ")
							PrintLine(FreeNum, "Warning-Number of foresight measurements blank")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumWarn = NumWarn + 1
						Else
							If Not IsNumeric(Mid(ObsFields(i), 41, 2)) Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 41-42 ")
								PrintLine(FreeNum, "Error-Invalid number of foresight measurements")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						End If
						If Trim(Mid(ObsFields(i), 44, 4)) <> "" Then
							If Not IsNumeric(Mid(ObsFields(i), 44, 4)) Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 44-47 ")
								PrintLine(FreeNum, "Error-Invalid standard error")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						End If
						If Trim(Mid(ObsFields(i), 49, 1)) = "" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 49    ")
							PrintLine(FreeNum, "Error-Offset direction blank")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							If Trim(Mid(ObsFields(i), 49, 1)) <> "A" And Trim(Mid(ObsFields(i), 49, 1)) <> "B" Then
								Print(FreeNum, Fmt(i + 1, "####0") & " 49    ")
								PrintLine(FreeNum, "Error-Invalid offset direction")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumErr = NumErr + 1
							End If
						End If
					End If

					' Offsets change GenElev by direction: a backsight offset subtracts for "A"
					' and adds for "B", and a foresight offset does the reverse. For example,
					' backsight 0.25 "A" and foresight 0.10 "B" change GenElev by -0.35.
					If Val(Mid(ObsFields(i), 8, 8)) <> 0 Then
						If Mid(ObsFields(i), 25, 1) = "A" Then
							GenElev = GenElev - Val(Mid(ObsFields(i), 8, 8))
						ElseIf Mid(ObsFields(i), 25, 1) = "B" Then
							GenElev = GenElev + Val(Mid(ObsFields(i), 8, 8))
						End If
					End If

					If Val(Mid(ObsFields(i), 32, 8)) <> 0 Then
						If Mid(ObsFields(i), 49, 1) = "A" Then
							GenElev = GenElev + Val(Mid(ObsFields(i), 32, 8))
						ElseIf Mid(ObsFields(i), 49, 1) = "B" Then
							GenElev = GenElev - Val(Mid(ObsFields(i), 32, 8))
						End If
					End If

				Case "P"    'accession number record

					' The accession prefix must be "L", followed by a numeric number in columns
					' 4-10; the ElseIf chain reports only the first failure.
					If Trim(Mid(ObsFields(i), 3, 1)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03    ")
						PrintLine(FreeNum, "Error-Accession prefix blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					ElseIf Mid(ObsFields(i), 3, 1) <> "L" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03    ")
						PrintLine(FreeNum, "Error-Invalid accession prefix")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					ElseIf Trim(Mid(ObsFields(i), 4, 7)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 04-08 ")
						PrintLine(FreeNum, "Error-Accession number blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					ElseIf Not IsNumeric(Trim(Mid(ObsFields(i), 4, 7))) Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 04-08 ")
						PrintLine(FreeNum, "Error-Invalid accession number")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Trim(Mid(ObsFields(i), 12, 68)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03-68 ")
						PrintLine(FreeNum, "Error-Project title blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

				Case "R"    'near and far BM record
					' An R record opens a section just as a B record does, so a following S or O
					' record is accepted.
					blnSectionOpen = True
					' Once set, nothing in this routine clears it, so the below-0.5-meter reading
					' checks in S records are skipped for the rest of the file.
					BackSideFirst = True
					If Trim(Mid(ObsFields(i), 3, 3)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03-05 ")
						PrintLine(FreeNum, "Error-observers initials blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Trim(Mid(ObsFields(i), 7, 3)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 07-09 ")
						PrintLine(FreeNum, "Error-recorders initials blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Trim(Mid(ObsFields(i), 11, 4)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 11-14 ")
						PrintLine(FreeNum, "Error-SSN nearby BM blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Trim(Mid(ObsFields(i), 16, 25)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 16-40 ")
						PrintLine(FreeNum, "Error-Designation of nearby BM blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Trim(Mid(ObsFields(i), 42, 4)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 42-45 ")
						PrintLine(FreeNum, "Error-SSN of far BM blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Trim(Mid(ObsFields(i), 47, 25)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 47-71 ")
						PrintLine(FreeNum, "Error-Designation of far BM blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Trim(Mid(ObsFields(i), 73, 1)) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 73-73 ")
						PrintLine(FreeNum, "Error-Near side indicator blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Trim(Mid(ObsFields(i), 75, 6))
					If Trim(SS1) = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 75-80 ")
						PrintLine(FreeNum, "Error-Observing date blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

				Case "S"    'setup record
					' A setup outside a section is reported once, and the section is then treated
					' as open.
					If Not blnSectionOpen Then
						Print(FreeNum, Fmt(i + 1, "####0") & "       ")
						PrintLine(FreeNum, "Error-Beginning record not found")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
						blnSectionOpen = True
					End If

					If Val(Mid(ObsFields(i), 2, 3)) = 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 02-04 ")
						PrintLine(FreeNum, "Error-Invalid setup number")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						' Setup numbers in columns 2-4 must run 1, 2, 3 within a section, so a gap
						' or repeat is reported on that line.
						If Val(Mid(ObsFields(i), 2, 3)) <> SetupCount + 1 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 02-04 ")
							PrintLine(FreeNum, "Error-Setup number out of sequence and/or setup missing")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					' A count of 0 or blank is not flagged; only counts from 1 up to MinReads - 1
					' get the warning.
					If Val(Mid(ObsFields(i), 14, 2)) > 0 And Val(Mid(ObsFields(i), 14, 2)) < MinReads Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 14-15 ")
						Print(FreeNum, "Warning-Number of measurements (")
						Print(FreeNum, Fmt(Mid(ObsFields(i), 14, 2), "##"))
						Print(FreeNum, ") less than required (")
						PrintLine(FreeNum, Format(MinReads, "##") & ")")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumWarn = NumWarn + 1
					End If

					If Val(Mid(ObsFields(i), 17, 4)) > StdErrTol Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 17-20 ")
						' When gblVOrder is "1", a standard error over 0.15 is an error.
						' Otherwise, exceeding StdErrTol is only a warning; foresight follows the
						' same rule below.
						If gblVOrder = "1" And Val(Mid(ObsFields(i), 17, 4)) > 0.15 Then
							Print(FreeNum, "Error-Standard error of backsight (")
							Print(FreeNum, Fmt(Mid(ObsFields(i), 17, 4), "0.00"))
							PrintLine(FreeNum, ") exceeds 0.15 mm")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							Print(FreeNum, "Warning-Standard error of backsight (")
							Print(FreeNum, Fmt(Mid(ObsFields(i), 17, 4), "0.00"))
							Print(FreeNum, ") exceeds limit (")
							PrintLine(FreeNum, Format(StdErrTol, "0.00") & ")")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumWarn = NumWarn + 1
						End If
					End If

					If Val(Mid(ObsFields(i), 22, 5)) = 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 22-26 ")
						PrintLine(FreeNum, "Error-Backsight distance zero")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					If Val(Mid(ObsFields(i), 36, 2)) > 0 And Val(Mid(ObsFields(i), 36, 2)) < MinReads Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 36-37 ")
						Print(FreeNum, "Warning-Number of measurements (")
						Print(FreeNum, Fmt(Mid(ObsFields(i), 36, 2), "##"))
						Print(FreeNum, ") less than required (")
						PrintLine(FreeNum, Format(MinReads, "##") & ")")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumWarn = NumWarn + 1
					End If

					If Val(Mid(ObsFields(i), 39, 4)) > StdErrTol Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 39-42 ")
						If gblVOrder = "1" And Val(Mid(ObsFields(i), 39, 4)) > 0.15 Then
							Print(FreeNum, "Error-Standard error of foresight (")
							Print(FreeNum, Fmt(Mid(ObsFields(i), 39, 4), "0.00"))
							PrintLine(FreeNum, ") exceeds 0.15 mm")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						Else
							Print(FreeNum, "Warning-Standard error of foresight (")
							Print(FreeNum, Fmt(Mid(ObsFields(i), 39, 4), "0.00"))
							Print(FreeNum, ") exceeds limit (")
							PrintLine(FreeNum, Format(StdErrTol, "0.00") & ")")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumWarn = NumWarn + 1
						End If
					End If

					If Val(Mid(ObsFields(i), 44, 5)) = 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 44-48 ")
						PrintLine(FreeNum, "Error-Foresight distance zero")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					' The count and arrays grow before the sums, so Temp and FD already have a
					' slot for this setup when probe readings are stored.
					SetupCount = SetupCount + 1
					ReDim Preserve Temp(SetupCount)
					ReDim Preserve FD(SetupCount)
					SumDistBk = SumDistBk + Val(Mid(ObsFields(i), 22, 5))
					SumDistFs = SumDistFs + Val(Mid(ObsFields(i), 44, 5))
					' DSD and DDD are the backsight and foresight readings from columns 5-12 and
					' 27-34.
					DSD = Val(Mid(ObsFields(i), 5, 8))
					DDD = Val(Mid(ObsFields(i), 27, 8))

					' The second reading pair is taken from columns 62-76 or 78-92, located by
					' finding decimal points. If neither layout matches, BackEnd and ForeEnd keep
					' the previous setup's values.
					If Mid(ObsFields(i), 63, 1) = "." And Mid(ObsFields(i), 71, 1) = "." Then
						BackEnd = Val(Mid(ObsFields(i), 62, 7))
						ForeEnd = Val(Mid(ObsFields(i), 70, 7))
					ElseIf Mid(ObsFields(i), 79, 1) = "." And Mid(ObsFields(i), 87, 1) = "." Then
						BackEnd = Val(Mid(ObsFields(i), 78, 7))
						ForeEnd = Val(Mid(ObsFields(i), 86, 7))
					End If

					If Mid(InstRdg, 22, 3) = "316" Then
						' With rod 1 code 316, the rod-on-mark digit from the B record plus the
						' setup number decides which extension value goes with which sight. An
						' even sum subtracts each side's own value; an odd sum swaps them.
						If (SetupCount + Val(Mid(lastComment, 64, 1))) Mod 2 = 0 Then
							BackEnd = BackEnd - BackExtElev
							ForeEnd = ForeEnd - ForeExtElev
						Else
							BackEnd = BackEnd - ForeExtElev
							ForeEnd = ForeEnd - BackExtElev
						End If
						' The two readings are averaged. For example, DSD 1.5, DDD 1.2, BackEnd
						' 1.8 and ForeEnd 1.5 give ((0.3) + (0.3)) / 2 = 0.3 added to GenElev.
						GenElev = GenElev + (((DSD - DDD) + (BackEnd - ForeEnd)) / 2)
					Else
						' For other rods, the second pair is averaged in only when it sits in
						' columns 78-92; otherwise only DSD - DDD is added.
						If Mid(ObsFields(i), 79, 1) = "." And Mid(ObsFields(i), 87, 1) = "." Then
							GenElev = GenElev + (((DSD - DDD) + (BackEnd - ForeEnd)) / 2)
						Else
							GenElev = GenElev + DSD - DDD
						End If
					End If

					' A DistLimit of 0 or less turns the distance warnings off.
					If Val(Mid(ObsFields(i), 22, 5)) > DistLimit And DistLimit > 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 22-26 ")
						Print(FreeNum, "Warning-Backsight distance (")
						Print(FreeNum, Fmt(Mid(ObsFields(i), 22, 5), "00.00"))
						Print(FreeNum, ") exceeds limit (")
						PrintLine(FreeNum, Format(DistLimit, "00") & ")")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumWarn = NumWarn + 1
					End If

					If Val(Mid(ObsFields(i), 44, 5)) > DistLimit And DistLimit > 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 44-48 ")
						Print(FreeNum, "Warning-Foresight distance (")
						Print(FreeNum, Fmt(Mid(ObsFields(i), 44, 5), "00.00"))
						Print(FreeNum, ") exceeds limit (")
						PrintLine(FreeNum, Format(DistLimit, "00") & ")")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumWarn = NumWarn + 1
					End If

					' The imbalance is backsight minus foresight distance, printed with its sign
					' and compared by absolute value with SUImbLimit.
					If Math.Abs(Val(Mid(ObsFields(i), 22, 5)) - Val(Mid(ObsFields(i), 44, 5))) > SUImbLimit Then
						Print(FreeNum, Fmt(i + 1, "####0"))
						Print(FreeNum, "       Warning-Setup imbalance (")
						Print(FreeNum, Fmt(Val(Mid(ObsFields(i), 22, 5)) - Val(Mid(ObsFields(i), 44, 5)), "##0.00"))
						Print(FreeNum, ") exceeds limit |")
						PrintLine(FreeNum, Format(SUImbLimit, "#0.00") & "|")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumWarn = NumWarn + 1
					End If

					If Not BackSideFirst Then
						' The first setup is exempt from the low backsight check.
						If DSD < 0.5 And SetupCount > 1 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 06-12 ")
							Print(FreeNum, "Warning-Backsight reading (" & Fmt(DSD, "0.00000"))
							PrintLine(FreeNum, ") below 0.5 meter")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumWarn = NumWarn + 1
						End If
						' A low foresight is not flagged when the next record is E (the last setup
						' of a section). OrElse keeps the next-line lookup from reading past the
						' end of the array.
						If DDD < 0.5 AndAlso (i = UBound(ObsFields) OrElse Left(ObsFields(i + 1), 1) <> "E") Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 28-34 ")
							Print(FreeNum, "Warning-Foresight reading (" & Fmt(DDD, "0.00000"))
							PrintLine(FreeNum, ") below 0.5 meter")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumWarn = NumWarn + 1
						End If
					End If

					' Probe readings count only when both the lower (50-54) and upper (56-60)
					' fields are present. The middle field (100-104) may be blank and then reads
					' as 0.
					If Trim(Mid(ObsFields(i), 50, 5)) <> "" And Trim(Mid(ObsFields(i), 56, 5)) <> "" Then
						LowTemp = CSng(Val(Mid(ObsFields(i), 50, 5)))
						MidTemp = CSng(Val(Mid(ObsFields(i), 100, 5)))
						UpPrTemp = CSng(Val(Mid(ObsFields(i), 56, 5)))
						If Mid(InstRdg, 70, 1) = "F" Then
							LowTemp = FtoC(LowTemp)
							MidTemp = FtoC(MidTemp)
							UpPrTemp = FtoC(UpPrTemp)
						End If
						' Each setup's upper probe temperature and file line are kept for the E
						' record's per-setup check against the section mean.
						Temp(SetupCount) = UpPrTemp
						FD(SetupCount) = i + 1
						If LowTemp < -40 Or LowTemp > 60 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 50-54 ")
							Print(FreeNum, "Error-Lower probe temperature (" & Fmt(LowTemp, "##0.0"))
							PrintLine(FreeNum, ") is out of range (-40 to 60 deg Celsius)")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
						LoProbeTemp = LoProbeTemp + LowTemp
						If MidTemp < -40 Or MidTemp > 60 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 100-104 ")
							Print(FreeNum, "Error-Middle probe temperature (" & Fmt(MidTemp, "##0.0"))
							PrintLine(FreeNum, ") is out of range (-40 to 60 deg celsius)")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
						MeanMiddlePrRdg = MeanMiddlePrRdg + MidTemp
						If UpPrTemp < -40 Or UpPrTemp > 60 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 56-60 ")
							Print(FreeNum, "Error-Upper probe temperature (" & Fmt(UpPrTemp, "##0.0"))
							PrintLine(FreeNum, ") is out of range (-40 to 60 deg celsius)")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
						MeanUpPrRdg = MeanUpPrRdg + UpPrTemp

						' The gradient is upper minus lower. It may range from -3 to 1; 1.001 lets
						' a gradient of exactly 1.0 through despite Single rounding.
						GrPrTemp = UpPrTemp - LowTemp
						If GrPrTemp < -3 Or GrPrTemp > 1.001 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 50-60 ")
							Print(FreeNum, "Warning-Temperature gradient (" & Fmt(GrPrTemp, "#0.0"))
							PrintLine(FreeNum, ") is out of range (-3 to 1 deg celsius)")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumWarn = NumWarn + 1
						End If
						If SetupCount > 1 Then
							' The gradient change between consecutive setups with readings must
							' stay within 3 degrees. The check starts from the second setup.
							If Math.Abs(LastLoPrTemp - GrPrTemp) > 3 Then
								Print(FreeNum, Fmt(i + 1, "####0") & "       ")
								Print(FreeNum, "Warning-Change in temperature gradients between setups (")
								Print(FreeNum, Fmt(LastLoPrTemp - GrPrTemp, "#0.0"))
								PrintLine(FreeNum, ") exceeds tol (" & Chr(177) & "3 deg Celsius)")
								ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
								NumWarn = NumWarn + 1
							End If
						End If
						' Any nonzero gradient clears the section's identical-readings flag.
						If GrPrTemp <> 0 Then Warn = False
						LastLoPrTemp = GrPrTemp
					Else
						' Blank probe readings also clear the identical-readings flag, since
						' nothing could be compared. The hint follows the warning flag set from
						' the B record's indicator.
						Warn = False
						Print(FreeNum, Fmt(i + 1, "####0") & "       ")
						Print(FreeNum, "Error-Probe temperature(s) blank")
						If warning Then Print(FreeNum, " - Run 'Predict Temps' from the tools menu")
						PrintLine(FreeNum, "")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

				Case "T"    'BM to target record
					' T records are checked field by field only; they neither open a section nor
					' touch the section totals.
					SS1 = Trim(Mid(ObsFields(i), 3, 1))    'observing side
					If SS1 = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03-03 ")
						PrintLine(FreeNum, "Error-observing side blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If SS1 <> "A" And SS1 <> "B" Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 03-03 ")
							PrintLine(FreeNum, "Error-invalid observing side indicator")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumErr = NumErr + 1
						End If
					End If

					'jsi
					SS1 = Trim(Mid(ObsFields(i), 5, 3))
					If Val(SS1) = 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 05-07 ")
						PrintLine(FreeNum, "Error-Invalid JSI")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					'ins type
					SS1 = Trim(Mid(ObsFields(i), 9, 3))
					' Instrument codes here are the 800 series, 800 to 899.
					If Val(SS1) < 800 Or Val(SS1) > 899 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 09-11 ")
						PrintLine(FreeNum, "Error-Invalid instrument BBK code")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Trim(Mid(ObsFields(i), 13, 8))    'instrument serial number
					If SS1 = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 13-20 ")
						PrintLine(FreeNum, "Error-Instrument serial number blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Trim(Mid(ObsFields(i), 22, 16))    'instrument make
					If SS1 = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 22-37 ")
						PrintLine(FreeNum, "Error-Instrument make blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Trim(Mid(ObsFields(i), 39, 16))    'instrument model
					If SS1 = "" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 39-54 ")
						PrintLine(FreeNum, "Error-Instrument model blank")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					'target a separation
					SS1 = Trim(Mid(ObsFields(i), 56, 7))
					' Both target separations must lie between 0.45 and 0.55 inclusive; blank
					' reads as 0 and fails.
					If Val(SS1) < 0.45 Or Val(SS1) > 0.55 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 56-62 ")
						PrintLine(FreeNum, "Error-Invalid target A separation")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					'target b separation
					SS1 = Trim(Mid(ObsFields(i), 64, 7))
					If Val(SS1) < 0.45 Or Val(SS1) > 0.55 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 64-70 ")
						PrintLine(FreeNum, "Error-Invalid target B separation")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					'BM to target elevation difference
					SS1 = Trim(Mid(ObsFields(i), 72, 9))
					If Math.Abs(Val(SS1)) = 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 72-80 ")
						PrintLine(FreeNum, "Error-Invalid BM to target el diff")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					'BM to target distance
					SS1 = Trim(Mid(ObsFields(i), 82, 5))
					If Val(SS1) = 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 82-86 ")
						PrintLine(FreeNum, "Error-Invalid BM to target distance")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

				Case "X"    'target to BM record
					'target to BM elevation difference
					SS1 = Trim(Mid(ObsFields(i), 20, 9))
					' X records check the target-to-BM difference and distance, then close the
					' section the same way an E record does.
					If Math.Abs(Val(SS1)) = 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 20-28 ")
						PrintLine(FreeNum, "Error-Invalid target to BM el diff")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					'target to BM distance
					SS1 = Trim(Mid(ObsFields(i), 30, 5))
					If Val(SS1) = 0 Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 30-34 ")
						PrintLine(FreeNum, "Error-Invalid target to BM distance")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If
					' Same reset as at the end of an E record.
					SumDistBk = 0
					GenElev = 0
					EndPtNo = 0
					SumDistFs = 0
					BSNo = 0
					SetupCount = 0
					LoProbeTemp = 0
					MeanUpPrRdg = 0
					MeanMiddlePrRdg = 0
					blnSectionOpen = False

				Case "Z"    'target reading record
					SS1 = Trim(Mid(ObsFields(i), 3, 1))    'side indicator
					' Z records need side A or B, BS or FS, a separation of 0.45 to 0.55 and a set
					' number of 1 to 30.
					If SS1 <> "A" And SS1 <> "B" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 03-03 ")
						PrintLine(FreeNum, "Error-Invalid side indicator")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Trim(Mid(ObsFields(i), 5, 2))    'bs/fs indicator
					If SS1 <> "BS" And SS1 <> "FS" Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 05-07 ")
						PrintLine(FreeNum, "Error-Invalid BS/FS indicator")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Trim(Mid(ObsFields(i), 8, 7))
					If Val(SS1) < 0.45 Or Val(SS1) > 0.55 Then    'target separation
						Print(FreeNum, Fmt(i + 1, "####0") & " 08-14 ")
						PrintLine(FreeNum, "Error-Invalid target separation")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Trim(Mid(ObsFields(i), 16, 2))
					If Val(SS1) = 0 Or Val(SS1) > 30 Then    'set number
						Print(FreeNum, Fmt(i + 1, "####0") & " 16-17 ")
						PrintLine(FreeNum, "Error-Invalid set number")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Mid(ObsFields(i), 19, 4)
					' The time is optional: a blank time skips every check, while a present one
					' must be valid and gets the early-hour warning.
					If Trim(SS1) = "" Then
					ElseIf Not IsValidTime(SS1) Then
						Print(FreeNum, Fmt(i + 1, "####0") & " 19-22 ")
						PrintLine(FreeNum, "Error-Invalid starting time")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					Else
						If Val(Left(SS1, 2)) < 5 Then
							Print(FreeNum, Fmt(i + 1, "####0") & " 19-22 ")
							PrintLine(FreeNum, "Warning-Starting time < 0500.  May be PM rather than 24-hr time")
							ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
							NumWarn = NumWarn + 1
						End If
					End If

					SS1 = Mid(ObsFields(i), 24, 10)
					' DMSToDeg converts the zenith text to degrees; the upper target must be at or
					' above the horizon (90 or less) and the lower target at or below it (90 or
					' more).
					DegValue = DMSToDeg(SS1)
					If DegValue > 90 Then    'zenith to upper target
						Print(FreeNum, Fmt(i + 1, "####0") & " 24-33 ")
						PrintLine(FreeNum, "Error-zenith to upper target > 90 deg")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

					SS1 = Mid(ObsFields(i), 40, 10)
					DegValue = DMSToDeg(SS1)
					If DegValue < 90 Then    'zenith to lower target
						Print(FreeNum, Fmt(i + 1, "####0") & " 40-49 ")
						PrintLine(FreeNum, "Error-zenith to lower target < 90 deg")
						ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
						NumErr = NumErr + 1
					End If

				' Padded lines beginning with a space, and zero-length lines, are skipped.
				Case " ", ""    'do nothing

				' Any other first character, including "D" above, is reported at column 1.
				Case Else    'record type not legal
					Print(FreeNum, Fmt(i + 1, "####0") & "  1    ")
					PrintLine(FreeNum, "Error-Invalid record type")
					ObsFields(i) = Left(ObsFields(i), 104) & Fmt(i + 1, "####0")
					NumErr = NumErr + 1

			End Select

		Next i

		' A section still open after the last record gets one more error.
		If blnSectionOpen Then
			Print(FreeNum, Fmt(i + 1, "####0") & Space(7))
			PrintLine(FreeNum, "Error-No ending record found")
			NumErr = NumErr + 1
		End If


		' The report is closed before ATF gets the array of tagged lines, the file name and "DOS".
		FileClose(FreeNum)
		Call ATF(LvlFileName, ObsFields, "DOS", ErrMsg, 0)

	End Sub
End Module
