Imports Microsoft.VisualBasic.FileIO.FileSystem


Partial Module modWriteDesc
    ''' <summary>
    ''' Finds one latitude and one longitude in inString by matching fixed templates against the
    ''' pattern line. Only N and W are ever added as hemisphere letters; no branch produces S or E.
    ''' All five arguments are outputs except inString.
    ''' </summary>
    Public Sub GetLatLonFromText(ByRef inString As String,
              ByRef strLat As String,
              ByRef strLon As String,
              ByRef blnCoord As Boolean,
              ByRef ErrMsg As String)
        ' inLat and inLon hold decimal degrees, built either by Val on a decimal cut or as degrees
        ' plus minutes / 60. They only feed DegToDMS and the W0 padding test.
        Dim inLat, inLon As Double
        ' inKnt is Short, so a match past position 32767 overflows into errorproc instead of
        ' returning coordinates.
        Dim inKnt As Short
        ' inLine is only ever searched. Every substring handed back to the caller is cut from
        ' inString, never from inLine.
        Dim inLine As String = ""

        ' inLon is read by the W0 padding test only inside branches that assign it just before, so
        ' this starting zero never decides the padding.
        inLon = 0.0
        ' inLat is read only as the first DegToDMS argument. The caller never receives it, only
        ' the text left in strLat.
        inLat = 0.0
        ' Any runtime error from here on jumps to errorproc. The outputs are cleared next, so a
        ' line that matches no template returns empty strLat and strLon with ErrMsg "".
        On Error GoTo errorproc
        blnCoord = False
        strLat = ""
        ' strLon is cleared here because the longitude chain assigns it only inside a matching
        ' branch.
        strLon = ""
        ' ErrMsg is set to a non-empty value only in errorproc, so a caller can treat ErrMsg = ""
        ' as no runtime error, even when no coordinate was found.
        ErrMsg = ""

        ' Templates are searched for in inLine, but the text is cut from inString at the same
        ' index. This only works while Pattern keeps every character at its original position.
        inLine = Pattern(inString)

        '   N41\40\59.15   W87\31\22.08
        '   Latitude 
        If InStr(1, inLine, "NDD-DD-DD.DD") > 0 Then
            ' The ElseIf chain takes the first template found, so a longer template must come
            ' before any shorter one it contains. If "NDD-DD-DD.D" came first it would also match
            ' "N41-40-59.15" and drop the last digit. Here "N41-40-59.15" is cut as 12 characters
            ' and becomes "N414059.15" after the cleanup below.
            inKnt = InStr(1, inLine, "NDD-DD-DD.DD")
            strLat = Mid(inString, inKnt, 12)
        ElseIf InStr(1, inLine, "NDD-DD-DD.D") > 0 Then
            ' Each branch calls InStr twice with the same start and template: once in the ElseIf
            ' test and once here. Both calls return the same first position, so inKnt points at
            ' the text that made the test true.
            inKnt = InStr(1, inLine, "NDD-DD-DD.D")
            ' Shorter form of the one above, for example "N41-40-59.1" taken as 11 characters.
            strLat = Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, "N DD-DD-DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "N DD-DD-DD.DD")
            ' The 13 characters include the space after N, which the cleanup drops, so "N
            ' 41-40-59.15" also becomes "N414059.15".
            strLat = Mid(inString, inKnt, 13)
        ElseIf InStr(1, inLine, "N DD-DD-DD.D") > 0 Then
            inKnt = InStr(1, inLine, "N DD-DD-DD.D")
            ' Listed after the two-decimal form above, which contains this template. "N
            ' 41-40-59.1" is cut as 12 characters.
            strLat = Mid(inString, inKnt, 12)
        ElseIf InStr(1, inLine, "L DD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "L DD DD DD.D")
            ' Skips the "L " prefix and takes 10 characters: "L 41 40 59.1" gives "N41 40 59.1",
            ' then "N414059.1".
            strLat = "N" & Mid(inString, inKnt + 2, 10)
        ElseIf InStr(1, inLine, "NDD DD DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "NDD DD DD.DD")
            ' Space-separated form of the first template: "N41 40 59.15" is cut as 12 characters
            ' and packs to "N414059.15".
            strLat = Mid(inString, inKnt, 12)
        ElseIf InStr(1, inLine, "NDD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "NDD DD DD.D")
            ' Reached only when the two-decimal form just above did not match, since that template
            ' contains this one.
            strLat = Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, "N DD DD DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "N DD DD DD.DD")
            ' The 13-character cut includes the space after N, which is removed later.
            strLat = Mid(inString, inKnt, 13)

        ElseIf InStr(1, inLine, "N     DD-DD-DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "N     DD-DD-DD.DD")
            ' The five spaces between N and the degrees are part of the 17-character cut. The
            ' cleanup removes them, leaving N and packed digits.
            strLat = Mid(inString, inKnt, 17)

        ElseIf InStr(1, inLine, "NDD DD  DD.D") > 0 Then
            inKnt = InStr(1, inLine, "NDD DD  DD.D")
            ' Two spaces come before the seconds: "N41 40  59.1" gives 12 characters and then
            ' "N414059.1".
            strLat = Mid(inString, inKnt, 12)

        ElseIf InStr(1, inLine, "N DD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "N DD DD DD.D")
            strLat = Mid(inString, inKnt, 12)
        ElseIf InStr(1, inLine, "DD DD DD.DD N") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.DD N")
            ' The hemisphere follows the number here, so N is moved to the front and the 11
            ' characters stop before " N".
            strLat = "N" & Mid(inString, inKnt, 11)
        ElseIf InStr(1, inLine, "N  DD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "N  DD DD DD.D")
            ' Two spaces follow N, so a one-decimal second needs a 13-character cut.
            strLat = Mid(inString, inKnt, 13)
        ElseIf InStr(1, inLine, "N DD DD' DD.D") > 0 Then
            inKnt = InStr(1, inLine, "N DD DD' DD.D")
            ' The apostrophe after the minutes is copied and then removed by the cleanup, so "N 41
            ' 40' 59.1" becomes "N414059.1".
            strLat = Mid(inString, inKnt, 13)
        ElseIf InStr(1, inLine, "N DD DD' DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "N DD DD' DD.DD")
            strLat = Mid(inString, inKnt, 14)

        ElseIf InStr(1, inLine, "N DD DD  DD.D") > 0 Then
            inKnt = InStr(1, inLine, "N DD DD  DD.D")
            ' The two spaces before the seconds are inside the 13-character cut.
            strLat = Mid(inString, inKnt, 13)

        ElseIf InStr(1, inLine, "N DD D       DD M       DD.DD S") > 0 Then
            inKnt = InStr(1, inLine, "N DD D       DD M       DD.DD S")
            ' Pieces are pulled from fixed offsets that skip the unit words. "N 41 D       40 M
            ' 59.15 S" gives "N" & "41" & "40" & "59.15" = "N414059.15".
            strLat = "N" & Mid(inString, inKnt + 2, 2) & Mid(inString, inKnt + 13, 2) & Mid(inString, inKnt + 24, 5)

        ElseIf InStr(1, inLine, "N DD DDM   DD.DDS") > 0 Then
            inKnt = InStr(1, inLine, "N DD DDM   DD.DDS")
            ' Degrees come from +2, minutes from +5 (before the M), and seconds from +11 after
            ' three spaces, stopping before S. "N 41 40M   59.15S" gives "N414059.15".
            strLat = "N" & Mid(inString, inKnt + 2, 2) & Mid(inString, inKnt + 5, 2) & Mid(inString, inKnt + 11, 5)
        ElseIf InStr(1, inLine, "N DD D   DD M    DD.DD S") > 0 Then
            inKnt = InStr(1, inLine, "N DD D   DD M    DD.DD S")
            ' This is the same piecewise cut, with three spaces after D and four after M, so the
            ' seconds begin at +17. "N 41 D   40 M    59.15 S" gives "N414059.15".
            strLat = "N" & Mid(inString, inKnt + 2, 2) & Mid(inString, inKnt + 9, 2) & Mid(inString, inKnt + 17, 5)

        ElseIf InStr(1, inLine, "N DD D   DD M   DD.DD S") > 0 Then
            inKnt = InStr(1, inLine, "N DD D   DD M   DD.DD S")
            ' With three spaces after M, the seconds start at +16, one earlier than in the branch
            ' above.
            strLat = "N" & Mid(inString, inKnt + 2, 2) & Mid(inString, inKnt + 9, 2) & Mid(inString, inKnt + 16, 5)

        ElseIf InStr(1, inLine, "NDD.DDDDD") > 0 Then
            inKnt = InStr(1, inLine, "NDD.DDDDD")
            strLat = Mid(inString, inKnt + 1, 8)
            ' Val always reads a period as the decimal point, whatever the culture. inLat is only
            ' set in the decimal branches and stays 0 otherwise. "N41.68310" reads as 41.6831.
            ' strLat is passed to DegToDMS and only gets its N prefix afterwards.
            inLat = Val(strLat)
            ' The N prefix and then the cleanup below are applied to whatever strLat holds after
            ' DegToDMS returns. Every latitude call passes False as the last argument.
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat
        ElseIf InStr(1, inLine, "N DD.DDDDD") > 0 Then
            inKnt = InStr(1, inLine, "N DD.DDDDD")
            ' The offset of 2 skips "N " before the eight decimal characters.
            strLat = Mid(inString, inKnt + 2, 8)
            ' Val("41.68310") is 41.6831. Val stops at the first character it cannot read as part
            ' of a number.
            inLat = Val(strLat)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat
        ElseIf InStr(1, inLine, " DD.DDDDD ") > 0 Then
            inKnt = InStr(1, inLine, " DD.DDDDD ")
            ' A space is needed on both sides, so an unlabelled decimal such as " 41.68310 " is
            ' read as latitude. The cut skips the leading space.
            strLat = Mid(inString, inKnt + 1, 8)
            inLat = Val(strLat)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat
        ElseIf InStr(1, inLine, " NDD DD.DDD'") > 0 Then
            inKnt = InStr(1, inLine, " NDD DD.DDD'")
            ' N and the two degree digits come from +1, the minutes from +5, and the fractional
            ' minutes ".DDD" from +7.
            strLat = Mid(inString, inKnt + 1, 3) & Mid(inString, inKnt + 5, 2)
            ' Fractional minutes become seconds with one decimal. For " N41 40.985'" the fraction
            ' ".985" times 60 is 59.1, giving "N414059.1".
            strLat = strLat & (Val(Mid(inString, inKnt + 7, 4)) * 60).ToString("00.0", System.Globalization.CultureInfo.InvariantCulture)

        ElseIf InStr(1, inLine, " NDD D   DD.DDD'") > 0 Then
            inKnt = InStr(1, inLine, " NDD D   DD.DDD'")
            ' The offsets skip the unit D and three spaces: "N41" comes from +1, the minutes from
            ' +9, and the fraction from +11. With three fractional digits the largest product is
            ' 0.999 × 60 = 59.94, shown as "59.9", so seconds never reach 60.
            strLat = Mid(inString, inKnt + 1, 3) & Mid(inString, inKnt + 9, 2)
            ' The "00.0" format keeps two seconds digits: a fraction of ".005" gives 0.3, written
            ' "00.3". InvariantCulture keeps the period as the decimal separator.
            strLat = strLat & (Val(Mid(inString, inKnt + 11, 4)) * 60).ToString("00.0", System.Globalization.CultureInfo.InvariantCulture)

        ElseIf InStr(1, inLine, "NDD-DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "NDD-DD.DDD")
            strLat = Mid(inString, inKnt + 1, 9)
            ' Degrees are the first two characters and minutes start at position 4, after the
            ' separator. "41-40.985" gives 41 + 40.985 / 60 = 41.683083.
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 4, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "N  DD DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "N  DD DD.DDD")
            strLat = Mid(inString, inKnt + 3, 9)
            ' The cut starts at +3, past N and two spaces, so Left(2) and Mid(4, 6) read "41" and
            ' "40.985" from "41 40.985".
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 4, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "N DD DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "N DD DD.DDD")
            strLat = Mid(inString, inKnt + 2, 9)
            ' This uses the same arithmetic as above, with one space after N, so the cut starts at
            ' +2.
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 4, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "N DD D.DDD") > 0 Then
            inKnt = InStr(1, inLine, "N DD D.DDD")
            strLat = Mid(inString, inKnt + 2, 8)
            ' There is only one minute digit here. "N 41 4.985" gives "41 4.985", Mid(4, 5) reads
            ' "4.985", and inLat is 41 + 4.985 / 60 = 41.083083.
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 4, 5)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "N DD  DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "N DD  DD.DDD")
            strLat = Mid(inString, inKnt + 2, 10)
            ' Two spaces separate degrees and minutes here, so the minutes start at position 5.
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 5, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "N DDD   DD.DDD'") > 0 Then
            inKnt = InStr(1, inLine, "N DDD   DD.DDD")
            strLat = Mid(inString, inKnt + 2, 12)
            ' Only the first two of the three degree characters are read. The minutes start at
            ' position 7, after three spaces.
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 7, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "NDD DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "NDD DD.DDD")
            strLat = Mid(inString, inKnt + 1, 9)
            ' No space follows N, so the cut starts at +1 and yields "41 40.985".
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 4, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "NDD  DD.DDD'") > 0 Then
            inKnt = InStr(1, inLine, "NDD  DD.DDD'")
            strLat = Mid(inString, inKnt + 1, 10)
            ' Two spaces between degrees and minutes move the minutes to position 5 of "41
            ' 40.985".
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 5, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "NDD D   DD.DDD'") > 0 Then
            inKnt = InStr(1, inLine, "NDD D   DD.DDD'")
            strLat = Mid(inString, inKnt + 1, 13)
            ' In the 13-character cut "41 D   40.985", the minutes begin at position 8, after the
            ' unit D and three spaces.
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 8, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "NDDD   DD.DDD ") > 0 Then
            inKnt = InStr(1, inLine, "NDDD   DD.DDD ")
            ' Rebuilds the text as "DD DD.DDD" so the same Left(2) and Mid(4, 6) arithmetic
            ' applies. The third character after N is not used.
            strLat = Mid(inString, inKnt + 1, 2) & " " & Mid(inString, inKnt + 7, 6)
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 4, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "NDDD  DD.DDD'") > 0 Then
            inKnt = InStr(1, inLine, "NDDD  DD.DDD'")
            strLat = Mid(inString, inKnt + 1, 2) & " " & Mid(inString, inKnt + 6, 6)
            ' With two spaces after the three degree characters, the minutes begin at +6.
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 4, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, " DD DD.DDDN") > 0 Then
            inKnt = InStr(1, inLine, " DD DD.DDDN")
            strLat = Mid(inString, inKnt + 1, 9)
            ' The trailing N marks latitude. The cut "41 40.985" skips the leading space and stops
            ' before the N.
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 4, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, " DD  DD.DDD'N") > 0 Then
            inKnt = InStr(1, inLine, " DD  DD.DDD'N")
            strLat = Mid(inString, inKnt + 1, 10)
            ' The cut "41  40.985" stops before the apostrophe and the N, and the minutes start at
            ' position 5.
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 5, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "DD D       DD.DDD N") > 0 Then
            inKnt = InStr(1, inLine, "DD D       DD.DDD N")
            strLat = Mid(inString, inKnt, 17)
            ' In this 17-character cut, the minutes start at position 12.
            inLat = Val(Left(strLat, 2)) + (Val(Mid(strLat, 12, 6)) / 60.0)
            DegToDMS(inLat, strLat, 6, 1, False, False)
            ' As in the other computed branches, N is added only after DegToDMS.
            strLat = "N" & strLat

        ElseIf InStr(1, inLine, "DD DD DD.DDD  N") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.DDD  N")
            ' The 11 characters end before the two spaces and the trailing N.
            strLat = "N" & Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, " DD-DD-DD.DN") > 0 Then
            inKnt = InStr(1, inLine, " DD-DD-DD.DN")
            ' The cut starts after the leading space and ends before the trailing N, giving
            ' "N41-40-59.1" before cleanup.
            strLat = "N" & Mid(inString, inKnt + 1, 10)

        ElseIf InStr(1, inLine, "DD-DD-DD.D N") > 0 Then
            inKnt = InStr(1, inLine, "DD-DD-DD.D N")
            strLat = "N" & Mid(inString, inKnt, 10)

        ElseIf InStr(1, inLine, "DD DD DD.DDDDDN") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.DDDDDN")
            ' Only the first two of five decimals are kept: "41 40 59.15123N" yields "N414059.15".
            strLat = "N" & Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, "DD DD DD.DDN") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.DDN")
            ' This takes the full 11-character number with two decimals, ending just before the N.
            strLat = "N" & Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, "DD DD DD.DN") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.DN")
            strLat = "N" & Mid(inString, inKnt, 10)

        ElseIf InStr(1, inLine, "DD DD DD.D N") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.D N")
            strLat = "N" & Mid(inString, inKnt, 10)

        ElseIf InStr(1, inLine, "DD DD'DD.D N") > 0 Then
            inKnt = InStr(1, inLine, "DD DD'DD.D N")
            ' The apostrophe after the minutes is inside the 10 characters and is removed by the
            ' cleanup.
            strLat = "N" & Mid(inString, inKnt, 10)

        ElseIf InStr(1, inLine, "DD DD DD.D  N ") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.D  N ")
            strLat = "N" & Mid(inString, inKnt, 10)

        ElseIf InStr(1, inLine, "NDDDDDD.D") > 0 Then
            inKnt = InStr(1, inLine, "NDDDDDD.D")
            ' The value is already packed with its N, so no prefix is needed and the cleanup
            ' leaves "N414059.1" unchanged.
            strLat = Mid(inString, inKnt, 9)

        ElseIf InStr(1, inLine, " DDDDDD.D N") > 0 Then
            inKnt = InStr(1, inLine, " DDDDDD.D N")
            ' The leading space is skipped, and the N after the number becomes a prefix.
            strLat = "N" & Mid(inString, inKnt + 1, 8)

        ElseIf InStr(1, inLine, "DDDDDD.DN") > 0 Then
            inKnt = InStr(1, inLine, "DDDDDD.DN")
            strLat = "N" & Mid(inString, inKnt, 8)
        ElseIf InStr(1, inLine, "L  .  DD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "L  .  DD DD DD.D")
            ' Skips the six-character "L  .  " prefix.
            strLat = "N" & Mid(inString, inKnt + 6, 10)

        ElseIf InStr(1, inLine, "L  . DD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "L  . DD DD DD.D")
            ' Only one space follows the period here, so the prefix to skip is five characters.
            strLat = "N" & Mid(inString, inKnt + 5, 10)

        ElseIf InStr(1, inLine, "L   DD DD DD.DDDDD") > 0 Then
            inKnt = InStr(1, inLine, "L   DD DD DD.DDDDD")
            ' The prefix is four characters, and all five decimal digits of the seconds are kept.
            strLat = "N" & Mid(inString, inKnt + 4, 14)

        ElseIf InStr(1, inLine, "L  /DD DD DD.DDDDD") > 0 Then
            inKnt = InStr(1, inLine, "L  /DD DD DD.DDDDD")
            ' The slash is inside the skipped prefix, so it never reaches strLat.
            strLat = "N" & Mid(inString, inKnt + 4, 14)

        ElseIf InStr(1, inLine, "L     D  DDD DDM DD.DS") > 0 Then
            inKnt = InStr(1, inLine, "L     D  DDD DDM DD.DS")
            ' The M and S unit letters copied here are removed by the cleanup below.
            strLat = "N" & Mid(inString, inKnt + 9, 13)

        ElseIf InStr(1, inLine, " DD DD DD.DDDDD ") > 0 Then
            inKnt = InStr(1, inLine, " DD DD DD.DDDDD ")
            ' All five decimals are kept here, unlike the trailing-N forms that cut 11 characters.
            strLat = "N" & Mid(inString, inKnt + 1, 14)

        ElseIf InStr(1, inLine, " DD DD DD.DD ") > 0 Then
            inKnt = InStr(1, inLine, " DD DD DD.DD ")
            strLat = "N" & Mid(inString, inKnt + 1, 11)

        ElseIf InStr(1, inLine, " DD DD DD.D ") > 0 Then
            inKnt = InStr(1, inLine, " DD DD DD.D ")
            strLat = "N" & Mid(inString, inKnt + 1, 10)

        ElseIf InStr(1, inLine, " DD-DD-DD.DD") > 0 Then
            inKnt = InStr(1, inLine, " DD-DD-DD.DD")
            ' In this unlabelled dashed form, the cut skips the leading space and takes
            ' "41-40-59.15".
            strLat = "N" & Mid(inString, inKnt + 1, 11)

        ElseIf InStr(1, inLine, " DD-DD-DD.D") > 0 Then
            inKnt = InStr(1, inLine, " DD-DD-DD.D")
            strLat = "N" & Mid(inString, inKnt + 1, 10)
        ElseIf InStr(1, inLine, "DDD DDM DD.DS N") > 0 Then
            inKnt = InStr(1, inLine, "DDD DDM DD.DS N")
            ' Three degree characters are kept: "041 40M 59.1S N" gives "N041 40M 59.1S", then
            ' "N0414059.1" after the cleanup.
            strLat = "N" & Mid(inString, inKnt, 13)

        ElseIf InStr(1, inLine, "DDDDDMDD.DS N") > 0 Then
            inKnt = InStr(1, inLine, "DDDDDMDD.DS N")
            ' Five packed digits come before M. The 10 characters stop before S, so "04140M59.1S
            ' N" becomes "N0414059.1".
            strLat = "N" & Mid(inString, inKnt, 10)

        ElseIf InStr(1, inLine, " DDDDDD.D ") > 0 Then
            inKnt = InStr(1, inLine, " DDDDDD.D ")
            ' This is the last latitude template: an unlabelled packed value between spaces.
            strLat = "N" & Mid(inString, inKnt + 1, 8)
        End If

        ' Strips separators and unit letters so every format ends as packed digits. The leading N
        ' survives because it is not among the removed characters. An empty strLat stays empty.
        strLat = Replace(strLat, "/", "")
        ' Each Replace removes one distinct character and cannot create another, so the order of
        ' these calls does not change the result.
        strLat = Replace(strLat, " ", "")
        strLat = Replace(strLat, "'", "")
        strLat = Replace(strLat, """", "")
        strLat = Replace(strLat, "-", "")
        strLat = Replace(strLat, "D", "")
        strLat = Replace(strLat, "M", "")
        ' Replace compares case-sensitively by default, so only uppercase D, M and S are removed.
        strLat = Replace(strLat, "S", "")
        strLat = Replace(strLat, ",", "")

        '---------------------------------------------------------------------------------
        '       Longitudes
        '---------------------------------------------------------------------------------
        'LON  DDD-DD-DD.DD
        If InStr(1, inLine, "WDDD-DD-DD.DD") > 0 Then
            ' Same first-match rule as the latitude chain: each longer template sits above the
            ' shorter one it contains. "W087-31-22.08" becomes "W0873122.08".
            inKnt = InStr(1, inLine, "WDDD-DD-DD.DD")
            strLon = Mid(inString, inKnt, 13)

        ElseIf InStr(1, inLine, "WDDD-DD-DD.D") > 0 Then
            inKnt = InStr(1, inLine, "WDDD-DD-DD.D")
            ' Reached only when the two-decimal form above is absent.
            strLon = Mid(inString, inKnt, 12)
        ElseIf InStr(1, inLine, "W DDD-DD-DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "W DDD-DD-DD.DD")
            ' The space after W is copied and removed later, so "W 087-31-22.08" becomes
            ' "W0873122.08".
            strLon = Mid(inString, inKnt, 14)

        ElseIf InStr(1, inLine, "W DDD-DD-DD.D") > 0 Then
            inKnt = InStr(1, inLine, "W DDD-DD-DD.D")
            strLon = Mid(inString, inKnt, 13)

        ElseIf InStr(1, inLine, "W DD-DD-DD.DD") > 0 Then
            ' Two-digit longitude degrees get a leading 0 so longitude always carries three degree
            ' digits. "W 87-31-22.08" gives "W0873122.08".
            inKnt = InStr(1, inLine, "W DD-DD-DD.DD")
            strLon = "W0" & Mid(inString, inKnt + 2, 11)

        ElseIf InStr(1, inLine, "W LON  DDD-DD-DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "W LON  DDD-DD-DD.DD")
            ' The seven-character "W LON  " prefix is skipped, and the three-digit degrees are
            ' kept.
            strLon = "W" & Mid(inString, inKnt + 7, 12)

        ElseIf InStr(1, inLine, "WDD-DD-DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "WDD-DD-DD.DD")
            ' W must be directly followed by two digits and a dash, so this template cannot match
            ' inside a three-digit "WDDD-..." text.
            strLon = "W0" & Mid(inString, inKnt + 1, 11)

        ElseIf InStr(1, inLine, "W    DD-DD-DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "W    DD-DD-DD.DD")
            ' The +5 offset skips the four spaces after W, and the degrees get the 0 pad.
            strLon = "W0" & Mid(inString, inKnt + 5, 11)

        ElseIf InStr(1, inLine, "LO DDD DD DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "LO DDD DD DD.DD")
            ' The three-character "LO " prefix is skipped and W is added, so this label is read as
            ' west longitude.
            strLon = "W" & Mid(inString, inKnt + 3, 12)
        ElseIf InStr(1, inLine, "LO DDD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "LO DDD DD DD.D")
            strLon = "W" & Mid(inString, inKnt + 3, 11)

        ElseIf InStr(1, inLine, "WDDD DD DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "WDDD DD DD.DD")
            ' No space follows W, and the whole 13-character cut is kept with its W.
            strLon = Mid(inString, inKnt, 13)

        ElseIf InStr(1, inLine, "WDDD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "WDDD DD DD.D")
            ' Reached only when the two-decimal form just above is absent, since that template
            ' contains this one.
            strLon = Mid(inString, inKnt, 12)

        ElseIf InStr(1, inLine, "WDD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "WDD DD DD.D")
            ' These are two-digit degrees with no space after W: "W87 31 22.1" gives "W087 31
            ' 22.1", then "W0873122.1".
            strLon = "W0" & Mid(inString, inKnt + 1, 10)

        ElseIf InStr(1, inLine, "W DD DD DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "W DD DD DD.DD")
            strLon = "W0" & Mid(inString, inKnt + 2, 11)

        ElseIf InStr(1, inLine, "W DD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "W DD DD DD.D")
            ' The 10-character cut is "87 31 22.1". With W0 it packs to "W0873122.1".
            strLon = "W0" & Mid(inString, inKnt + 2, 10)

        ElseIf InStr(1, inLine, "W DDD DD  DD.D") > 0 Then
            inKnt = InStr(1, inLine, "W DDD DD  DD.D")
            ' The two spaces before the seconds fall inside the 14-character cut.
            strLon = Mid(inString, inKnt, 14)

        ElseIf InStr(1, inLine, "W DDD DD DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "W DDD DD DD.DD")
            ' The two-decimal form is listed before the one-decimal form it contains.
            strLon = Mid(inString, inKnt, 14)

        ElseIf InStr(1, inLine, "W DDD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "W DDD DD DD.D")
            strLon = Mid(inString, inKnt, 13)
        ElseIf InStr(1, inLine, "W DDD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, "W DDD DD DD.D")
            strLon = Mid(inString, inKnt, 13)

        ElseIf InStr(1, inLine, "W DDD DD' DD.DD") > 0 Then
            inKnt = InStr(1, inLine, "W DDD DD' DD.DD")
            ' The apostrophe after the minutes is removed by the cleanup.
            strLon = Mid(inString, inKnt, 15)

        ElseIf InStr(1, inLine, "W DDD DD' DD.D") > 0 Then
            inKnt = InStr(1, inLine, "W DDD DD' DD.D")
            ' This is checked after the two-decimal form, which contains it.
            strLon = Mid(inString, inKnt, 14)

        ElseIf InStr(1, inLine, "W DD D       DD M       DD.DD S") > 0 Then
            inKnt = InStr(1, inLine, "W DD D       DD M       DD.DD S")
            ' These are the same offsets as the latitude form with unit words, plus a 0 pad. "W 87
            ' D       31 M       22.08 S" gives "W0873122.08".
            strLon = "W0" & Mid(inString, inKnt + 2, 2) & Mid(inString, inKnt + 13, 2) & Mid(inString, inKnt + 24, 5)


        ElseIf InStr(1, inLine, "W DDD DDM   DD.DDS") > 0 Then
            inKnt = InStr(1, inLine, "W DDD DDM   DD.DDS")
            ' Three degree digits come from +2, minutes from +6 before M, and seconds from +12
            ' after three spaces. "W 087 31M   22.08S" gives "W0873122.08".
            strLon = "W" & Mid(inString, inKnt + 2, 3) & Mid(inString, inKnt + 6, 2) & Mid(inString, inKnt + 12, 5)

        ElseIf InStr(1, inLine, "W DD D   DD M    DD.DD S") > 0 Then
            inKnt = InStr(1, inLine, "W DD D   DD M    DD.DD S")
            ' Four spaces after M put the seconds at +17, and "W" & "0" pads the two-digit
            ' degrees.
            strLon = "W" & "0" & Mid(inString, inKnt + 2, 2) & Mid(inString, inKnt + 9, 2) & Mid(inString, inKnt + 17, 5)

        ElseIf InStr(1, inLine, "W DD D   DD M   DD.DD S") > 0 Then
            inKnt = InStr(1, inLine, "W DD D   DD M   DD.DD S")
            strLon = "W" & "0" & Mid(inString, inKnt + 2, 2) & Mid(inString, inKnt + 9, 2) & Mid(inString, inKnt + 16, 5)

        ElseIf InStr(1, inLine, "WDD.DDDDD") > 0 Then
            inKnt = InStr(1, inLine, "WDD.DDDDD")
            ' The cut takes the eight characters after W. Because the template begins with W, it
            ' cannot match "W087.52280", where three digits follow W before the period.
            strLon = Mid(inString, inKnt + 1, 8)
            inLon = Val(strLon)
            ' These calls pass True as the last argument, unlike the latitude calls. The padding
            ' test below reads the first character of whatever strLon holds afterwards.
            DegToDMS(inLon, strLon, 6, 1, False, True)
            ' Pads to three degree digits when the value is under 100, unless the text from
            ' DegToDMS already starts with 0.
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon

            End If

        ElseIf InStr(1, inLine, "W DD.DDDDD") > 0 Then
            inKnt = InStr(1, inLine, "W DD.DDDDD")
            ' The +2 offset skips "W " before the decimal value.
            strLon = Mid(inString, inKnt + 2, 8)
            inLon = Val(strLon)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, "WDDD.DDDDD") > 0 Then
            inKnt = InStr(1, inLine, "WDDD.DDDDD")
            ' Nine characters hold three-digit degrees. For "W087.52280", inLon is 87.5228, so W0
            ' is added unless the DegToDMS text already begins with 0. A value of 100 or more
            ' takes the plain W branch.
            strLon = Mid(inString, inKnt + 1, 9)
            inLon = Val(strLon)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, "W DDD.DDDDD") > 0 Then
            inKnt = InStr(1, inLine, "W DDD.DDDDD")
            strLon = Mid(inString, inKnt + 2, 9)
            inLon = Val(strLon)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, " DDD.DDDDD ") > 0 Then
            inKnt = InStr(1, inLine, " DDD.DDDDD ")
            ' An unlabelled three-digit decimal between spaces is read as west. The cut skips the
            ' leading space.
            strLon = Mid(inString, inKnt + 1, 9)
            inLon = Val(strLon)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, " -DDD.DDDDD ") > 0 Then
            ' The minus sign is skipped by the offset of 2, and the value is treated as west.
            inKnt = InStr(1, inLine, " -DDD.DDDDD ")
            strLon = Mid(inString, inKnt + 2, 9)
            inLon = Val(strLon)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, " -DDD.DDDDD.") > 0 Then
            inKnt = InStr(1, inLine, " -DDD.DDDDD.")
            ' This matches the branch above but ends in a period instead of a space. The cut still
            ' takes nine characters after the minus.
            strLon = Mid(inString, inKnt + 2, 9)
            inLon = Val(strLon)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, " -DD.DDDDD ") > 0 Then
            inKnt = InStr(1, inLine, " -DD.DDDDD ")
            ' Two-digit degrees follow the minus, so inLon from Val stays below 100 and only the
            ' first character of the DegToDMS text decides the pad.
            strLon = Mid(inString, inKnt + 2, 8)
            inLon = Val(strLon)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, " -DD.DDDDD.") > 0 Then
            inKnt = InStr(1, inLine, " -DD.DDDDD.")
            strLon = Mid(inString, inKnt + 2, 8)
            inLon = Val(strLon)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, "W DDD   DD.DDD'") > 0 Then
            inKnt = InStr(1, inLine, "W DDD   DD.DDD'")
            strLon = Mid(inString, inKnt + 2, 12)
            ' Longitude degrees take three characters, and the minutes start at position 7 after
            ' three spaces.
            inLon = Val(Left(strLon, 3)) + (Val(Mid(strLon, 7, 6)) / 60.0)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, "WDDD D   DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "WDDD D   DD.DDD")
            ' In the 14-character cut "087 D   31.368", the minutes start at position 9, after the
            ' unit D and three spaces.
            strLon = Mid(inString, inKnt + 1, 14)
            inLon = Val(Left(strLon, 3)) + (Val(Mid(strLon, 9, 6)) / 60.0)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, "W DDD DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "W DDD DD.DDD")
            ' The 12-character cut runs two characters past the template, but only positions 1 to
            ' 3 and 5 to 10 are read. "087 31.368" gives 87 + 31.368 / 60 = 87.5228.
            strLon = Mid(inString, inKnt + 2, 12)
            inLon = Val(Left(strLon, 3)) + (Val(Mid(strLon, 5, 6)) / 60.0)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, "W DDDD   DD.DDD'") > 0 Then
            inKnt = InStr(1, inLine, "W DDDD   DD.DDD'")
            strLon = Mid(inString, inKnt + 2, 13)
            ' Left(3) reads the first three of the four degree characters. After three spaces, the
            ' minutes start at position 8.
            inLon = Val(Left(strLon, 3)) + (Val(Mid(strLon, 8, 6)) / 60.0)
            DegToDMS(inLon, strLon, 6, 1, False, True)
            If inLon < 100 And Left(strLon, 1) <> "0" Then
                strLon = "W0" & strLon
            Else
                strLon = "W" & strLon
            End If
        ElseIf InStr(1, inLine, "W DDD DD.DDD'") > 0 Then
            inKnt = InStr(1, inLine, "W DDD DD.DDD'")
            ' "W 087 31.368'" gives "W08731" plus 0.368 × 60 = 22.08, formatted as "22.1", so
            ' "W0873122.1".
            strLon = "W" & Mid(inString, inKnt + 2, 3) & Mid(inString, inKnt + 6, 2)
            strLon = strLon & (Val(Mid(inString, inKnt + 8, 4)) * 60).ToString("00.0", System.Globalization.CultureInfo.InvariantCulture)
        ElseIf InStr(1, inLine, "W DDD  DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "W DDD  DD.DDD")
            ' Two spaces before the minutes move them to +7 and the fraction to +9.
            strLon = "W" & Mid(inString, inKnt + 2, 3) & Mid(inString, inKnt + 7, 2)
            strLon = strLon & (Val(Mid(inString, inKnt + 9, 4)) * 60).ToString("00.0", System.Globalization.CultureInfo.InvariantCulture)

        ElseIf InStr(1, inLine, " WDDD-DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, " WDDD-DD.DDD")
            ' Mid(+1, 4) keeps the W with the three degrees. The dash is skipped, and the minutes
            ' come from +6.
            strLon = Mid(inString, inKnt + 1, 4) & Mid(inString, inKnt + 6, 2)
            strLon = strLon & (Val(Mid(inString, inKnt + 8, 4)) * 60).ToString("00.0", System.Globalization.CultureInfo.InvariantCulture)
        ElseIf InStr(1, inLine, " DDD  DD.DDD'W") > 0 Then
            inKnt = InStr(1, inLine, " DDD  DD.DDD'W")
            ' The trailing W becomes a prefix: " 087  31.368'W" gives "W08731" plus 22.1 seconds,
            ' so "W0873122.1".
            strLon = "W" & Mid(inString, inKnt + 1, 3) & Mid(inString, inKnt + 6, 2)
            strLon = strLon & (Val(Mid(inString, inKnt + 8, 4)) * 60).ToString("00.0", System.Globalization.CultureInfo.InvariantCulture)
        ElseIf InStr(1, inLine, " DDD DD.DDDW") > 0 Then
            inKnt = InStr(1, inLine, " DDD DD.DDDW")
            strLon = "W" & Mid(inString, inKnt + 1, 3) & Mid(inString, inKnt + 5, 2)
            strLon = strLon & (Val(Mid(inString, inKnt + 7, 4)) * 60).ToString("00.0", System.Globalization.CultureInfo.InvariantCulture)
        ElseIf InStr(1, inLine, "WDDD  DD.DDD'") > 0 Then
            inKnt = InStr(1, inLine, "WDDD  DD.DDD'")
            ' The cut starts on the W itself, so no prefix is added.
            strLon = Mid(inString, inKnt, 4) & Mid(inString, inKnt + 6, 2)
            strLon = strLon & (Val(Mid(inString, inKnt + 8, 4)) * 60).ToString("00.0", System.Globalization.CultureInfo.InvariantCulture)
        ElseIf InStr(1, inLine, "WDDD DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "WDDD DD.DDD")
            strLon = Mid(inString, inKnt, 4) & Mid(inString, inKnt + 5, 2)
            strLon = strLon & (Val(Mid(inString, inKnt + 7, 4)) * 60).ToString("00.0", System.Globalization.CultureInfo.InvariantCulture)
        ElseIf InStr(1, inLine, "W DD DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "W DD DD.DDD")
            ' Two-digit degrees are padded with W0, and then the minutes and computed seconds are
            ' appended.
            strLon = "W0" & Mid(inString, inKnt + 2, 2) & Mid(inString, inKnt + 5, 2)
            strLon = strLon & (Val(Mid(inString, inKnt + 7, 4)) * 60).ToString("00.0", System.Globalization.CultureInfo.InvariantCulture)
        ElseIf InStr(1, inLine, "W DD  DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "W DD  DD.DDD")
            strLon = "W0" & Mid(inString, inKnt + 2, 2) & Mid(inString, inKnt + 6, 2)
            strLon = strLon & (Val(Mid(inString, inKnt + 8, 4)) * 60).ToString("00.0", System.Globalization.CultureInfo.InvariantCulture)

        ElseIf InStr(1, inLine, "WDD DD.DDD") > 0 Then
            inKnt = InStr(1, inLine, "WDD DD.DDD")
            strLon = Mid(inString, inKnt + 1, 9)
            ' Two-digit degrees are converted first, and the W0 padding is added afterwards.
            inLon = Val(Left(strLon, 2)) + (Val(Mid(strLon, 4, 6)) / 60.0)
            DegToDMS(inLon, strLon, 6, 1, False, False)
            strLon = "W0" & strLon
        ElseIf InStr(1, inLine, "DDD D       DD.DDD W") > 0 Then
            inKnt = InStr(1, inLine, "DDD D       DD.DDD W")
            ' In the 18-character cut, the minutes start at position 13, after the unit D and
            ' seven spaces. This call passes False as the last argument and adds W with no padding
            ' test.
            strLon = Mid(inString, inKnt, 18)
            inLon = Val(Left(strLon, 3)) + (Val(Mid(strLon, 13, 6)) / 60.0)
            DegToDMS(inLon, strLon, 6, 1, False, False)
            strLon = "W" & strLon
        ElseIf InStr(1, inLine, "DDD-DD-DD.DDDW") > 0 Then
            inKnt = InStr(1, inLine, "DDD-DD-DD.DDDW")
            ' Only two of the three decimals are kept: "087-31-22.083W" becomes "W0873122.08".
            strLon = "W" & Mid(inString, inKnt, 12)

        ElseIf InStr(1, inLine, "DDD-DD-DD.DDW") > 0 Then
            inKnt = InStr(1, inLine, "DDD-DD-DD.DDW")
            strLon = "W" & Mid(inString, inKnt, 12)

        ElseIf InStr(1, inLine, "DDD-DD-DD.DW") > 0 Then
            inKnt = InStr(1, inLine, "DDD-DD-DD.DW")
            strLon = "W" & Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, "DDD DD DD.DDW") > 0 Then
            inKnt = InStr(1, inLine, "DDD DD DD.DDW")
            ' The W follows with no space, so the 12 characters stop right before it.
            strLon = "W" & Mid(inString, inKnt, 12)

        ElseIf InStr(1, inLine, "DDD DD DD.DW") > 0 Then
            inKnt = InStr(1, inLine, "DDD DD DD.DW")
            strLon = "W" & Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, "DDD DD DD.D W") > 0 Then
            inKnt = InStr(1, inLine, "DDD DD DD.D W")
            strLon = "W" & Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, "DDD DD'DD.D W") > 0 Then
            inKnt = InStr(1, inLine, "DDD DD'DD.D W")
            strLon = "W" & Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, "DDD DD DD.D  W") > 0 Then
            inKnt = InStr(1, inLine, "DDD DD DD.D  W")
            strLon = "W" & Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, " DD DD DD.DDD  W") > 0 Then
            ' The + 1 skips the leading space so the cut starts on the first degree digit.
            inKnt = InStr(1, inLine, " DD DD DD.DDD  W") + 1
            strLon = "W0" & Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, "DD DD DD.DD W") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.DD W")
            ' Two-digit degrees followed by " W" are padded with W0.
            strLon = "W0" & Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, "DD DD DD.D W") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.D W")
            strLon = "W0" & Mid(inString, inKnt, 10)

        ElseIf InStr(1, inLine, "DD-DD-DD.D W") > 0 Then
            inKnt = InStr(1, inLine, "DD-DD-DD.D W")
            strLon = "W0" & Mid(inString, inKnt, 10)

        ElseIf InStr(1, inLine, "DD DD DD.DD  W") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.DD  W")
            strLon = "W0" & Mid(inString, inKnt, 11)

        ElseIf InStr(1, inLine, "DD DD DD.D  W") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.D  W")
            strLon = "W0" & Mid(inString, inKnt, 10)

        ElseIf InStr(1, inLine, "DD DD DD.D   W") > 0 Then
            inKnt = InStr(1, inLine, "DD DD DD.D   W")
            ' Three spaces come before W, and the cut still stops at the last seconds digit.
            strLon = "W0" & Mid(inString, inKnt, 10)

        ElseIf InStr(1, inLine, "WDDDDDDD.D") > 0 Then
            inKnt = InStr(1, inLine, "WDDDDDDD.D")
            ' Already packed with three degree digits, so the W is part of the cut.
            strLon = Mid(inString, inKnt, 10)

        ElseIf InStr(1, inLine, "DDDDDDD.D W") > 0 Then
            inKnt = InStr(1, inLine, "DDDDDDD.D W")
            ' A packed value is followed by " W", and the W is moved to the front.
            strLon = "W" & Mid(inString, inKnt, 9)

        ElseIf InStr(1, inLine, "DDDDDDD.DW") > 0 Then
            inKnt = InStr(1, inLine, "DDDDDDD.DW")
            strLon = "W" & Mid(inString, inKnt, 9)

        ElseIf InStr(1, inLine, "LON .  DDD DD DD.D") <> 0 Then
            inKnt = InStr(1, inLine, "LON .  DDD DD DD.D")
            ' The seven-character "LON .  " prefix is skipped.
            strLon = "W" & Mid(inString, inKnt + 7, 11)

        ElseIf InStr(1, inLine, "LON . DDD DD DD.D") <> 0 Then
            inKnt = InStr(1, inLine, "LON . DDD DD DD.D")
            strLon = "W" & Mid(inString, inKnt + 6, 11)

        ElseIf InStr(1, inLine, "LON.  DDD DD DD.D") <> 0 Then
            inKnt = InStr(1, inLine, "LON.  DDD DD DD.D")
            ' These label variants differ only in the spaces around the period, which changes how
            ' long a prefix is skipped before the degrees.
            strLon = "W" & Mid(inString, inKnt + 6, 11)

        ElseIf InStr(1, inLine, "LON. DDD DD DD.D") <> 0 Then
            inKnt = InStr(1, inLine, "LON. DDD DD DD.D")
            strLon = "W" & Mid(inString, inKnt + 5, 11)

        ElseIf InStr(1, inLine, "LON/DDD DD DD.DDDDD") <> 0 Then
            inKnt = InStr(1, inLine, "LON/DDD DD DD.DDDDD")
            ' "LON/" is skipped, and the 15-character cut keeps all five decimals of the seconds.
            strLon = "W" & Mid(inString, inKnt + 4, 15)

        ElseIf InStr(1, inLine, "LON DDD DD DD.DD") <> 0 Then
            inKnt = InStr(1, inLine, "LON DDD DD DD.DD")
            strLon = "W" & Mid(inString, inKnt + 4, 12)

        ElseIf InStr(1, inLine, "LON  DDD DD DD.DD") <> 0 Then
            inKnt = InStr(1, inLine, "LON  DDD DD DD.DD")
            ' One more space follows LON than in the branch above, so the skip is five characters.
            strLon = "W" & Mid(inString, inKnt + 5, 12)
        ElseIf InStr(1, inLine, "LON    D  DDD DDM DD.DS") > 0 Then
            inKnt = InStr(1, inLine, "LON    D  DDD DDM DD.DS")
            ' Skips the ten-character "LON    D  " prefix; the 13 characters that follow include
            ' the M and S letters removed later.
            strLon = "W" & Mid(inString, inKnt + 10, 13)
        ElseIf InStr(1, inLine, "LON    D  DDDD DDM DD.DS") > 0 Then
            inKnt = InStr(1, inLine, "LON    D  DDDD DDM DD.DS")
            ' Four degree characters are kept, one more than in the branch above, so the cut is 14
            ' characters.
            strLon = "W" & Mid(inString, inKnt + 10, 14)
        ElseIf InStr(1, inLine, " DDD DD DD.DDDDD ") > 0 Then
            inKnt = InStr(1, inLine, " DDD DD DD.DDDDD ")
            ' Only 12 of the 15 number characters are taken, so three of the five decimals are
            ' dropped: " 087 31 22.08123 " gives "W0873122.08".
            strLon = "W" & Mid(inString, inKnt + 1, 12)
        ElseIf InStr(1, inLine, " DDD DD DD.DD ") > 0 Then
            inKnt = InStr(1, inLine, " DDD DD DD.DD ")
            strLon = "W" & Mid(inString, inKnt + 1, 12)

        ElseIf InStr(1, inLine, " DDD DD DD.D ") > 0 Then
            inKnt = InStr(1, inLine, " DDD DD DD.D ")
            strLon = "W" & Mid(inString, inKnt + 1, 11)
        ElseIf InStr(1, inLine, " DDD DD DD.DD") > 0 Then
            inKnt = InStr(1, inLine, " DDD DD DD.DD")
            ' Without the trailing space required above, this matches the same layout more
            ' loosely.
            strLon = "W" & Mid(inString, inKnt + 1, 12)
        ElseIf InStr(1, inLine, " DDD DD DD.D") > 0 Then
            inKnt = InStr(1, inLine, " DDD DD DD.D")
            strLon = "W" & Mid(inString, inKnt + 1, 11)
        ElseIf InStr(1, inLine, "-DDD DD DD.D ") > 0 Then
            inKnt = InStr(1, inLine, "-DDD DD DD.D ")
            ' The +1 skips the minus sign, and W takes its place.
            strLon = "W" & Mid(inString, inKnt + 1, 11)

        ElseIf InStr(inKnt + 5, inLine, " DD DD DD.DDDDD") > 0 Then
            ' The search starts five positions after inKnt, which still holds the latitude match
            ' position because no longitude test assigns it. With no latitude match, inKnt is 0
            ' and the search starts at 5. A start past the end of inLine makes InStr return 0, so
            ' the branch is skipped.
            inKnt = InStr(inKnt + 5, inLine, " DD DD DD.DDDDD")
            ' Only two of the five decimals survive the 11-character cut, and the two-digit
            ' degrees get W0.
            strLon = "W0" & Mid(inString, inKnt + 1, 11)

        ElseIf InStr(1, inLine, "DDD DDM DD.DS W") > 0 Then
            inKnt = InStr(1, inLine, "DDD DDM DD.DS W")
            ' Three degree characters with M and S units end before " W", and the cleanup drops M
            ' and S.
            strLon = "W" & Mid(inString, inKnt, 13)

        ElseIf InStr(1, inLine, "DDDD DDM DD.DS W") > 0 Then
            inKnt = InStr(1, inLine, "DDDD DDM DD.DS W")
            strLon = "W" & Mid(inString, inKnt, 14)

        ElseIf InStr(1, inLine, "DDDDDDMDD.DS W") > 0 Then
            inKnt = InStr(1, inLine, "DDDDDDMDD.DS W")
            ' The 11 characters stop before S, and M stays until the cleanup.
            strLon = "W" & Mid(inString, inKnt, 11)
        ElseIf InStr(1, inLine, " DDDDDDD.D ") > 0 Then
            inKnt = InStr(1, inLine, " DDDDDDD.D ")
            strLon = "W" & Mid(inString, inKnt + 1, 9)
        ElseIf InStr(inKnt + 8, inLine, " DDDDDD.D") > 0 Then
            ' The search starts eight positions past the latitude position left in inKnt, so a
            ' packed latitude at that spot is not taken again as longitude. With no latitude
            ' match, inKnt is 0 and the search begins at 8.
            inKnt = InStr(inKnt + 8, inLine, " DDDDDD.D")
            ' The degrees are two digits, so W0 is added ahead of the eight characters.
            strLon = "W0" & Mid(inString, inKnt + 1, 8)
        ElseIf InStr(1, inLine, " DDD-DD-DD.DD") > 0 Then
            inKnt = InStr(1, inLine, " DDD-DD-DD.DD")
            strLon = "W" & Mid(inString, inKnt + 1, 12)
        ElseIf InStr(1, inLine, " DDD-DD-DD.D") > 0 Then
            inKnt = InStr(1, inLine, " DDD-DD-DD.D")
            strLon = "W" & Mid(inString, inKnt + 1, 11)
        ElseIf InStr(1, inLine, " DD-DD-DD.D DD-DD-DD.D") > 0 Then
            inKnt = InStr(1, inLine, " DD-DD-DD.D DD-DD-DD.D")
            ' When two unlabelled dashed values sit side by side, the latitude chain's "
            ' DD-DD-DD.D" template can take the first. The +12 offset takes the second, after its
            ' separating space, as longitude.
            strLon = "W0" & Mid(inString, inKnt + 12, 10)
        End If

        ' Same cleanup as for latitude. The leading W is kept because it is not among the removed
        ' characters.
        strLon = Replace(strLon, "/", "")
        strLon = Replace(strLon, " ", "")
        strLon = Replace(strLon, "'", "")
        strLon = Replace(strLon, """", "")
        strLon = Replace(strLon, "-", "")
        ' The M and S unit letters copied by the "LON    D  ..." forms are removed here along with
        ' any uppercase D.
        strLon = Replace(strLon, "D", "")
        strLon = Replace(strLon, "M", "")
        strLon = Replace(strLon, "S", "")
        strLon = Replace(strLon, ",", "")

        '   set blnCoord
        If InStr(1, inString, "GPS COORD") > 0 Or InStr(1, inString, "PLANE COORDINATE") > 0 Then blnCoord = True

        ' Exit Sub keeps the normal path out of errorproc, so ErrMsg stays empty on success.
        ' blnCoord is set just above from inString alone, so it can be True while strLat and
        ' strLon are empty. It stays False when an error skipped ahead.
        Exit Sub
'---------------------------------------------------------------------------------
errorproc:
        ' The error is reported only through ErrMsg and not raised again. strLat and strLon keep
        ' whatever they held when the failing line ran.
        ErrMsg = Err.Description


    End Sub

End Module
