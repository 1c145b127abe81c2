' Prints the form's menu items and rewrites a level file with predicted temperature values.
' PredictTemps copies the file to a backup and buffers the lines of each B record through its E
' record. It passes that pair's positions, temperatures, times and zones to Predict, then writes
' the buffered lines back with the two results placed in fixed columns. Menu handlers either pass
' a file path to PrintFile or build a line array for PrintDoc. PrintDoc chooses the font and
' orientation from the longest line, copies the lines into the shared arrPrint and starts the job.
' PD_BeginPrint resets the shared line cursor and page count, and PD_PrintPage draws one page per
' call, moving that cursor forward until the last line.
Option Strict Off
Option Explicit On

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	'Print variables
	'Report header - lines will be centered on page
    Private Sub PredictTemps(ByRef LvlFile As String, ByRef NumErrors As Short, ByRef ErrMsg As String)
        ' Rewrites LvlFile in place. Each group from a B line to an E line is held in memory, the
        ' group's values are fed to Predict, and its two results are written into the group's B,
        ' D, S and E lines before the group is output.
        Dim PrevTemp As Double
        Dim PrevTime As Double
        'True = merge SS into BB
        Dim bMrgSS2BB As Boolean
        Dim LabelError As Boolean
        ' GetPathFileDir supplies InptDir and FileRoot, which build the backup name next to the
        ' original file.
        Dim OldSuffix As String = "", OldFile As String = "", AbrvDir As String = "", InptDir As String = "", FileRoot As String = ""

        Dim iBasicZone As Short, iSstZone As Short, iBasicLine As Short, iSstLine As Short
        Dim iSsnum As Short, iBasicNum As Short, TodayDateSerial As Date
        Dim dBasicSecs As Double, dSstSecs As Double
        Dim dBasicTemp As Double, dSstTemp As Double
        Dim dBasicBP As Double, dSstBP As Double
        Dim MsrYear As Short
        Dim InFileNum As Short, OutFileNum As Short, ErrFileNum As Short
        Dim dDist As Double, dAz As Double, dLat1 As Double, dLon1 As Double, dLat2 As Double, dLon2 As Double
        Dim dBkAz As Double
        ' sAllLines holds the current group from index 1 and index 0 is never used, so at most
        ' 1000 lines fit between writes; a longer group raises an index error. Throughout, -99
        ' marks a missing temperature or result.
        Dim iReadCount As Short, sAllLines(1000) As String, iRecCount As Short
        Dim sUnitFlag As String = ""
        Dim sDatum As String = "", sRunList As String = ""

        Call GetPathFileDir(LvlFile, AbrvDir, OldSuffix, InptDir, FileRoot, sRunList)
        OldFile = InptDir & FileRoot & ".bak"
        ' The backup is the read source because opening LvlFile for output below empties it. The
        ' backup is deleted only after all three files close.
        FileCopy(LvlFile, OldFile)

        InFileNum = FreeFile()
        FileOpen(InFileNum, OldFile, OpenMode.Input)
        OutFileNum = FreeFile()
        FileOpen(OutFileNum, LvlFile, OpenMode.Output)
        ErrFileNum = FreeFile()
        ' ErrFile is a shared path for the error log; position problems go there and are added to
        ' NumErrors, which is increased but never reset here.
        FileOpen(ErrFileNum, ErrFile, OpenMode.Output)

        Do Until EOF(InFileNum)
            iReadCount = iReadCount + 1
            sAllLines(iReadCount) = LineInput(InFileNum)
            Select Case Microsoft.VisualBasic.Left(sAllLines(iReadCount), 1)
                Case "B"
                    iBasicNum = Val(Mid(sAllLines(iReadCount), 11, 4))
                    ' Temperature is in columns 42-46. A blank field marks the group as missing
                    ' and clears both results, so no values are patched in.
                    If Trim(Mid(sAllLines(iReadCount), 42, 5)) <> "" Then
                        dBasicTemp = Val(Mid(sAllLines(iReadCount), 42, 5))
                    Else
                        dBasicTemp = -99
                        dBasicBP = -99
                        dSstBP = -99
                    End If
                    If sUnitFlag = "F" And dBasicTemp <> -99 Then dBasicTemp = FtoC(dBasicTemp)
                    iBasicZone = Val(Mid(sAllLines(iReadCount), 48, 1))
                    iBasicLine = Val(Mid(sAllLines(iReadCount), 50, 1))
                    ' Columns 52-53 and 54-55 are combined into a decimal value: 14 and 30 give
                    ' 14.5.
                    dBasicSecs = Val(Mid(sAllLines(iReadCount), 52, 2)) + (Val(Mid(sAllLines(iReadCount), 54, 2)) / 60)
                    ' Two-digit year pivot: 95 gives 1995, while 30 and below fall in the 2000s,
                    ' so 30 gives 2030 and 05 gives 2005.
                    If Val(Mid(sAllLines(iReadCount), 57, 2)) > 30 Then
                        MsrYear = 1900 + Val(Mid(sAllLines(iReadCount), 57, 2))
                    Else
                        MsrYear = 2000 + Val(Mid(sAllLines(iReadCount), 57, 2))
                    End If
                    ' Month comes from columns 59-60 and day from 61-62; DateSerial rolls
                    ' out-of-range parts over into neighbouring months or years instead of
                    ' failing.
                    TodayDateSerial = DateSerial(MsrYear, Val(Mid(sAllLines(iReadCount), 59, 2)), Val(Mid(sAllLines(iReadCount), 61, 2)))
                Case "E"
                    ' The E record uses its own layout: mark number in columns 3-6, temperature in
                    ' 34-38, zone in 40, line in 42 and time in 44-47.
                    iSsnum = Val(Mid(sAllLines(iReadCount), 3, 4))
                    If Trim(Mid(sAllLines(iReadCount), 34, 5)) <> "" Then
                        dSstTemp = Val(Mid(sAllLines(iReadCount), 34, 5))
                    Else
                        dSstTemp = -99
                        dBasicBP = -99
                        dSstBP = -99
                    End If
                    If sUnitFlag = "F" And dSstTemp <> -99 Then dSstTemp = FtoC(dSstTemp)
                    iSstZone = Val(Mid(sAllLines(iReadCount), 40, 1))
                    iSstLine = Val(Mid(sAllLines(iReadCount), 42, 1))
                    dSstSecs = Val(Mid(sAllLines(iReadCount), 44, 2)) + (Val(Mid(sAllLines(iReadCount), 46, 2)) / 60)
                    'Check mark position
                    Dim sDMS As String
                    Dim iZone1 As Short, iZone2 As Short
                    ' LatLon is looked up by mark number. An empty entry means there is no
                    ' position, which blocks the prediction and is logged.
                    If LatLon(iBasicNum) = "" Then
                        dBasicBP = -99
                        dSstBP = -99
                        PrintLine(ErrFileNum, "Position of " & iBasicNum & "not found!")
                        NumErrors = NumErrors + 1
                    ElseIf LatLon(iSsnum) = "" Then
                        dBasicBP = -99
                        dSstBP = -99
                        PrintLine(ErrFileNum, "Position of " & iSsnum & "not found!")
                        NumErrors = NumErrors + 1
                    Else
                        'Inverse from first to last in series
                        sDMS = Microsoft.VisualBasic.Left(LatLon(iBasicNum), 6)
                        ' Each position string holds latitude in its first 6 characters and
                        ' longitude in the next 7, and each part is converted by DMSToRad.
                        dLat1 = DMSToRad(sDMS)
                        sDMS = Mid(LatLon(iBasicNum), 7, 7)
                        dLon1 = DMSToRad(sDMS)
                        sDMS = Microsoft.VisualBasic.Left(LatLon(iSsnum), 6)
                        dLat2 = DMSToRad(sDMS)
                        sDMS = Mid(LatLon(iSsnum), 7, 7)
                        dLon2 = DMSToRad(sDMS)
                        ' GeoInv fills azimuth, back azimuth and distance. A zero distance or one
                        ' over 5000 is logged and counted, but the prediction below still runs.
                        Call GeoInv(dLat1, dLon1, dLat2, dLon2, dAz, dBkAz, dDist)
                        If dDist = 0 Then
                            PrintLine(ErrFileNum, "Position of SSN" & iBasicNum & "and SSN" & iSsnum & "are the same!")
                            NumErrors = NumErrors + 1
                        ElseIf dDist > 5000 Then
                            PrintLine(ErrFileNum, "Invalid position of SSN" & iBasicNum & "or SSN" & iSsnum)
                            NumErrors = NumErrors + 1
                        End If
                        ' Prediction runs only when both temperatures are present and the first
                        ' latitude is nonzero.
                        If Not bMrgSS2BB And dLat1 <> 0 And dBasicTemp <> -99 And dSstTemp <> -99 Then
                            ' The starting temperature is the mean of the two ends: 20 and 24 give
                            ' 22.
                            PrevTemp = (dBasicTemp + dSstTemp) / 2
                            PrevTime = 0
                            ' Zone and line codes are averaged with integer division, which drops
                            ' the fraction: 3 and 4 give 7 \ 2 = 3.
                            iZone1 = (iBasicZone + iSstZone) \ 2
                            iZone2 = (iBasicLine + iSstLine) \ 2
                            ' Whatever dBasicBP and dSstBP hold after this call is what gets
                            ' written. They are converted back to Fahrenheit for an F file, so the
                            ' output matches the file's units.
                            Call Predict(dLat1, dLon1, dLat2, dLon2, TodayDateSerial, sDatum, dBasicSecs, dSstSecs,
                                         PrevTemp, PrevTime, iZone1, iZone2, dBasicBP, dSstBP)
                            If sUnitFlag = "F" Then
                                dBasicBP = CtoF(dBasicBP)
                                dSstBP = CtoF(dSstBP)
                            End If
                        End If
                    End If

                    ' The read counter is reused to walk the buffer, so the count is saved first
                    ' and the counter is reset to 0 after the write.
                    iRecCount = iReadCount
                    For iReadCount = 1 To iRecCount
                        If Microsoft.VisualBasic.Left(sAllLines(iReadCount), 1) = "B" And Not bMrgSS2BB Then
                            If dSstBP <> -99 And dBasicBP <> -99 Then
                                ' B lines are padded to 80 so that Left(…, 70) always yields 70
                                ' columns before the fixed text. If a result is missing, the group
                                ' is flagged for the warning at the end.
                                If Len(sAllLines(iReadCount)) < 80 Then sAllLines(iReadCount) = sAllLines(iReadCount) &
                                                                 Space(80 - Len(sAllLines(iReadCount)))
                                sAllLines(iReadCount) = Microsoft.VisualBasic.Left(sAllLines(iReadCount), 70) & "0.3 1.3 P"
                            Else
                                LabelError = True
                            End If
                        End If
                        If Microsoft.VisualBasic.Left(sAllLines(iReadCount), 1) = "D" And Not bMrgSS2BB Then
                            If dSstBP <> -99 And dBasicBP <> -99 Then
                                If Len(sAllLines(iReadCount)) < 85 Then sAllLines(iReadCount) = sAllLines(iReadCount) &
                                                                 Space(85 - Len(sAllLines(iReadCount)))
                                ' D lines get the two values after column 40 and keep their text
                                ' from column 53 on. Padding to 85 keeps Mid from returning an
                                ' empty tail.
                                sAllLines(iReadCount) = Microsoft.VisualBasic.Left(sAllLines(iReadCount), 40) & Fmt(dSstBP, "##0.0") & " " &
                                                   Fmt(dBasicBP, "##0.0") & " " & Mid(sAllLines(iReadCount), 53)
                            End If
                        End If
                        If Microsoft.VisualBasic.Left(sAllLines(iReadCount), 1) = "S" And Not bMrgSS2BB Then
                            If dSstBP <> -99 And dBasicBP <> -99 Then
                                If Len(sAllLines(iReadCount)) < 85 Then sAllLines(iReadCount) = sAllLines(iReadCount) &
                                                                 Space(85 - Len(sAllLines(iReadCount)))
                                ' S lines take the values after column 49 and resume at column 61,
                                ' with no separator after the second value.
                                sAllLines(iReadCount) = Microsoft.VisualBasic.Left(sAllLines(iReadCount), 49) & Fmt(dSstBP, "##0.0") & " " &
                                                   Fmt(dBasicBP, "##0.0") & Mid(sAllLines(iReadCount), 61)
                            End If
                        End If
                        If Microsoft.VisualBasic.Left(sAllLines(iReadCount), 1) = "E" And Not bMrgSS2BB Then
                            If dSstBP <> -99 And dBasicBP <> -99 Then
                                ' E lines are not padded. On a line shorter than 89 characters,
                                ' Mid returns an empty tail and the values end the line.
                                sAllLines(iReadCount) = Microsoft.VisualBasic.Left(sAllLines(iReadCount), 76) & Fmt(dSstBP, "##0.0") & " " &
                                                   Fmt(dBasicBP, "##0.0") & " " & Mid(sAllLines(iReadCount), 89)
                            End If
                        End If
                        ' Each buffered line, changed or not, is written in its original order.
                        PrintLine(OutFileNum, sAllLines(iReadCount))
                    Next iReadCount
                    'Prepare for next record
                    Array.Clear(sAllLines, 0, sAllLines.Length)
                    ' Clearing the array and resetting the counter make the next group start at
                    ' index 1.
                    iReadCount = 0
                Case "I"
                    sUnitFlag = Mid(sAllLines(iReadCount), 70, 1)
                    sDatum = Mid(sAllLines(iReadCount), 72, 1)
            End Select
        Loop

        ' Lines after the last E record have no group to close, so they are written here unchanged
        ' and blank ones are skipped.
        iRecCount = iReadCount
        If iReadCount > 0 Then
            For iReadCount = 1 To iRecCount
                If Trim(sAllLines(iReadCount)) <> "" Then PrintLine(OutFileNum, sAllLines(iReadCount))
            Next iReadCount
        End If

        FileClose(InFileNum, OutFileNum, ErrFileNum)
        ' An error raised earlier propagates out of this routine and leaves the backup on disk.
        Kill(OldFile)

        ' One message covers every group that lacked results; the details of position problems are
        ' in the error file.
        If LabelError Then MsgBox("Error predicting temperatures!" & vbCrLf &
                                  "Check mark positions and observation dates." & vbCrLf &
                                  "Also, check to see if starting and ending temperatures " & vbCrLf &
                                  "are locted in the B and E records.")
    End Sub
	
	''' <summary>
	''' This handler and the other one-line print handlers pass a shared file path to PrintFile
	''' unchanged.
	''' </summary>
	Private Sub mnuPrintAbs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintAbs.Click
		PrintFile(AbsFile)
	End Sub
	Private Sub mnuPrintAdjBms_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintAdjBms.Click
		PrintFile(BmsFile)
	End Sub
	Private Sub mnuPrintChkLst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintChkLst.Click
		' Index 0 is left unset, and entries 1-5 are blank lines that push the checklist down the
		' page.
		Dim PrintString(46) As String
		Dim SubName As String = ""
		
		' Any error closes open files, shows the message and records it through SaveErrorInfo.
		On Error GoTo ErrHandler
		
		Dim i As Short
		
		'Erase last PrintString
		For i = 1 To 5
			PrintString(i) = ""
		Next i
		
		PrintString(6) = Space(5) & "-------------------------------- Observations --------------------------------"
		PrintString(7) = ""
		PrintString(8) = Space(5) & "File Creation:                          Hard Copy:"
		PrintString(9) = ""
		PrintString(10) = Space(5) & "__ Create lvl file(s) from raw file(s)    __ Print bluebook observation file"
		PrintString(11) = ""
		PrintString(12) = Space(5) & "__ Edit lvl file(s)                       __ Print statistics"
		PrintString(13) = ""
		PrintString(14) = Space(5) & "__ Create bluebook observation file(s)    __ Print new-minus-old comparison"
		PrintString(15) = ""
		PrintString(16) = Space(5) & "__ Create abstract                        __ Print adjust output"
		PrintString(17) = ""
		PrintString(18) = Space(5) & "__ Create new-minus old comparison        __ Create project sketch"
		PrintString(19) = ""
		PrintString(20) = Space(5) & "__ Create adjust input file               __ Create project report"
		PrintString(21) = ""
		PrintString(22) = Space(5) & "__ Create statistical file"
		PrintString(23) = ""
		PrintString(24) = Space(5) & "__ Create plot"
		PrintString(25) = ""
		PrintString(26) = ""
		PrintString(27) = Space(5) & "-------------------------------- Descriptions --------------------------------"
		PrintString(28) = ""
		PrintString(29) = Space(5) & "File Creation:                          Hard Copy:"
		PrintString(30) = ""
		PrintString(31) = Space(5) & "__ Measure Lat / Lon                    __ Print individual descriptions"
		PrintString(32) = ""
		PrintString(33) = Space(5) & "__ Digital photographs                  __ Plot points"
		PrintString(34) = ""
		PrintString(35) = Space(5) & "__ Create .des file                     __ Index file"
		PrintString(36) = ""
		PrintString(37) = Space(5) & "__ Type description header             "
		PrintString(38) = ""
		PrintString(39) = Space(5) & "__ Type descriptive text               "
		PrintString(40) = ""
		PrintString(41) = Space(5) & "__ Create .dsc (D-File)                "
		PrintString(42) = ""
		PrintString(43) = Space(5) & "__ Create street atlas file            "
		PrintString(44) = ""
		PrintString(45) = Space(5) & "__ Check .dsc (D-File)                 "
        PrintString(46) = ""
		
		' PrintDoc chooses the font and orientation from the longest of these lines.
		PrintDoc(PrintString)
		Exit Sub
		
