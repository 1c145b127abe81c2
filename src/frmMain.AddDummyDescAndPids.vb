' Two menu handlers work on a level observation file and on description data held in form-wide
' arrays indexed by four-digit station number. The first reads a description file and scans the
' observation file for stations used in one part. For each such station that has no description,
' it appends a fixed-layout placeholder record whose position is the mean of its neighbours'
' positions. The second copies the observation file line by line into a temporary file, writing
' PIDs into station and designation records, and then puts the copy in place of the source file.
Imports System.IO
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps must run in this order: ReadDFile fills the arrays, the scan marks part stations and
    ''' overwrites Des and LatLon from type-30 records, and only then are neighbours read and
    ''' records appended.
    ''' </summary>
    Private Sub mnuAddDummyDesc_Click(sender As System.Object, e As System.EventArgs) Handles mnuAddDummyDesc.Click

        Dim strPrevSta, strFinSta As String
        strPrevSta = ""
        strFinSta = ""

        Dim IndexToD(9999) As String
        Dim BbkRecs() As String
        ' FirstOrder is indexed by station number, so a station number read from the file must
        ' fall between 0 and 9999.
        Dim FirstOrder(9999) As Boolean
        Dim bbkfile As String = ""
        Dim msg As String
        ' arr lists, in slots 1 to DummyCount, the station numbers that get a dummy record.
        Dim arr(9999) As Short
        Dim Desc As String = ""
        Dim llRec As String = ""
        Dim i, n, x1, y1, PidsDesAdded, PartNum As Short
        Dim inPart, EndRecord, DummyCount As Short
        Dim dblLat(10) As Double
        Dim strTemp As String = ""
        Dim intPosCount As Short
        Dim intIdx, nn, nbr, k As Short
        Dim dbmatrix(10000, 10) As Short
        Dim dblLon(10) As Double
        Dim CurrentSSN() As String
        Dim Pid As String = ""
        Dim strObsLine As String = ""
        Dim ErrMsg As String = ""

        ReDim IndexToD(0)
        ReDim BbkRecs(0)
        ReDim CurrentSSN(0)

        On Error GoTo err_handler

        ' Val returns 0 for an empty or non-numeric entry, and the scan treats part 0 as every
        ' part.
        PartNum = Val(InputBox("Enter level part number:", "Add Dummy Point", ""))

        Dim des_dir As String = GetSetting(My.Application.Info.Title, "Settings", "DesDirectory", "")
        If FileIO.FileSystem.DirectoryExists(des_dir) Then
            OFD1.InitialDirectory = des_dir
            SFD1.InitialDirectory = des_dir
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .Filter = "(D-Files)|*.dsc"
            .Title = "Open Description File"
            ' This replaces the folder set just above for OFD1, so only SFD1 keeps the
            ' DesDirectory choice.
            .InitialDirectory = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", "")
            .DefaultExt = "dsc"
            .ShowDialog()
        End With

        ' Clearing these shared arrays keeps values from an earlier file out of this run.
        Array.Clear(Des, 0, Des.Length)
        Array.Clear(LatLon, 0, LatLon.Length)
        Array.Clear(DesEl, 0, DesEl.Length)
        Array.Clear(blnEBM, 0, blnEBM.Length)
        Array.Clear(dtSet, 0, dtSet.Length)

        bbkfile = OFD1.FileName

        ' A non-empty ErrMsg after reading is shown as a message and stops the run.
        ReadDFile(bbkfile, ErrMsg)
        If ErrMsg <> "" Then
            MsgBox(ErrMsg)
            Exit Sub
        End If

        x1 = FreeFile()

        FileOpen(x1, BbkObsFile, OpenMode.Input)

        ' The record type is in columns 8-9. A type-10 record starts a part, with the part number
        ' in columns 19-22. Its PID and final station are kept and later written into every dummy
        ' record. Types 41-43 mark the stations in columns 17-20 and 21-24 as used in the part.
        Do Until EOF(x1) = True
            strObsLine = LineInput(x1)
            Select Case Mid(strObsLine, 8, 2)
                Case "10"
                    If (Val(Mid(strObsLine, 19, 4)) = PartNum) Or (PartNum = 0) Then
                        inPart = 1
                    Else
                        inPart = 0
                    End If

                    Pid = Mid(strObsLine, 24, 8)
                    strFinSta = Mid(strObsLine, 57, 6)

                Case "30"
                    If inPart = 1 Then
                        ' A type-30 record gives the station number in 11-14, the designation in
                        ' 15-39 and a 13-character position in 68-80.
                        nn = CShort(Val(Mid(strObsLine, 11, 4)))
                        FirstOrder(nn) = True
                        Des(nn) = Trim(Mid(strObsLine, 15, 25))

                        If Trim(Mid(strObsLine, 68, 13)) = "" Then
                            LatLon(nn) = ""
                        Else
                            LatLon(nn) = Mid(strObsLine, 68, 13)
                        End If

                    End If

                Case "41"
                    If inPart = 1 Then
                        FirstOrder(Val(Mid(strObsLine, 17, 4))) = True
                        FirstOrder(Val(Mid(strObsLine, 21, 4))) = True
                    End If

                Case "42"
                    If inPart = 1 Then
                        FirstOrder(Val(Mid(strObsLine, 17, 4))) = True
                        FirstOrder(Val(Mid(strObsLine, 21, 4))) = True
                    End If

                Case "43"
                    If inPart = 1 Then
                        FirstOrder(Val(Mid(strObsLine, 17, 4))) = True
                        FirstOrder(Val(Mid(strObsLine, 21, 4))) = True
                    End If
            End Select
        Loop

        FileClose(x1)

        ' BuildNeighbor returns the station range k to EndRecord, and a k of 10000 means no
        ' running records.
        CreateBbkArray(BbkRecs, IndexToD, ErrMsg)
        BuildNeighbor(PartNum, dbmatrix, k, EndRecord, CurrentSSN, n, BbkRecs)

        If k = 10000 Then
            MsgBox("No running records found!", MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Exit Sub
        End If

        For intIdx = k To EndRecord

            ' For example, if FirstOrder(12) is True and blnDescFd(12) is False, DummyCount
            ' becomes 1 and arr(1) becomes 12.
            If FirstOrder(intIdx) And Not (blnDescFd(intIdx)) Then
                DummyCount = DummyCount + 1
                arr(DummyCount) = intIdx
            End If

        Next

        ' A blank hemisphere letter becomes N for latitude and W for longitude, and these letters
        ' open the two position lines.
        If Trim(Hemi1) = "" Then
            Hemi1 = "N"
        End If

        If Trim(Hemi2) = "" Then
            Hemi2 = "W"
        End If

        ' Append mode keeps the records already in the chosen file and adds the dummy records
        ' after them.
        FileOpen(x1, bbkfile, OpenMode.Append)

        For intIdx = 1 To DummyCount

            If Des(arr(intIdx)) = "" Then
                ' A station without a designation gets a generated one, so station 57 becomes
                ' "DUMMY POINT 57".
                Des(arr(intIdx)) = "DUMMY POINT " & arr(intIdx).ToString
            End If

            intPosCount = 0
            Array.Clear(dblLat, 0, dblLat.Length)
            Array.Clear(dblLon, 0, dblLon.Length)

            ' Column 10 of dbmatrix holds the neighbour count, and columns 1 onward hold neighbour
            ' indexes. Slot 10 of dblLat and dblLon accumulates the sums.
            For nbr = 1 To dbmatrix(arr(intIdx), 10)
                ' A position string holds latitude digits in 1-6 and longitude digits in 7-13. A
                ' dot goes after the degrees, so "3912340771234" gives "39.1234" and "077.1234".
                strTemp = LatLon(dbmatrix(arr(intIdx), nbr))

                If strTemp <> "" Then
                    intPosCount = intPosCount + 1
                    dblLat(intPosCount) = ModCalcs.DMSToRad(VB.Left(strTemp, 2) & "." & Mid(strTemp, 3, 4))
                    dblLat(10) = dblLat(10) + dblLat(intPosCount)
                    dblLon(intPosCount) = DMSToRad(Mid(strTemp, 7, 3) & "." & Mid(strTemp, 10, 4))
                    dblLon(10) = dblLon(10) + dblLon(intPosCount)
                End If

                ' Country takes the last non-blank neighbour value. State and County are always
                ' blanked, to 2 and 25 spaces.
                strTemp = Trim(Country(dbmatrix(arr(intIdx), nbr)))

                If strTemp <> "" Then
                    Country(arr(intIdx)) = strTemp
                End If

                strTemp = Trim(State(dbmatrix(arr(intIdx), nbr)))

                State(arr(intIdx)) = Space(2)

                strTemp = Trim(County(dbmatrix(arr(intIdx), nbr)))

                County(arr(intIdx)) = Space(25)

                ' Because HDat is set on every pass, the final value follows the last neighbour,
                ' with "83" used when that neighbour's value is blank. A station with no
                ' neighbours keeps its HDat.
                strTemp = Trim(HDat(dbmatrix(arr(intIdx), nbr)))

                If strTemp <> "" Then
                    HDat(arr(intIdx)) = strTemp
                Else
                    HDat(arr(intIdx)) = "83"
                End If

            Next

            ' The station is only averaged when at least one neighbour had a position and the
            ' station has none. For example, neighbour latitudes of 0.68 and 0.70 rad give 0.69.
            ' Latitude and longitude are joined back into the stored layout.
            If intPosCount > 0 And LatLon(arr(intIdx)) = "" Then
                RadToDMS(dblLat(10) / intPosCount, strTemp, 4, 0, False, False)
                LatLon(arr(intIdx)) = strTemp
                RadToDMS(dblLon(10) / intPosCount, strTemp, 4, 0, False, True)
                LatLon(arr(intIdx)) = LatLon(arr(intIdx)) & strTemp

            End If

            ' KeyInOrder is form-wide, so numbering carries on across runs and appears as four
            ' digits at the end of the PID line.
            KeyInOrder = KeyInOrder + 1
            Print(x1, "@" & Format(arr(intIdx), "0000") & Space(6) & "S")
            '2345678901234567890123456789012345678901234567890123456789012345678901234567890
            Print(x1, Fmt3(Des(arr(intIdx)), 50) & Space(50) & Space(50) & Space(35))
            '2345678901234567890123456789012345678901234567890123456789012345678901234567890

            Print(x1, Space(5) & "N" & Country(arr(intIdx)) & State(arr(intIdx)))
            '2345678901234567890123456789012345678901234567890123456789012345678901234567890
            Print(x1, Space(3) & Fmt3(County(arr(intIdx)), 25))
            '2345678901234567890123456789012345678901234567890123456789012345678901234567890
            Print(x1, "OZ 00" & Space(32) & "DN" & Space(19))
            '2345678901234567890123456789012345678901234567890123456789012345678901234567890

            Print(x1, "MNONE  " & Space(80) & Fmt3(strPrevSta, 1) & strFinSta & Space(80))
            Print(x1, Pid & Space(103) & "NCN" & Format(KeyInOrder, "0000"))
            ' The first 6 characters of the position follow the latitude letter, and characters
            ' 7-13 follow the longitude letter.
            Print(x1, "L" & Hemi1 & VB.Left(LatLon(arr(intIdx)), 6) & Space(6))
            Print(x1, Hemi2 & Mid(LatLon(arr(intIdx)), 7, 7) & Space(6) & "S")
            Print(x1, Fmt3(HDat(arr(intIdx)), 2) & Space(14) & Chr(0))
            Print(x1, "TNO DESCRIPTION SUBMITTED FOR THIS POINT.")
            Print(x1, "  TEXT CREATED BY MELVOLIO PROGRAM." & Chr(0))
            ' A line holding only Chr(0) closes each record.
            PrintLine(x1, Chr(0))

        Next

        FileClose(x1)

        MsgBox(Format(DummyCount, "") & " Dummy description(s) " & "created.", MsgBoxStyle.OkOnly, "Add Dummy Descriptions")

        Exit Sub

err_handler:

        ' FileClose with no argument closes every open file, including the appended description
        ' file.
        FileClose()

        MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation, "mnuAddDummyDesc")

        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "mnuAddDummyDesc.Click")


    End Sub

    Private Sub mnuAddPidsdes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddPidsdes.Click

        Dim msg As String = ""
        Dim x1, X2, i, k, PidsAdded As Short
        Dim Currentpid() As Short
        Dim OriginalDesig, OutFile, NotReplacedDes As String
        OriginalDesig = ""
        OutFile = ""
        NotReplacedDes = ""

        ReDim Currentpid(0)

        On Error GoTo err_handler

        Dim last_dir As String = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", "")
        ' The last folder used for descriptions is the starting point for choosing the .des file.
        GetDescripFname(last_dir, ".des", DesFile)

        x1 = FreeFile()

        ' BbkObsFile is used first and RstObsFile only when it is absent. The same order decides
        ' which file is replaced at the end.
        If File.Exists(BbkObsFile) Then
            FileOpen(x1, BbkObsFile, OpenMode.Input)

        Else

            If File.Exists(RstObsFile) Then
                FileOpen(x1, RstObsFile, OpenMode.Input)

            Else
                msg = "File not found!"
                GoTo err_handler
            End If

        End If

        X2 = FreeFile()

        ' The source stays untouched until the whole copy has been written.
        FileOpen(X2, gblAppDataFolder & "Bbk.tmp", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
        Cursor.Current = Cursors.WaitCursor

        Do Until EOF(x1) = True
            OutFile = LineInput(x1)

            ' The record tag is in columns 7-10.
            Select Case Mid(OutFile, 7, 4)
                Case "*30*"
                    i = Val(Mid(OutFile, 11, 4))

                    ' Only the first 25 characters of the loaded designation are compared, with
                    ' spaces trimmed on both sides.
                    If Trim(Mid(OutFile, 15, 25)) = Trim(VB.Left(Des(i), 25)) Then

                        ' The count includes only empty PID slots. A blank loaded PID leaves the
                        ' slot as it is.
                        If Trim(Pid(i)) <> "" And Trim(Mid(OutFile, 62, 6)) = "" Then
                            PidsAdded = PidsAdded + 1
                        End If

                        ' The line is padded to 80 characters because a Mid assignment cannot
                        ' write past the end of a string, and the PID goes in columns 62-67.
                        If Len(OutFile) < 80 Then
                            OutFile = OutFile + Space(80 - Len(OutFile))
                        End If

                        If Trim(Pid(i)) <> "" Then
                            Mid(OutFile, 62, 6) = Fmt3(Pid(i), 6)
                        End If

                    Else
                        ' A station appearing in several mismatched lines is collected once per
                        ' line.
                        k = k + 1
                        ReDim Preserve Currentpid(k)
                        Currentpid(k) = i 'Not inserted in D-file
                    End If

                Case "*90*", "*92*"
                    ' For types 90 and 92, ReadRecDesig looks up the designation in columns 24-48
                    ' and fills Desc and msg. Each insertion into columns 17-22 is counted,
                    ' whether or not the field held a PID before.
                    OriginalDesig = Trim(Mid(OutFile, 24, 25))

                    ReadRecDesig(OriginalDesig, msg)

                    If msg = "" And Trim(Desc.Pid) <> "" Then

                        'Insert PID in the observation record
                        Mid(OutFile, 17, 6) = Fmt3(Desc.Pid, 6)
                        PidsAdded = PidsAdded + 1

                    End If

            End Select

            PrintLine(X2, OutFile)

        Loop

        FileClose(x1, X2)

        ' Kill then Rename puts the copy in place of the file that was read.
        If My.Computer.FileSystem.FileExists(BbkObsFile) Then
            Kill(BbkObsFile)
            Rename(gblAppDataFolder & "Bbk.tmp", BbkObsFile)
        Else

            If My.Computer.FileSystem.FileExists(RstObsFile) Then
                Kill(RstObsFile)
                Rename(gblAppDataFolder & "Bbk.tmp", RstObsFile)
            End If

        End If

        Cursor.Current = Cursors.Default

        If k > 0 Then

            NotReplacedDes = "PIDs for the following SSNs were not inserted because" & vbCrLf
            NotReplacedDes = NotReplacedDes & "the designations in the description file did not match" & vbCrLf
            NotReplacedDes = NotReplacedDes & "those in the .hgz file: " & vbCrLf & vbCrLf

            For k = 1 To UBound(Currentpid)
                NotReplacedDes = NotReplacedDes & CStr(Currentpid(k)) & "  " & Des(Currentpid(k)) & vbCrLf
            Next

            MsgBox(NotReplacedDes, MsgBoxStyle.Critical, My.Application.Info.Title)

        End If

        MsgBox(Format(PidsAdded, "") & " PIDs added!", MsgBoxStyle.OkOnly, Nothing)

        Exit Sub

' When reached by GoTo for a missing file, no runtime error has been raised, so Err.Description is
' empty and only msg is shown.
err_handler:

        FileClose()
        Cursor.Current = Cursors.Default

        MsgBox(Err.Description & vbCrLf & msg, MsgBoxStyle.Critical, Nothing)

        SaveErrorInfo(Err.Description, msg, Me.Name, "mnuAddPidsdes.Click")

    End Sub


End Class
