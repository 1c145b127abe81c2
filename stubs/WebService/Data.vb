' Stand-in for the web service behind Melvolio's "Base URL" setting: the service's data.
' Reads the plain-text tables in the data folder (marks, leveling lines, recovery history, photos,
' agencies, countries, instruments, rods) and answers look-ups by PID and by distance.

Module modData

    ''' <summary>
    ''' One mark, from marks.txt. Field names follow the columns of that file.
    ''' </summary>
    Public Class clsMark
        Public PID, UID, VM, DESIGNATION, STATE, COUNTY, SET_BY, SET_DATE, MARKER, SETTING As String
        Public STABILITY, MAGNETIC, STAMPING, LAT, LON, HSRC, ELEV, VDATUM, VSRC, VORDER, VCLASS, VDATE As String
        ''' <summary>Latitude and west longitude in decimal degrees.</summary>
        Public dblLat, dblLon As Double
    End Class

    Public DataFolder As String
    Public Marks As New List(Of clsMark)
    Public Lines, History, Photos, Agencies, Countries, Instruments, Rods As List(Of String())

    ''' <summary>
    ''' Loads every table from DataFolder. Lines starting with "#" and blank lines are comments.
    ''' </summary>
    Public Sub LoadData()
        Dim arrF() As String
        Dim objMark As clsMark

        For Each arrF In ReadTable("marks.txt")
            ReDim Preserve arrF(21)
            objMark = New clsMark With {.PID = arrF(0), .UID = arrF(1), .VM = arrF(2), .DESIGNATION = arrF(3),
                .STATE = arrF(4), .COUNTY = arrF(5), .SET_BY = arrF(6), .SET_DATE = arrF(7), .MARKER = arrF(8),
                .SETTING = arrF(9), .STABILITY = arrF(10), .MAGNETIC = arrF(11), .STAMPING = arrF(12),
                .LAT = arrF(13), .LON = arrF(14), .HSRC = arrF(15), .ELEV = arrF(16), .VDATUM = arrF(17),
                .VSRC = arrF(18), .VORDER = arrF(19), .VCLASS = arrF(20), .VDATE = arrF(21)}
            objMark.dblLat = ParseAngle(objMark.LAT)
            objMark.dblLon = ParseAngle(objMark.LON)
            Marks.Add(objMark)
        Next
        Lines = ReadTable("lines.txt")
        History = ReadTable("history.txt")
        Photos = ReadTable("photos.txt")
        Agencies = ReadTable("agencies.txt")
        Countries = ReadTable("countries.txt")
        Instruments = ReadTable("instruments.txt")
        Rods = ReadTable("rods.txt")
    End Sub

    Public Function ReadTable(strName As String) As List(Of String())
        Dim lstRows As New List(Of String())
        For Each strLine As String In File.ReadAllLines(Path.Combine(DataFolder, strName))
            If Trim(strLine) <> "" And Left(strLine, 1) <> "#" Then lstRows.Add(Split(strLine, "|"))
        Next
        Return lstRows
    End Function

    Public Function FindMark(strPid As String) As clsMark
        Return Marks.FirstOrDefault(Function(m) m.PID = UCase(Trim(strPid)))
    End Function

    ''' <summary>
    ''' Recovery records of one PID, oldest first.
    ''' </summary>
    Public Function HistoryOf(strPid As String) As List(Of String())
        Return History.Where(Function(h) h(0) = strPid).OrderBy(Function(h) h(1)).ToList()
    End Function

    ''' <summary>
    ''' The latest recovery record of a mark (date, condition, agency), or the setting when it has none.
    ''' </summary>
    Public Function LastRecovery(objMark As clsMark) As String()
        Dim lstH = HistoryOf(objMark.PID)
        If lstH.Count = 0 Then Return {objMark.PID, objMark.SET_DATE, "M", objMark.SET_BY, "", ""}
        Return lstH(lstH.Count - 1)
    End Function

    ''' <summary>
    ''' Splits a list parameter such as "AB1234+CD5678" or "1,2" (the + may arrive as a space).
    ''' </summary>
    Public Function SplitList(strValue As String) As String()
        If strValue Is Nothing Then Return New String() {}
        Return strValue.Split({" "c, "+"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>
    ''' Reads an angle in decimal degrees from "N385012.34561", "0771805.12345" (packed DDDMMSS.sss,
    ''' as the program sends it), "38.8367" or "-77.30". S and E give negative values; longitudes are
    ''' west-positive throughout, so a negative decimal longitude is folded to west by the caller.
    ''' </summary>
    Public Function ParseAngle(ByVal strAngle As String) As Double
        Dim intSign As Integer = 1
        Dim intDot As Integer
        Dim strInt As String

        strAngle = UCase(Trim(strAngle))
        If strAngle = "" Then Return 0
        If "NSEW".Contains(strAngle.Substring(0, 1)) Then
            If strAngle.StartsWith("S") Or strAngle.StartsWith("E") Then intSign = -1
            strAngle = strAngle.Substring(1)
        End If
        If strAngle.StartsWith("-") Then intSign = -intSign : strAngle = strAngle.Substring(1)
        intDot = InStr(strAngle, ".")
        strInt = If(intDot > 0, Left(strAngle, intDot - 1), strAngle)
        If Len(strInt) <= 3 Then Return intSign * Val(strAngle)
        Return intSign * (Val(Left(strInt, Len(strInt) - 4)) + Val(Mid(strAngle, Len(strInt) - 3, 2)) / 60 +
            Val(Mid(strAngle, Len(strInt) - 1)) / 3600)
    End Function

    ''' <summary>
    ''' Great-circle distance in metres between two positions in degrees (west-positive longitudes).
    ''' </summary>
    Public Function Distance(dblLat1 As Double, dblLon1 As Double, dblLat2 As Double, dblLon2 As Double) As Double
        Const R As Double = 6371000.0R
        Dim p1 = dblLat1 * Math.PI / 180, p2 = dblLat2 * Math.PI / 180
        Dim dp = p2 - p1, dl = (dblLon2 - dblLon1) * Math.PI / 180
        Dim a = Math.Sin(dp / 2) ^ 2 + Math.Cos(p1) * Math.Cos(p2) * Math.Sin(dl / 2) ^ 2
        Return 2 * R * Math.Asin(Math.Min(1, Math.Sqrt(a)))
    End Function

    ''' <summary>
    ''' Up to 100 marks within 10 km of a position, nearest first. The mark at the position itself is
    ''' included, as the program expects (it shows a zero distance for it).
    ''' </summary>
    Public Function Neighbors(strLat As String, strLon As String) As List(Of clsMark)
        Dim dblLat = ParseAngle(strLat), dblLon = Math.Abs(ParseAngle(strLon))
        Return Marks.Where(Function(m) Distance(dblLat, dblLon, m.dblLat, m.dblLon) <= 10000).
            OrderBy(Function(m) Distance(dblLat, dblLon, m.dblLat, m.dblLon)).Take(100).ToList()
    End Function

    ''' <summary>
    ''' Modeled gravity in gals from latitude and height: normal gravity (GRS 80) less the
    ''' free-air gradient.
    ''' </summary>
    Public Function ModeledGravity(objMark As clsMark) As String
        Dim s = Math.Sin(objMark.dblLat * Math.PI / 180)
        Dim dblG = 978.0327 * (1 + 0.0053024 * s ^ 2 - 0.0000058 * (2 * s * Math.Cos(objMark.dblLat * Math.PI / 180)) ^ 2) -
            0.0003086 * Val(objMark.ELEV)
        Return dblG.ToString("0.00000")
    End Function

    ''' <summary>
    ''' "N385012.34561" as "38 50 12.34561"; longitudes keep three degree digits.
    ''' </summary>
    Public Function SpacedDms(strPacked As String) As String
        Dim s = Mid(strPacked, 2)
        Dim intDeg = InStr(s, ".") - 5
        Return Left(s, intDeg) & " " & Mid(s, intDeg + 1, 2) & " " & Mid(s, intDeg + 3)
    End Function

End Module
