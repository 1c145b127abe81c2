' Maintains a random-access file of fixed-length Desc records, where record 1 is a project header
' and records 2 onward hold points; it also scans text and binary files. Each file routine takes a
' free file number from FreeFile, opens the file, closes it on both the normal and the error path,
' and reports failures through ErrMsg. The routines that read or write records leave the last
' record read in the shared Desc variable. That record length comes from Len(Desc), and the record
' count is FileLen(DesFile) divided by that length. RenumberSSNByOffset and RenumTo9000 rewrite
' the SSN field of point records in place and write a report of old and new values.
Partial Module modWriteDesc
    ''' <summary>
    ''' Builds a 1-based index of PID blocks: any line starting with "1" marks a block. The start of
    ''' that block is the following line, and the PID is taken from characters 2 to 7 of that
    ''' following line. Element 0 of both output arrays is never filled. For example, if
    ''' arrDsData(4) starts with "1", then arrPidStart(1)=5 and arrPid(1)=Mid(arrDsData(5),2,6).
    ''' </summary>
    Public Sub GetPIDIndex(ByRef arrDsData() As String, ByRef arrPidStart() As Integer, ByRef arrPid() As String, ByRef intNumPids As Int16)
        Dim i As Integer
        intNumPids = 0
        For i = LBound(arrDsData) To UBound(arrDsData)
            If Left(arrDsData(i), 1) = "1" Then
                intNumPids += 1
                ' Both arrays grow by one on each hit, and Preserve keeps the earlier entries, so
                ' index intNumPids always pairs a start with its PID.
                ReDim Preserve arrPidStart(intNumPids), arrPid(intNumPids)
                arrPidStart(intNumPids) = i + 1
                arrPid(intNumPids) = Mid(arrDsData(i + 1), 2, 6)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reads inFile one character at a time and writes one report row to OutFile for each control
    ''' or non-ASCII character, giving its position, code and name. It then writes totals and a
    ''' guess at the line-ending style.
    ''' </summary>
    Public Sub FindProbChar(ByRef inFile As String, ByRef OutFile As String)
        Dim i, iColumn, iLine, iLineFeeds, iCarriageRets, iNulls As Integer
        Dim FNo, FNo2 As Int16
        Dim sTmp, sChar, sCharType As String
        FNo = CShort(FreeFile())
        FileOpen(FNo, inFile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        FNo2 = CShort(FreeFile())
        FileOpen(FNo2, OutFile, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)
        Print(FNo2, "Character#", TAB(14), "Line#", TAB(25), "Column#")
        PrintLine(FNo2, TAB(34), "ASCII#", TAB(42), "Character Type")
        iLine = 1
        Do While Not EOF(FNo)
            ' sTmp is set to a one-character string before each FileGet so that a binary-mode read
            ' fetches exactly one character.
            sTmp = " "
            FileGet(FNo, sTmp)
            i = i + 1
            ' Advances the main form's progress bar once every 1000 characters and lets the UI
            ' repaint. The bar is capped at its Maximum, which the caller must set.
            If i Mod 1000 = 0 Then
                If frmMain.PB.Value < frmMain.PB.Maximum Then
                    frmMain.PB.Value += 1
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If
            iColumn = iColumn + 1
            ' The column resets to 0 on a linefeed, so the character after it is counted as column
            ' 1 of the next line.
            If sTmp = vbLf Then
                iLine = iLine + 1
                iColumn = 0
            End If
            sCharType = ""
            ' An empty sCharType means the character is not reported. This covers printable codes
            ' 32 to 125, where CR and LF are only counted. Unlisted codes such as 4, 5, 126 and
            ' anything above 255 fall to Case Else and are reported as "Other".
            Select Case Asc(sTmp)
                Case 0
                    sCharType = "Null"
                    iNulls = iNulls + 1
                Case 1
                    sCharType = "Start of heading"
                Case 2
                    sCharType = "Start of text"
                Case 3
                    sCharType = "End of text"
                Case 6
                    sCharType = "Acknowledge"
                Case 7
                    sCharType = "Bell"
                Case 8
                    sCharType = "Backspace"
                Case 9
                    sCharType = "Horizontal tab"
                Case 10
                    iLineFeeds = iLineFeeds + 1
                Case 11
                    sCharType = "Vertical tab"
                Case 12
                    sCharType = "Form feed"
                Case 13
                    iCarriageRets = iCarriageRets + 1
                Case 14
                    sCharType = "Shift out"
                Case 15
                    sCharType = "Shift in"
                Case 16
                    sCharType = "Data link escape"
                Case 17
                    sCharType = "Device control 1"
                Case 18
                    sCharType = "Device control 2"
                Case 19
                    sCharType = "Device control 3"
                Case 20
                    sCharType = "Device control 4"
                Case 21
                    sCharType = "Negative acknowledge"
                Case 22
                    sCharType = "Synchronous idic"
                Case 23
                    sCharType = "End of transmission block"
                Case 24
                    sCharType = "Cancel"
                Case 25
                    sCharType = "End of medium"
                Case 26
                    sCharType = "Substitute"
                Case 27
                    sCharType = "Escape"
                Case 28
                    sCharType = "File separator"
                Case 29
                    sCharType = "Group separator"
                Case 30
                    sCharType = "Record separator"
                Case 31
                    sCharType = "Unit separator"
                Case 32 To 125
                Case 127
                    sCharType = "Delete"
                Case 128 To 175
                    sCharType = "Extended ASCII character"
                Case 176
                    sCharType = "Degree symbol"
                Case 177 To 255
                    sCharType = "Extended ASCII character"
                Case Else
                    sCharType = "Other"
            End Select
            If sCharType <> "" Then
                Print(FNo2, i.ToString())
                Print(FNo2, TAB(14), iLine.ToString())
                Print(FNo2, TAB(25), iColumn.ToString())
                Print(FNo2, TAB(34), Asc(sTmp).ToString())
                PrintLine(FNo2, TAB(42), sCharType)
            End If
        Loop
        PrintLine(FNo2, "")
        PrintLine(FNo2, i.ToString("###,###,##0"), TAB(13), "Characters checked.")
        PrintLine(FNo2, iCarriageRets.ToString("###,###,##0"), TAB(13), "Carriage returns found.")
        PrintLine(FNo2, iLineFeeds.ToString("###,###,##0"), TAB(13), "Linefeeds found.")
        PrintLine(FNo2, iNulls.ToString("###,###,##0"), TAB(13), "Nulls found.")
        ' Classifies by counts. Equal CR and LF counts (e.g. 10 and 10) gives DOS. CRs with no LFs
        ' gives MAC. CRs with an unequal, non-zero LF count is flagged as corrupt. LFs alone gives
        ' UNIX, and neither gives possibly binary.
        If iCarriageRets > 0 Then
            If iCarriageRets = iLineFeeds Then
                PrintLine(FNo2, "This is a DOS file.")
            Else
                If iLineFeeds = 0 Then
                    PrintLine(FNo2, "This is a MAC file.")
                Else
                    PrintLine(FNo2, "This file is not a text file or file is corrupted.")
                End If
            End If
        Else
            If iLineFeeds > 0 Then
                PrintLine(FNo2, "This is a UNIX file.")
            Else
                PrintLine(FNo2, "This may be a binary file.")
            End If
        End If
        FileClose(FNo, FNo2)
    End Sub
    ''' <summary>
    ''' Searches point records 2 to N for a trimmed designation match. An empty ErrMsg means the
    ''' point was found, and Desc then holds that record. If nothing matches, or the file has only
    ''' the header, ErrMsg stays "Point Not Found".
    ''' </summary>
    Public Sub ReadRecDesig(ByRef strDesig As String, ByRef ErrMsg As String)
        On Error GoTo EndRead
        Dim DesFileNo As Int16, i As Integer
        Dim intRecLen, iMaxRecNo As Integer
        intRecLen = Len(Desc)
        ' CType rounds the Double quotient. For example, a 1000-byte file with 100-byte records
        ' gives 10 records, with record 1 as the header.
        iMaxRecNo = CType(FileLen(DesFile) / intRecLen, Integer)
        ErrMsg = "Point Not Found"
        If iMaxRecNo > 1 Then
            DesFileNo = CShort(FreeFile())
            FileOpen(DesFileNo, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, intRecLen)
            For i = 2 To iMaxRecNo
                FileGet(DesFileNo, Desc, i)
                If Trim(Desc.Designation) = Trim(strDesig) Then
                    ErrMsg = ""
                    Exit For
                End If
            Next
            FileClose(DesFileNo)
        End If
        Exit Sub
