Imports System.Net
Imports Newtonsoft.Json
Imports System.IO

Partial Module modIntData

    ''' <summary>
    ''' Fills photo URLs (close-up and horizon, in page order), recovery records and DMS latitude
    ''' and longitude from the datasheet page for strPid. ErrMsg is set on a download failure or an
    ''' invalid PID.
    ''' </summary>
    Public Sub GetOPUSPhotoData(strPid As String, ByRef arrPhotoList() As String, ByRef arrRecovery() As String, ByRef strLat As String, ByRef strLon As String, ByRef ErrMsg As String)

        ' Purpose: Search for OPUS data for provided PID
        ' Search web page of
        ' 1) Recovery Note,
        ' 2) PID
        ' 3) desig
        ' 4) Format photo names
        ' 5) Download photo names from
        ' href="getimage?imgType=close-up
        ' href="getimage?imgType=horizon

        ' Initialize variables.
        Dim arrWebPg() As String
        Dim ts As Date
        Dim k As Integer, hKnt As Integer
        Dim j As Integer
        Dim strMarkCond As String = ""
        Dim strPhotoDate As String = ""
        Dim strInstruc As String = ""
        Dim strPhotoToGet As String = ""
        Dim strRemoteFileName As String = ""
        Dim strFormatPhotoName As String = ""
        Dim dblLat As Double
        Dim dblLon As Double
        Dim strPhotoName As String = ""

        ' parsed website at
        ' https://www.ngs.noaa.gov/OPUS/getDatasheet.jsp?PID=AJ1087

        ' Initialize variables.
        Dim strWebPg As String = "https://www.ngs.noaa.gov/OPUS/getDatasheet.jsp?PID=" & strPid
        Dim strOPUSData As String = ""

        ' Download OPUS page from webpage
        ReDim arrRecovery(0)
        ' arrRecovery is reset before the download but arrPhotoList only after it succeeds. On a
        ' download error arrPhotoList keeps whatever the caller passed.
        GetIntData(strWebPg, strOPUSData, gblTimeOut, PageType.htm, ErrMsg)
        If ErrMsg <> "" Then
            Exit Sub
        End If

        ' Parse webpage
        ReDim arrPhotoList(0)

        ' Carriage returns are dropped before splitting on line feeds, so CRLF and LF pages split
        ' the same way.
        strOPUSData = Replace(strOPUSData, vbCr, "")
        arrWebPg = Split(strOPUSData, vbLf)
        For k = LBound(arrWebPg) To UBound(arrWebPg)

            ' Remove tabs added with teststream parsing
            arrWebPg(k) = Replace(arrWebPg(k), vbTab, "")
            arrWebPg(k) = Trim(arrWebPg(k))

            ' An invalid PID stops parsing and keeps whatever was collected so far.
            If Left(arrWebPg(k), 11) = "INVALID PID" Then
                ErrMsg = "No OPUS solution found!"
                Exit For
            End If

            ' Condition and photo date are read a fixed two and twelve lines below this marker, so
            ' the page must keep those offsets. A page that ends sooner raises an index error.
            If InStr(arrWebPg(k), "<b>Mark Condition:</b>") > 0 Then
                ' hKnt is never advanced, so arrRecovery keeps one entry and each later recovery
                ' note replaces the earlier one.
                ReDim Preserve arrRecovery(hKnt)
                strMarkCond = RemoveHtmlCodes(arrWebPg(k + 2))
                strPhotoDate = RemoveHtmlCodes(arrWebPg(k + 12))
                ' An ISO timestamp such as 2021-03-04T15:20:00Z becomes "2021-03-04 15:20:00 " so
                ' it can be checked and parsed. It is kept as yyyyMMdd, e.g. 20210304, or as empty
                ' if invalid.
                strPhotoDate = Replace(strPhotoDate, "T", " ")
                strPhotoDate = Replace(strPhotoDate, "Z", " ")
                If isValidDate(strPhotoDate) Then
                    ts = CDate(strPhotoDate)
                    strPhotoDate = Format(ts, "yyyyMMdd")
                Else
                    strPhotoDate = ""
                End If
            End If

            If InStr(arrWebPg(k), "var emailPre = ") > 0 Then
                strInstruc = Trim(arrWebPg(k))
                ' Position 16 skips the 15-character "var emailPre = " prefix. Periods become
                ' spaces and the text is upper-cased.
                strInstruc = Mid(strInstruc, 16)
                strInstruc = Replace(strInstruc, """", "")
                strInstruc = Replace(strInstruc, ";", "")
                strInstruc = Replace(strInstruc, ".", " ")
                strInstruc = UCase(strInstruc)
                ReDim Preserve arrRecovery(hKnt)
                ' Each record is "date|condition|instructions", using the date and condition from
                ' the latest Mark Condition block above it.
                arrRecovery(hKnt) = strPhotoDate & "|" & strMarkCond & "|" & strInstruc
            End If


            If InStr(arrWebPg(k), "var designation =") > 0 Then
                ' Position 19 skips the 18-character "var designation = " prefix. The closing
                ' quote and semicolon are removed next.
                strFormatPhotoName = Mid(arrWebPg(k), 19)
                strFormatPhotoName = Replace(strFormatPhotoName, """;", "")
            End If

            If InStr(arrWebPg(k), "( latCheck > 0 )") > 0 Then
                strLat = arrWebPg(k + 2)
                strLat = Trim(strLat)
                strLat = Replace(strLat, "lat = ", "")
                strLat = Replace(strLat, ";", "")
                dblLat = Val(strLat)

                strLon = arrWebPg(k + 3)
                strLon = Trim(strLon)
                strLon = Replace(strLon, "lon = ", "")
                strLon = Replace(strLon, ";", "")
                dblLon = Val(strLon)

                ' The page gives longitude as an eastward angle from 0 to 360. Subtracting it from
                ' 360 gives a positive west longitude, so 275.5 becomes 84.5.
                dblLon = 360 - dblLon
                DegToDMS(dblLat, strLat, DegType.Lat, 5, True, False)
                DegToDMS(dblLon, strLon, DegType.Lat, 5, True, True)
            End If

            If InStr(arrWebPg(k), "<a href=""getimage?imgType=close-up") > 0 Then
                strRemoteFileName = Mid(arrWebPg(k), InStr(arrWebPg(k), "ts=") + 3)
                strRemoteFileName = Left(strRemoteFileName, InStr(strRemoteFileName, """") - 1)
                strPhotoToGet = "https://www.ngs.noaa.gov/OPUS/getimage?imgType=close-up" & "&pid=" & strPid & "&ts=" & strRemoteFileName
                strPhotoName = strPid & "-" & strFormatPhotoName & "-1-" & strPhotoDate & ".jpg"
                ReDim Preserve arrPhotoList(j)
                arrPhotoList(j) = strPhotoToGet
                j = j + 1
            End If

            If InStr(arrWebPg(k), "<a href=""getimage?imgType=horizon") > 0 Then
                ' The ts value is the one captured from the most recent close-up link, so this
                ' request depends on a close-up line having come before it.
                strPhotoToGet = "https://www.ngs.noaa.gov/OPUS/getimage?imgType=horizon" & "&pid=" & strPid & "&ts=" & strRemoteFileName
                strPhotoName = strPid & strFormatPhotoName & "3" & strPhotoDate
                ReDim Preserve arrPhotoList(j)
                arrPhotoList(j) = strPhotoToGet
                j = j + 1
            End If

        Next

    End Sub

    Public Sub GetGeoid(strLatDMS As String, strLonDMS As String, ByRef strGeoidht As String)

        ' Purpose: Obtain server geoid height and parse msg for geoid height given lat & lon
        Dim ErrMsg As String = ""

        Dim strGeoidData As String
        Dim strRequest As String = ""
        Dim dataFromJson As Object

        ' The N and W prefixes are fixed, so the DMS inputs must be unsigned values for a point
        ' that is north and west.
        strRequest = "https://geodesy.noaa.gov/api/geoid/ght?lat=N" & strLatDMS & "&lon=W" & strLonDMS
        strGeoidData = ""

        ' Download data
        GetIntData(strRequest, strGeoidData, gblTimeOut, PageType.Txt, ErrMsg)

        Dim searchResults = JsonConvert.DeserializeObject(Of clsGeoidData)(strGeoidData)
        dataFromJson = (searchResults)
        strGeoidht = dataFromJson.geoidHeight

    End Sub

    Public Sub GetCORSDataSheet(strCORSID As String, ByRef strDataSheet As String, ByRef ErrMsg As String)
        '
        ' Purpose: Obtain Cors data sheet
        Dim strPath As String = ""

        'Construct web portion of URL
        strPath = modWriteDesc.BaseUrl & "/cgi-bin/ds_cors.prl?CorsSelected=|" & strCORSID & "&CorsTypeSelected=Arp"

        GetIntData(strPath, strDataSheet, gblTimeOut, PageType.Txt, ErrMsg)
        ' On error the sheet is cleared, so no partial page reaches the caller.
        If ErrMsg <> "" Then
            strDataSheet = ""
            Exit Sub
        End If

    End Sub

    Public Sub GetCORSAccuracies(strCORSID As String)
        '
        ' Purpose: Obtain accuracies from each CORS station
        '
        ' Form https://beta.ngs.noaa.gov/cgi-cors/CorsSidebarSelect.prl?site=murf&option=Time%20Series%20(short-term)
        ' Select link to generate page https://beta.ngs.noaa.gov/GEOID/scripts/plot.shtml?url_yes=https%3A%2F%2Fbeta.ngs.noaa.gov&nFile=645275.DAT&ftime=time.ithk.krig&ftitle=MURF+IGS14TC02+Kriging+Vertical+Time+Series
        Dim strPath As String = ""

        'Construct web portion of URL
        strPath = modWriteDesc.BaseUrl & "/cgi-cors/CorsSidebarSelect.prl?site=" & strCORSID & "&option=Time%20Series%20(short-term)"

    End Sub

    Public Sub GeoCode(strStreetAddress As String, ByRef x As String, ByRef y As String, ByRef ErrMsg As String)
        '
        ' Purpose:  Converts street address into coordinates providing "address matches"
        '           Located at "https://developers.arcgis.com/rest/geocode/api-reference/geocoding-find-address-candidates.htm"
        '           Will switch to ESRI's API
        ' Search "SingleLine=" for address between spaces are % plus added address between spaces as plus sign ("+")

        Dim i As Integer
        Dim strNorthing As String = """x"" "
        Dim strData As String
        Dim strAry() As String
        Dim strRequest As String = ""

        ' Download data
        ReDim strAry(0)
        ErrMsg = ""
        ' Only spaces are encoded, and the rest of the address goes into the query as typed.
        strStreetAddress = Replace(strStreetAddress, " ", "%20")

        '--Construct web portion of URL
        strRequest = "https://geocode-api.arcgis.com/arcgis/rest/services/World/GeocodeServer/findAddressCandidates?f=pjson&SingleLine="
        strRequest = strRequest & strStreetAddress
        strData = ""
        GetIntData(strRequest, strData, gblTimeOut, PageType.Txt, ErrMsg)
        strAry = Split(strData, vbLf)

        '--Parse input
        If UBound(strAry) > 0 Then
            For i = LBound(strAry) To UBound(strAry)
                strAry(i) = LTrim(strAry(i))
                If Left(strAry(i), 5) = strNorthing Then
                    x = Mid(strAry(i), 6)
                    x = Replace(x, ",", "")
                    ' y is read from the line right after x, which relies on the pretty-printed
                    ' reply keeping them adjacent.
                    strAry(i + 1) = LTrim(strAry(i + 1))
                    y = Mid(strAry(i + 1), 6)
                    Exit For
                End If
            Next i
        Else
            ErrMsg = "No data returned - Check input format"
            x = ""
            y = ""
        End If

    End Sub

    Public Sub ReverseGeoCode(dblPhiRad As Double, dblLamRad As Double, strOutputType As String, strFeatureTypes As String, ByRef strData As String, ByRef ErrMsg As String)
        '
        ' Purpose:  Determine address given latlon (in radians)
        '
        ' Example: https://geocode-api.arcgis.com/arcgis/rest/services/World/GeocodeServer/reverseGeocode?f=pjson&langCode=EN&location=%7B%22x%22%3A-84.307521%2C%22y%22%3A31.564873%2C%22spatialReference%22%3A%7B%22wkid%22%3A4326%7D%7D

        Dim strAPI As String
        Dim strLat As String
        Dim strLon As String
        strAPI = "http://geocode.arcgis.com/arcgis/rest/services/World/GeocodeServer/reverseGeocode?"

        ' Converts radians to decimal degrees, e.g. 0.5 gives about 28.6479.
        strLat = (dblPhiRad / Math.PI * 180).ToString
        strLon = (dblLamRad / Math.PI * 180).ToString

        If strFeatureTypes = "" Then
            strFeatureTypes = "StreetAddress"
        End If
        If strOutputType = "" Then
            strOutputType = "pjson"
        End If
        ' Longitude comes before latitude, in x,y order. strFeatureTypes is appended as given.
        strAPI = strAPI & "f=" & strOutputType & "&" & strFeatureTypes & "&location=" & strLon & "," & strLat

        strData = ""

        ' Uses a fixed timeout of 5 rather than gblTimeOut.
        GetIntData(strAPI, strData, 5, 0, ErrMsg)

    End Sub

    Public Function MagneticDeclination(dblLat As Double, dblLon As Double) As Double
        '
        ' Purpose: Compute magnetic declination
        ' The page is https://www.ngdc.noaa.gov/geomag-web/calculators/calculateDeclination?lat1=47&lon1=-100&key=GEOMAG_API_KEY&resultFormat=csv

        Dim strAry() As String
        Dim strRequest As String = "https://www.ngdc.noaa.gov/geomag-web/calculators/calculateDeclination?"
        Dim strData As String = ""
        Dim ErrMsg As String = ""

        'Construct web portion of URL
        strRequest = strRequest & "lat1=" & dblLat.ToString & "&lon1=" & dblLon.ToString & "&key=GEOMAG_API_KEY&resultFormat=csv"

        GetIntData(strRequest, strData, 5, 0, ErrMsg)
        If ErrMsg <> "" Then
            ' A failed download returns 0, which cannot be told apart from a real declination of
            ' zero.
            MagneticDeclination = 0
            Exit Function
        End If

        strAry = Split(strData, vbLf)
        ' The result is taken from the fifth comma-separated field of the fifteenth line of the
        ' CSV reply. A shorter reply raises an index error.
        strAry = Split(strAry(14), ",")
        MagneticDeclination = Val(strAry(4))

    End Function

    Public Sub ParseHTMLCorsWebPage(ByRef strHTML As String, ByRef strState As String, ByRef arrCORSID() As String, ByRef ErrMsg As String)
        '
        ' Purpose: Parse HTML for Cors ID
        '
        ' Check line for state desired
        Dim i As Integer, hKnt As Integer
        Dim strAry() As String
        ' Starting at -1 makes the first match fill index 0. With no match, arrCORSID keeps one
        ' empty element and ErrMsg is still empty.
        hKnt = -1

        ReDim arrCORSID(0)
        strAry = Split(strHTML, vbLf)
        For i = LBound(strAry) To UBound(strAry)
            ' Find lines with correct state
            If Mid(strAry(i), 5, 2) = strState Then
                ' Obtain last field of record (Starting epoch date)
                ' null is visible as long as date of NULL are used as epochs
                If Mid(strAry(i), 95, 4) = "NULL" Then
                    hKnt = hKnt + 1
                    ReDim Preserve arrCORSID(hKnt)
                    arrCORSID(hKnt) = Mid(strAry(i), 74, 4)
                End If
            End If
        Next
        ErrMsg = ""

    End Sub

    Public Sub ParseHTMLPidList(ByRef strHTML As String, ByRef arrPidList() As String, ByRef ErrMsg As String)

        ' Purpose: Parse list for PIDS given state and desig
        Dim i As Integer, hKnt As Integer
        Dim tAry() As String
        hKnt = -1

        ' Check if valid
        If InStr(1, strHTML, "No Stations Found.") > 0 Then
            ErrMsg = "No Stations Found."
            Exit Sub
        End If

        tAry = Split(strHTML, vbLf)
        For i = LBound(tAry) To UBound(tAry)
            ' Only rows that begin with "|" and have "." in column 4 are list records. All
            ' positions are 1-based.
            If Left(tAry(i), 1) = "|" And Mid(tAry(i), 4, 1) = "." Then
                hKnt = hKnt + 1
                ReDim Preserve arrPidList(hKnt)
                If Mid(tAry(i), 26, 1) = "4" Then
                    Mid(tAry(i), 26, 1) = "3"
                End If
                ' Whichever column holds the decimal point, each branch blanks through column 54
                ' and column 69, so the fields that follow stay in place. Column 26 is then set to
                ' ".".
                If Mid(tAry(i), 50, 1) = "." Then
                    Mid(tAry(i), 49, 6) = Space(6)
                    Mid(tAry(i), 64, 6) = Space(6)
                    Mid(tAry(i), 26, 1) = "."
                ElseIf Mid(tAry(i), 51, 1) = "." Then
                    Mid(tAry(i), 51, 4) = Space(4)
                    Mid(tAry(i), 66, 4) = Space(4)
                    Mid(tAry(i), 26, 1) = "."
                ElseIf Mid(tAry(i), 52, 1) = "." Then
                    Mid(tAry(i), 52, 3) = Space(3)
                    Mid(tAry(i), 67, 3) = Space(3)
                    Mid(tAry(i), 26, 1) = "."
                End If
                arrPidList(hKnt) = tAry(i)
            End If
        Next
        ' On "No Stations Found." the sub has already exited, leaving arrPidList as passed.
        If hKnt = -1 Then
            ErrMsg = "No marks found"
        Else
            ErrMsg = ""
        End If

    End Sub

    Public Sub ParseHTMLAllMks(ByRef strHTML As String, ByRef arrPidList() As String, ByRef ErrMsg As String)
        '
        ' Purpose: Parse list for PIDS given state and desig
        '
        ' Check if valid
        If InStr(1, strHTML, "No Stations Found.") > 0 Then
            ErrMsg = "No Stations Found."
            Exit Sub
        End If

        Dim i As Integer
        Dim hKnt As Integer = -1
        Dim tAry() As String
        Dim tStr() As String

        ' Cleared so no earlier entries survive. If no row matches, it stays Nothing rather than
        ' holding one empty element. On "No Stations Found." it is left as passed.
        arrPidList = Nothing
        ' strHTML is ByRef, so the caller's text is changed too. Upper-casing first lets
        ' lower-case tags match. Row tags become "!" and cell tags become "|" before the other
        ' tags are removed, so the boundaries survive. Cell text containing either character would
        ' split wrongly.
        strHTML = UCase(strHTML)
        strHTML = Replace(strHTML, "<TR>", "!")
        strHTML = Replace(strHTML, "<TD>", "|")
        strHTML = RemoveHtmlCodes(strHTML)
        tStr = Split(strHTML, "!")
        ' Part 0 is the text before the first row and is skipped.
        For i = 1 To UBound(tStr)
            tAry = Split(tStr(i), "|")
            ' Three different formats based on and dates provided
            If UBound(tAry) = 6 Then
                hKnt = hKnt + 1
                ReDim Preserve arrPidList(hKnt)
                arrPidList(hKnt) = "|....|" & tAry(2) & "|....|......|7..|...........|" & Fmt3(tAry(4), 13) & "|" & Fmt3(tAry(5), 14) & "|....| |" & _
                  Fmt3(tAry(3), 50) & "|  |  |" & Space(50) & "|" & Space(10) & "|" & Space(6) & "|" & tAry(6)
            ElseIf UBound(tAry) = 8 Then
                hKnt = hKnt + 1
                ReDim Preserve arrPidList(hKnt)
                arrPidList(hKnt) = "|....|" & tAry(1) & "|....|......|5..|...........|" & Fmt3(tAry(3), 13) & "|" & Fmt3(tAry(4), 14) & _
                   "|....|" & Fmt3(tAry(8), 1) & "|" & Fmt3(tAry(2), 50) & "|" & Fmt3(tAry(5), 2) & "|" & Fmt3(tAry(6), 2) & "|" & _
                   Fmt3(tAry(7), 50) & "|"
            ElseIf UBound(tAry) = 16 Then
                hKnt = hKnt + 1
                ReDim Preserve arrPidList(hKnt)
                arrPidList(hKnt) = "|....|" & tAry(1) & "|....|......|5..|...........|" & Fmt3(tAry(15), 13) & "|" & Fmt3(tAry(16), 14) & "|....|" & _
                   "" & Fmt3(tAry(9), 1) & "|" & Fmt3(tAry(4), 50) & "|" & Fmt3(tAry(7), 2) & "|" & Fmt3(tAry(8), 2) & "|" & _
                   Fmt3(tAry(4), 50) & "|"
            End If
        Next
        If hKnt = -1 Then
            ErrMsg = "No marks found!"
        Else
            SortStringList(arrPidList, 78)
            ErrMsg = ""
        End If

    End Sub

    Public Sub ParsehtmlPhotoData(strWebPage As String, ByRef arrPhotoData() As String)

        ' Purpose: Parse list for PIDS given state and desig
        Dim i As Integer
        Dim tStr As String = ""
        Dim ary() As String

        strWebPage = Replace(strWebPage, vbCr, "")
        ary = Split(strWebPage, vbLf)
        For i = LBound(ary) To UBound(ary)
            ary(i) = Trim(ary(i))
            If ary(i) = "" Then
                GoTo NextZ
            End If
            If Left(ary(i), 4) = "<td>" Then
                ' The caller must pass an allocated array. If it holds a single empty element,
                ' results start at index 1.
                ReDim Preserve arrPhotoData(UBound(arrPhotoData) + 1)
                tStr = Mid(ary(i), 5)
                ' A line such as "<td>A<td>B" becomes "A|B".
                tStr = Replace(tStr, "<td>", "|")
                arrPhotoData(UBound(arrPhotoData)) = tStr

            End If
NextZ:
        Next


    End Sub

    Public Function LocalIPAddress() As String
        '
        ' Purpose: Use to obtain a computer's private IP
        '
        Dim strHostName As String
        Dim strIPAddress As String
        Dim ip As System.Net.IPAddress

        strIPAddress = ""
        strHostName = System.Net.Dns.GetHostName()
        For Each ip In System.Net.Dns.GetHostEntry(strHostName).AddressList
            ' Takes the first IPv4 address of the host entry, and returns an empty string if there
            ' is none.
            If ip.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                strIPAddress = ip.ToString
                Exit For
            End If
        Next
        LocalIPAddress = strIPAddress

    End Function
    Public Function InternetIPAddress() As String
        '
        ' Purpose: Use to obtain a computer's public IP
        '
        Dim wcClient As New System.Net.WebClient()
        Dim objDataStream As Stream
        Dim objReader As StreamReader
        Dim strResponse As String


        wcClient.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR1.0.3705;)")

        Dim Proxy As System.Net.IWebProxy
        Dim strURL As String = "http://checkip.dyndns.org/"

        Proxy = System.Net.WebRequest.GetSystemWebProxy
        ' Goes through the system proxy with the current user's network credentials.
        Proxy.Credentials = CredentialCache.DefaultNetworkCredentials
        wcClient.Proxy = Proxy

        'Downloads the requested resource as a stream.
        'The stream will be assigned to the objDataStream
        Try
            objDataStream = wcClient.OpenRead(strURL)
            objReader = New StreamReader(objDataStream)
            strResponse = objReader.ReadToEnd()

            'Close reader and stream.
            objDataStream.Close()
            objReader.Close()
        Catch ex As Exception
            ' On any failure the exception message is returned in place of an address, so callers
            ' must check the text.
            InternetIPAddress = ex.Message
            Exit Function
        End Try

        ' Remove the remaining HTML
        strResponse = strResponse.Replace("<html><head><title>Current IP Check</title></head><body>", "").Replace("</body></html>", "").ToString()
        strResponse = strResponse.Replace("Current IP Address ", "")
        strResponse = strResponse.Replace(vbCrLf, "")
        InternetIPAddress = strResponse
    End Function

    Public Function ScanIDB(arrPids() As String) As String
        '
        ' Purpose: Pull information from IDB if exist.
        'Process
        '-Determine if COF/COE  exists   exggeoid99, Geoid 12A
        '-Records do not contain the T flag.
        '-Records contain UNK.
        '-Spatial reference can be derived.
        '-Records do not contain the E, Q, G, Y, and/or S flags.
        '-Records do not contain Elliposid height obtained by OPUS solution.
        '-Records do not contain WAAS, AGPS, or/and AndroidGPS recovered.
        '-Record are not MSL marks. VEBD/VEBC HTCT=S3607,S3608,H591,H596,H592,H595,H643,H632,H640,H634,H639,H594

        Dim arrResults() As String
        Dim i As Integer
        Dim t As String = ""
        Dim s As String = ""
        Dim strPID As String
        Dim strOptions As String

        Dim strPath As String = ""
        ' PIDs are joined with no separator.
        strPID = Join(arrPids, "")

        ' Build request string
        strPath = "https://ngsweb.ngs.noaa.gov/cgi-bin/scan_idb_pid.prl?PidsSelected=" & strPID

        GetIntData(strPath, s, 30, 0, t)
        ' An error message is returned in place of results, so callers cannot tell the two apart
        ' by type.
        If t <> "" Then
            ScanIDB = t
            Exit Function
        End If

        ' Determine if characters (if any) need to be removed an parse results
        If InStr(s, vbCr) > 0 Then
            s = Replace(s, vbCr, "")
        End If
        arrResults = Split(s, vbLf)

        ' Remove
        For i = LBound(arrResults) To UBound(arrResults)
            ' Do not include (" *** return,) and " Elapsed"
            Select Case Left(arrResults(i), 1)
                Case " "
                    If Left(arrResults(i), 8) = " *** ret" Or Left(arrResults(i), 8) = " Elapsed" Then
                        arrResults(i) = ""
                    End If
                Case "1"
                Case Else
                    arrResults(i) = ""
            End Select
        Next i

        ' Correct Linefeeds
        RemDupsAndBlanksInArray(arrResults, False, False)
        strOptions = Join(arrResults, vbCrLf)
        strOptions = RemoveHyperlink(strOptions)

        ScanIDB = strOptions

    End Function


    Public Function IsValidPhotoLoader() As Boolean
        '
        ' Purpose: Verify person doing deletion
        ' User is added into list here

        ' Declare variables
        Dim strUserName As String
        Dim Idx As Integer

        ' Initialize variables
        strUserName = ""

        ' Obtain name of the current user
        strUserName = My.User.Name

        ' Only the part after the last backslash is compared, so the account's domain is ignored.
        Idx = InStrRev(strUserName, "\")
        If Idx > 0 Then
            strUserName = Mid(strUserName, Idx + 1)
        End If

        Select Case strUserName
            Case "Alex.Sample"
                IsValidPhotoLoader = True
            Case "Jordan.Example"
                IsValidPhotoLoader = True
            Case "Casey.Demo"
                IsValidPhotoLoader = True
            Case "Morgan.Test"
                IsValidPhotoLoader = True
            Case "Riley.Placeholder"
                IsValidPhotoLoader = True
            Case "Taylor.Fictive"
                IsValidPhotoLoader = True
            Case "Jamie.Sample"
                IsValidPhotoLoader = True
            Case "Drew.Example"
                IsValidPhotoLoader = True
            Case Else
                IsValidPhotoLoader = False
        End Select


    End Function

    Public Sub DelPhotoOnServer(strPID As String, strPhotoName As String, ByRef strResult As String, ByRef ErrMsg As String)
        '
        ' Purpose: Delete photo on photo uploader given server address
        ' p = PID, n = photoname.ext, c = access code, un = username, v = version - system used

        Dim strURL As String
        Dim strUserName As String

        strUserName = GetUserName()
        ' Permission is checked locally before any request is sent.
        If IsValidPhotoLoader() Then
            ' Only the file name is sent, and any folder part of the path is dropped.
            strPhotoName = Path.GetFileName(strPhotoName)
            strURL = "https://ngsweb.ngs.noaa.gov/ImageTools/DeleteImage?p=" & strPID & "&n=" & strPhotoName & "&c=PHOTO_DELETE_CODE&un=" & strUserName & "&v=3.4"
            GetIntData(strURL, strResult, gblTimeOut, 0, ErrMsg)
            strResult = Replace(strResult, vbLf, "")
            ' Both spellings of the success reply count as success. A missing image passes the
            ' server text back in ErrMsg, separate from the generic failure message.
            If strResult = "Success" Or strResult = "Sucess" Then
                '-- do nothing Successful
            ElseIf InStr(strResult, "image doesn't exist") > 0 Then
                '-- Photo was not found on photo loader
                ErrMsg = strResult
            Else
                ErrMsg = "Unable to delete (" & strPhotoName & ") from server!"
                Exit Sub
            End If
        Else
            ErrMsg = "You don't have permission to delete a photo!"
            Exit Sub
        End If

    End Sub


End Module
