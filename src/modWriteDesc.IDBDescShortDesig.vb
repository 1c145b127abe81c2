' Validates monument and setting code pairs, fills the shared Desc record from pipe-delimited
' marker, elevation and text records, and tidies station designations by testing for or removing
' agency logos, years and common words. It also builds a state's county list from a support file.
' Files are read from SupportFilePath, and the setting file is kept in a static buffer after its
' first successful read. LoadDescFromIDB writes straight into the module-level Desc, so header
' fields must be loaded before its elevation check can compare PIDs.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Partial Module modWriteDesc
	
    ''' <summary>
    ''' Returns True when a line of Smonuset.dat has the trimmed MCode in columns 1-2 and the
    ''' setting code, as a two-digit number, in columns 4-5. Returns False when no line matches,
    ''' including when the file text is empty.
    ''' </summary>
    Public Function IsValidSetting(ByRef MCode As String, ByRef strSetCode As String) As Boolean
        ' Static, so the file text is read once and reused by later calls; while it stays empty
        ' the read is tried again on each call.
        Static strBuf As String = ""
        Dim strRec() As String
        Dim intRec As Short
        Dim ErrMsg As String
        ErrMsg = ""
        IsValidSetting = False
        If strBuf = "" Then
            modFU.FTS(SupportFilePath & "Smonuset.dat", strBuf, ErrMsg)
        End If
        strRec = Split(strBuf, vbNewLine)
        For intRec = LBound(strRec) To UBound(strRec)
            ' The setting code goes through Val and is padded to two digits, so "7" and "07" both
            ' match "07". A non-numeric code becomes "00".
            If Trim(VB.Left(strRec(intRec), 2)) = Trim(MCode) And Trim(VB.Mid(strRec(intRec), 4, 2)) = Val(strSetCode).ToString("00") Then
                IsValidSetting = True
                Exit For
            End If
        Next intRec
    End Function
	
	''' <summary>
	''' Each flag chooses which group of Desc fields is overwritten; fields in groups whose flag is
	''' off keep their earlier values. Fields are taken by fixed position in the split record, so a
	''' record with fewer fields than an index used here raises an error.
	''' </summary>
	Public Sub LoadDescFromIDB(ByVal strMkAttrib As String, ByVal strMkElev As String, ByVal strMkText As String, ByVal Pos As Boolean, ByVal Elev As Boolean, ByVal Hdr As Boolean, ByVal Tx As Boolean, ByRef ErrMsg As String)
		Dim PID As String
		Dim MkrA() As String
        Dim GrvChg As Double
		
		PID = ""
		ReDim MkrA(0)
		ErrMsg = ""
		' A record without any "|" is ignored, and Desc is left unchanged for it.
		If InStr(strMkAttrib, "|") > 0 Then
			MkrA = Split(strMkAttrib, "|")
			If Hdr Then
				Desc.UID = MkrA(1)
				Desc.Designation = MkrA(2)
				Desc.VMNum = MkrA(3)
				Desc.Pid = MkrA(4)
				Desc.AliasName = MkrA(5)
				Desc.Country = MkrA(6)
				Desc.State = MkrA(7)
				Desc.County = MkrA(8)
				Desc.MonAgcySymbol = MkrA(9)
				Desc.MonDate = MkrA(10)
				' Positions 11 and 12 are skipped, and the receiver fields are always blanked.
				Desc.RcvrDate = ""
				Desc.RcvrAgcySymbol = ""
                Desc.Condition = MkrA(13)
                Desc.Satellite = MkrA(14)
                Desc.SurfMkr = MkrA(15)
                GetMonCatCode(Desc.SurfMkr, Desc.SurfCat)
                Desc.SurfMag = MkrA(16)
				Desc.StabOver = MkrA(17)
				Desc.SurfSet = MkrA(18)
				Desc.SurfSetPhrase = MkrA(19)
                Desc.LogoAgcyCode = MkrA(20)
                Desc.Stamping = MkrA(21)
				Desc.UdgMkr = MkrA(22)
				Desc.UdgMag = MkrA(23)
				Desc.UdgStab = MkrA(24)
				Desc.UdgSet = MkrA(25)
				Desc.UdgSetDate = MkrA(26)
				Desc.RPDepth = MkrA(27)
				Desc.SleeveDepth = MkrA(28)
				Desc.RFP = MkrA(36)
				Desc.RFPHeight = MkrA(37)
                ' Units are "CM" only when a height is present; otherwise two spaces are stored.
                If MkrA(37) <> "" Then
                    Desc.RFPUnits = "CM"
                Else
                    Desc.RFPUnits = "  "
                End If
            End If
			If Pos Then
				' Mid(…, 2) drops the leading character. For fields 31 and 32 that character is
				' kept as the hemisphere, so "N394512.3" gives Hemi1 "N" and Latitude "394512.3".
				Desc.Lat27 = VB.Mid(MkrA(29), 2)
				Desc.Lon27 = VB.Mid(MkrA(30), 2)
				Desc.Hemi1 = VB.Left(MkrA(31), 1)
				Desc.Latitude = VB.Mid(MkrA(31), 2)
				Desc.Hemi2 = VB.Left(MkrA(32), 1)
				Desc.Longitude = VB.Mid(MkrA(32), 2)
				Desc.HSource = MkrA(33)
				Desc.HOrder = MkrA(34)
				Desc.HTech = MkrA(35)
				Desc.HDat = "83"
				' Uses the Latitude and Longitude just set, so the quad is computed only when Pos
				' is on.
				Desc.Quad = modWriteDesc.GetQuad(modCalcs.DMSToRad(Desc.Latitude), modCalcs.DMSToRad(Desc.Longitude))
            End If
		End If
		
		If InStr(strMkElev, "|") > 0 Then
			
			MkrA = Split(strMkElev, "|")
			' Desc.Pid is compared with the PID in field 0. A mismatch is reported in ErrMsg, but
			' the elevation fields below are still loaded.
			If Desc.Pid <> MkrA(0) Then
				ErrMsg = "Pid does not match" & vbNewLine & "modWriteDesc.LoadDescFromIDB"
			End If
			
			If Elev Then
				Desc.OHt = MkrA(2)
				Desc.VSource = MkrA(3)
                Desc.VOrder = MkrA(12)
                Desc.VDatum = MkrA(5)
                ' "*" in the observation date field is stored as no date.
                If MkrA(7) = "*" Then
                    Desc.VObsDt = ""
                Else
                    Desc.VObsDt = MkrA(7)
                End If
				Desc.VTech = MkrA(9)
                Desc.VClass = MkrA(13)
				If MkrA(14) <> "" Then
					' Val turns the text into a number, and non-numeric text becomes 0.
					' Multiplying by 1000 then formatting to one decimal turns "0.0125" into
					' "12.5".
					GrvChg = Val(MkrA(14))
                    GrvChg = GrvChg * 1000.0#
                    Desc.ModGrav = modCalcs.Fmt(GrvChg, "#####0.0")
				End If
			End If
		End If
		
		If strMkText <> "" And Tx Then
			' Keeps the last 4900 characters, so the start of longer text is dropped.
			If Len(strMkText) > 4900 Then
				Desc.HistoricalText = VB.Right(strMkText, 4900)
			Else
				Desc.HistoricalText = strMkText
			End If
		End If
    End Sub
    ''' <summary>
    ''' Returns True if the designation holds the set year, a plausible year, or an agency word. A
    ''' designation with no separator, after \ * ? - become spaces, always returns False.
    ''' </summary>
    Public Function ContainsYrOrLogo(ByVal strDesig As String, ByVal strYrSet As String) As Boolean
        Dim Year As String
        Dim J As Integer
        Dim Buf() As String
        Dim strCGrp As String
        Dim strCat As String
        Year = Now.ToString("yyyy")
        'Replace these characters with space.
        strDesig = Replace(strDesig, "\", " ")
        strDesig = Replace(strDesig, "*", " ")
        strDesig = Replace(strDesig, "?", " ")
        strDesig = Replace(strDesig, "-", " ")
        If InStr(strDesig, " ") > 0 Then
            Buf = Split(strDesig, " ")
        Else
            Return False
        End If
        ' Tokens are tested left to right and the first rule that fires decides. "1950 TIDAL"
        ' returns True at the first token, while "TIDAL 1950" returns False.
        For J = LBound(Buf) To UBound(Buf)
            'Removing year will result in default, which contains - remove this logo.
            If Buf(J) = strYrSet Then
                Return True
            End If
            If Buf(J) = "TIDAL" Then Return False  'No datasheet has yr in desig & logo in stamping
            ' Year is a string, and with Option Strict Off it is compared numerically. Val reads
            ' leading digits, so "1990A" counts as 1990.
            If Val(Buf(J)) >= 1807 And Val(Buf(J)) <= Year Then
                Return True
            End If
            If Len(Buf(J)) > 2 And Len(Buf(J)) < 7 Then
                Select Case Buf(J)
                    Case "USGS", "PBPP", "USBR", "USE", "USACE", "USLS", "MDSRC", "MBCSM", "MSFC"
                        Return True
                End Select
                strCGrp = ""
                strCat = ""
                GetAgcyGrpCode(Buf(J), strCGrp, strCat)
                If strCat <> "" Then
                    ' The empty branch means only groups A, C and G can return True here, and
                    ' never for STATE or for the first token.
                    If strCGrp <> "A" AndAlso strCGrp <> "C" AndAlso strCGrp <> "G" Then
                    Else
                        If Buf(J) <> "STATE" And J <> 0 Then Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Removes logo, agency, year and county words from a designation and abbreviates long results.
    ''' Certain landmark words make the input come back unchanged.
    ''' </summary>
    Public Function ShortDesi(ByVal strInput As String, ByVal strYrSet As String, ByVal strCounty As String, ByVal strSetAgcy As String, ByVal strStamping As String, ByVal strLogo As String, Optional ByVal blnShorten As Boolean = True, Optional ByVal blnOverride As Boolean = False) As String
        Dim strOutput As String
        Dim J As Integer
        Dim Buf() As String
        Dim strCGrp As String
        Dim strCat As String
        strOutput = Replace(strInput, "\", " ")
        strOutput = Replace(strOutput, "*", " ")
        strOutput = Replace(strOutput, "?", " ")
        strOutput = Replace(strOutput, "-", " ")
        strLogo = Trim(modCalcs.RemNull(strLogo))
        If InStr(strOutput, " CORS ") > 0 Then
            Return strInput 'strOutput is CORS, A for ARP Station.  Too often A means airport.
        ElseIf InStr(strOutput, "AIRPORT") > 0 Then
            Return strInput
        ElseIf InStr(strOutput, "COURTHOUSE") > 0 Then
            Return strInput
        ElseIf InStr(strOutput, "CTHSE") > 0 Then
            Return strInput
        ElseIf InStr(strOutput, "CRTHSE") > 0 Then
            Return strInput
        ElseIf InStr(strOutput, " TANK") > 0 Then
            Return strInput
        ElseIf InStr(strOutput, "MICROWAVE") > 0 Then
            Return strInput
        End If
        ' A blanked token becomes "" in Buf, so later tests on that token, such as the year test,
        ' see an empty string.
        Buf = Split(strOutput, " ")
        For J = LBound(Buf) To UBound(Buf)
            If Buf(J) = "BM" And InStr(strStamping, "BM") = 0 Then
                Buf(J) = ""
            End If
            ' With county "ORANGE", "RESET ORANGE CO 3" has CO at index 2 and "ORANGE" begins with
            ' "O", so both words are removed. CO at index 1 is never handled.
            If Buf(J) = "CO" And J > 1 Then
                If VB.Left(Buf(J - 1), 1) = VB.Left(strCounty, 1) Then
                    Buf(J - 1) = ""
                    Buf(J) = ""
                End If
            End If
            ' The fixed list below applies even to the first token, but the agency-group rule
            ' spares index 0, like the year rules after it.
            If Len(Buf(J)) > 2 And Len(Buf(J)) < 7 Then
                If Not IsNumeric(Buf(J)) Then
                    strCGrp = ""
                    strCat = ""
                    GetAgcyGrpCode(Buf(J), strCGrp, strCat)
                    'Removes words common to many marks
                    If Buf(J) = "CADH" Then Buf(J) = ""
                    If Buf(J) = "CAHD" Then Buf(J) = ""
                    If Buf(J) = "CNWRR" Then Buf(J) = ""
                    If Buf(J) = "CSLC" Then Buf(J) = ""
                    If Buf(J) = "DWR" And strSetAgcy = "CADWR" Then Buf(J) = ""
                    If Buf(J) = "EBMUD" Then Buf(J) = ""
                    If Buf(J) = "GLO" Then Buf(J) = ""
                    If Buf(J) = "LACFCD" Then Buf(J) = ""
                    If Buf(J) = "LACRD" Then Buf(J) = ""
                    If Buf(J) = "LDH" Then Buf(J) = ""
                    If Buf(J) = "MWDSC" Then Buf(J) = ""
                    If Buf(J) = "MBCS" Then Buf(J) = ""
                    If Buf(J) = "MDDT" Then Buf(J) = ""
                    If Buf(J) = "MSFC" Then Buf(J) = ""
                    If Buf(J) = "PBPP" Then Buf(J) = ""
                    If Buf(J) = "PRR" Then Buf(J) = ""
                    If Buf(J) = "SOURR" Then Buf(J) = ""
                    If Buf(J) = "USE" Then Buf(J) = ""
                    If Buf(J) = "USACE" Then Buf(J) = ""
                    If Buf(J) = "USBPR" Then Buf(J) = ""
                    If Buf(J) = "USBR" Then Buf(J) = ""
                    If Buf(J) = "USGS" Then Buf(J) = ""
                    If Buf(J) = "USLS" Then Buf(J) = ""
                    If Buf(J) = "VSFC" Then Buf(J) = ""
                    If Buf(J) = strLogo Then Buf(J) = ""
                    If strCat <> "" Then
                        If strCGrp <> "A" AndAlso strCGrp <> "C" AndAlso strCGrp <> "G" Then
                        Else
                            ' STATE, FAA and ATT are kept even when their agency group is A, C or
                            ' G.
                            Select Case Buf(J)
                                Case "STATE", "FAA", "ATT"
                                Case Else
                                    If J > 0 Then Buf(J) = ""
                            End Select
                        End If
                    End If
                End If
            End If
            If J > 0 Then
                If Buf(J) = strYrSet Then
                    Buf(J) = ""
                Else
                    If blnOverride Then
                        ' Only with blnOverride are all tokens between 1806 and the current year
                        ' removed. Otherwise only a token equal to strYrSet is removed.
                        If Val(Buf(J)) >= 1806 And Val(Buf(J)) <= Now.Year Then
                            Buf(J) = ""
                        End If
                    End If
                End If
            End If
        Next
        strOutput = Join(Buf, " ")
        ' Blank tokens leave runs of spaces after Join. Two passes reduce a run of up to four
        ' spaces to one.
        strOutput = Replace(strOutput, "  ", " ")
        strOutput = Replace(strOutput, "  ", " ")
        ' If every word was removed, the original input is returned.
        If Trim(strOutput) = "" Then Return strInput
        ' The trailing " C OF LA" is removed only for LOS ANGELES county.
        If Right(strOutput, 8) = " C OF LA" And strCounty = "LOS ANGELES" Then
            strOutput = Replace(strOutput, " C OF LA", "")
        End If
        ' Abbreviations apply only to results longer than 25 characters. "REFERENCE MARK" is
        ' replaced before MARK and REFERENCE, so it becomes "RM" rather than "REF MK".
        If Len(strOutput) > 25 And blnShorten Then
            strOutput = Regex.Replace(strOutput, "\bREFERENCE MARK\b", "RM")
            strOutput = Regex.Replace(strOutput, "\bAZIMUTH\b", "AZ")
            strOutput = Regex.Replace(strOutput, "\bBOUNDARY\b", "BDY")
            strOutput = Regex.Replace(strOutput, "\bCOURTHOUSE\b", "CTHSE")
            strOutput = Regex.Replace(strOutput, "\bCUPOLA\b", "CUP")
            strOutput = Regex.Replace(strOutput, "\bLIGHTHOUSE\b", "LH")
            strOutput = Regex.Replace(strOutput, "\bLOOKOUT TOWER\b", "LOT")
            strOutput = Regex.Replace(strOutput, "\bMARK\b", "MK")
            strOutput = Regex.Replace(strOutput, "\bMEMORIAL\b", "MEM")
            strOutput = Regex.Replace(strOutput, "\bMONUMENT\b", "MON")
            strOutput = Regex.Replace(strOutput, "\bNEAR\b", "NR")
            strOutput = Regex.Replace(strOutput, "\bREFERENCE\b", "REF")
            strOutput = Regex.Replace(strOutput, "\bTANK\b", "TK")
            strOutput = Regex.Replace(strOutput, "\bTELEPHONE\b", "TEL")
            strOutput = Regex.Replace(strOutput, "\bTELEVISION\b", "TV")
            strOutput = Regex.Replace(strOutput, "\bTOWNSHIP\b", "TWP")
            strOutput = Regex.Replace(strOutput, "\bTRANSMISSION\b", "TRANSM")
            strOutput = Regex.Replace(strOutput, "\bTRAVERSE\b", "TRAV")
            strOutput = Regex.Replace(strOutput, "\bVETERANS\b", "VET")
            strOutput = Regex.Replace(strOutput, "\bWATER\b", "W")
        End If
        strOutput = Trim(strOutput)
        Return strOutput
    End Function

    Public Sub GetCountyArray(ByRef strState As String, ByRef arrCounty() As String, ByRef ErrMsg As String)
		Dim strFileType As String
		Dim arrCountry() As String
		Dim FoundStates As Boolean
		Dim I As Short
		Dim J As Integer
		
		
		strFileType = ""
		ReDim arrCountry(0)
		ReDim arrCounty(0)
		I = - 1
		
		modFU.FTA(SupportFilePath & "Country.dat", arrCountry, strFileType, ErrMsg, False)
		If ErrMsg <> "" Then Exit Sub

        For J = LBound(arrCountry) To UBound(arrCountry)
            If VB.Left(arrCountry(J), 2) = "RB" And VB.Mid(arrCountry(J), 5, 2) = strState Then
                FoundStates = True
            ElseIf FoundStates Then
                If VB.Left(arrCountry(J), 2) = "RC" Then
                    I = I + 1
                    ReDim Preserve arrCounty(I)
                    arrCounty(I) = Trim(VB.Mid(arrCountry(J), 9))
                Else
                    Exit For
                End If
            End If
        Next J


    End Sub

End Module
