' Pulls measurements and keywords out of uppercase free-text history: rod depth in meters, a
' logo-cap flag and rod material from a passed string, and disk projection height in centimeters
' from the shared Desc.HistoricalText. Both parsers find a known phrase, take the next
' space-delimited token as the number and the token after it as the unit, then convert to metric
' or return "" when the unit is unknown. Small helpers test for compass words, locate the record
' before a "*40*" marker and format elapsed seconds.
Imports VB = Microsoft.VisualBasic
Imports System
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Module modWriteDesc

    ''' <summary>
    ''' Example: "ROD DRIVEN TO A DEPTH OF 16 FEET" matches the first phrase, so the number is "16"
    ''' and the unit "FEET", giving 16 / 3.2808333 = 4.88, formatted as "4.9".
    ''' </summary>
    Public Sub GetRPDepthFromRecHistory(ByVal strText As String, ByRef strDepthM As String, ByRef blnLogoCap As Boolean,
                                        ByRef strRodType As String)

        Dim i As Integer
        Dim strWord As String
        Dim dblRPDepthM As Double

        ' Added 23.0.0
        If InStr(strText, " 1/2 ") > 0 Then
            ' Makes "8 1/2 FEET" read "8.5 FEET", so the number stays one token that Val can read.
            strText = Replace(strText, " 1/2 ", ".5 ")
        End If
        ' Added 31.0.0.1
        strText = Replace(strText, " FT ", " FEET ")

        ' Cleared first so that callers get "" when no phrase matches.
        strDepthM = ""

        ' Each offset added is the phrase's length, so i lands on the first character after it.
        ' Longer phrases are tested before shorter ones that share their start, such as "DRIVEN TO
        ' REFUSAL AT A DEPTH OF " before "DRIVEN TO REFUSAL AT ".
        If InStr(strText, "DRIVEN TO A DEPTH OF ") > 0 Then
            i = InStr(strText, "DRIVEN TO A DEPTH OF ") + 21
        ElseIf InStr(strText, "DRIVEN TO REFUSAL AT A DEPTH OF ") > 0 Then
            i = InStr(strText, "DRIVEN TO REFUSAL AT A DEPTH OF ") + 32
        ElseIf InStr(strText, "DRIVEN TO REFUSAL AT ") > 0 Then
            i = InStr(strText, "DRIVEN TO REFUSAL AT ") + 21
        ElseIf InStr(strText, "DRIVEN TO REFUSAL OF ") > 0 Then
            i = InStr(strText, "DRIVEN TO REFUSAL OF ") + 21
            ' Added 30.0.3
        ElseIf InStr(strText, "ROD DRIVEN TO GRADUAL REFUSAL AT A DEPTH OF ") > 0 Then
            i = InStr(strText, "ROD DRIVEN TO GRADUAL REFUSAL AT A DEPTH OF ") + 44
        ElseIf InStr(strText, "ROD DRIVEN ") > 0 And InStr(strText, "FEET TO REFUSAL") > 0 And InStr(strText, "ROD DRIVEN TO ") = 0 Then
            i = InStr(strText, "ROD DRIVEN ") + 11
        ElseIf InStr(strText, "ROD DRIVEN TO ") > 0 And InStr(strText, "FEET") > 0 Then
            i = InStr(strText, "ROD DRIVEN TO ") + 14
        ElseIf InStr(strText, "ROD SET TO A DEPTH OF ") > 0 And InStr(strText, "FEET") > 0 Then
            i = InStr(strText, "ROD SET TO A DEPTH OF ") + 22
        ElseIf InStr(strText, "DRIVEN ") > 0 And InStr(strText, "FEET IN THE GROUND") > 0 Then
            i = InStr(strText, "DRIVEN ") + 7
        ElseIf InStr(strText, "SET IN THE GROUND ") > 0 And InStr(strText, "FEET TO REFUSAL") > 0 Then
            i = InStr(strText, "SET IN THE GROUND ") + 18

        Else
            i = 0
        End If

        ' i = 0 means no phrase was found, and parsing runs only for start positions above 20.
        If i > 20 Then
            ' j is the last character of the number token; i then moves two past it to skip the
            ' separating space.
            Dim j As Integer = InStr(i, strText, " ") - 1
            strDepthM = Mid(strText, i, j - i + 1)
            i = j + 2
            j = InStr(i, strText, " ") - 1
            ' With no later space, the unit ends at a period, and with neither it runs to the end
            ' of the text.
            If j <= 0 Then j = InStr(i, strText, ".") - 1 ' 30.0.3
            If j < 0 Then j = Len(strText)
            strWord = Mid(strText, i, j - i + 1)
            Select Case strWord
                Case "FOOT", "FOOT.", "FOOT,", "FEET", "FEET.", "FEET,", "FT", "FT.", "FT,", "FT.,"
                    ' 3.2808333 is the US survey feet-per-meter factor.
                    dblRPDepthM = Val(strDepthM) / 3.2808333333333333
                    strDepthM = Fmt(dblRPDepthM, "#0.0") ' was in.decpl=1 30.0.3
                ' Meter units keep the number exactly as written.
                Case "M", "M.", "METER", "METER.", "METERS", "METERS." ' Added 30.0.3
                Case Else
                    strDepthM = ""
            End Select
            ' Depths under 2 m are dropped, and so is non-numeric text, which Val reads as 0; e.g.
            ' 6 FEET gives 1.8 and becomes "".
            If Val(strDepthM) < 2 Then strDepthM = ""

        End If

        ' The flag is set only by this exact phrase and is reset otherwise.
        If InStr(strText, "THROUGH A 5-INCH LOGO CAP") > 0 Then blnLogoCap = True Else blnLogoCap = False

        ' The first matching material wins, so text naming both copper and stainless yields
        ' "COPPER".
        If InStr(strText, "COPPER-COATED") > 0 Or InStr(strText, "COPPER COATED") > 0 Then ' Changed 29.0.0
            strRodType = "COPPER"
        ElseIf InStr(strText, "STAINLESS") > 0 Then
            strRodType = "STAINLESS"
        ElseIf InStr(strText, "ALUMINUM ROD") > 0 Then
            strRodType = "ALUMINUM"
        ElseIf InStr(strText, "GALVANIZED") > 0 Then
            strRodType = "GALVANIZED"
        Else
            strRodType = ""
        End If

    End Sub


    ''' <summary>
    ''' Fixed pedestal phrases give preset heights and return at once (4 ft gives "122"). Otherwise
    ''' the number after the last "DISK PROJECTS " is converted by its unit.
    ''' </summary>
    Public Sub GetFPRFromRecHistory(ByRef strFPRHeightCM As String)

        Dim i As Integer
        Dim j As Integer
        Dim strWord As String
        Dim strMeasurement As String
        Dim dblFPRHeightCM As Double
        Dim dblFPRHeightIN As Double

        strFPRHeightCM = ""

        ' Added 31.0.0.5
        If InStr(Desc.HistoricalText, "4 FOOT CONCRETE PEDESTAL") > 0 Or InStr(Desc.HistoricalText, "PROJECTING 4 FEET") > 0 Then
            strFPRHeightCM = "122"
        ElseIf InStr(Desc.HistoricalText, "5 FOOT CONCRETE PEDESTAL") > 0 Or InStr(Desc.HistoricalText, "PROJECTING 5 FEET") > 0 Then
            strFPRHeightCM = "152"
        ElseIf InStr(Desc.HistoricalText, "6 FOOT CONCRETE PEDESTAL") > 0 Or InStr(Desc.HistoricalText, "PROJECTING 6 FEET") > 0 Then
            strFPRHeightCM = "183"
        End If
        If strFPRHeightCM <> "" Then Exit Sub

        ' Added ", -1, vbBinaryCompare " 28.0.2
        i = InStrRev(Desc.HistoricalText, "DISK PROJECTS ", -1, vbBinaryCompare) + 14
        ' InStrRev returns 0 when the phrase is absent, so i = 14 means there is nothing to parse.
        ' The search covers the whole text and is case-sensitive.
        If i = 14 Then Exit Sub
        j = InStr(i, Desc.HistoricalText, " ") - 1
        strFPRHeightCM = Mid(Desc.HistoricalText, i, j - i + 1)

        ' e.g. MONUMENT DISK PROJECTS 0.4 FEET ABOVE THE GROUND SURFACE, THROUGH A 5-INCH LOGO CAP.
        i = j + 2
        j = InStr(i, Desc.HistoricalText, " ") - 1
        If j < 0 Then j = Len(Desc.HistoricalText)

        strMeasurement = Mid(Desc.HistoricalText, i, j - i + 1)
        Select Case strMeasurement
            Case "FOOT", "FOOT.", "FOOT,", "FEET", "FEET.", "FEET,", "FT", "FT.", "FT,", "FT.," ' Added variations 31.0.0.2,). Added "FEET." & "FEET," 29.0.2
                ' Dividing by 0.0328083 feet per centimeter gives centimeters: 0.4 FEET gives
                ' 12.19, formatted "12".
                dblFPRHeightCM = Val(strFPRHeightCM) / 0.032808333333333335
                strFPRHeightCM = Fmt(dblFPRHeightCM, "##0") ' was in.decpl=1, then 29.0.3 "##0.0" ' Changed in.decpl to 1 29.0.1 ' Changed commas at end to periods 29.0.2
            Case "INCHES", "INCHES.", "INCH", "INCH." ' 29.0.3
                ' Despite the variable name, the product is centimeters: 5 INCHES gives 12.7
                ' before formatting with "##0".
                dblFPRHeightIN = Val(strFPRHeightCM) * 2.54
                strFPRHeightCM = Fmt(dblFPRHeightIN, "##0")
            Case "CM", "CM." ' 29.0.2
                dblFPRHeightCM = Val(strFPRHeightCM) ' 29.0.2
                strFPRHeightCM = Fmt(dblFPRHeightCM, "##0")
            Case "M", "M.", "METER", "METER.", "METERS", "METERS." ' Added 30.0.3
                dblFPRHeightCM = Val(strFPRHeightCM) * 100
                strFPRHeightCM = Fmt(dblFPRHeightCM, "##0")
            ' An unrecognized unit clears the result rather than guessing.
            Case Else
                strFPRHeightCM = ""
        End Select

    End Sub


    ''' <summary>
    ''' UCase makes the test case-insensitive. It accepts the sixteen compass points in full and
    ''' abbreviated forms, plus NORTHERLY, EASTERLY, SOUTHERLY and WESTERLY.
    ''' </summary>
    Public Function IsDirection(ByVal strWord As String) As Boolean

        Dim strDirection As String = UCase(strWord)

        Select Case strDirection
            Case "NORTH-NORTHEAST", "NNE", "NORTHEAST", "NE", "EAST-NORTHEAST", "ENE", "EAST", "E", "NORTHERLY"
                Return True
            Case "EAST-SOUTHEAST", "ESE", "SOUTHEAST", "SE", "SOUTH-SOUTHEAST", "SSE", "SOUTH", "S", "EASTERLY"
                Return True
            Case "SOUTH-SOUTHWEST", "SSW", "SOUTHWEST", "SW", "WEST-SOUTHWEST", "WSW", "WEST", "W", "SOUTHERLY"
                Return True
            Case "WEST-NORTHWEST", "WNW", "NORTHWEST", "NW", "NORTH-NORTHWEST", "NNW", "NORTH", "N", "WESTERLY"
                Return True
            Case Else
                Return False
        End Select

    End Function


    ''' <summary>
    ''' The text is split on single spaces, so a word with punctuation attached, such as "NORTH,",
    ''' does not match.
    ''' </summary>
    Public Function ContainsDirection(ByVal strText As String) As Boolean

        Dim words() As String
        words = Split(strText, " ")
        Dim i As Integer
        For i = LBound(words) To UBound(words)
            If IsDirection(words(i)) Then Return True
        Next
        Return False

    End Function

    ''' <summary>
    ''' Characters 7 to 10 of each element are compared with "*40*", and the index just before the
    ''' first match is returned.
    ''' </summary>
    Public Function Getlast30Rec(ByVal arrfile() As Object) As Integer

        Dim i As Object

        For i = LBound(arrfile) To UBound(arrfile)
            If Mid(CStr(arrfile(CInt(i))), 7, 4) = "*40*" Then
                Return CInt(i - 1)
            End If
        Next

        ' Reached only when no element matches; after a completed For loop the counter is UBound +
        ' 1.
        Return CInt(i)

    End Function

    Public Function SecToHMS(ByVal dblSeconds As Double) As String
        ' Converts an elapsed time in seconds to a string giving the equivalent hours, minutes and seconds.
        Dim TheTimeSpan As TimeSpan = TimeSpan.FromSeconds(dblSeconds)
        ' TimeSpan.ToString gives "hh:mm:ss", adding a day prefix at 24 hours or more and
        ' fractional seconds when present; 3725 seconds gives "01:02:05".
        Dim strHMS As String = TheTimeSpan.ToString()
        Return strHMS
    End Function

End Module
