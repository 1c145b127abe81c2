Option Strict Off
Option Explicit On
Partial Module modWriteDesc
	
	'************************************************************************************************************
	' This function automatically substitutes and formats selected words.
	' If a suffix or prefix was attached to a word, the suffix (if any) is
	' then followed on to the word.
	'************************************************************************************************************
	Public Function AutoFormat(ByRef strAbbreviation As String, B4LastWord As String, ByRef LastWord As String) As String
		' These Static variables live for the whole program run. The table is read once, and
		' PrevWord carries the LastWord of the previous call into the next one. LastWord is ByRef,
		' so the caller's variable also receives the joined fraction, the split number or ")".
		Static AbbPhrase() As String
		Static NewAbb() As String
		Static blnLoaded As Boolean
		Static PrevWord As String = ""
		Dim intcounter As Short
		Dim intFileNum As Short
		Dim NewStateAbb As String
		Dim intCommaPos As Short
		Dim HasComma As Boolean
		Dim intSixteenths As Integer
		Dim intNumDec As Short
		Dim intDotPos As Short

		Dim strAbb As String
		Dim strJunk As String
		Dim strAbbLine As String
		Dim strLastWordB4Junk As String

		Const StrAbbFilename As String = "Abbreviations.txt"
		
		strAbbLine = ""
		NewStateAbb = ""
		strAbb = ""
		strJunk = ""
		strLastWordB4Junk = ""

		On Error GoTo ErrHandler
		'************************************************************************************************************
		'Open Abbreviation table file (file contains abbreviation list)
		If blnLoaded = False Then
			intFileNum = FreeFile
			FileOpen(intFileNum, SupportFilePath & StrAbbFilename, OpenMode.Input)
			Do Until EOF(intFileNum)
				strAbbLine = LineInput(intFileNum)
				' Lines starting with "*" are comments. Columns 1-19 hold the abbreviation and the
				' text from column 21 on is its replacement. Index 0 of both arrays is never used.
				If Left(strAbbLine, 1) <> "*" Then
					intcounter = intcounter + 1
					ReDim Preserve AbbPhrase(intcounter)
					ReDim Preserve NewAbb(intcounter)
					AbbPhrase(intcounter) = Trim(Left(strAbbLine, 19))
					NewAbb(intcounter) = Trim(Mid(strAbbLine, 21))
				End If
			Loop 
			FileClose(intFileNum)
			' This flag is set only after a full read. If opening the file fails, the next call
			' tries to load it again.
			blnLoaded = True
		End If

		'*************************************************************************************************************
		strAbb = strAbbreviation
		NewStateAbb = strAbbreviation

		' The comma position is taken before the commas are stripped below, so a comma can be put
		' back after the substituted word.
		intCommaPos = InStr(1, NewStateAbb, ",")
		'Check if the string is an initial like "J." or "J.B." and dot if at the end.
		If NewStateAbb <> "P.O." And Right(RTrim(NewStateAbb), 1) = "." Then
			intDotPos = InStrRev(NewStateAbb, ".") 'Save the location of the end dot so it can be added on again later.
			NewStateAbb = Replace(NewStateAbb, ".", "")
		End If
		'*************************************************************************************************************
		'Handle all punctuation and convert *lastword to an abbreviation ("NE","SE","SW","NW") if possible
		NewStateAbb = Replace(NewStateAbb, ",", "")
		' PrevWord comes from the previous call, so a split whole number joins its fraction here,
		' e.g. PrevWord "3" and LastWord "1/2" give "3-1/2" before FixFrac runs.
		If InStr(1, LastWord, "/") > 0 Then 'We have a fraction - in "LastWord" add the whole number in PrevWord if there is one.
			If Val(PrevWord) > 0 Then 'PrevWord is the word before the word "LastWord"
				LastWord = PrevWord & "-" & LastWord
			End If
			FixFrac(LastWord, 2)
		End If

		'****************************************************************************************************
		'*******************************  Int / Decimal Numbers *********************************************
		'****************************************************************************************************
		'Decide if it is Metres, Kilometres, Feet, CentiMetres or Inches
		Select Case Right(strAbb, 3)
			Case "0FT", "1FT", "2FT", "3FT", "4FT", "5FT", "6FT", "7FT", "8FT", "9FT" 'Feet
				LastWord = Left(strAbb, Len(strAbb) - 2)
				strLastWordB4Junk = LastWord & " "
				strAbb = "FT"
			Case "0KM", "1KM", "2KM", "3KM", "4KM", "5KM", "6KM", "7KM", "8KM", "9KM" 'Kilometres
				LastWord = Left(strAbb, Len(strAbb) - 2)
				strLastWordB4Junk = LastWord & " "
				strAbb = "KM"
			Case "0MI", "1MI", "2MI", "3MI", "4MI", "5MI", "6MI", "7MI", "8MI", "9MI" 'Miles
				LastWord = Left(strAbb, Len(strAbb) - 2)
				strLastWordB4Junk = LastWord & " "
				strAbb = "MI"
			Case "0CM", "1CM", "2CM", "3CM", "4CM", "5CM", "6CM", "7CM", "8CM", "9CM" 'CentiMetres
				LastWord = Left(strAbb, Len(strAbb) - 2)
				strLastWordB4Junk = LastWord & " "
				strAbb = "CM"
			Case "0IN", "1IN", "2IN", "3IN", "4IN", "5IN", "6IN", "7IN", "8IN", "9IN" 'Inches
				LastWord = Left(strAbb, Len(strAbb) - 2)
				strLastWordB4Junk = LastWord & " "
				strAbb = "IN"
		End Select

		' This runs after the three-letter check, so "5KM" is already "KM" and is not caught
		' again. "12M" gives LastWord "12" and strAbb "M".
		Select Case Right(strAbb, 2)
			Case "0M", "1M", "2M", "3M", "4M", "5M", "6M", "7M", "8M", "9M" 'METERS
				LastWord = Left(strAbb, Len(strAbb) - 1)
				strLastWordB4Junk = LastWord & " "
				strAbb = "M"
		End Select

		intNumDec = NumDec(LastWord, True)

		'****************************************************************************************************
		'*******************************  DELETE junk at end of last word ************************************
		'****************************************************************************************************
		If InStr(2, strAbb, "-") > 0 Then 'Delete the extension e.g.  12345-6789 to 12345 etc.
			strJunk = Left(strAbb, InStr(2, strAbb, "-") - 1)
		End If

		If InStr(2, strJunk, "/") > 0 Then 'We have a fraction in the junk
			FixFrac(strJunk, 2) 'Fix it
		End If

		' Val treats D and E as exponent markers, so junk holding either letter is cleared rather
		' than read as a number.
		If InStr(1, strJunk, "D") > 0 Then 'An error 
			strJunk = ""
		End If
		If InStr(1, strJunk, "E") > 0 Then 'An error 
			strJunk = ""
		End If
		'****************************************************************************************************
		'******** Attach the metric equivalent to a distance.  20 MILES becomes 20 MILES (35km)   ***********
		'****************************************************************************************************
		If InStr(1, LastWord, "D") = 0 And InStr(1, LastWord, "E") = 0 Then 'Not a text number
			If Val(LastWord) > 0 Then 'It is a number
				' The trailing comma is noted here so it can be put back after a conversion
				' rewrites strAbb.
				If Right(strAbb, 1) = "," Then HasComma = True Else HasComma = False

				Select Case strAbb
					Case "MI", "MILE", "MILES", "MI,", "MILE,", "MILES,"
						' Two decimals are shown only when the entered number had two. For 20 MI:
						' 20 * 1.609 = 32.18, which gives "MI (32.2 KM)".
						If NumDec(LastWord, True) = 2 Then 'check for user entered decimals
							strAbb = "MI (" & (Val(LastWord) * 1.609).ToString("####0.00") & " KM)"
						Else
							strAbb = "MI (" & (Val(LastWord) * 1.609).ToString("####0.0") & " KM)"
						End If
					' The sentence-ending period is kept after the parenthesis.
					Case "MILES."
						'put a decimal in the metric generated
						If NumDec(LastWord, True) = 2 Then 'check for user entered decimals
                            strAbb = "MI (" & (Val(LastWord) * 1.609).ToString("####0.00") & " KM)."
                        Else
                            strAbb = "MI (" & (Val(LastWord) * 1.609).ToString("####0.0") & " KM)."
                        End If
                    ' For 10 KM: 10 / 1.609 = 6.2, which gives "KM (6.2 MI)".
                    Case "KM", "KILOMETER", "KILOMETERS", "KILOMETER,", "KILOMETERS,", "KM,"
                        If NumDec(LastWord, True) = 2 Then 'check for user entered decimals
                            strAbb = "KM (" & (Val(LastWord) / 1.609).ToString("####0.00") & " MI)"
                        Else
                            strAbb = "KM (" & (Val(LastWord) / 1.609).ToString("####0.0") & " MI)"
                        End If
                    ' For 100 YDS: 100 / 1.0936 = 91.4, which gives "YDS (91.4 M)".
                    Case "YDS", "YARDS", "YDS,", "YARDS,"
						strAbb = "YDS (" & (Val(LastWord) / 1.09361111111111).ToString("###0.0") & " M)"
                    Case "FT", "FEET", "FT,", "FEET,", "FOOT", "FOOT,", "FT."
                        ' Under one foot the size is shown in whole centimetres: 0.5 FT gives 15
                        ' CM. From one foot up it is shown in metres: 10 FT gives 3.0 M.
                        If Val(LastWord) < 1 Then
                            strAbb = "FT (" & (Val(LastWord) / 0.0328083333333333).ToString("###0") & " CM)"    'whole centimeters
                        Else
                            strAbb = "FT (" & (Val(LastWord) / 3.28083333333333).ToString("###0.0") & " M)"
                        End If
                    ' The unit is converted only after one of these words, so the word IN used as
                    ' a preposition stays unchanged. Under 2 it gives millimetres: 1 IN gives 25
                    ' MM, while 2 IN gives 5 CM.
                    Case "IN.", "IN", "IN,", "INCH,", "INCH" 'Inches: only convert when the word before inches is a, an, the etc.
                        If Trim(B4LastWord) = "A" Or Trim(B4LastWord) = "AN" Or Trim(B4LastWord) = "THE" _
                        Or Trim(B4LastWord) = "IS" Or Trim(B4LastWord) = "DOUBLE" Or Trim(B4LastWord) = "TRIPLE" Or Trim(B4LastWord) = "ABOUT" Then
                            If Val(LastWord) < 2 Then
                                strAbb = "INCH (" & (Val(LastWord) * 25.4).ToString("#0") & " MM)"
                            Else
                                strAbb = "INCH (" & (Val(LastWord) * 2.54).ToString("#0") & " CM)"
                            End If
                        End If
                    Case "INCHES", "INCHES,"
                        strAbb = "INCHES (" & (Val(LastWord) * 2.54).ToString("#0") & " CM)"
                    Case Is = "INCHES." 'add .
                        strAbb = "INCHES (" & (Val(LastWord) * 2.54).ToString("#0") & " CM)."
                    Case "M.", "MT", "METER", "METERS", "M,", "MT,", "METER,", "METERS,"
                        strAbb = "M (" & (Val(LastWord) * 3.28083333333333).ToString("###0.0") & " FT)"
                        ' The table lookup below now searches for "M" instead of the spelled-out
                        ' word.
                        NewStateAbb = "M"
                    Case "M"
                        If Mid(LastWord, 4, 1) <> "-" Then strAbb = "M (" & (Val(LastWord) * 3.28083333333333).ToString("###0.0") & " FT)"
                    Case "CM", "CM,", "CENTIMETERS" 'whole centimeters
                        If Val(LastWord) < 3.9 Or PrevWord = "A" Or PrevWord = "AN" Or PrevWord = "THE" Then
                            strAbb = "CM (" & (Val(LastWord) / 2.54).ToString("#0") & " INCH)"
                        Else
                            strAbb = "CM (" & (Val(LastWord) / 2.54).ToString("#0") & " INCHES)"
                        End If
                    Case "MM", "MM," 'add the inch conversion to MM.
                        If Val(LastWord) > 50 Then
                            strAbb = strAbb & " (" & (Val(LastWord) / 25.4).ToString("#0") & " INCH)"
                        Else
                            'Add the fraction of an inch so speech verification will work better (easier to read)
                            intSixteenths = CInt(Val(LastWord) / 1.5875)
                            Select Case intSixteenths
                                Case 1, 3, 5, 7, 9, 11, 13, 15
                                    strAbb = strAbb & " (" & intSixteenths.ToString() & "/16 INCH)"
                                Case 2, 6, 10, 14
                                    intSixteenths = CInt(intSixteenths / 2)
                                    strAbb = strAbb & " (" & intSixteenths.ToString() & "/8 INCH)"
                                Case 4, 12
                                    intSixteenths = CInt(intSixteenths / 4)
                                    strAbb = strAbb & " (" & intSixteenths.ToString() & "/4 INCH)"
                                Case 8
                                    strAbb = strAbb & " (1/2 INCH)"
                                Case 17, 19, 21, 23, 25, 27, 29, 31
                                    intSixteenths = intSixteenths - 16
                                    strAbb = strAbb & " (1-" & intSixteenths.ToString() & "/16 INCH)"
                                Case 18, 22, 26, 30
                                    intSixteenths = intSixteenths - 16
                                    intSixteenths = CInt(intSixteenths / 2)
                                    strAbb = strAbb & " (1-" & intSixteenths.ToString() & "/8 INCH)"
                                Case 20, 28
                                    intSixteenths = intSixteenths - 16
                                    intSixteenths = CInt(intSixteenths / 4)
                                    strAbb = strAbb & " (1-" & intSixteenths.ToString() & "/4 INCH)"
                                Case 24
                                    strAbb = strAbb & " (1-1/2 INCH)"
                            End Select
                        End If
                    Case Else
                End Select

                If HasComma And Right(strAbb, 1) <> "," Then strAbb = strAbb & ","
            Else
                ' This branch handles a number joined to a unit by a hyphen, with the number held
                ' in strJunk. For "2-IN": 2 * 2.54 = 5.08, which appends " (5 CM)". For "0.5-IN":
                ' 12.7, which gives " (13 MM)".
                If Val(strJunk) > 0 Then 'Add the equivalent inches or mms onto the lastword
                    If InStr(1, strAbb, "-IN") > 0 Or InStr(1, strAbb, "-INCH") > 0 Then
                        If Val(strJunk) < 1 Then 'whole millimeters instead of .5mm
                            strAbb = strAbb & " (" & (Val(strJunk) * 25.4).ToString("#0") & " MM)"
                        Else
                            strAbb = strAbb & " (" & (Val(strJunk) * 2.54).ToString("#0") & " CM)"
                        End If
                    ElseIf InStr(1, strAbb, "-MM") > 0 Then 'For the last word add the equivalent inches
                        strAbb = strAbb & " (" & (Val(strJunk) / 25.4).ToString("#0") & " INCH"
                        If Val(strJunk) < 39 Or PrevWord = "A" Or PrevWord = "AN" Or PrevWord = "THE" Then
                            strAbb = strAbb & ")"
                        Else
                            strAbb = strAbb & "ES)"
                        End If
                    ElseIf InStr(1, strAbb, "-CM,") > 0 Then 'For the last word add the equivalent inches
                        strAbb = Replace(strAbb, "-CM,", "-CM") & " (" & (Val(strJunk) / 2.54).ToString("#0") & " INCH"
                        If Val(strJunk) < 3.9 Then
                            strAbb = strAbb & "),"
                        Else
                            strAbb = strAbb & "ES),"
                        End If
                    Else
                        If Val(LastWord) > 0 And strAbb = "CM" Then 'add the inches to CM
                            strAbb = strAbb & " (" & (Val(LastWord) / 2.54).ToString("#0") & " INCH"
                            If Val(LastWord) < 3.9 Or PrevWord = "A" Or PrevWord = "AN" Or PrevWord = "THE" Then
                                strAbb = strAbb & ")"
                            Else
                                strAbb = strAbb & "ES)"
                            End If
                        End If
                    End If
                End If
            End If
        End If

		'******************************************************************************************
		'******************************  NUMBERS END HERE  ****************************************
		'******************************************************************************************

		If LastWord <> "NO." And LastWord <> "STAMPED" And LastWord <> "NUMBER" Then 'This lastword is not a pound number
			' The lookup runs after the unit conversion and replaces strAbb whenever NewStateAbb
			' is in the table, so a converted text only survives when the bare token has no table
			' entry. If every line of the file starts with "*", AbbPhrase is never dimensioned,
			' UBound raises an error and the handler below runs.
			For intcounter = 1 To UBound(AbbPhrase)
				If AbbPhrase(intcounter) = NewStateAbb Then 'If we have found our abbreviation then replace that abbrev with the new abbreviated version
					If NewStateAbb = "MT" And Desc.State = "MT" Then strAbb = "MT" Else strAbb = NewAbb(intcounter) 'substitute the abbreviation with another string

					'*******************************************************************************
					' If there was a comma at the end of the abbreviated word, then put
					' a comma at the end of the translated word too.
					'*******************************************************************************
					If intCommaPos > 0 Then strAbb = strAbb & ","
					' The trailing dot is dropped for these expansions, so "N." gives "NORTH" and
					' not "NORTH.".
					If intDotPos > 0 Then
						If strAbb = "NORTH" OrElse strAbb = "SOUTH" OrElse strAbb = "EAST" OrElse strAbb = "WEST" OrElse strAbb = "INCORPORATED" OrElse strAbb = "AZIMUTH" Then
							intDotPos = 0
						Else
							strAbb = strAbb & "."
						End If
					End If
					Exit For
				End If
			Next intcounter
		End If
		' Any word ending in a closing parenthesis is cut to ")" so it matches the ")" case in the
		' direction check below.
		If Right(LastWord, 1) = ")" Then
			LastWord = ")"
		End If
		If Right(LastWord, 2) = ") " Then
			LastWord = ")"
		End If
		'***************************************************************************************
		'  JUNK has been removed now add back any modidied version of the meters string strAbb
		'***************************************************************************************
		Select Case strAbbreviation 'Allow E and W for peninsula watersheds
			' Compass letters are expanded only after a travel word, an article, a unit, ")" or a
			' word ending in ING. Otherwise the token is returned as typed, so a lone E or W used
			' as a name is left alone, e.g. "HEAD NE" is expanded and "LOT NE" is not.
			Case "N", "S", "E", "W", "NE", "NW", "SE", "SW", "N.", "S.", "E.", "W.", "NE.", "NW.", "SE.", "SW.", "N,", "S,", "E,", "W,", "N.E.", "N.W.", "S.E.", "S.W."
                'NorthEast following "Then eg "Then go North-East
                Select Case Trim(LastWord)
                    Case "GO", "PROCEED", "TRAVEL", "HEAD", "THE", ")", "IS", "JUST", "FT", "M", "THEN", "THENCE", "WALK", "HIKE", "OR"
                        AutoFormat = strLastWordB4Junk & strAbb
                    Case Else
                        If Right(LastWord, 3) = "ING" Then
                            AutoFormat = strLastWordB4Junk & strAbb
                        Else
                            AutoFormat = strLastWordB4Junk & strAbbreviation
                        End If
                End Select
            Case Else
                AutoFormat = strLastWordB4Junk & strAbb
        End Select
		'***************************************************************************************
		PrevWord = LastWord 'keep the word before LastWord so it can be used as a flag for numbers less than 4 ("AN airport")
		Exit Function

		'********************************************************
		'***** Error handler - handle "File not found" error
		' If the file goes missing just tell the user that it went MIA
ErrHandler: 
		' Any runtime error in this function ends up here, not only a missing file. The message is
		' shown, PrevWord is not updated and no result is assigned.
		MsgBox(Err.Description)
	End Function
	
End Module
