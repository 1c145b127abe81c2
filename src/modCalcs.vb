' Parses and formats angles as degrees-minutes-seconds text, decimal degrees and radians, converts
' distance, temperature and pressure units and range-checks readings, pads numbers, stations and
' coordinates into fixed-width text, cleans record strings, sorts and averages small arrays, and
' solves plane problems such as forward and inverse offsets, line intersection and
' point-in-polygon tests. The module keeps no state beyond the MF constant, so each routine can be
' called on its own. Several build on others: the DMS parsers feed DegToRad, the padding
' formatters rely on NumDec and Fmt, FmtLatOrLon and DMToDMS call DegToDMS, Supplement and
' Explement pair DMSToRad with RadToDMS, and DirIntersect finishes with ForwardXY. Option Strict
' Off allows the implicit conversions between strings, objects and numbers that many routines
' depend on.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module modCalcs
    ''' <summary>
    ''' Used as a divisor for the foot-based units in ConvToMt and as a multiplier in isValidPress;
    ''' 100 divided by it is 30.4800610, slightly more than the 30.48 m that the IFT case gives for
    ''' 100 units.
    ''' </summary>
    Public Const MF As Double = 3.28083333333333 ' Meters to feet conversion factor
    ''' <summary>
    ''' Each null becomes a space, so the result keeps the input's length; RemCrLfNull deletes nulls
    ''' instead.
    ''' </summary>
    Public Function RemNull(ByRef mytext As String) As String

        '---Removes null characters; example application from a network card ID

        RemNull = Replace(mytext, Chr(0), " ")
    End Function

    ''' <summary>
    ''' Accepted layouts: fields split by the first of -, space, comma, colon or period found after
    ''' the first character, tested in that order; a period alone marks either DDD.MMSS or DDMMSS.s;
    ''' no separator means a packed DDDMMSS string whose last four digits are minutes and seconds.
    ''' Rejected input, or minutes or seconds of 60 or more, returns 0, the same value as a genuine
    ''' zero angle. CheckZeniths calls this for both zenith readings.
    ''' </summary>
    Public Function DMSToDeg(ByRef DegMinSec As String) As Double
        '-------------------------------------------------------------------------------
        ' Accepts degrees, minutes and seconds, returns the angle in degrees

        Dim dblHold As Double
        Dim blnMinus As Boolean
        Dim arrStrings() As String
        Dim intLen As Short
        Dim strTemp As String = ""
        Dim strD As String = ""
        Dim strM As String = ""
        Dim strS As String = ""
        Dim strHoldSep As String = ""

        '---Fix for bug in .ttr file for topex or mining
        '    degrees,minutes.- (minutes and a period)
        strTemp = Trim(DegMinSec)
        ' A plus sign is tolerated only as the first character; any later plus, or any *, #, ( or
        ' ), rejects the string. "+45-30" passes this test and Val reads "+45" as 45, while
        ' "45+30" returns 0.
        If InStr(1, strTemp, "+") > 1 Or InStr(1, strTemp, "*") > 0 Or InStr(1, strTemp, "#") > 0 Or InStr(1, strTemp, "(") > 0 Or InStr(1, strTemp, ")") > 0 Then
            Return 0
        End If

        '---Check for a minus
        If Left(strTemp, 1) = "-" Then
            ' The sign is stripped here and reapplied after conversion so only the magnitude goes
            ' through field parsing: "-45-30-00" is parsed as "45-30-00" and ends as -45.5.
            blnMinus = True
            strTemp = Mid(strTemp, 2)
        Else
            blnMinus = False
        End If

        '---Define the sign separating the degrees, minutes and seconds
        If InStr(strTemp, "-") > 1 Then
            ' A separator only counts if it is not the first character, and earlier tests win: "45
            ' 30.5" splits on the space, leaving "30.5" to be read as decimal minutes, and a
            ' period is chosen only when no -, space, comma or colon is present.
            strHoldSep = "-"
        ElseIf InStr(strTemp, " ") > 1 Then
            strHoldSep = " "
        ElseIf InStr(strTemp, ",") > 1 Then
            strHoldSep = ","
        ElseIf InStr(strTemp, ":") > 1 Then
            strHoldSep = ":"
        ElseIf InStr(strTemp, ".") > 1 Then
            strHoldSep = "."
        Else
            strHoldSep = ""
        End If

        '---Break it up
        If strHoldSep = "." Then
            intLen = InStr(strTemp, strHoldSep)

            If intLen <> 0 Then
                ' A period after position 5 means packed DDDMMSS.s, with the two digits before the
                ' last four as minutes: "12345.6" has its period at 6 and gives 1 degree, 23
                ' minutes and 45.6 seconds.
                If intLen > 5 Then
                    strD = Left(strTemp, intLen - 5)
                    strM = Mid(strTemp, intLen - 4, 2)
                    strS = Mid(strTemp, intLen - 2)
                Else
                    ' Otherwise the period separates degrees from MMSS plus decimal seconds:
                    ' "45.30155" gives "45", "30" and "15" & "." & "5", so 45 degrees 30 minutes
                    ' 15.5 seconds.
                    strD = Left(strTemp, intLen - 1)
                    strM = Mid(strTemp, intLen + 1, 2)
                    strS = Mid(strTemp, intLen + 3, 2) & "." & Mid(strTemp, intLen + 5)
                End If
            Else
                strD = Trim(strTemp)
            End If
        ElseIf strHoldSep = "" Then
            '---The length must be greater than 4
            If Len(strTemp) > 4 Then
                ' With no separator the last four characters are MMSS and all before them is
                ' degrees, so "1234530" gives 123, 45 and 30; four or fewer characters return 0.
                strD = Left(strTemp, Len(strTemp) - 4)
                strM = Mid(strTemp, Len(strTemp) - 3, 2)
                strS = Right(strTemp, 2)
            Else
                Return 0
            End If
        Else
            ' Only the first three pieces are used; a missing piece stays empty and Val reads it
            ' as 0, so "45-30" gives 45.5.
            arrStrings = Split(strTemp, strHoldSep)

            strD = arrStrings(0)
            If UBound(arrStrings) > 0 Then strM = arrStrings(1)
            If UBound(arrStrings) > 1 Then strS = arrStrings(2)
        End If

        ' Minutes or seconds of 60 or more reject the whole input rather than carrying. A valid
        ' trace: "45-30-15" gives 45 + 30 / 60 + 15 / 3600 = 45.5041667.
        If Val(strM) >= 60 Or Val(strS) >= 60 Then
            Return 0
        Else
            '---Convert to degrees
            dblHold = Val(strD) + Val(strM) / 60 + Val(strS) / 3600

            '---Add in the minus
            If blnMinus = True Then dblHold = -dblHold

            '---All done, return the decimal value
            Return dblHold
        End If

    End Function

    ''' <summary>
    ''' Computes the same value as DegToRad; 180 gives Math.PI.
    ''' </summary>
    Public Function Deg2Rad(ByRef X As Double) As Double

        '---Converts degrees to radians

        Deg2Rad = X * Math.PI / 180

    End Function

    Public Function Rad2Deg(ByRef X As Double) As Double

        '---Converts radians to degrees

        Rad2Deg = X * 180 / Math.PI

    End Function

    ''' <summary>
    ''' 2 * Atan(1) is pi / 2, so the result is pi / 2 - Atan(X), which lies between 0 and pi:
    ''' Acot(0) is pi / 2 and Acot(1) is pi / 4.
    ''' </summary>
    Public Function Acot(ByRef X As Double) As Double

        '---Returns the arc cotangent of X

        Acot = 2 * Math.Atan(1) - Math.Atan(X)

    End Function

    Public Function fabs(ByRef X As Double) As Double

        '---Returns absolute value (similar to 'C' function named "fabs")

        fabs = Math.Abs(X)

    End Function

    ''' <summary>
    ''' Matching is case-insensitive through UCase but untrimmed, so only the listed spellings,
    ''' including the punctuated and spaced variants, are recognised; units matching no case fall
    ''' out of the Select and the function returns its default of 0. FT, SFT, FEET and FOOT divide
    ''' by MF whereas IFT multiplies by 0.3048, so 100 FT gives 30.4800610 m and 100 IFT gives 30.48
    ''' m. YD and SM also build on MF: 1 SM gives 5280 / MF, about 1609.347 m.
    ''' </summary>
    Function ConvToMt(ByRef Distance As Double, ByRef DistanceUnits As String) As Double
        '-------------------------------------------------------------------------------
        ' Accepts a distance and units and converts it to meters
        ' Units are: CM, MT, M, METER, METERS, KM, K, FT, SFT, FEET, FOOT,
        ' IFT, IN, INCH, INCHES, KF, MM, YD, SM

        '---Convert the entry to capital letters
        Select Case UCase(DistanceUnits)
            Case "CM", "CM."
                Return Distance / 100
            Case "MT", "M", "METER", "METER.", "METER,", "METERS", "METERS.", "METERS,"
                Return Distance
            Case "KM", "K", "K ", " K"
                Return Distance * 1000
            Case "FT", "FT.", "FT,", "SFT", "FEET", "FEET.", "FEET,", "FOOT", "FOOT.", "FOOT,"
                Return Distance / MF
            Case "IFT"
                Return Distance * 0.3048
            Case "IN", "IN.", "INCH", "INCH.", "INCH,", "INCHES", "INCHES.", "INCHES,"
                Return Distance / 39.37
            Case "KF"
                Return Distance * 1000 / MF
            Case "MM"
                Return Distance / 1000
            Case "YD", "YARDS)"
                Return Distance * 3 / MF
            Case "SM"
                Return Distance * 5280 / MF
        End Select
    End Function

    ''' <summary>
    ''' Divides by 1.609 and takes the precision from the input text: exactly two digits after the
    ''' period give two decimals, anything else one. "10.25" gives "6.37", "10" gives "6.2", and
    ''' text Val cannot read becomes "0.0".
    ''' </summary>
    Public Function KMToMI(ByVal strKM As String) As String
        '-------------------------------------------------------------------------------
        Dim dblHold As Double

        dblHold = Val(strKM) / 1.609

        If InStr(1, strKM, ".") > 0 Then
            If Len(strKM) - InStr(1, strKM, ".") = 2 Then
                Return dblHold.ToString("####0.00")
            Else
                Return dblHold.ToString("####0.0")
            End If
        Else
            Return dblHold.ToString("####0.0")
        End If

    End Function
    ''' <summary>
    ''' After dropping any folder part, the name is split on the first separator type present,
    ''' tested in the order -, _ and space, and the first piece whose leading six characters pass
    ''' isValidPID wins; with no separator the name's own first six characters are tried. Only one
    ''' separator type is used, so "x_AB1234-y.txt" splits on - and finds nothing. "AB1234-site.txt"
    ''' returns "AB1234"; no match returns an empty string.
    ''' </summary>
    Public Function FindPid(ByVal strFileName As String) As String
        Dim ss() As String
        Dim Temp As Short
        Dim hold As String = ""
        ' Extract a pid from a marker name. 

        If InStr(strFileName, "\") > 0 Then
            ' Only a backslash triggers the folder strip; Path.GetFileName keeps the extension,
            ' which does not matter because only six-character prefixes are tested.
            strFileName = System.IO.Path.GetFileName(strFileName)
        End If

        If InStr(1, strFileName, "-") > 0 Then
            ss = Split(strFileName, "-")

            For Temp = LBound(ss) To UBound(ss)
                If isValidPID(Left(ss(Temp), 6)) Then
                    hold = Left(ss(Temp), 6)
                    Exit For
                End If
            Next Temp
        ElseIf InStr(1, strFileName, "_") > 0 Then
            ss = Split(strFileName, "_")

            For Temp = LBound(ss) To UBound(ss)
                If isValidPID(Left(ss(Temp), 6)) Then
                    hold = Left(ss(Temp), 6)
                    Exit For
                End If
            Next Temp
        ElseIf InStr(1, strFileName, " ") > 0 Then
            ss = Split(strFileName, " ")

            For Temp = LBound(ss) To UBound(ss)
                If isValidPID(Left(ss(Temp), 6)) Then
                    hold = Left(ss(Temp), 6)
                    Exit For
                End If
            Next Temp
        Else
            If isValidPID(Left(strFileName, 6)) Then
                hold = Left(strFileName, 6)
            Else
                hold = ""
            End If
        End If

        FindPid = hold

    End Function
    ''' <summary>
    ''' Returns text exactly as wide as FormatStr. Numeric strings and numbers go through
    ''' Double.ToString, dates through Format, and blank, Nothing, DBNull, infinite or non-numeric
    ''' input becomes empty and is then padded to all spaces. A shorter result is right-aligned, and
    ''' when the format has decimals and the value is nonzero, missing decimal places become
    ''' trailing spaces so periods line up; a longer result is cut to the format width from the
    ''' left. Fmt(3.5, "##0.00") gives "  3.50", Fmt(3, "0.###") gives "3.   " and Fmt(12345, "##0")
    ''' gives "123".
    ''' </summary>
    Function Fmt(ByVal objNumber As Object, ByVal FormatStr As String) As String
        '-------------------------------------------------------------------------------
        ' Formats the value to the right. *Does not handle embedded +'s or *'s

        '---Accepts an object rather than a string for conversion from a data set

        '---Convert to string with specified format
        If TypeOf objNumber Is String Then
            If Trim(CType(objNumber, String)) = "" Then
                Fmt = ""
            ElseIf IsNumeric(objNumber) Then
                Fmt = CType(objNumber, Double).ToString(FormatStr)
            Else
                Fmt = ""
            End If
        ElseIf TypeOf objNumber Is System.DateTime Then
            Fmt = Format(objNumber, FormatStr)
        ElseIf IsNothing(objNumber) OrElse IsDBNull(objNumber) Then
            Fmt = ""
        ElseIf Double.IsNegativeInfinity(objNumber) Then
            Fmt = ""
        ElseIf Double.IsPositiveInfinity(objNumber) Then
            Fmt = ""
        ElseIf IsNumeric(objNumber) Then
            Fmt = CType(objNumber, Double).ToString(FormatStr)
        Else
            Fmt = ""
        End If

        '---If the lengths of the formatted number and corresponding format string match, we're done
        If Len(Fmt) < Len(FormatStr) Then
            '---Add any trailing decimal places
            If NumDec(FormatStr, False) > 0 And Val(Fmt) <> 0 Then
                '---Add trailing decimal point
                If InStr(Fmt, ".") = 0 Then Fmt = Fmt & "."

                '---Add any trailing decimal places
                While Len(Fmt) < Len(FormatStr)
                    ' Each pass adds a trailing space while the decimals fall short of the
                    ' format's count, otherwise a leading space; NumDec is called with False so
                    ' the added spaces count as decimal places, which lets the loop end exactly at
                    ' the format width.
                    If NumDec(Fmt, False) < NumDec(FormatStr, False) Then
                        '---Add a trailing space
                        Fmt = Fmt & " "
                    Else
                        '---We're already at the proper number of decimal places
                        Fmt = " " & Fmt
                    End If
                End While
            Else
                '---Add blanks before the number
                Fmt = (Space(Len(FormatStr) - Len(Fmt))) & Fmt
            End If
        ElseIf Len(Fmt) > Len(FormatStr) Then
            '---The formatted result is too long
            Fmt = Left(Fmt, Len(FormatStr))
        End If
    End Function

    ''' <summary>
    ''' Like Fmt but starts from text and never truncates: the value is formatted with ToString,
    ''' given a leading 0 or a ".0" where needed, padded on the right with spaces up to the format's
    ''' decimal count and finally padded on the left to the format width. Fmt4("2", "#0.##") gives "
    ''' 2.0 " and a blank string gives only spaces.
    ''' </summary>
    Function Fmt4(ByVal strNumber As String, ByVal FormatStr As String) As String
        '-------------------------------------------------------------------------------
        Dim strHold As String

        '---Convert to string with specified format
        If Trim(strNumber) <> "" Then
            strHold = Val(strNumber).ToString(FormatStr)

            '---Might be a number like 0.6666667 that converts to -> .6666667, so add the 0
            If Val(strNumber) <> 0 Then
                ' A whole-number result gains ".0" only when the format asks for decimals; a
                ' result such as ".67" from a "#.##" pattern gains its leading zero instead.
                If InStr(strHold, ".") = 0 And NumDec(FormatStr, False) > 0 Then
                    strHold = strHold & ".0"
                ElseIf Left(strHold, 1) = "." Then
                    strHold = "0" & strHold
                End If
            End If

            '---Pad the decimals out to the length of the format
            If NumDec(FormatStr, False) > 0 Then
                ' Reached only for a zero value, which skipped the step above: "0" gets blanks in
                ' place of the period and decimals, e.g. "0" plus three spaces when the format has
                ' two decimals.
                If InStr(strHold, ".") = 0 Then
                    '---No decimal point, so add it
                    strHold = Replace(strHold, ".", "")
                    strHold = strHold & Space(NumDec(FormatStr, False) + 1)
                Else
                    If NumDec(FormatStr, False) > NumDec(strHold, False) Then
                        '---We have a decimal point, but the number of decimals is too short
                        strHold = strHold & Space(NumDec(FormatStr, False) - NumDec(strHold, False))
                    End If
                End If
            End If
        Else
            strHold = ""
        End If

        '---If the lengths of the formatted number and corresponding format string match, we're done
        If Len(strHold) < Len(FormatStr) Then strHold = Space(Len(FormatStr) - Len(strHold)) & strHold
        Fmt4 = strHold

    End Function

    ''' <summary>
    ''' Uses the VB Format function and pads on the right, so unlike Fmt and Fmt4 the text is
    ''' left-aligned; blank input gives spaces of the format's width and an overlong result is
    ''' returned uncut.
    ''' </summary>
    Public Function Fmt6(ByVal strNumber As String, ByVal FormatStr As String) As String
        '-------------------------------------------------------------------------------
        ' No leading or trailing zeroes or +'s in any field

        If Trim(strNumber) <> "" Then
            Fmt6 = Format(Val(strNumber), FormatStr)
        Else
            Fmt6 = Space(Len(FormatStr))
        End If

        If Len(Fmt6) < Len(FormatStr) Then Fmt6 = Fmt6 & Space(Len(FormatStr) - Len(Fmt6))

    End Function

    ''' <summary>
    ''' Decimals from 1 to 6 select a fixed pattern with at least one integer digit; any other
    ''' value, including 0 or a negative, rounds to a whole number. Fmt2("3.14159", 2) gives "3.14"
    ''' and Fmt2("abc", 2) gives "0.00" because Val reads such text as 0. The String result is
    ''' returned as Object.
    ''' </summary>
    Public Function Fmt2(ByRef strNumber As String, ByRef Decimals As Short) As Object
        '-------------------------------------------------------------------------------
        Dim dblValue As Double

        dblValue = Val(strNumber)

        Select Case Decimals
            Case 1
                Return dblValue.ToString("######0.0")
            Case 2
                Return dblValue.ToString("######0.00")
            Case 3
                Return dblValue.ToString("######0.000")
            Case 4
                Return dblValue.ToString("######0.0000")
            Case 5
                Return dblValue.ToString("######0.00000")
            Case 6
                Return dblValue.ToString("######0.000000")
            Case Else
                Return dblValue.ToString("######0")
        End Select

    End Function

    ''' <summary>
    ''' Splits a free-form coordinate line into latitude and longitude text one character at a time.
    ''' Space and | act as separators; N, W, parentheses, Chr(248), apostrophe and double quote are
    ''' dropped; every other character goes to the latitude until a separator follows at least six
    ''' latitude characters, and to the longitude after that. "N403510.5 W0753020.1" yields
    ''' "403510.5" and "0753020.1". ErrMsg is written only when a runtime error is raised; otherwise
    ''' it keeps the caller's value.
    ''' </summary>
    Public Sub FmtLatLon(ByVal strLatLon As String, ByRef strLat As String, ByRef strLon As String, ByRef ErrMsg As String)
        Dim strHold As String = ""

        On Error GoTo FmtLatLonErrorMgs

        strLat = ""
        strLon = ""

        Dim intStrLen As Integer = Len(strLatLon)

        For intCount As Integer = 1 To intStrLen
            strHold = Mid(strLatLon, intCount, 1)

            Select Case strHold
                '---Filter out anything before a space and anything after the N or S if just lat is given
                Case Is = " ", Is = "|"
                    ' A separator reached with fewer than six latitude characters discards them,
                    ' so a short leading item such as "12" in "12 403510 0753020" is dropped and
                    ' collection starts again.
                    If Len(strLat) < 6 Then
                        '---There has to be a space between the lat
                        '   and lon, if it's not found, keep looking
                        strLat = ""
                    ElseIf strLon = "" Then
                        ' Advancing the For variable by hand consumes the character after the
                        ' separator as the first longitude character, skipping one W first; the
                        ' loop then carries on after it. A separator met once both parts are set
                        ' ends the scan.
                        intCount = intCount + 1
                        strLon = Mid(strLatLon, intCount, 1)
                        '---Also get rid of the W
                        If strLon = "W" Then
                            intCount = intCount + 1
                            strLon = Mid(strLatLon, intCount, 1)
                        End If
                    Else
                        Exit For
                    End If

                '---Filter out section num etc. prior to the lat if given UTM coord
                Case Is = "N", Is = "W", Is = "(", Is = ")", Is = Chr(248), Is = "'", Is = """"
                Case Else
                    If strLon <> "" Then
                        strLon = strLon & strHold
                    Else
                        strLat = strLat & strHold
                    End If
            End Select
        Next

        Exit Sub
        '---Error Handler
FmtLatLonErrorMgs:
        ErrMsg = Err.Description
    End Sub

    ''' <summary>
    ''' Normalises one latitude or longitude given in many styles into a degrees, minutes and
    ''' seconds string in the layout strFormat names. Hemisphere letters are removed and reported
    ''' through strHemi, the text is split into fields by Chr(248) or Chr(176) marks, by -, comma or
    ''' space, or by digit position, and the fields are padded and joined. strHemi keeps the
    ''' caller's value when no letter is found, and input under two characters returns an empty
    ''' string. FmtLatOrLon(h, "N403510.5", "DD MM SS.s", 1) sets h to "N" and returns "40 35 10.5".
    ''' </summary>
    Function FmtLatOrLon(ByRef strHemi As String, ByVal strLatOrLon As String, ByVal strFormat As String, ByVal intNumDec As Short) As String
        Dim arrSplit() As String
        Dim intPos As Short
        Dim strMinWhole As String = ""
        Dim strMinDec As String = ""
        Dim strSecWhole As String = ""
        Dim strSecDec As String = ""

        ReDim arrSplit(0)

        strLatOrLon = UCase(strLatOrLon)
        strLatOrLon = Trim(strLatOrLon)

        If Len(strLatOrLon) < 2 Then Return ""

        '---Check for a N at the beginning or end or a hemispher indicators
        If InStr(strLatOrLon, "N") > 0 Then
            ' Tests run in the order N, leading S, trailing S, W, E and only the first match
            ' applies; N, W and E are removed wherever they occur, S only at either end.
            strLatOrLon = Replace(strLatOrLon, "N", "")
            strHemi = "N"
        ElseIf InStr(strLatOrLon, "S") = 1 Then
            strLatOrLon = Mid(strLatOrLon, 2)
            strHemi = "S"
        ElseIf InStr(strLatOrLon, "S") = Len(strLatOrLon) Then
            strLatOrLon = Left(strLatOrLon, Len(strLatOrLon) - 1)
            strHemi = "S"
        ElseIf InStr(strLatOrLon, "W") > 0 Then
            strLatOrLon = Replace(strLatOrLon, "W", "")
            strHemi = "W"
        ElseIf InStr(strLatOrLon, "E") > 0 Then
            strLatOrLon = Replace(strLatOrLon, "E", "")
            strHemi = "E"
        End If

        '---Check for a D, M, S format
        If InStr(strLatOrLon, "D") > 1 Then
            strLatOrLon = Replace(strLatOrLon, "D", "-")
            strLatOrLon = Replace(strLatOrLon, "M", "-")
            strLatOrLon = Replace(strLatOrLon, "S", "")
        End If

        ' Marked input: degrees end at the Chr(248) mark and minutes at the next apostrophe, and
        ' seconds are the remainder up to a double quote if one is present.
        If InStr(strLatOrLon, Chr(248)) > 1 Then
            ReDim arrSplit(2)

            '---Convert ##°##'##.# or ##°##'##"
            intPos = InStr(strLatOrLon, Chr(248))
            arrSplit(0) = Left(strLatOrLon, intPos - 1)
            strLatOrLon = Mid(strLatOrLon, intPos + 1)

            intPos = InStr(strLatOrLon, "'")
            arrSplit(1) = Left(strLatOrLon, intPos - 1)

            '---Check for a decimal minute
            If InStr(arrSplit(1), ".") > 0 Then
                arrSplit(2) = Mid(arrSplit(1), InStr(arrSplit(1), ".") + 1)
                arrSplit(2) = (Val(arrSplit(2)) * 60).ToString
                arrSplit(1) = Left(arrSplit(1), InStr(arrSplit(1), ".") - 1)
            Else
                strLatOrLon = Mid(strLatOrLon, intPos + 1)
                intPos = InStr(strLatOrLon, """")
                If intPos > 0 Then arrSplit(2) = Left(strLatOrLon, intPos - 1) Else arrSplit(2) = strLatOrLon
            End If
        ElseIf InStr(strLatOrLon, Chr(176)) > 1 Then
            ReDim arrSplit(2)

            '---Convert ##X##'## or ##X##'##
            intPos = InStr(strLatOrLon, Chr(176))
            arrSplit(0) = Left(strLatOrLon, intPos - 1)
            strLatOrLon = Mid(strLatOrLon, intPos + 1)

            intPos = InStr(strLatOrLon, "'")
            arrSplit(1) = Left(strLatOrLon, intPos - 1)

            '---Check for a decimal minute
            If InStr(arrSplit(1), ".") > 0 Then
                arrSplit(2) = Mid(arrSplit(1), InStr(arrSplit(1), ".") + 1)
                arrSplit(2) = (Val(arrSplit(2)) * 60).ToString
                arrSplit(1) = Left(arrSplit(1), InStr(arrSplit(1), ".") - 1)
            Else
                strLatOrLon = Mid(strLatOrLon, intPos + 1)
                intPos = InStr(strLatOrLon, """")
                If intPos > 0 Then arrSplit(2) = Left(strLatOrLon, intPos - 1) Else arrSplit(2) = strLatOrLon
            End If
        ElseIf InStr(strLatOrLon, "-") > 1 Then
            arrSplit = Split(strLatOrLon, "-")
        ElseIf InStr(strLatOrLon, ",") > 1 Then
            arrSplit = Split(strLatOrLon, ",")
        ElseIf InStr(strLatOrLon, " ") > 1 Then
            arrSplit = Split(strLatOrLon, " ")
        Else
            '---Not likely unless the string is in the form of 403510.4 or 00403510
            '   This may be bad data, so if we don't have enough numbers, add them
            '   as needed

            '---Should always be either 0, 4 to 6 numbers
            ReDim arrSplit(2)
            ' Packed digits are split by the period's position. None, with 5, 6 or 7 characters,
            ' means DMMSS, DDMMSS or DDDMMSS ("43510" gives 04, 35, 10 and "403510" gives 40, 35,
            ' 10); a period at 3 or 4 means decimal degrees, converted by DegToDMS and split on
            ' its spaces ("40.5875" gives 40, 35, 15); a period at 7 or 8 means DDMMSS.s or
            ' DDDMMSS.s; a period at 6 is handled only for seven characters, as DMMSS.s. Other
            ' shapes leave the fields empty.
            Select Case (InStr(strLatOrLon, "."))
                Case 0
                    If Len(strLatOrLon) = 5 Then
                        ReDim arrSplit(2)
                        arrSplit(0) = "0" & Left(strLatOrLon, 1)
                        arrSplit(1) = Mid(strLatOrLon, 2, 2)
                        arrSplit(2) = Mid(strLatOrLon, 4)
                    ElseIf Len(strLatOrLon) = 6 Then
                        ReDim arrSplit(2)
                        arrSplit(0) = Left(strLatOrLon, 2)
                        arrSplit(1) = Mid(strLatOrLon, 3, 2)
                        arrSplit(2) = Mid(strLatOrLon, 5)
                    ElseIf Len(strLatOrLon) = 7 Then
                        ReDim arrSplit(2)
                        arrSplit(0) = Left(strLatOrLon, 3)
                        arrSplit(1) = Mid(strLatOrLon, 4, 2)
                        arrSplit(2) = Mid(strLatOrLon, 6)
                    End If
                Case 3, 4
                    If strHemi = "W" Then
                        ' For a W hemisphere DegToDMS is asked for a zero-padded three-digit
                        ' degree.
                        DegToDMS(Val(strLatOrLon), strLatOrLon, 2, intNumDec, False, True)
                        arrSplit = Split(strLatOrLon, " ")
                    Else
                        DegToDMS(Val(strLatOrLon), strLatOrLon, 2, intNumDec, False, False)
                        arrSplit = Split(strLatOrLon, " ")
                    End If
                Case 6
                    If Len(strLatOrLon) = 7 Then
                        ReDim arrSplit(2)
                        arrSplit(0) = "0" & Left(strLatOrLon, 1)
                        ' Longitudes (W or E) get a second leading zero so the degree field has
                        ' three digits, e.g. "004".
                        If strHemi = "W" Or strHemi = "E" Then arrSplit(0) = "0" & arrSplit(0)
                        arrSplit(1) = Mid(strLatOrLon, 2, 2)
                        arrSplit(2) = Mid(strLatOrLon, 4)
                    End If
                Case 7
                    arrSplit(0) = Left(strLatOrLon, 2)
                    If strHemi = "W" Or strHemi = "E" Then arrSplit(0) = "0" & arrSplit(0)
                    arrSplit(1) = Mid(strLatOrLon, 3, 2)
                    arrSplit(2) = Mid(strLatOrLon, 5)
                Case 8 'fixed covers deg, min, decimal
                    arrSplit(0) = Left(strLatOrLon, 3)
                    arrSplit(1) = Mid(strLatOrLon, 4, 2)
                    arrSplit(2) = Mid(strLatOrLon, 6)
            End Select
        End If

        '---Make sure minutes and seconds are 2 long with no decimal places
        If UBound(arrSplit) = 1 Then
            '---If the degree/min value has not been broken into 3 (deg, min, sec) apart a decimal value exists
            '   degree/min value.
            If InStr(arrSplit(1), ".") > 0 Then

                ReDim Preserve arrSplit(2)

                '---Handle decimal minutes
                arrSplit(2) = Mid(arrSplit(1), InStr(arrSplit(1), "."))

                '---Convert seconds to a decimal
                arrSplit(2) = (Val(arrSplit(2)) * 60).ToString

                arrSplit(1) = Left(arrSplit(1), InStr(arrSplit(1), ".") - 1)
            Else
                ReDim Preserve arrSplit(2)
                arrSplit(2) = "00"
            End If
        ElseIf UBound(arrSplit) < 1 Then
            ReDim Preserve arrSplit(2)
            arrSplit(1) = "00"
            arrSplit(2) = "00"
        ElseIf UBound(arrSplit) = 1 Then
            ReDim Preserve arrSplit(2)
            arrSplit(2) = "00"

        End If

        '---Format numbers with leading 0's
        arrSplit(0) = Trim(arrSplit(0))
        arrSplit(1) = Trim(arrSplit(1))
        arrSplit(2) = Trim(arrSplit(2))

        ' Degrees are padded to two digits, and a two-digit degree gains a third zero only for W;
        ' minutes are padded to two digits just after.
        If Len(arrSplit(0)) = 1 Then arrSplit(0) = "0" & arrSplit(0)
        If strHemi = "W" And Len(arrSplit(0)) = 2 Then
            arrSplit(0) = "0" & arrSplit(0)
        End If
        If Len(arrSplit(1)) = 1 Then arrSplit(1) = "0" & arrSplit(1)

        ' Seconds are reformatted through Fmt with the requested decimals, so "15" with one
        ' decimal becomes "15.0"; intNumDec of 4, or outside 0 to 5, leaves them as parsed.
        Select Case intNumDec
            Case 0 : arrSplit(2) = Fmt(arrSplit(2), "00")
            Case 1 : arrSplit(2) = Fmt(arrSplit(2), "00.0")
            Case 2 : arrSplit(2) = Fmt(arrSplit(2), "00.00")
            Case 3 : arrSplit(2) = Fmt(arrSplit(2), "00.000")
            Case 5 : arrSplit(2) = Fmt(arrSplit(2), "00.00000")
        End Select

        '---Format output
        Select Case strFormat
            Case "DDMMSS", "DDMMSS.s", "DDMMSS.ss", "DDMMSS.sssss" _
                , "DDDMMSS", "DDDMMSS.s", "DDDMMSS.ss", "DDDMMSS.sssss"
                strLatOrLon = arrSplit(0) & arrSplit(1) & arrSplit(2)
            Case "DD MM SS", "DD MM SS.s", "DD MM SS.ss", "DD MM SS.sssss" _
                , "DDD MM SS", "DDD MM SS.s", "DDD MM SS.ss", "DDD MM SS.sssss"
                strLatOrLon = Join(arrSplit, " ")
            Case "DD-MM-SS", "DD-MM-SS.s", "DD-MM-SS.ss", "DD-MM-SS.sssss" _
                , "DDD-MM-SS", "DDD-MM-SS.s", "DDD-MM-SS.ss", "DDD-MM-SS.sssss"
                strLatOrLon = Join(arrSplit, "-")
            Case "DD,MM,SS", "DD,MM,SS.s", "DD,MM,SS.ss", "DD,MM,SS.sssss" _
                , "DDD,MM,SS", "DDD,MM,SS.s", "DDD,MM,SS.ss", "DDD,MM,SS.sssss"
                strLatOrLon = Join(arrSplit, ",")
            Case "DD°MM'SS""", "DDD°MM'SS"""
                strLatOrLon = arrSplit(0) & Chr(248) & arrSplit(1) & "'" & arrSplit(2) & """"
            Case Else
                strLatOrLon = strLatOrLon
        End Select
        If strHemi = "S" Then strLatOrLon = "-" & strLatOrLon

        Return strLatOrLon

    End Function

    ''' <summary>
    ''' Rounds to the requested decimals as Fmt2 does, then inserts a plus sign two digits left of
    ''' the period, or two from the end for whole numbers. 1234.5 with 1 decimal gives "12+34.5",
    ''' 1234 with 0 gives "12+34", 12.3 gives "0+12.3", 5.5 gives "0+05.5" and 5 gives "0+05".
    ''' </summary>
    Public Function FmtSta(ByRef myNumber As Object, ByRef Decimals As Short) As Object
        '-------------------------------------------------------------------------------
        '---Formats a number as a station, e.g. 1234.5 -> 12+34.5
        Dim dblValue As Double
        Dim intDot As Short
        Dim strHold As String = ""

        dblValue = Val(myNumber)

        Select Case Decimals
            Case 1
                strHold = dblValue.ToString("######0.0")
            Case 2
                strHold = dblValue.ToString("######0.00")
            Case 3
                strHold = dblValue.ToString("######0.000")
            Case 4
                strHold = dblValue.ToString("######0.0000")
            Case 5
                strHold = dblValue.ToString("######0.00000")
            Case 6
                strHold = dblValue.ToString("######0.000000")
            Case Else
                strHold = dblValue.ToString("######0")
        End Select

        intDot = InStr(1, strHold, ".")

        Select Case intDot
            Case 0
                If Len(strHold) < 2 Then Return "0+0" & strHold
                Return Left(strHold, Len(strHold) - 2) & "+" & Mid(strHold, Len(strHold) - 1)
            Case 2
                Return "0+0" & strHold
            Case 3
                Return "0+" & strHold
            Case Else
                Return Left(strHold, intDot - 3) & "+" & Mid(strHold, intDot - 2)
        End Select

    End Function

    ''' <summary>
    ''' The azimuth runs clockwise from north, so the northing offset takes the cosine and the
    ''' easting the sine: AzRad pi / 2 with Dist 100 gives DeltaN near 0 and DeltaE 100. Both
    ''' outputs are overwritten, so a caller may pass its own working variables, as DirIntersect
    ''' does.
    ''' </summary>
    Public Sub ForwardXY(ByRef AzRad As Double, ByRef Dist As Double, ByRef DeltaN As Double, ByRef DeltaE As Double)

        '---Returns the latitude and longitude differences from (0,0) to the
        '   end of a line given its length and bearing.

        DeltaN = Dist * Math.Cos(AzRad)
        DeltaE = Dist * Math.Sin(AzRad)

    End Sub

    ''' <summary>
    ''' Splits the absolute angle into whole degrees, minutes and seconds, rounds the seconds at the
    ''' requested precision with carries into minutes and degrees, maps exactly 360 degrees to 0,
    ''' then joins the parts in the intType layout with a leading minus for negative input. One
    ''' radian with NumberOfDec 1 gives "57 17 44.8" for type 2 and "57.17448" for type 1; an
    ''' intType outside 1 to 5 leaves AngDMS unchanged. Supplement and Explement call this with type
    ''' 2 and a three-digit degree.
    ''' </summary>
    Public Sub RadToDMS(ByRef AngRad As Double, ByRef AngDMS As String, ByRef intType As Short, ByRef NumberOfDec As Short, ByRef booLeadSpc As Boolean, ByRef blnLeadZero As Boolean)

        '---Converts radians to degrees, minutes and seconds
        '   returns the results variable Ang using the format
        '   code specified with AngType (below)

        '   Set AngType to 1 for   DD.MMSS, 2 for DD MM SS
        '               3 for DD-MM-SS, 4 for DDMMSS
        '               5 for DD°MM'SS"

        '   If NumberOfDec = 4  SS.SSSS
        '   If NumberOfDec = 5  SS.SSSSS

        Dim AngDeg As Double
        Dim AngWhole As Short
        Dim AngMin As Short
        Dim AngSec As Single
        Dim strWhole As String
        Dim strDeg As String = ""
        Dim strMin As String
        Dim strSec As String
        Dim strSecDec As String


        AngDeg = AngRad * 180 / Math.PI

        If AngDeg < 0 Then 'if negative
            AngDeg = AngDeg * -1
            strDeg = "-"
        End If

        AngWhole = Int(AngDeg)          'Get degrees
        AngMin = Int((AngDeg - AngWhole) * 60)         'Get minutes
        AngSec = ((AngDeg - AngWhole) * 60 - AngMin) * 60 'Get seconds

        Dim sngMaxSec As Single

        ' The carry threshold is the smallest seconds value that would print as 60 at this
        ' precision: NumberOfDec 1 builds "59.95", 2 builds "59.995" and 0 builds "59.5". Without
        ' it, 59.96 seconds at one decimal would print as "60.0".
        sngMaxSec = Val("59." & New String("9", NumberOfDec) & "5")

        strSecDec = "00." & New String("0", NumberOfDec)

        If AngSec >= sngMaxSec Then
            AngSec = 0
            AngMin = AngMin + 1
        End If
        If AngMin = 60 Then
            AngMin = 0
            AngWhole = AngWhole + 1
        End If
        ' A carry that reaches a full circle prints as 0 degrees, e.g. 359 degrees 59 minutes
        ' 59.97 seconds at one decimal.
        If AngWhole = 360 And AngMin = 0 And AngSec = 0 Then AngWhole = 0

        ' blnLeadZero takes priority over booLeadSpc: "000" gives three digits, Fmt with "##0"
        ' right-aligns in three characters using spaces, and the plain pattern prints only the
        ' digits needed.
        If blnLeadZero Then
            strWhole = strDeg & AngWhole.ToString("000")
        Else
            If booLeadSpc Then
                strWhole = strDeg & Fmt(AngWhole, "##0")
            Else
                strWhole = strDeg & AngWhole.ToString("##0")
            End If
        End If
        strMin = AngMin.ToString("00")

        ' Whole seconds use "00"; otherwise the pattern built above gives two integer digits and
        ' NumberOfDec decimals.
        If NumberOfDec = 0 Then
            strSec = AngSec.ToString("00")
        Else
            strSec = AngSec.ToString(strSecDec)
        End If

        Select Case intType
            Case 1
                strSec = Replace(strSec, ".", "")
                AngDMS = strWhole & "." & strMin & strSec
            Case 2
                AngDMS = strWhole & " " & strMin & " " & strSec
            Case 3
                AngDMS = strWhole & "-" & strMin & "-" & strSec
            Case 4
                AngDMS = strWhole & strMin & strSec
            Case 5
                AngDMS = strWhole & Chr(176) & strMin & "'" & strSec & """"
        End Select

    End Sub

    Public Function DegToRad(ByRef Degrees As Double) As Double

        '---Converts degrees to radians

        DegToRad = Degrees * Math.PI / 180

    End Function

    Public Function RadToDeg(ByRef radians As Double) As Double

        '---Convert radians to degrees

        RadToDeg = radians / Math.PI * 180

    End Function

    ''' <summary>
    ''' Multiplies by 648000 / pi, so one radian is about 206264.8 seconds of arc.
    ''' </summary>
    Public Function RadToSec(ByRef radians As Double) As Double

        '---Convert radians to seconds

        RadToSec = radians * (3600 * 180) / Math.PI

    End Function


    ''' <summary>
    ''' Breaks a field record into a code, up to three data fields, a comment and an extended
    ''' comment. Commas, semicolons, backslashes and # count as spaces, and runs of separators
    ''' collapse because code2 stays 1 after a field is stored until a real character arrives. The
    ''' fifth token goes to Fld4 with the rest of the record, trimmed, in Fld5, and an asterisk ends
    ''' parsing at once. "T12  1000.0,2000.0 ABC *note" gives Code "T12", Fld1 "1000.0", Fld2
    ''' "2000.0", Fld3 "ABC", an empty Fld4 and Fld5 "note".
    ''' </summary>
    Sub GetCode(ByRef Rec As String, ByRef Code As String, ByRef Fld1 As String, ByRef Fld2 As String, ByRef Fld3 As String, ByRef Fld4 As String, ByRef Fld5 As String)
        '-------------------------------------------------------------------------------
        ' Rec = rec to process
        ' Code = the descriptor code (T12, L18, C11, etc)
        ' Fld1 = first field (northing, delta northing, radius, etc)
        ' Fld2 = second field (easting, delta easting, delta angle, etc)
        ' Fld3 = third field (ODC code)
        ' Fld4 = comment
        ' Fld5 = extended comment

        Dim i As Short
        Dim Fld As Short
        Dim strChar As String
        Dim strWork As String
        Dim code2 As Short

        '---Initialize to null string
        Code = ""
        Fld1 = ""
        Fld2 = ""
        Fld3 = ""
        Fld4 = ""
        Fld5 = ""

        '---Initialize data
        Fld = 0
        strWork = ""

        For i = 1 To Len(Rec)
            strChar = Mid(Rec, i, 1)

            '---Get rid of unwanted characters
            If strChar = "," Then strChar = " "
            If strChar = ";" Then strChar = " "
            If strChar = "\" Then strChar = " "
            If strChar = "#" Then strChar = " "

            '---Build the data in the field
            If strChar <> " " And strChar <> "*" Then
                strWork = strWork & strChar
                code2 = 0
            End If

            '---If we've hit a comment, assign the remainder
            '   of the record to the Comment field
            If strChar = "*" Then
                ' An asterisk before column 40 puts everything after it into Fld5; from column 40
                ' on the record is read in fixed columns instead, Fld4 from 31 through 39 and Fld5
                ' from 41 on, whatever tokens were collected before.
                If i < 40 Then
                    Fld4 = ""
                    Fld5 = Trim(Mid(Rec, i + 1))
                Else
                    Fld4 = Trim(Mid(Rec, 31, 9))
                    Fld5 = Trim(Mid(Rec, 41))
                End If
                Exit For
            End If

            '---Check for a space or the end of the record
            If code2 = 0 Then
                ' The last character also closes a field, so a record without a trailing separator
                ' still stores its final token.
                If strChar = " " Or i = Len(Rec) Then
                    '---If we find a space, it indicates a field is complete
                    '   so we set the particular field with current information
                    If Fld = 0 Then Code = strWork
                    If Fld = 1 Then Fld1 = strWork
                    If Fld = 2 Then Fld2 = strWork
                    If Fld = 3 Then Fld3 = strWork

                    ' Reached only when a fifth token exists; it becomes Fld4 and whatever follows
                    ' its separator becomes Fld5.
                    If Fld = 4 Then
                        '---4th field is the comment
                        Fld4 = strWork
                        Fld5 = Trim(Mid(Rec, i + 1))
                        Exit For
                    Else
                        '---Get the next field
                        If Code = "C27" Then
                            ' For code C27 the counter stops at 2: the separator is appended
                            ' instead of starting a new field and code2 stays 0, so Fld2 is stored
                            ' again at every later separator and ends up holding all remaining
                            ' tokens with their spaces. Fld1 and Fld2 then begin with a space and
                            ' Fld3 stays empty.
                            If Fld <> 2 Then
                                Fld = Fld + 1
                                strWork = ""
                                code2 = 1
                            End If
                            strWork = strWork & strChar
                        Else
                            Fld = Fld + 1
                            strWork = ""
                            code2 = 1
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same parsing as DMSToDeg with three differences: a leading N or W is dropped while S, E or a
    ''' minus makes the result negative, a packed string of up to three characters is read as whole
    ''' degrees, and doubled spaces are collapsed once before splitting. The degrees then go through
    ''' DegToRad, so "S33-52-04" gives about -0.591104 radians. Exactly four packed characters, or
    ''' minutes or seconds of 60 or more, return 0.
    ''' </summary>
    Public Function DMSToRad(ByRef DegMinSec As String) As Double
        '-------------------------------------------------------------------------------
        ' Accepts degrees, minutes and seconds, returns the angle in radians

        Dim dblHold As Double
        Dim blnMinus As Boolean
        Dim intLen As Short
        Dim strTemp As String
        Dim strD As String = ""
        Dim strM As String = ""
        Dim strS As String = ""
        Dim strHoldSep As String = ""

        '---Fix for bug in .ttr file for topex or mining
        '    degrees,minutes.- (minutes and a period)
        strTemp = Trim(DegMinSec)
        If InStr(1, strTemp, "+") > 1 Or InStr(1, strTemp, "*") > 0 Or InStr(1, strTemp, "#") > 0 Or InStr(1, strTemp, "(") > 0 Or InStr(1, strTemp, ")") > 0 Then
            Return 0
        End If

        '---Check for a minus
        If Left(strTemp, 1) = "-" Or Left(strTemp, 1) = "S" Or Left(strTemp, 1) = "E" Then
            strTemp = Mid(strTemp, 2)
            blnMinus = True
        ElseIf Left(strTemp, 1) = "N" Or Left(strTemp, 1) = "W" Then
            strTemp = Mid(strTemp, 2)
            blnMinus = False
        Else
            blnMinus = False
        End If

        '---Define the sign separating the degrees, minutes and seconds
        If InStr(strTemp, "-") > 1 Then
            strHoldSep = "-"
        ElseIf InStr(strTemp, " ") > 1 Then
            strHoldSep = " "
        ElseIf InStr(strTemp, ",") > 1 Then
            strHoldSep = ","
        ElseIf InStr(strTemp, ":") > 1 Then
            strHoldSep = ":"
        ElseIf InStr(strTemp, ".") > 1 Then
            strHoldSep = "."
        Else
            strHoldSep = ""
        End If

        '---Break it up
        If strHoldSep = "." Then
            intLen = InStr(strTemp, strHoldSep)

            If intLen <> 0 Then
                If intLen > 5 Then
                    strD = Left(strTemp, intLen - 5)
                    strM = Mid(strTemp, intLen - 4, 2)
                    strS = Mid(strTemp, intLen - 2)
                Else
                    strD = Left(strTemp, intLen - 1)
                    strM = Mid(strTemp, intLen + 1, 2)
                    strS = Mid(strTemp, intLen + 3, 2) & "." & Mid(strTemp, intLen + 5)
                End If
            Else
                strD = Trim(strTemp)
            End If
        ElseIf strHoldSep = "" Then
            '---The length must be greater than 4
            If Len(strTemp) > 4 Then
                strD = Left(strTemp, Len(strTemp) - 4)
                strM = Mid(strTemp, Len(strTemp) - 3, 2)
                strS = Right(strTemp, 2)
            ElseIf Len(strTemp) < 4 Then
                ' For example "45" counts as 45 degrees with zero minutes and seconds.
                strD = strTemp
                strM = "00"
                strS = "00"
            Else
                Return 0
            End If
        Else
            Dim strAngle As String
            Dim arrStrings() As String

            '---Check if something like 45  0   0
            strAngle = Replace(strTemp, "  ", " ")

            ' The Replace above turns "45  0" into "45 0" so the split yields no empty minutes
            ' field; a single pass still leaves longer space runs partly doubled.
            arrStrings = Split(strAngle, strHoldSep)

            strD = arrStrings(0)
            If UBound(arrStrings) > 0 Then strM = arrStrings(1)
            If UBound(arrStrings) > 1 Then strS = arrStrings(2)
        End If

        If Val(strM) >= 60 Or Val(strS) >= 60 Then
            Return 0
        Else
            '---Convert to radians
            dblHold = Val(strD) + Val(strM) / 60 + Val(strS) / 3600

            '---Add in the minus
            If blnMinus Then dblHold = -dblHold

            '---All done, return the decimal value
            Return DegToRad(dblHold)
        End If

    End Function

    ''' <summary>
    ''' Divides the circle into 16 sectors of pi / 8 centred on the named directions, each starting
    ''' half a sector before its centre; the tests are independent and at most one matches. 0.5
    ''' radians lies between 1 and 3 half-sectors (0.196 to 0.589) and gives "NNE". Angles below 0,
    ''' or 2 pi and above, return an empty string.
    ''' </summary>
    Public Function CompassDir(ByRef AzRad As Double) As String
        Const HalfSector As Double = Math.PI / 16

        '---Returns a compass direction (north, east, etc.) given an azimuth in radians

        CompassDir = ""
        If AzRad >= 0 And AzRad < HalfSector Then CompassDir = "N"
        If AzRad >= HalfSector And AzRad < HalfSector * 3 Then CompassDir = "NNE"
        If AzRad >= HalfSector * 3 And AzRad < HalfSector * 5 Then CompassDir = "NE"
        If AzRad >= HalfSector * 5 And AzRad < HalfSector * 7 Then CompassDir = "ENE"
        If AzRad >= HalfSector * 7 And AzRad < HalfSector * 9 Then CompassDir = "E"
        If AzRad >= HalfSector * 9 And AzRad < HalfSector * 11 Then CompassDir = "ESE"
        If AzRad >= HalfSector * 11 And AzRad < HalfSector * 13 Then CompassDir = "SE"
        If AzRad >= HalfSector * 13 And AzRad < HalfSector * 15 Then CompassDir = "SSE"
        If AzRad >= HalfSector * 15 And AzRad < HalfSector * 17 Then CompassDir = "S"
        If AzRad >= HalfSector * 17 And AzRad < HalfSector * 19 Then CompassDir = "SSW"
        If AzRad >= HalfSector * 19 And AzRad < HalfSector * 21 Then CompassDir = "SW"
        If AzRad >= HalfSector * 21 And AzRad < HalfSector * 23 Then CompassDir = "WSW"
        If AzRad >= HalfSector * 23 And AzRad < HalfSector * 25 Then CompassDir = "W"
        If AzRad >= HalfSector * 25 And AzRad < HalfSector * 27 Then CompassDir = "WNW"
        If AzRad >= HalfSector * 27 And AzRad < HalfSector * 29 Then CompassDir = "NW"
        If AzRad >= HalfSector * 29 And AzRad < HalfSector * 31 Then CompassDir = "NNW"
        If AzRad >= HalfSector * 31 And AzRad < Math.PI * 2 Then CompassDir = "N"

    End Function

    ''' <summary>
    ''' Matching is exact and case-sensitive; besides the 16 sector codes CompassDir returns it
    ''' expands four axis pairs such as "N/S", and anything else returns an empty string.
    ''' </summary>
    Function ExpCompDir(ByRef strDir As String) As String
        '-------------------------------------------------------------------------------
        Select Case strDir
            Case "N" : Return "NORTH"
            Case "NNE" : Return "NORTH-NORTHEAST"
            Case "NE" : Return "NORTHEAST"
            Case "ENE" : Return "EAST-NORTHEAST"
            Case "E" : Return "EAST"
            Case "ESE" : Return "EAST-SOUTHEAST"
            Case "SE" : Return "SOUTHEAST"
            Case "SSE" : Return "SOUTH-SOUTHEAST"
            Case "S" : Return "SOUTH"
            Case "SSW" : Return "SOUTH-SOUTHWEST"
            Case "SW" : Return "SOUTHWEST"
            Case "WSW" : Return "WEST-SOUTHWEST"
            Case "W" : Return "WEST"
            Case "WNW" : Return "WEST-NORTHWEST"
            Case "NW" : Return "NORTHWEST"
            Case "NNW" : Return "NORTH-NORTHWEST"

            Case "N/S" : Return "NORTH/SOUTH"
            Case "E/W" : Return "EAST/WEST"
            Case "NW/SE" : Return "NORTHWEST/SOUTHEAST"
            Case "NE/SW" : Return "NORTHEAST/SOUTHWEST"

            Case Else : Return ""
        End Select

    End Function

    ''' <summary>
    ''' Trims and uppercases, then accepts only the 16 single-direction names ExpCompDir produces;
    ''' axis-pair names such as "NORTH/SOUTH" return False.
    ''' </summary>
    Function blnDir(ByRef strDir As String) As Boolean
        '-------------------------------------------------------------------------------

        Dim strTemp As String

        strTemp = UCase(Trim(strDir))

        If strTemp = "NORTH" Then
            Return True
        ElseIf strTemp = "NORTH-NORTHEAST" Then
            Return True
        ElseIf strTemp = "NORTHEAST" Then
            Return True
        ElseIf strTemp = "EAST-NORTHEAST" Then
            Return True
        ElseIf strTemp = "EAST" Then
            Return True
        ElseIf strTemp = "EAST-SOUTHEAST" Then
            Return True
        ElseIf strTemp = "SOUTHEAST" Then
            Return True
        ElseIf strTemp = "SOUTH-SOUTHEAST" Then
            Return True
        ElseIf strTemp = "SOUTH" Then
            Return True
        ElseIf strTemp = "SOUTH-SOUTHWEST" Then
            Return True
        ElseIf strTemp = "SOUTHWEST" Then
            Return True
        ElseIf strTemp = "WEST-SOUTHWEST" Then
            Return True
        ElseIf strTemp = "WEST" Then
            Return True
        ElseIf strTemp = "WEST-NORTHWEST" Then
            Return True
        ElseIf strTemp = "NORTHWEST" Then
            Return True
        ElseIf strTemp = "NORTH-NORTHWEST" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Stable insertion sort of arrItems into ascending order that moves arrRecNum in step, so
    ''' arrRecNum ends up recording where each value came from. Each inserted item is stamped with
    ''' its original index, intCount; the item starting at LBound is never stamped and carries
    ''' whatever the caller stored there. [3, 1, 2] with arrRecNum(0) = 0 ends as [1, 2, 3] and [1,
    ''' 2, 0]. On Error Resume Next makes any failing statement, such as an index outside arrRecNum,
    ''' be skipped without notice.
    ''' </summary>
    Public Sub SortNumbers(ByRef arrItems() As Double, ByRef arrRecNum() As Short)
        Dim intCount As Short
        Dim intWork As Short
        Dim dblThis As Double
        Dim intThis As Short

        On Error Resume Next

        ' Fewer than two elements need no sorting.
        If UBound(arrItems) - LBound(arrItems) < 1 Then Exit Sub

        For intCount = LBound(arrItems) + 1 To UBound(arrItems)
            dblThis = arrItems(intCount) 'hold the original data
            intThis = intCount
            intWork = intCount - 1 'compare to the above item
            ' Equal values stop the scan, so ties keep their order; the Exit Do below fires before
            ' the condition is tested again, which keeps arrItems(LBound - 1) from being read.
            Do Until dblThis >= arrItems(intWork) 'continue comparing while original is smaller
                arrItems(intWork + 1) = arrItems(intWork) 'pushing each arrItems down
                arrRecNum(intWork + 1) = arrRecNum(intWork)
                intWork = intWork - 1 'move down the stack
                If intWork = LBound(arrItems) - 1 Then Exit Do 'if at end of stack
            Loop
            arrItems(intWork + 1) = dblThis 'record number
            arrRecNum(intWork + 1) = intThis
        Next

    End Sub

    ''' <summary>
    ''' The same insertion sort applied to strings, comparing only the text from position intStart
    ''' on; with no Option Compare statement the comparison is binary, so uppercase sorts before
    ''' lowercase. "b1", "a2" with intStart 2 stays "b1", "a2" because "1" sorts before "2".
    ''' RemDupsAndBlanksInArray calls this with intStart 1.
    ''' </summary>
    Public Sub SortStringList(ByRef arrItems() As String, ByRef intStart As Short)
        ' The second parameter is the character position of the comparison

        Dim intCount As Integer
        Dim intWork As Integer
        Dim strHold As String = ""
        Dim strLine As String = ""

        On Error Resume Next

        If UBound(arrItems) - LBound(arrItems) < 1 Then Exit Sub

        For intCount = LBound(arrItems) + 1 To UBound(arrItems)
            strHold = arrItems(intCount)
            intWork = intCount - 1
            Do Until Mid(strHold, intStart) >= Mid(arrItems(intWork), intStart)
                arrItems(intWork + 1) = arrItems(intWork)
                intWork = intWork - 1
                If intWork = (LBound(arrItems) - 1) Then Exit Do
            Loop
            arrItems(intWork + 1) = strHold
        Next

    End Sub

    ''' <summary>
    ''' Each element is replaced by its trimmed slice, so text outside the slice is lost: "  AB123
    ''' X" with startChar 3 and intLength 5 becomes "AB123".
    ''' </summary>
    Public Sub TrimArray(ByRef arrItems() As String, ByRef startChar As Short, ByRef intLength As Short)
        '---If an array contains strings with leading or trailing spaces
        '   and or specific positions like numbers, extract those items
        '   and trim them.  The result is the orginal string itself with the
        '   trimmed portion is passed back.
        '      startChar = position to begin strip, 1-based
        '      intLength = number of characters to strip from startChar

        Dim intCount As Integer

        For intCount = LBound(arrItems) To UBound(arrItems)
            arrItems(intCount) = Trim(Mid(arrItems(intCount), startChar, intLength))
        Next


    End Sub

    ''' <summary>
    ''' Each pass shrinks runs in place, from five CRLFs down to two; seven CRLFs become three after
    ''' the first pass and one after the third.
    ''' </summary>
    Function TrimCRLF(ByVal strText As String) As String
        '-------------------------------------------------------------------------------
        ' Removes any extra CRLF

        strText = Replace(strText, vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf, vbCrLf)
        strText = Replace(strText, vbCrLf & vbCrLf & vbCrLf & vbCrLf, vbCrLf)
        strText = Replace(strText, vbCrLf & vbCrLf & vbCrLf, vbCrLf)
        strText = Replace(strText, vbCrLf & vbCrLf, vbCrLf)

        Return strText

    End Function

    ''' <summary>
    ''' Keys are read with Val from position intStart, so "-5" and "3" sort as "3" then "-5", and
    ''' text Val cannot read counts as 0.
    ''' </summary>
    Public Sub SortByAbsValue(ByRef arrItems() As String, ByRef intStart As Short)
        Dim intCount As Short
        Dim intWork As Short

        '---Same as SortStringList but only sorts by magnitude
        ' The second parameter is the character position of the comparison
        Dim strHold As String = ""

        On Error Resume Next

        If UBound(arrItems) - LBound(arrItems) < 1 Then Exit Sub

        For intCount = LBound(arrItems) + 1 To UBound(arrItems)
            strHold = arrItems(intCount)
            intWork = intCount - 1
            Do Until Math.Abs(Val(Mid(strHold, intStart))) >= Math.Abs(Val(Mid(arrItems(intWork), intStart)))
                arrItems(intWork + 1) = arrItems(intWork)
                intWork = intWork - 1
                If intWork = LBound(arrItems) - 1 Then Exit Do
            Loop
            arrItems(intWork + 1) = strHold
        Next

    End Sub

    ''' <summary>
    ''' At X = 0 the tangent is 0 and Double division yields infinity rather than an error.
    ''' </summary>
    Public Function Cotan(ByRef X As Double) As Double

        '---Returns the cotangent of X

        Cotan = 1 / Math.Tan(X)

    End Function

    ''' <summary>
    ''' Law of cosines for the third side; the zero-side and zero-angle branches short-cut the
    ''' formula. Sides 3 and 4 at pi / 2 give 5, and at angle 0 give 1.
    ''' </summary>
    Public Function SideAngleSide(ByVal dblSide1 As Double, ByVal dblSide2 As Double, ByVal dblAngRad As Double) As Double
        '-------------------------------------------------------------------------------
        '---Trig function passing in 2 sides and a connecting angle, returns the length of the 3rd side
        If dblSide1 = 0 Then
            Return dblSide2
        ElseIf dblSide2 = 0 Then
            Return dblSide1
        ElseIf dblAngRad = 0 Then
            Return Math.Abs(dblSide2 - dblSide1)
        Else
            Return Math.Sqrt(dblSide1 ^ 2 + dblSide2 ^ 2 - 2 * dblSide1 * dblSide2 * Math.Cos(dblAngRad))
        End If

    End Function

    Public Function Sin2(ByRef X As Double) As Double

        '---Returns the square of the sine of X

        Sin2 = Math.Sin(X) * Math.Sin(X)

    End Function

    Public Function Cos2(ByRef X As Double) As Double

        '---Returns the square of the cosine of X

        Cos2 = Math.Cos(X) * Math.Cos(X)

    End Function

    ''' <summary>
    ''' Counts by how much the string shrinks when strChar is removed, so for a multi-character
    ''' strChar the result is characters removed: "aXXbXX" with "XX" gives 4. An empty strChar makes
    ''' String.Replace throw.
    ''' </summary>
    Public Function CharacterCount(ByVal strInput As String, ByVal strChar As String) As Integer
        CharacterCount = strInput.Length - strInput.Replace(strChar, "").Length
    End Function

    ''' <summary>
    ''' After each match the search restarts one character past the match start, so overlapping
    ''' matches count: "aaa" contains "aa" twice. The loop ends when no match remains or a match
    ''' starts on the last character.
    ''' </summary>
    Public Function StringCount(ByVal strInput As String, ByVal StrSearch As String) As Integer
        '-----------------------------------------------------------------------------
        '---Counts the number of occurances of StrSearch within StrInput
        Dim Location As Integer
        Dim intHold As Integer

        Do
            If InStr(1, strInput, StrSearch) > 0 Then
                intHold = intHold + 1
                Location = InStr(1, strInput, StrSearch)

                If Location < Len(strInput) Then
                    strInput = Mid(strInput, Location + 1)
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop

        Return intHold

    End Function

    Function CtoF(ByRef Celsius As Single) As Single

        '-----------------------------------------------------------------------------

        '---Convert to Fahrenheit

        CtoF = Celsius * 9 / 5 + 32

    End Function

    Function FtoC(ByRef Fahrenheit As Single) As Single

        '-----------------------------------------------------------------------------

        '---Convert to Celsius

        FtoC = (Fahrenheit - 32) * 5 / 9

    End Function

    Public Function KtoC(ByRef Kelvin As Single) As Single

        '---Convert kelvin to celsius

        KtoC = Kelvin - 273.15

    End Function

    ''' <summary>
    ''' Rankine zero is absolute zero, so 491.67 R, which is 32 F, gives 0 C.
    ''' </summary>
    Public Function RtoC(ByRef Rankine As Single) As Single

        '---Convert rankine to celsius

        RtoC = (Rankine - 491.67) * 5 / 9

    End Function

    ''' <summary>
    ''' MBToIN and INToMB share the 33.864 factor, so a value converted both ways comes back apart
    ''' from Single rounding.
    ''' </summary>
    Public Function MBToIN(ByRef Millibars As Single) As Single

        '---Convert millibars to inches of mercury

        MBToIN = Millibars / 33.864

    End Function

    Public Function MBToMM(ByRef Millibars As Single) As Single

        '---Convert millibars to millimeters of mercury

        MBToMM = Millibars * 0.75006375541921


    End Function

    Public Function INToMB(ByRef Inches As Single) As Single

        '---Convert inches of mercury to millibars

        INToMB = Inches * 33.864

    End Function

    Public Function INToMM(ByRef Inches As Single) As Single

        '---Convert inches of mercury to millimeters

        INToMM = Inches * 25.4

    End Function

    Public Function MMToMB(ByRef Millimeters As Single) As Single

        '---Convert millimeters to millibars

        MMToMB = Millimeters * 1.33322

    End Function

    Public Function PSIToMB(ByRef PSI As Single) As Single

        '---Convert pounds per square inch to millibars

        PSIToMB = PSI * 68.947


    End Function
    ''' <summary>
    ''' Percentage ratio of two exponential terms, one at the dew point and one at the air
    ''' temperature: equal values give 100, and a dew point of 10 C at 20 C gives about 52.5.
    ''' </summary>
    Public Function DPToRH(ByVal DewPoint As Single, ByVal TempC As Single) As Single
        '-----------------------------------------------------------------------------
        '---Determines the realtive humidity given the dewpoint and the temperature
        DPToRH = 100 * (Math.Exp((17.625 * DewPoint) / (243.04 + DewPoint)) / Math.Exp((17.625 * TempC) / (243.04 + TempC)))
    End Function

    ''' <summary>
    ''' Input is trimmed first; "007.5" gives "7.5", "0.5" gives ".5" and "000" gives an empty
    ''' string.
    ''' </summary>
    Public Function RemLeadZeros(ByRef strData As String) As String

        '---Takes a string and removes all leading 0's

        Dim strHold As String
        Dim intCount As Short

        strHold = Trim(strData)

        For intCount = 1 To Len(strHold)
            If Left(strHold, 1) = "0" Then
                strHold = Mid(strHold, 2)
            Else
                Exit For
            End If
        Next

        RemLeadZeros = strHold

    End Function


    ''' <summary>
    ''' Whole hours come from Fix and minutes from the fractional part times 60, rounded by the "00"
    ''' pattern; hours under 10 get a leading space for a fixed width, so 9.75 gives " 9:45".
    ''' </summary>
    Public Function HrToHM(ByVal Hr As Double) As String

        '---Converts fractional hours in form HH.HH to HH:MM

        Dim strWhole As String
        Dim strMin As String

        strWhole = Fix(Hr).ToString("#0")
        If Hr < 10 Then strWhole = " " & strWhole

        strMin = (Frac(Hr) * 60).ToString("00")

        HrToHM = strWhole & ":" & strMin

    End Function

    ''' <summary>
    ''' Fix truncates toward zero, so the result keeps X's sign: -2.25 gives -0.25. QuadNum depends
    ''' on this.
    ''' </summary>
    Function Frac(ByRef X As Double) As Double

        '---Takes the fractional part of a number

        Frac = X - Fix(X)

    End Function

    ''' <summary>
    ''' Only digits and periods may follow an optional leading minus. The degree width comes from
    ''' the first period's position minus 5, or from the length minus 4 when there is no period;
    ''' minutes and seconds are the next two pairs. "1203010.5" with MaxD 180 checks 120, 30 and 10
    ''' and passes. With four or fewer digits before the period no degrees are read, and the first
    ''' pair is checked as minutes.
    ''' </summary>
    Public Function IsValidDMS(ByRef strDMS As String, ByRef MaxD As Short) As Boolean

        '---Determines whether a latitude, longitude or bearing has the correct
        '   format, i.e. DDDMMSS.S, maximum values are 90, 180, 360

        Dim intDegLblLen As Short
        Dim intNumLen As Short
        Dim strWork As String

        IsValidDMS = False

        strWork = strDMS

        Dim I As Integer

        '---See if the first character is a minus
        If Left(strDMS, 1) = "-" Then
            strWork = Mid(strDMS, 2)
        Else
            strWork = strDMS
        End If

        '---The string must be a complete DDD.MMSS, 1 to 3 digit degree format
        For I = 1 To Len(strWork)
            ' Codes 46 to 57 cover the period, slash and digits; the slash is then excluded on its
            ' own.
            If Asc(Mid(strWork, I, 1)) < 46 Or Asc(Mid(strWork, I, 1)) > 57 Or Mid(strWork, I, 1) = "/" Then
                IsValidDMS = False
                Exit Function
            End If
        Next I

        '---Find the decimal place
        intNumLen = InStr(1, strWork, ".")

        '---If no decimal, assume at least degs and mins
        If intNumLen = 0 Then intNumLen = Len(strWork) + 1
        If intNumLen > 5 Then intDegLblLen = intNumLen - 5

        '---Check for outof-bounds values
        If Val(Left(strWork, intDegLblLen)) > MaxD Then
            IsValidDMS = False
        ElseIf Val(Mid(strWork, intDegLblLen + 1, 2)) > 59 Then
            IsValidDMS = False
        ElseIf Val(Mid(strWork, intDegLblLen + 3, 2)) > 59 Then
            IsValidDMS = False
        Else
            IsValidDMS = True
        End If

    End Function

    ''' <summary>
    ''' Counts characters after the first period. With blnTrim, the default, DigitsOnly strips all
    ''' but digits and periods first, so "12.345 ft" gives 3; with blnTrim False it gives 6 because
    ''' spaces and letters count. Fmt and Fmt4 pass False so the padding spaces they add count as
    ''' decimal places.
    ''' </summary>
    Public Function NumDec(ByVal strNumber As String, Optional ByVal blnTrim As Boolean = True) As Short
        '-----------------------------------------------------------------------------

        Dim intLen As Short
        Dim strHold As String

        If blnTrim Then
            strHold = DigitsOnly(strNumber)
        Else
            strHold = strNumber
        End If

        intLen = InStr(1, strHold, ".")

        If intLen = 0 Then
            NumDec = 0
        Else
            NumDec = Len(strHold) - intLen
        End If

    End Function

    ''' <summary>
    ''' Signs, commas and letters are dropped, so "-1,234.5" becomes "1234.5".
    ''' </summary>
    Public Function DigitsOnly(ByVal strNumber As String) As String
        Dim strHold As String
        Dim intCount As Short
        Dim strFinal As String = ""

        For intCount = 1 To Len(strNumber)
            '---Remove all but digits and decimal points
            strHold = Mid(strNumber, intCount, 1)
            Select Case Asc(strHold)
                Case 46, 48 To 57
                    strFinal = strFinal & strHold
                Case Else
            End Select
        Next

        Return strFinal

    End Function

    ''' <summary>
    ''' Stops at the first character that is not a period, so "1.2.." gives "1.2"; an empty string
    ''' also ends the loop because Right returns an empty string.
    ''' </summary>
    Function RemTrailDots(ByRef strInput As String) As String

        Dim strTemp As String

        strTemp = strInput
        Do Until Right(strTemp, 1) <> "."
            strTemp = Left(strTemp, Len(strTemp) - 1)
        Loop

        Return strTemp


    End Function

    ''' <summary>
    ''' Removal happens anywhere in the text, so two lines are joined with nothing between them.
    ''' </summary>
    Function RemCrLfNull(ByRef strText As String) As String
        '---Removes CR, LF and Null from a string
        Dim strTemp As String

        strTemp = strText

        strTemp = Replace(strTemp, vbCr, "")
        strTemp = Replace(strTemp, vbLf, "")
        strTemp = Replace(strTemp, Chr(0), "")
        strTemp = Trim(strTemp)

        RemCrLfNull = strTemp

    End Function

    ''' <summary>
    ''' Strips only from the end and only CR, LF and space; tabs are kept. An empty string ends the
    ''' loop.
    ''' </summary>
    Function RemEndCrLfSp(ByRef strText As String) As String
        Dim strTemp As String

        strTemp = strText
        Do Until Right(strTemp, 1) <> vbCr And Right(strTemp, 1) <> vbLf And Right(strTemp, 1) <> " "
            strTemp = Left(strTemp, Len(strTemp) - 1)
        Loop

        RemEndCrLfSp = strTemp

    End Function

    ''' <summary>
    ''' Optionally trims and sorts, then compacts the array in place: each blank or repeat of the
    ''' last kept value is filled by pulling forward the next different nonblank value, and the
    ''' array is finally cut after the last kept item. Repeats are caught only against the last kept
    ''' value, so without sorting non-adjacent duplicates survive. ["b", "a", "b", "", "c"] becomes
    ''' ["a", "b", "c"]. Returns False only for Nothing; an array with no nonblank items ends as a
    ''' single empty element.
    ''' </summary>
    Public Function RemDupsAndBlanksInArray(ByRef arrString() As String, Optional ByVal blnSort As Boolean = True, Optional ByVal blnTrim As Boolean = False) As Boolean
        '-------------------------------------------------------------------------------
        Dim intCount As Integer
        Dim intCount2 As Integer
        Dim intLastItem As Integer
        Dim strLastOne As String = ""

        If arrString Is Nothing Then Return False

        If blnTrim Then
            Dim intLBound As Integer = LBound(arrString)
            Dim intUBound As Integer = UBound(arrString)
            For intCount = intLBound To intUBound
                arrString(intCount) = Trim(arrString(intCount))
            Next
        End If

        If blnSort Then
            SortStringList(arrString, 1)
        End If

        '---Find any duplicates and blank all but the first occurance
        For intCount = LBound(arrString) To UBound(arrString)
            ' A blank slot or a repeat of strLastOne is cleared first; the inner scan then clears
            ' further repeats and moves the next new value into this slot.
            If arrString(intCount) = strLastOne Or arrString(intCount) = "" Then
                '---Blank out this one
                arrString(intCount) = ""
                '---Look for repeats
                For intCount2 = intCount + 1 To UBound(arrString)
                    If arrString(intCount2) = strLastOne Then
                        arrString(intCount2) = ""
                    ElseIf arrString(intCount2) <> "" And arrString(intCount2) <> strLastOne Then
                        '---We found a set of nonblank unique numbers
                        arrString(intCount) = arrString(intCount2)
                        arrString(intCount2) = ""
                        strLastOne = arrString(intCount)
                        intLastItem = intCount
                        Exit For
                    End If
                Next
            ElseIf arrString(intCount) <> "" Then
                strLastOne = arrString(intCount)
                intLastItem = intCount
            End If
        Next

        '---Resize the array
        ReDim Preserve arrString(intLastItem)

        Return True

    End Function

    ''' <summary>
    ''' Averages the nonblank entries, sums their squared deviations, and scales the square root of
    ''' that sum over n squared minus 1 by 0.6745. For 10 and 12 the mean is 11, the sum of squares
    ''' 2, and the result 0.6745 times sqrt(2 / 3), about 0.551. No nonblank entries, or all equal
    ''' values, give 0, as does any runtime error.
    ''' </summary>
    Public Function SDev(ByRef arrMeas() As String) As Single
        '------------------------------------------------------------------------------
        ' Finds the standard deviation of a set of measurements stored in an array

        Dim int As Short
        Dim dblTotal As Double
        Dim intNum As Short
        Dim dblMean As Double
        Dim dblSumSq As Double

        On Error GoTo ErrorHandler

        '---Find the mean
        For int = LBound(arrMeas) To UBound(arrMeas)
            If arrMeas(int) <> "" Then
                dblTotal = dblTotal + Val(arrMeas(int))
                intNum = intNum + 1
            End If
        Next
        dblMean = dblTotal / intNum

        '---Sum of the difference of the squares
        For int = LBound(arrMeas) To UBound(arrMeas)
            If arrMeas(int) <> "" Then
                dblSumSq = dblSumSq + (Val(arrMeas(int)) - dblMean) ^ 2
            End If
        Next

        '---Determine the final result
        If dblSumSq <> 0 Then
            Return 0.6745 * Math.Sqrt(dblSumSq / ((intNum * intNum) - 1))
        Else
            Return 0
        End If

        Exit Function
ErrorHandler:
        Return 0
    End Function

    ''' <summary>
    ''' Weights each squared deviation by its count minus one and divides by N1 + N2 - 1: SE1 2 with
    ''' N1 5 and SE2 3 with N2 5 give sqrt(52 / 9), about 2.404. Runtime errors return 0.
    ''' </summary>
    Public Function SDev2(ByRef SE1 As Single, ByRef N1 As Short, ByRef SE2 As Single, ByRef N2 As Short) As Single
        '------------------------------------------------------------------------------
        '   Combined standard deviation for 2 sets of measurements, set 1
        '   has N1 items and a standard deviation of SE1, similarly
        '   there are N2 items in set 2 with a S.D. (std err) of SE2.
        Dim A As Single
        Dim B As Single

        On Error GoTo SDev2ErrorHandler

        A = (SE1 ^ 2) * (N1 - 1)
        B = (SE2 ^ 2) * (N2 - 1)

        Return Math.Sqrt(((A + B) / (N1 + N2 - 1)))

        Exit Function
SDev2ErrorHandler:
        Return 0
    End Function

    ''' <summary>
    ''' Rejects outliers in passes: each pass takes the mean of the remaining entries, finds the
    ''' largest deviation above it, and if that exceeds dblRejLimit blanks every entry at that
    ''' deviation in the caller's array and adds it to intNumRej. Passes repeat until none is
    ''' rejected, and the deviation of the last pass divides by n - 1. dblMaxDiff starts at 0, so
    ''' only values above the mean are candidates. 10, 10, 10, 20 with limit 5 rejects 20 (7.5 above
    ''' the mean of 12.5) and ends with mean 10 and deviation 0.
    ''' </summary>
    Public Sub MnStdDev(ByRef arrMeas() As String, ByVal dblRejLimit As Double, ByRef dblMean As Double, ByRef dblStdDev As Double, ByRef intNumRej As Short, ByRef strErrMsg As String)
        '------------------------------------------------------------------------------
        ' Finds the mean and standard deviation of a set of measurements stored in an array

        Dim intNum As Short
        Dim intCount As Short
        Dim intCount2 As Short
        Dim boolClean As Boolean
        Dim dblTotal As Double
        Dim dblSumSq As Double
        Dim dblDiff As Double
        Dim dblMaxDiff As Double

        On Error GoTo ErrorHandler

        strErrMsg = ""
        intNumRej = 0

        For intCount = LBound(arrMeas) To UBound(arrMeas)
            If arrMeas(intCount) <> "" Then intNum = intNum + 1
        Next

        If intNum = 0 Then
            strErrMsg = "No observations in input!"
            Exit Sub
        End If

        ' A pass that rejects anything sets boolClean, and its partial sum of squares is thrown
        ' away when the next pass resets the totals.
        Do
            dblTotal = 0
            dblSumSq = 0
            dblStdDev = 0
            boolClean = False
            intCount2 = 0

            '---Find the mean, ignoring all rejections
            dblMaxDiff = 0
            For intCount = LBound(arrMeas) To UBound(arrMeas)
                If arrMeas(intCount) <> "" Then
                    dblTotal = dblTotal + Val(arrMeas(intCount))
                    intCount2 = intCount2 + 1
                End If
            Next

            If intCount2 > 0 Then
                dblMean = dblTotal / intCount2
            Else
                ' With every entry blanked the handler zeroes the mean and deviation while this
                ' message stays set.
                strErrMsg = "All observations rejected!"
                GoTo ErrorHandler
            End If

            '---Find the maximum difference from the mean
            For intCount = LBound(arrMeas) To UBound(arrMeas)
                If arrMeas(intCount) <> "" Then
                    dblDiff = Val(arrMeas(intCount)) - dblMean
                    If dblDiff > dblMaxDiff Then
                        dblMaxDiff = dblDiff
                    End If
                End If
            Next

            '---Find the difference of the squares, looking for rejections
            For intCount = LBound(arrMeas) To UBound(arrMeas)
                If arrMeas(intCount) <> "" Then
                    dblDiff = Val(arrMeas(intCount)) - dblMean
                    ' Every entry tied at the largest deviation is rejected in the same pass.
                    If dblDiff = dblMaxDiff And dblMaxDiff > dblRejLimit Then
                        '---Reject this one
                        intNumRej = intNumRej + 1
                        arrMeas(intCount) = ""
                        boolClean = True
                    Else
                        dblSumSq = dblSumSq + dblDiff ^ 2
                    End If
                End If
            Next
        Loop While boolClean

        '---Determine the final result
        '   Use intCount2 to store the number of non-rejected items
        If dblSumSq <> 0 And intCount2 > 1 Then
            dblStdDev = Math.Sqrt(dblSumSq / (intCount2 - 1))
        End If

        Exit Sub
ErrorHandler:
        dblMean = 0
        dblStdDev = 0

    End Sub

    ''' <summary>
    ''' Element 0 is the result slot and receives the mean of elements 1 to UBound. The array is
    ''' passed ByVal, but arrays are reference types, so the caller sees the change: [0, 2, 4, 6]
    ''' becomes [4, 2, 4, 6]. A one-element array is left alone.
    ''' </summary>
    Public Sub MeanDblArray(ByVal arrdblMeasurements() As Double)
        '----------------------------------------------------------------------------
        Dim intCount As Integer
        Dim dblTotal As Double

        If UBound(arrdblMeasurements) = 0 Then Exit Sub

        For intCount = 1 To UBound(arrdblMeasurements)
            dblTotal = dblTotal + arrdblMeasurements(intCount)
        Next

        arrdblMeasurements(0) = dblTotal / UBound(arrdblMeasurements)

    End Sub

    ''' <summary>
    ''' Blank entries are skipped; with none left, or a total of exactly 0, the result is 0. "2",
    ''' "", "4" gives 3.
    ''' </summary>
    Public Function Mean(ByRef arrMeas() As String) As Double
        '------------------------------------------------------------------------------
        ' Finds the mean of a set of measurements stored in an array

        Dim int As Short
        Dim dblTotal As Double
        Dim intNum As Short

        For int = LBound(arrMeas) To UBound(arrMeas)
            If arrMeas(int) <> "" Then
                dblTotal = dblTotal + Val(arrMeas(int))
                intNum = intNum + 1
            End If
        Next

        If intNum = 0 Or dblTotal = 0 Then
            Return 0
        Else
            Return dblTotal / intNum
        End If

    End Function

    ''' <summary>
    ''' Returns the angle from the positive DeltaX direction toward DeltaY, from 0 up to but not
    ''' including 2 pi, plus the length. The arctangent of the absolute ratio gives the reference
    ''' angle and the sign tests place it in its quadrant: DeltaX -1 and DeltaY 1 give 3 pi / 4 and
    ''' sqrt(2). Given a northing change as DeltaX and an easting change as DeltaY, the angle is the
    ''' azimuth ForwardXY expects, so the two routines invert each other.
    ''' </summary>
    Public Sub InverseXY(ByRef DeltaX As Double, ByRef DeltaY As Double, ByRef AngRad As Double, ByRef Dist As Double)

        '---Angle and distance from deltaX & deltaY to 0 degs

        If DeltaY <> 0 Then
            If DeltaX <> 0 Then
                AngRad = Math.Atan(Math.Abs(DeltaY) / Math.Abs(DeltaX))
            Else
                If Math.Sign(DeltaY) = 1 Then
                    AngRad = Math.PI / 2
                Else
                    AngRad = Math.PI / 2
                End If
            End If
            ' With DeltaX exactly 0 Math.Sign returns 0, so a negative DeltaY reaches the last
            ' test and gets 2 pi - pi / 2 = 3 pi / 2.
            If Math.Sign(DeltaX) = -1 Then
                If Math.Sign(DeltaY) = 1 Then
                    AngRad = Math.PI - AngRad
                Else
                    AngRad = Math.PI + AngRad
                End If
            Else
                If Math.Sign(DeltaY) = -1 Then
                    AngRad = Math.PI * 2 - AngRad
                End If

            End If
        Else
            ' A zero offset gives angle 0 and distance 0.
            If DeltaX = 0 Then
                AngRad = 0
            ElseIf DeltaX > 0 Then
                AngRad = 0
            Else
                AngRad = Math.PI
            End If
        End If

        Dist = Math.Sqrt(DeltaX ^ 2 + DeltaY ^ 2)

    End Sub

    ''' <summary>
    ''' Only uppercase A to Z pass, so lowercase letters fail; an empty string returns True because
    ''' the loop never runs. isValidPID uses this for its two-letter prefix.
    ''' </summary>
    Public Function IsAlpha(ByRef strTemp As String) As Boolean

        '-----------------------------------------------------------------------------
        '---This procedure returns true if the string passed is all alpha or false if not

        Dim intChrCnt As Short
        Dim blnReturn As Boolean
        Dim intChrCode As Short

        blnReturn = True

        For intChrCnt = 1 To Len(strTemp)
            intChrCode = Asc(Mid(strTemp, intChrCnt, 1))
            If intChrCode < 65 Or intChrCode > 90 Then
                blnReturn = False
                Exit For
            End If
        Next
        IsAlpha = blnReturn

    End Function


    ''' <summary>
    ''' Accepts digits and uppercase letters only; an empty string returns True.
    ''' </summary>
    Public Function IsAlphaNum(ByRef strAN As String) As Boolean

        Dim intChrCnt As Short
        Dim blnReturn As Boolean

        blnReturn = True

        For intChrCnt = 1 To Len(strAN)
            Select Case Asc(Mid(strAN, intChrCnt, 1))
                Case 48 To 57
                Case 65 To 90
                Case Else
                    blnReturn = False
                    Exit For
            End Select
        Next

        IsAlphaNum = blnReturn

    End Function

    ''' <summary>
    ''' Asc reads only the first character, so "5x" returns True.
    ''' </summary>
    Public Function IsDigit(ByRef strCharacter As String) As Boolean

        '-----------------------------------------------------------------------------
        '--- Returns TRUE if a numeric digit 0..9.

        If strCharacter = "" Then
            Return False
        End If

        Select Case Asc(strCharacter)
            Case 48 To 57
                Return True
            Case Else
                Return False
        End Select

    End Function


    ''' <summary>
    ''' Removes one CRLF or one lone LF from the end; a trailing CR on its own stays.
    ''' </summary>
    Public Function RemEOL(ByRef strString As String) As String
        '----------------------------------------------------------------------------
        '---Removes a terminating <CR> or <CRLF> from a line of text

        If Right(strString, 2) = vbCrLf Then
            RemEOL = Left(strString, Len(strString) - 2)
        ElseIf Right(strString, 1) = vbLf Then
            RemEOL = Left(strString, Len(strString) - 1)
        Else
            RemEOL = strString
        End If

    End Function

    ''' <summary>
    ''' Joins the first character of each space-separated word: "North Fork Road" gives "NFR";
    ''' doubled spaces produce empty pieces that add nothing.
    ''' </summary>
    Public Function GetFirstLetters(ByRef strInput As String) As String

        Dim I As Short
        Dim ss() As String
        Dim hold As String

        hold = ""

        ss = Split(strInput, " ")

        For I = LBound(ss) To UBound(ss)
            ss(I) = Left(ss(I), 1)
        Next I

        hold = Join(ss)
        GetFirstLetters = Replace(hold, " ", "")

    End Function

    ''' <summary>
    ''' Exactly three words, after trimming and uppercasing, are rearranged as the last word
    ''' followed by the initials of the first two: "john q public" gives "PUBLIC J. Q.". Any other
    ''' input comes back as given, untrimmed and in its original case.
    ''' </summary>
    Function GetPCName(ByRef strInput As String) As String
        Dim strHold As String = ""
        Dim strSplit() As String

        strHold = Trim(UCase(strInput))

        If InStr(strInput, " ") > 0 Then
            strSplit = Split(strHold, " ")
            If UBound(strSplit) = 2 Then
                '---A person's name, so store it as last name, first initial, middle initial
                Return strSplit(2) & " " & Left(strSplit(0), 1) & ". " & Left(strSplit(1), 1) & "."
            Else
                Return strInput
            End If
        Else
            Return strInput
        End If

    End Function 'GetPCName

    ''' <summary>
    ''' Only subtracts, so negative angles come back unchanged and exactly 2 pi stays 2 pi; 7 gives
    ''' about 0.7168.
    ''' </summary>
    Public Function CircleRad(ByRef Rad As Double) As Double

        '---Adjusts the value of an angle in radians to lie between 0 and 2 Pi

        CircleRad = Rad

        '---Make sure the result is between 0 and 2 * Pi
        Do While CircleRad > 2 * Math.PI
            CircleRad = CircleRad - (2 * Math.PI)
        Loop

    End Function

    ''' <summary>
    ''' Builds the code from the integer latitude in two digits, the integer longitude in three, and
    ''' one digit from the fractional parts: both below 0.5 give 2, latitude below with longitude at
    ''' or above give 3, latitude at or above with longitude below give 1, both at or above give 4.
    ''' Latitude 40.7 and longitude 75.2 give "400751".
    ''' </summary>
    Public Function QuadNum(ByVal Lat As Double, ByVal Lon As Double) As String

        '---Returns the 7 character quad number for a given latitude
        '   and longitude

        Dim strQuad As String
        Dim dblLat As Double
        Dim dblLon As Double

        strQuad = Int(Lat).ToString("00")
        strQuad = strQuad & Int(Lon).ToString("000")
        dblLat = Frac(Lat)
        dblLon = Frac(Lon)

        If dblLat < 0.5 Then
            If dblLon < 0.5 Then
                '---SW
                strQuad = strQuad & "2"
            Else
                '---SE
                strQuad = strQuad & "3"
            End If
        Else
            If dblLon < 0.5 Then
                '---NW
                strQuad = strQuad & "1"
            Else
                '---NE
                strQuad = strQuad & "4"
            End If
        End If

        Return strQuad

    End Function

    ''' <summary>
    ''' Length decides the field: 8 characters are read as DDMM.MMM and 9 as DDDMM.MMM, degrees plus
    ''' minutes / 60 go through DegToDMS as packed type 6 with one decimal, and any other length
    ''' returns the trimmed input. "4035.250" gives "403515.0". An 8-character result whose first
    ''' two digits exceed 65 gets a leading zero.
    ''' </summary>
    Public Function DMToDMS(ByRef strDMS As String) As String

        '-----------------------------------------------------------------------------
        '---Takes data in either DDMM.MMM, DDMMMM.MMM or DDDMMM.MMM format
        '   (from a handheld GPS unit and converts to DDDMMSS.S format

        Dim dblHold As Double
        Dim strHold As String

        strHold = Trim(strDMS)
        If Len(strHold) = 8 Then
            '---Latitude
            dblHold = Val(Left(strHold, 2)) + Val(Mid(strHold, 3, 6)) / 60
            DegToDMS(dblHold, strHold, 6, 1, False, False)
            If Val(Left(strHold, 2)) > 65 Then strHold = "0" & strHold
        ElseIf Len(strHold) = 9 Then
            '---Longitude
            dblHold = Val(Left(strHold, 3)) + Val(Mid(strHold, 4, 6)) / 60
            DegToDMS(dblHold, strHold, 6, 1, False, False)
        End If

        Return strHold

    End Function

    ''' <summary>
    ''' Same split and carry logic as RadToDMS, with a block for each NumDec from 0 to 5 that sets
    ''' where seconds round up to the next minute (59.5, 59.95 and so on to 59.999995) and how
    ''' seconds print. AngType 1 prints seconds as an integer scaled by 10 to the NumDec, so 40.5875
    ''' at one decimal gives "40.35150" while AngType 2 gives "40 35 15.0". A NumDec outside 0 to 5
    ''' leaves every part empty, and an AngType outside 1 to 7 leaves Ang unchanged.
    ''' </summary>
    Public Sub DegToDMS(ByVal AngDeg As Double, ByRef Ang As String, ByVal AngType As Short,
                    ByVal NumDec As Short, ByVal booLeadSpc As Boolean, ByVal blnLeadZero As Boolean)
        '---Converts degrees to degs, minutes, seconds

        'Prompt:

        '   Specify AngType as 1 for   DD.MMSS (and NumDec = 4 DD.MMSSSS, 5 for DD.MMSSSSS)
        '                      2    for DD MM SS
        '                      3    for DD-MM-SS
        '                      6    for DDMMSS (NumDec can = 0-5)
        '                      7    for DDDMMSS (just whole seconds)


        Dim AngWhole As Short
        Dim AngMin As Short
        Dim AngSec As Single
        Dim strHold As String = ""
        Dim strWhole As String = ""
        Dim strMin As String = ""
        Dim strSec As String = ""

        If AngDeg < 0 Then 'if negative
            AngDeg = AngDeg * -1
            strHold = "-"
        End If

        AngWhole = Int(AngDeg)          'Get degrees
        AngMin = Int((AngDeg - AngWhole) * 60)         'Get minutes
        AngSec = ((AngDeg - AngWhole) * 60 - AngMin) * 60 'Get seconds

        '---First determine the precision.  We want to round up at the appropriate point.
        Select Case NumDec
            Case 0
                ' AngType 7 prints degrees and minutes only, so with NumDec 0 it rounds to the
                ' nearest minute: 30 seconds or more add a minute.
                If AngType = 7 Then
                    If AngSec >= 30 Then 'To round up to 30" on D.MMSS format
                        AngSec = 0
                        AngMin = AngMin + 1
                    End If
                Else
                    ' 10.9999 degrees has 59.64 seconds, which rounds up; the minutes reach 60 and
                    ' carry into 11 degrees, printed as "11 00 00" in type 2.
                    If AngSec >= 59.5 Then
                        AngSec = 0
                        AngMin = AngMin + 1
                    End If
                End If
                If AngMin = 60 Then
                    AngMin = 0
                    AngWhole = AngWhole + 1
                End If
                ' A carry that reaches exactly 360 degrees prints as 0.
                If AngWhole = 360 And AngMin = 0 And AngSec = 0 Then AngWhole = 0
                If blnLeadZero Then
                    strWhole = strHold & AngWhole.ToString("000")
                ElseIf booLeadSpc Then
                    strWhole = strHold & Fmt(AngWhole, "##0")
                Else
                    strWhole = strHold & AngWhole.ToString("##0")
                End If
                strMin = AngMin.ToString("00")
                strSec = AngSec.ToString("00")
            Case 1
                If AngSec >= 59.95 Then
                    AngSec = 0
                    AngMin = AngMin + 1
                End If

                If AngMin = 60 Then
                    AngMin = 0
                    AngWhole = AngWhole + 1
                End If

                If AngWhole = 360 And AngMin = 0 And AngSec = 0 Then
                    AngWhole = 0
                End If

                If blnLeadZero Then
                    strWhole = strHold & AngWhole.ToString("000")
                ElseIf booLeadSpc Then
                    strWhole = strHold & Fmt(AngWhole, "##0")
                Else
                    strWhole = strHold & AngWhole.ToString("##0")
                End If
                strMin = AngMin.ToString("00")
                If AngType = 1 Then
                    strSec = (AngSec * 10).ToString("000")
                Else
                    strSec = AngSec.ToString("00.0")
                End If
            Case 2
                If AngSec >= 59.995 Then
                    AngSec = 0
                    AngMin = AngMin + 1
                End If
                If AngMin = 60 Then
                    AngMin = 0
                    AngWhole = AngWhole + 1
                End If
                If AngWhole = 360 And AngMin = 0 And AngSec = 0 Then AngWhole = 0
                If blnLeadZero Then
                    strWhole = strHold & AngWhole.ToString("000")
                ElseIf booLeadSpc Then
                    strWhole = strHold & Fmt(AngWhole, "##0")
                Else
                    strWhole = strHold & AngWhole.ToString("##0")
                End If
                strMin = AngMin.ToString("00")
                If AngType = 1 Then
                    strSec = (AngSec * 100).ToString("0000")
                Else
                    strSec = AngSec.ToString("00.00")
                End If
            Case 3
                If AngSec >= 59.9995 Then
                    AngSec = 0
                    AngMin = AngMin + 1
                End If
                If AngMin = 60 Then
                    AngMin = 0
                    AngWhole = AngWhole + 1
                End If
                If AngWhole = 360 And AngMin = 0 And AngSec = 0 Then AngWhole = 0
                If blnLeadZero Then
                    strWhole = strHold & AngWhole.ToString("000")
                ElseIf booLeadSpc Then
                    strWhole = strHold & Fmt(AngWhole, "##0")
                Else
                    strWhole = strHold & AngWhole.ToString("##0")
                End If
                strMin = AngMin.ToString("00")
                If AngType = 1 Then
                    strSec = (AngSec * 1000).ToString("00000")
                Else
                    strSec = AngSec.ToString("00.000")
                End If
            Case 4
                If AngSec >= 59.99995 Then
                    AngSec = 0
                    AngMin = AngMin + 1
                End If
                If AngMin = 60 Then
                    AngMin = 0
                    AngWhole = AngWhole + 1
                End If
                If AngWhole = 360 And AngMin = 0 And AngSec = 0 Then AngWhole = 0
                If blnLeadZero Then
                    strWhole = strHold & AngWhole.ToString("000")
                ElseIf booLeadSpc Then
                    strWhole = strHold & Fmt(AngWhole, "##0")
                Else
                    strWhole = strHold & AngWhole.ToString("##0")
                End If
                strMin = AngMin.ToString("00")
                If AngType = 1 Then
                    strSec = (AngSec * 10000).ToString("000000")
                Else
                    strSec = AngSec.ToString("00.0000")
                End If

            Case 5
                If AngSec >= 59.999995 Then
                    AngSec = 0
                    AngMin = AngMin + 1
                End If
                If AngMin = 60 Then
                    AngMin = 0
                    AngWhole = AngWhole + 1
                End If
                If AngWhole = 360 And AngMin = 0 And AngSec = 0 Then AngWhole = 0
                If blnLeadZero Then
                    strWhole = strHold & AngWhole.ToString("000")
                ElseIf booLeadSpc Then
                    strWhole = strHold & Fmt(AngWhole, "##0")
                Else
                    strWhole = strHold & AngWhole.ToString("##0")
                End If
                strMin = AngMin.ToString("00")
                If AngType = 1 Then
                    strSec = (AngSec * 100000).ToString("0000000")
                Else
                    strSec = AngSec.ToString("00.00000")
                End If
        End Select

        '---Now assemble everything and let the fun begin
        Select Case AngType
            Case 1
                Ang = strWhole & "." & strMin & strSec
                Exit Sub
            Case 2
                Ang = strWhole & " " & strMin & " " & strSec
                Exit Sub
            Case 3
                Ang = strWhole & "-" & strMin & "-" & strSec
                Exit Sub
            ' Type 4 uses a caret in place of the degree sign; types 6 and 7 end the Select
            ' without Exit Sub, with the same effect.
            Case 4 : Ang = strWhole & "^" & strMin & "'" & strSec & """"
                Exit Sub
            Case 5 : Ang = strWhole & "°" & strMin & "'" & strSec & """"
                Exit Sub
            Case 6 : Ang = strWhole & strMin & strSec
            Case 7 : Ang = strWhole & "°" & strMin & "'"
        End Select

    End Sub

    ''' <summary>
    ''' Each pass replaces non-overlapping runs once, from five spaces down to two; six spaces
    ''' become two after the first pass and one after the last.
    ''' </summary>
    Public Function RemSpaces(ByRef txtString As String) As String

        '-----------------------------------------------------------------------------
        '---Replaces tabs and runs of spaces with a single space

        Dim txtTemp As String

        txtTemp = txtString
        txtTemp = Replace(txtTemp, vbTab, " ")
        txtTemp = Replace(txtTemp, "     ", " ")
        txtTemp = Replace(txtTemp, "    ", " ")
        txtTemp = Replace(txtTemp, "   ", " ")
        txtTemp = Replace(txtTemp, "  ", " ")

        RemSpaces = txtTemp

    End Function

    ''' <summary>
    ''' Only the no-period case trims; otherwise the text before the first period comes back as is,
    ''' so " 12.5" gives " 12" and ".5" gives an empty string.
    ''' </summary>
    Public Function LtOfDot(ByRef strString As String) As String
        '-----------------------------------------------------------------------------
        Dim intLoc As Short

        intLoc = InStr(1, strString, ".")

        Select Case intLoc
            Case 0 : LtOfDot = Trim(strString) 'No decimal point
            Case 1 : LtOfDot = "" 'Decimal point at start
            Case Else : LtOfDot = Left(strString, intLoc - 1)
        End Select

    End Function

    ''' <summary>
    ''' Text after the first period: "1.2.3" gives "2.3"; no period, or a period as the last
    ''' character, gives an empty string.
    ''' </summary>
    Public Function RtOfDot(ByRef strString As String) As String

        '-----------------------------------------------------------------------------

        Dim intLoc As Short

        intLoc = InStr(1, strString, ".")

        Select Case intLoc
            Case 0 : RtOfDot = "" 'No decimal point
            Case Len(strString) : RtOfDot = "" 'Decimal point at end
            Case Else : RtOfDot = Mid(strString, intLoc + 1)
        End Select

    End Function

    ''' <summary>
    ''' Takes everything after the first equals sign, removes every double quote and trims, so NAME
    ''' = "ABC" yields ABC and a value containing = keeps it.
    ''' </summary>
    Public Function GetEData(ByRef strInput As String) As String
        '-----------------------------------------------------------------------------
        Dim strTemp As String

        '---Check if we have the inputted format: var = data
        If InStr(1, strInput, "=") > 0 Then
            strTemp = Mid(strInput, InStr(1, strInput, "=") + 1)
            strTemp = Replace(strTemp, Chr(34), "")
            Return Trim(strTemp)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Ray-crossing test: counts the edges that a ray from the point toward increasing X crosses
    ''' and reports inside for an odd count. Edges join vertex k to k + 1 for k from 1 to UBound - 1
    ''' with no edge from the last vertex back to vertex 1, so a closed polygon needs its first
    ''' vertex repeated at the end. A point level with an edge's lower end is excluded and one level
    ''' with its upper end included, so a vertex between a rising and a falling edge counts once;
    ''' horizontal edges are skipped.
    ''' </summary>
    Public Function IsPtInPolygon(ByRef arrX() As Double, ByRef arrY() As Double) As Boolean
        '-----------------------------------------------------------------------------
        ' Pass in a polygon defined by X and Y coordinates (note, first point is 0)
        ' arrX(0) and arrY(0) are the point to be checked for inclusion
        Dim int As Short
        Dim intCount As Short
        Dim dblMinX, dblMaxX, dblMinY, dblMaxY, dblInterX As Double

        For int = 1 To UBound(arrX) - 1
            If arrY(int) > arrY(int + 1) Then
                dblMaxY = arrY(int)
                dblMinY = arrY(int + 1)
            Else
                dblMaxY = arrY(int + 1)
                dblMinY = arrY(int)
            End If

            If arrX(int) > arrX(int + 1) Then
                dblMaxX = arrX(int)
                dblMinX = arrX(int + 1)
            Else
                dblMaxX = arrX(int + 1)
                dblMinX = arrX(int)
            End If

            ' Square (0,0), (4,0), (4,4), (0,4), (0,0) with point (2,2): only the edge at X = 4
            ' spans Y = 2 on the point's right, so the count is 1 and the point is inside.
            If arrY(0) > dblMinY Then
                If arrY(0) <= dblMaxY Then
                    If arrX(0) <= dblMaxX Then
                        If arrY(int) <> arrY(int + 1) Then
                            dblInterX = (arrY(0) - arrY(int)) * (arrX(int + 1) - arrX(int)) / (arrY(int + 1) - arrY(int)) + arrX(int)
                            If arrX(int) = arrX(int + 1) Or arrX(0) <= dblInterX Then
                                intCount = intCount + 1
                            End If
                        End If
                    End If
                End If
            End If
        Next int

        If intCount Mod 2 > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Lowercases everything, then capitalises each space-separated word except of, the, a, an, to
    ''' and it, which stay lowercase unless first; with no spaces, each backslash-separated part is
    ''' capitalised; otherwise only the first character. "the lord of the rings" gives "The Lord of
    ''' the Rings" and "c:\data\file.txt" gives "C:\Data\File.txt". A path containing spaces is
    ''' treated as words, not path parts.
    ''' </summary>
    Public Function Tcase(ByRef strTitle As String) As String
        'Converts to "Title Case", e.g "mr. john j. smith" to "Mr. John J. Smith".

        'Accounts for nested spaces in the original string (maybe want to remove them?).
        'Includes support for handling "\" so filenames can be entered (might want to
        '  remove that for other strings?).

        Dim ss() As String
        Dim strLower As String
        Dim Temp As Short

        If Len(strTitle) = 0 Then Tcase = "" : Exit Function
        strLower = LCase(strTitle)

        If InStr(1, strLower, " ") > 0 Then
            ss = Split(strLower, " ")

            For Temp = LBound(ss) To UBound(ss)
                Select Case ss(Temp)
                    Case "of", "the", "a", "an", "to", "it"
                        If Temp = 0 Then Mid(ss(Temp), 1, 1) = UCase(Mid(ss(Temp), 1, 1))
                    Case Chr(0), ""
                        '---Leave null and empty entries alone
                    Case Else
                        Mid(ss(Temp), 1, 1) = UCase(Mid(ss(Temp), 1, 1))
                End Select
            Next Temp

            Tcase = Join(ss, " ")
        ElseIf InStr(1, strLower, "\") > 0 Then
            ss = Split(strLower, "\")

            For Temp = LBound(ss) To UBound(ss)
                Mid(ss(Temp), 1, 1) = UCase(Mid(ss(Temp), 1, 1))
            Next Temp

            Tcase = Join(ss, "\")
        Else
            Tcase = UCase(Left(strLower, 1)) & Mid(strLower, 2)
        End If

    End Function 'Function Tcase

    ''' <summary>
    ''' Shorter elements get trailing spaces up to NumChar characters; longer ones are left uncut.
    ''' </summary>
    Public Sub FmtArray(ByRef arrName() As String, ByRef NumChar As Short)
        '-----------------------------------------------------------------------------
        '---Adds spaces to an array's elements to make them all the same length
        Dim intCount As Integer

        For intCount = LBound(arrName) To UBound(arrName)
            If NumChar > Len(arrName(intCount)) Then
                arrName(intCount) = arrName(intCount) & Space(NumChar - Len(arrName(intCount)))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Zero counts as positive, so Sn(0) is "+"; text input is read with Val.
    ''' </summary>
    Function Sn(ByRef X As Object) As String
        If Val(X) >= 0 Then
            Return "+"
        Else
            Return "-"
        End If
    End Function

    ''' <summary>
    ''' Relative humidity from two thermometers: the exponential saturation term at the wet-bulb
    ''' temperature, less A times the fixed pressure times the bulb difference, where A grows
    ''' slightly with the wet-bulb temperature, divided by the same saturation term at the dry-bulb
    ''' temperature, times 100. Equal readings give 100; dry 20 C and wet 15 C give about 58.4.
    ''' </summary>
    Public Function RelHumid(ByVal sngDryBulb As Single, ByVal sngWetBulb As Single) As Single
        '-----------------------------------------------------------------------------
        'Topographic Instruments Model M-452 Mark 2 Psychrometer

        '---Constants
        Dim dblCoeffA As Double
        Const dblPressure As Double = 1013.25024 ' (29.92 IN. HG. OR 760 MM HG.)

        Dim dblWetBulb As Single
        Dim dblDryBulb As Single
        Dim dblExpWet As Double
        Dim dblExpDb As Double

        dblWetBulb = sngWetBulb
        dblDryBulb = sngDryBulb
        dblCoeffA = 0.00066 * (1 + 0.00115 * dblWetBulb)

        dblExpWet = 6.112 * (2.718281828459045 ^ (17.502 * dblWetBulb / (240.97 + dblWetBulb)))
        dblExpDb = 6.112 * (2.718281828459045 ^ (17.502 * dblDryBulb / (240.97 + dblDryBulb)))

        Return CSng((dblExpWet - (dblCoeffA * dblPressure * (dblDryBulb - dblWetBulb))) / dblExpDb * 100)


    End Function


    ''' <summary>
    ''' An empirical arctangent fit of wet-bulb temperature to dry-bulb temperature and relative
    ''' humidity, capped at TDry. Humidity of 0 or less, or 100 or more, returns TDry unchanged.
    ''' </summary>
    Function TWet(ByVal TDry As Single, ByVal RH As Single) As Single
        '---Wet bulb temperature, TDry = dry bulb temp in C, RH = relative humidity in percent
        '   Remember to add 273.15 to the result to get the temperature in deg K
        If RH > 0 And RH < 100 Then
            TWet = CSng(TDry * Math.Atan(0.151977 * Math.Sqrt(RH + 8.313659)) + Math.Atan(TDry + RH) _
                - Math.Atan(RH - 1.676331) + 0.00391838 * (RH ^ (3 / 2)) * Math.Atan(0.023101 * RH) - 4.686035)
            If TWet > TDry Then TWet = TDry
        Else
            '---You shouldn't get this because temperature shoudn't be constant in this case, put temporarly 
            TWet = TDry
        End If
    End Function

    ''' <summary>
    ''' Converts the reading to Celsius and accepts -40 to 60 inclusive. Unit codes are
    ''' case-sensitive: "F", "K" and "R" convert, anything else is taken as Celsius. 140 F is 60 C
    ''' and passes; 141 F fails.
    ''' </summary>
    Public Function IsValidTemp(ByVal dblTemp As Double, ByVal strUnits As String) As Boolean
        Dim sngTemp As Single
        Dim sngC As Single

        If strUnits = "F" Then
            sngTemp = CSng(dblTemp)
            sngC = FtoC(sngTemp)
            dblTemp = sngTemp
        ElseIf strUnits = "K" Then
            sngTemp = CSng(dblTemp)
            sngC = KtoC(sngTemp)
            dblTemp = sngTemp
        ElseIf strUnits = "R" Then
            sngTemp = CSng(dblTemp - 459.67)
            sngC = FtoC(sngTemp)
        Else
            sngC = CSng(dblTemp)
        End If

        If sngC < -40 Then
            Return False
        ElseIf sngC > 60 Then
            Return False
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' Six characters: two uppercase letters checked by IsAlpha, then four characters IsNumeric
    ''' accepts, with no space, period or minus anywhere. "AB1234" passes; "ab1234" and "AB12.4"
    ''' fail.
    ''' </summary>
    Public Function isValidPID(ByRef strPID As String) As Boolean
        Dim intLen As Integer
        Dim strHold As String

        intLen = Len(strPID)
        strHold = Left(strPID, 2)

        If intLen = 6 And IsAlpha(strHold) And IsNumeric(Mid(strPID, 3, 4)) _
            And InStr(strPID, " ") = 0 And InStr(strPID, ".") = 0 And InStr(strPID, "-") = 0 Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Brings the reading onto one scale through the unit's factor and accepts 330 to 787.6
    ''' inclusive. Altimeter units turn a height in feet or metres into that scale through an
    ''' exponential, so 0 ft gives about 759.5. Unlisted codes, matched case-sensitively, are taken
    ''' as already on the scale. 1013.25 MB gives about 760.2 and passes.
    ''' </summary>
    Public Function isValidPress(ByVal dblPress As Double, ByVal strUnits As String) As Boolean
        Dim sngPress As Single

        Select Case strUnits
            '---Alitmeter
            Case "ALTFT", "ALT F", "ALT FT"
                sngPress = Math.Exp(3.3978585 - (dblPress / 27179.86389)) * 25.400051
            Case "ALTM", "ALT M", "ALT MT"
                sngPress = Math.Exp(3.3978585 - (dblPress * MF / 27179.86389)) * 25.400051
            Case "ATM"
                sngPress = dblPress * 760
            Case "BAR"
                sngPress = dblPress * 750.2838
            Case "MB", "MILLIBARS"
                sngPress = dblPress * 0.75028
            Case "IN", "INCH", "INCHES"
                sngPress = dblPress * 25.4
            Case "PA"
                sngPress = dblPress * 0.0075028
            Case "PSI"
                sngPress = dblPress * 51.71
            Case Else
                sngPress = dblPress
        End Select

        If sngPress < 330 Then
            Return False
        ElseIf sngPress > 787.6 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Accepts 0 to 100 inclusive.
    ''' </summary>
    Public Function isValidHumid(ByVal dblHumid As Double) As Boolean
        If dblHumid < 0 Or dblHumid > 100 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Every non-letter becomes a space, then the text is trimmed and cut at the first space: "123
    ''' Main-St" gives "Main". Letters are A to Z in either case; text without letters gives an
    ''' empty string.
    ''' </summary>
    Public Function FirstWord(ByVal strWords As String) As String
        '-----------------------------------------------------------------------------
        Dim intLength As Short
        Dim intStrLoop As Short
        Dim intWork As Short

        intLength = Len(strWords)
        For intStrLoop = 1 To intLength
            Select Case Asc(Mid(strWords, intStrLoop, 1))
                Case 65 To 90 '"A" - "Z" are letters
                Case 97 To 122 '"a" - "z" are letters
                Case Else : Mid(strWords, intStrLoop, 1) = " "
            End Select
        Next
        strWords = Trim(strWords)
        intWork = InStr(strWords, " ")
        If intWork > 1 Then
            FirstWord = Left(strWords, InStr(strWords, " ") - 1)
        Else
            FirstWord = strWords
        End If
    End Function

    ''' <summary>
    ''' Degree version of CompassDir with 22.5-degree sectors starting at 11.25: 200 gives "SSW".
    ''' Negative values, and 360 or more, return an empty string.
    ''' </summary>
    Public Function Deg2Compass(ByVal dblDegrees As Double) As String
        '-----------------------------------------------------------------------------
        '---Converts Degrees to a Compass direction
        If dblDegrees >= 0 And dblDegrees < 11.25 Then
            Return "N"
        ElseIf dblDegrees >= 11.25 And dblDegrees < 33.75 Then
            Return "NNE"
        ElseIf dblDegrees >= 33.75 And dblDegrees < 56.25 Then
            Return "NE"
        ElseIf dblDegrees >= 56.25 And dblDegrees < 78.75 Then
            Return "ENE"
        ElseIf dblDegrees >= 78.75 And dblDegrees < 101.25 Then
            Return "E"
        ElseIf dblDegrees >= 101.25 And dblDegrees < 123.75 Then
            Return "ESE"
        ElseIf dblDegrees >= 123.75 And dblDegrees < 146.25 Then
            Return "SE"
        ElseIf dblDegrees >= 146.25 And dblDegrees < 168.75 Then
            Return "SSE"
        ElseIf dblDegrees >= 168.75 And dblDegrees < 191.25 Then
            Return "S"
        ElseIf dblDegrees >= 191.25 And dblDegrees < 213.75 Then
            Return "SSW"
        ElseIf dblDegrees >= 213.75 And dblDegrees < 236.25 Then
            Return "SW"
        ElseIf dblDegrees >= 236.25 And dblDegrees < 258.75 Then
            Return "WSW"
        ElseIf dblDegrees >= 258.75 And dblDegrees < 281.25 Then
            Return "W"
        ElseIf dblDegrees >= 281.25 And dblDegrees < 303.75 Then
            Return "WNW"
        ElseIf dblDegrees >= 303.75 And dblDegrees < 326.25 Then
            Return "NW"
        ElseIf dblDegrees >= 326.25 And dblDegrees < 348.75 Then
            Return "NNW"
        ElseIf dblDegrees >= 348.25 And dblDegrees < 360 Then
            Return "N"
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' The tolerance is in seconds of arc and is compared with the sum's distance from 360 degrees:
    ''' 88-30-10 and 271-29-40 sum to 359 59 50, 10 seconds short, so a tolerance of 15 passes and 5
    ''' fails. Text DMSToDeg rejects becomes 0, which puts the sum far from 360.
    ''' </summary>
    Public Function CheckZeniths(ByVal ZenDMSD As String, ByVal ZenDMSR As String, ByVal sngTol As Single) As Boolean
        '-----------------------------------------------------------------------------
        '---In theory D and R Zeniths should equal 360 deg. (+/- the tolerance)
        Dim dblZenD As Double
        Dim dblZenR As Double

        dblZenD = DMSToDeg(ZenDMSD)
        dblZenR = DMSToDeg(ZenDMSR)

        If Math.Abs(dblZenD + dblZenR - 360) > sngTol / 3600 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Multiplies the height by the gravity value plus a height-proportional term, then divides by
    ''' the fixed 980.6199; a height of 1000 with gravity 980 gives about 999.41.
    ''' </summary>
    Public Function CompDynamicHt(ByVal OrthoHt As Double, ByVal Gravity As Double) As Double
        '---Calculate dynamic HT. Reference NGS website:
        '   http://www.ngs.noaa.gov/heightmod/download.htm
        Dim DynamicHt As Double

        DynamicHt = OrthoHt * (Gravity + 0.0000424 * OrthoHt)
        Return DynamicHt / 980.6199

    End Function

    ''' <summary>
    ''' Adds pi to the parsed angle, wraps results above 2 pi, and prints DDD MM SS.s through
    ''' RadToDMS: "45-00-00" gives "225 00 00.0", and "180-00-00" reaches 2 pi, which prints as "000
    ''' 00 00.0".
    ''' </summary>
    Public Function Supplement(ByVal StrHorz As String) As String
        '-----------------------------------------------------------------------------
        '---Finds the supplement of a horizontal angle in d.ms format
        Dim Horz As Double

        Supplement = ""

        If StrHorz = "" Then
            Return ""
        Else
            Horz = DMSToRad(StrHorz)
            Horz = Horz + Math.PI

            If Horz > 2 * Math.PI Then Horz = Horz - 2 * Math.PI

            RadToDMS(Horz, Supplement, 2, 1, False, True)

            Return Supplement
        End If

    End Function

    ''' <summary>
    ''' Subtracts the parsed angle from 2 pi and prints DDD MM SS.s: "90-00-00" gives "270 00 00.0",
    ''' while 0, including text DMSToRad rejects, gives 2 pi, printed as "000 00 00.0".
    ''' </summary>
    Public Function Explement(ByVal strZenith As String) As String
        '-----------------------------------------------------------------------------
        Dim zenith As Double

        Explement = ""

        If strZenith = "" Then
            Return ""
        Else
            zenith = DMSToRad(strZenith)
            zenith = 2 * Math.PI - zenith

            RadToDMS(zenith, Explement, 2, 1, False, True)

            Return Explement
        End If
    End Function

    ''' <summary>
    ''' Builds a new date at midnight on the month's last day, so any time of day in the input is
    ''' dropped; February of a leap year gives the 29th.
    ''' </summary>
    Public Function GetLastDayOfMonth(ByVal dtDate As DateTime) As DateTime
        Dim intDaysInMonth As Integer

        intDaysInMonth = DateTime.DaysInMonth(dtDate.Year, dtDate.Month)

        GetLastDayOfMonth = New DateTime(dtDate.Year, dtDate.Month, intDaysInMonth)

    End Function

    ''' <summary>
    ''' The pattern requires the part before @ and each domain label to start and end with a letter
    ''' or digit, allows -, . and word characters inside the first part, and ends with a label of 2
    ''' to 9 letters; Regex.IsMatch throws on Nothing.
    ''' </summary>
    Public Function IsValidEmailFormat(ByVal strEmail As String) As Boolean
        Return System.Text.RegularExpressions.Regex.IsMatch(strEmail, "^([0-9a-zA-Z]([-\.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,9})$")
    End Function

    Public Sub DirIntersect(ByVal N1 As Double, ByVal E1 As Double, ByVal AzRad1 As Double,
                ByVal N2 As Double, ByVal E2 As Double, ByVal AzRad2 As Double,
                ByRef N3 As Double, ByRef E3 As Double, ByRef ErrMsg As String)
        '-----------------------------------------------------------------------------
        '---This routine returns the intersection of 2 off-line directions
        ' N1, E1 and AzRad1 = Northing, Easting and Azimuth (radians) of Pt 1
        ' N2, E2 and AzRad2 = Northing, Easting and Azimuth (radians) of Pt 2
        ' N3 and E3 will contain the North and East of the 3rd intersecting point

        Dim DeltaN As Double
        Dim DeltaE As Double
        Dim Dist1 As Double

        ErrMsg = ""

        ' Directions whose difference has a sine within 1e-8 of zero, same or opposite, count as
        ' parallel.
        If Math.Abs(Math.Sin(AzRad1 - AzRad2)) < 0.00000001 Then
            ErrMsg = "No intersection"
            Exit Sub
        End If

        ' Tested after the parallel check, so identical points with parallel azimuths report "No
        ' intersection".
        If N1 = N2 And E1 = E2 Then
            ErrMsg = "Pt 1 and Pt 2 are the same"
            Exit Sub
        End If

        DeltaN = N2 - N1
        DeltaE = E2 - E1
        Dist1 = (DeltaE * Math.Cos(AzRad2) - DeltaN * Math.Sin(AzRad2)) / Math.Sin(AzRad1 - AzRad2)

        ' DeltaN and DeltaE are reused as ForwardXY's outputs, replacing the differences from
        ' point 1 to point 2.
        ForwardXY(AzRad1, Dist1, DeltaN, DeltaE)

        N3 = N1 + DeltaN
        E3 = E1 + DeltaE

    End Sub


End Module
