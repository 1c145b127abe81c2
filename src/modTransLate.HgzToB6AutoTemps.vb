' Converts a fixed-column survey file into another line layout, fills level lines from timed
' temperature readings, and works out a distance and height difference from two zenith angles. The
' conversion reads the whole file with FTA, rewrites each record by the code in its columns 7–10,
' and writes the result with ATF. Some of the rewritten lines depend on records that came earlier
' in the file. The temperature routine changes level lines in place. It walks them in order and
' keeps the position of the latest B and C lines. It also moves a single cursor forward through
' the readings, so readings must be in the same order as the level lines.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic


Partial Module modTransLate
	
	Public Sub CompDistHtDiff(ByVal ZenRadLow As Double, ByVal ZenRadUp As Double, ByVal TargetSep As Double, ByRef Dist As Double, ByRef HtDiff As Double, ByRef ErrMsg As String)

		'The ZenRads are in radians.

		ErrMsg = ""

		' A non-positive separation is reported only when the angles pass; any angle message below
		' replaces it.
		If TargetSep <= 0 Then ErrMsg = "Target separation cannot be <= 0"
		' Equal angles reach the third check only when both are exactly π/2, which would make the
		' divisor below zero.
		If ZenRadLow < Math.PI / 2 Then
			ErrMsg = "Zenith angle to lower target must be grater than 90 degrees."

			ElseIf ZenRadUp > Math.PI / 2 Then
			ErrMsg = "Zenith angle to upper target must be less than 90 degrees."

			ElseIf ZenRadLow = ZenRadUp Then 
			ErrMsg = "Zenith angles cannot be equal."
		End If

		If ErrMsg <> "" Then Exit Sub

		Dim ZenAng1, ZenAng2 As Double
		' Both angles become elevations from the horizontal, so their tangents are the rise per
		' unit of horizontal distance to each target.
		ZenAng1 = ZenRadLow - Math.PI / 2
		ZenAng2 = Math.PI / 2 - ZenRadUp

		' Separation equals distance times the sum of the tangents. Example: 100° and 80° give 10°
		' each (tan ≈ 0.1763), so a separation of 2000 gives ≈ 5671, stored as 5.671.
		Dist = TargetSep / (Math.Tan(ZenAng1) + Math.Tan(ZenAng2))
		Dist = Dist / 1000
		' Multiplying by 1000 undoes the scaling, so the example gives −0.1763 × 5671 ≈ −1000, the
		' negated drop to the lower target in separation units.
		HtDiff = Math.Tan(ZenAng1) * 1000 * Dist * -1

	End Sub

	Public Sub HgzToB6(ByRef inFile As String, ByRef OutFile As String, ByRef ErrMsg As String)

		Dim TTxt(), BTxt() As String
		Dim NumDim1, Cnt1, NumDim2 As Integer
		Dim StaNum As Short
		Dim StaID, SpFront, sTmp As String
		Dim strFileType As String


		' BTxt keeps one spare element past the last line, because each append redims to the new
		' count and writes index count − 1.
		ReDim TTxt(0), BTxt(0)
		ErrMsg = ""
		SpFront = "0"

		Call FTA(inFile, TTxt, strFileType, ErrMsg, False)

		If ErrMsg <> "" Then Exit Sub

		For Cnt1 = LBound(TTxt) To UBound(TTxt)
			' Padding to 80 columns keeps the fixed-position Mid reads below from coming back
			' short; empty lines stay empty and give a blank code.
			If Len(TTxt(Cnt1)) > 0 And Len(TTxt(Cnt1)) < 80 Then TTxt(Cnt1) = TTxt(Cnt1) & Space(80 - Len(TTxt(Cnt1)))

			Select Case Mid(TTxt(Cnt1), 7, 4)
				Case ""
					'do nothing
				Case "*10*"
					NumDim2 = NumDim2 + 1
					ReDim Preserve BTxt(NumDim2)
					' strCentury is prefixed to every later 40–43 line, so a *10* record must come
					' before them.
					strCentury = Mid(TTxt(Cnt1), 24, 2)
					BTxt(NumDim2 - 1) = "10*L   " & Mid(TTxt(Cnt1), 12, 7) & Fmt(Mid(TTxt(Cnt1), 19, 4), "####") & Mid(TTxt(Cnt1), 23, 42) & " " & Mid(TTxt(Cnt1), 78, 3)
					
				Case "*11*", "*12*", "*13*", "*14*", "*15*"
					NumDim2 = NumDim2 + 1
					ReDim Preserve BTxt(NumDim2)
					BTxt(NumDim2 - 1) = Mid(TTxt(Cnt1), 8, 3) & Mid(TTxt(Cnt1), 11, 70)
					
				Case "*20*", "*21*", "*22*", "*23*"
					'do nothing
				Case "*30*"

					' A stored description for the station number is used unless the record's own
					' 25-character name differs from its first 25 characters. The result is padded
					' to 50.
					StaNum = CShort(Val(Mid(TTxt(Cnt1), 11, 4)))

					StaID = Trim(Des(StaNum))
					If Mid(TTxt(Cnt1), 15, 25) <> Left(StaID, 25) Then StaID = Mid(TTxt(Cnt1), 15, 25)
					If Len(StaID) < 50 Then StaID = StaID & Space(50 - Len(StaID))
					
					' Each *30* record becomes two lines, a 30* line and a 31* line that carries
					' the values in columns 40–61.
					NumDim2 = NumDim2 + 1
					ReDim Preserve BTxt(NumDim2)
					BTxt(NumDim2 - 1) = "30*" & Mid(TTxt(Cnt1), 62, 6) & Mid(TTxt(Cnt1), 11, 4) & "N" & Mid(TTxt(Cnt1), 68, 6) & "W" & Mid(TTxt(Cnt1), 74, 7) & " " & StaID
					
					NumDim2 = NumDim2 + 1
					ReDim Preserve BTxt(NumDim2)
					BTxt(NumDim2 - 1) = "31*" & Mid(TTxt(Cnt1), 62, 6) & Mid(TTxt(Cnt1), 11, 4) & Space(22) & Mid(TTxt(Cnt1), 40, 2) & Fmt(Mid(TTxt(Cnt1), 42, 8), "###0.000") & Mid(TTxt(Cnt1), 50, 2) & Fmt(Mid(TTxt(Cnt1), 52, 10), "###0.00000")


				Case "*40*"

					NumDim2 = NumDim2 + 1
					ReDim Preserve BTxt(NumDim2)
					BTxt(NumDim2 - 1) = "40*" & strCentury & Mid(TTxt(Cnt1), 11, 54) & Fmt(Mid(TTxt(Cnt1), 65, 5), "#.000") & Mid(TTxt(Cnt1), 70, 5)


				Case "*41*"
					' NumDim1 counts only *41* and *42* records, and its running value is appended
					' as a sequence number.
					NumDim1 = NumDim1 + 1
					NumDim2 = NumDim2 + 1
					ReDim Preserve BTxt(NumDim2)
					BTxt(NumDim2 - 1) = "41*" & strCentury & Mid(TTxt(Cnt1), 11, 24) & Fmt(Mid(TTxt(Cnt1), 35, 4), "##0.0") & Fmt(Mid(TTxt(Cnt1), 39, 4), "##0.0") & Mid(TTxt(Cnt1), 43, 2) & Fmt(Mid(TTxt(Cnt1), 45, 3), "##0") & " " & Mid(TTxt(Cnt1), 48, 1) & Mid(TTxt(Cnt1), 49, 10) & Mid(TTxt(Cnt1), 59, 2) & Fmt(Mid(TTxt(Cnt1), 61, 5), "0.000") & Mid(TTxt(Cnt1), 66, 2) & Fmt(Mid(TTxt(Cnt1), 68, 10), "###0.00000") & Mid(TTxt(Cnt1), 78, 3) & Space(6) & Fmt(NumDim1, "####0")

				Case "*42*"
					NumDim1 = NumDim1 + 1
					NumDim2 = NumDim2 + 1
					ReDim Preserve BTxt(NumDim2)
					BTxt(NumDim2 - 1) = "42*" & strCentury & Mid(TTxt(Cnt1), 11, 23) & Space(28) & Mid(TTxt(Cnt1), 59, 2) & Fmt(Mid(TTxt(Cnt1), 61, 5), "0.000") & Mid(TTxt(Cnt1), 66, 2) & Fmt(Mid(TTxt(Cnt1), 68, 10), "###0.00000") & Space(3) & Space(6) & Fmt(NumDim1, "####0")


				Case "*43*"
					NumDim2 = NumDim2 + 1
					ReDim Preserve BTxt(NumDim2)
					BTxt(NumDim2 - 1) = "43*" & strCentury & Mid(TTxt(Cnt1), 11, 18) & Fmt(Mid(TTxt(Cnt1), 45, 5), "##0.0") & Fmt(Mid(TTxt(Cnt1), 50, 5), "##0.0") & Fmt(Mid(TTxt(Cnt1), 55, 5), "##0.0") & Mid(TTxt(Cnt1), 44, 1) & Mid(TTxt(Cnt1), 60, 1) & SpFront & Mid(TTxt(Cnt1), 36, 1)

					' A blank optional field becomes spaces, so the columns after it keep their
					' places.
					If Trim(Mid(TTxt(Cnt1), 29, 7)) = "" Then
						sTmp = Space(8)
					Else
						sTmp = Fmt(Mid(TTxt(Cnt1), 29, 7), "##0.000") & "F"
					End If

					BTxt(NumDim2 - 1) = BTxt(NumDim2 - 1) & sTmp

					If Trim(Mid(TTxt(Cnt1), 37, 7)) = "" Then
						sTmp = Space(8)
					Else
						sTmp = Fmt(Mid(TTxt(Cnt1), 37, 7), "##0.000") & "F"
					End If

					BTxt(NumDim2 - 1) = BTxt(NumDim2 - 1) & sTmp & Space(24) & Fmt(Mid(TTxt(Cnt1), 72, 9), "####0.000")


				Case Else
					NumDim2 = NumDim2 + 1
					ReDim Preserve BTxt(NumDim2)
					' An unrecognised code on the first line makes a VERTOBS header; elsewhere it
					' gives a 65* line followed by a line holding only columns 8–10.
					If Cnt1 = LBound(TTxt) Then
						BTxt(NumDim2 - 1) = Mid(TTxt(Cnt1), 8, 3) & "VERTOBS " & Mid(TTxt(Cnt1), 19, 6) & "  " & Mid(TTxt(Cnt1), 25, 42) & Space(4) & Mid(TTxt(Cnt1), 73, 8) & Space(5) & Mid(TTxt(Cnt1), 67, 2)
					Else
						BTxt(NumDim2 - 1) = "65*"
						NumDim2 = NumDim2 + 1
						ReDim Preserve BTxt(NumDim2)
						BTxt(NumDim2 - 1) = Mid(TTxt(Cnt1), 8, 3)
					End If
			End Select

		Next Cnt1

		Call ATF(OutFile, BTxt, "UNIX", ErrMsg, 0)

	End Sub


	Public Sub LoadAutoTemps(ByRef arrLvlFile() As String, ByRef arrTemp() As String, ByRef ErrMsg As String)

		Dim strTmp() As String
		Dim FlipThisPairFlg As Boolean = False
		Dim PairStrtLn, SurfaceStrtLn As Integer
		Dim PairGrdStrtDate, LvlPairDate As Date
		Dim TLowest, THighest, currBNum, SurfaceTLow, SurfaceTHigh, curSurfaceBNum As Double
		Dim SurfaceTmpC, SurfaceTmpM As Double
		Dim countNumObs As Integer
		Dim bIdx As Short
		Dim tmpStr As String = ""
		Dim tmpSurfaceStrTF As String = ""
		Dim tmpSurfaceStrZF As String = ""
		Dim IDX As Short

		' Finds the first reading line with a date and leaves bIdx on it. If there is none, bIdx
		' ends one past the last element and no readings match.
		For bIdx = LBound(arrTemp) To UBound(arrTemp)
			If Mid(arrTemp(bIdx), 5, 1) = "/" And Mid(arrTemp(bIdx), 8, 1) = "/" Then
				PairGrdStrtDate = CnvDt2(Microsoft.VisualBasic.Left(arrTemp(bIdx), 10))
				Exit For
			ElseIf Mid(arrTemp(bIdx), 3, 1) = "/" And Mid(arrTemp(bIdx), 6, 1) = "/" Then
				' The text converts implicitly to Date under Option Strict Off.
				PairGrdStrtDate = Microsoft.VisualBasic.Left(arrTemp(bIdx), 10)
				Exit For
			End If
		Next

		'Need to find out if there is a surface temp for this pair
		For IDX = LBound(arrLvlFile) To UBound(arrLvlFile)
			' An S line is used only when both range fields are filled and the latest B line's
			' date equals the readings' start date.
			If Microsoft.VisualBasic.Left(arrLvlFile(IDX), 1) = "S" Then

				If Mid(arrLvlFile(IDX), 62, 6) <> Space(6) And Mid(arrLvlFile(IDX), 71, 6) <> Space(6) Then
					If PairGrdStrtDate = LvlPairDate Then
						'get the surface range
						SurfaceTLow = DMSToDeg(Mid(arrLvlFile(IDX), 62, 6))
						SurfaceTHigh = DMSToDeg(Mid(arrLvlFile(IDX), 71, 6))

						' The bounds are ordered, so either field may hold the larger value.
						If SurfaceTLow < SurfaceTHigh Then
							TLowest = SurfaceTLow
							THighest = SurfaceTHigh
						Else
							TLowest = SurfaceTHigh
							THighest = SurfaceTLow
						End If

						Do While True
							'Check through the data in the Temperature file
							If bIdx > UBound(arrTemp) Then Exit Do
							strTmp = Split(arrTemp(bIdx), ",")
							' Field 1 goes through DMSToDeg like the bounds, so they compare on
							' the same scale.
							currBNum = DMSToDeg(strTmp(1))
							If bIdx > UBound(arrTemp) Then Exit Do

							If currBNum >= TLowest And currBNum <= THighest Then
								' Five-field lines give one temperature (field 4); longer lines
								' give two (fields 5 and 4). tmpStr always comes from field 3.
								If UBound(strTmp) = 4 Then
									tmpSurfaceStrZF = Fmt(strTmp(4), "##0.0")
									SurfaceTmpC = SurfaceTmpC + Val(tmpSurfaceStrZF)
									tmpStr = Fmt(strTmp(3), "##0.0")
									curSurfaceBNum = curSurfaceBNum + Val(tmpStr)
								Else
									tmpSurfaceStrZF = Fmt(strTmp(5), "##0.0")
									SurfaceTmpC = SurfaceTmpC + Val(tmpSurfaceStrZF)
									tmpSurfaceStrTF = Fmt(strTmp(4), "##0.0")
									SurfaceTmpM = SurfaceTmpM + Val(tmpSurfaceStrTF)
									tmpStr = Fmt(strTmp(3), "##0.0")
									curSurfaceBNum = curSurfaceBNum + Val(tmpStr)
								End If

								If UBound(strTmp) = 4 Then
									' The values replace columns 50–60 of the S line.
									arrLvlFile(IDX) = Microsoft.VisualBasic.Left(arrLvlFile(IDX), 49) & tmpSurfaceStrZF & " " & tmpStr & Mid(arrLvlFile(IDX), 61)
								Else
									arrLvlFile(IDX) = Microsoft.VisualBasic.Left(arrLvlFile(IDX), 49) & tmpSurfaceStrZF & " " & tmpStr & Mid(arrLvlFile(IDX), 61)
									' The extra temperature is appended at column 100, after
									' padding.
									If Len(arrLvlFile(IDX)) < 99 Then arrLvlFile(IDX) = arrLvlFile(IDX) & Space(99 - Len(arrLvlFile(IDX)))
									arrLvlFile(IDX) = arrLvlFile(IDX) & tmpSurfaceStrTF
								End If

								countNumObs += 1
								'Flip the field after determpining the surface temperature.
								If Mid(arrLvlFile(IDX), 4, 1) = "1" Then
									'1.) go back and set the surface temperature value as it was explicitly at the
									'surface and cannot be inferred by allowing this record to
									'climb the temperature profile.
									Mid(arrLvlFile(PairStrtLn), 42, 5) = Fmt(tmpStr, "##0.0")

									'2.) add the probe ht beside the surface temp observed.
									Mid(arrLvlFile(PairStrtLn), 71, 3) = Fmt(My.Forms.dlglvldefaults.txtLProbeHt.Text, "0.0")
									Mid(arrLvlFile(PairStrtLn), 75, 3) = Fmt(My.Forms.dlglvldefaults.txtUProbeHt.Text, "0.0")
									Mid(arrLvlFile(PairStrtLn), 79, 1) = "O"
									If Trim(My.Forms.dlglvldefaults.txtCProbeHt.Text) <> "" Then
										If Len(arrLvlFile(PairStrtLn)) < 83 Then arrLvlFile(PairStrtLn) = arrLvlFile(PairStrtLn) & Space(83 - Len(arrLvlFile(PairStrtLn)))
										Mid(arrLvlFile(PairStrtLn), 81, 3) = Fmt(My.Forms.dlglvldefaults.txtCProbeHt.Text, "0.0")
									End If
									' Only the first flagged S line after a C line writes into
									' that C line.
									If FlipThisPairFlg = False Then
										Mid(arrLvlFile(SurfaceStrtLn), 37, 5) = Fmt(tmpStr, "###.#")
										FlipThisPairFlg = True
									End If
								End If

								' bIdx is not advanced, so the next S line can match this same
								' reading.
								Exit Do
							ElseIf currBNum > THighest Then
								' A reading past the range is kept for later S lines, but readings
								' already passed are never revisited.
								Exit Do
							End If

							bIdx = bIdx + 1

						Loop
					End If
				End If

			ElseIf Microsoft.VisualBasic.Left(arrLvlFile(IDX), 1) = "B" Then
				' The date in columns 57–62 and this line's index are used by the S lines that
				' follow.
				LvlPairDate = CnvDt2(Mid(arrLvlFile(IDX), 57, 6))
				PairStrtLn = IDX
			ElseIf Microsoft.VisualBasic.Left(arrLvlFile(IDX), 1) = "C" Then
				SurfaceStrtLn = IDX
				FlipThisPairFlg = False
			ElseIf Microsoft.VisualBasic.Left(arrLvlFile(IDX), 1) = "E" And countNumObs > 0 Then
				' The E line gets the last field-3 value, then the means. Example: matches of 20.0
				' and 22.0 put 21.0 at column 77.
				Mid(arrLvlFile(IDX), 34, 5) = Fmt(tmpStr, "##0.0")
				SurfaceTmpC = SurfaceTmpC / countNumObs
				SurfaceTmpM = SurfaceTmpM / countNumObs
				curSurfaceBNum = curSurfaceBNum / countNumObs
				Mid(arrLvlFile(IDX), 77, 5) = Fmt(SurfaceTmpC, "##0.0")
				Mid(arrLvlFile(IDX), 83, 5) = Fmt(curSurfaceBNum, "##0.0")
				' The second-temperature mean is written only when it is nonzero.
				If Val(SurfaceTmpM) <> 0 Then
					If Len(arrLvlFile(IDX)) < 97 Then arrLvlFile(IDX) = arrLvlFile(IDX) & Space(97 - Len(arrLvlFile(IDX)))
					Mid(arrLvlFile(IDX), 93, 5) = Fmt(SurfaceTmpM, "##0.0")
				End If
				' Resetting makes each E line average only the matches since the previous E line.
				SurfaceTmpC = 0
				SurfaceTmpM = 0
				curSurfaceBNum = 0
				countNumObs = 0
			End If
		Next

	End Sub

End Module
