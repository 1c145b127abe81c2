' Stand-in for the web service behind Melvolio's "Base URL" setting: the replies.
' Each function builds one kind of page from the request's parameters and the data tables, in the
' exact shape the program's parser reads (modIntData*.vb, frmMain.AddPosElevConstraints, OpenFileAndRst,
' SAdjustPlotUpdates and UpdateProgramImport.vb, modDsdata.DownloadPlotNeighbors.vb).

Imports System.Drawing
Imports System.Drawing.Imaging
Imports Newtonsoft.Json

Module modReplies

    ''' <summary>
    ''' /neighbors41/discreps?PIDS=a+b&amp;output=json: one object per requested PID, in order
    ''' (GetIDBDataForAllJson stores them by arrival). An unknown PID gets an object with only its PID.
    ''' </summary>
    Public Function MarkJson(arrPids() As String) As String
        Dim lstOut As New List(Of Dictionary(Of String, String))
        For Each strPid In Need(arrPids, "PIDS")
            Dim m = FindMark(strPid)
            Dim d As New Dictionary(Of String, String)
            For Each strName In Split("UID DESIGNATION VM_NO PID ALIAS COUNTRY STATE COUNTY_NAME SETTING_AGENCY SETTING_DATE " &
                    "RECOVERY_DATE RECOVERY_AGENCY CONDITION SAT_USE MARKER_TYPE MAGNETIC_CODE STABILITY SETTING_CODE " &
                    "SPEC_SET_PHRASE LOGO STAMPING UDG_MARK_TYPE UDG_MAG_CODE UDG_STABILITY UDG_SET_CODE UDG_SET_DATE " &
                    "ROD_PIPE_DEPTH SLEEVE_DEPTH NAD_27_LAT NAD_27_LON NAD_83_LAT NAD_83_LON POS_SOURCE POS_QUALITY " &
                    "POS_TECH FPR_CODE FPR_DIST")
                d(strName) = ""
            Next
            d("PID") = UCase(strPid)
            If m IsNot Nothing Then
                Dim arrRec = LastRecovery(m)
                d("UID") = m.UID : d("DESIGNATION") = m.DESIGNATION : d("VM_NO") = m.VM : d("COUNTRY") = "US"
                d("STATE") = m.STATE : d("COUNTY_NAME") = m.COUNTY : d("SETTING_AGENCY") = m.SET_BY
                d("SETTING_DATE") = m.SET_DATE : d("RECOVERY_DATE") = arrRec(1) : d("RECOVERY_AGENCY") = arrRec(3)
                d("CONDITION") = arrRec(2) : d("SAT_USE") = If(m.HSRC = "A", "Y", "N") : d("MARKER_TYPE") = m.MARKER
                d("MAGNETIC_CODE") = m.MAGNETIC : d("STABILITY") = m.STABILITY : d("SETTING_CODE") = m.SETTING
                d("STAMPING") = m.STAMPING : d("NAD_83_LAT") = m.LAT : d("NAD_83_LON") = m.LON
                d("POS_SOURCE") = m.HSRC : d("POS_QUALITY") = If(m.HSRC = "A", "1", "")
                d("POS_TECH") = If(m.HSRC = "A", "GPS", "SCALED")
            End If
            lstOut.Add(d)
        Next
        Return JsonConvert.SerializeObject(lstOut)
    End Function

    ''' <summary>
    ''' One neighbour in the shape of clsNeighbor41 (GetNeighborJSON, GetNeighborsForAllJSON).
    ''' </summary>
    Private Function NeighborObject(m As clsMark) As Dictionary(Of String, String)
        Dim arrRec = LastRecovery(m)
        Return New Dictionary(Of String, String) From {
            {"PID", m.PID}, {"VM_NO", m.VM}, {"UID", m.UID}, {"Designation", m.DESIGNATION}, {"Set_By", m.SET_BY},
            {"Date_Set", m.SET_DATE}, {"Mark_Code", m.MARKER}, {"Setting", m.SETTING}, {"Condition", arrRec(2)},
            {"Rec_By", arrRec(3)}, {"Rec_Date", arrRec(1)}, {"State", m.STATE}, {"County", m.COUNTY},
            {"Stamping", m.STAMPING}, {"Latitude", m.LAT}, {"Longitude", m.LON}}
    End Function

    ''' <summary>
    ''' /neighbors41/get_neighbors41?Lat=..&amp;Lon=..&amp;output=json: the marks around one position.
    ''' </summary>
    Public Function NeighborJson(strLat As String, strLon As String) As String
        Need(SplitList(strLat), "Lat") : Need(SplitList(strLon), "Lon")
        Return JsonConvert.SerializeObject(Neighbors(strLat, strLon).Select(AddressOf NeighborObject))
    End Function

    ''' <summary>
    ''' /neighbors41/multi_neighbors?Lat=a,b&amp;Lon=c,d&amp;output=json: [{results:[...]}] per position, in order.
    ''' </summary>
    Public Function MultiNeighborJson(arrLat() As String, arrLon() As String) As String
        If Need(arrLat, "Lat").Length <> Need(arrLon, "Lon").Length Then Throw New ArgumentException("Lat/Lon count")
        Return JsonConvert.SerializeObject(arrLat.Select(Function(s, i) New With {
            .results = Neighbors(s, arrLon(i)).Select(AddressOf NeighborObject)}))
    End Function

    ''' <summary>
    ''' /retrieveMarkData/bmties?pid=: one CRLF row per leveling line through the mark, the accession in
    ''' the third cell (GetLevelLines; the Constraints export reads the same cell as a remark).
    ''' </summary>
    Public Function BmTies(strPid As String) As String
        Dim sb As New StringBuilder
        strPid = UCase(Need(SplitList(strPid), "pid")(0))
        Dim m = FindMark(strPid)
        sb.Append("<html><head><title>Bench mark ties</title></head><body>" & vbCrLf & "<table>" & vbCrLf)
        sb.Append("<tr><th>PID</th><th>Designation</th><th>Accession</th><th>Year</th><th>Agency</th><th>Title</th></tr>" & vbCrLf)
        If m IsNot Nothing Then
            For Each arrL In Lines.Where(Function(l) Split(l(4), " ").Contains(strPid))
                sb.Append("<tr><td>" & strPid & "</td><td>" & m.DESIGNATION & "</td><td>" & arrL(0) & "</td><td>" & arrL(1) &
                    "</td><td>" & arrL(2) & "</td><td>" & arrL(3) & "</td></tr>" & vbCrLf)
            Next
        End If
        sb.Append("</table>" & vbCrLf & "</body></html>" & vbCrLf)
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' /retrieveMarkData/elev?pid=a+b: one row of 15 cells per mark with a height (GetVDataForAll):
    ''' PID, VM, height, source, -, datum, -, year, -, technique, -, -, order, class, modeled gravity (gal).
    ''' Rows follow "&lt;/th&gt;&lt;/tr&gt;" + LF and the last one ends just before LF "&lt;/table&gt;".
    ''' </summary>
    Public Function Elevations(arrPids() As String) As String
        Dim sb As New StringBuilder("<html><head><title>Vertical data</title></head><body>" & vbLf & "<table>" & vbLf)
        sb.Append("<tr><th>PID</th><th>VM</th><th>Height</th><th>Source</th><th></th><th>Datum</th><th></th><th>Year</th>" &
            "<th></th><th>Tech</th><th></th><th></th><th>Order</th><th>Class</th><th>Gravity</th></tr>" & vbLf)
        For Each strPid In Need(arrPids, "pid")
            Dim m = FindMark(strPid)
            If m IsNot Nothing AndAlso m.ELEV <> "" Then
                sb.Append("<tr><td>" & String.Join("</td><td>", {m.PID, m.VM, m.ELEV, m.VSRC, "", m.VDATUM, "", m.VDATE, "",
                    If(m.VSRC = "H", "G", "L"), "", "", m.VORDER, m.VCLASS, ModeledGravity(m)}) & "</td></tr>" & vbLf)
            End If
        Next
        sb.Append("</table>" & vbLf & "</body></html>" & vbLf)
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' /piddesc/getdesc?PID=a+b: recovery history, one table row over seven lines per record
    ''' (GetIntHistTextForAll reads "&lt;tr&gt;", the PID at column 6, date, condition, agency, COP, text).
    ''' </summary>
    Public Function HistoryTable(arrPids() As String) As String
        Dim sb As New StringBuilder("<html><head><title>Descriptions</title></head><body>" & vbLf & "<table>" & vbLf)
        sb.Append("<tr><th>PID</th><th>Date</th><th>Cond</th><th>Agency</th><th>COP</th><th>Description</th></tr>" & vbLf & vbLf)
        For Each strPid In Need(arrPids, "PID")
            For Each arrH In HistoryOf(UCase(strPid))
                sb.Append("<tr>" & vbLf & "<td> " & arrH(0) & "</td>" & vbLf)
                For i = 1 To 5
                    sb.Append("<td>" & If(arrH(i) = "", "*", arrH(i)) & "</td>" & vbLf)
                Next
                sb.Append("</tr>" & vbLf)
            Next
        Next
        sb.Append("</table>" & vbLf & "</body></html>" & vbLf)
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' /cgi-bin/ds_pids.prl?PID1=a&amp;PID2=b: plain-text datasheets after a "PROGRAM = " line
    ''' (GetIntDsdata1; DownloadDatasheets splits sheets at lines starting "1").
    ''' </summary>
    Public Function Datasheets(q As Specialized.NameValueCollection) As String
        Dim sb As New StringBuilder("<html><head><title>Datasheets</title></head><body><pre>" & vbLf)
        Dim i As Integer = 1
        sb.Append("PROGRAM = datasheet, VERSION = 1.00" & vbLf & "Starting Datasheet Retrieval..." & vbLf)
        Do While q("PID" & i) IsNot Nothing
            Dim strPid = UCase(Trim(q("PID" & i)))
            Dim m = FindMark(strPid)
            Dim p = " " & Left(strPid & Space(6), 6)
            If m Is Nothing Then
                sb.Append(p & " *** " & strPid & " is not a PID of this service's marks." & vbLf)
            Else
                Dim s As New List(Of String) From {
                    "1        Stand-in data service    Retrieval Date = " & UCase(Today.ToString("MMMM d, yyyy", Globalization.CultureInfo.InvariantCulture)),
                    p & " " & New String("*"c, 71), p & "  DESIGNATION -  " & m.DESIGNATION, p & "  PID         -  " & m.PID,
                    p & "  STATE/COUNTY-  " & m.STATE & "/" & m.COUNTY, p & "  COUNTRY     -  US", p,
                    p & "* NAD 83(2011) POSITION- " & SpacedDms(m.LAT) & "(" & Left(m.LAT, 1) & ") " & SpacedDms(m.LON) & "(" &
                        Left(m.LON, 1) & ")   " & If(m.HSRC = "A", "ADJUSTED", "SCALED")}
                If m.ELEV <> "" Then
                    s.Add(p & "* " & If(m.VDATUM = "29", "NGVD 29", "NAVD 88") & " ORTHO HEIGHT -  " & Val(m.ELEV).ToString("0.000").PadLeft(9) &
                        " (meters)  " & (Val(m.ELEV) / 0.3048006).ToString("0.00").PadLeft(9) & " (feet) " & If(m.VSRC = "A", "ADJUSTED", "POSTED"))
                    s.Add(p & "  MODELED GRAVITY  -  " & ModeledGravity(m) & " (gal)")
                End If
                s.Add(p & "  LEVELING LINES  -  " & String.Join(", ", Lines.Where(Function(l) Split(l(4), " ").Contains(m.PID)).Select(Function(l) l(0))))
                s.AddRange({p, p & "_MARKER: " & m.MARKER, p & "_SETTING: " & m.SETTING, p & "_STAMPING: " & m.STAMPING,
                    p & "_STABILITY: " & m.STABILITY, p, p & "  HISTORY     - Date     Condition        Report By"})
                Dim lstH = HistoryOf(m.PID)
                For Each arrH In lstH
                    s.Add(p & "  HISTORY     - " & arrH(1) & " " & CondName(arrH(2)).PadRight(16) & " " & arrH(3))
                Next
                For Each arrH In lstH
                    s.AddRange({p, p & Space(26) & If(arrH Is lstH(0), "STATION DESCRIPTION", "STATION RECOVERY (" & Left(arrH(1), 4) & ")"), p,
                        p & "'" & If(arrH Is lstH(0), "DESCRIBED", "RECOVERY NOTE") & " BY " & arrH(3) & " " & Left(arrH(1), 4) & " (" & arrH(4) & ")"})
                    s.AddRange(Wrap(arrH(5), 69).Select(Function(t) p & "'" & t))
                Next
                For Each strLine In s
                    sb.Append(strLine & vbLf)
                Next
            End If
            i += 1
        Loop
        If i = 1 Then Throw New ArgumentException("PID1")
        sb.Append(" *** retrieval complete." & vbLf & " Elapsed Time = 00:00:01" & vbLf & "</pre></body></html>" & vbLf)
        Return sb.ToString()
    End Function

    Private Function CondName(strCode As String) As String
        Select Case strCode
            Case "M" : Return "MONUMENTED"
            Case "G" : Return "GOOD"
            Case "N" : Return "NOT FOUND"
            Case "X" : Return "MARK DESTROYED"
            Case Else : Return strCode
        End Select
    End Function

    Private Function Wrap(strText As String, intWidth As Integer) As List(Of String)
        Dim lstOut As New List(Of String)
        Dim strLine As String = ""
        For Each strWord In Split(strText, " ")
            If strLine <> "" And Len(strLine) + 1 + Len(strWord) > intWidth Then lstOut.Add(strLine) : strLine = ""
            strLine = If(strLine = "", strWord, strLine & " " & strWord)
        Next
        If strLine <> "" Then lstOut.Add(strLine)
        Return lstOut
    End Function

    ''' <summary>
    ''' Ends a list page with comment lines until it holds intBreaks line feeds. The updaters refuse a
    ''' reply shorter than the real lists (UpdateContribDatFile 4100, UpdateCountryDatFile 3600 line
    ''' breaks) and skip every line starting with "&lt;". The full agency and county lists would
    ''' take some hundreds of KB of data files, so these two lists are padded instead.
    ''' The page ends without a final line feed, so no blank line is written as an entry.
    ''' </summary>
    Private Function Padded(sb As StringBuilder, intBreaks As Integer) As String
        Dim intHave = sb.ToString().Count(Function(c) c = vbLf)
        For i = intHave To intBreaks - 1
            sb.Append("<!-- -->" & vbLf)
        Next
        Return sb.Append("</body></html>").ToString()
    End Function

    ''' <summary>
    ''' /cgi-bin/get_contrib.prl: agencies as contrib.dat lines, group letter in column 1, code in 2-7,
    ''' name from 8; LF line ends.
    ''' </summary>
    Public Function ContribList() As String
        Dim sb As New StringBuilder("<html><head><title>Contributors</title></head><body><pre>" & vbLf)
        For Each arrA In Agencies
            sb.Append(arrA(0) & Left(arrA(1) & Space(6), 6) & arrA(2) & vbLf)
        Next
        sb.Append("</pre>" & vbLf)
        Return Padded(sb, 4100)
    End Function

    ''' <summary>
    ''' /cgi-bin/get_country.prl: country.dat lines "RA*;US NAME", "RB*;VA NAME", "RC*;059 NAME"; LF line ends.
    ''' </summary>
    Public Function CountryList() As String
        Dim sb As New StringBuilder("<html><head><title>Countries</title></head><body><pre>" & vbLf)
        For Each arrC In Countries
            sb.Append(arrC(0) & "*;" & arrC(1) & " " & arrC(2) & vbLf)
        Next
        sb.Append("</pre>" & vbLf)
        Return Padded(sb, 3600)
    End Function

    ''' <summary>
    ''' /get_rilist/rilist?ecode=a+b: registered instruments (17 cells: code, serial, make, model, C factor,
    ''' 9 blank, owner, calibration date yyyy/mm/dd, stadia factor) and rods (14 cells: code, serial, make,
    ''' model, units, index type, calibration dates, owner, lab, index and scale corrections, expansion
    ''' coefficient, temperature, blank)
    ''' whose code is asked for, one row per line after six header lines (UpdateInstDat,
    ''' UpdateRodsDat, IsEquipInEDB).
    ''' </summary>
    Public Function EquipmentList(arrCodes() As String) As String
        Dim sb As New StringBuilder("<html>" & vbLf & "<head><title>Registered equipment</title></head>" & vbLf & "<body>" & vbLf)
        sb.Append("<h2>Registered equipment, codes " & String.Join(" ", Need(arrCodes, "ecode")) & "</h2>" & vbLf & "<table border=1>" & vbLf)
        sb.Append("<tr><th>Code</th><th>Serial</th><th>Make</th><th>Model</th><th>More</th></tr>" & vbLf)
        For Each arrI In Instruments.Where(Function(r) arrCodes.Contains(r(0)))
            sb.Append("<tr><td>" & String.Join("</td><td>", {arrI(0), arrI(1), arrI(2), arrI(3), arrI(5), "", "", "", "", "", "", "", "", "",
                arrI(4), arrI(6), arrI(7)}) & "</td></tr>" & vbLf)
        Next
        For Each arrR In Rods.Where(Function(r) arrCodes.Contains(r(0)))
            ' Several calibrations: every calibration cell lists one value per date, split by <br>.
            Dim n = Split(arrR(6), ";").Length
            Dim arrCells = arrR.Select(Function(c, i) If(i = 6, Replace(c, ";", "<br>"),
                If(i > 6, String.Join("<br>", Enumerable.Repeat(c, n)), c))).ToList()
            arrCells.Add("")
            sb.Append("<tr><td>" & String.Join("</td><td>", arrCells) & "</td></tr>" & vbLf)
        Next
        sb.Append("</table>" & vbLf)
        ' The tables hold more rows than the updaters' minimum line counts (100 and 500).
        Return sb.Append("</body></html>").ToString()
    End Function

    ''' <summary>
    ''' /get_image/ListImages?p=a+b: [{pid, date, filename}] (GetIntPhotoListForAll; "[]" when none).
    ''' </summary>
    Public Function PhotoJson(arrPids() As String) As String
        Need(arrPids, "p")
        Return JsonConvert.SerializeObject(Photos.Where(Function(r) arrPids.Contains(r(0))).
            Select(Function(r) New With {.pid = r(0), .date = r(1), .filename = r(2)}))
    End Function

    ''' <summary>
    ''' /cgi-bin/get_image.prl?PROCESSING=list&amp;PID=: a page of links, each "...&amp;filename=NAME"" "
    ''' (GetWebPagePhotoList, IsPhotoInIDB).
    ''' </summary>
    Public Function PhotoListPage(strPid As String) As String
        Dim sb As New StringBuilder
        strPid = UCase(Need(SplitList(strPid), "PID")(0))
        For Each arrP In Photos.Where(Function(r) r(0) = strPid)
            sb.Append("<a href=""/cgi-bin/get_image.prl?PROCESSING=get_image&PID=" & strPid & "&filename=" & arrP(2) & """>" &
                arrP(2) & "</a> " & arrP(1) & "<br>" & vbLf)
        Next
        Return Page("Photos of " & strPid, If(sb.Length = 0, "<p>No photos.</p>", sb.ToString()))
    End Function

    ''' <summary>
    ''' /cgi-bin/get_image.prl?PROCESSING=get_image&amp;PID=&amp;filename=: a JPEG drawn for a listed photo.
    ''' </summary>
    Public Function PhotoImage(strPid As String, strFile As String) As Byte()
        Dim arrP = Photos.FirstOrDefault(Function(r) r(0) = UCase(strPid) And UCase(r(2)) = UCase(strFile))
        If arrP Is Nothing Then Return Nothing
        Dim m = FindMark(arrP(0))
        Using bmp As New Bitmap(320, 240), g As Graphics = Graphics.FromImage(bmp), ms As New MemoryStream, f As New Font(FontFamily.GenericSansSerif, 12)
            g.Clear(Color.LightGray)
            g.DrawString(arrP(0) & "  " & If(m Is Nothing, "", m.DESIGNATION) & vbLf & arrP(2) & vbLf & arrP(1), f, Brushes.Black, 10, 10)
            bmp.Save(ms, ImageFormat.Jpeg)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' /locus/: the marks with their positions, heights and links to their datasheets and photos.
    ''' </summary>
    Public Function LocusPage() As String
        Dim sb As New StringBuilder("<table border=1><tr><th>PID</th><th>Designation</th><th>Latitude</th><th>Longitude</th><th>Height (m)</th><th>Photos</th></tr>" & vbLf)
        For Each m In Marks
            sb.Append("<tr><td><a href=""/cgi-bin/ds_pids.prl?PID1=" & m.PID & """>" & m.PID & "</a></td><td>" & m.DESIGNATION & "</td><td>" &
                m.LAT & "</td><td>" & m.LON & "</td><td>" & m.ELEV & "</td><td><a href=""/cgi-bin/get_image.prl?PROCESSING=list&PID=" &
                m.PID & """>" & Photos.Where(Function(r) r(0) = m.PID).Count() & "</a></td></tr>" & vbLf)
        Next
        Return Page("LOCUS - marks", sb.Append("</table>").ToString())
    End Function

    ''' <summary>
    ''' /project_tracking/surveyproposal: a proposal form whose agency list comes from the agencies table.
    ''' </summary>
    Public Function ProposalPage() As String
        Dim sb As New StringBuilder("<form method=get action=""/project_tracking/surveyproposal"">" & vbLf &
            "Project title: <input name=title><br>" & vbLf & "Agency: <select name=agency>" & vbLf)
        For Each arrA In Agencies
            sb.Append("<option value=""" & arrA(1) & """>" & arrA(1) & " - " & arrA(2) & "</option>" & vbLf)
        Next
        sb.Append("</select><br>" & vbLf & "Description: <textarea name=desc></textarea><br>" & vbLf & "<input type=submit value=Submit></form>")
        Return Page("Survey project proposal", sb.ToString())
    End Function

    ''' <summary>
    ''' /api/ncat/llh?lat=N385012.34561&amp;lon=W0771805.12345&amp;inDatum=NAD27&amp;outDatum=NAD83(2011): the
    ''' position moved from NAD 27 to NAD 83 by the abridged Molodensky formulas (Clarke 1866 to GRS 80,
    ''' shifts -8, 160, 176 m), as {destLatDms, destLonDms} (NCAT2783ForOne).
    ''' </summary>
    Public Function NcatJson(strLat As String, strLon As String) As String
        Const a As Double = 6378206.4, f As Double = 1 / 294.9786982, dx As Double = -8, dy As Double = 160, dz As Double = 176
        Dim da = 6378137 - a, df = 1 / 298.257222101 - f, e2 = 2 * f - f * f
        Dim dblLat = ParseAngle(Need(SplitList(strLat), "lat")(0)) * Math.PI / 180
        Dim dblLon = -Math.Abs(ParseAngle(Need(SplitList(strLon), "lon")(0))) * Math.PI / 180
        Dim sLat = Math.Sin(dblLat), cLat = Math.Cos(dblLat), sLon = Math.Sin(dblLon), cLon = Math.Cos(dblLon)
        Dim Rn = a / Math.Sqrt(1 - e2 * sLat ^ 2), Rm = a * (1 - e2) / (1 - e2 * sLat ^ 2) ^ 1.5
        Dim dLat = (-dx * sLat * cLon - dy * sLat * sLon + dz * cLat + (a * df + f * da) * Math.Sin(2 * dblLat)) / Rm
        Dim dLon = (-dx * sLon + dy * cLon) / (Rn * cLat)
        Return JsonConvert.SerializeObject(New With {.destLatDms = PackedDms(dblLat + dLat, "N", "S", 2),
            .destLonDms = PackedDms(-(dblLon + dLon), "W", "E", 3)})
    End Function

    ''' <summary>An angle in radians as hemisphere + DDMMSS.sssss (DDDMMSS.sssss with three degree digits).</summary>
    Private Function PackedDms(dblRad As Double, strPos As String, strNeg As String, intDeg As Integer) As String
        Dim dblSec = Math.Round(Math.Abs(dblRad) * 180 / Math.PI * 3600, 5)
        Dim intD = Math.Floor(dblSec / 3600), intM = Math.Floor((dblSec - intD * 3600) / 60)
        Return If(dblRad < 0, strNeg, strPos) & intD.ToString(New String("0"c, intDeg)) & intM.ToString("00") &
            (dblSec - intD * 3600 - intM * 60).ToString("00.00000", Globalization.CultureInfo.InvariantCulture)
    End Function

End Module
