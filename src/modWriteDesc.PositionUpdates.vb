' Fills in position, height and accuracy fields of a fixed-length random-access description file
' from mark data fetched for the file's PIDs. Both routines open the file with a record length
' taken from the shared Desc structure. Each reads a record into Desc, changes it in place and
' writes it back to the same record number, so Desc is the common buffer and holds the last record
' touched on return. GetPosNonPub walks the records in order and matches each one against
' pipe-delimited lines. GetPosElevAcc walks column-formatted response lines and finds the record
' from the PID's offset in the concatenated PID string. Each adds to the caller's intMksUpdt count
' and stops early when its fetch step leaves text in ErrMsg.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports Microsoft.VisualBasic.ApplicationServices
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq


Partial Module modWriteDesc

    ''' <summary>
    ''' Record 1 is never read or written; processing starts at record 2. When blnSkip is True,
    ''' records that already have a latitude are written back unchanged, so only blank positions get
    ''' filled.
    ''' </summary>
    Public Sub GetPosNonPub(ByVal DesFile As String, ByRef intMksUpdt As Short, ByVal blnSkip As Boolean, ByRef ErrMsg As String)
        '---- Retrieve lat/long, etc., if they are not already on the desc
        Dim i As Long
        Dim intFileNum As Short
        Dim recl As Long
        Dim NumRecs As Long
        Dim tmp() As String
        Dim arrIDBData() As String
        Dim arrSSN() As String
        Dim arrPids() As String
        Dim j As Short
        Dim blnMksUpdt As Boolean
        Dim blnCanUpdt As Boolean
        Dim strPids As String = ""
        ReDim tmp(0)
        ReDim arrIDBData(0)
        ReDim arrSSN(0)
        ReDim arrPids(0)


        ' The record length must match the layout of Desc, because NumRecs and every
        ' FileGet/FilePut position are derived from it.
        recl = Len(Desc)

        ' Dividing the file length by the record length gives the record count; fewer than two
        ' records means there is nothing past record 1 to process.
        NumRecs = FileLen(DesFile) / recl
        If NumRecs < 2 Then
            ErrMsg = "File empty!"
            Exit Sub
        End If

        frmMain.PB.Maximum = NumRecs
        frmMain.PB.Visible = True
        frmMain.sbStatusBar.Items.Item(1).Text = "Getting pos for non-pub marks"

        ' GetAllPids gathers the file's PIDs into arrPids, which drives the single batch fetch
        ' below. A non-empty ErrMsg from either call ends the routine before the file is opened
        ' for writing.
        Call GetAllPids(DesFile, arrSSN, arrPids, strPids, ErrMsg, False)

        If ErrMsg <> "" Then Exit Sub

        Call GetIDBDataForAllJson(arrPids, arrIDBData, gblTimeOut, ErrMsg, False)

        If ErrMsg <> "" Then Exit Sub

        intFileNum = FreeFile()
        FileOpen(intFileNum, DesFile, OpenMode.Random, , OpenShare.Shared, recl)

        For i = 2 To NumRecs
            frmMain.PB.Value = i
            FileGet(intFileNum, Desc, i)

            ' Only records with a valid PID are written back; the others are left as they are on
            ' disk.
            If isValidPID(Desc.Pid) Then

                blnMksUpdt = False
                If (blnSkip = False Or Trim(Desc.Latitude) = "") Then

                ' InStr is a quick filter; the exact test against field 4 stops a PID that only
                ' appears inside another field from matching. The first exact match wins, and tmp
                ' keeps its fields for the updates below.
                For j = LBound(arrIDBData) To UBound(arrIDBData)
                    If InStr(1, arrIDBData(j), Desc.Pid) > 0 Then
                        tmp = Split(arrIDBData(j), "|")
                        If tmp(4) = Desc.Pid Then
                            blnMksUpdt = True
                            Exit For
                        End If
                    End If
                Next j
                End If

                ' Blank descriptive fields are filled from the fetched line, but existing values
                ' are kept. A matched line must split into at least 38 fields, because fields up
                ' to index 37 are read below.
                If blnMksUpdt = True Then
                    If Trim(Desc.Designation) = "" Then
                        Desc.Designation = tmp(2)
                    End If
                    If Trim(Desc.Country) = "" Then
                        Desc.Country = tmp(6)
                    End If
                    If Trim(Desc.State) = "" Then
                        Desc.State = tmp(7)
                    End If
                    If Trim(Desc.County) = "" Then
                        Desc.County = tmp(8)
                    End If

                    ' Field 33 is the fetched value that later becomes HSource; an "A" there
                    ' allows the update by default.
                    If tmp(33) = "A" Then
                        blnCanUpdt = True
                    Else
                        blnCanUpdt = False
                    End If

                    ' The existing HSource decides whether the fetched position may replace it. An
                    ' "S" source is replaced only by a fetched source that is non-blank and not
                    ' "S", and any source other than "O" or "S" is always replaced.
                    Select Case Desc.HSource
                        Case "O"
                            If Desc.HSource = "W" And tmp(35) = "X" Then
                                blnCanUpdt = True
                            End If

                        Case "S"
                            If tmp(33) <> "S" And Trim(tmp(33)) <> "" Then
                                blnCanUpdt = True
                            End If

                        Case Else
                            blnCanUpdt = True

                    End Select

                    If blnCanUpdt Then

                        ' Field 31 holds a hemisphere letter followed by the latitude, so Left and
                        ' Mid split it; for example "N384512.12345" gives Hemi1 "N" and Latitude
                        ' "384512.12345". Only this branch adds to the count, and only when the
                        ' latitude actually changes.
                        If tmp(31) <> "" Then
                            If Desc.Latitude <> Mid(tmp(31), 2) Then intMksUpdt = intMksUpdt + 1
                            Desc.Hemi1 = Left(tmp(31), 1)
                            Desc.Latitude = Mid(tmp(31), 2)
                            Desc.Hemi2 = Left(tmp(32), 1)
                            Desc.Longitude = Mid(tmp(32), 2)
                        Else
                            ' Without field 31, fields 29 and 30 fill Lat27 and Lon27 instead,
                            ' sharing the same hemisphere fields, and the count is not increased.
                            Desc.Hemi1 = Left(tmp(29), 1)
                            Desc.Lat27 = Mid(tmp(29), 2)
                            Desc.Hemi2 = Left(tmp(30), 1)
                            Desc.Lon27 = Mid(tmp(30), 2)

                        End If

                        ' The H* and RFP fields are copied whenever the update is allowed, even if
                        ' the position itself did not change.
                        Desc.HSource = tmp(33)
                        Desc.HOrder = tmp(34)
                        Desc.HTech = tmp(35)
                        Desc.RFP = tmp(36)
                        Desc.RFPHeight = tmp(37)

                        ' Units are set only when a reference height is present; otherwise two
                        ' spaces keep the fixed-width field blank.
                        If tmp(37) <> "" Then
                            Desc.RFPUnits = "CM"
                        Else
                            Desc.RFPUnits = "  "
                        End If
                    End If
                End If

                ' Every valid-PID record is rewritten, including ones that matched nothing, which
                ' leaves their contents as they were read.
                FilePut(intFileNum, Desc, i)

            End If

        Next

        FileClose(intFileNum)

        frmMain.sbStatusBar.Items.Item(1).Text = ""


    End Sub
#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' strPids must hold the records' PIDs concatenated at six characters each, starting with
    ''' record 1, because record numbers are computed from a PID's position in it.
    ''' </summary>
    Public Sub GetPosElevAcc(ByRef DesFile As String, ByRef arrPids() As String, ByRef strPids As String, ByRef intMksUpdt As Short, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
#Enable Warning IDE1006 ' Naming Styles

        Dim strSiteInfo As String = ""
        Dim arrTokens() As String
        Dim intFileNum As Short
        Dim recl As Long
        Dim NumRecs As Long
        Dim I As Long
        Dim J As Long
        Dim K As Long
        Dim strLineT1 As String = ""
        Dim strLineT2 As String = ""
        Dim strLineT3 As String = ""
        Dim PlyDir As String = ""
        Dim strHtOCSDate As String = ""
        Dim strHtPrecCode As String = ""
        Dim strHtSCSDate As String = ""
        Dim strHtSCS As String = ""
        Dim strHtPrecGeo As String = ""
        Dim Sig2DPOS As String = ""
        Dim strHtOrthDat As String = ""
        Dim strHtOHDatSuf As String = ""
        Dim strHtOrthEpo As String = ""

        PlyDir = Path.GetDirectoryName(DesFile)

        ' GetPosEllipHts returns the whole response as CRLF-separated lines in strSiteInfo.
        Call GetPosEllipHts(arrPids, strSiteInfo, intTimeOut, ErrMsg)

        If ErrMsg <> "" Then Exit Sub

        arrTokens = Split(strSiteInfo, vbCrLf)


        recl = Len(Desc)
        NumRecs = FileLen(DesFile) / recl


        intFileNum = FreeFile()
        ' The raw response is saved as IdbRet.txt beside the description file before any record is
        ' changed.
        Call STF(PlyDir & "\IdbRet.txt", strSiteInfo, ErrMsg)

        ' The Try/Finally closes the file even if a malformed line throws during parsing.
        FileOpen(intFileNum, DesFile, OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared, recl)
        Try
        For I = LBound(arrTokens) To UBound(arrTokens)
            ' Line types are tagged in columns 7-10. An *80* line starts a new mark and clears the
            ' previous *86* and *91* lines, so each *86* line is paired with the latest *80* line
            ' before it.
            If Mid(arrTokens(I), 7, 4) = "*80*" Then

                strLineT1 = arrTokens(I)
                strLineT2 = ""
                strLineT3 = ""

            ElseIf Mid(arrTokens(I), 7, 4) = "*86*" Then

                strLineT2 = arrTokens(I)
                strLineT3 = ""
                ' The *91* accuracy line is taken only when it directly follows the *86* line.
                ' Anything else leaves strLineT3 empty and the accuracy fields untouched.
                If I < UBound(arrTokens) Then strLineT3 = arrTokens(I + 1)

                If Mid(strLineT3, 7, 4) <> "*91*" Then
                    strLineT3 = ""
                End If

                ' The record number comes from where the PID sits in strPids: position J maps to
                ' record (J+5)\6, so J=1 gives 1, J=7 gives 2 and J=13 gives 3. A PID that is not
                ' found gives J=0 and K=0.
                J = InStr(1, strPids, Left(strLineT2, 6))
                K = (J + 5) \ 6


                ' K must be above 1, so record 1 and unfound PIDs are skipped. The PID check then
                ' rejects a match that straddles two entries of strPids.
                If K > 1 Then
                    FileGet(intFileNum, Desc, K)

                    If Desc.Pid = Left(strLineT2, 6) Then

                        '---- Get height model information
                        If Trim(Desc.Designation) = "" Then
                            Desc.Designation = Mid(strLineT1, 15, 30)
                            If InStr(1, Desc.Designation, " CORS ") > 1 Then
                            End If
                        End If


                        ' Latitude and longitude are rebuilt from fixed columns with a point
                        ' inserted. Columns 45-50 and 51-55 give a 12-character value whose
                        ' characters 8-12 are the decimals, and the hemisphere letters sit at
                        ' columns 56 and 69.
                        strHtOCSDate = Mid(strLineT1, 45, 6) & "." & Mid(strLineT1, 51, 5)
                        strHtSCSDate = Mid(strLineT1, 57, 7) & "." & Mid(strLineT1, 64, 5)
                        strHtPrecCode = Mid(strLineT1, 82, 1)
                        strHtSCS = Mid(strLineT1, 79, 1)
                        strHtPrecGeo = Mid(strLineT1, 83, 1)

                        ' if CORS gives html accuracy code string as "G_", store it in desc as "0G".
                        If strHtPrecGeo = "G" And strHtSCS = " " Then strHtSCS = "0"

                        strHtOrthDat = Mid(strLineT1, 89, 2)
                        strHtOHDatSuf = Mid(strLineT1, 91, 6)
                        strHtOrthEpo = Mid(strLineT1, 98, 7) & "  "

                        ' The number of blank decimal places decides how protected an existing
                        ' position is. With no decimals the point is dropped and only an "S" or
                        ' blank source is replaced. With one decimal, a source of "A" or a
                        ' technique of "X" is kept; with two, only an "A" source is kept; with
                        ' three or more, the position is always replaced.
                        If Mid(strHtOCSDate, 8, 5) = Space(5) Then
                            If Desc.HSource = "S" Or Trim(Desc.HSource) = "" Then
                                Desc.Latitude = Replace(strHtOCSDate, ".", "")
                                Desc.Longitude = Replace(strHtSCSDate, ".", "")
                                Desc.Hemi1 = Mid(strLineT1, 56, 1)
                                Desc.Hemi2 = Mid(strLineT1, 69, 1)

                                Desc.HSource = strHtPrecCode
                                Desc.HOrder = strHtSCS
                                Desc.HTech = strHtPrecGeo

                                Desc.HDat = strHtOrthDat
                                Desc.HDatSuf = strHtOHDatSuf
                                Desc.HEpoch = strHtOrthEpo

                                intMksUpdt = intMksUpdt + 1
                            End If
                        ElseIf Mid(strHtOCSDate, 9, 4) = Space(4) Then
                            If Desc.HSource <> "A" And Desc.HTech <> "X" Then
                                Desc.Latitude = strHtOCSDate
                                Desc.Longitude = strHtSCSDate
                                Desc.Hemi1 = Mid(strLineT1, 56, 1)
                                Desc.Hemi2 = Mid(strLineT1, 69, 1)


                                Desc.HSource = strHtPrecCode
                                Desc.HOrder = strHtSCS
                                Desc.HTech = strHtPrecGeo

                                Desc.HDat = strHtOrthDat
                                Desc.HDatSuf = strHtOHDatSuf
                                Desc.HEpoch = strHtOrthEpo

                                intMksUpdt = intMksUpdt + 1
                            End If
                        ElseIf Mid(strHtOCSDate, 10, 3) = Space(3) Then
                            If Desc.HSource <> "A" Then
                                Desc.Latitude = strHtOCSDate
                                Desc.Longitude = strHtSCSDate
                                Desc.Hemi1 = Mid(strLineT1, 56, 1)
                                Desc.Hemi2 = Mid(strLineT1, 69, 1)


                                Desc.HSource = strHtPrecCode
                                Desc.HOrder = strHtSCS
                                Desc.HTech = strHtPrecGeo

                                Desc.HDat = strHtOrthDat
                                Desc.HDatSuf = strHtOHDatSuf
                                Desc.HEpoch = strHtOrthEpo

                                intMksUpdt = intMksUpdt + 1
                            End If
                        Else
                            Desc.Latitude = strHtOCSDate
                            Desc.Longitude = strHtSCSDate
                            Desc.Hemi1 = Mid(strLineT1, 56, 1)
                            Desc.Hemi2 = Mid(strLineT1, 69, 1)

                            Desc.HSource = strHtPrecCode
                            Desc.HOrder = strHtSCS
                            Desc.HTech = strHtPrecGeo

                            Desc.HDat = strHtOrthDat
                            Desc.HDatSuf = strHtOHDatSuf
                            Desc.HEpoch = strHtOrthEpo

                            intMksUpdt = intMksUpdt + 1
                        End If

                        ' The state code from columns 77-78 is always overwritten, unlike
                        ' GetPosNonPub, which fills only a blank state.
                        Desc.State = Mid(strLineT1, 77, 2)

                        ' Orthometric height fields are set only when columns 28-29 hold "88";
                        ' otherwise the existing vertical fields are kept.
                        If Mid(strLineT2, 28, 2) = "88" Then

                            Desc.OHC = UCase(Mid(strLineT2, 24, 1))

                            ' The height is rebuilt as four digits, a point, three digits and two
                            ' trailing spaces. If the columns were blank, the Trim test below
                            ' turns the lone point into ten spaces.
                            Desc.OHt = Mid(strLineT2, 17, 4) & "." & Mid(strLineT2, 21, 3) & "  "


                            Desc.VOrder = Mid(strLineT2, 25, 1)
                            Desc.VClass = Mid(strLineT2, 26, 1)
                            Desc.VDatum = Mid(strLineT2, 28, 2)
                            Desc.GHt = Mid(strLineT2, 36, 4) & "." & Mid(strLineT2, 40, 3)


                            ' The code letter in column 24 sets VSource, VTech or VOrder. Each
                            ' case sets only the fields it names and leaves the others as they
                            ' were, and an unlisted code marks the source "O" with order 3.
                            Select Case Mid(strLineT2, 24, 1)
                                Case "A"
                                    Desc.VSource = "A"
                                    Desc.VTech = "N"

                                Case "B"
                                    Desc.VSource = "B"

                                Case "C"
                                    Desc.VSource = "P"
                                    If Desc.VOrder = "P" Or Desc.VOrder = " " Then Desc.VOrder = "3"

                                Case "F"
                                    Desc.VTech = "F"

                                Case "G"
                                    Desc.VTech = "G"

                                Case "J"
                                    Desc.VTech = "G"

                                Case "K"
                                    Desc.VTech = "G"
                                    Desc.VSource = "H"

                                Case "L"
                                    Desc.VSource = "R"
                                    Desc.VOrder = "3"

                                Case "M"
                                    Desc.VSource = "S"

                                Case "P"
                                    Desc.VTech = "P"

                                Case "T"
                                    Desc.VTech = "H"

                                Case "R", "V"
                                    Desc.VTech = "T"

                                Case Else
                                    Desc.VSource = "O"
                                    Desc.VOrder = "3"

                            End Select

                            If Trim(Desc.OHt) = "." Then Desc.OHt = Space(10)

                        End If

                        ' Geoid height and model are set on every matched record, whatever the
                        ' vertical datum.
                        Desc.GHt = Mid(strLineT2, 36, 4) & "." & Mid(strLineT2, 40, 3)
                        Desc.GModel = Mid(strLineT2, 43, 1)

                        ' A blank ellipsoid height leaves just the point after Trim, so it is
                        ' replaced by eight spaces.
                        Desc.EHt = Mid(strLineT2, 46, 4) & "." & Mid(strLineT2, 50, 3)
                        If Trim(Desc.EHt) = "." Then Desc.EHt = Space(8)

                        If Mid(strLineT2, 53, 1) = "A" Then
                            Desc.ESource = "A"
                            Desc.ETech = "G"
                        End If


                        ' The letter in column 56 picks the two-character datum value; any other
                        ' letter, including a blank, clears the field to two spaces.
                        Select Case Mid(strLineT2, 56, 1)

                            Case "A"
                                Desc.EDatum = "83"

                            Case "B"
                                Desc.EDatum = "89"

                            Case "C"
                                Desc.EDatum = "90"

                            Case "D"
                                Desc.EDatum = "94"

                            Case "E"
                                Desc.EDatum = "96"

                            Case "F"
                                Desc.EDatum = "97"

                            Case "G"
                                Desc.EDatum = "00"

                            Case Else
                                Desc.EDatum = "  "

                        End Select


                        ' "cc" in columns 54-55 adds a "C" flag to SpecCS instead of setting order
                        ' and class. A blank field becomes "C", an exact "C" stays, and any other
                        ' value has "C" appended.
                        If Mid(strLineT2, 54, 2) = "cc" Then
                            If Trim(Desc.SpecCS) = "" Then
                                Desc.SpecCS = "C"
                            ElseIf Trim(Desc.SpecCS) = "C" Then
                                ' nothing
                            Else
                                Desc.SpecCS = Trim(Desc.SpecCS) & "C"
                            End If
                        Else
                            Desc.EOrder = Mid(strLineT2, 54, 1)
                            Desc.EClass = Mid(strLineT2, 55, 1)
                        End If


                        ' Columns 41-50 hold a signed number; the sign goes to CorrSn and the
                        ' digits get a leading zero. For example, "-.25" gives CorrSn "-" and
                        ' CorrNE "0.25", while ".40" gives "+" and "0.40".
                        If strLineT3 <> "" Then
                            Desc.NRANorth = Mid(strLineT3, 25, 6)
                            Desc.NRAEast = Mid(strLineT3, 35, 6)
                            Sig2DPOS = Trim(Mid(strLineT3, 41, 10))
                            If Left(Sig2DPOS, 1) = "-" Then
                                Desc.CorrSn = "-"
                                Sig2DPOS = Mid(Sig2DPOS, 2)
                            Else
                                Desc.CorrSn = "+"
                            End If
                            Desc.CorrNE = "0" & Sig2DPOS

                            Desc.NRAh = Mid(strLineT3, 55, 6)
                            Desc.AccScaled = Mid(strLineT3, 65, 1)

                        End If


                        ' The record is written back at the same number it was read from.
                        FilePut(intFileNum, Desc, K)

                    End If
                End If

            End If

        Next I
        Finally
            FileClose(intFileNum)
        End Try

    End Sub

End Module
