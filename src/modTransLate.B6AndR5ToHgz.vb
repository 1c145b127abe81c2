' Both routines convert a text file read by FTA into a fixed-column output file written by ATF.
' They pad each non-empty line to 91 characters, choose a column map by the line's first three
' characters, and emit one output line per kept record. Each output line starts with a six-digit
' sequence number that steps by 10, then "*" and the tag. Some tags are dropped outright. B6ToHgz
' and R5toHgz share this flow but read different input columns, and an FTA error in ErrMsg ends
' either routine before anything is written.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modTransLate
	
	Public Sub B6ToHgz(ByRef inFile As String, ByRef OutFile As String, ByRef blnUnix As Boolean, ByRef ErrMsg As String)
		
		Dim strFileType As String
		Dim strF() As String
		Dim strHGZ() As String
		Dim intCnt As Integer
		Dim intCnt2 As Integer
		ReDim strF(0)
		ReDim strHGZ(0)
		
		ErrMsg = ""
		
		strFileType = ""
		FTA(inFile, strF, strFileType, ErrMsg, False)
		If ErrMsg <> "" Then Exit Sub
		
		' The output array always holds one unfilled element past the last written line, because
		' it is resized to intCnt2 and only slot intCnt2-1 is filled.
		For intCnt = LBound(strF) To UBound(strF)
			' Padding lets every Mid read up to column 91 return spaces instead of a short string,
			' so output fields keep their widths; a 60-character line gains 31 spaces.
			If Len(strF(intCnt)) > 0 And Len(strF(intCnt)) < 91 Then
				strF(intCnt) = strF(intCnt) & Space(91 - Len(strF(intCnt)))
			End If
			Select Case Left(strF(intCnt), 3)
				Case ""
				Case "10*"
					
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHGZ(intCnt2)
					' The sequence number is intCnt2*10, so the third kept record is numbered
					' "000030".
					strHGZ(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*" & Left(strF(intCnt), 3) & Trim(Mid(strF(intCnt), 4, 3)) & Mid(strF(intCnt), 8, 53) & Space(13) & Mid(strF(intCnt), 62, 3)
					
				Case "11*", "12*", "13*", "14*", "15*"
					
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHGZ(intCnt2)
					strHGZ(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*" & Left(strF(intCnt), 3) & Mid(strF(intCnt), 4, 70)
				Case "16*", "17*", "25*", "AD$"
				Case "30*"
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHGZ(intCnt2)
					' Columns 36-57 come from the line after the 30* record, while the 31* case
					' writes nothing.
					strHGZ(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*30*" & Mid(strF(intCnt), 10, 4) & Mid(strF(intCnt), 30, 25) & Mid(strF(intCnt + 1), 36, 2) & Fmt3(Mid(strF(intCnt + 1), 38, 8), 8) & Mid(strF(intCnt + 1), 46, 2) & Fmt3(Mid(strF(intCnt + 1), 48, 10), 10) & Mid(strF(intCnt), 4, 6) & Mid(strF(intCnt), 15, 6) & Mid(strF(intCnt), 22, 7)
				Case "31*"
					
				Case "40*"
					
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHGZ(intCnt2)
					strHGZ(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*40*" & Mid(strF(intCnt), 6, 70)
					' The prefix "000010*40*" is 10 characters long, so output position 71 holds
					' input column 66; a blank there becomes "0".
					If Mid(strHGZ(intCnt2 - 1), 71, 1) = " " Then
						Mid(strHGZ(intCnt2 - 1), 71, 1) = "0"
					End If
					
				Case "41*"
					
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHGZ(intCnt2)
					strHGZ(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*41*" & Mid(strF(intCnt), 6, 24) & Fmt3(Mid(strF(intCnt), 30, 5), 4) & Fmt3(Mid(strF(intCnt), 35, 5), 4) & Mid(strF(intCnt), 40, 5) & Mid(strF(intCnt), 46, 13) & Fmt(Mid(strF(intCnt), 59, 5), "0.000") & Mid(strF(intCnt), 64, 2) & Fmt3(Mid(strF(intCnt), 66, 10), 10) & Mid(strF(intCnt), 76, 3)
					' Output positions 26 and 30 hold input columns 21 and 25, and blanks there
					' are zero-filled.
					If Mid(strHGZ(intCnt2 - 1), 26, 1) = " " Then
						Mid(strHGZ(intCnt2 - 1), 26, 1) = "0"
					End If
					If Mid(strHGZ(intCnt2 - 1), 30, 1) = " " Then
						Mid(strHGZ(intCnt2 - 1), 30, 1) = "0"
					End If
					
				Case "42*"
					
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHGZ(intCnt2)
					strHGZ(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*42*" & Mid(strF(intCnt), 6, 23) & Space(25) & Mid(strF(intCnt), 57, 9) & Fmt3(Mid(strF(intCnt), 66, 10), 10) & Space(3)
					If Mid(strHGZ(intCnt2 - 1), 26, 1) = " " Then
						Mid(strHGZ(intCnt2 - 1), 26, 1) = "0"
					End If
					If Mid(strHGZ(intCnt2 - 1), 30, 1) = " " Then
						Mid(strHGZ(intCnt2 - 1), 30, 1) = "0"
					End If
				Case "43*"
					
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHGZ(intCnt2)
					' Input columns are reordered here rather than copied in sequence: 6-23,
					' 43-49, 42, 51-57, 39, three five-column fields from 24-38, 40, then 83-91.
					strHGZ(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*43*" & Mid(strF(intCnt), 6, 18) & Fmt3(Mid(strF(intCnt), 43, 7), 7) & Mid(strF(intCnt), 42, 1) & Mid(strF(intCnt), 51, 7) & Mid(strF(intCnt), 39, 1) & Fmt3(Mid(strF(intCnt), 24, 5), 5) & Fmt3(Mid(strF(intCnt), 29, 5), 5) & Fmt3(Mid(strF(intCnt), 34, 5), 5) & Mid(strF(intCnt), 40, 1) & Space(11) & Mid(strF(intCnt), 83, 9)
					' Output position 25 maps to input column 20.
					If Mid(strHGZ(intCnt2 - 1), 25, 1) = " " Then
						Mid(strHGZ(intCnt2 - 1), 25, 1) = "0"
					End If
				Case "44*", "65*"
					
				Case Else
					
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHGZ(intCnt2)
					' An unrecognised tag on the first line is treated as a header and gets
					' "VERTOBS " plus selected fields; on later lines it yields only the sequence
					' number and tag.
					If intCnt = LBound(strF) Then
						strHGZ(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*" & Left(strF(intCnt), 3) & "VERTOBS " & Mid(strF(intCnt), 12, 6) & Mid(strF(intCnt), 20, 42) & Mid(strF(intCnt), 79, 2) & Space(4) & Mid(strF(intCnt), 66, 8)
					Else
						strHGZ(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*" & Left(strF(intCnt), 3)
					End If
			End Select
		Next intCnt
		
		' blnUnix only chooses the line-ending style handed to ATF, and ATF's result comes back in
		' ErrMsg.
		If blnUnix = True Then
			ATF(OutFile, strHGZ, "UNIX", ErrMsg, 0)
		Else
			ATF(OutFile, strHGZ, "DOS", ErrMsg, 0)
		End If
	End Sub
	
	Public Sub R5toHgz(ByRef inFile As String, ByRef OutFile As String, ByRef blnUnix As Boolean, ByRef ErrMsg As String)
		
		Dim strFileType As String
		Dim strF() As String
		Dim strHgz() As String
		Dim intCnt As Short
		Dim intCnt2 As Short
		ReDim strF(0)
		ReDim strHgz(0)
		
		ErrMsg = ""
		
		strFileType = ""
		FTA(inFile, strF, strFileType, ErrMsg, False)
		If ErrMsg <> "" Then Exit Sub
		For intCnt = LBound(strF) To UBound(strF)
			If Trim(Len(strF(intCnt))) > 0 And Len(strF(intCnt)) < 91 Then
				strF(intCnt) = strF(intCnt) & Space(91 - Len(strF(intCnt)))
			End If
			' The tag is trimmed here, unlike in B6ToHgz, so "30 " and " 30" are both matched as
			' "30".
			Select Case Trim(Left(strF(intCnt), 3))
				Case ""
				Case "10*"
					
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHgz(intCnt2)
					' This copies columns 4-69 and 71-73 and puts a space in place of column 70.
					strHgz(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*" & Left(strF(intCnt), 3) & Mid(strF(intCnt), 4, 66) & " " & Mid(strF(intCnt), 71, 3)
					
				Case "11*", "12*", "13*", "14*", "15*"
					
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHgz(intCnt2)
					strHgz(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*" & Left(strF(intCnt), 3) & Mid(strF(intCnt), 4, 70)
				Case "16*", "17*", "25*", "AD$"
				Case "30*"
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHgz(intCnt2)
					' All 30* fields come from the same input line, so no following line is read.
					strHgz(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*30*" & Mid(strF(intCnt), 4, 4) & Mid(strF(intCnt), 14, 25) & Mid(strF(intCnt), 55, 22) & Mid(strF(intCnt), 8, 6) & Mid(strF(intCnt), 39, 6) & Mid(strF(intCnt), 46, 7)
				Case "40*"
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHgz(intCnt2)
					' Each mapping below adds up to 70 characters after the tag; here that is 64
					' copied columns plus 6 spaces.
					strHgz(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*40*" & Mid(strF(intCnt), 4, 64) & Space(6)
				Case "41*"
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHgz(intCnt2)
					' Input column 41 is skipped: 37 + 33 = 70.
					strHgz(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*41*" & Mid(strF(intCnt), 4, 37) & Mid(strF(intCnt), 42, 33)
				Case "42*"
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHgz(intCnt2)
					' 23 + 25 blanks + 19 + 3 blanks = 70.
					strHgz(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*42*" & Mid(strF(intCnt), 4, 23) & Space(25) & Mid(strF(intCnt), 53, 19) & Space(3)
				Case "43*"
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHgz(intCnt2)
					strHgz(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*43*" & Mid(strF(intCnt), 4, 50) & Space(20)
				Case "44*", "65*"
				Case Else
					intCnt2 = intCnt2 + 1
					ReDim Preserve strHgz(intCnt2)
					' The header test compares against index 0 rather than LBound.
					If intCnt = 0 Then
						strHgz(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*" & Left(strF(intCnt), 3) & "VERTOBS " & Mid(strF(intCnt), 12, 6) & Mid(strF(intCnt), 18, 42) & Mid(strF(intCnt), 79, 2) & Space(4) & Mid(strF(intCnt), 66, 8)
					Else
						' Later unrecognised tags are padded with 70 spaces, whereas B6ToHgz
						' writes only the tag.
						strHgz(intCnt2 - 1) = Format((intCnt2 * 10), "000000") & "*" & Left(strF(intCnt), 3) & Space(70)
					End If
			End Select
		Next intCnt
		
		
		If blnUnix = True Then
			ATF(OutFile, strHgz, "UNIX", ErrMsg, 0)
		Else
			ATF(OutFile, strHgz, "DOS", ErrMsg, 0)
		End If
	End Sub
	
End Module
