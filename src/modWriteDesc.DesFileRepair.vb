Partial Module modWriteDesc

    ''' <summary>
    ''' Country.dat is read only on the first call; the records and the state index are kept in
    ''' Static variables for the life of the process.
    ''' </summary>
    Public Sub GetStateCo(ByVal State As String, ByRef County As String, ByRef FipsCode As String)
        Dim Mark As Short
        Dim i As Short
        Dim FIPSMaxOneState As Short
        Dim TempStr As String
        Dim FtaStr As String = ""
        Dim VerifyThis As Boolean
        Dim UseVerify As Boolean
        Static CountyRecs() As String
        Static Loaded As Boolean
        Static s As String = ""
        TempStr = ""
        'Builds index s (from FIPS records) as follows:
        '   SSNNNN followed by a space, for each RB record of a US state
        '      SS=State Abbr
        '      NNNN=position of the record in the listing
        If Not Loaded Then
            '   Country.dat contains the FIPS listing for states
            '   and counties. It is keyed in in Build 59 (RB) but additionally,
            '   access to the RA records gives access to first and last FIPS
            '   counts by state. e.g. RA:US:ALABAMA
            modFU.FTA(SupportFilePath & "Country.dat", CountyRecs, FtaStr, TempStr, False)
            Loaded = True
            ' The index opens with six spaces, so an unmatched State gives Mark 0, Mid reads
            ' blanks and the scan starts from record 0.
            s = Space(6)

            For i = LBound(CountyRecs) To UBound(CountyRecs)  'Load states first alphabetically
                If Left(CountyRecs(i), 2) = "RA" Then
                    '      0123456
                    'RA:US:Alabama
                    If Mid(CountyRecs(i), 5, 2) = "US" Then VerifyThis = True Else VerifyThis = False
                End If
                ' VerifyThis stays set from the last RA record, so every RB record after a US RA
                ' record is indexed until the next RA record.
                If VerifyThis = True And Left(CountyRecs(i), 2) = "RB" Then
                    ' For example, an RB record for AL at position 42 adds "AL0042 ".
                    s = s & Mid(CountyRecs(i), 5, 2) & i.ToString("0000") & " "
                End If
            Next i
        End If
        If Trim(County) = "" And Trim(FipsCode) <> "" Then
            Mark = InStr(1, s, State)
            FIPSMaxOneState = Val(Mid(s, Mark + 2, 4))
            ' The scan runs to the end of the listing; UseVerify, set by each RB record, lets
            ' matches come only from records under that state's RB record.
            For i = FIPSMaxOneState To UBound(CountyRecs)   'scanning limited to range of FIPS(es) for one state
                If Left(CountyRecs(i), 2) = "RB" Then
                    If Mid(CountyRecs(i), 5, 2) = State Then UseVerify = True Else UseVerify = False
                Else
                    If FipsCode = Mid(CountyRecs(i), 5, 3) And UseVerify = True Then
                        County = Trim(Mid(CountyRecs(i), 9))
                        Exit For
                    End If   'fips
                End If
            Next i
        Else
            '-------------------------------------------------------------
            'Use County to retrieve FipsCode, the reverse of the previous
            'logic
            '-------------------------------------------------------------
            If Trim(County) = "" Then FipsCode = ""
            Mark = InStr(1, s, State)
            FIPSMaxOneState = Val(Mid(s, Mark + 2, 4))
            For i = FIPSMaxOneState To UBound(CountyRecs)   'scanning limited to range of FIPS(es) for one state
                If Left(CountyRecs(i), 2) = "RB" Then
                    If Mid(CountyRecs(i), 5, 2) = State Then UseVerify = True Else UseVerify = False
                Else
                    If Trim(Mid(CountyRecs(i), 9)) = County And UseVerify = True Then
                        FipsCode = Mid(CountyRecs(i), 5, 3)
                        Exit For
                    End If   'fips
                End If
            Next i
        End If
    End Sub

    Public Sub FindAWord(ByRef strWord As String, ByRef arrMark() As String)

        '---------------------------------------------
        'DateCreated       : 3/18/2007
        'Build Date (IP_OP): 3/7/2020
        'Build Date (FEVS) : 9/11/2020
        'Frequency         : When user is cleaning .des file while running OCR or during data entry.
        'Parameters        : strWord = variable passed to this routine
        '                  : arrMark() = an array passed by reference (i.e. to this routine)
        'Returns           : Will list the SSN(s) that contain the sought word.
        'Calls to          : None.
        'Description       : Finds SSN(s) that contain a sought word.
        '---------------------------------------------
        Dim ff As Short
        Dim Mark As Short
        Dim t As Short
        Dim MaxRec As Integer
        Dim RecLen As Integer

        RecLen = Len(Desc)
        MaxRec = FileLen(DesFile) / RecLen
        If MaxRec > 1 Then
            ff = FreeFile()
            FileOpen(ff, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, RecLen)

            ' Record 1 is never searched. Hits fill arrMark from index 1, growing it by one each
            ' time; with no hits arrMark is left as passed.
            For Mark = 2 To MaxRec
                FileGet(ff, Desc, Mark)
                If InStr(1, Desc.DescriptiveText, strWord) > 0 Then
                    t += 1
                    ReDim Preserve arrMark(t)
                    arrMark(t) = Desc.SSNum
                End If
            Next
            FileClose(ff)
        End If
    End Sub

    Public Sub RemNullInDesFile()
        Dim PutAt As Integer
        Dim ff As Short
        Dim i As Integer
        Dim RecsInFile As Integer

        PutAt = 1
        Dim RecLen As Integer = Len(Desc)
        Dim strDesc = Space(RecLen)

        If My.Computer.FileSystem.FileExists(DesFile) = False Then
            MsgBox("No file specified - open .des file first!")
            Exit Sub
        End If

        RecsInFile = FileLen(DesFile) / RecLen
        ff = FreeFile()
        frmMain.sbStatusBar.Items(0).Text = "Removing nulls from file..."
        frmMain.Refresh()
        frmMain.PB.Visible = True
        frmMain.PB.Maximum = RecsInFile
        FileOpen(ff, DesFile, OpenMode.Binary)


        For i = 1 To RecsInFile
            ' Binary FileGet reads as many characters as strDesc holds, so it is reset to RecLen
            ' each time.
            strDesc = Space(RecLen)
            FileGet(ff, strDesc, PutAt, False)
            ' One character is swapped for one, so the record length and the alignment of later
            ' records are unchanged.
            strDesc = Replace(strDesc, vbNullChar, " ")
            FilePut(ff, strDesc, PutAt, False)
            frmMain.PB.Value = i
            ' Byte offsets are 1-based: with RecLen 500, record 3 starts at 1001.
            PutAt += RecLen
        Next i
        FileClose(ff)
        frmMain.PB.Visible = False
        frmMain.sbStatusBar.Items(0).Text = "Done."
    End Sub

    Public Sub AddEndOfRecMkr(ByRef ErrMsg As String)
        ErrMsg = ""
        On Error GoTo AddMkrEH

        Dim i As Integer
        Dim RecLen As Integer
        Dim RecsInFile As Integer
        Dim rff As Short

        RecLen = Len(Desc)
        RecsInFile = FileLen(DesFile) / RecLen
        rff = FreeFile()

        FileOpen(rff, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, RecLen)

        For i = 1 To RecsInFile
            FileGet(rff, Desc, i)
            Desc.FileVersion = Fmt(My.Application.Info.Version.Major, "00") & "." & Fmt(My.Application.Info.Version.Minor, "00")
            ' RepairFile treats "@" as the end of a record, so this must stay the last character
            ' of Desc.
            Desc.EndOfRecMkr = "@"
            FilePut(rff, Desc, i)
        Next i

        FileClose(rff)
        Exit Sub

