' Imports survey marks from a JSON SDF file into a desc file, reads terminated strings from files
' opened for FileGet, and looks up agency data in Contrib.dat. ImportSDFFile fills the shared Desc
' variable once per mark and writes each mark before moving to the next, then reindexes once at
' the end. GetFixedString and GetVarString end a string at Chr(0) or "@" and seek back so the next
' read starts at the right byte. Both agency lookups treat column 1 of a Contrib.dat line as the
' group code, columns 2-7 as the agency symbol and column 8 onward as the name.
Imports Newtonsoft.Json

Partial Module modWriteDesc

    ''' <summary>
    ''' Lines of Contrib.dat kept by GetAgcyGrpCode; ContribLoaded is set after the first FTA call
    ''' whatever its ErrMsg, so the file is read at most once.
    ''' </summary>
    Private ContribLines() As String
    Private ContribLoaded As Boolean

    'PURPOSE: Read the SDF file in JSON format
    'and then write the fields to the to the specified desc file using strDesFName as the file name
    '
    Sub ImportSDFFile(ByRef strSDFFName As String, ByRef strDesFName As String, ByVal blnImportProjInfo As Boolean, ByRef ErrMsg As String)
        Dim tBuff As String, SDF As clsSDF
        Dim tempPID As Integer
        Dim strStateCode As String
        Dim blnNewDesc As Boolean

        strStateCode = ""
        ErrMsg = ""
        tBuff = ""
        FTS(strSDFFName, tBuff, ErrMsg) 'read the sdf file as one big string
        If ErrMsg <> "" Then Exit Sub
        ' Each JSON array element becomes one clsSDF; a read error from FTS has already returned
        ' with ErrMsg set.
        Dim SDFList As Object = JsonConvert.DeserializeObject(Of List(Of clsSDF))(tBuff) 'convert the string into a list of clsSDF mark objects
        For Each SDF In SDFList
            ' Resetting Desc per mark keeps fields of the previous mark from leaking into this
            ' record.
            ClearDescVariable()
            Desc.Pid = SDF.PID
            Desc.Designation = SDF.DESIGNATION
            Desc.Stamping = SDF.STAMPING
            Desc.SurfMkr = SDF.MARKER_TYPE
            Desc.SleeveDepth = SDF.SLEEVE_DEPTH
            ' Units are set only when Val gives a positive depth, e.g. "1.5" gets "MT" while "" or
            ' "0" leaves the cleared value.
            If Val(Desc.SleeveDepth) > 0 Then
                Desc.SlDepthUnits = "MT"
            End If
            Desc.RPDepth = SDF.ROD_PIPE_DEPTH
            If Val(Desc.RPDepth) > 0 Then
                Desc.RPUnits = "MT"
            End If
            Desc.SurfSet = SDF.SETTING_CODE
            Desc.MonDate = SDF.SETTING_DATE
            Desc.SurfSetPhrase = SDF.SPEC_SET_PHRASE
            Desc.DescriptiveText = SDF.description
            Desc.StabOver = SDF.STABILITY
            Desc.SurfMag = SDF.MAGNETIC_CODE
            Desc.Condition = SDF.CONDITION
            Desc.LogoAgcyCode = SDF.LOGO
            ' The first character of each NAD 83 coordinate is taken as the hemisphere and the
            ' rest as the value.
            Desc.Hemi1 = Left(SDF.NAD_83_LAT, 1)
            Desc.Latitude = Mid(SDF.NAD_83_LAT, 2)
            Desc.Hemi2 = Left(SDF.NAD_83_LON, 1)
            Desc.Longitude = Mid(SDF.NAD_83_LON, 2)
            Desc.HSource = SDF.POS_SOURCE
            ' Only a new mark with a blank PID gets D with a blank RecCode; an existing mark, or a
            ' new one already holding a PID, gets R and M.
            If SDF.isThisANewMark And Trim$(RemNull(Desc.Pid)) = "" Then
                Desc.DRCode = "D"
                Desc.RecCode = " "
            Else
                Desc.DRCode = "R"
                Desc.RecCode = "M"
            End If

            Desc.SSNum = SDF.ssn
            ' Val turns a non-numeric ssn into 0; this number is what WriteRecord receives.
            tempPID = Val(SDF.ssn)

            Desc.CORSID = SDF.FourCharID

            Desc.RcvrAgcySymbol = SDF.RECOVERY_AGENCY_SYMBOL
            Desc.RcvrDate = SDF.RECOVERY_DATE
            Desc.RcvrCOP = SDF.RECOVERY_COP
            Desc.LoadThisDesc = "Y" 'desc info should always be loaded

            GetCountry(Desc.State, Desc.Country)
            GetStateCo(Desc.State, Desc.County, strStateCode)
            Desc.Software = "W"
            Desc.Hardware = "P"
            Desc.Restart = "N"
            Desc.DiscrepRun = "N"
            Desc.SpellCheck = "N"
            Desc.NeighborRun = "N"

            ' ErrMsg is not tested inside the loop, so each mark is attempted; ReIndex runs once
            ' after all writes.
            WriteRecord(strDesFName, tempPID, blnNewDesc, ErrMsg) 'pass in the desc file number that we want to write to in strDesFName

        Next
        ReIndex(strDesFName, ErrMsg)
    End Sub

    ''' <summary>
    ''' Reads intChar_Count characters at the current file position and trims at an embedded
    ''' terminator, leaving the file positioned for the next field.
    ''' </summary>
    Sub GetFixedString(ByRef strString As String, ByRef intChar_Count As Short, ByRef FileNum As Short)
        Dim X As Short
        Dim a As String, Position As Integer
        If intChar_Count > 0 Then
            a = Space(intChar_Count)
            FileGet(FileNum, a, -1)
            strString = a
        Else
            strString = ""
        End If

        ' The search starts at 2, so a Chr(0) in the first character does not cut the string.
        X = InStr(2, strString, Chr(0), CompareMethod.Binary)
        If X > 0 And X < intChar_Count Then 'the desc text was written as a variable string. We'll
            'have to reconstruct this back to a variable string
            strString = Left(strString, X)
            'Reposition the read after the end of the string
            Position = Seek(FileNum)
            a = " "
            ' Example: count 10 read from position P, Chr(0) at X=4; Seek is P+10, so this reads
            ' P+3 (the Chr(0)) and the next read starts at P+4.
            FileGet(FileNum, a, Position - (intChar_Count - X) - 1)
            'only read into string until char(0). Reposition File for next read
        End If
        X = InStr(2, strString, "@", CompareMethod.Binary)
        If X > 0 Then
            strString = Left(strString, X - 1)
            'Reposition the read after the end of the string
            Position = Seek(FileNum)
            a = " "
            ' With "@" at X, this reads position P+X-2, so the next read starts on the "@" itself,
            ' which is dropped from the string but not consumed.
            FileGet(FileNum, a, Position - (intChar_Count - X) - 2)
        End If
        ' Bare LF line breaks become CRLF only when the text has no CR at all.
        If InStr(1, strString, vbLf, CompareMethod.Binary) > 0 And InStr(1, strString, vbCr, CompareMethod.Binary) = 0 Then
            strString = Replace$(strString, vbLf, vbCrLf)
        End If

    End Sub

    ''' <summary>
    ''' Builds the string one character at a time until "@", Chr(0) or end of file.
    ''' </summary>
    Sub GetVarString(ByRef strString As String, ByRef FileNum As Short)
        Dim a As String, Position As Integer

        strString = ""
        a = " "
        Do While Not EOF(FileNum)
            FileGet(FileNum, a, -1)
            If a = "@" Then
                Position = Seek(FileNum)
                a = " "
                ' Stepping back two positions leaves "@" as the next character to read; it is
                ' neither appended nor consumed.
                FileGet(FileNum, a, Position - 2)
                Exit Sub
            End If
            strString = strString + a
            ' Chr(0) is kept in the result and consumed; only this path converts bare LF to CRLF.
            If a = Chr(0) Then
                If InStr(1, strString, vbLf, CompareMethod.Binary) > 0 And InStr(1, strString, vbCr, CompareMethod.Binary) = 0 Then
                    strString = Replace$(strString, vbLf, vbCrLf)
                End If
                Exit Sub
            End If

        Loop
    End Sub

    Sub GetAgcyGrpCode(ByRef Agency As String, ByRef GrpCode As String, ByRef AgcyName As String)
        Dim ErrMsg As String = ""
        Dim x As Short
        Dim strFileType As String

        strFileType = ""
        ErrMsg = ""
        If ContribLoaded = False Then
            FTA(SupportFilePath & "Contrib.dat", ContribLines, strFileType, ErrMsg, False)
            ContribLoaded = True
        End If

        ' A blank symbol searches by name, otherwise by symbol; with no match the outputs keep
        ' their incoming values.
        If Trim$(RemNull(Agency)) = "" Then  'Agency Blank-find using Agcy Name

            If AgcyName = "" Then Exit Sub

            For x = LBound(ContribLines) To UBound(ContribLines)
                ' Only AgcyName is uppercased, so a match needs the name stored uppercase in the
                ' file.
                If Trim(Mid(ContribLines(x), 8)) = Trim(UCase(AgcyName)) Then
                    Agency = Mid(ContribLines(x), 2, 6)
                    GrpCode = Left(ContribLines(x), 1)
                    Exit For
                End If
            Next x

        Else 'Get Group And Name using agency.
            For x = LBound(ContribLines) To UBound(ContribLines)
                If Trim(Agency) = Trim(Mid(ContribLines(x), 2, 6)) Then
                    GrpCode = Left(ContribLines(x), 1)
                    AgcyName = Trim(Mid(ContribLines(x), 8))
                    Exit For
                End If
            Next x

        End If
    End Sub

    ''' <summary>
    ''' Rereads Contrib.dat on every call instead of using ContribLines; returns "" for a blank
    ''' symbol, a missing file or no match.
    ''' </summary>
    Function GetAgcyName(ByRef strAgcySymb As String) As String
        'read right from the conrib.dat file
        Dim FileNum As Short
        Dim strName As String = ""
        Dim strLine As String = ""

        FileNum = FreeFile()
        If Trim(strAgcySymb) = "" Then
            GetAgcyName = ""
            Exit Function
        End If

        If System.IO.File.Exists(SupportFilePath & "Contrib.dat") Then
            FileOpen(FileNum, SupportFilePath & "Contrib.dat", OpenMode.Input)
            Do While Not EOF(FileNum)
                strLine = LineInput(FileNum) 'read the next line
                ' Unlike GetAgcyGrpCode, each line is trimmed before columns are taken, so leading
                ' spaces shift the columns here.
                strLine = Trim(strLine)
                If Trim(Mid(strLine, 2, 6)) = Trim(strAgcySymb) Then
                    strName = Mid(strLine, 8)
                    Exit Do
                End If
            Loop
            FileClose(FileNum)
        Else
            Return ""
        End If

        GetAgcyName = Trim(strName)

    End Function

End Module
