' Imports survey observation files, made of fixed-column lines, into the random-access description
' file DesFile, which holds one fixed-length Desc record per station and a header in record 1.
' ImportBFile reads a file line by line and acts on the two-character record type in columns 8-9.
' Header and text lines build record 1, connection lines go to Connections.tmp, type 80 lines set
' designation and position, and type 86 lines set heights. Stations are found through the shared
' RecordNumber array, or by designation when Mthd is "Designation", and new stations are added at
' the end of the file. UpdatePosByOpusBfile loads a whole file into memory and updates existing
' records through ReadRecord and WriteRecord.
Imports System.IO
Imports System.Security
Imports System.Runtime.InteropServices
Imports Melvolio.modUtility
Imports Melvolio.modFU
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms

Partial Module modWriteDesc
    ''' <summary>
    ''' Reports its results through the three ByRef counters, which start at zero. If the datum
    ''' table cannot be found, it returns with ErrMsg unchanged and every counter still zero.
    ''' </summary>
    Public Sub ImportBFile(BFileName As String, Mthd As String, ByRef intDesigChanged As Integer, ByRef intPosChanged As Integer, ByRef intOrthoHtsChanged As Integer, ByRef ErrMsg As String)
        Dim AFileData As String = ""
        Dim AgcyName As String = ""
        Dim AryHdatms(0) As String
        Dim BFSentence As String = ""
        Dim blnWriteIt As Boolean
        Dim Designation As String = ""
        Dim BFileNum As Short
        Dim DesFileNum As Short
        Dim ConnNum As Short
        Dim intDSRecs As Integer
        Dim lngRecNum As Integer
        Dim rechdr As String = ""
        Dim recnum As Short
        Dim ScndLine As String = ""
        Dim TmpWork As String = ""
        Dim GrpCode As String = ""
        Dim MonDate As String = ""
        Dim HDatmFileName As String = ""
        Dim tmpDsgntn As String = ""
        Dim tmpCOP As String = ""
        Dim tmpState As String = ""
        Dim strFileType As String = ""
        Dim sf As Short
        Dim df As Integer
        Dim cf As Integer
        Dim mDesFileLen As Integer

        intPosChanged = 0
        intDesigChanged = 0
        intOrthoHtsChanged = 0
        ' The datum table is looked for in SupportFilePath first and then in the application
        ' folder. Its lines are later matched against type 13 lines to get a two-character datum
        ' code.
        If File.Exists(SupportFilePath & "Horizontal_Datum.dat") Then
            HDatmFileName = SupportFilePath & "Horizontal_Datum.dat"
        ElseIf File.Exists(My.Application.Info.DirectoryPath & "\Horizontal_Datum.dat") Then
            HDatmFileName = My.Application.Info.DirectoryPath & "\Horizontal_Datum.dat"
        Else
            Exit Sub
        End If

        Call FTA(HDatmFileName, AryHdatms, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub

        ' The record length is Len(Desc), so record N starts at byte (N-1)*Len(Desc). lngRecNum is
        ' the record count before the import, or 0 if DesFile does not exist. It is the upper
        ' limit of the designation search, so records added during this run are not searched.
        mDesFileLen = Len(Desc)
        If File.Exists(DesFile) Then
            lngRecNum = FileLen(DesFile) / mDesFileLen
        End If

        ' Each FreeFile call comes after the previous FileOpen, so the three handles are
        ' different. Connections.tmp is opened for Output, which empties it on every import.
        BFileNum = FreeFile()
        FileOpen(BFileNum, BFileName, OpenMode.Input)
        DesFileNum = FreeFile()
        FileOpen(DesFileNum, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, mDesFileLen)
        ConnNum = FreeFile()
        FileOpen(ConnNum, gblAppDataFolder & "Connections.tmp", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)

        ' A file that is empty or holds only one record lets type 13 rewrite the header record.
        ' Any larger file goes through ReIndex, and its header is kept.
        If LOF(DesFileNum) = 0 Or LOF(DesFileNum) = mDesFileLen Then
            blnWriteIt = True
        Else
            Call ReIndex((DesFile), ErrMsg)
            Call ClearDescVariable()
            blnWriteIt = False
        End If
        ' "83" is the datum code used when no type 13 line matches the table.
        If gblHorzDatum = "" Then
            gblHorzDatum = "83"
        End If

        Do While Not EOF(BFileNum)
            cf += 1
            BFSentence = LineInput(BFileNum)
            ' Only the first line is checked. FileClose with no arguments closes every file opened
            ' with FileOpen, including the half-opened DesFile and Connections.tmp.
            If cf = 1 Then
                If Mid(BFSentence, 11, 7) <> "HZTLOBS" Then
                    FileClose()
                    MsgBox("Invalid file type!" & vbNewLine &
                           "HZTLOBS Expected.")
                    Exit Sub
                End If
                ' Columns 19-24 give the agency code. That code, GrpCode and AgcyName are added to
                ' the end of every header built from this line.
                AFileData = Mid(BFSentence, 19, 6)
                AgcyName = ""
                Call GetAgcyGrpCode(AFileData, GrpCode, AgcyName)

                ' rechdr is made of fixed literals, then columns 73-80, 15 spaces and the record
                ' type from columns 8-9. Last come the group code, agency code and agency name,
                ' passed through Fmt3 with widths 1, 6 and 80.
                rechdr = "DN" & "02.01.02" & "WDESC   " & "06.00.18" & Mid(BFSentence, 73, 8) & Space(15) & Mid(BFSentence, 8, 2) & _
                    Fmt3(GrpCode, 1) & Fmt3(AFileData, 6) & Fmt3(AgcyName, 80)
            End If

            Select Case Mid(BFSentence, 8, 2)
                Case "10"
                    ' A type 10 line starts the header text with "A" and then columns 11-80.
                    ' DescriptiveText is the header, that text, "B" and 770 spaces.
                    TmpWork = "A" & Fmt3(Mid(BFSentence, 11, 70), 280)
                    Desc.SSNum = "0000"
                    Desc.DescriptiveText = rechdr & TmpWork & "B" & Space(770)
                Case "11"
                    ' A type 11 line adds its columns 11-80 after a single space. The width is 281
                    ' here, not 280, because TmpWork already begins with the "A" marker.
                    TmpWork = Trim(TmpWork) & " " & Mid(BFSentence, 11, 70)
                    TmpWork = Fmt3(TmpWork, 281)
                    Desc.DescriptiveText = rechdr & TmpWork & "B" & Space(770)
                Case "12"
                    ' The monument date comes from columns 11-16. A blank COP in columns 23-25
                    ' falls back to the last gblCOP. A state in columns 77-78 becomes the default
                    ' state for new stations added by later type 80 lines.
                    MonDate = Mid(BFSentence, 11, 6)
                    If Trim(Mid(BFSentence, 23, 3)) <> "" Then
                        tmpCOP = Mid(BFSentence, 23, 3)
                        Desc.MonCOP = tmpCOP
                        gblCOP = tmpCOP
                    Else
                        tmpCOP = gblCOP
                    End If
                    If Trim(Mid(BFSentence, 77, 2)) <> "" Then
                        tmpState = Mid(BFSentence, 77, 2)
                        gblState = tmpState
                    End If

                Case "13"
                    ' Table entries are compared from their fourth character on, in upper case,
                    ' with the trimmed datum name taken from column 11 onward. The first match
                    ' supplies the first two characters as the datum code.
                    For sf = LBound(AryHdatms) To UBound(AryHdatms)
                        If UCase(Mid(AryHdatms(sf), 4)) = Trim(Mid(BFSentence, 11)) Then
                            gblHorzDatum = Left(AryHdatms(sf), 2)
                            Desc.HDat = gblHorzDatum
                            Exit For
                        End If
                    Next
                    ' Record 1 is written only here. If the file has no type 13 line, text
                    ' collected from type 10 and 11 lines never reaches the file.
                    If blnWriteIt = True Then
                        FilePut(DesFileNum, Desc, 1)
                    End If
                Case "20", "22"
                    ' Each pair is written with the lower station number first. The pair ends in
                    ' "F" when the line listed it first, and in "B" otherwise. For example, 0012
                    ' and 0005 give "0005 0012 B", and equal numbers also give "B".
                    If Val(Mid(BFSentence, 11, 4)) < Val(Mid(BFSentence, 51, 4)) Then
                        PrintLine(ConnNum, Mid(BFSentence, 11, 4) & " " & Mid(BFSentence, 51, 4) & " " & "F")
                    Else
                        PrintLine(ConnNum, Mid(BFSentence, 51, 4) & " " & Mid(BFSentence, 11, 4) & " " & "B")
                    End If
                Case "52"
                    ' Type 52 lines are handled like types 20 and 22, except that the second
                    ' station number is in columns 46-49.
                    If Val(Mid(BFSentence, 11, 4)) < Val(Mid(BFSentence, 46, 4)) Then
                        PrintLine(ConnNum, Mid(BFSentence, 11, 4) & " " & Mid(BFSentence, 46, 4) & " " & "F")
                    Else
                        PrintLine(ConnNum, Mid(BFSentence, 46, 4) & " " & Mid(BFSentence, 11, 4) & " " & "B")
                    End If
                Case "80"
                    ' The station number comes from columns 11-14 and the designation from columns
                    ' 15-44. Latitude is columns 45-50, a point, then columns 51-55; for example
                    ' "385012" and "34567" give "385012.34567". Longitude is columns 57-63 and
                    ' 64-68, and the hemispheres are in columns 56 and 69.
                    recnum = Val(Mid(BFSentence, 11, 4))
                    Designation = Trim(Mid(BFSentence, 15, 30))
                    If Trim(Mid(BFSentence, 77, 2)) <> "" Then
                        tmpState = Mid(BFSentence, 77, 2)
                    End If
                    If Mthd = "Designation" Then
                        ' Every record from 2 to lngRecNum with the same designation is updated,
                        ' so duplicate designations all get the same position. Record 1, the
                        ' header, is skipped.
                        For df = 2 To lngRecNum
                            FileGet(DesFileNum, Desc, df)
                            If Trim(Desc.Designation) = Designation Then
                                ' Latitude is trimmed and passed through RemNull before the
                                ' comparison, but longitude is compared as stored. A position
                                ' whose HSource is already "A" is never replaced.
                                If Trim(RemNull(Desc.Latitude)) <> Mid(BFSentence, 45, 6) & "." & Mid(BFSentence, 51, 5) _
                                    Or Desc.Longitude <> Mid(BFSentence, 57, 7) & "." & Mid(BFSentence, 64, 5) Then
                                    If Desc.HSource <> "A" Then
                                        Desc.Latitude = Mid(BFSentence, 45, 6) & "." & Mid(BFSentence, 51, 5)
                                        Desc.Hemi1 = Mid(BFSentence, 56, 1)
                                        Desc.Longitude = Mid(BFSentence, 57, 7) & "." & Mid(BFSentence, 64, 5)
                                        Desc.Hemi2 = Mid(BFSentence, 69, 1)
                                        Desc.HDat = gblHorzDatum
                                        Desc.HOrder = Mid(BFSentence, 79, 1)
                                        ' Columns 52-54 are the middle of the latitude fraction.
                                        ' When they are blank the order and class become 4 and 0;
                                        ' otherwise the source is marked "A" and HTech is blanked.
                                        If Mid(BFSentence, 52, 3) = "   " Then
                                            Desc.HOrder = "4"
                                            Desc.HClass = "0"
                                        Else
                                            Desc.HSource = "A"
                                            Desc.HTech = " "
                                        End If
                                        intPosChanged = intPosChanged + 1
                                        FilePut(DesFileNum, Desc, df)
                                    End If
                                End If
                            End If
                        Next
                    Else
                        ' Desc is cleared first so that nothing from the previous station is
                        ' carried into this one. A RecordNumber entry of 0 means the station has
                        ' no record yet.
                        Call ClearDescVariable()
                        If RecordNumber(recnum) Then
                            FileGet(DesFileNum, Desc, RecordNumber(recnum))
                        Else
                            ' A new station gets fixed default codes, the monument date, COP and
                            ' state from earlier lines, and placeholder description text.
                            Desc.DRCode = "D"
                            Desc.Country = gblCountry
                            Desc.State = tmpState
                            Desc.Satellite = "Y"
                            Desc.MonAgcySymbol = AFileData
                            Desc.MonDate = MonDate
                            Desc.MonCOP = tmpCOP
                            Desc.SurfCat = "O"
                            Desc.SurfMkr = "Z"
                            Desc.SurfMag = "N"
                            Desc.StabOver = "D"
                            Desc.SurfSet = "00"
                            Desc.LogoAgcyCode = "NONE"
                            Desc.DescriptiveText = "NO DESCRIPTION SUBMITTED FOR THIS POINT.  TEXT CREATED BY WINDESC."

                        End If
                        ' The station number is written with four digits, so 7 becomes "0007". An
                        ' existing designation is kept and only an empty one is filled.
                        Desc.SSNum = recnum.ToString("0000")
                        If Trim(RemNull(Desc.Designation)) = "" Then
                            Desc.Designation = Designation
                            intDesigChanged = intDesigChanged + 1
                        End If
                        If Trim(RemNull(Desc.Latitude)) <> Mid(BFSentence, 45, 6) & "." & Mid(BFSentence, 51, 5) _
                            Or Desc.Longitude <> Mid(BFSentence, 57, 7) & "." & Mid(BFSentence, 64, 5) Then
                            If Desc.HSource <> "A" Then
                                Desc.Latitude = Mid(BFSentence, 45, 6) & "." & Mid(BFSentence, 51, 5)
                                Desc.Hemi1 = Mid(BFSentence, 56, 1)
                                Desc.Longitude = Mid(BFSentence, 57, 7) & "." & Mid(BFSentence, 64, 5)
                                Desc.Hemi2 = Mid(BFSentence, 69, 1)
                                Desc.HOrder = Mid(BFSentence, 79, 1)
                                Desc.HClass = " "
                                ' Lines of 83 or more characters carry their own source in column
                                ' 82 and technique in column 32. Shorter lines default to "A" and
                                ' "G".
                                If Len(BFSentence) >= 83 Then
                                    Desc.HSource = Mid(BFSentence, 82, 1)
                                    Desc.HTech = Mid(BFSentence, 32, 1)
                                Else
                                    Desc.HSource = "A"
                                    Desc.HTech = "G"
                                End If
                                Desc.HDat = gblHorzDatum
                                intPosChanged = intPosChanged + 1
                            End If
                        End If
                        ' A new station goes after the current last record. For example, with 5
                        ' records it is written as record 6, and RecordNumber keeps that number so
                        ' its type 86 line updates the same record.
                        intDSRecs = LOF(DesFileNum) / mDesFileLen
                        If RecordNumber(recnum) = 0 Then
                            RecordNumber(recnum) = intDSRecs + 1
                        End If
                        FilePut(DesFileNum, Desc, RecordNumber(recnum))
                    End If
                Case "86"
                    ' Type 86 lines are ignored in designation mode because they can only be
                    ' matched by station number.
                    If Mthd <> "Designation" Then
                        recnum = Val(Mid(BFSentence, 11, 4))
                        Call ClearDescVariable()
                        If RecordNumber(recnum) Then
                            FileGet(DesFileNum, Desc, RecordNumber(recnum))
                        End If
                        '*** Empty orthometric heights with "A"ccuracy sources are final from agency.
                        '*** Only those with "S"ource codes are keyed from scanned logsheets and can be overruled.
                        Desc.SSNum = recnum.ToString("0000")
                        If Desc.VSource <> "A" Then
                            ' The height is columns 17-20, a point, then columns 21-23, so "0123"
                            ' and "456" give "0123.456" before Fmt3 with width 10.
                            Desc.OHt = Fmt3(Mid(BFSentence, 17, 4) & "." & Mid(BFSentence, 21, 3), 10)
                            Desc.OhtUnit = "M "
                            If Mid(BFSentence, 24, 1) = "A" Then
                                Desc.VSource = "A"
                            Else : Desc.VSource = "S"
                            End If
                            Desc.VOrder = Mid(BFSentence, 25, 1)
                            Desc.VClass = Mid(BFSentence, 26, 1)
                            Desc.VDatum = Mid(BFSentence, 28, 2)
                            intOrthoHtsChanged = intOrthoHtsChanged + 1
                        End If
                        ' Ellipsoid and geoid heights are always replaced, whatever their current
                        ' source. Only the orthometric height is protected by an "A" source.
                        Desc.EHt = Fmt3(Mid(BFSentence, 46, 4) & "." & Mid(BFSentence, 50, 3), 10)
                        If Mid(BFSentence, 53, 1) = "A" Then
                            Desc.ESource = "A"
                        Else : Desc.ESource = "S"
                        End If
                        Desc.GHt = Fmt3(Mid(BFSentence, 36, 4) & "." & Mid(BFSentence, 40, 3), 10)
                        Desc.GModel = Mid(BFSentence, 43, 1)
                        Desc.GSource = "A"
                        Desc.EOrder = Mid(BFSentence, 54, 1)
                        Desc.EClass = Mid(BFSentence, 55, 1)
                        Desc.EDatum = Mid(BFSentence, 56, 1)
                        Desc.ETech = "G"
                        intDSRecs = LOF(DesFileNum) / mDesFileLen
                        If RecordNumber(recnum) = 0 Then
                            RecordNumber(recnum) = intDSRecs + 1
                        End If
                        FilePut(DesFileNum, Desc, RecordNumber(recnum))
                    End If
            End Select


        Loop
        ' Only the three handles opened here are closed. Records are already written, so nothing
        ' else is saved at the end.
        FileClose(BFileNum, DesFileNum, ConnNum)
    End Sub


    ''' <summary>
    ''' Reads the whole file with FTA and changes only stations whose record ReadRecord returns
    ''' without error. The counters are incremented from the values the caller passes in and are not
    ''' reset.
    ''' </summary>
    Public Sub UpdatePosByOpusBfile(BFileName As String, ByRef intPosUpdated As Integer, ByRef intOUpdt As Integer, ByRef intGUpdt As Integer, ByRef intEUpdt As Integer, ByRef ErrMsg As String)
        Dim AryBFile(0) As String
        Dim blnNewDesc As Boolean
        Dim ctr1 As Integer
        Dim intReadErr As Integer
        Dim strFileType As String = ""
        Dim recnum As Integer
        Call FTA(BFileName, AryBFile, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub

        ' Only type 80 lines start an update. A type 86 line is used only through the look-ahead
        ' below.
        For ctr1 = LBound(AryBFile) To UBound(AryBFile)
            Select Case Mid(AryBFile(ctr1), 8, 2)
                Case "80"
                    recnum = Val(Mid(AryBFile(ctr1), 11, 4))
                    Call ReadRecord(DesFile, intReadErr, recnum)
                    If intReadErr = 0 Then
                        ' The position is skipped only when HSource is "A" and HTech is "G"
                        ' together. Any other combination is overwritten, with technique "G" and
                        ' order "0".
                        If Desc.HSource <> "A" Or Desc.HTech <> "G" Then
                            Desc.Latitude = Mid(AryBFile(ctr1), 45, 6) & "." & Mid(AryBFile(ctr1), 51, 5)
                            Desc.Hemi1 = Mid(AryBFile(ctr1), 56, 1)
                            Desc.Longitude = Mid(AryBFile(ctr1), 57, 7) & "." & Mid(AryBFile(ctr1), 64, 5)
                            Desc.Hemi2 = Mid(AryBFile(ctr1), 69, 1)
                            Desc.HTech = "G"
                            Desc.HOrder = "0"
                            intPosUpdated += 1
                        End If
                        ' The type 86 line for the same station is used only when it directly
                        ' follows its type 80 line. Advancing ctr1 then means the loop's Next moves
                        ' past that line.
                        If ctr1 < UBound(AryBFile) AndAlso Mid(AryBFile(ctr1 + 1), 8, 2) = "86" AndAlso Val(Mid(AryBFile(ctr1 + 1), 11, 4)) = recnum Then
                            ctr1 += 1
                            If Desc.VSource <> "A" Then
                                ' Heights here are stored without Fmt3, unlike in ImportBFile. The
                                ' orthometric value is skipped when VSource is "A".
                                Desc.OHt = Mid(AryBFile(ctr1), 17, 4) & "." & Mid(AryBFile(ctr1), 21, 3)
                                Desc.VSource = Mid(AryBFile(ctr1), 25, 1)
                                Desc.VDatum = Mid(AryBFile(ctr1), 28, 2)
                                intOUpdt += 1
                            End If
                            ' The geoid height and its counter are always updated, and GSource is
                            ' cleared.
                            Desc.GHt = Mid(AryBFile(ctr1), 36, 4) & "." & Mid(AryBFile(ctr1), 40, 3)
                            Desc.GModel = Mid(AryBFile(ctr1), 43, 1)
                            Desc.GSource = ""
                            intGUpdt += 1
                            If Desc.ESource <> "A" Then
                                Desc.EHt = Mid(AryBFile(ctr1), 46, 4) & "." & Mid(AryBFile(ctr1), 50, 3)
                                Desc.ETech = Mid(AryBFile(ctr1), 53, 1)
                                Desc.EOrder = Mid(AryBFile(ctr1), 54, 1)
                                Desc.EClass = Mid(AryBFile(ctr1), 55, 1)
                                Desc.EDatum = Mid(AryBFile(ctr1), 56, 1)
                                intEUpdt += 1
                            End If
                        End If
                        ' The record is written back under the same station number, after any type
                        ' 86 data has been added to Desc.
                        Call WriteRecord(DesFile, recnum, blnNewDesc, ErrMsg)
                    End If
            End Select
        Next
    End Sub

End Module
