' Converts a .gpx waypoint file into a text file of three-line records, and writes .gpx header,
' metadata and waypoint markup to an open file number. ConvertGPXToHH reads the chosen file line
' by line and keeps the latest latitude, longitude and name, emitting a record only when a <cmt>
' line arrives, so those tags must come before <cmt> within each waypoint. ChkGPXFile checks a
' file before use, and ParseGPX pulls names, positions and comments out of the whole file text
' into parallel arrays. The writer routines share the caller's file number and only print text, so
' the caller opens and closes the file and calls them in document order.
Option Strict Off
Option Explicit On

Module modGPX
	Public Sub ConvertGPXToHH(ByRef OutputFileType As String)
		
		Dim ErrMsg As String
		Dim InpFileName As String
		Dim CurGPXPrimary As String
		Dim CurGPXSecondary As String
		Dim OutFile As String
		Dim i As Integer
		Dim dblLatRad As Double
		Dim dblLonRad As Double
		Dim s3 As Short
		Dim ln As String
		Dim intAnswer As Short
		Dim F As Integer
		Dim strElev As String
		Dim strHemi1 As String
		Dim strLat As String
		Dim strHemi2 As String
		Dim strLon As String
		Dim strName As String
		Dim strDesc As String
		Dim strAgcy As String
		
		
		Dim strLatDMS As String
		Dim strLonDMS As String
		Dim sLat As String
		Dim sLon As String
		
		Dim arrInLines(0) As String
		
		On Error GoTo EH
		
		With frmMain.OFD1
			.Filter = ".gpx Files (*.gpx)|*.gpx"
			.Title = "Open .gpx Waypoint File"
			.FileName = ""
			.InitialDirectory = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory")
			.DefaultExt = "gpx"
			If (.ShowDialog() = System.Windows.Forms.DialogResult.Cancel) Then Exit Sub
			InpFileName = .FileName
		End With 'OFD1
		
		Select Case OutputFileType
			Case "HH"
				' Replace is case-insensitive and replaces every ".gpx" in the path, e.g.
				' "pts.GPX" becomes "pts-hh.txt".
				OutFile = Replace(InpFileName, ".gpx", "-hh.txt", 1, -1, CompareMethod.Text)
			Case "Delimited"
				OutFile = Replace(InpFileName, ".gpx", "_Delim.txt", 1, -1, CompareMethod.Text)
			Case Else
				OutFile = Replace(InpFileName, ".gpx", ".txt", 1, -1, CompareMethod.Text)
		End Select 'OutputFileType
		
		If My.Computer.FileSystem.FileExists(OutFile) Then
			intAnswer = MsgBox("File exists." & vbCrLf & "Overwrite?", MsgBoxStyle.YesNo, "Convert .gpx File to " & OutputFileType)
			If intAnswer = vbNo Then Exit Sub
		End If
		
		' The agency symbol is remembered between runs, and the last value entered becomes the
		' next default.
		strAgcy = GetSetting(My.Application.Info.Title, "Settings", "RecAgcy", "GEOCAC")
		strAgcy = UCase(InputBox("Enter Agency Symbol:", "Convert .gpx File to " & OutputFileType, strAgcy))
		SaveSetting(My.Application.Info.Title, "Settings", "RecAgcy", strAgcy)
		
		' FTA loads the file into arrInLines and reports failure through ErrMsg, which must be
		' checked before any output file is opened.
		FTA((InpFileName), arrInLines, "", ErrMsg, False)
		If ErrMsg <> "" Then MsgBox(ErrMsg) : Exit Sub
		
		F = FreeFile()
		FileOpen(F, OutFile, OpenMode.Output)
		
		For i = LBound(arrInLines) To UBound(arrInLines)
			ln = arrInLines(i)
			If ln = "" Then GoTo NextLine
			' Lowercasing lets the tag tests below match any case; names and comments are
			' uppercased again where they are used.
			ln = LCase(Trim(ln))
			
			If Left(ln, 5) = "<wpt " Then 
				s3 = InStr(1, ln, "lat=")
				' Skipping five characters passes "lat=" and the opening quote; the ten characters
				' taken may run into the closing quote or the next attribute, and Val later stops
				' at the first character that is not part of a number.
				strLat = Mid(ln, s3 + 5, 10)
				strLat = Replace(strLat, """", "")
				s3 = InStr(1, ln, "lon=")
				strLon = Mid(ln, s3 + 5, 12)
				strLon = Replace(strLon, """", "")
				strLon = Replace(strLon, ">", "")
				
			ElseIf Left(ln, 5) = "<ele>" Then 
				strElev = Mid(ln, 6)
				' trim at ending </ele> tag
				s3 = InStr(1, strElev, "<")
				If s3 > 0 Then strElev = Left(strElev, s3 - 1)
			ElseIf Left(ln, 6) = "<name>" Then 
				strName = UCase(Mid(ln, 7))
				' trim at ending </name> tag
				s3 = InStr(1, strName, "<")
				If s3 > 0 Then strName = Left(strName, s3 - 1)
				' A name that fails the PID check is blanked, but the record is still written with
				' an empty name.
				If Not isValidPID(strName) Then strName = ""
			ElseIf Left(ln, 5) = "<cmt>" Then 
				strDesc = Mid(ln, 6)
				' trim at ending </cmt> tag
				strDesc = UCase(strDesc)
				s3 = InStr(1, strDesc, "<")
				If s3 > 0 Then strDesc = Left(strDesc, s3 - 1)
				strDesc = Replace(strDesc, """", "")
				' Only one pass is made, so a run of four spaces becomes two, not one.
				strDesc = Replace(strDesc, "  ", " ")
				strDesc = Replace(strDesc, "RM1", "RM 1")
				strDesc = Replace(strDesc, "RM2", "RM 2")
				strDesc = Replace(strDesc, "RM3", "RM 3")
				strDesc = Replace(strDesc, "RM4", "RM 4")
				strDesc = Replace(strDesc, "RM5", "RM 5")
				strDesc = Replace(strDesc, "RM6", "RM 6")
				
				' A description ending in " AZ" gets " MK" appended before the RESET
				' substitutions, so " RESET AZ" at the end also becomes " AZ MK".
				If Right(strDesc, 3) = " AZ" Then strDesc = strDesc & " MK"
				strDesc = Replace(strDesc, " RESET RM", " RM")
				strDesc = Replace(strDesc, " RESET AZ MK", " AZ MK")
				
				' The sign chooses the hemisphere letter and only the magnitude is passed to
				' RadToDMS, e.g. -77.0353 gives "W" and a positive angle.
				dblLatRad = DegToRad(Val(strLat))
				If dblLatRad < 0 Then 
					dblLatRad = - dblLatRad
					sLat = "S"
				Else
					sLat = "N"
				End If
				
				dblLonRad = DegToRad(Val(strLon))
				If dblLonRad < 0 Then 
					dblLonRad = - dblLonRad
					sLon = "W"
				Else
					sLon = "E"
				End If

				Call RadToDMS(dblLatRad, strLatDMS, 4, 1, False, False)
				Call RadToDMS(dblLonRad, strLonDMS, 1, 4, False, True)
				
				' Each <cmt> line yields this three-line record using the latitude, longitude and
				' name last seen, which carry over from an earlier waypoint if this one lacks
				' them.
				PrintLine(F, strName & "|" & strDesc & "|" & sLat)
				PrintLine(F, strLatDMS & "|" & sLon & strLonDMS & "|")
				PrintLine(F, "HH2|" & strAgcy)
				
			End If
NextLine: 
		Next i
		
		FileClose(F)
		
		MsgBox("Conversion complete!", MsgBoxStyle.OkOnly, "Convert .gpx File to " & OutputFileType)

		Exit Sub
EH: 
		
		' FileClose with no argument closes every open file, since F may not be open yet when the
		' error occurs.
		FileClose()
		
		MsgBox(Err.Description)
		
	End Sub
	
	''' <summary>
	''' Print adds no line ending, so these pieces join into one XML declaration and one opening gpx
	''' element, with explicit vbLf marking the breaks.
	''' </summary>
	Sub GPXHeader(ByRef F As Short)
		Print(F, "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34))
		Print(F, " standalone=" & Chr(34) & "no" & Chr(34) & " ?>" & vbLf)
		Print(F, "<gpx xmlns=" & Chr(34) & "http://www.topografix.com/GPX/1/1" & Chr(34) & " creator=")
		Print(F, Chr(34) & "MapSource 6.13.7" & Chr(34) & " version=" & Chr(34) & "1.1" & Chr(34))
		Print(F, " xmlns:xsi=" & Chr(34) & "http://www.w3.org/2001/XMLSchema-instance" & Chr(34))
		Print(F, " xsi:schemaLocation=" & Chr(34) & "http://www.garmin.com/xmlschemas/GpxExtensions/v3")
		Print(F, " http://www.garmin.com/xmlschemas/GpxExtensions/v3/GpxExtensionsv3.xsd")
		Print(F, " http://www.topografix.com/GPX/1/1 http://www.topografix.com/GPX/1/1/gpx.xsd" & Chr(34) & ">")
		Print(F, vbLf & vbLf)
	End Sub
	
	''' <summary>
	''' Turns DMS strings and hemisphere letters into signed decimal degrees, picks a map symbol
	''' from the order codes and prints one complete wpt element.
	''' </summary>
	Sub GPXWaypoint(ByRef F As Short, ByRef strHemi1 As String, ByRef strLat As String, ByRef strHemi2 As String, ByRef strLon As String, ByRef strElev As String, ByRef strName As String, ByRef strDesc As String, ByRef strComment As String, ByRef strHOrder As String, ByRef strVOrder As String)
		Dim dblLat As Double
		Dim dblLon As Double
		Dim strSym As String
		
		' A waypoint with either coordinate missing is silently skipped.
		If strLat = "" Or strLon = "" Then Exit Sub
		
		dblLat = DMSToRad(strLat)
		dblLat = RadToDeg(dblLat)
		If strHemi1 = "S" Then dblLat = - dblLat
		dblLon = DMSToRad(strLon)
		dblLon = RadToDeg(dblLon)
		If strHemi2 = "W" Then dblLon = - dblLon
		
		Dim sngElev As Single = Val(strElev)
		
		' determine symbol from horiz and vert order constants
		Select Case strHOrder
			Case "0" : strSym = "Custom 0"
			Case "1" : strSym = "Custom 1"
			Case "2" : strSym = "Custom 2"
			Case "3" : strSym = "Custom 3"
			Case Else
				Select Case strVOrder
					Case "1" : strSym = "Custom 4"
					Case "2" : strSym = "Custom 5"
					Case Else : strSym = "Custom 6"
				End Select
		End Select
		
		If strSym = "" Then strSym = "Flag, Blue"
		
		Print(F, "  <wpt lat=" & Chr(34) & Format(dblLat, "##0.0000000") & Chr(34))
		Print(F, " lon=" & Chr(34) & Format(dblLon, "###0.0000000") & Chr(34) & ">" & vbLf)
		Print(F, "    <ele>" & Format(sngElev, "###0.000") & "</ele>" & vbLf)
		Print(F, "    <name>" & strName & "</name>" & vbLf)
		Print(F, "    <cmt>" & strComment & "</cmt>" & vbLf)
		Print(F, "    <desc>" & strDesc & "</desc>" & vbLf)
		Print(F, "    <sym>" & strSym & "</sym>" & vbLf)
		Print(F, "    <extensions>" & vbLf)
		Print(F, "      <gpxx:WaypointExtension xmlns:gpxx=" & Chr(34))
		Print(F, "http://www.garmin.com/xmlschemas/GpxExtensions/v3" & Chr(34) & ">" & vbLf)
		Print(F, "        <gpxx:DisplayMode>SymbolAndName</gpxx:DisplayMode>" & vbLf)
		Print(F, "      </gpxx:WaypointExtension>" & vbLf)
		Print(F, "    </extensions>" & vbLf)
		Print(F, "  </wpt>" & vbLf)
		Print(F, vbLf)
		
	End Sub
	
	''' <summary>
	''' Prints the metadata block with the UTC time as date, "T", time and "Z", and the bounding box
	''' to seven decimals.
	''' </summary>
	Sub GPXMetadata(ByRef F As Short, ByRef dtUTC As Date, ByRef MinLat As Double, ByRef MaxLat As Double, ByRef MinLon As Double, ByRef MaxLon As Double)
		Print(F, "  <metadata>" & vbLf)
		Print(F, "    <link href=" & Chr(34) & "http://www.garmin.com" & Chr(34) & ">" & vbLf)
		Print(F, "      <text>Garmin International</text>" & vbLf)
		Print(F, "    </link>" & vbLf)
		Print(F, "    <time>" & Format(dtUTC, "yyyy-MM-dd") & "T" & Format(dtUTC, "HH:mm:ss") & "Z</time>" & vbLf)
		Print(F, "    <bounds maxlat=" & Chr(34) & Format(MaxLat, "00.0000000") & Chr(34))
		Print(F, " maxlon=" & Chr(34) & Format(MaxLon, "#000.0000000") & Chr(34))
		Print(F, " minlat= " & Chr(34) & Format(MinLat, "00.0000000") & Chr(34))
		Print(F, " minlon=" & Chr(34) & Format(MinLon, "#000.0000000") & Chr(34) & "/>" & vbLf)
		Print(F, "  </metadata>" & vbLf)
		Print(F, vbLf)
	End Sub
	
	''' <summary>
	''' Leaves ErrMsg empty if the file has a position, a valid PID and a cmt or desc tag anywhere,
	''' not necessarily in the same waypoint; otherwise ErrMsg lists what is missing.
	''' </summary>
	Public Sub ChkGPXFile(ByRef strGPXFileName As String, ByRef ErrMsg As String)
		Dim i As Integer
		Dim GPXLocsFound As Boolean
		Dim GPXNameFound As Boolean
		Dim GPXCmtFound As Boolean
		Dim GPXDescFound As Boolean
		Dim GPXPIDFound As Boolean
		Dim strTempPID As String
		Dim GPX(0) As String
		
		'read in file as text
		FTA(strGPXFileName, GPX, "", ErrMsg, False)
		If ErrMsg <> "" Then Exit Sub
		
		' first try to locate any positions defined in the waypoint records
		For i = LBound(GPX) To UBound(GPX)
			GPX(i) = LCase(GPX(i))
			' assume only one master control station per file
			If InStr(1, GPX(i), "<wpt lat=") > 0 Then GPXLocsFound = True
			If InStr(1, GPX(i), "<name>") > 0 Then
				GPXNameFound = True
				' Only the six characters after <name> are tested as a PID.
				strTempPID = UCase(Mid(GPX(i), InStr(1, GPX(i), "<name>") + 6, 6))
				If isValidPID(strTempPID) Then GPXPIDFound = True
			End If
			If InStr(1, GPX(i), "<cmt>") > 0 Then GPXCmtFound = True
			If InStr(1, GPX(i), "<desc>") > 0 Then GPXDescFound = True
			
			'process Lat and Lon
			If GPXLocsFound And GPXPIDFound Then
				' The scan stops as soon as all three kinds of content have been seen.
				If GPXCmtFound Or GPXDescFound Then
					'everything needed must be present to proceed
					ErrMsg = ""
					Exit Sub
				End If
			End If
		Next i
		
		' Messages after the first start with vbCrLf, so the text begins with a blank line when
		' positions were found but other items were not.
		If Not GPXLocsFound Then ErrMsg = "No way point positions were found in the file."
		If Not GPXPIDFound Then ErrMsg &= vbCrLf & "No PIDs were found in file within <name></name>."
		If Not GPXCmtFound And Not GPXDescFound Then ErrMsg &= vbCrLf & "No designations were found in the file within <desc></desc> or <cmt></cmt>."
		
	End Sub
	
	Public Sub ParseGPX(ByRef strGPXFile As String, ByRef arrName() As String, ByRef arrLat() As Double, ByRef arrLon() As Double, ByRef arrComment() As String)
		
		' Element 0 holds the text before the first waypoint, so the loop starts at 1 and index 0
		' of each output array is left unfilled; two waypoints give three pieces and c = 2.
		Dim arrWpts() As String = Split(strGPXFile, "<wpt ")
		Dim c As Integer = UBound(arrWpts)
		ReDim Preserve arrLat(c), arrLon(c), arrName(c), arrComment(c)
		For i As Integer = 1 To UBound(arrWpts)
			Dim LatPos, LatLength, LonPos, LonLength, s1, s2, s3, s4 As Short
			If InStr(1, arrWpts(i), "lat =") > 0 Then
				' With a space before "=", the value is read up to the next "<"; in the usual form
				' it runs from after the opening quote to the closing quote.
				LatPos = InStr(1, arrWpts(i), "lat =") + 6
				LatLength = InStr(LatPos, arrWpts(i), "<") - LatPos
			ElseIf InStr(1, arrWpts(i), "lat=") > 0 Then
				LatPos = InStr(1, arrWpts(i), "lat=") + 5
				LatLength = InStr(LatPos, arrWpts(i), Chr(34)) - LatPos
			End If
			
			If InStr(1, arrWpts(i), "lon =") > 0 Then
				LonPos = InStr(7, arrWpts(i), "lon =") + 6
				LonLength = InStr(LonPos, arrWpts(i), "<") - LonPos
			ElseIf InStr(1, arrWpts(i), "lon=") > 0 Then 
				LonPos = InStr(7, arrWpts(i), "lon=") + 5
				LonLength = InStr(LonPos, arrWpts(i), Chr(34)) - LonPos
			End If
			
			' Name and comment run from just after their opening tag to the next "<".
			s1 = InStr(1, arrWpts(i), "<name>") + 6
			s2 = InStr(s1, arrWpts(i), "<") - s1
			s3 = InStr(1, arrWpts(i), "<cmt>") + 5
			s4 = InStr(s3, arrWpts(i), "<") - s3
			
			
			arrLat(i) = Val(Mid(arrWpts(i), LatPos, LatLength))
			arrLon(i) = Val(Mid(arrWpts(i), LonPos, LonLength))
			arrName(i) = Mid(arrWpts(i), s1, s2)
			' A name or comment that fails isValidCharacter is stored as empty rather than
			' dropped, keeping the arrays aligned by index.
			If Not isValidCharacter(arrName(i)) Then arrName(i) = ""
			arrComment(i) = Mid(arrWpts(i), s3, s4)
			If Not isValidCharacter(arrComment(i)) Then arrComment(i) = ""
		Next
		
	End Sub

	
End Module
