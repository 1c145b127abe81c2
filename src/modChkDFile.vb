Option Strict Off
Option Explicit On

Partial Module modChkDFile
	'*****************************************************************************
	' MODULE CHKDFILE - CHECKS THE DESCRIPTION FILE TO ENSURE THAT
	'                    IT IS WRITTEN CORRECTLY.
	'---------------------------------------------------------------------
	' GETPIDSFROMDFILE - PULLS PIDs OUT OF DESCRIPTION FILE
	' GETDRECORDS - PERFORMS FORMAT CHECK OF DESCRIPTION FILE (PHASE 1)
	' CHKPID - CHECKS VALIDITY OF PID
	' CHKPROJHDR - CHECKS FORMAT AND CONTENT OF PROJECT HEADER RECORD
	' CHKDESCHDR - CHECKS FORMAT AND CONTENT OF DESCRIPTION HEADER RECORD
	' CHKDESCTEXT - CHECKS FORMAT AND CONTENT OF DESCRIPTIVE TEXT RECORD
	' CHKMKPOS - CHECKS POSITION RECORD
	' CHKVMK - CHECKS VERTICAL MARK RECORD
	'****************************************************************************
	' GetPidsFromDFile takes arrPids as an argument (ByRef) so the
	' description file does not have to be read more than once.  It is
	' a separate function and is not called from GetDRecords.
	'*******************************************************************************
	' Begin declarations......................................................
	'------------------------------------------------------------------------
	' Dimension and initialize booleans
	Private ReadOnly blnSSNused(9999) As Boolean
	''' <summary>
	''' blnInHse selects the user type shown in the listing. It also decides whether the load status
	''' is printed and whether the load stamp is written.
	''' </summary>
	Public blnInHse As Boolean
	Private blnNoIntConn As Boolean

	' Dimension and initialize strings
	Private CCode As String = ""
	Private FSTCode As String = ""
	Private Scode As String = ""
	Private Desig() As String
	Public dtFirstObs As Date
	Private MaxLonRad As Double
	Private MaxLatRad As Double
	Private MinLatRad As Double
	Private MinLonRad As Double
	Private MaxLonDMS As String
	Private MaxLatDMS As String
	Private MinLatDMS As String
	Private MinLonDMS As String
	''' <summary>
	''' NumErrs and NumWarn are zeroed at the start of GetDRecords. NumErrs decides the load status
	''' and the stamp.
	''' </summary>
	Public NumErrs As Integer
	Public NumWarn As Integer
	Private Pids() As String
	''' <summary>
	''' SSN keeps the value from the last "@" header, including after GetDRecords returns.
	''' </summary>
	Public SSN As Short
	Private strLatLon() As String

	'#############################################################################
	Public Sub GetPidsFromDFile(ByRef strDFileName As String, ByRef arrPids() As String, ByRef ErrMsg As String)
		Dim i As Short
		Dim j As Short
		Dim TmpStr1 As String

		TmpStr1 = ""
		' The whole description file is read as one string, so it is read only once and the PIDs
		' can be taken without parsing each record type.
		FTS(strDFileName, TmpStr1, ErrMsg)
		If ErrMsg <> "" Then
			Exit Sub
		End If

		' Splitting on "@" puts each description header at the start of its own piece, with the
		' "@" removed. Any text before the first "@" also becomes a piece.
		Dim words() As String = Split(TmpStr1, "@", , CompareMethod.Binary)

		'Read through the description headers in the description file and
		'create the PID array (names array).
		For i = LBound(words) To UBound(words)
			ReDim Preserve arrPids(j)
			' With "@" removed, the 4-character SSN takes positions 1-4 and the PID takes 5-10.
			' For example, "0012AB1234..." gives "AB1234". This matches Mid(Desc, 6, 6) in
			' GetDRecords, where "@" is still at position 1.
			arrPids(j) = Mid(words(i), 5, 6)
			j = j + 1
		Next i

	End Sub

	'#############################################################################
	Public Sub GetDRecords(ByRef F1 As Short, ByRef F2 As Short, ByRef NumDesc As Short, ByRef DSCFile As String, ByRef arrIDBData() As String, ByVal blnSupThreeChk As Boolean)
		'   THIS SUBROUTINE CHECKS THE DESCRIPTION FILE TO ENSURE THAT IT
		'   IS WRITTEN CORRECTLY.  THIS SUBROUTINE IS CALLED BY FRMMAIN
		'   SUB CHKDESCFILE
		'****************************************************************
		' Begin declarations ....................................................
		Dim blnProjTitle As Boolean
		Dim blnProjCom As Boolean
		Dim blnVMkHit As Boolean
		Dim blnUnderGnd As Boolean
		Dim dtLastOcc As Date
		Dim lngSeqCount As Short
		Dim IDBIdx As Short
		Dim intAtCount As Short
		Dim intACount As Short
		Dim intBCount As Short
		Dim intDCount As Short
		Dim intGCount As Short
		Dim intHCount As Short
		Dim intJCount As Short
		Dim intKCount As Short
		Dim intLCount As Short
		Dim intMCount As Short
		Dim intTCount As Short
		Dim intVCount As Short
		Dim IDBFields() As String
		Dim blnPosRecHit(9999) As Boolean
		Dim blnFirstPass As Boolean
		Dim blnTextHit(9999) As Boolean
		Dim Desc As String
		Dim dtDesigDate As Date
		Dim dtUGDate As Date
		Dim iSSN As Short
		Dim NGSLon As String = ""
		Dim tmpStr2 As String = ""
		Dim Hdr As String = ""
		Dim strLoadCode As String = ""
		Dim TempStr As String = ""
		Dim ProjDesc(9999) As String
		Dim strPID As String = ""
		Dim NGSLat As String = ""
		Dim IDBFSTCode As String = ""
		Dim IDBLastOccDt As String = ""
		Dim tmpStr3 As String = ""
		Dim IDBAge As String

		'------------------------------------------------------------------------
		' Set up the progress bar
		'----------------------------------------------------------------
		blnNoIntConn = False
		With frmMain
			.PB.Value = 0
			.PB.Visible = True
			' NumDesc arrives as the expected number of descriptions and sizes the progress bar.
			' It is then zeroed and returned as the number of "@" headers actually found.
			.PB.Maximum = NumDesc
			.ToolStripStatusLabel1.Text = "Checking project information..."

		End With

		'Clear required arrays -------------------------------------------------
		Array.Clear(blnSSNused, 0, blnSSNused.Length)

		' Reset the latitude and longitude bounds
		MaxLatRad = 0
		MinLatRad = 0
		MaxLonRad = 0
		MinLonRad = 0

		'Initialize variables ---------------------------------------------------
		NumDesc = 0
		NumErrs = 0
		NumWarn = 0
		SSN = 0
		CCode = ""

		ReDim Desig(1)
		ReDim Pids(1)
		ReDim strLatLon(1)

		'----------------------------------------------------------------
		' Setup listing file output
		PrintLine(F2, "WINDESC CHECK (Version " & My.Application.Info.Version.Major.ToString("#0") & "." & My.Application.Info.Version.Minor.ToString("00") & "." & modWriteDesc.gblRevision & ")")
		PrintLine(F2, "LISTING FILE for: " & DSCFile)

		If blnInHse = True Then
			PrintLine(F2, "TYPE OF USER: IN-HOUSE NGS")
		Else
			PrintLine(F2, "TYPE OF USER: EXTERNAL")
		End If

		PrintLine(F2, "STARTED: " & TimeOfDay.ToString("HH:mm:ss") & " " & Today.ToString("ddd dd MMMM yyyy"))
		blnFirstPass = True

		'If there are no integrated or combined PID's in the IDB blnNointconn = True
		If UBound(arrIDBData) = 0 Then blnNoIntConn = True

		'------------------------------------------------------------------------
		' Loop through the records in the file
		Do While Not EOF(F1)

			'********************************************************************
			' Get the header
			GetFixedString(Hdr, 1, F1)

			Select Case Hdr
				Case "D"	 ' Handle the project header
					'******************************************************************
					' Get the rest of the project header
					GetFixedString(tmpStr2, 191, F1)
					Desc = "D" & tmpStr2
					Print(F2, "ACCESSION: " & Trim(Mid(Desc, 35, 3)) & Trim(Mid(Desc, 38, 8)))

					If Trim(Mid(Desc, 46, 4)) <> "" Then
						PrintLine(F2, "\" & (Trim(Mid(Desc, 46, 4))))
					Else
						PrintLine(F2, "")
					End If

					' Check it
					ChkProjHdr(Desc, F2, blnInHse)

					' Count the number of D-records for the summary
					intDCount = intDCount + 1
				Case "A"	'---------------------------------
					'******************************************************************
					' Handle the project title records
					If blnProjTitle = True Then
						PrintLine(F2, "--(ERROR) Duplicate project title record found.")
						PrntSSNErr(F2)
					End If

					' Get the rest of the string
					GetFixedString(tmpStr2, 280, F1)
					Desc = "A" & tmpStr2

					' Write it to the listing file
					PrintLine(F2, "PROJECT: " & Trim(Mid(Desc, 2, 70)))
					PrintLine(F2, New String("-", 80)) ' write real line

					'************************************************************************************************************
					'ChkProjTitle ==> A - PROJECT TITLE RECORD
					'************************************************************************************************************
					ChkProjTitle(Desc, F2)

					' Remember that we have already seen a project title record
					blnProjTitle = True
					' Count number of A-records for the summary
					intACount = intACount + 1
				Case "B"	 '---------------------------------
					'******************************************************************
					' Handle the project comment records
					If blnProjCom = True Then
						PrintLine(F2, "--(ERROR) Duplicate project comment record found.")
						PrntSSNErr(F2)
					End If

					' Get the rest of the string
					GetFixedString(tmpStr2, 770, F1)
					Desc = "B" & tmpStr2

					' Verify the comment record
					ChkProjCom(Desc, F2)

					blnProjCom = True
					' Count number of B-records for the summary
					intBCount = intBCount + 1
				Case "@"        '---------------------------------
					'******************************************************************
					' Handle the descriptive text header
					'******************************************************************
					' Check for comment and/or project title records
					If blnProjTitle <> True Then
						' No project title card
						PrintLine(F2, "--(WARNING) No project title record found.")
						PrntSSNWarn(F2)
						' The flag is set here so the warning is printed only once per file. The
						' same applies to the project comment flag below.
						blnProjTitle = True
					End If

					'------------------------------------------------------------------------
					' No project comment card
					If blnProjCom <> True Then
						PrintLine(F2, "--(WARNING) No project comment record found.")
						PrntSSNWarn(F2)
						blnProjCom = True
					End If

					' Check the previous mark for descriptive text
					If SSN > 0 And NumDesc > 0 Then
						Select Case CCode
							Case "O", "S", "X", "Y"	'FOUND - - - - -
								' FOUND AND OCCUPIED, FOUND AND SET
								' DESTROYED(OPERATIONALLY DESTROYED)
								' FOUND YES OR RECON
								If blnTextHit(SSN) <> True Then
									Print(F2, "--(ERROR) Descriptive text cannot be blank for")
									PrintLine(F2, " condition code [" & CCode & "].")
									PrntSSNErr(F2)
								End If
							Case "G", "N", "P"	'NOT FOUND - - -
								' NO(GENERAL CONDITION UNKNOWN)
								' NOT FOUND
								' PUBLISHED BUT NOT SEARCHED FOR
						End Select 'case ccode
					End If 'ssn > 0 & numdesc > 0

					' blnFirstPass is only passed to ChkReset. If it is still False when the next
					' header arrives, the reset mark was never given a parent.
					If blnFirstPass <> True Then
						Print(F2, "--(WARNING) No parent pid and designation found for reset mark.")
						PrntSSNWarn(F2)
						blnFirstPass = True
					End If

					NumDesc = NumDesc + 1

					GetFixedString(tmpStr2, 584, F1)
					Desc = "@" & tmpStr2

					' Check for underground mark
					tmpStr3 = Mid(tmpStr2, 198, 5)
					' Mid(tmpStr2, 198, 5) covers Desc positions 199-203, because Desc has the "@"
					' in front.
					If InStr(1, tmpStr3, "T", CompareMethod.Binary) > 0 Or InStr(1, tmpStr3, "W", CompareMethod.Binary) > 0 Then
						blnUnderGnd = True
					Else
						blnUnderGnd = False
					End If

					' Val returns 0 for a non-numeric SSN. The 4-digit field limits SSN to 0-9999,
					' which matches the bounds of the per-mark arrays.
					SSN = Val(Mid(Desc, 2, 4))

					strPID = Trim(Mid(Desc, 6, 6))

					CCode = Mid(Desc, 12, 1)

					ReDim IDBFields(0)
					dtLastOcc = Nothing
					' A lookup is made only when there is a PID, the IDB has data and position 579
					' is not "X".
					If strPID <> "" And blnNoIntConn = False And Mid(Desc, 579, 1) <> "X" Then
						' Each search starts from the first entry of the IDB array.
						IDBIdx = 0
						Do While IDBIdx <= UBound(arrIDBData)

							'the following blank rows should not exist in the
							'arrIDBData array, but just incase a blank row
							'exists, this will avoid an index out of range error
							If InStr(arrIDBData(IDBIdx), "|") > 0 Then
								IDBFields = Split(arrIDBData(IDBIdx), "|", , CompareMethod.Binary)

								'If the current record is a match to the current PID then evaluate it
								If IDBFields(4) = strPID Then
									'  Check if the mark is listed as destroyed in the IDB
									If IDBFields(13) = "X" Then
										'the mark is destroyed, compare the date in the
										'description file with the date in the IDB
										IDBAge = Mid(Desc, 566, 8)
										dtUGDate = CnvDt2(IDBAge)

										dtDesigDate = CnvDt2(IDBFields(11))

										' An error is printed unless the description date is
										' strictly earlier than the IDB date, so equal dates also
										' count as an error.
										If Not (dtUGDate < dtDesigDate) Then

											Print(F2, "--(ERROR) Mark already listed as destroyed (X) in the NGS IDB")
											PrintLine(F2, " condition code [" & CCode & "].")
											PrntSSNErr(F2)
										End If
									End If

									dtLastOcc = CnvDt2(Trim(IDBFields(10)))

									Exit Do
								End If
							End If
							IDBIdx = IDBIdx + 1

							'the following condition prevents an index out of range error
							'when empty elements exist in the arrIDBData array
							If IDBIdx > UBound(arrIDBData) Then
								Exit Do
							End If
						Loop
					Else
						'Initialize array with 36 elements
						ReDim IDBFields(35)
					End If

					ChkDescHdr(Desc, NGSLat, NGSLon, strLoadCode, blnUnderGnd, dtLastOcc, F2)

					'----------------------------------------------------------------
					IDBFSTCode = Mid(Desc, 206, 2)
					IDBLastOccDt = Mid(Desc, 211, 25)

					' The load code is kept per SSN for the summary. "X" means not loaded, and an
					' empty entry means no header used that SSN.
					ProjDesc(SSN) = strLoadCode
					blnVMkHit = False ' this is just initialized here
					intAtCount = intAtCount + 1

				Case "G"        '---------------------------------
					'******************************************************************
					' Handle the underground marker record
					' Read bytes up to the next record mark
					GetFixedString(tmpStr2, 16, F1)
					Desc = "G" & tmpStr2

					' Call the check routine
					ChkUdgMark(Desc, F2)

					intGCount = intGCount + 1
				Case "H"	   '---------------------------------
					'******************************************************************
					'  HANDLE THE RESET RECORD
					' Get the rest of the string
					GetFixedString(tmpStr2, 57, F1)
					Desc = "H" & tmpStr2

					'   Call the proper check routine to verify the reset record
					ChkReset(Desc, F2, blnFirstPass)

					intHCount = intHCount + 1
				Case "J"	   '---------------------------------
					'******************************************************************
					' Handle the box score record
					GetFixedString(tmpStr2, 83, F1)

					intJCount = intJCount + 1
				Case "K"

					'******************************************************************
					' Handle the recovery record
					GetVarString(tmpStr2, F1)
					intKCount = intKCount + 1
				Case "L"	 '---------------------------------
					'******************************************************************
					' Handle the position record
					blnPosRecHit(SSN) = True

					' Get the rest of the record
					GetFixedString(tmpStr2, 45, F1)
					Desc = "L" & tmpStr2

					' Check position record format
					ChkMkPos(Desc, IDBFSTCode, IDBLastOccDt, F2)

					' Count the L records for the summary
					intLCount = intLCount + 1
				Case "M"       '---------------------------------
					'******************************************************************
					' Handle the orthometric height record
					' Get the rest of the record
					GetFixedString(tmpStr2, 31, F1)

					intMCount = intMCount + 1
				Case "T"         '---------------------------------
					'******************************************************************
					'  Handle the descriptive text record
					' Remember that this mark has descriptive text
					blnTextHit(SSN) = True

					' Get rest of the text
					GetVarString(tmpStr2, F1)
					Desc = "T" & tmpStr2

					' Check the T record
					If Len(tmpStr2) > 0 Then
						'Strip the line feed off the end of the string
						tmpStr2 = Left(tmpStr2, Len(tmpStr2) - 1)

						ChkDescText(tmpStr2, NGSLat, NGSLon, F2, blnSupThreeChk)
					End If

					' The position (L) record must come before the text (T) record of the same
					' mark, or this error is printed.
					If blnPosRecHit(SSN) = False Then
						PrintLine(F2, "--(ERROR) No position record found.")
						PrntSSNErr(F2)
					End If

					intTCount = intTCount + 1
				Case "V"       '---------------------------------
					'******************************************************************
					' Handle the vertical mark record
					blnVMkHit = True
					' Get the rest of the string
					GetFixedString(tmpStr2, 7, F1)
					Desc = "V" & tmpStr2

					ChkVMk(Desc, blnUnderGnd, F2)

					intVCount = intVCount + 1
				Case vbCr, vbLf
					' Skip line breaks between records
			End Select

		Loop

		'------------------------------------------------------------------------
		' Check the last descriptive text header

		If blnFirstPass <> True Then
			Print(F2, "--(WARNING) No parent pid and designation found for reset mark.")
			PrntSSNWarn(F2)
			blnFirstPass = True
		End If

		If SSN > 0 Then
			If blnPosRecHit(SSN) = False Then
				PrintLine(F2, "--(ERROR) No position record found.")
				PrntSSNErr(F2)
			End If

			blnUnderGnd = False
			'------------------------------------------------------------------------
			' Check the descriptive text format
			Select Case CCode
				Case "O", "S", "X", "Y"
					If blnTextHit(SSN) Then
					Else
						Print(F2, "--(ERROR) Descriptive text cannot be blank for")
						PrintLine(F2, " condition code [" & CCode & "].")
						PrntSSNErr(F2)
					End If
			End Select

		End If

		'------------------------------------------------------------------------
		' Write the summary
		PrintLine(F2, New String("-", 80))
		PrintLine(F2, "END OF WINDESC CHECK LISTING   DESCRIPTIONS PROCESSED:" & CStr(NumDesc))

		' Calculate the rest of the summary information
		PrintLine(F2, "NUMBER OF HEADER (D) RECORDS FOUND:             " & intDCount.ToString, TAB(55), "ALLOWED: 1")
		PrintLine(F2, "NUMBER OF PROJ TITLE (A) RECORDS FOUND:         " & intACount.ToString, TAB(55), "ALLOWED: 1")
		PrintLine(F2, "NUMBER OF PROJ COMMENT (B) RECORDS FOUND:       " & intBCount.ToString, TAB(55), "ALLOWED: 0-1")
		PrintLine(F2, "NUMBER OF DESC HEADER (@) RECORDS FOUND:        " & intAtCount.ToString, TAB(55), "ALLOWED: 1-9999")
		PrintLine(F2, "NUMBER OF UNDERGROUND MK (G) RECORDS FOUND:     " & intGCount.ToString, TAB(55), "ALLOWED: 0-9999")
		PrintLine(F2, "NUMBER OF RESET (H) RECORDS FOUND:              " & intHCount.ToString, TAB(55), "ALLOWED: 0-9999")
		PrintLine(F2, "NUMBER OF BOX SCORE (J) RECORDS FOUND:          " & intJCount.ToString, TAB(55), "ALLOWED: 0")
		PrintLine(F2, "NUMBER OF RECOVERY HISTORY (K) RECORDS FOUND:   " & intKCount.ToString, TAB(55), "ALLOWED: 0")
		PrintLine(F2, "NUMBER OF POSITION (L) RECORDS FOUND:           " & intLCount.ToString, TAB(55), "ALLOWED: 1-9999")
		PrintLine(F2, "NUMBER OF ORTHOMETRIC HEIGHT (M) RECORDS FOUND: " & intMCount.ToString, TAB(55), "ALLOWED: 0-9999")
		PrintLine(F2, "NUMBER OF DESCRIPTIVE TEXT (T) RECORDS FOUND:   " & intTCount.ToString, TAB(55), "ALLOWED: 1-9999")
		PrintLine(F2, "NUMBER OF VERTICAL MARK (V) RECORDS FOUND:      " & intVCount.ToString, TAB(55), "ALLOWED: 0-9999")
		PrintLine(F2, "ERRORS:" & NumErrs.ToString)
		PrintLine(F2, "WARNINGS:" & NumWarn.ToString)
		PrintLine(F2, "THE FOLLOWING DESCRIPTIONS ARE MARKED FOR LOADING:")

		'------------------------------------------------------------------------
		' Print the descriptions which are approved for loading
		For iSSN = 1 To 9999
			' Marks are listed in SSN order, not in file order, with 16 four-digit SSNs per line.
			If ProjDesc(iSSN) <> "X" And ProjDesc(iSSN) <> "" Then
				' Write the SSN to the listing file
				Print(F2, iSSN.ToString("0000") & " ")

				' Increment the SSN count
				lngSeqCount = lngSeqCount + 1

				' If there are 16 SSN's on this line already, then write a new-line
				If lngSeqCount = 16 Then
					PrintLine(F2, "")

					' Reset the SSN count for this line
					lngSeqCount = 0
				End If
			End If
		Next iSSN

		PrintLine(F2, "")
		PrintLine(F2, "THE FOLLOWING DESCRIPTIONS WILL NOT BE LOADED:")
		lngSeqCount = 0

		' Print the descriptions which are not approved for loading
		For iSSN = 1 To 9999
			' lngSeqCount is reset after the first list, so the line breaks in this list
			' start from the beginning of a line.
			If ProjDesc(iSSN) = "X" Then
				Print(F2, iSSN.ToString("0000") & " ")
				lngSeqCount = lngSeqCount + 1

				If lngSeqCount = 16 Then
					PrintLine(F2, "")
					lngSeqCount = 0
				End If
			End If
		Next iSSN

		'------------------------------------------------------------------------
		' Write the load status for in-house users
		PrintLine(F2, "")
		If blnInHse = True Then
			' Only errors decide the status; warnings do not.
			If NumErrs = 0 Then
				PrintLine(F2, "LOAD STATUS: READY")
			Else
				PrintLine(F2, "LOAD STATUS: NOT READY")
			End If
		End If


		PrintLine(F2, "COMPLETED: " & Now.ToString("HH:mm:ss") & " " & Today.ToString("ddd dd MMMM yyyy"))

		' Save information about the Desc File
		If blnInHse And NumErrs = 0 Then
			TempStr = Today.ToString("yyyyMMdd")
			tmpStr2 = "CHKDLOAD01.00.00" & TempStr
			FilePut(F1, tmpStr2, 11)
		End If

	End Sub
End Module
