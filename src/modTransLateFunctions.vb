' Converts a raw TDS levelling file into a .lvl file, writing error notes to a separate file. It
' first loads an observers lookup table, then reads the raw file into lines through FTA and checks
' that it holds at least one LB or LL record. Each line is split on commas and dispatched on its
' first two characters. Comment records starting with "--" carry the date, observer, instrument,
' benchmark and backsight/foresight markers that close groups of LB readings. LL records carry a
' whole setup on one line. Running sums are shared across records and written through the
' PrintIRec, PrintCRec, PrintBRec, PrintSRec and PrintERec routines, and dlglvldefaults fields
' hold values that later records read.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modTransLate
	'% TDSToLvl Public sub to convert a TDS format raw data file to Melvolio (OLD) .lvl format
	'INPUT: RawFile = string containing path and name of raw data file to be converted
	'       LvlFile - string containing path and name of lvl file to be created by this routine
	'       ErrFile - string containing path and name of file to contain error messages
	'RETURNS: LvlFile created from contents of RawFile
	'         ErrFile contains error messages
	'         ErrMsg set to "" if no errors
	'           or string containing error messages
	Public Sub TDSToLvl(ByRef RawFile As String, ByRef LvlFile As String, ByRef ErrFile As String, ByRef blnTemp As Boolean, ByRef ErrMsg As String)
		Dim dh As Double
		Dim BSmean As Double
		Dim FSmean As Double
		Dim RP As Double
		Dim Elev As Double
		Dim Elev2 As Double
		Dim Elev2t As Double
		Dim nS As Double
		Dim en As Double
		Dim en2 As Double
		Dim oldRP2 As Double

		Dim BSDist As Single
		Dim FSDist As Single
		Dim ObsDist As Single
		Dim InstHt As Single
		Dim DistBal As Single
		Dim BMElev As Single
		Dim BMCtl As Single
		Dim BSErr As Single
		Dim FSErr As Single
		Dim rv As Single
		Dim rv2 As Single

		' Indexed by the three-digit code at the start of each Observers.txt line, so codes run 0
		' to 999; a larger code raises an error that goes to ErrHandler.
		Dim obs(999) As String
		Dim comments(999) As String
		Dim RawLines() As String
		Dim ArrLvl() As String
		Dim ArrX() As String
		Dim ArrY() As String
		' Defaults to today so GetInstData still gets a date when no --01 record comes before the
		' --02 record.
		Dim dtObs As Date = Today
		Dim temp, FNum As Short
		Dim InstInfo As String = ""
		Dim T2 As Short
		Dim rl As Integer
		Dim CorResult As String = ""
		Dim line1 As String = ""
		Dim DateUsed As String = ""
		Dim ThisComment As String = ""
		Dim BMHt As String = ""
		Dim sLine As String = ""
		Dim RodRec As String = ""
		Dim strFileType As String = ""
		Dim sTempScale As String = ""
		Dim AllUnits As String = ""
		Dim sErrorMsg As String = ""
		Dim TempBS As Short
		Dim tt2 As Short
		Dim n As Short
		Dim n2 As Short
		Dim nObs As Short
		Dim BSn As Short
		Dim FSn As Short
		Dim t1 As Short
		Dim FSt1 As Short
		Dim TPHt As Short
		Dim iSetup As Short
		Dim iMO1 As Short
		Dim iMO2 As Short
		Dim iMO3 As Short
		Dim blnRecOpen As Boolean
		Dim blnDev As Boolean
		Dim blnNeg As Boolean

		ReDim RawLines(0)
		' LB readings are stored from index 1, so index 0 stays empty.
		ReDim ArrY(0)

		' ErrMsg is preset to describe the current step, so ErrHandler can pass SaveErrorInfo a
		' message naming the step that failed.
		ErrMsg = "Unable to open Observers.txt file!"
		Dim RawFileNo As Short
		On Error GoTo ErrHandler
		RawFileNo = FreeFile()

		' The current directory is tried first, then SupportFilePath.
		If My.Computer.FileSystem.FileExists("Observers.txt") Then
			FileOpen(RawFileNo, "Observers.txt", OpenMode.Input)
		Else
			FileOpen(RawFileNo, SupportFilePath & "Observers.txt", OpenMode.Input)
		End If
		Dim iCounter As Short
		While Not EOF(RawFileNo)
			sLine = LineInput(RawFileNo)
			' Columns 1-3 hold the code, 5-8 the comment text, and from column 10 the name that
			' GetFirstLetters reduces.
			iCounter = Val(Left(sLine, 3))
			comments(iCounter) = Mid(sLine, 5, 4)
			obs(iCounter) = GetFirstLetters(Mid(sLine, 10))
		End While
		FileClose(RawFileNo)

		' Stored default, replaced by the scale field of any --01 record.
		sTempScale = GetSetting(My.Application.Info.Title, "Defaults", "TempScale", "C")

		RawFileNo = FreeFile()

		FTA(RawFile, RawLines, strFileType, ErrMsg, False)

		If ErrMsg <> "" Then
			'There are errors.
			GoTo ErrHandler
		End If

		' n and n2 stay -1 until a --11 or --99 record supplies them, and rv and rv2 stay -99
		' until a --33 record does.
		n = -1
		n2 = -1
		rv = -99
		rv2 = -99
		Dim lb As Boolean

		iMO2 = 0
		' Pre-scan: a --33 record sets blnTemp, and an LB or LL record sets lb; the scan stops
		' early only once both are found. blnTemp is ByRef and is only ever set True here.
		For rl = LBound(RawLines) To UBound(RawLines)
			If Left(RawLines(rl), 4) = "--33" Then
				blnTemp = True
			ElseIf Left(RawLines(rl), 3) = "LB," Then
				lb = True
				If blnTemp Then Exit For
			ElseIf Left(RawLines(rl), 3) = "LL," Then
				lb = True
				If blnTemp Then Exit For
			End If
		Next
		' Returns before any output file is created, leaving ErrMsg as the reason.
		If Not lb Then
			ErrMsg = "Not a valid raw TDS file." & vbCrLf & "'LB,' expected in col 1-3 of at least one record."
			Exit Sub
		End If
		iMO3 = 0
		temp = FreeFile()
		ErrMsg = "Unable to create " & LvlFile & "!"
		FileOpen(temp, LvlFile, OpenMode.Output)
		FNum = FreeFile()
		ErrMsg = "Unable to create " & ErrFile & "!"
		FileOpen(FNum, ErrFile, OpenMode.Output)
		For rl = LBound(RawLines) To UBound(RawLines)
			If RawLines(rl) <> "" Then
				ArrLvl = Split(RawLines(rl), ",")
				T2 = UBound(ArrLvl)
				Select Case Left(ArrLvl(0), 2)
					Case "--"
						If Left(ArrLvl(0), 4) = "--01" Then
							' The field is reordered into DateUsed as YYMMDD, e.g. "031524" gives
							' "240315", which is then read as a date whatever the culture.
							DateUsed = Right(ArrLvl(1), 2) & Left(ArrLvl(1), 4)
							dtObs = Date.ParseExact(DateUsed, "yyMMdd", Globalization.CultureInfo.InvariantCulture)
							line1 = Trim(ArrLvl(2))
							' The observer field is either a numeric code looked up directly, or
							' initials searched for in obs; if the initials are not found,
							' ThisComment keeps its earlier value.
							If IsNumeric(line1) Then
								ThisComment = comments(Val(line1))
								line1 = obs(Val(line1))

								dlglvldefaults.txtObserver.Text = line1
							Else
								If Trim(line1) <> "" Then
									For iCounter = LBound(obs) To UBound(obs)
										If obs(iCounter) = line1 Then
											ThisComment = comments(iCounter)
											Exit For
										End If
									Next
								Else
									PrintLine(FNum, "Observers initials not found.")
								End If
							End If

							sTempScale = Trim(ArrLvl(4))
							' Scale code 0 maps to C and 1 maps to F. Any other value is kept as
							' given.
							If sTempScale = "0" Then sTempScale = "C"
							If sTempScale = "1" Then sTempScale = "F"
							dlglvldefaults.cboTempScale.Text = sTempScale
						ElseIf Left(ArrLvl(0), 4) = "--02" Then
							'Instrument data record
							dlglvldefaults.txtInstSerial.Text = Trim(ArrLvl(1))
							' The field is in arc seconds; dividing by 3600 gives degrees, and tan
							' times 1000 scales the result, e.g. 3.6 seconds gives 0.001 degrees,
							' 1.745e-5 radians and oldRP2 of about 0.01745.
							RP = DegToRad(Val(ArrLvl(2)) / 3600)
							oldRP2 = Math.Tan(RP) * 1000
							dlglvldefaults.txtRod1Serial.Text = Trim(ArrLvl(3))
							dlglvldefaults.txtRod2Serial.Text = Trim(ArrLvl(4))
							' Codes are looked up only when the form field is blank, so values
							' already on the form take priority; characters 11-13 of the returned
							' record are used.
							If Trim(dlglvldefaults.txtInstCode.Text) = "" Then
								GetInstData(Trim(ArrLvl(1)), InstInfo, dtObs, ErrMsg)
								dlglvldefaults.txtInstCode.Text = VB.Mid(InstInfo, 11, 3)
							End If
							If Trim(dlglvldefaults.txtRod1Code.Text) = "" Then
								GetRodData(Trim(ArrLvl(3)), 1, RodRec, ErrMsg)
								dlglvldefaults.txtRod1Code.Text = VB.Mid(RodRec, 11, 3)
							End If
							If Trim(dlglvldefaults.txtRod2Code.Text) = "" Then
								GetRodData(Trim(ArrLvl(4)), 1, RodRec, ErrMsg)
								dlglvldefaults.txtRod2Code.Text = VB.Mid(RodRec, 11, 3)
							End If

							' Resetting iMO1 lets the next --11 record write exactly one C record.
							PrintIRec(temp, ThisComment, sTempScale)
							iMO1 = 0
						ElseIf Left(ArrLvl(0), 4) = "--11" Then
							'Misc instrument data record
							BMHt = Trim(ArrLvl(1))
							TPHt = Val(Trim(ArrLvl(2)))
							BMCtl = Val(Trim(ArrLvl(3)))
							' n comes from the first character of field 4 and n2 from the last.
							n = Val(Left(ArrLvl(4), 1))
							n2 = Val(Right(ArrLvl(4), 1))
							If iMO1 = 0 Then
								PrintCRec(temp, BMHt, DateUsed, oldRP2, BMCtl, sTempScale)
								iMO1 = 1
							End If
							' Marks that a B record is owed; the next LL record writes it before
							' its S record.
							blnRecOpen = True
						ElseIf Left(ArrLvl(0), 4) = "--22" Then
							'Traverse direction flag
						ElseIf Left(ArrLvl(0), 4) = "--33" Then
							' An empty field keeps the previous rv or rv2. The sums and counts
							' give averages at the next benchmark foresight, e.g. values 0.2 and
							' 0.4 give Elev2 = 0.3.
							CorResult = ArrLvl(1)
							sErrorMsg = ArrLvl(2)
							If CorResult <> "" Then rv = Val(CorResult)
							If sErrorMsg <> "" Then rv2 = Val(sErrorMsg)
							en = en + rv
							en2 = en2 + rv2
							t1 = t1 + 1
							FSt1 = FSt1 + 1
						ElseIf Left(ArrLvl(0), 4) = "--99" Then
							'Error record follows a system wide turn
							BMHt = Trim(ArrLvl(1))
							TPHt = Val(Trim(ArrLvl(2)))
							BMElev = Val(Trim(ArrLvl(3)))
							n = Val(Left(ArrLvl(4), 1))
							n2 = Val(Right(ArrLvl(4), 1))
							PrintERec(temp, tt2, BMElev, n, n2, BMHt, iSetup, DistBal, InstHt, Elev, blnTemp, Elev2, Elev2t, TPHt, blnNeg)

						ElseIf Left(ArrLvl(0), 8) = "--BS to " Then
							' Closes the group of LB readings: the mean, the standard deviation
							' times 1000 and the count; the distance is the last LB distance,
							' since each LB overwrites ObsDist.
							BSmean = Mean(ArrY)

							BSDist = ObsDist
							BSn = nObs
							BSErr = SDev(ArrY) * 1000
							If AllUnits = "FT" Then
								'Need to convert backsight readings to meters
								BSmean = BSmean / 3.28083333333333#
								BSDist = BSDist / 3.28083333333333#
								BSErr = BSErr / 3.28083333333333#
							End If
							' Erase leaves ArrY as Nothing, and the next LB record's ReDim
							' Preserve recreates it.
							Erase ArrY
							ObsDist = 0
							nObs = 0
							' At a benchmark backsight a B record is written and the setup count,
							' distance balance and InstHt restart; Elev keeps running.
							If Left(ArrLvl(0), 17) = "--BS to Benchmark" Or Left(ArrLvl(0), 25) = "--BS to Control Benchmark" Then
								PrintBRec(temp, line1, line1, TempBS, BMCtl, n, n2, BMHt, DateUsed, 1, ThisComment, blnTemp)
								BMHt = ""
								iSetup = 0
								DistBal = 0
								InstHt = 0
							End If
						ElseIf Left(ArrLvl(0), 8) = "--FS to " Then
							' Sideshot readings are discarded and produce no setup.
							If Left(ArrLvl(0), 16) = "--FS to Sideshot" Then
								Erase ArrY
								ObsDist = 0
								nObs = 0
							Else
								FSmean = Mean(ArrY)
								FSDist = ObsDist
								FSn = nObs
								FSErr = SDev(ArrY) * 1000

								If AllUnits = "FT" Then
									'Convert foresight readings to meters
									FSmean = FSmean / 3.28083333333333#
									FSDist = FSDist / 3.28083333333333#
									FSErr = FSErr / 3.28083333333333#
								End If
								iSetup = iSetup + 1
								Erase ArrY
								nObs = 0
								' One S record per setup. The sums follow it, e.g. BS 1.500 and FS
								' 0.800 raise Elev by 0.700, and distances 30 and 28 add 2 to
								' DistBal and 58 to InstHt.
								PrintSRec(temp, iSetup, BSmean, BSn, BSErr, BSDist, FSmean, FSn, FSErr, FSDist, rv, rv2, dh, nS, "", "")
								InstHt = InstHt + BSDist + FSDist
								Elev = Elev + BSmean - FSmean
								DistBal = DistBal + BSDist - FSDist
								If Left(ArrLvl(0), 17) = "--FS to Benchmark" Or Left(ArrLvl(0), 25) = "--FS to Control Benchmark" Then
									' The point number is read from a fixed position in the marker
									' text: characters 33-36 for a control benchmark, 25-28
									' otherwise.
									If Left(ArrLvl(0), 25) = "--FS to Control Benchmark" Then
										tt2 = Val(Mid(ArrLvl(0), 33, 4))
									Else
										tt2 = Val(Mid(ArrLvl(0), 25, 4))
									End If
									' Looks two lines ahead for the --99 record so its benchmark
									' values go into this E record; without one, earlier values
									' stay.
									If rl + 2 <= UBound(RawLines) Then
										ArrX = Split(RawLines(rl + 2), ",")
										If ArrX(0) = "--99" Then
											BMHt = ArrX(1)
											TPHt = Val(ArrX(2))
											BMElev = Val(ArrX(3))
											n = Val(Left(ArrX(4), 1))
											n2 = Val(Right(ArrX(4), 1))
										End If
									End If
									' Zero counts become 1 to avoid division by zero; with no --33
									' records, en is 0, so Elev2 is 0.
									If t1 = 0 Then
										t1 = 1
									End If
									If FSt1 = 0 Then
										FSt1 = 1
									End If
									Elev2 = en / t1
									Elev2t = en2 / FSt1
									PrintERec(temp, tt2, BMElev, n, n2, BMHt, iSetup, DistBal, InstHt, Elev, blnTemp, Elev2, Elev2t, TPHt, blnNeg)
									' Cleared so each E record averages only its own section.
									t1 = 0
									FSt1 = 0
									en = 0
									en2 = 0
								End If
							End If
						End If
					Case "JB"
						DateUsed = ArrLvl(2)
						' The date is rebuilt from its last two characters, then characters 3-4
						' and 6-7; BMHt is built the same way from characters 3-4 and 6-7.
						DateUsed = Right(DateUsed, 2) & Mid(DateUsed, 3, 2) & Mid(DateUsed, 6, 2)
						BMHt = ArrLvl(3)
						BMHt = Mid(BMHt, 3, 2) & Mid(BMHt, 6, 2)
						nObs = 0
					Case "LB"
						' Each LB record adds one reading at index nObs and overwrites the
						' distance.
						nObs = nObs + 1
						ReDim Preserve ArrY(nObs)
						ArrY(nObs) = Mid(ArrLvl(4), 3)
						ObsDist = Val(Mid(ArrLvl(5), 3))
					Case "LC"
					Case "LF"
					Case "LL"
						'LL record
						For iCounter = LBound(ArrLvl) To UBound(ArrLvl)

							Select Case Left(ArrLvl(iCounter), 2)
								Case "BP"
									'Backsight point number
									TempBS = Val(Mid(ArrLvl(iCounter), 3))
								Case "DT"
									'Date
									DateUsed = Mid(ArrLvl(iCounter), 3)
									' E.g. "03.15.24" becomes "240315", the same YYMMDD order as
									' the --01 record.
									DateUsed = Right(DateUsed, 2) & Left(DateUsed, 2) & Mid(DateUsed, 4, 2)
								Case "FP"
									'Foresight point number
									tt2 = Val(Mid(ArrLvl(iCounter), 3))

								Case "BE"
									'Backsight error accumulation
								Case "RB"
									'Backsight rod reading
									BSmean = Val(Mid(ArrLvl(iCounter), 3))
									If AllUnits = "FT" Then
										'Conver rod reading to meters
										BSmean = BSmean / 3.28083333333333#
									End If
								Case "RF"
									'Foresight rod reading
									FSmean = Val(Mid(ArrLvl(iCounter), 3))
									If AllUnits = "FT" Then
										'Convert rod reading to meters
										FSmean = FSmean / 3.28083333333333#
									End If
									' Uses whatever BSmean holds when RF is reached, so RB must
									' come before RF in the line to pair the readings.
									Elev = Elev + BSmean - FSmean
								Case "DB"
									'Backsight distance
									BSDist = Val(Mid(ArrLvl(iCounter), 3))

									If AllUnits = "FT" Then
										'Convert distance to meters
										BSDist = BSDist / 3.28083333333333#
									End If
								Case "DF"
									'Foresight distance
									FSDist = Val(Mid(ArrLvl(iCounter), 3))

									If AllUnits = "FT" Then
										' convert distance to meters
										FSDist = FSDist / 3.28083333333333#
									End If
									' Likewise depends on DB coming before DF.
									DistBal = DistBal + BSDist - FSDist
									InstHt = InstHt + BSDist + FSDist
								Case "TM"
									'Time
									'Military time shown although only HHMM is shown on my lvl records
									BMHt = Mid(ArrLvl(iCounter), 3)
									' E.g. "14:35:10" becomes "1435".
									BMHt = Left(BMHt, 2) & Mid(BMHt, 4, 2)
								Case "--"
									If InStr(3, ArrLvl(iCounter), "BM") > 0 Then
										'Ignore comment lines that re-email info lines
										'allready obtained from other data records
									End If
							End Select
						Next iCounter
						' An LL line is one setup with single readings; BSErr and FSErr keep
						' earlier values.
						iSetup = iSetup + 1
						BSn = 1
						FSn = 1
						If blnRecOpen Then
							PrintBRec(temp, line1, line1, TempBS, BMCtl, n, n2, BMHt, DateUsed, TPHt, ThisComment, blnTemp)
							blnRecOpen = False
						End If
						PrintSRec(temp, iSetup, BSmean, BSn, BSErr, BSDist, FSmean, FSn, FSErr, FSDist, rv, rv2, dh, nS, "", "")
						If blnDev Then
							PrintERec(temp, tt2, BMElev, n, n2, BMHt, iSetup, DistBal, InstHt, Elev, blnTemp, Elev2, Elev2t, TPHt, blnNeg)
							blnDev = False
						End If
					Case "MO"
						' The third character of field 2 selects units: 0 or 2 means feet,
						' anything else meters. Before any MO record, AllUnits is empty and no
						' conversion happens.
						If Mid(ArrLvl(2), 3, 1) = "0" Or Mid(ArrLvl(2), 3, 1) = "2" Then
							AllUnits = "FT"
						Else
							AllUnits = "MT"
						End If
					Case "SP"
						For iCounter = LBound(ArrLvl) To UBound(ArrLvl)
							Select Case Left(ArrLvl(iCounter), 2)
								Case "PN"
								Case "N "
								Case "E "
								Case "EL"
								Case "--"
									' Only a START field acts, writing the I, C and B records; the
									' observer falls back to the form value.
									If Mid(ArrLvl(iCounter), 3) = "START" Then
										If line1 = "" Then
											line1 = dlglvldefaults.txtObserver.Text
										End If
										PrintIRec(temp, ThisComment, sTempScale)
										PrintCRec(temp, BMHt, DateUsed, oldRP2, BMCtl, sTempScale)

										PrintBRec(temp, line1, line1, TempBS, BMCtl, n, n2, BMHt, DateUsed, TPHt, ThisComment, False)

									End If
							End Select
						Next iCounter
				End Select
			End If
		Next
		FileClose(temp, FNum)
		' Cleared so the caller can tell the conversion succeeded.
		ErrMsg = ""
		Exit Sub
ErrHandler: 
		' Closes every open file, whichever step failed, then records the error text with the
		' preset step message.
		FileClose()
		SaveErrorInfo(Err.Description, ErrMsg, "modTransLate", "TDSToLvl")
	End Sub
End Module
