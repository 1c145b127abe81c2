' Validates and looks up place data for mark descriptions. It maps characters to pattern classes
' and checks characters, mark numbers and compass directions. It matches state names and codes
' against the Country.dat support file, caching names for GetState, and checks state and county
' codes against the same file. It reads zone and boundary rows from tblCountyBdy over OleDb, and
' tests a position against a county's bounds. Discrep2 fills the shared Desc2 record from a
' GetIDBData field array, and GetAvgLatLon averages positions read into the shared Desc record
' from a random-access file.
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.IO
Imports Melvolio.MelvolioDataAccess

Partial Module modWriteDesc
    ''' <summary>
    ''' Builds a string the same length as Rec. Digits become D; the uppercase letters D M N W L O
    ''' S, space, hyphen, period and apostrophe are kept as they are; anything else, lowercase
    ''' letters included, becomes a space. For example, "12.5N x" gives "DD.DN  ".
    ''' </summary>
    Function Pattern(ByRef Rec As String) As String
        Dim i As Int32
        Dim strChar As String
        Dim strPattern As String
        strPattern = ""
        For i = 1 To Len(Rec)
            strChar = Mid$(Rec, i, 1)
            Select Case strChar
                Case "D", "M", "N", "W", "L", "O", "S", " ", "-"
                    strPattern = strPattern & strChar
                Case Is = "."
                    strPattern = strPattern & strChar
            '    Case valid numbers
                Case "0" To "9"
                    strPattern = strPattern & "D"
            '    Case quotes
                Case "'"
                    strPattern = strPattern & "'"
            '    Case everything else
                Case Else
                    strPattern = strPattern & " "
            End Select
        Next
        Pattern = strPattern
    End Function

    ''' <summary>
    ''' Walks each character and rejects any code other than LF, CR or 32 to 122 (space through
    ''' lowercase z), so tab, the characters { | } ~ and codes above 122 fail. An empty string
    ''' returns True because the loop never runs.
    ''' </summary>
    Function isValidCharacter(ByRef strText As String) As Boolean
        Dim strChar As String
        Dim intPos As Int32

        For intPos = 1 To Len(strText)
            strChar = Mid$(strText, intPos, 1)

            Select Case Asc(strChar)
                Case 10, 13
                    ' skip - valid characters

                Case 32 To 122
                    ' skip - valid characters

                Case Else
                    ' invalid characters
                    Return False
            End Select
        Next intPos

        Return True
    End Function

    ''' <summary>
    ''' Trims first, so " 42 " passes, while "" and "   " fail on the length test and "4-2" or "4.2"
    ''' fail on the character scan. Only ASCII codes 48 to 57 are accepted.
    ''' </summary>
    Function isValidVMNum(ByRef strVMNum As String) As Boolean
        Dim i As Short
        Dim strParse As String

        strParse = Trim(strVMNum)

        ' return false if character length < 1
        If Len(strParse) < 1 Then Return False

        For i = 1 To Len(strParse)
            Select Case Asc(Mid(strParse, i, 1))
            ' Check for integers
                Case 48 To 57
                    ' skip - valid characters

                Case Else
                    ' invalid characters
                    Return False
            End Select
        Next

        ' string is valid
        Return True
    End Function

    ''' <summary>
    ''' Exact, case-sensitive match against the sixteen compass points, so "ne" or " N" returns
    ''' False.
    ''' </summary>
    Function isValidDir(ByRef strDirection As String) As Boolean
        Select Case strDirection
            Case "N", "NNE", "NE", "ENE", "E", "ESE", "SE", "SSE", _
                "S", "SSW", "SW", "WSW", "W", "WNW", "NW", "NNW"
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Cached state names, parallel to arrStateAbbs and filled from index 1; index 0 is never
    ''' assigned.
    ''' </summary>
    Private arrStateNames() As String

    Private arrStateAbbs() As String

    ''' <summary>
    ''' Set only after at least one Country.dat record was parsed, which keeps a failed read from
    ''' being cached as an empty list.
    ''' </summary>
    Private blnStatesLoaded As Boolean
    ''' <summary>
    ''' Works in two directions. With a blank strStateAbbr, it finds the first cached name contained
    ''' in strText and returns that name's code. Otherwise it replaces strText with the name for the
    ''' given code. With no match, both arguments keep their values. The cached names are uppercase
    ''' and InStr here is case-sensitive, so strText must be uppercase to match.
    ''' </summary>
    Sub GetState(ByRef strText As String, ByRef strStateAbbr As String, ByRef ErrMsg As String)
    '****************************************
    '*  Match the state text field with the *
    '*  State abbreviation                  *
    '*                                      *
    '****************************************

        Dim i, kk As Short
        Dim ttarray() As String
        Dim tempStr As String = ""
        Dim filename As String
        Dim filetext As String

        filetext = ""
        ErrMsg = ""

        ' Country.dat is read once per run and cached in arrStateAbbs and arrStateNames. Later changes to
        ' SupportFilePath or the file are not seen.
        If blnStatesLoaded = False Then

            filename = SupportFilePath & "Country.dat"
            ' The ErrMsg from FTS is not checked here; a failed read leaves filetext empty, Split
            ' then yields a single element, the loop does not run and kk stays 0.
            Call FTS(filename, filetext, ErrMsg)

            ' Element 0 is whatever precedes the first "RB*;" separator, and the loop starts at 1
            ' to skip it.
            ttarray = Split(filetext, "RB*;")

            ' read in the values from the Country.dat file
            For i = 1 To UBound(ttarray)
                kk = kk + 1

                ReDim Preserve arrStateAbbs(kk)

                ReDim Preserve arrStateNames(kk)

                ' Characters 1 to 2 of a record are the code and up to 60 characters from position
                ' 4 are the name. The name is trimmed, uppercased and stripped of generic prefixes
                ' and the " TERRITORY" suffix, so "UNIDENTIFIED REGION OF X" is stored as "X".
                arrStateAbbs(kk) = Left$(ttarray(i), 2)
                arrStateNames(kk) = Mid$(ttarray(i), 4, 60)
                arrStateNames(kk) = UCase(Trim(arrStateNames(kk)))
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED PROVINCE IN ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED PROVINCE OF ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED REGION OF ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED DISTRICT OF ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED DEPARTMENT OF ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED COUNTY OF ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED EMIRATE OF ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED DEPENDENCY OF ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED REGION OF ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED PARISH OF ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED QUARTER OF ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED REPUBLIC OF THE ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), "UNIDENTIFIED PROVINCE IN ", "")
                arrStateNames(kk) = Replace(arrStateNames(kk), " TERRITORY", "")

            Next

            ' Nothing was read, so leave the cache unset and try the file again next call.
            If kk = 0 Then Exit Sub

            blnStatesLoaded = True

        End If

        If strStateAbbr = "" Then
            ' look for the state abbreviation

            ' scan through the array and return the state abbreviation
            For i = LBound(arrStateAbbs) To UBound(arrStateAbbs)

                If arrStateNames(i) <> "" And InStr(1, strText, arrStateNames(i)) > 0 Then
                    ' return the state abbreviation
                    strStateAbbr = arrStateAbbs(i)
                    Exit For
                End If

            Next
        Else
            ' look for the state name

            ' scan through the array

            For i = LBound(arrStateAbbs) To UBound(arrStateAbbs)

                If arrStateAbbs(i) = strStateAbbr Then
                    ' return the state name
                    strText = arrStateNames(i)
                    Exit For
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Rereads Country.dat on every call rather than using the GetState cache. The input is trimmed
    ''' and uppercased and compared with the first two characters of each record. A read error
    ''' reported by FTS, or any runtime error under On Error Resume Next, leaves the result False.
    ''' </summary>
    Function IsValidState(ByVal strState As String) As Boolean

        Dim ttarray() As String
        Dim temp_array() As String
        Dim kk As Short
        Dim tempStr As String = ""
        Dim filetext As String = ""
        Dim i As Short

        On Error Resume Next

        strState = UCase(Trim(strState))

        ' first read in the the nations list
        Call FTS(SupportFilePath & "Country.dat", filetext, tempStr)

        'set default
        isValidState = False

        If tempStr = "" Then
            ' Line breaks are removed before splitting so that a break cannot shift the
            ' two-character code at the start of a record.
            filetext = Replace(filetext, vbCrLf, "")
            ttarray = Split(filetext, "RB*;")
            For i = 1 To UBound(ttarray)
                If Left$(ttarray(i), 2) = strState Then
                    ' we found the state
                    isValidState = True
                    Exit For
                End If
            Next

        End If

    End Function

    ''' <summary>
    ''' Unlike IsValidState, strState is neither trimmed nor uppercased, so it must match the file's
    ''' code exactly. The FTS error is not checked; an unreadable file leaves filetext empty and the
    ''' function returns False.
    ''' </summary>
    Function isValidCounty(ByVal strState As String, ByVal strCounty As String) As Boolean

        Dim ttarray() As String
        Dim temp_array() As String
        Dim tempStr As String = ""
        Dim filetext As String = ""
        Dim i, j As Short

        On Error Resume Next

        strCounty = Trim(strCounty)

        ' first read read in the the FIPS county list
        Call FTS(SupportFilePath & "Country.dat", filetext, tempStr)

        'set default
        isValidCounty = False

        ' now parse the records based on the state
        filetext = Replace(filetext, vbCrLf, "")
        ttarray = Split(filetext, "RB*;")

        For i = 1 To UBound(ttarray)

            If Left$(ttarray(i), 2) = strState Then
                ' we got a state match

                temp_array = Split(ttarray(i), "RC*;")

                ' A state with no county entries accepts only a blank county. A blank county on a
                ' state that has entries passes only if some part has blanks in characters 5 to
                ' 29.
                If UBound(temp_array) = 0 And Trim(strCounty) = "" Then Return True

                For j = 0 To UBound(temp_array)

                    ' Characters 5 through 29 of each part hold the county name. The comparison is
                    ' exact and case-sensitive after trimming both sides.
                    If Trim(Mid(temp_array(j), 5, 25)) = strCounty Then
                        Return True
                    End If
                Next
            End If

        Next

        Return False

    End Function
    ''' <summary>
    ''' Requires CountyBdy.mdb in the application folder and a non-blank Co. Either failure sets the
    ''' same "Database file not found" message and leaves the outputs untouched. The connection
    ''' string comes from DataAccess.GetConnectionString, not from the checked path.
    ''' </summary>
    Sub GetSPCZone(ByVal State As String, ByVal Co As String, ByRef SPCZone As String, ByRef SPCArea As String, ByRef SPCType As String, ByRef blnOnBdy As Boolean, ByRef ErrMsg As String)

        Dim iCoNum As Short
        Dim strSQL As String = ""

        If Not File.Exists(My.Application.Info.DirectoryPath & "\CountyBdy.mdb") Or Trim(Co) = "" Then
            ErrMsg = "Database file not found"
        Else
            Dim dsnPath As String = DataAccess.GetConnectionString("")

            If IsNumeric(Co) Then
                ' A numeric county such as "031" becomes 31, so leading zeros do not affect the
                ' CoNum match.
                iCoNum = Val(Co)
                strSQL = "SELECT * FROM tblCountyBdy WHERE " & _
                            "State = ? AND " & _
                            "CoNum = ?"
            Else
                strSQL = "SELECT * FROM tblCountyBdy WHERE " & _
                            "State = ? AND " & _
                            "CoName = ?"
            End If

            Using cn As New OleDbConnection(dsnPath)
                Dim cmd As New OleDbCommand(strSQL, cn)

                ' OleDb binds ? placeholders by position, not by name, so State must be added
                ' before the county parameter.
                cmd.Parameters.AddWithValue("State", If(State, ""))
                If IsNumeric(Co) Then
                    cmd.Parameters.AddWithValue("CoNum", iCoNum)
                Else
                    cmd.Parameters.AddWithValue("CoName", Co)
                End If

                Try
                    cn.Open()

                    Dim rdr As OleDbDataReader = cmd.ExecuteReader()
                    ' Columns are read by ordinal, so the table's column order is fixed. If no row
                    ' matches, Item throws. The catch shows a message and sets ErrMsg, leaving the
                    ' outputs unset.
                    rdr.Read()
                    SPCZone = rdr.Item(12)
                    SPCArea = rdr.Item(14)
                    SPCType = rdr.Item(15)
                    blnOnBdy = rdr.Item(16)
                    rdr.Close()
                Catch ex As Exception
                    ErrMsg = ex.Message
                    MsgBox(ex.Message)
                End Try
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Returns True when no check is possible: the database is missing, Co is blank, or a bound is
    ''' zero. It returns False, with a message, when no row matches. Otherwise it tests PhiRad and
    ''' LamRad against the row's bounds, which DMSToRad converts from columns 5, 7, 9 and 11.
    ''' </summary>
    Function IsInCo(ByVal State As String, ByVal Co As String, ByVal PhiRad As Double, ByVal LamRad As Double) As Boolean

        Dim iCoNum As Short
        Dim ttmp As String = ""
        Dim strSQL As String = ""
        Dim err_msg As String
        Dim phiMin, phiMax, lamMin, lamMax As Double
        Dim H1 As String = ""
        Dim H2 As String = ""
        Dim tmpTitle As String

        ' use the Title string for the error msg
        tmpTitle = Trim(State) & " / " & Trim(Co)

        Dim dsnPath As String = DataAccess.GetConnectionString("")

        'parse the Co
        If Not File.Exists(My.Application.Info.DirectoryPath & "\CountyBdy.mdb") Or Trim(Co) = "" Then
            Return True
        End If

        If IsNumeric(Co) Then
            iCoNum = Val(Co)
            strSQL = "SELECT * FROM tblCountyBdy WHERE " & _
                        "State = ? AND " & _
                        "CoNum = ?"
        Else
            strSQL = "SELECT * FROM tblCountyBdy WHERE " & _
                        "State = ? AND " & _
                        "CoName = ?"
        End If

        Dim cn As New OleDbConnection(dsnPath)

        Dim cmd As New OleDbCommand(strSQL, cn)

        Using cn

            Dim mycommand As New OleDbCommand(strSQL, cn)

            mycommand.Parameters.AddWithValue("State", If(State, ""))
            If IsNumeric(Co) Then
                mycommand.Parameters.AddWithValue("CoNum", iCoNum)
            Else
                mycommand.Parameters.AddWithValue("CoName", Co)
            End If

            cn.Open()

            Dim myreader As OleDbDataReader = mycommand.ExecuteReader()

            ' Only the first matching row is used.
            If myreader.HasRows = True Then

                myreader.Read()

                ' Only column 5 is tested for DBNull. If it is null, all four bounds stay 0 and
                ' the zero test below returns True.
                If Not System.DBNull.Value.Equals(myreader(5)) Then
                    phiMin = DMSToRad(myreader(5))
                    phiMax = DMSToRad(myreader(7))
                    lamMin = DMSToRad(myreader(9))
                    lamMax = DMSToRad(myreader(11))

                End If
                myreader.Close()
            Else
                myreader.Close()
                err_msg = "State/County combination (" & _
                    tmpTitle & ") not found in CountyBdy.mdb file."
                MsgBox(err_msg)
                Return False
            End If
            cn.Close()

        End Using

        ' Zero serves as the no-data marker, so a genuine bound of exactly zero also disables the
        ' range test.
        If phiMin = 0.0# Or phiMax = 0.0# Or lamMin = 0.0# Or lamMax = 0.0# Then
            ' if no data in the database then return true
            Return True
        End If

        ' Both ranges are inclusive, with phiMin as the lower latitude bound and lamMin as the lower
        ' longitude bound.
        If PhiRad < phiMin Or PhiRad > phiMax Then
            Return False
        End If

        If LamRad < lamMin Or LamRad > lamMax Then
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' Returns True at the first character whose code is above 96. That includes lowercase letters,
    ''' but also the backtick, { | } ~ and any code above 127. An empty string, or a scan that finds
    ''' none, returns the default False.
    ''' </summary>
    Function isLowerCase(ByRef strText As String) As Boolean

        Dim strChar As String = ""
        Dim i As Short
        Dim myCase As String = ""

        On Error Resume Next

        ' return false if character length is 0
        If Len(strText) = 0 Then Return False

        For i = 1 To Len(strText)

            strChar = Mid(strText, i, 1)

            Select Case Asc(strChar)
                Case Is > 96
                    Return True
                Case Else

            End Select
        Next

    End Function
    ''' <summary>
    ''' Clears Desc2, then copies GetIDBData fields into it by fixed index. Indices 29 and 30 are
    ''' not used, HDat is always "83" and VObsDt is blanked. If the array is Nothing or too short,
    ''' it returns silently with Desc2 cleared, before ErrMsg is even examined.
    ''' </summary>
    Sub Discrep2(ByRef strPID As String, ByRef ErrMsg As String)

        Dim ttarray(0) As String

        On Error GoTo HandleFileError


        ClearDesc2Variable()

        GetIDBData(strPID, ttarray, gblTimeOut, ErrMsg)

        If IsNothing(ttarray) Then
            Exit Sub
        End If

        ' Index 37 is the highest field read below, so any shorter array would throw.
        If UBound(ttarray) < 37 Then
            Exit Sub
        End If

        If ErrMsg <> "" Then
            GoTo HandleFileError
        End If

        Desc2.UID = ttarray(1)
        ' The first character of fields 31 and 32 is the hemisphere and the rest is the
        ' coordinate, so "N123456" gives Hemi1 "N" and Latitude "123456".
        Desc2.Hemi1 = Left$(ttarray(31), 1)
        Desc2.Latitude = Mid$(ttarray(31), 2)
        Desc2.Hemi2 = Left$(ttarray(32), 1)
        Desc2.Longitude = Mid$(ttarray(32), 2)
        Desc2.HSource = ttarray(33)
        Desc2.HOrder = ttarray(34)
        Desc2.HTech = ttarray(35)
        Desc2.HDat = "83"
        Desc2.Designation = ttarray(2)
        Desc2.VMNum = ttarray(3)
        Desc2.Pid = ttarray(4)
        Desc2.AliasName = ttarray(5)
        Desc2.Country = ttarray(6)
        Desc2.State = ttarray(7)
        Desc2.County = ttarray(8)
        Desc2.MonAgcySymbol = ttarray(9)
        Desc2.MonDate = ttarray(10)
        Desc2.RcvrDate = ttarray(11)
        Desc2.RcvrAgcySymbol = ttarray(12)
        Desc2.Condition = ttarray(13)
        Desc2.VObsDt = ""
        Desc2.Satellite = ttarray(14)
        Desc2.SurfMkr = ttarray(15)
        Desc2.SurfMag = ttarray(16)
        Desc2.StabOver = ttarray(17)
        Desc2.SurfSet = ttarray(18)
        Desc2.SurfSetPhrase = ttarray(19)
        Desc2.LogoAgcyCode = ttarray(20)
        Desc2.Stamping = ttarray(21)

        Desc2.UdgMkr = ttarray(22)
        Desc2.UdgMag = ttarray(23)
        Desc2.UdgStab = ttarray(24)
        Desc2.UdgSet = ttarray(25)
        Desc2.UdgSetDate = ttarray(26)

        Desc2.RPDepth = ttarray(27)
        Desc2.SleeveDepth = ttarray(28)

        ' added 2/2/2007
        Desc2.RFP = ttarray(36)
        Desc2.RFPHeight = ttarray(37)

        Exit Sub

