' Writes selected station description records to a fixed-column text file and gathers station
' identifiers and map names from support files, description files and photo file names. ExportBfl
' reindexes the shared DesFile, then reads each requested station into the shared Desc buffer by
' record number and prints two numbered records per station. ChkOrganCode and GetQuad load line
' arrays with FTA from support files: the first keeps its array across calls, and the second
' writes radian columns back into its file once so later calls can skip that step. The .destd
' helpers split a whole file on "@" and take a six-character identifier from each piece, while
' GetPIDsFromPhotoNames scans jpg names for one.
Imports Newtonsoft.Json
Imports Melvolio.modGlobals
Imports System.Management
Imports System.IO
Imports Melvolio.modFU
Imports Melvolio.modCalcs
Imports Melvolio.modFileFunctions
Partial Module modWriteDesc


    Public Sub ExportBfl(ByVal BFile As String, ByRef arrSSNs() As String, ByVal blnCR8HeaderRecs As Boolean, ByRef ErrMsg As String)

        'Create Bfile containing only stations in arrSSNs

        Dim RecNum As Integer
        Dim DateStr As String = ""
        Dim Mo As String = ""
        Dim Yr As String = ""
        Dim FNumD As Short
        Dim FNumB As Short
        Dim i As Integer
        Dim PLat As String = ""
        Dim PLon As String = ""
        Dim Z As String = ""
        Dim Dy As String = ""
        Dim T As String = ""
        Dim SSN As Short
        Dim DateTransferStr As String = ""
        Dim Dt As String = ""

        ' ReIndex must succeed before anything is opened, so an error here leaves both files
        ' untouched and returns with ErrMsg set.
        Call ReIndex(DesFile, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        FNumD = FreeFile()
        ' Opened for random access with the record length of Desc, so FileGet can fetch a station
        ' directly by its record number.
        FileOpen(FNumD, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, Len(Desc))
        FNumB = FreeFile()
        FileOpen(FNumB, BFile, OpenMode.Output)

        If blnCR8HeaderRecs Then
            'Write header records to top of file
            DateStr = DateString
            Yr = Microsoft.VisualBasic.Right(DateStr, 4)
            Mo = Microsoft.VisualBasic.Left(DateStr, 2)
            Dy = Mid(DateStr, 4, 2)
            ' Record numbers step by 10 and print as six digits. Without the header RecNum starts
            ' at 0, so the first station record is still 000010.
            RecNum = 10
            Print(FNumB, RecNum.ToString("000000"))
            Print(FNumB, "*" & Fmt3(frmDataSet.txtJobCode.Text, 2) & "*")
            Print(FNumB, "HZTLOBS " & frmDataSet.cboAgency.Text)
            Print(FNumB, Tab(25), frmDataSet.txtAgcyName.Text)
            PrintLine(FNumB, Tab(73), Yr & Mo & Dy)
        End If

        For i = LBound(arrSSNs) To UBound(arrSSNs)

            ' Val converts the entry to a Short. Stations whose record number is not positive are
            ' skipped without any message.
            SSN = Val(arrSSNs(i))
            If RecordNumber(SSN) > 0 Then
                FileGet(FNumD, Desc, RecordNumber(SSN))
                PLat = Desc.Latitude
                ' Latitude is split into a two-character field, another two-character field and
                ' the rest. The rest is normalised with "00.00000", so "12.3456" becomes
                ' "12.34560".
                DateStr = Microsoft.VisualBasic.Left(PLat, 2)
                Z = Microsoft.VisualBasic.Mid(PLat, 3, 2)
                'Minutes
                T = Microsoft.VisualBasic.Mid(PLat, 5)
                T = Val(T).ToString("00.00000")
                PLat = DateStr & Z & T
                PLon = Desc.Longitude
                ' Longitude uses the same layout but has a three-character leading field.
                DateStr = Microsoft.VisualBasic.Left(PLon, 3)
                Z = Microsoft.VisualBasic.Mid(PLon, 4, 2)
                'Minutes
                T = Microsoft.VisualBasic.Mid(PLon, 6)
                T = Val(T).ToString("00.00000")
                PLon = DateStr & Z & T
                ' Each station produces two records, *80* for position and *86* for heights, and
                ' each takes the next number in steps of 10.
                RecNum = RecNum + 10
                Print(FNumB, RecNum.ToString("000000"))
                Print(FNumB, "*80*" & Desc.SSNum & Microsoft.VisualBasic.Left(Desc.Designation, 30))
                PLat = Microsoft.VisualBasic.Replace(PLat, " ", "")
                ' Spaces and the decimal point are stripped to leave bare digits, for example "38"
                ' & "53" & "12.34560" becomes "38531234560".
                PLat = Microsoft.VisualBasic.Replace(PLat, ".", "")
                Print(FNumB, Tab(45), PLat, Tab(56), Desc.Hemi1)
                PLon = Microsoft.VisualBasic.Replace(PLon, " ", "")
                PLon = Microsoft.VisualBasic.Replace(PLon, ".", "")
                Print(FNumB, Tab(57), PLon, Tab(69), Desc.Hemi2)
                Print(FNumB, Tab(77), Desc.State)
                Print(FNumB, Desc.HOrder)
                ' DateTransferStr is only a scratch string here. It holds a one-character
                ' technique code for column 80, and for A and F that code also depends on whether
                ' HOrder is "3".
                Select Case Desc.HTech
                    Case "A"
                        If Desc.HOrder = "3" Then
                            DateTransferStr = "5"
                        Else
                            DateTransferStr = "2"
                        End If
                    Case "E"
                        DateTransferStr = "6"
                    Case "F"
                        If Desc.HOrder = "3" Then
                            DateTransferStr = "4"
                        Else
                            DateTransferStr = "1"
                        End If
                    Case "G"
                        DateTransferStr = "A"
                    Case "H"
                        DateTransferStr = "8"
                    Case "I"
                        DateTransferStr = "7"
                    Case "J"
                        DateTransferStr = "3"
                    Case Else
                        DateTransferStr = " "
                End Select
                PrintLine(FNumB, Tab(80), DateTransferStr)

                RecNum = RecNum + 10
                Print(FNumB, RecNum.ToString("000000"))
                Print(FNumB, "*86*" & Desc.SSNum)
                ' The height is formatted to three decimals and the point is removed, so 123.4567
                ' becomes "123457". The vertical fields are written only when that number is
                ' nonzero.
                DateTransferStr = Fmt(Desc.OHt, "###0.000")
                DateTransferStr = Microsoft.VisualBasic.Replace(DateTransferStr, ".", "")
                If Val(DateTransferStr) <> 0 Then
                    Print(FNumB, Tab(17), DateTransferStr)
                    Desc.OHC = RemNull(Desc.OHC)
                    Print(FNumB, Desc.OHC)
                    'Vert class order
                    Print(FNumB, Desc.VOrder & Desc.VClass)
                    Print(FNumB, "Y")
                    Print(FNumB, Tab(28), Desc.VDatum)
                    Print(FNumB, Tab(30), "NGS   ")
                End If
                DateTransferStr = Fmt(Desc.GHt, "###0.000")
                DateTransferStr = Microsoft.VisualBasic.Replace(DateTransferStr, ".", "")
                If Trim(DateTransferStr) <> "" Then
                    Print(FNumB, Tab(36), DateTransferStr)
                    ' The model codes are compared as padded four-character strings, so "12A "
                    ' matches but "12A" does not.
                    Select Case Desc.GModel
                        Case "EG96"
                            DateTransferStr = "G"
                        Case "12A "
                            DateTransferStr = "5"
                        Case "03  "
                            DateTransferStr = "W"
                        Case "06  "
                            DateTransferStr = "Y"
                        Case "99  "
                            DateTransferStr = "T"
                        Case Else
                            DateTransferStr = " "
                    End Select
                    Print(FNumB, Tab(43), DateTransferStr)
                End If
                ' The ellipsoid height block depends on EHt being non-blank, not on its value, so
                ' a zero height is still written.
                If Trim(Desc.EHt) <> "" Then
                    DateTransferStr = Fmt(Desc.EHt, "###0.000")
                    DateTransferStr = Microsoft.VisualBasic.Replace(DateTransferStr, ".", "")
                    Print(FNumB, Tab(46), DateTransferStr)
                    Print(FNumB, Tab(53), Desc.ESource)
                    Print(FNumB, Tab(54), Desc.EOrder & Desc.EClass)
                    Select Case Desc.EDatum
                        Case "83"
                            DateTransferStr = "A"
                        Case Else
                            DateTransferStr = " "
                    End Select
                    Print(FNumB, DateTransferStr)
                End If
                ' Padding to column 80 ends the *86* record with a line break.
                PrintLine(FNumB, Tab(80), " ")
            End If
        Next

        FileClose(FNumD, FNumB)

    End Sub

    Public Function ChkOrganCode(ByVal strOCode As String) As Boolean

        'Check for existence of new Agency/Org Code in contrib file

        Dim i As Short
        ' Static keeps the parsed lines for the life of the program. If loading fails the array
        ' stays Nothing, so the next call tries to read the file again.
        Static strOrgCodes() As String
        Dim ErrMsg As String = ""
        Dim ContFile As String = ""
        Dim Dummy As String = ""

        ChkOrganCode = False
        ' Codes shorter than six characters are padded with spaces to match the six-character
        ' slice compared below. Longer codes can never match.
        If Len(strOCode) < 6 Then strOCode = strOCode & Space(6 - Len(strOCode))
        If strOrgCodes Is Nothing Then
            'Read contrib file
            If File.Exists(SupportFilePath & "Contrib.dat") Then
                ContFile = SupportFilePath & "Contrib.dat"
            ElseIf File.Exists(My.Application.Info.DirectoryPath & "\Contrib.dat") Then
                ContFile = My.Application.Info.DirectoryPath & "\Contrib.dat"
            ElseIf File.Exists("Contrib.dat") Then
                ContFile = "Contrib.dat"
            Else
                ChkOrganCode = False
                GoTo Ex
            End If
            Call FTA(ContFile, strOrgCodes, Dummy, ErrMsg)
            If ErrMsg <> "" Then
                ChkOrganCode = False
                GoTo Ex
            End If
        End If

        For i = LBound(strOrgCodes) To UBound(strOrgCodes)
            ' The code sits in columns 2 to 7 of each line, and the comparison is exact and
            ' case-sensitive.
            If Mid(strOrgCodes(i), 2, 6) = strOCode Then
                ChkOrganCode = True
                Exit For
            End If
        Next
Ex:
    End Function

    Public Sub ConvtHHToPidList(ByRef arrHH() As String, ByRef arrPidList() As String)

        'Converts hh station list to new format station list.  For use with crdll00/plist download to datasheet list box, 'Subset' screen.

        Dim i As Short
        Dim SSN As String
        Dim TransferDate As String
        Dim Lat As String
        Dim Lon As String
        Dim arrTemp() As String
        Dim j As Short

        For i = LBound(arrHH) To UBound(arrHH)

            ' Blank entries are skipped. Every other entry must split on "|" into at least five
            ' fields: SSN, date, latitude, longitude and type.
            If arrHH(i) <> "" Then

                arrTemp = Split(arrHH(i), "|")
                SSN = arrTemp(0)
                TransferDate = arrTemp(1)
                Lat = arrTemp(2)
                Lon = arrTemp(3)
                ' HH1 coordinates get three filler dots and other types get four, so both forms
                ' are padded to a common width.
                If arrTemp(4) = "HH1" Then
                    Lat = Lat & "..."
                    Lon = Lon & "..."
                Else
                    Lat = Lat & "...."
                    Lon = Lon & "...."
                End If

                ' j is incremented before ReDim Preserve, so the first converted entry lands at
                ' index 1 and index 0 is not filled by this loop.
                j = j + 1
                ReDim Preserve arrPidList(j)

                arrPidList(j) = "|....|" & SSN & "|....|......|. 3|           |" & Lat & "|" & Lon & "|....|" & TransferDate

            End If
        Next

    End Sub

    Public Function IsTidalDesig(ByRef strDesig As String) As Boolean

        'Help distinguish between PID and ssn in first 6 chars

        Dim TestStr As String = ""
        Dim idx As Short
        Dim letter As Short
        Dim EndIdx As Short

        EndIdx = Len(strDesig)
        For idx = 1 To EndIdx
            ' Each character is mapped by its code, with A-Z as L, 0-9 as D and anything else,
            ' lowercase included, as a space. "123 4567 A" gives "DDD DDDD L", and so does
            ' "123-4567-A".
            letter = Asc(Mid(strDesig, idx, 1))
            Select Case letter
                Case 65 To 90
                    TestStr = TestStr & "L"
                Case 48 To 57
                    TestStr = TestStr & "D"
                Case Else
                    TestStr = TestStr & " "
            End Select
        Next
        'Examples:  123 4567 A,  123 4567 8,  TIDAL...
        If TestStr = "DDD DDDD L" Then
            IsTidalDesig = True
        ElseIf TestStr = "DDD DDDD D" Then
            IsTidalDesig = True
        ElseIf InStr(1, strDesig, "TIDAL") > 0 Then
            IsTidalDesig = True
        Else
            IsTidalDesig = False
        End If


    End Function

    Public Function GetQuad(ByVal PhiRad As Double, ByVal LamRad As Double) As String

        'For "StuffDesc" - get mapname based on lat/lon

        Dim StateCode As Short
        Dim ErrMsg As String = ""
        Dim i As Integer
        Dim strTemp As String = ""
        Dim strMapArray() As String
        Dim strMatch As String = ""
        Dim RadVal As Double
        Dim strFileType As String = ""

        ReDim strMapArray(0)

        ' Any read error returns an empty map name.
        Call FTA(SupportFilePath & "usgs_maps.txt", strMapArray, strFileType, ErrMsg)
        GetQuad = ""
        If ErrMsg <> "" Then 'GetIng File Array Failed 
            Exit Function

        Else
            'Append radian values for corners to usgs_maps array

            StateCode = 0
            If UBound(strMapArray) < 10 Then GoTo Ex
            If Len(strMapArray(10)) < 130 Then
                For i = LBound(strMapArray) To UBound(strMapArray)
                    If Val(Mid(strMapArray(i), 12, 6)) > 0 Then
                        strTemp = Mid(strMapArray(i), 12, 6)
                        RadVal = DMSToRad(strTemp)
                        strMapArray(i) = strMapArray(i) & RadVal.ToString("0.0000000") & "|"
                        strTemp = Mid(strMapArray(i), 20, 6)
                        RadVal = DMSToRad(strTemp)
                        strMapArray(i) = strMapArray(i) & RadVal.ToString("0.0000000") & "|"
                        'Sw corner Lon
                        strTemp = Mid(strMapArray(i), 28, 7)
                        RadVal = DMSToRad(strTemp)
                        strMapArray(i) = strMapArray(i) & RadVal.ToString("0.0000000") & "|"
                        'Se corner Lon
                        strTemp = Mid(strMapArray(i), 37, 7)
                        RadVal = DMSToRad(strTemp)
                        strMapArray(i) = strMapArray(i) & RadVal.ToString("0.0000000") & "|"

                    End If
                Next
                Call ATF(SupportFilePath & "usgs_maps.txt", strMapArray, strFileType, ErrMsg)
                If ErrMsg <> "" Then GoTo Ex
            End If

            For i = LBound(strMapArray) To UBound(strMapArray)

                strTemp = strMapArray(i)
                ' The lookup reads 9-character slices at columns 120, 130, 140 and 150. It
                ' therefore depends on the unappended lines ending at column 119 and on each
                ' appended value plus its bar taking 10 characters.
                If PhiRad >= Val(Mid(strTemp, 120, 9)) Then
                    ' Bounds are half-open, lower inclusive and upper exclusive, so a point on a
                    ' shared edge falls in only one map.
                    If PhiRad < Val(Mid(strTemp, 130, 9)) Then
                        If LamRad >= Val(Mid(strTemp, 140, 9)) Then
                            If LamRad < Val(Mid(strTemp, 150, 9)) Then

                                'Wanting State Code from this record e.g. 24 MD 25 DC
                                StateCode = Val(Mid(strTemp, 55, 6))
                                GetQuad = Trim(Mid(strTemp, 78, 35))
                                strMatch = strTemp
                                ' A match with state code 24 or 25 ends the search. Otherwise
                                ' scanning continues, and a later match replaces the name, so the
                                ' last matching line wins.
                                If StateCode = 24 Or StateCode = 25 Then Exit For
                            End If
                        End If
                    End If
                End If
            Next
            If StateCode > 25 Then
                GetQuad = Trim(Mid(strMatch, 78, 35))
            End If
        End If
Ex:
    End Function

    Public Function GetAccession() As String

        'For HSCtr - get Accession for current SSNum        

        Dim intError As Short

        ' The error code from ReadRecord is not examined, and the function returns an empty string
        ' whatever ReadRecord does.
        ReadRecord(DesFile, intError, 0)

        Return ""

    End Function

    Public Sub GetNumDescFromDFILE(ByRef strDFileName As String, ByRef NumDesc As Short, ByRef ErrMsg As String)

        'Given *.destd file name, extract the number of descs (separated by delimiter)

        Dim strStdFileContents As String = ""

        Call FTS(strDFileName, strStdFileContents, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        ' Every "@" separates descriptions, so a trailing delimiter adds one to the count: "A@B@"
        ' splits into three pieces and gives 3.
        Dim arrStd() As String = Split(strStdFileContents, "@")

        ' NumDesc is a Short, so a count above 32767 overflows.
        NumDesc = UBound(arrStd) + 1

        Exit Sub

    End Sub

    Public Function GetPart() As String

        'For nbchts - get name of the part where desig was found

        Dim intError As Short

        ReadRecord(DesFile, intError, 0)

        Return ""

    End Function

    Public Sub GetPIDsFromDFile(ByRef strDFileName As String, ByRef arrPids() As String, ByRef NumDesc As Short,
                                ByRef ErrMsg As String)

        'Given *.destd file name, extract the SSNs separated by delimiter

        Dim strStdFileContents As String = ""

        Call FTS(strDFileName, strStdFileContents, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        ' The array is reset to one empty slot. If no valid identifier is found, the caller gets a
        ' single empty element rather than Nothing.
        ReDim arrPids(0)
        Dim arrStd() As String = Split(strStdFileContents, "@")

        NumDesc = UBound(arrStd) + 1

        Dim idx As Short
        Dim PidCount As Short
        For idx = LBound(arrStd) To UBound(arrStd)

            'Desig in col 5 length 6
            If isValidPID(Mid(arrStd(idx), 5, 6)) Then
                ' PidCount grows only on valid identifiers, so arrPids is packed from index 0
                ' while NumDesc counts every piece.
                ReDim Preserve arrPids(PidCount)
                arrPids(PidCount) = Mid(arrStd(idx), 5, 6)
                PidCount += 1
            End If

        Next

    End Sub

    Public Sub GetPIDsFromPhotoNames(ByRef PhotoDirectory As String, ByRef arrPid() As String, ByRef ErrMsg As String)

        Dim i As Integer
        Dim j As Integer
        Dim ArrayOfNames() As String
        Dim w As Short
        Dim strTemp As String = ""
        Dim ReproCode As String = ""
        Dim Dummy As String = ""
        ReDim ArrayOfNames(0)

        On Error GoTo GreenError
        ErrMsg = ""
        ' Clearing the array first lets the Nothing check after the loop detect that no name
        ' produced an identifier.
        arrPid = Nothing

        GetFileList(PhotoDirectory, "jpg", ArrayOfNames, i, False, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        For i = LBound(ArrayOfNames) To UBound(ArrayOfNames)
            If ArrayOfNames(i) <> "" Then
                ' Tildes are removed before scanning, so they cannot break up a six-character
                ' identifier.
                ArrayOfNames(i) = Replace(ArrayOfNames(i), "~", "")
                If Len(ArrayOfNames(i)) > 7 Then

                    ' Windows of six characters are tested from the left, and only the first valid
                    ' one in each name is kept. For a ten-character name, w runs 1 to 4 and covers
                    ' columns 1 through 9.
                    For w = 1 To Len(ArrayOfNames(i)) - 6
                        If isValidPID(Mid(ArrayOfNames(i), w, 6)) Then
                            ReDim Preserve arrPid(j)
                            arrPid(j) = Mid(ArrayOfNames(i), w, 6)
                            j += 1
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

        If arrPid Is Nothing Then
            ErrMsg = "No photos with pids found in " & PhotoDirectory
            Exit Sub
        Else
            ' Duplicates and blanks are removed only after every name has been scanned, and a
            ' False result from that call is reported through ErrMsg.
            If Not (RemDupsAndBlanksInArray(arrPid, True)) Then
                ErrMsg = "Unable to remove duplicates and blanks in PID array!"
                Exit Sub
            End If

        End If

        Exit Sub
GreenError:
        ' FileClose with no arguments closes every file opened with FileOpen. The runtime error
        ' text is then placed ahead of any message already in ErrMsg.
        FileClose()
        ErrMsg = Err.Description & vbNewLine & ErrMsg

    End Sub


End Module