ErrHandler: 
		' FileClose with no arguments closes every file the program has open by number.
		FileClose()
		MsgBox(Err.Description,  , "Print Checklist")
		Call SaveErrorInfo(Err.Description, SubName, Me.Name, "mnuPrintChkLst.Click")
	End Sub
	
	''' <summary>
	''' Prints an array of lines: it confirms the printer, fills arrPrint, sets the page layout and
	''' runs the job, whose pages are drawn by PD_PrintPage.
	''' </summary>
	Public Sub PrintDoc(ByRef arrPrtStr() As String)
		Dim iMaxLen As Short

        Try
            ' Seeding the dialog with the document's settings keeps the previous printer choice;
            ' cancelling prints nothing.
            PD1.PrinterSettings = PrintDocument1.PrinterSettings

            If PD1.ShowDialog() = DialogResult.OK Then
                PrintDocument1.PrinterSettings = PD1.PrinterSettings
            Else
                Exit Sub
            End If

            ' arrPrint is the shared buffer PD_PrintPage reads. It is sized to the caller's upper
            ' bound, and the same pass finds the longest line.
            ReDim arrPrint(UBound(arrPrtStr))
            For intArrayIndex = LBound(arrPrtStr) To UBound(arrPrtStr)
                If Len(arrPrtStr(intArrayIndex)) > iMaxLen Then iMaxLen = Len(arrPrtStr(intArrayIndex))
                arrPrint(intArrayIndex) = arrPrtStr(intArrayIndex)
            Next intArrayIndex

            ' intMaxLines is the last slot index on a page. For example, a longest line of 100
            ' characters falls in 91 To 124 and gives 10-point landscape with slots up to 40.
            Select Case iMaxLen
                Case Is <= 75
                    PF = New Font("Courier New", 12)
                    intMaxLines = 50
                    PrintDocument1.DefaultPageSettings.Landscape = False
                Case 76 To 90
                    PF = New Font("Courier New", 10)
                    intMaxLines = 55
                    PrintDocument1.DefaultPageSettings.Landscape = False
                Case 91 To 124
                    PF = New Font("Courier New", 10)
                    intMaxLines = 40
                    PrintDocument1.DefaultPageSettings.Landscape = True
                Case Is > 124
                    PF = New Font("Courier New", 8)
                    intMaxLines = 51
                    PrintDocument1.DefaultPageSettings.Landscape = True
            End Select

            ' Print raises BeginPrint, which resets these again, and then PrintPage once per page.
            intArrayIndex = 0
            intPgNum = 1

            PrintDocument1.Print()

            ' After Print returns, intPgNum holds the number of pages PD_PrintPage produced.
            MsgBox(CStr(intPgNum) & " Pages sent to printer")
        Catch ex As Exception
            FileClose()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Print")
            Exit Sub
        End Try
    End Sub
	
	
	''' <summary>
	''' Resetting here lets each print job, including a repeated one, start at the first line and
	''' page 1.
	''' </summary>
	Private Sub PD_BeginPrint(ByVal sender As Object, ByVal e As Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint

        intArrayIndex = 0
        intPgNum = 1

    End Sub 'PD_BeginPrint
	        
	''' <summary>
	''' Draws one page from the shared arrPrint, starting at intArrayIndex, and leaves the cursor
	''' where the next page should begin.
	''' </summary>
	Private Sub PD_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        On Error GoTo ErrHandler
        
		Dim intLineCount, iTtlStrWidth, iTtlStrHt, iLeft, iTop As Integer
		Dim I As Short
		Dim iLeftMargin, iRightMargin, iTopMargin, iBottomMargin As Integer
		Dim iPrintableWidth, iPrintableHt, iPaperWidth, iPaperHt As Integer
		    
        With PrintDocument1.DefaultPageSettings.Margins
            ' Left and top margins are fixed at 50 hundredths of an inch; right and bottom come
            ' from the page settings.
            iLeftMargin = 50
            iRightMargin = .Right
            iTopMargin = 50
            iBottomMargin = .Bottom
        End With

        With PrintDocument1.DefaultPageSettings.PaperSize
            iPrintableWidth = .Width - iLeftMargin - iRightMargin
            iPrintableHt = .Height - iTopMargin - iBottomMargin
            iPaperWidth = .Width
            iPaperHt = .Height
        End With

        ' In landscape, the paper's width and height swap roles.
        If PrintDocument1.DefaultPageSettings.Landscape Then
            With PrintDocument1.DefaultPageSettings.PaperSize
                iPrintableWidth = .Height - iTopMargin - iBottomMargin
                iPrintableHt = .Width - iRightMargin - iLeftMargin
                iPaperWidth = .Height
                iPaperHt = .Width
            End With
        End If

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        If intArrayIndex = 0 And strHeader1 <> "" Then
            iTtlStrWidth = e.Graphics.MeasureString(strHeader1, PF).Width
            iTtlStrHt = e.Graphics.MeasureString(strHeader1, PF).Height
            iLeft = (iPaperWidth - iTtlStrWidth) / 2
            iTop = iTopMargin
            e.Graphics.DrawString(strHeader1, PF, Brushes.Black, iLeft, iTop)
            intLineCount = 3
            If strHeader2 <> "" Then
                iTtlStrWidth = e.Graphics.MeasureString(strHeader2, PF).Width
                iTtlStrHt = e.Graphics.MeasureString(strHeader2, PF).Height
                iLeft = (iPaperWidth - iTtlStrWidth) / 2
                iTop = iTopMargin + (iTtlStrHt * 2)
                e.Graphics.DrawString(strHeader2, PF, Brushes.Black, iLeft, iTop)
                intLineCount = 5
            End If
            iTop = iTop + (iTtlStrHt * 2)
        Else
            intLineCount = 0
        End If

        iLeft = iLeftMargin
        ' Without a header, the line height comes from the first nonzero measurement among the
        ' early lines, and 17 is the fallback. This is redone on every page.
        If iTtlStrHt = 0 Then
            For I = intLineCount To intMaxLines
                iTtlStrHt = e.Graphics.MeasureString(arrPrint(I), PF).Height
                If iTtlStrHt > 0 Then Exit For
            Next I
        End If
        For I = intLineCount To intMaxLines
            If iTtlStrHt = 0 Then iTtlStrHt = 17
            iTop = iTopMargin + (I * iTtlStrHt)
            ' A line starting with a form feed ends the page; the cursor moves past it without
            ' drawing it.
            If Microsoft.VisualBasic.Left(arrPrint(intArrayIndex), 1) = Chr(12) Then
                arrPrint(intArrayIndex) = Replace(arrPrint(intArrayIndex), Chr(12), "")
                intArrayIndex += 1
                Exit For
            Else
                e.Graphics.DrawString(arrPrint(intArrayIndex), PF, Brushes.Black, iLeft, iTop)
            End If
            ' The cursor stops at the last index so the test below can see that the end was
            ' reached.
            If intArrayIndex = UBound(arrPrint) Then Exit For
            intArrayIndex += 1
        Next I

        ' Each page that leaves lines remaining requests another PrintPage call and adds one to
        ' the page count.
        If intArrayIndex = UBound(arrPrint) Then
            e.HasMorePages = False
        Else
            e.HasMorePages = True
            intPgNum += 1
        End If
        Exit Sub
ErrHandler:
        ' An error leaves HasMorePages false, which ends the job after this page.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Print")
        SaveErrorInfo(Err.Description, "", Me.Name, "PrintDocument1.PrintPage")
    End Sub 'PD_PrintPage
	
	Private Sub mnuPrintErr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintErr.Click
		With OFD1
			.Filter = "*.err|*.err"
			.FileName = ""
			.Title = "Print error file"
			.DefaultExt = "err"
			.Multiselect = False
			' Cancelling prints nothing; otherwise the chosen .err file goes to PrintFile.
			If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
		End With
		PrintFile(OFD1.FileName)
	End Sub
	Private Sub mnuPrintLvl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintLvl.Click
        Dim SaveLastDir As String = ""
        
        On Error GoTo ErrHandler
        
		' The last directory comes from the application's saved settings. If it no longer exists,
		' both the open and save dialogs start at c:\.
		SaveLastDir = GetSetting(My.Application.Info.Title, "Settings", "LastDirectory", "")
		If My.Computer.FileSystem.DirectoryExists(SaveLastDir) Then
			OFD1.InitialDirectory = SaveLastDir
			SFD1.InitialDirectory = SaveLastDir
		Else
			OFD1.InitialDirectory = "c:\"
			SFD1.InitialDirectory = "c:\"
		End If
		
		With OFD1
			' The filter offers .lvl and .bok files as separate choices, with .lvl first.
			.Filter = "(*.lvl)|*.lvl|(*.bok)|*.bok"
			.FileName = ""
            .Title = "Print Lvl/Bok File"
            .DefaultExt = "lvl"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
		End With
		PrintFile(OFD1.FileName)
		Exit Sub
		
ErrHandler: 
		MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Print .lvl/.bok File(s)")
		SaveErrorInfo(Err.Description, "", Me.Name, "mnuPrintLvl.Click")
	End Sub

	Private Sub mnuPrintNMO_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintNMO.Click
		PrintFile(NmoFile)
	End Sub
	Private Sub mnuPrintReport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintReport.Click
		PrintFile(RptFile)
	End Sub
	Private Sub mnuPrintRstFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintRstFile.Click
        PrintFile(RstObsFile)
    End Sub
    Private Sub mnuPrintRstRpt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintRstRpt.Click
        ' The extension, whatever its length, is swapped: proj.hgz88 gives proj.rpt.
        Dim sRptFile As String = System.IO.Path.ChangeExtension(RstObsFile, ".rpt")
        PrintFile(sRptFile)
    End Sub
    Private Sub mnuPrintRunList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintRunList.Click
        PrintFile(ListFile)
    End Sub
    Private Sub mnuPrintStt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintStt.Click
        PrintFile(SttFile)
    End Sub
    Private Sub mnuPrintTrans_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintTrans.Click
        PrintFile(TranFile)
    End Sub
	
	Private Sub mnuPrintTxt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintTxt.Click
		PrintFile(BbkObsFile)
	End Sub
	Private Sub mnuProjProp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuProjProp.Click
		' The browser goes to its start address only when it loads, so one left open is closed.
		If Application.OpenForms.OfType(Of frmBrowser)().Any() Then frmBrowser.Close()
		frmBrowser.StartingAddress = BaseUrl & "/project_tracking/surveyproposal"
		frmBrowser.Show()
	End Sub

End Class
