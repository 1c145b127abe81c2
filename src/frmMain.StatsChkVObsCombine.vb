' Partial frmMain menu handlers build a statistics report from the observation file, check
' vertical observations with optional Unix conversion, join raw level files, and compute LVL_DH
' between chosen bench marks. Two helpers close forms by caption and reload rod or instrument data
' after an edit. The handlers share form-level state: the file paths BbkObsFile, SttFile, ErrFile
' and RstObsFile, and the StadiaFactor, RodFactor, DesEl, Des and Grav data. Most handlers end in
' ViewFile. Their error paths close all open files, then log through SaveErrorInfo.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports FSO = Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports Microsoft.VisualBasic.Devices
Imports System.Security.Permissions

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	'Keep - Statistics for .HGZ file
	Private Sub mnuCreateStats_Click(sender As Object, e As EventArgs) Handles mnuCreateStats.Click
		Dim TotBsight As Double
		Dim TotDays As Short
		Dim DistKm As Double
		Dim DistM As Double
		Dim TotFsight As Double
		Dim AvgDistKm As Double
		Dim Bx As Short
		Dim NumRuns As Short
		Dim TotalRuns As Double
		Dim SumTime As Double
		Dim SumSetups As Integer
		' One-based list of formatted running lines; element 0 stays empty from the ReDim and is
		' skipped by the print loop.
		Dim SetupBDist() As String
		Dim BsumDist As Double
		Dim DeltaT As Double
		Dim EndTemp As Double
		Dim EndHr As Double
		Dim CErrDesc As String = ""
		Dim InFile As Short
		Dim OutFile As Short
		Dim FsumDist As Double
		Dim FromSpsn As Short
		Dim RunTime As Double
		Dim InstInfo As String = ""
		Dim Ssn As String = ""
		Dim BbkNu As String = ""
		Dim InstSerialNu As String = ""
		Dim Barcode As String = ""
		Dim RodSerialNu As String = ""
		Dim Setups As Integer
		Dim Config As String = ""
		Dim StartTemp As Double
		Dim StartHr As Double
		Dim SvyType As String = ""
		Dim CurDate As Date
		Dim Weather As String = ""
		Dim ToSpsn As Short
		Dim DistCode As String = ""

		ReDim SetupBDist(0)

		On Error GoTo ErrHnd

		' FileClose() in the handler closes every file opened with FileOpen, so a failure opening
		' the output still releases the input.
		InFile = CShort(FreeFile())
		FileOpen(InFile, BbkObsFile, OpenMode.Input)
		OutFile = CShort(FreeFile())
		FileOpen(OutFile, SttFile, OpenMode.Output)

		'Put header information in .STT file
		Do Until EOF(InFile)
			Barcode = LineInput(InFile)
			If Mid(Barcode, 8, 2) = "11" Then
				' Centres the title in 80 columns, e.g. a 30-character title gives TAB(25); CShort
				' rounds halves to even, so 31 characters gives TAB(24).
				Print(OutFile, TAB(CShort((80 - Len(Trim(Mid(Barcode, 11)))) / 2)))
				PrintLine(OutFile, Trim(Mid(Barcode, 11)))
			End If
			If Mid(Barcode, 8, 2) = "12" Then
				Print(OutFile, TAB(CShort((80 - Len(Trim(Mid(Barcode, 11)))) / 2)))
				PrintLine(OutFile, Trim(Mid(Barcode, 11)))
				PrintLine(OutFile, "")
			End If
			If Mid(Barcode, 8, 2) = "40" Then
				' The YYMMDD field is reordered to month/day/year and parsed with the invariant
				' culture, so the result does not depend on the user's regional settings.
				CurDate = DateTime.Parse(Mid(Barcode, 13, 2) & "/" & Mid(Barcode, 15, 2) & "/" & _
					Mid(Barcode, 11, 2), System.Globalization.CultureInfo.InvariantCulture)
				GetInstData(Mid(Barcode, 20, 8), InstInfo, CurDate, CErrDesc)
				' The stadia factor from the instrument record is used to convert later 41
				' records, so a 40 record must precede them; otherwise the previous value is used.
				StadiaFactor(0) = Val(Mid(InstInfo, 78, 3))
			End If

			If Mid(Barcode, 8, 2) = "41" Then
				NumRuns = NumRuns + 1
				'Stat the instrument and rod number
				RodSerialNu = Mid(Barcode, 11, 6)
				FromSpsn = CShort(Val(Mid(Barcode, 17, 4)))
				ToSpsn = CShort(Val(Mid(Barcode, 21, 4)))
				' Times become decimal hours, e.g. hour 09 and minute 30 give 9.5.
				StartHr = Val(Mid(Barcode, 26, 2)) + Val(Mid(Barcode, 28, 2)) / 60
				EndHr = Val(Mid(Barcode, 30, 2)) + Val(Mid(Barcode, 32, 2)) / 60
				RunTime = EndHr - StartHr
				StartTemp = Val(Mid(Barcode, 35, 4))
				EndTemp = Val(Mid(Barcode, 39, 4))
				DistCode = Mid(Barcode, 43, 1)
				SvyType = Mid(Barcode, 44, 1)
				Setups = CInt(Val(Mid(Barcode, 45, 3)))
				SumSetups += Setups
				DeltaT = Val(Mid(Barcode, 68, 10))
				InstSerialNu = Mid(Barcode, 78, 3)

				' Days are counted as changes between consecutive runnings in columns 11-16, not
				' as distinct values, so runnings of one day must be adjacent.
				If RodSerialNu <> BbkNu Then
					TotDays += 1      'Stat the number of days
					BbkNu = RodSerialNu
				End If

				' Only runnings with both times contribute time and distance; otherwise the line
				' below reuses DistM and AvgDistKm from the last running that had them.
				If Trim(Mid(Barcode, 26, 4)) <> "" And Trim(Mid(Barcode, 30, 4)) <> "" Then
					SumTime = SumTime + (Val(Mid(Barcode, 30, 2)) + _
						 Val(Mid(Barcode, 32, 2)) / 60) - (Val(Mid(Barcode, 26, 2)) + _
						 Val(Mid(Barcode, 28, 2)) / 60)
					Config = Mid(Barcode, 48, 1)
					BsumDist = Val(Mid(Barcode, 49, 5)) / 10
					FsumDist = Val(Mid(Barcode, 54, 5)) / 10
					If Mid(Barcode, 59, 2) = "KM" Then
						' Each sight total is the field times 500 m, so a field of 12 gives 6000 +
						' 6000 = 12000 m.
						TotBsight = Val(Mid(Barcode, 61, 5)) * 500
						TotFsight = TotBsight
					Else
						' Stadia sums arrive in tenths. E.g. 1234 with StadiaFactor 100 and
						' RodFactor 2 gives 123.4 × 100 / 2 = 6170 m. Config H doubles this, and
						' any other config keeps the previous totals.
						If Config = "F" Then
							TotBsight = BsumDist * StadiaFactor(0) / RodFactor
							TotFsight = FsumDist * StadiaFactor(0) / RodFactor
						ElseIf Config = "H" Then
							TotBsight = BsumDist * 2 * StadiaFactor(0) / RodFactor
							TotFsight = FsumDist * 2 * StadiaFactor(0) / RodFactor
						End If
					End If
					' TotalRuns accumulates metres; it feeds every total and rate printed below.
					TotalRuns = TotalRuns + TotBsight + TotFsight
					DistKm = DistKm + (TotBsight + TotFsight) / 1000
					DistM = TotBsight + TotFsight
					' A zero or negative run time leaves AvgDistKm at its previous value.
					If RunTime > 0 Then
						AvgDistKm = DistM / 1000 / RunTime
					End If
				End If
				Bx = Bx + 1
				ReDim Preserve SetupBDist(Bx)
				SetupBDist(Bx) = " " & RodSerialNu & " " & HrToHM(StartHr) & " " & _
					 HrToHM(EndHr) & HrToHM(EndHr - StartHr) & " " & _
					 Format(FromSpsn, "0000") & " " & Format(ToSpsn, "0000") & " " & _
					 Fmt(StartTemp, "##0.0") & " " & Fmt(EndTemp, "##0.0") & " " & _
					 DistCode & " " & SvyType & Fmt(Setups, "##0") & " " & _
					 Format(DistM / 1000, "0.00") & " " & Fmt(DeltaT, "###0.00000") & " " & _
					 InstSerialNu & " " & Format(AvgDistKm, "0.00")
			End If
		Loop

		SortStringList(SetupBDist, CShort(2))       'sort from column 2 to end of line

		' Only SumTime is guarded; with no 41 records, NumRuns, SumSetups and TotDays are zero and
		' the Double divisions below do not raise.
		If SumTime = 0 Then SumTime = 1 'Prevent Divide by Zero Errors
		PrintLine(OutFile, "Total No. Runnings:    " & NumRuns.ToString)

		PrintLine(OutFile, "Total Distance (km):   " & Format(TotalRuns / 1000, "##0.00"))
		PrintLine(OutFile, "Avg Running Dist (km): " & Format(TotalRuns / 1000 / NumRuns, "0.00"))
		' Each setup has one backsight and one foresight, hence 2 × setups, e.g. 12000 m over 30
		' setups prints 200.0.
		PrintLine(OutFile, "Avg Sight Dist (m):    " & Format(TotalRuns / (2 * SumSetups), _
			 "#0.0"))
		PrintLine(OutFile, "Total Time (Hr.):      " & Format(SumTime, "###0.0"))
		PrintLine(OutFile, "Total Time (Days):     " & TotDays.ToString)
		PrintLine(OutFile, "Setups/Hour:           " & Format(SumSetups / SumTime, "#0"))
		PrintLine(OutFile, "Kilometers/Hour:       " & Format(TotalRuns / SumTime / 1000, _
			 "#0.00"))
		PrintLine(OutFile, "Kilometers/Day:        " & Format(TotalRuns / 1000 / TotDays, _
			 "#0.0"))
		PrintLine(OutFile, "---------------------------------- Runnings ----------------------------------")
		PrintLine(OutFile, " Date   Start End   Run  From To   Start  End         Dist   " &
			 "Delta Ht")
		PrintLine(OutFile, " YYMMDD Time  Time  Time SPSN SPSN  Temp  Temp W S Su (km)   " &
			 "(Meters) Obs KPH")

		'Print the setup sorted benchmark distance
		For Bx = 1 To UBound(SetupBDist)
			PrintLine(OutFile, SetupBDist(Bx))
		Next

		'Close output file & view
		FileClose(InFile, OutFile)
		ViewFile(SttFile, True, 0, "Statistics", "P", False, False, False)

		Exit Sub

