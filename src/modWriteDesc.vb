' Keeps the program's shared settings and reads and writes a .des file of fixed-length DescV4
' records, using random access with Len(Desc) as the record length. Record 1 acts as a header
' whose BoxScore holds the last SSN written, and description records start at record 2.
' RecordNumber maps each SSN to its record position; ReadFile rebuilds it through ReIndex, and
' WriteRecord extends it when a new SSN is written. Desc is the single shared buffer: every read
' loads into it, WriteRecord writes from it, and ClearDescVariable resets it to blank defaults.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Partial Module modWriteDesc
	
	' Default variables
	Public Desc As DescV4
	''' <summary>
	''' Second record buffer; within this module only ClearDesc2Variable touches it.
	''' </summary>
	Public Desc2 As DescV4
	
	Public SupportFilePath As String = ""
	Public HelpFilePath As String = ""
	Public TraFileName As String = ""
	Public gblCurrentLine As Integer
	Public arrInputItems As String()
	Public blnDiscrepFormActive As Boolean
	Public blnErrFormActive As Boolean
	Public blnHistTextFormActive As Boolean
	Public blnWebRecFormActive As Boolean
	
	Public arrIgnored As String()
	Public AscFile As String = ""
	Public BaseFtp As String = ""
	Public BaseUrl As String = ""
	Public BbkFile As String = ""
	Public BbkObsFile As String = "" '10-31-19
	Public arrLearn1 As String()
	Public arrLearn2 As String()
	Public blnRestart As Boolean
	Public CSVFile As String = ""
	Public CTFile As String = ""
	Public DesFile As String = ""
	Public DisFile As String = ""
	Public DtCkFile As String = "" '10-31-19
	Public ErrFile As String = "" '10-31-19
	Public gblAgency As String = ""
	Public gblCOP As String = ""
	Public gblCountry As String = ""
	Public gblCounty As String = ""
	Public gblGroup As String = ""
	Public gblHemi1 As String = ""
	Public gblHemi2 As String = ""
	Public gblHorzDatum As String = ""
	Public gblMkCat As String = ""
	Public gblMkMagCode As String = ""
	Public gblMkSetCode As String = ""
	'10-31-19
	Public gblMkStab As String = ""
	Public gblMkType As String = ""
	Public gblPhotoDir As String = ""
	Public gblProjCompDt As String = ""
	Public gblProjStartDt As String = ""
	Public gblProjTitle As String = "" '10-31-19
	Public gblRevision As String = "" '10-31-19
	Public gblState As String = ""
	Public gblUnits As String = ""
	Public gblVClass As String = ""
	Public gblVertDatum As String = ""
	Public gblVOrder As String = ""
	Public gblZone1 As String = ""
	Public gblZone2 As String = ""
	Public gblZone3 As String = ""
	Public gblZone4 As String = ""
	Public gblZone5 As String = ""
	Public GPSFile As String = ""
	Public HdrFile As String = ""
	''' <summary>
	''' Range of SSNs in use, widened by WriteRecord only when a new SSN gets a record.
	''' </summary>
	Public HighSSN As Short
	Public InxFile As String = ""
	''' <summary>
	''' Set by WriteRecord for any nonzero SSN and saved into the header record's BoxScore as four
	''' digits.
	''' </summary>
	Public LastSSN As Integer
	Public LowSSN As Integer
	Public NbrFile As String = ""
	Public POIFile As String = ""
	Public RstObsFile As String = ""
	''' <summary>
	''' Indexes 0 to 9999 are SSNs, and each value is that SSN's 1-based record position in the .des
	''' file, with 0 meaning no record. SSN 0 is tied to record 1, the header.
	''' </summary>
	Public RecordNumber(9999) As Short
	
	
	
	''' <summary>
	''' Loads the record for SSN into Desc through the RecordNumber lookup. intError becomes 0 on
	''' success and 1 when the SSN has no record or I/O fails. It is left unchanged when the file
	''' holds no whole record.
	''' </summary>
	Public Sub ReadRecord(ByVal DesFName As String, ByRef intError As Short, ByVal SSN As Short)
		
		On Error GoTo ReadRecordErr
		'****************************************************
		'Coord descs use these arrays to keep tract of record numbers.
		Dim MyFileLength As Integer
		Dim lngStartup As Integer
		Dim FileNum As Short
		
		lngStartup = Len(Desc)
		' With Option Strict Off, the Double quotient is rounded into an Integer, so a file
		' exactly 3 records long gives 3.
		MyFileLength = FileLen(DesFName) / lngStartup
		
		If MyFileLength > 0 Then
			FileNum = FreeFile
			
			' A nonzero position counts as True, so 0 means the SSN was never indexed.
			If RecordNumber(SSN) Then
				FileOpen(FileNum, DesFName, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, lngStartup)
				FileGet(FileNum, Desc, RecordNumber(SSN))
				FileClose(FileNum)
				intError = 0
			Else
				'Using an flag in case the caller doesn't check for errors
				intError = 1
			End If
		End If
		
		Exit Sub
ReadRecordErr: 
		' Reached on any runtime error, including one raised before the file was opened.
		FileClose(FileNum)
		intError = 1
		'Using an flag in case the caller doesn't check for errors
		
	End Sub
	
	'Parameters to check if file is empty, record number was found
	Public Sub ReadRecPID(ByRef intE As Short, ByVal PointID As String)
		Dim MyFileLength As Integer
		Dim lngStartup As Integer
		Dim FileNum As Short
		Dim x As Integer
		
		On Error GoTo ReadRecordErr
		'File empty
		intE = 1
		
		lngStartup = Len(Desc)
		MyFileLength = FileLen(DesFile) / lngStartup
		
		'Second desc not found
		intE = 2
		' A file holding only the header record has nothing to search, so intE stays 2.
		If MyFileLength > 1 Then
			FileNum = FreeFile
			FileOpen(FileNum, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, lngStartup)
			
			' Record 1 is the header and is skipped. For example, with 4 records and the match in
			' record 3, the loop stops at 3 and leaves record 4 unread.
			For x = 2 To MyFileLength
				FileGet(FileNum, Desc, x)
				If Desc.Pid = PointID Then
					'Desc found
					intE = 0
					Exit For
				End If
			Next x
			FileClose(FileNum)
		End If
		
		' Without a match, Desc still holds the last record scanned, so it is blanked to avoid
		' looking like a hit.
		If intE = 2 Then ClearDescVariable()
		
		Exit Sub
		
ReadRecordErr: 
		FileClose(FileNum)
		intE = 1

	End Sub
	
	''' <summary>
	''' Finds the record nearest to the given DMS position and loads it into Desc when its distance
	''' is below dblMaxDist. Slot 0 of LatR and LonR holds the query point and slots 2 and up hold
	''' the records. DistAZ(0) is then reused as the running minimum. Failures come back as text in
	''' ErrMsg.
	''' </summary>
	Public Sub ReadRecLatLon(ByVal strLat As String, ByVal strLon As String, ByVal dblMaxDist As Double, ByRef ErrMsg As String)
		
		Dim lngStartup As Integer
		Dim MyFileLength As Integer
		Dim FN As Short
		Dim BkAz As Double
		Dim AZ As Double
		Dim x As Integer
		Dim intX As Integer
		Dim LatR() As Double
		Dim LonR() As Double
		Dim DistAZ() As Double
		
		On Error GoTo ReadRecLatLonErr
		ErrMsg = ""
		
		lngStartup = Len(Desc)
		MyFileLength = FileLen(DesFile) / lngStartup
		
		If MyFileLength < 2 Then
			ErrMsg = "File empty"
			GoTo ReadRecLatLonErr
		End If
		
		ReDim LatR(MyFileLength)
		ReDim LonR(MyFileLength)
		ReDim DistAZ(MyFileLength)
		
		If IsValidDMS(strLat, 90) Then
			LatR(0) = DMSToRad(strLat)
		Else
			ErrMsg = "Invalid Latitude"
			GoTo ReadRecLatLonErr
		End If
		If IsValidDMS(strLon, 360) Then
			LonR(0) = DMSToRad(strLon)
		Else
			ErrMsg = "Invalid Longitude"
			GoTo ReadRecLatLonErr
		End If
		
		FN = FreeFile
		FileOpen(FN, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, lngStartup)
		
		For x = 2 To MyFileLength
			FileGet(FN, Desc, x)
			LatR(x) = DMSToRad(Desc.Latitude)
			LonR(x) = DMSToRad(Desc.Longitude)
			' GeoInv2 writes the distance into DistAZ(x). Any message it returns stops the search.
			GeoInv2(LatR(0), LonR(0), LatR(x), LonR(x), AZ, BkAz, DistAZ(x), ErrMsg)
			If ErrMsg <> "" Then GoTo ReadRecLatLonErr
		Next x
		
		' The running minimum starts at 100000, so a record is picked only if its distance is
		' below that. If none is, intX stays 0.
		DistAZ(0) = 100000
		For x = 2 To MyFileLength
			' Zero distances are skipped, so a record at exactly the query point is never chosen.
			' For distances 0, 50 and 20 in records 2, 3 and 4, record 4 is chosen.
			If DistAZ(x) > 0 Then
				If DistAZ(x) < DistAZ(0) Then
					DistAZ(0) = DistAZ(x)
					intX = x
				End If
			End If
		Next x
		
		If intX = 0 Then
			ErrMsg = "Point not found"
		Else
			' The bound is strict, so a distance equal to dblMaxDist is rejected.
			If DistAZ(intX) < dblMaxDist Then
				ClearDescVariable()
				' The file is still open, so the chosen record is read again to replace the last
				' record scanned.
				FileGet(FN, Desc, intX)
			Else
				ErrMsg = "Point not found"
				GoTo ReadRecLatLonErr
			End If
			FileClose(FN)
			Exit Sub
		End If
		
' Also reached by falling through on the "Point not found" path. FileClose() with no arguments
' closes every open file. Err.Description is used only when no message was already set.
ReadRecLatLonErr: 
		FileClose()
		If ErrMsg = "" Then ErrMsg = Err.Description
		
	End Sub
	
	''' <summary>
	''' Writes Desc to the record slot for SSN, appending a new record when the SSN has none. It
	''' then stamps LastSSN into the header record. blnNewDesc reports whether a slot was added.
	''' </summary>
	Public Sub WriteRecord(ByVal DesFName As String, ByVal SSN As Integer, ByRef blnNewDesc As Boolean, ByRef ErrMsg As String)
		'****************************************************
		Dim RecNum As Integer
		
		On Error GoTo WriteRecordErr
		ErrMsg = ""
		
		If SSN Then LastSSN = SSN
		
		' RecordNumber ends at 9999, so a larger SSN would fall outside the array.
		If SSN > 9999 Then
			ErrMsg = "SSN greater than 9999"
			Exit Sub
		End If
		
		' The buffer's own SSNum must be non-blank even though the slot comes from the SSN
		' parameter.
		If Trim(RemNull(Desc.SSNum)) = "" Then
			ErrMsg = "SSN not specified"
			Exit Sub
		End If
		
		Dim FileNum As Short
		Dim lngStartup As Integer
		lngStartup = Len(Desc)
		FileNum = FreeFile
		FileOpen(FileNum, DesFName, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, lngStartup)
		
		' RecNum is the count of whole records already in the file, or 0 for an empty file.
		If LOF(FileNum) >= lngStartup Then RecNum = LOF(FileNum) / lngStartup
		
		' SSN 0 always maps to record 1, so writing it overwrites the header.
		If SSN = 0 Then RecordNumber(0) = 1
		
		If RecordNumber(SSN) = 0 Then
			' The new SSN is appended after the last record; for a file of 5 records, SSN 12 gets
			' record 6.
			RecordNumber(SSN) = RecNum + 1
			If LowSSN > SSN Then LowSSN = SSN
			If HighSSN < SSN Then HighSSN = SSN
			blnNewDesc = True
		Else
			blnNewDesc = False
		End If
		' Formats the application version as two-digit major and minor parts, so version 2.5 gives
		' "02.05".
		Desc.FileVersion = Fmt(My.Application.Info.Version.Major, "00") & "." & Fmt(My.Application.Info.Version.Minor, "00")
		Desc.EndOfRecMkr = "@"
		FilePut(FileNum, Desc, RecordNumber(SSN))
		' Reading the header into Desc replaces the buffer, so after this call Desc holds record
		' 1, not the record just written.
		FileGet(FileNum, Desc, 1)
		' LastSSN is padded to four digits, so 37 is stored as "0037".
		Desc.BoxScore = LastSSN.ToString("0000")
		FilePut(FileNum, Desc, 1)
		FileClose(FileNum)
		Exit Sub
		
WriteRecordErr: 
		FileClose(FileNum)
		ErrMsg = "Could not write to .des file!"
		
	End Sub
	
	''' <summary>
	''' Checks that the .des file is a whole number of records, then rebuilds the SSN index through
	''' ReIndex. Errors are appended to ErrMsg after any text ReIndex put there.
	''' </summary>
	Public Sub ReadFile(ByVal DesFName As String, ByRef ErrMsg As String)
		'*****************************************************************
		
		On Error GoTo ReadFileErr
		Dim lngStartup As Integer
		
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
		
		' Clears every SSN mapping so entries from a file opened earlier do not remain.
		Array.Clear(RecordNumber, 0, RecordNumber.Length)
		lngStartup = Len(Desc)
		
		' A leftover partial record means the file cannot be split into DescV4 records.
		If (FileLen(DesFName) Mod lngStartup) <> 0 Then
			ErrMsg = "The .des file appears corrupted."
			System.Windows.Forms.Cursor.Current = Cursors.Default
			Exit Sub
		End If
		
		ReIndex(DesFName, ErrMsg)
		
		System.Windows.Forms.Cursor.Current = Cursors.Default
		' Hides the progress bar on frmMain once indexing is done.
		frmMain.PB.Visible = False
		
		Exit Sub
		
ReadFileErr: 
		FileClose()
		System.Windows.Forms.Cursor.Current = Cursors.Default
		frmMain.PB.Visible = False
		ErrMsg = ErrMsg & " " & Err.Description
	End Sub
	
	''' <summary>
	''' Resets every field of Desc to blank, except for the ones set below. EndOfRecMkr is set to
	''' "@", FileVersion to the current application version and FileRevision to gblRevision
	''' formatted as "00". ReadRecPID and ReadRecLatLon call it to empty the buffer.
	''' </summary>
	Public Sub ClearDescVariable()
		
		With Desc
			.AccScaled = ""
			.AliasName = ""
			.Application = ""
			.BoxScore = ""
			.Condition = ""
			.CorrNE = ""
			.CorrSn = ""
			.CORSID = ""
			.Country = ""
			.County = ""
			.DeflecYr = ""
			.DescriptiveText = ""
			.DescSource = ""
			.Designation = ""
			.Discrepancy = ""
			.DiscrepRun = ""
			.DRCode = ""
			.DynHt = ""
			.EAdjAgcy = ""
			.EAdjDt = ""
			.EClass = ""
			.EDatum = ""
			.EEpoch = ""
			.EHt = ""
			.EhtUnit = ""
			.EndOfRecMkr = "@"
			.EOrder = ""
			.Epoch = ""
			.ESource = ""
			.ETech = ""
			.FileVersion = Fmt(My.Application.Info.Version.Major, "00") & "." & Fmt(My.Application.Info.Version.Minor, "00")
			.FileRevision = Fmt(gblRevision, "00")
			.FmtFlag = ""
			.Future6 = ""
			.Future7 = ""
			.Future8 = ""
			.GHt = ""
			.GModel = ""
			.GPSObsEndDt = ""
			.GPSObsStartDt = ""
			.GravSigma = ""
			.GSource = ""
			.HAdjAgcy = ""
			.HAdjDate = ""
			.Hardware = ""
			.HClass = ""
			.HDat = ""
			.HDatSuf = ""
			.Hemi1 = ""
			.Hemi2 = ""
			.HEpoch = ""
			.HistoricalText = ""
			.HObsChk = ""
			.HOrder = ""
			.HSource = ""
			.HTech = ""
			.Laplace = ""
			.Latitude = ""
			.Lat27 = ""
			.LoadThisDesc = ""
			.LogoAgcyCode = ""
			.Longitude = ""
			.Lon27 = ""
			.LRADist = ""
			.LRAEast = ""
			.LRAEllip = ""
			.LRAHorz = ""
			.LRANorth = ""
			.ModGrav = ""
			.MonAgcySymbol = ""
			.MonCOP = ""
			.MonDate = ""
			.NeighborRun = ""
			.NGVD29HtM = ""
			.NRAEast = ""
			.NRAEllip = ""
			.NRADist = ""
			.NRAh = ""
			.NRAHorz = ""
			.NRANorth = ""
			.ObsGrav = ""
			.OHt = ""
			.OGHt = ""
			.OHC = ""
			.OhtUnit = ""
			.OrigBMDest = ""
			.OrthoEpoch = ""
			.OrthoGModel = ""
			.Pack = ""
			.Photo = ""
			.Pid = ""
			.Quad = ""
			.QuadMapYr = ""
			.RcvrAgcySymbol = ""
			.RcvrCOP = ""
			.RcvrDate = ""
			.RecCode = ""
			.RecFileName = ""
			.RecHistory = ""
			.Restart = ""
			.RFP = ""
			.RFPHeight = ""
			.RFPUnits = ""
			.RPDepth = ""
			.RPUnits = ""
			.RstDesig = ""
			.RstPid = ""
			.Satellite = ""
			.SatRptDt = ""
			.SetCond = ""
			.SlDepthUnits = ""
			.SleeveDepth = ""
			.Software = ""
			.SPCSZone1 = ""
			.SPCSZone2 = ""
			.SPCSZone3 = ""
			.SPCSZone4 = ""
			.SPCSZone5 = ""
			.SpecCS = ""
			.SpecialStatus = ""
			.SpellCheck = ""
			.SSNum = ""
			.StabOver = ""
			.Stamping = ""
			.State = ""
			.SubmitEmail = ""
			.SubmitName = ""
			.Subsidence = ""
			.Supersede = ""
			.SurfCat = ""
			.SurfMag = ""
			.SurfMkr = ""
			.SurfSet = ""
			.SurfSetPhrase = ""
			.Trans = ""
			.UdgCat = ""
			.UdgMag = ""
			.UdgMkr = ""
			.UdgSet = ""
			.UdgSetDate = ""
			.UdgStab = ""
			.UdgStamp = ""
			.UID = ""
			.VAdjAgcy = ""
			.VAdjDt = ""
			.VClass = ""
			.VDatum = ""
			.VEpoch = ""
			.VMNum = ""
			.VMNum2 = ""
			.VMNum3 = ""
			.VMNum4 = ""
			.VObsChk = ""
			.VObsDt = ""
			.VOrder = ""
			.VSource = ""
			.VTech = ""
		End With
		
	End Sub
	
	''' <summary>
	''' Gives Desc2 the same reset as ClearDescVariable gives Desc, with the same "@" marker,
	''' version and revision values.
	''' </summary>
	Public Sub ClearDesc2Variable()
		
		With Desc2
			.AccScaled = ""
			.AliasName = ""
			.Application = ""
			.BoxScore = ""
			.Condition = ""
			.CorrNE = ""
			.CorrSn = ""
			.CORSID = ""
			.Country = ""
			.County = ""
			.DeflecYr = ""
			.DescriptiveText = ""
			.DescSource = ""
			.Designation = ""
			.Discrepancy = ""
			.DiscrepRun = ""
			.DRCode = ""
			.DynHt = ""
			.EAdjAgcy = ""
			.EAdjDt = ""
			.EClass = ""
			.EDatum = ""
			.EEpoch = ""
			.EHt = ""
			.EhtUnit = ""
			.EndOfRecMkr = "@"
			.EOrder = ""
			.Epoch = ""
			.ESource = ""
			.ETech = ""
			.FileVersion = Fmt(My.Application.Info.Version.Major, "00") & "." & Fmt(My.Application.Info.Version.Minor, "00")
			.FileRevision = Fmt(gblRevision, "00")
			.FmtFlag = ""
			.Future6 = ""
			.Future7 = ""
			.Future8 = ""
			.GHt = ""
			.GModel = ""
			.GPSObsEndDt = ""
			.GPSObsStartDt = ""
			.GravSigma = ""
			.GSource = ""
			.HAdjAgcy = ""
			.HAdjDate = ""
			.HClass = ""
			.Hardware = ""
			.HDat = ""
			.HDatSuf = ""
			.Hemi1 = ""
			.Hemi2 = ""
			.HEpoch = ""
			.HistoricalText = ""
			.HObsChk = ""
			.HOrder = ""
			.HSource = ""
			.HTech = ""
			.Laplace = ""
			.Latitude = ""
			.Lat27 = ""
			.LoadThisDesc = ""
			.LogoAgcyCode = ""
			.Longitude = ""
			.Lon27 = ""
			.LRADist = ""
			.LRAEast = ""
			.LRAEllip = ""
			.LRAHorz = ""
			.LRANorth = ""
			.ModGrav = ""
			.MonAgcySymbol = ""
			.MonCOP = ""
			.MonDate = ""
			.NeighborRun = ""
			.NGVD29HtM = ""
			.NRADist = ""
			.NRAh = ""
			.NRAHorz = ""
			.NRAEast = ""
			.NRAEllip = ""
			.NRANorth = ""
			.ObsGrav = ""
			.OGHt = ""
			.OHC = ""
			.OHt = ""
			.OhtUnit = ""
			.OrigBMDest = ""
			.OrthoEpoch = ""
			.OrthoGModel = ""
			.Pack = ""
			.Photo = ""
			.Pid = ""
			.Quad = ""
			.QuadMapYr = ""
			.RcvrAgcySymbol = ""
			.RcvrCOP = ""
			.RcvrDate = ""
			.RecCode = ""
			.RecFileName = ""
			.RecHistory = ""
			.Restart = ""
			.RFP = ""
			.RFPHeight = ""
			.RFPUnits = ""
			.RPDepth = ""
			.RPUnits = ""
			.RstDesig = ""
			.RstPid = ""
			.Satellite = ""
			.SatRptDt = ""
			.SetCond = ""
			.SlDepthUnits = ""
			.SleeveDepth = ""
			.Software = ""
			.SPCSZone1 = ""
			.SPCSZone2 = ""
			.SPCSZone3 = ""
			.SPCSZone4 = ""
			.SPCSZone5 = ""
			.SpecCS = ""
			.SpecialStatus = ""
			.SpellCheck = ""
			.SSNum = ""
			.StabOver = ""
			.Stamping = ""
			.State = ""
			.SubmitEmail = ""
			.SubmitName = ""
			.Subsidence = ""
			.Supersede = ""
			.SurfCat = ""
			.SurfMag = ""
			.SurfMkr = ""
			.SurfSet = ""
			.SurfSetPhrase = ""
			.Trans = ""
			.UdgCat = ""
			.UdgMag = ""
			.UdgMkr = ""
			.UdgSet = ""
			.UdgSetDate = ""
			.UdgStab = ""
			.UdgStamp = ""
			.UID = ""
			.VAdjAgcy = ""
			.VAdjDt = ""
			.VClass = ""
			.VDatum = ""
			.VEpoch = ""
			.VMNum = ""
			.VMNum2 = ""
			.VMNum3 = ""
			.VMNum4 = ""
			.VObsChk = ""
			.VObsDt = ""
			.VOrder = ""
			.VSource = ""
			.VTech = ""
		End With
		
	End Sub

End Module
