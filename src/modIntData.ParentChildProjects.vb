' Looks up survey marks by PID or coordinates through remote services (GetIDBData,
' GetNeighborJSON, GetIntData at BaseUrl) and parses the returned pipe-delimited records or HTML
' table rows. The parent and child routines first fetch a mark's own record, then fetch the
' neighbors around its coordinates and match them by designation text. The project and level-line
' routines fetch a mark_sources or bmties page, keep rows of certain observation types and join
' one cell from each row into a comma-separated list. Failures travel back through the ByRef
' ErrMsg, and each step checks that it is empty before going on.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.ControlChars
Imports System
Imports System.Math
Imports Newtonsoft.Json
Imports System.Management

Partial Module modIntData
	
	''' <summary>
	''' Searches the neighbors in four passes, in priority order: designation plus " 3", then plus "
	''' 2", then plus " RESET", then the bare designation. The first hit wins, and any line whose
	''' first 6 characters equal the child PID is skipped. For example, child "SMITH RM 2" is
	''' reduced to "SMITH", so a neighbor "SMITH 3" is chosen even if "SMITH 2" comes earlier in the
	''' list.
	''' </summary>
	Public Sub GetParent(ByRef strChildPid As String, ByRef strParentPid As String, ByRef strParentDesig As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
		
		Dim strChildDesig As String
		Dim sPrimaryParentDisc() As String
		Dim sNeighbors() As String
		Dim strLat As String
		Dim strLon As String
		Dim i As Short
		Dim j As Short
		Dim k As Short
		
		strChildDesig = ""
		strLat = ""
		strLon = ""
		ReDim sPrimaryParentDisc(0)
		ReDim sNeighbors(0)
		
		ErrMsg = ""
		Call GetIDBData(strChildPid, sPrimaryParentDisc, intTimeOut, ErrMsg)
		strChildDesig = Trim(sPrimaryParentDisc(2))
		strLat = Mid(sPrimaryParentDisc(31), 2)
		strLon = Mid(sPrimaryParentDisc(32), 2)
		' The search starts at position 2, so a designation that begins with one of these suffixes
		' is not cut to nothing. Only the first suffix found, checked in the order RM, AZ, RESET,
		' is stripped.
		If InStr(2, strChildDesig, " RM", CompareMethod.Binary) > 0 Then
			strChildDesig = Left(strChildDesig, InStr(2, strChildDesig, " RM", CompareMethod.Binary) - 1)
		ElseIf InStr(2, strChildDesig, " AZ", CompareMethod.Binary) > 0 Then 
			strChildDesig = Left(strChildDesig, InStr(2, strChildDesig, " AZ", CompareMethod.Binary) - 1)
		ElseIf InStr(2, strChildDesig, " RESET", CompareMethod.Binary) > 0 Then 
			strChildDesig = Left(strChildDesig, InStr(2, strChildDesig, " RESET", CompareMethod.Binary) - 1)
		End If
		Call GetNeighborJSON(strLat, strLon, sNeighbors, intTimeOut, ErrMsg)
		
		'Try to find the PRIMARY UNIQUE parent...
		For i = LBound(sNeighbors) To UBound(sNeighbors)
			If Left(sNeighbors(i), 6) <> strChildPid Then
				' Characters 24 to 53 of a neighbor line hold the designation text in a
				' fixed-width layout.
				If Trim(Mid(sNeighbors(i), 24, 30)) = strChildDesig & " 3" Then
					strParentPid = Left(sNeighbors(i), 6)
					' strParentDesig is set only for pipe-delimited lines; otherwise it keeps the
					' caller's value while strParentPid is still set.
					If InStr(sNeighbors(i), "|") > 0 Then
						sPrimaryParentDisc = Split(sNeighbors(i), "|")
						strParentDesig = Trim(sPrimaryParentDisc(3))
					End If
					Exit Sub
				End If
			End If
		Next 
		
		'Try to find the SECONDARY UNIQUE parent...
		For j = LBound(sNeighbors) To UBound(sNeighbors)
			If Left(sNeighbors(j), 6) <> strChildPid Then
				If Trim(Mid(sNeighbors(j), 24, 30)) = strChildDesig & " 2" Then
					strParentPid = Left(sNeighbors(j), 6)
					If InStr(sNeighbors(j), "|") > 0 Then
						sPrimaryParentDisc = Split(sNeighbors(j), "|")
						strParentDesig = Trim(sPrimaryParentDisc(3))
					End If
					Exit Sub
				End If
			End If
		Next 
		
        'Try to find the RESET parent...
        For j = LBound(sNeighbors) To UBound(sNeighbors)
            If Left(sNeighbors(j), 6) <> strChildPid Then
                If Trim(Mid(sNeighbors(j), 24, 30)) = strChildDesig & " RESET" Then
                    strParentPid = Left(sNeighbors(j), 6)
                    If InStr(sNeighbors(j), "|") > 0 Then
                        sPrimaryParentDisc = Split(sNeighbors(j), "|")
                        strParentDesig = Trim(sPrimaryParentDisc(3))
                    End If
                    Exit Sub
                End If
            End If
        Next

        'Try to find a NON-UNIQUE parent...
        For k = LBound(sNeighbors) To UBound(sNeighbors)
			If Left(sNeighbors(k), 6) <> strChildPid Then
				If Trim(Mid(sNeighbors(k), 24, 30)) = strChildDesig Then
					strParentPid = Left(sNeighbors(k), 6)
					If InStr(sNeighbors(k), "|") > 0 Then
						sPrimaryParentDisc = Split(sNeighbors(k), "|")
						strParentDesig = Trim(sPrimaryParentDisc(3))
					End If
					Exit Sub
				End If
			End If
		Next 
		
		' Reached only when all four passes found nothing.
		ErrMsg = "Parent not found!"
		
	End Sub
	
	''' <summary>
	''' Finds the PID of the first neighbor record that lies less than 70 from the given point, as
	''' measured by GeoInv, and has the same stamping. When both stampings are empty, the
	''' designation must also match. strPID stays "" if nothing qualifies.
	''' </summary>
	Public Sub GetPidFromLatLon(ByRef strLat As String, ByRef strLon As String, ByRef strDesig As String, ByRef strStamping As String, ByRef strPID As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)

		Dim strDiscrep() As String
		Dim arrTemp() As String
		Dim strPID27 As String
		Dim strTestDesig As String
		Dim strTestStamping As String
		Dim strTestLat As String
		Dim strTestLon As String
		Dim j As Short
		
		Dim latOrig As Double
		Dim lonOrig As Double
		Dim latTest As Double
		Dim lonTest As Double
		Dim distance As Double
		Dim az12 As Double
		Dim az21 As Double
		
		strTestDesig = ""
		strTestStamping = ""
		strTestLat = ""
		strTestLon = ""
		strPID27 = ""
		ReDim strDiscrep(0)
		
		strPID = ""
		ErrMsg = ""
		
		latOrig = DMSToRad(strLat)
		lonOrig = DMSToRad(strLon)
		
		Call GetNeighborJSON(strLat, strLon, strDiscrep, intTimeOut, ErrMsg)
		
		If ErrMsg <> "" Then
			Exit Sub
		End If
		
		For j = LBound(strDiscrep) To UBound(strDiscrep)
			
			arrTemp = Split(strDiscrep(j), "|")
			
			' Only records with exactly 17 pipe fields are considered; any other shape is skipped.
			If UBound(arrTemp) = 16 Then
				
				strPID27 = Left(arrTemp(1), 6)
				strTestDesig = Trim(arrTemp(4))
				strTestStamping = Trim(arrTemp(14))
				strTestLat = Trim(arrTemp(15))
				' The first character is dropped before DMSToRad, the same way GetParent trims the
				' mark record's coordinates.
				strTestLat = Mid(strTestLat, 2)
				strTestLon = Trim(arrTemp(16))
				strTestLon = Mid(strTestLon, 2)
				
				latTest = DMSToRad(strTestLat)
				lonTest = DMSToRad(strTestLon)
				
				GeoInv(latOrig, lonOrig, latTest, lonTest, az12, az21, distance)
				
				' Example: if the stampings are both "X" and the distance is 40, this record is
				' accepted at once. If both stampings are empty, it is accepted only when strDesig
				' also equals field 4.
				If strStamping = strTestStamping And distance < 70# Then
					If strStamping = "" And strTestStamping = "" Then
						'desig is not always returned by JSON.
						If strDesig = strTestDesig Then
							strPID = strPID27
							Exit For
						Else
							strPID = ""
						End If
					Else
						strPID = strPID27
						Exit For
					End If
				Else
					strPID = ""
				End If
				
			End If
			
		Next 
		
	End Sub
	
	''' <summary>
	''' Collects the third table cell of each bmties row that belongs to this PID, with HTML
	''' removed, into a comma-separated list. The page is uppercased before matching, so strPID must
	''' be uppercase to match.
	''' </summary>
	Public Sub GetLevelLines(ByRef strPID As String, ByRef strLines As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
		
        Dim strInput As String
        Dim strURL As String
        Dim arrInput() As String
        Dim arrTemp() As String
        Dim j As Short

        strInput = ""
        strURL = ""
        strLines = ""
		
		If strPID = "" Then
			Exit Sub
		End If
		
        strURL = BaseUrl & "/retrieveMarkData/bmties?pid=" & strPID
		Call GetIntData(strURL, strInput, intTimeOut, 3, ErrMsg)
		
		If ErrMsg <> "" Then
			Exit Sub
		End If
        
		' The page is uppercased so the tag and PID comparisons below do not depend on the
		' server's letter case.
		strInput = UCase(strInput)
		
		' Lines are split on CRLF when any are present, otherwise on LF alone.
		If InStr(strInput, vbCrLf) > 0 Then
			arrInput = Split(strInput, vbCrLf)
		Else
			arrInput = Split(strInput, vbLf)
		End If
		For j = LBound(arrInput) To UBound(arrInput)
            ' Characters 9 to 14 follow the 8-character "<TR><TD>" prefix, where the row's PID
            ' sits.
            If Mid(arrInput(j), 9, 6) = strPID Then
                arrTemp = Split(arrInput(j), "</TD><TD>")
                strLines = strLines & RemoveHtmlCodes(arrTemp(2)) & ", "
            End If
        Next
		' The trailing separator is trimmed; an empty result stays "".
		If Right(strLines, 2) = ", " Then
			strLines = Left(strLines, Len(strLines) - 2)
		End If
		
	End Sub
	
	
	''' <summary>
	''' Returns the distinct project values from DIR_OBS and DIST_OBS rows, taking the first 10
	''' characters of the third cell and trimming them.
	''' </summary>
	Public Sub GetHORZProjects(ByRef strPID As String, ByRef strProjects As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
		
		Dim strInput As String
		Dim strURL As String
		Dim arrInput() As String
		Dim arrTemp() As String
		Dim j As Short
		
		strInput = ""
        strURL = ""
        strProjects = ""
		
		If strPID = "" Then
			Exit Sub
		End If
		
        strURL = BaseUrl & "/retrieveMarkData/mark_sources?pid=" & strPID & "&title=DIR+DIST"
        Call GetIntData(strURL, strInput, intTimeOut, 3, ErrMsg)
		
		If ErrMsg <> "" Then
			Exit Sub
		End If
		
		strInput = UCase(strInput)
        
		If InStr(strInput, vbCrLf) > 0 Then
			arrInput = Split(strInput, vbCrLf)
		Else
			arrInput = Split(strInput, vbLf)
		End If
		
		For j = LBound(arrInput) To UBound(arrInput)
			If Left(arrInput(j), 15) = "<TR><TD>DIR_OBS" Or Left(arrInput(j), 16) = "<TR><TD>DIST_OBS" Then
				arrTemp = Split(arrInput(j), "</TD><TD>")
				' The duplicate check searches for "value, " because every entry carries that
				' separator until the final trim.
				If InStr(1, strProjects, Trim(Left(arrTemp(2), 10)) & ", ") = 0 Then
					strProjects = strProjects & Trim(Left(arrTemp(2), 10)) & ", "
				End If
			End If
		Next 
		
		If Right(strProjects, 2) = ", " Then
			strProjects = Left(strProjects, Len(strProjects) - 2)
		End If
		
	End Sub
	
	''' <summary>
	''' Follows the same steps as GetHORZProjects, but also accepts GPS_OBS and LEVEL_OBS rows.
	''' </summary>
	Public Sub GetAllProjects(ByRef strPID As String, ByRef strProjects As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
		
		Dim strInput As String
		Dim strURL As String
		Dim arrInput() As String
		Dim arrTemp() As String
		Dim j As Short
		
		strInput = ""
        strURL = ""
        strProjects = ""
		
		If strPID = "" Then
			Exit Sub
		End If
		
        strURL = BaseUrl & "/retrieveMarkData/mark_sources?pid=" & strPID & "&title=LEVEL+DIR+DIST+GPS"
        Call GetIntData(strURL, strInput, intTimeOut, 3, ErrMsg)
		
		If ErrMsg <> "" Then
			Exit Sub
		End If
		
		strInput = UCase(strInput)
       
		If InStr(strInput, vbCrLf) > 0 Then
			arrInput = Split(strInput, vbCrLf)
		Else
			arrInput = Split(strInput, vbLf)
		End If
		
		For j = LBound(arrInput) To UBound(arrInput)
			If Left(arrInput(j), 15) = "<TR><TD>DIR_OBS" Or Left(arrInput(j), 16) = "<TR><TD>DIST_OBS" Or Left(arrInput(j), 15) = "<TR><TD>GPS_OBS" Or Left(arrInput(j), 17) = "<TR><TD>LEVEL_OBS" Then
				arrTemp = Split(arrInput(j), "</TD><TD>")
				If InStr(1, strProjects, Trim(Left(arrTemp(2), 10)) & ", ") = 0 Then
					strProjects = strProjects & Trim(Left(arrTemp(2), 10)) & ", "
				End If
			End If
		Next 
		
		If Right(strProjects, 2) = ", " Then
			strProjects = Left(strProjects, Len(strProjects) - 2)
		End If
		
	End Sub
	
	''' <summary>
	''' Children are neighbors whose field 3 starts with the same first word as the parent's
	''' designation and whose field 1 is not the parent PID. arrChild grows by ReDim Preserve from
	''' index 0, so with no matches the caller's array is left unchanged. Each entry is fields 0, 3
	''' to 7, 9, 10 and 8, joined by spaces.
	''' </summary>
	Public Sub GetChildren(ByVal strParentPid As String, ByRef arrChild() As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
		
		Dim strChildDesig As String
		Dim sNeighbors() As String
		Dim sPrimaryParentDisc() As String
		Dim arrChildDisc() As String
		Dim i As Short
		Dim iCount As Short
		Dim strLat As String
		Dim strLon As String
		
		ReDim sNeighbors(0)
		ReDim sPrimaryParentDisc(0)
		
		If isValidPID(strParentPid) Then
			Call GetIDBData(strParentPid, sPrimaryParentDisc, intTimeOut, ErrMsg)
			If ErrMsg <> "" Then
				Exit Sub
			End If
			strChildDesig = Trim(sPrimaryParentDisc(2))
			strLat = Mid(sPrimaryParentDisc(31), 2)
			strLon = Mid(sPrimaryParentDisc(32), 2)
			Call GetNeighborJSON(strLat, strLon, sNeighbors, intTimeOut, ErrMsg, , , True)
			If ErrMsg <> "" Then
				Exit Sub
			End If
			For i = LBound(sNeighbors) To UBound(sNeighbors)
				If InStr(sNeighbors(i), "|") > 0 Then
					arrChildDisc = Split(sNeighbors(i), "|")
					If FirstWord(arrChildDisc(3)) = FirstWord(strChildDesig) And arrChildDisc(1) <> strParentPid Then
						ReDim Preserve arrChild(iCount)
						arrChild(iCount) = arrChildDisc(0) & " " & arrChildDisc(3) & " " & arrChildDisc(4) & " " & arrChildDisc(5) & " " & arrChildDisc(6) & " " & arrChildDisc(7) & " " & arrChildDisc(9) & " " & arrChildDisc(10) & " " & arrChildDisc(8)
						iCount = iCount + 1
					End If
				End If
			Next 
		Else
			' A blank PID returns with no error; only a non-blank invalid PID sets ErrMsg.
			If Trim(strParentPid) <> "" Then
				ErrMsg = "Invalid PID!"
			End If
		End If
		
	End Sub
	''' <summary>
	''' Works on parallel arrays sharing index i, with no network call. For each parent, it appends
	''' "PID designation|" for each matching neighbor, then removes the final pipe. arrChildren must
	''' already be sized to match and is appended to, not reset.
	''' </summary>
	Public Sub GetChildrenForAll(ByRef arrParentPids() As String, ByRef arrDiscreps() As String, ByRef arrNeighbors() As String, ByRef arrChildren() As String)
		
		'GETS THE CHILDREN (NON-UNIQUE) FROM ALL THE NEIGHBORS AFTER THE
		'  PRIMARY PARENT INFO IS GATHERED IN BulkGetPrimaryParent, tt and tt2.
		
		Dim arrParentDisc() As String
		Dim arrNeighborPts() As String
		Dim arrDiscrepParts() As String
		Dim i As Integer
		Dim j As Integer
		Dim strParentPid As String
		Dim strParentDesig As String
		
		For i = LBound(arrParentPids) To UBound(arrParentPids)
			strParentPid = arrParentPids(i)
			arrParentDisc = Split(arrDiscreps(i), "|")
			strParentDesig = arrParentDisc(2)
			arrNeighborPts = Split(arrNeighbors(i), vbCrLf)
			For j = LBound(arrNeighborPts) To UBound(arrNeighborPts)
				If InStr(arrNeighborPts(j), "|") > 0 Then
					arrDiscrepParts = Split(arrNeighborPts(j), "|")
					If FirstWord(arrDiscrepParts(4)) = FirstWord(strParentDesig) And arrDiscrepParts(1) <> strParentPid Then
						arrChildren(i) = arrChildren(i) & arrDiscrepParts(1) & " " & Trim(arrDiscrepParts(4)) & "|"
					End If
				End If
			Next 
			If Right(arrChildren(i), 1) = "|" Then
				arrChildren(i) = Left(arrChildren(i), Len(arrChildren(i)) - 1)
			End If
		Next 
	End Sub
	
	''' <summary>
	''' Sends coordinates to get_counties in batches of ten, as query parameters "1=..&amp;2=..",
	''' and stores characters 30 to 57 of each "&lt;p&gt;" piece at the same index in arrCtySt. i
	''' starts at 0, so index 0 is never sent or filled. At most 100 batches run.
	''' </summary>
	Public Sub GetIntStCo(ByRef arrLatLon27() As String, ByRef arrCtySt() As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
		
		'FINDS INTERNAL ST CO GIVEN ARRAY OF LAT LON
		
		Dim i As Short
		Dim j As Short
        Dim k As Short
		Dim arrFipsDesc() As String
        Dim strFips As String = ""
        Dim strToPost As String = ""
        Dim strPoster As String = ""
		
		'Schedule many at once...
		
		frmMain.PB.Maximum = UBound(arrLatLon27)
		For k = 1 To 100
            strPoster = BaseUrl & "/get_counties/getcounties?"
            strToPost = ""
            For j = 1 To 10
                ' "##" formats j as "1" to "10". The loop stops early at the last coordinate.
                strToPost = strToPost & j.ToString("##") & "=" & arrLatLon27(j + i) & "&"
                If j + i = UBound(arrLatLon27) Then
                    Exit For
                End If
            Next
            ' Drops the trailing "&".
            strPoster = strPoster & Left(strToPost, Len(strToPost) - 1)
            Call GetIntData(strPoster, strFips, intTimeOut, 3, ErrMsg)
            If ErrMsg <> "" Then
                Exit Sub
            End If

            arrFipsDesc = Split(strFips, "<p>")

            For j = 1 To 10
                If j + i > UBound(arrCtySt) Then
                    Exit For
                End If
                ' arrFipsDesc(0) is the text before the first "<p>", so piece j lines up with
                ' coordinate j+i.
                arrCtySt(j + i) = Mid(arrFipsDesc(j), 30, 28)
            Next

            ' Example with UBound 25: the batches fill indexes 1 to 10, then 11 to 20, then 21 to
            ' 25. In the last batch, j stops at 6 because 26 exceeds UBound(arrCtySt) when both
            ' arrays have the same bounds, so 6+20-1 = 25 ends the routine.
            If j + i - 1 >= UBound(arrLatLon27) Then
                Exit Sub
            End If

            i = i + 10
            ' The progress bar is advanced only while the value stays below its Maximum.
            If j + i < frmMain.PB.Maximum Then
                frmMain.PB.Value = j + i
            End If

            If i + 1 > UBound(arrCtySt) Then
                Exit Sub
            End If

        Next
    End Sub
	
	''' <summary>
	''' Follows the same parsing as GetHORZProjects, keeping only GPS_OBS rows.
	''' </summary>
	Public Sub GetGPSProjects(ByRef strPID As String, ByRef strProjects As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
		
		Dim strInput As String
        Dim strURL As String
		Dim arrInput() As String
		Dim arrTemp() As String
		Dim j As Short
		
		strInput = ""
        strURL = ""
        strProjects = ""
		
		If strPID = "" Then
			Exit Sub
		End If
       		
        strURL = BaseUrl & "/retrieveMarkData/mark_sources?pid=" & strPID & "&title=GPS"
        Call GetIntData(strURL, strInput, intTimeOut, 3, ErrMsg)
		
		If ErrMsg <> "" Then
			Exit Sub
		End If
		
		strInput = UCase(strInput)
		
		If InStr(strInput, vbCrLf) > 0 Then
			arrInput = Split(strInput, vbCrLf)
		Else
			arrInput = Split(strInput, vbLf)
		End If
		
		For j = LBound(arrInput) To UBound(arrInput)
			If Left(arrInput(j), 15) = "<TR><TD>GPS_OBS" Then
				arrTemp = Split(arrInput(j), "</TD><TD>")
				If InStr(1, strProjects, Trim(Left(arrTemp(2), 10)) & ", ") = 0 Then
					strProjects = strProjects & Trim(Left(arrTemp(2), 10)) & ", "
				End If
			End If
		Next 
		
		If Right(strProjects, 2) = ", " Then
			strProjects = Left(strProjects, Len(strProjects) - 2)
		End If
		
	End Sub
End Module
