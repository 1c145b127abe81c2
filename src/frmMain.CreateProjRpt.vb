' Builds a plain-text leveling project report by writing a centered cover page and then lettered
' sections (location, scope, instrumentation, comments, statistics, status) to RptFile through one
' file number. One click handler drives the whole flow in a fixed order: it reads shared form
' state (Organ, gblProjTitle, Accession, gblVOrder, gblVClass, the date fields) and scans
' BbkObsFile for instrument and rod serials. It also pulls summary text from SttFile and NmoFile,
' running the stats or new-minus-old handlers first when those files are absent. Most section
' bodies come from the modal frmRptData dialog. An empty Tag after any dialog jumps to LastLine,
' and runtime errors jump to ErrHand; both close every open file.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sections are appended in the order the prompts run. Stopping at a later prompt therefore
    ''' leaves the earlier sections already in the file.
    ''' </summary>
    Private Sub mnuCreateProjRpt_Click(sender As Object, e As EventArgs) Handles mnuCreateProjRpt.Click

        Dim sf() As String
        Dim ind2 As Short
        Dim ErrMod As String = ""
        Dim Z As Short
        Dim LineNbr As Short
        Dim i As Short
        Dim Work As String = ""
        Dim tmp As String = ""
        Dim VCstr As String = ""
        Dim str As String = ""
        Dim strng As String = ""
        Dim ans As Short
        Dim strFileType As String = ""
        Dim c As Short
        Dim ind As Short
        Dim Dt As Date = Today

        On Error GoTo ErrHand

        'Check for overwrite

        ReDim sf(0)

        ' Answering No returns before any file is opened, so an existing report is left untouched.
        If My.Computer.FileSystem.FileExists(RptFile) Then
            ans = MsgBox(("Project report exists." & vbCrLf & "Overwrite?"), MsgBoxStyle.YesNo, "Create Project Report")
            If ans = vbNo Then Exit Sub
        End If

        Z = FreeFile()
        ' Output mode truncates an existing RptFile. From here on the old report is gone, even if
        ' the user later cancels a prompt.
        FileOpen(Z, RptFile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)

        ' Twenty blank lines push the title block down the cover page.
        For i = 1 To 20
            PrintLine(Z, "")
        Next i

        c = Len(Organ)
        ' Each centered line starts at half the unused width of an 80-column line. For example, a
        ' 20-character name gives (80 - 20) \ 2 = 30.
        ind = (80 - c) \ 2
        PrintLine(Z, TAB(ind), Organ)
        PrintLine(Z, "")
        PrintLine(Z, "")

        ind = (80 - Len("PROJECT REPORT")) \ 2
        PrintLine(Z, TAB(ind), "PROJECT REPORT")
        PrintLine(Z, "")
        PrintLine(Z, "")

        ' Titles under 70 characters are centered on one line. Longer titles are split into two
        ' separately centered lines.
        c = Len(gblProjTitle)
        If c < 70 Then
            ind = (80 - c) \ 2
            PrintLine(Z, TAB(ind), gblProjTitle)
        Else
            ' The split happens at the first space found at or after position 30. For a
            ' 90-character title with a space at position 34, Work gets the first 33 characters
            ' and tmp gets the remaining 56. If no space is found, ind2 is 0, Work stays empty and
            ' tmp receives the whole title.
            ind2 = InStr(30, gblProjTitle, " ", CompareMethod.Binary)
            If ind2 > 0 Then Work = Microsoft.VisualBasic.Left(gblProjTitle, ind2 - 1)
            tmp = Mid(gblProjTitle, ind2 + 1)
            ind = (80 - Len(Work)) \ 2
            PrintLine(Z, TAB(ind), Work)
            ind = (80 - Len(tmp)) \ 2
            PrintLine(Z, TAB(ind), tmp)
        End If
        PrintLine(Z, "")
        PrintLine(Z, "")

        ' The width is measured on Accession alone, but the printed text carries an extra leading
        ' "L".
        ind = (80 - Len(Accession)) \ 2
        PrintLine(Z, TAB(ind), "L" & Accession)

        ' The name is trimmed and uppercased. A cancelled or blank InputBox yields an empty
        ' string, so only the " - CHIEF OF PARTY" suffix is centered and printed.
        str = Trim(UCase(InputBox("Enter party chief name:", "PARTY CHIEF", "")))
        PrintLine(Z, "")
        c = (Len(str) + Len(" - CHIEF OF PARTY"))
        ind = (80 - c) \ 2
        PrintLine(Z, TAB(ind), str & " - CHIEF OF PARTY")

        ' Order and class are joined into a two-character key. Third order only matches as "3 ",
        ' which needs gblVClass to be a single space. Any unmatched key prints a blank centered
        ' line.
        VCstr = gblVOrder & gblVClass
        Select Case VCstr
            Case "11"
                Work = "FIRST ORDER, CLASS ONE LEVELING"
            Case "12"
                Work = "FIRST ORDER, CLASS TWO LEVELING"
            Case "21"
                Work = "SECOND ORDER, CLASS ONE LEVELING"
            Case "22"
                Work = "SECOND ORDER, CLASS TWO LEVELING"
            Case "3 "
                Work = "THIRD ORDER LEVELING"
            Case Else
                Work = ""
        End Select
        PrintLine(Z, "")
        c = Len(Work)
        ind = (80 - c) \ 2
        PrintLine(Z, TAB(ind), Work)

        Work = ProjStartDt & " TO " & EndDt
        PrintLine(Z, "")
        c = Len(Work)
        ind = (80 - c) \ 2
        PrintLine(Z, TAB(ind), Work)

        ' Form feed character ends the cover page.
        PrintLine(Z, Chr(12)) 'Start another page

        For i = 1 To 5
            PrintLine(Z, "")
        Next i

        PrintLine(Z, TAB(5), "A.  Location")
        PrintLine(Z, "")
        frmRptData.Text = "LOCATION OF PROJECT:"
        frmRptData.txtData.Text = "This project is located "
        frmRptData.ToolTip1.SetToolTip(frmRptData.OldtxtData, "Indicate the general location of the project")
        ' Each free-text section follows the same steps: set the caption, preset or clear the
        ' text, set a tooltip, then show the dialog modally. The extra parentheses around
        ' txtData.Text pass the text by value, so OrderText cannot change the text box through
        ' that argument.
        frmRptData.ShowDialog()
        ' Cancelling here closes the files without any message. The report stays on disk holding
        ' only what was written so far.
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 10, 65)
        PrintLine(Z, "")


        PrintLine(Z, TAB(5), "B.   Scope")
        PrintLine(Z, "")
        PrintLine(Z, TAB(10), "1.   Purpose")
        PrintLine(Z, "")
        frmRptData.Text = "PURPOSE OF SURVEY:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.OldtxtData, "Indicate the reason the survey was performed")
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 65)
        PrintLine(Z, "")


        PrintLine(Z, TAB(10), "2.   Specifications")
        PrintLine(Z, "")
        ' The same order/class key is reused to phrase the specifications sentence; an unknown key
        ' leaves only the fixed wording.
        Select Case VCstr
            Case "11"
                Work = "First order class one "
            Case "12"
                Work = "First order class two "
            Case "21"
                Work = "Second order class one "
            Case "22"
                Work = "Second order class two "
            Case "3 "
                Work = "Third order "
            Case Else
                Work = ""
        End Select
        PrintLine(Z, TAB(15), Work & "specifications were followed during the")
        PrintLine(Z, TAB(15), "execution of this of this project.")
        PrintLine(Z, "")


        PrintLine(Z, TAB(10), "3.   Monumentation")
        PrintLine(Z, "")
        frmRptData.Text = "MONUMENTATION:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.OldtxtData, "Indicate the type and spacing of monuments set")
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 60)
        PrintLine(Z, "")


        PrintLine(Z, TAB(10), "B.   Instrumentation")
        PrintLine(Z, "")
        PrintLine(Z, TAB(15), "The following electronic levels were used on this project:")
        PrintLine(Z, "")
        PrintLine(Z, TAB(15), "Make            Model       Serial")
        PrintLine(Z, TAB(15), "------------------------------------")

        ' RodOneSerial is emptied so that rod serials are collected fresh from this scan.
        ' IntSerial is not cleared in this method.
        Array.Clear(RodOneSerial, 0, RodOneSerial.Length)
        LineNbr = FreeFile()
        FileOpen(LineNbr, BbkObsFile, OpenMode.Input)
        ' Only records with "40" at columns 8-9 are used. From each, the instrument serial is read
        ' at columns 20-27 and two rod serials at columns 32-39 and 43-50. Each serial goes into a
        ' nine-slot list (indexes 1 to 9). The search stops at a matching slot, or stores the
        ' serial in the first empty one, so duplicates are kept once. A new serial is dropped when
        ' all nine slots already hold other values.
        Do While Not EOF(LineNbr)
            strng = LineInput(LineNbr)
            'Get instrument serial number of level
            If Mid(strng, 8, 2) = "40" Then
                For i = 1 To 9
                    If Trim(IntSerial(i)) <> "" Then
                        If Mid(strng, 20, 8) = IntSerial(i) Then Exit For
                    Else
                        IntSerial(i) = Mid(strng, 20, 8)
                        Exit For
                    End If
                Next i
                'Get serial number of first rod used
                For i = 1 To 9
                    If Trim(RodOneSerial(i)) <> "" Then
                        If Mid(strng, 32, 8) = RodOneSerial(i) Then Exit For
                    Else
                        RodOneSerial(i) = Mid(strng, 32, 8)
                        Exit For
                    End If
                Next i
                'Get serial number of second rod used
                For i = 1 To 9
                    ' The second rod goes into the same list as the first, so both rods share one
                    ' de-duplicated list.
                    If Trim(RodOneSerial(i)) <> "" Then
                        If Mid(strng, 43, 8) = RodOneSerial(i) Then Exit For
                    Else
                        RodOneSerial(i) = Mid(strng, 43, 8)
                        Exit For
                    End If
                Next i
            End If ' Read instrument body code
        Loop
        FileClose(LineNbr)

        ' GetInstData returns an instrument record in strng, dated with today's date. Make
        ' (columns 22-37), model (38-49) and serial (14-21) are printed so they line up under the
        ' header.
        For i = 1 To 9
            If IntSerial(i) <> "" Then
                GetInstData(IntSerial(i), strng, Dt, ErrMod)
                Print(Z, TAB(15), Mid(strng, 22, 16))
                Print(Z, " " & Mid(strng, 38, 12))
                PrintLine(Z, " " & Mid(strng, 14, 8))
            End If
        Next i

        PrintLine(Z, "")
        PrintLine(Z, TAB(15), "The following rods were used on this project:")
        PrintLine(Z, "")
        PrintLine(Z, TAB(15), "Make            Model       Serial")
        PrintLine(Z, TAB(15), "------------------------------------")
        ' Rod records come back from GetRodData in a different layout: make is at columns 73-88
        ' and model at 89-100, with the serial again at 14-21.
        For i = 1 To 9
            If RodOneSerial(i) <> "" Then
                GetRodData(RodOneSerial(i), 1, strng, ErrMod)
                Print(Z, TAB(15), Mid(strng, 73, 16))
                Print(Z, " " & Mid(strng, 89, 12))
                PrintLine(Z, " " & Mid(strng, 14, 8))
            End If
        Next i
        ' The list is emptied again once printing is done.
        Array.Clear(RodOneSerial, 0, RodOneSerial.Length)

        ' The MsgBox result is stored as a string and compared with CStr(vbNo). Any answer other
        ' than No adds the calibration sentence.
        strng = MsgBox("Will calibration reports be transmitted with this project?", MsgBoxStyle.YesNo, "LEVEL ROD INFORMATION")
        If strng <> CStr(vbNo) Then
            PrintLine(Z, "")
            PrintLine(Z, TAB(15), "Copies of rod calibration will be transmitted with this project")
        End If

        PrintLine(Z, "")
        PrintLine(Z, "")
        PrintLine(Z, TAB(5), "C.   Comments")
        PrintLine(Z, "")

        PrintLine(Z, TAB(10), "1.   Reconnaissance")
        PrintLine(Z, "")
        frmRptData.Text = "RECONNAISSANCE:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.txtData, "Describe monument recovery and the plan for the project")
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 60)
        PrintLine(Z, "")

        PrintLine(Z, TAB(10), "2.   Deviation from specifications")
        PrintLine(Z, "")
        ' txtData is cleared before the question. A No answer therefore leaves it empty and prints
        ' the "No deviation" line. A Yes answer with blank text also prints that line, after the
        ' blank entry.
        strng = MsgBox("Was there any deviation from the specifications?", MsgBoxStyle.YesNo, "DEVIATIONS")
        frmRptData.txtData.Text = ""
        If strng <> CStr(vbNo) Then
            frmRptData.Text = "DEVIATIONS FROM SPECIFICATIONS:"
            frmRptData.ToolTip1.SetToolTip(frmRptData.OldtxtData, "Describe any deviations from project specifications")
            frmRptData.ShowDialog()
            If frmRptData.Tag = "" Then GoTo LastLine
            OrderText((frmRptData.txtData.Text), Z, 15, 60)
            PrintLine(Z, TAB(15), "")
        End If
        If frmRptData.txtData.Text = "" Then
            PrintLine(Z, TAB(15), "No deviation from specifications was made.")
            PrintLine(Z, TAB(15), "")
        End If
        PrintLine(Z, "")

        PrintLine(Z, TAB(10), "3.   Routes")
        PrintLine(Z, "")
        frmRptData.Text = "LEVEL ROUTES:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.OldtxtData, "Describe each level line, the route taken, and the terrain and weather encountered.")
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 60)
        PrintLine(Z, TAB(15), "")

        PrintLine(Z, "")
        PrintLine(Z, TAB(10), "4.   Problems")
        PrintLine(Z, "")
        ' Uses the same pattern as the deviations item. An empty entry, or a No answer, prints
        ' "None.".
        strng = MsgBox("Were there any problems encountered?", MsgBoxStyle.YesNo, "PROBLEMS")
        frmRptData.txtData.Text = ""
        If strng <> CStr(vbNo) Then
            frmRptData.Text = "PROBLEMS ENCOUNTERED:"
            frmRptData.ToolTip1.SetToolTip(frmRptData.OldtxtData, "Describe any problems encountered during the survey.")
            frmRptData.ShowDialog()
            If frmRptData.Tag = "" Then GoTo LastLine
            OrderText((frmRptData.txtData.Text), Z, 15, 60)
            PrintLine(Z, TAB(15), "")
        End If
        If frmRptData.txtData.Text = "" Then
            PrintLine(Z, TAB(15), "None.")
            PrintLine(Z, TAB(15), "")
        End If
        PrintLine(Z, "")
        PrintLine(Z, TAB(10), "5.   Recommendations")
        PrintLine(Z, "")
        frmRptData.Text = "RECOMMENDATIONS:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.OldtxtData, "Advise if additional leveling is required")
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 60)
        PrintLine(Z, TAB(15), "")

        PrintLine(Z, "")
        PrintLine(Z, TAB(10), "6.   Software used")
        PrintLine(Z, "")
        frmRptData.Text = "SOFTWARE:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.OldtxtData, "List software used.")
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 60)
        PrintLine(Z, TAB(15), "")

        PrintLine(Z, "")
        PrintLine(Z, TAB(5), "D.   Statistics")
        PrintLine(Z, "")
        PrintLine(Z, "")
        PrintLine(Z, TAB(10), "1.   Monuments recovered, set, and km of leveling")
        PrintLine(Z, "")
        frmRptData.Text = "GENERAL STATISTICS:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.txtData, "Km of leveling performed.")
        ' When the statistics file is missing, it is created by calling the stats menu handler
        ' directly. CloseForm is then called with "frmViewIt" and the file name.
        If Not My.Computer.FileSystem.FileExists(SttFile) Then
            mnuCreateStats_Click(sender, e)
            CloseForm("frmViewIt", SttFile)
        End If
        ' The dialog is preloaded with statistics lines up to and including the first line that
        ' starts with "Kilometers/Day". Later lines are left out.
        If My.Computer.FileSystem.FileExists(SttFile) Then
            LineNbr = FreeFile()
            FileOpen(LineNbr, SttFile, OpenMode.Input)
            Do While Not EOF(LineNbr)
                strng = LineInput(LineNbr)
                frmRptData.txtData.Text = frmRptData.txtData.Text & strng & vbCrLf
                If Microsoft.VisualBasic.Left(strng, 14) = "Kilometers/Day" Then Exit Do
            Loop
            FileClose(LineNbr)
        End If

        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 60)
        PrintLine(Z, TAB(15), "")

        PrintLine(Z, "")
        PrintLine(Z, TAB(10), "2.   Closures")
        PrintLine(Z, "")
        frmRptData.Text = "CLOSURES:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.txtData, "For each level line, list the Accumulated F + B differences.  If any formed closed loops, list closures.")
        frmRptData.txtData.Text = "Line   Misclosure" & vbCrLf
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 60)
        PrintLine(Z, TAB(15), "")

        PrintLine(Z, "")
        PrintLine(Z, TAB(10), "3.   Check measurements")
        PrintLine(Z, "")
        frmRptData.Text = "CHECK MEASUREMENTS:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.txtData, "For each level line, list the new-minus-old comparisons.")
        If Not My.Computer.FileSystem.FileExists(NmoFile) Then
            mnuCreateNewMinOld_Click(sender, e)
            CloseForm("frmViewIt", NmoFile)
        End If
        If My.Computer.FileSystem.FileExists(NmoFile) Then
            ' FTA loads NmoFile into sf. Any non-empty ErrMod is treated as a failure and sent to
            ' the error handler.
            FTA(NmoFile, sf, strFileType, ErrMod, False)
            If ErrMod <> "" Then GoTo ErrHand
            ' Lines are reshaped before being shown, and reading stops at the first line starting
            ' with "*". A line beginning with 20 dashes keeps 78 characters from column 23. A line
            ' with 42 leading spaces and a "." at column 46 drops its first 14 characters. A line
            ' with 20 leading spaces keeps columns 21-100. Any other line keeps its first 28
            ' characters plus everything from column 43. The decimal-point test must come before
            ' the 20-space test, because a line with 42 leading spaces also matches 20.
            For i = LBound(sf) To UBound(sf)
                strng = sf(i)
                If Microsoft.VisualBasic.Left(strng, 1) = "*" Then Exit For
                If Microsoft.VisualBasic.Left(strng, 20) = New String("-"c, 20) Then
                    strng = Mid(strng, 23, 78)
                ElseIf (Mid(strng, 46, 1) = "." And Microsoft.VisualBasic.Left(strng, 42) = Space(42)) Then
                    strng = Mid(strng, 15)
                ElseIf Microsoft.VisualBasic.Left(strng, 20) = Space(20) Then
                    strng = Mid(strng, 21, 80)
                Else
                    strng = Microsoft.VisualBasic.Left(strng, 28) & Mid(strng, 43)
                End If
                frmRptData.txtData.Text = frmRptData.txtData.Text & strng & vbCrLf
            Next i
        End If
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        ' This item is written as entered, without OrderText, so the column layout of the
        ' comparison lines reaches the report unchanged.
        PrintLine(Z, frmRptData.txtData.Text)
        PrintLine(Z, TAB(15), "")

        PrintLine(Z, "")
        PrintLine(Z, TAB(10), "4.   Progress")
        PrintLine(Z, "")
        frmRptData.Text = "PROGRESS:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.txtData, "Describe the general progress of the project")
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 60)
        PrintLine(Z, TAB(15), "")

        PrintLine(Z, "")
        PrintLine(Z, TAB(10), "5.   Reruns")
        PrintLine(Z, "")
        frmRptData.Text = "RERUNS:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.txtData, "Describe any sections that required rerunning and the reason for it.")
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 60)
        PrintLine(Z, TAB(15), "")

        PrintLine(Z, "")
        PrintLine(Z, TAB(5), "E.   Status")
        PrintLine(Z, "")
        PrintLine(Z, "")
        PrintLine(Z, TAB(10), "1.   Records")
        PrintLine(Z, "")
        frmRptData.Text = "STATUS OF ORIGINAL PROJECT RECORDS:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.txtData, "Describe the format of the data and where the original records will be kept.")
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 60)
        PrintLine(Z, TAB(15), "")

        PrintLine(Z, "")
        PrintLine(Z, TAB(10), "2.   Contact")
        PrintLine(Z, "")
        frmRptData.Text = "CONTACT:"
        frmRptData.txtData.Text = ""
        frmRptData.ToolTip1.SetToolTip(frmRptData.txtData, "Name and phone number of contact person if problems are encountered with the data")
        ' The preset sentence replaces the cleared text, so the user only needs to add the contact
        ' details.
        frmRptData.txtData.Text = "Should any questions arise concerning the project please contact"
        frmRptData.ShowDialog()
        If frmRptData.Tag = "" Then GoTo LastLine
        OrderText((frmRptData.txtData.Text), Z, 15, 60)
        PrintLine(Z, TAB(15), "")
        MsgBox("Project report created!")
        ' FileClose with no arguments closes every open file, including the report.
        FileClose()
        Exit Sub

ErrHand:
        ' The report file is closed but not deleted, so a partial report can remain after an
        ' error.
        FileClose()
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Create Project Report")
        SaveErrorInfo(Err.Description, ErrMod, Me.Name, "mnuCreateProjRpt_Click")

        Exit Sub

' The cancel path also closes all files and keeps the partial report, without showing any message.
LastLine:
        FileClose()
    End Sub
End Class
