' Validates project title and project comment records, writing error and warning lines to the open
' file number F2 and incrementing the shared NumErrs and NumWarn counters. Each check tests the
' record length, then inspects the text from the second character onward, passing it to
' FindBadCharTitle to collect invalid characters and the phone and carriage-return flags.
Option Strict Off
Option Explicit On
Partial Module modChkDFile
	
	Private Sub ChkProjTitle(ByRef DRec As String, ByRef F2 As Short)
		
		Dim IllegalPhone, TooManyCRs, IllegalSSN As Boolean
		Dim ChrName As String
		
		ChrName = ""
		
		' A length mismatch is reported but checking continues, so a 280-character record logs
		' [280] and still has its text examined.
		If Len(DRec) <> 281 Then
			Print(F2, "--(ERROR) Invalid project title record length [")
			PrintLine(F2, (Len(DRec).ToString("####") & "], 281 characters expected."))
			PrintLine(F2, "")
			NumErrs = NumErrs + 1
		End If
		
		' project title
		If Trim(Mid(DRec, 2)) <> "" Then
			If Mid(DRec, 2, 1) = " " Then
				PrintLine(F2, "--(ERROR) The first character in the project title cannot be a blank.")
				PrintLine(F2, "")
				NumErrs = NumErrs + 1
			End If
			
			' Text is scanned only when the record is shorter than 300 characters; otherwise
			' ChrName stays empty and every flag stays False, so no character or phone messages
			' appear.
			If Len(DRec) < 300 Then
				
				FindBadCharTitle(Mid(DRec, 2), ChrName, IllegalPhone, TooManyCRs, IllegalSSN)
				
			End If
			
			If ChrName <> "" Then
				PrintLine(F2, "--(ERROR) Invalid character(s) [" & ChrName & "] in project title.")
				PrintLine(F2, "")
				NumErrs = NumErrs + 1
			End If
			
			If IllegalPhone Then
				PrintLine(F2, "--(WARNING) possible phone number in project title.")
				PrintLine(F2, TAB(11), "Please remove any private/personal phone numbers.")
				PrintLine(F2, "")
				NumWarn = NumWarn + 1
			End If
			
		Else
			PrintLine(F2, "--(WARNING) Project title blank.")
			PrintLine(F2, "")
			NumWarn = NumWarn + 1
		End If 
		
		' This sits outside the blank test, but TooManyCRs is set only by FindBadCharTitle, so a
		' blank title leaves it False.
		If TooManyCRs Then
			PrintLine(F2, "--(WARNING) Extra carriage return(s) found in project title.")
			PrntSSNWarn(F2)
		End If 
		
	End Sub
	
	Private Sub ChkProjCom(ByRef DRec As String, ByRef F2 As Short)
		
		Dim IllegalPhone, TooManyCRs, IllegalSSN As Boolean
		Dim ChrName As String
		
		ChrName = ""
		
		' Same flow as ChkProjTitle, with 771 as the expected length.
		If Len(DRec) <> 771 Then
			Print(F2, "--(ERROR) Invalid project comment record length [")
			PrintLine(F2, (Len(DRec).ToString("####") & "], 771 characters expected."))
			PrintLine(F2, "")
			NumErrs = NumErrs + 1
		End If
		'project comment
		
		If Trim(Mid(DRec, 2)) <> "" Then
			If Mid(DRec, 2, 1) = " " Then
				PrintLine(F2, "--(ERROR) The first character in the project comment cannot be a blank.")
				PrintLine(F2, "")
				NumErrs = NumErrs + 1
			End If
			
			' The scan limit here is 800 characters rather than 300.
			If Len(DRec) < 800 Then
				
				FindBadCharTitle(Mid(DRec, 2), ChrName, IllegalPhone, TooManyCRs, IllegalSSN)
				
			End If
			
			If ChrName <> "" Then
				PrintLine(F2, "--(ERROR) Invalid character(s) [" & ChrName & "] in project comment.")
				PrintLine(F2, "")
				NumErrs = NumErrs + 1
			End If
			
			If IllegalPhone Then
				PrintLine(F2, "--(WARNING) possible phone number in project comment.")
				PrintLine(F2, TAB(11), "Please remove any private/personal phone numbers.")
				PrintLine(F2, "")
				NumWarn = NumWarn + 1
			End If
			
			' Unlike the title check, this test sits inside the non-blank branch.
			If TooManyCRs Then
				PrintLine(F2, "--(WARNING) Extra carriage return(s) found in project comment.")
				PrntSSNWarn(F2)
			End If 
			
		End If 
		
	End Sub
End Module