HandleFileError:
        ' FileClose with no arguments closes every file opened through FileOpen.
        FileClose()

        ' When reached through GoTo rather than a runtime error, Err.Description is empty, so the
        ' box shows only ErrMsg.
        If ErrMsg = vbCrLf Then ErrMsg = "No data returned."

        MsgBox(Err.Description & vbCrLf & ErrMsg)

    End Sub

    ''' <summary>
    ''' Reads fixed-length Desc records from a random-access file, starting at record 2. Only
    ''' records with a non-blank SSNum are used. It averages the positions where both latitude and
    ''' longitude are nonzero, and tracks the largest OHt. H1 and H2 keep the last such record's
    ''' hemispheres, defaulting to N and W. Hemispheres do not change the sign of the averages.
    ''' </summary>
    Sub GetAvgLatLon(ByRef strDesFName As String, ByRef AvgLat As Double, ByRef AvgLon As Double, _
                    ByRef MaxEl As Double, ByRef H1 As String, ByRef H2 As String)
        ' A missing file leaves every output argument as the caller passed it.
        If Not File.Exists(strDesFName) Then Exit Sub

        If strDesFName = "" Then Exit Sub
        Dim i, nn As Int32
        Dim lat0, lon0, latavg, lonavg As Double
        Dim iavg As Int16
        Dim m_El As Double
        Dim desFile As Short
        Dim CharPerRec As Integer
        Dim numrecs As Integer
        CharPerRec = Len(Desc)

        ' The byte length divided by the record length is rounded to an Integer, which gives the
        ' record count.
        numrecs = FileLen(strDesFName) / CharPerRec
        desFile = FreeFile()
        MaxEl = 0.0#
        ' The module-level Desc is the read buffer, so after this call it holds the last record
        ' read.
        FileOpen(desFile, strDesFName, OpenMode.Random, , OpenShare.Shared, CharPerRec)
        latavg = 0.0#
        lonavg = 0.0#
        For i = 2 To numrecs
            FileGet(desFile, Desc, i)
            If Desc.SSNum <> "" Then
                ' Latitude is DDMMSS.SS text: "394530.00" gives 39 + 45/60 + 30/3600 = 39.758333
                ' degrees. Longitude uses three degree digits, then minutes from position 4 and
                ' seconds from position 6.
                lat0 = Val(Left$(Desc.Latitude, 2)) + Val(Mid$(Desc.Latitude, 3, 2)) / 60.0# _
                        + Val(Mid$(Desc.Latitude, 5, 5)) / 3600.0#
                H1 = Desc.Hemi1
                lon0 = Val(Left$(Desc.Longitude, 3)) + Val(Mid$(Desc.Longitude, 4, 2)) / 60.0# _
                        + Val(Mid$(Desc.Longitude, 6, 5)) / 3600.0#
                H2 = Desc.Hemi2
                m_El = Val(Desc.OHt)
                If lat0 <> 0.0# And lon0 <> 0.0# Then
                    latavg = latavg + lat0
                    lonavg = lonavg + lon0
                    iavg = iavg + 1
                End If
                ' MaxEl starts at 0, so it stays 0 when every elevation is zero or negative.
                If m_El > MaxEl Then
                    MaxEl = m_El
                End If
            End If
        Next i
        FileClose(desFile)
        If H1 <> "N" And H1 <> "S" Then
            H1 = "N"
        End If
        If H2 <> "W" And H2 <> "E" Then
            H2 = "W"
        End If
        ' When no record qualified, iavg is 0 and both averages come out as NaN from 0 divided by
        ' 0.
        AvgLat = latavg / iavg
        AvgLon = lonavg / iavg

    End Sub
End Module
