' Converts a Leica levelling XML export into a level file and an error file, using an observer
' list and an optional thermistor file read beforehand. The observer list fills height and
' initials arrays indexed by observer number, and the thermistor CSV fills parallel time and
' temperature arrays. One pass over the raw lines then acts on each line's prefix: header lines
' set observer, date, instrument and staff values, start markers write B records, and each
' backsight/foresight pair writes an S record while adding to distance, elevation and temperature
' sums. End markers and code 99 blocks write an E record from those sums and reset most of them,
' so the setups must lie between their start and end lines.
Imports System.IO
Imports Melvolio.clsNR24Entities
Imports Melvolio.clsNR24Entities.clsNR24Job
Imports Melvolio.clsNR24Entities.clsNR24Inst
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json
Imports System.Management
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Partial Module modTransLate
	''' <summary>
	''' ErrMsg comes back empty on success. A failed raw or thermistor read returns before any
	''' output file is opened. A failed instrument or staff lookup closes both output files before
	''' returning.
	''' </summary>
	Public Sub LeicaXMLTolvl(ByRef RawFile As String, ByRef ThermFile As String, ByRef LvlFile As String, ByRef ErrFile As String, ByRef ErrMsg As String)
		'---------------------------------------------------------------------------------------
		' Procedure : LeicaXMLTolvl
		' DateTime  : 3/4/2021
		'---------------------------------------------------------------------------------------
		'
		Dim InpStr() As String
		Dim InpStr1() As String
		Dim FrObsHt() As String
		Dim FrInit() As String
		Dim FrUTemp() As String
		Dim FrTemp() As String
		Dim RefTime() As Date
		Dim thermstr() As String
		Dim Counter As Integer
		Dim LastIdx As Integer
		Dim StartIdx As Short
		Dim TempFile As Short
		Dim LvlFileNumber As Short
		Dim ErrFileNumber As Short
		Dim Observer As String = ""
		Dim BRead As Double
		Dim FRead As Double
		Dim PtID As Short
		Dim BCount As Short
		Dim FCount As Short
		Dim ObsTime As String = ""
		Dim Instrument As String = ""
		Dim ObsHt As String = ""
		Dim BC As Single
		Dim CT As Single
		Dim tempA As Single
		Dim InitTemp As Single
		Dim BH As Single
		Dim FH As Single
		Dim BD As Single
		Dim FD As Single
		Dim SumDist As Single
		Dim DistDiff As Single
		Dim ElevDiff As Double
		Dim SumCT As Double
		Dim SumBC As Double
		Dim AvgCT As Double
		Dim AvgBC As Double
		Dim CountCT As Short
		Dim CountBC As Short
		Dim rodser As String = ""
		Dim rodser2 As String = ""
		Dim SDate As Date = Today
		Dim RodOnMk As Short
		Dim Version As Boolean
		Dim TempScale As String = ""
		Dim strFileType As String = ""
		Dim ObsDate As String = ""
		Dim obs As String = ""
		Dim BTime As String = ""
		Dim FTime As String = ""
		Dim BbkDir As String = ""
		Dim DTFrom As String = ""
		' Splitting on =" makes element i+1 begin with the value of the i-th attribute, so for
		' <landxml:Start name="12" ... InpStr(1) starts with 12.
		Dim SplitStr As Object = "=" & Chr(34)
		Dim rn As Integer
		Dim Pointid As Short
		Dim PointidF As Short
		Dim CollErr As Double
		Dim Wind As Short
		Dim Sun As Short
		Dim FSeq As Short
		Dim FieldRej As Boolean
		'
		'-----------------------------------------------------------------------------------------
		'
		ReDim FrObsHt(0)
		ReDim FrInit(0)
		ReDim InpStr1(0)
		ReDim thermstr(0)
		ReDim RefTime(0)
		ReDim FrUTemp(0)
		ReDim FrTemp(0)
		'
		' read the Whs observer file ***************************************************************
		'
		ErrMsg = "Unable to open Observers.txt file!"
		TempFile = FreeFile()
		BbkDir = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
		' Changing directory makes the bare Observers.txt test below look in the configured
		' folder; otherwise the copy under SupportFilePath is opened.
		If Directory.Exists(BbkDir) Then ChDir(BbkDir)
		'
		If File.Exists("Observers.txt") Then
			FileOpen(TempFile, "Observers.txt", OpenMode.Input)
		Else
			FileOpen(TempFile, SupportFilePath & "Observers.txt", OpenMode.Input)
		End If
		'
		Do While Not EOF(TempFile)
			obs = LineInput(TempFile)
			' Each line holds the observer number in columns 1-3, the height in columns 5-8 and
			' the name from column 10; both arrays are indexed by that number.
			rn = Val(Left(obs, 3))
			' The arrays grow to the highest observer number seen, so unused numbers leave empty
			' slots. A repeated number overwrites the earlier entry.
			If rn > UBound(FrObsHt) Then
				ReDim Preserve FrObsHt(rn)
				ReDim Preserve FrInit(rn)
			End If
			FrObsHt(rn) = Mid(obs, 5, 4)
			FrInit(rn) = GetFirstLetters(Mid(obs, 10))
		Loop
		FileClose(TempFile)
		'  Open the file with the observations and store in the InpStr1 array
		ErrMsg = ""
		TempScale = dlglvldefaults.cboTempScale.Text
		Wind = -99
		Sun = -99
		FTA(RawFile, InpStr1, strFileType, ErrMsg, False)
		If Not ErrMsg = "" Then Exit Sub
		'
		' read the thermistor file if it exists
		'
		If Not ThermFile = "" Then
			If File.Exists(ThermFile) Then
				FTA(ThermFile, thermstr, strFileType, ErrMsg, False)
				If Not ErrMsg = "" Then Exit Sub
				'
				' Read the times and temperatures from the file into RefTime, FrTemp and FrUTemp
				'
				For rn = LBound(thermstr) To UBound(thermstr)
					If InStr(1, thermstr(rn), ",") > 0 Then
						InpStr = Split(thermstr(rn), ",")
						If InStr(1, InpStr(0), "/") > 0 Then
							Counter += 1
							ReDim Preserve RefTime(Counter)
							ReDim Preserve FrTemp(Counter)
							ReDim Preserve FrUTemp(Counter)
							' Builds the date from the parts of a year-first date, e.g.
							' "2021/03/04", and then adds the time.
							RefTime(Counter) = DateSerial(Val(Left(InpStr(0), 4)), Val(Mid(InpStr(0), 6, 2)), Val(Mid(InpStr(0), 9, 2))).Add(TimeValue(InpStr(1)).TimeOfDay)
							FrTemp(Counter) = InpStr(3)
							FrUTemp(Counter) = InpStr(4)
						End If
					End If
				Next rn
			End If
		End If
		' The outputs are opened only after both input files have loaded.
		LvlFileNumber = FreeFile()
		FileOpen(LvlFileNumber, LvlFile, OpenMode.Output)
		ErrFileNumber = FreeFile()
		FileOpen(ErrFileNumber, ErrFile, OpenMode.Output)
		'
		' Start reading the input file for line levels
		'
		For rn = LBound(InpStr1) To UBound(InpStr1)
			' Tabs are removed and the line trimmed so that the fixed-length prefix tests match
			' indented XML.
			obs = Trim(Replace(InpStr1(rn), Chr(9), ""))
			InpStr = Split(obs, SplitStr)
			If Left(obs, 12) = "OperatorName" Then Observer = GetEData(obs)
			If Left(obs, 4) = "Date" Then
				DTFrom = GetEData(obs)
				' "2021-03-04" gives "210304" (two-digit year, month, day).
				ObsDate = Mid(DTFrom, 3, 2) & Mid(DTFrom, 6, 2) & Mid(DTFrom, 9, 2)
			End If
			If Left(obs, 4) = "Time" Then
				ObsTime = GetEData(obs)
				ObsTime = Left(ObsTime, 2) & Mid(ObsTime, 4, 2)
			End If
			' On a Start element the observer comes from the dialog's initials, the point from the
			' name attribute, and the date and time from the first 19 characters of the fourth
			' value. BC holds the last looked-up temperature, or 0 before any setup.
			If Left(obs, 19) = "<landxml:Start name" Then
				If UBound(InpStr) > 3 Then
					For Counter = LBound(FrInit) To UBound(FrInit)
						If FrInit(Counter) = dlglvldefaults.txtObserver.Text Then
							Observer = FrInit(Counter)
							ObsHt = FrObsHt(Counter)
							Exit For
						End If
					Next Counter
					PtID = Val(InpStr(1))
					' make a date here from the timestamp in the 4th item
					SDate = TimeStampToDate(Left(InpStr(4), 19))
					ObsDate = Format(SDate, "yyMMdd")
					ObsTime = Format(SDate, "HHmm")
					PrintBRec(LvlFileNumber, Observer, Observer, PtID, BC, Wind, Sun, ObsTime, ObsDate, 1, ObsHt, True)
				End If
			End If
			If Left(obs, 12) = "InstrumentSN" Then
				Instrument = GetEData(obs)
				' After the lookup, DTFrom is read as a fixed-column record: columns 11-13 give
				' the code and columns 78-80 give the value shown as the stadia factor.
				GetInstData(Instrument, DTFrom, SDate, ErrMsg)
				If Not ErrMsg = "" Then
					FileClose(LvlFileNumber, ErrFileNumber)
					Exit Sub
				End If
				dlglvldefaults.txtInstSerial.Text = Instrument
				dlglvldefaults.txtInstCode.Text = Mid(DTFrom, 11, 3)
				dlglvldefaults.txtStadiaF.Text = Mid(DTFrom, 78, 3)
			ElseIf Left(obs, 18) = "<InstrumentDetails" And InStr(obs, "serialNumber=") > 0 Then
				If UBound(InpStr) > 3 Then
					dlglvldefaults.txtInstSerial.Text = Replace(InpStr(4), Chr(34) & ">", "")
					PrintIRec(LvlFileNumber, ObsHt, TempScale)
				End If
			End If
			If Left(obs, 6) = "Staff1" Then
				rodser = GetEData(obs)
				If Not Trim(rodser) = "" Then
					GetRodData(rodser, 1, DTFrom, ErrMsg)
					If Not ErrMsg = "" Then
						FileClose(LvlFileNumber, ErrFileNumber)
						Exit Sub
					End If
					dlglvldefaults.txtRod1Serial.Text = rodser
					dlglvldefaults.txtRod1Code.Text = Mid(DTFrom, 11, 3)
				End If
			End If
			If Left(obs, 6) = "Staff2" Then
				rodser2 = GetEData(obs)
				If Not Trim(rodser2) = "" Then
					GetRodData(rodser2, 2, DTFrom, ErrMsg)
					If Not ErrMsg = "" Then
						FileClose(LvlFileNumber, ErrFileNumber)
						Exit Sub
					End If
					dlglvldefaults.txtRod2Serial.Text = rodser2
					dlglvldefaults.txtRod2Code.Text = Mid(DTFrom, 11, 3)
				End If
			End If
			If Version = True And Left(obs, 16) = "CollimationError" Then
				CollErr = Val(GetEData(obs)) * 10000
				PrintIRec(LvlFileNumber, ObsHt, TempScale)
				PrintCRec(LvlFileNumber, ObsTime, ObsDate, CollErr, InitTemp, TempScale)
				SumDist = 0
			End If
			If Left(obs, 16) = "<ApplicationName" Then
				If InStr(1, obs, "LineLevelling") > 0 Then
					Version = True
					SumDist = 0
				ElseIf InStr(1, obs, "Check&amp;Adjust") > 0 Then
					Version = False
				End If
			End If
			If Left(obs, 13) = "<PointPointId" Then
				PtID = Val(GetEData(obs))
				' A zero SumDist means no setup has been added since the last reset, so the point
				' is stored as the line's first point.
				If SumDist = 0 Then
					PointidF = PtID
				Else
					Pointid = PtID
				End If
			End If
			If Left(obs, 19) = "<MeasurementPointId" And Version = True Then
				' LineLevelling blocks use fixed line offsets from the MeasurementPointId
				' line: +2 reading type, +3 staff reading, +4 distance, +7 standard deviation, +9
				' number of readings, +13 date, +14 time.
				If GetEData(InpStr1(rn + 2)) = "B1" Then
					PtID = Val(GetEData(obs))
					BRead = Val(GetEData(InpStr1(rn + 3)))
					BH = Val(GetEData(InpStr1(rn + 4)))
					BD = Val(GetEData(InpStr1(rn + 7))) * 1000
					BCount = Val(GetEData(InpStr1(rn + 9)))
					BTime = GetEData(InpStr1(rn + 14))
					If SumDist = 0 Then
						PointidF = PtID
						PrintBRec(LvlFileNumber, Observer, Observer, PtID, InitTemp, Wind, Sun, ObsTime, ObsDate, RodOnMk, ObsHt, True)
						FSeq = 0
					End If
				ElseIf GetEData(InpStr1(rn + 2)) = "F1" Then
					Pointid = Val(GetEData(obs))
					FRead = Val(GetEData(InpStr1(rn + 3)))
					FH = Val(GetEData(InpStr1(rn + 4)))
					FD = Val(GetEData(InpStr1(rn + 7))) * 1000
					FCount = Val(GetEData(InpStr1(rn + 9)))
					FTime = GetEData(InpStr1(rn + 14))
					DTFrom = GetEData(InpStr1(rn + 13))
					FSeq = FSeq + 1
					' The foresight's year-first date plus its time gives the moment used to look
					' up a thermistor reading.
					SDate = DateSerial(Val(Left(DTFrom, 4)), Val(Mid(DTFrom, 6, 2)), Val(Mid(DTFrom, 9, 2))).Add(TimeValue(FTime).TimeOfDay)
					ObsTime = Left(FTime, 2) & Mid(FTime, 4, 2)
					' The search starts at the last matched row and takes the first reading later
					' than the observation. For readings at 10:00, 10:05 and 10:10 and a foresight
					' at 10:03, it takes the 10:05 row. The rows therefore need to be in time
					' order. When no row is later, CT and BC keep their previous values. With no
					' thermistor file, only the index 0 default date exists, which is never later,
					' so both stay 0.
					StartIdx = LastIdx
					For Counter = StartIdx To UBound(RefTime)
						If RefTime(Counter) > SDate Then
							BC = Val(FrUTemp(Counter))
							tempA = BC
							CT = Val(FrTemp(Counter))
							LastIdx = Counter
							Exit For
						End If
					Next Counter
					SumCT += CT
					SumBC += BC
					CountCT += 1
					CountBC += 1
					' Each setup adds backsight minus foresight, e.g. 1.5 and 1.2 add 0.3. SumDist
					' adds both sight distances and DistDiff adds their difference.
					ElevDiff = ElevDiff + BRead - FRead
					SumDist = SumDist + BH + FH
					DistDiff = DistDiff + BH - FH
					PrintSRec(LvlFileNumber, FSeq, BRead, BCount, BD, BH, FRead, FCount, FD, FH, CT, BC, 0, 0, BTime, FTime)
					' With gblVOrder "1", a standard deviation above 0.15 after the ×1000 scaling
					' marks the line for rejection.
					If gblVOrder = "1" Then
						' FieldRej stays set until the next E record; PrintERec then clears it
						' through ByRef.
						If BD > 0.15 Or FD > 0.15 Then FieldRej = True
					End If
				End If
			ElseIf Left(obs, 28) = "<LevelRawObservation purpose" Then
				' In these elements the split gives the timestamp at index 2, reading at 5,
				' distance at 6, standard deviation at 8 and reading count at 10. Times are kept
				' here as HHmmss.
				If Left(InpStr(1), 9) = "backsight" And UBound(InpStr) > 9 Then
					SDate = TimeStampToDate(Left(InpStr(2), 19))
					BTime = Format(SDate, "HHmmss")
					BRead = Val(Left(InpStr(5), 7))
					BH = Val(Left(InpStr(6), 6))
					BD = Val(Left(InpStr(8), 8)) * 1000
					BCount = Val(Left(InpStr(10), 2))
				ElseIf Left(InpStr(1), 9) = "foresight" And UBound(InpStr) > 9 Then
					SDate = TimeStampToDate(Left(InpStr(2), 19))
					FTime = Format(SDate, "HHmmss")
					FRead = Val(Left(InpStr(5), 7))
					FH = Val(Left(InpStr(6), 6))
					FD = Val(Left(InpStr(8), 8)) * 1000
					FCount = Val(Left(InpStr(10), 2))
				End If
				' A setup is written only after both a backsight and a foresight distance are
				' held; both are zeroed afterwards, so the next setup needs a new pair.
				If BH > 0 And FH > 0 Then
					FSeq = FSeq + 1
					StartIdx = LastIdx
					For Counter = StartIdx To UBound(RefTime)
						If RefTime(Counter) > SDate Then
							BC = Val(FrUTemp(Counter))
							tempA = BC
							CT = Val(FrTemp(Counter))
							LastIdx = Counter
							Exit For
						End If
					Next Counter
					SumCT += CT
					SumBC += BC
					CountCT += 1
					CountBC += 1
					ElevDiff = ElevDiff + BRead - FRead
					SumDist = SumDist + BH + FH
					DistDiff = DistDiff + BH - FH
					PrintSRec(LvlFileNumber, FSeq, BRead, BCount, BD, BH, FRead, FCount, FD, FH, CT, BC, 0, 0, BTime, FTime)
					BH = 0
					FH = 0
				End If
			ElseIf Left(obs, 18) = "<landxml:End name=" And UBound(InpStr) > 3 Then
				PtID = Val(Left(InpStr(1), 4))
				SDate = TimeStampToDate(Left(InpStr(4), 19))
				ObsTime = Format(SDate, "HHmm")
				' An even setup count sets RodOnMk to 1; an odd count leaves it unchanged.
				If FSeq Mod 2 = 0 Then RodOnMk = 1
				' Averages are taken over the setups added since the last reset, one temperature
				' pair per setup.
				AvgCT = SumCT / CountCT
				AvgBC = SumBC / CountBC
				PrintERec(LvlFileNumber, PtID, tempA, Wind, Sun, ObsTime, FSeq, DistDiff, SumDist, ElevDiff, True, AvgCT, AvgBC, RodOnMk, FieldRej)
				' Temperature sums, counts and SumDist are reset here so that the next line starts
				' fresh; FSeq restarts only when a new first backsight arrives.
				SumCT = 0
				SumBC = 0
				CountCT = 0
				CountBC = 0
				SumDist = 0
			End If
			' Code blocks are read at fixed line offsets. Code 1 gives the temperature-scale flag
			' at +9 ("1" selects F) and the observer at +5. Code 11 gives rod-on-mark at +5, the
			' initial temperature in tenths at +7 (215 gives 21.5) and wind and sun at +9. Code 99
			' ends a line like an End element.
			If Left(obs, 11) = "<CodeCodeId" Then
				Select Case GetEData(obs)
					Case "1"
						DTFrom = Trim(Replace(GetEData(InpStr1(rn + 9)), Chr(9), ""))
						If DTFrom = "1" Then
							TempScale = "F"
						End If
						Observer = GetEData(InpStr1(rn + 5))
					Case "11"
						DTFrom = Trim(Replace(InpStr1(rn + 5), Chr(9), ""))
						RodOnMk = Val(GetEData(DTFrom))
						DTFrom = Trim(Replace(InpStr1(rn + 7), Chr(9), ""))
						InitTemp = Val(GetEData(DTFrom)) / 10
						DTFrom = Trim(Replace(GetEData(InpStr1(rn + 9)), Chr(9), ""))
						If Not DTFrom = "" Then
							' The first and last characters give the wind and sun codes, e.g.
							' "12" gives 1 and 2.
							Wind = Val(Left(DTFrom, 1))
							Sun = Val(Right(DTFrom, 1))
						End If
						' A numeric observer within the list is used directly as the index into
						' the observer arrays; otherwise the initials are matched.
						If IsNumeric(Observer) AndAlso Val(Observer) <= UBound(FrObsHt) Then
							ObsHt = FrObsHt(Val(Observer))
							Observer = FrInit(Val(Observer))
						ElseIf Not Trim(Observer) = "" Then
							For Counter = LBound(FrInit) To UBound(FrInit)
								If FrInit(Counter) = Observer Then
									ObsHt = FrObsHt(Counter)
									Exit For
								End If
							Next Counter
						ElseIf Not dlglvldefaults.txtObserver.Text = "" Then
							Observer = dlglvldefaults.txtObserver.Text
							For Counter = LBound(FrInit) To UBound(FrInit)
								If FrInit(Counter) = Observer Then
									ObsHt = FrObsHt(Counter)
									Exit For
								End If
							Next Counter
						Else
							PrintLine(ErrFileNumber, "Observers initials not found.")
						End If
					Case "99"
						Wind = Val(Left(GetEData(InpStr1(rn + 9)), 1))
						Sun = Val(Right(GetEData(InpStr1(rn + 9)), 1))
						AvgCT = SumCT / CountCT
						AvgBC = SumBC / CountBC
						PrintERec(LvlFileNumber, PtID, tempA, Wind, Sun, ObsTime, FSeq, DistDiff, SumDist, ElevDiff, True, AvgCT, AvgBC, RodOnMk, FieldRej)
						SumCT = 0
						SumBC = 0
						CountCT = 0
						CountBC = 0
						SumDist = 0
				End Select
			End If
		Next rn
		' Both output files are closed together once every raw line has been processed.
		FileClose(LvlFileNumber, ErrFileNumber)
	End Sub
End Module
