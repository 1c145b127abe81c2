' Fetches survey-mark data from the web service at BaseUrl through GetIntData and turns the JSON
' or HTML replies into pipe-delimited strings in ByRef arrays. The batch routines walk the input
' array 100 entries at a time. Each sends the non-blank entries of a batch in one request, adds
' 100 to a running offset, and updates the progress bar and status bar on frmMain. The neighbor
' batch routines retry after "null" or "Unable to connect" errors with growing waits, calling
' Application.DoEvents so the form stays responsive. RemoveHtmlCodes and RemoveHyperlink strip
' markup from the HTML replies.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Configuration
Imports Newtonsoft.Json

Partial Module modIntData
  ''' <summary>
  ''' Fills arrNbrs with one line per neighbor returned for a single position. blnPidListFormat
  ''' picks a fixed dotted layout with no distance; otherwise blnGetUID picks a UID layout, and the
  ''' default layout carries distance and azimuth. If the download sets ErrMsg, arrNbrs is left as
  ''' it was.
  ''' </summary>
  Public Sub GetNeighborJSON(ByVal strLat As String, ByVal strLon As String, ByRef arrNbrs As String(), ByVal intTimeOut As Integer, ByRef ErrMsg As String, Optional ByVal blnIncPosition As Boolean = False, Optional ByVal blnPidListFormat As Boolean = False, Optional ByVal blnGetUID As Boolean = False, Optional blnSortByDist As Boolean = False)
    'Created:       10/17/2023
    'Purpose: Get up to 100 nearest neighbors of a mark
    '       All function parameters except strLat, strLon, arrNbrs, intTimeOut, and ErrMsg are optional.
    '       Lat and lon arguments can be in either ddmmss.sss or decimal format.
    Dim strDistAz As String, intLoopCtr As Short, dblLatRad As Double, dblLonRad As Double
    Dim strNbrData As String
    Dim Json As String
    Dim neighbors As List(Of clsNeighbor41)
    Dim dblDist As Double, dblBkAz As Double, dblAz As Double
    Dim dblNbrLat As Double, dblNbrLon As Double
    ' The search point is converted once and reused as the start point of every inverse below.
    dblLatRad = DMSToRad(strLat) : dblLonRad = DMSToRad(strLon)

    strDistAz = ""
    strNbrData = ""
    Json = BaseUrl & "/neighbors41/get_neighbors41?Lat=" & strLat & "&Lon=" & strLon & "&output=json"
    ' GetIntData reports failure only through ErrMsg, so the check on the next line is the only
    ' guard before parsing.
    GetIntData(Json, strNbrData, intTimeOut, 3, ErrMsg)
    If ErrMsg <> "" Then Exit Sub

    ' Deserialize the JSON string into a list of neighbor objects
    neighbors = JsonConvert.DeserializeObject(Of List(Of clsNeighbor41))(strNbrData)
    intLoopCtr = 0
    For Each neighbor As clsNeighbor41 In neighbors
      ' The array grows by one slot per neighbor, so its final upper bound is the neighbor count
      ' minus one, whatever size it had on entry.
      ReDim Preserve arrNbrs(intLoopCtr)
      If blnPidListFormat Then
        ' This layout leaves its dotted placeholder fields and the 10-space field as fixed text
        ' and computes no distance.
        arrNbrs(intLoopCtr) = "|....|" & neighbor.PID & "|" & Fmt3(neighbor.Date_Set, 4) & "|" & Fmt3(neighbor.Set_By, 6) & "|5..|...........|" & _
                  Fmt3(neighbor.Latitude, 13) & "|" & Fmt3(neighbor.Longitude, 14) & "|....|" & neighbor.Condition & "|" & Fmt3(neighbor.Designation, 50) & "|" & _
                  Fmt3(neighbor.Mark_Code, 2) & "|" & Fmt5(neighbor.Setting, 2) & "|" & Fmt3(neighbor.Stamping, 50) & "|" & Space(10) & "|" & _
                  neighbor.VM_NO
      Else
        ' The first character of each stored neighbor coordinate is skipped before conversion.
        dblNbrLat = DMSToRad(Mid(neighbor.Latitude, 2))
        dblNbrLon = DMSToRad(Mid(neighbor.Longitude, 2))
        ' Both longitudes are negated, so the same sign change applies to each end of the line.
        ' Any error GeoInv2 writes into ErrMsg is not checked inside this loop.
        GeoInv2(dblLatRad, -dblLonRad, dblNbrLat, -dblNbrLon, dblAz, dblBkAz, dblDist, ErrMsg)
        RadToDMS(dblAz, strDistAz, 3, 0, False, True)
        ' Below 1 distance unit the neighbor sits on the search point, where an azimuth has no
        ' meaning, so a zero azimuth is shown instead.
        If dblDist < 1 Then strDistAz = "000-00-00"
        If blnGetUID Then
          arrNbrs(intLoopCtr) = Fmt3(neighbor.PID, 6) & "|" & Fmt3(neighbor.VM_NO, 6) & "|" & neighbor.UID & "|" & _
                Fmt3(neighbor.Designation, 30) & "|" & Fmt3(neighbor.Set_By, 6) & "|" & Fmt3(neighbor.Date_Set, 8) & "|" & Fmt3(neighbor.Mark_Code, 2) & "|" & Fmt3(neighbor.Setting, 2) & "|" & _
                Fmt3(neighbor.Condition, 1) & "|" & Fmt3(neighbor.Rec_By, 6) & "|" & Fmt3(neighbor.Rec_Date, 8) & "|" & Fmt3(neighbor.State, 2) & "|" & Fmt3(neighbor.County, 3) & "|" & Fmt3(neighbor.Stamping, 30)
        Else
          ' dblDist is divided by 1000 and shown with three decimals, so 2500 is written as 2.500.
          arrNbrs(intLoopCtr) = Fmt3(neighbor.PID, 6) & "|" & Fmt(dblDist / 1000, "0.000") & "|" & Fmt3(strDistAz, 9) & "|" & _
                Fmt3(neighbor.Designation, 30) & "|" & Fmt3(neighbor.Set_By, 6) & "|" & Fmt3(neighbor.Date_Set, 8) & "|" & Fmt3(neighbor.Mark_Code, 2) & "|" & Fmt3(neighbor.Setting, 2) & "|" & _
                Fmt3(neighbor.Condition, 1) & "|" & Fmt3(neighbor.Rec_By, 6) & "|" & Fmt3(neighbor.Rec_Date, 8) & "|" & Fmt3(neighbor.State, 2) & "|" & Fmt3(neighbor.County, 3) & "|" & Fmt3(neighbor.Stamping, 30)
        End If
        ' The position is appended to both the UID and the distance layouts, never to the PID-list
        ' layout.
        If blnIncPosition Then arrNbrs(intLoopCtr) &= "|" & Fmt3(neighbor.Latitude, 13) & "|" & Fmt3(neighbor.Longitude, 14)
      End If
      intLoopCtr += 1
    Next
    ' In the distance layout the 6-character PID and a bar fill characters 1 to 7, so the distance
    ' text begins at character 8, the number passed below.
    If blnSortByDist And Not blnPidListFormat Then
      If blnGetUID Then
        SortStringList(arrNbrs, 24)
      Else
        SortStringList(arrNbrs, 8)
      End If
    End If
  End Sub
    ''' <summary>
    ''' Sends batches of up to 100 positions to multi_neighbors, joins all HTML replies into
    ''' strData, and then deals the table rows out to arrNbrs. arrNbrs is not resized here, so the
    ''' caller must size it.
    ''' </summary>
    Public Sub OldGetNeighborsForAll(ByRef arrLat() As String, ByRef arrLon() As String, ByRef arrNbrs() As String, ByRef ErrMsg As String, Optional ByVal blnChangePB As Boolean = True)
        'Created:       09/11/2002
        'Last Revised:  02/28/2019
        'Purpose: Get up to 1000 nearest neighbors of all marks
        '       blnChangePB = True will change the value of the progress bar, otherwise not.
        Dim strData As String = "", strMultiData As String = "", strLatList As String, strLonList As String
        Dim strLatLon As String, intCtr As Integer, intPtCtr As Integer
        Dim intPidCtr As Integer
        Dim intLPid As Int32, i As Integer

        intLPid = 0
        ' There can be at most 1000 batches of 100 positions each.
        For intCtr = 1 To 1000
            strLatList = "" : strLonList = ""
            strLatLon = BaseUrl & "/neighbors41/multi_neighbors?Lat="
            'Create string containing up to 100 lat,lons from arrays
            For intPtCtr = 0 To 99
                ' Blank latitudes are skipped but still count toward the 100 slots, so a batch may
                ' send fewer positions.
                If Trim(arrLat(intPtCtr + intLPid)) <> "" Then strLatList = strLatList & arrLat(intPtCtr + intLPid) & "," : strLonList = strLonList & arrLon(intPtCtr + intLPid) & ","
                intPidCtr = intPtCtr
                If intPidCtr + intLPid = UBound(arrLat) Then Exit For
            Next intPtCtr
            ' One all-blank batch ends the whole routine with an error, even when earlier batches
            ' succeeded.
            If strLatList = "" Then ErrMsg = "No position(s) found for pid(s)" : Exit Sub
            ' This drops the trailing comma left by the list-building loop.
            strLatList = Left(strLatList, Len(strLatList) - 1) : strLonList = Left(strLonList, Len(strLonList) - 1)
            strLatLon = strLatLon & strLatList & "&Lon=" & strLonList

            'Download strData = 0 to 100 neighbor listings surrounding each lat,lon
            GetIntData(strLatLon, strMultiData, gblTimeOut, 3, ErrMsg)
            If ErrMsg = "" Then
                strData = strData & strMultiData
            ElseIf (InStr(1, ErrMsg, "null") > 0) Or (InStr(ErrMsg, "Unable to connect") > 0) Then
                ' Retries wait 10, 20, 30 and then 40 seconds. Success resets i to 0, so a later
                ' outage starts again at 10 seconds.
                Do
                    i += 10
                    My.Forms.frmMain.sbStatusBar.Items(0).Text = "Unable to connect.  Retrying in " & i.ToString & " secs."
                    Dim swWait As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
                    Do While swWait.Elapsed.TotalSeconds < i : Application.DoEvents() : System.Threading.Thread.Sleep(50) : Loop
                    GetIntData(strLatLon, strMultiData, gblTimeOut, 0, ErrMsg)
                    If ErrMsg = "" Then strData = strData & strMultiData : i = 0 : Exit Do
                Loop Until i = 40
                ' After four failed retries the batch loop ends, but parsing below still runs on
                ' the data gathered so far, and ErrMsg stays set.
                If i = 40 Then Exit For
            Else
                ' For any other error the batch is retried one position per request. The first
                ' failure adds that position to ErrMsg and ends the routine.
                For intPtCtr = 0 To 99
                    If intPtCtr + intLPid <= UBound(arrLat) Then
                        strLatLon = BaseUrl & "/neighbors41/multi_neighbors?Lat=" & arrLat(intPtCtr + intLPid) & "&Lon=" & arrLon(intPtCtr + intLPid)
                        GetIntData(strLatLon, strMultiData, gblTimeOut, 3, ErrMsg)
                        If ErrMsg <> "" Then ErrMsg = ErrMsg & vbCrLf & "Lat: " & arrLat(intPtCtr + intLPid) & " Lon: " & arrLon(intPtCtr + intLPid) : Exit Sub
                        strData = strData & strMultiData
                    End If
                Next intPtCtr
            End If
            If ErrMsg <> "" Then Exit Sub
            ' The loop stops once the last index of arrLat has been included in a batch.
            If intPidCtr + intLPid = UBound(arrLat) Then Exit For
            If blnChangePB Then If intPidCtr + intLPid < My.Forms.frmMain.PB.Maximum Then My.Forms.frmMain.PB.Value = intPidCtr + intLPid
            ' The count shown is the batch offset plus 100, not the number of positions actually
            ' sent.
            My.Forms.frmMain.sbStatusBar.Items(0).Text = Str(intLPid + 100) & " downloaded so far..." : My.Forms.frmMain.Refresh()
            intLPid += 100
        Next intCtr

        Dim arrRowData() As String, intRowCtr As Integer

        ' This starts just before the first non-blank latitude, so the first "<p>" line advances
        ' onto that position.
        intRowCtr = -1
        Do While arrLat(intRowCtr + 1) = ""
            intRowCtr += 1
        Loop
        arrRowData = Split(strData, vbLf)
        For intCtr = LBound(arrRowData) To UBound(arrRowData)
            ' Each "<p>" line starts the listing for the next non-blank position. Example: for
            ' arrLat = {"", "45.1", " ", "46.2"} the counter begins at 0, the first "<p>" moves it
            ' to 1, and the second moves it to 2 and then past the blank to 3.
            If Left(arrRowData(intCtr), 3) = "<p>" Then
                intRowCtr += 1
                Do While intRowCtr <= UBound(arrLat) AndAlso Trim(arrLat(intRowCtr)) = ""
                    intRowCtr += 1
                Loop
            ElseIf Left(arrRowData(intCtr), 8) = "<tr><td>" Then
                ' A row such as "<tr><td>A</td><td>B</td></tr>" becomes "|A|B|".
                arrRowData(intCtr) = Replace(arrRowData(intCtr), "<tr><td>", "|")
                arrRowData(intCtr) = Replace(arrRowData(intCtr), "</td><td>", "|")
                arrRowData(intCtr) = Replace(arrRowData(intCtr), "</td></tr>", "|")
                ' Rows that fall past the upper bound of arrNbrs are dropped.
                If intRowCtr <= UBound(arrNbrs, 1) Then arrNbrs(intRowCtr) &= arrRowData(intCtr) & vbCrLf
            End If
        Next intCtr
    End Sub
    ''' <summary>
    ''' This is the JSON form of the batch neighbor download. It clears arrNbrs to the size of
    ''' arrLat and stores each position's neighbors as CrLf-ended, pipe-delimited lines at that
    ''' position's index.
    ''' </summary>
    Public Sub GetNeighborsForAllJSON(ByRef arrLat() As String, ByRef arrLon() As String, ByRef arrNbrs() As String, ByRef ErrMsg As String, Optional ByVal blnChangePB As Boolean = True)
        'Created:       08/31/2023
        Dim strData As String = "", strMultiData As String = "", strLat As String, strLonList As String
        Dim strLatLon As String, intCtr As Integer, intPtCtr As Integer
        Dim intSearchPtCtr As Int32, i As Integer, j As Integer, intWait As Integer
        Dim intLPid As Integer, intNbrIdx As Integer
        Dim oneNbr As clsNeighbor41, strNbrData As String = ""

        ReDim arrNbrs(UBound(arrLat))
        ' intLPid counts batches up to 100, which caps input at 10,000 positions. intSearchPtCtr
        ' starts at 0 as the batch offset.
        intLPid = 1
        Do
            strLat = "" : strLonList = "" : strNbrData = ""
            strLatLon = BaseUrl & "/neighbors41/multi_neighbors?Lat="
            'Create string containing up to 100 lat,lons from arrays
            For intPtCtr = 0 To 99
                If Trim(arrLat(intPtCtr + intSearchPtCtr)) <> "" Then strLat = strLat & arrLat(intPtCtr + intSearchPtCtr) & "," : strLonList = strLonList & arrLon(intPtCtr + intSearchPtCtr) & ","
                ' Stopping at the last index keeps the reads inside arrLat. The exit condition at
                ' the end of the loop relies on this early exit.
                If intPtCtr + intSearchPtCtr = UBound(arrLat) Then Exit For
            Next intPtCtr
            ' An all-blank batch ends the routine with an error, without clearing the status bar.
            If strLat = "" Then ErrMsg = "No position(s) found for pid(s)" : Exit Sub
            strLat = Left(strLat, Len(strLat) - 1) : strLonList = Left(strLonList, Len(strLonList) - 1)
            strLatLon = strLatLon & strLat & "&Lon=" & strLonList & "&output=json"
            GetIntData(strLatLon, strMultiData, gblTimeOut, 3, ErrMsg)
