' Google Earth KML work for survey marks is gathered here, in both directions. PidListFromKml and
' GetHighestSSNFromKML read existing KML text: the first turns each placemark into a fixed-column
' PID record, and the second finds the largest number in "--" link labels. GooglePlotCoBdy and
' InsertLegend write into a KML file that the caller has already opened as file number F.
' GooglePlot creates Dsdata.kml itself, writes one point into it, closes it and starts Google
' Earth on it.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Math
Partial Module modGoogle
	
	Public Sub PidListFromKml(ByRef KmlFileName As String, ByRef arrPidList() As String, ByRef ErrMsg As String)
		
		Dim arrAll() As String
		Dim i As Integer
		Dim x1, x2, xL As Short
		Dim strKml, strPid As String
		Dim StartCt As Integer = 0
		Dim strPid1 As String = ""
		Dim strSsn As String = ""
		Dim strLat As String = ""
		Dim strLon As String = ""
		Dim strName As String = ""
		Dim strNs As String = ""
		Dim strEw As String = ""
		Dim strVOrder As String = ""
		Dim strHOrder As String = ""
		
		' Line breaks become spaces so each placemark's fields can be found with InStr on a single
		' string.
		FTS(KmlFileName,strKml,ErrMsg)
		strKml = Replace(strKml, vbCrLf, " ")
		If ErrMsg <> "" Then Exit Sub
		
		' Element 0 holds the header before the first placemark. The check below needs at least
		' two placemarks (UBound 2).
		arrAll = Split(strKml, "<Placemark>")
		
		If UBound(arrAll) < 2 Then
			ErrMsg = "No points found!"
			Exit Sub
		End If
		
		strNs = "N"
		strEw = "W"
		
		For i = 1 To UBound(arrAll)
			
			x1 = InStr(1, arrAll(i), "<name>") + 6
			x2 = InStr(1, arrAll(i), "</name>")
			xL = x2 - x1
			
			strName = Mid(arrAll(i), x1, xL)
			
			' The PID is taken as exactly six characters after "PID - ", whatever follows them.
			x1 = InStr(1, arrAll(i), "PID - ") + 6
			xL = 6
			strPid = Mid(arrAll(i), x1, xL)
			
			x1 = InStr(1, arrAll(i), "Lat: ") + 5
			x2 = InStr(x1, arrAll(i), "<")
			xL = x2 - x1
			' Val stops at the first non-numeric character, so text the "<" search fails to trim
			' still parses. The value is zero-padded to a fixed width so the record columns line
			' up.
			strLat = Val(Mid(arrAll(i), x1, xL)).ToString("000000.00000")
			
			x1 = InStr(1, arrAll(i), "Lon: ") + 5
			x2 = InStr(x1, arrAll(i), "<")
			xL = x2 - x1
			strLon = Val(Mid(arrAll(i), x1, xL)).ToString("0000000.00000")
			
			x1 = InStr(1, arrAll(i), "Horz Order: ") + 12
			xL = 1
			strHOrder = Mid(arrAll(i), x1, xL)
			' A ">" in the order position is replaced by "." so the order field always stays one
			' character wide.
			If strHOrder = ">" Then
				strHOrder = "."
			End If
			
			x1 = InStr(1, arrAll(i), "Vert Order: ") + 12
			xL = 1
			strVOrder = Mid(arrAll(i), x1, xL)
			If strVOrder = ">" Then
				strVOrder = "."
			End If
			
			' Placemarks with horizontal order "n", a PID read as "<name>", or a PID starting with
			' a tab are skipped.
			If strHOrder <> "n" And strPid <> "<name>" And Left(strPid, 1) <> vbTab Then
				
				StartCt = StartCt + 1
				' The array grows one past StartCt, so index 0 and the top slot stay empty.
				ReDim Preserve arrPidList(StartCt + 1)
				' "|....|" is six characters, so the PID always occupies columns 7-12. The
				' duplicate check below relies on that.
				arrPidList(StartCt) = "|....|" & strPid & "|....|......|" & strHOrder & "." & strVOrder & "|           |" & strNs & strLat & "|" & strEw & strLon & "|....|.|" & strName
				
			End If
			
		Next i
		
		modCalcs.SortStringList(arrPidList, 78)
		
		' This walks down to index 2 and blanks any record whose PID matches the record just
		' before it. Only the first record of each run of matching PIDs keeps its text; index 0 is
		' never compared.
		For i = UBound(arrPidList) To LBound(arrPidList) + 2 Step -1
			If Mid(arrPidList(i), 7, 6) = Mid(arrPidList(i - 1), 7, 6) Then arrPidList(i) = ""
		Next i
		
	End Sub
	
	Public Function GetHighestSSNFromKML(ByRef arrGoogleKml() As String) As Short
		
		Dim i, CircPos As Short
		Dim strData As String = ""
		Dim intMaxSSN As Short
		Dim strCircName As String = ""
		
		For i = LBound(arrGoogleKml) To UBound(arrGoogleKml)
			
			' Lines are lowercased and stripped of tabs, so the "<a href=" test ignores case and
			' indentation.
			strData = LCase(Trim(arrGoogleKml(i)))
			strData = Replace(strData, vbTab, "")
			strData = LTrim(strData)
			
			If Left(strData, 8) = "<a href=" Then
				
				CircPos = InStr(1, strData, ">") + 1
				' These are the six characters after the line's first ">". For example, "--0123"
				' gives 123, and 0 is returned when no label qualifies.
				strCircName = Mid(strData, CircPos, 6)
				If Left(strCircName, 2) = "--" Then
					If Val(Mid(strCircName, 3, 4)) > intMaxSSN Then
						intMaxSSN = CShort(Val(Mid(strCircName, 3, 4)))
					End If
				End If
				
			End If
			
		Next i
		
		GetHighestSSNFromKML = intMaxSSN
		
	End Function
	Public Sub GooglePlotCoBdy(ByRef F As Short, ByRef arrBdyFile() As String, ByRef strCoName As String, ByRef MinLat As Double, ByRef MaxLat As Double, ByRef MinLon As Double, ByRef MaxLon As Double, ByRef CenLat As Double, ByRef CenLon As Double)
		
		Dim Sng2, Sng22, i As Integer
		Dim strData As String
		Dim intCnt As Integer
		Dim arrLL() As String
		Dim arrCoords() As String
		Dim sngLat, sngLon As Double
		
		' These start values mean a county name that never matches gives a centre of (45, 180).
		MinLat = 90
		MaxLat = 0
		MinLon = 360
		MaxLon = 0
		
		For i = LBound(arrBdyFile) To UBound(arrBdyFile)
			If InStr(1, arrBdyFile(i), "<td>" & strCoName & "</td>") > 0 Then
				
				modGoogle.GoogleStartLineString(F, "CountyBdy", "WhtLin")
				' The coordinates are read five lines below the matching table cell. Mid from 14
				' drops the first 13 characters, which is the length of "<coordinates>".
				strData = Mid(arrBdyFile(i + 5), 14)
				strData = Replace(strData, "</coordinates>", "")
				arrCoords = Split(strData, " ")
				
				For intCnt = LBound(arrCoords) To UBound(arrCoords)
					
					If arrCoords(intCnt) <> "" Then
						
						arrLL = Split(arrCoords(intCnt), ",")
						sngLon = Val(arrLL(0))
						sngLat = Val(arrLL(1))
						
						' Points with a zero latitude or longitude are neither plotted nor counted
						' in the bounds.
						If sngLat <> 0 And sngLon <> 0 Then
							
							' The point is written before the longitude is shifted, so the KML
							' gets the value as it was read.
							modGoogle.GoogleCoordinate(F, sngLat, sngLon)
							
							' 4-23-20 check to make sure point is not at 0
							If sngLon > 0 Then sngLon = sngLon - 360
							
							If Math.Abs(sngLat) < Math.Abs(MinLat) Then MinLat = sngLat
							' Longitudes are tracked as positive west values. For example, -84.5
							' gives 84.5, and an east longitude of 100 becomes -260 and then 260.
							If -sngLon < MinLon Then MinLon = -sngLon
							If Math.Abs(sngLat) > Math.Abs(MaxLat) Then MaxLat = sngLat
							If -sngLon > MaxLon Then MaxLon = -sngLon
							
						End If
						
					End If
					
				Next intCnt
				
				modGoogle.GoogleEndLineString(F)
				
			End If
			
		Next i
		
		CenLat = (MinLat + MaxLat) / 2
		CenLon = (MinLon + MaxLon) / 2
		
	End Sub
	Public Sub InsertLegend(ByRef F As Short)
		
		PrintLine(F, "<ScreenOverlay>")
		PrintLine(F, "  <name>Legend: </name>")
		' Backslashes in the support path are turned into forward slashes to form a file URL.
		PrintLine(F, "  <Icon> <href>file:///" & Replace(modWriteDesc.SupportFilePath, "\", "/") & "Legend.jpg</href>  </Icon>")
		PrintLine(F, "  <overlayXY x=""0"" y=""0"" xunits=""fraction"" yunits=""fraction""/>")
		' The legend's lower-left corner sits 25 px right of and 95 px up from the screen's
		' lower-left corner. A size of 0 keeps the image's own size.
		PrintLine(F, "  <screenXY x=""25"" y=""95"" xunits=""pixels"" yunits=""pixels""/>")
		PrintLine(F, "  <rotationXY x=""0.5"" y=""0.5"" xunits=""fraction"" yunits=""fraction""/>")
		PrintLine(F, "  <size x=""0"" y=""0"" xunits=""pixels"" yunits=""pixels""/>")
		PrintLine(F, "</ScreenOverlay>")
		
	End Sub
	Public Sub GooglePlot(ByVal strPID As String, ByVal strDesig As String, ByVal strLat As String, ByVal strHemi1 As String, ByVal strLon As String, ByVal strHemi2 As String, ByRef ErrMsg As String, Optional ByVal ViewHt As Integer = 250)
		
		Dim Sng1 As Short
		Dim arrGoogleFeed() As String
		Dim theta1 As Double
		Dim F As Short
		Dim strTilt As String = ""
		Dim strKmlPath As String = gblAppDataFolder & "Dsdata.kml"
		Dim Lng1, sngLatDegs, sngLonDegs As Double
		Dim strFileName As String = ""
		Dim strHdg As String = ""
		Dim strAction As String = ""
		
		' strAction records the current stage and becomes the title of the error box.
		On Error GoTo Err1
		
		ReDim arrGoogleFeed(5)
		
		If strLat = "" Or strLon = "" Then
			ErrMsg = "Lat and Lon required!"
			Exit Sub
		End If
		
		If strHemi1 = "" Then
			ErrMsg = "N/S hemisphere required!"
			Exit Sub
		End If
		
		If strHemi2 = "" Then
			ErrMsg = "N/S hemisphere required!"
			Exit Sub
		End If
		
		F = FreeFile()
		strAction = "Creating KML File"
		FileOpen(F, strKmlPath, OpenMode.Output)
		
		GoogleHdr(F, "0.7")
		
		theta1 = modCalcs.DMSToRad(strLat)
		Lng1 = modCalcs.DMSToRad(strLon)
		sngLatDegs = modCalcs.RadToDeg(theta1)
		If strHemi1 = "S" Then sngLatDegs = -sngLatDegs
		sngLonDegs = modCalcs.RadToDeg(Lng1)
		If strHemi2 = "W" Then sngLonDegs = -sngLonDegs
		' A longitude below -180 is wrapped into range. For example, -200 becomes 160.
		If sngLonDegs < -180 Then sngLonDegs = 360 + sngLonDegs
		
		modWriteDesc.Desc.VMNum = Trim(modCalcs.RemNull(Desc.VMNum))
		modWriteDesc.Desc.SurfSet = Trim(modCalcs.RemNull(Desc.SurfSet))
		
		GoogleLookAt(F, sngLatDegs, sngLonDegs, ViewHt, 0, 0)
		
		strFileName = ""
		If ErrMsg <> "" Then GoTo Err1
		
		strAction = "Place Point In Google Earth"
		GooglePlacePt(F, strDesig, strPID, strDesig, strHemi1, strLat, strHemi2, strLon, "", Desc.HOrder, "", "", "Web", "", arrGoogleFeed, Desc.SurfMkr, Desc.SurfSet, Desc.Stamping, Desc.StabOver, Desc.Condition, "", "", Desc.VMNum, ErrMsg)
		
		If ErrMsg <> "" Then GoTo Err1
		
		PrintLine(F, "</Document>")
		PrintLine(F, "</kml>")
		FileClose(F)
		
		strAction = "Start Google Earth"
		StartGoogleEarth(strKmlPath, ErrMsg)
		If ErrMsg <> "" Then GoTo Err1
		
		Exit Sub
		
Err1: 
		' FileClose with no argument closes every open file, including the KML, after any failure.
		FileClose()
		MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation, strAction)
		SaveErrorInfo(Err.Description, ErrMsg, "", "GooglePlot")
		
	End Sub
End Module