AddMkrEH:
        ' FileClose with no arguments closes every open file. Records written before the error
        ' keep their new stamp.
        FileClose()
        ErrMsg = Err.Description
    End Sub

    Public Sub RepairFile(ByRef GoodRec As Integer, ByRef strSSNsSalvaged As String, ByRef ErrMsg As String)
        Dim MaxLen As Integer
        Dim temp As String = ""
        Dim State As Short
        Dim BadFile As Short
        Dim RecLen As Integer
        Dim OneRec As String = ""

        ErrMsg = ""
        GoodRec = 0
        On Error GoTo RepairEH

        Cursor.Current = Cursors.WaitCursor

        RecLen = Len(Desc)
        If IO.File.Exists(gblAppDataFolder & "temp.des") Then
            ' A Binary open does not truncate, so an old temp file would leave stale bytes after
            ' the salvaged records.
            Kill(gblAppDataFolder & "temp.des")
        End If

        State = FreeFile()
        FileOpen(State, DesFile, OpenMode.Binary)
        BadFile = FreeFile()
        FileOpen(BadFile, gblAppDataFolder & "Temp.des", OpenMode.Binary)

        Do While Not EOF(State)
            ' A one-character buffer makes FileGet read a single character.
            temp = " "
            FileGet(State, temp)
            If EOF(State) AndAlso temp <> "@" Then Exit Do
            MaxLen += 1
            OneRec = OneRec & temp
            If temp = "@" Then
                ' A record is kept only if its "@" is exactly the RecLen-th character since the
                ' previous "@". Any other run is dropped and counting restarts.
                If MaxLen = RecLen Then
                    strSSNsSalvaged = strSSNsSalvaged & " " & Mid(OneRec, 3, 4)
                    GoodRec += 1
                    FilePut(BadFile, OneRec)
                End If
                OneRec = ""
                MaxLen = 0
            End If
        Loop
        ' Both files must be closed before the delete and rename below.
        FileClose(State, BadFile)

        ' With nothing salvaged, the original file stays in place. strSSNsSalvaged is appended to,
        ' never cleared.
        If GoodRec > 0 Then
            Kill(DesFile)
            Rename(gblAppDataFolder & "Temp.des", DesFile)
        End If
        Cursor.Current = Cursors.Default
        Exit Sub

RepairEH:
        FileClose()
        Cursor.Current = Cursors.Default
        ErrMsg = Err.Description
    End Sub

End Module