ErrHnd:
		FileClose()
		MsgBox(Err.Description, MsgBoxStyle.Critical, "Statistics")
		SaveErrorInfo(Err.Description, CErrDesc, Name, "mnuCreateStats.Click")

	End Sub

	Private Sub mnuChkVObs_Click(sender As Object, e As EventArgs) Handles mnuChkVObs.Click

		Dim MsgVal As Short
		Dim mbNGSHQ As Boolean
		Dim BbkCreatedMsg As String = ""
		Dim DosName As String = ""
		Dim ErrCount As Integer
		Dim WarnCount As Integer
		Dim SetupCount As Integer

		On Error GoTo ErrHnd

		MsgVal = CShort(MsgBox("Do you work in Northfield Headquarters?", _
			 MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Check D-File"))

		' The default button is No.
		If MsgVal = MsgBoxResult.Yes Then
			mbNGSHQ = True
		Else
			mbNGSHQ = False
		End If

		' ChkVertObs fills the three counters by reference and writes the error file viewed next.
		ChkVertObs(ErrCount, WarnCount, SetupCount, mbNGSHQ)
		MsgBox("File checking complete." & vbCrLf & ErrCount.ToString & " " & _
			 "errors." & vbCrLf & WarnCount.ToString & " warnings.", MsgBoxStyle.OkOnly, _
			 "Check .hgz File")
		ViewFile(ErrFile, True, 0, "Errors and Warnings", "P", False, False, False)

		' Conversion needs zero errors, but warnings are allowed; BbkObsFile takes precedence over
		' RstObsFile.
		If ErrCount = 0 And MsgVal = MsgBoxResult.Yes Then
			If BbkObsFile <> "" Then
				DOSToUnix(BbkObsFile, DosName)
				' Whatever DOSToUnix returns in DosName replaces the default message.
				If DosName <> "" Then
					BbkCreatedMsg = DosName
				Else
					BbkCreatedMsg = ".hgz file converted to Unix."
				End If
			ElseIf RstObsFile <> "" Then
				DOSToUnix(RstObsFile, DosName)
				If DosName <> "" Then
					BbkCreatedMsg = DosName
				Else
					BbkCreatedMsg = ".hgz88 file converted to Unix."
				End If
			End If
			If BbkCreatedMsg <> "" Then
				MsgBox(BbkCreatedMsg)
			End If

		End If

		Exit Sub

ErrHnd:
		FileClose()
		MsgBox(Err.Description & vbCrLf & DosName, MsgBoxStyle.Exclamation, "Check VObs")
		SaveErrorInfo(Err.Description, DosName, Name, "mnuChkVObs.Click")

	End Sub

	Private Sub mnuCombine_Click(sender As Object, e As EventArgs) Handles mnuCombine.Click

		Dim EditFile As Short
		Dim DataFile() As String
		Dim MsgText As String = ""
		Dim LineText As String = ""
		Dim Response As Short
		Dim FileCount As Short
		Dim CtrC, CtrF As Short
		Dim NewFile As String = ""
		Dim sDataFileType As String = ""
		Dim CurrDataFile As String = ""
		' The output is built in this temporary file and renamed at the end, so the target appears
		' only after every input has been copied.
		Dim TmpLvl As String = gblAppDataFolder & "tempcomlev.tmp"

		On Error GoTo ErrHnd

		CurrDataFile = GetSetting(My.Application.Info.Title, "Settings", _
			"BbkDirectory", "c:\")

		'**Dialog screen to get the observation file(s)**
		With OFD1
			.Title = "Select Raw Level Files to Combine"
			.Multiselect = True
			.InitialDirectory = CurrDataFile
			.Filter = "Raw Files|*.dat;*.dgs;*.gsi;*.gre;*.lev;*.raw;*.txt;*.lvl"
			If .ShowDialog = DialogResult.Cancel Then Exit Sub
		End With

		DataFile = OFD1.FileNames
		' The first selected file's extension sets the save filter, default name and saved
		' RawFileType; the other files are joined whatever their extension.
		sDataFileType = Path.GetExtension(DataFile(0))

		With SFD1                           ' Save File Dialog; open save screen
			.InitialDirectory = CurrDataFile
			.Filter = "(*" & sDataFileType & ")|*" & sDataFileType
			' For example, accession A12 with .lvl gives lA12all.lvl.
			.FileName = "l" & GetSetting(My.Application.Info.Title, "Settings", _
				"Accession", "") & "all" & Replace(sDataFileType, "*", "")
			.Title = "Combine Raw Files"
			.DefaultExt = Replace(sDataFileType, "*", "")
			If .ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
		End With

		NewFile = SFD1.FileName
		SaveSetting(My.Application.Info.Title, "Settings", "RawFileType", _
			Replace(sDataFileType, "*", ""))

		If File.Exists(NewFile) Then
			MsgText += "FILE EXISTS." & vbLf
			MsgText += "DO YOU WANT TO OVERWRITE IT?"
			Response = CShort(MsgBox(MsgText, MsgBoxStyle.Question Or _
				 MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2))
			If Response = vbNo Then
				Exit Sub      ' Go back.
			Else    ' User chose Yes.
				FileIO.FileSystem.DeleteFile(NewFile, _
					 Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
					 Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
			End If
		End If

		' LineText names the current stage so the error handler can say which step failed.
		LineText = "Unable to write to program directory!"
		EditFile = CShort(FreeFile())

		FileOpen(EditFile, TmpLvl, OpenMode.Output)

		LineText = "Unable to open files for merging!"
		CtrF = CShort(FreeFile())

		' A single handle number is reused, which works because each input is closed before the
		' next opens.
		For CtrC = 0 To UBound(DataFile)
			FileOpen(CtrF, DataFile(CtrC), OpenMode.Input)

			Do Until EOF(CtrF)
				' sDataFileType is reused as the line buffer; its extension is no longer needed.
				sDataFileType = LineInput(CtrF)
				PrintLine(EditFile, sDataFileType)
			Loop
			FileClose(CtrF)
			FileCount += CShort(1)
		Next

		FileClose(EditFile)

		' Rename fails if the target exists, so any file there is removed first.
		If File.Exists(NewFile) Then
			Kill(NewFile)
		End If

		Rename(TmpLvl, NewFile)

		MsgBox(FileCount.ToString & " files combined.", MsgBoxStyle.OkOnly, My.Application.Info.Title)

		Exit Sub

ErrHnd:
		FileClose()
		MsgBox(Err.Description & vbCrLf & LineText, MsgBoxStyle.Critical, _
			 "Combine")
		SaveErrorInfo(Err.Description, LineText, Name, "mnuCombine.Click")

	End Sub

	Private Sub mnuCompLvlDh_Click(sender As Object, e As EventArgs) Handles mnuCompLvlDh.Click

		'Computed LVL_DH for all points

		Dim DataPts() As String
		Dim LvlDhVal As Single
		Dim Y As Short
		Dim NewFrom As Short
		Dim NewTo As Short
		Dim SeaDifference As Single
		Dim OrthoDiff As Single
		Dim Ctr As Short
		Dim FromPoints As String = ""
		Dim ReportItem As String = ""
		Dim ValidPoints As String = ""

		On Error GoTo ErrHnd

		FromPoints = "SSN   DESIGNATION                     GRAV(mg)  PUB ELEV(m)" & _
			 vbCrLf & vbCrLf
		' Only points with both a published elevation and gravity are offered, and their SSNs
		' become the default input.
		For Ctr = LowSSN To HighPt                      'for any published data
			If Trim(DesEl(Ctr)) <> "" And Trim(Grav(Ctr)) <> "" Then
				FromPoints = FromPoints & Format(Ctr, "0000") & "  " & _
					 Fmt3(Des(Ctr), 30) & "  "
				FromPoints = FromPoints & Grav(Ctr) & "  " & DesEl(Ctr) & vbCrLf
				ValidPoints = ValidPoints & Ctr.ToString & " "
			End If
		Next

		If ValidPoints = "" Then
			MsgBox("No bench marks with published elevations and gravity were found.", MsgBoxStyle.Exclamation)
			Exit Sub
		End If

		ValidPoints = Trim(ValidPoints)

		ViewFile(FromPoints, False, 0, "Published BMs", "P", False, False, False)
		FromPoints = InputBox("Enter the SSNs in the order to be leveled:", _
			 "Compute LVL_DH", ValidPoints)

		' Closes the viewer opened above by matching its caption.
		UnloadByCaption("Published BMs")

		If FromPoints = "" Then Exit Sub

		ReportItem = "FROM" & Space(33) & "TO" & Space(35) & "HT DIFF(m)  "
		ReportItem += "ORTHO(mm)  LVL_DH(m)" & vbCrLf & vbCrLf

		' Split works on single spaces, and an empty entry would become SSN 0 through Val.
		RemSpaces(FromPoints)

		DataPts = Split(FromPoints, " ")

		' Consecutive SSNs form pairs, e.g. "12 15 20" gives 12→15 and 15→20; a single SSN
		' produces no rows.
		For Y = LBound(DataPts) To UBound(DataPts)
			If Y < UBound(DataPts) Then
				NewFrom = CShort(Val(DataPts(Y)))
				NewTo = CShort(Val(DataPts(Y + 1)))
				SeaDifference =
					 CSng(Val(DesEl(NewTo)) - Val(DesEl(NewFrom)))
				LvlDhVal = CSng(LvlDh(NewFrom, NewTo))
				' The computed difference minus the published one, shown in mm, e.g. 1.23500 −
				' 1.23450 prints 0.50.
				OrthoDiff = LvlDhVal - SeaDifference
				ReportItem = ReportItem & Format(NewFrom, "0000") & " "
				ReportItem = ReportItem & Fmt3(Des(NewFrom), 30) & "  "
				ReportItem = ReportItem & Format(NewTo, "0000") & " "
				ReportItem = ReportItem & Fmt3(Des(NewTo), 30) & "  "
				ReportItem = ReportItem & Fmt(SeaDifference, "###0.00000") & "   "
				ReportItem = ReportItem & Fmt(OrthoDiff * 1000, "##0.00") & "   "
				ReportItem = ReportItem & Fmt(LvlDhVal, "###0.00000") & vbCrLf
			End If
		Next

		ViewFile(ReportItem, False, 0, "LVL_DH", "P", False, False, False)

		Exit Sub

ErrHnd:
		FileClose()
		MsgBox(Err.Description)
		SaveErrorInfo(Err.Description, "", Name, "mnuCompLvlDh.Click")

	End Sub

	''' <summary>
	''' Walks backwards because Close removes the form from OpenForms and shifts later indices; On
	''' Error Resume Next ignores any form that fails to close.
	''' </summary>
	Public Sub UnloadByCaption(ByRef strCaption As String)
		On Error Resume Next
		Dim FormIdx As Short
		For FormIdx = My.Application.OpenForms.Count - 1 To 0 Step -1
			If My.Application.OpenForms(FormIdx).Text = strCaption Then
				My.Application.OpenForms(FormIdx).Close()
			End If
		Next
	End Sub

	Public Sub UpdateFiles()

		Dim CerrDesc As String = ""
		Dim ErrFile As String = ""

		On Error GoTo ErrHnd

		Dim EditFile As Short

		' After rods.dat or inst.dat is edited, the matching loader is called with empty
		' arguments; any message it returns in CerrDesc is sent to the handler.
		If (LCase(frmEdit.EditFileName) = LCase(SupportFilePath & "rods.dat")) Then
			GetRodData(0, 0, "", CerrDesc)
		ElseIf (LCase(frmEdit.EditFileName) = LCase(SupportFilePath & "inst.dat")) Then
			GetInstData("0", "", Nothing, CerrDesc)
		End If

		If CerrDesc <> "" Then GoTo ErrHnd

		If LCase(Strings.Right(frmEdit.EditFileName, 3)) = "lvl" Then

			' For example, survey.lvl maps to survey_lvl.err; the file is overwritten with the
			' editor's error text only if it already exists.
			ErrFile = Strings.Left(frmEdit.EditFileName, Len(frmEdit.EditFileName) - 4) & "_lvl.err"

			If My.Computer.FileSystem.FileExists(ErrFile) Then
				EditFile = CShort(FreeFile())
				FileOpen(EditFile, ErrFile, OpenMode.Output)
				Print(EditFile, frmlvlEditor.txtViewError.Text)
				' FileClose() with no arguments closes all open files, not only EditFile.
				FileClose()
			End If

		End If

		Exit Sub

ErrHnd:
		FileClose()
		MsgBox(CerrDesc & vbCrLf & Err.Description, , "Update Files")
		SaveErrorInfo(Err.Description, CerrDesc, Name, "UpdateFiles")

	End Sub

	Private Sub mnuCompSun_Click(sender As Object, e As EventArgs) Handles mnuCompSun.Click

		' Show is modeless, so the main form stays usable.
		frmSunPos.Show()

	End Sub

End Class