EndRead:
        FileClose(DesFileNo)
        ErrMsg = Err.Description
    End Sub
    ''' <summary>
    ''' Reads header record 1 and returns the trimmed text at positions 140 to 419 of
    ''' DescriptiveText. StrProjTitle is left unchanged when the file holds no point records, and
    ''' ErrMsg is only written on error.
    ''' </summary>
    Public Sub GetProjTitle(ByRef StrProjTitle As String, ByRef ErrMsg As String)
        On Error GoTo EndGetProj
        Dim DesFileNo As Int16
        Dim iMaxRecNo, intRecLen As Integer
        intRecLen = Len(Desc)
        iMaxRecNo = CType(FileLen(DesFile) / intRecLen, Integer)
        If iMaxRecNo > 1 Then
            DesFileNo = CShort(FreeFile())
            FileOpen(DesFileNo, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, intRecLen)
            FileGet(DesFileNo, Desc, 1)
            StrProjTitle = Trim(Mid(Desc.DescriptiveText, 140, 280))
            FileClose(DesFileNo)
        End If
        Exit Sub
EndGetProj:
        FileClose(DesFileNo)
        ErrMsg = Err.Description
    End Sub
    ''' <summary>
    ''' Scans every point record's SSN into the shared HighSSN and LowSSN. Zero SSNs are ignored for
    ''' the low value, so with SSNs 0, 12 and 7 the result is HighSSN=12 and LowSSN=7. LowSSN stays
    ''' 9999 if no non-zero SSN is below it.
    ''' </summary>
    Public Sub GetHighestSSN(ByRef ErrMsg As String)
        ErrMsg = ""
        Dim FNoDes As Int16, i As Integer
        Dim iMaxRecNo, intRecLen As Integer
        Dim tsSSN As Int16
        intRecLen = Len(Desc)
        FNoDes = CShort(FreeFile())
        HighSSN = 0
        LowSSN = 9999
        On Error GoTo GetHighestSSNEr
        ' Jumps straight to the handler so that the message box shows this reason after the
        ' (empty) error description.
        If DesFile = "" Then
            ErrMsg = "No .des file open!"
            GoTo GetHighestSSNEr
        End If
        FileOpen(FNoDes, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, intRecLen)
        iMaxRecNo = CType(FileLen(DesFile) / intRecLen, Integer)
        If iMaxRecNo > 1 Then
            frmMain.PB.Visible = True
            ' The progress bar maximum equals the record count, so setting Value to the record
            ' number fills it exactly at the last record.
            frmMain.PB.Maximum = iMaxRecNo
            For i = 2 To iMaxRecNo
                FileGet(FNoDes, Desc, i)
                tsSSN = CType(Val(Desc.SSNum), Int16)
                If tsSSN > HighSSN Then HighSSN = tsSSN
                If tsSSN <> 0 And tsSSN < LowSSN Then LowSSN = tsSSN
                frmMain.PB.Value = i
            Next
        End If
        FileClose(FNoDes)
        Exit Sub
