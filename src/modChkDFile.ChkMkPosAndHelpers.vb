' Validates the fixed-width records of a data file and writes any problems found to the open
' output file number F2. ChkMkPos checks a 46-character horizontal position record field by field,
' and ChkVMk checks an 8-character tidal record's vertical mark number. Most failing checks print
' a message and then call PrntSSNErr or PrntSSNWarn, which add the current SSN line and raise the
' module-level counters NumErrs or NumWarn, so one record can produce many messages. ChkMkPos also
' appends to the module-level strLatLon array on every call, so it can detect duplicate positions
' across earlier records. Smaller helpers check the file creation date, allowed characters and
' organization name/code agreement.
Imports VB = Microsoft.VisualBasic

Partial Module modChkDFile

    ''' <summary>
    ''' State and County come in as arguments rather than from DRec. Column layout used below: 2
    ''' latitude hemisphere, 3-14 latitude, 15 longitude hemisphere, 16-28 longitude, 29 source,
    ''' 30-31 datum, 32-35 epoch, 36-43 adjustment date, 44 order, 45 technique.
    ''' </summary>
    Private Sub ChkMkPos(ByRef DRec As String, ByRef State As String, ByRef County As String, ByRef F2 As Short)
        Dim strBuffer As String = ""
        Dim j As Short
        Dim strCounty As String = ""
        Dim strFileType As String = ""
        Dim strLat As String
        Dim dblLat As Double
        Dim strLatHem As String = ""
        Dim strLon As String
        Dim dblLon As Double
        Dim strLonHem As String = ""
        Dim strPosSource As String = ""
        Dim strPosOrder As String = ""
        Dim strPosTech As String = ""
        Dim strEpoch As String = ""
        Dim strAdjDate As String = ""
        Dim strToday As String = ""
        Dim strLoadFile As String

        ' Static, so the datum table and its flag survive between calls and FTA reads
        ' Horizontal_Datum.dat only on the first call.
        Static Datum() As String
        Static blnLoadDatumData As Boolean

        If blnLoadDatumData = False Then

            strLoadFile = SupportFilePath & "Horizontal_Datum.dat"
            FTA(strLoadFile, Datum, strFileType, strBuffer, False)
            blnLoadDatumData = True

        End If

        ' A wrong length is reported but does not stop the checks, so the field checks below still
        ' run on whatever the columns contain.
        If VB.Len(DRec) <> 46 Then
            Print(F2, "--(ERROR) Invalid horizontal position record length [")
            PrintLine(F2, VB.Len(DRec).ToString("####") & "], 46 characters expected.")
            PrntSSNErr(F2)
        End If
        'Filed Position Latitude
        strLatHem = Mid(DRec, 2, 1)
        If strLatHem <> "N" And strLatHem <> "S" Then
            PrintLine(F2, "--(ERROR) Station latitude hemisphere code [" & strLatHem & "] is invalid.")
            PrntSSNErr(F2)
        End If
        'Filed Position Latitude
        strLat = Trim(Mid(DRec, 3, 12))
        ' Latitude is expected as DDMMSS followed by the fraction, so the seventh character of a
        ' longer value must be the decimal point, e.g. "381234.12345". Only values passing that
        ' test reach IsValidDMS with a limit of 90.
        If VB.Len(strLat) > 6 And Mid(strLat, 7, 1) <> "." And Mid(strLat, 7, 1) <> " " Then
            PrintLine(F2, "--(ERROR) Station latitude [" & strLat & "] is invalid.")
            PrntSSNErr(F2)
        Else
            If IsValidDMS(strLat, 90) = False Then
                PrintLine(F2, "--(ERROR) Station latitude [" & strLat & "] is invalid.")
                PrntSSNErr(F2)
            End If
        End If
        'Convert Latitude to Radians.
        dblLat = DMSToRad(strLat)
        If dblLat < MinLatRad Or dblLat > MaxLatRad Then
            PrintLine(F2, "--(ERROR) Station latitude [" & strLat & "] not in range " & MinLatDMS & " to " & MaxLatDMS & ".")
            PrntSSNErr(F2)
        End If
        '
        If Trim(Mid(DRec, 29, 1)) = "S" And InStr(1, strLat, ".") > 0 Then
            PrintLine(F2, "--(ERROR) A scaled latitude [" & strLat & "] cannot contain a decimal.")
            PrntSSNErr(F2)
        End If
        'Filed Position Longitude
        strLonHem = Mid(DRec, 15, 1)
        If strLonHem <> "E" And strLonHem <> "W" Then
            PrintLine(F2, "--(ERROR) Station longitude hemisphere code [" & strLonHem & "] is invalid.")
            PrntSSNErr(F2)
        End If
        'Filed Position Longitude
        strLon = Trim(Mid(DRec, 16, 13))
        ' Longitude has a three-digit degree field, DDDMMSS, so the decimal point is expected as
        ' the eighth character, e.g. "0771234.12345"; IsValidDMS uses 360 as its limit.
        If VB.Len(strLon) > 7 And Mid(strLon, 8, 1) <> "." And Mid(strLon, 8, 1) <> " " Then
            PrintLine(F2, "--(ERROR) Station longitude [" & strLon & "] is invalid.")
            PrntSSNErr(F2)
        Else
            If IsValidDMS(strLon, 360) = False Then
                PrintLine(F2, "--(ERROR) Station longitude [" & strLon & "] is invalid.")
                PrntSSNErr(F2)
            End If
        End If
        'Convert Longitude to Radians.
        dblLon = DMSToRad(strLon)
        If dblLon < MinLonRad Or dblLon > MaxLonRad Then
            PrintLine(F2, "--(ERROR) Station longitude [" & strLon & "] not in range " & MinLonDMS & " to " & MaxLonDMS & ".")
            PrntSSNErr(F2)
        End If
        'State/County
        If isValidCounty(State, County) = True Then
        Else
            PrintLine(F2, "--(ERROR) Invalid State and/or County.")
            PrntSSNErr(F2)
        End If
        If Trim(Mid(DRec, 29, 1)) = "S" And InStr(1, strLon, ".") > 0 Then
            PrintLine(F2, "--(ERROR) A scaled longitude [" & strLon & "] cannot contain a decimal.")
            PrntSSNErr(F2)
        End If
        'Create the search array for duplicate mark latitude and longitude.
        ReDim Preserve strLatLon(UBound(strLatLon) + 1)
        ' strLatLon grows by one entry per call and must already be dimensioned for UBound to
        ' work. Each entry is the formatted latitude, then longitude, then the four-digit SSN; the
        ' match on the first 25 characters and the SSN read from position 26 both rely on that
        ' layout.
        strLatLon(UBound(strLatLon)) = Fmt3(strLat, 12) & Fmt3(strLon, 13) & SSN.ToString("0000")
        ' The loop stops before the new entry so it is not compared with itself; a third record at
        ' the same spot warns once for each earlier match.
        For j = LBound(strLatLon) To UBound(strLatLon) - 1
            If VB.Left(strLatLon(j), 25) = Fmt3(strLat, 12) & Fmt3(strLon, 13) Then
                PrintLine(F2, "--(WARNING) Duplicate Latitude and Longitude found (" & VB.Mid(strLatLon(j), 26, 4) & ").")
                PrntSSNWarn(F2)
            End If
        Next j
        'Filed Position Source
        strPosSource = Trim(Mid(DRec, 29, 1))
        'Filed Position Order
        strPosOrder = Trim(Mid(DRec, 44, 1))
        'Filed Position Technique
        strPosTech = Trim(Mid(DRec, 45, 1))
        '
        Select Case strPosSource
            ' The accepted combinations are source O with order 4 and technique W or X, and source
            ' S with order 4 and a blank technique; every other source, including A, is an error.
            Case ""
                PrintLine(F2, "--(ERROR) Position source code cannot be blank.")
                PrntSSNErr(F2)
            Case "A"
                PrintLine(F2, "--(ERROR) Invalid position source code [A].")
                PrntSSNErr(F2)
            Case "O"
                Select Case strPosOrder
                    Case "4"
                        If strPosTech <> "W" AndAlso strPosTech <> "X" Then
                            PrintLine(F2, "--(ERROR) Invalid position source/order/technique combination.")
                            PrntSSNErr(F2)
                        End If
                    Case Else
                        PrintLine(F2, "--(ERROR) Invalid position source/order/technique combination.")
                        PrntSSNErr(F2)
                End Select
            Case "S"
                Select Case strPosOrder
                    Case "4"
                        If strPosTech <> "" Then
                            PrintLine(F2, "--(ERROR) Horizontal position technique must be blank for a scaled position.")
                            PrntSSNErr(F2)
                        End If
                    Case Else
                        PrintLine(F2, "--(ERROR) Invalid position source/order/technique combination.")
                        PrntSSNErr(F2)
                End Select
            Case Else
                PrintLine(F2, "--(ERROR) Position source code [" & strPosSource & "] invalid.")
                PrntSSNErr(F2)
        End Select
        'Filed Position Datum
        Select Case VB.Trim(VB.Mid(DRec, 30, 2))
            Case ""
                strBuffer = "--(ERROR) Horizontal datum code cannot be blank."
            ' strBuffer starts as the invalid-code message and is cleared when the code equals the
            ' first two characters of any loaded datum entry. A failed state/datum combination
            ' then overwrites it, so this block prints at most one error per record.
            Case Else
                strBuffer = "--(ERROR) Horizontal datum code [" & VB.Trim(VB.Mid(DRec, 30, 2)) & "] is invalid."
                For j = LBound(Datum) To UBound(Datum)
                    If VB.Trim(VB.Mid(DRec, 30, 2)) = VB.Left(Datum(j), 2) Then
                        strBuffer = ""
                    End If
                Next j
                If IsValidDatumCombo(State, VB.Trim(VB.Mid(DRec, 30, 2))) = False Then
                    strBuffer = "--(ERROR) State/Horz Datum combination is [" & State & "/" & VB.Trim(VB.Mid(DRec, 30, 2)) & "] invalid."
                Else
                    ' Accepted datums other than 83 are reported as a warning only.
                    If VB.Trim(VB.Mid(DRec, 30, 2)) <> "83" Then
                        PrintLine(F2, "--(WARNING) Horizontal datum [" & VB.Trim(VB.Mid(DRec, 30, 2)) & "] found.  NAD 83/91 datum expected.")
                        PrntSSNWarn(F2)
                    End If
                End If
        End Select
        If strBuffer <> "" Then
            PrintLine(F2, strBuffer)
            PrntSSNErr(F2)
        End If
        'Filed Position Epoch.
        strEpoch = VB.Trim(VB.Mid(DRec, 32, 4))
        ' A non-blank epoch must be a year from 1850 to the current year, both ends allowed; Val
        ' turns text such as "ABCD" into 0, which fails the lower bound. A blank epoch is
        ' accepted.
        strToday = Today.ToString("yyyy")
        If strEpoch <> "" Then
            If Val(strEpoch) < 1850 Then
                PrintLine(F2, "--(ERROR) Epoch [" & strEpoch & "] must be => 1850, the base year.")
                PrntSSNErr(F2)
            Else
                If Val(strEpoch) > Val(strToday) Then
                    PrintLine(F2, "--(ERROR) Epoch [" & strEpoch & "] is invalid.")
                    PrntSSNErr(F2)
                End If
            End If
        End If
        'Filed Position Adjustment Date.
        strAdjDate = Trim(VB.Mid(DRec, 36, 8))
        ' A blank adjustment date is accepted; only a filled one goes to isValidDate.
        If Trim(strAdjDate) <> "" Then
            If isValidDate(strAdjDate) = False Then
                PrintLine(F2, "--(ERROR) Adjustment date [" & strAdjDate & "] is invalid.")
                PrntSSNErr(F2)
            End If
        End If
        'Filed Position Order and Lat/Lon decimal position.
        Select Case strPosOrder
            Case ""
                PrintLine(F2, "--(ERROR) Position order code cannot be blank.  Use '4' for a scaled position.")
                PrntSSNErr(F2)
            ' Orders 0-3, A and B need exactly five decimals of a second in both coordinates,
            ' while order 4 allows zero to two. Source checking already rejects orders other than
            ' 4, so such a record can get both messages.
            Case "0", "1", "2", "3", "A", "B"
                If NumDec(strLat, True) <> 5 Then
                    PrintLine(F2, "--(ERROR) Latitude [" & strLat & "] expected to 5 decimals of a second")
                    PrintLine(F2, VB.TAB(11), "for [" & strPosOrder & "] order position.")
                    PrntSSNErr(F2)
                End If
                If NumDec(strLon, True) <> 5 Then
                    PrintLine(F2, "--(ERROR) Longitude [" & strLon & "] expected to 5 decimals of a second")
                    PrintLine(F2, VB.TAB(11), "for [" & strPosOrder & "] order position.")
                    PrntSSNErr(F2)
                End If
            Case "4"
                Select Case NumDec(strLat, True)
                    Case 0, 1, 2
                    Case Else
                        PrintLine(F2, "--(ERROR) Latitude [" & strLat & "] expected to 0, 1, 2 decimals of a second")
                        PrintLine(F2, VB.TAB(11), "for [" & strPosOrder & "] order position.")
                        PrntSSNErr(F2)
                End Select
                Select Case NumDec(strLon, True)
                    Case 0, 1, 2
                    Case Else
                        PrintLine(F2, "--(ERROR) Longitude [" & strLon & "] expected to 0, 1, 2 decimals of a second")
                        PrintLine(F2, VB.TAB(11), "for [" & strPosOrder & "] order position.")
                        PrntSSNErr(F2)
                End Select
            Case Else
                PrintLine(F2, "--(ERROR) Position order code [" & strPosOrder & "] is invalid.")
                PrntSSNErr(F2)
        End Select
        'Test for 'W' (Scaled datum along level lines) correct coordinates (+/- 0.1 or less).
        'Test for 'X' (Scaled datum along arc) correct coordinates (+/- 0.01 or less).
        Select Case strPosTech
            ' With a blank technique there is nothing more to check, and the jump lands at the end
            ' of the Sub.
            Case ""
                GoTo ChkMkPos_Exit
            Case "W"
                ' W and X are accepted only with source O; a mismatch is reported here on top of
                ' any error from the source check above.
                If strPosSource <> "O" Then
                    PrintLine(F2, "--(ERROR) Position source code [O] expected with position technique [W].")
                    PrntSSNErr(F2)
                End If
                'Normal precision Lat/Lon to 1 decimal of a second (hundred's rounded to 0).
                If NumDec(strLat, True) <> 1 Then
                    PrintLine(F2, "--(ERROR) Latitude [" & strLat & "] expected to 1 decimal of a second")
                    PrintLine(F2, VB.TAB(11), "for position technique [W].")
                    PrntSSNErr(F2)
                End If
                If NumDec(strLon, True) <> 1 Then
                    PrintLine(F2, "--(ERROR) Longitude [" & strLon & "] expected to 1 decimal of a second")
                    PrintLine(F2, VB.TAB(11), "for position technique [W].")
                    PrntSSNErr(F2)
                End If
            Case "X"
                If strPosSource <> "O" Then
                    PrintLine(F2, "--(ERROR) Position source code [O] expected with position technique [X].")
                    PrntSSNErr(F2)
                End If
                'High precision Lat/Lon to 2 decimals of a second. (thousand's rounded;to 0 recommended if
                'trailing decimals are also 0. This is the preferred method of operation, but rarely
                'followed.
                If NumDec(strLat, True) <> 2 Then
                    PrintLine(F2, "--(ERROR) Latitude [" & strLat & "] expected to 2 decimals of a second")
                    PrintLine(F2, VB.TAB(11), "for position technique [X].")
                    PrntSSNErr(F2)
                End If
                If NumDec(strLon, True) <> 2 Then
                    PrintLine(F2, "--(ERROR) Longitude [" & strLon & "] expected to 2 decimals of a second")
                    PrintLine(F2, VB.TAB(11), "for position technique [X].")
                    PrntSSNErr(F2)
                End If
                'Check for trailing zeroes in either Lat or Lon. These trailing zeroes may also indicate that position technique X was not actually used.
                If NumDec(strLat, True) = 2 And NumDec(strLon, True) = 2 And VB.Right(strLat, 1) = "0" And VB.Right(strLon, 1) = "0" Then
                    PrintLine(F2, "--(WARNING) Should this position technique be 'W' and rounded to 1 decimal of a second?")
                    PrntSSNWarn(F2)
                End If
            Case Else
                PrintLine(F2, "--(ERROR) Position technique code [" & strPosTech & "] is invalid.")
                PrntSSNErr(F2)
        End Select

ChkMkPos_Exit:
    End Sub

    ''' <summary>
    ''' Columns 2-7 hold the mark number. blnT must be set whenever a mark number is present, and a
    ''' mark number is required whenever blnT is set.
    ''' </summary>
    Private Sub ChkVMk(ByRef DRec As String, ByRef blnT As Boolean, ByRef F2 As Short)

        If VB.Len(DRec) <> 8 Then
            Print(F2, "--(ERROR) Invalid tidal record length [")
            PrintLine(F2, VB.Len(DRec).ToString("####") & "], 8 characters expected.")
            PrntSSNErr(F2)
        End If
        'Filed Vertical Mark Number
        Dim strVMark As String = VB.Trim(VB.Mid(DRec, 2, 6))
        If strVMark = "" Then
            If blnT = True Then
                PrintLine(F2, "--(ERROR) Vertical mark number required with 'T' or 'W' Special Application Code")
                PrntSSNErr(F2)
            End If
        End If
        If strVMark <> "" Then
            If blnT = False Then
                PrintLine(F2, "--(ERROR) Spec App. code required for Tidal/Water Level marks.")
                PrntSSNErr(F2)
            End If
            ' Val catches zero and negative values such as "0" or "-5", and the Like pattern
            ' rejects any character that is not a digit, e.g. "12A".
            If Val(strVMark) <= 0 Or InStr(1, strVMark, ".") > 0 Or strVMark Like "*[!0-9]*" Then
                PrintLine(F2, "--(ERROR) Vertical mark number [" & strVMark & "] is invalid.")
                PrintLine(F2, VB.TAB(11), "The vertical mark number must be an integer and be greater than zero.")
                PrntSSNErr(F2)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ends a record error by writing the current SSN padded to four digits (7 becomes "0007") and
    ''' a blank line, then counts it in NumErrs. PrntSSNWarn below does the same for NumWarn.
    ''' </summary>
    Private Sub PrntSSNErr(ByRef F2 As Short)
        PrintLine(F2, VB.TAB(11), "SSN: " & SSN.ToString("0000"))
        PrintLine(F2, "")
        'Count the number of errors encountered.
        NumErrs = NumErrs + 1
    End Sub

    Private Sub PrntSSNWarn(ByRef F2 As Short)
        PrintLine(F2, VB.TAB(11), "SSN: " & SSN.ToString("0000"))
        PrintLine(F2, "")
        'Count the number of warning encountered.
        NumWarn = NumWarn + 1
    End Sub

    ''' <summary>
    ''' strDate is read as YYYYMMDD and rebuilt as MM/DD/YYYY, so "20030115" becomes "01/15/2003".
    ''' It must parse and fall between 1 Jan 1850 and today, both ends allowed. Errors here raise
    ''' NumErrs directly and print no SSN line.
    ''' </summary>
    Private Sub ChkFCDate(ByRef strDate As String, ByRef F2 As Short)
        Dim strFullDate As String = ""
        Dim dtMinDate As Date
        Dim dtMaxDate As Date
        Dim dtTestDate As Date

        'Test the file creation date with a 'valid' non error date range where;
        'Minimum date (error date) = 01/01/1850.
        'Maximum date (error date) = today's date.
        '
        strFullDate = VB.Mid(strDate, 5, 2) & "/" & VB.Mid(strDate, 7, 2) & "/" & VB.Left(strDate, 4)
        dtMinDate = "01/01/1850"
        dtMaxDate = DateString 'Today
        If Trim(strDate) = "" Then
            PrintLine(F2, "--(ERROR) File creation date cannot be blank.")
            PrintLine(F2, "")
            NumErrs = NumErrs + 1
        Else
            If IsDate(strFullDate) = True Then
                dtTestDate = strFullDate
                If dtTestDate < dtMinDate Or dtTestDate > dtMaxDate Then
                    PrintLine(F2, "--(ERROR) File creation date [" & strDate & "] is invalid.")
                    PrintLine(F2, "")
                    NumErrs = NumErrs + 1
                End If
            Else
                PrintLine(F2, "--(ERROR) File creation date [" & strDate & "] is invalid.")
                PrintLine(F2, "")
                NumErrs = NumErrs + 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when every character is a digit or an uppercase letter, so lowercase
    ''' fails; an empty string returns True because the loop never runs.
    ''' </summary>
    Private Function IsAlphaNum(ByRef strAN As String) As Boolean
        '******************************
        'VALIDITY TEST (normally put this in a function and exit if invalid):
        IsAlphaNum = True
        For i As Short = 1 To VB.Len(strAN)
            Select Case Asc(Mid(strAN, i, 1))
                Case 48 To 57, 65 To 90
                Case Else : IsAlphaNum = False : GoTo ExitTest
            End Select
        Next
        '******************************
