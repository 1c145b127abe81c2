' Stand-in for the web service behind Melvolio's "Base URL" setting (Melvolio.ini).
' An HttpListener on http://127.0.0.1:<port>/ that answers every URL the program's reachable jobs
' request, computing each reply from the request and the tables in the data folder (modData).
' Usage: WebService.exe [port (8080)] [data folder (data beside the exe)]

Imports System.Collections.Specialized
Imports System.Threading

Module modProgram

    Sub Main(ByVal args() As String)
        Dim intPort As Integer = 8080
        Dim lsnHttp As New HttpListener

        If args.Length > 0 Then intPort = CInt(args(0))
        DataFolder = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
        LoadData()

        lsnHttp.Prefixes.Add("http://127.0.0.1:" & intPort & "/")
        lsnHttp.Prefixes.Add("http://localhost:" & intPort & "/")
        lsnHttp.Start()
        Console.WriteLine("Web service stand-in on http://127.0.0.1:" & intPort & "/ serving " & Marks.Count & " marks from " & DataFolder)
        Do
            Dim ctx As HttpListenerContext = lsnHttp.GetContext()
            ThreadPool.QueueUserWorkItem(Sub() Answer(ctx))
        Loop
    End Sub

    ''' <summary>
    ''' Routes one request. Paths compare without case; the program upper-cases its base URL but
    ''' keeps the case of the path it appends.
    ''' </summary>
    Private Sub Answer(ctx As HttpListenerContext)
        Dim q As NameValueCollection = ctx.Request.QueryString
        Dim strPath As String = LCase(ctx.Request.Url.AbsolutePath)
        Dim intStatus As Integer = 200
        Dim strType As String = "text/html"
        Dim strReply As String = Nothing
        Dim arrBytes() As Byte = Nothing

        Try
            Select Case strPath
                Case "/"
                    strReply = Page("Web service stand-in", "<p>" & Marks.Count & " marks, " & Lines.Count & " leveling lines.</p>")
                Case "/neighbors41/discreps"
                    strType = "application/json" : strReply = MarkJson(SplitList(q("PIDS")))
                Case "/neighbors41/get_neighbors41"
                    strType = "application/json" : strReply = NeighborJson(q("Lat"), q("Lon"))
                Case "/neighbors41/multi_neighbors"
                    strType = "application/json" : strReply = MultiNeighborJson(SplitList(q("Lat")), SplitList(q("Lon")))
                Case "/retrieveMarkData/bmties".ToLower
                    strReply = BmTies(q("pid"))
                Case "/retrieveMarkData/elev".ToLower
                    strReply = Elevations(SplitList(q("pid")))
                Case "/piddesc/getdesc"
                    strReply = HistoryTable(SplitList(q("PID")))
                Case "/cgi-bin/ds_pids.prl"
                    strType = "text/plain" : strReply = Datasheets(q)
                Case "/cgi-bin/get_contrib.prl"
                    strReply = ContribList()
                Case "/cgi-bin/get_country.prl"
                    strReply = CountryList()
                Case "/get_rilist/rilist"
                    strReply = EquipmentList(SplitList(q("ecode")))
                Case "/get_image/listimages"
                    strType = "application/json" : strReply = PhotoJson(SplitList(q("p")))
                Case "/cgi-bin/get_image.prl"
                    If LCase(q("PROCESSING")) = "get_image" Then
                        arrBytes = PhotoImage(q("PID"), q("filename")) : strType = "image/jpeg"
                    Else
                        strReply = PhotoListPage(q("PID"))
                    End If
                Case "/api/ncat/llh"
                    strType = "application/json" : strReply = NcatJson(q("lat"), q("lon"))
                Case "/locus/"
                    strReply = LocusPage()
                Case "/project_tracking/surveyproposal"
                    strReply = ProposalPage()
                Case Else
                    If strPath.StartsWith("/web/tools/updates/melvolio5/") Then
                        arrBytes = UpdateFile(Mid(ctx.Request.Url.AbsolutePath, 30))
                        If arrBytes IsNot Nothing Then strType = "application/octet-stream"
                    End If
            End Select
            If strReply Is Nothing And arrBytes Is Nothing Then
                intStatus = 404 : strType = "text/html" : strReply = Page("Not found", "<p>No such page.</p>")
            End If
        Catch ex As ArgumentException
            intStatus = 400 : strReply = Page("Bad request", "<p>Missing or bad parameters: " & ex.Message & "</p>")
        End Try

        If arrBytes Is Nothing Then arrBytes = Encoding.UTF8.GetBytes(strReply)
        Console.WriteLine(intStatus & " " & ctx.Request.Url.PathAndQuery)
        With ctx.Response
            .StatusCode = intStatus
            .ContentType = strType
            .ContentLength64 = arrBytes.Length
            .OutputStream.Write(arrBytes, 0, arrBytes.Length)
            .Close()
        End With
    End Sub

    ''' <summary>
    ''' Throws the 400 reply when a required parameter is missing.
    ''' </summary>
    Public Function Need(arrValues() As String, strName As String) As String()
        If arrValues.Length = 0 Then Throw New ArgumentException(strName)
        Return arrValues
    End Function

    Public Function Page(strTitle As String, strBody As String) As String
        Return "<html><head><title>" & strTitle & "</title></head>" & vbLf & "<body><h2>" & strTitle & "</h2>" & vbLf &
            strBody & vbLf & "</body></html>" & vbLf
    End Function

    ''' <summary>
    ''' Served files of WebTools > Update > Program. update.txt is built from the list in the updates
    ''' folder with each file's real length; other names are the files themselves.
    ''' </summary>
    Private Function UpdateFile(strName As String) As Byte()
        Dim strFolder = Path.Combine(DataFolder, "updates")
        Dim sb As New StringBuilder
        If strName = "" Or strName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then Return Nothing
        If LCase(strName) = "update.txt" Then
            For Each arrF In ReadTable("updates/update.txt").Select(Function(r) Split(r(0), ", "))
                sb.Append(arrF(0) & ", " & arrF(1) & ", " & New FileInfo(Path.Combine(strFolder, arrF(0))).Length & ", " & arrF(2) & vbCrLf)
            Next
            Return Encoding.ASCII.GetBytes(sb.ToString())
        End If
        If Not File.Exists(Path.Combine(strFolder, strName)) Then Return Nothing
        Return File.ReadAllBytes(Path.Combine(strFolder, strName))
    End Function

End Module