GetHighestSSNEr:
        FileClose(FNoDes)
        MsgBox(Err.Description & vbNewLine + ErrMsg)
    End Sub
    ''' <summary>
    ''' Adds Offset to the SSN of every point record and writes each record back in place. Each
    ''' change is logged to the report file strRptFileName and to a CSV file. The CSV goes in a
    ''' folder picked by the application title and takes the first unused name from 01_RENUMBER.csv
    ''' to 99_RENUMBER.csv.
    ''' </summary>
    Public Sub RenumberSSNByOffset(ByRef Offset As Int16, ByRef ErrMsg As String, ByRef strRptFileName As String)
        Dim FNoRpt, FNoDes, FNoSpr As Int16
        Dim tiRecNo, iMaxRecNo, intRecLen As Integer
        Dim OldSSN, NewSSN As Int16
        Dim sprReno, sStartFolder As String
        Dim ix As Int16
        sprReno = ""
        sStartFolder = ""
        If My.Application.Info.Title = "Melvolio" Then
            sStartFolder = System.IO.Path.GetDirectoryName(BbkObsFile)
        Else
            If My.Application.Info.Title = "WinDesc" Then
                sStartFolder = System.IO.Path.GetDirectoryName(DesFile)
            Else
                sStartFolder = gblAppDataFolder
            End If
        End If
        For ix = 1 To 99
            If System.IO.File.Exists(System.IO.Path.Combine(sStartFolder, ix.ToString("00") + "_RENUMBER.csv")) = False Then
                sprReno = System.IO.Path.Combine(sStartFolder, (ix).ToString("00") + "_RENUMBER.csv")
                Exit For
            End If
        Next
        ErrMsg = ""
        intRecLen = Len(Desc)
        FNoDes = CShort(FreeFile())
        HighSSN = 0
        On Error GoTo RenumberSSNByOffsetEr
        FileOpen(FNoDes, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, intRecLen)
        FNoRpt = CShort(FreeFile())
        FileOpen(FNoRpt, strRptFileName, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)
        FNoSpr = CShort(FreeFile())
        FileOpen(FNoSpr, sprReno, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)
        ' The header record supplies the report title: project fields at positions 35 to 37 and 38
        ' to 45, and the project SSN at positions 46 to 49 of DescriptiveText.
        FileGet(FNoDes, Desc, 1)
        OldSSN = CType(Val(Mid(Desc.DescriptiveText, 46, 4)), Int16)
        Print(FNoRpt, Space(7) & "Renumbered SSNs of Project ")
        Print(FNoRpt, Trim(Mid(Desc.DescriptiveText, 35, 3)))
        Print(FNoRpt, Trim(Mid(Desc.DescriptiveText, 38, 8)) + "/")
        Print(FNoRpt, OldSSN.ToString & " ")
        PrintLine(FNoRpt, Now.ToString("HH:mm:ss") + " " + Now.ToString("ddd dd MMMM yyyy"))
        PrintLine(FNoRpt, "")
        PrintLine(FNoRpt, "RECORD", TAB(12), "DESIGNATION", TAB(53), "OLD SSN", TAB(65), "NEW SSN")
        PrintLine(FNoRpt, New String("-"c, 80))
        PrintLine(FNoSpr, "RECORD NUMBER,DESIGNATION,OLD SSN,NEW SSN")
        iMaxRecNo = CType(FileLen(DesFile) / intRecLen, Integer)
        If iMaxRecNo <> 0 Then
            For tiRecNo = 2 To iMaxRecNo
                FileGet(FNoDes, Desc, tiRecNo)
                NewSSN = CType(Val(Desc.SSNum), Int16)
                ' For example, SSN "0012" with Offset 100 becomes 112 and is stored zero-padded as
                ' "0112". The old value is recovered for the report as NewSSN - Offset.
                NewSSN = NewSSN + Offset
                Desc.SSNum = NewSSN.ToString("0000")
                ' Writes back to the same record number, so the file keeps its record order and
                ' only the SSN field changes.
                FilePut(FNoDes, Desc, tiRecNo)
                Print(FNoRpt, tiRecNo.ToString, TAB(12), Left(Desc.Designation, 40))
                Print(FNoRpt, TAB(53), (NewSSN - Offset).ToString("0000"))
                PrintLine(FNoRpt, TAB(65), NewSSN.ToString("0000"))
                Print(FNoSpr, tiRecNo.ToString & ",")
                Print(FNoSpr, Trim(Desc.Designation) & ",")
                Print(FNoSpr, (NewSSN - Offset).ToString("0000") & ",")
                PrintLine(FNoSpr, NewSSN.ToString("0000"))
            Next
        End If
        FileClose(FNoDes, FNoRpt, FNoSpr)
        Exit Sub
