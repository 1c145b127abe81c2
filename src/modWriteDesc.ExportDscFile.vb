' Converts a desk file of fixed-length Desc records into a text D-file, and separately copies each
' record's latitude and longitude strings into arrays. ExportDscFile reindexes the desk and writes
' a header built from record 1, including a version stamp, slices of its descriptive text and a
' latitude/longitude bounding box from GetLatLonLimits. It then visits each entry of arrList,
' reads that station's record, normalizes fields by condition and codes, and writes an "@" line
' plus optional GU, H, L, M and T lines. Both routines read into the shared module-level Desc
' buffer, so every FileGet replaces its contents. Edits to Desc only reach the output, because
' nothing is written back to the desk.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Module modWriteDesc

    ''' <summary>
    ''' arrList is read from index 1, and the first four characters of each entry give the station
    ''' number. Marker-attribute mode is chosen by whether the module-level DesFile contains
    ''' "-ma.des", not by strDesFile.
    ''' </summary>
    Public Sub ExportDscFile(ByRef strDesFile As String, ByRef arrList() As String, ByRef DSCFile As String)
        'Creates detailed survey descriptions in text format.

        Dim InFile As Short
        Dim OutFile As Short
        Dim ErrStr As String
        Dim Str02 As String
        Dim Str03 As String
        Dim RecTyp As String
        Dim strMonGrp As String
        Dim strCnty As String
        Dim i As Short 'General purpose counter
        Dim strLogoAgcyName As String
        Dim ans1 As String
        Dim strLat As String
        Dim strLon As String
        Dim strMonAgcyName As String
        Dim strRcvrGrp As String
        Dim strRcvrAgcyName As String
        Dim temp1 As String
        Dim temp2 As String
        Dim strLogoGrp As String
        Dim strCOP As String
        Dim NumPids As Integer

        Dim dblLat1 As Double
        Dim dblLat2 As Double
        Dim dblLon1 As Double
        Dim dblLon2 As Double
        Dim dblMaxEl As Double
        Dim strHemi As String
        Dim strHemi2 As String

        Dim dblLatLim As Double
        Dim dblLonLim As Double

        Dim intRec As Integer

        Dim arrLat() As Double
        Dim arrLon() As Double

        Dim strTemp As String
        Dim strParts As String
        Dim intSplitPt As Short

        Dim oResponse As Short

        ' Buffers that GetLatLonLimits fills with per-station coordinates, sized for 10000
        ' entries.
        ReDim arrLat(9999)
        ReDim arrLon(9999)

        ' If the user answers No, the existing file is left untouched. Otherwise it goes to the
        ' recycle bin before a new one is created.
        If File.Exists(DSCFile) Then
            oResponse = MsgBox("File exists.  Overwrite?", MsgBoxStyle.YesNo, "EXPORT D-FILE")
            If oResponse = MsgBoxResult.No Then Exit Sub
            FileIO.FileSystem.DeleteFile(DSCFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End If

        'Calculate number of records in desk and number of Posids in desk

        Dim intLenDesc As Integer = Len(Desc)
        ' The record count is file length divided by record length, so a desk of 12 records gives
        ' 12. Record 1 is the header, so fewer than 2 records means there are no stations, and the
        ' routine exits silently.
        NumPids = CType(FileLen(strDesFile) / intLenDesc, Integer)
        If NumPids < 2 Then
            Exit Sub
        End If

        'reindex desk
        ReIndex(strDesFile, ErrStr)
        ' ReIndex reports failure through ErrStr. Jumping to Problem closes files and shows the
        ' message.
        If ErrStr <> "" Then GoTo Problem

        InFile = FreeFile()
        FileOpen(InFile, strDesFile, OpenMode.Random, , OpenShare.Shared, intLenDesc)

        OutFile = FreeFile()

        Cursor.Current = Cursors.WaitCursor
        With frmMain
            .PB.Maximum = NumPids
            .PB.Value = 0
            .PB.Visible = True
            .ToolStripStatusLabel1.Text = "Creating D-File..."
        End With

        ' In Binary mode each FilePut appends straight after the previous write. Every line break
        ' and null separator in the D-file is therefore written explicitly.
        FileOpen(OutFile, DSCFile, OpenMode.Binary, OpenAccess.Default)

        ' Record 1 is the header record that supplies the text slices below.
        FileGet(InFile, Desc, 1)

        ' Both tags are 18 characters; the trailing space in WINDESC keeps the version stamp at a
        ' fixed position.
        If InStr(DesFile, "-ma.des") > 0 Then
            Str02 = "DN02.01.02MARKATTR"
        Else
            Str02 = "DN02.01.02WINDESC "
        End If

        ' Version parts are two digits each, followed by today's date. For example, version 3.5
        ' with revision 2 gives "03.05.02" plus yyyyMMdd.
        Str02 = Str02 & Fmt(My.Application.Info.Version.Major, "00") & "." & Fmt(My.Application.Info.Version.Minor, "00") & "." & Fmt(gblRevision, "00") & Today.ToString("yyyyMMdd")
        FilePut(OutFile, Str02)

        ' Characters 35–138 of the header text, padded with spaces to exactly 104.
        Str02 = Mid(Desc.DescriptiveText, 35, 104)
        If Len(Str02) < 104 Then
            Str02 = Str02 & Space(104 - Len(Str02))
        End If
        FilePut(OutFile, Str02)

        ' Characters 139–419. CRLF pairs become LF before padding, so every pair removed is made
        ' up by one extra space, keeping the width at 281.
        strParts = Mid(Desc.DescriptiveText, 139, 281)
        strParts = Replace(strParts, vbCrLf, vbLf)
        If Len(strParts) < 281 Then
            strParts = strParts & Space(281 - Len(strParts))
        End If

        ' Characters 420–1190, padded in the same way to 771.
        Str03 = Mid(Desc.DescriptiveText, 420, 771)
        Str03 = Replace(Str03, vbCrLf, vbLf)
        If Len(Str03) < 771 Then
            Str03 = Str03 & Space(771 - Len(Str03))
        End If

        'Fix for minutes exceeding 60 as a result of conversion to DMS
        'Get Lat. and Lon. limits
        GetLatLonLimits(strDesFile, dblLat1, dblLon1, dblLat2, dblLon2, dblMaxEl, strHemi, strHemi2, arrLat, arrLon)

        'DMS of limits
        dblLat2 *= 3600
        ' The maximum is truncated to whole seconds and then raised by one second, and the minimum
        ' is only truncated. The box therefore still encloses every point and holds whole seconds.
        ' For example, 38.5000139° → 138600.05 s → 138600 → 138601 s → 38.5002778°.
        dblLat2 = Int(dblLat2)
        dblLat2 += 1
        dblLat2 /= 3600
        dblLatLim = DegToRad(dblLat2)
        RadToDMS(dblLatLim, strLat, 4, 0, False, True)
        ' Latitude strings drop their first character, while longitude strings are kept whole, so
        ' the two limit fields differ in width.
        strLat = Mid(strLat, 2)
        ' Limits are written as maximum latitude, minimum latitude, maximum longitude, minimum
        ' longitude, each prefixed by its hemisphere and followed by six spaces.
        Str02 = strHemi & strLat & Space(6)
        dblLat1 *= 3600
        dblLat1 = Int(dblLat1)
        dblLat1 /= 3600
        dblLatLim = DegToRad(dblLat1)
        RadToDMS(dblLatLim, strLat, 4, 0, False, True)
        strLat = Mid(strLat, 2)
        Str02 = Str02 & strHemi & strLat & Space(6)
        dblLon2 *= 3600
        dblLon2 = Int(dblLon2)
        dblLon2 += 1
        dblLon2 /= 3600
        dblLonLim = DegToRad(dblLon2)
        RadToDMS(dblLonLim, strLon, 4, 0, False, True)
        Str02 = Str02 & strHemi2 & strLon & Space(6)
        dblLon1 *= 3600
        dblLon1 = Int(dblLon1)
        dblLon1 /= 3600
        dblLonLim = DegToRad(dblLon1)
        RadToDMS(dblLonLim, strLon, 4, 0, False, True)
        Str02 = Str02 & strHemi2 & strLon & Space(6)

        ' The header tag line and the first text slice were written with no separator. The limits,
        ' the two padded slices and a single LF complete the header.
        FilePut(OutFile, Str02)
        FilePut(OutFile, strParts)
        FilePut(OutFile, Str03)
        FilePut(OutFile, vbLf)

        'For each pid
        For i = 1 To UBound(arrList)

            ' Val turns the leading digits into a station number, and RecordNumber maps it to its
            ' record in the desk.
            intRec = RecordNumber(CInt(Val(Left(arrList(i), 4))))

            ' The progress bar is only updated every tenth entry.
            If i Mod 10 = 0 Then
                frmMain.PB.Value = i
            End If

            FileGet(InFile, Desc, intRec)

            ' A DRCode of D forces condition S and point code C, and N gives I. A recognized
            ' RecCode then overrides this, and empty descriptive text overrides everything with N.
            ' For example, DRCode D with RecCode M ends as I.
            ans1 = ""
            If Desc.DRCode = "D" Then
                Desc.Condition = "S"
                ans1 = "C"
            ElseIf Desc.DRCode = "N" Then
                ans1 = "I"
            End If

            'Code points are based on presence of descriptive text rather than rec code
            Select Case Desc.RecCode
                Case "F"
                    ans1 = "C"
                Case "T"
                    ans1 = "C"
                Case "M"
                    ans1 = "I"
                Case "N"
                    ans1 = "I"
                Case "S"
                    ans1 = "C"
            End Select
            If Trim(RemNull(Desc.DescriptiveText)) = "" Then
                ans1 = "N"
            End If

            ' Names are cleared each iteration so no previous station's name is reused where no
            ' lookup runs.
            strMonAgcyName = ""
            strLogoAgcyName = ""
            strRcvrAgcyName = ""
            strCnty = ""

            'Get Monumented agency code, group code
            GetAgcyGrpCode(Desc.MonAgcySymbol, strMonGrp, strMonAgcyName)

            'Get Logo Agency code, group code (Only for existing stations; not maintenance areas)
            If InStr(DesFile, "-ma.des") = 0 Then
                ' No logo agency is looked up for conditions N, X or Y.
                Select Case Desc.Condition
                    Case "N", "X", "Y"
                        strLogoGrp = ""
                        strLogoAgcyName = ""
                    Case Else
                        GetAgcyGrpCode(Desc.LogoAgcyCode, strLogoGrp, strLogoAgcyName)
                End Select
            End If

            'Get Receiver agency code, group code
            If Desc.Condition <> "S" Then
                ' The receiver agency is skipped for condition S, which includes every DRCode D
                ' record forced to S above.
                GetAgcyGrpCode(Desc.RcvrAgcySymbol, strRcvrGrp, strRcvrAgcyName)
            Else
                strRcvrGrp = ""
                strRcvrAgcyName = ""
            End If

            'Get State, County code
            GetStateCo(Desc.State, Trim(Desc.County), strCnty)

            'Make sure Transformation can be displayed and padded.
            If Trim(RemNull(Desc.Trans)) = "" Then
                ' A single-space placeholder keeps the transformation column one character wide.
                ' The covering plat below is likewise always four characters.
                temp1 = " "
            Else
                temp1 = Desc.Trans
            End If

            'Make sure Covering Plat can be displayed and padded.
            If Trim(RemNull(Desc.Pack)) = "" Then
                temp2 = "    "
            Else
                temp2 = Fmt3(Desc.Pack, 4)
            End If

            ' The branches are exclusive and tested in order: marker-attribute mode, new or
            ' N-coded stations, condition S or blank, condition X, then everything else. The COP
            ' written later comes from whichever branch runs.
            If InStr(DesFile, "-ma.des") > 0 Then
                'This section applies to Marker Attrib. file
                If Trim(RemNull(Desc.Designation)) = Trim(RemNull(Desc.AliasName)) Then
                    ' An alias becomes "!" when it only repeats the designation, the designation
                    ' plus monument date, or "designation,designation date".
                    Desc.AliasName = "!"
                ElseIf Trim(RemNull(Desc.AliasName)) = Trim(RemNull(Desc.Designation)) & " " & Trim(RemNull(Desc.MonDate)) Then
                    Desc.AliasName = "!"
                ElseIf Trim(RemNull(Desc.AliasName)) = _
                    Trim(RemNull(Desc.Designation)) & "," & Trim(RemNull(Desc.Designation)) & _
                            " " & Trim(RemNull(Desc.MonDate)) Then
                    Desc.AliasName = "!"
                End If
            ElseIf Desc.Condition = "N" Or Desc.DRCode = "N" Then
                ' Monument and surface details are blanked to their field widths, and the COP
                ' comes from the receiver.
                Desc.Application = Space(5)
                Desc.VMNum = Space(6)
                Desc.VMNum2 = Space(6)
                Desc.VMNum3 = Space(6)
                Desc.VMNum4 = Space(6)
                Desc.SurfCat = " "
                Desc.SurfMag = " "
                Desc.SurfMkr = "  "
                Desc.SurfSet = "  "
                Desc.SurfSetPhrase = ""
                Desc.StabOver = " "
                Desc.Stamping = ""
                Desc.RFP = " "
                Desc.RFPUnits = "  "
                Desc.RFPHeight = Space(4)
                'Add reference point distance and units to D-file
                If InStr(DesFile, "-ma.des") = 0 Then
                    Desc.RPDepth = Space(4)
                    Desc.RPUnits = "  "
                    Desc.SleeveDepth = Space(4)
                    Desc.SlDepthUnits = "  "
                End If
                Desc.MonDate = Space(8)
                Desc.MonCOP = Space(3)
                Desc.MonAgcySymbol = Space(6)
                strCOP = Desc.RcvrCOP
                strMonAgcyName = Space(80)
            ElseIf Desc.Condition = "S" Or Desc.Condition = " " Then
                'Move monumented COP to receiver COP if it's a Destroyed or Obliterated station
                Desc.RcvrAgcySymbol = Space(6)
                ' The receiver fields are blanked, and the monument COP is used instead.
                Desc.RcvrCOP = Space(3)
                Desc.RcvrDate = Space(8)
                strCOP = Desc.MonCOP
            ElseIf Desc.Condition = "X" Then
                'Set SC to 'blank' if condition is X (Found By Intersection)
                Desc.SurfCat = " "
                strCOP = Desc.RcvrCOP
            Else
                strCOP = Desc.RcvrCOP
            End If

            ' RFP height and units are only kept when RFP holds a value other than F or blank.
            If Desc.RFP = "F" Or Desc.RFP = " " Or Desc.RFP = "" Then
                Desc.RFPHeight = Space(4)
                Desc.RFPUnits = "  "
            End If

            'If not an NPID, erase any reference point info
            If Desc.DRCode = "R" Then
                ' Reference point and sleeve depths are cleared for DRCode R with RecCode M, T or
                ' N, and for every DRCode N, but only outside marker-attribute mode.
                If Desc.RecCode = "M" Or Desc.RecCode = "T" Or Desc.RecCode = "N" Then
                    If InStr(DesFile, "-ma.des") = 0 Then
                        Desc.RPDepth = Space(4)
                        Desc.RPUnits = "  "
                        Desc.SleeveDepth = Space(4)
                        Desc.SlDepthUnits = "  "
                    End If
                End If
            ElseIf Desc.DRCode = "N" Then
                If InStr(DesFile, "-ma.des") = 0 Then
                    Desc.RPDepth = Space(4)
                    Desc.RPUnits = "  "
                    Desc.SleeveDepth = Space(4)
                    Desc.SlDepthUnits = "  "
                End If
            End If

            'Fix for conversion of refernce point and sleeve depth when units are feet
            If (Desc.RPUnits = "FT") Then
                ' Feet are converted to metres using 3937/1200 feet per metre. For example, "10"
                ' FT → 3.048 → "3.0", with units " M" padded to two characters.
                Desc.RPDepth = Fmt4(Val(Desc.RPDepth) / 3.280833333333333, "##.#")
                Desc.RPUnits = " M"
            End If

            If (Desc.SlDepthUnits = "FT") Then
                Desc.SleeveDepth = Fmt4(Val(Desc.SleeveDepth) / 3.280833333333333, "##.#")
                Desc.SlDepthUnits = " M"
            End If

            'Mark N for new, X for edit
            If Desc.LoadThisDesc = "N" Then
                ' The record type is the opposite of the flag: LoadThisDesc "N" yields X, and any
                ' other value yields N.
                RecTyp = "X"
            Else
                RecTyp = "N"
            End If

            If InStr(DesFile, "-ma.des") > 0 Then
                ' Marker-attribute output carries no monument, receiver or COP data; each field is
                ' blanked to its width.
                strMonGrp = " "
                Desc.MonAgcySymbol = Space(6)
                strMonAgcyName = Space(80)
                Desc.MonDate = Space(8)
                strRcvrGrp = Space(1)
                Desc.RcvrAgcySymbol = Space(6)
                strRcvrAgcyName = Space(80)
                strCOP = Space(3)
                Desc.RcvrDate = Space(8)
                If Trim(Desc.AliasName) = Trim(Desc.Designation) Then
                    Desc.AliasName = "!"
                End If
            End If

            ' Any alias containing a comma is dropped, which runs after the "!" substitutions
            ' above.
            If InStr(Desc.AliasName, ",") > 0 Then Desc.AliasName = ""

            ' The station line is built from fixed-width fields in a set order. It ends with the
            ' transformation, plat, record type, point code, a literal N and the zero-based record
            ' index in four digits, so record 17 gives "0016". Unlike the sub-lines below, it has
            ' no null terminator.
            Str02 = ("@") & Fmt3(Desc.SSNum, 4) & Fmt3(Desc.Pid, 6) & Fmt3(Desc.Condition, 1) & Fmt3(Desc.Designation, 50) & Fmt3(Desc.AliasName, 50) & Fmt3(Desc.Stamping, 50) & Fmt3(Desc.Quad, 35) & Fmt3(Desc.Application, 5) & Fmt3(Desc.Satellite, 1) & Fmt3(Desc.Country, 2) & Fmt3(Desc.State, 2) & Fmt3(strCnty, 3) & Fmt3(Desc.County, 25) & Fmt3(Desc.SurfCat, 1) & Fmt3(Desc.SurfMkr, 2) & Fmt3(Desc.SurfSet, 2) & Fmt3(Desc.SurfSetPhrase, 32) & Fmt3(Desc.StabOver, 1) & Fmt3(Desc.SurfMag, 1) & Fmt3(Desc.RFP, 1) & Fmt3(Desc.RFPHeight, 4) & Fmt3(Desc.RFPUnits, 2) & Fmt3(Desc.RPDepth, 4) & Fmt5(Desc.RPUnits, 2) & Fmt3(Desc.SleeveDepth, 4) & Fmt3(Desc.SlDepthUnits, 2) & Fmt3(strLogoGrp, 1) & Fmt3(Desc.LogoAgcyCode, 6) & Fmt3(strLogoAgcyName, 80) & Fmt3(strMonGrp, 1) & Fmt3(Desc.MonAgcySymbol, 6) & Fmt3(strMonAgcyName, 80) & Fmt3(Desc.MonDate, 8) & Fmt3(strRcvrGrp, 1) & Fmt3(Desc.RcvrAgcySymbol, 6) & Fmt3(strRcvrAgcyName, 80) & Fmt3(strCOP, 3) & Fmt3(Desc.RcvrDate, 8) & temp1 & temp2 & RecTyp & Fmt3(ans1, 1) & ("N") & (intRec - 1).ToString("0000")
            FilePut(OutFile, Str02)

            If Trim(RemNull(Desc.UdgMkr)) <> "" Then
                ' An underground-marker line is written only when a marker type is present.
                Str02 = "GU" & Fmt3(Desc.UdgMkr, 2) & Fmt3(Desc.UdgSet, 2) & Fmt3(Desc.UdgSetDate, 8) & Fmt3(Desc.UdgMag, 1) & Fmt3(Desc.UdgStab, 1) & vbNullChar
                FilePut(OutFile, Str02)
            End If

            'Add "H" record for reset mark info
            If Trim(RemNull(Desc.RstPid)) <> "" And Desc.OrigBMDest = "Y" Then
                ' A reset-mark line is written only when a reset PID exists and OrigBMDest is Y.
                Str02 = "H" & Fmt3(Desc.RstPid, 6) & Fmt3(Desc.RstDesig, 50) & vbNullChar
                FilePut(OutFile, Str02)
            End If

            ' The number of decimals in the latitude picks the horizontal source and technique.
            ' With two or more, latitude is cut to 9 characters and longitude to 10, each padded
            ' with three spaces.
            Select Case NumDec(Desc.Latitude, True)
                Case 0
                    Desc.HSource = "S"
                    Desc.HOrder = "4"
                    Desc.HClass = " "
                    Desc.HTech = " "
                Case 1
                    Desc.HSource = "O"
                    Desc.HOrder = "4"
                    Desc.HClass = " "
                    Desc.HTech = "W"
                Case Else
                    Desc.Latitude = Left(Desc.Latitude, 9) & Space(3)
                    Desc.Longitude = Left(Desc.Longitude, 10) & Space(3)
                    Desc.HSource = "O"
                    Desc.HOrder = "4"
                    Desc.HClass = " "
                    Desc.HTech = "X"
            End Select
            ' Epoch and adjustment date are blank on every L line.
            Desc.HEpoch = Space(4)
            Desc.HAdjDate = Space(8)
            Str02 = ("L") & Fmt3(Desc.Hemi1, 1) & Fmt3(Desc.Latitude, 12) & Fmt3(Desc.Hemi2, 1) & Fmt3(Desc.Longitude, 13) & Fmt3(Desc.HSource, 1) & Fmt3(Desc.HDat, 2) & Fmt3(Desc.HEpoch, 4) & Fmt3(Desc.HAdjDate, 8) & Fmt3(Desc.HOrder, 1) & Fmt3(Desc.HTech, 1) & vbNullChar
            FilePut(OutFile, Str02)

            ' The orthometric line is skipped when the height is zero or non-numeric, since Val
            ' returns 0. Source V is written as a literal "O".
            If Val(Desc.OHt) <> 0 Then
                If Desc.VSource = "V" Then
                    Str02 = ("M") & Fmt3(Desc.OHt, 10) & Fmt3(Desc.OhtUnit, 2) & ("O") & Fmt3(Desc.VDatum, 2) & Fmt3(Desc.OrthoEpoch, 4) & Fmt3(Desc.VAdjDt, 8) & Fmt3(Desc.VOrder, 1) & Fmt3(Desc.VClass, 1) & Fmt3(Desc.VTech, 1) & vbNullChar
                Else 'PartyCode was unavailable for Conventional
                    Str02 = ("M") & Fmt3(Desc.OHt, 10) & Fmt3(Desc.OhtUnit, 2) & Fmt3(Desc.VSource, 1) & Fmt3(Desc.VDatum, 2) & Fmt3(Desc.OrthoEpoch, 4) & Fmt3(Desc.VAdjDt, 8) & Fmt3(Desc.VOrder, 1) & Fmt3(Desc.VClass, 1) & Fmt3(Desc.VTech, 1) & vbNullChar
                End If
                FilePut(OutFile, Str02)
            End If

            If Trim(RemNull(Desc.DescriptiveText)) <> "" Then

                ' Only the text after the last "|" is kept, so "abc|def" exports "def". Trailing
                ' CR, LF and spaces are then removed, and CRLF becomes LF.
                strTemp = Trim(RemNull(Desc.DescriptiveText))
                intSplitPt = InStrRev(strTemp, "|")
                If intSplitPt > 0 Then
                    strTemp = Mid(strTemp, intSplitPt + 1)
                End If

                strTemp = RemEndCrLfSp(strTemp)
                strTemp = Replace(strTemp, vbCrLf, vbLf)
                Str02 = "T" & strTemp & vbNullChar
                FilePut(OutFile, Str02)
            Else
                Str02 = ""
            End If

            ' Every station ends with a null character and an LF. Where the last sub-line already
            ' ended in a null, two nulls appear in a row.
            FilePut(OutFile, Chr(0))
            FilePut(OutFile, vbLf)

        Next i

        ' Only the desk was read, so the field edits made above never change it.
        FileClose(InFile, OutFile)

        frmMain.PB.Visible = False
        frmMain.ToolStripStatusLabel1.Text = ""

        Exit Sub

' This is reached only when ReIndex fails. FileClose without arguments closes every file opened
' with FileOpen.
Problem:    FileClose()
        frmMain.PB.Visible = False
        frmMain.ToolStripStatusLabel1.Text = ""

        MsgBox(ErrStr & vbCrLf & Err.Description, MsgBoxStyle.OkOnly, "Export D-File")

    End Sub

    ''' <summary>
    ''' Copies the trimmed Latitude and Longitude strings as stored; no conversion is done. Array
    ''' index equals record number, so indexes 0 and 1 stay empty.
    ''' </summary>
    Public Sub GetLatLonDMS(ByRef strDesFName As String, ByRef arrStrLat() As String, ByRef arrStrLon() As String)
        'Returns Lat and Lon desk records in degrees, minutes, seconds format
        Dim InFile As Integer
        Dim NumPids As Integer
        Dim i As Integer
        Dim intLenDesc As Integer

        ' A missing file or an empty name returns with the arrays unchanged.
        If Not File.Exists(strDesFName) Then
            Exit Sub
        End If

        If strDesFName = "" Then
            Exit Sub
        End If
        intLenDesc = Len(Desc)

        'Calculate number of records in desk and number of Posids in desk
        NumPids = CType(FileLen(strDesFName) / intLenDesc, Integer)

        ' The arrays are sized to the record count so the last record's index fits.
        ReDim arrStrLat(NumPids)
        ReDim arrStrLon(NumPids)

        InFile = FreeFile()
        FileOpen(InFile, strDesFName, OpenMode.Random, , OpenShare.Shared, intLenDesc)

        ' Reading starts at 2, skipping the header record.
        For i = 2 To NumPids

            FileGet(InFile, Desc, i)
            arrStrLat(i) = Trim(RemNull(Desc.Latitude))
            arrStrLon(i) = Trim(RemNull(Desc.Longitude))

        Next i

        FileClose(InFile)

    End Sub

End Module
