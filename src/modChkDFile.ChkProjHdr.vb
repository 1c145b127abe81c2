' Validates one fixed-width project header record, normally 192 characters, field by field and
' writes an "--(ERROR)" or "--(WARNING)" message to the output file numbered F2 for each failed
' check. Each failure adds one to the shared NumErrs or NumWarn counters. No failure stops the
' checks that follow. Along the way it stores the sub-type code and the latitude and longitude
' bounds in module-level variables (FSTCode, MaxLatDMS, MinLatRad and the rest) for other code to
' use. The blnInHse flag decides whether some blank fields are errors, warnings or allowed.
Partial Module modChkDFile
	
	''' <summary>
	''' DRec, F2 and blnInHse are passed ByRef but never assigned here, so the caller's values come
	''' back unchanged.
	''' </summary>
	Private Sub ChkProjHdr(ByRef DRec As String, ByRef F2 As Short, ByRef blnInHse As Boolean)
		'------------------------------------------------------
		'(5) Check the project header record
		'------------------------------------------------------
		
		Dim intPos As Short
		Dim blnError As Boolean
		' Starts blank so that the test after FindBadCharANSMPC sees only what that call puts into
		' it.
		Dim strBadChar As String
		
		'Initialize variables.
		strBadChar = ""
		
		'(5.1) Check the data record length
		If Len(DRec) <> 192 Then
			' A wrong length is counted but checking goes on. Later checks on a short record see
			' Mid return shortened or empty fields.
			Print(F2, "--(ERROR) Invalid project header record length [")
			' The "####" format prints no digits for zero, so an empty record is reported as "[],
			' 192 characters expected."
			PrintLine(F2, Len(DRec).ToString("####") & "], 192 characters expected.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		
		'(5.2) Check the file type code
		If Mid(DRec, 1, 1) <> "D" Then
			PrintLine(F2, "--(ERROR) File type code [" & Mid(DRec, 1, 1) & "] is invalid.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		
		'(5.3) Save the file sub-type code
		FSTCode = Mid(DRec, 2, 1)
		' FSTCode is saved before it is validated, so an invalid sub-type code still stays in the
		' module variable.
		Select Case FSTCode
			'EV03.02.00 - Revision.
			Case "N", "H", "R", "U", "V"
				'Do nothing.  The code is valid.
			Case Else
				Print(F2, "--(ERROR) File sub-type code [")
				PrintLine(F2, Mid(DRec, 2, 1) & "] is invalid.")
				PrintLine(F2)
				NumErrs = NumErrs + 1
		End Select
		
		'(5.4) Check the file format version number
		blnError = False
		' Records shorter than 10 characters are flagged without scanning, which keeps Asc from
		' receiving the empty string Mid would return.
		If Len(DRec) < 10 Then
			blnError = True
		Else
			' Positions 3 to 10 must read like "03.02.00": dots at 5 and 8, digits ('0' = &H30 to
			' '9' = &H39) everywhere else.
			For intPos = 3 To 10
				If intPos = 5 Or intPos = 8 Then
					If Mid(DRec, intPos, 1) <> "." Then blnError = True
				ElseIf Asc(Mid(DRec, intPos, 1)) < &H30S Or Asc(Mid(DRec, intPos, 1)) > &H39S Then
					blnError = True
				End If
			Next intPos
		End If
		If blnError Then
			PrintLine(F2, "--(ERROR) File format version number [" & Mid(DRec, 3, 8) & "]")
			PrintLine(F2, TAB(11), "must be in the format 99.99.99")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		
		'(5.5) Check the source program name
		Select Case Mid(DRec, 11, 8)
			' Mid returns all 8 characters including trailing blanks, so names match only when
			' space-padded to 8, e.g. "DESC    ".
			Case "DS2D    ", "EXTRACT "
				Print(F2, "--(ERROR) The last program used on the D-FILE was [")
				PrintLine(F2, Mid(DRec, 11, 8) & "].  This D-FILE cannot be loaded")
				PrintLine(F2, "into the NGS database until it is run through the ")
				PrintLine(F2, "DESC V02.00.00, the DISCREP, or the NEIGHBOR program(s).")
				PrintLine(F2)
				NumErrs = NumErrs + 1
			'EV03.02.00 - Revision.
			Case "UPD30   ", "PRTDESC ", "CHKDDESC", "CHKDLOAD",
				 "WCHKDESC", "NEIGHBOR", "DISCREP ", "NUMDESC ",
				 "DESC    ", "WPRTDESC", "WDS2D   ", "WDESC   ",
				 "WNUMDESC", "OLDH2NEW", "OLDU2NEW",
				 "OLDV2NEW", "MRGDESC ", "WMRGDESC", "LOADDESC",
				 "WINDESC "
				'Do nothing. The source program is valid
			Case Else
				PrintLine(F2, "--(ERROR) Source program name [" & Mid(DRec, 11, 8) & "] is invalid.")
				PrintLine(F2)
				NumErrs = NumErrs + 1
		End Select
		
		'(5.6) Check the source program version number
		blnError = False
		' Same "99.99.99" layout at positions 19 to 26, with dots at 21 and 24. The loop stops at
		' the end of the record, so only the characters present are checked.
		For intPos = 19 To 26
			If intPos > Len(DRec) Then Exit For
			If (intPos = 21) Or (intPos = 24) Then
				If Mid(DRec, intPos, 1) <> "." Then blnError = True
			Else
				If (Asc(Mid(DRec, intPos, 1)) < 48) Or (Asc(Mid(DRec, intPos, 1)) > 57) Then blnError = True
			End If
		Next intPos
		If blnError Then
			PrintLine(F2, "--(ERROR) Source program version number [" & Mid(DRec, 19, 8) & "]")
			PrintLine(F2, TAB(11), "must be in the format 99.99.99")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		
		'(5.7) Check the file creation date
		ChkFCDate(Mid(DRec, 27, 8), F2)
		
		'(5.8) Check the Accession Prefix (project type)
		Select Case Trim(Mid(DRec, 35, 3))
			' The prefix is trimmed before matching, so "P  " in the record matches "P".
			Case "ON", "P", "G", "A", "T", "W", "D", "TG", "GTZ"
				'Do nothing.  This Accession Prefix (project type) is valid.
			Case "GPS"
				'Warn the user if the accession prefix is 'GPS' and the accession number
				'is blank.
				If Trim(Mid(DRec, 38, 8)) = "" And blnInHse Then
					PrintLine(F2, "--(ERROR) Accession prefixes (project types) of 'GPS' must be ")
					PrintLine(F2, TAB(11), "followed by an accession (project) number 1-5 digits in length.")
					PrintLine(F2)
					NumErrs = NumErrs + 1
				End If
			Case "L"
				If Trim(Mid(DRec, 38, 8)) = "" Then
					PrintLine(F2, "--(ERROR) Accession number cannot be blank for accession prefix [L].")
					PrintLine(F2)
					NumErrs = NumErrs + 1
				End If
			Case ""
				PrintLine(F2, "--(ERROR) The accession prefix (project type) is blank.")
				PrintLine(F2)
				PrintLine(F2)
				NumErrs = NumErrs + 1
			Case Else
				Print(F2, "--(ERROR) The accession prefix (project type) [")
				PrintLine(F2, Mid(DRec, 35, 3) & "] is invalid.")
				PrintLine(F2)
				PrintLine(F2)
				NumErrs = NumErrs + 1
		End Select
		
		' The accession number is checked whatever the prefix is. A blank number under 'L' in an
		' in-house file therefore adds two errors.
		If Trim(Mid(DRec, 38, 8)) <> "" Then
			If Not IsNumeric(Trim(Mid(DRec, 38, 8))) Then
				PrintLine(F2, "--(ERROR) Invalid accession number [" & Mid(DRec, 38, 8) & "].")
				PrintLine(F2)
				NumErrs = NumErrs + 1
			End If
		Else
			If blnInHse Then
				PrintLine(F2, "--(ERROR) The accession number is blank.")
				PrintLine(F2)
				PrintLine(F2)
				NumErrs = NumErrs + 1
			End If
		End If
		
		'(5.9) Check the Part Code
		If Trim(Mid(DRec, 46, 4)) <> "" And Not IsAlphaNum(Trim(Mid(DRec, 46, 4))) Then
			Print(F2, "--(ERROR) Part code [" & Mid(DRec, 46, 4))
			PrintLine(F2, "] is not in the range AAAA to 9999.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		
		'(5.10) Check the Job Code
		If Trim(Mid(DRec, 50, 2)) <> "" Then
			' The first character must be an uppercase letter (ASCII 65 to 90). The second must
			' pass IsAlphaNum, so "B7" is accepted and "7B" is not.
			If (Asc(Mid(DRec, 50, 1)) < 65) Or (Asc(Mid(DRec, 50, 1)) > 90) Or (Not IsAlphaNum(Mid(DRec, 51, 1))) Then
				Print(F2, "--(ERROR) Job code [" & Mid(DRec, 50, 2))
				PrintLine(F2, "] is not in the range AA to Z9.")
				PrintLine(F2)
				NumErrs = NumErrs + 1
			End If
		Else
			' A blank job code is only a warning for in-house files and an error otherwise.
			If blnInHse Then
				PrintLine(F2, "--(WARNING) Job code blank.")
				PrintLine(F2)
				NumWarn = NumWarn + 1
			Else
				PrintLine(F2, "--(ERROR) Job code blank.")
				PrintLine(F2)
				NumErrs = NumErrs + 1
			End If
		End If
		
		'(5.11) Check the O&M flag
		If Trim(Mid(DRec, 52, 1)) <> "" Then
			' ASCII 65 to 77 allows only the letters A through M. A blank flag is accepted.
			If (Asc(Mid(DRec, 52, 1)) < 65) Or (Asc(Mid(DRec, 52, 1)) > 77) Then
				PrintLine(F2, "--(ERROR) Submitting/reporting organization category code")
				PrintLine(F2, TAB(11), "[" & Mid(DRec, 52, 1) & "] in the project header record is invalid.")
				PrintLine(F2)
				NumErrs = NumErrs + 1
			End If
		End If
		
		'(5.12) Check the organization code
		If Trim(Mid(DRec, 53, 6)) = "" Then
			PrintLine(F2, "--(ERROR) Submitting/reporting organization code cannot be blank.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		Else
			If Not ChkOrganCode(Mid(DRec, 53, 6)) Then
				PrintLine(F2, "--(ERROR) Submitting/reporting organization code [" & Mid(DRec, 53, 6) & "]")
				PrintLine(F2, TAB(11), "in the project header record is invalid.")
				PrintLine(F2)
				NumErrs = NumErrs + 1
			End If
		End If
		
		'(5.13) Check the organization full name/definition
		If Trim(Mid(DRec, 59, 80)) = "" Then
			' A blank full name is an error only when the organization code is NEWAGY.
			If Mid(DRec, 53, 6) = "NEWAGY" Then
				PrintLine(F2, "--(ERROR) Submitting/reporting organization full name/definition")
				PrintLine(F2, TAB(11), "in the project header record cannot be blank with")
				PrintLine(F2, TAB(11), "submitting/reporting organization code [NEWAGY].")
				PrintLine(F2)
				NumErrs = NumErrs + 1
			End If
		Else
			If Mid(DRec, 53, 6) = "NEWAGY" Then
				' This tests the untrimmed field, because the Trim above would hide a leading
				' blank.
				If Mid(DRec, 59, 1) = " " Then
					PrintLine(F2, "--(ERROR) The first character of agency full name/definition")
					PrintLine(F2, TAB(11), "cannot be a blank.")
					PrintLine(F2)
					NumErrs = NumErrs + 1
				Else
					' The untrimmed 80-character name is passed, so trailing padding is part of
					' what gets scanned.
					FindBadCharANSMPC(Mid(DRec, 59, 80), strBadChar)
					If strBadChar <> "" Then
						PrintLine(F2, "--(ERROR) Invalid character(s) [" & strBadChar & "]")
						PrintLine(F2, TAB(11), "found in agency full name/definition.")
						PrintLine(F2)
						NumErrs = NumErrs + 1
					End If
				End If
			Else
				' For any code other than NEWAGY, the trimmed name must be one that
				' DoesONameMatchOCode pairs with the 6-character code.
				If Not DoesONameMatchOCode(Trim(Mid(DRec, 59, 80)), Mid(DRec, 53, 6)) Then
					Print(F2, "--(ERROR) Submitting/reporting organization full name/definition")
					PrintLine(F2, "[" & Trim(Mid(DRec, 59, 80)) & "]")
					PrintLine(F2, TAB(11), "in the project header record is invalid for")
					PrintLine(F2, TAB(11), "submitting/reporting organization code [" & Trim(Mid(DRec, 53, 6)) & "].")
					PrintLine(F2)
					NumErrs = NumErrs + 1
				End If
			End If
		End If
		
		'(5.14) Check the data maximum latitude
		MaxLatDMS = Mid(DRec, 140, 12)
		MinLatDMS = Mid(DRec, 153, 12)
		MaxLatRad = DMSToRad(MaxLatDMS)
		MinLatRad = DMSToRad(MinLatDMS)
		If MaxLatRad <= MinLatRad Then
			PrintLine(F2, "--(ERROR) Maximum latitude [" & Mid(DRec, 139, 13) & "] must be greater")
			PrintLine(F2, TAB(11), "than the minimum latitude [" & Mid(DRec, 152, 13) & "].")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		If (Mid(DRec, 139, 1) <> "N") And (Mid(DRec, 139, 1) <> "S") Then
			PrintLine(F2, "--(ERROR) Maximum latitude hemisphere code [" & Mid(DRec, 139, 1) & "] is invalid.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		' 90 is the limit passed for latitude, and the longitude checks pass 360.
		If Not IsValidDMS(Trim(Mid(DRec, 140, 12)), 90) Then
			PrintLine(F2, "--(ERROR) Maximum latitude [" & Trim(Mid(DRec, 140, 12)) & "] is invalid.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		' Positions 146 to 151 are the last six characters of the 12-character field at 140. Only
		' degrees, minutes and seconds in positions 140 to 145 may be filled.
		If Mid(DRec, 146, 6) <> Space(6) Then
			PrintLine(F2, "--(ERROR) Maximum latitude decimal seconds [" & Mid(DRec, 146, 6) & "] must be blank.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		
		'(5.15) Check the data minimum latitude
		If (Mid(DRec, 152, 1) <> "N") And (Mid(DRec, 152, 1) <> "S") Then
			PrintLine(F2, "--(ERROR) Minimum latitude hemisphere code [" & Mid(DRec, 152, 1) & "] is invalid.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		If Not IsValidDMS(Trim(Mid(DRec, 153, 12)), 90) Then
			PrintLine(F2, "--(ERROR) Minimum latitude [" & Trim(Mid(DRec, 153, 12)) & "] is invalid.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		' Same rule for the minimum latitude field at 153: its last six characters, 159 to 164,
		' must be blank.
		If Mid(DRec, 159, 6) <> Space(6) Then
			PrintLine(F2, "--(ERROR) Minimum latitude decimal seconds [" & Mid(DRec, 159, 6) & "] must be blank.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		
		'(5.16) Check the data maximum longitude
		MaxLonDMS = Mid(DRec, 166, 13)
		' The longitude fields are 13 characters (166 to 178 and 180 to 192), one wider than
		' latitude to make room for three degree digits. The minimum longitude field ends exactly
		' at character 192.
		MinLonDMS = Mid(DRec, 180, 13)
		MaxLonRad = DMSToRad(MaxLonDMS)
		MinLonRad = DMSToRad(MinLonDMS)
		If MaxLonRad <= MinLonRad Then
			PrintLine(F2, "--(ERROR) Maximum longitude [" & Mid(DRec, 165, 14) & "] must be greater")
			PrintLine(F2, TAB(11), "than the minimum longitude [" & Mid(DRec, 179, 14) & "].")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		If (Mid(DRec, 165, 1) <> "E") And (Mid(DRec, 165, 1) <> "W") Then
			PrintLine(F2, "--(ERROR) Maximum longitude hemisphere code [" & Mid(DRec, 165, 1) & "] is invalid.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		If Not IsValidDMS(Trim(Mid(DRec, 166, 13)), 360) Then
			PrintLine(F2, "--(ERROR) Maximum longitude [" & Trim(Mid(DRec, 166, 13)) & "] is invalid.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		' Positions 173 to 178 are the last six of the 13-character field at 166, leaving seven
		' characters for degrees, minutes and seconds.
		If Mid(DRec, 173, 6) <> Space(6) Then
			PrintLine(F2, "--(ERROR) Maximum longitude decimal seconds [" & Mid(DRec, 173, 6) & "] must be blank.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		
		'(5.17) Check the data minimum longitude
		If (Mid(DRec, 179, 1) <> "E") And (Mid(DRec, 179, 1) <> "W") Then
			PrintLine(F2, "--(ERROR) Minimum longitude hemisphere code [" & Mid(DRec, 179, 1) & "] is invalid.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		If Not IsValidDMS(Trim(Mid(DRec, 180, 13)), 360) Then
			PrintLine(F2, "--(ERROR) Minimum longitude [" & Trim(Mid(DRec, 180, 13)) & "] is invalid.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		' Positions 187 to 192 are the final six characters of the record and must be blank.
		If Mid(DRec, 187, 6) <> Space(6) Then
			PrintLine(F2, "--(ERROR) Minimum longitude decimal seconds [" & Mid(DRec, 187, 6) & "] must be blank.")
			PrintLine(F2)
			NumErrs = NumErrs + 1
		End If
		
	End Sub
End Module