ExitTest:
    End Function

    ''' <summary>
    ''' Collects every disallowed character in order, repeats included, e.g. "AB.c" gives ".c".
    ''' Allowed are space, digits, uppercase letters and ASCII 43-45, which are '+', ',' and '-'. An
    ''' empty result means the text passed.
    ''' </summary>
    Private Sub FindBadCharANSMPC(ByRef strTemp As String, ByRef strBadChar As String)

        'First clear the stBadChar variable
        strBadChar = ""
        For i As Short = 1 To Len(strTemp)
            Select Case Asc(Mid(strTemp, i, 1))
                Case 32 : 'Space : OK
                Case 43 To 45 : 'OK using +,-,,
                Case 48 To 57 : 'Numbers : OK
                Case 65 To 90 : 'CAP Letters : OK
                Case Else : strBadChar = strBadChar & Mid(strTemp, i, 1)
            End Select
        Next

    End Sub

    Private Function DoesONameMatchOCode(ByRef strOName As String, ByRef strOCode As String) As Boolean
        'Function makes sure that an entered Organization Name matches the name
        'listed for the Organization Code.
        '
        Dim strOGL As String = ""
        Dim strOGN As String = ""

        ' The name listed for the code comes back in strOGN and must equal strOName exactly for a
        ' True result; strOGL is fetched but not used.
        GetAgcyGrpCode(strOCode, strOGL, strOGN)
        If strOGN = strOName Then
            Return True
        Else
            Return False
        End If

    End Function

End Module
