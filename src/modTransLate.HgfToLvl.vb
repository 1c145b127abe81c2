Option Strict Off
Option Explicit On

Partial Module modTransLate
	
	''' <summary>
	''' ErrMsg is cleared at the start and is left empty on success. FTA or the error handler fills
	''' it on failure.
	''' </summary>
	Public Sub HgfToLvl(ByRef RawFile As String, ByRef LvlFile As String, ByRef ErrFile As String, ByRef ErrMsg As String)
		' HP48 POM files format.  Format similar to SDR files, except that some records have changed.
		
		Dim FileInfoRec As String = ""
		Dim FN As Short
		Dim ErrFN As Short
		' Only indexes 1 to 4 are filled, by an E3 line; index 0 stays empty.
		Dim PtObs(4) As String
		Dim PtInst(4) As String
		Dim i As Integer
		Dim tPos1 As Integer
		Dim CrewChar As String = ""
		Dim tObserver As String = ""
		Dim tInst As String = ""
		Dim tPN As Short
		Dim tLProbeHt, tFProbeHt As Single
		Dim tLUnits, tLAngle As Short
		Dim tLSN As String = ""
		Dim tDate As String = ""
		Dim tDateVal As Date
		Dim intError As Short
		Dim tPMCode As Short
		Dim tVMtd As String = ""
		Dim tCS As Short
		Dim tPrismOffset As Single
		Dim tPreCorrRRS As Single
		Dim tTInst As Double
		Dim tC4Ht As Double
		Dim tDistInst, tDistRod As Double
		Dim ChgInst, PrintBackSight, PrintSideShot, DoCRec As Boolean
		Dim tVertError As Boolean
		Dim tSTZ As String = "", tTZ As String = ""
		Dim AnswerTZ As Boolean
		Dim tStadiaMult, tChainLen As Short
		Dim tPtNum As Short
		Dim tBSDt, tFSDt As Single
		Dim tBSHt, tBHt, tFSHt, tFHt As Double
		Dim tPrevHt, tThisHt As Single
		Dim PrevDist, ThisDist As Double
		Dim tPlCurrent, tPlEC09 As Single
		Dim tTempS As String = ""
		Dim HgzCode As String = ""
		Dim strFileType As String = ""
		Dim TotalLines() As String
		
		ReDim TotalLines(0)
		
		On Error GoTo HgzToLvlError
		
		ErrMsg = ""
		
		' -99 marks a height column that had no reading. S2 lines reset it the same way when their
		' column is blank.
		tThisHt = -99
		tPrevHt = -99
		' These are the multipliers passed to PrintSRec. They stay at 3 unless an S2 line meets HC
		' units, which sets both to 2 for the rest of the run.
		tStadiaMult = 3
		tChainLen = 3
		FTA(RawFile, TotalLines, strFileType, ErrMsg, False) ' Save code line by line.
		If ErrMsg <> "" Then Exit Sub
		FN = FreeFile()
		FileOpen((FN), LvlFile, OpenMode.Output)
		
		ErrFN = FreeFile()
		FileOpen((ErrFN), ErrFile, OpenMode.Output)
		
		For i = LBound(TotalLines) To UBound(TotalLines)
			tTempS = TotalLines(i)
			' FileInfoRec looks one line ahead. On the last line it keeps the value set on the
			' previous pass, which is that same last line.
			If i < UBound(TotalLines) Then FileInfoRec = TotalLines(i + 1)
			
			' A line marked "*10*" supplies the order from column 46 and the class from column 47.
			If Mid(tTempS, 7, 4) = "*10*" Then
				dlglvldefaults.txtOrder.Text = Mid(tTempS, 46, 1)
				dlglvldefaults.txtClass.Text = Mid(tTempS, 47, 1)
			End If
			
			HgzCode = Mid(tTempS, 7, 2)
			Select Case HgzCode
				Case "B4", "B5"
					If HgzCode = "B5" Then
						PrintSideShot = True
					Else
						PrintSideShot = False
					End If
					tObserver = Mid(tTempS, 9, 3)
					' A numeric observer field is used directly as the table index, so "  2" gives
					' Val 2 and selects PtObs(2) and PtInst(2).
					If IsNumeric(tObserver) Then
						tInst = PtInst(Val(tObserver))
						tObserver = PtObs(Val(tObserver))
					Else
						If Trim(tObserver) <> "" Then
							tPos1 = 1
							' Non-numeric initials are matched against entries 1 to 4. If none
							' matches, tInst keeps its earlier value.
							Do 
								If PtObs(tPos1) = tObserver Then
									tInst = PtInst(tPos1)
									Exit Do
								Else
									tPos1 = tPos1 + 1
								End If
							Loop Until tPos1 > 4
						Else
							PrintLine(ErrFN, "Observers initials not found.")
						End If
					End If
					dlglvldefaults.txtObserver.Text = tObserver
					CrewChar = Mid(tTempS, 12, 3)
					tPN = Val(Mid(tTempS, 15, 4))
					' Only the first description seen for a point number is kept.
					If Des(tPN) = "" Then
						Des(tPN) = Trim(Mid(tTempS, 19, 25))
					End If
					tLProbeHt = Val(Mid(tTempS, 44, 5))
					tLUnits = Val(Mid(tTempS, 49, 1))
					tLAngle = Val(Mid(tTempS, 50, 1))
					tLSN = Mid(tTempS, 51, 4)
					tDate = Mid(tTempS, 55, 6)
					tPMCode = Val(Mid(tTempS, 61, 1)) ' (1= normal, 2= severe)
					If DesFile <> "" Then
						ClearDescVariable()
						
						' ClearDescVariable runs first so that Desc holds only this point's
						' record.
						Call ReadRecord(DesFile, intError, tPN)
						' The time zone is looked up only when ReadRecord sets intError to
						' 0.
						If intError = 0 Then
							tDateVal = CnvDt2(tDate)
							GetTZ(Desc.Country, Desc.State, Desc.County, tDateVal, tSTZ, tTZ, AnswerTZ, ErrMsg)
							If Trim(tSTZ) <> "" Then dlglvldefaults.cboTimeZone.Text = tSTZ
						End If
					End If
					If ChgInst Then
						PrintIRec(FN, tInst, tVMtd)
						ChgInst = False
					End If
					If DoCRec Then
						PrintCRec(FN, tLSN, tDate, tC4Ht, tLProbeHt, tVMtd)
						DoCRec = False
					End If
					' Prevents a B4 from printing 2 times.
					If Mid(FileInfoRec, 7, 2) <> "B4" Then PrintBRec(FN, tObserver, CrewChar, tPN, tLProbeHt, tLUnits, tLAngle, tLSN, tDate, tPMCode, tInst, PrintBackSight)
					' The second half of the B line describes the forward point. These values are
					' held until the section's E record is printed.
					tPN = Val(Mid(tTempS, 62, 4))
					If Des(tPN) = "" Then
						Des(tPN) = Trim(Mid(tTempS, 66, 25))
					End If
					tFProbeHt = Val(Mid(tTempS, 91, 5))
					tLUnits = Val(Mid(tTempS, 96, 1))
					tLAngle = Val(Mid(tTempS, 97, 1))
					tLSN = Mid(tTempS, 98, 4)
					tCS = Val(Mid(tTempS, 102, 3))
					' The prism offset restarts at zero for each section, and each S2 line adds to
					' it.
					tPrismOffset = 0
					tPreCorrRRS = Val(Mid(tTempS, 110, 6))
					tTInst = Val(Mid(tTempS, 116, 10))
				Case "C4", "C5"
					dlglvldefaults.txtInstCode.Text = Mid(tTempS, 9, 3)
					dlglvldefaults.txtInstSerial.Text = Mid(tTempS, 12, 8)
					tLSN = Mid(tTempS, 20, 4)
					tDate = Mid(tTempS, 24, 6)
					' C4 and C5 lines keep the height at different columns.
					If Mid(tTempS, 7, 2) = "C4" Then
						tC4Ht = Val(Mid(tTempS, 192, 6))
					Else
						tC4Ht = Val(Mid(tTempS, 136, 6))
					End If
					DoCRec = True
				Case "E3"
					With dlglvldefaults
						.txtInstCode.Text = Mid(tTempS, 9, 3)
						.txtInstSerial.Text = Mid(tTempS, 12, 8)
						' When the rod code reads "396", the stadia factor is forced to 100 with
						' code F instead of being read from the line.
						If Mid(tTempS, 24, 3) = "396" Then
							.txtStadiaF.Text = "100"
							.cboStadiaCode.Text = "F"
						Else
							.txtStadiaF.Text = Mid(tTempS, 20, 3)
							.cboStadiaCode.Text = Mid(tTempS, 23, 1)
						End If
						.txtRod1Code.Text = Mid(tTempS, 24, 3)
						.txtRod1Serial.Text = Mid(tTempS, 27, 8)
						.txtRod1Const.Text = Mid(tTempS, 35, 6)
						.txtRod2Code.Text = Mid(tTempS, 41, 3)
						.txtRod2Serial.Text = Mid(tTempS, 44, 8)
						.txtRod2Const.Text = Mid(tTempS, 52, 6)
						.cboUnits.Text = Mid(tTempS, 58, 2) ' MUST BE UPPERCASE.
						If Trim(Mid(tTempS, 60, 4)) <> "" Then
							.txtUProbeHt.Text = Mid(tTempS, 60, 4)
						End If
						If Trim(Mid(tTempS, 64, 4)) <> "" Then
							.txtLProbeHt.Text = Mid(tTempS, 64, 4)
						End If
						If Trim(Mid(tTempS, 81, 1)) <> "" Then .cboTimeZone.Text = Mid(tTempS, 81, 1) ' HPGPS puts time zone here, not in the B4.
						'Help in case an upper prism set column applied to the RRs.
						If Val(Mid(tTempS, 35, 6)) > 0 Then .cboColApp.Text = "N"
						dlglvldefaults.SaveDefaults()
					End With
					
					' The rod constants are kept for the HC plate-level calculation on S2 lines.
					tDistInst = Val(Mid(tTempS, 35, 6))
					tDistRod = Val(Mid(tTempS, 52, 6))
					tVMtd = Mid(tTempS, 80, 1) ' Wanted Plate level method.
					PtObs(1) = Mid(tTempS, 92, 3)
					PtInst(1) = Mid(tTempS, 95, 4)
					PtObs(2) = Mid(tTempS, 103, 3)
					PtInst(2) = Mid(tTempS, 106, 4)
					PtObs(3) = Mid(tTempS, 114, 3)
					PtInst(3) = Mid(tTempS, 117, 4)
					PtObs(4) = Mid(tTempS, 125, 3)
					PtInst(4) = Mid(tTempS, 128, 4)
					ChgInst = True
				Case "S2"
					tPtNum = Val(Mid(tTempS, 9, 3))
					tBSDt = Val(Mid(tTempS, 13, 5))
					tBSHt = Val(Mid(tTempS, 19, 6))
					tBHt = Val(Mid(tTempS, 26, 7))
					tFSDt = Val(Mid(tTempS, 34, 5))
					tFSHt = Val(Mid(tTempS, 40, 6))
					tFHt = Val(Mid(tTempS, 47, 7))
					' A non-blank previous-height column turns on backsight printing and adds the
					' height into PrevDist for averaging.
					If Trim(Mid(tTempS, 54, 5)) = "" Then
						tPrevHt = -99
					Else
						PrintBackSight = True
						tPrevHt = Val(Mid(tTempS, 54, 5))
						PrevDist = PrevDist + tPrevHt
					End If
					If Trim(Mid(tTempS, 64, 5)) = "" Then
						tThisHt = -99
					Else
						PrintBackSight = True
						tThisHt = Val(Mid(tTempS, 64, 5))
						ThisDist = ThisDist + tThisHt
					End If
					' For CM, distance is (integer height minus stadia reading) times 4. For
					' example, 1234.5 and 1200 give (1234-1200)*4 = 136, and the height becomes
					' 12.345.
					If dlglvldefaults.cboUnits.Text = "CM" Then
						tBSDt = (Int(tBSHt) - tBSDt) * 4
						tFSDt = (Int(tFSHt) - tFSDt) * 4
						tBSHt = tBSHt / 100
						tFSHt = tFSHt / 100
					ElseIf dlglvldefaults.cboUnits.Text = "HC" Then 
						' For HC, the distance is the absolute difference and heights are halved
						' again. For example, 2469 and 2400 give 69, and the height becomes
						' 12.345.
						tBSDt = Math.Abs(Int(tBSHt) - tBSDt)
						tFSDt = Math.Abs(Int(tFSHt) - tFSDt)
						tBSHt = tBSHt / 200
						tFSHt = tFSHt / 200
						tBHt = tBHt / 200
						tFHt = tFHt / 200
						tStadiaMult = 2
						tChainLen = 2
						'Calculates tPlCurrent, tPlEC09
						'Instrument is over prism 2
						If (tPtNum + tPMCode) Mod 2 = 0 Then
							tPlCurrent = Math.Abs(tBSHt - tBHt + tDistInst / 200) * 1000 / Math.Sqrt(2)
							tPlEC09 = Math.Abs(tFSHt - tFHt + tDistRod / 200) * 1000 / Math.Sqrt(2)
						Else
							tPlCurrent = Math.Abs(tBSHt - tBHt + tDistRod / 200) * 1000 / Math.Sqrt(2)
							tPlEC09 = Math.Abs(tFSHt - tFHt + tDistInst / 200) * 1000 / Math.Sqrt(2)
						End If
					End If
					' txtStadiaF is a percentage, so a factor of 100 leaves the distances
					' unchanged.
					tBSDt = tBSDt * Val(dlglvldefaults.txtStadiaF.Text) / 100
					tFSDt = tFSDt * Val(dlglvldefaults.txtStadiaF.Text) / 100
					' The running backsight-minus-foresight distance is reported in the E record.
					tPrismOffset = tPrismOffset + tBSDt - tFSDt
					Call PrintSRec(FN, tPtNum, tBSHt, tStadiaMult, tPlCurrent, tBSDt, tFSHt, tChainLen, tPlEC09, tFSDt, tThisHt, tPrevHt, tBHt, tFHt, "", "")
					' For first order, a plate value over 0.15 sets tVertError. Nothing clears it
					' afterwards, so every later E record carries it.
					If gblVOrder = "1" Then
						If tPlCurrent > 0.15 Or tPlEC09 > 0.15 Then tVertError = True
					End If
					If PrintSideShot Then ' Starting new setup, add to cumulative variables to get average.
						tPreCorrRRS = tPreCorrRRS + tBSDt + tFSDt
						tTInst = tTInst + tBSHt - tFSHt
					End If
					' A section ends when the setup number reaches tCS or when the next line is
					' not S2. On the last line, only the tCS test can end it, because the
					' lookahead is that same line.
					If tPtNum = tCS Or Mid(FileInfoRec, 7, 2) <> "S2" Then ' Finished with topo.
						' An odd setup count flips tPMCode between 1 and 2, which reverses the
						' parity test for the next section.
						If (tPtNum Mod 2) = 1 Then
							If tPMCode = 1 Then
								tPMCode = 2
							Else
								tPMCode = 1
							End If
						End If
						If PrintSideShot Then tCS = tPtNum ' 2/4/97. Averaging will not work on intervisible stations (Labor Day, 1996) if we average from backsight to backsight.
						If PrintBackSight Then ' Avg rod reader before printing E rec if a backsight exists.
							' The rod-reading sums are turned into averages over tCS setups before
							' the E record is printed.
							ThisDist = ThisDist / tCS
							PrevDist = PrevDist / tCS
						End If
						PrintERec(FN, tPN, tFProbeHt, tLUnits, tLAngle, tLSN, tCS, tPrismOffset, tPreCorrRRS, tTInst, PrintBackSight, ThisDist, PrevDist, tPMCode, tVertError)
					End If
			End Select
		Next 
		FileClose(FN, ErrFN)
		' An error file that received no lines is deleted.
		If FileLen(ErrFile) = 0 Then
			Kill(ErrFile)
		End If
		Exit Sub
HgzToLvlError: 
		' FileClose with no arguments closes every open file, including both outputs.
		FileClose()
		ErrMsg = Err.Description
		SaveErrorInfo(Err.Description, ErrMsg, "modTranslate", "HgzToLvl")
	End Sub
End Module