RenumberSSNByOffsetEr:
        FileClose(FNoDes, FNoRpt, FNoSpr)
        ErrMsg = Err.Description
    End Sub
    ''' <summary>
    ''' Gives each point record whose Condition is "N" or "X" a fresh SSN of 9001 or above and
    ''' rewrites it in place, logging the old and new SSN to strRptFileName. RecordNumber, indexed
    ''' by SSN, marks which SSNs are taken: a non-zero entry means in use.
    ''' </summary>
    Public Sub RenumTo9000(ByRef ErrMsg As String, ByRef strRptFileName As String)
        Dim iMaxRecNo, intRecLen, tiRecNo As Integer
        Dim FNoRpt, FNoDes As Int16
        Dim OldSSN, NewSSN, NSSN As Int16
        Dim sprReno, sStartFolder As String
        sprReno = ""
        sStartFolder = ""
        If My.Application.Info.Title = "Melvolio" Then
            sStartFolder = System.IO.Path.GetDirectoryName(BbkObsFile)
        Else
            If My.Application.Info.Title = "WinDesc" Then
                sStartFolder = System.IO.Path.GetDirectoryName(DesFile)
            Else
                sStartFolder = gblAppDataFolder
            End If
        End If
        ErrMsg = ""
        ' NSSN is never reset inside the loop, so each qualifying record gets the next free number
        ' after the last one given out.
        NSSN = 9001
        intRecLen = Len(Desc)
        FNoDes = CShort(FreeFile())
        On Error GoTo RenumTo9000Er
        FileOpen(FNoDes, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, intRecLen)
        FNoRpt = CShort(FreeFile())
        FileOpen(FNoRpt, strRptFileName, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)
        FileGet(FNoDes, Desc, 1)
        OldSSN = CShort(Val(Mid(Desc.DescriptiveText, 46, 4)))
        Print(FNoRpt, Space(7) & "Renumbered SSNs of Project ")
        Print(FNoRpt, Trim(Mid(Desc.DescriptiveText, 35, 3)))
        Print(FNoRpt, Trim(Mid(Desc.DescriptiveText, 38, 8)) + "/")
        Print(FNoRpt, OldSSN.ToString & " ")
        PrintLine(FNoRpt, Now.ToString("HH:mm:ss") + " " + Now.ToString("ddd dd MMMM yyyy"))
        PrintLine(FNoRpt, "")
        PrintLine(FNoRpt, "RECORD", TAB(12), "DESIGNATION", TAB(53), "OLD SSN", TAB(65), "NEW SSN")
        PrintLine(FNoRpt, New String("-"c, 80))
        iMaxRecNo = CType(FileLen(DesFile) / intRecLen, Integer)
        If iMaxRecNo <> 0 Then
            For tiRecNo = 2 To iMaxRecNo
                FileGet(FNoDes, Desc, tiRecNo)
                If Desc.Condition = "N" Or Desc.Condition = "X" Then
                    NewSSN = CType(Val(Desc.SSNum), Int16)
                    If RecordNumber(NSSN) > 0 Then
                        ' Skips taken SSNs. For example, if 9001 is taken and 9002 is free, the
                        ' record gets 9002. The next qualifying record then starts at 9002, sees
                        ' it marked, and moves on.
                        Do While RecordNumber(NSSN) > 0
                            NSSN += 1S
                        Loop
                    End If
                    Desc.SSNum = NSSN.ToString("0000")
                    ' Marks the new SSN as taken before the next record, so no two renumbered
                    ' records share an SSN.
                    RecordNumber(NSSN) = CType(tiRecNo, Int16)
                    FilePut(FNoDes, Desc, tiRecNo)
                    Print(FNoRpt, tiRecNo.ToString, TAB(12), Left(Desc.Designation, 40), TAB(53), NewSSN.ToString("0000"))
                    PrintLine(FNoRpt, TAB(65), NSSN.ToString("0000"))
                End If
            Next
        End If
        FileClose(FNoDes, FNoRpt)
        Exit Sub
RenumTo9000Er:
        FileClose(FNoDes, FNoRpt)
        ErrMsg = Err.Description
    End Sub
End Module
