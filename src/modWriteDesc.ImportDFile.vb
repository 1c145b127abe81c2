' Imports a D-file by reading a binary .dsc stream one type letter at a time, parsing each
' fixed-column record, and writing the result into a random-access description file with one
' shared Desc structure per record. The project header records D, A and B build record 1. Each "@"
' record starts a point, and the G through V records that follow it update the same Desc and
' rewrite that point's slot. RecordNumber maps point numbers to slots, and RecNum counts the slots
' in use. Layout problems go to an .err log, progress is shown on frmMain, and ReIndex runs after
' a normal finish.
Imports System.IO

Partial Module modWriteDesc

    ''' <summary>
    ''' Merges into strDesFName in place: records already in the file are kept and new points are
    ''' added after them. ErrMsg is cleared at the start and afterwards holds the zero-length
    ''' message or the text of any runtime error. blnImportProjInfo decides only whether the header
    ''' records write record 1.
    ''' </summary>
    Sub ImportDFile(ByRef strDscFName As String, ByRef strDesFName As String, ByVal blnImportProjInfo As Boolean, ByRef ErrMsg As String)

        On Error GoTo Err_ImportDFile

        Dim FsLen As Short
        Dim RecNum, RecLen As Integer
        Dim dscFN, desFN, errFN As Short
        Dim PID As String = ""
        Dim BoxsB, BoxsC As String
        Dim VarString As String
        Dim HstRec, Hst, HistRec As String
        Dim WrkString As String
        Dim PtNum, jIndx As Short
        Dim iEnd As Integer
        Dim errFile As String = ""

        Dim DataType As String

        ErrMsg = ""

        errFile = GetPathFNameWOExt(strDesFName) & ".err"

        dscFN = FreeFile()
        ' The size of the Desc structure is the record length of the random-access file, so each
        ' FilePut writes one whole Desc at the given record number.
        RecLen = Len(Desc)

        If File.Exists(strDesFName) Then
            ' RecNum starts as the number of records already present (FileLen / RecLen, rounded by
            ' CInt), so new points are numbered after them. With no existing file it stays 0.
            RecNum = CInt(FileLen(strDesFName) / RecLen)
        End If

        FileOpen(dscFN, strDscFName,
                 OpenMode.Binary, OpenAccess.Default, OpenShare.Default)

        desFN = FreeFile()
        FileOpen(desFN, strDesFName, OpenMode.Random,
                 OpenAccess.Default, OpenShare.Shared, RecLen)

        errFN = FreeFile()
        ' Append mode keeps log entries from earlier imports into the same file.
        FileOpen(errFN, errFile, OpenMode.Append, OpenAccess.Default, OpenShare.Default)

        With frmMain
            ' The bar moves in 100-byte steps. A 58,500-byte file gives a Maximum of 585, and each
            ' case adds about its record length divided by 100: D with 192 bytes adds 2, A with
            ' 281 adds 3, and @ with 585 adds 5.
            .PB.Maximum = CInt(LOF(dscFN) \ 100)
            .PB.Value = 0
            .PB.Visible = True
            .ToolStripStatusLabel1.Text = "Importing D-File..."
        End With

        ' The check comes after the three files are opened, so it closes them before returning.
        If LOF(dscFN) = 0 Then
            FileClose(dscFN, desFN, errFN)
            ErrMsg = "Zero-length .dsc file!"
            Exit Sub
        End If

        ' Each pass reads one type letter, and the matching case reads the rest of that record, so
        ' the stream must stay aligned on record boundaries. A letter with no Case below is
        ' consumed and skipped without a log entry.
        Do While Not EOF(dscFN)

            FsLen = 1

            GetFixedString(DataType, FsLen, dscFN)

            Select Case DataType

                Case "D"

                    Call ClearDescVariable()
                    PtNum = 0

                    Desc.SSNum = "0000"

                    FsLen = 191

                    GetFixedString(WrkString, FsLen, dscFN)

                    ' The type letter is put back in front so the Mid positions below count from
                    ' the record's first column. A full header is therefore 1 + 191 = 192
                    ' characters.
                    WrkString = "D" & WrkString

                    If Len(WrkString) <> 192 Then
                        Print(errFN, "Invalid project header record - ")
                        PrintLine(errFN, "length = " & Len(WrkString).ToString("####") & " characters.")
                    End If

                    ' Only the first 138 characters are kept. The A and B cases append after this
                    ' point and cut back to it.
                    Desc.DescriptiveText = Left(WrkString, 138)

                    If Mid(WrkString, 11, 8) = "HANDHELD" Then
                        Desc.HDat = "83"
                    End If

                    Desc.Hemi1 = Mid(WrkString, 152, 1)
                    Desc.Latitude = Mid(WrkString, 153, 12)
                    Desc.Hemi2 = Mid(WrkString, 179, 1)
                    Desc.Longitude = Mid(WrkString, 180, 13)

                    ' The two coordinate boxes, columns 139-151 and 165-178, are held in locals
                    ' and appended to the header text only when a B record follows.
                    BoxsB = Mid(WrkString, 139, 13)
                    BoxsC = Mid(WrkString, 165, 14)

                    frmMain.PB.Value += 2

                    ' A one-character string makes each Binary FileGet read exactly one byte.
                    VarString = " "
                    FileGet(dscFN, VarString)
                    If VarString <> "A" Then
                        PrintLine(errFN, "Project title record missing!")
                        ' Scans forward one byte at a time for "@". It stops there in either case,
                        ' and writes record 1 only when project info is imported.
                        Do While Not EOF(dscFN)
                            FileGet(dscFN, VarString)
                            If VarString = "@" Then
                                If blnImportProjInfo = True Then
                                    FilePut(desFN, Desc, 1)
                                    If RecNum = 0 Then RecNum = 1
                                End If
                                Exit Do
                            End If
                        Loop
                    End If
                    ' Steps the position back one byte. After the byte at p is read, Seek returns
                    ' p + 1, and reading at iEnd - 2 = p - 1 leaves the position at p. The next
                    ' pass then reads that "A" or "@" again as its type letter.
                    iEnd = Seek(dscFN)
                    FileGet(dscFN, VarString, iEnd - 2)

                Case "A"

                    FsLen = 280

                    GetFixedString(WrkString, FsLen, dscFN)

                    If blnImportProjInfo = True Then

                        If Len(WrkString) <> 280 Then
                            Print(errFN, "Invalid project title record - ")
                            ' The logged length adds 1 for the type letter that was already
                            ' consumed, as in every case below.
                            PrintLine(errFN, "length = " & (Len(WrkString) + 1).ToString("####") & " characters.")
                        End If

                        ' 138 header characters + "A" + 280 title characters = 419, the offset the
                        ' B case cuts back to.
                        Desc.DescriptiveText = Left(Desc.DescriptiveText, 138) & "A" & WrkString
                        FilePut(desFN, Desc, 1)

                    End If

                    ' The guard keeps the bar from passing Maximum on a small file.
                    If frmMain.PB.Value + 3 <= frmMain.PB.Maximum Then
                        frmMain.PB.Value += 3
                    End If

                Case "B"

                    FsLen = 770

                    GetFixedString(WrkString, FsLen, dscFN)

                    If blnImportProjInfo = True Then

                        If Len(WrkString) <> 770 Then
                            Print(errFN, "Invalid project comment record - ")
                            PrintLine(errFN, "length = " & (Len(WrkString) + 1).ToString("####") & " characters.")
                        End If

                        ' With an A record present, the text becomes header and title (419), then
                        ' "B" plus 770 comment characters (1190), then BoxsB (13) and BoxsC (14),
                        ' for 1217 characters in total.
                        Desc.DescriptiveText = Left(Desc.DescriptiveText, 419) & "B" & WrkString
                        Desc.DescriptiveText = Left(Desc.DescriptiveText, 1190) & BoxsB & BoxsC
                        FilePut(desFN, Desc, 1)
                        ' Record 1 now holds the header, so a RecNum of at least 1 sends the first
                        ' new point to record 2.
                        If RecNum = 0 Then
                            RecNum = 1
                        End If

                    End If

                    frmMain.PB.Value += 7

                Case "@"

                    ' Resetting HstRec keeps the previous point's box-score entries out of this
                    ' one.
                    HstRec = ""
                    ClearDescVariable()

                    FsLen = 584

                    GetFixedString(WrkString, FsLen, dscFN)

                    ' Every sub-record until the next "@" writes to RecordNumber(PtNum), so
                    ' sub-records must follow their own "@" record.
                    PtNum = Val(Mid(WrkString, 1, 4))

                    If Len(WrkString) <> 584 Then
                        Print(errFN, "Invalid description header record for point ", PtNum.ToString("0000") & " - length = ")
                        PrintLine(errFN, (Len(WrkString) + 1).ToString("####") & " characters.")
                    End If

                    ' The prefix makes these Mid positions match the record's columns, with the
                    ' type letter in column 1. The G through V cases do the same.
                    WrkString = "@" & WrkString

                    With Desc
                        .SSNum = Mid(WrkString, 2, 4)
                        .Pid = Mid(WrkString, 6, 6)
                        .Condition = Mid(WrkString, 12, 1)
                        .Designation = Mid(WrkString, 13, 50)
                        .AliasName = Mid(WrkString, 63, 50)
                        .Stamping = Mid(WrkString, 113, 50)
                        .Quad = Mid(WrkString, 163, 35)
                        .Application = Mid(WrkString, 198, 5)
                        .Satellite = Mid(WrkString, 203, 1)
                        .Country = Mid(WrkString, 204, 2)
                        .State = Mid(WrkString, 206, 2)
                        .County = Mid(WrkString, 211, 25)
                        .SurfCat = Mid(WrkString, 236, 1)
                        .SurfMkr = Mid(WrkString, 237, 2)
                        .SurfSet = Mid(WrkString, 239, 2)
                        .SurfSetPhrase = Mid(WrkString, 241, 32)
                        .StabOver = Mid(WrkString, 273, 1)
                        .SurfMag = Mid(WrkString, 274, 1)
                        .RFP = Mid(WrkString, 275, 1)
                        .RFPHeight = Mid(WrkString, 276, 4)
                        .RFPUnits = Mid(WrkString, 280, 2)
                        .RPDepth = Mid(WrkString, 282, 4)
                        .RPUnits = Mid(WrkString, 286, 2)
                        .SleeveDepth = Mid(WrkString, 288, 4)
                        .SlDepthUnits = Mid(WrkString, 292, 2)
                        .LogoAgcyCode = Mid(WrkString, 295, 6)
                        .MonAgcySymbol = Mid(WrkString, 382, 6)
                        .MonDate = Mid(WrkString, 468, 8)
                        .RcvrAgcySymbol = Mid(WrkString, 477, 6)
                        ' MonCOP and RcvrCOP both take column 563. The Condition block further
                        ' down blanks whichever one does not apply.
                        .MonCOP = Mid(WrkString, 563, 3)
                        .RcvrCOP = Mid(WrkString, 563, 3)
                        .RcvrDate = Mid(WrkString, 566, 8)

                        ' A non-blank receiver date in columns 566-573 gives DRCode "R". RecCode
                        ' is then "F" or "T" when column 580 is "C", depending on whether the PID
                        ' is blank, and "M" otherwise. With no date, a PID that passes isValidPID
                        ' still gives R/M, and anything else gives "D" with a blank RecCode.
                        If Mid(WrkString, 566, 8) <> Space(8) Then
                            .DRCode = "R"
                            If Mid(WrkString, 580, 1) = "C" Then
                                If Trim(.Pid) = "" Then
                                    .RecCode = "F"
                                Else
                                    .RecCode = "T"
                                End If
                            Else
                                .RecCode = "M"
                            End If
                        Else
                            If isValidPID(Mid(WrkString, 6, 6)) Then
                                .DRCode = "R"
                                .RecCode = "M"
                            Else
                                .DRCode = "D"
                                .RecCode = " "
                            End If
                        End If

                        ' Condition "N" in column 12 overrides every choice above.
                        If Mid(WrkString, 12, 1) = "N" Then
                            .DRCode = "N"
                            .RecCode = " "
                        End If

                        ' The satellite report date follows DRCode: MonDate for "D", and RcvrDate
                        ' for "R" or "N".
                        If .Satellite = "Y" Then
                            If .DRCode = "D" Then
                                .SatRptDt = .MonDate
                            Else
                                .SatRptDt = .RcvrDate
                            End If
                        End If

                        .Trans = Mid(WrkString, 574, 1)
                        .Pack = Mid(WrkString, 575, 4)
                        If Mid(WrkString, 579, 1) = "X" Then
                            .LoadThisDesc = "N"
                        Else
                            .LoadThisDesc = "Y"
                        End If

                        ' Condition "N" keeps only RcvrCOP. "S" keeps only MonCOP and clears
                        ' Condition itself. Any other value keeps only RcvrCOP.
                        If Desc.Condition = "N" Then
                            Desc.RecCode = " "
                            Desc.DRCode = "N"
                            Desc.MonCOP = Space(3)
                        Else
                            If Desc.Condition = "S" Then
                                Desc.Condition = " "
                                Desc.RcvrCOP = Space(3)
                            Else
                                Desc.MonCOP = Space(3)
                            End If
                        End If

                        ' A point number seen for the first time gets the slot after RecNum. For
                        ' example, in a file of 10 records the first new point goes to 11. A
                        ' repeated point number reuses its slot and overwrites it.
                        If RecordNumber(PtNum) = 0 Then
                            RecNum += 1
                            RecordNumber(PtNum) = CShort(RecNum)
                        End If

                        FilePut(desFN, Desc, RecordNumber(PtNum))

                    End With

                    If frmMain.PB.Value + 5 < frmMain.PB.Maximum Then
                        frmMain.PB.Value += 5
                    End If

                Case "G"

                    FsLen = 16

                    GetFixedString(WrkString, FsLen, dscFN)

                    If Len(WrkString) <> 16 Then
                        PrintLine(errFN, "Invalid underground mark record for point ")
                        Print(errFN, PtNum.ToString("0000") & " - length = ")
                        PrintLine(errFN, (Len(WrkString) + 1).ToString("####"), " characters.")
                    End If

                    WrkString = DataType & WrkString

                    With Desc
                        .UdgCat = Mid(WrkString, 2, 1)
                        .UdgMkr = Mid(WrkString, 3, 2)
                        .UdgSet = Mid(WrkString, 5, 2)
                        .UdgSetDate = Mid(WrkString, 7, 8)
                        .UdgMag = Mid(WrkString, 15, 1)
                        .UdgStab = Mid(WrkString, 16, 1)
                    End With

                    ' Each sub-record rewrites the whole Desc into the point's slot, so the record
                    ' on disk holds everything read so far for that point.
                    FilePut(desFN, Desc, RecordNumber(PtNum))

                Case "H"

                    FsLen = 57

                    GetFixedString(WrkString, FsLen, dscFN)

                    If Len(WrkString) <> 57 Then
                        Print(errFN, "Invalid reset record for point ", PtNum.ToString("0000") & " - length = ")
                        PrintLine(errFN, (Len(WrkString) + 1).ToString("####"), " characters.")
                    End If

                    WrkString = DataType & WrkString

                    With Desc
                        .RstPid = Mid(WrkString, 2, 6)
                        .RstDesig = Mid(WrkString, 8, 50)
                    End With

                    FilePut(desFN, Desc, RecordNumber(PtNum))

                Case "J"

                    FsLen = 83

                    GetFixedString(WrkString, FsLen, dscFN)

                    If Len(WrkString) <> 83 Then
                        Print(errFN, "Invalid box score record for point ", PtNum.ToString("0000") & " - length = ")
                        PrintLine(errFN, (Len(WrkString) + 1).ToString("####"), " characters.")
                    End If

                    WrkString = DataType & WrkString

                    ' Each J record adds 56 characters (columns 2-27 and 34-63). The check comes
                    ' before the append, so after 20 entries (1120 characters) a 21st still goes
                    ' in, reaching 1176, and any later ones are dropped.
                    If Len(HstRec) <= 1120 Then
                        HstRec = HstRec & Mid(WrkString, 2, 26) & Mid(WrkString, 34, 30)
                        ' BoxScore is written to the point's record here.
                        Desc.BoxScore = HstRec
                        FilePut(desFN, Desc, RecordNumber(PtNum))
                    End If

                Case "K"

                    GetVarString(WrkString, dscFN)

                    WrkString = DataType & RemNull(WrkString)

                    HistRec = RemNull(Desc.RecHistory)

                    ' Looks for the first blank 18-character slot among up to 50 (900 characters).
                    ' When all 50 slots are full, the loop ends with jIndx = 51 and all 900
                    ' characters are kept.
                    For jIndx = 1 To 50
                        If Trim(Mid(HistRec, jIndx * 18 - 17, 18)) = "" Then
                            Exit For
                        End If
                    Next

                    If jIndx > 1 Then
                        HistRec = Left(HistRec, (jIndx - 1) * 18)
                    Else
                        HistRec = ""
                    End If
                    ' Each entry takes columns 2-10 and 12-17 of the K record, padded to one
                    ' 18-character slot.
                    HistRec = HistRec & (Mid(WrkString, 2, 9) & Mid(WrkString, 12, 6)).PadRight(18)

                    ' Right keeps the newest 900 characters. With 50 full slots the new entry
                    ' brings the string to 918, and the oldest slot is dropped.
                    Desc.RecHistory = Right(HistRec, 900)

                    Hst = Trim(Desc.HistoricalText)
                    ' Historical text starts at column 107. Each non-blank piece is appended with
                    ' a CrLf, and only the last 4900 characters are kept.
                    If Trim(Mid(WrkString, 107)) <> "" Then
                        Desc.HistoricalText = Right(Hst & Trim(Mid(WrkString, 107)) & vbCrLf, 4900)
                    End If

                    FilePut(desFN, Desc, RecordNumber(PtNum))
                    ' K records vary in length, so progress adds one step per 100 characters read.
                    frmMain.PB.Value += Len(WrkString) \ 100

                Case "L"

                    FsLen = 45

                    GetFixedString(WrkString, FsLen, dscFN)

                    If Len(WrkString) <> 45 Then
                        Print(errFN, "Invalid horizontal position record for point ", PtNum.ToString("0000") & " - length = ")
                        PrintLine(errFN, (Len(WrkString) + 1).ToString("####"), " characters.")
                    End If

                    WrkString = DataType & WrkString

                    With Desc
                        .Hemi1 = Mid(WrkString, 2, 1)
                        .Latitude = Mid(WrkString, 3, 12)
                        .Hemi2 = Mid(WrkString, 15, 1)
                        .Longitude = Mid(WrkString, 16, 13)
                        .HSource = Mid(WrkString, 29, 1)
                        .HDat = Mid(WrkString, 30, 2)
                        .HEpoch = Mid(WrkString, 32, 4)
                        .HAdjDate = Mid(WrkString, 36, 8)
                        .HOrder = Mid(WrkString, 44, 1)
                        .HTech = Mid(WrkString, 45, 1)
                    End With

                    FilePut(desFN, Desc, RecordNumber(PtNum))

                Case "M"

                    FsLen = 31

                    GetFixedString(WrkString, FsLen, dscFN)

                    If Len(WrkString) <> 31 Then
                        Print(errFN, "Invalid orthometric height record for point ", PtNum.ToString("0000") & " - length = ")
                        PrintLine(errFN, (Len(WrkString) + 1).ToString("####"), " characters.")
                    End If

                    WrkString = DataType & WrkString

                    With Desc
                        .OHt = Mid(WrkString, 2, 10)
                        .OhtUnit = Mid(WrkString, 12, 2)
                        .VSource = Mid(WrkString, 14, 1)
                        .VDatum = Mid(WrkString, 15, 2)
                        ' The 4-character epoch is padded with five spaces.
                        .OrthoEpoch = Mid(WrkString, 17, 4) & Space(5)
                        .VAdjDt = Mid(WrkString, 21, 8)
                        .VOrder = Mid(WrkString, 29, 1)
                        .VClass = Mid(WrkString, 30, 1)
                        .VTech = Mid(WrkString, 31, 1)
                    End With

                    FilePut(desFN, Desc, RecordNumber(PtNum))

                Case "T"

                    GetVarString(WrkString, dscFN)

                    ' LF becomes "|", CRs are dropped, and then "|" becomes CrLf, so LF and CRLF
                    ' both end up as CrLf. Any "|" already in the text also becomes a line break.
                    WrkString = Replace(WrkString, vbLf, "|")
                    WrkString = Replace(WrkString, vbCr, "")
                    WrkString = Replace(WrkString, "|", vbCrLf)
                    Desc.DescriptiveText = Trim(RemNull(WrkString))

                    ' The text must match exactly after Trim. Any other wording leaves SpellCheck
                    ' unchanged.
                    If Desc.DescriptiveText = "RECOVERED AS DESCRIBED." Then
                        Desc.SpellCheck = "Y"
                    End If

                    FilePut(desFN, Desc, RecordNumber(PtNum))

                Case "V"

                    FsLen = 7

                    GetFixedString(WrkString, FsLen, dscFN)

                    If Len(WrkString) <> 7 Then
                        PrintLine(errFN, "Invalid tidal record for point ", PtNum.ToString("0000") & " - length = ")
                        PrintLine(errFN, (Len(WrkString) + 1).ToString("####"), " characters.")
                    End If

                    WrkString = DataType & WrkString

                    Desc.VMNum = Mid(WrkString, 2, 6)

                    FilePut(desFN, Desc, RecordNumber(PtNum))

            End Select

        Loop

        FileClose(dscFN, desFN, errFN)

        With frmMain
            .PB.Visible = False
            .ToolStripStatusLabel1.Text = ""
        End With

        ' ReIndex runs only after all three files are closed, and only on the normal path.
        ReIndex(strDesFName, ErrMsg)

        Exit Sub

Err_ImportDFile:
        With frmMain
            .PB.Visible = False
            .ToolStripStatusLabel1.Text = ""
        End With
        ' FileClose with no arguments closes every file opened with FileOpen, which covers
        ' whichever of the three were open when the error occurred. ReIndex is not run on this
        ' path.
        FileClose()
        ErrMsg = Err.Description

    End Sub

End Module
