' Converts a level observation file into running record lines appended to the running record file,
' reading one line at a time and branching on the record letter in column 1. "I" records load
' instrument and rod data, and "C" and "B" records set the station and bench context. "S", "D" and
' "O" records accumulate distance, height difference, temperature and refraction totals. Each "E"
' record writes *41* and *43* lines, or a *42* line when an "R" record came before it. The blnFU
' flag, the Ln counter and the accumulators carry state between records, and the section
' accumulators are reset after each *43*.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileSystem
Imports d = Microsoft.VisualBasic.DateAndTime
Imports ws = Microsoft.VisualBasic.FileSystem
Imports Microsoft.Win32
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.IO
Imports System.Linq
Imports sysadmin = System.Diagnostics.Process
Imports sysinfo = Microsoft.VisualBasic.Information
Imports VBPowerPack = Microsoft.VisualBasic.PowerPacks
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region "Project Methods"

	'**********************************************************************
	' Sub ... : WriteRunRec
	' Object. : frmMain
	' Purpose : Write records from the level observation file to the running record file.
	'**********************************************************************
	Private Sub WriteRunRec(ByRef NumErr As Short, ByRef ErrMsg As String)

		' ------------------------------------------------------------------
		' Local variables
		' ------------------------------------------------------------------
		Dim strB As String = ""
		Dim strS As String = ""
		Dim strC As String = ""
		Dim strBS As String = ""
		Dim strE As String = ""
		Dim strInst As String = ""
		Dim strI As String = ""
		Dim strR As String = ""
		Dim Correc As String = ""
		Dim strObs As String = ""
		Dim strRod As String = ""
		Dim strRod2 As String = ""
		Dim strO As String = ""
		Dim strD As String = ""
		Dim RodC As String = ""
		Dim BS, LevSf As Short
		Dim Cld, Fld, FFnum2 As Short
		Dim dt, dv As Double
		Dim DTotal, DifSum, DTotTemH As Double
		Dim MLatS, MLevS, MKmTS, Bdst As Double
		Dim BSN, BSKm As Double
		Dim Slt, Dlt, Ch, Refr, DVTf As Double
		Dim DTemp, DifTemp, SumMCH As Single
		Dim DTotTemf, DisC, Fr As Single
		Dim SumCorSer, SumCorForH, SumCorForR_ As Single
		Dim BR_, BH, RodTemp, Cl, StaRec, ClErr As Single
		Dim Slope, blnFU, blnColPrev As Boolean

		' Runtime errors jump to Err_Handler, and so do the explicit GoTo jumps taken when ErrMsg
		' is set, so a missing instrument or rod stops the whole run.
		On Error GoTo Err_Handler
		'****************************************************************************
		'     Input: ComLvlFile
		'    Output: BbkObsFile
		'--------------------------------------------------------------------------

		blnColPrev = False
		NumErr = 0
		' The input file is only read, while the output is opened for Append so earlier running
		' record lines are kept.
		Cld = FreeFile()
		FileOpen(Cld, ComLvlFile, OpenMode.Input)
		Fld = FreeFile()
		FileOpen(Fld, BbkObsFile, OpenMode.Append)

		Do Until EOF(Cld)
			strObs = LineInput(Cld)
			' Lines whose first letter matches none of the cases below are skipped.
			Select Case UCase(VB.Left(strObs, 1))
				Case "B"
					strB = strObs
					BS = 0
					DTotal = 0.0#
					DifSum = 0.0#
					DTotTemH = 0.0#
					' A new three-character code in columns 3-5 sets blnFU, so the next *40*
					' header is written for the new code.
					If Not Mid(strB, 2 + 1, 3) = Correc Then
						Correc = Mid(strB, 2 + 1, 3)
						blnFU = True
					End If
					' Column 70 of the instrument record marks Fahrenheit readings, which are
					' converted to Celsius, e.g. 68 becomes (68-32)*5/9 = 20.
					If Mid(strI, 69 + 1, 1) = "F" Then
						strD = Fmt3((Val(Mid(strB, 41 + 1, 5)) - 32) * 5 / 9, 4)
					Else
						strD = Fmt3(Mid(strB, 41 + 1, 5), 4)
					End If
					MKmTS = Val(Mid(strB, 65 + 1, 4))
					' For example, MKmTS = 0.25 gives strE = "025".
					strE = Format(MKmTS * 100, "000")
					' Short B lines leave SumCorSer, SumCorForR_, SumCorForH and Slope at the
					' values from the previous long B line.
					If Len(Trim(strB)) > 70 Then
						SumCorSer = 100 * Val(Mid(strB, 70 + 1, 3))
						SumCorForR_ = 100 * Val(Mid(strB, 80 + 1, 3))
						SumCorForH = 100 * Val(Mid(strB, 74 + 1, 3))
						If Mid(strB, 78 + 1, 1) = "P" Then
							Slope = True
						Else
							Slope = False
						End If
					End If
					' The *40* header is written only after a change of code, station, instrument
					' or rod has set blnFU.
					If blnFU = True Then
						' Ln advances by 10 for every record written and is printed as six digits.
						Ln = Ln + 10
						Print(Fld, Format(Ln, "000000"))
						Print(Fld, "*40*")
						Print(Fld, Mid(strB, 56 + 1, 6))
						Print(Fld, TAB(16 + 1), Mid(strI, 2 + 1, 3))
						Print(Fld, TAB(19 + 1), Mid(strI, 6 + 1, 8))
						' Rods of type "316" get an "M" marker in the column just before the rod
						' type.
						If Mid(strI, 21 + 1, 3) = "316" Then
							Print(Fld, TAB(27 + 1), "M")
						End If
						Print(Fld, TAB(28 + 1), Mid(strI, 21 + 1, 3))
						Print(Fld, Mid(strI, 25 + 1, 8))
						If Trim(Mid(strI, 45 + 1, 8)) <> "" Then
							Print(Fld, Mid(strI, 41 + 1, 3))
							Print(Fld, Mid(strI, 45 + 1, 8))
						End If
						Print(Fld, TAB(50 + 1), strE)
						If SumCorSer > 0 Then
							Print(Fld, Fmt(SumCorForH, "000"))
							Print(Fld, Fmt(SumCorSer, "000"))
						End If
						If SumCorForR_ > 0 Then Print(Fld, Fmt(SumCorForR_, "000"))
						Print(Fld, TAB(64 + 1), Fmt(Bdst, "#.000"))
						Print(Fld, TAB(69 + 1), Mid(strI, 71 + 1, 1))
						PrintLine(Fld, Mid(strS, 15 + 1, 4))

						blnFU = False
					End If
					blnColPrev = True
				Case "C"
					' A C record whose columns 16-26 match the last accepted one is ignored.
					' Otherwise it sets Bdst, sets blnColApp from column 35 ("N" clears it) and
					' forces a new header.
					If Not Mid(strObs, 15 + 1, 11) = Mid(strR, 15 + 1, 11) Then
						strS = strObs
						Bdst = Val(Mid(strS, 27 + 1, 6))
						blnFU = True
						If Mid(strObs, 34 + 1, 1) = "N" Then
							blnColApp = False
						Else
							blnColApp = True
						End If
						strR = strObs
					End If
				Case "D"
					' Each D record counts as one setup and adds its two distance fields to DifSum
					' and DTotTemH. Its temperatures are summed only when columns 41-45 are not
					' blank.
					BS = BS + 1

					DifSum = DifSum + Val(Mid(strObs, 5 + 1, 5))
					DTotTemH = DTotTemH + Val(Mid(strObs, 11 + 1, 5))
					MLatS = Val(Mid(strObs, 52 + 1, 8))
					MLevS = Val(Mid(strObs, 61 + 1, 8))
					If Trim(Mid(strObs, 40 + 1, 5)) <> "" Then
						DTemp = Val(Mid(strObs, 40 + 1, 5))
						DifTemp = Val(Mid(strObs, 46 + 1, 5))
						If Mid(strI, 69 + 1, 1) = "F" Then
							DTemp = ((DTemp - 32) * 5) / 9
							DifTemp = ((DifTemp - 32) * 5) / 9
						End If
						DTotTemf = DTotTemf + DTemp
						DisC = DisC + DifTemp
					End If

					dt = Val(Mid(strObs, 5 + 1, 5))
					dv = Val(Mid(strObs, 11 + 1, 5))
					' Prefract returns a refraction value in Refr, which is summed into DVTf for
					' the *43* line.
					Call Prefract(dt, dv, MLatS, MLevS, MKmTS, Refr)
					DVTf = DVTf + Refr
				Case "E"
					strBS = strObs
					If Mid(strI, 69 + 1, 1) = "F" Then
						strC = Fmt3((Val(Mid(strBS, 33 + 1, 5)) - 32) * 5 / 9, 4)
					Else
						strC = Fmt3(Mid(strBS, 33 + 1, 5), 4)
					End If
					If strO = "" Then
						' When no S or D records were counted, the totals come from the E record
						' itself. The mean temperatures are multiplied by BS so the division at
						' the *43* line gives them back, e.g. BS 4 and mean 20 give 80, then 20.
						If BS = 0 Then
							BS = Val(Mid(strObs, 48 + 1, 3))
							DTotal = Val(Mid(strObs, 65 + 1, 10))
							DifSum = Val(Mid(strObs, 58 + 1, 6)) / 2
							DTotTemH = Val(Mid(strObs, 58 + 1, 6)) / 2
							DTotTemf = Val(Mid(strObs, 76 + 1, 5))
							DisC = Val(Mid(strObs, 82 + 1, 5))

							If Mid(strI, 69 + 1, 1) = "F" Then
								DTotTemf = FtoC(DTotTemf)
								DisC = FtoC(DisC)
							End If

							DTotTemf = DTotTemf * BS
							DisC = DisC * BS

						End If
						' The rod temperature is the mean of the start temperature from the B
						' record and the end temperature from this E record.
						RodTemp = (Val(strD) + Val(strC)) / 2

						'Get stadia factor for face on current bench mark
						If Mid(strI, 19 + 1, 1) = "F" Then
							BR_ = (RodFactor * DifSum / StadiaFactor(0))
							BH = (RodFactor * DTotTemH / StadiaFactor(0))
						ElseIf Mid(strI, 19 + 1, 1) = "H" Then
							BR_ = (RodFactor * DifSum / (2 * StadiaFactor(0)))
							BH = (RodFactor * DTotTemH / (2 * StadiaFactor(0)))
						End If

						'Compute Scale correction
						If Mid(strI, 21 + 1, 3) = "316" Then
							Cl = 0
						Else
							Cl = (RodScale(1) + RodScale(2)) / 2000
							StaRec = (DTotal * Cl * 1000)
						End If

						'Compute Temperature correction
						ClErr = (RodTemp - (RodStanTemp(1) + RodStanTemp(2)) / 2) _
												 * DTotal * ((RodCOE(1) + RodCOE(2)) / 20000) * 1000

						Ln = Ln + 10
						Print(Fld, Format(Ln, "000000"))
						Print(Fld, "*41*")
						Print(Fld, Mid(strB, 56 + 1, 6))
						Print(Fld, Fmt(Mid(strB, 10 + 1, 4), "0000"))
						Print(Fld, Fmt(Mid(strBS, 2 + 1, 4), "0000"))
						Print(Fld, Mid(strI, 71 + 1, 1))
						Print(Fld, Mid(strB, 51 + 1, 4))
						Print(Fld, Mid(strBS, 43 + 1, 4))

						Print(Fld, "C" & strD)
						Print(Fld, TAB(38 + 1), strC)
						Print(Fld, TAB(42 + 1), Mid(strBS, 39 + 1, 1))
						Print(Fld, Mid(strBS, 41 + 1, 1))

						Print(Fld, Fmt(BS, "##0"))

						'Need special format rule about printing B.S. in either ft or m in new SF format:
						If blnColApp = False Then
							Print(Fld, TAB(47 + 1), Mid(strI, 19 + 1, 1))
							Print(Fld, TAB(48 + 1), Fmt(BR_ * 10, "#####"))
							Print(Fld, TAB(53 + 1), Fmt(BH * 10, "#####"))
						Else
							Print(Fld, TAB(58 + 1), "KM" & Format((DifSum + DTotTemH) / 1000, "0.000"))
						End If

						Print(Fld, TAB(65 + 1), "MT")
						Print(Fld, Format(DTotal, "###0.00000"))
						PrintLine(Fld, TAB(77 + 1), Mid(strB, 2 + 1, 3))

						Ln = Ln + 10
						Print(Fld, Format(Ln, "000000"))
						Print(Fld, "*43*")
						Print(Fld, Mid(strB, 56 + 1, 6))
						Print(Fld, Fmt(Mid(strB, 10 + 1, 4), "0000"))
						Print(Fld, Fmt(Mid(strBS, 2 + 1, 4), "0000"))
						Print(Fld, Mid(strB, 51 + 1, 4))

						' An "F" or "R" in column 89 of the E record is printed as "F".
						If Mid(strBS, 88 + 1, 1) = "F" Or Mid(strBS, 88 + 1, 1) = "R" Then
							Print(Fld, TAB(35 + 1), "F")
						End If

						' "316" rods print StaRec alone, left blank when it is zero. Other rods
						' print StaRec + ClErr only when booRodCor is set.
						If Mid(strI, 21 + 1, 3) = "316" Then
							Print(Fld, TAB(36 + 1))
							If StaRec = 0 Then
								Print(Fld, Space(7))
							Else
								Print(Fld, Format(StaRec, "##0.000"))
							End If
						Else
							If booRodCor = True Then
								Print(Fld, TAB(36 + 1))
								Print(Fld, Fmt(StaRec + ClErr, "##0.000"))
							End If
						End If

						Print(Fld, TAB(43 + 1), "C")

						' Mean temperatures are printed only when column 79 of the B record is not
						' blank. The BS > 0 test prevents division by zero.
						If Trim(Mid(strB, 78 + 1, 1)) <> "" And BS > 0 Then
							DTotTemf = DTotTemf / BS
							Fr = Fr / BS
							DisC = DisC / BS
							Print(Fld, Fmt(DisC, "##0.0"))
							Print(Fld, TAB(49 + 1), Fmt(DTotTemf, "##0.0"))
						End If
						If Not Fr = 0 Then Print(Fld, TAB(54 + 1), Fmt(Fr, "##0.0"))
						If Slope = False Then
							Print(Fld, TAB(59 + 1), "O")
						Else
							Print(Fld, TAB(59 + 1), "P")
						End If
						Print(Fld, TAB(70 + 1), Fmt(DVTf, "#####0.000"))
						PrintLine(Fld, "")

						' These accumulators are cleared so the next section starts from zero.
						' DifSum and DTotTemH are cleared by the next B record.
						DTotal = 0
						StaRec = 0
						ClErr = 0
						BS = 0
						blnColPrev = False
						DVTf = 0
						DisC = 0
						Fr = 0
						DTotTemf = 0

					Else
						DTotTemH = Val(Mid(strBS, 58 + 1, 6))
						DTotal = Val(Mid(strBS, 65 + 1, 10))

						Ln = Ln + 10
						Print(Fld, Format(Ln, "000000"))
						Print(Fld, "*42*")
						Print(Fld, Mid(strB, 56 + 1, 6))
						Print(Fld, Fmt(Mid(strB, 10 + 1, 4), "0000"))
						Print(Fld, Fmt(Mid(strBS, 2 + 1, 4), "0000"))
						Print(Fld, Mid(strI, 71 + 1, 1))
						Print(Fld, Mid(strB, 51 + 1, 4))
						Print(Fld, Mid(strBS, 43 + 1, 4))
						Print(Fld, TAB(58 + 1), "KM" & Format(DTotTemH / 1000, "0.000"))
						Print(Fld, TAB(65 + 1), "MT")
						Print(Fld, Format(DTotal, "###0.00000"))
						PrintLine(Fld, Space(3))

						strO = ""
					End If
				Case "I"
					strI = strObs
					' The instrument file is searched only when the instrument name changes.
					' ErrMsg is preset to the not-found text and cleared only when a line's
					' columns 14-21 match.
					If strInst <> Mid(strObs, 6 + 1, 8) Then
						blnFU = True
						strInst = Mid(strI, 6 + 1, 8)
						FFnum2 = FreeFile()
						ErrMsg = "Instrument data for " & Trim(strInst) & " not found in inst.dat file!"
						FileOpen(FFnum2, SupportFilePath & "inst.dat", OpenMode.Input)
						Do Until EOF(FFnum2)
							strObs = LineInput(FFnum2)
							If Mid(strObs, 13 + 1, 8) = strInst Then
								ErrMsg = ""
								Exit Do
							End If
						Loop
						FileClose(FFnum2)
					End If

					If ErrMsg <> "" Then GoTo Err_Handler
					StadiaFactor(0) = Val(Mid(strI, 15 + 1, 3))

					' Rod units "HC" give factor 200 and "CM" give 100. Any other code leaves the
					' previous RodFactor unchanged.
					If Mid(strI, 61 + 1, 2) = "HC" Then
						RodFactor = 200
					ElseIf Mid(strI, 61 + 1, 2) = "CM" Then
						RodFactor = 100
					End If
					' Rod data is reloaded into slot 1 or slot 2 only when that rod name changes,
					' and each change forces a new header.
					If strRod <> Mid(strI, 25 + 1, 8) Then
						blnFU = True
						strRod = Mid(strI, 25 + 1, 8)
						Call GetRodData(strRod, 1, RodC, ErrMsg)
						If ErrMsg <> "" Then GoTo Err_Handler
					End If
					If Trim(strRod2) <> Trim(Mid(strI, 45 + 1, 8)) Then
						blnFU = True
						strRod2 = Mid(strI, 45 + 1, 8)
						If Trim(strRod2) <> "" Then
							'  Get the foresight rod info.
							Call GetRodData(strRod2, 2, RodC, ErrMsg)
						End If
						If ErrMsg <> "" Then GoTo Err_Handler
					End If
					' The two rod offsets are stored divided by 200 and later subtracted from the
					' second pair of readings.
					Slt = Val(Mid(strI, 34 + 1, 6)) / 200
					Dlt = Val(Mid(strI, 54 + 1, 6)) / 200

				Case "O"
					' In an O record, the first value is subtracted from DTotal for "A" and added
					' for "B". The second value uses the opposite signs.
					If Val(Mid(strObs, 7 + 1, 8)) <> 0 Then
						If Mid(strObs, 24 + 1, 1) = "A" Then
							DTotal = DTotal - Val(Mid(strObs, 7 + 1, 8))
						ElseIf Mid(strObs, 24 + 1, 1) = "B" Then
							DTotal = DTotal + Val(Mid(strObs, 7 + 1, 8))
						End If
					End If
					If Val(Mid(strObs, 31 + 1, 8)) <> 0 Then
						If Mid(strObs, 48 + 1, 1) = "A" Then
							DTotal = DTotal + Val(Mid(strObs, 31 + 1, 8))
						ElseIf Mid(strObs, 48 + 1, 1) = "B" Then
							DTotal = DTotal - Val(Mid(strObs, 31 + 1, 8))

						End If
					End If

				Case "R"
					' Saving the R record makes the next E record write a *42* line.
					strO = strObs

				Case "S"
					BS = BS + 1

					DifSum = DifSum + Val(Mid(strObs, 21 + 1, 5))
					DTotTemH = DTotTemH + Val(Mid(strObs, 43 + 1, 5))
					MLatS = Val(Mid(strObs, 4 + 1, 8))
					MLevS = Val(Mid(strObs, 26 + 1, 8))

					' The second reading pair is found by where its decimal points fall, either at
					' columns 63/71 or 79/87. When neither matches, it is zero.
					If Mid(strObs, 62 + 1, 1) = "." And Mid(strObs, 70 + 1, 1) = "." Then
						BSN = Val(Mid(strObs, 61 + 1, 7))
						BSKm = Val(Mid(strObs, 69 + 1, 7))
					ElseIf Mid(strObs, 78 + 1, 1) = "." And Mid(strObs, 86 + 1, 1) = "." Then
						BSN = Val(Mid(strObs, 77 + 1, 7))
						BSKm = Val(Mid(strObs, 85 + 1, 7))
					Else
						BSN = 0
						BSKm = 0
					End If
					If Mid(strI, 21 + 1, 3) = "316" Then
						' The parity of the setup count plus the digit in column 64 of the B
						' record decides which rod each reading is corrected against. The choice
						' alternates on every setup.
						If (BS + Val(Mid(strB, 63 + 1, 1))) Mod 2 = 0 Then
							' Readings become an integer index, e.g. 1.2345 * 200 gives 246. Each
							' correction is scaled by 500 into StaRec.
							LevSf = Int(MLatS * 200)
							Call RodCalCorr(1, strRod, 0, LevSf, "L", Ch, ErrMsg)
							StaRec = StaRec + Ch * 500
							LevSf = Int(BSN * 200)
							Call RodCalCorr(1, strRod, Slt, LevSf, "H", Ch, ErrMsg)
							StaRec = StaRec + Ch * 500
							LevSf = Int(MLevS * 200)
							Call RodCalCorr(2, strRod2, 0, LevSf, "L", Ch, ErrMsg)
							StaRec = StaRec - Ch * 500
							LevSf = Int(BSKm * 200)
							Call RodCalCorr(2, strRod2, Dlt, LevSf, "H", Ch, ErrMsg)
							StaRec = StaRec - Ch * 500
							BSN = BSN - Slt
							BSKm = BSKm - Dlt
						Else
							LevSf = Int(MLatS * 200)
							Call RodCalCorr(2, strRod2, 0, LevSf, "L", Ch, ErrMsg)
							StaRec = StaRec + Ch * 500
							LevSf = Int(BSN * 200)
							Call RodCalCorr(2, strRod2, Dlt, LevSf, "H", Ch, ErrMsg)
							StaRec = StaRec + Ch * 500
							LevSf = Int(MLevS * 200)
							Call RodCalCorr(1, strRod, 0, LevSf, "L", Ch, ErrMsg)
							StaRec = StaRec - Ch * 500
							LevSf = Int(BSKm * 200)
							Call RodCalCorr(1, strRod, Slt, LevSf, "H", Ch, ErrMsg)
							StaRec = StaRec - Ch * 500
							BSN = BSN - Dlt
							BSKm = BSKm - Slt
						End If
					End If
					' With a second pair, the two differences are averaged, e.g. (0.30 + 0.32) / 2
					' = 0.31. Without one, the single difference is used.
					If Not BSN - BSKm = 0 Then
						DTotal = DTotal + (MLatS - MLevS + (BSN - BSKm)) / 2
					Else
						DTotal = DTotal + (MLatS - MLevS)
					End If

					' Temperatures count only when both fields are present. Unlike in D records,
					' refraction is added here only when MKmTS is not zero.
					If Not Trim(Mid(strObs, 49 + 1, 5)) = "" And Not Trim(Mid(strObs, 55 + 1, 5)) = "" Then

						DTemp = Val(Mid(strObs, 49 + 1, 5))
						SumMCH = Val(Mid(strObs, 99 + 1, 5))
						DifTemp = Val(Mid(strObs, 55 + 1, 5))

						If Mid(strI, 69 + 1, 1) = "F" Then
							DTemp = ((DTemp - 32) * 5) / 9
							If Not Trim(Mid(strObs, 99 + 1, 5)) = "" Then
								SumMCH = ((SumMCH - 32) * 5) / 9
							End If
							DifTemp = ((DifTemp - 32) * 5) / 9
						End If
						DTotTemf = DTotTemf + DTemp
						Fr = Fr + SumMCH
						DisC = DisC + DifTemp
						If Not MKmTS = 0 Then

							dt = Val(Mid(strObs, 21 + 1, 5))
							dv = Val(Mid(strObs, 43 + 1, 5))
							Call Prefract(dt, dv, MLatS, MLevS, MKmTS, Refr)
							DVTf = DVTf + Refr
						End If
					End If

			End Select

		Loop

		' Clean up.
		FileClose(Cld, Fld)

		' Exit Sub keeps the normal path from falling into the error handler.
		Exit Sub

Err_Handler: 'Form error handler

		' Both files are closed before the message is shown, then the error text and ErrMsg are
		' logged through SaveErrorInfo.
		FileClose(Cld, Fld)
		MsgBox((ErrMsg & vbCrLf) & Err.Description, MsgBoxStyle.Exclamation, "Write Running Record")
		Call SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "WriteRunRec")
	End Sub

#End Region 'Project Methods

End Class
