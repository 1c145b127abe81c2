Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.PowerPacks
Imports Newtonsoft.Json
Imports System.Math
Imports System.IO

Partial Module modIntData

    ''' <summary>
    ''' Latitude must be DDMMSS and longitude DDDMMSS, each with an optional fraction; any other
    ''' shape returns an error before any request. str88Elev is changed only when the reply holds
    ''' the NAVD 88 line.
    ''' </summary>
    Public Sub Vertcon2788(ByVal strLat As String, ByVal strLon As String, ByVal str29Elev As String, ByRef str88Elev As String, ByRef ErrMsg As String)
        'Gets N88 height from Vertcon2 USING WEB SERVICE
        'Input: N29 or NGVD 29 height
        'Output: N88 height


        Dim intHt88 As Integer
        Dim strGETMSG As String = ""
        Dim intLen As Integer
        Dim intCount As Integer
        Dim strResult As String = ""
        Dim strResponse As String = ""
        Dim strPostData As String
        Dim strURL As String = ""
        Dim inLen As Integer
        Dim strXml As String
        Dim x As Integer
        Dim intExist As Integer
        Dim z As Integer
        Dim aryXML As Object
        Dim i As Integer
        Dim strelev(7) As String
        ErrMsg = ""
        'pad out number

        If InStr(1, strLat, ".") = 0 Then strLat = strLat & ".0"
        ' Appending ".0" lets whole-second values pass the decimal-position check below.
        If InStr(1, strLon, ".") = 0 Then strLon = strLon & ".0"
        'replace decimal point
        If InStr(1, strLat, ".") = 7 Then
            ' For example, "394512.5" becomes "39 45 12.5", then "39%2045%2012.5" for the URL.
            strLat = Left(strLat, 2) & " " & Mid(strLat, 3, 2) & " " & Mid(strLat, 5)
        Else
            ErrMsg = "Invalid Latitude"
            Exit Sub
        End If
        If InStr(1, strLon, ".") = 8 Then
            strLon = Left(strLon, 3) & " " & Mid(strLon, 4, 2) & " " & Mid(strLon, 6)
        Else
            ErrMsg = "Invalid Longitude"
            Exit Sub
        End If

        'convert spaces to %20
        strLat = Replace(strLat, " ", "%20")
        strLon = Replace(strLon, " ", "%20")

        'determine precision 
        Dim num As Integer
        num = NumDec(str29Elev, True)

        ' Form the GET message with the commands needed to the server
        strURL = BaseUrl & "/cgi-bin/VERTCON/vert_con2.prl?" _
              & "LAT=" & strLat _
              & "&LON=" & strLon _
              & "&HGT=" & str29Elev _
              & "&MODE=G"
        'Call server, pass GET message, and retrieve reply
        GetIntData(strURL, strGETMSG, gblTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        'Parse the reply to find the N88 elevation
        intHt88 = InStr(strGETMSG, "<H3>Converted to NAVD 88 height:")
        If intHt88 > 0 Then
            'get conv output
            str88Elev = Trim(Mid(strGETMSG, intHt88 + 35, 8))
            str88Elev = Fmt2(str88Elev, num)
        End If


    End Sub
    ''' <summary>
    ''' Two requests are made: NAD 27 to NAD 83, then NAD 83 to HPGN using a per-state grid. On
    ''' success str83Lat and str83Lon hold the HPGN values, with as many second decimals as the NAD
    ''' 27 latitude had. str27Lat and str27Lon may come back with ".0" appended.
    ''' </summary>
    Public Sub Nadcon2783(ByRef str27Lat As String, ByRef str27Lon As String, ByRef str83Lat As String, ByRef str83Lon As String, ByRef strState As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'Does Nadcon 27 to 83 NAD 83 on NAD83 UNIT MASTER
        'NSRS Internet Version
        Dim dblLonRad As Double
        Dim strGrid As String = ""
        Dim dblLat83 As Double
        Dim dblLon83 As Double
        Dim shrNum As Short
        Dim dblLatRad As Double
        Dim strLat27 As String = "", strLon27 As String = "", strLat83 As String = "", strLon83 As String = ""
        Dim strGETMSG As String = ""
        Dim strURL As String = ""
        ErrMsg = ""
        If strState = "" Then
            ErrMsg = "State required!"
            Exit Sub
        End If
        ' This is taken before padding, so a whole-second latitude keeps its own precision.
        shrNum = NumDec(str27Lat, True)
        If InStr(1, str27Lat, ".") = 0 Then str27Lat = str27Lat & ".0"
        If InStr(1, str27Lon, ".") = 0 Then str27Lon = str27Lon & ".0"
        'change decimal to space
        If InStr(1, str27Lat, ".") = 7 Then
            strLat27 = Left(str27Lat, 2) & " " & Mid(str27Lat, 3, 2) & " " & Mid(str27Lat, 5)
        Else
            ErrMsg = "Invalid Latitude"
            Exit Sub
        End If
        If InStr(1, str27Lon, ".") = 8 Then
            strLon27 = Left(str27Lon, 3) & " " & Mid(str27Lon, 4, 2) & " " & Mid(str27Lon, 6)
        Else
            ErrMsg = "Invalid Longitude"
            Exit Sub
        End If

        'NADCON WEB
        strURL = BaseUrl & "/cgi-bin/nadcon.prl?" _
            & "LATITUDE=" & strLat27 _
            & "&LONGITUDE=" & strLon27 _
            & "&TYPE=SINGLE" _
            & "&DIRECTION=27to83"
        'Call server, pass GET message, and retrieve reply
        GetIntData(strURL, strGETMSG, intTimeOut, 3, ErrMsg)
        'look for invalid line rules
        If InStr(1, strGETMSG, "It must be within one of the following grid areas") > 0 Then
            ErrMsg = "Lat/Lon not in a NAD83 grid area!"
        End If
        If ErrMsg <> "" Then Exit Sub
        ' Fixed offsets after the label: 14 characters of latitude at +31 and 15 of longitude at
        ' +55.
        str83Lat = Mid(strGETMSG, InStr(1, strGETMSG, "NAD 83 datum values:") + 31, 14)
        ' Degrees are taken before reformatting and decide the grid for split states.
        dblLat83 = DMSToDeg(str83Lat)
        ' Columns 3 and 6 are separators, and any remaining blanks become zeros. So "39 45
        ' 2.12345" becomes "39%2045%2002.12345".
        str83Lat = Left(str83Lat, 2) & "%20" & Mid(str83Lat, 4, 2) & "%20" & Mid(str83Lat, 7)
        str83Lat = Replace(str83Lat, " ", "0")
        str83Lon = Mid(strGETMSG, InStr(1, strGETMSG, "NAD 83 datum values:") + 55, 15)
        dblLon83 = DMSToDeg(str83Lon)
        str83Lon = Left(str83Lon, 3) & "%20" & Mid(str83Lon, 5, 2) & "%20" & Mid(str83Lon, 8)
        str83Lon = Replace(str83Lon, " ", "0")
        'set grid file name for state
        Select Case (strState)
            Case "AS"
                If dblLon83 >= 170 Then strGrid = "ws" Else strGrid = "es"
            Case "CA"
                If dblLat83 >= 38 Then strGrid = "cn" Else strGrid = "cs"
            Case "CT", "MA", "NH", "RI", "VT" 'New England
                strGrid = "ne"
                'NAD 83 (Norfolk, VA to eastern Canada) MD is a subset of NE
            Case "DE", "MD"
                strGrid = "md"
            Case "ID", "MT"
                If dblLon83 >= 113 Then strGrid = "wm" Else strGrid = "em"
            Case "PR", "VQ"
                strGrid = "pv"
            Case "TX"
                If dblLon83 >= 100 Then strGrid = "wt" Else strGrid = "et"
            Case "WA", "OR"
                strGrid = "wo"
            Case Else
                strGrid = LCase(strState)
        End Select

        strURL = BaseUrl & "/cgi-bin/nadcon2.prl?" _
               & "LATITUDE=" & str83Lat _
               & "&LONGITUDE=" & str83Lon _
               & "&DIRECTION=83toHPGN" _
               & "&gridname=" & strGrid
        'Call server, pass GET message, and retrieve reply
        GetIntData(strURL, strGETMSG, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        'get results for return
        str83Lat = LTrim(Mid(strGETMSG, InStr(1, strGETMSG, "HPGN datum values:") + 31, 14))
        dblLatRad = DMSToRad(str83Lat)
        RadToDMS(dblLatRad, str83Lat, 4, shrNum, False, False)
        str83Lon = LTrim(Mid(strGETMSG, InStr(1, strGETMSG, "HPGN datum values:") + 55, 15))
        dblLonRad = DMSToRad(str83Lon)
        RadToDMS(dblLonRad, str83Lon, 4, shrNum, False, True)

    End Sub
    Public Sub NAVDGravity(ByRef strLat As String, ByRef strLon As String, ByRef strGravity As String, ByRef strGravSigma As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'use NAVD gravity web site to get gravity
        Dim strGETMSG As String = ""
        Dim strURL As String = ""
        ErrMsg = ""

        ' Only two digits of seconds are sent, so fractional seconds are dropped.
        strURL = BaseUrl & "/cgi-bin/NAVDGRAV/navdgrav.prl?" _
                         & "LATDEG=" & Left(strLat, 2) _
                         & "&LATMIN=" & Mid(strLat, 3, 2) _
                         & "&LATSEC=" & Mid(strLat, 5, 2) _
                         & "&LONDEG=" & Left(strLon, 3) _
                         & "&LONMIN=" & Mid(strLon, 4, 2) _
                         & "&LONSEC=" & Mid(strLon, 6, 2) _
                         & "&TYPE=SINGLE"
        'Call server, pass GET message, and retrieve reply
        GetIntData(strURL, strGETMSG, intTimeOut, 3, ErrMsg)
        ' There is no early exit on ErrMsg here. When "(mgal)" is found, the values at +82 (8
        ' chars) and +92 (4 chars) are read and any error is cleared. Otherwise the outputs keep
        ' their values.
        If InStr(1, strGETMSG, "(mgal)") > 0 Then
            strGravity = Mid(strGETMSG, InStr(1, strGETMSG, "(mgal)") + 82, 8)
            strGravSigma = Mid(strGETMSG, InStr(1, strGETMSG, "(mgal)") + 92, 4)
            ErrMsg = ""
        End If


    End Sub
    Public Sub GeoidHt(ByRef strLat As String, ByRef strLon As String, ByRef strElev As String, ByRef strGeoidHt As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'get geoid height
        Dim strGETMSG As String = ""
        Dim strURL As String = ""
        ErrMsg = ""

        ' Unlike the gravity lookup, fractional seconds are kept here.
        strURL = BaseUrl & "/cgi-bin/GEOID_STUFF/geoid12B_single.prl?PGM=intg&MODEL=13" _
             & "&LAT=" & Left(strLat, 2) & "%20" & Mid(strLat, 3, 2) & "%20" & Mid(strLat, 5) _
             & "&LONG=" & Left(strLon, 3) & "%20" & Mid(strLon, 4, 2) & "%20" & Mid(strLon, 6) _
             & "&longitude_direction=2" _
             & "&TYPE=SINGLE"
        'Call server, pass GET message, and retrieve reply
        GetIntData(strURL, strGETMSG, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        If InStr(1, strGETMSG, "USER LOCATION") > 0 Then
            ' The height is read 73 characters after the marker; strGeoidHt is untouched when the
            ' marker is absent.
            strGeoidHt = Mid(strGETMSG, InStr(1, strGETMSG, "USER LOCATION") + 73, 7)
        End If


    End Sub
    Public Sub GetStCoSPCZone(ByVal strHemi1 As String, ByVal strLat As String, ByVal strHemi2 As String, ByVal strLon As String, ByRef strState As String, ByRef strCoNum As String, ByRef strZone1 As String, ByRef strZone2 As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'get state, County and SPC zones for a lt and lon

        Dim strGETMSG As String = ""
        Dim strTemp As String = ""
        Dim daryTemp() As String
        Dim i As Integer
        Dim strURL As String = ""
        ErrMsg = ""
        ' This keeps DDMMSS and DDDMMSS, dropping any fraction.
        strLat = Left(strLat, 6)
        strLon = Left(strLon, 7)

        strURL = BaseUrl & "/cgi-bin/spc_zones.prl?" _
            & "LatBox=" & strHemi1 & strLat _
            & "&LonBox=" & strHemi2 & strLon _
            & "&DatumSelected=NAD83"
        ' The retry argument is 1 here, where the other lookups pass 3.
        GetIntData(strURL, strGETMSG, intTimeOut, 1, ErrMsg)
        If ErrMsg <> "" Then Exit Sub

        daryTemp = Split(strGETMSG, vbLf)
        If UBound(daryTemp) < 13 Then
            'no data found
            ErrMsg = "No data returned"
            Exit Sub
        End If
        ' The data sits on the 14th line: state in columns 1-2, county in 3-5, and the zone 13
        ' characters past "NAD83 ZONE", after " =" and one more character.
        If InStr(1, daryTemp(13), "NAD83 ZONE =") > 0 Then
            strState = Left(daryTemp(13), 2)
            strCoNum = Mid(daryTemp(13), 3, 3)
            strZone1 = Mid(daryTemp(13), InStr(1, daryTemp(13), "NAD83 ZONE") + 13, 4)
        End If
        ' A second zone is optional; strZone2 is left unchanged when the 15th line is missing or
        ' lacks it.
        If UBound(daryTemp) >= 14 AndAlso InStr(1, daryTemp(14), "NAD83 ZONE =") > 0 Then
            strZone2 = Mid(daryTemp(14), InStr(1, daryTemp(14), "NAD83 ZONE") + 13, 4)
        End If

    End Sub

    ''' <summary>
    ''' arrBox is reset first, so with no marks found it holds a single Nothing entry. A block
    ''' starts at a DESIGNATION header in column 8 and gathers the following lines with "|" in
    ''' column 8. It is stored when a line with a blank in column 8 follows and more than 80
    ''' characters have been gathered.
    ''' </summary>
    Public Sub GetBoxScore(ByRef arrpids() As String, ByRef arrBox() As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'get Box Score info for a PID
        'return as array delimited by vbCrLf

        Dim strTemp As String = ""
        Dim daryTemp() As String
        Dim i As Integer
        Dim x As Integer
        Dim strbox As String = ""
        Dim strErr As String = ""
        Dim strDest As String = ""
        ReDim arrBox(0)
        If blnInHse Then
            strTemp = ScanIDB(arrpids)
        Else
            GetIntDsdata1(arrpids, strTemp, strErr, intTimeOut, ErrMsg)
        End If
        If ErrMsg <> "" Then Exit Sub
        ' LF-only replies become CRLF so one split covers both.
        If InStr(strTemp, vbCrLf) = 0 Then strTemp = Replace(strTemp, vbLf, vbCrLf)
        daryTemp = Split(strTemp, vbCrLf)
        'loop through reply, write stuff
        For x = LBound(daryTemp) To UBound(daryTemp)
            If Mid(daryTemp(x), 8, 14) = "  DESIGNATION " Then
                strbox = daryTemp(x) & vbCrLf
            ElseIf Mid(daryTemp(x), 8, 1) = "|" Then
                strbox = strbox & daryTemp(x) & vbCrLf
            ElseIf Mid(daryTemp(x), 8, 1) = " " And Len(strbox) > 80 Then
                'gone thru all lines in a mark
                ReDim Preserve arrBox(i)
                arrBox(i) = strbox
                i = i + 1
                strbox = ""
            End If
        Next x

    End Sub
    ''' <summary>
    ''' Each reference mark's position is computed forward from the parent using the box-score
    ''' distance and azimuth. Results are appended to strHH, which is not cleared here, one line per
    ''' mark: desc|name|lat|lon|HH1|NGS.
    ''' </summary>
    Public Sub HHFromBoxScore(ByRef strPID As String, ByRef strHH As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        'get HHs from the DSMARK box score of a PID
        Dim sngHorAz As Double
        Dim lt As String = "", lon As String = "", n As String = ""
        Dim strLatN As String = "", strLonW As String = "", dirlt As String = "", dirlon As String = ""
        Dim z As Integer
        Dim strGETMSG As String = ""
        Dim strSrv As String = "", strBoxScore As String = ""
        Dim strPath As String = ""
        Dim g As Integer, c As Integer
        Dim gplat, gplong As Double
        Dim dblBkAz As Double, lti As Double, lni As Double
        Dim dblDist As Double
        Dim arrPid() As String
        Dim lines() As String
        Dim ulat, ulon As Double
        Dim dt As String, coord As String, azMin As String, azSec As String
        Dim desc As String = "", strPosLine As String = "", slon As String = "", bmark As String = ""
        ReDim arrPid(0)

        Dim UrlNgs As String = ""

        If blnInHse Then
            UrlNgs = "https://ngsweb.ngs.noaa.gov/cgi-bin/ds_mark.prl?PidBox=" & strPID
        Else
            UrlNgs = BaseUrl & "/cgi-bin/ds_mark.prl?PidBox=" & strPID
        End If
        GetIntData(UrlNgs, strGETMSG, intTimeOut, 3, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        If InStr(strGETMSG, vbCrLf) = 0 Then strGETMSG = Replace(strGETMSG, vbLf, vbCrLf)

        'find first line in box score data
        c = InStr(1, strGETMSG, "|")
        'and last
        z = InStrRev(strGETMSG, "|")
        'if no box score found, scan the in-house data
        If c = 0 And z = 0 And blnInHse Then
            arrPid(0) = strPID
            strGETMSG = ScanIDB(arrPid)
            c = InStr(1, strGETMSG, "|")
            z = InStrRev(strGETMSG, "|")
        End If
        If z > c Then
            ' Only the text from the first to the last "|" is kept, prefixed by the PID. The loop
            ' below starts at the fourth line.
            strBoxScore = " " & strPID & Mid(strGETMSG, c, z - c + 1)
            lines = Split(strBoxScore, vbCrLf)
        Else
            'no box score for pid
            ErrMsg = "No box score found for this Pid!"
            Exit Sub
        End If
        'find mark position
        g = InStr(1, strGETMSG, "* NAD 83")
        ' Without the "* NAD 83" line, parsing starts at the top of the reply.
        If g = 0 Then g = 1
        c = InStr(g, strGETMSG, vbLf)
        If c > g Then
            ' Fixed columns: latitude 26-39 with its direction at 41, and longitude 44-58 with its
            ' direction at 60.
            strPosLine = Mid(strGETMSG, g, c - g)
            'get LAT
            lt = Mid(strPosLine, 26, 14)
            'lat dir
            dirlt = Mid(strPosLine, 41, 1)
            'change to radian for calcs
            gplat = DMSToRad(lt)
            'get LON
            lon = Mid(strPosLine, 44, 15)
            'long dir
            dirlon = Mid(strPosLine, 60, 1)
            'get rad long
            gplong = DMSToRad(lon)
        Else
            'no position for parent so no calcs
            ErrMsg = "No position found for parent!"
            Exit Sub
        End If
        For c = 3 To UBound(lines)
            'look for distance in metres
            If Mid(lines(c), 61, 6) = "METERS" Then
                desc = Mid(lines(c), 10, 6)
                bmark = Trim(Mid((lines(c)), 17, 30))
                'get distance
                dblDist = Val(Mid(lines(c), 52, 8))
                'get AZI DMS
                n = Mid(lines(c), 68, 3)
                azMin = Mid(lines(c), 71, 2)
                azSec = Mid(lines(c), 73, 2)
                ' Blank seconds become "00" so the azimuth always has three fields.
                If azSec = "  " Then azSec = "00"
                sngHorAz = DMSToRad((n & " " & azMin & " " & azSec))
                ' Longitude is negated going into GeoFwd2 and negated back, so the result keeps
                ' the box score's sign. gplat and gplong never change, so every mark is computed
                ' from the parent, while lt and lon are reused for output.
                GeoFwd2(gplat, -gplong, ulat, ulon, sngHorAz, dblBkAz, dblDist)
                ulon = -ulon
                RadToDMS(ulat, lt, 4, 2, False, False)
                RadToDMS(ulon, lon, 4, 2, False, True)
                strHH = strHH & desc & "|" & bmark & "|" & dirlt & lt & "|" & dirlon & lon & "|" & "HH1" & "|" & "NGS" & vbCrLf
                z = z + 1
            End If
        Next c
    End Sub
    Public Sub GetObsGravity(ByRef strPID As String, ByRef arrGrav() As String, ByVal intTimeOut As Integer, ByVal intRetry As Integer, ByRef ErrMsg As String)
        'get all observed gravity data for PID

        'Returns a Dim Array (0 to 13) of the Hardcopy gravity data for a PID
        Dim strDest As String = ""
        Dim strTemp As String = ""
        Dim strReply As String = ""
        Dim arrDest() As String
        'Create the DESTINATION and SEND HTTP Request :
        If Trim(strPID) = "" Then
            ErrMsg = "No PID supplied!."
            Exit Sub
        End If
        strDest = BaseUrl + "/retrieveMarkData/get_gravity?pid=" & strPID

        GetIntData(strDest, strReply, intTimeOut, intRetry, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        ' Upper-casing lets the "<TD>" split match either case; the returned values are
        ' upper-cased too.
        strReply = UCase(strReply)
        'Split HTTP reply using TD as Key
        arrDest = Split(strReply, "<TD>")
        ' Exactly 28 "<TD>" cells are expected; any other count returns a one-element array.
        If UBound(arrDest) <> 28 Then
            'then blank Array
            ReDim arrDest(0)

        Else
            'handle data using Temp array arrDest
            'Take Array arrDest (15 to 28) and load it into (0 to 13)

            arrDest(0) = Replace(arrDest(15), "</TD>", "")

            arrDest(1) = Replace(arrDest(16), "</TD>", "")
            arrDest(2) = Replace(arrDest(17), "</TD>", "")
            arrDest(3) = Replace(arrDest(18), "</TD>", "")
            arrDest(4) = Replace(arrDest(19), "</TD>", "")
            arrDest(5) = Replace(arrDest(20), "</TD>", "")
            arrDest(6) = Replace(arrDest(21), "</TD>", "")
            arrDest(7) = Replace(arrDest(22), "</TD>", "")
            arrDest(8) = Replace(arrDest(23), "</TD>", "")
            arrDest(9) = Replace(arrDest(24), "</TD>", "")
            arrDest(10) = Replace(arrDest(25), "</TD>", "")
            arrDest(11) = Replace(arrDest(26), "</TD>", "")
            arrDest(12) = Replace(arrDest(27), "</TD>", "")
            arrDest(13) = Left(arrDest(28), 1)    'This is the "bool" Value.... only EXTRACTS First Char
            'Truncate the array to (0 to 13)
            ReDim Preserve arrDest(13)
        End If
        'send back the array
        arrGrav = arrDest

    End Sub

End Module