' The retry loop jumps back here after a successful retry so that its reply is parsed the same
' way.
ParseBatch:
            If ErrMsg = "" Then
                'Deserialize
                Dim multiNeighborsJson As Object = JsonConvert.DeserializeObject(Of clsMultineighbor())(strMultiData)
                ' This is set one below the batch offset, so that the increment before each store
                ' lands on the first candidate index.
                intNbrIdx = intSearchPtCtr - 1
                For i = LBound(multiNeighborsJson) To UBound(multiNeighborsJson)
                    For j = LBound(multiNeighborsJson(i).results) To UBound(multiNeighborsJson(i).results)
                        oneNbr = multiNeighborsJson(i).results(j)
                        'PID VM_NO UID Designation Set_By Date_Set Mark_Code Setting condition Rec_By Rec_Date State County Stamping latitude(d.m.s) longitude(d.m.s)
                        '|KM3578|DP0165|AB4781|KALB RESET 6973|LJN|2011|TP|71|A|RDPR|20111110|F|001-|K 165 RESET 1992|47.927424|-97.279518

                        strNbrData = strNbrData & "|" & oneNbr.PID & "|" & oneNbr.VM_NO & "|" & oneNbr.UID & "|" & oneNbr.Designation & "|" & oneNbr.Set_By & "|" & oneNbr.Date_Set & "|" & oneNbr.Mark_Code & _
                            "|" & oneNbr.Setting & "|" & oneNbr.Condition & "|" & oneNbr.Rec_By & "|" & oneNbr.Rec_Date & "|" & oneNbr.State & "|" & oneNbr.County & "|" & oneNbr.Stamping & _
                            "|" & oneNbr.Latitude & "|" & oneNbr.Longitude & vbCrLf
                    Next
                    ' The i-th result set is stored at the i-th non-blank position of the batch, so
                    ' answers are taken in the order the positions were sent.
                    intNbrIdx += 1
                    ' This uses the same Trim test that chose which positions went into the
                    ' request, so each stored result stays lined up with its position.
                    Do While Trim(arrLat(intNbrIdx)) = "" : intNbrIdx += 1 : Loop
                    arrNbrs(intNbrIdx) = strNbrData
                    strNbrData = ""
                Next
            ElseIf (InStr(1, ErrMsg, "null") > 0) Or (InStr(ErrMsg, "Unable to connect") > 0) Then
                ' Waits grow from 10 to 40 seconds over four retries. A success resets intWait, so
                ' the next outage starts at 10 seconds again.
                Do
                    intWait += 10
                    My.Forms.frmMain.sbStatusBar.Items(0).Text = "Unable to connect.  Retrying in " & intWait.ToString & " secs."
                    Dim swWait As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
                    Do While swWait.Elapsed.TotalSeconds < intWait : Application.DoEvents() : System.Threading.Thread.Sleep(50) : Loop
                    GetIntData(strLatLon, strMultiData, gblTimeOut, 0, ErrMsg)
                    If ErrMsg = "" Then strData = strData & strMultiData : intWait = 0 : GoTo ParseBatch
                Loop Until intWait = 40
                ' After four failed retries the loop ends with ErrMsg still set. Arrays for later
                ' batches stay empty, and the status bar is cleared below.
                If intWait = 40 Then Exit Do
            End If
            If ErrMsg <> "" Then Exit Sub
            ' After a full pass intPtCtr is 100, so only an early exit, at the last index of arrLat,
            ' ends the loop here.
            If intPtCtr + intSearchPtCtr >= UBound(arrLat) And intPtCtr < 100 Then Exit Do
            ' intCtr is never assigned in this routine and stays 0, so the bar shows the batch
            ' offset.
            If blnChangePB Then If intCtr + intSearchPtCtr < My.Forms.frmMain.PB.Maximum Then My.Forms.frmMain.PB.Value = intCtr + intSearchPtCtr
            My.Forms.frmMain.sbStatusBar.Items(0).Text = Str(intSearchPtCtr + 100) & " downloaded so far..." : My.Forms.frmMain.Refresh()
            intSearchPtCtr += 100
            intLPid += 1
        Loop Until intLPid > 100

        My.Forms.frmMain.sbStatusBar.Items(0).Text = ""
    End Sub


    ''' <summary>
    ''' Returns True when strPhotoName appears anywhere in the text returned for the PID. strErrMsg
    ''' is not examined, so the answer rests on the returned text alone.
    ''' </summary>
    Public Function IsPhotoInIDB(ByRef strPID As String, ByRef strPhotoName As String, ByVal intTimeOut As Integer) As Boolean
        'Created: 03/15/2020
        'Determine if the specified photo name is in the ngs photos archive for the specified pid
        Dim strFullURL As String, strErrMsg As String = "", strPhotoData As String = ""

        strFullURL = BaseUrl & "/cgi-bin/get_image.prl?PROCESSING=list&PID=" & strPID
        GetIntData(strFullURL, strPhotoData, intTimeOut, 3, strErrMsg)
        If InStr(1, strPhotoData, strPhotoName) > 0 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Downloads the county mark table and fills arrMkList either with PIDs alone or with
    ''' fixed-width, pipe-delimited rows.
    ''' </summary>
    Public Sub GetMkListByCO(ByRef strState As String, ByRef strCoFips As String, ByRef arrMkList() As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String, Optional ByVal blnPidsOnly As Boolean = False)
        'Created:       10/06/2003
        'Modified:      11/20/2014
        'Purpose: Download PID List for a given State and County
        Dim intDatLoopCtr As Short, arrMkInfo() As String, arrDataLines() As String
        Dim strTmp As String = "", strFullURL As String, intMkListCtr As Short

        intMkListCtr = -1
        strFullURL = BaseUrl & "/retrieveMarkData/marks_by_county?state=" & strState & "&county=" & strCoFips
        GetIntData(strFullURL, strTmp, intTimeOut, 3, ErrMsg)
        If (strTmp = "") And (ErrMsg = "") Then ErrMsg = "No data returned from NGSIDB"

        If ErrMsg <> "" Then Exit Sub
        ' Uppercasing first lets the uppercase "<TR>" and "<TD>" replacements match tags in any
        ' case.
        strTmp = UCase(strTmp)
        ' "~" marks row breaks and "|" marks field breaks before RemoveHtmlCodes removes the rest
        ' of the markup and all line breaks.
        strTmp = Replace(strTmp, "<TR>", "~")
        strTmp = Replace(strTmp, "<TD>", "|")
        strTmp = RemoveHtmlCodes(strTmp)
        arrDataLines = Split(strTmp, "~")
        'Sort the array on the 9th item
        SortStringList(arrDataLines, 9)

        For intDatLoopCtr = LBound(arrDataLines) To UBound(arrDataLines)
            arrMkInfo = Split(arrDataLines(intDatLoopCtr), "|")
            ' The leading "|" from each row's first cell leaves field 0 empty. Only rows with
            ' exactly nine fields, 0 to 8, are kept as marks.
            If UBound(arrMkInfo) = 8 Then
                intMkListCtr += 1 : ReDim Preserve arrMkList(intMkListCtr)
                If Trim(arrMkInfo(3)) = "" Then arrMkInfo(3) = " " : arrMkInfo(4) = " " 'So that it will be excluded when sorting the array.
                If blnPidsOnly Then
                    arrMkList(intMkListCtr) = arrMkInfo(1)
                Else
                    ' Fields 2 to 7 are padded to fixed widths, while the PID in field 1 and field
                    ' 8 are written as they come.
                    arrMkList(intMkListCtr) = "|" & arrMkInfo(1) & "|" & Fmt3(arrMkInfo(2), 30) & "|" & Fmt3(arrMkInfo(3), 13) & "|" & Fmt3(arrMkInfo(4), 14) & "|" & _
                        Fmt3(arrMkInfo(5), 2) & "|" & Fmt3(arrMkInfo(6), 2) & "|" & Fmt3(arrMkInfo(7), 30) & "|" & arrMkInfo(8) & "|"
                End If
            End If
        Next intDatLoopCtr
    End Sub
    ''' <summary>
    ''' Strips line breaks and a fixed list of uppercase tags from a page. Tags with other
    ''' attributes remain, and the result comes back uppercased.
    ''' </summary>
    Public Function RemoveHtmlCodes(ByVal strInput As String) As String
        'Created:       10/02/2003
        'Last Revised: 09/30/2019, 11/20/2014
        'Purpose: Remove all, or most of the html markup codes in the returned ds_getinfo.pl web page
        Dim strResult As String = "", intBegin As Integer, intEnd As Integer

        ' When any CrLf is present only CrLf pairs are removed, so a lone LF elsewhere in the text
        ' remains.
        If InStr(strInput, vbCrLf) > 0 Then
            strResult = Replace(strInput, vbCrLf, "")
        Else
            strResult = Replace(strInput, vbLf, "")
        End If
        ' Uppercasing before the replacements lets the uppercase tag literals match lowercase
        ' markup too.
        strResult = UCase(strResult)

        'Trim data
        strResult = Trim(strResult)
        strResult = Replace(strResult, "<TD ALIGN=""RIGHT"">", "")
        strResult = Replace(strResult, "<TD ALIGN=""LEFT"">", "")
        strResult = Replace(strResult, "<TD COLSPAN=""2"">", "")
        strResult = Replace(strResult, "<B>", "")
        strResult = Replace(strResult, "</B>", "")
        strResult = Replace(strResult, "<BODY>", "")
        strResult = Replace(strResult, "<HEAD>", "")
        strResult = Replace(strResult, "<HTML>", "")
        strResult = Replace(strResult, "<PRE>", "")
        strResult = Replace(strResult, "<TABLE>", "")
        strResult = Replace(strResult, "<TBODY>", "")
        strResult = Replace(strResult, "<TD>", "")
        strResult = Replace(strResult, "<TH>", "")
        strResult = Replace(strResult, "<TITLE>", "")
        strResult = Replace(strResult, "<TR>", "")

        strResult = Replace(strResult, "</BODY>", "")
        strResult = Replace(strResult, "</HEAD>", "")
        strResult = Replace(strResult, "</HTML>", "")
        strResult = Replace(strResult, "</PRE>", "")
        strResult = Replace(strResult, "</TABLE>", "")
        strResult = Replace(strResult, "</TBODY>", "")
        strResult = Replace(strResult, "</TD>", "")
        strResult = Replace(strResult, "</TH>", "")
        strResult = Replace(strResult, "</THML>", "")
        strResult = Replace(strResult, "</TITLE>", "")
        strResult = Replace(strResult, "</TR>", "")
        strResult = Replace(strResult, "</TD>", "")
        strResult = Replace(strResult, "/TD>", "")
        ' Non-breaking-space entities are removed outright rather than replaced by spaces.
        strResult = Replace(strResult, "&NBSP;", "")


        ' "DEBUG" may appear anywhere in the text, not only inside the form.
        If InStr(strResult, "<FORM ID=") > 0 And InStr(strResult, "DEBUG") > 0 Then
            intBegin = InStr(strResult, "<FORM ID=")
            intEnd = InStr(intBegin, strResult, "</FORM>")
            ' Everything from the form start onward is cut, including any text after "</FORM>".
            If intEnd > intBegin Then strResult = Left(strResult, intBegin - 1)
        End If

        Return strResult
    End Function
    ''' <summary>
    ''' Removes each lowercase "&lt;a href" opening tag up to its next "&gt;" and every
    ''' "&lt;/a&gt;", keeping the link text. Example: 'x &lt;a href="u"&gt;PID&lt;/a&gt; y' becomes
    ''' 'x PID y'.
    ''' </summary>
    Public Function RemoveHyperlink(ByRef strInput As String) As String
        'Created: 03/15/2020
        Dim i As Integer, intBegin As Integer, ctr As Integer
        Dim strAns As String

        strAns = ""
        strAns = strInput
        Do While InStr(strAns, "<a href") > 0
            intBegin = InStr(1, strAns, "<a href")
            i = InStr(intBegin, strAns, ">")
            strAns = Left(strAns, intBegin - 1) & Mid(strAns, i + 1)
            strAns = Replace(strAns, "</a>", "")
            ctr += 1
        Loop
        Return strAns
    End Function
    ''' <summary>
    ''' Requests positions, ellipsoid heights, accuracies and flags for batches of up to 100 PIDs,
    ''' joined by "+". Each reply is appended to strPosData, which is not cleared first.
    ''' </summary>
    Public Sub GetPosEllipHts(ByRef arrPids() As String, ByRef strPosData As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'Created: 02/28/2019
        'Purpose: this routine requests pos, ell ht, acc, and posflags from NGS

        Dim intLPid As Int16, intPtCtr As Int16, intSearchPtCtr As Int16, strTmpData As String = "", strPidList As String = ""
        Dim strDsPidLists As String

        'BaseLineInput Data
        ErrMsg = ""
        ' An array whose upper bound is 0 or below returns with nothing requested.
        If (UBound(arrPids, 1) <= 0) Then Exit Sub
        My.Forms.frmMain.sbStatusBar.Items(0).Text = "Getting pos, hts, acc"
        ' There can be at most 50 batches, or 5000 PIDs.
        For intLPid = 1 To 50
            'Build string containing 100 pids and pass it to ds_pid_bb_list.prl to get the geodetic data:
            'i.e http://beta.ngs.noaa.gov/cgi-bin/ds_pid_bb_list.prl?PIDS=HT3237%2BKM1682%2BKM2108
            'PIDS=HT1024+HT1024+DH0953+DH0953+DH2307+DH2307+DH2307+DH2307+DH0953+DH0953+DH1011+DH2307+DH2307+HV1140+KM1682+KM1682+KM2108+KM3316
            strDsPidLists = BaseUrl & "/cgi-bin/ds_pid_bb_list.prl?PIDS="
            strPidList = ""
            For intPtCtr = 0 To 99
                If Trim(arrPids(intPtCtr + intSearchPtCtr)) <> "" Then strPidList &= arrPids(intPtCtr + intSearchPtCtr) & "+"
                If intPtCtr + intSearchPtCtr = UBound(arrPids) Then Exit For
            Next intPtCtr
            If strPidList <> "" Then
                strDsPidLists = strDsPidLists & Left(strPidList, Len(strPidList) - 1)
                'Get station info data from the web for baseline input listing.
                GetIntData(strDsPidLists, strTmpData, intTimeOut, 3, ErrMsg)
            Else
                ' An all-blank batch sends no request and adds nothing, and the loop goes on to
                ' the next batch.
                strTmpData = ""
            End If
            If ErrMsg = "" Then
                strPosData = strPosData & strTmpData
            Else
                ' On error the loop ends, but the line-ending step and cleanup below still run,
                ' and ErrMsg stays set.
                Exit For
            End If
            ' After a full pass intPtCtr is 100, so this exits only when the last index of arrPids
            ' was reached inside the batch.
            If intPtCtr + intSearchPtCtr >= UBound(arrPids) And intPtCtr < 100 Then Exit For
            If intPtCtr + intSearchPtCtr < My.Forms.frmMain.PB.Maximum Then My.Forms.frmMain.PB.Value = intPtCtr + intSearchPtCtr
            My.Forms.frmMain.Refresh() : intSearchPtCtr += 100
            ' A 2-second pause between batches keeps the form responsive through DoEvents.
            Dim swWait As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
            Do While swWait.Elapsed.TotalSeconds < 2 : Application.DoEvents() : System.Threading.Thread.Sleep(50) : Loop
        Next intLPid
        ' Replies with no CR at all have each LF turned into CrLf.
        If InStr(1, strPosData, vbCr) = 0 Then strPosData = Replace(strPosData, vbLf, vbCrLf)
        My.Forms.frmMain.PB.Visible = False : My.Forms.frmMain.sbStatusBar.Items(0).Text = "" : My.Forms.frmMain.Refresh()

    End Sub


End Module
